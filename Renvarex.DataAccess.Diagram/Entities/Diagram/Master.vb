' Abstract master with writable Name and NameU and its Shapes.
Namespace Entities.Diagram
Public MustInherit Class Master
    Public MustOverride Property Name As String
    Public MustOverride Property NameU As String 
    Public MustOverride ReadOnly Property Shapes As Shapes
End Class
End Namespace
