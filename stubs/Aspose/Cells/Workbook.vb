' Stand-in for Aspose.Cells.Workbook (Aspose is paid and not served). The workbook is held as an
' NPOI workbook: .xlsx and .xls are read and written by NPOI, and the XML Spreadsheet 2003 format
' (SpreadsheetML) by SpreadsheetML.vb. A new workbook has one sheet, "Sheet1".
Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel

Public Class Workbook

    Friend Book As IWorkbook
    Private ReadOnly _worksheets As WorksheetCollection
    Private ReadOnly _styles As New StyleCollection
    Private _dataSorter As DataSorter

    Public Sub New()
        Book = New XSSFWorkbook()
        Book.CreateSheet("Sheet1")
        _worksheets = New WorksheetCollection(Me)
    End Sub

    Public Sub New(fileName As String)
        Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Book = Load(fs)
        End Using
        _worksheets = New WorksheetCollection(Me)
    End Sub

    Public Sub New(stream As Stream)
        Book = Load(stream)
        _worksheets = New WorksheetCollection(Me)
    End Sub

    ' Reads the whole stream first (from its start, wherever the writer left it), so no file stays
    ' open, then tells the formats apart by their first bytes: a zip package (xlsx), an OLE2 file
    ' (xls), or XML (SpreadsheetML).
    Private Shared Function Load(stream As Stream) As IWorkbook
        If stream.CanSeek Then stream.Position = 0
        Dim buffer As New MemoryStream()
        stream.CopyTo(buffer)
        Dim bytes As Byte() = buffer.ToArray()
        If bytes.Length >= 2 AndAlso bytes(0) = &H50 AndAlso bytes(1) = &H4B Then
            Return New XSSFWorkbook(New MemoryStream(bytes))
        ElseIf bytes.Length >= 4 AndAlso bytes(0) = &HD0 AndAlso bytes(1) = &HCF AndAlso bytes(2) = &H11 AndAlso bytes(3) = &HE0 Then
            Return New HSSFWorkbook(New MemoryStream(bytes))
        Else
            Return SpreadsheetML.Read(New MemoryStream(bytes))
        End If
    End Function

    Public ReadOnly Property Worksheets As WorksheetCollection
        Get
            Return _worksheets
        End Get
    End Property

    Public ReadOnly Property Styles As StyleCollection
        Get
            Return _styles
        End Get
    End Property

    Public ReadOnly Property DataSorter As DataSorter
        Get
            If _dataSorter Is Nothing Then _dataSorter = New DataSorter(Nothing)
            Return _dataSorter
        End Get
    End Property

    ''' <summary>Evaluates every formula cell; a formula NPOI cannot evaluate keeps its last value and Excel recalculates it on opening.</summary>
    Public Sub CalculateFormula()
        Dim evaluator As IFormulaEvaluator = Book.GetCreationHelper().CreateFormulaEvaluator()
        For sheetIndex As Integer = 0 To Book.NumberOfSheets - 1
            For Each row As IRow In Worksheet.RowsOf(Book.GetSheetAt(sheetIndex))
                For Each cell As ICell In row.Cells
                    If cell.CellType = CellType.Formula Then
                        Try
                            evaluator.EvaluateFormulaCell(cell)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>Saves in the format the file name's extension names (.xls, .xml, otherwise .xlsx).</summary>
    Public Sub Save(fileName As String)
        Select Case Path.GetExtension(fileName).ToLowerInvariant()
            Case ".xls"
                Save(fileName, SaveFormat.Excel97To2003)
            Case ".xml"
                Save(fileName, SaveFormat.SpreadsheetML)
            Case Else
                Save(fileName, SaveFormat.Xlsx)
        End Select
    End Sub

    Public Sub Save(fileName As String, format As SaveFormat)
        Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            Save(fs, format)
        End Using
    End Sub

    Public Sub Save(fileName As String, options As SaveOptions)
        Save(fileName, options.SaveFormat)
    End Sub

    Public Sub Save(stream As Stream, format As SaveFormat)
        Select Case format
            Case SaveFormat.SpreadsheetML
                SpreadsheetML.Write(Me, stream)
            Case SaveFormat.Excel97To2003
                WriteBook(If(TypeOf Book Is HSSFWorkbook, Book, CopyTo(New HSSFWorkbook())), stream)
            Case Else
                WriteBook(If(TypeOf Book Is XSSFWorkbook, Book, CopyTo(New XSSFWorkbook())), stream)
        End Select
    End Sub

    ' NPOI closes the stream it writes to; the caller's stream is kept open by writing to a buffer.
    Private Shared Sub WriteBook(target As IWorkbook, stream As Stream)
        Dim buffer As New MemoryStream()
        target.Write(buffer)
        Dim bytes As Byte() = buffer.ToArray()
        stream.Write(bytes, 0, bytes.Length)
        stream.Flush()
    End Sub

    ' Copies sheets, values, formulas, number formats, hidden columns and sheets, hyperlinks and
    ' names into a workbook of the other kind (xls from xlsx and back).
    Private Function CopyTo(target As IWorkbook) As IWorkbook
        Dim targetFormats As IDataFormat = target.CreateDataFormat()
        Dim styleMap As New Dictionary(Of Short, ICellStyle)
        For sheetIndex As Integer = 0 To Book.NumberOfSheets - 1
            Dim source As ISheet = Book.GetSheetAt(sheetIndex)
            Dim copy As ISheet = target.CreateSheet(source.SheetName)
            For Each row As IRow In Worksheet.RowsOf(source)
                Dim newRow As IRow = copy.CreateRow(row.RowNum)
                For Each cell As ICell In row.Cells
                    Dim newCell As ICell = newRow.CreateCell(cell.ColumnIndex)
                    Select Case cell.CellType
                        Case CellType.String
                            newCell.SetCellValue(cell.StringCellValue)
                        Case CellType.Numeric
                            newCell.SetCellValue(cell.NumericCellValue)
                        Case CellType.Boolean
                            newCell.SetCellValue(cell.BooleanCellValue)
                        Case CellType.Formula
                            Try
                                newCell.SetCellFormula(cell.CellFormula)
                            Catch ex As Exception
                                newCell.SetCellValue(Aspose.Cells.Cell.CachedText(cell))
                            End Try
                    End Select
                    If cell.CellStyle IsNot Nothing AndAlso cell.CellStyle.DataFormat <> 0 Then
                        Dim newStyle As ICellStyle = Nothing
                        If Not styleMap.TryGetValue(cell.CellStyle.DataFormat, newStyle) Then
                            newStyle = target.CreateCellStyle()
                            newStyle.DataFormat = targetFormats.GetFormat(cell.CellStyle.GetDataFormatString())
                            styleMap.Add(cell.CellStyle.DataFormat, newStyle)
                        End If
                        newCell.CellStyle = newStyle
                    End If
                    If cell.Hyperlink IsNot Nothing Then
                        Dim link As IHyperlink = target.GetCreationHelper().CreateHyperlink(cell.Hyperlink.Type)
                        link.Address = cell.Hyperlink.Address
                        newCell.Hyperlink = link
                    End If
                Next
            Next
            For column As Integer = 0 To Worksheet.MaxColumnOf(source)
                If source.IsColumnHidden(column) Then copy.SetColumnHidden(column, True)
                copy.SetColumnWidth(column, source.GetColumnWidth(column))
            Next
        Next
        For sheetIndex As Integer = 0 To Book.NumberOfSheets - 1
            If Book.IsSheetHidden(sheetIndex) Then target.SetSheetHidden(sheetIndex, SheetState.Hidden)
        Next
        target.SetActiveSheet(Book.ActiveSheetIndex)
        For nameIndex As Integer = 0 To Book.NumberOfNames - 1
            Dim name As IName = Book.GetNameAt(nameIndex)
            Try
                Dim newName As IName = target.CreateName()
                newName.NameName = name.NameName
                newName.RefersToFormula = name.RefersToFormula
            Catch ex As Exception
            End Try
        Next
        Return target
    End Function

End Class
