Namespace Entities.Diagram
''' <summary>
''' The pages of a document, by 1-based position, name, universal name, ID or unique ID.
''' </summary>
Public MustInherit Class Pages
    Implements IEnumerable(Of Page)

    Public MustOverride ReadOnly Property Count As Integer
    Default Public MustOverride ReadOnly Property Item(index As Integer) As Page
    Default Public MustOverride ReadOnly Property Item(name As String) As Page
    Public MustOverride ReadOnly Property ItemFromID(id As Integer) As Page
    Public MustOverride ReadOnly Property ItemU(nameU As String) As Page

    ''' <summary>
    ''' The page whose page sheet has this unique ID, or Nothing.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(uniqueID As Guid) As Page
        Get
            Return DirectCast(Me, IEnumerable(Of Page)).FirstOrDefault(Function(p) uniqueID.Equals(p.UniqueID(UniqueIDArgs.GetGUID)))
        End Get
    End Property

    Protected MustOverride Function GetEnumerator() As IEnumerator(Of Page) Implements IEnumerable(Of Page).GetEnumerator
    Protected MustOverride Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
End Class
End Namespace
