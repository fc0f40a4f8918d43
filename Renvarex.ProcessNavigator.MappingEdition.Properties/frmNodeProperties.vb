' Lets the user edit the current node (g_NodeObj) and, on a second tab, the properties of its
' corresponding activity, each shown in a vertical grid. On first activation the node's property
' collection is loaded into vgridProperties. The activity tab is loaded only when it is first
' selected and CanLoadActivityProperties allows it. The right-click menu adds or deletes user
' properties, and deletions are kept in per-tab collections until OK. OK writes the grids back,
' copies eight node values to the current user's registry, then closes, while Cancel just closes;
' mouse moves keep the tips prompt up to date.
Option Explicit On
Option Strict On

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.frmMessageBox
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows

Friend Class frmNodeProperties

  Private Const c_mstrModuleName As String = "frmNodeProperties"
  ''' <summary>
  ''' Values 0 and 1 are compared directly with TabControl1.SelectedIndex, so their order must match
  ''' the order of the tab pages.
  ''' </summary>
  Private Enum NodeTabs
    tabNodeProperties
    tabActivityProperties
  End Enum

  ''' <summary>
  ''' MouseOut uses these defaults to blank the prompt frame whenever the pointer is over an area
  ''' that has no tip.
  ''' </summary>
  Const c_strPromptLabel_Default As String = ""
  Const c_strPromptText_Default As String = ""

  Const c_strPromptLabel_Name As String = "Name"
  Const c_strPromptText_Name As String = "Corresponds to the Activity Name."

  Const c_strPromptLabel_Properties As String = "Properties Tab"
  Const c_strPromptText_Properties As String = "This is the information that your organisation wants to collect about its nodes. Right-click to modify user properties."

  Const c_strPromptLabel_ActivityProperties As String = "Activity Properties Tab"
  Const c_strPromptText_ActivityProperties As String = "This is the information that your organisation wants to collect about its activities and decisions. Right-click to modify user properties."

  Const c_strPromptLabel_Help As String = "Help"

  ''' <summary>
  ''' Set by txtName_TextChanged. Assigning txtName.Text in InitialiseNodeForm also raises
  ''' TextChanged, so this can already be True before the user edits; OK then writes back the loaded
  ''' name.
  ''' </summary>
  Dim bChange_Name As Boolean

  ''' <summary>
  ''' The node collection is bound in InitialiseNodeForm; the activity collection is bound only in
  ''' LoadActivityPropertiesTab and stays Nothing until then.
  ''' </summary>
  Dim mcolNodeProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties
  Dim mcolActivityProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties

  ''' <summary>
  ''' The node collection is created in the Load event and the activity one in
  ''' LoadActivityPropertiesTab. Both are filled by DeleteUserProp and passed to UpdateProperties on
  ''' OK.
  ''' </summary>
  Dim mcolNodeDeletedProperties As Microsoft.VisualBasic.Collection 'For the deleted properties only
  Dim mcolActivityDeletedProperties As Microsoft.VisualBasic.Collection 'For the deleted properties only

  ''' <summary>
  ''' Guards both the lazy load of the activity tab and its save on OK. It stays False if the
  ''' activity's properties fail to bind, so the load is tried again on the next visit.
  ''' </summary>
  Dim blnLoadedActivityPropertiesTab As Boolean

  Const c_mlngHelpContextID As Short = 4

  ''' <summary>
  ''' Starts at 0, which is the node tab. CanLoadActivityProperties switches back to this tab when
  ''' it refuses to load the activity tab.
  ''' </summary>
  Dim intPreviousTab As Integer

  Private Sub CancelProperties()

    CloseDialog()

  End Sub

  ''' <summary>
  ''' Assigns only when the value differs, so the frequent MouseMove calls do not keep reassigning
  ''' the same caption and text.
  ''' </summary>
  Private Sub SetPrompt(ByRef strCaption As String, ByRef strText As String)
    'Sets the prompt.

    If Not fraPrompt.Text = strCaption Then fraPrompt.Text = strCaption
    If Not lblPrompt.Text = strText Then lblPrompt.Text = strText

  End Sub

  Private Sub CloseDialog()
    Me.Close()
  End Sub
  ''' <summary>
  ''' Runs once, from the first Activated event. If the node has no property collection, the failure
  ''' is reported and the grid stays empty. The title keeps its designer text when the name is
  ''' empty.
  ''' </summary>
  Public Sub InitialiseNodeForm()
    Try

      Cursor.Current = Cursors.WaitCursor

      If g_NodeObj.Name <> "" Then
        Me.Text = g_NodeObj.Name & " Properties"
      End If

      txtName.Text = g_NodeObj.Name

      mcolNodeProperties = g_NodeObj.Properties
      If mcolNodeProperties Is Nothing Then
        gEventProgress.ReportEvent("An attempt to bind " & g_NodeObj.Name & "'s properties has failed. Please check that Process Navigator is correctly installed and try again.", enumMessageType.trException)
      Else
        LoadXMLPropertiesTab(mcolNodeProperties, vgridProperties, pbarNode, ShapeType.trNode)
      End If

      ' At first show the node tab is selected, so this collapses the node grid's add-property
      ' row.
      HideAddUser()

      Cursor.Current = Cursors.Default

      pbarNode.Visible = False

    Catch excError As Exception
      gEventProgress.RaiseUnanticipatedException("", excError)
    End Try


  End Sub
  Private Sub cmdActivityAdd_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdActivityAdd.Click

    ' The add row collapses only when the add succeeds, so on failure the typed name stays for
    ' correction.
    If mdlProperties.AddUserProperty(vgridActivityProperties, txtActivityUserProperty) = True Then
      HideAddUser()
    End If

  End Sub

  Private Sub cmdActivityHide_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdActivityHide.Click

    HideAddUser()

  End Sub

  Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

    CancelProperties()

  End Sub
  Private Sub cmdCancel_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
    MouseOut()
  End Sub

  Private Sub cmdHelp_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
    ' The help button opens the node help page instead of using a help context ID.
    OpenWebPage(enumWebPage.trNodeHelp, True)
  End Sub
  Private Sub cmdHelp_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
    SetPrompt(c_strPromptLabel_Help, strText:="Click here for context sensitive help.")
  End Sub
  Private Sub cmdNodeAdd_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdNodeAdd.Click

    If AddUserProperty(vgridProperties, txtNodeUserProperty) = True Then
      HideAddUser()
    End If

  End Sub
  Private Sub cmdNodeHide_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdNodeHide.Click

    HideAddUser()

  End Sub
  ''' <summary>
  ''' Acts only on the tab currently selected. Height 321 fills the tab, while mnuAdd_Click uses
  ''' 289; the 32-pixel gap is where the add-property row shows. The typed name is cleared.
  ''' </summary>
  Private Sub HideAddUser()
    Select Case TabControl1.SelectedIndex

      Case NodeTabs.tabNodeProperties
        vgridProperties.Height = 321
        lblNodeUserProperty.Enabled = False
        txtNodeUserProperty.Enabled = False
        cmdNodeAdd.Enabled = False
        cmdNodeHide.Enabled = False
        txtNodeUserProperty.Text = Nothing

      Case NodeTabs.tabActivityProperties
        vgridActivityProperties.Height = 321
        lblActivityUserProperty.Enabled = False
        txtActivityUserProperty.Enabled = False
        cmdActivityAdd.Enabled = False
        cmdActivityHide.Enabled = False
        txtActivityUserProperty.Text = Nothing

    End Select

  End Sub
  Private Sub cmdOK_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

    ' Writes everything back before closing; CloseDialog alone, as Cancel uses, discards the
    ' edits.
    UpdateNodeProperties()
    CloseDialog()

  End Sub
  Private Sub cmdOK_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove
    MouseOut()
  End Sub

  Private Sub cmdTips_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdTips.Click

    ' The state is read from the button caption, so "<< Show Tips" must match exactly. The two
    ' heights differ by 72 pixels, the space taken by the prompt frame.
    If cmdTips.Text = "<< Show Tips" Then
      Me.Height = 548  'Whole form.
      fraPrompt.Visible = True
      cmdTips.Text = ">> Hide Tips "
    Else
      fraPrompt.Visible = False
      Me.Height = 476  'Whole form.
      cmdTips.Text = "<< Show Tips"
    End If

  End Sub
  Private Sub frmNodeProperties_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
    ' A Static local keeps its value across calls on this form instance. Activated fires every
    ' time the form regains focus, for example after a message box, so without this flag the grid
    ' would reload and lose the edits.
    Static bShown As Boolean

    If Not bShown Then
      bShown = True

      InitialiseNodeForm()

    End If
  End Sub

  Private Sub frmNodeProperties_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    ' Load runs before the first Activated, so this collection exists before any delete or OK can
    ' use it.
    mcolNodeDeletedProperties = New Microsoft.VisualBasic.Collection


    MouseOut()

  End Sub
  ''' <summary>
  ''' Only MouseOut has an effect here, clearing the prompt when the pointer is over the form
  ''' background.
  ''' </summary>
  Private Sub frmNodeProperties_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
    Dim Button As Short = CShort(eventArgs.Button \ &H100000)
    Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
    Dim X As Single = eventArgs.X
    Dim Y As Single = eventArgs.Y
    MouseOut()
  End Sub
  ''' <summary>
  ''' The progress bar maximum is 8 for the registry writes, plus the rows and pending deletions of
  ''' the node grid, plus those of the activity grid when that tab was loaded. For example, 5 node
  ''' rows and 1 deletion with the activity tab unloaded gives 8 + 5 + 1 = 14.
  ''' </summary>
  Private Sub UpdateNodeProperties()
    'Purpose: Update the Node with the contents of this form.

    pbarNode.Minimum = 0
    pbarNode.Maximum = 8 '8 extra attributes which are recorded for the Node

    Dim intRows As Integer
    Dim intDeletedRows As Integer

    Dim clsCountRows As CountRows = New CountRows

    vgridProperties.RowsIterator.DoOperation(clsCountRows)
    intRows = clsCountRows.TotalRowsCount

    intDeletedRows = mcolNodeDeletedProperties.Count
    pbarNode.Maximum += intRows + intDeletedRows

    If blnLoadedActivityPropertiesTab Then
      vgridActivityProperties.RowsIterator.DoOperation(clsCountRows)
      intRows = clsCountRows.TotalRowsCount
      intDeletedRows = mcolActivityDeletedProperties.Count
      pbarNode.Maximum += intRows + intDeletedRows

    End If

    pbarNode.Value = 0  '1 is added further below
    pbarNode.Visible = True
    Cursor.Current = Cursors.WaitCursor

    ' The node name is written only when the text box was flagged as changed.
    If bChange_Name Then
      g_NodeObj.Name = txtName.Text
    End If

    ' This runs before the registry writes below, which read their values from mcolNodeProperties.
    UpdateProperties(mcolNodeProperties, mcolNodeDeletedProperties, vgridProperties, pbarNode)

    '*** The following are used when displaying the msgbox in the Activity Process. It is used because the msgbox shows the **PREVIOUS** users name!
    Try
      ' Each write has its own Try with an empty Catch. A missing property or a registry error
      ' skips only that value, and the progress step after it still runs. The registry names
      ' differ from some property keys, for example LastRevised is stored as "Revised".
      RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Process Owner", mcolNodeProperties("ProcessOwner", False).Value)
    Catch excError As Exception
    End Try

    pbarNode.Value = pbarNode.Value + 1
    Try
      RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Process Manager", mcolNodeProperties("ProcessManager", False).Value)
    Catch excError As Exception
    End Try

    pbarNode.Value = pbarNode.Value + 1
    Try
      RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Author", mcolNodeProperties("Author", False).Value)
    Catch excError As Exception
    End Try

    pbarNode.Value = pbarNode.Value + 1
    Try
      RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Version", mcolNodeProperties("Version", False).Value)
    Catch excError As Exception
    End Try

    pbarNode.Value = pbarNode.Value + 1
    Try
      RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Revision", mcolNodeProperties("Revision", False).Value)
    Catch excError As Exception
    End Try

    pbarNode.Value = pbarNode.Value + 1
    Try
      RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Revised", mcolNodeProperties("LastRevised", False).Value)
    Catch excError As Exception
    End Try

    pbarNode.Value = pbarNode.Value + 1
    Try
      RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "RevisedBy", mcolNodeProperties("LastRevisedBy", False).Value)
    Catch excError As Exception
    End Try

    pbarNode.Value = pbarNode.Value + 1
    Try
      RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Status", mcolNodeProperties("Status", False).Value)
    Catch excError As Exception
    End Try
    pbarNode.Value = pbarNode.Value + 1

    ' When the activity tab was never loaded, its collections are Nothing, so the save is skipped.
    If blnLoadedActivityPropertiesTab Then
      UpdateProperties(mcolActivityProperties, mcolActivityDeletedProperties, vgridActivityProperties, pbarNode)
    End If

    Cursor.Current = Cursors.Default

    pbarNode.Visible = False

  End Sub

  Private Sub lblName_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblName.MouseMove
    MouseOut()
  End Sub

  Private Sub pbarNode_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbarNode.MouseMove
    MouseOut()
  End Sub
  ''' <summary>
  ''' If CanLoadActivityProperties refuses, it sets SelectedIndex back, which raises this event
  ''' again for the node tab. intPreviousTab becomes the activity tab only when loading is allowed.
  ''' </summary>
  Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
    Select Case TabControl1.SelectedIndex
      Case NodeTabs.tabActivityProperties
        If CanLoadActivityProperties() Then
          If Not blnLoadedActivityPropertiesTab Then LoadActivityPropertiesTab()
          intPreviousTab = NodeTabs.tabActivityProperties
        End If
      Case NodeTabs.tabNodeProperties
        intPreviousTab = NodeTabs.tabNodeProperties
    End Select
  End Sub
  ''' <summary>
  ''' A non-empty BackButtonHyperlinkAddress means the activity is reached through another map,
  ''' which must be open before g_NodeObj.Activity is read. Otherwise the activity is read directly.
  ''' Returns False, with a reported message and the tab reverted, when the map is closed or there
  ''' is no activity.
  ''' </summary>
  Private Function CanLoadActivityProperties() As Boolean

    Dim currActivity As Activity = Nothing
    Dim blnCanLoadActivityProperties As Boolean
    Dim blnHandled As Boolean
    Dim strMsg As String = Nothing

    If g_NodeObj.BackButtonHyperlinkAddress <> "" Then
      If g_NodeObj.IsActivityMapOpen Then
        currActivity = g_NodeObj.Activity
      Else
        strMsg = "The Map that may contain this Node's corresponding Activity is closed."
        blnCanLoadActivityProperties = False
        blnHandled = True
      End If
    Else
      currActivity = g_NodeObj.Activity
    End If

    If Not blnHandled Then
      If currActivity Is Nothing Then
        strMsg = "This Node does not have a corresponding Activity"
        blnCanLoadActivityProperties = False
      Else
        blnCanLoadActivityProperties = True
      End If
    End If

    If Not blnCanLoadActivityProperties Then
      TabControl1.SelectedIndex = intPreviousTab
      gEventProgress.ReportEvent(strMsg, enumMessageType.trException)
    End If
    CanLoadActivityProperties = blnCanLoadActivityProperties
    currActivity = Nothing
  End Function
  ''' <summary>
  ''' Relies on CanLoadActivityProperties having just confirmed that g_NodeObj.Activity is not
  ''' Nothing. HideAddUser runs while the activity tab is selected, so it collapses that tab's add
  ''' row.
  ''' </summary>
  Private Sub LoadActivityPropertiesTab()
    mcolActivityProperties = g_NodeObj.Activity.Properties
    If mcolActivityProperties Is Nothing Then
      gEventProgress.ReportEvent("An attempt to bind " & g_NodeObj.Activity.Name & "'s properties has failed. Please check that Process Navigator is correctly installed and try again.", enumMessageType.trException)
    Else
      mcolActivityDeletedProperties = New Microsoft.VisualBasic.Collection
      LoadXMLPropertiesTab(mcolActivityProperties, vgridActivityProperties, pbarNode, ShapeType.trActivity)
      HideAddUser()
      blnLoadedActivityPropertiesTab = True
    End If

  End Sub
  Private Sub TabControl1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabControl1.MouseMove
    MouseOut()
  End Sub

  Private Sub txtName_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtName.TextChanged
    ' Any change, including the one made during initialisation, marks the name for write-back on
    ' OK.
    bChange_Name = True
  End Sub
  Private Sub txtName_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtName.Enter
    SelectText(txtName)
  End Sub
  Private Sub txtName_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtName.MouseMove

    SetPrompt(c_strPromptLabel_Name, c_strPromptText_Name)

  End Sub

  Private Sub MouseOut()

    SetPrompt(c_strPromptLabel_Default, c_strPromptText_Default)

  End Sub

  ''' <summary>
  ''' Opening the submenu acts as clicking it, so one right-click gesture starts the add.
  ''' </summary>
  Public Sub mnuAdd_Popup(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuAdd.Popup
    mnuAdd_Click(eventSender, eventArgs)
  End Sub

  ''' <summary>
  ''' Shrinks the selected tab's grid from 321 to 289 to uncover the add-property row, enables it
  ''' and moves focus to the name box.
  ''' </summary>
  Public Sub mnuAdd_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuAdd.Click

    Select Case TabControl1.SelectedIndex

      Case NodeTabs.tabNodeProperties
        vgridProperties.Height = 289
        lblNodeUserProperty.Enabled = True
        txtNodeUserProperty.Enabled = True
        cmdNodeAdd.Enabled = True
        cmdNodeHide.Enabled = True
        txtNodeUserProperty.Focus()

      Case NodeTabs.tabActivityProperties
        vgridActivityProperties.Height = 289
        lblActivityUserProperty.Enabled = True
        txtActivityUserProperty.Enabled = True
        cmdActivityAdd.Enabled = True
        cmdActivityHide.Enabled = True
        txtActivityUserProperty.Focus()

    End Select

  End Sub

  ''' <summary>
  ''' Opening this submenu acts as clicking it, in the same way as the Add item.
  ''' </summary>
  Public Sub mnuDelete_Popup(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuDelete.Popup
    mnuDelete_Click(eventSender, eventArgs)
  End Sub

  ''' <summary>
  ''' The tab's own deleted collection is passed in, so UpdateNodeProperties can count and apply
  ''' these deletions on OK.
  ''' </summary>
  Public Sub mnuDelete_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuDelete.Click

    Select Case TabControl1.SelectedIndex

      Case NodeTabs.tabNodeProperties
        DeleteUserProp(vgridProperties, mcolNodeDeletedProperties)
      Case NodeTabs.tabActivityProperties
        DeleteUserProp(vgridActivityProperties, mcolActivityDeletedProperties)
    End Select

  End Sub

  ''' <summary>
  ''' Both grids share mnuPropertiesContext. The Add and Delete handlers work out which grid to act
  ''' on from the selected tab, not from the grid that was clicked.
  ''' </summary>
  Private Sub vgridProperties_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vgridProperties.MouseDown
    ShowPropRightMouseMenu(CType(sender, VGridControl), e, mnuPropertiesContext)
  End Sub

  ''' <summary>
  ''' Entering a grid collapses the add row and clears any name typed but not yet added.
  ''' </summary>
  Private Sub vgridProperties_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles vgridProperties.Enter
    HideAddUser()
  End Sub

  Private Sub vgridProperties_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vgridProperties.MouseMove
    SetPrompt(c_strPromptLabel_Properties, c_strPromptText_Properties)
  End Sub

  Private Sub vgridActivityProperties_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vgridActivityProperties.MouseDown
    ShowPropRightMouseMenu(CType(sender, VGridControl), e, mnuPropertiesContext)
  End Sub

  Private Sub vgridActivityProperties_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles vgridActivityProperties.Enter
    HideAddUser()
  End Sub

  Private Sub vgridActivityProperties_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vgridActivityProperties.MouseMove
    SetPrompt(c_strPromptLabel_Properties, c_strPromptText_Properties)
  End Sub

End Class
