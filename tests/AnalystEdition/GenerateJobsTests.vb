Imports System.IO
Imports Microsoft.Win32
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

' Part 001, refresh inheritance, generate next level and generate process hierarchy:
' behind the licence check, each class called as clsTaskManager or its frmMain wizard calls it, on a
' two-level model drawn from the shipped template: "Sell" on the top map, drilled down into a map
' whose node is "Sell".
<Collection("AnalystEdition")>
Public Class GenerateJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance draws its maps in its own temp folder, named with a fresh GUID.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvxgen_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit calls Dispose after each test, so the maps a test loaded do not stay in
    ''' gProcessObjects for the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        UnloadMaps()
    End Sub

    ''' <summary>
    ''' "Sell" drills down to the lower map, whose node links back up to the top map (queued in its
    ''' file as Generate Next Level queues it).
    ''' </summary>
    Private Function MakeTwoLevels(Optional ByVal onTopPage As Action(Of MapPage) = Nothing) As String
        ' The top map has node "Company" and a single activity, "Sell", whose hyperlink is set to
        ' "sell.vsdx". onTopPage runs after that link is in place, so it can change the same
        ' activity.
        Dim strTop As String = MakeMap(mFolder, "top.vsdx", {"Sell"}, {}, strNode:="Company",
                                       onPage:=Sub(p)
                                                   p.Activities.Cast(Of Activity)().Single().HyperlinkAddress = "sell.vsdx"
                                                   If onTopPage IsNot Nothing Then onTopPage(p)
                                               End Sub)
        Dim strNodeId As String = Nothing
        ' The lower map's node UniqueID is captured in the page callback, because the back button
        ' added below must name that node.
        Dim strSell As String = MakeMap(mFolder, "sell.vsdx", {"Take order", "Ship goods"}, {}, strNode:="Sell", onPage:=Sub(p) strNodeId = p.Node.UniqueID)
        ' The saved file is opened read/write outside Visio so that a back-button action can be
        ' added to its load-time queue.
        Using objFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(strSell, FileAccess.ReadWrite, False)
            Dim objActions As New LoadTimeProcessingInterface(objFile)
            ' The back button links to the top map's Page-1 by a path relative to sell.vsdx, and
            ' carries the UniqueID of the lower map's node.
            objActions.AddBackButton(0.9, 0.8, FileSupport.GetRelativePath(strSell, strTop, Nothing), "Page-1", strNodeId)
            objActions.Save(objFile)
        End Using
        Return strSell
    End Function

    ''' <summary>The texts of the shapes on the drawing's pages, as Visio shows them.</summary>
    Private Function ShapeTexts(ByVal strFile As String) As List(Of String)
        ' Starts a new Visio application for each call; Finally closes the document even when
        ' reading the shapes fails.
        Dim doc As Visio.Document = New Visio.Application().Documents.Open(strFile)
        Try
            ' The shapes of every page are flattened into one list, so a caller can look for a
            ' text without knowing which page it is on.
            Return doc.Pages.Cast(Of Visio.Page)().SelectMany(Function(p) p.Shapes.Cast(Of Visio.Shape)()).Select(Function(s) s.Text).ToList()
        Finally
            doc.Close()
        End Try
    End Function

    <Fact>
    Public Sub RefreshInheritanceCopiesAnInheritablePropertyDownToTheChildActivities()
        ' The properties file declares one activity property, Owner, marked inheritable, and the
        ' Mapping Edition's registry value is pointed at it.
        Dim strProperties As String = Path.Combine(mFolder, "Properties.xml")
        Directory.CreateDirectory(mFolder)
        File.WriteAllText(strProperties, "<Properties><ActivityProperties><group groupName=""G"" groupCaption=""General"">" &
            "<row rowName=""Owner"" rowCaption=""Owner"" rowType=""0"" rowInheritable=""true""></row>" &
            "</group></ActivityProperties><DeliverableProperties/><NodeProperties/></Properties>")
        ' Owner is set to "Sales" only on the top map's activity "Sell"; the child activities are
        ' in sell.vsdx, reached through the link.
        Dim strSell As String = MakeTwoLevels(Sub(p) p.Activities.Cast(Of Activity)().Single().Properties.Item("Owner", True).Value = "Sales")
        ' Using disposes the key when the test ends, and the value itself is removed in Finally.
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition")
            key.SetValue("Properties XML File", strProperties)
            Try
                LoadMaps(mFolder)

                Dim inherit As New clsInherit
                inherit.PerformInheritance()

                ' Reloaded reads sell.vsdx again from disk, so the check sees what
                ' PerformInheritance saved. Both Take order and Ship goods must now hold "Sales".
                Assert.All(Reloaded(strSell).Activities.Cast(Of Activity)(), Sub(a) Assert.Equal("Sales", a.Properties.Item("Owner").Value))
            Finally
                key.DeleteValue("Properties XML File", False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GenerateNextLevelDrawsAnActivityPerSelectedPage()
        Dim strSell As String = MakeTwoLevels()
        LoadMaps(mFolder)
        ' The subfolder "next" is not created by the test before the target path is used.
        Dim strTarget As String = Path.Combine(mFolder, "next", "level.vsdm")

        Dim objGNL As New clsGNL
        ' One selected page, page 1 of sell.vsdx, whose node is "Sell"; the generated level should
        ' draw an activity named after that node.
        objGNL.MapPages = New Collection From {gProcessObjects.Maps.Item(strSell).MapPages(1)}
        objGNL.FullPathAndFileName = strTarget
        objGNL.PageName = "Map Page-1"
        objGNL.GenerateNextLevel()

        ' The node's name must appear among the shapes of the generated drawing.
        Assert.Contains("Sell", ShapeTexts(strTarget))
    End Sub

    <Fact>
    Public Sub GenerateNextLevelCancelledOnItsFirstStepSavesNoActivity()
        Dim strSell As String = MakeTwoLevels()
        LoadMaps(mFolder)
        Dim strTarget As String = Path.Combine(mFolder, "next", "level.vsdm")
        ' The progress window's Cancel button, pressed as the target page is made.
        Dim Cancel As HelperEventProgress.ProgressIncrementEventHandler = Sub(s, m, o) gEventProgress.CancelRequested()
        ' gEventProgress is global, so the handler is removed in Finally to keep it from
        ' cancelling work in later tests.
        AddHandler gEventProgress.ProgressIncrement, Cancel

        Dim objGNL As New clsGNL
        objGNL.MapPages = New Collection From {gProcessObjects.Maps.Item(strSell).MapPages(1)}
        objGNL.FullPathAndFileName = strTarget
        objGNL.PageName = "Map Page-1"
        Try
            objGNL.GenerateNextLevel()
        Finally
            RemoveHandler gEventProgress.ProgressIncrement, Cancel
        End Try

        ' Passes when no target was written, or when the one written has no shape with the text
        ' "Sell".
        Assert.False(File.Exists(strTarget) AndAlso ShapeTexts(strTarget).Contains("Sell"))
    End Sub

    <Fact>
    Public Sub GenerateNextLevelQueuesABackButtonOnEverySelectedPageOfAMap()
        ' buy.vsdx gets two pages, each with a node: "Buy" on page 1 and "Pay" on Page-2, which
        ' the callback creates.
        Dim strBuy As String = MakeMap(mFolder, "buy.vsdx", {"Order stock"}, {}, strNode:="Buy", onPage:=Sub(p) p.ParentMap.CreatePage("Page-2").CreateNode("Pay"))
        LoadMaps(mFolder)
        Dim colPages As MapPages = gProcessObjects.Maps.Item(strBuy).MapPages
        ' The node IDs are captured in page order before generation, to compare with the back
        ' buttons queued afterwards.
        Dim strNodeIds As String() = {colPages(1).Node.UniqueID, colPages(2).Node.UniqueID}

        Dim objGNL As New clsGNL
        objGNL.MapPages = New Collection From {colPages(1), colPages(2)}
        objGNL.FullPathAndFileName = Path.Combine(mFolder, "next", "level.vsdm")
        objGNL.PageName = "Map Page-1"
        objGNL.GenerateNextLevel()

        Using objFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(strBuy, FileAccess.Read, False)
            ' The back buttons queued in buy.vsdx are read from the file without Visio. Equal
            ' compares sequences, so there must be one button per selected page, naming that
            ' page's node, in page order.
            Assert.Equal(strNodeIds, New LoadTimeProcessingInterface(objFile).Children.OfType(Of AddBackButtonLTPItem)().Select(Function(b) b.NodeUniqueId))
        End Using
    End Sub

    <Fact>
    Public Sub GenerateNextLevelGoesOnPastALaterMapWhosePageHasNoNode()
        ' sell.vsdx has node "Sell". pack.vsdx is given no strNode, so its page has no node.
        Dim strSell As String = MakeMap(mFolder, "sell.vsdx", {"Take order"}, {}, strNode:="Sell")
        Dim strPack As String = MakeMap(mFolder, "pack.vsdx", {"Pack goods"}, {})
        LoadMaps(mFolder)
        Dim strTarget As String = Path.Combine(mFolder, "next", "level.vsdm")

        Dim objGNL As New clsGNL
        ' The nodeless page is selected after the page that has a node, so generation must go on
        ' past it.
        objGNL.MapPages = New Collection From {gProcessObjects.Maps.Item(strSell).MapPages(1), gProcessObjects.Maps.Item(strPack).MapPages(1)}
        objGNL.FullPathAndFileName = strTarget
        objGNL.PageName = "Map Page-1"
        objGNL.GenerateNextLevel()

        ' The node of the first page must still be drawn, even though the later page had none.
        Assert.Contains("Sell", ShapeTexts(strTarget))
    End Sub

    <Fact>
    Public Sub GenerateProcessHierarchyDrawsEveryProcessLevel()
        ' The two-level model: "Sell" on the top map drills down to sell.vsdx, which holds Take
        ' order and Ship goods.
        MakeTwoLevels()
        LoadMaps(mFolder)
        Dim strTarget As String = Path.Combine(mFolder, "hierarchy", "hierarchy.vsdx")
        ' The target folder is created before this generator runs.
        Directory.CreateDirectory(Path.GetDirectoryName(strTarget))

        Dim phGenerator As New clsProcessHierarchy
        phGenerator.FullPathAndFileName = strTarget
        phGenerator.GenerateProcessHierarchy(False)

        Dim colTexts As List(Of String) = ShapeTexts(strTarget)
        ' Names from both levels must be drawn: "Sell" from the top map and "Take order" from the
        ' map below it.
        Assert.Contains("Sell", colTexts)
        Assert.Contains("Take order", colTexts)
    End Sub

    <Fact>
    Public Sub GenerateSinglePageModelEndsOnTwoMapsThatFeedEachOther()
        ' Goods and Cash pass between the two maps, as deliverables internal to the process.
        Dim Internal As Action(Of MapPage) = Sub(p) p.Deliverables.Cast(Of Deliverable)().ToList().ForEach(Sub(d) d.InternalStatus = Deliverable.trInternalStatus.trInternal)
        ' Buy takes Cash and produces Goods, while Sell takes Goods and produces Cash, so each
        ' map's output is the other map's input.
        MakeMap(mFolder, "buy.vsdx", {"Buy goods"}, {"Cash", "Goods"}, {"Cash>Buy goods", "Buy goods>Goods"}, "Buy", Internal)
        MakeMap(mFolder, "sell.vsdx", {"Sell goods"}, {"Goods", "Cash"}, {"Goods>Sell goods", "Sell goods>Cash"}, "Sell", Internal)
        ' Visio is closed only after both drawings are saved, and before the folder is loaded.
        gProcessObjects.CloseVisio()
        LoadMaps(mFolder)
        Dim strTarget As String = Path.Combine(mFolder, "model", "model.vsdx")
        Directory.CreateDirectory(Path.GetDirectoryName(strTarget))

        Dim e2eGD As New E2EGenerator
        e2eGD.FullPathAndFileName = strTarget
        e2eGD.GenerateE2EDiagram(False)

        ' The two nodes form a ring, with no root node to grow a tree from and no end to make a chain.
        Dim doc As Visio.Document = New Visio.Application().Documents.Open(strTarget)
        ' Equal compares the sequence, so the three page names must appear in exactly this order.
        Assert.Equal({"Complex Flows", "Process Islands", "Process Chains"}, doc.Pages.Cast(Of Visio.Page)().Select(Function(p) p.Name))
        doc.Close()
    End Sub

End Class
