' Wraps a Visio interop hyperlink as the application's Hyperlink entity, the Visio counterpart of
' the Aspose-backed classes in this namespace. Each property forwards directly to the COM object
' with no caching, so every read and write goes through the interop layer.
Imports Visio = Microsoft.Office.Interop.Visio

Namespace Diagram.Implementations
    Friend NotInheritable Class VisioHyperlink
        Inherits Renvarex.DataAccess.Entities.Diagram.Hyperlink

        Private _hyperlink As Visio.Hyperlink

        Friend Sub New(ByVal hyperlink As Visio.Hyperlink)
            _hyperlink = hyperlink
        End Sub

        Public Overrides Property Address() As String
            Get
                ' The cast to IVHyperlink reaches the members through the interface the interop
                ' assembly defines, and every accessor in the class uses the same cast.
                Return DirectCast(_hyperlink, Visio.IVHyperlink).Address
            End Get
            Set(ByVal Value As String)
                DirectCast(_hyperlink, Visio.IVHyperlink).Address = Value
            End Set
        End Property

        Public Overrides Property Description() As String
            Get
                Return DirectCast(_hyperlink, Visio.IVHyperlink).Description
            End Get
            Set(ByVal Value As String)
                DirectCast(_hyperlink, Visio.IVHyperlink).Description = Value
            End Set
        End Property

        Public Overrides Property ExtraInfo() As String
            Get
                Return DirectCast(_hyperlink, Visio.IVHyperlink).ExtraInfo
            End Get
            Set(ByVal Value As String)
                DirectCast(_hyperlink, Visio.IVHyperlink).ExtraInfo = Value
            End Set
        End Property

        Public Overrides Property SubAddress() As String
            Get
                Return DirectCast(_hyperlink, Visio.IVHyperlink).SubAddress
            End Get
            Set(ByVal Value As String)
                DirectCast(_hyperlink, Visio.IVHyperlink).SubAddress = Value
            End Set
        End Property

        ''' <summary>
        ''' NewWindow is read-only here. AsposePage.ResetAnchorElement treats any nonzero value as a
        ''' request to set target to _blank and xlink:show to new.
        ''' </summary>
        Public Overrides ReadOnly Property NewWindow() As Short
            Get
                Return DirectCast(_hyperlink, Visio.IVHyperlink).NewWindow
            End Get
        End Property
    End Class
End Namespace
