' Exposes a sequence of Aspose.Diagram connections as the entity Connects collection. Each raw
' connect is wrapped in a new AsposeConnect on every access, and each wrapper gets the same
' AsposeShapes so it can resolve shapes.
Imports Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.Infrastructure

Namespace Diagram.Implementations
    Friend NotInheritable Class AsposeConnects
        Inherits Entities.Diagram.Connects

        Friend Sub New(connects As IEnumerable(Of Aspose.Diagram.Connect), shapes As AsposeShapes)
            _connects = connects
            _shapes = shapes
        End Sub


        Private ReadOnly _connects As IEnumerable(Of Aspose.Diagram.Connect)
        Private ReadOnly _shapes As AsposeShapes

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _connects.Count()
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(index As Integer) As Entities.Diagram.Connect
            Get
                ' The index is 1-based, so Item(1) maps to ElementAt(0). Each call walks the
                ' sequence again and returns a fresh wrapper, so two reads of the same index give
                ' distinct objects.
                Return New AsposeConnect(_connects.ElementAt(index - 1), _shapes)
            End Get
        End Property

        Protected Overrides Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of Entities.Diagram.Connect)
            Return (From conn In _connects Select New AsposeConnect(conn, _shapes)).GetEnumerator()
        End Function

        Protected Overrides Function IEnumerable_GetEnumerator() As IEnumerator
            Return (From conn In _connects Select New AsposeConnect(conn, _shapes)).GetEnumerator()
        End Function
    End Class
End Namespace
