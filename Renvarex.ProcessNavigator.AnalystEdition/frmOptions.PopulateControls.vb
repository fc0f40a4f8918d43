' Fills the Options dialog from per-user registry values under one Analyst Edition key, and checks
' folder paths for existence and access. DefInstance hands out one shared form, building a new one
' when none exists or the last one was disposed. PopulateControls reads each setting into its
' control, substitutes computed default folders where a stored value is empty, and sets enabled,
' visible and tab state that depends on other settings. IsPathValid reduces a log or text file
' name to its folder, offers to create a missing folder, then requires it to be readable and
' writable, reporting failures through gEventProgress or a message box. The Cancel and log-archive
' browse handlers close the form or update one text box, and send any exception to gEventProgress.
Option Strict Off
Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Partial Friend Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lazily created shared instance. The getter builds a new form when the cached one is Nothing
    ''' or disposed, and m_InitializingDefInstance is True only while that constructor runs. The
    ''' setter replaces the cached instance; setting it to Nothing makes the next Get build a fresh
    ''' form.
    ''' </summary>
    Public Shared Property DefInstance() As frmOptions
        Get
            ' A disposed form cannot be shown again, so a closed-and-disposed instance is replaced
            ' rather than returned.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmOptions()
                m_InitializingDefInstance = False
            End If
            ' Assigning to the property name inside its own getter sets the value that Get
            ' returns.
            DefInstance = m_vb6FormDefInstance
        End Get
        Set
            m_vb6FormDefInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' Thin wrapper over mblnIsInitialising with no extra logic in either accessor.
    ''' </summary>
    Private Property IsInitialising As Boolean
        Get
            Return mblnIsInitialising
        End Get
        Set(value As Boolean)
            mblnIsInitialising = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when the folder finally exists and is both readable and writable.
    ''' strMsgBoxCaption is ByRef, so the caller's variable comes back trimmed, or set to the
    ''' program title if it was blank. A folder may be created as a side effect when the user
    ''' agrees.
    ''' </summary>
    Private Function IsPathValid(ByVal strValue As String, Optional ByRef strMsgBoxCaption As String = "") As Boolean

        Dim strExtension As String
        Dim blnAnswer As Boolean
        Dim blnPathExists As Boolean

        blnAnswer = True
        strMsgBoxCaption = Trim(strMsgBoxCaption)
        If (strMsgBoxCaption = "") Then strMsgBoxCaption = GetResourceString(AssemblyConstants.enumResourceStringID.trProgramTitle)

        ' The extension is upper-cased so the match ignores case: "run.Log" gives "LOG", and only
        ' the folder part of that path is tested. Any other extension, or none, means the whole
        ' string is treated as a folder, so "report.csv" would be checked as a folder with that
        ' name.
        strExtension = UCase(FileSupport.GetExtension(strValue))
        Select Case strExtension
            Case "TXT", "CSS", "LOG"
                ' User has specified a file name.
                ' Need to test it's path for validity.
                strValue = FileSupport.GetPath(strValue)
            Case Else
                ' User has specified a path.
                ' Go ahead and use it.
        End Select

        ' Try to create the directory
        blnPathExists = True
        ' The trailing separator added here is what the prompt below strips off again with
        ' Left(Len - 1). For example, "C:\Out" becomes "C:\Out\" for the checks but is shown as
        ' "C:\Out" in the message.
        strValue = FileSupport.EnsurePathWithTrailingSlash(strValue)
        blnPathExists = FileSupport.PathExists(strValue)
        ' The not-found text has %s replaced with the path, and the create prompt is appended on a
        ' new line. The caption is the one normalised above.
        If blnPathExists = False Then
            ' Try to create it (or secure permission to do so)
            If MsgBox(Replace(GetResourceString(AssemblyConstants.enumResourceStringID.tridfrmOptionPathNotFoundMsg),
                              "%s",
                              Strings.Left(strValue, Len(strValue) - 1)) + vbCrLf +
                              GetResourceString(AssemblyConstants.enumResourceStringID.tridfrmOptionCreatepathPromptMsg),
                MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                strMsgBoxCaption) = MsgBoxResult.Yes Then
                ' The outcome of the creation is not read here. The second PathExists check below
                ' decides success.
                FileSupport.CreatePath(strValue)
            Else
                ' Declining creation sets the flag to True only to suppress the "invalid path" box
                ' further down. The function still returns False, because the folder does not
                ' exist at the recheck.
                blnPathExists = True
            End If
        End If

        ' Existence is tested again because the folder may have just been created. Readability is
        ' checked before writability, and each failure is reported as an exception-type event.
        If FileSupport.PathExists(strValue) Then
            If FileSupport.IsPathReadable(strValue) Then
                If Not FileSupport.IsPathWritable(strValue) Then
                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmOptionErrorMsg1Msg) & "'" & strValue & "'." & vbCrLf & GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmOptionErrorMsg2Msg), ProcessNavigatorConstants.enumMessageType.trException)
                    blnAnswer = False
                End If
            Else
                gEventProgress.ReportEvent(strValue & GetResourceString(AssemblyConstants.enumResourceStringID.trIdPathFolderNotAccessibleMsg) & vbCrLf & vbCrLf & GetResourceString(AssemblyConstants.enumResourceStringID.trIdPathAccessDeniedMsg), ProcessNavigatorConstants.enumMessageType.trException)
                blnAnswer = False
            End If
        Else
            ' The flag is False here only when the user chose Yes and the folder still does not
            ' exist afterwards, so the critical box appears only for a failed creation.
            If Not blnPathExists Then
                MsgBox(Replace(GetResourceString(AssemblyConstants.enumResourceStringID.tridfrmOptionInValidpathMsg),
                           "%s",
                           strValue),
                        MsgBoxStyle.Critical,
                        strMsgBoxCaption)
            End If

            blnAnswer = False
        End If

        Return blnAnswer
    End Function

    ''' <summary>
    ''' Reads every option from HKCU\SOFTWARE\Renvarex\Process Navigator\Analyst Edition, using the
    ''' default passed to ReadValue when a value is missing. It also keeps the starting multi-map
    ''' root and task file in form fields alongside the text boxes.
    ''' </summary>
    Private Sub PopulateControls()

        Dim mstrRollback As String
        Dim intOPCStyle As AssemblyConstants.enumOPCStyle

        Me.txtIntranetLocation.Text = ProcessNavigatorSupport.Intranet(True)

        ' The initial multi-map root is held in a form-level field as well as in the text box.
        mstrMultiMapRootInitial = ProcessNavigatorSupport.MultiMapRoot(True)
        Me.txtMultiMapRootLocation.Text = mstrMultiMapRootInitial

        mstrRollback = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Rollbacks", "")
        ' An empty or missing Rollbacks value falls back to the default rollback folder, so the
        ' box is not left blank.
        If (mstrRollback = "") Then mstrRollback = ProcessNavigatorSupport.GetDefaultRollbackFolder()
        Me.txtRollbackLocation.Text = mstrRollback

        Dim mstrMetricsTemplates As String
        Dim mstrMetricsReportOutputPath As String

        ' The metrics template and output-path boxes are filled only when Enable Process Metrics
        ' is True; otherwise they keep their designer text. The same registry value is read again
        ' for the checkbox and for the analytics tab removal at the end.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Enable Process Metrics", False)) Then
            mstrMetricsTemplates = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Process Metrics Templates", "")
            ' An empty stored template path falls back to the templates-and-stencils folder.
            If mstrMetricsTemplates = "" Then mstrMetricsTemplates = ProcessNavigatorSupport.ProcessNavigatorTemplateAndStencilsFolder()
            txtProcessMetricsTemplates.Text = mstrMetricsTemplates

            mstrMetricsReportOutputPath = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Process Metrics Output Path", "")
            If (mstrMetricsReportOutputPath = "") Then mstrMetricsReportOutputPath = GetDefaultProcessMetricsFolder()
            txtProcessMetricsReportOutput.Text = mstrMetricsReportOutputPath
        End If

        Dim mstrTaskDefinitionFile As String
        Dim mstrTaskDefinitionFilePath As String

        mstrTaskDefinitionFile = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Task Definition File", "")

        ' With no stored task file, Tasks.xml in the program folder is offered. For example,
        ' "C:\PN" becomes "C:\PN\Tasks.xml". If that file does not exist, the box is left empty
        ' instead of showing a path that isn't there.
        If mstrTaskDefinitionFile = "" Then
            mstrTaskDefinitionFilePath = ProcessNavigatorSupport.ProcessNavigatorFolder()
            mstrTaskDefinitionFilePath = Renvarex.ProcessNavigator.Common.Helper.FileSupport.EnsurePathWithTrailingSlash(mstrTaskDefinitionFilePath)
            mstrTaskDefinitionFile = mstrTaskDefinitionFilePath & "Tasks.xml"
            If Not FileSupport.FileExists(mstrTaskDefinitionFile) Then
                mstrTaskDefinitionFile = ""
            End If
        End If

        Me.txtTaskDefinitionFile.Text = mstrTaskDefinitionFile
        ' The Tag carries the same text as the registry value name, as does the log archive box's
        ' Tag below.
        Me.txtTaskDefinitionFile.Tag = "Task Definition File"
        ' The task file actually displayed, including an empty string, is recorded as the starting
        ' value.
        Me.mInitialTaskFile = mstrTaskDefinitionFile

        Dim mstrLogArchiveLocation As String
        mstrLogArchiveLocation = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Log Archive Location", "")
        If (mstrLogArchiveLocation = "") Then mstrLogArchiveLocation = GetDefaultLogArchiveLocation()
        Me.txtLogArchiveLocation.Text = mstrLogArchiveLocation
        Me.txtLogArchiveLocation.Tag = "Log Archive Location"

        ' The link type comes from the current gProcessObjects state rather than the registry. A
        ' value outside the three cases leaves every radio button as designed.
        Select Case gProcessObjects.OPCLinkType
            Case ProcessNavigatorConstants.enumOPCLinkType.trNameOnly
                Me.optOPCLinkTypeName.Checked = True
            Case ProcessNavigatorConstants.enumOPCLinkType.trPropertyOnly
                Me.optOPCLinkTypeProperty.Checked = True
            Case ProcessNavigatorConstants.enumOPCLinkType.trBothNameAndProperty
                Me.optOPCLinkTypeNameAndProperty.Checked = True
        End Select

        ' Defaults to 1 when unset. Level matching can only be edited in single-OPC style. A
        ' stored number matching neither case leaves both radio buttons and the checkbox's enabled
        ' state unchanged.
        intOPCStyle = CInt(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "OPC Style", 1))
        Select Case intOPCStyle
            Case AssemblyConstants.enumOPCStyle.trMultipleOPCs
                Me.optMultipleOPC.Checked = True
                chkEnforceLevelMatching.Enabled = False
            Case AssemblyConstants.enumOPCStyle.trSingleOPC
                Me.optSingleOPC.Checked = True
                chkEnforceLevelMatching.Enabled = True
        End Select

        ' The checked state is loaded even when the checkbox was just disabled for multiple-OPC
        ' style.
        Me.chkEnforceLevelMatching.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "OPC Enforce Level Matching", True))

        Me.chkTopLevelLinkOnly.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "OPC Top Level Link Only", False))

        Me.chkBlockExport.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Block Excel Export", True))

        ' Assigned without an explicit conversion, relying on Option Strict Off to convert the
        ' registry value. The default is 0.
        Me.udMaxNonRenvarexShapes.Value = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Excel Max Non Renvarex Shapes", 0)

        Me.chkWhiteSpaceIsSignificant.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Import Properties White Space is Significant", False))

        Me.chkCreateLabel.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Create Label and Prompt", True))

        Me.chkAspose.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Enable Aspose", False))

        Dim mblnFeedback1Only As Boolean
        mblnFeedback1Only = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Allow Only 1 Feedback E-mail", True))

        Me.chk1FeedbackEmail.Checked = mblnFeedback1Only

        Dim mblnOverrideDataTypes As Boolean
        mblnOverrideDataTypes = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Override Data Types", False))
        Me.chkOverrideDataTypes.Checked = mblnOverrideDataTypes

        Dim mstrOverrideDataTypesFile As String
        mstrOverrideDataTypesFile = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Override Properties File", "")
        Me.txtPropertiesXMLFile.Text = mstrOverrideDataTypesFile
        ' The load button is hidden whatever the override setting is. The else branch only adds
        ' disabling of the file box and its browse button.
        Me.btnLoadDataTypes.Visible = False

        If mblnOverrideDataTypes Then
            ' Data types are loaded from the XML file only when overriding is enabled, after the
            ' file box has been filled.
            LoadDataTypes() 'Load data types from XML file
        Else
            txtPropertiesXMLFile.Enabled = False
            btnLoadDataTypes.Visible = False
            cmdPropertiesXMLFile.Enabled = False
        End If


        ' Mirrors the main window's current advanced-mode state, not a registry value.
        Me.chkRunInAdvancedMode.Checked = gfrmMainMDI.AdvancedMode

        Me.chkAddRHLTA.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Always Add Replace Hyperlink LTA", False))

        Me.chkEnableRollback.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Enable Rollback", True))

        Me.rbRollbackDelete.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Delete Rollback Sets on Completion", True))

        ' The two rollback radio buttons are set as complements, so exactly one is checked
        ' whatever the stored value is.
        Me.rbRollbackPruneAndKeep.Checked = Not (rbRollbackDelete.Checked)

        ' The rollback group's enabled state follows the Enable Rollback checkbox as loaded,
        ' defaulting to True.
        Me.grpRollbacks.Enabled = chkEnableRollback.Checked

        Me.numRollbackPurgeDays.Value = CInt(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Rollback Purge Days", 1))

        Me.chkUngroupOnDrop.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "End-to-End Diagram Ungroup on Drop", False))

        Me.chkProcessIslands.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Put Process Islands on Separate Page", True))

        ' The simulation defaults are 1000 runs and a maximum of 5000 iterations when nothing is
        ' stored.
        Me.numSimulationRuns.Value = CInt(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Simulation Runs", 1000))

        Me.numSweepMax.Value = CInt(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Simulation Iterations Maximim", 5000))

        Me.chkAggregateVertically.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Simulation Write to Map", True))

        ' Selects the stored time-unit text, "Hours" by default, matching it against the combo's
        ' existing items.
        Me.cbTimeUnits.SelectedItem = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Process Metrics Time Units", "Hours"))

        Me.txtProcessMetrics.Text = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Process Metrics File", "")

        Me.txtWebServerRoot.Text = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Process Metrics Web Server Root", "")

        Me.chkDeleteDuplicates.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Delete Duplicate Feedback E-mails", True))


        Me.txtLevelPropertyName.Text = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "AutoLevel Property Name", "ProcessLevel")

        Me.txtMatchingRules.Text = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Matching Rules File", "")

        Me.chkOpenInNewWindow.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Open Cross Library Link in New Window", False))

        Me.chkColourParentDeliverable.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Colour Cross Library Off-Page Connectors", True))

        Me.chkLogProgressWindow.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Log Progress Window to File", False))

        Me.txtProgressLog.Text = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Progress Log", "")

        Me.chkLogActionWindow.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Log User Actions Required Window to File", False))

        Me.txtUARLog.Text = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "User Actions Required Log", "")

        ' The audit-trail checkbox comes from ProcessNavigatorSupport.LogAuditTrail, while the
        ' audit file path below is read straight from the registry.
        Me.chkAuditTrail.Checked = ProcessNavigatorSupport.LogAuditTrail

        Me.txtAuditTrail.Text = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Audit Trail", "")

        ' Same registry value that gated the metrics paths above.
        Me.chkEnableProcessMetrics.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Enable Process Metrics", False))

        ' After this, the analytics page is removed unless metrics are enabled and advanced mode
        ' is on. For example, metrics on with advanced mode off still removes it. Removal is by
        ' position 10, so it hides whichever page is eleventh in the tab order, and reordering
        ' pages changes which one goes.
        Me.chkEnableDFL.Checked = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Enable Distributed File Locking", False))


        'Analytics tabs must be visible to access if Process Analytics and Advanced mode are enabled
        If Not CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                    "Enable Process Metrics", False)) _
                Or (Not gfrmMainMDI.AdvancedMode) Then tabControlOptions.TabPages.Remove(tabControlOptions.TabPages(10))


    End Sub


    ''' <summary>
    ''' Closes the form without writing any control values back. An exception raised while closing
    ''' goes to RaiseUnanticipatedException with a fixed message.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
            Exit Sub

        Catch ex As Exception
            Dim strMsg As String
            strMsg = "An error occurred when cancelling the Options dialog."
            gEventProgress.RaiseUnanticipatedException(strMsg, ex)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Opens the folder browser at the current archive path. An empty result, as when the dialog is
    ''' cancelled, leaves the text box unchanged.
    ''' </summary>
    Private Sub cmdLogArchiveLocation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLogArchiveLocation.Click
        Try

            Dim strPath As String

            strPath = txtLogArchiveLocation.Text
            ' The dialog title quotes the setting's name, matching the text stored in the box's
            ' Tag.
            strPath = BrowseForFolder2(Me, "Select a path for '" &
                                     "Log Archive Location" & "'",
                                      strPath)

            If strPath <> "" Then
                Me.txtLogArchiveLocation.Text = strPath
            End If

        Catch ex As Exception
            ' Browse failures are reported through gEventProgress rather than propagated to the
            ' caller.
            Dim strMsg As String
            strMsg = "An error occurred when browsing to the archive log location."
            gEventProgress.RaiseUnanticipatedException(strMsg, ex)
            Exit Sub
        End Try
    End Sub


End Class
