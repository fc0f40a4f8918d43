Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.MappingEdition.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVisio2013Upgrade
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
        Me.mapsToUpgradeListView = New System.Windows.Forms.ListView()
        Me.colHeadPath = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colHeadMapName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.pleaseSelectLabel = New System.Windows.Forms.Label()
        Me.archiveCheckbox = New System.Windows.Forms.CheckBox()
        Me.archiveLabel = New System.Windows.Forms.Label()
        Me.archiveTextBox = New System.Windows.Forms.TextBox()
        Me.archiveBrowseButton = New System.Windows.Forms.Button()
        Me.archiveGroupBox = New System.Windows.Forms.GroupBox()
        Me.cancelButton = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.overwriteAlwaysRadioButton = New System.Windows.Forms.RadioButton()
        Me.overwriteNewerRadioButton = New System.Windows.Forms.RadioButton()
        Me.overwriteNeverRadioButton = New System.Windows.Forms.RadioButton()
        Me.overwriteGroupBox = New System.Windows.Forms.GroupBox()
        Me.archiveGroupBox.SuspendLayout()
        Me.overwriteGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'mapsToUpgradeListView
        '
        Me.mapsToUpgradeListView.CheckBoxes = True
        Me.mapsToUpgradeListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colHeadPath, Me.colHeadMapName})
        Me.mapsToUpgradeListView.FullRowSelect = True
        Me.mapsToUpgradeListView.GridLines = True
        Me.mapsToUpgradeListView.HideSelection = False
        Me.mapsToUpgradeListView.Location = New System.Drawing.Point(16, 30)
        Me.mapsToUpgradeListView.Name = "mapsToUpgradeListView"
        Me.mapsToUpgradeListView.Size = New System.Drawing.Size(507, 282)
        Me.mapsToUpgradeListView.TabIndex = 20
        Me.mapsToUpgradeListView.UseCompatibleStateImageBehavior = False
        Me.mapsToUpgradeListView.View = System.Windows.Forms.View.Details
        '
        'colHeadPath
        '
        Me.colHeadPath.Text = "Path"
        Me.colHeadPath.Width = 240
        '
        'colHeadMapName
        '
        Me.colHeadMapName.Text = "Name"
        Me.colHeadMapName.Width = 150
        '
        'pleaseSelectLabel
        '
        Me.pleaseSelectLabel.AutoSize = True
        Me.pleaseSelectLabel.Location = New System.Drawing.Point(13, 13)
        Me.pleaseSelectLabel.Name = "pleaseSelectLabel"
        Me.pleaseSelectLabel.Size = New System.Drawing.Size(188, 13)
        Me.pleaseSelectLabel.TabIndex = 10
        Me.pleaseSelectLabel.Text = "Please select the VDX files to upgrade"
        '
        'archiveCheckbox
        '
        Me.archiveCheckbox.AutoSize = True
        Me.archiveCheckbox.Checked = True
        Me.archiveCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.archiveCheckbox.Location = New System.Drawing.Point(9, 0)
        Me.archiveCheckbox.Name = "archiveCheckbox"
        Me.archiveCheckbox.Size = New System.Drawing.Size(162, 17)
        Me.archiveCheckbox.TabIndex = 40
        Me.archiveCheckbox.Text = "Archive upgraded VDX files?"
        Me.archiveCheckbox.UseVisualStyleBackColor = True
        '
        'archiveLabel
        '
        Me.archiveLabel.AutoSize = True
        Me.archiveLabel.Location = New System.Drawing.Point(6, 21)
        Me.archiveLabel.Name = "archiveLabel"
        Me.archiveLabel.Size = New System.Drawing.Size(72, 13)
        Me.archiveLabel.TabIndex = 50
        Me.archiveLabel.Text = "Archive folder"
        '
        'archiveTextBox
        '
        Me.archiveTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.archiveTextBox.Location = New System.Drawing.Point(9, 37)
        Me.archiveTextBox.Name = "archiveTextBox"
        Me.archiveTextBox.Size = New System.Drawing.Size(411, 20)
        Me.archiveTextBox.TabIndex = 60
        '
        'archiveBrowseButton
        '
        Me.archiveBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.archiveBrowseButton.Location = New System.Drawing.Point(426, 35)
        Me.archiveBrowseButton.Name = "archiveBrowseButton"
        Me.archiveBrowseButton.Size = New System.Drawing.Size(75, 23)
        Me.archiveBrowseButton.TabIndex = 70
        Me.archiveBrowseButton.Text = "Browse"
        Me.archiveBrowseButton.UseVisualStyleBackColor = True
        '
        'archiveGroupBox
        '
        Me.archiveGroupBox.Controls.Add(Me.archiveCheckbox)
        Me.archiveGroupBox.Controls.Add(Me.archiveBrowseButton)
        Me.archiveGroupBox.Controls.Add(Me.archiveTextBox)
        Me.archiveGroupBox.Controls.Add(Me.archiveLabel)
        Me.archiveGroupBox.Location = New System.Drawing.Point(16, 318)
        Me.archiveGroupBox.Name = "archiveGroupBox"
        Me.archiveGroupBox.Size = New System.Drawing.Size(507, 71)
        Me.archiveGroupBox.TabIndex = 30
        Me.archiveGroupBox.TabStop = False
        '
        'cancelButton
        '
        Me.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelButton.Location = New System.Drawing.Point(448, 450)
        Me.cancelButton.Name = "cancelButton"
        Me.cancelButton.Size = New System.Drawing.Size(75, 23)
        Me.cancelButton.TabIndex = 140
        Me.cancelButton.Text = "Close"
        Me.cancelButton.UseVisualStyleBackColor = True
        '
        'okButton
        '
        Me.okButton.Location = New System.Drawing.Point(367, 450)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(75, 23)
        Me.okButton.TabIndex = 130
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'overwriteAlwaysRadioButton
        '
        Me.overwriteAlwaysRadioButton.AutoSize = True
        Me.overwriteAlwaysRadioButton.Location = New System.Drawing.Point(9, 19)
        Me.overwriteAlwaysRadioButton.Name = "overwriteAlwaysRadioButton"
        Me.overwriteAlwaysRadioButton.Size = New System.Drawing.Size(58, 17)
        Me.overwriteAlwaysRadioButton.TabIndex = 90
        Me.overwriteAlwaysRadioButton.Text = "Always"
        Me.overwriteAlwaysRadioButton.UseVisualStyleBackColor = True
        '
        'overwriteNewerRadioButton
        '
        Me.overwriteNewerRadioButton.AutoSize = True
        Me.overwriteNewerRadioButton.Location = New System.Drawing.Point(73, 19)
        Me.overwriteNewerRadioButton.Name = "overwriteNewerRadioButton"
        Me.overwriteNewerRadioButton.Size = New System.Drawing.Size(86, 17)
        Me.overwriteNewerRadioButton.TabIndex = 110
        Me.overwriteNewerRadioButton.Text = "Only if newer"
        Me.overwriteNewerRadioButton.UseVisualStyleBackColor = True
        '
        'overwriteNeverRadioButton
        '
        Me.overwriteNeverRadioButton.AutoSize = True
        Me.overwriteNeverRadioButton.Location = New System.Drawing.Point(165, 19)
        Me.overwriteNeverRadioButton.Name = "overwriteNeverRadioButton"
        Me.overwriteNeverRadioButton.Size = New System.Drawing.Size(54, 17)
        Me.overwriteNeverRadioButton.TabIndex = 120
        Me.overwriteNeverRadioButton.Text = "Never"
        Me.overwriteNeverRadioButton.UseVisualStyleBackColor = True
        '
        'overwriteGroupBox
        '
        Me.overwriteGroupBox.Controls.Add(Me.overwriteAlwaysRadioButton)
        Me.overwriteGroupBox.Controls.Add(Me.overwriteNeverRadioButton)
        Me.overwriteGroupBox.Controls.Add(Me.overwriteNewerRadioButton)
        Me.overwriteGroupBox.Location = New System.Drawing.Point(16, 395)
        Me.overwriteGroupBox.Name = "overwriteGroupBox"
        Me.overwriteGroupBox.Size = New System.Drawing.Size(227, 49)
        Me.overwriteGroupBox.TabIndex = 80
        Me.overwriteGroupBox.TabStop = False
        Me.overwriteGroupBox.Text = "Overwrite existing VSDM files?"
        '
        'frmVisio2013Upgrade
        '
        AcceptButton = okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.cancelButton
        Me.ClientSize = New System.Drawing.Size(535, 486)
        Me.ControlBox = False
        Me.Controls.Add(Me.overwriteGroupBox)
        Me.Controls.Add(Me.cancelButton)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.archiveGroupBox)
        Me.Controls.Add(Me.pleaseSelectLabel)
        Me.Controls.Add(Me.mapsToUpgradeListView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmVisio2013Upgrade"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Upgrade maps to Visio 2013-2016 VSDM"
        Me.archiveGroupBox.ResumeLayout(false)
        Me.archiveGroupBox.PerformLayout
        Me.overwriteGroupBox.ResumeLayout(false)
        Me.overwriteGroupBox.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents mapsToUpgradeListView As System.Windows.Forms.ListView
    Friend WithEvents colHeadPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHeadMapName As System.Windows.Forms.ColumnHeader
    Friend WithEvents pleaseSelectLabel As System.Windows.Forms.Label
    Friend WithEvents archiveCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents archiveLabel As System.Windows.Forms.Label
    Friend WithEvents archiveTextBox As System.Windows.Forms.TextBox
    Friend WithEvents archiveBrowseButton As System.Windows.Forms.Button
    Friend WithEvents cancelButton As System.Windows.Forms.Button
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents overwriteAlwaysRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents overwriteNewerRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents overwriteNeverRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents overwriteGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents archiveGroupBox As System.Windows.Forms.GroupBox
End Class
