Imports EI = Renvarex.DataAccess.Entities.Diagram

Namespace Diagram.Implementations

	Friend NotInheritable Class AsposeSection
		Inherits Renvarex.DataAccess.Entities.Diagram.Section

		''' <summary>
		''' Creates a new Aspose wrapper for a Renvarex DiagramSection.
		''' </summary>
		''' <param name="shape">The AsposeShape containin the AsposeSection.</param>
		''' <param name="index">The index of the section in the shape.</param>
		Friend Sub New(shape As AsposeShape, index As EI.SectionIndices)
			_shape = shape
			_index = index
		End Sub

		Default Public Overrides ReadOnly Property [Row](index As EI.RowIndices) As EI.Row
			Get
				' RowLast is rejected. Any other index builds a new AsposeRow on every access with
				' no bounds check, and that constructor reads the row's name cell at once.
				Select Case index
					Case EI.RowIndices.RowLast
						Throw New ArgumentOutOfRangeException("index", index, "row must be non-negative and below the number of rows of the section.")
					Case Else
						Return New AsposeRow(_shape, _index, index, Me)
				End Select
			End Get
		End Property
		Public Overrides ReadOnly Property Index As Short
			Get
				Return _index
			End Get
		End Property

		Private _shape As AsposeShape
		Private _index As EI.SectionIndices
	End Class

End Namespace
