' Wraps Visio styles and hyperlinks so that callers can read and write them in the same way,
' whether a live Visio document is loaded or the data came from solution XML. Style reads its
' values from cached fields in solution XML mode and otherwise from the Visio style's cells.
' Styles builds its keyed collection from the document's styles when constructed and keeps the
' keys in step when a style is renamed. Hyperlink wraps either a Visio hyperlink or plain fields,
' and each of its properties chooses between them by whether Source is Nothing. Style and Styles
' serialise themselves to solution XML fragments, while the two result classes only carry values
' fixed at construction.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Web
Imports Aspose.Cells
Imports Aspose.Diagram
Imports Microsoft.Office.Interop
Imports Renvarex.DataAccess.Diagram.Interfaces
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.FileSystemAccessProcessNavigatorPrefixStrings
Imports PN = Renvarex.ProcessNavigator.Common.ProcessObjects

#Region " Objects and Collections that wrap the Visio Objects and Collections "

#Region " Styles - Hyperlinks "

Partial Public Class Style
	Private Const c_mstrModuleName As String = "clsStyle"

	''' <summary>
	''' The live Visio style that the name and colour properties read and write when the map is not
	''' in solution XML mode.
	''' </summary>
	Private mstyleSource As Visio.Style
	''' <summary>
	''' The owning collection, needed so that a rename can re-key this style's entry there.
	''' </summary>
	Private mobjStyles As Styles
	Private mobjParentMap As Map

#Region " Private Constants "
	Private Const c_mstrLineColourCell As String = "LineColor"
	Private Const c_mstrTextColourCell As String = "Char.Color"
	Private Const c_mstrFillColourCell As String = "FillForegnd"
#End Region

#Region " XML Tag Constants "
	Friend Const c_strStyleTagName As String = "Style"
	Private Const c_strFillColourTagName As String = "FillColour"
	Private Const c_strNameTagName As String = "Name"
	Private Const c_strLineColourTagName As String = "LineColour"
	Private Const c_strTextColourTagName As String = "TextColour"
#End Region

#Region " Style Property. Values "
	Private mcolorFillColour As Color
	Private mcolorLineColour As Color
	Private mstrName As String
	Private mcolorTextColour As Color
#End Region

	''' <summary>
	''' In solution XML mode the cached field is returned, and otherwise the name comes straight
	''' from the Visio style.
	''' </summary>
	Public Property Name As String
		Get
			If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				Return mstrName
			Else : Return mstyleSource.Name
			End If
		End Get
		Set(ByVal strValue As String)
			' The old key is read through Me.Name before the Visio style is renamed, so the
			' collection entry moves from the old name to the new one; reversing these two lines
			' would look up the new name as the old key.
			mobjStyles.RenameKey(Me.Name, strValue)
			mstyleSource.Name = strValue
		End Set
	End Property

	''' <summary>
	''' When the Visio style does not include line formatting, the getter falls through without a
	''' Return, so the property yields the default empty Color, which SolutionXML2 writes as an
	''' empty element.
	''' </summary>
	Public Property LineColour As Color
		Get
			If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				Return mcolorLineColour
			Else
				If mstyleSource.IncludesLine Then
					Return GetColourFromVisioCell(c_mstrLineColourCell)
				End If
			End If
		End Get
		Set(ByVal colorNew As Color)
			' The style is switched to include line formatting first, otherwise the written colour
			' would not be part of the style.
			mstyleSource.IncludesLine = True
			SetCellToRGBColour(c_mstrLineColourCell, colorNew)
		End Set
	End Property

	''' <summary>
	''' Same pattern as LineColour: an empty Color is returned when the style does not include text
	''' formatting.
	''' </summary>
	Public Property TextColour As Color
		Get
			If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				Return mcolorTextColour
			Else
				If mstyleSource.IncludesText Then
					Return GetColourFromVisioCell(c_mstrTextColourCell)
				End If
			End If
		End Get
		Set(ByVal colorNew As Color)
			' Marks the style as carrying text formatting before the character colour cell is
			' written.
			mstyleSource.IncludesText = True
			SetCellToRGBColour(c_mstrTextColourCell, colorNew)
		End Set
	End Property

	''' <summary>
	''' Same pattern as LineColour: an empty Color is returned when the style does not include fill
	''' formatting.
	''' </summary>
	Public Property FillColour As Color
		Get
			If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				Return mcolorFillColour
			Else
				If mstyleSource.IncludesFill Then
					Return GetColourFromVisioCell(c_mstrFillColourCell)
				End If
			End If
		End Get
		Set(ByVal colorNew As Color)
			' Marks the style as carrying fill formatting before the fill foreground cell is
			' written.
			mstyleSource.IncludesFill = True
			SetCellToRGBColour(c_mstrFillColourCell, colorNew)
		End Set
	End Property

	''' <summary>
	''' Builds a Style element with FillColour, LineColour, Name and TextColour children in that
	''' order. Each colour is written as its signed ARGB integer, so opaque red gives -65536, and an
	''' empty colour gives an empty element.
	''' </summary>
	Friend ReadOnly Property SolutionXML2() As String
		Get
			' Need to generate XML for the following:
			'		FillColour
			'		LineColour
			'		Name
			'		TextColour

			Dim strReturn As StringBuilder
			Dim colorThis As Color

			strReturn = New StringBuilder
			strReturn.Append(GetXMLElementOpen(c_strStyleTagName))
			colorThis = Me.FillColour
			If colorThis.IsEmpty Then
				strReturn.Append(GetXMLElementEmpty(c_strFillColourTagName))
			Else
				strReturn.Append(GetXMLElement(c_strFillColourTagName, colorThis.ToArgb))
			End If
			' Resetting to Nothing gives an empty Color before the next property is read.
			colorThis = Nothing

			' LineColour
			colorThis = Me.LineColour
			If colorThis.IsEmpty Then
				strReturn.Append(GetXMLElementEmpty(c_strLineColourTagName))
			Else
				strReturn.Append(GetXMLElement(c_strLineColourTagName, colorThis.ToArgb))
			End If
			colorThis = Nothing

			' Name
			strReturn.Append(GetXMLElement(c_strNameTagName, Me.Name))

			' TextColour
			colorThis = Me.TextColour
			If colorThis.IsEmpty Then
				strReturn.Append(GetXMLElementEmpty(c_strTextColourTagName))
			Else
				strReturn.Append(GetXMLElement(c_strTextColourTagName, colorThis.ToArgb))
			End If
			colorThis = Nothing

			' Close Style
			strReturn.Append(GetXMLElementClose(c_strStyleTagName))

			Return strReturn.ToString
		End Get
	End Property

	''' <summary>
	''' Writes an RGB formula into the named cell, separating the arguments with the current
	''' culture's list separator. For R=255, G=128, B=0 and a comma separator the formula is
	''' =RGB(255,128,0); under a culture whose separator is a semicolon it becomes =RGB(255;128;0).
	''' </summary>
	Private Sub SetCellToRGBColour(ByVal strCellName As String, ByRef objColour As Color)
		Dim cultureLocal As System.Globalization.CultureInfo
		Dim textInfoLocal As System.Globalization.TextInfo
		Dim cellObj As Visio.Cell

		cultureLocal = System.Globalization.CultureInfo.CurrentCulture
		textInfoLocal = cultureLocal.TextInfo

		cellObj = mstyleSource.Cells(strCellName)
		VisioSupport.SetFormula(cellObj, "=RGB(" &
			objColour.R & textInfoLocal.ListSeparator &
			objColour.G & textInfoLocal.ListSeparator &
			objColour.B & ")", True)
	End Sub

	''' <summary>
	''' Reads the cell's result without unit conversion and uses it as an index into the document's
	''' colour table. The Color is then built from that entry's red, green and blue, so it is always
	''' fully opaque.
	''' </summary>
	Private Function GetColourFromVisioCell(ByVal strVisioCell As String) As Color
		Dim lngColourIndex As Integer
		Dim cellObj As Visio.Cell
		Dim colorVisio As Visio.Color
		Dim colorReturn As Color
		Dim shortRed As Short
		Dim shortGreen As Short
		Dim shortBlue As Short

		cellObj = mstyleSource.Cells(strVisioCell)
		lngColourIndex = cellObj.Result(Visio.VisUnitCodes.visNoCast)
		colorVisio = mstyleSource.Document.Colors.Item(lngColourIndex)
		colorReturn = New Color
		With colorVisio
			shortRed = .Red
			shortGreen = .Green
			shortBlue = .Blue
		End With
		colorReturn = Color.FromArgb(shortRed, shortGreen, shortBlue)
		Return colorReturn
	End Function

	Public ReadOnly Property ParentMap() As Map
		Get
			Return mobjParentMap
		End Get
	End Property

	''' <summary>
	''' Drops the references to the Visio style, the parent map and the owning collection.
	''' </summary>
	Private Sub Class_Terminate_Renamed()
		mstyleSource = Nothing
		mobjParentMap = Nothing
		mobjStyles = Nothing
	End Sub

	''' <summary>
	''' Only stores references and reads nothing, so every property value is fetched live when it is
	''' asked for.
	''' </summary>
	Friend Sub New(ByRef styleObj As Visio.Style, ByRef objParentMap As Map, ByRef objStyles As Styles)
		Me.mobjParentMap = objParentMap
		Me.mobjStyles = objStyles
		Me.mstyleSource = styleObj
	End Sub
End Class

Partial Public Class Styles
	Implements IEnumerable

	' The name of this module for error reporting purposes
	Private Const c_mstrModuleName As String = "clsStyles"
	''' <summary>
	''' The map whose document supplies the Visio styles collection; each wrapped Style is given the
	''' same map.
	''' </summary>
	Private mobjParentMap As Map

	' The collection of Style objects
	Private mencStyles As Helper.Encyclopaedia

	' The Visio Styles collection for that Document
	Private mVisioStylesObj As Visio.Styles

	Public ReadOnly Property ParentMap() As Map
		Get
			Return mobjParentMap
		End Get
	End Property

	Private Sub Class_Initialize_Renamed()
		Me.mencStyles = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia
	End Sub

	''' <summary>
	''' Fills the wrapper collection at construction time, so styles that are added to the Visio
	''' document later by other means are not seen unless they go through Add.
	''' </summary>
	Friend Sub New(ByRef objParentMap As Map)
		MyBase.New
		Class_Initialize_Renamed
		mobjParentMap = objParentMap
		Me.mencStyles = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia
		mVisioStylesObj = mobjParentMap.Document.Styles
		If mVisioStylesObj.Count > 0 Then
			Dim styleItem As PN.Style
			Dim objStyle As Visio.Style
			' Visio collections are 1-based, so the loop runs from 1 to Count inclusive, and each
			' wrapper is keyed by the style's name as Visio reports it.
			For i As Integer = 1 To mVisioStylesObj.Count
				objStyle = mVisioStylesObj.Item(i)
				styleItem = New PN.Style(objStyle, ParentMap, Me)
				Me.mencStyles.Add(styleItem, styleItem.Name)
				styleItem = Nothing
				objStyle = Nothing
			Next i
		End If
	End Sub

	Private Sub Class_Terminate_Renamed()
		Me.mencStyles = Nothing
		mobjParentMap = Nothing
		mVisioStylesObj = Nothing
	End Sub

	''' <summary>
	''' Enumeration is delegated to the Encyclopaedia, so For Each over Styles yields the wrapped
	''' Style objects.
	''' </summary>
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator
		Return Me.mencStyles.GetEnumerator
	End Function

	Public Function Exists(ByVal strName As String) As Boolean
		Return Me.mencStyles.Contains(strName)
	End Function

	''' <summary>
	''' Asking for a name that already exists returns the existing wrapper, so repeating a call
	''' never creates a second Visio style.
	''' </summary>
	Public Function Add(ByVal strName As String) As PN.Style
		Dim objStyle As Visio.Style
		Dim pgItem As PN.Style

		If Me.Exists(strName) Then
			Return Me.Item(strName)
		Else
			' In the Visio Styles.Add call the empty string means no base style, and the three
			' zeros mean the new style includes no text, line or fill formatting until a colour
			' setter switches one on.
			objStyle = mVisioStylesObj.Add(strName, "", 0, 0, 0)
			pgItem = New PN.Style(objStyle, Me.ParentMap, Me)
			Me.mencStyles.Add(pgItem, pgItem.Name)
			Add = pgItem
			pgItem = Nothing
			objStyle = Nothing
		End If
	End Function

	''' <summary>
	''' An unknown name returns Nothing rather than raising an error, so callers must check the
	''' result.
	''' </summary>
	Public Default ReadOnly Property Item(ByVal strName As String) As Style
		Get
			If Me.Exists(strName) Then
				Return CType(mencStyles.Item(strName), PN.Style)
			Else
				Return Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property Count() As Integer
		Get
			Count = Me.mencStyles.Count
		End Get
	End Property

#Region " Solution XML Functions "
	''' <summary>
	''' An empty collection produces a single empty Styles element. Otherwise each style's own
	''' fragment is wrapped in Styles open and close tags, in enumeration order.
	''' </summary>
	Friend ReadOnly Property SolutionXML2() As String
		Get
			Dim pgItem As PN.Style
			Dim strReturn As StringBuilder

			strReturn = New StringBuilder

			If mencStyles.Count = 0 Then
				strReturn.Append(GetXMLElementEmpty(c_strStylesTagName))
			Else
				strReturn.Append(GetXMLElementOpen(c_strStylesTagName))
				For Each pgItem In mencStyles
					strReturn.Append(pgItem.SolutionXML2)
				Next pgItem
				strReturn.Append(GetXMLElementClose(c_strStylesTagName))
			End If

			Return strReturn.ToString
		End Get
	End Property
	Private Const c_strStylesTagName As String = "Styles"
#End Region

	''' <summary>
	''' Only the wrapper entry is removed, since mVisioStylesObj is not touched here. An unknown
	''' name is ignored.
	''' </summary>
	Public Sub Remove(ByVal strName As String)
		If Me.Exists(strName) Then
			Me.mencStyles.Remove(strName)
		End If
	End Sub

	''' <summary>
	''' Called from Style.Name before the Visio style itself is renamed.
	''' </summary>
	Friend Sub RenameKey(ByVal strOldKey As String, ByVal strNewKey As String)
		Me.mencStyles.RenameKey(strOldKey, strNewKey)
	End Sub

End Class

''' <summary>
''' Wraps a shape hyperlink that is held either as a live Visio hyperlink or as plain fields when no
''' Visio document is open. Source decides which of the two each property uses.
''' </summary>
Public Class Hyperlink : Implements IHyperlink

	' The hyperlink from the original shape
	Private mhlinkObj As Visio.Hyperlink

	' The Hyperlinks collection which owns this hyperlink
	Private _owner As Hyperlinks

	' The properties
	Private mstrAddress As String = ""
	Private mstrDescription As String = ""
	Private mstrName As String = ""
	Private mblnNewWindow As Boolean = False
	Private mstrSubAddress As String = ""
       Private mstrExtraInfo As String = ""

#Region " XML Tag Constants "
       Friend Const c_strHyperlinkTagName As String = "Hyperlink"
#Region " Property XML Tag Constants "
       Private Const c_strAddressTagName As String = "Address"
       Private Const c_strHTMLAddressTagName As String = "HTMLAddress" ' new version 4.1.8
       Private Const c_strDescriptionTagName As String = "Description"
	Private Const c_strNewWindowTagName As String = "NewWindow"
       Private Const c_strNameTagName As String = "Name"
       Private Const c_strSubAddressTagName As String = "SubAddress"
       Private Const c_strExtraInfoTagName As String = "ExtraInfo"
#End Region
#End Region

	''' <summary>
	''' Live mode: every property goes through the Visio hyperlink.
	''' </summary>
	Friend Sub New(owner As Hyperlinks, ByRef hlinkObj As Visio.Hyperlink)
		Me._owner = owner
		Me.mhlinkObj = hlinkObj
	End Sub

	''' <summary>
	''' Detached mode filled from solution XML. The node's own namespace is registered under the
	''' visio prefix so the UseVisioXMLNamespace selectors resolve, and any child element that is
	''' missing leaves its field at "" or False.
	''' </summary>
	Friend Sub New(owner As Hyperlinks, xmlnodeHyperlink As Xml.XmlNode, solutionXmlInterface As SolutionXmlFileInterface)
		Dim xmlnodeThis As Xml.XmlNode
		Dim xmlnsmThis As Xml.XmlNamespaceManager

		Me._owner = owner
		xmlnsmThis = New Xml.XmlNamespaceManager(xmlnodeHyperlink.OwnerDocument.NameTable)
		xmlnsmThis.AddNamespace("visio", xmlnodeHyperlink.NamespaceURI)

		' Address
		xmlnodeThis = xmlnodeHyperlink.SelectSingleNode(UseVisioXMLNamespace(c_strAddressTagName), xmlnsmThis)
		If xmlnodeThis IsNot Nothing Then
			mstrAddress = solutionXmlInterface.XmlDecodeString(xmlnodeThis.InnerText)
		End If

		' SubAddress
		xmlnodeThis = xmlnodeHyperlink.SelectSingleNode(UseVisioXMLNamespace(c_strSubAddressTagName), xmlnsmThis)
		If xmlnodeThis IsNot Nothing Then
			mstrSubAddress = solutionXmlInterface.XmlDecodeString(xmlnodeThis.InnerText)
		End If

		' ExtraInfo
		xmlnodeThis = xmlnodeHyperlink.SelectSingleNode(UseVisioXMLNamespace(c_strExtraInfoTagName), xmlnsmThis)
		If xmlnodeThis IsNot Nothing Then
			mstrExtraInfo = solutionXmlInterface.XmlDecodeString(xmlnodeThis.InnerText)
		End If

		' Description
		xmlnodeThis = xmlnodeHyperlink.SelectSingleNode(UseVisioXMLNamespace(c_strDescriptionTagName), xmlnsmThis)
		If xmlnodeThis IsNot Nothing Then
			mstrDescription = solutionXmlInterface.XmlDecodeString(xmlnodeThis.InnerText)
		End If

		' Name
		xmlnodeThis = xmlnodeHyperlink.SelectSingleNode(UseVisioXMLNamespace(c_strNameTagName), xmlnsmThis)
		If xmlnodeThis IsNot Nothing Then
			mstrName = solutionXmlInterface.XmlDecodeString(xmlnodeThis.InnerText)
		End If

		' NewWindow
		xmlnodeThis = xmlnodeHyperlink.SelectSingleNode(UseVisioXMLNamespace(c_strNewWindowTagName), xmlnsmThis)
		If xmlnodeThis IsNot Nothing Then
			' CBool accepts True/False or numeric text; any other text raises InvalidCastException
			' and stops construction.
			mblnNewWindow = CBool(xmlnodeThis.InnerText)
		End If
	End Sub

       ''' <summary>
       ''' Detached mode from explicit values; Name and NewWindow keep their defaults of "" and
       ''' False.
       ''' </summary>
       Friend Sub New(owner As Hyperlinks, strAddress As String, strSubAddress As String, strDescription As String, extraInfo As String)
           Me._owner = owner
           mstrAddress = strAddress
           mstrSubAddress = strSubAddress
           mstrDescription = strDescription
           mstrExtraInfo = extraInfo
       End Sub

       ''' <summary>
       ''' Not used by this class's own properties; it is only passed on to the target collection's
       ''' Add in OutputTo.
       ''' </summary>
       Public CrossLibraryOPC As Boolean = False

       Public Property Address As System.String Implements IHyperlink.Address
           Get
               If Source Is Nothing Then

                   ' is originating from network path when Visio Document is closed
                   Return mstrAddress
               Else

                   Return mhlinkObj.Address
               End If
           End Get
           Set(value As String)
               ' A nested call to this setter while one is already in progress returns without
               ' doing anything.
               If setterLocked Then Exit Property
               setterLocked = True

               ' is originating from network path when Visio Document is closed
               If Source Is Nothing Then
                   mstrAddress = value
               Else
                   mhlinkObj.Address = value
               End If
               setterLocked = False

           End Set
       End Property
       ''' <summary>
       ''' Re-entrancy flag for the Address setter.
       ''' </summary>
       Dim setterLocked As Boolean

       Public Property Description As System.String Implements IHyperlink.Description
           Get
               If Source Is Nothing Then
                   Return mstrDescription

               Else

                   Return mhlinkObj.Description
               End If
           End Get
           Set(value As String)
               If Source Is Nothing Then

                   ' is originating from network path when Visio Document is closed
                   mstrDescription = value
               Else

                   mhlinkObj.Description = value
               End If
           End Set
       End Property

       ''' <summary>
       ''' Visio stores NewWindow as a Short: CShort(True) writes -1, and CBool reads any non-zero
       ''' value back as True.
       ''' </summary>
       Public Property NewWindow() As Boolean
		Get
               If Source Is Nothing Then

                   ' is originating from network path when Visio Document is closed
                   Return mblnNewWindow
               Else

                   Return CBool(mhlinkObj.NewWindow)
               End If
           End Get
		Set(ByVal Value As Boolean)
               If Source Is Nothing Then

                   ' is originating from network path when Visio Document is closed
                   mblnNewWindow = Value
               Else

                   mhlinkObj.NewWindow = CShort(Value)
               End If
		End Set
	End Property

       Public Property Name As System.String
           Get
               If Source Is Nothing Then

                   ' is originating from network path when Visio Document is closed
                   Return mstrName
               Else

                   Return mhlinkObj.Name
               End If
           End Get
           Set(value As String)
               If Source Is Nothing Then

                   ' is originating from network path when Visio Document is closed
                   mstrName = value
               Else

                   mhlinkObj.Name = value
               End If
           End Set
       End Property

       Public Property SubAddress As System.String Implements IHyperlink.SubAddress
           Get
               If Source Is Nothing Then

                   ' is originating from network path when Visio Document is closed
                   Return mstrSubAddress
               Else

                   Return mhlinkObj.SubAddress
               End If
           End Get
           Set(value As String)
               ' Same re-entrancy guard as Address, with its own flag, so setting Address does not
               ' block SubAddress.
               If setterSubAddressLocked Then Exit Property
               setterSubAddressLocked = True

               ' is originating from network path when Visio Document is closed
               If Source Is Nothing Then
                   mstrSubAddress = value
               Else
                   mhlinkObj.SubAddress = value
               End If
               setterSubAddressLocked = False

           End Set
       End Property
       Dim setterSubAddressLocked As Boolean

	''' <summary>
	''' The getter returns early from the field when detached; the setter uses the same guard
	''' pattern as Address.
	''' </summary>
	Public Property ExtraInfo() As System.String Implements IHyperlink.ExtraInfo
		Get
			If Source Is Nothing Then
				Return mstrExtraInfo
			End If

			Return mhlinkObj.ExtraInfo
		End Get
		Set(ByVal Value As String)
			If setterExtraInfoLocked Then Exit Property
			setterExtraInfoLocked = True
			If Source Is Nothing Then
				mstrExtraInfo = Value
			Else
				mhlinkObj.ExtraInfo = Value
			End If
			setterExtraInfoLocked = False
		End Set
	End Property
	Dim setterExtraInfoLocked As Boolean

	''' <summary>
	''' Does nothing for a detached hyperlink. For a live one it removes the hyperlink from the
	''' Visio shape and then releases the COM reference.
	''' </summary>
	Public Sub Delete()
		If Source IsNot Nothing Then
			mhlinkObj.Delete()
			VisioSupport.NullAndRelease(mhlinkObj)
		End If
	End Sub

	''' <summary>
	''' Copies this hyperlink into another collection through its Add. Name is set afterwards
	''' because Add takes no name.
	''' </summary>
	Friend Sub OutputTo(ByVal objGeneratedHyperlinks As Hyperlinks)
		Dim objHyperlink As PN.Hyperlink

		objHyperlink = objGeneratedHyperlinks.Add(Me.Address, Me.SubAddress, Me.Description, Me.NewWindow, Me.CrossLibraryOPC, Me.ExtraInfo)
		objHyperlink.Name = Me.Name

	End Sub

	'
	' Solution XML create Function
	'
	Friend Default ReadOnly Property SolutionXML2(ByVal shapeUpdateHyperlinks As Boolean, ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
		Get
			Dim strReturn As New System.Text.StringBuilder()
			Dim strAddress As String
			Dim sbtextHTMLAddress As String = Nothing
               ' For save types beyond trVDX an HTML address is also worked out. It is built from
               ' the multi-map root, the intranet path and the HTML file name derived from the
               ' owning page's document and page name.
               If intSolutionXMLSaveType > ProcessNavigatorConstants.enumSolutionXMLSaveType.trVDX Then
                   Dim mdRoot As String = ProcessNavigatorSupport.MultiMapRoot(True)
                   Dim inet As String = ProcessNavigatorSupport.Intranet(True)
                   Dim strHTMLFileName As String = GetHTMLFileNameFromVSD(mdRoot, inet, OwnerHyperlinks.OwnerShape.PageBase.ParentDocumentBase.FullPathAndFileName, OwnerHyperlinks.OwnerShape.PageBase.Name)
                   Dim enumRegisteredVisioVersion As VisioSupport.enumVisioVersion
                   Dim blnUseSubFolder As Boolean

                   ' Aspose documents use an unknown Visio version and always a subfolder. For
                   ' Visio, a live document supplies its own major version, and otherwise the
                   ' registered Visio version is used. If the engine is neither, the version stays
                   ' at its default and no subfolder is used.
                   If OwnerHyperlinks.OwnerShape.PageBase.ParentDocumentBase.EngineName = "Aspose" Then
                       enumRegisteredVisioVersion = VisioSupport.enumVisioVersion.trUnknown
                       blnUseSubFolder = True

                   ElseIf OwnerHyperlinks.OwnerShape.PageBase.ParentDocumentBase.EngineName = "Visio" Then
                       If OwnerHyperlinks.OwnerShape.PageBase.ParentDocumentBase.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                           enumRegisteredVisioVersion = CInt([Enum].Parse(GetType(VisioSupport.enumVisioVersion), CStr(OwnerHyperlinks.OwnerShape.PageBase.ParentDocumentBase.EngineVersion.Major)))
                       Else
                           enumRegisteredVisioVersion = VisioSupport.GetRegisteredVisioVersion
                       End If
                       blnUseSubFolder = VisioSupport.GetHTMLUseSubFolder(enumRegisteredVisioVersion)
                   End If


                   ' The owning page works out the shape's HTML hyperlink address, and
                   ' shapeUpdateHyperlinks is passed on to it. The last argument tells it whether
                   ' the multi-map root is a UNC path.
                   sbtextHTMLAddress = OwnerHyperlinks.OwnerShape.PageBase.UpdateShapeHyperlink(Me, mdRoot, inet, strHTMLFileName, shapeUpdateHyperlinks, enumRegisteredVisioVersion, blnUseSubFolder,
                                                FileSupport.IsUNCPath(mdRoot))
               End If

			' Name is written both as an attribute of the Hyperlink element and again as a child
			' element below.
			strReturn.Append(GetXMLElementOpenWithAttributes(c_strHyperlinkTagName, c_strNameTagName, Me.Name))

			strAddress = Me.Address
			If Not IsNothing(strAddress) = True Then
				' Remove any "" from strAddress as this was breaking network path to HTM file on export
				strAddress = strAddress.Replace("""", "")
			End If

			' Children are written as Address, Description, Name, NewWindow, SubAddress, then
			' HTMLAddress for newer save types, then ExtraInfo. The XML constructor selects them
			' by name, so the order does not matter to it, and it does not read HTMLAddress back.
			strReturn.Append(GetXMLElement(c_strAddressTagName, strAddress))
			strReturn.Append(GetXMLElement(c_strDescriptionTagName, Me.Description))
			strReturn.Append(GetXMLElement(c_strNameTagName, Me.Name))
			strReturn.Append(GetXMLElement(c_strNewWindowTagName, Me.NewWindow))
			strReturn.Append(GetXMLElement(c_strSubAddressTagName, Me.SubAddress))

               'HTMLAddress Node
               If intSolutionXMLSaveType > ProcessNavigatorConstants.enumSolutionXMLSaveType.trVDX Then strReturn.Append(GetXMLElement(c_strHTMLAddressTagName, sbtextHTMLAddress))

               strReturn.Append(GetXMLElement(c_strExtraInfoTagName, Me.ExtraInfo))

			strReturn.Append(GetXMLElementClose(c_strHyperlinkTagName))
			Return strReturn.ToString
		End Get
	End Property


       ''' <summary>
       ''' Nothing for hyperlinks built from XML or from explicit values; every property checks this
       ''' to choose between the Visio object and the fields.
       ''' </summary>
       Friend ReadOnly Property Source() As Visio.Hyperlink
           Get
               Return Me.mhlinkObj
           End Get
       End Property

	Public ReadOnly Property OwnerHyperlinks As Hyperlinks
		Get
			Return Me._owner
		End Get
	End Property

End Class

''' <summary>
''' This class defines a result from a GetMatchedDeliverablePairs function
''' in PageBase.
''' 
''' 4.1.17 - Moved to the Map level
''' 
''' </summary>
Partial Public Class MatchedDeliverablePair
	''' <summary>
	''' The number the caller gave this pair, stored as passed.
	''' </summary>
	Private mintNumber As Integer
	Private mobjInputDeliverable As Deliverable
	Private mobjOutputDeliverable As Deliverable
	Private Const c_strModuleName As String = "MatchedDeliverablePair"

	Public ReadOnly Property InputDeliverable() As ProcessObjects.Deliverable
		Get
			Return mobjInputDeliverable
		End Get
	End Property

	Public ReadOnly Property OutputDeliverable() As ProcessObjects.Deliverable
		Get
			Return mobjOutputDeliverable
		End Get
	End Property

	Public ReadOnly Property Number() As Integer
		Get
			Return mintNumber
		End Get
	End Property

	''' <summary>
	''' All three values are fixed here and exposed read-only. The constructor is Friend, so pairs
	''' can only be created inside this assembly.
	''' </summary>
	Friend Sub New(intNumber As Integer, objInputDeliverable As Deliverable, objOutputDeliverable As Deliverable)
		Me.mintNumber = intNumber
		Me.mobjInputDeliverable = objInputDeliverable
		Me.mobjOutputDeliverable = objOutputDeliverable
	End Sub
End Class

''' <summary>
''' Pairs a file path with the IOException raised for it. Both values are set once in the Friend
''' constructor and only read afterwards.
''' </summary>
Public Class MatchedDeliverablePairsLockedFile
	Private mstrFullPathAndFileName As String
	Private mexIOException As IOException

	Friend Sub New(strFullPathAndFileName As String, exIOException As IOException)
		Me.mstrFullPathAndFileName = strFullPathAndFileName
		Me.mexIOException = exIOException
	End Sub

	Public ReadOnly Property FullPathAndFileName As String
		Get
			Return Me.mstrFullPathAndFileName
		End Get
	End Property

	Public ReadOnly Property IOException As IOException
		Get
			Return mexIOException
		End Get
	End Property
End Class

#End Region

#End Region
