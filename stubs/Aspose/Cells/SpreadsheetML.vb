' Stand-in part of Aspose.Cells (Aspose is paid and not served): reads and writes the XML
' Spreadsheet 2003 format ("SpreadsheetML", namespace urn:schemas-microsoft-com:office:spreadsheet):
' worksheets, rows and cells with ss:Index, typed data, hyperlinks, hidden sheets and named ranges.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

Friend Module SpreadsheetML

    Private Const SS As String = "urn:schemas-microsoft-com:office:spreadsheet"
    Private Const O As String = "urn:schemas-microsoft-com:office:office"
    Private Const X As String = "urn:schemas-microsoft-com:office:excel"
    Private Const HTML As String = "http://www.w3.org/TR/REC-html40"

    Public Function Read(stream As Stream) As IWorkbook
        Dim document As New XmlDocument()
        document.Load(stream)
        Dim names As New XmlNamespaceManager(document.NameTable)
        names.AddNamespace("ss", SS)
        names.AddNamespace("x", X)
        Dim book As New XSSFWorkbook()
        ' Cells only ever get the date format, built-in format 22. ss:StyleID and the Styles
        ' section are not read, whereas Aspose loads the file's fonts, fills and number formats.
        Dim dateStyle As ICellStyle = Nothing
        For Each worksheetNode As XmlElement In document.SelectNodes("/ss:Workbook/ss:Worksheet", names)
            Dim sheet As ISheet = book.CreateSheet(worksheetNode.GetAttribute("Name", SS))
            Dim rowIndex As Integer = -1
            For Each rowNode As XmlElement In worksheetNode.SelectNodes("ss:Table/ss:Row", names)
                rowIndex = If(rowNode.HasAttribute("Index", SS), Integer.Parse(rowNode.GetAttribute("Index", SS), CultureInfo.InvariantCulture) - 1, rowIndex + 1)
                Dim row As IRow = sheet.CreateRow(rowIndex)
                Dim columnIndex As Integer = -1
                For Each cellNode As XmlElement In rowNode.SelectNodes("ss:Cell", names)
                    columnIndex = If(cellNode.HasAttribute("Index", SS), Integer.Parse(cellNode.GetAttribute("Index", SS), CultureInfo.InvariantCulture) - 1, columnIndex + 1)
                    ' A cell's ss:Formula attribute is not read, so formulas come in as plain
                    ' values from the Data element. Aspose loads them as formulas.
                    Dim dataNode As XmlElement = CType(cellNode.SelectSingleNode("ss:Data", names), XmlElement)
                    If dataNode IsNot Nothing Then
                        Dim cell As ICell = row.CreateCell(columnIndex)
                        Dim text As String = dataNode.InnerText
                        Select Case dataNode.GetAttribute("Type", SS)
                            Case "Number"
                                cell.SetCellValue(Double.Parse(text, CultureInfo.InvariantCulture))
                            Case "Boolean"
                                cell.SetCellValue(text = "1" OrElse text.Equals("true", StringComparison.OrdinalIgnoreCase))
                            Case "DateTime"
                                cell.SetCellValue(DateTime.Parse(text, CultureInfo.InvariantCulture))
                                If dateStyle Is Nothing Then
                                    dateStyle = book.CreateCellStyle()
                                    dateStyle.DataFormat = 22
                                End If
                                cell.CellStyle = dateStyle
                            Case Else
                                cell.SetCellValue(text)
                        End Select
                        If cellNode.HasAttribute("HRef", SS) Then
                            Dim link As IHyperlink = book.GetCreationHelper().CreateHyperlink(If(cellNode.GetAttribute("HRef", SS).Contains("://"), HyperlinkType.Url, HyperlinkType.File))
                            link.Address = cellNode.GetAttribute("HRef", SS).Replace(" ", "%20")
                            cell.Hyperlink = link
                        End If
                    End If
                    ' MergeAcross only moves the column index past the spanned cells and no merged
                    ' region is made, whereas Aspose loads the span as merged cells.
                    If cellNode.HasAttribute("MergeAcross", SS) Then columnIndex += Integer.Parse(cellNode.GetAttribute("MergeAcross", SS), CultureInfo.InvariantCulture)
                Next
            Next
            If worksheetNode.SelectSingleNode("x:WorksheetOptions/x:Visible", names) IsNot Nothing Then
                book.SetSheetHidden(book.GetSheetIndex(sheet), SheetState.Hidden)
            End If
        Next
        If book.NumberOfSheets = 0 Then book.CreateSheet("Sheet1")
        If book.IsSheetHidden(book.ActiveSheetIndex) Then Worksheet.ActivateFirstVisible(book)
        For Each rangeNode As XmlElement In document.SelectNodes("/ss:Workbook/ss:Names/ss:NamedRange", names)
            Try
                Dim name As IName = book.CreateName()
                name.NameName = rangeNode.GetAttribute("Name", SS)
                name.RefersToFormula = Cell.ToA1(rangeNode.GetAttribute("RefersTo", SS).TrimStart("="c), 0, 0)
            Catch ex As Exception
            End Try
        Next
        Return book
    End Function

    Public Sub Write(workbook As Workbook, stream As Stream)
        Dim book As IWorkbook = workbook.Book
        Dim settings As New XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False), .CloseOutput = False}
        Using writer As XmlWriter = XmlWriter.Create(stream, settings)
            writer.WriteStartDocument()
            writer.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
            writer.WriteStartElement("", "Workbook", SS)
            writer.WriteAttributeString("xmlns", "o", Nothing, O)
            writer.WriteAttributeString("xmlns", "x", Nothing, X)
            writer.WriteAttributeString("xmlns", "ss", Nothing, SS)
            writer.WriteAttributeString("xmlns", "html", Nothing, HTML)
            If Enumerable.Range(0, book.NumberOfNames).Any(Function(i) Not book.GetNameAt(i).NameName.StartsWith("_xlnm.")) Then
                writer.WriteStartElement("", "Names", SS)
                For index As Integer = 0 To book.NumberOfNames - 1
                    Dim name As IName = book.GetNameAt(index)
                    If name.NameName.StartsWith("_xlnm.") Then Continue For
                    writer.WriteStartElement("", "NamedRange", SS)
                    writer.WriteAttributeString("ss", "Name", SS, name.NameName)
                    writer.WriteAttributeString("ss", "RefersTo", SS, "=" & ToR1C1(name.RefersToFormula))
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
            End If
            For sheetIndex As Integer = 0 To book.NumberOfSheets - 1
                Dim sheet As ISheet = book.GetSheetAt(sheetIndex)
                writer.WriteStartElement("", "Worksheet", SS)
                writer.WriteAttributeString("ss", "Name", SS, sheet.SheetName)
                writer.WriteStartElement("", "Table", SS)
                Dim lastRow As Integer = -1
                For Each row As IRow In Worksheet.RowsOf(sheet)
                    writer.WriteStartElement("", "Row", SS)
                    If row.RowNum <> lastRow + 1 Then writer.WriteAttributeString("ss", "Index", SS, (row.RowNum + 1).ToString(CultureInfo.InvariantCulture))
                    lastRow = row.RowNum
                    Dim lastColumn As Integer = -1
                    For Each npoiCell As ICell In row.Cells.OrderBy(Function(c) c.ColumnIndex)
                        writer.WriteStartElement("", "Cell", SS)
                        If npoiCell.ColumnIndex <> lastColumn + 1 Then writer.WriteAttributeString("ss", "Index", SS, (npoiCell.ColumnIndex + 1).ToString(CultureInfo.InvariantCulture))
                        lastColumn = npoiCell.ColumnIndex
                        If npoiCell.Hyperlink IsNot Nothing Then writer.WriteAttributeString("ss", "HRef", SS, Uri.UnescapeDataString(npoiCell.Hyperlink.Address))
                        ' Formula cells are written as their cached result alone, with no
                        ' ss:Formula, and no ss:StyleID is written. Formulas and any formatting
                        ' beyond the date/number split are therefore lost, where Aspose's
                        ' SpreadsheetML output keeps both.
                        WriteData(writer, npoiCell)
                        writer.WriteEndElement()
                    Next
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
                If book.IsSheetHidden(sheetIndex) Then
                    writer.WriteStartElement("WorksheetOptions", X)
                    writer.WriteElementString("Visible", X, "SheetHidden")
                    writer.WriteEndElement()
                End If
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            writer.WriteEndDocument()
        End Using
    End Sub

    Private Sub WriteData(writer As XmlWriter, npoiCell As ICell)
        Dim type As CellType = npoiCell.CellType
        If type = CellType.Formula Then type = npoiCell.CachedFormulaResultType
        Dim dataType As String
        Dim text As String
        Select Case type
            Case CellType.String
                dataType = "String" : text = npoiCell.StringCellValue
            Case CellType.Numeric
                If DateUtil.IsCellDateFormatted(npoiCell) Then
                    dataType = "DateTime" : text = npoiCell.DateCellValue.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture)
                Else
                    dataType = "Number" : text = npoiCell.NumericCellValue.ToString("R", CultureInfo.InvariantCulture)
                End If
            Case CellType.Boolean
                dataType = "Boolean" : text = If(npoiCell.BooleanCellValue, "1", "0")
            Case Else
                Return
        End Select
        writer.WriteStartElement("", "Data", SS)
        writer.WriteAttributeString("ss", "Type", SS, dataType)
        writer.WriteString(text)
        writer.WriteEndElement()
    End Sub

    Private ReadOnly A1Reference As New Regex("\$?([A-Z]{1,3})\$?(\d+)")

    ' A name's absolute A1 reference ('Sheet'!$A$1:$C$9) as R1C1 ('Sheet'!R1C1:R9C3).
    Private Function ToR1C1(formula As String) As String
        Dim bang As Integer = formula.LastIndexOf("!"c)
        Dim sheetPart As String = If(bang >= 0, formula.Substring(0, bang + 1), "")
        Dim rangePart As String = If(bang >= 0, formula.Substring(bang + 1), formula)
        Return sheetPart & A1Reference.Replace(rangePart, Function(m) "R" & m.Groups(2).Value & "C" & (CellReference.ConvertColStringToIndex(m.Groups(1).Value) + 1).ToString(CultureInfo.InvariantCulture))
    End Function

End Module
