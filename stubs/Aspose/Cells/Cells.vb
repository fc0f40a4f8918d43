' Stand-in for Aspose.Cells.Cells, RowCollection, Row, ColumnCollection, Column and Range (Aspose
' is paid and not served): the cells of one NPOI sheet, by row and column index from 0 or by name.
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Public Class Cells

    Private ReadOnly _worksheet As Worksheet
    Private ReadOnly _rows As RowCollection
    Private ReadOnly _columns As ColumnCollection

    Friend Sub New(worksheet As Worksheet)
        _worksheet = worksheet
        _rows = New RowCollection(worksheet)
        _columns = New ColumnCollection(worksheet)
    End Sub

    Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
        Get
            Return New Cell(_worksheet, row, column)
        End Get
    End Property

    ''' <summary>The cell by its name, e.g. "A1".</summary>
    Default Public ReadOnly Property Item(cellName As String) As Cell
        Get
            Dim reference As New CellReference(cellName)
            Return New Cell(_worksheet, reference.Row, reference.Col)
        End Get
    End Property

    Public ReadOnly Property Rows As RowCollection
        Get
            Return _rows
        End Get
    End Property

    Public ReadOnly Property Columns As ColumnCollection
        Get
            Return _columns
        End Get
    End Property

    ''' <summary>The last row index that has a cell, or -1.</summary>
    Public ReadOnly Property MaxRow As Integer
        Get
            Dim result As Integer = -1
            For Each row As IRow In Worksheet.RowsOf(_worksheet.Sheet)
                If row.LastCellNum > 0 Then result = row.RowNum
            Next
            Return result
        End Get
    End Property

    ''' <summary>The last column index that has a cell, or -1.</summary>
    Public ReadOnly Property MaxColumn As Integer
        Get
            Return Worksheet.MaxColumnOf(_worksheet.Sheet)
        End Get
    End Property

    ''' <summary>The last row index that has a value, or -1.</summary>
    Public ReadOnly Property MaxDataRow As Integer
        Get
            Dim result As Integer = -1
            For Each row As IRow In Worksheet.RowsOf(_worksheet.Sheet)
                If row.Cells.Any(Function(c) c.CellType <> CellType.Blank) Then result = row.RowNum
            Next
            Return result
        End Get
    End Property

    ''' <summary>The last cell of the row, or Nothing when the row has none.</summary>
    Public Function EndCellInRow(row As Integer) As Cell
        Dim npoiRow As IRow = _worksheet.Sheet.GetRow(row)
        If npoiRow Is Nothing OrElse npoiRow.LastCellNum <= 0 Then Return Nothing
        Return New Cell(_worksheet, row, npoiRow.LastCellNum - 1)
    End Function

    Public Function CreateRange(firstRow As Integer, firstColumn As Integer, totalRows As Integer, totalColumns As Integer) As Range
        Return New Range(_worksheet, firstRow, firstColumn, totalRows, totalColumns)
    End Function

    ''' <summary>Inserts an empty row at that index; the rows from there move down one.</summary>
    Public Sub InsertRow(rowIndex As Integer)
        Dim sheet As ISheet = _worksheet.Sheet
        Dim lastRow As Integer = Worksheet.MaxRowOf(sheet)
        If rowIndex <= lastRow Then sheet.ShiftRows(rowIndex, lastRow, 1)
        If sheet.GetRow(rowIndex) Is Nothing Then sheet.CreateRow(rowIndex)
    End Sub

    ''' <summary>Deletes the row at that index; the rows below move up one.</summary>
    Public Sub DeleteRow(rowIndex As Integer)
        Dim sheet As ISheet = _worksheet.Sheet
        Dim lastRow As Integer = Worksheet.MaxRowOf(sheet)
        Dim row As IRow = sheet.GetRow(rowIndex)
        If row IsNot Nothing Then sheet.RemoveRow(row)
        If rowIndex < lastRow Then sheet.ShiftRows(rowIndex + 1, lastRow, -1)
    End Sub

    ''' <summary>Deletes the column at that index; the columns to its right move left one.</summary>
    Public Sub DeleteColumn(columnIndex As Integer)
        Dim sheet As ISheet = _worksheet.Sheet
        Dim lastColumn As Integer = Worksheet.MaxColumnOf(sheet)
        For Each row As IRow In Worksheet.RowsOf(sheet).ToList()
            Dim removed As ICell = row.GetCell(columnIndex)
            If removed IsNot Nothing Then row.RemoveCell(removed)
            For column As Integer = columnIndex + 1 To row.LastCellNum - 1
                Dim source As ICell = row.GetCell(column)
                If source Is Nothing Then Continue For
                Dim target As ICell = row.CreateCell(column - 1)
                target.CellStyle = source.CellStyle
                Select Case source.CellType
                    Case CellType.String : target.SetCellValue(source.StringCellValue)
                    Case CellType.Numeric : target.SetCellValue(source.NumericCellValue)
                    Case CellType.Boolean : target.SetCellValue(source.BooleanCellValue)
                    ' The formula text is copied unchanged, unlike Aspose's DeleteColumn, which
                    ' updates references by default. References inside moved formulas, and in
                    ' formulas elsewhere that point at the shifted columns, are not adjusted.
                    Case CellType.Formula : target.SetCellFormula(source.CellFormula)
                End Select
                If source.Hyperlink IsNot Nothing Then
                    Dim link As IHyperlink = _worksheet.Workbook.Book.GetCreationHelper().CreateHyperlink(source.Hyperlink.Type)
                    link.Address = source.Hyperlink.Address
                    target.Hyperlink = link
                End If
                row.RemoveCell(source)
            Next
        Next
        For column As Integer = columnIndex To lastColumn - 1
            sheet.SetColumnWidth(column, sheet.GetColumnWidth(column + 1))
            sheet.SetColumnHidden(column, sheet.IsColumnHidden(column + 1))
        Next
    End Sub

    ''' <summary>Empties the cells of the area and keeps their formatting.</summary>
    Public Sub ClearContents(startRow As Integer, startColumn As Integer, endRow As Integer, endColumn As Integer)
        For rowIndex As Integer = startRow To endRow
            Dim row As IRow = _worksheet.Sheet.GetRow(rowIndex)
            If row Is Nothing Then Continue For
            For column As Integer = startColumn To endColumn
                Dim cell As ICell = row.GetCell(column)
                If cell IsNot Nothing Then cell.SetCellType(CellType.Blank)
            Next
        Next
    End Sub

    ''' <summary>The next cell after previousCell (row by row) whose whole text is the string, or Nothing.</summary>
    Public Function FindString(inputString As String, previousCell As Cell) As Cell
        Dim options As New FindOptions With {.LookInType = LookInType.Values, .LookAtType = LookAtType.EntireContent}
        Return Find(inputString, previousCell, options)
    End Function

    ''' <summary>The next cell after previousCell (row by row, inside the options' range if set) whose text matches, or Nothing. Case is ignored.</summary>
    Public Function Find(what As Object, previousCell As Cell, findOptions As FindOptions) As Cell
        Dim text As String = If(what Is Nothing, "", Convert.ToString(what, Globalization.CultureInfo.InvariantCulture))
        Dim area As CellArea? = findOptions.Range
        For Each row As IRow In Worksheet.RowsOf(_worksheet.Sheet)
            If area.HasValue AndAlso (row.RowNum < area.Value.StartRow OrElse row.RowNum > area.Value.EndRow) Then Continue For
            If previousCell IsNot Nothing AndAlso row.RowNum < previousCell.Row Then Continue For
            For Each npoiCell As ICell In row.Cells.OrderBy(Function(c) c.ColumnIndex).ToList()
                If area.HasValue AndAlso (npoiCell.ColumnIndex < area.Value.StartColumn OrElse npoiCell.ColumnIndex > area.Value.EndColumn) Then Continue For
                If previousCell IsNot Nothing AndAlso row.RowNum = previousCell.Row AndAlso npoiCell.ColumnIndex <= previousCell.Column Then Continue For
                Dim candidate As New Cell(_worksheet, row.RowNum, npoiCell.ColumnIndex)
                ' Each cell is matched on its shown text from StringValue, whatever
                ' findOptions.LookInType says. In Aspose, LookInType.Formulas would search the
                ' formula text instead.
                If Matches(candidate.StringValue, text, findOptions.LookAtType) Then Return candidate
            Next
        Next
        Return Nothing
    End Function

    Private Shared Function Matches(value As String, text As String, lookAt As LookAtType) As Boolean
        Select Case lookAt
            Case LookAtType.EntireContent
                Return String.Equals(value, text, StringComparison.OrdinalIgnoreCase)
            Case LookAtType.StartWith
                Return value.StartsWith(text, StringComparison.OrdinalIgnoreCase)
            Case LookAtType.EndWith
                Return value.EndsWith(text, StringComparison.OrdinalIgnoreCase)
            Case Else
                Return value.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0
        End Select
    End Function

End Class

''' <summary>The rows of a sheet; enumerating gives the rows that exist, in order.</summary>
Public Class RowCollection
    Implements IEnumerable

    Private ReadOnly _worksheet As Worksheet

    Friend Sub New(worksheet As Worksheet)
        _worksheet = worksheet
    End Sub

    Default Public ReadOnly Property Item(rowIndex As Integer) As Row
        Get
            Return New Row(_worksheet, rowIndex)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Worksheet.RowsOf(_worksheet.Sheet).Select(Function(r) New Row(_worksheet, r.RowNum)).ToList().GetEnumerator()
    End Function

End Class

''' <summary>One row; enumerating gives the cells that exist, in column order.</summary>
Public Class Row
    Implements IEnumerable

    Private ReadOnly _worksheet As Worksheet
    Private ReadOnly _index As Integer

    Friend Sub New(worksheet As Worksheet, index As Integer)
        _worksheet = worksheet
        _index = index
    End Sub

    Public ReadOnly Property Index As Integer
        Get
            Return _index
        End Get
    End Property

    Default Public ReadOnly Property Item(column As Integer) As Cell
        Get
            Return New Cell(_worksheet, _index, column)
        End Get
    End Property

    ''' <summary>The first cell of the row, or Nothing.</summary>
    Public ReadOnly Property FirstCell As Cell
        Get
            Dim row As IRow = _worksheet.Sheet.GetRow(_index)
            If row Is Nothing OrElse row.FirstCellNum < 0 Then Return Nothing
            Return New Cell(_worksheet, _index, row.FirstCellNum)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim row As IRow = _worksheet.Sheet.GetRow(_index)
        If row Is Nothing Then Return New List(Of Cell)().GetEnumerator()
        Return row.Cells.OrderBy(Function(c) c.ColumnIndex).Select(Function(c) New Cell(_worksheet, _index, c.ColumnIndex)).ToList().GetEnumerator()
    End Function

End Class

Public Class ColumnCollection

    Private ReadOnly _worksheet As Worksheet

    Friend Sub New(worksheet As Worksheet)
        _worksheet = worksheet
    End Sub

    Default Public ReadOnly Property Item(column As Integer) As Column
        Get
            Return New Column(_worksheet, column)
        End Get
    End Property

End Class

Public Class Column

    Private ReadOnly _worksheet As Worksheet
    Private ReadOnly _index As Integer

    Friend Sub New(worksheet As Worksheet, index As Integer)
        _worksheet = worksheet
        _index = index
    End Sub

    Public Property IsHidden As Boolean
        Get
            Return _worksheet.Sheet.IsColumnHidden(_index)
        End Get
        Set(value As Boolean)
            _worksheet.Sheet.SetColumnHidden(_index, value)
        End Set
    End Property

    ''' <summary>Gives the column, and each cell already in it, the style's number format.</summary>
    Public Sub ApplyStyle(style As Style, flag As StyleFlag)
        ' The flag argument is never read, so which parts of the style reach the column does not
        ' depend on it. Aspose applies only the style parts whose flags are set.
        Dim npoiStyle As ICellStyle = style.ToCellStyle(_worksheet.Workbook, Nothing)
        _worksheet.Sheet.SetDefaultColumnStyle(_index, npoiStyle)
        For Each row As IRow In Worksheet.RowsOf(_worksheet.Sheet)
            Dim cell As ICell = row.GetCell(_index)
            If cell IsNot Nothing Then cell.CellStyle = style.ToCellStyle(_worksheet.Workbook, cell.CellStyle)
        Next
    End Sub

End Class

''' <summary>A block of cells; giving it a Name makes a workbook name that refers to it.</summary>
Public Class Range

    Private ReadOnly _worksheet As Worksheet
    Private ReadOnly _area As CellRangeAddress
    Private _name As String

    Friend Sub New(worksheet As Worksheet, firstRow As Integer, firstColumn As Integer, totalRows As Integer, totalColumns As Integer)
        _worksheet = worksheet
        _area = New CellRangeAddress(firstRow, firstRow + totalRows - 1, firstColumn, firstColumn + totalColumns - 1)
    End Sub

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim book As IWorkbook = _worksheet.Workbook.Book
            Dim existing As IName = book.GetName(value)
            If existing IsNot Nothing Then book.RemoveName(value)
            Dim name As IName = book.CreateName()
            name.NameName = value
            name.RefersToFormula = "'" & _worksheet.Name.Replace("'", "''") & "'!" & New CellReference(_area.FirstRow, _area.FirstColumn, True, True).FormatAsString() & ":" & New CellReference(_area.LastRow, _area.LastColumn, True, True).FormatAsString()
            _name = value
        End Set
    End Property

End Class
