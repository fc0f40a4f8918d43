''' <summary>
''' The start-up splash screen. Main shows it with ShowDialog, so start-up waits until it has
''' closed itself: the timer closes it after c_mintSplashMilliseconds.
''' </summary>
Friend Class frmSplash
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The 1500 ms is counted from Shown, not from construction.
    ''' </summary>
    Private Const c_mintSplashMilliseconds As Integer = 1500

    Private components As System.ComponentModel.IContainer
    Friend WithEvents picSplash As System.Windows.Forms.PictureBox
    Friend WithEvents timSplash As System.Windows.Forms.Timer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.picSplash = New System.Windows.Forms.PictureBox()
        Me.timSplash = New System.Windows.Forms.Timer(Me.components)
        Me.picSplash.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picSplash.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picSplash.Image = GetResourceBitmap(AssemblyConstants.enumResourceBitmapID.trSplashScreen)
        Me.timSplash.Interval = c_mintSplashMilliseconds
        Me.ClientSize = New System.Drawing.Size(300, 200)
        Me.Controls.Add(Me.picSplash)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trProgramTitle)
    End Sub

    Private Sub frmSplash_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Starting the timer on Shown rather than Load means the picture is on screen for the full
        ' interval.
        timSplash.Start()
    End Sub

    Private Sub timSplash_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timSplash.Tick
        ' The timer is stopped first so that it fires no second Tick. Closing the form ends the
        ' ShowDialog call that start-up is waiting on.
        timSplash.Stop()
        Me.Close()
    End Sub

End Class
