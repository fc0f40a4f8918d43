Namespace Diagram.Interfaces
''' <summary>
''' A shape hyperlink: the address and sub-address it leads to, its description and extra
''' information, and whether it opens in a new window (-1 or 0).
''' </summary>
Public Interface IHyperlink
    Property Address As String
    Property Description As String
    Property SubAddress As String
    Property ExtraInfo As String
    ReadOnly Property NewWindow As Short
End Interface
End Namespace
