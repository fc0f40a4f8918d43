Option Explicit On

Imports DevExpress.XtraVerticalGrid.Rows
Imports Renvarex.ProcessNavigator.Common

''' <summary>
''' Counts the rows of a property grid, category rows included, for the progress bar of an update.
''' </summary>
Friend Class CountRows
    Inherits RowOperation

    Private mlngTotalRowsCount As Integer

    Public ReadOnly Property TotalRowsCount() As Integer
        Get
            Return mlngTotalRowsCount
        End Get
    End Property

    Public Overrides Sub Execute(ByVal row As BaseRow)
        mlngTotalRowsCount += 1
    End Sub

End Class

''' <summary>
''' Expands or collapses every row of a property grid.
''' </summary>
Friend Class ExpandCollapseRow
    Inherits RowOperation

    Private mblnExpand As Boolean

    Public Sub New(ByVal blnExpand As Boolean)
        mblnExpand = blnExpand
    End Sub

    Public Overrides Sub Execute(ByVal row As BaseRow)
        row.Expanded = mblnExpand
    End Sub

End Class

''' <summary>
''' Writes each editor row's value back to the shape property of the row's name, the reverse of
''' AddRowOrSetValue: a colour as its OLE number, a tick as True/False. A row with no value makes
''' no new property. The progress bar moves on one step a row, as CountRows counted them.
''' </summary>
Friend Class UpdateProperty
    Inherits RowOperation

    Private mcolProperties As ProcessObjects.Properties
    Private mpbarProgress As ProgressBar

    Public Sub New(ByVal colProperties As ProcessObjects.Properties, ByVal pbarProgress As ProgressBar)
        mcolProperties = colProperties
        mpbarProgress = pbarProgress
    End Sub

    Public Overrides Sub Execute(ByVal row As BaseRow)
        Dim objValue As Object
        Dim strValue As String
        Dim objProperty As ProcessObjects.Property

        If TypeOf row Is EditorRow Then
            objValue = row.Properties.Value
            If objValue Is Nothing OrElse IsDBNull(objValue) Then
                strValue = ""
            ElseIf TypeOf objValue Is Color Then
                strValue = CStr(ColorTranslator.ToOle(CType(objValue, Color)))
            Else
                strValue = CStr(objValue)
            End If

            objProperty = mcolProperties(row.Name, strValue <> "")
            If objProperty IsNot Nothing Then
                If objProperty.Value <> strValue Then objProperty.Value = strValue
            End If
        End If

        If mpbarProgress.Value < mpbarProgress.Maximum Then mpbarProgress.Value = mpbarProgress.Value + 1
    End Sub

End Class
