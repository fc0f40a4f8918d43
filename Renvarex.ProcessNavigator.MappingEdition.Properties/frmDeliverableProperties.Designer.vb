Partial Class frmDeliverableProperties
    Inherits System.Windows.Forms.Form

    Private intTopPos(9, 9, 1) As Integer
    Private intLeftPos(9, 9, 1) As Integer
    Private intRightPos(9, 9, 1) As Integer
    Private intBottomPos(9, 9, 1) As Integer

    Public Sub New()
        MyBase.New()
        IsInitialising = True
        InitializeComponent()
        IsInitialising = False
        InitialiseConxPointCollection()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents txtUserProperty As System.Windows.Forms.TextBox
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents cmdHide As System.Windows.Forms.Button
    Public WithEvents lblUserProperty As System.Windows.Forms.Label
    Public WithEvents chkRelative As System.Windows.Forms.CheckBox
    Public WithEvents optDDDefault As System.Windows.Forms.RadioButton
    Public WithEvents optDDAdvanced As System.Windows.Forms.RadioButton
    Public WithEvents cmdSubAddress As System.Windows.Forms.Button
    Public WithEvents txtSubaddress As System.Windows.Forms.TextBox
    Public WithEvents cmdAddress As System.Windows.Forms.Button
    Public WithEvents cmdExternal As System.Windows.Forms.Button
    Public WithEvents optDDDocument As System.Windows.Forms.RadioButton
    Public WithEvents txtAddress As System.Windows.Forms.TextBox
    Public WithEvents optDDExternal As System.Windows.Forms.RadioButton
    Public WithEvents txtExternal As System.Windows.Forms.TextBox
    Public WithEvents lblSubAddress As System.Windows.Forms.Label
    Public WithEvents lblAddress As System.Windows.Forms.Label
    Public WithEvents fraAdvanced As System.Windows.Forms.GroupBox
    Public WithEvents cdNavigation As System.Windows.Forms.OpenFileDialog
    Public WithEvents txtDescription As System.Windows.Forms.TextBox
    Public WithEvents txtFormat As System.Windows.Forms.TextBox
    Public WithEvents chkFormat As System.Windows.Forms.CheckBox
    Public WithEvents cboParent As System.Windows.Forms.ComboBox
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents listOtherActivities As System.Windows.Forms.ListBox
    Public WithEvents listSuppliers As System.Windows.Forms.ListBox
    Public WithEvents cmdInAdd As System.Windows.Forms.Button
    Public WithEvents cmdInDel As System.Windows.Forms.Button
    Public WithEvents cmdOutAdd As System.Windows.Forms.Button
    Public WithEvents cmdOutDel As System.Windows.Forms.Button
    Public WithEvents listCustomers As System.Windows.Forms.ListBox
    Public WithEvents optExternal As System.Windows.Forms.RadioButton
    Public WithEvents optInternal As System.Windows.Forms.RadioButton
    Public WithEvents fraSource As System.Windows.Forms.GroupBox
    Public WithEvents lblDescription As System.Windows.Forms.Label
    Public WithEvents lblFormat As System.Windows.Forms.Label
    Public WithEvents lblParent As System.Windows.Forms.Label
    Public WithEvents lblName As System.Windows.Forms.Label
    Public WithEvents lblAA As System.Windows.Forms.Label
    Public WithEvents lblI As System.Windows.Forms.Label
    Public WithEvents lblO As System.Windows.Forms.Label
    Public WithEvents pbarDeliverable As System.Windows.Forms.ProgressBar
End Class
