' Stand-in for Aspose.Cells.Style, StyleCollection and StyleFlag (Aspose is paid and not served):
' the built-in Excel number format a cell shows its value in (Number, e.g. 1 "0", 5 currency, 15 a date).
Imports NPOI.SS.UserModel

Public Class Style

    Public Property Number As Integer

    ' An NPOI cell style with this number format and the other settings of the style given, one per
    ' pair, so a workbook does not run out of styles.
    Friend Function ToCellStyle(workbook As Workbook, basedOn As ICellStyle) As ICellStyle
        Dim book As IWorkbook = workbook.Book
        If basedOn IsNot Nothing AndAlso basedOn.DataFormat = Number Then Return basedOn
        For index As Integer = 0 To book.NumCellStyles - 1
            Dim candidate As ICellStyle = book.GetCellStyleAt(CShort(index))
            If candidate.DataFormat = Number AndAlso (basedOn Is Nothing OrElse SameApartFromFormat(candidate, basedOn)) Then Return candidate
        Next
        Dim result As ICellStyle = book.CreateCellStyle()
        If basedOn IsNot Nothing Then result.CloneStyleFrom(basedOn)
        result.DataFormat = CShort(Number)
        Return result
    End Function

    Private Shared Function SameApartFromFormat(a As ICellStyle, b As ICellStyle) As Boolean
        Return a.FontIndex = b.FontIndex AndAlso a.Alignment = b.Alignment AndAlso a.VerticalAlignment = b.VerticalAlignment AndAlso
            a.FillForegroundColor = b.FillForegroundColor AndAlso a.FillPattern = b.FillPattern AndAlso a.WrapText = b.WrapText AndAlso
            a.BorderBottom = b.BorderBottom AndAlso a.BorderTop = b.BorderTop AndAlso a.BorderLeft = b.BorderLeft AndAlso a.BorderRight = b.BorderRight
    End Function

End Class

''' <summary>The named styles added to a workbook, by index.</summary>
Public Class StyleCollection

    Private ReadOnly _styles As New List(Of Style)

    Public Function Add() As Integer
        _styles.Add(New Style)
        Return _styles.Count - 1
    End Function

    Default Public ReadOnly Property Item(index As Integer) As Style
        Get
            Return _styles(index)
        End Get
    End Property

End Class

''' <summary>Which parts of a style ApplyStyle sets; this stand-in's styles carry only the number format.</summary>
Public Class StyleFlag
    Public Property HorizontalAlignment As Boolean
    Public Property VerticalAlignment As Boolean
    Public Property ShrinkToFit As Boolean
    Public Property Borders As Boolean
    Public Property FontColor As Boolean
End Class
