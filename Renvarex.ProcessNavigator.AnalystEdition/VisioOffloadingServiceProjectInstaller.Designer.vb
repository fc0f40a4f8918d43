Partial Class VisioOffloadingServiceProjectInstaller
    Inherits System.Configuration.Install.Installer

    'Installer overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.VisioOffloadingServiceProcessInstaller = New System.ServiceProcess.ServiceProcessInstaller()
        Me.VisioOffloadingServiceInstaller = New System.ServiceProcess.ServiceInstaller()
        '
        'VisioOffloadingServiceProcessInstaller
        '
        Me.VisioOffloadingServiceProcessInstaller.Password = Nothing
        Me.VisioOffloadingServiceProcessInstaller.Username = Nothing
        '
        'VisioOffloadingServiceInstaller
        '
        Me.VisioOffloadingServiceInstaller.Description = "Monitors an Azure Service Bus Subscription/Queue for requests to open files in Vis" &
    "io."
        Me.VisioOffloadingServiceInstaller.DisplayName = "Renvarex Visio Offloading Service"
        Me.VisioOffloadingServiceInstaller.ServiceName = "VisioOffloadingService"
        Me.VisioOffloadingServiceInstaller.StartType = System.ServiceProcess.ServiceStartMode.Automatic
        '
        'VisioOffloadingServiceProjectInstaller
        '
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.VisioOffloadingServiceProcessInstaller, Me.VisioOffloadingServiceInstaller})

    End Sub
    Friend WithEvents VisioOffloadingServiceProcessInstaller As Global.System.ServiceProcess.ServiceProcessInstaller
    Friend WithEvents VisioOffloadingServiceInstaller As Global.System.ServiceProcess.ServiceInstaller
End Class
