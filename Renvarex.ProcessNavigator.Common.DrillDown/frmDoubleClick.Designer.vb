<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDoubleClick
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
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.chkDontShow = New System.Windows.Forms.CheckBox()
        Me.cmdYes = New System.Windows.Forms.Button()
        Me.cmdNo = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblWarning
        '
        Me.lblWarning.Location = New System.Drawing.Point(12, 12)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(360, 48)
        Me.lblWarning.TabIndex = 0
        Me.lblWarning.Text = "Drill-Down opens the map page that details the selected shape, and creates it if there is none yet." & _
            " Do you want to continue?"
        '
        'chkDontShow
        '
        Me.chkDontShow.AutoSize = True
        Me.chkDontShow.Location = New System.Drawing.Point(12, 68)
        Me.chkDontShow.Name = "chkDontShow"
        Me.chkDontShow.Size = New System.Drawing.Size(180, 17)
        Me.chkDontShow.TabIndex = 1
        Me.chkDontShow.Text = "&Do not show this warning again"
        '
        'cmdYes
        '
        Me.cmdYes.Location = New System.Drawing.Point(216, 96)
        Me.cmdYes.Name = "cmdYes"
        Me.cmdYes.Size = New System.Drawing.Size(75, 23)
        Me.cmdYes.TabIndex = 2
        Me.cmdYes.Text = "&Yes"
        '
        'cmdNo
        '
        Me.cmdNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdNo.Location = New System.Drawing.Point(297, 96)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.Size = New System.Drawing.Size(75, 23)
        Me.cmdNo.TabIndex = 3
        Me.cmdNo.Text = "&No"
        '
        'frmDoubleClick
        '
        Me.AcceptButton = Me.cmdYes
        Me.CancelButton = Me.cmdNo
        Me.ClientSize = New System.Drawing.Size(384, 131)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.chkDontShow)
        Me.Controls.Add(Me.cmdYes)
        Me.Controls.Add(Me.cmdNo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDoubleClick"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Process Navigator Drill-Down"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents chkDontShow As System.Windows.Forms.CheckBox
    Friend WithEvents cmdYes As System.Windows.Forms.Button
    Friend WithEvents cmdNo As System.Windows.Forms.Button
End Class
