' Runs as a Windows service that drains the dead-letter queue of one Service Bus topic
' subscription and answers each dead-lettered message with a "failure" reply on another topic.
' OnStart starts DoWorkAsync on the thread pool, and that method opens the receive and send
' connections and hands messages one at a time to ProcessMessage. OnStop cancels the shared token,
' which closes the connections. It then blocks on the worker task and the close event before it
' reports the end of the service.
Imports Microsoft.ServiceBus
Imports Microsoft.ServiceBus.Messaging
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.Configuration

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class VisioOffloadingDeadletterService
    Inherits System.ServiceProcess.ServiceBase

    Private components As System.ComponentModel.IContainer
    Private _workerTask As Task = Nothing
    ''' <summary>
    ''' Created in OnStart and cancelled in OnStop, so OnStop requires OnStart to have run first, or
    ''' it fails on Nothing.
    ''' </summary>
    Private _cancellationTokenSource As CancellationTokenSource = Nothing
    ''' <summary>
    ''' Set by DoWorkAsync only after all four connections have closed. OnStop blocks on it and then
    ''' disposes it.
    ''' </summary>
    Private _closeManualResetEvent As ManualResetEvent = Nothing
    Public Const COMMANDLINE_ARG As String = "/VISIOOFFLOADINGDEADLETTERSERVICE"

    Public Sub New()
        InitializeComponent()
    End Sub

    'Clean up any resources being used.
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.ServiceName = "VisioOffloadingService"
    End Sub

    Protected Overrides Sub OnStart(args As String())
        Tracing.VisioOffloadingDeadletterServiceEventSource.Log.ServiceStarted()

        _closeManualResetEvent = New ManualResetEvent(False)
        _cancellationTokenSource = New CancellationTokenSource()

        ' This Task.Run overload returns a proxy that completes when DoWorkAsync's own task
        ' completes, so setup failures fault _workerTask. OnStart returns without waiting for the
        ' connections.
        _workerTask = Task.Run(Function() DoWorkAsync(_cancellationTokenSource.Token))

    End Sub

    Protected Overrides Sub OnStop()
        ' Cancelling runs the close callback registered in DoWorkAsync. That callback completes
        ' closeCompletionSource, which lets DoWorkAsync finish.
        _cancellationTokenSource.Cancel()
        Try
            _workerTask.Wait()

            If _workerTask.IsFaulted Then
                Tracing.VisioOffloadingDeadletterServiceEventSource.Log.Exception(_workerTask.Exception.ToString())
            End If

            ' The Task.Run lambda returns the DoWorkAsync task, so a startup failure surfaces from
            ' Wait. This event is what shows that the queue connections are closed.
            _closeManualResetEvent.WaitOne()
            _closeManualResetEvent.Dispose()

        Catch ex As Exception
            Tracing.VisioOffloadingDeadletterServiceEventSource.Log.Exception(ex.ToString())
        End Try
        Tracing.VisioOffloadingDeadletterServiceEventSource.Log.ServiceEnded()
    End Sub

    Private Async Function DoWorkAsync(cancellationToken As CancellationToken) As Task
        ' GetValue throws if a key is missing, which faults the worker before any connection
        ' opens.
        Dim configuration As AppSettingsReader = Await Task.Run(Function() New AppSettingsReader)

        Dim factoryReceive, factorySender As MessagingFactory
        Dim receiver As MessageReceiver
        Dim sender As MessageSender

        ' Both factories use the same endpoint over AMQP, but each has its own shared access key
        ' pair. The receive side uses the Receiver settings and the send side uses the Sender
        ' settings.
        factoryReceive = Await MessagingFactory.CreateAsync(configuration.GetValue("Microsoft.ServiceBus.Endpoint", GetType(String)), _
                                                     New MessagingFactorySettings With {.TransportType = Messaging.TransportType.Amqp,
                                                        .TokenProvider = TokenProvider.CreateSharedAccessSignatureTokenProvider(configuration.GetValue("Microsoft.ServiceBus.Receiver.SharedAccessKeyName", GetType(String)),
                                                        configuration.GetValue("Microsoft.ServiceBus.Receiver.SharedAccessKey", GetType(String)))})

        ' The path names the dead-letter subqueue of the configured subscription. PeekLock keeps
        ' each message locked until ProcessMessage calls CompleteAsync.
        receiver = Await factoryReceive.CreateMessageReceiverAsync(SubscriptionClient.FormatDeadLetterPath(configuration.GetValue("Microsoft.ServiceBus.Receiver.Topic", GetType(String)), configuration.GetValue("Microsoft.ServiceBus.Receiver.Subscription", GetType(String))), ReceiveMode.PeekLock)

        factorySender = Await MessagingFactory.CreateAsync(configuration.GetValue("Microsoft.ServiceBus.Endpoint", GetType(String)), _
                                                           New MessagingFactorySettings With {.TransportType = Messaging.TransportType.Amqp,
                                                           .TokenProvider = TokenProvider.CreateSharedAccessSignatureTokenProvider(configuration.GetValue("Microsoft.ServiceBus.Sender.SharedAccessKeyName", GetType(String)),
                                                           configuration.GetValue("Microsoft.ServiceBus.Sender.SharedAccessKey", GetType(String)))})

        sender = Await factorySender.CreateMessageSenderAsync(configuration.GetValue("Microsoft.ServiceBus.Sender.Topic", GetType(String)))

        ' DoWorkAsync awaits this instead of the token, so it stays alive until the connections
        ' have actually closed.
        Dim closeCompletionSource As New TaskCompletionSource(Of Boolean)

        ' Closes the receiver side before the sender side. A failure at any step skips the
        ' remaining closes and faults the task, so the close event is never set on that path.
        cancellationToken.Register(Async Sub()
                                       Try
                                           Await receiver.CloseAsync()
                                           Await factoryReceive.CloseAsync()
                                           Await sender.CloseAsync()
                                           Await factorySender.CloseAsync()
                                           closeCompletionSource.SetResult(True)
                                       Catch ex As Exception
                                           closeCompletionSource.TrySetException(ex)
                                       End Try
                                   End Sub)

        ' Messages are handled one at a time. With AutoComplete off, the handler completes each
        ' message itself once its reply is sent.
        receiver.OnMessageAsync(Function(m) ProcessMessage(m, sender, cancellationToken), New OnMessageOptions With {.AutoComplete = False, .MaxConcurrentCalls = 1})
        Tracing.VisioOffloadingDeadletterServiceEventSource.Log.ReadyForMessages()
        Await closeCompletionSource.Task

        ' This is reached only when every close succeeded.
        _closeManualResetEvent.Set()
    End Function

    ''' <summary>
    ''' Builds a reply with the message's guid and serverName and a fixed status of "failure", then
    ''' sends it to the sender topic.
    ''' </summary>
    Private Async Function ProcessMessage(message As BrokeredMessage, sender As MessageSender, cancellationToken As CancellationToken) As Task
        Tracing.VisioOffloadingDeadletterServiceEventSource.Log.ProcessingMessage(message.MessageId)
        Dim guid As String = CType(message.Properties("guid"), String)
        Dim serverName As String = CType(message.Properties("serverName"), String)
        Dim response As New BrokeredMessage
        response.Properties.Add("guid", guid)
        response.Properties.Add("serverName", serverName)
        response.Properties.Add("status", "failure")

        ' A send failure is only logged. The dead-lettered message is still completed below, so it
        ' leaves the queue whether or not a reply went out.
        Try
            Await sender.SendAsync(response)
            Tracing.VisioOffloadingDeadletterServiceEventSource.Log.ResponseSent(response.MessageId, OutputPropertiesToMessageDetails(response.Properties))
        Catch ex As Exception
            Tracing.VisioOffloadingDeadletterServiceEventSource.Log.Exception(ex.ToString())
        End Try
        ' An exception from CompleteAsync is not caught here. It propagates to the message pump.
        Await message.CompleteAsync()
    End Function

    ''' <summary>
    ''' Joins the entries as "key: value" with a line break between entries but none after the last
    ''' one. For the reply built above, this gives three lines, guid, serverName and status:
    ''' failure. An empty dictionary gives an empty string.
    ''' </summary>
    Private Function OutputPropertiesToMessageDetails(properties As IDictionary(Of String, Object)) As String
        Dim output As New System.Text.StringBuilder

        For Each kvp In properties
            If output.Length > 0 Then output.AppendLine()
            output.AppendFormat("{0}: {1}", kvp.Key, kvp.Value)
        Next

        Return output.ToString()
    End Function

End Class
