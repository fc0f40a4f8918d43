' Event handlers that let the options dialog fill its path text boxes by browsing: file pickers
' for the action log, audit trail, process metrics and matching rules files, and a validated
' folder picker for location folders. Each checkbox handler enables or disables a path text box
' together with its browse button. Each file browse handler starts the picker from the box's
' current text and leaves that text alone when the picker returns an empty string. Browse
' exceptions go to gEventProgress.RaiseUnanticipatedException instead of escaping the click event,
' and the folder buttons all share UpdateLocation.
Imports Renvarex.ProcessNavigator.Common.Helper


Partial Friend Class frmOptions

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Members have no explicit values, so each takes the next integer from zero in declared order;
    ''' inserting or reordering members changes the values of those after it.
    ''' </summary>
    Private Enum enumTabs
        trMapLocations
        trUserInformation


        trReports
        trOffPageConnectors
        trCommandLineAutomation
        trLoggingInformation
    End Enum


    ''' <summary>
    ''' Opens the log file picker at the current UAR log path and copies a non-empty result back
    ''' into the box.
    ''' </summary>
    Private Sub cmdUARBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUARBrowse.Click
        Dim retValue As String, strErrorMessage As String
        Dim cmdLocationToBrowse As CommonDialog
        Try
            cmdLocationToBrowse = New CommonDialog
            ' The current box text is passed as the starting location, so the picker reopens where
            ' the user last pointed.
            retValue = cmdLocationToBrowse.OpenLogFile("Select the Log File", False, txtUARLog.Text)
            If retValue <> "" Then
                txtUARLog.Text = retValue
            End If
        Catch ex As Exception
            strErrorMessage = "An error occurred when browsing to the User Action Required Log file."
            ' Errors are reported here and the handler exits, so a failed browse leaves the box
            ' unchanged.
            gEventProgress.RaiseUnanticipatedException(strErrorMessage, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the progress log box and its browse button usable only while progress logging is
    ''' checked.
    ''' </summary>
    Private Sub chkLogProgressWindow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogProgressWindow.CheckedChanged
        If chkLogProgressWindow.Checked = True Then
            txtProgressLog.Enabled = True
            cmdProgressBrowse.Enabled = True
        Else
            txtProgressLog.Enabled = False
            cmdProgressBrowse.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same pairing for the user action required log box and its browse button.
    ''' </summary>
    Private Sub chkLogActionWindow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogActionWindow.CheckedChanged
        If chkLogActionWindow.Checked = True Then
            txtUARLog.Enabled = True
            cmdUARBrowse.Enabled = True
        Else
            txtUARLog.Enabled = False
            cmdUARBrowse.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same pairing for the audit trail box and its browse button.
    ''' </summary>
    Private Sub chkAuditTrail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAuditTrail.CheckedChanged
        If chkAuditTrail.Checked = True Then
            txtAuditTrail.Enabled = True
            cmdAuditTrail.Enabled = True
        Else
            txtAuditTrail.Enabled = False
            cmdAuditTrail.Enabled = False
        End If
    End Sub

    Private Sub cmdAuditTrail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAuditTrail.Click
        Dim retValue As String, strErrorDescription As String
        Dim cmdLocationToBrowse As CommonDialog
        Try
            cmdLocationToBrowse = New CommonDialog
            ' Uses the XML picker rather than the log picker, since the audit trail is chosen as
            ' an XML file.
            retValue = cmdLocationToBrowse.OpenXMLFile("Select the XML File", False, txtAuditTrail.Text)
            If retValue <> "" Then
                txtAuditTrail.Text = retValue
            End If
        Catch ex As Exception
            strErrorDescription = "An error occurred when browsing to the Audit Trail Log file."
            gEventProgress.RaiseUnanticipatedException(strErrorDescription, ex)
            Exit Sub
        End Try
    End Sub

    Private Sub cmdProcessMetrics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcessMetrics.Click
        Dim retValue As String, strErrorDescription As String

        Try
            ' Browses through the main form's GetFile instead of CommonDialog, asking for one XML
            ' file to open and starting from the current box text.
            retValue = frmMain.DefInstance.GetFile("Select the Process Metrics xml file", ProcessNavigatorConstants.trFileType.intXMLFiles, ProcessNavigatorConstants.trDialogFlags.intSelectTHEFile, ProcessNavigatorConstants.trdlgType.intOpen, txtProcessMetrics.Text, False)
            If retValue <> "" Then
                txtProcessMetrics.Text = retValue
            End If
        Catch ex As Exception
            strErrorDescription = "An error occurred when browsing to the Process Metrics file."
            gEventProgress.RaiseUnanticipatedException(strErrorDescription, ex)
            Exit Sub
        End Try
    End Sub

    Private Sub cmdIntranetBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIntranetBrowse.Click
        UpdateLocation("Intranet", txtIntranetLocation)
    End Sub

    ''' <summary>
    ''' Loops on a folder picker until the chosen path is writable or the user cancels. On cancel,
    ''' the text box keeps its original text. The label in strSelection only names the location in
    ''' the prompt.
    ''' </summary>
    Private Sub UpdateLocation(ByVal strSelection As String, ByVal tbToTupdate As System.Windows.Forms.TextBox)
        Dim strErrorDescription As String
        Dim tempPath As String

        tempPath = tbToTupdate.Text
        Try
            Dim done As Boolean
            done = False

            Do Until done = True
                ' Each pass starts the picker at tempPath, which is the box text on the first pass
                ' and the last rejected path after that. With "Intranet", the prompt ends in
                ' 'Intranet'.
                tempPath = BrowseForFolder2(Me, GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmOptionSelectpathForPrompt) & " '" & strSelection & "'", tempPath)
                If Not FileSupport.IsPathWritable(tempPath) Then
                    ' OK leaves done False, so the picker opens again. Cancel restores the
                    ' original text and ends the loop.
                    If MsgBox("'" & tempPath & "'" & GetResourceString(AssemblyConstants.enumResourceStringID.trIdPathFolderNotAccessibleMsg) & vbCrLf & vbCrLf & GetResourceString(AssemblyConstants.enumResourceStringID.tridfrmOptionIntranetNoAccessMsg) & vbCrLf & GetResourceString(AssemblyConstants.enumResourceStringID.trIdPathVerifyFolderOrSelectFolderMsg), MsgBoxStyle.OkCancel + MsgBoxStyle.Critical) = MsgBoxResult.Cancel Then
                        tempPath = tbToTupdate.Text
                        done = True
                    End If
                Else
                    done = True
                End If
            Loop

            If done = True Then
                ' The box ends up with either a writable chosen path or its own original text.
                tbToTupdate.Text = tempPath
            End If

        Catch ex As Exception
            ' The same message serves every caller, whichever folder was being browsed.
            strErrorDescription = "An error occurred when modifying a Map Locations path."
            gEventProgress.RaiseUnanticipatedException(strErrorDescription, ex)
            Exit Sub
        End Try
    End Sub

    Private Sub cmdMultiMapRootLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMultiMapRootLocation.Click
        ' Each folder button passes only its label and its text box, so the browse and writability
        ' rules stay in UpdateLocation.
        UpdateLocation("Multi-Map Root", txtMultiMapRootLocation)
    End Sub

    Private Sub cmdRollbackBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRollbackBrowse.Click
        UpdateLocation("Rollbacks", txtRollbackLocation)
    End Sub

    Private Sub cboProcessMetricsTemplatesBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProcessMetricsTemplatesBrowse.Click
        UpdateLocation("Process Metrics Templates", txtProcessMetricsTemplates)
    End Sub

    Private Sub cmdProcessMetricsReportOutputBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcessMetricsReportOutputBrowse.Click
        UpdateLocation("Process Metrics Report Output", txtProcessMetricsReportOutput)
    End Sub

    Private Sub cmMatchingRules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmMatchingRules.Click
        Dim retValue As String, strErrorDescription As String

        Try
            ' Same GetFile call as the process metrics browse, here starting from the matching
            ' rules path.
            retValue = frmMain.DefInstance.GetFile("Select the Matching Rules xml file", ProcessNavigatorConstants.trFileType.intXMLFiles, ProcessNavigatorConstants.trDialogFlags.intSelectTHEFile, ProcessNavigatorConstants.trdlgType.intOpen, txtMatchingRules.Text, False)
            If retValue <> "" Then
                txtMatchingRules.Text = retValue
            End If
        Catch ex As Exception
            strErrorDescription = "An error occurred when browsing to the Matching Rules file."
            gEventProgress.RaiseUnanticipatedException(strErrorDescription, ex)
            Exit Sub
        End Try
    End Sub
End Class
