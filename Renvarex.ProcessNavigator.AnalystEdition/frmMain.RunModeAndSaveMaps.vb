' Handles the main form's map-list menu commands and sets which menu and toolbar features are
' shown or enabled. The long-running handlers disable interaction first, report failures through
' the shared gEventProgress object and then re-enable interaction. They work on the global
' gProcessObjects collection and the maps list view lvwMaps. RunMode sets what the user can see
' from AdvancedMode and then limits what is enabled by the activation type. The registry key under
' the current user keeps the last data manager folder and the last task set between sessions.
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.Web
Imports System.Web.Hosting
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.ProcessNavigator.Common.DrillDown
Imports Renvarex.ProcessNavigator.Common.Licensing
Imports Renvarex.ProcessNavigator.MappingEdition.Forms
Imports Renvarex.ProcessNavigator.Common
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Publication
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.EnterpriseHierarchy
Imports Renvarex.Infrastructure
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Event Handlers"


    ''' <summary>
    ''' Asks for a folder, starting at the last remembered path, and synchronises every file in it.
    ''' Exceptions are caught inside, so the closing EnableInteraction(True) is always reached.
    ''' </summary>
    Private Sub mnuSynchroniseAllDataManagers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchroniseAllDataManagers.Click
        EnableInteraction(False)

        Try
            Dim objDataManager As New DataManager
            ' If nothing has been remembered yet, the dialog starts at the multi-map root returned
            ' by ProcessNavigatorSupport.MultiMapRoot(True).
            Dim strDataManagerPath As String = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Data Manager Path", ProcessNavigatorSupport.MultiMapRoot(True))
            dlgDataManagerFolder.SelectedPath = strDataManagerPath

            If dlgDataManagerFolder.ShowDialog() = DialogResult.OK Then
                strDataManagerPath = dlgDataManagerFolder.SelectedPath
                objDataManager.SynchroniseAllFilesInFolder(dlgDataManagerFolder.SelectedPath)
                ' This write comes after the synchronise call. If synchronising throws, the
                ' previous remembered path is kept, and cancelling the dialog also leaves it
                ' unchanged.
                RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Data Manager Path", strDataManagerPath)
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated Exception Synchronising", ex)
        End Try

        EnableInteraction(True)
    End Sub

    ''' <summary>
    ''' Needs at least one loaded document; otherwise it only reports a message. The XML list is
    ''' rebuilt in the temp folder and opened with whatever application is associated with .xml
    ''' files.
    ''' </summary>
    Private Sub mnuToolsPreviewRetainedHTML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsPreviewRetainedHTML.Click
        Try
            If gProcessObjects.AllDocuments.Count = 0 Then
                gEventProgress.ReportEvent("At least one file must be loaded to preview retained HTML.")
            Else
                ' The old listofhtml.xml is deleted first, so the file that gets opened is the one
                ' UpdateListOfHTML has just written and never a stale copy.
                FileSupport.DeleteFile(FileSupport.GetTempFolder() + "\listofhtml.xml")
                gProcessObjects.UpdateListOfHTML(FileSupport.GetTempFolder())
                FileSupport.OpenFileInAssociatedApp(FileSupport.GetTempFolder() + "\listofhtml.xml", "")
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated Exception Previewing Retained HTML", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets mblnUserTrigger before checking and selecting every row in lvwMaps. The Finally block
    ''' re-enables interaction even if the bulk check throws.
    ''' </summary>
    Private Sub mnuEditLoadAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditLoadAll.Click
        Try
            EnableInteraction(False)
            Me.mblnUserTrigger = True
            ListViewSelectAndCheckAll(Me.lvwMaps, True)
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Unancipated Exception Loading Maps", ex)
        Finally
            EnableInteraction(True)
        End Try
    End Sub

    ''' <summary>
    ''' Does the reverse of mnuEditLoadAll: it clears the check and selection of every row. It sets
    ''' the same flag but does not disable interaction while it runs.
    ''' </summary>
    Private Sub mnuEditUnloadAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditUnloadAll.Click
        Try
            Me.mblnUserTrigger = True
            ListViewSelectAndCheckAll(Me.lvwMaps, False)
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated Error Unloading Maps", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passing False for blnSelectedOnly makes SaveMapsInVisio consider every row in lvwMaps,
    ''' whether or not it is selected.
    ''' </summary>
    Private Sub mnuFileSaveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAll.Click
        EnableInteraction(False)
        SaveMapsInVisio(False, False)
        EnableInteraction(True)
    End Sub

#End Region
#Region "Run Mode Selection"

    ''' <summary>
    ''' Advanced features are shown with Visible on menu items and with Disabled (the inverse) on
    ''' toolbar buttons. Licence limits are applied afterwards and only change Enabled, so a menu
    ''' item hidden here stays hidden whatever the licence allows.
    ''' </summary>
    Public Sub RunMode()
        mnuEditReplaceData.Visible = AdvancedMode
        mnuEditReplaceHyperlink.Visible = AdvancedMode
        mnuEditReplaceShape.Visible = AdvancedMode
        mnuEditSeparator1.Visible = AdvancedMode
        tbarReplaceData.Disabled = Not AdvancedMode
        tbarReplaceHyperlinks.Disabled = Not AdvancedMode
        tbarReplaceShapes.Disabled = Not AdvancedMode

        mnuToolsRunTaskFile.Visible = AdvancedMode
        mnuToolsRepeatLastTaskSet.Visible = AdvancedMode
        sepTaskSet.Visible = AdvancedMode
        mnuToolsUnlockDivider.Visible = AdvancedMode
        mnuToolsUnlock.Visible = AdvancedMode
        mnuToolsFixStencils.Visible = AdvancedMode

        mnuImport.Visible = AdvancedMode
        tbarImportFromXMLCatalogue.Disabled = Not AdvancedMode
        tbarImportFromXMLExcel.Disabled = Not AdvancedMode
        tbarImportProperties.Disabled = Not AdvancedMode
        tbarImportFromVSDVisio.Disabled = Not AdvancedMode

        mnuDataManagers.Visible = AdvancedMode

        mnuProcessMetrics.Visible = AdvancedMode
        ' Runs after the AdvancedMode assignment, so this registry flag (default False) can only
        ' hide Process Metrics. It stays hidden even in advanced mode unless "Enable Process
        ' Metrics" is set.
        If Not CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Process Metrics", False)) Then mnuProcessMetrics.Visible = False

        EnableVisio2013VSDMUpgrade()

        Dim ai As ActivationInfo = ActivationManager.Activation
        ' Limits apply only when the activation is neither a gold master nor server-checked. The
        ' non-short-circuit And means CheckServerActivation is called even for a gold master.
        If Not ai.GoldMaster() And Not ai.CheckServerActivation() Then
            'Locally Licensed
            RestrictMenuOptionsForActivationType(ai.ActivationType)
        End If
    End Sub

    ''' <summary>
    ''' Each functional area is checked with IsValidForAgreementType for the given activation type.
    ''' The menu item gets the result as Enabled, and its toolbar button gets the inverse as
    ''' Disabled. Some menu items have no toolbar button here.
    ''' </summary>
    Private Sub RestrictMenuOptionsForActivationType(activationType As ActivationInfo.enumActivationType)
        'Create a new user Library
        mnuNewExcel.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.NewExcel, activationType)
        ' The toolbar button copies the menu result, so the menu item and the button always agree.
        tbarNewExcelProcess.Disabled = Not mnuNewExcel.Enabled

        'Generate Matching Rules
        mnuGenerateMatchingRules.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.GenerateMatchingRules, activationType)

        'Run Task File
        mnuToolsRunTaskFile.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.RunTaskSet, activationType)
        ' Repeat Last Task Set, Preview Retained HTML and Reports are not checked on their own.
        ' All three follow the RunTaskSet permission, so that one permission controls all of them.
        mnuToolsRepeatLastTaskSet.Enabled = mnuToolsRunTaskFile.Enabled
        mnuToolsPreviewRetainedHTML.Enabled = mnuToolsRunTaskFile.Enabled
        mnuReports.Enabled = mnuToolsRunTaskFile.Enabled

        'Generate E2E reports
        mnuGenerateE2E.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.GenerateE2E, activationType)

        'Generate Planning Chart
        mnuGeneratePlanningChart.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.GeneratePlanningChart, activationType)
        tbarGeneratePlanningChart.Disabled = Not mnuGeneratePlanningChart.Enabled

        'Database Export
        mnuDatabase.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToDatabase, activationType)
        tbarExportToDatabase.Disabled = Not ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToDatabase, activationType)
        'Hierarchy Xml Export
        mnuXMLHierarchy.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToXMLHierarchy, activationType)
        tbarExportToXMLHierarchy.Disabled = Not ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToXMLHierarchy, activationType)

        'Catalogue Xml Export
        mnuXMLCatalogue.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToXMLCatalogue, activationType)
        tbarExportToXMLCatalogue.Disabled = Not ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToXMLCatalogue, activationType)

        'MS Project1 Xml Export
        mnuProjectXML.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToProject, activationType)
        tbarExportToProject.Disabled = Not ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ExportToProject, activationType)

        'Generate Maps From XML Catalogue
        mnuGenerateMapsFromXMLCatalogue2.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ImportFromXMLCatalogue, activationType)
        ' This button sits under the import toolbar that RunMode already disabled outside advanced
        ' mode. Here it can also be disabled by the licence, even in advanced mode.
        tbarImportFromXMLCatalogue.Disabled = Not ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ImportFromXMLCatalogue, activationType)

        'Design Metrics
        mnuProcessMetrics.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ProcessMetrics, activationType)


        'Data Managers
        mnuDataManagers.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.DataManager, activationType)

        'Process Info
        mnuGenerateProcessHierarchy.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.GenerateProcessHierarchy, activationType)
        tbarGenerateProcessHierarchy.Disabled = Not ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.GenerateProcessHierarchy, activationType)
        mnuEditReplaceData.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ReplaceData, activationType)
        tbarReplaceData.Disabled = Not ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ReplaceData, activationType)

        'Hyperlinks
        mnuEditReplaceHyperlink.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ReplaceHyperlink, activationType)
        tbarReplaceHyperlinks.Disabled = Not ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ReplaceHyperlink, activationType)
        'Graphic Library
        mnuEditReplaceShape.Enabled = ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ReplaceShape, activationType)
        tbarReplaceShapes.Disabled = Not ActivationInfo.IsValidForAgreementType(ActivationInfo.enumFunctionalArea.ReplaceShape, activationType)
    End Sub

#End Region
#Region "Menu Event Handlers"

    Private Sub mnuHelpGettingStarted_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpGettingStarted.Click
        ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trGettingStarted, True)
    End Sub

    ''' <summary>
    ''' Passing True limits the save to rows selected in lvwMaps.
    ''' </summary>
    Private Sub mnuFileSaveSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveSelected.Click
        EnableInteraction(False)
        SaveMapsInVisio(True, False)
        EnableInteraction(True)
    End Sub

    ''' <summary>
    ''' Reruns the task set name stored in the registry. If none was ever stored, the default is
    ''' empty and nothing runs.
    ''' </summary>
    Private Sub mnuToolsRepeatLastTaskSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsRepeatLastTaskSet.Click
        EnableInteraction(False)

        Try
            Dim strTasks As String = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Task Set", ""), String)
            If strTasks.Length > 0 Then
                RunTaskSet(strTasks)
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated Exception running tast set.", ex)
        End Try

        EnableInteraction(True)
    End Sub

#End Region
#Region "Save Maps in Visio"

    ''' <summary>
    ''' Goes through every row of lvwMaps. A row is included when all rows are wanted or when it is
    ''' selected. Cancellation is checked before each included row. A failure on one file is
    ''' reported and the loop moves on to the next file. blnEnableInRenvarex is passed straight
    ''' through to the Visio save.
    ''' </summary>
    Private Sub SaveMapsInVisio(ByVal blnSelectedOnly As Boolean, Optional ByVal blnEnableInRenvarex As Boolean = False)
        Dim strMapName As String = Nothing

        Debug.Print("Starting Save Maps")
        Debug.Print(Now.ToString)

        Try
            ' The progress total is the full item count, even when only selected rows will be
            ' saved.
            gEventProgress.RaiseProgressBegin("Saving files", lvwMaps.Items.Count, ProcessNavigatorConstants.MessageStatus.trLow, True)
            For Each lviMap As ListViewItem In lvwMaps.Items
                strMapName = lviMap.SubItems(enumMapsListColumn.trFullPathAndFileName).Text
                ' With blnSelectedOnly = True, an unselected row gives (True And False) Or False =
                ' False and is skipped. With blnSelectedOnly = False, the Or Not part makes every
                ' row true.
                If (blnSelectedOnly And lviMap.Selected) Or Not blnSelectedOnly Then
                    If Not gEventProgress.Cancelled Then
                        Try
                            Debug.Print("Start " + strMapName)
                            Debug.Print(Now.ToString)
                            ' A map whose lock file exists is not saved. The Finally block still
                            ' advances progress for it.
                            If Not FileSupport.FileExists(FileSupport.GetLockFileName(strMapName)) Then
                                ' The map's VDX copy is deleted before the Visio save.
                                gProcessObjects.ProcessObjectsDeleteVDX(strMapName)
                                gProcessObjects.SaveUsingVisioNoProgressNoDialogs(strMapName, False, False, blnEnableInRenvarex)
                            End If
                        Catch ex As Exception
                            gEventProgress.RaiseUnanticipatedException("Unanticipated Exception saving " + strMapName, ex)
                        Finally
                            ' Runs for every included row, whether it was saved, skipped because
                            ' it is locked or failed. This keeps the progress count in step with
                            ' the rows processed.
                            gEventProgress.RaiseProgressIncrement(FileSupport.GetRelativePathFromMMR(strMapName), ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                            Dim updateTime As DateTime
                            updateTime = Now
                            Dim intElapsedSeconds As Integer = 0
                            ' Busy-waits until DateDiff reports at least two seconds since the
                            ' increment. Meanwhile it keeps pumping events through
                            ' ProcessNavigatorSupport.DoEvents so the form stays responsive.
                            Do While intElapsedSeconds < 2
                                ProcessNavigatorSupport.DoEvents()
                                intElapsedSeconds = CInt(DateDiff(DateInterval.Second, updateTime, DateTime.Now))
                            Loop
                            Debug.Print("End " + strMapName)
                            Debug.Print(Now.ToString)

                        End Try
                    Else
                        ' The cancel is acknowledged once and the loop ends. Rows not yet
                        ' processed are neither saved nor counted.
                        gEventProgress.CancelCompleted()
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated Error Saving Maps", ex)
        Finally
            ' Progress is always closed, whether the loop finished, was cancelled or threw.
            gEventProgress.RaiseProgressEnd("", ProcessNavigatorConstants.MessageStatus.trLow, True)
        End Try

        Debug.Print("Finished Save Maps")
        Debug.Print(Now.ToString)

    End Sub

#End Region

    ''' <summary>
    ''' Does nothing for an empty name. The global run mode is unattended only while RunTasks runs,
    ''' and is set back to normal after it returns.
    ''' </summary>
    Private Sub RunTaskSet(strTaskSetName As String)
        If strTaskSetName.Length > 0 Then
            Dim objTaskManager As New clsTaskManager

            ' The name is wrapped in Chr(34) double quotes, so a name with spaces stays one
            ' argument. For example, Weekly Run becomes /TaskSet:"Weekly Run".
            objTaskManager.CommandLine = "/TaskSet:" + Chr(34) + strTaskSetName + Chr(34)
            objTaskManager.StartDateTime = Now
            ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trUnattended
            objTaskManager.RunTasks()
            ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trNormal
        End If
    End Sub

End Class
