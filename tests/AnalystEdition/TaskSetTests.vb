Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml
Imports Microsoft.Win32
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

' Part 001, task sets: Tools > Run Task Set and Repeat Run of Last Task Set as frmMain runs
' them, then the task types that no other job test runs, a task file each through clsTaskManager
' behind the licence check, on maps drawn from the shipped template (MapFixture).
<Collection("AnalystEdition")>
Public Class TaskSetTests
    Implements IDisposable

    ''' <summary>
    ''' This is the key under HKCU where the tests write and read the edition's settings: Rollbacks,
    ''' Task Definition File, Last Task Set and the scope values.
    ''' </summary>
    Private Const c_strAE As String = "SOFTWARE\Renvarex\Process Navigator\Analyst Edition"
    ''' <summary>
    ''' This folder is not created by the constructor; the tests build maps in it, and the Excel
    ''' import test creates it itself.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvxtask_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The GUID in each name keeps instances and runs from sharing a folder. mOut holds Tasks.xml,
    ''' the rollbacks and every file a task writes.
    ''' </summary>
    Private ReadOnly mOut As String = Path.Combine(Path.GetTempPath(), "rvxtaskout_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' RunTaskSet fails when an entry starts with "Error processing" or "EXCEPTION", and the reload
    ''' test counts entries here.
    ''' </summary>
    Private ReadOnly mcolMessages As New List(Of String)

    ''' <summary>
    ''' The constructor creates mOut, points the Rollbacks registry value into it, and hooks the
    ''' same three handlers on both progress sources, so every message raised while a test runs
    ''' lands in mcolMessages. xUnit builds a new instance for each test, so each test gets its own
    ''' folders and an empty message list.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mOut)
        ' CreateSubKey opens the key when it exists and creates it otherwise, so this also works
        ' on a fresh profile.
        Registry.CurrentUser.CreateSubKey(c_strAE).SetValue("Rollbacks", Path.Combine(mOut, "Rollbacks"))
        For Each objEventProgress As HelperEventProgress In {gEventProgress, gProcessObjects.EventProgress}
            AddHandler objEventProgress.ProgressDisplayMessage, AddressOf OnMessage
            AddHandler objEventProgress.ProgressException, AddressOf OnException
            ' String-detail exceptions go through OnMessage, so they get no EXCEPTION prefix and
            ' fail RunTaskSet only if their text starts with "Error processing".
            AddHandler objEventProgress.ProgressExceptionFromString, AddressOf OnMessage
        Next
    End Sub

    ''' <summary>
    ''' Dispose removes exactly the handlers the constructor added and clears the task file setting
    ''' that the Tools menu test writes. It also unloads whatever maps the test loaded.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each objEventProgress As HelperEventProgress In {gEventProgress, gProcessObjects.EventProgress}
            RemoveHandler objEventProgress.ProgressDisplayMessage, AddressOf OnMessage
            RemoveHandler objEventProgress.ProgressException, AddressOf OnException
            RemoveHandler objEventProgress.ProgressExceptionFromString, AddressOf OnMessage
        Next
        ' Passing False makes DeleteValue silent when the value is absent, which it is after every
        ' test but the Tools menu one.
        Registry.CurrentUser.CreateSubKey(c_strAE).DeleteValue("Task Definition File", False)
        UnloadMaps()
    End Sub

    Private Sub OnMessage(ByVal strMessage As String, ByVal objDetail As Object)
        ' Only a String detail is appended; any other detail adds nothing. For example, ("Saved",
        ' 5) is stored as "Saved " with a trailing space.
        mcolMessages.Add(strMessage & " " & CStr(If(TypeOf objDetail Is String, objDetail, "")))
    End Sub

    Private Sub OnException(ByVal strMessage As String, ByVal ex As Exception)
        ' The "EXCEPTION " prefix is what RunTaskSet's check looks for. ex.ToString() adds the
        ' stack trace to the log.
        mcolMessages.Add("EXCEPTION " & strMessage & ": " & ex.ToString())
    End Sub

    ''' <summary>The messages of the run, for a failed assertion.</summary>
    Private ReadOnly Property Log() As String
        Get
            ' This is passed as the message of assertions, so a failure shows everything the run
            ' reported.
            Return String.Join(Environment.NewLine, mcolMessages)
        End Get
    End Property

    ''' <summary>Writes the task file with one task set and runs it, as /TaskSet: /TaskFile: do.</summary>
    Private Sub RunTaskSet(ByVal strTasks As String)
        ' Each call overwrites the same Tasks.xml.
        Dim strTaskFile As String = Path.Combine(mOut, "Tasks.xml")
        ' The tasks and paths are spliced in as they stand, so strTasks must be well-formed Task
        ' elements and the paths must hold no characters that XML needs escaped.
        File.WriteAllText(strTaskFile, "<ProcessNavigator><TaskSets><TaskSet Name=""Jobs"">" & strTasks & "</TaskSet></TaskSets></ProcessNavigator>")
        ' The set name in the switch must match the Name written above. The path is quoted because
        ' the temp path may contain spaces.
        Dim objTaskManager As New clsTaskManager With {.CommandLine = "/TaskSet:Jobs /TaskFile:""" & strTaskFile & """", .StartDateTime = Now}
        objTaskManager.RunTasks()
        ' This checks every message since construction, not only this run's. A test that expects
        ' an error catches the FalseException this throws.
        Assert.False(mcolMessages.Any(Function(m) m.StartsWith("Error processing") OrElse m.StartsWith("EXCEPTION")), Log)
    End Sub

    ''' <summary>
    ''' Builds order.vsdx with the single activity "Approve order" and the "Sell" name that later
    ''' assertions look for, passing onPage through to MakeMap. It then closes the Visio session
    ''' gProcessObjects holds before anything loads or runs the map.
    ''' </summary>
    Private Function MakeOrderMap(ByVal strFolder As String, Optional ByVal onPage As Action(Of MapPage) = Nothing) As String
        Dim strMap As String = MakeMap(strFolder, "order.vsdx", {"Approve order"}, {"Order", "Invoice"}, {"Order>Approve order", "Approve order>Invoice"}, "Sell", onPage)
        gProcessObjects.CloseVisio()
        Return strMap
    End Function

    ''' <summary>The texts of the shapes on the drawing's pages, those inside groups too.</summary>
    Private Shared Function ShapeTexts(ByVal strFile As String) As List(Of String)
        ' The document is opened in a new Visio application; only the document is closed
        ' afterwards.
        Dim doc As Visio.Document = New Visio.Application().Documents.Open(strFile)
        ' The variable must exist before the lambda that calls itself can name it, hence Nothing
        ' first.
        Dim Texts As Func(Of Visio.Shapes, IEnumerable(Of String)) = Nothing
        ' Yields each shape's own text and then, depth first, its sub-shapes' texts. A group with
        ' two plain shapes gives the group's text followed by each child's.
        Texts = Function(shps) shps.Cast(Of Visio.Shape)().SelectMany(Function(s) {s.Text}.Concat(Texts(s.Shapes)))
        Try
            ' ToList runs the query inside Try, before Finally closes the document that a lazy
            ' query would still read.
            Return doc.Pages.Cast(Of Visio.Page)().SelectMany(Function(p) Texts(p.Shapes)).ToList()
        Finally
            doc.Close()
        End Try
    End Function

    <Fact>
    Public Sub RunTaskSetFromTheToolsMenuThenRepeatTheLastRunsTheChosenSetEachTime()
        MakeOrderMap(mFolder)
        LoadMaps(mFolder)
        Dim strHierarchy As String = Path.Combine(mOut, "hierarchy.xml")
        Dim strTaskFile As String = Path.Combine(mOut, "Tasks.xml")
        ' "Nightly" is an empty set, so the dialog must list two sets and the choice is the
        ' second.
        File.WriteAllText(strTaskFile, "<ProcessNavigator><TaskSets><TaskSet Name=""Nightly""/>" &
                          "<TaskSet Name=""Weekly Export""><Task Type=""EXPORTTOXMLHIERARCHY"" Target=""" & strHierarchy & """/></TaskSet>" &
                          "</TaskSets></ProcessNavigator>")
        ' The menu reads its task file from this value, and Dispose removes it again.
        Registry.CurrentUser.CreateSubKey(c_strAE).SetValue("Task Definition File", strTaskFile)
        ' With no earlier pick stored, the Repeat step can only run the set chosen in this test.
        Registry.CurrentUser.CreateSubKey(c_strAE).DeleteValue("Last Task Set", False)

        ' Tools > Run Task Set: the dialog lists the sets of the task file; the user picks one, OK.
        Dim colListed As New List(Of String)
        ' The dialog is modal, so PerformClick below does not return until it closes. This forms
        ' timer ticks inside the dialog's message loop every 200 ms and polls for it.
        Dim tmrDialog As New Timer With {.Interval = 200}
        AddHandler tmrDialog.Tick, Sub()
                                       Dim frm As frmRunTaskSet = Application.OpenForms.OfType(Of frmRunTaskSet)().FirstOrDefault()
                                       ' Polling carries on until the form exists and is shown, so
                                       ' its list is filled before it is read.
                                       If frm Is Nothing OrElse Not frm.Visible Then Return
                                       ' Stopping first keeps a later tick from acting again while
                                       ' OK closes the form.
                                       tmrDialog.Stop()
                                       colListed.AddRange(frm.lstTaskSets.Items.Cast(Of String)())
                                       frm.lstTaskSets.SelectedItem = "Weekly Export"
                                       frm.btnOK.PerformClick()
                                   End Sub
        tmrDialog.Start()
        Try
            gfrmMainMDI.mnuToolsRunTaskFile.PerformClick()
        Finally
            ' Stopping in Finally keeps the timer from firing into later tests if the dialog never
            ' showed or the click threw.
            tmrDialog.Stop()
        End Try
        ' The sets are expected in file order.
        Assert.Equal({"Nightly", "Weekly Export"}, colListed)
        Dim xmlHierarchy As New XmlDocument
        xmlHierarchy.Load(strHierarchy)
        Assert.Equal("Approve order", xmlHierarchy.SelectSingleNode("/ProcessNavigatorXml/TopLevelActivities/Activity/Name").InnerText)

        ' Tools > Repeat Run of Last Task Set runs the set picked last, with no dialog.
        File.Delete(strHierarchy)
        gfrmMainMDI.mnuToolsRepeatLastTaskSet.PerformClick()
        Assert.True(File.Exists(strHierarchy), Log)
        ' frmMain leaves the GUI run mode behind its task runs; the other tests run as a task run does.
        ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trUnattended
    End Sub

    <Fact>
    Public Sub ExportAndGenerateTasksWriteEachTarget()
        ' StartsOn and DueBy fall inside the 2026 StartYear and EndYear that the planning chart
        ' task is given below.
        MakeOrderMap(mFolder, Sub(objPage)
                                  objPage.Node.Properties("PlanInclude").Value = "TRUE"
                                  objPage.Node.Properties("StartsOn").Value = "2026-03-01"
                                  objPage.Node.Properties("DueBy").Value = "2026-06-30"
                                  objPage.Node.Properties("NonRecurring").Value = "TRUE"
                              End Sub)
        LoadMaps(mFolder)
        Dim strCatalogue As String = Path.Combine(mOut, "catalogue.xml")
        Dim strTransform As String = Path.Combine(mOut, "Activities.xsl")
        ' The union @Name|Name takes the name whether the catalogue writes it as an attribute or
        ' as a child element, giving one paragraph per Activity.
        File.WriteAllText(strTransform, "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:template match=""/""><html><body>" &
                          "<xsl:for-each select=""//Activity""><p><xsl:value-of select=""@Name|Name""/></p></xsl:for-each></body></html></xsl:template></xsl:stylesheet>")
        Dim strReport As String = Path.Combine(mOut, "activities.html")
        Dim strProject As String = Path.Combine(mOut, "project.xml")
        Dim strHierarchy As String = Path.Combine(mOut, "hierarchy.vsdx")
        Dim strChart As String = Path.Combine(mOut, "plan.vsdx")
        Dim strE2E As String = Path.Combine(mOut, "model.vsdx")

        ' The tasks run in order: APPLYTRANSFORM reads the catalogue that the first task writes,
        ' so it must come after it.
        RunTaskSet("<Task Type=""EXPORTTOXMLCATALOGUE"" Target=""" & strCatalogue & """/>" &
                   "<Task Type=""APPLYTRANSFORM"" Source=""" & strCatalogue & """ Transform=""" & strTransform & """ Target=""" & strReport & """/>" &
                   "<Task Type=""EXPORTTOPROJECT"" Target=""" & strProject & """/>" &
                   "<Task Type=""GENERATEPROCESSHIERARCHY"" Target=""" & strHierarchy & """/>" &
                   "<Task Type=""GENERATEPLANNINGCHART"" Target=""" & strChart & """ StartYear=""2026"" EndYear=""2026"" RowRecurrence=""False""/>" &
                   "<Task Type=""GENERATESINGLEPAGEMODEL"" Target=""" & strE2E & """/>")

        Assert.Contains("Approve order", File.ReadAllText(strCatalogue))
        Assert.True(File.Exists(Path.Combine(mOut, "listofhtml.xml")), Log)
        Assert.Contains("<p>Approve order</p>", File.ReadAllText(strReport))
        Assert.Contains("<Name>Approve order</Name>", File.ReadAllText(strProject))
        Assert.Contains("Sell", ShapeTexts(strHierarchy))
        Assert.Contains("Sell", ShapeTexts(strChart))
        Assert.Contains("Approve order", ShapeTexts(strE2E))
    End Sub

    <Fact>
    Public Sub ApplyTransformTaskReadsNoDocumentTheTransformNames()
        LoadMaps(mOut)
        Dim strSource As String = Path.Combine(mOut, "Notes.xml")
        File.WriteAllText(strSource, "<Notes><Note>Kept apart</Note></Notes>")
        Dim strTransform As String = Path.Combine(mOut, "Notes.xsl")
        ' document() resolves relative to the stylesheet, which sits beside Notes.xml, so the
        ' note's text would reach the report if the call were allowed.
        File.WriteAllText(strTransform, "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:template match=""/"">" &
                          "<p><xsl:value-of select=""document('Notes.xml')//Note""/></p></xsl:template></xsl:stylesheet>")
        Dim strReport As String = Path.Combine(mOut, "notes.html")

        ' The task refuses the transform's document() call and reports it, so no other file's text reaches the report.
        Assert.Throws(Of Xunit.Sdk.FalseException)(Sub() RunTaskSet("<Task Type=""APPLYTRANSFORM"" Source=""" & strSource & """ Transform=""" & strTransform & """ Target=""" & strReport & """/>"))
        ' This passes when there is no report or the report lacks the note.
        Assert.False(File.Exists(strReport) AndAlso File.ReadAllText(strReport).Contains("Kept apart"))
    End Sub

    <Fact>
    Public Sub MapUpdateTasksQueueTheirChangesInTheMaps()
        Dim strMap As String = MakeOrderMap(mFolder)
        LoadMaps(mFolder)
        Dim objMap As Map = gProcessObjects.Maps.Item(strMap)
        ' Single throws unless the order map holds exactly one node.
        Dim strNodeId As String = objMap.Nodes.Cast(Of Node)().Single().UniqueID

        RunTaskSet("<Task Type=""REPLACEDATA"" ShapeType=""Activity"" PropertyName=""Description"" SearchFor=""*"" ReplaceWith=""Checked by finance"" MatchCase=""False"" ForceCreate=""False""/>" &
                   "<Task Type=""DISPLAYPROPERTIES"" Method=""Owner""/>" &
                   "<Task Type=""CHANGEOVERALLAPPROVALSTATUS"" ApprovalStatusProperties=""Status"" ApprovedDesignator=""Approved"" IncrementVersion=""True"" IncrementRevision=""False""" &
                   " ListOfNodeUniqueIDs=""" & strMap & "!" & strNodeId & """/>")

        ' Opening the saved file read-only shows that exactly one display-properties action and
        ' one approval change were stored in the map.
        Using objFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(strMap, FileAccess.Read)
            Dim objActions As New LoadTimeProcessingInterface(objFile)
            Assert.Equal("Owner", Assert.Single(objActions.ReadDisplayProperties()).Action)
            Assert.Equal(strNodeId, Assert.Single(objActions.ReadChangeOverallApprovalStatus()).NodeUniqueId)
        End Using
        ' The replaced description is read back from the reloaded file, not from the loaded
        ' objects.
        Assert.Equal("Checked by finance", Reloaded(strMap).Activities.Cast(Of Activity)().Single().Properties.Item("Description").Value)
    End Sub

    <Fact>
    Public Sub ScopeTasksLimitWhatTheRestOfTheSetLoads()
        MakeOrderMap(mFolder)
        MakeMap(mFolder, "ship.vsdx", {"Ship goods"}, {})
        MakeMap(mFolder, "old order.vsdx", {"Approve order"}, {})
        LoadMaps(mFolder)
        ' Unloading leaves nothing loaded, so the maps counted below are only those LOADALLMAPS
        ' brought in.
        UnloadMaps()
        ' SETINTRANET changes the stored setting, as the assertion below shows, so the old value
        ' is kept and restored in Finally.
        Dim strIntranet As String = ProcessNavigatorSupport.Intranet(True)
        Try
            ' "order|ship" matches all three file names, and excluding "old" then drops "old
            ' order.vsdx", leaving order.vsdx and ship.vsdx.
            RunTaskSet("<Task Type=""SETINTRANET"" NewFolder=""" & mOut & """/>" &
                       "<Task Type=""SETSCOPEBYINCLUDE"" Search=""order|ship""/><Task Type=""SETSCOPEBYEXCLUDE"" Search=""old""/>" &
                       "<Task Type=""LOADALLMAPS""/>")

            Assert.Equal(mOut, ProcessNavigatorSupport.Intranet(True))
        Finally
            ProcessNavigatorSupport.Intranet(True) = strIntranet
        End Try
        ' Sorting makes the check independent of load order.
        Assert.Equal({"order.vsdx", "ship.vsdx"}, gProcessObjects.Maps.Cast(Of Map)().Select(Function(m) Path.GetFileName(m.FullPathAndFileName)).OrderBy(Function(n) n).ToArray())
        ' The scope lasts for the set only.
        Assert.Equal("", RegistryInterface.ReadValue(Registry.CurrentUser, c_strAE, "SetScopeByInclude", "x"))
        Assert.Equal("", RegistryInterface.ReadValue(Registry.CurrentUser, c_strAE, "SetScopeByExclude", "x"))
    End Sub

    <Fact>
    Public Sub ResetLibraryFilesCopiesTheLiveMapsIntoSandpitAndPrelive()
        Dim strLive As String = Path.Combine(mFolder, "Live")
        Dim strSandpit As String = Path.Combine(mFolder, "Sandpit")
        Dim strPrelive As String = Path.Combine(mFolder, "Prelive")
        MakeOrderMap(strLive)
        Directory.CreateDirectory(strSandpit)
        Directory.CreateDirectory(strPrelive)
        LoadMaps(strLive)

        ' With ReportOnly set to False, the task copies files rather than only listing them.
        RunTaskSet("<Task Type=""RESETLIBRARYFILES"" SandpitMapStoreRoot=""" & strSandpit & """ PreliveMapStoreRoot=""" & strPrelive & """ LiveMapStoreRoot=""" & strLive & """ ReportOnly=""False""/>")

        Assert.True(File.Exists(Path.Combine(strSandpit, "order.vsdx")), Log)
        Assert.True(File.Exists(Path.Combine(strPrelive, "order.vsdx")), Log)
    End Sub

    <Fact>
    Public Sub ATaskSavingALoadedMapHasTheMapListReloadItOnce()
        Dim strMap As String = MakeOrderMap(mFolder)
        LoadMaps(mFolder)
        ' This turns on the map list's handling of file changes, which the assertion below depends
        ' on.
        mdlMain.gfrmMainMDI.ProcessFileChanges = True
        RunTaskSet("<Task Type=""LOCKFORAPPROVAL"" Filenames=""" & strMap & """/>")

        ' The map list's watcher reloads the saved map once, not once per write of the save.
        Dim dteEnd As Date = Now.AddSeconds(5)
        ' Messages are pumped for a full five seconds rather than until the first reload, so a
        ' second reload would also be counted.
        Do While Now < dteEnd
            Application.DoEvents()
        Loop
        Assert.Equal(1, mcolMessages.Where(Function(m) m.StartsWith(strMap & " has been modified. Reloading from disk.")).Count())
    End Sub

    <Fact>
    Public Sub ImportFromVisioSavesEachVsdDrawingAsAMap()
        ' The map is built in mOut, so the imported folder holds only the .vsd drawing.
        Dim strMap As String = MakeOrderMap(mOut)
        Dim strOld As String = Path.Combine(mFolder, "Legacy", "legacy.vsd")
        Directory.CreateDirectory(Path.GetDirectoryName(strOld))
        Dim doc As Visio.Document = New Visio.Application().Documents.Open(strMap)
        ' Visio picks the saved format from the .vsd extension.
        doc.SaveAs(strOld)
        doc.Close()
        LoadMaps(mFolder)

        RunTaskSet("<Task Type=""IMPORTFROMVISIO"" Target=""" & mFolder & """/>")

        ' The imported map is expected at the same path with the registered Visio extension.
        Dim strNew As String = Path.ChangeExtension(strOld, VisioSupport.GetRegisteredVisioDocExtension(False, ""))
        Assert.Contains("Approve order", ShapeTexts(strNew))
    End Sub

    <Fact>
    Public Sub SynchroniseDataManagerTaskTakesTheWorkbooksValueIntoTheMap()
        Dim strMap As String = MakeOrderMap(mFolder)
        LoadMaps(mFolder)
        Dim strFile As String = Path.Combine(mOut, "Order Data.xlsx")
        ' Data Manager > Create, filled as frmMain.DisplayDM fills it: the library and the activities' Description.
        Dim objDM As New DataManager(strFile)
        objDM.ChosenFolders.Add(mFolder)
        ' This adds the activities' Description, typed as String.
        objDM.AddObject("Activity:Description:String", False)
        Try
            objDM.Create(True)
        Catch ex As System.ComponentModel.Win32Exception
            ' Create opens the new workbook with its program; there is none here.
        End Try
        ' The user types a description into the workbook.
        Dim wbk As New Aspose.Cells.Workbook(strFile)
        Dim wks As Aspose.Cells.Worksheet = wbk.Worksheets("Activity")
        ' FindString with Nothing searches from the first cell, so the row is the first cell
        ' holding the activity's name and the column is the first holding "Description".
        wks.Cells(wks.Cells.FindString("Approve order", Nothing).Row, wks.Cells.FindString("Description", Nothing).Column).PutValue("Checked by finance")
        wbk.Save(strFile)

        RunTaskSet("<Task Type=""SYNCHRONISEDATAMANAGER"" Source=""" & strFile & """ DirectionOverride=""0""/>")

        Assert.Equal("Checked by finance", Reloaded(strMap).Activities.Cast(Of Activity)().Single().Properties.Item("Description").Value)
    End Sub

    <Fact>
    Public Sub ImportFromExcelTaskBuildsTheMapsOfTheFolderTheMultiMapRootTaskSet()
        ' No map helper runs here, so the folder is created directly.
        Directory.CreateDirectory(mFolder)
        LoadMaps(mOut)
        MakeWorkbook(Path.Combine(mFolder, "sales.xlsx"), New String() {"Activity", "A1", "Take order", ""})

        ' IMPORTFROMEXCEL (code 15) reads no Target: it imports the folder the set made its multi-map root. The Visio
        ' the job starts runs the registered add-in, which draws the listed map before the catalogue goes.
        QueuedDrawingTests.RegisterAddIn(True)
        Try
            ' SETMULTIMAPROOT must come first, because task 15 imports the root that task sets.
            RunTaskSet("<Task Type=""SETMULTIMAPROOT"" NewFolder=""" & mFolder & """/><Task Type=""15"" Target=""" & mOut & """/>")
        Finally
            QueuedDrawingTests.RegisterAddIn(False)
        End Try

        ' Single fails unless exactly one file other than the workbook was made, and it must carry
        ' the workbook's name.
        Assert.Equal("sales", Path.GetFileNameWithoutExtension(Directory.GetFiles(mFolder).Single(Function(f) Not f.EndsWith(".xlsx"))))
    End Sub

End Class
