Imports System.IO
Imports System.IO.Packaging
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit

' Part 001: export to HTML through Aspose and through Visio, refresh levels,
' re-attach stencils, generate from Excel and import properties, each through its class
' as frmMain or clsTaskManager calls it behind the licence check, on maps made from the shipped template
' (MapFixture).
<Collection("AnalystEdition")>
Public Class PublishAndImportJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder name, since xUnit builds a new instance per test; the "N"
    ''' format gives 32 hex digits with no hyphens. The constructor does not create this folder, so
    ''' the tests that write a workbook first create it themselves.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvx12_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Holds tasks.xml, the site folders, the backup root and copied templates; unlike mFolder it
    ''' exists from the constructor on.
    ''' </summary>
    Private ReadOnly mOut As String = Path.Combine(Path.GetTempPath(), "rvx12out_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' RunTask writes tasks.xml here before any task runs, so the folder must exist first.
        Directory.CreateDirectory(mOut)
        ' The disposed main form of an earlier test would go on answering gProcessObjects' events.
        If mdlMain.gfrmMainMDI IsNot Nothing Then GetType(frmMain).GetProperty("mobjProcessModel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(mdlMain.gfrmMainMDI, Nothing)
    End Sub

    ''' <summary>
    ''' xUnit calls this after every test, so each test starts without the Aspose option and without
    ''' the form's model reference.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' CreateSubKey opens the key or creates it. DeleteValue with False does not throw when the
        ' value is absent, so tests that never set it are covered.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").DeleteValue("Enable Aspose", False)
        UnloadMaps()
        ' GetProperty returns Nothing if the private property is renamed, and SetValue would then
        ' throw here and in the constructor for every test of the class.
        If mdlMain.gfrmMainMDI IsNot Nothing Then GetType(frmMain).GetProperty("mobjProcessModel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(mdlMain.gfrmMainMDI, Nothing)
    End Sub

    ''' <summary>Tools > Run Task Set: the one task of the type given, with its attributes.</summary>
    Private Sub RunTask(ByVal strTask As String)
        ' A fixed name in mOut, so a second RunTask in one test overwrites the first task set.
        Dim strTasks As String = Path.Combine(mOut, "tasks.xml")
        ' strTask goes in as it is, so it must be a single well-formed Task element with its paths
        ' already quoted. The set's Name must match the /TaskSet switch given below.
        File.WriteAllText(strTasks, "<ProcessNavigator><TaskSets><TaskSet Name=""PublishAndImport"">" & strTask & "</TaskSet></TaskSets></ProcessNavigator>")
        ' The task manager is pointed at the file through this per-user value, and the value is
        ' removed again in the Finally.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").SetValue("Task Definition File", strTasks)
        Try
            Dim objTaskManager As New clsTaskManager
            ' The quoted name must equal the TaskSet Name written above, or no task runs.
            objTaskManager.CommandLine = "/TaskSet:""PublishAndImport"""
            objTaskManager.StartDateTime = Now
            objTaskManager.RunTasks()
        Finally
            ' Removed even when RunTasks throws, so a later run never reads a stale task file.
            Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").DeleteValue("Task Definition File", False)
        End Try
    End Sub

    <Fact>
    Public Sub ExportToHtmlTaskWritesAPagePerMapPageWithWorkingLinks()
        ' A shape of order links to another map of the library: its link in the page's picture opens that map's page.
        MakeMap(mFolder, "purchasing.vsdx", {"Buy goods"}, {"Goods"})
        ' The lambda adds a second page and gives the first shape a hyperlink to purchasing.vsdx
        ' by full path. Shapes is 1-based.
        MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"}, {"Order>Approve order"}, "Sell",
                Sub(objPage)
                    objPage.ParentMap.CreatePage("Detail")
                    objPage.Source.Shapes(1).AddHyperlink().Address = Path.Combine(mFolder, "purchasing.vsdx")
                End Sub)
        ' The export target is kept under mOut, apart from the maps in mFolder.
        Dim strSite As String = Path.Combine(mOut, "site")
        Directory.CreateDirectory(strSite)
        ' Loaded only after both files exist, so the library read includes both maps.
        LoadMaps(mFolder)
        ' Options > drawing through Aspose: the maps are read from their files, not opened in Visio.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").SetValue("Enable Aspose", True)
        ' Backup, header/footer, metadata and the mouse-over options are all off, and
        ' ExportModifiedFilesOnly is False, so every page is written whatever its timestamps.
        RunTask("<Task Type=""EXPORTTOHTML"" TargetRoot=""" & strSite & """ Backup=""False"" BackupRoot=""" & mOut & """ HeaderPage="""" FooterPage="""" AddHeaderFooter=""False"" AddMetaData=""False""" &
                " IncludePropertyValues=""False"" ConvertHyperlinkCircles=""False"" UseVisio2002MouseOver=""False"" UseDescriptionMouseOver=""False"" ExportModifiedFilesOnly=""False""/>")

        ' The site is the intranet the pages name (Options, or task SETINTRANET).
        Dim strIntranet As String = ProcessNavigatorSupport.Intranet(True)
        ' HTMLURL is built from this setting; pointing it at the site makes each HTMLURL a local
        ' path that File.Exists can test. The old value is restored in Finally, even if an
        ' assertion fails.
        ProcessNavigatorSupport.Intranet(True) = strSite
        Try
            ' Maps.Item is keyed by the map's full path. The loop covers the first page and the
            ' added Detail page.
            For Each objPage As MapPage In gProcessObjects.Maps.Item(Path.Combine(mFolder, "order.vsdx")).MapPages
                Assert.True(File.Exists(objPage.HTMLURL), objPage.HTMLURL)
            Next
        Finally
            ProcessNavigatorSupport.Intranet(True) = strIntranet
        End Try
        ' "*.htm*" matches both .htm and .html. SVG pictures are added because they carry href
        ' links too.
        Dim colPages As List(Of String) = Directory.GetFiles(strSite, "*.htm*", SearchOption.AllDirectories).Concat(Directory.GetFiles(strSite, "*.svg", SearchOption.AllDirectories)).ToList()
        ' Every relative link of every page leads to a file of the site.
        For Each strPage As String In colPages
            ' Captures from the opening quote up to the first quote, '#', ':' or '?', so a
            ' fragment or query is dropped: href="detail.htm#top" yields "detail.htm".
            For Each objMatch As Match In Regex.Matches(File.ReadAllText(strPage), "(?:href|src)=""([^""#:?]+)")
                ' Resolved against the page's own folder and unescaped, so "%20" matches a space
                ' in the file name on disk.
                Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(strPage), Uri.UnescapeDataString(objMatch.Groups(1).Value))), strPage & " -> " & objMatch.Groups(1).Value)
            Next
        Next
    End Sub

    <Fact>
    Public Sub ExportToHtmlTaskThroughVisioWritesAPagePerMapPage()
        ' No Enable Aspose value is set, and Dispose clears it after other tests, so this export
        ' runs through Visio.
        MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"}, Nothing, "Sell", Sub(objPage) objPage.ParentMap.CreatePage("Detail"))
        Dim strSite As String = Path.Combine(mOut, "site")
        Directory.CreateDirectory(strSite)
        LoadMaps(mFolder)
        ' Options > drawing through Aspose left off: the pages are exported by Visio.
        RunTask("<Task Type=""EXPORTTOHTML"" TargetRoot=""" & strSite & """ Backup=""False"" BackupRoot=""" & mOut & """ HeaderPage="""" FooterPage="""" AddHeaderFooter=""False"" AddMetaData=""False""" &
                " IncludePropertyValues=""False"" ConvertHyperlinkCircles=""False"" UseVisio2002MouseOver=""False"" UseDescriptionMouseOver=""False"" ExportModifiedFilesOnly=""False""/>")

        ' The same intranet swap as in the Aspose test, so that HTMLURL names files under the
        ' site.
        Dim strIntranet As String = ProcessNavigatorSupport.Intranet(True)
        ProcessNavigatorSupport.Intranet(True) = strSite
        Try
            For Each objPage As MapPage In gProcessObjects.Maps.Item(Path.Combine(mFolder, "order.vsdx")).MapPages
                Assert.True(File.Exists(objPage.HTMLURL), objPage.HTMLURL)
            Next
        Finally
            ProcessNavigatorSupport.Intranet(True) = strIntranet
        End Try
    End Sub

    <Fact>
    Public Sub ExportToHtmlTaskThroughAsposeSkipsAPageWithAnInvalidNameAndExportsTheRest()
        ' The invalid page is created before Detail, so a Detail file proves the export went on
        ' past the skipped page.
        MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"}, Nothing, "Sell",
                Sub(objPage)
                    objPage.ParentMap.CreatePage("Old_detail")
                    objPage.ParentMap.CreatePage("Detail")
                End Sub)
        Dim strSite As String = Path.Combine(mOut, "site")
        Directory.CreateDirectory(strSite)
        LoadMaps(mFolder)
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").SetValue("Enable Aspose", True)
        RunTask("<Task Type=""EXPORTTOHTML"" TargetRoot=""" & strSite & """ Backup=""False"" BackupRoot=""" & mOut & """ HeaderPage="""" FooterPage="""" AddHeaderFooter=""False"" AddMetaData=""False""" &
                " IncludePropertyValues=""False"" ConvertHyperlinkCircles=""False"" UseVisio2002MouseOver=""False"" UseDescriptionMouseOver=""False"" ExportModifiedFilesOnly=""False""/>")

        Dim strIntranet As String = ProcessNavigatorSupport.Intranet(True)
        ProcessNavigatorSupport.Intranet(True) = strSite
        Try
            ' "_" is not a valid character of a page name: that page is reported and skipped, the pages after it are exported.
            For Each objPage As MapPage In gProcessObjects.Maps.Item(Path.Combine(mFolder, "order.vsdx")).MapPages
                ' Expects False for Old_detail and True for every other page, and fails if the
                ' invalid page were written or a later one left out.
                Assert.Equal(objPage.Name <> "Old_detail", File.Exists(objPage.HTMLURL))
            Next
        Finally
            ProcessNavigatorSupport.Intranet(True) = strIntranet
        End Try
    End Sub

    <Fact>
    Public Sub RefreshLevelsTaskWritesTheNodeLevelIntoTheLevelProperty()
        ' MakeMap returns the full path of the map it writes, which Reloaded uses below.
        Dim strMap As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"}, Nothing, "Sell")
        LoadMaps(mFolder)
        mdlMain.gfrmMainMDI.ProcessFileChanges = False
        RunTask("<Task Type=""REFRESHLEVELS""/>")
        ' The level is queued in the map and applied as the map loads again.
        Assert.Equal("1", CType(Reloaded(strMap).Nodes(1), Node).Properties("ProcessLevel").Value.ToString())
    End Sub

    <Fact>
    Public Sub ReattachStencilsWritesTheTemplatesStencilIntoTheMap()
        Dim strMap As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"})
        ' The map was drawn on another machine: its docked stencil names a folder not here.
        Dim strTemplateWindows As String = ReadPart(strMap, "/visio/windows.xml")
        ' String.Replace prefixes every Document attribute in the part, so Document="X.vssx"
        ' becomes Document="C:\Elsewhere\X.vssx".
        WritePart(strMap, "/visio/windows.xml", strTemplateWindows.Replace("Document=""", "Document=""C:\Elsewhere\"))
        ' The template shipped under the application's base directory, which is read here and
        ' never written.
        Dim strTemplate As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Process Navigator", "Templates and Stencils", "Renvarex", "Renvarex Process Map.vstx")
        LoadMaps(mFolder)

        ' Tools > Re-attach Stencils, the map template chosen.
        FixStencils.FixStencilsForProjectEdition({gProcessObjects.Maps, gProcessObjects.E2EDiagrams}, strTemplate)

        ' [^>]* keeps the match inside one element, so the path comes from the Document attribute
        ' of the first stencil window of the template.
        Dim strStencil As String = Regex.Match(ReadPart(strTemplate, "/visio/windows.xml"), "WindowType=""Stencil""[^>]*Document=""([^""]+)""").Groups(1).Value
        Assert.Contains("Document=""" & strStencil & """", ReadPart(strMap, "/visio/windows.xml"))
        ' Checks that no window of the map still names the foreign folder.
        Assert.DoesNotContain("Elsewhere", ReadPart(strMap, "/visio/windows.xml"))
    End Sub

    <Fact>
    Public Sub ReattachStencilsFromATemplateWhoseDrawingWindowNamesNoPage()
        Dim strMap As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"})
        WritePart(strMap, "/visio/windows.xml", ReadPart(strMap, "/visio/windows.xml").Replace("Document=""", "Document=""C:\Elsewhere\"))
        ' The template's drawing window was saved without a page.
        Dim strTemplate As String = Path.Combine(mOut, "No Page.vstx")
        ' Copied into mOut, so the shipped template used by the other tests stays unchanged.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Process Navigator", "Templates and Stencils", "Renvarex", "Renvarex Process Map.vstx"), strTemplate)
        ' Removes every Page="n" attribute together with its leading space, leaving the other
        ' attributes single-spaced.
        WritePart(strTemplate, "/visio/windows.xml", Regex.Replace(ReadPart(strTemplate, "/visio/windows.xml"), " Page=""\d+""", ""))
        LoadMaps(mFolder)

        ' The call must cope with a drawing window that names no page and still rewrite the map's
        ' stencil paths.
        FixStencils.FixStencilsForProjectEdition({gProcessObjects.Maps, gProcessObjects.E2EDiagrams}, strTemplate)

        Assert.DoesNotContain("Elsewhere", ReadPart(strMap, "/visio/windows.xml"))
    End Sub

    <Fact>
    Public Sub GenerateFromExcelTaskBuildsTheMapOfTheWorkbook()
        Directory.CreateDirectory(mFolder)
        MakeWorkbook(Path.Combine(mFolder, "sales.xlsx"), New String() {"Activity", "A1", "Take order", ""}, New String() {"Activity", "A2", "Ship goods", "A1"})
        LoadMaps(mFolder)

        ' Target is the folder that holds the workbook, and the new map is written there.
        RunTask("<Task Type=""GENERATEFROMEXCEL"" Target=""" & mFolder & """/>")

        ' The map is made from the template, named after the workbook, with the workbook's page queued to
        ' be drawn from its catalogue: the Mapping Edition draws it as Visio opens the map to save it.
        Dim strMap As String = Directory.GetFiles(mFolder).Single(Function(f) Not f.EndsWith(".xlsx"))
        Assert.Equal("sales", Path.GetFileNameWithoutExtension(strMap))
        ' The map is read from its file, not through Visio, and opened for reading only.
        Using objFile As Renvarex.DataAccess.VisioFileInterface.VisioFileInterface = Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.GetVisioFileInterface(strMap, FileAccess.Read)
            ' Assert.Single returns the only item, so each level must have exactly one entry: one
            ' generate action, one file action naming the map itself, and one page.
            Dim objAction As Renvarex.DataAccess.VisioFileInterface.GenerateFromCatalogueLTPItem = Assert.Single(New Renvarex.DataAccess.VisioFileInterface.LoadTimeProcessingInterface(objFile).ReadGenerateFromCatalogue())
            Dim objFileAction As Renvarex.DataAccess.VisioFileInterface.GenerateFileFromCatalogueLTPItem = Assert.Single(objAction.ReadGenerateFileFromCatalogue())
            Assert.Equal(strMap, objFileAction.FileRef)
            Assert.Equal("Map Page-1", Assert.Single(objFileAction.ReadGeneratePageFromCatalogue()).PageRef)
        End Using
    End Sub

    <Fact>
    Public Sub GenerateFromExcelTaskMapIsListedInTheMapControlConsole()
        Directory.CreateDirectory(mFolder)
        MakeWorkbook(Path.Combine(mFolder, "sales.xlsx"), New String() {"Activity", "A1", "Take order", ""})
        LoadMaps(mFolder)
        RunTask("<Task Type=""GENERATEFROMEXCEL"" Target=""" & mFolder & """/>")

        ' The map is named with the registered extension in capitals (sales.VSDM); View > Refresh lists it.
        mdlMain.gfrmMainMDI.mnuViewRefresh.PerformClick()
        ' SubItems(7) holds the map's full path. VB's = compares case-sensitively here, so only
        ' "sales.VSDM" spelt in capitals matches.
        Assert.Contains(mdlMain.gfrmMainMDI.lvwMaps.Items.Cast(Of ListViewItem)(), Function(lvi) lvi.SubItems(7).Text = Path.Combine(mFolder, "sales.VSDM"))
    End Sub

    <Fact>
    Public Sub ExportToHtmlTaskToAFolderWithCapitalsKeepsThePicturesBesideThePages()
        MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"}, Nothing, "Sell")
        ' A site folder whose name has capitals.
        Dim strSite As String = Path.Combine(mOut, "Out", "Html")
        Directory.CreateDirectory(strSite)
        LoadMaps(mFolder)
        RunTask("<Task Type=""EXPORTTOHTML"" TargetRoot=""" & strSite & """ Backup=""False"" BackupRoot=""" & mOut & """ HeaderPage="""" FooterPage="""" AddHeaderFooter=""False"" AddMetaData=""False""" &
                " IncludePropertyValues=""False"" ConvertHyperlinkCircles=""False"" UseVisio2002MouseOver=""False"" UseDescriptionMouseOver=""False"" ExportModifiedFilesOnly=""False""/>")

        ' The page's picture is in its _files folder beside it, and listofhtml.xml names the intranet's pages as spelt.
        Dim strPicture As String = Regex.Match(File.ReadAllText(Path.Combine(strSite, "order.page-1.html")), "src=""([^""]+)").Groups(1).Value
        Assert.True(File.Exists(Path.Combine(strSite, strPicture)), strPicture)
        ' The intranet is not swapped in this test, so the default setting is used. Backslashes
        ' become slashes because the list holds the pages in URL form.
        Assert.Contains(Path.Combine(ProcessNavigatorSupport.Intranet(True), "order.page-1.html").Replace("\", "/"), File.ReadAllText(Path.Combine(strSite, "listofhtml.xml")))
    End Sub

    <Fact>
    Public Sub ExportToHtmlTaskThroughAsposeWithTheAddInRegisteredListsTheMapsPages()
        MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"}, Nothing, "Sell")
        Dim strSite As String = Path.Combine(mOut, "site")
        Directory.CreateDirectory(strSite)
        LoadMaps(mFolder)
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").SetValue("Enable Aspose", True)
        ' The Mapping Edition registered for Visio, as start.sh registers it.
        QueuedDrawingTests.RegisterAddIn(True)
        Try
            RunTask("<Task Type=""EXPORTTOHTML"" TargetRoot=""" & strSite & """ Backup=""False"" BackupRoot=""" & mOut & """ HeaderPage="""" FooterPage="""" AddHeaderFooter=""False"" AddMetaData=""False""" &
                    " IncludePropertyValues=""False"" ConvertHyperlinkCircles=""False"" UseVisio2002MouseOver=""False"" UseDescriptionMouseOver=""False"" ExportModifiedFilesOnly=""False""/>")
        Finally
            QueuedDrawingTests.RegisterAddIn(False)
        End Try

        Assert.Contains(Path.Combine(ProcessNavigatorSupport.Intranet(True), "order.page-1.html").Replace("\", "/"), File.ReadAllText(Path.Combine(strSite, "listofhtml.xml")))
    End Sub

    <Fact>
    Public Sub ImportPropertiesTaskWritesTheWorkbooksChangedValueIntoTheMap()
        Dim strMap As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"}, Nothing, "Sell")
        LoadMaps(mFolder)
        ' The export writes an .xls beside each map, which is what Path.ChangeExtension(strMap,
        ' "xls") opens below.
        RunTask("<Task Type=""EXPORTTOMULTIPLEEXCEL""/>")
        ' The user changes the activity's version in the exported workbook, saved as .xlsx.
        Dim wbk As New Aspose.Cells.Workbook(Path.ChangeExtension(strMap, "xls"))
        Dim wks As Aspose.Cells.Worksheet = wbk.Worksheets("Process Elements")
        ' FindString with Nothing searches from the first cell. The row of the activity and the
        ' column of the "Prop:Version" header locate the cell that is changed.
        wks.Cells(wks.Cells.FindString("Approve order", Nothing).Row, wks.Cells.FindString("Prop:Version", Nothing).Column).PutValue("7")
        wbk.Save(Path.ChangeExtension(strMap, "xlsx"))
        ' Deleting the .xls leaves only the edited .xlsx for this map in the folder the import
        ' reads.
        File.Delete(Path.ChangeExtension(strMap, "xls"))

        ' This second RunTask overwrites tasks.xml with the import task.
        RunTask("<Task Type=""IMPORTPROPERTIES"" ExcelFilePath=""" & mFolder & """/>")

        ' The "Prop:Version" column of the workbook comes back as the activity's Version property.
        ' Activities is 1-based.
        Assert.Equal("7", CType(Reloaded(strMap).Activities(1), Activity).Properties("Version").Value.ToString())
    End Sub

    <Fact>
    Public Sub ImportPropertiesTaskSuspendsFileChangesForEachWorkbookOfTheFolder()
        MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"}, Nothing, "Sell")
        ' Two maps give two workbooks, hence two expected entries below.
        MakeMap(mFolder, "ship.vsdx", {"Ship goods"}, {"Goods"}, Nothing, "Deliver")
        LoadMaps(mFolder)
        RunTask("<Task Type=""EXPORTTOMULTIPLEEXCEL""/>")
        ' Turned on first, so any False seen while parsing can only come from the import.
        mdlMain.gfrmMainMDI.ProcessFileChanges = True
        ' Whether the map list leaves file changes alone as each workbook is read.
        Dim colSuspended As New List(Of Boolean)
        ' Records, for each "Parsing " message only, whether file changes were off at that moment;
        ' other progress messages are ignored.
        Dim onMessage As HelperEventProgress.ProgressDisplayMessageEventHandler = Sub(s, l) If s.StartsWith("Parsing ") Then colSuspended.Add(Not mdlMain.gfrmMainMDI.ProcessFileChanges)
        AddHandler gEventProgress.ProgressDisplayMessage, onMessage
        Try
            RunTask("<Task Type=""IMPORTPROPERTIES"" ExcelFilePath=""" & mFolder & """/>")
        Finally
            ' gEventProgress is global, so the handler is removed even on failure; otherwise later
            ' tests' messages would keep adding to this list.
            RemoveHandler gEventProgress.ProgressDisplayMessage, onMessage
        End Try

        ' One True per workbook: both were read with file changes suspended. The next assertion
        ' checks they are turned back on.
        Assert.Equal({True, True}, colSuspended)
        Assert.True(mdlMain.gfrmMainMDI.ProcessFileChanges)
    End Sub

    Private Shared Function ReadPart(ByVal strFile As String, ByVal strPart As String) As String
        ' The .vsdx is an OPC package; it is opened read-only so it can be read without Visio.
        Using pkg As Package = Package.Open(strFile, FileMode.Open, FileAccess.Read)
            ' The part URI is package-relative, such as "/visio/windows.xml". GetPart throws if
            ' the part does not exist.
            Using sr As New StreamReader(pkg.GetPart(New Uri(strPart, UriKind.Relative)).GetStream())
                Return sr.ReadToEnd()
            End Using
        End Using
    End Function

    Private Shared Sub WritePart(ByVal strFile As String, ByVal strPart As String, ByVal strText As String)
        Using pkg As Package = Package.Open(strFile, FileMode.Open, FileAccess.ReadWrite)
            ' FileMode.Create truncates the part, so shorter text leaves no old tail. The writer
            ' is disposed before the package, so the text is flushed into the part before the
            ' package saves on close.
            Using sw As New StreamWriter(pkg.GetPart(New Uri(strPart, UriKind.Relative)).GetStream(FileMode.Create))
                sw.Write(strText)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImportFromVsdConvertsAMapMadeFromTheShippedTemplate()
        ' The library is mOut, which holds no maps yet. The .vsd is added afterwards for the
        ' refresh to find.
        LoadMaps(mOut)
        Dim appVisio As New Microsoft.Office.Interop.Visio.Application
        ' Visio is driven through COM to make a new drawing from the shipped template, and SaveAs
        ' writes the older binary format because of the .vsd extension.
        appVisio.Documents.Add(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Process Navigator", "Templates and Stencils", "Renvarex", "Renvarex Process Map.vstx")).SaveAs(Path.Combine(mOut, "order.vsd"))
        ' Quitting releases Visio's hold on the file before the conversion reads it.
        appVisio.Quit()

        mdlMain.gfrmMainMDI.mnuRefreshVSDFiles.PerformClick()

        ' Compared in upper case, so the converted map passes whatever case its name is spelt in.
        Assert.Contains(Directory.GetFiles(mOut), Function(f) f.ToUpper().EndsWith("ORDER.VSDM"))
    End Sub

End Class
