' Models a process-map element with connection points on four sides. It works in two modes: backed
' by a Visio Shape held in Source, or built from an ID or XML with no Shape. AddInputElement and
' AddOutputElement work only in the Shape-less mode, while AutoFitConnections and GetShapeSide
' read the Shape's connection-point cells. The Relationships collection of the containing MapPage
' is the shared state: the Add methods write to it, InputElements and OutputElements read it by
' matching element IDs, and OutputTo uses both to rebuild connections on a generated page.
' SolutionXML2 writes the element's values as tagged XML.
Option Explicit On
Imports System.Drawing
Imports System.Text

Imports Microsoft.Office.Interop.Visio

Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.VisioSupport

''' <summary>
''' Placeholder element whose ElementType is trUnknownShapePlaceHolder. Connection points are
''' managed per side, and links to other elements are stored as Relationship objects on the
''' containing map page rather than in the object itself.
''' </summary>
Public Class UnknownShapePlaceholder
    Inherits VariableConnectionPointsElementBase

#Region " CLASS MEMBERS "
    '*******************************************************************************
    'Purpose:       Initialize UnknownShapePlaceholder.  
    '*******************************************************************************
    Friend Sub New(ByVal strUniqueID As String, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)
        ' Builds an element with no Visio Shape and no XML, so its only identity is the ID
        ' supplied by the caller.
        MyBase.New(objContainingMapPage)
        UniqueID = strUniqueID
        ' A fresh Properties collection is owned by this element and passed Me so each property
        ' can reach its owner. SolutionXML2 iterates this collection when writing the Properties
        ' block.
        mobjProperties = New Properties(Me)
    End Sub

    '*******************************************************************************
    'Purpose:      Initialises a new instance of the UnknownShapePlaceholder object
    'Inputs:       xmlnodeUnknownShapePlaceholder - XML to initialise this object
    '*******************************************************************************
    Friend Sub New(ByVal xmlnodeUnknownShapePlaceholder As System.Xml.XmlNode,
                   ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)
        ' The base constructor reads the element from the XML node. A Style that the node leaves
        ' unset is normalised to an empty string, so later code such as SolutionXML2 never
        ' receives Nothing for it.
        MyBase.New(xmlnodeUnknownShapePlaceholder, objContainingMapPage)
        If Style Is Nothing = True Then Style = String.Empty
    End Sub

    ''' <summary>
    ''' Wraps an existing Visio Shape. The map and upgrade-flag arguments are accepted but not used
    ''' here. The hyperlink cache is filled straight away so hyperlink reads work on the
    ''' Shape-backed element.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Shape, ByVal objParentMap As Map, ByVal objContainingMapPage As MapPage, ByVal blnEnableUpgrade As Boolean)
        MyBase.New(shpArg, objContainingMapPage)
        InitialiseHyperlinkCache()
    End Sub

    ''' <summary>
    ''' Records objElement as feeding into this placeholder on side intSide. A Shape-backed element
    ''' throws, so callers must use this only while the map is held as XML. Calling it twice for the
    ''' same pair reuses the existing relationship, so no duplicate is made.
    ''' </summary>
    Public Sub AddInputElement(ByVal objElement As VariableConnectionPointsElementBase, ByVal intSide As ShapeSides)
        If Source IsNot Nothing Then
            Throw New InvalidOperationException("AddInputElement is only available in SolutionXML mode.")
        End If

        ' Looks up an existing relationship with objElement as source and this element as target.
        Dim objRelationship As Relationship = MapPage.Relationships.GetItemBySourceTarget(objElement.UniqueID, UniqueID)

        If objRelationship Is Nothing Then
            ' A new relationship gets a fresh ID. Its source end defaults to pin 1 of 1 on the
            ' right side, and these defaults are set only on creation. An existing relationship
            ' keeps whatever source side and pins it already has.
            Dim strUniqueID As String = GenerateNewUniqueID()
            objRelationship = New Relationship(strUniqueID, ParentMap, MapPage)

            With objRelationship.SourceConnectedElement
                .Side = ShapeSides.ssRight
                .NumberOfPinPoints = 1
                .PinPoint = 1
            End With

            ' Stored under its own UniqueID, which is the key the Relationships collection is
            ' indexed by.
            MapPage.Relationships.Add(objRelationship, objRelationship.UniqueID)
        End If

        ' The source's shape type is read from the element's "ShapeType" property, so objElement
        ' must have that property.
        With objRelationship.SourceConnectedElement
            .ShapeType = objElement.Properties("ShapeType").Value
            .ElementID = objElement.UniqueID
        End With

        ' The target end is always overwritten: it is this placeholder, pinned to point 1 of 1 on
        ' the requested side, even when the relationship already existed.
        With objRelationship.TargetConnectedElement
            .ShapeType = c_strUnknownShapePlaceholderTagName
            .ElementID = UniqueID
            .Side = intSide
            .PinPoint = 1
            .NumberOfPinPoints = 1
        End With
    End Sub

    ''' <summary>
    ''' Mirror of AddInputElement with this placeholder as the source. A new relationship's target
    ''' end defaults to pin 1 of 1 on the left side of objElement, while this element's end is
    ''' always reset to pin 1 of 1 on intSide. It throws when the element is backed by a Shape.
    ''' </summary>
    Public Sub AddOutputElement(ByVal objElement As VariableConnectionPointsElementBase, ByVal intSide As ShapeSides)
        If Source IsNot Nothing Then
            Throw New InvalidOperationException("AddOutputElement is only available in SolutionXML mode.")
        End If

        ' Source and target are swapped compared with AddInputElement: this element is the source
        ' and objElement is the target.
        Dim objRelationship As Relationship = MapPage.Relationships.GetItemBySourceTarget(UniqueID, objElement.UniqueID)

        If objRelationship Is Nothing Then
            Dim strUniqueID As String = GenerateNewUniqueID()
            objRelationship = New Relationship(strUniqueID, ParentMap, MapPage)

            With objRelationship.TargetConnectedElement
                .Side = ShapeSides.ssLeft
                .NumberOfPinPoints = 1
                .PinPoint = 1
            End With

            MapPage.Relationships.Add(objRelationship, objRelationship.UniqueID)
        End If

        With objRelationship.SourceConnectedElement
            .ShapeType = c_strUnknownShapePlaceholderTagName
            .ElementID = UniqueID
            .Side = intSide
            .PinPoint = 1
            .NumberOfPinPoints = 1
        End With

        With objRelationship.TargetConnectedElement
            .ShapeType = objElement.Properties("ShapeType").Value
            .ElementID = objElement.UniqueID
        End With
    End Sub

    '*******************************************************************************
    'Purpose:       This function will Fit the Connection points.
    'Inputs:        lngSide : The side of the shape
    '*******************************************************************************
    Protected Overrides Sub AutoFitConnections(ByVal lngSide As ShapeSides)
        ' Rewrites the X and Y formulas of each connection-point row on the chosen side, or on all
        ' four sides, so the points spread evenly along that edge and follow the shape when it is
        ' resized. Each formula goes through SetFormula on a cell fetched from Source, so this
        ' needs a Shape-backed element.
        Dim cinfoCurrent As Globalization.CultureInfo
        Dim tinfoCurrent As Globalization.TextInfo
        Dim strPinPointX, strPinPointY, strEqualSign, strGeometryX, strGeometryY As String
        Dim lngRowNumLeftList, lngRowNumBottomList, lngRowNumTopList As Integer
        Dim lngRowNumRightList As Integer
        Dim lngLoop, lngConnectionPointCount As Integer
        Dim lngRowNumLeft() As Integer
        Dim lngRowNumBottom() As Integer
        Dim lngRowNumTop() As Integer
        Dim lngRowNumRight() As Integer
        Dim objCell As Cell

        cinfoCurrent = Globalization.CultureInfo.CurrentCulture
        tinfoCurrent = cinfoCurrent.TextInfo
        strEqualSign = "="
        ' Row-number arrays per side come from the base class. Each array entry is a row index in
        ' the Visio connection-points section.
        lngRowNumTop = ConnectionPoints(ShapeSides.sstop)
        lngRowNumBottom = ConnectionPoints(ShapeSides.ssBottom)
        lngRowNumLeft = ConnectionPoints(ShapeSides.ssLeft)
        lngRowNumRight = ConnectionPoints(ShapeSides.ssRight)

        'Top Connection Points
        If lngSide = ShapeSides.sstop Or lngSide = ShapeSides.ssAll Then
            'auto fit the Connection Points on the top side
            lngConnectionPointCount = ConnectionPointCount(ShapeSides.sstop)
            ' With n points on the top edge, the k-th point (k = lngLoop + 1) gets X =
            ' Width*((1/(n+1))*k). For example, with n = 3 the points sit at 1/4, 2/4 and 3/4 of
            ' the width, which leaves the corners free.
            strPinPointX = "(1/" & CStr(lngConnectionPointCount + 1) & ")"
            strGeometryX = "1"
            strPinPointY = "(1/" & CStr(lngConnectionPointCount) & ")"
            strGeometryY = "(1/" & CStr(lngConnectionPointCount) & ")"
            ' The loop runs over the row array, but the spacing uses ConnectionPointCount. The two
            ' should agree, or points will bunch or overrun the edge.
            For lngLoop = LBound(lngRowNumTop) To UBound((lngRowNumTop))
                lngRowNumTopList = lngLoop + 1
                objCell = Source.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngRowNumTop(lngLoop), VisCellIndices.visX)
                SetFormula(objCell, strEqualSign & "Width*" &
                     "(" & strPinPointX & "*" & Trim(CStr(lngRowNumTopList)) & ")", False)
                objCell = Source.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngRowNumTop(lngLoop), VisCellIndices.visY)
                ' On the top side strGeometryX holds "1", so Y becomes Height*1 and the point sits
                ' on the top edge.
                SetFormula(objCell, strEqualSign & "Height*" & strGeometryX, False)
            Next
        End If

        'Right connection points
        If lngSide = ShapeSides.ssRight Or lngSide = ShapeSides.ssAll Then
            'auto fit the Connection Points on the right side
            lngConnectionPointCount = ConnectionPointCount(ShapeSides.ssRight)
            strPinPointX = "1"
            ' On the right edge, X is fixed at the full width. The spacing fraction is held in
            ' strGeometryX, for example "(1/4)" when there are three points.
            strGeometryX = "(1/" & CStr(lngConnectionPointCount + 1) & ")"
            strPinPointY = "(1/" & CStr(lngConnectionPointCount) & ")"
            strGeometryY = "(1/" & CStr(lngConnectionPointCount) & ")"
            For lngLoop = LBound(lngRowNumRight) To UBound((lngRowNumRight))
                lngRowNumRightList = lngLoop + 1
                objCell = Source.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngRowNumRight(lngLoop), VisCellIndices.visX)
                SetFormula(objCell, strEqualSign & "Width*" & strPinPointX, False)
                objCell = Source.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngRowNumRight(lngLoop), VisCellIndices.visY)
                ' Y is measured down from the top: Height-(Height*(1/(n+1))*k). With n = 3 the
                ' points land at 3/4, 2/4 and 1/4 of the height, so the first row sits highest.
                SetFormula(objCell, strEqualSign & "Height-(Height*" & strGeometryX & "*" & lngRowNumRightList & ")", False)
            Next
        End If

        'Bottom Connection Points
        If lngSide = ShapeSides.ssBottom Or lngSide = ShapeSides.ssAll Then
            'auto fit the Connection Points on the bottom side
            lngConnectionPointCount = ConnectionPointCount(ShapeSides.ssBottom)
            strPinPointX = "(1/" & CStr(lngConnectionPointCount + 1) & ")"
            ' On the bottom side strGeometryX holds "0", so Y becomes Height*0 and the point sits
            ' on the bottom edge. X is spaced the same way as on the top side.
            strGeometryX = "0"
            strPinPointY = "(1/" & CStr(lngConnectionPointCount) & ")"
            strGeometryY = "(1/" & CStr(lngConnectionPointCount) & ")"
            For lngLoop = LBound(lngRowNumBottom) To UBound((lngRowNumBottom))
                lngRowNumBottomList = lngLoop + 1
                objCell = Source.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngRowNumBottom(lngLoop), VisCellIndices.visX)
                SetFormula(objCell, strEqualSign & "Width*" &
                 "(" & strPinPointX & "*" & lngRowNumBottomList & ")", False)
                objCell = Source.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngRowNumBottom(lngLoop), VisCellIndices.visY)
                SetFormula(objCell, strEqualSign & "Height*" & strGeometryX, False)
            Next
        End If

        'Left Connection Points
        If lngSide = ShapeSides.ssLeft Or lngSide = ShapeSides.ssAll Then
            'auto fit the Connection Points on the left side
            lngConnectionPointCount = ConnectionPointCount(ShapeSides.ssLeft)
            ' X is fixed at 0 on the left edge. Y is spaced from the top downward, as on the right
            ' side.
            strPinPointX = "0"
            strGeometryX = "(1/" & CStr(lngConnectionPointCount + 1) & ")"
            strPinPointY = "(1/" & CStr(lngConnectionPointCount) & ")"
            strGeometryY = "(1/" & CStr(lngConnectionPointCount) & ")"
            For lngLoop = LBound(lngRowNumLeft) To UBound((lngRowNumLeft))
                lngRowNumLeftList = lngLoop + 1
                objCell = Source.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngRowNumLeft(lngLoop), VisCellIndices.visX)
                SetFormula(objCell, strEqualSign & "Width*" & strPinPointX, False)
                objCell = Source.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngRowNumLeft(lngLoop), VisCellIndices.visY)
                SetFormula(objCell, strEqualSign & "Height-(Height*" & strGeometryX & "*" & lngRowNumLeftList & ")", False)
            Next
        End If
    End Sub

    Public Overrides ReadOnly Property ElementType() As ShapeType
        Get
            ' Fixed type tag that identifies this class among map elements.
            ElementType = ShapeType.trUnknownShapePlaceHolder
        End Get
    End Property

    ''' <summary>
    ''' Works out which edge the connection point in row lngIndex lies on by comparing its X and Y
    ''' values with the shape's width and height. It returns ssUnknown when the row does not exist
    ''' or the point is on no edge. It reads Source, so it needs a Shape-backed element.
    ''' </summary>
    Public Overrides Function GetShapeSide(ByVal lngIndex As Integer) As ShapeSides
        Dim sngX As Single
        Dim sngY As Single
        Dim sngParentWidth As Single
        Dim sngParentHeight As Single
        Dim lngSide As ShapeSides
        Dim shp As Shape

        lngSide = ShapeSides.ssUnknown
        shp = Source

        ' Column 0 of the connection-points row is X and column 1 is Y.
        If shp.RowExists(VisSectionIndices.visSectionConnectionPts, lngIndex, 0) Then
            'Calculate the x and y coords of the connection point
            sngX = shp.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngIndex, 0).ResultIU
            sngY = shp.CellsSRC(VisSectionIndices.visSectionConnectionPts, lngIndex, 1).ResultIU

            'Get the parent's width and height
            sngParentWidth = shp.Cells(c_strWidthTagName).Result(VisUnitCodes.visNoCast)
            sngParentHeight = shp.Cells(c_strHeightTagName).Result(VisUnitCodes.visNoCast)

            ' A side is reported only when the shape has a connection points section somewhere.
            ' Without one, every connection point comes back as trNone.
            If shp.SectionExists(VisSectionIndices.visSectionConnectionPts, VisExistsFlags.visExistsAnywhere) Then
                ' The edges are tested in a fixed order: left, top, right, then bottom, and the
                ' first match wins. A corner point therefore takes the earlier edge. For example,
                ' a point at (0, Height) reports ssLeft, and one at (Width, 0) reports ssRight.
                ' The tests use exact equality, so a point only slightly off an edge counts as
                ' ssUnknown.
                If sngX = 0 Then lngSide = ShapeSides.ssLeft
                If lngSide = ShapeSides.ssUnknown Then
                    If sngY = sngParentHeight Then lngSide = ShapeSides.sstop
                    If lngSide = ShapeSides.ssUnknown Then
                        If sngX = sngParentWidth Then lngSide = ShapeSides.ssRight
                        If lngSide = ShapeSides.ssUnknown Then
                            If sngY = 0 Then lngSide = ShapeSides.ssBottom
                        End If
                    End If
                End If
            End If
        End If

        GetShapeSide = lngSide
    End Function

    ''' <summary>
    ''' Upgrading is not supported for this element type, so any call throws.
    ''' </summary>
    Public Overrides Sub Upgrade()
        Throw New NotSupportedException()
    End Sub
#End Region

#Region " SUBS "
    ''' <summary>
    ''' Shorthand that connects pin 1 of 1 on each end to the given edges.
    ''' </summary>
    Protected Overloads Sub ConnectElement(ByVal strConnectorStyle As String, ByVal strConnectorText As String, _
                                 ByVal objSourceElement As VariableConnectionPointsElementBase, _
                                 ByVal intSourceEdge As ShapeSides, _
                                 ByVal objTargetElement As VariableConnectionPointsElementBase, _
                                 ByVal intTargetEdge As ShapeSides)
        MyBase.ConnectElement(strConnectorStyle, strConnectorText, _
                       objSourceElement, intSourceEdge, 1, 1, _
                       objTargetElement, intTargetEdge, 1, 1)
    End Sub

    ''' <summary>
    ''' Passes the full connection description, including each end's edge, pin number and pin count,
    ''' to the base class unchanged. It exists here so OutputTo can reach it on another instance of
    ''' this class.
    ''' </summary>
    Protected Overloads Sub ConnectElement(ByVal strConnectorStyle As String, ByVal strConnectorText As String, _
                                           ByVal objSourceElement As VariableConnectionPointsElementBase, _
                                           ByVal intSourceEdge As ShapeSides, ByVal intSourcePinPoint As Integer, ByVal intSourceNumberofPinPoints As Integer, _
                                           ByVal objTargetElement As VariableConnectionPointsElementBase, _
                                           ByVal intTargetEdge As ShapeSides, ByVal intTargetPinPoint As Integer, ByVal intTargetNumberofPinPoints As Integer)
        MyBase.ConnectElement(strConnectorStyle, strConnectorText, _
                              objSourceElement, intSourceEdge, intSourcePinPoint, intSourceNumberofPinPoints, _
                              objTargetElement, intTargetEdge, intTargetPinPoint, intTargetNumberofPinPoints)
    End Sub
#End Region

#Region " FUNCTIONS "

    ''' <summary>
    ''' Collects every relationship on this map page whose target ID equals this element's UniqueID,
    ''' ignoring case, and wraps each one as an input ConnectedElement. An empty page gives an empty
    ''' Collection, not Nothing.
    ''' </summary>
    Public Function InputElements() As Collection
        Dim objConnections As Relationships
        Dim lngCount As Integer

        InputElements = New Collection

        objConnections = MapPage.Relationships
        ' Relationships is indexed from 1 here, so the loop runs from 1 to Count inclusive.
        For lngCount = 1 To objConnections.Count
            Dim objRelationship As Relationship = objConnections(lngCount)
            If String.Compare(objRelationship.TargetConnectedElement.ElementID, UniqueID, True) = 0 Then
                InputElements.Add(New ConnectedElement(objRelationship,
                                                       ConnectedElement.enumConnectionType.trInput,
                                                       MapPage))
            End If
        Next
    End Function

    ''' <summary>
    ''' Same scan as InputElements, but it matches on the source ID and marks each result as an
    ''' output.
    ''' </summary>
    Public Function OutputElements() As Collection
        Dim objConnections As Relationships
        Dim lngCount As Integer

        OutputElements = New Collection

        objConnections = MapPage.Relationships
        For lngCount = 1 To objConnections.Count
            Dim objRelationship As Relationship = objConnections(lngCount)
            If String.Compare(objRelationship.SourceConnectedElement.ElementID, UniqueID, True) = 0 Then
                OutputElements.Add(New ConnectedElement(objRelationship,
                                                        ConnectedElement.enumConnectionType.trOutput,
                                                        MapPage))
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the same set as OutputElements whatever blnIncludeOtherPages is, so only
    ''' relationships on this element's own page are included.
    ''' </summary>
    Public Overrides ReadOnly Property OutputsAll(Optional ByVal blnIncludeOtherPages As Boolean = False) As Collection
        Get
            OutputsAll = OutputElements()
        End Get
    End Property

    ''' <summary>
    ''' Copies this placeholder onto a generated map page, then recreates its connections to
    ''' elements that already have counterparts there. Connected elements must be output to the
    ''' generated page before this runs. If a counterpart cannot be found, its connection is skipped
    ''' with no error.
    ''' </summary>
    Friend Overloads Sub OutputTo(ByVal objGeneratedMapPage As MapPage)
        Dim objNewUnknownShapePlaceholder As UnknownShapePlaceholder
        Dim colConnectedElements As Collection
        Dim objOutputElement As VariableConnectionPointsElementBase

        'Create new UnknownShapePlaceholder and map its Generated ID
        With objGeneratedMapPage.NextDropPosition
            ' The copy is dropped at the generated page's next drop position and keeps this
            ' element's Name.
            objNewUnknownShapePlaceholder = objGeneratedMapPage.CreateUnknownShapePlaceholder(Name, .X, .Y)
        End With
        ' The base OutputTo overload is applied to the new instance before the connection-point
        ' counts are set.
        OutputTo(objNewUnknownShapePlaceholder)

        ' Each side gets at least one connection point. For example, a source count of 0 becomes
        ' 1, while a count of 4 stays 4.
        objNewUnknownShapePlaceholder.TopConnectionPoints = Math.Max(1, TopConnectionPoints)
        objNewUnknownShapePlaceholder.BottomConnectionPoints = Math.Max(1, BottomConnectionPoints)
        objNewUnknownShapePlaceholder.LeftConnectionPoints = Math.Max(1, LeftConnectionPoints)
        objNewUnknownShapePlaceholder.RightConnectionPoints = Math.Max(1, RightConnectionPoints)

        'Get all input connected elements and connections
        colConnectedElements = InputElements()
        For Each inputElement As ConnectedElement In colConnectedElements
            'Get the target element that has been output to the generated map page 
            objOutputElement = Nothing
            Try
                ' The counterpart is found by shape type in the matching collection of the
                ' generated page, using the connected element's GeneratedUniqueID. Shape types
                ' other than the three listed leave objOutputElement as Nothing.
                Select Case inputElement.TargetShapeType
                    Case c_strActivityTagName
                        objOutputElement = DirectCast(objGeneratedMapPage.Activities(inputElement.TargetElement.GeneratedUniqueID), VariableConnectionPointsElementBase)
                    Case c_strDeliverableTagName
                        objOutputElement = DirectCast(objGeneratedMapPage.Deliverables(inputElement.TargetElement.GeneratedUniqueID), VariableConnectionPointsElementBase)
                    Case c_strUnknownShapePlaceholderTagName
                        objOutputElement = DirectCast(objGeneratedMapPage.UnknownShapePlaceholders(inputElement.TargetElement.GeneratedUniqueID), VariableConnectionPointsElementBase)
                End Select
            Catch eArgument As ArgumentException
            End Try

            'if the target element is output to the generated map page, copy the connection. 
            If Not objOutputElement Is Nothing Then
                ' Fetches the original relationship from the connected element to this one, so its
                ' style, text, sides and pins can be reused.
                Dim objConnection = Me.MapPage.Relationships.GetItemBySourceTarget(inputElement.TargetUniqueID, Me.UniqueID)
                If objConnection Is Nothing Then
                    'If connection does not already exist create a placeholder for the connection
                    objNewUnknownShapePlaceholder.ConnectElement("Dynamic Connector", String.Empty, objOutputElement, ShapeSides.ssRight, objNewUnknownShapePlaceholder, inputElement.SourceSide)
                Else
                    With objConnection
                        ' The relationship's Name becomes the connector text, and each end keeps
                        ' its original side, pin number and pin count.
                        objNewUnknownShapePlaceholder.ConnectElement(.Style, .Name,
                                                                     objOutputElement, .SourceConnectedElement.Side, .SourceConnectedElement.PinPoint, .SourceConnectedElement.NumberOfPinPoints,
                                                                     objNewUnknownShapePlaceholder, .TargetConnectedElement.Side, .TargetConnectedElement.PinPoint, .TargetConnectedElement.NumberOfPinPoints)
                    End With
                End If
            End If
        Next

        'Get all output connected elements and connections
        colConnectedElements = OutputElements()
        For Each outputElement As ConnectedElement In colConnectedElements
            'Get the target element that has been output to the generated map page 
            objOutputElement = Nothing
            Try
                Select Case outputElement.TargetShapeType
                    Case c_strActivityTagName
                        objOutputElement = DirectCast(objGeneratedMapPage.Activities(outputElement.TargetElement.GeneratedUniqueID), VariableConnectionPointsElementBase)
                    Case c_strDeliverableTagName
                        objOutputElement = DirectCast(objGeneratedMapPage.Deliverables(outputElement.TargetElement.GeneratedUniqueID), VariableConnectionPointsElementBase)
                    Case c_strUnknownShapePlaceholderTagName
                        objOutputElement = DirectCast(objGeneratedMapPage.UnknownShapePlaceholders(outputElement.TargetElement.GeneratedUniqueID), VariableConnectionPointsElementBase)
                End Select
            Catch eArgument As ArgumentException
            End Try

            'if the target element is output to the generated map page, copy the connection. 
            If Not objOutputElement Is Nothing Then
                ' For outputs the lookup direction is reversed: this element is the source and the
                ' connected element is the target.
                Dim objConnection = Me.MapPage.Relationships.GetItemBySourceTarget(Me.UniqueID, outputElement.TargetUniqueID)
                If objConnection Is Nothing Then
                    'If connection does not already exist create a placeholder for the connection
                    objNewUnknownShapePlaceholder.ConnectElement("Dynamic Connector", String.Empty, objNewUnknownShapePlaceholder, outputElement.SourceSide, objOutputElement, ShapeSides.ssLeft)
                Else
                    With objConnection
                        objNewUnknownShapePlaceholder.ConnectElement(.Style, .Name,
                                                                     objNewUnknownShapePlaceholder, .SourceConnectedElement.Side, .SourceConnectedElement.PinPoint, .SourceConnectedElement.NumberOfPinPoints,
                                                                     objOutputElement, .TargetConnectedElement.Side, .TargetConnectedElement.PinPoint, .TargetConnectedElement.NumberOfPinPoints)
                    End With
                End If
            End If
        Next
    End Sub
#End Region

#Region " PROPERTIES "
    '*******************************************************************************
    'Purpose:       Get the Unknown Shape UniqueID that is compatible with SolutionXML
    '*******************************************************************************
    Friend Overrides ReadOnly Property SolutionXMLReferenceID() As String
        Get
            ' Wraps the HTML-encoded UniqueID in an UnknownShapePlaceholderID tag.
            ' SolutionXMLReferenceID2 returns the identical string.
            SolutionXMLReferenceID = "<UnknownShapePlaceholderID>" & HTMLEncodeString(UniqueID) & "</UnknownShapePlaceholderID>"
        End Get
    End Property

    ''' <summary>
    ''' Returns exactly the same reference string as SolutionXMLReferenceID.
    ''' </summary>
    Friend Overrides ReadOnly Property SolutionXMLReferenceID2() As String
        Get
            SolutionXMLReferenceID2 = "<UnknownShapePlaceholderID>" & HTMLEncodeString(UniqueID) & "</UnknownShapePlaceholderID>"
        End Get
    End Property

    '*******************************************************************************
    'Purpose:      Returns the SolutionXml string that describes the element
    'Inputs:       intSolutionXMLSaveType:
    '              MapFile - The full string is returned that will be used to save the map back into the map file
    '              MatchingReference - a matching reference is added so the map can be compared with another
    '              Run - The least amount of information will be returned.  Used in creating the runtime solution
    '*******************************************************************************
    Friend Overrides Default ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As enumSolutionXMLSaveType) As String
        Get
            ' Builds the element's XML in a fixed tag order. Each value element carries an MR
            ' attribute, which is MatchingReference when it is set. Otherwise MR is the
            ' HTML-encoded map path, then "#", then UniqueID. Because the property is Default,
            ' indexing the object with a save type returns this string.
            Dim strReturnString As New StringBuilder
            Dim strHyperlinks As New StringBuilder

            'Return the top/opening tag with all attributes
            If MatchingReference IsNot Nothing Then
                ' The opening tag's unique-ID attribute uses the same MatchingReference-or-path
                ' rule as the MR attributes.
                strReturnString.Append(GetXMLElementOpenWithAttributes(c_strUnknownShapePlaceholderTagName, c_strUniqueIDTagName, MatchingReference))
            Else
                strReturnString.Append(GetXMLElementOpenWithAttributes(c_strUnknownShapePlaceholderTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            'GetSolutionXML for each property
            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strBottomConnectionPointsTagName, BottomConnectionPoints, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strBottomConnectionPointsTagName, BottomConnectionPoints, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strHeightTagName, Height, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strHeightTagName, Height, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            ' Hyperlink address, hyperlink sub-address and the Properties block are written only
            ' when the save type is trSingleFileCatalogue or any value ordered above it in the
            ' enum.
            If intSolutionXMLSaveType >= enumSolutionXMLSaveType.trSingleFileCatalogue Then
                If MatchingReference IsNot Nothing Then
                    strReturnString.Append(GetXMLElementWithAttributes(c_strHyperlinkAddressTagName, HyperlinkAddress, "MR", MatchingReference))
                Else
                    strReturnString.Append(GetXMLElementWithAttributes(c_strHyperlinkAddressTagName, HyperlinkAddress, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
                End If
            End If

            ' The Hyperlinks collection writes its own XML for every save type, between the
            ' address and sub-address elements.
            strReturnString.Append(Hyperlinks.SolutionXML(intSolutionXMLSaveType))

            If intSolutionXMLSaveType >= enumSolutionXMLSaveType.trSingleFileCatalogue Then
                If MatchingReference IsNot Nothing Then
                    strReturnString.Append(GetXMLElementWithAttributes(c_strHyperlinkSubAddressTagName, HyperlinkSubAddress, "MR", MatchingReference))
                Else
                    strReturnString.Append(GetXMLElementWithAttributes(c_strHyperlinkSubAddressTagName, HyperlinkSubAddress, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
                End If
            End If

            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strLeftConnectionPointsTagName, LeftConnectionPoints, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strLeftConnectionPointsTagName, LeftConnectionPoints, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strNameTagName, Name, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strNameTagName, Name, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strPageXTagName, PageX, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strPageXTagName, PageX, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strPageYTagName, PageY, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strPageYTagName, PageY, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If intSolutionXMLSaveType >= enumSolutionXMLSaveType.trSingleFileCatalogue Then
                'Properties GetSolutionXML string
                If MatchingReference IsNot Nothing Then
                    strReturnString.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, MatchingReference))
                Else
                    strReturnString.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
                End If

                ' Each property writes itself and receives the same MR value as the surrounding
                ' elements.
                For Each objCurrentProperty As [Property] In Properties
                    If MatchingReference IsNot Nothing Then
                        strReturnString.Append(objCurrentProperty.SolutionXML2(MatchingReference))
                    Else
                        strReturnString.Append(objCurrentProperty.SolutionXML2(HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
                    End If
                Next objCurrentProperty

                strReturnString.Append(GetXMLElementClose(c_strPropertiesTagName))
            End If

            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strRightConnectionPointsTagName, RightConnectionPoints, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strRightConnectionPointsTagName, RightConnectionPoints, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, SourceName, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, SourceName, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strStyleTagName, Style, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strStyleTagName, Style, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strTopConnectionPointsTagName, TopConnectionPoints, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strTopConnectionPointsTagName, TopConnectionPoints, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            ' VisioShapeID and UniqueID are written as plain elements without an MR attribute. The
            ' MatchingReference element is added only when a matching reference exists.
            strReturnString.Append(GetXMLElement(c_strVisioShapeID, VisioShapeID))
            strReturnString.Append(GetXMLElement(c_strUniqueIDTagName, UniqueID))
            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElement(c_strMatchingReference, MatchingReference))
            End If

            If MatchingReference IsNot Nothing Then
                strReturnString.Append(GetXMLElementWithAttributes(c_strWidthTagName, Width, "MR", MatchingReference))
            Else
                strReturnString.Append(GetXMLElementWithAttributes(c_strWidthTagName, Width, "MR", HTMLEncodeString(ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If

            ' Closes the element tag opened at the start, so every element written above sits
            ' inside it.
            strReturnString.Append(GetXMLElementClose(c_strUnknownShapePlaceholderTagName))

            Return strReturnString.ToString()
        End Get
    End Property
#End Region
End Class
