' Abstract hyperlink whose four text properties implement IHyperlink, so callers can use either
' type.
Namespace Entities.Diagram
Public MustInherit Class Hyperlink
    Implements Renvarex.DataAccess.Diagram.Interfaces.IHyperlink

    Public MustOverride Property Address As String Implements Renvarex.DataAccess.Diagram.Interfaces.IHyperlink.Address
    Public MustOverride Property Description As String Implements Renvarex.DataAccess.Diagram.Interfaces.IHyperlink.Description
    Public MustOverride Property SubAddress As String Implements Renvarex.DataAccess.Diagram.Interfaces.IHyperlink.SubAddress
    Public MustOverride Property ExtraInfo As String Implements Renvarex.DataAccess.Diagram.Interfaces.IHyperlink.ExtraInfo
    ''' <summary>
    ''' NewWindow is read-only and not part of IHyperlink.
    ''' </summary>
    Public MustOverride ReadOnly Property NewWindow As Short

End Class
End Namespace
