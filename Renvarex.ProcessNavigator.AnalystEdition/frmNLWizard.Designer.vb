Option Strict Off
Option Explicit On
Partial Friend Class frmNLWizard
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents lstSelectedTopLevelMaps As System.Windows.Forms.ListBox
    Public WithEvents lblSelect1 As System.Windows.Forms.Label
    Public WithEvents lblSelect2 As System.Windows.Forms.Label
    Public WithEvents lblTopLevel As System.Windows.Forms.Label
    Public WithEvents lblDescription As System.Windows.Forms.Label
    Public WithEvents _fraStep_1 As System.Windows.Forms.Panel
    Public WithEvents picTop As System.Windows.Forms.PictureBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNLWizard))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._fraStep_1 = New System.Windows.Forms.Panel
        Me.lstSelectedTopLevelMaps = New System.Windows.Forms.ListBox
        Me.lblSelect1 = New System.Windows.Forms.Label
        Me.lblSelect2 = New System.Windows.Forms.Label
        Me.lblTopLevel = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.picTop = New System.Windows.Forms.PictureBox
        Me._fraStep_2 = New System.Windows.Forms.Panel
        Me.txtPage = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.lblPage = New System.Windows.Forms.Label
        Me.lblFile = New System.Windows.Forms.Label
        Me.lblSelectMapPages = New System.Windows.Forms.Label
        Me.picNav = New System.Windows.Forms.Panel
        Me._cmdNav_4 = New System.Windows.Forms.Button
        Me._cmdNav_3 = New System.Windows.Forms.Button
        Me._cmdNav_2 = New System.Windows.Forms.Button
        Me._cmdNav_1 = New System.Windows.Forms.Button
        Me._cmdNav_0 = New System.Windows.Forms.Button
        Me._Line1_1 = New System.Windows.Forms.Label
        Me._Line1_0 = New System.Windows.Forms.Label
        Me._fraStep_0 = New System.Windows.Forms.Panel
        Me.lblNumber4 = New System.Windows.Forms.Label
        Me.lblNumber3 = New System.Windows.Forms.Label
        Me.lblNumber2 = New System.Windows.Forms.Label
        Me.lblNumber1 = New System.Windows.Forms.Label
        Me.lblOverview6 = New System.Windows.Forms.Label
        Me.lblOverview4 = New System.Windows.Forms.Label
        Me.lblOverview3 = New System.Windows.Forms.Label
        Me.lblOverview2 = New System.Windows.Forms.Label
        Me.lblOverview1 = New System.Windows.Forms.Label
        Me.Line1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.cmdNav = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraStep = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me._fraStep_1.SuspendLayout()
        CType(Me.picTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._fraStep_2.SuspendLayout()
        Me.picNav.SuspendLayout()
        Me._fraStep_0.SuspendLayout()
        CType(Me.Line1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdNav, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fraStep, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_fraStep_1
        '
        Me._fraStep_1.BackColor = System.Drawing.SystemColors.Control
        Me._fraStep_1.Controls.Add(Me.lstSelectedTopLevelMaps)
        Me._fraStep_1.Controls.Add(Me.lblSelect1)
        Me._fraStep_1.Controls.Add(Me.lblSelect2)
        Me._fraStep_1.Controls.Add(Me.lblTopLevel)
        Me._fraStep_1.Controls.Add(Me.lblDescription)
        Me._fraStep_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraStep_1.Enabled = False
        Me._fraStep_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraStep_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep.SetIndex(Me._fraStep_1, CType(1, Short))
        Me._fraStep_1.Location = New System.Drawing.Point(-666, 112)
        Me._fraStep_1.Name = "_fraStep_1"
        Me._fraStep_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraStep_1.Size = New System.Drawing.Size(533, 295)
        Me._fraStep_1.TabIndex = 17
        Me._fraStep_1.Tag = "2000"
        Me._fraStep_1.Text = "Select Top Level Map Pages"
        '
        'lstSelectedTopLevelMaps
        '
        Me.lstSelectedTopLevelMaps.BackColor = System.Drawing.SystemColors.Window
        Me.lstSelectedTopLevelMaps.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSelectedTopLevelMaps.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSelectedTopLevelMaps.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSelectedTopLevelMaps.HorizontalScrollbar = True
        Me.lstSelectedTopLevelMaps.ItemHeight = 14
        Me.lstSelectedTopLevelMaps.Items.AddRange(New Object() {"lstSelectedTopLevelMaps"})
        Me.lstSelectedTopLevelMaps.Location = New System.Drawing.Point(160, 80)
        Me.lstSelectedTopLevelMaps.Name = "lstSelectedTopLevelMaps"
        Me.lstSelectedTopLevelMaps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSelectedTopLevelMaps.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSelectedTopLevelMaps.Size = New System.Drawing.Size(353, 186)
        Me.lstSelectedTopLevelMaps.TabIndex = 5
        '
        'lblSelect1
        '
        Me.lblSelect1.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelect1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSelect1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelect1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelect1.Location = New System.Drawing.Point(24, 80)
        Me.lblSelect1.Name = "lblSelect1"
        Me.lblSelect1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSelect1.Size = New System.Drawing.Size(117, 45)
        Me.lblSelect1.TabIndex = 25
        Me.lblSelect1.Text = "To select multiple pages hold Ctrl and click each page"
        '
        'lblSelect2
        '
        Me.lblSelect2.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelect2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSelect2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelect2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelect2.Location = New System.Drawing.Point(24, 128)
        Me.lblSelect2.Name = "lblSelect2"
        Me.lblSelect2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSelect2.Size = New System.Drawing.Size(116, 53)
        Me.lblSelect2.TabIndex = 24
        Me.lblSelect2.Text = "To select a range of pages hold Shift and click on the first and last pages"
        '
        'lblTopLevel
        '
        Me.lblTopLevel.AutoSize = True
        Me.lblTopLevel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTopLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTopLevel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTopLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTopLevel.Location = New System.Drawing.Point(160, 56)
        Me.lblTopLevel.Name = "lblTopLevel"
        Me.lblTopLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTopLevel.Size = New System.Drawing.Size(82, 14)
        Me.lblTopLevel.TabIndex = 23
        Me.lblTopLevel.Text = "Top Level Maps"
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDescription.Location = New System.Drawing.Point(16, 16)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDescription.Size = New System.Drawing.Size(267, 14)
        Me.lblDescription.TabIndex = 18
        Me.lblDescription.Text = "Select the pages you wish to include on the next level"
        '
        'picTop
        '
        Me.picTop.BackColor = System.Drawing.SystemColors.Control
        Me.picTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.picTop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picTop.Location = New System.Drawing.Point(0, 0)
        Me.picTop.Name = "picTop"
        Me.picTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picTop.Size = New System.Drawing.Size(527, 110)
        Me.picTop.TabIndex = 22
        Me.picTop.TabStop = False
        '
        '_fraStep_2
        '
        Me._fraStep_2.BackColor = System.Drawing.SystemColors.Control
        Me._fraStep_2.Controls.Add(Me.txtPage)
        Me._fraStep_2.Controls.Add(Me.cmdBrowse)
        Me._fraStep_2.Controls.Add(Me.txtFile)
        Me._fraStep_2.Controls.Add(Me.lblPage)
        Me._fraStep_2.Controls.Add(Me.lblFile)
        Me._fraStep_2.Controls.Add(Me.lblSelectMapPages)
        Me._fraStep_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraStep_2.Enabled = False
        Me._fraStep_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraStep_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep.SetIndex(Me._fraStep_2, CType(2, Short))
        Me._fraStep_2.Location = New System.Drawing.Point(-666, 112)
        Me._fraStep_2.Name = "_fraStep_2"
        Me._fraStep_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraStep_2.Size = New System.Drawing.Size(533, 295)
        Me._fraStep_2.TabIndex = 19
        Me._fraStep_2.Text = "Browse for file to save into"
        '
        'txtPage
        '
        Me.txtPage.AcceptsReturn = True
        Me.txtPage.BackColor = System.Drawing.SystemColors.Window
        Me.txtPage.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPage.Location = New System.Drawing.Point(16, 112)
        Me.txtPage.MaxLength = 0
        Me.txtPage.Name = "txtPage"
        Me.txtPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPage.Size = New System.Drawing.Size(185, 20)
        Me.txtPage.TabIndex = 10
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(432, 64)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(73, 21)
        Me.cmdBrowse.TabIndex = 8
        Me.cmdBrowse.Text = "B&rowse..."
        Me.cmdBrowse.UseVisualStyleBackColor = False
        '
        'txtFile
        '
        Me.txtFile.AcceptsReturn = True
        Me.txtFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFile.Location = New System.Drawing.Point(16, 64)
        Me.txtFile.MaxLength = 0
        Me.txtFile.Name = "txtFile"
        Me.txtFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFile.Size = New System.Drawing.Size(401, 20)
        Me.txtFile.TabIndex = 7
        '
        'lblPage
        '
        Me.lblPage.AutoSize = True
        Me.lblPage.BackColor = System.Drawing.SystemColors.Control
        Me.lblPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPage.Location = New System.Drawing.Point(16, 96)
        Me.lblPage.Name = "lblPage"
        Me.lblPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPage.Size = New System.Drawing.Size(31, 14)
        Me.lblPage.TabIndex = 9
        Me.lblPage.Text = "Page"
        '
        'lblFile
        '
        Me.lblFile.AutoSize = True
        Me.lblFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFile.Location = New System.Drawing.Point(16, 48)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFile.Size = New System.Drawing.Size(23, 14)
        Me.lblFile.TabIndex = 6
        Me.lblFile.Text = "File"
        '
        'lblSelectMapPages
        '
        Me.lblSelectMapPages.AutoSize = True
        Me.lblSelectMapPages.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectMapPages.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSelectMapPages.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectMapPages.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelectMapPages.Location = New System.Drawing.Point(16, 16)
        Me.lblSelectMapPages.Name = "lblSelectMapPages"
        Me.lblSelectMapPages.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSelectMapPages.Size = New System.Drawing.Size(316, 14)
        Me.lblSelectMapPages.TabIndex = 20
        Me.lblSelectMapPages.Text = "Select the file and page name to be used to create the next level"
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
        Me.picNav.Size = New System.Drawing.Size(527, 38)
        Me.picNav.TabIndex = 21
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
        Me._cmdNav_4.TabIndex = 64
        Me._cmdNav_4.Tag = "104"
        Me._cmdNav_4.Text = "&Finish"
        Me._cmdNav_4.UseVisualStyleBackColor = False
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
        Me._cmdNav_3.TabIndex = 63
        Me._cmdNav_3.Tag = "103"
        Me._cmdNav_3.Text = "&Next >"
        Me._cmdNav_3.UseVisualStyleBackColor = False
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
        Me._cmdNav_2.TabIndex = 62
        Me._cmdNav_2.Tag = "102"
        Me._cmdNav_2.Text = "< &Back"
        Me._cmdNav_2.UseVisualStyleBackColor = False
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
        Me._cmdNav_1.TabIndex = 61
        Me._cmdNav_1.Tag = "101"
        Me._cmdNav_1.Text = "Cancel"
        Me._cmdNav_1.UseVisualStyleBackColor = False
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
        Me._cmdNav_0.TabIndex = 60
        Me._cmdNav_0.Tag = "100"
        Me._cmdNav_0.Text = "&Help"
        Me._cmdNav_0.UseVisualStyleBackColor = False
        '
        '_Line1_1
        '
        Me._Line1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Line1.SetIndex(Me._Line1_1, CType(1, Short))
        Me._Line1_1.Location = New System.Drawing.Point(-1, 0)
        Me._Line1_1.Name = "_Line1_1"
        Me._Line1_1.Size = New System.Drawing.Size(535, 1)
        Me._Line1_1.TabIndex = 5
        '
        '_Line1_0
        '
        Me._Line1_0.BackColor = System.Drawing.Color.White
        Me.Line1.SetIndex(Me._Line1_0, CType(0, Short))
        Me._Line1_0.Location = New System.Drawing.Point(-1, 2)
        Me._Line1_0.Name = "_Line1_0"
        Me._Line1_0.Size = New System.Drawing.Size(535, 1)
        Me._Line1_0.TabIndex = 6
        '
        '_fraStep_0
        '
        Me._fraStep_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraStep_0.Controls.Add(Me.lblNumber4)
        Me._fraStep_0.Controls.Add(Me.lblNumber3)
        Me._fraStep_0.Controls.Add(Me.lblNumber2)
        Me._fraStep_0.Controls.Add(Me.lblNumber1)
        Me._fraStep_0.Controls.Add(Me.lblOverview6)
        Me._fraStep_0.Controls.Add(Me.lblOverview4)
        Me._fraStep_0.Controls.Add(Me.lblOverview3)
        Me._fraStep_0.Controls.Add(Me.lblOverview2)
        Me._fraStep_0.Controls.Add(Me.lblOverview1)
        Me._fraStep_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraStep_0.Enabled = False
        Me._fraStep_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraStep_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep.SetIndex(Me._fraStep_0, CType(0, Short))
        Me._fraStep_0.Location = New System.Drawing.Point(0, 112)
        Me._fraStep_0.Name = "_fraStep_0"
        Me._fraStep_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraStep_0.Size = New System.Drawing.Size(527, 295)
        Me._fraStep_0.TabIndex = 11
        Me._fraStep_0.Tag = "1000"
        Me._fraStep_0.Text = "Overview"
        '
        'lblNumber4
        '
        Me.lblNumber4.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumber4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumber4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumber4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumber4.Location = New System.Drawing.Point(16, 240)
        Me.lblNumber4.Name = "lblNumber4"
        Me.lblNumber4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumber4.Size = New System.Drawing.Size(9, 25)
        Me.lblNumber4.TabIndex = 29
        Me.lblNumber4.Text = "R"
        '
        'lblNumber3
        '
        Me.lblNumber3.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumber3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumber3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumber3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumber3.Location = New System.Drawing.Point(16, 216)
        Me.lblNumber3.Name = "lblNumber3"
        Me.lblNumber3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumber3.Size = New System.Drawing.Size(9, 25)
        Me.lblNumber3.TabIndex = 28
        Me.lblNumber3.Text = "R"
        '
        'lblNumber2
        '
        Me.lblNumber2.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumber2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumber2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumber2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumber2.Location = New System.Drawing.Point(16, 136)
        Me.lblNumber2.Name = "lblNumber2"
        Me.lblNumber2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumber2.Size = New System.Drawing.Size(9, 49)
        Me.lblNumber2.TabIndex = 27
        Me.lblNumber2.Text = "R"
        '
        'lblNumber1
        '
        Me.lblNumber1.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumber1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumber1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumber1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumber1.Location = New System.Drawing.Point(16, 56)
        Me.lblNumber1.Name = "lblNumber1"
        Me.lblNumber1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumber1.Size = New System.Drawing.Size(9, 33)
        Me.lblNumber1.TabIndex = 26
        Me.lblNumber1.Text = "R"
        '
        'lblOverview6
        '
        Me.lblOverview6.AutoSize = True
        Me.lblOverview6.BackColor = System.Drawing.Color.Transparent
        Me.lblOverview6.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOverview6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOverview6.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblOverview6.Location = New System.Drawing.Point(35, 240)
        Me.lblOverview6.Name = "lblOverview6"
        Me.lblOverview6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOverview6.Size = New System.Drawing.Size(71, 14)
        Me.lblOverview6.TabIndex = 16
        Me.lblOverview6.Tag = "1001"
        Me.lblOverview6.Text = "Resource file"
        '
        'lblOverview4
        '
        Me.lblOverview4.AutoSize = True
        Me.lblOverview4.BackColor = System.Drawing.Color.Transparent
        Me.lblOverview4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOverview4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOverview4.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblOverview4.Location = New System.Drawing.Point(35, 216)
        Me.lblOverview4.Name = "lblOverview4"
        Me.lblOverview4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOverview4.Size = New System.Drawing.Size(71, 14)
        Me.lblOverview4.TabIndex = 15
        Me.lblOverview4.Tag = "1001"
        Me.lblOverview4.Text = "Resource file"
        '
        'lblOverview3
        '
        Me.lblOverview3.BackColor = System.Drawing.Color.Transparent
        Me.lblOverview3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOverview3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOverview3.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblOverview3.Location = New System.Drawing.Point(35, 136)
        Me.lblOverview3.Name = "lblOverview3"
        Me.lblOverview3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOverview3.Size = New System.Drawing.Size(477, 77)
        Me.lblOverview3.TabIndex = 14
        Me.lblOverview3.Tag = "1001"
        Me.lblOverview3.Text = "Resource file"
        '
        'lblOverview2
        '
        Me.lblOverview2.BackColor = System.Drawing.Color.Transparent
        Me.lblOverview2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOverview2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOverview2.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblOverview2.Location = New System.Drawing.Point(35, 56)
        Me.lblOverview2.Name = "lblOverview2"
        Me.lblOverview2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOverview2.Size = New System.Drawing.Size(477, 75)
        Me.lblOverview2.TabIndex = 13
        Me.lblOverview2.Tag = "1001"
        Me.lblOverview2.Text = "Read from resource file"
        '
        'lblOverview1
        '
        Me.lblOverview1.BackColor = System.Drawing.Color.Transparent
        Me.lblOverview1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOverview1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOverview1.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblOverview1.Location = New System.Drawing.Point(16, 16)
        Me.lblOverview1.Name = "lblOverview1"
        Me.lblOverview1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOverview1.Size = New System.Drawing.Size(496, 37)
        Me.lblOverview1.TabIndex = 12
        Me.lblOverview1.Tag = "1001"
        Me.lblOverview1.Text = "Resource file"
        '
        'Line1
        '
        '
        'frmNLWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._cmdNav_1
        Me.ClientSize = New System.Drawing.Size(527, 448)
        Me.ControlBox = False
        Me.Controls.Add(Me._fraStep_1)
        Me.Controls.Add(Me.picTop)
        Me.Controls.Add(Me._fraStep_2)
        Me.Controls.Add(Me.picNav)
        Me.Controls.Add(Me._fraStep_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(328, 323)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNLWizard"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "10"
        Me.Text = "Generate Next Level Wizard"
        Me._fraStep_1.ResumeLayout(False)
        Me._fraStep_1.PerformLayout()
        CType(Me.picTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me._fraStep_2.ResumeLayout(False)
        Me._fraStep_2.PerformLayout()
        Me.picNav.ResumeLayout(False)
        Me._fraStep_0.ResumeLayout(False)
        Me._fraStep_0.PerformLayout()
        CType(Me.Line1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdNav, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fraStep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents txtPage As System.Windows.Forms.TextBox
	Public WithEvents cmdBrowse As System.Windows.Forms.Button
	Public WithEvents txtFile As System.Windows.Forms.TextBox
	Public WithEvents lblPage As System.Windows.Forms.Label
	Public WithEvents lblFile As System.Windows.Forms.Label
    Public WithEvents lblSelectMapPages As System.Windows.Forms.Label
    Public WithEvents _fraStep_2 As System.Windows.Forms.Panel
	Public WithEvents _cmdNav_4 As System.Windows.Forms.Button
	Public WithEvents _cmdNav_3 As System.Windows.Forms.Button
	Public WithEvents _cmdNav_2 As System.Windows.Forms.Button
	Public WithEvents _cmdNav_1 As System.Windows.Forms.Button
	Public WithEvents _cmdNav_0 As System.Windows.Forms.Button
	Public WithEvents _Line1_1 As System.Windows.Forms.Label
	Public WithEvents _Line1_0 As System.Windows.Forms.Label
    Public WithEvents picNav As System.Windows.Forms.Panel
    Public WithEvents lblNumber4 As System.Windows.Forms.Label
    Public WithEvents lblNumber3 As System.Windows.Forms.Label
    Public WithEvents lblNumber2 As System.Windows.Forms.Label
    Public WithEvents lblNumber1 As System.Windows.Forms.Label
    Public WithEvents lblOverview6 As System.Windows.Forms.Label
    Public WithEvents lblOverview4 As System.Windows.Forms.Label
    Public WithEvents lblOverview3 As System.Windows.Forms.Label
    Public WithEvents lblOverview2 As System.Windows.Forms.Label
    Public WithEvents lblOverview1 As System.Windows.Forms.Label
    Public WithEvents _fraStep_0 As System.Windows.Forms.Panel
    Public WithEvents Line1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents cmdNav As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents fraStep As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
#End Region 
End Class
