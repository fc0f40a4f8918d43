Partial Friend Class frmDeliverableProperties
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeliverableProperties))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.txtUserProperty = New System.Windows.Forms.TextBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdHide = New System.Windows.Forms.Button()
        Me.lblUserProperty = New System.Windows.Forms.Label()
        Me.chkRelative = New System.Windows.Forms.CheckBox()
        Me.optDDDefault = New System.Windows.Forms.RadioButton()
        Me.optDDAdvanced = New System.Windows.Forms.RadioButton()
        Me.fraAdvanced = New System.Windows.Forms.GroupBox()
        Me.chkNewWindow = New System.Windows.Forms.CheckBox()
        Me.cmdSubAddress = New System.Windows.Forms.Button()
        Me.txtSubaddress = New System.Windows.Forms.TextBox()
        Me.cmdAddress = New System.Windows.Forms.Button()
        Me.cmdExternal = New System.Windows.Forms.Button()
        Me.optDDDocument = New System.Windows.Forms.RadioButton()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.optDDExternal = New System.Windows.Forms.RadioButton()
        Me.txtExternal = New System.Windows.Forms.TextBox()
        Me.lblSubAddress = New System.Windows.Forms.Label()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.cdNavigation = New System.Windows.Forms.OpenFileDialog()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtFormat = New System.Windows.Forms.TextBox()
        Me.chkFormat = New System.Windows.Forms.CheckBox()
        Me.cboParent = New System.Windows.Forms.ComboBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.listOtherActivities = New System.Windows.Forms.ListBox()
        Me.listSuppliers = New System.Windows.Forms.ListBox()
        Me.cmdInAdd = New System.Windows.Forms.Button()
        Me.cmdInDel = New System.Windows.Forms.Button()
        Me.cmdOutAdd = New System.Windows.Forms.Button()
        Me.cmdOutDel = New System.Windows.Forms.Button()
        Me.listCustomers = New System.Windows.Forms.ListBox()
        Me.fraSource = New System.Windows.Forms.GroupBox()
        Me.optExternal = New System.Windows.Forms.RadioButton()
        Me.optInternal = New System.Windows.Forms.RadioButton()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblFormat = New System.Windows.Forms.Label()
        Me.lblParent = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblAA = New System.Windows.Forms.Label()
        Me.lblI = New System.Windows.Forms.Label()
        Me.lblO = New System.Windows.Forms.Label()
        Me.pbarDeliverable = New System.Windows.Forms.ProgressBar()
        Me.cmdTips = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.fraPrompt = New System.Windows.Forms.GroupBox()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.mnuAdd = New System.Windows.Forms.MenuItem()
        Me.mnuDelete = New System.Windows.Forms.MenuItem()
        Me.mnuPropertiesContext = New System.Windows.Forms.ContextMenu()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabGeneral = New System.Windows.Forms.TabPage()
        Me.tabConnectionPoints = New System.Windows.Forms.TabPage()
        Me.picDeliverable = New System.Windows.Forms.Panel()
        Me._imgConx_39 = New System.Windows.Forms.PictureBox()
        Me._imgConx_38 = New System.Windows.Forms.PictureBox()
        Me._imgConx_37 = New System.Windows.Forms.PictureBox()
        Me._imgConx_36 = New System.Windows.Forms.PictureBox()
        Me._imgConx_35 = New System.Windows.Forms.PictureBox()
        Me._imgConx_34 = New System.Windows.Forms.PictureBox()
        Me._imgConx_33 = New System.Windows.Forms.PictureBox()
        Me._imgConx_32 = New System.Windows.Forms.PictureBox()
        Me._imgConx_31 = New System.Windows.Forms.PictureBox()
        Me._imgConx_30 = New System.Windows.Forms.PictureBox()
        Me._imgConx_29 = New System.Windows.Forms.PictureBox()
        Me._imgConx_28 = New System.Windows.Forms.PictureBox()
        Me._imgConx_27 = New System.Windows.Forms.PictureBox()
        Me._imgConx_26 = New System.Windows.Forms.PictureBox()
        Me._imgConx_25 = New System.Windows.Forms.PictureBox()
        Me._imgConx_24 = New System.Windows.Forms.PictureBox()
        Me._imgConx_23 = New System.Windows.Forms.PictureBox()
        Me._imgConx_22 = New System.Windows.Forms.PictureBox()
        Me._imgConx_21 = New System.Windows.Forms.PictureBox()
        Me._imgConx_20 = New System.Windows.Forms.PictureBox()
        Me._imgConx_19 = New System.Windows.Forms.PictureBox()
        Me._imgConx_18 = New System.Windows.Forms.PictureBox()
        Me._imgConx_17 = New System.Windows.Forms.PictureBox()
        Me._imgConx_16 = New System.Windows.Forms.PictureBox()
        Me._imgConx_15 = New System.Windows.Forms.PictureBox()
        Me._imgConx_14 = New System.Windows.Forms.PictureBox()
        Me._imgConx_13 = New System.Windows.Forms.PictureBox()
        Me._imgConx_12 = New System.Windows.Forms.PictureBox()
        Me._imgConx_11 = New System.Windows.Forms.PictureBox()
        Me._imgConx_10 = New System.Windows.Forms.PictureBox()
        Me._imgConx_9 = New System.Windows.Forms.PictureBox()
        Me._imgConx_8 = New System.Windows.Forms.PictureBox()
        Me._imgConx_7 = New System.Windows.Forms.PictureBox()
        Me._imgConx_6 = New System.Windows.Forms.PictureBox()
        Me._imgConx_5 = New System.Windows.Forms.PictureBox()
        Me._imgConx_4 = New System.Windows.Forms.PictureBox()
        Me._imgConx_3 = New System.Windows.Forms.PictureBox()
        Me._imgConx_2 = New System.Windows.Forms.PictureBox()
        Me._imgConx_1 = New System.Windows.Forms.PictureBox()
        Me._imgConx_0 = New System.Windows.Forms.PictureBox()
        Me.lbl12 = New System.Windows.Forms.Label()
        Me.lbl102 = New System.Windows.Forms.Label()
        Me.lbl104 = New System.Windows.Forms.Label()
        Me.lbl14 = New System.Windows.Forms.Label()
        Me.lbl103 = New System.Windows.Forms.Label()
        Me.lbl101 = New System.Windows.Forms.Label()
        Me.lbl13 = New System.Windows.Forms.Label()
        Me.lbl11 = New System.Windows.Forms.Label()
        Me.sldLeft = New System.Windows.Forms.TrackBar()
        Me.sldRight = New System.Windows.Forms.TrackBar()
        Me.sldBottom = New System.Windows.Forms.TrackBar()
        Me.sldTop = New System.Windows.Forms.TrackBar()
        Me.tabNavigation = New System.Windows.Forms.TabPage()
        Me.tabProperties = New System.Windows.Forms.TabPage()
        Me.vgridProperties = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.fraAdvanced.SuspendLayout()
        Me.fraSource.SuspendLayout()
        Me.fraPrompt.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.tabConnectionPoints.SuspendLayout()
        Me.picDeliverable.SuspendLayout()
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
        CType(Me.sldBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sldTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabNavigation.SuspendLayout()
        Me.tabProperties.SuspendLayout()
        CType(Me.vgridProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtUserProperty
        '
        Me.txtUserProperty.AcceptsReturn = True
        Me.txtUserProperty.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserProperty.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUserProperty.Enabled = False
        Me.txtUserProperty.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserProperty.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUserProperty.Location = New System.Drawing.Point(144, 304)
        Me.txtUserProperty.MaxLength = 0
        Me.txtUserProperty.Name = "txtUserProperty"
        Me.txtUserProperty.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUserProperty.Size = New System.Drawing.Size(153, 20)
        Me.txtUserProperty.TabIndex = 42
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(304, 304)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(41, 21)
        Me.cmdAdd.TabIndex = 43
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdHide
        '
        Me.cmdHide.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHide.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHide.Enabled = False
        Me.cmdHide.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHide.Location = New System.Drawing.Point(352, 304)
        Me.cmdHide.Name = "cmdHide"
        Me.cmdHide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHide.Size = New System.Drawing.Size(41, 21)
        Me.cmdHide.TabIndex = 44
        Me.cmdHide.Text = "Hide"
        Me.cmdHide.UseVisualStyleBackColor = False
        '
        'lblUserProperty
        '
        Me.lblUserProperty.AutoSize = True
        Me.lblUserProperty.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserProperty.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserProperty.Enabled = False
        Me.lblUserProperty.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserProperty.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserProperty.Location = New System.Drawing.Point(16, 306)
        Me.lblUserProperty.Name = "lblUserProperty"
        Me.lblUserProperty.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserProperty.Size = New System.Drawing.Size(133, 14)
        Me.lblUserProperty.TabIndex = 41
        Me.lblUserProperty.Text = "New User Property Name:"
        '
        'chkRelative
        '
        Me.chkRelative.BackColor = System.Drawing.SystemColors.Control
        Me.chkRelative.Checked = True
        Me.chkRelative.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRelative.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRelative.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRelative.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRelative.Location = New System.Drawing.Point(16, 312)
        Me.chkRelative.Name = "chkRelative"
        Me.chkRelative.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRelative.Size = New System.Drawing.Size(c_lngDelHeight, 17)
        Me.chkRelative.TabIndex = 38
        Me.chkRelative.Text = "Use relative path"
        Me.chkRelative.UseVisualStyleBackColor = False
        '
        'optDDDefault
        '
        Me.optDDDefault.BackColor = System.Drawing.SystemColors.Control
        Me.optDDDefault.Checked = True
        Me.optDDDefault.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDDDefault.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDDDefault.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDDDefault.Location = New System.Drawing.Point(16, 16)
        Me.optDDDefault.Name = "optDDDefault"
        Me.optDDDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDDDefault.Size = New System.Drawing.Size(120, 17)
        Me.optDDDefault.TabIndex = 25
        Me.optDDDefault.TabStop = True
        Me.optDDDefault.Text = "Drill-down"
        Me.optDDDefault.UseVisualStyleBackColor = False
        '
        'optDDAdvanced
        '
        Me.optDDAdvanced.BackColor = System.Drawing.SystemColors.Control
        Me.optDDAdvanced.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDDAdvanced.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDDAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDDAdvanced.Location = New System.Drawing.Point(16, 40)
        Me.optDDAdvanced.Name = "optDDAdvanced"
        Me.optDDAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDDAdvanced.Size = New System.Drawing.Size(113, 17)
        Me.optDDAdvanced.TabIndex = 26
        Me.optDDAdvanced.Text = c_mstrPromptLabel_Advanced
        Me.optDDAdvanced.UseVisualStyleBackColor = False
        '
        'fraAdvanced
        '
        Me.fraAdvanced.BackColor = System.Drawing.SystemColors.Control
        Me.fraAdvanced.Controls.Add(Me.chkNewWindow)
        Me.fraAdvanced.Controls.Add(Me.cmdSubAddress)
        Me.fraAdvanced.Controls.Add(Me.txtSubaddress)
        Me.fraAdvanced.Controls.Add(Me.cmdAddress)
        Me.fraAdvanced.Controls.Add(Me.cmdExternal)
        Me.fraAdvanced.Controls.Add(Me.optDDDocument)
        Me.fraAdvanced.Controls.Add(Me.txtAddress)
        Me.fraAdvanced.Controls.Add(Me.optDDExternal)
        Me.fraAdvanced.Controls.Add(Me.txtExternal)
        Me.fraAdvanced.Controls.Add(Me.lblSubAddress)
        Me.fraAdvanced.Controls.Add(Me.lblAddress)
        Me.fraAdvanced.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAdvanced.Location = New System.Drawing.Point(16, 72)
        Me.fraAdvanced.Name = "fraAdvanced"
        Me.fraAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAdvanced.Size = New System.Drawing.Size(377, 232)
        Me.fraAdvanced.TabIndex = 27
        Me.fraAdvanced.TabStop = False
        Me.fraAdvanced.Text = c_mstrPromptLabel_Advanced
        '
        'chkNewWindow
        '
        Me.chkNewWindow.Location = New System.Drawing.Point(16, 208)
        Me.chkNewWindow.Name = "chkNewWindow"
        Me.chkNewWindow.Size = New System.Drawing.Size(136, 16)
        Me.chkNewWindow.TabIndex = 68
        Me.chkNewWindow.Text = "Display in new window"
        '
        'cmdSubAddress
        '
        Me.cmdSubAddress.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSubAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSubAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSubAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSubAddress.Location = New System.Drawing.Point(320, 176)
        Me.cmdSubAddress.Name = "cmdSubAddress"
        Me.cmdSubAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSubAddress.Size = New System.Drawing.Size(33, 21)
        Me.cmdSubAddress.TabIndex = 37
        Me.cmdSubAddress.Text = "..."
        Me.cmdSubAddress.UseVisualStyleBackColor = False
        '
        'txtSubaddress
        '
        Me.txtSubaddress.AcceptsReturn = True
        Me.txtSubaddress.BackColor = System.Drawing.SystemColors.Window
        Me.txtSubaddress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSubaddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubaddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSubaddress.Location = New System.Drawing.Point(16, 176)
        Me.txtSubaddress.MaxLength = 0
        Me.txtSubaddress.Name = "txtSubaddress"
        Me.txtSubaddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSubaddress.Size = New System.Drawing.Size(297, 20)
        Me.txtSubaddress.TabIndex = 36
        '
        'cmdAddress
        '
        Me.cmdAddress.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddress.Location = New System.Drawing.Point(320, 128)
        Me.cmdAddress.Name = "cmdAddress"
        Me.cmdAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddress.Size = New System.Drawing.Size(33, 21)
        Me.cmdAddress.TabIndex = 34
        Me.cmdAddress.Text = "..."
        Me.cmdAddress.UseVisualStyleBackColor = False
        '
        'cmdExternal
        '
        Me.cmdExternal.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExternal.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExternal.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExternal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExternal.Location = New System.Drawing.Point(320, 48)
        Me.cmdExternal.Name = "cmdExternal"
        Me.cmdExternal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExternal.Size = New System.Drawing.Size(33, 21)
        Me.cmdExternal.TabIndex = 30
        Me.cmdExternal.Text = "..."
        Me.cmdExternal.UseVisualStyleBackColor = False
        '
        'optDDDocument
        '
        Me.optDDDocument.BackColor = System.Drawing.SystemColors.Control
        Me.optDDDocument.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDDDocument.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDDDocument.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDDDocument.Location = New System.Drawing.Point(16, 88)
        Me.optDDDocument.Name = "optDDDocument"
        Me.optDDDocument.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDDDocument.Size = New System.Drawing.Size(208, 17)
        Me.optDDDocument.TabIndex = 31
        Me.optDDDocument.TabStop = True
        Me.optDDDocument.Text = "Link to document or reusable process"
        Me.optDDDocument.UseVisualStyleBackColor = False
        '
        'txtAddress
        '
        Me.txtAddress.AcceptsReturn = True
        Me.txtAddress.BackColor = System.Drawing.SystemColors.Window
        Me.txtAddress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAddress.Location = New System.Drawing.Point(16, 128)
        Me.txtAddress.MaxLength = 0
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAddress.Size = New System.Drawing.Size(297, 20)
        Me.txtAddress.TabIndex = 33
        '
        'optDDExternal
        '
        Me.optDDExternal.BackColor = System.Drawing.SystemColors.Control
        Me.optDDExternal.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDDExternal.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDDExternal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDDExternal.Location = New System.Drawing.Point(16, 24)
        Me.optDDExternal.Name = "optDDExternal"
        Me.optDDExternal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDDExternal.Size = New System.Drawing.Size(300, 17)
        Me.optDDExternal.TabIndex = 28
        Me.optDDExternal.TabStop = True
        Me.optDDExternal.Text = "Drill-down to an external Process Navigator file (default)"
        Me.optDDExternal.UseVisualStyleBackColor = False
        '
        'txtExternal
        '
        Me.txtExternal.AcceptsReturn = True
        Me.txtExternal.BackColor = System.Drawing.SystemColors.Window
        Me.txtExternal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExternal.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExternal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtExternal.Location = New System.Drawing.Point(16, 48)
        Me.txtExternal.MaxLength = 0
        Me.txtExternal.Name = "txtExternal"
        Me.txtExternal.ReadOnly = True
        Me.txtExternal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtExternal.Size = New System.Drawing.Size(297, 20)
        Me.txtExternal.TabIndex = 29
        '
        'lblSubAddress
        '
        Me.lblSubAddress.AutoSize = True
        Me.lblSubAddress.BackColor = System.Drawing.SystemColors.Control
        Me.lblSubAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSubAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubAddress.Location = New System.Drawing.Point(16, 160)
        Me.lblSubAddress.Name = "lblSubAddress"
        Me.lblSubAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSubAddress.Size = New System.Drawing.Size(75, 14)
        Me.lblSubAddress.TabIndex = 35
        Me.lblSubAddress.Text = "Sub-Address:"
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.BackColor = System.Drawing.SystemColors.Control
        Me.lblAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAddress.Location = New System.Drawing.Point(16, 112)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAddress.Size = New System.Drawing.Size(52, 14)
        Me.lblAddress.TabIndex = c_lngDelTop
        Me.lblAddress.Text = "Address:"
        '
        'cdNavigation
        '
        '
        'txtDescription
        '
        Me.txtDescription.AcceptsReturn = True
        Me.txtDescription.BackColor = System.Drawing.SystemColors.Window
        Me.txtDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDescription.Location = New System.Drawing.Point(73, 72)
        Me.txtDescription.MaxLength = 252
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(319, 41)
        Me.txtDescription.TabIndex = 7
        '
        'txtFormat
        '
        Me.txtFormat.AcceptsReturn = True
        Me.txtFormat.BackColor = System.Drawing.SystemColors.Window
        Me.txtFormat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFormat.Location = New System.Drawing.Point(216, 144)
        Me.txtFormat.MaxLength = 0
        Me.txtFormat.Name = "txtFormat"
        Me.txtFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFormat.Size = New System.Drawing.Size(177, 20)
        Me.txtFormat.TabIndex = 13
        '
        'chkFormat
        '
        Me.chkFormat.BackColor = System.Drawing.SystemColors.Control
        Me.chkFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFormat.Location = New System.Drawing.Point(176, 120)
        Me.chkFormat.Name = "chkFormat"
        Me.chkFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFormat.Size = New System.Drawing.Size(89, 17)
        Me.chkFormat.TabIndex = 11
        Me.chkFormat.Text = "S&how Label"
        Me.chkFormat.UseVisualStyleBackColor = False
        '
        'cboParent
        '
        Me.cboParent.BackColor = System.Drawing.SystemColors.Window
        Me.cboParent.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboParent.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboParent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboParent.Location = New System.Drawing.Point(73, 40)
        Me.cboParent.Name = "cboParent"
        Me.cboParent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboParent.Size = New System.Drawing.Size(319, 22)
        Me.cboParent.TabIndex = 5
        '
        'txtName
        '
        Me.txtName.AcceptsReturn = True
        Me.txtName.BackColor = System.Drawing.SystemColors.Window
        Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtName.Location = New System.Drawing.Point(73, 8)
        Me.txtName.MaxLength = 32766
        Me.txtName.Name = "txtName"
        Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtName.Size = New System.Drawing.Size(319, 20)
        Me.txtName.TabIndex = 3
        '
        'listOtherActivities
        '
        Me.listOtherActivities.BackColor = System.Drawing.SystemColors.Window
        Me.listOtherActivities.Cursor = System.Windows.Forms.Cursors.Default
        Me.listOtherActivities.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listOtherActivities.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listOtherActivities.ItemHeight = 14
        Me.listOtherActivities.Location = New System.Drawing.Point(9, 184)
        Me.listOtherActivities.Name = "listOtherActivities"
        Me.listOtherActivities.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.listOtherActivities.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.listOtherActivities.Size = New System.Drawing.Size(153, 130)
        Me.listOtherActivities.Sorted = True
        Me.listOtherActivities.TabIndex = 15
        '
        'listSuppliers
        '
        Me.listSuppliers.BackColor = System.Drawing.SystemColors.Window
        Me.listSuppliers.Cursor = System.Windows.Forms.Cursors.Default
        Me.listSuppliers.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listSuppliers.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listSuppliers.ItemHeight = 14
        Me.listSuppliers.Location = New System.Drawing.Point(240, 184)
        Me.listSuppliers.Name = "listSuppliers"
        Me.listSuppliers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.listSuppliers.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.listSuppliers.Size = New System.Drawing.Size(153, 60)
        Me.listSuppliers.Sorted = True
        Me.listSuppliers.TabIndex = 19
        '
        'cmdInAdd
        '
        Me.cmdInAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInAdd.Enabled = False
        Me.cmdInAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInAdd.Location = New System.Drawing.Point(177, 184)
        Me.cmdInAdd.Name = "cmdInAdd"
        Me.cmdInAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInAdd.Size = New System.Drawing.Size(49, 25)
        Me.cmdInAdd.TabIndex = 16
        Me.cmdInAdd.Text = ">"
        Me.cmdInAdd.UseVisualStyleBackColor = False
        '
        'cmdInDel
        '
        Me.cmdInDel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInDel.Enabled = False
        Me.cmdInDel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInDel.Location = New System.Drawing.Point(177, 216)
        Me.cmdInDel.Name = "cmdInDel"
        Me.cmdInDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInDel.Size = New System.Drawing.Size(49, 25)
        Me.cmdInDel.TabIndex = 17
        Me.cmdInDel.Text = "<"
        Me.cmdInDel.UseVisualStyleBackColor = False
        '
        'cmdOutAdd
        '
        Me.cmdOutAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOutAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOutAdd.Enabled = False
        Me.cmdOutAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOutAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOutAdd.Location = New System.Drawing.Point(176, 264)
        Me.cmdOutAdd.Name = "cmdOutAdd"
        Me.cmdOutAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOutAdd.Size = New System.Drawing.Size(49, 25)
        Me.cmdOutAdd.TabIndex = 20
        Me.cmdOutAdd.Text = ">"
        Me.cmdOutAdd.UseVisualStyleBackColor = False
        '
        'cmdOutDel
        '
        Me.cmdOutDel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOutDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOutDel.Enabled = False
        Me.cmdOutDel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOutDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOutDel.Location = New System.Drawing.Point(176, 296)
        Me.cmdOutDel.Name = "cmdOutDel"
        Me.cmdOutDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOutDel.Size = New System.Drawing.Size(49, 25)
        Me.cmdOutDel.TabIndex = 21
        Me.cmdOutDel.Text = "<"
        Me.cmdOutDel.UseVisualStyleBackColor = False
        '
        'listCustomers
        '
        Me.listCustomers.BackColor = System.Drawing.SystemColors.Window
        Me.listCustomers.Cursor = System.Windows.Forms.Cursors.Default
        Me.listCustomers.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listCustomers.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listCustomers.ItemHeight = 14
        Me.listCustomers.Location = New System.Drawing.Point(240, 264)
        Me.listCustomers.Name = "listCustomers"
        Me.listCustomers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.listCustomers.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.listCustomers.Size = New System.Drawing.Size(153, 60)
        Me.listCustomers.Sorted = True
        Me.listCustomers.TabIndex = 23
        '
        'fraSource
        '
        Me.fraSource.BackColor = System.Drawing.SystemColors.Control
        Me.fraSource.Controls.Add(Me.optExternal)
        Me.fraSource.Controls.Add(Me.optInternal)
        Me.fraSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSource.Location = New System.Drawing.Point(8, 120)
        Me.fraSource.Name = "fraSource"
        Me.fraSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSource.Size = New System.Drawing.Size(153, 41)
        Me.fraSource.TabIndex = 8
        Me.fraSource.TabStop = False
        Me.fraSource.Text = "&Source"
        '
        'optExternal
        '
        Me.optExternal.BackColor = System.Drawing.SystemColors.Control
        Me.optExternal.Cursor = System.Windows.Forms.Cursors.Default
        Me.optExternal.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExternal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optExternal.Location = New System.Drawing.Point(80, 16)
        Me.optExternal.Name = "optExternal"
        Me.optExternal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optExternal.Size = New System.Drawing.Size(65, 17)
        Me.optExternal.TabIndex = 10
        Me.optExternal.Text = "External"
        Me.optExternal.UseVisualStyleBackColor = False
        '
        'optInternal
        '
        Me.optInternal.BackColor = System.Drawing.SystemColors.Control
        Me.optInternal.Cursor = System.Windows.Forms.Cursors.Default
        Me.optInternal.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optInternal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optInternal.Location = New System.Drawing.Point(8, 16)
        Me.optInternal.Name = "optInternal"
        Me.optInternal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optInternal.Size = New System.Drawing.Size(72, 17)
        Me.optInternal.TabIndex = 9
        Me.optInternal.Text = "Internal"
        Me.optInternal.UseVisualStyleBackColor = False
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDescription.Location = New System.Drawing.Point(8, c_lngDelLeft)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDescription.Size = New System.Drawing.Size(64, 14)
        Me.lblDescription.TabIndex = 6
        Me.lblDescription.Text = "&Description:"
        '
        'lblFormat
        '
        Me.lblFormat.AutoSize = True
        Me.lblFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFormat.Location = New System.Drawing.Point(176, 144)
        Me.lblFormat.Name = "lblFormat"
        Me.lblFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFormat.Size = New System.Drawing.Size(36, 14)
        Me.lblFormat.TabIndex = 12
        Me.lblFormat.Text = "&Label:"
        '
        'lblParent
        '
        Me.lblParent.AutoSize = True
        Me.lblParent.BackColor = System.Drawing.SystemColors.Control
        Me.lblParent.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblParent.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblParent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblParent.Location = New System.Drawing.Point(8, 43)
        Me.lblParent.Name = "lblParent"
        Me.lblParent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblParent.Size = New System.Drawing.Size(41, 14)
        Me.lblParent.TabIndex = 4
        Me.lblParent.Text = "&Parent:"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.SystemColors.Control
        Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblName.Location = New System.Drawing.Point(8, 10)
        Me.lblName.Name = "lblName"
        Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblName.Size = New System.Drawing.Size(37, 14)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "&Name:"
        '
        'lblAA
        '
        Me.lblAA.BackColor = System.Drawing.SystemColors.Control
        Me.lblAA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAA.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAA.Location = New System.Drawing.Point(9, 168)
        Me.lblAA.Name = "lblAA"
        Me.lblAA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAA.Size = New System.Drawing.Size(c_lngDelBottom, 17)
        Me.lblAA.TabIndex = 14
        Me.lblAA.Text = "&Available Activities:"
        '
        'lblI
        '
        Me.lblI.BackColor = System.Drawing.SystemColors.Control
        Me.lblI.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblI.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblI.Location = New System.Drawing.Point(240, 168)
        Me.lblI.Name = "lblI"
        Me.lblI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblI.Size = New System.Drawing.Size(c_lngDelBottom, 17)
        Me.lblI.TabIndex = 18
        Me.lblI.Text = "S&uppliers:"
        '
        'lblO
        '
        Me.lblO.BackColor = System.Drawing.SystemColors.Control
        Me.lblO.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblO.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblO.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblO.Location = New System.Drawing.Point(240, 248)
        Me.lblO.Name = "lblO"
        Me.lblO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblO.Size = New System.Drawing.Size(c_lngDelBottom, 17)
        Me.lblO.TabIndex = 22
        Me.lblO.Text = "&Customers:"
        '
        'pbarDeliverable
        '
        Me.pbarDeliverable.Location = New System.Drawing.Point(8, 376)
        Me.pbarDeliverable.Name = "pbarDeliverable"
        Me.pbarDeliverable.Size = New System.Drawing.Size(417, 25)
        Me.pbarDeliverable.TabIndex = 45
        Me.pbarDeliverable.Visible = False
        '
        'cmdTips
        '
        Me.cmdTips.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTips.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTips.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTips.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTips.Location = New System.Drawing.Point(93, 376)
        Me.cmdTips.Name = "cmdTips"
        Me.cmdTips.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTips.Size = New System.Drawing.Size(81, 25)
        Me.cmdTips.TabIndex = 50
        Me.cmdTips.Text = "<< Show Tips"
        Me.cmdTips.UseVisualStyleBackColor = False
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(11, 376)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(73, 25)
        Me.cmdHelp.TabIndex = 49
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(351, 376)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 52
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(271, 376)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.TabIndex = 51
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'fraPrompt
        '
        Me.fraPrompt.BackColor = System.Drawing.SystemColors.Control
        Me.fraPrompt.Controls.Add(Me.lblPrompt)
        Me.fraPrompt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
        Me.fraPrompt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPrompt.Location = New System.Drawing.Point(8, 408)
        Me.fraPrompt.Name = "fraPrompt"
        Me.fraPrompt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPrompt.Size = New System.Drawing.Size(417, 65)
        Me.fraPrompt.TabIndex = 50
        Me.fraPrompt.TabStop = False
        '
        'lblPrompt
        '
        Me.lblPrompt.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrompt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrompt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrompt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrompt.Location = New System.Drawing.Point(8, 16)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrompt.Size = New System.Drawing.Size(401, 41)
        Me.lblPrompt.TabIndex = 51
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
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabGeneral)
        Me.TabControl1.Controls.Add(Me.tabConnectionPoints)
        Me.TabControl1.Controls.Add(Me.tabNavigation)
        Me.TabControl1.Controls.Add(Me.tabProperties)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(416, 360)
        Me.TabControl1.TabIndex = 51
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.Add(Me.txtDescription)
        Me.tabGeneral.Controls.Add(Me.txtFormat)
        Me.tabGeneral.Controls.Add(Me.chkFormat)
        Me.tabGeneral.Controls.Add(Me.cboParent)
        Me.tabGeneral.Controls.Add(Me.txtName)
        Me.tabGeneral.Controls.Add(Me.listOtherActivities)
        Me.tabGeneral.Controls.Add(Me.listSuppliers)
        Me.tabGeneral.Controls.Add(Me.cmdInAdd)
        Me.tabGeneral.Controls.Add(Me.cmdInDel)
        Me.tabGeneral.Controls.Add(Me.cmdOutAdd)
        Me.tabGeneral.Controls.Add(Me.cmdOutDel)
        Me.tabGeneral.Controls.Add(Me.listCustomers)
        Me.tabGeneral.Controls.Add(Me.fraSource)
        Me.tabGeneral.Controls.Add(Me.lblDescription)
        Me.tabGeneral.Controls.Add(Me.lblFormat)
        Me.tabGeneral.Controls.Add(Me.lblParent)
        Me.tabGeneral.Controls.Add(Me.lblName)
        Me.tabGeneral.Controls.Add(Me.lblAA)
        Me.tabGeneral.Controls.Add(Me.lblI)
        Me.tabGeneral.Controls.Add(Me.lblO)
        Me.tabGeneral.Location = New System.Drawing.Point(4, 23)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Size = New System.Drawing.Size(408, 333)
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = "General"
        '
        'tabConnectionPoints
        '
        Me.tabConnectionPoints.Controls.Add(Me.picDeliverable)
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
        Me.tabConnectionPoints.Size = New System.Drawing.Size(408, 333)
        Me.tabConnectionPoints.TabIndex = 3
        Me.tabConnectionPoints.Text = "Connection Points"
        '
        'picDeliverable
        '
        Me.picDeliverable.BackColor = System.Drawing.SystemColors.Control
        Me.picDeliverable.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picDeliverable.Controls.Add(Me._imgConx_39)
        Me.picDeliverable.Controls.Add(Me._imgConx_38)
        Me.picDeliverable.Controls.Add(Me._imgConx_37)
        Me.picDeliverable.Controls.Add(Me._imgConx_36)
        Me.picDeliverable.Controls.Add(Me._imgConx_35)
        Me.picDeliverable.Controls.Add(Me._imgConx_34)
        Me.picDeliverable.Controls.Add(Me._imgConx_33)
        Me.picDeliverable.Controls.Add(Me._imgConx_32)
        Me.picDeliverable.Controls.Add(Me._imgConx_31)
        Me.picDeliverable.Controls.Add(Me._imgConx_30)
        Me.picDeliverable.Controls.Add(Me._imgConx_29)
        Me.picDeliverable.Controls.Add(Me._imgConx_28)
        Me.picDeliverable.Controls.Add(Me._imgConx_27)
        Me.picDeliverable.Controls.Add(Me._imgConx_26)
        Me.picDeliverable.Controls.Add(Me._imgConx_25)
        Me.picDeliverable.Controls.Add(Me._imgConx_24)
        Me.picDeliverable.Controls.Add(Me._imgConx_23)
        Me.picDeliverable.Controls.Add(Me._imgConx_22)
        Me.picDeliverable.Controls.Add(Me._imgConx_21)
        Me.picDeliverable.Controls.Add(Me._imgConx_20)
        Me.picDeliverable.Controls.Add(Me._imgConx_19)
        Me.picDeliverable.Controls.Add(Me._imgConx_18)
        Me.picDeliverable.Controls.Add(Me._imgConx_17)
        Me.picDeliverable.Controls.Add(Me._imgConx_16)
        Me.picDeliverable.Controls.Add(Me._imgConx_15)
        Me.picDeliverable.Controls.Add(Me._imgConx_14)
        Me.picDeliverable.Controls.Add(Me._imgConx_13)
        Me.picDeliverable.Controls.Add(Me._imgConx_12)
        Me.picDeliverable.Controls.Add(Me._imgConx_11)
        Me.picDeliverable.Controls.Add(Me._imgConx_10)
        Me.picDeliverable.Controls.Add(Me._imgConx_9)
        Me.picDeliverable.Controls.Add(Me._imgConx_8)
        Me.picDeliverable.Controls.Add(Me._imgConx_7)
        Me.picDeliverable.Controls.Add(Me._imgConx_6)
        Me.picDeliverable.Controls.Add(Me._imgConx_5)
        Me.picDeliverable.Controls.Add(Me._imgConx_4)
        Me.picDeliverable.Controls.Add(Me._imgConx_3)
        Me.picDeliverable.Controls.Add(Me._imgConx_2)
        Me.picDeliverable.Controls.Add(Me._imgConx_1)
        Me.picDeliverable.Controls.Add(Me._imgConx_0)
        Me.picDeliverable.Cursor = System.Windows.Forms.Cursors.Default
        Me.picDeliverable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picDeliverable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picDeliverable.Location = New System.Drawing.Point(62, 76)
        Me.picDeliverable.Name = "picDeliverable"
        Me.picDeliverable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picDeliverable.Size = New System.Drawing.Size(285, 180)
        Me.picDeliverable.TabIndex = 59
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
        Me._imgConx_28.TabIndex = 21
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
        Me._imgConx_17.TabIndex = c_lngDelTop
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
        Me._imgConx_0.TabIndex = 49
        Me._imgConx_0.TabStop = False
        '
        'lbl12
        '
        Me.lbl12.AutoSize = True
        Me.lbl12.BackColor = System.Drawing.SystemColors.Control
        Me.lbl12.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl12.Location = New System.Drawing.Point(390, 92)
        Me.lbl12.Name = "lbl12"
        Me.lbl12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl12.Size = New System.Drawing.Size(13, 14)
        Me.lbl12.TabIndex = 61
        Me.lbl12.Text = "1"
        '
        'lbl102
        '
        Me.lbl102.AutoSize = True
        Me.lbl102.BackColor = System.Drawing.SystemColors.Control
        Me.lbl102.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl102.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl102.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl102.Location = New System.Drawing.Point(390, 233)
        Me.lbl102.Name = "lbl102"
        Me.lbl102.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl102.Size = New System.Drawing.Size(19, 14)
        Me.lbl102.TabIndex = 62
        Me.lbl102.Text = "10"
        '
        'lbl104
        '
        Me.lbl104.AutoSize = True
        Me.lbl104.BackColor = System.Drawing.SystemColors.Control
        Me.lbl104.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl104.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl104.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl104.Location = New System.Drawing.Point(2, 233)
        Me.lbl104.Name = "lbl104"
        Me.lbl104.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl104.Size = New System.Drawing.Size(19, 14)
        Me.lbl104.TabIndex = 57
        Me.lbl104.Text = "10"
        '
        'lbl14
        '
        Me.lbl14.AutoSize = True
        Me.lbl14.BackColor = System.Drawing.SystemColors.Control
        Me.lbl14.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl14.Location = New System.Drawing.Point(9, 92)
        Me.lbl14.Name = "lbl14"
        Me.lbl14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl14.Size = New System.Drawing.Size(13, 14)
        Me.lbl14.TabIndex = 56
        Me.lbl14.Text = "1"
        '
        'lbl103
        '
        Me.lbl103.AutoSize = True
        Me.lbl103.BackColor = System.Drawing.SystemColors.Control
        Me.lbl103.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl103.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl103.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl103.Location = New System.Drawing.Point(316, 300)
        Me.lbl103.Name = "lbl103"
        Me.lbl103.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl103.Size = New System.Drawing.Size(19, 14)
        Me.lbl103.TabIndex = 65
        Me.lbl103.Text = "10"
        '
        'lbl101
        '
        Me.lbl101.AutoSize = True
        Me.lbl101.BackColor = System.Drawing.SystemColors.Control
        Me.lbl101.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl101.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl101.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl101.Location = New System.Drawing.Point(316, 16)
        Me.lbl101.Name = "lbl101"
        Me.lbl101.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl101.Size = New System.Drawing.Size(19, 14)
        Me.lbl101.TabIndex = 54
        Me.lbl101.Text = "10"
        '
        'lbl13
        '
        Me.lbl13.AutoSize = True
        Me.lbl13.BackColor = System.Drawing.SystemColors.Control
        Me.lbl13.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl13.Location = New System.Drawing.Point(80, 300)
        Me.lbl13.Name = "lbl13"
        Me.lbl13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl13.Size = New System.Drawing.Size(13, 14)
        Me.lbl13.TabIndex = 64
        Me.lbl13.Text = "1"
        '
        'lbl11
        '
        Me.lbl11.AutoSize = True
        Me.lbl11.BackColor = System.Drawing.SystemColors.Control
        Me.lbl11.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl11.Location = New System.Drawing.Point(80, 16)
        Me.lbl11.Name = "lbl11"
        Me.lbl11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl11.Size = New System.Drawing.Size(13, 14)
        Me.lbl11.TabIndex = 53
        Me.lbl11.Text = "1"
        '
        'sldLeft
        '
        Me.sldLeft.Location = New System.Drawing.Point(14, 84)
        Me.sldLeft.Minimum = 1
        Me.sldLeft.Name = "sldLeft"
        Me.sldLeft.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sldLeft.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.sldLeft.Size = New System.Drawing.Size(45, 168)
        Me.sldLeft.TabIndex = 58
        Me.sldLeft.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.sldLeft.Value = 10
        '
        'sldRight
        '
        Me.sldRight.Location = New System.Drawing.Point(358, 84)
        Me.sldRight.Minimum = 1
        Me.sldRight.Name = "sldRight"
        Me.sldRight.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sldRight.Size = New System.Drawing.Size(45, 168)
        Me.sldRight.TabIndex = 60
        Me.sldRight.Value = 10
        '
        'sldBottom
        '
        Me.sldBottom.Location = New System.Drawing.Point(70, 268)
        Me.sldBottom.Minimum = 1
        Me.sldBottom.Name = "sldBottom"
        Me.sldBottom.Size = New System.Drawing.Size(266, 45)
        Me.sldBottom.TabIndex = 63
        Me.sldBottom.Value = 1
        '
        'sldTop
        '
        Me.sldTop.Location = New System.Drawing.Point(70, 28)
        Me.sldTop.Minimum = 1
        Me.sldTop.Name = "sldTop"
        Me.sldTop.Size = New System.Drawing.Size(266, 45)
        Me.sldTop.TabIndex = 55
        Me.sldTop.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.sldTop.Value = 1
        '
        'tabNavigation
        '
        Me.tabNavigation.Controls.Add(Me.chkRelative)
        Me.tabNavigation.Controls.Add(Me.optDDDefault)
        Me.tabNavigation.Controls.Add(Me.optDDAdvanced)
        Me.tabNavigation.Controls.Add(Me.fraAdvanced)
        Me.tabNavigation.Location = New System.Drawing.Point(4, 23)
        Me.tabNavigation.Name = "tabNavigation"
        Me.tabNavigation.Size = New System.Drawing.Size(408, 333)
        Me.tabNavigation.TabIndex = 1
        Me.tabNavigation.Text = "Navigation"
        '
        'tabProperties
        '
        Me.tabProperties.Controls.Add(Me.vgridProperties)
        Me.tabProperties.Controls.Add(Me.txtUserProperty)
        Me.tabProperties.Controls.Add(Me.cmdAdd)
        Me.tabProperties.Controls.Add(Me.cmdHide)
        Me.tabProperties.Controls.Add(Me.lblUserProperty)
        Me.tabProperties.Location = New System.Drawing.Point(4, 23)
        Me.tabProperties.Name = "tabProperties"
        Me.tabProperties.Size = New System.Drawing.Size(408, 333)
        Me.tabProperties.TabIndex = 2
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
        Me.vgridProperties.TabIndex = 75
        '
        'frmDeliverableProperties
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(434, 419)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.pbarDeliverable)
        Me.Controls.Add(Me.cmdTips)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraPrompt)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(276, -20)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = c_mstrModuleName
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Properties"
        Me.fraAdvanced.ResumeLayout(False)
        Me.fraAdvanced.PerformLayout()
        Me.fraSource.ResumeLayout(False)
        Me.fraPrompt.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.tabGeneral.PerformLayout()
        Me.tabConnectionPoints.ResumeLayout(False)
        Me.tabConnectionPoints.PerformLayout()
        Me.picDeliverable.ResumeLayout(False)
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
        CType(Me.sldBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sldTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabNavigation.ResumeLayout(False)
        Me.tabProperties.ResumeLayout(False)
        Me.tabProperties.PerformLayout()
        CType(Me.vgridProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
