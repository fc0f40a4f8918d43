' Wraps one custom property of a shape in one of two modes. In row mode (trVisio) it is bound to a
' live Visio custom-property row. In field mode (trSolutionXML) it holds its own values, loaded
' from a file-interface object, a VDX or catalogue XML node, or just a name. Every accessor
' branches on mintSourceType. Field mode reads and writes the private fields, while row mode reads
' cells and writes formulas immediately, or queues them on the owning page when that page has
' PropertiesCacheWrite on. The Value getter reformats dates when a sibling "<name>_format"
' property exists. OutputTo, WriteXML and SolutionXML2 copy or serialize the current values.
Option Explicit On
Option Infer Off

Imports Renvarex.ProcessNavigator.Common.Helper
Imports VInterface = Microsoft.Office.Interop.Visio
Public Class [Property]
	''' <summary>
	''' Set only by the row constructor; every row-mode branch reads cells through it.
	''' </summary>
	Private mrowObj As VInterface.Row
	Private mstrName As String
	Private mstrDescription As String
	Private mstrValue As String
	''' <summary>
	''' Snapshot compared by Dirty and refreshed by ResetStoredValue.
	''' </summary>
	Private mstrStoredValue As String
	Private mblnVisible As Boolean
	Private mintVisioDataType As ProcessNavigatorConstants.enumVisioDataTypes
	Private mintSourceType As ProcessNavigatorConstants.enumObjMode ' Row or Property, depending on how it was instantiated
	Private mobjProperties As Properties

	''' <summary>
	''' Date-format cache filled by InitDateProperties; it stays "" when no "&lt;name&gt;_format"
	''' sibling exists, so that lookup is repeated on each access.
	''' </summary>
	Private _DateFormatString As String
	Private _DateFormat As DateFormatType?

	Friend Const c_strPropertyTagName As String = "Property"
	Private Const c_strDescriptionTagName As String = "Description"
	Private Const c_strNameTagName As String = "Name"
	Private Const c_strVisioDataTypeTagName As String = "VisioDataType"
	Private Const c_strValueTagName As String = "Value"
	Private Const c_strVisibleTagName As String = "Visible"

	''' <summary>
	''' Accepts only rows from the custom-property section; any other row raises ArgumentException
	''' with a resource message.
	''' </summary>
	Friend Sub New(ByVal rowObj As VInterface.Row, ByVal objProperties As Properties)
		mobjProperties = objProperties
		mintSourceType = ProcessNavigatorConstants.enumObjMode.trVisio
		If rowObj.ContainingSection.Index = VInterface.VisSectionIndices.visSectionProp Then
			mrowObj = rowObj
		Else
			Throw New ArgumentException(GetResourceString(501), "rowObj")
		End If
	End Sub

	''' <summary>
	''' Copies the interface object's fields once, and matches the stored value so Dirty starts
	''' False.
	''' </summary>
	Friend Sub New(ByVal visioProperty As Renvarex.DataAccess.VisioFileInterface.Property, ByVal objProperties As Properties)
		mobjProperties = objProperties
		mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML
		With visioProperty
			mstrName = .Name
			mstrDescription = .Description
			mstrValue = .Value
			mintVisioDataType = CType(.DataType, ProcessNavigatorConstants.enumVisioDataTypes)
			mblnVisible = CType(.Visible, Boolean)
		End With
		mstrStoredValue = mstrValue
	End Sub

	''' <summary>
	''' mobjProperties must be assigned before the Select, because Properties.OwnerShapeBase reads
	''' it to pick the XML layout. A source type matching neither case leaves every field unset.
	''' </summary>
	Friend Sub New(xmlNode As Xml.XmlNode, ByVal objProperties As Properties)
		mobjProperties = objProperties
		mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML
		Select Case Properties.OwnerShapeBase.ParentDocBase.XMLSourceType
			Case ProcessNavigatorConstants.enumXMLSourceType.trVDX
				With xmlNode
					' The VDX layout keeps the name in the NameU attribute and the description in
					' Label, with all text HTML-decoded.
					mstrName = HTMLDecodeString(.Attributes("NameU").Value)
					mstrDescription = HTMLDecodeString(.Item("Label").InnerText)
					mstrValue = HTMLDecodeString(.Item(c_strValueTagName).InnerText)
					' 0xe000 is used in Mendix files as a placeholder for string variables in the <Rule> and <Title> fields
					' This character is not suited to display it in the UI and therefore is removed when processing the file
					If mstrValue IsNot Nothing Then
						' Only the first character is tested, so for example a value starting with
						' U+E000 followed by "abc" becomes "", and a missing value also becomes
						' "".
						If mstrValue.Length > 0 Then
							If AscW(mstrValue) = &HE000 Then
								mstrValue = ""
							End If
						End If
					Else
						mstrValue = ""
					End If
					' The Type text must be numeric, because VB converts a string to an enum
					' through its underlying integer and throws InvalidCastException otherwise.
					mintVisioDataType = CType(HTMLDecodeString(.Item("Type").InnerText), ProcessNavigatorConstants.enumVisioDataTypes)
					' VDX stores an Invisible flag, so it is inverted: "1" or "True" gives Visible
					' False.
					mblnVisible = Not CBool(HTMLDecodeString(.Item("Invisible").InnerText))
				End With
			' The catalogue layout uses the tag names that WriteXML emits, without HTML decoding.
			' A missing VisioDataType element falls back to string.
			Case ProcessNavigatorConstants.enumXMLSourceType.trCatalogue
				With xmlNode
					mstrName = .Item(c_strNameTagName).InnerText
					mstrDescription = .Item(c_strDescriptionTagName).InnerText
					mstrValue = .Item(c_strValueTagName).InnerText
					mblnVisible = CBool(.Item(c_strVisibleTagName).InnerText)
					If .Item(c_strVisioDataTypeTagName) IsNot Nothing Then
						mintVisioDataType = CType(.Item(c_strVisioDataTypeTagName).InnerText, ProcessNavigatorConstants.enumVisioDataTypes)
					Else
						mintVisioDataType = ProcessNavigatorConstants.enumVisioDataTypes.trString
					End If
				End With
		End Select
		mstrStoredValue = mstrValue
	End Sub

	''' <summary>
	''' Creates a named, visible, empty field-mode property; Dirty is False until the value changes.
	''' </summary>
	Friend Sub New(ByVal strName As String, ByVal objProperties As Properties)
		mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML
		mstrName = strName
		mstrDescription = ""
		mstrValue = ""
		mstrStoredValue = mstrValue
		mblnVisible = True
		mobjProperties = objProperties
	End Sub

	''' <summary>
	''' The descriptor captures the name and description at call time and does not follow later
	''' changes.
	''' </summary>
	Public Function GetDescriptor() As PropertyDescriptor
		Return New PropertyDescriptor(Me)
	End Function

	''' <summary>
	''' Read-only in field mode, where the setter throws. In row mode it reads or writes the row's
	''' label cell.
	''' </summary>
	Public Property Description() As String
		Get
			If mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				Return mstrDescription
			Else
				Return mrowObj.Cell(VInterface.VisCellIndices.visCustPropsLabel).ResultStr("")
			End If
		End Get
		Set(ByVal Value As String)
			If mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				Throw New ApplicationException(GetResourceString(502))
			End If
			' With page caching on, the quoted label is queued under the shape ID, row index and
			' cell index instead of being written. This assumes the owner's Source is a Visio
			' Shape.
			Dim bolCacheWrite As Boolean = False
			Dim objPageBase As PageBase = Properties.OwnerShapeBase.PageBase
			If objPageBase IsNot Nothing Then bolCacheWrite = objPageBase.PropertiesCacheWrite
			If bolCacheWrite Then
				objPageBase.AddPropertiesCacheEntry(CType(Properties.OwnerShapeBase.Source, VInterface.Shape).ID, mrowObj.Index, VInterface.VisCellIndices.visCustPropsLabel, """" & GetValidCustomPropertyValue(Value) & """")
			Else
				Dim excCell As VInterface.Cell = mrowObj.Cell(VInterface.VisCellIndices.visCustPropsLabel)
				VisioSupport.SetFormula(excCell, """" & GetValidCustomPropertyValue(Value) & """", False)
			End If
		End Set
	End Property

	''' <summary>
	''' Only field-mode SetValue changes mstrValue, so in row mode both fields stay unset and this
	''' always returns False.
	''' </summary>
	Public ReadOnly Property Dirty() As Boolean
		Get
			If mstrValue <> mstrStoredValue Then
				Return True
			Else
				Return False
			End If
		End Get
	End Property

	Public Sub ResetStoredValue()
		mstrStoredValue = mstrValue
	End Sub

	''' <summary>
	''' In row mode the name is the Visio row name, not a stored field.
	''' </summary>
	Public ReadOnly Property Name() As String
		Get
			If mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				Return mstrName
			Else
				Return mrowObj.Name
			End If
		End Get
	End Property

	Public ReadOnly Property Properties() As Properties
		Get
			Return mobjProperties
		End Get
	End Property

	''' <summary>
	''' Same as setting Value but with bolForce True, which only matters in row mode, where it is
	''' passed to VisioSupport.SetFormula.
	''' </summary>
	Public WriteOnly Property ValueForce() As String
		Set(ByVal Value As String)
			SetValue(Value, True)
		End Set
	End Property

	''' <summary>
	''' Takes the raw text from the field or the cell result and passes it through
	''' GetAmendedStringValue. If a date format is configured, it parses the text exactly with the
	''' invariant culture and re-renders it in the current culture. Text that does not parse is
	''' returned unchanged.
	''' </summary>
	Public Property Value() As String
		Get
			Dim rVal As String = "N/A"
			If mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				rVal = mstrValue
			Else
				rVal = mrowObj.Cell(VInterface.VisCellIndices.visCustPropsValue).ResultStr("")
			End If
			rVal = VisioSupport.GetAmendedStringValue(rVal)
			If Not String.IsNullOrEmpty(DateFormatString) Then
				Dim dateValue As DateTime
				If _
					DateTime.TryParseExact(rVal, DateFormatString,
											System.Globalization.CultureInfo.InvariantCulture,
											System.Globalization.DateTimeStyles.None, dateValue) Then
					' Any format type other than date, meaning "time", renders with
					' ToLongTimeString.
					If DateFormat = DateFormatType.Date Then
						rVal = dateValue.ToShortDateString
					Else
						rVal = dateValue.ToLongTimeString
					End If
				End If
			End If
			Return rVal
		End Get
		Set(ByVal Value As String)
			SetValue(Value, False)
		End Set
	End Property

	''' <summary>
	''' Field mode only stores the text. The cache path always queues a quoted literal, so
	''' IsFormula, bolForce and the delete keyword take effect only on a direct write.
	''' </summary>
	Public Sub SetValue(ByVal strValue As String,
						ByVal bolForce As Boolean,
						Optional ByVal IsFormula As Boolean = False)
		If mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
			mstrValue = strValue
			Exit Sub
		End If
		Dim bolCacheWrite As Boolean = False
		Dim objPageBase As PageBase = Properties.OwnerShapeBase.PageBase
		If objPageBase IsNot Nothing Then bolCacheWrite = objPageBase.PropertiesCacheWrite
		If bolCacheWrite Then
			objPageBase.AddPropertiesCacheEntry(CType(Properties.OwnerShapeBase.Source, VInterface.Shape).ID, mrowObj.Index, VInterface.VisCellIndices.visCustPropsValue, """" & GetValidCustomPropertyValue(strValue) & """")
			Exit Sub
		End If
		Dim bolContinue As Boolean = True
		If strValue IsNot Nothing Then
			' The keyword "trsimdelete", in any letter case, deletes this property's row instead
			' of setting a value.
			If strValue.ToLower = "trsimdelete" Then
				mrowObj.Shape.DeleteRow(mrowObj.ContainingSection.Index, mrowObj.Index)
				bolContinue = False
			End If
		End If
		If bolContinue Then
			Dim excCell As VInterface.Cell = mrowObj.Cell(VInterface.VisCellIndices.visCustPropsValue)
			' IsFormula writes strValue as a raw formula. Otherwise the value is cleaned by
			' GetValidCustomPropertyValue and wrapped in quotes to make a string literal.
			If IsFormula Then
				VisioSupport.SetFormula(excCell, strValue, bolForce)
			Else
				VisioSupport.SetFormula(excCell, """" & GetValidCustomPropertyValue(strValue) & """", bolForce)
			End If
		End If
	End Sub

	''' <summary>
	''' In row mode an Invisible cell whose result equals VisioSupport.NoFormulaResult counts as
	''' visible. Otherwise any non-zero integer result means hidden.
	''' </summary>
	Public Property Visible() As Boolean
		Get
			If mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				Return mblnVisible
			Else
				Dim strFormulaResult As String
				strFormulaResult = mrowObj.Cell(VInterface.VisCellIndices.visCustPropsInvisible).ResultStr("")
				If strFormulaResult <> VisioSupport.NoFormulaResult Then
					Dim intc As Integer
					intc = mrowObj.Cell(VInterface.VisCellIndices.visCustPropsInvisible).ResultInt(VInterface.VisUnitCodes.visNoCast, 0)
					Return Not CBool(intc)
				Else
					Return True
				End If
			End If
		End Get
		Set(ByVal Value As Boolean)
			If mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				mblnVisible = Value
			Else
				Dim bolCacheWrite As Boolean = False
				Dim objPageBase As PageBase = Properties.OwnerShapeBase.PageBase
				If objPageBase IsNot Nothing Then bolCacheWrite = objPageBase.PropertiesCacheWrite
				If bolCacheWrite Then
					' The cell stores invisibility, so Visible True becomes the formula "FALSE".
					objPageBase.AddPropertiesCacheEntry(CType(Properties.OwnerShapeBase.Source, VInterface.Shape).ID, mrowObj.Index, VInterface.VisCellIndices.visCustPropsInvisible, UCase(CStr(Not Value)))
				Else
					Dim excCell As VInterface.Cell = mrowObj.Cell(VInterface.VisCellIndices.visCustPropsInvisible)
					VisioSupport.SetFormula(excCell, UCase(CStr(Not Value)), False)
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' In row mode the Type cell's integer result is cast to the enum.
	''' </summary>
	Public Property VisioDataType() As ProcessNavigatorConstants.enumVisioDataTypes
		Get
			If mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				Return mintVisioDataType
			Else
				Return CType(mrowObj.Cell(VInterface.VisCellIndices.visCustPropsType).ResultInt(VInterface.VisUnitCodes.visNoCast, 0), ProcessNavigatorConstants.enumVisioDataTypes)
			End If
		End Get
		Set(ByVal Value As ProcessNavigatorConstants.enumVisioDataTypes)
			If mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
				mintVisioDataType = Value
			Else
				Dim bolCacheWrite As Boolean = False
				Dim objPageBase As PageBase = Properties.OwnerShapeBase.PageBase
				If objPageBase IsNot Nothing Then bolCacheWrite = objPageBase.PropertiesCacheWrite
				' CStr on an enum yields its number, so a member with value 2 produces the formula
				' "=2".
				Dim strFormula As String = "=" & CStr(Value)
				If bolCacheWrite Then
					objPageBase.AddPropertiesCacheEntry(CType(Properties.OwnerShapeBase.Source, VInterface.Shape).ID, mrowObj.Index, VInterface.VisCellIndices.visCustPropsType, strFormula)
				Else
					Dim excCell As VInterface.Cell = mrowObj.Cell(VInterface.VisCellIndices.visCustPropsType)
					VisioSupport.SetFormula(excCell, strFormula, False)
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' Uses this property's own visibility for a newly created target.
	''' </summary>
	Friend Sub OutputTo(ByVal objGeneratedProperties As Properties)
		OutputTo(objGeneratedProperties, Visible)
	End Sub

	''' <summary>
	''' Contains is checked before Item, so visibility is applied only when the target did not
	''' already have this name. An empty description does not overwrite the target's. The copied
	''' Value is the display form, after date reformatting.
	''' </summary>
	Friend Sub OutputTo(ByVal objGeneratedProperties As Properties, ByVal blnVisible As Boolean)
		If IsNonOutputtableProp() Then Exit Sub
		Dim bolExisted As Boolean = False
		If objGeneratedProperties.Contains(Name) Then bolExisted = True
		Dim objProp As [Property] = objGeneratedProperties.Item(Name)
		objProp.VisioDataType = VisioDataType
		If Description <> "" And Description IsNot Nothing Then
			objProp.Description = Description
		End If
		objProp.Value = Value
		If Not bolExisted Then
			objProp.Visible = blnVisible
		End If
	End Sub

	''' <summary>
	''' These names are never copied by OutputTo; the comparison ignores case.
	''' </summary>
	Private Function IsNonOutputtableProp() As Boolean
		Select Case Name.ToUpper
			Case "SHAPETYPE", "SHAPEVERSION", "SHAPEOWNER", "HELPCONTEXTID", "OPCI", "OPCI1", "OPCI2", "OPCI3", "OPCI4", "OPCI5", _
				"OPCI6", "OPCI7", "OPCI8", "OPCO", "OPCO1", "OPCO2", "OPCO3", "OPCO4", "OPCO5", "OPCO6", "OPCO7", "OPCO8"
				Return True
			Case Else
				Return False
		End Select
	End Function

	''' <summary>
	''' Writes the catalogue layout read back by the XML constructor. The name is lowercased,
	''' Visible is written as "True"/"False" for CBool, and the data type is omitted, so it reloads
	''' as string.
	''' </summary>
	Friend Sub WriteXML(ByVal objXmlOutputFile As Xml.XmlTextWriter)
		objXmlOutputFile.WriteStartElement(c_strPropertyTagName)
		objXmlOutputFile.WriteElementString(c_strDescriptionTagName, Description)
		objXmlOutputFile.WriteElementString(c_strNameTagName, Name.ToLower)
		objXmlOutputFile.WriteElementString(c_strValueTagName, Value)
		objXmlOutputFile.WriteElementString(c_strVisibleTagName, CStr(Visible))
		objXmlOutputFile.WriteFullEndElement()
	End Sub

	''' <summary>
	''' Default indexer that builds the property as an XML string. Every child is tagged with an MR
	''' attribute of the form "&lt;id&gt;#&lt;lowercased name&gt;", so id "A1" and name "Cost" give
	''' "A1#cost".
	''' </summary>
	Default Friend ReadOnly Property SolutionXML2(ByVal strUniqueID As String) As String
		Get
			Dim objStringBuilder As New System.Text.StringBuilder
			objStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strPropertyTagName, c_strNameTagName, strUniqueID & "#" & Name.ToLower))
			objStringBuilder.Append(GetXMLElementWithAttributes(c_strDescriptionTagName, Description, "MR", strUniqueID & "#" & Name.ToLower))
			objStringBuilder.Append(GetXMLElementWithAttributes(c_strNameTagName, Name.ToLower, "MR", strUniqueID & "#" & Name.ToLower))
			objStringBuilder.Append(GetXMLElementWithAttributes(c_strValueTagName, Value, "MR", strUniqueID & "#" & Name.ToLower))
			objStringBuilder.Append(GetXMLElementWithAttributes(c_strVisibleTagName, CStr(Visible), "MR", strUniqueID & "#" & Name.ToLower))
			objStringBuilder.Append(GetXMLElementWithAttributes(c_strVisioDataTypeTagName, CInt(VisioDataType).ToString, "MR", strUniqueID & "#" & Name.ToLower))
			objStringBuilder.Append(GetXMLElementClose(c_strPropertyTagName))
			Return objStringBuilder.ToString
		End Get
	End Property

	''' <summary>
	''' Looks up the sibling "&lt;Name&gt;_format". Its Value is the exact parse format and its
	''' Description must name a DateFormatType member, since Enum.Parse here is case-sensitive and
	''' throws otherwise. Once a non-empty format is cached it is not reloaded.
	''' </summary>
	Private Sub InitDateProperties()
		Dim formatPropName As String = String.Format("{0}_format", Name)
		If String.IsNullOrEmpty(_DateFormatString) Then
			If Properties.Contains(formatPropName) Then
				Dim dateFormatProp As [Property] = Properties(formatPropName)
				_DateFormatString = dateFormatProp.Value
				_DateFormat = CType([Enum].Parse(GetType(DateFormatType), dateFormatProp.Description), DateFormatType)
			Else
				_DateFormatString = ""
				_DateFormat = Nothing
			End If
		End If
	End Sub

	''' <summary>
	''' Each read runs InitDateProperties first, so the cache fills on first use.
	''' </summary>
	Private ReadOnly Property DateFormatString As String
		Get
			InitDateProperties()
			Return _DateFormatString
		End Get
	End Property

	Private ReadOnly Property DateFormat As DateFormatType?
		Get
			InitDateProperties()
			Return _DateFormat
		End Get
	End Property

	Private Enum DateFormatType
		[date]
		time
	End Enum
End Class
