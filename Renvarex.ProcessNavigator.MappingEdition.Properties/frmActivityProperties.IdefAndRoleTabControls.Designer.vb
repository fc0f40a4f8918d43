#Region "Imports directives"
Imports DevExpress.Data
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraVerticalGrid
#End Region

Partial Friend Class frmActivityProperties
    Inherits System.Windows.Forms.Form

    Public WithEvents lstIDEFOutputs As System.Windows.Forms.ListBox
    Public WithEvents lstIDEFOtherDeliverables As System.Windows.Forms.ListBox
    Public WithEvents lstIDEFInputs As System.Windows.Forms.ListBox
    Public WithEvents cmdIDEFIAdd As System.Windows.Forms.Button
    Public WithEvents cmdIDEFIDel As System.Windows.Forms.Button
    Public WithEvents cmdIDEFCAdd As System.Windows.Forms.Button
    Public WithEvents cmdIDEFCDel As System.Windows.Forms.Button
    Public WithEvents lstIDEFControls As System.Windows.Forms.ListBox

    Public WithEvents lblIDFEFO As System.Windows.Forms.Label
    Public WithEvents lblIDEFM As System.Windows.Forms.Label
    Public WithEvents lblIDEFC As System.Windows.Forms.Label
    Public WithEvents lblIDEFAD As System.Windows.Forms.Label
    Public WithEvents lblIDEFI As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tabIDEF0 As System.Windows.Forms.TabPage
    Friend WithEvents tabConnectionPoints As System.Windows.Forms.TabPage
    Friend WithEvents tabNavigation As System.Windows.Forms.TabPage
    Friend WithEvents tabProperties As System.Windows.Forms.TabPage
    Friend WithEvents tabNodeProperties As System.Windows.Forms.TabPage
    Public WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents chkNewWindow As System.Windows.Forms.CheckBox
    Private WithEvents vgridProperties As VGridControl
    Friend WithEvents tabRoleClarity As System.Windows.Forms.TabPage
    Public WithEvents lstConsulted As System.Windows.Forms.ListBox
    Public WithEvents CmdCAdd As System.Windows.Forms.Button
    Public WithEvents CmdCDel As System.Windows.Forms.Button
    Public WithEvents CmdIAdd As System.Windows.Forms.Button
    Public WithEvents CmdIDel As System.Windows.Forms.Button
    Public WithEvents lstInformed As System.Windows.Forms.ListBox
    Public WithEvents lstAvailableRoles As System.Windows.Forms.ListBox
    Public WithEvents lstResponsibility As System.Windows.Forms.ListBox

    Public WithEvents CmdRAdd As System.Windows.Forms.Button
    Public WithEvents CmdRDel As System.Windows.Forms.Button
    Public WithEvents CmdAAdd As System.Windows.Forms.Button
    Public WithEvents CmdADel As System.Windows.Forms.Button
    Public WithEvents lstAccountability As System.Windows.Forms.ListBox
    Public WithEvents lblInformed As System.Windows.Forms.Label

    Public WithEvents lblConsulted As System.Windows.Forms.Label
    Public WithEvents lblAccountability As System.Windows.Forms.Label
    Public WithEvents lblAvailableRoles As System.Windows.Forms.Label
    Public WithEvents lblResponsibility As System.Windows.Forms.Label

    Private WithEvents vgridNodeProperties As VGridControl
End Class
