' Wraps one Visio connector on a process map page as a relationship between two shapes. It records
' which shape and connection row each end is glued to, and resolves those shapes into connection
' descriptors. It derives a simulation probability from the connector's label and writes the
' relationship as solution XML. A relationship can be built from a bare unique ID, from a saved
' XML node or from a live Visio shape. Only the Visio-shape constructors read glue data;
' InitSecondaryProperties must run after that data and the page's activity, deliverable and
' placeholder collections exist.
Option Explicit On
Option Strict On
Imports Renvarex.DataAccess
Imports Renvarex.DataAccess.Diagram
Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Renvarex.ProcessNavigator.Common.VisioProcessDiagram
Imports System.Text
Imports Renvarex.ProcessNavigator.Common.Presentation
Public Class Relationship
    Inherits ElementBase
    ''' <summary>
    ''' Version strings that the upgrade steps write into the ShapeVersion property.
    ''' </summary>
    Private Const c_mstrRelationshipVersion2_3_1 As String = "2.3.1"
    Private Const c_mstrRelationshipVersion2_4_0 As String = "2.4.0"

    ''' <summary>
    ''' Descriptors for the two ends. They start empty or loaded from XML, and
    ''' InitSecondaryProperties replaces them once the glued shapes are resolved.
    ''' </summary>
    Private mobjSourceConnectedElement As RelationshipConnection
    Private mobjTargetConnectedElement As RelationshipConnection
    ''' <summary>
    ''' Connection rows on the glued shapes, taken from Visio's Connect.ToCell.Row. They stay 0
    ''' until CalculateConnectPoints finds a glued end.
    ''' </summary>
    Private mintSourceRow As Integer
    Private mintTargetRow As Integer
    ''' <summary>
    ''' Unique ID and shape type tag of each glued shape. SourceElement and TargetElement use them
    ''' as the lookup key and the collection selector.
    ''' </summary>
    Private mstrSourceUniqueID As String
    Private mstrTargetUniqueID As String
    Private mstrSourceShapeType As String
    Private mstrTargetShapeType As String
    ''' <summary>
    ''' -1 marks the probability as not yet derived from the label, so the getter parses Name only
    ''' on first use or after the setter stores -1 again.
    ''' </summary>
    Private mSimProbability As Double = -1

#Region " Constructor "
    ''' <summary>
    ''' Creates a relationship with no glue data: both ends get empty connection descriptors and a
    ''' fresh property set bound to this shape.
    ''' </summary>
    Friend Sub New(ByVal strUniqueID As String, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)
        MyBase.New(objContainingMapPage)

        Me.UniqueID = strUniqueID

        mobjSourceConnectedElement = New RelationshipConnection(Me.MapPage)
        mobjTargetConnectedElement = New RelationshipConnection(Me.MapPage)

        mobjProperties = New Properties(CType(Me, ShapeBase))

    End Sub

    ''' <summary>
    ''' Rebuilds a relationship from saved XML. The namespace manager binds the "visio" prefix to
    ''' the node's own namespace so that the prefixed child lookups match. A missing source or
    ''' target child leaves that descriptor as Nothing.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeRelationship As XmlNode, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)
        MyBase.New(xmlnodeRelationship, objContainingMapPage)

        Dim xmlnsmanager As New XmlNamespaceManager(xmlnodeRelationship.OwnerDocument.NameTable)
        xmlnsmanager.AddNamespace("visio", xmlnodeRelationship.NamespaceURI)

        Dim xmlnodeConnection As XmlNode
        xmlnodeConnection = xmlnodeRelationship.SelectSingleNode(UseVisioXMLNamespace(c_strSourceConnectedElementTagName), xmlnsmanager)
        If xmlnodeConnection IsNot Nothing Then
            mobjSourceConnectedElement = New RelationshipConnection(xmlnodeConnection, Me.MapPage)
        End If

        xmlnodeConnection = xmlnodeRelationship.SelectSingleNode(UseVisioXMLNamespace(c_strTargetConnectedElementTagName), xmlnsmanager)
        If xmlnodeConnection IsNot Nothing Then
            mobjTargetConnectedElement = New RelationshipConnection(xmlnodeConnection, Me.MapPage)
        End If

        ' Saved XML without a style falls back to the standard dynamic connector style.
        If Me.Style Is Nothing Then
            Me.Style = "Dynamic Connector"
        End If
    End Sub

    ''' <summary>
    ''' Builds from a live Visio shape and reads its glue at once. The optional Upgrade runs only
    ''' after the connect points are known.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Visio.Shape, ByVal objParentMap As Map, ByVal objContainingMapPage As MapPage, ByVal blnEnableUpgrade As Boolean)
        MyBase.New(shpArg, objContainingMapPage)

        CalculateConnectPoints()

        If blnEnableUpgrade = True Then
            Upgrade()
        End If
    End Sub

    ''' <summary>
    ''' Variant keyed by the parent map instead of a page; it reads the glue data but never
    ''' upgrades.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Visio.Shape, ByVal objParentMap As Map)
        MyBase.New(shpArg, objParentMap)

        CalculateConnectPoints()

    End Sub
#End Region

    ''' <summary>
    ''' This sub reads the connection rows, unique IDs and shape types
    ''' of the shapes glued to the begin and end of this connector.
    ''' </summary>
    Private Sub CalculateConnectPoints()

        ' The begin end of the connector (visBegin) is the source and the end end (visEnd) is the
        ' target. If an end is unglued, its fields keep whatever values they held before rather
        ' than being cleared.
        Dim vcontShapeConnectedAsSource As Visio.Connect = VisioSupport.GetConnect(Me.Source, Visio.VisFromParts.visBegin)
        If vcontShapeConnectedAsSource IsNot Nothing Then
            mintSourceRow = vcontShapeConnectedAsSource.ToCell.Row
            ' Flag 1 asks Visio for the shape's GUID, creating one if the shape has none, so a
            ' glued shape always yields a non-empty key.
            mstrSourceUniqueID = vcontShapeConnectedAsSource.ToSheet.UniqueID(1)
            mstrSourceShapeType = VisioSupport.GetShapeType(vcontShapeConnectedAsSource.ToSheet)
        End If

        Dim vcontShapeConnectedAsTarget As Visio.Connect = VisioSupport.GetConnect(Me.Source, Visio.VisFromParts.visEnd)
        If vcontShapeConnectedAsTarget IsNot Nothing Then
            mintTargetRow = vcontShapeConnectedAsTarget.ToCell.Row
            mstrTargetUniqueID = vcontShapeConnectedAsTarget.ToSheet.UniqueID(1)
            mstrTargetShapeType = VisioSupport.GetShapeType(vcontShapeConnectedAsTarget.ToSheet)
        End If
    End Sub


    ''' <summary>
    ''' Turns the raw glue data into RelationshipConnection objects that know the side of the shape
    ''' and the position of the point along that side. The source shape is resolved from IDs
    ''' captured earlier, then CalculateConnectPoints refreshes the rows before the side is
    ''' computed. The target branch uses the rows left by that refresh or by the constructor. Any
    ''' exception is reported as unanticipated and leaves the descriptors as they were.
    ''' </summary>
    Public Sub InitSecondaryProperties()
        Dim enumShapeSidesSource As ProcessNavigatorConstants.ShapeSides
        Dim enumShapeSidesTarget As ProcessNavigatorConstants.ShapeSides
        Dim intSourceConnectPointIndex As Integer
        Dim intTargetConnectPointIndex As Integer
        Dim intNumSourceConnectPoints As Integer
        Dim intNumTargetConnectPoints As Integer


        Dim strElementName As String = ""

        Try
            Dim objStartElement As VariableConnectionPointsElementBase = SourceElement
            If objStartElement IsNot Nothing Then
                CalculateConnectPoints()

                strElementName = SourceElement.Name
                ' The side is found from the connection row, and then only that side's connection
                ' point rows are searched.
                enumShapeSidesSource = objStartElement.GetShapeSide(mintSourceRow)
                Dim intaryConnectionPoints As Integer() = objStartElement.ConnectionPoints(enumShapeSidesSource)

                If intaryConnectionPoints IsNot Nothing Then
                    intNumSourceConnectPoints = intaryConnectionPoints.GetLength(0)

                    ' Example: side rows {5, 7, 9} with source row 7 gives IndexOf 1, so the
                    ' stored index is 2 and the count is 3. If the row is not on that side, the
                    ' index stays 0.
                    Dim intSourceConnectPointIndexPlus1 As Integer = Array.IndexOf(intaryConnectionPoints, mintSourceRow)
                    If intSourceConnectPointIndexPlus1 > -1 Then
                        intSourceConnectPointIndexPlus1 += 1 ' Take into account the first item is the shape it self.
                        intSourceConnectPointIndex = intSourceConnectPointIndexPlus1
                    End If

                    mobjSourceConnectedElement = New RelationshipConnection(objStartElement, enumShapeSidesSource, intSourceConnectPointIndex, intNumSourceConnectPoints, Me.MapPage)
                Else
                    ' A side with no connection point array is reported as an anticipated problem,
                    ' and the source descriptor is not replaced.
                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("There is a problem with one or more connection points on the shape " & strElementName & ". Please see the following knowledgebase article for help." & Environment.NewLine & "http://www.vendor.example/support/invalid_connection_points.php", "")
                End If
            End If

            ' Mirrors the source branch for the connector's end point, without calling
            ' CalculateConnectPoints again.
            Dim objEndElement As VariableConnectionPointsElementBase = TargetElement
            If objEndElement IsNot Nothing Then
                strElementName = TargetElement.Name
                enumShapeSidesTarget = objEndElement.GetShapeSide(mintTargetRow)
                Dim intaryConnectionPoints As Integer() = objEndElement.ConnectionPoints(enumShapeSidesTarget)

                If intaryConnectionPoints IsNot Nothing Then
                    intNumTargetConnectPoints = intaryConnectionPoints.GetLength(0)

                    Dim intTargetConnectPointIndexPlus1 As Integer = Array.IndexOf(intaryConnectionPoints, mintTargetRow)
                    If intTargetConnectPointIndexPlus1 > -1 Then
                        intTargetConnectPointIndexPlus1 += 1 ' Take into account the first item is the shape it self.
                        intTargetConnectPointIndex = intTargetConnectPointIndexPlus1
                    End If

                    mobjTargetConnectedElement = New RelationshipConnection(objEndElement, enumShapeSidesTarget, intTargetConnectPointIndex, intNumTargetConnectPoints, Me.MapPage)
                Else
                    ' Reported as an anticipated problem; the target descriptor keeps its earlier
                    ' value.
                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("There is a problem with one or more connection points on the shape " & strElementName & ". Please see the following knowledgebase article for help." & Environment.NewLine & "http://www.vendor.example/support/invalid_connection_points.php", "")
                End If
            End If
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("There is a problem with one or more connection points on a shape on this page. Please see the following knowledgebase article for help." & Environment.NewLine & "http://www.vendor.example/support/invalid_connection_points.php", ex)
        End Try
    End Sub

#Region " Connected Elements "
    Public ReadOnly Property SourceConnectedElement() As RelationshipConnection
        Get
            Return mobjSourceConnectedElement
        End Get
    End Property
    Public ReadOnly Property TargetConnectedElement() As RelationshipConnection
        Get
            Return mobjTargetConnectedElement
        End Get
    End Property
#End Region

    Public Overrides ReadOnly Property ElementType() As ProcessNavigatorConstants.ShapeType
        Get
            Return ProcessNavigatorConstants.ShapeType.trRelationship
        End Get
    End Property

#Region " Connected Elements "
    ''' <summary>
    ''' Resolves the source shape by picking the page collection that matches the stored shape type
    ''' tag and indexing it with the stored unique ID. An empty or Nothing type or ID, because VB
    ''' treats Nothing as equal to String.Empty, or an unmatched type, yields Nothing. An
    ''' ArgumentException from the lookup also yields Nothing, so callers only have to test for
    ''' Nothing.
    ''' </summary>
    Private ReadOnly Property SourceElement() As VariableConnectionPointsElementBase
        Get
            Dim objStartElement As VariableConnectionPointsElementBase = Nothing
            Dim strSourceUniqueID As String = mstrSourceUniqueID
            Dim strSourceShapeType As String = mstrSourceShapeType
            Try
                ' Parsed as (x = String.Empty) = False, so both values must be non-empty.
                If strSourceShapeType = String.Empty = False AndAlso strSourceUniqueID = String.Empty = False Then
                    Select Case strSourceShapeType
                        Case c_strActivityTagName
                            objStartElement = CType(Me.MapPage.Activities(strSourceUniqueID), VariableConnectionPointsElementBase)
                        Case c_strDeliverableTagName
                            objStartElement = CType(Me.MapPage.Deliverables(strSourceUniqueID), VariableConnectionPointsElementBase)
                        Case c_strUnknownShapePlaceholderTagName
                            objStartElement = CType(Me.MapPage.UnknownShapePlaceholders(strSourceUniqueID), VariableConnectionPointsElementBase)
                    End Select
                End If
            Catch exArgument As ArgumentException
                objStartElement = Nothing
            End Try

            Return objStartElement
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as SourceElement, applied to the target end's stored ID and shape type.
    ''' </summary>
    Private ReadOnly Property TargetElement() As VariableConnectionPointsElementBase
        Get
            Dim objEndElement As VariableConnectionPointsElementBase = Nothing
            Dim strTargetUniqueID As String = mstrTargetUniqueID
            Dim strTargetShapeType As String = mstrTargetShapeType
            Try
                If strTargetShapeType = String.Empty = False AndAlso strTargetUniqueID = String.Empty = False Then
                    Select Case strTargetShapeType
                        Case c_strActivityTagName
                            objEndElement = CType(Me.MapPage.Activities(strTargetUniqueID), VariableConnectionPointsElementBase)
                        Case c_strDeliverableTagName
                            objEndElement = CType(Me.MapPage.Deliverables(strTargetUniqueID), VariableConnectionPointsElementBase)
                        Case c_strUnknownShapePlaceholderTagName
                            objEndElement = CType(Me.MapPage.UnknownShapePlaceholders(strTargetUniqueID), VariableConnectionPointsElementBase)
                    End Select
                End If
            Catch exArgument As ArgumentException
                objEndElement = Nothing
            End Try

            Return objEndElement
        End Get
    End Property
#End Region


#Region " Simulation Properties "
    ''' <summary>
    ''' Derives a branch probability from the connector label and caches it. A percent sign splits
    ''' the text and the part before it is divided by 100: "25%" gives 0.25. Without a sign, values
    ''' of 1 or more count as percentages ("30" gives 0.3) and smaller ones are taken as fractions
    ''' ("0.3" gives 0.3). Non-numeric labels give 0, and "-0.5" becomes 0.5. The cache is not
    ''' refreshed when Name changes.
    ''' </summary>
    Public Property SimProbability() As Double
        Get
            If mSimProbability = -1 Then
                Try
                    ' Set before parsing, so a cast failure still leaves 0 cached instead of the
                    ' -1 marker.
                    mSimProbability = 0.0
                    Dim SimText As String
                    If Name.Contains("%") Then
                        Dim strSplit() As String = Name.Split("%".ToCharArray)
                        SimText = strSplit(0)
                    Else
                        SimText = Name
                    End If

                    If IsNumeric(SimText) Then
                        If Name.Contains("%") Then
                            mSimProbability = CDbl(SimText) / 100
                        Else
                            If CDbl(SimText) >= 1 Then ' value is 1 or more so we assume it is to be taken literally as a percentage.
                                mSimProbability = CDbl(SimText) / 100
                            Else
                                mSimProbability = CDbl(SimText)
                            End If
                        End If
                    End If
                    mSimProbability = Math.Abs(mSimProbability) ' Make it +ve.
                Catch exInvalidCast As InvalidCastException
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("SimProbability", ex)
                End Try
            End If

            Return mSimProbability
        End Get
        Set(ByVal Value As Double)
            mSimProbability = Value
        End Set
    End Property
    ''' <summary>
    ''' Display form "Source--&gt;Target", built from the element names in the two connection
    ''' descriptors.
    ''' </summary>
    Public Overrides ReadOnly Property ConnectName() As String
        Get
            Return Me.SourceConnectedElement.Element.Name & "-->" & Me.TargetConnectedElement.Element.Name
        End Get
    End Property

    ''' <summary>
    ''' Borrows the source element's rank key and adds "-c", so the connector sorts with the shape
    ''' it leaves.
    ''' </summary>
    Public Overrides ReadOnly Property PageRankUnique() As String
        Get
            Return SourceConnectedElement.Element.PageRankUnique + "-c"
        End Get
    End Property


#Region " CanPassToken Overrides "
    ''' <summary>
    ''' Relationships always pass simulation tokens on.
    ''' </summary>
    Public Overrides ReadOnly Property SimCanPassToken() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region


#End Region

#Region " Solution XML "
    ''' <summary>
    ''' Gets the XML required to go in the (process diagrams ODF) solution XML file.
    ''' </summary>
    ''' <remarks>Used for automated import, presentation generation and auto-update of processdiagrams from source data.</remarks>
    Friend Overloads Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim strbXML As New StringBuilder

            ' Open relationship element.
            If MatchingReference IsNot Nothing Then
                strbXML.Append(GetXMLElementOpenWithAttributes(c_strRelationshipTagName, c_strUniqueIDTagName, MatchingReference))
            Else
                strbXML.Append(GetXMLElementOpenWithAttributes(c_strRelationshipTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            ' Name tag.
            If MatchingReference IsNot Nothing Then
                strbXML.Append(GetXMLElementWithAttributes(c_strNameTagName, Name, "MR", MatchingReference))
            Else
                strbXML.Append(GetXMLElementWithAttributes(c_strNameTagName, Name, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            ' The properties block is written only for save types ranked at or above the
            ' single-file catalogue type.
            If intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                ' add properties XML.
                If MatchingReference IsNot Nothing Then
                    strbXML.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, MatchingReference))
                Else
                    strbXML.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If

                For Each objProperty As [Property] In Properties
                    If MatchingReference IsNot Nothing Then
                        strbXML.Append(objProperty.SolutionXML2(MatchingReference))
                    Else
                        strbXML.Append(objProperty.SolutionXML2(HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If
                Next
                strbXML.Append(GetXMLElementClose(c_strPropertiesTagName))
            End If

            ' Source element tag.
            If MatchingReference IsNot Nothing Then
                strbXML.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, SourceName, "MR", MatchingReference))
            Else
                strbXML.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, SourceName, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            Dim objconnectStart As RelationshipConnection = SourceConnectedElement
            ' A missing descriptor is written as an empty tag that still carries the reference, so
            ' readers always find the element.
            If objconnectStart Is Nothing Then
                If MatchingReference IsNot Nothing Then
                    strbXML.Append(GetXMLElementEmptyWithAttributes(c_strSourceConnectedElementTagName, c_strUniqueIDTagName, MatchingReference))
                Else
                    strbXML.Append(GetXMLElementEmptyWithAttributes(c_strSourceConnectedElementTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
            Else
                ' Appends the XML that the connection's default indexed member returns for this
                ' save type and tag name.
                strbXML.Append(objconnectStart(intSolutionXMLSaveType, c_strSourceConnectedElementTagName))
            End If

            ' Style tag.
            If MatchingReference IsNot Nothing Then
                strbXML.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", MatchingReference))
            Else
                strbXML.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            ' Target element tag.

            Dim objconnectEnd As RelationshipConnection = TargetConnectedElement
            ' Same empty-tag fallback as the source connection.
            If objconnectEnd Is Nothing Then
                If MatchingReference IsNot Nothing Then
                    strbXML.Append(GetXMLElementEmptyWithAttributes(c_strTargetConnectedElementTagName, c_strUniqueIDTagName, MatchingReference))
                Else
                    strbXML.Append(GetXMLElementEmptyWithAttributes(c_strTargetConnectedElementTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If

            Else
                strbXML.Append(objconnectEnd(intSolutionXMLSaveType, c_strTargetConnectedElementTagName))
            End If

            ' Add Visio ID
            strbXML.Append(GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
            strbXML.Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))

            ' Close
            If MatchingReference IsNot Nothing Then
                strbXML.Append(GetXMLElement(c_strMatchingReference, MatchingReference))
            End If
            strbXML.Append(GetXMLElementClose(c_strRelationshipTagName))

            Return strbXML.ToString
        End Get
    End Property
#End Region

#Region " Upgrade "
    Public Overrides Sub Upgrade()

    End Sub

    ''' <summary>
    ''' Brings a relationship from 2.3.0 up to 2.3.1. Only master shapes get the base text style;
    ''' every shape gets its ShapeVersion stamped, and the function always returns True.
    ''' </summary>
    Private Function UpgradeRelationshipTo2_3_1() As Boolean
        Dim blnUpdated As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.3.0", ProcessNavigatorConstants.MessageStatus.trMedium)

        ' Add text styles.
        If IsMaster = True Then
            Source.TextStyle = "Proc Nav Base"
        End If

        Me.Properties.Item("ShapeVersion").Value = c_mstrRelationshipVersion2_3_1
        blnUpdated = True

        Return blnUpdated
    End Function

    ''' <summary>
    ''' Brings a relationship from 2.3.1 up to 2.4.0 by stamping the new ShapeVersion. It has no
    ''' other changes and always returns True.
    ''' </summary>
    Private Function UpgradeRelationshipTo2_4_0() As Boolean
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Name & " From v2.3.1", ProcessNavigatorConstants.MessageStatus.trMedium)

        Dim blnUpdated As Boolean = False

        Me.Properties.Item("ShapeVersion").Value = c_mstrRelationshipVersion2_4_0
        blnUpdated = True

        Return blnUpdated
    End Function
#End Region


End Class
