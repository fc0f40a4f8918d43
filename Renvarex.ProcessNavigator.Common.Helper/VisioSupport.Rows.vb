Imports Microsoft.Office.Interop.Visio

Partial Public Class VisioSupport

    ''' <summary>
    ''' The connection point whose X or Y cell (intCellIndex, visCnnctX or visCnnctY) wins the
    ''' comparison fnIsMore(value, currentMostValue) against every other point; the first point
    ''' wins ties. Nothing when the shape has no connection points.
    ''' </summary>
    Private Shared Function GetDirectionMostConnector(ByVal shpObj As Shape, ByVal intCellIndex As VisCellIndices, ByVal fnIsMore As Func(Of Double, Double, Boolean)) As Cell
        Dim cllMost As Cell = Nothing
        Dim dblMost As Double
        For intRow As Short = 0 To CShort(shpObj.RowCount(CShort(VisSectionIndices.visSectionConnectionPts)) - 1)
            Dim cllPoint As Cell = shpObj.CellsSRC(CShort(VisSectionIndices.visSectionConnectionPts), intRow, CShort(intCellIndex))
            Dim dblValue As Double = cllPoint.ResultIU
            If cllMost Is Nothing OrElse fnIsMore(dblValue, dblMost) Then
                cllMost = cllPoint
                dblMost = dblValue
            End If
        Next
        Return cllMost
    End Function

    ''' <summary>
    ''' Visio cannot move a row, so a row is added at intToRow, the cells of intFromRow are copied
    ''' into it by formula and intFromRow is deleted.
    ''' </summary>
    Public Shared Sub MoveRow(ByVal shpObj As Shape, ByVal intSection As VisSectionIndices, ByVal intFromRow As Integer, ByVal intToRow As Integer)
        Dim intNewRow As Short = shpObj.AddRow(CShort(intSection), CShort(intToRow), CShort(VisRowTags.visTagDefault))
        ' The added row pushes the rows at and after it down by one.
        If intFromRow >= intNewRow Then intFromRow += 1
        For intCell As Short = 0 To CShort(shpObj.RowsCellCount(CShort(intSection), CShort(intFromRow)) - 1)
            shpObj.CellsSRC(CShort(intSection), intNewRow, intCell).FormulaForceU = shpObj.CellsSRC(CShort(intSection), CShort(intFromRow), intCell).FormulaU
        Next
        shpObj.DeleteRow(CShort(intSection), CShort(intFromRow))
    End Sub

End Class
