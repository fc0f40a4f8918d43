' Stand-in for Aspose.Cells.WorksheetCollection and Worksheet (Aspose is paid and not served):
' each worksheet is an NPOI sheet of the workbook; the collection follows the workbook's sheet order.
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Public Class WorksheetCollection
    Implements IEnumerable

    Private ReadOnly _workbook As Workbook
    Private _sheets As New List(Of Worksheet)

    Friend Sub New(workbook As Workbook)
        _workbook = workbook
        Refresh()
    End Sub

    ' Keeps one Worksheet object per NPOI sheet, in the workbook's order.
    Friend Sub Refresh()
        Dim sheets As New List(Of Worksheet)
        For index As Integer = 0 To _workbook.Book.NumberOfSheets - 1
            Dim sheet As ISheet = _workbook.Book.GetSheetAt(index)
            Dim existing As Worksheet = _sheets.FirstOrDefault(Function(w) w.Sheet Is sheet)
            sheets.Add(If(existing, New Worksheet(_workbook, sheet)))
        Next
        _sheets = sheets
    End Sub

    Default Public ReadOnly Property Item(index As Integer) As Worksheet
        Get
            Return _sheets(index)
        End Get
    End Property

    ''' <summary>The sheet of that name (case-insensitive, as Excel names are), or Nothing.</summary>
    Default Public ReadOnly Property Item(sheetName As String) As Worksheet
        Get
            Return _sheets.FirstOrDefault(Function(w) String.Equals(w.Name, sheetName, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return _sheets.Count
        End Get
    End Property

    Public Function Add(sheetName As String) As Worksheet
        _workbook.Book.CreateSheet(sheetName)
        Refresh()
        Return _sheets(_sheets.Count - 1)
    End Function

    ''' <summary>Adds a copy of the sheet at that index (values, formulas, styles, links, columns) at the end and returns the copy's index.</summary>
    Public Function AddCopy(sheetIndex As Integer) As Integer
        Dim book As IWorkbook = _workbook.Book
        Dim source As ISheet = book.GetSheetAt(sheetIndex)
        Dim copyName As String = source.SheetName
        Dim number As Integer = 2
        Do While book.GetSheet(copyName) IsNot Nothing
            Dim suffix As String = " (" & number & ")"
            copyName = source.SheetName.Substring(0, Math.Min(source.SheetName.Length, 31 - suffix.Length)) & suffix
            number += 1
        Loop
        Dim copy As ISheet = book.CreateSheet(copyName)
        For Each row As IRow In Worksheet.RowsOf(source)
            Dim newRow As IRow = copy.CreateRow(row.RowNum)
            For Each cell As ICell In row.Cells
                Dim newCell As ICell = newRow.CreateCell(cell.ColumnIndex)
                newCell.CellStyle = cell.CellStyle
                Select Case cell.CellType
                    Case CellType.String : newCell.SetCellValue(cell.StringCellValue)
                    Case CellType.Numeric : newCell.SetCellValue(cell.NumericCellValue)
                    Case CellType.Boolean : newCell.SetCellValue(cell.BooleanCellValue)
                    Case CellType.Formula : newCell.SetCellFormula(cell.CellFormula)
                End Select
                If cell.Hyperlink IsNot Nothing Then
                    Dim link As IHyperlink = book.GetCreationHelper().CreateHyperlink(cell.Hyperlink.Type)
                    link.Address = cell.Hyperlink.Address
                    newCell.Hyperlink = link
                End If
            Next
        Next
        For column As Integer = 0 To Worksheet.MaxColumnOf(source)
            copy.SetColumnWidth(column, source.GetColumnWidth(column))
            If source.IsColumnHidden(column) Then copy.SetColumnHidden(column, True)
        Next
        Refresh()
        Return _sheets.Count - 1
    End Function

    Public Sub RemoveAt(sheetName As String)
        Dim sheet As Worksheet = Item(sheetName)
        If sheet IsNot Nothing Then RemoveAt(sheet.Index)
    End Sub

    Public Sub RemoveAt(index As Integer)
        Dim book As IWorkbook = _workbook.Book
        book.RemoveSheetAt(index)
        If book.NumberOfSheets > 0 Then
            If book.ActiveSheetIndex >= book.NumberOfSheets OrElse book.IsSheetHidden(book.ActiveSheetIndex) Then Worksheet.ActivateFirstVisible(book)
        End If
        Refresh()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _sheets.ToList().GetEnumerator()
    End Function

End Class

Public Class Worksheet

    Friend ReadOnly Workbook As Workbook
    Friend ReadOnly Sheet As ISheet
    Private ReadOnly _cells As Cells
    Private ReadOnly _hyperlinks As HyperlinkCollection
    Private ReadOnly _autoFilter As AutoFilter

    Friend Sub New(workbook As Workbook, sheet As ISheet)
        Me.Workbook = workbook
        Me.Sheet = sheet
        _cells = New Cells(Me)
        _hyperlinks = New HyperlinkCollection(Me)
        _autoFilter = New AutoFilter(Me)
    End Sub

    Public Property Name As String
        Get
            Return Sheet.SheetName
        End Get
        Set(value As String)
            Workbook.Book.SetSheetName(Index, value)
        End Set
    End Property

    Public ReadOnly Property Index As Integer
        Get
            Return Workbook.Book.GetSheetIndex(Sheet)
        End Get
    End Property

    Public ReadOnly Property Cells As Cells
        Get
            Return _cells
        End Get
    End Property

    Public ReadOnly Property Hyperlinks As HyperlinkCollection
        Get
            Return _hyperlinks
        End Get
    End Property

    Public ReadOnly Property AutoFilter As AutoFilter
        Get
            Return _autoFilter
        End Get
    End Property

    Public Property IsVisible As Boolean
        Get
            Return Not Workbook.Book.IsSheetHidden(Index)
        End Get
        Set(value As Boolean)
            SetVisible(value, False)
        End Set
    End Property

    ''' <summary>Shows or hides the sheet; a hidden sheet stops being the active one.</summary>
    Public Sub SetVisible(isVisible As Boolean, ignoreError As Boolean)
        Dim book As IWorkbook = Workbook.Book
        Dim sheetIndex As Integer = Index
        If Not isVisible Then
            Sheet.IsSelected = False
            book.SetSheetHidden(sheetIndex, SheetState.Hidden)
            If book.ActiveSheetIndex = sheetIndex Then ActivateFirstVisible(book)
        Else
            book.SetSheetHidden(sheetIndex, SheetState.Visible)
        End If
    End Sub

    Friend Shared Sub ActivateFirstVisible(book As IWorkbook)
        For index As Integer = 0 To book.NumberOfSheets - 1
            If Not book.IsSheetHidden(index) Then
                book.SetActiveSheet(index)
                book.FirstVisibleTab = index
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Moves the sheet to that position in the workbook.</summary>
    Public Sub MoveTo(index As Integer)
        Workbook.Book.SetSheetOrder(Name, index)
        Workbook.Worksheets.Refresh()
    End Sub

    Public Sub AutoFitColumns()
        AutoFitColumns(0, 0, MaxRowOf(Sheet), MaxColumnOf(Sheet))
    End Sub

    ''' <summary>Sets each column's width to its longest text in the rows given (no font measuring).</summary>
    Public Sub AutoFitColumns(firstRow As Integer, firstColumn As Integer, lastRow As Integer, lastColumn As Integer)
        For column As Integer = firstColumn To lastColumn
            Dim longest As Integer = 0
            For rowIndex As Integer = firstRow To Math.Min(lastRow, MaxRowOf(Sheet))
                Dim row As IRow = Sheet.GetRow(rowIndex)
                If row IsNot Nothing AndAlso row.GetCell(column) IsNot Nothing Then
                    longest = Math.Max(longest, New Cell(Me, rowIndex, column).StringValue.Length)
                End If
            Next
            If longest > 0 Then Sheet.SetColumnWidth(column, Math.Min(255, longest + 2) * 256)
        Next
    End Sub

    Friend Shared Iterator Function RowsOf(sheet As ISheet) As IEnumerable(Of IRow)
        For rowIndex As Integer = 0 To MaxRowOf(sheet)
            Dim row As IRow = sheet.GetRow(rowIndex)
            If row IsNot Nothing Then Yield row
        Next
    End Function

    Friend Shared Function MaxRowOf(sheet As ISheet) As Integer
        If sheet.PhysicalNumberOfRows = 0 Then Return -1
        Return sheet.LastRowNum
    End Function

    Friend Shared Function MaxColumnOf(sheet As ISheet) As Integer
        Dim result As Integer = -1
        For Each row As IRow In RowsOf(sheet)
            result = Math.Max(result, row.LastCellNum - 1)
        Next
        Return result
    End Function

End Class

''' <summary>The hyperlinks of a sheet.</summary>
Public Class HyperlinkCollection

    Private ReadOnly _worksheet As Worksheet
    Private _count As Integer

    Friend Sub New(worksheet As Worksheet)
        _worksheet = worksheet
    End Sub

    ''' <summary>Links the cell named (e.g. "C2") to the address: a web or mail address, or else a file.</summary>
    Public Function Add(cellName As String, totalRows As Integer, totalColumns As Integer, address As String) As Integer
        Dim reference As New CellReference(cellName)
        Dim type As HyperlinkType = HyperlinkType.File
        If address.Contains("://") Then
            type = HyperlinkType.Url
        ElseIf address.StartsWith("mailto:", StringComparison.OrdinalIgnoreCase) Then
            type = HyperlinkType.Email
        Else
            address = address.Replace("\", "/").Replace(" ", "%20")
        End If
        Dim link As IHyperlink = _worksheet.Workbook.Book.GetCreationHelper().CreateHyperlink(type)
        link.Address = address
        ' totalRows and totalColumns are ignored in this stub, so only the named cell gets the
        ' link, unlike Aspose.Cells, which links the whole area of that many rows and columns
        ' starting at the named cell.
        _worksheet.Cells(reference.Row, reference.Col).NpoiCell(True).Hyperlink = link
        _count += 1
        Return _count - 1
    End Function

End Class

''' <summary>The sheet's auto filter: a header row range and its sorter.</summary>
Public Class AutoFilter

    Private ReadOnly _worksheet As Worksheet
    Private ReadOnly _sorter As DataSorter
    Friend Area As CellArea

    Friend Sub New(worksheet As Worksheet)
        _worksheet = worksheet
        _sorter = New DataSorter(Me)
    End Sub

    Friend ReadOnly Property Worksheet As Worksheet
        Get
            Return _worksheet
        End Get
    End Property

    Public Sub SetRange(row As Integer, startColumn As Integer, endColumn As Integer)
        Area = New CellArea With {.StartRow = row, .StartColumn = startColumn, .EndRow = row, .EndColumn = endColumn}
        _worksheet.Sheet.SetAutoFilter(New CellRangeAddress(row, row, startColumn, endColumn))
    End Sub

    Public ReadOnly Property Sorter As DataSorter
        Get
            Return _sorter
        End Get
    End Property

End Class
