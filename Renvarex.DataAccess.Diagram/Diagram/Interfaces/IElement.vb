Namespace Diagram.Interfaces
''' <summary>
''' A named diagram element (page or shape), with its local and universal names.
''' </summary>
Public Interface IElement
    Property Name As String
    Property NameU As String
End Interface
End Namespace
