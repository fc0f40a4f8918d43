' Pairs a geometry row index with a cell index in a small holder. Both values are fixed by the
' constructor and exposed read-only.
Imports Renvarex.DataAccess.Entities.Diagram

Namespace Diagram.Implementations
    Friend Class GeometryIndexTuple
        Private _Row As RowIndices
        Private _Column As CellIndices

        ''' <summary>
        ''' There is no validation, so any RowIndices and CellIndices pair is stored as given.
        ''' </summary>
        Friend Sub New(ByVal row As RowIndices, ByVal column As CellIndices)
            _Row = row
            _Column = column

        End Sub

        Public ReadOnly Property Row() As RowIndices
            Get
                Return _Row
            End Get
        End Property

        Public ReadOnly Property Column() As CellIndices
            Get
                Return _Column
            End Get
        End Property
    End Class

End Namespace
