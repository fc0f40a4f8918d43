' Stand-in part of Aspose.Diagram (Aspose is paid and not served): exports a page as a plain SVG
' picture, not a rendering: a box (a line for a connector) and the text of each shape at its
' position, from its PinX, PinY, Width, Height, LocPinX and LocPinY (BeginX/Y and EndX/Y for 1-D
' shapes). Its layout is the one the product's SVG post-processing works on: the root holds
' g#SContent (the foreground page group) > g[transform] > g (background) + g (the page's shapes);
' each shape is a g with v:mID and a title, inside an a[xlink:href] when it has hyperlinks.
Imports System.Globalization
Imports System.Xml.Linq
Imports V = Microsoft.Office.Interop.Visio

''' <summary>
''' Write builds the SVG tree from the page's top-level Visio shapes, and ShapeElement recurses into
''' group members. Each member is placed in its parent's frame, with y flipped against the parent's
''' height in inches. Inches falls back to the given default when a cell is absent, and Number
''' rounds every coordinate to two places in invariant culture.
''' </summary>
Friend Module PlainSvg

    Private ReadOnly Svg As XNamespace = "http://www.w3.org/2000/svg"
    Private ReadOnly XLink As XNamespace = "http://www.w3.org/1999/xlink"
    Private ReadOnly Visio As XNamespace = "http://schemas.microsoft.com/visio/2003/SVGExtensions/"
    Private Const PointsPerInch As Double = 72

    Public Sub Write(diagram As Diagram, page As Page, fileName As String)
        Dim sheet As V.Shape = page.Source.PageSheet
        Dim width As Double = Inches(sheet, "PageWidth", 8.5)
        Dim height As Double = Inches(sheet, "PageHeight", 11)
        Dim shapes As New XElement(Svg + "g")
        For Each shape As V.Shape In page.Source.Shapes
            shapes.Add(ShapeElement(shape, height))
        Next
        Dim root As New XElement(Svg + "svg",
            New XAttribute(XNamespace.Xmlns + "xlink", XLink.NamespaceName),
            New XAttribute(XNamespace.Xmlns + "v", Visio.NamespaceName),
            New XAttribute("width", Number(width * PointsPerInch) & "pt"),
            New XAttribute("height", Number(height * PointsPerInch) & "pt"),
            New XElement(Svg + "title", page.Name),
            New XElement(Svg + "g", New XAttribute("id", "SContent"), New XAttribute(Visio + "groupContext", "foregroundPage"),
                New XElement(Svg + "g", New XAttribute("transform", "scale(1)"),
                    New XElement(Svg + "g", New XAttribute(Visio + "groupContext", "backgroundPage")),
                    shapes)))
        Call New XDocument(New XDeclaration("1.0", "utf-8", Nothing), root).Save(fileName)
    End Sub

    ' One shape in its container's coordinates (points, y down); containerHeight in inches.
    Private Function ShapeElement(shape As V.Shape, containerHeight As Double) As XElement
        Dim group As New XElement(Svg + "g", New XAttribute("id", "shape" & shape.ID), New XAttribute(Visio + "mID", shape.ID), New XAttribute(Visio + "groupContext", "shape"))
        group.Add(New XElement(Svg + "title", If(String.IsNullOrEmpty(shape.Text), shape.Name, shape.Text)))
        Dim text As String = If(shape.Text, "")
        If shape.OneD <> 0 Then
            Dim x1 As Double = Inches(shape, "BeginX", 0) * PointsPerInch
            Dim y1 As Double = (containerHeight - Inches(shape, "BeginY", 0)) * PointsPerInch
            Dim x2 As Double = Inches(shape, "EndX", 0) * PointsPerInch
            Dim y2 As Double = (containerHeight - Inches(shape, "EndY", 0)) * PointsPerInch
            group.Add(New XElement(Svg + "line", New XAttribute("x1", Number(x1)), New XAttribute("y1", Number(y1)), New XAttribute("x2", Number(x2)), New XAttribute("y2", Number(y2)), New XAttribute("stroke", "black")))
            If text.Length > 0 Then group.Add(TextElement(text, (x1 + x2) / 2, (y1 + y2) / 2))
        Else
            Dim width As Double = Inches(shape, "Width", 0)
            Dim height As Double = Inches(shape, "Height", 0)
            Dim left As Double = Inches(shape, "PinX", 0) - Inches(shape, "LocPinX", width / 2)
            Dim bottom As Double = Inches(shape, "PinY", 0) - Inches(shape, "LocPinY", height / 2)
            group.Add(New XAttribute("transform", String.Format(CultureInfo.InvariantCulture, "translate({0},{1})", Number(left * PointsPerInch), Number((containerHeight - bottom - height) * PointsPerInch))))
            group.Add(New XElement(Svg + "rect", New XAttribute("x", 0), New XAttribute("y", 0), New XAttribute("width", Number(width * PointsPerInch)), New XAttribute("height", Number(height * PointsPerInch)), New XAttribute("fill", "none"), New XAttribute("stroke", "black")))
            If text.Length > 0 Then group.Add(TextElement(text, width * PointsPerInch / 2, height * PointsPerInch / 2))
            For Each child As V.Shape In shape.Shapes
                group.Add(ShapeElement(child, height))
            Next
        End If
        If shape.Hyperlinks.Count = 0 Then Return group
        Dim link As V.Hyperlink = shape.Hyperlinks(0)
        Dim anchor As New XElement(Svg + "a", New XAttribute(XLink + "href", If(link.Address, "")), group)
        If Not String.IsNullOrEmpty(link.Description) Then anchor.Add(New XAttribute(XLink + "title", link.Description))
        Return anchor
    End Function

    Private Function TextElement(text As String, x As Double, y As Double) As XElement
        Dim lines As String() = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
        ' Every label is 10-point Arial, centred, with 12-point steps between lines, whatever the
        ' shape's own character formatting. Aspose's SVG export instead draws text with the
        ' shape's fonts and sizes.
        Dim element As New XElement(Svg + "text", New XAttribute("x", Number(x)), New XAttribute("y", Number(y - (lines.Length - 1) * 6)), New XAttribute("text-anchor", "middle"), New XAttribute("font-size", "10"), New XAttribute("font-family", "Arial"))
        For index As Integer = 0 To lines.Length - 1
            element.Add(New XElement(Svg + "tspan", New XAttribute("x", Number(x)), New XAttribute("dy", If(index = 0, "0", "12")), lines(index)))
        Next
        Return element
    End Function

    Private Function Inches(shape As V.Shape, cellName As String, fallback As Double) As Double
        If shape.CellExistsU(cellName, 0) = 0 Then Return fallback
        Return shape.CellsU(cellName).Result(V.VisUnitCodes.visInches)
    End Function

    Private Function Number(value As Double) As String
        Return Math.Round(value, 2).ToString(CultureInfo.InvariantCulture)
    End Function

End Module
