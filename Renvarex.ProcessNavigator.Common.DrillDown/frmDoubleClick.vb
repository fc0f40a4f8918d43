Option Explicit On
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Microsoft.Win32

''' <summary>
''' The warning shown before a drill-down. Yes sets blnDoubleClickWarningResult; the tick box turns
''' the warning off for later drill-downs (the Options form turns it on again).
''' </summary>
Friend Class frmDoubleClick

    Private Sub cmdYes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdYes.Click
        blnDoubleClickWarningResult = True
        SaveWarningSetting()
        Me.Close()
    End Sub

    Private Sub cmdNo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNo.Click
        blnDoubleClickWarningResult = False
        SaveWarningSetting()
        Me.Close()
    End Sub

    Private Sub SaveWarningSetting()
        If chkDontShow.CheckState = CheckState.Checked Then
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                "Show Double-Click Warning", False)
        End If
    End Sub

End Class
