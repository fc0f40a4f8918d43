' Abstract row reached through a section, indexing its cells by CellIndices and linking back to
' its shape and section.
Namespace Entities.Diagram
Public MustInherit Class Row
    Default Public MustOverride ReadOnly Property Cell(index As CellIndices) As Renvarex.DataAccess.Entities.Diagram.Cell
    Public MustOverride ReadOnly Property Index As Short
    Public MustOverride ReadOnly Property Name As String
    Public MustOverride ReadOnly Property Shape As Renvarex.DataAccess.Entities.Diagram.Shape
    Public MustOverride ReadOnly Property ContainingSection As Section
End Class
End Namespace
