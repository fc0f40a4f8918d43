Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        IsInitialising = True
        InitializeComponent()
        IsInitialising = False
        mdlMain.gEventProgress = mdlMain.gEventProgress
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
    Public WithEvents txtLogArchiveLocation As System.Windows.Forms.TextBox
    Public WithEvents cmdLogArchiveLocation As System.Windows.Forms.Button
    Public WithEvents cmdTaskDefinitionFile As System.Windows.Forms.Button
    Public WithEvents txtTaskDefinitionFile As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Line8 As System.Windows.Forms.Label
    Public WithEvents lblLogArchiveLocation As System.Windows.Forms.Label
    Public WithEvents lblTaskDefinitionFile As System.Windows.Forms.Label
    Public WithEvents Line6 As System.Windows.Forms.Label
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents fraSample4 As System.Windows.Forms.GroupBox
    Public WithEvents _picOptions_3 As System.Windows.Forms.Panel
    Public WithEvents fraSample3 As System.Windows.Forms.GroupBox
    Public WithEvents _picOptions_2 As System.Windows.Forms.Panel
    Public WithEvents fraSample2 As System.Windows.Forms.GroupBox
    Public WithEvents _picOptions_1 As System.Windows.Forms.Panel
    Friend WithEvents tabControlOptions As System.Windows.Forms.TabControl
    Friend WithEvents tabMapLocations As System.Windows.Forms.TabPage
    Friend WithEvents tabOffPageConnectors As System.Windows.Forms.TabPage
    Friend WithEvents tabCommandLineAutomation As System.Windows.Forms.TabPage
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents picOPCDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents grpOPCStyle As System.Windows.Forms.GroupBox
    Friend WithEvents optMultipleOPC As System.Windows.Forms.RadioButton
    Friend WithEvents optSingleOPC As System.Windows.Forms.RadioButton
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optOPCLinkTypeName As System.Windows.Forms.RadioButton
    Friend WithEvents optOPCLinkTypeProperty As System.Windows.Forms.RadioButton
    Friend WithEvents optOPCLinkTypeNameAndProperty As System.Windows.Forms.RadioButton
    Friend WithEvents tabExcel As System.Windows.Forms.TabPage
    Friend WithEvents grpExcelImport As System.Windows.Forms.GroupBox
    Friend WithEvents lblMaxNonRenvarexShapes As System.Windows.Forms.Label
    Friend WithEvents udMaxNonRenvarexShapes As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpRefreshExcel As System.Windows.Forms.GroupBox
    Friend WithEvents tabExport As System.Windows.Forms.TabPage
    Friend WithEvents grpExcelExport As System.Windows.Forms.GroupBox
    Friend WithEvents chkBlockExport As System.Windows.Forms.CheckBox
    Public WithEvents txtPropertiesXMLFile As System.Windows.Forms.TextBox
    Public WithEvents cmdPropertiesXMLFile As System.Windows.Forms.Button
    Friend WithEvents chkOverrideDataTypes As System.Windows.Forms.CheckBox
    Friend WithEvents btnLoadDataTypes As System.Windows.Forms.Button
    Friend WithEvents dgDataTypes As System.Windows.Forms.DataGridView
    Friend WithEvents lblPropertiesStatus As System.Windows.Forms.Label
    Friend WithEvents colProperty As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colrowVisioDataType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tabFeaturePreviews As System.Windows.Forms.TabPage
    Friend WithEvents chk1FeedbackEmail As System.Windows.Forms.CheckBox
    Friend WithEvents tabReplaceHyperlink As System.Windows.Forms.TabPage
    Friend WithEvents tabE2E As System.Windows.Forms.TabPage
    Friend WithEvents chkUngroupOnDrop As System.Windows.Forms.CheckBox
    Friend WithEvents chkWhiteSpaceIsSignificant As System.Windows.Forms.CheckBox
    Friend WithEvents tabMapMaintenance As System.Windows.Forms.TabPage
    Friend WithEvents chkDeleteDuplicates As System.Windows.Forms.CheckBox
    Friend WithEvents chkCreateLabel As System.Windows.Forms.CheckBox
    Friend WithEvents chkProcessIslands As System.Windows.Forms.CheckBox
    Friend WithEvents chkTopLevelLinkOnly As System.Windows.Forms.CheckBox
    Friend WithEvents txtLevelPropertyName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents grpRollbacks As System.Windows.Forms.GroupBox
    Friend WithEvents rbRollbackPruneAndKeep As System.Windows.Forms.RadioButton
    Friend WithEvents rbRollbackDelete As System.Windows.Forms.RadioButton
End Class
