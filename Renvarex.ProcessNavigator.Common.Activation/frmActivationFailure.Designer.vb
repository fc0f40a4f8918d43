Partial Class frmActivationFailure
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

    End Sub

    Private components As System.ComponentModel.IContainer

#Region "Windows Form Designer generated code "
    Friend WithEvents txtVerbose As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdMore As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtVerbose = New System.Windows.Forms.TextBox
        Me.lblMessage = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdMore = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtVerbose
        '
        Me.txtVerbose.Location = New System.Drawing.Point(8, 64)
        Me.txtVerbose.Multiline = True
        Me.txtVerbose.Name = "txtVerbose"
        Me.txtVerbose.ReadOnly = True
        Me.txtVerbose.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtVerbose.Size = New System.Drawing.Size(472, 224)
        Me.txtVerbose.TabIndex = 0
        Me.txtVerbose.Text = ""
        Me.txtVerbose.WordWrap = False
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(8, 8)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(472, 13)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.Text = "<Error Message Here>"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(164, 32)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        '
        'cmdMore
        '
        Me.cmdMore.Location = New System.Drawing.Point(252, 32)
        Me.cmdMore.Name = "cmdMore"
        Me.cmdMore.TabIndex = 2
        Me.cmdMore.Text = "&Details >>"
        '
        'frmActivationFailure
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(490, 63)
        Me.Controls.Add(Me.cmdMore)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.txtVerbose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActivationFailure"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "<Application Name Here>"
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
