Option Strict Off
Option Explicit On

Imports System.Diagnostics.Tracing

Namespace Global.Renvarex.Publication.Progress

    ''' <summary>
    ''' Traces the steps of a task set run by clsTaskManager (publication and automation), in the
    ''' manner of the service event sources in Tracing.
    ''' </summary>
    <EventSource(Name:="Renvarex-Publication-Progress")>
    Public NotInheritable Class PublicationEventSource
        Inherits EventSource

        ''' <summary>
        ''' Lazy builds the single instance on the first read of Log, and by default it builds only
        ''' one even if several threads read it at once.
        ''' </summary>
        Private Shared _log As New Lazy(Of PublicationEventSource)(Function() New PublicationEventSource())

        ''' <summary>
        ''' The constructor is private, so Log is the only way to reach the event source.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Log As PublicationEventSource
            Get
                Return _log.Value
            End Get
        End Property

        ''' <summary>
        ''' Each Event attribute's id must equal the id that its method passes to WriteEvent, and
        ''' the parameters fill the message placeholders in order, so {0} here is taskSetName.
        ''' </summary>
        <[Event](1, Message:="Processing task set {0}.", Level:=EventLevel.Informational)>
        Public Sub ProcessingTaskSetStart(ByVal taskSetName As String)
            ' Nothing is written unless a listener or trace session has enabled this source at
            ' Informational level or more detailed.
            WriteEvent(1, taskSetName)
        End Sub

        <[Event](2, Message:="Finished task set {0}.", Level:=EventLevel.Informational)>
        Public Sub ProcessingTaskSetStop(ByVal taskSetName As String)
            WriteEvent(2, taskSetName)
        End Sub

        <[Event](3, Message:="Refreshing off-page connectors.", Level:=EventLevel.Informational)>
        Public Sub RefreshOffPageConnectors()
            ' This event carries no payload, so the message text is the whole record.
            WriteEvent(3)
        End Sub

        <[Event](4, Message:="Refreshing levels.", Level:=EventLevel.Informational)>
        Public Sub RefreshLevels()
            WriteEvent(4)
        End Sub

        <[Event](5, Message:="Applying XSLT transform {0} to {1}, writing {2}.", Level:=EventLevel.Informational)>
        Public Sub ApplyingXSLTTransform(ByVal transformFile As String, ByVal sourceFile As String, ByVal targetFile As String)
            ' The payload order matches the message: the transform, then the source, then the
            ' target.
            WriteEvent(5, transformFile, sourceFile, targetFile)
        End Sub

        <[Event](6, Message:="Exporting to XML catalogue {0}.", Level:=EventLevel.Informational)>
        Public Sub ExportingToCatalogueXML(ByVal targetFile As String)
            WriteEvent(6, targetFile)
        End Sub

        <[Event](7, Message:="Exporting to XML hierarchy {0}.", Level:=EventLevel.Informational)>
        Public Sub ExportingToHierarchyXML(ByVal targetFile As String)
            WriteEvent(7, targetFile)
        End Sub

        <[Event](8, Message:="Setting the multi-map root to {0}.", Level:=EventLevel.Informational)>
        Public Sub SettingMultiMapRoot(ByVal folder As String)
            WriteEvent(8, folder)
        End Sub

        <[Event](9, Message:="Setting the intranet root to {0}.", Level:=EventLevel.Informational)>
        Public Sub SettingIntranetRoot(ByVal folder As String)
            WriteEvent(9, folder)
        End Sub

        ''' <summary>
        ''' index and count appear in the message as given, with no adjustment. For example, index 3
        ''' and count 12 give "(3 of 12)".
        ''' </summary>
        <[Event](10, Message:="Exporting map {0} to HTML ({1} of {2}).", Level:=EventLevel.Informational)>
        Public Sub ExportingMapToHTML(ByVal fileName As String, ByVal index As Integer, ByVal count As Integer)
            ' The two integers travel as integers in the payload, not as text.
            WriteEvent(10, fileName, index, count)
        End Sub

    End Class

End Namespace
