' Event handlers and helpers for the activity properties dialog, which write the edited values
' back to the shared g_ActivityObj. OK runs the update routines in a fixed order: general and grid
' properties, roles, connection points, navigation, then inputs and outputs. The roles, connection
' point and navigation steps run only when their m*Loaded* flag is set, so tabs that were never
' loaded leave the activity untouched. The progress bar pbarActivity is shared by the update
' routines, and each one resets its range before use. Mouse-move handlers either show a context
' prompt through SetPrompt or clear it through MouseOut, and the Tips button shows or hides that
' prompt panel.
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants

Partial Friend Class frmActivityProperties
    Inherits System.Windows.Forms.Form

#Region "Member Variables"
#End Region
#Region "Initialisation"
#End Region
#Region "Properties"
    ''' <summary>
    ''' Wraps the mblnInitialising flag without adding any logic of its own.
    ''' </summary>
    Private Property IsInitialising() As Boolean
        Get
            Return mblnInitialising
        End Get
        Set(ByVal Value As Boolean)
            mblnInitialising = Value
        End Set
    End Property
#End Region
#Region "Private Methods"

    ''' <summary>
    ''' Saves the General tab fields and the two property grids back to g_ActivityObj. A progress
    ''' bar tracks the work: four fixed steps (name, description, level, ID) plus one unit for each
    ''' grid row and each deleted property of every grid that was loaded.
    ''' </summary>
    Private Sub UpdateActivityProperties()

        Dim objProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties
        Dim lngTotalRows As Integer
        Dim lngDeletedProperties As Integer

        ' The base range of 4 covers the four fixed field updates made further down.
        With Me.pbarActivity
            .Minimum = 0
            .Maximum = 4
        End With

        ' The properties grid is counted only if it was loaded, so an unopened tab adds nothing to
        ' the range and is not written back.
        If mblnLoadedProperties = True Then

            Dim objCount As New CountRows

            With Me.vgridProperties
                ' The CountRows operation walks every row of the grid, including nested rows, and
                ' its total gives the number of progress steps for that grid.
                .RowsIterator.DoOperation(objCount)
                lngTotalRows = objCount.TotalRowsCount
            End With

            lngDeletedProperties = Me.mcolDeletedProperties.Count

            ' For example, with 10 grid rows and 2 deleted properties, Maximum becomes 4 + 10 + 2
            ' = 16.
            Me.pbarActivity.Maximum = Me.pbarActivity.Maximum + lngTotalRows + lngDeletedProperties

        End If

        ' The node grid adds its rows and deletions on top of the main grid. Continuing the
        ' example, 3 rows and 1 deletion raise Maximum from 16 to 20.
        If mblnLoadedNodeProperties = True Then

            ' A new CountRows is used so that the count from the main grid does not carry over.
            ' lngTotalRows and lngDeletedProperties are simply overwritten.
            Dim objCount As New CountRows

            With Me.vgridNodeProperties
                .RowsIterator.DoOperation(objCount)
                lngTotalRows = objCount.TotalRowsCount
            End With

            lngDeletedProperties = Me.mcolNodeDeletedProperties.Count

            Me.pbarActivity.Maximum = Me.pbarActivity.Maximum + lngTotalRows + lngDeletedProperties

        End If

        ' The bar is reset and shown only after Maximum is final, so Value stays within range as
        ' it advances.
        Me.pbarActivity.Value = 0
        Me.pbarActivity.Visible = True

        'Update properties
        objProperties = g_ActivityObj.Properties

        ' If the activity exposes no Properties object, an exception-type event is reported and no
        ' field is saved, not even the name. The bar is still driven to Maximum and hidden below.
        If objProperties Is Nothing Then
            gEventProgress.ReportEvent("An attempt to bind " & g_ActivityObj.Name & "'s properties has failed. Please check that Process Navigator is correctly installed and try again.", enumMessageType.trException)
        Else
            'Update name
            If bChange_Name = True Then g_ActivityObj.Name = txtName.Text

            ' Each fixed step advances the bar even when its change flag is False, so the four
            ' steps always use exactly the base range of 4.
            Me.pbarActivity.Value = Me.pbarActivity.Value + 1

            'Update description
            If bChange_Description = True Then objProperties.Item(c_strPromptLabel_Description).Value = txtDescription.Text

            Me.pbarActivity.Value = Me.pbarActivity.Value + 1

            'Update level label
            If bChange_Level = True Then objProperties.Item(c_strPromptLabel_Level).Value = txtLevel.Text

            Me.pbarActivity.Value = Me.pbarActivity.Value + 1

            'Update ID text
            If bChange_ID = True Then objProperties.Item(c_strPromptLabel_ID).Value = txtID.Text

            Me.pbarActivity.Value = Me.pbarActivity.Value + 1

            'Update other properties
            If mblnLoadedProperties = True Then UpdateProperties(objProperties, Me.mcolDeletedProperties, Me.vgridProperties, Me.pbarActivity)

            ' The node grid writes into mcolNodeProperties rather than into the activity's
            ' Properties object.
            If mblnLoadedNodeProperties = True Then UpdateProperties(Me.mcolNodeProperties, Me.mcolNodeDeletedProperties, Me.vgridNodeProperties, Me.pbarActivity)

        End If

        ' Forcing Value to Maximum completes the bar whatever point UpdateProperties reached,
        ' before it is hidden.
        Me.pbarActivity.Value = Me.pbarActivity.Maximum
        Me.pbarActivity.Visible = False

    End Sub
    ''' <summary>
    ''' Applies the Navigation tab to the activity's drill-down behaviour. With Basic selected, the
    ''' drill-down is set to default. With Advanced selected, it is set to an external target or to
    ''' a document hyperlink.
    ''' </summary>
    Private Sub UpdateNavigationProperties()

        'Update the navigation properties
        Dim objActivity As Activity
        ' Holds the behaviour from before this save, so the clean-up below runs only on a real
        ' change away from a non-default setting.
        Dim enumDrillDownSetting As ElementBase.enumDrillDownBehaviour

        objActivity = g_ActivityObj

        'capture the current setting
        enumDrillDownSetting = objActivity.DrillDownBehaviour

        'Decide whether basic or advanced and if the latter what type
        If Me.optAdvanced.Checked = False Then

            ' Basic mode always resets to default, whatever the advanced controls contain.
            objActivity.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownDefault)

            'This will remove the page linked to the drilldown activty which have had the drilldown to page option
            'so if option is already set to drilldown to nothing then no need to call routine

            If enumDrillDownSetting <> ElementBase.enumDrillDownBehaviour.trDrillDownDefault Then
                ' CleanUpDrillDown is skipped when the activity was already default, since there
                ' is nothing to remove.
                objActivity.CleanUpDrillDown()
            End If

        Else

            ' If Advanced is checked but neither External nor Document is selected, nothing on the
            ' activity is changed.
            If Me.optExternal.Checked Then

                ' The external target text is passed straight to SetDrillDownBehaviour, and an
                ' empty text box passes an empty string.
                objActivity.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownExternal, Me.txtExternal.Text)
                'Set target address

            ElseIf Me.optDocument.Checked Then

                ' Either an address or a sub-address alone is enough to create a document link.
                ' For example, an empty address with a page name in Subaddress still links within
                ' the document.
                If Me.txtAddress.Text <> "" Or Me.txtSubaddress.Text <> "" Then

                    'We are going to set the target to another document so set properties accordingly
                    objActivity.HyperlinkAddress = Me.txtAddress.Text
                    ' Both address parts are assigned before Hyperlinks(1) is used, so the
                    ' hyperlink exists when NewWindow is set.
                    objActivity.HyperlinkSubAddress = Me.txtSubaddress.Text
                    ' This line assumes the activity has at least one hyperlink at index 1 once
                    ' the address has been set.
                    objActivity.Hyperlinks(1).NewWindow = Me.chkNewWindow.Checked

                    ' The shadow is added only when the current user's "Auto Add Shadow" registry
                    ' setting is true. A missing value falls back to True. An existing shadow is
                    ' never turned off here.
                    If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto Add Shadow", True)) Then

                        objActivity.Shadow = True

                    End If

                    'Ensure that the drill down points to the second hyperlink
                    objActivity.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink)

                Else

                    'no address
                    objActivity.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownExternal)

                End If

            End If

        End If

        'release object
        objActivity = Nothing

    End Sub
    ''' <summary>
    ''' Applies the four connection-point sliders to the activity. A side is updated only if its
    ''' slider differs from the value recorded when the tab was loaded. The progress bar has one
    ''' step per side: top, right, bottom, left.
    ''' </summary>
    Private Sub UpdateActivityConnectionPoints()

        Dim lngTopCxPointDiff As Integer
        Dim lngRightCxPointDiff As Integer
        Dim lngBottomCxPointDiff As Integer
        Dim lngLeftCxPointDiff As Integer

        Me.pbarActivity.Minimum = 0
        Me.pbarActivity.Maximum = 4
        Me.pbarActivity.Value = 0

        Me.pbarActivity.Visible = True

        'update horizontal connection points
        lngTopCxPointDiff = GetSliderValue(sldTop)

        ' The comparison is against mlngConnectionPointsTop, the value captured at load time. For
        ' example, a slider still at 3 when the stored value is 3 skips the update.
        If lngTopCxPointDiff <> mlngConnectionPointsTop Then
            ' The cast requires g_ActivityObj to derive from VariableConnectionPointsElementBase,
            ' and an InvalidCastException is raised otherwise. The slider is read a second time
            ' here rather than reusing the local value.
            CType(g_ActivityObj, VariableConnectionPointsElementBase).UpdateConnectionPoints(ShapeSides.sstop, GetSliderValue(sldTop))
        End If

        ' The bar advances whether or not the side changed, which keeps it in step with the fixed
        ' range of 4.
        Me.pbarActivity.Value = Me.pbarActivity.Value + 1

        lngRightCxPointDiff = GetSliderValue(sldRight)
        If lngRightCxPointDiff <> mlngConnectionPointsRight Then
            CType(g_ActivityObj, VariableConnectionPointsElementBase).UpdateConnectionPoints(ShapeSides.ssRight, GetSliderValue(sldRight))
        End If

        Me.pbarActivity.Value = Me.pbarActivity.Value + 1

        lngBottomCxPointDiff = GetSliderValue(sldBottom)
        If lngBottomCxPointDiff <> mlngConnectionPointsBottom Then
            CType(g_ActivityObj, VariableConnectionPointsElementBase).UpdateConnectionPoints(ShapeSides.ssBottom, GetSliderValue(sldBottom))
        End If

        Me.pbarActivity.Value = Me.pbarActivity.Value + 1

        lngLeftCxPointDiff = GetSliderValue(sldLeft)
        If lngLeftCxPointDiff <> mlngConnectionPointsLeft Then
            CType(g_ActivityObj, VariableConnectionPointsElementBase).UpdateConnectionPoints(ShapeSides.ssLeft, GetSliderValue(sldLeft))
        End If

        Me.pbarActivity.Value = Me.pbarActivity.Value + 1

        ' Value already equals Maximum after four increments, and setting it here guarantees a
        ' full bar before it is hidden.
        Me.pbarActivity.Value = Me.pbarActivity.Maximum
        Me.pbarActivity.Visible = False

    End Sub
    ''' <summary>
    ''' Discards the dialog without writing anything to the activity. Only the two main property
    ''' collections are released before the form closes.
    ''' </summary>
    Private Sub CancelProperties()

        'Simply close current form - since no changes would have been made to
        'properties leave this as is

        'clear module level variables
        Me.mcolProperties = Nothing
        Me.mcolDeletedProperties = Nothing

        'Close down dialog
        CloseDialog()

    End Sub
    ''' <summary>
    ''' Updates the tips panel caption and text. Each is assigned only when it differs, so the
    ''' continuous MouseMove events that call this method do not reassign an unchanged value.
    ''' </summary>
    Private Sub SetPrompt(ByRef strCaption As String, ByRef strText As String)

        If fraPrompt.Text <> strCaption Then
            fraPrompt.Text = strCaption
        End If
        If lblPrompt.Text <> strText Then
            lblPrompt.Text = strText
        End If

    End Sub
    ''' <summary>
    ''' The single exit point used by both OK and Cancel.
    ''' </summary>
    Private Sub CloseDialog()

        'Close down form
        Me.Close()

    End Sub
    ''' <summary>
    ''' Called once from the first Activated event, and currently only loads the General and IDEF0
    ''' tab.
    ''' </summary>
    Private Sub InitialiseActivityForm()

        'Initialise activity form
        LoadGeneralAndIDEF0Tab()

    End Sub

#End Region
#Region "Form, Control and Associated Events"
    ''' <summary>
    ''' Converts the address in the active target box between relative and absolute form whenever
    ''' the Relative box is toggled. Paths are resolved against the parent map's path.
    ''' </summary>
    Private Sub chkRelative_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRelative.CheckStateChanged

        Dim strHyperlinkAddress As String

        ' External takes priority over Document when choosing which text box to convert.
        If Me.optExternal.Checked Then
            strHyperlinkAddress = Me.txtExternal.Text
        ElseIf Me.optDocument.Checked Then
            strHyperlinkAddress = Me.txtAddress.Text
        End If

        ' An empty address is left as it is, because there is nothing to resolve.
        If strHyperlinkAddress <> "" Then

            If Me.chkRelative.CheckState = CheckState.Checked Then
                'Ensure that address is relative
                strHyperlinkAddress = FileSupport.GetRelativePath(g_ActivityObj.ParentMap.Path, strHyperlinkAddress, Nothing)
            Else
                'Ensure that Address is ABSOLUTE
                strHyperlinkAddress = FileSupport.GetFullPathFromRelative(strHyperlinkAddress, g_ActivityObj.ParentMap.Path)
            End If

        End If

        ' The result is written back to the same text box it was read from.
        If Me.optExternal.Checked Then
            Me.txtExternal.Text = strHyperlinkAddress
        ElseIf Me.optDocument.Checked Then
            Me.txtAddress.Text = strHyperlinkAddress
        End If

    End Sub
    ''' <summary>
    ''' Hovering over the Relative check box shows its explanation in the tips panel.
    ''' </summary>
    Private Sub chkRelative_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkRelative.MouseMove

        SetPrompt(c_strPromptLabel_UseRelative, c_strPromptText_UseRelative)

    End Sub
    ''' <summary>
    ''' The add-property panel is hidden only when AddUserProperty reports success, so a rejected
    ''' name leaves the panel open for correction.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        If AddUserProperty(vgridProperties, txtUserProperty) Then HideAddUser()
    End Sub
    Private Sub cmdAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdAddress.MouseMove

        ' The browse-address text constant is used for both the caption and the body of the
        ' prompt.
        SetPrompt(c_strPromptText_BrowseAddress, c_strPromptText_BrowseAddress)

    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        CancelProperties()
    End Sub
    Private Sub cmdCancel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove

        ' Cancel, OK and most labels clear the prompt on hover rather than showing their own tip.
        MouseOut()

    End Sub
    ''' <summary>
    ''' Lets the user pick a linked document with the shared file dialog. The dialog is seeded with
    ''' the current address, which is made absolute first if it is relative.
    ''' </summary>
    Private Sub cmdAddress_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddress.Click

        Dim strFullPath As String
        Try

            ' The address is converted to a full path only when the Relative box is enabled,
            ' checked and the address is not empty. In all other cases the text is used as it is.
            If chkRelative.Enabled AndAlso Me.chkRelative.CheckState = CheckState.Checked AndAlso txtAddress.Text <> "" Then
                strFullPath = FileSupport.GetFullPathFromRelative(txtAddress.Text, g_ActivityObj.ParentMap.Path)
            Else
                strFullPath = txtAddress.Text
            End If

            With Me.cdNavigation
                .Title = c_strPromptLabel_LinkToDocument
                ' The filter lists office documents, drawings, templates, stencils, workspaces,
                ' HTML and all files, in that order. The first entry is selected by default.
                .Filter = "Office Files (*.xls;*.doc;*.obd;*.ppt;*.mdb)|*.xls;*.doc;*.obd;*.ppt;*.mdb" & _
                    "|Visio Files(*.vdx;*.vst;*.vss;*.vsw)|*.vdx;*.vst;*.vss;*.vsw" & _
                    "|Drawings(*.vdx)|*.vdx" & _
                    "|Templates(*.vst)|*.vst" & _
                    "|Stencils(*.vss)|*.vss" & _
                    "|Workspaces(*.vsw)|*.vsw" & _
                    "|HTML Files(*.htm;*.html)|*.htm;*.html" & _
                    "|All Files(*.*)|*.*"
                .ShowReadOnly = False
                ' CheckFileExists is False, so a name that does not exist yet can be entered, but
                ' its folder must exist.
                .CheckFileExists = False
                .CheckPathExists = True
                .FileName = strFullPath
                Dim cancel As Boolean
                Try
                    ' Showing the dialog can raise ArgumentException for the seeded FileName. In
                    ' that case the dialog is shown again with an empty file name, and the empty
                    ' path is also kept in strFullPath.
                    cancel = (.ShowDialog() = System.Windows.Forms.DialogResult.Cancel)
                Catch ex As System.ArgumentException
                    strFullPath = ""
                    .FileName = strFullPath
                    cancel = (.ShowDialog() = System.Windows.Forms.DialogResult.Cancel)
                End Try

                If cancel = False Then
                    ' On return the path is made relative if the box is checked. This test does
                    ' not look at whether the box is enabled, unlike the seeding test above.
                    If chkRelative.CheckState = CheckState.Checked Then
                        txtAddress.Text = FileSupport.GetRelativePath(g_ActivityObj.ParentMap.Path, .FileName, Nothing)
                    Else
                        txtAddress.Text = .FileName
                    End If

                    'Sub Address
                    EnableSubAddress(True)
                End If
            End With
        Catch ex As Exception
            ' Any other failure while browsing is reported as an unanticipated exception instead
            ' of propagating out of the click handler.
            gEventProgress.RaiseUnanticipatedException("An exception occurred while browsing for the Link to Document Address", ex)
        End Try
    End Sub
    Private Sub cmdExternal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExternal.Click

        ' The external target picker receives the dialog, the text box to fill, the map path and
        ' the current Relative state, and handles both the selection and the path conversion.
        Dim objExternalFileDialog As ExternalFileDialog = New ExternalFileDialog(cdNavigation, txtExternal, g_ActivityObj.ParentMap.Path, (Me.chkRelative.CheckState = CheckState.Checked))

        objExternalFileDialog.SelectFile()

    End Sub
    ''' <summary>
    ''' Opens the decision help page when the activity's "Decision" property converts to True, and
    ''' the activity help page otherwise.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

        Dim strPage As String = g_ActivityObj.Properties("Decision").Value

        ' An empty value becomes 0, which is False. Any other text is converted implicitly to
        ' Boolean, so "True" selects decision help and "False" selects activity help.
        If IIf(strPage = String.Empty, 0, strPage) Then

            ProcessNavigatorSupport.OpenWebPage(enumWebPage.trDecisionHelp, True)

        Else

            ProcessNavigatorSupport.OpenWebPage(enumWebPage.trActivityHelp, True)

        End If

    End Sub
    Private Sub cmdHelp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove

        SetPrompt(c_strPromptLabel_Help, c_strPromptText_Help)

    End Sub
    Private Sub cmdHide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHide.Click
        HideAddUser()
    End Sub
    ''' <summary>
    ''' Collapses the add-user-property panel on whichever properties tab is selected. The grid
    ''' returns to its full height of 321 and the entry controls are disabled and cleared.
    ''' </summary>
    Private Sub HideAddUser()

        'Close user labels
        Select Case TabControlSelectedIndex
            Case ActivityTabs.tabProperties
                Me.vgridProperties.Height = 321
                Me.lblUserProperty.Enabled = False
                Me.txtUserProperty.Enabled = False
                Me.cmdAdd.Enabled = False
                Me.cmdHide.Enabled = False
                Me.txtUserProperty.Text = Nothing
            Case ActivityTabs.tabNodeProperties
                Me.vgridNodeProperties.Height = 321
                Me.lblNodeUserProperty.Enabled = False
                Me.txtNodeUserProperty.Enabled = False
                Me.cmdNodeAdd.Enabled = False
                Me.cmdNodeHide.Enabled = False
                Me.txtNodeUserProperty.Text = Nothing
        End Select

    End Sub
    ''' <summary>
    ''' Builds a fresh 1-based Collection of the 40 connection-point images, with no keys.
    ''' _imgConx_0 is at index 1 and _imgConx_39 at index 40, so image n is reached with index n +
    ''' 1.
    ''' </summary>
    Private Sub InitialiseConxPointCollection()

        mImgConx = New Collection()
        mImgConx.Add(_imgConx_0, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_1, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_2, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_3, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_4, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_5, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_6, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_7, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_8, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_9, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_10, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_11, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_12, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_13, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_14, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_15, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_16, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_17, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_18, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_19, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_20, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_21, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_22, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_23, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_24, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_25, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_26, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_27, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_28, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_29, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_30, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_31, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_32, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_33, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_34, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_35, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_36, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_37, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_38, Nothing, Nothing, Nothing)
        mImgConx.Add(_imgConx_39, Nothing, Nothing, Nothing)

    End Sub
    Private Sub cmdIDEFCAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIDEFCAdd.Click
        ' Each IDEF0 add and delete button forwards to its own list-box routine for controls,
        ' inputs, mechanisms or outputs.
        AddIDEFControlToListBoxes()
    End Sub
    Private Sub cmdIDEFCAdd_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdIDEFCAdd.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdIDEFCDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIDEFCDel.Click
        RemoveIDEFControlFromListBoxes()
    End Sub
    Private Sub cmdIDEFCDel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdIDEFCDel.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdIDEFIAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIDEFIAdd.Click
        AddIDEFInputToListBoxes()
    End Sub
    Private Sub cmdIDEFIAdd_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdIDEFIAdd.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdIDEFIDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIDEFIDel.Click
        RemoveIDEFInputFromListBoxes()
    End Sub
    Private Sub cmdIDEFIDel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdIDEFIDel.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdIDEFMAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIDEFMAdd.Click
        AddIDEFMechanismToListBoxes()
    End Sub
    Private Sub cmdIDEFMAdd_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdIDEFMAdd.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdIDEFMDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIDEFMDel.Click
        RemoveIDEFMechanismFromListBoxes()
    End Sub
    Private Sub cmdIDEFMDel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdIDEFMDel.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdIDEFOAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIDEFOAdd.Click
        AddIDEFOutputToListBoxes()
    End Sub
    Private Sub cmdIDEFOAdd_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdIDEFOAdd.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdIDEFODel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIDEFODel.Click
        RemoveIDEFOutputFromListBoxes()
    End Sub
    Private Sub cmdIDEFODel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdIDEFODel.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdInAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInAdd.Click
        AddInputToListBoxes()
    End Sub
    Private Sub cmdInAdd_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdInAdd.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdInDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInDel.Click
        RemoveInputFromListBoxes()
    End Sub
    Private Sub cmdInDel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdInDel.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdNodeAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNodeAdd.Click
        ' The same add-property logic as the main grid, applied to the node grid and its own text
        ' box.
        If AddUserProperty(vgridNodeProperties, txtNodeUserProperty) Then HideAddUser()
    End Sub
    Private Sub cmdNodeHide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNodeHide.Click
        HideAddUser()
    End Sub
    ''' <summary>
    ''' Commits every loaded tab to the activity and then closes the dialog. A wait cursor is shown
    ''' while the updates run.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Cursor.Current = Cursors.WaitCursor

        ' General and grid properties are always saved. This method guards each grid with its own
        ' loaded flag.
        UpdateActivityProperties()

        'Save activity roles
        If mblnLoadRoleClarityProperties = True Then
            SaveRoles()
        End If

        If mblnLoadedConxPoints = True Then
            UpdateActivityConnectionPoints()
        End If

        If mblnLoadedNavigation = True Then
            UpdateNavigationProperties()
        End If

        ' Inputs and outputs are saved without a loaded-flag check, unlike the three optional
        ' steps above.
        UpdateActivityInputsOutputs()

        'Clear module level variables
        Me.mcolProperties = Nothing
        ' Only the main property collections are released. The node collections are left as they
        ' are.
        Me.mcolDeletedProperties = Nothing

        Cursor.Current = Cursors.Default

        CloseDialog()

    End Sub
    Private Sub cmdOK_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdOutAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOutAdd.Click
        AddOutputToListBoxes()
    End Sub
    Private Sub cmdOutAdd_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdOutAdd.MouseMove

        MouseOut()

    End Sub
    Private Sub cmdOutDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOutDel.Click
        RemoveOutputFromListBoxes()
    End Sub
    Private Sub cmdOutDel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdOutDel.MouseMove

        MouseOut()

    End Sub
    ''' <summary>
    ''' Lets the user pick a page (sub-address) from the document in the address box. The path is
    ''' resolved to absolute first when Relative is checked.
    ''' </summary>
    Private Sub cmdSubAddress_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSubAddress.Click

        Dim objCol As Collection
        Dim strFullPath As String
        If chkRelative.CheckState = CheckState.Checked Then
            strFullPath = FileSupport.GetFullPathFromRelative(txtAddress.Text, g_ActivityObj.ParentMap.Path)
        Else
            strFullPath = txtAddress.Text
        End If

        ' GetSubAddresses returns an empty collection when the document's pages cannot be read,
        ' and this is reported as an exception event instead of opening a picker.
        objCol = gProcessObjects.GetSubAddresses(strFullPath)

        If objCol.Count = 0 Then

            gEventProgress.ReportEvent("The pages for the document '" & strFullPath & "' could not be read." & vbNewLine & "This may have been created in a newer version of Visio than the currently running Visio or the file may not be valid.", enumMessageType.trException)

        Else

            ' The current sub-address is passed in along with the page list, and the returned page
            ' name replaces the text box contents.
            Me.txtSubaddress.Text = GetPageName(objCol, Me.txtSubaddress.Text)

        End If

    End Sub
    Private Sub cmdSubAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdSubAddress.MouseMove

        SetPrompt(c_strPromptText_BrowseSubAddress, c_strPromptText_BrowseSubAddress)

    End Sub
    ''' <summary>
    ''' Toggles the tips panel by resizing the form: 539 pixels with tips shown, 467 without.
    ''' </summary>
    Private Sub cmdTips_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTips.Click

        ' The state is detected from the button caption. The hide caption carries a trailing
        ' space, so only the exact show caption takes the first branch.
        If Me.cmdTips.Text = "<< Show Tips" Then
            Me.Height = 539
            Me.fraPrompt.Visible = True
            Me.cmdTips.Text = ">> Hide Tips "
        Else
            Me.fraPrompt.Visible = False
            Me.Height = 467
            Me.cmdTips.Text = "<< Show Tips"
        End If

    End Sub
    ''' <summary>
    ''' Activated fires every time the form regains focus. The mblnIsActivated flag makes the tab
    ''' loading run only on the first activation.
    ''' </summary>
    Private Sub frmActivityProperties_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        If mblnIsActivated = False Then
            mblnIsActivated = True
            InitialiseActivityForm()
        End If
    End Sub
    Private Sub frmActivityProperties_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' The button and modifier values are scaled down from their WinForms bit positions by
        ' integer division. The handler then only clears the prompt.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        MouseOut()

    End Sub
    ''' <summary>
    ''' Shares the clear-prompt behaviour but has a ByRef legacy signature and no Handles clause, so
    ''' it runs only when called directly.
    ''' </summary>
    Private Sub fraAdvanced_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        MouseOut()
    End Sub
    Private Sub fraPrompt_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        MouseOut()
    End Sub
    Private Sub lblAD_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblAD.MouseMove

        MouseOut()

    End Sub
    Private Sub lblAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblAddress.MouseMove

        ' Hovering over the address and sub-address labels shows their hyperlink help in the tips
        ' panel.
        SetPrompt(c_strPromptLabel_HyperlinkAddress, c_strPromptText_HyperlinkAddress)

    End Sub
    Private Sub lblDescription_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblDescription.MouseMove
        MouseOut()
    End Sub
    Private Sub lblI_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblI.MouseMove
        MouseOut()
    End Sub
    Private Sub lblIDEFAD_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblIDEFAD.MouseMove
        MouseOut()
    End Sub
    Private Sub lblIDEFC_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblIDEFC.MouseMove
        MouseOut()
    End Sub
    Private Sub lblIDEFI_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblIDEFI.MouseMove
        MouseOut()
    End Sub
    Private Sub lblIDEFM_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblIDEFM.MouseMove
        MouseOut()
    End Sub
    Private Sub lblIDFEFO_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblIDFEFO.MouseMove
        MouseOut()
    End Sub
    Private Sub lblName_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblName.MouseMove
        MouseOut()
    End Sub
    Private Sub lblO_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblO.MouseMove
        MouseOut()
    End Sub
    Private Sub lblSubAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblSubAddress.MouseMove

        SetPrompt(c_strPromptLabel_HyperlinkSubAddress, c_strPromptText_HyperlinkSubAddress)

    End Sub
    ''' <summary>
    ''' Selecting an input enables the delete button. This handler never disables it again when the
    ''' selection is cleared.
    ''' </summary>
    Private Sub listInputs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listInputs.SelectedIndexChanged
        If Me.listInputs.SelectedItems.Count > 0 Then Me.cmdInDel.Enabled = True
    End Sub
#End Region

End Class
