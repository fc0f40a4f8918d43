Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.ServiceProcess

<RunInstaller(True)>
Public Class VisioOffloadingDeadletterServiceProjectInstaller

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add initialization code after the call to InitializeComponent

    End Sub

    ''' <summary>
    ''' This runs after the service has been registered, so its key under Services already
    ''' exists. The switch is added to ImagePath, the command line the Service Control Manager
    ''' launches. It therefore reaches the process as a command-line argument, not as a service
    ''' start parameter.
    ''' </summary>
    Private Sub VisioOffloadingDeadletterServiceInstaller_AfterInstall(sender As Object, e As InstallEventArgs) Handles VisioOffloadingDeadletterServiceInstaller.AfterInstall
        Dim registry As Microsoft.Win32.RegistryKey = Nothing
        Dim key1 As Microsoft.Win32.RegistryKey = Nothing
        Dim key2 As Microsoft.Win32.RegistryKey = Nothing
        Dim key3 As Microsoft.Win32.RegistryKey = Nothing
        Dim value As String

        ' Add the service start-up parameter into the registry so it gets passed to the service (depending on different files identified in the c# called Main method)
        ' So if you plan to change the name of the program or deploy this differently to PC then you'll need to modify this.
        Try
            registry = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("System")
            key1 = registry.OpenSubKey("CurrentControlSet")
            key2 = key1.OpenSubKey("Services")
            ' Only the service key is opened writable; the parent keys are only walked through.
            key3 = key2.OpenSubKey(VisioOffloadingDeadletterServiceInstaller.ServiceName, True)
            value = DirectCast(key3.GetValue("ImagePath"), String)
            ' This switch must stay distinct from the other service's switch, because the process
            ' uses it to choose which service to run.
            key3.SetValue("ImagePath", value & " /VISIOOFFLOADINGDEADLETTERSERVICE")
        Finally
            If key3 IsNot Nothing Then key3.Close()
            If key2 IsNot Nothing Then key2.Close()
            If key1 IsNot Nothing Then key1.Close()
            If registry IsNot Nothing Then registry.Close()
        End Try
    End Sub

End Class
