Imports System.Collections.ObjectModel
Imports Renvarex.ProcessNavigator.Common.Helper
Partial Public Class E2ERoutesFinder
    Private mobjStartDeliverable As Deliverable
    Private mobjEndDeliverable As Deliverable
    Protected mcolE2ERoutes As New Collection
    Public Property StartDeliverable As Deliverable
    Get
        Return mobjStartDeliverable
    End Get
    Set(value As Deliverable)
        ' Nothing is ignored, so the previous routes are kept.
        If Not value Is Nothing Then
            mobjStartDeliverable = value
            CalculateRoutes()
        End If
    End Set
    End Property
    Public Property EndDeliverable As Deliverable
    Get
        Return mobjEndDeliverable
    End Get
    Set(value As Deliverable)
        mobjEndDeliverable = value
        CalculateRoutes()
    End Set
    End Property
    Private Sub CalculateRoutes()
        Dim colToHere As New Collection(Of ElementBase)
        '==================================================================
        'Get a fresh route collection
        '==================================================================
        mcolE2ERoutes.Clear()
        '==================================================================
        'Set all the objects to have not been E2E traversed
        '==================================================================
        For Each objDeliverable As Deliverable In gProcessModel.Maps.Deliverables
            objDeliverable.E2ETraversed = False
        Next objDeliverable
        For Each objActivity As Activity In gProcessModel.Maps.Activities
            objActivity.E2ETraversed = False
        Next objActivity
        '==================================================================
        'Traverse the object tree from the start deliverable
        '==================================================================
        If Me.StartDeliverable IsNot Nothing Then
            Call TraverseRoutes(Me.StartDeliverable, colToHere)
        End If
    End Sub
    Public ReadOnly Property EndPoints(ByVal bolUnique As Boolean) As Collection
    Get
        'Enumerate the collections only extracting out the end points as I go
        Dim documentEndpoints As New Collection
        Dim bolHere As Boolean = False
        For Each routeCollection As Collection(Of ElementBase) In mcolE2ERoutes
            ' Every route holds at least the start element, so the last index is valid.
            Dim objEndPoint As VariableConnectionPointsElementBase = routeCollection(routeCollection.Count - 1)
            If objEndPoint.ElementType = ProcessNavigatorConstants.ShapeType.trDeliverable Then
                bolHere = False
                ' With bolUnique, routes ending at one deliverable give one entry. For example,
                ' two routes ending at D3 give 1 instead of 2.
                If bolUnique = True Then
                    'go through the End Point Collection
                    'and see if this one is already there
                    For Each objOtherEndPoint As VariableConnectionPointsElementBase In documentEndpoints
                        If objOtherEndPoint.GlobalUniqueID = objEndPoint.GlobalUniqueID Then
                            bolHere = True
                            Exit For
                        End If
                    Next
                End If
                If Not bolHere Then
                    'All views
                    documentEndpoints.Add(objEndPoint)
                End If
            End If
        Next

        'Return the collection of End Points
        Return documentEndpoints
    End Get
    End Property
    Public ReadOnly Property Count() As Long
    Get
        Count = mcolE2ERoutes.Count
    End Get
    End Property
    Private Sub TraverseRoutes(ByVal objStart As VariableConnectionPointsElementBase, ByVal colToHere As Collection(Of ElementBase))
        ' The flag is cleared on the way back, so it only marks nodes on the current path and
        ' a node reached by a second branch is walked again. This also stops a loop in the
        ' model from recursing forever.
        If Not objStart.E2ETraversed Then
            colToHere.Add(objStart)
            objStart.E2ETraversed = True
            If objStart.OutputsAll(True).Count > 0 Then
                For Each aObject As VariableConnectionPointsElementBase In objStart.OutputsAll(True)
                    TraverseRoutes(aObject, colToHere)
                Next
            Else
                'Add a copy of the route to the collection
                Dim colRouteCopy As New Collection(Of ElementBase)
                For Each item As ElementBase In colToHere
                    colRouteCopy.Add(item)
                Next
                'copy the routing list to the collection
                mcolE2ERoutes.Add(colRouteCopy)
            End If
            ' Each node is on the current path only once, so this removes the entry just added and
            ' gives the caller back its own path.
            colToHere.Remove(objStart)
            objStart.E2ETraversed = False
        End If
    End Sub

End Class
