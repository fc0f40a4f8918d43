Option Explicit On
Imports System.Reflection
Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' The About box of the Mapping Edition: product, version of the add-in and the files loaded with
''' it.
''' </summary>
Friend Class frmAbout

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Only Major.Minor.Build is shown; for example, 4.2.1503.0 is shown as 4.2.1503.
        With Assembly.GetExecutingAssembly.GetName().Version
            lblVersion.Text = "Version " & .Major & "." & .Minor & "." & .Build
        End With

        For Each asm As [Assembly] In System.AppDomain.CurrentDomain.GetAssemblies()
            If Not asm.IsDynamic AndAlso FileSupport.FileExists(asm.Location) Then
                With lvwVersionInfo.Items.Add(asm.Location)
                    .SubItems.Add(FileSupport.GetFileVersion(asm.Location))
                End With
            End If
        Next
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

End Class
