' Wraps an Aspose.Diagram master as the application's Master entity. Name and NameU read and write
' straight through to the wrapped master, and Shapes wraps the master's shape collection together
' with the owning AsposeDocument.
Namespace Diagram.Implementations
    Friend NotInheritable Class AsposeMaster
        Inherits Renvarex.DataAccess.Entities.Diagram.Master

        Private _master As Aspose.Diagram.Master

        Private _document As AsposeDocument

        Friend Sub New(ByVal master As Aspose.Diagram.Master, ByVal document As AsposeDocument)
            _master = master
            _document = document
        End Sub

        Public Overrides Property Name() As String
            Get
                Return _master.Name
            End Get
            Set(ByVal Value As String)
                _master.Name = Value
            End Set
        End Property
        Public Overrides Property NameU() As String
            Get
                Return _master.NameU
            End Get
            Set(ByVal Value As String)
                _master.NameU = Value
            End Set
        End Property
        Public Overrides ReadOnly Property Shapes() As Renvarex.DataAccess.Entities.Diagram.Shapes
            Get
                ' Each read builds a new AsposeShapes, so nothing is cached between calls. Nothing
                ' goes in the slot where AsposePage passes itself as the owning page.
                Return New AsposeShapes(_master.Shapes, Nothing, _document)
            End Get
        End Property
    End Class
End Namespace
