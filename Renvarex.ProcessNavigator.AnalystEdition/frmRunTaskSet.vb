Imports System.Xml
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' Tools > Run Task Set. Lists the task sets of the task definition file (the registry value
''' Task Definition File, otherwise Tasks.xml in the Process Navigator folder, as clsTaskManager
''' finds it). On OK the picked or typed name is in txtTaskSetName, blnOK is True and the name is
''' stored as the Last Task Set that Tools > Repeat Run of Last Task Set reads.
''' </summary>
Friend Class frmRunTaskSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The same per-user key holds Task Definition File, which is read on load, and Last Task Set,
    ''' which is read on load and written on OK.
    ''' </summary>
    Private Const c_mstrRegistryKey As String = "SOFTWARE\Renvarex\Process Navigator\Analyst Edition"

    ''' <summary>
    ''' Callers read this after the form closes. It becomes True only through the OK path, even when
    ''' the name is empty. Cancel, Escape and the window's close box leave it False.
    ''' </summary>
    Public blnOK As Boolean = False

    Friend WithEvents lblTaskFile As System.Windows.Forms.Label
    Friend WithEvents lstTaskSets As System.Windows.Forms.ListBox
    Friend WithEvents txtTaskSetName As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblTaskFile = New System.Windows.Forms.Label()
        Me.lstTaskSets = New System.Windows.Forms.ListBox()
        Me.txtTaskSetName = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblTaskFile.Location = New System.Drawing.Point(12, 9)
        Me.lblTaskFile.Size = New System.Drawing.Size(360, 30)
        Me.lstTaskSets.Location = New System.Drawing.Point(12, 42)
        Me.lstTaskSets.Size = New System.Drawing.Size(360, 160)
        Me.lstTaskSets.TabIndex = 0
        Me.txtTaskSetName.Location = New System.Drawing.Point(12, 210)
        Me.txtTaskSetName.Size = New System.Drawing.Size(360, 20)
        Me.txtTaskSetName.TabIndex = 1
        Me.btnOK.Location = New System.Drawing.Point(216, 240)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGENOkButtonCaption)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(297, 240)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGENCancelButtonCaption)
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(384, 275)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblTaskFile, Me.lstTaskSets, Me.txtTaskSetName, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuToolsRunTaskFileCaption)
    End Sub

    Private Sub frmRunTaskSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strTaskFileName As String = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, c_mstrRegistryKey, "Task Definition File", ""))
        If strTaskFileName = "" Then
            strTaskFileName = FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorSupport.ProcessNavigatorFolder) & "Tasks.xml"
        End If
        lblTaskFile.Text = strTaskFileName
        Try
            If FileSupport.FileExists(strTaskFileName) Then
                Dim xmlTaskDoc As New XmlDocument
                xmlTaskDoc.Load(strTaskFileName)
                ' As in clsTaskManager.RunTasks, only the named TaskSet children of the first
                ' TaskSets element are run.
                If xmlTaskDoc.GetElementsByTagName("TaskSets").Count > 0 Then
                    ' Only direct children of the first TaskSets element are listed. The element
                    ' name is compared without regard to case, so <taskset Name="Nightly"> is
                    ' listed. Text and comment nodes fail the name test first, so their Attributes
                    ' are never read.
                    For Each xmlTaskSetNode As XmlNode In xmlTaskDoc.GetElementsByTagName("TaskSets").Item(0).ChildNodes
                        If UCase(xmlTaskSetNode.Name) = "TASKSET" AndAlso xmlTaskSetNode.Attributes.GetNamedItem("Name") IsNot Nothing Then
                            lstTaskSets.Items.Add(xmlTaskSetNode.Attributes.GetNamedItem("Name").Value)
                        End If
                    Next
                End If
            End If
        Catch ex As XmlException
            ' Load fails before any item is added, so invalid XML leaves the list empty, but the
            ' form still opens.
            gEventProgress.RaiseAnticipatedExceptionFromString("The Task Definition File " & strTaskFileName & " is not valid XML.", ex.Message)
        End Try
        ' This runs after the list is filled, whether or not the XML failed. It fills the text box
        ' only and selects no matching list item.
        txtTaskSetName.Text = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, c_mstrRegistryKey, "Last Task Set", ""))
    End Sub

    Private Sub lstTaskSets_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTaskSets.SelectedIndexChanged
        ' Clearing the selection leaves the text as it was, and the user may still type a name
        ' that is not listed.
        If lstTaskSets.SelectedItem IsNot Nothing Then txtTaskSetName.Text = CStr(lstTaskSets.SelectedItem)
    End Sub

    Private Sub lstTaskSets_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTaskSets.DoubleClick
        ' Double-clicking goes through the same OK path, so the registry write and blnOK apply
        ' exactly as for the button.
        btnOK.PerformClick()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' For example, "  Nightly " becomes "Nightly" both in the box the caller reads and in the
        ' registry.
        txtTaskSetName.Text = Trim(txtTaskSetName.Text)
        ' An empty name leaves the stored Last Task Set unchanged, yet blnOK is still set True
        ' below.
        If txtTaskSetName.Text.Length > 0 Then
            RegistryInterface.WriteValue(Registry.CurrentUser, c_mstrRegistryKey, "Last Task Set", txtTaskSetName.Text)
        End If
        blnOK = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
