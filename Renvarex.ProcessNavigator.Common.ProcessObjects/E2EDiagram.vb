' Builds and lays out an end-to-end diagram of the loaded process model inside a Visio document.
' The document constructor wraps every Visio page in an E2EDiagramPage and then runs the load-time
' actions stored with the document. The main action snapshots the model's loaded files, adds maps
' from a catalogue, clears the first page and drops a copy of each node's map page through the
' horizontal, vertical and chain tree routines. Those routines share the E2EShape and
' E2EInstancedHorizontally state on each Node, plus this class's layer-height, page-height and
' anchor fields. Connectors are added only after every shape is placed, and the Finally block
' clears node shape references and reverts the snapshot.
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.Infrastructure.CommonEnums
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.RegistryInterface
Imports Renvarex.ProcessNavigator.Common.Helper.VisioSupport
Imports Renvarex.ProcessNavigator.Common.ProcessObjects.VisioInterface
Imports Diag = Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio

''' <summary>
''' The document constructor sets Pages to an E2EDiagramPages instance, and the E2EDiagramPages
''' property casts Pages back to that type.
''' </summary>
Public Class E2EDiagram : Inherits DocumentBase
    ''' <summary>
    ''' Tag name for the outer element written by both solution XML properties below.
    ''' </summary>
    Private Const c_strE2EDiagramTagName As String = SolutionXmlFileInterface.PN_DOCUMENT_TYPE_E2EDIAGRAM


    ''' <summary>
    ''' Pages are read from 1 to Count because Visio page collections are 1-based. Each page is
    ''' wrapped and keyed before ProcessActions runs, so load-time actions can rely on
    ''' E2EDiagramPages(1) as their target page.
    ''' </summary>
    Friend Sub New(ByRef docObj As Diag.Document, ByVal blnEnableUpgrade As Boolean)
        MyBase.New(docObj)

        mstrVersion = "1"

        Pages = New E2EDiagramPages

        For shtPageIndex As Short = 1 To DirectCast(Document, Visio.IVDocument).Pages.Count
            ' A progress message is raised before each page is wrapped, so if wrapping fails, the
            ' last message names the page that was being loaded.
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading page " & DirectCast(Document, Visio.IVDocument).Pages.Item(shtPageIndex).Name, ProcessNavigatorConstants.MessageStatus.trMedium)
            AddE2EPage(DirectCast(Document, Visio.IVDocument).Pages.Item(shtPageIndex), blnEnableUpgrade)
        Next shtPageIndex

        ' Runs only after every page has been wrapped, so the actions see the full page
        ' collection.
        ProcessActions()
    End Sub


    ''' <summary>
    ''' Wraps a Visio page and stores it under its GlobalUniqueID. CreatePage later finds wrappers
    ''' by the key FullPathAndFileName &amp; "!" &amp; page-sheet UniqueID, so both lookups depend
    ''' on those two strings matching.
    ''' </summary>
    Public Sub AddE2EPage(ByVal pagObj As Diag.Page, ByVal blnEnableUpgrade As Boolean)
        Dim objDiagramPage As New E2EDiagramPage(pagObj, Me)

        Pages.Add(objDiagramPage, objDiagramPage.GlobalUniqueID)
    End Sub


    ''' <summary>
    ''' Empty override: this document type does nothing for multi-file Excel export.
    ''' </summary>
    Public Overrides Sub ExportToMultipleExcel()

    End Sub

    ''' <summary>
    ''' E2E Diagrams do not yet export information so this routine does not do anything
    ''' </summary>
    Friend Overrides Sub LoadPropertiesFromVDX()

    End Sub


    ''' <summary>
    ''' Runs the stored load-time actions in a fixed order: every catalogue-generation item first,
    ''' then every hyperlink update, and then, in the mapping edition only, a rewrite of the
    ''' document's solution XML. When HasItems is false, nothing runs between the two progress
    ''' messages. Any exception outside the per-hyperlink Try is reported with the map's path and
    ''' ends the remaining work.
    ''' </summary>
    Protected Overrides Sub ProcessActions(ByVal loadTimeProcessingInterface As LoadTimeProcessingInterface)
        Dim blnActionProbablyCauseError As Boolean = False

        Try
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Starting load-time actions", ProcessNavigatorConstants.MessageStatus.trMedium)

            If loadTimeProcessingInterface.HasItems Then

                ' Process all the actions
                Dim itemsGenerateMMoaPageFromCatalogue As GenerateMMoaPageFromCatalogueLTPItem() = loadTimeProcessingInterface.ReadGenerateMMoaPageFromCatalogue

                ' Catalogue items have no Try of their own. An exception in one skips the later
                ' items and all hyperlink updates and lands in the outer Catch.
                For Each itemGenerateMMoaPageFromCatalogue As GenerateMMoaPageFromCatalogueLTPItem In itemsGenerateMMoaPageFromCatalogue
                    ProcessGenerateMMoaPFromCatalogueLoadTimeAction(itemGenerateMMoaPageFromCatalogue)
                Next

                Dim UpdateToVSDMHyperlinksLTPItems As UpdateToVSDMHyperlinkLTPItem() = loadTimeProcessingInterface.ReadUpdateToVSDMHyperlinks
                ' Each hyperlink update has its own Try, so a failure is reported and the loop
                ' carries on with the next item.
                For Each itemUpdateToVSDMHyperlinksLTPItem As UpdateToVSDMHyperlinkLTPItem In UpdateToVSDMHyperlinksLTPItems
                    Try
                        ProcessUpdateToVSDMHyperlinkLoadTimeAction(itemUpdateToVSDMHyperlinksLTPItem)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Update To VSDM Hyperlinks load time action.", ex)
                    End Try
                Next itemUpdateToVSDMHyperlinksLTPItem
                If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                    ' The Using block disposes the interface even if UpdateSolutionXML throws.
                    Using objSolutionXmlFileInterface As New VisioAPISolutionXmlFileInterface(Document)
                        objSolutionXmlFileInterface.UpdateSolutionXML(Me)
                    End Using
                End If
            End If
            gProcessModel.EventProgress.RaiseDisplayProgressMessage(String.Concat("Finished load-time actions"), ProcessNavigatorConstants.MessageStatus.trMedium)
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("An error has occurred processing actions in the Map " & FullPathAndFileName, ex)

        End Try
    End Sub


    ''' <summary>
    ''' Generate the MMoAP
    ''' </summary>
    Protected Sub ProcessGenerateMMoaPFromCatalogueLoadTimeAction(ByVal generateMMoaPageFromCatalogue As GenerateMMoaPageFromCatalogueLTPItem)
        ' Rebuilds the first page of this document as an end-to-end map of a catalogue. It loads
        ' the catalogue's maps into the model, wipes the page, lays out root trees (and optionally
        ' island and chain pages), connects every drawn node and then fits each page. The Finally
        ' block always returns the window to the target page, clears every node's E2EShape and
        ' reverts to the earlier snapshot. Once this returns, nodes hold no shape references and
        ' the model holds only the files it had before.
        Dim strCatalogueFileName As String
        Dim strLayoutStyle As String

        ' The target is always the first wrapped page, so the document must have at least one
        ' page. The active window is captured here and reused later for page switching and
        ' zooming.
        Dim pagTargetPage As Diag.Page = E2EDiagramPages(1).Source
        Dim app As Diag.Application = DirectCast(pagTargetPage, Visio.IVPage).Application
        Dim win As Diag.Window = DirectCast(app, Visio.IVApplication).ActiveWindow()
        Dim docTarget As Diag.Document = DirectCast(pagTargetPage, Visio.IVPage).Document
        Dim snapshots As ProcessModel.SnapshotItem() = Nothing

        Try
            ' load the action parameters from the page sheet
            strCatalogueFileName = generateMMoaPageFromCatalogue.CatalogueFileName
            strLayoutStyle = generateMMoaPageFromCatalogue.LayoutStyle

            ' record the files now in the model before we start adding catalogue items.
            ' The snapshot is taken before the catalogue maps are added, so the Finally block
            ' can return the model to only the files loaded before this action. If this call
            ' throws, snapshots stays Nothing and no revert happens.
            snapshots = gProcessModel.SnapshotLoadedFiles

            ' add the catalogue items to the process model
            ' this will install the catalogue files
            gProcessModel.AddMapsFromCatalogue(strCatalogueFileName)

            ' delete any existing contents on the end-to-end map
            Dim shps As Diag.Shapes = DirectCast(pagTargetPage, Visio.IVPage).Shapes
            ' Shapes are deleted from the highest index down, because deleting shape n shifts the
            ' indices of later shapes and counting up would skip every other one. A failure on one
            ' shape is swallowed so the rest are still deleted.
            For lngIndex As Integer = DirectCast(shps, Visio.IVShapes).Count To 1 Step -1
                Dim shpExisting As Diag.Shape = DirectCast(shps, Visio.IVShapes).Item(lngIndex)

                Try
                    DeleteShape(shpExisting)
                Catch ex As Exception
                    ' most likely from background deeming subshapes to exclude the page sheet
                End Try
            Next lngIndex
            ' Interop references are set to Nothing as soon as they are no longer needed, so the
            ' garbage-collection pass below can release their COM wrappers.
            shps = Nothing

            ' delete background links
            Dim pags As Diag.Pages = DirectCast(docTarget, Visio.IVDocument).Pages
            ' Setting BackPage to an empty string detaches any background page from each page of
            ' the document. A failure on one page is ignored and the loop moves on.
            For intPageIndex As Integer = 1 To DirectCast(pags, Visio.IVPages).Count
                Dim pag As Diag.Page = DirectCast(pags, Visio.IVPages).Item(intPageIndex)
                Try
                    DirectCast(pag, Visio.IVPage).BackPage = ""
                Catch ex As Exception

                End Try
                pag = Nothing
            Next intPageIndex
            pags = Nothing

            ' change the size of the page sheet margins to reflect the extent of the end-to-end map pages
            Dim pagsht As Diag.Shape = DirectCast(pagTargetPage, Visio.IVPage).PageSheet
            Dim cl As Diag.Cell
            ' AvenueSizeX and AvenueSizeY are page-sheet layout spacing cells. Both are set to 80
            ' mm on the target page before any shapes are dropped.
            cl = DirectCast(pagsht, Visio.IVShape).Cells("AvenueSizeX")
            DirectCast(cl, Visio.IVCell).Formula = "80 mm"
            cl = Nothing

            cl = DirectCast(pagsht, Visio.IVShape).Cells("AvenueSizeY")
            DirectCast(cl, Visio.IVCell).Formula = "80 mm"
            cl = Nothing
            pagsht = Nothing


            ' give the E2E page a name
            DirectCast(pagTargetPage, Visio.IVPage).Name = "Complex Flows"

            ' The double Collect/WaitForPendingFinalizers pass first lets finalizers run for
            ' interop wrappers that became unreachable, then collects what those finalizers freed.
            ' This releases Visio COM references before the drawing work starts.
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

            Try
                ' The horizontal-instancing flag is cleared on every node first. The tree routines
                ' treat True as "already drawn" and would skip any node left flagged by an earlier
                ' layout.
                For Each nodNode In gProcessModel.Maps.Nodes
                    nodNode.E2EInstancedHorizontally = False
                Next

                ' Draws the main page first. With the islands-on-separate-page registry value on,
                ' islands and chains are skipped there and drawn on their own pages below.
                DrawMultipleRowsMultipleLevelsGrowDown()

                ' then present the process islands and process chains separately
                If CBool(ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Put Process Islands on Separate Page", True)) Then
                    ' Runs only when the 'Put Process Islands on Separate Page' registry value is
                    ' true. Each call creates or reuses its own page: islands go on the first,
                    ' non-island chains on the second.
                    InstanceLinearFlows("Process Islands", True)
                    InstanceLinearFlows("Process Chains", False)
                End If
            Catch ex As Exception

            Finally
                ' Layout exceptions above are swallowed without a report. The flag is cleared
                ' again here so later layouts start clean whatever happened.
                For Each nodNode In gProcessModel.Maps.Nodes
                    nodNode.E2EInstancedHorizontally = False
                Next

            End Try

            ' finally draw the connectors between the nodes
            For Each nodNode In gProcessModel.Maps.Nodes
                ' Connectors are drawn only now, after every page is laid out, because connector
                ' direction and glue heights come from the final PinX and PinY values. For each
                ' node, successor connectors are drawn before child connectors.
                Call ConnectNodeToSuccessors(nodNode)

                Call ConnectNodeToChildren(nodNode)
            Next


            ' resize all of the pages to fit the contents of the page
            pags = DirectCast(docTarget, Visio.IVDocument).Pages
            ' docTarget is released here, but the Pages collection taken from it stays in use for
            ' the fit loop.
            docTarget = Nothing
            For intPageIndex As Integer = 1 To DirectCast(pags, Visio.IVPages).Count
                Dim pag As Diag.Page = DirectCast(pags, Visio.IVPages).Item(intPageIndex)
                ' Each page is made current in the window before it is centred, fitted and zoomed,
                ' because Zoom acts on the window's current page. DoEvents between the steps lets
                ' Visio finish pending work, and centring or fitting failures are ignored per
                ' page.
                win.PageFromName = pag.Name
                ProcessNavigatorSupport.DoEvents()
                Try
                    pag.CenterDrawing()
                Catch ex As Exception

                End Try
                ProcessNavigatorSupport.DoEvents()
                Try
                    pag.ResizeToFitContents()
                Catch ex As Exception

                End Try
                ProcessNavigatorSupport.DoEvents()
                ' A Zoom of -1 fits the whole page in the window.
                win.Zoom = -1
                pag = Nothing
            Next intPageIndex
            pags = Nothing


        Finally
            ' Runs even when an exception escapes the Try, so the window always ends on the target
            ' page.
            win.PageFromName = pagTargetPage.Name
            win = Nothing
            pagTargetPage = Nothing

            ' Every node's E2EShape is cleared, so callers must not expect shapes to stay linked
            ' to nodes after this action.
            For Each nd As Node In gProcessModel.Maps.Nodes
                nd.E2EShape = Nothing
            Next nd

            ' revert to the snapshot taken earlier
            If Not snapshots Is Nothing Then gProcessModel.RevertToSnapshot(snapshots)

            ' finished
            app = Nothing


            ' The same double collection as above, releasing the interop wrappers dropped in this
            ' Finally block.
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

        End Try
    End Sub


    ''' <summary>
    ''' Instances all of the linear process chains / islands in the model
    ''' </summary>
    Private Sub InstanceLinearFlows(ByVal strPageName As String, ByVal bolIslands As Boolean)
        ' Lays out every level-1 island or chain, in page-rank order, on a page named strPageName.
        ' bolIslands picks the set: True takes nodes whose IsProcessIsland is true, False takes
        ' chains that are not islands. And evaluates both sides for every node. A failing tree is
        ' reported and the loop continues, and RefineYPos aligns the levels once all trees are
        ' drawn.
        Dim objE2EPage As E2EDiagramPage = CreatePage(strPageName)
        Dim pagTarget As Diag.Page = objE2EPage.Source

        Dim xPos As Single = 7
        ' With the field defaults (page height 12, layer height 12) this gives 12 - 1 - 6 = 5. If
        ' DrawSingleRowMultipleLevels ran first, its larger values are used instead.
        Dim yPos As Single = m_PageHeight - 1 - (m_LayerHeight / 2)
        Dim shpNode As Diag.Shape

        For Each nodNode As Node In gProcessModel.Maps.NodesOrderedByPageRankAtLevel(1)
            If nodNode.IsProcessIslandOrChain And nodNode.IsProcessIsland = bolIslands Then
                Try
                    ' Passing level 1 means only level-1 successors are followed horizontally from
                    ' this root.
                    shpNode = DrawProcessChainTree(pagTarget, nodNode, xPos, yPos, 1)

                    ' map the root node to the shape drawn
                    nodNode.E2EShape = shpNode

                    ' The page is resized after each tree so the PageWidth read below reflects
                    ' everything drawn so far.
                    DirectCast(pagTarget, Visio.IVPage).ResizeToFitContents()

                    ' next process chain tree should go in directly below the root node
                    yPos = CSng(DirectCast(DirectCast(shpNode, Visio.IVShape).Cells("PinY"), Visio.IVCell).ResultIU)
                    ' The next tree starts at the previous root's PinY and at the current page
                    ' width, which is the right edge of the resized page. DrawProcessChainTree
                    ' then moves that root so its left edge sits 3 further right. Example: a page
                    ' 40 wide gives a left edge at 43.
                    xPos = CSng(DirectCast(DirectCast(DirectCast(pagTarget, Visio.IVPage).PageSheet, Visio.IVShape).Cells("PageWidth"), Visio.IVCell).ResultIU)
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("Could not instance " & nodNode.Name, ex)
                End Try
            End If
        Next nodNode

        ' Runs once, after all trees are drawn, so alignment uses every shape on this page.
        RefineYPos(pagTarget)
    End Sub


    ''' <summary>
    ''' Makes the shapes of each node roughly line up so they are at the 
    ''' same overall Y position.
    ''' </summary>
    Private Sub RefineYPos(ByVal pagTargetPage As Diag.Page)
        ' Each row index is the level minus 2. Column 0 holds the highest PinY and column 1 the
        ' lowest, counting only shapes on this page; level 1 is never stored. Example: with
        ' MaximumLevel 4 the array is (0..4, 0..1), and levels 2, 3 and 4 use rows 0, 1 and 2.
        Dim aHighLow(gProcessModel.Maps.MaximumLevel, 1) As Single

        ' fetch the highest and lowest nodes for each map level
        For intLevel As Integer = 2 To gProcessModel.Maps.MaximumLevel
            Call CalculateHighLow(aHighLow, intLevel, pagTargetPage)
        Next intLevel

        ' adjust the height of the shapes so they roughly line up
        For intLevel As Integer = 3 To gProcessModel.Maps.MaximumLevel
            ' Levels are aligned top-down starting at level 3. Each level's trees move relative to
            ' the lowest shape of the level above, stored in row intLevel - 3 and refreshed at the
            ' end of the previous pass.
            For Each nodNode As Node In gProcessModel.Maps(intLevel)
                If Not nodNode.E2EShape Is Nothing Then
                    ' Nodes whose shapes sit on other pages are left alone, so only this page is
                    ' aligned.
                    If DirectCast(nodNode.E2EShape, Visio.IVShape).ContainingPage Is pagTargetPage Then
                        ' sngOffSet is how far the node sits below its parent beyond one layer
                        ' height. Example: parent PinY 50, node PinY 30 and layer height 12 give
                        ' 50 - 30 - 12 = 8. The parent must also have an E2EShape.
                        Dim sngOffSet As Single = CSng(DirectCast(DirectCast(nodNode.Parent.E2EShape, Visio.IVShape).Cells("PinY"), Visio.IVCell).ResultIU - DirectCast(DirectCast(nodNode.E2EShape, Visio.IVShape).Cells("PinY"), Visio.IVCell).ResultIU - m_LayerHeight)

                        ' Continuing the example with the level above's lowest PinY at 40:
                        ' position = 30 - (40 - 12 - 8) = 10. RepositionTree subtracts 10, so the
                        ' node lands at PinY 20, one layer height plus its own offset below that
                        ' lowest shape.
                        Dim sngPosition As Single = CSng(DirectCast(DirectCast(nodNode.E2EShape, Visio.IVShape).Cells("PinY"), Visio.IVCell).ResultIU - (aHighLow(intLevel - 3, 1) - m_LayerHeight - sngOffSet))
                        Call RepositionTree(nodNode, sngPosition)
                    End If


                End If

            Next nodNode
            ' Recomputed after the moves so the next level aligns to this level's new lowest
            ' position.
            CalculateHighLow(aHighLow, intLevel, pagTargetPage)
        Next intLevel
    End Sub


    ''' <summary>
    ''' Repositions the tree given the supplied offset
    ''' </summary>
    Private Sub RepositionTree(ByVal objNode As Node, ByVal sngAbsoluteOffset As Single)
        ' Moves the node's shape and all its descendants down by the offset; a negative offset
        ' moves them up. Recursion stops at nodes without a shape, and a node reached through two
        ' parents is moved once for each path.
        Dim objChildNode As Node

        If Not objNode.E2EShape Is Nothing Then
            With DirectCast(objNode.E2EShape, Visio.IVShape)
                DirectCast(.Cells("PinY"), Visio.IVCell).ResultIU = DirectCast(.Cells("PinY"), Visio.IVCell).ResultIU - sngAbsoluteOffset
            End With

            For Each objChildNode In objNode.ChildNodes
                Call RepositionTree(objChildNode, sngAbsoluteOffset)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Resets the row for iLevel to high 0 and low 1000000, then widens it with the PinY of each
    ''' node at that level whose shape is on this page. With no such shapes, the row keeps those
    ''' starting values. The array is updated in place.
    ''' </summary>
    Private Sub CalculateHighLow(ByRef aHighLow(,) As Single, ByVal iLevel As Integer, ByVal pagTargetPage As Diag.Page)

        aHighLow(iLevel - 2, 0) = 0
        aHighLow(iLevel - 2, 1) = 1000000.0

        For Each nodNode As Node In gProcessModel.Maps(iLevel)
            If Not nodNode.E2EShape Is Nothing Then
                If DirectCast(nodNode.E2EShape, Visio.IVShape).ContainingPage Is pagTargetPage Then
                    aHighLow(iLevel - 2, 1) = CSng(Math.Min(aHighLow(iLevel - 2, 1), DirectCast(DirectCast(nodNode.E2EShape, Visio.IVShape).Cells("PinY"), Visio.IVCell).ResultIU))
                    aHighLow(iLevel - 2, 0) = CSng(Math.Max(aHighLow(iLevel - 2, 0), DirectCast(DirectCast(nodNode.E2EShape, Visio.IVShape).Cells("PinY"), Visio.IVCell).ResultIU))
                End If
            End If
        Next nodNode

    End Sub


    ''' <summary>
    ''' Sizes the first page for one row per level, then draws every level-1 tree with
    ''' InstanceNodes. Layer height is the tallest map page plus 4, and page height is that times
    ''' MaximumLevel plus 2. Page width is twice the widest level row, where a row is the sum of
    ''' each node's map page width plus 4. Example: a tallest page of 8 and 3 levels give layer 12
    ''' and page height 38. A level with page widths 10 and 6 gives a row of 18 and a page width of
    ''' 36.
    ''' </summary>
    Public Sub DrawSingleRowMultipleLevels()
        Dim intLevelCount As Integer = 0
        Dim sngMaxHeight As Single

        For Each mapMap As Map In gProcessModel.Maps
            For Each e2ePage As MapPage In mapMap.MapPages
                sngMaxHeight = Math.Max(e2ePage.Height, sngMaxHeight)
            Next e2ePage
        Next mapMap


        For intLevel As Integer = 1 To gProcessModel.Maps.MaximumLevel
            Dim sngRowWidth As Single = 0.0
            For Each nodNode As Node In gProcessModel.Maps(intLevel)
                sngRowWidth += nodNode.MapPage.Width + 4
            Next
            ' m_sngMaxWidth is a field that is not reset here, so repeated calls can only widen
            ' the page.
            m_sngMaxWidth = Math.Max(sngRowWidth, m_sngMaxWidth)

        Next intLevel

        m_LayerHeight = sngMaxHeight + 4
        m_PageHeight = m_LayerHeight * gProcessModel.Maps.MaximumLevel + 2

        ' ResultIUForce writes the value even into guarded cells.
        DirectCast(DirectCast(DirectCast(E2EDiagramPages(1).Source, Visio.IVPage).PageSheet, Visio.IVShape).Cells("PageWidth"), Visio.IVCell).ResultIUForce = 2 * m_sngMaxWidth
        DirectCast(DirectCast(DirectCast(E2EDiagramPages(1).Source, Visio.IVPage).PageSheet, Visio.IVShape).Cells("PageHeight"), Visio.IVCell).ResultIUForce = m_PageHeight
        E2EDiagramPages(1).Show(False)
        DirectCast(DirectCast(DirectCast(E2EDiagramPages(1).Source, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow, Visio.IVWindow).Zoom = -1

        InstanceNodes()
    End Sub


    ''' <summary>
    ''' Clears the horizontal-instancing flag, draws level-1 roots with InstanceNodes2, then clears
    ''' the flag again in Finally. Exceptions from the drawing are swallowed without a report.
    ''' </summary>
    Public Sub DrawMultipleRowsTopLevelOnly()
        Try
            For Each nodNode In gProcessModel.Maps.Nodes
                nodNode.E2EInstancedHorizontally = False
            Next

            InstanceNodes2()
        Catch ex As Exception

        Finally
            For Each nodNode In gProcessModel.Maps.Nodes
                nodNode.E2EInstancedHorizontally = False
            Next

        End Try
    End Sub


    ''' <summary>
    ''' The same clear, draw, clear pattern for level 1, but through InstanceNodes4, which draws on
    ''' a page named Complex Flows rather than on the first page.
    ''' </summary>
    Public Sub DrawMultipleRowsMultipleLevelsGrowRight()
        Try
            For Each nodNode In gProcessModel.Maps.Nodes
                nodNode.E2EInstancedHorizontally = False
            Next

            InstanceNodes4(1)
        Catch ex As Exception

        Finally
            For Each nodNode In gProcessModel.Maps.Nodes
                nodNode.E2EInstancedHorizontally = False
            Next

        End Try
    End Sub

    ''' <summary>
    ''' Draws a vertical tree for each level-1 node, in page-rank order, on the first page. xPos is
    ''' passed by reference, so each tree starts where the previous tree's leaves ended. When the
    ''' islands-on-separate-page registry value is true, island nodes are skipped; the value is read
    ''' again for every node.
    ''' </summary>
    Private Sub InstanceNodes()
        Dim pagTargetPage As Diag.Page = E2EDiagramPages(1).Source

        Dim xPos As Single = 7
        Dim yPos As Single = m_PageHeight - 1 - (m_LayerHeight / 2)
        Dim shpNode As Diag.Shape

        For Each nodNode As Node In gProcessModel.Maps.NodesOrderedByPageRankAtLevel(1)

            If nodNode.IsProcessIsland And CBool(ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Put Process Islands on Separate Page", True)) Then
            Else

                Try
                    shpNode = DrawVerticalTree(E2EDiagramPages(1).Source, nodNode, xPos, yPos)
                    nodNode.E2EShape = shpNode
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("Could not create the tree for " & nodNode.Name, ex)
                Finally

                End Try
            End If
        Next nodNode

    End Sub


    ''' <summary>
    ''' Draws level-1 root nodes (those with no input nodes) as horizontal trees on the first page,
    ''' starting at the page centre. With the registry option on, islands and chains are left out,
    ''' because InstanceLinearFlows puts them on their own pages. After each root, y becomes -10 and
    ''' x becomes that root's PinX, so the next tree starts in the same column lower down. A failing
    ''' tree is reported and the loop continues.
    ''' </summary>
    Private Sub DrawMultipleRowsMultipleLevelsGrowDown()
        Dim pagTargetPage As Diag.Page = E2EDiagramPages(1).Source

        Dim xPos As Single = CSng(DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).PageSheet, Visio.IVShape).Cells("PageWidth"), Visio.IVCell).ResultIU / 2)
        Dim yPos As Single = CSng(DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).PageSheet, Visio.IVShape).Cells("PageHeight"), Visio.IVCell).ResultIU / 2)
        ' Sets the window zoom to 5% while shapes are being dropped.
        DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow, Visio.IVWindow).Zoom = 0.05

        For intLevel As Integer = 1 To 1
            For Each nodNode As Node In gProcessModel.Maps(intLevel)
                If nodNode.IsProcessIslandOrChain And CBool(ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Put Process Islands on Separate Page", True)) Then
                Else
                    Try
                        ' only for root nodes
                        If nodNode.InputNodes.Count = 0 Then
                            ' map the root node to the shape drawn
                            nodNode.E2EShape = DrawHorizontalTree(pagTargetPage, nodNode, xPos, yPos, intLevel)

                            ' The page is resized after each tree so its size tracks the content
                            ' before the next tree is placed.
                            DirectCast(pagTargetPage, Visio.IVPage).ResizeToFitContents()

                            ' next process chain tree should go in directly below 
                            yPos = -10
                            xPos = CSng(DirectCast(DirectCast(nodNode.E2EShape, Visio.IVShape).Cells("PinX"), Visio.IVCell).ResultIU)
                        End If
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("Could not create the tree for " & nodNode.Name, ex)
                    Finally

                    End Try
                End If
            Next nodNode
            yPos = -2


        Next intLevel

    End Sub


    ''' <summary>
    ''' Draws level-i root nodes as horizontal trees on the page named Complex Flows, which
    ''' CreatePage finds or creates. For i &gt; 1, the start x comes from the shape of an anchor in
    ''' mcolLevelAnchors when the key for level i - 1 exists, otherwise 6; level 1 starts at the
    ''' page centre. Islands are skipped only at level 1 with the registry option on, and chain
    ''' nodes are never drawn here.
    ''' </summary>
    Private Sub InstanceNodes4(ByVal i As Integer)
        Dim strPageName As String = "Complex Flows"

        Dim e2ePage As E2EDiagramPage = CreatePage(strPageName)
        Dim pagTargetPage As Diag.Page = e2ePage.Source

        Dim xPos As Single = CSng(DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).PageSheet, Visio.IVShape).Cells("PageWidth"), Visio.IVCell).ResultIU / 2)
        Dim yPos As Single = CSng(DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).PageSheet, Visio.IVShape).Cells("PageHeight"), Visio.IVCell).ResultIU / 2)
        DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow, Visio.IVWindow).Zoom = 0.05

        If Not (i <= 1) Then
            If mcolLevelAnchors.Contains(CStr(i - 1)) Then
                xPos = CSng(DirectCast(DirectCast(DirectCast(mcolLevelAnchors(i - 1), Node).E2EShape, Visio.IVShape).Cells("PinX"), Visio.IVCell).ResultIU)
            Else
                xPos = 6
            End If
        End If


        For Each nodNode As Node In gProcessModel.Maps(i)
            ' if this element is an island, and hence should be shown separately and we're showin complex flows  
            If nodNode.IsProcessIsland And CBool(ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Put Process Islands on Separate Page", True)) And i = 1 Then

            Else

                Try
                    ' only for root nodes
                    If nodNode.InputNodes.Count = 0 Then
                        ' dont process process chains (as such)
                        If Not nodNode.IsProcessChain Then
                            nodNode.E2EShape = DrawHorizontalTree(pagTargetPage, nodNode, xPos, yPos, i)

                            ' Contains is checked first because adding a duplicate key to a
                            ' Collection throws. As a result, the anchor stays the first root
                            ' drawn at this level.
                            If Not mcolLevelAnchors.Contains(CStr(i)) Then mcolLevelAnchors.Add(nodNode, CStr(i))

                            DirectCast(pagTargetPage, Visio.IVPage).ResizeToFitContents()
                            DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow, Visio.IVWindow).Zoom = -1

                            ' next process chain tree should go in directly below 
                            yPos = -10
                            xPos = CSng(DirectCast(DirectCast(nodNode.E2EShape, Visio.IVShape).Cells("PinX"), Visio.IVCell).ResultIU)
                        End If
                    End If


                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("Could not create the tree for " & nodNode.Name, ex)
                Finally

                End Try
            End If


        Next nodNode

    End Sub

    ''' <summary>
    ''' Draws level-1 root nodes as horizontal trees on the first page, all starting at the
    ''' page-centre x; every tree after the first starts at y -10. Islands are skipped when the
    ''' registry option is true. The page is resized and the window zoomed to fit after every tree.
    ''' </summary>
    Private Sub InstanceNodes2()
        Dim pagTargetPage As Diag.Page = E2EDiagramPages(1).Source

        Dim xPos As Single = CSng(DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).PageSheet, Visio.IVShape).Cells("PageWidth"), Visio.IVCell).ResultIU / 2)
        Dim yPos As Single = CSng(DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).PageSheet, Visio.IVShape).Cells("PageHeight"), Visio.IVCell).ResultIU / 2)
        DirectCast(DirectCast(DirectCast(E2EDiagramPages(1).Source, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow, Visio.IVWindow).Zoom = 0.05

        For Each nodNode As Node In gProcessModel.Maps(1)
            If nodNode.IsProcessIsland And CBool(ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Put Process Islands on Separate Page", True)) Then
            Else

                Try
                    ' only for root nodes
                    If nodNode.InputNodes.Count = 0 Then
                        ' map the root node to the shape drawn
                        nodNode.E2EShape = DrawHorizontalTree(pagTargetPage, nodNode, xPos, yPos, 1)

                        DirectCast(E2EDiagramPages(1).Source, Visio.IVPage).ResizeToFitContents()

                        ' next process chain tree should go in directly below 
                        yPos = -10
                        DirectCast(DirectCast(DirectCast(E2EDiagramPages(1).Source, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow, Visio.IVWindow).Zoom = -1

                    End If
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("Could not create the tree for " & nodNode.Name, ex)
                Finally

                End Try
            End If
        Next nodNode

    End Sub

    ''' <summary>
    ''' Draws a separator between levels within a page.
    ''' </summary>
    Private Sub DrawLevelSeparator(ByVal iLevel As Integer, ByVal pagTargetPage As Diag.Page)

        ' Draws a 4 by 2 rectangle labelled with the level. GUARD keeps its width at page width
        ' minus 4 and its centre at half the page width, so page resizes leave it spanning the
        ' page. Text size is set to 120 pt in the first character row, and any failure is
        ' swallowed.
        Try

            Dim shpRectangle As Diag.Shape

            shpRectangle = DirectCast(pagTargetPage, Visio.IVPage).DrawRectangle(2, -4, 6, -2)
            DirectCast(shpRectangle, Visio.IVShape).Text = "Level " & CStr(iLevel) & " above"
            DirectCast(DirectCast(shpRectangle, Visio.IVShape).Cells("Width"), Visio.IVCell).Formula = "=GUARD(ThePage!PageWidth-4)"
            DirectCast(DirectCast(shpRectangle, Visio.IVShape).Cells("PinX"), Visio.IVCell).Formula = "=GUARD(ThePage!PageWidth/2)"

            DirectCast(DirectCast(shpRectangle, Visio.IVShape).CellsSRC(CShort(Diag.VisSectionIndices.visSectionCharacter), 0, CShort(Diag.VisCellIndices.visCharacterSize)), Visio.IVCell).Formula = "=120.0000 pt"

            DirectCast(pagTargetPage, Visio.IVPage).ResizeToFitContents()
            DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow, Visio.IVWindow).Zoom = -1
            DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow, Visio.IVWindow).DeselectAll()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Connects the node given to its children.
    ''' </summary>
    Private Sub ConnectNodeToChildren(ByVal objSourceNode As Node)
        ' Draws a dark-red, 2 pt connector from the bottom centre (0.5, 0) of the node's shape to
        ' the top centre (0.5, 1) of each child's shape, for children on the same page only.
        ' GlueToPos positions are fractions of the target shape's width and height. Connectors are
        ' dropped at (-10, -10) and then glued. One failure stops the rest for this node and is
        ' reported.
        Dim shpConnector As Diag.Shape

        Try
            If Not objSourceNode.E2EShape Is Nothing Then
                For Each objNode As Node In objSourceNode.ChildNodes
                    If Not objNode.E2EShape Is Nothing Then
                        If DirectCast(objNode.E2EShape, Visio.IVShape).ContainingPage Is DirectCast(objSourceNode.E2EShape, Visio.IVShape).ContainingPage Then
                            shpConnector = DropShape(DirectCast(objSourceNode.E2EShape, Visio.IVShape).ContainingPage, ProcessNavigatorSupport.E2EDiagramStencilFileName, "Dynamic Connector", -10, -10)
                            DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("BeginX"), Visio.IVCell).GlueToPos(objSourceNode.E2EShape, 0.5, 0)
                            DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("EndX"), Visio.IVCell).GlueToPos(objNode.E2EShape, 0.5, 1)
                            DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("EndArrowSize"), Visio.IVCell).Formula = "3"
                            DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("LineWeight"), Visio.IVCell).Formula = "2 pt"
                            DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("LineColor"), Visio.IVCell).FormulaForce = "=RGB(100,0,0)"
                            AddShapeToSpecifiedLayer(DirectCast(shpConnector, Visio.IVShape).ContainingPage, shpConnector, "Connector Vertical", True)
                        End If
                    End If
                Next objNode
            End If
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Unable to Connect Node " & objSourceNode.Name & " to a Child", ex)
        End Try
    End Sub


#Region "   Vertical Tree Drawing   "
    ''' <summary>
    ''' Adds the shape to the correct layer.
    ''' </summary>
    Private Sub AnnotateAndLayerNode(ByVal shpNode As Diag.Shape)
        ' Puts the shape on the 'Nodes' layer of whichever page contains it.
        Dim pagTargetPage As Diag.Page

        pagTargetPage = DirectCast(shpNode, Visio.IVShape).ContainingPage
        Call AddShapeToSpecifiedLayer(pagTargetPage, shpNode, "Nodes", True)
    End Sub


    ''' <summary>
    ''' Draws objRootNode and its descendants top-down. A node that already has an E2EShape is
    ''' reused where it is; otherwise its whole map page is dropped at (xPos, yPos). Each child goes
    ''' one layer height lower, left to right, because xPos is ByRef and only leaves advance it, by
    ''' their width plus 4, while also counting a page column. Example: a leaf 6 wide at x 7 moves
    ''' xPos to 17. A child with more than one input lowers yPos by 5 for itself and every later
    ''' sibling.
    ''' </summary>
    Private Function DrawVerticalTree(ByVal pagTargetPage As Diag.Page, ByVal objRootNode As Node, ByRef xPos As Single, ByVal yPos As Single) As Diag.Shape
        Dim shpRootShape As Diag.Shape
        Dim objChildNode As Node
        Dim shpChildShape As Diag.Shape


        ' start by always instancing the root node
        If objRootNode.E2EShape Is Nothing Then
            shpRootShape = DropWholePage(pagTargetPage, objRootNode.ParentMap.FullPathAndFileName, objRootNode.MapPage.Name, xPos, yPos)
            objRootNode.E2EShape = shpRootShape
        Else
            shpRootShape = objRootNode.E2EShape
        End If
        AnnotateAndLayerNode(shpRootShape)

        If objRootNode.ChildNodes.Count = 0 Then
            ' The node is the last progeny of a branch so move the x position along
            xPos = CSng(xPos + DirectCast(DirectCast(shpRootShape, Visio.IVShape).Cells("Width"), Visio.IVCell).ResultIU + 4)
            m_PageColumn += 1
        Else
            For Each objChildNode In objRootNode.ChildNodes
                ' if this child node has multiple parents then 
                If objChildNode.InputNodes.Count > 1 Then
                    yPos -= 5
                End If


                shpChildShape = DrawVerticalTree(pagTargetPage, objChildNode, xPos, yPos - m_LayerHeight)


            Next objChildNode

        End If

        Return shpRootShape

    End Function
#End Region

#Region "   Horizontal Tree Drawing   "
    ''' <summary>
    ''' Draws a tree such that the mid-level origin nodes are left of their target nodes.
    ''' </summary>
    Private Function DrawHorizontalTree(ByVal pagTargetPage As Diag.Page, ByVal objRootNode As Node, ByVal xPos As Single, ByVal yPos As Single, ByVal intLevel As Integer) As Diag.Shape
        ' Draws objRootNode at (xPos, yPos), then its same-level successors in a column one root
        ' width plus 4 to the right. The flag is set before recursing, which stops revisits and
        ' ends cycles; an already-flagged node just returns its existing shape. yPos drops by a
        ' layer height after every output node, drawn or not, and by 5 more before a successor
        ' with several inputs. Example: a root 6 wide at x 10, y 0 with layer 12 puts its
        ' successors at x 20, y 0, -12 and -24.
        Dim shpRootShape As Diag.Shape
        Dim objOutputNode As Node
        Dim bolChildrenNotDrawn As Boolean = False

        ' only do this step if the root node has not been drawn already
        If objRootNode.E2EInstancedHorizontally = False Then
            shpRootShape = DropWholePage(pagTargetPage, objRootNode.ParentMap.FullPathAndFileName, objRootNode.MapPage.Name, xPos, yPos)

            ' store that we've dropped this shape 
            objRootNode.E2EShape = shpRootShape
            objRootNode.E2EInstancedHorizontally = True

            AnnotateAndLayerNode(shpRootShape)

            xPos = CSng(xPos + DirectCast(DirectCast(shpRootShape, Visio.IVShape).Cells("Width"), Visio.IVCell).ResultIU + 4)


            For Each objOutputNode In objRootNode.OutputNodes

                If objOutputNode.Level = intLevel Then
                    If objOutputNode.E2EInstancedHorizontally = False Then
                        ' if this child node has multiple parents then 
                        If objOutputNode.InputNodes.Count > 1 Then
                            yPos -= 5
                        End If


                        ' The returned shape is stored on the successor again; for a node that was
                        ' already flagged, this is its existing shape.
                        objOutputNode.E2EShape = DrawHorizontalTree(pagTargetPage, objOutputNode, xPos, yPos, intLevel)

                    End If
                End If
                yPos -= m_LayerHeight
            Next objOutputNode
        Else
            shpRootShape = objRootNode.E2EShape
        End If

        Return shpRootShape

    End Function
#End Region

#Region "Chain Tree Drawing"
    ''' <summary>
    ''' Draws a process chain tree.
    ''' </summary>
    Private Function DrawProcessChainTree(ByVal pagTargetPage As Diag.Page, ByVal objRootNode As Node, ByVal xPos As Single, ByVal yPos As Single, ByVal intLevel As Integer) As Diag.Shape
        ' Works like DrawHorizontalTree, but the root is first moved so its left edge sits 3 right
        ' of xPos: PinX = xPos + 3 + width / 2. For example, xPos 40 and width 10 give PinX 48.
        ' DrawVerticalTree then lays out the root's children below it, reusing the root shape just
        ' dropped. Because xPos is passed by reference there, it comes back advanced past the
        ' vertical layout, and successors start a further root width plus 4 to the right.
        Dim shpRootShape As Diag.Shape
        Dim objOutputNode As Node
        Dim bolChildrenNotDrawn As Boolean = False

        ' only do this step if the root node has not been drawn already
        If objRootNode.E2EInstancedHorizontally = False Then
            shpRootShape = DropWholePage(pagTargetPage, objRootNode.ParentMap.FullPathAndFileName, objRootNode.MapPage.Name, xPos, yPos)
            DirectCast(DirectCast(shpRootShape, Visio.IVShape).Cells("PinX"), Visio.IVCell).ResultIU = xPos + 3 + DirectCast(DirectCast(shpRootShape, Visio.IVShape).Cells("Width"), Visio.IVCell).ResultIU / 2
            xPos = CSng(DirectCast(DirectCast(shpRootShape, Visio.IVShape).Cells("PinX"), Visio.IVCell).ResultIU)
            ' store that we've dropped this shape 
            objRootNode.E2EShape = shpRootShape
            objRootNode.E2EInstancedHorizontally = True

            AnnotateAndLayerNode(shpRootShape)

            DrawVerticalTree(pagTargetPage, objRootNode, xPos, yPos)

            xPos = CSng(xPos + DirectCast(DirectCast(shpRootShape, Visio.IVShape).Cells("Width"), Visio.IVCell).ResultIU + 4)
            For Each objOutputNode In objRootNode.OutputNodes
                If objOutputNode.Level = intLevel Then
                    If objOutputNode.E2EInstancedHorizontally = False Then
                        ' if this child node has multiple parents then 
                        If objOutputNode.InputNodes.Count > 1 Then
                            yPos -= 5
                        End If

                        objOutputNode.E2EShape = DrawHorizontalTree(pagTargetPage, objOutputNode, xPos, yPos, intLevel)

                    End If
                End If
                yPos -= m_LayerHeight
            Next objOutputNode
        Else
            shpRootShape = objRootNode.E2EShape
        End If

        Return shpRootShape

    End Function
#End Region

#Region "   Drop Entire Page    "
    ''' <summary>
    ''' Drops a shape linked to a whole diagram page
    ''' </summary>
    Private Function DropWholePage(ByVal pagTargetPage As Diag.Page,
                                   ByVal strSourceFullPathAndFileName As String,
                                   ByVal strSourcePageName As String,
                                   ByVal xPos As Single,
                                   ByVal yPos As Single) As Diag.Shape
        ' Copies a whole page of another map document onto the target page and returns the placed
        ' shape. The source is opened, its layer locks and positional formulae removed, and every
        ' shape except guides selected. Approval-lock shapes are taken off all their layers, then
        ' the selection is grouped, copied and pasted, and the source is closed with
        ' MsgBoxResult.No. Item 1 of the target window's selection is then centred on (xPos, yPos)
        ' through its PinX and PinY formulas.
        Dim docSource As Diag.Document = Nothing
        Dim pagSource As Diag.Page
        Dim winSource As Diag.Window
        Dim winTarget As Diag.Window
        Dim shpCurrent As Diag.Shape
        Dim selItems As Diag.Selection
        Dim shpTarget As Diag.Shape = Nothing
        Dim blnActionMayHaveCausedError As Boolean = True
        Dim bolOKToContinue As Boolean = True
        ' When this registry value is true, the pasted result is ungrouped after placing, and the
        ' first selected shape whose master name contains NODE (any case) becomes the returned
        ' shape. If no shape matches, shpTarget is not reassigned.
        Dim bolGroupOnDrop As Boolean = CBool(ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "End-to-End Diagram Ungroup on Drop", False))

        Try
            ' open the source page
            docSource = OpenDocument(DirectCast(pagTargetPage, Visio.IVPage).Application, strSourceFullPathAndFileName, False)
            pagSource = DirectCast(docSource, Visio.IVDocument).Pages.Item(strSourcePageName)
            RemoveLayerLocks(pagSource)
            Call RemovePositionalFormulaeFromShapes(DirectCast(pagSource, Visio.IVPage).Shapes)

            ' select all but the links on the source page
            DirectCast(DirectCast(docSource, Visio.IVDocument).Application, Visio.IVApplication).ActiveWindow.PageFromName = strSourcePageName
            winSource = DirectCast(docSource, Visio.IVDocument).Application.ActiveWindow
            DirectCast(winSource, Visio.IVWindow).SelectAll()
            selItems = DirectCast(winSource, Visio.IVWindow).Selection

            ' deselect guides and take approval locks off their layers
            Dim layApprovalLock As Diag.Layer
            ' Guides are deselected so they are neither grouped nor copied.
            For Each shpCurrent In DirectCast(selItems, Visio.IVSelection)
                If DirectCast(shpCurrent, Visio.IVShape).Type = Diag.VisShapeTypes.visTypeGuide Then
                    DirectCast(selItems, Visio.IVSelection).Select(shpCurrent, CShort(Diag.VisSelectArgs.visDeselect))
                ElseIf GetShapeType(shpCurrent) = "ApprovalLock" Then
                    ' Layers are walked from LayerCount down to 1 because removing the shape from
                    ' a layer lowers LayerCount and shifts the remaining indices.
                    For idxLayer As Long = DirectCast(shpCurrent, Visio.IVShape).LayerCount To 1 Step -1
                        layApprovalLock = DirectCast(shpCurrent, Visio.IVShape).Layer(CShort(idxLayer))
                        DirectCast(layApprovalLock, Visio.IVLayer).Remove(shpCurrent, 0)
                    Next idxLayer
                End If
            Next shpCurrent

            ' first ensure that all of the shapes get grouped together as an interim step
            Try
                ' If grouping fails, copying carries on with the ungrouped selection, and
                ' bolOKToContinue prevents the later Ungroup.
                DirectCast(selItems, Visio.IVSelection).Group()
            Catch
                bolOKToContinue = False
            End Try

            ' The selection is read again because grouping replaces the selected shapes with the
            ' new group.
            selItems = DirectCast(winSource, Visio.IVWindow).Selection
            ' select all of the shapes and copy them to the opposite page
            DirectCast(selItems, Visio.IVSelection).Copy()


            ' Copy the shape to the pagTargetPage page
            DirectCast(pagTargetPage, Visio.IVPage).Paste()
            ' From this point on, a failure no longer draws a placeholder, because the copy has
            ' already reached the target page.
            blnActionMayHaveCausedError = False

            ' close the source document
            CloseDocument(docSource, MsgBoxResult.No)

            ' get the target window
            winTarget = DirectCast(DirectCast(pagTargetPage, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow

            ' shift the shape to the appropriate location
            shpTarget = DirectCast(DirectCast(winTarget, Visio.IVWindow).Selection, Visio.IVSelection).Item(1)
            SetFormula(DirectCast(shpTarget, Visio.IVShape).Cells("PinX"), "=" & CStr(xPos), True)
            SetFormula(DirectCast(shpTarget, Visio.IVShape).Cells("PinY"), "=" & CStr(yPos), True)

            If bolGroupOnDrop Then
                If bolOKToContinue Then DirectCast(shpTarget, Visio.IVShape).Ungroup()
                For Each shpCurrent In DirectCast(DirectCast(DirectCast(DirectCast(pagTargetPage, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow, Visio.IVWindow).Selection, Visio.IVSelection)
                    ' Shapes without a master are skipped by the name test.
                    Dim objma As Diag.Master = DirectCast(shpCurrent, Visio.IVShape).Master
                    If Not objma Is Nothing AndAlso DirectCast(objma, Visio.IVMaster).Name.ToUpper.Contains("NODE") Then
                        shpTarget = shpCurrent
                        Exit For
                    End If
                Next
            End If

            DirectCast(winTarget, Visio.IVWindow).DeselectAll()
        Catch ex As Exception
            ' The failure is reported, and the source document is closed if it was opened.
            gProcessModel.EventProgress.RaiseUnanticipatedException("Could not instance " & strSourceFullPathAndFileName & "!" & strSourcePageName, ex)
            ' close the source document
            If Not docSource Is Nothing Then CloseDocument(docSource, MsgBoxResult.No)

            ' Only a failure before the paste completed draws a 4 by 4 placeholder centred on
            ' (xPos, yPos); for example, xPos 10 and yPos 5 span 8 to 12 and 3 to 7. After the
            ' paste, whatever shpTarget holds, possibly Nothing, is returned.
            If blnActionMayHaveCausedError Then
                ' reflect that mapping isn't possible
                shpTarget = DirectCast(pagTargetPage, Visio.IVPage).DrawRectangle(CDbl(xPos - 2), CDbl(yPos - 2), CDbl(xPos + 2), CDbl(yPos + 2))
                DirectCast(shpTarget, Visio.IVShape).Text = "Placeholder as Renvarex could not instance " & strSourceFullPathAndFileName & "!" & strSourcePageName

            End If
        Finally
            ' Collects twice so the interop wrappers for the source document are released on every
            ' path.
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

        End Try

        Return shpTarget

    End Function

#End Region


    ''' <summary>
    ''' Connects the child node to its parent
    ''' </summary>
    Private Sub ConnectChildNodeToParent(ByVal shpParentNode As Diag.Shape, ByVal shpChildNode As Diag.Shape)
        ' Draws an unstyled connector from the parent's bottom centre to the child's top centre.
        ' It is always dropped on the first page, wherever the two shapes are.
        Dim shpConnector As Diag.Shape
        Dim pagTarget As Diag.Page = E2EDiagramPages(1).Source

        shpConnector = DropShape(pagTarget, ProcessNavigatorSupport.E2EDiagramStencilFileName, "Dynamic Connector", -10, -10)
        DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("BeginX"), Visio.IVCell).GlueToPos(shpParentNode, 0.5, 0)
        DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("EndX"), Visio.IVCell).GlueToPos(shpChildNode, 0.5, 1)
    End Sub


    ''' <summary>
    ''' Draws a connector from this node's shape to each successor that has a shape. A successor
    ''' strictly to the right by PinX is forward; anything else, equal PinX included, is backward.
    ''' Forward connectors leave the source's right edge, spaced evenly top to bottom, and end on
    ''' the successor's left edge at a height from GetGlueToPos. Backward connectors leave the top
    ''' edge, spaced right to left, and end on the left edge at 0.9 of its height. One failure stops
    ''' the rest and is reported.
    ''' </summary>
    Private Sub ConnectNodeToSuccessors(ByVal objSourceNode As Node)
        Dim shpConnector As Diag.Shape
        Dim intForwardsCounter As Integer = 0
        Dim intBackwardsCounter As Integer = 0
        Dim colForwards As New Collection
        Dim colBackwards As New Collection

        Try
            If Not objSourceNode.E2EShape Is Nothing Then
                ' get active page name
                Dim pagActive As Diag.Page = DirectCast(objSourceNode.E2EShape, Visio.IVShape).ContainingPage
                ' The source's page is made current in the window before connectors are dropped,
                ' and it is set again below whenever there is at least one connector to draw.
                DirectCast(DirectCast(pagActive, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow.PageFromName = DirectCast(pagActive, Visio.IVPage).Name

                Dim objOutputNode As Node
                For Each objOutputNode In objSourceNode.OutputNodes
                    If Not objOutputNode.E2EShape Is Nothing Then
                        If DirectCast(DirectCast(objOutputNode.E2EShape, Visio.IVShape).Cells("PinX"), Visio.IVCell).ResultIU > DirectCast(DirectCast(objSourceNode.E2EShape, Visio.IVShape).Cells("PinX"), Visio.IVCell).ResultIU Then
                            colForwards.Add(objOutputNode)
                            intForwardsCounter += 1
                        Else
                            colBackwards.Add(objOutputNode)
                            intBackwardsCounter += 1
                        End If
                    End If
                Next objOutputNode

                ' if not all of the links are on the same page then set this back to the active page
                If intBackwardsCounter + intForwardsCounter > 0 Then
                    DirectCast(DirectCast(DirectCast(objSourceNode.E2EShape, Visio.IVShape).ContainingPage, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow.PageFromName = DirectCast(DirectCast(objSourceNode.E2EShape, Visio.IVShape).ContainingPage, Visio.IVPage).Name
                End If
                For idxIndex As Integer = 1 To intForwardsCounter
                    objOutputNode = DirectCast(colForwards(idxIndex), Node)
                    shpConnector = DropShape(pagActive, ProcessNavigatorSupport.E2EDiagramStencilFileName, "Dynamic Connector", -10, -10)
                    ' Example with three forward successors: the start heights are 1 - 1/4, 1 -
                    ' 2/4 and 1 - 3/4, that is 0.75, 0.5 and 0.25 of the source's height, in the
                    ' order the successors were collected.
                    DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("BeginX"), Visio.IVCell).GlueToPos(objSourceNode.E2EShape, 1#, 1 - idxIndex / (intForwardsCounter + 1))
                    DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("EndX"), Visio.IVCell).GlueToPos(objOutputNode.E2EShape, 0, GetGlueToPos(objSourceNode, objOutputNode))
                    DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("EndArrowSize"), Visio.IVCell).Formula = "5"
                    DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("LineWeight"), Visio.IVCell).Formula = "6 pt"
                    DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("LineColor"), Visio.IVCell).FormulaForce = "=RGB(0,100,0)"
                    ' Forward connectors are dark green, 6 pt, with arrow size 5, on the
                    ' 'Connector Forward' layer. Backward ones below are dark blue, on 'Connector
                    ' Backward'.
                    AddShapeToSpecifiedLayer(DirectCast(shpConnector, Visio.IVShape).ContainingPage, shpConnector, "Connector Forward", True)
                Next idxIndex

                For idxIndex As Integer = 1 To intBackwardsCounter
                    objOutputNode = DirectCast(colBackwards(idxIndex), Node)
                    shpConnector = DropShape(pagActive, ProcessNavigatorSupport.E2EDiagramStencilFileName, "Dynamic Connector", -10, -10)
                    ' Example with two backward successors: the start positions are 1 - 1/3 and 1
                    ' - 2/3, about 0.67 and 0.33 of the source's width, along its top edge.
                    DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("BeginX"), Visio.IVCell).GlueToPos(objSourceNode.E2EShape, 1 - idxIndex / (intBackwardsCounter + 1), 1)
                    DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("EndX"), Visio.IVCell).GlueToPos(objOutputNode.E2EShape, 0, 0.9#)
                    DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("EndArrowSize"), Visio.IVCell).Formula = "5"
                    DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("LineWeight"), Visio.IVCell).Formula = "6 pt"
                    DirectCast(DirectCast(shpConnector, Visio.IVShape).Cells("LineColor"), Visio.IVCell).FormulaForce = "=RGB(0,0,100)"
                    AddShapeToSpecifiedLayer(DirectCast(shpConnector, Visio.IVShape).ContainingPage, shpConnector, "Connector Backward", True)
                Next idxIndex
            End If
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Unable to Connect Node " & objSourceNode.Name & " to a Successor", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns where on the successor's left edge a forward connector ends, as a fraction of its
    ''' height: (drawn inputs below the source + 1) / (all inputs + 1). Example: 3 input nodes, one
    ''' drawn lower than the source, give (1 + 1) / (3 + 1) = 0.5. The glue points therefore follow
    ''' the vertical order of the drawn inputs, with the lowest source ending lowest. Inputs without
    ''' shapes still count in the total, and the source must have an E2EShape.
    ''' </summary>
    Private Function GetGlueToPos(ByVal objSourceNode As Node, ByVal objOutputNode As Node) As Single
        Dim intNumber As Integer
        Dim intTotal As Integer = 0

        intNumber = objOutputNode.InputNodes.Count

        For Each objNode As Node In objOutputNode.InputNodes
            ' Input nodes without an E2EShape are not compared and do not count as lower.
            If Not objNode.E2EShape Is Nothing AndAlso DirectCast(DirectCast(objNode.E2EShape, Visio.IVShape).Cells("PinY"), Visio.IVCell).ResultIU < DirectCast(DirectCast(objSourceNode.E2EShape, Visio.IVShape).Cells("PinY"), Visio.IVCell).ResultIU Then
                intTotal += 1
            End If
        Next objNode

        GetGlueToPos = CSng((intTotal + 1) / (intNumber + 1))
    End Function

    ''' <summary>
    ''' Does nothing in an E2E diagram
    ''' </summary>
    Protected Overrides Sub ReplaceHyperlink(ByVal strFind As String, ByVal strReplace As String, ByVal blnCaseSensitive As Boolean)

    End Sub

#Region "Cataloging Code"
    ''' <summary>
    ''' Version written into the solution XML. The XML constructor replaces it with the stored value
    ''' when one is present.
    ''' </summary>
    Private mstrVersion As String = "1"
    Private mblnIsVisioExport As Boolean = False
    ''' <summary>
    ''' Vertical distance between levels, in drawing internal units, used by every tree and
    ''' alignment routine. DrawSingleRowMultipleLevels replaces it with the tallest map page plus 4.
    ''' </summary>
    Private m_LayerHeight As Single = 12
    ''' <summary>
    ''' Page height used for the starting y in InstanceNodes and InstanceLinearFlows;
    ''' DrawSingleRowMultipleLevels sets it.
    ''' </summary>
    Private m_PageHeight As Single = 12
    ''' <summary>
    ''' Widest level row seen by DrawSingleRowMultipleLevels; the value is kept across calls.
    ''' </summary>
    Private m_sngMaxWidth As Single = 0
    ''' <summary>
    ''' Incremented once for each leaf drawn by DrawVerticalTree.
    ''' </summary>
    Private m_PageColumn As Integer = 1
    ''' <summary>
    ''' Keyed by the level number as a string. Holds the first root node drawn at each level by
    ''' InstanceNodes4, whose shape supplies the next level's start x.
    ''' </summary>
    Private mcolLevelAnchors As New Collection

    ''' <summary>
    ''' Returns only the diagram element with its version child; no load-time actions are written
    ''' here.
    ''' </summary>
    Default Public Overloads Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim solutionXML As New System.Text.StringBuilder

            solutionXML.Append(GetXMLElementOpen(c_strE2EDiagramTagName))
            solutionXML.Append(GetXMLElement(c_strVersionTagName, mstrVersion))

            solutionXML.Append(GetXMLElementClose(c_strE2EDiagramTagName))

            Return solutionXML.ToString
        End Get
    End Property

    ''' <summary>
    ''' Gets solution XML used in the Visio AddIn across the different classes.
    ''' LoadTimeActions are written directly as the actions 
    '''          set the E2EDiagram property in memory but
    '''          the Visio Add-In writes the file.
    ''' </summary>
    ''' <returns>String</returns>
    Public Overloads ReadOnly Property SolutionXML2FirstTime(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType, ByVal strCatalogueFullPathAndFileName As String) As String
        Get
            ' Besides the version, nests a LoadTimeProcessing element holding one
            ' GenerateMMoaPageFromCatalogue action with the catalogue path. No LayoutStyle element
            ' is written.
            Dim solutionXML As New System.Text.StringBuilder

            solutionXML.Append(GetXMLElementOpen(c_strE2EDiagramTagName))
            solutionXML.Append(GetXMLElement(c_strVersionTagName, mstrVersion))
            solutionXML.Append(GetXMLElementOpen("LoadTimeProcessing"))
            solutionXML.Append(GetXMLElementOpen("GenerateMMoaPageFromCatalogue"))
            solutionXML.Append(GetXMLElement("CatalogueFileName", strCatalogueFullPathAndFileName))

            solutionXML.Append(GetXMLElementClose(("GenerateMMoaPageFromCatalogue")))
            solutionXML.Append(GetXMLElementClose("LoadTimeProcessing"))
            solutionXML.Append(GetXMLElementClose(c_strE2EDiagramTagName))

            Return solutionXML.ToString
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Case-insensitive linear search over the 1-based page collection. It stops at the first match
    ''' and returns Nothing when nothing matches or the collection is empty.
    ''' </summary>
    Public Function GetE2EDiagramPageByName(ByVal strE2EDiagramPageName As String) As E2EDiagramPage

        Dim intE2EDiagramPageIndex As Integer = 1
        Dim blnPageFound As Boolean = False
        Dim objE2EDiagramPage As E2EDiagramPage = Nothing

        ' iterate through the E2EDiagramPages until we find one with the target name or we've
        ' iterated through all the E2EDiagramPages
        While Not (intE2EDiagramPageIndex > E2EDiagramPages.Count Or blnPageFound)
            objE2EDiagramPage = E2EDiagramPages(intE2EDiagramPageIndex)
            If objE2EDiagramPage.Name.ToUpper = strE2EDiagramPageName.ToUpper Then blnPageFound = True
            intE2EDiagramPageIndex += 1
        End While

        If blnPageFound Then
            ' exists so return it
            Return objE2EDiagramPage
        Else
            ' doesn't exist so return Nothing
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Uses Map Page-1 as the default target page name.
    ''' </summary>
    Public Function GetTemplateTargetPage() As E2EDiagramPage
        Return GetTemplateTargetPage("Map Page-1")
    End Function
    Public Function GetTemplateTargetPage(strTargetPageName As String) As E2EDiagramPage
        ' if there is an E2E page for the target page then the template will be dropped there
        ' otherwise the template will be dropped on the first page
        ' subject to the proviso that the first page is not already dropped against

        ' set things up
        Dim bolAddNewPage As Boolean
        Dim objE2EDiagramPage As E2EDiagramPage

        ' A page already named like the target (in any case) is returned as it is, without
        ' renaming. Otherwise a new page is created when there are no pages, more than two, two
        ' where the second is not a background, or a first page that already has shapes. Only a
        ' single empty first page, alone or followed by one background page, is reused and
        ' renamed. Example: one empty page plus a background returns that page renamed Map Page-1.
        If E2EDiagramPageExists(strTargetPageName) Then
            objE2EDiagramPage = GetE2EDiagramPageByName(strTargetPageName)
        Else
            If E2EDiagramPages.Count = 0 Then
                ' only expected from trackback 1
                bolAddNewPage = True
            ElseIf E2EDiagramPages.Count > 2 Then
                bolAddNewPage = True
            Else
                If E2EDiagramPages.Count = 2 Then
                    If Not E2EDiagramPages(2).IsBackground Then
                        bolAddNewPage = True
                    End If
                End If

                If Not bolAddNewPage Then
                    If DirectCast(E2EDiagramPages(1).Source, Visio.IVPage).Shapes.Count > 0 Then
                        bolAddNewPage = True
                    End If
                End If

                If Not bolAddNewPage Then
                    objE2EDiagramPage = E2EDiagramPages(1)
                End If
            End If

            ' if not existing then if the first existing page is used then 
            If bolAddNewPage Then
                ' ...then just add a new page named after the target page
                objE2EDiagramPage = CreatePage(strTargetPageName)
            Else
                ' ... otherwise retain the first page but rename it to the target page
                objE2EDiagramPage = E2EDiagramPages(1)
                objE2EDiagramPage.Name = strTargetPageName
            End If
        End If

        Return objE2EDiagramPage

    End Function


    ''' <summary>
    ''' Same case-insensitive search as GetE2EDiagramPageByName, but it returns only whether a match
    ''' exists; the ByRef argument is not changed.
    ''' </summary>
    Public Function E2EDiagramPageExists(ByRef strMapPageName As String) As Boolean
        ' does it exist
        Dim objE2EDiagramPage As E2EDiagramPage
        Dim bolPageExists As Boolean = False

        Dim intE2EDiagramPageIndex As Integer = 1
        While Not (intE2EDiagramPageIndex > Me.E2EDiagramPages.Count Or bolPageExists)
            objE2EDiagramPage = Me.E2EDiagramPages(intE2EDiagramPageIndex)
            If UCase(objE2EDiagramPage.Name) = UCase(strMapPageName) Then
                bolPageExists = True

            End If
            intE2EDiagramPageIndex += 1
        End While
        Return bolPageExists
    End Function

    ''' <summary>
    ''' Typed view of the base Pages collection; DirectCast throws if Pages holds another collection
    ''' type.
    ''' </summary>
    Public ReadOnly Property E2EDiagramPages As E2EDiagramPages
        Get
            Return DirectCast(Pages, E2EDiagramPages)
        End Get
    End Property

    ''' <summary>
    ''' Creates a page but does not reflect the page level to the map page
    ''' </summary>
    Public Function CreatePage(ByRef strPageName As String) As E2EDiagramPage
        ' Returns the wrapper for the page named strPageName, adding a Visio page when none
        ' matches. Wrappers are found by the key FullPathAndFileName & "!" & page-sheet
        ' UniqueID(1), where UniqueID(1) returns the sheet's GUID and creates one if it has none.
        ' A new page gets a wrapper only if no wrapper already has its default name; it is then
        ' looked up by that key and renamed to strPageName.
        Dim pagPage As Diag.Page
        Dim objE2EDiagramPage As E2EDiagramPage

        If Me.E2EDiagramPageExists(strPageName) Then
            pagPage = DirectCast(Document, Visio.IVDocument).Pages(strPageName)
            objE2EDiagramPage = Me.E2EDiagramPages(MyBase.FullPathAndFileName & "!" & DirectCast(DirectCast(pagPage, Visio.IVPage).PageSheet, Visio.IVShape).UniqueID(1))
        Else
            pagPage = DirectCast(Document, Visio.IVDocument).Pages.Add
            Dim iDoc As Visio.IVPage = DirectCast(pagPage, Visio.IVPage)
            If Not Me.E2EDiagramPageExists(iDoc.Name) Then
                objE2EDiagramPage = New E2EDiagramPage(pagPage, Me)
                Me.E2EDiagramPages.Add(objE2EDiagramPage, objE2EDiagramPage.GlobalUniqueID)
            End If
            objE2EDiagramPage = Me.E2EDiagramPages(MyBase.FullPathAndFileName & "!" & DirectCast(DirectCast(pagPage, Visio.IVPage).PageSheet, Visio.IVShape).UniqueID(1))
            objE2EDiagramPage.Name = strPageName
        End If

        If Not objE2EDiagramPage Is Nothing Then
            Return objE2EDiagramPage
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Parameterless constructor; it sets no document or pages.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds the diagram from a solution XML node rather than from an open document, so no pages
    ''' are loaded. Paths come from strSourceFile, with a trailing slash enforced on Path. The
    ''' version is read under a 'visio' prefix bound to the node's own namespace, and
    ''' VisioFileInterface must be a SolutionXmlFileInterface for the decoding cast to succeed.
    ''' </summary>
    Friend Sub New(ByRef xmlnodeE2EDiagram As Xml.XmlNode, ByVal strSourceFile As String, ByRef objVisioFileInterface As VisioFileInterface)

        MyBase.New(ProcessNavigatorConstants.enumXMLSourceType.trVDX, objVisioFileInterface)

        Dim xmlnamespacemanManager As New Xml.XmlNamespaceManager(xmlnodeE2EDiagram.OwnerDocument.NameTable)
        xmlnamespacemanManager.AddNamespace("visio", xmlnodeE2EDiagram.NamespaceURI)

        ' populate the properties of this process object
        FullPathAndFileName = strSourceFile
        FileName = Helper.FileSupport.GetFileName(strSourceFile)
        Path = Helper.FileSupport.GetPath(strSourceFile)
        Path = Helper.FileSupport.EnsurePathWithTrailingSlash(Path)
        Dim nodeVersion As Xml.XmlNode = xmlnodeE2EDiagram.SelectSingleNode(UseVisioXMLNamespace(c_strVersionTagName), xmlnamespacemanManager)
        If Not nodeVersion Is Nothing Then mstrVersion = CType(VisioFileInterface, SolutionXmlFileInterface).XmlDecodeString(nodeVersion.InnerText)

        LoadStatus = ProcessNavigatorConstants.enumLoadStatus.trFull
    End Sub

    ''' <summary>
    ''' Returns the stored version. Only in Visio source mode, and only when mstrVersion is Nothing,
    ''' is the version read from the document's solution XML and cached. Because the field starts as
    ''' "1", that read happens only after the field has been set to Nothing.
    ''' </summary>
    Public ReadOnly Property Version As String
        Get
            If SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then    ' Versions are only maintained in solutions (not yet in catalogue though)
                If mstrVersion Is Nothing Then
                    Using objSolutionXmlFileInterface As SolutionXmlFileInterface = New VisioAPISolutionXmlFileInterface(Document)
                        mstrVersion = objSolutionXmlFileInterface.Version
                    End Using
                End If
            End If
            Return mstrVersion
        End Get
    End Property
End Class
