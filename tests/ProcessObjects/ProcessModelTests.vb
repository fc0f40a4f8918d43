Imports System.IO
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

' Part 012: the process model as the Analyst Edition (001) and the add-in (014) drive it. Maps are
' documents made from the shipped template through the Visio stand-in.
Public Class ProcessModelTests
    ''' <summary>
    ''' The template ships beside the test binaries, and every map the helpers make starts from it.
    ''' </summary>
    Private ReadOnly Template As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates and Stencils", "Renvarex", "Renvarex Process Map.vstx")
    ''' <summary>
    ''' A folder per test instance. The tests save maps and workbooks here, and one test moves the
    ''' folder away.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvx012_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Records every ProgressException a model reports. Tests assert the list stays empty, so an
    ''' error reported through events rather than thrown still fails the test.
    ''' </summary>
    Private ReadOnly mErrors As New List(Of String)

    ' An order process: "Approve order" takes Order in and gives Invoice out.
    Private Const OrderMap As String = "<Map><MapPages><MapPage Name=""P1"">" &
        "<Activities><Activity><UniqueID>{A1}</UniqueID><Name>Approve order</Name><IDEFInputs><DeliverableID>{D1}</DeliverableID></IDEFInputs>" &
        "<Outputs><DeliverableID>{D2}</DeliverableID></Outputs></Activity></Activities>" &
        "<Deliverables><Deliverable><UniqueID>{D1}</UniqueID><Name>Order</Name><Customers><ActivityID>{A1}</ActivityID></Customers></Deliverable>" &
        "<Deliverable><UniqueID>{D2}</UniqueID><Name>Invoice</Name><Suppliers><ActivityID>{A1}</ActivityID></Suppliers></Deliverable></Deliverables>" &
        "<Name>Page-1</Name><UniqueID>{P1}</UniqueID></MapPage></MapPages><Version>21</Version><NoVbaSupported>True</NoVbaSupported></Map>"

    ' A page whose node is named like an activity on the same page: the node's level depends on itself.
    Private Const LoopMap As String = "<Map><MapPages><MapPage Name=""P1"">" &
        "<Activities><Activity><UniqueID>{A9}</UniqueID><Name>Ship</Name></Activity></Activities>" &
        "<Node><UniqueID>{N9}</UniqueID><Name>Ship</Name></Node>" &
        "<Name>Page-1</Name><UniqueID>{P9}</UniqueID></MapPage></MapPages><Version>21</Version><NoVbaSupported>True</NoVbaSupported></Map>"

    ' Two activities each turn a Request into an Approval, from which "Reply" makes the Answer.
    Private Const TwoBranchMap As String = "<Map><MapPages><MapPage Name=""P1""><Activities>" &
        "<Activity><UniqueID>{A1}</UniqueID><Name>Approve</Name><IDEFInputs><DeliverableID>{D1}</DeliverableID></IDEFInputs><Outputs><DeliverableID>{D2}</DeliverableID></Outputs></Activity>" &
        "<Activity><UniqueID>{A2}</UniqueID><Name>Deputise</Name><IDEFInputs><DeliverableID>{D1}</DeliverableID></IDEFInputs><Outputs><DeliverableID>{D2}</DeliverableID></Outputs></Activity>" &
        "<Activity><UniqueID>{A3}</UniqueID><Name>Reply</Name><IDEFInputs><DeliverableID>{D2}</DeliverableID></IDEFInputs><Outputs><DeliverableID>{D3}</DeliverableID></Outputs></Activity></Activities><Deliverables>" &
        "<Deliverable><UniqueID>{D1}</UniqueID><Name>Request</Name><Customers><ActivityID>{A1}</ActivityID><ActivityID>{A2}</ActivityID></Customers></Deliverable>" &
        "<Deliverable><UniqueID>{D2}</UniqueID><Name>Approval</Name><Suppliers><ActivityID>{A1}</ActivityID><ActivityID>{A2}</ActivityID></Suppliers><Customers><ActivityID>{A3}</ActivityID></Customers></Deliverable>" &
        "<Deliverable><UniqueID>{D3}</UniqueID><Name>Answer</Name><Suppliers><ActivityID>{A3}</ActivityID></Suppliers></Deliverable></Deliverables>" &
        "<Name>Page-1</Name><UniqueID>{P2}</UniqueID></MapPage></MapPages><Version>21</Version><NoVbaSupported>True</NoVbaSupported></Map>"

    Public Sub New()
        Directory.CreateDirectory(mFolder)
    End Sub

    Private Function NewModel(ByVal enmCallingApplication As ProcessNavigatorConstants.enumCallingApplication) As ProcessModel
        ' Every model is made through here, so its progress exceptions reach mErrors as
        ' "information: message".
        Dim objModel As New ProcessModel(enmCallingApplication)
        AddHandler objModel.EventProgress.ProgressException, Sub(strInformation, ex) mErrors.Add(strInformation & ": " & ex.Message)
        Return objModel
    End Function

    ''' <summary>
    ''' A drawing made from the template and enabled for Process Navigator as the product enables
    ''' one, with the given map solution XML.
    ''' </summary>
    Private Function MakeMapFile(ByVal strName As String, ByVal strMapXml As String) As String
        Dim strFile As String = Path.Combine(mFolder, strName)
        Dim app As New Visio.Application
        ' GetFullPath normalises the template path before it is handed to Visio.
        Dim doc As Visio.Document = app.Documents.Add(Path.GetFullPath(Template))
        ' The map XML is wrapped in a SolutionXML element named after the element key. A drawing
        ' without this element reads as not enabled, as SavingThroughVisioEnablesADrawingAsAMap
        ' shows.
        doc.SolutionXMLElement("Process Navigator") = "<SolutionXML Name = 'Process Navigator'>" & strMapXml & "</SolutionXML>"
        ' The document is saved and closed, so the models later read the file from disk rather
        ' than a live document.
        doc.SaveAs(strFile)
        doc.Close()
        Return strFile
    End Function

    ''' <summary>
    ''' Data Manager > Create on a folder holding the order map (a .VSDM, as generated maps are named with
    ''' Visio 2013 or later registered, as an install leaves it), with the multi-map root chosen and an
    ''' activity property ticked, as frmMain.DisplayDM runs it.
    ''' </summary>
    Private Sub CreateDataManagerOnTheFolder(ByVal strFile As String, ByVal blnOpen As Boolean)
        ' Both the extension and the ProgID's CurVer point at version 15, so either lookup gives
        ' the same answer.
        Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(".vsd").SetValue("", "Visio.Drawing.15")
        Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("Visio.Drawing\CurVer").SetValue("", "Visio.Drawing.15")
        ' LoadFolder's *.vsdx filter does not match this file; only the Data Manager picks it up.
        MakeMapFile("order.VSDM", OrderMap)
        ' The model is not kept. It is made so that one exists, with its errors going to mErrors,
        ' before the Data Manager runs.
        NewModel(ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition)
        ' The root is the maps' folder itself, so the chosen folder lies at the root.
        ProcessNavigatorSupport.MultiMapRoot = mFolder
        Dim objDM As New DataManager(strFile)
        objDM.ChosenFolders.Add(mFolder)
        ' One property is named in Type:Property:DataType form: the Activity's Owner, as a string.
        objDM.AddObject("Activity:Owner:String", False)
        ' blnOpen decides whether the finished workbook goes to the opener. The opener test passes
        ' True; the sync test passes False.
        objDM.Create(blnOpen)
    End Sub

    Private Function LoadFolder(ByVal objModel As ProcessModel) As Map
        ' Each map is added by path. Non-.vsdx files in the folder, such as the VSDM map or the
        ' XML outputs, are skipped.
        For Each strFile As String In Directory.GetFiles(mFolder, "*.vsdx")
            objModel.Maps.Add(strFile)
        Next
        ' Returns the order map; any other map loaded alongside it stays reachable through
        ' objModel.Maps.
        Return objModel.Maps.Item(Path.Combine(mFolder, "order.vsdx"))
    End Function

    <Fact>
    Public Sub AFolderOfMapsLoadsWithItsActivitiesDeliverablesAndConnections()
        MakeMapFile("order.vsdx", OrderMap)
        MakeMapFile("loop.vsdx", LoopMap)
        Dim objModel As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition)

        Dim objMap As Map = LoadFolder(objModel)

        ' Both files load, the loop map included.
        Assert.Equal(2, objModel.Maps.Count)
        Dim objActivity As Activity = Assert.Single(objMap.Activities.Cast(Of Activity)())
        Assert.Equal("Approve order", objActivity.Name)
        Assert.Equal("Order", Assert.Single(objActivity.IDEFInputs.Cast(Of Deliverable)()).Name)
        Assert.Equal("Invoice", Assert.Single(objActivity.Outputs.Cast(Of Deliverable)()).Name)
        ' Maps each deliverable's name to its status. Order is taken in by the activity, so it is
        ' an input; Invoice is given out, so it is an output.
        Dim colStatus = objMap.Deliverables.Cast(Of Deliverable)().ToDictionary(Function(d) d.Name, Function(d) d.ConnectedStatus)
        Assert.Equal(Deliverable.trConnectedStatus.trInput, colStatus("Order"))
        Assert.Equal(Deliverable.trConnectedStatus.trOutput, colStatus("Invoice"))
        Assert.Empty(mErrors)
    End Sub

    <Fact>
    Public Sub CircularityIsFoundOnlyInTheMapWhoseNodeLeadsBackToItself()
        MakeMapFile("order.vsdx", OrderMap)
        Dim strLoop As String = MakeMapFile("loop.vsdx", LoopMap)
        Dim objModel As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition)
        LoadFolder(objModel)

        ' The order map has no node, so it has no cycle. In the loop map, the node Ship shares its
        ' name with an activity on its own page, so its level would depend on itself.
        Assert.False(objModel.CheckForCircularity(Path.Combine(mFolder, "order.vsdx")))
        Assert.True(objModel.CheckForCircularity(strLoop))
    End Sub

    <Fact>
    Public Sub EndToEndRoutesFollowBothBranchesThatMeetAtOneDeliverable()
        MakeMapFile("order.vsdx", TwoBranchMap)
        Dim objModel As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition)
        Dim objMap As Map = LoadFolder(objModel)

        ' As the E2E generator wizard sets its start point.
        Dim objFinder As New E2ERoutesFinder
        ' From Request, one route runs Request, Approve, Approval, Reply, Answer, and a second
        ' runs the same way through Deputise.
        objFinder.StartDeliverable = objMap.Deliverables.Cast(Of Deliverable)().Single(Function(d) d.Name = "Request")

        ' Count is a Long, hence 2L. Both routes meet at Approval and finish at the single end
        ' point, Answer.
        Assert.Equal(2L, objFinder.Count)
        Assert.Equal(1, objFinder.EndPoints(True).Count)
    End Sub

    <Fact>
    Public Sub TheXmlHierarchyAndTheXmlCatalogueHoldTheLoadedMaps()
        MakeMapFile("order.vsdx", OrderMap)
        Dim objModel As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition)
        LoadFolder(objModel)
        Dim strHierarchy As String = Path.Combine(mFolder, "hierarchy.xml")
        Dim strCatalogue As String = Path.Combine(mFolder, "catalogue.xml")

        ' The hierarchy and the catalogue are written to separate files from the same loaded
        ' model.
        objModel.WriteXml(strHierarchy)
        objModel.WriteXMLCatalogue(strCatalogue)

        Dim xmlHierarchy As XDocument = XDocument.Load(strHierarchy)
        ' The check passes if any element's text is the activity name, wherever it sits in the
        ' hierarchy.
        Assert.Contains(xmlHierarchy.Descendants(), Function(e) e.Value = "Approve order")
        Dim xmlCatalogue As XDocument = XDocument.Load(strCatalogue)
        ' The folder part of the path varies per test, so the check only needs the path to end in
        ' the file name.
        Assert.Contains(xmlCatalogue.Descendants("FullPathAndFileName"), Function(e) e.Value.EndsWith("order.vsdx"))
        Assert.Contains(xmlCatalogue.Descendants(), Function(e) e.Name.LocalName = "Deliverable" AndAlso e.Value.Contains("Invoice"))
        Assert.Empty(mErrors)
    End Sub

    <Fact>
    Public Sub DataManagerCreateOnAFolderSyncsItsVsdmMapAndHandsTheWorkbookToTheOpener()
        Dim strFile As String = Path.Combine(mFolder, "Order Data.xlsx")
        ' Clearing the log first means the one line Opened waits for can only be this workbook.
        OpenerLog.Clear()

        CreateDataManagerOnTheFolder(strFile, True)

        ' The workbook's Activity sheet, read back through Aspose.Cells, holds the activity synced
        ' from the VSDM map.
        Assert.NotNull(New Aspose.Cells.Workbook(strFile).Worksheets("Activity").Cells.FindString("Approve order", Nothing))
        ' Opened(1) polls for up to 10 seconds, because the opener runs as a separate process.
        Assert.Equal({strFile}, OpenerLog.Opened(1))
        Assert.Empty(mErrors)
    End Sub

    <Fact>
    Public Sub ADataManagerSyncWhileItsFolderIsAwayKeepsTheFoldersRows()
        ' The workbook's name is the folder path plus a suffix, so it sits beside the folder
        ' rather than in it. Moving the folder therefore leaves the workbook where Synchronise
        ' looks for it.
        Dim strFile As String = mFolder & " Order Data.xlsx"
        CreateDataManagerOnTheFolder(strFile, False)

        ' The maps' folder cannot be reached (a share that is offline) when Synchronise runs, as frmMain runs it.
        Directory.Move(mFolder, mFolder & ".away")
        ' A new DataManager opens the same workbook by path, as a later session would.
        Dim objSync As New DataManager(strFile)
        objSync.Synchronise()

        ' The rows written at Create are still there after a sync that could not read the folder.
        Assert.NotNull(New Aspose.Cells.Workbook(strFile).Worksheets("Activity").Cells.FindString("Approve order", Nothing))
    End Sub

    <Fact>
    Public Sub VisioStartsAndClosesInsideTheProgramWithoutEndingIt()
        Dim objModel As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition)

        ' StartVisio returns a Short, hence the literal 7S.
        Assert.Equal(7S, objModel.StartVisio())   ' visOK
        Assert.True(objModel.IsVisioRunning)
        objModel.CloseVisio()

        ' Still here: closing quit the in-process Visio and killed no process.
        Assert.False(objModel.IsVisioRunning)
    End Sub

    <Fact>
    Public Sub SavingThroughVisioEnablesADrawingAsAMap()
        Dim strFile As String = Path.Combine(mFolder, "plain.vsdx")
        Dim app As New Visio.Application
        Dim doc As Visio.Document = app.Documents.Add("")
        doc.SaveAs(strFile)
        doc.Close()
        Dim objModel As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition)
        ' A drawing that is not enabled has no solution part: the read fails with the NullReferenceException
        ' that 001's TryFileWithErrorHandling reports as "Please check that the file is enabled."
        Assert.Throws(Of NullReferenceException)(Function() objModel.GetPNDocumentType(strFile))

        ' After this call the file reads as a map and Visio is no longer running. The call
        ' therefore starts and closes its own Visio.
        objModel.SaveUsingVisioNoProgressNoDialogs(strFile, True, True, True)

        Assert.Equal(ProcessNavigatorConstants.enumPNDocumentType.trMap, objModel.GetPNDocumentType(strFile))
        Assert.False(objModel.IsVisioRunning)
    End Sub

    ''' <summary>
    ''' The add-in's way of drawing a map: the document opens in Visio, the model adds its


    ''' elements, and the solution XML is written before the save.
    ''' </summary>
    Private Function DrawMapInVisio(ByVal objModel As ProcessModel, ByVal app As Visio.Application, ByVal strFile As String) As Map
        ' As the options dialog records it: the stencil the elements are dropped from.
        ProcessNavigatorSupport.StencilFileName = Path.Combine(Path.GetDirectoryName(Template), "Renvarex Process Map.vssx")
        Dim doc As Visio.Document = app.Documents.Add(Path.GetFullPath(Template))
        ' The XML holds a map with a version and the VBA flag but no pages. The page object used
        ' next exists once Maps.Add has read the document.
        doc.SolutionXMLElement("Process Navigator") = "<SolutionXML Name = 'Process Navigator'><Map><Version>21</Version><NoVbaSupported>True</NoVbaSupported></Map></SolutionXML>"
        ' The document is saved before Maps.Add, so it has the FullName that Maps.Item is keyed
        ' on.
        doc.SaveAs(strFile)
        ' Added as an open document (True), so the elements created next are drawn on its pages.
        objModel.Maps.Add(doc, True)
        Dim objMap As Map = objModel.Maps.Item(strFile)
        Dim objPage As MapPage = objMap.MapPages(1)
        ' The activity and the deliverable share the point (2, 3); the tests rely only on the link
        ' between them, not on their layout.
        Dim objActivity As Activity = objPage.CreateActivity("Approve order", 2.0, 3.0)
        Dim objOrder As Deliverable = objPage.CreateDeliverable("Order", "Deliverable", 2.0, 3.0)
        objOrder.ConnectCustomer(objActivity)
        ' The map is written into the solution XML before the save, so the file on disk holds the
        ' new elements. Using disposes the interface once it has written.
        Using objFileInterface As New VisioInterface.VisioAPISolutionXmlFileInterface(doc)
            objFileInterface.UpdateSolutionXML(objMap)
        End Using
        doc.Save()
        Return objMap
    End Function

    <Fact>
    Public Sub AQueuedLoadTimeItemIsAppliedWhenTheMapNextOpensInVisio()
        Dim strFile As String = Path.Combine(mFolder, "order.vsdx")
        Dim app As New Visio.Application
        Dim objEditor As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trMappingEdition)
        Dim objDrawn As Map = DrawMapInVisio(objEditor, app, strFile)
        ' The document is closed and the map removed from the editor's model, so neither a live
        ' document nor a model entry holds the file when the Analyst Edition reads it.
        objDrawn.Document.Close()
        objEditor.Maps.Delete(strFile)

        ' The Analyst Edition queues the change into the file without Visio.
        Dim objAnalyst As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition)
        objAnalyst.Maps.Add(strFile)
        Dim objMap As Map = objAnalyst.Maps.Item(strFile)
        ' DrawMapInVisio made exactly one activity, so Single finds it.
        Dim objQueued As Activity = objMap.Activities.Cast(Of Activity)().Single()
        ' The change is queued under the activity's MatchingReference, the key by which that
        ' activity is found again when the map next loads.
        objMap.AddUpdateCustomPropertyLoadTimeAction(objQueued.MatchingReference, "Owner", "Sales")
        ' The queue is written into the file here; the opener model below reads only the file.
        objMap.SaveLoadTimeActions()

        ' The add-in applies it when the document is opened.
        Dim objOpener As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trMappingEdition)
        ' The same Visio application reopens the file, and a fresh Mapping Edition model adds it
        ' as open. The queued Owner value is expected to be applied at this point.
        objOpener.Maps.Add(app.Documents.Open(strFile), True)
        Dim objApplied As Activity = objOpener.Maps.Item(strFile).Activities.Cast(Of Activity)().Single()
        Assert.Equal("Sales", objApplied.Properties.Item("Owner").Value)
    End Sub

    <Fact>
    Public Sub DeletingADecisionShapeTakesItOutOfThePagesActivities()
        Dim app As New Visio.Application
        Dim objModel As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trMappingEdition)
        Dim objPage As MapPage = DrawMapInVisio(objModel, app, Path.Combine(mFolder, "decide.vsdx")).MapPages(1)
        ' This overload takes a master name, Decision, before the position. The count of 2
        ' includes the activity drawn by DrawMapInVisio.
        Dim objDecision As Activity = objPage.CreateActivity("In stock?", "Decision", 4.0, 3.0)
        Assert.Equal(2, objPage.Activities.Count)

        ' The add-in's ShapeDelete handler, as the user deletes the decision shape.
        objPage.DeleteShape(objDecision.Source)

        ' Only the drawn activity remains once the decision is deleted.
        Assert.Equal("Approve order", Assert.Single(objPage.Activities.Cast(Of Activity)()).Name)
        Assert.Empty(mErrors)
    End Sub

    <Fact>
    Public Sub AutoLayoutSetsThePagePlacementAndRoutingStyles()
        Dim app As New Visio.Application
        Dim objModel As ProcessModel = NewModel(ProcessNavigatorConstants.enumCallingApplication.trMappingEdition)
        Dim objPage As MapPage = DrawMapInVisio(objModel, app, Path.Combine(mFolder, "layout.vsdx")).MapPages(1)

        objPage.LayoutShapes()

        ' Flowchart placement, one level deep, with centre-to-centre routing.
        Assert.Equal({2.0, 1.0, 6.0}, {"PlaceStyle", "PlaceDepth", "RouteStyle"}.Select(Function(c) objPage.Source.PageSheet.Cells(c).ResultIU).ToArray())
        Assert.Empty(mErrors)
    End Sub

    <Fact>
    Public Sub AnActivitysOutputIsGluedToTheDeliverablesLeftSide()
        Dim app As New Visio.Application
        Dim objMap As Map = DrawMapInVisio(NewModel(ProcessNavigatorConstants.enumCallingApplication.trMappingEdition), app, Path.Combine(mFolder, "sides.vsdx"))
        ' The new deliverable sits to the right of the activity, at (4, 3).
        Dim objInvoice As Deliverable = objMap.MapPages(1).CreateDeliverable("Invoice", "Deliverable", 4.0, 3.0)

        objMap.Activities.Cast(Of Activity)().Single().ConnectOutput(objInvoice)

        ' The connection point the connector's end is glued to lies on the left edge.
        Dim intRow As Integer = objInvoice.Source.FromConnects(1).ToPart - Visio.VisToParts.visConnectionPoint
        ' That row's X is 0 in the shape's local coordinates, which is its left edge.
        Assert.Equal(0.0, objInvoice.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, intRow, Visio.VisCellIndices.visX).ResultIU)
    End Sub

    <Fact>
    Public Sub ThePropertyIndexHoldsEachPropertyOfTheMapsElements()
        Dim app As New Visio.Application
        Dim objMap As Map = DrawMapInVisio(NewModel(ProcessNavigatorConstants.enumCallingApplication.trMappingEdition), app, Path.Combine(mFolder, "index.vsdx"))
        Dim objOrder As Deliverable = objMap.Deliverables.Cast(Of Deliverable)().Single()

        ' Keys join an element's MatchingReference and a property name with "#", and each entry
        ' holds the property object itself.
        Dim colIndex As SortedList = objMap.PropertiesIndexedByMatchingReference()

        ' Assert.Same checks that the index holds the very object the deliverable exposes, not an
        ' equal one.
        Assert.Same(objOrder.Properties.Item("Description"), colIndex(objOrder.MatchingReference & "#Description"))
        ' The index has more entries than one deliverable's properties, because the activity's
        ' properties are indexed too.
        Assert.True(colIndex.Count > objOrder.Properties.Count)
    End Sub

    <Fact>
    Public Sub APageRankFollowsItsShapeWhenTheShapeMoves()
        Dim app As New Visio.Application
        Dim objPage As MapPage = DrawMapInVisio(NewModel(ProcessNavigatorConstants.enumCallingApplication.trMappingEdition), app, Path.Combine(mFolder, "rank.vsdx")).MapPages(1)
        Dim objShip As Activity = objPage.CreateActivity("Ship", 2.0, 4.0)
        ' The expected ranks follow left-to-right order, then top-to-bottom at equal X, padded to
        ' three digits. At (2, 4), Ship is above the two shapes at (2, 3), so it ranks 001.
        Assert.Equal("001", objShip.PageRankUnique)

        ' The user drags "Ship" below the other shapes, then to their left.
        objShip.Source.Cells("PinY").ResultIU = 1.0
        ' At (2, 1), Ship is below both shapes at X=2, so it ranks last of three: 003.
        Assert.Equal("003", objShip.PageRankUnique)
        objShip.Source.Cells("PinX").ResultIU = 1.0
        ' At (1, 1), Ship lies left of every other shape, so it ranks first again. The rank is
        ' read after each move, so it follows the current position.
        Assert.Equal("001", objShip.PageRankUnique)
    End Sub

    <Fact>
    Public Sub ResettingSvgHyperlinksReadsOnlyThePageTheSvgShows()
        ' Save as Web's data.xml, listing both pages of the drawing; shape IDs repeat from page to page.
        Dim strPage As String = "<Page ID=""{0}""><Shapes><Shape ID=""1""><Scratch><B><SolutionXML><Hyperlinks xmlns=""urn:schemas-microsoft-com:office:visio:dghlinkext"">" &
            "<Hyperlink ID=""1""><Description></Description><Address>{1}</Address><NewWindow>0</NewWindow></Hyperlink></Hyperlinks></SolutionXML></B></Scratch></Shape></Shapes></Page>"
        Dim strData As String = Path.Combine(mFolder, "data.xml")
        ' The page IDs are 0 and 4, and on each page shape 1 links somewhere different. Reading
        ' the wrong page would yield order.htm.
        File.WriteAllText(strData, "<VisioDocument><Pages>" & String.Format(strPage, 0, "order.htm") & String.Format(strPage, 4, "invoice.htm") & "</Pages></VisioDocument>")
        ' The second page's SVG as Visio exports it.
        Dim strSvg As String = Path.Combine(mFolder, "svg_2.svg")
        ' The SVG's foreground page group has v:mID 4, matching the second page's ID. It holds
        ' shape mID 1 inside a link whose href is still the page name.
        File.WriteAllText(strSvg, "<svg xmlns=""http://www.w3.org/2000/svg"" xmlns:xlink=""http://www.w3.org/1999/xlink"" xmlns:v=""http://schemas.microsoft.com/visio/2003/SVGExtensions/"">" &
            "<g v:mID=""4"" v:index=""2"" v:groupContext=""foregroundPage""><a xlink:href=""Page-2""><g v:mID=""1"" v:groupContext=""shape""/></a></g></svg>")

        ' As Export to HTML post-processes the page's SVG.
        Dim svgPp As New SVGPostProcessor(strSvg)
        ' The links are rewritten from data.xml, and Save writes the SVG back to the same file.
        svgPp.ResetSVGHyperlinks(strData)
        svgPp.Save()

        ' Exactly one link remains, and it now points at invoice.htm, the address of page 4's
        ' shape 1.
        Assert.Equal("invoice.htm", XDocument.Load(strSvg).Descendants("{http://www.w3.org/2000/svg}a").Single().Attribute("{http://www.w3.org/1999/xlink}href").Value)
    End Sub
End Class
