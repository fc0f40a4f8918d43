' Turns an Excel XML spreadsheet into shallow process-map objects. The constructor loads each
' known worksheet into parallel string tables of cell text and cell type, maps column titles to
' zero-based indexes (-1 when absent) and runs Validation, throwing before anything is built.
' InitialiseFromExcel must follow: its first pass creates one element per Process Elements row and
' records in mcolElementMaps which map owns it; its second pass uses that record to add
' hyperlinks, positional overrides, swimlane settings, predecessor links, drill-downs and
' connectors. Row order matters, since each Node or links-page row sets the map and page that
' later rows join.
Imports Microsoft.VisualBasic.ControlChars

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.VisioSupport
Imports Renvarex.ProcessNavigator.Common.Helper.FileSupport
Imports Renvarex.ProcessNavigator.Common.Helper.Conversion
Imports Renvarex.ProcessNavigator.Common.Helper.ShapeSupport

Public Class ExcelImportHelper

  ' **************************************************************************************************
  '
  '  Name: ExcelImportHelper
  '  Purpose: This class imports data from Excel spreadsheets (XML) and sets up phantoms
  '   accordingly. It can then be used by the import helper to fill in the details after it
  '   has run its transfer process.
  '
  '   It also maintains the unique ID/Map map which is also used by subsequent processes.
  '
  ' ***************************************************************************************************

#Region " Constants "

#Region " Worksheet Names "

  ''' <summary>
  ''' Column headings that start with either prefix, tested without regard to case, become element
  ''' properties: GetPropColumns collects their positions and GetPropNameFromColumnHeading strips
  ''' the prefix to get the property name, so any number of such columns may sit anywhere in the
  ''' sheet.
  ''' </summary>
  Private Const c_mstrAtt As String = "ATT:"
  Private Const c_mstrProp As String = "PROP:"

  ''' <summary>
  ''' Worksheet names are matched exactly against each sheet's ss:Name attribute. Only the Process
  ''' Elements sheet is mandatory; when any other sheet is missing, the constructor substitutes
  ''' empty tables and -1 column indexes, so every later loop over it runs zero times.
  ''' </summary>
  Private Const c_mstrProcessElementsPageName As String = "Process Elements"
  Private Const c_mstrSwimlaneAttributesPageName As String = "Swimlane Attributes"
  Private Const c_mstrHyperlinksPageName As String = "Hyperlinks"
  Private Const c_mstrConnectorsPageName As String = "Connectors"
  Private Const c_mstrRelativePositionalOverridesPageName As String = "Relative Positional Overrides"
  Private Const c_mstrFilenamesPageName As String = "Filenames"
  Private Const c_mstrMetricsPageName As String = "Metrics"

#End Region

#Region " Process Elements Page Headers "

  ''' <summary>
  ''' Titles are matched exactly and case-sensitively by GetColumnIndex, so a heading that differs
  ''' only in case or spacing counts as a missing column. Most of these columns are optional and
  ''' every reader checks for -1 before indexing.
  ''' </summary>
  Private Const c_mstrShapeMasterColumnTitle As String = "Shape Master"
  Private Const c_mstrReferenceColumnTitle As String = "Reference"
  Private Const c_mstrTextColumnTitle As String = "Text"
  Private Const c_mstrPredecessorsColumnTitle As String = "Predecessors (comma delimited list)"
  Private Const c_mstrDrillDownColumnTitle As String = "DrillDown"
  Private Const c_mstrPositionalAnchorTitle As String = "Positional Anchor"
  Private Const c_mstrRelativePositionTitle As String = "Relative Position"
  Private Const c_mstrPageXColumnTitle As String = "PageX"
  Private Const c_mstrPageYColumnTitle As String = "PageY"
  Private Const c_mstrHeightColumnTitle As String = "Height"
  Private Const c_mstrWidthColumnTitle As String = "Width"
  Private Const c_mstrTopConnectionPointsColumnTitle As String = "Top Connection Points"
  Private Const c_mstrBottomConnectionPointsColumnTitle As String = "Bottom Connection Points"
  Private Const c_mstrLeftConnectionPointsColumnTitle As String = "Left Connection Points"
  Private Const c_mstrRightConnectionPointsColumnTitle As String = "Right Connection Points"
  Private Const c_mstrLabelColumnTitle As String = "Label"

#End Region

#Region " Hyperlink Page Headers"

  ''' <summary>
  ''' Source Reference is also the reference column title on the Connectors and Relative Positional
  ''' Overrides sheets. On each of those sheets it is enforced only when the sheet has at least one
  ''' data row.
  ''' </summary>
  Private Const c_mstrShapeMastersColumnTitle As String = "Shape Masters"
  Private Const c_mstrSourceReferenceColumnTitle As String = "Source Reference"
  Private Const c_mstrHyperlinkAddressColumnTitle As String = "Hyperlink Address"
  Private Const c_mstrSubAddressColumnTitle As String = "Sub Address"
  Private Const c_mstrDescriptionColumnTitle As String = "Description"

#End Region

#Region " Swimlane Attributes Page Headers "

  ''' <summary>
  ''' Heights and the label height are percentages read as text and converted with CShort in
  ''' ProcessSwimlaneAttributes; each Lane n Height value is written to that lane's Width property,
  ''' not to a height property.
  ''' </summary>
  Private Const c_mstrSLaneReferenceColumnTitle As String = "Swimlane Reference"
  Private Const c_mstrSLaneLabelHeightColumnTitle As String = "Label Height (%)"
  Private Const c_mstrSLaneLayoutColumnTitle As String = "Layout"
  Private Const c_mstrSLaneApplyLaneColourColumnTitle As String = "Apply Lane Colour"
  Private Const c_mstrSLaneVisibleLanesColumnTitle As String = "Visible Lanes"
  Private Const c_mstrSLaneLane1HeightColumnTitle As String = "Lane 1 Height (%)"
  Private Const c_mstrSLaneLane1TextColumnTitle As String = "Lane 1 Text"
  Private Const c_mstrSLaneLane2HeightColumnTitle As String = "Lane 2 Height (%)"
  Private Const c_mstrSLaneLane2TextColumnTitle As String = "Lane 2 Text"
  Private Const c_mstrSLaneLane3HeightColumnTitle As String = "Lane 3 Height (%)"
  Private Const c_mstrSLaneLane3TextColumnTitle As String = "Lane 3 Text"
  Private Const c_mstrSLaneLane4HeightColumnTitle As String = "Lane 4 Height (%)"
  Private Const c_mstrSLaneLane4TextColumnTitle As String = "Lane 4 Text"
  Private Const c_mstrSLaneLane5HeightColumnTitle As String = "Lane 5 Height (%)"
  Private Const c_mstrSLaneLane5TextColumnTitle As String = "Lane 5 Text"
  Private Const c_mstrSLaneLane6HeightColumnTitle As String = "Lane 6 Height (%)"
  Private Const c_mstrSLaneLane6TextColumnTitle As String = "Lane 6 Text"
  Private Const c_mstrSLaneLane7HeightColumnTitle As String = "Lane 7 Height (%)"
  Private Const c_mstrSLaneLane7TextColumnTitle As String = "Lane 7 Text"
  Private Const c_mstrSLaneLane8HeightColumnTitle As String = "Lane 8 Height (%)"
  Private Const c_mstrSLaneLane8TextColumnTitle As String = "Lane 8 Text"
  Private Const c_mstrSLaneLane9HeightColumnTitle As String = "Lane 9 Height (%)"
  Private Const c_mstrSLaneLane9TextColumnTitle As String = "Lane 9 Text"
  Private Const c_mstrSLaneSizedToPageColumnTitle As String = "Sized To Page"
  Private Const c_mstrSLaneHeightColumnTitle As String = "Height"
  Private Const c_mstrSLaneWidthColumnTitle As String = "Width"


#End Region

#Region " Connectors Page Headers"

  ''' <summary>
  ''' Edge cells are read as Top, Bottom, Left or Right in any case through GetShapeSide. Pinpoint
  ''' cells must hold integers, because ProcessConnectors converts them with CInt.
  ''' </summary>
  Private Const c_mstrTargetReferenceColumnTitle As String = "Target Reference"
  Private Const c_mstrSourceEdgeColumnTitle As String = "Source Edge"
  Private Const c_mstrTargetEdgeColumnTitle As String = "Target Edge"
  Private Const c_mstrPinpointSourceColumnTitle As String = "Pinpoint Source"
  Private Const c_mstrPinpointTargetColumnTitle As String = "Pinpoint Target"

#End Region

#Region " Relative Positional Overrides "

  ''' <summary>
  ''' Anchors are Reference values of other Process Elements rows, compared after trimming and
  ''' ignoring case. Offsets are copied as text into YRelative and XRelative, falling back to "0"
  ''' only when their column is absent.
  ''' </summary>
  Private Const c_mstrVerticalAnchorColumnTitle As String = "Vertical Anchor"
  Private Const c_mstrHorizontalAnchorColumnTitle As String = "Horizontal Anchor"
  Private Const c_mstrVerticalOffsetColumnTitle As String = "Vertical Offset"
  Private Const c_mstrHorizontalOffsetColumnTitle As String = "Horizontal Offset"

#End Region

#Region " Filenames "

  ''' <summary>
  ''' GetMapPageAttribute reads this sheet by fixed position rather than by these titles, so Node
  ''' Reference, Path and MapPage Name are expected as its first three columns, followed by the page
  ''' height and width columns.
  ''' </summary>
  Private Const c_mstrFilenameNodeReferenceColumnTitle As String = "Node Reference"
  Private Const c_mstrFilenamePathColumnTitle As String = "Path"
  Private Const c_mstrFilenameMapPageUIDColumnTitle As String = "MapPage UID"
  Private Const c_mstrFilenameMapPageNameColumnTitle As String = "MapPage Name"

#End Region

  ''' <summary>
  ''' Only the first data row of the Metrics sheet is read; InitialiseFromExcel compares its count
  ''' with a limit held in the current user's registry.
  ''' </summary>
  Private Const c_mstrMetricsNonRenvarexShapesColumnTitle As String = "Number of Non-Renvarex Shapes"

#Region " Miscellaneous Constants "

  ''' <summary>
  ''' Compared exactly for Apply Lane Colour, but case-insensitively for the DrillDown column.
  ''' </summary>
  Private Const c_mstrYes As String = "Yes"
  ''' <summary>
  ''' These names equal the ss:Type attribute values written on each cell's ss:Data element.
  ''' GetColumnHeaders keeps only String-typed headings, and InitialiseFromExcel uses the type to
  ''' pick a Visio data type and to reformat DateTime values.
  ''' </summary>
  Private Const c_mstrDataTypeDateTime As String = "DateTime"
  Private Const c_mstrDataTypeNumber As String = "Number"
  Private Const c_mstrDataTypeBoolean As String = "Boolean"
  Private Const c_mstrDataTypeString As String = "String"
  Private Const c_mstrDataTypeError As String = "Error"

#End Region

#End Region

#Region " Utility Enumerations "

  ''' <summary>
  ''' Selects the axis in GetRelativePositionalFormula, which switches both the cell names it emits
  ''' (X or Y, Width or Height) and which relative positions count as lying on the other axis.
  ''' </summary>
  Private Enum enumAxis
    trX = 1 'these two constants MUST have identical values to those in Collections.enumTrAxis
    [trY] = 2
  End Enum

#End Region

#Region " Private Members "

  ''' <summary>
  ''' Spreadsheet path with its extension replaced by the registered Visio document extension. It is
  ''' the key of the default map and the fallback map file for nodes that have no Filenames entry.
  ''' </summary>
  Private mstrSourceFile As String
  ''' <summary>
  ''' Spreadsheet path as passed in, kept unchanged for exception and warning messages.
  ''' </summary>
  Private mstrExcelSourceFile As String

  Private mstrProcessElementsColumnTitles As ArrayList
  ''' <summary>
  ''' Two-dimensional string array indexed (row, column). Row 0 is the first data row below the
  ''' headings and columns follow the heading list, so a cell that had no ss:Data element stays
  ''' Nothing.
  ''' </summary>
  Private mstrProcessElementsData As Array 'rows and columns
  ''' <summary>
  ''' Parallel array holding each cell's ss:Type text at the same (row, column) position as its
  ''' value; InitialiseFromExcel reads it only for property columns.
  ''' </summary>
  Private mstrProcessElementsDataType As Array

  Private mstrHyperlinksColumnTitles As ArrayList
  Private mstrHyperlinksData As Array
  Private mstrHyperlinksDataType As Array

  Private mstrSwimlaneAttributesColumnTitles As ArrayList
  Private mstrSwimlaneAttributesData As Array
  Private mstrSwimlaneAttributesDataType As Array

  Private mstrConnectorsColumnTitles As ArrayList
  Private mstrConnectorsData As Array
  Private mstrConnectorsDataType As Array

  Private mstrRelativePositionalOverridesColumnTitles As ArrayList
  Private mstrRelativePositionalOverridesData As Array
  Private mstrRelativePositionalOverridesDataType As Array

  Private mstrFilenamesColumnTitles As ArrayList
  Private mstrFilenamesData As Array
  Private mstrFilenamesDataType As Array

  Private mstrMetricsColumnTitles As ArrayList
  Private mstrMetricsData As Array
  Private mstrMetricsDataType As Array

  ''' <summary>
  ''' Zero-based positions found by GetColumnIndex. The value -1 marks an absent column; optional
  ''' columns are tested for -1 before they are used to index a data table.
  ''' </summary>
  Private mintShapeMasterColumn As Integer
  Private mintReferenceColumn As Integer
  Private mintTextColumn As Integer
  Private mintPredecessorsColumn As Integer
  Private mintDrillDownColumn As Integer
  Private mintPositionalAnchorColumn As Integer
  Private mintRelativePositionColumn As Integer
  Private mintPageXColumn As Integer
  Private mintPageYColumn As Integer
  Private mintHeightColumn As Integer
  Private mintWidthColumn As Integer
  Private mintTopConnectionPointsColumn As Integer
  Private mintBottomConnectionPointsColumn As Integer
  Private mintLeftConnectionPointsColumn As Integer
  Private mintRightConnectionPointsColumn As Integer
  Private mintLabelColumn As Integer

  Private mintHLinkSourceReferenceColumn As Integer
  Private mintHyperlinkAddressColumn As Integer
  Private mintSubAddressColumn As Integer
  Private mintDescriptionColumn As Integer

  Private mintSLaneReferenceColumn As Integer
  Private mintSLaneLabelHeightColumn As Integer
  Private mintSLaneLayoutColumn As Integer
  Private mintSLaneApplyLaneColourColumn As Integer
  Private mintSLaneVisibleLanesColumn As Integer
  Private mintSLaneLane1HeightColumn As Integer
  Private mintSLaneLane1TextColumn As Integer
  Private mintSLaneLane2HeightColumn As Integer
  Private mintSLaneLane2TextColumn As Integer
  Private mintSLaneLane3HeightColumn As Integer
  Private mintSLaneLane3TextColumn As Integer
  Private mintSLaneLane4HeightColumn As Integer
  Private mintSLaneLane4TextColumn As Integer
  Private mintSLaneLane5HeightColumn As Integer
  Private mintSLaneLane5TextColumn As Integer
  Private mintSLaneLane6HeightColumn As Integer
  Private mintSLaneLane6TextColumn As Integer
  Private mintSLaneLane7HeightColumn As Integer
  Private mintSLaneLane7TextColumn As Integer
  Private mintSLaneLane8HeightColumn As Integer
  Private mintSLaneLane8TextColumn As Integer
  Private mintSLaneLane9HeightColumn As Integer
  Private mintSLaneLane9TextColumn As Integer
  Private mintSLaneSizedToPageColumn As Integer
  Private mintSLaneHeightColumn As Integer
  Private mintSLaneWidthColumn As Integer

  ''' <summary>
  ''' Boxed integer positions of every ATT:/PROP: column in the Process Elements headings, in
  ''' left-to-right order.
  ''' </summary>
  Private mintPropColumns As ArrayList

  Private mintConXShapeMasterColumn As Integer
  Private mintConXSourceReferenceColumn As Integer
  Private mintConXTargetReferenceColumn As Integer
  Private mintConXTextColumn As Integer
  Private mintConXSourceEdgeColumn As Integer
  Private mintConXTargetEdgeColumn As Integer
  Private mintConXPinPointSourceColumn As Integer
  Private mintConXPinPointTargetColumn As Integer

  Private mintRPOSourceReferenceColumn As Integer
  Private mintVerticalAnchorColumn As Integer
  Private mintHorizontalAnchorColumn As Integer
  Private mintVerticalOffsetColumn As Integer
  Private mintHorizontalOffsetColumn As Integer

  Private mintFilenamesNodeReferenceColumn As Integer
  Private mintFilenamesPathColumn As Integer
  Private mintFilenamesMapPageNameColumn As Integer

  Private mintMetricsNonRenvarexShapesColumn As Integer

  ''' <summary>
  ''' Maps created by InitialiseFromExcel, keyed by each map's full path and file name. It is
  ''' recreated on every call and returned to the caller.
  ''' </summary>
  Private mencMapStore As Encyclopaedia
  ''' <summary>
  ''' Maps each element's UniqueID to the key of its map in mencMapStore. Later passes look elements
  ''' up by their Reference text through this collection, so they never need to know which map or
  ''' page holds an element.
  ''' </summary>
  Private mcolElementMaps As Collection

  ''' <summary>
  ''' Keeps the constructor flag. When it is False, node and links-page rows take their page name,
  ''' height and width from the Filenames sheet; when True, those settings are left alone.
  ''' </summary>
  Private mblnCheckForExcel As Boolean

  ''' <summary>
  ''' Set by GetNodesContainingFilename the first time a node's map file comes from the Filenames
  ''' sheet, and never cleared afterwards.
  ''' </summary>
  Private mbolExcelFileNamesSpecified As Boolean = False

#End Region

#Region " Constructors "

  ''' <summary>
  ''' Standard constructor
  ''' </summary>
  ''' <param name="xmlRoot">Root from which to select the namespace</param>
  ''' <param name="mblnImportFromExcel">A flag to indicate whether information
  ''' in a spreadsheet template should be extracted</param>
  ''' <param name="strExcelFilePath">The full path to the file to import.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal xmlRoot As System.Xml.XmlNode, ByVal mblnImportFromExcel As Boolean, ByVal strExcelFilePath As String)

    ' The XPath queries below rely on these prefixes; the URIs are the standard SpreadsheetML
    ' namespaces, and a document using different ones would make every query select nothing.
    Dim xmlNsmgr As System.Xml.XmlNamespaceManager = New System.Xml.XmlNamespaceManager(xmlRoot.OwnerDocument.NameTable)

    xmlNsmgr.AddNamespace("o", "urn:schemas-microsoft-com:office")
    xmlNsmgr.AddNamespace("x", "urn:schemas-microsoft-com:office:excel")
    xmlNsmgr.AddNamespace("ss", "urn:schemas-microsoft-com:office:spreadsheet")
    xmlNsmgr.AddNamespace("html", "http://www.w3.org/TR/REC-html40")

    mblnCheckForExcel = mblnImportFromExcel

    Dim strFilePath As String = strExcelFilePath

    mstrSourceFile = strFilePath
    mstrExcelSourceFile = strFilePath

    ' The map path keeps the spreadsheet's folder and name: as many trailing characters as
    ' GetExtension returns are cut off and the registered Visio document extension is appended.
    Dim strMapExtension As String = GetRegisteredVisioDocExtension(False, "")
    Dim strExcelExtension As String

    strExcelExtension = GetExtension(strFilePath)
    mstrSourceFile = strFilePath.Substring(0, strFilePath.Length - strExcelExtension.Length)
    mstrSourceFile += strMapExtension

    ' Only this sheet turns WorksheetNotFoundException into a fatal error; the sheets parsed later
    ' catch it and fall back to empty tables.
    Try
      ' Parse & store data from Process Elements Worksheet
      ParseStandardWorksheetBasedData(xmlRoot, xmlNsmgr, c_mstrProcessElementsPageName, mstrProcessElementsColumnTitles, mstrProcessElementsData, mstrProcessElementsDataType)
    Catch exWorksheetNotFound As WorksheetNotFoundException
      ' All processing relies on a Process Elements worksheet
      Throw New RequiredExcelPageMissingException(strFilePath, c_mstrProcessElementsPageName)
    End Try

    'Set column-number mappings based on column titles - Shape Master, Reference, Text and Predecessors are required
    mintShapeMasterColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrShapeMasterColumnTitle)
    If mintShapeMasterColumn = -1 Then
      Throw New RequiredExcelColumnMissingException(strFilePath, c_mstrProcessElementsPageName, c_mstrShapeMasterColumnTitle)
    End If
    mintReferenceColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrReferenceColumnTitle)
    If mintReferenceColumn = -1 Then
      Throw New RequiredExcelColumnMissingException(strFilePath, c_mstrProcessElementsPageName, c_mstrReferenceColumnTitle)
    End If
    mintTextColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrTextColumnTitle)
    If mintTextColumn = -1 Then
      Throw New RequiredExcelColumnMissingException(strFilePath, c_mstrProcessElementsPageName, c_mstrTextColumnTitle)
    End If
    mintPredecessorsColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrPredecessorsColumnTitle)
    If mintPredecessorsColumn = -1 Then
      Throw New RequiredExcelColumnMissingException(strFilePath, c_mstrProcessElementsPageName, c_mstrPredecessorsColumnTitle)
    End If
    mintDrillDownColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrDrillDownColumnTitle)
    mintPositionalAnchorColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrPositionalAnchorTitle)
    mintRelativePositionColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrRelativePositionTitle)
    mintPageXColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrPageXColumnTitle)
    mintPageYColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrPageYColumnTitle)
    mintHeightColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrHeightColumnTitle)
    mintWidthColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrWidthColumnTitle)
    mintTopConnectionPointsColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrTopConnectionPointsColumnTitle)
    mintBottomConnectionPointsColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrBottomConnectionPointsColumnTitle)
    mintLeftConnectionPointsColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrLeftConnectionPointsColumnTitle)
    mintRightConnectionPointsColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrRightConnectionPointsColumnTitle)
    mintLabelColumn = GetColumnIndex(mstrProcessElementsColumnTitles, c_mstrLabelColumnTitle)
    ' Property columns are found by heading prefix, so their number and order are free.
    mintPropColumns = GetPropColumns(mstrProcessElementsColumnTitles)

    'Parse & store data from Hyperlinks Worksheet
    Try
      ' ParseStandardWorksheetBasedData fills the three ByRef fields. A missing sheet throws
      ' before they are touched, and the catch below then creates empty tables and sets every
      ' column index to -1.
      ParseStandardWorksheetBasedData(xmlRoot, xmlNsmgr, c_mstrHyperlinksPageName, mstrHyperlinksColumnTitles, mstrHyperlinksData, mstrHyperlinksDataType)

      'Set column-number mappings
      mintHLinkSourceReferenceColumn = GetColumnIndex(mstrHyperlinksColumnTitles, c_mstrSourceReferenceColumnTitle)
      ' A sheet with headings but no data rows is accepted without a Source Reference column,
      ' because ProcessHyperlinks then has no rows to read.
      If mstrHyperlinksData.GetLength(0) > 0 Then
        If mintHLinkSourceReferenceColumn = -1 Then
          Throw New RequiredExcelColumnMissingException(strFilePath, c_mstrHyperlinksPageName, c_mstrSourceReferenceColumnTitle)
        End If
      End If
      mintHyperlinkAddressColumn = GetColumnIndex(mstrHyperlinksColumnTitles, c_mstrHyperlinkAddressColumnTitle)
      mintSubAddressColumn = GetColumnIndex(mstrHyperlinksColumnTitles, c_mstrSubAddressColumnTitle)
      mintDescriptionColumn = GetColumnIndex(mstrHyperlinksColumnTitles, c_mstrDescriptionColumnTitle)

    Catch exWorksheetNotFound As WorksheetNotFoundException
      'Create empty arrays as this worksheet is optional
      mstrHyperlinksColumnTitles = New ArrayList
      ' A 0 by 0 table has GetLowerBound(0) 0 and GetUpperBound(0) -1, so every For loop over it
      ' runs zero times.
      mstrHyperlinksData = Array.CreateInstance(GetType(System.String), 0, 0)
      mstrHyperlinksDataType = Array.CreateInstance(GetType(System.String), 0, 0)
      'Set all column numbers to 'not found'
      mintHLinkSourceReferenceColumn = -1
      mintHyperlinkAddressColumn = -1
      mintSubAddressColumn = -1
      mintDescriptionColumn = -1
    End Try

#Region " Parse & Store Swimlane Attributes Worksheet "

    Try
      ParseStandardWorksheetBasedData(xmlRoot, xmlNsmgr, c_mstrSwimlaneAttributesPageName, mstrSwimlaneAttributesColumnTitles, mstrSwimlaneAttributesData, mstrSwimlaneAttributesDataType)

      'Set column-number mappings
      mintSLaneReferenceColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneReferenceColumnTitle)
      ' As on the Hyperlinks sheet, the reference column becomes mandatory only once the sheet
      ' holds data rows; ProcessSwimlaneAttributes indexes every row by it.
      If mstrSwimlaneAttributesData.GetLength(0) > 0 Then
        If mintSLaneReferenceColumn = -1 Then
          Throw New RequiredExcelColumnMissingException(strFilePath, c_mstrSwimlaneAttributesPageName, c_mstrSLaneReferenceColumnTitle)
        End If
      End If
      mintSLaneLabelHeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLabelHeightColumnTitle)
      mintSLaneLayoutColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLayoutColumnTitle)
      mintSLaneApplyLaneColourColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneApplyLaneColourColumnTitle)
      mintSLaneVisibleLanesColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneVisibleLanesColumnTitle)
      mintSLaneLane1HeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane1HeightColumnTitle)
      mintSLaneLane1TextColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane1TextColumnTitle)
      mintSLaneLane2HeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane2HeightColumnTitle)
      mintSLaneLane2TextColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane2TextColumnTitle)
      mintSLaneLane3HeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane3HeightColumnTitle)
      mintSLaneLane3TextColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane3TextColumnTitle)
      mintSLaneLane4HeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane4HeightColumnTitle)
      mintSLaneLane4TextColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane4TextColumnTitle)
      mintSLaneLane5HeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane5HeightColumnTitle)
      mintSLaneLane5TextColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane5TextColumnTitle)
      mintSLaneLane6HeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane6HeightColumnTitle)
      mintSLaneLane6TextColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane6TextColumnTitle)
      mintSLaneLane7HeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane7HeightColumnTitle)
      mintSLaneLane7TextColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane7TextColumnTitle)
      mintSLaneLane8HeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane8HeightColumnTitle)
      mintSLaneLane8TextColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane8TextColumnTitle)
      mintSLaneLane9HeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane9HeightColumnTitle)
      mintSLaneLane9TextColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneLane9TextColumnTitle)
      mintSLaneSizedToPageColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneSizedToPageColumnTitle)
      mintSLaneHeightColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneHeightColumnTitle)
      mintSLaneWidthColumn = GetColumnIndex(mstrSwimlaneAttributesColumnTitles, c_mstrSLaneWidthColumnTitle)

    Catch exWorksheetNotFound As WorksheetNotFoundException
      'Create empty arrays as this worksheet is optional
      mstrSwimlaneAttributesColumnTitles = New ArrayList
      mstrSwimlaneAttributesData = Array.CreateInstance(GetType(System.String), 0, 0)
      mstrSwimlaneAttributesDataType = Array.CreateInstance(GetType(System.String), 0, 0)
      'Set all column numbers to 'not found'
      mintSLaneReferenceColumn = -1
      mintSLaneLabelHeightColumn = -1
      mintSLaneLayoutColumn = -1
      mintSLaneApplyLaneColourColumn = -1
      mintSLaneVisibleLanesColumn = -1
      mintSLaneLane1HeightColumn = -1
      mintSLaneLane1TextColumn = -1
      mintSLaneLane2HeightColumn = -1
      mintSLaneLane2TextColumn = -1
      mintSLaneLane3HeightColumn = -1
      mintSLaneLane3TextColumn = -1
      mintSLaneLane4HeightColumn = -1
      mintSLaneLane4TextColumn = -1
      mintSLaneLane5HeightColumn = -1
      mintSLaneLane5TextColumn = -1
      mintSLaneLane6HeightColumn = -1
      mintSLaneLane6TextColumn = -1
      mintSLaneLane7HeightColumn = -1
      mintSLaneLane7TextColumn = -1
      mintSLaneLane8HeightColumn = -1
      mintSLaneLane8TextColumn = -1
      mintSLaneLane9HeightColumn = -1
      mintSLaneLane9TextColumn = -1
    End Try

#End Region

#Region " Parse & Store Connectors Worksheet "

    Try
      ParseStandardWorksheetBasedData(xmlRoot, xmlNsmgr, c_mstrConnectorsPageName, mstrConnectorsColumnTitles, mstrConnectorsData, mstrConnectorsDataType)


      'Set column-number mappings
      mintConXShapeMasterColumn = GetColumnIndex(mstrConnectorsColumnTitles, c_mstrShapeMasterColumnTitle)
      mintConXSourceReferenceColumn = GetColumnIndex(mstrConnectorsColumnTitles, c_mstrSourceReferenceColumnTitle)
      ' Connectors need both ends, so when data rows exist a missing source or target reference
      ' column aborts the import here.
      If mstrConnectorsData.GetLength(0) > 0 Then
        If mintConXSourceReferenceColumn = -1 Then
          Throw New RequiredExcelColumnMissingException(strFilePath, c_mstrConnectorsPageName, c_mstrSourceReferenceColumnTitle)
        End If
      End If
      mintConXTargetReferenceColumn = GetColumnIndex(mstrConnectorsColumnTitles, c_mstrTargetReferenceColumnTitle)
      If mstrConnectorsData.GetLength(0) > 0 Then
        If mintConXTargetReferenceColumn = -1 Then
          Throw New RequiredExcelColumnMissingException(strFilePath, c_mstrConnectorsPageName, c_mstrTargetReferenceColumnTitle)
        End If
      End If
      mintConXTextColumn = GetColumnIndex(mstrConnectorsColumnTitles, c_mstrTextColumnTitle)
      mintConXSourceEdgeColumn = GetColumnIndex(mstrConnectorsColumnTitles, c_mstrSourceEdgeColumnTitle)
      mintConXTargetEdgeColumn = GetColumnIndex(mstrConnectorsColumnTitles, c_mstrTargetEdgeColumnTitle)
      mintConXPinPointSourceColumn = GetColumnIndex(mstrConnectorsColumnTitles, c_mstrPinpointSourceColumnTitle)
      mintConXPinPointTargetColumn = GetColumnIndex(mstrConnectorsColumnTitles, c_mstrPinpointTargetColumnTitle)

    Catch exWorksheetNotFound As WorksheetNotFoundException
      'Create empty arrays as this worksheet is optional
      mstrConnectorsColumnTitles = New ArrayList
      mstrConnectorsData = Array.CreateInstance(GetType(System.String), 0, 0)
      mstrConnectorsDataType = Array.CreateInstance(GetType(System.String), 0, 0)
      'Set all column numbers to 'not found'
      mintConXSourceReferenceColumn = -1
      mintConXTargetReferenceColumn = -1
      mintConXTextColumn = -1
      mintConXSourceEdgeColumn = -1
      mintConXTargetEdgeColumn = -1
      mintConXPinPointSourceColumn = -1
      mintConXPinPointTargetColumn = -1

    End Try

#End Region

#Region " Parse & Store Relative Positional Overrides Worksheet "

    Try
      ParseStandardWorksheetBasedData(xmlRoot, xmlNsmgr, c_mstrRelativePositionalOverridesPageName, mstrRelativePositionalOverridesColumnTitles, mstrRelativePositionalOverridesData, mstrRelativePositionalOverridesDataType)

      'Set column-number mappings
      mintRPOSourceReferenceColumn = GetColumnIndex(mstrRelativePositionalOverridesColumnTitles, c_mstrSourceReferenceColumnTitle)
      If mstrRelativePositionalOverridesData.GetLength(0) > 0 Then
        If mintRPOSourceReferenceColumn = -1 Then
          Throw New RequiredExcelColumnMissingException(strFilePath, c_mstrRelativePositionalOverridesPageName, c_mstrSourceReferenceColumnTitle)
        End If
      End If
      mintVerticalAnchorColumn = GetColumnIndex(mstrRelativePositionalOverridesColumnTitles, c_mstrVerticalAnchorColumnTitle)
      mintHorizontalAnchorColumn = GetColumnIndex(mstrRelativePositionalOverridesColumnTitles, c_mstrHorizontalAnchorColumnTitle)
      mintVerticalOffsetColumn = GetColumnIndex(mstrRelativePositionalOverridesColumnTitles, c_mstrVerticalOffsetColumnTitle)
      mintHorizontalOffsetColumn = GetColumnIndex(mstrRelativePositionalOverridesColumnTitles, c_mstrHorizontalOffsetColumnTitle)

    Catch exWorksheetNotFound As WorksheetNotFoundException
      'Create empty arrays as this worksheet is optional
      mstrRelativePositionalOverridesColumnTitles = New ArrayList
      mstrRelativePositionalOverridesData = Array.CreateInstance(GetType(System.String), 0, 0)
      mstrRelativePositionalOverridesDataType = Array.CreateInstance(GetType(System.String), 0, 0)
      'Set all column numbers to 'not found'
      mintRPOSourceReferenceColumn = -1
      mintVerticalAnchorColumn = -1
      mintHorizontalAnchorColumn = -1
      mintVerticalOffsetColumn = -1
      mintHorizontalOffsetColumn = -1

    End Try

#End Region

#Region " Parse & Store Filenames Worksheet "

    Try
      ' None of these columns is mandatory. GetNodesContainingFilename and GetMapPageAttribute
      ' check the node reference and path columns for -1 and fall back to the derived map path or
      ' to Nothing.
      ParseStandardWorksheetBasedData(xmlRoot, xmlNsmgr, c_mstrFilenamesPageName, mstrFilenamesColumnTitles, mstrFilenamesData, mstrFilenamesDataType)

      'Set column-number mappings
      mintFilenamesNodeReferenceColumn = GetColumnIndex(mstrFilenamesColumnTitles, c_mstrFilenameNodeReferenceColumnTitle)
      mintFilenamesPathColumn = GetColumnIndex(mstrFilenamesColumnTitles, c_mstrFilenamePathColumnTitle)
      mintFilenamesMapPageNameColumn = GetColumnIndex(mstrFilenamesColumnTitles, c_mstrFilenameMapPageNameColumnTitle)

    Catch exWorksheetNotFound As WorksheetNotFoundException
      'Create empty arrays as this worksheet is optional
      mstrFilenamesColumnTitles = New ArrayList
      mstrFilenamesData = Array.CreateInstance(GetType(System.String), 0, 0)
      mstrFilenamesDataType = Array.CreateInstance(GetType(System.String), 0, 0)
      'Set all column numbers to 'not found'
      mintFilenamesNodeReferenceColumn = -1
      mintFilenamesPathColumn = -1
      mintFilenamesMapPageNameColumn = -1

    End Try

#End Region

#Region " Parse and Store Metrics Worksheet "

    Try
      ParseStandardWorksheetBasedData(xmlRoot, xmlNsmgr, c_mstrMetricsPageName, mstrMetricsColumnTitles, mstrMetricsData, mstrMetricsDataType)

      ' A -1 here makes InitialiseFromExcel skip its limit check on shapes of unsupported kinds.
      mintMetricsNonRenvarexShapesColumn = GetColumnIndex(mstrMetricsColumnTitles, c_mstrMetricsNonRenvarexShapesColumnTitle)

    Catch exWorksheetNotFound As WorksheetNotFoundException
      mstrMetricsColumnTitles = New ArrayList
      mstrMetricsData = Array.CreateInstance(GetType(System.String), 0, 0)
      mstrMetricsDataType = Array.CreateInstance(GetType(System.String), 0, 0)
      mintMetricsNonRenvarexShapesColumn = -1

    End Try

#End Region

    ' Runs after every sheet is loaded because the node-name checks combine Process Elements and
    ' Filenames data; any failure throws out of the constructor.
    Validation()
  End Sub

#End Region

#Region " Public Methods "

  ''' <summary>
  ''' Returns the map file that should hold the node or links page with this reference: the Path
  ''' cell of its Filenames row, made absolute against MultiMapRoot when relative, or mstrSourceFile
  ''' when the sheet, its key columns or a matching row are missing. The reference is matched
  ''' ignoring case by GetIndexByValue.
  ''' </summary>
  Private Function GetNodesContainingFilename(ByVal strNodeReference As String) As String
    Dim strFilename As String = Nothing

    If mstrFilenamesData.GetLength(0) > 0 Then
      If mintFilenamesNodeReferenceColumn > -1 Then
        If mintFilenamesPathColumn > -1 Then
          Dim intIndex As Integer
          intIndex = GetIndexByValue(mstrFilenamesData, strNodeReference, mintFilenamesNodeReferenceColumn)

          If intIndex > -1 Then
            Dim strPath As String
            ' MultiMapRoot is defined when Process Navigator is started up and represents the
            ' root of the map, as defined in the config file stored in the shared drive.
            ' Any relative path found in the Excel file is relative to this.
            strPath = mstrFilenamesData(intIndex, mintFilenamesPathColumn)
            If IsRelativePath(strPath) Then
              strFilename = GetFullPathFromRelative(strPath, ProcessNavigatorSupport.MultiMapRoot(True))
            Else
              strFilename = strPath
            End If
          End If
        End If
      End If
    End If

    ' Comparing a Nothing string with "" is True in Visual Basic, so both no matching row and an
    ' empty result fall back to the derived map path; any other result sets the
    ' ExcelFileNamesSpecified flag.
    If strFilename = "" Then
      strFilename = mstrSourceFile
    Else
      mbolExcelFileNamesSpecified = True
    End If

    Return strFilename

  End Function

  ''' <summary>
  ''' Tells the caller whether at least one node or links page was placed in a file named by the
  ''' Filenames sheet rather than the default map.
  ''' </summary>
  Public ReadOnly Property ExcelFileNamesSpecified() As Boolean
    Get
      Return mbolExcelFileNamesSpecified
    End Get
  End Property

  ''' <summary>
  ''' Looks up one attribute of a node's Filenames row. The attribute name picks a fixed column
  ''' position from 0 to 4, not the index found from the headings, and an unrecognised name reads
  ''' column 0, the node reference itself. Returns Nothing when the sheet is empty, its key columns
  ''' are absent or no row matches.
  ''' </summary>
  Private Function GetMapPageAttribute(ByVal strNodeReference As String, ByVal strAttribute As String) As String
    Dim strAttValue As String = Nothing

    Dim intAttributeColumn As Integer = 0
    Select Case strAttribute
      Case c_mstrFilenameNodeReferenceColumnTitle
        intAttributeColumn = 0
      Case c_mstrFilenamePathColumnTitle
        intAttributeColumn = 1
      Case c_mstrFilenameMapPageNameColumnTitle
        intAttributeColumn = 2
      Case "MapPage Height"
        intAttributeColumn = 3
      Case "MapPage Width"
        intAttributeColumn = 4
    End Select

    ' Example: for "MapPage Height" the value comes from the fifth-from-left-minus-one position,
    ' column 3, of the matching row, whatever that column's heading says.
    If mstrFilenamesData.GetLength(0) > 0 Then
      If mintFilenamesNodeReferenceColumn > -1 Then
        If mintFilenamesPathColumn > -1 Then
          Dim intIndex As Integer
          intIndex = GetIndexByValue(mstrFilenamesData, strNodeReference, mintFilenamesNodeReferenceColumn)
          If intIndex > -1 Then
            strAttValue = mstrFilenamesData(intIndex, intAttributeColumn)
          End If
        End If
      End If
    End If
    Return strAttValue
  End Function


  ''' <summary>
  ''' Primary generation method. Reads information from the specified Excel spreadsheet into the classes
  ''' </summary>
  ''' <returns>An <see cref="Map">Encyclopaedia</see> object representing the entire map.</returns>
  ''' <remarks></remarks>
  Public Function InitialiseFromExcel(ByVal blnPropertiesOnly As Boolean) As Encyclopaedia

    '	Create a global map page store, store all unique entities here.
    'Create a variable to represent currently active page for general use (initialized to act
    'on the initial template page...

    Dim objMap As Map
    ' objMap and objMapPage carry over from row to row: they are set by the first placed shape or
    ' by the latest Node or links-page row, and every later non-node row is added to whichever map
    ' and page they hold at that moment.
    Dim objMapPage As MapPage
    Dim objObject As ElementBase
    Dim enumDataType As ProcessNavigatorConstants.enumVisioDataTypes

    ' Metrics Worksheet
    Dim intNonRenvarexShapes As Integer
    Dim intImportedNonRenvarexShapes As Integer
    ' The registry limit defaults to 0, so when no limit is stored any positive count in the first
    ' Metrics row aborts the import. Example: limit 5 with a count of 3 only raises a warning,
    ' while a count of 7 throws TooManyNonRenvarexShapesException before any map is created.
    If mintMetricsNonRenvarexShapesColumn > -1 AndAlso mstrMetricsData.GetLength(0) > 0 Then
      intNonRenvarexShapes = CInt(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Excel Max Non Renvarex Shapes", 0))
      intImportedNonRenvarexShapes = CInt(mstrMetricsData(0, mintMetricsNonRenvarexShapesColumn))
      If intImportedNonRenvarexShapes > 0 Then
        If intImportedNonRenvarexShapes > intNonRenvarexShapes Then
          Throw New TooManyNonRenvarexShapesException(mstrSourceFile, intImportedNonRenvarexShapes, intNonRenvarexShapes)
        Else
          ' The import continues after this warning; the counted shapes are not part of the
          ' spreadsheet rows, so nothing is created for them.
          gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Non-Renvarex Shapes detected in the Excel File '" & mstrSourceFile & "'. ", "This file contained " & intImportedNonRenvarexShapes.ToString & " Non-Renvarex Shapes when exported. Please note that these shapes will NOT be added to the map on import.")
        End If
      End If
    End If

    ' We now have two options: blank in a task network template or read from VSD file.
    ' If we are reading from a VSD file, we always have to assume structure.
    mencMapStore = New Encyclopaedia
    mcolElementMaps = New Collection

    Dim i As Integer

    ' First pass: one shallow element per row. Links between elements wait for the second pass,
    ' because a row may name references that appear only on later rows.
    For i = mstrProcessElementsData.GetLowerBound(0) To mstrProcessElementsData.GetUpperBound(0)

      ' Need to place each Process Element 

      Dim strShapeMaster As String = mstrProcessElementsData(i, mintShapeMasterColumn)

      ' Validation has already replaced missing or blank masters with UnknownShapePlaceholder,
      ' which GetShapeTypeFromTypeString resolves to trNoShapeType unless an existing model
      ' element uses that exact style, so such rows become placeholders.
      If strShapeMaster <> String.Empty Then
        Dim enumShapeType As ProcessNavigatorConstants.ShapeType
        ' Example: a master "External Activity" maps to trActivity by exact name, while "Handover
        ' Note" maps to trDeliverable by keyword; an existing model element whose Style equals the
        ' master overrides both.
        enumShapeType = DeduceShapeTypeFromMasterDescription(strShapeMaster)

        ' Links-page rows still run the default map and page setup below before their own case
        ' replaces both.
        If enumShapeType = ProcessNavigatorConstants.ShapeType.trNode Then
          ' Nodes establish their own map and page below.
        Else
          ' We now need to sort out the map & page for it. If this is the first shape we have encountered
          ' for a  map, then we will need to set up the map and its default page.
          If objMap Is Nothing Then
            ' The default map, keyed by the derived map path, is created the first time a non-node
            ' row appears before any node has set objMap; later rows reuse it from the store.
            If Not mencMapStore.Contains(mstrSourceFile) Then
              'Create a new map
              objMap = New Map(mstrSourceFile)
              mencMapStore.Add(objMap, objMap.FullPathAndFileName)
            Else
              objMap = mencMapStore(mstrSourceFile)
            End If
          End If

          ' GetTemplateTargetPage without a name supplies the page for shapes that precede any
          ' Node row; after that the current page is only replaced by Node and links-page rows.
          If objMapPage Is Nothing Then
            'Create the first map page. Use the template page as default.
            objMapPage = objMap.GetTemplateTargetPage
          End If
        End If


        ' Unrecognised masters become placeholders; this branch is outside the duplicate-reference
        ' Try below, so an exception here ends the import.
        If enumShapeType = ProcessNavigatorConstants.ShapeType.trNoShapeType Then
          ' The standard template page is now established at this level and does not need
          ' to be deleted later.

          objObject = objMapPage.CreateAndAddShallowUnknownShapePlaceholder(mstrProcessElementsData(i, mintReferenceColumn).ToString)
          ' We need to establish in which map the element is to be found later on.
          mcolElementMaps.Add(objMap.FullPathAndFileName, objObject.UniqueID)

          ' Now we need to add the original master to the style.
          Dim objProperty As [Property]

          ' The visible MissingShape property records the master name that could not be resolved,
          ' so the placeholder can be identified later.
          objProperty = objObject.Properties("MissingShape")
          objProperty.Value = strShapeMaster
          objProperty.Visible = True

        Else

          ' Duplicate keys surface as ArgumentException from element creation or from
          ' mcolElementMaps.Add; the catch reports them and skips the rest of the row instead of
          ' aborting the import. Validation already rejects exact duplicate references, so this
          ' path handles collisions that pass that check.
          Try
            objObject = Nothing
            Dim strReference As String = mstrProcessElementsData(i, mintReferenceColumn).ToString
            ' Masters resolving to trRelationship, trOffPageConnector or any other type without a
            ' case here create nothing: objObject stays Nothing, the rest of the row is skipped,
            ' and the second pass cannot find the reference.
            Select Case enumShapeType
              Case ProcessNavigatorConstants.ShapeType.trActivity
                objObject = objMapPage.CreateAndAddShallowActivity(strReference)
                ' We need to establish in which map the element is to be found later on.
                mcolElementMaps.Add(objMap.FullPathAndFileName, objObject.UniqueID)

              Case ProcessNavigatorConstants.ShapeType.trDeliverable
                objObject = objMapPage.CreateAndAddShallowDeliverable(strReference)
                ' We need to establish in which map the element is to be found later on.
                mcolElementMaps.Add(objMap.FullPathAndFileName, objObject.UniqueID)

              Case ProcessNavigatorConstants.ShapeType.trE2EP
                objObject = objMapPage.CreateAndAddShallowE2EP(strReference)
                ' We need to establish in which map the element is to be found later on.
                mcolElementMaps.Add(objMap.FullPathAndFileName, objObject.UniqueID)

              Case ProcessNavigatorConstants.ShapeType.trHyperlinkCircle
                objObject = objMapPage.CreateAndAddShallowHyperlinkCircle(strReference)
                ' We need to establish in which map the element is to be found later on.
                mcolElementMaps.Add(objMap.FullPathAndFileName, objObject.UniqueID)

              Case ProcessNavigatorConstants.ShapeType.trFeedbackEmail
                objObject = objMapPage.CreateAndAddShallowFeedbackEmail(strReference)
                ' We need to establish in which map the element is to be found later on.
                mcolElementMaps.Add(objMap.FullPathAndFileName, objObject.UniqueID)

              ' Both flexilane and swimlane masters produce Flexilane objects, which
              ' ProcessSwimlaneAttributes later fills in.
              Case ProcessNavigatorConstants.ShapeType.trFlexilane, ProcessNavigatorConstants.ShapeType.trSwimlane
                objObject = objMapPage.CreateAndAddShallowFlexilane(strReference)
                ' We need to establish in which map the element is to be found later on.
                mcolElementMaps.Add(objMap.FullPathAndFileName, objObject.UniqueID)

              Case ProcessNavigatorConstants.ShapeType.trNode
                ' For nodes we need to sort out additional information.
                Dim strFilename As String
                ' Each node chooses its own map file through the Filenames sheet, so one
                ' spreadsheet can spread its nodes over several maps; rows after this one join the
                ' map and page chosen here.
                strFilename = GetNodesContainingFilename(strReference)

                If Not mencMapStore.Contains(strFilename) Then
                  'Create a new map
                  objMap = New Map(strFilename)
                  mencMapStore.Add(objMap, objMap.FullPathAndFileName)
                Else
                  objMap = mencMapStore(strFilename)
                End If

                ' The Text cell also names the node's page, so a missing cell is turned into an
                ' empty string before ToString is called on it.
                If mstrProcessElementsData(i, mintTextColumn) Is Nothing Then
                  mstrProcessElementsData(i, mintTextColumn) = ""
                End If
                objMapPage = objMap.GetTemplateTargetPage(mstrProcessElementsData(i, mintTextColumn).ToString)

                ' Page settings come from the Filenames sheet only when mblnCheckForExcel is
                ' False. Height and width text that CSng cannot convert is ignored and the
                ' template's values remain.
                If Not mblnCheckForExcel Then
                  ' We want to extract information from an excel file. First, if specified, force the page settings.
                  Dim strMapPageName As String = GetMapPageAttribute(strReference, c_mstrFilenameMapPageNameColumnTitle)
                  Dim strMapPageHeight As String = GetMapPageAttribute(strReference, "MapPage Height")
                  Dim strMapPageWidth As String = GetMapPageAttribute(strReference, "MapPage Width")

                  ' GetMapPageAttribute returns Nothing when no Filenames row exists, which leaves
                  ' the page's existing name, height and width in place.
                  If Not strMapPageName Is Nothing Then
                    objMapPage.Name = strMapPageName
                  End If

                  If Not strMapPageHeight Is Nothing Then
                    Try
                      objMapPage.Height = CSng(strMapPageHeight)
                    Catch ex As Exception

                    End Try
                  End If
                  If Not strMapPageWidth Is Nothing Then
                    Try
                      objMapPage.Width = CSng(strMapPageWidth)
                    Catch ex As Exception

                    End Try
                  End If
                End If

                ' The node is created only after its page is chosen and renamed, so it lands on
                ' its own page rather than the previous one.
                objObject = objMapPage.CreateAndAddShallowNode(strReference)

                ' We need to establish in which map the element is to be found later on.
                mcolElementMaps.Add(objMap.FullPathAndFileName, objObject.UniqueID)

              ' Links pages follow the same map, page and Filenames handling as nodes, differing
              ' only in the element created.
              Case ProcessNavigatorConstants.ShapeType.trLinksPage
                ' For links pages we need to sort out additional information.
                Dim strFilename As String
                strFilename = GetNodesContainingFilename(strReference)

                If Not mencMapStore.Contains(strFilename) Then
                  'Create a new map
                  objMap = New Map(strFilename)
                  mencMapStore.Add(objMap, objMap.FullPathAndFileName)
                Else
                  objMap = mencMapStore(strFilename)
                End If

                If mstrProcessElementsData(i, mintTextColumn) Is Nothing Then
                  mstrProcessElementsData(i, mintTextColumn) = ""
                End If
                objMapPage = objMap.GetTemplateTargetPage(mstrProcessElementsData(i, mintTextColumn).ToString)

                If Not mblnCheckForExcel Then
                  ' We want to extract information from an excel file. First, if specified, force the page settings.
                  Dim strMapPageName As String = GetMapPageAttribute(strReference, c_mstrFilenameMapPageNameColumnTitle)
                  Dim strMapPageHeight As String = GetMapPageAttribute(strReference, "MapPage Height")
                  Dim strMapPageWidth As String = GetMapPageAttribute(strReference, "MapPage Width")

                  If Not strMapPageName Is Nothing Then
                    objMapPage.Name = strMapPageName
                  End If

                  If Not strMapPageHeight Is Nothing Then
                    Try
                      objMapPage.Height = CSng(strMapPageHeight)
                    Catch ex As Exception

                    End Try
                  End If
                  If Not strMapPageWidth Is Nothing Then
                    Try
                      objMapPage.Width = CSng(strMapPageWidth)
                    Catch ex As Exception

                    End Try
                  End If
                End If

                objObject = objMapPage.CreateAndAddShallowLinksPage(strReference)

                ' We need to establish in which map the element is to be found later on.
                mcolElementMaps.Add(objMap.FullPathAndFileName, objObject.UniqueID)

            End Select
          Catch exDup As ArgumentException
            ' objObject is still Nothing when the creation call itself threw; otherwise the
            ' element was built but recording its map failed, and the message names that element's
            ' UniqueID.
            If objObject Is Nothing Then
              ' Nothing was created. Report that a duplicate reference was encountered on this sheet.
              gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("A duplicate reference was detected in the Excel file " & objMap.FullPathAndFileName & ". " & _
                "Duplicate references to item " & mstrProcessElementsData(i, mintReferenceColumn).ToString & " must be removed.", "Processing will continue, but the results may be affected.")
            Else
              ' Placeholders created before we came across this.
              gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("A duplicate reference was detected in the Excel file " & objMap.FullPathAndFileName & ". " & _
                "Duplicate references to item " & objObject.UniqueID & " must be removed.", "Processing will continue, but the results may be affected.")
            End If
            ' Clearing objObject stops the property, connection-point and positional steps below
            ' for this row.
            objObject = Nothing

          End Try
        End If


        ' If Nothing (probably due to duplicate reference error), don't do the rest.
        If Not objObject Is Nothing Then

          ' Assign common properties (height, pagex, pagey)
          objObject.Name = mstrProcessElementsData(i, mintTextColumn)
          ' Style and SourceName both keep the raw master text.
          objObject.Style = strShapeMaster
          objObject.SourceName = strShapeMaster

          ' Process the property values here
          Dim intCount As Integer
          ' Each ATT:/PROP: cell that is not Nothing sets the property named by its heading
          ' without the prefix; cells absent from the sheet leave the element's existing property
          ' untouched.
          For intCount = 0 To mintPropColumns.Count - 1
            Dim strPropValue As String = mstrProcessElementsData(i, mintPropColumns(intCount))
            If strPropValue IsNot Nothing Then
              ' The ss:Type of the cell decides both the reformatting below and the Visio data
              ' type stored on the property.
              Dim strPropType As String = mstrProcessElementsDataType(i, mintPropColumns(intCount))
              Dim strPropName As String = GetPropNameFromColumnHeading(mstrProcessElementsColumnTitles(mintPropColumns(intCount)))

              ' DateTime cells are rewritten as display text in the current culture: a date part
              ' equal to dteZeroDate1 marks a time-only value and yields the short time, a date
              ' with no time of day yields the short date, and anything else yields the full date
              ' and time string.
              If strPropType = c_mstrDataTypeDateTime Then
                ' Date Transfer
                Dim dteDate As DateTime = DateTime.Parse(strPropValue, System.Globalization.CultureInfo.CurrentCulture, System.Globalization.DateTimeStyles.NoCurrentDateDefault)

                Dim dteZeroDate1 As New DateTime(1899, 12, 31)
                Dim dteZeroDate2 As New DateTime(1899, 12, 31)

                If (dteDate.Date.CompareTo(dteZeroDate1) <> 0) AndAlso (dteDate.Date.CompareTo(dteZeroDate2) <> 0) Then
                  ' We need some information from the date - is there a time element?
                  If dteDate.TimeOfDay.Ticks > 0 Then
                    strPropValue = dteDate.ToString
                  Else
                    strPropValue = dteDate.ToShortDateString
                  End If
                Else
                  strPropValue = dteDate.ToShortTimeString
                End If

              End If

              Dim objProperty As [Property] = objObject.Properties(strPropName)
              Select Case strPropType
                Case c_mstrDataTypeDateTime
                  enumDataType = ProcessNavigatorConstants.enumVisioDataTypes.trDate
                Case c_mstrDataTypeBoolean
                  enumDataType = ProcessNavigatorConstants.enumVisioDataTypes.trBool
                Case c_mstrDataTypeNumber
                  enumDataType = ProcessNavigatorConstants.enumVisioDataTypes.trNumber
                Case c_mstrDataTypeString
                  enumDataType = ProcessNavigatorConstants.enumVisioDataTypes.trString
              End Select
              objProperty.VisioDataType = enumDataType
              objProperty.Value = strPropValue
              objProperty.Visible = True

            End If
          Next

          ' Set Connection points
          ' Unknown shapes, Activities and Deliverables take variable connection points
          Select Case enumShapeType
            Case ProcessNavigatorConstants.ShapeType.trNoShapeType, _
                 ProcessNavigatorConstants.ShapeType.trActivity, _
                 ProcessNavigatorConstants.ShapeType.trDeliverable
              ' The cast treats these three types as VariableConnectionPointsElementBase; blank or
              ' zero side counts leave the element's default connection points.
              ProcessConnectionPoints(i, CType(objObject, VariableConnectionPointsElementBase))
          End Select

          ' Deal with suppliers
          If enumShapeType = ProcessNavigatorConstants.ShapeType.trDeliverable Then
            ' A missing Label column leaves Format untouched, while a present but empty cell
            ' assigns Nothing.
            If mintLabelColumn <> -1 Then
              CType(objObject, Deliverable).Format = mstrProcessElementsData(i, mintLabelColumn)
            End If
          End If

          ' Establish positional overrides
          Process8WayRelativePositionalOverrides(i, objObject)

          ' Process Heights, Width, X & Y
          ProcessHeightWidthXY(i, objObject)

        End If
      End If
    Next


    ' Finally, build up the connections. Objects should not move.

    If Not blnPropertiesOnly Then

      ' Need to now put in the non-element details

      ' Handle hyperlinks
      ProcessHyperlinks()

      'Handle relative positional overrides
      ProcessRelativePositionalOverrides()

      'Handle swimlanes attributes
      ProcessSwimlaneAttributes()

      ' Now handle entities
      For i = mstrProcessElementsData.GetLowerBound(0) To mstrProcessElementsData.GetUpperBound(0)

        ' Second-pass order matters: ProcessHyperlinks runs before ProcessDrillDown because
        ' drill-downs read HyperlinkAddress, and ProcessRelativePositionalOverrides runs after the
        ' first pass so its anchors replace those set from the Positional Anchor column.
        Try
          Dim objSourceElement As ElementBase

          ' The reference is the key into mcolElementMaps; a row that produced no element makes
          ' the Visual Basic Collection lookup throw ArgumentException, which the catch below
          ' reports so the remaining rows still run.
          objSourceElement = ReferenceElementBase(mstrProcessElementsData(i, mintReferenceColumn).ToString)

          ' Process the predecessors to set up the connectors. Only entity-to-entity action
          ProcessPredecessors(i, objSourceElement)

          ' Process drill downs. Only entity-to-entity action
          ProcessDrillDown(i, objSourceElement)

          ' Process Page X & Y
          ProcessPageXYPositionalOverrides(i, objSourceElement)

        Catch exReference As ArgumentException
          ' This deals with duplicate references. Drilldowns will not be created correctly (if
          ' they involve these items), but other objects should be OK.
          gProcessModel.EventProgress.RaiseUnanticipatedException("Could not obtain reference information for " & mstrProcessElementsData(i, mintReferenceColumn).ToString _
                                                      & ". Process Navigator will continue to generate the rest of the map.", exReference)
        End Try

      Next

      ' Connectors run last, once every element in every map exists, and reuse any relationship
      ' already present between the same source and target.
      ProcessConnectors()

    End If

    ' The store holds every map touched, including node maps named by the Filenames sheet. With
    ' blnPropertiesOnly set, it holds elements with their properties, sizes and positions but no
    ' hyperlinks, overrides, predecessor links, drill-downs or connectors.
    Return mencMapStore

  End Function
#End Region

#Region " Overview "

  ''' <summary>
  ''' Resolves a master name in two steps: GetShapeTypeFromTypeString's name and keyword mapping,
  ''' then an exact, case-sensitive comparison with the Style of each element in gProcessModel,
  ''' where the first match replaces the mapped type. The model walk repeats on every call, and
  ''' callers invoke this for every row, predecessor and connector end.
  ''' </summary>
  Private Function DeduceShapeTypeFromMasterDescription(ByVal strMasterString As String) As ProcessNavigatorConstants.ShapeType
    ' This function can effectively be disabled by setting enumRtnValue = ShapeType.trNoShapeType

    Dim enumRtnValue As ProcessNavigatorConstants.ShapeType = ProcessNavigatorConstants.ShapeType.trNoShapeType

    ' Does the shape master begin with one of our generic shape master names? If so, use that type
    enumRtnValue = GetShapeTypeFromTypeString(strMasterString)

    ' Check if we have one of our known types
    For Each objElement As ElementBase In gProcessModel.AllElements(False, False)

      If objElement.Style = strMasterString Then
        enumRtnValue = objElement.ElementType
        Exit For

      End If
    Next

    Return enumRtnValue

  End Function

  ''' <summary>
  ''' Matches the uppercased master against fixed names first, then falls back to substring keywords
  ''' in the order DELIVERABLE, HANDOVER, ACTIVITY, FEEDBACK, CIRCLE. Example: "Activity
  ''' Deliverable" has no exact match and becomes trDeliverable because that keyword is tested
  ''' first; "Process Box" matches nothing and stays trNoShapeType.
  ''' </summary>
  Private Function GetShapeTypeFromTypeString(ByVal strMasterString As String) As ProcessNavigatorConstants.ShapeType
    Dim enumRtnValue As ProcessNavigatorConstants.ShapeType = ProcessNavigatorConstants.ShapeType.trNoShapeType

    ' Exact names include the type strings CONNECTOR and OFFPAGECONNECTOR, which
    ' InitialiseFromExcel has no case for, so rows with those masters create no element.
    Select Case strMasterString.ToUpper
      Case "ACTIVITY", "EXTERNAL ACTIVITY", "DECISION"
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trActivity
      Case "DELIVERABLE", "EXTERNAL DELIVERABLE"
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trDeliverable
      Case "FEEDBACK E-MAIL", "FEEDBACKEMAIL", "FEEDBACKE-MAIL"
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trFeedbackEmail
      Case "HYPERLINK CIRCLE", "INFO", "HYPERLINKCIRCLE"
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trHyperlinkCircle
      Case "FLEXILANE", "SWIMLANE"
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trFlexilane
      Case "NODE"
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trNode
      Case "LINKSPAGEBORDER"
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trLinksPage
      Case "CONNECTOR"
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trRelationship
      Case "OFFPAGECONNECTOR"
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trOffPageConnector
    End Select

    If enumRtnValue = ProcessNavigatorConstants.ShapeType.trNoShapeType Then
      'Check if master string contains any known words
      If strMasterString.ToUpper().Contains("DELIVERABLE") Then
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trDeliverable
      ElseIf strMasterString.ToUpper().Contains("HANDOVER") Then
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trDeliverable
      ElseIf strMasterString.ToUpper().Contains("ACTIVITY") Then
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trActivity
      ElseIf strMasterString.ToUpper().Contains("FEEDBACK") Then
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trFeedbackEmail
      ElseIf strMasterString.ToUpper().Contains("CIRCLE") Then
        enumRtnValue = ProcessNavigatorConstants.ShapeType.trHyperlinkCircle
      End If

    End If
    Return enumRtnValue
  End Function

#End Region

#Region " Heights & Widths "

#Region " Connection points (includes Pinpoints) "

  ''' <summary>
  ''' Reads the declared connection-point count for one side of a Process Elements row; a side
  ''' outside the four listed, such as ssUnknown, leaves the result at 0.
  ''' </summary>
  Private Function GetConnectionPointsOnSide(ByVal intIndex As Integer, _
    ByVal intSide As ProcessNavigatorConstants.ShapeSides) As Integer
    Dim intValue As Integer

    Select Case intSide
      Case ProcessNavigatorConstants.ShapeSides.sstop
        intValue = GetConnectionPointsValue(mintTopConnectionPointsColumn, intIndex)

      Case ProcessNavigatorConstants.ShapeSides.ssBottom
        intValue = GetConnectionPointsValue(mintBottomConnectionPointsColumn, intIndex)

      Case ProcessNavigatorConstants.ShapeSides.ssLeft
        intValue = GetConnectionPointsValue(mintLeftConnectionPointsColumn, intIndex)

      Case ProcessNavigatorConstants.ShapeSides.ssRight
        intValue = GetConnectionPointsValue(mintRightConnectionPointsColumn, intIndex)
    End Select

    Return intValue
  End Function

  ''' <summary>
  ''' Returns 0 for an absent column or an empty cell; any other text goes through CInt, so a
  ''' non-numeric entry throws InvalidCastException out to the caller and ends the import.
  ''' </summary>
  Private Function GetConnectionPointsValue(ByVal intColumn As Integer, ByVal intIndex As Integer) As Integer
    Dim intValue As Integer = 0
    Dim strValue As String = Nothing

    If intColumn > -1 Then
      strValue = mstrProcessElementsData(intIndex, intColumn)
    End If
    If strValue IsNot Nothing AndAlso strValue <> "" Then
      intValue = CInt(strValue)
    End If
    Return intValue
  End Function

  ''' <summary>
  ''' Copies non-zero side counts onto the element. Zero means not specified, so the sheet cannot
  ''' set a side to zero points through this path.
  ''' </summary>
  Private Sub ProcessConnectionPoints(ByVal intIndex As Integer, ByVal objElement As VariableConnectionPointsElementBase)

    Dim intValue As Integer

    intValue = GetConnectionPointsOnSide(intIndex, ProcessNavigatorConstants.ShapeSides.sstop)
    If intValue <> 0 Then
      objElement.TopConnectionPoints = intValue
    End If

    intValue = GetConnectionPointsOnSide(intIndex, ProcessNavigatorConstants.ShapeSides.ssBottom)
    If intValue <> 0 Then
      objElement.BottomConnectionPoints = intValue
    End If

    intValue = GetConnectionPointsOnSide(intIndex, ProcessNavigatorConstants.ShapeSides.ssLeft)
    If intValue <> 0 Then
      objElement.LeftConnectionPoints = intValue
    End If

    intValue = GetConnectionPointsOnSide(intIndex, ProcessNavigatorConstants.ShapeSides.ssRight)
    If intValue <> 0 Then
      objElement.RightConnectionPoints = intValue
    End If
  End Sub
#End Region

#End Region

#Region " ReferenceMapObject "

  ''' <summary>
  ''' Two-step lookup: UniqueID to map key through mcolElementMaps, then key to Map in mencMapStore.
  ''' An unknown UniqueID makes the Collection lookup throw ArgumentException rather than return
  ''' Nothing.
  ''' </summary>
  Private Function GetElementMap(ByVal strElementUniqueID As String) As Map
    Return mencMapStore(mcolElementMaps(strElementUniqueID))
  End Function

  ''' <summary>
  ''' Searches the owning map's typed collections in a fixed order and returns the first that holds
  ''' the ID. E2EP and links-page elements are not among the collections searched, so for them the
  ''' result is Nothing even though they were created.
  ''' </summary>
  Private Function ReferenceElementBase(ByVal strUniqueID As String) As ElementBase
    Dim objMap As Map
    Dim objElement As ElementBase = Nothing

    ' Locate the map page that the shape is included in.
    objMap = GetElementMap(strUniqueID)

    If Not objMap Is Nothing Then
      ' Locate the element from the mapPage object collections
      If objMap.Activities.Contains(strUniqueID) Then
        objElement = objMap.Activities(strUniqueID)
      ElseIf objMap.Deliverables.Contains(strUniqueID) Then
        objElement = objMap.Deliverables(strUniqueID)
      ElseIf objMap.HyperlinkCircles.Contains(strUniqueID) Then
        objElement = objMap.HyperlinkCircles(strUniqueID)
      ElseIf objMap.FeedbackEmails.Contains(strUniqueID) Then
        objElement = objMap.FeedbackEmails(strUniqueID)
      ElseIf objMap.Flexilanes.Contains(strUniqueID) Then
        objElement = objMap.Flexilanes(strUniqueID)
      ElseIf objMap.Nodes.Contains(strUniqueID) Then
        objElement = objMap.Nodes(strUniqueID)
      ElseIf objMap.UnknownShapePlaceholders.Contains(strUniqueID) Then
        objElement = objMap.UnknownShapePlaceholders(strUniqueID)
      End If
    End If

    Return objElement

  End Function

#End Region

#Region " Excel Import "

#Region " Parse & Store Data From Excel "

  ''' <summary>
  ''' Loads one worksheet into a title list and parallel value and type tables. Headings are Excel
  ''' row 1 and data starts at Excel row 2; GetXMLRowFromExcelRow converts those numbers into
  ''' node-list positions, since SpreadsheetML may omit rows and record the jump in ss:Index. Throws
  ''' WorksheetNotFoundException when no sheet has the exact name.
  ''' </summary>
  Private Sub ParseStandardWorksheetBasedData(ByVal xmlRoot As System.Xml.XmlNode, ByVal xmlNsmgr As System.Xml.XmlNamespaceManager, _
    ByVal strWorkSheetName As String, ByRef strColumnTitles As ArrayList, ByRef strData As Array, ByRef strDataType As Array)

    Dim wsWorksheet As System.Xml.XmlNode
    Dim xmlnlRows As System.Xml.XmlNodeList
    Dim intHeadingsRow As Integer
    Dim intFirstDataRow As Integer

    wsWorksheet = xmlRoot.SelectSingleNode("ss:Worksheet[@ss:Name='" & strWorkSheetName & "']", xmlNsmgr)

    If wsWorksheet Is Nothing Then
      Throw New WorksheetNotFoundException
    End If

    ' Rows are taken in document order from the sheet's single table.
    xmlnlRows = wsWorksheet.SelectNodes("ss:Table/ss:Row", xmlNsmgr)

    If xmlnlRows IsNot Nothing Then
      'First find headings, column titles are always in row 1
      intHeadingsRow = GetXMLRowFromExcelRow(xmlnlRows, xmlNsmgr, 1)
      ' Headings define the column count for every data table, so cells to the right of the last
      ' heading are never read.
      GetColumnHeaders(xmlnlRows, xmlNsmgr, intHeadingsRow, strColumnTitles)
      ' More than one row node means data may follow; if Excel row 2 itself has no node, for
      ' example because the sheet starts its data lower down, ExcelEmptyRowException is thrown
      ' instead.
      If xmlnlRows.Count > 1 Then
        'Data begins at Row 2 in Worksheets
        intFirstDataRow = GetXMLRowFromExcelRow(xmlnlRows, xmlNsmgr, 2)
        'Check to see if this row is empty
        If intFirstDataRow = -1 Then
          Throw New ExcelEmptyRowException(mstrExcelSourceFile)
        Else
          'First Datarow has a valid row, therefore process
          GetData(xmlnlRows, xmlNsmgr, intFirstDataRow, xmlnlRows.Count - 1, strColumnTitles, strData, strDataType)
        End If
      Else
        ' A sheet holding only its heading row yields 0 by 0 tables, which later loops treat as no
        ' data.
        strData = Array.CreateInstance(GetType(System.String), 0, 0)
        strDataType = Array.CreateInstance(GetType(System.String), 0, 0)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Loads a table defined by a named range rather than a whole sheet: ss:RefersTo gives the
  ''' 1-based first and last Excel rows, the headings come from the row just above the first, and
  ''' both bounds are then converted into node-list positions. A missing name leaves the ByRef
  ''' arguments unchanged.
  ''' </summary>
  Private Sub ParseNamedRegionBasedData(ByVal xmlNodeNames As System.Xml.XmlNode, ByVal xmlNodeListRows As System.Xml.XmlNodeList, ByVal xmlNsmgr As System.Xml.XmlNamespaceManager, _
          ByVal strNamedRegionName As String, ByRef strColumnTitles As ArrayList, ByRef strData As Array, ByRef strDataType As Array)
    Dim xmlNodeNamedRegion As System.Xml.XmlNode
    Dim intDataStartRow As Integer
    Dim intDataEndRow As Integer
    Dim strRefersTo As String
    Dim intColumnHeadingRow As Integer
    xmlNodeNamedRegion = xmlNodeNames.SelectSingleNode("ss:NamedRange[@ss:Name='" & strNamedRegionName & "']", xmlNsmgr)

    If xmlNodeNamedRegion IsNot Nothing Then
      'Find range that Named Region refers to
      strRefersTo = xmlNodeNamedRegion.Attributes("ss:RefersTo").InnerText

      ' A #REF! range yields -1 bounds; the heading lookup then asks for row -2 and both row
      ' lookups return -1, so titles and tables come back empty.
      ParseRefersTo(strRefersTo, intDataStartRow, intDataEndRow)

      'Column headings in Excel spreadsheets are always the row immediately above Visio VBA convention is to treat these like all Excel data to be 1-based
      'Need to convert from this to programming convention 0-based
      intColumnHeadingRow = GetXMLRowFromExcelRow(xmlNodeListRows, xmlNsmgr, intDataStartRow - 1)
      If intColumnHeadingRow > -1 Then
        GetColumnHeaders(xmlNodeListRows, xmlNsmgr, intColumnHeadingRow, strColumnTitles)
      Else
        strColumnTitles = New ArrayList
      End If

      'Now that column headings are determined can set start and end rows
      'Need to convert from 1-based (visio/Excel) to 0-based (Visio VBA) convention
      intDataStartRow = GetXMLRowFromExcelRow(xmlNodeListRows, xmlNsmgr, intDataStartRow)
      intDataEndRow = GetXMLRowFromExcelRow(xmlNodeListRows, xmlNsmgr, intDataEndRow)

      ' Both ends must exist as row nodes; a range whose first or last row was omitted from the
      ' XML yields empty tables rather than a partial copy.
      If intDataStartRow > -1 AndAlso intDataEndRow > -1 Then
        GetData(xmlNodeListRows, xmlNsmgr, intDataStartRow, intDataEndRow, strColumnTitles, strData, strDataType)
      Else
        strData = Array.CreateInstance(GetType(System.String), 0, 0)
        strDataType = Array.CreateInstance(GetType(System.String), 0, 0)
      End If
    End If
  End Sub

#End Region

#Region " Positional Override Strings "


  ''' <summary>
  ''' Builds the ShapeSheet formula text stored in XRelative or YRelative for one axis. An empty
  ''' position, or one lying purely along the other axis, gives "0". Otherwise the formula adds the
  ''' page's avenue size to a span taken from the shape's and the anchor's Width or Height and
  ''' LocPin cells; Left variants on X and Below variants on Y get a leading minus and swap which
  ''' shape's cells are read.
  ''' </summary>
  Private Function GetRelativePositionalFormula(ByVal strAnchorShapeReference As String, ByVal strRelativePosition As String, ByVal intAxis As enumAxis) As String
    Dim strFormula As String
    Dim boolNegativeLeft As Boolean

    ' With no Relative Position, both axes get "0" even though the anchor properties are still
    ' written by the caller.
    If strRelativePosition = "" Then
      boolNegativeLeft = True
    Else
      Select Case intAxis
        Case enumAxis.trX
          ' On X only Above and Below are zeroed, so diagonal values such as Above-Left still
          ' produce an X formula.
          Select Case strRelativePosition
            Case "Above", "Below"
              boolNegativeLeft = True
          End Select
        Case Else
          ' On Y only Left and Right are zeroed, so Above-Left and Below-Right still produce a Y
          ' formula.
          Select Case strRelativePosition
            Case "Right", "Left"
              boolNegativeLeft = True
          End Select
      End Select
    End If

    Dim boolAnchorsMustBeRightmost As Boolean
    ' Any position text that none of the cases recognises, for example a misspelling, is not
    ' zeroed and gets the positive formula.
    If boolNegativeLeft Then
      ' We want to set the page origin to the left extremity for the purposes of this calculation.
      ' PageOriginX + horizontalAvenueWidth / 2 - Width / 2
      strFormula = "0"
    Else
      ' In standard VB Notation.
      '(PageOriginX + horizontalAvenueWidth / 2) +
      '(((LeftAnchor) + RightAnchor) / 2) +
      '(LeftOffset - RightOffset) / 2)
      Select Case intAxis
        Case enumAxis.trX
          Select Case strRelativePosition
            Case "Above-Left", "Left", "Below-Left"
              boolAnchorsMustBeRightmost = True
          End Select
        Case Else
          Select Case strRelativePosition
            Case "Below-Right", "Below", "Below-Left"
              boolAnchorsMustBeRightmost = True
          End Select
      End Select

      ' Example with anchor Activity.x12 on X: "Right" gives
      ' (ThePage!AvenueSizeX+(Activity.x12!Width-Activity.x12!LocPinX)+(LocPinX)) and "Left" gives
      ' -(ThePage!AvenueSizeX+(Width-LocPinX)+(Activity.x12!LocPinX)). Unqualified cell names
      ' refer to the shape holding the formula. IIf returns Object, and + joins the pieces as
      ' strings.
      strFormula = _
        (IIf(boolAnchorsMustBeRightmost, "-", "") + "(ThePage!AvenueSize" + IIf(intAxis = enumAxis.trY, "Y", "X") + _
        "+(" + IIf(boolAnchorsMustBeRightmost, "", strAnchorShapeReference + "!") + _
        IIf(intAxis = enumAxis.trY, "Height", "Width") + "-" + _
        IIf(boolAnchorsMustBeRightmost, "", strAnchorShapeReference + "!") + _
        "LocPin" + IIf(intAxis = enumAxis.trY, "Y", "X") + ")+(" + _
        IIf(boolAnchorsMustBeRightmost, strAnchorShapeReference + "!", "") + _
        "LocPin" + IIf(intAxis = enumAxis.trY, "Y", "X") + "))")

    End If

    Return strFormula
  End Function


#End Region

#Region " Relative Positional Overrides "

  ''' <summary>
  ''' Process 8 way Relative Positional Overrides
  ''' </summary>
  ''' <param name="intIndex">Current row number in data</param>
  ''' <param name="objElement">Current element in map which we need to process</param>
  ''' <remarks></remarks>
  Private Sub Process8WayRelativePositionalOverrides(ByVal intIndex As Integer, ByVal objElement As ElementBase)
    ' Position and anchor come from optional columns; with no anchor text nothing is written and
    ' the element keeps its default placement.
    Dim strAnchor As String = Nothing
    Dim strRelativePosition As String = Nothing

    If mintPositionalAnchorColumn > -1 Then
      strAnchor = mstrProcessElementsData(intIndex, mintPositionalAnchorColumn)
    End If
    If mintRelativePositionColumn > -1 Then
      strRelativePosition = mstrProcessElementsData(intIndex, mintRelativePositionColumn)
    End If

    If strAnchor IsNot Nothing Then
      ' Whitespace-only anchors count as empty, so a cell holding just spaces writes nothing.
      If strAnchor.Trim.Length > 0 Then
        'Need to do something for all non-Left Relative Positions
        'Firstly remove any whitespace on the ends of the anchor shape reference
        strAnchor = strAnchor.Trim

        Dim strShapeName As String

        'Find full name of anchor shape
        Dim intAnchorIndex As Integer = GetIndexByValue(mstrProcessElementsData, strAnchor, mintReferenceColumn)
        ' An anchor reference not found in the sheet falls back to this row's own master, so the
        ' name still has a master part. Example: anchor A7 on a row whose master is Deliverable,
        ' with no row A7, gives Deliverable.xA7.
        If intAnchorIndex = -1 Then intAnchorIndex = intIndex
        strShapeName = GetShapeSourceName(mstrProcessElementsData(intAnchorIndex, mintShapeMasterColumn), strAnchor)

        Dim objProperty As [Property]

        ' Both axes name the same anchor here; ProcessRelativePositionalOverrides can later
        ' replace either axis independently.
        objProperty = objElement.Properties("XAnchor")
        objProperty.Value = strShapeName
        objProperty.Visible = False

        objProperty = objElement.Properties("YAnchor")
        objProperty.Value = strShapeName
        objProperty.Visible = False

        ' Now to get the relative offsets
        objProperty = objElement.Properties("XRelative")
        objProperty.Value = GetRelativePositionalFormula(strShapeName, strRelativePosition, enumAxis.trX)
        objProperty.Visible = False

        objProperty = objElement.Properties("YRelative")
        objProperty.Value = GetRelativePositionalFormula(strShapeName, strRelativePosition, enumAxis.trY)
        objProperty.Visible = False

      End If
    End If
  End Sub

  ''' <summary>
  ''' Applies the Relative Positional Overrides sheet after every element exists. Each row can
  ''' anchor the vertical and horizontal positions of one element to different shapes with a literal
  ''' offset each, replacing the YAnchor, XAnchor and relative values written from the Process
  ''' Elements sheet. Rows whose reference or anchor is not a Process Elements reference are
  ''' skipped.
  ''' </summary>
  Private Sub ProcessRelativePositionalOverrides()
    Dim strReference As String

    'Initialise fallback values that are used when their corresponding columns are missing from the spreadsheet
    Dim strVerticalAnchor As String = Nothing
    ' These fallbacks apply only while a column is absent; when a column exists every row
    ' overwrites the value, giving Nothing for an empty cell.
    Dim strVerticalOffset As String = "0"
    Dim strHorizontalAnchor As String = Nothing
    Dim strHorizontalOffset As String = "0"

    ' The constructor guarantees mintRPOSourceReferenceColumn whenever this sheet has rows; with
    ' no rows the loop runs zero times.
    For i = mstrRelativePositionalOverridesData.GetLowerBound(0) To mstrRelativePositionalOverridesData.GetUpperBound(0)
      strReference = mstrRelativePositionalOverridesData(i, mintRPOSourceReferenceColumn)

      If mintVerticalAnchorColumn > -1 Then
        strVerticalAnchor = mstrRelativePositionalOverridesData(i, mintVerticalAnchorColumn)
      End If
      If mintVerticalOffsetColumn > -1 Then
        strVerticalOffset = mstrRelativePositionalOverridesData(i, mintVerticalOffsetColumn)
      End If
      If mintHorizontalAnchorColumn > -1 Then
        strHorizontalAnchor = mstrRelativePositionalOverridesData(i, mintHorizontalAnchorColumn)
      End If
      If mintHorizontalOffsetColumn > -1 Then
        strHorizontalOffset = mstrRelativePositionalOverridesData(i, mintHorizontalOffsetColumn)
      End If

      Dim intIndex As Integer
      intIndex = GetIndexByValue(mstrProcessElementsData, strReference, mintReferenceColumn)

      If intIndex > -1 Then 'element must exist
        Dim objElement As ElementBase = ReferenceElementBase(strReference)
        If Not objElement Is Nothing Then 'existing type, element must have been created

          'now check for cell values to work with
          If strVerticalAnchor IsNot Nothing AndAlso GetIndexByValue(mstrProcessElementsData, strVerticalAnchor.Trim(), mintReferenceColumn) > -1 Then
            strVerticalAnchor = strVerticalAnchor.Trim()
            Dim intVAnchorIndex As Integer = GetIndexByValue(mstrProcessElementsData, strVerticalAnchor, mintReferenceColumn)
            Dim strVAnchorShapeName As String = GetShapeSourceName(mstrProcessElementsData(intVAnchorIndex, mintShapeMasterColumn), strVerticalAnchor)

            Dim objProperty As [Property]
            objProperty = objElement.Properties("YAnchor")
            objProperty.Value = strVAnchorShapeName
            objProperty.Visible = False

            objProperty = objElement.Properties("YRelative")
            objProperty.Value = strVerticalOffset
            objProperty.Visible = False
          End If

          ' The horizontal anchor is handled independently of the vertical one, so a row may
          ' override just one axis.
          If strHorizontalAnchor IsNot Nothing AndAlso GetIndexByValue(mstrProcessElementsData, strHorizontalAnchor.Trim(), mintReferenceColumn) > -1 Then
            strHorizontalAnchor = strHorizontalAnchor.Trim()
            Dim intHAnchorIndex As Integer = GetIndexByValue(mstrProcessElementsData, strHorizontalAnchor, mintReferenceColumn)
            Dim strHAnchorShapeName As String = GetShapeSourceName(mstrProcessElementsData(intHAnchorIndex, mintShapeMasterColumn), strHorizontalAnchor)

            Dim objProperty As [Property]
            objProperty = objElement.Properties("XAnchor")
            objProperty.Value = strHAnchorShapeName
            objProperty.Visible = False

            objProperty = objElement.Properties("XRelative")
            objProperty.Value = strHorizontalOffset
            objProperty.Visible = False
          End If

        End If
      End If

    Next
  End Sub

#End Region

#Region " PageX AND PageY Position Overrides "


  ''' <summary>
  ''' Process PageX and PageY Positional Overrides. This is VERY simple - we ignore the possibility
  ''' that only one of the two might be necessary, and just create positional override settings
  ''' INCOMPLETE DEFENSIVE CODE - should allow more work
  ''' </summary>
  ''' <param name="intIndex">Current row number in data</param>
  ''' <param name="objElement">Current element in map which we need to process</param>
  ''' <remarks></remarks>
  Private Sub ProcessPageXYPositionalOverrides(ByVal intIndex As Integer, ByVal objElement As ElementBase)
    ' Copies raw PageX and PageY text into hidden XAbsoluteOnce and YAbsoluteOnce properties, one
    ' axis at a time; a Nothing cell leaves that axis alone. ProcessHeightWidthXY has already
    ' written the same values to PageX and PageY during the first pass.
    Dim strPageX As String = Nothing
    Dim strPageY As String = Nothing

    If mintPageXColumn > -1 Then
      strPageX = mstrProcessElementsData(intIndex, mintPageXColumn)
    End If
    If mintPageYColumn > -1 Then
      strPageY = mstrProcessElementsData(intIndex, mintPageYColumn)
    End If

    If strPageX IsNot Nothing Then
      Dim objTemp As [Property] = objElement.Properties("XAbsoluteOnce")

      objTemp.Value = strPageX
      objTemp.Visible = False
    End If

    If strPageY IsNot Nothing Then
      Dim objTemp As [Property] = objElement.Properties("YAbsoluteOnce")

      objTemp.Value = strPageY
      objTemp.Visible = False
    End If

  End Sub
#End Region

#Region " Swimlane Attributes "
  ''' <summary>
  ''' Applies each Swimlane Attributes row to the Flexilane with the same reference. Blank cells get
  ''' defaults of label height 5, layout Vertical, 4 visible lanes and lane sizes 0, while text,
  ''' sized-to-page, height and width stay Nothing. Any failure in the assignments, including a
  ''' reference that is not a Flexilane, is reported once for that row and the loop continues.
  ''' </summary>
  Private Sub ProcessSwimlaneAttributes()
    Dim strReference As String

    Dim strSLaneLabelHeight As String
    Dim strSLaneLayout As String
    Dim strSLaneApplyLaneColour As String
    Dim strSLaneVisibleLanesCount As String
    Dim strSLaneLane1Height As String
    Dim strSLaneLane1Text As String
    Dim strSLaneLane2Height As String
    Dim strSLaneLane2Text As String
    Dim strSLaneLane3Height As String
    Dim strSLaneLane3Text As String
    Dim strSLaneLane4Height As String
    Dim strSLaneLane4Text As String
    Dim strSLaneLane5Height As String
    Dim strSLaneLane5Text As String
    Dim strSLaneLane6Height As String
    Dim strSLaneLane6Text As String
    Dim strSLaneLane7Height As String
    Dim strSLaneLane7Text As String
    Dim strSLaneLane8Height As String
    Dim strSLaneLane8Text As String
    Dim strSLaneLane9Height As String
    Dim strSLaneLane9Text As String
    Dim strSLaneSizedToPage As String
    Dim strSLaneHeight As String
    Dim strSLaneWidth As String

    ' Every value is reset per row, so nothing carries over from the previous swimlane.
    For i = mstrSwimlaneAttributesData.GetLowerBound(0) To mstrSwimlaneAttributesData.GetUpperBound(0)
      'Initialise fallback values that are used when their corresponding columns are missing from the spreadsheet
      strReference = mstrSwimlaneAttributesData(i, mintSLaneReferenceColumn)
      strSLaneLabelHeight = Nothing
      strSLaneLayout = Nothing
      strSLaneApplyLaneColour = Nothing
      strSLaneVisibleLanesCount = Nothing
      strSLaneLane1Height = Nothing
      strSLaneLane1Text = Nothing
      strSLaneLane2Height = Nothing
      strSLaneLane2Text = Nothing
      strSLaneLane3Height = Nothing
      strSLaneLane3Text = Nothing
      strSLaneLane4Height = Nothing
      strSLaneLane4Text = Nothing
      strSLaneLane5Height = Nothing
      strSLaneLane5Text = Nothing
      strSLaneLane6Height = Nothing
      strSLaneLane6Text = Nothing
      strSLaneLane7Height = Nothing
      strSLaneLane7Text = Nothing
      strSLaneLane8Height = Nothing
      strSLaneLane8Text = Nothing
      strSLaneLane9Height = Nothing
      strSLaneLane9Text = Nothing
      strSLaneSizedToPage = Nothing
      strSLaneHeight = Nothing
      strSLaneWidth = Nothing

      'Pull attributes from spreadsheet data
      If mintSLaneLabelHeightColumn > -1 Then
        strSLaneLabelHeight = mstrSwimlaneAttributesData(i, mintSLaneLabelHeightColumn)
      End If

      ' Both a missing column and an empty cell fall back to the default.
      If strSLaneLabelHeight Is Nothing OrElse strSLaneLabelHeight = "" Then
        strSLaneLabelHeight = "5"
      End If

      If mintSLaneLayoutColumn > -1 Then
        strSLaneLayout = mstrSwimlaneAttributesData(i, mintSLaneLayoutColumn)
      End If

      If strSLaneLayout Is Nothing OrElse strSLaneLayout = "" Then
        strSLaneLayout = "Vertical"
      End If

      If mintSLaneApplyLaneColourColumn > -1 Then
        strSLaneApplyLaneColour = mstrSwimlaneAttributesData(i, mintSLaneApplyLaneColourColumn)
      End If
      If mintSLaneVisibleLanesColumn > -1 Then
        strSLaneVisibleLanesCount = mstrSwimlaneAttributesData(i, mintSLaneVisibleLanesColumn)
      End If
      If strSLaneVisibleLanesCount Is Nothing OrElse strSLaneVisibleLanesCount = "" Then
        strSLaneVisibleLanesCount = "4"
      End If
      If mintSLaneLane1HeightColumn > -1 Then
        strSLaneLane1Height = mstrSwimlaneAttributesData(i, mintSLaneLane1HeightColumn)
      End If
      If strSLaneLane1Height Is Nothing OrElse strSLaneLane1Height = "" Then
        strSLaneLane1Height = "0"
      End If
      If mintSLaneLane1TextColumn > -1 Then
        strSLaneLane1Text = mstrSwimlaneAttributesData(i, mintSLaneLane1TextColumn)
      End If

      If mintSLaneLane2HeightColumn > -1 Then
        strSLaneLane2Height = mstrSwimlaneAttributesData(i, mintSLaneLane2HeightColumn)
      End If
      If strSLaneLane2Height Is Nothing OrElse strSLaneLane2Height = "" Then
        strSLaneLane2Height = "0"
      End If
      If mintSLaneLane2TextColumn > -1 Then
        strSLaneLane2Text = mstrSwimlaneAttributesData(i, mintSLaneLane2TextColumn)
      End If

      If mintSLaneLane3HeightColumn > -1 Then
        strSLaneLane3Height = mstrSwimlaneAttributesData(i, mintSLaneLane3HeightColumn)
      End If
      If strSLaneLane3Height Is Nothing OrElse strSLaneLane3Height = "" Then
        strSLaneLane3Height = "0"
      End If
      If mintSLaneLane3TextColumn > -1 Then
        strSLaneLane3Text = mstrSwimlaneAttributesData(i, mintSLaneLane3TextColumn)
      End If

      If mintSLaneLane4HeightColumn > -1 Then
        strSLaneLane4Height = mstrSwimlaneAttributesData(i, mintSLaneLane4HeightColumn)
      End If
      If strSLaneLane4Height Is Nothing OrElse strSLaneLane4Height = "" Then
        strSLaneLane4Height = "0"
      End If
      If mintSLaneLane4TextColumn > -1 Then
        strSLaneLane4Text = mstrSwimlaneAttributesData(i, mintSLaneLane4TextColumn)
      End If

      If mintSLaneLane5HeightColumn > -1 Then
        strSLaneLane5Height = mstrSwimlaneAttributesData(i, mintSLaneLane5HeightColumn)
      End If
      If strSLaneLane5Height Is Nothing OrElse strSLaneLane5Height = "" Then
        strSLaneLane5Height = "0"
      End If
      If mintSLaneLane5TextColumn > -1 Then
        strSLaneLane5Text = mstrSwimlaneAttributesData(i, mintSLaneLane5TextColumn)
      End If

      If mintSLaneLane6HeightColumn > -1 Then
        strSLaneLane6Height = mstrSwimlaneAttributesData(i, mintSLaneLane6HeightColumn)
      End If
      If strSLaneLane6Height Is Nothing OrElse strSLaneLane6Height = "" Then
        strSLaneLane6Height = "0"
      End If
      If mintSLaneLane6TextColumn > -1 Then
        strSLaneLane6Text = mstrSwimlaneAttributesData(i, mintSLaneLane6TextColumn)
      End If

      If mintSLaneLane7HeightColumn > -1 Then
        strSLaneLane7Height = mstrSwimlaneAttributesData(i, mintSLaneLane7HeightColumn)
      End If
      If strSLaneLane7Height Is Nothing OrElse strSLaneLane7Height = "" Then
        strSLaneLane7Height = "0"
      End If
      If mintSLaneLane7TextColumn > -1 Then
        strSLaneLane7Text = mstrSwimlaneAttributesData(i, mintSLaneLane7TextColumn)
      End If

      If mintSLaneLane8HeightColumn > -1 Then
        strSLaneLane8Height = mstrSwimlaneAttributesData(i, mintSLaneLane8HeightColumn)
      End If
      If strSLaneLane8Height Is Nothing OrElse strSLaneLane8Height = "" Then
        strSLaneLane8Height = "0"
      End If
      If mintSLaneLane8TextColumn > -1 Then
        strSLaneLane8Text = mstrSwimlaneAttributesData(i, mintSLaneLane8TextColumn)
      End If

      If mintSLaneLane9HeightColumn > -1 Then
        strSLaneLane9Height = mstrSwimlaneAttributesData(i, mintSLaneLane9HeightColumn)
      End If
      If strSLaneLane9Height Is Nothing OrElse strSLaneLane9Height = "" Then
        strSLaneLane9Height = "0"
      End If
      If mintSLaneLane9TextColumn > -1 Then
        strSLaneLane9Text = mstrSwimlaneAttributesData(i, mintSLaneLane9TextColumn)
      End If

      If mintSLaneSizedToPageColumn > -1 Then
        strSLaneSizedToPage = mstrSwimlaneAttributesData(i, mintSLaneSizedToPageColumn)
      End If
      If mintSLaneHeightColumn > -1 Then
        strSLaneHeight = mstrSwimlaneAttributesData(i, mintSLaneHeightColumn)
      End If
      If mintSLaneWidthColumn > -1 Then
        strSLaneWidth = mstrSwimlaneAttributesData(i, mintSLaneWidthColumn)
      End If

      Dim intRowIndex As Integer
      intRowIndex = GetIndexByValue(mstrProcessElementsData, strReference, mintReferenceColumn)

      ' The reference must also exist on the Process Elements sheet; unknown swimlane references
      ' are skipped silently.
      If intRowIndex > -1 Then
        Try
          ' A reference to any other element type fails this cast and lands in the catch below.
          Dim objFlexilane As Flexilane = CType(ReferenceElementBase(strReference), Flexilane)

          If objFlexilane IsNot Nothing Then
            With objFlexilane
              .LabelHeight = CShort(strSLaneLabelHeight)
              ' Any Layout other than exactly "Vertical" gives a horizontal swimlane, and Apply
              ' Lane Colour must be exactly "Yes" to turn colour on.
              .Layout = IIf(strSLaneLayout = "Vertical", Swimlane.trSwimlaneLayout.trVertical, Swimlane.trSwimlaneLayout.trHorizontal)
              .LaneColour = IIf(strSLaneApplyLaneColour = c_mstrYes, True, False)
              ' CShort throws on text that is not a number, and the catch turns that into a single
              ' warning for the row.
              .VisibleLanesCount = CShort(strSLaneVisibleLanesCount)
              .SizedToPage = CBool(strSLaneSizedToPage)
              .Height = strSLaneHeight
              .Width = strSLaneWidth
            End With

            ' Lanes are addressed 1 to 9, so a Flexilane with fewer lanes makes Item throw and the
            ' catch reports that maps may need upgrading.
            With objFlexilane.Lanes
              CType(.Item(1), Lane).Width = CType(strSLaneLane1Height, Short)
              CType(.Item(1), Lane).LaneText = strSLaneLane1Text
              CType(.Item(2), Lane).Width = CType(strSLaneLane2Height, Short)
              CType(.Item(2), Lane).LaneText = strSLaneLane2Text
              CType(.Item(3), Lane).Width = CType(strSLaneLane3Height, Short)
              CType(.Item(3), Lane).LaneText = strSLaneLane3Text
              CType(.Item(4), Lane).Width = CType(strSLaneLane4Height, Short)
              CType(.Item(4), Lane).LaneText = strSLaneLane4Text
              CType(.Item(5), Lane).Width = CType(strSLaneLane5Height, Short)
              CType(.Item(5), Lane).LaneText = strSLaneLane5Text
              CType(.Item(6), Lane).Width = CType(strSLaneLane6Height, Short)
              CType(.Item(6), Lane).LaneText = strSLaneLane6Text
              CType(.Item(7), Lane).Width = CType(strSLaneLane7Height, Short)
              CType(.Item(7), Lane).LaneText = strSLaneLane7Text
              CType(.Item(8), Lane).Width = CType(strSLaneLane8Height, Short)
              CType(.Item(8), Lane).LaneText = strSLaneLane8Text
              CType(.Item(9), Lane).Width = CType(strSLaneLane9Height, Short)
              CType(.Item(9), Lane).LaneText = strSLaneLane9Text
            End With
          End If

        Catch exSwimlaneVersioning As Exception
          gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Problem processing swimlane attributes. Maps may need upgrading", "")
        End Try

      End If
    Next
  End Sub
#End Region

#Region " Height, Width, X & Y "

  ''' <summary>
  ''' Copies optional Height, Width, PageX and PageY text straight onto the element during the first
  ''' pass; each value is applied only when its column exists and the cell is not Nothing, so an
  ''' empty cell keeps the template size or position.
  ''' </summary>
  Private Sub ProcessHeightWidthXY(ByVal intIndex As Integer, ByVal objElement As ElementBase)
    Dim strHeight As String = Nothing
    Dim strWidth As String = Nothing
    Dim strPageX As String = Nothing
    Dim strPageY As String = Nothing

    If mintHeightColumn > -1 Then
      strHeight = mstrProcessElementsData(intIndex, mintHeightColumn)
    End If
    If mintWidthColumn > -1 Then
      strWidth = mstrProcessElementsData(intIndex, mintWidthColumn)
    End If
    If mintPageXColumn > -1 Then
      strPageX = mstrProcessElementsData(intIndex, mintPageXColumn)
    End If
    If mintPageYColumn > -1 Then
      strPageY = mstrProcessElementsData(intIndex, mintPageYColumn)
    End If

    If strHeight IsNot Nothing Then
      objElement.Height = strHeight
    End If
    If strWidth IsNot Nothing Then
      objElement.Width = strWidth
    End If
    If strPageX IsNot Nothing Then
      objElement.PageX = strPageX
    End If
    If strPageY IsNot Nothing Then
      objElement.PageY = strPageY
    End If

  End Sub


#End Region

#Region " Hyperlinks "

  ''' <summary>
  ''' Adds one hyperlink per Hyperlinks row to the element with that reference and turns on its
  ''' shadow; several rows with the same reference add several hyperlinks to one element. Rows whose
  ''' reference is not a Process Elements reference, or resolves to no element, are skipped.
  ''' ProcessDrillDown later reads HyperlinkAddress and may reset the shadow.
  ''' </summary>
  Private Sub ProcessHyperlinks()
    Dim strReference As String

    Dim strHyperlinkAddress As String = Nothing
    Dim strSubAddress As String = Nothing
    Dim strDescription As String = Nothing

    ' Address, sub-address and description stay Nothing throughout when their columns are absent.
    For i = mstrHyperlinksData.GetLowerBound(0) To mstrHyperlinksData.GetUpperBound(0)
      strReference = mstrHyperlinksData(i, mintHLinkSourceReferenceColumn)

      If mintHyperlinkAddressColumn > -1 Then
        strHyperlinkAddress = mstrHyperlinksData(i, mintHyperlinkAddressColumn)
      End If
      If mintSubAddressColumn > -1 Then
        strSubAddress = mstrHyperlinksData(i, mintSubAddressColumn)
      End If
      If mintDescriptionColumn > -1 Then
        strDescription = mstrHyperlinksData(i, mintDescriptionColumn)
      End If

      Dim intIndex As Integer
      intIndex = GetIndexByValue(mstrProcessElementsData, strReference, mintReferenceColumn)

      If intIndex > -1 Then 'element MUST exist
        Dim objElement As ElementBase = ReferenceElementBase(strReference)
        If Not objElement Is Nothing Then 'existing type, element must have been created
          objElement.Hyperlinks.Add(strHyperlinkAddress, strSubAddress, strDescription, False, False, "")
          objElement.Shadow = True
        End If
      End If
    Next
  End Sub
#End Region

#Region " Connectors "

  ''' <summary>
  ''' Creates or updates one Relationship per Connectors row whose source and target are both
  ''' Process Elements references with a pair of types IsValidConnection accepts. The relationship
  ''' is stored on the source element's page. Missing edges default to right on the source and left
  ''' on the target; a missing pinpoint means point 1 of 1, and a given pinpoint on a side with no
  ''' declared count assumes 10 points.
  ''' </summary>
  Private Sub ProcessConnectors()
    Dim strSourceUniqueID As String
    Dim strTargetUniqueID As String

    Dim strShapeMaster As String = Nothing
    Dim strText As String = Nothing
    Dim strSourceEdge As String = Nothing
    Dim strTargetEdge As String = Nothing
    Dim strPinpointSource As String = Nothing
    Dim strPinpointTarget As String = Nothing

    For i = mstrConnectorsData.GetLowerBound(0) To mstrConnectorsData.GetUpperBound(0)
      ' The constructor guarantees both reference columns whenever this sheet has rows.
      strSourceUniqueID = mstrConnectorsData(i, mintConXSourceReferenceColumn)
      strTargetUniqueID = mstrConnectorsData(i, mintConXTargetReferenceColumn)

      If mintConXShapeMasterColumn > -1 Then
        strShapeMaster = mstrConnectorsData(i, mintConXShapeMasterColumn)
      End If
      If mintConXTextColumn > -1 Then
        strText = mstrConnectorsData(i, mintConXTextColumn)
      End If
      If mintConXSourceEdgeColumn > -1 Then
        strSourceEdge = mstrConnectorsData(i, mintConXSourceEdgeColumn)
      End If
      If mintConXTargetEdgeColumn > -1 Then
        strTargetEdge = mstrConnectorsData(i, mintConXTargetEdgeColumn)
      End If
      If mintConXPinPointSourceColumn > -1 Then
        strPinpointSource = mstrConnectorsData(i, mintConXPinPointSourceColumn)
      End If
      If mintConXPinPointTargetColumn > -1 Then
        strPinpointTarget = mstrConnectorsData(i, mintConXPinPointTargetColumn)
      End If

      Dim intSourceElemIndex As Integer
      Dim intTargetElemIndex As Integer

      ' Both ends are resolved through the Process Elements sheet to get their masters, so
      ' connectors can only join shapes defined there.
      intSourceElemIndex = GetIndexByValue(mstrProcessElementsData, strSourceUniqueID, mintReferenceColumn)
      If intSourceElemIndex > -1 Then ' source element exists

        Dim enumSourceShapeType As ProcessNavigatorConstants.ShapeType = _
          DeduceShapeTypeFromMasterDescription(mstrProcessElementsData(intSourceElemIndex, mintShapeMasterColumn))

        intTargetElemIndex = GetIndexByValue(mstrProcessElementsData, strTargetUniqueID, mintReferenceColumn)
        If intTargetElemIndex > -1 Then

          ' This is probably overkill.
          Dim enumTargetShapeType As ProcessNavigatorConstants.ShapeType = _
            DeduceShapeTypeFromMasterDescription(mstrProcessElementsData(intTargetElemIndex, mintShapeMasterColumn))

          ' Rejected pairs, such as deliverable to deliverable, are dropped without a message.
          If IsValidConnection(enumSourceShapeType, enumTargetShapeType) Then
            Dim objSourceElement As ElementBase
            objSourceElement = ReferenceElementBase(strSourceUniqueID)
            Dim objConnection As Relationship

            ' A second row for the same source and target updates that relationship rather than
            ' adding another.
            objConnection = objSourceElement.MapPage.Relationships.GetItemBySourceTarget(strSourceUniqueID, strTargetUniqueID)

            If objConnection Is Nothing Then
              ' New relationships get a generated unique ID, not one from the sheet.
              objConnection = objSourceElement.MapPage.CreateAndAddShallowRelationship(VisioSupport.GenerateNewUniqueID)
            End If

            With objConnection
              If strText IsNot Nothing Then
                .Name = strText
              End If
              If strShapeMaster IsNot Nothing Then
                .Style = strShapeMaster
              End If
            End With

            'Notes on this proposed addition:
            ' - When trying to calculate the GetShapeSourceName, The routine needs the
            '   ShapeMaster, not the UniqueID.

            With objConnection.SourceConnectedElement
              If strSourceUniqueID IsNot Nothing Then
                .ElementID = strSourceUniqueID
              End If
              ' Placeholder ends are recorded with the UnknownShapePlaceholder type text, because
              ' trNoShapeType has no text of its own in GetShapeStringFromType.
              If enumSourceShapeType = ProcessNavigatorConstants.ShapeType.trNoShapeType Then
                .ShapeType = GetShapeStringFromType(ProcessNavigatorConstants.ShapeType.trUnknownShapePlaceholder)
              Else
                .ShapeType = GetShapeStringFromType(enumSourceShapeType)
              End If
              If strSourceEdge Is Nothing Then
                .Side = ProcessNavigatorConstants.ShapeSides.ssRight
              Else
                ' Unrecognised edge text yields ssUnknown, which also makes the pin-point count
                ' lookup below return 0.
                .Side = GetShapeSide(strSourceEdge)
              End If

              Dim intPinPoints As Integer
              intPinPoints = GetConnectionPointsOnSide(intSourceElemIndex, .Side)

              ' Worked example: Pinpoint Source 3 on a side with 5 declared points gives PinPoint
              ' 3 of 5; Pinpoint Source 3 with no declared count gives 3 of 10; no pinpoint and no
              ' count gives 1 of 1.
              If strPinpointSource Is Nothing Then
                .PinPoint = 1
                If intPinPoints = 0 Then
                  intPinPoints = 1
                End If
              Else
                .PinPoint = CInt(strPinpointSource)
                If intPinPoints = 0 Then
                  intPinPoints = 10
                End If
              End If

              .NumberOfPinPoints = intPinPoints
            End With

            With objConnection.TargetConnectedElement
              If strTargetUniqueID IsNot Nothing Then
                .ElementID = strTargetUniqueID
              End If
              If enumTargetShapeType = ProcessNavigatorConstants.ShapeType.trNoShapeType Then
                .ShapeType = GetShapeStringFromType(ProcessNavigatorConstants.ShapeType.trUnknownShapePlaceholder)
              Else
                .ShapeType = GetShapeStringFromType(enumTargetShapeType)
              End If

              ' The target side mirrors the source: left by default, otherwise the parsed edge.
              If strTargetEdge Is Nothing Then
                .Side = ProcessNavigatorConstants.ShapeSides.ssLeft
              Else
                .Side = GetShapeSide(strTargetEdge)
              End If

              Dim intPinPoints As Integer
              intPinPoints = GetConnectionPointsOnSide(intTargetElemIndex, .Side)

              If strPinpointTarget Is Nothing Then
                .PinPoint = 1
                If intPinPoints = 0 Then
                  intPinPoints = 1
                End If
              Else
                .PinPoint = CInt(strPinpointTarget)
                If intPinPoints = 0 Then
                  intPinPoints = 10
                End If
              End If

              .NumberOfPinPoints = intPinPoints
            End With
          End If
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Converts a shape type to the type text stored on connected-element records; types not listed,
  ''' including trNoShapeType, return the default text in strRtnValue, which is why
  ''' ProcessConnectors maps trNoShapeType to trUnknownShapePlaceholder first.
  ''' </summary>
  Private Function GetShapeStringFromType(ByVal enumShapeType As ProcessNavigatorConstants.ShapeType) As String
    Dim strRtnValue As String = "Not a known Renvarex shape."

    Select Case enumShapeType
      Case ProcessNavigatorConstants.ShapeType.trActivity
        strRtnValue = "Activity"
      Case ProcessNavigatorConstants.ShapeType.trDeliverable
        strRtnValue = "Deliverable"
      Case ProcessNavigatorConstants.ShapeType.trFeedbackEmail
        strRtnValue = "FeedbackEmail"
      Case ProcessNavigatorConstants.ShapeType.trFlexilane
        strRtnValue = "Flexilane"
      Case ProcessNavigatorConstants.ShapeType.trHyperlinkCircle
        strRtnValue = "HyperlinkCircle"
      Case ProcessNavigatorConstants.ShapeType.trLane
        strRtnValue = "Lane"
      Case ProcessNavigatorConstants.ShapeType.trLinksPage
        strRtnValue = "LinksPageBorder"
      Case ProcessNavigatorConstants.ShapeType.trNode
        strRtnValue = "Node"
      Case ProcessNavigatorConstants.ShapeType.trNonRenvarexShape
        strRtnValue = "Not a known Renvarex shape."
      Case ProcessNavigatorConstants.ShapeType.trOffPageConnector
        strRtnValue = "OffPageConnector2"
      Case ProcessNavigatorConstants.ShapeType.trRelationship
        strRtnValue = "Connector"
      Case ProcessNavigatorConstants.ShapeType.trSwimlane
        strRtnValue = "Swimlane"
      Case ProcessNavigatorConstants.ShapeType.trUnknownShapePlaceholder
        strRtnValue = "UnknownShapePlaceholder"
      Case ProcessNavigatorConstants.ShapeType.trE2EP
        strRtnValue = "E2EP"
    End Select

    Return strRtnValue
  End Function

  ''' <summary>
  ''' Allowed pairs, first type then second: placeholder with placeholder, activity or deliverable;
  ''' activity with placeholder, activity or deliverable; deliverable with placeholder or activity.
  ''' Deliverable to deliverable and any pair involving another type are rejected. ProcessConnectors
  ''' passes (source, target); ProcessPredecessors passes (row element, predecessor).
  ''' </summary>
  Private Function IsValidConnection(ByVal enumShapeType1 As ProcessNavigatorConstants.ShapeType, _
          ByVal enumShapeType2 As ProcessNavigatorConstants.ShapeType) As Boolean
    Dim blnRtnVal As Boolean = False

    If enumShapeType1 = ProcessNavigatorConstants.ShapeType.trNoShapeType Then
      If enumShapeType2 = ProcessNavigatorConstants.ShapeType.trNoShapeType Then
        blnRtnVal = True
      Else
        If enumShapeType2 = ProcessNavigatorConstants.ShapeType.trActivity OrElse _
           enumShapeType2 = ProcessNavigatorConstants.ShapeType.trDeliverable Then
          blnRtnVal = True
        End If
      End If
    Else
      Select Case enumShapeType1
        Case ProcessNavigatorConstants.ShapeType.trActivity
          If enumShapeType2 = ProcessNavigatorConstants.ShapeType.trNoShapeType Then
            blnRtnVal = True
          Else
            If enumShapeType2 = ProcessNavigatorConstants.ShapeType.trActivity OrElse _
               enumShapeType2 = ProcessNavigatorConstants.ShapeType.trDeliverable Then
              blnRtnVal = True
            End If
          End If
        Case ProcessNavigatorConstants.ShapeType.trDeliverable
          If enumShapeType2 = ProcessNavigatorConstants.ShapeType.trNoShapeType Then
            blnRtnVal = True
          Else
            If enumShapeType2 = ProcessNavigatorConstants.ShapeType.trActivity Then
              blnRtnVal = True
            End If
          End If
      End Select
    End If
    Return blnRtnVal
  End Function

  ''' <summary>
  ''' Parses an edge name ignoring case, returning ssUnknown for anything else; callers only pass
  ''' non-Nothing text, since ToUpper on Nothing throws.
  ''' </summary>
  Private Function GetShapeSide(ByVal strSide As String) As ProcessNavigatorConstants.ShapeSides
    Dim enumRtnValue As ProcessNavigatorConstants.ShapeSides = ProcessNavigatorConstants.ShapeSides.ssUnknown

    Select Case strSide.ToUpper
      Case "TOP"
        enumRtnValue = ProcessNavigatorConstants.ShapeSides.sstop
      Case "BOTTOM"
        enumRtnValue = ProcessNavigatorConstants.ShapeSides.ssBottom
      Case "LEFT"
        enumRtnValue = ProcessNavigatorConstants.ShapeSides.ssLeft
      Case "RIGHT"
        enumRtnValue = ProcessNavigatorConstants.ShapeSides.ssRight
    End Select

    Return enumRtnValue

  End Function

  ''' <summary>
  ''' Searches from the table's first row.
  ''' </summary>
  Private Function GetIndexByValue(ByVal strData As Array, ByVal strValue As String, ByVal intColumn As Integer) As Integer
    Return GetIndexByValue(strData, strValue, intColumn, strData.GetLowerBound(0))
  End Function

  ''' <summary>
  ''' Linear search down one column for an exact match that ignores case, starting at intStartRow
  ''' and returning the first matching row or -1. Empty cells are Nothing, so ToString throws and
  ''' the empty Catch skips them; a Nothing search value throws on every row and therefore yields
  ''' -1.
  ''' </summary>
  Private Function GetIndexByValue(ByVal strData As Array, ByVal strValue As String, ByVal intColumn As Integer, ByVal intStartRow As Integer) As Integer
    Dim intRtnValue As Integer = -1
    Dim intRow As Integer = intStartRow
    Dim blnFound As Boolean = False

    ' A start row beyond the last row ends the loop at once and returns -1.
    Do Until intRow > strData.GetUpperBound(0) OrElse blnFound
      Try
        If strData(intRow, intColumn).ToString.ToUpper = strValue.ToUpper Then
          blnFound = True
        End If
      Catch ex As Exception

      End Try
      If Not blnFound Then intRow = intRow + 1
    Loop

    If blnFound Then intRtnValue = intRow

    Return intRtnValue
  End Function

  ''' <summary>
  ''' Builds the shape name used in anchor properties and formulas; for example master Activity and
  ''' reference 12 give Activity.x12.
  ''' </summary>
  Private Function GetShapeSourceName(ByVal strShapeMasterName As String, ByVal strShapeID As String) As String
    Return strShapeMasterName + ".x" + strShapeID
  End Function

#End Region

#Region " Drilldowns "

  ''' <summary>
  ''' Acts only on rows whose DrillDown cell is Yes in any case and whose master is exactly
  ''' "Activity". An existing hyperlink decides the behaviour; without one, the drill-down targets
  ''' the Node whose Text equals this activity's Text, pointing the activity at the node's page and
  ''' the node's back button at the activity's page.
  ''' </summary>
  Private Sub ProcessDrillDown(ByVal intIndex As Integer, ByVal objElement As ElementBase)
    Dim strDrillDown As String = Nothing

    If mintDrillDownColumn > -1 Then
      strDrillDown = mstrProcessElementsData(intIndex, mintDrillDownColumn)
    End If

    If strDrillDown IsNot Nothing Then

      If strDrillDown.ToUpper = c_mstrYes.ToUpper Then
        ' The drill down should now be created.
        Dim strShapeMaster As String = mstrProcessElementsData(intIndex, mintShapeMasterColumn)

        ' This function now deals out the drilldowns inhereted at the mappage level, with the exception of Activities.
        If strShapeMaster = "Activity" Then

          ' This uses the hyperlink against the object to drive the target destination. Locations are:
          ' Process Phase - first page of target map
          ' Corporate Process - first page of target map
          ' Context Process - with target process
          ' Subprocess Activity - first page of target map.
          ' In this last case, the drill down may well be to a standard template. It may also be a handover between level 2 and level 3
          ' maps, and where this is the case, the level 3 map will be rotated.
          Dim strHyperlink As String
          strHyperlink = objElement.HyperlinkAddress

          ' The hyperlink comes from the Hyperlinks sheet, already applied by ProcessHyperlinks.
          If strHyperlink <> "" Then
            ' Establish the type from the hyperlink
            Dim blnIsVisioFile As Boolean = False
            ' When GetExtension gives XML, the link is renamed to the vdx extension and treated as
            ' a Visio file; any extension other than the four listed gives a plain hyperlink
            ' drill-down with shadow.
            Select Case GetExtension(strHyperlink).ToUpper
              Case "XML"
                strHyperlink = System.IO.Path.ChangeExtension(strHyperlink, "vdx")
                blnIsVisioFile = True
              Case "VDX", "VSDX", "VSDM"
                blnIsVisioFile = True
            End Select
            ' External drill-downs carry the target file and show no shadow.
            If blnIsVisioFile Then
              ' We set up the external hyperlink.
              objElement.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownExternal, strHyperlink)
              objElement.Shadow = False
            Else
              objElement.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink)
              objElement.Shadow = True
            End If

          Else

            ' Find the location of the drilldown.
            ' The only thing that can drilldown is now a 'Node'.

            Dim intNodeIndex As Integer
            Dim strNodeID As String
            Dim objTargetMap As Map
            Dim objNode As Node

            ' Find the Node
            intNodeIndex = FindDrillDownNode(mstrProcessElementsData(intIndex, mintTextColumn))
            ' Text matching ignores case and the first Node with that text wins; with no such Node
            ' the activity gets the default behaviour without a shadow.
            If intNodeIndex > -1 Then
              ' The target was located. We now need to find their map.
              ' Check against Target Column
              strNodeID = mstrProcessElementsData(intNodeIndex, mintReferenceColumn)
              ' The node's map comes from mcolElementMaps, so the target node may sit in a
              ' different map file from the activity.
              objTargetMap = GetElementMap(strNodeID)
              ' Find out which is the targetMap.

              objNode = objTargetMap.Nodes(strNodeID)

              ' Everything is a relative hyperlink now, so no issues with the
              ' child drill-down.
              objElement.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownDefault)
              ' Default - drill down to first page

              objElement.HyperlinkSubAddress = objNode.MapPage.Name

              ' Drill down back to original page.
              objNode.BackButtonHyperlinkAddress = ""
              ' The back button gets only a sub-address, the activity's page name, with an empty
              ' address.
              objNode.BackButtonHyperlinkSubAddress = objElement.MapPage.Name

              objElement.Shadow = True

            Else
              ' No Drill down found. Everything is a relative hyperlink now, so no shadows.
              objElement.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownDefault)
              objElement.Shadow = False

            End If
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Scans the Text column for rows equal to strActivityName (ignoring case), resuming one row
  ''' after each hit until a hit has master exactly "Node"; returns that row or -1. Example: if rows
  ''' 3 and 8 share the text and only row 8 is a Node, the first search finds 3 and the next,
  ''' starting at 4, finds 8. Starting from -1 makes the first search begin at row 0.
  ''' </summary>
  Private Function FindDrillDownNode(ByVal strActivityName As String) As Integer
    ' Find the correct map from the descriptor string
    ' This is very basic approach as a map can only contain one drilldown from a given activity

    Dim blnFound As Boolean = False
    Dim intValue As Integer = -1

    Do
      intValue = GetIndexByValue(mstrProcessElementsData, strActivityName, mintTextColumn, intValue + 1)
      If intValue > -1 Then
        Dim strShapeMaster As String
        strShapeMaster = mstrProcessElementsData(intValue, mintShapeMasterColumn)

        If strShapeMaster = "Node" Then
          blnFound = True
        End If
      End If
    Loop Until intValue = -1 OrElse blnFound

    Return intValue

  End Function


#End Region

#Region " Predecessors "

  ''' <summary>
  ''' Links the row's element to each reference in its comma-separated Predecessors cell. Entries
  ''' are trimmed; entries not found as references, or whose pair IsValidConnection rejects, are
  ''' skipped silently. enumPredecessorType holds the type of the row's own element, the successor,
  ''' while enumElementType holds the type of each predecessor.
  ''' </summary>
  Private Sub ProcessPredecessors(ByVal intIndex As Integer, ByVal objElement As ElementBase)
    ' objElement is the SUCCESSOR. Therefore, in e2e processes etc., it is the actions which
    ' follow on.
    Dim strPredecessors As String = Nothing

    If mintPredecessorsColumn > -1 Then
      strPredecessors = mstrProcessElementsData(intIndex, mintPredecessorsColumn)
    End If

    If strPredecessors IsNot Nothing Then
      Dim strUniqueID As String
      strUniqueID = mstrProcessElementsData(intIndex, mintReferenceColumn)

      Dim enumPredecessorType As ProcessNavigatorConstants.ShapeType
      enumPredecessorType = DeduceShapeTypeFromMasterDescription(mstrProcessElementsData(intIndex, mintShapeMasterColumn))
      Dim strPredecessorList() As String
      ' Example: " A1, A2 ,A3" splits into three entries that trim to A1, A2 and A3; an empty
      ' entry left by a trailing comma matches no reference, since Validation forbids blank
      ' references.
      strPredecessorList = strPredecessors.Split(","c)

      For Each strPredecessorRef As String In strPredecessorList
        strPredecessorRef = strPredecessorRef.Trim

        'Find Predecessor in data table
        Dim intValue As Integer
        intValue = GetIndexByValue(mstrProcessElementsData, strPredecessorRef, mintReferenceColumn)

        If intValue > -1 Then
          'establish the type of the predecessor
          Dim enumElementType As ProcessNavigatorConstants.ShapeType
          enumElementType = DeduceShapeTypeFromMasterDescription(mstrProcessElementsData(intValue, mintShapeMasterColumn))
          'Find out if a valid connection between the predecessor and the element is possible

          If IsValidConnection(enumPredecessorType, enumElementType) Then
            'set up the objects for the predecessor and get the connection point type

            'Connection allowed
            Dim objMap As Map = GetElementMap(strPredecessorRef)
            Dim objPredecessorObject As VariableConnectionPointsElementBase

            ' IsValidConnection only passes predecessors that are placeholders, activities or
            ' deliverables, so one of these cases always assigns objPredecessorObject.
            Select Case enumElementType
              Case ProcessNavigatorConstants.ShapeType.trNoShapeType
                objPredecessorObject = CType(objMap.UnknownShapePlaceholders(strPredecessorRef), VariableConnectionPointsElementBase)

              Case ProcessNavigatorConstants.ShapeType.trActivity
                objPredecessorObject = CType(objMap.Activities(strPredecessorRef), VariableConnectionPointsElementBase)

              Case ProcessNavigatorConstants.ShapeType.trDeliverable
                objPredecessorObject = CType(objMap.Deliverables(strPredecessorRef), VariableConnectionPointsElementBase)

            End Select

            'set up the connection in the appropriate objects
            If enumPredecessorType = ProcessNavigatorConstants.ShapeType.trNoShapeType Then
              ' Placeholders keep explicit input and output lists with sides: the successor lists
              ' the predecessor on its left, and the predecessor lists the successor on its right.
              CType(objElement, UnknownShapePlaceholder).AddInputElement(objPredecessorObject, ProcessNavigatorConstants.ShapeSides.ssLeft)
            End If
            If enumElementType = ProcessNavigatorConstants.ShapeType.trNoShapeType Then
              CType(objPredecessorObject, UnknownShapePlaceholder).AddOutputElement(CType(objElement, VariableConnectionPointsElementBase), ProcessNavigatorConstants.ShapeSides.ssRight)
            End If

            ' Typed pairs record both directions: activity after activity is an input and output
            ' pair; an activity after a deliverable takes it as an IDEF input and becomes its
            ' customer; a deliverable after an activity records the activity as supplier and
            ' itself as that activity's output.
            Select Case enumPredecessorType
              Case ProcessNavigatorConstants.ShapeType.trActivity
                Select Case enumElementType
                  Case ProcessNavigatorConstants.ShapeType.trActivity
                    'Input & Output
                    CType(objElement, Activity).AddInputActivity(strPredecessorRef)
                    CType(objPredecessorObject, Activity).AddOutputActivity(strUniqueID)
                  Case ProcessNavigatorConstants.ShapeType.trDeliverable
                    'IDEF Input & Customer
                    CType(objElement, Activity).AddIDEFInput(strPredecessorRef)
                    Call CType(objPredecessorObject, Deliverable).AddCustomer(strUniqueID)
                End Select
              Case ProcessNavigatorConstants.ShapeType.trDeliverable
                Select Case enumElementType
                  Case ProcessNavigatorConstants.ShapeType.trActivity
                    'IDEF Output & Supplier
                    CType(objElement, Deliverable).AddSupplier(strPredecessorRef)
                    CType(objPredecessorObject, Activity).AddOutput(strUniqueID)
                End Select
            End Select
          End If
        End If
      Next
    End If
  End Sub

#End Region

#End Region

#Region " Utility Methods "

#Region " Utility "

  ''' <summary>
  ''' Example: "att: Owner " becomes "Owner". The prefix test ignores case, but the remaining text
  ''' keeps its original case; headings without either prefix are only trimmed.
  ''' </summary>
  Private Function GetPropNameFromColumnHeading(ByVal strColumnHeadingText As String) As String
    Dim strPropName As String

    strPropName = strColumnHeadingText

    Dim strUpperHeading As String = strColumnHeadingText.ToUpper
    If strUpperHeading.StartsWith(c_mstrAtt) Then
      strPropName = strPropName.Substring(c_mstrAtt.Length)
    ElseIf strUpperHeading.StartsWith(c_mstrProp) Then
      strPropName = strPropName.Substring(c_mstrProp.Length)
    End If

    strPropName = strPropName.Trim

    Return strPropName

  End Function

  ''' <summary>
  ''' Exact, case-sensitive ArrayList.IndexOf: the first matching title wins and -1 means absent.
  ''' Positions are zero-based, matching the data table's columns.
  ''' </summary>
  Private Function GetColumnIndex(ByVal strColumnTitles As ArrayList, ByVal strText As String) As Integer
    Return strColumnTitles.IndexOf(strText)
  End Function

  ''' <summary>
  ''' Returns the positions of headings starting with ATT: or PROP: in any case; padded gaps stored
  ''' as Nothing are skipped.
  ''' </summary>
  Private Function GetPropColumns(ByVal strColumnTitles As ArrayList) As ArrayList
    Dim intCounter As Integer
    Dim propColumns As New ArrayList
    Dim strText As String

    intCounter = 0
    Do Until intCounter = strColumnTitles.Count
      strText = strColumnTitles(intCounter)
      If strText IsNot Nothing Then
        strText = strText.ToUpper
        If strText.StartsWith(c_mstrAtt) OrElse strText.StartsWith(c_mstrProp) Then
          propColumns.Add(intCounter)
        End If
      End If
      intCounter += 1
    Loop

    Return propColumns
  End Function

#End Region

#Region " Column Headers "

  ''' <summary>
  ''' Builds the zero-based title list from one row. A cell carries a 1-based ss:Index when earlier
  ''' columns were omitted, so the gap is padded with Nothing to keep each title at its column minus
  ''' one. Example: a title in column 1, then a cell with ss:Index 4, gives two Nothing entries and
  ''' places the second title at position 3.
  ''' </summary>
  Private Sub GetColumnHeaders(ByRef xmlNodeListRows As System.Xml.XmlNodeList, ByVal xmlNsmgr As System.Xml.XmlNamespaceManager, ByVal intColumnRow As Integer, ByRef strColumnTitles As ArrayList)
    Dim xmlRowColumnHeadings As System.Xml.XmlNode
    Dim xmlNodeListCellsInRow As System.Xml.XmlNodeList
    Dim xmlIndexAttribute As System.Xml.XmlAttribute
    Dim xmlCellInDataRow As System.Xml.XmlNode
    Dim xmlIndex As System.Xml.XmlNode
    Dim intColumn As Integer
    Dim intNextColumn As Integer
    Dim intIndex As Integer = 0

    ' Now assume the array work is accurate. Need to store the table here.
    xmlRowColumnHeadings = xmlNodeListRows.Item(intColumnRow)

    ' We now need to set up the starting index.
    strColumnTitles = New ArrayList

    xmlNodeListCellsInRow = xmlRowColumnHeadings.SelectNodes("ss:Cell", xmlNsmgr)

    For Each xmlCellInDataRow In xmlNodeListCellsInRow

      'Now need to process this cell
      xmlIndexAttribute = CType(xmlCellInDataRow.SelectSingleNode("@ss:Index", xmlNsmgr), System.Xml.XmlAttribute)
      If xmlIndexAttribute IsNot Nothing Then
        intNextColumn = CInt(xmlIndexAttribute.InnerText)
        For intColumn = 1 To (intNextColumn - intIndex - 1)
          strColumnTitles.Add(Nothing)
        Next
        intIndex = intNextColumn
      Else
        intIndex = intIndex + 1
      End If

      xmlIndex = xmlCellInDataRow.SelectSingleNode("ss:Data", xmlNsmgr)
      If xmlIndex IsNot Nothing Then
        ' Only String-typed headings are kept, after HTML decoding; a numeric or empty heading
        ' becomes Nothing and so can never match a title.
        If xmlIndex.Attributes("ss:Type").InnerText = c_mstrDataTypeString Then
          strColumnTitles.Add(HTMLDecodeString(xmlIndex.InnerText))
        Else
          strColumnTitles.Add(Nothing)
        End If
      Else
        strColumnTitles.Add(Nothing)
      End If
    Next
  End Sub

#End Region

#Region " Obtaining data "

  ''' <summary>
  ''' Copies rows intStartRow to intEndRow of the node list into new tables sized by the heading
  ''' count. Cells follow the same ss:Index rule as the headings, cells past the last heading are
  ''' dropped, and cells without ss:Data stay Nothing. Reading stops at the first row with no
  ''' non-blank value, and the data table is cut back to the rows kept before it.
  ''' </summary>
  Private Sub GetData(ByRef xmlNodeListRows As System.Xml.XmlNodeList, ByVal xmlNsmgr As System.Xml.XmlNamespaceManager, ByVal intStartRow As Integer, ByVal intEndRow As Integer, ByVal strColumnTitle As ArrayList, ByRef strData As Array, ByRef strDataType As Array)
    Dim xmlRowData As System.Xml.XmlNode
    Dim xmlNodeListDataRow As System.Xml.XmlNodeList
    Dim xmlCellInDataRow As System.Xml.XmlNode
    Dim xmlIndexAttribute As System.Xml.XmlAttribute
    Dim intIndexCurrent As Integer
    Dim xmlData As System.Xml.XmlNode

    Dim boolMayBeData As Boolean = False
    Dim intColCount As Integer = strColumnTitle.Count
    'Initialize data structure with empty values
    strData = Array.CreateInstance(GetType(System.String), intEndRow - intStartRow + 1, intColCount)
    strDataType = Array.CreateInstance(GetType(System.String), intEndRow - intStartRow + 1, intColCount)


    Dim intTargetRow As Integer = 0


    ' The original code was set up for n rows, but not for checking data presence. We process data
    ' row by row here,
    Dim intSourceRow As Integer
    For intSourceRow = intStartRow To intEndRow
      xmlRowData = xmlNodeListRows.Item(intSourceRow)

      intIndexCurrent = 0
      xmlNodeListDataRow = xmlRowData.SelectNodes("ss:Cell", xmlNsmgr)

      For Each xmlCellInDataRow In xmlNodeListDataRow
        xmlIndexAttribute = CType(xmlCellInDataRow.SelectSingleNode("@ss:Index", xmlNsmgr), System.Xml.XmlAttribute)

        ' An ss:Index sets the absolute 1-based column, so intIndexCurrent - 1 below is the table
        ' column.
        If xmlIndexAttribute IsNot Nothing Then
          intIndexCurrent = CInt(xmlIndexAttribute.Value)
        Else
          intIndexCurrent = intIndexCurrent + 1
        End If

        If Not intIndexCurrent > intColCount Then 'ignore cells to the right of the last header
          xmlData = xmlCellInDataRow.SelectSingleNode("ss:Data", xmlNsmgr)
          If xmlData IsNot Nothing Then 'Cell contains some data
            Dim xmlType As System.Xml.XmlAttribute = xmlData.Attributes("ss:Type")
            ' The type is recorded even for cells whose text is blank, but only cells with
            ' non-blank text count as data for the row.
            If xmlType IsNot Nothing Then strDataType.SetValue(xmlType.InnerText, intTargetRow, intIndexCurrent - 1)
            strData.SetValue(HTMLDecodeString(xmlData.InnerText), intTargetRow, intIndexCurrent - 1)

            'check if information has been added to the object
            If HTMLDecodeString(xmlData.InnerText).Trim <> "" Then boolMayBeData = True
          End If
        End If
      Next

      ' A blank row ends the table: it is not counted in intTargetRow and nothing after it is
      ' read, even if later rows hold data.
      If Not boolMayBeData Then Exit For

      boolMayBeData = False
      intTargetRow = intTargetRow + 1

    Next

    'Resize the array if blank lines exist at the end
    If Not boolMayBeData Then
      Dim tmpData As Array = Array.CreateInstance(GetType(System.String), intTargetRow, intColCount)
      Array.Copy(strData, tmpData, intTargetRow * intColCount)
      strData = tmpData
    End If
  End Sub

#End Region

#Region " Index End Start "

  '  *********************************************************************
  '
  '  Name: GetXMLRowFromExcelRow
  '  Purpose: Returns the position within the row node list of the given Excel row number,
  '   or -1 if it is not present.
  '
  '  **********************************************************************
  Private Function GetXMLRowFromExcelRow(ByRef xmlNodeListRows As System.Xml.XmlNodeList, ByVal xmlNsmgr As System.Xml.XmlNamespaceManager, ByVal intExcelRow As Integer) As Integer

    Dim xmlRowData As System.Xml.XmlNode
    Dim intReturnRow As Integer = 0
    Dim xmlCellNumberAttribute As System.Xml.XmlAttribute
    Dim intCurrentRowNumber As Integer = 0
    Dim boolFoundNode As Boolean = False

    ' Need to check that a Index has been passed
    If intExcelRow > -1 Then
      ' Rows carry a 1-based ss:Index only after omitted rows; otherwise each row is one more than
      ' the one before. Example: nodes with Index 1, none, and Index 5 stand for Excel rows 1, 2
      ' and 5, so Excel row 5 maps to position 2 and Excel row 3 returns -1. Negative row numbers
      ' return -1 without scanning.
      Do While (intReturnRow <= xmlNodeListRows.Count - 1) AndAlso Not boolFoundNode
        xmlRowData = xmlNodeListRows.Item(intReturnRow)

        ' use the Index attribute. If present, set the value as constant until we get to the next Index
        xmlCellNumberAttribute = CType(xmlRowData.SelectSingleNode("@ss:Index", xmlNsmgr), System.Xml.XmlAttribute)

        If xmlCellNumberAttribute IsNot Nothing Then
          intCurrentRowNumber = CInt(xmlCellNumberAttribute.InnerText)
        Else
          ' No Index attribute, increment by one
          intCurrentRowNumber = intCurrentRowNumber + 1
        End If

        If intCurrentRowNumber = intExcelRow Then
          boolFoundNode = True
        End If

        If Not boolFoundNode Then intReturnRow = intReturnRow + 1
      Loop
    End If

    If boolFoundNode Then
      Return intReturnRow
    Else
      Return -1
    End If

  End Function

#End Region

#Region " Named Ranges "

  ''' <summary>
  ''' Example: "=Sales!R2C1:R10C5" keeps the text after the last "!", splits it at ":" into R2C1 and
  ''' R10C5, cuts each at its C and drops the leading R, giving start 2 and end 10. The reference
  ''' must be in R1C1 form with both row numbers present.
  ''' </summary>
  Private Sub ParseRefersTo(ByVal strRefersTo As String, ByRef intStartRow As Integer, ByRef intEndRow As Integer)
    ' The Refers To column may just contain the page name and #Ref! in the case where they
    ' have not been defined. If this is the case, return negative values for start and end row.

    If strRefersTo.EndsWith("#REF!") Then
      ' The test is case-sensitive and only looks at the end of the text.
      intStartRow = -1
      intEndRow = -1
    Else
      Dim intPos As Integer
      ' Find the last 'RefersTo' reference.
      ' Say Sales!R1C1:R7C5, Sales!R1C1:R7C5, Sales!R1C1:R10C5
      intPos = strRefersTo.LastIndexOf("!"c)
      strRefersTo = strRefersTo.Substring(intPos + 1)

      ' Need to find the last now. Given string will be of form R1C1:R10C5
      intPos = strRefersTo.IndexOf(":"c)
      Dim strStartValue As String
      Dim strEndValue As String

      strStartValue = strRefersTo.Substring(0, intPos)
      strEndValue = strRefersTo.Substring(intPos + 1)

      ' Now we have them into an appropriate form, we remove the column references.
      ' Remembering that it is in reference to the end row, we alter the end row. 
      intPos = strStartValue.IndexOf("C"c)
      strStartValue = strStartValue.Substring(0, intPos)
      ' Now remove the R at the start
      strStartValue = strStartValue.Substring(1)

      ' Constrain the number.
      intStartRow = CInt(strStartValue)

      ' Now do the same on the end value.
      intPos = strEndValue.IndexOf("C"c)
      strEndValue = strEndValue.Substring(0, intPos)

      strEndValue = strEndValue.Substring(1)
      intEndRow = CInt(strEndValue)
    End If
  End Sub

#End Region

#Region " URL "

  ''' <summary>
  ''' Uses Uri.LocalPath, so a file URI yields a local path with decoded escapes; a string that is
  ''' not an absolute URI makes the Uri constructor throw UriFormatException.
  ''' </summary>
  Protected Function GetFullPathAndFilenameFromURI(ByVal strURI As String) As String
    ' This function converts the URI to a windows path
    Dim uriSite As New Uri(strURI)
    Return uriSite.LocalPath

  End Function

#End Region

#Region " Validation "

  ''' <summary>
  ''' Checks the Process Elements data before anything is built. A missing or blank Reference throws
  ''' at once; a missing Shape Master is reported and replaced with UnknownShapePlaceholder.
  ''' Duplicate references and duplicate node names are all reported first and then raised together
  ''' as one ExcelDuplicateException, so every clash shows in one run. Reported line numbers add 2:
  ''' one for the heading row, one for zero-based indexing.
  ''' </summary>
  Private Sub Validation()
    ' Key here is to ensure that each row has a reference, shape master, and text

    ' Now, also check that Nodes have unique names.

    Dim hshIDText As New Hashtable 'Hashtable of this format: "10000001 / 10000001"
    Dim hshNamesUsed As New Hashtable
    Dim intRowCounterA As Integer
    Dim blnDuplicateError As Boolean = False

    For intRowCounterA = mstrProcessElementsData.GetLowerBound(0) To mstrProcessElementsData.GetUpperBound(0)

      ' Comparing with Nothing is True for both Nothing and "", and the Trim test below also
      ' catches cells holding only spaces.
      If mstrProcessElementsData(intRowCounterA, mintReferenceColumn) = Nothing Then
        Throw New RequiredExcelColumnMissingException(mstrExcelSourceFile, c_mstrProcessElementsPageName, c_mstrReferenceColumnTitle)
      End If

      If Trim(mstrProcessElementsData(intRowCounterA, mintReferenceColumn)) = "" Then
        Throw New RequiredExcelColumnMissingException(mstrExcelSourceFile, c_mstrProcessElementsPageName, c_mstrReferenceColumnTitle)
      End If
    Next

    ' Need to validate shape master column & guarantee we don't go anywhere if there is a #VALUE! present in any data.
    For intRowCounterA = mstrProcessElementsData.GetLowerBound(0) To mstrProcessElementsData.GetUpperBound(0)
      If mstrProcessElementsData(intRowCounterA, mintShapeMasterColumn) = Nothing Then
        gProcessModel.EventProgress.RaiseUnanticipatedException("Row " & CStr(intRowCounterA + 2) & " of " & mstrExcelSourceFile & " contains an invalid value in the Shape Master column." & _
          "/nRenvarex will continue to generate the map but this shape may not be included.", _
          New RequiredExcelColumnMissingException(mstrExcelSourceFile, c_mstrProcessElementsPageName, c_mstrShapeMasterColumnTitle))
        ' The replacement master resolves to trNoShapeType, so the row later becomes a placeholder
        ' instead of being skipped.
        mstrProcessElementsData(intRowCounterA, mintShapeMasterColumn) = "UnknownShapePlaceholder"
      ElseIf Trim(mstrProcessElementsData(intRowCounterA, mintShapeMasterColumn)) = "" Then
        gProcessModel.EventProgress.RaiseUnanticipatedException("Row " & CStr(intRowCounterA + 2) & " of " & mstrExcelSourceFile & " contains an invalid value in the Shape Master column." & _
          "/nRenvarex will continue to generate the map but this shape may not be included.", _
          New RequiredExcelColumnMissingException(mstrExcelSourceFile, c_mstrProcessElementsPageName, c_mstrShapeMasterColumnTitle))
        mstrProcessElementsData(intRowCounterA, mintShapeMasterColumn) = "UnknownShapePlaceholder"
      End If
    Next

    ' Step 1: Look for duplicate UIDs.
    For intRowCounterA = mstrProcessElementsData.GetLowerBound(0) To mstrProcessElementsData.GetUpperBound(0)

      ' The Hashtable compares keys case-sensitively, so A1 and a1 are not duplicates here; it
      ' also records each reference's Text for the node-name checks below.
      If hshIDText.ContainsKey(mstrProcessElementsData(intRowCounterA, mintReferenceColumn)) Then
        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(mstrExcelSourceFile, _
                             " Duplicate Reference " & mstrProcessElementsData(intRowCounterA, mintReferenceColumn) & " on line " & (intRowCounterA + 2) & ". Please ensure each reference is unique.")
        blnDuplicateError = True
      Else
        hshIDText.Add(mstrProcessElementsData(intRowCounterA, mintReferenceColumn), mstrProcessElementsData(intRowCounterA, mintTextColumn))
      End If

    Next

    Dim strNodeA As String = Nothing ' The title name, stripped of vbcrlfs.
    Dim strKey As String = Nothing

    ' We don't need it for level 5.
    ' Step 2 : share names (ShapeMasters = Nodes only)
    ' Need to deal with the issue of multi-node names.
    For intRowCounterA = mstrFilenamesData.GetLowerBound(0) To mstrFilenamesData.GetUpperBound(0)

      ' Nothing without a crlf is guaranteed to be unique, unless the referencing was poor. So, we ignore everything
      ' with no crlf and merely worry about problematic names.
      ' As we are concerned with just one object, we don't need to worry about considerations like crlf strings

      If hshIDText.ContainsKey(mstrFilenamesData(intRowCounterA, mintFilenamesNodeReferenceColumn)) Then
        strNodeA = hshIDText(mstrFilenamesData(intRowCounterA, mintFilenamesNodeReferenceColumn))
      ElseIf hshIDText.ContainsKey(UCase(mstrFilenamesData(intRowCounterA, mintFilenamesNodeReferenceColumn))) Then
        strNodeA = hshIDText(UCase(mstrFilenamesData(intRowCounterA, mintFilenamesNodeReferenceColumn)))
      End If

      ' The key joins node text and file path in upper case, so two Filenames rows placing nodes
      ' with the same text in the same file clash, while equal text in different files is allowed.
      strKey = UCase(strNodeA & mstrFilenamesData(intRowCounterA, mintFilenamesPathColumn))
      ' This needs to potentially look at multiple rows - check for the same name!
      If hshNamesUsed.ContainsKey(strKey) Then
        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(mstrExcelSourceFile, _
          "Duplicate Node Name " & strNodeA & " within file " & mstrFilenamesData(intRowCounterA, mintFilenamesPathColumn) & _
          "; Node Reference " & mstrFilenamesData(intRowCounterA, mintFilenamesNodeReferenceColumn) & ". Please rename any duplicate nodes.")
        blnDuplicateError = True
      Else
        hshNamesUsed.Add(strKey, "")
      End If
    Next

    ' Step 2.5: As Excel nodes are now grouped by Excel file, no need for a check for same file but different name

    ' Step 3: Check shape name (nodes) are unique Excel file
    If intRowCounterA = 0 Then
      ' Not imported as Filename table is empty! Test differently
      For intRowCounterA = mstrProcessElementsData.GetLowerBound(0) To mstrProcessElementsData.GetUpperBound(0)
        ' intRowCounterA still holds the Filenames loop counter, which ends at 0 only when that
        ' table has no rows (bounds 0 and -1); node Text must then be unique across the whole
        ' sheet, ignoring case.
        If UCase(mstrProcessElementsData(intRowCounterA, mintShapeMasterColumn)) = "NODE" Then
          strKey = UCase(mstrProcessElementsData(intRowCounterA, mintTextColumn))
          If hshNamesUsed.ContainsKey(strKey) Then
            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(mstrExcelSourceFile, _
              " Duplicate Node Name " & mstrProcessElementsData(intRowCounterA, mintTextColumn) & " on line " & (intRowCounterA + 2) & ". Please rename any duplicate nodes.")
            blnDuplicateError = True
          Else
            hshNamesUsed.Add(strKey, "")
          End If
        End If
      Next
    Else
      Dim intRowInDB As Integer
      Dim blnDuplicateFound As Boolean = False

      ' Nodes listed in the Filenames table were checked per file above, so the set is cleared and
      ' only nodes absent from that table are compared with each other.
      hshNamesUsed.Clear()

      ' Note: slow - should sort Filename table to fix this. Not necessary for level 5 handling though.
      For intRowCounterA = mstrProcessElementsData.GetLowerBound(0) To mstrProcessElementsData.GetUpperBound(0)
        blnDuplicateFound = False

        For intRowInDB = mstrFilenamesData.GetLowerBound(0) To mstrFilenamesData.GetUpperBound(0)
          ' How do multiple nodes in the same file work with nodes?
          If UCase(mstrProcessElementsData(intRowCounterA, mintReferenceColumn)) = UCase(mstrFilenamesData(intRowInDB, mintFilenamesNodeReferenceColumn)) Then
            blnDuplicateFound = True
            Exit For
          End If
        Next

        If Not blnDuplicateFound Then
          ' Only masters equal to NODE in any case take part, so links pages and other shapes may
          ' share text freely.
          If UCase(mstrProcessElementsData(intRowCounterA, mintShapeMasterColumn)) = "NODE" Then
            strKey = UCase(mstrProcessElementsData(intRowCounterA, mintTextColumn))
            If hshNamesUsed.ContainsKey(strKey) Then
              gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(mstrExcelSourceFile, _
                            " Duplicate Node Name " & mstrProcessElementsData(intRowCounterA, mintTextColumn) & " on line " & (intRowCounterA + 2) & ". Please rename any duplicate nodes.")
              blnDuplicateError = True
            Else
              hshNamesUsed.Add(strKey, "")
            End If
          End If
        End If
      Next
    End If

    If blnDuplicateError Then Throw New ExcelDuplicateException(mstrExcelSourceFile, "Duplicate value error")

  End Sub

#End Region

#End Region

#Region " Exceptions "

  ''' <summary>
  ''' Signals from ParseStandardWorksheetBasedData that a sheet is absent. Each call site catches
  ''' it, either turning it into RequiredExcelPageMissingException or applying empty tables, so it
  ''' never leaves the class.
  ''' </summary>
  Private Class WorksheetNotFoundException
    Inherits System.ApplicationException
  End Class

#End Region

End Class
