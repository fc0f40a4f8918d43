' Manages the connection points of process-map elements whose point count per side can change, and
' adds a planning-chart element type. VariableConnectionPointsElementBase tells Visio connection
' rows it manages from user-defined ones. It counts, lists, adds and removes managed rows per
' side, and glues connectors between free points of two elements. Its per-side count properties
' work on the shape's rows when there is a Source shape and on plain fields otherwise, for example
' for elements built from XML. ChartElement ties a shape to its planning-chart page and writes its
' identity, hyperlinks and name as XML.
Imports System.Globalization
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.Helper

Partial Public MustInherit Class VariableConnectionPointsElementBase
    Inherits ElementBase


    'E2E-Properties 
    Private mbolE2ETraversed As Boolean = False
    ''' <summary>
    ''' Connection point counts of an element loaded from XML, which has no shape to count them
    ''' on.
    ''' </summary>
    Private mintTopConxPoints As Integer
    Private mintBottomConxPoints As Integer
    Private mintLeftConxPoints As Integer
    Private mintRightConxPoints As Integer

    ''' <summary>
    ''' Written to the D cell of every connection point row that Renvarex manages.
    ''' </summary>
    Private Const c_mstrRenvarexConXPointDFormula As String = "=""RenvarexConXPoint"""

    ''' <summary>
    ''' Spreads the connection points of one side, or of all sides, along the shape. An element
    ''' with no layout of its own leaves its points where they are.
    ''' </summary>
    Protected Overridable Sub AutoFitConnections(ByVal lngSide As ProcessNavigatorConstants.ShapeSides)
    End Sub

    ''' <summary>
    ''' The side of the shape that connection point row lngIndex lies on. An element with no
    ''' geometry of its own cannot tell.
    ''' </summary>
    Public Overridable Function GetShapeSide(ByVal lngIndex As Integer) As ProcessNavigatorConstants.ShapeSides
        ' Because this base version never reports a real side, ConnectionPoints for any specific
        ' side returns Nothing here and ConnectionPointCount only counts anything when asked for
        ' ssAll; subclasses must override this for per-side work to function.
        Return ProcessNavigatorConstants.ShapeSides.ssUnknown
    End Function

    'Constructors
    Friend Sub New(ByVal shpArg As Visio.Shape, ByVal objContainingMapPage As MapPage)
        MyBase.New(shpArg, objContainingMapPage)

    End Sub

    ''' <summary>
    ''' Each count tag and the name tags are optional: a missing tag leaves the inherited or default
    ''' value, while a present count tag whose decoded text is not numeric makes CInt throw.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeObject As XmlNode, ByVal objContainingMapPage As MapPage)
        MyBase.New(xmlnodeObject, objContainingMapPage)

        Dim objVariableConnectionPointsElementBaseNode As XmlNode
        Dim xmlns As XmlNamespaceManager


        With ParentMap.VisioFileInterface
            ' Binding the prefix "visio" to the node's own namespace URI lets the paths built by
            ' UseVisioXMLNamespace match child elements in whatever namespace the document uses.
            xmlns = New XmlNamespaceManager(xmlnodeObject.OwnerDocument.NameTable)
            xmlns.AddNamespace("visio", xmlnodeObject.NamespaceURI)

            objVariableConnectionPointsElementBaseNode = xmlnodeObject.SelectSingleNode(
                                                        UseVisioXMLNamespace(c_strTopConnectionPointsTagName),
                                                        xmlns)

            If objVariableConnectionPointsElementBaseNode IsNot Nothing Then
                ' The count setters store into the private fields only when Source is Nothing; if
                ' a shape is attached, this assignment adds or removes rows on it.
                TopConnectionPoints = CInt(.XmlDecodeString(objVariableConnectionPointsElementBaseNode.InnerText))
            End If

            objVariableConnectionPointsElementBaseNode = xmlnodeObject.SelectSingleNode(
                                            UseVisioXMLNamespace(c_strBottomConnectionPointsTagName),
                                            xmlns)
            If objVariableConnectionPointsElementBaseNode IsNot Nothing Then
                BottomConnectionPoints = CInt(.XmlDecodeString(objVariableConnectionPointsElementBaseNode.InnerText))

            End If

            objVariableConnectionPointsElementBaseNode = xmlnodeObject.SelectSingleNode(
                                                        UseVisioXMLNamespace(c_strLeftConnectionPointsTagName),
                                                        xmlns)

            If objVariableConnectionPointsElementBaseNode IsNot Nothing Then
                LeftConnectionPoints = CInt(.XmlDecodeString(objVariableConnectionPointsElementBaseNode.InnerText))
            End If

            objVariableConnectionPointsElementBaseNode = xmlnodeObject.SelectSingleNode(
                                            UseVisioXMLNamespace(c_strRightConnectionPointsTagName),
                                            xmlns)
            If objVariableConnectionPointsElementBaseNode IsNot Nothing Then
                RightConnectionPoints = CInt(.XmlDecodeString(objVariableConnectionPointsElementBaseNode.InnerText))
            End If

            objVariableConnectionPointsElementBaseNode = xmlnodeObject.SelectSingleNode(
                                            UseVisioXMLNamespace(c_strNameTagName),
                                            xmlns)

            If objVariableConnectionPointsElementBaseNode IsNot Nothing Then
                Name = .XmlDecodeString(objVariableConnectionPointsElementBaseNode.InnerText)
            End If

            objVariableConnectionPointsElementBaseNode = xmlnodeObject.SelectSingleNode(
                                            UseVisioXMLNamespace(c_strSourceNameTagName),
                                            xmlns)
            If objVariableConnectionPointsElementBaseNode IsNot Nothing Then
                ' SourceName takes the raw inner text without XmlDecodeString, unlike Name above.
                SourceName = objVariableConnectionPointsElementBaseNode.InnerText
            End If
        End With
    End Sub

    Friend Sub New(ByVal objContainingMapPage As MapPage)
        MyBase.New(objContainingMapPage)

    End Sub

    Friend Sub New(ByVal shpArg As Visio.Shape, ByVal objParentmap As Map)
        MyBase.New(shpArg, objParentmap)

    End Sub

    ''' <summary>
    ''' Scans every connection point row and skips rows IsUserConnectionPoint reports as
    ''' user-defined, so only managed points are counted; with a specific side the match depends on
    ''' the subclass's GetShapeSide.
    ''' </summary>
    Public Function ConnectionPointCount(Optional ByVal lngSide As ProcessNavigatorConstants.ShapeSides = ProcessNavigatorConstants.ShapeSides.ssAll) As Integer
        'Returns the # of connection points on the given
        'side of the shape, or all the connection points in
        'the shape.  Shape connection point cells are the
        'same as connection point cells for connectors.
        Dim intOutput As Integer
        Dim lngIndex As Integer

        intOutput = 0
        For lngIndex = 0 To Source.RowCount(Visio.VisSectionIndices.visSectionConnectionPts)
            ' IsUserConnectionPoint can write to the shape: a row it judges managed gets the
            ' marker formula in its D cell, so simply counting may change the shape.
            If Not IsUserConnectionPoint(lngIndex) Then
                If (lngSide = ProcessNavigatorConstants.ShapeSides.ssAll) Or (GetShapeSide(lngIndex) = lngSide) Then
                    intOutput += 1
                End If
            End If
        Next

        Return intOutput

    End Function

    ''' <summary>
    ''' Returns False and changes nothing when more points on the side are already in use than
    ''' lngNumberOfConnections allows; otherwise it adds or deletes managed rows to reach the
    ''' requested count, re-lays the side out and returns True.
    ''' </summary>
    Public Overridable Function UpdateConnectionPoints(ByVal lngSide As ProcessNavigatorConstants.ShapeSides,
                                                            ByVal lngNumberOfConnections As Integer) As Boolean

        ' The current culture's decimal separator is put into the default formulas below, so the
        ' same position becomes "=Width*0.5" or "=Width*0,5" depending on the culture.
        Dim enUSCultureInfo As CultureInfo = CultureInfo.CurrentCulture
        Dim objNumberFormat As NumberFormatInfo = enUSCultureInfo.NumberFormat
        Dim strXFormula As String = Nothing
        Dim strYFormula As String = Nothing
        Dim lngConnectionCount As Integer
        Dim lngOriginalConnectionPoints() As Integer
        Dim lngUsedConnectionPoints As Integer
        Dim lngIndex As Integer
        Dim bolFound As Boolean


        ' lngOriginalConnectionPoints holds row indices in ascending order, as built by
        ' ConnectionPoints; it is Nothing when the side has no managed points, which is why the
        ' used-count loop is guarded by lngConnectionCount > 0.
        lngConnectionCount = ConnectionPointCount(lngSide)
        lngOriginalConnectionPoints = ConnectionPoints(lngSide)
        lngUsedConnectionPoints = 0
        If lngConnectionCount > 0 Then
            For lngIndex = LBound(lngOriginalConnectionPoints) To UBound(lngOriginalConnectionPoints)
                If IsConnectionUsed(lngOriginalConnectionPoints(lngIndex)) Then
                    lngUsedConnectionPoints += 1
                End If
            Next lngIndex
        End If

        ' Example: three points on top with two connectors attached and a request for 1 gives 2 >
        ' 1, so the call fails without touching the shape.
        If lngUsedConnectionPoints > lngNumberOfConnections Then
            Return False
        End If

        If lngNumberOfConnections < lngConnectionCount Then
            'Decrease the total number of connections by deleting
            'connection points starting with the highest numbered connection
            'point going down.  Only remove connection points if no connector
            'is attached.
            If lngNumberOfConnections > 0 Then
                ' Deleting from the highest row index downward keeps the indices still waiting in
                ' the array valid, because removing a row only renumbers the rows after it.
                ' Example: rows 2, 5, 7 with row 7 used and a request for 1: row 7 is kept, row 5
                ' is removed (count 2), row 2 is removed (count 1) and the loop stops.
                lngIndex = UBound(lngOriginalConnectionPoints)
                Do Until lngIndex < LBound(lngOriginalConnectionPoints) Or bolFound
                    If Not IsConnectionUsed(lngOriginalConnectionPoints(lngIndex)) Then
                        RemoveConnectionPoint(lngOriginalConnectionPoints(lngIndex))
                        lngConnectionCount -= 1
                    End If
                    If lngConnectionCount = lngNumberOfConnections Then
                        bolFound = True
                    End If
                    lngIndex -= 1
                Loop
            End If
        ElseIf lngNumberOfConnections = lngConnectionCount Then

        ElseIf lngNumberOfConnections > lngConnectionCount Then
            'Increase the total number of connections by creating
            'connection points.
            If lngConnectionCount > 0 Then
                ' New points start as copies of an existing point's formulas on that side;
                ' AutoFitConnections then spreads them out.
                GetConnectionPointFormula(lngSide, strXFormula, strYFormula)
            Else
                ' With no managed point on the side yet, the new points start at the middle of
                ' that side; Visio's shape-local Y runs upward, so top is Height*1 and bottom is
                ' Height*0.
                Select Case lngSide
                    Case ProcessNavigatorConstants.ShapeSides.sstop
                        strXFormula = "=Width*0" & objNumberFormat.NumberDecimalSeparator & "5"
                        strYFormula = "=Height*1"

                    Case ProcessNavigatorConstants.ShapeSides.ssRight
                        strXFormula = "=Width*1"
                        strYFormula = "=Height*0" & objNumberFormat.NumberDecimalSeparator & "5"

                    Case ProcessNavigatorConstants.ShapeSides.ssBottom
                        strXFormula = "=Width*0" & objNumberFormat.NumberDecimalSeparator & "5"
                        strYFormula = "=Height*0"

                    Case ProcessNavigatorConstants.ShapeSides.ssLeft
                        strXFormula = "=Width*0"
                        strYFormula = "=Height*0" & objNumberFormat.NumberDecimalSeparator & "5"

                End Select
            End If

            ' Example: a side with 2 points and a request for 5 adds 3 rows, all with the same
            ' starting formulas.
            For lngIndex = 1 To (lngNumberOfConnections - lngConnectionCount)
                AddConnectionPoint(strXFormula, strYFormula)
            Next lngIndex
        End If

        ' Runs after every successful path, including when the count already matched, so a side
        ' can be re-laid out by setting its current count again.
        AutoFitConnections(lngSide)

        Return True

    End Function

    ''' <summary>
    ''' Counts managed points on a side that have a connector glued, using the same row list and
    ''' connection test as UpdateConnectionPoints; a side with no managed points gives 0.
    ''' </summary>
    Public Function UsedConnectionPointCount(Optional ByVal lngSide As ProcessNavigatorConstants.ShapeSides = ProcessNavigatorConstants.ShapeSides.ssAll) As Integer
        'Get # of used connection points by connectors
        Dim intOutput As Integer
        Dim lngConnectionPoints() As Integer
        Dim lngIndex As Integer

        intOutput = 0
        lngConnectionPoints = ConnectionPoints(lngSide)
        If lngConnectionPoints Is Nothing Then Return intOutput
        For lngIndex = LBound(lngConnectionPoints) To UBound(lngConnectionPoints)
            If IsConnectionUsed(lngConnectionPoints(lngIndex)) Then
                intOutput += 1
            End If
        Next

        Return intOutput

    End Function

    ''' <summary>
    ''' Copies a side's count only when it is greater than 1, so a side with 0 or 1 points leaves
    ''' the target's count for that side unchanged.
    ''' </summary>
    Friend Overloads Sub OutputTo(ByVal objElement As VariableConnectionPointsElementBase)
        'OutputTo copies the given properties to the target
        'element.
        MyBase.OutputTo(CType(objElement, ElementBase))

        'Connection points
        If TopConnectionPoints > 1 Then
            objElement.TopConnectionPoints = TopConnectionPoints
        End If

        If BottomConnectionPoints > 1 Then
            objElement.BottomConnectionPoints = BottomConnectionPoints
        End If

        If LeftConnectionPoints > 1 Then
            objElement.LeftConnectionPoints = LeftConnectionPoints
        End If

        If RightConnectionPoints > 1 Then
            objElement.RightConnectionPoints = RightConnectionPoints
        End If

    End Sub


    ''' <summary>
    ''' Reads and writes the top count from the shape when one is attached, or from the field filled
    ''' by the XML constructor when Source is Nothing; the other three sides follow the same
    ''' pattern.
    ''' </summary>
    Public Property TopConnectionPoints() As Integer
        Get
            If Source Is Nothing Then
                Return mintTopConxPoints
            Else
                Return ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.sstop)
            End If
        End Get
        Set(ByVal value As Integer)
            If Source Is Nothing Then
                mintTopConxPoints = value
            Else
                ' The Boolean result of UpdateConnectionPoints is ignored, so a request below the
                ' number of used points leaves the shape unchanged without any error.
                UpdateConnectionPoints(ProcessNavigatorConstants.ShapeSides.sstop, value)
            End If
        End Set
    End Property


    Public Property BottomConnectionPoints() As Integer
        Get
            If Source Is Nothing Then
                Return mintBottomConxPoints
            Else
                Return ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssBottom)
            End If
        End Get
        Set(ByVal value As Integer)
            If Source Is Nothing Then
                mintBottomConxPoints = value
            Else
                UpdateConnectionPoints(ProcessNavigatorConstants.ShapeSides.ssBottom, value)
            End If
        End Set
    End Property

    Public Property LeftConnectionPoints() As Integer
        Get
            If Source Is Nothing Then
                Return mintLeftConxPoints
            Else
                Return ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssLeft)
            End If
        End Get
        Set(ByVal value As Integer)

            If Source Is Nothing Then
                mintLeftConxPoints = value
            Else
                UpdateConnectionPoints(ProcessNavigatorConstants.ShapeSides.ssLeft, value)
            End If
        End Set
    End Property

    Public Property RightConnectionPoints() As Integer
        Get
            If Source Is Nothing Then
                Return mintRightConxPoints
            Else
                Return ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssRight)
            End If
        End Get
        Set(ByVal value As Integer)
            If Source Is Nothing Then
                mintRightConxPoints = value
            Else
                UpdateConnectionPoints(ProcessNavigatorConstants.ShapeSides.ssRight, value)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Drops a connector off the visible page at (-10, -10) and glues its ends to the first free
    ''' managed point on each element's given edge; the pin point arguments are replaced by that
    ''' choice, and because they are ByVal, the caller never sees the chosen values.
    ''' </summary>
    Protected Sub ConnectElement(ByVal strConnectorStyle As String,
                                    ByVal strConnectorText As String,
                                    ByVal objSourceElement As VariableConnectionPointsElementBase,
                                    ByVal intSourceEdge As ProcessNavigatorConstants.ShapeSides,
                                    ByVal intSourcePinPoint As Integer,
                                    ByVal intSourceNumberOfPinPoints As Integer,
                                    ByVal objTargetElement As VariableConnectionPointsElementBase,
                                    ByVal intTargetEdge As ProcessNavigatorConstants.ShapeSides,
                                    ByVal intTargetPinPoint As Integer,
                                    ByVal intTargetNumberOfPinPoints As Integer)

        Dim objConnector As Visio.Shape = Nothing
        Dim lngConnectionPoints() As Integer
        Dim lngConxPointToUse As Integer
        Dim lngPoint As Integer
        Dim objSourceCell As Visio.Cell
        Dim objTargetCell As Visio.Cell

        If strConnectorStyle <> String.Empty Then
            objConnector = VisioSupport.DropShape(MapPage.Source,
                                                    ProcessNavigatorSupport.StencilFileName,
                                                    strConnectorStyle,
                                                    -10.0F,
                                                    -10.0F)
        End If

        ' A style name that is empty, or that does not produce a shape, falls back to the "Dynamic
        ' Connector" master from the same stencil.
        If objConnector Is Nothing Then
            objConnector = VisioSupport.DropShape(MapPage.Source,
                                                    ProcessNavigatorSupport.StencilFileName,
                                                    "Dynamic Connector",
                                                    -10.0F,
                                                    -10.0F)
        End If

        If objConnector IsNot Nothing Then

            If strConnectorText <> "" Then
                objConnector.Text = strConnectorText
            End If

            lngConnectionPoints = objSourceElement.ConnectionPoints(intSourceEdge)
            ' Defaults to the first point, so when every point on the edge is in use the connector
            ' still goes to the first one. Example: points at rows 4, 6, 9 with row 4 used picks
            ' position 2, which is row 6.
            lngConxPointToUse = 1
            For lngPoint = 0 To lngConnectionPoints.GetUpperBound(0)
                If Not objSourceElement.IsConnectionUsed(lngConnectionPoints(lngPoint)) Then
                    lngConxPointToUse = lngPoint + 1
                    Exit For
                End If
            Next lngPoint

            intSourcePinPoint = lngConxPointToUse
            lngPoint = lngConnectionPoints(intSourcePinPoint - 1)
            ' The glue target is the connection point's X cell; gluing a connector end to it binds
            ' the end to that connection point row.
            objSourceCell = objSourceElement.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts,
                                                                lngPoint,
                                                                Visio.VisCellIndices.visX)


            lngConnectionPoints = objTargetElement.ConnectionPoints(intTargetEdge)
            lngConxPointToUse = 1
            For lngPoint = 0 To lngConnectionPoints.GetUpperBound(0)
                If Not objTargetElement.IsConnectionUsed(lngConnectionPoints(lngPoint)) Then
                    lngConxPointToUse = lngPoint + 1
                    Exit For
                End If
            Next lngPoint

            intTargetPinPoint = lngConxPointToUse
            lngPoint = lngConnectionPoints(intTargetPinPoint - 1)
            objTargetCell = objTargetElement.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts,
                                                                lngPoint,
                                                                Visio.VisCellIndices.visX)

            'Glue 1D shape begin and end to best x-location cells
            'on both linked items.
            objConnector.Cells("BeginX").GlueTo(objSourceCell)
            ' BeginX goes to the source and EndX to the target, which sets the connector's
            ' direction from source to target.
            objConnector.Cells("EndX").GlueTo(objTargetCell)

        End If

        ' Clears any selection in the active window; this runs even when no connector could be
        ' dropped.
        CType(CType(Source.Application, Visio.IVApplication).ActiveWindow, Visio.IVWindow).DeselectAll()

    End Sub

    ''' <summary>
    ''' Returns the managed rows whose side matches lngSide in ascending row order, growing the
    ''' array one slot per match; it returns Nothing, not an empty array, when no row matches.
    ''' </summary>
    Friend Function ConnectionPoints(ByVal lngSide As ProcessNavigatorConstants.ShapeSides) As Integer()
        'Returns Integer() of connection points on one side of
        'the shape and in variable connection point order.
        Dim lngIndex As Integer
        Dim bolFirst As Boolean
        Dim lngOutput() As Integer = Nothing

        For lngIndex = 0 To Source.RowCount(Visio.VisSectionIndices.visSectionConnectionPts)
            If Not IsUserConnectionPoint(lngIndex) Then
                If GetShapeSide(lngIndex) = lngSide Then
                    If Not bolFirst Then
                        ReDim lngOutput(0)
                        bolFirst = True
                    Else
                        ReDim Preserve lngOutput((UBound(lngOutput) + 1))
                    End If
                    lngOutput(UBound(lngOutput)) = lngIndex
                End If
            End If
        Next lngIndex

        Return lngOutput

    End Function

    ''' <summary>
    ''' A connector glued to connection point row n shows up as a Connect whose ToPart is 100 + n,
    ''' for example 103 for row 3; both Connects and FromConnects are searched, and only entries
    ''' whose ToSheet name equals this shape's name count.
    ''' </summary>
    Private Function IsConnectionUsed(ByVal lngIndex As Integer) As Boolean
        'Checks if shape has connector attached to a
        'specific connection point
        Dim bolOutput As Boolean
        Dim objFromConnection As Visio.Connect
        Dim lngIndex2 As Integer
        Dim bolFound As Boolean

        bolOutput = False

        lngIndex2 = 1
        If Source.Connects.Count <> 0 Then
            ' The search stops at the first match, and FromConnects is skipped entirely once a
            ' match was found in Connects.
            Do While (lngIndex2 <= Source.Connects.Count) And bolFound = False
                objFromConnection = Source.Connects.Item(lngIndex2)
                If objFromConnection.ToSheet.Name = Source.Name _
                                    Then
                    If objFromConnection.ToPart - 100 = lngIndex Then
                        bolFound = True
                    End If
                End If
                lngIndex2 += 1
            Loop
        End If

        lngIndex2 = 1
        If Source.FromConnects.Count <> 0 Then
            Do While (lngIndex2 <= Source.FromConnects.Count) And bolFound = False
                objFromConnection = Source.FromConnects.Item(lngIndex2)
                If objFromConnection.ToSheet.Name = Source.Name _
                                Then
                    If objFromConnection.ToPart - 100 = lngIndex Then
                        bolFound = True
                    End If
                End If
                lngIndex2 += 1
            Loop
        End If


        bolOutput = bolFound

        Return bolOutput

    End Function

    ''' <summary>
    ''' Treats a row as managed when its D cell holds the marker, when it sits exactly at the middle
    ''' of a side, or when both its X and Y formulas use IF(PROP.DECISION; everything else,
    ''' including a row that does not exist, counts as user-defined.
    ''' </summary>
    Private Function IsUserConnectionPoint(ByVal intIndex As Integer) As Boolean
        'Checks if the connection point is user-defined or not
        'If user-defined, then returns True.  Otherwise returns
        'False.

        Dim sngX As Single
        Dim sngY As Single
        Dim sngWidth As Single
        Dim sngHeight As Single
        Dim sngWCenter As Single
        Dim sngHCenter As Single
        Dim strXFormula, strYFormula As String
        Dim bolOutput As Boolean

        bolOutput = True

        If Source.RowExists(Visio.VisSectionIndices.visSectionConnectionPts, intIndex, 0) Then
            'Get the user defines state
            Dim userState As String = Source.CellsSRC(CShort(Visio.VisSectionIndices.visSectionConnectionPts), CShort(intIndex), CShort(Visio.VisCellIndices.visCnnctD)).Formula
            ' CompareMethod.Text makes the marker search case-insensitive.
            If InStr(1, userState, c_mstrRenvarexConXPointDFormula, CompareMethod.Text) <> 0 Then
                'Renvarex connection points defaut to un-defined state.
                bolOutput = False
                Exit Function
            End If

            ' X and Y are read in internal units and compared for exact equality with the
            ' midpoints, so a point moved even slightly from the middle of a side is treated as
            ' user-defined. Example: width 2 and height 1 make (1, 0) and (0, 0.5) managed, while
            ' (0.5, 0) is not.
            sngX = CSng(Source.CellsSRC(CShort(Visio.VisSectionIndices.visSectionConnectionPts), CShort(intIndex), CShort(Visio.VisCellIndices.visX)).ResultIU)
            sngY = CSng(Source.CellsSRC(CShort(Visio.VisSectionIndices.visSectionConnectionPts), CShort(intIndex), CShort(Visio.VisCellIndices.visY)).ResultIU)
            sngWidth = CSng(Source.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast))
            sngHeight = CSng(Source.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast))
            sngWCenter = sngWidth / 2
            sngHCenter = sngHeight / 2

            If (sngX = sngWCenter And (sngY = 0 Or sngY = sngHeight)) _
                Or (sngY = sngHCenter And (sngX = 0 Or sngX = sngWidth)) Then
                bolOutput = False
            Else
                'Within a decision shape, connectors must go only
                'to the end-of-if connection points on the shape.
                'If the connection point is not at either end of the
                'decision, then it is a user-defined point.

                'Before assuming it is a user-defined point, guard against
                'the use of the most simple "if" formula by the user.

                strXFormula = UCase(Source.CellsSRC(CShort(Visio.VisSectionIndices.visSectionConnectionPts), CShort(intIndex), CShort(Visio.VisCellIndices.visX)).Formula)
                strYFormula = UCase(Source.CellsSRC(CShort(Visio.VisSectionIndices.visSectionConnectionPts), CShort(intIndex), CShort(Visio.VisCellIndices.visY)).Formula)
                ' Both formulas must contain the text; the UCase plus text compare makes the match
                ' independent of case.
                If InStr(1, strXFormula, "IF(PROP.DECISION", Microsoft.VisualBasic.CompareMethod.Text) <> 0 And InStr(1, strYFormula, "IF(PROP.DECISION", Microsoft.VisualBasic.CompareMethod.Text) <> 0 Then
                    bolOutput = False
                End If

            End If
            ' Writing the marker means later calls return at the marker test without recomputing
            ' geometry, and the row stays managed even if the shape is later resized so it is
            ' off-center.
            If bolOutput = False Then
                Dim cell As Visio.Cell = Source.CellsSRC(CShort(Visio.VisSectionIndices.visSectionConnectionPts), CShort(intIndex), CShort(Visio.VisCellIndices.visCnnctD))
                VisioSupport.SetFormula(cell, c_mstrRenvarexConXPointDFormula, False)
            End If
        End If

        Return bolOutput

    End Function

    Public Property E2ETraversed() As Boolean
        Get

            Return mbolE2ETraversed
        End Get
        Set(ByVal Value As Boolean)
            mbolE2ETraversed = Value

        End Set
    End Property

    ''' <summary>
    ''' Inserts the new row at the position given by the number of managed points, then writes X, Y
    ''' and the D marker so IsUserConnectionPoint recognizes the row as managed from then on.
    ''' </summary>
    Private Sub AddConnectionPoint(ByVal strXFormula As String,
                                    ByVal strYFormula As String)
        Dim lngConnectionCount As Integer
        Dim lngXRowIndex As Integer
        Dim objCell As Visio.Cell


        lngConnectionCount = ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssAll)
        ' AddRow returns the index of the row it actually created, which is used for the cell
        ' writes below.
        lngXRowIndex = Source.AddRow(Visio.VisSectionIndices.visSectionConnectionPts,
                                        CShort(lngConnectionCount),
                                        Visio.VisRowTags.visTagCnnctPt)

        objCell = Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts,
                                                CShort(lngXRowIndex),
                                                Visio.VisCellIndices.visX)
        VisioSupport.SetFormula(objCell, strXFormula, False)
        objCell = Nothing

        objCell = Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts,
                                    CShort(lngXRowIndex),
                                    Visio.VisCellIndices.visY)
        VisioSupport.SetFormula(objCell, strYFormula, False)

        objCell = Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts,
                                    CShort(lngXRowIndex),
                                    Visio.VisCellIndices.visCnnctD)
        VisioSupport.SetFormula(objCell, c_mstrRenvarexConXPointDFormula, False)

        objCell = Nothing


    End Sub

    ''' <summary>
    ''' Copies the formulas of a middle point on the side; CInt rounds halves to even, so 3 points
    ''' give index CInt(1.5) = 2 (the third), 4 give index 2 and 1 gives index CInt(0.5) = 0.
    ''' </summary>
    Private Sub GetConnectionPointFormula(ByVal lngSide As ProcessNavigatorConstants.ShapeSides,
                                            ByRef strXFormula As String,
                                            ByRef strYFormula As String)
        'Returns connection point X and Y formulas for the average
        'connection point index for the given side.
        Dim lngConnectionCount As Integer
        Dim lngConnectionPoints() As Integer

        lngConnectionCount = ConnectionPointCount(lngSide)
        lngConnectionPoints = ConnectionPoints(lngSide)

        ' Callers must ensure the side has at least one managed point, because lngConnectionPoints
        ' is Nothing otherwise.
        strXFormula = Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts,
                                        lngConnectionPoints(CInt(lngConnectionCount / 2)),
                                        Visio.VisCellIndices.visX).Formula
        strYFormula = Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts,
                                        lngConnectionPoints(CInt(lngConnectionCount / 2)),
                                        Visio.VisCellIndices.visY).Formula
    End Sub

    Private Sub RemoveConnectionPoint(ByVal lngIndex As Integer)
        ' Deleting a row shifts every later row index down by one, so callers holding several
        ' indices must delete from the highest index first.
        Source.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, lngIndex)

    End Sub

End Class

Partial Public Class ChartElement
    Inherits ShapeBase
    ''' <summary>
    ''' Both references are set once in the constructor; ParentPlanningChart is the one the page
    ''' reported at that time.
    ''' </summary>
    Private mobjContainingPlanningChartPage As PlanningChartPage
    Private mobjParentPlanningChart As PlanningChart
    Private Const c_strChartElementTagName As String = "ChartElement"

    Friend Sub New(ByVal shpArg As Visio.Shape, ByVal objContainingPlanningChartPage As PlanningChartPage, ByVal blnEnableUpgrade As Boolean)
        MyBase.New(shpArg, objContainingPlanningChartPage)

        mobjContainingPlanningChartPage = objContainingPlanningChartPage

        mobjParentPlanningChart = mobjContainingPlanningChartPage.ParentPlanningChart
    End Sub

    ''' <summary>
    ''' Joins the page's ID and this element's UniqueID with "!", so page "P1" and element "42" give
    ''' "P1!42".
    ''' </summary>
    Public Overrides ReadOnly Property GlobalUniqueID() As String
        Get
            Dim objStringBuilder As New System.Text.StringBuilder
            objStringBuilder.Append(Me.PlanningChartPage.GlobalUniqueID)
            objStringBuilder.Append("!")
            objStringBuilder.Append(Me.UniqueID)
            Return objStringBuilder.ToString()
        End Get
    End Property

    Public Property Row() As Integer
        Get
            ' Stored as a shape custom property named "Row", created on first access if missing,
            ' and read back as a whole number.
            Return VisioSupport.GetOrMakeCustomProperty(Source, "Row", True, False).ResultInt(Visio.VisUnitCodes.visNumber, 0)
        End Get
        Set(ByVal Value As Integer)
            ' Writes the value as a constant formula, so 3 becomes "=3".
            VisioSupport.GetOrMakeCustomProperty(Source, "Row", True, False).Formula = "=" & CStr(Value)
        End Set
    End Property

    Public ReadOnly Property PlanningChartPage() As PlanningChartPage
        Get
            Return mobjContainingPlanningChartPage
        End Get
    End Property

    Public ReadOnly Property ParentPlanningChart() As PlanningChart
        Get
            Return mobjParentPlanningChart
        End Get
    End Property

    ''' <summary>
    ''' Builds the XML by string concatenation in a fixed order: hyperlink address, hyperlinks,
    ''' hyperlink sub-address, name and unique ID. The two address elements appear only for save
    ''' types at or above trSingleFileCatalogue.
    ''' </summary>
    Default Friend ReadOnly Property SolutionXML(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get

            Dim strOutput As String
            Dim strNameArg As String

            strOutput = "<ChartElement>"

            If intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                strNameArg = HyperlinkAddress
                ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
                ' string, so both produce the self-closing element.
                If strNameArg = Nothing Then
                    strOutput = strOutput & vbCrLf & "<HyperlinkAddress/>"
                Else
                    strOutput = strOutput & vbCrLf & "<HyperlinkAddress>" & HTMLEncodeString(strNameArg) & "</HyperlinkAddress>"
                End If
                strNameArg = Nothing
            End If

            strOutput = strOutput & vbCrLf & Hyperlinks.SolutionXML(intSolutionXMLSaveType)

            If intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                strNameArg = HyperlinkSubAddress
                If strNameArg = Nothing Then
                    strOutput = strOutput & vbCrLf & "<HyperlinkSubAddress/>"
                Else
                    strOutput = strOutput & vbCrLf & "<HyperlinkSubAddress>" & HTMLEncodeString(strNameArg) & "</HyperlinkSubAddress>"
                End If
                strNameArg = Nothing
            End If

            strNameArg = Name
            If strNameArg = Nothing Then
                strOutput = strOutput & vbCrLf & "<Name/>"
            Else
                strOutput = strOutput & vbCrLf & "<Name>" & HTMLEncodeString(strNameArg) & "</Name>"
            End If
            strNameArg = Nothing

            strOutput = strOutput & vbCrLf & "<UniqueID>" & HTMLEncodeString(Me.UniqueID) & "</UniqueID>"

            strOutput = strOutput & vbCrLf & "</ChartElement>"

            Return strOutput

        End Get
    End Property

    ''' <summary>
    ''' Writes the same elements in the same order as SolutionXML, but through the shared
    ''' GetXMLElement helpers instead of hand-built tags.
    ''' </summary>
    Friend ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        'This function replaces the simplistic treatment of the XML export function
        Get

            Dim objStringBuilder As New System.Text.StringBuilder

            objStringBuilder.Append(GetXMLElementOpen(c_strChartElementTagName))

            If intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                objStringBuilder.Append(GetXMLElement(c_strHyperlinkAddressTagName,
                                                        HyperlinkAddress))
            End If

            objStringBuilder.Append(Me.Hyperlinks.SolutionXML(intSolutionXMLSaveType))

            If intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                objStringBuilder.Append(GetXMLElement(c_strHyperlinkSubAddressTagName,
                                                        HyperlinkSubAddress))
            End If

            objStringBuilder.Append(GetXMLElement(c_strNameTagName,
                                                    Name))

            objStringBuilder.Append(GetXMLElement(c_strUniqueIDTagName,
                                                    Me.UniqueID))

            objStringBuilder.Append(GetXMLElementClose(c_strChartElementTagName))

            Return objStringBuilder.ToString()

        End Get
    End Property

    Public Sub [Delete]()
        VisioSupport.DeleteShape(Source)
    End Sub

    ''' <summary>
    ''' Makes sure the ProcessOwner custom property exists, then sets its Format formula to
    ''' strFormatString and its Type to 1, which Visio treats as a fixed list whose choices come
    ''' from Format.
    ''' </summary>
    Public Sub SetProcessOwnerFields(ByVal strFormatString As String)
        Dim obj As Visio.Cell

        VisioSupport.GetOrMakeCustomProperty(Source, "ProcessOwner",
                                                True, False)

        obj = Source.Cells("Prop.ProcessOwner.Format")

        obj.Formula = strFormatString
        obj = Nothing

        obj = Source.Cells("Prop.ProcessOwner.Type")
        obj.Formula = "=1"
    End Sub

End Class
