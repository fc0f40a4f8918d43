' Writes the edits made in the deliverable properties dialog back to the global deliverable
' object, and drives the dialog's buttons, lists and hover prompts. Pressing OK runs the update
' methods in a fixed order. Connection points and navigation are written first, and only when
' their flags are set; then name, parent, status, format and grid properties; then supplier and
' customer links; and finally the form closes. Every update method shares the one progress bar and
' resets its range before counting its own steps. Change flags set by TextChanged and
' SelectedIndexChanged handlers decide whether the description and parent are written at all.
#Region "Imports statements"
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
#End Region

Partial Friend Class frmDeliverableProperties
    Inherits System.Windows.Forms.Form

    Private Property IsInitialising() As Boolean
        Get
            Return mblnInitialising
        End Get
        Set(ByVal value As Boolean)
            mblnInitialising = value
        End Set
    End Property

    ''' <summary>
    ''' Closes without calling any update method, so nothing typed in the dialog reaches
    ''' g_DeliverableObj; only cmdOK_Click writes values back.
    ''' </summary>
    Private Sub CancelProperties()
        CloseDialog()
    End Sub

    Private Sub CloseDialog()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Called once, from the first Activated event, and loads only the General tab.
    ''' </summary>
    Private Sub InitialiseDeliverableForm()
        LoadGeneralTab()
    End Sub

    ''' <summary>
    ''' Each argument is compared before it is assigned, so repeated MouseMove events with the same
    ''' prompt leave the controls untouched. Passing two empty strings blanks the prompt frame,
    ''' which is all MouseOut does.
    ''' </summary>
    Private Sub SetPrompt(ByRef strCaption As String, ByRef strText As String)
        If fraPrompt.Text <> strCaption Then fraPrompt.Text = strCaption
        If lblPrompt.Text <> strText Then lblPrompt.Text = strText
    End Sub

#Region "Events handlers"

    ''' <summary>
    ''' Only marks the description dirty; UpdateDeliverableProperties copies txtDescription into the
    ''' properties only when this flag is set.
    ''' </summary>
    Private Sub txtDescription_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDescription.TextChanged
        bChange_Description = True
    End Sub
    Private Sub txtDescription_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDescription.Enter
        'Select the text in the box.
        SelectText(txtDescription)

    End Sub

    ''' <summary>
    ''' Copies the General tab fields into g_DeliverableObj and, when the properties grid was
    ''' loaded, passes the grid, the deleted-row collection and the bar to UpdateProperties. The bar
    ''' gets five fixed steps plus one unit per grid row and per deleted property, so 8 rows and 2
    ''' deletions give a Maximum of 5 + 8 + 2 = 15. The bar is left visible on return.
    ''' </summary>
    Private Sub UpdateDeliverableProperties()
        Dim objProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties

        pbarDeliverable.Minimum = 0
        pbarDeliverable.Maximum = 5

        If mblnLoadedProperties Then
            Dim lngRowCount As Integer
            Dim lngDeletedCount As Integer
            Dim objCountRows As CountRows = New CountRows()

            ' The DevExpress row iterator applies the CountRows operation across the grid, and its
            ' total sizes the bar.
            vgridProperties.RowsIterator.DoOperation(objCountRows)
            lngRowCount = objCountRows.TotalRowsCount
            lngDeletedCount = colDeletedProperties.Count
            pbarDeliverable.Maximum = pbarDeliverable.Maximum + lngRowCount + lngDeletedCount
        End If

        pbarDeliverable.Value = 0
        pbarDeliverable.Visible = True

        objProperties = g_DeliverableObj.Properties

        ' With no properties object, only an exception event is reported; none of the fields
        ' below, not even the name, are written.
        If objProperties Is Nothing Then
            gEventProgress.ReportEvent("An attempt to bind " & g_DeliverableObj.Name & "'s properties has failed. Please check that Process Navigator is correctly installed and try again.", ProcessNavigatorConstants.enumMessageType.trException)
        Else
            g_DeliverableObj.Name = txtName.Text

            ' The parent and the deliverable-type cell change only after the combo selection
            ' changed. The selected ParentDeliverableItem supplies both the new parent and the
            ' type value written to the cell.
            If bChange_Parent Then
                Dim objParentItem As ParentDeliverableItem
                objParentItem = CType(cboParent.SelectedItem, ParentDeliverableItem)
                g_DeliverableObj.Parent = objParentItem.ParentDeliverable
                objProperties(c_mstrDeliverableTypeCell).Value = objParentItem.ChildDeliverableType
            End If
            ' The five fixed increments below match the base Maximum of 5 set above.
            pbarDeliverable.Value = pbarDeliverable.Value + 1

            If bChange_Description Then objProperties(c_strPromptLabel_Description).Value = txtDescription.Text
            pbarDeliverable.Value = pbarDeliverable.Value + 1

            ' Any state other than optInternal checked, including no option checked, stores
            ' external.
            If optInternal.Checked Then
                g_DeliverableObj.InternalStatus = Deliverable.trInternalStatus.trInternal
            Else
                g_DeliverableObj.InternalStatus = Deliverable.trInternalStatus.trExternal
            End If
            pbarDeliverable.Value = pbarDeliverable.Value + 1

            If chkFormat.CheckState = System.Windows.Forms.CheckState.Checked Then
                g_DeliverableObj.ViewFormat = True
            Else
                g_DeliverableObj.ViewFormat = False
            End If
            pbarDeliverable.Value = pbarDeliverable.Value + 1

            g_DeliverableObj.Format = txtFormat.Text
            pbarDeliverable.Value = pbarDeliverable.Value + 1

            ' Grid rows are written last, after the five fixed fields, and only when the grid was
            ' loaded, so an unopened grid cannot overwrite stored properties.
            If mblnLoadedProperties Then
                UpdateProperties(objProperties, colDeletedProperties, vgridProperties, pbarDeliverable)
            End If
        End If

    End Sub

    Private Sub cboParent_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboParent.SelectedIndexChanged
        bChange_Parent = True

    End Sub
    Private Sub chkFormat_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkFormat.MouseMove
        SetPrompt(c_mstrPromptLabel_ViewFormat, c_mstrPromptText_ViewFormat)

    End Sub
    Private Sub chkRelative_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkRelative.MouseMove
        SetPrompt(c_strPromptLabel_UseRelative, c_strPromptText_UseRelative)

    End Sub
    ''' <summary>
    ''' Converts the link in whichever text box is active between relative and full form, using the
    ''' parent map's path as the base. If neither optDDExternal nor optDDDocument is checked,
    ''' strLink stays Nothing. VB compares Nothing as equal to "", so no conversion runs and neither
    ''' box is written.
    ''' </summary>
    Private Sub chkRelative_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRelative.CheckStateChanged
        Dim strLink As String
        strLink = Nothing

        'Get the link
        If optDDExternal.Checked Then
            strLink = txtExternal.Text
        ElseIf optDDDocument.Checked Then
            strLink = txtAddress.Text
        End If

        ' An empty link is left as it is, since there is nothing to convert, and is written back
        ' unchanged.
        If strLink <> "" Then 'Update the link.
            If chkRelative.CheckState = System.Windows.Forms.CheckState.Checked Then
                strLink = FileSupport.GetRelativePath(g_DeliverableObj.ParentMap.Path, strLink, Nothing)
            Else
                strLink = FileSupport.GetFullPathFromRelative(strLink, g_DeliverableObj.ParentMap.Path)
            End If
        End If


        If optDDExternal.Checked Then
            txtExternal.Text = strLink
        ElseIf optDDDocument.Checked Then
            txtAddress.Text = strLink
        End If


    End Sub
    ''' <summary>
    ''' The panel closes only when AddUserProperty reports success; on failure it stays open with
    ''' the typed name, so it can be corrected.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        'If the property is added successfully then hide the panel.
        If AddUserProperty(vgridProperties, txtUserProperty) Then
            HideAddUser()
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        CancelProperties()
    End Sub
    Private Sub cmdCancel_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Enter
        SetPrompt("", "")

    End Sub
    Private Sub cmdCancel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        MouseOut()

    End Sub
    ''' <summary>
    ''' Opens the shared file dialog seeded with the current address. It then stores the picked file
    ''' in txtAddress, relative to the map path when chkRelative is checked, and enables the
    ''' sub-address controls.
    ''' </summary>
    Private Sub cmdAddress_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddress.Click
        Dim blnCancel As Boolean
        Dim strDefaultValue As String

        'If the document page is disabled Or the address has been left blank then use
        ' the current path and file name for the source document.
        If chkRelative.Enabled AndAlso chkRelative.CheckState = System.Windows.Forms.CheckState.Checked AndAlso txtAddress.Text <> "" Then
            strDefaultValue = FileSupport.GetFullPathFromRelative(txtAddress.Text, g_DeliverableObj.ParentMap.Path)
        Else
            strDefaultValue = txtAddress.Text
        End If

        With cdNavigation

            .Title = c_mstrPromptLabel_LinkToDocument
            .Filter = "Office Files (*.xls;*.doc;*.obd;*.ppt;*.mdb)|*.xls;*.doc;*.obd;*.ppt;*.mdb|Visio Files(*.vdx;*.vst;*.vss;*.vsw)|*.vdx;*.vst;*.vss;*.vsw|Drawings(*.vdx)|*.vdx|Templates(*.vst)|*.vst|Stencils(*.vss)|*.vss|Workspaces(*.vsw)|*.vsw|HTML Files(*.htm;*.html)|*.htm;*.html|All Files(*.*)|*.*"
            .ShowReadOnly = False
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = strDefaultValue

            ' If the seeded FileName makes ShowDialog throw ArgumentException, the dialog is shown
            ' again with an empty name so browsing can still go ahead. An ArgumentException from
            ' the second attempt is not caught here.
            Try
                blnCancel = .ShowDialog = System.Windows.Forms.DialogResult.Cancel
            Catch ex As ArgumentException
                'Assume an invalid path and name
                strDefaultValue = ""
                .FileName = strDefaultValue

                blnCancel = .ShowDialog = System.Windows.Forms.DialogResult.Cancel
            End Try

            ' Cancel leaves txtAddress and the sub-address controls as they were.
            If Not blnCancel Then
                If chkRelative.CheckState = System.Windows.Forms.CheckState.Checked Then
                    txtAddress.Text = FileSupport.GetRelativePath(g_DeliverableObj.ParentMap.Path, .FileName, Nothing)
                Else
                    txtAddress.Text = .FileName
                End If

                EnableSubAddress(True)
            End If

        End With

    End Sub
    Private Sub cmdAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdAddress.MouseMove
        SetPrompt(c_strPromptText_BrowseAddress, c_strPromptText_BrowseAddress)

    End Sub
    ''' <summary>
    ''' Hands browsing for an external file to ExternalFileDialog, with the shared dialog, the
    ''' target text box, the map path and whether the result should be stored relative.
    ''' </summary>
    Private Sub cmdExternal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExternal.Click
        Dim ed As ExternalFileDialog

        ed = New ExternalFileDialog(cdNavigation, txtExternal, g_DeliverableObj.ParentMap.Path, chkRelative.CheckState = System.Windows.Forms.CheckState.Checked)

        ed.SelectFile()
    End Sub
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trDeliverableHelp, True)
    End Sub
    Private Sub cmdHelp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetPrompt(c_mstrPromptLabel_Help, "Click here for context sensitive help.")
    End Sub
    Private Sub cmdHide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHide.Click
        'Hide the Add User panel.
        HideAddUser()

    End Sub

    ''' <summary>
    ''' Restores the grid to its fixed height, disables the add-user controls and clears the typed
    ''' name, so the panel starts empty the next time it opens.
    ''' </summary>
    Private Sub HideAddUser()
        'Hide the Add User panel.
        vgridProperties.Height = 321
        lblUserProperty.Enabled = False
        txtUserProperty.Enabled = False
        cmdAdd.Enabled = False
        cmdHide.Enabled = False
        txtUserProperty.Text = Nothing

    End Sub

    Private Sub cmdInAdd_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdInAdd.MouseMove
        MouseOut()
    End Sub
    Private Sub cmdInDel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdInDel.MouseMove
        MouseOut()

    End Sub
    ''' <summary>
    ''' Each update method resets the shared bar before use, so their order only affects which
    ''' values are written first. The cursor is restored and the dialog closed only when every
    ''' update returns normally; an exception from any of them leaves the wait cursor on and the
    ''' dialog open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Write the various properties back to the underlying objects.
        If mblnLoadedConXPoints Then
            UpdateDeliverableConnectionPoints()
        End If

        If mblnLoadedNavigation Then
            UpdateNavigationProperties()

        End If
        UpdateDeliverableProperties()
        UpdateDeliverableCustomersSuppliers()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        CloseDialog()
    End Sub
    ''' <summary>
    ''' Calls UpdateConnectionPoints for a side only when its slider value differs from the matching
    ''' mlngConnectionPoints field, so unchanged sides make no call. The bar has one step per side,
    ''' taken in the order top, right, bottom, left.
    ''' </summary>
    Private Sub UpdateDeliverableConnectionPoints()

        'Set maximum value of the progress bar.
        With pbarDeliverable
            .Minimum = 0
            .Maximum = 4
            .Value = 0
            .Visible = True
        End With

        'If the value of the trackbar has not changed then don't write the value.
        If GetSliderValue(sldTop) <> mlngConnectionPointsTop Then
            'Else update the trackbar
            g_DeliverableObj.UpdateConnectionPoints(ProcessNavigatorConstants.ShapeSides.sstop, GetSliderValue(sldTop))
        End If
        pbarDeliverable.Value = pbarDeliverable.Value + 1

        'If the value of the trackbar has not changed then don't write the value.
        If GetSliderValue(sldRight) <> mlngConnectionPointsRight Then
            'Else update the trackbar
            g_DeliverableObj.UpdateConnectionPoints(ProcessNavigatorConstants.ShapeSides.ssRight, GetSliderValue(sldRight))
        End If
        pbarDeliverable.Value = pbarDeliverable.Value + 1

        'If the value of the trackbar has not changed then don't write the value.
        If GetSliderValue(sldBottom) <> mlngConnectionPointsBottom Then
            'Else update the trackbar
            g_DeliverableObj.UpdateConnectionPoints(ProcessNavigatorConstants.ShapeSides.ssBottom, GetSliderValue(sldBottom))
        End If
        pbarDeliverable.Value = pbarDeliverable.Value + 1

        'If the value of the trackbar has not changed then don't write the value.
        If GetSliderValue(sldLeft) <> mlngConnectionPointsLeft Then
            'Else update the trackbar
            g_DeliverableObj.UpdateConnectionPoints(ProcessNavigatorConstants.ShapeSides.ssLeft, GetSliderValue(sldLeft))
        End If

        pbarDeliverable.Value = pbarDeliverable.Value + 1
        ' Forces the bar to full before hiding it; the next update method sets its own range
        ' anyway.
        pbarDeliverable.Value = pbarDeliverable.Maximum
        pbarDeliverable.Visible = False

    End Sub
    Private Sub cmdOK_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Enter
        SetPrompt("", "")
    End Sub
    Private Sub cmdOK_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove
        MouseOut()
    End Sub
    Private Sub cmdOutAdd_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdOutAdd.MouseMove
        MouseOut()
    End Sub
    Private Sub cmdOutDel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdOutDel.MouseMove
        MouseOut()

    End Sub
    ''' <summary>
    ''' Lists the pages of the document named in txtAddress, expanding a relative address against
    ''' the map path first so that GetSubAddresses receives a full path.
    ''' </summary>
    Private Sub cmdSubAddress_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSubAddress.Click
        Dim cSubAddresses As Collection
        Dim strAddr As String

        If chkRelative.CheckState = System.Windows.Forms.CheckState.Checked Then
            strAddr = FileSupport.GetFullPathFromRelative(txtAddress.Text, g_DeliverableObj.ParentMap.Path)
        Else
            strAddr = txtAddress.Text
        End If

        cSubAddresses = gProcessObjects.GetSubAddresses(strAddr)

        ' An empty result is reported as an unreadable document and the sub-address box is left
        ' unchanged. Otherwise GetPageName receives the pages together with the current
        ' sub-address text.
        If cSubAddresses.Count = 0 Then
            gEventProgress.ReportEvent("The pages for the document '" & strAddr & "' could not be read." & vbNewLine & "This may have been created in a newer version of Visio than the currently running Visio or the file may not be valid.")
        Else
            txtSubaddress.Text = GetPageName(cSubAddresses, txtSubaddress.Text)
        End If


    End Sub
    Private Sub cmdSubAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdSubAddress.MouseMove
        SetPrompt(c_strPromptText_BrowseSubAddress, c_strPromptText_BrowseSubAddress)

    End Sub
    ''' <summary>
    ''' The mode is read from the button caption. Only the exact text "&lt;&lt; Show Tips" shows the
    ''' prompt frame; any other caption, including "&gt;&gt; Hide Tips " with its trailing space,
    ''' hides it. Captions set here must stay in step with this comparison. The form height switches
    ''' between two fixed values and is taller while the frame is visible.
    ''' </summary>
    Private Sub cmdTips_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTips.Click
        If cmdTips.Text = "<< Show Tips" Then
            'Show the prompt area.
            Me.Height = 516

            fraPrompt.Visible = True
            cmdTips.Text = ">> Hide Tips "
        Else
            'Hide the prompt area.
            fraPrompt.Visible = False
            Me.Height = 444
            cmdTips.Text = "<< Show Tips"
        End If

    End Sub
    Private Sub cmdTips_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdTips.MouseMove
        MouseOut()

    End Sub
    ''' <summary>
    ''' Activated fires every time the form regains focus; the IsActivated flag makes
    ''' InitialiseDeliverableForm run only on the first activation.
    ''' </summary>
    Private Sub frmDeliverableProperties_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        If Me.IsActivated Then Return
        Me.IsActivated = True

        InitialiseDeliverableForm()

    End Sub
    Private Sub frmDeliverableProperties_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.GotFocus
        'The Mouse has moved out of the form. Reset all prompts.
        MouseOut()

    End Sub
    ''' <summary>
    ''' The collection is created at load because UpdateDeliverableProperties reads its Count on OK
    ''' whenever the grid was loaded.
    ''' </summary>
    Private Sub frmDeliverableProperties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        colDeletedProperties = New Collection

    End Sub
    Private Sub frmDeliverableProperties_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        'The Mouse has moved out of the form. Reset all prompts.
        MouseOut()

    End Sub
    Private Sub fraPrompt_MouseDown(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        MouseOut()

    End Sub
    Private Sub fraSource_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        MouseOut()

    End Sub
    Private Sub lblAA_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblAA.MouseMove
        MouseOut()

    End Sub
    Private Sub lblFormat_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblFormat.MouseMove
        MouseOut()
    End Sub
    Private Sub lblI_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblI.MouseMove
        MouseOut()

    End Sub
    Private Sub lblName_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblName.MouseMove
        MouseOut()

    End Sub
    Private Sub lblO_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblO.MouseMove
        MouseOut()

    End Sub
    Private Sub lblParent_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblParent.MouseMove
        MouseOut()
    End Sub
    Private Sub lblPrompt_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblPrompt.MouseMove
        MouseOut()
    End Sub
    ''' <summary>
    ''' Only enables the delete button; nothing here disables it when the selection is cleared.
    ''' </summary>
    Private Sub listCustomers_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listCustomers.SelectedIndexChanged
        If listCustomers.SelectedItems.Count > 0 Then
            cmdOutDel.Enabled = True
        End If
    End Sub
    Private Sub listCustomers_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles listCustomers.MouseMove
        SetPrompt(c_mstrPromptLabel_Customers, c_mstrPromptText_Customers)
    End Sub
    ''' <summary>
    ''' Both add buttons follow the selection, enabled with at least one item selected and disabled
    ''' when none is.
    ''' </summary>
    Private Sub listOtherActivities_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listOtherActivities.SelectedIndexChanged
        If listOtherActivities.SelectedItems.Count > 0 Then
            cmdInAdd.Enabled = True
            cmdOutAdd.Enabled = True
        Else
            cmdInAdd.Enabled = False
            cmdOutAdd.Enabled = False
        End If

    End Sub
    Private Sub listOtherActivities_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles listOtherActivities.MouseMove
        SetPrompt(c_mstrPromptLabel_OtherActivities, c_mstrPromptText_OtherActivities)

    End Sub
    ''' <summary>
    ''' As with customers, a selection enables the delete button and clearing it does not disable it
    ''' here.
    ''' </summary>
    Private Sub listSuppliers_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listSuppliers.SelectedIndexChanged
        If listSuppliers.SelectedItems.Count > 0 Then
            cmdInDel.Enabled = True
        End If

    End Sub
    Private Sub listSuppliers_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles listSuppliers.MouseMove
        SetPrompt(c_mstrPromptLabel_Suppliers, c_mstrPromptText_Suppliers)


    End Sub
    Private Sub optDDExternal_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles optDDExternal.MouseMove
        SetPrompt(c_mstrPromptLabel_DelExternal, c_mstrPromptText_DelExternal)

    End Sub
    Private Sub optInternal_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles optInternal.MouseMove
        SetPrompt(c_mstrPromptLabel_DelInternal, c_mstrPromptText_DelInternal)

    End Sub

    Private Sub pbarDeliverable_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbarDeliverable.MouseMove
        MouseOut()

    End Sub
    Private Sub txtFormat_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtFormat.MouseMove
        SetPrompt(c_mstrPromptLabel_Format, c_mstrPromptText_Format)
    End Sub

    ''' <summary>
    ''' The title tracks the name as it is typed, with a placeholder when the box is empty.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.TextChanged
        If txtName.Text = "" Then
            Me.Text = "Properties of <no name>"
        Else
            Me.Text = "Properties of " & txtName.Text
        End If
    End Sub
    Private Sub txtName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.Enter
        'Select the text in the box.
        SelectText(txtName)

    End Sub
    Private Sub txtName_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtName.MouseMove
        SetPrompt(c_mstrPromptLabel_Name, c_mstrPromptText_Name)
    End Sub
    Private Sub cmdInAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInAdd.Click
        AddSupplierToListBoxes()


    End Sub
    Private Sub cmdInDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInDel.Click
        RemoveSupplierFromListBoxes()
    End Sub
    Private Sub cmdOutAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOutAdd.Click
        AddCustomerToListBoxes()

    End Sub
    Private Sub cmdOutDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOutDel.Click
        RemoveCustomerFromListBoxes()

    End Sub
#End Region
#Region "Methods"

    ''' <summary>
    ''' Reconciles supplier and customer links with the two list boxes, matching by UniqueID. It
    ''' first disconnects activities that are connected on the object but missing from their list
    ''' box, then connects list items not yet in the object's collections. The bar Maximum is
    ''' widened by four counts: 2 suppliers, 1 customer, 3 listed suppliers and 1 listed customer
    ''' give 6 + 7 = 13. Value is then set to the absolute step numbers 1 to 6 between phases.
    ''' </summary>
    Private Sub UpdateDeliverableCustomersSuppliers()
        Dim intCounter As Short
        Dim cSuppliers As Collection
        Dim cCustomers As Collection
        Dim objCurrentActivity As Activity
        Dim strActUniqueID As String
        Dim bError As Boolean

        'Set minimum and maximum values for the progress bar.
        With pbarDeliverable
            .Minimum = 0
            .Maximum = 6
            .Value = 0
            .Visible = True
        End With

        'Get the current customer/suppliers collection.
        cSuppliers = g_DeliverableObj.Suppliers
        pbarDeliverable.Value = 1
        cCustomers = g_DeliverableObj.Customers
        pbarDeliverable.Value = 2

        pbarDeliverable.Maximum = pbarDeliverable.Maximum + cSuppliers.Count + cCustomers.Count + listSuppliers.Items.Count + listCustomers.Items.Count

        'Disconnect any suppliers that are no longer required.
        For intCounter = 1 To CShort(cSuppliers.Count)

            If Not CheckIfItemExistsInListbox(listSuppliers, cSuppliers.Item(intCounter).UniqueID) Then
                g_DeliverableObj.DisconnectSupplier(CType(cSuppliers.Item(intCounter), Activity))

            End If
        Next intCounter
        pbarDeliverable.Value = 3

        'Disconnect any customers that are no longer required.
        For intCounter = 1 To CShort(cCustomers.Count)

            If Not CheckIfItemExistsInListbox(listCustomers, cCustomers.Item(intCounter).UniqueID) Then
                g_DeliverableObj.DisconnectCustomer(CType(cCustomers.Item(intCounter), Activity))
            End If
        Next intCounter
        pbarDeliverable.Value = 4

        'Connect suppliers.
        For intCounter = 0 To CShort(listSuppliers.Items.Count - 1)

            strActUniqueID = CType(listSuppliers.Items(intCounter), ActivityListItem).UniqueID

            ' Only activities not already in the collection are connected, so an existing link is
            ' never connected twice.
            If Not CheckIfItemExistsInCollection(cSuppliers, strActUniqueID) Then
                ' An ArgumentException from ConnectSupplier is recorded in bError and the loop
                ' continues, so the remaining suppliers still connect. Any other exception is
                ' rethrown, which skips the customer phase and the report.
                Try
                    objCurrentActivity = CType(listSuppliers.Items(intCounter), ActivityListItem).Activity

                    g_DeliverableObj.ConnectSupplier(objCurrentActivity)

                Catch ex As ArgumentException
                    bError = True
                Catch ex As Exception
                    'Rethrow unexpected error.
                    Throw ex

                End Try
            End If
        Next intCounter
        pbarDeliverable.Value = 5

        'Connect Customers
        For intCounter = 0 To CShort(listCustomers.Items.Count - 1)

            strActUniqueID = CType(listCustomers.Items(intCounter), ActivityListItem).UniqueID

            If Not CheckIfItemExistsInCollection(cCustomers, strActUniqueID) Then
                ' Same handling as for suppliers: ArgumentException sets bError and the loop goes
                ' on, while other exceptions end the update.
                Try
                    objCurrentActivity = CType(listCustomers.Items(intCounter), ActivityListItem).Activity

                    g_DeliverableObj.ConnectCustomer(objCurrentActivity)

                Catch ex As ArgumentException
                    bError = True
                Catch ex As Exception
                    'Rethrow unexpected error.
                    Throw ex

                End Try
            End If
        Next intCounter
        pbarDeliverable.Value = 6

        ' One message is reported after both loops, however many connections failed.
        If bError Then
            gEventProgress.ReportEvent("One or more activities that you selected to connect have been deleted since this dialog was loaded.", ProcessNavigatorConstants.enumMessageType.trException)
        End If

    End Sub
    ''' <summary>
    ''' Used by controls without a prompt of their own and by the form background, so moving onto
    ''' them clears whatever prompt was showing.
    ''' </summary>
    Private Sub MouseOut()

        SetPrompt("", "")
    End Sub
    ''' <summary>
    ''' Fills cboParent with the inputs, then the outputs, of the activity containing this
    ''' deliverable, each wrapped with an input or output type value. If the deliverable, its
    ''' containing node or the node's activity is Nothing, both collections stay Nothing and the
    ''' combo gets no items.
    ''' </summary>
    Private Sub SetPotentialParents()

        Dim cInputs As Collection
        Dim cOutputs As Collection
        Dim objDeliverable As Deliverable
        Dim objCurrentAct As Activity
        Dim lngPossibleParentCount As Integer

        'Increase the maximum by 1.
        pbarDeliverable.Maximum = pbarDeliverable.Maximum + 1

        cInputs = Nothing
        cOutputs = Nothing

        If Not g_DeliverableObj Is Nothing Then
            If Not g_DeliverableObj.ContainingNode Is Nothing Then
                If Not g_DeliverableObj.ContainingNode.Activity Is Nothing Then

                    objCurrentAct = g_DeliverableObj.ContainingNode.Activity
                    cInputs = objCurrentAct.Inputs
                    cOutputs = objCurrentAct.Outputs
                    ' Only the two collections are kept; the activity reference is released once
                    ' they are read.
                    objCurrentAct = Nothing

                    lngPossibleParentCount = cInputs.Count + cOutputs.Count

                End If
            End If
        End If

        pbarDeliverable.Value = pbarDeliverable.Value + 1

        If Not cInputs Is Nothing Then
            For Each objDeliverable In cInputs
                cboParent.Items.Add(New ParentDeliverableItem(objDeliverable, c_mstrDeliverableTypeValueInput))
            Next

        End If
        objDeliverable = Nothing
        pbarDeliverable.Value = pbarDeliverable.Value + 1
        If Not cOutputs Is Nothing Then
            For Each objDeliverable In cOutputs
                cboParent.Items.Add(New ParentDeliverableItem(objDeliverable, c_mstrDeliverableTypeValueOutput))
            Next
        End If
        objDeliverable = Nothing

        pbarDeliverable.Value = pbarDeliverable.Value + 1

    End Sub
#End Region
End Class
