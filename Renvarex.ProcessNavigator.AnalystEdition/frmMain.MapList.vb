Imports System.Runtime.InteropServices
Imports Renvarex.Infrastructure
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does nothing when itmMap is Nothing. Otherwise the item must already have a status column at
    ''' index 6. Only NOT_LOADED and INVALID_FILE_TYPE reset the complexity column. Every other
    ''' status leaves it as it is.
    ''' </summary>
    Private Sub SetMapLoadStatus(ByVal itmMap As System.Windows.Forms.ListViewItem, ByVal intLoadStatus As ProcessNavigatorConstants.enumLoadStatus)

        'Written     : 30 November 2005
        'Modified    : 21 December 2007 - removed the Status column from the FullCheck view, using tooltip text instead.
        'Arguments   : Accepts the ListItem which represents the Map within the ListView
        '              Accepts the Load Status of the Map
        'Returns     : None
        'Description : Sets the Completeness Status of the Map
        'Modifiers   :

        Dim subNotLoadedColumn As System.Windows.Forms.ListViewItem.ListViewSubItem

        If Not itmMap Is Nothing Then

            ' Every status, listed or not, leaves the item unchecked here. ListMap ticks loaded
            ' maps itself after calling this method, so that tick must stay after any call to it.
            Select Case intLoadStatus
                Case ProcessNavigatorConstants.enumLoadStatus.trUnknown, _
                     ProcessNavigatorConstants.enumLoadStatus.trOpenInVisio, _
                     ProcessNavigatorConstants.enumLoadStatus.trInvalidMap, _
                     ProcessNavigatorConstants.enumLoadStatus.trLockedByOtherProcess, _
                     ProcessNavigatorConstants.enumLoadStatus.trReading, _
                     ProcessNavigatorConstants.enumLoadStatus.trCircularityError, _
                     ProcessNavigatorConstants.enumLoadStatus.trIncorrectFileExtension, _
                     ProcessNavigatorConstants.enumLoadStatus.trLockedForApproval
                    itmMap.Checked = False

                Case Else
                    itmMap.Checked = False

            End Select

            Select Case intLoadStatus
                Case ProcessNavigatorConstants.enumLoadStatus.trIncorrectFileExtension
                    ' With UseItemStyleForSubItems left True, the list view would ignore the
                    ' per-column colours set below.
                    itmMap.UseItemStyleForSubItems = False

                    For Each subNotLoadedColumn In itmMap.SubItems
                        ' Only the file name column (index 1) turns red. The other columns are
                        ' reset to black.
                        If itmMap.SubItems.IndexOf(subNotLoadedColumn) = 1 Then
                            subNotLoadedColumn.ForeColor = Color.IndianRed
                        Else
                            subNotLoadedColumn.ForeColor = Color.Black
                        End If
                    Next

                    With itmMap.SubItems(enumMapsListColumn.trLoadState)
                        .Text = mc_strIncorrectFileType
                        .BackColor = Color.IndianRed
                        .ForeColor = Color.White
                    End With

                    'Set complexity to be not applicable
                    itmMap.SubItems(enumMapsListColumn.trComplexity).Text = "-"


                Case ProcessNavigatorConstants.enumLoadStatus.trUnknown
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strNotLoaded
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.White
                    itmMap.SubItems(enumMapsListColumn.trComplexity).Text = "-"
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.Black

                Case ProcessNavigatorConstants.enumLoadStatus.trPartial, ProcessNavigatorConstants.enumLoadStatus.trFull
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strLoaded
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.Green
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.White

                Case ProcessNavigatorConstants.enumLoadStatus.trLockedForApproval
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = "Pending Approval"
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.Fuchsia
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.White

                Case ProcessNavigatorConstants.enumLoadStatus.trReading
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strReading
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.Yellow
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.Black

                Case ProcessNavigatorConstants.enumLoadStatus.trProcessHierarchy
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strProcessHierarchy
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.Teal
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.White

                Case ProcessNavigatorConstants.enumLoadStatus.trOpenInVisio
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strOpenInVisio
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.GreenYellow
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.Black

                Case ProcessNavigatorConstants.enumLoadStatus.trInvalidMap
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strInvalidMap
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.IndianRed
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.White

                Case ProcessNavigatorConstants.enumLoadStatus.trCircularityError
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strCircularityError
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.IndianRed
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.White

                Case ProcessNavigatorConstants.enumLoadStatus.trLockedByOtherProcess
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strLockedByOtherProcess
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.Firebrick
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.White

                Case ProcessNavigatorConstants.enumLoadStatus.trPlanningChart
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strPlanningChart
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.Teal
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.White

                Case ProcessNavigatorConstants.enumLoadStatus.trE2EDiagram
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strE2EDiagram
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.Teal
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.White

                Case Else
                    itmMap.SubItems(enumMapsListColumn.trLoadState).Text = mc_strNotLoaded
                    itmMap.UseItemStyleForSubItems = False
                    itmMap.SubItems(enumMapsListColumn.trLoadState).BackColor = Color.White
                    itmMap.SubItems(enumMapsListColumn.trLoadState).ForeColor = Color.Black

            End Select
        End If

    End Sub

    Private Sub SetMapFileSize(ByVal itmMap As System.Windows.Forms.ListViewItem, ByVal strFile As String)

        Dim strSize As String

        'Gets File Size from Directory
        strSize = FileSupport.GetFileSize(strFile)
        'Right justifies File Size
        Do Until Len(strSize) = 10
            strSize = " " & strSize
        Loop

        'Sets new Listitem in FileSize column
        itmMap.SubItems(enumMapsListColumn.trFileSize).Text = strSize

    End Sub

    Private Sub SetMapModifiedDate(ByVal itmMap As System.Windows.Forms.ListViewItem, ByVal strFile As String)

        Dim strDate As String

        Try
            'Sets Date Modified to temp variable returned from file using FileDateTime

            strDate = FileSupport.GetFileDateModified(strFile)
        Catch ex As System.IO.IOException
            ' Only IOException is handled here, and the date column is left as it was. Other
            ' exceptions go to the caller.
            gEventProgress.RaiseAnticipatedExceptionFromString( _
                String.Concat("Process Navigator was unable to read the properties of the file """, strFile, """."), _
                "Properties such as size and date may not be displayed properly.")
            Exit Sub
        End Try

        'Sets new Listitem in DateModified column
        itmMap.SubItems(enumMapsListColumn.trLastModified).Text = strDate

    End Sub

    Private Sub SetMapComplexity(ByVal itmMap As System.Windows.Forms.ListViewItem, ByVal strComplexity As String)

        'Right justifies Complexity
        Do Until Len(strComplexity) = 9
            ' Uses the same padding, to 9 characters. A complexity of "17" becomes seven spaces
            ' followed by "17", and "-" becomes eight spaces followed by "-". The input must be 9
            ' characters or fewer for the loop to end.
            strComplexity = " " & strComplexity
        Loop

        'Sets new Listitem in Complexity column
        itmMap.SubItems(enumMapsListColumn.trComplexity).Text = strComplexity

    End Sub

    Private Sub SetMapExtension(ByVal itmMap As System.Windows.Forms.ListViewItem, ByVal strExtension As String)

        itmMap.SubItems(enumMapsListColumn.trExtension).Text = strExtension

    End Sub

    ''' <summary>
    ''' Reuses an existing row if there is one. Otherwise it creates one, but only for paths under
    ''' the multi-map root. It then refreshes size, date and status from the process objects.
    ''' </summary>
    Private Sub ListMap(ByVal strMap As String)

        Dim strPath As String
        Dim strFile As String
        Dim itmMap As System.Windows.Forms.ListViewItem

        Try
            strPath = FileSupport.GetPath(strMap)
            strFile = FileSupport.GetFileName(strMap)

            itmMap = GetMapItemFromList(strMap)
            If itmMap Is Nothing Then
                ' InStr matches the root anywhere in the path, not only at its start. A path
                ' without the root gets no item, and only the status bar is updated.
                If InStr(strMap, ProcessNavigatorSupport.MultiMapRoot) > 0 Then
                    itmMap = CreateMapListItem(strMap)
                End If
            End If


            If Not itmMap Is Nothing Then

                SetMapFileSize(itmMap, strMap)

                ' The date is written directly here. A read failure is reported through the
                ' general catch below, not through the IOException message in SetMapModifiedDate.
                itmMap.SubItems(enumMapsListColumn.trLastModified).Text = FileSupport.GetFileDateModified(strMap)

                Select Case gProcessObjects.GetPNDocumentType(strMap)
                    Case ProcessNavigatorConstants.enumPNDocumentType.trMap

                        'Sets Load Status
                        SetMapLoadStatus(itmMap, ProcessNavigatorConstants.enumLoadStatus.trPartial)

                        With gProcessObjects.Maps.Item(strMap)

                            'Sets the number of Activities in the Map
                            SetMapComplexity(itmMap, CStr(.Activities.Count + .Deliverables.Count))

                            itmMap.BackColor = Color.White

                            If .UndergoingApproval Then
                                ' Pending approval takes precedence over PropertiesInitialised. If
                                ' neither applies, the status stays LOADED_IN_VISIO from the call
                                ' above.
                                SetMapLoadStatus(itmMap, ProcessNavigatorConstants.enumLoadStatus.trLockedForApproval)

                            ElseIf .PropertiesInitialised Then
                                SetMapLoadStatus(itmMap, ProcessNavigatorConstants.enumLoadStatus.trFull)
                            End If

                            ' Must come after the SetMapLoadStatus calls above, because each of
                            ' those calls clears the check box.
                            If mblnMapsItemCheckEnabled Then
                                itmMap.Checked = True
                            End If

                        End With

                    Case ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
                        SetMapLoadStatus(itmMap, ProcessNavigatorConstants.enumLoadStatus.trProcessHierarchy)

                    Case ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
                        SetMapLoadStatus(itmMap, ProcessNavigatorConstants.enumLoadStatus.trPlanningChart)

                    Case ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
                        SetMapLoadStatus(itmMap, ProcessNavigatorConstants.enumLoadStatus.trE2EDiagram)

                End Select

            End If

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Error adding map to scope.", ex)

        Finally
            ' Runs even when adding fails. The count comes from the process object collections,
            ' not from the rows in lvwMaps.
            StatusBar1.Panels(0).Text = "Files: " & TotalFiles()

        End Try

    End Sub

    Private Function TotalFiles() As Integer
        ' Sums the four collections. For example, 10 maps, 1 hierarchy, 0 charts and 2 diagrams
        ' give 13. Incorrect-type rows are not counted.
        TotalFiles = gProcessObjects.Maps.Count + gProcessObjects.ProcessHierarchies.Count + gProcessObjects.PlanningCharts.Count + gProcessObjects.E2EDiagrams.Count
    End Function

    ''' <summary>
    ''' A failure to find or remove the item is reported, not thrown.
    ''' </summary>
    Private Sub DeleteMapListItem(ByVal strMap As String)

        Dim itmMap As System.Windows.Forms.ListViewItem

        'Attempts to locate Map list item based on the provided full path
        Try
            itmMap = GetMapItemFromList(strMap)

            'Removes map from the ListView
            lvwMaps.Items.Remove(itmMap)

        Catch ex As Exception
            'Reports delete error
            gEventProgress.RaiseUnanticipatedException("Unexpected problem removing " + strMap, ex)
        End Try


    End Sub

    ''' <summary>
    ''' Builds the row in a fixed column order: 0 relative folder, 1 file name without extension, 2
    ''' extension, 3 size, 4 date modified, 5 complexity, 6 status, 7 full path. The SetMap helpers
    ''' write by index, so this order must not change.
    ''' </summary>
    Private Function CreateMapListItem(ByVal strMap As String) As System.Windows.Forms.ListViewItem

        Dim itmMap As System.Windows.Forms.ListViewItem
        Dim strPath As String
        Dim strFile As String
        Dim objMap As Map = Nothing
        Dim objProcessHierarchy As ProcessHierarchy
        Dim objPlanningChart As PlanningChart
        Dim objE2EDiagram As E2EDiagram
        Dim blnLoaded As Boolean, blnLoadedAsProcessHierarchy As Boolean, blnLoadedAsPlanningChart As Boolean, blnLoadedAsE2EDiagram As Boolean, blnIsIncorrectFileType As Boolean
        Dim strComplexity As String
        Dim intExtensionLength As Int32
        Dim strFileExtension As String
        Dim enuRegisteredVisioVersion As VisioSupport.enumVisioVersion

        strPath = FileSupport.GetPath(strMap)
        strFile = FileSupport.GetFileName(strMap)

        'Retrieves the filename extension
        strFileExtension = FileSupport.GetExtension(strMap)
        enuRegisteredVisioVersion = VisioSupport.GetRegisteredVisioVersion

        'Creates a new map list item with the relative folder path as the item text
        itmMap = New System.Windows.Forms.ListViewItem(CreateFirstColumnString(strPath))

        ' The +1 covers the dot, which GetExtension leaves out. For "Order.vsdx" (10 characters,
        ' extension 4), 5 characters are removed from index 5, leaving "Order".
        intExtensionLength = FileSupport.GetExtension(strFile).Length + 1

        'Adds the filename without the extension as the second column entry
        itmMap.SubItems.Add(strFile.Remove(strFile.Length - intExtensionLength, intExtensionLength))

        itmMap.UseItemStyleForSubItems = False

        'Highlights file names in red if their file format doesn't suit the registered Visio version
        If Not (enuRegisteredVisioVersion < VisioSupport.enumVisioVersion.trVisio2013 OrElse _
                String.Compare(strFileExtension, "VSDM", True) = 0 OrElse _
                String.Compare(strFileExtension, "VSDX", True) = 0) OrElse _
           (enuRegisteredVisioVersion < VisioSupport.enumVisioVersion.trVisio2013 AndAlso _
            String.Compare(strFileExtension, "VDX", True) <> 0) Then
            itmMap.SubItems(enumMapsListColumn.trFileName).ForeColor = Color.IndianRed
        End If

        'Adds the file extension
        itmMap.SubItems.Add("")
        ' The empty sub-item added just above becomes index 2, which SetMapExtension writes to.
        ' The sub-item must exist before the call.
        SetMapExtension(itmMap, FileSupport.GetExtension(strFile))

        'Adds the file size of the map file
        itmMap.SubItems.Add("")
        ' SetMapFileSize writes index 3, so the empty sub-item above must be added first.
        SetMapFileSize(itmMap, strMap)

        'Adds the file date modified
        itmMap.SubItems.Add("")
        ' SetMapModifiedDate writes index 4. If the date cannot be read, this column stays empty.
        SetMapModifiedDate(itmMap, strMap)

        ' The checks run in order: maps, then process hierarchies, then planning charts, then
        ' end-to-end diagrams, then the incorrect-type set. Only the first match is used.
        If gProcessObjects.Maps.IsLoaded(strMap) Then
            'ListMap can be called multiple times during the add phase, e.g. if a duplicate is added.
            'In the event of a duplicate, the load status will already be established, so StatusLoaded
            'needs to be set to True
            blnLoaded = True
        ElseIf gProcessObjects.ProcessHierarchies.IsLoaded(strMap) Then
            blnLoadedAsProcessHierarchy = True
        ElseIf gProcessObjects.PlanningCharts.IsLoaded(strMap) Then
            blnLoadedAsPlanningChart = True
        ElseIf gProcessObjects.E2EDiagrams.IsLoaded(strMap) Then
            blnLoadedAsE2EDiagram = True
        ElseIf mIncorrectFileExtensions.Contains(strMap.ToLower) Then
            blnIsIncorrectFileType = True
        End If

        If blnLoaded Then
            objMap = gProcessObjects.Maps.Item(strMap)
            With objMap

                'Creates a string representing Map complexity
                strComplexity = CStr(.Activities.Count + .Deliverables.Count)

            End With
        Else
            'Creates a string representing Map complexity ("-" if not yet known)
            strComplexity = "-"
        End If

        'Adds the complexity of the Map
        itmMap.SubItems.Add("")
        SetMapComplexity(itmMap, strComplexity)

        'Adds the completeness status of the Map
        itmMap.SubItems.Add(mc_strNotLoaded)

        ' Runs after the status column (index 6) exists and before the full path is added. A file
        ' matching none of the cases keeps the plain "Not Loaded" text in default colours.
        If blnLoaded Then
            SetMapLoadStatus(itmMap, objMap.LoadStatus)
        ElseIf blnLoadedAsProcessHierarchy Then
            objProcessHierarchy = gProcessObjects.ProcessHierarchies.Item(strMap)
            SetMapLoadStatus(itmMap, objProcessHierarchy.LoadStatus)
        ElseIf blnLoadedAsPlanningChart Then
            objPlanningChart = gProcessObjects.PlanningCharts.Item(strMap)
            SetMapLoadStatus(itmMap, objPlanningChart.LoadStatus)
        ElseIf blnLoadedAsE2EDiagram Then
            objE2EDiagram = gProcessObjects.E2EDiagrams.Item(strMap)
            SetMapLoadStatus(itmMap, objE2EDiagram.LoadStatus)
        ElseIf blnIsIncorrectFileType Then
            SetMapLoadStatus(itmMap, ProcessNavigatorConstants.enumLoadStatus.trIncorrectFileExtension)
        End If

        ' Adds the full path as a hidden last subitem
        itmMap.SubItems.Add(strMap)

        'Adds the list item to the ListView
        lvwMaps.Items.Add(itmMap)

        ' The item is already in lvwMaps, so callers must not add it again.
        Return itmMap

    End Function

    Private Sub UpdateMapListItem(ByVal itmMap As System.Windows.Forms.ListViewItem, ByVal strFile As String)

        ' Any failure is ignored without being reported, and the previous size and date stay on
        ' screen.
        Try

            'Updates Map Size information in the ListView
            SetMapFileSize(itmMap, strFile)

            'Updates Date information in the ListView
            SetMapModifiedDate(itmMap, strFile)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' By default all four document kinds are loaded.
    ''' </summary>
    Private Sub ProcessObjectsLoadVDX(ByVal strFullPathAndFileName As String, Optional ByVal options As ProcessObjectsLoadOptions = ProcessObjectsLoadOptions.LoadMaps Or ProcessObjectsLoadOptions.LoadProcessHierarchies Or ProcessObjectsLoadOptions.LoadE2EDiagrams Or ProcessObjectsLoadOptions.LoadPlanningCharts)
        ' TryFileWithErrorHandling gives the callback an empty path when there is nothing to open.
        ' The callback then returns without loading anything.
        mdlMain.TryFileWithErrorHandling(strFullPathAndFileName, Sub(strOpenedFile)

                                                                     'Hours Modified: 0.5

                                                                     'If the Map still exists
                                                                     If strOpenedFile = "" Then
                                                                         Return
                                                                     End If

                                                                     ' The process objects read the file through its
                                                                     ' VisioFileInterface and add it to the collection
                                                                     ' of its document type.
                                                                     gProcessObjects.ProcessObjectsLoadVDX(strOpenedFile)
                                                                 End Sub)

    End Sub

#Region "Cacheing Changes"

    Private Sub mnuRemoveFromList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRemoveFromList.Click

        'Written     : 19 June 2013
        'Modified    :
        'Arguments   : Accepts the Sender object and any associated Event Arguments
        'Returns     : None
        'Description : Menu entry point to remove selected items from the console
        '
        'Modifiers   :

        Dim strMapFullPathAndFileName As String

        Try

            For Each itmMap As ListViewItem In lvwMaps.SelectedItems

                strMapFullPathAndFileName = CreateFileNameFromListView(itmMap)
                ' Only maps are removed from the process objects. Other document kinds are only
                ' taken off the list.
                If gProcessObjects.Maps.IsLoaded(strMapFullPathAndFileName) Then
                    gProcessObjects.ProcessObjectsDeleteVDX(strMapFullPathAndFileName)
                End If

                lvwMaps.Items.Remove(itmMap)
            Next

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An unexpected problem occurred removing maps from the list.", ex)

        End Try

        ' Runs whether or not removal succeeded.
        gEventProgress.CancelCompleted()

    End Sub

    ''' <summary>
    ''' The first column shows the folder relative to the multi-map root.
    ''' </summary>
    Private Function CreateFirstColumnString(ByVal strFile As String) As String

        Return FileSupport.GetRelativePathFromMMR(strFile)

    End Function

    Private Function CreateFileNameFromListView(ByVal itmMap As ListViewItem) As String
        Dim strFullPath As String = ""
        Try

            ' Column 7 holds the full path. For an item with fewer sub-items, the path is rebuilt
            ' from the root, the relative folder and the file name. The rebuilt path uses the
            ' registered Visio extension, not the one shown in column 2.
            strFullPath = itmMap.SubItems(enumMapsListColumn.trFullPathAndFileName).Text

        Catch ex As Exception
            'Sometimes the full path isn't explicit
            strFullPath = FileSupport.EnsurePathWithTrailingSlash(String.Concat(ProcessNavigatorSupport.MultiMapRoot, itmMap.Text)) _
                & itmMap.SubItems(enumMapsListColumn.trFileName).Text & VisioSupport.GetRegisteredVisioDocExtension(True)
        End Try

        Return strFullPath

    End Function

    ''' <summary>
    ''' Event handler that opens the selected items of the listview in Visio from the context menu
    ''' </summary>
    Private Sub mnuEditInMappingEdition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditInMappingEdition.Click

        Dim strFullPath As String
        Dim strMessage As String
        Dim enuRegisteredVisioVersion As VisioSupport.enumVisioVersion = VisioSupport.GetRegisteredVisioVersion

        Try
            ' The paths are collected into an array first, so both loops work on the same list
            ' even if the selection changes. All files are opened in Visio before any is removed
            ' from the process objects. An error in the first loop skips the removals.
            Dim lstFiles = lvwMaps.SelectedItems.AsEnumerable(Of ListViewItem)().Select(Function(lvi) CreateFileNameFromListView(lvi)).ToArray

            For Each strFullPath In lstFiles
                gProcessObjects.Maps.LoadInVisio(strFullPath)
            Next

            For Each strFullPath In lstFiles
                gProcessObjects.ProcessObjectsDeleteVDX(strFullPath)
            Next
        Catch exCOM As COMException
            ' Only the listed error codes get a specific message. Any other COM error is reported
            ' as unanticipated.
            Select Case exCOM.ErrorCode
                Case -2147023174, -2147023170
                    strMessage = "Visio was not available. Check that Visio is installed and runs correctly." & Environment.NewLine & _
                                 "If the problem persists, try closing and re-opening Process Navigator."
                    gEventProgress.RaiseAnticipatedExceptionFromString("A problem occurred loading maps in Visio.", strMessage)

                Case -2147418111
                    strMessage = "Visio doesn't appear to be responding." & Environment.NewLine & _
                                 "Check whether Visio is already open, and close any open Visio dialogs. Then try again."
                    gEventProgress.RaiseAnticipatedExceptionFromString("A problem occurred loading maps in Visio.", strMessage)

                Case -2032465466
                    strMessage = "File has been deleted." & Environment.NewLine & _
                                 "Please refresh the console view."
                    gEventProgress.RaiseAnticipatedExceptionFromString("A problem occurred loading maps in Visio.", strMessage)

                Case -2032466468, -2032465538
                    ' strFullPath still holds the path being processed when the error was thrown.
                    strMessage = strFullPath & " is open by another user." & Environment.NewLine & _
                                 "Please close the file before opening in this session."
                    gEventProgress.RaiseAnticipatedExceptionFromString("A problem occurred loading maps in Visio.", strMessage)

                Case Else
                    gEventProgress.RaiseUnanticipatedException("An unexpected problem occurred loading maps in Visio.", exCOM)

            End Select
        Catch exNull As NullReferenceException
            strMessage = "Visio was not available. Check that Visio is installed and runs correctly." & Environment.NewLine & _
                                "If the problem persists, try closing and re-opening Process Navigator."
            gEventProgress.RaiseAnticipatedExceptionFromString("A problem occurred loading maps in Visio.", strMessage)

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An unexpected problem occurred loading maps in Visio.", ex)

        End Try
        gEventProgress.CancelCompleted()
    End Sub

    ''' <summary>
    ''' The flag is Shared, so setting it affects every instance. Setting False only stores the
    ''' flag. Setting True also handles everything cached while the flag was off.
    ''' </summary>
    Public Property ProcessFileChanges() As Boolean
        Get
            Return frmMain.mblnSafeToProcessFileChanges
        End Get
        Set(ByVal value As Boolean)
            'Sets the flag that indicates whether cached events should be processed or ignored
            frmMain.mblnSafeToProcessFileChanges = value
            'Checks if cached events can be ignored
            If value Then
                Dim FileEvent As System.IO.FileSystemEventArgs
                Dim RenameEvent As System.IO.RenamedEventArgs
                Dim ErrorEvent As System.IO.ErrorEventArgs

                ' Cached events are replayed grouped by kind: all changes, then all renames, then
                ' all errors. Any interleaving between kinds is lost. Each cast assumes a
                ' collection holds only its own argument type. When the watcher is not raising
                ' events, the cache is neither replayed nor cleared, and the whole root is
                ' reloaded instead.
                Dim CacheItem As Object

                'Checks if the FileSystemWatcher object is turned on
                If FileWatcherRaisingEvents Then
                    'Process and discard cache content using new, cache-suppressing event handlers

                    'Parses through all file change events logged while events were paused
                    For Each CacheItem In frmMain.m_colStoredChangeEvents
                        'Loads the event at the current position in the cache into the file-system event object
                        FileEvent = CacheItem
                        'Calls the thread-safe event handler to tell the user interface what has happened
                        Me.OnChanged(Me, FileEvent)
                    Next

                    'Parses through all file rename events logged while events were paused
                    For Each CacheItem In frmMain.m_colStoredRenameEvents
                        'Loads the event at the current position in the cache into the rename-event object
                        RenameEvent = CacheItem
                        'Calls the thread-safe event handler to tell the user interface what has happened
                        Me.OnRenamed(Me, RenameEvent)
                    Next

                    'Parses through all file error events logged while events were paused
                    For Each CacheItem In frmMain.m_colStoredErrorEvents
                        'Loads the event at the current position in the cache into the file-system event object
                        ErrorEvent = CacheItem
                        'Calls the thread-safe event handler to tell the user interface what has happened
                        Me.OnError(Me, ErrorEvent)
                    Next

                    'Clears the cache
                    EmptyFileChangeCache(True)

                Else
                    'Blanket reload folder
                    BlanketReloadMultiMapRoot()

                End If

            End If

        End Set
    End Property

    ''' <summary>
    ''' The list is rebuilt before the process objects are reloaded.
    ''' </summary>
    Private Sub BlanketReloadMultiMapRoot()

        RefreshMapsList()
        RefreshVDXsInProcessObjects(True)

    End Sub

    ''' <summary>
    ''' Empties the file change cache without logging the events in any way
    ''' </summary>
    ''' <remarks>Error events are left in the cache</remarks>
    Public Sub EmptyFileChangeCache()

        'Empties the file change cache without logging the events in any way
        EmptyFileChangeCache(False)

    End Sub

    ''' <summary>
    ''' Empties the file change cache without logging the events in any way
    ''' </summary>
    ''' <param name="blnClearErrorCache">Sets whether to clear the error cache or leave it intact</param>
    Public Sub EmptyFileChangeCache(ByVal blnClearErrorCache As Boolean)

        ' Items are removed from Count down to 1 because Collection indices start at 1. Removing
        ' from the end keeps the indices still to be visited valid. Counting upwards would shift
        ' later items into positions already passed.
        Dim intLastCacheItem As Integer
        Dim intCacheItem As Integer

        'Removes all items from the file change cache without logging
        'Finds the position of the last item in the cache
        intLastCacheItem = m_colStoredChangeEvents.Count

        'Parses through all events logged while events were paused, in reverse order
        For intCacheItem = intLastCacheItem To 1 Step -1
            'Removes the event from the cache
            m_colStoredChangeEvents.Remove(intCacheItem)
        Next

        'Removes all items from the rename cache without logging
        'Finds the position of the last item in the cache
        intLastCacheItem = m_colStoredRenameEvents.Count

        'Parses through all events logged while events were paused, in reverse order
        For intCacheItem = intLastCacheItem To 1 Step -1
            'Removes the event from the cache
            m_colStoredRenameEvents.Remove(intCacheItem)
        Next

        'Checks if the caller wants the error cache emptied as well
        If blnClearErrorCache Then
            'Finds the position of the last item in the cache
            intLastCacheItem = m_colStoredErrorEvents.Count

            'Parses through all events logged while events were paused, in reverse order
            For intCacheItem = intLastCacheItem To 1 Step -1
                'Removes the event from the cache
                m_colStoredErrorEvents.Remove(intCacheItem)
            Next
        End If

    End Sub

#End Region

    Private Sub mnugenerateProcessHierarchy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGenerateProcessHierarchy.Click, tbarGenerateProcessHierarchy.Click


        'Written     : 5 February 2015
        'Modified    :
        'Arguments   : Accepts the Sender object and any associated Event Arguments
        'Returns     : None
        'Description : Entry point to IT infrastructure for generating a process hierarchy map
        '              
        '              Launches File Save dialog to determine the location and file name to use for this map
        '              Opens the requested VDX file in Visio and prepares it for generating the process hierarchy
        '              
        '              Uses clsProcessHierarchy to populate objects and pass to ProcessHierarchyViewer component
        '              
        '              Returns control to Process Navigator which automatically detects the new VDX file and adds it
        '              to the MultiMap Root.  The user can relatively easily add just the process hierarchy to the Solution
        '              via Ad Hoc Reporting.

        'Hours Modified: 0.5

        Dim ProcessHierarchy As clsProcessHierarchy
        Dim strFullPath As String

        ' Interaction is switched off for the whole operation. Because the Try catches every
        ' exception, the re-enable at the end is always reached.
        EnableInteraction(False)

        ' Only maps are counted. Loaded hierarchies, charts or diagrams alone do not allow
        ' generation.
        Try
            'Only generate a process hierarchy if there is at least one map to analyse
            If gProcessObjects.Maps.Count > 0 Then

                'Prepares the target location for the process hierarchy VDX file
                Dim strVDXPath As String = VisioSupport.EnsureVisioVersionSpecifcFileExtension(
                    RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                                "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Process Hierarchy Path", ""))

                'Identifies where to save the Process Hierarchy VDX file
                strFullPath = DefInstance.GetFile("Specify Target VDX File", ProcessNavigatorConstants.trFileType.intVisioVDXFiles, 0, ProcessNavigatorConstants.trdlgType.intsave, strVDXPath, False)

                ' An empty result from the dialog means the user cancelled, so nothing is written
                ' to the registry. The path is saved before generation starts, so it is remembered
                ' even if generation fails.
                If strFullPath <> "" Then

                    'Stores details of the file location
                    RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, _
                                                 "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                                                 "Last Process Hierarchy Path", _
                                                 strFullPath)

                    'Initialises a new clsProcessHierarchy object
                    ProcessHierarchy = New clsProcessHierarchy

                    'Passes the location of the VDX file to the object for process hierarchy generation
                    ProcessHierarchy.FullPathAndFileName = strFullPath

                    ' An empty path after assignment counts as a cancel and starts the handler
                    ' again. The nested call runs its own EnableInteraction and CancelCompleted
                    ' before this call finishes.
                    If ProcessHierarchy.FullPathAndFileName <> "" Then

                        Call ProcessHierarchy.GenerateProcessHierarchy(True)

                    Else
                        'The empty path is a Cancel state, so loop back to the start
                        mnugenerateProcessHierarchy_Click(sender, e)

                    End If

                End If

            Else
                gEventProgress.ReportEvent("Please load at least one map before generating the process hierarchy.")

            End If

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error has occurred generating the process hierarchy.", ex)

        End Try

        gEventProgress.CancelCompleted()

        EnableInteraction(True)

    End Sub

End Class
