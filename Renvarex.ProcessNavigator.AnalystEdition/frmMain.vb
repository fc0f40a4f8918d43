' Declares the state of the main Windows Forms window, a partial class that holds its controls,
' constants and working fields; the file has no methods. The Friend WithEvents control fields let
' event handlers elsewhere in the class attach with Handles clauses. Int16 constants give numeric
' identifiers for menu and toolbar commands. String constants hold map load-state texts and
' command tag names. Plain fields hold flags, progress counters and settings that start at their
' default values. The two Shared fields keep one value for the whole type. Option Strict On means
' Integer expressions given to the Int16 fields or constants must be converted explicitly, while
' in-range literals such as 1002 compile as they are.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.IO
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.ProcessNavigator.Common.DrillDown
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.DataAccess.Properties
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.Infrastructure.Helper
Imports DataAccess = Renvarex.DataAccess

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ToolTip1 and MainMenu1 are Public and are not declared WithEvents, so no Handles clause can
    ''' bind to them, unlike the Friend WithEvents fields that follow. MainMenu and the MenuItem
    ''' fields belong to the older Windows Forms menu model, not MenuStrip.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public MainMenu1 As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' The StatusBar and its StatusBarPanel sbpFiles are separate fields, so text shown in the
    ''' panel is set on sbpFiles rather than on StatusBar1.
    ''' </summary>
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents tbbSearchReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbHomeReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPrintReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1Reports As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbForwardReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbBackReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRefreshReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbStopReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPrintPreviewReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents sbpFiles As System.Windows.Forms.StatusBarPanel
    Friend WithEvents tabpageControlAndReview As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents lblFileToEdit As System.Windows.Forms.Label
    Friend WithEvents numReviewPeriod As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPlannedReviewer As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtReviewer As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkPasswordProtectMap As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtEmailRequestPasswordAddress As System.Windows.Forms.TextBox
    Friend WithEvents grpPasswordSettings As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' cmMapScope is a ContextMenu, the older type that pairs with MainMenu. The MenuItem fields
    ''' declared after it are separate fields, and nothing in this file links them to a particular
    ''' menu.
    ''' </summary>
    Friend WithEvents cmMapScope As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents mnuXMLHierarchy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuXMLCatalogue As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProjectXML As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditInMappingEdition As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintInMappingEdition As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveFromList As System.Windows.Forms.MenuItem
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlMapsList As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabpageProcessingScope As System.Windows.Forms.TabPage
    Friend WithEvents lvwMaps As System.Windows.Forms.ListView
    Friend WithEvents splProgress As System.Windows.Forms.Splitter
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel
    Friend WithEvents pnlProgressTextWindows As System.Windows.Forms.Panel
    Friend WithEvents pnlProgressWindow As System.Windows.Forms.Panel
    ''' <summary>
    ''' rtxtInformation and rtxtException are declared as plain TextBox despite their prefix, so
    ''' only TextBox members such as Text and AppendText can be used on them, not RichTextBox
    ''' formatting members.
    ''' </summary>
    Friend WithEvents rtxtInformation As System.Windows.Forms.TextBox
    Friend WithEvents txtProgressCaption As System.Windows.Forms.TextBox
    Friend WithEvents splInfoException As System.Windows.Forms.Splitter
    Friend WithEvents pnlExceptionWindow As System.Windows.Forms.Panel
    Friend WithEvents rtxtException As System.Windows.Forms.TextBox
    Friend WithEvents txtExceptionWindowLabel As System.Windows.Forms.TextBox
    Friend WithEvents pnlProgressTop As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblCurrentAction As System.Windows.Forms.Label
    Friend WithEvents lblTimeRemaining As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents prgMainProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents pnlShortcuts As System.Windows.Forms.Panel
    Friend WithEvents lblPublishedMapViewer As System.Windows.Forms.Label
    Friend WithEvents lblMapControlConsol As System.Windows.Forms.Label
    Friend WithEvents cmdSupportForum As System.Windows.Forms.Button
    Friend WithEvents cmdMapsList As System.Windows.Forms.Button
    Friend WithEvents cmdHTML As System.Windows.Forms.Button
    Friend WithEvents lblSupportForum As System.Windows.Forms.Label
    ''' <summary>
    ''' Six ColumnHeader fields are declared together. Their order in a ListView's Columns
    ''' collection decides the index of each SubItem, so reordering columns means changing any code
    ''' that reads SubItems by position.
    ''' </summary>
    Friend WithEvents colHeadPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHeadMapName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHeadMapSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHeadMapDateModified As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHeadMapComplexity As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHeadLoadState As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlExportToXMLHierarchy As System.Windows.Forms.Panel
    ''' <summary>
    ''' Each export panel is followed by PictureBox fields using the suffixes Over, Down and
    ''' Disabled next to a plain one, and each one is its own control field.
    ''' </summary>
    Friend WithEvents imgExportToXMLHierarchy As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToXMLHierarchyOver As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToXMLHierarchyDown As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToXMLHierarchyDisabled As System.Windows.Forms.PictureBox
    Friend WithEvents pnlExportToDataBase As System.Windows.Forms.Panel
    Friend WithEvents imgExportToDataBaseDisabled As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToDataBaseDown As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToDataBaseOver As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToDataBase As System.Windows.Forms.PictureBox
    Friend WithEvents pnlExportToHTML As System.Windows.Forms.Panel
    Friend WithEvents imgExportToHTMLDisabled As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToHTMLDown As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToHTMLOver As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToHTML As System.Windows.Forms.PictureBox
    Friend WithEvents pnlExportToXMLCatalogue As System.Windows.Forms.Panel
    Friend WithEvents imgExportToXMLCatalogueDisabled As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToXMLCatalogueDown As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToXMLCatalogueOver As System.Windows.Forms.PictureBox
    Friend WithEvents imgExportToXMLCatalogue As System.Windows.Forms.PictureBox
    Friend WithEvents pnlExportToProject As System.Windows.Forms.Panel

    ''' <summary>
    ''' Both fields are Shared, so every frmMain instance reads and writes the same values.
    ''' m_InitializingDefInstance is False and m_vb6FormDefInstance is Nothing until something
    ''' assigns them.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmMain
    Private Shared m_InitializingDefInstance As Boolean

#Region "Constants"

    ''' <summary>
    ''' Menu command identifiers are Int16 constants. Every value in the menu groups from here to
    ''' the end of the region is distinct, so an identifier maps back to exactly one constant. A new
    ''' identifier must stay within 32767 and avoid the values already taken.
    ''' </summary>
    Private Const c_mintmnuFile As Int16 = 1002
    Private Const c_mintmnuFileOpen As Int16 = 1003
    Private Const c_mintmnuFileSaveAs As Int16 = 1004
    Private Const c_mintmnuFileExport As Int16 = 1005
    Private Const c_mintmnuFileDatabase As Int16 = 1006
    Private Const c_mintmnuFileHTML As Int16 = 1007
    Private Const c_mintmnuFileXML As Int16 = 1008
    Private Const c_mintmnuFileCloseAll As Int16 = 1009
    Private Const c_mintmnuFileExit As Int16 = 1010

    ''' <summary>
    ''' The values do not run in blocks per menu. The Edit group uses 1076 to 1081 but skips 1079,
    ''' which belongs to c_mintmnuViewRefresh in the View group. Picking the "next" number in a
    ''' group can therefore clash with another group.
    ''' </summary>
    Private Const c_mintmnuEdit As Int16 = 1076
    Private Const c_mintmnuEditReplaceHyperlink As Int16 = 1077
    Private Const c_mintmnuEditFormatShapes As Int16 = 1078
    Private Const c_mintmnuEditReplaceData As Int16 = 1080
    Private Const c_mintmnuEditReplaceShape As Int16 = 1081

    Private Const c_mintmnuView As Int16 = 1011
    Private Const c_mintmnuViewRefresh As Int16 = 1079
    Private Const c_mintmnuViewActivity As Int16 = 1012
    Private Const c_mintmnuViewDeliverables As Int16 = 1013
    Private Const c_mintmnuViewStatus As Int16 = 1014

    Private Const c_mintmnuDatabaseConnect As Int16 = 1016
    Private Const c_mintmnuDatabaseConfigure As Int16 = 1018

    Private Const c_mintmnuMulti As Int16 = 1019
    Private Const c_mintmnuMultiWizard As Int16 = 1020
    Private Const c_mintmnuMultiRefresh As Int16 = 1021
    Private Const c_mintmnuMultiInformation As Int16 = 1022

    Private Const c_mintmnuIntranet As Int16 = 1023
    Private Const c_mintmnuIntranetPublish As Int16 = 1024

    Private Const c_mintmnuTools As Int16 = 1030
    Private Const c_mintmnuToolsOption As Int16 = 1031
    Private Const c_mintmnuHelp As Int16 = 1032
    Private Const c_mintmnuHelpOnHelp As Int16 = 1033
    Private Const c_mintmnuHelpAbout As Int16 = 1034
    Private Const c_mintmnuToolsRunTaskFile As Int16 = 1039

    Private Const c_mintmnuExport As Int16 = 1062
    Private Const c_mintmnuHTMLWizard As Int16 = 1063
    Private Const c_mintmnuUnusedOutputs As Int16 = 1064
    Private Const c_mintmnuUnsourcedInputs As Int16 = 1065
    Private Const c_mintmnuAEHelp As Int16 = 1067
    Private Const c_mintmnuCheckforUpdates As Int16 = 1068
    Private Const c_mintmnuMappingEdition As Int16 = 1069
    Private Const c_mintmnuAnalystEdition As Int16 = 1070
    Private Const c_mintmnuPNonWEB As Int16 = 1071
    Private Const c_mintmnuSupportHome As Int16 = 1072
    Private Const c_mintmnuFAQs As Int16 = 1073
    Private Const c_mintmnuSupportForum As Int16 = 1075
    ''' <summary>
    ''' c_mintmnuMultiAuto is 1035, well below the other values in this run (1062 to 1087), and sits
    ''' near the Tools and Help numbers.
    ''' </summary>
    Private Const c_mintmnuMultiAuto As Int16 = 1035
    Private Const c_mintmnuExportMultipleExcel As Int16 = 1082
    Private Const c_mintmnuExportSingleExcel As Int16 = 1083
    Private Const c_mintmnuImport As Int16 = 1084
    Private Const c_mintmnuImportXMLCatalogue As Int16 = 1085
    Private Const c_mintmnuImportExcelXML As Int16 = 1086
    Private Const c_mintmnuImportVisioVSD As Int16 = 1087

    ''' <summary>
    ''' These Tbl identifiers are small and not consecutive: 1, 2, 5, 6, 8, 9, 10, 13, 15, 16, 17,
    ''' 18, 24, 26. All are distinct. The gaps are open numbers within this group, but they can
    ''' still overlap with any other numbering that uses small integers.
    ''' </summary>
    Private Const c_mintTblActivity As Int16 = 1
    Private Const c_mintTblDeliverable As Int16 = 2
    Private Const c_mintTblActivityHierarchy As Int16 = 5
    Private Const c_mintTblDeliverableierarchy As Int16 = 6
    Private Const c_mintTblConnect2Database As Int16 = 8
    Private Const c_mintTblExport2Database As Int16 = 9
    Private Const c_mintTblConfigureDatabase As Int16 = 10
    Private Const c_mintTblIntranetPublish As Int16 = 13
    Private Const c_mintTblAutoMetrics As Int16 = 15
    Private Const c_mintTblMatchDeliverableWizard As Int16 = 16
    Private Const c_mintTblRefreshOPC As Int16 = 17
    Private Const c_mintTblInformation As Int16 = 18
    Private Const c_mintTblGenerateNextlevel As Int16 = 24
    Private Const c_mintTblHelp As Int16 = 26

    Private Const c_mintmnuHelpWeb As Int16 = 1047
    Private Const c_mintmnuHelpWebProcessNavigator As Int16 = 1049

    'Process Modeller Menu Constants
    Private Const c_mintmnuGenerateNextLevel As Int16 = 1503
    Private Const c_mintmnuGenerateProcessHierarchy As Int16 = 1504
    Private Const c_mintmnuXMLHierarchy As Int16 = 1505
    Private Const c_mintmnuXMLCatalogue As Int16 = 1506
    Private Const c_mintmnuProjectXML As Int16 = 1507
    Private Const c_mintmnuUserDefinedReports As Int16 = 1508
    Private Const c_mintmnuEditInMappingEdition As Int16 = 1509
    Private Const c_mintmnuPrintInMappingEdition As Int16 = 1510
    Private Const c_mintmnuRemoveFromList As Int16 = 1511
    Private Const c_mintmnuSelectAll As Int16 = 1512
    Private Const c_mintmnuActivationStatus As Int16 = 1513

    ''' <summary>
    ''' 4005 lies far outside every other identifier range in this form.
    ''' </summary>
    Private Const c_mintmnuDeleteAllOffPageConnector As Int16 = 4005

#End Region

#Region "Member variables"


    'LogicMDI

#Region "File Watchers for Published Maps"
    ''' <summary>
    ''' It starts as False because Boolean fields default to False. Nothing in this file sets it.
    ''' </summary>
    Private mblnFileSystemWatcherRaisingEvents As Boolean
#End Region

    ''' <summary>
    ''' It defaults to False until assigned.
    ''' </summary>
    Private mblnUserChecked As Boolean

    ''' <summary>
    ''' An enum field starts at the member whose underlying value is 0 until it is assigned.
    ''' </summary>
    Private mintView As enumView

#End Region

#Region "Constants"

    ''' <summary>
    ''' These are Const strings, so their literal text is built into every place that uses them.
    ''' Changing a value here changes both what is shown and the result of any comparison made
    ''' against it.
    ''' </summary>
    Private Const mc_strNotLoaded As String = "Not Loaded"
    Private Const mc_strOpenInVisio As String = "Open in Visio"
    Private Const mc_strInvalidMap As String = "Invalid Map"
    Private Const mc_strCircularityError As String = "Circularity Error"
    Private Const mc_strLockedByOtherProcess As String = "Locked By Another Process"
    Private Const mc_strProcessHierarchy As String = "Process Hierarchy"
    Private Const mc_strLoaded As String = "Loaded"
    Private Const mc_strReading As String = "Reading"
    Private Const mc_strPlanningChart As String = "Planning Chart"
    Private Const mc_strE2EDiagram As String = "End-to-End Process Diagram"
    Private Const mc_strIncorrectFileType As String = "Incorrect File Type"
    ''' <summary>
    ''' mc_strNullComplexity is the single-character text "-". It is not Nothing and not empty.
    ''' </summary>
    Private Const mc_strNullComplexity As String = "-"

    ''' <summary>
    ''' The tag constants are plain string literals. Any comparison against a control's Tag property
    ''' matches only the exact text, with case as written here.
    ''' </summary>
    Private Const mc_strTagExportToDatabase As String = "ExportToDatabase"
    Private Const mc_strTagExportToHTML As String = "ExportToHTML"
    Private Const mc_strTagMDW As String = "MDW"
    Private Const mc_strTagRefreshOPCs As String = "RefreshOPCs"
    Private Const mc_strTagGNL As String = "GNL"
    Private Const mc_strTagGPH As String = "GPH"
    Private Const mc_strTagHelp As String = "Help"

#End Region

#Region "Locals"
    ''' <summary>
    ''' It holds Nothing until assigned, so using its members before then throws a
    ''' NullReferenceException.
    ''' </summary>
    Private mstrStartingAddress As String

    ''' <summary>
    ''' Both flags start False, which means the form does not count as initialising until code sets
    ''' mblnIsInitialising to True.
    ''' </summary>
    Private mblnIsInitialising As Boolean
    Private mblnDontNavigateNow As Boolean

    ''' <summary>
    ''' A Single field starts at 0.0. If this value is used as a fraction for placing a splitter,
    ''' 0.0 puts the split at one edge until a real value is stored.
    ''' </summary>
    Private msglInfoExceptionSplit As Single
    ''' <summary>
    ''' It starts False. While it is True, it marks that a resize is in progress.
    ''' </summary>
    Private mblnIsResizing As Boolean

    ''' <summary>
    ''' Gets or sets a boolean flag to indicate that checking map list items is currently being enabled or disabled.
    ''' </summary>
    ''' <remarks>
    ''' The main code within lvwMaps_ItemCheck should only run if this variable is false or when the datamanager is loading.
    ''' In all other cases we are trying to check selected items only, usually by internal code.
    ''' </remarks>
    Private mblnMapsItemCheckEnabled As Boolean

#End Region


#Region "Objects"

#Region "Tool Bars"


#Region "Buttons"
#End Region

#Region "Sidebar buttons"
#End Region


#End Region

#End Region

#Region "Fields"

#End Region

#Region "ProcessModeller Form Specific Locals"
#End Region

#Region "Progress Event Members"

    ''' <summary>
    ''' mstrCurrentAction starts as Nothing. mdatStartTime starts at DateTime.MinValue, so any
    ''' elapsed time measured from it before it is set gives a very large span.
    ''' </summary>
    Private mstrCurrentAction As String
    Private mdatStartTime As DateTime

    ''' <summary>
    ''' The counters are Long, 64-bit, and start at 0. Any rate or ratio built from them has to
    ''' handle a count of zero.
    ''' </summary>
    Private mlngActivityCount As Long
    Private mlngDeliverableCount As Long
    Private mlngFileCount As Long
    Private mlngElementCount As Long
    Private mlngNotFinalizedElementsCount As Long
    Private mlngPropertyCount As Long

#End Region

    ''' <summary>
    ''' Gets or sets a value indicating whether one or more checkboxes are ticked in the lvwMaps listview.
    ''' </summary>
    Private Property mblnItemsChecked As Boolean

    ''' <summary>
    ''' A nullable Boolean has three states. It is Nothing until assigned, which is different from
    ''' an explicit False, so a check like .HasValue or Is Nothing can tell "not yet set" apart from
    ''' "set to False".
    ''' </summary>
    Private _AdvanceMode As Boolean?

    ''' <summary>
    ''' Gets or sets the boolean flag to indicate that .vdx files have been detected. This can be used to disable some menu options, versus recommending that the user upgrades their maps.
    ''' </summary>
    ''' <remarks>This is usually indicating that the software has detected some .vdx files on the Application Data Path.</remarks>
    Private Property HasVDXFiles As Boolean

#Region "Locals"
    ''' <summary>
    ''' It starts False. While True, it marks that the map list is being rebuilt.
    ''' </summary>
    Private mblnRefreshingMapList As Boolean
#End Region

#Region "FileDeleteCache"

#End Region

    ''' <summary>
    ''' The default load options are a bitwise Or of four ProcessObjectsLoadOptions members. Any
    ''' other member of the enum is left out, and a caller can test one option with (value And
    ''' option) &lt;&gt; 0. Because the constant is Public, code outside the form can pass it
    ''' without creating a frmMain.
    ''' </summary>
    Public Const PROCESSOBJECTSLOADOPTIONS_DEFAULT As ProcessObjectsLoadOptions = ProcessObjectsLoadOptions.LoadMaps Or ProcessObjectsLoadOptions.LoadProcessHierarchies Or ProcessObjectsLoadOptions.LoadE2EDiagrams Or ProcessObjectsLoadOptions.LoadPlanningCharts

End Class
