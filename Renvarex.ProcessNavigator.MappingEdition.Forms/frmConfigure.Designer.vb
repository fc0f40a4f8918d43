<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigure
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
		Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
	Public WithEvents chkShowLevel As System.Windows.Forms.CheckBox
	Public WithEvents chkShowIDEF As System.Windows.Forms.CheckBox
	Friend WithEvents tabDrillDown As System.Windows.Forms.TabPage
	Friend WithEvents tabTipWindows As System.Windows.Forms.TabPage
	Friend WithEvents tabSoftwareControl As System.Windows.Forms.TabPage
	Public WithEvents chkAutoShadow As System.Windows.Forms.CheckBox
	Public WithEvents chkNamePage As System.Windows.Forms.CheckBox
	Public WithEvents chkUnconnected As System.Windows.Forms.CheckBox
	Public WithEvents chkDelOrphans As System.Windows.Forms.CheckBox
	Public WithEvents chkWarning As System.Windows.Forms.CheckBox
	Public WithEvents chkShowNewNode As System.Windows.Forms.CheckBox
	Public WithEvents chkShowNewActivity As System.Windows.Forms.CheckBox
	Public WithEvents chkShowNewDecision As System.Windows.Forms.CheckBox
	Public WithEvents chkShowNewIntDeliverable As System.Windows.Forms.CheckBox
	Public WithEvents chkShowNewExtDeliverable As System.Windows.Forms.CheckBox
	Public WithEvents chkShowNewConnector As System.Windows.Forms.CheckBox
	Public WithEvents cmdRegister As System.Windows.Forms.Button
	Public WithEvents cmdUpdates As System.Windows.Forms.Button
	Public WithEvents lblUpdates As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents tabctrlConfigure As System.Windows.Forms.TabControl
	Friend WithEvents tabFileLocations As System.Windows.Forms.TabPage
	Public WithEvents txtStencil As System.Windows.Forms.TextBox
	Public WithEvents cmdStencil As System.Windows.Forms.Button
	Public WithEvents cmdTemplate As System.Windows.Forms.Button
	Public WithEvents txtTemplate As System.Windows.Forms.TextBox
	Public WithEvents txtProperties As System.Windows.Forms.TextBox
	Public WithEvents cmdProperties As System.Windows.Forms.Button
	Public WithEvents lblStencil As System.Windows.Forms.Label
	Public WithEvents lblTemplate As System.Windows.Forms.Label
	Public WithEvents lblProperties As System.Windows.Forms.Label
	Public WithEvents chkAlert As System.Windows.Forms.CheckBox
	Friend WithEvents lblProgressDescription As System.Windows.Forms.Label
	Friend WithEvents chkShowProgress As System.Windows.Forms.CheckBox
	Public WithEvents chkAutoRoles As System.Windows.Forms.CheckBox
	Public WithEvents chkAutoVersion As System.Windows.Forms.CheckBox
	Friend WithEvents lblLineWhite As System.Windows.Forms.Label
	Friend WithEvents lblLineGrey As System.Windows.Forms.Label
	Friend WithEvents grpAdditionalInfo As System.Windows.Forms.GroupBox
	Friend WithEvents optAdditionalInfoResponsibility As System.Windows.Forms.RadioButton
	Friend WithEvents optAdditionalInfoIDLevel As System.Windows.Forms.RadioButton
	Public WithEvents chkShowRACI As System.Windows.Forms.CheckBox
	Friend WithEvents cboFetchNow As System.Windows.Forms.Button
	Friend WithEvents chkFetchOnStartUp As System.Windows.Forms.CheckBox
	Friend WithEvents txtServerPropertiesFile As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents chkAutoPopProperties As System.Windows.Forms.CheckBox
    Friend WithEvents chkPropGroupExpand As System.Windows.Forms.CheckBox

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigure))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdHelp = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.tabctrlConfigure = New System.Windows.Forms.TabControl()
		Me.tabGeneral = New System.Windows.Forms.TabPage()
		Me.chkAutoPopProperties = New System.Windows.Forms.CheckBox()
		Me.chkShowRACI = New System.Windows.Forms.CheckBox()
		Me.grpAdditionalInfo = New System.Windows.Forms.GroupBox()
		Me.optAdditionalInfoResponsibility = New System.Windows.Forms.RadioButton()
		Me.optAdditionalInfoIDLevel = New System.Windows.Forms.RadioButton()
		Me.chkPropGroupExpand = New System.Windows.Forms.CheckBox()
		Me.lblLineGrey = New System.Windows.Forms.Label()
		Me.lblLineWhite = New System.Windows.Forms.Label()
		Me.chkAutoRoles = New System.Windows.Forms.CheckBox()
		Me.lblProgressDescription = New System.Windows.Forms.Label()
		Me.chkShowProgress = New System.Windows.Forms.CheckBox()
		Me.chkAlert = New System.Windows.Forms.CheckBox()
		Me.chkShowLevel = New System.Windows.Forms.CheckBox()
		Me.chkShowIDEF = New System.Windows.Forms.CheckBox()
		Me.chkAutoVersion = New System.Windows.Forms.CheckBox()
		Me.tabFileLocations = New System.Windows.Forms.TabPage()
		Me.cboFetchNow = New System.Windows.Forms.Button()
		Me.chkFetchOnStartUp = New System.Windows.Forms.CheckBox()
		Me.txtServerPropertiesFile = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.txtStencil = New System.Windows.Forms.TextBox()
		Me.cmdStencil = New System.Windows.Forms.Button()
		Me.cmdTemplate = New System.Windows.Forms.Button()
		Me.txtTemplate = New System.Windows.Forms.TextBox()
		Me.txtProperties = New System.Windows.Forms.TextBox()
		Me.cmdProperties = New System.Windows.Forms.Button()
		Me.lblStencil = New System.Windows.Forms.Label()
		Me.lblTemplate = New System.Windows.Forms.Label()
		Me.lblProperties = New System.Windows.Forms.Label()
		Me.tabDrillDown = New System.Windows.Forms.TabPage()
		Me.chkAutoShadow = New System.Windows.Forms.CheckBox()
		Me.chkNamePage = New System.Windows.Forms.CheckBox()
		Me.chkUnconnected = New System.Windows.Forms.CheckBox()
		Me.chkDelOrphans = New System.Windows.Forms.CheckBox()
		Me.chkWarning = New System.Windows.Forms.CheckBox()
		Me.tabTipWindows = New System.Windows.Forms.TabPage()
		Me.chkShowNewNode = New System.Windows.Forms.CheckBox()
		Me.chkShowNewActivity = New System.Windows.Forms.CheckBox()
		Me.chkShowNewDecision = New System.Windows.Forms.CheckBox()
		Me.chkShowNewIntDeliverable = New System.Windows.Forms.CheckBox()
		Me.chkShowNewExtDeliverable = New System.Windows.Forms.CheckBox()
		Me.chkShowNewConnector = New System.Windows.Forms.CheckBox()
		Me.tabSoftwareControl = New System.Windows.Forms.TabPage()
		Me.cmdRegister = New System.Windows.Forms.Button()
		Me.cmdUpdates = New System.Windows.Forms.Button()
		Me.lblUpdates = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.tabctrlConfigure.SuspendLayout()
		Me.tabGeneral.SuspendLayout()
		Me.grpAdditionalInfo.SuspendLayout()
		Me.tabFileLocations.SuspendLayout()
		Me.tabDrillDown.SuspendLayout()
		Me.tabTipWindows.SuspendLayout()
		Me.tabSoftwareControl.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdHelp
		'
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.CausesValidation = False
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(8, 290)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(81, 25)
		Me.cmdHelp.TabIndex = 820
		Me.cmdHelp.Text = "&Help"
		Me.cmdHelp.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(364, 290)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(81, 25)
		Me.cmdOK.TabIndex = 830
		Me.cmdOK.Text = "Update"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = False
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(452, 290)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
		Me.cmdCancel.TabIndex = 840
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'tabctrlConfigure
		'
		Me.tabctrlConfigure.Controls.Add(Me.tabGeneral)
		Me.tabctrlConfigure.Controls.Add(Me.tabFileLocations)
		Me.tabctrlConfigure.Controls.Add(Me.tabDrillDown)
		Me.tabctrlConfigure.Controls.Add(Me.tabTipWindows)
		Me.tabctrlConfigure.Controls.Add(Me.tabSoftwareControl)
		Me.tabctrlConfigure.Location = New System.Drawing.Point(8, 8)
		Me.tabctrlConfigure.Name = "tabctrlConfigure"
		Me.tabctrlConfigure.SelectedIndex = 0
		Me.tabctrlConfigure.Size = New System.Drawing.Size(528, 271)
		Me.tabctrlConfigure.TabIndex = 10
		'
		'tabGeneral
		'
		Me.tabGeneral.Controls.Add(Me.chkAutoPopProperties)
		Me.tabGeneral.Controls.Add(Me.chkShowRACI)
		Me.tabGeneral.Controls.Add(Me.grpAdditionalInfo)
		Me.tabGeneral.Controls.Add(Me.chkPropGroupExpand)
		Me.tabGeneral.Controls.Add(Me.lblLineGrey)
		Me.tabGeneral.Controls.Add(Me.lblLineWhite)
		Me.tabGeneral.Controls.Add(Me.chkAutoRoles)
		Me.tabGeneral.Controls.Add(Me.lblProgressDescription)
		Me.tabGeneral.Controls.Add(Me.chkShowProgress)
		Me.tabGeneral.Controls.Add(Me.chkAlert)
		Me.tabGeneral.Controls.Add(Me.chkShowLevel)
		Me.tabGeneral.Controls.Add(Me.chkShowIDEF)
		Me.tabGeneral.Controls.Add(Me.chkAutoVersion)
		Me.tabGeneral.Location = New System.Drawing.Point(4, 23)
		Me.tabGeneral.Name = "tabGeneral"
		Me.tabGeneral.Size = New System.Drawing.Size(520, 244)
		Me.tabGeneral.TabIndex = 1
		Me.tabGeneral.Text = "General"
		'
		'chkAutoPopProperties
		'
		Me.chkAutoPopProperties.AutoSize = True
		Me.chkAutoPopProperties.Location = New System.Drawing.Point(272, 192)
		Me.chkAutoPopProperties.Name = "chkAutoPopProperties"
		Me.chkAutoPopProperties.Size = New System.Drawing.Size(209, 18)
		Me.chkAutoPopProperties.TabIndex = 10
		Me.chkAutoPopProperties.Text = "Auto-pop Properties after Tip Window"
		Me.chkAutoPopProperties.UseVisualStyleBackColor = True
		Me.chkAutoPopProperties.Visible = False
		'
		'chkShowRACI
		'
		Me.chkShowRACI.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowRACI.CausesValidation = False
		Me.chkShowRACI.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowRACI.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowRACI.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowRACI.Location = New System.Drawing.Point(16, 176)
		Me.chkShowRACI.Name = "chkShowRACI"
		Me.chkShowRACI.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowRACI.Size = New System.Drawing.Size(152, 32)
		Me.chkShowRACI.TabIndex = 6
		Me.chkShowRACI.Text = "Use the &Role Clarity Tab"
		Me.chkShowRACI.UseVisualStyleBackColor = False
		'
		'grpAdditionalInfo
		'
		Me.grpAdditionalInfo.Controls.Add(Me.optAdditionalInfoResponsibility)
		Me.grpAdditionalInfo.Controls.Add(Me.optAdditionalInfoIDLevel)
		Me.grpAdditionalInfo.Location = New System.Drawing.Point(272, 42)
		Me.grpAdditionalInfo.Name = "grpAdditionalInfo"
		Me.grpAdditionalInfo.Size = New System.Drawing.Size(180, 70)
		Me.grpAdditionalInfo.TabIndex = 8
		Me.grpAdditionalInfo.TabStop = False
		Me.grpAdditionalInfo.Text = "Activity Additional Info Fields"
		'
		'optAdditionalInfoResponsibility
		'
		Me.optAdditionalInfoResponsibility.AutoSize = True
		Me.optAdditionalInfoResponsibility.Location = New System.Drawing.Point(7, 45)
		Me.optAdditionalInfoResponsibility.Name = "optAdditionalInfoResponsibility"
		Me.optAdditionalInfoResponsibility.Size = New System.Drawing.Size(91, 18)
		Me.optAdditionalInfoResponsibility.TabIndex = 1
		Me.optAdditionalInfoResponsibility.TabStop = True
		Me.optAdditionalInfoResponsibility.Text = "Responsibility"
		Me.optAdditionalInfoResponsibility.UseVisualStyleBackColor = True
		'
		'optAdditionalInfoIDLevel
		'
		Me.optAdditionalInfoIDLevel.AutoSize = True
		Me.optAdditionalInfoIDLevel.Location = New System.Drawing.Point(7, 20)
		Me.optAdditionalInfoIDLevel.Name = "optAdditionalInfoIDLevel"
		Me.optAdditionalInfoIDLevel.Size = New System.Drawing.Size(73, 18)
		Me.optAdditionalInfoIDLevel.TabIndex = 0
		Me.optAdditionalInfoIDLevel.TabStop = True
		Me.optAdditionalInfoIDLevel.Text = "ID && Level"
		Me.optAdditionalInfoIDLevel.UseVisualStyleBackColor = True
		'
		'chkPropGroupExpand
		'
		Me.chkPropGroupExpand.Location = New System.Drawing.Point(16, 147)
		Me.chkPropGroupExpand.Name = "chkPropGroupExpand"
		Me.chkPropGroupExpand.Size = New System.Drawing.Size(216, 32)
		Me.chkPropGroupExpand.TabIndex = 5
		Me.chkPropGroupExpand.Text = "Aut&o-expand element property groups"
		'
		'lblLineGrey
		'
		Me.lblLineGrey.BackColor = System.Drawing.SystemColors.ControlDark
		Me.lblLineGrey.Location = New System.Drawing.Point(259, 8)
		Me.lblLineGrey.Name = "lblLineGrey"
		Me.lblLineGrey.Size = New System.Drawing.Size(1, 190)
		Me.lblLineGrey.TabIndex = 10
		'
		'lblLineWhite
		'
		Me.lblLineWhite.BackColor = System.Drawing.SystemColors.ControlLightLight
		Me.lblLineWhite.Location = New System.Drawing.Point(259, 8)
		Me.lblLineWhite.Name = "lblLineWhite"
		Me.lblLineWhite.Size = New System.Drawing.Size(2, 190)
		Me.lblLineWhite.TabIndex = 9
		'
		'chkAutoRoles
		'
		Me.chkAutoRoles.BackColor = System.Drawing.SystemColors.Control
		Me.chkAutoRoles.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAutoRoles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAutoRoles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAutoRoles.Location = New System.Drawing.Point(16, 42)
		Me.chkAutoRoles.Name = "chkAutoRoles"
		Me.chkAutoRoles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAutoRoles.Size = New System.Drawing.Size(216, 32)
		Me.chkAutoRoles.TabIndex = 2
		Me.chkAutoRoles.Text = "&Auto-fill Node roles based on previous entries"
		Me.chkAutoRoles.UseVisualStyleBackColor = False
		'
		'lblProgressDescription
		'
		Me.lblProgressDescription.Location = New System.Drawing.Point(272, 147)
		Me.lblProgressDescription.Name = "lblProgressDescription"
		Me.lblProgressDescription.Size = New System.Drawing.Size(240, 32)
		Me.lblProgressDescription.TabIndex = 100
		Me.lblProgressDescription.Text = "(This option will not take effect until you next open a Process Navigator Map)"
		'
		'chkShowProgress
		'
		Me.chkShowProgress.Location = New System.Drawing.Point(272, 123)
		Me.chkShowProgress.Name = "chkShowProgress"
		Me.chkShowProgress.Size = New System.Drawing.Size(240, 17)
		Me.chkShowProgress.TabIndex = 9
		Me.chkShowProgress.Text = "&Show Process Navigator Progress windows"
		'
		'chkAlert
		'
		Me.chkAlert.BackColor = System.Drawing.SystemColors.Control
		Me.chkAlert.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAlert.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAlert.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlert.Location = New System.Drawing.Point(16, 112)
		Me.chkAlert.Name = "chkAlert"
		Me.chkAlert.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAlert.Size = New System.Drawing.Size(240, 32)
		Me.chkAlert.TabIndex = 4
		Me.chkAlert.Text = "A&lert the user on invalid connection and request action"
		Me.chkAlert.UseVisualStyleBackColor = False
		'
		'chkShowLevel
		'
		Me.chkShowLevel.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowLevel.CausesValidation = False
		Me.chkShowLevel.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowLevel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowLevel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowLevel.Location = New System.Drawing.Point(272, 8)
		Me.chkShowLevel.Name = "chkShowLevel"
		Me.chkShowLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowLevel.Size = New System.Drawing.Size(224, 32)
		Me.chkShowLevel.TabIndex = 7
		Me.chkShowLevel.Text = "&Display additional info on Activities"
		Me.chkShowLevel.UseVisualStyleBackColor = False
		'
		'chkShowIDEF
		'
		Me.chkShowIDEF.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowIDEF.CausesValidation = False
		Me.chkShowIDEF.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowIDEF.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowIDEF.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowIDEF.Location = New System.Drawing.Point(16, 7)
		Me.chkShowIDEF.Name = "chkShowIDEF"
		Me.chkShowIDEF.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowIDEF.Size = New System.Drawing.Size(152, 32)
		Me.chkShowIDEF.TabIndex = 1
		Me.chkShowIDEF.Text = "&Use the IDEF0 Standard"
		Me.chkShowIDEF.UseVisualStyleBackColor = False
		'
		'chkAutoVersion
		'
		Me.chkAutoVersion.BackColor = System.Drawing.SystemColors.Control
		Me.chkAutoVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAutoVersion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAutoVersion.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAutoVersion.Location = New System.Drawing.Point(16, 77)
		Me.chkAutoVersion.Name = "chkAutoVersion"
		Me.chkAutoVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAutoVersion.Size = New System.Drawing.Size(240, 32)
		Me.chkAutoVersion.TabIndex = 3
		Me.chkAutoVersion.Text = "Au&to-fill Node &version management based on previous entries"
		Me.chkAutoVersion.UseVisualStyleBackColor = False
		'
		'tabFileLocations
		'
		Me.tabFileLocations.Controls.Add(Me.cboFetchNow)
		Me.tabFileLocations.Controls.Add(Me.chkFetchOnStartUp)
		Me.tabFileLocations.Controls.Add(Me.txtServerPropertiesFile)
		Me.tabFileLocations.Controls.Add(Me.Label2)
		Me.tabFileLocations.Controls.Add(Me.txtStencil)
		Me.tabFileLocations.Controls.Add(Me.cmdStencil)
		Me.tabFileLocations.Controls.Add(Me.cmdTemplate)
		Me.tabFileLocations.Controls.Add(Me.txtTemplate)
		Me.tabFileLocations.Controls.Add(Me.txtProperties)
		Me.tabFileLocations.Controls.Add(Me.cmdProperties)
		Me.tabFileLocations.Controls.Add(Me.lblStencil)
		Me.tabFileLocations.Controls.Add(Me.lblTemplate)
		Me.tabFileLocations.Controls.Add(Me.lblProperties)
		Me.tabFileLocations.Location = New System.Drawing.Point(4, 23)
		Me.tabFileLocations.Name = "tabFileLocations"
		Me.tabFileLocations.Size = New System.Drawing.Size(520, 244)
		Me.tabFileLocations.TabIndex = 10
		Me.tabFileLocations.Text = "File Locations"
		'
		'cboFetchNow
		'
		Me.cboFetchNow.Location = New System.Drawing.Point(428, 156)
		Me.cboFetchNow.Name = "cboFetchNow"
		Me.cboFetchNow.Size = New System.Drawing.Size(75, 23)
		Me.cboFetchNow.TabIndex = 194
		Me.cboFetchNow.Text = "Reload Now"
		Me.cboFetchNow.UseVisualStyleBackColor = True
		'
		'chkFetchOnStartUp
		'
		Me.chkFetchOnStartUp.AutoSize = True
		Me.chkFetchOnStartUp.Location = New System.Drawing.Point(19, 195)
		Me.chkFetchOnStartUp.Name = "chkFetchOnStartUp"
		Me.chkFetchOnStartUp.Size = New System.Drawing.Size(170, 18)
		Me.chkFetchOnStartUp.TabIndex = 196
		Me.chkFetchOnStartUp.Text = "Automatically fetch on startup"
		Me.chkFetchOnStartUp.UseVisualStyleBackColor = True
		'
		'txtServerPropertiesFile
		'
		Me.txtServerPropertiesFile.Location = New System.Drawing.Point(19, 158)
		Me.txtServerPropertiesFile.Name = "txtServerPropertiesFile"
		Me.txtServerPropertiesFile.Size = New System.Drawing.Size(396, 20)
		Me.txtServerPropertiesFile.TabIndex = 192
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(16, 121)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(457, 29)
		Me.Label2.TabIndex = 191
		Me.Label2.Text = "To automatically update the Properties file from a Process Library Server, enter the http:// location of the file below:"
		'
		'txtStencil
		'
		Me.txtStencil.AcceptsReturn = True
		Me.txtStencil.BackColor = System.Drawing.SystemColors.Window
		Me.txtStencil.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtStencil.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtStencil.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtStencil.Location = New System.Drawing.Point(104, 80)
		Me.txtStencil.MaxLength = 0
		Me.txtStencil.Name = "txtStencil"
		Me.txtStencil.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtStencil.Size = New System.Drawing.Size(311, 20)
		Me.txtStencil.TabIndex = 180
		'
		'cmdStencil
		'
		Me.cmdStencil.BackColor = System.Drawing.SystemColors.Control
		Me.cmdStencil.CausesValidation = False
		Me.cmdStencil.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdStencil.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdStencil.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdStencil.Location = New System.Drawing.Point(428, 78)
		Me.cmdStencil.Name = "cmdStencil"
		Me.cmdStencil.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdStencil.Size = New System.Drawing.Size(73, 25)
		Me.cmdStencil.TabIndex = 190
		Me.cmdStencil.Text = "Br&owse..."
		Me.cmdStencil.UseVisualStyleBackColor = False
		'
		'cmdTemplate
		'
		Me.cmdTemplate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTemplate.CausesValidation = False
		Me.cmdTemplate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTemplate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdTemplate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTemplate.Location = New System.Drawing.Point(428, 46)
		Me.cmdTemplate.Name = "cmdTemplate"
		Me.cmdTemplate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTemplate.Size = New System.Drawing.Size(73, 25)
		Me.cmdTemplate.TabIndex = 160
		Me.cmdTemplate.Text = "B&rowse..."
		Me.cmdTemplate.UseVisualStyleBackColor = False
		'
		'txtTemplate
		'
		Me.txtTemplate.AcceptsReturn = True
		Me.txtTemplate.BackColor = System.Drawing.SystemColors.Window
		Me.txtTemplate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTemplate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtTemplate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTemplate.Location = New System.Drawing.Point(104, 48)
		Me.txtTemplate.MaxLength = 0
		Me.txtTemplate.Name = "txtTemplate"
		Me.txtTemplate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTemplate.Size = New System.Drawing.Size(311, 20)
		Me.txtTemplate.TabIndex = 150
		'
		'txtProperties
		'
		Me.txtProperties.AcceptsReturn = True
		Me.txtProperties.BackColor = System.Drawing.SystemColors.Window
		Me.txtProperties.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtProperties.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtProperties.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtProperties.Location = New System.Drawing.Point(104, 16)
		Me.txtProperties.MaxLength = 0
		Me.txtProperties.Name = "txtProperties"
		Me.txtProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtProperties.Size = New System.Drawing.Size(311, 20)
		Me.txtProperties.TabIndex = 120
		'
		'cmdProperties
		'
		Me.cmdProperties.BackColor = System.Drawing.SystemColors.Control
		Me.cmdProperties.CausesValidation = False
		Me.cmdProperties.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdProperties.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdProperties.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdProperties.Location = New System.Drawing.Point(428, 14)
		Me.cmdProperties.Name = "cmdProperties"
		Me.cmdProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdProperties.Size = New System.Drawing.Size(73, 25)
		Me.cmdProperties.TabIndex = 130
		Me.cmdProperties.Text = "&Browse..."
		Me.cmdProperties.UseVisualStyleBackColor = False
		'
		'lblStencil
		'
		Me.lblStencil.AutoSize = True
		Me.lblStencil.BackColor = System.Drawing.SystemColors.Control
		Me.lblStencil.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStencil.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStencil.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStencil.Location = New System.Drawing.Point(16, 82)
		Me.lblStencil.Name = "lblStencil"
		Me.lblStencil.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStencil.Size = New System.Drawing.Size(58, 14)
		Me.lblStencil.TabIndex = 170
		Me.lblStencil.Text = "&Stencil File"
		'
		'lblTemplate
		'
		Me.lblTemplate.AutoSize = True
		Me.lblTemplate.BackColor = System.Drawing.SystemColors.Control
		Me.lblTemplate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTemplate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTemplate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTemplate.Location = New System.Drawing.Point(16, 50)
		Me.lblTemplate.Name = "lblTemplate"
		Me.lblTemplate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTemplate.Size = New System.Drawing.Size(68, 14)
		Me.lblTemplate.TabIndex = 140
		Me.lblTemplate.Text = "&Template File"
		'
		'lblProperties
		'
		Me.lblProperties.AutoSize = True
		Me.lblProperties.BackColor = System.Drawing.SystemColors.Control
		Me.lblProperties.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblProperties.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblProperties.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblProperties.Location = New System.Drawing.Point(16, 18)
		Me.lblProperties.Name = "lblProperties"
		Me.lblProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblProperties.Size = New System.Drawing.Size(75, 14)
		Me.lblProperties.TabIndex = 110
		Me.lblProperties.Text = "&Properties File"
		'
		'tabDrillDown
		'
		Me.tabDrillDown.Controls.Add(Me.chkAutoShadow)
		Me.tabDrillDown.Controls.Add(Me.chkNamePage)
		Me.tabDrillDown.Controls.Add(Me.chkUnconnected)
		Me.tabDrillDown.Controls.Add(Me.chkDelOrphans)
		Me.tabDrillDown.Controls.Add(Me.chkWarning)
		Me.tabDrillDown.Location = New System.Drawing.Point(4, 23)
		Me.tabDrillDown.Name = "tabDrillDown"
		Me.tabDrillDown.Size = New System.Drawing.Size(520, 244)
		Me.tabDrillDown.TabIndex = 20
		Me.tabDrillDown.Text = "Drill-Down"
		'
		'chkAutoShadow
		'
		Me.chkAutoShadow.AutoSize = True
		Me.chkAutoShadow.BackColor = System.Drawing.SystemColors.Control
		Me.chkAutoShadow.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAutoShadow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAutoShadow.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAutoShadow.Location = New System.Drawing.Point(16, 128)
		Me.chkAutoShadow.Name = "chkAutoShadow"
		Me.chkAutoShadow.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAutoShadow.Size = New System.Drawing.Size(154, 18)
		Me.chkAutoShadow.TabIndex = 240
		Me.chkAutoShadow.Text = "A&utomatically add shadow"
		Me.chkAutoShadow.UseVisualStyleBackColor = False
		'
		'chkNamePage
		'
		Me.chkNamePage.AutoSize = True
		Me.chkNamePage.BackColor = System.Drawing.SystemColors.Control
		Me.chkNamePage.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkNamePage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkNamePage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkNamePage.Location = New System.Drawing.Point(16, 100)
		Me.chkNamePage.Name = "chkNamePage"
		Me.chkNamePage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkNamePage.Size = New System.Drawing.Size(216, 18)
		Me.chkNamePage.TabIndex = 230
		Me.chkNamePage.Text = "N&ame the page the same as the Activity"
		Me.chkNamePage.UseVisualStyleBackColor = False
		'
		'chkUnconnected
		'
		Me.chkUnconnected.AutoSize = True
		Me.chkUnconnected.BackColor = System.Drawing.SystemColors.Control
		Me.chkUnconnected.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkUnconnected.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkUnconnected.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkUnconnected.Location = New System.Drawing.Point(16, 72)
		Me.chkUnconnected.Name = "chkUnconnected"
		Me.chkUnconnected.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkUnconnected.Size = New System.Drawing.Size(249, 18)
		Me.chkUnconnected.TabIndex = 220
		Me.chkUnconnected.Text = "E&nable unconnected deliverable to be orphans"
		Me.chkUnconnected.UseVisualStyleBackColor = False
		'
		'chkDelOrphans
		'
		Me.chkDelOrphans.AutoSize = True
		Me.chkDelOrphans.BackColor = System.Drawing.SystemColors.Control
		Me.chkDelOrphans.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDelOrphans.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDelOrphans.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDelOrphans.Location = New System.Drawing.Point(16, 44)
		Me.chkDelOrphans.Name = "chkDelOrphans"
		Me.chkDelOrphans.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDelOrphans.Size = New System.Drawing.Size(101, 18)
		Me.chkDelOrphans.TabIndex = 210
		Me.chkDelOrphans.Text = "D&elete Orphans"
		Me.chkDelOrphans.UseVisualStyleBackColor = False
		'
		'chkWarning
		'
		Me.chkWarning.AutoSize = True
		Me.chkWarning.BackColor = System.Drawing.SystemColors.Control
		Me.chkWarning.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkWarning.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkWarning.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWarning.Location = New System.Drawing.Point(16, 16)
		Me.chkWarning.Name = "chkWarning"
		Me.chkWarning.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkWarning.Size = New System.Drawing.Size(98, 18)
		Me.chkWarning.TabIndex = 200
		Me.chkWarning.Text = "&Show Warning"
		Me.chkWarning.UseVisualStyleBackColor = False
		'
		'tabTipWindows
		'
		Me.tabTipWindows.Controls.Add(Me.chkShowNewNode)
		Me.tabTipWindows.Controls.Add(Me.chkShowNewActivity)
		Me.tabTipWindows.Controls.Add(Me.chkShowNewDecision)
		Me.tabTipWindows.Controls.Add(Me.chkShowNewIntDeliverable)
		Me.tabTipWindows.Controls.Add(Me.chkShowNewExtDeliverable)
		Me.tabTipWindows.Controls.Add(Me.chkShowNewConnector)
		Me.tabTipWindows.Location = New System.Drawing.Point(4, 23)
		Me.tabTipWindows.Name = "tabTipWindows"
		Me.tabTipWindows.Size = New System.Drawing.Size(520, 244)
		Me.tabTipWindows.TabIndex = 27
		Me.tabTipWindows.Text = "Tip Windows"
		'
		'chkShowNewNode
		'
		Me.chkShowNewNode.AutoSize = True
		Me.chkShowNewNode.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowNewNode.Checked = True
		Me.chkShowNewNode.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkShowNewNode.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowNewNode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowNewNode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowNewNode.Location = New System.Drawing.Point(16, 128)
		Me.chkShowNewNode.Name = "chkShowNewNode"
		Me.chkShowNewNode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowNewNode.Size = New System.Drawing.Size(176, 18)
		Me.chkShowNewNode.TabIndex = 290
		Me.chkShowNewNode.Text = "Show tip on creation of a Node"
		Me.chkShowNewNode.UseVisualStyleBackColor = False
		'
		'chkShowNewActivity
		'
		Me.chkShowNewActivity.AutoSize = True
		Me.chkShowNewActivity.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowNewActivity.Checked = True
		Me.chkShowNewActivity.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkShowNewActivity.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowNewActivity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowNewActivity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowNewActivity.Location = New System.Drawing.Point(16, 16)
		Me.chkShowNewActivity.Name = "chkShowNewActivity"
		Me.chkShowNewActivity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowNewActivity.Size = New System.Drawing.Size(192, 18)
		Me.chkShowNewActivity.TabIndex = 250
		Me.chkShowNewActivity.Text = "Show tip on creation of an Activity"
		Me.chkShowNewActivity.UseVisualStyleBackColor = False
		'
		'chkShowNewDecision
		'
		Me.chkShowNewDecision.AutoSize = True
		Me.chkShowNewDecision.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowNewDecision.Checked = True
		Me.chkShowNewDecision.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkShowNewDecision.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowNewDecision.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowNewDecision.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowNewDecision.Location = New System.Drawing.Point(16, 44)
		Me.chkShowNewDecision.Name = "chkShowNewDecision"
		Me.chkShowNewDecision.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowNewDecision.Size = New System.Drawing.Size(192, 18)
		Me.chkShowNewDecision.TabIndex = 260
		Me.chkShowNewDecision.Text = "Show tip on creation of a Decision"
		Me.chkShowNewDecision.UseVisualStyleBackColor = False
		'
		'chkShowNewIntDeliverable
		'
		Me.chkShowNewIntDeliverable.AutoSize = True
		Me.chkShowNewIntDeliverable.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowNewIntDeliverable.Checked = True
		Me.chkShowNewIntDeliverable.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkShowNewIntDeliverable.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowNewIntDeliverable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowNewIntDeliverable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowNewIntDeliverable.Location = New System.Drawing.Point(16, 72)
		Me.chkShowNewIntDeliverable.Name = "chkShowNewIntDeliverable"
		Me.chkShowNewIntDeliverable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowNewIntDeliverable.Size = New System.Drawing.Size(248, 18)
		Me.chkShowNewIntDeliverable.TabIndex = 270
		Me.chkShowNewIntDeliverable.Text = "Show tip on creation of an Internal Deliverable"
		Me.chkShowNewIntDeliverable.UseVisualStyleBackColor = False
		'
		'chkShowNewExtDeliverable
		'
		Me.chkShowNewExtDeliverable.AutoSize = True
		Me.chkShowNewExtDeliverable.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowNewExtDeliverable.Checked = True
		Me.chkShowNewExtDeliverable.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkShowNewExtDeliverable.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowNewExtDeliverable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowNewExtDeliverable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowNewExtDeliverable.Location = New System.Drawing.Point(16, 100)
		Me.chkShowNewExtDeliverable.Name = "chkShowNewExtDeliverable"
		Me.chkShowNewExtDeliverable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowNewExtDeliverable.Size = New System.Drawing.Size(252, 18)
		Me.chkShowNewExtDeliverable.TabIndex = 280
		Me.chkShowNewExtDeliverable.Text = "Show tip on creation of an External Deliverable"
		Me.chkShowNewExtDeliverable.UseVisualStyleBackColor = False
		'
		'chkShowNewConnector
		'
		Me.chkShowNewConnector.AutoSize = True
		Me.chkShowNewConnector.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowNewConnector.Checked = True
		Me.chkShowNewConnector.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkShowNewConnector.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowNewConnector.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowNewConnector.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowNewConnector.Location = New System.Drawing.Point(16, 156)
		Me.chkShowNewConnector.Name = "chkShowNewConnector"
		Me.chkShowNewConnector.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowNewConnector.Size = New System.Drawing.Size(245, 18)
		Me.chkShowNewConnector.TabIndex = 300
		Me.chkShowNewConnector.Text = "Show tip on creation of a Dynamic Connector"
		Me.chkShowNewConnector.UseVisualStyleBackColor = False
		'
		'tabSoftwareControl
		'
		Me.tabSoftwareControl.Controls.Add(Me.cmdRegister)
		Me.tabSoftwareControl.Controls.Add(Me.cmdUpdates)
		Me.tabSoftwareControl.Controls.Add(Me.lblUpdates)
		Me.tabSoftwareControl.Controls.Add(Me.Label3)
		Me.tabSoftwareControl.Controls.Add(Me.Label1)
		Me.tabSoftwareControl.Location = New System.Drawing.Point(4, 23)
		Me.tabSoftwareControl.Name = "tabSoftwareControl"
		Me.tabSoftwareControl.Size = New System.Drawing.Size(520, 244)
		Me.tabSoftwareControl.TabIndex = 34
		Me.tabSoftwareControl.Text = "Software Control"
		'
		'cmdRegister
		'
		Me.cmdRegister.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRegister.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRegister.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRegister.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRegister.Location = New System.Drawing.Point(24, 56)
		Me.cmdRegister.Name = "cmdRegister"
		Me.cmdRegister.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRegister.Size = New System.Drawing.Size(120, 25)
		Me.cmdRegister.TabIndex = 330
		Me.cmdRegister.Text = "&About"
		Me.cmdRegister.UseVisualStyleBackColor = False
		'
		'cmdUpdates
		'
		Me.cmdUpdates.BackColor = System.Drawing.SystemColors.Control
		Me.cmdUpdates.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUpdates.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdUpdates.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdUpdates.Location = New System.Drawing.Point(24, 112)
		Me.cmdUpdates.Name = "cmdUpdates"
		Me.cmdUpdates.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUpdates.Size = New System.Drawing.Size(120, 25)
		Me.cmdUpdates.TabIndex = 350
		Me.cmdUpdates.Text = "&Check For Updates"
		Me.cmdUpdates.UseVisualStyleBackColor = False
		'
		'lblUpdates
		'
		Me.lblUpdates.AutoSize = True
		Me.lblUpdates.BackColor = System.Drawing.SystemColors.Control
		Me.lblUpdates.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUpdates.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUpdates.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUpdates.Location = New System.Drawing.Point(24, 96)
		Me.lblUpdates.Name = "lblUpdates"
		Me.lblUpdates.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUpdates.Size = New System.Drawing.Size(409, 14)
		Me.lblUpdates.TabIndex = 340
		Me.lblUpdates.Text = "Check to see if your software is the latest version and if any updates are available."
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(24, 40)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(298, 14)
		Me.Label3.TabIndex = 320
		Me.Label3.Text = "Check to see what version of Process Navigator is installed."
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(16, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(181, 14)
		Me.Label1.TabIndex = 310
		Me.Label1.Text = "Please use the 2 buttons below to: -"
		'
		'frmConfigure
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(546, 327)
		Me.Controls.Add(Me.tabctrlConfigure)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(123, 130)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = c_mstrModuleName
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Mapping Options"
		Me.tabctrlConfigure.ResumeLayout(False)
		Me.tabGeneral.ResumeLayout(False)
		Me.tabGeneral.PerformLayout()
		Me.grpAdditionalInfo.ResumeLayout(False)
		Me.grpAdditionalInfo.PerformLayout()
		Me.tabFileLocations.ResumeLayout(False)
		Me.tabFileLocations.PerformLayout()
		Me.tabDrillDown.ResumeLayout(False)
		Me.tabDrillDown.PerformLayout()
		Me.tabTipWindows.ResumeLayout(False)
		Me.tabTipWindows.PerformLayout()
		Me.tabSoftwareControl.ResumeLayout(False)
		Me.tabSoftwareControl.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
End Class
