Namespace Entities.Diagram
''' <summary>
''' The shapes of a page, master or group, by 1-based position, name, universal name, ID or
''' unique ID.
''' </summary>
Public MustInherit Class Shapes
    Implements IEnumerable(Of Shape)

    Public MustOverride ReadOnly Property Count As Integer
    Default Public MustOverride ReadOnly Property Item(index As Integer) As Shape
    Default Public MustOverride ReadOnly Property Item(name As String) As Shape
    Default Public MustOverride ReadOnly Property Item(uniqueID As Guid) As Shape
    Public MustOverride ReadOnly Property ItemFromID(id As Integer) As Shape
    Public MustOverride ReadOnly Property ItemU(nameU As String) As Shape

    Protected MustOverride Function GetEnumerator() As IEnumerator(Of Shape) Implements IEnumerable(Of Shape).GetEnumerator
    Protected MustOverride Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
End Class
End Namespace
