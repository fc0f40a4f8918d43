' Wraps one diagram shape for the process model, and keeps its size, position, name, IDs,
' hyperlinks and custom properties. The shape can be bound to a live Visio shape, or it can be a
' shape not yet drawn, where Source is Nothing. With a bound shape, the string properties read and
' write the cached Visio cells directly. Without one, they fall back to private backing fields.
' Properties, hyperlinks and DataAccessSource are created lazily or by the XML initialisers. Those
' initialisers reach the document and page through ParentDocBase and PageBase, so the constructor
' that was used decides which of them work.
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.DataAccess.VisioFileInterface
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Public MustInherit Class ShapeBase

	''' <summary>
	''' These are the names of the single-hyperlink elements that InitialiseHyperlinksFromXMLNode
	''' reads when a shape node has no Hyperlinks element.
	''' </summary>
	Protected Const c_strHyperlinkAddressTagName As String = "HyperlinkAddress"
	Protected Const c_strHyperlinkSubAddressTagName As String = "HyperlinkSubAddress"

       ''' <summary>
       ''' The constructors set these fields. The shape-only constructor leaves both as Nothing, and
       ''' the DocumentBase constructor leaves the page as Nothing.
       ''' </summary>
       Private mObjParentDocBase As DocumentBase
       Private mObjPageBase As PageBase

       ''' <summary>
       ''' Initialise caches these cells once, and the size and position properties then read and
       ''' write them. While the shape is Nothing, the string fields below hold those values
       ''' instead.
       ''' </summary>
       Private mshpSource As Visio.Shape
       Private mcelHeight As Visio.Cell
	Private mcelWidth As Visio.Cell
	Private mcelPinX As Visio.Cell
	Private mcelPinY As Visio.Cell
	Private mcelRounding As Visio.Cell

       ''' <summary>
       ''' This field is Protected so that derived classes can fill it. Otherwise it is set lazily
       ''' by Properties or eagerly by InitialisePropertiesFromSolutionXML.
       ''' </summary>
       Protected mobjProperties As Properties

       Private mobjHyperlinks As Hyperlinks
	Private mstrUniqueID, mstrVisioShapeID As String
       Private mstrName, mstrSourceName As String
       ''' <summary>
       ''' These fields are used only while Source is Nothing. Once a shape is bound, the getters
       ''' read the cells, and the setters write to the cells and ignore these fields.
       ''' </summary>
       Private mstrHeight, mstrWidth, mstrPinX, mstrPinY As String

       Public MustOverride ReadOnly Property GlobalUniqueID As String

       ''' <summary>
       ''' Use this for a shape not yet backed by Visio. Source stays Nothing, so every property
       ''' uses its backing field, and the hyperlink collection starts empty of Visio hyperlinks.
       ''' objPageBase must not be Nothing, because its parent document is read here.
       ''' </summary>
       Protected Sub New(objPageBase As PageBase)
           MyBase.New()

           mObjPageBase = objPageBase
           mObjParentDocBase = objPageBase.ParentDocumentBase

           'Only adding new shapes
           mobjHyperlinks = New Hyperlinks(Me)

       End Sub

       Protected Sub New(shpObj As Visio.Shape, objPageBase As PageBase)
           Initialise(shpObj)
           mObjPageBase = objPageBase
           mObjParentDocBase = objPageBase.ParentDocumentBase
       End Sub
       ''' <summary>
       ''' PageBase stays Nothing here, so DataAccessSource and InitialisePropertiesFromSolutionXML
       ''' cannot be used on an instance built this way, since both go through PageBase.
       ''' </summary>
       Protected Sub New(shpObj As Visio.Shape, objDocumentBase As DocumentBase)
           Initialise(shpObj)
           mObjParentDocBase = objDocumentBase
       End Sub
       Protected Sub New(shpObj As Visio.Shape)
           Initialise(shpObj)
       End Sub

       ''' <summary>
       ''' Caches the five cells by their names, then wraps the Visio shape's own hyperlinks, so
       ''' later reads reuse these cell objects instead of looking them up again.
       ''' </summary>
       Private Sub Initialise(shpObj As Visio.Shape)
           mshpSource = shpObj
           mcelHeight = shpObj.Cells("Height")
           mcelWidth = shpObj.Cells("Width")
           mcelPinX = shpObj.Cells("PinX")
           mcelPinY = shpObj.Cells("PinY")
           mcelRounding = shpObj.Cells("Rounding")

           mobjHyperlinks = New Hyperlinks(Me, mshpSource.Hyperlinks)

           ' Only a shape that carries User.visDGDisplayFormat is scanned. The loop covers direct
           ' subshapes only and runs from 1 to Count, because Visio collections are 1-based.
           If Source.CellExistsU("User.visDGDisplayFormat", Visio.VisExistsFlags.visExistsAnywhere) Then
               Dim shpCallout As Visio.Shape = Nothing
               Dim celCallout As Visio.Cell = Nothing
               For i As Integer = 1 To Source.Shapes.Count
                   shpCallout = Source.Shapes(i)
                   If shpCallout.CellExistsU("User.visDGCalloutItem", Visio.VisExistsFlags.visExistsAnywhere) Then
                       'The callout is part of the DG
                       'Lock its text and send it to the back
                       celCallout = shpCallout.Cells("LockTextEdit")
                       ' FormulaForce writes the value even into a guarded cell, so the text lock
                       ' holds whatever formula the cell had before.
                       celCallout.FormulaForce = "=1"
                       shpCallout.SendToBack()
                   End If
               Next
           End If

       End Sub

       Public ReadOnly Property Source As Visio.Shape
           Get
               Return mshpSource
           End Get
       End Property

       Private _dataAccessSource As DataAccess.Entities.Diagram.Shape = Nothing
       ''' <summary>
       ''' On the first read, the value is looked up in the page's data-access shapes using UniqueID
       ''' parsed as a Guid, then cached. A UniqueID that is not a GUID string makes New Guid throw.
       ''' The Friend setter lets the assembly supply the value and skip the lookup.
       ''' </summary>
       Public Property DataAccessSource As DataAccess.Entities.Diagram.Shape
           Get
               If _dataAccessSource Is Nothing Then
                   Dim viDataAccessPage As Renvarex.DataAccess.Entities.Diagram.Page = PageBase.DataAccessSource
                   _dataAccessSource = viDataAccessPage.Shapes(New Guid(UniqueID))
               End If
               Return _dataAccessSource
           End Get
           Friend Set(value As DataAccess.Entities.Diagram.Shape)
               _dataAccessSource = value
           End Set
       End Property

       ''' <summary>
       ''' This is the Visio shape name, which is separate from Name below, since Name holds the
       ''' shape's text.
       ''' </summary>
       Public Property SourceName As String
           Get
               If Source Is Nothing Then
                   Return mstrSourceName
               Else
                   Return Source.Name
               End If
           End Get
           Set(value As String)
               If Source Is Nothing Then
                   mstrSourceName = value
               Else
                   Source.Name = value
               End If
           End Set
       End Property

	''' <summary>
	''' This goes through the default indexer, so it returns 0 when no Visio shape is bound.
	''' </summary>
	Public ReadOnly Property HeightInMillimeters As Double
		Get
			Return Me("Height")
		End Get
	End Property

       ''' <summary>
       ''' Reads the result as text in the cell's own units (visNoCast), for example "20 mm". The
       ''' setter prefixes "=", so "30 mm" is written as the formula "=30 mm".
       ''' </summary>
       Public Property Height As String
           Get
               If Source Is Nothing Then
                   Return mstrHeight
               Else
                   Return mcelHeight.ResultStr(Visio.VisUnitCodes.visNoCast)
               End If
           End Get
           Set(value As String)
               If Source Is Nothing Then
                   mstrHeight = value
               Else
                   mcelHeight.Formula = "=" & value
               End If
           End Set
       End Property

	''' <summary>
	''' Only the first hyperlink (index 1) is used. With no hyperlinks, reading gives "", and
	''' writing adds a hyperlink with this address and empty other fields.
	''' </summary>
	Public Overridable Property HyperlinkAddress As String
		Get
			Dim strRetVal As String = ""
			If Me.Hyperlinks.Count > 0 Then
				strRetVal = Me.Hyperlinks(1).Address
			End If
			Return strRetVal
		End Get
		Set(value As String)
			If Me.Hyperlinks.Count > 0 Then
				Me.Hyperlinks(1).Address = value
			Else
				Me.Hyperlinks.Add(value, "", "", False, False, "")
			End If
		End Set
	End Property

	Public ReadOnly Property Hyperlinks As Hyperlinks
		Get
			Return mobjHyperlinks
		End Get
	End Property

	''' <summary>
	''' Follows the same rule as HyperlinkAddress. When no hyperlink exists, a new one is added with
	''' an empty address and this sub-address.
	''' </summary>
	Public Overridable Property HyperlinkSubAddress As String
		Get
			Dim strRetVal As String = ""
			If Me.Hyperlinks.Count > 0 Then
				strRetVal = Me.Hyperlinks(1).SubAddress
			End If
			Return strRetVal
		End Get
		Set(value As String)
			If Me.Hyperlinks.Count > 0 Then
				Me.Hyperlinks(1).SubAddress = value
			Else
				Me.Hyperlinks.Add("", value, "", False, False, "")
			End If
		End Set
	End Property

	''' <summary>
	''' Returns the shape text, not the Visio shape name. Nothing is turned into "", so callers
	''' always receive a string.
	''' </summary>
	Public Overridable Property Name As String
		Get
			Dim strReturnValue As String = ""
			If Source Is Nothing Then
				strReturnValue = mstrName
			Else
				strReturnValue = Me.Source.Text
			End If
			If strReturnValue Is Nothing Then
				strReturnValue = ""
			End If
			Return strReturnValue
		End Get
		Set(value As String)
			If Source Is Nothing Then
				mstrName = value
			Else
				If Source IsNot Nothing Then
					Try
						Source.Text = value
					Catch ex As COMException
						' For the two listed COM error codes, the failure is reported through the
						' model's event progress, with the current text in place of %Element, and
						' the setter returns normally. Any other exception is rethrown.
						Select Case ex.ErrorCode
                               Case &H86DB089A, &H86DB103F
                                   gProcessModel.EventProgress.RaiseUnanticipatedException(Replace("The %Element name could not be set as it is read only", "%Element", Source.Text), ex)
                               Case Else
                                   Throw ex
                           End Select
					Catch ex As Exception
						Throw ex
					End Try


				End If

			End If
		End Set
	End Property

       ''' <summary>
       ''' PageX and PageY use the PinX and PinY cells, which hold the shape's pin position on the
       ''' page, with the same read and write rules as Height.
       ''' </summary>
       Public Property PageX As String
           Get
               If Source Is Nothing Then
                   Return mstrPinX
               Else
                   Return mcelPinX.ResultStr(Visio.VisUnitCodes.visNoCast)
               End If
           End Get
           Set(value As String)
               If Source Is Nothing Then
                   mstrPinX = value
               Else
                   mcelPinX.Formula = "=" & value
               End If
           End Set
       End Property

	Public ReadOnly Property PageYAsDouble As Double
		Get
			' Worked out from PageY on every read, so a moved shape gives its new position.
			' Only the number before the first space is used, e.g. "85 mm" gives 85. With no
			' space, or a failed conversion, the value is 0.
			Dim dblPageYAsDouble As Double = 0.0
			Try
				If PageY.Contains(" ") = True Then
					Dim strPart() As String = PageY.Split(" "c)
					dblPageYAsDouble = strPart(0)
				End If
			Catch ex As Exception
				'Do nothing
			End Try
			Return dblPageYAsDouble
		End Get
	End Property

	Public ReadOnly Property PageXAsDouble As Double
		Get
			' Worked out on every read with the same parsing as PageYAsDouble, e.g. "40 mm"
			' gives 40.
			Dim dblPageXAsDouble As Double = 0.0
			Try
				If PageX.Contains(" ") = True Then
					Dim strPart() As String = PageX.Split(" "c)
					dblPageXAsDouble = strPart(0)
				End If
			Catch ex As Exception
				'Do nothing
			End Try
			Return dblPageXAsDouble
		End Get
	End Property

	Public Property PageY As String
		Get
			If Source Is Nothing Then
				Return mstrPinY
			Else
				Return mcelPinY.ResultStr(Visio.VisUnitCodes.visNoCast)
			End If
		End Get
		Set(value As String)
			If Source Is Nothing Then
				mstrPinY = value
			Else
				mcelPinY.Formula = "=" & value
			End If
		End Set
	End Property

	Friend ReadOnly Property PageBase As PageBase
		Get
               Return mObjPageBase
           End Get
       End Property

	Friend Overridable ReadOnly Property ParentDocBase As DocumentBase
		Get
               Return mObjParentDocBase
           End Get
       End Property

       ''' <summary>
       ''' Built on the first read. For trVisio documents it wraps the Visio shape, and it stays
       ''' Nothing if there is no shape. For any other source it calls the document's
       ''' LoadPropertiesFromVDX and returns mobjProperties as it stands after that call. Once the
       ''' field is set, later reads return it without rebuilding.
       ''' </summary>
       Public ReadOnly Property Properties As Properties
		Get
			If mobjProperties Is Nothing Then
				If ParentDocBase.SourceType = Common.Helper.ProcessNavigatorConstants.enumObjMode.trVisio Then
					If Source IsNot Nothing Then
						mobjProperties = New Properties(Source, Me)
                       End If
                   Else
                       ParentDocBase.LoadPropertiesFromVDX()
                   End If
               End If
			Return mobjProperties
		End Get
	End Property

	''' <summary>
	''' Builds a new dictionary on every read, keyed and sorted by property name. Two properties
	''' with the same name make Add throw an ArgumentException.
	''' </summary>
	Public ReadOnly Property PropertiesAsSortedDictionary As SortedDictionary(Of String, [Property])
		Get
			Dim osldPropertiesForTable As New SortedDictionary(Of String, [Property])
			For Each objProperty As [Property] In Properties
				osldPropertiesForTable.Add(objProperty.Name, objProperty)
			Next
			Return osldPropertiesForTable
		End Get
	End Property

	''' <summary>
	''' This is the default indexer, so Me("Height") calls it. Results are always converted to
	''' millimetres, so a width of 1 inch gives 25.4. An unknown cell name or an unbound shape gives
	''' 0.
	''' </summary>
	Protected Default ReadOnly Property CellValueInMillimeters(strCellName As String) As Double
		Get
			Dim dblReturn As Double = 0
			If Me.Source IsNot Nothing Then
				Select Case strCellName
					Case "Width"
						dblReturn = mcelWidth.Result(Visio.VisUnitCodes.visMillimeters)
					Case "Height"
						dblReturn = mcelHeight.Result(Visio.VisUnitCodes.visMillimeters)
					Case "PinX"
						dblReturn = mcelPinX.Result(Visio.VisUnitCodes.visMillimeters)
					Case "PinY"
						dblReturn = mcelPinY.Result(Visio.VisUnitCodes.visMillimeters)
					Case "Rounding"
						dblReturn = mcelRounding.Result(Visio.VisUnitCodes.visMillimeters)
				End Select
			End If
			Return dblReturn
		End Get
	End Property
       ''' <summary>
       ''' Replaces the cached Rounding cell with the given shape's cell, so this read and every
       ''' later RoundingInMillimeters read report that shape's rounding. It still returns 0 when
       ''' Source is Nothing.
       ''' </summary>
       Public ReadOnly Property RoundingInMillimeters(shpobj As Visio.Shape) As Double
           Get
               mcelRounding = shpobj.Cells("Rounding")
               Return CellValueInMillimeters("Rounding")
           End Get
       End Property
       Public ReadOnly Property RoundingInMillimeters As Double
           Get
               Return CellValueInMillimeters("Rounding")
           End Get
       End Property

       Public ReadOnly Property WidthInMillimeters As Double
           Get
               Return CellValueInMillimeters("Width")
           End Get
       End Property


       Public Property Width As String
		Get
			If Source Is Nothing Then
				Return mstrWidth
			Else
				Return mcelWidth.ResultStr(Visio.VisUnitCodes.visNoCast)
			End If
		End Get
		Set(value As String)
			If Source Is Nothing Then
				mstrWidth = value
			Else
				mcelWidth.Formula = "=" & value
			End If
		End Set
       End Property

       ''' <summary>
       ''' With a bound shape, Visio returns the shape's GUID and creates one if it has none, so
       ''' reading this property can change the document. The setter only stores the field, and the
       ''' getter does not read that field while a shape is bound.
       ''' </summary>
       Public Property UniqueID As String
           Get
               If Source Is Nothing Then
                   Return mstrUniqueID
               Else
                   Return Source.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID)
               End If
           End Get
           Set(value As String)
               mstrUniqueID = value
           End Set
       End Property

       ''' <summary>
       ''' Returns Visio's numeric shape ID as text, which is unique only within its page. As with
       ''' UniqueID, the setter affects only unbound shapes.
       ''' </summary>
       Public Property VisioShapeID As String
           Get
               If Source Is Nothing Then
                   Return mstrVisioShapeID
               Else
                   Return Source.ID.ToString
               End If
           End Get
           Set(value As String)
               mstrVisioShapeID = value
           End Set
       End Property

       ''' <summary>
       ''' Looks for the first shape on the containing page whose Prop.ShapeType is
       ''' "trDisplayProperties" and whose Prop.LinkedShape equals this shape's ID. If it is found,
       ''' its text is updated only when it differs. Otherwise a new box is drawn and tied to this
       ''' shape by formulas.
       ''' </summary>
       Friend Sub DisplayProperties(strText As String, lngCount As Long)
           Dim shpProp As Visio.Shape = Nothing

           For Each shpShape As Visio.Shape In Source.ContainingPage.Shapes
               If shpShape.CellExists("Prop.ShapeType", Visio.VisExistsFlags.visExistsAnywhere) Then
                   If shpShape.Cells("Prop.ShapeType").ResultStr(Visio.VisUnitCodes.visNoCast) = "trDisplayProperties" Then
                       If shpShape.Cells("Prop.LinkedShape").ResultStr(Visio.VisUnitCodes.visNoCast) = Source.ID Then
                           'we have found the shape
                           shpProp = shpShape
                           Exit For
                       End If
                   End If
               End If
           Next
           Dim celCustomProperty As Visio.Cell = Nothing
           If shpProp Is Nothing Then
               'Display Properties shape is not present so make it and set the ShapeType
               shpProp = Source.ContainingPage.DrawRectangle(1, 1, 1, 1)
               shpProp.Text = strText
               celCustomProperty = VisioSupport.GetOrMakeCustomProperty(shpProp, "ShapeType", True, False)
               VisioSupport.SetFormula(celCustomProperty, "=""trDisplayProperties""", False)
               celCustomProperty = VisioSupport.GetOrMakeCustomProperty(shpProp, "LinkedShape", True, False)
               VisioSupport.SetFormula(celCustomProperty, "=""" & Source.ID & """", False)
               celCustomProperty = shpProp.Cells("Width")
               ' Width and PinX refer to this shape's sheet, so the box follows it. The height is
               ' 5 mm per count, so lngCount 4 gives 20 mm.
               VisioSupport.SetFormula(celCustomProperty, "=Sheet." & Source.ID & "!Width", False)
               celCustomProperty = shpProp.Cells("Height")
               VisioSupport.SetFormula(celCustomProperty, "=" & lngCount & "*5mm", False)
               celCustomProperty = shpProp.Cells("PinX")
               VisioSupport.SetFormula(celCustomProperty, "=Sheet." & Source.ID & "!PinX", False)
               celCustomProperty = shpProp.Cells("PinY")
               ' Places the box's top 2 mm below this shape's bottom edge. For example, with a
               ' source PinY of 100 mm, a height of 40 mm and a box height of 20 mm, the result is
               ' 100 − 20 − 2 − 10 = 68 mm, so the top sits at 78 mm. This assumes both pins are
               ' at vertical centres.
               VisioSupport.SetFormula(celCustomProperty, "=Sheet." & Source.ID & "!PinY-Sheet." & Source.ID & "!Height/2 - 2mm-Height/2", False)
               celCustomProperty = shpProp.Cells("Char.Size")
               VisioSupport.SetFormula(celCustomProperty, "=6 pt", False)
               celCustomProperty = shpProp.CellsSRC(Visio.VisSectionIndices.visSectionParagraph, Visio.VisRowIndices.visRowParagraph, Visio.VisCellIndices.visHorzAlign)
               ' A HorzAlign value of 0 left-aligns the text, and the line weight below gives a
               ' thin outline.
               VisioSupport.SetFormula(celCustomProperty, "=0", False)
               celCustomProperty = shpProp.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowLine, Visio.VisCellIndices.visLineWeight)
               VisioSupport.SetFormula(celCustomProperty, "=0.24 pt", False)

               ' The box is put on the "Display Properties" layer and sent to the back, so it
               ' stays behind the shapes it annotates.
               VisioSupport.AddShapeToSpecifiedLayer(shpProp.ContainingPage, shpProp, "Display Properties", True)
               shpProp.SendToBack()
           Else
               If shpProp.Text <> strText Then
                   shpProp.Text = strText
               End If
           End If

       End Sub

       ''' <summary>
       ''' This function and the other three connector functions pass the bound Visio shape to
       ''' VisioSupport and return whatever cell it picks.
       ''' </summary>
       Friend Function BottomMostConnector() As Visio.Cell
           Return VisioSupport.GetBottomMostConnector(mshpSource)
       End Function

       Public Sub EditHyperlinkAddress(strHyperlinkAddress As String)
           EditHyperlink(strHyperlinkAddress, False)
       End Sub

       Public Sub EditHyperlinkSubAddress(strHyperlinkSubAddress As String)
           EditHyperlink(strHyperlinkSubAddress, True)
       End Sub

       ''' <summary>
       ''' Follows the hyperlink at Item(0) of the Visio shape's collection, and does nothing when
       ''' no shape is bound. The four listed COM codes become anticipated-exception messages,
       ''' either "no hyperlink set" or "link failed". Any other error is rethrown.
       ''' </summary>
       Public Sub FollowHyperlink()
           If Not mshpSource Is Nothing Then
               Try
                   mshpSource.Hyperlinks.Item(0).Follow()
               Catch ex As COMException
                   Select Case ex.ErrorCode
                       Case &H86DB089B, &H86DB08A4
                           gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("An error occurred while attempting to follow the hyperlink.", "No hyperlink has been set.")
                       Case &H86DB090A, &H86DB090F
                           ' The address shown in the message is read again from the same
                           ' hyperlink item.
                           gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("An error occurred while attempting to follow the hyperlink.", "The link to '" & mshpSource.Hyperlinks.Item(0).Address & "' failed." & vbCrLf & _
                           "Check the link's target and try again.")

                       Case Else
                           Throw ex
                   End Select
               Catch ex As Exception
                   Throw ex
               End Try
           End If
       End Sub

       Friend Function LeftMostConnector() As Visio.Cell
           Return VisioSupport.GetLeftMostConnector(mshpSource)
       End Function
       Public Function RightMostConnector() As Visio.Cell
           Return VisioSupport.GetRightMostConnector(mshpSource)
       End Function

       Friend Function TopMostConnector() As Visio.Cell
           Return VisioSupport.GetTopMostConnector(mshpSource)
       End Function

       Private Sub InitialiseHyperlinksFromSolutionXML(ByRef xmlnodeHyperlinks As Xml.XmlNode, solutionXmlInterface As SolutionXmlFileInterface)
           mobjHyperlinks = New Hyperlinks(Me, xmlnodeHyperlinks, solutionXmlInterface)
       End Sub

       ''' <summary>
       ''' If a Hyperlinks node exists, the whole collection is rebuilt from it. Otherwise the two
       ''' single tags are decoded and assigned through HyperlinkAddress and HyperlinkSubAddress.
       ''' When both tags are present, the first assignment adds a hyperlink and the second sets
       ''' that same hyperlink's sub-address. This needs a ParentDocBase.
       ''' </summary>
       Protected Sub InitialiseHyperlinksFromXMLNode(xmlNodeShape As Xml.XmlNode, xmlNsmgr As Xml.XmlNamespaceManager)
           Dim xmlnodeHyperlinks As Xml.XmlNode = xmlNodeShape.SelectSingleNode(UseVisioXMLNamespace("Hyperlinks"), xmlNsmgr)
           If xmlnodeHyperlinks Is Nothing Then
               With ParentDocBase.VisioFileInterface
                   'This is to handle the 'old' pre-2.3 version which only allowed one hyperlink
                   Dim xmlnodeHyperlink As Xml.XmlNode = Nothing
                   xmlnodeHyperlink = xmlNodeShape.SelectSingleNode(UseVisioXMLNamespace(c_strHyperlinkAddressTagName), xmlNsmgr)
                   If xmlnodeHyperlink IsNot Nothing Then HyperlinkAddress = .XmlDecodeString(xmlnodeHyperlink.InnerText)
                   xmlnodeHyperlink = xmlNodeShape.SelectSingleNode(UseVisioXMLNamespace(c_strHyperlinkSubAddressTagName), xmlNsmgr)
                   If xmlnodeHyperlink IsNot Nothing Then HyperlinkSubAddress = .XmlDecodeString(xmlnodeHyperlink.InnerText)
               End With
           Else
               InitialiseHyperlinksFromSolutionXML(xmlnodeHyperlinks, ParentDocBase.VisioFileInterface)
           End If
       End Sub

       ''' <summary>
       ''' InitialisePropertiesFromSolutionXML sets this from the Decision property.
       ''' </summary>
       Public Property SimIsDecision As Boolean = False

       ''' <summary>
       ''' Replaces any existing properties with those stored for this page's UniqueID and this
       ''' shape's UniqueID. If Decision is missing, or CBool cannot convert its value, the
       ''' exception is swallowed and SimIsDecision keeps its current value.
       ''' </summary>
       Friend Sub InitialisePropertiesFromSolutionXML(visioFileInterface As VisioFileInterface)
           Dim xmlnodeListProperties As DataAccess.VisioFileInterface.[Property]() = visioFileInterface.PropertiesInterface.GetProperties(Me.PageBase.UniqueID, UniqueID)
           mobjProperties = New Properties(xmlnodeListProperties, Me)
           Try
               If Me.Properties.Contains("Decision") = True Then
                   SimIsDecision = CBool(Me.Properties("Decision").Value)
               End If
           Catch ex As Exception
               'property doesn't exist so SimIsDecision just defaults to false
           End Try
       End Sub

       ''' <summary>
       ''' Both Edit methods arrive here. blnSubAddress chooses whether the string is applied to the
       ''' address or to the sub-address of the bound Visio shape's hyperlink.
       ''' </summary>
       Private Sub EditHyperlink(strAddress As String, blnSubAddress As Boolean)
           VisioSupport.EditHyperlink(mshpSource, strAddress, blnSubAddress)
       End Sub

   End Class
