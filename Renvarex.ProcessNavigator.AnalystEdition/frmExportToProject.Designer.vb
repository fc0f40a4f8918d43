<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportToProject
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdSourceBrowse As System.Windows.Forms.Button
    Friend WithEvents txtSourceFile As System.Windows.Forms.TextBox
    Friend WithEvents chkLoadInProject As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnTargetBrowse As System.Windows.Forms.Button
    Friend WithEvents txtTargetFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cmdHelp As System.Windows.Forms.Button

    'Note: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtSourceFile = New System.Windows.Forms.TextBox()
        Me.cmdSourceBrowse = New System.Windows.Forms.Button()
        Me.chkLoadInProject = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnTargetBrowse = New System.Windows.Forms.Button()
        Me.txtTargetFile = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(409, 285)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(329, 285)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
        '
        'txtSourceFile
        '
        Me.txtSourceFile.Location = New System.Drawing.Point(17, 221)
        Me.txtSourceFile.Name = "txtSourceFile"
        Me.txtSourceFile.Size = New System.Drawing.Size(376, 20)
        Me.txtSourceFile.TabIndex = 4
        '
        'cmdSourceBrowse
        '
        Me.cmdSourceBrowse.Location = New System.Drawing.Point(409, 220)
        Me.cmdSourceBrowse.Name = "cmdSourceBrowse"
        Me.cmdSourceBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdSourceBrowse.TabIndex = 5
        Me.cmdSourceBrowse.Text = "B&rowse..."
        '
        'chkLoadInProject
        '
        Me.chkLoadInProject.Location = New System.Drawing.Point(17, 253)
        Me.chkLoadInProject.Name = "chkLoadInProject"
        Me.chkLoadInProject.Size = New System.Drawing.Size(152, 24)
        Me.chkLoadInProject.TabIndex = 6
        Me.chkLoadInProject.Text = "&Load Microsoft Project?"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 203)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(186, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "&Process Navigator XML Hierarchy File"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(164, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "&Target Microsoft Project XML File"
        '
        'btnTargetBrowse
        '
        Me.btnTargetBrowse.Location = New System.Drawing.Point(408, 31)
        Me.btnTargetBrowse.Name = "btnTargetBrowse"
        Me.btnTargetBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnTargetBrowse.TabIndex = 2
        Me.btnTargetBrowse.Text = "&Browse..."
        '
        'txtTargetFile
        '
        Me.txtTargetFile.Location = New System.Drawing.Point(16, 32)
        Me.txtTargetFile.Name = "txtTargetFile"
        Me.txtTargetFile.Size = New System.Drawing.Size(376, 20)
        Me.txtTargetFile.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(17, 141)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(368, 48)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "The scope of the generated Microsoft Project file will apply to the currently sel" & _
    "ected set of files, unless you specify an alternative XML Hierarchy File below."
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(17, 285)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(75, 23)
        Me.cmdHelp.TabIndex = 7
        Me.cmdHelp.Tag = "100"
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'frmExportToProject
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(498, 332)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkLoadInProject)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtSourceFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtTargetFile)
        Me.Controls.Add(Me.btnTargetBrowse)
        Me.Controls.Add(Me.cmdSourceBrowse)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportToProject"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export To Project"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
