Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuViewSeperator1 = New System.Windows.Forms.MenuItem()
        Me.mnuNewProcess = New System.Windows.Forms.MenuItem()
        Me.mnuNewExcel = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.mnuFileSaveSelected = New System.Windows.Forms.MenuItem()
        Me.mnuFileSaveAll = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuFileEnableInSelected = New System.Windows.Forms.MenuItem()
        Me.mnuFileEnableInAll = New System.Windows.Forms.MenuItem()
        Me.mnuGenerateMatchingRules = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.mnuFileExit = New System.Windows.Forms.MenuItem()
        Me.mnuEdit = New System.Windows.Forms.MenuItem()
        Me.mnuEditReplaceHyperlink = New System.Windows.Forms.MenuItem()
        Me.mnuEditReplaceData = New System.Windows.Forms.MenuItem()
        Me.mnuEditReplaceShape = New System.Windows.Forms.MenuItem()
        Me.mnuEditSeparator1 = New System.Windows.Forms.MenuItem()
        Me.mnuSelectAll = New System.Windows.Forms.MenuItem()
        Me.mnuEditLoadAll = New System.Windows.Forms.MenuItem()
        Me.mnuEditUnloadAll = New System.Windows.Forms.MenuItem()
        Me.mnuView = New System.Windows.Forms.MenuItem()
        Me.mnuViewRefresh = New System.Windows.Forms.MenuItem()
        Me.mnuTools = New System.Windows.Forms.MenuItem()
        Me.mnuToolsOption = New System.Windows.Forms.MenuItem()
        Me.mnuMappingOptions = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuToolsRunTaskFile = New System.Windows.Forms.MenuItem()
        Me.mnuToolsRepeatLastTaskSet = New System.Windows.Forms.MenuItem()
        Me.sepTaskSet = New System.Windows.Forms.MenuItem()
        Me.mnuToolsPreviewRetainedHTML = New System.Windows.Forms.MenuItem()
        Me.mnuVSTMUpgradeDivider = New System.Windows.Forms.MenuItem()
        Me.mnuVSTMUpgrade = New System.Windows.Forms.MenuItem()
        Me.mnuToolsUnlockDivider = New System.Windows.Forms.MenuItem()
        Me.mnuToolsUnlock = New System.Windows.Forms.MenuItem()
        Me.mnuToolsFixStencils = New System.Windows.Forms.MenuItem()
        Me.mnuMultiMap = New System.Windows.Forms.MenuItem()
        Me.mnuMultiMapRefresh = New System.Windows.Forms.MenuItem()
        Me.mnuDeleteallOffPageConnectors = New System.Windows.Forms.MenuItem()
        Me.mnuRefreshLevels = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.mnuGenerateNextLevel = New System.Windows.Forms.MenuItem()
        Me.mnuGenerateProcessHierarchy = New System.Windows.Forms.MenuItem()
        Me.mnuGenerateE2E = New System.Windows.Forms.MenuItem()
        Me.mnuGeneratePlanningChart = New System.Windows.Forms.MenuItem()
        Me.mnuViewSeperator3 = New System.Windows.Forms.MenuItem()
        Me.mnuExport = New System.Windows.Forms.MenuItem()
        Me.mnuDatabase = New System.Windows.Forms.MenuItem()
        Me.mnuHTMLWizard = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.mnuXMLHierarchy = New System.Windows.Forms.MenuItem()
        Me.mnuXMLCatalogue = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.mnuProjectXML = New System.Windows.Forms.MenuItem()
        Me.mnuExcelXML = New System.Windows.Forms.MenuItem()
        Me.mnuSingleExcelXML = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuVisioVSD = New System.Windows.Forms.MenuItem()
        Me.mnuImport = New System.Windows.Forms.MenuItem()
        Me.mnuGenerateMapsFromXMLCatalogue2 = New System.Windows.Forms.MenuItem()
        Me.mnuRefreshExcelFiles = New System.Windows.Forms.MenuItem()
        Me.mnuRefreshVSDFiles = New System.Windows.Forms.MenuItem()
        Me.mnuUpgradeSeperator = New System.Windows.Forms.MenuItem()
        Me.mnuVSDMUpgrade = New System.Windows.Forms.MenuItem()
        Me.mnuProcessMetrics = New System.Windows.Forms.MenuItem()
        Me.mnuPMPSR = New System.Windows.Forms.MenuItem()
        Me.mnuPMPCR = New System.Windows.Forms.MenuItem()
        Me.mnuPMPTR = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.mnuPMDPDisplay = New System.Windows.Forms.MenuItem()
        Me.mnuPMDPInvisible = New System.Windows.Forms.MenuItem()
        Me.mnuPMDPDelete = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.mnuDataManagers = New System.Windows.Forms.MenuItem()
        Me.mnuCreateDataManager = New System.Windows.Forms.MenuItem()
        Me.mnuEditDataManager = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.mnuSynchroniseAllDataManagers = New System.Windows.Forms.MenuItem()
        Me.mnuReports = New System.Windows.Forms.MenuItem()
        Me.mnuFeedback = New System.Windows.Forms.MenuItem()
        Me.mnuHelp = New System.Windows.Forms.MenuItem()
        Me.mnuHelpGettingStarted = New System.Windows.Forms.MenuItem()
        Me.mnuAEHelp = New System.Windows.Forms.MenuItem()
        Me.mnuViewSeperator7 = New System.Windows.Forms.MenuItem()
        Me.mnuActivationStatus = New System.Windows.Forms.MenuItem()
        Me.mnuCheckforUpdates = New System.Windows.Forms.MenuItem()
        Me.mnuSpace8 = New System.Windows.Forms.MenuItem()
        Me.mnuSupportHome = New System.Windows.Forms.MenuItem()
        Me.mnuFAQs = New System.Windows.Forms.MenuItem()
        Me.mnuSpace9 = New System.Windows.Forms.MenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem()
        Me.cmMapScope = New System.Windows.Forms.ContextMenu()
        Me.mnuEditInMappingEdition = New System.Windows.Forms.MenuItem()
        Me.mnuPrintInMappingEdition = New System.Windows.Forms.MenuItem()
        Me.mnuRemoveFromList = New System.Windows.Forms.MenuItem()
        Me.tabpageControlAndReview = New System.Windows.Forms.TabPage()
        Me.lblFileToEdit = New System.Windows.Forms.Label()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtReviewer = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.chkPasswordProtectMap = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.grpPasswordSettings = New System.Windows.Forms.GroupBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtEmailRequestPasswordAddress = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtPlannedReviewer = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.numReviewPeriod = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.tbbBackReports = New System.Windows.Forms.ToolBarButton()
        Me.tbbForwardReports = New System.Windows.Forms.ToolBarButton()
        Me.tbbStopReports = New System.Windows.Forms.ToolBarButton()
        Me.tbbRefreshReports = New System.Windows.Forms.ToolBarButton()
        Me.tbbHomeReports = New System.Windows.Forms.ToolBarButton()
        Me.tbbSearchReports = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton1Reports = New System.Windows.Forms.ToolBarButton()
        Me.tbbPrintReports = New System.Windows.Forms.ToolBarButton()
        Me.tbbPrintPreviewReports = New System.Windows.Forms.ToolBarButton()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.sbpFiles = New System.Windows.Forms.StatusBarPanel()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.timTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.pnlToolbar = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.pnlImportProperties = New System.Windows.Forms.Panel()
        Me.imgImportProperties = New System.Windows.Forms.PictureBox()
        Me.imgImportPropertiesDown = New System.Windows.Forms.PictureBox()
        Me.imgImportPropertiesOver = New System.Windows.Forms.PictureBox()
        Me.imgImportPropertiesDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlImportFromVSDVisio = New System.Windows.Forms.Panel()
        Me.imgImportFromVSDVisio = New System.Windows.Forms.PictureBox()
        Me.imgImportFromVSDVisioOver = New System.Windows.Forms.PictureBox()
        Me.imgImportFromVSDVisioDown = New System.Windows.Forms.PictureBox()
        Me.imgImportFromVSDVisioDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlImportFromXMLExcel = New System.Windows.Forms.Panel()
        Me.imgImportFromXMLExcel = New System.Windows.Forms.PictureBox()
        Me.imgImportFromXMLExcelDown = New System.Windows.Forms.PictureBox()
        Me.imgImportFromXMLExcelOver = New System.Windows.Forms.PictureBox()
        Me.imgImportFromExcelDown = New System.Windows.Forms.PictureBox()
        Me.imgImportFromXMLExcelDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlImportFromXMLCatalogue = New System.Windows.Forms.Panel()
        Me.imgImportFromXMLCatalogue = New System.Windows.Forms.PictureBox()
        Me.imgImportfromXMLCatalogueOver = New System.Windows.Forms.PictureBox()
        Me.imgImportFromXMLCatalogueDown = New System.Windows.Forms.PictureBox()
        Me.imgImportFromXMLCatalogueDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlExportToVisio = New System.Windows.Forms.Panel()
        Me.imgExportToVisio = New System.Windows.Forms.PictureBox()
        Me.imgExportToVisioOver = New System.Windows.Forms.PictureBox()
        Me.imgExportToVisioDown = New System.Windows.Forms.PictureBox()
        Me.imgExportToVisioDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlExportToSingleExcel = New System.Windows.Forms.Panel()
        Me.imgExportToSingleExcel = New System.Windows.Forms.PictureBox()
        Me.imgExportToSingleExcelOver = New System.Windows.Forms.PictureBox()
        Me.imgExportToSingleExcelDown = New System.Windows.Forms.PictureBox()
        Me.imgExportToSingleExcelDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlExportToMultipleExcel = New System.Windows.Forms.Panel()
        Me.imgExportToMultipleExcel = New System.Windows.Forms.PictureBox()
        Me.imgExportToMultipleExcelOver = New System.Windows.Forms.PictureBox()
        Me.imgExportToMultipleExcelDown = New System.Windows.Forms.PictureBox()
        Me.imgExportToMultipleExcelDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlGeneratePlanningChart = New System.Windows.Forms.Panel()
        Me.imgGeneratePlanningChart = New System.Windows.Forms.PictureBox()
        Me.imgGeneratePlanningChartOver = New System.Windows.Forms.PictureBox()
        Me.imgGeneratePlanningChartDown = New System.Windows.Forms.PictureBox()
        Me.imgGeneratePlanningChartDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlReplaceShapes = New System.Windows.Forms.Panel()
        Me.imgReplaceShapes = New System.Windows.Forms.PictureBox()
        Me.imgReplaceShapesOver = New System.Windows.Forms.PictureBox()
        Me.imgReplaceShapesDown = New System.Windows.Forms.PictureBox()
        Me.imgReplaceShapesDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlNewExcelProcess = New System.Windows.Forms.Panel()
        Me.imgNewExcelProcess = New System.Windows.Forms.PictureBox()
        Me.imgNewExcelProcessOver = New System.Windows.Forms.PictureBox()
        Me.imgNewExcelProcessDown = New System.Windows.Forms.PictureBox()
        Me.imgNewExcelProcessDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlNewVisioProcess = New System.Windows.Forms.Panel()
        Me.imgNewVisioProcess = New System.Windows.Forms.PictureBox()
        Me.imgNewVisioProcessOver = New System.Windows.Forms.PictureBox()
        Me.imgNewVisioProcessDown = New System.Windows.Forms.PictureBox()
        Me.imgNewVisioProcessDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlReplaceData = New System.Windows.Forms.Panel()
        Me.imgReplaceData = New System.Windows.Forms.PictureBox()
        Me.imgReplaceDataOver = New System.Windows.Forms.PictureBox()
        Me.imgReplaceDataDown = New System.Windows.Forms.PictureBox()
        Me.imgReplaceDataDisabled = New System.Windows.Forms.PictureBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.pnlOptions = New System.Windows.Forms.Panel()
        Me.imgOptions = New System.Windows.Forms.PictureBox()
        Me.imgOptionsOver = New System.Windows.Forms.PictureBox()
        Me.imgOptionsDown = New System.Windows.Forms.PictureBox()
        Me.imgOptionsDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlCheckForUpdates = New System.Windows.Forms.Panel()
        Me.imgCheckForUpdates = New System.Windows.Forms.PictureBox()
        Me.imgCheckForUpdatesOver = New System.Windows.Forms.PictureBox()
        Me.imgCheckForUpdatesDown = New System.Windows.Forms.PictureBox()
        Me.imgCheckForUpdatesDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlGenerateNextLevel = New System.Windows.Forms.Panel()
        Me.imgGenerateNextLevel = New System.Windows.Forms.PictureBox()
        Me.imgGenerateNextLevelOver = New System.Windows.Forms.PictureBox()
        Me.imgGenerateNextLevelDown = New System.Windows.Forms.PictureBox()
        Me.imgGenerateNextLevelDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlRefreshOffPageConnectors = New System.Windows.Forms.Panel()
        Me.imgRefreshOffPageConnectors = New System.Windows.Forms.PictureBox()
        Me.imgRefreshOffPageConnectorsOver = New System.Windows.Forms.PictureBox()
        Me.imgRefreshOffPageConnectorsDown = New System.Windows.Forms.PictureBox()
        Me.imgRefreshOffPageConnectorsDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlHelp = New System.Windows.Forms.Panel()
        Me.imgHelp = New System.Windows.Forms.PictureBox()
        Me.imgHelpOver = New System.Windows.Forms.PictureBox()
        Me.imgHelpDown = New System.Windows.Forms.PictureBox()
        Me.imgHelpDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlOtherReport = New System.Windows.Forms.Panel()
        Me.imgOtherReport = New System.Windows.Forms.PictureBox()
        Me.imgOtherReportOver = New System.Windows.Forms.PictureBox()
        Me.imgOtherReportDown = New System.Windows.Forms.PictureBox()
        Me.imgOtherReportDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlReplaceHyperlinks = New System.Windows.Forms.Panel()
        Me.imgReplaceHyperlinks = New System.Windows.Forms.PictureBox()
        Me.imgReplaceHyperlinksOver = New System.Windows.Forms.PictureBox()
        Me.imgReplaceHyperlinksDown = New System.Windows.Forms.PictureBox()
        Me.imgReplaceHyperlinksDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlMappingOptions = New System.Windows.Forms.Panel()
        Me.imgMappingOptions = New System.Windows.Forms.PictureBox()
        Me.imgMappingOptionsOver = New System.Windows.Forms.PictureBox()
        Me.imgMappingOptionsDown = New System.Windows.Forms.PictureBox()
        Me.imgMappingOptionsDisabled = New System.Windows.Forms.PictureBox()
        Me._lblDividerDarkGrey2 = New System.Windows.Forms.Label()
        Me._lblDividerWhite2 = New System.Windows.Forms.Label()
        Me._lblDividerDarkGrey1 = New System.Windows.Forms.Label()
        Me._lblDividerWhite1 = New System.Windows.Forms.Label()
        Me.pnlExportToProject = New System.Windows.Forms.Panel()
        Me.imgExportToProject = New System.Windows.Forms.PictureBox()
        Me.imgExportToProjectOver = New System.Windows.Forms.PictureBox()
        Me.imgExportToProjectDown = New System.Windows.Forms.PictureBox()
        Me.imgExportToProjectDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlExportToXMLCatalogue = New System.Windows.Forms.Panel()
        Me.imgExportToXMLCatalogue = New System.Windows.Forms.PictureBox()
        Me.imgExportToXMLCatalogueOver = New System.Windows.Forms.PictureBox()
        Me.imgExportToXMLCatalogueDown = New System.Windows.Forms.PictureBox()
        Me.imgExportToXMLCatalogueDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlExportToHTML = New System.Windows.Forms.Panel()
        Me.imgExportToHTML = New System.Windows.Forms.PictureBox()
        Me.imgExportToHTMLOver = New System.Windows.Forms.PictureBox()
        Me.imgExportToHTMLDown = New System.Windows.Forms.PictureBox()
        Me.imgExportToHTMLDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlExportToDataBase = New System.Windows.Forms.Panel()
        Me.imgExportToDataBase = New System.Windows.Forms.PictureBox()
        Me.imgExportToDataBaseOver = New System.Windows.Forms.PictureBox()
        Me.imgExportToDataBaseDown = New System.Windows.Forms.PictureBox()
        Me.imgExportToDataBaseDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlExportToXMLHierarchy = New System.Windows.Forms.Panel()
        Me.imgExportToXMLHierarchy = New System.Windows.Forms.PictureBox()
        Me.imgExportToXMLHierarchyOver = New System.Windows.Forms.PictureBox()
        Me.imgExportToXMLHierarchyDown = New System.Windows.Forms.PictureBox()
        Me.imgExportToXMLHierarchyDisabled = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.pnlGenerateProcessHierarchy = New System.Windows.Forms.Panel()
        Me.imgGenerateProcessHierarchy = New System.Windows.Forms.PictureBox()
        Me.imgGenerateProcessHierarchyOver = New System.Windows.Forms.PictureBox()
        Me.imgGenerateProcessHierarchyDown = New System.Windows.Forms.PictureBox()
        Me.imgGenerateProcessHierarchyDisabled = New System.Windows.Forms.PictureBox()
        Me.pnlShortcutsMain = New System.Windows.Forms.Panel()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlMapsList = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabpageProcessingScope = New System.Windows.Forms.TabPage()
        Me.imgLoading = New System.Windows.Forms.PictureBox()
        Me.lvwMaps = New System.Windows.Forms.ListView()
        Me.colHeadPath = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colHeadMapName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colHeadExtension = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colHeadMapSize = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colHeadMapDateModified = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colHeadMapComplexity = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colHeadLoadState = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.splProgress = New System.Windows.Forms.Splitter()
        Me.pnlProgress = New System.Windows.Forms.Panel()
        Me.pnlProgressTextWindows = New System.Windows.Forms.Panel()
        Me.pnlProgressWindow = New System.Windows.Forms.Panel()
        Me.rtxtInformation = New System.Windows.Forms.TextBox()
        Me.txtProgressCaption = New System.Windows.Forms.TextBox()
        Me.splInfoException = New System.Windows.Forms.Splitter()
        Me.pnlExceptionWindow = New System.Windows.Forms.Panel()
        Me.rtxtException = New System.Windows.Forms.TextBox()
        Me.txtExceptionWindowLabel = New System.Windows.Forms.TextBox()
        Me.pnlProgressTop = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCurrentAction = New System.Windows.Forms.Label()
        Me.lblTimeRemaining = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.prgMainProgress = New System.Windows.Forms.ProgressBar()
        Me.pnlShortcuts = New System.Windows.Forms.Panel()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.CmdHelp = New System.Windows.Forms.Button()
        Me.lblPublishedMapViewer = New System.Windows.Forms.Label()
        Me.lblMapControlConsol = New System.Windows.Forms.Label()
        Me.cmdSupportForum = New System.Windows.Forms.Button()
        Me.cmdMapsList = New System.Windows.Forms.Button()
        Me.cmdHTML = New System.Windows.Forms.Button()
        Me.lblSupportForum = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.dlgDataManagerFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.timFileDelete = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.grpPasswordSettings.SuspendLayout()
        CType(Me.numReviewPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlToolbar.SuspendLayout()
        Me.pnlImportProperties.SuspendLayout()
        CType(Me.imgImportProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportPropertiesDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportPropertiesOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportPropertiesDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImportFromVSDVisio.SuspendLayout()
        CType(Me.imgImportFromVSDVisio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportFromVSDVisioOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportFromVSDVisioDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportFromVSDVisioDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImportFromXMLExcel.SuspendLayout()
        CType(Me.imgImportFromXMLExcel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportFromXMLExcelDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportFromXMLExcelOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportFromExcelDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportFromXMLExcelDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImportFromXMLCatalogue.SuspendLayout()
        CType(Me.imgImportFromXMLCatalogue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportfromXMLCatalogueOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportFromXMLCatalogueDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgImportFromXMLCatalogueDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportToVisio.SuspendLayout()
        CType(Me.imgExportToVisio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToVisioOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToVisioDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToVisioDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportToSingleExcel.SuspendLayout()
        CType(Me.imgExportToSingleExcel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToSingleExcelOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToSingleExcelDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToSingleExcelDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportToMultipleExcel.SuspendLayout()
        CType(Me.imgExportToMultipleExcel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToMultipleExcelOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToMultipleExcelDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToMultipleExcelDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGeneratePlanningChart.SuspendLayout()
        CType(Me.imgGeneratePlanningChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgGeneratePlanningChartOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgGeneratePlanningChartDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgGeneratePlanningChartDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReplaceShapes.SuspendLayout()
        CType(Me.imgReplaceShapes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgReplaceShapesOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgReplaceShapesDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgReplaceShapesDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlNewExcelProcess.SuspendLayout()
        CType(Me.imgNewExcelProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgNewExcelProcessOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgNewExcelProcessDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgNewExcelProcessDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlNewVisioProcess.SuspendLayout()
        CType(Me.imgNewVisioProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgNewVisioProcessOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgNewVisioProcessDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgNewVisioProcessDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReplaceData.SuspendLayout()
        CType(Me.imgReplaceData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgReplaceDataOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgReplaceDataDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgReplaceDataDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOptions.SuspendLayout()
        CType(Me.imgOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgOptionsOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgOptionsDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgOptionsDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCheckForUpdates.SuspendLayout()
        CType(Me.imgCheckForUpdates, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgCheckForUpdatesOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgCheckForUpdatesDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgCheckForUpdatesDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGenerateNextLevel.SuspendLayout()
        CType(Me.imgGenerateNextLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgGenerateNextLevelOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgGenerateNextLevelDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgGenerateNextLevelDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRefreshOffPageConnectors.SuspendLayout()
        CType(Me.imgRefreshOffPageConnectors, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgRefreshOffPageConnectorsOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgRefreshOffPageConnectorsDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgRefreshOffPageConnectorsDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHelp.SuspendLayout()
        CType(Me.imgHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgHelpOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgHelpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgHelpDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOtherReport.SuspendLayout()
        CType(Me.imgOtherReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgOtherReportOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgOtherReportDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgOtherReportDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReplaceHyperlinks.SuspendLayout()
        CType(Me.imgReplaceHyperlinks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgReplaceHyperlinksOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgReplaceHyperlinksDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgReplaceHyperlinksDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMappingOptions.SuspendLayout()
        CType(Me.imgMappingOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgMappingOptionsOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgMappingOptionsDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgMappingOptionsDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportToProject.SuspendLayout()
        CType(Me.imgExportToProject, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToProjectOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToProjectDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToProjectDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportToXMLCatalogue.SuspendLayout()
        CType(Me.imgExportToXMLCatalogue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToXMLCatalogueOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToXMLCatalogueDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToXMLCatalogueDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportToHTML.SuspendLayout()
        CType(Me.imgExportToHTML, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToHTMLOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToHTMLDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToHTMLDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportToDataBase.SuspendLayout()
        CType(Me.imgExportToDataBase, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToDataBaseOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToDataBaseDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToDataBaseDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportToXMLHierarchy.SuspendLayout()
        CType(Me.imgExportToXMLHierarchy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToXMLHierarchyOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToXMLHierarchyDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgExportToXMLHierarchyDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGenerateProcessHierarchy.SuspendLayout()
        CType(Me.imgGenerateProcessHierarchy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgGenerateProcessHierarchyOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgGenerateProcessHierarchyDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgGenerateProcessHierarchyDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlShortcutsMain.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlMapsList.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabpageProcessingScope.SuspendLayout()
        CType(Me.imgLoading, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProgress.SuspendLayout()
        Me.pnlProgressTextWindows.SuspendLayout()
        Me.pnlProgressWindow.SuspendLayout()
        Me.pnlExceptionWindow.SuspendLayout()
        Me.pnlProgressTop.SuspendLayout()
        Me.pnlShortcuts.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuTools, Me.mnuMultiMap, Me.mnuProcessMetrics, Me.mnuDataManagers, Me.mnuReports, Me.mnuFeedback, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewSeperator1, Me.mnuNewProcess, Me.mnuNewExcel, Me.MenuItem11, Me.mnuFileSaveSelected, Me.mnuFileSaveAll, Me.MenuItem1, Me.mnuFileEnableInSelected, Me.mnuFileEnableInAll, Me.mnuGenerateMatchingRules, Me.MenuItem7, Me.mnuFileExit})
        Me.mnuFile.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuFile.Text = "file"
        '
        'mnuViewSeperator1
        '
        Me.mnuViewSeperator1.Index = 0
        Me.mnuViewSeperator1.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuViewSeperator1.Text = "-"
        Me.mnuViewSeperator1.Visible = False
        '
        'mnuNewProcess
        '
        Me.mnuNewProcess.Index = 1
        Me.mnuNewProcess.Text = "New &Visio Process Map"
        '
        'mnuNewExcel
        '
        Me.mnuNewExcel.Index = 2
        Me.mnuNewExcel.Text = "New &Excel Process Map"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 3
        Me.MenuItem11.Text = "-"
        '
        'mnuFileSaveSelected
        '
        Me.mnuFileSaveSelected.Index = 4
        Me.mnuFileSaveSelected.Text = "&Save Selected Maps in Visio"
        Me.mnuFileSaveSelected.Visible = False
        '
        'mnuFileSaveAll
        '
        Me.mnuFileSaveAll.Index = 5
        Me.mnuFileSaveAll.Text = "Save &All Maps in Visio"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 6
        Me.MenuItem1.Text = "-"
        '
        'mnuFileEnableInSelected
        '
        Me.mnuFileEnableInSelected.Index = 7
        Me.mnuFileEnableInSelected.Text = "Enable Renvarex in Selected Maps"
        '
        'mnuFileEnableInAll
        '
        Me.mnuFileEnableInAll.Index = 8
        Me.mnuFileEnableInAll.Text = "Enable Renvarex in All Maps"
        '
        'mnuGenerateMatchingRules
        '
        Me.mnuGenerateMatchingRules.Index = 9
        Me.mnuGenerateMatchingRules.Text = "Generate Matching Rules File..."
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 10
        Me.MenuItem7.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 11
        Me.mnuFileExit.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuFileExit.Text = "exit"
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditReplaceHyperlink, Me.mnuEditReplaceData, Me.mnuEditReplaceShape, Me.mnuEditSeparator1, Me.mnuSelectAll, Me.mnuEditLoadAll, Me.mnuEditUnloadAll})
        Me.mnuEdit.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuEdit.Text = "edit"
        '
        'mnuEditReplaceHyperlink
        '
        Me.mnuEditReplaceHyperlink.Index = 0
        Me.mnuEditReplaceHyperlink.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuEditReplaceHyperlink.Text = "replace hyperlink"
        '
        'mnuEditReplaceData
        '
        Me.mnuEditReplaceData.Index = 1
        Me.mnuEditReplaceData.Text = "replace data"
        '
        'mnuEditReplaceShape
        '
        Me.mnuEditReplaceShape.Index = 2
        Me.mnuEditReplaceShape.Text = "replace shape"
        Me.mnuEditReplaceShape.Visible = False
        '
        'mnuEditSeparator1
        '
        Me.mnuEditSeparator1.Index = 3
        Me.mnuEditSeparator1.Text = "-"
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Index = 4
        Me.mnuSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.mnuSelectAll.Text = "select all"
        '
        'mnuEditLoadAll
        '
        Me.mnuEditLoadAll.Index = 5
        Me.mnuEditLoadAll.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.mnuEditLoadAll.Text = "&Load All"
        '
        'mnuEditUnloadAll
        '
        Me.mnuEditUnloadAll.Index = 6
        Me.mnuEditUnloadAll.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.mnuEditUnloadAll.Text = "&Unload All"
        '
        'mnuView
        '
        Me.mnuView.Index = 2
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewRefresh})
        Me.mnuView.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuView.Text = "view"
        '
        'mnuViewRefresh
        '
        Me.mnuViewRefresh.Index = 0
        Me.mnuViewRefresh.Text = "refresh"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 3
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolsOption, Me.mnuMappingOptions, Me.MenuItem5, Me.mnuToolsRunTaskFile, Me.mnuToolsRepeatLastTaskSet, Me.sepTaskSet, Me.mnuToolsPreviewRetainedHTML, Me.mnuVSTMUpgradeDivider, Me.mnuVSTMUpgrade, Me.mnuToolsUnlockDivider, Me.mnuToolsUnlock, Me.mnuToolsFixStencils})
        Me.mnuTools.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuTools.Text = "tools"
        '
        'mnuToolsOption
        '
        Me.mnuToolsOption.Index = 0
        Me.mnuToolsOption.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuToolsOption.Text = "option"
        '
        'mnuMappingOptions
        '
        Me.mnuMappingOptions.Index = 1
        Me.mnuMappingOptions.Text = "Mapping Options ..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "-"
        '
        'mnuToolsRunTaskFile
        '
        Me.mnuToolsRunTaskFile.Index = 3
        Me.mnuToolsRunTaskFile.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.mnuToolsRunTaskFile.Text = "run task set"
        '
        'mnuToolsRepeatLastTaskSet
        '
        Me.mnuToolsRepeatLastTaskSet.Index = 4
        Me.mnuToolsRepeatLastTaskSet.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuToolsRepeatLastTaskSet.Text = "Repeat Run of &Last Task Set"
        '
        'sepTaskSet
        '
        Me.sepTaskSet.Index = 5
        Me.sepTaskSet.Text = "-"
        '
        'mnuToolsPreviewRetainedHTML
        '
        Me.mnuToolsPreviewRetainedHTML.Index = 6
        Me.mnuToolsPreviewRetainedHTML.Text = "Preview Retained HTML"
        '
        'mnuVSTMUpgradeDivider
        '
        Me.mnuVSTMUpgradeDivider.Index = 7
        Me.mnuVSTMUpgradeDivider.Text = "-"
        '
        'mnuVSTMUpgrade
        '
        Me.mnuVSTMUpgrade.Index = 8
        Me.mnuVSTMUpgrade.Text = "Upgrade &template to Visio 2013-2016 VSTM"
        '
        'mnuToolsUnlockDivider
        '
        Me.mnuToolsUnlockDivider.Index = 9
        Me.mnuToolsUnlockDivider.Text = "-"
        '
        'mnuToolsUnlock
        '
        Me.mnuToolsUnlock.Index = 10
        Me.mnuToolsUnlock.Text = "&Unlock Selected Maps Pending Approval"
        '
        'mnuToolsFixStencils
        '
        Me.mnuToolsFixStencils.Index = 11
        Me.mnuToolsFixStencils.Text = "Re-attach Stencils"
        '
        'mnuMultiMap
        '
        Me.mnuMultiMap.Index = 4
        Me.mnuMultiMap.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMultiMapRefresh, Me.mnuDeleteallOffPageConnectors, Me.mnuRefreshLevels, Me.MenuItem4, Me.mnuGenerateNextLevel, Me.mnuGenerateProcessHierarchy, Me.mnuGenerateE2E, Me.mnuGeneratePlanningChart, Me.mnuViewSeperator3, Me.mnuExport, Me.mnuImport, Me.mnuUpgradeSeperator, Me.mnuVSDMUpgrade})
        Me.mnuMultiMap.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuMultiMap.Text = "multi map"
        '
        'mnuMultiMapRefresh
        '
        Me.mnuMultiMapRefresh.Index = 0
        Me.mnuMultiMapRefresh.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuMultiMapRefresh.Text = "refresh off-page connectors"
        '
        'mnuDeleteallOffPageConnectors
        '
        Me.mnuDeleteallOffPageConnectors.Index = 1
        Me.mnuDeleteallOffPageConnectors.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuDeleteallOffPageConnectors.Text = "delete all &off-page connectors"
        '
        'mnuRefreshLevels
        '
        Me.mnuRefreshLevels.Index = 2
        Me.mnuRefreshLevels.Text = "Refresh &Levels"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "-"
        '
        'mnuGenerateNextLevel
        '
        Me.mnuGenerateNextLevel.Index = 4
        Me.mnuGenerateNextLevel.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuGenerateNextLevel.Text = "generate next level wizard"
        '
        'mnuGenerateProcessHierarchy
        '
        Me.mnuGenerateProcessHierarchy.Index = 5
        Me.mnuGenerateProcessHierarchy.Text = "Ge&nerate Process Hierarchy"
        '
        'mnuGenerateE2E
        '
        Me.mnuGenerateE2E.Index = 6
        Me.mnuGenerateE2E.Text = "Generate End-to-End &Diagram"
        '
        'mnuGeneratePlanningChart
        '
        Me.mnuGeneratePlanningChart.Index = 7
        Me.mnuGeneratePlanningChart.Text = "Generate &Planning Chart"
        '
        'mnuViewSeperator3
        '
        Me.mnuViewSeperator3.Index = 8
        Me.mnuViewSeperator3.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuViewSeperator3.Text = "-"
        '
        'mnuExport
        '
        Me.mnuExport.Index = 9
        Me.mnuExport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDatabase, Me.mnuHTMLWizard, Me.MenuItem9, Me.mnuXMLHierarchy, Me.mnuXMLCatalogue, Me.MenuItem10, Me.mnuProjectXML, Me.mnuExcelXML, Me.mnuSingleExcelXML, Me.MenuItem2, Me.mnuVisioVSD})
        Me.mnuExport.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuExport.Text = "export"
        '
        'mnuDatabase
        '
        Me.mnuDatabase.Index = 0
        Me.mnuDatabase.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuDatabase.Text = "database wizard"
        '
        'mnuHTMLWizard
        '
        Me.mnuHTMLWizard.Index = 1
        Me.mnuHTMLWizard.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuHTMLWizard.Text = "html wizard"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 2
        Me.MenuItem9.Text = "-"
        '
        'mnuXMLHierarchy
        '
        Me.mnuXMLHierarchy.Index = 3
        Me.mnuXMLHierarchy.Text = "process navigator xml hierarchy"
        '
        'mnuXMLCatalogue
        '
        Me.mnuXMLCatalogue.Index = 4
        Me.mnuXMLCatalogue.Text = "process navigator xml catalogue"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 5
        Me.MenuItem10.Text = "-"
        '
        'mnuProjectXML
        '
        Me.mnuProjectXML.Index = 6
        Me.mnuProjectXML.Text = "microsoft office project xml"
        '
        'mnuExcelXML
        '
        Me.mnuExcelXML.Index = 7
        Me.mnuExcelXML.Text = "multiple microsoft office excel files"
        '
        'mnuSingleExcelXML
        '
        Me.mnuSingleExcelXML.Index = 8
        Me.mnuSingleExcelXML.Text = "single microsoft office excel file"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 9
        Me.MenuItem2.Text = "-"
        '
        'mnuVisioVSD
        '
        Me.mnuVisioVSD.Index = 10
        Me.mnuVisioVSD.Text = "Microsoft Office Visio VSD Files"
        '
        'mnuImport
        '
        Me.mnuImport.Index = 10
        Me.mnuImport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuGenerateMapsFromXMLCatalogue2, Me.mnuRefreshExcelFiles, Me.mnuRefreshVSDFiles})
        Me.mnuImport.Text = "import"
        '
        'mnuGenerateMapsFromXMLCatalogue2
        '
        Me.mnuGenerateMapsFromXMLCatalogue2.Index = 0
        Me.mnuGenerateMapsFromXMLCatalogue2.Text = "generate maps from an xml catalogue"
        '
        'mnuRefreshExcelFiles
        '
        Me.mnuRefreshExcelFiles.Index = 1
        Me.mnuRefreshExcelFiles.Text = "generate maps from excel files"
        '
        'mnuRefreshVSDFiles
        '
        Me.mnuRefreshVSDFiles.Index = 2
        Me.mnuRefreshVSDFiles.Text = "generate maps from visio vsd files"
        '
        'mnuUpgradeSeperator
        '
        Me.mnuUpgradeSeperator.Index = 11
        Me.mnuUpgradeSeperator.Text = "-"
        '
        'mnuVSDMUpgrade
        '
        Me.mnuVSDMUpgrade.Index = 12
        Me.mnuVSDMUpgrade.Text = "&Upgrade maps to Visio 2013-2016 VSDM"
        '
        'mnuProcessMetrics
        '
        Me.mnuProcessMetrics.Index = 5
        Me.mnuProcessMetrics.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPMPSR, Me.mnuPMPCR, Me.mnuPMPTR, Me.MenuItem3, Me.MenuItem12, Me.MenuItem16, Me.MenuItem13})
        Me.mnuProcessMetrics.Text = "&Process Metrics"
        '
        'mnuPMPSR
        '
        Me.mnuPMPSR.Index = 0
        Me.mnuPMPSR.Text = "Generate Process &Status Report"
        '
        'mnuPMPCR
        '
        Me.mnuPMPCR.Index = 1
        Me.mnuPMPCR.Text = "Generate Process &Comparison Report"
        '
        'mnuPMPTR
        '
        Me.mnuPMPTR.Index = 2
        Me.mnuPMPTR.Text = "Generate Process &Transformation Report"
        Me.mnuPMPTR.Visible = False
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 3
        Me.MenuItem3.Text = "-"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 4
        Me.MenuItem12.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPMDPDisplay, Me.mnuPMDPInvisible, Me.mnuPMDPDelete})
        Me.MenuItem12.Text = "&Display Properties"
        '
        'mnuPMDPDisplay
        '
        Me.mnuPMDPDisplay.Index = 0
        Me.mnuPMDPDisplay.Text = "&Display"
        '
        'mnuPMDPInvisible
        '
        Me.mnuPMDPInvisible.Index = 1
        Me.mnuPMDPInvisible.Text = "Make &Invisible"
        '
        'mnuPMDPDelete
        '
        Me.mnuPMDPDelete.Index = 2
        Me.mnuPMDPDelete.Text = "Dele&te"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 5
        Me.MenuItem16.Text = "-"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 6
        Me.MenuItem13.Text = "Save Default Process &Metrics File..."
        '
        'mnuDataManagers
        '
        Me.mnuDataManagers.Index = 6
        Me.mnuDataManagers.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCreateDataManager, Me.mnuEditDataManager, Me.MenuItem8, Me.MenuItem6, Me.mnuSynchroniseAllDataManagers})
        Me.mnuDataManagers.Text = "&Data Managers"
        Me.mnuDataManagers.Visible = False
        '
        'mnuCreateDataManager
        '
        Me.mnuCreateDataManager.Index = 0
        Me.mnuCreateDataManager.Text = "&Create New Data Manager..."
        '
        'mnuEditDataManager
        '
        Me.mnuEditDataManager.Index = 1
        Me.mnuEditDataManager.Text = "&Edit Existing Data Manager Settings..."
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 2
        Me.MenuItem8.Text = "&Synchronise..."
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "-"
        '
        'mnuSynchroniseAllDataManagers
        '
        Me.mnuSynchroniseAllDataManagers.Index = 4
        Me.mnuSynchroniseAllDataManagers.Text = "Synchronise &All Data Managers"
        '
        'mnuReports
        '
        Me.mnuReports.Index = 7
        Me.mnuReports.Text = "Reports"
        '
        'mnuFeedback
        '
        Me.mnuFeedback.Index = 8
        Me.mnuFeedback.Text = "Feedback"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 9
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpGettingStarted, Me.mnuAEHelp, Me.mnuViewSeperator7, Me.mnuActivationStatus, Me.mnuCheckforUpdates, Me.mnuSpace8, Me.mnuSupportHome, Me.mnuFAQs, Me.mnuSpace9, Me.mnuHelpAbout})
        Me.mnuHelp.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuHelp.Text = "help"
        '
        'mnuHelpGettingStarted
        '
        Me.mnuHelpGettingStarted.Index = 0
        Me.mnuHelpGettingStarted.Text = "&Getting Started Guide"
        '
        'mnuAEHelp
        '
        Me.mnuAEHelp.Index = 1
        Me.mnuAEHelp.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuAEHelp.Text = "process navigator help"
        '
        'mnuViewSeperator7
        '
        Me.mnuViewSeperator7.Index = 2
        Me.mnuViewSeperator7.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuViewSeperator7.Text = "-"
        '
        'mnuActivationStatus
        '
        Me.mnuActivationStatus.Index = 3
        Me.mnuActivationStatus.Text = "activation status"
        '
        'mnuCheckforUpdates
        '
        Me.mnuCheckforUpdates.Index = 4
        Me.mnuCheckforUpdates.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuCheckforUpdates.Text = "check for updates"
        '
        'mnuSpace8
        '
        Me.mnuSpace8.Index = 5
        Me.mnuSpace8.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSpace8.Text = "-"
        '
        'mnuSupportHome
        '
        Me.mnuSupportHome.Index = 6
        Me.mnuSupportHome.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSupportHome.Text = "support home"
        '
        'mnuFAQs
        '
        Me.mnuFAQs.Index = 7
        Me.mnuFAQs.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuFAQs.Text = "faqs"
        '
        'mnuSpace9
        '
        Me.mnuSpace9.Index = 8
        Me.mnuSpace9.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuSpace9.Text = "-"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 9
        Me.mnuHelpAbout.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.mnuHelpAbout.Text = "about Process Navigator"
        '
        'cmMapScope
        '
        Me.cmMapScope.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditInMappingEdition, Me.mnuPrintInMappingEdition, Me.mnuRemoveFromList})
        '
        'mnuEditInMappingEdition
        '
        Me.mnuEditInMappingEdition.Index = 0
        Me.mnuEditInMappingEdition.Text = "edit in Visio"
        '
        'mnuPrintInMappingEdition
        '
        Me.mnuPrintInMappingEdition.Index = 1
        Me.mnuPrintInMappingEdition.Text = "print in Visio"
        '
        'mnuRemoveFromList
        '
        Me.mnuRemoveFromList.Index = 2
        Me.mnuRemoveFromList.Text = "remove from list"
        '
        'tabpageControlAndReview
        '
        Me.tabpageControlAndReview.Location = New System.Drawing.Point(4, 22)
        Me.tabpageControlAndReview.Name = "tabpageControlAndReview"
        Me.tabpageControlAndReview.Size = New System.Drawing.Size(701, 330)
        Me.tabpageControlAndReview.TabIndex = 1
        Me.tabpageControlAndReview.Text = "Control and Review"
        '
        'lblFileToEdit
        '
        Me.lblFileToEdit.Location = New System.Drawing.Point(104, 8)
        Me.lblFileToEdit.Name = "lblFileToEdit"
        Me.lblFileToEdit.Size = New System.Drawing.Size(584, 24)
        Me.lblFileToEdit.TabIndex = 6
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage1)
        Me.TabControl2.Controls.Add(Me.TabPage2)
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Controls.Add(Me.TabPage5)
        Me.TabControl2.Controls.Add(Me.TabPage6)
        Me.TabControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl2.HotTrack = True
        Me.TabControl2.Location = New System.Drawing.Point(0, 0)
        Me.TabControl2.Multiline = True
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(701, 330)
        Me.TabControl2.TabIndex = 7
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.txtReviewer)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(693, 304)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Review and Approval"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(24, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 23)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Reviewer"
        '
        'txtReviewer
        '
        Me.txtReviewer.Location = New System.Drawing.Point(128, 104)
        Me.txtReviewer.Name = "txtReviewer"
        Me.txtReviewer.Size = New System.Drawing.Size(160, 20)
        Me.txtReviewer.TabIndex = 5
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(693, 304)
        Me.TabPage2.TabIndex = 5
        Me.TabPage2.Text = "Audit Trail"
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(693, 304)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Alerts"
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(693, 304)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Change History"
        '
        'TabPage5
        '
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(693, 304)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Analyst Commentary"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.chkPasswordProtectMap)
        Me.TabPage6.Controls.Add(Me.Label7)
        Me.TabPage6.Controls.Add(Me.grpPasswordSettings)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(693, 304)
        Me.TabPage6.TabIndex = 6
        Me.TabPage6.Text = "Document Control"
        '
        'chkPasswordProtectMap
        '
        Me.chkPasswordProtectMap.Location = New System.Drawing.Point(24, 72)
        Me.chkPasswordProtectMap.Name = "chkPasswordProtectMap"
        Me.chkPasswordProtectMap.Size = New System.Drawing.Size(144, 24)
        Me.chkPasswordProtectMap.TabIndex = 3
        Me.chkPasswordProtectMap.Text = "Password Protect Map"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(352, 32)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "To prevent this file being edited, specify an access password below."
        '
        'grpPasswordSettings
        '
        Me.grpPasswordSettings.Controls.Add(Me.txtPassword)
        Me.grpPasswordSettings.Controls.Add(Me.Label8)
        Me.grpPasswordSettings.Controls.Add(Me.txtEmailRequestPasswordAddress)
        Me.grpPasswordSettings.Controls.Add(Me.Label9)
        Me.grpPasswordSettings.Enabled = False
        Me.grpPasswordSettings.Location = New System.Drawing.Point(24, 112)
        Me.grpPasswordSettings.Name = "grpPasswordSettings"
        Me.grpPasswordSettings.Size = New System.Drawing.Size(456, 112)
        Me.grpPasswordSettings.TabIndex = 6
        Me.grpPasswordSettings.TabStop = False
        Me.grpPasswordSettings.Text = "Document Access"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(200, 32)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(216, 20)
        Me.txtPassword.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(24, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 23)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Password"
        '
        'txtEmailRequestPasswordAddress
        '
        Me.txtEmailRequestPasswordAddress.Location = New System.Drawing.Point(200, 72)
        Me.txtEmailRequestPasswordAddress.Name = "txtEmailRequestPasswordAddress"
        Me.txtEmailRequestPasswordAddress.Size = New System.Drawing.Size(216, 20)
        Me.txtEmailRequestPasswordAddress.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(24, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(152, 40)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "E-mail Address to Request Password"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 23)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Planned Reviewer"
        '
        'txtPlannedReviewer
        '
        Me.txtPlannedReviewer.Location = New System.Drawing.Point(168, 128)
        Me.txtPlannedReviewer.Name = "txtPlannedReviewer"
        Me.txtPlannedReviewer.Size = New System.Drawing.Size(152, 20)
        Me.txtPlannedReviewer.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 23)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Review Period (months)"
        '
        'numReviewPeriod
        '
        Me.numReviewPeriod.Location = New System.Drawing.Point(168, 80)
        Me.numReviewPeriod.Name = "numReviewPeriod"
        Me.numReviewPeriod.Size = New System.Drawing.Size(56, 20)
        Me.numReviewPeriod.TabIndex = 4
        Me.numReviewPeriod.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Next Review Date:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Date"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList.Images.SetKeyName(0, "")
        Me.imgList.Images.SetKeyName(1, "")
        Me.imgList.Images.SetKeyName(2, "")
        Me.imgList.Images.SetKeyName(3, "")
        Me.imgList.Images.SetKeyName(4, "")
        Me.imgList.Images.SetKeyName(5, "")
        Me.imgList.Images.SetKeyName(6, "")
        Me.imgList.Images.SetKeyName(7, "")
        '
        'tbbBackReports
        '
        Me.tbbBackReports.ImageIndex = 0
        Me.tbbBackReports.Name = "tbbBackReports"
        Me.tbbBackReports.Tag = "Back"
        '
        'tbbForwardReports
        '
        Me.tbbForwardReports.ImageIndex = 1
        Me.tbbForwardReports.Name = "tbbForwardReports"
        Me.tbbForwardReports.Tag = "Forward"
        '
        'tbbStopReports
        '
        Me.tbbStopReports.ImageIndex = 2
        Me.tbbStopReports.Name = "tbbStopReports"
        Me.tbbStopReports.Tag = "Stop"
        '
        'tbbRefreshReports
        '
        Me.tbbRefreshReports.ImageIndex = 3
        Me.tbbRefreshReports.Name = "tbbRefreshReports"
        Me.tbbRefreshReports.Tag = "Refresh"
        '
        'tbbHomeReports
        '
        Me.tbbHomeReports.ImageIndex = 4
        Me.tbbHomeReports.Name = "tbbHomeReports"
        Me.tbbHomeReports.Tag = "Home"
        '
        'tbbSearchReports
        '
        Me.tbbSearchReports.ImageIndex = 5
        Me.tbbSearchReports.Name = "tbbSearchReports"
        Me.tbbSearchReports.Tag = "Search"
        '
        'ToolBarButton1Reports
        '
        Me.ToolBarButton1Reports.Name = "ToolBarButton1Reports"
        Me.ToolBarButton1Reports.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbPrintReports
        '
        Me.tbbPrintReports.ImageIndex = 6
        Me.tbbPrintReports.Name = "tbbPrintReports"
        Me.tbbPrintReports.Tag = "Print"
        '
        'tbbPrintPreviewReports
        '
        Me.tbbPrintPreviewReports.ImageIndex = 7
        Me.tbbPrintPreviewReports.Name = "tbbPrintPreviewReports"
        Me.tbbPrintPreviewReports.Tag = "PrintPreview"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 603)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpFiles})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(1085, 22)
        Me.StatusBar1.TabIndex = 30
        Me.StatusBar1.Text = "StatusBar1"
        '
        'sbpFiles
        '
        Me.sbpFiles.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbpFiles.Name = "sbpFiles"
        Me.sbpFiles.Text = "Files"
        Me.sbpFiles.Width = 38
        '
        'timTimer
        '
        Me.timTimer.Interval = 500
        '
        'pnlToolbar
        '
        Me.pnlToolbar.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.pnlToolbar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlToolbar.Controls.Add(Me.Label19)
        Me.pnlToolbar.Controls.Add(Me.Label17)
        Me.pnlToolbar.Controls.Add(Me.Label16)
        Me.pnlToolbar.Controls.Add(Me.Label18)
        Me.pnlToolbar.Controls.Add(Me.pnlImportProperties)
        Me.pnlToolbar.Controls.Add(Me.pnlImportFromVSDVisio)
        Me.pnlToolbar.Controls.Add(Me.pnlImportFromXMLExcel)
        Me.pnlToolbar.Controls.Add(Me.pnlImportFromXMLCatalogue)
        Me.pnlToolbar.Controls.Add(Me.pnlExportToVisio)
        Me.pnlToolbar.Controls.Add(Me.pnlExportToSingleExcel)
        Me.pnlToolbar.Controls.Add(Me.pnlExportToMultipleExcel)
        Me.pnlToolbar.Controls.Add(Me.pnlGeneratePlanningChart)
        Me.pnlToolbar.Controls.Add(Me.pnlReplaceShapes)
        Me.pnlToolbar.Controls.Add(Me.pnlNewExcelProcess)
        Me.pnlToolbar.Controls.Add(Me.pnlNewVisioProcess)
        Me.pnlToolbar.Controls.Add(Me.pnlReplaceData)
        Me.pnlToolbar.Controls.Add(Me.Label14)
        Me.pnlToolbar.Controls.Add(Me.Label15)
        Me.pnlToolbar.Controls.Add(Me.pnlOptions)
        Me.pnlToolbar.Controls.Add(Me.pnlCheckForUpdates)
        Me.pnlToolbar.Controls.Add(Me.pnlGenerateNextLevel)
        Me.pnlToolbar.Controls.Add(Me.pnlRefreshOffPageConnectors)
        Me.pnlToolbar.Controls.Add(Me.pnlHelp)
        Me.pnlToolbar.Controls.Add(Me.pnlOtherReport)
        Me.pnlToolbar.Controls.Add(Me.pnlReplaceHyperlinks)
        Me.pnlToolbar.Controls.Add(Me.pnlMappingOptions)
        Me.pnlToolbar.Controls.Add(Me._lblDividerDarkGrey2)
        Me.pnlToolbar.Controls.Add(Me._lblDividerWhite2)
        Me.pnlToolbar.Controls.Add(Me._lblDividerDarkGrey1)
        Me.pnlToolbar.Controls.Add(Me._lblDividerWhite1)
        Me.pnlToolbar.Controls.Add(Me.pnlExportToProject)
        Me.pnlToolbar.Controls.Add(Me.pnlExportToXMLCatalogue)
        Me.pnlToolbar.Controls.Add(Me.pnlExportToHTML)
        Me.pnlToolbar.Controls.Add(Me.pnlExportToDataBase)
        Me.pnlToolbar.Controls.Add(Me.pnlExportToXMLHierarchy)
        Me.pnlToolbar.Controls.Add(Me.Label10)
        Me.pnlToolbar.Controls.Add(Me.Label11)
        Me.pnlToolbar.Controls.Add(Me.Label12)
        Me.pnlToolbar.Controls.Add(Me.Label13)
        Me.pnlToolbar.Controls.Add(Me.pnlGenerateProcessHierarchy)
        Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToolbar.Location = New System.Drawing.Point(0, 0)
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.Size = New System.Drawing.Size(1085, 44)
        Me.pnlToolbar.TabIndex = 33
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Gray
        Me.Label19.Location = New System.Drawing.Point(829, 4)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(1, 32)
        Me.Label19.TabIndex = 60
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(829, 4)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(2, 32)
        Me.Label17.TabIndex = 59
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Gray
        Me.Label16.Location = New System.Drawing.Point(75, 4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(1, 32)
        Me.Label16.TabIndex = 58
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(75, 4)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(2, 32)
        Me.Label18.TabIndex = 57
        '
        'pnlImportProperties
        '
        Me.pnlImportProperties.Controls.Add(Me.imgImportProperties)
        Me.pnlImportProperties.Controls.Add(Me.imgImportPropertiesDown)
        Me.pnlImportProperties.Controls.Add(Me.imgImportPropertiesOver)
        Me.pnlImportProperties.Controls.Add(Me.imgImportPropertiesDisabled)
        Me.pnlImportProperties.Location = New System.Drawing.Point(754, 4)
        Me.pnlImportProperties.Name = "pnlImportProperties"
        Me.pnlImportProperties.Size = New System.Drawing.Size(32, 32)
        Me.pnlImportProperties.TabIndex = 61
        '
        'imgImportProperties
        '
        Me.imgImportProperties.Image = CType(resources.GetObject("imgImportProperties.Image"), System.Drawing.Image)
        Me.imgImportProperties.Location = New System.Drawing.Point(0, 0)
        Me.imgImportProperties.Name = "imgImportProperties"
        Me.imgImportProperties.Size = New System.Drawing.Size(32, 32)
        Me.imgImportProperties.TabIndex = 56
        Me.imgImportProperties.TabStop = False
        '
        'imgImportPropertiesDown
        '
        Me.imgImportPropertiesDown.Image = CType(resources.GetObject("imgImportPropertiesDown.Image"), System.Drawing.Image)
        Me.imgImportPropertiesDown.Location = New System.Drawing.Point(0, 0)
        Me.imgImportPropertiesDown.Name = "imgImportPropertiesDown"
        Me.imgImportPropertiesDown.Size = New System.Drawing.Size(32, 32)
        Me.imgImportPropertiesDown.TabIndex = 56
        Me.imgImportPropertiesDown.TabStop = False
        '
        'imgImportPropertiesOver
        '
        Me.imgImportPropertiesOver.Image = CType(resources.GetObject("imgImportPropertiesOver.Image"), System.Drawing.Image)
        Me.imgImportPropertiesOver.Location = New System.Drawing.Point(0, 0)
        Me.imgImportPropertiesOver.Name = "imgImportPropertiesOver"
        Me.imgImportPropertiesOver.Size = New System.Drawing.Size(32, 32)
        Me.imgImportPropertiesOver.TabIndex = 0
        Me.imgImportPropertiesOver.TabStop = False
        '
        'imgImportPropertiesDisabled
        '
        Me.imgImportPropertiesDisabled.Image = CType(resources.GetObject("imgImportPropertiesDisabled.Image"), System.Drawing.Image)
        Me.imgImportPropertiesDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgImportPropertiesDisabled.Name = "imgImportPropertiesDisabled"
        Me.imgImportPropertiesDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgImportPropertiesDisabled.TabIndex = 56
        Me.imgImportPropertiesDisabled.TabStop = False
        '
        'pnlImportFromVSDVisio
        '
        Me.pnlImportFromVSDVisio.Controls.Add(Me.imgImportFromVSDVisio)
        Me.pnlImportFromVSDVisio.Controls.Add(Me.imgImportFromVSDVisioOver)
        Me.pnlImportFromVSDVisio.Controls.Add(Me.imgImportFromVSDVisioDown)
        Me.pnlImportFromVSDVisio.Controls.Add(Me.imgImportFromVSDVisioDisabled)
        Me.pnlImportFromVSDVisio.Location = New System.Drawing.Point(722, 4)
        Me.pnlImportFromVSDVisio.Name = "pnlImportFromVSDVisio"
        Me.pnlImportFromVSDVisio.Size = New System.Drawing.Size(32, 32)
        Me.pnlImportFromVSDVisio.TabIndex = 55
        '
        'imgImportFromVSDVisio
        '
        Me.imgImportFromVSDVisio.Image = CType(resources.GetObject("imgImportFromVSDVisio.Image"), System.Drawing.Image)
        Me.imgImportFromVSDVisio.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromVSDVisio.Name = "imgImportFromVSDVisio"
        Me.imgImportFromVSDVisio.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromVSDVisio.TabIndex = 56
        Me.imgImportFromVSDVisio.TabStop = False
        '
        'imgImportFromVSDVisioOver
        '
        Me.imgImportFromVSDVisioOver.Image = CType(resources.GetObject("imgImportFromVSDVisioOver.Image"), System.Drawing.Image)
        Me.imgImportFromVSDVisioOver.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromVSDVisioOver.Name = "imgImportFromVSDVisioOver"
        Me.imgImportFromVSDVisioOver.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromVSDVisioOver.TabIndex = 56
        Me.imgImportFromVSDVisioOver.TabStop = False
        '
        'imgImportFromVSDVisioDown
        '
        Me.imgImportFromVSDVisioDown.Image = CType(resources.GetObject("imgImportFromVSDVisioDown.Image"), System.Drawing.Image)
        Me.imgImportFromVSDVisioDown.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromVSDVisioDown.Name = "imgImportFromVSDVisioDown"
        Me.imgImportFromVSDVisioDown.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromVSDVisioDown.TabIndex = 56
        Me.imgImportFromVSDVisioDown.TabStop = False
        '
        'imgImportFromVSDVisioDisabled
        '
        Me.imgImportFromVSDVisioDisabled.Image = CType(resources.GetObject("imgImportFromVSDVisioDisabled.Image"), System.Drawing.Image)
        Me.imgImportFromVSDVisioDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromVSDVisioDisabled.Name = "imgImportFromVSDVisioDisabled"
        Me.imgImportFromVSDVisioDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromVSDVisioDisabled.TabIndex = 0
        Me.imgImportFromVSDVisioDisabled.TabStop = False
        '
        'pnlImportFromXMLExcel
        '
        Me.pnlImportFromXMLExcel.Controls.Add(Me.imgImportFromXMLExcel)
        Me.pnlImportFromXMLExcel.Controls.Add(Me.imgImportFromXMLExcelDown)
        Me.pnlImportFromXMLExcel.Controls.Add(Me.imgImportFromXMLExcelOver)
        Me.pnlImportFromXMLExcel.Controls.Add(Me.imgImportFromExcelDown)
        Me.pnlImportFromXMLExcel.Controls.Add(Me.imgImportFromXMLExcelDisabled)
        Me.pnlImportFromXMLExcel.Location = New System.Drawing.Point(690, 4)
        Me.pnlImportFromXMLExcel.Name = "pnlImportFromXMLExcel"
        Me.pnlImportFromXMLExcel.Size = New System.Drawing.Size(32, 32)
        Me.pnlImportFromXMLExcel.TabIndex = 54
        '
        'imgImportFromXMLExcel
        '
        Me.imgImportFromXMLExcel.Image = CType(resources.GetObject("imgImportFromXMLExcel.Image"), System.Drawing.Image)
        Me.imgImportFromXMLExcel.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromXMLExcel.Name = "imgImportFromXMLExcel"
        Me.imgImportFromXMLExcel.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromXMLExcel.TabIndex = 56
        Me.imgImportFromXMLExcel.TabStop = False
        '
        'imgImportFromXMLExcelDown
        '
        Me.imgImportFromXMLExcelDown.Image = CType(resources.GetObject("imgImportFromXMLExcelDown.Image"), System.Drawing.Image)
        Me.imgImportFromXMLExcelDown.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromXMLExcelDown.Name = "imgImportFromXMLExcelDown"
        Me.imgImportFromXMLExcelDown.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromXMLExcelDown.TabIndex = 55
        Me.imgImportFromXMLExcelDown.TabStop = False
        '
        'imgImportFromXMLExcelOver
        '
        Me.imgImportFromXMLExcelOver.Image = CType(resources.GetObject("imgImportFromXMLExcelOver.Image"), System.Drawing.Image)
        Me.imgImportFromXMLExcelOver.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromXMLExcelOver.Name = "imgImportFromXMLExcelOver"
        Me.imgImportFromXMLExcelOver.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromXMLExcelOver.TabIndex = 55
        Me.imgImportFromXMLExcelOver.TabStop = False
        '
        'imgImportFromExcelDown
        '
        Me.imgImportFromExcelDown.Image = CType(resources.GetObject("imgImportFromExcelDown.Image"), System.Drawing.Image)
        Me.imgImportFromExcelDown.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromExcelDown.Name = "imgImportFromExcelDown"
        Me.imgImportFromExcelDown.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromExcelDown.TabIndex = 55
        Me.imgImportFromExcelDown.TabStop = False
        '
        'imgImportFromXMLExcelDisabled
        '
        Me.imgImportFromXMLExcelDisabled.Image = CType(resources.GetObject("imgImportFromXMLExcelDisabled.Image"), System.Drawing.Image)
        Me.imgImportFromXMLExcelDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromXMLExcelDisabled.Name = "imgImportFromXMLExcelDisabled"
        Me.imgImportFromXMLExcelDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromXMLExcelDisabled.TabIndex = 0
        Me.imgImportFromXMLExcelDisabled.TabStop = False
        '
        'pnlImportFromXMLCatalogue
        '
        Me.pnlImportFromXMLCatalogue.Controls.Add(Me.imgImportFromXMLCatalogue)
        Me.pnlImportFromXMLCatalogue.Controls.Add(Me.imgImportfromXMLCatalogueOver)
        Me.pnlImportFromXMLCatalogue.Controls.Add(Me.imgImportFromXMLCatalogueDown)
        Me.pnlImportFromXMLCatalogue.Controls.Add(Me.imgImportFromXMLCatalogueDisabled)
        Me.pnlImportFromXMLCatalogue.Location = New System.Drawing.Point(658, 4)
        Me.pnlImportFromXMLCatalogue.Name = "pnlImportFromXMLCatalogue"
        Me.pnlImportFromXMLCatalogue.Size = New System.Drawing.Size(32, 32)
        Me.pnlImportFromXMLCatalogue.TabIndex = 53
        '
        'imgImportFromXMLCatalogue
        '
        Me.imgImportFromXMLCatalogue.Image = CType(resources.GetObject("imgImportFromXMLCatalogue.Image"), System.Drawing.Image)
        Me.imgImportFromXMLCatalogue.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromXMLCatalogue.Name = "imgImportFromXMLCatalogue"
        Me.imgImportFromXMLCatalogue.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromXMLCatalogue.TabIndex = 54
        Me.imgImportFromXMLCatalogue.TabStop = False
        '
        'imgImportfromXMLCatalogueOver
        '
        Me.imgImportfromXMLCatalogueOver.Image = CType(resources.GetObject("imgImportfromXMLCatalogueOver.Image"), System.Drawing.Image)
        Me.imgImportfromXMLCatalogueOver.Location = New System.Drawing.Point(0, 0)
        Me.imgImportfromXMLCatalogueOver.Name = "imgImportfromXMLCatalogueOver"
        Me.imgImportfromXMLCatalogueOver.Size = New System.Drawing.Size(32, 32)
        Me.imgImportfromXMLCatalogueOver.TabIndex = 54
        Me.imgImportfromXMLCatalogueOver.TabStop = False
        '
        'imgImportFromXMLCatalogueDown
        '
        Me.imgImportFromXMLCatalogueDown.Image = CType(resources.GetObject("imgImportFromXMLCatalogueDown.Image"), System.Drawing.Image)
        Me.imgImportFromXMLCatalogueDown.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromXMLCatalogueDown.Name = "imgImportFromXMLCatalogueDown"
        Me.imgImportFromXMLCatalogueDown.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromXMLCatalogueDown.TabIndex = 54
        Me.imgImportFromXMLCatalogueDown.TabStop = False
        '
        'imgImportFromXMLCatalogueDisabled
        '
        Me.imgImportFromXMLCatalogueDisabled.Image = CType(resources.GetObject("imgImportFromXMLCatalogueDisabled.Image"), System.Drawing.Image)
        Me.imgImportFromXMLCatalogueDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgImportFromXMLCatalogueDisabled.Name = "imgImportFromXMLCatalogueDisabled"
        Me.imgImportFromXMLCatalogueDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgImportFromXMLCatalogueDisabled.TabIndex = 0
        Me.imgImportFromXMLCatalogueDisabled.TabStop = False
        '
        'pnlExportToVisio
        '
        Me.pnlExportToVisio.Controls.Add(Me.imgExportToVisio)
        Me.pnlExportToVisio.Controls.Add(Me.imgExportToVisioOver)
        Me.pnlExportToVisio.Controls.Add(Me.imgExportToVisioDown)
        Me.pnlExportToVisio.Controls.Add(Me.imgExportToVisioDisabled)
        Me.pnlExportToVisio.Location = New System.Drawing.Point(618, 4)
        Me.pnlExportToVisio.Name = "pnlExportToVisio"
        Me.pnlExportToVisio.Size = New System.Drawing.Size(32, 32)
        Me.pnlExportToVisio.TabIndex = 52
        '
        'imgExportToVisio
        '
        Me.imgExportToVisio.Image = CType(resources.GetObject("imgExportToVisio.Image"), System.Drawing.Image)
        Me.imgExportToVisio.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToVisio.Name = "imgExportToVisio"
        Me.imgExportToVisio.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToVisio.TabIndex = 53
        Me.imgExportToVisio.TabStop = False
        '
        'imgExportToVisioOver
        '
        Me.imgExportToVisioOver.Image = CType(resources.GetObject("imgExportToVisioOver.Image"), System.Drawing.Image)
        Me.imgExportToVisioOver.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToVisioOver.Name = "imgExportToVisioOver"
        Me.imgExportToVisioOver.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToVisioOver.TabIndex = 53
        Me.imgExportToVisioOver.TabStop = False
        '
        'imgExportToVisioDown
        '
        Me.imgExportToVisioDown.Image = CType(resources.GetObject("imgExportToVisioDown.Image"), System.Drawing.Image)
        Me.imgExportToVisioDown.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToVisioDown.Name = "imgExportToVisioDown"
        Me.imgExportToVisioDown.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToVisioDown.TabIndex = 53
        Me.imgExportToVisioDown.TabStop = False
        '
        'imgExportToVisioDisabled
        '
        Me.imgExportToVisioDisabled.Image = CType(resources.GetObject("imgExportToVisioDisabled.Image"), System.Drawing.Image)
        Me.imgExportToVisioDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToVisioDisabled.Name = "imgExportToVisioDisabled"
        Me.imgExportToVisioDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToVisioDisabled.TabIndex = 53
        Me.imgExportToVisioDisabled.TabStop = False
        '
        'pnlExportToSingleExcel
        '
        Me.pnlExportToSingleExcel.Controls.Add(Me.imgExportToSingleExcel)
        Me.pnlExportToSingleExcel.Controls.Add(Me.imgExportToSingleExcelOver)
        Me.pnlExportToSingleExcel.Controls.Add(Me.imgExportToSingleExcelDown)
        Me.pnlExportToSingleExcel.Controls.Add(Me.imgExportToSingleExcelDisabled)
        Me.pnlExportToSingleExcel.Location = New System.Drawing.Point(586, 4)
        Me.pnlExportToSingleExcel.Name = "pnlExportToSingleExcel"
        Me.pnlExportToSingleExcel.Size = New System.Drawing.Size(32, 32)
        Me.pnlExportToSingleExcel.TabIndex = 51
        '
        'imgExportToSingleExcel
        '
        Me.imgExportToSingleExcel.Image = CType(resources.GetObject("imgExportToSingleExcel.Image"), System.Drawing.Image)
        Me.imgExportToSingleExcel.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToSingleExcel.Name = "imgExportToSingleExcel"
        Me.imgExportToSingleExcel.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToSingleExcel.TabIndex = 52
        Me.imgExportToSingleExcel.TabStop = False
        '
        'imgExportToSingleExcelOver
        '
        Me.imgExportToSingleExcelOver.Image = CType(resources.GetObject("imgExportToSingleExcelOver.Image"), System.Drawing.Image)
        Me.imgExportToSingleExcelOver.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToSingleExcelOver.Name = "imgExportToSingleExcelOver"
        Me.imgExportToSingleExcelOver.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToSingleExcelOver.TabIndex = 52
        Me.imgExportToSingleExcelOver.TabStop = False
        '
        'imgExportToSingleExcelDown
        '
        Me.imgExportToSingleExcelDown.Image = CType(resources.GetObject("imgExportToSingleExcelDown.Image"), System.Drawing.Image)
        Me.imgExportToSingleExcelDown.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToSingleExcelDown.Name = "imgExportToSingleExcelDown"
        Me.imgExportToSingleExcelDown.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToSingleExcelDown.TabIndex = 52
        Me.imgExportToSingleExcelDown.TabStop = False
        '
        'imgExportToSingleExcelDisabled
        '
        Me.imgExportToSingleExcelDisabled.Image = CType(resources.GetObject("imgExportToSingleExcelDisabled.Image"), System.Drawing.Image)
        Me.imgExportToSingleExcelDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToSingleExcelDisabled.Name = "imgExportToSingleExcelDisabled"
        Me.imgExportToSingleExcelDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToSingleExcelDisabled.TabIndex = 0
        Me.imgExportToSingleExcelDisabled.TabStop = False
        '
        'pnlExportToMultipleExcel
        '
        Me.pnlExportToMultipleExcel.Controls.Add(Me.imgExportToMultipleExcel)
        Me.pnlExportToMultipleExcel.Controls.Add(Me.imgExportToMultipleExcelOver)
        Me.pnlExportToMultipleExcel.Controls.Add(Me.imgExportToMultipleExcelDown)
        Me.pnlExportToMultipleExcel.Controls.Add(Me.imgExportToMultipleExcelDisabled)
        Me.pnlExportToMultipleExcel.Location = New System.Drawing.Point(554, 4)
        Me.pnlExportToMultipleExcel.Name = "pnlExportToMultipleExcel"
        Me.pnlExportToMultipleExcel.Size = New System.Drawing.Size(32, 32)
        Me.pnlExportToMultipleExcel.TabIndex = 50
        '
        'imgExportToMultipleExcel
        '
        Me.imgExportToMultipleExcel.Image = CType(resources.GetObject("imgExportToMultipleExcel.Image"), System.Drawing.Image)
        Me.imgExportToMultipleExcel.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToMultipleExcel.Name = "imgExportToMultipleExcel"
        Me.imgExportToMultipleExcel.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToMultipleExcel.TabIndex = 51
        Me.imgExportToMultipleExcel.TabStop = False
        '
        'imgExportToMultipleExcelOver
        '
        Me.imgExportToMultipleExcelOver.Image = CType(resources.GetObject("imgExportToMultipleExcelOver.Image"), System.Drawing.Image)
        Me.imgExportToMultipleExcelOver.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToMultipleExcelOver.Name = "imgExportToMultipleExcelOver"
        Me.imgExportToMultipleExcelOver.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToMultipleExcelOver.TabIndex = 51
        Me.imgExportToMultipleExcelOver.TabStop = False
        '
        'imgExportToMultipleExcelDown
        '
        Me.imgExportToMultipleExcelDown.Image = CType(resources.GetObject("imgExportToMultipleExcelDown.Image"), System.Drawing.Image)
        Me.imgExportToMultipleExcelDown.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToMultipleExcelDown.Name = "imgExportToMultipleExcelDown"
        Me.imgExportToMultipleExcelDown.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToMultipleExcelDown.TabIndex = 51
        Me.imgExportToMultipleExcelDown.TabStop = False
        '
        'imgExportToMultipleExcelDisabled
        '
        Me.imgExportToMultipleExcelDisabled.Image = CType(resources.GetObject("imgExportToMultipleExcelDisabled.Image"), System.Drawing.Image)
        Me.imgExportToMultipleExcelDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToMultipleExcelDisabled.Name = "imgExportToMultipleExcelDisabled"
        Me.imgExportToMultipleExcelDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToMultipleExcelDisabled.TabIndex = 0
        Me.imgExportToMultipleExcelDisabled.TabStop = False
        '
        'pnlGeneratePlanningChart
        '
        Me.pnlGeneratePlanningChart.Controls.Add(Me.imgGeneratePlanningChart)
        Me.pnlGeneratePlanningChart.Controls.Add(Me.imgGeneratePlanningChartOver)
        Me.pnlGeneratePlanningChart.Controls.Add(Me.imgGeneratePlanningChartDown)
        Me.pnlGeneratePlanningChart.Controls.Add(Me.imgGeneratePlanningChartDisabled)
        Me.pnlGeneratePlanningChart.Location = New System.Drawing.Point(354, 4)
        Me.pnlGeneratePlanningChart.Name = "pnlGeneratePlanningChart"
        Me.pnlGeneratePlanningChart.Size = New System.Drawing.Size(32, 32)
        Me.pnlGeneratePlanningChart.TabIndex = 49
        '
        'imgGeneratePlanningChart
        '
        Me.imgGeneratePlanningChart.Image = CType(resources.GetObject("imgGeneratePlanningChart.Image"), System.Drawing.Image)
        Me.imgGeneratePlanningChart.Location = New System.Drawing.Point(0, 0)
        Me.imgGeneratePlanningChart.Name = "imgGeneratePlanningChart"
        Me.imgGeneratePlanningChart.Size = New System.Drawing.Size(32, 32)
        Me.imgGeneratePlanningChart.TabIndex = 50
        Me.imgGeneratePlanningChart.TabStop = False
        '
        'imgGeneratePlanningChartOver
        '
        Me.imgGeneratePlanningChartOver.Image = CType(resources.GetObject("imgGeneratePlanningChartOver.Image"), System.Drawing.Image)
        Me.imgGeneratePlanningChartOver.Location = New System.Drawing.Point(0, 0)
        Me.imgGeneratePlanningChartOver.Name = "imgGeneratePlanningChartOver"
        Me.imgGeneratePlanningChartOver.Size = New System.Drawing.Size(32, 32)
        Me.imgGeneratePlanningChartOver.TabIndex = 50
        Me.imgGeneratePlanningChartOver.TabStop = False
        '
        'imgGeneratePlanningChartDown
        '
        Me.imgGeneratePlanningChartDown.Image = CType(resources.GetObject("imgGeneratePlanningChartDown.Image"), System.Drawing.Image)
        Me.imgGeneratePlanningChartDown.Location = New System.Drawing.Point(0, 0)
        Me.imgGeneratePlanningChartDown.Name = "imgGeneratePlanningChartDown"
        Me.imgGeneratePlanningChartDown.Size = New System.Drawing.Size(32, 32)
        Me.imgGeneratePlanningChartDown.TabIndex = 50
        Me.imgGeneratePlanningChartDown.TabStop = False
        '
        'imgGeneratePlanningChartDisabled
        '
        Me.imgGeneratePlanningChartDisabled.Image = CType(resources.GetObject("imgGeneratePlanningChartDisabled.Image"), System.Drawing.Image)
        Me.imgGeneratePlanningChartDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgGeneratePlanningChartDisabled.Name = "imgGeneratePlanningChartDisabled"
        Me.imgGeneratePlanningChartDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgGeneratePlanningChartDisabled.TabIndex = 0
        Me.imgGeneratePlanningChartDisabled.TabStop = False
        '
        'pnlReplaceShapes
        '
        Me.pnlReplaceShapes.Controls.Add(Me.imgReplaceShapes)
        Me.pnlReplaceShapes.Controls.Add(Me.imgReplaceShapesOver)
        Me.pnlReplaceShapes.Controls.Add(Me.imgReplaceShapesDown)
        Me.pnlReplaceShapes.Controls.Add(Me.imgReplaceShapesDisabled)
        Me.pnlReplaceShapes.Location = New System.Drawing.Point(144, 4)
        Me.pnlReplaceShapes.Name = "pnlReplaceShapes"
        Me.pnlReplaceShapes.Size = New System.Drawing.Size(32, 32)
        Me.pnlReplaceShapes.TabIndex = 48
        '
        'imgReplaceShapes
        '
        Me.imgReplaceShapes.Image = CType(resources.GetObject("imgReplaceShapes.Image"), System.Drawing.Image)
        Me.imgReplaceShapes.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceShapes.Name = "imgReplaceShapes"
        Me.imgReplaceShapes.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceShapes.TabIndex = 49
        Me.imgReplaceShapes.TabStop = False
        '
        'imgReplaceShapesOver
        '
        Me.imgReplaceShapesOver.Image = CType(resources.GetObject("imgReplaceShapesOver.Image"), System.Drawing.Image)
        Me.imgReplaceShapesOver.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceShapesOver.Name = "imgReplaceShapesOver"
        Me.imgReplaceShapesOver.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceShapesOver.TabIndex = 49
        Me.imgReplaceShapesOver.TabStop = False
        '
        'imgReplaceShapesDown
        '
        Me.imgReplaceShapesDown.Image = CType(resources.GetObject("imgReplaceShapesDown.Image"), System.Drawing.Image)
        Me.imgReplaceShapesDown.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceShapesDown.Name = "imgReplaceShapesDown"
        Me.imgReplaceShapesDown.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceShapesDown.TabIndex = 49
        Me.imgReplaceShapesDown.TabStop = False
        '
        'imgReplaceShapesDisabled
        '
        Me.imgReplaceShapesDisabled.Image = CType(resources.GetObject("imgReplaceShapesDisabled.Image"), System.Drawing.Image)
        Me.imgReplaceShapesDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceShapesDisabled.Name = "imgReplaceShapesDisabled"
        Me.imgReplaceShapesDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceShapesDisabled.TabIndex = 0
        Me.imgReplaceShapesDisabled.TabStop = False
        '
        'pnlNewExcelProcess
        '
        Me.pnlNewExcelProcess.Controls.Add(Me.imgNewExcelProcess)
        Me.pnlNewExcelProcess.Controls.Add(Me.imgNewExcelProcessOver)
        Me.pnlNewExcelProcess.Controls.Add(Me.imgNewExcelProcessDown)
        Me.pnlNewExcelProcess.Controls.Add(Me.imgNewExcelProcessDisabled)
        Me.pnlNewExcelProcess.Location = New System.Drawing.Point(40, 4)
        Me.pnlNewExcelProcess.Name = "pnlNewExcelProcess"
        Me.pnlNewExcelProcess.Size = New System.Drawing.Size(32, 32)
        Me.pnlNewExcelProcess.TabIndex = 46
        '
        'imgNewExcelProcess
        '
        Me.imgNewExcelProcess.Image = CType(resources.GetObject("imgNewExcelProcess.Image"), System.Drawing.Image)
        Me.imgNewExcelProcess.Location = New System.Drawing.Point(0, 0)
        Me.imgNewExcelProcess.Name = "imgNewExcelProcess"
        Me.imgNewExcelProcess.Size = New System.Drawing.Size(32, 32)
        Me.imgNewExcelProcess.TabIndex = 47
        Me.imgNewExcelProcess.TabStop = False
        '
        'imgNewExcelProcessOver
        '
        Me.imgNewExcelProcessOver.Image = CType(resources.GetObject("imgNewExcelProcessOver.Image"), System.Drawing.Image)
        Me.imgNewExcelProcessOver.Location = New System.Drawing.Point(0, 0)
        Me.imgNewExcelProcessOver.Name = "imgNewExcelProcessOver"
        Me.imgNewExcelProcessOver.Size = New System.Drawing.Size(32, 32)
        Me.imgNewExcelProcessOver.TabIndex = 47
        Me.imgNewExcelProcessOver.TabStop = False
        '
        'imgNewExcelProcessDown
        '
        Me.imgNewExcelProcessDown.Image = CType(resources.GetObject("imgNewExcelProcessDown.Image"), System.Drawing.Image)
        Me.imgNewExcelProcessDown.Location = New System.Drawing.Point(0, 0)
        Me.imgNewExcelProcessDown.Name = "imgNewExcelProcessDown"
        Me.imgNewExcelProcessDown.Size = New System.Drawing.Size(32, 32)
        Me.imgNewExcelProcessDown.TabIndex = 47
        Me.imgNewExcelProcessDown.TabStop = False
        '
        'imgNewExcelProcessDisabled
        '
        Me.imgNewExcelProcessDisabled.Image = CType(resources.GetObject("imgNewExcelProcessDisabled.Image"), System.Drawing.Image)
        Me.imgNewExcelProcessDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgNewExcelProcessDisabled.Name = "imgNewExcelProcessDisabled"
        Me.imgNewExcelProcessDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgNewExcelProcessDisabled.TabIndex = 0
        Me.imgNewExcelProcessDisabled.TabStop = False
        '
        'pnlNewVisioProcess
        '
        Me.pnlNewVisioProcess.Controls.Add(Me.imgNewVisioProcess)
        Me.pnlNewVisioProcess.Controls.Add(Me.imgNewVisioProcessOver)
        Me.pnlNewVisioProcess.Controls.Add(Me.imgNewVisioProcessDown)
        Me.pnlNewVisioProcess.Controls.Add(Me.imgNewVisioProcessDisabled)
        Me.pnlNewVisioProcess.Location = New System.Drawing.Point(8, 4)
        Me.pnlNewVisioProcess.Name = "pnlNewVisioProcess"
        Me.pnlNewVisioProcess.Size = New System.Drawing.Size(32, 32)
        Me.pnlNewVisioProcess.TabIndex = 45
        '
        'imgNewVisioProcess
        '
        Me.imgNewVisioProcess.BackgroundImage = CType(resources.GetObject("imgNewVisioProcess.BackgroundImage"), System.Drawing.Image)
        Me.imgNewVisioProcess.Location = New System.Drawing.Point(0, 0)
        Me.imgNewVisioProcess.Name = "imgNewVisioProcess"
        Me.imgNewVisioProcess.Size = New System.Drawing.Size(32, 32)
        Me.imgNewVisioProcess.TabIndex = 46
        Me.imgNewVisioProcess.TabStop = False
        '
        'imgNewVisioProcessOver
        '
        Me.imgNewVisioProcessOver.Image = CType(resources.GetObject("imgNewVisioProcessOver.Image"), System.Drawing.Image)
        Me.imgNewVisioProcessOver.Location = New System.Drawing.Point(0, 0)
        Me.imgNewVisioProcessOver.Name = "imgNewVisioProcessOver"
        Me.imgNewVisioProcessOver.Size = New System.Drawing.Size(32, 32)
        Me.imgNewVisioProcessOver.TabIndex = 46
        Me.imgNewVisioProcessOver.TabStop = False
        '
        'imgNewVisioProcessDown
        '
        Me.imgNewVisioProcessDown.Image = CType(resources.GetObject("imgNewVisioProcessDown.Image"), System.Drawing.Image)
        Me.imgNewVisioProcessDown.Location = New System.Drawing.Point(0, 0)
        Me.imgNewVisioProcessDown.Name = "imgNewVisioProcessDown"
        Me.imgNewVisioProcessDown.Size = New System.Drawing.Size(32, 32)
        Me.imgNewVisioProcessDown.TabIndex = 1
        Me.imgNewVisioProcessDown.TabStop = False
        '
        'imgNewVisioProcessDisabled
        '
        Me.imgNewVisioProcessDisabled.Image = CType(resources.GetObject("imgNewVisioProcessDisabled.Image"), System.Drawing.Image)
        Me.imgNewVisioProcessDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgNewVisioProcessDisabled.Name = "imgNewVisioProcessDisabled"
        Me.imgNewVisioProcessDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgNewVisioProcessDisabled.TabIndex = 0
        Me.imgNewVisioProcessDisabled.TabStop = False
        '
        'pnlReplaceData
        '
        Me.pnlReplaceData.Controls.Add(Me.imgReplaceData)
        Me.pnlReplaceData.Controls.Add(Me.imgReplaceDataOver)
        Me.pnlReplaceData.Controls.Add(Me.imgReplaceDataDown)
        Me.pnlReplaceData.Controls.Add(Me.imgReplaceDataDisabled)
        Me.pnlReplaceData.Location = New System.Drawing.Point(112, 4)
        Me.pnlReplaceData.Name = "pnlReplaceData"
        Me.pnlReplaceData.Size = New System.Drawing.Size(32, 32)
        Me.pnlReplaceData.TabIndex = 44
        '
        'imgReplaceData
        '
        Me.imgReplaceData.Image = CType(resources.GetObject("imgReplaceData.Image"), System.Drawing.Image)
        Me.imgReplaceData.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceData.Name = "imgReplaceData"
        Me.imgReplaceData.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceData.TabIndex = 47
        Me.imgReplaceData.TabStop = False
        '
        'imgReplaceDataOver
        '
        Me.imgReplaceDataOver.Image = CType(resources.GetObject("imgReplaceDataOver.Image"), System.Drawing.Image)
        Me.imgReplaceDataOver.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceDataOver.Name = "imgReplaceDataOver"
        Me.imgReplaceDataOver.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceDataOver.TabIndex = 46
        Me.imgReplaceDataOver.TabStop = False
        '
        'imgReplaceDataDown
        '
        Me.imgReplaceDataDown.Image = CType(resources.GetObject("imgReplaceDataDown.Image"), System.Drawing.Image)
        Me.imgReplaceDataDown.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceDataDown.Name = "imgReplaceDataDown"
        Me.imgReplaceDataDown.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceDataDown.TabIndex = 45
        Me.imgReplaceDataDown.TabStop = False
        '
        'imgReplaceDataDisabled
        '
        Me.imgReplaceDataDisabled.Image = CType(resources.GetObject("imgReplaceDataDisabled.Image"), System.Drawing.Image)
        Me.imgReplaceDataDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceDataDisabled.Name = "imgReplaceDataDisabled"
        Me.imgReplaceDataDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceDataDisabled.TabIndex = 44
        Me.imgReplaceDataDisabled.TabStop = False
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Gray
        Me.Label14.Location = New System.Drawing.Point(254, 4)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(1, 32)
        Me.Label14.TabIndex = 42
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(254, 4)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(2, 32)
        Me.Label15.TabIndex = 41
        '
        'pnlOptions
        '
        Me.pnlOptions.Controls.Add(Me.imgOptions)
        Me.pnlOptions.Controls.Add(Me.imgOptionsOver)
        Me.pnlOptions.Controls.Add(Me.imgOptionsDown)
        Me.pnlOptions.Controls.Add(Me.imgOptionsDisabled)
        Me.pnlOptions.Location = New System.Drawing.Point(184, 4)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(32, 32)
        Me.pnlOptions.TabIndex = 40
        '
        'imgOptions
        '
        Me.imgOptions.Image = CType(resources.GetObject("imgOptions.Image"), System.Drawing.Image)
        Me.imgOptions.Location = New System.Drawing.Point(0, 0)
        Me.imgOptions.Name = "imgOptions"
        Me.imgOptions.Size = New System.Drawing.Size(32, 32)
        Me.imgOptions.TabIndex = 43
        Me.imgOptions.TabStop = False
        '
        'imgOptionsOver
        '
        Me.imgOptionsOver.Image = CType(resources.GetObject("imgOptionsOver.Image"), System.Drawing.Image)
        Me.imgOptionsOver.Location = New System.Drawing.Point(0, 0)
        Me.imgOptionsOver.Name = "imgOptionsOver"
        Me.imgOptionsOver.Size = New System.Drawing.Size(32, 32)
        Me.imgOptionsOver.TabIndex = 42
        Me.imgOptionsOver.TabStop = False
        '
        'imgOptionsDown
        '
        Me.imgOptionsDown.Image = CType(resources.GetObject("imgOptionsDown.Image"), System.Drawing.Image)
        Me.imgOptionsDown.Location = New System.Drawing.Point(0, 0)
        Me.imgOptionsDown.Name = "imgOptionsDown"
        Me.imgOptionsDown.Size = New System.Drawing.Size(32, 32)
        Me.imgOptionsDown.TabIndex = 41
        Me.imgOptionsDown.TabStop = False
        '
        'imgOptionsDisabled
        '
        Me.imgOptionsDisabled.Image = CType(resources.GetObject("imgOptionsDisabled.Image"), System.Drawing.Image)
        Me.imgOptionsDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgOptionsDisabled.Name = "imgOptionsDisabled"
        Me.imgOptionsDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgOptionsDisabled.TabIndex = 40
        Me.imgOptionsDisabled.TabStop = False
        '
        'pnlCheckForUpdates
        '
        Me.pnlCheckForUpdates.Controls.Add(Me.imgCheckForUpdates)
        Me.pnlCheckForUpdates.Controls.Add(Me.imgCheckForUpdatesOver)
        Me.pnlCheckForUpdates.Controls.Add(Me.imgCheckForUpdatesDown)
        Me.pnlCheckForUpdates.Controls.Add(Me.imgCheckForUpdatesDisabled)
        Me.pnlCheckForUpdates.Location = New System.Drawing.Point(865, 4)
        Me.pnlCheckForUpdates.Name = "pnlCheckForUpdates"
        Me.pnlCheckForUpdates.Size = New System.Drawing.Size(32, 32)
        Me.pnlCheckForUpdates.TabIndex = 38
        '
        'imgCheckForUpdates
        '
        Me.imgCheckForUpdates.Image = CType(resources.GetObject("imgCheckForUpdates.Image"), System.Drawing.Image)
        Me.imgCheckForUpdates.Location = New System.Drawing.Point(0, 0)
        Me.imgCheckForUpdates.Name = "imgCheckForUpdates"
        Me.imgCheckForUpdates.Size = New System.Drawing.Size(32, 32)
        Me.imgCheckForUpdates.TabIndex = 41
        Me.imgCheckForUpdates.TabStop = False
        '
        'imgCheckForUpdatesOver
        '
        Me.imgCheckForUpdatesOver.Image = CType(resources.GetObject("imgCheckForUpdatesOver.Image"), System.Drawing.Image)
        Me.imgCheckForUpdatesOver.Location = New System.Drawing.Point(0, 0)
        Me.imgCheckForUpdatesOver.Name = "imgCheckForUpdatesOver"
        Me.imgCheckForUpdatesOver.Size = New System.Drawing.Size(32, 32)
        Me.imgCheckForUpdatesOver.TabIndex = 40
        Me.imgCheckForUpdatesOver.TabStop = False
        '
        'imgCheckForUpdatesDown
        '
        Me.imgCheckForUpdatesDown.Image = CType(resources.GetObject("imgCheckForUpdatesDown.Image"), System.Drawing.Image)
        Me.imgCheckForUpdatesDown.Location = New System.Drawing.Point(0, 0)
        Me.imgCheckForUpdatesDown.Name = "imgCheckForUpdatesDown"
        Me.imgCheckForUpdatesDown.Size = New System.Drawing.Size(32, 32)
        Me.imgCheckForUpdatesDown.TabIndex = 39
        Me.imgCheckForUpdatesDown.TabStop = False
        '
        'imgCheckForUpdatesDisabled
        '
        Me.imgCheckForUpdatesDisabled.Image = CType(resources.GetObject("imgCheckForUpdatesDisabled.Image"), System.Drawing.Image)
        Me.imgCheckForUpdatesDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgCheckForUpdatesDisabled.Name = "imgCheckForUpdatesDisabled"
        Me.imgCheckForUpdatesDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgCheckForUpdatesDisabled.TabIndex = 38
        Me.imgCheckForUpdatesDisabled.TabStop = False
        '
        'pnlGenerateNextLevel
        '
        Me.pnlGenerateNextLevel.Controls.Add(Me.imgGenerateNextLevel)
        Me.pnlGenerateNextLevel.Controls.Add(Me.imgGenerateNextLevelOver)
        Me.pnlGenerateNextLevel.Controls.Add(Me.imgGenerateNextLevelDown)
        Me.pnlGenerateNextLevel.Controls.Add(Me.imgGenerateNextLevelDisabled)
        Me.pnlGenerateNextLevel.Location = New System.Drawing.Point(290, 4)
        Me.pnlGenerateNextLevel.Name = "pnlGenerateNextLevel"
        Me.pnlGenerateNextLevel.Size = New System.Drawing.Size(32, 32)
        Me.pnlGenerateNextLevel.TabIndex = 33
        '
        'imgGenerateNextLevel
        '
        Me.imgGenerateNextLevel.Image = CType(resources.GetObject("imgGenerateNextLevel.Image"), System.Drawing.Image)
        Me.imgGenerateNextLevel.Location = New System.Drawing.Point(0, 0)
        Me.imgGenerateNextLevel.Name = "imgGenerateNextLevel"
        Me.imgGenerateNextLevel.Size = New System.Drawing.Size(32, 32)
        Me.imgGenerateNextLevel.TabIndex = 36
        Me.imgGenerateNextLevel.TabStop = False
        '
        'imgGenerateNextLevelOver
        '
        Me.imgGenerateNextLevelOver.Image = CType(resources.GetObject("imgGenerateNextLevelOver.Image"), System.Drawing.Image)
        Me.imgGenerateNextLevelOver.Location = New System.Drawing.Point(0, 0)
        Me.imgGenerateNextLevelOver.Name = "imgGenerateNextLevelOver"
        Me.imgGenerateNextLevelOver.Size = New System.Drawing.Size(32, 32)
        Me.imgGenerateNextLevelOver.TabIndex = 35
        Me.imgGenerateNextLevelOver.TabStop = False
        '
        'imgGenerateNextLevelDown
        '
        Me.imgGenerateNextLevelDown.Image = CType(resources.GetObject("imgGenerateNextLevelDown.Image"), System.Drawing.Image)
        Me.imgGenerateNextLevelDown.Location = New System.Drawing.Point(0, 0)
        Me.imgGenerateNextLevelDown.Name = "imgGenerateNextLevelDown"
        Me.imgGenerateNextLevelDown.Size = New System.Drawing.Size(32, 32)
        Me.imgGenerateNextLevelDown.TabIndex = 34
        Me.imgGenerateNextLevelDown.TabStop = False
        '
        'imgGenerateNextLevelDisabled
        '
        Me.imgGenerateNextLevelDisabled.Image = CType(resources.GetObject("imgGenerateNextLevelDisabled.Image"), System.Drawing.Image)
        Me.imgGenerateNextLevelDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgGenerateNextLevelDisabled.Name = "imgGenerateNextLevelDisabled"
        Me.imgGenerateNextLevelDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgGenerateNextLevelDisabled.TabIndex = 33
        Me.imgGenerateNextLevelDisabled.TabStop = False
        '
        'pnlRefreshOffPageConnectors
        '
        Me.pnlRefreshOffPageConnectors.Controls.Add(Me.imgRefreshOffPageConnectors)
        Me.pnlRefreshOffPageConnectors.Controls.Add(Me.imgRefreshOffPageConnectorsOver)
        Me.pnlRefreshOffPageConnectors.Controls.Add(Me.imgRefreshOffPageConnectorsDown)
        Me.pnlRefreshOffPageConnectors.Controls.Add(Me.imgRefreshOffPageConnectorsDisabled)
        Me.pnlRefreshOffPageConnectors.Location = New System.Drawing.Point(258, 4)
        Me.pnlRefreshOffPageConnectors.Name = "pnlRefreshOffPageConnectors"
        Me.pnlRefreshOffPageConnectors.Size = New System.Drawing.Size(32, 32)
        Me.pnlRefreshOffPageConnectors.TabIndex = 31
        '
        'imgRefreshOffPageConnectors
        '
        Me.imgRefreshOffPageConnectors.Image = CType(resources.GetObject("imgRefreshOffPageConnectors.Image"), System.Drawing.Image)
        Me.imgRefreshOffPageConnectors.Location = New System.Drawing.Point(0, 0)
        Me.imgRefreshOffPageConnectors.Name = "imgRefreshOffPageConnectors"
        Me.imgRefreshOffPageConnectors.Size = New System.Drawing.Size(32, 32)
        Me.imgRefreshOffPageConnectors.TabIndex = 34
        Me.imgRefreshOffPageConnectors.TabStop = False
        '
        'imgRefreshOffPageConnectorsOver
        '
        Me.imgRefreshOffPageConnectorsOver.Image = CType(resources.GetObject("imgRefreshOffPageConnectorsOver.Image"), System.Drawing.Image)
        Me.imgRefreshOffPageConnectorsOver.Location = New System.Drawing.Point(0, 0)
        Me.imgRefreshOffPageConnectorsOver.Name = "imgRefreshOffPageConnectorsOver"
        Me.imgRefreshOffPageConnectorsOver.Size = New System.Drawing.Size(32, 32)
        Me.imgRefreshOffPageConnectorsOver.TabIndex = 33
        Me.imgRefreshOffPageConnectorsOver.TabStop = False
        '
        'imgRefreshOffPageConnectorsDown
        '
        Me.imgRefreshOffPageConnectorsDown.Image = CType(resources.GetObject("imgRefreshOffPageConnectorsDown.Image"), System.Drawing.Image)
        Me.imgRefreshOffPageConnectorsDown.Location = New System.Drawing.Point(0, 0)
        Me.imgRefreshOffPageConnectorsDown.Name = "imgRefreshOffPageConnectorsDown"
        Me.imgRefreshOffPageConnectorsDown.Size = New System.Drawing.Size(32, 32)
        Me.imgRefreshOffPageConnectorsDown.TabIndex = 32
        Me.imgRefreshOffPageConnectorsDown.TabStop = False
        '
        'imgRefreshOffPageConnectorsDisabled
        '
        Me.imgRefreshOffPageConnectorsDisabled.Image = CType(resources.GetObject("imgRefreshOffPageConnectorsDisabled.Image"), System.Drawing.Image)
        Me.imgRefreshOffPageConnectorsDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgRefreshOffPageConnectorsDisabled.Name = "imgRefreshOffPageConnectorsDisabled"
        Me.imgRefreshOffPageConnectorsDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgRefreshOffPageConnectorsDisabled.TabIndex = 31
        Me.imgRefreshOffPageConnectorsDisabled.TabStop = False
        '
        'pnlHelp
        '
        Me.pnlHelp.Controls.Add(Me.imgHelp)
        Me.pnlHelp.Controls.Add(Me.imgHelpOver)
        Me.pnlHelp.Controls.Add(Me.imgHelpDown)
        Me.pnlHelp.Controls.Add(Me.imgHelpDisabled)
        Me.pnlHelp.Location = New System.Drawing.Point(833, 4)
        Me.pnlHelp.Name = "pnlHelp"
        Me.pnlHelp.Size = New System.Drawing.Size(32, 32)
        Me.pnlHelp.TabIndex = 29
        '
        'imgHelp
        '
        Me.imgHelp.Image = CType(resources.GetObject("imgHelp.Image"), System.Drawing.Image)
        Me.imgHelp.Location = New System.Drawing.Point(0, 0)
        Me.imgHelp.Name = "imgHelp"
        Me.imgHelp.Size = New System.Drawing.Size(32, 32)
        Me.imgHelp.TabIndex = 32
        Me.imgHelp.TabStop = False
        '
        'imgHelpOver
        '
        Me.imgHelpOver.Image = CType(resources.GetObject("imgHelpOver.Image"), System.Drawing.Image)
        Me.imgHelpOver.Location = New System.Drawing.Point(0, 0)
        Me.imgHelpOver.Name = "imgHelpOver"
        Me.imgHelpOver.Size = New System.Drawing.Size(32, 32)
        Me.imgHelpOver.TabIndex = 31
        Me.imgHelpOver.TabStop = False
        '
        'imgHelpDown
        '
        Me.imgHelpDown.Image = CType(resources.GetObject("imgHelpDown.Image"), System.Drawing.Image)
        Me.imgHelpDown.Location = New System.Drawing.Point(0, 0)
        Me.imgHelpDown.Name = "imgHelpDown"
        Me.imgHelpDown.Size = New System.Drawing.Size(32, 32)
        Me.imgHelpDown.TabIndex = 30
        Me.imgHelpDown.TabStop = False
        '
        'imgHelpDisabled
        '
        Me.imgHelpDisabled.Image = CType(resources.GetObject("imgHelpDisabled.Image"), System.Drawing.Image)
        Me.imgHelpDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgHelpDisabled.Name = "imgHelpDisabled"
        Me.imgHelpDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgHelpDisabled.TabIndex = 29
        Me.imgHelpDisabled.TabStop = False
        '
        'pnlOtherReport
        '
        Me.pnlOtherReport.Controls.Add(Me.imgOtherReport)
        Me.pnlOtherReport.Controls.Add(Me.imgOtherReportOver)
        Me.pnlOtherReport.Controls.Add(Me.imgOtherReportDown)
        Me.pnlOtherReport.Controls.Add(Me.imgOtherReportDisabled)
        Me.pnlOtherReport.Location = New System.Drawing.Point(795, 4)
        Me.pnlOtherReport.Name = "pnlOtherReport"
        Me.pnlOtherReport.Size = New System.Drawing.Size(32, 32)
        Me.pnlOtherReport.TabIndex = 27
        '
        'imgOtherReport
        '
        Me.imgOtherReport.Image = CType(resources.GetObject("imgOtherReport.Image"), System.Drawing.Image)
        Me.imgOtherReport.Location = New System.Drawing.Point(0, 0)
        Me.imgOtherReport.Name = "imgOtherReport"
        Me.imgOtherReport.Size = New System.Drawing.Size(32, 32)
        Me.imgOtherReport.TabIndex = 30
        Me.imgOtherReport.TabStop = False
        '
        'imgOtherReportOver
        '
        Me.imgOtherReportOver.Image = CType(resources.GetObject("imgOtherReportOver.Image"), System.Drawing.Image)
        Me.imgOtherReportOver.Location = New System.Drawing.Point(0, 0)
        Me.imgOtherReportOver.Name = "imgOtherReportOver"
        Me.imgOtherReportOver.Size = New System.Drawing.Size(32, 32)
        Me.imgOtherReportOver.TabIndex = 29
        Me.imgOtherReportOver.TabStop = False
        '
        'imgOtherReportDown
        '
        Me.imgOtherReportDown.Image = CType(resources.GetObject("imgOtherReportDown.Image"), System.Drawing.Image)
        Me.imgOtherReportDown.Location = New System.Drawing.Point(0, 0)
        Me.imgOtherReportDown.Name = "imgOtherReportDown"
        Me.imgOtherReportDown.Size = New System.Drawing.Size(32, 32)
        Me.imgOtherReportDown.TabIndex = 28
        Me.imgOtherReportDown.TabStop = False
        '
        'imgOtherReportDisabled
        '
        Me.imgOtherReportDisabled.Image = CType(resources.GetObject("imgOtherReportDisabled.Image"), System.Drawing.Image)
        Me.imgOtherReportDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgOtherReportDisabled.Name = "imgOtherReportDisabled"
        Me.imgOtherReportDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgOtherReportDisabled.TabIndex = 27
        Me.imgOtherReportDisabled.TabStop = False
        '
        'pnlReplaceHyperlinks
        '
        Me.pnlReplaceHyperlinks.Controls.Add(Me.imgReplaceHyperlinks)
        Me.pnlReplaceHyperlinks.Controls.Add(Me.imgReplaceHyperlinksOver)
        Me.pnlReplaceHyperlinks.Controls.Add(Me.imgReplaceHyperlinksDown)
        Me.pnlReplaceHyperlinks.Controls.Add(Me.imgReplaceHyperlinksDisabled)
        Me.pnlReplaceHyperlinks.Location = New System.Drawing.Point(80, 4)
        Me.pnlReplaceHyperlinks.Name = "pnlReplaceHyperlinks"
        Me.pnlReplaceHyperlinks.Size = New System.Drawing.Size(32, 32)
        Me.pnlReplaceHyperlinks.TabIndex = 25
        '
        'imgReplaceHyperlinks
        '
        Me.imgReplaceHyperlinks.Image = CType(resources.GetObject("imgReplaceHyperlinks.Image"), System.Drawing.Image)
        Me.imgReplaceHyperlinks.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceHyperlinks.Name = "imgReplaceHyperlinks"
        Me.imgReplaceHyperlinks.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceHyperlinks.TabIndex = 27
        Me.imgReplaceHyperlinks.TabStop = False
        '
        'imgReplaceHyperlinksOver
        '
        Me.imgReplaceHyperlinksOver.Image = CType(resources.GetObject("imgReplaceHyperlinksOver.Image"), System.Drawing.Image)
        Me.imgReplaceHyperlinksOver.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceHyperlinksOver.Name = "imgReplaceHyperlinksOver"
        Me.imgReplaceHyperlinksOver.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceHyperlinksOver.TabIndex = 26
        Me.imgReplaceHyperlinksOver.TabStop = False
        '
        'imgReplaceHyperlinksDown
        '
        Me.imgReplaceHyperlinksDown.Image = CType(resources.GetObject("imgReplaceHyperlinksDown.Image"), System.Drawing.Image)
        Me.imgReplaceHyperlinksDown.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceHyperlinksDown.Name = "imgReplaceHyperlinksDown"
        Me.imgReplaceHyperlinksDown.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceHyperlinksDown.TabIndex = 25
        Me.imgReplaceHyperlinksDown.TabStop = False
        '
        'imgReplaceHyperlinksDisabled
        '
        Me.imgReplaceHyperlinksDisabled.Image = CType(resources.GetObject("imgReplaceHyperlinksDisabled.Image"), System.Drawing.Image)
        Me.imgReplaceHyperlinksDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgReplaceHyperlinksDisabled.Name = "imgReplaceHyperlinksDisabled"
        Me.imgReplaceHyperlinksDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgReplaceHyperlinksDisabled.TabIndex = 24
        Me.imgReplaceHyperlinksDisabled.TabStop = False
        '
        'pnlMappingOptions
        '
        Me.pnlMappingOptions.Controls.Add(Me.imgMappingOptions)
        Me.pnlMappingOptions.Controls.Add(Me.imgMappingOptionsOver)
        Me.pnlMappingOptions.Controls.Add(Me.imgMappingOptionsDown)
        Me.pnlMappingOptions.Controls.Add(Me.imgMappingOptionsDisabled)
        Me.pnlMappingOptions.Location = New System.Drawing.Point(216, 4)
        Me.pnlMappingOptions.Name = "pnlMappingOptions"
        Me.pnlMappingOptions.Size = New System.Drawing.Size(32, 32)
        Me.pnlMappingOptions.TabIndex = 20
        '
        'imgMappingOptions
        '
        Me.imgMappingOptions.Image = CType(resources.GetObject("imgMappingOptions.Image"), System.Drawing.Image)
        Me.imgMappingOptions.Location = New System.Drawing.Point(0, 0)
        Me.imgMappingOptions.Name = "imgMappingOptions"
        Me.imgMappingOptions.Size = New System.Drawing.Size(32, 32)
        Me.imgMappingOptions.TabIndex = 23
        Me.imgMappingOptions.TabStop = False
        '
        'imgMappingOptionsOver
        '
        Me.imgMappingOptionsOver.Image = CType(resources.GetObject("imgMappingOptionsOver.Image"), System.Drawing.Image)
        Me.imgMappingOptionsOver.Location = New System.Drawing.Point(0, 0)
        Me.imgMappingOptionsOver.Name = "imgMappingOptionsOver"
        Me.imgMappingOptionsOver.Size = New System.Drawing.Size(32, 32)
        Me.imgMappingOptionsOver.TabIndex = 22
        Me.imgMappingOptionsOver.TabStop = False
        '
        'imgMappingOptionsDown
        '
        Me.imgMappingOptionsDown.Image = CType(resources.GetObject("imgMappingOptionsDown.Image"), System.Drawing.Image)
        Me.imgMappingOptionsDown.Location = New System.Drawing.Point(0, 0)
        Me.imgMappingOptionsDown.Name = "imgMappingOptionsDown"
        Me.imgMappingOptionsDown.Size = New System.Drawing.Size(32, 32)
        Me.imgMappingOptionsDown.TabIndex = 21
        Me.imgMappingOptionsDown.TabStop = False
        '
        'imgMappingOptionsDisabled
        '
        Me.imgMappingOptionsDisabled.Image = CType(resources.GetObject("imgMappingOptionsDisabled.Image"), System.Drawing.Image)
        Me.imgMappingOptionsDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgMappingOptionsDisabled.Name = "imgMappingOptionsDisabled"
        Me.imgMappingOptionsDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgMappingOptionsDisabled.TabIndex = 20
        Me.imgMappingOptionsDisabled.TabStop = False
        '
        '_lblDividerDarkGrey2
        '
        Me._lblDividerDarkGrey2.BackColor = System.Drawing.Color.Gray
        Me._lblDividerDarkGrey2.Location = New System.Drawing.Point(654, 4)
        Me._lblDividerDarkGrey2.Name = "_lblDividerDarkGrey2"
        Me._lblDividerDarkGrey2.Size = New System.Drawing.Size(1, 32)
        Me._lblDividerDarkGrey2.TabIndex = 18
        '
        '_lblDividerWhite2
        '
        Me._lblDividerWhite2.BackColor = System.Drawing.Color.White
        Me._lblDividerWhite2.Location = New System.Drawing.Point(654, 4)
        Me._lblDividerWhite2.Name = "_lblDividerWhite2"
        Me._lblDividerWhite2.Size = New System.Drawing.Size(2, 32)
        Me._lblDividerWhite2.TabIndex = 17
        '
        '_lblDividerDarkGrey1
        '
        Me._lblDividerDarkGrey1.BackColor = System.Drawing.Color.Gray
        Me._lblDividerDarkGrey1.Location = New System.Drawing.Point(180, 4)
        Me._lblDividerDarkGrey1.Name = "_lblDividerDarkGrey1"
        Me._lblDividerDarkGrey1.Size = New System.Drawing.Size(1, 32)
        Me._lblDividerDarkGrey1.TabIndex = 16
        '
        '_lblDividerWhite1
        '
        Me._lblDividerWhite1.BackColor = System.Drawing.Color.White
        Me._lblDividerWhite1.Location = New System.Drawing.Point(180, 4)
        Me._lblDividerWhite1.Name = "_lblDividerWhite1"
        Me._lblDividerWhite1.Size = New System.Drawing.Size(2, 32)
        Me._lblDividerWhite1.TabIndex = 15
        '
        'pnlExportToProject
        '
        Me.pnlExportToProject.Controls.Add(Me.imgExportToProject)
        Me.pnlExportToProject.Controls.Add(Me.imgExportToProjectOver)
        Me.pnlExportToProject.Controls.Add(Me.imgExportToProjectDown)
        Me.pnlExportToProject.Controls.Add(Me.imgExportToProjectDisabled)
        Me.pnlExportToProject.Location = New System.Drawing.Point(522, 4)
        Me.pnlExportToProject.Name = "pnlExportToProject"
        Me.pnlExportToProject.Size = New System.Drawing.Size(32, 32)
        Me.pnlExportToProject.TabIndex = 14
        '
        'imgExportToProject
        '
        Me.imgExportToProject.Image = CType(resources.GetObject("imgExportToProject.Image"), System.Drawing.Image)
        Me.imgExportToProject.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToProject.Name = "imgExportToProject"
        Me.imgExportToProject.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToProject.TabIndex = 17
        Me.imgExportToProject.TabStop = False
        '
        'imgExportToProjectOver
        '
        Me.imgExportToProjectOver.Image = CType(resources.GetObject("imgExportToProjectOver.Image"), System.Drawing.Image)
        Me.imgExportToProjectOver.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToProjectOver.Name = "imgExportToProjectOver"
        Me.imgExportToProjectOver.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToProjectOver.TabIndex = 16
        Me.imgExportToProjectOver.TabStop = False
        '
        'imgExportToProjectDown
        '
        Me.imgExportToProjectDown.Image = CType(resources.GetObject("imgExportToProjectDown.Image"), System.Drawing.Image)
        Me.imgExportToProjectDown.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToProjectDown.Name = "imgExportToProjectDown"
        Me.imgExportToProjectDown.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToProjectDown.TabIndex = 15
        Me.imgExportToProjectDown.TabStop = False
        '
        'imgExportToProjectDisabled
        '
        Me.imgExportToProjectDisabled.Image = CType(resources.GetObject("imgExportToProjectDisabled.Image"), System.Drawing.Image)
        Me.imgExportToProjectDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToProjectDisabled.Name = "imgExportToProjectDisabled"
        Me.imgExportToProjectDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToProjectDisabled.TabIndex = 14
        Me.imgExportToProjectDisabled.TabStop = False
        '
        'pnlExportToXMLCatalogue
        '
        Me.pnlExportToXMLCatalogue.Controls.Add(Me.imgExportToXMLCatalogue)
        Me.pnlExportToXMLCatalogue.Controls.Add(Me.imgExportToXMLCatalogueOver)
        Me.pnlExportToXMLCatalogue.Controls.Add(Me.imgExportToXMLCatalogueDown)
        Me.pnlExportToXMLCatalogue.Controls.Add(Me.imgExportToXMLCatalogueDisabled)
        Me.pnlExportToXMLCatalogue.Location = New System.Drawing.Point(490, 4)
        Me.pnlExportToXMLCatalogue.Name = "pnlExportToXMLCatalogue"
        Me.pnlExportToXMLCatalogue.Size = New System.Drawing.Size(32, 32)
        Me.pnlExportToXMLCatalogue.TabIndex = 12
        '
        'imgExportToXMLCatalogue
        '
        Me.imgExportToXMLCatalogue.Image = CType(resources.GetObject("imgExportToXMLCatalogue.Image"), System.Drawing.Image)
        Me.imgExportToXMLCatalogue.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToXMLCatalogue.Name = "imgExportToXMLCatalogue"
        Me.imgExportToXMLCatalogue.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToXMLCatalogue.TabIndex = 15
        Me.imgExportToXMLCatalogue.TabStop = False
        '
        'imgExportToXMLCatalogueOver
        '
        Me.imgExportToXMLCatalogueOver.Image = CType(resources.GetObject("imgExportToXMLCatalogueOver.Image"), System.Drawing.Image)
        Me.imgExportToXMLCatalogueOver.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToXMLCatalogueOver.Name = "imgExportToXMLCatalogueOver"
        Me.imgExportToXMLCatalogueOver.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToXMLCatalogueOver.TabIndex = 14
        Me.imgExportToXMLCatalogueOver.TabStop = False
        '
        'imgExportToXMLCatalogueDown
        '
        Me.imgExportToXMLCatalogueDown.Image = CType(resources.GetObject("imgExportToXMLCatalogueDown.Image"), System.Drawing.Image)
        Me.imgExportToXMLCatalogueDown.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToXMLCatalogueDown.Name = "imgExportToXMLCatalogueDown"
        Me.imgExportToXMLCatalogueDown.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToXMLCatalogueDown.TabIndex = 13
        Me.imgExportToXMLCatalogueDown.TabStop = False
        '
        'imgExportToXMLCatalogueDisabled
        '
        Me.imgExportToXMLCatalogueDisabled.Image = CType(resources.GetObject("imgExportToXMLCatalogueDisabled.Image"), System.Drawing.Image)
        Me.imgExportToXMLCatalogueDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToXMLCatalogueDisabled.Name = "imgExportToXMLCatalogueDisabled"
        Me.imgExportToXMLCatalogueDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToXMLCatalogueDisabled.TabIndex = 12
        Me.imgExportToXMLCatalogueDisabled.TabStop = False
        '
        'pnlExportToHTML
        '
        Me.pnlExportToHTML.Controls.Add(Me.imgExportToHTML)
        Me.pnlExportToHTML.Controls.Add(Me.imgExportToHTMLOver)
        Me.pnlExportToHTML.Controls.Add(Me.imgExportToHTMLDown)
        Me.pnlExportToHTML.Controls.Add(Me.imgExportToHTMLDisabled)
        Me.pnlExportToHTML.Location = New System.Drawing.Point(426, 4)
        Me.pnlExportToHTML.Name = "pnlExportToHTML"
        Me.pnlExportToHTML.Size = New System.Drawing.Size(32, 32)
        Me.pnlExportToHTML.TabIndex = 10
        '
        'imgExportToHTML
        '
        Me.imgExportToHTML.Image = CType(resources.GetObject("imgExportToHTML.Image"), System.Drawing.Image)
        Me.imgExportToHTML.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToHTML.Name = "imgExportToHTML"
        Me.imgExportToHTML.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToHTML.TabIndex = 13
        Me.imgExportToHTML.TabStop = False
        '
        'imgExportToHTMLOver
        '
        Me.imgExportToHTMLOver.Image = CType(resources.GetObject("imgExportToHTMLOver.Image"), System.Drawing.Image)
        Me.imgExportToHTMLOver.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToHTMLOver.Name = "imgExportToHTMLOver"
        Me.imgExportToHTMLOver.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToHTMLOver.TabIndex = 12
        Me.imgExportToHTMLOver.TabStop = False
        '
        'imgExportToHTMLDown
        '
        Me.imgExportToHTMLDown.Image = CType(resources.GetObject("imgExportToHTMLDown.Image"), System.Drawing.Image)
        Me.imgExportToHTMLDown.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToHTMLDown.Name = "imgExportToHTMLDown"
        Me.imgExportToHTMLDown.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToHTMLDown.TabIndex = 11
        Me.imgExportToHTMLDown.TabStop = False
        '
        'imgExportToHTMLDisabled
        '
        Me.imgExportToHTMLDisabled.Image = CType(resources.GetObject("imgExportToHTMLDisabled.Image"), System.Drawing.Image)
        Me.imgExportToHTMLDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToHTMLDisabled.Name = "imgExportToHTMLDisabled"
        Me.imgExportToHTMLDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToHTMLDisabled.TabIndex = 10
        Me.imgExportToHTMLDisabled.TabStop = False
        '
        'pnlExportToDataBase
        '
        Me.pnlExportToDataBase.Controls.Add(Me.imgExportToDataBase)
        Me.pnlExportToDataBase.Controls.Add(Me.imgExportToDataBaseOver)
        Me.pnlExportToDataBase.Controls.Add(Me.imgExportToDataBaseDown)
        Me.pnlExportToDataBase.Controls.Add(Me.imgExportToDataBaseDisabled)
        Me.pnlExportToDataBase.Location = New System.Drawing.Point(394, 4)
        Me.pnlExportToDataBase.Name = "pnlExportToDataBase"
        Me.pnlExportToDataBase.Size = New System.Drawing.Size(32, 32)
        Me.pnlExportToDataBase.TabIndex = 8
        '
        'imgExportToDataBase
        '
        Me.imgExportToDataBase.Image = CType(resources.GetObject("imgExportToDataBase.Image"), System.Drawing.Image)
        Me.imgExportToDataBase.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToDataBase.Name = "imgExportToDataBase"
        Me.imgExportToDataBase.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToDataBase.TabIndex = 11
        Me.imgExportToDataBase.TabStop = False
        '
        'imgExportToDataBaseOver
        '
        Me.imgExportToDataBaseOver.Image = CType(resources.GetObject("imgExportToDataBaseOver.Image"), System.Drawing.Image)
        Me.imgExportToDataBaseOver.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToDataBaseOver.Name = "imgExportToDataBaseOver"
        Me.imgExportToDataBaseOver.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToDataBaseOver.TabIndex = 10
        Me.imgExportToDataBaseOver.TabStop = False
        '
        'imgExportToDataBaseDown
        '
        Me.imgExportToDataBaseDown.Image = CType(resources.GetObject("imgExportToDataBaseDown.Image"), System.Drawing.Image)
        Me.imgExportToDataBaseDown.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToDataBaseDown.Name = "imgExportToDataBaseDown"
        Me.imgExportToDataBaseDown.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToDataBaseDown.TabIndex = 9
        Me.imgExportToDataBaseDown.TabStop = False
        '
        'imgExportToDataBaseDisabled
        '
        Me.imgExportToDataBaseDisabled.Image = CType(resources.GetObject("imgExportToDataBaseDisabled.Image"), System.Drawing.Image)
        Me.imgExportToDataBaseDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToDataBaseDisabled.Name = "imgExportToDataBaseDisabled"
        Me.imgExportToDataBaseDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToDataBaseDisabled.TabIndex = 8
        Me.imgExportToDataBaseDisabled.TabStop = False
        '
        'pnlExportToXMLHierarchy
        '
        Me.pnlExportToXMLHierarchy.Controls.Add(Me.imgExportToXMLHierarchy)
        Me.pnlExportToXMLHierarchy.Controls.Add(Me.imgExportToXMLHierarchyOver)
        Me.pnlExportToXMLHierarchy.Controls.Add(Me.imgExportToXMLHierarchyDown)
        Me.pnlExportToXMLHierarchy.Controls.Add(Me.imgExportToXMLHierarchyDisabled)
        Me.pnlExportToXMLHierarchy.Location = New System.Drawing.Point(458, 4)
        Me.pnlExportToXMLHierarchy.Name = "pnlExportToXMLHierarchy"
        Me.pnlExportToXMLHierarchy.Size = New System.Drawing.Size(32, 32)
        Me.pnlExportToXMLHierarchy.TabIndex = 6
        '
        'imgExportToXMLHierarchy
        '
        Me.imgExportToXMLHierarchy.Image = CType(resources.GetObject("imgExportToXMLHierarchy.Image"), System.Drawing.Image)
        Me.imgExportToXMLHierarchy.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToXMLHierarchy.Name = "imgExportToXMLHierarchy"
        Me.imgExportToXMLHierarchy.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToXMLHierarchy.TabIndex = 5
        Me.imgExportToXMLHierarchy.TabStop = False
        '
        'imgExportToXMLHierarchyOver
        '
        Me.imgExportToXMLHierarchyOver.Image = CType(resources.GetObject("imgExportToXMLHierarchyOver.Image"), System.Drawing.Image)
        Me.imgExportToXMLHierarchyOver.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToXMLHierarchyOver.Name = "imgExportToXMLHierarchyOver"
        Me.imgExportToXMLHierarchyOver.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToXMLHierarchyOver.TabIndex = 4
        Me.imgExportToXMLHierarchyOver.TabStop = False
        '
        'imgExportToXMLHierarchyDown
        '
        Me.imgExportToXMLHierarchyDown.Image = CType(resources.GetObject("imgExportToXMLHierarchyDown.Image"), System.Drawing.Image)
        Me.imgExportToXMLHierarchyDown.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToXMLHierarchyDown.Name = "imgExportToXMLHierarchyDown"
        Me.imgExportToXMLHierarchyDown.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToXMLHierarchyDown.TabIndex = 3
        Me.imgExportToXMLHierarchyDown.TabStop = False
        '
        'imgExportToXMLHierarchyDisabled
        '
        Me.imgExportToXMLHierarchyDisabled.Image = CType(resources.GetObject("imgExportToXMLHierarchyDisabled.Image"), System.Drawing.Image)
        Me.imgExportToXMLHierarchyDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgExportToXMLHierarchyDisabled.Name = "imgExportToXMLHierarchyDisabled"
        Me.imgExportToXMLHierarchyDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgExportToXMLHierarchyDisabled.TabIndex = 6
        Me.imgExportToXMLHierarchyDisabled.TabStop = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Gray
        Me.Label10.Location = New System.Drawing.Point(790, 4)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(1, 32)
        Me.Label10.TabIndex = 18
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(791, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(1, 32)
        Me.Label11.TabIndex = 17
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Gray
        Me.Label12.Location = New System.Drawing.Point(390, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(1, 32)
        Me.Label12.TabIndex = 18
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(390, 4)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(2, 32)
        Me.Label13.TabIndex = 17
        '
        'pnlGenerateProcessHierarchy
        '
        Me.pnlGenerateProcessHierarchy.Controls.Add(Me.imgGenerateProcessHierarchy)
        Me.pnlGenerateProcessHierarchy.Controls.Add(Me.imgGenerateProcessHierarchyOver)
        Me.pnlGenerateProcessHierarchy.Controls.Add(Me.imgGenerateProcessHierarchyDown)
        Me.pnlGenerateProcessHierarchy.Controls.Add(Me.imgGenerateProcessHierarchyDisabled)
        Me.pnlGenerateProcessHierarchy.Location = New System.Drawing.Point(322, 4)
        Me.pnlGenerateProcessHierarchy.Name = "pnlGenerateProcessHierarchy"
        Me.pnlGenerateProcessHierarchy.Size = New System.Drawing.Size(32, 32)
        Me.pnlGenerateProcessHierarchy.TabIndex = 35
        '
        'imgGenerateProcessHierarchy
        '
        Me.imgGenerateProcessHierarchy.Image = CType(resources.GetObject("imgGenerateProcessHierarchy.Image"), System.Drawing.Image)
        Me.imgGenerateProcessHierarchy.Location = New System.Drawing.Point(0, 0)
        Me.imgGenerateProcessHierarchy.Name = "imgGenerateProcessHierarchy"
        Me.imgGenerateProcessHierarchy.Size = New System.Drawing.Size(32, 32)
        Me.imgGenerateProcessHierarchy.TabIndex = 38
        Me.imgGenerateProcessHierarchy.TabStop = False
        '
        'imgGenerateProcessHierarchyOver
        '
        Me.imgGenerateProcessHierarchyOver.Image = CType(resources.GetObject("imgGenerateProcessHierarchyOver.Image"), System.Drawing.Image)
        Me.imgGenerateProcessHierarchyOver.Location = New System.Drawing.Point(0, 0)
        Me.imgGenerateProcessHierarchyOver.Name = "imgGenerateProcessHierarchyOver"
        Me.imgGenerateProcessHierarchyOver.Size = New System.Drawing.Size(32, 32)
        Me.imgGenerateProcessHierarchyOver.TabIndex = 37
        Me.imgGenerateProcessHierarchyOver.TabStop = False
        '
        'imgGenerateProcessHierarchyDown
        '
        Me.imgGenerateProcessHierarchyDown.Image = CType(resources.GetObject("imgGenerateProcessHierarchyDown.Image"), System.Drawing.Image)
        Me.imgGenerateProcessHierarchyDown.Location = New System.Drawing.Point(0, 0)
        Me.imgGenerateProcessHierarchyDown.Name = "imgGenerateProcessHierarchyDown"
        Me.imgGenerateProcessHierarchyDown.Size = New System.Drawing.Size(32, 32)
        Me.imgGenerateProcessHierarchyDown.TabIndex = 36
        Me.imgGenerateProcessHierarchyDown.TabStop = False
        '
        'imgGenerateProcessHierarchyDisabled
        '
        Me.imgGenerateProcessHierarchyDisabled.Image = CType(resources.GetObject("imgGenerateProcessHierarchyDisabled.Image"), System.Drawing.Image)
        Me.imgGenerateProcessHierarchyDisabled.Location = New System.Drawing.Point(0, 0)
        Me.imgGenerateProcessHierarchyDisabled.Name = "imgGenerateProcessHierarchyDisabled"
        Me.imgGenerateProcessHierarchyDisabled.Size = New System.Drawing.Size(32, 32)
        Me.imgGenerateProcessHierarchyDisabled.TabIndex = 35
        Me.imgGenerateProcessHierarchyDisabled.TabStop = False
        '
        'pnlShortcutsMain
        '
        Me.pnlShortcutsMain.Controls.Add(Me.pnlMain)
        Me.pnlShortcutsMain.Controls.Add(Me.pnlShortcuts)
        Me.pnlShortcutsMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlShortcutsMain.Location = New System.Drawing.Point(0, 44)
        Me.pnlShortcutsMain.Name = "pnlShortcutsMain"
        Me.pnlShortcutsMain.Size = New System.Drawing.Size(1085, 559)
        Me.pnlShortcutsMain.TabIndex = 35
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlMapsList)
        Me.pnlMain.Controls.Add(Me.splProgress)
        Me.pnlMain.Controls.Add(Me.pnlProgress)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(146, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(939, 559)
        Me.pnlMain.TabIndex = 31
        '
        'pnlMapsList
        '
        Me.pnlMapsList.Controls.Add(Me.TabControl1)
        Me.pnlMapsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMapsList.Location = New System.Drawing.Point(0, 0)
        Me.pnlMapsList.Name = "pnlMapsList"
        Me.pnlMapsList.Size = New System.Drawing.Size(939, 316)
        Me.pnlMapsList.TabIndex = 5
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabpageProcessingScope)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(939, 316)
        Me.TabControl1.TabIndex = 7
        '
        'tabpageProcessingScope
        '
        Me.tabpageProcessingScope.Controls.Add(Me.imgLoading)
        Me.tabpageProcessingScope.Controls.Add(Me.lvwMaps)
        Me.tabpageProcessingScope.Location = New System.Drawing.Point(4, 22)
        Me.tabpageProcessingScope.Name = "tabpageProcessingScope"
        Me.tabpageProcessingScope.Size = New System.Drawing.Size(931, 290)
        Me.tabpageProcessingScope.TabIndex = 0
        Me.tabpageProcessingScope.Text = "Processing Scope"
        '
        'imgLoading
        '
        Me.imgLoading.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.imgLoading.BackColor = System.Drawing.Color.Transparent
        Me.imgLoading.Image = CType(resources.GetObject("imgLoading.Image"), System.Drawing.Image)
        Me.imgLoading.InitialImage = Nothing
        Me.imgLoading.Location = New System.Drawing.Point(429, 152)
        Me.imgLoading.Name = "imgLoading"
        Me.imgLoading.Size = New System.Drawing.Size(34, 34)
        Me.imgLoading.TabIndex = 23
        Me.imgLoading.TabStop = False
        Me.imgLoading.Visible = False
        '
        'lvwMaps
        '
        Me.lvwMaps.CheckBoxes = True
        Me.lvwMaps.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colHeadPath, Me.colHeadMapName, Me.colHeadExtension, Me.colHeadMapSize, Me.colHeadMapDateModified, Me.colHeadMapComplexity, Me.colHeadLoadState})
        Me.lvwMaps.ContextMenu = Me.cmMapScope
        Me.lvwMaps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwMaps.FullRowSelect = True
        Me.lvwMaps.GridLines = True
        Me.lvwMaps.HideSelection = False
        Me.lvwMaps.Location = New System.Drawing.Point(0, 0)
        Me.lvwMaps.Name = "lvwMaps"
        Me.lvwMaps.Size = New System.Drawing.Size(931, 290)
        Me.lvwMaps.TabIndex = 6
        Me.lvwMaps.UseCompatibleStateImageBehavior = False
        Me.lvwMaps.View = System.Windows.Forms.View.Details
        '
        'colHeadPath
        '
        Me.colHeadPath.Text = "Path"
        Me.colHeadPath.Width = 240
        '
        'colHeadMapName
        '
        Me.colHeadMapName.Text = "Name"
        Me.colHeadMapName.Width = 150
        '
        'colHeadExtension
        '
        Me.colHeadExtension.Text = "Extension"
        Me.colHeadExtension.Width = 80
        '
        'colHeadMapSize
        '
        Me.colHeadMapSize.Text = "Size"
        Me.colHeadMapSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'colHeadMapDateModified
        '
        Me.colHeadMapDateModified.Text = "Date Modified"
        Me.colHeadMapDateModified.Width = 80
        '
        'colHeadMapComplexity
        '
        Me.colHeadMapComplexity.Text = "Complexity"
        Me.colHeadMapComplexity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colHeadMapComplexity.Width = 80
        '
        'colHeadLoadState
        '
        Me.colHeadLoadState.Text = "Load State"
        Me.colHeadLoadState.Width = 150
        '
        'splProgress
        '
        Me.splProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splProgress.Location = New System.Drawing.Point(0, 316)
        Me.splProgress.Name = "splProgress"
        Me.splProgress.Size = New System.Drawing.Size(939, 3)
        Me.splProgress.TabIndex = 5
        Me.splProgress.TabStop = False
        '
        'pnlProgress
        '
        Me.pnlProgress.Controls.Add(Me.pnlProgressTextWindows)
        Me.pnlProgress.Controls.Add(Me.pnlProgressTop)
        Me.pnlProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlProgress.Location = New System.Drawing.Point(0, 319)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(939, 240)
        Me.pnlProgress.TabIndex = 16
        '
        'pnlProgressTextWindows
        '
        Me.pnlProgressTextWindows.Controls.Add(Me.pnlProgressWindow)
        Me.pnlProgressTextWindows.Controls.Add(Me.splInfoException)
        Me.pnlProgressTextWindows.Controls.Add(Me.pnlExceptionWindow)
        Me.pnlProgressTextWindows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProgressTextWindows.Location = New System.Drawing.Point(0, 70)
        Me.pnlProgressTextWindows.Name = "pnlProgressTextWindows"
        Me.pnlProgressTextWindows.Size = New System.Drawing.Size(939, 170)
        Me.pnlProgressTextWindows.TabIndex = 23
        '
        'pnlProgressWindow
        '
        Me.pnlProgressWindow.Controls.Add(Me.rtxtInformation)
        Me.pnlProgressWindow.Controls.Add(Me.txtProgressCaption)
        Me.pnlProgressWindow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProgressWindow.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgressWindow.Name = "pnlProgressWindow"
        Me.pnlProgressWindow.Size = New System.Drawing.Size(744, 170)
        Me.pnlProgressWindow.TabIndex = 24
        '
        'rtxtInformation
        '
        Me.rtxtInformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtInformation.Location = New System.Drawing.Point(0, 20)
        Me.rtxtInformation.Multiline = True
        Me.rtxtInformation.Name = "rtxtInformation"
        Me.rtxtInformation.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.rtxtInformation.Size = New System.Drawing.Size(744, 150)
        Me.rtxtInformation.TabIndex = 26
        Me.rtxtInformation.WordWrap = False
        '
        'txtProgressCaption
        '
        Me.txtProgressCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProgressCaption.Enabled = False
        Me.txtProgressCaption.Location = New System.Drawing.Point(0, 0)
        Me.txtProgressCaption.Name = "txtProgressCaption"
        Me.txtProgressCaption.Size = New System.Drawing.Size(744, 20)
        Me.txtProgressCaption.TabIndex = 25
        Me.txtProgressCaption.Text = "Progress"
        '
        'splInfoException
        '
        Me.splInfoException.Dock = System.Windows.Forms.DockStyle.Right
        Me.splInfoException.Location = New System.Drawing.Point(744, 0)
        Me.splInfoException.Name = "splInfoException"
        Me.splInfoException.Size = New System.Drawing.Size(3, 170)
        Me.splInfoException.TabIndex = 5
        Me.splInfoException.TabStop = False
        '
        'pnlExceptionWindow
        '
        Me.pnlExceptionWindow.Controls.Add(Me.rtxtException)
        Me.pnlExceptionWindow.Controls.Add(Me.txtExceptionWindowLabel)
        Me.pnlExceptionWindow.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlExceptionWindow.Location = New System.Drawing.Point(747, 0)
        Me.pnlExceptionWindow.Name = "pnlExceptionWindow"
        Me.pnlExceptionWindow.Size = New System.Drawing.Size(192, 170)
        Me.pnlExceptionWindow.TabIndex = 27
        '
        'rtxtException
        '
        Me.rtxtException.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtException.ForeColor = System.Drawing.Color.IndianRed
        Me.rtxtException.Location = New System.Drawing.Point(0, 20)
        Me.rtxtException.Multiline = True
        Me.rtxtException.Name = "rtxtException"
        Me.rtxtException.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.rtxtException.Size = New System.Drawing.Size(192, 150)
        Me.rtxtException.TabIndex = 29
        Me.rtxtException.WordWrap = False
        '
        'txtExceptionWindowLabel
        '
        Me.txtExceptionWindowLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtExceptionWindowLabel.Enabled = False
        Me.txtExceptionWindowLabel.Location = New System.Drawing.Point(0, 0)
        Me.txtExceptionWindowLabel.Name = "txtExceptionWindowLabel"
        Me.txtExceptionWindowLabel.Size = New System.Drawing.Size(192, 20)
        Me.txtExceptionWindowLabel.TabIndex = 28
        Me.txtExceptionWindowLabel.Text = "User Actions Required"
        '
        'pnlProgressTop
        '
        Me.pnlProgressTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.pnlProgressTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlProgressTop.Controls.Add(Me.Label1)
        Me.pnlProgressTop.Controls.Add(Me.lblCurrentAction)
        Me.pnlProgressTop.Controls.Add(Me.lblTimeRemaining)
        Me.pnlProgressTop.Controls.Add(Me.btnCancel)
        Me.pnlProgressTop.Controls.Add(Me.prgMainProgress)
        Me.pnlProgressTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlProgressTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgressTop.Name = "pnlProgressTop"
        Me.pnlProgressTop.Size = New System.Drawing.Size(939, 70)
        Me.pnlProgressTop.TabIndex = 17
        Me.pnlProgressTop.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(112, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Time Remaining:"
        '
        'lblCurrentAction
        '
        Me.lblCurrentAction.Location = New System.Drawing.Point(112, 4)
        Me.lblCurrentAction.Name = "lblCurrentAction"
        Me.lblCurrentAction.Size = New System.Drawing.Size(572, 16)
        Me.lblCurrentAction.TabIndex = 19
        Me.lblCurrentAction.Text = "Current Action"
        '
        'lblTimeRemaining
        '
        Me.lblTimeRemaining.Location = New System.Drawing.Point(210, 22)
        Me.lblTimeRemaining.Name = "lblTimeRemaining"
        Me.lblTimeRemaining.Size = New System.Drawing.Size(476, 16)
        Me.lblTimeRemaining.TabIndex = 21
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(9, 12)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 18
        Me.btnCancel.Text = "Cancel"
        '
        'prgMainProgress
        '
        Me.prgMainProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.prgMainProgress.Location = New System.Drawing.Point(0, 41)
        Me.prgMainProgress.Name = "prgMainProgress"
        Me.prgMainProgress.Size = New System.Drawing.Size(935, 25)
        Me.prgMainProgress.TabIndex = 22
        '
        'pnlShortcuts
        '
        Me.pnlShortcuts.AutoScroll = True
        Me.pnlShortcuts.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.pnlShortcuts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlShortcuts.Controls.Add(Me.lblHelp)
        Me.pnlShortcuts.Controls.Add(Me.CmdHelp)
        Me.pnlShortcuts.Controls.Add(Me.lblPublishedMapViewer)
        Me.pnlShortcuts.Controls.Add(Me.lblMapControlConsol)
        Me.pnlShortcuts.Controls.Add(Me.cmdSupportForum)
        Me.pnlShortcuts.Controls.Add(Me.cmdMapsList)
        Me.pnlShortcuts.Controls.Add(Me.cmdHTML)
        Me.pnlShortcuts.Controls.Add(Me.lblSupportForum)
        Me.pnlShortcuts.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlShortcuts.Location = New System.Drawing.Point(0, 0)
        Me.pnlShortcuts.Name = "pnlShortcuts"
        Me.pnlShortcuts.Size = New System.Drawing.Size(146, 559)
        Me.pnlShortcuts.TabIndex = 1
        '
        'lblHelp
        '
        Me.lblHelp.AutoSize = True
        Me.lblHelp.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHelp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.lblHelp.Location = New System.Drawing.Point(28, 516)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(64, 16)
        Me.lblHelp.TabIndex = 10
        Me.lblHelp.Text = "Need Help ?"
        Me.lblHelp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmdHelp
        '
        Me.CmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdHelp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CmdHelp.Image = CType(resources.GetObject("CmdHelp.Image"), System.Drawing.Image)
        Me.CmdHelp.Location = New System.Drawing.Point(22, 423)
        Me.CmdHelp.Name = "CmdHelp"
        Me.CmdHelp.Size = New System.Drawing.Size(83, 83)
        Me.CmdHelp.TabIndex = 9
        '
        'lblPublishedMapViewer
        '
        Me.lblPublishedMapViewer.AutoSize = True
        Me.lblPublishedMapViewer.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPublishedMapViewer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.lblPublishedMapViewer.Location = New System.Drawing.Point(9, 240)
        Me.lblPublishedMapViewer.Name = "lblPublishedMapViewer"
        Me.lblPublishedMapViewer.Size = New System.Drawing.Size(104, 16)
        Me.lblPublishedMapViewer.TabIndex = 8
        Me.lblPublishedMapViewer.Text = "Renvarex Home Page"
        Me.lblPublishedMapViewer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMapControlConsol
        '
        Me.lblMapControlConsol.AutoSize = True
        Me.lblMapControlConsol.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMapControlConsol.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.lblMapControlConsol.Location = New System.Drawing.Point(6, 104)
        Me.lblMapControlConsol.Name = "lblMapControlConsol"
        Me.lblMapControlConsol.Size = New System.Drawing.Size(109, 16)
        Me.lblMapControlConsol.TabIndex = 6
        Me.lblMapControlConsol.Text = "Map Control Console"
        Me.lblMapControlConsol.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdSupportForum
        '
        Me.cmdSupportForum.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSupportForum.ForeColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.cmdSupportForum.Image = CType(resources.GetObject("cmdSupportForum.Image"), System.Drawing.Image)
        Me.cmdSupportForum.Location = New System.Drawing.Point(22, 293)
        Me.cmdSupportForum.Name = "cmdSupportForum"
        Me.cmdSupportForum.Size = New System.Drawing.Size(83, 83)
        Me.cmdSupportForum.TabIndex = 5
        '
        'cmdMapsList
        '
        Me.cmdMapsList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdMapsList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.cmdMapsList.Image = CType(resources.GetObject("cmdMapsList.Image"), System.Drawing.Image)
        Me.cmdMapsList.Location = New System.Drawing.Point(22, 8)
        Me.cmdMapsList.Name = "cmdMapsList"
        Me.cmdMapsList.Size = New System.Drawing.Size(83, 83)
        Me.cmdMapsList.TabIndex = 2
        '
        'cmdHTML
        '
        Me.cmdHTML.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdHTML.ForeColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.cmdHTML.Image = CType(resources.GetObject("cmdHTML.Image"), System.Drawing.Image)
        Me.cmdHTML.Location = New System.Drawing.Point(22, 144)
        Me.cmdHTML.Name = "cmdHTML"
        Me.cmdHTML.Size = New System.Drawing.Size(83, 83)
        Me.cmdHTML.TabIndex = 3
        '
        'lblSupportForum
        '
        Me.lblSupportForum.AutoSize = True
        Me.lblSupportForum.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSupportForum.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.lblSupportForum.Location = New System.Drawing.Point(44, 389)
        Me.lblSupportForum.Name = "lblSupportForum"
        Me.lblSupportForum.Size = New System.Drawing.Size(47, 16)
        Me.lblSupportForum.TabIndex = 8
        Me.lblSupportForum.Text = "Support"
        Me.lblSupportForum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1085, 625)
        Me.Controls.Add(Me.pnlShortcutsMain)
        Me.Controls.Add(Me.pnlToolbar)
        Me.Controls.Add(Me.StatusBar1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(11, 49)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Process Navigator"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.grpPasswordSettings.ResumeLayout(False)
        Me.grpPasswordSettings.PerformLayout()
        CType(Me.numReviewPeriod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlToolbar.ResumeLayout(False)
        Me.pnlImportProperties.ResumeLayout(False)
        CType(Me.imgImportProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportPropertiesDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportPropertiesOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportPropertiesDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImportFromVSDVisio.ResumeLayout(False)
        CType(Me.imgImportFromVSDVisio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportFromVSDVisioOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportFromVSDVisioDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportFromVSDVisioDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImportFromXMLExcel.ResumeLayout(False)
        CType(Me.imgImportFromXMLExcel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportFromXMLExcelDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportFromXMLExcelOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportFromExcelDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportFromXMLExcelDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImportFromXMLCatalogue.ResumeLayout(False)
        CType(Me.imgImportFromXMLCatalogue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportfromXMLCatalogueOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportFromXMLCatalogueDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgImportFromXMLCatalogueDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportToVisio.ResumeLayout(False)
        CType(Me.imgExportToVisio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToVisioOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToVisioDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToVisioDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportToSingleExcel.ResumeLayout(False)
        CType(Me.imgExportToSingleExcel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToSingleExcelOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToSingleExcelDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToSingleExcelDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportToMultipleExcel.ResumeLayout(False)
        CType(Me.imgExportToMultipleExcel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToMultipleExcelOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToMultipleExcelDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToMultipleExcelDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGeneratePlanningChart.ResumeLayout(False)
        CType(Me.imgGeneratePlanningChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgGeneratePlanningChartOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgGeneratePlanningChartDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgGeneratePlanningChartDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReplaceShapes.ResumeLayout(False)
        CType(Me.imgReplaceShapes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgReplaceShapesOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgReplaceShapesDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgReplaceShapesDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlNewExcelProcess.ResumeLayout(False)
        CType(Me.imgNewExcelProcess, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgNewExcelProcessOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgNewExcelProcessDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgNewExcelProcessDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlNewVisioProcess.ResumeLayout(False)
        CType(Me.imgNewVisioProcess, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgNewVisioProcessOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgNewVisioProcessDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgNewVisioProcessDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReplaceData.ResumeLayout(False)
        CType(Me.imgReplaceData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgReplaceDataOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgReplaceDataDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgReplaceDataDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOptions.ResumeLayout(False)
        CType(Me.imgOptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgOptionsOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgOptionsDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgOptionsDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCheckForUpdates.ResumeLayout(False)
        CType(Me.imgCheckForUpdates, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgCheckForUpdatesOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgCheckForUpdatesDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgCheckForUpdatesDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGenerateNextLevel.ResumeLayout(False)
        CType(Me.imgGenerateNextLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgGenerateNextLevelOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgGenerateNextLevelDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgGenerateNextLevelDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRefreshOffPageConnectors.ResumeLayout(False)
        CType(Me.imgRefreshOffPageConnectors, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgRefreshOffPageConnectorsOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgRefreshOffPageConnectorsDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgRefreshOffPageConnectorsDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHelp.ResumeLayout(False)
        CType(Me.imgHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgHelpOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgHelpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgHelpDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOtherReport.ResumeLayout(False)
        CType(Me.imgOtherReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgOtherReportOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgOtherReportDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgOtherReportDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReplaceHyperlinks.ResumeLayout(False)
        CType(Me.imgReplaceHyperlinks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgReplaceHyperlinksOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgReplaceHyperlinksDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgReplaceHyperlinksDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMappingOptions.ResumeLayout(False)
        CType(Me.imgMappingOptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgMappingOptionsOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgMappingOptionsDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgMappingOptionsDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportToProject.ResumeLayout(False)
        CType(Me.imgExportToProject, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToProjectOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToProjectDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToProjectDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportToXMLCatalogue.ResumeLayout(False)
        CType(Me.imgExportToXMLCatalogue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToXMLCatalogueOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToXMLCatalogueDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToXMLCatalogueDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportToHTML.ResumeLayout(False)
        CType(Me.imgExportToHTML, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToHTMLOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToHTMLDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToHTMLDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportToDataBase.ResumeLayout(False)
        CType(Me.imgExportToDataBase, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToDataBaseOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToDataBaseDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToDataBaseDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportToXMLHierarchy.ResumeLayout(False)
        CType(Me.imgExportToXMLHierarchy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToXMLHierarchyOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToXMLHierarchyDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgExportToXMLHierarchyDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGenerateProcessHierarchy.ResumeLayout(False)
        CType(Me.imgGenerateProcessHierarchy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgGenerateProcessHierarchyOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgGenerateProcessHierarchyDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgGenerateProcessHierarchyDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlShortcutsMain.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMapsList.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tabpageProcessingScope.ResumeLayout(False)
        CType(Me.imgLoading, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlProgressTextWindows.ResumeLayout(False)
        Me.pnlProgressWindow.ResumeLayout(False)
        Me.pnlProgressWindow.PerformLayout()
        Me.pnlExceptionWindow.ResumeLayout(False)
        Me.pnlExceptionWindow.PerformLayout()
        Me.pnlProgressTop.ResumeLayout(False)
        Me.pnlShortcuts.ResumeLayout(False)
        Me.pnlShortcuts.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
