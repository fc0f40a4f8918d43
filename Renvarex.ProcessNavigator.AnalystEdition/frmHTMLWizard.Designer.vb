Option Strict Off
Option Explicit On
Partial Class frmHTMLWizard
	Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents chkUpdateHyperlinkCircleLinks As System.Windows.Forms.CheckBox
    Public WithEvents chkMetadata As System.Windows.Forms.CheckBox
    Public WithEvents chkIncludeProperties As System.Windows.Forms.CheckBox
    Public WithEvents fraMetadata As System.Windows.Forms.GroupBox
    Public WithEvents txtHeaderpage As System.Windows.Forms.TextBox
    Public WithEvents cmdHeaderPage As System.Windows.Forms.Button
    Public WithEvents txtFooterPage As System.Windows.Forms.TextBox
    Public WithEvents cmdFooterPage As System.Windows.Forms.Button
    Public WithEvents lblHeader As System.Windows.Forms.Label
    Public WithEvents lblFooter As System.Windows.Forms.Label
    Public WithEvents fraHeaderAndFooter As System.Windows.Forms.GroupBox
    Public WithEvents chkHeaderAndFooter As System.Windows.Forms.CheckBox
	Public WithEvents _fraStep_2 As System.Windows.Forms.Panel
	Public WithEvents chkBackUp As System.Windows.Forms.CheckBox
    Public WithEvents txtTargetFolder As System.Windows.Forms.TextBox
    Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents lblTargetFolder As System.Windows.Forms.Label
    Public WithEvents fraFileLocations As System.Windows.Forms.GroupBox
    Public WithEvents txtBackupFolder As System.Windows.Forms.TextBox
    Public WithEvents cmdBrowseBackup As System.Windows.Forms.Button
    Public WithEvents lblBackupFolder As System.Windows.Forms.Label
    Public WithEvents lblVersionInfo1 As System.Windows.Forms.Label
    Public WithEvents fraBackUpOption As System.Windows.Forms.GroupBox
	Public WithEvents _fraStep_1 As System.Windows.Forms.Panel
	Public WithEvents picLogo As System.Windows.Forms.PictureBox
	Public WithEvents _cmdNav_4 As System.Windows.Forms.Button
	Public WithEvents _cmdNav_3 As System.Windows.Forms.Button
	Public WithEvents _cmdNav_2 As System.Windows.Forms.Button
	Public WithEvents _cmdNav_1 As System.Windows.Forms.Button
	Public WithEvents _cmdNav_0 As System.Windows.Forms.Button
	Public WithEvents _Line1_1 As System.Windows.Forms.Label
	Public WithEvents _Line1_0 As System.Windows.Forms.Label
	Public WithEvents picNav As System.Windows.Forms.Panel
	Public WithEvents _lblStep_4 As System.Windows.Forms.Label
	Public WithEvents _lblStep_0 As System.Windows.Forms.Label
	Public WithEvents _fraStep_0 As System.Windows.Forms.Panel
    Public WithEvents Line1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents cmdNav As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents fraStep As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents lblStep As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents optSource As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmHTMLWizard))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._fraStep_2 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpVisio2003 = New System.Windows.Forms.GroupBox()
        Me.chkUseDescriptionMouseOver = New System.Windows.Forms.CheckBox()
        Me.chkUseVisio2002MouseOver = New System.Windows.Forms.CheckBox()
        Me.chkUpdateHyperlinkCircleLinks = New System.Windows.Forms.CheckBox()
        Me.chkMetadata = New System.Windows.Forms.CheckBox()
        Me.fraMetadata = New System.Windows.Forms.GroupBox()
        Me.chkIncludeProperties = New System.Windows.Forms.CheckBox()
        Me.fraHeaderAndFooter = New System.Windows.Forms.GroupBox()
        Me.txtHeaderpage = New System.Windows.Forms.TextBox()
        Me.cmdHeaderPage = New System.Windows.Forms.Button()
        Me.txtFooterPage = New System.Windows.Forms.TextBox()
        Me.cmdFooterPage = New System.Windows.Forms.Button()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.lblFooter = New System.Windows.Forms.Label()
        Me.chkHeaderAndFooter = New System.Windows.Forms.CheckBox()
        Me._fraStep_1 = New System.Windows.Forms.Panel()
        Me.chkBackUp = New System.Windows.Forms.CheckBox()
        Me.fraFileLocations = New System.Windows.Forms.GroupBox()
        Me.txtTargetFolder = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.lblTargetFolder = New System.Windows.Forms.Label()
        Me.fraBackUpOption = New System.Windows.Forms.GroupBox()
        Me.txtBackupFolder = New System.Windows.Forms.TextBox()
        Me.cmdBrowseBackup = New System.Windows.Forms.Button()
        Me.lblBackupFolder = New System.Windows.Forms.Label()
        Me.lblVersionInfo1 = New System.Windows.Forms.Label()
        Me.fraExportCriteria = New System.Windows.Forms.GroupBox()
        Me.chkExportModifiedFilesOnly = New System.Windows.Forms.CheckBox()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.picNav = New System.Windows.Forms.Panel()
        Me._cmdNav_4 = New System.Windows.Forms.Button()
        Me._cmdNav_3 = New System.Windows.Forms.Button()
        Me._cmdNav_2 = New System.Windows.Forms.Button()
        Me._cmdNav_1 = New System.Windows.Forms.Button()
        Me._cmdNav_0 = New System.Windows.Forms.Button()
        Me._Line1_1 = New System.Windows.Forms.Label()
        Me._Line1_0 = New System.Windows.Forms.Label()
        Me._fraStep_0 = New System.Windows.Forms.Panel()
        Me._lblStep_4 = New System.Windows.Forms.Label()
        Me._lblStep_0 = New System.Windows.Forms.Label()
        Me.Line1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.cmdNav = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraStep = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.lblStep = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.optSource = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me._fraStep_2.SuspendLayout()
        Me.grpVisio2003.SuspendLayout()
        Me.fraMetadata.SuspendLayout()
        Me.fraHeaderAndFooter.SuspendLayout()
        Me._fraStep_1.SuspendLayout()
        Me.fraFileLocations.SuspendLayout()
        Me.fraBackUpOption.SuspendLayout()
        Me.fraExportCriteria.SuspendLayout()
        Me.picNav.SuspendLayout()
        Me._fraStep_0.SuspendLayout()
        CType(Me.Line1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdNav, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fraStep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblStep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_fraStep_2
        '
        Me._fraStep_2.BackColor = System.Drawing.SystemColors.Control
        Me._fraStep_2.Controls.Add(Me.Label2)
        Me._fraStep_2.Controls.Add(Me.Label1)
        Me._fraStep_2.Controls.Add(Me.grpVisio2003)
        Me._fraStep_2.Controls.Add(Me.chkUpdateHyperlinkCircleLinks)
        Me._fraStep_2.Controls.Add(Me.chkMetadata)
        Me._fraStep_2.Controls.Add(Me.fraMetadata)
        Me._fraStep_2.Controls.Add(Me.fraHeaderAndFooter)
        Me._fraStep_2.Controls.Add(Me.chkHeaderAndFooter)
        Me._fraStep_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraStep_2.Enabled = False
        Me._fraStep_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraStep_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep.SetIndex(Me._fraStep_2, CType(2, Short))
        Me._fraStep_2.Location = New System.Drawing.Point(0, 112)
        Me._fraStep_2.Name = "_fraStep_2"
        Me._fraStep_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraStep_2.Size = New System.Drawing.Size(533, 295)
        Me._fraStep_2.TabIndex = 36
        Me._fraStep_2.Text = "Additional information"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(264, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(1, 152)
        Me.Label2.TabIndex = 56
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(263, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(1, 152)
        Me.Label1.TabIndex = 55
        '
        'grpVisio2003
        '
        Me.grpVisio2003.Controls.Add(Me.chkUseDescriptionMouseOver)
        Me.grpVisio2003.Controls.Add(Me.chkUseVisio2002MouseOver)
        Me.grpVisio2003.Location = New System.Drawing.Point(280, 144)
        Me.grpVisio2003.Name = "grpVisio2003"
        Me.grpVisio2003.Size = New System.Drawing.Size(200, 72)
        Me.grpVisio2003.TabIndex = 53
        Me.grpVisio2003.TabStop = False
        Me.grpVisio2003.Text = "Visio 2003/2007 Mouse Over"
        '
        'chkUseDescriptionMouseOver
        '
        Me.chkUseDescriptionMouseOver.Location = New System.Drawing.Point(8, 40)
        Me.chkUseDescriptionMouseOver.Name = "chkUseDescriptionMouseOver"
        Me.chkUseDescriptionMouseOver.Size = New System.Drawing.Size(184, 24)
        Me.chkUseDescriptionMouseOver.TabIndex = 55
        Me.chkUseDescriptionMouseOver.Text = "Use Description where available"
        '
        'chkUseVisio2002MouseOver
        '
        Me.chkUseVisio2002MouseOver.Location = New System.Drawing.Point(8, 16)
        Me.chkUseVisio2002MouseOver.Name = "chkUseVisio2002MouseOver"
        Me.chkUseVisio2002MouseOver.Size = New System.Drawing.Size(160, 17)
        Me.chkUseVisio2002MouseOver.TabIndex = 54
        Me.chkUseVisio2002MouseOver.Text = "Use Visio 2002 Mouse Over"
        '
        'chkUpdateHyperlinkCircleLinks
        '
        Me.chkUpdateHyperlinkCircleLinks.BackColor = System.Drawing.SystemColors.Control
        Me.chkUpdateHyperlinkCircleLinks.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUpdateHyperlinkCircleLinks.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUpdateHyperlinkCircleLinks.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUpdateHyperlinkCircleLinks.Location = New System.Drawing.Point(16, 232)
        Me.chkUpdateHyperlinkCircleLinks.Name = "chkUpdateHyperlinkCircleLinks"
        Me.chkUpdateHyperlinkCircleLinks.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUpdateHyperlinkCircleLinks.Size = New System.Drawing.Size(240, 17)
        Me.chkUpdateHyperlinkCircleLinks.TabIndex = 52
        Me.chkUpdateHyperlinkCircleLinks.Text = "&Convert links on Hyperlink Circles to HTML"
        '
        'chkMetadata
        '
        Me.chkMetadata.BackColor = System.Drawing.SystemColors.Control
        Me.chkMetadata.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMetadata.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMetadata.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMetadata.Location = New System.Drawing.Point(16, 144)
        Me.chkMetadata.Name = "chkMetadata"
        Me.chkMetadata.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMetadata.Size = New System.Drawing.Size(97, 17)
        Me.chkMetadata.TabIndex = 49
        Me.chkMetadata.Text = "Add &meta data"
        '
        'fraMetadata
        '
        Me.fraMetadata.BackColor = System.Drawing.SystemColors.Control
        Me.fraMetadata.Controls.Add(Me.chkIncludeProperties)
        Me.fraMetadata.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraMetadata.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMetadata.Location = New System.Drawing.Point(16, 168)
        Me.fraMetadata.Name = "fraMetadata"
        Me.fraMetadata.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMetadata.Size = New System.Drawing.Size(152, 41)
        Me.fraMetadata.TabIndex = 50
        Me.fraMetadata.TabStop = False
        Me.fraMetadata.Text = "Meta data settings"
        '
        'chkIncludeProperties
        '
        Me.chkIncludeProperties.BackColor = System.Drawing.SystemColors.Control
        Me.chkIncludeProperties.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIncludeProperties.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludeProperties.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIncludeProperties.Location = New System.Drawing.Point(8, 16)
        Me.chkIncludeProperties.Name = "chkIncludeProperties"
        Me.chkIncludeProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIncludeProperties.Size = New System.Drawing.Size(137, 17)
        Me.chkIncludeProperties.TabIndex = 51
        Me.chkIncludeProperties.Text = "&Include property values"
        '
        'fraHeaderAndFooter
        '
        Me.fraHeaderAndFooter.BackColor = System.Drawing.SystemColors.Control
        Me.fraHeaderAndFooter.Controls.Add(Me.txtHeaderpage)
        Me.fraHeaderAndFooter.Controls.Add(Me.cmdHeaderPage)
        Me.fraHeaderAndFooter.Controls.Add(Me.txtFooterPage)
        Me.fraHeaderAndFooter.Controls.Add(Me.cmdFooterPage)
        Me.fraHeaderAndFooter.Controls.Add(Me.lblHeader)
        Me.fraHeaderAndFooter.Controls.Add(Me.lblFooter)
        Me.fraHeaderAndFooter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraHeaderAndFooter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraHeaderAndFooter.Location = New System.Drawing.Point(16, 40)
        Me.fraHeaderAndFooter.Name = "fraHeaderAndFooter"
        Me.fraHeaderAndFooter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraHeaderAndFooter.Size = New System.Drawing.Size(497, 81)
        Me.fraHeaderAndFooter.TabIndex = 42
        Me.fraHeaderAndFooter.TabStop = False
        Me.fraHeaderAndFooter.Text = "Header and Footer settings"
        '
        'txtHeaderpage
        '
        Me.txtHeaderpage.AcceptsReturn = True
        Me.txtHeaderpage.AutoSize = False
        Me.txtHeaderpage.BackColor = System.Drawing.SystemColors.Window
        Me.txtHeaderpage.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHeaderpage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHeaderpage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHeaderpage.Location = New System.Drawing.Point(88, 16)
        Me.txtHeaderpage.MaxLength = 0
        Me.txtHeaderpage.Name = "txtHeaderpage"
        Me.txtHeaderpage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHeaderpage.Size = New System.Drawing.Size(320, 21)
        Me.txtHeaderpage.TabIndex = 44
        Me.txtHeaderpage.Text = ""
        '
        'cmdHeaderPage
        '
        Me.cmdHeaderPage.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHeaderPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHeaderPage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHeaderPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHeaderPage.Location = New System.Drawing.Point(416, 16)
        Me.cmdHeaderPage.Name = "cmdHeaderPage"
        Me.cmdHeaderPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHeaderPage.Size = New System.Drawing.Size(73, 21)
        Me.cmdHeaderPage.TabIndex = 45
        Me.cmdHeaderPage.Text = "B&rowse..."
        '
        'txtFooterPage
        '
        Me.txtFooterPage.AcceptsReturn = True
        Me.txtFooterPage.AutoSize = False
        Me.txtFooterPage.BackColor = System.Drawing.SystemColors.Window
        Me.txtFooterPage.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFooterPage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFooterPage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFooterPage.Location = New System.Drawing.Point(88, 48)
        Me.txtFooterPage.MaxLength = 0
        Me.txtFooterPage.Name = "txtFooterPage"
        Me.txtFooterPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFooterPage.Size = New System.Drawing.Size(320, 21)
        Me.txtFooterPage.TabIndex = 47
        Me.txtFooterPage.Text = ""
        '
        'cmdFooterPage
        '
        Me.cmdFooterPage.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFooterPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFooterPage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFooterPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFooterPage.Location = New System.Drawing.Point(416, 48)
        Me.cmdFooterPage.Name = "cmdFooterPage"
        Me.cmdFooterPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFooterPage.Size = New System.Drawing.Size(73, 21)
        Me.cmdFooterPage.TabIndex = 48
        Me.cmdFooterPage.Text = "Br&owse..."
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.SystemColors.Control
        Me.lblHeader.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHeader.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHeader.Location = New System.Drawing.Point(8, 16)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHeader.Size = New System.Drawing.Size(73, 17)
        Me.lblHeader.TabIndex = 43
        Me.lblHeader.Text = "H&eader Page"
        '
        'lblFooter
        '
        Me.lblFooter.BackColor = System.Drawing.SystemColors.Control
        Me.lblFooter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFooter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFooter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFooter.Location = New System.Drawing.Point(8, 48)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFooter.Size = New System.Drawing.Size(73, 17)
        Me.lblFooter.TabIndex = 46
        Me.lblFooter.Text = "&Footer Page"
        '
        'chkHeaderAndFooter
        '
        Me.chkHeaderAndFooter.BackColor = System.Drawing.SystemColors.Control
        Me.chkHeaderAndFooter.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkHeaderAndFooter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHeaderAndFooter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHeaderAndFooter.Location = New System.Drawing.Point(16, 16)
        Me.chkHeaderAndFooter.Name = "chkHeaderAndFooter"
        Me.chkHeaderAndFooter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkHeaderAndFooter.Size = New System.Drawing.Size(144, 17)
        Me.chkHeaderAndFooter.TabIndex = 41
        Me.chkHeaderAndFooter.Text = "Add &Header and Footer"
        '
        '_fraStep_1
        '
        Me._fraStep_1.BackColor = System.Drawing.SystemColors.Control
        Me._fraStep_1.Controls.Add(Me.chkBackUp)
        Me._fraStep_1.Controls.Add(Me.fraFileLocations)
        Me._fraStep_1.Controls.Add(Me.fraBackUpOption)
        Me._fraStep_1.Controls.Add(Me.fraExportCriteria)
        Me._fraStep_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraStep_1.Enabled = False
        Me._fraStep_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraStep_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep.SetIndex(Me._fraStep_1, CType(1, Short))
        Me._fraStep_1.Location = New System.Drawing.Point(0, 112)
        Me._fraStep_1.Name = "_fraStep_1"
        Me._fraStep_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraStep_1.Size = New System.Drawing.Size(533, 295)
        Me._fraStep_1.TabIndex = 16
        Me._fraStep_1.Tag = "2000"
        Me._fraStep_1.Text = "Versioning Info"
        '
        'chkBackUp
        '
        Me.chkBackUp.BackColor = System.Drawing.SystemColors.Control
        Me.chkBackUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkBackUp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBackUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBackUp.Location = New System.Drawing.Point(16, 144)
        Me.chkBackUp.Name = "chkBackUp"
        Me.chkBackUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkBackUp.Size = New System.Drawing.Size(121, 17)
        Me.chkBackUp.TabIndex = 30
        Me.chkBackUp.Text = "B&ackup existing files"
        '
        'fraFileLocations
        '
        Me.fraFileLocations.BackColor = System.Drawing.SystemColors.Control
        Me.fraFileLocations.Controls.Add(Me.txtTargetFolder)
        Me.fraFileLocations.Controls.Add(Me.cmdBrowse)
        Me.fraFileLocations.Controls.Add(Me.lblTargetFolder)
        Me.fraFileLocations.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraFileLocations.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFileLocations.Location = New System.Drawing.Point(16, 16)
        Me.fraFileLocations.Name = "fraFileLocations"
        Me.fraFileLocations.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFileLocations.Size = New System.Drawing.Size(497, 48)
        Me.fraFileLocations.TabIndex = 17
        Me.fraFileLocations.TabStop = False
        Me.fraFileLocations.Text = "File Locations"
        '
        'txtTargetFolder
        '
        Me.txtTargetFolder.AcceptsReturn = True
        Me.txtTargetFolder.AutoSize = False
        Me.txtTargetFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtTargetFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTargetFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTargetFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTargetFolder.Location = New System.Drawing.Point(88, 16)
        Me.txtTargetFolder.MaxLength = 0
        Me.txtTargetFolder.Name = "txtTargetFolder"
        Me.txtTargetFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTargetFolder.Size = New System.Drawing.Size(323, 21)
        Me.txtTargetFolder.TabIndex = 28
        Me.txtTargetFolder.Text = ""
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(416, 16)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(73, 21)
        Me.cmdBrowse.TabIndex = 29
        Me.cmdBrowse.Text = "Bro&wse..."
        '
        'lblTargetFolder
        '
        Me.lblTargetFolder.AutoSize = True
        Me.lblTargetFolder.BackColor = System.Drawing.SystemColors.Control
        Me.lblTargetFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTargetFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargetFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTargetFolder.Location = New System.Drawing.Point(8, 18)
        Me.lblTargetFolder.Name = "lblTargetFolder"
        Me.lblTargetFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTargetFolder.Size = New System.Drawing.Size(61, 16)
        Me.lblTargetFolder.TabIndex = 27
        Me.lblTargetFolder.Text = "&Target root:"
        '
        'fraBackUpOption
        '
        Me.fraBackUpOption.BackColor = System.Drawing.SystemColors.Control
        Me.fraBackUpOption.Controls.Add(Me.txtBackupFolder)
        Me.fraBackUpOption.Controls.Add(Me.cmdBrowseBackup)
        Me.fraBackUpOption.Controls.Add(Me.lblBackupFolder)
        Me.fraBackUpOption.Controls.Add(Me.lblVersionInfo1)
        Me.fraBackUpOption.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraBackUpOption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraBackUpOption.Location = New System.Drawing.Point(16, 168)
        Me.fraBackUpOption.Name = "fraBackUpOption"
        Me.fraBackUpOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraBackUpOption.Size = New System.Drawing.Size(497, 85)
        Me.fraBackUpOption.TabIndex = 31
        Me.fraBackUpOption.TabStop = False
        Me.fraBackUpOption.Text = "Backup Options"
        '
        'txtBackupFolder
        '
        Me.txtBackupFolder.AcceptsReturn = True
        Me.txtBackupFolder.AutoSize = False
        Me.txtBackupFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtBackupFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBackupFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBackupFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBackupFolder.Location = New System.Drawing.Point(88, 16)
        Me.txtBackupFolder.MaxLength = 0
        Me.txtBackupFolder.Name = "txtBackupFolder"
        Me.txtBackupFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBackupFolder.Size = New System.Drawing.Size(323, 21)
        Me.txtBackupFolder.TabIndex = 33
        Me.txtBackupFolder.Text = ""
        '
        'cmdBrowseBackup
        '
        Me.cmdBrowseBackup.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseBackup.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseBackup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseBackup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseBackup.Location = New System.Drawing.Point(416, 16)
        Me.cmdBrowseBackup.Name = "cmdBrowseBackup"
        Me.cmdBrowseBackup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseBackup.Size = New System.Drawing.Size(73, 21)
        Me.cmdBrowseBackup.TabIndex = 34
        Me.cmdBrowseBackup.Text = "Brows&e..."
        '
        'lblBackupFolder
        '
        Me.lblBackupFolder.AutoSize = True
        Me.lblBackupFolder.BackColor = System.Drawing.SystemColors.Control
        Me.lblBackupFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBackupFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBackupFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBackupFolder.Location = New System.Drawing.Point(8, 20)
        Me.lblBackupFolder.Name = "lblBackupFolder"
        Me.lblBackupFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBackupFolder.Size = New System.Drawing.Size(66, 16)
        Me.lblBackupFolder.TabIndex = 32
        Me.lblBackupFolder.Text = "Ba&ckup root:"
        '
        'lblVersionInfo1
        '
        Me.lblVersionInfo1.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersionInfo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersionInfo1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersionInfo1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersionInfo1.Location = New System.Drawing.Point(8, 48)
        Me.lblVersionInfo1.Name = "lblVersionInfo1"
        Me.lblVersionInfo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersionInfo1.Size = New System.Drawing.Size(478, 26)
        Me.lblVersionInfo1.TabIndex = 35
        Me.lblVersionInfo1.Text = "Each backup will maintain the folder structure of the target root within a date-p" & _
            "refixed folder located in the back-up root."
        '
        'fraExportCriteria
        '
        Me.fraExportCriteria.Controls.Add(Me.chkExportModifiedFilesOnly)
        Me.fraExportCriteria.Location = New System.Drawing.Point(16, 80)
        Me.fraExportCriteria.Name = "fraExportCriteria"
        Me.fraExportCriteria.Size = New System.Drawing.Size(159, 48)
        Me.fraExportCriteria.TabIndex = 36
        Me.fraExportCriteria.TabStop = False
        Me.fraExportCriteria.Text = "Export Criteria"
        '
        'chkExportModifiedFilesOnly
        '
        Me.chkExportModifiedFilesOnly.Location = New System.Drawing.Point(8, 16)
        Me.chkExportModifiedFilesOnly.Name = "chkExportModifiedFilesOnly"
        Me.chkExportModifiedFilesOnly.Size = New System.Drawing.Size(149, 24)
        Me.chkExportModifiedFilesOnly.TabIndex = 54
        Me.chkExportModifiedFilesOnly.Text = "Export modified files only"
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.SystemColors.Control
        Me.picLogo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.picLogo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picLogo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picLogo.Location = New System.Drawing.Point(0, 0)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picLogo.Size = New System.Drawing.Size(527, 110)
        Me.picLogo.TabIndex = 5
        Me.picLogo.TabStop = False
        '
        'picNav
        '
        Me.picNav.BackColor = System.Drawing.SystemColors.Control
        Me.picNav.Controls.Add(Me._cmdNav_4)
        Me.picNav.Controls.Add(Me._cmdNav_3)
        Me.picNav.Controls.Add(Me._cmdNav_2)
        Me.picNav.Controls.Add(Me._cmdNav_1)
        Me.picNav.Controls.Add(Me._cmdNav_0)
        Me.picNav.Controls.Add(Me._Line1_1)
        Me.picNav.Controls.Add(Me._Line1_0)
        Me.picNav.Cursor = System.Windows.Forms.Cursors.Default
        Me.picNav.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picNav.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picNav.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picNav.Location = New System.Drawing.Point(0, 410)
        Me.picNav.Name = "picNav"
        Me.picNav.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picNav.Size = New System.Drawing.Size(528, 38)
        Me.picNav.TabIndex = 53
        '
        '_cmdNav_4
        '
        Me._cmdNav_4.BackColor = System.Drawing.SystemColors.Control
        Me._cmdNav_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdNav_4.Enabled = False
        Me._cmdNav_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdNav_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNav.SetIndex(Me._cmdNav_4, CType(4, Short))
        Me._cmdNav_4.Location = New System.Drawing.Point(440, 8)
        Me._cmdNav_4.Name = "_cmdNav_4"
        Me._cmdNav_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdNav_4.Size = New System.Drawing.Size(73, 21)
        Me._cmdNav_4.TabIndex = 1
        Me._cmdNav_4.Tag = "104"
        Me._cmdNav_4.Text = "&Finish"
        '
        '_cmdNav_3
        '
        Me._cmdNav_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdNav_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdNav_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdNav_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNav.SetIndex(Me._cmdNav_3, CType(3, Short))
        Me._cmdNav_3.Location = New System.Drawing.Point(360, 8)
        Me._cmdNav_3.Name = "_cmdNav_3"
        Me._cmdNav_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdNav_3.Size = New System.Drawing.Size(73, 21)
        Me._cmdNav_3.TabIndex = 0
        Me._cmdNav_3.Tag = "103"
        Me._cmdNav_3.Text = "&Next >"
        '
        '_cmdNav_2
        '
        Me._cmdNav_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdNav_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdNav_2.Enabled = False
        Me._cmdNav_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdNav_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNav.SetIndex(Me._cmdNav_2, CType(2, Short))
        Me._cmdNav_2.Location = New System.Drawing.Point(280, 8)
        Me._cmdNav_2.Name = "_cmdNav_2"
        Me._cmdNav_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdNav_2.Size = New System.Drawing.Size(73, 21)
        Me._cmdNav_2.TabIndex = 2
        Me._cmdNav_2.Tag = "102"
        Me._cmdNav_2.Text = "< &Back"
        '
        '_cmdNav_1
        '
        Me._cmdNav_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdNav_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdNav_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cmdNav_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdNav_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNav.SetIndex(Me._cmdNav_1, CType(1, Short))
        Me._cmdNav_1.Location = New System.Drawing.Point(200, 8)
        Me._cmdNav_1.Name = "_cmdNav_1"
        Me._cmdNav_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdNav_1.Size = New System.Drawing.Size(73, 21)
        Me._cmdNav_1.TabIndex = 3
        Me._cmdNav_1.Tag = "101"
        Me._cmdNav_1.Text = "Cancel"
        '
        '_cmdNav_0
        '
        Me._cmdNav_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdNav_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdNav_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdNav_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNav.SetIndex(Me._cmdNav_0, CType(0, Short))
        Me._cmdNav_0.Location = New System.Drawing.Point(16, 8)
        Me._cmdNav_0.Name = "_cmdNav_0"
        Me._cmdNav_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdNav_0.Size = New System.Drawing.Size(73, 21)
        Me._cmdNav_0.TabIndex = 4
        Me._cmdNav_0.Tag = "100"
        Me._cmdNav_0.Text = "&Help"
        '
        '_Line1_1
        '
        Me._Line1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Line1.SetIndex(Me._Line1_1, CType(1, Short))
        Me._Line1_1.Location = New System.Drawing.Point(0, 0)
        Me._Line1_1.Name = "_Line1_1"
        Me._Line1_1.Size = New System.Drawing.Size(534, 1)
        Me._Line1_1.TabIndex = 5
        '
        '_Line1_0
        '
        Me._Line1_0.BackColor = System.Drawing.Color.White
        Me.Line1.SetIndex(Me._Line1_0, CType(0, Short))
        Me._Line1_0.Location = New System.Drawing.Point(0, 1)
        Me._Line1_0.Name = "_Line1_0"
        Me._Line1_0.Size = New System.Drawing.Size(534, 1)
        Me._Line1_0.TabIndex = 6
        '
        '_fraStep_0
        '
        Me._fraStep_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraStep_0.Controls.Add(Me._lblStep_4)
        Me._fraStep_0.Controls.Add(Me._lblStep_0)
        Me._fraStep_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraStep_0.Enabled = False
        Me._fraStep_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraStep_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep.SetIndex(Me._fraStep_0, CType(0, Short))
        Me._fraStep_0.Location = New System.Drawing.Point(0, 112)
        Me._fraStep_0.Name = "_fraStep_0"
        Me._fraStep_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraStep_0.Size = New System.Drawing.Size(532, 295)
        Me._fraStep_0.TabIndex = 6
        Me._fraStep_0.Tag = "1000"
        Me._fraStep_0.Text = "This wizard also allows you to select a Header and Cover page."
        '
        '_lblStep_4
        '
        Me._lblStep_4.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_4.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_4, CType(4, Short))
        Me._lblStep_4.Location = New System.Drawing.Point(16, 52)
        Me._lblStep_4.Name = "_lblStep_4"
        Me._lblStep_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_4.Size = New System.Drawing.Size(472, 29)
        Me._lblStep_4.TabIndex = 8
        Me._lblStep_4.Tag = "1001"
        Me._lblStep_4.Text = "The links between the Activities and Deliverables will be maintained in the publi" & _
            "shed HTML files."
        '
        '_lblStep_0
        '
        Me._lblStep_0.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_0.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_0, CType(0, Short))
        Me._lblStep_0.Location = New System.Drawing.Point(16, 16)
        Me._lblStep_0.Name = "_lblStep_0"
        Me._lblStep_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_0.Size = New System.Drawing.Size(488, 29)
        Me._lblStep_0.TabIndex = 7
        Me._lblStep_0.Tag = "1001"
        Me._lblStep_0.Text = "The Publish to HTML wizard allows the user to export maps from within the multi-m" & _
            "ap to HTML format."
        '
        'frmHTMLWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._cmdNav_1
        Me.ClientSize = New System.Drawing.Size(528, 448)
        Me.ControlBox = False
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.picNav)
        Me.Controls.Add(Me._fraStep_1)
        Me.Controls.Add(Me._fraStep_2)
        Me.Controls.Add(Me._fraStep_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(362, 324)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHTMLWizard"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "10"
        Me.Text = "Publish to HTML Wizard"
        Me._fraStep_2.ResumeLayout(False)
        Me.grpVisio2003.ResumeLayout(False)
        Me.fraMetadata.ResumeLayout(False)
        Me.fraHeaderAndFooter.ResumeLayout(False)
        Me._fraStep_1.ResumeLayout(False)
        Me.fraFileLocations.ResumeLayout(False)
        Me.fraBackUpOption.ResumeLayout(False)
        Me.fraExportCriteria.ResumeLayout(False)
        Me.picNav.ResumeLayout(False)
        Me._fraStep_0.ResumeLayout(False)
        CType(Me.Line1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdNav, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fraStep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblStep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpVisio2003 As System.Windows.Forms.GroupBox
    Friend WithEvents chkUseVisio2002MouseOver As System.Windows.Forms.CheckBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkUseDescriptionMouseOver As System.Windows.Forms.CheckBox
    Friend WithEvents fraExportCriteria As System.Windows.Forms.GroupBox
    Friend WithEvents chkExportModifiedFilesOnly As System.Windows.Forms.CheckBox
End Class
