Partial Friend Class frmOptions
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.tabControlOptions = New System.Windows.Forms.TabControl
        Me.tabMapLocations = New System.Windows.Forms.TabPage
        Me.cmdProcessMetricsReportOutputBrowse = New System.Windows.Forms.Button
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtProcessMetricsReportOutput = New System.Windows.Forms.TextBox
        Me.cboProcessMetricsTemplatesBrowse = New System.Windows.Forms.Button
        Me.Label18 = New System.Windows.Forms.Label
        Me.txtProcessMetricsTemplates = New System.Windows.Forms.TextBox
        Me.cmdMultiMapRootLocation = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtMultiMapRootLocation = New System.Windows.Forms.TextBox
        Me.cmdIntranetBrowse = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtIntranetLocation = New System.Windows.Forms.TextBox
        Me.tabOffPageConnectors = New System.Windows.Forms.TabPage
        Me.chkTopLevelLinkOnly = New System.Windows.Forms.CheckBox
        Me.chkEnforceLevelMatching = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optOPCLinkTypeName = New System.Windows.Forms.RadioButton
        Me.optOPCLinkTypeProperty = New System.Windows.Forms.RadioButton
        Me.optOPCLinkTypeNameAndProperty = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.picOPCDisplay = New System.Windows.Forms.PictureBox
        Me.grpOPCStyle = New System.Windows.Forms.GroupBox
        Me.optMultipleOPC = New System.Windows.Forms.RadioButton
        Me.optSingleOPC = New System.Windows.Forms.RadioButton
        Me.tabExcel = New System.Windows.Forms.TabPage
        Me.grpRefreshExcel = New System.Windows.Forms.GroupBox
        Me.chk1FeedbackEmail = New System.Windows.Forms.CheckBox
        Me.grpExcelImport = New System.Windows.Forms.GroupBox
        Me.lblMaxNonRenvarexShapes = New System.Windows.Forms.Label
        Me.udMaxNonRenvarexShapes = New System.Windows.Forms.NumericUpDown
        Me.tabReplaceHyperlink = New System.Windows.Forms.TabPage
        Me.cmdRollbackBrowse = New System.Windows.Forms.Button
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtRollbackLocation = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.numRollbackPurgeDays = New System.Windows.Forms.NumericUpDown
        Me.chkEnableRollback = New System.Windows.Forms.CheckBox
        Me.grpRollbacks = New System.Windows.Forms.GroupBox
        Me.rbRollbackPruneAndKeep = New System.Windows.Forms.RadioButton
        Me.rbRollbackDelete = New System.Windows.Forms.RadioButton
        Me.tabExport = New System.Windows.Forms.TabPage
        Me.grpExcelExport = New System.Windows.Forms.GroupBox
        Me.lblPropertiesStatus = New System.Windows.Forms.Label
        Me.dgDataTypes = New System.Windows.Forms.DataGridView
        Me.colProperty = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colrowVisioDataType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnLoadDataTypes = New System.Windows.Forms.Button
        Me.txtPropertiesXMLFile = New System.Windows.Forms.TextBox
        Me.cmdPropertiesXMLFile = New System.Windows.Forms.Button
        Me.chkOverrideDataTypes = New System.Windows.Forms.CheckBox
        Me.chkBlockExport = New System.Windows.Forms.CheckBox
        Me.tabFeaturePreviews = New System.Windows.Forms.TabPage
        Me.chkAspose = New System.Windows.Forms.CheckBox
        Me.chkEnableDFL = New System.Windows.Forms.CheckBox
        Me.chkEnableProcessMetrics = New System.Windows.Forms.CheckBox
        Me.chkColourParentDeliverable = New System.Windows.Forms.CheckBox
        Me.chkOpenInNewWindow = New System.Windows.Forms.CheckBox
        Me.chkAddRHLTA = New System.Windows.Forms.CheckBox
        Me.chkRunInAdvancedMode = New System.Windows.Forms.CheckBox
        Me.chkCreateLabel = New System.Windows.Forms.CheckBox
        Me.chkWhiteSpaceIsSignificant = New System.Windows.Forms.CheckBox
        Me.tabE2E = New System.Windows.Forms.TabPage
        Me.chkProcessIslands = New System.Windows.Forms.CheckBox
        Me.chkUngroupOnDrop = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.tabCommandLineAutomation = New System.Windows.Forms.TabPage
        Me.lblTaskDefinitionFile = New System.Windows.Forms.Label
        Me.Line6 = New System.Windows.Forms.Label
        Me.txtTaskDefinitionFile = New System.Windows.Forms.TextBox
        Me.cmdTaskDefinitionFile = New System.Windows.Forms.Button
        Me.lblLogArchiveLocation = New System.Windows.Forms.Label
        Me.Line8 = New System.Windows.Forms.Label
        Me.txtLogArchiveLocation = New System.Windows.Forms.TextBox
        Me.cmdLogArchiveLocation = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.tabMapMaintenance = New System.Windows.Forms.TabPage
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtMatchingRules = New System.Windows.Forms.TextBox
        Me.cmMatchingRules = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtLevelPropertyName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkDeleteDuplicates = New System.Windows.Forms.CheckBox
        Me.tabLogging = New System.Windows.Forms.TabPage
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmdAuditTrail = New System.Windows.Forms.Button
        Me.txtAuditTrail = New System.Windows.Forms.TextBox
        Me.chkAuditTrail = New System.Windows.Forms.CheckBox
        Me.cmdUARBrowse = New System.Windows.Forms.Button
        Me.txtUARLog = New System.Windows.Forms.TextBox
        Me.cmdProgressBrowse = New System.Windows.Forms.Button
        Me.txtProgressLog = New System.Windows.Forms.TextBox
        Me.chkLogActionWindow = New System.Windows.Forms.CheckBox
        Me.chkLogProgressWindow = New System.Windows.Forms.CheckBox
        Me.tabSimulate = New System.Windows.Forms.TabPage
        Me.grpSimulate = New System.Windows.Forms.GroupBox
        Me.lblWebServerRoot = New System.Windows.Forms.Label
        Me.txtWebServerRoot = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtProcessMetrics = New System.Windows.Forms.TextBox
        Me.cmdProcessMetrics = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.cbTimeUnits = New System.Windows.Forms.ComboBox
        Me.chkAggregateVertically = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.numSweepMax = New System.Windows.Forms.NumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.numSimulationRuns = New System.Windows.Forms.NumericUpDown
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me._picOptions_3 = New System.Windows.Forms.Panel
        Me.fraSample4 = New System.Windows.Forms.GroupBox
        Me._picOptions_2 = New System.Windows.Forms.Panel
        Me.fraSample3 = New System.Windows.Forms.GroupBox
        Me._picOptions_1 = New System.Windows.Forms.Panel
        Me.fraSample2 = New System.Windows.Forms.GroupBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.tabControlOptions.SuspendLayout()
        Me.tabMapLocations.SuspendLayout()
        Me.tabOffPageConnectors.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picOPCDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOPCStyle.SuspendLayout()
        Me.tabExcel.SuspendLayout()
        Me.grpRefreshExcel.SuspendLayout()
        Me.grpExcelImport.SuspendLayout()
        CType(Me.udMaxNonRenvarexShapes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabReplaceHyperlink.SuspendLayout()
        CType(Me.numRollbackPurgeDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRollbacks.SuspendLayout()
        Me.tabExport.SuspendLayout()
        Me.grpExcelExport.SuspendLayout()
        CType(Me.dgDataTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabFeaturePreviews.SuspendLayout()
        Me.tabE2E.SuspendLayout()
        Me.tabCommandLineAutomation.SuspendLayout()
        Me.tabMapMaintenance.SuspendLayout()
        Me.tabLogging.SuspendLayout()
        Me.tabSimulate.SuspendLayout()
        Me.grpSimulate.SuspendLayout()
        CType(Me.numSweepMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSimulationRuns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._picOptions_3.SuspendLayout()
        Me._picOptions_2.SuspendLayout()
        Me._picOptions_1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabControlOptions
        '
        Me.tabControlOptions.Controls.Add(Me.tabMapLocations)
        Me.tabControlOptions.Controls.Add(Me.tabOffPageConnectors)
        Me.tabControlOptions.Controls.Add(Me.tabExcel)
        Me.tabControlOptions.Controls.Add(Me.tabReplaceHyperlink)
        Me.tabControlOptions.Controls.Add(Me.tabExport)
        Me.tabControlOptions.Controls.Add(Me.tabFeaturePreviews)
        Me.tabControlOptions.Controls.Add(Me.tabE2E)
        Me.tabControlOptions.Controls.Add(Me.tabCommandLineAutomation)
        Me.tabControlOptions.Controls.Add(Me.tabMapMaintenance)
        Me.tabControlOptions.Controls.Add(Me.tabLogging)
        Me.tabControlOptions.Controls.Add(Me.tabSimulate)
        Me.tabControlOptions.Location = New System.Drawing.Point(8, 12)
        Me.tabControlOptions.Multiline = True
        Me.tabControlOptions.Name = "tabControlOptions"
        Me.tabControlOptions.SelectedIndex = 0
        Me.tabControlOptions.Size = New System.Drawing.Size(596, 320)
        Me.tabControlOptions.TabIndex = 50
        '
        'tabMapLocations
        '
        Me.tabMapLocations.Controls.Add(Me.cmdProcessMetricsReportOutputBrowse)
        Me.tabMapLocations.Controls.Add(Me.Label19)
        Me.tabMapLocations.Controls.Add(Me.txtProcessMetricsReportOutput)
        Me.tabMapLocations.Controls.Add(Me.cboProcessMetricsTemplatesBrowse)
        Me.tabMapLocations.Controls.Add(Me.Label18)
        Me.tabMapLocations.Controls.Add(Me.txtProcessMetricsTemplates)
        Me.tabMapLocations.Controls.Add(Me.cmdMultiMapRootLocation)
        Me.tabMapLocations.Controls.Add(Me.Label16)
        Me.tabMapLocations.Controls.Add(Me.txtMultiMapRootLocation)
        Me.tabMapLocations.Controls.Add(Me.cmdIntranetBrowse)
        Me.tabMapLocations.Controls.Add(Me.Label1)
        Me.tabMapLocations.Controls.Add(Me.txtIntranetLocation)
        Me.tabMapLocations.Location = New System.Drawing.Point(4, 42)
        Me.tabMapLocations.Name = "tabMapLocations"
        Me.tabMapLocations.Size = New System.Drawing.Size(588, 274)
        Me.tabMapLocations.TabIndex = 0
        Me.tabMapLocations.Text = "Locations"
        '
        'cmdProcessMetricsReportOutputBrowse
        '
        Me.cmdProcessMetricsReportOutputBrowse.Location = New System.Drawing.Point(480, 236)
        Me.cmdProcessMetricsReportOutputBrowse.Name = "cmdProcessMetricsReportOutputBrowse"
        Me.cmdProcessMetricsReportOutputBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdProcessMetricsReportOutputBrowse.TabIndex = 8
        Me.cmdProcessMetricsReportOutputBrowse.Text = "Browse..."
        Me.cmdProcessMetricsReportOutputBrowse.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(32, 214)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(155, 14)
        Me.Label19.TabIndex = 16
        Me.Label19.Text = "Process Metrics Report Output"
        '
        'txtProcessMetricsReportOutput
        '
        Me.txtProcessMetricsReportOutput.Location = New System.Drawing.Point(35, 239)
        Me.txtProcessMetricsReportOutput.Name = "txtProcessMetricsReportOutput"
        Me.txtProcessMetricsReportOutput.Size = New System.Drawing.Size(429, 20)
        Me.txtProcessMetricsReportOutput.TabIndex = 7
        '
        'cboProcessMetricsTemplatesBrowse
        '
        Me.cboProcessMetricsTemplatesBrowse.Location = New System.Drawing.Point(480, 172)
        Me.cboProcessMetricsTemplatesBrowse.Name = "cboProcessMetricsTemplatesBrowse"
        Me.cboProcessMetricsTemplatesBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cboProcessMetricsTemplatesBrowse.TabIndex = 6
        Me.cboProcessMetricsTemplatesBrowse.Text = "Browse..."
        Me.cboProcessMetricsTemplatesBrowse.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(32, 151)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(136, 14)
        Me.Label18.TabIndex = 13
        Me.Label18.Text = "Process Metrics Templates"
        '
        'txtProcessMetricsTemplates
        '
        Me.txtProcessMetricsTemplates.Location = New System.Drawing.Point(35, 175)
        Me.txtProcessMetricsTemplates.Name = "txtProcessMetricsTemplates"
        Me.txtProcessMetricsTemplates.Size = New System.Drawing.Size(429, 20)
        Me.txtProcessMetricsTemplates.TabIndex = 5
        '
        'cmdMultiMapRootLocation
        '
        Me.cmdMultiMapRootLocation.Location = New System.Drawing.Point(480, 46)
        Me.cmdMultiMapRootLocation.Name = "cmdMultiMapRootLocation"
        Me.cmdMultiMapRootLocation.Size = New System.Drawing.Size(75, 23)
        Me.cmdMultiMapRootLocation.TabIndex = 2
        Me.cmdMultiMapRootLocation.Text = "Browse..."
        Me.cmdMultiMapRootLocation.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(32, 25)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(77, 14)
        Me.Label16.TabIndex = 10
        Me.Label16.Text = "Multi-Map Root"
        '
        'txtMultiMapRootLocation
        '
        Me.txtMultiMapRootLocation.Location = New System.Drawing.Point(35, 47)
        Me.txtMultiMapRootLocation.Name = "txtMultiMapRootLocation"
        Me.txtMultiMapRootLocation.Size = New System.Drawing.Size(429, 20)
        Me.txtMultiMapRootLocation.TabIndex = 1
        '
        'cmdIntranetBrowse
        '
        Me.cmdIntranetBrowse.Location = New System.Drawing.Point(480, 108)
        Me.cmdIntranetBrowse.Name = "cmdIntranetBrowse"
        Me.cmdIntranetBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdIntranetBrowse.TabIndex = 4
        Me.cmdIntranetBrowse.Text = "Browse..."
        Me.cmdIntranetBrowse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 14)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Intranet"
        '
        'txtIntranetLocation
        '
        Me.txtIntranetLocation.Location = New System.Drawing.Point(35, 111)
        Me.txtIntranetLocation.Name = "txtIntranetLocation"
        Me.txtIntranetLocation.Size = New System.Drawing.Size(429, 20)
        Me.txtIntranetLocation.TabIndex = 3
        '
        'tabOffPageConnectors
        '
        Me.tabOffPageConnectors.Controls.Add(Me.chkTopLevelLinkOnly)
        Me.tabOffPageConnectors.Controls.Add(Me.chkEnforceLevelMatching)
        Me.tabOffPageConnectors.Controls.Add(Me.GroupBox1)
        Me.tabOffPageConnectors.Controls.Add(Me.Label5)
        Me.tabOffPageConnectors.Controls.Add(Me.picOPCDisplay)
        Me.tabOffPageConnectors.Controls.Add(Me.grpOPCStyle)
        Me.tabOffPageConnectors.Location = New System.Drawing.Point(4, 23)
        Me.tabOffPageConnectors.Name = "tabOffPageConnectors"
        Me.tabOffPageConnectors.Size = New System.Drawing.Size(588, 293)
        Me.tabOffPageConnectors.TabIndex = 3
        Me.tabOffPageConnectors.Text = "Off-Page Connectors"
        '
        'chkTopLevelLinkOnly
        '
        Me.chkTopLevelLinkOnly.AutoSize = True
        Me.chkTopLevelLinkOnly.Location = New System.Drawing.Point(181, 104)
        Me.chkTopLevelLinkOnly.Name = "chkTopLevelLinkOnly"
        Me.chkTopLevelLinkOnly.Size = New System.Drawing.Size(131, 18)
        Me.chkTopLevelLinkOnly.TabIndex = 2
        Me.chkTopLevelLinkOnly.Text = "Link to Top Level Only"
        Me.chkTopLevelLinkOnly.UseVisualStyleBackColor = True
        '
        'chkEnforceLevelMatching
        '
        Me.chkEnforceLevelMatching.Location = New System.Drawing.Point(16, 104)
        Me.chkEnforceLevelMatching.Name = "chkEnforceLevelMatching"
        Me.chkEnforceLevelMatching.Size = New System.Drawing.Size(136, 16)
        Me.chkEnforceLevelMatching.TabIndex = 1
        Me.chkEnforceLevelMatching.Text = "E&nforce level matching"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optOPCLinkTypeName)
        Me.GroupBox1.Controls.Add(Me.optOPCLinkTypeProperty)
        Me.GroupBox1.Controls.Add(Me.optOPCLinkTypeNameAndProperty)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 144)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(550, 96)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Off-Page Connector Link Criteria"
        '
        'optOPCLinkTypeName
        '
        Me.optOPCLinkTypeName.Location = New System.Drawing.Point(8, 24)
        Me.optOPCLinkTypeName.Name = "optOPCLinkTypeName"
        Me.optOPCLinkTypeName.Size = New System.Drawing.Size(184, 16)
        Me.optOPCLinkTypeName.TabIndex = 0
        Me.optOPCLinkTypeName.Text = "Match on Deliverable name only"
        '
        'optOPCLinkTypeProperty
        '
        Me.optOPCLinkTypeProperty.Location = New System.Drawing.Point(8, 48)
        Me.optOPCLinkTypeProperty.Name = "optOPCLinkTypeProperty"
        Me.optOPCLinkTypeProperty.Size = New System.Drawing.Size(320, 16)
        Me.optOPCLinkTypeProperty.TabIndex = 0
        Me.optOPCLinkTypeProperty.Text = "Match on Deliverable Off-Page Link Reference property only"
        '
        'optOPCLinkTypeNameAndProperty
        '
        Me.optOPCLinkTypeNameAndProperty.Location = New System.Drawing.Point(8, 72)
        Me.optOPCLinkTypeNameAndProperty.Name = "optOPCLinkTypeNameAndProperty"
        Me.optOPCLinkTypeNameAndProperty.Size = New System.Drawing.Size(376, 16)
        Me.optOPCLinkTypeNameAndProperty.TabIndex = 0
        Me.optOPCLinkTypeNameAndProperty.Text = "Match on both Deliverable name and Off-Page Link Reference property"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label5.Location = New System.Drawing.Point(16, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(550, 1)
        Me.Label5.TabIndex = 2
        '
        'picOPCDisplay
        '
        Me.picOPCDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picOPCDisplay.Location = New System.Drawing.Point(430, 27)
        Me.picOPCDisplay.Name = "picOPCDisplay"
        Me.picOPCDisplay.Size = New System.Drawing.Size(136, 72)
        Me.picOPCDisplay.TabIndex = 4
        Me.picOPCDisplay.TabStop = False
        '
        'grpOPCStyle
        '
        Me.grpOPCStyle.Controls.Add(Me.optMultipleOPC)
        Me.grpOPCStyle.Controls.Add(Me.optSingleOPC)
        Me.grpOPCStyle.Location = New System.Drawing.Point(16, 24)
        Me.grpOPCStyle.Name = "grpOPCStyle"
        Me.grpOPCStyle.Size = New System.Drawing.Size(288, 72)
        Me.grpOPCStyle.TabIndex = 0
        Me.grpOPCStyle.TabStop = False
        Me.grpOPCStyle.Text = "Off-Page Connector Style"
        '
        'optMultipleOPC
        '
        Me.optMultipleOPC.Checked = True
        Me.optMultipleOPC.Location = New System.Drawing.Point(8, 16)
        Me.optMultipleOPC.Name = "optMultipleOPC"
        Me.optMultipleOPC.Size = New System.Drawing.Size(168, 24)
        Me.optMultipleOPC.TabIndex = 0
        Me.optMultipleOPC.TabStop = True
        Me.optMultipleOPC.Text = "Multiple Off-Page Connectors"
        '
        'optSingleOPC
        '
        Me.optSingleOPC.Location = New System.Drawing.Point(8, 40)
        Me.optSingleOPC.Name = "optSingleOPC"
        Me.optSingleOPC.Size = New System.Drawing.Size(272, 24)
        Me.optSingleOPC.TabIndex = 0
        Me.optSingleOPC.Text = "Single Off-Page Connector with multiple hyperlinks"
        '
        'tabExcel
        '
        Me.tabExcel.BackColor = System.Drawing.SystemColors.Control
        Me.tabExcel.Controls.Add(Me.grpRefreshExcel)
        Me.tabExcel.Controls.Add(Me.grpExcelImport)
        Me.tabExcel.Location = New System.Drawing.Point(4, 23)
        Me.tabExcel.Name = "tabExcel"
        Me.tabExcel.Padding = New System.Windows.Forms.Padding(3)
        Me.tabExcel.Size = New System.Drawing.Size(588, 293)
        Me.tabExcel.TabIndex = 5
        Me.tabExcel.Text = "Generate Maps"
        '
        'grpRefreshExcel
        '
        Me.grpRefreshExcel.Controls.Add(Me.chk1FeedbackEmail)
        Me.grpRefreshExcel.Location = New System.Drawing.Point(18, 83)
        Me.grpRefreshExcel.Name = "grpRefreshExcel"
        Me.grpRefreshExcel.Size = New System.Drawing.Size(543, 63)
        Me.grpRefreshExcel.TabIndex = 48
        Me.grpRefreshExcel.TabStop = False
        Me.grpRefreshExcel.Text = "Generate Maps from E&xcel Files"
        '
        'chk1FeedbackEmail
        '
        Me.chk1FeedbackEmail.AutoSize = True
        Me.chk1FeedbackEmail.Location = New System.Drawing.Point(9, 30)
        Me.chk1FeedbackEmail.Name = "chk1FeedbackEmail"
        Me.chk1FeedbackEmail.Size = New System.Drawing.Size(167, 18)
        Me.chk1FeedbackEmail.TabIndex = 0
        Me.chk1FeedbackEmail.Text = "Only allow 1 Feedback E-mail"
        Me.chk1FeedbackEmail.UseVisualStyleBackColor = True
        '
        'grpExcelImport
        '
        Me.grpExcelImport.Controls.Add(Me.lblMaxNonRenvarexShapes)
        Me.grpExcelImport.Controls.Add(Me.udMaxNonRenvarexShapes)
        Me.grpExcelImport.Location = New System.Drawing.Point(18, 17)
        Me.grpExcelImport.Name = "grpExcelImport"
        Me.grpExcelImport.Size = New System.Drawing.Size(543, 49)
        Me.grpExcelImport.TabIndex = 46
        Me.grpExcelImport.TabStop = False
        Me.grpExcelImport.Text = "&Generate Maps from Excel or XML"
        '
        'lblMaxNonRenvarexShapes
        '
        Me.lblMaxNonRenvarexShapes.AutoSize = True
        Me.lblMaxNonRenvarexShapes.Location = New System.Drawing.Point(6, 21)
        Me.lblMaxNonRenvarexShapes.Name = "lblMaxNonRenvarexShapes"
        Me.lblMaxNonRenvarexShapes.Size = New System.Drawing.Size(410, 14)
        Me.lblMaxNonRenvarexShapes.TabIndex = 0
        Me.lblMaxNonRenvarexShapes.Text = "&Maximum number of Non-Renvarex Shapes to allow before import is blocked (0-1000)" & _
    ""
        '
        'udMaxNonRenvarexShapes
        '
        Me.udMaxNonRenvarexShapes.Location = New System.Drawing.Point(420, 19)
        Me.udMaxNonRenvarexShapes.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.udMaxNonRenvarexShapes.Name = "udMaxNonRenvarexShapes"
        Me.udMaxNonRenvarexShapes.Size = New System.Drawing.Size(46, 20)
        Me.udMaxNonRenvarexShapes.TabIndex = 1
        '
        'tabReplaceHyperlink
        '
        Me.tabReplaceHyperlink.BackColor = System.Drawing.SystemColors.Control
        Me.tabReplaceHyperlink.Controls.Add(Me.cmdRollbackBrowse)
        Me.tabReplaceHyperlink.Controls.Add(Me.Label17)
        Me.tabReplaceHyperlink.Controls.Add(Me.txtRollbackLocation)
        Me.tabReplaceHyperlink.Controls.Add(Me.Label7)
        Me.tabReplaceHyperlink.Controls.Add(Me.Label6)
        Me.tabReplaceHyperlink.Controls.Add(Me.numRollbackPurgeDays)
        Me.tabReplaceHyperlink.Controls.Add(Me.chkEnableRollback)
        Me.tabReplaceHyperlink.Controls.Add(Me.grpRollbacks)
        Me.tabReplaceHyperlink.Location = New System.Drawing.Point(4, 23)
        Me.tabReplaceHyperlink.Name = "tabReplaceHyperlink"
        Me.tabReplaceHyperlink.Size = New System.Drawing.Size(588, 293)
        Me.tabReplaceHyperlink.TabIndex = 10
        Me.tabReplaceHyperlink.Text = "Rollback"
        '
        'cmdRollbackBrowse
        '
        Me.cmdRollbackBrowse.Location = New System.Drawing.Point(497, 223)
        Me.cmdRollbackBrowse.Name = "cmdRollbackBrowse"
        Me.cmdRollbackBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdRollbackBrowse.TabIndex = 17
        Me.cmdRollbackBrowse.Text = "Browse..."
        Me.cmdRollbackBrowse.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(24, 223)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(48, 14)
        Me.Label17.TabIndex = 16
        Me.Label17.Text = "Location"
        '
        'txtRollbackLocation
        '
        Me.txtRollbackLocation.Location = New System.Drawing.Point(88, 223)
        Me.txtRollbackLocation.Name = "txtRollbackLocation"
        Me.txtRollbackLocation.Size = New System.Drawing.Size(403, 20)
        Me.txtRollbackLocation.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(226, 180)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(31, 14)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "days"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 180)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(134, 14)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Delete Rollback Sets after "
        '
        'numRollbackPurgeDays
        '
        Me.numRollbackPurgeDays.Location = New System.Drawing.Point(164, 178)
        Me.numRollbackPurgeDays.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRollbackPurgeDays.Name = "numRollbackPurgeDays"
        Me.numRollbackPurgeDays.Size = New System.Drawing.Size(46, 20)
        Me.numRollbackPurgeDays.TabIndex = 3
        Me.numRollbackPurgeDays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkEnableRollback
        '
        Me.chkEnableRollback.AutoSize = True
        Me.chkEnableRollback.Location = New System.Drawing.Point(27, 32)
        Me.chkEnableRollback.Name = "chkEnableRollback"
        Me.chkEnableRollback.Size = New System.Drawing.Size(206, 18)
        Me.chkEnableRollback.TabIndex = 2
        Me.chkEnableRollback.Text = "Enable Automated Rollback on Cancel"
        Me.chkEnableRollback.UseVisualStyleBackColor = True
        '
        'grpRollbacks
        '
        Me.grpRollbacks.Controls.Add(Me.rbRollbackPruneAndKeep)
        Me.grpRollbacks.Controls.Add(Me.rbRollbackDelete)
        Me.grpRollbacks.Location = New System.Drawing.Point(27, 70)
        Me.grpRollbacks.Name = "grpRollbacks"
        Me.grpRollbacks.Size = New System.Drawing.Size(311, 89)
        Me.grpRollbacks.TabIndex = 2
        Me.grpRollbacks.TabStop = False
        Me.grpRollbacks.Text = "Rollback Sets"
        '
        'rbRollbackPruneAndKeep
        '
        Me.rbRollbackPruneAndKeep.AutoSize = True
        Me.rbRollbackPruneAndKeep.Location = New System.Drawing.Point(45, 56)
        Me.rbRollbackPruneAndKeep.Name = "rbRollbackPruneAndKeep"
        Me.rbRollbackPruneAndKeep.Size = New System.Drawing.Size(102, 18)
        Me.rbRollbackPruneAndKeep.TabIndex = 1
        Me.rbRollbackPruneAndKeep.TabStop = True
        Me.rbRollbackPruneAndKeep.Text = "Prune and Keep"
        Me.rbRollbackPruneAndKeep.UseVisualStyleBackColor = True
        '
        'rbRollbackDelete
        '
        Me.rbRollbackDelete.AutoSize = True
        Me.rbRollbackDelete.Location = New System.Drawing.Point(45, 27)
        Me.rbRollbackDelete.Name = "rbRollbackDelete"
        Me.rbRollbackDelete.Size = New System.Drawing.Size(125, 18)
        Me.rbRollbackDelete.TabIndex = 0
        Me.rbRollbackDelete.TabStop = True
        Me.rbRollbackDelete.Text = "Delete on Completion"
        Me.rbRollbackDelete.UseVisualStyleBackColor = True
        '
        'tabExport
        '
        Me.tabExport.BackColor = System.Drawing.SystemColors.Control
        Me.tabExport.Controls.Add(Me.grpExcelExport)
        Me.tabExport.Location = New System.Drawing.Point(4, 23)
        Me.tabExport.Name = "tabExport"
        Me.tabExport.Size = New System.Drawing.Size(588, 293)
        Me.tabExport.TabIndex = 7
        Me.tabExport.Text = "Export to Excel"
        '
        'grpExcelExport
        '
        Me.grpExcelExport.Controls.Add(Me.lblPropertiesStatus)
        Me.grpExcelExport.Controls.Add(Me.dgDataTypes)
        Me.grpExcelExport.Controls.Add(Me.btnLoadDataTypes)
        Me.grpExcelExport.Controls.Add(Me.txtPropertiesXMLFile)
        Me.grpExcelExport.Controls.Add(Me.cmdPropertiesXMLFile)
        Me.grpExcelExport.Controls.Add(Me.chkOverrideDataTypes)
        Me.grpExcelExport.Controls.Add(Me.chkBlockExport)
        Me.grpExcelExport.Location = New System.Drawing.Point(17, 15)
        Me.grpExcelExport.Name = "grpExcelExport"
        Me.grpExcelExport.Size = New System.Drawing.Size(545, 221)
        Me.grpExcelExport.TabIndex = 46
        Me.grpExcelExport.TabStop = False
        Me.grpExcelExport.Text = "&Export to Excel or XML"
        '
        'lblPropertiesStatus
        '
        Me.lblPropertiesStatus.Location = New System.Drawing.Point(29, 93)
        Me.lblPropertiesStatus.Name = "lblPropertiesStatus"
        Me.lblPropertiesStatus.Size = New System.Drawing.Size(391, 77)
        Me.lblPropertiesStatus.TabIndex = 47
        Me.lblPropertiesStatus.Visible = False
        '
        'dgDataTypes
        '
        Me.dgDataTypes.AllowUserToAddRows = False
        Me.dgDataTypes.AllowUserToDeleteRows = False
        Me.dgDataTypes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgDataTypes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgDataTypes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colProperty, Me.colrowVisioDataType, Me.colType})
        Me.dgDataTypes.Location = New System.Drawing.Point(9, 93)
        Me.dgDataTypes.Name = "dgDataTypes"
        Me.dgDataTypes.ReadOnly = True
        Me.dgDataTypes.Size = New System.Drawing.Size(516, 123)
        Me.dgDataTypes.TabIndex = 45
        Me.dgDataTypes.Visible = False
        '
        'colProperty
        '
        Me.colProperty.HeaderText = "Property"
        Me.colProperty.Name = "colProperty"
        Me.colProperty.ReadOnly = True
        '
        'colrowVisioDataType
        '
        Me.colrowVisioDataType.HeaderText = "rowVisioDataType"
        Me.colrowVisioDataType.Name = "colrowVisioDataType"
        Me.colrowVisioDataType.ReadOnly = True
        '
        'colType
        '
        Me.colType.HeaderText = "Data Type"
        Me.colType.Name = "colType"
        Me.colType.ReadOnly = True
        '
        'btnLoadDataTypes
        '
        Me.btnLoadDataTypes.Location = New System.Drawing.Point(368, 93)
        Me.btnLoadDataTypes.Name = "btnLoadDataTypes"
        Me.btnLoadDataTypes.Size = New System.Drawing.Size(86, 21)
        Me.btnLoadDataTypes.TabIndex = 44
        Me.btnLoadDataTypes.Text = "Re-load"
        Me.btnLoadDataTypes.UseVisualStyleBackColor = True
        Me.btnLoadDataTypes.Visible = False
        '
        'txtPropertiesXMLFile
        '
        Me.txtPropertiesXMLFile.AcceptsReturn = True
        Me.txtPropertiesXMLFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtPropertiesXMLFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPropertiesXMLFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPropertiesXMLFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPropertiesXMLFile.Location = New System.Drawing.Point(29, 67)
        Me.txtPropertiesXMLFile.MaxLength = 0
        Me.txtPropertiesXMLFile.Name = "txtPropertiesXMLFile"
        Me.txtPropertiesXMLFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPropertiesXMLFile.Size = New System.Drawing.Size(391, 20)
        Me.txtPropertiesXMLFile.TabIndex = 41
        '
        'cmdPropertiesXMLFile
        '
        Me.cmdPropertiesXMLFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPropertiesXMLFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPropertiesXMLFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPropertiesXMLFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPropertiesXMLFile.Location = New System.Drawing.Point(438, 66)
        Me.cmdPropertiesXMLFile.Name = "cmdPropertiesXMLFile"
        Me.cmdPropertiesXMLFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPropertiesXMLFile.Size = New System.Drawing.Size(86, 21)
        Me.cmdPropertiesXMLFile.TabIndex = 42
        Me.cmdPropertiesXMLFile.Text = "&Browse..."
        Me.cmdPropertiesXMLFile.UseVisualStyleBackColor = False
        '
        'chkOverrideDataTypes
        '
        Me.chkOverrideDataTypes.AutoSize = True
        Me.chkOverrideDataTypes.Location = New System.Drawing.Point(9, 43)
        Me.chkOverrideDataTypes.Name = "chkOverrideDataTypes"
        Me.chkOverrideDataTypes.Size = New System.Drawing.Size(300, 18)
        Me.chkOverrideDataTypes.TabIndex = 1
        Me.chkOverrideDataTypes.Text = "Enforce data types using the following Properties.xml file"
        Me.chkOverrideDataTypes.UseVisualStyleBackColor = True
        '
        'chkBlockExport
        '
        Me.chkBlockExport.AutoSize = True
        Me.chkBlockExport.Location = New System.Drawing.Point(9, 19)
        Me.chkBlockExport.Name = "chkBlockExport"
        Me.chkBlockExport.Size = New System.Drawing.Size(281, 18)
        Me.chkBlockExport.TabIndex = 0
        Me.chkBlockExport.Text = "&Block export for files containing Non-Renvarex Shapes"
        Me.chkBlockExport.UseVisualStyleBackColor = True
        '
        'tabFeaturePreviews
        '
        Me.tabFeaturePreviews.BackColor = System.Drawing.SystemColors.Control
        Me.tabFeaturePreviews.Controls.Add(Me.chkAspose)
        Me.tabFeaturePreviews.Controls.Add(Me.chkEnableDFL)
        Me.tabFeaturePreviews.Controls.Add(Me.chkEnableProcessMetrics)
        Me.tabFeaturePreviews.Controls.Add(Me.chkColourParentDeliverable)
        Me.tabFeaturePreviews.Controls.Add(Me.chkOpenInNewWindow)
        Me.tabFeaturePreviews.Controls.Add(Me.chkAddRHLTA)
        Me.tabFeaturePreviews.Controls.Add(Me.chkRunInAdvancedMode)
        Me.tabFeaturePreviews.Controls.Add(Me.chkCreateLabel)
        Me.tabFeaturePreviews.Controls.Add(Me.chkWhiteSpaceIsSignificant)
        Me.tabFeaturePreviews.Location = New System.Drawing.Point(4, 42)
        Me.tabFeaturePreviews.Name = "tabFeaturePreviews"
        Me.tabFeaturePreviews.Size = New System.Drawing.Size(588, 274)
        Me.tabFeaturePreviews.TabIndex = 9
        Me.tabFeaturePreviews.Text = "Advanced"
        '
        'chkAspose
        '
        Me.chkAspose.AutoSize = True
        Me.chkAspose.Location = New System.Drawing.Point(32, 243)
        Me.chkAspose.Name = "chkAspose"
        Me.chkAspose.Size = New System.Drawing.Size(152, 18)
        Me.chkAspose.TabIndex = 9
        Me.chkAspose.Text = "Enable Aspose for Publish"
        Me.chkAspose.UseVisualStyleBackColor = True
        '
        'chkEnableDFL
        '
        Me.chkEnableDFL.AutoSize = True
        Me.chkEnableDFL.Location = New System.Drawing.Point(32, 75)
        Me.chkEnableDFL.Name = "chkEnableDFL"
        Me.chkEnableDFL.Size = New System.Drawing.Size(293, 18)
        Me.chkEnableDFL.TabIndex = 3
        Me.chkEnableDFL.Text = "Enable Distributed File Locking for Dropbox or OneDrive"
        Me.chkEnableDFL.UseVisualStyleBackColor = True
        '
        'chkEnableProcessMetrics
        '
        Me.chkEnableProcessMetrics.AutoSize = True
        Me.chkEnableProcessMetrics.Location = New System.Drawing.Point(32, 47)
        Me.chkEnableProcessMetrics.Name = "chkEnableProcessMetrics"
        Me.chkEnableProcessMetrics.Size = New System.Drawing.Size(139, 18)
        Me.chkEnableProcessMetrics.TabIndex = 2
        Me.chkEnableProcessMetrics.Text = "Enable Process Metrics"
        Me.chkEnableProcessMetrics.UseVisualStyleBackColor = True
        '
        'chkColourParentDeliverable
        '
        Me.chkColourParentDeliverable.AutoSize = True
        Me.chkColourParentDeliverable.Location = New System.Drawing.Point(32, 215)
        Me.chkColourParentDeliverable.Name = "chkColourParentDeliverable"
        Me.chkColourParentDeliverable.Size = New System.Drawing.Size(366, 18)
        Me.chkColourParentDeliverable.TabIndex = 8
        Me.chkColourParentDeliverable.Text = "Colour Cross Library Off-Page Connectors to Match Parent Deliverable"
        Me.chkColourParentDeliverable.UseVisualStyleBackColor = True
        '
        'chkOpenInNewWindow
        '
        Me.chkOpenInNewWindow.AutoSize = True
        Me.chkOpenInNewWindow.Location = New System.Drawing.Point(32, 187)
        Me.chkOpenInNewWindow.Name = "chkOpenInNewWindow"
        Me.chkOpenInNewWindow.Size = New System.Drawing.Size(229, 18)
        Me.chkOpenInNewWindow.TabIndex = 7
        Me.chkOpenInNewWindow.Text = "Open Cross Library Links in New Window"
        Me.chkOpenInNewWindow.UseVisualStyleBackColor = True
        '
        'chkAddRHLTA
        '
        Me.chkAddRHLTA.AutoSize = True
        Me.chkAddRHLTA.Location = New System.Drawing.Point(32, 159)
        Me.chkAddRHLTA.Name = "chkAddRHLTA"
        Me.chkAddRHLTA.Size = New System.Drawing.Size(285, 18)
        Me.chkAddRHLTA.TabIndex = 6
        Me.chkAddRHLTA.Text = "Add Replace Hyperlink Load Time Action in every Map"
        Me.chkAddRHLTA.UseVisualStyleBackColor = True
        '
        'chkRunInAdvancedMode
        '
        Me.chkRunInAdvancedMode.AutoSize = True
        Me.chkRunInAdvancedMode.Location = New System.Drawing.Point(32, 19)
        Me.chkRunInAdvancedMode.Name = "chkRunInAdvancedMode"
        Me.chkRunInAdvancedMode.Size = New System.Drawing.Size(225, 18)
        Me.chkRunInAdvancedMode.TabIndex = 1
        Me.chkRunInAdvancedMode.Text = "Run in Advanced Mode for Menu Visibility"
        Me.chkRunInAdvancedMode.UseVisualStyleBackColor = True
        '
        'chkCreateLabel
        '
        Me.chkCreateLabel.AutoSize = True
        Me.chkCreateLabel.Location = New System.Drawing.Point(32, 131)
        Me.chkCreateLabel.Name = "chkCreateLabel"
        Me.chkCreateLabel.Size = New System.Drawing.Size(253, 18)
        Me.chkCreateLabel.TabIndex = 5
        Me.chkCreateLabel.Text = "Create Property Label based on Property Name"
        Me.chkCreateLabel.UseVisualStyleBackColor = True
        '
        'chkWhiteSpaceIsSignificant
        '
        Me.chkWhiteSpaceIsSignificant.AutoSize = True
        Me.chkWhiteSpaceIsSignificant.Location = New System.Drawing.Point(32, 103)
        Me.chkWhiteSpaceIsSignificant.Name = "chkWhiteSpaceIsSignificant"
        Me.chkWhiteSpaceIsSignificant.Size = New System.Drawing.Size(437, 18)
        Me.chkWhiteSpaceIsSignificant.TabIndex = 4
        Me.chkWhiteSpaceIsSignificant.Text = "Treat start and end white space as significant when comparing properties for updat" & _
    "e"
        Me.chkWhiteSpaceIsSignificant.UseVisualStyleBackColor = True
        '
        'tabE2E
        '
        Me.tabE2E.BackColor = System.Drawing.SystemColors.Control
        Me.tabE2E.Controls.Add(Me.chkProcessIslands)
        Me.tabE2E.Controls.Add(Me.chkUngroupOnDrop)
        Me.tabE2E.Controls.Add(Me.GroupBox2)
        Me.tabE2E.Location = New System.Drawing.Point(4, 23)
        Me.tabE2E.Name = "tabE2E"
        Me.tabE2E.Size = New System.Drawing.Size(588, 293)
        Me.tabE2E.TabIndex = 11
        Me.tabE2E.Text = "End-to-End..."
        '
        'chkProcessIslands
        '
        Me.chkProcessIslands.AutoSize = True
        Me.chkProcessIslands.Location = New System.Drawing.Point(46, 59)
        Me.chkProcessIslands.Name = "chkProcessIslands"
        Me.chkProcessIslands.Size = New System.Drawing.Size(327, 18)
        Me.chkProcessIslands.TabIndex = 3
        Me.chkProcessIslands.Text = "Place Process Islands and Process Chains on Separate Pages"
        Me.chkProcessIslands.UseVisualStyleBackColor = True
        '
        'chkUngroupOnDrop
        '
        Me.chkUngroupOnDrop.AutoSize = True
        Me.chkUngroupOnDrop.Location = New System.Drawing.Point(46, 35)
        Me.chkUngroupOnDrop.Name = "chkUngroupOnDrop"
        Me.chkUngroupOnDrop.Size = New System.Drawing.Size(136, 18)
        Me.chkUngroupOnDrop.TabIndex = 2
        Me.chkUngroupOnDrop.Text = "Ungroup Node on Drop"
        Me.chkUngroupOnDrop.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(23, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(533, 83)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Diagrams"
        '
        'tabCommandLineAutomation
        '
        Me.tabCommandLineAutomation.Controls.Add(Me.lblTaskDefinitionFile)
        Me.tabCommandLineAutomation.Controls.Add(Me.Line6)
        Me.tabCommandLineAutomation.Controls.Add(Me.txtTaskDefinitionFile)
        Me.tabCommandLineAutomation.Controls.Add(Me.cmdTaskDefinitionFile)
        Me.tabCommandLineAutomation.Controls.Add(Me.lblLogArchiveLocation)
        Me.tabCommandLineAutomation.Controls.Add(Me.Line8)
        Me.tabCommandLineAutomation.Controls.Add(Me.txtLogArchiveLocation)
        Me.tabCommandLineAutomation.Controls.Add(Me.cmdLogArchiveLocation)
        Me.tabCommandLineAutomation.Controls.Add(Me.Label2)
        Me.tabCommandLineAutomation.Location = New System.Drawing.Point(4, 42)
        Me.tabCommandLineAutomation.Name = "tabCommandLineAutomation"
        Me.tabCommandLineAutomation.Size = New System.Drawing.Size(588, 274)
        Me.tabCommandLineAutomation.TabIndex = 4
        Me.tabCommandLineAutomation.Text = "Command Line Automation"
        '
        'lblTaskDefinitionFile
        '
        Me.lblTaskDefinitionFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblTaskDefinitionFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTaskDefinitionFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaskDefinitionFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTaskDefinitionFile.Location = New System.Drawing.Point(16, 24)
        Me.lblTaskDefinitionFile.Name = "lblTaskDefinitionFile"
        Me.lblTaskDefinitionFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTaskDefinitionFile.Size = New System.Drawing.Size(97, 17)
        Me.lblTaskDefinitionFile.TabIndex = 38
        Me.lblTaskDefinitionFile.Text = "&Task Definition File"
        '
        'Line6
        '
        Me.Line6.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Line6.Location = New System.Drawing.Point(120, 32)
        Me.Line6.Name = "Line6"
        Me.Line6.Size = New System.Drawing.Size(344, 1)
        Me.Line6.TabIndex = 46
        '
        'txtTaskDefinitionFile
        '
        Me.txtTaskDefinitionFile.AcceptsReturn = True
        Me.txtTaskDefinitionFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtTaskDefinitionFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTaskDefinitionFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTaskDefinitionFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTaskDefinitionFile.Location = New System.Drawing.Point(16, 48)
        Me.txtTaskDefinitionFile.MaxLength = 0
        Me.txtTaskDefinitionFile.Name = "txtTaskDefinitionFile"
        Me.txtTaskDefinitionFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTaskDefinitionFile.Size = New System.Drawing.Size(448, 20)
        Me.txtTaskDefinitionFile.TabIndex = 39
        '
        'cmdTaskDefinitionFile
        '
        Me.cmdTaskDefinitionFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTaskDefinitionFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTaskDefinitionFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTaskDefinitionFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTaskDefinitionFile.Location = New System.Drawing.Point(478, 48)
        Me.cmdTaskDefinitionFile.Name = "cmdTaskDefinitionFile"
        Me.cmdTaskDefinitionFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTaskDefinitionFile.Size = New System.Drawing.Size(81, 21)
        Me.cmdTaskDefinitionFile.TabIndex = 40
        Me.cmdTaskDefinitionFile.Text = "&Browse..."
        Me.cmdTaskDefinitionFile.UseVisualStyleBackColor = False
        '
        'lblLogArchiveLocation
        '
        Me.lblLogArchiveLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblLogArchiveLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLogArchiveLocation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogArchiveLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLogArchiveLocation.Location = New System.Drawing.Point(16, 80)
        Me.lblLogArchiveLocation.Name = "lblLogArchiveLocation"
        Me.lblLogArchiveLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLogArchiveLocation.Size = New System.Drawing.Size(112, 17)
        Me.lblLogArchiveLocation.TabIndex = 41
        Me.lblLogArchiveLocation.Text = "&Log Archive Location"
        Me.lblLogArchiveLocation.Visible = False
        '
        'Line8
        '
        Me.Line8.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Line8.Location = New System.Drawing.Point(128, 88)
        Me.Line8.Name = "Line8"
        Me.Line8.Size = New System.Drawing.Size(336, 1)
        Me.Line8.TabIndex = 45
        Me.Line8.Visible = False
        '
        'txtLogArchiveLocation
        '
        Me.txtLogArchiveLocation.AcceptsReturn = True
        Me.txtLogArchiveLocation.BackColor = System.Drawing.SystemColors.Window
        Me.txtLogArchiveLocation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLogArchiveLocation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogArchiveLocation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLogArchiveLocation.Location = New System.Drawing.Point(16, 104)
        Me.txtLogArchiveLocation.MaxLength = 0
        Me.txtLogArchiveLocation.Name = "txtLogArchiveLocation"
        Me.txtLogArchiveLocation.ReadOnly = True
        Me.txtLogArchiveLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLogArchiveLocation.Size = New System.Drawing.Size(448, 20)
        Me.txtLogArchiveLocation.TabIndex = 42
        Me.txtLogArchiveLocation.Visible = False
        '
        'cmdLogArchiveLocation
        '
        Me.cmdLogArchiveLocation.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLogArchiveLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLogArchiveLocation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLogArchiveLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLogArchiveLocation.Location = New System.Drawing.Point(478, 104)
        Me.cmdLogArchiveLocation.Name = "cmdLogArchiveLocation"
        Me.cmdLogArchiveLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLogArchiveLocation.Size = New System.Drawing.Size(81, 21)
        Me.cmdLogArchiveLocation.TabIndex = 43
        Me.cmdLogArchiveLocation.Text = "B&rowse..."
        Me.cmdLogArchiveLocation.UseVisualStyleBackColor = False
        Me.cmdLogArchiveLocation.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(449, 80)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = resources.GetString("Label2.Text")
        Me.Label2.Visible = False
        '
        'tabMapMaintenance
        '
        Me.tabMapMaintenance.BackColor = System.Drawing.SystemColors.Control
        Me.tabMapMaintenance.Controls.Add(Me.Label20)
        Me.tabMapMaintenance.Controls.Add(Me.txtMatchingRules)
        Me.tabMapMaintenance.Controls.Add(Me.cmMatchingRules)
        Me.tabMapMaintenance.Controls.Add(Me.Label4)
        Me.tabMapMaintenance.Controls.Add(Me.txtLevelPropertyName)
        Me.tabMapMaintenance.Controls.Add(Me.Label3)
        Me.tabMapMaintenance.Controls.Add(Me.chkDeleteDuplicates)
        Me.tabMapMaintenance.Location = New System.Drawing.Point(4, 42)
        Me.tabMapMaintenance.Name = "tabMapMaintenance"
        Me.tabMapMaintenance.Size = New System.Drawing.Size(588, 274)
        Me.tabMapMaintenance.TabIndex = 12
        Me.tabMapMaintenance.Text = "Map Maintenance"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(23, 154)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(271, 14)
        Me.Label20.TabIndex = 13
        Me.Label20.Text = "Matching Rules File (to override default matching rules)"
        '
        'txtMatchingRules
        '
        Me.txtMatchingRules.AcceptsReturn = True
        Me.txtMatchingRules.BackColor = System.Drawing.SystemColors.Window
        Me.txtMatchingRules.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMatchingRules.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMatchingRules.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMatchingRules.Location = New System.Drawing.Point(26, 182)
        Me.txtMatchingRules.MaxLength = 0
        Me.txtMatchingRules.Name = "txtMatchingRules"
        Me.txtMatchingRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMatchingRules.Size = New System.Drawing.Size(449, 20)
        Me.txtMatchingRules.TabIndex = 11
        '
        'cmMatchingRules
        '
        Me.cmMatchingRules.BackColor = System.Drawing.SystemColors.Control
        Me.cmMatchingRules.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmMatchingRules.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmMatchingRules.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmMatchingRules.Location = New System.Drawing.Point(481, 181)
        Me.cmMatchingRules.Name = "cmMatchingRules"
        Me.cmMatchingRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmMatchingRules.Size = New System.Drawing.Size(81, 21)
        Me.cmMatchingRules.TabIndex = 12
        Me.cmMatchingRules.Text = "&Browse..."
        Me.cmMatchingRules.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(93, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 18)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Prop."
        '
        'txtLevelPropertyName
        '
        Me.txtLevelPropertyName.Location = New System.Drawing.Point(143, 107)
        Me.txtLevelPropertyName.Name = "txtLevelPropertyName"
        Me.txtLevelPropertyName.Size = New System.Drawing.Size(261, 20)
        Me.txtLevelPropertyName.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(301, 14)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Use the following Custom Property name with Refresh Level:"
        '
        'chkDeleteDuplicates
        '
        Me.chkDeleteDuplicates.AutoSize = True
        Me.chkDeleteDuplicates.Location = New System.Drawing.Point(26, 31)
        Me.chkDeleteDuplicates.Name = "chkDeleteDuplicates"
        Me.chkDeleteDuplicates.Size = New System.Drawing.Size(348, 18)
        Me.chkDeleteDuplicates.TabIndex = 0
        Me.chkDeleteDuplicates.Text = "Delete duplicate Feedback E-mails when opening a Map file in Visio"
        Me.chkDeleteDuplicates.UseVisualStyleBackColor = True
        '
        'tabLogging
        '
        Me.tabLogging.BackColor = System.Drawing.SystemColors.Control
        Me.tabLogging.Controls.Add(Me.Label12)
        Me.tabLogging.Controls.Add(Me.Label11)
        Me.tabLogging.Controls.Add(Me.Label10)
        Me.tabLogging.Controls.Add(Me.cmdAuditTrail)
        Me.tabLogging.Controls.Add(Me.txtAuditTrail)
        Me.tabLogging.Controls.Add(Me.chkAuditTrail)
        Me.tabLogging.Controls.Add(Me.cmdUARBrowse)
        Me.tabLogging.Controls.Add(Me.txtUARLog)
        Me.tabLogging.Controls.Add(Me.cmdProgressBrowse)
        Me.tabLogging.Controls.Add(Me.txtProgressLog)
        Me.tabLogging.Controls.Add(Me.chkLogActionWindow)
        Me.tabLogging.Controls.Add(Me.chkLogProgressWindow)
        Me.tabLogging.Location = New System.Drawing.Point(4, 42)
        Me.tabLogging.Name = "tabLogging"
        Me.tabLogging.Size = New System.Drawing.Size(588, 274)
        Me.tabLogging.TabIndex = 14
        Me.tabLogging.Text = "Logging"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label12.Location = New System.Drawing.Point(201, 188)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(252, 1)
        Me.Label12.TabIndex = 40
        Me.Label12.Visible = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label11.Location = New System.Drawing.Point(263, 118)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(190, 1)
        Me.Label11.TabIndex = 39
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label10.Location = New System.Drawing.Point(204, 47)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(252, 1)
        Me.Label10.TabIndex = 38
        '
        'cmdAuditTrail
        '
        Me.cmdAuditTrail.Enabled = False
        Me.cmdAuditTrail.Location = New System.Drawing.Point(477, 208)
        Me.cmdAuditTrail.Name = "cmdAuditTrail"
        Me.cmdAuditTrail.Size = New System.Drawing.Size(75, 23)
        Me.cmdAuditTrail.TabIndex = 9
        Me.cmdAuditTrail.Text = "Browse..."
        Me.cmdAuditTrail.UseVisualStyleBackColor = True
        Me.cmdAuditTrail.Visible = False
        '
        'txtAuditTrail
        '
        Me.txtAuditTrail.Enabled = False
        Me.txtAuditTrail.Location = New System.Drawing.Point(35, 208)
        Me.txtAuditTrail.Name = "txtAuditTrail"
        Me.txtAuditTrail.Size = New System.Drawing.Size(424, 20)
        Me.txtAuditTrail.TabIndex = 8
        Me.txtAuditTrail.Visible = False
        '
        'chkAuditTrail
        '
        Me.chkAuditTrail.AutoSize = True
        Me.chkAuditTrail.Location = New System.Drawing.Point(35, 180)
        Me.chkAuditTrail.Name = "chkAuditTrail"
        Me.chkAuditTrail.Size = New System.Drawing.Size(149, 18)
        Me.chkAuditTrail.TabIndex = 7
        Me.chkAuditTrail.Text = "Log Audit Trail to XML File"
        Me.chkAuditTrail.UseVisualStyleBackColor = True
        Me.chkAuditTrail.Visible = False
        '
        'cmdUARBrowse
        '
        Me.cmdUARBrowse.Enabled = False
        Me.cmdUARBrowse.Location = New System.Drawing.Point(478, 133)
        Me.cmdUARBrowse.Name = "cmdUARBrowse"
        Me.cmdUARBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdUARBrowse.TabIndex = 6
        Me.cmdUARBrowse.Text = "Browse..."
        Me.cmdUARBrowse.UseVisualStyleBackColor = True
        '
        'txtUARLog
        '
        Me.txtUARLog.Enabled = False
        Me.txtUARLog.Location = New System.Drawing.Point(35, 135)
        Me.txtUARLog.Name = "txtUARLog"
        Me.txtUARLog.Size = New System.Drawing.Size(424, 20)
        Me.txtUARLog.TabIndex = 5
        '
        'cmdProgressBrowse
        '
        Me.cmdProgressBrowse.Enabled = False
        Me.cmdProgressBrowse.Location = New System.Drawing.Point(477, 61)
        Me.cmdProgressBrowse.Name = "cmdProgressBrowse"
        Me.cmdProgressBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdProgressBrowse.TabIndex = 3
        Me.cmdProgressBrowse.Text = "Browse..."
        Me.cmdProgressBrowse.UseVisualStyleBackColor = True
        '
        'txtProgressLog
        '
        Me.txtProgressLog.Enabled = False
        Me.txtProgressLog.Location = New System.Drawing.Point(35, 62)
        Me.txtProgressLog.Name = "txtProgressLog"
        Me.txtProgressLog.Size = New System.Drawing.Size(424, 20)
        Me.txtProgressLog.TabIndex = 2
        '
        'chkLogActionWindow
        '
        Me.chkLogActionWindow.AutoSize = True
        Me.chkLogActionWindow.Location = New System.Drawing.Point(35, 108)
        Me.chkLogActionWindow.Name = "chkLogActionWindow"
        Me.chkLogActionWindow.Size = New System.Drawing.Size(223, 18)
        Me.chkLogActionWindow.TabIndex = 4
        Me.chkLogActionWindow.Text = "Log User Action Required Window to File"
        Me.chkLogActionWindow.UseVisualStyleBackColor = True
        '
        'chkLogProgressWindow
        '
        Me.chkLogProgressWindow.AutoSize = True
        Me.chkLogProgressWindow.Location = New System.Drawing.Point(35, 37)
        Me.chkLogProgressWindow.Name = "chkLogProgressWindow"
        Me.chkLogProgressWindow.Size = New System.Drawing.Size(165, 18)
        Me.chkLogProgressWindow.TabIndex = 0
        Me.chkLogProgressWindow.Text = "Log Progress Window to File"
        Me.chkLogProgressWindow.UseVisualStyleBackColor = True
        '
        'tabSimulate
        '
        Me.tabSimulate.BackColor = System.Drawing.SystemColors.Control
        Me.tabSimulate.Controls.Add(Me.grpSimulate)
        Me.tabSimulate.Location = New System.Drawing.Point(4, 42)
        Me.tabSimulate.Name = "tabSimulate"
        Me.tabSimulate.Size = New System.Drawing.Size(588, 274)
        Me.tabSimulate.TabIndex = 15
        Me.tabSimulate.Text = "Process Metrics"
        '
        'grpSimulate
        '
        Me.grpSimulate.Controls.Add(Me.lblWebServerRoot)
        Me.grpSimulate.Controls.Add(Me.txtWebServerRoot)
        Me.grpSimulate.Controls.Add(Me.Label14)
        Me.grpSimulate.Controls.Add(Me.Label15)
        Me.grpSimulate.Controls.Add(Me.txtProcessMetrics)
        Me.grpSimulate.Controls.Add(Me.cmdProcessMetrics)
        Me.grpSimulate.Controls.Add(Me.Label13)
        Me.grpSimulate.Controls.Add(Me.cbTimeUnits)
        Me.grpSimulate.Controls.Add(Me.chkAggregateVertically)
        Me.grpSimulate.Controls.Add(Me.Label9)
        Me.grpSimulate.Controls.Add(Me.numSweepMax)
        Me.grpSimulate.Controls.Add(Me.Label8)
        Me.grpSimulate.Controls.Add(Me.numSimulationRuns)
        Me.grpSimulate.Location = New System.Drawing.Point(19, 15)
        Me.grpSimulate.Name = "grpSimulate"
        Me.grpSimulate.Size = New System.Drawing.Size(541, 243)
        Me.grpSimulate.TabIndex = 6
        Me.grpSimulate.TabStop = False
        Me.grpSimulate.Text = "Simulate and Aggregate"
        '
        'lblWebServerRoot
        '
        Me.lblWebServerRoot.AutoSize = True
        Me.lblWebServerRoot.Location = New System.Drawing.Point(23, 210)
        Me.lblWebServerRoot.Name = "lblWebServerRoot"
        Me.lblWebServerRoot.Size = New System.Drawing.Size(90, 14)
        Me.lblWebServerRoot.TabIndex = 11
        Me.lblWebServerRoot.Text = "Web Server Root"
        '
        'txtWebServerRoot
        '
        Me.txtWebServerRoot.Location = New System.Drawing.Point(132, 207)
        Me.txtWebServerRoot.Name = "txtWebServerRoot"
        Me.txtWebServerRoot.Size = New System.Drawing.Size(381, 20)
        Me.txtWebServerRoot.TabIndex = 12
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(23, 148)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(129, 17)
        Me.Label14.TabIndex = 8
        Me.Label14.Text = "&Process Metrics File"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label15.Location = New System.Drawing.Point(178, 156)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(230, 1)
        Me.Label15.TabIndex = 50
        '
        'txtProcessMetrics
        '
        Me.txtProcessMetrics.AcceptsReturn = True
        Me.txtProcessMetrics.BackColor = System.Drawing.SystemColors.Window
        Me.txtProcessMetrics.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProcessMetrics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProcessMetrics.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProcessMetrics.Location = New System.Drawing.Point(23, 172)
        Me.txtProcessMetrics.MaxLength = 0
        Me.txtProcessMetrics.Name = "txtProcessMetrics"
        Me.txtProcessMetrics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProcessMetrics.Size = New System.Drawing.Size(392, 20)
        Me.txtProcessMetrics.TabIndex = 9
        '
        'cmdProcessMetrics
        '
        Me.cmdProcessMetrics.BackColor = System.Drawing.SystemColors.Control
        Me.cmdProcessMetrics.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdProcessMetrics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProcessMetrics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdProcessMetrics.Location = New System.Drawing.Point(432, 171)
        Me.cmdProcessMetrics.Name = "cmdProcessMetrics"
        Me.cmdProcessMetrics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdProcessMetrics.Size = New System.Drawing.Size(81, 21)
        Me.cmdProcessMetrics.TabIndex = 10
        Me.cmdProcessMetrics.Text = "&Browse..."
        Me.cmdProcessMetrics.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(21, 88)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(158, 14)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = "Reporting &Units for Time Values"
        '
        'cbTimeUnits
        '
        Me.cbTimeUnits.FormattingEnabled = True
        Me.cbTimeUnits.Items.AddRange(New Object() {"Seconds", "Minutes", "Hours", "Working Day (7.5 Hours)", "Day (24 Hours)"})
        Me.cbTimeUnits.Location = New System.Drawing.Point(319, 85)
        Me.cbTimeUnits.Name = "cbTimeUnits"
        Me.cbTimeUnits.Size = New System.Drawing.Size(194, 22)
        Me.cbTimeUnits.TabIndex = 6
        '
        'chkAggregateVertically
        '
        Me.chkAggregateVertically.AutoSize = True
        Me.chkAggregateVertically.Location = New System.Drawing.Point(23, 117)
        Me.chkAggregateVertically.Name = "chkAggregateVertically"
        Me.chkAggregateVertically.Size = New System.Drawing.Size(171, 18)
        Me.chkAggregateVertically.TabIndex = 7
        Me.chkAggregateVertically.Text = "&Write Updated Values to Maps"
        Me.chkAggregateVertically.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(20, 57)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(326, 14)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Maximum Number of &Token Passes per Simulation Run before Stop"
        '
        'numSweepMax
        '
        Me.numSweepMax.Location = New System.Drawing.Point(412, 54)
        Me.numSweepMax.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.numSweepMax.Name = "numSweepMax"
        Me.numSweepMax.Size = New System.Drawing.Size(101, 20)
        Me.numSweepMax.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(20, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(181, 14)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Number of Simulation &Runs per Input"
        '
        'numSimulationRuns
        '
        Me.numSimulationRuns.Location = New System.Drawing.Point(412, 25)
        Me.numSimulationRuns.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.numSimulationRuns.Name = "numSimulationRuns"
        Me.numSimulationRuns.Size = New System.Drawing.Size(101, 20)
        Me.numSimulationRuns.TabIndex = 2
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(448, 344)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(73, 21)
        Me.cmdOK.TabIndex = 61
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(528, 344)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 21)
        Me.cmdCancel.TabIndex = 62
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        '_picOptions_3
        '
        Me._picOptions_3.BackColor = System.Drawing.SystemColors.Control
        Me._picOptions_3.Controls.Add(Me.fraSample4)
        Me._picOptions_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._picOptions_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picOptions_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._picOptions_3.Location = New System.Drawing.Point(-1333, 32)
        Me._picOptions_3.Name = "_picOptions_3"
        Me._picOptions_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picOptions_3.Size = New System.Drawing.Size(434, 252)
        Me._picOptions_3.TabIndex = 49
        '
        'fraSample4
        '
        Me.fraSample4.BackColor = System.Drawing.SystemColors.Control
        Me.fraSample4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSample4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSample4.Location = New System.Drawing.Point(140, 56)
        Me.fraSample4.Name = "fraSample4"
        Me.fraSample4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSample4.Size = New System.Drawing.Size(137, 119)
        Me.fraSample4.TabIndex = 52
        Me.fraSample4.TabStop = False
        Me.fraSample4.Text = "Sample 4"
        '
        '_picOptions_2
        '
        Me._picOptions_2.BackColor = System.Drawing.SystemColors.Control
        Me._picOptions_2.Controls.Add(Me.fraSample3)
        Me._picOptions_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._picOptions_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picOptions_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._picOptions_2.Location = New System.Drawing.Point(-1333, 32)
        Me._picOptions_2.Name = "_picOptions_2"
        Me._picOptions_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picOptions_2.Size = New System.Drawing.Size(434, 252)
        Me._picOptions_2.TabIndex = 48
        '
        'fraSample3
        '
        Me.fraSample3.BackColor = System.Drawing.SystemColors.Control
        Me.fraSample3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSample3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSample3.Location = New System.Drawing.Point(103, 45)
        Me.fraSample3.Name = "fraSample3"
        Me.fraSample3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSample3.Size = New System.Drawing.Size(137, 119)
        Me.fraSample3.TabIndex = 51
        Me.fraSample3.TabStop = False
        Me.fraSample3.Text = "Sample 3"
        '
        '_picOptions_1
        '
        Me._picOptions_1.BackColor = System.Drawing.SystemColors.Control
        Me._picOptions_1.Controls.Add(Me.fraSample2)
        Me._picOptions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._picOptions_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picOptions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._picOptions_1.Location = New System.Drawing.Point(-1333, 32)
        Me._picOptions_1.Name = "_picOptions_1"
        Me._picOptions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picOptions_1.Size = New System.Drawing.Size(434, 252)
        Me._picOptions_1.TabIndex = 47
        '
        'fraSample2
        '
        Me.fraSample2.BackColor = System.Drawing.SystemColors.Control
        Me.fraSample2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSample2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSample2.Location = New System.Drawing.Point(43, 20)
        Me.fraSample2.Name = "fraSample2"
        Me.fraSample2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSample2.Size = New System.Drawing.Size(137, 119)
        Me.fraSample2.TabIndex = 50
        Me.fraSample2.TabStop = False
        Me.fraSample2.Text = "Sample 2"
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(7, 344)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(73, 21)
        Me.cmdHelp.TabIndex = 60
        Me.cmdHelp.Tag = "100"
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'frmOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(616, 377)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.tabControlOptions)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me._picOptions_3)
        Me.Controls.Add(Me._picOptions_2)
        Me.Controls.Add(Me._picOptions_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(326, 296)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.tabControlOptions.ResumeLayout(False)
        Me.tabMapLocations.ResumeLayout(False)
        Me.tabMapLocations.PerformLayout()
        Me.tabOffPageConnectors.ResumeLayout(False)
        Me.tabOffPageConnectors.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.picOPCDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOPCStyle.ResumeLayout(False)
        Me.tabExcel.ResumeLayout(False)
        Me.grpRefreshExcel.ResumeLayout(False)
        Me.grpRefreshExcel.PerformLayout()
        Me.grpExcelImport.ResumeLayout(False)
        Me.grpExcelImport.PerformLayout()
        CType(Me.udMaxNonRenvarexShapes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabReplaceHyperlink.ResumeLayout(False)
        Me.tabReplaceHyperlink.PerformLayout()
        CType(Me.numRollbackPurgeDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRollbacks.ResumeLayout(False)
        Me.grpRollbacks.PerformLayout()
        Me.tabExport.ResumeLayout(False)
        Me.grpExcelExport.ResumeLayout(False)
        Me.grpExcelExport.PerformLayout()
        CType(Me.dgDataTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabFeaturePreviews.ResumeLayout(False)
        Me.tabFeaturePreviews.PerformLayout()
        Me.tabE2E.ResumeLayout(False)
        Me.tabE2E.PerformLayout()
        Me.tabCommandLineAutomation.ResumeLayout(False)
        Me.tabCommandLineAutomation.PerformLayout()
        Me.tabMapMaintenance.ResumeLayout(False)
        Me.tabMapMaintenance.PerformLayout()
        Me.tabLogging.ResumeLayout(False)
        Me.tabLogging.PerformLayout()
        Me.tabSimulate.ResumeLayout(False)
        Me.grpSimulate.ResumeLayout(False)
        Me.grpSimulate.PerformLayout()
        CType(Me.numSweepMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSimulationRuns, System.ComponentModel.ISupportInitialize).EndInit()
        Me._picOptions_3.ResumeLayout(False)
        Me._picOptions_2.ResumeLayout(False)
        Me._picOptions_1.ResumeLayout(False)
        Me.ResumeLayout(False)

	End Sub
#End Region

End Class
