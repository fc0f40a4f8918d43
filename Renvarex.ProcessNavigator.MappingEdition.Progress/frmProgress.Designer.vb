Partial Class frmProgress
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
            If Not (callbackTimer Is Nothing) Then
                callbackTimer.Stop()
                callbackTimer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    '
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    '
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlProgressTextWindows = New System.Windows.Forms.Panel()
        Me.pnlProgressWindow = New System.Windows.Forms.Panel()
        Me.rtxtInformation = New System.Windows.Forms.TextBox()
        Me.txtProgressCaption = New System.Windows.Forms.TextBox()
        Me.splInfoException = New System.Windows.Forms.Splitter()
        Me.pnlExceptionWindow = New System.Windows.Forms.Panel()
        Me.rtxtException = New System.Windows.Forms.TextBox()
        Me.txtExceptionWindowLabel = New System.Windows.Forms.TextBox()
        Me.pnlProgressTextWindows.SuspendLayout()
        Me.pnlProgressWindow.SuspendLayout()
        Me.pnlExceptionWindow.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlProgressTextWindows
        '
        Me.pnlProgressTextWindows.Controls.Add(Me.pnlProgressWindow)
        Me.pnlProgressTextWindows.Controls.Add(Me.splInfoException)
        Me.pnlProgressTextWindows.Controls.Add(Me.pnlExceptionWindow)
        Me.pnlProgressTextWindows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProgressTextWindows.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgressTextWindows.Name = "pnlProgressTextWindows"
        Me.pnlProgressTextWindows.Size = New System.Drawing.Size(656, 273)
        Me.pnlProgressTextWindows.TabIndex = 24
        '
        'pnlProgressWindow
        '
        Me.pnlProgressWindow.Controls.Add(Me.rtxtInformation)
        Me.pnlProgressWindow.Controls.Add(Me.txtProgressCaption)
        Me.pnlProgressWindow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProgressWindow.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgressWindow.Name = "pnlProgressWindow"
        Me.pnlProgressWindow.Size = New System.Drawing.Size(461, 273)
        Me.pnlProgressWindow.TabIndex = 24
        '
        'rtxtInformation
        '
        Me.rtxtInformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtInformation.Location = New System.Drawing.Point(0, 20)
        Me.rtxtInformation.Multiline = True
        Me.rtxtInformation.Name = "rtxtInformation"
        Me.rtxtInformation.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.rtxtInformation.Size = New System.Drawing.Size(461, 253)
        Me.rtxtInformation.TabIndex = 26
        Me.rtxtInformation.WordWrap = False
        '
        'txtProgressCaption
        '
        Me.txtProgressCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProgressCaption.Enabled = False
        Me.txtProgressCaption.Location = New System.Drawing.Point(0, 0)
        Me.txtProgressCaption.Name = "txtProgressCaption"
        Me.txtProgressCaption.Size = New System.Drawing.Size(461, 20)
        Me.txtProgressCaption.TabIndex = 25
        Me.txtProgressCaption.Text = "Progress"
        '
        'splInfoException
        '
        Me.splInfoException.Dock = System.Windows.Forms.DockStyle.Right
        Me.splInfoException.Location = New System.Drawing.Point(461, 0)
        Me.splInfoException.Name = "splInfoException"
        Me.splInfoException.Size = New System.Drawing.Size(3, 273)
        Me.splInfoException.TabIndex = 5
        Me.splInfoException.TabStop = False
        '
        'pnlExceptionWindow
        '
        Me.pnlExceptionWindow.Controls.Add(Me.rtxtException)
        Me.pnlExceptionWindow.Controls.Add(Me.txtExceptionWindowLabel)
        Me.pnlExceptionWindow.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlExceptionWindow.Location = New System.Drawing.Point(464, 0)
        Me.pnlExceptionWindow.Name = "pnlExceptionWindow"
        Me.pnlExceptionWindow.Size = New System.Drawing.Size(192, 273)
        Me.pnlExceptionWindow.TabIndex = 27
        '
        'rtxtException
        '
        Me.rtxtException.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtException.ForeColor = System.Drawing.Color.IndianRed
        Me.rtxtException.Location = New System.Drawing.Point(0, 20)
        Me.rtxtException.Multiline = True
        Me.rtxtException.Name = "rtxtException"
        Me.rtxtException.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.rtxtException.Size = New System.Drawing.Size(192, 253)
        Me.rtxtException.TabIndex = 29
        Me.rtxtException.WordWrap = False
        '
        'txtExceptionWindowLabel
        '
        Me.txtExceptionWindowLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtExceptionWindowLabel.Enabled = False
        Me.txtExceptionWindowLabel.Location = New System.Drawing.Point(0, 0)
        Me.txtExceptionWindowLabel.Name = "txtExceptionWindowLabel"
        Me.txtExceptionWindowLabel.Size = New System.Drawing.Size(192, 20)
        Me.txtExceptionWindowLabel.TabIndex = 28
        Me.txtExceptionWindowLabel.Text = "User Actions Required"
        '
        'frmProgress
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(656, 273)
        Me.Controls.Add(Me.pnlProgressTextWindows)
        Me.Name = "frmProgress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Process Navigator Progress"
        Me.pnlProgressTextWindows.ResumeLayout(False)
        Me.pnlProgressWindow.ResumeLayout(False)
        Me.pnlProgressWindow.PerformLayout()
        Me.pnlExceptionWindow.ResumeLayout(False)
        Me.pnlExceptionWindow.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlProgressTextWindows As System.Windows.Forms.Panel
    Friend WithEvents pnlProgressWindow As System.Windows.Forms.Panel
    Friend WithEvents rtxtInformation As System.Windows.Forms.TextBox
    Friend WithEvents txtProgressCaption As System.Windows.Forms.TextBox
    Friend WithEvents splInfoException As System.Windows.Forms.Splitter
    Friend WithEvents pnlExceptionWindow As System.Windows.Forms.Panel
    Friend WithEvents rtxtException As System.Windows.Forms.TextBox
    Friend WithEvents txtExceptionWindowLabel As System.Windows.Forms.TextBox
End Class
