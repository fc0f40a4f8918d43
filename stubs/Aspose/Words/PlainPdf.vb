' Stand-in part of Aspose.Words (Aspose is paid and not served): writes lines of text as a plain
' PDF 1.4 (A4 pages, Helvetica, no layout beyond wrapping long lines). It is not a renderer.
Imports System.Globalization
Imports System.IO
Imports System.Text

''' <summary>
''' Where Aspose.Words lays out a document's own fonts, tables, images and page setup when saving to
''' PDF, this module keeps only each line's text and a bold flag, sets it at 10 points, and breaks
''' it after at most 88 characters rather than by the width the text takes.
''' </summary>
Friend Module PlainPdf

    Friend Class Line
        Public Text As String
        Public Bold As Boolean
    End Class

    Private Const PageWidth As Integer = 595
    Private Const PageHeight As Integer = 842
    Private Const Margin As Integer = 56
    Private Const LineHeight As Integer = 14
    Private Const CharactersPerLine As Integer = 88

    ''' <summary>The PDF file's bytes; a Nothing line starts a new page.</summary>
    Public Function Write(lines As IEnumerable(Of Line)) As Byte()
        Dim pages As New List(Of StringBuilder)
        Dim content As StringBuilder = Nothing
        Dim y As Integer = 0
        For Each item As Line In lines
            If item Is Nothing Then
                content = Nothing
                Continue For
            End If
            For Each piece As String In Wrap(item.Text)
                If content Is Nothing OrElse y < Margin Then
                    content = New StringBuilder()
                    pages.Add(content)
                    y = PageHeight - Margin
                End If
                content.AppendFormat(CultureInfo.InvariantCulture, "BT /{0} 10 Tf {1} {2} Td ({3}) Tj ET{4}", If(item.Bold, "F2", "F1"), Margin, y, Escape(piece), vbLf)
                y -= LineHeight
            Next
        Next
        If pages.Count = 0 Then pages.Add(New StringBuilder())

        Dim output As New MemoryStream()
        Dim offsets As New List(Of Long)
        Dim objectCount As Integer = 4 + pages.Count * 2
        Dim writeObject = Sub(body As String)
                              offsets.Add(output.Position)
                              Dim bytes As Byte() = Encoding.GetEncoding(28591).GetBytes(String.Format(CultureInfo.InvariantCulture, "{0} 0 obj{1}{2}{1}endobj{1}", offsets.Count, vbLf, body))
                              output.Write(bytes, 0, bytes.Length)
                          End Sub
        Dim header As Byte() = Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf)
        output.Write(header, 0, header.Length)
        writeObject("<< /Type /Catalog /Pages 2 0 R >>")
        Dim kids As String = String.Join(" ", Enumerable.Range(0, pages.Count).Select(Function(i) (5 + i * 2).ToString(CultureInfo.InvariantCulture) & " 0 R"))
        writeObject(String.Format(CultureInfo.InvariantCulture, "<< /Type /Pages /Kids [{0}] /Count {1} >>", kids, pages.Count))
        writeObject("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>")
        writeObject("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>")
        For index As Integer = 0 To pages.Count - 1
            writeObject(String.Format(CultureInfo.InvariantCulture, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0} {1}] /Resources << /Font << /F1 3 0 R /F2 4 0 R >> >> /Contents {2} 0 R >>", PageWidth, PageHeight, 6 + index * 2))
            Dim stream As String = pages(index).ToString()
            writeObject(String.Format(CultureInfo.InvariantCulture, "<< /Length {0} >>{1}stream{1}{2}endstream", Encoding.GetEncoding(28591).GetByteCount(stream), vbLf, stream))
        Next
        Dim xrefPosition As Long = output.Position
        Dim xref As New StringBuilder()
        xref.AppendFormat(CultureInfo.InvariantCulture, "xref{0}0 {1}{0}0000000000 65535 f {0}", vbLf, objectCount + 1)
        For Each offset As Long In offsets
            xref.AppendFormat(CultureInfo.InvariantCulture, "{0:D10} 00000 n {1}", offset, vbLf)
        Next
        xref.AppendFormat(CultureInfo.InvariantCulture, "trailer{0}<< /Size {1} /Root 1 0 R >>{0}startxref{0}{2}{0}%%EOF{0}", vbLf, objectCount + 1, xrefPosition)
        Dim tail As Byte() = Encoding.ASCII.GetBytes(xref.ToString())
        output.Write(tail, 0, tail.Length)
        Return output.ToArray()
    End Function

    Private Iterator Function Wrap(text As String) As IEnumerable(Of String)
        If text.Length = 0 Then
            Yield ""
            Return
        End If
        Dim rest As String = text
        Do While rest.Length > CharactersPerLine
            Dim cut As Integer = rest.LastIndexOf(" "c, CharactersPerLine)
            If cut <= 0 Then cut = CharactersPerLine
            Yield rest.Substring(0, cut)
            rest = rest.Substring(cut).TrimStart()
        Loop
        Yield rest
    End Function

    ' PDF string escapes; characters outside Latin-1 become "?".
    Private Function Escape(text As String) As String
        Dim result As New StringBuilder()
        For Each c As Char In text
            Select Case c
                Case "("c, ")"c, "\"c
                    result.Append("\"c).Append(c)
                Case Else
                    If AscW(c) < 32 Then
                        result.Append(" "c)
                    ElseIf AscW(c) > 255 Then
                        result.Append("?"c)
                    Else
                        result.Append(c)
                    End If
            End Select
        Next
        Return result.ToString()
    End Function

End Module
