Partial Class frmHyperlinkCircleProperties
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents chkRelative As System.Windows.Forms.CheckBox
	Public WithEvents cdNavigation As System.Windows.Forms.OpenFileDialog
	Public WithEvents pbarDeliverable As System.Windows.Forms.ProgressBar
	Public WithEvents cmdTips As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHyperlinkCircleProperties))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.chkRelative = New System.Windows.Forms.CheckBox()
		Me.cdNavigation = New System.Windows.Forms.OpenFileDialog()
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
		Me.tabNavigation = New System.Windows.Forms.TabPage()
		Me.fraAdvanced = New System.Windows.Forms.GroupBox()
		Me.chkNewWindow = New System.Windows.Forms.CheckBox()
		Me.cmdSubAddress = New System.Windows.Forms.Button()
		Me.txtSubaddress = New System.Windows.Forms.TextBox()
		Me.cmdAddress = New System.Windows.Forms.Button()
		Me.txtAddress = New System.Windows.Forms.TextBox()
		Me.lblSubAddress = New System.Windows.Forms.Label()
		Me.lblAddress = New System.Windows.Forms.Label()
		Me.fraPrompt.SuspendLayout()
		Me.TabControl1.SuspendLayout()
		Me.tabNavigation.SuspendLayout()
		Me.fraAdvanced.SuspendLayout()
		Me.SuspendLayout()
		'
		'chkRelative
		'
		Me.chkRelative.BackColor = System.Drawing.SystemColors.Control
		Me.chkRelative.Checked = True
		Me.chkRelative.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkRelative.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRelative.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkRelative.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRelative.Location = New System.Drawing.Point(36, 240)
		Me.chkRelative.Name = "chkRelative"
		Me.chkRelative.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRelative.Size = New System.Drawing.Size(143, 17)
		Me.chkRelative.TabIndex = 38
		Me.chkRelative.Text = "Use relative path"
		Me.chkRelative.UseVisualStyleBackColor = False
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
		Me.cmdTips.Location = New System.Drawing.Point(8, 376)
		Me.cmdTips.Name = "cmdTips"
		Me.cmdTips.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTips.Size = New System.Drawing.Size(81, 25)
		Me.cmdTips.TabIndex = 46
		Me.cmdTips.Text = "<< Show Tips"
		Me.cmdTips.UseVisualStyleBackColor = False
		'
		'cmdHelp
		'
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(352, 376)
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
		Me.cmdCancel.Location = New System.Drawing.Point(272, 376)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
		Me.cmdCancel.TabIndex = 48
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(192, 376)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(73, 25)
		Me.cmdOK.TabIndex = 47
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
		Me.TabControl1.Controls.Add(Me.tabNavigation)
		Me.TabControl1.Location = New System.Drawing.Point(8, 8)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(416, 360)
		Me.TabControl1.TabIndex = 51
		'
		'tabNavigation
		'
		Me.tabNavigation.Controls.Add(Me.chkRelative)
		Me.tabNavigation.Controls.Add(Me.fraAdvanced)
		Me.tabNavigation.Location = New System.Drawing.Point(4, 23)
		Me.tabNavigation.Name = "tabNavigation"
		Me.tabNavigation.Size = New System.Drawing.Size(408, 333)
		Me.tabNavigation.TabIndex = 1
		Me.tabNavigation.Text = "Navigation"
		'
		'fraAdvanced
		'
		Me.fraAdvanced.BackColor = System.Drawing.SystemColors.Control
		Me.fraAdvanced.Controls.Add(Me.chkNewWindow)
		Me.fraAdvanced.Controls.Add(Me.cmdSubAddress)
		Me.fraAdvanced.Controls.Add(Me.txtSubaddress)
		Me.fraAdvanced.Controls.Add(Me.cmdAddress)
		Me.fraAdvanced.Controls.Add(Me.txtAddress)
		Me.fraAdvanced.Controls.Add(Me.lblSubAddress)
		Me.fraAdvanced.Controls.Add(Me.lblAddress)
		Me.fraAdvanced.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAdvanced.Location = New System.Drawing.Point(16, 26)
		Me.fraAdvanced.Name = "fraAdvanced"
		Me.fraAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraAdvanced.Size = New System.Drawing.Size(377, 176)
		Me.fraAdvanced.TabIndex = 27
		Me.fraAdvanced.TabStop = False
		Me.fraAdvanced.Text = "Hyperlink Settings"
		'
		'chkNewWindow
		'
		Me.chkNewWindow.Location = New System.Drawing.Point(20, 128)
		Me.chkNewWindow.Name = "chkNewWindow"
		Me.chkNewWindow.Size = New System.Drawing.Size(177, 18)
		Me.chkNewWindow.TabIndex = 68
		Me.chkNewWindow.Text = "Display in new window"
		'
		'cmdSubAddress
		'
		Me.cmdSubAddress.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSubAddress.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSubAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSubAddress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSubAddress.Location = New System.Drawing.Point(324, 96)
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
		Me.txtSubaddress.Location = New System.Drawing.Point(20, 96)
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
		Me.cmdAddress.Location = New System.Drawing.Point(324, 48)
		Me.cmdAddress.Name = "cmdAddress"
		Me.cmdAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddress.Size = New System.Drawing.Size(33, 21)
		Me.cmdAddress.TabIndex = 34
		Me.cmdAddress.Text = "..."
		Me.cmdAddress.UseVisualStyleBackColor = False
		'
		'txtAddress
		'
		Me.txtAddress.AcceptsReturn = True
		Me.txtAddress.BackColor = System.Drawing.SystemColors.Window
		Me.txtAddress.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAddress.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAddress.Location = New System.Drawing.Point(20, 48)
		Me.txtAddress.MaxLength = 0
		Me.txtAddress.Name = "txtAddress"
		Me.txtAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtAddress.Size = New System.Drawing.Size(297, 20)
		Me.txtAddress.TabIndex = 33
		'
		'lblSubAddress
		'
		Me.lblSubAddress.AutoSize = True
		Me.lblSubAddress.BackColor = System.Drawing.SystemColors.Control
		Me.lblSubAddress.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSubAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSubAddress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSubAddress.Location = New System.Drawing.Point(20, 80)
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
		Me.lblAddress.Location = New System.Drawing.Point(20, 32)
		Me.lblAddress.Name = "lblAddress"
		Me.lblAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAddress.Size = New System.Drawing.Size(52, 14)
		Me.lblAddress.TabIndex = 32
		Me.lblAddress.Text = "Address:"
		'
		'frmHyperlinkCircleProperties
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
		Me.Name = "frmHyperlinkCircleProperties"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Properties"
		Me.fraPrompt.ResumeLayout(False)
		Me.TabControl1.ResumeLayout(False)
		Me.tabNavigation.ResumeLayout(False)
		Me.fraAdvanced.ResumeLayout(False)
		Me.fraAdvanced.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents lblPrompt As System.Windows.Forms.Label
	Public WithEvents fraPrompt As System.Windows.Forms.GroupBox
	Public WithEvents mnuAdd As System.Windows.Forms.MenuItem
	Public WithEvents mnuDelete As System.Windows.Forms.MenuItem
	Public WithEvents mnuPropertiesRightClick As System.Windows.Forms.MenuItem
	Public MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents mnuPropertiesContext As Global.System.Windows.Forms.ContextMenu
	Friend WithEvents TabControl1 As Global.System.Windows.Forms.TabControl
	Public WithEvents fraAdvanced As Global.System.Windows.Forms.GroupBox
	Friend WithEvents chkNewWindow As Global.System.Windows.Forms.CheckBox
	Public WithEvents cmdSubAddress As Global.System.Windows.Forms.Button
	Public WithEvents txtSubaddress As Global.System.Windows.Forms.TextBox
	Public WithEvents cmdAddress As Global.System.Windows.Forms.Button
	Public WithEvents txtAddress As Global.System.Windows.Forms.TextBox
	Public WithEvents lblSubAddress As Global.System.Windows.Forms.Label
	Public WithEvents lblAddress As Global.System.Windows.Forms.Label
	Friend WithEvents tabNavigation As Global.System.Windows.Forms.TabPage
#End Region 
	
End Class
