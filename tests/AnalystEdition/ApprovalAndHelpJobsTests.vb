Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit

' Part 001, approval and the help menu, behind the licence check as frmMain runs them.
<Collection("AnalystEdition")>
Public Class ApprovalAndHelpJobsTests
    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so each test gets its own temp
    ''' folder, named with a fresh GUID, and no test sees another test's maps.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvx26_" & Guid.NewGuid().ToString("N"))

    <Fact>
    Public Sub LockForApprovalTaskHoldsTheMapAndToolsUnlockReleasesIt()
        ' Capitals in the path: the task finds the file as it is spelt.
        Dim strMap As String = MakeMap(Path.Combine(mFolder, "Approval"), "Order.vsdx", {"Approve order"}, {"Order"})
        ' The task file names the map in Filenames exactly as MakeMap returned it, so the path
        ' keeps the capitals of "Approval" and "Order.vsdx".
        Dim strTasks As String = Path.Combine(mFolder, "tasks.xml")
        File.WriteAllText(strTasks, "<ProcessNavigator><TaskSets><TaskSet Name=""Approve"">" &
                          "<Task Type=""LOCKFORAPPROVAL"" Filenames=""" & strMap & """/></TaskSet></TaskSets></ProcessNavigator>")
        ' The task runner finds its task definition file through this current-user registry value,
        ' so the value is set before RunTasks and deleted again in Finally.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").SetValue("Task Definition File", strTasks)
        Try
            ' Tools > Run Task Set, as frmMain.RunTaskSet runs the set picked; the map list's file
            ' watcher then reloads the saved map, which runs its load-time actions.
            LoadMaps(mFolder)
            Dim objTaskManager As New clsTaskManager
            ' Only /TaskSet: is given, so the set "Approve" is read from the file named in the
            ' registry value set above.
            objTaskManager.CommandLine = "/TaskSet:""Approve"""
            objTaskManager.StartDateTime = Now
            objTaskManager.RunTasks()
            ' LoadStatus is read only after the watcher has reloaded the map with
            ' UndergoingApproval True; an earlier read could still see the map as it was before
            ' the lock was saved.
            Assert.True(WatcherReloads(strMap, True))
            Assert.Equal(ProcessNavigatorConstants.enumLoadStatus.trLockedForApproval, gProcessObjects.Maps.Item(strMap).LoadStatus)

            ' Tools > Unlock Selected Maps Pending Approval.
            mdlMain.gfrmMainMDI.mnuToolsUnlock.PerformClick()
            ' The unlock is checked the same way: the map must be reloaded from its file with
            ' UndergoingApproval now False.
            Assert.True(WatcherReloads(strMap, False))
        Finally
            ' DeleteValue with False does not throw when the value is already gone, so this
            ' cleanup works whether or not the test got as far as setting it.
            Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").DeleteValue("Task Definition File", False)
            CloseMainForm()
        End Try
    End Sub

    ''' <summary>
    ''' Tears down after a test that used the main form: every map and process hierarchy is
    ''' unloaded, then the form's private model field is set to Nothing through reflection.
    ''' </summary>
    Private Shared Sub CloseMainForm()
        Dim frm As frmMain = mdlMain.gfrmMainMDI
        UnloadMaps()
        ' The disposed form would go on answering gProcessObjects' events.
        If frm IsNot Nothing Then GetType(frmMain).GetProperty("mobjProcessModel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frm, Nothing)
    End Sub

    ''' <summary>
    ''' Polls for up to ten seconds and returns False if that deadline passes first. DoEvents pumps
    ''' the message loop so that the file watcher's reload can run on this thread while the loop
    ''' waits.
    ''' </summary>
    Private Function WatcherReloads(ByVal strMap As String, ByVal blnUndergoingApproval As Boolean) As Boolean
        Dim dteEnd As Date = Now.AddSeconds(10)
        ' AndAlso short-circuits, so Item is only asked for once IsLoaded is True.
        Do Until gProcessObjects.Maps.IsLoaded(strMap) AndAlso gProcessObjects.Maps.Item(strMap).UndergoingApproval = blnUndergoingApproval
            If Now > dteEnd Then Return False
            Application.DoEvents()
        Loop
        Return True
    End Function

    <Fact>
    Public Sub HelpMenuShowsTheAboutBoxAndTheActivationStatus()
        Dim strVersion As String = Nothing
        Dim blnActivationSeen As Boolean = False
        ' The About box and the activation window are modal, so PerformClick does not return while
        ' they are open. This Windows Forms timer ticks on the UI thread inside the modal loop,
        ' records what each window showed and closes it.
        Dim tmrCloser As New Timer With {.Interval = 200}
        AddHandler tmrCloser.Tick, Sub()
                                       ' ToList copies OpenForms first, because closing a form
                                       ' while enumerating the live collection would change that
                                       ' collection.
                                       For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If TypeOf frm Is frmAbout Then
                                               strVersion = CType(frm, frmAbout).lblVersion.Text
                                               frm.Close()
                                           ElseIf frm.GetType().Name = "frmActivation" Then
                                               blnActivationSeen = True
                                               frm.Close()
                                           End If
                                       Next
                                   End Sub
        LoadMaps(mFolder)
        tmrCloser.Start()
        Try
            mdlMain.gfrmMainMDI.mnuHelpAbout.PerformClick()
            mdlMain.gfrmMainMDI.mnuActivationStatus.PerformClick()
        Finally
            tmrCloser.Stop()
            CloseMainForm()
        End Try
        ' EndsWith allows text before the version in the label, but its end must be the
        ' major.minor.build of the assembly that holds frmAbout.
        Assert.EndsWith(GetType(frmAbout).Assembly.GetName().Version.ToString(3), strVersion)
        Assert.True(blnActivationSeen)
    End Sub

    <Fact>
    Public Sub GettingStartedAndFeedbackHandTheirPagesToTheOpener()
        ' The log is cleared so that only the pages opened by the two clicks below are read back.
        OpenerLog.Clear()
        LoadMaps(mFolder)
        Try
            mdlMain.gfrmMainMDI.mnuHelpGettingStarted.PerformClick()
            mdlMain.gfrmMainMDI.mnuFeedback.PerformClick()
        Finally
            CloseMainForm()
        End Try
        Dim strOpened As String() = OpenerLog.Opened(2)
        ' The page under the name this system lists it by.
        Dim strPage As String = strOpened.First(Function(l) l.EndsWith("GettingStarted.htm"))
        ' Directory.GetFiles lists the names as they are stored on disk, so this holds only if a
        ' file with exactly that spelling is in the folder.
        Assert.Contains(strPage, Directory.GetFiles(Path.GetDirectoryName(strPage)))
        Assert.Contains("https://support.example/submit/18/feedback", strOpened)
    End Sub

End Class
