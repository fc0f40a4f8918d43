' Stand-in for Microsoft.ServiceBus.Messaging (Azure Service Bus client): the members the Visio offloading services
' call. The endpoint is a file: URI naming a root folder; an entity path is a folder under it:
'   <topic>/Subscriptions/<subscription>                     a subscription's messages
'   <topic>/Subscriptions/<subscription>/$DeadLetterQueue    its dead-letter queue
' A message is one XML file, <enqueued ticks>-<message id>.xml, with its properties. Sending to a topic writes a copy
' into each of its subscription folders. A PeekLock receiver renames the file it takes to .lock; the lock lasts
' LockDuration from the file's last write (RenewLockAsync renews it), Complete deletes the file, Abandon puts it back,
' and a message delivered MaxDeliveryCount times moves to the dead-letter queue.
Imports System.IO
Imports System.Threading
Imports System.Xml.Linq

Namespace Microsoft.ServiceBus.Messaging

    Public Enum TransportType
        NetMessaging = 0
        Amqp = 1
    End Enum

    Public Enum ReceiveMode
        PeekLock = 0
        ReceiveAndDelete = 1
    End Enum

    Public Class MessagingFactorySettings
        Public Property TransportType As TransportType
        Public Property TokenProvider As TokenProvider
    End Class

    Public Class MessagingFactory

        Friend ReadOnly RootFolder As String

        Private Sub New(ByVal RootFolder As String)
            Me.RootFolder = RootFolder
        End Sub

        ''' <summary>A factory on the root folder the file: URI address names.</summary>
        Public Shared Function CreateAsync(ByVal address As String, ByVal factorySettings As MessagingFactorySettings) As Task(Of MessagingFactory)
            Dim l_objAddress As New Uri(address)
            If Not l_objAddress.IsFile Then Throw New ArgumentException("This stand-in serves file: endpoints only: " & address, NameOf(address))
            If factorySettings Is Nothing OrElse factorySettings.TokenProvider Is Nothing Then Throw New ArgumentException("A token provider is required.", NameOf(factorySettings))
            Return Task.FromResult(New MessagingFactory(l_objAddress.LocalPath))
        End Function

        Public Function CreateMessageReceiverAsync(ByVal entityPath As String, ByVal receiveMode As ReceiveMode) As Task(Of MessageReceiver)
            Return Task.FromResult(New MessageReceiver(EntityFolder(entityPath), receiveMode))
        End Function

        Public Function CreateMessageSenderAsync(ByVal entityPath As String) As Task(Of MessageSender)
            Return Task.FromResult(New MessageSender(EntityFolder(entityPath)))
        End Function

        Public Function CloseAsync() As Task
            Return Task.FromResult(True)
        End Function

        Private Function EntityFolder(ByVal entityPath As String) As String
            Return Path.Combine(RootFolder, entityPath.Replace("/"c, Path.DirectorySeparatorChar))
        End Function

    End Class

    Public NotInheritable Class SubscriptionClient

        Private Sub New()
        End Sub

        Public Shared Function FormatSubscriptionPath(ByVal topicPath As String, ByVal subscriptionName As String) As String
            Return topicPath & "/Subscriptions/" & subscriptionName
        End Function

        Public Shared Function FormatDeadLetterPath(ByVal topicPath As String, ByVal subscriptionName As String) As String
            Return FormatSubscriptionPath(topicPath, subscriptionName) & "/" & DeadLetterQueueName
        End Function

        Friend Const DeadLetterQueueName As String = "$DeadLetterQueue"

    End Class

    Public Class OnMessageOptions
        Public Property AutoComplete As Boolean = True
        Public Property MaxConcurrentCalls As Integer = 1
    End Class

    Public Class BrokeredMessage

        Private ReadOnly m_colProperties As New Dictionary(Of String, Object)

        ''' <summary>The .lock file while the message is locked by a receiver; Nothing before it is received.</summary>
        Friend LockFile As String
        Friend DeliveryCount As Integer

        Public Sub New()
            MessageId = Guid.NewGuid().ToString("N")
        End Sub

        Public Property MessageId As String

        Public ReadOnly Property Properties As IDictionary(Of String, Object)
            Get
                Return m_colProperties
            End Get
        End Property

        Public Function RenewLockAsync() As Task
            File.SetLastWriteTimeUtc(HeldLock(), DateTime.UtcNow)
            Return Task.FromResult(True)
        End Function

        Public Function CompleteAsync() As Task
            File.Delete(HeldLock())
            LockFile = Nothing
            Return Task.FromResult(True)
        End Function

        Public Function AbandonAsync() As Task
            Dim l_strLock As String = HeldLock()
            File.Move(l_strLock, MessageStore.AvailableName(l_strLock))
            LockFile = Nothing
            Return Task.FromResult(True)
        End Function

        Private Function HeldLock() As String
            If LockFile Is Nothing OrElse Not File.Exists(LockFile) Then Throw New InvalidOperationException("The lock on message " & MessageId & " is lost or was never held.")
            Return LockFile
        End Function

        Friend Sub Save(ByVal FileName As String)
            Dim l_objXml As New XElement("BrokeredMessage",
                New XAttribute("MessageId", MessageId),
                New XAttribute("DeliveryCount", DeliveryCount))
            For Each l_objPair As KeyValuePair(Of String, Object) In m_colProperties
                l_objXml.Add(New XElement("Property", New XAttribute("Name", l_objPair.Key), If(l_objPair.Value, "").ToString()))
            Next
            l_objXml.Save(FileName)
        End Sub

        Friend Shared Function Load(ByVal FileName As String) As BrokeredMessage
            Dim l_objXml As XElement = XElement.Load(FileName)
            Dim l_objMessage As New BrokeredMessage
            l_objMessage.MessageId = If(CStr(l_objXml.Attribute("MessageId")), l_objMessage.MessageId)
            l_objMessage.DeliveryCount = If(CType(l_objXml.Attribute("DeliveryCount"), Integer?), 0)
            For Each l_objProperty As XElement In l_objXml.Elements("Property")
                l_objMessage.m_colProperties(CStr(l_objProperty.Attribute("Name"))) = l_objProperty.Value
            Next
            Return l_objMessage
        End Function

    End Class

    ''' <summary>The message files of one entity folder.</summary>
    Friend NotInheritable Class MessageStore

        Friend Shared ReadOnly LockDuration As TimeSpan = TimeSpan.FromSeconds(60)
        Friend Const MaxDeliveryCount As Integer = 10

        Private Sub New()
        End Sub

        ''' <summary>Writes Message into Folder as a new message, whole or not at all.</summary>
        Friend Shared Sub Enqueue(ByVal Folder As String, ByVal Message As BrokeredMessage)
            Directory.CreateDirectory(Folder)
            Dim l_strName As String = Path.Combine(Folder, DateTime.UtcNow.Ticks.ToString("D20") & "-" & Message.MessageId)
            Message.Save(l_strName & ".tmp")
            File.Move(l_strName & ".tmp", l_strName & ".xml")
        End Sub

        ''' <summary>
        ''' Takes the oldest message of Folder: locks it (PeekLock) or deletes it (ReceiveAndDelete). Locks that have
        ''' expired are released first. Returns Nothing when there is none.
        ''' </summary>
        Friend Shared Function Receive(ByVal Folder As String, ByVal ReceiveMode As ReceiveMode) As BrokeredMessage
            If Not Directory.Exists(Folder) Then Return Nothing
            For Each l_strLock As String In Directory.GetFiles(Folder, "*.lock")
                Try
                    If File.GetLastWriteTimeUtc(l_strLock) + LockDuration < DateTime.UtcNow Then File.Move(l_strLock, AvailableName(l_strLock))
                Catch l_objException As IOException
                    ' taken or released by another receiver meanwhile
                End Try
            Next
            Dim l_colFiles As String() = Directory.GetFiles(Folder, "*.xml")
            Array.Sort(l_colFiles, StringComparer.Ordinal)
            For Each l_strFile As String In l_colFiles
                Dim l_strLock As String = Path.ChangeExtension(l_strFile, ".lock")
                Try
                    File.Move(l_strFile, l_strLock)
                Catch l_objException As IOException
                    Continue For
                End Try
                File.SetLastWriteTimeUtc(l_strLock, DateTime.UtcNow)
                Dim l_objMessage As BrokeredMessage = BrokeredMessage.Load(l_strLock)
                If ReceiveMode = ReceiveMode.ReceiveAndDelete Then
                    File.Delete(l_strLock)
                    Return l_objMessage
                End If
                If l_objMessage.DeliveryCount >= MaxDeliveryCount AndAlso Path.GetFileName(Folder) <> SubscriptionClient.DeadLetterQueueName Then
                    l_objMessage.Properties("DeadLetterReason") = "MaxDeliveryCountExceeded"
                    Enqueue(Path.Combine(Folder, SubscriptionClient.DeadLetterQueueName), l_objMessage)
                    File.Delete(l_strLock)
                    Continue For
                End If
                l_objMessage.DeliveryCount += 1
                l_objMessage.Save(l_strLock)
                l_objMessage.LockFile = l_strLock
                Return l_objMessage
            Next
            Return Nothing
        End Function

        Friend Shared Function AvailableName(ByVal LockFile As String) As String
            Return Path.ChangeExtension(LockFile, ".xml")
        End Function

    End Class

    Public Class MessageReceiver

        Private ReadOnly m_strFolder As String
        Private ReadOnly m_intReceiveMode As ReceiveMode
        Private ReadOnly m_objClosing As New CancellationTokenSource

        Friend Sub New(ByVal Folder As String, ByVal ReceiveMode As ReceiveMode)
            m_strFolder = Folder
            m_intReceiveMode = ReceiveMode
            Directory.CreateDirectory(Folder)
        End Sub

        ''' <summary>
        ''' Starts the message pump: each message of the folder goes to callback, at most MaxConcurrentCalls at a time,
        ''' until the receiver is closed. With AutoComplete the message is completed when callback ends, or abandoned
        ''' when it fails.
        ''' </summary>
        Public Sub OnMessageAsync(ByVal callback As Func(Of BrokeredMessage, Task), ByVal onMessageOptions As OnMessageOptions)
            Dim l_objCalls As New SemaphoreSlim(Math.Max(1, onMessageOptions.MaxConcurrentCalls))
            Dim l_objToken As CancellationToken = m_objClosing.Token
            Task.Run(
                Async Function()
                    Do Until l_objToken.IsCancellationRequested
                        Await l_objCalls.WaitAsync()
                        Dim l_objMessage As BrokeredMessage = Nothing
                        Try
                            l_objMessage = MessageStore.Receive(m_strFolder, m_intReceiveMode)
                        Catch l_objException As Exception When TypeOf l_objException Is IOException OrElse TypeOf l_objException Is Xml.XmlException
                            ' a message file being written or taken meanwhile: try again on the next round
                        End Try
                        If l_objMessage Is Nothing OrElse l_objToken.IsCancellationRequested Then
                            l_objCalls.Release()
                            If l_objMessage IsNot Nothing Then Await l_objMessage.AbandonAsync()
                            Try
                                Await Task.Delay(500, l_objToken)
                            Catch l_objException As OperationCanceledException
                            End Try
                        Else
                            Dim l_objCall As Task = Task.Run(Async Function()
                                                                 Dim l_blnFailed As Boolean = False
                                                                 Try
                                                                     Await callback(l_objMessage)
                                                                 Catch l_objException As Exception
                                                                     l_blnFailed = True
                                                                 End Try
                                                                 Try
                                                                     If onMessageOptions.AutoComplete AndAlso l_objMessage.LockFile IsNot Nothing Then
                                                                         Await If(l_blnFailed, l_objMessage.AbandonAsync(), l_objMessage.CompleteAsync())
                                                                     End If
                                                                 Finally
                                                                     l_objCalls.Release()
                                                                 End Try
                                                             End Function)
                        End If
                    Loop
                End Function)
        End Sub

        ''' <summary>Stops the message pump; messages being handled keep their locks until they end or expire.</summary>
        Public Function CloseAsync() As Task
            m_objClosing.Cancel()
            Return Task.FromResult(True)
        End Function

    End Class

    Public Class MessageSender

        Private ReadOnly m_strFolder As String

        Friend Sub New(ByVal Folder As String)
            m_strFolder = Folder
        End Sub

        ''' <summary>Sends message to the topic: a copy into each of its subscriptions (none: the message is dropped).</summary>
        Public Function SendAsync(ByVal message As BrokeredMessage) As Task
            If Not Directory.Exists(m_strFolder) Then Throw New DirectoryNotFoundException("The messaging entity '" & m_strFolder & "' could not be found.")
            Dim l_strSubscriptions As String = Path.Combine(m_strFolder, "Subscriptions")
            If Directory.Exists(l_strSubscriptions) Then
                For Each l_strSubscription As String In Directory.GetDirectories(l_strSubscriptions)
                    MessageStore.Enqueue(l_strSubscription, message)
                Next
            End If
            Return Task.FromResult(True)
        End Function

        Public Function CloseAsync() As Task
            Return Task.FromResult(True)
        End Function

    End Class

End Namespace
