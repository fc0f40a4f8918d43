' Fills the deliverable properties form from the shared g_DeliverableObj and writes the navigation
' choices back to it. LoadGeneralTab fills the General tab with no load flag check. The
' connection-point, navigation and properties tabs load only when first selected, and each has its
' own mblnLoaded flag. Every loader drives pbarDeliverable and the wait cursor the same way: reset
' the bar, set a maximum, step per item, then jump to the maximum and hide the bar. The drill-down
' option buttons pass through ToggleFrameEnabled, ToggleAdvancedOptions and EnableSubAddress to
' keep the address boxes in step with the chosen behaviour, and UpdateNavigationProperties reads
' those same controls back.
Imports System.ComponentModel

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports VGridControl = DevExpress.XtraVerticalGrid.VGridControl


Partial Friend Class frmDeliverableProperties
    Inherits System.Windows.Forms.Form


#Region "Private Methods"

    ''' <summary>
    ''' Each loader sets its mblnLoaded flag at the end, so a tab is filled only on its first
    ''' selection and later visits keep whatever the user has edited there. Tabs other than these
    ''' three are not loaded from this handler.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles TabControl1.SelectedIndexChanged

        Select Case TabControl1.SelectedIndex
            Case DeliverableTabs.tabConxPoints
                'connection points tab
                If Me.mblnLoadedConXPoints = False Then LoadConxPointsTab()
            Case DeliverableTabs.tabNavigation
                'navigation tab
                If Me.mblnLoadedNavigation = False Then LoadNavigationTab()
            Case DeliverableTabs.tabProperties
                'properties tab
                If Me.mblnLoadedProperties = False Then LoadPropertiesTab()
        End Select

    End Sub

    Private Sub LoadGeneralTab()
        'Purpose : Load General tab

        Dim lngCount As Short
        Dim colInputs As Collection
        Dim colOutputs As Collection
        Dim colCustomers As Collection
        Dim intActivitiesToLoad As Integer

        With pbarDeliverable
            'Initialisation
            .Minimum = 0
            .Value = 0
            .Visible = True
        End With
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        colInputs = g_DeliverableObj.MapPage.Activities
        ' The maximum starts at 13 fixed steps plus one per map-page activity. Supplier and
        ' customer counts are added once those collections are read, so the seven fixed increments
        ' and the per-item increments below stay within it. For example, 5 activities, 2 suppliers
        ' and 3 customers give 13 + 5 + 2 + 3 = 23.
        intActivitiesToLoad = 13 + colInputs.Count
        pbarDeliverable.Maximum = intActivitiesToLoad
        If colInputs.Count >= 10 Then pbarDeliverable.Visible = True

        colOutputs = g_DeliverableObj.Suppliers
        pbarDeliverable.Value += 1

        colCustomers = g_DeliverableObj.Customers
        pbarDeliverable.Value += 1

        ' colProperties is a form-level field, and the description lookup below reads from it.
        colProperties = g_DeliverableObj.Properties
        pbarDeliverable.Maximum += colOutputs.Count + colCustomers.Count

        'Name
        txtName.Text = g_DeliverableObj.Name

        'Parent
        SetPotentialParents()
        If g_DeliverableObj.Parent IsNot Nothing Then cboParent.Text = GetAmendedStringValue(g_DeliverableObj.Parent.Name)
        ' With no candidate parents from SetPotentialParents, the combo is disabled rather than
        ' left empty.
        If cboParent.Items.Count = 0 Then cboParent.Enabled = False
        pbarDeliverable.Value += 1

        'Description
        txtDescription.Text = GetAmendedStringValue(colProperties(c_strPromptLabel_Description, True, True).Value)
        pbarDeliverable.Value += 1

        'Internal/External
        Select Case g_DeliverableObj.InternalStatus
            ' Any other InternalStatus value leaves both option buttons as they were.
            Case Deliverable.trInternalStatus.trInternal
                optInternal.Checked = True
                optExternal.Checked = False
            Case Deliverable.trInternalStatus.trExternal
                optInternal.Checked = False
                optExternal.Checked = True
        End Select
        pbarDeliverable.Value += 1

        'Format
        If g_DeliverableObj.ViewFormat = True Then
            chkFormat.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkFormat.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        pbarDeliverable.Value += 1

        txtFormat.Text = g_DeliverableObj.Format
        pbarDeliverable.Value += 1

        ' Without a format shape, the format text (already filled above), its label and the
        ' checkbox are disabled. The text box takes the OLE colour value this file uses for
        ' disabled boxes.
        If g_DeliverableObj.FormatShapeExists = False Then
            txtFormat.Enabled = False
            lblFormat.Enabled = False
            txtFormat.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
            chkFormat.Enabled = False
        End If

        ' The deliverable collections are indexed from 1, hence the loops from 1 to Count.
        ' listOtherActivities receives every map-page activity and is the source list that
        ' AddSupplierToListBoxes and AddCustomerToListBoxes copy from.
        For lngCount = 1 To colInputs.Count
            listOtherActivities.Items.Add(New ActivityListItem(colInputs(lngCount)))
            pbarDeliverable.Value += 1
        Next

        For lngCount = 1 To colOutputs.Count
            listSuppliers.Items.Add(New ActivityListItem(colOutputs(lngCount)))
            pbarDeliverable.Value += 1
        Next

        For lngCount = 1 To colCustomers.Count
            listCustomers.Items.Add(New ActivityListItem(colCustomers(lngCount)))
            pbarDeliverable.Value += 1
        Next

        ' bChange_Parent is cleared only after cboParent has been filled and set, so loading ends
        ' with no parent change recorded.
        Me.bChange_Parent = False
        ' Jumping to the maximum covers the fixed steps that were not stepped individually.
        pbarDeliverable.Value = pbarDeliverable.Maximum
        Me.mblnLoadedGeneral = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        pbarDeliverable.Visible = False
    End Sub

    ''' <summary>
    ''' Converts a TrackBar position to a logical count. A vertical bar counts from the bottom up,
    ''' so with Maximum 10 a Value of 3 gives 10 + 1 - 3 = 8.
    ''' </summary>
    Private Function GetSliderValue(ByRef sldSlider As System.Windows.Forms.TrackBar) As Integer

        'Returns actual slider values for horizontal
        'and vertical sliders.
        'With vertical sliders, lowest physical
        'point on slider = max value.

        If sldSlider.Orientation = Orientation.Vertical Then
            GetSliderValue = sldSlider.Maximum + 1 - sldSlider.Value
        Else
            GetSliderValue = sldSlider.Value
        End If

    End Function

    ''' <summary>
    ''' Applies the vertical inversion and then clamps to the bar's range. With Minimum 0 and
    ''' Maximum 10, intValue 8 gives 3, intValue 0 gives 11 clamped to 10, and intValue 20 gives -9
    ''' clamped to 0.
    ''' </summary>
    Private Sub SetSliderValue(ByRef sldSlider As System.Windows.Forms.TrackBar, intValue As Integer)

        'Sets slider value, irrespective of orientation

        If sldSlider.Orientation = Orientation.Vertical Then
            sldSlider.Value = System.Math.Max(sldSlider.Minimum, System.Math.Min(sldSlider.Maximum + 1 - intValue, sldSlider.Maximum))
        Else
            sldSlider.Value = System.Math.Max(sldSlider.Minimum, System.Math.Min(intValue, sldSlider.Maximum))
        End If

    End Sub

    ''' <summary>
    ''' The 13 progress steps are three per side for four sides plus one for the picture. Each step
    ''' is capped with Math.Min so the bar can never exceed its maximum.
    ''' </summary>
    Private Sub LoadConxPointsTab()
        'Purpose : Load ConxPoints tab

        Dim lngConxCount As Integer
        Dim lngConnectionPoints As Integer
        Dim Resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly)

        pbarDeliverable.Minimum = 0
        pbarDeliverable.Value = 0
        pbarDeliverable.Maximum = 13

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        pbarDeliverable.Visible = True
        ' The connection-point image is loaded once. The same Image object is then assigned to
        ' entries 2 through 40, so mImgConx must hold indexes 1 to 40.
        mImgConx(1).Image = Resources.GetObject("ConxPoint")

        For lngConxCount = 2 To 40
            mImgConx(lngConxCount).Image = mImgConx(1).Image
        Next lngConxCount

        'Work out top values
        Call InitialiseTopPos()

        'Work out left values
        Call InitialiseLeftPos()

        'Work out right values
        Call InitialiseRightPos()

        'Work out bottom values
        Call InitialiseBottomPos()

        ' The Initialise...Pos calls run before any slider is touched, and the four sides are then
        ' handled in the same order: top, right, bottom, left.
        mlngConnectionPointsTop = g_DeliverableObj.ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.sstop)
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)
        ' The used count is read only when the side has connection points; with zero,
        ' mlngUsedConnectionPointsTop keeps its previous value.
        If mlngConnectionPointsTop > 0 Then mlngUsedConnectionPointsTop = g_DeliverableObj.UsedConnectionPointCount(ProcessNavigatorConstants.ShapeSides.sstop)
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)
        lngConnectionPoints = GetSliderValue(sldTop)
        ' Setting a TrackBar to the Value it already has changes nothing. So when the slider
        ' already shows the stored count, sldTop_Change is called directly so that its work still
        ' runs; otherwise SetSliderValue moves the slider.
        If lngConnectionPoints = mlngConnectionPointsTop Then
            sldTop_Change(sldTop, New System.EventArgs())
        Else
            Call SetSliderValue(sldTop, mlngConnectionPointsTop)
        End If
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)

        ' Right, bottom and left repeat the top side's three steps with their own fields and
        ' sliders.
        mlngConnectionPointsRight = g_DeliverableObj.ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssRight)
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)
        If mlngConnectionPointsRight > 0 Then mlngUsedConnectionPointsRight = g_DeliverableObj.UsedConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssRight)
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)
        lngConnectionPoints = GetSliderValue(sldRight)
        If lngConnectionPoints = mlngConnectionPointsRight Then
            sldRight_Change(sldRight, New System.EventArgs())
        Else
            Call SetSliderValue(sldRight, mlngConnectionPointsRight)
        End If
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)

        mlngConnectionPointsBottom = g_DeliverableObj.ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssBottom)
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)
        If mlngConnectionPointsBottom > 0 Then mlngUsedConnectionPointsBottom = g_DeliverableObj.UsedConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssBottom)
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)
        lngConnectionPoints = GetSliderValue(sldBottom)
        If lngConnectionPoints = mlngConnectionPointsBottom Then
            sldBottom_Change(sldBottom, New System.EventArgs())
        Else
            Call SetSliderValue(sldBottom, mlngConnectionPointsBottom)
        End If
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)

        mlngConnectionPointsLeft = g_DeliverableObj.ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssLeft)
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)
        If mlngConnectionPointsLeft > 0 Then mlngUsedConnectionPointsLeft = g_DeliverableObj.UsedConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssLeft)
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)
        lngConnectionPoints = GetSliderValue(sldLeft)
        If lngConnectionPoints = mlngConnectionPointsLeft Then
            sldLeft_Change(sldLeft, New System.EventArgs())
        Else
            Call SetSliderValue(sldLeft, mlngConnectionPointsLeft)
        End If
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)

        ' The picture follows optInternal, which LoadGeneralTab sets. The General tab must
        ' therefore be loaded before this one for the picture to match the deliverable.
        If optInternal.Checked Then
            picDeliverable.BackgroundImage = Resources.GetObject("VisioInternalDeliverable")
        Else
            picDeliverable.BackgroundImage = Resources.GetObject("VisioExternalDeliverable")
        End If
        pbarDeliverable.Value = System.Math.Min(pbarDeliverable.Value + 1, pbarDeliverable.Maximum)

        Me.mblnLoadedConXPoints = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        pbarDeliverable.Value = pbarDeliverable.Maximum
        pbarDeliverable.Visible = False
    End Sub

    Private Sub LoadNavigationTab()
        'Purpose : Load Navigation tab
        pbarDeliverable.Minimum = 0
        pbarDeliverable.Value = 0
        pbarDeliverable.Maximum = 2

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        pbarDeliverable.Visible = True
        ' Relative is checked by default and is unchecked below only when a stored address turns
        ' out to be absolute.
        chkRelative.CheckState = System.Windows.Forms.CheckState.Checked

        pbarDeliverable.Value += 1

        Dim objDeliverable As Deliverable
        objDeliverable = g_DeliverableObj
        With objDeliverable
            Select Case .DrillDownBehaviour
                Case ElementBase.enumDrillDownBehaviour.trDrillDownDefault
                    optDDDefault.Checked = True
                Case ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink
                    txtAddress.Text = .HyperlinkAddress
                    txtSubaddress.Text = .HyperlinkSubAddress
                    ' Only the first hyperlink supplies the new-window flag. If there are no
                    ' hyperlinks, chkNewWindow keeps its state.
                    If .Hyperlinks.Count > 0 Then chkNewWindow.Checked = .Hyperlinks(1).NewWindow
                    ' Document is checked before Advanced, and the order matters. If Advanced came
                    ' first, its handler would find neither sub-option set, check External, and
                    ' ToggleAdvancedOptions(True) would clear the address and subaddress just
                    ' loaded.
                    optDDDocument.Checked = True
                    optDDAdvanced.Checked = True
                    If txtAddress.Text <> "" Then
                        If FileSupport.IsRelativePath(txtAddress.Text) = True Then
                            chkRelative.CheckState = System.Windows.Forms.CheckState.Checked
                        Else
                            chkRelative.CheckState = System.Windows.Forms.CheckState.Unchecked
                        End If
                    End If
                Case ElementBase.enumDrillDownBehaviour.trDrillDownExternal
                    ' Same order for External: ToggleAdvancedOptions(True) clears only the
                    ' document boxes, so the loaded txtExternal value survives when Advanced is
                    ' then checked.
                    txtExternal.Text = .HyperlinkAddress
                    optDDExternal.Checked = True
                    optDDAdvanced.Checked = True
                    If txtExternal.Text <> "" Then
                        If FileSupport.IsRelativePath(txtExternal.Text) = True Then
                            chkRelative.CheckState = System.Windows.Forms.CheckState.Checked
                        Else
                            chkRelative.CheckState = System.Windows.Forms.CheckState.Unchecked
                        End If
                    End If
                ' Any unrecognised behaviour is shown as Default.
                Case Else
                    optDDDefault.Checked = True
            End Select
        End With
        pbarDeliverable.Value += 1

        objDeliverable = Nothing
        Me.mblnLoadedNavigation = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        pbarDeliverable.Visible = False
    End Sub

    Private Sub LoadPropertiesTab()
        'Purpose : Load properties tab


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The grid and the shared progress bar are handed to LoadXMLPropertiesTab, which fills the
        ' grid from the deliverable's Properties collection.
        LoadXMLPropertiesTab(g_DeliverableObj.Properties, vgridProperties, pbarDeliverable, ProcessNavigatorConstants.ShapeType.trDeliverable)
        Me.HideAddUser()
        Me.mblnLoadedProperties = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub AddSupplierToListBoxes()

        'Purpose: Add an input to the listboxes
        Dim lngCount As Short

        ' Each selected activity is copied to listSuppliers unless an item with the same UniqueID
        ' is already there. Its selection is cleared either way, so the add button is disabled
        ' afterwards.
        For lngCount = 0 To listOtherActivities.Items.Count - 1
            If listOtherActivities.GetSelected(lngCount) = True Then
                If CheckIfItemExistsInListbox(listSuppliers, CType(listOtherActivities.Items.Item(lngCount), ActivityListItem).UniqueID) = False Then
                    listSuppliers.Items.Add(CType(listOtherActivities.Items.Item(lngCount), ActivityListItem))
                End If
                listOtherActivities.SetSelected(lngCount, False)
            End If
        Next
        cmdInAdd.Enabled = False
    End Sub

    Private Sub AddCustomerToListBoxes()

        'Purpose: Add an output to the listboxes
        Dim lngCount As Short

        ' Same rules as for suppliers, checked against listCustomers.
        For lngCount = 0 To listOtherActivities.Items.Count - 1
            If listOtherActivities.GetSelected(lngCount) = True Then
                If CheckIfItemExistsInListbox(listCustomers, CType(listOtherActivities.Items.Item(lngCount), ActivityListItem).UniqueID) = False Then
                    listCustomers.Items.Add(CType(listOtherActivities.Items.Item(lngCount), ActivityListItem))
                End If
                listOtherActivities.SetSelected(lngCount, False)
            End If
        Next
        cmdOutAdd.Enabled = False
    End Sub

    Private Sub RemoveCustomerFromListBoxes()

        'Purpose: Delete an output from the listboxes
        Dim lngCount As Short

        ' The loop runs backwards so that RemoveAt never shifts items still waiting to be checked.
        ' Going forwards, the item after each removed one would be skipped.
        For lngCount = listCustomers.Items.Count - 1 To 0 Step -1
            If listCustomers.GetSelected(lngCount) = True Then
                listCustomers.Items.RemoveAt(lngCount)
            End If
        Next
        cmdOutDel.Enabled = False
    End Sub

    Private Sub RemoveSupplierFromListBoxes()

        'Purpose: Delete an input from the listboxes
        Dim lngCount As Short

        ' Backwards for the same reason as the customer list.
        For lngCount = listSuppliers.Items.Count - 1 To 0 Step -1
            If listSuppliers.GetSelected(lngCount) = True Then
                listSuppliers.Items.RemoveAt(lngCount)
            End If
        Next
        cmdInDel.Enabled = False
    End Sub

    ''' <summary>
    ''' Opening the Add menu does exactly what clicking it does; the Delete menu below follows the
    ''' same pattern.
    ''' </summary>
    Public Sub mnuAdd_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuAdd.Popup
        mnuAdd_Click(eventSender, eventArgs)
    End Sub

    Public Sub mnuAdd_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuAdd.Click

        ' The grid is set to a fixed height of 289 while the user-property entry controls are
        ' enabled and given focus.
        vgridProperties.Height = 289
        lblUserProperty.Enabled = True
        txtUserProperty.Enabled = True
        cmdAdd.Enabled = True
        cmdHide.Enabled = True
        txtUserProperty.Focus()

    End Sub

    Public Sub mnuDelete_Popup(eventSender As Object, eventArgs As EventArgs) Handles mnuDelete.Popup
        mnuDelete_Click(eventSender, eventArgs)
    End Sub

    Public Sub mnuDelete_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuDelete.Click

        DeleteUserProp(vgridProperties, colDeletedProperties)
    End Sub

    Private Sub ToggleFrameEnabled(ByRef blnEnabled As Boolean)

        fraAdvanced.Enabled = blnEnabled
        optDDExternal.Enabled = blnEnabled
        optDDDocument.Enabled = blnEnabled
        ' When the parent map does not exist on disk, chkRelative stays disabled whatever
        ' blnEnabled is.
        If g_DeliverableObj.ParentMap.ExistsOnDisk = False Then
            chkRelative.Enabled = False
        Else
            chkRelative.Enabled = blnEnabled
        End If

        ' When enabling, the rest is left to ToggleAdvancedOptions according to the current
        ' External choice. Disabling clears all three address boxes, so switching to Default
        ' discards any address typed in.
        If blnEnabled Then
            Call ToggleAdvancedOptions((optDDExternal.Checked))
        Else
            'Clear text boxes
            txtAddress.Text = vbNullString
            txtSubaddress.Text = vbNullString
            txtExternal.Text = vbNullString

            'Disable controls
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
    ''' Only one address group is active at a time. External enables txtExternal and its button, and
    ''' Document enables the address and subaddress controls and the new-window check. The group
    ''' being switched away from has its text cleared. The boxes take the two OLE colour values used
    ''' throughout this file, one when enabled and one when disabled.
    ''' </summary>
    Private Sub ToggleAdvancedOptions(ByRef blnExternal As Boolean)
        If blnExternal Then
            txtAddress.Text = vbNullString
            txtSubaddress.Text = vbNullString
        Else
            txtExternal.Text = vbNullString
        End If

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
        txtAddress.Enabled = Not blnExternal
        EnableSubAddress(Not blnExternal)
        cmdAddress.Enabled = Not blnExternal
        chkNewWindow.Enabled = Not blnExternal
    End Sub

    Private Sub EnableSubAddress(blnEnabled As Boolean)
        'Enabled/disables subaddress label/text/cmd

        lblSubAddress.Enabled = blnEnabled
        If blnEnabled Then
            txtSubaddress.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483643)
        Else
            txtSubaddress.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
        End If
        txtSubaddress.Enabled = blnEnabled
        ' Compared in upper case. The subaddress browse button is enabled only for addresses
        ' ending in VDX, VSDM or VSDX, and stays disabled for anything else even when blnEnabled
        ' is True.
        If txtAddress.Text.ToUpper.EndsWith("VDX") Or txtAddress.Text.ToUpper.EndsWith("VSDM") Or txtAddress.Text.ToUpper.EndsWith("VSDX") Then
            cmdSubAddress.Enabled = blnEnabled
        Else
            cmdSubAddress.Enabled = False
        End If
    End Sub

    Private Sub optDDAdvanced_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles optDDAdvanced.CheckedChanged

        ' Acts only when Advanced becomes checked. If neither sub-option is chosen, External is
        ' picked first, so ToggleFrameEnabled then applies ToggleAdvancedOptions(True).
        If eventSender.Checked Then
            'Advanced options selected
            If optDDExternal.Checked = False And optDDDocument.Checked = False Then
                optDDExternal.Checked = True
            End If
            ToggleFrameEnabled(True)
        End If

    End Sub

    Private Sub optDDAdvanced_MouseMove(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles optDDAdvanced.MouseMove
        ' Each MouseMove handler in this file passes its own pair of prompt label and text
        ' constants to SetPrompt.
        Dim _strLabel = c_mstrPromptLabel_Advanced
        Dim _strText = c_mstrPromptText_Advanced

        SetPrompt(_strLabel, _strText)
    End Sub

    Private Sub optDDDefault_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles optDDDefault.CheckedChanged

        ' Choosing Default disables the advanced frame and, through ToggleFrameEnabled, clears
        ' every address box.
        If eventSender.Checked Then
            ToggleFrameEnabled(False)
        End If

    End Sub

    Private Sub optDDDefault_MouseMove(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles optDDDefault.MouseMove
        Dim _strLabel = c_mstrPromptLabel_Normal
        Dim _strText = c_mstrPromptText_Normal

        SetPrompt(_strLabel, _strText)
    End Sub

    Private Sub optDDDocument_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles optDDDocument.CheckedChanged

        ' Document and External each switch the address groups through ToggleAdvancedOptions when
        ' they become checked.
        If eventSender.Checked Then
            ToggleAdvancedOptions(False)
        End If
    End Sub

    Private Sub optDDDocument_MouseMove(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles optDDDocument.MouseMove
        Dim _strLabel = c_mstrPromptLabel_LinkToDocument
        Dim _strText = c_mstrPromptText_LinkToDocument

        SetPrompt(_strLabel, _strText)
    End Sub

    Private Sub optDDExternal_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles optDDExternal.CheckedChanged

        If eventSender.Checked Then
            ToggleAdvancedOptions(True)
        End If

    End Sub

    Private Sub txtSubAddress_MouseMove(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtSubaddress.MouseMove
        Dim _strLabel = c_mstrPromptLabel_HyperlinkSubAddress
        Dim _strText = c_mstrPromptText_HyperlinkSubAddress
        SetPrompt(_strLabel, _strText)
    End Sub

    Private Sub txtAddress_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtAddress.TextChanged

    End Sub

    Private Sub txtAddress_MouseMove(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtAddress.MouseMove
        Dim _strLabel = c_mstrPromptLabel_HyperlinkAddress
        Dim _strText = c_mstrPromptText_HyperlinkAddress
        SetPrompt(_strLabel, _strText)
    End Sub

    Private Sub UpdateNavigationProperties()

        'Purpose : Update navigation changes to Visio

        Dim objDeliverable As Deliverable
        objDeliverable = g_DeliverableObj

        ' Without Advanced, Default is stored. With External, txtExternal's text is passed as it
        ' is, even if empty. With Document, the address, subaddress and new-window flag are
        ' written before the Hyperlink behaviour is set. If neither sub-option is checked, the
        ' behaviour is left unchanged.
        If optDDAdvanced.Checked = False Then
            'Set Standard
            objDeliverable.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownDefault)
        Else
            If optDDExternal.Checked Then
                objDeliverable.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownExternal, txtExternal.Text)
            ElseIf optDDDocument.Checked Then
                'Make a link to the document
                If txtAddress.Text <> "" Or txtSubaddress.Text <> "" Then
                    objDeliverable.HyperlinkAddress = txtAddress.Text
                    objDeliverable.HyperlinkSubAddress = txtSubaddress.Text
                    objDeliverable.Hyperlinks(1).NewWindow = chkNewWindow.Checked
                    ' Shadow is turned on only when the current user's Auto Add Shadow registry
                    ' value reads True; ReadValue is given True as its last argument.
                    If RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto Add Shadow", True) Then
                        objDeliverable.Shadow = True
                    End If
                    objDeliverable.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink)
                Else
                    'Assume blank so set property drilldown on
                    objDeliverable.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownExternal)
                End If
            End If
        End If

        objDeliverable = Nothing

    End Sub

    Private Sub cboParent_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cboParent.MouseMove
        Dim _strLabel As String = c_mstrPromptLabel_Parent
        Dim _strText As String = c_mstrPromptText_Parent

        Call SetPrompt(_strLabel, _strText)

    End Sub

    Private Sub TabControl1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TabControl1.MouseMove
        ' Moving over the tab control itself, rather than over a field, calls MouseOut.
        Call MouseOut()
    End Sub

    Private Sub tabGeneral_Click(sender As Object, e As EventArgs) Handles tabGeneral.Click

    End Sub

    Private Sub lblDescription_Click(sender As Object, e As EventArgs) Handles lblDescription.Click

    End Sub

    Private Sub txtDescription_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles txtDescription.MouseMove
        Dim _strLabel As String = c_strPromptLabel_Description
        Dim _strText As String = c_strPromptText_Description

        Call SetPrompt(_strLabel, _strText)
    End Sub

#End Region

End Class
