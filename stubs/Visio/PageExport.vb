' Stands in for Microsoft Visio's interop library (Microsoft.Office.Interop.Visio): Page.Export. Visio renders the
' page; this stand-in writes a plain picture of it: a box and the text of each shape (for .htm/.html, a page
' showing that picture, as Save as Web writes one).

Imports System.IO
Imports System.Xml

Friend NotInheritable Class PageExport

    Private Const POINTS_PER_INCH As Double = 72

    Public Shared Sub Write(ByVal page As Page, ByVal fileName As String)
        Dim dblWidth As Double = Math.Max(1, page.PageSheet.Cells("PageWidth").ResultIU)
        Dim dblHeight As Double = Math.Max(1, page.PageSheet.Cells("PageHeight").ResultIU)
        Dim boxes As New List(Of Tuple(Of Double, Double, Double, Double, String))
        For Each shp As Shape In page.mShapes.mList
            Collect(shp, 0, 0, boxes)
        Next
        Select Case Path.GetExtension(fileName).ToLowerInvariant()
            Case ".svg"
                WriteSvg(fileName, dblWidth, dblHeight, boxes)
            Case ".htm", ".html"
                ' Save as Web: the page shows its picture, kept in the page's _files folder.
                Dim strFiles As String = Path.GetFileNameWithoutExtension(fileName) & "_files"
                Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(fileName), strFiles))
                WriteSvg(Path.Combine(Path.GetDirectoryName(fileName), strFiles, "page.svg"), dblWidth, dblHeight, boxes)
                File.WriteAllText(fileName, "<html><body><img src=""" & Uri.EscapeDataString(strFiles) & "/page.svg""/></body></html>")
            Case Else
                WriteBitmap(fileName, dblWidth, dblHeight, boxes)
        End Select
    End Sub

    ''' <summary>Left, bottom, width, height (inches on the page) and text of a shape and the shapes in it.</summary>
    Private Shared Sub Collect(ByVal shp As Shape, ByVal dx As Double, ByVal dy As Double, ByVal boxes As List(Of Tuple(Of Double, Double, Double, Double, String)))
        Dim w As Double = shp.Cells("Width").ResultIU
        Dim h As Double = shp.Cells("Height").ResultIU
        ' Only the pins are read here. The Angle and flip cells are ignored, so a rotated or
        ' flipped shape is drawn as an upright box. Visio exports each shape as it is turned and
        ' flipped.
        Dim left As Double = dx + shp.Cells("PinX").ResultIU - shp.Cells("LocPinX").ResultIU
        Dim bottom As Double = dy + shp.Cells("PinY").ResultIU - shp.Cells("LocPinY").ResultIU
        boxes.Add(Tuple.Create(left, bottom, w, h, shp.Text))
        For Each child As Shape In shp.mShapes.mList
            Collect(child, left, bottom, boxes)
        Next
    End Sub

    Private Shared Sub WriteSvg(ByVal fileName As String, ByVal width As Double, ByVal height As Double, ByVal boxes As List(Of Tuple(Of Double, Double, Double, Double, String)))
        Dim settings As New XmlWriterSettings With {.Indent = True}
        Using w As XmlWriter = XmlWriter.Create(fileName, settings)
            w.WriteStartElement("svg", "http://www.w3.org/2000/svg")
            w.WriteAttributeString("width", Fmt(width * POINTS_PER_INCH) & "pt")
            w.WriteAttributeString("height", Fmt(height * POINTS_PER_INCH) & "pt")
            w.WriteAttributeString("viewBox", "0 0 " & Fmt(width * POINTS_PER_INCH) & " " & Fmt(height * POINTS_PER_INCH))
            For Each b As Tuple(Of Double, Double, Double, Double, String) In boxes
                Dim x As Double = b.Item1 * POINTS_PER_INCH
                Dim y As Double = (height - b.Item2 - b.Item4) * POINTS_PER_INCH
                w.WriteStartElement("rect")
                w.WriteAttributeString("x", Fmt(x))
                w.WriteAttributeString("y", Fmt(y))
                w.WriteAttributeString("width", Fmt(b.Item3 * POINTS_PER_INCH))
                w.WriteAttributeString("height", Fmt(b.Item4 * POINTS_PER_INCH))
                w.WriteAttributeString("fill", "none")
                w.WriteAttributeString("stroke", "black")
                w.WriteEndElement()
                If Not String.IsNullOrEmpty(b.Item5) Then
                    w.WriteStartElement("text")
                    w.WriteAttributeString("x", Fmt(x + b.Item3 * POINTS_PER_INCH / 2))
                    w.WriteAttributeString("y", Fmt(y + b.Item4 * POINTS_PER_INCH / 2))
                    w.WriteAttributeString("text-anchor", "middle")
                    w.WriteAttributeString("font-size", "8")
                    w.WriteString(b.Item5)
                    w.WriteEndElement()
                End If
            Next
            w.WriteEndElement()
        End Using
    End Sub

    Private Shared Sub WriteBitmap(ByVal fileName As String, ByVal width As Double, ByVal height As Double, ByVal boxes As List(Of Tuple(Of Double, Double, Double, Double, String)))
        Const DPI As Integer = 96
        Using bmp As New Bitmap(CInt(width * DPI), CInt(height * DPI))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(System.Drawing.Color.White)
                Using fnt As New System.Drawing.Font(FontFamily.GenericSansSerif, 8)
                    For Each b As Tuple(Of Double, Double, Double, Double, String) In boxes
                        Dim r As New RectangleF(CSng(b.Item1 * DPI), CSng((height - b.Item2 - b.Item4) * DPI), CSng(b.Item3 * DPI), CSng(b.Item4 * DPI))
                        g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
                        If Not String.IsNullOrEmpty(b.Item5) Then
                            g.DrawString(b.Item5, fnt, Brushes.Black, r, New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                        End If
                    Next
                End Using
            End Using
            ' A .tif, .emf, .wmf or any other name that is not .jpg, .jpeg, .gif or .bmp gets PNG
            ' bytes here, while Visio writes the format the extension names.
            Dim fmt As Imaging.ImageFormat = Imaging.ImageFormat.Png
            Select Case Path.GetExtension(fileName).ToLowerInvariant()
                Case ".jpg", ".jpeg" : fmt = Imaging.ImageFormat.Jpeg
                Case ".gif" : fmt = Imaging.ImageFormat.Gif
                Case ".bmp" : fmt = Imaging.ImageFormat.Bmp
            End Select
            ' Through a managed stream, so a Windows path is mapped as the rest of the file calls are.
            Using stm As FileStream = File.Create(fileName)
                bmp.Save(stm, fmt)
            End Using
        End Using
    End Sub

    Private Shared Function Fmt(ByVal value As Double) As String
        Return value.ToString("0.##", Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
