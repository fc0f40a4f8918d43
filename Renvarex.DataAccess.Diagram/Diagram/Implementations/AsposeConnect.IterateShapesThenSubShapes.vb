Imports Renvarex.DataAccess.Entities.Diagram

Namespace Diagram.Implementations
	''' <summary>
	''' Aspose implementation of <see cref="Connect">Connect</see>
	''' </summary>
	Partial Friend NotInheritable Class AsposeConnect
		Inherits Connect

#Region "Private methods"
		''' <summary>
		''' All direct children come first, then each child's subtree in turn: children A and B,
		''' then A's descendants, then B's.
		''' </summary>
		Private Iterator Function IterateShapesThenSubShapes(parentShapes As AsposeShapes) As IEnumerable(Of AsposeShape)
			For Each childShape As AsposeShape In parentShapes
				Yield childShape
			Next
			For Each childShape As AsposeShape In parentShapes
				' The cast throws InvalidCastException if a child's Shapes is not AsposeShapes.
				For Each subShape As AsposeShape In IterateShapesThenSubShapes(CType(childShape.Shapes, AsposeShapes))
					Yield subShape
				Next
			Next
		End Function
#End Region

	End Class
End Namespace
