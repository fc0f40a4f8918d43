' Abstract connection record naming the source part, source shape and target shape.
Namespace Entities.Diagram
Public MustInherit Class Connect 

    Public MustOverride ReadOnly Property FromPart As Entities.Diagram.FromParts
    Public MustOverride ReadOnly Property FromSheet As Entities.Diagram.Shape
    Public MustOverride ReadOnly Property ToSheet As Entities.Diagram.Shape
End Class
End Namespace
