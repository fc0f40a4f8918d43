' Stand-in for the Aspose.Cells save options, search options, cell areas, sorter and their enums
' (Aspose is paid and not served).
Imports NPOI.SS.UserModel

Public Enum SaveFormat
    Excel97To2003 = 5
    Xlsx = 6
    SpreadsheetML = 15
End Enum

Public Class SaveOptions
    Protected _saveFormat As SaveFormat

    Public ReadOnly Property SaveFormat As SaveFormat
        Get
            Return _saveFormat
        End Get
    End Property
End Class

''' <summary>Saving as .xlsx. Cell names are part of the format, so ExportCellName changes nothing.</summary>
Public Class OoxmlSaveOptions
    Inherits SaveOptions

    Public Sub New()
        _saveFormat = SaveFormat.Xlsx
    End Sub

    Public Property ExportCellName As Boolean
End Class

Public Class XlsSaveOptions
    Inherits SaveOptions

    Public Sub New(saveFormat As SaveFormat)
        _saveFormat = saveFormat
    End Sub
End Class

Public Structure CellArea
    Public StartRow As Integer
    Public StartColumn As Integer
    Public EndRow As Integer
    Public EndColumn As Integer
End Structure

Public Enum LookInType
    Formulas = 0
    Values = 1
End Enum

Public Enum LookAtType
    Contains = 0
    StartWith = 1
    EndWith = 2
    EntireContent = 3
End Enum

Public Class FindOptions
    Public Property LookInType As LookInType = LookInType.Values
    Public Property LookAtType As LookAtType = LookAtType.Contains
    Friend Range As CellArea?

    ''' <summary>Limits the search to the area.</summary>
    Public Sub SetRange(area As CellArea)
        Range = area
    End Sub
End Class

Public Enum SortOrder
    Ascending = 0
    Descending = 1
End Enum

''' <summary>
''' Sorts the rows of an area by the values in column Key1 (a sheet column index): numbers before
''' text before booleans, text ignoring case, empty cells last; equal keys keep their order.
''' </summary>
Public Class DataSorter

    Private ReadOnly _autoFilter As AutoFilter

    Friend Sub New(autoFilter As AutoFilter)
        _autoFilter = autoFilter
    End Sub

    Public Property Order1 As SortOrder
    Public Property Key1 As Integer
    Public Property HasHeaders As Boolean

    ''' <summary>Sorts the rows below the auto filter's header row.</summary>
    Public Sub Sort()
        Dim worksheet As Worksheet = _autoFilter.Worksheet
        Dim area As CellArea = _autoFilter.Area
        area.StartRow = _autoFilter.Area.StartRow + 1
        area.EndRow = worksheet.Cells.MaxDataRow
        SortRows(worksheet, area)
    End Sub

    ''' <summary>Sorts the rows of the area; with HasHeaders its first row stays in place.</summary>
    Public Sub Sort(cells As Cells, area As CellArea)
        Dim worksheet As Worksheet = cells.Item(0, 0).Worksheet
        If HasHeaders Then area.StartRow += 1
        SortRows(worksheet, area)
    End Sub

    Private Class CellCopy
        Public Type As CellType
        Public Text As String
        Public Number As Double
        Public Flag As Boolean
        Public Formula As String
        Public Style As ICellStyle
    End Class

    Private Sub SortRows(worksheet As Worksheet, area As CellArea)
        If area.EndRow <= area.StartRow Then Return
        Dim sheet As ISheet = worksheet.Sheet
        Dim rows As New List(Of Dictionary(Of Integer, CellCopy))
        For rowIndex As Integer = area.StartRow To area.EndRow
            Dim copies As New Dictionary(Of Integer, CellCopy)
            Dim row As IRow = sheet.GetRow(rowIndex)
            If row IsNot Nothing Then
                For column As Integer = area.StartColumn To area.EndColumn
                    Dim cell As ICell = row.GetCell(column)
                    If cell Is Nothing Then Continue For
                    Dim copy As New CellCopy With {.Type = cell.CellType, .Style = cell.CellStyle}
                    Select Case cell.CellType
                        Case CellType.String : copy.Text = cell.StringCellValue
                        Case CellType.Numeric : copy.Number = cell.NumericCellValue
                        Case CellType.Boolean : copy.Flag = cell.BooleanCellValue
                        Case CellType.Formula : copy.Formula = cell.CellFormula
                    End Select
                    copies.Add(column, copy)
                    row.RemoveCell(cell)
                Next
            End If
            rows.Add(copies)
        Next
        Dim sorted As List(Of Dictionary(Of Integer, CellCopy)) = rows.OrderBy(Function(r) r, Comparer(Of Dictionary(Of Integer, CellCopy)).Create(AddressOf Compare)).ToList()
        For offset As Integer = 0 To sorted.Count - 1
            Dim row As IRow = If(sheet.GetRow(area.StartRow + offset), sheet.CreateRow(area.StartRow + offset))
            For Each pair As KeyValuePair(Of Integer, CellCopy) In sorted(offset)
                Dim cell As ICell = row.CreateCell(pair.Key)
                Select Case pair.Value.Type
                    Case CellType.String : cell.SetCellValue(pair.Value.Text)
                    Case CellType.Numeric : cell.SetCellValue(pair.Value.Number)
                    Case CellType.Boolean : cell.SetCellValue(pair.Value.Flag)
                    Case CellType.Formula : cell.SetCellFormula(pair.Value.Formula)
                End Select
                If pair.Value.Style IsNot Nothing Then cell.CellStyle = pair.Value.Style
            Next
        Next
    End Sub

    ''' <summary>
    ''' Only Key1 and Order1 decide the order. Aspose's DataSorter also has second and third keys
    ''' (Key2, Key3), which this stub lacks, so rows that tie on Key1 keep their original order from
    ''' the stable OrderBy.
    ''' </summary>
    Private Function Compare(a As Dictionary(Of Integer, CellCopy), b As Dictionary(Of Integer, CellCopy)) As Integer
        Dim keyA As CellCopy = Nothing
        Dim keyB As CellCopy = Nothing
        a.TryGetValue(Key1, keyA)
        b.TryGetValue(Key1, keyB)
        Dim rankA As Integer = Rank(keyA)
        Dim rankB As Integer = Rank(keyB)
        If rankA = 3 OrElse rankB = 3 Then Return rankA.CompareTo(rankB)
        Dim result As Integer
        If rankA <> rankB Then
            result = rankA.CompareTo(rankB)
        ElseIf rankA = 0 Then
            result = keyA.Number.CompareTo(keyB.Number)
        ElseIf rankA = 1 Then
            result = String.Compare(keyA.Text, keyB.Text, StringComparison.CurrentCultureIgnoreCase)
        Else
            result = keyA.Flag.CompareTo(keyB.Flag)
        End If
        Return If(Order1 = SortOrder.Descending, -result, result)
    End Function

    Private Shared Function Rank(copy As CellCopy) As Integer
        If copy Is Nothing Then Return 3
        Select Case copy.Type
            Case CellType.Numeric : Return 0
            Case CellType.String : Return If(copy.Text = "", 3, 1)
            Case CellType.Boolean : Return 2
            Case Else : Return 3
        End Select
    End Function

End Class
