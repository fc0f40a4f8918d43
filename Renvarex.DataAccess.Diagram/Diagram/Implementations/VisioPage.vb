Option Strict On

Namespace Diagram.Implementations

  ''' <summary>
  ''' Wraps one Visio page and forwards reads and writes directly to it.
  ''' </summary>
  Friend NotInheritable Class VisioPage
    Inherits Renvarex.DataAccess.Entities.Diagram.Page

#Region "Initialization"

    Friend Sub New(page As Microsoft.Office.Interop.Visio.Page)
      Me._page = page
    End Sub

#End Region

    ''' <summary>
    ''' The wrapped Visio page; each member reads or writes it at the moment of the call, so no page
    ''' value is copied into this wrapper.
    ''' </summary>
    Private ReadOnly _page As Microsoft.Office.Interop.Visio.Page

    Public Overrides Property Name As String
      Get
        Return Me._page.Name
      End Get
      Set(value As String)
        Me._page.Name = value
      End Set
    End Property

    Public Overrides Property NameU As String
      Get
        Return Me._page.NameU
      End Get
      Set(value As String)
        Me._page.NameU = value
      End Set
    End Property

    Public Overrides ReadOnly Property Document As Renvarex.DataAccess.Entities.Diagram.Document
      Get
        ' Each read builds a new VisioDocument wrapper around the page's document.
        Return New VisioDocument(Me._page.Document)
      End Get
    End Property

    Public Overrides ReadOnly Property BackPageAsObj As Renvarex.DataAccess.Entities.Diagram.Page
      Get
        ' A page with no background page gives Nothing.
        Dim backPage As Microsoft.Office.Interop.Visio.Page = Me._page.BackPageAsObj
        ' Testing before wrapping keeps a VisioPage from holding Nothing, whose members would fail
        ' on first use.
        Return If(backPage Is Nothing, Nothing, New VisioPage(backPage))
      End Get
    End Property

    Public Overrides ReadOnly Property Index As Integer
      Get
        Return Me._page.Index
      End Get
    End Property

    Public Overrides Sub Export(fileName As String)
      ' The file name goes to Visio as given; Visio picks the export format from its extension.
      Me._page.Export(fileName)
    End Sub

    Public Overrides ReadOnly Property Shapes As Renvarex.DataAccess.Entities.Diagram.Shapes
      Get
        Return New VisioShapes(Me._page.Shapes)
      End Get
    End Property

    Public Overrides ReadOnly Property Connects As Renvarex.DataAccess.Entities.Diagram.Connects
      Get
        ' The page's connects come wrapped in a new VisioConnects on each read.
        Return New VisioConnects(Me._page.Connects)
      End Get
    End Property

    ''' <summary>
    ''' Pages.Item(Guid) finds a page by calling this with GetGUID; the argument goes to Visio
    ''' unchanged, so GetOrMakeGUID or DeleteGUID can change the page sheet's ID.
    ''' </summary>
    Public Overrides ReadOnly Property UniqueID(uniqueIDArgs As Renvarex.DataAccess.Entities.Diagram.UniqueIDArgs) As Guid?
      Get
        ' A page's unique ID is the one of its page sheet.
        Return New VisioShape(Me._page.PageSheet).UniqueID(uniqueIDArgs)
      End Get
    End Property

  End Class

End Namespace
