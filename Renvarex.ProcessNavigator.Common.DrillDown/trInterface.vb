Option Explicit On
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

''' <summary>
''' Entry point of the drill-down. It sets the module-wide model and calling application, so a new
''' instance replaces them for all instances, and disposing any instance clears the model.
''' </summary>
Public Class trInterface
    Implements IDisposable

    Public Sub New(ByRef objProcessObjects As ProcessModel, ByVal intCallingApplication As enumCallingApplication)

        gProcessObjects = objProcessObjects
        gintCallingApplication = intCallingApplication

    End Sub

    ''' <summary>
    ''' Drills down from the given Activity or Deliverable; with none given, from the shape selected
    ''' in Visio. The Mapping Edition first shows the double-click warning, and a No there stops
    ''' the drill-down. Other shapes are left alone.
    ''' </summary>
    Public Sub DrillDown(Optional ByVal objElement As Object = Nothing)

        If objElement Is Nothing Then objElement = gProcessObjects.CurrentObject.UnderlyingObject

        If TypeOf objElement Is Activity OrElse TypeOf objElement Is Deliverable Then

            If gintCallingApplication = enumCallingApplication.trMappingEdition Then
                If Not DoubleClickWarning() Then Exit Sub
            End If

            gobjParentMap = objElement.ParentMap

            If TypeOf objElement Is Activity Then
                ActivityDrill(CType(objElement, Activity))
            Else
                DeliverableDrill(CType(objElement, Deliverable))
            End If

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
        gobjParentMap = Nothing
        gProcessObjects = Nothing
    End Sub

End Class
