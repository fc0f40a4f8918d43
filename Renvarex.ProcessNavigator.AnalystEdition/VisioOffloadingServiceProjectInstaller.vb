Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.ServiceProcess

<RunInstaller(True)>
Public Class VisioOffloadingServiceProjectInstaller

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add initialization code after the call to InitializeComponent

    End Sub

    ''' <summary>
    ''' This runs once the service is registered, so the Services key below is present. The
    ''' switch is added to the launch command in ImagePath rather than sent as a start
    ''' parameter.
    ''' </summary>
    Private Sub VisioOffloadingServiceInstaller_AfterInstall(sender As Object, e As InstallEventArgs) Handles VisioOffloadingServiceInstaller.AfterInstall
        Dim registry As Microsoft.Win32.RegistryKey
        Dim key1 As Microsoft.Win32.RegistryKey
        Dim key2 As Microsoft.Win32.RegistryKey
        Dim key3 As Microsoft.Win32.RegistryKey
        Dim value As String

        ' Add the service start-up parameter into the registry so it gets passed to the service (depending on different files identified in the c# called Main method)
        ' So if you plan to change the name of the program or deploy this differently to PC then you'll need to modify this.
        registry = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("System")
        key1 = registry.OpenSubKey("CurrentControlSet")
        key2 = key1.OpenSubKey("Services")
        ' Write access is requested only here, on the key that gets changed.
        key3 = key2.OpenSubKey(VisioOffloadingServiceInstaller.ServiceName, True)
        value = DirectCast(key3.GetValue("ImagePath"), String)
        ' This text must match the switch the process checks at start-up, and must differ from
        ' the dead-letter service's switch.
        key3.SetValue("ImagePath", value & " /VISIOOFFLOADINGSERVICE")
        key3.Close()
        key2.Close()
        key1.Close()
        registry.Close()
    End Sub

End Class
