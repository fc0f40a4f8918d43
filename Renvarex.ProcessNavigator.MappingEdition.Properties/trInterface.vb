Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

''' <summary>
''' Entry point of the property forms. It sets the module-wide model, so a new instance replaces it
''' for all instances, and disposing any instance clears it.
''' </summary>
Public Class trInterface
    Implements IDisposable

    Public Sub New(ByRef objProcessObjects As ProcessModel)

        gProcessObjects = objProcessObjects

    End Sub

    ''' <summary>
    ''' Shows the property form of the given element; with none given, of the shape selected in
    ''' Visio. Shapes that have no property form are left alone.
    ''' </summary>
    Public Sub Properties(Optional ByVal objElement As ElementBase = Nothing)

        Dim objCurrent As Object = objElement

        If objCurrent Is Nothing Then objCurrent = gProcessObjects.CurrentObject.UnderlyingObject

        If TypeOf objCurrent Is Activity Then
            g_ActivityObj = objCurrent
            ActivityProperties()
        ElseIf TypeOf objCurrent Is Deliverable Then
            g_DeliverableObj = objCurrent
            DeliverableProperties()
        ElseIf TypeOf objCurrent Is Node Then
            g_NodeObj = objCurrent
            NodeProperties()
        ElseIf TypeOf objCurrent Is Swimlane Then
            g_SwimlaneObj = objCurrent
            SwimlaneProperties()
        ElseIf TypeOf objCurrent Is Flexilane Then
            g_FlexilaneObj = objCurrent
            FlexilaneProperties()
        ElseIf TypeOf objCurrent Is HyperlinkCircle Then
            g_HyperlinkCircleObj = objCurrent
            HyperlinkCircleProperties()
        End If

    End Sub

    Public ReadOnly Property EventProgress() As HelperEventProgress
        Get
            ' Every instance returns the same module-level object.
            EventProgress = gEventProgress
        End Get
    End Property

    ''' <summary>
    ''' Handles the clean up of the class
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        gProcessObjects = Nothing
    End Sub

End Class
