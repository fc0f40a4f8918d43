' Saves and edits the settings shown in the options dialog. SaveControls reads each control and
' stores most values under the Analyst Edition key in HKEY_CURRENT_USER. Some values instead go to
' in-memory state: gProcessObjects, gfrmMainMDI, MultiMapRoot and the ProcessNavigatorSupport
' logging fields. A task definition path that does not exist keeps the form open and skips a block
' of later settings, while the settings outside that block are still written. The other handlers
' open browse dialogs, enable or show dependent controls, and have LoadDataTypes fill the data
' type grid from a Properties XML file, reporting each problem in a status label.
Option Strict On
Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports System.Xml

Imports Microsoft.Win32

Partial Friend Class frmOptions
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes settings in a fixed order, and each registry write is stored as soon as it runs.
    ''' blnExitFunction is the only way a validation failure stops the form from closing. When it is
    ''' set, the settings inside the two guarded blocks after the failing check are skipped, but the
    ''' log archive location and everything from AdvancedMode onward are still saved. On an
    ''' exception, the writes done so far stay stored and the form still closes.
    ''' </summary>
    Private Sub SaveControls()

        ' Saves everything on the Option form.

        Dim blnExitFunction As Boolean

        Dim strCurrentFolder As String
        Dim strSelectedFolder As String

        Dim enuOPCLinkType As ProcessNavigatorConstants.enumOPCLinkType

        blnExitFunction = False

        Try

            ' Maps the three link-type radio buttons onto the enum. The result goes only to
            ' gProcessObjects in memory, not to the registry here.
            If optOPCLinkTypeName.Checked = True Then
                enuOPCLinkType = ProcessNavigatorConstants.enumOPCLinkType.trNameOnly
            ElseIf optOPCLinkTypeProperty.Checked = True Then
                enuOPCLinkType = ProcessNavigatorConstants.enumOPCLinkType.trPropertyOnly
            ElseIf optOPCLinkTypeNameAndProperty.Checked = True Then
                enuOPCLinkType = ProcessNavigatorConstants.enumOPCLinkType.trBothNameAndProperty
            End If
            gProcessObjects.OPCLinkType = enuOPCLinkType

            Dim enuOPCStyle As AssemblyConstants.enumOPCStyle
            ' The style is written as its integer enum value, so code that reads "OPC Style" must
            ' cast it back to AssemblyConstants.enumOPCStyle.
            If optMultipleOPC.Checked = True Then
                enuOPCStyle = AssemblyConstants.enumOPCStyle.trMultipleOPCs
            Else
                enuOPCStyle = AssemblyConstants.enumOPCStyle.trSingleOPC
            End If
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "OPC Style", CInt(enuOPCStyle))

            ' Both checkboxes are saved whatever the OPC style. optSingleOPC_CheckedChanged only
            ' greys out level matching; it does not clear the check.
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "OPC Enforce Level Matching", chkEnforceLevelMatching.Checked)
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "OPC Top Level Link Only", chkTopLevelLinkOnly.Checked)

            If blnExitFunction = False Then


                ' The task definition path is handled only when the text differs from
                ' mInitialTaskFile. An unchanged path, even one that no longer exists, leaves the
                ' stored registry value untouched and is not validated.
                If mInitialTaskFile <> txtTaskDefinitionFile.Text Then
                    strSelectedFolder = txtTaskDefinitionFile.Text
                    ' The trimmed value is used both for the existence check and for the value
                    ' written, so stray spaces typed around a valid path are not stored.
                    strSelectedFolder = Trim(strSelectedFolder)

                    If Not strSelectedFolder = "" Then
                        ' A non-empty path must name an existing file. Otherwise the
                        ' file-not-found message gets the quoted path in place of %s, the user is
                        ' taken to the tab holding the field, and the form stays open.
                        If FileSupport.FileExists(strSelectedFolder) = True Then
                            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Task Definition File", strSelectedFolder)
                        Else
                            gEventProgress.ReportEvent(Replace(GetResourceString(AssemblyConstants.enumResourceStringID.tridfrmOptionFileNotFoundMsg), "%s", "'" & strSelectedFolder & "'", 1, -1, CompareMethod.Text), ProcessNavigatorConstants.enumMessageType.trException)
                            blnExitFunction = True
                            With Me.tabControlOptions
                                ' The task definition file is on the eighth tab (index 7). This
                                ' index must follow the tab order.
                                .SelectedTab = .TabPages.Item(7)
                            End With
                            Me.txtTaskDefinitionFile.Focus()
                        End If
                    Else
                        ' An empty field falls back to Tasks.xml in the Process Navigator folder.
                        ' For example, a folder of C:\PN becomes C:\PN\, giving C:\PN\Tasks.xml.
                        ' If that file does not exist, an empty string is stored rather than a
                        ' path to a missing file.
                        strCurrentFolder = ProcessNavigatorSupport.ProcessNavigatorFolder
                        strCurrentFolder = FileSupport.EnsurePathWithTrailingSlash(strCurrentFolder)

                        strSelectedFolder = strCurrentFolder & "Tasks.xml"

                        If FileSupport.FileExists(strSelectedFolder) = False Then
                            strSelectedFolder = ""
                        End If

                        RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Task Definition File", strSelectedFolder)
                    End If
                End If

                ' The log archive location is saved even when the task definition check has just
                ' failed. A non-empty value is stored without checking that the folder exists.
                strSelectedFolder = txtLogArchiveLocation.Text
                strSelectedFolder = Trim(strSelectedFolder)

                If Not strSelectedFolder = "" Then
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Log Archive Location", strSelectedFolder)
                Else
                    ' An empty field takes the default archive folder, but only if it exists on
                    ' disk; otherwise an empty string is stored.
                    strSelectedFolder = GetDefaultLogArchiveLocation()
                    If FileSupport.PathExists(strSelectedFolder) = False Then
                        strSelectedFolder = ""
                    End If

                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Log Archive Location", strSelectedFolder)
                End If

                ' The intranet, Multi-Map, rollback, metrics, Excel and data type settings are
                ' saved only when the task definition path passed, so a bad path leaves their old
                ' stored values in place.
                If blnExitFunction = False Then

                    'save intranet location
                    strSelectedFolder = txtIntranetLocation.Text
                    ' The text is not trimmed here. Only a truly empty field takes the default, so
                    ' a value of spaces is stored as typed.
                    If strSelectedFolder = "" Then
                        strSelectedFolder = ProcessNavigatorSupport.GetDefaultIntranetFolder
                    End If
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Intranet", strSelectedFolder)

                    'save Multi-Map location
                    strSelectedFolder = txtMultiMapRootLocation.Text
                    If strSelectedFolder = "" Then
                        strSelectedFolder = ProcessNavigatorSupport.GetDefaultMultiMapRootFolder
                    End If
                    ' The Multi-Map root is set through the MultiMapRoot property with an argument
                    ' of True instead of a direct registry write like its neighbours.
                    ProcessNavigatorSupport.MultiMapRoot(True) = strSelectedFolder

                    'save rollback location
                    strSelectedFolder = txtRollbackLocation.Text
                    If strSelectedFolder = "" Then
                        strSelectedFolder = ProcessNavigatorSupport.GetDefaultRollbackFolder
                    End If
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Rollbacks", strSelectedFolder)

                    ' This reads chkEnableProcessMetrics, so the metrics paths are saved in the same
                    ' save that enables process metrics.
                    If chkEnableProcessMetrics.Checked = True Then
                        ' The template and output fields are saved only while metrics are enabled.
                        ' With metrics disabled, their previously stored values remain unchanged.
                        strSelectedFolder = txtProcessMetricsTemplates.Text
                        If strSelectedFolder = "" Then
                            strSelectedFolder = ProcessNavigatorSupport.ProcessNavigatorTemplateAndStencilsFolder
                        End If
                        RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Process Metrics Templates", strSelectedFolder)

                        strSelectedFolder = txtProcessMetricsReportOutput.Text
                        If strSelectedFolder = "" Then
                            strSelectedFolder = GetDefaultProcessMetricsFolder()
                        End If
                        RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Process Metrics Output Path", strSelectedFolder)
                    End If

                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Block Excel Export", chkBlockExport.Checked)
                    ' The spinner's Decimal value goes through CInt, which rounds half to even, so
                    ' 2.5 is stored as 2 and 3.5 as 4.
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Excel Max Non Renvarex Shapes", CInt(Me.udMaxNonRenvarexShapes.Value))

                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Import Properties White Space is Significant", Me.chkWhiteSpaceIsSignificant.Checked)

                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Create Label and Prompt", Me.chkCreateLabel.Checked)

                    'Allow user to specify "Yes Datafield" or "No Datafield" for prompts
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Override Data Types", Me.chkOverrideDataTypes.Checked)
                    ' The Properties file path is stored as typed, without an existence check.
                    ' LoadDataTypes only reports problems in the status label and does not block
                    ' saving.
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Override Properties File", Me.txtPropertiesXMLFile.Text)

                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Enable Aspose", Me.chkAspose.Checked)


                End If
            End If

            ' AdvancedMode is applied directly to the main window and is not written to the
            ' registry in this method.
            gfrmMainMDI.AdvancedMode = chkRunInAdvancedMode.Checked

            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Always Add Replace Hyperlink LTA", chkAddRHLTA.Checked)
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Enable Rollback", chkEnableRollback.Checked)

            'default to roll back after execution
            Dim blnDeleteRollbackOnCompletion As Boolean

            blnDeleteRollbackOnCompletion = False
            ' Only rbRollbackDelete matters. Any other choice in the group stores False, meaning
            ' rollback sets are kept after completion.
            If rbRollbackDelete.Checked = True Then
                blnDeleteRollbackOnCompletion = True
            End If

            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Delete Rollback Sets on Completion", blnDeleteRollbackOnCompletion)
            ' The NumericUpDown Value is passed as a Decimal, unlike the Excel shape limit above,
            ' which is converted with CInt.
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Rollback Purge Days", Me.numRollbackPurgeDays.Value)


            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "End-to-End Diagram Ungroup on Drop", chkUngroupOnDrop.Checked)

            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Put Process Islands on Separate Page", chkProcessIslands.Checked)
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Simulation Runs", numSimulationRuns.Value)
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Simulation Iterations Maximim", numSweepMax.Value)
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Simulation Write to Map", chkAggregateVertically.Checked)
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Process Metrics Time Units", cbTimeUnits.SelectedItem)

            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Process Metrics File", txtProcessMetrics.Text)
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Process Metrics Web Server Root", txtWebServerRoot.Text)

            'Feedback
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Delete Duplicate Feedback E-mails", chkDeleteDuplicates.Checked)
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "AutoLevel Property Name", txtLevelPropertyName.Text)

            'matching rules
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Matching Rules File", txtMatchingRules.Text)

            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Open Cross Library Link in New Window", chkOpenInNewWindow.Checked)
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Colour Cross Library Off-Page Connectors", chkColourParentDeliverable.Checked)

            'progress log
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Log Progress Window to File", chkLogProgressWindow.Checked)

            ' The audit trail flag is set through the LogAuditTrail property here and also
            ' assigned to mblnAuditTrail below. Only the file name goes to the registry in this
            ' step.
            ProcessNavigatorSupport.LogAuditTrail = chkAuditTrail.Checked
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Audit Trail", txtAuditTrail.Text)

            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Progress Log", txtProgressLog.Text)

            'Action Required
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Log User Actions Required Window to File", chkLogActionWindow.Checked)

            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "User Actions Required Log", txtUARLog.Text)

            ' The logging flags and file names are copied into ProcessNavigatorSupport fields so
            ' the running session uses them without rereading the registry. They are set after the
            ' registry writes, and only if none of those writes threw.
            ProcessNavigatorSupport.mblnActionLog = chkLogActionWindow.Checked
            ProcessNavigatorSupport.mblnProgressLog = chkLogProgressWindow.Checked
            ProcessNavigatorSupport.mblnAuditTrail = chkAuditTrail.Checked

            ProcessNavigatorSupport.mstrActionLogFileName = txtUARLog.Text
            ProcessNavigatorSupport.mstrProgressLogFileName = txtProgressLog.Text
            ProcessNavigatorSupport.mstrAuditTrailFileName = txtAuditTrail.Text

            'Feedback
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Allow Only 1 Feedback E-mail", chk1FeedbackEmail.Checked)

            ' The value written here matches the checkbox state used by the check above.
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Enable Process Metrics", chkEnableProcessMetrics.Checked)

            'enable DFL - if unset then exception kills session + there is no opt-in/out form
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\" & "Process Navigator\Analyst Edition", "Enable Distributed File Locking", chkEnableDFL.Checked)

        Catch ex As Exception
            ' Any failure ends the save early: writes already made stay stored, and the later
            ' settings keep their previous values.
            gEventProgress.RaiseUnanticipatedException("Error setting values.", ex)
        Finally
            ' The form stays open only when a validation step set blnExitFunction. An exception
            ' still closes it.
            If Not blnExitFunction Then
                Me.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' RunMode on the main window runs after SaveControls even when the form stayed open because
    ''' the task definition file was not found.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Call SaveControls()

        gfrmMainMDI.RunMode()
    End Sub

    ''' <summary>
    ''' Opens an XML file picker that starts from the current path. An empty result is treated as a
    ''' cancel and leaves the text as it was. The new path is only saved when SaveControls runs.
    ''' </summary>
    Private Sub cmdTaskDefinitionFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTaskDefinitionFile.Click
        Dim strNewTaskDefinitionFile As String
        Dim objCommonDialog As CommonDialog
        Dim strException As String

        Try
            'Select the task definition file
            objCommonDialog = New CommonDialog
            ' The chosen path differs from mInitialTaskFile, so SaveControls will validate and
            ' store it.
            strNewTaskDefinitionFile = objCommonDialog.OpenXMLFile("Select the XML File", True, Me.txtTaskDefinitionFile.Text)

            If strNewTaskDefinitionFile <> "" Then
                txtTaskDefinitionFile.Text = strNewTaskDefinitionFile
            End If
        Catch excep As Exception

            strException = "An error occurred when browsing to the task definition file."
            gEventProgress.RaiseUnanticipatedException(strException, excep)

        End Try
    End Sub

    ''' <summary>
    ''' PopulateControls runs before the tab change, and the first tab is then selected, so the
    ''' dialog always opens on its first page whatever tab was selected before.
    ''' </summary>
    Private Sub frmOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        PopulateControls()
        tabControlOptions.SelectedTab = Me.tabControlOptions.TabPages.Item(0)

    End Sub

    ''' <summary>
    ''' IsInitialising keeps text set while the form is being filled from settings from being
    ''' counted as a user change to the logging options.
    ''' </summary>
    Private Sub txtApplicationLogFile_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If IsInitialising = False Then
            mblnLoggingChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Entering the field selects its text, so typing replaces the whole path.
    ''' </summary>
    Private Sub txtLogArchiveLocation_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLogArchiveLocation.Enter
        Call SelectText(Me.txtLogArchiveLocation)
    End Sub

    Private Sub txtTaskDefinitionFile_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTaskDefinitionFile.Enter
        Call SelectText(Me.txtTaskDefinitionFile)
    End Sub

    ''' <summary>
    ''' Swaps the preview picture to match the chosen OPC style. It runs on every change of Checked,
    ''' including one made while the form is being filled.
    ''' </summary>
    Private Sub optMultipleOPC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optMultipleOPC.CheckedChanged
        If optMultipleOPC.Checked Then
            Me.picOPCDisplay.Image = GetResourceBitmap(AssemblyConstants.enumResourceBitmapID.trMultipleOPC)
        Else
            Me.picOPCDisplay.Image = GetResourceBitmap(AssemblyConstants.enumResourceBitmapID.trSingleOPC)
        End If
    End Sub


    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trPNOptionsHelp, True)
    End Sub


    ''' <summary>
    ''' Level matching can only be changed while the single OPC style is selected. Its checked state
    ''' is kept when it is disabled and is still saved.
    ''' </summary>
    Private Sub optSingleOPC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSingleOPC.CheckedChanged

        If optSingleOPC.Checked Then
            chkEnforceLevelMatching.Enabled = True
        Else
            chkEnforceLevelMatching.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' After a file is chosen, setting Text fires txtPropertiesXMLFile_TextChanged, which shows the
    ''' load button. LoadDataTypes then fills the grid, and the button is hidden last so it stays
    ''' hidden.
    ''' </summary>
    Private Sub cmdPropertiesXMLFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPropertiesXMLFile.Click

        Dim strNewPropertiesXMLFile As String
        Dim objCommonDialog As CommonDialog
        Dim strException As String

        Try
            'Select the Properties XML File
            objCommonDialog = New CommonDialog
            strNewPropertiesXMLFile = objCommonDialog.OpenXMLFile("Select the XML File", True, Me.txtPropertiesXMLFile.Text)

            If strNewPropertiesXMLFile <> "" Then
                txtPropertiesXMLFile.Text = strNewPropertiesXMLFile
                LoadDataTypes()
                btnLoadDataTypes.Visible = False
            End If
        Catch excep As Exception

            strException = "An error occurred when browsing to the Properties file."
            gEventProgress.RaiseUnanticipatedException(strException, excep)

        End Try

    End Sub

    ''' <summary>
    ''' Checking the box enables the path field and browse button and loads the grid at once.
    ''' Unchecking hides the grid and load button and clears the status text. It runs on any change
    ''' of Checked, including one made in code.
    ''' </summary>
    Private Sub chkOverrideDataTypes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverrideDataTypes.CheckedChanged
        Try
            If chkOverrideDataTypes.Checked = True Then
                txtPropertiesXMLFile.Enabled = True
                cmdPropertiesXMLFile.Enabled = True

                ' An IO or other non-XML exception thrown by LoadDataTypes ends up in the Catch
                ' below.
                LoadDataTypes()


            Else
                txtPropertiesXMLFile.Enabled = False
                cmdPropertiesXMLFile.Enabled = False
                dgDataTypes.Visible = False
                lblPropertiesStatus.Text = ""
                lblPropertiesStatus.Visible = True
                btnLoadDataTypes.Visible = False
            End If
        Catch ex As Exception
            Dim strException As String

            strException = "An error occurred when enabling the Data Type Override."
            gEventProgress.RaiseUnanticipatedException(strException, ex)
        End Try


    End Sub

    ''' <summary>
    ''' Clears the grid, then checks the Properties file in order: the file exists, it is no larger
    ''' than 150000 bytes, it parses as XML, it contains a ProcessNavigator element, and it has row
    ''' elements. The first check that fails shows its message in lblPropertiesStatus and hides the
    ''' grid. On success, each row element with both rowName and rowVisioDataType attributes becomes
    ''' one grid row. Only XmlException is handled here; other exceptions from loading go to the
    ''' caller.
    ''' </summary>
    Private Sub LoadDataTypes()

        Dim objXMLDocument As XmlDocument
        Dim objNodes As XmlNodeList
        Dim strFileName As String
        Dim intNodeIndex As Integer
        Dim blnError As Boolean
        Dim strProperty As String = "row"
        Dim blnErrorWith_xml As Boolean = False

        blnError = False
        strFileName = txtPropertiesXMLFile.Text
        ' Clearing first means any failure below leaves an empty grid instead of rows from an
        ' earlier file.
        dgDataTypes.Rows.Clear()

        'validate object model to file
        If strFileName = "" Then
            blnError = True
        Else
            If Not FileSupport.FileExists(strFileName) Then
                blnError = True
            End If
        End If

        If blnError = True Then
            lblPropertiesStatus.Text = "This Properties file  cannot be located. Please " & _
                " check to ensure it exists."
            dgDataTypes.Visible = False
            lblPropertiesStatus.Visible = True
        Else

            If strFileName <> "" Then
                ' The check compares raw bytes: a 200000-byte file is rejected before parsing,
                ' while a 150000-byte file passes. The message shows the size in the form returned
                ' by GetFileSize.
                If FileSupport.GetFileSizeInBytes(strFileName) > 150000 Then
                    lblPropertiesStatus.Text = "This file is " & FileSupport.GetFileSize(strFileName).ToString & _
                        " which is too large for a typical Properties file. Please check you have selected a Properties.xml file."
                    dgDataTypes.Visible = False
                    lblPropertiesStatus.Visible = True
                    Exit Sub
                End If
                objXMLDocument = New XmlDocument
                Try
                    objXMLDocument.Load(strFileName)
                Catch ex As System.Xml.XmlException
                    lblPropertiesStatus.Text = "This Properties file cannot be loaded. Please check to " & _
                       "ensure it is a valid XML file."
                    dgDataTypes.Visible = False
                    lblPropertiesStatus.Visible = True
                    blnErrorWith_xml = True
                    Exit Sub
                End Try
            End If

            If strFileName <> "" And blnErrorWith_xml = False Then
                ' GetElementsByTagName searches the whole document, so the ProcessNavigator
                ' element may appear at any depth, not only as the root.
                If objXMLDocument.GetElementsByTagName("ProcessNavigator").Count = 0 Then
                    lblPropertiesStatus.Text = "This Properties file does not contain a ProcessNavigator tag. Please " & _
                        "check to ensure it is a valid Properties.xml file."
                    dgDataTypes.Visible = False
                    lblPropertiesStatus.Visible = True
                    blnErrorWith_xml = True
                    Exit Sub
                End If
            End If

            If strFileName <> "" And blnErrorWith_xml = False Then

                dgDataTypes.Visible = True
                lblPropertiesStatus.Visible = False

                ' Every row element in the document counts, at any depth and under any parent.
                objNodes = objXMLDocument.GetElementsByTagName(strProperty)

                If objNodes.Count = 0 Then
                    lblPropertiesStatus.Text = "This Properties file does not contain any row tags. Please " & _
                        "check to ensure it is a valid Properties.xml file."
                    dgDataTypes.Visible = False
                    lblPropertiesStatus.Visible = True
                Else
                    For intNodeIndex = 0 To objNodes.Count - 1
                        Dim strVisioDataType As String = ""
                        Dim strDataType As String = ""

                        Try
                            ' If the attribute is missing, Attributes returns Nothing and reading
                            ' Value throws. The Catch swallows that, leaving an empty string so
                            ' the row is skipped below.
                            strVisioDataType = objNodes.Item(intNodeIndex).Attributes("rowVisioDataType").Value
                        Catch ex As Exception
                            'do nothing
                        End Try

                        If strVisioDataType <> "" AndAlso objNodes.Item(intNodeIndex).Attributes("rowName") IsNot Nothing Then

                            ' Codes outside the listed cases still produce a grid row, with an
                            ' empty data type column. For example, rowVisioDataType="2" with
                            ' rowName="Cost" gives Cost, 2, Number, while rowVisioDataType="3"
                            ' gives Cost, 3 and a blank type.
                            Select Case strVisioDataType
                                Case "0" ' visNumberFormatString
                                    strDataType = "String"
                                Case "2" 'visNumberFormatNumeric
                                    strDataType = "Number"
                                Case "5" 'visNumberFormatDate
                                    strDataType = "Date"
                                Case "6" 'visNumberFormatDuration
                                    strDataType = "Duration"
                                Case "7" 'visNumberFormatCurrency
                                    strDataType = "Currency"
                            End Select

                            Dim rowIndex As Integer
                            ' Rows.Add returns the index of the new row, which is then used to
                            ' fill its three cells: name, raw code and data type label.
                            rowIndex = dgDataTypes.Rows.Add()
                            ' Rows without a rowName attribute are skipped by the check above.
                            dgDataTypes.Rows.Item(rowIndex).Cells(0).Value = objNodes.Item(intNodeIndex).Attributes("rowName").Value
                            dgDataTypes.Rows.Item(rowIndex).Cells(1).Value = strVisioDataType
                            dgDataTypes.Rows.Item(rowIndex).Cells(2).Value = strDataType

                        End If
                    Next intNodeIndex

                    ' Reached when row elements exist but none had both attributes, so the grid is
                    ' hidden and the reason is shown instead.
                    If dgDataTypes.Rows.Count = 0 Then

                        dgDataTypes.Visible = False
                        lblPropertiesStatus.Text = "None of the row tags in this file have any " & _
                            "rowVisioDataType values set. These must be set in order to define the data type for each property."
                        lblPropertiesStatus.Visible = True
                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Loads the grid for the path now in the field, then hides the button until the path text
    ''' changes again.
    ''' </summary>
    Private Sub btnLoadDataTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadDataTypes.Click
        LoadDataTypes()
        btnLoadDataTypes.Visible = False
    End Sub

    Private Sub txtUserProperty_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cmdHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Any edit to the path makes the loaded grid out of date. The grid is hidden and the load
    ''' button shown so the user must reload it explicitly.
    ''' </summary>
    Private Sub txtPropertiesXMLFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPropertiesXMLFile.TextChanged
        dgDataTypes.Visible = False
        btnLoadDataTypes.Visible = True
        lblPropertiesStatus.Text = ""
    End Sub


    ''' <summary>
    ''' Every rollback option in grpRollbacks follows the checkbox. The values inside are still
    ''' saved when the group is disabled.
    ''' </summary>
    Private Sub chkEnableRollback_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableRollback.CheckedChanged
        grpRollbacks.Enabled = chkEnableRollback.Checked
    End Sub

    Private Sub chkEnablePropertyUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Opens a log file picker that starts from the current progress log path. An empty result
    ''' keeps the existing text. The new name reaches the registry and mstrProgressLogFileName only
    ''' when SaveControls runs.
    ''' </summary>
    Private Sub cmdProgressBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProgressBrowse.Click
        Dim strNewLogFile As String
        Dim objCommonDialog As CommonDialog
        Dim strException As String


        Try
            'Select the progress log file
            objCommonDialog = New CommonDialog
            strNewLogFile = objCommonDialog.OpenLogFile("Select the Log File", False, Me.txtProgressLog.Text)

            If strNewLogFile <> "" Then
                txtProgressLog.Text = strNewLogFile
            End If
        Catch excep As Exception

            strException = "An error occurred when browsing to the progress log file."
            gEventProgress.RaiseUnanticipatedException(strException, excep)

        End Try
    End Sub

End Class
