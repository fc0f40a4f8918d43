Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

' Part 001: the logging switches of the start, the map list (load and unload by tick,
' refresh, file watchers, context menu), new Visio and Excel processes, save and enable in Visio, and
' the default matching-rules and process-metrics files; behind the licence check, as frmMain runs them.
<Collection("AnalystEdition")>
Public Class StartAndMapListTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, named with a fresh GUID. Maps
    ''' one test writes never meet another test's, and the map list loaded from the folder holds
    ''' only this test's files.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvxstart_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mcolProblems As New List(Of String)
    ''' <summary>
    ''' The two handlers are kept in fields so that Dispose can remove these same delegate
    ''' instances. A RemoveHandler given a new lambda would detach nothing, and problems would pile
    ''' up on the shared progress objects across tests.
    ''' </summary>
    Private ReadOnly mOnException As HelperEventProgress.ProgressExceptionEventHandler = Sub(s, ex) mcolProblems.Add(s & ": " & ex.ToString())
    Private ReadOnly mOnExceptionFromString As HelperEventProgress.ProgressExceptionFromStringEventHandler = Sub(s, d) mcolProblems.Add(s & ": " & d)

    Public Sub New()
        Directory.CreateDirectory(mFolder)
        ' Each test starts on a main form of its own, as Main makes it (LoadMaps makes a new one).
        If mdlMain.gfrmMainMDI IsNot Nothing Then mdlMain.gfrmMainMDI.Dispose()
        ' Exceptions are reported through both the global progress object and the process objects'
        ' own. Hooking both gathers every reported problem into mcolProblems, which most tests
        ' assert empty at the end.
        For Each objEventProgress As HelperEventProgress In {gEventProgress, gProcessObjects.EventProgress}
            AddHandler objEventProgress.ProgressException, mOnException
            AddHandler objEventProgress.ProgressExceptionFromString, mOnExceptionFromString
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The handlers come off before the maps are unloaded. Anything reported during teardown is
        ' therefore not added to a list that no test reads any more.
        For Each objEventProgress As HelperEventProgress In {gEventProgress, gProcessObjects.EventProgress}
            RemoveHandler objEventProgress.ProgressException, mOnException
            RemoveHandler objEventProgress.ProgressExceptionFromString, mOnExceptionFromString
        Next
        ' The shared gProcessObjects is left with no loaded maps and no Visio, so the next test in
        ' the collection starts from the same state.
        UnloadMaps()
        gProcessObjects.CloseVisio()
    End Sub

    <Fact>
    Public Sub LoggingSwitchesWriteTheTaggedActionLogAndNameTheAuditTrail()
        ' A scheduled run with every logging switch: its one task fails on a transform that is no
        ' stylesheet, and the action log holds that on one line behind the /I: tag.
        File.WriteAllText(Path.Combine(mFolder, "source.xml"), "<a/>")
        ' The file is well-formed XML with no stylesheet root. This is what makes the single
        ' APPLYTRANSFORM task fail at its transform.
        File.WriteAllText(Path.Combine(mFolder, "report.xsl"), "<notastylesheet/>")
        ' Source, transform and target are absolute paths. The task file itself is named
        ' relatively on the command line and is found through the working directory set below.
        File.WriteAllText(Path.Combine(mFolder, "tasks.xml"), String.Format("<ProcessNavigator><TaskSets><TaskSet Name=""Nightly""><Task Type=""APPLYTRANSFORM"" Source=""{0}"" Transform=""{1}"" Target=""{2}""/></TaskSet></TaskSets></ProcessNavigator>",
                                                                           Path.Combine(mFolder, "source.xml"), Path.Combine(mFolder, "report.xsl"), Path.Combine(mFolder, "report.html")))
        ' The Analyst Edition assembly runs as a separate mono process. The asserts below show
        ' that /I:RUN42 prefixes the lines of the /P: progress log and the /A: action log, and
        ' that /T: names the audit trail file.
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" /TaskSet:Nightly /TaskFile:tasks.xml /P:progress.log /A:action.log /T:audit.xml /I:RUN42", GetType(frmMain).Assembly.Location))
        psi.UseShellExecute = False
        psi.WorkingDirectory = mFolder
        ' With HOME pointed at mFolder, Mono's registry emulation writes its values.xml under
        ' mFolder/.mono, which is where the search below finds it. DISPLAY is removed so the run
        ' has no display to use.
        psi.EnvironmentVariables("HOME") = mFolder
        psi.EnvironmentVariables.Remove("DISPLAY")
        Using prc As Diagnostics.Process = Diagnostics.Process.Start(psi)
            ' WaitForExit(90000) returns False if the run has not ended within 90 seconds, and the
            ' test fails there.
            Assert.True(prc.WaitForExit(90000))
        End Using
        Dim strActions As String() = File.ReadAllLines(Path.Combine(mFolder, "action.log"))
        Assert.Contains(strActions, Function(l) l.StartsWith("RUN42 ") AndAlso l.Contains("An unanticipated exception occurred processing a task."))
        Assert.StartsWith("RUN42 ", File.ReadAllLines(Path.Combine(mFolder, "progress.log"))(0))
        ' The Analyst Edition raises no audit packets itself: /T: turns the trail on and names its
        ' file for this and later runs.
        Dim xmlValues As New XmlDocument
        ' The registry key is stored as a values.xml in a folder whose path carries the key name.
        ' Single throws if no file, or more than one, matches.
        xmlValues.Load(Directory.GetFiles(Path.Combine(mFolder, ".mono"), "values.xml", SearchOption.AllDirectories).Single(Function(f) f.ToLower().Contains("analyst edition")))
        Assert.Equal("audit.xml", xmlValues.SelectSingleNode("//value[@name='Audit Trail']").InnerText)
        Assert.True(CBool(xmlValues.SelectSingleNode("//value[@name='Log Audit Trail to XML File']").InnerText))
    End Sub

    <Fact>
    Public Sub TickingLoadsAMapAndLoadAllAndUnloadAllLoadAndUnloadEveryMap()
        Dim strOrder As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"})
        Dim strInvoice As String = MakeMap(Path.Combine(mFolder, "Finance"), "invoice.vsdx", {"Send invoice"}, {"Invoice"})
        LoadMaps(mFolder)
        Dim frm As frmMain = mdlMain.gfrmMainMDI

        ' Edit > Unload All: every row unticked, every map unloaded.
        frm.mnuEditUnloadAll.PerformClick()
        ' Unloading may finish after the click returns, so the state is polled with WaitFor, which
        ' keeps the message loop running.
        Assert.True(WaitFor(Function() Not gProcessObjects.Maps.IsLoaded(strOrder) AndAlso Not gProcessObjects.Maps.IsLoaded(strInvoice)))
        Assert.All(frm.lvwMaps.Items.Cast(Of ListViewItem)(), Sub(lvi) Assert.False(lvi.Checked))

        ' A click on one row's box loads that map only.
        Dim lviOrder As ListViewItem = Row(strOrder)
        ' The protected OnMouseDown is raised by reflection at point (5,5) before the box is
        ' ticked. The form thus sees a mouse press ahead of the check change, as a real click on
        ' the box gives it.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.lvwMaps, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
        lviOrder.Checked = True
        Assert.True(WaitFor(Function() gProcessObjects.Maps.IsLoaded(strOrder)))
        ' Ticking one row loads that map alone; the other row's map stays unloaded.
        Assert.False(gProcessObjects.Maps.IsLoaded(strInvoice))

        ' Edit > Load All.
        frm.mnuEditLoadAll.PerformClick()
        Assert.True(WaitFor(Function() gProcessObjects.Maps.IsLoaded(strInvoice)))
        Assert.Empty(mcolProblems)
    End Sub

    <Fact>
    Public Sub TheMapListFollowsMapsAddedChangedAndDeletedOnDisk()
        Dim strOrder As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"})
        ' This second map has the same file name but lives in a sibling folder outside mFolder, so
        ' it is never listed. It serves only as a two-activity replacement for order.vsdx.
        Dim strTwoActivities As String = MakeMap(mFolder & "_other", "order.vsdx", {"Approve order", "Ship order"}, {"Order"})
        LoadMaps(mFolder)
        Dim frm As frmMain = mdlMain.gfrmMainMDI

        ' A map copied into the root is listed; a loaded map written over is read again.
        Dim strInvoice As String = Path.Combine(mFolder, "invoice.vsdx")
        File.Copy(strOrder, strInvoice)
        Assert.True(WaitFor(Function() Row(strInvoice) IsNot Nothing))
        ' Overwriting is allowed here. The activity count of 2 tells the reloaded content apart
        ' from the original map's single activity.
        File.Copy(strTwoActivities, strOrder, True)
        Assert.True(WaitFor(Function() gProcessObjects.Maps.IsLoaded(strOrder) AndAlso gProcessObjects.Maps.Item(strOrder).Activities.Count = 2))

        ' A deleted map leaves the list once the deletes have settled.
        File.Delete(strInvoice)
        ' The wait is 20 seconds instead of the default 10, because the row goes only after the
        ' deletes have settled.
        Assert.True(WaitFor(Function() Row(strInvoice) Is Nothing, 20))
        Assert.Empty(mcolProblems)
    End Sub

    <Fact>
    Public Sub SavingALoadedVsdmMapHasTheWatcherReloadItOnce()
        ' Generated maps are named *.VSDM.
        Dim strMap As String = MakeMap(mFolder, "order.VSDM", {"Approve order"}, {"Order"})
        LoadMaps(mFolder)
        Dim intReloads As Integer = 0
        ' Only the exact reload message for this map's path is counted; every other message is
        ' ignored.
        Dim onMessage As HelperEventProgress.ProgressDisplayMessageEventHandler = Sub(s, l) If s = strMap & " has been modified. Reloading from disk." Then intReloads += 1
        AddHandler gEventProgress.ProgressDisplayMessage, onMessage
        Try
            ' The user saves it in Visio.
            Dim app As New Visio.Application
            app.Documents.Open(strMap).Save()
            app.Quit()
            ' The condition never becomes true, so this is a 5-second pause that keeps pumping
            ' messages. Any second reload the watcher might raise has time to arrive before the
            ' count is checked.
            WaitFor(Function() False, 5)
        Finally
            RemoveHandler gEventProgress.ProgressDisplayMessage, onMessage
        End Try
        ' Exactly one reload is expected from one save in Visio.
        Assert.Equal(1, intReloads)
        Assert.Empty(mcolProblems)
    End Sub

    <Fact>
    Public Sub ContextMenuEditsAndPrintsInVisioAndRemovesFromTheListAndRefreshListsAgain()
        Dim strOrder As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"})
        Dim strInvoice As String = MakeMap(mFolder, "invoice.vsdx", {"Send invoice"}, {"Invoice"})
        LoadMaps(mFolder)
        Dim frm As frmMain = mdlMain.gfrmMainMDI

        ' Edit in Visio: the map opens in Visio and leaves the model while Visio has it.
        SelectOnly(strOrder)
        frm.mnuEditInMappingEdition.PerformClick()
        ' ActiveObject attaches to the Visio instance that the menu started, so its open documents
        ' can be checked.
        Assert.Contains(Visio.Application.ActiveObject.Documents.Cast(Of Visio.Document)(), Function(d) d.FullName = strOrder)
        Assert.False(gProcessObjects.Maps.IsLoaded(strOrder))
        ' Visio is closed between steps so that each menu starts again with no Visio running.
        gProcessObjects.CloseVisio()

        ' Print in Visio: the map is opened in Visio to print.
        SelectOnly(strInvoice)
        frm.mnuPrintInMappingEdition.PerformClick()
        Assert.Contains(Visio.Application.ActiveObject.Documents.Cast(Of Visio.Document)(), Function(d) d.FullName = strInvoice)
        gProcessObjects.CloseVisio()

        ' Remove from list.
        LoadMaps(mFolder)
        SelectOnly(strInvoice)
        ' Removing the map from the list drops its row and unloads it, but the file stays. That is
        ' why View > Refresh can list it again.
        frm.mnuRemoveFromList.PerformClick()
        Assert.Null(Row(strInvoice))
        Assert.False(gProcessObjects.Maps.IsLoaded(strInvoice))
        Assert.NotNull(Row(strOrder))

        ' View > Refresh lists it again.
        frm.mnuViewRefresh.PerformClick()
        Assert.NotNull(Row(strInvoice))
        Assert.Empty(mcolProblems)
    End Sub

    <Fact>
    Public Sub NewVisioProcessOpensADrawingOnTheTemplateAndNewExcelProcessOpensTheChosenTemplate()
        LoadMaps(mFolder)
        Dim frm As frmMain = mdlMain.gfrmMainMDI

        frm.mnuNewProcess.PerformClick()
        ' Only the file names are compared, since the drawing's template path need not match
        ' ProcessNavigatorSupport's path.
        Assert.Contains(Visio.Application.ActiveObject.Documents.Cast(Of Visio.Document)(), Function(d) Path.GetFileName(d.Template) = Path.GetFileName(ProcessNavigatorSupport.TemplateFileName))
        gProcessObjects.CloseVisio()

        ' The registered Excel template is gone: the user is asked for one, it is kept, and it is handed
        ' to the desktop's opener (the stand-in here) with nothing reported.
        Dim strTemplate As String = Path.Combine(mFolder, "Process.xlt")
        ' The file's contents play no part here: only its path is checked, through
        ' ExcelTemplateFileName.
        File.WriteAllText(strTemplate, "")
        ' The registered template points to a file that does not exist, which is what makes the
        ' menu ask for one.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").SetValue("Excel Template File", Path.Combine(mFolder, "Gone.xlt"))
        Try
            Using tmr As Timer = AnswerFileDialog(strTemplate)
                frm.mnuNewExcel.PerformClick()
            End Using
            Assert.Equal(strTemplate, ProcessNavigatorSupport.ExcelTemplateFileName)
            Assert.Empty(mcolProblems)
        Finally
            ' The value is deleted in Finally so that later runs don't see it. Passing False means
            ' no error is raised if the value is already gone.
            Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").DeleteValue("Excel Template File", False)
        End Try
    End Sub

    <Fact>
    Public Sub SaveSelectedAndSaveAllMapsInVisioSaveThoseMaps()
        Dim strOrder As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"})
        Dim strInvoice As String = MakeMap(mFolder, "invoice.vsdx", {"Send invoice"}, {"Invoice"})
        Dim dteBefore As New Date(2020, 1, 1)
        ' Both maps get the same past time stamp. Any save shows up as a later time, and the map
        ' that was not saved keeps exactly dteBefore.
        File.SetLastWriteTime(strOrder, dteBefore)
        File.SetLastWriteTime(strInvoice, dteBefore)
        LoadMaps(mFolder)
        Dim frm As frmMain = mdlMain.gfrmMainMDI

        SelectOnly(strOrder)
        frm.mnuFileSaveSelected.PerformClick()
        Assert.True(File.GetLastWriteTime(strOrder) > dteBefore)
        Assert.Equal(dteBefore, File.GetLastWriteTime(strInvoice))

        frm.mnuFileSaveAll.PerformClick()
        Assert.True(File.GetLastWriteTime(strInvoice) > dteBefore)
        ' Saved by Visio, each is still the same map.
        Assert.Equal("Send invoice", Reloaded(strInvoice).Activities.Cast(Of Activity)().Single().Name)
        Assert.Empty(mcolProblems)
    End Sub

    <Fact>
    Public Sub EnableRenvarexInSelectedAndInAllMapsMarksPlainDrawings()
        ' These drawings come straight from Visio, so they lack the Process Navigator solution XML
        ' element that Enabled looks for.
        Dim strPlain As String = PlainDrawing("plain.vsdx")
        Dim strOther As String = PlainDrawing("other.vsdx")
        LoadMaps(mFolder)
        Dim frm As frmMain = mdlMain.gfrmMainMDI

        SelectOnly(strPlain)
        frm.mnuFileEnableInSelected.PerformClick()
        Assert.True(Enabled(strPlain))
        ' Enabling only the selected map leaves the other drawing unmarked.
        Assert.False(Enabled(strOther))

        frm.mnuFileEnableInAll.PerformClick()
        Assert.True(Enabled(strOther))
    End Sub

    <Fact>
    Public Sub MatchingRulesAndProcessMetricsMenusWriteTheDefaultFiles()
        LoadMaps(mFolder)
        Dim frm As frmMain = mdlMain.gfrmMainMDI
        Dim strRules As String = Path.Combine(mFolder, "Matching Rules.xml")
        Dim strMetrics As String = Path.Combine(mFolder, "Process Metrics.xml")

        Using tmr As Timer = AnswerFileDialog(strRules)
            frm.mnuGenerateMatchingRules.PerformClick()
        End Using
        Using tmr As Timer = AnswerFileDialog(strMetrics)
            frm.MenuItem13.PerformClick()
        End Using

        ' The whole file text is compared with the default XML. Any change in how the menus write
        ' the file, such as encoding or formatting, makes this fail.
        Assert.Equal(ProcessNavigatorSupport.DefaultMatchingRulesXML, File.ReadAllText(strRules))
        Assert.Equal(ProcessNavigatorSupport.DefaultProcessMetricsXML, File.ReadAllText(strMetrics))
        Assert.Empty(mcolProblems)
    End Sub

    <Fact>
    Public Sub UpgradeTemplateThatCannotBeReadIsReportedAndEndsItsProgress()
        LoadMaps(mFolder)
        Dim strTemplate As String = Path.Combine(mFolder, "Old.vtx")
        ' A text file with a .vtx name cannot be read as a template, which sends the upgrade into
        ' its error path.
        File.WriteAllText(strTemplate, "not a template")

        Using tmr As Timer = AnswerFileDialog(strTemplate)
            mdlMain.gfrmMainMDI.mnuVSTMUpgrade.PerformClick()
        End Using

        Assert.Contains(mcolProblems, Function(s) s.StartsWith("General error while upgrading template"))
        ' mBeginCount is read by reflection. A value of 0 shows that each begin of progress was
        ' matched by an end, even after the error.
        Assert.Equal(0, GetType(frmMain).GetField("mBeginCount", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mdlMain.gfrmMainMDI))
    End Sub

    Private Function Row(ByVal strMap As String) As ListViewItem
        ' Column 7 of each row holds the map's full path. FirstOrDefault returns Nothing when no
        ' row shows that path, which is how tests check that a map has left the list.
        Return mdlMain.gfrmMainMDI.lvwMaps.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(lvi) lvi.SubItems(7).Text = strMap)
    End Function

    Private Sub SelectOnly(ByVal strMap As String)
        For Each lvi As ListViewItem In mdlMain.gfrmMainMDI.lvwMaps.Items
            ' Selected is set on every row, so rows with this path become selected and all others
            ' are cleared.
            lvi.Selected = lvi.SubItems(7).Text = strMap
        Next
    End Sub

    ''' <summary>
    ''' WaitFor returns False on timeout instead of throwing, so callers wrap it in Assert.True.
    ''' DoEvents lets queued form messages and Windows Forms timer ticks run on this thread while it
    ''' polls.
    ''' </summary>
    Private Shared Function WaitFor(ByVal blnDone As Func(Of Boolean), Optional ByVal intSeconds As Integer = 10) As Boolean
        Dim dteEnd As Date = Now.AddSeconds(intSeconds)
        Do Until blnDone()
            ' The deadline is checked only after the condition fails, so a condition that holds at
            ' the deadline still passes.
            If Now > dteEnd Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>Answers the next file dialog (Mono's own form) with strFile, as a user types it and presses Save/Open.</summary>
    Private Shared Function AnswerFileDialog(ByVal strFile As String) As Timer
        ' This is a Windows Forms timer, so Tick runs on the UI thread. That thread keeps pumping
        ' messages while the modal dialog that PerformClick opened is showing.
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub()
                                 For Each frmDialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     ' Mono shows a file dialog as a form of type DialogForm; its
                                     ' private owner field leads back to the FileDialog.
                                     If frmDialog.GetType().Name = "DialogForm" AndAlso frmDialog.Visible Then
                                         Dim dlg As FileDialog = TryCast(frmDialog.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frmDialog), FileDialog)
                                         If dlg Is Nothing Then Continue For
                                         ' The timer is stopped before answering, so the dialog is
                                         ' answered only once even if another tick comes.
                                         tmr.Stop()
                                         ' The private file-name combo box and Open/Save button of
                                         ' Mono's FileDialog are filled in and clicked, as a user
                                         ' types a name and confirms.
                                         CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), ComboBox).Text = strFile
                                         CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), Button).PerformClick()
                                     End If
                                 Next
                             End Sub
        ' The timer is started before it is returned, so it is already running when the caller's
        ' menu click opens the dialog. The caller's Using disposes it afterwards.
        tmr.Start()
        Return tmr
    End Function

    ''' <summary>A drawing made in Visio without Renvarex.</summary>
    Private Function PlainDrawing(ByVal strName As String) As String
        Dim strFile As String = Path.Combine(mFolder, strName)
        Dim app As New Visio.Application
        Dim doc As Visio.Document = app.Documents.Add("")
        ' The new drawing is saved straight from Visio, with nothing added to mark it.
        doc.SaveAs(strFile)
        doc.Close()
        app.Quit()
        Return strFile
    End Function

    Private Shared Function Enabled(ByVal strFile As String) As Boolean
        Dim app As New Visio.Application
        Dim doc As Visio.Document = app.Documents.Open(strFile)
        Try
            ' Here a drawing counts as enabled when it holds the Process Navigator solution XML
            ' element. Finally closes the document and quits Visio once the answer is read.
            Return doc.SolutionXMLElementExists("Process Navigator")
        Finally
            doc.Close()
            app.Quit()
        End Try
    End Function

End Class
