<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmE2EGeneratorWizard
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.comboStart = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblEndDescription = New System.Windows.Forms.Label()
        Me.lblStartDescription = New System.Windows.Forms.Label()
        Me.cmdIdentifyStartDeliverables = New System.Windows.Forms.Button()
        Me.chkLBEndDeliverables = New System.Windows.Forms.CheckedListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(391, 481)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 7
        Me.OK_Button.Text = "OK"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(26, 436)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(433, 20)
        Me.txtFileName.TabIndex = 4
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(483, 481)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 8
        Me.Cancel_Button.Text = "Cancel"
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(26, 481)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(73, 21)
        Me.cmdHelp.TabIndex = 6
        Me.cmdHelp.Tag = "100"
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(476, 436)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdBrowse.TabIndex = 5
        Me.cmdBrowse.Text = "&Browse..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(23, 411)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(91, 13)
        Me.lblFileName.TabIndex = 56
        Me.lblFileName.Text = "&Target File Name:"
        '
        'comboStart
        '
        Me.comboStart.Enabled = False
        Me.comboStart.FormattingEnabled = True
        Me.comboStart.Location = New System.Drawing.Point(26, 80)
        Me.comboStart.Name = "comboStart"
        Me.comboStart.Size = New System.Drawing.Size(525, 21)
        Me.comboStart.Sorted = True
        Me.comboStart.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 59
        Me.Label1.Text = "Starting Deliverable"
        '
        'lblEndDescription
        '
        Me.lblEndDescription.AutoSize = True
        Me.lblEndDescription.Location = New System.Drawing.Point(23, 393)
        Me.lblEndDescription.Name = "lblEndDescription"
        Me.lblEndDescription.Size = New System.Drawing.Size(0, 13)
        Me.lblEndDescription.TabIndex = 61
        '
        'lblStartDescription
        '
        Me.lblStartDescription.AutoSize = True
        Me.lblStartDescription.Location = New System.Drawing.Point(23, 113)
        Me.lblStartDescription.Name = "lblStartDescription"
        Me.lblStartDescription.Size = New System.Drawing.Size(0, 13)
        Me.lblStartDescription.TabIndex = 62
        '
        'cmdIdentifyStartDeliverables
        '
        Me.cmdIdentifyStartDeliverables.Location = New System.Drawing.Point(26, 12)
        Me.cmdIdentifyStartDeliverables.Name = "cmdIdentifyStartDeliverables"
        Me.cmdIdentifyStartDeliverables.Size = New System.Drawing.Size(151, 23)
        Me.cmdIdentifyStartDeliverables.TabIndex = 1
        Me.cmdIdentifyStartDeliverables.Text = "Identify Start Deliverables"
        Me.cmdIdentifyStartDeliverables.UseVisualStyleBackColor = True
        '
        'chkLBEndDeliverables
        '
        Me.chkLBEndDeliverables.Enabled = False
        Me.chkLBEndDeliverables.FormattingEnabled = True
        Me.chkLBEndDeliverables.Location = New System.Drawing.Point(26, 171)
        Me.chkLBEndDeliverables.Name = "chkLBEndDeliverables"
        Me.chkLBEndDeliverables.Size = New System.Drawing.Size(525, 124)
        Me.chkLBEndDeliverables.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 146)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(255, 13)
        Me.Label3.TabIndex = 66
        Me.Label3.Text = "Include paths for all of the end points selected below"
        '
        'frmE2EGeneratorWizard
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(572, 516)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkLBEndDeliverables)
        Me.Controls.Add(Me.cmdIdentifyStartDeliverables)
        Me.Controls.Add(Me.lblStartDescription)
        Me.Controls.Add(Me.lblEndDescription)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.comboStart)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdBrowse)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmE2EGeneratorWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Generate End-to-End Diagram"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents comboStart As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblEndDescription As System.Windows.Forms.Label
    Friend WithEvents lblStartDescription As System.Windows.Forms.Label
    Friend WithEvents cmdIdentifyStartDeliverables As System.Windows.Forms.Button
    Friend WithEvents chkLBEndDeliverables As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
