' Builds an Excel XML spreadsheet workbook in memory from process maps and returns it as a string,
' a file or a stream. The constructor lays down the fixed skeleton: styles, named ranges, and
' eight worksheets with header rows, column widths and data validation. It can also load
' per-property data-type overrides from a file named in the registry. PopulateXML or PopulateXML2
' first give each exportable element a reference ID such as AAA.000, page by page. Only after that
' do they walk each page writing one row per element, so predecessor lists and connector rows can
' cite elements whose own rows are written later. Every cell goes through AddCell, which places
' cells by explicit column index, and SetRowColumnCount then recomputes each table's declared
' extent; property columns are allocated on first sight and kept for every map added to the same
' instance.
Imports Renvarex.ProcessNavigator.Common.Helper

Imports Microsoft.Win32

Friend Class ExcelExportHelper
	Implements IDisposable

	'=========================================================================
	' Class Declarations
	'=========================================================================
	Private mobjXMLDoc As System.Xml.XmlDocument
	''' <summary>
	''' Binds the ss, x, o and html prefixes used in every XPath query here; it is built on the
	''' document's own name table in the constructor.
	''' </summary>
	Private mobjXMLNSManager As System.Xml.XmlNamespaceManager
	Private mintReferenceID As Integer


	''' <summary>
	''' First of the three letters that prefix every reference ID; SetReferenceIDs advances them
	''' once per non-background page, and GetNextReferenceID joins them with the per-page shape
	''' counter.
	''' </summary>
	Private mstrNodeLetter1 As String = "A"
	''' <summary>
	''' Middle prefix letter; it moves on when the third letter has reached Z (character code 90).
	''' </summary>
	Private mstrNodeLetter2 As String = "A"
	''' <summary>
	''' Starts one character before A, so the first page's increment in SetReferenceIDs turns it
	''' into A and the first page prefix becomes AAA.
	''' </summary>
	Private mstrNodeLetter3 As String = "@"
	''' <summary>
	''' Per-page counter appended to the letter prefix; SetReferenceIDs resets it to zero for each
	''' page, so IDs run AAA.000, AAA.001 and so on.
	''' </summary>
	Private mintShapeNumber As Integer
	''' <summary>
	''' Working set for GetConnectivity and AddToConnectivityCollection, keyed by UniqueID; it is
	''' replaced with a new collection on every GetConnectivity call, so it only ever describes the
	''' page being numbered.
	''' </summary>
	Private mcolConnectivity As New Collection

	''' <summary>
	''' Maps a property name to the worksheet column that holds it on Process Elements; because it
	''' lives on the instance, the same property lands in the same column for every element and
	''' every map exported through this helper.
	''' </summary>
	Private mencPropertyColumns As New Encyclopaedia
	''' <summary>
	''' Filled by LoadDataTypes: property name to a two-element string array holding the name and
	''' the rowVisioDataType text from the override file; CreateColumn reads element 1 to override
	''' the property's own data type.
	''' </summary>
	Private mencPropertiesXMLTypes As New Encyclopaedia

	' XML Namespaces
	Private Const c_mstrXMLNSNamespace As String = "http://www.w3.org/2000/xmlns/"
	''' <summary>
	''' These namespace strings must match the prefixes registered on mobjXMLNSManager, because the
	''' XPath lookups in OutputMap and elsewhere select by ss: and x: prefixes against them.
	''' </summary>
	Private Const c_mstrXMLNSSpreadsheet As String = "urn:schemas-microsoft-com:office:spreadsheet"
	Private Const c_mstrXMLNSOffice As String = "urn:schemas-microsoft-com:office:office"
	Private Const c_mstrXMLNSExcel As String = "urn:schemas-microsoft-com:office:excel"
	Private Const c_mstrXMLNSHTML As String = "http://www.w3.org/TR/REC-html40"

	' Data type definitions
	Private Const c_mstrDataTypeDateTime As String = "DateTime"
	''' <summary>
	''' These strings are written as the ss:Type attribute of each Data element; CreateColumn falls
	''' back to the String type whenever a converted value ends up empty.
	''' </summary>
	Private Const c_mstrDataTypeNumber As String = "Number"
	Private Const c_mstrDataTypeBoolean As String = "Boolean"
	Private Const c_mstrDataTypeString As String = "String"
	Private Const c_mstrDataTypeError As String = "Error"

#Region " IDisposable Support "
	''' <summary>
	''' Once set, later Dispose calls do nothing; after disposal the document and namespace manager
	''' references are Nothing, so any further Populate or Save call fails on a null reference.
	''' </summary>
	Private disposedValue As Boolean = False		' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' Only managed references are released here; the class owns nothing that needs explicit
		' freeing, so dropping the document lets the garbage collector reclaim it.
		If Not Me.disposedValue Then
			If disposing Then
				mobjXMLDoc = Nothing
				mobjXMLNSManager = Nothing
			End If
		End If
		Me.disposedValue = True
	End Sub


	''' <summary>
	''' Public dispose path; suppresses finalization because cleanup has already run.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

	''' <summary>
	''' Order matters in this constructor: the declaration and processing instruction must be
	''' appended before the Workbook root, since an XmlDocument only accepts the XML declaration as
	''' its first node.
	''' </summary>
	Public Sub New()
		MyBase.New()

		mintReferenceID = 1

		' The single document that all rows, cells and worksheets are created in and appended to;
		' every CreateElement call in this class uses it, so nodes can be moved between its tables
		' without import.
		mobjXMLDoc = New System.Xml.XmlDocument()
		' Sharing the document's NameTable lets prefix lookups match the names the document itself
		' atomises.
		mobjXMLNSManager = New System.Xml.XmlNamespaceManager(mobjXMLDoc.NameTable)
		mobjXMLNSManager.AddNamespace("o", c_mstrXMLNSOffice)
		mobjXMLNSManager.AddNamespace("x", c_mstrXMLNSExcel)
		mobjXMLNSManager.AddNamespace("ss", c_mstrXMLNSSpreadsheet)
		mobjXMLNSManager.AddNamespace("html", c_mstrXMLNSHTML)
		' Writes the XML declaration and the mso-application instruction that makes the saved file
		' open as an Excel workbook.
		AddExcelXMLHeader()

		Dim xmlElementWorkbook As System.Xml.XmlElement
		' Builds the full empty workbook once; OutputMap later finds its tables by worksheet name,
		' so the sheet names created there are a contract with the XPath strings in OutputMap.
		xmlElementWorkbook = CreateWorkbook()
		mobjXMLDoc.AppendChild(xmlElementWorkbook)

		' Both settings are read from the current user's registry hive; the type overrides are
		' only loaded when "Override Data Types" converts to True, and the file path comes from
		' "Override Properties File".
		Dim bolOverrideDataTypes As Boolean = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, _
		"SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
		"Override Data Types", True))
		Dim strPropertiesFile As String = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, _
		"SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
		"Override Properties File", ""))
		' LoadDataTypes tolerates an empty path or a missing file, so a True override flag with no
		' file configured simply leaves mencPropertiesXMLTypes empty.
		If bolOverrideDataTypes Then LoadDataTypes(strPropertiesFile)
	End Sub
	''' <summary>
	''' Exports several maps into the one workbook; unlike PopulateXML2 it reports each map's
	''' failure through the progress events and carries on with the next map.
	''' </summary>
	Public Sub PopulateXML(ByVal objMaps As Maps)
		' All maps are numbered before any row is written, so a predecessor or connector cell that
		' cites an element on a later page or map already has that element's reference ID to
		' print.
		SetReferenceIDs(objMaps)


		Dim intMapCount As Integer = objMaps.Count
		Dim intMap As Integer = 1
		Dim objMap As Map

		' Stops as soon as the user cancels; maps not yet reached are simply left out, while those
		' already written stay in the document.
		Do Until intMap > intMapCount Or gProcessModel.EventProgress.Cancelled
			objMap = objMaps.Item(intMap)
			' A failure part-way through OutputMap leaves any rows it already appended in the
			' workbook; only the remaining rows of that map are lost.
			Try
				OutputMap(objMap, True)
			Catch objException As Exception
				Call gProcessModel.EventProgress.RaiseUnanticipatedException(String.Format("The map {0} could not be exported to Excel. Process Navigator will attempt to export the remaining maps and ignore this one.", objMap.FullPathAndFileName), objException)
			End Try

			' The progress increment is raised for every map visited, including one that failed or
			' was blocked, so a progress bar sized by map count still reaches its end.
			gProcessModel.EventProgress.RaiseProgressIncrement(objMap.FullPathAndFileName & " completed", ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
			intMap += 1
		Loop
	End Sub

	''' <summary>
	''' Single-map export; returns False when OutputMap decides the map must not be exported, and
	''' unlike PopulateXML lets exceptions propagate to the caller.
	''' </summary>
	Public Function PopulateXML2(ByVal objMap As Map) As Boolean
		' IDs continue from whatever prefix letters this instance last used, so calling
		' PopulateXML2 repeatedly on one helper gives each map's pages distinct prefixes.
		SetReferenceIDs(objMap)
		Return OutputMap(objMap, False)
	End Function

	''' <summary>
	''' Writes one map into the workbook tables and returns True when it was exported;
	''' bolVersionIsCurrent, despite its name, becomes True whenever something means the map should
	''' be skipped, and the result is its negation.
	''' </summary>
	Private Function OutputMap(ByVal objMap As Map, ByVal blnIncludeFilenames As Boolean) As Boolean

		' The map version is padded before parsing because System.Version needs at least major and
		' minor parts: "17" becomes "17.0" and compares below 18.0, while "18.2" is left as it is.
		gProcessModel.EventProgress.RaiseDisplayProgressMessage("Exporting " & objMap.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trLow)

		' ========================================
		' Check the map can be exported
		' ========================================

		Dim objMapVersion As New Version(objMap.Version & IIf(objMap.Version.IndexOf("."c) < 0, ".0", ""))
		' Maps saved with a version below this are treated as legacy; whether they are blocked or
		' exported with a warning depends on the "Block Excel Export" registry value.
		Dim objMinimumVersion As New Version("18.0")

		' False means export goes ahead; any of the three checks below (legacy version, unknown
		' shapes, duplicate node names) can set it to True.
		Dim bolVersionIsCurrent As Boolean = False

		If objMapVersion.CompareTo(objMinimumVersion) < 0 Then
			If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, _
			"SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
			"Block Excel Export", True)) Then
				' Blocking sets the skip flag; in the else branch the map is still exported and
				' only a warning is raised.
				bolVersionIsCurrent = True
				gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString( _
				String.Format("Legacy SolutionXML data detected in the map '{0}'.", objMap.FullPathAndFileName), _
				"This file has not been exported to Excel. " & _
				"Please open and save this map in Visio to update the SolutionXML.")
			Else
				gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString( _
				String.Format("Legacy SolutionXML data detected in the map '{0}'.", objMap.FullPathAndFileName), _
				"While this file has been exported to Excel, the position & size of elements, " & _
				"routing of connections and some Feedback E-mails & Hyperlink Circles will not have been included. " & _
				"Please open and save this map in Visio to update the SolutionXML.")
			End If
		End If

		' Same block-or-warn choice as the version check, applied when the map reports any shapes
		' in its non-native shape collection, whose content is not carried into the workbook.
		If objMap.NonRenvarexShapes.Count > 0 Then
			If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, _
			"SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
			"Block Excel Export", True)) Then
				bolVersionIsCurrent = True
				gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString( _
				String.Format("Non-Renvarex Shapes detected in the map '{0}'.", objMap.FullPathAndFileName), _
				"This file has not been exported to Excel. " & _
				"Please run the Non-Renvarex Shapes report (Reports > Run XSL Transform) to identify these shapes.")
			Else
				gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString( _
				String.Format("Non-Renvarex Shapes detected in the map '{0}'.", objMap.FullPathAndFileName), _
				"While this file has been exported to Excel, some of the content of the map will not be included and " & _
				"may result in data loss if imported back from Excel. " & _
				"Please run the Non-Renvarex Shapes report (Reports > Run XSL Transform) to identify these shapes.")
			End If
		End If

		Dim objNode As Node
		Dim i As Integer
		Dim strNodeName As String


		' Node names must be unique because the workbook is keyed by them on re-import; the
		' Hashtable records each name seen, and a Nothing name would make the Hashtable raise.
		Dim hshNodeNames As New Hashtable()

		For i = 1 To objMap.Nodes.Count
			objNode = objMap.Nodes.Item(i)
			strNodeName = objNode.Name
			' Every duplicate is reported, not just the first, so the user sees all clashes in one
			' run; the map is then skipped regardless of the block setting.
			If hshNodeNames.ContainsKey(strNodeName) Then
				' This file will not export correctly
				bolVersionIsCurrent = True
				gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(String.Format("Duplicate node name {0} detected in the map '{1}'.", strNodeName, objMap.FullPathAndFileName), _
				"Please rename nodes to ensure that they are unique.")
			Else
				hshNodeNames.Add(strNodeName, "")
			End If
		Next

		If Not bolVersionIsCurrent Then
			' ========================================
			' Excel XML elements
			' ========================================
			Dim xmlElementTableProcessElements As System.Xml.XmlElement = mobjXMLDoc.SelectSingleNode("ss:Workbook/ss:Worksheet[@ss:Name='Process Elements']/ss:Table", mobjXMLNSManager)
			Dim xmlElementTableHyperlinks As System.Xml.XmlElement = mobjXMLDoc.SelectSingleNode("ss:Workbook/ss:Worksheet[@ss:Name='Hyperlinks']/ss:Table", mobjXMLNSManager)
			Dim xmlElementTableConnectors As System.Xml.XmlElement = mobjXMLDoc.SelectSingleNode("ss:Workbook/ss:Worksheet[@ss:Name='Connectors']/ss:Table", mobjXMLNSManager)
			Dim xmlElementTableFilenames As System.Xml.XmlElement = mobjXMLDoc.SelectSingleNode("ss:Workbook/ss:Worksheet[@ss:Name='Filenames']/ss:Table", mobjXMLNSManager)
			Dim xmlElementTableSwimlaneAttributes As System.Xml.XmlElement = mobjXMLDoc.SelectSingleNode("ss:Workbook/ss:Worksheet[@ss:Name='Swimlane Attributes']/ss:Table", mobjXMLNSManager)
			Dim xmlElementTableMetrics As System.Xml.XmlElement = mobjXMLDoc.SelectSingleNode("ss:Workbook/ss:Worksheet[@ss:Name='Metrics']/ss:Table", mobjXMLNSManager)

			' Row 1 of Process Elements is the header row; CreateColumn appends new "Prop:" header
			' cells to it as properties are first met.
			Dim xmlElementHeaderRow As System.Xml.XmlElement = CType(xmlElementTableProcessElements.SelectSingleNode("ss:Row[1]", mobjXMLNSManager), System.Xml.XmlElement)

			' ========================================
			' Enumeration through MapPages
			' ========================================
			Dim objMapPage As MapPage
			Dim objLinksPage As LinksPage
			Dim strNodeReference As String
			Dim strLinksPageReference As String

			Dim xmlElementRow As System.Xml.XmlElement
			Dim xmlElementMetric As System.Xml.XmlElement

			' Pages are written in the map's page order; for each page the rows go Node,
			' Filenames, Flexilanes, Activities, Deliverables, Hyperlink Circles, Feedback
			' E-mails, Unknown placeholders, then connectors and the metric.
			For Each objMapPage In objMap.MapPages
				' Background pages carry no process content and were also skipped by
				' SetReferenceIDs, so none of their shapes have reference IDs.
				If Not objMapPage.IsBackground Then
					objNode = objMapPage.Node
					' A page without a Node shape is reported and skipped entirely, so none of its
					' elements, connectors or metrics are exported.
					If objMapPage.Node Is Nothing Then
						gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Pages without Nodes are not exported.", _
						String.Format("Add a Node shape to {0}#{1} to include it in the export.", objMap.FullPathAndFileName, objMapPage.Name))
					Else
						' The node row written below uses columns 1 to 3 (style, reference, name)
						' followed by the node's property columns.
						objLinksPage = objMapPage.LinksPage
						xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
						strNodeReference = ""
						strLinksPageReference = ""
						' ========================================
						' Output LinksPage
						' ========================================
						If objNode Is Nothing Then
							If Not objLinksPage Is Nothing Then
								' ========================================
								' Output Extract Node
								' ========================================
								strLinksPageReference = objLinksPage.ExcelReferenceID
								AddCell(xmlElementRow, "", c_mstrDataTypeString, objLinksPage.Style, "", 1)
								AddCell(xmlElementRow, "", c_mstrDataTypeString, strLinksPageReference, "", 2)
								AddCell(xmlElementRow, "", c_mstrDataTypeString, objLinksPage.Name, "", 3)
								OutputProperties(xmlElementRow, xmlElementHeaderRow, objLinksPage)
							Else
								strNodeReference = GetNextReferenceID()
								' ========================================
								' Output New Node
								' ========================================
								AddCell(xmlElementRow, "", c_mstrDataTypeString, "Node", "", 1)
								AddCell(xmlElementRow, "", c_mstrDataTypeString, strNodeReference, "", 2)
								AddCell(xmlElementRow, "", c_mstrDataTypeString, objMapPage.Name, "", 3)
							End If
						Else
							' ========================================
							' Output Extract Node
							' ========================================
							strNodeReference = objNode.ExcelReferenceID
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objNode.Style, "", 1)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, strNodeReference, "", 2)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objNode.Name, "", 3)
							OutputProperties(xmlElementRow, xmlElementHeaderRow, objNode)
						End If

						' ProcessNavigatorSupport.DoEvents is called after each row throughout the
						' export so the interface, including the cancel flag checked in
						' PopulateXML, stays responsive.
						xmlElementTableProcessElements.AppendChild(xmlElementRow)
						ProcessNavigatorSupport.DoEvents()

						' The Filenames row ties the node's reference ID to the map file, path
						' relative to the multi-map root, page name and page size, so the page can
						' be located again from the workbook.
						xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)

						' Only one of the two references is set for a page, and both write to
						' column 1, so whichever is present becomes the Node Reference cell.
						If Not strNodeReference = "" Then
							AddCell(xmlElementRow, "", c_mstrDataTypeString, strNodeReference, "", 1)
						End If

						If Not strLinksPageReference = "" Then
							AddCell(xmlElementRow, "", c_mstrDataTypeString, strLinksPageReference, "", 1)
						End If

						' Path is stored relative to the multi-map root so the workbook does not
						' depend on the drive or folder the maps were exported from.
						AddCell(xmlElementRow, "", c_mstrDataTypeString, FileSupport.GetRelativePath(ProcessNavigatorSupport.MultiMapRoot(True), objMap.FullPathAndFileName, Nothing), "", 2)
						AddCell(xmlElementRow, "", c_mstrDataTypeString, objMapPage.Name, "", 3)
						AddCell(xmlElementRow, "", c_mstrDataTypeString, objMapPage.Height, "", 4)
						AddCell(xmlElementRow, "", c_mstrDataTypeString, objMapPage.Width, "", 5)

						xmlElementTableFilenames.AppendChild(xmlElementRow)
						ProcessNavigatorSupport.DoEvents()

						' ========================================
						' Output Flexilanes
						' ========================================

						Dim objFlexilane As Flexilane
						' Flexilanes get no text cell in column 3; their lane labels and layout go
						' to the Swimlane Attributes sheet through OutputSwimlaneAttributes, and
						' the row shares the reference ID that the swimlane row carries in column
						' 1.
						For Each objFlexilane In objMapPage.Flexilanes
							xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)

							' ========================================
							' Output ProcessElements
							' ========================================
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objFlexilane.Style, "", 1)
							' Reference IDs were assigned earlier by SetReferenceIDs; writing them
							' here never consumes new numbers.
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objFlexilane.ExcelReferenceID(), "", 2)
							OutputPositionalAndSizeInformation(xmlElementRow, objFlexilane)

							OutputProperties(xmlElementRow, xmlElementHeaderRow, objFlexilane)
							OutputSwimlaneAttributes(xmlElementTableSwimlaneAttributes, objFlexilane)

							xmlElementTableProcessElements.AppendChild(xmlElementRow)
							ProcessNavigatorSupport.DoEvents()

						Next

						Dim objActivity As Activity
						' Activities and deliverables were numbered in connectivity order by
						' GetConnectivity, but their rows are written here in the page's own
						' collection order.
						For Each objActivity In objMapPage.Activities
							xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)

							' ========================================
							' Output ProcessElements
							' ========================================
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objActivity.Style, "", 1)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objActivity.ExcelReferenceID(), "", 2)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objActivity.Name, "", 3)
							' Predecessors combine Inputs and then InputActivities into one
							' comma-separated list such as "AAB.002, AAB.005"; the cell is left
							' out when the list is empty.
							Dim stbPredecessors As New Text.StringBuilder()
							GetPredecessors(objActivity.Inputs, stbPredecessors)
							GetPredecessors(objActivity.InputActivities, stbPredecessors)
							If stbPredecessors.Length > 0 Then
								AddCell(xmlElementRow, "", c_mstrDataTypeString, stbPredecessors.ToString, "", 4)
							End If
							' DrillDown is "Yes" for the default behaviour only when the activity
							' has a child node, and always for the external behaviour; any other
							' behaviour leaves column 5 blank, which the column's validation
							' message accepts.
							Select Case objActivity.DrillDownBehaviour
								Case ElementBase.enumDrillDownBehaviour.trDrillDownDefault
									If Not objActivity.Node Is Nothing Then
										AddCell(xmlElementRow, "", c_mstrDataTypeString, "Yes", "", 5)
									End If
								Case ElementBase.enumDrillDownBehaviour.trDrillDownExternal
									AddCell(xmlElementRow, "", c_mstrDataTypeString, "Yes", "", 5)
							End Select

							' Positional cells go in columns 8 to 11 and connection-point counts
							' in 12 to 15, matching the header row built in CreateWorkbook.
							OutputPositionalAndSizeInformation(xmlElementRow, objActivity)
							OutputConnectionPoints(xmlElementRow, objActivity)
							OutputProperties(xmlElementRow, xmlElementHeaderRow, objActivity)
							OutputHyperlinks(xmlElementTableHyperlinks, objActivity)

							xmlElementTableProcessElements.AppendChild(xmlElementRow)
							ProcessNavigatorSupport.DoEvents()
						Next

						Dim objDeliverable As Deliverable
						' Deliverables list Suppliers followed by InputDeliverables as
						' predecessors, and also get the label format in column 16, which no other
						' element type writes.
						For Each objDeliverable In objMapPage.Deliverables
							xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)

							' ========================================
							' Output ProcessElements
							' ========================================
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objDeliverable.Style, "", 1)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objDeliverable.ExcelReferenceID(), "", 2)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objDeliverable.Name, "", 3)
							Dim stbPredecessors As New Text.StringBuilder()
							GetPredecessors(objDeliverable.Suppliers, stbPredecessors)
							GetPredecessors(objDeliverable.InputDeliverables, stbPredecessors)
							If stbPredecessors.Length > 0 Then
								AddCell(xmlElementRow, "", c_mstrDataTypeString, stbPredecessors.ToString, "", 4)
							End If
							OutputPositionalAndSizeInformation(xmlElementRow, objDeliverable)
							OutputConnectionPoints(xmlElementRow, objDeliverable)
							OutputDeliverableLabel(xmlElementRow, objDeliverable)
							OutputProperties(xmlElementRow, xmlElementHeaderRow, objDeliverable)
							OutputHyperlinks(xmlElementTableHyperlinks, objDeliverable)

							xmlElementTableProcessElements.AppendChild(xmlElementRow)
							ProcessNavigatorSupport.DoEvents()
						Next

						Dim objHyperlinkCircle As HyperlinkCircle
						' Hyperlink circles and the feedback e-mails below carry positions and
						' properties but no connection points or predecessors.
						For Each objHyperlinkCircle In objMapPage.HyperlinkCircles
							xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)

							' ========================================
							' Output ProcessElements
							' ========================================
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objHyperlinkCircle.Style, "", 1)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objHyperlinkCircle.ExcelReferenceID(), "", 2)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objHyperlinkCircle.Name, "", 3)
							OutputPositionalAndSizeInformation(xmlElementRow, objHyperlinkCircle)
							OutputProperties(xmlElementRow, xmlElementHeaderRow, objHyperlinkCircle)
							OutputHyperlinks(xmlElementTableHyperlinks, objHyperlinkCircle)

							xmlElementTableProcessElements.AppendChild(xmlElementRow)
							ProcessNavigatorSupport.DoEvents()
						Next

						Dim objFeedbackEmail As FeedbackEmail
						For Each objFeedbackEmail In objMapPage.FeedbackEmails
							xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)

							' ========================================
							' Output ProcessElements
							' ========================================
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objFeedbackEmail.Style, "", 1)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objFeedbackEmail.ExcelReferenceID(), "", 2)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objFeedbackEmail.Name, "", 3)
							OutputPositionalAndSizeInformation(xmlElementRow, objFeedbackEmail)
							OutputProperties(xmlElementRow, xmlElementHeaderRow, objFeedbackEmail)

							xmlElementTableProcessElements.AppendChild(xmlElementRow)
							ProcessNavigatorSupport.DoEvents()
						Next

						Dim objUnknownShapePlaceholder As UnknownShapePlaceholder
						Dim strMissingShape As String
						' Placeholders stand for shapes that could not be recognised; their row
						' mirrors an activity's layout so the missing shape can be restored from
						' the workbook.
						For Each objUnknownShapePlaceholder In objMapPage.UnknownShapePlaceholders
							xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)

							' ========================================
							' Output ProcessElements
							' ========================================
							strMissingShape = objUnknownShapePlaceholder.Properties.Item("MissingShape").Value
							' The shape master written in column 1 is the recorded MissingShape
							' name, except that "Node" and an empty value both map to
							' UnknownShapePlaceholderNode.
							If Not strMissingShape = "" Then
								If strMissingShape = "Node" Then
									AddCell(xmlElementRow, "", c_mstrDataTypeString, "UnknownShapePlaceholderNode", "", 1)
								Else
									AddCell(xmlElementRow, "", c_mstrDataTypeString, strMissingShape, "", 1)
								End If
							Else
								' If, for some unknown reason, the MissingShape isn't recorded then use the base name
								AddCell(xmlElementRow, "", c_mstrDataTypeString, "UnknownShapePlaceholderNode", "", 1)
							End If
							' Their predecessors come from the targets of InputElements rather
							' than from typed input collections.
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objUnknownShapePlaceholder.ExcelReferenceID(), "", 2)
							AddCell(xmlElementRow, "", c_mstrDataTypeString, objUnknownShapePlaceholder.Name, "", 3)
							Dim stbPredecessors As New Text.StringBuilder()
							' ProcessUnknownShapePlaceholderOutputs must run after earlier rows
							' exist, because it edits the predecessor cells of rows already in the
							' table rather than writing new ones.
							GetUnknownShapePlaceholderPredecessors(objUnknownShapePlaceholder.InputElements(), stbPredecessors)
							If stbPredecessors.Length > 0 Then
								AddCell(xmlElementRow, "", c_mstrDataTypeString, stbPredecessors.ToString, "", 4)
							End If

							' Called before this placeholder's own row is appended, so it only
							' updates rows of other elements already present in the table.
							ProcessUnknownShapePlaceholderOutputs(objUnknownShapePlaceholder, xmlElementTableProcessElements)
							OutputPositionalAndSizeInformation(xmlElementRow, objUnknownShapePlaceholder)
							OutputConnectionPoints(xmlElementRow, objUnknownShapePlaceholder)
							OutputProperties(xmlElementRow, xmlElementHeaderRow, objUnknownShapePlaceholder)
							OutputHyperlinks(xmlElementTableHyperlinks, objUnknownShapePlaceholder)

							xmlElementTableProcessElements.AppendChild(xmlElementRow)
							ProcessNavigatorSupport.DoEvents()
						Next

						Dim objRelationship As Relationship
						' Relationships produce rows on the Connectors sheet only;
						' OutputRelationship drops any whose ends are not both connectable shapes.
						For Each objRelationship In objMapPage.Relationships
							OutputRelationship(xmlElementTableConnectors, objRelationship)
						Next

						' ========================================
						' Output metrics
						' ========================================

						xmlElementMetric = CType(xmlElementTableMetrics.SelectSingleNode("ss:Row[2]/ss:Cell[1]/ss:Data", mobjXMLNSManager), System.Xml.XmlElement)
						' The hidden Metrics sheet holds one running total in row 2, column 1;
						' each exported page adds its non-native shape count, so a first page with
						' 3 such shapes turns "0" into "3".
						xmlElementMetric.InnerText = CType(CInt(xmlElementMetric.InnerText) + objMapPage.NonRenvarexShapes.Count, String)

					End If
				End If
			Next

			' Every table's ExpandedRowCount and ExpandedColumnCount are recomputed after all rows
			' for the map are in, so the declared extent covers the rows and property columns just
			' added.
			SetRowColumnCount(xmlElementTableProcessElements)
			SetRowColumnCount(xmlElementTableSwimlaneAttributes)
			SetRowColumnCount(xmlElementTableHyperlinks)
			SetRowColumnCount(xmlElementTableConnectors)
			SetRowColumnCount(xmlElementTableFilenames)
			SetRowColumnCount(xmlElementTableMetrics)

		End If

		' True means the map was exported; False means one of the checks above blocked it.
		Return Not bolVersionIsCurrent
	End Function
	''' <summary>
	''' Writes one Connectors row: shape master, source and target reference IDs, text, the two edge
	''' names and the two pin-point numbers, in columns 1 to 8 as headed in CreateWorkbook.
	''' </summary>
	Private Sub OutputRelationship(ByVal objXMLElementTableConnectors As System.Xml.XmlElement, ByVal objRelationship As Relationship)
		Dim xmlElementRow As System.Xml.XmlElement
		' Both ends must be connectable shapes; otherwise no row is written and the relationship
		' is left out of the workbook without a message.
		If IsValidExcelRelationship(objRelationship) Then
			With objRelationship
				xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
				Dim objSourceConnectedElement As RelationshipConnection = .SourceConnectedElement
				Dim objTargetConnectedElement As RelationshipConnection = .TargetConnectedElement

				AddCell(xmlElementRow, "", c_mstrDataTypeString, .Style, "", 1)
				' The reference IDs come from SetReferenceIDs, so a connected element that was
				' never numbered yields an empty or default ID in this cell.
				AddCell(xmlElementRow, "", c_mstrDataTypeString, objSourceConnectedElement.Element.ExcelReferenceID.ToString(), "", 2)
				AddCell(xmlElementRow, "", c_mstrDataTypeString, objTargetConnectedElement.Element.ExcelReferenceID.ToString(), "", 3)
				AddCell(xmlElementRow, "", c_mstrDataTypeString, .Name, "", 4)
				' Edge names match the Edges look-up list (Top, Right, Bottom, Left) that the
				' Connectors sheet validates columns 5 and 6 against.
				AddCell(xmlElementRow, "", c_mstrDataTypeString, GetExcelEdge(objSourceConnectedElement.Side), "", 5)
				AddCell(xmlElementRow, "", c_mstrDataTypeString, GetExcelEdge(objTargetConnectedElement.Side), "", 6)
				AddCell(xmlElementRow, "", c_mstrDataTypeString, objSourceConnectedElement.PinPoint.ToString, "", 7)
				AddCell(xmlElementRow, "", c_mstrDataTypeString, objTargetConnectedElement.PinPoint.ToString, "", 8)

				objXMLElementTableConnectors.AppendChild(xmlElementRow)
				ProcessNavigatorSupport.DoEvents()
			End With
		End If
	End Sub
	''' <summary>
	''' True only when both the source and the target connection pass IsValidConnectableElement.
	''' </summary>
	Private Function IsValidExcelRelationship(ByVal objRelationship As Relationship) As Boolean
		Dim bolValid As Boolean = False

		If IsValidConnectableElement(objRelationship.SourceConnectedElement) Then
			If IsValidConnectableElement(objRelationship.TargetConnectedElement) Then
				bolValid = True
			End If
		End If
		Return bolValid
	End Function

	''' <summary>
	''' Delegates the decision to VisioSupport.IsConnectableShape using the connection's shape type.
	''' </summary>
	Private Function IsValidConnectableElement(ByVal objRelationshipConnection As RelationshipConnection) As Boolean
		Return VisioSupport.IsConnectableShape(objRelationshipConnection.ShapeType)

	End Function
	''' <summary>
	''' Converts a side enum to the edge word used in the Edges look-up list; ssUnknown gives an
	''' empty string and any unlisted value returns Nothing, and AddCell writes both as a cell with
	''' no text.
	''' </summary>
	Private Function GetExcelEdge(ByVal intPNSide As ProcessNavigatorConstants.ShapeSides) As String
		Dim strSide As String = Nothing
		Select Case intPNSide
			Case ProcessNavigatorConstants.ShapeSides.ssBottom
				strSide = "Bottom"
			Case ProcessNavigatorConstants.ShapeSides.ssLeft
				strSide = "Left"
			Case ProcessNavigatorConstants.ShapeSides.ssRight
				strSide = "Right"
			Case ProcessNavigatorConstants.ShapeSides.sstop
				strSide = "Top"
			Case ProcessNavigatorConstants.ShapeSides.ssUnknown
				strSide = ""
		End Select
		Return strSide
	End Function

	''' <summary>
	''' Writes one Swimlane Attributes row keyed by the flexilane's reference ID in column 1, using
	''' the column layout and validations set up in CreateWorkbook and
	''' AddSwimlaneAttributesDataValidation.
	''' </summary>
	Private Sub OutputSwimlaneAttributes(ByVal objXMLElementTableSwimlaneAttributes As System.Xml.XmlElement, ByVal objFlexilane As Flexilane)
		Dim strExcelReference As String = objFlexilane.ExcelReferenceID.ToString()
		Dim xmlElementRow As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementRow, "", c_mstrDataTypeString, strExcelReference, "", 1)
		' Label height is written with the Number type, so Excel treats it as numeric and the 0 to
		' 100 whole-number validation on column 2 applies.
		AddCell(xmlElementRow, "", c_mstrDataTypeNumber, objFlexilane.LabelHeight.ToString, "", 2)

		Dim strLayout As String = Nothing
		' Only the two known layouts produce text; any other value leaves Nothing, which AddCell
		' writes as an empty cell under the Swimlane_Layout list.
		Select Case objFlexilane.Layout
			Case Swimlane.trSwimlaneLayout.trHorizontal
				strLayout = "Horizontal"
			Case Swimlane.trSwimlaneLayout.trVertical
				strLayout = "Vertical"
		End Select
		AddCell(xmlElementRow, "", c_mstrDataTypeString, strLayout, "", 3)
		' "Yes" or blank is the convention shared with the DrillDown column; a False value writes
		' no cell at all.
		If objFlexilane.LaneColour Then
			AddCell(xmlElementRow, "", c_mstrDataTypeString, "Yes", "", 4)
		End If

		' Visible lanes uses validation 1 to 9, matching the nine lane column pairs in the header.
		AddCell(xmlElementRow, "", c_mstrDataTypeNumber, objFlexilane.VisibleLanesCount.ToString, "", 5)

		Dim objLane As Lane
		Dim intIndex As Integer = 6
		' Lanes fill pairs of columns from 6: lane 1 width and text in 6 and 7, lane 2 in 8 and 9,
		' up to lane 9 in 22 and 23.
		For Each objLane In objFlexilane.Lanes
			AddCell(xmlElementRow, "", c_mstrDataTypeNumber, objLane.Width.ToString, "", intIndex)
			intIndex += 1
			AddCell(xmlElementRow, "", c_mstrDataTypeString, objLane.LaneText, "", intIndex)
			intIndex += 1
		Next

		' These three cells sit at fixed columns after the nine lane pairs, regardless of how many
		' lanes the flexilane has.
		AddCell(xmlElementRow, "", c_mstrDataTypeString, objFlexilane.SizedToPage.ToString, "", 24)
		AddCell(xmlElementRow, "", c_mstrDataTypeString, objFlexilane.Height.ToString, "", 25)
		AddCell(xmlElementRow, "", c_mstrDataTypeString, objFlexilane.Width.ToString, "", 26)

		objXMLElementTableSwimlaneAttributes.AppendChild(xmlElementRow)
		ProcessNavigatorSupport.DoEvents()
	End Sub
	''' <summary>
	''' Writes one Hyperlinks row per hyperlink, each starting with the owning element's reference
	''' ID so links can be matched back to their element; an element with no hyperlinks writes
	''' nothing.
	''' </summary>
	Private Sub OutputHyperlinks(ByVal objXMLElementTableHyperlinks As System.Xml.XmlElement, ByVal objElementBase As ElementBase)
		Dim strExcelReference As String = objElementBase.ExcelReferenceID.ToString()
		Dim xmlElementRow As System.Xml.XmlElement

		Dim objHyperlink As Hyperlink
		For Each objHyperlink In objElementBase.Hyperlinks
			xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
			AddCell(xmlElementRow, "", c_mstrDataTypeString, strExcelReference, "", 1)
			AddCell(xmlElementRow, "", c_mstrDataTypeString, objHyperlink.Address, "", 2)
			AddCell(xmlElementRow, "", c_mstrDataTypeString, objHyperlink.SubAddress, "", 3)
			AddCell(xmlElementRow, "", c_mstrDataTypeString, objHyperlink.Description, "", 4)

			objXMLElementTableHyperlinks.AppendChild(xmlElementRow)
			ProcessNavigatorSupport.DoEvents()
		Next
	End Sub
	''' <summary>
	''' Columns 8 to 11 hold PageX, PageY, Height and Width as String cells, so the values are
	''' written as the element reports them without numeric conversion.
	''' </summary>
	Private Sub OutputPositionalAndSizeInformation(ByVal objXMLElementRow As System.Xml.XmlElement, ByVal objElementBase As ElementBase)
		With objElementBase
			AddCell(objXMLElementRow, "", c_mstrDataTypeString, .PageX, "", 8)
			AddCell(objXMLElementRow, "", c_mstrDataTypeString, .PageY, "", 9)
			AddCell(objXMLElementRow, "", c_mstrDataTypeString, .Height, "", 10)
			AddCell(objXMLElementRow, "", c_mstrDataTypeString, .Width, "", 11)
		End With
	End Sub
	''' <summary>
	''' Columns 12 to 15 hold top, bottom, left and right connection-point counts; zero counts
	''' become blank cells through GetExcelConnectionPointString.
	''' </summary>
	Private Sub OutputConnectionPoints(ByVal objXMLElementRow As System.Xml.XmlElement, ByVal objVariableConnectionPointsElementBase As VariableConnectionPointsElementBase)
		With objVariableConnectionPointsElementBase
			AddCell(objXMLElementRow, "", c_mstrDataTypeString, GetExcelConnectionPointString(.TopConnectionPoints), "", 12)
			AddCell(objXMLElementRow, "", c_mstrDataTypeString, GetExcelConnectionPointString(.BottomConnectionPoints), "", 13)
			AddCell(objXMLElementRow, "", c_mstrDataTypeString, GetExcelConnectionPointString(.LeftConnectionPoints), "", 14)
			AddCell(objXMLElementRow, "", c_mstrDataTypeString, GetExcelConnectionPointString(.RightConnectionPoints), "", 15)
		End With
	End Sub
	''' <summary>
	''' Column 16 is the Label column, filled only for deliverables.
	''' </summary>
	Private Sub OutputDeliverableLabel(ByVal objXMLElementRow As System.Xml.XmlElement, ByVal objDeliverable As Deliverable)
		AddCell(objXMLElementRow, "", c_mstrDataTypeString, objDeliverable.Format, "", 16)
	End Sub
	''' <summary>
	''' Zero is written as an empty string so the cell stays blank, which fits the 1 to 10
	''' whole-number validation on columns 12 to 15; for example 0 gives "" and 4 gives "4".
	''' </summary>
	Private Function GetExcelConnectionPointString(ByVal intConnnectionPointsValue As Integer) As String
		Dim strExcel As String
		If intConnnectionPointsValue = 0 Then
			strExcel = ""
		Else
			strExcel = intConnnectionPointsValue.ToString
		End If
		Return strExcel
	End Function
	''' <summary>
	''' The processing instruction is what lets Windows and Excel open the saved XML file as a
	''' workbook rather than as plain XML.
	''' </summary>
	Private Sub AddExcelXMLHeader()
		' <?xml version="1.0"?>
		Dim xmlDeclaration As System.Xml.XmlDeclaration
		xmlDeclaration = mobjXMLDoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
		mobjXMLDoc.AppendChild(xmlDeclaration)

		' <?mso-application progid="Excel.Sheet"?>
		Dim xmlProcessingInstruction As System.Xml.XmlProcessingInstruction
		' Builds progid="Excel.Sheet" with literal quote characters, since a processing
		' instruction's data is written out verbatim.
		xmlProcessingInstruction = mobjXMLDoc.CreateProcessingInstruction("mso-application", "progid=" & ControlChars.Quote & "Excel.Sheet" & ControlChars.Quote)
		mobjXMLDoc.AppendChild(xmlProcessingInstruction)
	End Sub
	''' <summary>
	''' Creates the Styles block; every style ID here must match the strings passed to AddCell and
	''' to the column StyleID attributes, or Excel falls back to the default look.
	''' </summary>
	Private Function CreateStyles(ByVal objXMLElementWorkbook As System.Xml.XmlElement) As System.Xml.XmlElement
		Dim xmlElementStyles As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Styles", c_mstrXMLNSSpreadsheet)
		Dim xmlElementStyle As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Style", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementStyle, "ss", "ID", c_mstrXMLNSSpreadsheet, "Default")
		AddAttribute(xmlElementStyle, "ss", "Name", c_mstrXMLNSSpreadsheet, "Normal")

		Dim xmlElementAlignment As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Alignment", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementAlignment, "ss", "Vertical", c_mstrXMLNSSpreadsheet, "Bottom")
		xmlElementStyle.AppendChild(xmlElementAlignment)

		Dim xmlElementBorders As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Borders", c_mstrXMLNSSpreadsheet)
		xmlElementStyle.AppendChild(xmlElementBorders)

		Dim xmlElementFont As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Font", c_mstrXMLNSSpreadsheet)
		xmlElementStyle.AppendChild(xmlElementFont)

		Dim xmlElementInterior As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Interior", c_mstrXMLNSSpreadsheet)
		xmlElementStyle.AppendChild(xmlElementInterior)

		Dim xmlElementNumberFormat As System.Xml.XmlElement = mobjXMLDoc.CreateElement("NumberFormat", c_mstrXMLNSSpreadsheet)
		xmlElementStyle.AppendChild(xmlElementNumberFormat)

		Dim xmlElementProtection As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Protection", c_mstrXMLNSSpreadsheet)
		xmlElementStyle.AppendChild(xmlElementProtection)

		' The Default style, named Normal, is the base for any cell without a StyleID.
		xmlElementStyles.AppendChild(xmlElementStyle)

		' Column Header
		' ----------------
		xmlElementStyle = mobjXMLDoc.CreateElement("Style", c_mstrXMLNSSpreadsheet)
		' Header cells: centred, bold, with a thin bottom border and a heavier top border.
		AddAttribute(xmlElementStyle, "ss", "ID", c_mstrXMLNSSpreadsheet, "sColumnHeader")

		xmlElementAlignment = mobjXMLDoc.CreateElement("Alignment", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementAlignment, "ss", "Horizontal", c_mstrXMLNSSpreadsheet, "Center")
		AddAttribute(xmlElementAlignment, "ss", "Vertical", c_mstrXMLNSSpreadsheet, "Bottom")
		xmlElementStyle.AppendChild(xmlElementAlignment)

		Dim xmlElementBorder As System.Xml.XmlElement
		xmlElementBorders = mobjXMLDoc.CreateElement("Borders", c_mstrXMLNSSpreadsheet)
		xmlElementBorder = mobjXMLDoc.CreateElement("Border", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementBorder, "ss", "Position", c_mstrXMLNSSpreadsheet, "Bottom")
		AddAttribute(xmlElementBorder, "ss", "LineStyle", c_mstrXMLNSSpreadsheet, "Continuous")
		AddAttribute(xmlElementBorder, "ss", "Weight", c_mstrXMLNSSpreadsheet, "1")
		xmlElementBorders.AppendChild(xmlElementBorder)
		xmlElementBorder = mobjXMLDoc.CreateElement("Border", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementBorder, "ss", "Position", c_mstrXMLNSSpreadsheet, "Top")
		AddAttribute(xmlElementBorder, "ss", "LineStyle", c_mstrXMLNSSpreadsheet, "Continuous")
		AddAttribute(xmlElementBorder, "ss", "Weight", c_mstrXMLNSSpreadsheet, "2")
		xmlElementBorders.AppendChild(xmlElementBorder)
		xmlElementStyle.AppendChild(xmlElementBorders)

		xmlElementFont = mobjXMLDoc.CreateElement("Font", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementFont, "ss", "Bold", c_mstrXMLNSSpreadsheet, "1")
		xmlElementStyle.AppendChild(xmlElementFont)

		xmlElementInterior = mobjXMLDoc.CreateElement("Interior", c_mstrXMLNSSpreadsheet)
		xmlElementStyle.AppendChild(xmlElementInterior)

		xmlElementStyles.AppendChild(xmlElementStyle)

		' Values
		' -----------
		xmlElementStyle = mobjXMLDoc.CreateElement("Style", c_mstrXMLNSSpreadsheet)
		' Plain style for look-up list entries other than the last in each list.
		AddAttribute(xmlElementStyle, "ss", "ID", c_mstrXMLNSSpreadsheet, "sValue")

		xmlElementAlignment = mobjXMLDoc.CreateElement("Alignment", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementAlignment, "ss", "Vertical", c_mstrXMLNSSpreadsheet, "Bottom")
		xmlElementStyle.AppendChild(xmlElementAlignment)

		xmlElementBorders = mobjXMLDoc.CreateElement("Borders", c_mstrXMLNSSpreadsheet)
		xmlElementStyle.AppendChild(xmlElementBorders)

		xmlElementInterior = mobjXMLDoc.CreateElement("Interior", c_mstrXMLNSSpreadsheet)
		xmlElementStyle.AppendChild(xmlElementInterior)

		xmlElementStyles.AppendChild(xmlElementStyle)

		' Last Value
		' -----------
		xmlElementStyle = mobjXMLDoc.CreateElement("Style", c_mstrXMLNSSpreadsheet)
		' Same as sValue plus a heavy bottom border, used on the final entry of each look-up list
		' to close it off.
		AddAttribute(xmlElementStyle, "ss", "ID", c_mstrXMLNSSpreadsheet, "sLastValue")

		xmlElementAlignment = mobjXMLDoc.CreateElement("Alignment", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementAlignment, "ss", "Vertical", c_mstrXMLNSSpreadsheet, "Bottom")
		xmlElementStyle.AppendChild(xmlElementAlignment)

		xmlElementBorders = mobjXMLDoc.CreateElement("Borders", c_mstrXMLNSSpreadsheet)
		xmlElementBorder = mobjXMLDoc.CreateElement("Border", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementBorder, "ss", "Position", c_mstrXMLNSSpreadsheet, "Bottom")
		AddAttribute(xmlElementBorder, "ss", "LineStyle", c_mstrXMLNSSpreadsheet, "Continuous")
		AddAttribute(xmlElementBorder, "ss", "Weight", c_mstrXMLNSSpreadsheet, "2")
		xmlElementBorders.AppendChild(xmlElementBorder)
		xmlElementStyle.AppendChild(xmlElementBorders)

		xmlElementInterior = mobjXMLDoc.CreateElement("Interior", c_mstrXMLNSSpreadsheet)
		xmlElementStyle.AppendChild(xmlElementInterior)

		xmlElementStyles.AppendChild(xmlElementStyle)

		' Default to text formatting
		' ------------
		xmlElementStyle = mobjXMLDoc.CreateElement("Style", c_mstrXMLNSSpreadsheet)
		' Text format with wrapping; assigned to the reference and text columns so typed entries
		' are kept as text rather than converted to numbers.
		AddAttribute(xmlElementStyle, "ss", "ID", c_mstrXMLNSSpreadsheet, "sCellFormatText")

		xmlElementAlignment = mobjXMLDoc.CreateElement("Alignment", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementAlignment, "ss", "Vertical", c_mstrXMLNSSpreadsheet, "Bottom")
		AddAttribute(xmlElementAlignment, "ss", "WrapText", c_mstrXMLNSSpreadsheet, "1")
		xmlElementStyle.AppendChild(xmlElementAlignment)

		Dim xmlElementNumberFormatString As System.Xml.XmlElement = mobjXMLDoc.CreateElement("NumberFormat", c_mstrXMLNSSpreadsheet)
		' "@" is Excel's text number format.
		AddAttribute(xmlElementNumberFormatString, "ss", "NumberFormat", c_mstrXMLNSSpreadsheet, "@")
		xmlElementStyle.AppendChild(xmlElementNumberFormatString)

		xmlElementStyles.AppendChild(xmlElementStyle)

		' Short Date
		' ----------------
		xmlElementStyle = mobjXMLDoc.CreateElement("Style", c_mstrXMLNSSpreadsheet)
		' The three date styles are chosen per cell by CreateColumn, depending on whether a parsed
		' date has a day part, a time part or both.
		AddAttribute(xmlElementStyle, "ss", "ID", c_mstrXMLNSSpreadsheet, "sCellFormatShortDate")

		Dim xmlElementNumberFormatShortDate As System.Xml.XmlElement = mobjXMLDoc.CreateElement("NumberFormat", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementNumberFormatShortDate, "ss", "Format", c_mstrXMLNSSpreadsheet, "Short Date")
		xmlElementStyle.AppendChild(xmlElementNumberFormatShortDate)

		xmlElementStyles.AppendChild(xmlElementStyle)

		' Short Time
		' ----------------
		xmlElementStyle = mobjXMLDoc.CreateElement("Style", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementStyle, "ss", "ID", c_mstrXMLNSSpreadsheet, "sCellFormatShortTime")

		Dim xmlElementNumberFormatShortTime As System.Xml.XmlElement = mobjXMLDoc.CreateElement("NumberFormat", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementNumberFormatShortTime, "ss", "Format", c_mstrXMLNSSpreadsheet, "Short Time")
		xmlElementStyle.AppendChild(xmlElementNumberFormatShortTime)

		xmlElementStyles.AppendChild(xmlElementStyle)

		' General Date
		' ----------------
		xmlElementStyle = mobjXMLDoc.CreateElement("Style", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementStyle, "ss", "ID", c_mstrXMLNSSpreadsheet, "sCellFormatGeneralDate")

		Dim xmlElementNumberFormatGeneralDate As System.Xml.XmlElement = mobjXMLDoc.CreateElement("NumberFormat", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementNumberFormatGeneralDate, "ss", "Format", c_mstrXMLNSSpreadsheet, "General Date")
		xmlElementStyle.AppendChild(xmlElementNumberFormatGeneralDate)

		xmlElementStyles.AppendChild(xmlElementStyle)

		' The caller appends the returned Styles element to the workbook.
		Return xmlElementStyles
	End Function
	''' <summary>
	''' Declares the named ranges that the data validations use as list sources; each RefersTo range
	''' must match the rows written on the Look-up Lists sheet in CreateWorkbook.
	''' </summary>
	Private Function CreateNames(ByVal xmlElementWorkbook As System.Xml.XmlElement) As System.Xml.XmlElement
		Dim xmlElementNames As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Names", c_mstrXMLNSSpreadsheet)

		Dim xmlElementNamedRange As System.Xml.XmlElement

		' Trace against the look-up sheet: Shapes is row 2, Connection_Masters row 6, Edges rows
		' 10 to 13, Relative_Positions rows 17 to 24, Swimlane_Layout rows 27 to 28, all in column
		' 1.
		xmlElementNamedRange = mobjXMLDoc.CreateElement("NamedRange", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementNamedRange, "ss", "Name", c_mstrXMLNSSpreadsheet, "Shapes")
		AddAttribute(xmlElementNamedRange, "ss", "RefersTo", c_mstrXMLNSSpreadsheet, "='Look-up Lists'!R2C1:R2C1")
		xmlElementNames.AppendChild(xmlElementNamedRange)

		xmlElementNamedRange = mobjXMLDoc.CreateElement("NamedRange", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementNamedRange, "ss", "Name", c_mstrXMLNSSpreadsheet, "Connection_Masters")
		AddAttribute(xmlElementNamedRange, "ss", "RefersTo", c_mstrXMLNSSpreadsheet, "='Look-up Lists'!R6C1:R6C1")
		xmlElementNames.AppendChild(xmlElementNamedRange)

		xmlElementNamedRange = mobjXMLDoc.CreateElement("NamedRange", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementNamedRange, "ss", "Name", c_mstrXMLNSSpreadsheet, "Edges")
		' R10C1:R13C1 covers the four edge rows written after the Edges header at row 9.
		AddAttribute(xmlElementNamedRange, "ss", "RefersTo", c_mstrXMLNSSpreadsheet, "='Look-up Lists'!R10C1:R13C1")
		xmlElementNames.AppendChild(xmlElementNamedRange)

		xmlElementNamedRange = mobjXMLDoc.CreateElement("NamedRange", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementNamedRange, "ss", "Name", c_mstrXMLNSSpreadsheet, "Relative_Positions")
		AddAttribute(xmlElementNamedRange, "ss", "RefersTo", c_mstrXMLNSSpreadsheet, "='Look-up Lists'!R17C1:R24C1")
		xmlElementNames.AppendChild(xmlElementNamedRange)

		xmlElementNamedRange = mobjXMLDoc.CreateElement("NamedRange", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementNamedRange, "ss", "Name", c_mstrXMLNSSpreadsheet, "Swimlane_Layout")
		AddAttribute(xmlElementNamedRange, "ss", "RefersTo", c_mstrXMLNSSpreadsheet, "='Look-up Lists'!R27C1:R28C1")
		xmlElementNames.AppendChild(xmlElementNamedRange)

		Return xmlElementNames
	End Function
	''' <summary>
	''' Names the sheet through the ss:Name attribute; OutputMap and the Metrics lookup find sheets
	''' by this name.
	''' </summary>
	Private Function CreateWorksheet(ByVal strWorksheetName As String) As System.Xml.XmlElement
		Dim xmlElementWorksheet As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Worksheet", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementWorksheet, "ss", "Name", c_mstrXMLNSSpreadsheet, strWorksheetName)
		Return xmlElementWorksheet
	End Function
	''' <summary>
	''' Every table starts with declared counts of 1; SetRowColumnCount updates these attributes in
	''' place rather than adding them, so every table must be created here before SetRowColumnCount
	''' can run on it.
	''' </summary>
	Private Function CreateTable() As System.Xml.XmlElement
		Dim xmlElementTable As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Table", c_mstrXMLNSSpreadsheet)
		' The x:FullColumns and x:FullRows flags below tell Excel the table data is complete in
		' both directions.
		AddAttribute(xmlElementTable, "ss", "ExpandedColumnCount", c_mstrXMLNSSpreadsheet, "1")
		AddAttribute(xmlElementTable, "ss", "ExpandedRowCount", c_mstrXMLNSSpreadsheet, "1")
		AddAttribute(xmlElementTable, "x", "FullColumns", c_mstrXMLNSExcel, "1")
		AddAttribute(xmlElementTable, "x", "FullRows", c_mstrXMLNSExcel, "1")
		Return xmlElementTable
	End Function
	''' <summary>
	''' Sets widths for the first 14 Process Elements columns; columns beyond these, including
	''' property columns, take Excel's default width.
	''' </summary>
	Private Sub AddProcessElementsColumns(ByVal objXMLElementTable As System.Xml.XmlElement)
		Dim xmlElementColumn As System.Xml.XmlElement
		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "171")
		objXMLElementTable.AppendChild(xmlElementColumn)

		' Columns 2 and 3 (reference and text) use the text style so values typed later are not
		' converted.
		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "AutoFitWidth", c_mstrXMLNSSpreadsheet, "0")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "26.25")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "141.75")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "181.5")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "51.75")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "95")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "90")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "90")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "90")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "90")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "90")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "50")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "50")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "50")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "50")
		objXMLElementTable.AppendChild(xmlElementColumn)
	End Sub
	''' <summary>
	''' Adds validations to Process Elements: an input hint on DrillDown, a list on Relative
	''' Position, and a 1 to 10 whole-number range on the four connection-point columns.
	''' </summary>
	Private Sub AddProcessElementsDataValidation(ByVal objXMLElementWorksheet As System.Xml.XmlElement)
		Dim xmlElementDataValidation As System.Xml.XmlElement

		' Ranges run from row 2, the first data row under the header, down to row 65536.
		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)
		Dim objRange As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C5:R65536C5"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter 'Yes' or leave blank"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)


		' The list source is the Relative_Positions named range, so the allowed values are exactly
		' the eight entries on the Look-up Lists sheet.
		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)
		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C7:R65536C7"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "List"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Value", c_mstrXMLNSExcel)
		objRange.InnerText = "Relative_Positions"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		' One validation covers columns 12 to 15 at once; zero counts are left blank by
		' GetExcelConnectionPointString, so they never fail this check.
		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)
		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C12:R65536C15"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 1 and 10"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "1"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "10"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)
	End Sub
	''' <summary>
	''' Adds validations to Swimlane Attributes: percentages 0 to 100 on label and lane height
	''' columns, the Swimlane_Layout list on column 3, a Yes hint on column 4 and 1 to 9 on visible
	''' lanes.
	''' </summary>
	Private Sub AddSwimlaneAttributesDataValidation(ByVal objXMLElementWorksheet As System.Xml.XmlElement)
		Dim xmlElementDataValidation As System.Xml.XmlElement

		' Column 2 is Label Height (%), a percentage.
		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)
		Dim objRange As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C2:R65536C2"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 0 and 100"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "0"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "100"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		' Excel doesn't work well with my list inside data validation
		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)
		' Column 3 is Layout, and its values must match the names written by
		' OutputSwimlaneAttributes.
		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C3:R65536C3"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "List"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Value", c_mstrXMLNSExcel)
		objRange.InnerText = "Swimlane_Layout"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		' Column 4 is Apply Lane Colour, which takes "Yes" or blank.
		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C4:R65536C4"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter 'Yes' or leave blank"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		' Column 5 is Visible Lanes, limited to the nine lane column pairs available.
		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C5:R65536C5"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 1 and 9"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "1"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "9"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		' From here each even column from 6 to 22 is a lane height percentage; the odd columns
		' between them hold lane text and get no validation.
		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C6:R65536C6"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 0 and 100"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "0"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "100"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		' Column 8 is lane 2 height.
		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C8:R65536C8"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 0 and 100"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "0"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "100"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C10:R65536C10"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 0 and 100"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "0"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "100"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C12:R65536C12"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 0 and 100"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "0"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "100"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C14:R65536C14"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 0 and 100"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "0"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "100"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C16:R65536C16"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 0 and 100"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "0"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "100"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C18:R65536C18"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 0 and 100"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "0"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "100"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C20:R65536C20"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 0 and 100"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "0"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "100"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C22:R65536C22"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("InputMessage", c_mstrXMLNSExcel)
		objRange.InnerText = "Enter a number between 0 and 100"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "0"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "100"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

	End Sub
	''' <summary>
	''' Widths for the four Hyperlinks columns: source reference, address, sub address and
	''' description.
	''' </summary>
	Private Sub AddHyperlinksColumns(ByVal objXMLElementTable As System.Xml.XmlElement)
		Dim xmlElementColumn As System.Xml.XmlElement
		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "92.25")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "92.25")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "64.5")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "111")
		objXMLElementTable.AppendChild(xmlElementColumn)
	End Sub
	''' <summary>
	''' Widths for the 23 Swimlane Attributes columns up to lane 9 text; the odd-numbered lane text
	''' columns 7 to 23 use the text style.
	''' </summary>
	Private Sub AddSwimlaneAttributesColumns(ByVal objXMLElementTable As System.Xml.XmlElement)
		Dim xmlElementColumn As System.Xml.XmlElement
		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "110")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "90")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "70")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		' Column 7 is the first lane text column; every second column after it is text-formatted
		' as well.
		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "StyleID", c_mstrXMLNSSpreadsheet, "sCellFormatText")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "100")
		objXMLElementTable.AppendChild(xmlElementColumn)
	End Sub
	''' <summary>
	''' Widths for the Connectors sheet columns.
	''' </summary>
	Private Sub AddConnectorsColumns(ByVal objXMLElementTable As System.Xml.XmlElement)
		Dim xmlElementColumn As System.Xml.XmlElement
		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "86.25")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "92.25")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "88.5")
		objXMLElementTable.AppendChild(xmlElementColumn)

		' Index 5 makes this the fifth column, so column 4 (Text) keeps the default width and the
		' three columns after this one become 6, 7 and 8.
		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Index", c_mstrXMLNSSpreadsheet, "5")
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "66")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "63")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "82.5")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "79.5")
		objXMLElementTable.AppendChild(xmlElementColumn)
	End Sub
	''' <summary>
	''' Validates Connectors edges against the Edges list and pin points as whole numbers 1 to 40.
	''' </summary>
	Private Sub AddConnectorsDataValidation(ByVal objXMLElementWorksheet As System.Xml.XmlElement)
		Dim xmlElementDataValidation As System.Xml.XmlElement

		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		' Only this second DataValidation element is filled and appended; the one created just
		' above is replaced before use.
		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)
		Dim objRange As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C5:R65536C6"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "List"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Value", c_mstrXMLNSExcel)
		objRange.InnerText = "Edges"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)

		xmlElementDataValidation = mobjXMLDoc.CreateElement("DataValidation", c_mstrXMLNSExcel)

		' Columns 7 and 8 are the source and target pin points that OutputRelationship writes from
		' PinPoint.
		objRange = mobjXMLDoc.CreateElement("Range", c_mstrXMLNSExcel)
		objRange.InnerText = "R2C7:R65536C8"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Type", c_mstrXMLNSExcel)
		objRange.InnerText = "Whole"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Min", c_mstrXMLNSExcel)
		objRange.InnerText = "1"
		xmlElementDataValidation.AppendChild(objRange)

		objRange = mobjXMLDoc.CreateElement("Max", c_mstrXMLNSExcel)
		objRange.InnerText = "40"
		xmlElementDataValidation.AppendChild(objRange)

		objXMLElementWorksheet.AppendChild(xmlElementDataValidation)
	End Sub
	''' <summary>
	''' Widths for the five Relative Positional Overrides columns; this sheet gets a header only and
	''' no rows are written to it by the export.
	''' </summary>
	Private Sub AddRelativePositionalOverridesColumns(ByVal objXMLElementTable As System.Xml.XmlElement)
		Dim xmlElementColumn As System.Xml.XmlElement
		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "92.25")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "79.5")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "92.25")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "79.5")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "92.25")
		objXMLElementTable.AppendChild(xmlElementColumn)
	End Sub
	''' <summary>
	''' Widths for the five Filenames columns written per page in OutputMap.
	''' </summary>
	Private Sub AddFilenamesColumns(ByVal objXMLElementTable As System.Xml.XmlElement)
		Dim xmlElementColumn As System.Xml.XmlElement
		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "92.25")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "150")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "150")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "92.25")
		objXMLElementTable.AppendChild(xmlElementColumn)

		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "92.25")
		objXMLElementTable.AppendChild(xmlElementColumn)
	End Sub
	''' <summary>
	''' The look-up lists all sit in column 1, so only that column needs a width.
	''' </summary>
	Private Sub AddLookupListsColumns(ByVal objXMLElementTable As System.Xml.XmlElement)
		Dim xmlElementColumn As System.Xml.XmlElement
		xmlElementColumn = mobjXMLDoc.CreateElement("Column", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementColumn, "ss", "Width", c_mstrXMLNSSpreadsheet, "177.75")
		objXMLElementTable.AppendChild(xmlElementColumn)
	End Sub
	''' <summary>
	''' Two passes over the same properties put every visible property's cell before any hidden one,
	''' so new property columns for an element are allocated with visible properties first.
	''' </summary>
	Private Sub OutputProperties(ByVal objXMLElementRow As System.Xml.XmlElement, ByVal objXMLElementHeaderRow As System.Xml.XmlElement, ByVal objElementBase As ElementBase)
		Dim objProperties As Properties = objElementBase.Properties
		Dim objProperty As [Property]
		' The first pass writes visible properties only.
		For Each objProperty In objProperties
			CreateColumn(True, objProperty, objXMLElementRow, objXMLElementHeaderRow, objElementBase)
		Next
		' The second pass writes the remaining, hidden properties.
		For Each objProperty In objProperties
			CreateColumn(False, objProperty, objXMLElementRow, objXMLElementHeaderRow, objElementBase)
		Next
	End Sub
	''' <summary>
	''' Writes one property cell if the property's visibility matches the current pass, its
	''' upper-cased name does not contain DNE_, and its value is not empty; the column comes from
	''' mencPropertyColumns and the type from the property or the override file.
	''' </summary>
	Private Sub CreateColumn(ByVal bolPropertyIsvisible As Boolean, ByVal objProperty As [Property], ByVal objXMLElementRow As System.Xml.XmlElement, ByVal objXMLElementHeaderRow As System.Xml.XmlElement, ByVal objElementBase As ElementBase)
		If objProperty.Visible = bolPropertyIsvisible Then
			If Not objProperty.Name.ToUpper.Contains("DNE_") Then
				If Not objProperty.Value = "" Then
					' A property seen for the first time gets the next column after the header
					' row's last cell, with a header "Prop:" plus its name; for example, with
					' headers filling columns 1 to 16 the first property lands in column 17.
					Dim strPropertyColumnName As String = objProperty.Name
					Dim intColumn As Integer

					' ------------------------------------------------
					' Get the column index number for the column
					' ------------------------------------------------

					If mencPropertyColumns.Contains(strPropertyColumnName) Then
						intColumn = CInt(mencPropertyColumns(strPropertyColumnName))
					Else
						' GetColumnCount returns the index of the header row's last cell, so the
						' new column never collides with existing headers.
						intColumn = GetColumnCount(objXMLElementHeaderRow) + 1
						AddCell(objXMLElementHeaderRow, "sColumnHeader", c_mstrDataTypeString, "Prop:" & strPropertyColumnName, "", intColumn)
						' Recording the column here makes the same property name reuse it for
						' every later element and map.
						mencPropertyColumns.Add(intColumn, strPropertyColumnName)
					End If
					' ------------------------------------------------
					' Try and sort out property type
					' ------------------------------------------------
					Dim strValue As String = ""
					Dim strDataType As String = ""
					Dim strStyleID As String = ""
					' The property's own data type is used unless the override file listed this
					' property name, in which case the second stored element replaces it.
					Dim objDataType As ProcessNavigatorConstants.enumVisioDataTypes = objProperty.VisioDataType()
					If mencPropertiesXMLTypes.Contains(strPropertyColumnName) Then
						objDataType = CType(mencPropertiesXMLTypes(strPropertyColumnName)(1), ProcessNavigatorConstants.enumVisioDataTypes)
					End If

					' Types not handled below leave both the value and the type empty, so the cell
					' is written as an empty String cell.
					Select Case objDataType
						Case ProcessNavigatorConstants.enumVisioDataTypes.trString, ProcessNavigatorConstants.enumVisioDataTypes.trListFix
							strDataType = c_mstrDataTypeString
							Try
								strValue = objProperty.Value()
							Catch objException As Exception
								strValue = ""
							End Try
						' Booleans are written as 1 or 0, as Excel's Boolean data type expects.
						Case ProcessNavigatorConstants.enumVisioDataTypes.trBool
							strDataType = c_mstrDataTypeBoolean
							Try
								Dim bolPropertyValue As Boolean = CBool(objProperty.Value())
								If bolPropertyValue Then
									strValue = "1"
								Else
									strValue = "0"
								End If
							Catch objException As Exception
								strValue = ""
							End Try
						' Dates are written in round-trip ISO format and given a display style
						' according to which parts are present.
						Case ProcessNavigatorConstants.enumVisioDataTypes.trDate
							strDataType = c_mstrDataTypeDateTime
							Try
								' NoCurrentDateDefault gives a time-only text the minimum DateTime
								' date instead of today's date, which the next check relies on to
								' detect "no date given".
								Dim dtsTemp As DateTime = DateTime.Parse(objProperty.Value, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.NoCurrentDateDefault)
								Dim excelNullDateTime As New DateTime(1899, 12, 31)
								Dim ciiNullDateTime As New DateTime(1, 1, 1)
								' A time-only value is moved onto the day held in
								' excelNullDateTime, which Excel treats as the empty date, keeping
								' only the time of day.
								If dtsTemp.Date.CompareTo(ciiNullDateTime) = 0 Then
									' i.e. No date has been specified
									dtsTemp = excelNullDateTime.Add(dtsTemp.TimeOfDay)
								End If
								' The "o" format produces the round-trip ISO 8601 text that the
								' DateTime cell type reads.
								strValue = dtsTemp.ToString("o")
								' A value with a real day and a non-zero time, such as a day at
								' 09:15, gets the general date style; a day at midnight gets short
								' date; a value on the empty day gets short time.
								If Not dtsTemp.Date.CompareTo(excelNullDateTime) = 0 Then
									If dtsTemp.TimeOfDay.Ticks > 0 Then
										strStyleID = "sCellFormatGeneralDate"
									Else
										strStyleID = "sCellFormatShortDate"
									End If
								Else
									strStyleID = "sCellFormatShortTime"
								End If
							Catch objException As Exception
								strValue = ""
							End Try
						' Numbers and currency are both written as Number cells.
						Case ProcessNavigatorConstants.enumVisioDataTypes.trNumber, ProcessNavigatorConstants.enumVisioDataTypes.trCurrency
							strDataType = c_mstrDataTypeNumber
							Try
								' CDbl uses the current culture; the cell text uses the invariant
								' culture that the spreadsheet format expects.
								strValue = CDbl(objProperty.Value).ToString(Globalization.CultureInfo.InvariantCulture)
							Catch objException As Exception
								strValue = ""
							End Try

					End Select
					' Any failed conversion leaves an empty value, and an empty Number, Boolean or
					' DateTime cell would be invalid, so the type falls back to String.
					If strValue = "" Then
						strDataType = c_mstrDataTypeString
					End If
					' The style ID is only set for dates; other cells get no StyleID and take the
					' column or default style.
					AddCell(objXMLElementRow, strStyleID, strDataType, strValue, "", intColumn)
				End If
			End If
		End If
		' Runs for every property, including those filtered out above, so large property sets
		' still yield to the interface.
		ProcessNavigatorSupport.DoEvents()
	End Sub
	''' <summary>
	''' Reads an optional override file whose row elements carry rowName and rowVisioDataType
	''' attributes, storing the first type seen for each name into mencPropertiesXMLTypes.
	''' </summary>
	Private Sub LoadDataTypes(ByVal strXMLPropertiesFile As String)
		' ------------------------------------------------
		' Variable Declarations
		' ------------------------------------------------
		Dim xmlDoc As System.Xml.XmlDocument
		Dim xmlNodeList As System.Xml.XmlNodeList
		Dim intNode As Integer
		Dim bolNotXML As Boolean

		' ------------------------------------------------
		' Read the XML setup data for this element
		' ------------------------------------------------
		Dim strElementName As String = "row"
		Dim bolInvalidXML As Boolean = False

		' An empty path or a missing file both leave the table empty, so property types fall back
		' to each property's own data type.
		If strXMLPropertiesFile = "" Then
			' No problems - XML file is optional
			bolNotXML = True
		Else
			If Not FileSupport.FileExists(strXMLPropertiesFile) Then
				' No problems - XML file is optional
				bolNotXML = True
			End If
		End If

		' bolNotXML True means nothing is loaded and exported types come from the properties
		' themselves.
		If bolNotXML Then
			' Default to string on Export
		ElseIf Not strXMLPropertiesFile = "" Then
			' An OutOfMemoryException is thrown if you try and use
			' XMLDocument.Load to validate an arbritary text file,
			' so files larger than 150kB are ignored.
			If FileSupport.GetFileSizeInBytes(strXMLPropertiesFile) > 150000 Then
				' Too large to be a properties file
			Else
				' ------------------------------------------------
				' Instantiate the XMLDocument
				' ------------------------------------------------
				xmlDoc = New System.Xml.XmlDocument
				' With no resolver, external references in the file are not fetched while loading.
				xmlDoc.XmlResolver = Nothing
				' Only XmlException is caught, so malformed XML is silently ignored, while other
				' load failures such as file access errors leave the constructor as exceptions.
				Try
					xmlDoc.Load(strXMLPropertiesFile)
				Catch objXMLException As System.Xml.XmlException
					bolInvalidXML = True
				End Try
				' ------------------------------------------------
				' Extract the appropriate nodes from the document
				' ------------------------------------------------
				If Not strXMLPropertiesFile = "" And Not bolInvalidXML Then
					' The file must contain at least one ProcessNavigator element anywhere;
					' otherwise it is treated as invalid and ignored.
					If xmlDoc.GetElementsByTagName("ProcessNavigator").Count = 0 Then
						bolInvalidXML = True
					End If

					If Not strXMLPropertiesFile = "" And Not bolInvalidXML Then
						' GetElementsByTagName searches the whole document, so row elements at any
						' depth are read.
						xmlNodeList = xmlDoc.GetElementsByTagName(strElementName)
						If xmlNodeList.Count = 0 Then
							' No configuration information was provided
						Else
							' Rows are read in document order; for a name that appears twice only
							' the first row's type is kept, because later ones fail the Contains
							' check.
							For intNode = 0 To xmlNodeList.Count - 1
								Dim strDataType As String = ""
								Dim strPropertyName As String = ""
								Try
									' A row without rowVisioDataType raises here and is skipped.
									' A row with a type but no rowName is skipped below.
									strDataType = xmlNodeList(intNode).Attributes("rowVisioDataType").Value
								Catch objException As Exception
									' If invalid type, default to String
								End Try
								' Both attributes are needed: a row with an empty type or without
								' rowName adds nothing.
								If Not strDataType = "" AndAlso Not xmlNodeList(intNode).Attributes("rowName") Is Nothing Then
									' The stored pair keeps the name in element 0 and the type
									' text in element 1, which CreateColumn reads.
									If Not mencPropertiesXMLTypes.Contains(xmlNodeList(intNode).Attributes("rowName").Value) Then
										Dim savPropertyData(1) As String
										savPropertyData(0) = xmlNodeList(intNode).Attributes("rowName").Value
										savPropertyData(1) = strDataType
										mencPropertiesXMLTypes.Add(savPropertyData, xmlNodeList(intNode).Attributes("rowName").Value)
									End If
								End If
							Next
						End If
					End If
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Numbers every map in the collection in order, so page prefixes continue from one map to the
	''' next.
	''' </summary>
	Private Sub SetReferenceIDs(ByVal objMaps As Maps)
		Dim objMap As Map
		For Each objMap In objMaps
			SetReferenceIDs(objMap)
		Next
	End Sub
	''' <summary>
	''' Gives each exportable element on each non-background page a reference ID made of a
	''' three-letter page prefix and a per-page number; links pages are numbered last, under the
	''' final page's prefix.
	''' </summary>
	Private Sub SetReferenceIDs(ByVal objMap As Map)
		Dim objMapPage As MapPage
		Dim colConnectivity As Collection
		For Each objMapPage In objMap.MapPages
			If Not objMapPage.IsBackground Then
				' The connectivity order is computed before numbering, so activities and
				' deliverables are numbered along their flow rather than in collection order.
				colConnectivity = GetConnectivity(objMapPage)
				' Each page restarts its number at zero under a new prefix.
				mintShapeNumber = 0
				' Advances the prefix once per page: "@" becomes A (giving AAA) on the first page,
				' then AAB, AAC and so on; when the third letter is Z the second letter steps and
				' the third resets, so AAZ is followed by ABA.
				If Asc(mstrNodeLetter3) = 90 Then
					mstrNodeLetter2 = Chr(Asc(mstrNodeLetter2) + 1)
					mstrNodeLetter3 = "A"
				ElseIf Asc(mstrNodeLetter2) = 90 Then
					mstrNodeLetter1 = Chr(Asc(mstrNodeLetter1) + 1)
					mstrNodeLetter2 = "A"
				Else
					Select Case Asc(mstrNodeLetter1)
						Case 90
							' Do nothing
						Case Else
							mstrNodeLetter3 = Chr(Asc(mstrNodeLetter3) + 1)
					End Select
				End If

				' Numbering order within a page is the node first (.000), then the
				' connectivity-ordered deliverables and activities, then feedback e-mails,
				' flexilanes, hyperlink circles and unknown placeholders.
				With objMapPage
					If Not .Node Is Nothing Then
						SetReferenceIDsForCollection(.Node)
					End If
					' colConnectivity holds every deliverable and activity on the page, so these
					' collections are not numbered separately.
					SetReferenceIDsForCollection(colConnectivity)
					SetReferenceIDsForCollection(.FeedbackEmails)
					SetReferenceIDsForCollection(.Flexilanes)
					SetReferenceIDsForCollection(.HyperlinkCircles)
					SetReferenceIDsForCollection(.UnknownShapePlaceholders)
				End With
			End If
		Next
		' Links pages are numbered after the loop, continuing the counter and prefix left by the
		' last non-background page.
		SetReferenceIDsForCollection(objMap.LinksPages)
	End Sub
	''' <summary>
	''' Assigns the next reference ID to each element in collection order; each call advances
	''' mintShapeNumber by the collection's count.
	''' </summary>
	Private Sub SetReferenceIDsForCollection(ByVal colElements As Collection)
		Dim objElementBase As ElementBase
		For Each objElementBase In colElements
			objElementBase.ExcelReferenceID = GetNextReferenceID()
		Next
	End Sub
	''' <summary>
	''' Single-element overload used for the page node.
	''' </summary>
	Private Sub SetReferenceIDsForCollection(ByVal objElement As ElementBase)
		objElement.ExcelReferenceID = GetNextReferenceID()
	End Sub
	''' <summary>
	''' Joins the three prefix letters, a dot and the shape number padded to at least three digits,
	''' then advances the counter: with prefix AAB and counter 7 it returns AAB.007 and leaves 8;
	''' counter 1000 gives AAB.1000.
	''' </summary>
	Private Function GetNextReferenceID() As String
		Dim pstrID As String = mstrNodeLetter1 & mstrNodeLetter2 & mstrNodeLetter3 & "." & Format(mintShapeNumber, "000")
		mintShapeNumber += 1
		Return pstrID
	End Function
	''' <summary>
	''' Orders a page's deliverables and activities along their flow. Deliverables without suppliers
	''' are the roots, sorted by PageY from highest to lowest, and each root is followed depth first
	''' through customers and outputs; anything the walk misses is appended afterwards.
	''' </summary>
	Private Function GetConnectivity(ByVal objMapPage As MapPage) As Collection

		Dim objDeliverable As Deliverable
		Dim colTopLevelDeliverables As New Collection

		' Replaced on each call, so the visited set from the previous page does not leak into this
		' one.
		mcolConnectivity = New Collection

		' Adding with UniqueID as the key means two deliverables sharing a UniqueID would make
		' Collection.Add raise.
		For Each objDeliverable In objMapPage.Deliverables
			If objDeliverable.Suppliers.Count = 0 Then
				colTopLevelDeliverables.Add(objDeliverable, objDeliverable.UniqueID)
			End If
		Next objDeliverable

		' Sorting is skipped for a single root because there is nothing to reorder.
		If colTopLevelDeliverables.Count > 1 Then
			SortCollection(colTopLevelDeliverables, "PageY", False, True, "UniqueID")
		End If

		' The Contains check stops a deliverable already reached from an earlier root being added
		' twice.
		For Each objDeliverable In colTopLevelDeliverables
			If Not mcolConnectivity.Contains(objDeliverable.UniqueID) Then
				mcolConnectivity.Add(objDeliverable, objDeliverable.UniqueID)
				AddToConnectivityCollection(objDeliverable.Customers)
			End If
		Next objDeliverable


		' Add any "disconnected" downstream deliverables first
		If mcolConnectivity.Count < objMapPage.Deliverables.Count + objMapPage.Activities.Count Then
			' Deliverables not reached from any root, for example those only fed from loops, are
			' added in page order, ahead of the unreached activities.
			For Each objDeliverable In objMapPage.Deliverables
				If Not mcolConnectivity.Contains(objDeliverable.UniqueID) Then
					mcolConnectivity.Add(objDeliverable, objDeliverable.UniqueID)
				End If
			Next

			Dim objActivity As Activity
			' Unreached activities go last, again in page order.
			For Each objActivity In objMapPage.Activities
				If Not mcolConnectivity.Contains(objActivity.UniqueID) Then
					mcolConnectivity.Add(objActivity, objActivity.UniqueID)
				End If
			Next
		End If

		' The returned collection is the same object held in mcolConnectivity.
		Return mcolConnectivity

	End Function
	''' <summary>
	''' Depth-first step: each deliverable continues through its Customers and each activity through
	''' its Outputs; UniqueIDs already in mcolConnectivity stop the recursion, so cycles end.
	''' </summary>
	Private Sub AddToConnectivityCollection(ByVal colShapes As Collection)
		Dim objDeliverable As Deliverable
		Dim objActivity As Activity

		Dim colElements As New Collection
		' The passed collection is sorted in place by PageY from highest to lowest before the
		' walk, so branches nearer the top are visited first.
		SortCollection(colShapes, "PageY", False, True, "")

		Dim oShape As ElementBase


		' Only deliverables and activities are followed; any other element type in the collection
		' is passed over.
		For Each oShape In colShapes
			If oShape.ElementType = ProcessNavigatorConstants.ShapeType.trDeliverable Then
				objDeliverable = CType(oShape, Deliverable)
				If Not mcolConnectivity.Contains(objDeliverable.UniqueID) Then
					mcolConnectivity.Add(objDeliverable, objDeliverable.UniqueID)
					AddToConnectivityCollection(objDeliverable.Customers)
				End If
			ElseIf oShape.ElementType = ProcessNavigatorConstants.ShapeType.trActivity Then
				objActivity = CType(oShape, Activity)
				If Not mcolConnectivity.Contains(objActivity.UniqueID) Then
					mcolConnectivity.Add(objActivity, objActivity.UniqueID)
					AddToConnectivityCollection(objActivity.Outputs)
				End If
			End If


		Next
	End Sub


	''' <summary>
	''' Selection sort on a Collection by a property read through CallByName; each pass finds the
	''' extreme remaining item and moves it to the current position. With pbAscending False it
	''' places the largest first.
	''' </summary>
	Private Sub SortCollection(ByRef col As Collection, ByVal psSortPropertyName As String, ByVal pbAscending As Boolean, ByVal pbNumeric As Boolean, Optional ByVal psKeyPropertyName As String = "")
		Dim oRecord As Object
		Dim iIndex As Integer
		Dim iSub As Integer
		Dim iPtr As Integer
		Dim vValue As Object
		Dim vPtrValue As Object
		Dim bLessThan As Boolean
		Dim sKey As String
		' When a key property is named, moved items are re-added under that key so keyed lookups
		' on the collection still work after sorting.
		Dim bKeyPresent As Boolean = (psKeyPropertyName <> "")
		' Trace with PageY values 2, 5, 3 and descending order: pass 1 picks 5 and moves it to
		' position 1, giving 5, 2, 3; pass 2 picks 3, giving 5, 3, 2.
		For iIndex = 1 To col.Count - 1
			oRecord = col.Item(iIndex)
			vValue = CallByName(oRecord, psSortPropertyName, CallType.Get)
			iPtr = iIndex
			' Scans the items after the current position, remembering the best value and where it
			' is.
			For iSub = iIndex + 1 To col.Count
				oRecord = col.Item(iSub)
				vPtrValue = CallByName(oRecord, psSortPropertyName, CallType.Get)
				' With pbNumeric the values go through Val, so numeric text compares by value
				' rather than character by character.
				If pbAscending Then
					If pbNumeric Then
						bLessThan = Val(vPtrValue) < Val(vValue)
					Else
						bLessThan = vPtrValue < vValue
					End If
				Else
					If pbNumeric Then
						bLessThan = Val(vPtrValue) > Val(vValue)
					Else
						bLessThan = vPtrValue > vValue
					End If
				End If
				If bLessThan Then
					vValue = vPtrValue
					iPtr = iSub
				End If
				oRecord = Nothing
			Next
			' Items already in place are left alone.
			If iPtr <> iIndex Then
				oRecord = col.Item(iPtr)
				' Removing the later item first leaves the item at iIndex where it was, so
				' inserting before iIndex puts the chosen item exactly at the current position.
				col.Remove(iPtr)
				' Without a key property the item is re-added without a key.
				If bKeyPresent Then
					sKey = CallByName(oRecord, psKeyPropertyName, CallType.Get)
					col.Add(oRecord, sKey, iIndex)
				Else
					col.Add(oRecord, , iIndex)
				End If
				oRecord = Nothing
			End If
			oRecord = Nothing
		Next
	End Sub
	''' <summary>
	''' Builds the Workbook root with its namespace declarations, styles, named ranges and eight
	''' worksheets, each with its header row; the order here is the order the sheets appear in the
	''' workbook.
	''' </summary>
	Private Function CreateWorkbook() As System.Xml.XmlElement
		Dim xmlElementWorkbook As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Workbook", c_mstrXMLNSSpreadsheet)
		' Attributes in the xmlns namespace become namespace declarations on the root, such as
		' xmlns:o, so the serialised file declares every prefix its attributes use.
		AddAttribute(xmlElementWorkbook, "xmlns", "o", c_mstrXMLNSNamespace, c_mstrXMLNSOffice)
		AddAttribute(xmlElementWorkbook, "xmlns", "x", c_mstrXMLNSNamespace, c_mstrXMLNSExcel)
		AddAttribute(xmlElementWorkbook, "xmlns", "ss", c_mstrXMLNSNamespace, c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementWorkbook, "xmlns", "html", c_mstrXMLNSNamespace, c_mstrXMLNSHTML)

		' Styles and Names must come before the worksheets, since the sheets refer to style IDs
		' and named ranges.
		Dim xmlElementStyles As System.Xml.XmlElement = CreateStyles(xmlElementWorkbook)
		xmlElementWorkbook.AppendChild(xmlElementStyles)

		Dim xmlElementNames As System.Xml.XmlElement = CreateNames(xmlElementWorkbook)
		xmlElementWorkbook.AppendChild(xmlElementNames)

		' Process Elements is the main sheet: one row per element, and OutputMap reads its first
		' row as the header for adding property columns.
		Dim xmlElementWorksheetProcessElements As System.Xml.XmlElement = CreateWorksheet("Process Elements")
		Dim xmlElementTable As System.Xml.XmlElement = CreateTable()
		' Column widths are appended to the table before any rows.
		AddProcessElementsColumns(xmlElementTable)
		Dim xmlElementRow As System.Xml.XmlElement
		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		' Header cells 1 to 16 fix the column meanings that OutputMap and its helpers write by
		' index.
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Shape Master", "", 1)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Reference", "", 2)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Text", "", 3)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Predecessors (comma delimited list)", "", 4)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "DrillDown", "", 5)

		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Positional Anchor", "", 6)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Relative Position", "", 7)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "PageX", "", 8)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "PageY", "", 9)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Height", "", 10)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Width", "", 11)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Top Connection Points", "", 12)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Bottom Connection Points", "", 13)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Left Connection Points", "", 14)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Right Connection Points", "", 15)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Label", "", 16)
		xmlElementTable.AppendChild(xmlElementRow)

		' Called after each header row is appended so every table declares an extent that covers
		' its header.
		SetRowColumnCount(xmlElementTable)
		xmlElementWorksheetProcessElements.AppendChild(xmlElementTable)
		' The DataValidation elements belong to the worksheet, after its table.
		AddProcessElementsDataValidation(xmlElementWorksheetProcessElements)
		xmlElementWorkbook.AppendChild(xmlElementWorksheetProcessElements)

		Dim xmlElementWorksheetHyperlinks As System.Xml.XmlElement = CreateWorksheet("Hyperlinks")
		xmlElementTable = CreateTable()
		AddHyperlinksColumns(xmlElementTable)
		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Source Reference", "", 1)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Hyperlink Address", "", 2)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Sub Address", "", 3)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Description", "", 4)
		xmlElementTable.AppendChild(xmlElementRow)
		SetRowColumnCount(xmlElementTable)
		xmlElementWorksheetHyperlinks.AppendChild(xmlElementTable)
		xmlElementWorkbook.AppendChild(xmlElementWorksheetHyperlinks)

		' The Connectors sheet receives one row per valid relationship from OutputRelationship.
		Dim xmlElementWorksheetConnectors As System.Xml.XmlElement = CreateWorksheet("Connectors")
		xmlElementTable = CreateTable()
		AddConnectorsColumns(xmlElementTable)
		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Shape Master", "", 1)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Source Reference", "", 2)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Target Reference", "", 3)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Text", "", 4)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Source Edge", "", 5)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Target Edge", "", 6)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Pinpoint Source", "", 7)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Pinpoint Target", "", 8)
		xmlElementTable.AppendChild(xmlElementRow)
		SetRowColumnCount(xmlElementTable)
		xmlElementWorksheetConnectors.AppendChild(xmlElementTable)
		AddConnectorsDataValidation(xmlElementWorksheetConnectors)
		xmlElementWorkbook.AppendChild(xmlElementWorksheetConnectors)

		' This sheet only gets a header and column widths; nothing in the export fills it.
		Dim xmlElementWorksheetPositionalRelativeOverrides As System.Xml.XmlElement = CreateWorksheet("Relative Positional Overrides")
		xmlElementTable = CreateTable()
		AddRelativePositionalOverridesColumns(xmlElementTable)
		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Source Reference", "", 1)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Vertical Anchor", "", 2)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Horizontal Anchor", "", 3)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Vertical Offset", "", 4)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Horizontal Offset", "", 5)
		xmlElementTable.AppendChild(xmlElementRow)
		SetRowColumnCount(xmlElementTable)
		xmlElementWorksheetPositionalRelativeOverrides.AppendChild(xmlElementTable)
		xmlElementWorkbook.AppendChild(xmlElementWorksheetPositionalRelativeOverrides)

		' Swimlane Attributes receives one row per flexilane from OutputSwimlaneAttributes.
		Dim xmlElementWorksheetSwimlaneAttributes As System.Xml.XmlElement = CreateWorksheet("Swimlane Attributes")
		xmlElementTable = CreateTable()
		AddSwimlaneAttributesColumns(xmlElementTable)
		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Swimlane Reference", "", 1)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Label Height (%)", "", 2)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Layout", "", 3)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Apply Lane Colour", "", 4)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Visible Lanes", "", 5)
		' Lane headers alternate height and text for lanes 1 to 9 across columns 6 to 23.
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 1 Height (%)", "", 6)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 1 Text", "", 7)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 2 Height (%)", "", 8)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 2 Text", "", 9)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 3 Height (%)", "", 10)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 3 Text", "", 11)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 4 Height (%)", "", 12)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 4 Text", "", 13)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 5 Height (%)", "", 14)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 5 Text", "", 15)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 6 Height (%)", "", 16)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 6 Text", "", 17)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 7 Height (%)", "", 18)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 7 Text", "", 19)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 8 Height (%)", "", 20)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 8 Text", "", 21)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 9 Height (%)", "", 22)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Lane 9 Text", "", 23)

		' Columns 24 to 26 follow the last lane pair.
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Sized To Page", "", 24)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Height", "", 25)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Width", "", 26)

		xmlElementTable.AppendChild(xmlElementRow)
		SetRowColumnCount(xmlElementTable)
		xmlElementWorksheetSwimlaneAttributes.AppendChild(xmlElementTable)
		AddSwimlaneAttributesDataValidation(xmlElementWorksheetSwimlaneAttributes)
		xmlElementWorkbook.AppendChild(xmlElementWorksheetSwimlaneAttributes)

		' Filenames receives one row per exported page, linking node reference to file and page.
		Dim xmlElementWorksheetFilenames As System.Xml.XmlElement = CreateWorksheet("Filenames")
		xmlElementTable = CreateTable()
		AddFilenamesColumns(xmlElementTable)
		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Node Reference", "", 1)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Path", "", 2)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "MapPage Name", "", 3)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "MapPage Height", "", 4)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "MapPage Width", "", 5)
		xmlElementTable.AppendChild(xmlElementRow)
		SetRowColumnCount(xmlElementTable)
		xmlElementWorksheetFilenames.AppendChild(xmlElementTable)
		xmlElementWorkbook.AppendChild(xmlElementWorksheetFilenames)

		Dim xmlElementNamedRangeReference As System.Xml.XmlElement

		' The Look-up Lists sheet holds the values behind the named ranges; rows given an explicit
		' ss:Index leave blank rows between lists, and those row numbers must match the RefersTo
		' ranges in CreateNames.
		Dim xmlElementWorksheetLookupLists As System.Xml.XmlElement = CreateWorksheet("Look-up Lists")
		xmlElementTable = CreateTable()
		AddLookupListsColumns(xmlElementTable)
		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Shape Masters", "", 1)
		xmlElementTable.AppendChild(xmlElementRow)

		' The NamedCell on this empty last-value cell makes row 2 the whole Shapes range.
		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sLastValue", c_mstrDataTypeString, "", "Shapes", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		' ss:Index 5 skips rows 3 and 4, so the Connection Masters header is row 5 and its single
		' named cell is row 6.
		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementRow, "ss", "Index", c_mstrXMLNSSpreadsheet, "5")
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Connection Masters", "", 1)
		xmlElementTable.AppendChild(xmlElementRow)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sLastValue", c_mstrDataTypeString, "", "Connection_Masters", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementRow, "ss", "Index", c_mstrXMLNSSpreadsheet, "9")
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Edges", "", 1)
		xmlElementTable.AppendChild(xmlElementRow)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		' Rows 10 to 13 hold Top, Right, Bottom and Left under the Edges header at row 9; each
		' cell is also tagged with the Edges name.
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Top", "Edges", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Right", "Edges", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Bottom", "Edges", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sLastValue", c_mstrDataTypeString, "Left", "Edges", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementRow, "ss", "Index", c_mstrXMLNSSpreadsheet, "16")
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Relative Positions", "", 1)
		xmlElementTable.AppendChild(xmlElementRow)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Above-Left", "Relative_Positions", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Above", "Relative_Positions", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Above-Right", "Relative_Positions", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Right", "Relative_Positions", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Below-Right", "Relative_Positions", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Below", "Relative_Positions", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Below-Left", "Relative_Positions", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sLastValue", c_mstrDataTypeString, "Left", "Relative_Positions", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		' Index 26 puts the Swimlane Layout header after a blank row 25, with its two entries at
		' rows 27 and 28.
		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddAttribute(xmlElementRow, "ss", "Index", c_mstrXMLNSSpreadsheet, "26")
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Swimlane Layout", "", 1)
		xmlElementTable.AppendChild(xmlElementRow)


		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sValue", c_mstrDataTypeString, "Horizontal", "Swimlane_Layout", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		xmlElementNamedRangeReference = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementNamedRangeReference, "sLastValue", c_mstrDataTypeString, "Vertical", "Swimlane_Layout", 1)
		xmlElementTable.AppendChild(xmlElementNamedRangeReference)

		' For this sheet the recount gives 28 rows, the index of the Vertical entry, and 1 column.
		SetRowColumnCount(xmlElementTable)
		xmlElementWorksheetLookupLists.AppendChild(xmlElementTable)
		xmlElementWorkbook.AppendChild(xmlElementWorksheetLookupLists)

		Dim xmlElementMetric As System.Xml.XmlElement
		' The Metrics sheet holds a single running number in row 2, column 1, which OutputMap adds
		' to per page; it starts at "0" so CInt can read it.
		Dim xmlElementWorksheetMetrics As System.Xml.XmlElement = CreateWorksheet("Metrics")
		xmlElementTable = CreateTable()
		xmlElementRow = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementRow, "sColumnHeader", c_mstrDataTypeString, "Number of Non-Renvarex Shapes", "", 1)
		xmlElementTable.AppendChild(xmlElementRow)

		xmlElementMetric = mobjXMLDoc.CreateElement("Row", c_mstrXMLNSSpreadsheet)
		AddCell(xmlElementMetric, "sLastValue", c_mstrDataTypeNumber, "0", "", 1)
		xmlElementTable.AppendChild(xmlElementMetric)

		SetRowColumnCount(xmlElementTable)
		xmlElementWorksheetMetrics.AppendChild(xmlElementTable)
		' Hidden after the table is appended, so HideWorksheet can place its options after the
		' table.
		HideWorksheet(xmlElementWorksheetMetrics)
		xmlElementWorkbook.AppendChild(xmlElementWorksheetMetrics)

		Return xmlElementWorkbook

	End Function
	''' <summary>
	''' Adds a WorksheetOptions element that hides the sheet; it is inserted after the sheet's table
	''' when one exists, otherwise appended at the end.
	''' </summary>
	Private Sub HideWorksheet(ByVal objXMLElementWorksheet As System.Xml.XmlElement)
		Dim xmlElementWorksheetOptions As System.Xml.XmlElement = mobjXMLDoc.CreateElement("WorksheetOptions", c_mstrXMLNSExcel)
		Dim xmlElementVisible As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Visible", c_mstrXMLNSExcel)
		xmlElementVisible.InnerText = "SheetHidden"
		xmlElementWorksheetOptions.AppendChild(xmlElementVisible)

		Dim xmlElementProtectObjects As System.Xml.XmlElement = mobjXMLDoc.CreateElement("ProtectObjects", c_mstrXMLNSExcel)
		xmlElementProtectObjects.InnerText = "False"
		xmlElementWorksheetOptions.AppendChild(xmlElementProtectObjects)

		Dim xmlElementProtectScenarios As System.Xml.XmlElement = mobjXMLDoc.CreateElement("ProtectScenarios", c_mstrXMLNSExcel)
		xmlElementProtectScenarios.InnerText = "False"
		xmlElementWorksheetOptions.AppendChild(xmlElementProtectScenarios)

		' The table is found through the namespace manager, so it must be an ss:Table child of the
		' worksheet.
		Dim xmlElementTable As System.Xml.XmlElement = CType(objXMLElementWorksheet.SelectSingleNode("ss:Table", mobjXMLNSManager), System.Xml.XmlElement)
		If xmlElementTable Is Nothing Then
			objXMLElementWorksheet.AppendChild(xmlElementWorksheetOptions)
		Else
			objXMLElementWorksheet.InsertAfter(xmlElementWorksheetOptions, xmlElementTable)
		End If
	End Sub
	''' <summary>
	''' Appends the reference ID of each element in the collection, separated by ", ", to a list
	''' that may already hold entries from an earlier call, so two calls build one combined list.
	''' </summary>
	Private Sub GetPredecessors(ByVal colElements As Collection, ByVal objStringBuilder As System.Text.StringBuilder)
		Dim objElementBase As ElementBase
		For Each objElementBase In colElements
			If objStringBuilder.Length > 0 Then
				objStringBuilder.Append(", ")
			End If
			objStringBuilder.Append(objElementBase.ExcelReferenceID)
			ProcessNavigatorSupport.DoEvents()
		Next
	End Sub
	''' <summary>
	''' Same as GetPredecessors but reads each connection's TargetElement, since placeholder inputs
	''' are stored as connection records.
	''' </summary>
	Private Sub GetUnknownShapePlaceholderPredecessors(ByVal colConnectedElements As Collection, ByVal objStringBuilder As System.Text.StringBuilder)
		Dim objConnectedElement As ConnectedElement
		For Each objConnectedElement In colConnectedElements
			If objStringBuilder.Length > 0 Then
				objStringBuilder.Append(", ")
			End If
			objStringBuilder.Append(objConnectedElement.TargetElement.ExcelReferenceID)
			ProcessNavigatorSupport.DoEvents()
		Next
	End Sub
	''' <summary>
	''' Adds this placeholder's reference ID to the predecessor cell (column 4) of each output
	''' target's row, so the target lists the placeholder as an input. Only targets whose rows are
	''' already in the table are found, and nothing is done for the rest.
	''' </summary>
	Private Sub ProcessUnknownShapePlaceholderOutputs(ByVal objUnknownShapePlaceholder As UnknownShapePlaceholder, ByVal objXMLElementTable As System.Xml.XmlElement)
		Dim objConnectedElement As ConnectedElement
		Dim strReferenceID As String = objUnknownShapePlaceholder.ExcelReferenceID()

		For Each objConnectedElement In objUnknownShapePlaceholder.OutputElements()
			Dim strTargetReferenceID As String = objConnectedElement.TargetElement.ExcelReferenceID()

			' Finds the row whose column 2 Data text equals the target's reference ID.
			Dim xmlElementRow As System.Xml.XmlElement = CType(objXMLElementTable.SelectSingleNode("ss:Row[ss:Cell[@ss:Index='2']/ss:Data='" & strTargetReferenceID & "']", mobjXMLNSManager), System.Xml.XmlElement)

			If Not xmlElementRow Is Nothing Then
				Dim strPredecessors As String = Nothing
				Dim bolNeedsUpdating As Boolean = False
				Dim xmlElementCell As System.Xml.XmlElement
				Dim xmlElementData As System.Xml.XmlElement

				' A missing cell, missing Data element or missing text all mean the list needs to
				' be created.
				xmlElementCell = CType(xmlElementRow.SelectSingleNode("ss:Cell[@ss:Index='4']", mobjXMLNSManager), System.Xml.XmlElement)
				If xmlElementCell Is Nothing Then
					bolNeedsUpdating = True
				Else
					xmlElementData = CType(xmlElementCell.SelectSingleNode("ss:Data", mobjXMLNSManager), System.Xml.XmlElement)
					If xmlElementData Is Nothing Then
						bolNeedsUpdating = True
					Else
						strPredecessors = xmlElementData.InnerText
						If strPredecessors Is Nothing Then
							bolNeedsUpdating = True
						Else
							' Splits the existing list on commas and trims each entry, so
							' "AAA.001, AAA.003" is matched entry by entry, not as raw text.
							Dim arrPredecessors As String() = Array.ConvertAll(strPredecessors.Split(","c), Function(strItem As String) strItem.Trim())
							If Array.IndexOf(arrPredecessors, strReferenceID) = -1 Then
								bolNeedsUpdating = True
							End If
						End If
					End If
				End If

				If bolNeedsUpdating Then
					' An empty or Nothing list gets no leading separator: Nothing plus "AAA.007"
					' gives "AAA.007", while "AAA.001, AAA.003" becomes "AAA.001, AAA.003,
					' AAA.007"; AddCell then replaces the old column 4 cell.
					strPredecessors &= IIf(strPredecessors = "", "", ", ") & strReferenceID
					AddCell(xmlElementRow, "", c_mstrDataTypeString, strPredecessors, "", 4)
				End If
			End If

			ProcessNavigatorSupport.DoEvents()
		Next
	End Sub
	''' <summary>
	''' Returns the column number of the row's last cell: cells without ss:Index count up by one,
	''' cells with one jump to that index, so cells at 1, 2, 3 and 16 give 16.
	''' </summary>
	Private Function GetColumnCount(ByVal objXMLElementRow As System.Xml.XmlElement) As Integer
		Dim intCount As Integer = 0
		Dim nodList As System.Xml.XmlNodeList = objXMLElementRow.SelectNodes("ss:Cell", mobjXMLNSManager)
		Dim xmlElementCell As System.Xml.XmlElement

		' Because AddCell always writes ss:Index, in practice the result is the index of the last
		' cell in document order.
		For Each xmlElementCell In nodList
			Dim xmlAttribute As System.Xml.XmlAttribute = CType(xmlElementCell.SelectSingleNode("@ss:Index", mobjXMLNSManager), System.Xml.XmlAttribute)
			If xmlAttribute Is Nothing Then
				intCount += 1
			Else
				intCount = CInt(xmlAttribute.InnerText)
			End If
		Next

		Return intCount
	End Function
	''' <summary>
	''' Recomputes a table's declared row and column counts: rows are counted the same way cells
	''' are, honouring ss:Index jumps, and the column count is the largest GetColumnCount over all
	''' rows.
	''' </summary>
	Private Sub SetRowColumnCount(ByVal objXMLElementTable As System.Xml.XmlElement)
		Dim i As Integer = 0
		Dim j As Integer = 0
		Dim nodList As System.Xml.XmlNodeList = objXMLElementTable.SelectNodes("ss:Row", mobjXMLNSManager)
		Dim xmlElementRow As System.Xml.XmlElement

		' A header row plus 5 data rows gives 6; a row carrying ss:Index 26 sets the count to 26
		' before the following rows add to it.
		For Each xmlElementRow In nodList
			Dim xmlAttribute As System.Xml.XmlAttribute = CType(xmlElementRow.SelectSingleNode("@ss:Index", mobjXMLNSManager), System.Xml.XmlAttribute)
			If xmlAttribute Is Nothing Then
				i += 1
			Else
				i = CInt(xmlAttribute.InnerText)
			End If
			Dim k As Integer = GetColumnCount(xmlElementRow)
			If k > j Then j = k
		Next

		' ItemOf returns Nothing when the attribute is absent, so only tables created by
		' CreateTable can be passed here.
		objXMLElementTable.Attributes.ItemOf("ExpandedRowCount", c_mstrXMLNSSpreadsheet).InnerText = CStr(i)
		objXMLElementTable.Attributes.ItemOf("ExpandedColumnCount", c_mstrXMLNSSpreadsheet).InnerText = CStr(j)
	End Sub
	''' <summary>
	''' Writes a cell at an explicit column index, replacing any cell already at that index,
	''' otherwise inserting it after the last cell with a lower index, or appending it when there is
	''' none.
	''' </summary>
	Private Sub AddCell(ByVal objXMLElementRow As System.Xml.XmlElement, ByVal strStyleID As String, ByVal strDataType As String, ByVal strValue As String, ByVal strNamedCell As String, ByVal intIndex As Integer)
		Dim objXMLElementCell As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Cell", c_mstrXMLNSSpreadsheet)
		' An empty style ID adds no attribute, so the cell takes its column's style or the
		' default.
		If Not strStyleID = "" Then AddAttribute(objXMLElementCell, "ss", "StyleID", c_mstrXMLNSSpreadsheet, strStyleID)
		AddAttribute(objXMLElementCell, "ss", "Index", c_mstrXMLNSSpreadsheet, intIndex.ToString)
		Dim objXMLElementData As System.Xml.XmlElement = mobjXMLDoc.CreateElement("Data", c_mstrXMLNSSpreadsheet)
		AddAttribute(objXMLElementData, "ss", "Type", c_mstrXMLNSSpreadsheet, strDataType)
		' Empty or Nothing values leave the Data element without text, since VB string comparison
		' treats Nothing as equal to "".
		If Not strValue = "" Then objXMLElementData.InnerText = strValue
		objXMLElementCell.AppendChild(objXMLElementData)
		' A NamedCell child ties the cell to a named range declared in CreateNames.
		If Not strNamedCell = "" Then
			Dim objXMLElementNamedCell As System.Xml.XmlElement = mobjXMLDoc.CreateElement("NamedCell", c_mstrXMLNSSpreadsheet)
			AddAttribute(objXMLElementNamedCell, "ss", "Name", c_mstrXMLNSSpreadsheet, strNamedCell)
			objXMLElementCell.AppendChild(objXMLElementNamedCell)
		End If

		Dim xmlElementCell As System.Xml.XmlElement
		' Replacing the old cell is what lets later writes override earlier ones, for example
		' ProcessUnknownShapePlaceholderOutputs rewriting column 4 or a lane cell being written
		' twice.
		xmlElementCell = CType(objXMLElementRow.SelectSingleNode("ss:Cell[@ss:Index='" & intIndex & "']", mobjXMLNSManager), System.Xml.XmlElement)
		If Not xmlElementCell Is Nothing Then
			objXMLElementRow.ReplaceChild(objXMLElementCell, xmlElementCell)
		Else
			' XPath's < comparison converts the ss:Index strings to numbers, so in a row with
			' cells 1, 2, 3 and 8, adding column 4 picks cell 3 and inserts after it.
			xmlElementCell = CType(objXMLElementRow.SelectSingleNode("ss:Cell[@ss:Index<'" & intIndex & "'][last()]", mobjXMLNSManager), System.Xml.XmlElement)
			If Not xmlElementCell Is Nothing Then
				objXMLElementRow.InsertAfter(objXMLElementCell, xmlElementCell)
			Else
				' Reached when the row is empty or holds no lower-indexed cell.
				objXMLElementRow.AppendChild(objXMLElementCell)
			End If
		End If
	End Sub
	''' <summary>
	''' Creates the attribute in the given namespace with the given prefix; for namespace
	''' declarations the caller passes prefix "xmlns" and the xmlns namespace.
	''' </summary>
	Private Sub AddAttribute(ByVal objXMLElement As System.Xml.XmlElement, ByVal strPrefix As String, ByVal strName As String, ByVal strXMLNameSpace As String, ByVal strValue As String)
		Dim objAttribute As System.Xml.XmlAttribute = mobjXMLDoc.CreateAttribute(strPrefix, strName, strXMLNameSpace)
		objAttribute.Value = strValue
		objXMLElement.Attributes.Append(objAttribute)
	End Sub
	''' <summary>
	''' Serialises the whole document, including the declaration and the mso-application
	''' instruction, as a string.
	''' </summary>
	Public Function Output() As String
		Return mobjXMLDoc.OuterXml
	End Function
	''' <summary>
	''' Writes the workbook to the path given; XmlDocument.Save overwrites any existing file.
	''' </summary>
	Public Sub Save(ByVal strFilename As String)
		mobjXMLDoc.Save(strFilename)
	End Sub
	''' <summary>
	''' Writes the workbook into the caller's stream and returns the same stream, positioned
	''' wherever the write left it.
	''' </summary>
	Public Function SaveStream(ByVal ss As System.IO.Stream) As System.IO.Stream
		mobjXMLDoc.Save(ss)
		Return ss
	End Function
End Class
