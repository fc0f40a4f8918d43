' Stand-in for Aspose.Cells.Cell (Aspose is paid and not served): one cell of an NPOI sheet,
' made in the sheet when a value, style or formula is put into it.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

Public Class Cell

    Private ReadOnly _worksheet As Worksheet
    Private ReadOnly _row As Integer
    Private ReadOnly _column As Integer

    Friend Sub New(worksheet As Worksheet, row As Integer, column As Integer)
        _worksheet = worksheet
        _row = row
        _column = column
    End Sub

    Friend Function NpoiCell(create As Boolean) As ICell
        Dim row As IRow = _worksheet.Sheet.GetRow(_row)
        If row Is Nothing Then
            If Not create Then Return Nothing
            row = _worksheet.Sheet.CreateRow(_row)
        End If
        Dim cell As ICell = row.GetCell(_column)
        If cell Is Nothing AndAlso create Then
            cell = row.CreateCell(_column)
            ' A new cell takes its column's style, as one typed into the sheet does. NPOI throws for a
            ' column defined with no style (one hidden or sized): that column has none to give.
            Dim columnStyle As ICellStyle = Nothing
            Try
                columnStyle = _worksheet.Sheet.GetColumnStyle(_column)
            Catch ex As InvalidOperationException
            End Try
            If columnStyle IsNot Nothing Then cell.CellStyle = columnStyle
        End If
        Return cell
    End Function

    Public ReadOnly Property Row As Integer
        Get
            Return _row
        End Get
    End Property

    Public ReadOnly Property Column As Integer
        Get
            Return _column
        End Get
    End Property

    Public ReadOnly Property Worksheet As Worksheet
        Get
            Return _worksheet
        End Get
    End Property

    ''' <summary>The cell's name, e.g. "C2".</summary>
    Public ReadOnly Property Name As String
        Get
            Return New CellReference(_row, _column).FormatAsString()
        End Get
    End Property

    ''' <summary>A String, Double, Boolean or DateTime (a number in a date format), or Nothing for an empty cell; a formula gives its last result.</summary>
    Public Property Value As Object
        Get
            Dim cell As ICell = NpoiCell(False)
            If cell Is Nothing Then Return Nothing
            Dim type As CellType = cell.CellType
            If type = CellType.Formula Then type = cell.CachedFormulaResultType
            Select Case type
                Case CellType.String
                    Return cell.StringCellValue
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(cell) Then Return cell.DateCellValue
                    Return cell.NumericCellValue
                Case CellType.Boolean
                    Return cell.BooleanCellValue
                Case Else
                    Return Nothing
            End Select
        End Get
        Set(value As Object)
            PutValue(value)
        End Set
    End Property

    ''' <summary>The value as text, formatted by the cell's number format.</summary>
    Public ReadOnly Property StringValue As String
        Get
            Dim cell As ICell = NpoiCell(False)
            If cell Is Nothing Then Return ""
            Return CachedText(cell)
        End Get
    End Property

    Friend Shared Function CachedText(cell As ICell) As String
        Dim type As CellType = cell.CellType
        If type = CellType.Formula Then type = cell.CachedFormulaResultType
        Select Case type
            Case CellType.String
                Return cell.StringCellValue
            Case CellType.Boolean
                Return If(cell.BooleanCellValue, "TRUE", "FALSE")
            Case CellType.Numeric
                Dim formatIndex As Short = 0
                Dim formatString As String = "General"
                If cell.CellStyle IsNot Nothing Then
                    formatIndex = cell.CellStyle.DataFormat
                    formatString = cell.CellStyle.GetDataFormatString()
                End If
                Return New DataFormatter(CultureInfo.CurrentCulture).FormatRawCellContents(cell.NumericCellValue, formatIndex, If(formatString, "General"))
            Case Else
                Return ""
        End Select
    End Function

    Public ReadOnly Property BoolValue As Boolean
        Get
            Dim current As Object = Value
            If current Is Nothing Then Return False
            If TypeOf current Is Boolean Then Return CBool(current)
            If TypeOf current Is Double Then Return CDbl(current) <> 0
            Dim result As Boolean
            Return Boolean.TryParse(CStr(current), result) AndAlso result
        End Get
    End Property

    Public Sub PutValue(value As String)
        NpoiCell(True).SetCellValue(value)
    End Sub

    Public Sub PutValue(value As Double)
        NpoiCell(True).SetCellValue(value)
    End Sub

    Public Sub PutValue(value As Integer)
        NpoiCell(True).SetCellValue(CDbl(value))
    End Sub

    Public Sub PutValue(value As Boolean)
        NpoiCell(True).SetCellValue(value)
    End Sub

    ''' <summary>A date is stored as a number shown in a date format.</summary>
    Public Sub PutValue(value As DateTime)
        Dim cell As ICell = NpoiCell(True)
        cell.SetCellValue(value)
        If Not DateUtil.IsCellDateFormatted(cell) Then
            Dim style As New Style With {.Number = 22}
            cell.CellStyle = style.ToCellStyle(_worksheet.Workbook, cell.CellStyle)
        End If
    End Sub

    Public Sub PutValue(value As Object)
        If value Is Nothing OrElse TypeOf value Is DBNull Then
            Dim cell As ICell = NpoiCell(False)
            If cell IsNot Nothing Then cell.SetCellType(CellType.Blank)
        ElseIf TypeOf value Is String OrElse TypeOf value Is Char Then
            PutValue(CStr(value))
        ElseIf TypeOf value Is Boolean Then
            PutValue(CBool(value))
        ElseIf TypeOf value Is DateTime Then
            PutValue(CDate(value))
        ElseIf TypeOf value Is IConvertible AndAlso IsNumeric(value) Then
            PutValue(CDbl(value))
        Else
            PutValue(value.ToString())
        End If
    End Sub

    Public Function GetStyle() As Style
        Dim cell As ICell = NpoiCell(False)
        Dim result As New Style
        ' Only the cell's number format index is carried into the returned Style. Its font, fill,
        ' borders and alignment are not read, whereas Aspose's GetStyle returns the cell's whole
        ' formatting.
        If cell IsNot Nothing AndAlso cell.CellStyle IsNot Nothing Then result.Number = cell.CellStyle.DataFormat
        Return result
    End Function

    Public Sub SetStyle(style As Style)
        Dim cell As ICell = NpoiCell(True)
        cell.CellStyle = style.ToCellStyle(_worksheet.Workbook, cell.CellStyle)
    End Sub

    ''' <summary>
    ''' A formula in R1C1 notation (R2C3 absolute, R[-1]C[0] relative to this cell), kept as the
    ''' A1 formula Excel stores. Formulas NPOI cannot parse (external workbooks) are stored as written.
    ''' </summary>
    Public Property R1C1Formula As String
        Get
            Dim cell As ICell = NpoiCell(False)
            If cell Is Nothing OrElse cell.CellType <> CellType.Formula Then Return ""
            ' The getter returns the formula in A1 notation as NPOI stores it, unlike Aspose,
            ' where R1C1Formula reads back in R1C1 notation. For example, =R[-1]C set in C2 reads
            ' back as =C1.
            Return "=" & cell.CellFormula
        End Get
        Set(value As String)
            Dim formula As String = ToA1(value.TrimStart("="c), _row, _column)
            Dim cell As ICell = NpoiCell(True)
            Try
                cell.SetCellFormula(formula)
            Catch ex As Exception
                If TypeOf cell Is XSSFCell Then
                    Dim field As Reflection.FieldInfo = GetType(XSSFCell).GetField("_cell", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    Dim ctCell As NPOI.OpenXmlFormats.Spreadsheet.CT_Cell = CType(field.GetValue(cell), NPOI.OpenXmlFormats.Spreadsheet.CT_Cell)
                    ctCell.f = New NPOI.OpenXmlFormats.Spreadsheet.CT_CellFormula With {.Value = formula}
                Else
                    Throw
                End If
            End Try
        End Set
    End Property

    Private Shared ReadOnly R1C1Reference As New Regex("(?<![A-Za-z0-9_.""])R(\[-?\d+\]|\d+)?C(\[-?\d+\]|\d+)?(?![A-Za-z0-9_(])", RegexOptions.IgnoreCase)

    ' Turns each R1C1 reference outside string literals into an A1 reference seen from the cell.
    Friend Shared Function ToA1(formula As String, row As Integer, column As Integer) As String
        Dim parts As String() = formula.Split(""""c)
        For index As Integer = 0 To parts.Length - 1 Step 2
            parts(index) = R1C1Reference.Replace(parts(index), Function(m) ToA1Reference(m, row, column))
        Next
        Return String.Join("""", parts)
    End Function

    Private Shared Function ToA1Reference(match As Match, row As Integer, column As Integer) As String
        Dim rowPart As String = match.Groups(1).Value
        Dim columnPart As String = match.Groups(2).Value
        Dim targetRow As Integer = row
        Dim targetColumn As Integer = column
        Dim absoluteRow As Boolean = False
        Dim absoluteColumn As Boolean = False
        If rowPart.StartsWith("[") Then
            targetRow = row + Integer.Parse(rowPart.Trim("["c, "]"c), CultureInfo.InvariantCulture)
        ElseIf rowPart <> "" Then
            targetRow = Integer.Parse(rowPart, CultureInfo.InvariantCulture) - 1
            absoluteRow = True
        End If
        If columnPart.StartsWith("[") Then
            targetColumn = column + Integer.Parse(columnPart.Trim("["c, "]"c), CultureInfo.InvariantCulture)
        ElseIf columnPart <> "" Then
            targetColumn = Integer.Parse(columnPart, CultureInfo.InvariantCulture) - 1
            absoluteColumn = True
        End If
        Return New CellReference(targetRow, targetColumn, absoluteRow, absoluteColumn).FormatAsString()
    End Function

End Class
