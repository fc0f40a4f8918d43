' Stand-in for Aspose.Words.Document (Aspose is paid and not served): a .docx (or a .dotx/.docm
' template opened as a document) held in memory through the Open XML SDK. Saving as .docx writes
' the package; saving as PDF writes a plain text-only PDF of the body's paragraphs and table rows.
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Public Enum SaveFormat
    Docx = 20
    Pdf = 40
End Enum

Public Class Document

    Private ReadOnly _stream As New MemoryStream()
    Friend ReadOnly Package As WordprocessingDocument

    ''' <summary>A blank document: one empty paragraph and the styles Normal, Title, Subtitle and Heading 1 to 4.</summary>
    Public Sub New()
        Package = WordprocessingDocument.Create(_stream, WordprocessingDocumentType.Document)
        Dim main As MainDocumentPart = Package.AddMainDocumentPart()
        main.Document = New W.Document(New W.Body(New W.Paragraph(), New W.SectionProperties(
            New W.PageSize With {.Width = 11906UI, .Height = 16838UI},
            New W.PageMargin With {.Top = 1440, .Bottom = 1440, .Left = 1440UI, .Right = 1440UI})))
        Dim stylesPart As StyleDefinitionsPart = main.AddNewPart(Of StyleDefinitionsPart)()
        stylesPart.Styles = New W.Styles()
        AddStyle(stylesPart.Styles, "Normal", "Normal", Nothing, 22, False)
        AddStyle(stylesPart.Styles, "Title", "Title", "Normal", 56, False)
        AddStyle(stylesPart.Styles, "Subtitle", "Subtitle", "Normal", 30, False)
        For level As Integer = 1 To 4
            AddStyle(stylesPart.Styles, "Heading" & level, "heading " & level, "Normal", 36 - 4 * level, True, level - 1)
        Next
    End Sub

    ''' <summary>Opens a .docx, or a template, which becomes a document.</summary>
    Public Sub New(fileName As String)
        ' Only a Word Open XML package can be opened here; a .doc, .rtf or other file format
        ' throws. Aspose.Words instead detects and loads such formats.
        Dim bytes As Byte() = File.ReadAllBytes(fileName)
        _stream.Write(bytes, 0, bytes.Length)
        _stream.Position = 0
        Package = WordprocessingDocument.Open(_stream, True)
        Select Case Package.DocumentType
            Case WordprocessingDocumentType.Template
                Package.ChangeDocumentType(WordprocessingDocumentType.Document)
            Case WordprocessingDocumentType.MacroEnabledTemplate
                Package.ChangeDocumentType(WordprocessingDocumentType.MacroEnabledDocument)
        End Select
    End Sub

    Friend Shared Function AddStyle(styles As W.Styles, styleId As String, name As String, basedOn As String, halfPoints As Integer, bold As Boolean, Optional outlineLevel As Integer = -1) As W.Style
        Dim style As New W.Style With {.Type = W.StyleValues.Paragraph, .StyleId = styleId}
        style.Append(New W.StyleName With {.Val = name})
        If basedOn IsNot Nothing Then style.Append(New W.BasedOn With {.Val = basedOn})
        If basedOn Is Nothing Then style.Default = OnOffValue.FromBoolean(True)
        If outlineLevel >= 0 Then style.Append(New W.StyleParagraphProperties(New W.OutlineLevel With {.Val = outlineLevel}))
        Dim runProperties As New W.StyleRunProperties()
        If bold Then runProperties.Append(New W.Bold())
        runProperties.Append(New W.FontSize With {.Val = halfPoints.ToString()})
        style.Append(runProperties)
        styles.Append(style)
        Return style
    End Function

    Friend ReadOnly Property Body As W.Body
        Get
            Return Package.MainDocumentPart.Document.Body
        End Get
    End Property

    ''' <summary>Asks Word to refresh the fields (the table of contents) when it opens the file; this stand-in does not lay out pages.</summary>
    Public Sub UpdateFields()
        Dim settingsPart As DocumentSettingsPart = Package.MainDocumentPart.DocumentSettingsPart
        If settingsPart Is Nothing Then
            settingsPart = Package.MainDocumentPart.AddNewPart(Of DocumentSettingsPart)()
            settingsPart.Settings = New W.Settings()
        End If
        Dim settings As W.Settings = settingsPart.Settings
        If settings.GetFirstChild(Of W.UpdateFieldsOnOpen)() Is Nothing Then
            settings.PrependChild(New W.UpdateFieldsOnOpen With {.Val = OnOffValue.FromBoolean(True)})
        End If
        settings.Save()
    End Sub

    Public Sub Save(fileName As String, format As SaveFormat)
        If format = SaveFormat.Pdf Then
            ' The PDF holds only body text. Headers are left out, and a TOC field gives only the
            ' result text it already holds, because no field is computed. Aspose.Words renders
            ' headers on each page and fills the table of contents when UpdateFields is called.
            File.WriteAllBytes(fileName, PlainPdf.Write(TextLines()))
            Return
        End If
        Package.MainDocumentPart.Document.Save()
        For Each header As HeaderPart In Package.MainDocumentPart.HeaderParts
            header.Header.Save()
        Next
        If Package.MainDocumentPart.StyleDefinitionsPart IsNot Nothing Then Package.MainDocumentPart.StyleDefinitionsPart.Styles.Save()
        Using fs As New FileStream(fileName, FileMode.Create, FileAccess.ReadWrite)
            Using copy As OpenXmlPackage = Package.Clone(fs)
            End Using
        End Using
    End Sub

    ' The body as lines of text: a paragraph per line (headings and titles marked bold), a table
    ' row per line with its cells separated by " | ", and Nothing for a page break.
    Private Function TextLines() As List(Of PlainPdf.Line)
        Dim lines As New List(Of PlainPdf.Line)
        For Each element As OpenXmlElement In Body.ChildElements
            If TypeOf element Is W.Paragraph Then
                AddParagraph(lines, CType(element, W.Paragraph))
            ElseIf TypeOf element Is W.Table Then
                For Each row As W.TableRow In element.Elements(Of W.TableRow)()
                    Dim cells As IEnumerable(Of String) = row.Elements(Of W.TableCell)().Select(Function(c) String.Join(" ", c.Elements(Of W.Paragraph)().Select(Function(p) ParagraphText(p))))
                    lines.Add(New PlainPdf.Line With {.Text = String.Join(" | ", cells)})
                Next
                lines.Add(New PlainPdf.Line With {.Text = ""})
            End If
        Next
        Return lines
    End Function

    Private Shared Sub AddParagraph(lines As List(Of PlainPdf.Line), paragraph As W.Paragraph)
        Dim styleId As String = ""
        If paragraph.ParagraphProperties IsNot Nothing AndAlso paragraph.ParagraphProperties.ParagraphStyleId IsNot Nothing Then styleId = paragraph.ParagraphProperties.ParagraphStyleId.Val.Value
        Dim heading As Boolean = styleId.StartsWith("Heading", StringComparison.OrdinalIgnoreCase) OrElse styleId.StartsWith("Title", StringComparison.OrdinalIgnoreCase)
        Dim text As New Text.StringBuilder()
        For Each node As OpenXmlElement In paragraph.Descendants()
            If TypeOf node Is W.Text Then
                text.Append(node.InnerText)
            ElseIf TypeOf node Is W.TabChar Then
                text.Append(" ")
            ElseIf TypeOf node Is W.Break AndAlso CType(node, W.Break).Type IsNot Nothing AndAlso CType(node, W.Break).Type.Value = W.BreakValues.Page Then
                lines.Add(New PlainPdf.Line With {.Text = text.ToString(), .Bold = heading})
                lines.Add(Nothing)
                text.Clear()
            End If
        Next
        lines.Add(New PlainPdf.Line With {.Text = text.ToString(), .Bold = heading})
    End Sub

    Friend Shared Function ParagraphText(paragraph As W.Paragraph) As String
        Return String.Concat(paragraph.Descendants(Of W.Text)().Select(Function(t) t.Text))
    End Function

End Class
