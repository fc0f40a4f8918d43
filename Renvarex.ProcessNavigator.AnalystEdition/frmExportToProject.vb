' Lets the user export a process to an XML file for a project-planning application, optionally
' from a chosen source XML file. The two browse handlers fill the source and target text boxes and
' remember each chosen folder under the current user's registry key, so the next browse opens
' there. The OK handler reads both text boxes, calls clsExportToProject, and can then launch the
' external application. Errors go through gEventProgress rather than propagating out of the
' handlers.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.MappingEdition.Forms
Imports System.ComponentModel

Public Class frmExportToProject

#Region " Private Form Variables "
#End Region

#Region " Public Properties "
#End Region

    Public Sub New()
        InitializeComponent()
        gEventProgress = gEventProgress
    End Sub

    Private Sub cmdSourceBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSourceBrowse.Click
        Dim sFileName As String
        Try
            'Allow specification of alternative source file.
            OpenFileDialog1.DefaultExt = "*.xml"
            OpenFileDialog1.Filter = "XML|*.xml"
            ' A missing registry value yields an empty string, which the next line replaces with
            ' the My Documents folder.
            OpenFileDialog1.InitialDirectory = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Export To Project Source Path", "")
            If OpenFileDialog1.InitialDirectory = "" Then OpenFileDialog1.InitialDirectory = FileSupport.GetMyDocumentsFolder()
            If OpenFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                sFileName = OpenFileDialog1.FileName
                ' Only a non-empty name updates the text box and registry; on cancel the earlier
                ' source path is kept.
                If sFileName <> "" Then
                    txtSourceFile.Text = sFileName
                    ' The source entry, like the target entry below, keeps only the folder.
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                                                        "Last Export To Project Source Path", FileSupport.GetPath(sFileName))
                End If
            End If
        Catch ex As Exception
            ' An error before the text box is set leaves the previous source value in place.
            gEventProgress.RaiseUnanticipatedException("Could not specify source for export to Project.", ex)
            Return
        End Try
    End Sub

    Private Sub btnTargetBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnTargetBrowse.Click
        Dim sFileName As String
        Try
            'Allow specification of target file.
            SaveFileDialog1.DefaultExt = "*.xml"
            SaveFileDialog1.Filter = "XML|*.xml"
            ' Unlike the source dialog, a missing value falls back straight to
            ' GetDefaultProjectsFolder, with no separate empty-string check.
            SaveFileDialog1.InitialDirectory = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Export To Project Target Path", GetDefaultProjectsFolder())
            ' With RestoreDirectory False, the process current directory stays at the folder the
            ' user picked.
            SaveFileDialog1.RestoreDirectory = False
            If SaveFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                sFileName = SaveFileDialog1.FileName
                If sFileName <> "" Then
                    txtTargetFile.Text = sFileName
                    ' Only the folder part is stored, so the next browse opens in the same
                    ' directory rather than on the same file.
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                                                        "Last Export To Project Target Path", FileSupport.GetPath(SaveFileDialog1.FileName))
                End If
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Could not specify target for export to Project.", ex)
            Return
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            ' The form is hidden before the export runs, and if that export throws, it stays
            ' hidden and is not closed.
            Me.Visible = False
            ' An empty source selects the single-argument overload, which exports from in-memory
            ' data; the target text is passed as-is in both branches.
            If txtSourceFile.Text <> "" Then
                'Read from XML selected.
                clsExportToProject.ExportToProject(txtSourceFile.Text, txtTargetFile.Text)
            Else
                'Read from internal variables as appropriate
                clsExportToProject.ExportToProject(txtTargetFile.Text)
            End If
            If chkLoadInProject.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' Only Win32Exception is caught here, which Process.Start raises when the
                ' executable cannot be found or started; the export has already finished, so the
                ' form still closes.
                Try
                    Process.Start("Winproj.exe")
                Catch ex As System.ComponentModel.Win32Exception
                    gEventProgress.ReportEvent("Microsoft Project cannot be opened." & Environment.NewLine & "Check whether it is installed on this computer.", ProcessNavigatorConstants.enumMessageType.trException)
                End Try
            End If
            Me.Close()
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Failure Exporting to Project", ex)
            Return
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' The help button opens the project-export help page through the shared support helper.
        ProcessNavigatorSupport.OpenWebPage(Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.enumWebPage.trProjectHelp, True)
    End Sub

End Class
