<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPositionalOverride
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

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtXPos As System.Windows.Forms.TextBox
    Friend WithEvents optXAbsolute As System.Windows.Forms.RadioButton
    Friend WithEvents optXRelative As System.Windows.Forms.RadioButton
    Friend WithEvents txtYPos As System.Windows.Forms.TextBox
    Friend WithEvents optYRelative As System.Windows.Forms.RadioButton
    Friend WithEvents optYAbsolute As System.Windows.Forms.RadioButton
    Friend WithEvents lblXPos As System.Windows.Forms.Label
    Friend WithEvents lblYPos As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents optXNoPosOverride As System.Windows.Forms.RadioButton
    Friend WithEvents optYNoPosOverride As System.Windows.Forms.RadioButton
    Friend WithEvents optXNoChange As System.Windows.Forms.RadioButton
    Friend WithEvents optYNoChange As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ilstButtonImages As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlHorizontal As System.Windows.Forms.Panel
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents pnlVertical As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPositionalOverride))
        Me.txtXPos = New System.Windows.Forms.TextBox()
        Me.lblXPos = New System.Windows.Forms.Label()
        Me.optXAbsolute = New System.Windows.Forms.RadioButton()
        Me.ilstButtonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.optXRelative = New System.Windows.Forms.RadioButton()
        Me.optXNoPosOverride = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlHorizontal = New System.Windows.Forms.Panel()
        Me.optXNoChange = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pnlVertical = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtYPos = New System.Windows.Forms.TextBox()
        Me.optYRelative = New System.Windows.Forms.RadioButton()
        Me.optYNoPosOverride = New System.Windows.Forms.RadioButton()
        Me.optYAbsolute = New System.Windows.Forms.RadioButton()
        Me.lblYPos = New System.Windows.Forms.Label()
        Me.optYNoChange = New System.Windows.Forms.RadioButton()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.pnlHorizontal.SuspendLayout()
        Me.pnlVertical.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtXPos
        '
        Me.txtXPos.Enabled = False
        Me.txtXPos.Location = New System.Drawing.Point(8, 104)
        Me.txtXPos.Name = "txtXPos"
        Me.txtXPos.Size = New System.Drawing.Size(64, 20)
        Me.txtXPos.TabIndex = 19
        '
        'lblXPos
        '
        Me.lblXPos.AutoSize = True
        Me.lblXPos.Enabled = False
        Me.lblXPos.Location = New System.Drawing.Point(8, 88)
        Me.lblXPos.Name = "lblXPos"
        Me.lblXPos.Size = New System.Drawing.Size(69, 13)
        Me.lblXPos.TabIndex = 18
        Me.lblXPos.Text = "Position (mm)"
        '
        'optXAbsolute
        '
        Me.optXAbsolute.Appearance = System.Windows.Forms.Appearance.Button
        Me.optXAbsolute.ImageIndex = 0
        Me.optXAbsolute.ImageList = Me.ilstButtonImages
        Me.optXAbsolute.Location = New System.Drawing.Point(8, 32)
        Me.optXAbsolute.Name = "optXAbsolute"
        Me.optXAbsolute.Size = New System.Drawing.Size(40, 40)
        Me.optXAbsolute.TabIndex = 14
        Me.optXAbsolute.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.optXAbsolute, "Absolute Position")
        '
        'ilstButtonImages
        '
        Me.ilstButtonImages.ImageStream = CType(resources.GetObject("ilstButtonImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilstButtonImages.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ilstButtonImages.Images.SetKeyName(0, "")
        Me.ilstButtonImages.Images.SetKeyName(1, "")
        Me.ilstButtonImages.Images.SetKeyName(2, "")
        Me.ilstButtonImages.Images.SetKeyName(3, "")
        Me.ilstButtonImages.Images.SetKeyName(4, "")
        Me.ilstButtonImages.Images.SetKeyName(5, "")
        '
        'optXRelative
        '
        Me.optXRelative.Appearance = System.Windows.Forms.Appearance.Button
        Me.optXRelative.ImageIndex = 2
        Me.optXRelative.ImageList = Me.ilstButtonImages
        Me.optXRelative.Location = New System.Drawing.Point(56, 32)
        Me.optXRelative.Name = "optXRelative"
        Me.optXRelative.Size = New System.Drawing.Size(40, 40)
        Me.optXRelative.TabIndex = 15
        Me.optXRelative.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.optXRelative, "Relative Position")
        '
        'optXNoPosOverride
        '
        Me.optXNoPosOverride.Appearance = System.Windows.Forms.Appearance.Button
        Me.optXNoPosOverride.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optXNoPosOverride.ImageIndex = 4
        Me.optXNoPosOverride.ImageList = Me.ilstButtonImages
        Me.optXNoPosOverride.Location = New System.Drawing.Point(104, 32)
        Me.optXNoPosOverride.Name = "optXNoPosOverride"
        Me.optXNoPosOverride.Size = New System.Drawing.Size(40, 40)
        Me.optXNoPosOverride.TabIndex = 17
        Me.optXNoPosOverride.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.optXNoPosOverride, "Remove Override. The current positional override setting will be removed.")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Horizontal Override"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label3.Location = New System.Drawing.Point(108, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(116, 1)
        Me.Label3.TabIndex = 12
        '
        'pnlHorizontal
        '
        Me.pnlHorizontal.Controls.Add(Me.Label3)
        Me.pnlHorizontal.Controls.Add(Me.txtXPos)
        Me.pnlHorizontal.Controls.Add(Me.optXRelative)
        Me.pnlHorizontal.Controls.Add(Me.optXNoPosOverride)
        Me.pnlHorizontal.Controls.Add(Me.optXAbsolute)
        Me.pnlHorizontal.Controls.Add(Me.lblXPos)
        Me.pnlHorizontal.Controls.Add(Me.optXNoChange)
        Me.pnlHorizontal.Controls.Add(Me.Label5)
        Me.pnlHorizontal.Controls.Add(Me.Label2)
        Me.pnlHorizontal.Location = New System.Drawing.Point(0, 128)
        Me.pnlHorizontal.Name = "pnlHorizontal"
        Me.pnlHorizontal.Size = New System.Drawing.Size(232, 128)
        Me.pnlHorizontal.TabIndex = 10
        '
        'optXNoChange
        '
        Me.optXNoChange.Appearance = System.Windows.Forms.Appearance.Button
        Me.optXNoChange.Checked = True
        Me.optXNoChange.ImageIndex = 5
        Me.optXNoChange.ImageList = Me.ilstButtonImages
        Me.optXNoChange.Location = New System.Drawing.Point(184, 32)
        Me.optXNoChange.Name = "optXNoChange"
        Me.optXNoChange.Size = New System.Drawing.Size(40, 40)
        Me.optXNoChange.TabIndex = 16
        Me.optXNoChange.TabStop = True
        Me.optXNoChange.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.optXNoChange, "No Change. The current positional override setting is left unchanged.")
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label5.Location = New System.Drawing.Point(108, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(117, 2)
        Me.Label5.TabIndex = 13
        '
        'pnlVertical
        '
        Me.pnlVertical.Controls.Add(Me.Label4)
        Me.pnlVertical.Controls.Add(Me.Label6)
        Me.pnlVertical.Controls.Add(Me.Label1)
        Me.pnlVertical.Controls.Add(Me.txtYPos)
        Me.pnlVertical.Controls.Add(Me.optYRelative)
        Me.pnlVertical.Controls.Add(Me.optYNoPosOverride)
        Me.pnlVertical.Controls.Add(Me.optYAbsolute)
        Me.pnlVertical.Controls.Add(Me.lblYPos)
        Me.pnlVertical.Controls.Add(Me.optYNoChange)
        Me.pnlVertical.Location = New System.Drawing.Point(0, 0)
        Me.pnlVertical.Name = "pnlVertical"
        Me.pnlVertical.Size = New System.Drawing.Size(232, 128)
        Me.pnlVertical.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label4.Location = New System.Drawing.Point(96, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 1)
        Me.Label4.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label6.Location = New System.Drawing.Point(96, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(130, 2)
        Me.Label6.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Vertical Override"
        '
        'txtYPos
        '
        Me.txtYPos.Enabled = False
        Me.txtYPos.Location = New System.Drawing.Point(8, 104)
        Me.txtYPos.Name = "txtYPos"
        Me.txtYPos.Size = New System.Drawing.Size(64, 20)
        Me.txtYPos.TabIndex = 9
        '
        'optYRelative
        '
        Me.optYRelative.Appearance = System.Windows.Forms.Appearance.Button
        Me.optYRelative.ImageIndex = 3
        Me.optYRelative.ImageList = Me.ilstButtonImages
        Me.optYRelative.Location = New System.Drawing.Point(56, 32)
        Me.optYRelative.Name = "optYRelative"
        Me.optYRelative.Size = New System.Drawing.Size(40, 40)
        Me.optYRelative.TabIndex = 5
        Me.optYRelative.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.optYRelative, "Relative Position")
        '
        'optYNoPosOverride
        '
        Me.optYNoPosOverride.Appearance = System.Windows.Forms.Appearance.Button
        Me.optYNoPosOverride.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optYNoPosOverride.ImageIndex = 4
        Me.optYNoPosOverride.ImageList = Me.ilstButtonImages
        Me.optYNoPosOverride.Location = New System.Drawing.Point(104, 32)
        Me.optYNoPosOverride.Name = "optYNoPosOverride"
        Me.optYNoPosOverride.Size = New System.Drawing.Size(40, 40)
        Me.optYNoPosOverride.TabIndex = 7
        Me.optYNoPosOverride.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.optYNoPosOverride, "Remove Override. The current positional override setting will be removed.")
        '
        'optYAbsolute
        '
        Me.optYAbsolute.Appearance = System.Windows.Forms.Appearance.Button
        Me.optYAbsolute.ImageIndex = 1
        Me.optYAbsolute.ImageList = Me.ilstButtonImages
        Me.optYAbsolute.Location = New System.Drawing.Point(8, 32)
        Me.optYAbsolute.Name = "optYAbsolute"
        Me.optYAbsolute.Size = New System.Drawing.Size(40, 40)
        Me.optYAbsolute.TabIndex = 4
        Me.optYAbsolute.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.optYAbsolute, "Absolute Position")
        '
        'lblYPos
        '
        Me.lblYPos.AutoSize = True
        Me.lblYPos.Enabled = False
        Me.lblYPos.Location = New System.Drawing.Point(8, 88)
        Me.lblYPos.Name = "lblYPos"
        Me.lblYPos.Size = New System.Drawing.Size(69, 13)
        Me.lblYPos.TabIndex = 8
        Me.lblYPos.Text = "Position (mm)"
        '
        'optYNoChange
        '
        Me.optYNoChange.Appearance = System.Windows.Forms.Appearance.Button
        Me.optYNoChange.Checked = True
        Me.optYNoChange.ImageIndex = 5
        Me.optYNoChange.ImageList = Me.ilstButtonImages
        Me.optYNoChange.Location = New System.Drawing.Point(184, 32)
        Me.optYNoChange.Name = "optYNoChange"
        Me.optYNoChange.Size = New System.Drawing.Size(40, 40)
        Me.optYNoChange.TabIndex = 6
        Me.optYNoChange.TabStop = True
        Me.optYNoChange.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.optYNoChange, "No Change. The current positional override setting is left unchanged.")
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(171, 280)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(56, 23)
        Me.cmdCancel.TabIndex = 23
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(102, 280)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(59, 23)
        Me.cmdOK.TabIndex = 22
        Me.cmdOK.Text = "OK"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label7.Location = New System.Drawing.Point(8, 264)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(217, 1)
        Me.Label7.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label8.Location = New System.Drawing.Point(8, 264)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(218, 2)
        Me.Label8.TabIndex = 21
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(6, 280)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(60, 23)
        Me.cmdHelp.TabIndex = 24
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmPositionalOverride
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(234, 321)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.pnlHorizontal)
        Me.Controls.Add(Me.pnlVertical)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPositionalOverride"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Auto-Layout Positional Override"
        Me.pnlHorizontal.ResumeLayout(False)
        Me.pnlHorizontal.PerformLayout()
        Me.pnlVertical.ResumeLayout(False)
        Me.pnlVertical.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
