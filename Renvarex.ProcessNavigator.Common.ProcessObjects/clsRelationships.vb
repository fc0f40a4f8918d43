' RelationshipConnection holds one end of a relationship: the connected element's ID and shape
' type, the side of the shape, the pin point used and how many pin points there are. It is built
' from a live element, parsed from a SolutionXML node, or left empty for XML generation. Element
' resolves the stored ID back through the owning MapPage's collections, and SolutionXML2 writes
' the same child tags that the XML constructor reads. Relationships is a keyed collection of
' Relationship objects over Encyclopaedia with a lookup by source and target IDs.
Option Strict On
Option Explicit On

Imports System

Imports System.Xml
Imports System.Text

Imports Microsoft.Office.Interop.Visio

Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants

Partial Public Class RelationshipConnection

	Private mstrElementID As String
	Private mstrShapeType As String
	''' <summary>
	''' Stays ssUnknown until it is set or a Side tag is read.
	''' </summary>
	Private mintSide As ShapeSides = ShapeSides.ssUnknown
	Private mintPinPoint, mintNumberOfPinPoints As Integer
	Private mobjMapPage As MapPage

	Private Const c_strElementIDTagName As String = "ElementID"
	Private Const c_strShapeTypeTagName As String = "ShapeType"
	Private Const c_strSideTagName As String = "Side"
	Private Const c_strPinPointTagName As String = "PinPoint"
	Private Const c_strNumberOfPinPointsTagName As String = "NumberOfPinPoints"

	'only used by Relationship for generating the SolutionXML
	Public Sub New(objContainingMapPage As MapPage)

		mobjMapPage = objContainingMapPage

	End Sub

	Public Sub New(objElement As VariableConnectionPointsElementBase, intSide As ShapeSides, intPinPoint As Integer, intNumberOfPinPoints As Integer, objContainingMapPage As MapPage)

		mobjMapPage = objContainingMapPage

		mstrElementID = objElement.UniqueID
		' The shape type comes from the element's own "ShapeType" property, which is what the
		' Element property later switches on.
		mstrShapeType = objElement.Properties(c_strShapeTypeTagName).Value

		mintSide = intSide
		mintPinPoint = intPinPoint
		mintNumberOfPinPoints = intNumberOfPinPoints

	End Sub

	Public Sub New(objXMLNodeConnectedElement As XmlNode, objContainingMapPage As MapPage)

		mobjMapPage = objContainingMapPage

		Dim objXMLNodeElement As XmlNode
		' Binds the prefix "visio" to whatever namespace the node itself uses, and the manager is
		' passed to each query below.
		Dim objVisioXmlNamespaceResolver As New XmlNamespaceManager(objXMLNodeConnectedElement.OwnerDocument.NameTable)
		objVisioXmlNamespaceResolver.AddNamespace("visio", objXMLNodeConnectedElement.NamespaceURI)
		Dim objConnectableElement As VariableConnectionPointsElementBase

		objConnectableElement = Me.MapPage.GetConnectableElementFromReferenceIDContainer(objXMLNodeConnectedElement, objVisioXmlNamespaceResolver)
		' When no element is found, ElementID and ShapeType stay Nothing, so Element later returns
		' Nothing.
		If objConnectableElement IsNot Nothing Then
			mstrElementID = objConnectableElement.UniqueID
			mstrShapeType = objConnectableElement.Properties(c_strShapeTypeTagName).Value
		End If

		objXMLNodeElement = objXMLNodeConnectedElement.SelectSingleNode(UseVisioXMLNamespace(c_strPinPointTagName), objVisioXmlNamespaceResolver)
		' Defaults when a tag is absent: PinPoint stays 0, NumberOfPinPoints becomes 1 and Side
		' stays ssUnknown; CInt throws on text that is not numeric.
		If objXMLNodeElement IsNot Nothing Then mintPinPoint = CInt(objXMLNodeElement.InnerText)

		objXMLNodeElement = objXMLNodeConnectedElement.SelectSingleNode(UseVisioXMLNamespace(c_strNumberOfPinPointsTagName), objVisioXmlNamespaceResolver)
		If objXMLNodeElement IsNot Nothing Then
			mintNumberOfPinPoints = CInt(objXMLNodeElement.InnerText)
		Else
			mintNumberOfPinPoints = 1
		End If

		objXMLNodeElement = objXMLNodeConnectedElement.SelectSingleNode(UseVisioXMLNamespace(c_strSideTagName), objVisioXmlNamespaceResolver)
		If objXMLNodeElement IsNot Nothing Then mintSide = CType(CInt(objXMLNodeElement.InnerText), ShapeSides)

	End Sub

	Private ReadOnly Property MapPage As MapPage
		Get
			Return mobjMapPage
		End Get
	End Property

	Public ReadOnly Property Element As VariableConnectionPointsElementBase
		Get

			Dim objElement As VariableConnectionPointsElementBase = Nothing

			' The lookup runs on every read and is not cached; a shape type other than these
			' three, or an ID missing from its collection, gives Nothing.
			Select Case ShapeType
				Case "Activity"
					If Me.MapPage.Activities.Contains(ElementID) Then objElement = DirectCast(Me.MapPage.Activities(ElementID), VariableConnectionPointsElementBase)
				Case "Deliverable"
					If Me.MapPage.Deliverables.Contains(ElementID) Then objElement = DirectCast(Me.MapPage.Deliverables(ElementID), VariableConnectionPointsElementBase)
				Case "UnknownShapePlaceholder"
					If Me.MapPage.UnknownShapePlaceholders.Contains(ElementID) Then objElement = DirectCast(Me.MapPage.UnknownShapePlaceholders(ElementID), VariableConnectionPointsElementBase)
			End Select

			Return objElement

		End Get
	End Property

	Public Property ElementID As String
		Get
			Return mstrElementID
		End Get
		Set(value As String)
			mstrElementID = value
		End Set
	End Property

	Public Property ShapeType As String
		Get
			Return mstrShapeType
		End Get
		Set(value As String)
			mstrShapeType = value
		End Set
	End Property

	Public Property NumberOfPinPoints As Integer
		Get
			Return mintNumberOfPinPoints
		End Get
		Set(value As Integer)
			mintNumberOfPinPoints = value
		End Set
	End Property

	Public Property PinPoint As Integer
		Get
			Return mintPinPoint
		End Get
		Set(value As Integer)
			mintPinPoint = value
		End Set
	End Property


	Public Property Side As ShapeSides
		Get
			Return mintSide
		End Get
		Set(value As ShapeSides)
			mintSide = value
		End Set
	End Property

	''' <summary>
	''' Builds an element named by strConnectedElementTagName that holds, in order, the element's
	''' reference ID (omitted when Element is Nothing), NumberOfPinPoints, PinPoint and Side as its
	''' integer value, which matches how the XML constructor parses Side.
	''' </summary>
	Friend Default ReadOnly Property SolutionXML2(intSolutionXMLSaveType As enumSolutionXMLSaveType, strConnectedElementTagName As String) As String
		Get

			Dim objStringBuilder As New Text.StringBuilder

			' In Visual Basic a Nothing string also equals String.Empty, so a Nothing tag name
			' throws too.
			If strConnectedElementTagName = String.Empty Then
				Throw New ArgumentException("The argument strConnectedElementTagName cannot be a empty string")
			Else
				objStringBuilder.Append(GetXMLElementOpen(strConnectedElementTagName))
			End If

			Dim objVariableConnectionPointsElement As VariableConnectionPointsElementBase = Me.Element
			If objVariableConnectionPointsElement IsNot Nothing Then objStringBuilder.Append(objVariableConnectionPointsElement.SolutionXMLReferenceID2)
			objStringBuilder.Append(GetXMLElement(c_strNumberOfPinPointsTagName, Me.NumberOfPinPoints.ToString))
			objStringBuilder.Append(GetXMLElement(c_strPinPointTagName, Me.PinPoint.ToString))
			objStringBuilder.Append(GetXMLElement(c_strSideTagName, CInt(Me.Side).ToString))

			objStringBuilder.Append(GetXMLElementClose(strConnectedElementTagName))

			Return objStringBuilder.ToString

		End Get
	End Property

End Class

Public Class Relationships
	Inherits Helper.Encyclopaedia

	''' <summary>
	''' A linear scan over positions 1 to Count that compares both IDs ignoring case and returns the
	''' first match, or Nothing. Example: a search for "A1","b2" matches a relationship whose ends
	''' are "a1" and "B2".
	''' </summary>
	Public Function GetItemBySourceTarget(strSourceUniqueID As String, strTargetUniqueID As String) As Relationship

		Dim objRelationship As Relationship = Nothing

		Dim intIndex As Integer = 1
		Dim blnItemFound As Boolean = False

		' The loop stops right after a match, so objRelationship still holds the matching item
		' when the loop ends.
		Do Until intIndex > Count OrElse blnItemFound
			objRelationship = Item(intIndex)
			With objRelationship
				If String.Compare(.SourceConnectedElement.ElementID, strSourceUniqueID, True) = 0 Then
					If String.Compare(.TargetConnectedElement.ElementID, strTargetUniqueID, True) = 0 Then blnItemFound = True
				End If
			End With
			intIndex += 1
		Loop

		' Needed because objRelationship keeps the last item checked even when nothing matched.
		If blnItemFound Then
			Return objRelationship
		Else
			Return Nothing
		End If

	End Function

	Public Overloads Sub Add(value As Relationship, key As String)
		MyBase.Add(value, key)
	End Sub

	Public Default Overloads ReadOnly Property Item(index As Integer) As Relationship
		Get
			' DirectCast throws if the stored item is not a Relationship.
			Return DirectCast(MyBase.Item(index), Relationship)
		End Get
	End Property

	Public Default Overloads ReadOnly Property Item(key As String) As Relationship
		Get
			Return DirectCast(MyBase.Item(key), Relationship)
		End Get
	End Property

End Class
