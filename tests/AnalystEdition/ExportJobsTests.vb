Imports System.IO
Imports System.Linq
Imports System.Xml
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

' Part 001, the jobs that generate and export (planning chart, database, XML, Excel and Visio, re-save):
' each through its class as frmMain or clsTaskManager calls it after the licence check, on maps made
' from the shipped template (MapFixture).
<Collection("AnalystEdition")>
Public Class ExportJobsTests
    ''' <summary>
    ''' The maps and the export output go in separate temp folders, so the exported files stay out
    ''' of the folder that LoadMaps loads as the multi-map root.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvxexp_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mOut As String = Path.Combine(Path.GetTempPath(), "rvxexpout_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Only the output folder is created here; MakeMap creates the map folder itself.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mOut)
    End Sub

    ''' <summary>
    ''' Draws order.vsdx with the activity "Approve order", deliverables Order and Invoice, and node
    ''' "Sell". Order is an input of the activity and Invoice is its output. onPage runs on the page
    ''' before the save.
    ''' </summary>
    Private Function MakeOrderMap(Optional ByVal onPage As Action(Of MapPage) = Nothing) As String
        Dim strMap As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order", "Invoice"}, {"Order>Approve order", "Approve order>Invoice"}, "Sell", onPage)
        ' MakeMap leaves the drawing open in Visio; Visio closes as a generating job ends.
        gProcessObjects.CloseVisio()
        Return strMap
    End Function

    <Fact>
    Public Sub GeneratePlanningChartChartsThePlannedNodeOnItsYearPage()
        ' The node is marked for the plan, given start and due dates that both fall in the chart's
        ' first year, and made non-recurring, so it should be charted on that year's page only.
        MakeOrderMap(Sub(objPage)
                         objPage.Node.Properties("PlanInclude").Value = "TRUE"
                         objPage.Node.Properties("StartsOn").Value = "2026-03-01"
                         objPage.Node.Properties("DueBy").Value = "2026-06-30"
                         objPage.Node.Properties("NonRecurring").Value = "TRUE"
                     End Sub)
        LoadMaps(mFolder)
        Dim strChart As String = Path.Combine(mOut, "plan.vsdx")

        ' The chart covers two years, and its pages are then looked up by the year as their name.
        Dim objGenerator As New PlanningChartGenerator(strChart, 2026, 2027, False)
        objGenerator.GeneratePlanningChart(False)

        Dim app As New Visio.Application
        Dim doc As Visio.Document = app.Documents.Open(strChart)
        ' The text of every shape on the first year's page; Contains then looks for an exact
        ' match.
        Dim colTexts As List(Of String) = doc.Pages.Item("2026").Shapes.Cast(Of Visio.Shape)().Select(Function(s) s.Text).ToList()
        Assert.Contains("Sell", colTexts)
        ' The node must not appear on the second year's page, because its whole plan falls within
        ' the first year.
        Assert.DoesNotContain("Sell", doc.Pages.Item("2027").Shapes.Cast(Of Visio.Shape)().Select(Function(s) s.Text))
        doc.Close()
    End Sub

    <Fact>
    Public Sub ExportToDatabaseWritesTheActivityAndItsInputAndOutput()
        MakeOrderMap()
        LoadMaps(mFolder)
        ' Export creates the database at FileName, in the output folder.
        Dim strDatabase As String = Path.Combine(mOut, "process.mdb")

        Dim objDatabase As New clsDatabase
        objDatabase.FileName = strDatabase
        objDatabase.Export()

        ' The exported tables are read back through ADODB, on a connection string that names only
        ' the file.
        Dim conDatabase As New ADODB.Connection
        conDatabase.Open("Data Source=" & strDatabase & ";")
        Dim cmd As New ADODB.Command With {.ActiveConnection = conDatabase}
        ' Each activity is joined to its input deliverables through tblInput. The first row must
        ' be Approve order with Order, from the connection "Order>Approve order".
        cmd.CommandText = "SELECT a.Name AS Activity, d.Name AS Deliverable FROM tblActivity a JOIN tblInput i ON i.ActivityID = a.ActivityID JOIN tblDeliverable d ON d.DeliverableID = i.DeliverableID"
        Dim rstInput As ADODB.Recordset = cmd.Execute()
        Assert.Equal("Approve order", CStr(rstInput.Fields("Activity").Value))
        Assert.Equal("Order", CStr(rstInput.Fields("Deliverable").Value))
        ' Outputs go through tblOutput; the row expected is Invoice, from the connection "Approve
        ' order>Invoice".
        cmd.CommandText = "SELECT d.Name FROM tblOutput o JOIN tblDeliverable d ON d.DeliverableID = o.DeliverableID"
        Assert.Equal("Invoice", CStr(cmd.Execute().Fields("Name").Value))
        conDatabase.Close()
    End Sub

    <Fact>
    Public Sub ExportXmlHierarchyAndCatalogueListTheMapsActivity()
        MakeOrderMap()
        LoadMaps(mFolder)
        Dim strHierarchy As String = Path.Combine(mOut, "hierarchy.xml")
        Dim strCatalogue As String = Path.Combine(mOut, "catalogue.xml")

        ' Both files are written from the loaded model: the hierarchy lists the top-level
        ' activities, and the catalogue lists the map's content.
        gProcessObjects.WriteXml(strHierarchy)
        gProcessObjects.WriteXMLCatalogue(strCatalogue)

        Dim xmlHierarchy As New XmlDocument
        xmlHierarchy.Load(strHierarchy)
        ' The first activity under TopLevelActivities must be Approve order.
        Assert.Equal("Approve order", xmlHierarchy.SelectSingleNode("/ProcessNavigatorXml/TopLevelActivities/Activity/Name").InnerText)
        Dim xmlCatalogue As New XmlDocument
        xmlCatalogue.Load(strCatalogue)
        Assert.Contains("Approve order", xmlCatalogue.DocumentElement.InnerXml)
        ' Writing the catalogue also leaves WAcatalogue.xml in the same folder, and that file is
        ' checked by name only.
        Assert.True(File.Exists(Path.Combine(mOut, "WAcatalogue.xml")))
    End Sub

    <Fact>
    Public Sub ExportTasksWriteTheSingleWorkbookOneWorkbookPerMapAndTheVisioCopy()
        Dim strMap As String = MakeOrderMap()
        LoadMaps(mFolder)
        Dim strWorkbook As String = Path.Combine(mOut, "all maps.xlsx")
        Dim strTasks As String = Path.Combine(mOut, "Tasks.xml")
        ' One task set runs three exports in order: a single workbook at Target, then one workbook
        ' per map, then a Visio copy of each map.
        File.WriteAllText(strTasks, "<ProcessNavigator><TaskSets><TaskSet Name=""Export"">" &
                          "<Task Type=""EXPORTTOEXCELSINGLEFILE"" Target=""" & strWorkbook & """/>" &
                          "<Task Type=""EXPORTTOMULTIPLEEXCEL""/><Task Type=""EXPORTTOVISIO""/>" &
                          "</TaskSet></TaskSets></ProcessNavigator>")

        ' /TaskFile: names the task file directly, so no registry value is needed for it.
        Dim objTaskManager As New clsTaskManager With {.CommandLine = "/TaskSet:Export /TaskFile:""" & strTasks & """"}
        objTaskManager.RunTasks()

        ' FindString returns Nothing when the text is absent, so NotNull proves that the activity
        ' name is in the first worksheet.
        Assert.NotNull(New Aspose.Cells.Workbook(strWorkbook).Worksheets(0).Cells.FindString("Approve order", Nothing))
        ' The per-map workbook is expected beside its map, under the same name with the xls
        ' extension: order.vsdx gives order.xls.
        Assert.NotNull(New Aspose.Cells.Workbook(Path.ChangeExtension(strMap, "xls")).Worksheets(0).Cells.FindString("Approve order", Nothing))
        Dim app As New Visio.Application
        ' The Visio export likewise leaves order.vsd beside order.vsdx.
        Dim doc As Visio.Document = app.Documents.Open(Path.ChangeExtension(strMap, "vsd"))
        Assert.Contains("Approve order", doc.Pages(1).Shapes.Cast(Of Visio.Shape)().Select(Function(s) s.Text))
        doc.Close()
    End Sub

    <Fact>
    Public Sub UpgradeWithSaveAppliesThePendingChangesInVisioAndSaves()
        Dim strMap As String = MakeOrderMap()
        LoadMaps(mFolder)
        Dim objMap As Map = gProcessObjects.Maps.Item(strMap)
        Dim objActivity As Activity = objMap.Activities.Cast(Of Activity)().Single()
        ' Queues a load-time action in the map that sets Owner to "Sales desk" on the activity
        ' found by its matching reference. SaveLoadTimeActions writes the queue; the shape's cell
        ' is set only when Upgrade applies the action.
        objMap.AddUpdateCustomPropertyLoadTimeAction(objActivity.MatchingReference, "Owner", "Sales desk")
        objMap.SaveLoadTimeActions()

        Dim objUpgrade As New clsUpgradeMaps
        ' Upgrade with True applies the queued actions in Visio and saves the map, so the drawing
        ' reopened below should carry the value in its Prop.Owner cell.
        objUpgrade.Upgrade(True, Nothing)

        Dim app As New Visio.Application
        Dim doc As Visio.Document = app.Documents.Open(strMap)
        Dim shpActivity As Visio.Shape = doc.Pages(1).Shapes.Cast(Of Visio.Shape)().Single(Function(s) s.Text = "Approve order")
        ' ResultStr("") reads the cell's value as a string with no unit conversion.
        Assert.Equal("Sales desk", shpActivity.Cells("Prop.Owner").ResultStr(""))
        doc.Close()
    End Sub

    <Fact>
    Public Sub ExportToHtmlTaskThroughVisioWithTheAddInWritesEveryMap()
        ' Three maps, each with the single activity "<name> goods", the deliverable Goods and no
        ' node.
        For Each strName As String In {"buy", "make", "sell"}
            MakeMap(mFolder, strName & ".vsdx", {strName & " goods"}, {"Goods"})
        Next
        ' The drawings left open by MakeMap are closed before loading, so the export works on the
        ' saved files in a Visio it starts itself.
        gProcessObjects.CloseVisio()
        LoadMaps(mFolder)
        mdlMain.gfrmMainMDI.ProcessFileChanges = True
        Dim strTasks As String = Path.Combine(mOut, "Tasks.xml")
        ' Every attribute of the HTML task is given. Backup, header, footer and metadata are all
        ' off, and ExportModifiedFilesOnly is False, so each map is exported whether or not it has
        ' changed.
        File.WriteAllText(strTasks, "<ProcessNavigator><TaskSets><TaskSet Name=""Html""><Task Type=""EXPORTTOHTML"" TargetRoot=""" & mOut & """ Backup=""False"" BackupRoot=""" & mOut & """ HeaderPage="""" FooterPage="""" AddHeaderFooter=""False"" AddMetaData=""False""" &
                          " IncludePropertyValues=""False"" ConvertHyperlinkCircles=""False"" UseVisio2002MouseOver=""False"" UseDescriptionMouseOver=""False"" ExportModifiedFilesOnly=""False""/></TaskSet></TaskSets></ProcessNavigator>")

        ' The Visio started for the export connects the add-in, registered as start.sh registers it.
        QueuedDrawingTests.RegisterAddIn(True)
        ' Try/Finally unregisters the add-in even when the task run throws.
        Try
            Dim objTaskManager As New clsTaskManager With {.CommandLine = "/TaskSet:Html /TaskFile:""" & strTasks & """"}
            objTaskManager.RunTasks()
        Finally
            QueuedDrawingTests.RegisterAddIn(False)
        End Try

        ' The first page of each map is written as "<map>.page-1.html" under TargetRoot. Sorted by
        ' name, the list must be exactly the three files, so no map is skipped and none is written
        ' twice.
        Assert.True(File.Exists(Path.Combine(mOut, "listofhtml.xml")))
        Assert.Equal({"buy.page-1.html", "make.page-1.html", "sell.page-1.html"}, Directory.GetFiles(mOut, "*.page-1.html").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
    End Sub

End Class
