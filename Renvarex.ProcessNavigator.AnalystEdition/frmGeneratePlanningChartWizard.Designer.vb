<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGeneratePlanningChartWizard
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.udStartYear = New System.Windows.Forms.NumericUpDown()
        Me.lblStartYear = New System.Windows.Forms.Label()
        Me.udEndYear = New System.Windows.Forms.NumericUpDown()
        Me.lblEndYear = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.grpTimeScale = New System.Windows.Forms.GroupBox()
        Me.lblTimeScaleCopy = New System.Windows.Forms.Label()
        Me.chkRecurrenceSameRow = New System.Windows.Forms.CheckBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.udStartYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udEndYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTimeScale.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(277, 182)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 9
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Cancel"
        '
        'udStartYear
        '
        Me.udStartYear.Location = New System.Drawing.Point(73, 19)
        Me.udStartYear.Maximum = New Decimal(New Integer() {2020, 0, 0, 0})
        Me.udStartYear.Minimum = New Decimal(New Integer() {1980, 0, 0, 0})
        Me.udStartYear.Name = "udStartYear"
        Me.udStartYear.Size = New System.Drawing.Size(76, 20)
        Me.udStartYear.TabIndex = 2
        Me.udStartYear.Value = New Decimal(New Integer() {2008, 0, 0, 0})
        '
        'lblStartYear
        '
        Me.lblStartYear.AutoSize = True
        Me.lblStartYear.Location = New System.Drawing.Point(10, 21)
        Me.lblStartYear.Name = "lblStartYear"
        Me.lblStartYear.Size = New System.Drawing.Size(57, 13)
        Me.lblStartYear.TabIndex = 1
        Me.lblStartYear.Text = "&Start Year:"
        '
        'udEndYear
        '
        Me.udEndYear.Location = New System.Drawing.Point(237, 19)
        Me.udEndYear.Maximum = New Decimal(New Integer() {2020, 0, 0, 0})
        Me.udEndYear.Minimum = New Decimal(New Integer() {1980, 0, 0, 0})
        Me.udEndYear.Name = "udEndYear"
        Me.udEndYear.Size = New System.Drawing.Size(76, 20)
        Me.udEndYear.TabIndex = 3
        Me.udEndYear.Value = New Decimal(New Integer() {2008, 0, 0, 0})
        '
        'lblEndYear
        '
        Me.lblEndYear.AutoSize = True
        Me.lblEndYear.Location = New System.Drawing.Point(174, 21)
        Me.lblEndYear.Name = "lblEndYear"
        Me.lblEndYear.Size = New System.Drawing.Size(54, 13)
        Me.lblEndYear.TabIndex = 3
        Me.lblEndYear.Text = "&End Year:"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(15, 153)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(327, 20)
        Me.txtFileName.TabIndex = 5
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(348, 151)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdBrowse.TabIndex = 6
        Me.cmdBrowse.Text = "&Browse..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(15, 135)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(91, 13)
        Me.lblFileName.TabIndex = 6
        Me.lblFileName.Text = "&Target File Name:"
        '
        'grpTimeScale
        '
        Me.grpTimeScale.Controls.Add(Me.lblTimeScaleCopy)
        Me.grpTimeScale.Controls.Add(Me.lblEndYear)
        Me.grpTimeScale.Controls.Add(Me.udStartYear)
        Me.grpTimeScale.Controls.Add(Me.lblStartYear)
        Me.grpTimeScale.Controls.Add(Me.udEndYear)
        Me.grpTimeScale.Location = New System.Drawing.Point(17, 12)
        Me.grpTimeScale.Name = "grpTimeScale"
        Me.grpTimeScale.Size = New System.Drawing.Size(330, 75)
        Me.grpTimeScale.TabIndex = 1
        Me.grpTimeScale.TabStop = False
        Me.grpTimeScale.Text = "Time Scale"
        '
        'lblTimeScaleCopy
        '
        Me.lblTimeScaleCopy.AutoSize = True
        Me.lblTimeScaleCopy.Location = New System.Drawing.Point(10, 51)
        Me.lblTimeScaleCopy.Name = "lblTimeScaleCopy"
        Me.lblTimeScaleCopy.Size = New System.Drawing.Size(236, 13)
        Me.lblTimeScaleCopy.TabIndex = 5
        Me.lblTimeScaleCopy.Text = "Each year will be generated on a separate page."
        '
        'chkRecurrenceSameRow
        '
        Me.chkRecurrenceSameRow.AutoSize = True
        Me.chkRecurrenceSameRow.Location = New System.Drawing.Point(15, 104)
        Me.chkRecurrenceSameRow.Name = "chkRecurrenceSameRow"
        Me.chkRecurrenceSameRow.Size = New System.Drawing.Size(395, 17)
        Me.chkRecurrenceSameRow.TabIndex = 4
        Me.chkRecurrenceSameRow.Text = "&Force recurring processes to appear on the same row (may cause overlapping)"
        Me.chkRecurrenceSameRow.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(15, 186)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(73, 21)
        Me.cmdHelp.TabIndex = 7
        Me.cmdHelp.Tag = "100"
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmGeneratePlanningChartWizard
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(435, 223)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.chkRecurrenceSameRow)
        Me.Controls.Add(Me.grpTimeScale)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGeneratePlanningChartWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Generate Planning Chart"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.udStartYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udEndYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTimeScale.ResumeLayout(False)
        Me.grpTimeScale.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents udStartYear As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStartYear As System.Windows.Forms.Label
    Friend WithEvents udEndYear As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEndYear As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents grpTimeScale As System.Windows.Forms.GroupBox
    Friend WithEvents lblTimeScaleCopy As System.Windows.Forms.Label
    Friend WithEvents chkRecurrenceSameRow As System.Windows.Forms.CheckBox
    Public WithEvents cmdHelp As System.Windows.Forms.Button
End Class
