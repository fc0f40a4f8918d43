Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Xml.Linq
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit

' The Visio offloading service and its dead-letter service, started and stopped as mono-service
' does (OnStart, OnStop), on the Service Bus stand-in's folder that tests/App.config names, with the Azure Files
' replacement started on a free port of 127.0.0.1.
<Collection("AnalystEdition")>
Public Class ServicesTests
    Implements IDisposable

    Private ReadOnly mServiceBus As String = New Uri(CStr(New AppSettingsReader().GetValue("Microsoft.ServiceBus.Endpoint", GetType(String)))).LocalPath
    Private ReadOnly mRequests As String = Path.Combine(mServiceBus, "visio-offloading-requests", "Subscriptions", "visio-offloading-service")
    Private ReadOnly mReplies As String = Path.Combine(mServiceBus, "visio-offloading-responses", "Subscriptions", "publication-server")
    Private ReadOnly mAzureFiles As String = Path.Combine(Path.GetTempPath(), "rvx_azf_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mGuid As String = "rvx_job_" & Guid.NewGuid().ToString("N")

    Public Sub New()
        If Directory.Exists(mServiceBus) Then Directory.Delete(mServiceBus, True)
        Directory.CreateDirectory(mRequests)
        Directory.CreateDirectory(mReplies)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each strFolder As String In {mServiceBus, mAzureFiles, Path.Combine(Path.GetTempPath(), mGuid)}
            If Directory.Exists(strFolder) Then Directory.Delete(strFolder, True)
        Next
        ' A job sets the user's stencil to its own (none: ""); later runs' Mapping Options check the install's.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition").DeleteValue("Stencil File", False)
    End Sub

    <Fact>
    Public Sub AMessageForADrawingOnAzureFilesComesBackReSavedWithASuccessReply()
        ' Drawn through gProcessObjects without MapFixture.MakeMap's solution XML step: under Mono that step empties
        ' the AppDomain's appSettings, which the services read.
        RegisterInstallation()
        Dim strDrawing As String = Path.Combine(mAzureFiles, "devstoreaccount1", "maps", "Job1.vsdx")
        Directory.CreateDirectory(Path.GetDirectoryName(strDrawing))
        Dim objMap As Map = gProcessObjects.Maps.CreateOrOpenMap(strDrawing)
        objMap.MapPages(1).CreateActivity("Approve", 1.5, 5.0)
        objMap.Save()
        gProcessObjects.Maps.Delete(strDrawing)
        Dim bytPosted As Byte() = File.ReadAllBytes(strDrawing)
        ' The re-save's time stamp (to the second) then differs from the posted drawing's.
        Thread.Sleep(1100)
        Dim intPort As Integer
        Dim objServer As Diagnostics.Process = StartAzureFiles(intPort)
        Dim objService As New OffloadingService
        Try
            Post(mRequests, {"guid", mGuid}, {"targetFileSasUri", "http://127.0.0.1:" & intPort & "/devstoreaccount1/maps/Job1.vsdx?sv=2018-03-28&sig=local"},
                 {"responsibilityTab", "1"}, {"visioVersion", "16"}, {"serverName", "publication-server"}, {"extension", "vsdx"})
            objService.StartAsService()
            WaitUntil(Function() Directory.GetFiles(mReplies, "*.xml").Length > 0 AndAlso Directory.GetFiles(mRequests).Length = 0)
        Finally
            objServer.Kill()
            objServer.WaitForExit()
            objService.StopAsService()
        End Try

        Dim colReply As Dictionary(Of String, String) = Reply()
        Assert.Equal("success", colReply("status"))
        Assert.Equal(mGuid, colReply("guid"))
        Assert.Equal("publication-server", colReply("serverName"))
        Assert.NotEqual(bytPosted, File.ReadAllBytes(strDrawing))
        ' The job's working folder goes once the job is done.
        Assert.False(Directory.Exists(Path.Combine(Path.GetTempPath(), mGuid)))
    End Sub

    <Fact>
    Public Sub ADeadLetteredMessageGetsOneFailureReply()
        Dim strDeadLetters As String = Path.Combine(mRequests, "$DeadLetterQueue")
        Post(strDeadLetters, {"guid", mGuid}, {"serverName", "publication-server"}, {"DeadLetterReason", "MaxDeliveryCountExceeded"})
        Dim objService As New DeadletterService
        Try
            objService.StartAsService()
            ' Completed once answered: no lock is left to expire and bring the message back.
            WaitUntil(Function() Directory.GetFiles(mReplies, "*.xml").Length > 0 AndAlso Directory.GetFiles(strDeadLetters).Length = 0)
        Finally
            objService.StopAsService()
        End Try

        Dim colReply As Dictionary(Of String, String) = Reply()
        Assert.Equal("failure", colReply("status"))
        Assert.Equal(mGuid, colReply("guid"))
        Assert.Empty(Directory.GetFiles(strDeadLetters))
    End Sub

    ''' <summary>OnStart and OnStop as mono-service calls them; the stop must end within 15 seconds.</summary>
    Private Class OffloadingService
        Inherits VisioOffloadingService
        Friend Sub StartAsService()
            OnStart(New String() {})
        End Sub
        Friend Sub StopAsService()
            Assert.True(Task.Run(AddressOf OnStop).Wait(15000), "OnStop did not return")
        End Sub
    End Class

    Private Class DeadletterService
        Inherits VisioOffloadingDeadletterService
        Friend Sub StartAsService()
            OnStart(New String() {})
        End Sub
        Friend Sub StopAsService()
            Assert.True(Task.Run(AddressOf OnStop).Wait(15000), "OnStop did not return")
        End Sub
    End Class

    ''' <summary>The Azure Files replacement serving mAzureFiles on a free port, once it listens.</summary>
    Private Function StartAzureFiles(ByRef intPort As Integer) As Diagnostics.Process
        Dim objListener As New TcpListener(IPAddress.Loopback, 0)
        objListener.Start()
        intPort = CType(objListener.LocalEndpoint, IPEndPoint).Port
        objListener.Stop()
        Dim objServer As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AzureFilesServer.exe") & """ " & intPort & " """ & mAzureFiles & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        objServer.StandardOutput.ReadLine()
        Return objServer
    End Function

    ''' <summary>Posts a message as the README does: written aside, then renamed to .xml in the queue's folder.</summary>
    Private Sub Post(ByVal strFolder As String, ParamArray ByVal strProperties As String()())
        Directory.CreateDirectory(strFolder)
        Dim strFile As String = Path.Combine(strFolder, mGuid)
        Dim objMessage As New XElement("BrokeredMessage", New XAttribute("MessageId", mGuid))
        For Each strProperty As String() In strProperties
            objMessage.Add(New XElement("Property", New XAttribute("Name", strProperty(0)), strProperty(1)))
        Next
        objMessage.Save(strFile & ".tmp")
        File.Move(strFile & ".tmp", strFile & ".xml")
    End Sub

    ''' <summary>The properties of the one reply on the sender topic's subscription.</summary>
    Private Function Reply() As Dictionary(Of String, String)
        Return XElement.Load(Directory.GetFiles(mReplies, "*.xml").Single()).Elements("Property").ToDictionary(Function(p) CStr(p.Attribute("Name")), Function(p) p.Value)
    End Function

    Private Shared Sub WaitUntil(ByVal blnDone As Func(Of Boolean))
        Dim datEnd As Date = Date.Now.AddSeconds(30)
        Do Until blnDone() OrElse Date.Now > datEnd
            Thread.Sleep(200)
        Loop
    End Sub

End Class
