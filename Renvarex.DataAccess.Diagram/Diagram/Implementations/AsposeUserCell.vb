' Maps one user-defined row of an Aspose shape onto a diagram cell, either its value column or its
' prompt column. The base class applies the unit and formula logic through CellValue, Ufe and
' UpdateValue, which here route to the user's Value or Prompt according to the column. Before a
' write through SetFormula, the row is copied into the instance's user collection when no row of
' that name is there yet. The wrapper then points at the copy, so later reads and writes use the
' instance row.
Imports EI = Renvarex.DataAccess.Entities.Diagram

Namespace Diagram.Implementations

	Friend NotInheritable Class AsposeUserCell
		Inherits AsposeCell

		Friend Sub New(user As Aspose.Diagram.User, column As EI.CellIndices, instanceUsers As Aspose.Diagram.UserCollection)
			MyBase.New(column)
			' Any other column throws, so the members below only have to handle these two columns.
			Select Case column
				Case EI.CellIndices.CustPropsValue, EI.CellIndices.CustPropsPrompt
					_user = user
					_instanceUsers = instanceUsers
				Case Else
					Throw New ArgumentOutOfRangeException("column", column, "column index is not valid.")
			End Select
		End Sub

		Public Overrides ReadOnly Property Name As String
			Get
				Select Case _column
					Case EI.CellIndices.CustPropsValue
						' For a row named Width this gives User.Width, and the prompt column gives
						' User.Width.Prompt.
						Return String.Format("User.{0}", _user.NameU)
					Case EI.CellIndices.CustPropsPrompt
						Return String.Format("User.{0}.Prompt", _user.NameU)
					Case Else
						Return Nothing
				End Select
			End Get
		End Property
		Public Overrides ReadOnly Property RowName As String
			Get
				Return _user.NameU
			End Get
		End Property

		Protected Overrides ReadOnly Property CellValue As String
			Get
				Select Case _column
					Case EI.CellIndices.CustPropsValue
						Return _user.Value.Ufev.V
					Case EI.CellIndices.CustPropsPrompt
						Return _user.Prompt.Ufev.V
					Case Else
						Return Nothing
				End Select
			End Get
		End Property
		Protected Overrides ReadOnly Property DefaultUnit As Aspose.Diagram.MeasureConst
			Get
				Select Case _column
					Case EI.CellIndices.CustPropsPrompt
						'Prompts are special because they are strings.
						'No other cell defaults to STR.
						Return Aspose.Diagram.MeasureConst.STR
					' When the UFE also has no unit, the base Unit property ends at UNDEFINED, so
					' values are neither rescaled nor suffixed.
					Case Else
						Return Aspose.Diagram.MeasureConst.UNDEFINED
				End Select
			End Get
		End Property
		Protected Overrides ReadOnly Property IsValueCell As Boolean
			Get
				' Only the value column counts as a value cell, so the base class rescales
				' percentages and formats numbers to four decimals only for it.
				Return (_column = Renvarex.DataAccess.Entities.Diagram.CellIndices.CustPropsValue)
			End Get
		End Property
		Protected Overrides ReadOnly Property Ufe As Aspose.Diagram.UnitFormulaErr
			Get
				Select Case _column
					Case EI.CellIndices.CustPropsValue
						Return _user.Value.Ufev
					Case EI.CellIndices.CustPropsPrompt
						Return CType(_user.Prompt, Aspose.Diagram.StrValue).Ufe
					Case Else
						Return Nothing
				End Select
			End Get
		End Property
		Public Overrides ReadOnly Property Row As Short
			Get
				' User IDs start at 1, so ID 1 is row 0.
				Return _user.ID - 1
			End Get
		End Property
		Protected Overrides Sub UpdateValue(value As String)
			Select Case _column
				Case EI.CellIndices.CustPropsValue
					' Both the stored value and the UFE's V are written, because CellValue reads V
					' and must return the new value straight away.
					_user.Value.Val = value
					_user.Value.Ufev.V = value
				Case EI.CellIndices.CustPropsPrompt
					CType(_user.Prompt, Aspose.Diagram.StrValue).Value = value
					_user.Prompt.Ufev.V = value
			End Select
		End Sub

		''' <param name="nameComponents">All components of a name other than RowXXX[n].</param>
		Public Shared Function GetCellIndexForName(nameComponents As IEnumerable(Of String)) As EI.CellIndices?
			Dim colIndex As EI.CellIndices? = Nothing
			' Two components such as Width and Prompt select the prompt column, matched ignoring
			' case. One component such as Width selects the value column, and any other count
			' returns Nothing.
			If nameComponents.Count = 2 Then
				Select Case nameComponents(1).ToLower
					Case "prompt"
						colIndex = EI.CellIndices.CustPropsPrompt
					Case Else
						colIndex = Nothing
				End Select
			ElseIf nameComponents.Count = 1 Then
				'This is a property cell.
				colIndex = Renvarex.DataAccess.Entities.Diagram.CellIndices.CustPropsValue
			End If
			Return colIndex
		End Function


		''' <summary>
		''' Ensures that the user defining this cell is an instanced edit.
		''' </summary>
		Private Sub EnsureInstancedEdit()
			' Rows are matched by universal name. When the instance already holds one, nothing is
			' copied and this cell keeps the row it already points at.
			Dim instanceUser As Aspose.Diagram.User = _instanceUsers.GetUser(_user.NameU)
			If instanceUser Is Nothing Then
				' Copies the names, and the value and prompt with their units, formulas, errors
				' and displayed values, and marks the row as not deleted, so the new row reads the
				' same as its source until it is written.
				instanceUser = New Aspose.Diagram.User
				instanceUser.NameU = _user.NameU
				instanceUser.Name = _user.Name
				instanceUser.Del = Aspose.Diagram.BOOL.FALSE
				'Value UFE
				instanceUser.Value.Val = _user.Value.Val
				instanceUser.Value.Ufev.Unit = _user.Value.Ufev.Unit
				instanceUser.Value.Ufev.F = _user.Value.Ufev.F
				instanceUser.Value.Ufev.Err = _user.Value.Ufev.Err
				instanceUser.Value.Ufev.V = _user.Value.Ufev.V
				'Prompt UFE
				CType(instanceUser.Prompt, Aspose.Diagram.StrValue).Value = CType(_user.Prompt, Aspose.Diagram.StrValue).Value
				instanceUser.Prompt.Ufev.Unit = _user.Prompt.Ufev.Unit
				instanceUser.Prompt.Ufev.F = _user.Prompt.Ufev.F
				instanceUser.Prompt.Ufev.Err = _user.Prompt.Ufev.Err
				instanceUser.Prompt.Ufev.V = _user.Prompt.Ufev.V

				Dim idx As Integer = _instanceUsers.Add(instanceUser)
				' Reading the row back at the index Add returned makes later writes go to the row
				' held in the collection.
				_user = _instanceUsers(idx)
			End If
		End Sub

		Public Overrides Sub SetFormula(formula As String, value As String)
			' Must run before the base call so the formula and value land on the instance row.
			EnsureInstancedEdit()
			MyBase.SetFormula(formula, value)
		End Sub

		Private _user As Aspose.Diagram.User
		Private _instanceUsers As Aspose.Diagram.UserCollection

	End Class

End Namespace
