#Region "Option Statements"

#End Region

''' <summary>
''' Dialog that edits the address, sub-address and new-window setting of g_HyperlinkCircleObj.
''' Changes are made to the controls first and are copied back to the shape only when OK is pressed.
''' </summary>
Friend Class frmHyperlinkCircleProperties

#Region "Constants"

    Private Const c_mstrModuleName As String = "frmHyperlinkCircleProperties"

    Private intCurFrame As Short

    ''' <summary>
    ''' Values 0 to 3 follow declaration order and are compared with TabControl1.SelectedIndex, so
    ''' their order has to match the order of the tab pages.
    ''' </summary>
    Private Enum DeliverableTabs As Integer
        tabGeneral
        tabConxPoints
        tabNavigation
        tabProperties
    End Enum

    Private Enum enumPosAttr As Integer
        trLeft
        trTop
    End Enum
    ''' <summary>
    ''' Caption and text pairs for the tips panel. SetPrompt puts the caption on fraPrompt and the
    ''' text in lblPrompt.
    ''' </summary>
    Private Const c_mstrPromptLabel_Default As String = ""
    Private Const c_mstrPromptText_Default As String = ""
    Private Const c_mstrPromptLabel_Name As String = "Name"
    Private Const c_mstrPromptText_Name As String = "Name of the Deliverable element, as represented by its displayed text."
    Private Const c_mstrPromptLabel_Parent As String = "Parent"
    Private Const c_mstrPromptText_Parent As String = "Parent Deliverable element of this Deliverable element."
    Private Const c_strPromptLabel_Description As String = "Description"
    Private Const c_strPromptText_Description As String = "A few sentences giving more detail about this Deliverable."
    Private Const c_mstrPromptLabel_DelInternal As String = "Source - Internal"
    Private Const c_mstrPromptText_DelInternal As String = "Select Internal if this Deliverable is produced and consumed within the company."
    Private Const c_mstrPromptLabel_DelExternal As String = "Source - External"
    Private Const c_mstrPromptText_DelExternal As String = "Select External if this Deliverable is produced or consumed outside the company."
    Private Const c_mstrPromptLabel_Help As String = "Help"
    Private Const c_mstrPromptLabel_OtherActivities As String = "Available Activities"
    Private Const c_mstrPromptText_OtherActivities As String = "This lists the Activities on the same page as the Deliverable. You can use these as suppliers or customers to the Deliverable by selecting them and clicking the relevant arrow button. Use SHIFT-Click for multi-select or CTRL-Click to toggle."
    Private Const c_mstrPromptLabel_Suppliers As String = "Suppliers"
    Private Const c_mstrPromptText_Suppliers As String = "Supplier Activities to the current Deliverable. You can Add or Remove Suppliers by using the arrow buttons."
    Private Const c_mstrPromptLabel_Customers As String = "Customers"
    Private Const c_mstrPromptText_Customers As String = "Customer Activities of the current Deliverable. You can Add or Remove Customers by using the arrow buttons."
    Private Const c_mstrPromptLabel_Normal As String = "Default Drill-Down Behaviour"
    Private Const c_mstrPromptText_Normal As String = "This is the default behaviour when you double-click a deliverable shape. The shape drills down to a links page that can be used to place links to related documents."
    Private Const c_mstrPromptLabel_Advanced As String = "Advanced Options"
    Private Const c_mstrPromptText_Advanced As String = "This option lets you specify the behaviour you'd like when the shape is double-clicked."
    Private Const c_mstrPromptLabel_LinkToDocument As String = "Link to Document or Reusable Process"
    Private Const c_mstrPromptText_LinkToDocument As String = "This option lets you specify a document to open, or allows you to link to a process map that may be the target of multiple Deliverables (a reusable process)."
    Private Const c_mstrPromptLabel_ExternalFile As String = "Drill Down to External File"
    Private Const c_mstrPromptText_ExternalFile As String = "This option lets you drill down to a links page, as with the default behaviour, but lets you choose an external Visio file and links to that when this shape is double-clicked."
    Private Const c_mstrPromptLabel_HyperlinkAddress As String = "Address"
    Private Const c_mstrPromptText_HyperlinkAddress As String = "This is the current file that this shape is linked to. To change this file, click on the '...' button."
    Private Const c_mstrPromptLabel_HyperlinkSubAddress As String = "Sub-Address"
    Private Const c_mstrPromptText_HyperlinkSubAddress As String = "If the file you are linking to is a Visio file, this corresponds to a page within the file."
    Private Const c_mstrPromptLabel_ViewFormat As String = "View Format"
    Private Const c_mstrPromptText_ViewFormat As String = "View format of the Deliverable."
    Private Const c_mstrPromptLabel_Format As String = "Format"
    Private Const c_mstrPromptText_Format As String = "Format of the Deliverable. For example, 'printed document', 'e-mail'."
    Private Const c_strPromptText_BrowseAddress As String = "This button lets you select the file you wish to link to."
    Private Const c_strPromptText_BrowseSubAddress As String = "This button lets you select the page within the file you wish to link to."
    Private Const c_mstrPromptLabel_Properties As String = "Properties Tab"
    Private Const c_mstrPromptText_Properties As String = "This is the information that your organisation wants to collect about its deliverables. Right-click to modify user properties."
    Private Const c_strPromptLabel_UseRelative As String = "Use Relative Path"
    Private Const c_strPromptText_UseRelative As String = "A relative path describes the location of the linked file in relation to the current map. You can move the map and the linked file together (that is, move the entire path structure) without breaking the link."

#End Region

    Private bChange_Parent As Boolean, bChange_Description As Boolean

#Region "Member Variables"

    Private Const c_mstrDeliverableTypeCell As String = "DeliverableType"
    Private Const c_mstrDeliverableTypeValueInput As String = "Input"
    Private Const c_mstrDeliverableTypeValueOutput As String = "Output"

    ' page load variables
    Private mblnLoadedGeneral As Boolean
    Private mblnLoadedConXPoints As Boolean
    Private mblnLoadedNavigation As Boolean
    Private mblnLoadedProperties As Boolean
    ''' <summary>
    ''' colDeletedProperties is created in the Load handler, not here, so it is Nothing until the
    ''' form has loaded.
    ''' </summary>
    Private colDeletedProperties As Collection
    Private colProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties

#End Region

#Region "Form Events"

    Private Const c_mlngHelpContextID As Short = 1

#End Region

#Region "ConX Points Page Variables"

    ' connection points
    Private mImgConx As Collection

    ' new connection points
    Private mlngUsedConnectionPointsTop As Integer
    Private mlngUsedConnectionPointsRight As Integer
    Private mlngUsedConnectionPointsBottom As Integer
    Private mlngUsedConnectionPointsLeft As Integer

    ' available connection points
    Private mlngConnectionPointsTop As Integer
    Private mlngConnectionPointsRight As Integer
    Private mlngConnectionPointsBottom As Integer
    Private mlngConnectionPointsLeft As Integer

    ' Working variable so we can tell when we are loading the form so we don't
    ' fire some events automatically
    Private mblnInitialising As Boolean

    ' shape positions
    Private Const c_lngDelTop As Integer = 32
    Private Const c_lngDelLeft As Integer = 74
    Private Const c_lngDelRight As Integer = 200
    Private Const c_lngDelBottom As Integer = 137
    Private Const c_lngDelWidth As Integer = 126
    Private Const c_lngDelHeight As Integer = 105
    ''' <summary>
    ''' Each table runs 0 to 9 in the first two dimensions and 0 to 1 in the last. Entries that no
    ''' Initialise routine sets stay 0.
    ''' </summary>
    Private intTopPos(9, 9, 1) As Integer
    Private intLeftPos(9, 9, 1) As Integer
    Private intRightPos(9, 9, 1) As Integer
    Private intBottomPos(9, 9, 1) As Integer


#End Region

    ''' <summary>
    ''' LoadNavigationTab reads g_HyperlinkCircleObj, so that object must be set before this form is
    ''' constructed. The fields are filled before the form is first shown.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        IsInitialising = True
        InitializeComponent()
        IsInitialising = False
        'Add any initialization after the InitializeComponent() call
        LoadNavigationTab()
    End Sub

#Region "Properties"

    ' Working variable so we can tell when we are loading the form so we don't
    ' fire some events automatically
    Private Property IsInitialising As Boolean
        Get
            Return mblnInitialising
        End Get
        Set(value As Boolean)
            mblnInitialising = value
        End Set
    End Property

#End Region

#Region "Public Methods - Startup"

    Private Sub CancelProperties()
        CloseDialog()
    End Sub

    Private Sub CloseDialog()
        Me.Close()
    End Sub


#End Region

#Region "Public Methods - General"

#End Region

#Region "Public Methods - Navigation"

    ''' <summary>
    ''' Converts the text in txtAddress between relative and absolute form each time the box
    ''' changes, using the ParentMap.Path of the shape. DirectCast raises InvalidCastException if
    ''' g_HyperlinkCircleObj is not an ElementBase. Only the text box changes here; the shape
    ''' receives the address on OK.
    ''' </summary>
    Private Sub chkRelative_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRelative.CheckStateChanged

        ' check to make sure the current address is not just "" (as that occurs when it is initialised)
        Dim strAddress As String
        strAddress = Me.txtAddress.Text
        If strAddress <> "" Then
            If Me.chkRelative.CheckState = CheckState.Checked Then
                strAddress = Common.Helper.FileSupport.GetRelativePath(DirectCast(g_HyperlinkCircleObj, Common.ProcessObjects.ElementBase).ParentMap.Path, strAddress, Nothing)
            Else
                strAddress = Common.Helper.FileSupport.GetFullPathFromRelative(strAddress, DirectCast(g_HyperlinkCircleObj, Common.ProcessObjects.ElementBase).ParentMap.Path)
            End If
        End If

        ' set the format
        Me.txtAddress.Text = strAddress

    End Sub

#End Region

#Region "Prompt Methods"


    ''' <summary>
    ''' MouseMove handlers call this on every pointer move, so each property is written only when
    ''' its value differs.
    ''' </summary>
    Private Sub SetPrompt(ByRef strCaption As String, ByRef strText As String)

        'check if the prompt caption is already the one to set
        If Me.fraPrompt.Text <> strCaption Then
            Me.fraPrompt.Text = strCaption
        End If

        'check if the prompt text is already the one to set
        If Me.lblPrompt.Text <> strText Then
            Me.lblPrompt.Text = strText
        End If

    End Sub

#End Region

#Region "General Tab Form Control Events"

    Private Sub chkFormat_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Dim Index As Integer
        Dim chkName As String
        Dim strCaption As String
        Dim strText As String

        strCaption = c_mstrPromptLabel_ViewFormat
        strText = c_mstrPromptText_ViewFormat

        SetPrompt(strCaption, strText)
    End Sub

    Private Sub chkRelative_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkRelative.MouseMove
        Dim Index As Integer
        Dim chkName As String
        Dim strCaption As String
        Dim strText As String

        strCaption = c_strPromptLabel_UseRelative
        strText = c_strPromptText_UseRelative

        SetPrompt(strCaption, strText)
    End Sub

#End Region
#Region "Form Events"

    ''' <summary>
    ''' Esc also ends up here, because cmdCancel is the form's CancelButton. Nothing is written
    ''' back, so edits in the fields are dropped.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        CancelProperties()
    End Sub

    Private Sub cmdCancel_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Enter
        Dim strCaption As String
        Dim strText As String

        strCaption = c_mstrPromptLabel_Default
        strText = c_mstrPromptText_Default

        SetPrompt(strCaption, strText)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        MouseOut()
    End Sub

    ''' <summary>
    ''' Lets the user pick the link target. A relative address is expanded against the map's path
    ''' first, so the dialog is given a full path to start from.
    ''' </summary>
    Private Sub cmdAddress_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddress.Click
        Dim blnCancel As Boolean
        Dim strCurrentPath As String

        ' v1.0.4 - call method that makes sure that the link address
        ' is properly formed
        If Me.chkRelative.Enabled AndAlso Me.chkRelative.CheckState = CheckState.Checked AndAlso Me.txtAddress.Text <> "" Then
            strCurrentPath = Common.Helper.FileSupport.GetFullPathFromRelative(Me.txtAddress.Text, DirectCast(g_HyperlinkCircleObj, Common.ProcessObjects.ElementBase).ParentMap.Path)
        Else
            strCurrentPath = Me.txtAddress.Text
        End If

        With Me.cdNavigation
            .Title = c_mstrPromptLabel_LinkToDocument

            ' Entries come in description|pattern pairs, and FileDialog raises ArgumentException
            ' for a filter that does not follow that form. The position of a pair is its
            ' FilterIndex, counted from 1.
            .Filter = "Office Files (*.xls;*.doc;*.obd;*.ppt;*.mdb)|" & _
                                "*.xls;*.doc;*.obd;*.ppt;*.mdb|" & _
                                "Visio Files(*.vdx;*.vst;*.vss;*.vsw)|" & _
                                "*.vdx;*.vst;*.vss;*.vsw|" & _
                                "Drawings(*.vdx)|*.vdx|" & _
                                "Templates(*.vst)|*.vst|" & _
                                "Stencils(*.vss)|*.vss|" & _
                                    "Workspaces(*.vsw)|*.vsw|" & _
                                "HTML Files(*.htm;*.html)|*.htm;*.html|" & _
                            "All Files(*.*)|*.*"

            .ShowReadOnly = False
            ' The chosen file need not exist yet, but its folder must.
            .CheckFileExists = False
            .CheckPathExists = True


            .FileName = strCurrentPath
            Try
                blnCancel = .ShowDialog = DialogResult.Cancel
            Catch ArgumentException As ArgumentException
                strCurrentPath = ""
                .FileName = strCurrentPath
                blnCancel = .ShowDialog = DialogResult.Cancel
            End Try
            If Not blnCancel Then
                ' FileName comes back as a full path. It is made relative only if the box is
                ' checked when the dialog closes.
                If Me.chkRelative.CheckState = CheckState.Checked Then
                    Me.txtAddress.Text = Common.Helper.FileSupport.GetRelativePath(DirectCast(g_HyperlinkCircleObj, Common.ProcessObjects.ElementBase).ParentMap.Path, .FileName, Nothing)
                Else
                    Me.txtAddress.Text = .FileName
                End If
                ' After any accepted choice the sub-address box is enabled. The page browse button
                ' is enabled only if the new address ends in VDX.
                EnableSubAddress(True)
            End If
        End With

    End Sub

    Private Sub cmdAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdAddress.MouseMove
        Dim Index As Short
        Dim cmdName As String
        Dim strCaption As String
        Dim strText As String

        strCaption = c_strPromptText_BrowseAddress
        strText = c_strPromptText_BrowseAddress

        SetPrompt(strCaption, strText)
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Common.Helper.ProcessNavigatorSupport.OpenWebPage(Common.Helper.ProcessNavigatorConstants.enumWebPage.trHyperlinkCircleHelp, True)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        Dim Index As Short
        Dim cmdName As String
        Dim strCaption As String
        Dim strText As String

        strCaption = c_mstrPromptLabel_Help
        strText = "Click here for context sensitive help."

        SetPrompt(strCaption, strText)
    End Sub

    Private Sub cmdInAdd_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        MouseOut()
    End Sub

    Private Sub cmdInDel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        MouseOut()
    End Sub

    ''' <summary>
    ''' Writes the fields back to g_HyperlinkCircleObj, then closes. The wait cursor covers only the
    ''' write.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' set hourglass
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


        ' navigation tab
        UpdateNavigationProperties()

        ' reset cursor
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' close dialog
        CloseDialog()

    End Sub

    Private Sub cmdOK_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Enter
        Dim strCaption As String
        Dim strText As String

        strCaption = c_mstrPromptLabel_Default
        strText = c_mstrPromptText_Default

        SetPrompt(strCaption, strText)
    End Sub

    Private Sub cmdOK_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove
        MouseOut()
    End Sub

    Private Sub cmdOutAdd_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        MouseOut()
    End Sub

    Private Sub cmdOutDel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        MouseOut()
    End Sub

    ''' <summary>
    ''' Reads the pages of the linked file so the user can pick one. The address is expanded against
    ''' the map's path whenever chkRelative is checked.
    ''' </summary>
    Private Sub cmdSubAddress_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSubAddress.Click
        Dim colPages As Collection
        Dim strSubAddress As String
        Dim strNewPage As String
        Dim strCurrentPath As String

        ' v1.0.4 - call method that makes sure that the link address
        ' is properly formed
        If Me.chkRelative.CheckState = CheckState.Checked Then
            strCurrentPath = Common.Helper.FileSupport.GetFullPathFromRelative(Me.txtAddress.Text, DirectCast(g_HyperlinkCircleObj, Common.ProcessObjects.ElementBase).ParentMap.Path)
        Else
            strCurrentPath = Me.txtAddress.Text
        End If

        colPages = gProcessObjects.GetSubAddresses(strCurrentPath)

        ' An empty page list is reported through gEventProgress, and the current sub-address is
        ' kept.
        If colPages.Count = 0 Then
            gEventProgress.ReportEvent("The pages for the document '" & strCurrentPath & "' could not be read." & vbCrLf & "This may have been created in a newer version of Visio than the currently running Visio or the file may not be valid.")
        Else
            ' set new page
            strNewPage = GetPageName(colPages, txtSubaddress.Text)
            Me.txtSubaddress.Text = strNewPage
        End If
    End Sub

    Private Sub cmdSubAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdSubAddress.MouseMove
        Dim Index As Short
        Dim cmdName As String
        Dim strCaption As String
        Dim strText As String

        strCaption = c_strPromptText_BrowseSubAddress
        strText = c_strPromptText_BrowseSubAddress

        SetPrompt(strCaption, strText)
    End Sub

    ''' <summary>
    ''' The current state is read from the button caption, so the test string must match "&lt;&lt;
    ''' Show Tips" exactly; note that the other caption ends in a space. The extra 72 pixels (506 −
    ''' 434) make room for fraPrompt, which is 65 high.
    ''' </summary>
    Private Sub cmdTips_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTips.Click
        If Me.cmdTips.Text = "<< Show Tips" Then
            Me.Height = 506
            Me.fraPrompt.Visible = True
            Me.cmdTips.Text = ">> Hide Tips "
        Else
            Me.fraPrompt.Visible = False
            Me.Height = 434
            Me.cmdTips.Text = "<< Show Tips"
        End If
    End Sub

    Private Sub cmdTips_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdTips.MouseMove
        MouseOut()
    End Sub

    ''' <summary>
    ''' A Static local in an instance method lives per form instance, so the flag is set on the
    ''' first activation only.
    ''' </summary>
    Private Sub frmHyperlinkCircleProperties_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Static gblnFormActivateComplete As Boolean
        If Not gblnFormActivateComplete Then
            gblnFormActivateComplete = True
        End If
    End Sub

    Private Sub frmHyperlinkCircleProperties_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.GotFocus
        MouseOut()
    End Sub

    ''' <summary>
    ''' A new collection is created on every Load, so the list of deleted properties starts empty
    ''' each time the form loads.
    ''' </summary>
    Private Sub frmHyperlinkCircleProperties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        colDeletedProperties = New Collection
    End Sub

    Private Sub frmHyperlinkCircleProperties_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        MouseOut()
    End Sub


    Private Sub pbarDeliverable_MouseMove(sender As Object, e As MouseEventArgs) Handles pbarDeliverable.MouseMove
        MouseOut()
    End Sub

    ''' <summary>
    ''' Resets the tips panel to the default caption and text. It is wired to MouseMove of the form,
    ''' the tab control, the buttons and the progress bar, so moving off a described control clears
    ''' its tip.
    ''' </summary>
    Private Sub MouseOut()
        Const c_strModuleName As String = "MouseOut"

        'delete the the prompt caption and text
        Dim strCaption As String
        Dim strText As String

        strCaption = c_mstrPromptLabel_Default
        strText = c_mstrPromptText_Default

        SetPrompt(strCaption, strText)
    End Sub


    ''' <summary>
    ''' Loads the navigation tab the first time it is selected. mblnLoadedNavigation stops later
    ''' selections from overwriting the user's edits with the shape's stored values.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedIndex
            Case CInt(DeliverableTabs.tabNavigation)
                If Not mblnLoadedNavigation Then
                    LoadNavigationTab()
                End If
            Case Else

        End Select
    End Sub


    ''' <summary>
    ''' The reading is flipped for a vertical TrackBar (Orientation 1). With Maximum 10, a Value of
    ''' 3 reads as 8. SetSliderValue applies the same flip, so the two round-trip.
    ''' </summary>
    Private Function GetSliderValue(ByRef sldSlider As System.Windows.Forms.TrackBar) As Integer
        If sldSlider.Orientation = 1 Then
            GetSliderValue = sldSlider.Maximum + 1 - sldSlider.Value
        Else
            GetSliderValue = sldSlider.Value
        End If
    End Function

    ''' <summary>
    ''' Inverse of GetSliderValue: with Maximum 10, an intValue of 8 sets Value to 3. For a vertical
    ''' slider, intValue must lie between 1 and Maximum + 1 − Minimum. An intValue of 0 would ask
    ''' for 11, and TrackBar rejects out-of-range values with ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub SetSliderValue(ByRef sldSlider As System.Windows.Forms.TrackBar, ByVal intValue As Integer)
        If sldSlider.Orientation = 1 Then
            sldSlider.Value = sldSlider.Maximum + 1 - intValue
        Else
            sldSlider.Value = intValue
        End If
    End Sub

#End Region

#Region "Load and Save Methods - Navigation Tab"

    ''' <summary>
    ''' Copies the shape's hyperlink into the controls. The progress bar runs 0 to 2 with one step
    ''' per stage. Adding a stage without raising Maximum would push Value past it, and ProgressBar
    ''' rejects that with an exception.
    ''' </summary>
    Private Sub LoadNavigationTab()

        ' set progress bar values
        Me.pbarDeliverable.Minimum = 0
        Me.pbarDeliverable.Value = 0
        Me.pbarDeliverable.Maximum = 2

        ' set hourglass
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' show progress bar
        Me.pbarDeliverable.Visible = True

        ' set default value to use relative path
        Me.chkRelative.CheckState = CheckState.Checked

        ' increment counter
        Me.pbarDeliverable.Value += 1


        ' set hyperlink information
        With g_HyperlinkCircleObj

            ' The address is loaded before the check state is set from it.
            ' chkRelative_CheckStateChanged leaves txtAddress alone only while the text is still
            ' blank.
            Me.txtAddress.Text = .HyperlinkAddress

            Me.txtSubaddress.Text = .HyperlinkSubAddress

            ' if there is an existing hyperlink on this shape, display current setting
            If .Hyperlinks.Count > 0 Then
                Me.chkNewWindow.Checked = .Hyperlinks(1).NewWindow
            End If

            ' if Address not blank, see if relative or absolute
            If Me.txtAddress.Text <> "" Then
                If Common.Helper.FileSupport.IsRelativePath(Me.txtAddress.Text) Then
                    Me.chkRelative.CheckState = CheckState.Checked
                Else
                    ' Unchecking here fires chkRelative_CheckStateChanged. Because the address is
                    ' now non-blank, that handler passes it through GetFullPathFromRelative and
                    ' writes the result back into txtAddress.
                    Me.chkRelative.CheckState = CheckState.Unchecked
                End If
            End If

        End With

        ' increment counter
        Me.pbarDeliverable.Value += 1

        ' store values
        mblnLoadedNavigation = True

        ' reset mouse pointer
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' hide progress bar
        Me.pbarDeliverable.Visible = False

    End Sub

    ''' <summary>
    ''' Enables or disables the sub-address label and box together, switching the box's back colour
    ''' to match.
    ''' </summary>
    Private Sub EnableSubAddress(ByVal blnEnabled As Boolean)
        Me.lblSubAddress.Enabled = blnEnabled
        If blnEnabled Then
            Me.txtSubaddress.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483643)
        Else
            Me.txtSubaddress.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
        End If
        Me.txtSubaddress.Enabled = blnEnabled

        ' Only the last three characters are tested, ignoring case. "Map.vdx" enables the button
        ' and "Map.vsd" does not. An address shorter than three characters is compared whole,
        ' without error.
        If Strings.Right(UCase(Me.txtAddress.Text), 3) = "VDX" Then
            Me.cmdSubAddress.Enabled = blnEnabled
        Else
            Me.cmdSubAddress.Enabled = False
        End If

    End Sub

    Private Sub txtSubAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtSubaddress.MouseMove
        Dim Index As Short
        Dim txtName As String
        Dim strCaption As String
        Dim strText As String

        strCaption = c_mstrPromptLabel_HyperlinkSubAddress
        strText = c_mstrPromptText_HyperlinkSubAddress

        SetPrompt(strCaption, strText)
    End Sub

    Private Sub txtAddress_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAddress.TextChanged
    End Sub

    Private Sub txtAddress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtAddress.MouseMove
        Dim Index As Short
        Dim txtName As String
        Dim strCaption As String
        Dim strText As String

        strCaption = c_mstrPromptLabel_HyperlinkAddress
        strText = c_mstrPromptText_HyperlinkAddress

        SetPrompt(strCaption, strText)
    End Sub


#Region "Navigation Tab Update Procedures"

    ''' <summary>
    ''' The address is stored exactly as shown, so whether it is relative or absolute follows
    ''' chkRelative at the moment OK is pressed. Index 1 is the same hyperlink that
    ''' LoadNavigationTab reads NewWindow from.
    ''' </summary>
    Private Sub UpdateNavigationProperties()

        With g_HyperlinkCircleObj
            .HyperlinkAddress = txtAddress.Text
            .HyperlinkSubAddress = txtSubaddress.Text
            .Hyperlinks(1).NewWindow = chkNewWindow.Checked

        End With
    End Sub


#End Region
#End Region

    Private Sub TabControl1_MouseMove(sender As Object, e As MouseEventArgs) Handles TabControl1.MouseMove
        MouseOut()
    End Sub

    Private Sub txtDescription_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        Dim strCaption As String
        Dim strText As String

        strCaption = c_strPromptLabel_Description
        strText = c_strPromptText_Description

        SetPrompt(strCaption, strText)

    End Sub

#Region "Initialise Variables"

    ''' <summary>
    ''' Fills intTopPos with connection point positions along the top edge of the preview shape. The
    ''' first index is the shape (0 square, 1 and 2 the triangles, then one more side per step up to
    ''' 9). Shape s uses points 0 to s, so the square has one point and the last row has ten. The
    ''' last index holds the horizontal coordinate in 0 and the vertical one in 1, inside the box
    ''' from (74, 32) to (200, 137).
    ''' </summary>
    Private Sub InitialiseTopPos()
        ' Square Height
        intTopPos(0, 0, 0) = c_lngDelBottom  ' top left
        intTopPos(0, 0, 1) = c_lngDelTop     ' top right
        ' Triangle (pointing up) Height
        intTopPos(1, 0, 0) = 121 ' top left point       ''''''''''StartValues + 88
        intTopPos(1, 0, 1) = c_lngDelTop ' top right point
        intTopPos(1, 1, 0) = 153 ' top right point
        intTopPos(1, 1, 1) = c_lngDelTop ' bottom-left and right point
        ' Triangle (pointing down) Height
        intTopPos(2, 0, 0) = 113 ' Top left point          '''''''''''StartValues + 80
        intTopPos(2, 0, 1) = 34  ' Top right point
        intTopPos(2, 1, 0) = c_lngDelBottom ' Bottom mid point
        intTopPos(2, 1, 1) = c_lngDelTop    ' Nothing
        intTopPos(2, 2, 0) = 161 ' Top left point
        intTopPos(2, 2, 1) = 34  ' Top right point
        ' Pentagon Height
        intTopPos(3, 0, 0) = 108
        intTopPos(3, 0, 1) = 35
        intTopPos(3, 1, 0) = 127 ' Top left point         ''''''''''''StartValues + 74
        intTopPos(3, 1, 1) = c_lngDelTop ' Top mid point
        intTopPos(3, 2, 0) = 147 ' Top right point
        intTopPos(3, 2, 1) = c_lngDelTop
        intTopPos(3, 3, 0) = 166
        intTopPos(3, 3, 1) = 35
        ' Hexagon
        intTopPos(4, 0, 0) = c_lngDelHeight
        intTopPos(4, 0, 1) = 36
        intTopPos(4, 1, 0) = 121
        intTopPos(4, 1, 1) = c_lngDelTop
        intTopPos(4, 2, 0) = c_lngDelBottom
        intTopPos(4, 2, 1) = c_lngDelTop
        intTopPos(4, 3, 0) = 153
        intTopPos(4, 3, 1) = c_lngDelTop
        intTopPos(4, 4, 0) = 169
        intTopPos(4, 4, 1) = 36
        ' Hectogon
        intTopPos(5, 0, 0) = 103   'X          ''''''''''''StartValue + 70
        intTopPos(5, 0, 1) = 38   'X + 14
        intTopPos(5, 1, 0) = 117   'X + 14     ''''''''''''StartValue + 80
        intTopPos(5, 1, 1) = 33   'X + 14
        intTopPos(5, 2, 0) = 130   'X + 44     ''''''''''''StartValue + 90
        intTopPos(5, 2, 1) = c_lngDelTop
        intTopPos(5, 3, 0) = 144   'X + 88     ''''''''''''StartValue + 100
        intTopPos(5, 3, 1) = c_lngDelTop
        intTopPos(5, 4, 0) = 157   'X + 132    ''''''''''''StartValue + 110
        intTopPos(5, 4, 1) = 33   'X + 14
        intTopPos(5, 5, 0) = 171   'X + 148    ''''''''''''StartValue + 120
        intTopPos(5, 5, 1) = 38   'X + 14
        ' Heptogon
        intTopPos(6, 0, 0) = 101   'X          '''''''''''StartValue + 70
        intTopPos(6, 0, 1) = 38    'X + 14
        intTopPos(6, 1, 0) = 113   'X + 14     '''''''''''StartValue + 80
        intTopPos(6, 1, 1) = 34    'X + 14
        intTopPos(6, 2, 0) = 125   'X + 44     '''''''''''StartValue + 90
        intTopPos(6, 2, 1) = c_lngDelTop    'X + 74     '''''''''''StartValue + 100
        intTopPos(6, 3, 0) = c_lngDelBottom   'X + 44     '''''''''''StartValue + 90
        intTopPos(6, 3, 1) = c_lngDelTop    'X + 74     '''''''''''StartValue + 100
        intTopPos(6, 4, 0) = 149   'X + 104    '''''''''''StartValue + 95
        intTopPos(6, 4, 1) = c_lngDelTop    'X + 74     '''''''''''StartValue + 100
        intTopPos(6, 5, 0) = 161   'X = 148    '''''''''''StartValue + 115
        intTopPos(6, 5, 1) = 34    'X + 14
        intTopPos(6, 6, 0) = 173   'X + 148    ''''''''''StartValue + 120
        intTopPos(6, 6, 1) = 38    'X + 14
        ' Octogon
        intTopPos(7, 0, 0) = 100   'X          ''''''''''StartValue + 70
        intTopPos(7, 0, 1) = 39  'X + 14
        intTopPos(7, 1, 0) = 111   'X + 14     ''''''''''StartValue + 78
        intTopPos(7, 1, 1) = 34
        intTopPos(7, 2, 0) = 121   'X + 44     ''''''''''StartValue + 85
        intTopPos(7, 2, 1) = c_lngDelTop
        intTopPos(7, 3, 0) = 132   'X + 74     ''''''''''StartValue + 92
        intTopPos(7, 3, 1) = c_lngDelTop
        intTopPos(7, 4, 0) = 142   'X + 74     ''''''''''StartValue + 99
        intTopPos(7, 4, 1) = c_lngDelTop
        intTopPos(7, 5, 0) = 153   'X + 132    ''''''''''StartValue + 107
        intTopPos(7, 5, 1) = c_lngDelTop
        intTopPos(7, 6, 0) = 163   'X + 148    ''''''''''StartValue + 113
        intTopPos(7, 6, 1) = 34  'X + 14
        intTopPos(7, 7, 0) = 174   'X + 148    ''''''''''StartValue + 121
        intTopPos(7, 7, 1) = 39  'X + 14
        ' Nonogon
        intTopPos(8, 0, 0) = 99    'X          ''''''''StartValue + 70
        intTopPos(8, 0, 1) = 40    'X + 14
        intTopPos(8, 1, 0) = 108   'X + 14     ''''''''StartValue + 76
        intTopPos(8, 1, 1) = 35    'X + 14
        intTopPos(8, 2, 0) = 118   'X + 44     ''''''''StartValue + 83
        intTopPos(8, 2, 1) = 33    'X + 74
        intTopPos(8, 3, 0) = 127   'X + 74     ''''''''StartValue + 89
        intTopPos(8, 3, 1) = c_lngDelTop    'X + 74
        intTopPos(8, 4, 0) = c_lngDelBottom   'X + 74     ''''''''StartValue + 97
        intTopPos(8, 4, 1) = c_lngDelTop    'X + 74
        intTopPos(8, 5, 0) = 147   'X + 104    ''''''''StartValue + 104
        intTopPos(8, 5, 1) = c_lngDelTop    'X + 74
        intTopPos(8, 6, 0) = 156   'X + 148    ''''''''StartValue + 110
        intTopPos(8, 6, 1) = 33    'X + 14
        intTopPos(8, 7, 0) = 166   'X + 148    ''''''''StartValue + 117
        intTopPos(8, 7, 1) = 35    'X + 14
        intTopPos(8, 8, 0) = 175   'X + 148    ''''''''StartValue + 124
        intTopPos(8, 8, 1) = 40    'X + 14
        ' Decagon
        intTopPos(9, 0, 0) = 98    'X          ''''''''''StartValue + 70
        intTopPos(9, 0, 1) = 40    'X + 14
        intTopPos(9, 1, 0) = 107   'X + 14     ''''''''''StartValue + 75
        intTopPos(9, 1, 1) = 36    'X + 14
        intTopPos(9, 2, 0) = 115   'X + 44     ''''''''''StartValue + 81
        intTopPos(9, 2, 1) = 33    'X + 14
        intTopPos(9, 3, 0) = 124   'X + 74     ''''''''''StartValue + 88
        intTopPos(9, 3, 1) = c_lngDelTop    'X + 74
        intTopPos(9, 4, 0) = 133   'X + 74     ''''''''''StartValue + 93
        intTopPos(9, 4, 1) = c_lngDelTop    'X + 148
        intTopPos(9, 5, 0) = 141   'X + 74     ''''''''''StartValue + 99
        intTopPos(9, 5, 1) = c_lngDelTop
        intTopPos(9, 6, 0) = 150   'X + 132    ''''''''''StartValue + 106
        intTopPos(9, 6, 1) = c_lngDelTop    'X + 14
        intTopPos(9, 7, 0) = 159   'X + 132    ''''''''''StartValue + 113
        intTopPos(9, 7, 1) = 33    'X + 44
        intTopPos(9, 8, 0) = 167   'X + 148    ''''''''''StartValue + 119
        intTopPos(9, 8, 1) = 36    'X + 14
        intTopPos(9, 9, 0) = 176   'X + 148    ''''''''''StartValue + 126
        intTopPos(9, 9, 1) = 40    'X + 14
    End Sub

    ''' <summary>
    ''' Same layout as intTopPos, for the left edge. Index 0 is the horizontal coordinate and stays
    ''' near c_lngDelLeft (74). Index 1 is the vertical one and runs between the top and bottom
    ''' edges. Middle points lie at 85, about (32 + 137) / 2.
    ''' </summary>
    Private Sub InitialiseLeftPos()
        ' Square Width
        intLeftPos(0, 0, 0) = c_lngDelLeft ' top left
        intLeftPos(0, 0, 1) = 85  ' top right
        ' Triangle (pointing up) Left
        intLeftPos(1, 0, 0) = 75 ' top left point    '''''''''StartValues + 1
        intLeftPos(1, 0, 1) = 72 ' top right point
        intLeftPos(1, 1, 0) = 75 ' top right point    '''''''''StartValues + 22
        intLeftPos(1, 1, 1) = 97 ' bottom-left and right point
        ' Triangle (pointing down) Left
        intLeftPos(2, 0, 0) = 77 ' Top left point     '''''''''StartValues + 15
        intLeftPos(2, 0, 1) = 66 ' Top right point
        intLeftPos(2, 1, 0) = c_lngDelLeft  ' Bottom mid point
        intLeftPos(2, 1, 1) = 85  ' Nothing
        intLeftPos(2, 2, 0) = 77 ' Top left point
        intLeftPos(2, 2, 1) = 103 ' Top right point
        ' Pentagon Left
        intLeftPos(3, 0, 0) = 79
        intLeftPos(3, 0, 1) = 62
        intLeftPos(3, 1, 0) = 75 ' Top left point        '''''''''StartValues + 1
        intLeftPos(3, 1, 1) = 77 ' Top mid point
        intLeftPos(3, 2, 0) = 75 ' Top right point       '''''''''StartValues + 58
        intLeftPos(3, 2, 1) = 92
        intLeftPos(3, 3, 0) = 79
        intLeftPos(3, 3, 1) = 107
        ' Hexagon Left
        intLeftPos(4, 0, 0) = 80
        intLeftPos(4, 0, 1) = 60
        intLeftPos(4, 1, 0) = 75
        intLeftPos(4, 1, 1) = 72
        intLeftPos(4, 2, 0) = c_lngDelLeft
        intLeftPos(4, 2, 1) = 85
        intLeftPos(4, 3, 0) = 75
        intLeftPos(4, 3, 1) = 97
        intLeftPos(4, 4, 0) = 80
        intLeftPos(4, 4, 1) = 109
        ' Hectogon Left
        intLeftPos(5, 0, 0) = 81   'X          '''''''''''''StartValue + 1
        intLeftPos(5, 0, 1) = 58  'Y + 1
        intLeftPos(5, 1, 0) = 76   'X + 33     '''''''''''StartValue + 80
        intLeftPos(5, 1, 1) = 69  'Y + 11
        intLeftPos(5, 2, 0) = c_lngDelLeft  'X + 74     '''''''''''StartValue + 88
        intLeftPos(5, 2, 1) = 79  'Y + 21
        intLeftPos(5, 3, 0) = c_lngDelLeft  'X + 118    '''''''''''StartValue + 88
        intLeftPos(5, 3, 1) = 90  'Y + 32
        intLeftPos(5, 4, 0) = 76   'X + 154     '''''''''''StartValue + 95
        intLeftPos(5, 4, 1) = 100  'Y + 42
        intLeftPos(5, 5, 0) = 81   'X + 185     '''''''''''StartValue + 102
        intLeftPos(5, 5, 1) = 111  'Y + 53
        ' Heptogon Left
        intLeftPos(6, 0, 0) = 82   'X          '''''''''StartValue + 1
        intLeftPos(6, 0, 1) = 57  'Y + 1
        intLeftPos(6, 1, 0) = 77   'X + 14     '''''''''StartValue + 36
        intLeftPos(6, 1, 1) = 66  'Y + 11
        intLeftPos(6, 2, 0) = 75   'X + 44     '''''''''StartValue + 45
        intLeftPos(6, 2, 1) = 75  'Y + 21
        intLeftPos(6, 3, 0) = c_lngDelLeft  'X + 74     '''''''''StartValue + 88
        intLeftPos(6, 3, 1) = 85  'Y + 21
        intLeftPos(6, 4, 0) = 75   'X + 104    '''''''''StartValue + 55
        intLeftPos(6, 4, 1) = 94  'Y + 31
        intLeftPos(6, 5, 0) = 77   'X = 162    '''''''''StartValue + 75
        intLeftPos(6, 5, 1) = 103  'Y + 32
        intLeftPos(6, 6, 0) = 82   'X + 170    '''''''''StartValue + 72
        intLeftPos(6, 6, 1) = 112  'Y + 53
        ' Octogon Left
        intLeftPos(7, 0, 0) = 83   'X          '''''''''''StartValue + 1
        intLeftPos(7, 0, 1) = 56  'Y + 1
        intLeftPos(7, 1, 0) = 78   'X + 18     '''''''''''StartValue + 65
        intLeftPos(7, 1, 1) = 64  'Y + 11
        intLeftPos(7, 2, 0) = 75   'X + 44     '''''''''''StartValue + 72
        intLeftPos(7, 2, 1) = 72  'Y + 21
        intLeftPos(7, 3, 0) = c_lngDelLeft  'X + 74     '''''''''''StartValue + 88
        intLeftPos(7, 3, 1) = 80  'Y + 21
        intLeftPos(7, 4, 0) = c_lngDelLeft  'X + 118    '''''''''''StartValue + 88
        intLeftPos(7, 4, 1) = 89  'Y + 22
        intLeftPos(7, 5, 0) = 75   'X + 152    '''''''''''StartValue + 92
        intLeftPos(7, 5, 1) = 97  'Y + 32
        intLeftPos(7, 6, 0) = 78   'X - 168    '''''''''''StartValue + 83
        ' c_lngDelHeight (105) is used here as a vertical coordinate, so this point moves if the
        ' shape height constant changes.
        intLeftPos(7, 6, 1) = c_lngDelHeight  'Y - 69
        intLeftPos(7, 7, 0) = 83   'X - 156    '''''''''''StartValue + 88
        intLeftPos(7, 7, 1) = 113  'Y + 53
        intLeftPos(8, 0, 0) = 83   'X          '''''''''''StartValue + 1
        intLeftPos(8, 0, 1) = 55  'Y + 1
        intLeftPos(8, 1, 0) = 79   'X + 18     '''''''''''StartValue + 65
        intLeftPos(8, 1, 1) = 62  'Y + 10
        intLeftPos(8, 2, 0) = 76   'X + 44     '''''''''''StartValue + 72
        intLeftPos(8, 2, 1) = 70  'Y + 21
        intLeftPos(8, 3, 0) = 75   'X + 74     '''''''''''StartValue + 85
        intLeftPos(8, 3, 1) = 77  'Y + 22
        intLeftPos(8, 4, 0) = c_lngDelLeft  'X - 118    '''''''''''StartValue + 88
        intLeftPos(8, 4, 1) = 85  'Y + 22
        intLeftPos(8, 5, 0) = 75   'X - 152    '''''''''''StartValue + 95
        intLeftPos(8, 5, 1) = 92  'X + 74
        intLeftPos(8, 6, 0) = 76   'X - 44     '''''''''''StartValue + 98
        intLeftPos(8, 6, 1) = 99  'Y + 43
        intLeftPos(8, 7, 0) = 79   'X - 168    '''''''''''StartValue + 85
        intLeftPos(8, 7, 1) = 107  'Y + 53
        intLeftPos(8, 8, 0) = 83   'X - 156    '''''''''''StartValue + 90
        intLeftPos(8, 8, 1) = 114  'Y + 53
        intLeftPos(9, 0, 0) = 84   'X          '''''''''''StartValue + 1
        intLeftPos(9, 0, 1) = 54  'Y + 1
        intLeftPos(9, 1, 0) = 80   'X + 17     '''''''''''StartValue + 65
        intLeftPos(9, 1, 1) = 61  'Y + 10
        intLeftPos(9, 2, 0) = 77   'X + 44     '''''''''''StartValue + 71
        intLeftPos(9, 2, 1) = 68  'Y + 20
        intLeftPos(9, 3, 0) = 75   'X + 74     '''''''''''StartValue + 78
        ' c_lngDelLeft (74) is used here as a vertical coordinate, so changing the left edge would
        ' also move this point up or down.
        intLeftPos(9, 3, 1) = c_lngDelLeft  'Y + 21
        intLeftPos(9, 4, 0) = c_lngDelLeft  'X + 103    '''''''''''StartValue + 87
        intLeftPos(9, 4, 1) = 81  'Y + 21
        intLeftPos(9, 5, 0) = c_lngDelLeft  'X + 103    '''''''''''StartValue + 100
        intLeftPos(9, 5, 1) = 88  'Y + 22
        intLeftPos(9, 6, 0) = 75   'X + 133    '''''''''''StartValue + 93
        intLeftPos(9, 6, 1) = 95  'Y + 32
        intLeftPos(9, 7, 0) = 77   'X + 118    '''''''''''StartValue + 100
        intLeftPos(9, 7, 1) = 101  'Y + 32
        intLeftPos(9, 8, 0) = 80   'X - 118    '''''''''''StartValue + 100
        intLeftPos(9, 8, 1) = 108  'Y + 54
        intLeftPos(9, 9, 0) = 84   'X - 168    '''''''''''StartValue + 93
        intLeftPos(9, 9, 1) = 115  'Y + 53
    End Sub

    ''' <summary>
    ''' Mirrors intLeftPos for the right edge. Index 0 stays near c_lngDelRight (200), and index 1
    ''' repeats the vertical value of the matching left point; for example, (4, 2, 1) is 85 on both
    ''' sides.
    ''' </summary>
    Private Sub InitialiseRightPos()
        ' Square Width
        intRightPos(0, 0, 0) = c_lngDelRight ' top right
        intRightPos(0, 0, 1) = 85  ' top right
        ' Triangle (pointing up) Width
        intRightPos(1, 0, 0) = 199 ' top left point    '''''''''StartValues + 125
        intRightPos(1, 1, 0) = 199 ' top right point   '''''''''StartValues + 125
        intRightPos(1, 0, 1) = 72  ' top right point
        intRightPos(1, 1, 1) = 97  ' bottom-left and right point
        ' Triangle (pointing down) Width
        intRightPos(2, 0, 0) = 197 ' Top left point    '''''''''StartValues + 123
        intRightPos(2, 1, 0) = c_lngDelRight   ' Bottom mid point
        intRightPos(2, 2, 0) = 197 ' Top left point
        intRightPos(2, 0, 1) = 66  ' Top right point
        intRightPos(2, 1, 1) = 85  ' Nothing
        intRightPos(2, 2, 1) = 103  ' Top left point
        ' Pentagon Width
        intRightPos(3, 0, 0) = 195 ' Top left point    '''''''''StartValues + 121
        intRightPos(3, 1, 0) = 199  ' Top mid point    '''''''''StartValues + 125
        intRightPos(3, 2, 0) = 199   ' Top right point    '''''''''StartValues + 125
        intRightPos(3, 3, 0) = 195  ' Top right point    '''''''''StartValues + 121
        intRightPos(3, 0, 1) = 62
        intRightPos(3, 1, 1) = 77
        intRightPos(3, 2, 1) = 92
        intRightPos(3, 3, 1) = 107
        ' Hexagon Width
        intRightPos(4, 0, 0) = 194
        intRightPos(4, 1, 0) = 199
        intRightPos(4, 2, 0) = c_lngDelRight
        intRightPos(4, 3, 0) = 199
        intRightPos(4, 4, 0) = 194
        intRightPos(4, 0, 1) = 60
        intRightPos(4, 1, 1) = 72
        intRightPos(4, 2, 1) = 85
        intRightPos(4, 3, 1) = 97
        intRightPos(4, 4, 1) = 109
        ' Hectogon width
        intRightPos(5, 0, 0) = 191   'X          '''''''''''''StartValue + 125
        intRightPos(5, 0, 1) = 58  'Y + 1
        intRightPos(5, 1, 0) = 198   'X + 22     '''''''''''''StartValue + 120
        intRightPos(5, 1, 1) = 69  'Y + 11
        intRightPos(5, 2, 0) = c_lngDelRight  'X - 88     '''''''''''''StartValue + 112
        intRightPos(5, 2, 1) = 79  'Y + 21
        intRightPos(5, 3, 0) = c_lngDelRight   'X + 163    '''''''''''''StartValue + 112
        intRightPos(5, 3, 1) = 90  'Y + 32
        intRightPos(5, 4, 0) = 198   'X + 22     '''''''''''''StartValue + 116
        intRightPos(5, 4, 1) = 100 'Y + 43
        intRightPos(5, 5, 0) = 191   'X + 149    '''''''''''''StartValue + 112
        intRightPos(5, 5, 1) = 111 'Y + 53
        ' Heptogon width
        intRightPos(6, 0, 0) = 192   'X          '''''''''''''StartValue + 125
        intRightPos(6, 0, 1) = 57  'Y + 1
        intRightPos(6, 1, 0) = 197   'X + 14     '''''''''''''StartValue + 120
        intRightPos(6, 1, 1) = 66  'Y + 11
        intRightPos(6, 2, 0) = 199   'X + 74     '''''''''''''StartValue + 126
        intRightPos(6, 2, 1) = 75  'Y + 21
        intRightPos(6, 3, 0) = c_lngDelRight   'X + 74     '''''''''''''StartValue + 126
        intRightPos(6, 3, 1) = 85 'Y + 21
        intRightPos(6, 4, 0) = 199   'X + 74     '''''''''''''StartValue + 126
        intRightPos(6, 4, 1) = 94  'Y + 31
        intRightPos(6, 5, 0) = 197   'X + 134    '''''''''''''StartValue + 120
        intRightPos(6, 5, 1) = 103 'Y + 42
        intRightPos(6, 6, 0) = 192   'X + 134    '''''''''''''StartValue + 120
        intRightPos(6, 6, 1) = 112 'Y + 53
        ' Octogon width
        intRightPos(7, 0, 0) = 191   'X          '''''''''''''StartValue + 125
        intRightPos(7, 0, 1) = 56  'Y + 1
        intRightPos(7, 1, 0) = 196   'X + 14     '''''''''''''StartValue + 121
        intRightPos(7, 1, 1) = 64  'Y + 11
        intRightPos(7, 2, 0) = 199   'X + 44     '''''''''''''StartValue + 126
        intRightPos(7, 2, 1) = 72  'Y + 21
        intRightPos(7, 3, 0) = c_lngDelRight   'X + 104    '''''''''''''StartValue + 114
        intRightPos(7, 3, 1) = 80 'Y + 21
        intRightPos(7, 4, 0) = c_lngDelRight   'X + 104    '''''''''''''StartValue + 114
        intRightPos(7, 4, 1) = 89  'Y + 31
        intRightPos(7, 5, 0) = 199   'X + 134    '''''''''''''StartValue + 126
        intRightPos(7, 5, 1) = 97  'Y + 31
        intRightPos(7, 6, 0) = 196   'X + 104    '''''''''''''StartValue + 114
        intRightPos(7, 6, 1) = c_lngDelHeight  'X + 148    '''''''''''''StartValue + 114
        intRightPos(7, 7, 0) = 191   'X + 104    '''''''''''''StartValue + 110
        intRightPos(7, 7, 1) = 113 'Y + 53
        ' Nonogon Width
        intRightPos(8, 0, 0) = 191   'X          '''''''''''''StartValue + 125
        intRightPos(8, 0, 1) = 55  'Y + 1
        intRightPos(8, 1, 0) = 195   'X + 14     '''''''''''''StartValue + 119
        intRightPos(8, 1, 1) = 62  'Y + 11
        intRightPos(8, 2, 0) = 198   'X + 44     '''''''''''''StartValue + 120
        intRightPos(8, 2, 1) = 70  'Y + 21
        intRightPos(8, 3, 0) = 199   'X + 74     '''''''''''''StartValue + 120
        intRightPos(8, 3, 1) = 77  'Y + 21
        intRightPos(8, 4, 0) = c_lngDelRight   'X + 104    '''''''''''''StartValue + 112
        intRightPos(8, 4, 1) = 85  'Y + 21
        intRightPos(8, 5, 0) = 199   'X + 74     '''''''''''''StartValue + 122
        intRightPos(8, 5, 1) = 92  'Y + 21
        intRightPos(8, 6, 0) = 198   'X + 44     '''''''''''''StartValue + 124
        intRightPos(8, 6, 1) = 99  'Y + 31
        intRightPos(8, 7, 0) = 195   'X + 14     '''''''''''''StartValue + 119
        intRightPos(8, 7, 1) = 107 'Y + 41
        intRightPos(8, 8, 0) = 191   'X + 148    '''''''''''''StartValue + 115
        intRightPos(8, 8, 1) = 114 'Y + 53
        ' Decagon
        intRightPos(9, 0, 0) = 190   'X          '''''''''''''StartValue + 125
        intRightPos(9, 0, 1) = 54  'Y + 1
        intRightPos(9, 1, 0) = 194   'X + 14     '''''''''''''StartValue + 120
        intRightPos(9, 1, 1) = 61  'Y + 10
        intRightPos(9, 2, 0) = 197   'X + 14     '''''''''''''StartValue + 120
        intRightPos(9, 2, 1) = 68  'Y + 20
        intRightPos(9, 3, 0) = 199   'X + 14     '''''''''''''StartValue + 124
        ' c_lngDelLeft (74) is used here as a vertical coordinate, matching intLeftPos(9, 3, 1).
        intRightPos(9, 3, 1) = c_lngDelLeft  'Y + 21
        intRightPos(9, 4, 0) = c_lngDelRight   'X + 104    '''''''''''''StartValue + 112
        intRightPos(9, 4, 1) = 81 'Y + 21
        intRightPos(9, 5, 0) = c_lngDelRight   'X + 104    '''''''''''''StartValue + 112
        intRightPos(9, 5, 1) = 88  'Y + 21
        intRightPos(9, 6, 0) = 199   'X + 74     '''''''''''''StartValue + 124
        intRightPos(9, 6, 1) = 95  'Y + 21
        intRightPos(9, 7, 0) = 197   'X + 74     '''''''''''''StartValue + 120
        intRightPos(9, 7, 1) = 101 'Y + 21
        intRightPos(9, 8, 0) = 194   'X + 148    '''''''''''''StartValue + 118
        intRightPos(9, 8, 1) = 108 'Y + 41
        intRightPos(9, 9, 0) = 190   'X + 148    '''''''''''''StartValue + 116
        intRightPos(9, 9, 1) = 115 'Y + 53
    End Sub

    ''' <summary>
    ''' Mirrors intTopPos for the bottom edge. Index 0 repeats the horizontal value of the matching
    ''' top point (the hexagon uses 105, 121, 137, 153, 169 in both tables), and index 1 stays near
    ''' c_lngDelBottom (137).
    ''' </summary>
    Private Sub InitialiseBottomPos()
        ' Square Height
        intBottomPos(0, 0, 0) = c_lngDelBottom ' bottom left
        intBottomPos(0, 0, 1) = c_lngDelBottom  ' bottom right
        ' Triangle (pointing up) Height
        intBottomPos(1, 0, 0) = 121 ' bottom-left and mid point
        intBottomPos(1, 1, 0) = 153 ' bottom right point
        intBottomPos(1, 0, 1) = c_lngDelBottom  ' bottom-left and mid point
        intBottomPos(1, 1, 1) = c_lngDelBottom  ' bottom right point
        ' Triangle (pointing down) Height
        intBottomPos(2, 0, 0) = 113
        intBottomPos(2, 1, 0) = c_lngDelBottom  ' Bottom mid point
        intBottomPos(2, 2, 0) = 161 ' Top left point      'StartValues + 80
        intBottomPos(2, 0, 1) = 134 ' Nothing
        intBottomPos(2, 1, 1) = c_lngDelBottom  ' Top mid point
        intBottomPos(2, 2, 1) = 134 ' Top right point     'StartValues + 80
        ' Pentagon Height
        intBottomPos(3, 0, 0) = 108 ' bottom left
        intBottomPos(3, 1, 0) = 127 ' bottom right point
        intBottomPos(3, 2, 0) = 147 ' bottom edge point
        intBottomPos(3, 3, 0) = 166 ' bottom edge point
        intBottomPos(3, 0, 1) = 134 ' bottom left  'StartValues + 57
        intBottomPos(3, 1, 1) = c_lngDelBottom  ' bottom right point
        intBottomPos(3, 2, 1) = c_lngDelBottom  ' Bottom mid point
        intBottomPos(3, 3, 1) = 134 ' bottom edge point
        ' Hexagon Height
        intBottomPos(4, 0, 0) = c_lngDelHeight  ' top left point
        intBottomPos(4, 1, 0) = 121 ' top end point
        intBottomPos(4, 2, 0) = c_lngDelBottom  ' Top right point
        intBottomPos(4, 3, 0) = 153 ' bottom end point
        intBottomPos(4, 4, 0) = 169 ' top end point
        intBottomPos(4, 0, 1) = 133 ' bottom left point
        intBottomPos(4, 1, 1) = c_lngDelBottom  '' bottom right and mid points
        intBottomPos(4, 2, 1) = c_lngDelBottom  '' bottom right and mid points' End Point
        intBottomPos(4, 3, 1) = c_lngDelBottom  '' bottom right and mid points
        intBottomPos(4, 4, 1) = 133 ' bottom end point
        ' Hectogon Height
        intBottomPos(5, 0, 0) = 103   'Y + 82
        intBottomPos(5, 1, 0) = 117   'Y + 82
        intBottomPos(5, 2, 0) = 130   'Y + 82
        intBottomPos(5, 3, 0) = 144   'Y + 82
        intBottomPos(5, 4, 0) = 157   'Y + 82
        intBottomPos(5, 5, 0) = 171   'Y + 82
        intBottomPos(5, 0, 1) = 131 'Y - 3
        intBottomPos(5, 1, 1) = 136 'Y + 2
        intBottomPos(5, 2, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(5, 3, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(5, 4, 1) = 136 'Y + 2
        intBottomPos(5, 5, 1) = 131 'Y - 3
        ' Heptogon Height
        intBottomPos(6, 0, 0) = 101   'Y + 82
        intBottomPos(6, 1, 0) = 113   'Y + 82
        intBottomPos(6, 2, 0) = 125   'Y + 82
        intBottomPos(6, 3, 0) = c_lngDelBottom   'Y + 7
        intBottomPos(6, 4, 0) = 149   'Y + 82
        intBottomPos(6, 5, 0) = 161   'Y + 82
        intBottomPos(6, 6, 0) = 173   'Y + 82
        intBottomPos(6, 0, 1) = 131 'Y - 3
        intBottomPos(6, 1, 1) = 135 'Y + 1
        intBottomPos(6, 2, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(6, 3, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(6, 4, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(6, 5, 1) = 135 'Y + 1
        intBottomPos(6, 6, 1) = 131 'Y - 3
        ' Octogon Height
        intBottomPos(7, 0, 0) = 100 'Y + 82
        intBottomPos(7, 1, 0) = 111 'Y + 82
        intBottomPos(7, 2, 0) = 121 'Y + 82
        intBottomPos(7, 3, 0) = 132 'Y + 82
        intBottomPos(7, 4, 0) = 142 'Y + 82
        intBottomPos(7, 5, 0) = 153 'Y + 82
        intBottomPos(7, 6, 0) = 163 'Y + 82
        intBottomPos(7, 7, 0) = 174 'Y + 82
        intBottomPos(7, 0, 1) = 130 'Y - 3
        intBottomPos(7, 1, 1) = 135 'Y + 1
        intBottomPos(7, 2, 1) = c_lngDelBottom  'Y + 5
        intBottomPos(7, 3, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(7, 4, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(7, 5, 1) = c_lngDelBottom  'Y + 5
        intBottomPos(7, 6, 1) = 135 'Y + 1
        intBottomPos(7, 7, 1) = 130 'Y - 3
        ' Nonogon Height
        intBottomPos(8, 0, 0) = 99 'Y + 82                ' X + 2
        intBottomPos(8, 1, 0) = 108 'Y + 82               ' X + 18
        intBottomPos(8, 2, 0) = 118 'Y + 82               ' X + 44
        intBottomPos(8, 3, 0) = 127 'Y + 82               ' X + 74
        intBottomPos(8, 4, 0) = c_lngDelBottom ' X + 74
        intBottomPos(8, 5, 0) = 147 'Y + 82               ' X + 74
        intBottomPos(8, 6, 0) = 156 'Y + 82               ' X + 103
        intBottomPos(8, 7, 0) = 166 'Y + 82               ' X + 133
        intBottomPos(8, 8, 0) = 175 'Y + 82               ' X + 149
        intBottomPos(8, 0, 1) = 129 'Y - 5
        intBottomPos(8, 1, 1) = 134 'Y + 1
        intBottomPos(8, 2, 1) = 136 'Y + 5
        intBottomPos(8, 3, 1) = c_lngDelBottom  'Y + 7 CIRCLE START
        intBottomPos(8, 4, 1) = c_lngDelBottom  'Y + 7 CIRCLE START
        intBottomPos(8, 5, 1) = c_lngDelBottom  'Y + 7 CIRCLE START
        intBottomPos(8, 6, 1) = 136 'Y + 5
        intBottomPos(8, 7, 1) = 134 'Y + 1
        intBottomPos(8, 8, 1) = 129 'Y - 5
        ' Decagon
        intBottomPos(9, 0, 0) = 98 'Y + 82
        intBottomPos(9, 1, 0) = 107 'Y + 82
        intBottomPos(9, 2, 0) = 115 'Y + 82
        intBottomPos(9, 3, 0) = 124 'Y + 82 ' CIRCLE START
        intBottomPos(9, 4, 0) = 133 'Y + 82
        intBottomPos(9, 5, 0) = 141 'Y + 82
        intBottomPos(9, 6, 0) = 150 'Y + 82
        intBottomPos(9, 7, 0) = 159 'Y + 82
        intBottomPos(9, 8, 0) = 167 'Y + 82
        intBottomPos(9, 9, 0) = 176 'Y + 82
        intBottomPos(9, 0, 1) = 129 'Y - 5
        intBottomPos(9, 1, 1) = 133 'Y - 1
        intBottomPos(9, 2, 1) = 136 'Y + 2
        intBottomPos(9, 3, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(9, 4, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(9, 5, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(9, 6, 1) = c_lngDelBottom  'Y + 7
        intBottomPos(9, 7, 1) = 136 'Y + 2
        intBottomPos(9, 8, 1) = 133 'Y - 1
        intBottomPos(9, 9, 1) = 129 'Y - 5
    End Sub

#End Region

End Class
