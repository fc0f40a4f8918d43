' Stand-in for Aspose.Diagram.Diagram, Page, Shape and Master (Aspose is paid and not served). A
' diagram is opened through the Visio stand-in's engine (an Application of its own that connects no
' add-ins, quit once it has read the package or .vdx with its file code); names, IDs, unique IDs,
' deletions and z-order act on it at once, the rows (shape data, user cells, hyperlinks, geometry)
' are read when first asked for, and Save writes the changed rows and SolutionXML back into it and
' has it save the file.
Imports System.IO
Imports System.IO.Compression
Imports V = Microsoft.Office.Interop.Visio

Public Class Diagram

    Private ReadOnly _application As V.Application
    Friend ReadOnly Document As V.Document
    Private ReadOnly _pages As New PageCollection
    Private ReadOnly _solutionXMLs As New SolutionXMLCollection
    Private ReadOnly _documentProps As New DocumentProps
    Friend ReadOnly Shapes As New Dictionary(Of V.Shape, Shape)
    Friend ReadOnly Masters As New Dictionary(Of V.Master, Master)

    ''' <summary>Reads a .vsdx/.vsdm/.vstx/.vstm/.vssx package or a .vdx/.vtx drawing from the stream.</summary>
    Public Sub New(stream As Stream)
        Dim buffer As New MemoryStream()
        stream.CopyTo(buffer)
        Dim folder As String = TemporaryFolder()
        Dim fileName As String = Path.Combine(folder, "Drawing" & ExtensionOf(buffer.ToArray()))
        File.WriteAllBytes(fileName, buffer.ToArray())
        _application = New V.Application(False)
        _application.Visible = False
        Try
            Document = _application.Documents.OpenEx(fileName, CShort(V.VisOpenSaveArgs.visOpenHidden Or V.VisOpenSaveArgs.visOpenNoWorkspace))
        Finally
            _application.Quit()
            Directory.Delete(folder, True)
        End Try
        _documentProps.TimeSaved = Document.TimeSaved
        For Each page As V.Page In Document.Pages
            _pages.Items.Add(New Page(Me, page))
        Next
        For index As Integer = 1 To Document.SolutionXMLElementCount
            _solutionXMLs.Items.Add(SolutionXML.FromElement(Document.SolutionXMLElement(Document.SolutionXMLElementName(index))))
        Next
    End Sub

    ' The Visio stand-in opens and saves files by name, so the drawing passes through a folder of its own.
    Private Shared Function TemporaryFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "Aspose.Diagram." & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' The drawing's file type, from the package's main content type or, for XML, .vdx.
    Private Shared Function ExtensionOf(bytes As Byte()) As String
        If bytes.Length < 2 OrElse bytes(0) <> &H50 OrElse bytes(1) <> &H4B Then Return ".vdx"
        Using archive As New ZipArchive(New MemoryStream(bytes), ZipArchiveMode.Read)
            Dim entry As ZipArchiveEntry = archive.GetEntry("[Content_Types].xml")
            Dim types As String = ""
            If entry IsNot Nothing Then
                Using reader As New StreamReader(entry.Open())
                    types = reader.ReadToEnd()
                End Using
            End If
            If types.Contains("ms-visio.template.macroEnabled") Then Return ".vstm"
            If types.Contains("ms-visio.template") Then Return ".vstx"
            If types.Contains("ms-visio.stencil") Then Return ".vssx"
            If types.Contains("ms-visio.drawing.macroEnabled") Then Return ".vsdm"
            Return ".vsdx"
        End Using
    End Function

    Public ReadOnly Property Pages As PageCollection
        Get
            Return _pages
        End Get
    End Property

    Public ReadOnly Property SolutionXMLs As SolutionXMLCollection
        Get
            Return _solutionXMLs
        End Get
    End Property

    Public ReadOnly Property DocumentProps As DocumentProps
        Get
            Return _documentProps
        End Get
    End Property

    Public Sub Save(fileName As String, format As SaveFileFormat)
        Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            Save(fs, format)
        End Using
    End Sub

    Public Sub Save(stream As Stream, format As SaveFileFormat)
        WriteBack()
        Dim folder As String = TemporaryFolder()
        Dim bytes As Byte()
        Try
            Dim target As String = Path.Combine(folder, "Drawing" & Extension(format))
            Document.SaveAs(target)
            bytes = File.ReadAllBytes(target)
        Finally
            Directory.Delete(folder, True)
        End Try
        stream.Write(bytes, 0, bytes.Length)
        _documentProps.TimeSaved = Document.TimeSaved
    End Sub

    ''' <summary>Exports a page as a plain SVG picture (SVGSaveOptions).</summary>
    Public Sub Save(fileName As String, options As Saving.SaveOptions)
        Dim svg As Saving.SVGSaveOptions = TryCast(options, Saving.SVGSaveOptions)
        Dim pageIndex As Integer = If(svg Is Nothing, 0, svg.PageIndex)
        PlainSvg.Write(Me, _pages(pageIndex), fileName)
    End Sub

    Private Shared Function Extension(format As SaveFileFormat) As String
        Select Case format
            Case SaveFileFormat.Vtx : Return ".vtx"
            Case SaveFileFormat.Vsdx : Return ".vsdx"
            Case SaveFileFormat.Vstx : Return ".vstx"
            Case SaveFileFormat.Vsdm : Return ".vsdm"
            Case SaveFileFormat.Vstm : Return ".vstm"
            Case Else : Return ".vdx"
        End Select
    End Function

    ' Writes every row read from (or added to) a shape back to its Visio shape, and the
    ' SolutionXML elements to the document.
    Private Sub WriteBack()
        For Each shape As Shape In Shapes.Values.ToList()
            shape.WriteBack()
        Next
        For Each item As SolutionXML In _solutionXMLs
            Dim element As String = item.Element()
            If Not Document.SolutionXMLElementExists(item.Name) OrElse Document.SolutionXMLElement(item.Name) <> element Then
                Document.SolutionXMLElement(item.Name) = element
            End If
        Next
    End Sub

    Friend Function ShapeOf(visioShape As V.Shape) As Shape
        Dim result As Shape = Nothing
        If Not Shapes.TryGetValue(visioShape, result) Then
            result = New Shape(Me, visioShape)
            Shapes.Add(visioShape, result)
        End If
        Return result
    End Function

    Friend Function MasterOf(visioMaster As V.Master) As Master
        If visioMaster Is Nothing Then Return Nothing
        Dim result As Master = Nothing
        If Not Masters.TryGetValue(visioMaster, result) Then
            result = New Master(Me, visioMaster)
            Masters.Add(visioMaster, result)
        End If
        Return result
    End Function

End Class

Public Class PageCollection
    Inherits RowCollection(Of Page)

    ''' <summary>The page with that ID, or Nothing.</summary>
    Public Function GetPage(id As Integer) As Page
        Return Items.FirstOrDefault(Function(p) p.ID = id)
    End Function
End Class

Public Class Page

    Private ReadOnly _diagram As Diagram
    Friend ReadOnly Source As V.Page
    Private _shapes As ShapeCollection

    Friend Sub New(diagram As Diagram, page As V.Page)
        _diagram = diagram
        Source = page
    End Sub

    Public ReadOnly Property ID As Integer
        Get
            Return Source.ID
        End Get
    End Property

    Public Property Name As String
        Get
            Return Source.Name
        End Get
        Set(value As String)
            Source.Name = value
        End Set
    End Property

    Public Property NameU As String
        Get
            Return Source.NameU
        End Get
        Set(value As String)
            Source.NameU = value
        End Set
    End Property

    Public ReadOnly Property Shapes As ShapeCollection
        Get
            If _shapes Is Nothing Then _shapes = New ShapeCollection(_diagram, Source.Shapes)
            Return _shapes
        End Get
    End Property

    ''' <summary>The page's connections as they stand now.</summary>
    Public ReadOnly Property Connects As ConnectCollection
        Get
            Dim result As New ConnectCollection
            For Each item As V.Connect In Source.Connects
                result.Items.Add(New Connect With {.FromSheet = item.FromSheet.ID, .ToSheet = item.ToSheet.ID, .FromPart = item.FromPart, .ToPart = item.ToPart})
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property PageSheet As PageSheet
        Get
            Return New PageSheet(Source.PageSheet)
        End Get
    End Property

    Public ReadOnly Property BackPage As Page
        Get
            Dim back As V.Page = TryCast(Source.BackPage, V.Page)
            If back Is Nothing Then Return Nothing
            Return _diagram.Pages.GetPage(back.ID)
        End Get
    End Property

End Class

''' <summary>The page's own sheet; its unique ID is the page's.</summary>
Public Class PageSheet

    Private ReadOnly _sheet As V.Shape

    Friend Sub New(sheet As V.Shape)
        _sheet = sheet
    End Sub

    Public Property UniqueID As Guid
        Get
            Return Shape.GuidOf(_sheet)
        End Get
        Set(value As Guid)
            Shape.SetGuid(_sheet, value)
        End Set
    End Property

End Class

Public Class Master

    Private ReadOnly _diagram As Diagram
    Friend ReadOnly Source As V.Master
    Private _shapes As ShapeCollection

    Friend Sub New(diagram As Diagram, master As V.Master)
        _diagram = diagram
        Source = master
    End Sub

    Public Property Name As String
        Get
            Return Source.Name
        End Get
        Set(value As String)
            Source.Name = value
        End Set
    End Property

    Public Property NameU As String
        Get
            Return Source.NameU
        End Get
        Set(value As String)
            Source.NameU = value
        End Set
    End Property

    Public ReadOnly Property Shapes As ShapeCollection
        Get
            If _shapes Is Nothing Then _shapes = New ShapeCollection(_diagram, Source.Shapes)
            Return _shapes
        End Get
    End Property

End Class

''' <summary>The shapes of a page, master or group, in z-order.</summary>
Public Class ShapeCollection
    Implements IEnumerable

    Private ReadOnly _diagram As Diagram
    Private ReadOnly _source As V.Shapes

    Friend Sub New(diagram As Diagram, source As V.Shapes)
        _diagram = diagram
        _source = source
    End Sub

    Private Function Current() As List(Of Shape)
        Dim result As New List(Of Shape)
        For Each item As V.Shape In _source
            result.Add(_diagram.ShapeOf(item))
        Next
        Return result
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return _source.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As Shape
        Get
            Return Current()(index)
        End Get
    End Property

    ''' <summary>The shape with that ID in this collection, or Nothing.</summary>
    Public Function GetShape(id As Long) As Shape
        Return Current().FirstOrDefault(Function(s) s.ID = id)
    End Function

    ''' <summary>Deletes the shape from the drawing.</summary>
    Public Sub Remove(shape As Shape)
        _diagram.Shapes.Remove(shape.Source)
        shape.Source.Delete()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Current().GetEnumerator()
    End Function

End Class
