Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' For each deliverable of a matched pair, the map pages that hold its partners: an input
''' deliverable's off-page connector leads to the pages of the outputs that feed it, an output's to
''' the pages of the inputs it feeds. Generate builds it from Maps.MatchedDeliverablePairs, so that
''' Deliverable.UpdateOPCs can look the pages up by the deliverable's GlobalUniqueID without
''' matching again.
''' </summary>
Public Class MatchedMapPagesByDelTypeCache
    Private mencMatchesByInput As New Encyclopaedia
    Private mencMatchesByOutput As New Encyclopaedia

    ''' <summary>
    ''' Keyed by the input deliverable's GlobalUniqueID; each item is an Encyclopaedia of MapPage.
    ''' </summary>
    Public ReadOnly Property MatchesByInput As Encyclopaedia
        Get
            Return mencMatchesByInput
        End Get
    End Property

    ''' <summary>
    ''' Keyed by the output deliverable's GlobalUniqueID; each item is an Encyclopaedia of MapPage.
    ''' </summary>
    Public ReadOnly Property MatchesByOutput As Encyclopaedia
        Get
            Return mencMatchesByOutput
        End Get
    End Property

    ''' <summary>
    ''' The files that the last matching skipped because they were locked.
    ''' </summary>
    Public ReadOnly Property MatchedDeliverablePairsLockedFiles As Collection
        Get
            Return gProcessModel.Maps.MatchedDeliverablePairsLockedFiles
        End Get
    End Property

    Public Sub Generate()
        Clear()
        For Each objPair As MatchedDeliverablePair In gProcessModel.Maps.MatchedDeliverablePairs
            AddMatch(mencMatchesByInput, objPair.InputDeliverable, objPair.OutputDeliverable.MapPage)
            AddMatch(mencMatchesByOutput, objPair.OutputDeliverable, objPair.InputDeliverable.MapPage)
        Next
    End Sub

    Public Sub Clear()
        mencMatchesByInput = New Encyclopaedia
        mencMatchesByOutput = New Encyclopaedia
    End Sub

    Private Sub AddMatch(encMatches As Encyclopaedia, objDeliverable As Deliverable, objMapPage As MapPage)
        Dim strKey As String = objDeliverable.GlobalUniqueID
        If Not encMatches.Contains(strKey) Then encMatches.Add(New Encyclopaedia, strKey)
        Dim encMapPages As Encyclopaedia = CType(encMatches.Item(strKey), Encyclopaedia)
        ' A page holding several partners is listed once.
        If Not encMapPages.Contains(objMapPage.GlobalUniqueID) Then encMapPages.Add(objMapPage, objMapPage.GlobalUniqueID)
    End Sub
End Class
