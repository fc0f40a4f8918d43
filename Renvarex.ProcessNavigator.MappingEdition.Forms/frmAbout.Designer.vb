<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lvwVersionInfo = New System.Windows.Forms.ListView()
        Me.colHeadFileName = New System.Windows.Forms.ColumnHeader()
        Me.colHeadVersion = New System.Windows.Forms.ColumnHeader()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(500, 24)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Process Navigator Mapping Edition"
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(12, 40)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(500, 16)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Text = "version"
        '
        'lvwVersionInfo
        '
        Me.lvwVersionInfo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colHeadFileName, Me.colHeadVersion})
        Me.lvwVersionInfo.FullRowSelect = True
        Me.lvwVersionInfo.Location = New System.Drawing.Point(12, 64)
        Me.lvwVersionInfo.Name = "lvwVersionInfo"
        Me.lvwVersionInfo.Size = New System.Drawing.Size(500, 200)
        Me.lvwVersionInfo.TabIndex = 2
        Me.lvwVersionInfo.View = System.Windows.Forms.View.Details
        '
        'colHeadFileName
        '
        Me.colHeadFileName.Text = "File Name"
        Me.colHeadFileName.Width = 380
        '
        'colHeadVersion
        '
        Me.colHeadVersion.Text = "Version"
        Me.colHeadVersion.Width = 100
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(437, 272)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        '
        'frmAbout
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(524, 307)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lvwVersionInfo)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About Process Navigator"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lvwVersionInfo As System.Windows.Forms.ListView
    Friend WithEvents colHeadFileName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHeadVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
