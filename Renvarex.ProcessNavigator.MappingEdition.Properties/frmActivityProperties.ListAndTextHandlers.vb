' Handles the activity properties form's list boxes, option buttons and text boxes, and pushes the
' user's edits of IDEF connections back onto the activity object. Hovering over a control shows a
' caption and help text through SetPrompt. Selecting a list item enables the matching Add or
' Delete buttons. Editing a text box sets a per-field change flag. UpdateActivityInputsOutputs
' compares g_ActivityObj's current inputs, controls, mechanisms, outputs and right-side inputs
' with the list boxes by UniqueID, disconnecting first and connecting second. Tab changes load
' each tab's content lazily behind loaded flags, and LoadXMLRoleClarityTab fills the
' available-roles list before filling the role lists.
Imports System.Xml
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.MappingEdition.Properties.ConnectionPoints.mdlConxPoints
Imports Renvarex.DataAccess.Entities

Partial Friend Class frmActivityProperties
    Inherits System.Windows.Forms.Form

#Region "Event Handlers"

    ''' <summary>
    ''' Every MouseMove handler here follows this pattern: it passes a caption constant and a
    ''' help-text constant for the control under the pointer to SetPrompt.
    ''' </summary>
    Private Sub listInputs_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles listInputs.MouseMove

        SetPrompt(c_strPromptLabel_Inputs, c_strPromptText_Inputs)

    End Sub

    ''' <summary>
    ''' Both Add buttons are tied to this list: they are enabled while at least one available
    ''' deliverable is selected and disabled as soon as the selection is empty.
    ''' </summary>
    Private Sub listOtherDeliverables_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listOtherDeliverables.SelectedIndexChanged

        'Disable the Add button if an item is not selected
        If listOtherDeliverables.SelectedItems.Count > 0 Then
            cmdInAdd.Enabled = True
            cmdOutAdd.Enabled = True
        Else
            cmdInAdd.Enabled = False
            cmdOutAdd.Enabled = False
        End If

    End Sub

    Private Sub listOtherDeliverables_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles listOtherDeliverables.MouseMove

        SetPrompt(c_strPromptLabel_Available, c_strPromptText_Available)

    End Sub

    ''' <summary>
    ''' Enables the Outputs delete button once something is selected; this handler never sets it
    ''' back to False when the selection clears.
    ''' </summary>
    Private Sub listOutputs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listOutputs.SelectedIndexChanged

        If listOutputs.SelectedItems.Count > 0 Then cmdOutDel.Enabled = True

    End Sub

    Private Sub listOutputs_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles listOutputs.MouseMove

        SetPrompt(c_strPromptLabel_Outputs, c_strPromptText_Outputs)

    End Sub

    ''' <summary>
    ''' Same rule as the Outputs list: selecting an IDEF control enables cmdIDEFCDel, and clearing
    ''' the selection leaves it unchanged.
    ''' </summary>
    Private Sub lstIDEFControls_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstIDEFControls.SelectedIndexChanged

        If lstIDEFControls.SelectedItems.Count > 0 Then cmdIDEFCDel.Enabled = True

    End Sub

    Private Sub lstIDEFControls_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstIDEFControls.MouseMove

        SetPrompt(c_strPromptLabel_IDEFControls, c_strPromptText_IDEFControls)

    End Sub

    Private Sub lstIDEFInputs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstIDEFInputs.SelectedIndexChanged

        If lstIDEFInputs.SelectedItems.Count > 0 Then cmdIDEFIDel.Enabled = True

    End Sub

    Private Sub lstIDEFInputs_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstIDEFInputs.MouseMove

        SetPrompt(c_strPromptLabel_IDEFInputs, c_strPromptText_IDEFInputs)

    End Sub

    Private Sub lstIDEFMechanisms_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstIDEFMechanisms.SelectedIndexChanged

        If lstIDEFMechanisms.SelectedItems.Count > 0 Then cmdIDEFMDel.Enabled = True

    End Sub

    Private Sub lstIDEFMechanisms_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstIDEFMechanisms.MouseMove

        SetPrompt(c_strPromptLabel_IDEFMechanisms, c_strPromptText_IDEFMechanisms)

    End Sub

    ''' <summary>
    ''' The IDEF tab's four Add buttons (inputs, controls, mechanisms, outputs) share this one
    ''' available list, so all four switch together on its selection state.
    ''' </summary>
    Private Sub lstIDEFOtherDeliverables_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstIDEFOtherDeliverables.SelectedIndexChanged

        'Disable the Add button if an item is not selected
        If lstIDEFOtherDeliverables.SelectedItems.Count > 0 Then
            cmdIDEFIAdd.Enabled = True
            cmdIDEFCAdd.Enabled = True
            cmdIDEFMAdd.Enabled = True
            cmdIDEFOAdd.Enabled = True
        Else
            cmdIDEFIAdd.Enabled = False
            cmdIDEFCAdd.Enabled = False
            cmdIDEFMAdd.Enabled = False
            cmdIDEFOAdd.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Uses the same Available prompt as listOtherDeliverables, so both available lists show
    ''' identical help text.
    ''' </summary>
    Private Sub lstIDEFOtherDeliverables_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstIDEFOtherDeliverables.MouseMove

        SetPrompt(c_strPromptLabel_Available, c_strPromptText_Available)

    End Sub

    Private Sub lstIDEFOutputs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstIDEFOutputs.SelectedIndexChanged

        If lstIDEFOutputs.SelectedItems.Count > 0 Then cmdIDEFODel.Enabled = True

    End Sub

    Private Sub lstIDEFOutputs_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstIDEFOutputs.MouseMove

        SetPrompt(c_strPromptLabel_IDEFOutputs, c_strPromptText_IDEFOutputs)

    End Sub

    ''' <summary>
    ''' Opening the Add menu runs the Click code directly, so the user-property entry area is
    ''' revealed as soon as the menu pops up.
    ''' </summary>
    Public Sub mnuAdd_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAdd.Popup

        mnuAdd_Click(eventSender, eventArgs)

    End Sub

    Public Sub mnuAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAdd.Click

        'Show the user property text box
        Select Case TabControlSelectedIndex

            Case ActivityTabs.tabNodeProperties
                'Resize the vgrid
                vgridNodeProperties.Height = 289
                'Enable text box and label, then focus on text box
                lblNodeUserProperty.Enabled = True
                txtNodeUserProperty.Enabled = True
                cmdNodeAdd.Enabled = True
                cmdNodeHide.Enabled = True
                txtNodeUserProperty.Focus()

            Case ActivityTabs.tabProperties
                'Resize the vgrid
                vgridProperties.Height = 289
                'Enable text box and label, then focus on text box
                lblUserProperty.Enabled = True
                txtUserProperty.Enabled = True
                cmdAdd.Enabled = True
                cmdHide.Enabled = True
                txtUserProperty.Focus()

        End Select


    End Sub

    ''' <summary>
    ''' Same pattern as mnuAdd_Popup: popping up the Delete menu performs the delete immediately.
    ''' </summary>
    Public Sub mnuDelete_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDelete.Popup

        mnuDelete_Click(eventSender, eventArgs)

    End Sub

    Public Sub mnuDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDelete.Click

        'Use the tab control selected index in case the vgrid doesn't have the focus (i.e. in case the user right-clicks a row)
        Select Case TabControlSelectedIndex

            Case ActivityTabs.tabNodeProperties
                'Delete User Properties from Nodes tab
                DeleteUserProp(vgridNodeProperties, mcolNodeDeletedProperties)

            Case ActivityTabs.tabProperties
                'Delete User Properties from Properties tab
                DeleteUserProp(vgridProperties, mcolDeletedProperties)

        End Select


    End Sub

    Private Sub optAdvanced_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAdvanced.CheckedChanged


        ' eventSender is typed Object, so Checked is resolved late-bound at run time; the handler
        ' fires on both check and uncheck, and only the transition to checked does anything.
        If eventSender.Checked Then

            'Make sure one of the options is selected
            If Not optExternal.Checked And Not optDocument.Checked Then optExternal.Checked = True

            'Enable the frame
            ToggleFrameEnabled(True)

        End If

    End Sub

    Private Sub optAdvanced_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles optAdvanced.MouseMove

        SetPrompt(c_strPromptLabel_Advanced, c_strPromptText_Advanced)

    End Sub

    Private Sub optDefault_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDefault.CheckedChanged

        ' Only the transition to checked disables the frame; unchecking Default is left to
        ' optAdvanced_CheckedChanged, which fires for the other button of the pair.
        If eventSender.Checked Then
            ToggleFrameEnabled(False)
        End If

    End Sub

    Private Sub optDefault_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles optDefault.MouseMove

        SetPrompt(c_strPromptLabel_Normal, c_strPromptText_Normal)

    End Sub

    Private Sub optDocument_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDocument.CheckedChanged

        'No need to do this twice for CheckChanged events since they occur in pairs
        If eventSender.Checked Then
            ' Choosing Document calls ToggleAdvancedOptions with False, the opposite of
            ' optExternal, so the two handlers together keep the advanced options in step with
            ' whichever sub-option is checked.
            ToggleAdvancedOptions(False)
        End If

    End Sub

    Private Sub optDocument_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles optDocument.MouseMove

        SetPrompt(c_strPromptLabel_LinkToDocument, c_strPromptText_LinkToDocument)

    End Sub

    Private Sub optExternal_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optExternal.CheckedChanged

        'Only need to do this once
        If eventSender.Checked Then
            ToggleAdvancedOptions(True)
        End If

    End Sub

    Private Sub optExternal_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles optExternal.MouseMove

        SetPrompt(c_strPromptLabel_ExternalFile, c_strPromptText_ExternalFile)

    End Sub

    Private Sub txtAddress_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAddress.TextChanged
    End Sub

    Private Sub txtAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtAddress.MouseMove

        SetPrompt(c_strPromptLabel_HyperlinkAddress, c_strPromptText_HyperlinkAddress)

    End Sub

    ''' <summary>
    ''' TextChanged also fires when code assigns Text, so this flag is set by any change, whether or
    ''' not it came from typing.
    ''' </summary>
    Private Sub txtDescription_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDescription.TextChanged

        'Set flag
        bChange_Description = True

    End Sub

    Private Sub txtDescription_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDescription.Enter

        ' Entering the field calls SelectText on it, the same as the ID, Level and Name boxes.
        SelectText(txtDescription)

    End Sub

    Private Sub txtDescription_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtDescription.MouseMove

        SetPrompt(c_strPromptLabel_Description, c_strPromptText_Description)

    End Sub

    Private Sub txtExternal_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtExternal.MouseMove

        SetPrompt(c_strPromptLabel_ExternalFile, c_strPromptText_ExternalFile)

    End Sub

    ''' <summary>
    ''' bChange_ID records that the ID text was altered, using the same rule as the description
    ''' flag.
    ''' </summary>
    Private Sub txtID_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtID.TextChanged

        'Set flag
        bChange_ID = True

    End Sub

    Private Sub txtID_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtID.Enter

        SelectText(txtID)

    End Sub

    Private Sub txtID_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtID.MouseMove

        SetPrompt(c_strPromptLabel_ID, c_strPromptText_ID)

    End Sub

    ''' <summary>
    ''' bChange_Level follows the same rule as the other change flags.
    ''' </summary>
    Private Sub txtLevel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLevel.TextChanged

        'Set flag
        bChange_Level = True

    End Sub

    Private Sub txtLevel_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLevel.Enter

        SelectText(txtLevel)

    End Sub

    Private Sub txtLevel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtLevel.MouseMove

        SetPrompt(c_strPromptLabel_Level, c_strPromptText_Level)

    End Sub

    Private Sub txtName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.TextChanged

        'Set flag
        bChange_Name = True

        'Update the label above the tabstrip
        If txtName.Text = "" Then
            Me.Text = "Properties of <no name>"
        Else
            Me.Text = "Properties of " & txtName.Text
        End If

    End Sub

    Private Sub txtName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.Enter

        SelectText(txtName)

    End Sub

    Private Sub txtName_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtName.MouseMove

        SetPrompt(c_strPromptLabel_Name, c_strPromptText_Name)

    End Sub

#End Region

    ''' <summary>
    ''' Reconciles the activity with the IDEF list boxes. Items on the activity that are missing
    ''' from a list are disconnected, and list items missing from the activity are connected. All
    ''' disconnects for the four IDEF kinds run before any connect.
    ''' </summary>
    Private Sub UpdateActivityInputsOutputs()

        Dim colInputs As Collection
        Dim colControls As Collection
        Dim colMechanisms As Collection
        Dim colOutputs As Collection
        Dim colRSInputs As Collection
        Dim colDeliverables As Collection
        ' counter is a Short, so each loop's range is limited to 32767 items.
        Dim counter As Short
        Dim FailedToConnectItemsToShape As Boolean
        Dim strUniqueID As String

        ' The initial maximum of 10 only has to hold the six fetch steps below; the real maximum
        ' is set once the counts are known.
        pbarActivity.Minimum = 0
        pbarActivity.Maximum = 10
        pbarActivity.Value = 0
        pbarActivity.Visible = True

        'Get collections
        colInputs = g_ActivityObj.IDEFInputs
        pbarActivity.Value += 1
        colControls = g_ActivityObj.IDEFControls
        pbarActivity.Value += 1
        colMechanisms = g_ActivityObj.IDEFMechanisms
        pbarActivity.Value += 1
        colOutputs = g_ActivityObj.Outputs
        pbarActivity.Value += 1
        colRSInputs = g_ActivityObj.RightSideInputs
        pbarActivity.Value += 1
        colDeliverables = g_ActivityObj.ParentMap.Deliverables
        pbarActivity.Value += 1

        ' The maximum counts one step per loop pass. For example, with activity counts of 2, 0, 1,
        ' 1 and 0 right-side inputs, and list counts of 3, 0, 1, 2, it is 6+2+0+1+1+3+0+1+2+0 =
        ' 16, which is exactly where Value ends after the loops.
        pbarActivity.Maximum = 6 + colInputs.Count + colControls.Count + colMechanisms.Count + colOutputs.Count + lstIDEFInputs.Items.Count + lstIDEFControls.Items.Count + lstIDEFMechanisms.Items.Count + lstIDEFOutputs.Items.Count + colRSInputs.Count

        'Disconnect any inputs that the user wants removed from the shape
        For counter = 1 To colInputs.Count
            ' Matching is by UniqueID only. An item stays connected if any entry in lstIDEFInputs
            ' carries the same UniqueID.
            If Not CheckIfItemExistsInListbox(lstIDEFInputs, colInputs.Item(counter).UniqueID) Then
                g_ActivityObj.DisconnectIDEFInput(colInputs.Item(counter))
            End If
            pbarActivity.Value += 1
        Next

        'Disconnect any controls that the user wants removed from the shape
        For counter = 1 To colControls.Count
            If Not CheckIfItemExistsInListbox(lstIDEFControls, colControls.Item(counter).UniqueID) Then
                g_ActivityObj.DisconnectIDEFControl(colControls.Item(counter))
            End If
            pbarActivity.Value += 1
        Next

        'Disconnect any mechanisms that the user wants removed from the shape
        For counter = 1 To colMechanisms.Count
            If Not CheckIfItemExistsInListbox(lstIDEFMechanisms, colMechanisms.Item(counter).UniqueID) Then
                g_ActivityObj.DisconnectIDEFMechanism(colMechanisms.Item(counter))
            End If
            pbarActivity.Value += 1
        Next

        'Disconnect any outputs that the user wants removed from the shape
        For counter = 1 To colOutputs.Count
            If Not CheckIfItemExistsInListbox(lstIDEFOutputs, colOutputs.Item(counter).UniqueID) Then
                g_ActivityObj.DisconnectOutput(colOutputs.Item(counter))
            End If
            pbarActivity.Value += 1
        Next

        'Connect any inputs that the user wants added to the shape
        For counter = 0 To lstIDEFInputs.Items.Count - 1
            strUniqueID = (CType(lstIDEFInputs.Items(counter), DeliverableListItem)).UniqueID
            If Not CheckIfItemExistsInCollection(colInputs, strUniqueID) Then
                Try
                    g_ActivityObj.ConnectIDEFInput((CType(lstIDEFInputs.Items(counter), DeliverableListItem)).Deliverable)
                Catch ex As System.ArgumentException
                    FailedToConnectItemsToShape = True
                Catch ex As Exception
                    Throw ex
                End Try
                ' The yield to ProcessNavigatorSupport.DoEvents happens after every attempted
                ' connection, whether it succeeded or raised ArgumentException, but not for items
                ' that were already connected.
                ProcessNavigatorSupport.DoEvents()
            End If
            pbarActivity.Value += 1
        Next

        'Connect any controls that the user wants added to the shape
        For counter = 0 To lstIDEFControls.Items.Count - 1
            strUniqueID = (CType(lstIDEFControls.Items(counter), DeliverableListItem)).UniqueID
            If Not CheckIfItemExistsInCollection(colControls, strUniqueID) Then
                Try
                    g_ActivityObj.ConnectIDEFControl((CType(lstIDEFControls.Items(counter), DeliverableListItem)).Deliverable)
                Catch ex As System.ArgumentException
                    FailedToConnectItemsToShape = True
                Catch ex As Exception
                    Throw ex
                End Try
                ProcessNavigatorSupport.DoEvents()
            End If
            pbarActivity.Value += 1
        Next

        'Connect any mechanisms that the user wants added to the shape
        For counter = 0 To lstIDEFMechanisms.Items.Count - 1
            strUniqueID = (CType(lstIDEFMechanisms.Items(counter), DeliverableListItem)).UniqueID
            If Not CheckIfItemExistsInCollection(colMechanisms, strUniqueID) Then
                Try
                    g_ActivityObj.ConnectIDEFMechanism((CType(lstIDEFMechanisms.Items(counter), DeliverableListItem)).Deliverable)
                Catch ex As System.ArgumentException
                    FailedToConnectItemsToShape = True
                Catch ex As Exception
                    Throw ex
                End Try
                ProcessNavigatorSupport.DoEvents()
            End If
            pbarActivity.Value += 1
        Next

        'Connect any outputs that the user wants added to the shape
        For counter = 0 To lstIDEFOutputs.Items.Count - 1
            strUniqueID = (CType(lstIDEFOutputs.Items(counter), DeliverableListItem)).UniqueID
            If Not CheckIfItemExistsInCollection(colOutputs, strUniqueID) Then
                Try
                    g_ActivityObj.ConnectOutput(CType(lstIDEFOutputs.Items(counter), DeliverableListItem).Deliverable)
                Catch ex As System.ArgumentException
                    FailedToConnectItemsToShape = True
                Catch ex As Exception
                    Throw ex
                End Try
                ProcessNavigatorSupport.DoEvents()
            End If
            pbarActivity.Value += 1
        Next

        'Disconnect any right-side inputs that the user wants removed from the shape
        For counter = 1 To colRSInputs.Count
            If Not mencRightSideInputs.Contains(colRSInputs.Item(counter).UniqueID) Then
                g_ActivityObj.DisconnectRightSideInput(colRSInputs.Item(counter))
            End If
            pbarActivity.Value += 1
        Next

        ' One warning is reported at the end, however many connections failed, and the update
        ' itself is not rolled back.
        If FailedToConnectItemsToShape Then
            'Display a warning message if the activity has already been deleted from the shape
            gEventProgress.ReportEvent("One or more deliverables that you selected to connect have been deleted since this dialog was loaded.", ProcessNavigatorConstants.enumMessageType.trException)
        End If

    End Sub

    ''' <summary>
    ''' Clears the prompt area by passing empty caption and text to SetPrompt.
    ''' </summary>
    Private Sub MouseOut()

        SetPrompt("", "")

    End Sub

    ''' <summary>
    ''' Each tab's content is built on its first visit only, guarded by its loaded flag, and
    ''' intPreviousTab records the tab just shown.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        'Perform any actions required before moving to the new tab page
        Try
            Select Case TabControlSelectedIndex
                Case ActivityTabs.tabIDEF0
                    ' mblnIDEF0Checked is set whether or not the checks ran, so the Alert Invalid
                    ' registry value is read only on the first visit to the IDEF0 tab.
                    If Not mblnIDEF0Checked Then
                        'The user has elected to perform right-side prompts
                        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Alert Invalid", True)) Then
                            PerformRightSideCheck()
                            PerformMultipleConnectionsCheck()
                        End If
                        mblnIDEF0Checked = True
                    End If
                    intPreviousTab = ActivityTabs.tabIDEF0

                Case ActivityTabs.tabConxPoints
                    'User is currently on "Connection Points" tab
                    If Not mblnLoadedConxPoints Then LoadConxPointsTab()
                    intPreviousTab = ActivityTabs.tabConxPoints

                Case ActivityTabs.tabNavigation
                    'User is currently on "Navigation Bar" tab
                    If Not mblnLoadedNavigation Then LoadNavigationTab()
                    intPreviousTab = ActivityTabs.tabNavigation

                Case ActivityTabs.tabProperties
                    'User is currently on "Properties" tab
                    If Not mblnLoadedProperties Then LoadPropertiesTab()
                    intPreviousTab = ActivityTabs.tabProperties

                Case ActivityTabs.tabNodeProperties
                    'User is currently on "Constituents" tab
                    If CanLoadNodeProperties() Then
                        If Not mblnLoadedNodeProperties Then LoadNodePropertiesTab()
                        intPreviousTab = ActivityTabs.tabNodeProperties
                    End If

                Case ActivityTabs.tabRoleClarity
                    'User is currently on "Role Clarity" tab
                    If mblnRACI0Checked Then

                        If Not mblnLoadRoleClarityProperties Then LoadRoleClarityTab()
                        mblnRACI0Checked = True
                    End If
                    intPreviousTab = ActivityTabs.tabRoleClarity

            End Select
        Catch ex As System.Exception
            ' Any exception from a tab's loading or checks is passed to
            ' RaiseUnanticipatedException with an empty message and does not propagate out of the
            ' handler.
            gEventProgress.RaiseUnanticipatedException("", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the available-roles list from the values of the four RACI properties, then hands
    ''' objProperties and pbarProgress to RetrieveShapeSheetPropertiesforRoles to fill the per-role
    ''' lists.
    ''' </summary>
    Public Sub LoadXMLRoleClarityTab(ByRef objProperties As Global.Renvarex.ProcessNavigator.Common.ProcessObjects.Properties, ByRef pbarProgress As ProgressBar, ByVal strXMLElementTagName As String)

        ' Only the length of this array is used below, as the cap on how many matching properties
        ' are read; it does not set their order.
        Dim lstOrderedListOfProperties As String() = {"RESPONSIBILITY", "ACCOUNTABILITY", "CONSULTED", "INFORMED"}

        Dim props As New DataAccess.Properties
        'Retrieve costing properties
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Process Metrics", False)) Then
            Dim ProcessMetrics As New DataAccess.ProcessMetrics()
            ProcessMetrics.CombineInto(props)
        End If

        'Populate list of roles in Role Clarity tab
        For Each value As String In props.ActivityProperties.FindProperties(Function(p) p.Name.ToUpper.Equals("RESPONSIBILITY") OrElse p.Name.ToUpper.Equals("ACCOUNTABILITY") OrElse p.Name.ToUpper.Equals("CONSULTED") OrElse p.Name.ToUpper.Equals("INFORMED")).Take(lstOrderedListOfProperties.Length).SelectMany(Function(p) p.Values).OrderBy(Function(s) s)
            ' Items.Contains skips values already listed, whether they were added earlier in this
            ' loop or before the call, so each role appears once.
            If Not lstAvailableRoles.Items.Contains(value) Then
                lstAvailableRoles.Items.Add(value)
            End If
        Next

        'Populate lists with data
        RetrieveShapeSheetPropertiesforRoles(objProperties, pbarProgress)

    End Sub

End Class
