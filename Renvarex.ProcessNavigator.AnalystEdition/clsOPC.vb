' Rebuilds or removes off-page connector links across every loaded map file. It works from the
' shared gProcessObjects.Maps collection and reports through gEventProgress. RefreshOpcLinks and
' DeleteAllOpcLinks open each map file read-write through a VisioFileInterface, add connector
' actions to a LoadTimeProcessingInterface, then save and dispose the file. RefreshOpcLinks2
' instead asks each deliverable to update its connectors and then has each map save its load time
' actions. All three public methods turn off gfrmMainMDI.ProcessFileChanges outside
' non-interactive run mode and run inside a clsRollback session that is restored when the user
' cancels; the two refresh methods also record already reported file paths in an Encyclopaedia so
' later steps skip those files.
Imports System.IO
Imports Renvarex.DataAccess
Imports Renvarex.Infrastructure
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Public Class clsOpc
    Private Const c_mstrModuleName = "Class: OPC "
    Private Const c_mstrModuleToLog = "OPC"

    ''' <summary>
    ''' Map collection for the running operation. Each public method reassigns it from
    ''' gProcessObjects.Maps at its start, and RefreshOpcLinks2 also clears its matched-page cache
    ''' through it when finishing.
    ''' </summary>
    Dim mobjMaps As Maps

    Public Sub New()
        gEventProgress = gEventProgress
    End Sub

    ''' <summary>
    ''' Works one map file at a time: it opens the file, adds a clear-connectors action, then adds
    ''' one connector for every matched deliverable pair that touches that file, and saves. Progress
    ''' is incremented only for files that were opened, so the count reaches mobjMaps.Count only
    ''' when no file is skipped.
    ''' </summary>
    Public Sub RefreshOpcLinks()
        ' ------------------------------------------------------------------
        ' This method refreshes OPC links that already exist. It creates new
        ' OPC links for maps that already link to other deliverables.
        ' ------------------------------------------------------------------
        Const strProcName As String = "RefreshOpcLinks"
        Dim l As Integer
        Dim objOutVisio As VisioFileInterface.VisioFileInterface = Nothing
        Dim objOutProcessor As VisioFileInterface.LoadTimeProcessingInterface = Nothing
        Dim colSourceKey As New Collection
        Dim objCurrentMatchedDelPair As MatchedDeliverablePair
        Dim objOutMap As Map
        Dim objCurrentDeliverable As Deliverable
        Dim objMatchedDeliverable As Deliverable
        Dim blnSkipFile As Boolean
        Dim strMessage As String
        Dim intMatchedDeliverablePair As Integer
        Dim objSolutionUtility As New Encyclopaedia
        Dim strResult As String
        Dim StrExceptionMessage As String
        Dim objLockedFile As MatchedDeliverablePairsLockedFile
        ' Created at declaration, so the Finally block calls TerminateRollbackSession even on the
        ' no-maps paths where InitiateRollbackSession never ran.
        Dim objRollback As New clsRollback

        Try
            ' Turns off main-form file-change processing while maps are rewritten, except in
            ' non-interactive mode, where gfrmMainMDI is not touched. It is turned back on after
            ' End Try, which is always reached because the outer Catch takes every Exception.
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = False

            mobjMaps = gProcessObjects.Maps

            ' Both empty cases only report an exception event. The Finally block still raises
            ' progress end and terminates the rollback session.
            If mobjMaps Is Nothing Then
                Call gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trMapsNotAvailable), ProcessNavigatorConstants.enumMessageType.trException)
            ElseIf mobjMaps.Count = 0 Then
                Call gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trNoMapsLoaded), ProcessNavigatorConstants.enumMessageType.trException)
            Else
                ' Replaces the empty Collection created above. Each item is a
                ' MatchedDeliverablePair, and the collection may be Nothing or empty, which the
                ' pair loop allows for.
                colSourceKey = mobjMaps.MatchedDeliverablePairs
                ' Files that could not be read while the pairs were gathered are reported once
                ' here. Each is added to objSolutionUtility, keyed and valued by its full path, so
                ' the map loop skips it without a second alert.
                For Each objLockedFile In gProcessObjects.Maps.MatchedDeliverablePairsLockedFiles
                    ProcessLockedFileException(gProcessObjects.Maps.Item(objLockedFile.FullPathAndFileName), AssemblyConstants.enumAEFunctionality.trReports, objLockedFile.IOException)
                    objSolutionUtility.Add(objLockedFile.FullPathAndFileName, objLockedFile.FullPathAndFileName)
                Next
                ' The progress total is one step per map.
                gEventProgress.RaiseProgressBegin("Refreshing Off-page Connectors", mobjMaps.Count, ProcessNavigatorConstants.MessageStatus.trMedium, True)
                objRollback.InitiateRollbackSession("Refresh Off-page Connectors")

                If mobjMaps.Count > 0 Then
                    ' Maps is indexed from 1 and walked from the last item down. With 3 maps the
                    ' order is 3, 2, 1.
                    For l = mobjMaps.Count To 1 Step -1
                        ' A cancel does not leave the loop. The remaining iterations just do
                        ' nothing.
                        If Not gEventProgress.Cancelled Then
                            objOutMap = mobjMaps.Item(l)

                            blnSkipFile = False

                            ' Skip alert if the file has already been reported.
                            If objSolutionUtility.Contains(objOutMap.FullPathAndFileName) Then
                                blnSkipFile = True
                            End If

                            If Not blnSkipFile Then
                                Try
                                    ' An IOException from opening the file is reported and the
                                    ' file is skipped. Such a file is not added to
                                    ' objSolutionUtility and gets no progress increment.
                                    objOutVisio = VisioFileInterface.VisioFileInterface.GetVisioFileInterface(objOutMap.FullPathAndFileName, FileAccess.ReadWrite, False)
                                    objOutProcessor = New VisioFileInterface.LoadTimeProcessingInterface(objOutVisio)
                                Catch eioEx As System.IO.IOException
                                    blnSkipFile = True
                                    ProcessLockedFileException(objOutMap, AssemblyConstants.enumAEFunctionality.trRefreshOffPageConnectors, eioEx)
                                End Try
                            End If

                            If Not blnSkipFile Then
                                Try
                                    ' Remove new OPC links from all the maps.
                                    Call AddClearOffPageConnectors(objOutProcessor)

                                    ' The clear action is added before any connector, so
                                    ' connectors re-added below come after the removal in the same
                                    ' save. A map with no matched pairs is still opened, cleared
                                    ' and saved.
                                    If Not colSourceKey Is Nothing AndAlso colSourceKey.Count > 0 Then
                                        ' Every pair is checked against every map. Example: pair 7
                                        ' has its input deliverable on page P1 of A and its output
                                        ' on page Q2 of B. Processing A adds a trOutput connector
                                        ' labelled "7" that links to B, page Q2, with the input's
                                        ' UniqueID. Processing B adds a trInput connector labelled
                                        ' "7" that links back to A, page P1, with the output's
                                        ' UniqueID.
                                        For Each objCurrentMatchedDelPair In colSourceKey
                                            If Not gEventProgress.Cancelled Then
                                                objCurrentDeliverable = objCurrentMatchedDelPair.InputDeliverable
                                                objMatchedDeliverable = objCurrentMatchedDelPair.OutputDeliverable
                                                intMatchedDeliverablePair = objCurrentMatchedDelPair.Number

                                                ' Each side has its own Try, so a failure on the
                                                ' input side is reported and the output side is
                                                ' still attempted. A pair whose two deliverables are
                                                ' both in this file gets two connectors in one pass.
                                                Try
                                                    If objCurrentDeliverable.ParentMap.FullPathAndFileName = objOutMap.FullPathAndFileName Then
                                                        Call AddOldOffPageConnector(objOutProcessor, objOutMap.FullPathAndFileName, Deliverable.trConnectedStatus.trOutput, intMatchedDeliverablePair.ToString(), objMatchedDeliverable.ParentMap.FullPathAndFileName, objMatchedDeliverable.MapPage.Name, objCurrentDeliverable.UniqueID)
                                                        gEventProgress.RaiseDisplayProgressMessage("Added input connector to " & objCurrentDeliverable.Name & " in " & objCurrentDeliverable.ParentMap.FullPathAndFileName _
                                                                   & " in page " & objCurrentDeliverable.MapPage.Name, ProcessNavigatorConstants.MessageStatus.trMedium)
                                                    End If
                                                Catch ex As Exception
                                                    gEventProgress.RaiseUnanticipatedException("Could not add off page connectors for the deliverable " & objCurrentDeliverable.Name, ex)
                                                End Try

                                                Try
                                                    If objMatchedDeliverable.ParentMap.FullPathAndFileName = objOutMap.FullPathAndFileName Then
                                                        Call AddOldOffPageConnector(objOutProcessor, objOutMap.FullPathAndFileName, Deliverable.trConnectedStatus.trInput, intMatchedDeliverablePair.ToString(), objCurrentDeliverable.ParentMap.FullPathAndFileName, _
                                                            objCurrentDeliverable.MapPage.Name, objMatchedDeliverable.UniqueID)
                                                        gEventProgress.RaiseDisplayProgressMessage("Added output connector to " & objMatchedDeliverable.Name & " in " & objMatchedDeliverable.ParentMap.FullPathAndFileName _
                                                                   & " in page " & objMatchedDeliverable.MapPage.Name, ProcessNavigatorConstants.MessageStatus.trMedium)
                                                    End If
                                                Catch ex As Exception
                                                    gEventProgress.RaiseUnanticipatedException("Could not add off page connectors for the deliverable " & objMatchedDeliverable.Name, ex)
                                                End Try
                                            End If
                                        Next objCurrentMatchedDelPair
                                    End If
                                Catch ex As Exception
                                    ' Failures outside the per-pair handlers, including one from
                                    ' adding the clear action, are reported here. The Finally
                                    ' still saves whatever was added.
                                    gEventProgress.RaiseUnanticipatedException("Could not refresh connectors for the file """ & objOutMap.FullPathAndFileName & """.", ex)
                                Finally
                                    ' Save runs even after a failure above. Only
                                    ' UnauthorizedAccessException is handled here. Any other
                                    ' exception from Save still disposes the file, but it skips
                                    ' the progress increment and reaches the outer Catch, which
                                    ' ends processing of the remaining maps.
                                    Try
                                        ' Save the map changes.
                                        objOutProcessor.Save(objOutVisio)
                                        ' strResult feeds the progress increment below. On
                                        ' UnauthorizedAccessException it is replaced with failure
                                        ' text, and the anticipated-exception report carries the
                                        ' system message together with the explanation.
                                        strResult = "Saved changes to " & objOutMap.FullPathAndFileName

                                    Catch ex As UnauthorizedAccessException
                                        StrExceptionMessage = ex.Message
                                        strMessage = "Off-Page Connectors could not be refreshed for this file, as changes could not be saved."

                                        gEventProgress.RaiseAnticipatedExceptionFromString(StrExceptionMessage, strMessage)
                                        strResult = "Could not save changes to " & objOutMap.FullPathAndFileName
                                    Finally
                                        ' Disposal happens whether or not the save succeeded, so
                                        ' the file is released before the next map is opened.
                                        objOutVisio.Dispose()
                                        objOutVisio = Nothing
                                    End Try
                                    gEventProgress.RaiseProgressIncrement(strResult, ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
                                End Try
                            End If
                        End If
                    Next l
                End If
            End If
        Catch ex As Exception
            ' Takes every exception, so the flag restore after End Try still runs.
            gEventProgress.RaiseUnanticipatedException("Could not refresh off page connectors.", ex)
        Finally
            ' On cancel the rollback session is restored. Otherwise it is only terminated, which
            ' keeps the saved changes. CancelCompleted runs in both cases.
            If gEventProgress.Cancelled Then
                gEventProgress.RaiseProgressEnd("Refresh Off-Page Connectors cancelled by user.", ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
                objRollback.RestoreRollback()
            Else
                gEventProgress.RaiseProgressEnd("Completed Refreshing Off-page Connectors", ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
            End If
            gEventProgress.CancelCompleted()
            objRollback.TerminateRollbackSession()
        End Try

        ' Restores file-change processing in the same run modes where it was turned off.
        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = True

    End Sub

    ''' <summary>
    ''' Works in two passes over the maps. The first calls UpdateOPCs on every deliverable of every
    ''' page, and the second asks each map to save its load time actions. A file that throws
    ''' IOException in the first pass is recorded, so the second pass does not save it.
    ''' </summary>
    Public Sub RefreshOpcLinks2()
        ' ------------------------------------------------------------------
        ' This method uses load time actions to refresh OPC links that already exist. 
        ' It adds load time actions to all files and preserves existing load time 
        ' actions in the file.
        ' ------------------------------------------------------------------

        Const strProcName As String = "RefreshOpcLinks2"
        Dim l As Integer
        Dim m As Integer
        Dim p As Integer
        Dim o As Integer
        Dim objOutMap As Map
        Dim objCurrentDeliverable As Deliverable
        Dim objCurrentMapPage As MapPage
        Dim blnSkipFile As Boolean
        Dim strMessage As String
        Dim objSolutionUtility As New Encyclopaedia
        Dim StrExceptionMessage As String
        Dim objLockedFile As MatchedDeliverablePairsLockedFile
        ' Created only once maps exist, hence the Nothing checks in the Finally block.
        Dim objRollback As clsRollback

        Try
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = False
            mobjMaps = gProcessObjects.Maps

            If mobjMaps Is Nothing Then
                Call gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trMapsNotAvailable), ProcessNavigatorConstants.enumMessageType.trException)
            ElseIf mobjMaps.Count = 0 Then
                Call gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trNoMapsLoaded), ProcessNavigatorConstants.enumMessageType.trException)
            ElseIf mobjMaps.Count > 0 Then
                objRollback = New clsRollback
                objRollback.InitiateRollbackSession("Refresh Off-page Connectors")

                ' Progress is incremented only in the second pass, once per map including skipped
                ' ones. The count therefore reaches mobjMaps.Count unless the run is cancelled.
                gEventProgress.RaiseProgressBegin("Adding Refresh Off-page Connectors Load Time Actions where needed", mobjMaps.Count, ProcessNavigatorConstants.MessageStatus.trMedium, True)
                ' We need to populate the cache for matched deliverable pairs so that the 
                ' the function Deliverable.UpdateOPCs can process quickly.
                mobjMaps.MatchedMapPagesByDelTypeCache.Generate()

                ' The locked-file list read here belongs to the cache that Generate has just
                ' filled, so Generate must run first. Each locked file is reported and recorded,
                ' so both passes skip it.
                For Each objLockedFile In gProcessObjects.Maps.MatchedMapPagesByDelTypeCache.MatchedDeliverablePairsLockedFiles
                    ProcessLockedFileException(gProcessObjects.Maps.Item(objLockedFile.FullPathAndFileName), AssemblyConstants.enumAEFunctionality.trReports, objLockedFile.IOException)
                    objSolutionUtility.Add(objLockedFile.FullPathAndFileName, objLockedFile.FullPathAndFileName)
                Next

                ' First pass. Exit For on cancel leaves the remaining maps unvisited, unlike
                ' RefreshOpcLinks, which keeps iterating.
                For l = mobjMaps.Count To 1 Step -1
                    If gEventProgress.Cancelled Then Exit For
                    objOutMap = mobjMaps.Item(l)

                    blnSkipFile = False

                    ' Skip alert if the file has already been reported.
                    If objSolutionUtility.Contains(objOutMap.FullPathAndFileName) Then blnSkipFile = True
                    ' A skipped file never enters its pages, because the check at the top of each
                    ' nested loop exits at once.
                    For m = 1 To objOutMap.MapPages.Count
                        If gEventProgress.Cancelled Or blnSkipFile Then Exit For
                        objCurrentMapPage = objOutMap.MapPages.Item(m)
                        For p = 1 To objCurrentMapPage.Deliverables.Count
                            If gEventProgress.Cancelled Or blnSkipFile Then Exit For
                            objCurrentDeliverable = objCurrentMapPage.Deliverables.Item(p)
                            ' An IOException from any deliverable stops work on the rest of that
                            ' file. The flag makes the deliverable and page loops exit at their
                            ' next check, and the path is added to objSolutionUtility so the
                            ' second pass skips the file too. Any other exception reaches the
                            ' outer Catch and ends both passes.
                            Try
                                objCurrentDeliverable.UpdateOPCs()
                            Catch eioEx As System.IO.IOException
                                blnSkipFile = True
                                ProcessLockedFileException(gProcessObjects.Maps.Item(objOutMap.FullPathAndFileName), AssemblyConstants.enumAEFunctionality.trReports, eioEx)

                                objSolutionUtility.Add(objOutMap.FullPathAndFileName, objOutMap.FullPathAndFileName)
                            End Try
                        Next p
                    Next m
                Next l

                ' Add load time actions to change the addconnector and remove OPC connectors
                For o = mobjMaps.Count To 1 Step -1
                    ' The second pass also runs from the last map down, and stops at once on
                    ' cancel.
                    If gEventProgress.Cancelled Then Exit For
                    objOutMap = mobjMaps.Item(o)

                    Dim strResult As String = objOutMap.FullPathAndFileName
                    blnSkipFile = False
                    ' Defaults to the failure text. That text is what gets reported for a skipped
                    ' file, for an IOException, or for a return value outside the three cases
                    ' below.
                    strMessage = "Could not save changes to " & strResult

                    ' Skip alert if the file has already been reported.
                    If objSolutionUtility.Contains(objOutMap.FullPathAndFileName) Then blnSkipFile = True

                    If Not blnSkipFile Then
                        Try
                            ' SaveLoadTimeActions reports its outcome through its return value.
                            ' Example: a map with no recorded actions returns trNoLoadTimeActions
                            ' and logs "No changes required to" followed by its path.
                            Select Case objOutMap.SaveLoadTimeActions()
                                Case ProcessNavigatorConstants.enumSaveLoadTimeActionsReturnValue.trLoadTimeActionsSaved : strMessage = "Saved changes to " & strResult
                                Case ProcessNavigatorConstants.enumSaveLoadTimeActionsReturnValue.trNoLoadTimeActions : strMessage = "No changes required to " & strResult
                                Case ProcessNavigatorConstants.enumSaveLoadTimeActionsReturnValue.trErrorSavingLoadTimeActions : strMessage = "Could not save changes to " & strResult
                            End Select
                        Catch eioEx As System.IO.IOException
                            blnSkipFile = True
                            ProcessLockedFileException(objOutMap, AssemblyConstants.enumAEFunctionality.trRefreshOffPageConnectors, eioEx)
                        End Try
                    End If
                    ' Runs for every map in this pass, skipped or not, and puts a leading space
                    ' before the message.
                    gEventProgress.RaiseProgressIncrement(" " & strMessage, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                Next o
            End If

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Could not refresh off page connectors.", ex)
        Finally
            ' The cache built by Generate is cleared whether the run finished, failed or was
            ' cancelled, so it does not outlast this call.
            If mobjMaps IsNot Nothing Then mobjMaps.MatchedMapPagesByDelTypeCache.Clear()
            If gEventProgress.Cancelled Then
                gEventProgress.RaiseProgressEnd("Refresh Off-Page Connectors cancelled by user.", ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
                If Not objRollback Is Nothing Then objRollback.RestoreRollback()
            Else
                gEventProgress.RaiseProgressEnd("Completed Refreshing Off-page Connectors", ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
            End If
            gEventProgress.CancelCompleted()
            If Not objRollback Is Nothing Then objRollback.TerminateRollbackSession()
        End Try

        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = True

    End Sub

    ''' <summary>
    ''' Handles files the same way as RefreshOpcLinks, but only the clear action is added, so each
    ''' file that opens is saved with its connectors cleared and none re-added.
    ''' </summary>
    Public Sub DeleteAllOpcLinks()
        ' ------------------------------------------------------------------
        ' Deletes all OPC links for all maps.
        ' ------------------------------------------------------------------
        Const strProcName As String = "DeleteAllOpcLinks"
        Dim l As Integer
        Dim objOutMap As Map
        Dim objOutVisio As VisioFileInterface.VisioFileInterface = Nothing
        Dim objOutProcessor As VisioFileInterface.LoadTimeProcessingInterface = Nothing
        Dim blnSkipFile As Boolean
        Dim strMessage As String
        Dim objSolutionUtility As New Encyclopaedia
        Dim strResult As String
        Dim StrExceptionMessage As String
        Dim objRollback As clsRollback

        Try
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = False
            mobjMaps = gProcessObjects.Maps

            If mobjMaps Is Nothing Then
                Call gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trMapsNotAvailable), ProcessNavigatorConstants.enumMessageType.trException)
            ElseIf mobjMaps.Count = 0 Then
                Call gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trNoMapsLoaded), ProcessNavigatorConstants.enumMessageType.trException)
            Else
                ' Progress begins before the rollback session is created. A file that fails to
                ' open gets no increment.
                gEventProgress.RaiseProgressBegin("Deleting Off-page Connectors", mobjMaps.Count, ProcessNavigatorConstants.MessageStatus.trMedium, True)

                If mobjMaps.Count > 0 Then
                    objRollback = New clsRollback
                    objRollback.InitiateRollbackSession("Delete Off-Page Connectors")

                    ' Walks the maps from the last index down. A cancel makes the remaining
                    ' iterations do nothing instead of leaving the loop.
                    For l = mobjMaps.Count To 1 Step -1
                        If Not gEventProgress.Cancelled Then
                            objOutMap = mobjMaps.Item(l)

                            blnSkipFile = False

                            ' Skip alert if the file has already been reported.
                            If objSolutionUtility.Contains(objOutMap.FullPathAndFileName) Then
                                blnSkipFile = True
                            End If

                            If Not blnSkipFile Then
                                Try
                                    objOutVisio = VisioFileInterface.VisioFileInterface.GetVisioFileInterface(objOutMap.FullPathAndFileName, FileAccess.ReadWrite, False)
                                    objOutProcessor = New VisioFileInterface.LoadTimeProcessingInterface(objOutVisio)
                                Catch eioEx As System.IO.IOException
                                    blnSkipFile = True
                                    ProcessLockedFileException(objOutMap, AssemblyConstants.enumAEFunctionality.trRefreshOffPageConnectors, eioEx)
                                End Try
                            End If

                            If Not blnSkipFile Then
                                Try
                                    ' Remove new OPC links from all the maps.
                                    Call AddClearOffPageConnectors(objOutProcessor)
                                Catch ex As Exception
                                    gEventProgress.RaiseUnanticipatedException("Could not delete connectors for the file """ & objOutMap.FullPathAndFileName & """.", ex)
                                Finally
                                    Try
                                        ' Save the map changes.
                                        objOutProcessor.Save(objOutVisio)
                                        strResult = "Saved changes to " & objOutMap.FullPathAndFileName

                                    Catch ex As UnauthorizedAccessException
                                        StrExceptionMessage = ex.Message
                                        strMessage = "Off-Page Connectors could not be deleted for this file, as changes could not be saved."

                                        gEventProgress.RaiseAnticipatedExceptionFromString(StrExceptionMessage, strMessage)
                                        strResult = "Could not save changes to " & objOutMap.FullPathAndFileName
                                    Finally
                                        ' The processor reference is dropped and the file disposed
                                        ' after every attempt, so each map holds its file open
                                        ' only during its own iteration.
                                        objOutProcessor = Nothing
                                        objOutVisio.Dispose()
                                        objOutVisio = Nothing
                                    End Try
                                    gEventProgress.RaiseProgressIncrement(strResult, ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
                                End Try
                            End If
                        End If
                    Next l
                End If

            End If

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Could not delete off page connectors.", ex)
        Finally
            If gEventProgress.Cancelled Then
                gEventProgress.RaiseProgressEnd("Delete Off-Page Connectors cancelled by user.", ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
                ' The rollback object exists only if the map loop was reached. The no-maps paths
                ' just end progress.
                If Not objRollback Is Nothing Then objRollback.RestoreRollback()
            Else
                gEventProgress.RaiseProgressEnd("Completed Deleting Off-page Connectors", ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
            End If
            gEventProgress.CancelCompleted()
            If Not objRollback Is Nothing Then objRollback.TerminateRollbackSession()
        End Try

        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = True

    End Sub

    ''' <summary>
    ''' Turns the target file path into a path relative to sourceFile before passing it on, so the
    ''' stored hyperlink is relative. Callers pass the target page name as strHyperlinkSubAddress
    ''' and the matched pair number as text in strLabel.
    ''' </summary>
    Private Sub AddOldOffPageConnector(ByVal loadTimeProcessingInterface As VisioFileInterface.LoadTimeProcessingInterface, ByVal sourceFile As String, ByVal intType As Deliverable.trConnectedStatus, ByVal strLabel As String _
                , ByVal strHyperlinkAddress As String, ByVal strHyperlinkSubAddress As String _
                , ByVal strUniqueID As String)

        Dim strAddress As String = FileSupport.GetRelativePath(sourceFile, strHyperlinkAddress, Nothing)
        loadTimeProcessingInterface.AddOldOffPageConnector(intType, strLabel, strAddress, strHyperlinkSubAddress, strUniqueID)

    End Sub

    ''' <summary>
    ''' Adds the clear-connectors action to the given processor. RefreshOpcLinks and
    ''' DeleteAllOpcLinks both call it right after opening a file, before anything else is added.
    ''' </summary>
    Private Sub AddClearOffPageConnectors(ByVal loadTimeProcessingInterface As VisioFileInterface.LoadTimeProcessingInterface)
        loadTimeProcessingInterface.AddClearOffPageConnectors()
    End Sub

End Class
