' Runs the main form's wizard, tools and help commands: generating the next level, exporting to
' HTML, refreshing off-page connectors, options, help about, support pages and exit. Toolbar
' buttons are routed to the same handlers as their menu items. Long-running handlers bracket their
' work with EnableInteraction(False) and EnableInteraction(True), which share a static nesting
' count so that nested calls do not each change menu and toolbar state. Each handler creates,
' shows and disposes its own modal dialog, and reports errors through gEventProgress instead of
' throwing. InitialiseForm builds the toolbar and sidebar buttons, shows the form, loads the maps
' list and starts the file watcher, while ProgressBegin sets up the progress bar only on the first
' of nested begin calls.
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Collections.Generic
Imports ADODB
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.DrillDown
Imports Renvarex.DataAccess
Imports Aspose.Diagram
Imports Renvarex.ProcessNavigator.MappingEdition.Forms

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Begin NRPD - 2803"
    ''' <summary>
    ''' Wired to both the menu item and the toolbar button. Interaction is disabled for the whole
    ''' operation and restored after the Try, so the menus come back even when an exception is
    ''' caught and reported.
    ''' </summary>
    Public Sub mnuGenerateNextLevel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGenerateNextLevel.Click, tbarGenerateNextLevel.Click

        EnableInteraction(False)

        Try
            Dim objMaps As Maps

            objMaps = gProcessObjects.Maps

            ' A missing Maps collection and an empty one get different messages. The Nothing test
            ' must come first because reading Count on Nothing would throw.
            If objMaps Is Nothing Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIdO4HMapsDocumentsMissingMsg), ProcessNavigatorConstants.enumMessageType.trMessage)
            ElseIf objMaps.Count = 0 Then

                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIdO15HSelectMapsMsg), ProcessNavigatorConstants.enumMessageType.trMessage)
            Else
                Dim frmNextLevelWizard As New frmNLWizard
                ' The Finally disposes the wizard even if ShowDialog throws, because a form shown
                ' with ShowDialog is not disposed when it closes.
                Try
                    frmNextLevelWizard.ShowDialog()
                Finally
                    frmNextLevelWizard.Dispose()
                End Try
                frmNextLevelWizard = Nothing
            End If

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred generating next level.", ex)
        End Try

        ' Sits outside the Try, so it runs after both a completed wizard and a caught failure.
        gEventProgress.CancelCompleted()

        EnableInteraction(True)

    End Sub
#End Region

#Region "End NRPD - 2803"
    Public Sub mnuItemRegistrationStatus_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        mnuItemRegistrationStatus_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuItemRegistrationStatus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
#End Region

    ''' <summary>
    ''' Popup forwards to the Click handler, so the update check runs when the item raises Popup as
    ''' well as when it is clicked.
    ''' </summary>
    Public Sub mnuCheckforUpdates_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCheckforUpdates.Popup
        mnuCheckforUpdates_Click(eventSender, eventArgs)
    End Sub

    Public Sub mnuCheckforUpdates_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCheckforUpdates.Click, tbarCheckForUpdates.Click
        ' Any failure in the update check is reported through gEventProgress instead of escaping
        ' the event handler.
        Try
            ProcessNavigatorSupport.CheckForUpdates()
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when checking for updates.", ex)
        End Try
    End Sub

#Region "HTML Wizard (NRPD 3071,2705,2343)"
    Public Sub mnuHTMLWizard_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHTMLWizard.Popup
        mnuHTMLWizard_Click(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' The checks run in a fixed order and stop at the first that applies. The maps and hierarchy
    ''' collections must exist, the Save As Web "longnames" registry value must be absent, and at
    ''' least one map, hierarchy, planning chart or end-to-end diagram must be selected. Only then
    ''' is the wizard shown.
    ''' </summary>
    Public Sub mnuHTMLWizard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHTMLWizard.Click, tbarExportToHTML.Click

        EnableInteraction(False)

        Dim objMaps As Maps
        Dim objProcessHierarchies As ProcessHierarchies
        Dim objPlanningCharts As PlanningCharts
        Dim objDiagrams As E2EDiagrams

        Try
            objMaps = gProcessObjects.Maps
            objProcessHierarchies = gProcessObjects.ProcessHierarchies
            objPlanningCharts = gProcessObjects.PlanningCharts
            objDiagrams = gProcessObjects.E2EDiagrams

            ' Both collections are tested for Nothing before any Count is read in the branches
            ' below.
            If objMaps Is Nothing OrElse objProcessHierarchies Is Nothing Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIdO4HMapsDocumentsMissingMsg), ProcessNavigatorConstants.enumMessageType.trMessage)
            ElseIf RegistryInterface.KeyValueExists(Registry.CurrentUser, "Software\Microsoft\Visio\Solution\SaveAsWeb\Settings", "longnames") Then
                gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HUsingShortFileNamesMsg), ProcessNavigatorConstants.enumMessageType.trMessage)
            ElseIf objMaps.Count = 0 AndAlso objProcessHierarchies.Count = 0 AndAlso objPlanningCharts.Count = 0 AndAlso objDiagrams.Count = 0 Then
                gEventProgress.ReportEvent("At least one map, process hierarchy, planning chart or end-to-end diagram must be selected before exporting to HTML", ProcessNavigatorConstants.enumMessageType.trMessage)
            Else

                ' Open dialog
                Dim dlgHTMLWizard As New frmHTMLWizard
                Try
                dlgHTMLWizard.ShowDialog()

                ' Do Export
                If Not dlgHTMLWizard.Cancelled Then
                    Dim objExportToHTML As New clsExportToHTML

                    '-----------------------------------------------
                    'Modification to incorporate Metadata XML export.
                    '-----------------------------------------------
                    Dim XMLFileName As String

                    With dlgHTMLWizard
                        ' Every option chosen in the wizard is passed straight to the exporter,
                        ' with the final argument fixed at False. The name it returns is kept in
                        ' XMLFileName.
                        XMLFileName = objExportToHTML.Export(.TargetRoot, .BackupHTML, .BackupRoot, .AddHeaderFooter, .HeaderPage, .FooterPage, .AddMetadata, .IncludeProperties, .UseVisio2002MouseOver, .UseDescriptionMouseOver, .UpdateHyperlinkCircleLinks, .ExportModifiedFilesOnly, False)
                    End With
                    objExportToHTML = Nothing
                End If

                ' The dialog is closed here and disposed in the Finally. If the export throws,
                ' Dispose still runs and the exception reaches the outer Catch.
                dlgHTMLWizard.Close()
                Finally
                    dlgHTMLWizard.Dispose()
                End Try
                dlgHTMLWizard = Nothing

            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("General error when writing to HTML.", ex)
        End Try
        'Re-enable interface
        gEventProgress.CancelCompleted()
        ' Runs after the outer Try, so interaction is restored whether the export completed, was
        ' cancelled or failed.
        EnableInteraction(True)
    End Sub
#End Region

#Region "Multi-Map Wizard"
    Public Sub mnuMultiMapRefresh_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMultiMapRefresh.Popup
        mnuMultiMapRefresh_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Chooses the refresh routine from the "OPC Style" value under the current user's registry
    ''' key. The value is converted with CInt and compared with the two enumOPCStyle members.
    ''' </summary>
    Public Sub mnuMultiMapRefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMultiMapRefresh.Click, tbarRefreshOffPageConnectors.Click

        EnableInteraction(False)

        Try

            Dim objOPCs As New clsOpc
            ' ReadValue is given 1 as its fallback argument. A stored value matching neither enum
            ' member falls through the Select Case and nothing is refreshed. A value CInt cannot
            ' convert throws, and the Catch reports it.
            Select Case CInt(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "OPC Style", 1))
                Case CType(AssemblyConstants.enumOPCStyle.trMultipleOPCs, Integer)
                    objOPCs.RefreshOpcLinks()
                Case CType(AssemblyConstants.enumOPCStyle.trSingleOPC, Integer)
                    objOPCs.RefreshOpcLinks2()
            End Select

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when refreshing OPCs.", ex)
        End Try

        gEventProgress.CancelCompleted()

        EnableInteraction(True)

    End Sub

    Public Sub mnuMultiMapWizard_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        mnuMultiMapWizard_Click(eventSender, eventArgs)
    End Sub

    Public Sub mnuMultiMapWizard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        MsgBox("Functionality not available in this release.", MsgBoxStyle.OkOnly, "Process Navigator 3.0 Release Candidate Functionality Restriction")
    End Sub
#End Region

#Region "Support Home"
    Public Sub mnuSupportHome_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSupportHome.Popup
        mnuSupportHome_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuSupportHome_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSupportHome.Click

        Try

            ' Failures opening the support page are reported through gEventProgress instead of
            ' escaping the menu handler.
            ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trWebSupportHome, True)

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when attempting to open the Process Navigator Support webpage.", ex)

        End Try
    End Sub
#End Region

#Region "OptionSettingsDialogue"
    Public Sub mnuToolsOption_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToolsOption.Popup
        mnuToolsOption_Click(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' Reads the Multi-Map root before and after the dialog and rebuilds the maps list only when
    ''' the two strings differ. E.g. if the root changes from one folder to another,
    ''' InitialiseMapsList runs; if the root is unchanged, the existing list is kept.
    ''' </summary>
    Public Sub mnuToolsOption_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToolsOption.Click, tbarOptions.Click

        EnableInteraction(False)

        Try

            Dim strRoot As String

            strRoot = ProcessNavigatorSupport.MultiMapRoot(True)

            Dim dlgOptions As New frmOptions
            Try
                ' This dialog is owned by gfrmMainMDI. Of the other dialogs in this file, the XSL
                ' transform dialog is owned by Me and the rest are shown without an owner.
                dlgOptions.ShowDialog(gfrmMainMDI)
            Finally
                dlgOptions.Dispose()
            End Try
            dlgOptions = Nothing

            If strRoot <> ProcessNavigatorSupport.MultiMapRoot(True) Then
                'Need to refresh the MapsList treeview.
                InitialiseMapsList()
            End If

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Error when setting options.", ex)
        End Try

        ' Outside the Try, so the menus are re-enabled even after a reported error.
        EnableInteraction(True)

    End Sub
#End Region

    ''' <summary>
    ''' Has no Handles clause. It dispatches on the clicked button's Tag to the handlers the menu
    ''' items use, passing the menu item as sender so each handler gets the same sender as from the
    ''' menu. A Tag matching none of the constants does nothing.
    ''' </summary>
    Private Sub tbToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        Try
            Select Case e.Button.Tag
                Case mc_strTagExportToDatabase
                    mnuDatabase_Click(mnuDatabase, New System.EventArgs())
                Case mc_strTagExportToHTML
                    mnuHTMLWizard_Click(mnuHTMLWizard, New System.EventArgs())
                Case mc_strTagRefreshOPCs
                    mnuMultiMapRefresh_Click(mnuMultiMapRefresh, New System.EventArgs())
                Case mc_strTagGNL
                    mnuGenerateNextLevel_Click(mnuGenerateNextLevel, New System.EventArgs())
                Case mc_strTagHelp
                    mnuAEHelp_Click(mnuAEHelp, New System.EventArgs())
                Case mc_strTagGPH
                    mnugenerateProcessHierarchy_Click(mnuGenerateProcessHierarchy, New System.EventArgs())
            End Select
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred in the toolbar.", ex)
        End Try

    End Sub

    Public Sub mnuHelpAbout_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpAbout.Popup
        mnuHelpAbout_Click(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' The About form is disposed in the Finally, so it is released even if showing it throws.
    ''' </summary>
    Public Sub mnuHelpAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpAbout.Click

        Try
            Dim frmAbout As New frmAbout
            Try
                frmAbout.ShowDialog()
            Finally
                frmAbout.Dispose()
            End Try
            frmAbout = Nothing
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred with the Help About dialog.", ex)
        End Try

    End Sub

    Public Sub mnuFileExit_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Popup
        mnuFileExit_Click(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' Close raises the form's closing events. Any exception from them is swallowed here, so Exit
    ''' never reports an error.
    ''' </summary>
    Public Sub mnuFileExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
        Try
            Me.Close()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Counts disable and enable calls in a Static variable that keeps its value between calls.
    ''' Menus and the toolbar panel are changed only while the count is at most 1. Trace: an outer
    ''' disable takes the count to 1 and disables; a nested disable takes it to 2 and changes
    ''' nothing; the nested enable brings it to 1 and enables; the outer enable brings it to 0 and
    ''' enables again.
    ''' </summary>
    Private Sub EnableInteraction(ByVal blnEnabled As Boolean)

        Static lngNesting As Integer = 0

        If blnEnabled = False Then
            lngNesting += 1
        Else
            lngNesting -= 1
        End If

        If lngNesting <= 1 Then

            Try

                mnuFile.Enabled = blnEnabled
                mnuEdit.Enabled = blnEnabled
                mnuView.Enabled = blnEnabled
                mnuTools.Enabled = blnEnabled
                mnuProcessMetrics.Enabled = blnEnabled
                mnuMultiMap.Enabled = blnEnabled
                mnuDataManagers.Enabled = blnEnabled
                mnuReports.Enabled = blnEnabled

                ' Switching the whole panel covers every toolbar button at once, so individual
                ' buttons are not set here.
                pnlToolbar.Enabled = blnEnabled

                Dim objActivationInfo As ActivationInfo
                objActivationInfo = ActivationManager.Activation

                ' Runs after the blanket enable or disable, so the activation restrictions
                ' override it on both passes. Because And does not short-circuit, both GoldMaster
                ' and CheckServerActivation are always called. The menus are restricted only when
                ' both return False.
                If Not objActivationInfo.GoldMaster() And Not objActivationInfo.CheckServerActivation() Then
                    RestrictMenuOptionsForActivationType(objActivationInfo.ActivationType)
                End If
            Catch ex As Exception
                gEventProgress.RaiseUnanticipatedException("An error occurred when upating Menu accessibility.", ex)
            End Try

        End If

        ' Runs on every call, nested or not, so pending window messages are processed before the
        ' caller continues.
        ProcessNavigatorSupport.DoEvents()
    End Sub

    ''' <summary>
    ''' Must run before the form is used, in this order. First the toolbar and sidebar button
    ''' wrappers are created. Then the form is shown maximised and set to the maps view. Next the
    ''' maps list is loaded if the Multi-Map root exists. Finally the file watcher and RunMode are
    ''' started.
    ''' </summary>
    Friend Sub InitialiseForm()

        Dim strRoot As String


        ' Each wrapper ties a panel to its normal, hover, pressed and disabled images, the shared
        ' ToolTip1 and a tooltip string from the resources.
        tbarReplaceHyperlinks = New PNToolBarButton(pnlReplaceHyperlinks, imgReplaceHyperlinks, imgReplaceHyperlinksOver, imgReplaceHyperlinksDown, imgReplaceHyperlinksDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIdO14HReplaceHyperlinkToolTipString))
        tbarReplaceData = New PNToolBarButton(pnlReplaceData, imgReplaceData, imgReplaceDataOver, imgReplaceDataDown, imgReplaceDataDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIdO14HReplaceDataToolTipString))
        tbarOptions = New PNToolBarButton(pnlOptions, imgOptions, imgOptionsOver, imgOptionsDown, imgOptionsDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15HOptionsToolTipString))
        tbarMappingOptions = New PNToolBarButton(pnlMappingOptions, imgMappingOptions, imgMappingOptionsOver, imgMappingOptionsDown, imgMappingOptionsDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15hMappingOptionsToolTipString))
        tbarRefreshOffPageConnectors = New PNToolBarButton(pnlRefreshOffPageConnectors, imgRefreshOffPageConnectors, imgRefreshOffPageConnectorsOver, imgRefreshOffPageConnectorsDown, imgRefreshOffPageConnectorsDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15hRefreshOffPageConnectorsToolTipString))
        tbarGenerateNextLevel = New PNToolBarButton(pnlGenerateNextLevel, imgGenerateNextLevel, imgGenerateNextLevelOver, imgGenerateNextLevelDown, imgGenerateNextLevelDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15hGenerateNextLevelToolTipString))
        tbarGenerateProcessHierarchy = New PNToolBarButton(pnlGenerateProcessHierarchy, imgGenerateProcessHierarchy, imgGenerateProcessHierarchyOver, imgGenerateProcessHierarchyDown, imgGenerateProcessHierarchyDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15hGenerateProcessHierarchyToolTipString))
        tbarExportToDatabase = New PNToolBarButton(pnlExportToDataBase, imgExportToDataBase, imgExportToDataBaseOver, imgExportToDataBaseDown, imgExportToDataBaseDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15hExportToDatabaseToolTipString))
        tbarExportToHTML = New PNToolBarButton(pnlExportToHTML, imgExportToHTML, imgExportToHTMLOver, imgExportToHTMLDown, imgExportToHTMLDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15HExportToHTMLToolTipString))
        tbarExportToXMLHierarchy = New PNToolBarButton(pnlExportToXMLHierarchy, imgExportToXMLHierarchy, imgExportToXMLHierarchyOver, imgExportToXMLHierarchyDown, imgExportToXMLHierarchyDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15hExportToXMLHierarchyToolTipString))
        tbarExportToXMLCatalogue = New PNToolBarButton(pnlExportToXMLCatalogue, imgExportToXMLCatalogue, imgExportToXMLCatalogueOver, imgExportToXMLCatalogueDown, imgExportToXMLCatalogueDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15hExportToXMLCatalogueToolTipString))
        tbarExportToProject = New PNToolBarButton(pnlExportToProject, imgExportToProject, imgExportToProjectOver, imgExportToProjectDown, imgExportToProjectDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15hExportToProjectToolTipString))
        tbarOtherReport = New PNToolBarButton(pnlOtherReport, imgOtherReport, imgOtherReportOver, imgOtherReportDown, imgOtherReportDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15HOtherReportToolTipString))
        tbarHelp = New PNToolBarButton(pnlHelp, imgHelp, imgHelpOver, imgHelpDown, imgHelpDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15HHelpToolTipString))
        tbarCheckForUpdates = New PNToolBarButton(pnlCheckForUpdates, imgCheckForUpdates, imgCheckForUpdatesOver, imgCheckForUpdatesDown, imgCheckForUpdatesDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO15HCheckForUpdatesToolTipString))
        tbarNewVisioProcess = New PNToolBarButton(pnlNewVisioProcess, imgNewVisioProcess, imgNewVisioProcessOver, imgNewVisioProcessDown, imgNewVisioProcessDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIdO18HNewVisioProcessToolTipString))
        tbarNewExcelProcess = New PNToolBarButton(pnlNewExcelProcess, imgNewExcelProcess, imgNewExcelProcessOver, imgNewExcelProcessDown, imgNewExcelProcessDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO19hNewExcelProcessToolTipString))
        tbarReplaceShapes = New PNToolBarButton(pnlReplaceShapes, imgReplaceShapes, imgReplaceShapesOver, imgReplaceShapesDown, imgReplaceShapesDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIdO4HReplaceShapesToolTipString))
        tbarGeneratePlanningChart = New PNToolBarButton(pnlGeneratePlanningChart, imgGeneratePlanningChart, imgGeneratePlanningChartOver, imgGeneratePlanningChartDown, imgGeneratePlanningChartDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO301GeneratePlanningChartToolTipString))
        tbarExportToMultipleExcel = New PNToolBarButton(pnlExportToMultipleExcel, imgExportToMultipleExcel, imgExportToMultipleExcelOver, imgExportToMultipleExcelDown, imgExportToMultipleExcelDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO303ExportToMultipleExcelToolTipString))
        tbarExportToSingleExcel = New PNToolBarButton(pnlExportToSingleExcel, imgExportToSingleExcel, imgExportToSingleExcelOver, imgExportToSingleExcelDown, imgExportToSingleExcelDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO303ExportToSingleExcelToolTipString))
        tbarExportToVisio = New PNToolBarButton(pnlExportToVisio, imgExportToVisio, imgExportToVisioOver, imgExportToVisioDown, imgExportToVisioDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO303ExportToVisioToolTipString))
        tbarImportFromXMLCatalogue = New PNToolBarButton(pnlImportFromXMLCatalogue, imgImportFromXMLCatalogue, imgImportfromXMLCatalogueOver, imgImportFromXMLCatalogueDown, imgImportFromXMLCatalogueDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO303ImportXMLCatalogueToolTipString))
        tbarImportFromXMLExcel = New PNToolBarButton(pnlImportFromXMLExcel, imgImportFromXMLExcel, imgImportFromXMLExcelOver, imgImportFromXMLExcelDown, imgImportFromXMLExcelDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO303ImportXMLExcelToolTipString))
        tbarImportProperties = New PNToolBarButton(pnlImportProperties, imgImportProperties, imgImportPropertiesOver, imgImportPropertiesDown, imgImportPropertiesDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIdO303ImportPropertiesToolTipString))
        tbarImportFromVSDVisio = New PNToolBarButton(pnlImportFromVSDVisio, imgImportFromVSDVisio, imgImportFromVSDVisioOver, imgImportFromVSDVisioDown, imgImportFromVSDVisioDisabled, ToolTip1, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO303ImportXMLFromVSDVisioToolTipString))

        ' The Import Properties button is hidden, and the labels and buttons to its right are
        ' moved left by its image width so the toolbar shows no gap.
        tbarImportProperties.Visible = False

        Label10.Left = Label10.Left - imgImportProperties.Width
        Label11.Left = Label11.Left - imgImportProperties.Width
        tbarOtherReport.Left = tbarOtherReport.Left - imgImportProperties.Width
        Label17.Left = Label17.Left - imgImportProperties.Width
        Label19.Left = Label19.Left - imgImportProperties.Width
        tbarHelp.Left = tbarHelp.Left - imgImportProperties.Width
        tbarCheckForUpdates.Left = tbarCheckForUpdates.Left - imgImportProperties.Width


        sbarMapControlConsole = New PNSideBarButton(cmdMapsList, AssemblyConstants.enumResourceBitmapID.trSideBarMapControlConsole, AssemblyConstants.enumResourceBitmapID.trSideBarMapControlConsoleDepressed, True)
        sbarPublishedMapViewer = New PNSideBarButton(cmdHTML, AssemblyConstants.enumResourceBitmapID.trSideBarPublishedMapViewer, AssemblyConstants.enumResourceBitmapID.trSideBarPublishedMapViewerDepressed, False)
        sbarSupportForum = New PNSideBarButton(cmdSupportForum, AssemblyConstants.enumResourceBitmapID.trSideBarSupportForum, AssemblyConstants.enumResourceBitmapID.trSideBarSupportForumDepressed, False)
        sbarHelp = New PNSideBarButton(Me.CmdHelp, AssemblyConstants.enumResourceBitmapID.trSideBarHelp, AssemblyConstants.enumResourceBitmapID.trSideBarHelpDepressed, False)


        ' Each field is filled only when still Nothing, so values set before InitialiseForm runs
        ' are kept.
        If mobjMaps Is Nothing Then mobjMaps = gProcessObjects.Maps
        If mobjProcessModel Is Nothing Then mobjProcessModel = gProcessObjects

        ' The menu item and its divider use the same test. Both need the registry flag, read with
        ' a fallback of False, and a registered Visio version of 2013 or later.
        mnuVSTMUpgrade.Visible = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Show VSTM Upgrade", False)) AndAlso (VisioSupport.GetRegisteredVisioVersion >= VisioSupport.enumVisioVersion.trVisio2013)
        mnuVSTMUpgradeDivider.Visible = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Show VSTM Upgrade", False)) AndAlso (VisioSupport.GetRegisteredVisioVersion >= VisioSupport.enumVisioVersion.trVisio2013)

        Me.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trProgramTitle)

        UpdateMenuCaptions()

        mnuEditReplaceShape.Visible = True

        ' Set window state to be maximised
        Me.WindowState = FormWindowState.Maximized

        ' Just show the form (all formatting is now done from the Forms layout
        ' designer within Visual Basic).
        Me.Show()

        ' Set default size of info exception window
        SetInfoExceptionSplit()

        ' Set default view (maps list)
        View = enumView.trMapsList

        ' Update the list of maps on the Maps screen (and also the list
        ' of process hierarchies)
        strRoot = ProcessNavigatorSupport.MultiMapRoot(True)
        ' The maps list is loaded only when the root path exists. Otherwise an anticipated
        ' exception tells the user to choose a valid root from Tools > Options.
        If FileSupport.PathExists(strRoot) Then
            ' RefreshMapsList runs between a disable and enable pair, so the menus are locked
            ' while maps and process hierarchies load.
            EnableInteraction(False)
            RefreshMapsList()
            EnableInteraction(True)

            lvwMaps.Select()

            ' If the user cancelled during the refresh, the cancellation is acknowledged here,
            ' before the progress end is raised.
            If gEventProgress.Cancelled Then
                gEventProgress.CancelCompleted()
            End If

        Else
            gEventProgress.RaiseAnticipatedExceptionFromString(
                "The registered Multi-Map root doesn't exist. Specify a valid root from Tools > Options.",
                "Invalid Multi-Map Root")
        End If

        ' Finished searching for maps
        gEventProgress.RaiseProgressEnd("Finished searching for Process Maps", ProcessNavigatorConstants.MessageStatus.trLow, False)

        ' Started only after the maps list has been loaded or the root reported missing. RunMode
        ' then follows, and any remaining cancel state is cleared last.
        SetUpFileWatcher()

        RunMode()

        gEventProgress.CancelCompleted()

    End Sub


    Private Sub sbarMapControlConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbarMapControlConsole.Click
        Try
            View = enumView.trMapsList

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when trying to display maps list.", ex)

        End Try
    End Sub

    Private Sub sbarPublishedMapViewer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbarPublishedMapViewer.Click
        Try
            ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trWebRenvarexHome, False)
        Catch ex As Exception
            ' Errors go to this form's own progress exception handler instead of
            ' gEventProgress.RaiseUnanticipatedException.
            mEventProgressSink_ProgressException("Error loading Renvarex Home Page", ex)
        End Try
    End Sub
    Public Sub OpenBrowser(ByVal intHTMLView As enumHTMLView, ByVal strStartingAddress As String)
        ' The address goes to the program registered for it, as the shell opens it.
        FileSupport.OpenFileInAssociatedApp(strStartingAddress, "")
    End Sub
    ''' <summary>
    ''' Uses the stored StartingAddress, whose spaces the property setter has already encoded.
    ''' </summary>
    Public Sub OpenBrowser(ByVal intHTMLView As enumHTMLView)
        Call OpenBrowser(intHTMLView, StartingAddress)
    End Sub


    ''' <summary>
    ''' The setter replaces spaces with %20 so the address can be opened as a URL. E.g.
    ''' "C:\Published Maps\index.htm" is stored as "C:\Published%20Maps\index.htm". All other
    ''' characters are kept as given.
    ''' </summary>
    Public Property StartingAddress() As String
        Get
            StartingAddress = mstrStartingAddress
        End Get
        Set(ByVal value As String)
            mstrStartingAddress = Replace(value, " ", "%20")
        End Set
    End Property

    ''' <summary>
    ''' Handles both the Reports menu and the Other Report toolbar button. The XSL transform dialog
    ''' is owned by this form and disposed in the Finally, and CancelCompleted runs after both
    ''' success and a reported failure.
    ''' </summary>
    Private Sub mnuReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports.Click, tbarOtherReport.Click
        Try
            Dim x As New frmXSLTransform
            Try
                x.ShowDialog(Me)
            Finally
                x.Dispose()
            End Try
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Error applying XSL Transform.", ex)
        End Try
        gEventProgress.CancelCompleted()
    End Sub
    ''' <summary>
    ''' A plain wrapper over mblnIsInitialising, with no side effects on get or set.
    ''' </summary>
    Private Property IsInitialising() As Boolean
        Get
            Return mblnIsInitialising
        End Get
        Set(ByVal value As Boolean)
            mblnIsInitialising = value
        End Set
    End Property

    ''' <summary>
    ''' Both progress sinks share mBeginCount, so nested begins from either source set up the
    ''' progress display only once. The first call takes the count to 1 and initialises, while later
    ''' calls only raise the count. A negative count is reset to 0 first, so the next begin still
    ''' reaches 1.
    ''' </summary>
    Private Sub mEventProgressSink_ProgressBegin(ByVal strInformation As String, ByVal intTotal As Integer, ByVal enumMessageStrength As Common.Helper.ProcessNavigatorConstants.MessageStatus, ByVal blnEnableCancel As Boolean) Handles mEventProgressSink.ProgressBegin, mProcessObjectsEventProgressSink.ProgressBegin
        Try
            If mBeginCount < 0 Then mBeginCount = 0
            mBeginCount = mBeginCount + 1


            ' E.g. a first begin with intTotal 10 and "Exporting" shows "Exporting: Processing 1
            ' of 10". It sets the bar to run from 0 to 10 in steps of 1 and records the start time
            ' in mdatStartTime.
            If mBeginCount = 1 Then
                mintTotal = intTotal
                mlngCurrent = 0
                mstrCurrentAction = strInformation
                mdatStartTime = Now()

                'Set up progress bar
                lblCurrentAction.Text = mstrCurrentAction & ": Processing 1 of " & CStr(mintTotal)
                ' Pop up the progress indicator if it is not
                pnlProgressTop.Visible = True
                prgMainProgress.Maximum = intTotal
                prgMainProgress.Minimum = 0
                prgMainProgress.Value = 0
                prgMainProgress.Step = 1
                mEventProgressSink_ProgressDisplayMessage(strInformation, ProcessNavigatorConstants.MessageStatus.trLow)

                ' The remaining time shows "..." until a later progress update replaces it.
                lblTimeRemaining.Text = "..."

                ' The Cancel button is shown only when the caller allows cancelling, and hidden
                ' otherwise.
                btnCancel.Visible = blnEnableCancel

                ProcessNavigatorSupport.DoEvents()
            End If
        Catch ex As System.ObjectDisposedException
            Return
        End Try

    End Sub
End Class
