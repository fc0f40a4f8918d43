' Presents one row of a shape section as a diagram row. Its cells are fetched from the owning
' shape by section, row and cell index on every access. The constructor picks a column according
' to the section kind and looks that cell up through the default property. It then caches that
' cell's row name as the row's name, so the shape must already resolve that cell when the row is
' created.
Imports EI = Renvarex.DataAccess.Entities.Diagram

Namespace Diagram.Implementations

	Friend NotInheritable Class AsposeRow
		Inherits Renvarex.DataAccess.Entities.Diagram.Row

		''' <summary>
		''' Creates a new Aspose wrapper for a row of a Renvarex DiagramSection.
		''' </summary>
		''' <param name="shape">The AsposeShape containin the AsposeSection.</param>
		''' <param name="sectionIndex">The index of the section in the shape.</param>
		Friend Sub New(shape As AsposeShape, sectionIndex As EI.SectionIndices, rowIndex As EI.RowIndices, containingSection As AsposeSection)
			_shape = shape
			_sectionIndex = sectionIndex
			_rowIndex = rowIndex
			_containingSection = containingSection
			Dim colIndex As EI.CellIndices
			' User, property and component sections take the row name from their Value cell;
			' object sections take it from their Invis cell.
			Select Case sectionIndex
				Case EI.SectionIndices.SectionUser
					colIndex = EI.CellIndices.CustPropsValue
				Case EI.SectionIndices.SectionObject
					colIndex = EI.CellIndices.CustPropsInvis
				Case EI.SectionIndices.SectionProp
					colIndex = EI.CellIndices.CustPropsValue
				Case EI.SectionIndices.SectionFirstComponent To EI.SectionIndices.SectionLastComponent
					colIndex = EI.CellIndices.CustPropsValue
			End Select
			' The cast needs the shape to return an AsposeCell here; any other cell type throws
			' InvalidCastException.
			Dim valueCell = CType(Me(colIndex), AsposeCell)
			_name = valueCell.RowName
		End Sub

		Default Public Overrides ReadOnly Property [Cell](index As EI.CellIndices) As EI.Cell
			Get
				' Nothing is cached, so each call asks the shape again and sees its current cell.
				Return _shape(_sectionIndex, _rowIndex, index)
			End Get
		End Property
		Public Overrides ReadOnly Property Index As Int16
			Get
				Select Case _sectionIndex
					Case EI.SectionIndices.SectionUser
						Return CShort(_rowIndex - 0)
					Case EI.SectionIndices.SectionProp
						Return CShort(_rowIndex - 0)
					Case Else
						Return CShort(_rowIndex)
				End Select
			End Get
		End Property
		Public Overrides ReadOnly Property Name As String
			Get
				Return _name
			End Get
		End Property
		Public Overrides ReadOnly Property Shape As EI.Shape
			Get
				Return _shape
			End Get
		End Property
		Public Overrides ReadOnly Property ContainingSection As EI.Section
			Get
				Return _containingSection
			End Get
		End Property
		Private _shape As AsposeShape
		Private _sectionIndex As EI.SectionIndices
		Private _rowIndex As EI.RowIndices
		Private _name As String = Nothing
		Private _containingSection As AsposeSection
	End Class

End Namespace
