Partial Class frmActivityProperties
    Inherits System.Windows.Forms.Form

    Public WithEvents txtNodeUserProperty As System.Windows.Forms.TextBox
    Public WithEvents cmdNodeAdd As System.Windows.Forms.Button
    Public WithEvents cmdNodeHide As System.Windows.Forms.Button
    Public WithEvents lblNodeUserProperty As System.Windows.Forms.Label
    Public WithEvents cmdHide As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents txtUserProperty As System.Windows.Forms.TextBox
    Public WithEvents lblUserProperty As System.Windows.Forms.Label
    Public WithEvents chkRelative As System.Windows.Forms.CheckBox
    Public WithEvents cdNavigation As System.Windows.Forms.OpenFileDialog
    Public WithEvents cmdSubAddress As System.Windows.Forms.Button
    Public WithEvents txtSubaddress As System.Windows.Forms.TextBox
    Public WithEvents cmdAddress As System.Windows.Forms.Button
    Public WithEvents cmdExternal As System.Windows.Forms.Button
    Public WithEvents optDocument As System.Windows.Forms.RadioButton
    Public WithEvents txtAddress As System.Windows.Forms.TextBox
    Public WithEvents optExternal As System.Windows.Forms.RadioButton
    Public WithEvents txtExternal As System.Windows.Forms.TextBox
    Public WithEvents lblSubAddress As System.Windows.Forms.Label
    Public WithEvents lblAddress As System.Windows.Forms.Label
    Public WithEvents fraAdvanced As System.Windows.Forms.GroupBox
    Public WithEvents optAdvanced As System.Windows.Forms.RadioButton
    Public WithEvents optDefault As System.Windows.Forms.RadioButton
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        IsInitialising = True
        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        IsInitialising = False
        InitialiseConxPointCollection()
    End Sub
    'La procédure substituée Dispose sert à nettoyer la liste des tâches.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents _imgConx_39 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_38 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_37 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_36 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_35 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_34 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_33 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_32 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_31 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_30 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_29 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_28 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_27 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_26 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_25 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_24 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_23 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_22 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_21 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_20 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_19 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_18 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_17 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_16 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_15 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_14 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_13 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_12 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_11 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_10 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_9 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_8 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_7 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_6 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_5 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_4 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_3 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConx_2 As System.Windows.Forms.PictureBox
#End Region
End Class
