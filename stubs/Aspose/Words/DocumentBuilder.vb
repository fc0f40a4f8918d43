' Stand-in for Aspose.Words.DocumentBuilder (Aspose is paid and not served): a cursor in a
' paragraph of the Open XML document that writes text runs (with the builder's colour and
' underline), paragraphs in a named style, tables, hyperlinks, page breaks and a table of
' contents field, and moves to a bookmark or into the primary header.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Public Enum HeaderFooterType
    HeaderPrimary = 1
End Enum

Public Enum BreakType
    PageBreak = 1
End Enum

Public Enum Underline
    None = 0
    [Single] = 1
End Enum

''' <summary>The builder's character format for the text it writes next.</summary>
Public Class Font
    Public Property Color As System.Drawing.Color = System.Drawing.Color.Empty
End Class

''' <summary>The builder's paragraph format: setting StyleName styles the current paragraph and those that follow.</summary>
Public Class ParagraphFormat

    Private ReadOnly _builder As DocumentBuilder

    Friend Sub New(builder As DocumentBuilder)
        _builder = builder
    End Sub

    Public Property StyleName As String
        Get
            Return _builder.StyleName
        End Get
        Set(value As String)
            _builder.ApplyStyle(value)
        End Set
    End Property

End Class

Public Class DocumentBuilder

    Private ReadOnly _document As Document
    Private ReadOnly _font As New Font
    Private ReadOnly _paragraphFormat As ParagraphFormat
    ' The cursor: the paragraph written into, and the child after which the next run goes
    ' (Nothing: at the paragraph's start, after its properties).
    Private _paragraph As W.Paragraph
    Private _after As OpenXmlElement
    ' The part whose relationships hyperlinks go into (the main part or a header).
    Private _part As OpenXmlPart
    Private _table As Tables.Table
    Private _row As W.TableRow
    Private _paragraphAfterTable As W.Paragraph
    Friend StyleName As String = "Normal"

    Public Sub New(document As Document)
        _document = document
        _paragraphFormat = New ParagraphFormat(Me)
        _part = document.Package.MainDocumentPart
        _paragraph = document.Body.Elements(Of W.Paragraph)().FirstOrDefault()
        If _paragraph Is Nothing Then
            _paragraph = New W.Paragraph()
            document.Body.PrependChild(_paragraph)
        End If
        _after = Nothing
    End Sub

    Public ReadOnly Property Font As Font
        Get
            Return _font
        End Get
    End Property

    Public ReadOnly Property ParagraphFormat As ParagraphFormat
        Get
            Return _paragraphFormat
        End Get
    End Property

    Public Property Underline As Underline

    Public Sub Write(text As String)
        InsertAtCursor(MakeRun(text))
    End Sub

    Public Sub Writeln()
        Dim paragraph As New W.Paragraph()
        If _paragraph.ParagraphProperties IsNot Nothing Then paragraph.Append(_paragraph.ParagraphProperties.CloneNode(True))
        ' What follows the cursor moves to the new paragraph, as a paragraph break splits it.
        Dim moving As List(Of OpenXmlElement) = If(_after Is Nothing, _paragraph.ChildElements.Where(Function(e) Not TypeOf e Is W.ParagraphProperties), _after.ElementsAfter()).ToList()
        For Each element As OpenXmlElement In moving
            element.Remove()
            paragraph.Append(element)
        Next
        _paragraph.InsertAfterSelf(paragraph)
        _paragraph = paragraph
        _after = Nothing
    End Sub

    Public Sub Writeln(text As String)
        Write(text)
        Writeln()
    End Sub

    Public Sub InsertBreak(breakType As BreakType)
        InsertAtCursor(New W.Run(New W.Break With {.Type = W.BreakValues.Page}))
    End Sub

    ''' <summary>Inserts a link to a web address or file (or to a bookmark), in the builder's font.</summary>
    Public Function InsertHyperlink(urlDisplayText As String, urlOrBookmark As String, isBookmark As Boolean) As Object
        Dim hyperlink As New W.Hyperlink(MakeRun(urlDisplayText))
        If isBookmark Then
            hyperlink.Anchor = urlOrBookmark
        Else
            ' A web address stays as it is; a file path becomes a file: URI (rooted) or a relative one.
            Dim target As Uri = Nothing
            Dim path As String = Uri.EscapeUriString(urlOrBookmark.Replace("\", "/"))
            If urlOrBookmark.Contains("://") OrElse urlOrBookmark.StartsWith("mailto:", StringComparison.OrdinalIgnoreCase) Then
                target = New Uri(urlOrBookmark, UriKind.Absolute)
            ElseIf path.StartsWith("//") Then
                target = New Uri("file:" & path, UriKind.Absolute)
            ElseIf path.StartsWith("/") OrElse (path.Length > 1 AndAlso path(1) = ":"c) Then
                target = New Uri("file:///" & path.TrimStart("/"c), UriKind.Absolute)
            Else
                target = New Uri(path, UriKind.Relative)
            End If
            hyperlink.Id = _part.AddHyperlinkRelationship(target, True).Id
        End If
        InsertAtCursor(hyperlink)
        Return hyperlink
    End Function

    ''' <summary>Inserts a TOC field with those switches; Word fills it in (see Document.UpdateFields).</summary>
    Public Function InsertTableOfContents(switches As String) As Object
        InsertAtCursor(New W.Run(New W.FieldChar With {.FieldCharType = W.FieldCharValues.Begin}))
        InsertAtCursor(New W.Run(New W.FieldCode(" TOC " & switches & " ") With {.Space = SpaceProcessingModeValues.Preserve}))
        InsertAtCursor(New W.Run(New W.FieldChar With {.FieldCharType = W.FieldCharValues.Separate}))
        InsertAtCursor(New W.Run(New W.FieldChar With {.FieldCharType = W.FieldCharValues.End}))
        Return Nothing
    End Function

    ''' <summary>Moves the cursor just after the start of the bookmark; False when there is none of that name.</summary>
    Public Function MoveToBookmark(bookmarkName As String) As Boolean
        Dim parts As New List(Of OpenXmlPart) From {_document.Package.MainDocumentPart}
        parts.AddRange(_document.Package.MainDocumentPart.HeaderParts)
        For Each part As OpenXmlPart In parts
            Dim start As W.BookmarkStart = part.RootElement.Descendants(Of W.BookmarkStart)().FirstOrDefault(Function(b) b.Name IsNot Nothing AndAlso b.Name.Value = bookmarkName)
            If start Is Nothing Then Continue For
            If TypeOf start.Parent Is W.Paragraph Then
                _paragraph = CType(start.Parent, W.Paragraph)
                _after = start
            Else
                Dim paragraph As W.Paragraph = start.ElementsAfter().OfType(Of W.Paragraph)().FirstOrDefault()
                If paragraph Is Nothing Then
                    paragraph = New W.Paragraph()
                    start.InsertAfterSelf(paragraph)
                End If
                _paragraph = paragraph
                _after = Nothing
            End If
            _part = part
            _table = Nothing
            _row = Nothing
            Return True
        Next
        Return False
    End Function

    ''' <summary>Moves the cursor to the start of the section's primary header, made if there is none.</summary>
    Public Sub MoveToHeaderFooter(headerFooterType As HeaderFooterType)
        Dim main As MainDocumentPart = _document.Package.MainDocumentPart
        Dim body As W.Body = _document.Body
        Dim section As W.SectionProperties = body.Elements(Of W.SectionProperties)().LastOrDefault()
        If section Is Nothing Then
            section = New W.SectionProperties()
            body.Append(section)
        End If
        Dim header As HeaderPart = Nothing
        For Each reference As W.HeaderReference In section.Elements(Of W.HeaderReference)()
            If reference.Type Is Nothing OrElse reference.Type.Value = W.HeaderFooterValues.Default Then
                header = CType(main.GetPartById(reference.Id.Value), HeaderPart)
                Exit For
            End If
        Next
        If header Is Nothing Then
            header = main.AddNewPart(Of HeaderPart)()
            header.Header = New W.Header(New W.Paragraph())
            section.PrependChild(New W.HeaderReference With {.Type = W.HeaderFooterValues.Default, .Id = main.GetIdOfPart(header)})
        End If
        _paragraph = header.Header.Elements(Of W.Paragraph)().FirstOrDefault()
        If _paragraph Is Nothing Then
            _paragraph = New W.Paragraph()
            header.Header.Append(_paragraph)
        End If
        _after = Nothing
        _part = header
        _table = Nothing
        _row = Nothing
    End Sub

    ''' <summary>Starts a table at the cursor; InsertCell adds its cells.</summary>
    Public Function StartTable() As Tables.Table
        If _after IsNot Nothing AndAlso Not TypeOf _after Is W.ParagraphProperties Then Writeln()
        Dim table As New W.Table(New W.TableProperties(
            New W.TableWidth With {.Type = W.TableWidthUnitValues.Pct, .Width = "5000"},
            New W.TableBorders(
                New W.TopBorder With {.Val = W.BorderValues.Single, .Size = 4UI},
                New W.LeftBorder With {.Val = W.BorderValues.Single, .Size = 4UI},
                New W.BottomBorder With {.Val = W.BorderValues.Single, .Size = 4UI},
                New W.RightBorder With {.Val = W.BorderValues.Single, .Size = 4UI},
                New W.InsideHorizontalBorder With {.Val = W.BorderValues.Single, .Size = 4UI},
                New W.InsideVerticalBorder With {.Val = W.BorderValues.Single, .Size = 4UI})),
            New W.TableGrid())
        _paragraph.InsertBeforeSelf(table)
        _paragraphAfterTable = _paragraph
        _table = New Tables.Table(table)
        _row = Nothing
        Return _table
    End Function

    ''' <summary>Adds a cell to the current row (starting a row if needed) and moves the cursor into it.</summary>
    Public Function InsertCell() As Object
        If _table Is Nothing Then StartTable()
        If _row Is Nothing Then
            _row = New W.TableRow()
            _table.Element.Append(_row)
        End If
        Dim paragraph As New W.Paragraph()
        If StyleName IsNot Nothing Then paragraph.Append(New W.ParagraphProperties(New W.ParagraphStyleId With {.Val = StyleId(StyleName)}))
        Dim cell As New W.TableCell(New W.TableCellProperties(New W.TableCellWidth With {.Type = W.TableWidthUnitValues.Auto}), paragraph)
        _row.Append(cell)
        _paragraph = paragraph
        _after = Nothing
        Return cell
    End Function

    Public Function EndRow() As Tables.Row
        Dim row As W.TableRow = _row
        _row = Nothing
        Return If(row Is Nothing, Nothing, New Tables.Row(row))
    End Function

    ''' <summary>Ends the table; the cursor goes to the paragraph after it.</summary>
    Public Function EndTable() As Tables.Table
        Dim table As Tables.Table = _table
        If table IsNot Nothing Then
            Dim columns As Integer = table.Element.Elements(Of W.TableRow)().Select(Function(r) r.Elements(Of W.TableCell)().Count()).DefaultIfEmpty(0).Max()
            Dim grid As W.TableGrid = table.Element.GetFirstChild(Of W.TableGrid)()
            grid.RemoveAllChildren()
            For index As Integer = 1 To columns
                grid.Append(New W.GridColumn())
            Next
            _paragraph = _paragraphAfterTable
            _after = Nothing
        End If
        _table = Nothing
        _row = Nothing
        Return table
    End Function

    Friend Sub ApplyStyle(name As String)
        StyleName = name
        Dim properties As W.ParagraphProperties = _paragraph.ParagraphProperties
        If properties Is Nothing Then
            properties = New W.ParagraphProperties()
            _paragraph.PrependChild(properties)
        End If
        properties.ParagraphStyleId = New W.ParagraphStyleId With {.Val = StyleId(name)}
    End Sub

    ' The id of the paragraph style with that name (Word keeps built-in names such as
    ' "heading 1" in lower case); a style the document lacks is added, based on Normal.
    Private Function StyleId(name As String) As String
        Dim main As MainDocumentPart = _document.Package.MainDocumentPart
        Dim stylesPart As StyleDefinitionsPart = main.StyleDefinitionsPart
        If stylesPart Is Nothing Then
            stylesPart = main.AddNewPart(Of StyleDefinitionsPart)()
            stylesPart.Styles = New W.Styles()
        End If
        For Each style As W.Style In stylesPart.Styles.Elements(Of W.Style)()
            If style.StyleName IsNot Nothing AndAlso String.Equals(style.StyleName.Val.Value, name, StringComparison.OrdinalIgnoreCase) Then Return style.StyleId.Value
        Next
        Dim id As String = name.Replace(" ", "")
        Document.AddStyle(stylesPart.Styles, id, name, If(id = "Normal", Nothing, "Normal"), 22, id.StartsWith("Heading"))
        Return id
    End Function

    Private Function MakeRun(text As String) As W.Run
        Dim run As New W.Run()
        Dim properties As New W.RunProperties()
        If Not _font.Color.IsEmpty Then properties.Append(New W.Color With {.Val = String.Format("{0:X2}{1:X2}{2:X2}", _font.Color.R, _font.Color.G, _font.Color.B)})
        If Underline = Underline.Single Then properties.Append(New W.Underline With {.Val = W.UnderlineValues.Single})
        If properties.HasChildren Then run.Append(properties)
        run.Append(New W.Text(text) With {.Space = SpaceProcessingModeValues.Preserve})
        Return run
    End Function

    Private Sub InsertAtCursor(element As OpenXmlElement)
        If _after IsNot Nothing Then
            _after.InsertAfterSelf(element)
        ElseIf _paragraph.ParagraphProperties IsNot Nothing Then
            _paragraph.ParagraphProperties.InsertAfterSelf(element)
        Else
            _paragraph.PrependChild(element)
        End If
        _after = element
    End Sub

End Class
