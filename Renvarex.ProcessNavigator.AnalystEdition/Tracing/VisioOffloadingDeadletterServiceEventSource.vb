' Writes the service's lifecycle, error and per-message trace events through .NET EventSource
' under one fixed provider name. Callers reach the single instance through Log and call one method
' per event; start, end, readiness and exceptions go to the Admin channel, while per-message
' progress goes to the Debug channel.
Option Strict Off
Option Explicit On

Imports System.Diagnostics.Tracing

Namespace Tracing

    <EventSource(Name:="Renvarex-Services-VisioOffloadingDeadletterService")>
    Public NotInheritable Class VisioOffloadingDeadletterServiceEventSource
        Inherits EventSource

        ''' <summary>
        ''' Created on the first read of Log; Lazy's default thread-safe mode gives concurrent first
        ''' callers the same instance, so the provider is registered only once.
        ''' </summary>
        Private Shared _log As New Lazy(Of VisioOffloadingDeadletterServiceEventSource)(Function() New VisioOffloadingDeadletterServiceEventSource())

        ''' <summary>
        ''' Private so the Lazy above is the only place an instance is made.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Log As VisioOffloadingDeadletterServiceEventSource
            Get
                Return _log.Value
            End Get
        End Property

        <[Event](1, Message:="An exception was thrown: {0}", Channel:=EventChannel.Admin, Level:=EventLevel.Error, Keywords:=EventKeywords.None)>
        Public Sub Exception(ByVal exceptionMessage As String)
            ' The id passed to WriteEvent must equal the id in the Event attribute above;
            ' EventSource fills the message placeholders from the arguments by position.
            WriteEvent(1, exceptionMessage)
        End Sub

        <[Event](2, Message:="VisioOffloadingDeadletterService Started.", Channel:=EventChannel.Admin, Level:=EventLevel.Informational, Keywords:=EventKeywords.None)>
        Public Sub ServiceStarted()
            WriteEvent(2)
        End Sub

        <[Event](3, Message:="VisioOffloadingDeadletterService Ended.", Channel:=EventChannel.Admin, Level:=EventLevel.Informational, Keywords:=EventKeywords.None)>
        Public Sub ServiceEnded()
            WriteEvent(3)
        End Sub

        <[Event](4, Message:="Listening for messages.", Channel:=EventChannel.Admin, Level:=EventLevel.Informational, Keywords:=EventKeywords.None)>
        Public Sub ReadyForMessages()
            WriteEvent(4)
        End Sub

        <[Event](5, Message:="Started processing a message ({0}).", Channel:=EventChannel.Debug, Level:=EventLevel.Informational, Keywords:=EventKeywords.None)>
        Public Sub ProcessingMessage(ByVal messageId As String)
            WriteEvent(5, messageId)
        End Sub

        <[Event](6, Message:="Completed processing a message ({0}).", Channel:=EventChannel.Debug, Level:=EventLevel.Informational, Keywords:=EventKeywords.None)>
        Public Sub MessageCompleted(ByVal messageId As String)
            WriteEvent(6, messageId)
        End Sub

        <[Event](7, Message:="Abandoned a message ({0}).", Channel:=EventChannel.Debug, Level:=EventLevel.Informational, Keywords:=EventKeywords.None)>
        Public Sub MessageAbandoned(ByVal messageId As String)
            WriteEvent(7, messageId)
        End Sub

        <[Event](8, Message:="Response message sent ({0}). Details:- {1}", Channel:=EventChannel.Debug, Level:=EventLevel.Informational, Keywords:=EventKeywords.None)>
        Public Sub ResponseSent(ByVal messageId As String, ByVal details As String)
            ' messageId fills {0} and details fills {1} in the message.
            WriteEvent(8, messageId, details)
        End Sub

    End Class

End Namespace
