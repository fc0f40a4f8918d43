<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReplaceShape
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents txtReplace As System.Windows.Forms.TextBox
    Public WithEvents txtFind As System.Windows.Forms.TextBox
    Public WithEvents lblReplace As System.Windows.Forms.Label
    Public WithEvents lblFind As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtStencilName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents chkPreserveProperties As System.Windows.Forms.CheckBox
    Friend WithEvents chkCreateBackground As System.Windows.Forms.CheckBox
    Friend WithEvents txtBackgroundShape As System.Windows.Forms.TextBox
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents clmFind As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmReplace As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmPreserveProps As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmStencil As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwJobList As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents chkReplaceVariants As System.Windows.Forms.CheckBox
    Friend WithEvents clmReplaceVariants As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmnuJobList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDivider As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.chkPreserveProperties = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtReplace = New System.Windows.Forms.TextBox()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.lblReplace = New System.Windows.Forms.Label()
        Me.lblFind = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.txtStencilName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.chkCreateBackground = New System.Windows.Forms.CheckBox()
        Me.txtBackgroundShape = New System.Windows.Forms.TextBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvwJobList = New System.Windows.Forms.ListView()
        Me.clmFind = New System.Windows.Forms.ColumnHeader()
        Me.clmReplace = New System.Windows.Forms.ColumnHeader()
        Me.clmPreserveProps = New System.Windows.Forms.ColumnHeader()
        Me.clmReplaceVariants = New System.Windows.Forms.ColumnHeader()
        Me.clmStencil = New System.Windows.Forms.ColumnHeader()
        Me.cmnuJobList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDivider = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkReplaceVariants = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.cmnuJobList.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkPreserveProperties
        '
        Me.chkPreserveProperties.AutoSize = True
        Me.chkPreserveProperties.BackColor = System.Drawing.SystemColors.Control
        Me.chkPreserveProperties.Checked = True
        Me.chkPreserveProperties.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPreserveProperties.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPreserveProperties.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPreserveProperties.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPreserveProperties.Location = New System.Drawing.Point(87, 101)
        Me.chkPreserveProperties.Name = "chkPreserveProperties"
        Me.chkPreserveProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPreserveProperties.Size = New System.Drawing.Size(157, 18)
        Me.chkPreserveProperties.TabIndex = 9
        Me.chkPreserveProperties.Text = "&Preserve Visible Properties"
        Me.chkPreserveProperties.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(388, 481)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
        Me.cmdCancel.TabIndex = 19
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(301, 481)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 25)
        Me.cmdOK.TabIndex = 18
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
        Me.txtReplace.Location = New System.Drawing.Point(87, 73)
        Me.txtReplace.MaxLength = 0
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReplace.Size = New System.Drawing.Size(256, 20)
        Me.txtReplace.TabIndex = 8
        '
        'txtFind
        '
        Me.txtFind.AcceptsReturn = True
        Me.txtFind.BackColor = System.Drawing.SystemColors.Window
        Me.txtFind.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFind.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFind.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFind.Location = New System.Drawing.Point(87, 49)
        Me.txtFind.MaxLength = 0
        Me.txtFind.Name = "txtFind"
        Me.txtFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFind.Size = New System.Drawing.Size(256, 20)
        Me.txtFind.TabIndex = 6
        '
        'lblReplace
        '
        Me.lblReplace.AutoSize = True
        Me.lblReplace.BackColor = System.Drawing.SystemColors.Control
        Me.lblReplace.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReplace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReplace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReplace.Location = New System.Drawing.Point(7, 74)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReplace.Size = New System.Drawing.Size(73, 14)
        Me.lblReplace.TabIndex = 7
        Me.lblReplace.Text = "&Replace With:"
        '
        'lblFind
        '
        Me.lblFind.AutoSize = True
        Me.lblFind.BackColor = System.Drawing.SystemColors.Control
        Me.lblFind.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFind.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFind.Location = New System.Drawing.Point(7, 50)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFind.Size = New System.Drawing.Size(58, 14)
        Me.lblFind.TabIndex = 5
        Me.lblFind.Text = "&Find What:"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(12, 481)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(81, 25)
        Me.cmdHelp.TabIndex = 17
        Me.cmdHelp.Tag = "100"
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'txtStencilName
        '
        Me.txtStencilName.Location = New System.Drawing.Point(53, 12)
        Me.txtStencilName.Name = "txtStencilName"
        Me.txtStencilName.Size = New System.Drawing.Size(319, 20)
        Me.txtStencilName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "&Stencil"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(388, 12)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(81, 25)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "&Browse"
        '
        'chkCreateBackground
        '
        Me.chkCreateBackground.Location = New System.Drawing.Point(6, 16)
        Me.chkCreateBackground.Name = "chkCreateBackground"
        Me.chkCreateBackground.Size = New System.Drawing.Size(188, 24)
        Me.chkCreateBackground.TabIndex = 14
        Me.chkCreateBackground.Text = "&Create or Update Background"
        '
        'txtBackgroundShape
        '
        Me.txtBackgroundShape.Enabled = False
        Me.txtBackgroundShape.Location = New System.Drawing.Point(111, 46)
        Me.txtBackgroundShape.Name = "txtBackgroundShape"
        Me.txtBackgroundShape.Size = New System.Drawing.Size(330, 20)
        Me.txtBackgroundShape.TabIndex = 16
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(87, 156)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(81, 25)
        Me.cmdAdd.TabIndex = 11
        Me.cmdAdd.Text = "&Add"
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Preverse Properties"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(99, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "&Background Shape"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblFind)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lblReplace)
        Me.GroupBox1.Controls.Add(Me.lvwJobList)
        Me.GroupBox1.Controls.Add(Me.cmdAdd)
        Me.GroupBox1.Controls.Add(Me.txtFind)
        Me.GroupBox1.Controls.Add(Me.txtReplace)
        Me.GroupBox1.Controls.Add(Me.chkReplaceVariants)
        Me.GroupBox1.Controls.Add(Me.chkPreserveProperties)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 53)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(459, 325)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Shape Replacement"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(84, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(295, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Please note that you cannot replace 1-d shapes (connectors)"
        '
        'lvwJobList
        '
        Me.lvwJobList.AutoArrange = False
        Me.lvwJobList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmFind, Me.clmReplace, Me.clmPreserveProps, Me.clmReplaceVariants, Me.clmStencil})
        Me.lvwJobList.ContextMenuStrip = Me.cmnuJobList
        Me.lvwJobList.GridLines = True
        Me.lvwJobList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwJobList.Location = New System.Drawing.Point(10, 201)
        Me.lvwJobList.Name = "lvwJobList"
        Me.lvwJobList.Size = New System.Drawing.Size(432, 108)
        Me.lvwJobList.TabIndex = 12
        Me.lvwJobList.UseCompatibleStateImageBehavior = False
        Me.lvwJobList.View = System.Windows.Forms.View.Details
        '
        'clmFind
        '
        Me.clmFind.Text = "Find What"
        Me.clmFind.Width = 101
        '
        'clmReplace
        '
        Me.clmReplace.Text = "Replace With"
        Me.clmReplace.Width = 106
        '
        'clmPreserveProps
        '
        Me.clmPreserveProps.Text = "Preserve Properties"
        Me.clmPreserveProps.Width = 78
        '
        'clmReplaceVariants
        '
        Me.clmReplaceVariants.Text = "Replace Variants"
        Me.clmReplaceVariants.Width = 74
        '
        'clmStencil
        '
        Me.clmStencil.Text = "From Stencil"
        Me.clmStencil.Width = 123
        '
        'cmnuJobList
        '
        Me.cmnuJobList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.mnuSave, Me.mnuDivider, Me.mnuClear})
        Me.cmnuJobList.Name = "cmnuJobList"
        Me.cmnuJobList.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.cmnuJobList.Size = New System.Drawing.Size(113, 76)
        '
        'mnuOpen
        '
        Me.mnuOpen.Image = CType(ProjectResources.mimgOpen, System.Drawing.Image)
        Me.mnuOpen.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Size = New System.Drawing.Size(112, 22)
        Me.mnuOpen.Text = "Open..."
        '
        'mnuSave
        '
        Me.mnuSave.Image = CType(ProjectResources.mimgSave, System.Drawing.Image)
        Me.mnuSave.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(112, 22)
        Me.mnuSave.Text = "Save..."
        '
        'mnuDivider
        '
        Me.mnuDivider.Name = "mnuDivider"
        Me.mnuDivider.Size = New System.Drawing.Size(109, 6)
        '
        'mnuClear
        '
        Me.mnuClear.Name = "mnuClear"
        Me.mnuClear.Size = New System.Drawing.Size(112, 22)
        Me.mnuClear.Text = "Clear"
        '
        'chkReplaceVariants
        '
        Me.chkReplaceVariants.AutoSize = True
        Me.chkReplaceVariants.BackColor = System.Drawing.SystemColors.Control
        Me.chkReplaceVariants.Checked = True
        Me.chkReplaceVariants.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkReplaceVariants.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReplaceVariants.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReplaceVariants.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReplaceVariants.Location = New System.Drawing.Point(87, 124)
        Me.chkReplaceVariants.Name = "chkReplaceVariants"
        Me.chkReplaceVariants.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkReplaceVariants.Size = New System.Drawing.Size(297, 18)
        Me.chkReplaceVariants.TabIndex = 10
        Me.chkReplaceVariants.Text = "Replace Shape &Variants (Shape.1, Shape.2, ... Shape.n)"
        Me.chkReplaceVariants.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtBackgroundShape)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.chkCreateBackground)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 384)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(458, 82)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Background"
        '
        'frmReplaceShape
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(481, 518)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtStencilName)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReplaceShape"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Replace Shape"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.cmnuJobList.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
