<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabaseWizard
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
	Public WithEvents picLogo As System.Windows.Forms.PictureBox
	Public WithEvents txtTableNode As System.Windows.Forms.TextBox
    Public WithEvents txtTableDeliverable As System.Windows.Forms.TextBox
    Public WithEvents txtTableInput As System.Windows.Forms.TextBox
    Public WithEvents txtTableOutput As System.Windows.Forms.TextBox
    Public WithEvents txtTableActivity As System.Windows.Forms.TextBox
	Public WithEvents lblDefaultNode As System.Windows.Forms.Label
	Public WithEvents lblNode As System.Windows.Forms.Label
	Public WithEvents lblTableNameInfo As System.Windows.Forms.Label
	Public WithEvents lbldefaultNames As System.Windows.Forms.Label
    Public WithEvents lblProcessObjects As System.Windows.Forms.Label
	Public WithEvents lblTableNames As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents _fraStep_2 As System.Windows.Forms.Panel
    Public WithEvents _optBackupFailed_2 As System.Windows.Forms.RadioButton
    Public WithEvents _optBackupFailed_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optBackupFailed_0 As System.Windows.Forms.RadioButton
    Public WithEvents fmeFail As System.Windows.Forms.GroupBox
    Public WithEvents txtBackUpFolder As System.Windows.Forms.TextBox
    Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents chkUsePrefix As System.Windows.Forms.CheckBox
    Public WithEvents lblBackUp As System.Windows.Forms.Label
    Public WithEvents _fraStep_3 As System.Windows.Forms.Panel
    Public WithEvents cmdBrowseFileName As System.Windows.Forms.Button
    Public WithEvents txtDatabaseFileName As System.Windows.Forms.TextBox
    Public WithEvents lblDatabaseName As System.Windows.Forms.Label
    Public WithEvents lblVersionInfo As System.Windows.Forms.Label
    Public WithEvents _fraStep_1 As System.Windows.Forms.Panel
    Public WithEvents _cmdNav_4 As System.Windows.Forms.Button
    Public WithEvents _cmdNav_3 As System.Windows.Forms.Button
    Public WithEvents _cmdNav_2 As System.Windows.Forms.Button
    Public WithEvents _cmdNav_1 As System.Windows.Forms.Button
    Public WithEvents _cmdNav_0 As System.Windows.Forms.Button
    Public WithEvents _Line1_1 As System.Windows.Forms.Label
    Public WithEvents _Line1_0 As System.Windows.Forms.Label
    Public WithEvents picNav As System.Windows.Forms.Panel
    Public WithEvents _lblStep_8 As System.Windows.Forms.Label
    Public WithEvents _lblStep_15 As System.Windows.Forms.Label
    Public WithEvents _lblStep_14 As System.Windows.Forms.Label
    Public WithEvents _lblStep_4 As System.Windows.Forms.Label
    Public WithEvents _lblStep_3 As System.Windows.Forms.Label
    Public WithEvents _lblStep_2 As System.Windows.Forms.Label
    Public WithEvents _lblStep_1 As System.Windows.Forms.Label
    Public WithEvents _lblStep_10 As System.Windows.Forms.Label
    Public WithEvents _lblStep_13 As System.Windows.Forms.Label
    Public WithEvents _lblStep_0 As System.Windows.Forms.Label
    Public WithEvents _fraStep_0 As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Public WithEvents cmdNav As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents fraStep As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents lblStep As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents optBackupFailed As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatabaseWizard))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtBackUpFolder = New System.Windows.Forms.TextBox
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me._fraStep_2 = New System.Windows.Forms.Panel
        Me.txtTableNode = New System.Windows.Forms.TextBox
        Me.txtTableDeliverable = New System.Windows.Forms.TextBox
        Me.txtTableInput = New System.Windows.Forms.TextBox
        Me.txtTableOutput = New System.Windows.Forms.TextBox
        Me.txtTableActivity = New System.Windows.Forms.TextBox
        Me.lblDefaultNode = New System.Windows.Forms.Label
        Me.lblNode = New System.Windows.Forms.Label
        Me.lblTableNameInfo = New System.Windows.Forms.Label
        Me.lbldefaultNames = New System.Windows.Forms.Label
        Me.lblProcessObjects = New System.Windows.Forms.Label
        Me.lblTableNames = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me._fraStep_3 = New System.Windows.Forms.Panel
        Me.fmeFail = New System.Windows.Forms.GroupBox
        Me._optBackupFailed_2 = New System.Windows.Forms.RadioButton
        Me._optBackupFailed_1 = New System.Windows.Forms.RadioButton
        Me._optBackupFailed_0 = New System.Windows.Forms.RadioButton
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.chkUsePrefix = New System.Windows.Forms.CheckBox
        Me.lblBackUp = New System.Windows.Forms.Label
        Me._fraStep_1 = New System.Windows.Forms.Panel
        Me.cmdBrowseFileName = New System.Windows.Forms.Button
        Me.txtDatabaseFileName = New System.Windows.Forms.TextBox
        Me.lblDatabaseName = New System.Windows.Forms.Label
        Me.lblVersionInfo = New System.Windows.Forms.Label
        Me.picNav = New System.Windows.Forms.Panel
        Me._cmdNav_4 = New System.Windows.Forms.Button
        Me._cmdNav_3 = New System.Windows.Forms.Button
        Me._cmdNav_2 = New System.Windows.Forms.Button
        Me._cmdNav_1 = New System.Windows.Forms.Button
        Me._cmdNav_0 = New System.Windows.Forms.Button
        Me._Line1_1 = New System.Windows.Forms.Label
        Me._Line1_0 = New System.Windows.Forms.Label
        Me._fraStep_0 = New System.Windows.Forms.Panel
        Me._lblStep_8 = New System.Windows.Forms.Label
        Me._lblStep_15 = New System.Windows.Forms.Label
        Me._lblStep_14 = New System.Windows.Forms.Label
        Me._lblStep_4 = New System.Windows.Forms.Label
        Me._lblStep_3 = New System.Windows.Forms.Label
        Me._lblStep_2 = New System.Windows.Forms.Label
        Me._lblStep_1 = New System.Windows.Forms.Label
        Me._lblStep_10 = New System.Windows.Forms.Label
        Me._lblStep_13 = New System.Windows.Forms.Label
        Me._lblStep_0 = New System.Windows.Forms.Label
        Me.cmdNav = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraStep = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.lblStep = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.optBackupFailed = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._fraStep_2.SuspendLayout()
        Me._fraStep_3.SuspendLayout()
        Me.fmeFail.SuspendLayout()
        Me._fraStep_1.SuspendLayout()
        Me.picNav.SuspendLayout()
        Me._fraStep_0.SuspendLayout()
        CType(Me.cmdNav, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fraStep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblStep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optBackupFailed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtBackUpFolder
        '
        Me.txtBackUpFolder.AcceptsReturn = True
        Me.txtBackUpFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtBackUpFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBackUpFolder.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBackUpFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBackUpFolder.Location = New System.Drawing.Point(120, 34)
        Me.txtBackUpFolder.MaxLength = 0
        Me.txtBackUpFolder.Name = "txtBackUpFolder"
        Me.txtBackUpFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBackUpFolder.Size = New System.Drawing.Size(305, 20)
        Me.txtBackUpFolder.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.txtBackUpFolder, "Browse to select")
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.SystemColors.Control
        Me.picLogo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.picLogo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picLogo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picLogo.Location = New System.Drawing.Point(0, 0)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picLogo.Size = New System.Drawing.Size(527, 110)
        Me.picLogo.TabIndex = 32
        Me.picLogo.TabStop = False
        '
        '_fraStep_2
        '
        Me._fraStep_2.BackColor = System.Drawing.SystemColors.Control
        Me._fraStep_2.Controls.Add(Me.txtTableNode)
        Me._fraStep_2.Controls.Add(Me.txtTableDeliverable)
        Me._fraStep_2.Controls.Add(Me.txtTableInput)
        Me._fraStep_2.Controls.Add(Me.txtTableOutput)
        Me._fraStep_2.Controls.Add(Me.txtTableActivity)
        Me._fraStep_2.Controls.Add(Me.lblDefaultNode)
        Me._fraStep_2.Controls.Add(Me.lblNode)
        Me._fraStep_2.Controls.Add(Me.lblTableNameInfo)
        Me._fraStep_2.Controls.Add(Me.lbldefaultNames)
        Me._fraStep_2.Controls.Add(Me.lblProcessObjects)
        Me._fraStep_2.Controls.Add(Me.lblTableNames)
        Me._fraStep_2.Controls.Add(Me.Label1)
        Me._fraStep_2.Controls.Add(Me.Label5)
        Me._fraStep_2.Controls.Add(Me.Label6)
        Me._fraStep_2.Controls.Add(Me.Label10)
        Me._fraStep_2.Controls.Add(Me.Label11)
        Me._fraStep_2.Controls.Add(Me.Label13)
        Me._fraStep_2.Controls.Add(Me.Label3)
        Me._fraStep_2.Controls.Add(Me.Label8)
        Me._fraStep_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraStep_2.Enabled = False
        Me._fraStep_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraStep_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep.SetIndex(Me._fraStep_2, CType(2, Short))
        Me._fraStep_2.Location = New System.Drawing.Point(-32768, 112)
        Me._fraStep_2.Name = "_fraStep_2"
        Me._fraStep_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraStep_2.Size = New System.Drawing.Size(537, 295)
        Me._fraStep_2.TabIndex = 31
        Me._fraStep_2.Text = "Additional information"
        '
        'txtTableNode
        '
        Me.txtTableNode.AcceptsReturn = True
        Me.txtTableNode.BackColor = System.Drawing.SystemColors.Window
        Me.txtTableNode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTableNode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTableNode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTableNode.Location = New System.Drawing.Point(118, 130)
        Me.txtTableNode.MaxLength = 0
        Me.txtTableNode.Name = "txtTableNode"
        Me.txtTableNode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTableNode.Size = New System.Drawing.Size(281, 20)
        Me.txtTableNode.TabIndex = 14
        '
        'txtTableDeliverable
        '
        Me.txtTableDeliverable.AcceptsReturn = True
        Me.txtTableDeliverable.BackColor = System.Drawing.SystemColors.Window
        Me.txtTableDeliverable.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTableDeliverable.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTableDeliverable.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTableDeliverable.Location = New System.Drawing.Point(118, 96)
        Me.txtTableDeliverable.MaxLength = 0
        Me.txtTableDeliverable.Name = "txtTableDeliverable"
        Me.txtTableDeliverable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTableDeliverable.Size = New System.Drawing.Size(281, 20)
        Me.txtTableDeliverable.TabIndex = 12
        '
        'txtTableInput
        '
        Me.txtTableInput.AcceptsReturn = True
        Me.txtTableInput.BackColor = System.Drawing.SystemColors.Window
        Me.txtTableInput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTableInput.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTableInput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTableInput.Location = New System.Drawing.Point(118, 164)
        Me.txtTableInput.MaxLength = 0
        Me.txtTableInput.Name = "txtTableInput"
        Me.txtTableInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTableInput.Size = New System.Drawing.Size(281, 20)
        Me.txtTableInput.TabIndex = 16
        '
        'txtTableOutput
        '
        Me.txtTableOutput.AcceptsReturn = True
        Me.txtTableOutput.BackColor = System.Drawing.SystemColors.Window
        Me.txtTableOutput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTableOutput.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTableOutput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTableOutput.Location = New System.Drawing.Point(118, 198)
        Me.txtTableOutput.MaxLength = 0
        Me.txtTableOutput.Name = "txtTableOutput"
        Me.txtTableOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTableOutput.Size = New System.Drawing.Size(281, 20)
        Me.txtTableOutput.TabIndex = 18
        '
        'txtTableActivity
        '
        Me.txtTableActivity.AcceptsReturn = True
        Me.txtTableActivity.BackColor = System.Drawing.SystemColors.Window
        Me.txtTableActivity.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTableActivity.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTableActivity.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTableActivity.Location = New System.Drawing.Point(118, 62)
        Me.txtTableActivity.MaxLength = 0
        Me.txtTableActivity.Name = "txtTableActivity"
        Me.txtTableActivity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTableActivity.Size = New System.Drawing.Size(281, 20)
        Me.txtTableActivity.TabIndex = 10
        '
        'lblDefaultNode
        '
        Me.lblDefaultNode.AutoSize = True
        Me.lblDefaultNode.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultNode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultNode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultNode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultNode.Location = New System.Drawing.Point(422, 134)
        Me.lblDefaultNode.Name = "lblDefaultNode"
        Me.lblDefaultNode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultNode.Size = New System.Drawing.Size(43, 14)
        Me.lblDefaultNode.TabIndex = 54
        Me.lblDefaultNode.Text = "tblNode"
        '
        'lblNode
        '
        Me.lblNode.AutoSize = True
        Me.lblNode.BackColor = System.Drawing.SystemColors.Control
        Me.lblNode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNode.Location = New System.Drawing.Point(16, 134)
        Me.lblNode.Name = "lblNode"
        Me.lblNode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNode.Size = New System.Drawing.Size(35, 14)
        Me.lblNode.TabIndex = 13
        Me.lblNode.Text = "Nod&e:"
        '
        'lblTableNameInfo
        '
        Me.lblTableNameInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblTableNameInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTableNameInfo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTableNameInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTableNameInfo.Location = New System.Drawing.Point(16, 248)
        Me.lblTableNameInfo.Name = "lblTableNameInfo"
        Me.lblTableNameInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTableNameInfo.Size = New System.Drawing.Size(481, 33)
        Me.lblTableNameInfo.TabIndex = 51
        Me.lblTableNameInfo.Text = "Specify new table names if you want to customise the database structure (default " & _
            "values are shown in the default table name column)."
        '
        'lbldefaultNames
        '
        Me.lbldefaultNames.BackColor = System.Drawing.SystemColors.Control
        Me.lbldefaultNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbldefaultNames.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldefaultNames.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbldefaultNames.Location = New System.Drawing.Point(422, 24)
        Me.lbldefaultNames.Name = "lbldefaultNames"
        Me.lbldefaultNames.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbldefaultNames.Size = New System.Drawing.Size(98, 13)
        Me.lbldefaultNames.TabIndex = 50
        Me.lbldefaultNames.Text = "Default table name"
        '
        'lblProcessObjects
        '
        Me.lblProcessObjects.BackColor = System.Drawing.SystemColors.Control
        Me.lblProcessObjects.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcessObjects.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcessObjects.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProcessObjects.Location = New System.Drawing.Point(16, 24)
        Me.lblProcessObjects.Name = "lblProcessObjects"
        Me.lblProcessObjects.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcessObjects.Size = New System.Drawing.Size(80, 13)
        Me.lblProcessObjects.TabIndex = 49
        Me.lblProcessObjects.Text = "Process Object"
        '
        'lblTableNames
        '
        Me.lblTableNames.AutoSize = True
        Me.lblTableNames.BackColor = System.Drawing.SystemColors.Control
        Me.lblTableNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTableNames.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTableNames.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTableNames.Location = New System.Drawing.Point(118, 24)
        Me.lblTableNames.Name = "lblTableNames"
        Me.lblTableNames.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTableNames.Size = New System.Drawing.Size(108, 14)
        Me.lblTableNames.TabIndex = 48
        Me.lblTableNames.Text = "Database table name"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(16, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(63, 14)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "&Deliverable:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(16, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(33, 14)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "&Input:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(16, 202)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(42, 14)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "&Output:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(422, 202)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(50, 14)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "tblOutput"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(422, 168)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(41, 14)
        Me.Label11.TabIndex = 46
        Me.Label11.Text = "tblInput"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(422, 100)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(71, 14)
        Me.Label13.TabIndex = 45
        Me.Label13.Text = "tblDeliverable"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(16, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(46, 14)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "&Activity:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(422, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(54, 14)
        Me.Label8.TabIndex = 44
        Me.Label8.Text = "tblActivity"
        '
        '_fraStep_3
        '
        Me._fraStep_3.BackColor = System.Drawing.SystemColors.Control
        Me._fraStep_3.Controls.Add(Me.fmeFail)
        Me._fraStep_3.Controls.Add(Me.txtBackUpFolder)
        Me._fraStep_3.Controls.Add(Me.cmdBrowse)
        Me._fraStep_3.Controls.Add(Me.chkUsePrefix)
        Me._fraStep_3.Controls.Add(Me.lblBackUp)
        Me._fraStep_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraStep_3.Enabled = False
        Me._fraStep_3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraStep_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep.SetIndex(Me._fraStep_3, CType(3, Short))
        Me._fraStep_3.Location = New System.Drawing.Point(0, 112)
        Me._fraStep_3.Name = "_fraStep_3"
        Me._fraStep_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraStep_3.Size = New System.Drawing.Size(532, 295)
        Me._fraStep_3.TabIndex = 30
        Me._fraStep_3.Tag = "2002"
        Me._fraStep_3.Text = "Finish Screen"
        '
        'fmeFail
        '
        Me.fmeFail.BackColor = System.Drawing.SystemColors.Control
        Me.fmeFail.Controls.Add(Me._optBackupFailed_2)
        Me.fmeFail.Controls.Add(Me._optBackupFailed_1)
        Me.fmeFail.Controls.Add(Me._optBackupFailed_0)
        Me.fmeFail.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fmeFail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fmeFail.Location = New System.Drawing.Point(16, 128)
        Me.fmeFail.Name = "fmeFail"
        Me.fmeFail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fmeFail.Size = New System.Drawing.Size(169, 137)
        Me.fmeFail.TabIndex = 52
        Me.fmeFail.TabStop = False
        Me.fmeFail.Tag = "0"
        Me.fmeFail.Text = "If backup fails"
        '
        '_optBackupFailed_2
        '
        Me._optBackupFailed_2.BackColor = System.Drawing.SystemColors.Control
        Me._optBackupFailed_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optBackupFailed_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optBackupFailed_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optBackupFailed.SetIndex(Me._optBackupFailed_2, CType(2, Short))
        Me._optBackupFailed_2.Location = New System.Drawing.Point(16, 96)
        Me._optBackupFailed_2.Name = "_optBackupFailed_2"
        Me._optBackupFailed_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optBackupFailed_2.Size = New System.Drawing.Size(121, 25)
        Me._optBackupFailed_2.TabIndex = 25
        Me._optBackupFailed_2.TabStop = True
        Me._optBackupFailed_2.Tag = "2"
        Me._optBackupFailed_2.Text = "Prompt"
        Me._optBackupFailed_2.UseVisualStyleBackColor = False
        '
        '_optBackupFailed_1
        '
        Me._optBackupFailed_1.BackColor = System.Drawing.SystemColors.Control
        Me._optBackupFailed_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optBackupFailed_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optBackupFailed_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optBackupFailed.SetIndex(Me._optBackupFailed_1, CType(1, Short))
        Me._optBackupFailed_1.Location = New System.Drawing.Point(16, 64)
        Me._optBackupFailed_1.Name = "_optBackupFailed_1"
        Me._optBackupFailed_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optBackupFailed_1.Size = New System.Drawing.Size(121, 17)
        Me._optBackupFailed_1.TabIndex = 24
        Me._optBackupFailed_1.TabStop = True
        Me._optBackupFailed_1.Tag = "1"
        Me._optBackupFailed_1.Text = "Don't export"
        Me._optBackupFailed_1.UseVisualStyleBackColor = False
        '
        '_optBackupFailed_0
        '
        Me._optBackupFailed_0.BackColor = System.Drawing.SystemColors.Control
        Me._optBackupFailed_0.Checked = True
        Me._optBackupFailed_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optBackupFailed_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optBackupFailed_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optBackupFailed.SetIndex(Me._optBackupFailed_0, CType(0, Short))
        Me._optBackupFailed_0.Location = New System.Drawing.Point(16, 32)
        Me._optBackupFailed_0.Name = "_optBackupFailed_0"
        Me._optBackupFailed_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optBackupFailed_0.Size = New System.Drawing.Size(137, 17)
        Me._optBackupFailed_0.TabIndex = 23
        Me._optBackupFailed_0.TabStop = True
        Me._optBackupFailed_0.Tag = "0"
        Me._optBackupFailed_0.Text = "Continue with export "
        Me._optBackupFailed_0.UseVisualStyleBackColor = False
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(440, 33)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(73, 21)
        Me.cmdBrowse.TabIndex = 21
        Me.cmdBrowse.Text = "B&rowse..."
        Me.cmdBrowse.UseVisualStyleBackColor = False
        '
        'chkUsePrefix
        '
        Me.chkUsePrefix.BackColor = System.Drawing.SystemColors.Control
        Me.chkUsePrefix.Checked = True
        Me.chkUsePrefix.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUsePrefix.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUsePrefix.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUsePrefix.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUsePrefix.Location = New System.Drawing.Point(16, 75)
        Me.chkUsePrefix.Name = "chkUsePrefix"
        Me.chkUsePrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUsePrefix.Size = New System.Drawing.Size(417, 25)
        Me.chkUsePrefix.TabIndex = 22
        Me.chkUsePrefix.Text = "Use prefix (yyyymmmdd Copy(?) of database filename) when backing up"
        Me.chkUsePrefix.UseVisualStyleBackColor = False
        '
        'lblBackUp
        '
        Me.lblBackUp.BackColor = System.Drawing.SystemColors.Control
        Me.lblBackUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBackUp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBackUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBackUp.Location = New System.Drawing.Point(16, 35)
        Me.lblBackUp.Name = "lblBackUp"
        Me.lblBackUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBackUp.Size = New System.Drawing.Size(105, 17)
        Me.lblBackUp.TabIndex = 19
        Me.lblBackUp.Text = "Backup database to:"
        '
        '_fraStep_1
        '
        Me._fraStep_1.BackColor = System.Drawing.SystemColors.Control
        Me._fraStep_1.Controls.Add(Me.cmdBrowseFileName)
        Me._fraStep_1.Controls.Add(Me.txtDatabaseFileName)
        Me._fraStep_1.Controls.Add(Me.lblDatabaseName)
        Me._fraStep_1.Controls.Add(Me.lblVersionInfo)
        Me._fraStep_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraStep_1.Enabled = False
        Me._fraStep_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraStep_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep.SetIndex(Me._fraStep_1, CType(1, Short))
        Me._fraStep_1.Location = New System.Drawing.Point(-32768, 112)
        Me._fraStep_1.Name = "_fraStep_1"
        Me._fraStep_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraStep_1.Size = New System.Drawing.Size(533, 295)
        Me._fraStep_1.TabIndex = 29
        Me._fraStep_1.Tag = "2000"
        Me._fraStep_1.Text = "Type and Versioning screen"
        '
        'cmdBrowseFileName
        '
        Me.cmdBrowseFileName.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseFileName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseFileName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseFileName.Location = New System.Drawing.Point(440, 32)
        Me.cmdBrowseFileName.Name = "cmdBrowseFileName"
        Me.cmdBrowseFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseFileName.Size = New System.Drawing.Size(73, 21)
        Me.cmdBrowseFileName.TabIndex = 6
        Me.cmdBrowseFileName.Text = "B&rowse..."
        Me.cmdBrowseFileName.UseVisualStyleBackColor = False
        '
        'txtDatabaseFileName
        '
        Me.txtDatabaseFileName.AcceptsReturn = True
        Me.txtDatabaseFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtDatabaseFileName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDatabaseFileName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDatabaseFileName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDatabaseFileName.Location = New System.Drawing.Point(136, 32)
        Me.txtDatabaseFileName.MaxLength = 0
        Me.txtDatabaseFileName.Name = "txtDatabaseFileName"
        Me.txtDatabaseFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDatabaseFileName.Size = New System.Drawing.Size(289, 20)
        Me.txtDatabaseFileName.TabIndex = 5
        '
        'lblDatabaseName
        '
        Me.lblDatabaseName.BackColor = System.Drawing.SystemColors.Control
        Me.lblDatabaseName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDatabaseName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatabaseName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDatabaseName.Location = New System.Drawing.Point(16, 36)
        Me.lblDatabaseName.Name = "lblDatabaseName"
        Me.lblDatabaseName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDatabaseName.Size = New System.Drawing.Size(125, 13)
        Me.lblDatabaseName.TabIndex = 4
        Me.lblDatabaseName.Text = "Target database name:"
        '
        'lblVersionInfo
        '
        Me.lblVersionInfo.AutoSize = True
        Me.lblVersionInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersionInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersionInfo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersionInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersionInfo.Location = New System.Drawing.Point(16, 128)
        Me.lblVersionInfo.Name = "lblVersionInfo"
        Me.lblVersionInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersionInfo.Size = New System.Drawing.Size(437, 14)
        Me.lblVersionInfo.TabIndex = 43
        Me.lblVersionInfo.Text = "This version of Process Navigator only exports to the Microsoft Access database f" & _
            "ormat."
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
        Me.picNav.TabIndex = 27
        '
        '_cmdNav_4
        '
        Me._cmdNav_4.BackColor = System.Drawing.SystemColors.Control
        Me._cmdNav_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdNav_4.Enabled = False
        Me._cmdNav_4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdNav_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNav.SetIndex(Me._cmdNav_4, CType(4, Short))
        Me._cmdNav_4.Location = New System.Drawing.Point(440, 8)
        Me._cmdNav_4.Name = "_cmdNav_4"
        Me._cmdNav_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdNav_4.Size = New System.Drawing.Size(73, 21)
        Me._cmdNav_4.TabIndex = 54
        Me._cmdNav_4.Tag = "104"
        Me._cmdNav_4.Text = "&Finish"
        Me._cmdNav_4.UseVisualStyleBackColor = False
        '
        '_cmdNav_3
        '
        Me._cmdNav_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdNav_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdNav_3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdNav_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNav.SetIndex(Me._cmdNav_3, CType(3, Short))
        Me._cmdNav_3.Location = New System.Drawing.Point(360, 8)
        Me._cmdNav_3.Name = "_cmdNav_3"
        Me._cmdNav_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdNav_3.Size = New System.Drawing.Size(73, 21)
        Me._cmdNav_3.TabIndex = 53
        Me._cmdNav_3.Tag = "103"
        Me._cmdNav_3.Text = "&Next >"
        Me._cmdNav_3.UseVisualStyleBackColor = False
        '
        '_cmdNav_2
        '
        Me._cmdNav_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdNav_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdNav_2.Enabled = False
        Me._cmdNav_2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdNav_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNav.SetIndex(Me._cmdNav_2, CType(2, Short))
        Me._cmdNav_2.Location = New System.Drawing.Point(279, 8)
        Me._cmdNav_2.Name = "_cmdNav_2"
        Me._cmdNav_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdNav_2.Size = New System.Drawing.Size(73, 21)
        Me._cmdNav_2.TabIndex = 52
        Me._cmdNav_2.Tag = "102"
        Me._cmdNav_2.Text = "< &Back"
        Me._cmdNav_2.UseVisualStyleBackColor = False
        '
        '_cmdNav_1
        '
        Me._cmdNav_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdNav_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdNav_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cmdNav_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdNav_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNav.SetIndex(Me._cmdNav_1, CType(1, Short))
        Me._cmdNav_1.Location = New System.Drawing.Point(199, 8)
        Me._cmdNav_1.Name = "_cmdNav_1"
        Me._cmdNav_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdNav_1.Size = New System.Drawing.Size(73, 21)
        Me._cmdNav_1.TabIndex = 51
        Me._cmdNav_1.Tag = "101"
        Me._cmdNav_1.Text = "Cancel"
        Me._cmdNav_1.UseVisualStyleBackColor = False
        '
        '_cmdNav_0
        '
        Me._cmdNav_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdNav_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdNav_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdNav_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNav.SetIndex(Me._cmdNav_0, CType(0, Short))
        Me._cmdNav_0.Location = New System.Drawing.Point(16, 8)
        Me._cmdNav_0.Name = "_cmdNav_0"
        Me._cmdNav_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdNav_0.Size = New System.Drawing.Size(73, 21)
        Me._cmdNav_0.TabIndex = 50
        Me._cmdNav_0.Tag = "100"
        Me._cmdNav_0.Text = "&Help"
        Me._cmdNav_0.UseVisualStyleBackColor = False
        '
        '_Line1_1
        '
        Me._Line1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me._Line1_1.Location = New System.Drawing.Point(0, 0)
        Me._Line1_1.Name = "_Line1_1"
        Me._Line1_1.Size = New System.Drawing.Size(534, 1)
        Me._Line1_1.TabIndex = 27
        '
        '_Line1_0
        '
        Me._Line1_0.BackColor = System.Drawing.Color.White
        Me._Line1_0.Location = New System.Drawing.Point(0, 1)
        Me._Line1_0.Name = "_Line1_0"
        Me._Line1_0.Size = New System.Drawing.Size(534, 1)
        Me._Line1_0.TabIndex = 28
        '
        '_fraStep_0
        '
        Me._fraStep_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraStep_0.Controls.Add(Me._lblStep_8)
        Me._fraStep_0.Controls.Add(Me._lblStep_15)
        Me._fraStep_0.Controls.Add(Me._lblStep_14)
        Me._fraStep_0.Controls.Add(Me._lblStep_4)
        Me._fraStep_0.Controls.Add(Me._lblStep_3)
        Me._fraStep_0.Controls.Add(Me._lblStep_2)
        Me._fraStep_0.Controls.Add(Me._lblStep_1)
        Me._fraStep_0.Controls.Add(Me._lblStep_10)
        Me._fraStep_0.Controls.Add(Me._lblStep_13)
        Me._fraStep_0.Controls.Add(Me._lblStep_0)
        Me._fraStep_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraStep_0.Enabled = False
        Me._fraStep_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraStep_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep.SetIndex(Me._fraStep_0, CType(0, Short))
        Me._fraStep_0.Location = New System.Drawing.Point(-10000, 112)
        Me._fraStep_0.Name = "_fraStep_0"
        Me._fraStep_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraStep_0.Size = New System.Drawing.Size(534, 295)
        Me._fraStep_0.TabIndex = 28
        Me._fraStep_0.Tag = "1000"
        Me._fraStep_0.Text = "Information screen"
        '
        '_lblStep_8
        '
        Me._lblStep_8.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_8.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_8, CType(8, Short))
        Me._lblStep_8.Location = New System.Drawing.Point(40, 140)
        Me._lblStep_8.Name = "_lblStep_8"
        Me._lblStep_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_8.Size = New System.Drawing.Size(486, 13)
        Me._lblStep_8.TabIndex = 53
        Me._lblStep_8.Tag = "1001"
        Me._lblStep_8.Text = "(for the Activities, Deliverables, the two tables which define their relationship" & _
            "s, and Nodes)"
        '
        '_lblStep_15
        '
        Me._lblStep_15.AutoSize = True
        Me._lblStep_15.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_15.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me._lblStep_15.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_15, CType(15, Short))
        Me._lblStep_15.Location = New System.Drawing.Point(40, 222)
        Me._lblStep_15.Name = "_lblStep_15"
        Me._lblStep_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_15.Size = New System.Drawing.Size(13, 12)
        Me._lblStep_15.TabIndex = 42
        Me._lblStep_15.Tag = "1001"
        Me._lblStep_15.Text = "l"
        '
        '_lblStep_14
        '
        Me._lblStep_14.AutoSize = True
        Me._lblStep_14.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_14.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me._lblStep_14.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_14, CType(14, Short))
        Me._lblStep_14.Location = New System.Drawing.Point(40, 200)
        Me._lblStep_14.Name = "_lblStep_14"
        Me._lblStep_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_14.Size = New System.Drawing.Size(13, 12)
        Me._lblStep_14.TabIndex = 41
        Me._lblStep_14.Tag = "1001"
        Me._lblStep_14.Text = "l"
        '
        '_lblStep_4
        '
        Me._lblStep_4.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_4.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_4, CType(4, Short))
        Me._lblStep_4.Location = New System.Drawing.Point(16, 60)
        Me._lblStep_4.Name = "_lblStep_4"
        Me._lblStep_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_4.Size = New System.Drawing.Size(472, 13)
        Me._lblStep_4.TabIndex = 39
        Me._lblStep_4.Tag = "1001"
        Me._lblStep_4.Text = "The links between the Activities and Deliverables will be maintained in the relati" & _
            "onship tables"
        '
        '_lblStep_3
        '
        Me._lblStep_3.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_3.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_3, CType(3, Short))
        Me._lblStep_3.Location = New System.Drawing.Point(16, 176)
        Me._lblStep_3.Name = "_lblStep_3"
        Me._lblStep_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_3.Size = New System.Drawing.Size(412, 13)
        Me._lblStep_3.TabIndex = 38
        Me._lblStep_3.Tag = "1001"
        Me._lblStep_3.Text = "2    The following backup options:"
        '
        '_lblStep_2
        '
        Me._lblStep_2.AutoSize = True
        Me._lblStep_2.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_2.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_2, CType(2, Short))
        Me._lblStep_2.Location = New System.Drawing.Point(56, 222)
        Me._lblStep_2.Name = "_lblStep_2"
        Me._lblStep_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_2.Size = New System.Drawing.Size(91, 14)
        Me._lblStep_2.TabIndex = 37
        Me._lblStep_2.Tag = "1001"
        Me._lblStep_2.Text = "Built in versioning"
        '
        '_lblStep_1
        '
        Me._lblStep_1.AutoSize = True
        Me._lblStep_1.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_1.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_1, CType(1, Short))
        Me._lblStep_1.Location = New System.Drawing.Point(56, 200)
        Me._lblStep_1.Name = "_lblStep_1"
        Me._lblStep_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_1.Size = New System.Drawing.Size(74, 14)
        Me._lblStep_1.TabIndex = 36
        Me._lblStep_1.Tag = "1001"
        Me._lblStep_1.Text = "Backup folder"
        '
        '_lblStep_10
        '
        Me._lblStep_10.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_10.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_10.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_10, CType(10, Short))
        Me._lblStep_10.Location = New System.Drawing.Point(16, 87)
        Me._lblStep_10.Name = "_lblStep_10"
        Me._lblStep_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_10.Size = New System.Drawing.Size(312, 13)
        Me._lblStep_10.TabIndex = 35
        Me._lblStep_10.Tag = "1001"
        Me._lblStep_10.Text = "This wizard allows you to specify:"
        '
        '_lblStep_13
        '
        Me._lblStep_13.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_13.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_13.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_13, CType(13, Short))
        Me._lblStep_13.Location = New System.Drawing.Point(16, 120)
        Me._lblStep_13.Name = "_lblStep_13"
        Me._lblStep_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_13.Size = New System.Drawing.Size(486, 13)
        Me._lblStep_13.TabIndex = 34
        Me._lblStep_13.Tag = "1001"
        Me._lblStep_13.Text = "1    Names of the tables"
        '
        '_lblStep_0
        '
        Me._lblStep_0.BackColor = System.Drawing.Color.Transparent
        Me._lblStep_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStep_0.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblStep.SetIndex(Me._lblStep_0, CType(0, Short))
        Me._lblStep_0.Location = New System.Drawing.Point(16, 24)
        Me._lblStep_0.Name = "_lblStep_0"
        Me._lblStep_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep_0.Size = New System.Drawing.Size(493, 30)
        Me._lblStep_0.TabIndex = 33
        Me._lblStep_0.Tag = "1001"
        Me._lblStep_0.Text = "The Export to Database Wizard allows the user to export all information about Act" & _
            "ivities, Deliverables, Nodes and their relationships to a database. "
        '
        'frmDatabaseWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._cmdNav_1
        Me.ClientSize = New System.Drawing.Size(528, 448)
        Me.ControlBox = False
        Me.Controls.Add(Me._fraStep_2)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me._fraStep_3)
        Me.Controls.Add(Me._fraStep_1)
        Me.Controls.Add(Me.picNav)
        Me.Controls.Add(Me._fraStep_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(296, 296)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDatabaseWizard"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "10"
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me._fraStep_2.ResumeLayout(False)
        Me._fraStep_2.PerformLayout()
        Me._fraStep_3.ResumeLayout(False)
        Me._fraStep_3.PerformLayout()
        Me.fmeFail.ResumeLayout(False)
        Me._fraStep_1.ResumeLayout(False)
        Me._fraStep_1.PerformLayout()
        Me.picNav.ResumeLayout(False)
        Me._fraStep_0.ResumeLayout(False)
        Me._fraStep_0.PerformLayout()
        CType(Me.cmdNav, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fraStep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblStep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optBackupFailed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
