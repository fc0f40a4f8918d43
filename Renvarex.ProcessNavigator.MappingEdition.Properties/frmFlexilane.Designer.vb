Option Strict Off
Option Explicit On
Partial Class frmFlexilane
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New
		
		IsInitialising = True
		
		'This call is required by the Windows Form Designer.
		InitializeComponent
		InitialiseControlArrays
		
		IsInitialising = False
		
	End Sub
	
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents chkCenter As System.Windows.Forms.CheckBox
	Public WithEvents chkColour As System.Windows.Forms.CheckBox
	Public WithEvents cboLayout As System.Windows.Forms.ComboBox
	Public WithEvents _txtLaneCaption_8 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneCaption_7 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneCaption_6 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneCaption_5 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneCaption_4 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneCaption_3 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneCaption_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneCaption_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneCaption_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneHeight_8 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneHeight_7 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneHeight_6 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneHeight_5 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneHeight_4 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneHeight_3 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneHeight_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtLaneHeight_1 As System.Windows.Forms.TextBox
	Public WithEvents _chkLaneEnabled_8 As System.Windows.Forms.CheckBox
	Public WithEvents _chkLaneEnabled_7 As System.Windows.Forms.CheckBox
	Public WithEvents _chkLaneEnabled_6 As System.Windows.Forms.CheckBox
	Public WithEvents _chkLaneEnabled_5 As System.Windows.Forms.CheckBox
	Public WithEvents _chkLaneEnabled_4 As System.Windows.Forms.CheckBox
	Public WithEvents _chkLaneEnabled_1 As System.Windows.Forms.CheckBox
	Public WithEvents _chkLaneEnabled_3 As System.Windows.Forms.CheckBox
	Public WithEvents _chkLaneEnabled_0 As System.Windows.Forms.CheckBox
	Public WithEvents _chkLaneEnabled_2 As System.Windows.Forms.CheckBox
	Public WithEvents _txtLaneHeight_0 As System.Windows.Forms.TextBox
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label19 As System.Windows.Forms.Label
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Line13 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Line12 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Line11 As System.Windows.Forms.Label
	Public WithEvents Line10 As System.Windows.Forms.Label
	Public WithEvents Line9 As System.Windows.Forms.Label
	Public WithEvents Line8 As System.Windows.Forms.Label
	Public WithEvents Line7 As System.Windows.Forms.Label
	Public WithEvents Line6 As System.Windows.Forms.Label
	Public WithEvents Line5 As System.Windows.Forms.Label
	Public WithEvents Line4 As System.Windows.Forms.Label
	Public WithEvents Line2 As System.Windows.Forms.Label
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents txtLabelHeight As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblLabelHeight As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFlexilane))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.chkCenter = New System.Windows.Forms.CheckBox
		Me.chkColour = New System.Windows.Forms.CheckBox
		Me.cboLayout = New System.Windows.Forms.ComboBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me._txtLaneCaption_8 = New System.Windows.Forms.TextBox
		Me._txtLaneCaption_7 = New System.Windows.Forms.TextBox
		Me._txtLaneCaption_6 = New System.Windows.Forms.TextBox
		Me._txtLaneCaption_5 = New System.Windows.Forms.TextBox
		Me._txtLaneCaption_4 = New System.Windows.Forms.TextBox
		Me._txtLaneCaption_3 = New System.Windows.Forms.TextBox
		Me._txtLaneCaption_2 = New System.Windows.Forms.TextBox
		Me._txtLaneCaption_1 = New System.Windows.Forms.TextBox
		Me._txtLaneCaption_0 = New System.Windows.Forms.TextBox
		Me._txtLaneHeight_8 = New System.Windows.Forms.TextBox
		Me._txtLaneHeight_7 = New System.Windows.Forms.TextBox
		Me._txtLaneHeight_6 = New System.Windows.Forms.TextBox
		Me._txtLaneHeight_5 = New System.Windows.Forms.TextBox
		Me._txtLaneHeight_4 = New System.Windows.Forms.TextBox
		Me._txtLaneHeight_3 = New System.Windows.Forms.TextBox
		Me._txtLaneHeight_2 = New System.Windows.Forms.TextBox
		Me._txtLaneHeight_1 = New System.Windows.Forms.TextBox
		Me._chkLaneEnabled_8 = New System.Windows.Forms.CheckBox
		Me._chkLaneEnabled_7 = New System.Windows.Forms.CheckBox
		Me._chkLaneEnabled_6 = New System.Windows.Forms.CheckBox
		Me._chkLaneEnabled_5 = New System.Windows.Forms.CheckBox
		Me._chkLaneEnabled_4 = New System.Windows.Forms.CheckBox
		Me._chkLaneEnabled_1 = New System.Windows.Forms.CheckBox
		Me._chkLaneEnabled_3 = New System.Windows.Forms.CheckBox
		Me._chkLaneEnabled_0 = New System.Windows.Forms.CheckBox
		Me._chkLaneEnabled_2 = New System.Windows.Forms.CheckBox
		Me._txtLaneHeight_0 = New System.Windows.Forms.TextBox
		Me.Label24 = New System.Windows.Forms.Label
		Me.Label23 = New System.Windows.Forms.Label
		Me.Label22 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.Label20 = New System.Windows.Forms.Label
		Me.Label19 = New System.Windows.Forms.Label
		Me.Label18 = New System.Windows.Forms.Label
		Me.Label17 = New System.Windows.Forms.Label
		Me.Label15 = New System.Windows.Forms.Label
		Me.Label14 = New System.Windows.Forms.Label
		Me.Line13 = New System.Windows.Forms.Label
		Me.Label13 = New System.Windows.Forms.Label
		Me.Line12 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Line11 = New System.Windows.Forms.Label
		Me.Line10 = New System.Windows.Forms.Label
		Me.Line9 = New System.Windows.Forms.Label
		Me.Line8 = New System.Windows.Forms.Label
		Me.Line7 = New System.Windows.Forms.Label
		Me.Line6 = New System.Windows.Forms.Label
		Me.Line5 = New System.Windows.Forms.Label
		Me.Line4 = New System.Windows.Forms.Label
		Me.Line2 = New System.Windows.Forms.Label
		Me.Line1 = New System.Windows.Forms.Label
		Me.txtLabelHeight = New System.Windows.Forms.TextBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.Label16 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.lblLabelHeight = New System.Windows.Forms.Label
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'chkCenter
		'
		Me.chkCenter.BackColor = System.Drawing.SystemColors.Control
		Me.chkCenter.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCenter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkCenter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCenter.Location = New System.Drawing.Point(136, 40)
		Me.chkCenter.Name = "chkCenter"
		Me.chkCenter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCenter.Size = New System.Drawing.Size(96, 16)
		Me.chkCenter.TabIndex = 4
		Me.chkCenter.Text = "Sized To Page"
		Me.chkCenter.UseVisualStyleBackColor = False
		'
		'chkColour
		'
		Me.chkColour.BackColor = System.Drawing.SystemColors.Control
		Me.chkColour.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkColour.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkColour.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkColour.Location = New System.Drawing.Point(8, 40)
		Me.chkColour.Name = "chkColour"
		Me.chkColour.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkColour.Size = New System.Drawing.Size(120, 16)
		Me.chkColour.TabIndex = 3
		Me.chkColour.Text = "Apply Lane Colour"
		Me.chkColour.UseVisualStyleBackColor = False
		'
		'cboLayout
		'
		Me.cboLayout.BackColor = System.Drawing.SystemColors.Window
		Me.cboLayout.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboLayout.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboLayout.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboLayout.Items.AddRange(New Object() {"Horizontal", "Vertical"})
		Me.cboLayout.Location = New System.Drawing.Point(216, 8)
		Me.cboLayout.Name = "cboLayout"
		Me.cboLayout.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboLayout.Size = New System.Drawing.Size(153, 22)
		Me.cboLayout.TabIndex = 2
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me._txtLaneCaption_8)
		Me.Frame1.Controls.Add(Me._txtLaneCaption_7)
		Me.Frame1.Controls.Add(Me._txtLaneCaption_6)
		Me.Frame1.Controls.Add(Me._txtLaneCaption_5)
		Me.Frame1.Controls.Add(Me._txtLaneCaption_4)
		Me.Frame1.Controls.Add(Me._txtLaneCaption_3)
		Me.Frame1.Controls.Add(Me._txtLaneCaption_2)
		Me.Frame1.Controls.Add(Me._txtLaneCaption_1)
		Me.Frame1.Controls.Add(Me._txtLaneCaption_0)
		Me.Frame1.Controls.Add(Me._txtLaneHeight_8)
		Me.Frame1.Controls.Add(Me._txtLaneHeight_7)
		Me.Frame1.Controls.Add(Me._txtLaneHeight_6)
		Me.Frame1.Controls.Add(Me._txtLaneHeight_5)
		Me.Frame1.Controls.Add(Me._txtLaneHeight_4)
		Me.Frame1.Controls.Add(Me._txtLaneHeight_3)
		Me.Frame1.Controls.Add(Me._txtLaneHeight_2)
		Me.Frame1.Controls.Add(Me._txtLaneHeight_1)
		Me.Frame1.Controls.Add(Me._chkLaneEnabled_8)
		Me.Frame1.Controls.Add(Me._chkLaneEnabled_7)
		Me.Frame1.Controls.Add(Me._chkLaneEnabled_6)
		Me.Frame1.Controls.Add(Me._chkLaneEnabled_5)
		Me.Frame1.Controls.Add(Me._chkLaneEnabled_4)
		Me.Frame1.Controls.Add(Me._chkLaneEnabled_1)
		Me.Frame1.Controls.Add(Me._chkLaneEnabled_3)
		Me.Frame1.Controls.Add(Me._chkLaneEnabled_0)
		Me.Frame1.Controls.Add(Me._chkLaneEnabled_2)
		Me.Frame1.Controls.Add(Me._txtLaneHeight_0)
		Me.Frame1.Controls.Add(Me.Label24)
		Me.Frame1.Controls.Add(Me.Label23)
		Me.Frame1.Controls.Add(Me.Label22)
		Me.Frame1.Controls.Add(Me.Label21)
		Me.Frame1.Controls.Add(Me.Label20)
		Me.Frame1.Controls.Add(Me.Label19)
		Me.Frame1.Controls.Add(Me.Label18)
		Me.Frame1.Controls.Add(Me.Label17)
		Me.Frame1.Controls.Add(Me.Label15)
		Me.Frame1.Controls.Add(Me.Label14)
		Me.Frame1.Controls.Add(Me.Line13)
		Me.Frame1.Controls.Add(Me.Label13)
		Me.Frame1.Controls.Add(Me.Line12)
		Me.Frame1.Controls.Add(Me.Label12)
		Me.Frame1.Controls.Add(Me.Label11)
		Me.Frame1.Controls.Add(Me.Label10)
		Me.Frame1.Controls.Add(Me.Label9)
		Me.Frame1.Controls.Add(Me.Label8)
		Me.Frame1.Controls.Add(Me.Label7)
		Me.Frame1.Controls.Add(Me.Label6)
		Me.Frame1.Controls.Add(Me.Label5)
		Me.Frame1.Controls.Add(Me.Label4)
		Me.Frame1.Controls.Add(Me.Label3)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Controls.Add(Me.Line11)
		Me.Frame1.Controls.Add(Me.Line10)
		Me.Frame1.Controls.Add(Me.Line9)
		Me.Frame1.Controls.Add(Me.Line8)
		Me.Frame1.Controls.Add(Me.Line7)
		Me.Frame1.Controls.Add(Me.Line6)
		Me.Frame1.Controls.Add(Me.Line5)
		Me.Frame1.Controls.Add(Me.Line4)
		Me.Frame1.Controls.Add(Me.Line2)
		Me.Frame1.Controls.Add(Me.Line1)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 61)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(361, 257)
		Me.Frame1.TabIndex = 5
		Me.Frame1.TabStop = False
		'
		'_txtLaneCaption_8
		'
		Me._txtLaneCaption_8.AcceptsReturn = True
		Me._txtLaneCaption_8.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneCaption_8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneCaption_8.Enabled = False
		Me._txtLaneCaption_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneCaption_8.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneCaption_8.Location = New System.Drawing.Point(166, 226)
		Me._txtLaneCaption_8.MaxLength = 0
		Me._txtLaneCaption_8.Name = "_txtLaneCaption_8"
		Me._txtLaneCaption_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneCaption_8.Size = New System.Drawing.Size(185, 20)
		Me._txtLaneCaption_8.TabIndex = 47
		'
		'_txtLaneCaption_7
		'
		Me._txtLaneCaption_7.AcceptsReturn = True
		Me._txtLaneCaption_7.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneCaption_7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneCaption_7.Enabled = False
		Me._txtLaneCaption_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneCaption_7.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneCaption_7.Location = New System.Drawing.Point(166, 202)
		Me._txtLaneCaption_7.MaxLength = 0
		Me._txtLaneCaption_7.Name = "_txtLaneCaption_7"
		Me._txtLaneCaption_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneCaption_7.Size = New System.Drawing.Size(185, 20)
		Me._txtLaneCaption_7.TabIndex = 43
		'
		'_txtLaneCaption_6
		'
		Me._txtLaneCaption_6.AcceptsReturn = True
		Me._txtLaneCaption_6.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneCaption_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneCaption_6.Enabled = False
		Me._txtLaneCaption_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneCaption_6.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneCaption_6.Location = New System.Drawing.Point(166, 178)
		Me._txtLaneCaption_6.MaxLength = 0
		Me._txtLaneCaption_6.Name = "_txtLaneCaption_6"
		Me._txtLaneCaption_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneCaption_6.Size = New System.Drawing.Size(185, 20)
		Me._txtLaneCaption_6.TabIndex = 39
		'
		'_txtLaneCaption_5
		'
		Me._txtLaneCaption_5.AcceptsReturn = True
		Me._txtLaneCaption_5.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneCaption_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneCaption_5.Enabled = False
		Me._txtLaneCaption_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneCaption_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneCaption_5.Location = New System.Drawing.Point(166, 154)
		Me._txtLaneCaption_5.MaxLength = 0
		Me._txtLaneCaption_5.Name = "_txtLaneCaption_5"
		Me._txtLaneCaption_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneCaption_5.Size = New System.Drawing.Size(185, 20)
		Me._txtLaneCaption_5.TabIndex = 35
		'
		'_txtLaneCaption_4
		'
		Me._txtLaneCaption_4.AcceptsReturn = True
		Me._txtLaneCaption_4.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneCaption_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneCaption_4.Enabled = False
		Me._txtLaneCaption_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneCaption_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneCaption_4.Location = New System.Drawing.Point(166, 130)
		Me._txtLaneCaption_4.MaxLength = 0
		Me._txtLaneCaption_4.Name = "_txtLaneCaption_4"
		Me._txtLaneCaption_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneCaption_4.Size = New System.Drawing.Size(185, 20)
		Me._txtLaneCaption_4.TabIndex = 31
		'
		'_txtLaneCaption_3
		'
		Me._txtLaneCaption_3.AcceptsReturn = True
		Me._txtLaneCaption_3.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneCaption_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneCaption_3.Enabled = False
		Me._txtLaneCaption_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneCaption_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneCaption_3.Location = New System.Drawing.Point(166, 106)
		Me._txtLaneCaption_3.MaxLength = 0
		Me._txtLaneCaption_3.Name = "_txtLaneCaption_3"
		Me._txtLaneCaption_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneCaption_3.Size = New System.Drawing.Size(185, 20)
		Me._txtLaneCaption_3.TabIndex = 27
		'
		'_txtLaneCaption_2
		'
		Me._txtLaneCaption_2.AcceptsReturn = True
		Me._txtLaneCaption_2.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneCaption_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneCaption_2.Enabled = False
		Me._txtLaneCaption_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneCaption_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneCaption_2.Location = New System.Drawing.Point(166, 82)
		Me._txtLaneCaption_2.MaxLength = 0
		Me._txtLaneCaption_2.Name = "_txtLaneCaption_2"
		Me._txtLaneCaption_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneCaption_2.Size = New System.Drawing.Size(185, 20)
		Me._txtLaneCaption_2.TabIndex = 23
		'
		'_txtLaneCaption_1
		'
		Me._txtLaneCaption_1.AcceptsReturn = True
		Me._txtLaneCaption_1.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneCaption_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneCaption_1.Enabled = False
		Me._txtLaneCaption_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneCaption_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneCaption_1.Location = New System.Drawing.Point(166, 58)
		Me._txtLaneCaption_1.MaxLength = 0
		Me._txtLaneCaption_1.Name = "_txtLaneCaption_1"
		Me._txtLaneCaption_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneCaption_1.Size = New System.Drawing.Size(185, 20)
		Me._txtLaneCaption_1.TabIndex = 19
		'
		'_txtLaneCaption_0
		'
		Me._txtLaneCaption_0.AcceptsReturn = True
		Me._txtLaneCaption_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtLaneCaption_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneCaption_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneCaption_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneCaption_0.Location = New System.Drawing.Point(166, 34)
		Me._txtLaneCaption_0.MaxLength = 0
		Me._txtLaneCaption_0.Name = "_txtLaneCaption_0"
		Me._txtLaneCaption_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneCaption_0.Size = New System.Drawing.Size(185, 20)
		Me._txtLaneCaption_0.TabIndex = 15
		'
		'_txtLaneHeight_8
		'
		Me._txtLaneHeight_8.AcceptsReturn = True
		Me._txtLaneHeight_8.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneHeight_8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneHeight_8.Enabled = False
		Me._txtLaneHeight_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneHeight_8.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneHeight_8.Location = New System.Drawing.Point(112, 226)
		Me._txtLaneHeight_8.MaxLength = 0
		Me._txtLaneHeight_8.Name = "_txtLaneHeight_8"
		Me._txtLaneHeight_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneHeight_8.Size = New System.Drawing.Size(33, 20)
		Me._txtLaneHeight_8.TabIndex = 46
		Me._txtLaneHeight_8.Text = "0"
		'
		'_txtLaneHeight_7
		'
		Me._txtLaneHeight_7.AcceptsReturn = True
		Me._txtLaneHeight_7.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneHeight_7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneHeight_7.Enabled = False
		Me._txtLaneHeight_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneHeight_7.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneHeight_7.Location = New System.Drawing.Point(112, 202)
		Me._txtLaneHeight_7.MaxLength = 0
		Me._txtLaneHeight_7.Name = "_txtLaneHeight_7"
		Me._txtLaneHeight_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneHeight_7.Size = New System.Drawing.Size(33, 20)
		Me._txtLaneHeight_7.TabIndex = 42
		Me._txtLaneHeight_7.Text = "0"
		'
		'_txtLaneHeight_6
		'
		Me._txtLaneHeight_6.AcceptsReturn = True
		Me._txtLaneHeight_6.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneHeight_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneHeight_6.Enabled = False
		Me._txtLaneHeight_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneHeight_6.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneHeight_6.Location = New System.Drawing.Point(112, 178)
		Me._txtLaneHeight_6.MaxLength = 0
		Me._txtLaneHeight_6.Name = "_txtLaneHeight_6"
		Me._txtLaneHeight_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneHeight_6.Size = New System.Drawing.Size(33, 20)
		Me._txtLaneHeight_6.TabIndex = 38
		Me._txtLaneHeight_6.Text = "0"
		'
		'_txtLaneHeight_5
		'
		Me._txtLaneHeight_5.AcceptsReturn = True
		Me._txtLaneHeight_5.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneHeight_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneHeight_5.Enabled = False
		Me._txtLaneHeight_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneHeight_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneHeight_5.Location = New System.Drawing.Point(112, 154)
		Me._txtLaneHeight_5.MaxLength = 0
		Me._txtLaneHeight_5.Name = "_txtLaneHeight_5"
		Me._txtLaneHeight_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneHeight_5.Size = New System.Drawing.Size(33, 20)
		Me._txtLaneHeight_5.TabIndex = 34
		Me._txtLaneHeight_5.Text = "0"
		'
		'_txtLaneHeight_4
		'
		Me._txtLaneHeight_4.AcceptsReturn = True
		Me._txtLaneHeight_4.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneHeight_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneHeight_4.Enabled = False
		Me._txtLaneHeight_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneHeight_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneHeight_4.Location = New System.Drawing.Point(112, 130)
		Me._txtLaneHeight_4.MaxLength = 0
		Me._txtLaneHeight_4.Name = "_txtLaneHeight_4"
		Me._txtLaneHeight_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneHeight_4.Size = New System.Drawing.Size(33, 20)
		Me._txtLaneHeight_4.TabIndex = 30
		Me._txtLaneHeight_4.Text = "0"
		'
		'_txtLaneHeight_3
		'
		Me._txtLaneHeight_3.AcceptsReturn = True
		Me._txtLaneHeight_3.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneHeight_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneHeight_3.Enabled = False
		Me._txtLaneHeight_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneHeight_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneHeight_3.Location = New System.Drawing.Point(112, 106)
		Me._txtLaneHeight_3.MaxLength = 0
		Me._txtLaneHeight_3.Name = "_txtLaneHeight_3"
		Me._txtLaneHeight_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneHeight_3.Size = New System.Drawing.Size(33, 20)
		Me._txtLaneHeight_3.TabIndex = 26
		Me._txtLaneHeight_3.Text = "0"
		'
		'_txtLaneHeight_2
		'
		Me._txtLaneHeight_2.AcceptsReturn = True
		Me._txtLaneHeight_2.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneHeight_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneHeight_2.Enabled = False
		Me._txtLaneHeight_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneHeight_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneHeight_2.Location = New System.Drawing.Point(112, 82)
		Me._txtLaneHeight_2.MaxLength = 0
		Me._txtLaneHeight_2.Name = "_txtLaneHeight_2"
		Me._txtLaneHeight_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneHeight_2.Size = New System.Drawing.Size(33, 20)
		Me._txtLaneHeight_2.TabIndex = 22
		Me._txtLaneHeight_2.Text = "0"
		'
		'_txtLaneHeight_1
		'
		Me._txtLaneHeight_1.AcceptsReturn = True
		Me._txtLaneHeight_1.BackColor = System.Drawing.SystemColors.Control
		Me._txtLaneHeight_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneHeight_1.Enabled = False
		Me._txtLaneHeight_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneHeight_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneHeight_1.Location = New System.Drawing.Point(112, 58)
		Me._txtLaneHeight_1.MaxLength = 0
		Me._txtLaneHeight_1.Name = "_txtLaneHeight_1"
		Me._txtLaneHeight_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneHeight_1.Size = New System.Drawing.Size(33, 20)
		Me._txtLaneHeight_1.TabIndex = 18
		Me._txtLaneHeight_1.Text = "0"
		'
		'_chkLaneEnabled_8
		'
		Me._chkLaneEnabled_8.BackColor = System.Drawing.SystemColors.Control
		Me._chkLaneEnabled_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkLaneEnabled_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkLaneEnabled_8.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkLaneEnabled_8.Location = New System.Drawing.Point(70, 230)
		Me._chkLaneEnabled_8.Name = "_chkLaneEnabled_8"
		Me._chkLaneEnabled_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkLaneEnabled_8.Size = New System.Drawing.Size(13, 13)
		Me._chkLaneEnabled_8.TabIndex = 45
		Me._chkLaneEnabled_8.Tag = "8"
		Me._chkLaneEnabled_8.UseVisualStyleBackColor = False
		'
		'_chkLaneEnabled_7
		'
		Me._chkLaneEnabled_7.BackColor = System.Drawing.SystemColors.Control
		Me._chkLaneEnabled_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkLaneEnabled_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkLaneEnabled_7.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkLaneEnabled_7.Location = New System.Drawing.Point(70, 206)
		Me._chkLaneEnabled_7.Name = "_chkLaneEnabled_7"
		Me._chkLaneEnabled_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkLaneEnabled_7.Size = New System.Drawing.Size(13, 13)
		Me._chkLaneEnabled_7.TabIndex = 41
		Me._chkLaneEnabled_7.Tag = "7"
		Me._chkLaneEnabled_7.UseVisualStyleBackColor = False
		'
		'_chkLaneEnabled_6
		'
		Me._chkLaneEnabled_6.BackColor = System.Drawing.SystemColors.Control
		Me._chkLaneEnabled_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkLaneEnabled_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkLaneEnabled_6.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkLaneEnabled_6.Location = New System.Drawing.Point(70, 182)
		Me._chkLaneEnabled_6.Name = "_chkLaneEnabled_6"
		Me._chkLaneEnabled_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkLaneEnabled_6.Size = New System.Drawing.Size(13, 13)
		Me._chkLaneEnabled_6.TabIndex = 37
		Me._chkLaneEnabled_6.Tag = "6"
		Me._chkLaneEnabled_6.UseVisualStyleBackColor = False
		'
		'_chkLaneEnabled_5
		'
		Me._chkLaneEnabled_5.BackColor = System.Drawing.SystemColors.Control
		Me._chkLaneEnabled_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkLaneEnabled_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkLaneEnabled_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkLaneEnabled_5.Location = New System.Drawing.Point(70, 158)
		Me._chkLaneEnabled_5.Name = "_chkLaneEnabled_5"
		Me._chkLaneEnabled_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkLaneEnabled_5.Size = New System.Drawing.Size(13, 13)
		Me._chkLaneEnabled_5.TabIndex = 33
		Me._chkLaneEnabled_5.Tag = "5"
		Me._chkLaneEnabled_5.UseVisualStyleBackColor = False
		'
		'_chkLaneEnabled_4
		'
		Me._chkLaneEnabled_4.BackColor = System.Drawing.SystemColors.Control
		Me._chkLaneEnabled_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkLaneEnabled_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkLaneEnabled_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkLaneEnabled_4.Location = New System.Drawing.Point(70, 134)
		Me._chkLaneEnabled_4.Name = "_chkLaneEnabled_4"
		Me._chkLaneEnabled_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkLaneEnabled_4.Size = New System.Drawing.Size(13, 13)
		Me._chkLaneEnabled_4.TabIndex = 29
		Me._chkLaneEnabled_4.Tag = "4"
		Me._chkLaneEnabled_4.UseVisualStyleBackColor = False
		'
		'_chkLaneEnabled_1
		'
		Me._chkLaneEnabled_1.BackColor = System.Drawing.SystemColors.Control
		Me._chkLaneEnabled_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkLaneEnabled_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkLaneEnabled_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkLaneEnabled_1.Location = New System.Drawing.Point(70, 62)
		Me._chkLaneEnabled_1.Name = "_chkLaneEnabled_1"
		Me._chkLaneEnabled_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkLaneEnabled_1.Size = New System.Drawing.Size(13, 13)
		Me._chkLaneEnabled_1.TabIndex = 17
		Me._chkLaneEnabled_1.Tag = "1"
		Me._chkLaneEnabled_1.UseVisualStyleBackColor = False
		'
		'_chkLaneEnabled_3
		'
		Me._chkLaneEnabled_3.BackColor = System.Drawing.SystemColors.Control
		Me._chkLaneEnabled_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkLaneEnabled_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkLaneEnabled_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkLaneEnabled_3.Location = New System.Drawing.Point(70, 110)
		Me._chkLaneEnabled_3.Name = "_chkLaneEnabled_3"
		Me._chkLaneEnabled_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkLaneEnabled_3.Size = New System.Drawing.Size(13, 13)
		Me._chkLaneEnabled_3.TabIndex = 25
		Me._chkLaneEnabled_3.Tag = "3"
		Me._chkLaneEnabled_3.UseVisualStyleBackColor = False
		'
		'_chkLaneEnabled_0
		'
		Me._chkLaneEnabled_0.BackColor = System.Drawing.SystemColors.Control
		Me._chkLaneEnabled_0.Checked = True
		Me._chkLaneEnabled_0.CheckState = System.Windows.Forms.CheckState.Checked
		Me._chkLaneEnabled_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkLaneEnabled_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkLaneEnabled_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkLaneEnabled_0.Location = New System.Drawing.Point(70, 38)
		Me._chkLaneEnabled_0.Name = "_chkLaneEnabled_0"
		Me._chkLaneEnabled_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkLaneEnabled_0.Size = New System.Drawing.Size(13, 13)
		Me._chkLaneEnabled_0.TabIndex = 13
		Me._chkLaneEnabled_0.Tag = "0"
		Me._chkLaneEnabled_0.UseVisualStyleBackColor = False
		'
		'_chkLaneEnabled_2
		'
		Me._chkLaneEnabled_2.BackColor = System.Drawing.SystemColors.Control
		Me._chkLaneEnabled_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkLaneEnabled_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkLaneEnabled_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkLaneEnabled_2.Location = New System.Drawing.Point(70, 86)
		Me._chkLaneEnabled_2.Name = "_chkLaneEnabled_2"
		Me._chkLaneEnabled_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkLaneEnabled_2.Size = New System.Drawing.Size(13, 13)
		Me._chkLaneEnabled_2.TabIndex = 21
		Me._chkLaneEnabled_2.Tag = "2"
		Me._chkLaneEnabled_2.UseVisualStyleBackColor = False
		'
		'_txtLaneHeight_0
		'
		Me._txtLaneHeight_0.AcceptsReturn = True
		Me._txtLaneHeight_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtLaneHeight_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLaneHeight_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtLaneHeight_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLaneHeight_0.Location = New System.Drawing.Point(112, 34)
		Me._txtLaneHeight_0.MaxLength = 0
		Me._txtLaneHeight_0.Name = "_txtLaneHeight_0"
		Me._txtLaneHeight_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLaneHeight_0.Size = New System.Drawing.Size(33, 20)
		Me._txtLaneHeight_0.TabIndex = 14
		Me._txtLaneHeight_0.Text = "0"
		'
		'Label24
		'
		Me.Label24.AutoSize = True
		Me.Label24.BackColor = System.Drawing.SystemColors.Control
		Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label24.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label24.Location = New System.Drawing.Point(144, 230)
		Me.Label24.Name = "Label24"
		Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label24.Size = New System.Drawing.Size(17, 14)
		Me.Label24.TabIndex = 59
		Me.Label24.Text = "%"
		'
		'Label23
		'
		Me.Label23.AutoSize = True
		Me.Label23.BackColor = System.Drawing.SystemColors.Control
		Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label23.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label23.Location = New System.Drawing.Point(144, 206)
		Me.Label23.Name = "Label23"
		Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label23.Size = New System.Drawing.Size(17, 14)
		Me.Label23.TabIndex = 58
		Me.Label23.Text = "%"
		'
		'Label22
		'
		Me.Label22.AutoSize = True
		Me.Label22.BackColor = System.Drawing.SystemColors.Control
		Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label22.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label22.Location = New System.Drawing.Point(144, 182)
		Me.Label22.Name = "Label22"
		Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label22.Size = New System.Drawing.Size(17, 14)
		Me.Label22.TabIndex = 57
		Me.Label22.Text = "%"
		'
		'Label21
		'
		Me.Label21.AutoSize = True
		Me.Label21.BackColor = System.Drawing.SystemColors.Control
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label21.Location = New System.Drawing.Point(144, 158)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(17, 14)
		Me.Label21.TabIndex = 56
		Me.Label21.Text = "%"
		'
		'Label20
		'
		Me.Label20.AutoSize = True
		Me.Label20.BackColor = System.Drawing.SystemColors.Control
		Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label20.Location = New System.Drawing.Point(144, 134)
		Me.Label20.Name = "Label20"
		Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label20.Size = New System.Drawing.Size(17, 14)
		Me.Label20.TabIndex = 55
		Me.Label20.Text = "%"
		'
		'Label19
		'
		Me.Label19.AutoSize = True
		Me.Label19.BackColor = System.Drawing.SystemColors.Control
		Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label19.Location = New System.Drawing.Point(144, 110)
		Me.Label19.Name = "Label19"
		Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label19.Size = New System.Drawing.Size(17, 14)
		Me.Label19.TabIndex = 54
		Me.Label19.Text = "%"
		'
		'Label18
		'
		Me.Label18.AutoSize = True
		Me.Label18.BackColor = System.Drawing.SystemColors.Control
		Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label18.Location = New System.Drawing.Point(144, 86)
		Me.Label18.Name = "Label18"
		Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label18.Size = New System.Drawing.Size(17, 14)
		Me.Label18.TabIndex = 53
		Me.Label18.Text = "%"
		'
		'Label17
		'
		Me.Label17.AutoSize = True
		Me.Label17.BackColor = System.Drawing.SystemColors.Control
		Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label17.Location = New System.Drawing.Point(144, 62)
		Me.Label17.Name = "Label17"
		Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label17.Size = New System.Drawing.Size(17, 14)
		Me.Label17.TabIndex = 52
		Me.Label17.Text = "%"
		'
		'Label15
		'
		Me.Label15.AutoSize = True
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label15.Location = New System.Drawing.Point(144, 38)
		Me.Label15.Name = "Label15"
		Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label15.Size = New System.Drawing.Size(17, 14)
		Me.Label15.TabIndex = 51
		Me.Label15.Text = "%"
		'
		'Label14
		'
		Me.Label14.AutoSize = True
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label14.Location = New System.Drawing.Point(230, 14)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(61, 14)
		Me.Label14.TabIndex = 11
		Me.Label14.Text = "Lane Title"
		Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Line13
		'
		Me.Line13.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line13.Location = New System.Drawing.Point(163, 14)
		Me.Line13.Name = "Line13"
		Me.Line13.Size = New System.Drawing.Size(1, 236)
		Me.Line13.TabIndex = 60
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(116, 14)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(38, 14)
		Me.Label13.TabIndex = 10
		Me.Label13.Text = "Width"
		Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Line12
		'
		Me.Line12.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line12.Location = New System.Drawing.Point(104, 16)
		Me.Line12.Name = "Line12"
		Me.Line12.Size = New System.Drawing.Size(1, 236)
		Me.Line12.TabIndex = 61
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label12.Location = New System.Drawing.Point(56, 14)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(45, 14)
		Me.Label12.TabIndex = 9
		Me.Label12.Text = "Visible"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(25, 230)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(13, 14)
		Me.Label11.TabIndex = 44
		Me.Label11.Text = "9"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(25, 206)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(13, 14)
		Me.Label10.TabIndex = 40
		Me.Label10.Text = "8"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(25, 182)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(13, 14)
		Me.Label9.TabIndex = 36
		Me.Label9.Text = "7"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(25, 158)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(13, 14)
		Me.Label8.TabIndex = 32
		Me.Label8.Text = "6"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(25, 134)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(13, 14)
		Me.Label7.TabIndex = 28
		Me.Label7.Text = "5"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(25, 110)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(13, 14)
		Me.Label6.TabIndex = 24
		Me.Label6.Text = "4"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(25, 86)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(13, 14)
		Me.Label5.TabIndex = 20
		Me.Label5.Text = "3"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(25, 62)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(13, 14)
		Me.Label4.TabIndex = 16
		Me.Label4.Text = "2"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(25, 38)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(13, 14)
		Me.Label3.TabIndex = 12
		Me.Label3.Text = "1"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(14, 14)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(34, 14)
		Me.Label2.TabIndex = 8
		Me.Label2.Text = "Lane"
		'
		'Line11
		'
		Me.Line11.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line11.Location = New System.Drawing.Point(8, 224)
		Me.Line11.Name = "Line11"
		Me.Line11.Size = New System.Drawing.Size(346, 1)
		Me.Line11.TabIndex = 62
		'
		'Line10
		'
		Me.Line10.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line10.Location = New System.Drawing.Point(8, 200)
		Me.Line10.Name = "Line10"
		Me.Line10.Size = New System.Drawing.Size(346, 1)
		Me.Line10.TabIndex = 63
		'
		'Line9
		'
		Me.Line9.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line9.Location = New System.Drawing.Point(8, 176)
		Me.Line9.Name = "Line9"
		Me.Line9.Size = New System.Drawing.Size(346, 1)
		Me.Line9.TabIndex = 64
		'
		'Line8
		'
		Me.Line8.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line8.Location = New System.Drawing.Point(8, 152)
		Me.Line8.Name = "Line8"
		Me.Line8.Size = New System.Drawing.Size(346, 1)
		Me.Line8.TabIndex = 65
		'
		'Line7
		'
		Me.Line7.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line7.Location = New System.Drawing.Point(8, 128)
		Me.Line7.Name = "Line7"
		Me.Line7.Size = New System.Drawing.Size(346, 1)
		Me.Line7.TabIndex = 66
		'
		'Line6
		'
		Me.Line6.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line6.Location = New System.Drawing.Point(8, 104)
		Me.Line6.Name = "Line6"
		Me.Line6.Size = New System.Drawing.Size(346, 1)
		Me.Line6.TabIndex = 67
		'
		'Line5
		'
		Me.Line5.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line5.Location = New System.Drawing.Point(8, 80)
		Me.Line5.Name = "Line5"
		Me.Line5.Size = New System.Drawing.Size(346, 1)
		Me.Line5.TabIndex = 68
		'
		'Line4
		'
		Me.Line4.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line4.Location = New System.Drawing.Point(8, 56)
		Me.Line4.Name = "Line4"
		Me.Line4.Size = New System.Drawing.Size(346, 1)
		Me.Line4.TabIndex = 69
		'
		'Line2
		'
		Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line2.Location = New System.Drawing.Point(8, 32)
		Me.Line2.Name = "Line2"
		Me.Line2.Size = New System.Drawing.Size(346, 1)
		Me.Line2.TabIndex = 70
		'
		'Line1
		'
		Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
		Me.Line1.Location = New System.Drawing.Point(48, 14)
		Me.Line1.Name = "Line1"
		Me.Line1.Size = New System.Drawing.Size(1, 236)
		Me.Line1.TabIndex = 71
		'
		'txtLabelHeight
		'
		Me.txtLabelHeight.AcceptsReturn = True
		Me.txtLabelHeight.BackColor = System.Drawing.SystemColors.Window
		Me.txtLabelHeight.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLabelHeight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLabelHeight.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLabelHeight.Location = New System.Drawing.Point(80, 8)
		Me.txtLabelHeight.MaxLength = 0
		Me.txtLabelHeight.Name = "txtLabelHeight"
		Me.txtLabelHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLabelHeight.Size = New System.Drawing.Size(65, 20)
		Me.txtLabelHeight.TabIndex = 1
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(289, 327)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
		Me.cmdCancel.TabIndex = 52
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(209, 327)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(73, 25)
		Me.cmdOK.TabIndex = 51
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'cmdHelp
		'
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(8, 328)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(73, 25)
		Me.cmdHelp.TabIndex = 50
		Me.cmdHelp.Text = "&Help"
		Me.cmdHelp.UseVisualStyleBackColor = False
		'
		'Label16
		'
		Me.Label16.AutoSize = True
		Me.Label16.BackColor = System.Drawing.SystemColors.Control
		Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label16.Location = New System.Drawing.Point(149, 12)
		Me.Label16.Name = "Label16"
		Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label16.Size = New System.Drawing.Size(17, 14)
		Me.Label16.TabIndex = 2
		Me.Label16.Text = "%"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(176, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(43, 14)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Layout:"
		'
		'lblLabelHeight
		'
		Me.lblLabelHeight.AutoSize = True
		Me.lblLabelHeight.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabelHeight.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabelHeight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLabelHeight.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLabelHeight.Location = New System.Drawing.Point(8, 12)
		Me.lblLabelHeight.Name = "lblLabelHeight"
		Me.lblLabelHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabelHeight.Size = New System.Drawing.Size(69, 14)
		Me.lblLabelHeight.TabIndex = 0
		Me.lblLabelHeight.Text = "Label Height:"
		'
		'frmFlexilane
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(379, 364)
		Me.Controls.Add(Me.chkCenter)
		Me.Controls.Add(Me.chkColour)
		Me.Controls.Add(Me.cboLayout)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.txtLabelHeight)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.Label16)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.lblLabelHeight)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFlexilane"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Swimlane Properties"
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub 
#End Region 
End Class 
