' Keeps the Multi-Map list view and the loaded process objects in step with files and lock files
' that change on disk under the Multi-Map root. Map events for supported drawing files go through
' RespondToChangedEvent, which reloads a file only when it is already loaded and otherwise just
' refreshes its list row. While mblnSafeToProcessFileChanges is False, change, lock-file and error
' events are not acted on but queued. Later change events for the same path and change type
' replace earlier ones in that queue. Deletions collect in m_FileDeleteCache for the timFileDelete
' timer, and the Refresh methods reconcile each process object collection against the list by
' path.
#Region "Imports"

Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Forms
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.ProcessNavigator.Common
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.AnalystEdition.mdlMain
Imports System.ComponentModel
Imports System.IO

#End Region

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region '   Declarations

#Region "File System Watcher Event Processing"

    ''' <summary>
    ''' Handles map watcher events. The name is uppercased before the Like test, so
    ''' mstrWatcherFilter has to be written as an uppercase pattern for any file to pass.
    ''' </summary>
    Private Sub OnChanged(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Dim blnCleanupRequired As Boolean = False
        Dim strExtension As String
        Dim blnVisioDoc As Boolean
        Dim strFilename As String
        Try
            If Not e.Name.ToUpper Like mstrWatcherFilter Then Exit Sub
            If mblnSafeToProcessFileChanges Then
                Select Case e.ChangeType
                    Case WatcherChangeTypes.Changed
                        ' inotify (Mono) raises Changed for every write of a save, where Windows raises one
                        ' or two: a map is reloaded once for each new last-write time.
                        Static strLastChange As String
                        ' The key joins the path with the file's last-write ticks, so a second
                        ' event for the same save builds the same key and is skipped. Only one key
                        ' is remembered for the form instance, so events that alternate between
                        ' two files reload each of them every time.
                        Dim strChange As String = e.FullPath & File.GetLastWriteTimeUtc(e.FullPath).Ticks
                        If strLastChange <> strChange Then
                            strLastChange = strChange
                            RespondToChangedEvent(e.FullPath)
                        End If
                    Case WatcherChangeTypes.Created
                        ' A file has been Copied or written to the Multi-Map Root folder. If it is a supported file type, add its details in 
                        ' the Multi-Map.
                        If gfrmMainMDI.GetMapItemFromList(e.FullPath) Is Nothing Then   'if it's not already in the list view
                            ' On Created, only a file whose extension matches the registered
                            ' drawing extension for the template is added; any other new file is
                            ' ignored.
                            If FileSupport.GetExtension(e.FullPath).ToLower = VisioSupport.GetRegisteredVisioDocExtension(False, ProcessNavigatorSupport.TemplateFileName).ToLower Then
                                ' If this is being used to create the MMAP, need to change this check
                                If Not e.FullPath.Contains("'s conflicted copy ") Then
                                    ' The row is appended to the list, and the message tells the
                                    ' user it went to the bottom.
                                    gfrmMainMDI.CreateMapListItem(e.FullPath)
                                    gEventProgress.RaiseDisplayProgressMessage(e.FullPath & " has been created in the Multi-Map and has been added to the bottom of the list of maps.", ProcessNavigatorConstants.MessageStatus.trLow)
                                Else
                                    ' The conflicted copy gets a different extension, so it no
                                    ' longer counts as a map. The rename raises its own watcher
                                    ' event, which OnRenamed handles.
                                    FileSupport.RenameExtension(e.FullPath, "badname")
                                    'No operations should be carried out until the file updates.
                                End If
                            End If
                        Else
                            ' A Created event for a path already in the list, such as a file
                            ' replaced by a save, is handled as a change.
                            RespondToChangedEvent(e.FullPath)
                        End If
                    Case WatcherChangeTypes.Deleted
                        ' a file has been deleted from the Multi-Map Root folder.
                        strExtension = FileSupport.GetExtension(e.FullPath).ToLower
                        ' The extension is compared case-insensitively against the registered
                        ' drawing extension to decide which branch handles the deletion.
                        blnVisioDoc = (strExtension = VisioSupport.GetRegisteredVisioDocExtension(False, ProcessNavigatorSupport.TemplateFileName).ToLower)
                        If blnVisioDoc Then
                            ' we add the file to the cache
                            If Not m_FileDeleteCache.Contains(e.FullPath) Then m_FileDeleteCache.Add(e.FullPath)

                            ' give 5 seconds for all to arrive, during this time we are refreshing the cache list
                            timFileDelete.Interval = 5000
                            ' Deletions are not applied here. Each path is added once to the
                            ' cache, and the timer's tick is left to process the batch, so several
                            ' deletions that arrive close together are handled together.
                            timFileDelete.Start()
                        Else
                            ' Lock files carry the drawing extension prefixed with "~". Their
                            ' deletion means the drawing was released, so it is only reported.
                            blnVisioDoc = (strExtension = "~" & VisioSupport.GetRegisteredVisioDocExtension(False, "").ToLower)
                            If blnVisioDoc Then
                                ' a file which has been locked by Visio has been released by Visio.
                                strFilename = FileSupport.GetFileName(e.FullPath).Substring(3)
                                ' This drops the first three and the last five characters of the
                                ' file name. For example, a 12-character name "ABCDEFGHIJKL"
                                ' becomes "DEFGHIJKL" and then "DEFG". A name shorter than eight
                                ' characters makes Substring throw, which ends in the general
                                ' handler below.
                                strFilename = strFilename.Substring(0, strFilename.Length - 5)
                                gEventProgress.RaiseDisplayProgressMessage(strFilename & " has been released by Visio.", ProcessNavigatorConstants.MessageStatus.trLow)
                            End If
                        End If

                    Case Else   ' WatcherChangeTypes.All or of WatcherChangeTypes.Renamed
                        ' Any other change type is only reported and changes nothing in the list
                        ' or the loaded objects.
                        gEventProgress.RaiseDisplayProgressMessage(e.FullPath & " has been changed." & e.ChangeType.ToString, ProcessNavigatorConstants.MessageStatus.trLow)
                End Select
            Else
                ' The Collection is 1-based. The loop walks down from Count, so removing an item
                ' never shifts an index still to be visited. Every stored event with the same path
                ' and change type is removed before this one is appended, so the queue holds only
                ' the latest of each pair, ordered by its latest arrival.
                Dim arrSize As Integer = (m_colStoredChangeEvents.Count)
                For arrIndex As Integer = arrSize To 1 Step -1
                    If e.FullPath = m_colStoredChangeEvents.Item(arrIndex).FullPath And e.ChangeType = m_colStoredChangeEvents.Item(arrIndex).ChangeType Then
                        m_colStoredChangeEvents.Remove(arrIndex)
                    End If
                Next
                m_colStoredChangeEvents.Add(e)
            End If
        Catch exIO As System.IO.IOException
            'if e.g. Visio has the file open, then cannot read properties
        Catch exException As System.IndexOutOfRangeException
        Catch ex As Exception
            ' IOException and IndexOutOfRangeException are dropped silently above. Anything else
            ' is reported together with the path.
            gEventProgress.RaiseUnanticipatedException("An unexpected error occurred while responding to the change in status of " & e.FullPath, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the lock-file watcher. No name filter is applied here, and only Created and Deleted
    ''' are acted on.
    ''' </summary>
    Private Sub OnLockFileChanged(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Dim blnCleanupRequired As Boolean = False
        Try
            If mblnSafeToProcessFileChanges Then
                Select Case e.ChangeType
                    Case WatcherChangeTypes.Created
                        ' A lock file has been created
                        Dim mapItem As ListViewItem
                        Dim strFilename As String = ""
                        ' A True result means strFilename now holds the drawing's path, which is
                        ' used to look up the list row. A lock file that does not resolve produces
                        ' no message.
                        If VisioSupport.GetFileFromLockFile(strFilename, e.FullPath) Then
                            gEventProgress.RaiseDisplayProgressMessage(strFilename & " has been opened locked", ProcessNavigatorConstants.MessageStatus.trLow)
                            mapItem = GetMapItemFromList(strFilename)
                            ' The row is looked up with this form's own GetMapItemFromList, not
                            ' the main window's.
                            SetMapLoadStatus(mapItem, ProcessNavigatorConstants.enumLoadStatus.trLockedByOtherProcess)
                        End If
                    Case WatcherChangeTypes.Deleted
                        ' A lock file has been deleted
                        Dim strFilename As String = ""
                        If VisioSupport.GetFileFromLockFile(strFilename, e.FullPath) Then
                            gEventProgress.RaiseDisplayProgressMessage(strFilename & " has been released", ProcessNavigatorConstants.MessageStatus.trLow)
                            Dim mapItem As ListViewItem = GetMapItemFromList(strFilename)
                            ' When the lock goes away, the status falls back to unknown rather
                            ' than to loaded or unloaded.
                            SetMapLoadStatus(mapItem, ProcessNavigatorConstants.enumLoadStatus.trUnknown)
                        End If

                End Select
            Else
                ' Same coalescing as in OnChanged, into the same queue.
                Dim arrSize As Integer = (m_colStoredChangeEvents.Count)
                For arrIndex As Integer = arrSize To 1 Step -1
                    If e.FullPath = m_colStoredChangeEvents.Item(arrIndex).FullPath And e.ChangeType = m_colStoredChangeEvents.Item(arrIndex).ChangeType Then
                        m_colStoredChangeEvents.Remove(arrIndex)
                    End If
                Next
                m_colStoredChangeEvents.Add(e)
            End If
        Catch exIO As System.IO.IOException
            'if e.g. Visio has the file open, then cannot read properties
        Catch exException As System.IndexOutOfRangeException
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An unexpected error occurred while responding to the change in status of " & e.FullPath, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloading removes the file's process objects before loading again, so objects from the old
    ''' content are gone before the new load. The list row is refreshed in both branches.
    ''' </summary>
    Private Sub RespondToChangedEvent(ByVal strFullPathAndFileName As String)
        'Response to the change event was always to reload the file if it is currently loaded.
        If gProcessObjects.Maps.IsLoaded(strFullPathAndFileName) Then
            gEventProgress.RaiseDisplayProgressMessage(strFullPathAndFileName & " has been modified. Reloading from disk.", ProcessNavigatorConstants.MessageStatus.trLow)
            gProcessObjects.ProcessObjectsDeleteVDX(strFullPathAndFileName)
            gfrmMainMDI.UpdateMapListItem(gfrmMainMDI.GetMapItemFromList(strFullPathAndFileName), strFullPathAndFileName)
            ' Pending window messages are processed here, so the refreshed row can paint before
            ' the load. Other UI handlers may also run at this point.
            ProcessNavigatorSupport.DoEvents()
            ' All four kinds of process object are requested, whichever kind the file holds.
            ProcessObjectsLoadVDX(strFullPathAndFileName, ProcessObjectsLoadOptions.LoadMaps Or ProcessObjectsLoadOptions.LoadProcessHierarchies Or ProcessObjectsLoadOptions.LoadE2EDiagrams Or ProcessObjectsLoadOptions.LoadPlanningCharts)
        Else
            gfrmMainMDI.UpdateMapListItem(gfrmMainMDI.GetMapItemFromList(strFullPathAndFileName), strFullPathAndFileName)
        End If
    End Sub

    ''' <summary>
    ''' Handles renames, which pass the filter when either the old or the new name matches. Renames
    ''' that arrive while mblnSafeToProcessFileChanges is False are neither handled nor queued.
    ''' </summary>
    Private Sub OnRenamed(ByVal source As Object, ByVal e As RenamedEventArgs)
        Dim blnAlreadyLogged As Boolean = False
        Dim blnVisioFile As Boolean = False

        Try
            If Not e.Name.ToUpper Like mstrWatcherFilter AndAlso Not e.OldName.ToUpper Like mstrWatcherFilter Then Exit Sub
            If mblnSafeToProcessFileChanges Then
                Dim strExtension As String = FileSupport.GetExtension(e.FullPath).ToUpper
                ' The file counts as a drawing only if the new extension is VDX, VSDM or VSDX and
                ' the rename left it unchanged. For example, a.vdx to b.vdx qualifies, but a.tmp
                ' to a.vdx does not.
                If (strExtension = "VDX" OrElse strExtension = "VSDM" OrElse strExtension = "VSDX") AndAlso
                    FileSupport.GetExtension(e.OldFullPath).ToUpper = strExtension Then
                    blnVisioFile = True
                Else
                    blnVisioFile = False
                End If
                If blnVisioFile Then
                    ' Reload the file, we need to close it or re-initialise it which ever happens first.
                    gEventProgress.RaiseDisplayProgressMessage("File: " & e.OldFullPath & " renamed to " & e.FullPath, ProcessNavigatorConstants.MessageStatus.trLow)
                    ' The old row is always removed. A loaded file is then unloaded and loaded
                    ' again under its new path, and an unloaded one gets a new row.
                    gfrmMainMDI.DeleteMapListItem(e.OldFullPath)
                    If gProcessObjects.Maps.IsLoaded(e.OldFullPath) Then
                        gProcessObjects.ProcessObjectsDeleteVDX(e.OldFullPath)
                        ProcessObjectsLoadVDX(e.FullPath, ProcessObjectsLoadOptions.LoadMaps Or ProcessObjectsLoadOptions.LoadProcessHierarchies Or ProcessObjectsLoadOptions.LoadE2EDiagrams Or ProcessObjectsLoadOptions.LoadPlanningCharts)
                    Else
                        gfrmMainMDI.CreateMapListItem(e.FullPath)
                    End If

                Else
                    ' For other renames, the event is recorded once per old path, and the new path
                    ' is then handled as a change.
                    For Each renamed As RenamedEventArgs In m_colStoredRenameEvents
                        If e.OldFullPath = renamed.OldFullPath Then
                            blnAlreadyLogged = True
                        End If
                    Next
                    If Not blnAlreadyLogged Then m_colStoredRenameEvents.Add(e)
                    ' ?? Could end up with multiple RenameEvents - e.g. from xyz.tmp renamed .bmp, then renamed .vdx
                    ' Will need to be careful if we run through RenameEvents clearing them as they are processed...

                    RespondToChangedEvent(e.FullPath)

                End If
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An unexpected error occurred while responding to the renaming of " & e.OldFullPath, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rethrowing the watcher's exception inside Try lets the Catch clauses sort it by type. If
    ''' GetException returns Nothing, Throw raises NullReferenceException, which falls into the
    ''' general handler.
    ''' </summary>
    Private Sub OnError(ByVal sender As Object, ByVal e As System.IO.ErrorEventArgs)
        If mblnSafeToProcessFileChanges Then
            Dim blnUnexpectedError As Boolean = False

            Try
                Throw e.GetException

            Catch exInternalBufferOverflowException As InternalBufferOverflowException
                ' If we catch multiple buffer oveflow exceptions within a few milliseconds, 
                ' then we do not wish to disable raising file change events
                gEventProgress.RaiseDisplayProgressMessage("FileWatcher buffer reset.", ProcessNavigatorConstants.MessageStatus.trLow)

            Catch ex As System.ComponentModel.Win32Exception
                ' Only this error code disables the watcher with the anticipated message. Any
                ' other Win32 code or other exception type disables it and is reported as
                ' unanticipated.
                If ex.ErrorCode = &H80004005 Then
                    'If e.g. a CD-rom is used as the multimap-root then the file watch returns this exception when trying to read properties
                    mWatcher.EnableRaisingEvents = False
                    gEventProgress.RaiseAnticipatedExceptionFromString("Process Navigator is unable to respond to file changes in the Multi-Map Root.", "Files will be automatically reloaded following Process Navigator tasks regardless of whether they have changed or not." & Environment.NewLine & "To list new files, or remove deleted files, you may be required to press F5 to reload the Map Control Console periodically.")
                Else
                    blnUnexpectedError = True
                End If
            Catch ex As Exception
                blnUnexpectedError = True
            End Try

            If blnUnexpectedError Then
                mWatcher.EnableRaisingEvents = False
                gEventProgress.RaiseUnanticipatedException("Process Navigator is unable to respond to file changes in the Multi-Map Root." & Environment.NewLine & _
                                                           "Files will be automatically reloaded following Process Navigator tasks regardless of whether they have changed or not." & Environment.NewLine & _
                                                           "To list new files, or remove deleted files, you may be required to press F5 to reload the Map Control Console periodically.", e.GetException)
            End If
        Else
            ' Errors are only queued while processing is unsafe, and the watcher stays enabled.
            m_colStoredErrorEvents.Add(e)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors OnError for the lock-file watcher, disabling only mLockFileWatcher. The map watcher
    ''' keeps running.
    ''' </summary>
    Private Sub OnLockFileError(ByVal sender As Object, ByVal e As System.IO.ErrorEventArgs)
        If mblnSafeToProcessFileChanges Then
            Dim blnUnexpectedError As Boolean = False

            Try
                Throw e.GetException

            Catch exInternalBufferOverflowException As InternalBufferOverflowException
                ' If we catch multiple buffer oveflow exceptions within a few milliseconds, 
                ' then we do not wish to disable raising file change events
                gEventProgress.RaiseDisplayProgressMessage("FileWatcher buffer reset.", ProcessNavigatorConstants.MessageStatus.trLow)

            Catch ex As System.ComponentModel.Win32Exception
                If ex.ErrorCode = &H80004005 Then
                    'If e.g. a CD-rom is used as the multimap-root then the file watch returns this exception when trying to read properties
                    mLockFileWatcher.EnableRaisingEvents = False
                    gEventProgress.RaiseAnticipatedExceptionFromString("Process Navigator is unable to respond to lock file changes in the Multi-Map Root.", "File status will not be updated when Visio locks a file." & Environment.NewLine & "To refresh file status you may be required to press F5 to reload the Map Control Console periodically.")
                Else
                    blnUnexpectedError = True
                End If
            Catch ex As Exception
                blnUnexpectedError = True
            End Try

            If blnUnexpectedError Then
                mLockFileWatcher.EnableRaisingEvents = False
                gEventProgress.RaiseUnanticipatedException("Process Navigator is unable to respond to lock file changes in the Multi-Map Root." & Environment.NewLine & _
                                                           "File status will not be updated when Visio locks a file." & Environment.NewLine & _
                                                           "To refresh file status you may be required to press F5 to reload the Map Control Console periodically.", e.GetException)
            End If

        Else
            ' Lock-file errors share the error queue with map watcher errors.
            m_colStoredErrorEvents.Add(e)
        End If
    End Sub

    ''' <summary>
    ''' True only when the map watcher exists and is raising events. The lock-file watcher is not
    ''' consulted.
    ''' </summary>
    Private ReadOnly Property FileWatcherRaisingEvents() As Boolean
        Get
            Dim blnReturn As Boolean = False
            If (Not mWatcher Is Nothing) AndAlso (mWatcher.EnableRaisingEvents) Then blnReturn = True
            Return blnReturn
        End Get
    End Property

    ''' <summary>
    ''' Any map whose path is no longer in the list view is deleted from the process objects. The
    ''' loop walks down from Count because Delete removes entries from the 1-based collection being
    ''' walked.
    ''' </summary>
    Private Sub RefreshMapsInProcessObjects(ByVal blnReload As Boolean)
        'blnFilterCurrentMMAP is no longer supported
        Dim i As Integer, itmMap As System.Windows.Forms.ListViewItem, mapMap As ProcessObjects.Map

        With gProcessObjects.Maps
            For i = .Count To 1 Step -1
                mapMap = .Item(i)
                itmMap = GetMapItemFromList(mapMap.FullPathAndFileName)
                If itmMap Is Nothing Then
                    .Delete(mapMap.FullPathAndFileName)
                Else
                    If blnReload Then
                        ' Surviving maps are reloaded only when blnReload is set, and
                        ' RespondToChangedEvent still reloads only files that are already loaded.
                        RespondToChangedEvent(mapMap.FullPathAndFileName)
                    End If
                End If
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Same reconciliation for process hierarchies. Reloading goes through RespondToChangedEvent,
    ''' whose reload test checks the Maps collection.
    ''' </summary>
    Private Sub RefreshProcessHierarchiesInProcessObjects(ByVal blnReload As Boolean)
        Dim i As Integer, itmMap As System.Windows.Forms.ListViewItem, mapMap As ProcessObjects.ProcessHierarchy

        With gProcessObjects.ProcessHierarchies
            For i = .Count To 1 Step -1
                mapMap = .Item(i)
                itmMap = GetMapItemFromList(mapMap.FullPathAndFileName)
                If itmMap Is Nothing Then
                    .Delete(mapMap.FullPathAndFileName)
                Else
                    If blnReload Then
                        RespondToChangedEvent(mapMap.FullPathAndFileName)
                    End If
                End If
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Same reconciliation for planning charts, using the same reload path.
    ''' </summary>
    Private Sub RefreshPlanningChartsInProcessObjects(ByVal blnReload As Boolean)
        Dim i As Integer, itmMap As System.Windows.Forms.ListViewItem, mapMap As ProcessObjects.PlanningChart

        With gProcessObjects.PlanningCharts
            For i = .Count To 1 Step -1
                mapMap = .Item(i)
                itmMap = GetMapItemFromList(mapMap.FullPathAndFileName)
                If itmMap Is Nothing Then
                    .Delete(mapMap.FullPathAndFileName)
                Else
                    If blnReload Then
                        RespondToChangedEvent(mapMap.FullPathAndFileName)
                    End If
                End If
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Same reconciliation for E2E diagrams, using the same reload path.
    ''' </summary>
    Private Sub RefreshE2EDiagramsInProcessObjects(ByVal blnReload As Boolean)
        Dim i As Integer, itmMap As System.Windows.Forms.ListViewItem, mapMap As ProcessObjects.E2EDiagram

        With gProcessObjects.E2EDiagrams
            For i = .Count To 1 Step -1
                mapMap = .Item(i)
                itmMap = GetMapItemFromList(mapMap.FullPathAndFileName)
                If itmMap Is Nothing Then
                    .Delete(mapMap.FullPathAndFileName)
                Else
                    If blnReload Then
                        RespondToChangedEvent(mapMap.FullPathAndFileName)
                    End If
                End If
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Reconciles maps, then process hierarchies, then planning charts, then E2E diagrams.
    ''' </summary>
    Private Sub RefreshVDXsInProcessObjects(ByVal blnReload As Boolean)
        RefreshMapsInProcessObjects(blnReload)
        RefreshProcessHierarchiesInProcessObjects(blnReload)
        RefreshPlanningChartsInProcessObjects(blnReload)
        RefreshE2EDiagramsInProcessObjects(blnReload)
    End Sub

    ''' <summary>
    ''' A linear scan from the top of lvwMaps that returns the first row whose stored full path, or
    ''' that path's UNC equivalent, equals strMap ignoring case. For example, a row holding
    ''' "M:\maps\a.vdx" whose UNC equivalent is "\\host\share\maps\a.vdx" matches either string. An
    ''' empty list or no match returns Nothing.
    ''' </summary>
    Private Function GetMapItemFromList(ByVal strMap As String) As System.Windows.Forms.ListViewItem
        Dim mapItem As ListViewItem = Nothing
        Dim i As Integer
        Dim itmMaps As ListView.ListViewItemCollection

        itmMaps = lvwMaps.Items

        'Iterate through the list to the end or until we find it.
        Dim thisItemExists As Boolean = False

        ' i starts at zero by default. The loop stops at the end of the list or on the first
        ' match, so mapItem is the matching row only when thisItemExists is True.
        Do While (i <> itmMaps.Count) And Not thisItemExists
            mapItem = itmMaps.Item(i)
            Dim strMapStem As String = mapItem.SubItems(enumMapsListColumn.trFullPathAndFileName).Text
            ' When no UNC equivalent is found, the returned value is skipped by the IsNullOrEmpty
            ' test, and only the stored path is compared.
            Dim strMapEquivStem As String = FileSupport.GetEquivalentUNCPath(strMapStem)

            ' check if either the MM or UNC version of this file is already referenced
            If String.Compare(strMapStem, strMap, True) = 0 OrElse _
               (Not String.IsNullOrEmpty(strMapEquivStem) AndAlso _
                String.Compare(strMapEquivStem, strMap, True) = 0) Then
                thisItemExists = True
            End If
            i = i + 1
        Loop

        'Return the result
        If thisItemExists Then
            Return mapItem
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Builds a full path from a row's file-location column. A location that already contains the
    ''' Multi-Map root anywhere, ignoring case, is used as is; otherwise it is joined under the
    ''' root.
    ''' </summary>
    Private Function GetMapPath(ByVal itmMap As System.Windows.Forms.ListViewItem) As String
        Dim strMapPath As String = ""
        Dim strRoot As String
        Dim s As String
        Dim strStringWithoutLeadingSlashes As String

        'Get the MultiMap root
        strRoot = ProcessNavigatorSupport.MultiMapRoot(True)

        s = itmMap.SubItems(enumMapsListColumn.trFileLocation).Text

        If InStr(s, strRoot, CompareMethod.Text) <> 0 Then
            strMapPath = s
        Else
            ' The join uses exactly one backslash. For example, root "C:\MM\" and location
            ' "\sub\x.vdx" give "C:\MM" & "\" & "sub\x.vdx", that is "C:\MM\sub\x.vdx".
            strMapPath = strRoot.TrimEnd("\"c) & "\"
            strStringWithoutLeadingSlashes = s.TrimStart("\"c)
            strMapPath = strMapPath & strStringWithoutLeadingSlashes
        End If

        ' Both branches pass through EnsureProperFullPath before the path is returned.
        strMapPath = FileSupport.EnsureProperFullPath(strMapPath)

        Return strMapPath
    End Function

    ''' <summary>
    ''' Mirrors load-status changes raised by the process model onto the matching list row. Paths
    ''' with no row in the list are ignored.
    ''' </summary>
    Private Sub mobjProcessModel_VDXLoadStatusChanged(ByVal strFullPathAndFilename As String, ByVal intLoadStatus As ProcessNavigatorConstants.enumLoadStatus) Handles mobjProcessModel.VDXLoadStatusChanged
        Dim mapItem As ListViewItem
        mapItem = GetMapItemFromList(strFullPathAndFilename)
        If Not mapItem Is Nothing Then
            SetMapLoadStatus(mapItem, intLoadStatus)
        End If
    End Sub

#End Region

End Class
