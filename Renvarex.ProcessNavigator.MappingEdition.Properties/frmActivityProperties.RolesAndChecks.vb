' Supports the activity properties dialog with several separate jobs. It lays out the bottom
' connection-point images from a slider and switches the hyperlink fields between external and
' document modes. It also checks IDEF0 connections, translates tab indices, and edits four role
' lists. Role names are copied from lstAvailableRoles into the Responsibility, Accountability,
' Consulted and Informed lists. RetrieveShapeSheetPropertiesforRoles fills those lists through
' AddRowOrSetValueforRoles, and SaveRoles writes them back into mcolProperties as semicolon-joined
' strings. Shared form state drives everything: g_ActivityObj supplies the activity,
' mcolProperties holds the editable properties, and mblnIDEFVisible decides how TabControl1
' indices map onto ActivityTabs.
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports DevExpress.XtraVerticalGrid

Partial Friend Class frmActivityProperties
    Inherits Form

    ''' <summary>
    ''' Lays out the bottom-side connection images for the slider value n. It refuses any value
    ''' below the number of points already connected, and does nothing while the form is still
    ''' initialising.
    ''' </summary>
    Private Sub sldBottom_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sldBottom.ValueChanged
        If Not IsInitialising Then
            ' Points already in use can't be removed here, so the slider is pushed back to that
            ' count and the user is told to disconnect the shapes first.
            If GetSliderValue(sldBottom) < mlngUsedConnectionPointsBottom Then
                SetSliderValue(sldBottom, mlngUsedConnectionPointsBottom)
                gEventProgress.ReportEvent("There are " & Trim(CStr(mlngUsedConnectionPointsBottom)) & " connection points being used on the bottom side." _
                                                       & vbNewLine & "Remove the connecting shapes before trying to set the connection points on this side.", enumMessageType.trException)
            Else
                ' Ten image slots, starting at the index held in c_lngActTop, are walked in order.
                ' Slots beyond n are hidden; the first n are shown and positioned.
                Dim intImage As Integer = c_lngActTop
                For i As Integer = 1 To 10
                    If i > GetSliderValue(sldBottom) Then
                        mImgConx(intImage).Visible = False
                    Else
                        mImgConx(intImage).Visible = True
                        If mblnIsDecision Then
                            ' For a decision shape the points run along a diagonal. The fraction
                            ' (i-1)/n moves them from top 147, left 136.5 toward top 84, left 49.
                            ' With n=4 and i=3 the fraction is 0.5, giving top 115.5 and left
                            ' 92.75.
                            mImgConx(intImage).Top = 147 - 63 * (1 / GetSliderValue(sldBottom) * (i - 1)) 'start position + size * percent move
                            mImgConx(intImage).Left = 136.5 - 87.5 * (1 / GetSliderValue(sldBottom) * (i - 1))
                        Else
                            ' Otherwise every point sits on one row and is spaced evenly across a
                            ' 175-unit span that starts at 49, with a gap of 175/(n+1). With n=4
                            ' the lefts are 84, 119, 154 and 189.
                            mImgConx(intImage).Top = c_lngActBottom
                            mImgConx(intImage).Left = 49 + 175 / (GetSliderValue(sldBottom) + 1) * i
                        End If
                    End If
                    ' The index advances on every pass, hidden or not, so slot i always keeps the
                    ' same image.
                    intImage = intImage + 1
                Next i
            End If
        End If
    End Sub

    Private Sub txtSubAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtSubaddress.MouseMove
        SetPrompt(c_strPromptLabel_HyperlinkSubAddress, c_strPromptText_HyperlinkSubAddress)
    End Sub


    Private Sub txtUserProperty_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserProperty.TextChanged

        ' Comparing with vbNullString treats an empty box the same as Nothing, so Add is only
        ' usable once some text has been typed.
        If txtUserProperty.Text = vbNullString Then
            cmdAdd.Enabled = False
        Else
            cmdAdd.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Enables or disables the whole hyperlink area. The ByRef flag is only read, never written
    ''' back.
    ''' </summary>
    Private Sub ToggleFrameEnabled(ByRef blnEnabled As Boolean)

        fraAdvanced.Enabled = blnEnabled
        optExternal.Enabled = blnEnabled
        optDocument.Enabled = blnEnabled

        ' chkRelative stays disabled whenever the activity's parent map does not exist on disk,
        ' whatever blnEnabled says.
        If Not CType(g_ActivityObj.ParentMap, DocumentBase).ExistsOnDisk Then
            chkRelative.Enabled = False
        Else
            chkRelative.Enabled = blnEnabled
        End If

        'clear if need be
        If blnEnabled Then
            'generic properties captured in the HyperlinkFields
            ToggleAdvancedOptions((optExternal.Checked))

        Else
            ' Disabling empties all three hyperlink text boxes. It gives them the same inactive
            ' colour value that ToggleAdvancedOptions uses, and turns off every browse button.
            txtAddress.Text = vbNullString
            txtSubaddress.Text = vbNullString
            txtExternal.Text = vbNullString
            txtExternal.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
            txtAddress.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
            lblAddress.Enabled = False
            txtSubaddress.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
            lblSubAddress.Enabled = False
            cmdExternal.Enabled = False
            cmdAddress.Enabled = False
            cmdSubAddress.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' External mode and document mode exclude each other. Switching clears the other mode's text,
    ''' then enables one set of controls and disables the other. Across these methods -2147483643 is
    ''' the colour given to editable boxes and -2147483633 the colour given to inactive ones.
    ''' </summary>
    Private Sub ToggleAdvancedOptions(ByRef blnExternal As Boolean)

        'clear other options if need be
        If blnExternal = True Then
            'generic properties captured in the HyperlinkFields
            txtAddress.Text = vbNullString
            txtSubaddress.Text = vbNullString
        Else
            txtExternal.Text = vbNullString
        End If

        'external options
        If blnExternal Then
            txtExternal.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483643)
        Else
            txtExternal.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
        End If
        txtExternal.Enabled = blnExternal
        cmdExternal.Enabled = blnExternal

        lblAddress.Enabled = Not blnExternal
        If blnExternal Then
            txtAddress.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
        Else
            txtAddress.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483643)
        End If
        ' The sub-address follows document mode, but EnableSubAddress may still keep its browse
        ' button off.
        EnableSubAddress(Not blnExternal)
        txtAddress.Enabled = Not blnExternal
        cmdAddress.Enabled = Not blnExternal
        ' chkNewWindow is only available in document mode.
        chkNewWindow.Enabled = Not blnExternal

    End Sub

    ''' <summary>
    ''' Turns the sub-address label and box on or off. The browse button also requires the current
    ''' address to end in VDX in any case, for example "Plan.vdx". That test is made only when this
    ''' runs, not when txtAddress later changes.
    ''' </summary>
    Private Sub EnableSubAddress(ByVal blnEnabled As Boolean)

        lblSubAddress.Enabled = blnEnabled
        If blnEnabled = True Then
            txtSubaddress.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483643)
        Else
            txtSubaddress.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
        End If
        txtSubaddress.Enabled = blnEnabled
        ' Strings.Right returns the whole string when it is shorter than three characters, so
        ' empty or short addresses simply fail the test.
        If Strings.Right(UCase(txtAddress.Text), 3) = "VDX" Then
            cmdSubAddress.Enabled = blnEnabled
        Else
            cmdSubAddress.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' For each deliverable on the activity's right side, asks whether to delete the connection. On
    ''' Yes, its GUID is removed from mencRightSideInputs and its first matching entry is removed
    ''' from listInputs. On No, the connection is left alone.
    ''' </summary>
    Private Sub PerformRightSideCheck()

        'Look for Inputs on the right side....
        'if found, when IDEF0 enabled, prompt user to remove connection
        Dim objDeliverable As Deliverable
        Dim strGUID As String
        Dim blnFound As Boolean
        Dim i As Short

        'Loop through all inputs connected to the right side
        For Each objDeliverable In g_ActivityObj.RightSideInputs
            If MsgBox("When the IDEF0 option is enabled, an Input cannot be connected to the right side of an Activity. Deliverable '" & objDeliverable.Name & "' is currently connected to the right side. Do you wish to delete this connection?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Process Navigator") = MsgBoxResult.Yes Then
                strGUID = CType(objDeliverable, ShapeBase).UniqueID
                mencRightSideInputs.Remove(strGUID) 'from member enc
                'remove from listbox
                i = 0
                blnFound = False
                ' The loop stops at the first match or at the end of the list, so at most one
                ' entry is removed per GUID. Every listInputs item is cast to DeliverableListItem.
                While Not (i > listInputs.Items.Count - 1 Or blnFound = True)
                    If CType(listInputs.Items(i), DeliverableListItem).UniqueID = strGUID Then
                        listInputs.Items.RemoveAt(i)
                        blnFound = True
                    End If
                    ' The 1S suffix keeps the counter in Short arithmetic.
                    i = i + 1S
                End While
            End If
        Next objDeliverable
    End Sub

    ''' <summary>
    ''' Reports each deliverable that appears in more than one of the IDEF0 Input, Control and
    ''' Mechanism lists. It raises one report per offender and returns nothing.
    ''' </summary>
    Private Sub PerformMultipleConnectionsCheck()

        'Look for Deliverables in multiple inputs...
        Dim intRow As Integer
        Dim lngCount As Integer, strGUID As String, strName As String
        Dim strType As String
        Dim encDeliverables As Encyclopaedia
        Dim encDeliverableNames As Encyclopaedia
        Dim encInputs As Encyclopaedia
        Dim encControls As Encyclopaedia
        Dim encMechanisms As Encyclopaedia

        strType = vbNullString
        ' encDeliverables gathers each GUID once, in first-seen order across the three lists.
        ' encDeliverableNames gains a name only when its GUID is new, so position k in both
        ' collections refers to the same deliverable.
        encDeliverables = New Encyclopaedia 'from system
        encDeliverableNames = New Encyclopaedia 'from system
        encInputs = New Encyclopaedia 'from system
        'populate a filtered list of deliverables...
        'first inputs
        For intRow = 0 To lstIDEFInputs.Items.Count - 1
            strName = CType(lstIDEFInputs.Items.Item(intRow), DeliverableListItem).Name
            strGUID = CType(lstIDEFInputs.Items.Item(intRow), DeliverableListItem).UniqueID
            'add to a list of all linked inputs
            encInputs.Add(strGUID, strGUID)
            If Not encDeliverables.Contains(strGUID) Then
                encDeliverables.Add(strGUID, strGUID)
                encDeliverableNames.Add(strName, strName)  'to retrieve for message
            End If
        Next
        'then controls
        encControls = New Encyclopaedia
        For intRow = 0 To lstIDEFControls.Items.Count - 1
            strName = CType(lstIDEFControls.Items.Item(intRow), DeliverableListItem).Name
            strGUID = CType(lstIDEFControls.Items.Item(intRow), DeliverableListItem).UniqueID
            encControls.Add(strGUID, strGUID)
            If Not encDeliverables.Contains(strGUID) Then
                encDeliverables.Add(strGUID, strGUID)
                encDeliverableNames.Add(strName, strName) 'to retrieve for message
            End If
        Next

        'finally mechanisms
        encMechanisms = New Encyclopaedia
        For intRow = 0 To lstIDEFMechanisms.Items.Count - 1
            strName = CType(lstIDEFMechanisms.Items.Item(intRow), DeliverableListItem).Name
            strGUID = CType(lstIDEFMechanisms.Items.Item(intRow), DeliverableListItem).UniqueID
            encMechanisms.Add(strGUID, strGUID) 'for later
            If Not encDeliverables.Contains(strGUID) Then
                encDeliverables.Add(strGUID, strGUID)
                encDeliverableNames.Add(strName, strName) 'to retrieve for message
            End If
        Next
        'we then have a list of linked Deliverables...
        'iterate through Deliverables linked to this activity to see if included in multiple input types
        For intRow = 1 To encDeliverables.Count
            strGUID = CType(encDeliverables.Item(intRow), String)
            lngCount = 0
            'see if doubled up from input types
            If encInputs.Contains(strGUID) Then
                strType = "Input"
                lngCount = lngCount + 1
            End If
            If encControls.Contains(strGUID) Then
                If lngCount > 0 Then
                    strType = strType & ", Control"
                Else
                    strType = "Control"
                End If
                lngCount = lngCount + 1
            End If
            If encMechanisms.Contains(strGUID) Then
                If lngCount > 0 Then
                    strType = strType & ", Mechanism"
                Else
                    strType = "Mechanism"
                End If
                lngCount = lngCount + 1
            End If
            ' Example: a GUID found in the inputs and the mechanisms reaches lngCount 2 and
            ' strType "Input, Mechanism", and produces a single report naming that deliverable.
            If lngCount > 1 Then
                gEventProgress.ReportEvent("A Deliverable cannot be classified as more than one type of input. Inputs, Controls and Mechanisms are all types of input. The Deliverable '" & encDeliverableNames.Item(intRow) & "' is classified as a '" & strType & "'.", enumMessageType.trException)
            End If
        Next intRow
    End Sub

    ''' <summary>
    ''' Wraps a Deliverable so a list box shows its name through ToString, while code can still read
    ''' UniqueID and get the object back.
    ''' </summary>
    Private Class DeliverableListItem
        Implements IPNElementListItem

        Private mobjDeliverable As Deliverable

        Public Sub New(ByVal objDeliverable As Deliverable)
            mobjDeliverable = objDeliverable
        End Sub

        Public ReadOnly Property Deliverable() As Deliverable
            Get
                Return mobjDeliverable
            End Get
        End Property

        Public Overloads Overrides Function ToString() As String Implements IPNElementListItem.ToString
            Return mobjDeliverable.Name
        End Function

        Public ReadOnly Property Name() As String Implements IPNElementListItem.Name
            Get
                Return mobjDeliverable.Name
            End Get
        End Property

        Public ReadOnly Property UniqueID() As String Implements IPNElementListItem.UniqueID
            Get
                Return mobjDeliverable.UniqueID
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Decides whether the node properties can be shown. Under the default drill-down behaviour the
    ''' node's map file must be open; any other behaviour reads Node directly. On failure the tab
    ''' selection reverts and the reason is reported.
    ''' </summary>
    Private Function CanLoadNodeProperties() As Boolean

        Dim objNode As Node = Nothing
        Dim blnSuccess As Boolean
        Dim blnError As Boolean
        Dim strMsg As String = vbNullString

        Select Case g_ActivityObj.DrillDownBehaviour
            Case ElementBase.enumDrillDownBehaviour.trDrillDownDefault
                If g_ActivityObj.IsNodeFileOpen Then
                    objNode = g_ActivityObj.Node
                Else
                    strMsg = "The Map that may contain this Activity's corresponding Node is closed."
                    blnSuccess = False
                    ' blnError keeps the no-node check below from overwriting the closed-map
                    ' message.
                    blnError = True
                End If

            Case Else
                objNode = g_ActivityObj.Node
        End Select

        If Not blnError Then
            If objNode Is Nothing Then
                strMsg = "This Activity does not have a corresponding Node"
                blnSuccess = False
            Else
                blnSuccess = True
            End If
        End If

        If Not blnSuccess Then
            'reset the tab back
            TabControlSelectedIndex = intPreviousTab
            gEventProgress.ReportEvent(strMsg, enumMessageType.trException)
        End If

        CanLoadNodeProperties = blnSuccess

        objNode = Nothing
    End Function

    Private Sub TabControl1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabControl1.MouseMove
        ' Any mouse movement over the tab strip calls MouseOut.
        MouseOut()
    End Sub

    ''' <summary>
    ''' Logical tab numbers that stay fixed whether or not the IDEF0 tab is displayed.
    ''' TabControlSelectedIndex converts between these and the physical index.
    ''' </summary>
    Private Enum ActivityTabs
        tabGeneral = 0
        tabIDEF0 = 1
        tabConxPoints = 2
        tabNavigation = 3
        tabProperties = 4
        tabNodeProperties = 5
        tabRoleClarity = 6
    End Enum

    ''' <summary>
    ''' When the IDEF0 tab is hidden, every physical index from 1 upward is one lower than its
    ''' logical number. Physical 2 therefore reads as 3, tabNavigation, and setting
    ''' tabNodeProperties (5) selects physical 4.
    ''' </summary>
    Private Property TabControlSelectedIndex() As Integer
        Get
            Dim intSelectedIndex As Integer

            intSelectedIndex = TabControl1.SelectedIndex
            If mblnIDEFVisible = True Then
                ' Assigning to the property's own name inside Get sets the value returned.
                TabControlSelectedIndex = intSelectedIndex
            Else
                'except for General and IDEF0 tabs, add 1 to SelectedIndex if SelectedIndex>1....
                If intSelectedIndex < 1 Then
                    TabControlSelectedIndex = intSelectedIndex
                Else
                    TabControlSelectedIndex = intSelectedIndex + 1
                End If
            End If


        End Get
        Set(ByVal Value As Integer)

            If mblnIDEFVisible = True Then
                TabControl1.SelectedIndex = Value
            Else
                ' While the IDEF0 tab is hidden, setting tabIDEF0 (1) selects physical 0, the
                ' General tab.
                If Value < 1 Then
                    TabControl1.SelectedIndex = Value
                Else
                    TabControl1.SelectedIndex = Value - 1
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Shows menu Properties on right mouse button clicked on a property.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Overloads Sub vgridProperties_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles vgridProperties.MouseDown
        ' vgridNodeProperties below shares this same mnuPropertiesContext menu.
        ShowPropRightMouseMenu(CType(sender, VGridControl), e, Me.mnuPropertiesContext)
    End Sub

    Private Sub vgridProperties_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles vgridProperties.Enter
        ' Giving focus to either property grid calls HideAddUser.
        HideAddUser()
    End Sub

    Private Sub vgridProperties_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles vgridProperties.MouseMove
        ' Hovering over either grid shows the same properties prompt through SetPrompt.
        SetPrompt(c_strPromptLabel_Properties, c_strPromptText_Properties)
    End Sub

    Private Sub vgridNodeProperties_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles vgridNodeProperties.MouseDown
        ShowPropRightMouseMenu(CType(sender, VGridControl), e, Me.mnuPropertiesContext)
    End Sub

    Private Sub vgridNodeProperties_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles vgridNodeProperties.MouseMove
        SetPrompt(c_strPromptLabel_Properties, c_strPromptText_Properties)
    End Sub

    Private Sub vgridNodeProperties_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles vgridNodeProperties.Enter
        HideAddUser()
    End Sub

    '/// <summary>
    '/// Method to move Available Roles into Responsibility list
    '/// </summary>
    Private Sub CmdRAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdRAdd.Click

        Dim intRow As Integer
        ' Each selected role is copied and also stays in lstAvailableRoles. Items.Contains
        ' compares items by equality, so a role already in the target list is skipped.
        For intRow = 0 To lstAvailableRoles.SelectedItems.Count - 1
            If Not lstResponsibility.Items.Contains(lstAvailableRoles.SelectedItems.Item(intRow)) Then
                lstResponsibility.Items.Add(lstAvailableRoles.SelectedItems.Item(intRow))
            End If
        Next intRow

    End Sub

    '/// <summary>
    '/// Method to enable/Disable Add buttons, based on selection of Available Roles
    '/// </summary>
    Private Sub lstAvailableRoles_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAvailableRoles.SelectedIndexChanged

        ' All four add buttons share one enabled state, because each copies the same
        ' lstAvailableRoles selection.
        If lstAvailableRoles.SelectedItems.Count > 0 Then
            CmdRAdd.Enabled = True
            CmdAAdd.Enabled = True
            CmdCAdd.Enabled = True
            CmdIAdd.Enabled = True
        Else
            CmdRAdd.Enabled = False
            CmdAAdd.Enabled = False
            CmdCAdd.Enabled = False
            CmdIAdd.Enabled = False

        End If

    End Sub

    '/// <summary>
    '/// Method to enable/Disable Remove button, based on selection of Responsibility Roles
    '/// </summary>
    Private Sub lstResponsibility_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstResponsibility.SelectedIndexChanged

        If lstResponsibility.SelectedItems.Count > 0 Then
            CmdRDel.Enabled = True
        Else
            CmdRDel.Enabled = False
        End If
    End Sub

    '/// <summary>
    '/// Method to remove selected Roles from the Responsibility list
    '/// </summary>
    Private Sub CmdRDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdRDel.Click

        Dim intRow As Integer

        ' Walking backward means RemoveAt never shifts an item that is still to be visited. A
        ' forward walk would skip the item after each removal.
        For intRow = lstResponsibility.Items.Count - 1 To 0 Step -1S
            If lstResponsibility.GetSelected(intRow) = True Then
                lstResponsibility.Items.RemoveAt(intRow)
            End If
        Next intRow

    End Sub

    '/// <summary>
    '/// Method to move Available Roles into Accountability list
    '/// </summary>
    Private Sub CmdAAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAAdd.Click

        Dim intRow As Integer
        ' Uses the same copy-and-skip-duplicates rule as the Responsibility add, here for
        ' lstAccountability.
        For intRow = 0 To lstAvailableRoles.SelectedItems.Count - 1
            If Not lstAccountability.Items.Contains(lstAvailableRoles.SelectedItems.Item(intRow)) Then
                lstAccountability.Items.Add(lstAvailableRoles.SelectedItems.Item(intRow))
            End If
        Next intRow

    End Sub

    '/// <summary>
    '/// Method to move Available Roles into Consulted list
    '/// </summary>
    Private Sub CmdCAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCAdd.Click

        Dim intRow As Integer
        ' Uses the same rule again for lstConsulted.
        For intRow = 0 To lstAvailableRoles.SelectedItems.Count - 1
            If Not lstConsulted.Items.Contains(lstAvailableRoles.SelectedItems.Item(intRow)) Then
                lstConsulted.Items.Add(lstAvailableRoles.SelectedItems.Item(intRow))
            End If
        Next intRow

    End Sub

    '/// <summary>
    '/// Method to move Available Roles into Informed list
    '/// </summary>
    Private Sub CmdIAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdIAdd.Click

        Dim intRow As Integer
        ' Uses the same rule again for lstInformed.
        For intRow = 0 To lstAvailableRoles.SelectedItems.Count - 1
            If Not lstInformed.Items.Contains(lstAvailableRoles.SelectedItems.Item(intRow)) Then
                lstInformed.Items.Add(lstAvailableRoles.SelectedItems.Item(intRow))
            End If
        Next intRow

    End Sub

    '/// <summary>
    '/// Method to remove selected Roles from the Accountability list
    '/// </summary>
    Private Sub CmdADel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdADel.Click

        Dim intRow As Integer
        ' Removes selected items in reverse order, for the same reason as the Responsibility
        ' delete.
        For intRow = lstAccountability.Items.Count - 1 To 0 Step -1S
            If lstAccountability.GetSelected(intRow) = True Then
                lstAccountability.Items.RemoveAt(intRow)
            End If
        Next intRow

    End Sub

    '/// <summary>
    '/// Method to remove selected Roles from the Consulted list
    '/// </summary>
    Private Sub CmdCDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCDel.Click

        Dim intRow As Integer
        ' Removes selected items in reverse order here too.
        For intRow = lstConsulted.Items.Count - 1 To 0 Step -1S
            If lstConsulted.GetSelected(intRow) = True Then
                lstConsulted.Items.RemoveAt(intRow)
            End If
        Next intRow
    End Sub

    '/// <summary>
    '/// Method to remove selected Roles from the Informed list
    '/// </summary>
    Private Sub CmdIDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdIDel.Click

        Dim intRow As Integer

        ' Removes selected items in reverse order here too.
        For intRow = lstInformed.Items.Count - 1 To 0 Step -1S
            If lstInformed.GetSelected(intRow) = True Then
                lstInformed.Items.RemoveAt(intRow)
            End If
        Next intRow

    End Sub

    '/// <summary>
    '/// Method to enable/Disable Remove button, based on selection of Accountability Roles
    '/// </summary>
    Private Sub lstAccountability_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAccountability.SelectedIndexChanged

        ' Each list enables only its own remove button.
        If lstAccountability.SelectedItems.Count > 0 Then
            CmdADel.Enabled = True
        Else
            CmdADel.Enabled = False
        End If
    End Sub

    '/// <summary>
    '/// Method to enable/Disable Remove button, based on selection of Consulted Roles
    '/// </summary>
    Private Sub lstConsulted_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstConsulted.SelectedIndexChanged

        If lstConsulted.SelectedItems.Count > 0 Then
            CmdCDel.Enabled = True
        Else
            CmdCDel.Enabled = False
        End If
    End Sub

    '/// <summary>
    '/// Method to enable/Disable Remove button, based on selection of Informed Roles
    '/// </summary>
    Private Sub lstInformed_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInformed.SelectedIndexChanged

        If lstInformed.SelectedItems.Count > 0 Then
            CmdIDel.Enabled = True
        Else
            CmdIDel.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' This method will extract all the values of roles from listbox & stores it into ShapeSheet function fields
    ''' </summary>
    Public Sub SaveRoles()
        Dim strPropName As String
        Dim strPropDesc As String
        Dim strcurrentProp As String = Nothing


        ' Only PropertyNameInvalidException is caught at this level. SaveRolesinShapeSheet handles
        ' SystemException itself, so a failure in one role normally doesn't stop the rest.
        Try
            ' Each role is stored under a property whose name and description are the same word.
            strPropName = "Responsibility"
            strPropDesc = "Responsibility"
            SaveRolesinShapeSheet(strPropName, strPropDesc, lstResponsibility)

            strPropName = "Accountability"
            strPropDesc = "Accountability"
            SaveRolesinShapeSheet(strPropName, strPropDesc, lstAccountability)

            strPropName = "Consulted"
            strPropDesc = "Consulted"
            SaveRolesinShapeSheet(strPropName, strPropDesc, lstConsulted)

            strPropName = "Informed"
            strPropDesc = "Informed"
            SaveRolesinShapeSheet(strPropName, strPropDesc, lstInformed)

        Catch ex As PropertyNameInvalidException
            gEventProgress.RaiseUnanticipatedException("Failure to Update Property", ex)
        Finally
        End Try


    End Sub

    ''' <summary>
    ''' save roles in shape sheet
    ''' </summary>
    ''' <param name="strpropname"></param>
    ''' <param name="strdescription"></param>
    ''' <param name="lstbox"></param>
    ''' <remarks></remarks>
    Private Sub SaveRolesinShapeSheet(ByVal strpropname As String, ByVal strdescription As String, ByVal lstbox As ListBox)
        ' blnChangeFound is set only when the joined list differs from what mcolProperties already
        ' holds.
        Dim blnChangeFound As Boolean = False
        Dim enmVisioDatatype As ProcessNavigatorConstants.enumVisioDataTypes
        Dim strCurrentValue As String = Nothing

        Try
            ' Items are joined with ";" from last to first, so a list of A, B, C becomes "C;B;A".
            ' An empty list leaves strCurrentValue as Nothing.
            For intRow As Integer = lstbox.Items.Count - 1 To 0 Step -1

                'capture the concatenated value of specified property from Listbox
                If strCurrentValue = "" Then
                    strCurrentValue = CStr(lstbox.Items.Item(intRow))
                Else
                    strCurrentValue = strCurrentValue & ";" & lstbox.Items.Item(intRow)
                End If

            Next intRow

            ' An existing property counts as changed when either its value or its description
            ' differs. For a missing property only a non-empty joined string counts, so an empty
            ' list records no change.
            If mcolProperties.Contains(strpropname) Then
                If mcolProperties.Item(strpropname).Value <> strCurrentValue Then
                    blnChangeFound = True
                ElseIf mcolProperties.Item(strpropname).Description <> strdescription Then
                    blnChangeFound = True
                End If
            Else
                If strCurrentValue <> String.Empty Then blnChangeFound = True
            End If

            If blnChangeFound Then
                ' Writing the value also sets the description and marks the property visible.
                With mcolProperties.Item(strpropname)
                    .Value = strCurrentValue
                    .Description = strdescription
                    .Visible = True
                    .VisioDataType = enmVisioDatatype
                End With
            End If

        Catch ex As SystemException
            gEventProgress.RaiseUnanticipatedException("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This method will retreive values from ShapeSheet for following fields
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RetrieveShapeSheetPropertiesforRoles(ByRef objProperties As Common.ProcessObjects.Properties, ByRef pbarProgress As ProgressBar)

        Dim objProperty As Common.ProcessObjects.Property

        Try
            ' The progress bar spans every property passed in, not just the roles, and is hidden
            ' again once the loop ends.
            pbarProgress.Minimum = 0

            pbarProgress.Value = 0

            pbarProgress.Maximum = objProperties.Count

            pbarProgress.Visible = True

            For Each objProperty In objProperties
                Dim strName As String, strValue As String, strPropDescription As String, blnVisible As Boolean
                With objProperty
                    strName = .Name
                    strValue = .Value
                    strPropDescription = .Description
                    blnVisible = .Visible
                End With

                ' Both the value and the description pass through GetAmendedStringValue before any
                ' name test.
                strValue = GetAmendedStringValue(strValue)
                strPropDescription = GetAmendedStringValue(strPropDescription)

                ' Names are compared upper-cased, so case doesn't matter. Other properties are
                ' skipped but still advance the progress bar. Items are added to whatever the
                ' lists already hold; nothing is cleared here.
                If UCase(strName) = "RESPONSIBILITY" Or UCase(strName) = "ACCOUNTABILITY" Or UCase(strName) = "CONSULTED" Or UCase(strName) = "INFORMED" Then
                    AddRowOrSetValueforRoles(strName, strValue, False, strPropDescription, blnVisible)
                End If

                pbarProgress.Value = pbarProgress.Value + 1

            Next objProperty

            pbarProgress.Value = pbarProgress.Maximum

            pbarProgress.Visible = False

        Catch ex As SystemException
            gEventProgress.RaiseUnanticipatedException("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds value of each role into respective list box
    ''' </summary>
    ''' <param name="strPropName"></param>
    ''' <param name="strPropValue"></param>
    ''' <param name="blnFocused"></param>
    ''' <param name="strPropDescription"></param>
    ''' <param name="blnVisible"></param>
    ''' <remarks></remarks>
    Public Sub AddRowOrSetValueforRoles(ByRef strPropName As String, ByRef strPropValue As String, ByRef blnFocused As Boolean, Optional ByVal strPropDescription As String = "", Optional ByVal blnVisible As Boolean = True)

        Try
            Dim strSplitvalue As String()

            ' An empty value adds nothing.
            If strPropValue <> "" Then
                ' Splitting on ";" means "Manager;Clerk" adds two items in that order. "A;;B"
                ' yields an empty middle item, which is added like any other.
                strSplitvalue = Split(strPropValue, ";")

                ' The property name is matched upper-cased against each of the four roles to pick
                ' the target list. A name matching none of them adds nothing.
                If UCase(strPropName) = "RESPONSIBILITY" Then
                    For intSplitCountLoop As Integer = 0 To strSplitvalue.Length - 1
                        lstResponsibility.Items.Add(strSplitvalue(intSplitCountLoop))
                    Next
                End If

                If UCase(strPropName) = "ACCOUNTABILITY" Then
                    For intSplitCountLoop As Integer = 0 To strSplitvalue.Length - 1
                        lstAccountability.Items.Add(strSplitvalue(intSplitCountLoop))
                    Next
                End If

                If UCase(strPropName) = "CONSULTED" Then
                    For intSplitCountLoop As Integer = 0 To strSplitvalue.Length - 1
                        lstConsulted.Items.Add(strSplitvalue(intSplitCountLoop))
                    Next
                End If

                If UCase(strPropName) = "INFORMED" Then
                    For intSplitCountLoop As Integer = 0 To strSplitvalue.Length - 1
                        lstInformed.Items.Add(strSplitvalue(intSplitCountLoop))
                    Next
                End If

            End If

        Catch ex As SystemException
            ' Any SystemException raised while adding items is reported with an empty message.
            gEventProgress.RaiseUnanticipatedException("", ex)
        End Try
    End Sub

End Class
