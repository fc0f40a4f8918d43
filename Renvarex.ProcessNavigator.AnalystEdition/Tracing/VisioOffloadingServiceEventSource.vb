' Publishes the offloading service's diagnostic events through a single .NET EventSource, so
' tracing tools and event listeners can follow service start and stop, message handling, Visio
' process checks and file transfers. Callers reach the one shared instance through Log and call
' one method per event. Each method forwards its arguments to WriteEvent under the ID declared in
' its Event attribute. Exceptions, service lifecycle, file opening and transfer events, and event
' 15 go to the Admin channel. Per-message and per-process detail goes to the Debug channel.
Imports System.Diagnostics.Tracing

Namespace Tracing

    ''' <summary>
    ''' Trace sessions and listeners enable the provider by this name, so renaming it means existing
    ''' collection setups no longer receive these events.
    ''' </summary>
    <EventSource(Name:="Renvarex-Services-VisioOffloadingService")>
    Public NotInheritable Class VisioOffloadingServiceEventSource
        Inherits EventSource

        ''' <summary>
        ''' Lazy defers building the source until Log is first read. Its default thread-safe mode
        ''' makes concurrent first reads share one instance, so only one source with this provider
        ''' name exists in the process.
        ''' </summary>
        Private Shared _log As New Lazy(Of VisioOffloadingServiceEventSource)(Function() New VisioOffloadingServiceEventSource())
        ''' <summary>
        ''' Private so that the only instance is the one held by _log.
        ''' </summary>
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Log As VisioOffloadingServiceEventSource
            Get
                Return _log.Value
            End Get
        End Property

        ''' <summary>
        ''' Every method below passes WriteEvent the same ID as its own attribute, and passes its
        ''' parameters in the order of the message placeholders. The EventSource builds its event
        ''' metadata from these attributes, so the ID and the argument order must stay in step when
        ''' events are added or changed. The exception is logged as its message text only.
        ''' </summary>
        <[Event](1, Message:="An exception was thrown: {0}", Level:=EventLevel.Error, Channel:=EventChannel.Admin, Keywords:=EventKeywords.None)>
        Public Sub Exception(exceptionMessage As String)
            WriteEvent(1, exceptionMessage)
        End Sub

        <[Event](2, Message:="VisioOffloadingService Started.", Level:=EventLevel.Informational, Channel:=EventChannel.Admin, Keywords:=EventKeywords.None)>
        Public Sub ServiceStarted()
            WriteEvent(2)
        End Sub

        <[Event](3, Message:="VisioOffloadingService Ended.", Level:=EventLevel.Informational, Channel:=EventChannel.Admin, Keywords:=EventKeywords.None)>
        Public Sub ServiceEnded()
            WriteEvent(3)
        End Sub

        <[Event](4, Message:="Listening for messages.", Level:=EventLevel.Informational, Channel:=EventChannel.Admin, Keywords:=EventKeywords.None)>
        Public Sub ReadyForMessages()
            WriteEvent(4)
        End Sub

        <[Event](5, Message:="Started processing a message ({0}).", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub ProcessingMessage(messageId As String)
            WriteEvent(5, messageId)
        End Sub

        <[Event](6, Message:="Completed processing a message ({0}).", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub MessageCompleted(messageId As String)
            WriteEvent(6, messageId)
        End Sub

        <[Event](7, Message:="Abandoned a message ({0}).", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub MessageAbandoned(messageId As String)
            WriteEvent(7, messageId)
        End Sub

        ''' <summary>
        ''' The PID is written as an Int32 payload, so listeners receive a number rather than text,
        ''' for example 4312 fills {0}.
        ''' </summary>
        <[Event](8, Message:="A Visio process with the PID ({0}) was terminated.", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub KillingVisioProcess(processId As Int32)
            WriteEvent(8, processId)
        End Sub

        <[Event](9, Message:="A stale Visio process with the PID ({0}) was detected.", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub StaleVisioDetected(processId As Int32)
            WriteEvent(9, processId)
        End Sub

        <[Event](10, Message:="Opening the file ""{0}"" in Visio.", Level:=EventLevel.Informational, Channel:=EventChannel.Admin, Keywords:=EventKeywords.None)>
        Public Sub OpeningFileInVisio(fullPathAndFileName As String)
            WriteEvent(10, fullPathAndFileName)
        End Sub

        <[Event](11, Message:="WaitingForVisioProcess", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub WaitingForVisioProcess()
            WriteEvent(11)
        End Sub

        <[Event](12, Message:="Found a Visio process with the PID ({0}).", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub FoundVisioProcess(processId As Int32)
            WriteEvent(12, processId)
        End Sub

        ''' <summary>
        ''' Both CPU times arrive already formatted as strings. The old value is passed first
        ''' because it fills {0} and the new value fills {1}.
        ''' </summary>
        <[Event](13, Message:="Visio CPU Time check. Old: {0}, New: {1}.", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub VisioCPUTimeCheck(oldCpuTime As String, newCpuTime As String)
            WriteEvent(13, oldCpuTime, newCpuTime)
        End Sub

        <[Event](14, Message:="Renewing Message Lock.", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub RenewingMessageLock()
            WriteEvent(14)
        End Sub

        <[Event](15, Message:="Temp", Level:=EventLevel.Informational, Channel:=EventChannel.Admin, Keywords:=EventKeywords.None)>
        Public Sub Temp()
            WriteEvent(15)
        End Sub

        <[Event](16, Message:="Downloading {0}", Level:=EventLevel.Informational, Channel:=EventChannel.Admin, Keywords:=EventKeywords.None)>
        Public Sub DownloadingFile(uri As String)
            WriteEvent(16, uri)
        End Sub

        <[Event](17, Message:="Downloaded {0}", Level:=EventLevel.Informational, Channel:=EventChannel.Admin, Keywords:=EventKeywords.None)>
        Public Sub DownloadedFile(uri As String)
            WriteEvent(17, uri)
        End Sub

        <[Event](18, Message:="Uploading {0}", Level:=EventLevel.Informational, Channel:=EventChannel.Admin, Keywords:=EventKeywords.None)>
        Public Sub UploadingFile(uri As String)
            WriteEvent(18, uri)
        End Sub

        <[Event](19, Message:="Uploaded {0}", Level:=EventLevel.Informational, Channel:=EventChannel.Admin, Keywords:=EventKeywords.None)>
        Public Sub UploadedFile(uri As String)
            WriteEvent(19, uri)
        End Sub

        <[Event](20, Message:="Deadlettered a message ({0}).", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub MessageDeadlettered(messageId As String)
            WriteEvent(20, messageId)
        End Sub

        ''' <summary>
        ''' Carries two string payloads: the message ID fills {0} and the details text fills {1}.
        ''' </summary>
        <[Event](21, Message:="Message Detail ({0}). Details:- {1}", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub MessageDetails(messageId As String, details As String)
            WriteEvent(21, messageId, details)
        End Sub

        ''' <summary>
        ''' Has the same two-string payload shape as MessageDetails. It is logged under its own ID
        ''' 22, so listeners can filter response events separately from event 21.
        ''' </summary>
        <[Event](22, Message:="Response message sent ({0}). Details:- {1}", Level:=EventLevel.Informational, Channel:=EventChannel.Debug, Keywords:=EventKeywords.None)>
        Public Sub ResponseSent(messageId As String, details As String)
            WriteEvent(22, messageId, details)
        End Sub

    End Class

End Namespace
