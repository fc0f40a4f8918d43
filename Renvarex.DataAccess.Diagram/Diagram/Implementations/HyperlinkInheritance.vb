' Holds two Aspose hyperlinks side by side as MasterHyperlink and InstanceHyperlink in plain
' read-write properties. Nothing ties the two together or checks them, and each stays Nothing
' until it is set.
Namespace Diagram.Implementations
    Friend Class HyperlinkInheritance
        Private _MasterHyperlink As Aspose.Diagram.Hyperlink
        Private _InstanceHyperlink As Aspose.Diagram.Hyperlink

        Public Property MasterHyperlink() As Aspose.Diagram.Hyperlink
            Get
                Return _MasterHyperlink
            End Get
            Set(ByVal value As Aspose.Diagram.Hyperlink)
                _MasterHyperlink = value
            End Set
        End Property

        Public Property InstanceHyperlink() As Aspose.Diagram.Hyperlink
            Get
                Return _InstanceHyperlink
            End Get
            Set(ByVal value As Aspose.Diagram.Hyperlink)
                _InstanceHyperlink = value
            End Set
        End Property
    End Class
End Namespace
