' Keeps the maps list view, the checkboxes on its items and the set of loaded maps in step, and
' handles the menus, keys and layout around them. A user click or Space press sets a trigger flag,
' lvwMaps_ItemChecked records the new state and starts timTimer, and the tick copies that state to
' every selected item before SyncLoadStatusWithCheckStatus loads or deletes the maps whose
' checkbox now differs from their load state. The reverse direction,
' SyncCheckStatusWithLoadStatus, resets each checkbox from the load state after a refresh or a
' cancelled load. RefreshMapsList rebuilds the list from the multi-map root, and SetUpFileWatcher
' watches that root for map and lock-file changes.
#Region " Imports "

Imports System.IO
Imports System.Configuration
Imports Microsoft.Win32
Imports System.Deployment
Imports System.Threading
Imports ADODB
Imports System.Drawing.Printing

Imports Renvarex.ProcessNavigator.Common.Helper.RegistryInterface
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects.Properties
Imports Renvarex.DataAccess
Imports Renvarex.ProcessNavigator.MappingEdition.Forms


#End Region

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Fields "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Makes the loaded set match a snapshot: each listed file the snapshot lacks is deleted from
    ''' gProcessObjects, and each file it contains is loaded with maps, hierarchies, E2E diagrams
    ''' and planning charts. The list is rebuilt first only when the file watcher is not raising
    ''' events.
    ''' </summary>
    Friend Sub RevertLoadStatusToSnapshot(ByVal encSnapshot As Encyclopaedia)
        If Not FileWatcherRaisingEvents Then RefreshMapsList()
        ' Remove everything not in snapshot.
        gEventProgress.RaiseProgressBegin("Adjusting Processing Scope", lvwMaps.Items.Count, MessageStatus.trLow, True)
        ' Painting is suspended only for lists of more than 20 items.
        If lvwMaps.Items.Count > 20 Then lvwMaps.BeginUpdate()
        Dim strFileName As String
        For Each lstItem As ListViewItem In lvwMaps.Items
            strFileName = CreateFileNameFromListView(lstItem)
            If Not encSnapshot.Contains(strFileName) Then
                gProcessObjects.ProcessObjectsDeleteVDX(strFileName)
            Else
                ProcessObjectsLoadVDX(strFileName, ProcessObjectsLoadOptions.LoadMaps Or ProcessObjectsLoadOptions.LoadProcessHierarchies Or ProcessObjectsLoadOptions.LoadE2EDiagrams Or ProcessObjectsLoadOptions.LoadPlanningCharts)
            End If
            ' Lets the progress display and other queued messages run between files.
            ProcessNavigatorSupport.DoEvents()

            ' Files kept in mIncorrectFileExtensions get their own status, whether or not the
            ' snapshot held them.
            If mIncorrectFileExtensions.Contains(strFileName.ToLower) Then
                SetMapLoadStatus(lstItem, enumLoadStatus.trIncorrectFileExtension)
            End If
            gEventProgress.RaiseProgressIncrement(strFileName, MessageStatus.trLow, Nothing)
        Next
        lvwMaps.EndUpdate()
        gEventProgress.RaiseProgressEnd("Finished Adjusting Processing Scope", MessageStatus.trLow, False)
    End Sub

    Private Sub sbarSupportForum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbarSupportForum.Click
        Try
            ' Any failure opening the page goes to the form's exception sink rather than escaping
            ' the click handler.
            Call ProcessNavigatorSupport.OpenWebPage(enumWebPage.trWebSupportForum, True)
        Catch objExcep As Exception
            Call mEventProgressSink_ProgressException("Error loading support forum.", objExcep)
        End Try
    End Sub

    Private Sub mnuProjectXML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProjectXML.Click, tbarExportToProject.Click
        ' Interaction stays off for as long as the modal export dialog is open and is turned back
        ' on after any error.
        Call EnableInteraction(False)
        Try
            Dim frmProjectXML As New frmExportToProject()
            frmProjectXML.ShowDialog(Me)
        Catch objExcep As Exception
            gEventProgress.RaiseUnanticipatedException("Error exporting to Project.", objExcep)
        End Try
        ' Clear refresh map registration
        gEventProgress.CancelCompleted()
        Call EnableInteraction(True)
    End Sub

    Private Sub chkPasswordProtectMap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPasswordProtectMap.CheckedChanged
        Try
            ' Only the Checked state enables the settings group; Unchecked and Indeterminate both
            ' disable it.
            If chkPasswordProtectMap.CheckState = CheckState.Checked Then
                grpPasswordSettings.Enabled = True
            Else
                grpPasswordSettings.Enabled = False
            End If
        Catch objExcep As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred in setting password protection on a map.", objExcep)
        End Try
        ' Clear refresh map registration
        gEventProgress.CancelCompleted()
    End Sub

    ''' <summary>
    ''' Sets each checkbox from the actual load state, the reverse of SyncLoadStatusWithCheckStatus.
    ''' A file listed in mIncorrectFileExtensions counts as loaded, so its box stays checked.
    ''' </summary>
    Private Sub SyncCheckStatusWithLoadStatus()
        Dim strFileName As String = ""
        Dim blnLoaded As Boolean
        EnableInteraction(False)
        gEventProgress.RaiseProgressBegin("Confirming load status....", lvwMaps.Items.Count, MessageStatus.trLow, False)
        For Each lstItem As ListViewItem In lvwMaps.Items
            ' Reads the path from the full-path column directly rather than through
            ' CreateFileNameFromListView.
            strFileName = lstItem.SubItems(enumMapsListColumn.trFullPathAndFileName).Text
            blnLoaded = gProcessObjects.IsLoaded(strFileName) OrElse mIncorrectFileExtensions.Contains(strFileName.ToLower)
            ' Setting Checked raises ItemChecked, but lvwMaps_ItemChecked ignores it unless a
            ' mouse-down or Space press has set mblnUserTrigger, so this loop does not start a
            ' load.
            lstItem.Checked = blnLoaded
            ' Index is zero-based, so with five items the messages run from "File 0 of 5" to "File
            ' 4 of 5".
            gEventProgress.RaiseProgressIncrement("File " & lstItem.Index & " of " & lvwMaps.Items.Count, MessageStatus.trLow, Nothing)
        Next
        gEventProgress.RaiseProgressEnd("Finished loading maps", MessageStatus.trLow, False)
        EnableInteraction(True)
    End Sub

    ''' <summary>
    ''' Loads every checked map that is not loaded and deletes every loaded map that is unchecked.
    ''' It does nothing while RefreshMapsList is rebuilding the list, since the items are then being
    ''' replaced.
    ''' </summary>
    Public Sub SyncLoadStatusWithCheckStatus()
        If Not mblnRefreshingMapList Then
            Dim strFileName As String = ""
            Dim blnLoaded As Boolean
            Dim LvwItem As ListViewItem
            ' The first pass only gathers the indexes of items whose checkbox and load state
            ' differ, so the progress bar can be sized to the real work. For example, with five
            ' items where items 1 and 3 differ, UpdateList holds {1, 3} and the progress total is
            ' 2.
            Dim UpdateList As System.Collections.ObjectModel.Collection(Of Integer) = New System.Collections.ObjectModel.Collection(Of Integer)

            gEventProgress.RaiseDisplayProgressMessage("Scanning " & lvwMaps.Items.Count & " files for change in load status.", MessageStatus.trLow)
            Call EnableInteraction(False)
            For Each LvwItem In lvwMaps.Items
                ProcessNavigatorSupport.DoEvents()
                strFileName = CreateFileNameFromListView(LvwItem)
                ' A file in mIncorrectFileExtensions counts as loaded, so a checked box for it is
                ' not treated as a pending load.
                blnLoaded = gProcessObjects.IsLoaded(strFileName) OrElse _
                    mIncorrectFileExtensions.Contains(strFileName.ToLower)
                If LvwItem.Checked <> blnLoaded Then
                    UpdateList.Add(LvwItem.Index)
                End If
            Next
            If UpdateList.Count > 0 Then
                gEventProgress.RaiseProgressBegin("Loading Maps", UpdateList.Count, MessageStatus.trLow, True)
                For Each ItemIndex As Integer In UpdateList
                    ProcessNavigatorSupport.DoEvents()
                    LvwItem = lvwMaps.Items(ItemIndex)
                    strFileName = CreateFileNameFromListView(LvwItem)
                    ' After a cancel the remaining items are skipped but still advance the
                    ' progress bar, so it reaches its total.
                    If gEventProgress.Cancelled = False Then
                        If LvwItem.Checked Then
                            ProcessObjectsLoadVDX(strFileName, ProcessObjectsLoadOptions.LoadMaps Or ProcessObjectsLoadOptions.LoadProcessHierarchies Or ProcessObjectsLoadOptions.LoadE2EDiagrams Or ProcessObjectsLoadOptions.LoadPlanningCharts)
                        Else
                            ' Unchecking drops the file from mIncorrectFileExtensions as well; if
                            ' it stayed there it would still count as loaded and its box would be
                            ' checked again on the next sync.
                            If mIncorrectFileExtensions.Contains(strFileName.ToLower) Then
                                mIncorrectFileExtensions.Remove(strFileName.ToLower)
                            End If
                            gProcessObjects.ProcessObjectsDeleteVDX(strFileName)
                        End If
                    End If
                    gEventProgress.RaiseProgressIncrement(FileSupport.GetRelativePathFromMMR(strFileName), MessageStatus.trLow, Nothing)
                Next
                ' After a cancel, the boxes of skipped items no longer match the load state, so
                ' they are reset from it.
                If gEventProgress.Cancelled Then
                    gEventProgress.CancelCompleted()
                    Call SyncCheckStatusWithLoadStatus()
                End If
                gEventProgress.RaiseProgressEnd("Finished Loading Maps", MessageStatus.trLow, False)
            End If
            Call EnableInteraction(True)
        End If
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Applies the user's last check or uncheck to every selected item and then syncs load status.
    ''' The static flag stops a tick that fires while this one is still running, for instance during
    ''' the DoEvents calls inside the sync, from starting a second pass.
    ''' </summary>
    Private Sub timTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timTimer.Tick
        Static blnTicked As Boolean = False
        If Not blnTicked Then
            blnTicked = True
            If mblnItemsChecked Then
                ' Setting Checked here raises ItemChecked again, but mblnUserTrigger was cleared
                ' when the user's event was taken, so these programmatic changes are ignored.
                For Each LstItm As ListViewItem In lvwMaps.Items
                    If LstItm.Selected Then LstItm.Checked = mblnUserChecked
                Next

                Dim i As Integer = 0
                ' The flag is cleared before each sync; if a new user check arrives during the
                ' sync's DoEvents, lvwMaps_ItemChecked sets it again and the loop runs another
                ' sync, up to ten passes.
                While mblnItemsChecked And i < 10
                    mblnItemsChecked = False
                    ' need to allow other operations to be processed
                    i += 1
                    Call SyncLoadStatusWithCheckStatus()
                End While

            End If
            ' engage a couple of runs on the timer to hide spurious quadruple events.
            timTimer.Stop()
            blnTicked = False
        End If
    End Sub

    Private Sub lvwMaps_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwMaps.MouseDown
        ' Marks the next ItemChecked event as caused by the user rather than by code.
        mblnUserTrigger = True
    End Sub

    ''' <summary>
    ''' Acts on the first ItemChecked after a user mouse-down or Space press while item checking is
    ''' enabled, then clears the trigger so later events from the same action, or from code, are
    ''' ignored. The clicked item becomes the only selection if it was not already selected, so the
    ''' timer applies the state to it.
    ''' </summary>
    Private Sub lvwMaps_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvwMaps.ItemChecked
        If mblnUserTrigger And mblnMapsItemCheckEnabled Then
            mblnUserTrigger = False
            mblnUserChecked = e.Item.Checked
            If Not e.Item.Selected Then
                lvwMaps.SelectedItems.Clear()
                e.Item.Selected = True
            End If
            mblnItemsChecked = True
            timTimer.Start()
        End If
    End Sub

    Private Sub lvwMaps_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lvwMaps.KeyDown
        Dim strMessage As String = Nothing
        ' Do not re-enter this if the user is holding down a key
        Static KeyPressed As Boolean
        Try
            If Not KeyPressed Then
                KeyPressed = True
                ' F5 refreshes the list through the same path as the View > Refresh menu.
                If e.KeyCode = System.Windows.Forms.Keys.F5 Then mnuViewRefresh_Click(Nothing, Nothing)
                If e.KeyCode = System.Windows.Forms.Keys.Space Then
                    ' Allows synchronous checkstate change
                    ' when spacebar pressed instead of
                    '   mouse moving between clicks
                    mblnUserTrigger = True
                End If
                KeyPressed = False
            End If
        Catch objExcep As Exception
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.A
                    If e.Control Then
                        strMessage = "An error occurred when trying to select all maps in the list."
                    End If
                Case System.Windows.Forms.Keys.F5
                    strMessage = "An error occurred when trying to refresh the maps list."
                Case Else
                    strMessage = "An error occurred when processing keystrokes."
            End Select
            gEventProgress.RaiseUnanticipatedException(strMessage, objExcep)
            ' Clearing the flag after a failure stops one exception from blocking every later key
            ' press.
            KeyPressed = False
        End Try
        ' Clear refresh map registration
        gEventProgress.CancelCompleted()
    End Sub

    Private Sub mnuXMLCatalogue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuXMLCatalogue.Click, tbarExportToXMLCatalogue.Click
        Call EnableInteraction(False)
        Try
            ' The export needs at least one loaded map; otherwise the user gets a message and no
            ' dialog is shown.
            If gProcessObjects.Maps.Count > 0 Then
                Me.SaveFileDialog1.Title = "Specify Process Navigator XML Catalogue File"
                Me.SaveFileDialog1.DefaultExt = "xml"
                Me.SaveFileDialog1.Filter = "XML|*.xml"
                Me.SaveFileDialog1.OverwritePrompt = True
                Me.SaveFileDialog1.FileName = ""
                ' read previously selected path and default to that.
                Me.SaveFileDialog1.FileName = CStr(ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last XML Catalogue Path", ""))
                If Me.SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    If Me.SaveFileDialog1.FileName <> "" Then
                        ' store selected path
                        WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last XML Catalogue Path", Me.SaveFileDialog1.FileName)
                        ' File-in-use and read-only failures are reported as anticipated with a
                        ' specific message; any other error reaches the outer handler as
                        ' unanticipated.
                        Try
                            gProcessObjects.WriteXMLCatalogue(Me.SaveFileDialog1.FileName)
                        Catch objExcep As System.IO.IOException
                            gEventProgress.RaiseAnticipatedExceptionFromString("The target file " & Me.SaveFileDialog1.FileName & " cannot be written to. It may be in use by another application.", objExcep.Message)
                        Catch objExcep As System.UnauthorizedAccessException
                            gEventProgress.RaiseAnticipatedExceptionFromString("The target file " & Me.SaveFileDialog1.FileName & " cannot be written to. It may be read-only.", objExcep.Message)
                        End Try
                    End If
                End If
            Else
                gEventProgress.ReportEvent("Please load at least one map before running an export to XML.", enumMessageType.trException)
            End If
        Catch objExcep As Exception
            gEventProgress.RaiseUnanticipatedException("An error has occurred generating XML.", objExcep)
        End Try
        ' Clear refresh map registration
        gEventProgress.CancelCompleted()
        Call EnableInteraction(True)
    End Sub

#End Region

#Region " Methods "

    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Closing the main form ends the whole application, along with any other forms still open.
        Application.Exit()
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' No layout is applied while the form is still initialising.
        If IsInitialising = False Then
            ' Raising mblnIsResizing while the split is set stops splInfoException_SplitterMoved
            ' from recomputing the stored ratio from a programmatic move.
            mblnIsResizing = True
            Call SetInfoExceptionSplit()
            mblnIsResizing = False
        End If
    End Sub

    Private Sub SetInfoExceptionSplit()
        ' The split is stored as a fraction of the panel width, so it keeps its proportion on
        ' resize; for example a width of 800 with a ratio of 0.25 puts the splitter at 200.
        Me.splInfoException.SplitPosition = CInt(Me.pnlProgressTextWindows.Width * msglInfoExceptionSplit)
    End Sub

    Private Sub splInfoException_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splInfoException.SplitterMoved
        ' Only moves made by the user update the ratio; moving the splitter to 300 in an 800-wide
        ' panel stores 0.375.
        If Not mblnIsResizing Then
            ' Skips a zero-width panel, which would otherwise mean dividing by zero.
            If Me.pnlProgressTextWindows.Width > 0 Then
                msglInfoExceptionSplit = CSng(Me.splInfoException.SplitPosition / Me.pnlProgressTextWindows.Width)
            End If
        End If
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Resets the run mode on every key press, then passes F5 to the list's handler only while the
    ''' maps list view is showing and marks the key handled.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ProcessNavigatorSupport.RunMode = enumRunMode.trNormal
        ' Blocks re-entry while a key is held down; the flag is cleared in both the normal and
        ' error paths.
        Static KeyPressed As Boolean
        Dim strMessage As String
        Try
            ' Do not re-enter this sub if the user is holding down a key.
            If Not KeyPressed Then
                KeyPressed = True
                Select Case e.KeyCode
                    Case System.Windows.Forms.Keys.F5
                        If Me.View = enumView.trMapsList Then
                            lvwMaps_KeyDown(sender, e)
                            e.Handled = True
                        End If
                End Select
                KeyPressed = False
            End If
        Catch objExcep As Exception
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.F5
                    strMessage = "An error occurred when trying to refresh the maps list."
                Case Else
                    strMessage = "An error occurred when processing keystrokes."
            End Select
            gEventProgress.RaiseUnanticipatedException(strMessage, objExcep)
            KeyPressed = False
        End Try
        ' Clear refresh map registration
        gEventProgress.CancelCompleted()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from disk and then sets each checkbox from the current load state, since
    ''' the rebuilt items do not carry the earlier check marks.
    ''' </summary>
    Private Sub mnuViewRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewRefresh.Click
        Call EnableInteraction(False)
        Try
            RefreshMapsList()
            ' Sync the current load status with check status of all maps.
            Call SyncCheckStatusWithLoadStatus()
        Catch objExcep As Exception
            gEventProgress.RaiseUnanticipatedException("Error while refreshing. Please ensure that all folder/file move operations have been completed then re-try.", objExcep)
        End Try
        ' Clear refresh map registration
        gEventProgress.CancelCompleted()
        Call EnableInteraction(True)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Reads the registry value once and caches it in the nullable field; the setter updates the
    ''' cache and writes through to the registry, so later reads never go back to the registry.
    ''' </summary>
    Friend Property AdvancedMode As Boolean
        Get
            If Not _AdvanceMode.HasValue Then
                _AdvanceMode = CBool(ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Run in Business Analyst Mode", False))
            End If
            Return _AdvanceMode.Value
        End Get
        Set(ByVal value As Boolean)
            _AdvanceMode = value
            WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Run in Business Analyst Mode", value)
        End Set
    End Property

#End Region

#Region " Methods "

    Private Sub EnableVisio2013VSDMUpgrade()
        ' The upgrade menu and its separator appear only when VDX files were found, the registered
        ' Visio version is 15 or later, and advanced mode is on.
        Dim blnEnable As Boolean = HasVDXFiles AndAlso CInt(VisioSupport.GetRegisteredVisioVersion()) >= 15 AndAlso AdvancedMode
        mnuVSDMUpgrade.Visible = blnEnable
        mnuUpgradeSeperator.Visible = blnEnable
    End Sub

    ''' <summary>
    ''' Rebuilds the maps list from the multi-map root using the include and exclude scope settings
    ''' stored in the registry. The Finally block clears mblnRefreshingMapList even if the rebuild
    ''' throws, so SyncLoadStatusWithCheckStatus is never left blocked.
    ''' </summary>
    Private Sub RefreshMapsList()
        Try
            mblnRefreshingMapList = True
            Dim strExclude As String = ""
            Dim strInclude As String = ""
            strExclude = CStr(ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "SetScopeByExclude", ""))
            strInclude = CStr(ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "SetScopeByInclude", ""))
            ' Resetting HasVDXFiles and the upgrade menu first hides the menu while the list is
            ' rebuilt.
            HasVDXFiles = False
            EnableVisio2013VSDMUpgrade()
            lvwMaps.Items.Clear()
            ' The sorter is detached while items are added, so the list is not re-sorted on every
            ' insertion, and it is put back once adding is done.
            Dim objSorter As ListViewItemComparer = CType(lvwMaps.ListViewItemSorter, ListViewItemComparer)
            lvwMaps.ListViewItemSorter = Nothing
            If FileSupport.PathExists(ProcessNavigatorSupport.MultiMapRoot(True)) Then
                lvwMaps.BeginUpdate()
                Try
                    imgLoading.Visible = True
                    AddMaps(ProcessNavigatorSupport.MultiMapRoot(True), strExclude, strInclude)
                    lvwMaps.SelectedItems.Clear()
                Finally
                    imgLoading.Visible = False
                    lvwMaps.EndUpdate()
                    lvwMaps.ListViewItemSorter = objSorter
                End Try
                ' Unlike EnableVisio2013VSDMUpgrade, this notice does not depend on advanced mode;
                ' its text tells the user to turn advanced mode on.
                If HasVDXFiles AndAlso CInt(VisioSupport.GetRegisteredVisioVersion()) >= 15 Then
                    gEventProgress.RaiseAnticipatedExceptionFromString("One or more maps need upgrading.", "The multi-map root contains one or more Visio 2003-2010 VDX files that need upgrading to Visio 2013-2016 VSDM files. You can upgrade these files by selecting Multi-Map > Upgrade maps to Visio 2013-2016 VSDM from the menu with Advanced Mode turned on.")
                End If
            Else
                ' A missing root leaves the list empty and is reported as an anticipated error
                ' rather than thrown.
                gEventProgress.RaiseAnticipatedExceptionFromString("The registered Multi-Map root doesn't exist. Specify a valid root from Tools > Options.", "Invalid Multi-Map Root")
            End If
            lvwMaps.ListViewItemSorter = objSorter
            tabpageProcessingScope.Text = "Processing Scope for " & ProcessNavigatorSupport.MultiMapRoot(True)
        Finally
            mblnRefreshingMapList = False
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: the list is built first, then the process objects are refreshed, then the
    ''' root is watched for changes.
    ''' </summary>
    Friend Sub InitialiseMapsList()
        RefreshMapsList()
        RefreshVDXsInProcessObjects(False)
        SetUpFileWatcher()
    End Sub

    ''' <summary>
    ''' Creates two watchers on the multi-map root, one for map files and one for lock files, each
    ''' raising its events on the form's thread. Each has its own try block, so a failure with the
    ''' first does not stop the second from being set up.
    ''' </summary>
    Private Sub SetUpFileWatcher()
        Try
            ' Detaching the handlers and disposing the old watcher before replacing it means a
            ' repeat call does not deliver each file event twice.
            If mWatcher IsNot Nothing Then
                RemoveHandler mWatcher.Changed, AddressOf OnChanged
                RemoveHandler mWatcher.Created, AddressOf OnChanged
                RemoveHandler mWatcher.Deleted, AddressOf OnChanged
                RemoveHandler mWatcher.Renamed, AddressOf OnRenamed
                RemoveHandler mWatcher.Error, AddressOf OnError
                mWatcher.Dispose()
                mWatcher = Nothing
            End If
            mWatcher = New FileSystemWatcher()
            ' Marshals watcher events onto the UI thread so the handlers can update the list view
            ' directly.
            mWatcher.SynchronizingObject = Me
            AddHandler mWatcher.Changed, AddressOf OnChanged
            AddHandler mWatcher.Created, AddressOf OnChanged
            AddHandler mWatcher.Deleted, AddressOf OnChanged
            AddHandler mWatcher.Renamed, AddressOf OnRenamed
            AddHandler mWatcher.Error, AddressOf OnError
            ' Setting Path to a folder that does not exist throws ArgumentException, which is
            ' caught below and reported.
            mWatcher.Path = ProcessNavigatorSupport.MultiMapRoot(True)
            mWatcher.IncludeSubdirectories = True
            mWatcher.NotifyFilter = NotifyFilters.FileName Or NotifyFilters.DirectoryName Or NotifyFilters.LastWrite
            ' The pattern depends on the registered Visio version: four-letter extensions
            ' starting with vsd for version 15 or later, and VDX otherwise. Mono compares a
            ' watcher's Filter in one letter case only, so the watcher sees every file and the
            ' handlers match the pattern in any letter case, as Windows does.
            If CInt(VisioSupport.GetRegisteredVisioVersion()) >= 15 Then
                mstrWatcherFilter = "*.VSD?"
            Else
                mstrWatcherFilter = "*.VDX"
            End If
            ' Events start only after every property and handler is in place.
            mWatcher.EnableRaisingEvents = True
        Catch objExcep As ArgumentException
            gEventProgress.RaiseAnticipatedExceptionFromString("The Multi-Map root cannot be monitored for changes in the file system.", "Cannot Initialise File Watcher for " & ProcessNavigatorSupport.MultiMapRoot(True))
        Catch objExcep As FileNotFoundException
            gEventProgress.RaiseAnticipatedExceptionFromString("The Multi-Map root cannot be monitored for changes in the file system.", "Cannot Initialise File Watcher for " & ProcessNavigatorSupport.MultiMapRoot(True))
        End Try
        Try
            If mLockFileWatcher IsNot Nothing Then
                RemoveHandler mLockFileWatcher.Created, AddressOf OnLockFileChanged
                RemoveHandler mLockFileWatcher.Deleted, AddressOf OnLockFileChanged
                RemoveHandler mLockFileWatcher.Error, AddressOf OnLockFileError
                mLockFileWatcher.Dispose()
                mLockFileWatcher = Nothing
            End If
            ' The lock-file watcher reports only files ending in .~txt being created or deleted.
            mLockFileWatcher = New FileSystemWatcher()
            mLockFileWatcher.SynchronizingObject = Me
            AddHandler mLockFileWatcher.Created, AddressOf OnLockFileChanged
            AddHandler mLockFileWatcher.Deleted, AddressOf OnLockFileChanged
            AddHandler mLockFileWatcher.Error, AddressOf OnLockFileError
            mLockFileWatcher.Path = ProcessNavigatorSupport.MultiMapRoot(True)
            mLockFileWatcher.IncludeSubdirectories = True
            mLockFileWatcher.NotifyFilter = NotifyFilters.FileName Or NotifyFilters.DirectoryName Or NotifyFilters.LastWrite
            mLockFileWatcher.Filter = "*.~txt"
            ' Any failure setting up the lock-file watcher is ignored, and the form runs on
            ' without it.
            mLockFileWatcher.EnableRaisingEvents = True
        Catch objExcep As Exception
        End Try
    End Sub

#End Region

End Class
