Option Strict On
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRightSide
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents picIntDeliverable As System.Windows.Forms.PictureBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRightSide))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
Me.cmdHelp = New System.Windows.Forms.Button()
Me.cmdOK = New System.Windows.Forms.Button()
Me.picIntDeliverable = New System.Windows.Forms.PictureBox()
Me.Label1 = New System.Windows.Forms.Label()
CType(Me.picIntDeliverable, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'cmdHelp
'
Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdHelp.Location = New System.Drawing.Point(12, 216)
Me.cmdHelp.Name = "cmdHelp"
Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdHelp.Size = New System.Drawing.Size(73, 25)
Me.cmdHelp.TabIndex = 1
Me.cmdHelp.Text = "&Help"
Me.cmdHelp.UseVisualStyleBackColor = false
'
'cmdOK
'
Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdOK.Location = New System.Drawing.Point(295, 216)
Me.cmdOK.Name = "cmdOK"
Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdOK.Size = New System.Drawing.Size(73, 25)
Me.cmdOK.TabIndex = 2
Me.cmdOK.Text = "OK"
Me.cmdOK.UseVisualStyleBackColor = false
'
'picIntDeliverable
'
Me.picIntDeliverable.BackColor = System.Drawing.SystemColors.Control
Me.picIntDeliverable.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me.picIntDeliverable.Cursor = System.Windows.Forms.Cursors.Default
Me.picIntDeliverable.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.picIntDeliverable.ForeColor = System.Drawing.SystemColors.ControlText
Me.picIntDeliverable.Image = CType(resources.GetObject("picIntDeliverable.Image"),System.Drawing.Image)
Me.picIntDeliverable.Location = New System.Drawing.Point(8, 8)
Me.picIntDeliverable.Name = "picIntDeliverable"
Me.picIntDeliverable.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.picIntDeliverable.Size = New System.Drawing.Size(365, 165)
Me.picIntDeliverable.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
Me.picIntDeliverable.TabIndex = 0
Me.picIntDeliverable.TabStop = false
'
'Label1
'
Me.Label1.BackColor = System.Drawing.SystemColors.Control
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label1.Location = New System.Drawing.Point(8, 184)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(361, 29)
Me.Label1.TabIndex = 1
Me.Label1.Text = "When the IDEF0 option is enabled, an Input cannot be connected to the right side " &
    "of an Activity."
Me.Label1.UseMnemonic = false
'
'frmRightSide
'
Me.AcceptButton = Me.cmdOK
Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
Me.BackColor = System.Drawing.SystemColors.Control
Me.ClientSize = New System.Drawing.Size(380, 259)
Me.Controls.Add(Me.cmdHelp)
Me.Controls.Add(Me.cmdOK)
Me.Controls.Add(Me.picIntDeliverable)
Me.Controls.Add(Me.Label1)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
Me.Location = New System.Drawing.Point(3, 22)
Me.MaximizeBox = false
Me.MinimizeBox = false
Me.Name = "frmRightSide"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ShowInTaskbar = false
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
Me.Text = "Right Side Input"
CType(Me.picIntDeliverable,System.ComponentModel.ISupportInitialize).EndInit
Me.ResumeLayout(false)
Me.PerformLayout

End Sub
#End Region
End Class
