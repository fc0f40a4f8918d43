Namespace Diagram.Interfaces
''' <summary>
''' A hyperlink as the publishing code rewrites it: the address and sub-address it leads to, its
''' description and extra information. Shape hyperlinks of either engine and the process model's
''' own hyperlinks implement it.
''' </summary>
Public Interface IHyperlink
    Property Address As String
    Property Description As String
    Property SubAddress As String
    Property ExtraInfo As String
End Interface
End Namespace
