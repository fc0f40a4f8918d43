Partial Class frmActivityProperties
	Inherits System.Windows.Forms.Form

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActivityProperties))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.txtNodeUserProperty = New System.Windows.Forms.TextBox
		Me.cmdNodeAdd = New System.Windows.Forms.Button
		Me.cmdNodeHide = New System.Windows.Forms.Button
		Me.lblNodeUserProperty = New System.Windows.Forms.Label
		Me.cmdHide = New System.Windows.Forms.Button
		Me.cmdAdd = New System.Windows.Forms.Button
		Me.txtUserProperty = New System.Windows.Forms.TextBox
		Me.lblUserProperty = New System.Windows.Forms.Label
		Me.chkRelative = New System.Windows.Forms.CheckBox
		Me.cdNavigation = New System.Windows.Forms.OpenFileDialog
		Me.fraAdvanced = New System.Windows.Forms.GroupBox
		Me.chkNewWindow = New System.Windows.Forms.CheckBox
		Me.cmdSubAddress = New System.Windows.Forms.Button
		Me.txtSubaddress = New System.Windows.Forms.TextBox
		Me.cmdAddress = New System.Windows.Forms.Button
		Me.cmdExternal = New System.Windows.Forms.Button
		Me.optDocument = New System.Windows.Forms.RadioButton
		Me.txtAddress = New System.Windows.Forms.TextBox
		Me.optExternal = New System.Windows.Forms.RadioButton
		Me.txtExternal = New System.Windows.Forms.TextBox
		Me.lblSubAddress = New System.Windows.Forms.Label
		Me.lblAddress = New System.Windows.Forms.Label
		Me.optAdvanced = New System.Windows.Forms.RadioButton
		Me.optDefault = New System.Windows.Forms.RadioButton
		Me.picActivities = New System.Windows.Forms.Panel
		Me._imgConx_39 = New System.Windows.Forms.PictureBox
		Me._imgConx_38 = New System.Windows.Forms.PictureBox
		Me._imgConx_37 = New System.Windows.Forms.PictureBox
		Me._imgConx_36 = New System.Windows.Forms.PictureBox
		Me._imgConx_35 = New System.Windows.Forms.PictureBox
		Me._imgConx_34 = New System.Windows.Forms.PictureBox
		Me._imgConx_33 = New System.Windows.Forms.PictureBox
		Me._imgConx_32 = New System.Windows.Forms.PictureBox
		Me._imgConx_31 = New System.Windows.Forms.PictureBox
		Me._imgConx_30 = New System.Windows.Forms.PictureBox
		Me._imgConx_29 = New System.Windows.Forms.PictureBox
		Me._imgConx_28 = New System.Windows.Forms.PictureBox
		Me._imgConx_27 = New System.Windows.Forms.PictureBox
		Me._imgConx_26 = New System.Windows.Forms.PictureBox
		Me._imgConx_25 = New System.Windows.Forms.PictureBox
		Me._imgConx_24 = New System.Windows.Forms.PictureBox
		Me._imgConx_23 = New System.Windows.Forms.PictureBox
		Me._imgConx_22 = New System.Windows.Forms.PictureBox
		Me._imgConx_21 = New System.Windows.Forms.PictureBox
		Me._imgConx_20 = New System.Windows.Forms.PictureBox
		Me._imgConx_19 = New System.Windows.Forms.PictureBox
		Me._imgConx_18 = New System.Windows.Forms.PictureBox
		Me._imgConx_17 = New System.Windows.Forms.PictureBox
		Me._imgConx_16 = New System.Windows.Forms.PictureBox
		Me._imgConx_15 = New System.Windows.Forms.PictureBox
		Me._imgConx_14 = New System.Windows.Forms.PictureBox
		Me._imgConx_13 = New System.Windows.Forms.PictureBox
		Me._imgConx_12 = New System.Windows.Forms.PictureBox
		Me._imgConx_11 = New System.Windows.Forms.PictureBox
		Me._imgConx_10 = New System.Windows.Forms.PictureBox
		Me._imgConx_9 = New System.Windows.Forms.PictureBox
		Me._imgConx_8 = New System.Windows.Forms.PictureBox
		Me._imgConx_7 = New System.Windows.Forms.PictureBox
		Me._imgConx_6 = New System.Windows.Forms.PictureBox
		Me._imgConx_5 = New System.Windows.Forms.PictureBox
		Me._imgConx_4 = New System.Windows.Forms.PictureBox
		Me._imgConx_3 = New System.Windows.Forms.PictureBox
		Me._imgConx_2 = New System.Windows.Forms.PictureBox
		Me._imgConx_1 = New System.Windows.Forms.PictureBox
		Me._imgConx_0 = New System.Windows.Forms.PictureBox
		Me.sldLeft = New System.Windows.Forms.TrackBar
		Me.sldRight = New System.Windows.Forms.TrackBar
		Me.sldTop = New System.Windows.Forms.TrackBar
		Me.sldBottom = New System.Windows.Forms.TrackBar
		Me.lbl12 = New System.Windows.Forms.Label
		Me.lbl102 = New System.Windows.Forms.Label
		Me.lbl104 = New System.Windows.Forms.Label
		Me.lbl14 = New System.Windows.Forms.Label
		Me.lbl103 = New System.Windows.Forms.Label
		Me.lbl101 = New System.Windows.Forms.Label
		Me.lbl13 = New System.Windows.Forms.Label
		Me.lbl11 = New System.Windows.Forms.Label
		Me.pbarActivity = New System.Windows.Forms.ProgressBar
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdTips = New System.Windows.Forms.Button
		Me.fraPrompt = New System.Windows.Forms.GroupBox
		Me.lblPrompt = New System.Windows.Forms.Label
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.mnuAdd = New System.Windows.Forms.MenuItem
		Me.mnuDelete = New System.Windows.Forms.MenuItem
		Me.mnuPropertiesContext = New System.Windows.Forms.ContextMenu
		Me.txtID = New System.Windows.Forms.TextBox
		Me.txtLevel = New System.Windows.Forms.TextBox
		Me.listOutputs = New System.Windows.Forms.ListBox
		Me.cmdOutDel = New System.Windows.Forms.Button
		Me.cmdOutAdd = New System.Windows.Forms.Button
		Me.cmdInDel = New System.Windows.Forms.Button
		Me.cmdInAdd = New System.Windows.Forms.Button
		Me.listInputs = New System.Windows.Forms.ListBox
		Me.listOtherDeliverables = New System.Windows.Forms.ListBox
		Me.txtName = New System.Windows.Forms.TextBox
		Me.txtDescription = New System.Windows.Forms.TextBox
		Me.lblID = New System.Windows.Forms.Label
		Me.lblLevel = New System.Windows.Forms.Label
		Me.lblO = New System.Windows.Forms.Label
		Me.lblI = New System.Windows.Forms.Label
		Me.lblAD = New System.Windows.Forms.Label
		Me.lblDescription = New System.Windows.Forms.Label
		Me.lstIDEFMechanisms = New System.Windows.Forms.ListBox
		Me.cmdIDEFMAdd = New System.Windows.Forms.Button
		Me.cmdIDEFMDel = New System.Windows.Forms.Button
		Me.cmdIDEFOAdd = New System.Windows.Forms.Button
		Me.cmdIDEFODel = New System.Windows.Forms.Button
		Me.lstIDEFOutputs = New System.Windows.Forms.ListBox
		Me.lstIDEFOtherDeliverables = New System.Windows.Forms.ListBox
		Me.lstIDEFInputs = New System.Windows.Forms.ListBox
		Me.cmdIDEFIAdd = New System.Windows.Forms.Button
		Me.cmdIDEFIDel = New System.Windows.Forms.Button
		Me.cmdIDEFCAdd = New System.Windows.Forms.Button
		Me.cmdIDEFCDel = New System.Windows.Forms.Button
		Me.lstIDEFControls = New System.Windows.Forms.ListBox
		Me.lblIDFEFO = New System.Windows.Forms.Label
		Me.lblIDEFM = New System.Windows.Forms.Label
		Me.lblIDEFC = New System.Windows.Forms.Label
		Me.lblIDEFAD = New System.Windows.Forms.Label
		Me.lblIDEFI = New System.Windows.Forms.Label
		Me.TabControl1 = New System.Windows.Forms.TabControl
		Me.tabGeneral = New System.Windows.Forms.TabPage
		Me.lblName = New System.Windows.Forms.Label
		Me.tabIDEF0 = New System.Windows.Forms.TabPage
		Me.tabConnectionPoints = New System.Windows.Forms.TabPage
		Me.tabNavigation = New System.Windows.Forms.TabPage
		Me.tabProperties = New System.Windows.Forms.TabPage
		Me.vgridProperties = New DevExpress.XtraVerticalGrid.VGridControl
		Me.tabNodeProperties = New System.Windows.Forms.TabPage
		Me.vgridNodeProperties = New DevExpress.XtraVerticalGrid.VGridControl
		Me.tabRoleClarity = New System.Windows.Forms.TabPage
		Me.lstConsulted = New System.Windows.Forms.ListBox
		Me.CmdCAdd = New System.Windows.Forms.Button
		Me.CmdCDel = New System.Windows.Forms.Button
		Me.CmdIAdd = New System.Windows.Forms.Button
		Me.CmdIDel = New System.Windows.Forms.Button
		Me.lstInformed = New System.Windows.Forms.ListBox
		Me.lstAvailableRoles = New System.Windows.Forms.ListBox
		Me.lstResponsibility = New System.Windows.Forms.ListBox
		Me.CmdRAdd = New System.Windows.Forms.Button
		Me.CmdRDel = New System.Windows.Forms.Button
		Me.CmdAAdd = New System.Windows.Forms.Button
		Me.CmdADel = New System.Windows.Forms.Button
		Me.lstAccountability = New System.Windows.Forms.ListBox
		Me.lblInformed = New System.Windows.Forms.Label
		Me.lblConsulted = New System.Windows.Forms.Label
		Me.lblAccountability = New System.Windows.Forms.Label
		Me.lblAvailableRoles = New System.Windows.Forms.Label
		Me.lblResponsibility = New System.Windows.Forms.Label
		Me.fraAdvanced.SuspendLayout()
		Me.picActivities.SuspendLayout()
		CType(Me._imgConx_39, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_38, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_37, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_36, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_35, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_34, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_33, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_32, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_31, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_30, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_29, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_28, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_27, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_26, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_25, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_24, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_23, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_22, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_21, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_20, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_19, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_18, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_17, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_16, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_15, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_14, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_13, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_12, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_11, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_10, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_9, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_8, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_7, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_6, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._imgConx_0, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.sldLeft, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.sldRight, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.sldTop, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.sldBottom, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraPrompt.SuspendLayout()
		Me.TabControl1.SuspendLayout()
		Me.tabGeneral.SuspendLayout()
		Me.tabIDEF0.SuspendLayout()
		Me.tabConnectionPoints.SuspendLayout()
		Me.tabNavigation.SuspendLayout()
		Me.tabProperties.SuspendLayout()
		CType(Me.vgridProperties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tabNodeProperties.SuspendLayout()
		CType(Me.vgridNodeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tabRoleClarity.SuspendLayout()
		Me.SuspendLayout()
		'
		'txtNodeUserProperty
		'
		Me.txtNodeUserProperty.AcceptsReturn = True
		Me.txtNodeUserProperty.BackColor = System.Drawing.SystemColors.Window
		Me.txtNodeUserProperty.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtNodeUserProperty.Enabled = False
		Me.txtNodeUserProperty.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtNodeUserProperty.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtNodeUserProperty.Location = New System.Drawing.Point(144, 304)
		Me.txtNodeUserProperty.MaxLength = 0
		Me.txtNodeUserProperty.Name = "txtNodeUserProperty"
		Me.txtNodeUserProperty.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtNodeUserProperty.Size = New System.Drawing.Size(153, 20)
		Me.txtNodeUserProperty.TabIndex = 85
		'
		'cmdNodeAdd
		'
		Me.cmdNodeAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNodeAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNodeAdd.Enabled = False
		Me.cmdNodeAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdNodeAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNodeAdd.Location = New System.Drawing.Point(304, 304)
		Me.cmdNodeAdd.Name = "cmdNodeAdd"
		Me.cmdNodeAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNodeAdd.Size = New System.Drawing.Size(41, c_lngActTop)
		Me.cmdNodeAdd.TabIndex = 84
		Me.cmdNodeAdd.Text = "Add"
		Me.cmdNodeAdd.UseVisualStyleBackColor = False
		'
		'cmdNodeHide
		'
		Me.cmdNodeHide.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNodeHide.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNodeHide.Enabled = False
		Me.cmdNodeHide.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdNodeHide.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNodeHide.Location = New System.Drawing.Point(352, 304)
		Me.cmdNodeHide.Name = "cmdNodeHide"
		Me.cmdNodeHide.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNodeHide.Size = New System.Drawing.Size(41, c_lngActTop)
		Me.cmdNodeHide.TabIndex = 83
		Me.cmdNodeHide.Text = "Hide"
		Me.cmdNodeHide.UseVisualStyleBackColor = False
		'
		'lblNodeUserProperty
		'
		Me.lblNodeUserProperty.AutoSize = True
		Me.lblNodeUserProperty.BackColor = System.Drawing.SystemColors.Control
		Me.lblNodeUserProperty.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNodeUserProperty.Enabled = False
		Me.lblNodeUserProperty.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNodeUserProperty.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNodeUserProperty.Location = New System.Drawing.Point(16, 308)
		Me.lblNodeUserProperty.Name = "lblNodeUserProperty"
		Me.lblNodeUserProperty.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNodeUserProperty.Size = New System.Drawing.Size(133, 14)
		Me.lblNodeUserProperty.TabIndex = 86
		Me.lblNodeUserProperty.Text = "New User Property Name:"
		'
		'cmdHide
		'
		Me.cmdHide.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHide.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHide.Enabled = False
		Me.cmdHide.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHide.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHide.Location = New System.Drawing.Point(352, 304)
		Me.cmdHide.Name = "cmdHide"
		Me.cmdHide.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHide.Size = New System.Drawing.Size(41, c_lngActTop)
		Me.cmdHide.TabIndex = 73
		Me.cmdHide.Text = "Hide"
		Me.cmdHide.UseVisualStyleBackColor = False
		'
		'cmdAdd
		'
		Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAdd.Enabled = False
		Me.cmdAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAdd.Location = New System.Drawing.Point(304, 304)
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdd.Size = New System.Drawing.Size(41, c_lngActTop)
		Me.cmdAdd.TabIndex = 72
		Me.cmdAdd.Text = "Add"
		Me.cmdAdd.UseVisualStyleBackColor = False
		'
		'txtUserProperty
		'
		Me.txtUserProperty.AcceptsReturn = True
		Me.txtUserProperty.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserProperty.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUserProperty.Enabled = False
		Me.txtUserProperty.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserProperty.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserProperty.Location = New System.Drawing.Point(144, 304)
		Me.txtUserProperty.MaxLength = 0
		Me.txtUserProperty.Name = "txtUserProperty"
		Me.txtUserProperty.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserProperty.Size = New System.Drawing.Size(153, 20)
		Me.txtUserProperty.TabIndex = 71
		'
		'lblUserProperty
		'
		Me.lblUserProperty.AutoSize = True
		Me.lblUserProperty.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserProperty.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserProperty.Enabled = False
		Me.lblUserProperty.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserProperty.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserProperty.Location = New System.Drawing.Point(16, 308)
		Me.lblUserProperty.Name = "lblUserProperty"
		Me.lblUserProperty.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserProperty.Size = New System.Drawing.Size(133, 14)
		Me.lblUserProperty.TabIndex = 70
		Me.lblUserProperty.Text = "New User Property Name:"
		'
		'chkRelative
		'
		Me.chkRelative.BackColor = System.Drawing.SystemColors.Control
		Me.chkRelative.Checked = True
		Me.chkRelative.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkRelative.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRelative.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkRelative.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRelative.Location = New System.Drawing.Point(16, 312)
		Me.chkRelative.Name = "chkRelative"
		Me.chkRelative.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRelative.Size = New System.Drawing.Size(105, 16)
		Me.chkRelative.TabIndex = 68
		Me.chkRelative.Text = "Use relative path"
		Me.chkRelative.UseVisualStyleBackColor = False
		'
		'fraAdvanced
		'
		Me.fraAdvanced.BackColor = System.Drawing.SystemColors.Control
		Me.fraAdvanced.Controls.Add(Me.chkNewWindow)
		Me.fraAdvanced.Controls.Add(Me.cmdSubAddress)
		Me.fraAdvanced.Controls.Add(Me.txtSubaddress)
		Me.fraAdvanced.Controls.Add(Me.cmdAddress)
		Me.fraAdvanced.Controls.Add(Me.cmdExternal)
		Me.fraAdvanced.Controls.Add(Me.optDocument)
		Me.fraAdvanced.Controls.Add(Me.txtAddress)
		Me.fraAdvanced.Controls.Add(Me.optExternal)
		Me.fraAdvanced.Controls.Add(Me.txtExternal)
		Me.fraAdvanced.Controls.Add(Me.lblSubAddress)
		Me.fraAdvanced.Controls.Add(Me.lblAddress)
		Me.fraAdvanced.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAdvanced.Location = New System.Drawing.Point(16, 72)
		Me.fraAdvanced.Name = "fraAdvanced"
		Me.fraAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraAdvanced.Size = New System.Drawing.Size(377, 232)
		Me.fraAdvanced.TabIndex = 56
		Me.fraAdvanced.TabStop = False
		Me.fraAdvanced.Text = c_strPromptLabel_Advanced
		'
		'chkNewWindow
		'
		Me.chkNewWindow.Location = New System.Drawing.Point(16, 208)
		Me.chkNewWindow.Name = "chkNewWindow"
		Me.chkNewWindow.Size = New System.Drawing.Size(136, 16)
		Me.chkNewWindow.TabIndex = 67
		Me.chkNewWindow.Text = "Display in new window"
		'
		'cmdSubAddress
		'
		Me.cmdSubAddress.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSubAddress.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSubAddress.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSubAddress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSubAddress.Location = New System.Drawing.Point(320, 176)
		Me.cmdSubAddress.Name = "cmdSubAddress"
		Me.cmdSubAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSubAddress.Size = New System.Drawing.Size(33, c_lngActTop)
		Me.cmdSubAddress.TabIndex = 66
		Me.cmdSubAddress.Text = "..."
		Me.cmdSubAddress.UseVisualStyleBackColor = False
		'
		'txtSubaddress
		'
		Me.txtSubaddress.AcceptsReturn = True
		Me.txtSubaddress.BackColor = System.Drawing.SystemColors.Window
		Me.txtSubaddress.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSubaddress.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSubaddress.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSubaddress.Location = New System.Drawing.Point(16, 176)
		Me.txtSubaddress.MaxLength = 0
		Me.txtSubaddress.Name = "txtSubaddress"
		Me.txtSubaddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSubaddress.Size = New System.Drawing.Size(297, 20)
		Me.txtSubaddress.TabIndex = 65
		'
		'cmdAddress
		'
		Me.cmdAddress.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddress.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddress.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddress.Location = New System.Drawing.Point(320, 128)
		Me.cmdAddress.Name = "cmdAddress"
		Me.cmdAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddress.Size = New System.Drawing.Size(33, c_lngActTop)
		Me.cmdAddress.TabIndex = 63
		Me.cmdAddress.Text = "..."
		Me.cmdAddress.UseVisualStyleBackColor = False
		'
		'cmdExternal
		'
		Me.cmdExternal.BackColor = System.Drawing.SystemColors.Control
		Me.cmdExternal.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdExternal.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdExternal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExternal.Location = New System.Drawing.Point(320, 48)
		Me.cmdExternal.Name = "cmdExternal"
		Me.cmdExternal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdExternal.Size = New System.Drawing.Size(33, c_lngActTop)
		Me.cmdExternal.TabIndex = 59
		Me.cmdExternal.Text = "..."
		Me.cmdExternal.UseVisualStyleBackColor = False
		'
		'optDocument
		'
		Me.optDocument.BackColor = System.Drawing.SystemColors.Control
		Me.optDocument.Cursor = System.Windows.Forms.Cursors.Default
		Me.optDocument.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optDocument.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optDocument.Location = New System.Drawing.Point(16, 88)
		Me.optDocument.Name = "optDocument"
		Me.optDocument.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optDocument.Size = New System.Drawing.Size(208, 17)
		Me.optDocument.TabIndex = 60
		Me.optDocument.TabStop = True
		Me.optDocument.Text = "Link to document or reusable process"
		Me.optDocument.UseVisualStyleBackColor = False
		'
		'txtAddress
		'
		Me.txtAddress.AcceptsReturn = True
		Me.txtAddress.BackColor = System.Drawing.SystemColors.Window
		Me.txtAddress.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAddress.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAddress.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAddress.Location = New System.Drawing.Point(16, 128)
		Me.txtAddress.MaxLength = 0
		Me.txtAddress.Name = "txtAddress"
		Me.txtAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtAddress.Size = New System.Drawing.Size(297, 20)
		Me.txtAddress.TabIndex = 62
		'
		'optExternal
		'
		Me.optExternal.BackColor = System.Drawing.SystemColors.Control
		Me.optExternal.Cursor = System.Windows.Forms.Cursors.Default
		Me.optExternal.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optExternal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optExternal.Location = New System.Drawing.Point(16, 19)
		Me.optExternal.Name = "optExternal"
		Me.optExternal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optExternal.Size = New System.Drawing.Size(300, 22)
		Me.optExternal.TabIndex = 57
		Me.optExternal.TabStop = True
		Me.optExternal.Text = "Drill-down to an external Process Navigator file (default)"
		Me.optExternal.UseVisualStyleBackColor = False
		'
		'txtExternal
		'
		Me.txtExternal.AcceptsReturn = True
		Me.txtExternal.BackColor = System.Drawing.SystemColors.Window
		Me.txtExternal.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtExternal.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtExternal.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtExternal.Location = New System.Drawing.Point(16, 48)
		Me.txtExternal.MaxLength = 0
		Me.txtExternal.Name = "txtExternal"
		Me.txtExternal.ReadOnly = True
		Me.txtExternal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtExternal.Size = New System.Drawing.Size(297, 20)
		Me.txtExternal.TabIndex = 58
		'
		'lblSubAddress
		'
		Me.lblSubAddress.AutoSize = True
		Me.lblSubAddress.BackColor = System.Drawing.SystemColors.Control
		Me.lblSubAddress.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSubAddress.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSubAddress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSubAddress.Location = New System.Drawing.Point(16, 160)
		Me.lblSubAddress.Name = "lblSubAddress"
		Me.lblSubAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSubAddress.Size = New System.Drawing.Size(75, 14)
		Me.lblSubAddress.TabIndex = 64
		Me.lblSubAddress.Text = "Sub-Address:"
		'
		'lblAddress
		'
		Me.lblAddress.AutoSize = True
		Me.lblAddress.BackColor = System.Drawing.SystemColors.Control
		Me.lblAddress.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAddress.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAddress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAddress.Location = New System.Drawing.Point(16, 112)
		Me.lblAddress.Name = "lblAddress"
		Me.lblAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAddress.Size = New System.Drawing.Size(52, 14)
		Me.lblAddress.TabIndex = 61
		Me.lblAddress.Text = "Address:"
		'
		'optAdvanced
		'
		Me.optAdvanced.BackColor = System.Drawing.SystemColors.Control
		Me.optAdvanced.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAdvanced.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAdvanced.Location = New System.Drawing.Point(16, 40)
		Me.optAdvanced.Name = "optAdvanced"
		Me.optAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAdvanced.Size = New System.Drawing.Size(113, 17)
		Me.optAdvanced.TabIndex = 55
		Me.optAdvanced.TabStop = True
		Me.optAdvanced.Text = c_strPromptLabel_Advanced
		Me.optAdvanced.UseVisualStyleBackColor = False
		'
		'optDefault
		'
		Me.optDefault.BackColor = System.Drawing.SystemColors.Control
		Me.optDefault.Cursor = System.Windows.Forms.Cursors.Default
		Me.optDefault.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optDefault.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optDefault.Location = New System.Drawing.Point(16, 16)
		Me.optDefault.Name = "optDefault"
		Me.optDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optDefault.Size = New System.Drawing.Size(120, 17)
		Me.optDefault.TabIndex = 54
		Me.optDefault.TabStop = True
		Me.optDefault.Text = "Drill-down"
		Me.optDefault.UseVisualStyleBackColor = False
		'
		'picActivities
		'
		Me.picActivities.BackColor = System.Drawing.SystemColors.Control
		Me.picActivities.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.picActivities.Controls.Add(Me._imgConx_39)
		Me.picActivities.Controls.Add(Me._imgConx_38)
		Me.picActivities.Controls.Add(Me._imgConx_37)
		Me.picActivities.Controls.Add(Me._imgConx_36)
		Me.picActivities.Controls.Add(Me._imgConx_35)
		Me.picActivities.Controls.Add(Me._imgConx_34)
		Me.picActivities.Controls.Add(Me._imgConx_33)
		Me.picActivities.Controls.Add(Me._imgConx_32)
		Me.picActivities.Controls.Add(Me._imgConx_31)
		Me.picActivities.Controls.Add(Me._imgConx_30)
		Me.picActivities.Controls.Add(Me._imgConx_29)
		Me.picActivities.Controls.Add(Me._imgConx_28)
		Me.picActivities.Controls.Add(Me._imgConx_27)
		Me.picActivities.Controls.Add(Me._imgConx_26)
		Me.picActivities.Controls.Add(Me._imgConx_25)
		Me.picActivities.Controls.Add(Me._imgConx_24)
		Me.picActivities.Controls.Add(Me._imgConx_23)
		Me.picActivities.Controls.Add(Me._imgConx_22)
		Me.picActivities.Controls.Add(Me._imgConx_21)
		Me.picActivities.Controls.Add(Me._imgConx_20)
		Me.picActivities.Controls.Add(Me._imgConx_19)
		Me.picActivities.Controls.Add(Me._imgConx_18)
		Me.picActivities.Controls.Add(Me._imgConx_17)
		Me.picActivities.Controls.Add(Me._imgConx_16)
		Me.picActivities.Controls.Add(Me._imgConx_15)
		Me.picActivities.Controls.Add(Me._imgConx_14)
		Me.picActivities.Controls.Add(Me._imgConx_13)
		Me.picActivities.Controls.Add(Me._imgConx_12)
		Me.picActivities.Controls.Add(Me._imgConx_11)
		Me.picActivities.Controls.Add(Me._imgConx_10)
		Me.picActivities.Controls.Add(Me._imgConx_9)
		Me.picActivities.Controls.Add(Me._imgConx_8)
		Me.picActivities.Controls.Add(Me._imgConx_7)
		Me.picActivities.Controls.Add(Me._imgConx_6)
		Me.picActivities.Controls.Add(Me._imgConx_5)
		Me.picActivities.Controls.Add(Me._imgConx_4)
		Me.picActivities.Controls.Add(Me._imgConx_3)
		Me.picActivities.Controls.Add(Me._imgConx_2)
		Me.picActivities.Controls.Add(Me._imgConx_1)
		Me.picActivities.Controls.Add(Me._imgConx_0)
		Me.picActivities.Cursor = System.Windows.Forms.Cursors.Default
		Me.picActivities.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picActivities.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picActivities.Location = New System.Drawing.Point(64, 72)
		Me.picActivities.Name = "picActivities"
		Me.picActivities.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picActivities.Size = New System.Drawing.Size(285, 180)
		Me.picActivities.TabIndex = 46
		'
		'_imgConx_39
		'
		Me._imgConx_39.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_39.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_39.Name = "_imgConx_39"
		Me._imgConx_39.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_39.TabIndex = 10
		Me._imgConx_39.TabStop = False
		Me._imgConx_39.Visible = False
		'
		'_imgConx_38
		'
		Me._imgConx_38.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_38.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_38.Name = "_imgConx_38"
		Me._imgConx_38.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_38.TabIndex = 11
		Me._imgConx_38.TabStop = False
		Me._imgConx_38.Visible = False
		'
		'_imgConx_37
		'
		Me._imgConx_37.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_37.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_37.Name = "_imgConx_37"
		Me._imgConx_37.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_37.TabIndex = 12
		Me._imgConx_37.TabStop = False
		Me._imgConx_37.Visible = False
		'
		'_imgConx_36
		'
		Me._imgConx_36.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_36.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_36.Name = "_imgConx_36"
		Me._imgConx_36.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_36.TabIndex = 13
		Me._imgConx_36.TabStop = False
		Me._imgConx_36.Visible = False
		'
		'_imgConx_35
		'
		Me._imgConx_35.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_35.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_35.Name = "_imgConx_35"
		Me._imgConx_35.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_35.TabIndex = 14
		Me._imgConx_35.TabStop = False
		Me._imgConx_35.Visible = False
		'
		'_imgConx_34
		'
		Me._imgConx_34.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_34.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_34.Name = "_imgConx_34"
		Me._imgConx_34.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_34.TabIndex = 15
		Me._imgConx_34.TabStop = False
		Me._imgConx_34.Visible = False
		'
		'_imgConx_33
		'
		Me._imgConx_33.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_33.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_33.Name = "_imgConx_33"
		Me._imgConx_33.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_33.TabIndex = 16
		Me._imgConx_33.TabStop = False
		Me._imgConx_33.Visible = False
		'
		'_imgConx_32
		'
		Me._imgConx_32.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_32.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_32.Name = "_imgConx_32"
		Me._imgConx_32.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_32.TabIndex = 17
		Me._imgConx_32.TabStop = False
		Me._imgConx_32.Visible = False
		'
		'_imgConx_31
		'
		Me._imgConx_31.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_31.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_31.Name = "_imgConx_31"
		Me._imgConx_31.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_31.TabIndex = 18
		Me._imgConx_31.TabStop = False
		Me._imgConx_31.Visible = False
		'
		'_imgConx_30
		'
		Me._imgConx_30.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_30.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_30.Name = "_imgConx_30"
		Me._imgConx_30.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_30.TabIndex = 19
		Me._imgConx_30.TabStop = False
		Me._imgConx_30.Visible = False
		'
		'_imgConx_29
		'
		Me._imgConx_29.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_29.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_29.Name = "_imgConx_29"
		Me._imgConx_29.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_29.TabIndex = 20
		Me._imgConx_29.TabStop = False
		Me._imgConx_29.Visible = False
		'
		'_imgConx_28
		'
		Me._imgConx_28.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_28.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_28.Name = "_imgConx_28"
		Me._imgConx_28.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_28.TabIndex = c_lngActTop
		Me._imgConx_28.TabStop = False
		Me._imgConx_28.Visible = False
		'
		'_imgConx_27
		'
		Me._imgConx_27.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_27.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_27.Name = "_imgConx_27"
		Me._imgConx_27.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_27.TabIndex = 22
		Me._imgConx_27.TabStop = False
		Me._imgConx_27.Visible = False
		'
		'_imgConx_26
		'
		Me._imgConx_26.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_26.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_26.Name = "_imgConx_26"
		Me._imgConx_26.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_26.TabIndex = 23
		Me._imgConx_26.TabStop = False
		Me._imgConx_26.Visible = False
		'
		'_imgConx_25
		'
		Me._imgConx_25.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_25.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_25.Name = "_imgConx_25"
		Me._imgConx_25.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_25.TabIndex = 24
		Me._imgConx_25.TabStop = False
		Me._imgConx_25.Visible = False
		'
		'_imgConx_24
		'
		Me._imgConx_24.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_24.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_24.Name = "_imgConx_24"
		Me._imgConx_24.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_24.TabIndex = 25
		Me._imgConx_24.TabStop = False
		Me._imgConx_24.Visible = False
		'
		'_imgConx_23
		'
		Me._imgConx_23.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_23.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_23.Name = "_imgConx_23"
		Me._imgConx_23.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_23.TabIndex = 26
		Me._imgConx_23.TabStop = False
		Me._imgConx_23.Visible = False
		'
		'_imgConx_22
		'
		Me._imgConx_22.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_22.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_22.Name = "_imgConx_22"
		Me._imgConx_22.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_22.TabIndex = 27
		Me._imgConx_22.TabStop = False
		Me._imgConx_22.Visible = False
		'
		'_imgConx_21
		'
		Me._imgConx_21.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_21.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_21.Name = "_imgConx_21"
		Me._imgConx_21.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_21.TabIndex = 28
		Me._imgConx_21.TabStop = False
		Me._imgConx_21.Visible = False
		'
		'_imgConx_20
		'
		Me._imgConx_20.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_20.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_20.Name = "_imgConx_20"
		Me._imgConx_20.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_20.TabIndex = 29
		Me._imgConx_20.TabStop = False
		Me._imgConx_20.Visible = False
		'
		'_imgConx_19
		'
		Me._imgConx_19.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_19.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_19.Name = "_imgConx_19"
		Me._imgConx_19.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_19.TabIndex = 30
		Me._imgConx_19.TabStop = False
		Me._imgConx_19.Visible = False
		'
		'_imgConx_18
		'
		Me._imgConx_18.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_18.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_18.Name = "_imgConx_18"
		Me._imgConx_18.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_18.TabIndex = 31
		Me._imgConx_18.TabStop = False
		Me._imgConx_18.Visible = False
		'
		'_imgConx_17
		'
		Me._imgConx_17.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_17.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_17.Name = "_imgConx_17"
		Me._imgConx_17.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_17.TabIndex = 32
		Me._imgConx_17.TabStop = False
		Me._imgConx_17.Visible = False
		'
		'_imgConx_16
		'
		Me._imgConx_16.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_16.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_16.Name = "_imgConx_16"
		Me._imgConx_16.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_16.TabIndex = 33
		Me._imgConx_16.TabStop = False
		Me._imgConx_16.Visible = False
		'
		'_imgConx_15
		'
		Me._imgConx_15.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_15.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_15.Name = "_imgConx_15"
		Me._imgConx_15.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_15.TabIndex = 34
		Me._imgConx_15.TabStop = False
		Me._imgConx_15.Visible = False
		'
		'_imgConx_14
		'
		Me._imgConx_14.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_14.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_14.Name = "_imgConx_14"
		Me._imgConx_14.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_14.TabIndex = 35
		Me._imgConx_14.TabStop = False
		Me._imgConx_14.Visible = False
		'
		'_imgConx_13
		'
		Me._imgConx_13.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_13.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_13.Name = "_imgConx_13"
		Me._imgConx_13.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_13.TabIndex = 36
		Me._imgConx_13.TabStop = False
		Me._imgConx_13.Visible = False
		'
		'_imgConx_12
		'
		Me._imgConx_12.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_12.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_12.Name = "_imgConx_12"
		Me._imgConx_12.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_12.TabIndex = 37
		Me._imgConx_12.TabStop = False
		Me._imgConx_12.Visible = False
		'
		'_imgConx_11
		'
		Me._imgConx_11.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_11.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_11.Name = "_imgConx_11"
		Me._imgConx_11.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_11.TabIndex = 38
		Me._imgConx_11.TabStop = False
		Me._imgConx_11.Visible = False
		'
		'_imgConx_10
		'
		Me._imgConx_10.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_10.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_10.Name = "_imgConx_10"
		Me._imgConx_10.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_10.TabIndex = 39
		Me._imgConx_10.TabStop = False
		Me._imgConx_10.Visible = False
		'
		'_imgConx_9
		'
		Me._imgConx_9.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_9.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_9.Name = "_imgConx_9"
		Me._imgConx_9.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_9.TabIndex = 40
		Me._imgConx_9.TabStop = False
		Me._imgConx_9.Visible = False
		'
		'_imgConx_8
		'
		Me._imgConx_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_8.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_8.Name = "_imgConx_8"
		Me._imgConx_8.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_8.TabIndex = 41
		Me._imgConx_8.TabStop = False
		Me._imgConx_8.Visible = False
		'
		'_imgConx_7
		'
		Me._imgConx_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_7.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_7.Name = "_imgConx_7"
		Me._imgConx_7.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_7.TabIndex = 42
		Me._imgConx_7.TabStop = False
		Me._imgConx_7.Visible = False
		'
		'_imgConx_6
		'
		Me._imgConx_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_6.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_6.Name = "_imgConx_6"
		Me._imgConx_6.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_6.TabIndex = 43
		Me._imgConx_6.TabStop = False
		Me._imgConx_6.Visible = False
		'
		'_imgConx_5
		'
		Me._imgConx_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_5.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_5.Name = "_imgConx_5"
		Me._imgConx_5.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_5.TabIndex = 44
		Me._imgConx_5.TabStop = False
		Me._imgConx_5.Visible = False
		'
		'_imgConx_4
		'
		Me._imgConx_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_4.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_4.Name = "_imgConx_4"
		Me._imgConx_4.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_4.TabIndex = 45
		Me._imgConx_4.TabStop = False
		Me._imgConx_4.Visible = False
		'
		'_imgConx_3
		'
		Me._imgConx_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_3.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_3.Name = "_imgConx_3"
		Me._imgConx_3.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_3.TabIndex = 46
		Me._imgConx_3.TabStop = False
		'
		'_imgConx_2
		'
		Me._imgConx_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_2.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_2.Name = "_imgConx_2"
		Me._imgConx_2.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_2.TabIndex = 47
		Me._imgConx_2.TabStop = False
		'
		'_imgConx_1
		'
		Me._imgConx_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_1.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_1.Name = "_imgConx_1"
		Me._imgConx_1.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_1.TabIndex = 48
		Me._imgConx_1.TabStop = False
		'
		'_imgConx_0
		'
		Me._imgConx_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._imgConx_0.Location = New System.Drawing.Point(0, 0)
		Me._imgConx_0.Name = "_imgConx_0"
		Me._imgConx_0.Size = New System.Drawing.Size(7, 7)
		Me._imgConx_0.TabIndex = c_lngActLeft
		Me._imgConx_0.TabStop = False
		'
		'sldLeft
		'
		Me.sldLeft.Location = New System.Drawing.Point(16, 80)
		Me.sldLeft.Minimum = 1
		Me.sldLeft.Name = "sldLeft"
		Me.sldLeft.Orientation = System.Windows.Forms.Orientation.Vertical
		Me.sldLeft.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.sldLeft.Size = New System.Drawing.Size(45, 168)
		Me.sldLeft.TabIndex = 45
		Me.sldLeft.TickStyle = System.Windows.Forms.TickStyle.TopLeft
		Me.sldLeft.Value = 10
		'
		'sldRight
		'
		Me.sldRight.Location = New System.Drawing.Point(360, 80)
		Me.sldRight.Minimum = 1
		Me.sldRight.Name = "sldRight"
		Me.sldRight.Orientation = System.Windows.Forms.Orientation.Vertical
		Me.sldRight.Size = New System.Drawing.Size(45, 168)
		Me.sldRight.TabIndex = 47
		Me.sldRight.Value = 10
		'
		'sldTop
		'
		Me.sldTop.Location = New System.Drawing.Point(72, 24)
		Me.sldTop.Minimum = 1
		Me.sldTop.Name = "sldTop"
		Me.sldTop.Size = New System.Drawing.Size(266, 45)
		Me.sldTop.TabIndex = 42
		Me.sldTop.TickStyle = System.Windows.Forms.TickStyle.TopLeft
		Me.sldTop.Value = 1
		'
		'sldBottom
		'
		Me.sldBottom.Location = New System.Drawing.Point(72, 264)
		Me.sldBottom.Minimum = 1
		Me.sldBottom.Name = "sldBottom"
		Me.sldBottom.Size = New System.Drawing.Size(266, 45)
		Me.sldBottom.TabIndex = 50
		Me.sldBottom.Value = 1
		'
		'lbl12
		'
		Me.lbl12.AutoSize = True
		Me.lbl12.BackColor = System.Drawing.SystemColors.Control
		Me.lbl12.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl12.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbl12.Location = New System.Drawing.Point(392, 88)
		Me.lbl12.Name = "lbl12"
		Me.lbl12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl12.Size = New System.Drawing.Size(13, 14)
		Me.lbl12.TabIndex = 48
		Me.lbl12.Text = "1"
		'
		'lbl102
		'
		Me.lbl102.AutoSize = True
		Me.lbl102.BackColor = System.Drawing.SystemColors.Control
		Me.lbl102.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl102.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl102.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbl102.Location = New System.Drawing.Point(392, 229)
		Me.lbl102.Name = "lbl102"
		Me.lbl102.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl102.Size = New System.Drawing.Size(19, 14)
		Me.lbl102.TabIndex = c_lngActLeft
		Me.lbl102.Text = "10"
		'
		'lbl104
		'
		Me.lbl104.AutoSize = True
		Me.lbl104.BackColor = System.Drawing.SystemColors.Control
		Me.lbl104.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl104.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl104.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbl104.Location = New System.Drawing.Point(4, 229)
		Me.lbl104.Name = "lbl104"
		Me.lbl104.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl104.Size = New System.Drawing.Size(19, 14)
		Me.lbl104.TabIndex = 44
		Me.lbl104.Text = "10"
		'
		'lbl14
		'
		Me.lbl14.AutoSize = True
		Me.lbl14.BackColor = System.Drawing.SystemColors.Control
		Me.lbl14.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl14.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbl14.Location = New System.Drawing.Point(11, 88)
		Me.lbl14.Name = "lbl14"
		Me.lbl14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl14.Size = New System.Drawing.Size(13, 14)
		Me.lbl14.TabIndex = 43
		Me.lbl14.Text = "1"
		'
		'lbl103
		'
		Me.lbl103.AutoSize = True
		Me.lbl103.BackColor = System.Drawing.SystemColors.Control
		Me.lbl103.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl103.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl103.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbl103.Location = New System.Drawing.Point(318, 296)
		Me.lbl103.Name = "lbl103"
		Me.lbl103.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl103.Size = New System.Drawing.Size(19, 14)
		Me.lbl103.TabIndex = 52
		Me.lbl103.Text = "10"
		'
		'lbl101
		'
		Me.lbl101.AutoSize = True
		Me.lbl101.BackColor = System.Drawing.SystemColors.Control
		Me.lbl101.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl101.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl101.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbl101.Location = New System.Drawing.Point(318, 12)
		Me.lbl101.Name = "lbl101"
		Me.lbl101.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl101.Size = New System.Drawing.Size(19, 14)
		Me.lbl101.TabIndex = 41
		Me.lbl101.Text = "10"
		'
		'lbl13
		'
		Me.lbl13.AutoSize = True
		Me.lbl13.BackColor = System.Drawing.SystemColors.Control
		Me.lbl13.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl13.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbl13.Location = New System.Drawing.Point(82, 296)
		Me.lbl13.Name = "lbl13"
		Me.lbl13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl13.Size = New System.Drawing.Size(13, 14)
		Me.lbl13.TabIndex = 51
		Me.lbl13.Text = "1"
		'
		'lbl11
		'
		Me.lbl11.AutoSize = True
		Me.lbl11.BackColor = System.Drawing.SystemColors.Control
		Me.lbl11.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbl11.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbl11.Location = New System.Drawing.Point(82, 12)
		Me.lbl11.Name = "lbl11"
		Me.lbl11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbl11.Size = New System.Drawing.Size(13, 14)
		Me.lbl11.TabIndex = 40
		Me.lbl11.Text = "1"
		'
		'pbarActivity
		'
		Me.pbarActivity.Location = New System.Drawing.Point(8, 393)
		Me.pbarActivity.Name = "pbarActivity"
		Me.pbarActivity.Size = New System.Drawing.Size(417, 25)
		Me.pbarActivity.TabIndex = 77
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(271, 393)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(73, 25)
		Me.cmdOK.TabIndex = 80
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'cmdTips
		'
		Me.cmdTips.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTips.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTips.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdTips.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTips.Location = New System.Drawing.Point(93, 393)
		Me.cmdTips.Name = "cmdTips"
		Me.cmdTips.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTips.Size = New System.Drawing.Size(81, 25)
		Me.cmdTips.TabIndex = 79
		Me.cmdTips.Text = "<< Show Tips"
		Me.cmdTips.UseVisualStyleBackColor = False
		'
		'fraPrompt
		'
		Me.fraPrompt.BackColor = System.Drawing.SystemColors.Control
		Me.fraPrompt.Controls.Add(Me.lblPrompt)
		Me.fraPrompt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
		Me.fraPrompt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraPrompt.Location = New System.Drawing.Point(8, 425)
		Me.fraPrompt.Name = "fraPrompt"
		Me.fraPrompt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraPrompt.Size = New System.Drawing.Size(417, 65)
		Me.fraPrompt.TabIndex = 79
		Me.fraPrompt.TabStop = False
		Me.fraPrompt.Visible = False
		'
		'lblPrompt
		'
		Me.lblPrompt.BackColor = System.Drawing.SystemColors.Control
		Me.lblPrompt.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPrompt.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPrompt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPrompt.Location = New System.Drawing.Point(8, 16)
		Me.lblPrompt.Name = "lblPrompt"
		Me.lblPrompt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPrompt.Size = New System.Drawing.Size(401, 41)
		Me.lblPrompt.TabIndex = 80
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(351, 393)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
		Me.cmdCancel.TabIndex = 81
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdHelp
		'
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(11, 393)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(73, 25)
		Me.cmdHelp.TabIndex = 78
		Me.cmdHelp.Text = "&Help"
		Me.cmdHelp.UseVisualStyleBackColor = False
		'
		'mnuAdd
		'
		Me.mnuAdd.Index = 0
		Me.mnuAdd.Text = "Add User Property"
		'
		'mnuDelete
		'
		Me.mnuDelete.Enabled = False
		Me.mnuDelete.Index = 1
		Me.mnuDelete.Text = "Delete User Property"
		'
		'mnuPropertiesContext
		'
		Me.mnuPropertiesContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAdd, Me.mnuDelete})
		'
		'txtID
		'
		Me.txtID.AcceptsReturn = True
		Me.txtID.BackColor = System.Drawing.SystemColors.Window
		Me.txtID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtID.Location = New System.Drawing.Point(72, 40)
		Me.txtID.MaxLength = 5
		Me.txtID.Name = "txtID"
		Me.txtID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtID.Size = New System.Drawing.Size(65, 20)
		Me.txtID.TabIndex = 5
		'
		'txtLevel
		'
		Me.txtLevel.AcceptsReturn = True
		Me.txtLevel.BackColor = System.Drawing.SystemColors.Window
		Me.txtLevel.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLevel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLevel.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLevel.Location = New System.Drawing.Point(184, 40)
		Me.txtLevel.MaxLength = 2
		Me.txtLevel.Name = "txtLevel"
		Me.txtLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLevel.Size = New System.Drawing.Size(65, 20)
		Me.txtLevel.TabIndex = 7
		'
		'listOutputs
		'
		Me.listOutputs.BackColor = System.Drawing.SystemColors.Window
		Me.listOutputs.Cursor = System.Windows.Forms.Cursors.Default
		Me.listOutputs.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.listOutputs.ForeColor = System.Drawing.SystemColors.WindowText
		Me.listOutputs.ItemHeight = 14
		Me.listOutputs.Location = New System.Drawing.Point(240, 264)
		Me.listOutputs.Name = "listOutputs"
		Me.listOutputs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.listOutputs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.listOutputs.Size = New System.Drawing.Size(153, 46)
		Me.listOutputs.Sorted = True
		Me.listOutputs.TabIndex = 19
		'
		'cmdOutDel
		'
		Me.cmdOutDel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOutDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOutDel.Enabled = False
		Me.cmdOutDel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOutDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOutDel.Location = New System.Drawing.Point(177, 296)
		Me.cmdOutDel.Name = "cmdOutDel"
		Me.cmdOutDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOutDel.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdOutDel.TabIndex = 17
		Me.cmdOutDel.Text = "<"
		Me.cmdOutDel.UseVisualStyleBackColor = False
		'
		'cmdOutAdd
		'
		Me.cmdOutAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOutAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOutAdd.Enabled = False
		Me.cmdOutAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOutAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOutAdd.Location = New System.Drawing.Point(177, 264)
		Me.cmdOutAdd.Name = "cmdOutAdd"
		Me.cmdOutAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOutAdd.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdOutAdd.TabIndex = 16
		Me.cmdOutAdd.Text = ">"
		Me.cmdOutAdd.UseVisualStyleBackColor = False
		'
		'cmdInDel
		'
		Me.cmdInDel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdInDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdInDel.Enabled = False
		Me.cmdInDel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdInDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdInDel.Location = New System.Drawing.Point(177, 216)
		Me.cmdInDel.Name = "cmdInDel"
		Me.cmdInDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdInDel.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdInDel.TabIndex = 13
		Me.cmdInDel.Text = "<"
		Me.cmdInDel.UseVisualStyleBackColor = False
		'
		'cmdInAdd
		'
		Me.cmdInAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdInAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdInAdd.Enabled = False
		Me.cmdInAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdInAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdInAdd.Location = New System.Drawing.Point(177, 184)
		Me.cmdInAdd.Name = "cmdInAdd"
		Me.cmdInAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdInAdd.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdInAdd.TabIndex = 12
		Me.cmdInAdd.Text = ">"
		Me.cmdInAdd.UseVisualStyleBackColor = False
		'
		'listInputs
		'
		Me.listInputs.BackColor = System.Drawing.SystemColors.Window
		Me.listInputs.Cursor = System.Windows.Forms.Cursors.Default
		Me.listInputs.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.listInputs.ForeColor = System.Drawing.SystemColors.WindowText
		Me.listInputs.ItemHeight = 14
		Me.listInputs.Location = New System.Drawing.Point(241, 184)
		Me.listInputs.Name = "listInputs"
		Me.listInputs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.listInputs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.listInputs.Size = New System.Drawing.Size(153, 46)
		Me.listInputs.Sorted = True
		Me.listInputs.TabIndex = 15
		'
		'listOtherDeliverables
		'
		Me.listOtherDeliverables.BackColor = System.Drawing.SystemColors.Window
		Me.listOtherDeliverables.Cursor = System.Windows.Forms.Cursors.Default
		Me.listOtherDeliverables.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.listOtherDeliverables.ForeColor = System.Drawing.SystemColors.WindowText
		Me.listOtherDeliverables.ItemHeight = 14
		Me.listOtherDeliverables.Location = New System.Drawing.Point(9, 184)
		Me.listOtherDeliverables.Name = "listOtherDeliverables"
		Me.listOtherDeliverables.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.listOtherDeliverables.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.listOtherDeliverables.Size = New System.Drawing.Size(153, 130)
		Me.listOtherDeliverables.Sorted = True
		Me.listOtherDeliverables.TabIndex = 11
		'
		'txtName
		'
		Me.txtName.AcceptsReturn = True
		Me.txtName.BackColor = System.Drawing.SystemColors.Window
		Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtName.Location = New System.Drawing.Point(72, 8)
		Me.txtName.MaxLength = 32766
		Me.txtName.Name = "txtName"
		Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtName.Size = New System.Drawing.Size(319, 20)
		Me.txtName.TabIndex = 3
		'
		'txtDescription
		'
		Me.txtDescription.AcceptsReturn = True
		Me.txtDescription.BackColor = System.Drawing.SystemColors.Window
		Me.txtDescription.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDescription.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDescription.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDescription.Location = New System.Drawing.Point(73, 72)
		Me.txtDescription.MaxLength = 32764
		Me.txtDescription.Multiline = True
		Me.txtDescription.Name = "txtDescription"
		Me.txtDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtDescription.Size = New System.Drawing.Size(319, 65)
		Me.txtDescription.TabIndex = 9
		'
		'lblID
		'
		Me.lblID.AutoSize = True
		Me.lblID.BackColor = System.Drawing.SystemColors.Control
		Me.lblID.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblID.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblID.Location = New System.Drawing.Point(8, 44)
		Me.lblID.Name = "lblID"
		Me.lblID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblID.Size = New System.Drawing.Size(19, 14)
		Me.lblID.TabIndex = 4
		Me.lblID.Text = "&ID:"
		'
		'lblLevel
		'
		Me.lblLevel.AutoSize = True
		Me.lblLevel.BackColor = System.Drawing.SystemColors.Control
		Me.lblLevel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLevel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLevel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLevel.Location = New System.Drawing.Point(152, 44)
		Me.lblLevel.Name = "lblLevel"
		Me.lblLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLevel.Size = New System.Drawing.Size(36, 14)
		Me.lblLevel.TabIndex = 6
		Me.lblLevel.Text = "&Level:"
		'
		'lblO
		'
		Me.lblO.BackColor = System.Drawing.SystemColors.Control
		Me.lblO.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblO.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblO.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblO.Location = New System.Drawing.Point(241, 248)
		Me.lblO.Name = "lblO"
		Me.lblO.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblO.Size = New System.Drawing.Size(137, 17)
		Me.lblO.TabIndex = 18
		Me.lblO.Text = "&Outputs:"
		'
		'lblI
		'
		Me.lblI.BackColor = System.Drawing.SystemColors.Control
		Me.lblI.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblI.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblI.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblI.Location = New System.Drawing.Point(241, 168)
		Me.lblI.Name = "lblI"
		Me.lblI.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblI.Size = New System.Drawing.Size(137, 17)
		Me.lblI.TabIndex = 14
		Me.lblI.Text = "In&puts:"
		'
		'lblAD
		'
		Me.lblAD.BackColor = System.Drawing.SystemColors.Control
		Me.lblAD.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAD.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAD.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAD.Location = New System.Drawing.Point(9, 168)
		Me.lblAD.Name = "lblAD"
		Me.lblAD.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAD.Size = New System.Drawing.Size(137, 17)
		Me.lblAD.TabIndex = 10
		Me.lblAD.Text = "&Available Deliverables:"
		'
		'lblDescription
		'
		Me.lblDescription.AutoSize = True
		Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
		Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDescription.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDescription.Location = New System.Drawing.Point(8, 72)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDescription.Size = New System.Drawing.Size(64, 14)
		Me.lblDescription.TabIndex = 8
		Me.lblDescription.Text = "&Description:"
		'
		'lstIDEFMechanisms
		'
		Me.lstIDEFMechanisms.BackColor = System.Drawing.SystemColors.Window
		Me.lstIDEFMechanisms.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstIDEFMechanisms.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstIDEFMechanisms.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstIDEFMechanisms.ItemHeight = 14
		Me.lstIDEFMechanisms.Location = New System.Drawing.Point(240, 184)
		Me.lstIDEFMechanisms.Name = "lstIDEFMechanisms"
		Me.lstIDEFMechanisms.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstIDEFMechanisms.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstIDEFMechanisms.Size = New System.Drawing.Size(153, 46)
		Me.lstIDEFMechanisms.Sorted = True
		Me.lstIDEFMechanisms.TabIndex = 34
		'
		'cmdIDEFMAdd
		'
		Me.cmdIDEFMAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIDEFMAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdIDEFMAdd.Enabled = False
		Me.cmdIDEFMAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdIDEFMAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIDEFMAdd.Location = New System.Drawing.Point(176, 184)
		Me.cmdIDEFMAdd.Name = "cmdIDEFMAdd"
		Me.cmdIDEFMAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdIDEFMAdd.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdIDEFMAdd.TabIndex = 31
		Me.cmdIDEFMAdd.Text = ">"
		Me.cmdIDEFMAdd.UseVisualStyleBackColor = False
		'
		'cmdIDEFMDel
		'
		Me.cmdIDEFMDel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIDEFMDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdIDEFMDel.Enabled = False
		Me.cmdIDEFMDel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdIDEFMDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIDEFMDel.Location = New System.Drawing.Point(176, 216)
		Me.cmdIDEFMDel.Name = "cmdIDEFMDel"
		Me.cmdIDEFMDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdIDEFMDel.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdIDEFMDel.TabIndex = 32
		Me.cmdIDEFMDel.Text = "<"
		Me.cmdIDEFMDel.UseVisualStyleBackColor = False
		'
		'cmdIDEFOAdd
		'
		Me.cmdIDEFOAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIDEFOAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdIDEFOAdd.Enabled = False
		Me.cmdIDEFOAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdIDEFOAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIDEFOAdd.Location = New System.Drawing.Point(176, 264)
		Me.cmdIDEFOAdd.Name = "cmdIDEFOAdd"
		Me.cmdIDEFOAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdIDEFOAdd.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdIDEFOAdd.TabIndex = 35
		Me.cmdIDEFOAdd.Text = ">"
		Me.cmdIDEFOAdd.UseVisualStyleBackColor = False
		'
		'cmdIDEFODel
		'
		Me.cmdIDEFODel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIDEFODel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdIDEFODel.Enabled = False
		Me.cmdIDEFODel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdIDEFODel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIDEFODel.Location = New System.Drawing.Point(176, 296)
		Me.cmdIDEFODel.Name = "cmdIDEFODel"
		Me.cmdIDEFODel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdIDEFODel.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdIDEFODel.TabIndex = 36
		Me.cmdIDEFODel.Text = "<"
		Me.cmdIDEFODel.UseVisualStyleBackColor = False
		'
		'lstIDEFOutputs
		'
		Me.lstIDEFOutputs.BackColor = System.Drawing.SystemColors.Window
		Me.lstIDEFOutputs.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstIDEFOutputs.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstIDEFOutputs.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstIDEFOutputs.ItemHeight = 14
		Me.lstIDEFOutputs.Location = New System.Drawing.Point(239, 264)
		Me.lstIDEFOutputs.Name = "lstIDEFOutputs"
		Me.lstIDEFOutputs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstIDEFOutputs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstIDEFOutputs.Size = New System.Drawing.Size(153, 46)
		Me.lstIDEFOutputs.Sorted = True
		Me.lstIDEFOutputs.TabIndex = 38
		'
		'lstIDEFOtherDeliverables
		'
		Me.lstIDEFOtherDeliverables.BackColor = System.Drawing.SystemColors.Window
		Me.lstIDEFOtherDeliverables.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstIDEFOtherDeliverables.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstIDEFOtherDeliverables.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstIDEFOtherDeliverables.ItemHeight = 14
		Me.lstIDEFOtherDeliverables.Location = New System.Drawing.Point(8, 24)
		Me.lstIDEFOtherDeliverables.Name = "lstIDEFOtherDeliverables"
		Me.lstIDEFOtherDeliverables.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstIDEFOtherDeliverables.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstIDEFOtherDeliverables.Size = New System.Drawing.Size(153, 284)
		Me.lstIDEFOtherDeliverables.Sorted = True
		Me.lstIDEFOtherDeliverables.TabIndex = 22
		'
		'lstIDEFInputs
		'
		Me.lstIDEFInputs.BackColor = System.Drawing.SystemColors.Window
		Me.lstIDEFInputs.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstIDEFInputs.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstIDEFInputs.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstIDEFInputs.ItemHeight = 14
		Me.lstIDEFInputs.Location = New System.Drawing.Point(240, 24)
		Me.lstIDEFInputs.Name = "lstIDEFInputs"
		Me.lstIDEFInputs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstIDEFInputs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstIDEFInputs.Size = New System.Drawing.Size(153, 46)
		Me.lstIDEFInputs.Sorted = True
		Me.lstIDEFInputs.TabIndex = 26
		'
		'cmdIDEFIAdd
		'
		Me.cmdIDEFIAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIDEFIAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdIDEFIAdd.Enabled = False
		Me.cmdIDEFIAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdIDEFIAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIDEFIAdd.Location = New System.Drawing.Point(176, 24)
		Me.cmdIDEFIAdd.Name = "cmdIDEFIAdd"
		Me.cmdIDEFIAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdIDEFIAdd.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdIDEFIAdd.TabIndex = 23
		Me.cmdIDEFIAdd.Text = ">"
		Me.cmdIDEFIAdd.UseVisualStyleBackColor = False
		'
		'cmdIDEFIDel
		'
		Me.cmdIDEFIDel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIDEFIDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdIDEFIDel.Enabled = False
		Me.cmdIDEFIDel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdIDEFIDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIDEFIDel.Location = New System.Drawing.Point(176, 56)
		Me.cmdIDEFIDel.Name = "cmdIDEFIDel"
		Me.cmdIDEFIDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdIDEFIDel.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdIDEFIDel.TabIndex = 24
		Me.cmdIDEFIDel.Text = "<"
		Me.cmdIDEFIDel.UseVisualStyleBackColor = False
		'
		'cmdIDEFCAdd
		'
		Me.cmdIDEFCAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIDEFCAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdIDEFCAdd.Enabled = False
		Me.cmdIDEFCAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdIDEFCAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIDEFCAdd.Location = New System.Drawing.Point(176, 104)
		Me.cmdIDEFCAdd.Name = "cmdIDEFCAdd"
		Me.cmdIDEFCAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdIDEFCAdd.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdIDEFCAdd.TabIndex = 27
		Me.cmdIDEFCAdd.Text = ">"
		Me.cmdIDEFCAdd.UseVisualStyleBackColor = False
		'
		'cmdIDEFCDel
		'
		Me.cmdIDEFCDel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIDEFCDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdIDEFCDel.Enabled = False
		Me.cmdIDEFCDel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdIDEFCDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIDEFCDel.Location = New System.Drawing.Point(176, 136)
		Me.cmdIDEFCDel.Name = "cmdIDEFCDel"
		Me.cmdIDEFCDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdIDEFCDel.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.cmdIDEFCDel.TabIndex = 28
		Me.cmdIDEFCDel.Text = "<"
		Me.cmdIDEFCDel.UseVisualStyleBackColor = False
		'
		'lstIDEFControls
		'
		Me.lstIDEFControls.BackColor = System.Drawing.SystemColors.Window
		Me.lstIDEFControls.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstIDEFControls.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstIDEFControls.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstIDEFControls.ItemHeight = 14
		Me.lstIDEFControls.Location = New System.Drawing.Point(239, 104)
		Me.lstIDEFControls.Name = "lstIDEFControls"
		Me.lstIDEFControls.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstIDEFControls.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstIDEFControls.Size = New System.Drawing.Size(153, 46)
		Me.lstIDEFControls.Sorted = True
		Me.lstIDEFControls.TabIndex = 30
		'
		'lblIDFEFO
		'
		Me.lblIDFEFO.BackColor = System.Drawing.SystemColors.Control
		Me.lblIDFEFO.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIDFEFO.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIDFEFO.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIDFEFO.Location = New System.Drawing.Point(240, 248)
		Me.lblIDFEFO.Name = "lblIDFEFO"
		Me.lblIDFEFO.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIDFEFO.Size = New System.Drawing.Size(137, 17)
		Me.lblIDFEFO.TabIndex = 37
		Me.lblIDFEFO.Text = "&Outputs:"
		'
		'lblIDEFM
		'
		Me.lblIDEFM.BackColor = System.Drawing.SystemColors.Control
		Me.lblIDEFM.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIDEFM.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIDEFM.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIDEFM.Location = New System.Drawing.Point(240, 168)
		Me.lblIDEFM.Name = "lblIDEFM"
		Me.lblIDEFM.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIDEFM.Size = New System.Drawing.Size(137, 17)
		Me.lblIDEFM.TabIndex = 33
		Me.lblIDEFM.Text = "&Mechanisms:"
		'
		'lblIDEFC
		'
		Me.lblIDEFC.BackColor = System.Drawing.SystemColors.Control
		Me.lblIDEFC.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIDEFC.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIDEFC.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIDEFC.Location = New System.Drawing.Point(240, 88)
		Me.lblIDEFC.Name = "lblIDEFC"
		Me.lblIDEFC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIDEFC.Size = New System.Drawing.Size(137, 17)
		Me.lblIDEFC.TabIndex = 29
		Me.lblIDEFC.Text = "&Controls:"
		'
		'lblIDEFAD
		'
		Me.lblIDEFAD.BackColor = System.Drawing.SystemColors.Control
		Me.lblIDEFAD.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIDEFAD.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIDEFAD.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIDEFAD.Location = New System.Drawing.Point(8, 8)
		Me.lblIDEFAD.Name = "lblIDEFAD"
		Me.lblIDEFAD.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIDEFAD.Size = New System.Drawing.Size(137, 17)
		Me.lblIDEFAD.TabIndex = c_lngActTop
		Me.lblIDEFAD.Text = "&Available Deliverables:"
		'
		'lblIDEFI
		'
		Me.lblIDEFI.BackColor = System.Drawing.SystemColors.Control
		Me.lblIDEFI.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIDEFI.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIDEFI.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIDEFI.Location = New System.Drawing.Point(240, 8)
		Me.lblIDEFI.Name = "lblIDEFI"
		Me.lblIDEFI.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIDEFI.Size = New System.Drawing.Size(137, 17)
		Me.lblIDEFI.TabIndex = 25
		Me.lblIDEFI.Text = "&Inputs:"
		'
		'TabControl1
		'
		Me.TabControl1.Controls.Add(Me.tabGeneral)
		Me.TabControl1.Controls.Add(Me.tabIDEF0)
		Me.TabControl1.Controls.Add(Me.tabConnectionPoints)
		Me.TabControl1.Controls.Add(Me.tabNavigation)
		Me.TabControl1.Controls.Add(Me.tabProperties)
		Me.TabControl1.Controls.Add(Me.tabNodeProperties)
		Me.TabControl1.Controls.Add(Me.tabRoleClarity)
		Me.TabControl1.Location = New System.Drawing.Point(8, 8)
		Me.TabControl1.Multiline = True
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(416, 379)
		Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
		Me.TabControl1.TabIndex = 82
		'
		'tabGeneral
		'
		Me.tabGeneral.Controls.Add(Me.lblName)
		Me.tabGeneral.Controls.Add(Me.txtID)
		Me.tabGeneral.Controls.Add(Me.txtLevel)
		Me.tabGeneral.Controls.Add(Me.listOutputs)
		Me.tabGeneral.Controls.Add(Me.cmdOutDel)
		Me.tabGeneral.Controls.Add(Me.cmdOutAdd)
		Me.tabGeneral.Controls.Add(Me.cmdInDel)
		Me.tabGeneral.Controls.Add(Me.cmdInAdd)
		Me.tabGeneral.Controls.Add(Me.listInputs)
		Me.tabGeneral.Controls.Add(Me.listOtherDeliverables)
		Me.tabGeneral.Controls.Add(Me.txtName)
		Me.tabGeneral.Controls.Add(Me.txtDescription)
		Me.tabGeneral.Controls.Add(Me.lblID)
		Me.tabGeneral.Controls.Add(Me.lblLevel)
		Me.tabGeneral.Controls.Add(Me.lblO)
		Me.tabGeneral.Controls.Add(Me.lblI)
		Me.tabGeneral.Controls.Add(Me.lblAD)
		Me.tabGeneral.Controls.Add(Me.lblDescription)
		Me.tabGeneral.ForeColor = System.Drawing.SystemColors.ControlText
		Me.tabGeneral.Location = New System.Drawing.Point(4, 42)
		Me.tabGeneral.Name = "tabGeneral"
		Me.tabGeneral.Size = New System.Drawing.Size(408, 333)
		Me.tabGeneral.TabIndex = 0
		Me.tabGeneral.Text = "General"
		'
		'lblName
		'
		Me.lblName.AutoSize = True
		Me.lblName.BackColor = System.Drawing.SystemColors.Control
		Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblName.Location = New System.Drawing.Point(8, 10)
		Me.lblName.Name = "lblName"
		Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblName.Size = New System.Drawing.Size(37, 14)
		Me.lblName.TabIndex = 3
		Me.lblName.Text = "&Name:"
		'
		'tabIDEF0
		'
		Me.tabIDEF0.Controls.Add(Me.lstIDEFMechanisms)
		Me.tabIDEF0.Controls.Add(Me.cmdIDEFMAdd)
		Me.tabIDEF0.Controls.Add(Me.cmdIDEFMDel)
		Me.tabIDEF0.Controls.Add(Me.cmdIDEFOAdd)
		Me.tabIDEF0.Controls.Add(Me.cmdIDEFODel)
		Me.tabIDEF0.Controls.Add(Me.lstIDEFOutputs)
		Me.tabIDEF0.Controls.Add(Me.lstIDEFOtherDeliverables)
		Me.tabIDEF0.Controls.Add(Me.lstIDEFInputs)
		Me.tabIDEF0.Controls.Add(Me.cmdIDEFIAdd)
		Me.tabIDEF0.Controls.Add(Me.cmdIDEFIDel)
		Me.tabIDEF0.Controls.Add(Me.cmdIDEFCAdd)
		Me.tabIDEF0.Controls.Add(Me.cmdIDEFCDel)
		Me.tabIDEF0.Controls.Add(Me.lstIDEFControls)
		Me.tabIDEF0.Controls.Add(Me.lblIDFEFO)
		Me.tabIDEF0.Controls.Add(Me.lblIDEFM)
		Me.tabIDEF0.Controls.Add(Me.lblIDEFC)
		Me.tabIDEF0.Controls.Add(Me.lblIDEFAD)
		Me.tabIDEF0.Controls.Add(Me.lblIDEFI)
		Me.tabIDEF0.Location = New System.Drawing.Point(4, 23)
		Me.tabIDEF0.Name = "tabIDEF0"
		Me.tabIDEF0.Size = New System.Drawing.Size(408, 352)
		Me.tabIDEF0.TabIndex = 1
		Me.tabIDEF0.Text = "IDEF0"
		'
		'tabConnectionPoints
		'
		Me.tabConnectionPoints.Controls.Add(Me.picActivities)
		Me.tabConnectionPoints.Controls.Add(Me.lbl12)
		Me.tabConnectionPoints.Controls.Add(Me.lbl102)
		Me.tabConnectionPoints.Controls.Add(Me.lbl104)
		Me.tabConnectionPoints.Controls.Add(Me.lbl14)
		Me.tabConnectionPoints.Controls.Add(Me.lbl103)
		Me.tabConnectionPoints.Controls.Add(Me.lbl101)
		Me.tabConnectionPoints.Controls.Add(Me.lbl13)
		Me.tabConnectionPoints.Controls.Add(Me.lbl11)
		Me.tabConnectionPoints.Controls.Add(Me.sldLeft)
		Me.tabConnectionPoints.Controls.Add(Me.sldRight)
		Me.tabConnectionPoints.Controls.Add(Me.sldBottom)
		Me.tabConnectionPoints.Controls.Add(Me.sldTop)
		Me.tabConnectionPoints.Location = New System.Drawing.Point(4, 23)
		Me.tabConnectionPoints.Name = "tabConnectionPoints"
		Me.tabConnectionPoints.Size = New System.Drawing.Size(408, 352)
		Me.tabConnectionPoints.TabIndex = 2
		Me.tabConnectionPoints.Text = "Connection Points"
		'
		'tabNavigation
		'
		Me.tabNavigation.Controls.Add(Me.chkRelative)
		Me.tabNavigation.Controls.Add(Me.fraAdvanced)
		Me.tabNavigation.Controls.Add(Me.optAdvanced)
		Me.tabNavigation.Controls.Add(Me.optDefault)
		Me.tabNavigation.Location = New System.Drawing.Point(4, 23)
		Me.tabNavigation.Name = "tabNavigation"
		Me.tabNavigation.Size = New System.Drawing.Size(408, 352)
		Me.tabNavigation.TabIndex = 3
		Me.tabNavigation.Text = "Navigation"
		'
		'tabProperties
		'
		Me.tabProperties.Controls.Add(Me.vgridProperties)
		Me.tabProperties.Controls.Add(Me.cmdHide)
		Me.tabProperties.Controls.Add(Me.cmdAdd)
		Me.tabProperties.Controls.Add(Me.txtUserProperty)
		Me.tabProperties.Controls.Add(Me.lblUserProperty)
		Me.tabProperties.Location = New System.Drawing.Point(4, 23)
		Me.tabProperties.Name = "tabProperties"
		Me.tabProperties.Size = New System.Drawing.Size(408, 352)
		Me.tabProperties.TabIndex = 4
		Me.tabProperties.Text = "Properties"
		'
		'vgridProperties
		'
		Me.vgridProperties.Appearance.Category.BackColor = System.Drawing.Color.Transparent
		Me.vgridProperties.Appearance.Category.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
		Me.vgridProperties.Appearance.Category.Options.UseBackColor = True
		Me.vgridProperties.Appearance.Category.Options.UseFont = True
		Me.vgridProperties.Appearance.CategoryExpandButton.BackColor = System.Drawing.Color.Transparent
		Me.vgridProperties.Appearance.CategoryExpandButton.Options.UseBackColor = True
		Me.vgridProperties.Appearance.Empty.BackColor = System.Drawing.Color.Transparent
		Me.vgridProperties.Appearance.Empty.BackColor2 = System.Drawing.Color.Transparent
		Me.vgridProperties.Appearance.Empty.Options.UseBackColor = True
		Me.vgridProperties.Appearance.FocusedRecord.BackColor = System.Drawing.Color.Transparent
		Me.vgridProperties.Appearance.FocusedRecord.BackColor2 = System.Drawing.Color.Transparent
		Me.vgridProperties.Appearance.FocusedRecord.Options.UseBackColor = True
		Me.vgridProperties.Appearance.RecordValue.BackColor = System.Drawing.Color.Transparent
		Me.vgridProperties.Appearance.RecordValue.ForeColor = System.Drawing.Color.Navy
		Me.vgridProperties.Appearance.RecordValue.Options.UseBackColor = True
		Me.vgridProperties.Appearance.RecordValue.Options.UseForeColor = True
		Me.vgridProperties.Appearance.RowHeaderPanel.BackColor = System.Drawing.Color.Transparent
		Me.vgridProperties.Appearance.RowHeaderPanel.Options.UseBackColor = True
		Me.vgridProperties.BackgroundImage = CType(resources.GetObject("vgridProperties.BackgroundImage"), System.Drawing.Image)
		Me.vgridProperties.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
		Me.vgridProperties.Location = New System.Drawing.Point(8, 8)
		Me.vgridProperties.Name = "vgridProperties"
		Me.vgridProperties.OptionsBehavior.ResizeRowHeaders = False
		Me.vgridProperties.OptionsBehavior.ResizeRowValues = False
		Me.vgridProperties.Size = New System.Drawing.Size(392, 288)
		Me.vgridProperties.TabIndex = 74
		'
		'tabNodeProperties
		'
		Me.tabNodeProperties.Controls.Add(Me.vgridNodeProperties)
		Me.tabNodeProperties.Controls.Add(Me.txtNodeUserProperty)
		Me.tabNodeProperties.Controls.Add(Me.cmdNodeAdd)
		Me.tabNodeProperties.Controls.Add(Me.cmdNodeHide)
		Me.tabNodeProperties.Controls.Add(Me.lblNodeUserProperty)
		Me.tabNodeProperties.Location = New System.Drawing.Point(4, 23)
		Me.tabNodeProperties.Name = "tabNodeProperties"
		Me.tabNodeProperties.Size = New System.Drawing.Size(408, 352)
		Me.tabNodeProperties.TabIndex = 5
		Me.tabNodeProperties.Text = "Node Properties"
		'
		'vgridNodeProperties
		'
		Me.vgridNodeProperties.Appearance.Category.BackColor = System.Drawing.Color.Transparent
		Me.vgridNodeProperties.Appearance.Category.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
		Me.vgridNodeProperties.Appearance.Category.Options.UseBackColor = True
		Me.vgridNodeProperties.Appearance.Category.Options.UseFont = True
		Me.vgridNodeProperties.Appearance.CategoryExpandButton.BackColor = System.Drawing.Color.Transparent
		Me.vgridNodeProperties.Appearance.CategoryExpandButton.Options.UseBackColor = True
		Me.vgridNodeProperties.Appearance.Empty.BackColor = System.Drawing.Color.Transparent
		Me.vgridNodeProperties.Appearance.Empty.BackColor2 = System.Drawing.Color.Transparent
		Me.vgridNodeProperties.Appearance.Empty.Options.UseBackColor = True
		Me.vgridNodeProperties.Appearance.FocusedRecord.BackColor = System.Drawing.Color.Transparent
		Me.vgridNodeProperties.Appearance.FocusedRecord.BackColor2 = System.Drawing.Color.Transparent
		Me.vgridNodeProperties.Appearance.FocusedRecord.Options.UseBackColor = True
		Me.vgridNodeProperties.Appearance.RecordValue.BackColor = System.Drawing.Color.Transparent
		Me.vgridNodeProperties.Appearance.RecordValue.ForeColor = System.Drawing.Color.Navy
		Me.vgridNodeProperties.Appearance.RecordValue.Options.UseBackColor = True
		Me.vgridNodeProperties.Appearance.RecordValue.Options.UseForeColor = True
		Me.vgridNodeProperties.Appearance.RowHeaderPanel.BackColor = System.Drawing.Color.Transparent
		Me.vgridNodeProperties.Appearance.RowHeaderPanel.Options.UseBackColor = True
		Me.vgridNodeProperties.BackgroundImage = CType(resources.GetObject("vgridNodeProperties.BackgroundImage"), System.Drawing.Image)
		Me.vgridNodeProperties.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
		Me.vgridNodeProperties.Location = New System.Drawing.Point(8, 8)
		Me.vgridNodeProperties.Name = "vgridNodeProperties"
		Me.vgridNodeProperties.OptionsBehavior.ResizeRowHeaders = False
		Me.vgridNodeProperties.OptionsBehavior.ResizeRowValues = False
		Me.vgridNodeProperties.Size = New System.Drawing.Size(392, 288)
		Me.vgridNodeProperties.TabIndex = 87
		'
		'tabRoleClarity
		'
		Me.tabRoleClarity.Controls.Add(Me.lstConsulted)
		Me.tabRoleClarity.Controls.Add(Me.CmdCAdd)
		Me.tabRoleClarity.Controls.Add(Me.CmdCDel)
		Me.tabRoleClarity.Controls.Add(Me.CmdIAdd)
		Me.tabRoleClarity.Controls.Add(Me.CmdIDel)
		Me.tabRoleClarity.Controls.Add(Me.lstInformed)
		Me.tabRoleClarity.Controls.Add(Me.lstAvailableRoles)
		Me.tabRoleClarity.Controls.Add(Me.lstResponsibility)
		Me.tabRoleClarity.Controls.Add(Me.CmdRAdd)
		Me.tabRoleClarity.Controls.Add(Me.CmdRDel)
		Me.tabRoleClarity.Controls.Add(Me.CmdAAdd)
		Me.tabRoleClarity.Controls.Add(Me.CmdADel)
		Me.tabRoleClarity.Controls.Add(Me.lstAccountability)
		Me.tabRoleClarity.Controls.Add(Me.lblInformed)
		Me.tabRoleClarity.Controls.Add(Me.lblConsulted)
		Me.tabRoleClarity.Controls.Add(Me.lblAccountability)
		Me.tabRoleClarity.Controls.Add(Me.lblAvailableRoles)
		Me.tabRoleClarity.Controls.Add(Me.lblResponsibility)
		Me.tabRoleClarity.Location = New System.Drawing.Point(4, 42)
		Me.tabRoleClarity.Name = "tabRoleClarity"
		Me.tabRoleClarity.Size = New System.Drawing.Size(408, 333)
		Me.tabRoleClarity.TabIndex = 6
		Me.tabRoleClarity.Text = "Role Clarity"
		'
		'lstConsulted
		'
		Me.lstConsulted.BackColor = System.Drawing.SystemColors.Window
		Me.lstConsulted.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstConsulted.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstConsulted.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstConsulted.ItemHeight = 14
		Me.lstConsulted.Location = New System.Drawing.Point(244, 186)
		Me.lstConsulted.Name = "lstConsulted"
		Me.lstConsulted.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstConsulted.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstConsulted.Size = New System.Drawing.Size(153, 46)
		Me.lstConsulted.Sorted = True
		Me.lstConsulted.TabIndex = 52
		'
		'CmdCAdd
		'
		Me.CmdCAdd.BackColor = System.Drawing.SystemColors.Control
		Me.CmdCAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdCAdd.Enabled = False
		Me.CmdCAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdCAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdCAdd.Location = New System.Drawing.Point(180, 186)
		Me.CmdCAdd.Name = "CmdCAdd"
		Me.CmdCAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdCAdd.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.CmdCAdd.TabIndex = c_lngActLeft
		Me.CmdCAdd.Text = ">"
		Me.CmdCAdd.UseVisualStyleBackColor = False
		'
		'CmdCDel
		'
		Me.CmdCDel.BackColor = System.Drawing.SystemColors.Control
		Me.CmdCDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdCDel.Enabled = False
		Me.CmdCDel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdCDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdCDel.Location = New System.Drawing.Point(180, 218)
		Me.CmdCDel.Name = "CmdCDel"
		Me.CmdCDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdCDel.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.CmdCDel.TabIndex = 50
		Me.CmdCDel.Text = "<"
		Me.CmdCDel.UseVisualStyleBackColor = False
		'
		'CmdIAdd
		'
		Me.CmdIAdd.BackColor = System.Drawing.SystemColors.Control
		Me.CmdIAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdIAdd.Enabled = False
		Me.CmdIAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdIAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdIAdd.Location = New System.Drawing.Point(180, 266)
		Me.CmdIAdd.Name = "CmdIAdd"
		Me.CmdIAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdIAdd.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.CmdIAdd.TabIndex = 53
		Me.CmdIAdd.Text = ">"
		Me.CmdIAdd.UseVisualStyleBackColor = False
		'
		'CmdIDel
		'
		Me.CmdIDel.BackColor = System.Drawing.SystemColors.Control
		Me.CmdIDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdIDel.Enabled = False
		Me.CmdIDel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdIDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdIDel.Location = New System.Drawing.Point(180, 298)
		Me.CmdIDel.Name = "CmdIDel"
		Me.CmdIDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdIDel.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.CmdIDel.TabIndex = 54
		Me.CmdIDel.Text = "<"
		Me.CmdIDel.UseVisualStyleBackColor = False
		'
		'lstInformed
		'
		Me.lstInformed.BackColor = System.Drawing.SystemColors.Window
		Me.lstInformed.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstInformed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstInformed.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstInformed.ItemHeight = 14
		Me.lstInformed.Location = New System.Drawing.Point(243, 266)
		Me.lstInformed.Name = "lstInformed"
		Me.lstInformed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstInformed.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstInformed.Size = New System.Drawing.Size(153, 46)
		Me.lstInformed.Sorted = True
		Me.lstInformed.TabIndex = 56
		'
		'lstAvailableRoles
		'
		Me.lstAvailableRoles.BackColor = System.Drawing.SystemColors.Window
		Me.lstAvailableRoles.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstAvailableRoles.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstAvailableRoles.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstAvailableRoles.ItemHeight = 14
		Me.lstAvailableRoles.Location = New System.Drawing.Point(12, 26)
		Me.lstAvailableRoles.Name = "lstAvailableRoles"
		Me.lstAvailableRoles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstAvailableRoles.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstAvailableRoles.Size = New System.Drawing.Size(153, 284)
		Me.lstAvailableRoles.Sorted = True
		Me.lstAvailableRoles.TabIndex = 40
		'
		'lstResponsibility
		'
		Me.lstResponsibility.BackColor = System.Drawing.SystemColors.Window
		Me.lstResponsibility.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstResponsibility.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstResponsibility.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstResponsibility.ItemHeight = 14
		Me.lstResponsibility.Location = New System.Drawing.Point(244, 26)
		Me.lstResponsibility.Name = "lstResponsibility"
		Me.lstResponsibility.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstResponsibility.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstResponsibility.Size = New System.Drawing.Size(153, 46)
		Me.lstResponsibility.Sorted = True
		Me.lstResponsibility.TabIndex = 44
		'
		'CmdRAdd
		'
		Me.CmdRAdd.BackColor = System.Drawing.SystemColors.Control
		Me.CmdRAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdRAdd.Enabled = False
		Me.CmdRAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdRAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdRAdd.Location = New System.Drawing.Point(180, 26)
		Me.CmdRAdd.Name = "CmdRAdd"
		Me.CmdRAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdRAdd.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.CmdRAdd.TabIndex = 41
		Me.CmdRAdd.Text = ">"
		Me.CmdRAdd.UseVisualStyleBackColor = False
		'
		'CmdRDel
		'
		Me.CmdRDel.BackColor = System.Drawing.SystemColors.Control
		Me.CmdRDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdRDel.Enabled = False
		Me.CmdRDel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdRDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdRDel.Location = New System.Drawing.Point(180, 58)
		Me.CmdRDel.Name = "CmdRDel"
		Me.CmdRDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdRDel.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.CmdRDel.TabIndex = 42
		Me.CmdRDel.Text = "<"
		Me.CmdRDel.UseVisualStyleBackColor = False
		'
		'CmdAAdd
		'
		Me.CmdAAdd.BackColor = System.Drawing.SystemColors.Control
		Me.CmdAAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdAAdd.Enabled = False
		Me.CmdAAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdAAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdAAdd.Location = New System.Drawing.Point(180, 106)
		Me.CmdAAdd.Name = "CmdAAdd"
		Me.CmdAAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdAAdd.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.CmdAAdd.TabIndex = 45
		Me.CmdAAdd.Text = ">"
		Me.CmdAAdd.UseVisualStyleBackColor = False
		'
		'CmdADel
		'
		Me.CmdADel.BackColor = System.Drawing.SystemColors.Control
		Me.CmdADel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdADel.Enabled = False
		Me.CmdADel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdADel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdADel.Location = New System.Drawing.Point(180, 138)
		Me.CmdADel.Name = "CmdADel"
		Me.CmdADel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdADel.Size = New System.Drawing.Size(c_lngActLeft, 25)
		Me.CmdADel.TabIndex = 46
		Me.CmdADel.Text = "<"
		Me.CmdADel.UseVisualStyleBackColor = False
		'
		'lstAccountability
		'
		Me.lstAccountability.BackColor = System.Drawing.SystemColors.Window
		Me.lstAccountability.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstAccountability.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstAccountability.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstAccountability.ItemHeight = 14
		Me.lstAccountability.Location = New System.Drawing.Point(243, 106)
		Me.lstAccountability.Name = "lstAccountability"
		Me.lstAccountability.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstAccountability.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstAccountability.Size = New System.Drawing.Size(153, 46)
		Me.lstAccountability.Sorted = True
		Me.lstAccountability.TabIndex = 48
		'
		'lblInformed
		'
		Me.lblInformed.BackColor = System.Drawing.SystemColors.Control
		Me.lblInformed.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInformed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblInformed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInformed.Location = New System.Drawing.Point(244, 250)
		Me.lblInformed.Name = "lblInformed"
		Me.lblInformed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInformed.Size = New System.Drawing.Size(137, 17)
		Me.lblInformed.TabIndex = 55
		Me.lblInformed.Text = "&Informed:"
		'
		'lblConsulted
		'
		Me.lblConsulted.BackColor = System.Drawing.SystemColors.Control
		Me.lblConsulted.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblConsulted.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblConsulted.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblConsulted.Location = New System.Drawing.Point(244, 170)
		Me.lblConsulted.Name = "lblConsulted"
		Me.lblConsulted.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblConsulted.Size = New System.Drawing.Size(137, 17)
		Me.lblConsulted.TabIndex = 51
		Me.lblConsulted.Text = "&Consulted:"
		'
		'lblAccountability
		'
		Me.lblAccountability.BackColor = System.Drawing.SystemColors.Control
		Me.lblAccountability.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAccountability.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAccountability.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAccountability.Location = New System.Drawing.Point(244, 90)
		Me.lblAccountability.Name = "lblAccountability"
		Me.lblAccountability.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAccountability.Size = New System.Drawing.Size(137, 17)
		Me.lblAccountability.TabIndex = 47
		Me.lblAccountability.Text = "&Accountability:"
		'
		'lblAvailableRoles
		'
		Me.lblAvailableRoles.BackColor = System.Drawing.SystemColors.Control
		Me.lblAvailableRoles.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAvailableRoles.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAvailableRoles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAvailableRoles.Location = New System.Drawing.Point(12, 10)
		Me.lblAvailableRoles.Name = "lblAvailableRoles"
		Me.lblAvailableRoles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAvailableRoles.Size = New System.Drawing.Size(137, 17)
		Me.lblAvailableRoles.TabIndex = 39
		Me.lblAvailableRoles.Text = "A&vailable Roles:"
		'
		'lblResponsibility
		'
		Me.lblResponsibility.BackColor = System.Drawing.SystemColors.Control
		Me.lblResponsibility.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblResponsibility.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblResponsibility.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblResponsibility.Location = New System.Drawing.Point(244, 10)
		Me.lblResponsibility.Name = "lblResponsibility"
		Me.lblResponsibility.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblResponsibility.Size = New System.Drawing.Size(137, 17)
		Me.lblResponsibility.TabIndex = 43
		Me.lblResponsibility.Text = "&Responsibility:"
		'
		'frmActivityProperties
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(434, 431)
		Me.Controls.Add(Me.TabControl1)
		Me.Controls.Add(Me.pbarActivity)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdTips)
		Me.Controls.Add(Me.fraPrompt)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdHelp)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = c_mstrModuleName
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Properties"
		Me.fraAdvanced.ResumeLayout(False)
		Me.fraAdvanced.PerformLayout()
		Me.picActivities.ResumeLayout(False)
		CType(Me._imgConx_39, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_38, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_37, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_36, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_35, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_34, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_33, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_32, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_31, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_30, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_29, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_28, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_27, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_26, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_25, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_24, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_23, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_22, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_21, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_20, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_19, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_18, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_17, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_16, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_15, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_14, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_13, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_12, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_11, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_10, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_9, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_8, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_7, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_6, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._imgConx_0, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.sldLeft, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.sldRight, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.sldTop, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.sldBottom, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraPrompt.ResumeLayout(False)
		Me.TabControl1.ResumeLayout(False)
		Me.tabGeneral.ResumeLayout(False)
		Me.tabGeneral.PerformLayout()
		Me.tabIDEF0.ResumeLayout(False)
		Me.tabConnectionPoints.ResumeLayout(False)
		Me.tabConnectionPoints.PerformLayout()
		Me.tabNavigation.ResumeLayout(False)
		Me.tabProperties.ResumeLayout(False)
		Me.tabProperties.PerformLayout()
		CType(Me.vgridProperties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tabNodeProperties.ResumeLayout(False)
		Me.tabNodeProperties.PerformLayout()
		CType(Me.vgridNodeProperties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tabRoleClarity.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
