Partial Class frmHyperlinkReplace
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents txtReplace As System.Windows.Forms.TextBox
    Public WithEvents txtFind As System.Windows.Forms.TextBox
    Public WithEvents lblReplace As System.Windows.Forms.Label
    Public WithEvents lblFind As System.Windows.Forms.Label
    Public WithEvents chkMatchCase As System.Windows.Forms.CheckBox
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtReplace = New System.Windows.Forms.TextBox()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.lblReplace = New System.Windows.Forms.Label()
        Me.lblFind = New System.Windows.Forms.Label()
        Me.chkMatchCase = New System.Windows.Forms.CheckBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(264, 88)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(176, 88)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 25)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'txtReplace
        '
        Me.txtReplace.AcceptsReturn = True
        Me.txtReplace.BackColor = System.Drawing.SystemColors.Window
        Me.txtReplace.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtReplace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReplace.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReplace.Location = New System.Drawing.Point(88, 32)
        Me.txtReplace.MaxLength = 0
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReplace.Size = New System.Drawing.Size(256, 20)
        Me.txtReplace.TabIndex = 3
        '
        'txtFind
        '
        Me.txtFind.AcceptsReturn = True
        Me.txtFind.BackColor = System.Drawing.SystemColors.Window
        Me.txtFind.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFind.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFind.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFind.Location = New System.Drawing.Point(88, 8)
        Me.txtFind.MaxLength = 0
        Me.txtFind.Name = "txtFind"
        Me.txtFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFind.Size = New System.Drawing.Size(256, 20)
        Me.txtFind.TabIndex = 1
        '
        'lblReplace
        '
        Me.lblReplace.AutoSize = True
        Me.lblReplace.BackColor = System.Drawing.SystemColors.Control
        Me.lblReplace.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReplace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReplace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReplace.Location = New System.Drawing.Point(8, 33)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReplace.Size = New System.Drawing.Size(73, 14)
        Me.lblReplace.TabIndex = 2
        Me.lblReplace.Text = "&Replace With:"
        '
        'lblFind
        '
        Me.lblFind.AutoSize = True
        Me.lblFind.BackColor = System.Drawing.SystemColors.Control
        Me.lblFind.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFind.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFind.Location = New System.Drawing.Point(8, 9)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFind.Size = New System.Drawing.Size(58, 14)
        Me.lblFind.TabIndex = 0
        Me.lblFind.Text = "&Find What:"
        '
        'chkMatchCase
        '
        Me.chkMatchCase.BackColor = System.Drawing.SystemColors.Control
        Me.chkMatchCase.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMatchCase.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMatchCase.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMatchCase.Location = New System.Drawing.Point(88, 64)
        Me.chkMatchCase.Name = "chkMatchCase"
        Me.chkMatchCase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMatchCase.Size = New System.Drawing.Size(88, 17)
        Me.chkMatchCase.TabIndex = 4
        Me.chkMatchCase.Text = "&Match Case"
        Me.chkMatchCase.UseVisualStyleBackColor = False
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(8, 88)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(81, 25)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Tag = "100"
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'frmHyperlinkReplace
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(354, 119)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.chkMatchCase)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtReplace)
        Me.Controls.Add(Me.txtFind)
        Me.Controls.Add(Me.lblReplace)
        Me.Controls.Add(Me.lblFind)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHyperlinkReplace"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Replace Hyperlink"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
