Partial Class VisioOffloadingDeadletterServiceProjectInstaller
    Inherits System.Configuration.Install.Installer

    'Installer overrides dispose to clean up the component list.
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

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.VisioOffloadingDeadletterServiceProcessInstaller = New System.ServiceProcess.ServiceProcessInstaller()
        Me.VisioOffloadingDeadletterServiceInstaller = New System.ServiceProcess.ServiceInstaller()
        '
        'VisioOffloadingDeadletterServiceProcessInstaller
        '
        Me.VisioOffloadingDeadletterServiceProcessInstaller.Account = System.ServiceProcess.ServiceAccount.LocalService
        Me.VisioOffloadingDeadletterServiceProcessInstaller.Password = Nothing
        Me.VisioOffloadingDeadletterServiceProcessInstaller.Username = Nothing
        '
        'VisioOffloadingDeadletterServiceInstaller
        '
        Me.VisioOffloadingDeadletterServiceInstaller.Description = "Monitors the Dead-Letter queue for expired, failed messages and returns them to t" &
    "he Publication Server."
        Me.VisioOffloadingDeadletterServiceInstaller.DisplayName = "Renvarex Visio Offloading Deadletter Service"
        Me.VisioOffloadingDeadletterServiceInstaller.ServiceName = "VisioOffloadingDeadletterService"
        Me.VisioOffloadingDeadletterServiceInstaller.StartType = System.ServiceProcess.ServiceStartMode.Automatic
        '
        'VisioOffloadingDeadletterServiceProjectInstaller
        '
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.VisioOffloadingDeadletterServiceProcessInstaller, Me.VisioOffloadingDeadletterServiceInstaller})

    End Sub

    Friend WithEvents VisioOffloadingDeadletterServiceProcessInstaller As Global.System.ServiceProcess.ServiceProcessInstaller
    Friend WithEvents VisioOffloadingDeadletterServiceInstaller As Global.System.ServiceProcess.ServiceInstaller

End Class
