<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFixStencils
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFixStencils))
        Me.templateLabel = New System.Windows.Forms.Label()
        Me.templateTextBox = New System.Windows.Forms.TextBox()
        Me.templateBrowseButton = New System.Windows.Forms.Button()
        Me.cancelButton = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.infoLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'templateLabel
        '
        Me.templateLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.templateLabel.AutoSize = True
        Me.templateLabel.Location = New System.Drawing.Point(16, 152)
        Me.templateLabel.Name = "templateLabel"
        Me.templateLabel.Size = New System.Drawing.Size(51, 13)
        Me.templateLabel.TabIndex = 20
        Me.templateLabel.Text = "&Template"
        '
        'templateTextBox
        '
        Me.templateTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.templateTextBox.Location = New System.Drawing.Point(16, 168)
        Me.templateTextBox.Name = "templateTextBox"
        Me.templateTextBox.Size = New System.Drawing.Size(400, 20)
        Me.templateTextBox.TabIndex = 30
        '
        'templateBrowseButton
        '
        Me.templateBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.templateBrowseButton.Location = New System.Drawing.Point(424, 167)
        Me.templateBrowseButton.Name = "templateBrowseButton"
        Me.templateBrowseButton.Size = New System.Drawing.Size(83, 23)
        Me.templateBrowseButton.TabIndex = 40
        Me.templateBrowseButton.Text = "&Browse"
        Me.templateBrowseButton.UseVisualStyleBackColor = True
        '
        'cancelButton
        '
        Me.cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cancelButton.BackColor = System.Drawing.SystemColors.Control
        Me.cancelButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cancelButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cancelButton.Location = New System.Drawing.Point(424, 208)
        Me.cancelButton.Name = "cancelButton"
        Me.cancelButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cancelButton.Size = New System.Drawing.Size(81, 25)
        Me.cancelButton.TabIndex = 60
        Me.cancelButton.Text = "Close"
        Me.cancelButton.UseVisualStyleBackColor = False
        '
        'okButton
        '
        Me.okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.okButton.BackColor = System.Drawing.SystemColors.Control
        Me.okButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.okButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.okButton.Location = New System.Drawing.Point(336, 208)
        Me.okButton.Name = "okButton"
        Me.okButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okButton.Size = New System.Drawing.Size(81, 25)
        Me.okButton.TabIndex = 50
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = False
        '
        'infoLabel
        '
        Me.infoLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.infoLabel.Location = New System.Drawing.Point(16, 16)
        Me.infoLabel.Name = "infoLabel"
        Me.infoLabel.Size = New System.Drawing.Size(488, 120)
        Me.infoLabel.TabIndex = 10
        Me.infoLabel.Text = resources.GetString("infoLabel.Text")
        '
        'frmFixStencils
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.cancelButton
        Me.ClientSize = New System.Drawing.Size(521, 249)
        Me.ControlBox = False
        Me.Controls.Add(Me.infoLabel)
        Me.Controls.Add(Me.cancelButton)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.templateBrowseButton)
        Me.Controls.Add(Me.templateTextBox)
        Me.Controls.Add(Me.templateLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFixStencils"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Re-attach Stencils"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents templateLabel As System.Windows.Forms.Label
    Friend WithEvents templateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents templateBrowseButton As System.Windows.Forms.Button
    Public WithEvents cancelButton As System.Windows.Forms.Button
    Public WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents infoLabel As System.Windows.Forms.Label
End Class
