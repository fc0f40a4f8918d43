<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataManager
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
        Me.dlgFB = New System.Windows.Forms.FolderBrowserDialog
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabFileScope = New System.Windows.Forms.TabPage
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tvFolders = New System.Windows.Forms.TreeView
        Me.tabObjectScope = New System.Windows.Forms.TabPage
        Me.chkIncludeInvisible = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tvwProperties = New System.Windows.Forms.TreeView
        Me.tabLevelScope = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtCertainProperties = New System.Windows.Forms.TextBox
        Me.chkInternal = New System.Windows.Forms.CheckBox
        Me.chkExternal = New System.Windows.Forms.CheckBox
        Me.chkEndToEndTriggers = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lbLevels = New System.Windows.Forms.ListBox
        Me.radSpecificLevels = New System.Windows.Forms.RadioButton
        Me.radSeabedOnly = New System.Windows.Forms.RadioButton
        Me.radAllLevels = New System.Windows.Forms.RadioButton
        Me.tabConflictResolution = New System.Windows.Forms.TabPage
        Me.grpSyncDirection = New System.Windows.Forms.GroupBox
        Me.radBiDirectional = New System.Windows.Forms.RadioButton
        Me.radToExcelOnly = New System.Windows.Forms.RadioButton
        Me.radToVisioOnly = New System.Windows.Forms.RadioButton
        Me.grpConflictResolution = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.radNobodyWinsAndReport = New System.Windows.Forms.RadioButton
        Me.radVisioWins = New System.Windows.Forms.RadioButton
        Me.radExcelWins = New System.Windows.Forms.RadioButton
        Me.tabBaseFile = New System.Windows.Forms.TabPage
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdBaseFileBrowse = New System.Windows.Forms.Button
        Me.txtBaseFile = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ofdBaseFile = New System.Windows.Forms.OpenFileDialog
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tabFileScope.SuspendLayout()
        Me.tabObjectScope.SuspendLayout()
        Me.tabLevelScope.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tabConflictResolution.SuspendLayout()
        Me.grpSyncDirection.SuspendLayout()
        Me.grpConflictResolution.SuspendLayout()
        Me.tabBaseFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabFileScope)
        Me.TabControl1.Controls.Add(Me.tabObjectScope)
        Me.TabControl1.Controls.Add(Me.tabLevelScope)
        Me.TabControl1.Controls.Add(Me.tabConflictResolution)
        Me.TabControl1.Controls.Add(Me.tabBaseFile)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(510, 333)
        Me.TabControl1.TabIndex = 0
        '
        'tabFileScope
        '
        Me.tabFileScope.BackColor = System.Drawing.SystemColors.Control
        Me.tabFileScope.Controls.Add(Me.Label2)
        Me.tabFileScope.Controls.Add(Me.Label1)
        Me.tabFileScope.Controls.Add(Me.tvFolders)
        Me.tabFileScope.Location = New System.Drawing.Point(4, 22)
        Me.tabFileScope.Name = "tabFileScope"
        Me.tabFileScope.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFileScope.Size = New System.Drawing.Size(502, 307)
        Me.tabFileScope.TabIndex = 0
        Me.tabFileScope.Text = "File Scope"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(27, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(371, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Selecting a folder automatically synchronises all maps in the folder at run-time."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(281, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Which files and folders are included in the Data Manager?"
        '
        'tvFolders
        '
        Me.tvFolders.CheckBoxes = True
        Me.tvFolders.Location = New System.Drawing.Point(30, 69)
        Me.tvFolders.Name = "tvFolders"
        Me.tvFolders.Size = New System.Drawing.Size(447, 212)
        Me.tvFolders.TabIndex = 3
        '
        'tabObjectScope
        '
        Me.tabObjectScope.BackColor = System.Drawing.SystemColors.Control
        Me.tabObjectScope.Controls.Add(Me.chkIncludeInvisible)
        Me.tabObjectScope.Controls.Add(Me.Label3)
        Me.tabObjectScope.Controls.Add(Me.tvwProperties)
        Me.tabObjectScope.Location = New System.Drawing.Point(4, 22)
        Me.tabObjectScope.Name = "tabObjectScope"
        Me.tabObjectScope.Padding = New System.Windows.Forms.Padding(3)
        Me.tabObjectScope.Size = New System.Drawing.Size(502, 307)
        Me.tabObjectScope.TabIndex = 1
        Me.tabObjectScope.Text = "Objects and Properties"
        '
        'chkIncludeInvisible
        '
        Me.chkIncludeInvisible.AutoSize = True
        Me.chkIncludeInvisible.Location = New System.Drawing.Point(22, 54)
        Me.chkIncludeInvisible.Name = "chkIncludeInvisible"
        Me.chkIncludeInvisible.Size = New System.Drawing.Size(255, 17)
        Me.chkIncludeInvisible.TabIndex = 1
        Me.chkIncludeInvisible.Text = "Show Invisible Properties (for Loaded Maps only)"
        Me.chkIncludeInvisible.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(334, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Select all the Properties that are included in the Data Manager below."
        '
        'tvwProperties
        '
        Me.tvwProperties.CheckBoxes = True
        Me.tvwProperties.Location = New System.Drawing.Point(22, 88)
        Me.tvwProperties.Name = "tvwProperties"
        Me.tvwProperties.Size = New System.Drawing.Size(375, 195)
        Me.tvwProperties.TabIndex = 2
        '
        'tabLevelScope
        '
        Me.tabLevelScope.BackColor = System.Drawing.SystemColors.Control
        Me.tabLevelScope.Controls.Add(Me.GroupBox2)
        Me.tabLevelScope.Controls.Add(Me.GroupBox1)
        Me.tabLevelScope.Location = New System.Drawing.Point(4, 22)
        Me.tabLevelScope.Name = "tabLevelScope"
        Me.tabLevelScope.Size = New System.Drawing.Size(502, 307)
        Me.tabLevelScope.TabIndex = 4
        Me.tabLevelScope.Text = "Conditions"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtCertainProperties)
        Me.GroupBox2.Controls.Add(Me.chkInternal)
        Me.GroupBox2.Controls.Add(Me.chkExternal)
        Me.GroupBox2.Controls.Add(Me.chkEndToEndTriggers)
        Me.GroupBox2.Location = New System.Drawing.Point(257, 30)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(217, 260)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Only Include Objects That Are:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(22, 95)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(181, 47)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "To restrict to objects containing specific Properties, add each Property, one to " & _
            "a line below:"
        '
        'txtCertainProperties
        '
        Me.txtCertainProperties.AcceptsReturn = True
        Me.txtCertainProperties.Location = New System.Drawing.Point(25, 145)
        Me.txtCertainProperties.Multiline = True
        Me.txtCertainProperties.Name = "txtCertainProperties"
        Me.txtCertainProperties.Size = New System.Drawing.Size(178, 104)
        Me.txtCertainProperties.TabIndex = 8
        '
        'chkInternal
        '
        Me.chkInternal.AutoSize = True
        Me.chkInternal.Location = New System.Drawing.Point(126, 60)
        Me.chkInternal.Name = "chkInternal"
        Me.chkInternal.Size = New System.Drawing.Size(61, 17)
        Me.chkInternal.TabIndex = 7
        Me.chkInternal.Text = "Internal"
        Me.chkInternal.UseVisualStyleBackColor = True
        '
        'chkExternal
        '
        Me.chkExternal.AutoSize = True
        Me.chkExternal.Location = New System.Drawing.Point(25, 60)
        Me.chkExternal.Name = "chkExternal"
        Me.chkExternal.Size = New System.Drawing.Size(64, 17)
        Me.chkExternal.TabIndex = 6
        Me.chkExternal.Text = "External"
        Me.chkExternal.UseVisualStyleBackColor = True
        '
        'chkEndToEndTriggers
        '
        Me.chkEndToEndTriggers.AutoSize = True
        Me.chkEndToEndTriggers.Location = New System.Drawing.Point(25, 25)
        Me.chkEndToEndTriggers.Name = "chkEndToEndTriggers"
        Me.chkEndToEndTriggers.Size = New System.Drawing.Size(120, 17)
        Me.chkEndToEndTriggers.TabIndex = 5
        Me.chkEndToEndTriggers.Text = "End-to-End Triggers"
        Me.chkEndToEndTriggers.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lbLevels)
        Me.GroupBox1.Controls.Add(Me.radSpecificLevels)
        Me.GroupBox1.Controls.Add(Me.radSeabedOnly)
        Me.GroupBox1.Controls.Add(Me.radAllLevels)
        Me.GroupBox1.Location = New System.Drawing.Point(32, 30)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(176, 260)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Vertical Levels to Include"
        '
        'lbLevels
        '
        Me.lbLevels.Enabled = False
        Me.lbLevels.FormattingEnabled = True
        Me.lbLevels.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Me.lbLevels.Location = New System.Drawing.Point(27, 115)
        Me.lbLevels.Name = "lbLevels"
        Me.lbLevels.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lbLevels.Size = New System.Drawing.Size(120, 134)
        Me.lbLevels.TabIndex = 4
        '
        'radSpecificLevels
        '
        Me.radSpecificLevels.AutoSize = True
        Me.radSpecificLevels.Location = New System.Drawing.Point(11, 78)
        Me.radSpecificLevels.Name = "radSpecificLevels"
        Me.radSpecificLevels.Size = New System.Drawing.Size(135, 17)
        Me.radSpecificLevels.TabIndex = 3
        Me.radSpecificLevels.TabStop = True
        Me.radSpecificLevels.Text = "Include Specific Levels"
        Me.radSpecificLevels.UseVisualStyleBackColor = True
        '
        'radSeabedOnly
        '
        Me.radSeabedOnly.AutoSize = True
        Me.radSeabedOnly.Location = New System.Drawing.Point(11, 51)
        Me.radSeabedOnly.Name = "radSeabedOnly"
        Me.radSeabedOnly.Size = New System.Drawing.Size(153, 17)
        Me.radSeabedOnly.TabIndex = 2
        Me.radSeabedOnly.TabStop = True
        Me.radSeabedOnly.Text = "Include Seabed Level Only"
        Me.radSeabedOnly.UseVisualStyleBackColor = True
        '
        'radAllLevels
        '
        Me.radAllLevels.AutoSize = True
        Me.radAllLevels.Checked = True
        Me.radAllLevels.Location = New System.Drawing.Point(11, 24)
        Me.radAllLevels.Name = "radAllLevels"
        Me.radAllLevels.Size = New System.Drawing.Size(108, 17)
        Me.radAllLevels.TabIndex = 1
        Me.radAllLevels.TabStop = True
        Me.radAllLevels.Text = "Include All Levels"
        Me.radAllLevels.UseVisualStyleBackColor = True
        '
        'tabConflictResolution
        '
        Me.tabConflictResolution.BackColor = System.Drawing.SystemColors.Control
        Me.tabConflictResolution.Controls.Add(Me.grpSyncDirection)
        Me.tabConflictResolution.Controls.Add(Me.grpConflictResolution)
        Me.tabConflictResolution.Location = New System.Drawing.Point(4, 22)
        Me.tabConflictResolution.Name = "tabConflictResolution"
        Me.tabConflictResolution.Size = New System.Drawing.Size(502, 307)
        Me.tabConflictResolution.TabIndex = 2
        Me.tabConflictResolution.Text = "Conflict Resolution and Directionality"
        '
        'grpSyncDirection
        '
        Me.grpSyncDirection.Controls.Add(Me.radBiDirectional)
        Me.grpSyncDirection.Controls.Add(Me.radToExcelOnly)
        Me.grpSyncDirection.Controls.Add(Me.radToVisioOnly)
        Me.grpSyncDirection.Location = New System.Drawing.Point(26, 25)
        Me.grpSyncDirection.Name = "grpSyncDirection"
        Me.grpSyncDirection.Size = New System.Drawing.Size(200, 149)
        Me.grpSyncDirection.TabIndex = 0
        Me.grpSyncDirection.TabStop = False
        Me.grpSyncDirection.Text = "Sync Direction"
        '
        'radBiDirectional
        '
        Me.radBiDirectional.AutoSize = True
        Me.radBiDirectional.Location = New System.Drawing.Point(19, 100)
        Me.radBiDirectional.Name = "radBiDirectional"
        Me.radBiDirectional.Size = New System.Drawing.Size(97, 17)
        Me.radBiDirectional.TabIndex = 3
        Me.radBiDirectional.TabStop = True
        Me.radBiDirectional.Text = "Both Directions"
        Me.radBiDirectional.UseVisualStyleBackColor = True
        '
        'radToExcelOnly
        '
        Me.radToExcelOnly.AutoSize = True
        Me.radToExcelOnly.Location = New System.Drawing.Point(19, 64)
        Me.radToExcelOnly.Name = "radToExcelOnly"
        Me.radToExcelOnly.Size = New System.Drawing.Size(147, 17)
        Me.radToExcelOnly.TabIndex = 2
        Me.radToExcelOnly.TabStop = True
        Me.radToExcelOnly.Text = "One-Way Overwrite Excel"
        Me.radToExcelOnly.UseVisualStyleBackColor = True
        '
        'radToVisioOnly
        '
        Me.radToVisioOnly.AutoSize = True
        Me.radToVisioOnly.Location = New System.Drawing.Point(19, 30)
        Me.radToVisioOnly.Name = "radToVisioOnly"
        Me.radToVisioOnly.Size = New System.Drawing.Size(143, 17)
        Me.radToVisioOnly.TabIndex = 1
        Me.radToVisioOnly.TabStop = True
        Me.radToVisioOnly.Text = "One-Way Overwrite Visio"
        Me.radToVisioOnly.UseVisualStyleBackColor = True
        '
        'grpConflictResolution
        '
        Me.grpConflictResolution.Controls.Add(Me.Label4)
        Me.grpConflictResolution.Controls.Add(Me.radNobodyWinsAndReport)
        Me.grpConflictResolution.Controls.Add(Me.radVisioWins)
        Me.grpConflictResolution.Controls.Add(Me.radExcelWins)
        Me.grpConflictResolution.Location = New System.Drawing.Point(276, 25)
        Me.grpConflictResolution.Name = "grpConflictResolution"
        Me.grpConflictResolution.Size = New System.Drawing.Size(191, 149)
        Me.grpConflictResolution.TabIndex = 1
        Me.grpConflictResolution.TabStop = False
        Me.grpConflictResolution.Text = "Conflict Resolution"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(28, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(113, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "(Visio Wins Next Time)"
        '
        'radNobodyWinsAndReport
        '
        Me.radNobodyWinsAndReport.AutoSize = True
        Me.radNobodyWinsAndReport.Location = New System.Drawing.Point(11, 100)
        Me.radNobodyWinsAndReport.Name = "radNobodyWinsAndReport"
        Me.radNobodyWinsAndReport.Size = New System.Drawing.Size(162, 17)
        Me.radNobodyWinsAndReport.TabIndex = 6
        Me.radNobodyWinsAndReport.TabStop = True
        Me.radNobodyWinsAndReport.Text = "Neither Wins and Report Out"
        Me.radNobodyWinsAndReport.UseVisualStyleBackColor = True
        '
        'radVisioWins
        '
        Me.radVisioWins.AutoSize = True
        Me.radVisioWins.Location = New System.Drawing.Point(11, 64)
        Me.radVisioWins.Name = "radVisioWins"
        Me.radVisioWins.Size = New System.Drawing.Size(74, 17)
        Me.radVisioWins.TabIndex = 5
        Me.radVisioWins.TabStop = True
        Me.radVisioWins.Text = "Visio Wins"
        Me.radVisioWins.UseVisualStyleBackColor = True
        '
        'radExcelWins
        '
        Me.radExcelWins.AutoSize = True
        Me.radExcelWins.Location = New System.Drawing.Point(11, 30)
        Me.radExcelWins.Name = "radExcelWins"
        Me.radExcelWins.Size = New System.Drawing.Size(78, 17)
        Me.radExcelWins.TabIndex = 4
        Me.radExcelWins.TabStop = True
        Me.radExcelWins.Text = "Excel Wins"
        Me.radExcelWins.UseVisualStyleBackColor = True
        '
        'tabBaseFile
        '
        Me.tabBaseFile.BackColor = System.Drawing.SystemColors.Control
        Me.tabBaseFile.Controls.Add(Me.Label6)
        Me.tabBaseFile.Controls.Add(Me.cmdBaseFileBrowse)
        Me.tabBaseFile.Controls.Add(Me.txtBaseFile)
        Me.tabBaseFile.Location = New System.Drawing.Point(4, 22)
        Me.tabBaseFile.Name = "tabBaseFile"
        Me.tabBaseFile.Size = New System.Drawing.Size(502, 307)
        Me.tabBaseFile.TabIndex = 3
        Me.tabBaseFile.Text = "Base File"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(24, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(367, 47)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "A new file will be created based on a blank template, unless a Base File is selec" & _
            "ted below that contains template cover pages, corporate formatting etc."
        '
        'cmdBaseFileBrowse
        '
        Me.cmdBaseFileBrowse.Location = New System.Drawing.Point(411, 96)
        Me.cmdBaseFileBrowse.Name = "cmdBaseFileBrowse"
        Me.cmdBaseFileBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdBaseFileBrowse.TabIndex = 1
        Me.cmdBaseFileBrowse.Text = "&Browse..."
        Me.cmdBaseFileBrowse.UseVisualStyleBackColor = True
        '
        'txtBaseFile
        '
        Me.txtBaseFile.Location = New System.Drawing.Point(27, 98)
        Me.txtBaseFile.Name = "txtBaseFile"
        Me.txtBaseFile.Size = New System.Drawing.Size(364, 20)
        Me.txtBaseFile.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(328, 349)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(423, 349)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'ofdBaseFile
        '
        Me.ofdBaseFile.FileName = "OpenFileDialog1"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 349)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(66, 23)
        Me.cmdHelp.TabIndex = 1
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmDataManager
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(510, 380)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.TabControl1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataManager"
        Me.ShowInTaskbar = False
        Me.Text = "Data Manager"
        Me.TabControl1.ResumeLayout(False)
        Me.tabFileScope.ResumeLayout(False)
        Me.tabFileScope.PerformLayout()
        Me.tabObjectScope.ResumeLayout(False)
        Me.tabObjectScope.PerformLayout()
        Me.tabLevelScope.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tabConflictResolution.ResumeLayout(False)
        Me.grpSyncDirection.ResumeLayout(False)
        Me.grpSyncDirection.PerformLayout()
        Me.grpConflictResolution.ResumeLayout(False)
        Me.grpConflictResolution.PerformLayout()
        Me.tabBaseFile.ResumeLayout(False)
        Me.tabBaseFile.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dlgFB As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabFileScope As System.Windows.Forms.TabPage
    Friend WithEvents tvFolders As System.Windows.Forms.TreeView
    Friend WithEvents tabObjectScope As System.Windows.Forms.TabPage
    Friend WithEvents tvwProperties As System.Windows.Forms.TreeView
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents tabConflictResolution As System.Windows.Forms.TabPage
    Friend WithEvents grpConflictResolution As System.Windows.Forms.GroupBox
    Friend WithEvents radNobodyWinsAndReport As System.Windows.Forms.RadioButton
    Friend WithEvents radVisioWins As System.Windows.Forms.RadioButton
    Friend WithEvents radExcelWins As System.Windows.Forms.RadioButton
    Friend WithEvents grpSyncDirection As System.Windows.Forms.GroupBox
    Friend WithEvents radBiDirectional As System.Windows.Forms.RadioButton
    Friend WithEvents radToExcelOnly As System.Windows.Forms.RadioButton
    Friend WithEvents radToVisioOnly As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tabBaseFile As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdBaseFileBrowse As System.Windows.Forms.Button
    Friend WithEvents txtBaseFile As System.Windows.Forms.TextBox
    Friend WithEvents ofdBaseFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tabLevelScope As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radSpecificLevels As System.Windows.Forms.RadioButton
    Friend WithEvents radSeabedOnly As System.Windows.Forms.RadioButton
    Friend WithEvents radAllLevels As System.Windows.Forms.RadioButton
    Friend WithEvents lbLevels As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtCertainProperties As System.Windows.Forms.TextBox
    Friend WithEvents chkInternal As System.Windows.Forms.CheckBox
    Friend WithEvents chkExternal As System.Windows.Forms.CheckBox
    Friend WithEvents chkEndToEndTriggers As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeInvisible As System.Windows.Forms.CheckBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
