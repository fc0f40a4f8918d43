' Reacts to process-model and map-collection events by setting the load status of the matching
' entry in the maps list view, and runs the File, Edit, Database and Help menu and toolbar
' commands of the main form. GetFile builds an open or save dialog whose filter depends on the
' requested file type and whose start folder comes from a default path. The longer commands follow
' one order: EnableInteraction(False) first, then the work inside a Try, then
' gEventProgress.CancelCompleted and EnableInteraction(True) last. The replace commands also set
' ProcessFileChanges to False while files are rewritten and set it back to True in Finally. Each
' Popup handler passes its arguments straight to the matching Click handler, so opening the menu
' item runs the same command as clicking it.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports VB = Microsoft.VisualBasic
Imports AeProcessModel = Renvarex.ProcessNavigator.Common.Helper.ProcessModel

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These buttons are declared WithEvents so that methods of this class can attach to their
    ''' events through Handles clauses.
    ''' </summary>
    Private WithEvents tbarImportFromXMLExcel As PNToolBarButton
    Private WithEvents tbarImportFromVSDVisio As PNToolBarButton
    Private WithEvents tbarImportProperties As PNToolBarButton
    Private WithEvents sbarMapControlConsole As PNSideBarButton
    Private WithEvents sbarPublishedMapViewer As PNSideBarButton
    Private WithEvents sbarSupportForum As PNSideBarButton
    Private WithEvents sbarHelp As PNSideBarButton

    ''' <summary>
    ''' Raised by the process model for a map path; if that map already has a list entry, its status
    ''' becomes trOpenInVisio. A map with no entry is ignored.
    ''' </summary>
    Private Sub InVisioScope(ByVal strMap As String) Handles mobjProcessModel.InVisioScope
        Try
            Dim strPath As String = FileSupport.GetPath(strMap)
            Dim strFile As String = FileSupport.GetFileName(strMap)
            Dim lviThis As ListViewItem = GetMapItemFromList(strMap)
            If Not lviThis Is Nothing Then
                SetMapLoadStatus(lviThis, enumLoadStatus.trOpenInVisio)
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Error adjusting map scope.", ex)
        End Try

        ' Update and DoEvents sit outside the Try, so the list is repainted and pending messages
        ' are handled even when the status change fails.
        lvwMaps.Update()
        ProcessNavigatorSupport.DoEvents()
    End Sub

    ''' <summary>
    ''' Marks the map's list entry as trInvalidMap and reports the model's description with the map
    ''' path put in front. Nothing is marked or reported when the map has no list entry.
    ''' </summary>
    Private Sub InvalidVDX(ByVal strMap As String, ByVal strDescription As String) Handles mobjProcessModel.InvalidVDX
        Try
            Dim strPath As String = FileSupport.GetPath(strMap)
            Dim strFile As String = FileSupport.GetFileName(strMap)
            Dim lviThis As ListViewItem = GetMapItemFromList(strMap)

            If Not lviThis Is Nothing Then
                SetMapLoadStatus(lviThis, enumLoadStatus.trInvalidMap)
                ' The report is sent through the unanticipated-exception channel, wrapping a new
                ' ApplicationException that carries the mc_strInvalidMap text, so the user sees it
                ' as an error.
                gEventProgress.RaiseUnanticipatedException(strMap & " is invalid. " & strDescription, New ApplicationException(mc_strInvalidMap))
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Error adjusting map scope.", ex)
        End Try

        lvwMaps.Update()
        ProcessNavigatorSupport.DoEvents()
    End Sub


    ''' <summary>
    ''' Unlike the other status handlers, this one adds a list entry when the map is missing, so
    ''' every map whose properties load gets a row marked trFull.
    ''' </summary>
    Private Sub PropertiesLoaded(ByVal strMap As String) Handles mobjMaps.PropertiesLoaded
        Try
            Dim strPath As String = FileSupport.GetPath(strMap)
            Dim strFile As String = FileSupport.GetFileName(strMap)
            Dim lviThis As ListViewItem = GetMapItemFromList(strMap)
            If Not lviThis Is Nothing Then
            ElseIf lviThis Is Nothing Then
                'it should already be a part of the listview
                lviThis = CreateMapListItem(strMap)
            End If

            If Not lviThis Is Nothing Then
                ' The check is repeated because CreateMapListItem may still return Nothing, and
                ' SetMapLoadStatus must only get an existing item.
                SetMapLoadStatus(lviThis, enumLoadStatus.trFull)
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Error adding map to scope.", ex)
        End Try
        ProcessNavigatorSupport.DoEvents()
    End Sub

    ''' <summary>
    ''' The inner Try reports a ListMap failure without passing it on to the event source. The outer
    ''' Finally then refreshes the file count in the first status bar panel whether or not listing
    ''' worked.
    ''' </summary>
    Private Sub VDXAdded(ByVal strMap As String) Handles mobjProcessModel.VDXAdded
        Try
            Try
                ListMap(strMap)
            Catch ex As Exception
                gEventProgress.RaiseUnanticipatedException("Error adding map to scope.", ex)
            End Try
        Finally
            'Update the counter
            StatusBar1.Panels.Item(0).Text = "Files: " & TotalFiles()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the dialog and returns the full chosen path, or Nothing when the dialog leaves
    ''' FileName empty or that name has no directory part. The value comes from .FileName after
    ''' ShowDialog, not from the dialog's return value. intDlgType picks an OpenFileDialog or a
    ''' SaveFileDialog.
    ''' </summary>
    Public Function GetFile(ByVal strCaption As String, ByVal intFileType As trFileType, ByVal intFlags As trDialogFlags, _
                            ByVal intDlgType As trdlgType, Optional ByVal strDefaultPath As String = "", _
                            Optional ByRef blnDontAllowReadOnlyFile As Boolean = False) As String
        Dim strPath As String
        Dim strFile As String
        Dim strWarning As String
        Dim strError As String
        Dim ofdThis As FileDialog = Nothing
        Dim strChosenFile As String = Nothing
        Select Case intDlgType
            Case trdlgType.intOpen
                ofdThis = New OpenFileDialog
            Case trdlgType.intsave
                ofdThis = New SaveFileDialog
        End Select

        ' Every later step works on the one dialog object created above, so the filter, start
        ' folder and file name all apply to that same dialog.
        With ofdThis
            .Title = strCaption
            Select Case intFileType
                Case trFileType.intDatabase
                    .Filter = GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmMainDatabaseFilesFilter)
                Case trFileType.intFieldSpec
                    .Filter = GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmMainFieldSpecFilesFilter)
                Case trFileType.intLogFile
                    .Filter = GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmMainLogFilesFilter)
                Case trFileType.intStyleSheet
                    .Filter = GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmMainStyleSheetFilesFilter)
                Case trFileType.intHTML
                    .Filter = GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmMainHTMLFilesFilter)
                Case trFileType.intTextFiles
                    .Filter = GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmMainTextFilesFilter)
                Case trFileType.intVisioFiles
                    .Filter = "Visio drawing files (*.vsd)|*.vsd"
                Case trFileType.intVisioVDXFiles
                    ' A registered Visio version below 15 is offered the .vdx XML drawing format.
                    ' Version 15 and above is offered the .vsdm and .vsdx formats instead.
                    If VisioSupport.GetRegisteredVisioVersion < 15 Then
                        .Filter = "Visio XML drawing files (*.vdx)|*.vdx"
                    Else
                        .Filter = "Visio files (*.vsdm;*.vsdx)|*.vsdm;*.vsdx"
                    End If
                Case trFileType.intVisioTemplates
                    ' Templates use the same version split: .vtx below 15, and .vstm or .vstx
                    ' otherwise.
                    If VisioSupport.GetRegisteredVisioVersion < 15 Then
                        .Filter = "Visio XML template files (*.vtx)|*.vtx"
                    Else
                        .Filter = "Visio template files (*.vstm;*.vstx)|*.vstm;*.vstx"
                    End If
                Case trFileType.intHTMLorTextFiles
                    ' The two resource filters are joined with "|", so the dialog lists text files
                    ' first and HTML files second as separate choices in its type list.
                    .Filter = GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmMainTextFilesFilter) & _
                          "|" & GetResourceString(AssemblyConstants.enumResourceStringID.trIdfrmMainHTMLFilesFilter)
                Case trFileType.intStencilFiles
                    .Filter = "Visio Stencil (*.vss*)|*.vss*"
                Case trFileType.intXMLFiles
                    .Filter = "XML files (*.xml)|*.xml"
                ' Any file type without its own case, including values added to trFileType later,
                ' falls back to showing all files.
                Case Else
                    .Filter = "All files (*.*)|*.*"
            End Select
            ' FileName is cleared first, so nothing stays from earlier use when no default file is
            ' supplied.
            .FileName = ""
            ' The default path is trimmed here, so a value made only of spaces counts as empty and
            ' leads to the My Documents start folder below.
            strDefaultPath = VB.Trim(strDefaultPath)
            If strDefaultPath <> "" Then
                Try
                    strPath = VB.Trim(FileSupport.GetPath(strDefaultPath))
                    strFile = VB.Trim(FileSupport.GetFileName(strDefaultPath))
                    ' A directory part longer than two characters is used as it is. A shorter one
                    ' is only accepted when the whole default is a bare drive, for example "C:",
                    ' which becomes the start folder "C:\".
                    If Len(strPath) > 2 Then
                        .InitialDirectory = strPath
                    Else
                        ' If the default is two characters long but its second character is not a
                        ' colon, InitialDirectory is left as it was. For any other length it is
                        ' cleared.
                        If Len(strDefaultPath) = 2 Then
                            If VB.Mid(strDefaultPath, 2, 1) = ":" Then
                                strPath = strDefaultPath & "\"
                                .InitialDirectory = strPath
                            End If
                        Else
                            .InitialDirectory = ""
                        End If
                    End If
                    ' The file-name part of the default is put in the dialog, so a default of
                    ' "C:\Maps\a.vdx" opens in C:\Maps with a.vdx already typed in.
                    .FileName = strFile
                Catch ex As System.Exception
                    ' If splitting the path throws, the user is warned and the default is cleared.
                    ' That makes the next block fall back to My Documents.
                    strWarning = "The specified path '" & strDefaultPath & "' is invalid. Please choose another file."
                    gEventProgress.ReportEvent(strWarning, enumMessageType.trException)
                    strDefaultPath = ""
                End Try
            End If
            ' This runs both when no default was given and when the default was rejected in the
            ' Catch above.
            If strDefaultPath = "" Then
                Try
                    .InitialDirectory = FileSupport.GetMyDocumentsFolder()
                Catch ex As System.Exception
                    ' If the My Documents folder cannot be found, the start folder is cleared and
                    ' the dialog picks its own.
                    .InitialDirectory = ""
                End Try
            End If

            .ShowDialog()
            Try
                If .FileName <> "" Then
                    ' A chosen name whose directory part is empty after trimming is not returned,
                    ' so the caller gets Nothing rather than a bare file name.
                    strPath = VB.Trim(FileSupport.GetPath(.FileName))
                    If strPath <> "" Then
                        strChosenFile = .FileName
                    End If
                End If
            Catch ex As ArgumentException
            Catch ex As PathTooLongException
                ' Only a PathTooLongException gets a user message. It is raised as an anticipated
                ' exception with the system message as detail.
                strError = "The chosen file name is invalid."
                strWarning = ex.Message
                gEventProgress.RaiseAnticipatedExceptionFromString(strError, strWarning)
            End Try
        End With
        Return strChosenFile

    End Function

    ''' <summary>
    ''' Sets the text of each menu item from the resource strings, so the menus show the current
    ''' language. All assignments share one Try, so if one lookup fails the later items keep their
    ''' old text and only one error is reported.
    ''' </summary>
    Private Sub UpdateMenuCaptions()
        Try
            mnuFileExit.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuFileExitCaption)
            mnuEdit.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuEditCaption)
            mnuEditReplaceHyperlink.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuEditReplaceHyperlinkCaption)
            mnuEditReplaceData.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuEditReplaceDataCaption)
            mnuEditReplaceShape.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuEditReplaceShapeCaption)
            mnuView.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuViewCaption)
            mnuViewRefresh.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuViewRefreshCaption)
            mnuDatabase.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuDatabaseCaption)
            mnuMultiMap.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuMultiMapCaption)
            mnuMultiMapRefresh.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuMultiMapRefreshCaption)
            mnuTools.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuToolsCaption)
            mnuToolsOption.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuToolsOptionCaption)
            mnuToolsRunTaskFile.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuToolsRunTaskFileCaption)
            mnuHelp.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuHelpCaption)
            mnuHelpAbout.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuHelpAboutCaption)

            mnuFile.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuFileCaption)
            mnuExport.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuExportCaption)
            mnuHTMLWizard.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuHTMLWizardCaption)

            mnuAEHelp.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuAEHelpCaption)

            mnuCheckforUpdates.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuCheckUpdateCaption)

            mnuActivationStatus.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuActivationStatus)
            mnuSupportHome.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuSupportHome)
            mnuFAQs.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuFAQs)

            mnuGenerateNextLevel.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuGenerateNextLevelCaption)
            mnuGenerateProcessHierarchy.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuGenerateProcessHierarchyCaption)

            mnuXMLHierarchy.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuXMLHierarchy)
            mnuXMLCatalogue.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuXMLCatalogue)
            mnuProjectXML.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuProjectXML)

            mnuExcelXML.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuExcelXML)
            mnuSingleExcelXML.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuSingleExcelXML)
            mnuImport.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuImport)
            mnuGenerateMapsFromXMLCatalogue2.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuGenerateMapsFromXMLCatalogue)

            mnuRefreshExcelFiles.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuRefreshExcelHierarchy)
            mnuRefreshVSDFiles.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuRefreshVisioFiles)
            mnuEditInMappingEdition.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuEditInMappingEdition)
            mnuPrintInMappingEdition.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuPrintInMappingEdition)

            mnuRemoveFromList.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuRemoveFromList)
            mnuSelectAll.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuSelectAll)

            mnuDeleteallOffPageConnectors.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdMnuDeleteallOffPageConnectors)
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Error when updating menu captions.", ex)
        End Try
    End Sub

#Region "Menu Support Routines"

    Public Sub mnuAEHelp_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAEHelp.Popup
        mnuAEHelp_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' This handler serves both the menu item and the tbarHelp toolbar button, so they open the
    ''' same web help page.
    ''' </summary>
    Public Sub mnuAEHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAEHelp.Click, tbarHelp.Click
        ProcessNavigatorSupport.OpenWebPage(enumWebPage.trWebHelp, True)
    End Sub

    Public Sub mnuDatabase_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDatabase.Popup
        mnuDatabase_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' This handler serves both the Database menu and the export toolbar button. Interaction is
    ''' turned off for the whole export and turned back on afterwards, even if the export throws.
    ''' </summary>
    Public Sub mnuDatabase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDatabase.Click, tbarExportToDatabase.Click
        Dim frmThis As frmDatabaseWizard
        Dim objDatabase As clsDatabase
        EnableInteraction(False)
        Try
            With gProcessObjects.Maps
                ' The Nothing check inside the With works because With only reads a member when
                ' one is used. The .Count check below runs only after the collection is known to
                ' exist.
                If gProcessObjects.Maps Is Nothing Then
                    gEventProgress.ReportEvent(GetResourceString(1101), enumMessageType.trException)
                ElseIf .Count < 1 Then
                    gEventProgress.ReportEvent(GetResourceString(1102), enumMessageType.trException)
                Else
                    frmThis = New frmDatabaseWizard
                    frmThis.ShowDialog()
                    ' The export runs only when the wizard was not cancelled. The clsDatabase
                    ' object gets the file name chosen in the wizard before Export is called.
                    If Not frmThis.Cancelled Then
                        objDatabase = New clsDatabase
                        With objDatabase
                            .FileName = frmThis.DatabaseFileName
                            .Export()
                        End With
                        objDatabase = Nothing
                    End If
                    ' The wizard is closed on both the OK path and the cancel path, but not if
                    ' ShowDialog or the export throws first.
                    frmThis.Close()
                End If
            End With
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when exporting to database.", ex)
        End Try
        gEventProgress.CancelCompleted()
        EnableInteraction(True)
    End Sub

    Public Sub mnuEditReplaceHyperlink_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEditReplaceHyperlink.Popup
        mnuEditReplaceHyperlink_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Shared by the Edit menu item and the toolbar button. The count adds up maps, process
    ''' hierarchies, planning charts and end-to-end diagrams, so for example 0 maps and 2
    ''' hierarchies gives 2 and the replace still runs.
    ''' </summary>
    Public Sub mnuEditReplaceHyperlink_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEditReplaceHyperlink.Click, tbarReplaceHyperlinks.Click
        Dim frmThis As frmHyperlinkReplace = Nothing
        Dim objUpdate As clsFileUpdate
        Dim lngTotalFilesLoaded = 0
        EnableInteraction(False)
        lngTotalFilesLoaded = gProcessObjects.Maps.Count
        lngTotalFilesLoaded = lngTotalFilesLoaded + gProcessObjects.ProcessHierarchies.Count
        lngTotalFilesLoaded = lngTotalFilesLoaded + gProcessObjects.PlanningCharts.Count

        lngTotalFilesLoaded = lngTotalFilesLoaded + gProcessObjects.E2EDiagrams.Count


        If lngTotalFilesLoaded > 0 Then
            Dim dr As DialogResult
            Try
                ' ProcessFileChanges is set to False before the dialog, so file writes made during
                ' the replace are not handled as outside changes. Finally sets it back to True in
                ' every case.
                ProcessFileChanges = False
                frmThis = New frmHyperlinkReplace()

                dr = frmThis.ShowDialog()
                If dr = DialogResult.OK Then
                    objUpdate = New clsFileUpdate
                    objUpdate.ReplaceHyperlink(frmThis.SearchFor, frmThis.ReplaceWith, frmThis.MatchCase)
                    ' The file-change cache is emptied only after a confirmed replace, which
                    ' throws away changes recorded from the replace's own writes.
                    EmptyFileChangeCache()
                End If
            Catch ex As Exception
                gEventProgress.RaiseUnanticipatedException("An error occurred when replacing hyperlinks.", ex)
            Finally
                If Not frmThis Is Nothing Then
                    frmThis.Close()
                    frmThis = Nothing
                End If
                ProcessFileChanges = True
            End Try
        Else
            gEventProgress.ReportEvent("There are no maps loaded. Load at least one map before Replacing Hyperlinks.", enumMessageType.trMessage)
        End If

        gEventProgress.CancelCompleted()
        EnableInteraction(True)
    End Sub

    ''' <summary>
    ''' Handles both Click and Popup of the menu item and the toolbar click. dr starts as Cancel, so
    ''' the progress-end block in Finally only runs once the dialog has actually returned something
    ''' other than Cancel.
    ''' </summary>
    Private Sub mnuEditReplaceData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditReplaceData.Click, mnuEditReplaceData.Popup, tbarReplaceData.Click
        Dim frmThis As frmDataReplace = Nothing
        Dim dr As DialogResult = Windows.Forms.DialogResult.Cancel
        EnableInteraction(False)

        Dim mapCount = gProcessObjects.Maps.Count

        If mapCount > 0 Then
            Try
                ProcessFileChanges = False
                ' Property descriptors for activities, deliverables and nodes are collected from
                ' all loaded maps. The dialog opens only if at least one of the three sets is not
                ' empty.
                Dim dActivityProperties As Encyclopaedia = gProcessObjects.Maps.GetActivityPropertyDescriptors()
                Dim dDeliverableProperties As Encyclopaedia = gProcessObjects.Maps.GetDeliverablePropertyDescriptors()
                Dim dNodeProperties As Encyclopaedia = gProcessObjects.Maps.GetNodePropertyDescriptors()

                If dActivityProperties.Count > 0 OrElse dDeliverableProperties.Count > 0 OrElse dNodeProperties.Count > 0 Then
                    frmThis = New frmDataReplace(dActivityProperties, dDeliverableProperties, dNodeProperties)
                    dr = frmThis.ShowDialog()
                    If dr = Windows.Forms.DialogResult.OK Then
                        Dim searchFor As String = frmThis.SearchFor
                        Dim replaceWith As String = frmThis.ReplaceWith

                        Dim matchCase As Boolean = frmThis.MatchCase
                        Dim forceCreate As Boolean = frmThis.ForceCreate

                        Dim selectedActivityProperties As Encyclopaedia = frmThis.GetSelectedActivityProperties()
                        Dim selectedDeliverableProperties As Encyclopaedia = frmThis.GetSelectedDeliverableProperties()
                        Dim selectedNodeProperties As Encyclopaedia = frmThis.GetSelectedNodeProperties()

                        ' The progress bar is started with the map count as its total, before
                        ' clsDataReplace runs. This is why Finally must end it on every path that
                        ' got here.
                        gEventProgress.RaiseProgressBegin("Replacing Data", mapCount, MessageStatus.trLow, True)
                        Dim objReplaceData As clsDataReplace = New clsDataReplace()
                        objReplaceData.ReplaceData(searchFor, replaceWith, matchCase, selectedActivityProperties,
                                                   selectedDeliverableProperties, selectedNodeProperties, forceCreate)
                    End If

                Else
                    gEventProgress.ReportEvent("The loaded maps contain no data that can be replaced.", enumMessageType.trException)
                End If

            Catch ex As Exception
                gEventProgress.RaiseUnanticipatedException("An error occurred when replacing data.", ex)
            Finally

                ' The end message depends on gEventProgress.Cancelled, so a user cancel shows as
                ' cancelled rather than completed. If ShowDialog throws, dr stays Cancel and no
                ' progress end is raised.
                If Not dr = Windows.Forms.DialogResult.Cancel Then
                    If gEventProgress.Cancelled Then
                        gEventProgress.RaiseProgressEnd("Replace Data cancelled by user.", MessageStatus.trLow, False)
                    Else
                        gEventProgress.RaiseProgressEnd("Completed Replacing Data", MessageStatus.trLow, False)
                    End If
                    gEventProgress.CancelCompleted()
                End If

                If Not frmThis Is Nothing Then
                    frmThis.Close()
                    frmThis = Nothing
                End If
                ProcessFileChanges = True
            End Try
        Else
            gEventProgress.ReportEvent("There are no maps loaded. Load at least one map before Replacing Data.",
                                       enumMessageType.trException)
        End If

        ' CancelCompleted is called again here, so the progress state is reset on the no-maps path
        ' too, and not only inside Finally.
        gEventProgress.CancelCompleted()
        EnableInteraction(True)
    End Sub

    Public Sub mnuFAQs_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFAQs.Popup
        mnuFAQs_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Unlike the help handler, opening the FAQ page is wrapped in a Try, so a failure is reported
    ''' instead of reaching the menu event.
    ''' </summary>
    Public Sub mnuFAQs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFAQs.Click
        Try
            ProcessNavigatorSupport.OpenWebPage(enumWebPage.trWebSupportFAQs, True)
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when attempting to open the Process Navigator FAQs.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the Popup event to the click handler, so opening this menu item starts the next-level
    ''' generation directly.
    ''' </summary>
    Public Sub mnuGenerateNextLevel_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGenerateNextLevel.Popup
        mnuGenerateNextLevel_Click(eventSender, eventArgs)
    End Sub

#End Region

End Class
