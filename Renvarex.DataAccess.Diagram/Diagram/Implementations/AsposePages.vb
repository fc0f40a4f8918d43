' Wraps an Aspose.Diagram page collection as the program's abstract page collection. Every
' indexer, lookup and enumeration builds a fresh AsposePage from the raw page, the owning
' AsposeDocument and the raw collection, so two reads of the same page give distinct wrapper
' objects. Positional access is 1-based and is shifted to the 0-based Aspose indexer. Name lookups
' walk the typed enumerator and keep the first case-insensitive match. ID lookup goes straight to
' the Aspose collection.
Namespace Diagram.Implementations

  Friend NotInheritable Class AsposePages
    Inherits Renvarex.DataAccess.Entities.Diagram.Pages

#Region "Initialization"

    Friend Sub New(pages As Aspose.Diagram.PageCollection, document As AsposeDocument)
      Me._pages = pages
      Me._document = document
    End Sub

#End Region

    Private ReadOnly _pages As Aspose.Diagram.PageCollection
    Private ReadOnly _document As AsposeDocument

    Public Overrides ReadOnly Property Count As Integer
      Get
        Return Me._pages.Count
      End Get
    End Property

    Default Public Overrides ReadOnly Property Item(index As Integer) As Renvarex.DataAccess.Entities.Diagram.Page
      Get
        ' Callers pass a 1-based index, so Item(1) reads _pages(0) and Item(Count) reads the last
        ' page.
        Return New AsposePage(Me._pages(index - 1), Me._document, Me._pages)
      End Get
    End Property
    Default Public Overrides ReadOnly Property Item(name As String) As Renvarex.DataAccess.Entities.Diagram.Page
      Get
        ' Each page is wrapped during the scan and its Name is compared ignoring case. The first
        ' match is returned, or Nothing when none matches.
        Return DirectCast(Me.GetAsposePage(Function(p As Renvarex.DataAccess.Entities.Diagram.Page) String.Compare(p.Name, name, True) = 0), Renvarex.DataAccess.Entities.Diagram.Page)
      End Get
    End Property
    Public Overrides ReadOnly Property ItemFromID(id As Integer) As Renvarex.DataAccess.Entities.Diagram.Page
      Get
        ' The Aspose lookup returns no page for an unknown ID, and that case is returned as
        ' Nothing rather than as an empty wrapper.
        Dim page As Aspose.Diagram.Page = Me._pages.GetPage(id)
        If page IsNot Nothing Then
          Return New AsposePage(page, Me._document, Me._pages)
        Else
          Return Nothing
        End If
      End Get
    End Property
    Public Overrides ReadOnly Property ItemU(nameU As String) As Renvarex.DataAccess.Entities.Diagram.Page
      Get
        ' Works like the Name indexer but compares NameU, also ignoring case.
        Return DirectCast(Me.GetAsposePage(Function(p As Renvarex.DataAccess.Entities.Diagram.Page) String.Compare(p.NameU, nameU, True) = 0), Renvarex.DataAccess.Entities.Diagram.Page)
      End Get
    End Property

    ''' <summary>
    ''' The enumerator overrides below are Protected, so Me is cast to the interface for LINQ to
    ''' reach them. The result is typed Object, which is why both name indexers DirectCast it back
    ''' to Page.
    ''' </summary>
    Private Function GetAsposePage(predicate As Func(Of Renvarex.DataAccess.Entities.Diagram.Page, Boolean)) As Object
      Return DirectCast(Me, IEnumerable(Of Renvarex.DataAccess.Entities.Diagram.Page)).Where(predicate).FirstOrDefault()
    End Function

    Protected Overrides Iterator Function GetEnumerator() As IEnumerator(Of Renvarex.DataAccess.Entities.Diagram.Page)
      For Each p As Aspose.Diagram.Page In Me._pages
        Yield New AsposePage(p, Me._document, Me._pages)
      Next
    End Function

    ''' <summary>
    ''' Mirrors the generic enumerator, so non-generic callers see the same sequence of fresh
    ''' wrappers.
    ''' </summary>
    Protected Overrides Iterator Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator
      For Each p As Aspose.Diagram.Page In Me._pages
        Yield New AsposePage(p, Me._document, Me._pages)
      Next
    End Function

  End Class

End Namespace
