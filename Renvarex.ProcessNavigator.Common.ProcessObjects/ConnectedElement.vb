Imports System.Xml
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants

''' <summary>
''' Encapsulates the logical relationship between two PrototypeElements.
''' </summary>
''' <remarks></remarks>
Public Class ConnectedElement
    Private mstrTargetElementID, mstrTargetShapeType As String
    Private mintSourceSide As ProcessNavigatorConstants.ShapeSides
    Private mintSourcePinPoint As Integer
    ''' <summary>
    ''' Friend rather than Private because it names the outer tag that both serializers write.
    ''' </summary>
    Friend Const c_strConnectedElementTagName As String = "ConnectedElement"
    Private Const c_strTargetElementIDTagName As String = "TargetUniqueID"
    Private Const c_strTargetShapeTypeTagName As String = "TargetShapeType"
    Private Const c_strSourceSideTagName As String = "SourceSide"
    Private Const c_strSourcePinPointTagName As String = "SourcePinPoint"

    ''' <summary>
    ''' Creates a connected element over a relationship between either a 
    ''' VariableConnectionPointsElement and a non-VariableConnectionPointsElement.
    ''' For example, the relationship between an activity and a connected deliverable.
    ''' </summary>
    ''' <param name="objRelationship">The relationship between the source and the target element.</param>
    ''' <param name="intConnectionType">The type of connected element. Input indicates a back-to-back 
    ''' Prototype where the target element is upstream of the source element. Output indicates a back-to-back 
    ''' Prototype where the target element is downstream of the source element.</param>
    ''' <param name="objContainingMapPage"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal objRelationship As Relationship,
        ByVal intConnectionType As enumConnectionType,
        ByVal objContainingMapPage As MapPage)
        mobjMapPage = objContainingMapPage
        With objRelationship
            ' For trInput the far end is the relationship's source, and the side and pin point
            ' come from the relationship's target end. trOutput mirrors this. Any other value
            ' matches no Case, so the IDs stay Nothing and the side and pin point stay 0.
            Select Case intConnectionType
                Case enumConnectionType.trInput
                    mstrTargetElementID = .SourceConnectedElement.ElementID
                    mstrTargetShapeType = .SourceConnectedElement.ShapeType
                    mintSourceSide = .TargetConnectedElement.Side
                    mintSourcePinPoint = .TargetConnectedElement.PinPoint
                Case enumConnectionType.trOutput
                    mstrTargetElementID = .TargetConnectedElement.ElementID
                    mstrTargetShapeType = .TargetConnectedElement.ShapeType
                    mintSourceSide = .SourceConnectedElement.Side
                    mintSourcePinPoint = .SourceConnectedElement.PinPoint
            End Select
        End With
    End Sub
    '/// <summary>
    '/// Creates a connected element from a VariableConnectionPointsElement that is not linked to a
    '/// NonVariableConnectionPointsElement.
    '/// </summary>
    '/// <param name="objElement">The source element from which the relationship is based.</param>
    '/// <param name="intSide">The side of the element.</param>
    '/// <param name="intPinPoint">The percentage from the origin of the element where the connection is
    '/// established.</param>
    '/// <param name="objContainingMapPage">The MapPage on which the source and target elements reside.</param>
    '/// <remarks></remarks>
    Public Sub New(ByVal objElement As VariableConnectionPointsElementBase,
                   ByVal intSide As ProcessNavigatorConstants.ShapeSides,
                   ByVal intPinPoint As Integer,
                   ByVal objContainingMapPage As MapPage)
        ' The element itself becomes the target, and its shape type is read from the
        ' "ShapeType" property. The side and pin point are taken as given, the pin point being
        ' a percentage from the element's origin.
        mobjMapPage = objContainingMapPage
        With objElement
            mstrTargetElementID = .UniqueID
            mstrTargetShapeType = .Properties.Item("ShapeType").Value
        End With

        mintSourceSide = intSide
        mintSourcePinPoint = intPinPoint
    End Sub

    ''' <summary>
    ''' Rebuilds a link from the XML written by SolutionXML. Elements are found by name, so
    ''' their order in the node does not matter.
    ''' </summary>
    Public Sub New(ByVal objXMLNodeConnectedElement As XmlNode,
        ByVal objContainingMapPage As MapPage)
        mobjMapPage = objContainingMapPage
        Dim objXMLNodeTargetElement As XmlNode
        Dim objNameSpaceManager As New XmlNamespaceManager(objXMLNodeConnectedElement.OwnerDocument.NameTable)
        objNameSpaceManager.AddNamespace(AssemblyConstants.c_strVisioXMLNamespace, objXMLNodeConnectedElement.NamespaceURI)
        Dim objVariableConnectionPointsElementBase As VariableConnectionPointsElementBase

        ' If no element can be resolved from the node, the target ID and shape type stay
        ' Nothing. TargetElement then returns Nothing and the link is written back without a
        ' target reference.
        objVariableConnectionPointsElementBase = Me.MapPage.GetConnectableElementFromReferenceIDContainer(objXMLNodeConnectedElement, objNameSpaceManager)
        If Not objVariableConnectionPointsElementBase Is Nothing Then
            mstrTargetElementID = objVariableConnectionPointsElementBase.UniqueID
            mstrTargetShapeType = objVariableConnectionPointsElementBase.Properties.Item("ShapeType").Value
        End If

        objXMLNodeTargetElement = objXMLNodeConnectedElement.SelectSingleNode(UseVisioXMLNamespace(ConnectedElement.c_strSourcePinPointTagName), objNameSpaceManager)
        ' A missing tag leaves the pin point at 0. Text that is not numeric makes CInt throw.
        If Not objXMLNodeTargetElement Is Nothing Then mintSourcePinPoint = CInt(objXMLNodeTargetElement.InnerText)

        objXMLNodeTargetElement = objXMLNodeConnectedElement.SelectSingleNode(UseVisioXMLNamespace(ConnectedElement.c_strSourceSideTagName), objNameSpaceManager)
        ' Any integer is accepted here. It is not checked against the ShapeSides members.
        If Not objXMLNodeTargetElement Is Nothing Then mintSourceSide = CInt(objXMLNodeTargetElement.InnerText)
    End Sub
    ''/// <summary>
    ''/// The MapPage on which the connected element is connected.
    ''/// </summary>
    ''/// <value></value>
    ''/// <returns></returns>
    ''/// <remarks></remarks>
    Private ReadOnly Property MapPage As MapPage
        Get
            Return mobjMapPage
        End Get
    End Property

    Private mobjMapPage As MapPage

    ''/// <summary>
    ''/// The non-Deliverable that is connected to the Deliverable by way of this 
    ''/// relationship.
    ''/// </summary>
    ''/// <value></value>
    ''/// <value>The NonVariableConnectionPointsElement.</value>
    ''/// <remarks>On the Visio level this would be the shape element of the containing deliverable shape.
    ''/// If no shape is connected, then nothing is returned even though the relationship with the NonVariableConnectionPointsElement 
    ''/// exists (on presumption that it may be later connected to a shape).</remarks>
    Public ReadOnly Property TargetElement As VariableConnectionPointsElementBase
        Get
            ' Looked up on every call, so it reflects the page's current collections. Only the
            ' three exact type strings are matched; any other shape type returns Nothing.
            Dim objVariableConnectionPointsElementBase As VariableConnectionPointsElementBase = Nothing
            Select Case TargetShapeType
                Case "Activity"
                    objVariableConnectionPointsElementBase = MapPage.Activities.Item(TargetUniqueID)
                Case "Deliverable"
                    objVariableConnectionPointsElementBase = MapPage.Deliverables.Item(TargetUniqueID)
                Case "UnknownShapePlaceholder"
                    objVariableConnectionPointsElementBase = MapPage.UnknownShapePlaceholders.Item(TargetUniqueID)
            End Select
            Return objVariableConnectionPointsElementBase
        End Get
    End Property

    '/// <summary>
    '/// The unique ID of the target element.
    '/// </summary>
    '/// <value></value>
    '/// <returns></returns>
    '/// <remarks></remarks>
    Public ReadOnly Property TargetUniqueID As String
        Get
            Return mstrTargetElementID
        End Get
    End Property

    '/// <summary>
    '/// The string representation of the shape type of the target element.
    '/// </summary>
    '/// <value></value>
    '/// <returns></returns>
    '/// <remarks></remarks>
    Public ReadOnly Property TargetShapeType As String
        Get
            Return mstrTargetShapeType
        End Get
    End Property

    '/// <summary>
    '/// Indicates the pinpoint where the connector is connected to a back-to-back Reactivity.
    '/// </summary>
    '/// <value></value>
    '/// <returns>An integer showing the percentage from origin defining where this connection 
    '/// is connected.</returns>
    ''/// <remarks></remarks>
    Public ReadOnly Property SourcePinPoint As Integer
        Get
            Return mintSourcePinPoint
        End Get
    End Property

    '/// <summary>
    '/// Indicates the source side of the connection.
    '/// </summary>
    '/// <value></value>
    ''/// <returns>Side being Top, Left, Bottom or Right.</returns>
    ''/// <remarks></remarks>
    Public ReadOnly Property SourceSide As ProcessNavigatorConstants.ShapeSides
        Get
            Return mintSourceSide
        End Get
    End Property

    '/// <summary>
    '/// Retrieves the solution XML for the connected elements on the object.
    '/// </summary>
    '/// <value></value>
    ''/// <returns>The solution XML.</returns>
    ''/// <remarks></remarks>
    Friend Default ReadOnly Property SolutionXML(ByVal intSolutionXMLSaveType As enumSolutionXMLSaveType) As String
        Get
            Dim strTempXMLString As String
            Dim objStringBuilder As New System.Text.StringBuilder
            objStringBuilder.Append("<")
            objStringBuilder.Append(c_strConnectedElementTagName)
            objStringBuilder.Append(">")
            Dim objVariableConnectionPointsElementBase As VariableConnectionPointsElementBase
            objVariableConnectionPointsElementBase = Me.TargetElement
            ' With no resolvable target, the reference line is left out entirely, and reading
            ' the XML back leaves the target empty.
            If Not objVariableConnectionPointsElementBase Is Nothing Then
                objStringBuilder.Append(Environment.NewLine)
                ' The reference ID is appended as markup without encoding, so it must already
                ' be well-formed XML.
                objStringBuilder.Append(objVariableConnectionPointsElementBase.SolutionXMLReferenceID)
            End If

            ' The pin point is written as a decimal integer, for example 50 gives
            ' <SourcePinPoint>50</SourcePinPoint>.
            strTempXMLString = SourcePinPoint.ToString
            If strTempXMLString = Nothing Then
                objStringBuilder.Append(Environment.NewLine)
                objStringBuilder.Append("<")
                objStringBuilder.Append(c_strSourcePinPointTagName)
                objStringBuilder.Append("/>")
            Else
                objStringBuilder.Append(Environment.NewLine)
                objStringBuilder.Append("<")
                objStringBuilder.Append(c_strSourcePinPointTagName)
                objStringBuilder.Append(">")
                objStringBuilder.Append(HTMLEncodeString(strTempXMLString))
                objStringBuilder.Append("</")
                objStringBuilder.Append(c_strSourcePinPointTagName)
                objStringBuilder.Append(">")
            End If
            strTempXMLString = Nothing

            ' The side is written as its underlying integer rather than the member name,
            ' because the XML constructor reads it back with CInt. For example, a side of 2 is
            ' written as <SourceSide>2</SourceSide>.
            strTempXMLString = CInt(SourceSide).ToString
            If strTempXMLString = Nothing Then
                objStringBuilder.Append(Environment.NewLine)
                objStringBuilder.Append("<")
                objStringBuilder.Append(c_strSourceSideTagName)
                objStringBuilder.Append("/>")
            Else
                objStringBuilder.Append(Environment.NewLine)
                objStringBuilder.Append("<")
                objStringBuilder.Append(c_strSourceSideTagName)
                objStringBuilder.Append(">")
                objStringBuilder.Append(HTMLEncodeString(strTempXMLString))
                objStringBuilder.Append("</")
                objStringBuilder.Append(c_strSourceSideTagName)
                objStringBuilder.Append(">")
            End If
            strTempXMLString = Nothing

            objStringBuilder.Append(Environment.NewLine)
            objStringBuilder.Append("</")
            objStringBuilder.Append(c_strConnectedElementTagName)
            objStringBuilder.Append(">")

            Return objStringBuilder.ToString
        End Get
    End Property
    '' added new line to make the output more readable, 2024-2-5
    Friend ReadOnly Property SolutionXML2(intSolutionXMLSaveType As enumSolutionXMLSaveType) As String
        Get
            Dim sbConnectedElementXML As New System.Text.StringBuilder
            Dim sbValueXML As New System.Text.StringBuilder

            ' Produces the same element order as SolutionXML, but uses SolutionXMLReferenceID2
            ' for the target reference.
            sbValueXML.Append(GetXMLElementOpen(ConnectedElement.c_strConnectedElementTagName))

            Dim objVariableConnectionPointsElementBase As VariableConnectionPointsElementBase
            objVariableConnectionPointsElementBase = Me.TargetElement
            If Not objVariableConnectionPointsElementBase Is Nothing Then
                sbValueXML.AppendLine()
                sbValueXML.Append(objVariableConnectionPointsElementBase.SolutionXMLReferenceID2)
            End If

            sbValueXML.AppendLine()
            sbValueXML.Append(GetXMLElement(c_strSourcePinPointTagName, SourcePinPoint.ToString))

            sbValueXML.AppendLine()
            sbValueXML.Append(GetXMLElement(c_strSourceSideTagName, CInt(SourceSide).ToString))

            sbValueXML.AppendLine()
            sbValueXML.Append(GetXMLElementClose(ConnectedElement.c_strConnectedElementTagName))
            Return sbValueXML.ToString
        End Get
    End Property

    ''' <summary>
    ''' There is no 0 member. The Relationship constructor has no Case Else, so an unlisted
    ''' value leaves the link unset.
    ''' </summary>
    Public Enum enumConnectionType
        trInput = 1
        trOutput = 2
    End Enum
End Class
