Namespace Entities.Diagram
''' <summary>
''' The connections of a page or shape, by 1-based position.
''' </summary>
Public MustInherit Class Connects
    Implements IEnumerable(Of Connect)

    Public MustOverride ReadOnly Property Count As Integer
    Default Public MustOverride ReadOnly Property Item(index As Integer) As Connect

    Protected MustOverride Function GetEnumerator() As IEnumerator(Of Connect) Implements IEnumerable(Of Connect).GetEnumerator
    Protected MustOverride Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
End Class
End Namespace
