' Builds a shape's effective hyperlink list by merging the hyperlinks it inherits from its master
' with those set on the shape itself, and hides any whose effective Del flag is TRUE. The
' constructor only composes a deferred LINQ query, so Count, Item and the enumerators each re-run
' the merge against the current Aspose collections. Each result is wrapped in an AsposeHyperlink
' together with the shape's own hyperlink collection.
Imports Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.Infrastructure

Namespace Diagram.Implementations
    Friend NotInheritable Class AsposeHyperlinks
        Inherits Entities.Diagram.Hyperlinks

        Private Class HyperlinkInstanceInfo
            Public Property Hyperlink As Aspose.Diagram.Hyperlink
            Public Property Instanced As Boolean
        End Class

        Friend Sub New(ByVal masterShape As Aspose.Diagram.Shape, ByVal shapeHyperlinks As Aspose.Diagram.HyperlinkCollection)
            _shapeHyperlinks = shapeHyperlinks

            ' Starts empty, so a shape without a master contributes only its own hyperlinks.
            Dim masterHyperlinks As IEnumerable(Of HyperlinkInstanceInfo) = New HyperlinkInstanceInfo() {}
            If masterShape IsNot Nothing Then
                masterHyperlinks = masterShape.Hyperlinks.AsEnumerable(Of Aspose.Diagram.Hyperlink)().Select(Function(h) New HyperlinkInstanceInfo() With {.Hyperlink = h, .Instanced = False})
            End If

            ' Master entries come first in the concatenation and GroupBy keeps source order. When
            ' a group has both kinds, First is therefore the master entry and Last the instance
            ' entry. The group key is NameU, or Name when NameU is empty.
            _mergedHyperlinks = masterHyperlinks.Concat(shapeHyperlinks.AsEnumerable(Of Aspose.Diagram.Hyperlink)().Select(Function(h) New HyperlinkInstanceInfo() With {.Hyperlink = h, .Instanced = True})) _
                .GroupBy(Function(hii) If(String.IsNullOrEmpty(hii.Hyperlink.NameU), hii.Hyperlink.Name, hii.Hyperlink.NameU)) _
                .Select(Function(g)
                            Dim inheritance As New HyperlinkInheritance()
                            If Not g.First().Instanced Then
                                inheritance.MasterHyperlink = g.First().Hyperlink
                            End If
                            If g.Last().Instanced Then
                                inheritance.InstanceHyperlink = g.Last().Hyperlink
                            End If
                            Return inheritance
                        End Function) _
                .Where(Function(hi)
                           ' Instance Del overrides master Del unless it is Undefined. For
                           ' example, master A with Del FALSE and instance A with Del TRUE gives
                           ' TRUE, so A is dropped, while a master-only B is kept.
                           Dim instanceDel As Aspose.Diagram.BOOL = If(hi.InstanceHyperlink?.Del, Aspose.Diagram.BOOL.Undefined)
                           Dim masterDel As Aspose.Diagram.BOOL = If(hi.MasterHyperlink?.Del, Aspose.Diagram.BOOL.Undefined)
                           Return If(instanceDel <> Aspose.Diagram.BOOL.Undefined, instanceDel, masterDel) <> Aspose.Diagram.BOOL.TRUE
                       End Function)
        End Sub

        Private ReadOnly _mergedHyperlinks As IEnumerable(Of HyperlinkInheritance)

        Private ReadOnly _shapeHyperlinks As Aspose.Diagram.HyperlinkCollection

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _mergedHyperlinks.Count()
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal index As Integer) As Entities.Diagram.Hyperlink
            Get
                ' Unlike the other collections in this namespace, this index is 0-based, and
                ' ElementAt re-evaluates the whole merge on each call.
                Dim hiExt = _mergedHyperlinks.ElementAt(index)
                Return If(hiExt Is Nothing, Nothing, New AsposeHyperlink(hiExt, _shapeHyperlinks))
            End Get
        End Property

        Protected Overrides Function GetEnumerator() As IEnumerator(Of Entities.Diagram.Hyperlink)
            Return (From p In _mergedHyperlinks
                    Select New AsposeHyperlink(p, _shapeHyperlinks)
                  ).GetEnumerator()
        End Function

        Protected Overrides Function IEnumerable_GetEnumerator() As IEnumerator
            Return (From p In _mergedHyperlinks
                    Select New AsposeHyperlink(p, _shapeHyperlinks)
                  ).GetEnumerator()
        End Function
    End Class

End Namespace
