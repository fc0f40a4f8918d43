' Wraps an Aspose connector record and resolves the two sheet IDs it stores into wrapped shapes of
' the diagram once, in the constructor. FromSheet and ToSheet then return those cached shapes
' without searching again.
Imports EI = Renvarex.DataAccess.Entities.Diagram

Namespace Diagram.Implementations

	Friend NotInheritable Class AsposeConnect
		Inherits Renvarex.DataAccess.Entities.Diagram.Connect

		Friend Sub New(connect As Aspose.Diagram.Connect, shapes As AsposeShapes)
			_connect = connect
			' Each lookup walks the whole shape tree. When no shape has the ID the sheet stays
			' Nothing, and when IDs repeat, the first shape in walk order wins.
			_fromSheet = (From s As AsposeShape In IterateShapesThenSubShapes(shapes) Where s.ID = _connect.FromSheet).FirstOrDefault()
			_toSheet = (From s As AsposeShape In IterateShapesThenSubShapes(shapes) Where s.ID = _connect.ToSheet).FirstOrDefault()
		End Sub
		''' <summary>
		''' Yields every shape of a level before descending, so top-level shapes are found first.
		''' Each shape's subtree then follows recursively, one subtree after another.
		''' </summary>
		Private Iterator Function IterateShapesThenSubShapes(shapes As AsposeShapes) As IEnumerable(Of AsposeShape)
			For Each s As AsposeShape In shapes
				Yield s
			Next
			For Each s As AsposeShape In shapes
				For Each subShape As AsposeShape In IterateShapesThenSubShapes(s.Shapes)
					Yield subShape
				Next
			Next
		End Function

		Public Overrides ReadOnly Property FromPart As EI.FromParts
			Get
				' The Aspose part number is passed through as an integer and converted to the
				' entity enum.
				Return Convert.ToInt32(_connect.FromPart)
			End Get
		End Property

		Public Overrides ReadOnly Property FromSheet As EI.Shape
			Get
				Return _fromSheet
			End Get
		End Property
		Private _fromSheet As AsposeShape
		Public Overrides ReadOnly Property ToSheet As EI.Shape
			Get
				Return _toSheet
			End Get
		End Property
		Private _toSheet As AsposeShape

		Private _connect As Aspose.Diagram.Connect
	End Class

End Namespace
