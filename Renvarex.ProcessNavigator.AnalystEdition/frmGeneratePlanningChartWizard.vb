' Collects the settings for generating a planning chart: a target Visio XML drawing path, a start
' and end year, and whether recurrences share a row. OK closes the dialog only once a file name is
' present. Callers check DialogResult and then read the read-only properties, which return the
' controls' current values. Browse seeds the file dialog from the typed path or from the last path
' stored under the current user's registry key, and stores any non-empty result back there.
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Microsoft.Win32

Public Class frmGeneratePlanningChartWizard

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' An empty name only reports a message and returns, so the dialog stays open with no
        ' DialogResult set.
        If txtFileName.Text = "" Then
            gEventProgress.ReportEvent("Please enter the target file name.", ProcessNavigatorConstants.enumMessageType.trMessage)
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Dim sSavedFileName As String = ""
        Try

            If txtFileName.Text <> "" Then
                sSavedFileName = txtFileName.Text
            Else
                ' With nothing typed, the remembered path is used, with its extension adjusted for
                ' the Visio version; a missing registry value yields an empty default.
                sSavedFileName = VisioSupport.EnsureVisioVersionSpecifcFileExtension(CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Planning Chart Path", "")))
            End If
            txtFileName.Text = frmMain.DefInstance.GetFile("Select Visio Xml Drawing", trFileType.intVisioVDXFiles, trDialogFlags.intOkayIfExists, ProcessNavigatorConstants.trdlgType.intOpen, sSavedFileName, False)
            'verify that even a single change was made, and if there was an update, then save it. We don't want to create this entry
            'unless the user actually picked anything
            If txtFileName.Text <> "" Then RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Planning Chart Path", txtFileName.Text)
        Catch e1 As Exception
            ' Failures in the registry read, the file dialog or the write-back are reported here
            ' instead of being propagated.
            gEventProgress.RaiseUnanticipatedException("Could not select file", e1)
        End Try
    End Sub
    Public ReadOnly Property StartYear As Integer
        Get
            ' NumericUpDown.Value is a Decimal, so it is converted to Integer on assignment.
            StartYear = udStartYear.Value
        End Get
    End Property
    Public ReadOnly Property EndYear As Integer
        Get
            EndYear = udEndYear.Value
        End Get
    End Property
    Public ReadOnly Property FileName As String
        Get
            FileName = txtFileName.Text
        End Get
    End Property

    Public ReadOnly Property RecurrenceSameRow As Boolean
        Get
            RecurrenceSameRow = chkRecurrenceSameRow.Checked
        End Get
    End Property

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ProcessNavigatorSupport.OpenWebPage(enumWebPage.trPlanningChartHelp, True)
    End Sub

    Private Sub udStartYear_ValueChanged(sender As Object, e As EventArgs) Handles udStartYear.ValueChanged

    End Sub
End Class
