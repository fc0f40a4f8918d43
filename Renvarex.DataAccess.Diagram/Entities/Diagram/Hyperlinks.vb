Namespace Entities.Diagram
''' <summary>
''' The hyperlinks of a shape, by position.
''' </summary>
Public MustInherit Class Hyperlinks
    Implements IEnumerable(Of Hyperlink)

    Public MustOverride ReadOnly Property Count As Integer
    ''' <summary>
    ''' How positions are counted is left to each engine's implementation; this base fixes no
    ''' starting index.
    ''' </summary>
    Default Public MustOverride ReadOnly Property Item(index As Integer) As Hyperlink

    ''' <summary>
    ''' Both enumerators are Protected, so For Each and LINQ reach them only through the IEnumerable
    ''' interfaces.
    ''' </summary>
    Protected MustOverride Function GetEnumerator() As IEnumerator(Of Hyperlink) Implements IEnumerable(Of Hyperlink).GetEnumerator
    Protected MustOverride Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
End Class
End Namespace
