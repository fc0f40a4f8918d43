' Represents a links page element on a map page. It can be built from a unique ID, an XML node or
' a Visio shape, and a shape can be upgraded to the current shape version as it is loaded.
' SolutionXML2 writes the element back out as XML for publishing. OutputTo copies the element onto
' a generated map page and records the ID of the copy.
Imports System.Text

Public Class LinksPage
	Inherits ElementBase
	Private Const c_strLinksPageTagName As String = "LinksPage"
	Private Const c_mstrLinksPageVersion2_2_1 As String = "2.2.1"
	Private Const c_mstrLinksPageVersion2_3_0 As String = "2.3.0"

#Region " Public Properties "

	''' <summary>
	''' Used for outputting Links Pages to a file via the Publish Utility.
	''' </summary>
	''' <param name="intSolutionXMLSaveType">Specifies what XML format is used to save the Solution.</param>
	''' <returns>A String containing the XML required to recreate the Links Page.</returns>
	Default Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigator.Common.Helper.ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
		Get
			' Every reference written below uses MatchingReference when it is set. Otherwise it
			' uses the HTML-encoded parent map path joined to UniqueID with "#", so a map path
			' "C:\a.vsd" and ID "7" give "C:\a.vsd#7" in encoded form.
			Dim strXMLOutput As New StringBuilder
			If Me.MatchingReference Is Nothing Then
				' The fallback reference also serves as the opening tag's unique ID attribute,
				' which ties the published element to its map and shape.
				strXMLOutput.Append(mdlMain.GetXMLElementOpenWithAttributes(c_strLinksPageTagName, c_strUniqueIDTagName, mdlMain.HTMLEncodeString(Me.ParentMap.FullPathAndFileName) + "#" + Me.UniqueID))
			Else
				strXMLOutput.Append(mdlMain.GetXMLElementOpenWithAttributes(c_strLinksPageTagName, c_strUniqueIDTagName, Me.MatchingReference))
			End If
			If Me.MatchingReference Is Nothing Then
				strXMLOutput.Append(mdlMain.GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", mdlMain.HTMLEncodeString(Me.ParentMap.FullPathAndFileName) + "#" + Me.UniqueID))
			Else
				strXMLOutput.Append(mdlMain.GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", Me.MatchingReference))
			End If
			If Me.MatchingReference Is Nothing Then
				strXMLOutput.Append(mdlMain.GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", mdlMain.HTMLEncodeString(Me.ParentMap.FullPathAndFileName) + "#" + Me.UniqueID))
			Else
				strXMLOutput.Append(mdlMain.GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", Me.MatchingReference))
			End If
			' VisioShapeID and UniqueID are written as plain elements with no MR attribute,
			' whichever reference is in use.
			strXMLOutput.Append(mdlMain.GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
			strXMLOutput.Append(mdlMain.GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))
			' The MatchingReference element is written only when a matching reference exists, so
			' readers must treat it as optional.
			If Not Me.MatchingReference Is Nothing Then
				strXMLOutput.Append(mdlMain.GetXMLElement(c_strMatchingReference, Me.MatchingReference))
			End If
			If Me.MatchingReference Is Nothing Then
				strXMLOutput.Append(mdlMain.GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", mdlMain.HTMLEncodeString(Me.ParentMap.FullPathAndFileName) + "#" + Me.UniqueID))
			Else
				strXMLOutput.Append(mdlMain.GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", Me.MatchingReference))
			End If
			' The closing tag uses the same tag name as the opening tag so the fragment stays well
			' formed.
			strXMLOutput.Append(mdlMain.GetXMLElementClose(c_strLinksPageTagName))

			Return (strXMLOutput.ToString)
		End Get
	End Property

#End Region

#Region " Public Methods "

	''' <summary>
	''' Shows the containing Map Page.
	''' </summary>
	Public Sub Show()
		Call Me.MapPage.Show(True)
	End Sub

#End Region

#Region " Friend Methods "

	''' <summary>
	''' Builds a new element with the given ID and creates its Properties collection, which is owned
	''' by this element.
	''' </summary>
	Friend Sub New(ByVal strUniqueID As String, ByRef objParentMap As ProcessObjects.Map, ByVal objContainingMapPage As MapPage)
		MyBase.New(objContainingMapPage)
		Me.UniqueID = strUniqueID
		mobjProperties = New Properties(Me)
	End Sub

	Friend Sub New(ByVal xmlnodeLinksPage As System.Xml.XmlNode, ByRef objParentMap As ProcessObjects.Map, ByRef objContainingMapPage As MapPage)
		MyBase.New(xmlnodeLinksPage, objContainingMapPage)
		' XML that gives no style falls back to the "LinksPageBorder" style, so later output
		' always has a style to pass on.
		If Me.Style Is Nothing Then
			Me.Style = "LinksPageBorder"
		End If
	End Sub

	Friend Sub New(ByRef shpArg As Microsoft.Office.Interop.Visio.Shape, ByRef objParentMap As ProcessObjects.Map, ByRef objContainingMapPage As ProcessObjects.MapPage, ByVal blnEnableUpgrade As Boolean)
		MyBase.New(shpArg, objContainingMapPage)
		' Upgrading happens only when the caller asks for it.
		If blnEnableUpgrade Then
			Me.Upgrade()
		End If
	End Sub

	Friend Sub New(ByRef shpArg As Microsoft.Office.Interop.Visio.Shape, ByRef objParentMap As ProcessObjects.Map)
		MyBase.New(shpArg, objParentMap)
	End Sub

	Private Sub Class_Terminate_Renamed()
	End Sub

	Public Overrides Sub Upgrade()
		' Only shapes recognised as Renvarex shapes are upgraded. Other shapes are never
		' changed.
		If ProcessNavigator.Common.Helper.VisioSupport.IsRenvarexShape(Me.Source) Then
			Dim blnContinue As Boolean = True
			Dim myVer As Version = Nothing
			Dim verComparer As Version

			' If the version cannot be read, an anticipated exception is reported and no upgrade
			' step runs.
			Try
				myVer = Me.ShapeVersion
			Catch objException As Exception
				gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("A Links Page Border could not be upgraded.", "There was a problem reading the Links Page Border's version.")
				blnContinue = False
			End Try

			If blnContinue Then
				verComparer = New Version(c_mstrLinksPageVersion2_2_1)
				' A result above zero means the shape is older than 2.2.1. For example, a 2.2.0
				' shape runs both steps, while a 2.2.1 shape skips this one and runs only the
				' 2.3.0 step. Each step runs only if the step before it succeeded.
				If verComparer.CompareTo(myVer) > 0 Then
					blnContinue = UpgradeLinksPageTo2_2_1()
				End If
			End If

			If blnContinue Then
				verComparer = New Version(c_mstrLinksPageVersion2_3_0)
				If verComparer.CompareTo(myVer) > 0 Then
					blnContinue = UpgradeLinksPageTo2_3_0()
				End If
			End If
		End If
	End Sub

	Private Function UpgradeLinksPageTo2_2_1() As Boolean
		Dim blnReturn As Boolean = False

		gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " + Me.Name + " From v2.2.0", ProcessNavigator.Common.Helper.ProcessNavigatorConstants.MessageStatus.trHigh)

		' Removes the ExternalFileName property and then stamps the new version.
		Me.Properties.DeleteProperty("ExternalFileName")
		Me.Properties("ShapeVersion").Value = c_mstrLinksPageVersion2_2_1

		blnReturn = True
		Return (blnReturn)
	End Function

	Private Function UpgradeLinksPageTo2_3_0() As Boolean
		Dim blnReturn As Boolean = False

		gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " + Me.Name + " From v2.2.1", ProcessNavigator.Common.Helper.ProcessNavigatorConstants.MessageStatus.trHigh)

		' This step only stamps the new version. No properties change.
		Me.Properties("ShapeVersion").Value = c_mstrLinksPageVersion2_3_0

		blnReturn = True
		Return (blnReturn)
	End Function

	Public Overrides ReadOnly Property ElementType() As ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeType
		Get
			Return (ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeType.trLinksPage)
		End Get
	End Property

	Friend Sub OutputTo(ByVal objGeneratedMapPage As MapPage)
		Dim objNewLinksPage As LinksPage

		' If no links page can be made with this style, LinksPageMasterNotFoundException is caught
		' and the page is created without a style instead.
		Try
			objNewLinksPage = objGeneratedMapPage.CreateLinksPage(Me.Name, Me.Style)
		Catch objException As LinksPageMasterNotFoundException
			objNewLinksPage = objGeneratedMapPage.CreateLinksPage(Me.Name)
		End Try
		' Stores the new page's ID here so this source element can be matched to its generated
		' copy.
		Me.GeneratedUniqueID = objNewLinksPage.UniqueID

		' tag with the source name of this links page
		If SourceName <> "" Then
			objNewLinksPage.SourceName = SourceName
		End If

	End Sub
#End Region

End Class
