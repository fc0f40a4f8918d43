' This file defines two wrappers around Visio objects. PlanningChartPage wraps a Visio page and
' keeps a collection of ChartElement wrappers keyed by each shape's GUID. It uses that GUID
' registry to give copied shapes new GUIDs, and it stores TotalRows and Year as User cells on the
' page sheet. It builds chart elements from Nodes and writes itself and its elements out as
' SolutionXML text. Process wraps a Visio shape on a process hierarchy page. It links child
' processes and document links with Dynamic Connectors glued from its bottom-most connection
' point, and removes those connectors again when a child is disconnected.
Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.Web
Imports Renvarex.DataAccess.VisioFileInterface
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.Text
Imports Aspose.Cells
Imports System.Xml.Linq
Imports Renvarex.Infrastructure.Common.Logger
Imports Renvarex.ProcessNavigator.Common.ProcessObjects.ProcessObjectsManager
''' <summary>
''' A page of a planning chart, containing the chart elements.
''' </summary>
Public Class PlanningChartPage
    Inherits PageBase
    Private mobjPlanningChart As PlanningChart
    ''' <summary>
    ''' Keyed by each ChartElement's UniqueID; Add inserts entries, DeleteShape removes them, and
    ''' AllElements and SolutionXML2 enumerate them in insertion order.
    ''' </summary>
    Private mcolChartElements As Collection
    ''' <summary>
    ''' Maps a shape's Visio GUID to the ID of the shape first registered under it, for every shape
    ''' passed to Add whatever its type, so that a second shape carrying the same GUID can be told
    ''' apart.
    ''' </summary>
    Private mencDuplicateUniqueIDCheck As Encyclopaedia
    ''' <summary>
    ''' CreateChartElement skips any node whose parent map's full path is a key here.
    ''' </summary>
    Private mencDuffMaps As Encyclopaedia
    Private mstrUniqueID As String
    Private Const c_strPlanningChartPageTagName As String = "PlanningChartPage"
    Private Const c_strChartElementsTagName As String = "ChartElements"
    Public Overrides ReadOnly Iterator Property AllElements As IEnumerable(Of ElementBase)
        Get
            For Each objElement As ElementBase In mcolChartElements
                Yield objElement
            Next
        End Get
    End Property
    Public Overrides ReadOnly Property HTMLURL As String
        Get
            Return GetHTMLFileNameFromVSD(ProcessNavigatorSupport.MultiMapRoot(True), ProcessNavigatorSupport.Intranet(True), ParentPlanningChart.FullPathAndFileName, Name)
        End Get
    End Property
    Private mencCurrentNodeGUIDs As New Encyclopaedia
    Public ReadOnly Property ParentPlanningChart() As PlanningChart
        Get
            Return mobjPlanningChart
        End Get
    End Property

    Friend Sub New(ByRef pagArg As Visio.Page, ByRef PlanningChartArg As PlanningChart)
        MyBase.New(pagArg, PlanningChartArg)
        mobjPlanningChart = PlanningChartArg
        mcolChartElements = New Collection
        mencDuplicateUniqueIDCheck = New Encyclopaedia
        mencDuffMaps = New Encyclopaedia

    End Sub

    ''' <summary>
    ''' The chart elements on the chart.
    ''' </summary>
    Public ReadOnly Property ChartElements() As Collection
        Get
            Return mcolChartElements
        End Get
    End Property


    ''' <summary>
    ''' TotalRows is a user property stored on the underlying Visio PageSheet object that defines how many
    ''' horizontal rows the generated Planning Chart will have.
    ''' </summary>
    Public Property TotalRows() As Integer
        Get
            ' Reading creates the User row if it is missing, so even a getter changes the page
            ' sheet; ResultInt with 0 truncates rather than rounds.
            Return GetOrMakeUserProperty(DirectCast(Source, Visio.Page).PageSheet, "TotalRows").ResultInt(Visio.VisUnitCodes.visNumber, 0)
        End Get
        Set(ByVal Value As Integer)
            ' Written as a formula, so 12 becomes "=12" and Visio evaluates it back to the number.
            GetOrMakeUserProperty(DirectCast(Source, Visio.Page).PageSheet, "TotalRows").Formula = "=" & Value
        End Set
    End Property

    ''' <summary>
    ''' Year is a user property stored on the underlying Visio PageSheet object that defines the 
    ''' year that the Planning Chart covers.
    ''' </summary>
    Public Property Year() As Integer
        Get
            Return GetOrMakeUserProperty(DirectCast(Source, Visio.Page).PageSheet, "ChartYear").ResultInt(Visio.VisUnitCodes.visNumber, 0)
        End Get
        Set(ByVal Value As Integer)
            GetOrMakeUserProperty(DirectCast(Source, Visio.Page).PageSheet, "ChartYear").Formula = "=" & Value
        End Set
    End Property

    ''' <summary>
    ''' Creates the User section and then the named row only when each is absent, so both getters
    ''' and setters work on a page that never had the cell. The returned cell is addressed as
    ''' "User.&lt;row name&gt;".
    ''' </summary>
    Private Function GetOrMakeUserProperty(ByVal shpSource As Visio.Shape, ByVal strRowName As String) As Visio.Cell
        If shpSource.SectionExists(Visio.VisSectionIndices.visSectionUser, Visio.VisExistsFlags.visExistsAnywhere) = False Then
            shpSource.AddSection(Visio.VisSectionIndices.visSectionUser)
        End If

        If shpSource.CellExists("User." & strRowName, Visio.VisExistsFlags.visExistsAnywhere) = False Then
            shpSource.AddNamedRow(Visio.VisSectionIndices.visSectionUser, strRowName, Visio.VisRowTags.visTagDefault)
        End If

        Return shpSource.Cells("User." & strRowName)
    End Function

    Public Overrides Property UniqueID() As String
        Get
            Dim strReturn As String

            ' With no Visio page behind this object, the value last given to the setter is
            ' returned. Otherwise the page sheet's GUID is always returned and the setter has no
            ' visible effect.
            If Source Is Nothing Then
                strReturn = mstrUniqueID
            Else
                strReturn = DirectCast(Source, Visio.Page).PageSheet.UniqueID(Visio.VisUniqueIDArgs.visGetGUID)
            End If

            Return strReturn
        End Get

        Set(ByVal Value As String)
            mstrUniqueID = Value
        End Set
    End Property

    Public Overrides ReadOnly Property GlobalUniqueID() As String
        Get
            ' Upper-casing the path makes the ID independent of path case, e.g. "c:\Charts\a.vsd"
            ' and page GUID G give "C:\CHARTS\A.VSD!G".
            Return UCase(ParentPlanningChart.FullPathAndFileName) & "!" & UniqueID
        End Get
    End Property

    ''' <summary>
    ''' Shorthand that always passes True for blnEnableUpgrade.
    ''' </summary>
    Public Sub Add(ByRef shpArg As Visio.Shape)
        Add(shpArg, True)
    End Sub

    Public Sub Add(ByRef shpArg As Visio.Shape, blnEnableUpgrade As Boolean)
        Dim shpType As String
        Dim objChartElement As ChartElement
        Dim strVisioShapeGUID As String

        strVisioShapeGUID = shpArg.UniqueID(Visio.VisUniqueIDArgs.visGetGUID)

        ' A GUID already registered under a different shape ID means a copy of an existing shape.
        ' Deleting and regenerating its GUID keeps the collection keys unique.
        If mencDuplicateUniqueIDCheck.Contains(strVisioShapeGUID) Then
            If shpArg.ID <> mencDuplicateUniqueIDCheck(strVisioShapeGUID) Then
                strVisioShapeGUID = shpArg.UniqueID(Visio.VisUniqueIDArgs.visDeleteGUID)
                strVisioShapeGUID = shpArg.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID)
            End If
        End If

        ' Re-read because the GUID may just have been replaced; if it is still registered, the
        ' shape was already added and the call does nothing.
        strVisioShapeGUID = shpArg.UniqueID(Visio.VisUniqueIDArgs.visGetGUID)
        If Not mencDuplicateUniqueIDCheck.Contains(strVisioShapeGUID) Then
            ' The GUID is recorded before the type check, so shapes that are not chart elements
            ' are also remembered and skipped on later calls.
            mencDuplicateUniqueIDCheck.Add(shpArg.ID, strVisioShapeGUID)
            shpType = VisioSupport.GetShapeType(shpArg)
            Select Case shpType
                Case "ChartElement"
                    objChartElement = New ChartElement(shpArg, Me, blnEnableUpgrade)
                    ' Collection.Add raises an error on a duplicate key, which the GUID check
                    ' above is there to prevent.
                    mcolChartElements.Add(objChartElement, objChartElement.UniqueID)

                Case Else
                    ' Ignore this shape but pass control back to the calling procedure.
            End Select
        End If
    End Sub

    Public Function CreateChartElement() As ChartElement
        DisabledWindowsCount += 1
        ' Drops the "Chart Element" master at (1, 1) and registers it through Add with upgrade
        ' enabled.
        Dim shpNew As Visio.Shape = VisioSupport.DropShape(Source, ProcessNavigatorSupport.PlanningChartStencilFileName, "Chart Element", 1, 1)
        Add(shpNew)
        ' Finds the new wrapper by the shape's GUID. This relies on ChartElement.UniqueID
        ' equalling that GUID and the dropped shape being typed "ChartElement"; otherwise the
        ' Collection lookup raises an error.
        Return ChartElements(shpNew.UniqueID(Visio.VisUniqueIDArgs.visGetGUID))
    End Function

    ''' <summary>
    ''' Returns Nothing without touching the page when the node's map is listed in mencDuffMaps.
    ''' </summary>
    Public Function CreateChartElement(ByRef objNode As Node, dteStart As DateTime, dteEnd As DateTime) As ChartElement
        Dim blnMapFlagged As Boolean
        Dim strHyperlink As String
        Dim shpHyperlink As Visio.Shape
        Dim objChartElement As ChartElement = Nothing

        blnMapFlagged = False
        If mencDuffMaps.Contains(objNode.ParentMap.FullPathAndFileName) Then
            blnMapFlagged = True
        End If

        If blnMapFlagged = False Then
            objChartElement = CreateChartElement()
            With objChartElement
                .Name = objNode.Name
                ' The address is relative from the chart file to the node's map file, and the
                ' sub-address is the map page name, so the double-click action opens that page.
                strHyperlink = FileSupport.GetRelativePath(ParentPlanningChart.FullPathAndFileName, objNode.ParentMap.FullPathAndFileName, Nothing)
                .HyperlinkAddress = strHyperlink
                .HyperlinkSubAddress = objNode.MapPage.Name
                shpHyperlink = .Source
                VisioSupport.SetDoubleClickActionGotoPage(shpHyperlink)
            End With
            ' The node's properties are copied first, so the StartsOn and DueBy values set next
            ' overwrite anything OutputTo wrote to those properties.
            objNode.Properties.OutputTo(objChartElement, False)
            With objChartElement.Properties("StartsOn")
                ' Stored as text in the current culture's short date format.
                .Value = dteStart.ToShortDateString()
            End With
            With objChartElement.Properties("DueBy")
                .Value = dteEnd.ToShortDateString()
            End With
        End If

        Return objChartElement
    End Function

    Public Sub AddTitle()
        VisioSupport.DropShape(Source, ProcessNavigatorSupport.PlanningChartStencilFileName, "Chart Title", 0, 0)
    End Sub

    Public Sub AddNavigation(intYear As Integer)
        Dim shpNavigation As Visio.Shape
        Dim celNavigationYear As Visio.Cell

        shpNavigation = VisioSupport.DropShape(Source, ProcessNavigatorSupport.PlanningChartStencilFileName, "Chart Navigation", 0, 0)
        celNavigationYear = VisioSupport.GetOrMakeCustomProperty(shpNavigation, "NavigationYear", True, False)
        ' Chr(34) wraps the year in quotes, so the cell holds a text value; for example 7 gives
        ' the formula ="7".
        celNavigationYear.Formula = "=" & Chr(34) & intYear & Chr(34)
    End Sub

    Public Sub DeleteShape(ByRef shpObj As Visio.Shape)
        Dim shpType As String
        Dim strUniqueID As String

        ' The GUID is read before any removal because it is the key in both the collection and the
        ' duplicate registry.
        strUniqueID = shpObj.UniqueID(Visio.VisUniqueIDArgs.visGetGUID)

        shpType = VisioSupport.GetShapeType(shpObj)
        Select Case shpType
            Case "ChartElement"
                Try
                    mcolChartElements.Remove(strUniqueID)
                Catch ae As ArgumentException
                    ' A missing key here means the shape was never added. It is reported and the
                    ' method carries on, so the registry entry below is still cleared. Any other
                    ' exception is rethrown.
                    gProcessModel.EventProgress.RaiseUnanticipatedException("PlanningChartPage.DeleteShape tried to delete a shape that was never added", ae)
                Catch ex As Exception
                    Throw ex
                End Try

            Case Else
                ' Ignore this shape but pass control back to the calling procedure.
        End Select
        ' Cleared for every shape type so that a later Add of the same GUID is not skipped as a
        ' duplicate.
        If mencDuplicateUniqueIDCheck.Contains(strUniqueID) Then
            mencDuplicateUniqueIDCheck.Remove(strUniqueID)
        End If
    End Sub

    Public Overrides Sub LayoutShapes()
        DirectCast(Source, Visio.Page).Layout()
    End Sub


    ''' <summary>
    ''' Load the chart elements' properties.
    ''' </summary>
    Friend Overrides Sub LoadPropertiesFromVDX(ByVal visioFileInterface As VisioFileInterface)
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Chart Elements...", ProcessNavigatorConstants.MessageStatus.trHigh)
        For Each ce As ChartElement In ChartElements
            ce.InitialisePropertiesFromSolutionXML(visioFileInterface)
        Next
    End Sub

    ''' <summary>
    ''' Elements are written in a fixed order: Height, optional HTMLURL, IsBackground, Name,
    ''' ChartElements, UniqueID, Width.
    ''' </summary>
    Friend ReadOnly Property SolutionXML2(intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim regRegistryInterface As RegistryInterface = New RegistryInterface
            Dim stbSolutionXML As New StringBuilder
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Saving page " & Name & " to SolutionXML", ProcessNavigatorConstants.MessageStatus.trHigh)

            stbSolutionXML.Append(GetXMLElementOpen(c_strPlanningChartPageTagName))
            stbSolutionXML.Append(GetXMLElement(c_strHeightTagName, Height))
            ' HTMLURL is only written for save types at or above trSingleFileCatalogue. Its
            ' intranet root comes from the current user's registry value, with the My Documents
            ' folder as default, unlike the HTMLURL property.
            If intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                stbSolutionXML.Append(GetXMLElement(c_strHTMLURLTagName, GetHTMLFileNameFromVSD(ProcessNavigatorSupport.MultiMapRoot(True), RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Intranet", FileSupport.GetMyDocumentsFolder), ParentPlanningChart.FullPathAndFileName, Name)))
            End If
            stbSolutionXML.Append(GetXMLElement(c_strIsBackgroundTagName, IsBackground))
            stbSolutionXML.Append(GetXMLElement(c_strNameTagName, Name))
            ' With no chart elements a single empty ChartElements tag is written instead of an
            ' open/close pair.
            If mcolChartElements.Count = 0 Then
                stbSolutionXML.Append(GetXMLElementEmpty(c_strChartElementsTagName))
            Else
                stbSolutionXML.Append(GetXMLElementOpen(c_strChartElementsTagName))
                For Each ce As ChartElement In mcolChartElements
                    stbSolutionXML.Append(ce.SolutionXML2(intSolutionXMLSaveType))
                Next
                stbSolutionXML.Append(GetXMLElementClose(c_strChartElementsTagName))
            End If
            stbSolutionXML.Append(GetXMLElement(c_strUniqueIDTagName, UniqueID))
            stbSolutionXML.Append(GetXMLElement(c_strWidthTagName, Width))
            stbSolutionXML.Append(GetXMLElementClose(c_strPlanningChartPageTagName))
            Return stbSolutionXML.ToString
        End Get
    End Property


    Protected Overrides Sub AddPNMetaTags(strHTMLMapName As String, lngMetaTagOptions As ProcessNavigatorConstants.enumHTMLMetaTagOptions)

    End Sub

    Protected Overrides Sub OrderShapesForHTML()

    End Sub
    ''' <summary>
    ''' Returns True for local hyperlinks and planning chart shapes. When conversion is requested,
    ''' it also returns True for shapes whose master name starts with "Hyperlink circle 1".
    ''' </summary>
    Protected Friend Overrides Function ShapeUpdateHyperlinks(ByRef shpObj As Renvarex.DataAccess.Entities.Diagram.Shape, blnConvertHyperlinkCircleLinks As Boolean) As Boolean
        Dim blnUpdateRequired As Boolean
        Const BACKWARDS_COMPATIBILITY_HYPERLINK_CIRCLE_NAME_LENGTH As String = "Hyperlink circle 1"

        blnUpdateRequired = False
        If IsLocalHyperlink(shpObj) Then
            blnUpdateRequired = True

        ElseIf VisioSupport.IsPNPlanningChartShape(shpObj) Then
            blnUpdateRequired = True

        ElseIf blnConvertHyperlinkCircleLinks = True Then
            If shpObj.Master IsNot Nothing Then
                ' Prefix test: a master named "Hyperlink circle 1.12" matches, "Hyperlink circle
                ' 2" does not, and a shape with no master is never matched here.
                If Left(shpObj.Master.Name, Len(BACKWARDS_COMPATIBILITY_HYPERLINK_CIRCLE_NAME_LENGTH)) = BACKWARDS_COMPATIBILITY_HYPERLINK_CIRCLE_NAME_LENGTH Then
                    blnUpdateRequired = True
                End If
            End If
        End If

        Return blnUpdateRequired
    End Function

End Class

''' <summary>
''' Process object.
''' </summary>
Public Class Process
    Inherits ShapeBase
    Private mobjContainingProcessHierarchyPage As ProcessHierarchyPage
    Private mobjParentProcessHierarchy As ProcessHierarchy
    Private Const c_strProcessTagName As String = "Process"

    Friend Sub New(ByVal shpArg As Visio.Shape, ByVal objContainingProcessHierarchyPage As ProcessHierarchyPage, ByVal blnEnableUpgrade As Boolean)
        MyBase.New(shpArg, objContainingProcessHierarchyPage)
        mobjContainingProcessHierarchyPage = objContainingProcessHierarchyPage
        mobjParentProcessHierarchy = mobjContainingProcessHierarchyPage.ParentProcessHierarchy
    End Sub

    ''' <summary>
    ''' Joins the containing page's GlobalUniqueID and this shape's UniqueID with "!".
    ''' </summary>
    Public Overrides ReadOnly Property GlobalUniqueID() As String
        Get
            Dim strGlobalUniqueID As New StringBuilder

            strGlobalUniqueID.Append(ProcessHierarchyPage.GlobalUniqueID)
            strGlobalUniqueID.Append("!")
            strGlobalUniqueID.Append(UniqueID)

            Return strGlobalUniqueID.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Returns a reference to the Process Hierarchy Page on which this shape appears.
    ''' </summary>
    Public ReadOnly Property ProcessHierarchyPage() As ProcessHierarchyPage
        Get
            Return mobjContainingProcessHierarchyPage
        End Get
    End Property

    ''' <summary>
    ''' Returns the Process Hierarchy that this Process belongs to.
    ''' </summary>
    Public ReadOnly Property ParentProcessHierarchy() As ProcessHierarchy
        Get
            Return mobjParentProcessHierarchy
        End Get
    End Property


    ''' <summary>
    ''' Hyperlink address and sub-address are only written for save types at or above
    ''' trSingleFileCatalogue. The Hyperlinks block always follows a line break.
    ''' </summary>
    Friend ReadOnly Property SolutionXML2(intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim strSolutionXML As New StringBuilder

            strSolutionXML.Append(GetXMLElementOpen(c_strProcessTagName))
            If (intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue) Then
                strSolutionXML.Append(GetXMLElement(c_strHyperlinkAddressTagName, HyperlinkAddress))
            End If
            strSolutionXML.AppendLine()
            strSolutionXML.Append(Hyperlinks.SolutionXML(intSolutionXMLSaveType))
            If (intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue) Then
                strSolutionXML.Append(GetXMLElement(c_strHyperlinkSubAddressTagName, HyperlinkSubAddress))
            End If
            strSolutionXML.Append(GetXMLElement(c_strNameTagName, Name))
            strSolutionXML.Append(GetXMLElement(c_strUniqueIDTagName, UniqueID))
            strSolutionXML.Append(GetXMLElementClose(c_strProcessTagName))

            Return strSolutionXML.ToString
        End Get
    End Property

    Public Enum enumChildType
        trNode
        trActivity
    End Enum

    ''' <summary>
    ''' Drops a "Link to Document" shape whose hyperlink and double-click action point at the
    ''' target, then connects it below this process.
    ''' </summary>
    Public Sub AddLinkToDocument(strHyperlinkAddress As String, strHyperlinkSubAddress As String)
        Dim shpLinkToDocument As Visio.Shape
        Dim shpConnector As Visio.Shape
        Dim hypTargetDocument As Visio.Hyperlink

        ProcessHierarchyPage.DisabledWindowsCount += 1

        shpLinkToDocument = VisioSupport.DropShape(ProcessHierarchyPage.Source, ProcessNavigatorSupport.ProcessHierarchyStencilFileName, "Link to Document", 1, 1)

        ' The address is stored relative to the hierarchy's own file.
        strHyperlinkAddress = FileSupport.GetRelativePath(ParentProcessHierarchy.FullPathAndFileName, strHyperlinkAddress, Nothing)

        ' The separator appears only when both parts are non-empty, e.g. sub-address "Page-2" and
        ' address "docs\a.vsd" give "Page-2 - docs\a.vsd"; with either empty just the other part
        ' remains.
        shpLinkToDocument.Text = strHyperlinkSubAddress & IIf(strHyperlinkAddress <> "" And strHyperlinkSubAddress <> "", " - ", "") & strHyperlinkAddress
        shpLinkToDocument.AddHyperlink()
        hypTargetDocument = VisioSupport.GetHyperlinkObject(shpLinkToDocument)
        hypTargetDocument.Address = strHyperlinkAddress
        hypTargetDocument.SubAddress = strHyperlinkSubAddress
        VisioSupport.SetDoubleClickActionGotoPage(shpLinkToDocument)

        ' Dropped off-page at (-10, -10). Its final position comes from gluing its begin to this
        ' process's bottom-most connector and its end to the link shape's top-most connector.
        shpConnector = VisioSupport.DropShape(ProcessHierarchyPage.Source, ProcessNavigatorSupport.ProcessHierarchyStencilFileName, "Dynamic Connector", -10, -10)
        shpConnector.Cells("BeginX").GlueTo(BottomMostConnector())
        shpConnector.Cells("EndX").GlueTo(VisioSupport.GetTopMostConnector(shpLinkToDocument))
        VisioSupport.AddShapeToSpecifiedLayer(ProcessHierarchyPage.Source, shpConnector, "Link to Document", False)

        ' Deselects whatever the drops left selected in the active window.
        DirectCast(Source.Application, Visio.Application).ActiveWindow.DeselectAll()
    End Sub

    ''' <summary>
    ''' Glues a new connector from this process's bottom-most connector to the child's top-most one
    ''' and puts it on the "Activity" or "Node" layer according to lngChildType.
    ''' </summary>
    Public Sub ConnectChild(ByRef objProcess As Process, lngChildType As enumChildType)
        Dim shpConnection As Visio.Shape
        Dim strLayer As String = Nothing

        shpConnection = VisioSupport.DropShape(ProcessHierarchyPage.Source, ProcessNavigatorSupport.ProcessHierarchyStencilFileName, "Dynamic Connector", -10, -10)
        shpConnection.Cells("BeginX").GlueTo(BottomMostConnector())
        shpConnection.Cells("EndX").GlueTo(objProcess.TopMostConnector())

        Select Case lngChildType
            Case enumChildType.trActivity
                strLayer = "Activity"
            Case enumChildType.trNode
                strLayer = "Node"
        End Select
        VisioSupport.AddShapeToSpecifiedLayer(ProcessHierarchyPage.Source, shpConnection, strLayer, False)

        DirectCast(Source.Application, Visio.Application).ActiveWindow.DeselectAll()
    End Sub

    ''' <summary>
    ''' Delete that shape from the document.
    ''' </summary>
    Public Sub Delete()

        VisioSupport.DeleteShape(Source)

    End Sub


    Public Sub DisconnectChild(ByRef objProcess As Process)
        Dim ncpThisConnection As Visio.Connect
        Dim ncpTargetConnection As Visio.Connect
        Dim shpProcessToBeDeleted As Visio.Shape
        Dim intConnectionCount As Integer
        Dim intFromConnectionCounter As Integer
        Dim intToConnectionCounter As Integer

        intConnectionCount = Source.FromConnects.Count
        ' Iterate the connection points downwards so that it continues to work when a connection to a shape is deleted.
        For intFromConnectionCounter = intConnectionCount To 1 Step -1
            ncpThisConnection = Source.FromConnects(intFromConnectionCounter)
            shpProcessToBeDeleted = ncpThisConnection.FromSheet
            ' FromPart 9 is Visio's begin point and ToPart 100 plus n is connection point row n.
            ' Only connectors whose begin is glued to this process's bottom-most connection point
            ' are considered.
            If ncpThisConnection.FromPart = 9 Then
                If ncpThisConnection.ToPart - 100 = BottomMostConnector.Row Then
                    ' The connector is deleted only if one of its own connections ends on the
                    ' child, matched by comparing GUIDs.
                    For intToConnectionCounter = 1 To shpProcessToBeDeleted.Connects.Count
                        ncpTargetConnection = shpProcessToBeDeleted.Connects(intToConnectionCounter)
                        If ncpTargetConnection.ToSheet.UniqueID(Visio.VisUniqueIDArgs.visGetGUID) = objProcess.UniqueID Then
                            VisioSupport.DeleteShape(shpProcessToBeDeleted)
                            shpProcessToBeDeleted = Nothing
                            ' Stops scanning this connector once it has been deleted; the outer
                            ' loop moves on to the next lower index.
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        DirectCast(Source.Application, Visio.Application).ActiveWindow.DeselectAll()
    End Sub
End Class
