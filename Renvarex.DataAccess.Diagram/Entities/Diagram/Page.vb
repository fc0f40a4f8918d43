' Abstract page giving its names, owning document, background page, index, shapes, connections and
' export.
Namespace Entities.Diagram
Public MustInherit Class Page
    Implements Renvarex.DataAccess.Diagram.Interfaces.IElement

    Public MustOverride Property Name As String Implements Renvarex.DataAccess.Diagram.Interfaces.IElement.Name
    Public MustOverride Property NameU As String Implements Renvarex.DataAccess.Diagram.Interfaces.IElement.NameU
    Public MustOverride ReadOnly Property Document As Document
    Public MustOverride ReadOnly Property BackPageAsObj As Page
    Public MustOverride ReadOnly Property Index As Integer
    Public MustOverride Sub Export(fileName As String)
    Public MustOverride ReadOnly Property Shapes As Shapes
    Public MustOverride ReadOnly Property Connects As Connects
    ''' <summary>
    ''' Nullable, so callers must handle pages that yield no identifier.
    ''' </summary>
    Public MustOverride ReadOnly Property UniqueID(uniqueIDArgs As UniqueIDArgs) As Guid?

End Class
End Namespace
