' Presents an Aspose.Diagram shape collection as the entity Shapes collection, wrapping each raw
' shape in a new AsposeShape that carries the owning page and document. Positional and ID lookups
' go straight to the Aspose collection. Name and GUID lookups scan this collection's own
' enumerator and return the first match or Nothing.
Imports Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.Infrastructure

Namespace Diagram.Implementations
    Friend NotInheritable Class AsposeShapes
        Inherits Entities.Diagram.Shapes

        Friend Sub New(ByVal shapes As Aspose.Diagram.ShapeCollection, ByVal page As AsposePage, ByVal document As AsposeDocument)
            _shapes = shapes
            _page = page
            _document = document
        End Sub

        Private ReadOnly _shapes As Aspose.Diagram.ShapeCollection
        Private ReadOnly _page As AsposePage
        Private ReadOnly _document As AsposeDocument

        ''' <summary>
        ''' FirstOrDefault runs over GetEnumerator below, so every scanned shape is wrapped before
        ''' the predicate sees it. Returns Nothing when no shape matches.
        ''' </summary>
        Private Function GetAsposeShape(ByVal predicate As Func(Of Entities.Diagram.Shape, Boolean)) As Object
            Return Me.FirstOrDefault(predicate)
        End Function

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _shapes.Count
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal index As Integer) As Entities.Diagram.Shape
            Get
                ' The index is 1-based, so Item(1) reads element 0 of the Aspose collection.
                Return New AsposeShape(_shapes(index - 1), _page, _document)
            End Get
        End Property

        Public Overrides ReadOnly Property ItemFromID(ByVal id As Integer) As Entities.Diagram.Shape
            Get
                Dim ashp = _shapes.GetShape(id)
                ' A Nothing result from GetShape is returned as Nothing instead of being wrapped.
                Return If(ashp Is Nothing, Nothing, New AsposeShape(ashp, _page, _document))
            End Get
        End Property

        Public Overrides ReadOnly Property ItemU(ByVal nameU As String) As Entities.Diagram.Shape
            Get
                ' Matches NameU case-insensitively. When names are duplicated, only the first
                ' shape in collection order is returned.
                Return DirectCast(GetAsposeShape(Function(p) String.Compare(p.NameU, nameU, True) = 0), Entities.Diagram.Shape)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal uniqueID As System.Guid) As Entities.Diagram.Shape
            Get
                ' Guid.Empty returns Nothing at once without a scan. Otherwise each shape's
                ' UniqueID is read with GetGUID and compared.
                Return If(uniqueID.CompareTo(Guid.Empty) = 0, Nothing, DirectCast(GetAsposeShape(Function(s) uniqueID.CompareTo(s.UniqueID(UniqueIDArgs.GetGUID)) = 0), Entities.Diagram.Shape))
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Entities.Diagram.Shape
            Get
                ' Uses the same case-insensitive first-match rule as ItemU, but against the local
                ' Name.
                Return DirectCast(GetAsposeShape(Function(s) String.Compare(s.Name, name, True) = 0), Entities.Diagram.Shape)
            End Get
        End Property

        Protected Overrides Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of Entities.Diagram.Shape)
            Return (From shape As Aspose.Diagram.Shape In _shapes
                    Select New AsposeShape(shape, _page, _document)
                   ).GetEnumerator()
        End Function

        Protected Overrides Function IEnumerable_GetEnumerator() As IEnumerator
            Return (From shape As Aspose.Diagram.Shape In _shapes
                    Select New AsposeShape(shape, _page, _document)
                   ).GetEnumerator()
        End Function
    End Class
End Namespace
