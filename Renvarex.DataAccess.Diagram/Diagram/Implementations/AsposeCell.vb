Imports EI = Renvarex.DataAccess.Entities.Diagram

Namespace Diagram.Implementations

	''' <summary>
	''' Represents an aspose unit-formulaed-error (UFE) cell of a diagram.
	''' </summary>
	Friend MustInherit Class AsposeCell
		Inherits Renvarex.DataAccess.Entities.Diagram.Cell

		''' <summary>
		''' UFE for the cell. Note this UFE is by-value, not by-ref, which may be confusing.
		''' </summary>
		''' <remarks>Implementors should use updateValue(string) for any required work in setValue(string).</remarks>
		Protected MustOverride ReadOnly Property Ufe() As Aspose.Diagram.UnitFormulaErr
		Protected MustOverride ReadOnly Property DefaultUnit As Aspose.Diagram.MeasureConst

		''' <summary>
		''' Returns true if the cell is expected to contain the value as per the diagram table specification.
		''' </summary>
		Protected MustOverride ReadOnly Property IsValueCell As Boolean

		''' <summary>
		''' The raw value of the cell as stored in the diagram.
		''' </summary>
		Protected MustOverride ReadOnly Property CellValue As String

		Friend Sub New(column As EI.CellIndices)
			_column = column
		End Sub
		''' <summary>
		''' Returns true if the cell should be interpreted as a percentage but does have the trailing '%'.
		''' </summary>
		Private Function IsNonValueCellPercent() As Boolean
			' A non-value cell carries its unit as a trailing symbol. It counts as a percentage
			' only when both the raw value and the formula end with '%'.
			Return Not IsValueCell AndAlso CellValue.EndsWith("%") AndAlso Ufe.F.EndsWith("%")
		End Function
		''' <summary>
		''' Returns true if the cell should be interpreted as a dimension in inches but does have the trailing '"'.
		''' </summary>
		Private Function IsNonValueCellInches() As Boolean
			Return Not IsValueCell AndAlso CellValue.EndsWith("""") AndAlso Ufe.F.EndsWith("IN")
		End Function

		''' <summary>
		''' The value of the cell. For percentages, this function will translate 50% to 0.5.
		''' </summary>
		Protected ReadOnly Property Value() As String
			Get
				' This strips the one-character suffix, so "50%" gives "50" and 2" gives "2". Unit
				' reports PERCENT or IN from the same tests, and UnitSuffixChar restores the
				' symbol.
				If IsNonValueCellPercent() OrElse IsNonValueCellInches() Then
					'Value is a value/message content.
					Return CellValue.Substring(0, CellValue.Length - 1)
				ElseIf IsValueCell AndAlso Unit = Aspose.Diagram.MeasureConst.PERCENT Then
					' Value cells store percentages as fractions, so "0.5" is shown as "50" and
					' "0.125" as "12.5". Text that does not parse falls through unchanged.
					Dim percentValue As Double
					If Double.TryParse(CellValue, percentValue) Then
						percentValue = percentValue * 100.0
						Return percentValue.ToString()
					End If
				End If
				Return CellValue
			End Get
		End Property

		''' <summary>
		''' The unit of measure that Value should be interpreted in.
		''' </summary>
		Protected Property Unit() As Aspose.Diagram.MeasureConst
			Get
				' Precedence runs: a suffix on a non-value cell, then an explicitly set unit, then
				' the UFE unit, then DefaultUnit. Setting Unit has no effect while a suffix is
				' detected.
				If IsNonValueCellPercent() Then
					Return Aspose.Diagram.MeasureConst.PERCENT
				ElseIf IsNonValueCellInches() Then
					Return Aspose.Diagram.MeasureConst.IN
				ElseIf _unit.HasValue Then
					Return _unit.Value
				ElseIf Ufe.Unit <> Aspose.Diagram.MeasureConst.UNDEFINED Then
					Return Ufe.Unit
				Else
					Return Me.DefaultUnit
				End If
			End Get
			Set(value As Aspose.Diagram.MeasureConst)
				_unit = value
			End Set
		End Property


		''' <summary>
		''' The display suffix carries a leading space for inches, so 2 becomes "2.0000 in".
		''' UnitSuffixChar instead gives the bare stored symbol.
		''' </summary>
		Private Function UnitSuffixString() As String
			Select Case Unit
				Case Aspose.Diagram.MeasureConst.PERCENT
					Return "%"
				Case Aspose.Diagram.MeasureConst.IN
					Return " in"
			End Select
			Return ""
		End Function
		Private Function UnitSuffixChar() As String
			Select Case Unit
				Case Aspose.Diagram.MeasureConst.PERCENT
					Return "%"
				Case Aspose.Diagram.MeasureConst.IN
					Return """"
			End Select
			Return ""
		End Function

		''' <summary>
		''' Sets both the unit-formula-error object and the value of the cell to the given arguments.
		''' </summary>
		''' <param name="formula">The formula of the cell.</param>
		''' <param name="value">The result value of the cell.</param>
		Public Overrides Sub [SetFormula](formula As String, value As String)
			' The '=' is dropped so that a formula like ="abc" can match the quoted value below.
			If formula.StartsWith("=") Then
				formula = formula.Substring(1)
			End If
			' A formula that is only the quoted value is a string constant. The formula is cleared
			' and the unit set to STR, and Formula later rebuilds the quotes from Value. The
			' comparison is case-sensitive.
			If 0 = String.Compare(formula, String.Format("""{0}""", value)) Then
				formula = Nothing
				Ufe.Unit = Aspose.Diagram.MeasureConst.STR
			End If
			Ufe.F = formula
			UpdateValue(value)
		End Sub

		''' <summary>
		''' Updates the cell's value to the given value.
		''' </summary>
		''' <remarks>string:SetFormula is the concrete method used to set the value of the cell from the Renvarex Entity stack.</remarks>
		Protected MustOverride Sub UpdateValue(value As String)

		Protected Function ValueAsAsposeBool(value As String) As Aspose.Diagram.BOOL
			Dim d As Double, b As Boolean
			Dim bv As Boolean? = Nothing
			' Numeric text is tried first, so any nonzero number such as "2" or "-0.5" is TRUE and
			' "0" is FALSE. Otherwise "True" or "false" in any case is accepted. Anything else
			' throws.
			If Double.TryParse(value, d) Then
				bv = Convert.ToBoolean(d)
			ElseIf Boolean.TryParse(value, b) Then
				bv = b
			End If
			If bv.HasValue Then
				Return If(bv.Value, Aspose.Diagram.BOOL.TRUE, Aspose.Diagram.BOOL.FALSE)
			Else
				Throw New ArgumentException("Value cannot be converted to boolean.", "value")
			End If
		End Function

		''' <summary>
		''' The cell reference with respect to the given unit. The only unit that can be specified is an empty string (""), which
		''' resolves to an absolute reference on the cell itself. Identical to the 'ResultStr' property in Visio, this represents
		''' the formula of the cell, interpreting it in the right language, if possible.
		''' </summary>
		''' <remarks>Currently only converts percentages and BOOL results properly.</remarks>
		Default Public Overrides ReadOnly Property [ResultStr](unitsName As String) As String
			Get
				' In Visual Basic a Nothing string compares equal to "", so Nothing is accepted
				' too.
				If unitsName <> String.Empty Then
					Throw New ArgumentException("unitsName can only currently be an empty string ("""").")
				End If
				' An error held in the UFE is returned in place of any value.
				If Not String.IsNullOrEmpty(Ufe.Err) Then
					Return Ufe.Err
				ElseIf Unit = Aspose.Diagram.MeasureConst.BOOL Then
					' BOOL cells hold integer text, where 0 gives "FALSE" and 1 gives "TRUE".
					' Non-integer text makes Convert.ToInt32 throw.
					Return Convert.ToBoolean(Convert.ToInt32(Value)).ToString.ToUpper
				Else
					Dim d As Double
					If IsValueCell AndAlso Double.TryParse(Value, d) Then
						' A value cell of 0.5 in PERCENT has Value "50" and shows "50.0000%".
						Return String.Format("{0:F4}{1}", d, UnitSuffixString())
					Else
						Return String.Concat(Value, UnitSuffixChar())
					End If
				End If
			End Get
		End Property

		''' <summary>
		''' Formula accepts strings only—no references, functions, &c. Formula will get the text
		''' of the formula if a string, or convert other constants to their displayed
		''' values.
		''' </summary>
		Public Overrides ReadOnly Property Formula() As String
			Get
				' The literal "No Formula" marks a cell without a formula.
				If Ufe.F = "No Formula" Then
					Return ""
				ElseIf Ufe.F = "" Then
					If Unit = Aspose.Diagram.MeasureConst.STR Then
						Return String.Format("""{0}""", Value)
					ElseIf Unit = Aspose.Diagram.MeasureConst.BOOL Then
						Return Convert.ToBoolean(Convert.ToInt32(Value)).ToString.ToUpper
					Else
						Return String.Concat(Value, UnitSuffixString())
					End If
				ElseIf Unit <> Aspose.Diagram.MeasureConst.STR AndAlso Unit <> Aspose.Diagram.MeasureConst.BOOL AndAlso Unit <> Aspose.Diagram.MeasureConst.UNDEFINED Then
					Return String.Concat(Value, UnitSuffixString())
				Else
					Return Ufe.F
				End If
			End Get
		End Property

		Public Overrides ReadOnly Property [Result](unitCode As EI.UnitCodes) As Double
			Get
				If unitCode <> EI.UnitCodes.Number AndAlso unitCode <> EI.UnitCodes.Percent Then
					Throw New ArgumentException("unitCode currently supports UnitCodes.Number and UnitCodes.Percent", unitCode)
				End If
				Dim number As Double
				If Double.TryParse(Value, number) Then
					' A PERCENT cell with Value "50" gives 0.5 as Number. A non-percent 0.5 gives
					' 50 as Percent. Unparseable text gives 0.
					If unitCode = EI.UnitCodes.Number AndAlso Unit = Aspose.Diagram.MeasureConst.PERCENT Then
						number = number / 100.0
					End If
					If unitCode = EI.UnitCodes.Percent AndAlso Unit <> Aspose.Diagram.MeasureConst.PERCENT Then
						number = number * 100.0
					End If
					Return number
				Else
					Return 0
				End If
			End Get
		End Property
		Public Overrides ReadOnly Property [ResultInt](unitCode As EI.UnitCodes, roundBehavior As EI.RoundFlags) As Integer
			Get
				Dim value As Double = Result(unitCode)
				' Without Round_Floor, halves round away from zero, so 2.5 gives 3 and -2.5 gives
				' -3. Values outside the Int32 range make Convert.ToInt32 throw OverflowException.
				If roundBehavior = EI.RoundFlags.Round_Floor Then
					Return Convert.ToInt32(Math.Floor(value))
				Else
					Return Convert.ToInt32(Math.Round(value, MidpointRounding.AwayFromZero))
				End If
			End Get
		End Property

		Protected _column As EI.CellIndices
		Private _unit As Aspose.Diagram.MeasureConst?
	End Class

End Namespace
