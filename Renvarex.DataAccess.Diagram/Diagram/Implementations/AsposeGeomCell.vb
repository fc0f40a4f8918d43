' Exposes the NoFill flag of one Aspose geometry section as a diagram cell, the only row and
' column pair the constructor accepts. The base cell class does the reading and writing. It reads
' the raw flag through CellValue as "1" or "0", and takes the unit and formula from the UFE of the
' NoFill value. Its SetFormula stores the formula in that UFE and hands the value to UpdateValue.
Imports EI = Renvarex.DataAccess.Entities.Diagram

Namespace Diagram.Implementations

	Friend NotInheritable Class AsposeGeomCell
		Inherits AsposeCell

		Friend Sub New(geom As Aspose.Diagram.Geom, row As EI.RowIndices, column As EI.CellIndices)
			MyBase.New(column)
			' Any other row or column throws before the geometry is stored, so a constructed
			' instance always holds RowComponent and GeomNoFill.
			If row <> EI.RowIndices.RowComponent Then
				Throw New ArgumentOutOfRangeException("row", row, "RowComponent is currently the only row supported.")
			Else
				_row = row
			End If
			If column <> EI.CellIndices.GeomNoFill Then
				Throw New ArgumentOutOfRangeException("column", column, "NoFill is currently the only column supported.")
			Else
				_geom = geom
			End If
		End Sub

		Public Overrides ReadOnly Property Name As String
			Get
				' IX is zero-based, so the geometry at IX 0 is named Geometry1.NoFill.
				Return String.Format("Geometry{0}.NoFill", _geom.IX + 1)
			End Get
		End Property
		Public Overrides ReadOnly Property RowName As String
			Get
				Return Nothing
			End Get
		End Property

		Protected Overrides ReadOnly Property CellValue As String
			Get
				' The Integer 1 or 0 becomes the String "1" or "0", which the base class turns
				' back into TRUE or FALSE through Convert.ToInt32 when the unit is BOOL.
				Return If(_geom.NoFill.Value = Aspose.Diagram.BOOL.TRUE, 1, 0)
			End Get
		End Property
		Protected Overrides Sub UpdateValue(value As String)
			' Numbers set TRUE for any nonzero value, for example "2", and FALSE for "0";
			' True/False text is also accepted. Other text throws ArgumentException and leaves the
			' flag unchanged.
			_geom.NoFill.Value = ValueAsAsposeBool(value)
		End Sub
		Protected Overrides ReadOnly Property DefaultUnit As Aspose.Diagram.MeasureConst
			Get
				Return Aspose.Diagram.MeasureConst.BOOL
			End Get
		End Property
		Protected Overrides ReadOnly Property IsValueCell As Boolean
			Get
				Return False
			End Get
		End Property
		Protected Overrides ReadOnly Property Ufe As Aspose.Diagram.UnitFormulaErr
			Get
				Return _geom.NoFill.Ufe
			End Get
		End Property
		Public Overrides ReadOnly Property Row As Short
			Get
				Return 0
			End Get
		End Property

		''' <param name="nameComponents">All components of a name other than RowXXX[n].</param>
		Public Shared Function GetCellIndexForName(nameComponents As IEnumerable(Of String)) As GeometryIndexTuple
			Dim colIndex As GeometryIndexTuple = Nothing
			' The match ignores case, so "nofill" also counts. Any other name or component count
			' returns Nothing.
			If nameComponents.Count = 1 AndAlso 0 = String.Compare(nameComponents(0), "NoFill", True) Then
				colIndex = New GeometryIndexTuple(EI.RowIndices.RowComponent, EI.CellIndices.GeomNoFill)
			End If
			Return colIndex
		End Function

		Private _geom As Aspose.Diagram.Geom
		Private _row As EI.RowIndices
	End Class

End Namespace
