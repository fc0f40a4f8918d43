<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmNodeProperties
    Inherits System.Windows.Forms.Form


    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents pbarNode As System.Windows.Forms.ProgressBar
    Public WithEvents txtActivityUserProperty As System.Windows.Forms.TextBox
    Public WithEvents cmdActivityAdd As System.Windows.Forms.Button
    Public WithEvents cmdActivityHide As System.Windows.Forms.Button
    Public WithEvents lblActivityUserProperty As System.Windows.Forms.Label
    Public WithEvents cmdNodeHide As System.Windows.Forms.Button
    Public WithEvents cmdNodeAdd As System.Windows.Forms.Button
    Public WithEvents txtNodeUserProperty As System.Windows.Forms.TextBox
    Public WithEvents lblNodeUserProperty As System.Windows.Forms.Label
    Public WithEvents cmdTips As System.Windows.Forms.Button
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents lblPrompt As System.Windows.Forms.Label
    Public WithEvents fraPrompt As System.Windows.Forms.GroupBox
    Public WithEvents lblName As System.Windows.Forms.Label
    Public WithEvents mnuAdd As System.Windows.Forms.MenuItem
    Public WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPropertiesContext As System.Windows.Forms.ContextMenu
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabProperties As System.Windows.Forms.TabPage
    Friend WithEvents tabActivityProperties As System.Windows.Forms.TabPage
    Private WithEvents vgridProperties As DevExpress.XtraVerticalGrid.VGridControl
    Private WithEvents vgridActivityProperties As DevExpress.XtraVerticalGrid.VGridControl
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNodeProperties))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pbarNode = New System.Windows.Forms.ProgressBar()
        Me.txtActivityUserProperty = New System.Windows.Forms.TextBox()
        Me.cmdActivityAdd = New System.Windows.Forms.Button()
        Me.cmdActivityHide = New System.Windows.Forms.Button()
        Me.lblActivityUserProperty = New System.Windows.Forms.Label()
        Me.cmdNodeHide = New System.Windows.Forms.Button()
        Me.cmdNodeAdd = New System.Windows.Forms.Button()
        Me.txtNodeUserProperty = New System.Windows.Forms.TextBox()
        Me.lblNodeUserProperty = New System.Windows.Forms.Label()
        Me.cmdTips = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.fraPrompt = New System.Windows.Forms.GroupBox()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.mnuAdd = New System.Windows.Forms.MenuItem()
        Me.mnuDelete = New System.Windows.Forms.MenuItem()
        Me.mnuPropertiesContext = New System.Windows.Forms.ContextMenu()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabProperties = New System.Windows.Forms.TabPage()
        Me.vgridProperties = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.tabActivityProperties = New System.Windows.Forms.TabPage()
        Me.vgridActivityProperties = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.fraPrompt.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabProperties.SuspendLayout()
        CType(Me.vgridProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabActivityProperties.SuspendLayout()
        CType(Me.vgridActivityProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbarNode
        '
        Me.pbarNode.Location = New System.Drawing.Point(8, 408)
        Me.pbarNode.Name = "pbarNode"
        Me.pbarNode.Size = New System.Drawing.Size(417, 25)
        Me.pbarNode.TabIndex = 2
        '
        'txtActivityUserProperty
        '
        Me.txtActivityUserProperty.AcceptsReturn = True
        Me.txtActivityUserProperty.BackColor = System.Drawing.SystemColors.Window
        Me.txtActivityUserProperty.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtActivityUserProperty.Enabled = False
        Me.txtActivityUserProperty.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtActivityUserProperty.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtActivityUserProperty.Location = New System.Drawing.Point(144, 304)
        Me.txtActivityUserProperty.MaxLength = 0
        Me.txtActivityUserProperty.Name = "txtActivityUserProperty"
        Me.txtActivityUserProperty.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtActivityUserProperty.Size = New System.Drawing.Size(153, 20)
        Me.txtActivityUserProperty.TabIndex = 20
        '
        'cmdActivityAdd
        '
        Me.cmdActivityAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdActivityAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdActivityAdd.Enabled = False
        Me.cmdActivityAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdActivityAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdActivityAdd.Location = New System.Drawing.Point(304, 304)
        Me.cmdActivityAdd.Name = "cmdActivityAdd"
        Me.cmdActivityAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdActivityAdd.Size = New System.Drawing.Size(41, 21)
        Me.cmdActivityAdd.TabIndex = 19
        Me.cmdActivityAdd.Text = "Add"
        Me.cmdActivityAdd.UseVisualStyleBackColor = False
        '
        'cmdActivityHide
        '
        Me.cmdActivityHide.BackColor = System.Drawing.SystemColors.Control
        Me.cmdActivityHide.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdActivityHide.Enabled = False
        Me.cmdActivityHide.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdActivityHide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdActivityHide.Location = New System.Drawing.Point(352, 304)
        Me.cmdActivityHide.Name = "cmdActivityHide"
        Me.cmdActivityHide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdActivityHide.Size = New System.Drawing.Size(41, 21)
        Me.cmdActivityHide.TabIndex = 18
        Me.cmdActivityHide.Text = "Hide"
        Me.cmdActivityHide.UseVisualStyleBackColor = False
        '
        'lblActivityUserProperty
        '
        Me.lblActivityUserProperty.AutoSize = True
        Me.lblActivityUserProperty.BackColor = System.Drawing.SystemColors.Control
        Me.lblActivityUserProperty.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblActivityUserProperty.Enabled = False
        Me.lblActivityUserProperty.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivityUserProperty.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblActivityUserProperty.Location = New System.Drawing.Point(16, 308)
        Me.lblActivityUserProperty.Name = "lblActivityUserProperty"
        Me.lblActivityUserProperty.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblActivityUserProperty.Size = New System.Drawing.Size(133, 14)
        Me.lblActivityUserProperty.TabIndex = 21
        Me.lblActivityUserProperty.Text = "New User Property Name:"
        '
        'cmdNodeHide
        '
        Me.cmdNodeHide.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNodeHide.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNodeHide.Enabled = False
        Me.cmdNodeHide.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNodeHide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNodeHide.Location = New System.Drawing.Point(352, 304)
        Me.cmdNodeHide.Name = "cmdNodeHide"
        Me.cmdNodeHide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNodeHide.Size = New System.Drawing.Size(41, 21)
        Me.cmdNodeHide.TabIndex = 12
        Me.cmdNodeHide.Text = "Hide"
        Me.cmdNodeHide.UseVisualStyleBackColor = False
        '
        'cmdNodeAdd
        '
        Me.cmdNodeAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNodeAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNodeAdd.Enabled = False
        Me.cmdNodeAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNodeAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNodeAdd.Location = New System.Drawing.Point(304, 304)
        Me.cmdNodeAdd.Name = "cmdNodeAdd"
        Me.cmdNodeAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNodeAdd.Size = New System.Drawing.Size(41, 21)
        Me.cmdNodeAdd.TabIndex = 13
        Me.cmdNodeAdd.Text = "Add"
        Me.cmdNodeAdd.UseVisualStyleBackColor = False
        '
        'txtNodeUserProperty
        '
        Me.txtNodeUserProperty.AcceptsReturn = True
        Me.txtNodeUserProperty.BackColor = System.Drawing.SystemColors.Window
        Me.txtNodeUserProperty.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNodeUserProperty.Enabled = False
        Me.txtNodeUserProperty.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNodeUserProperty.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNodeUserProperty.Location = New System.Drawing.Point(144, 304)
        Me.txtNodeUserProperty.MaxLength = 0
        Me.txtNodeUserProperty.Name = "txtNodeUserProperty"
        Me.txtNodeUserProperty.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNodeUserProperty.Size = New System.Drawing.Size(153, 20)
        Me.txtNodeUserProperty.TabIndex = 14
        '
        'lblNodeUserProperty
        '
        Me.lblNodeUserProperty.AutoSize = True
        Me.lblNodeUserProperty.BackColor = System.Drawing.SystemColors.Control
        Me.lblNodeUserProperty.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNodeUserProperty.Enabled = False
        Me.lblNodeUserProperty.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNodeUserProperty.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNodeUserProperty.Location = New System.Drawing.Point(16, 308)
        Me.lblNodeUserProperty.Name = "lblNodeUserProperty"
        Me.lblNodeUserProperty.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNodeUserProperty.Size = New System.Drawing.Size(133, 14)
        Me.lblNodeUserProperty.TabIndex = 15
        Me.lblNodeUserProperty.Text = "New User Property Name:"
        '
        'cmdTips
        '
        Me.cmdTips.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTips.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTips.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTips.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTips.Location = New System.Drawing.Point(87, 408)
        Me.cmdTips.Name = "cmdTips"
        Me.cmdTips.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTips.Size = New System.Drawing.Size(81, 25)
        Me.cmdTips.TabIndex = 51
        Me.cmdTips.Text = "<< Show Tips"
        Me.cmdTips.UseVisualStyleBackColor = False
        '
        'txtName
        '
        Me.txtName.AcceptsReturn = True
        Me.txtName.BackColor = System.Drawing.SystemColors.Window
        Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtName.Location = New System.Drawing.Point(48, 12)
        Me.txtName.MaxLength = 32766
        Me.txtName.Name = "txtName"
        Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtName.Size = New System.Drawing.Size(313, 20)
        Me.txtName.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(269, 408)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.TabIndex = 52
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
        Me.cmdCancel.Location = New System.Drawing.Point(349, 408)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 53
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(8, 408)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(73, 25)
        Me.cmdHelp.TabIndex = 50
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'fraPrompt
        '
        Me.fraPrompt.BackColor = System.Drawing.SystemColors.Control
        Me.fraPrompt.Controls.Add(Me.lblPrompt)
        Me.fraPrompt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
        Me.fraPrompt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPrompt.Location = New System.Drawing.Point(8, 440)
        Me.fraPrompt.Name = "fraPrompt"
        Me.fraPrompt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPrompt.Size = New System.Drawing.Size(417, 65)
        Me.fraPrompt.TabIndex = 7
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
        Me.lblPrompt.TabIndex = 8
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.SystemColors.Control
        Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblName.Location = New System.Drawing.Point(14, 16)
        Me.lblName.Name = "lblName"
        Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblName.Size = New System.Drawing.Size(37, 14)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "&Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.TopRight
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
        Me.TabControl1.Controls.Add(Me.tabProperties)
        Me.TabControl1.Controls.Add(Me.tabActivityProperties)
        Me.TabControl1.Location = New System.Drawing.Point(8, 40)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(416, 360)
        Me.TabControl1.TabIndex = 10
        '
        'tabProperties
        '
        Me.tabProperties.Controls.Add(Me.vgridProperties)
        Me.tabProperties.Controls.Add(Me.cmdNodeHide)
        Me.tabProperties.Controls.Add(Me.cmdNodeAdd)
        Me.tabProperties.Controls.Add(Me.txtNodeUserProperty)
        Me.tabProperties.Controls.Add(Me.lblNodeUserProperty)
        Me.tabProperties.Location = New System.Drawing.Point(4, 23)
        Me.tabProperties.Name = "tabProperties"
        Me.tabProperties.Size = New System.Drawing.Size(408, 333)
        Me.tabProperties.TabIndex = 0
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
        Me.vgridProperties.TabIndex = 76
        '
        'tabActivityProperties
        '
        Me.tabActivityProperties.Controls.Add(Me.vgridActivityProperties)
        Me.tabActivityProperties.Controls.Add(Me.txtActivityUserProperty)
        Me.tabActivityProperties.Controls.Add(Me.cmdActivityAdd)
        Me.tabActivityProperties.Controls.Add(Me.cmdActivityHide)
        Me.tabActivityProperties.Controls.Add(Me.lblActivityUserProperty)
        Me.tabActivityProperties.Location = New System.Drawing.Point(4, 23)
        Me.tabActivityProperties.Name = "tabActivityProperties"
        Me.tabActivityProperties.Size = New System.Drawing.Size(408, 333)
        Me.tabActivityProperties.TabIndex = 1
        Me.tabActivityProperties.Text = "Activity Properties"
        '
        'vgridActivityProperties
        '
        Me.vgridActivityProperties.Appearance.Category.BackColor = System.Drawing.Color.Transparent
        Me.vgridActivityProperties.Appearance.Category.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.vgridActivityProperties.Appearance.Category.Options.UseBackColor = True
        Me.vgridActivityProperties.Appearance.Category.Options.UseFont = True
        Me.vgridActivityProperties.Appearance.CategoryExpandButton.BackColor = System.Drawing.Color.Transparent
        Me.vgridActivityProperties.Appearance.CategoryExpandButton.Options.UseBackColor = True
        Me.vgridActivityProperties.Appearance.Empty.BackColor = System.Drawing.Color.Transparent
        Me.vgridActivityProperties.Appearance.Empty.BackColor2 = System.Drawing.Color.Transparent
        Me.vgridActivityProperties.Appearance.Empty.Options.UseBackColor = True
        Me.vgridActivityProperties.Appearance.FocusedRecord.BackColor = System.Drawing.Color.Transparent
        Me.vgridActivityProperties.Appearance.FocusedRecord.BackColor2 = System.Drawing.Color.Transparent
        Me.vgridActivityProperties.Appearance.FocusedRecord.Options.UseBackColor = True
        Me.vgridActivityProperties.Appearance.RecordValue.BackColor = System.Drawing.Color.Transparent
        Me.vgridActivityProperties.Appearance.RecordValue.ForeColor = System.Drawing.Color.Navy
        Me.vgridActivityProperties.Appearance.RecordValue.Options.UseBackColor = True
        Me.vgridActivityProperties.Appearance.RecordValue.Options.UseForeColor = True
        Me.vgridActivityProperties.Appearance.RowHeaderPanel.BackColor = System.Drawing.Color.Transparent
        Me.vgridActivityProperties.Appearance.RowHeaderPanel.Options.UseBackColor = True
        Me.vgridActivityProperties.BackgroundImage = CType(resources.GetObject("vgridActivityProperties.BackgroundImage"), System.Drawing.Image)
        Me.vgridActivityProperties.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView
        Me.vgridActivityProperties.Location = New System.Drawing.Point(8, 8)
        Me.vgridActivityProperties.Name = "vgridActivityProperties"
        Me.vgridActivityProperties.OptionsBehavior.ResizeRowHeaders = False
        Me.vgridActivityProperties.OptionsBehavior.ResizeRowValues = False
        Me.vgridActivityProperties.Size = New System.Drawing.Size(392, 288)
        Me.vgridActivityProperties.TabIndex = 77
        '
        'frmNodeProperties
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(434, 441)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.pbarNode)
        Me.Controls.Add(Me.cmdTips)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.fraPrompt)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNodeProperties"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Node Properties"
        Me.fraPrompt.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tabProperties.ResumeLayout(False)
        Me.tabProperties.PerformLayout()
        CType(Me.vgridProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabActivityProperties.ResumeLayout(False)
        Me.tabActivityProperties.PerformLayout()
        CType(Me.vgridActivityProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
