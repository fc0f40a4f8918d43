' Abstract section whose default indexer returns rows by RowIndices.
Namespace Entities.Diagram
Public MustInherit Class Section
    Default Public MustOverride ReadOnly Property Row(index As RowIndices) As Row
    Public MustOverride ReadOnly Property Index As Short

End Class
End Namespace
