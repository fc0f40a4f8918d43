Imports System.Globalization
Imports Aspose.Diagram
Imports Renvarex.DataAccess.Entities.Diagram

Namespace Diagram.Implementations
    ''' <summary>
    ''' Implements a Visio Prop row cell using Aspose.
    ''' </summary>
    Friend NotInheritable Class AsposePropCell
        Inherits AsposeCell

        ' The Aspose Prop to be edited.
        Private _prop As Prop

        ''' <summary>
        ''' Creates a new <see cref="AsposePropCell"/>.
        ''' </summary>
        ''' <param name="prop">The Aspose prop.</param>
        ''' <param name="column">The column.</param>
        ''' <remarks>Exceptions:
        ''' <list type="table">
        '''     <listheader>
        '''         <term>Exception</term>
        '''         <description>Condition</description>
        '''     </listheader>
        '''     <item>
        '''         <term><see cref="ArgumentOutOfRangeException">ArgumentOutOfRangeException</see></term>
        '''         <description><paramref name="column"/> is not valid for a shape data row.</description>
        '''     </item>
        ''' </list>
        ''' </remarks>
        Friend Sub New(ByVal prop As Prop, ByVal column As CellIndices)
            ' The base constructor runs before the column is checked. On a bad column, the
            ' exception leaves _prop unset.
            MyBase.New(column)
            ' Only the ten shape data columns are accepted. Every other member relies on _column
            ' being one of them, so the Case Else branches elsewhere cannot be reached.
            Select Case column
                Case CellIndices.CustPropsValue, CellIndices.CustPropsPrompt, CellIndices.CustPropsLabel,
                    CellIndices.CustPropsFormat, CellIndices.CustPropsSortKey, CellIndices.CustPropsType,
                    CellIndices.CustPropsInvis, CellIndices.CustPropsAsk, CellIndices.CustPropsLangID,
                    CellIndices.CustPropsCalendar
                    _prop = prop
                Case Else
                    Throw New ArgumentOutOfRangeException("column", column, "column index is not valid for Shape Data.")
            End Select
        End Sub

        ''' <summary>
        ''' Gets the name of the cell.
        ''' </summary>
        Public Overrides ReadOnly Property Name As String
            Get
                Select Case _column
                    Case CellIndices.CustPropsLabel
                        ' The invariant culture keeps the name the same under any thread culture.
                        Return String.Format(CultureInfo.InvariantCulture, "Prop.{0}.Label", _prop.NameU)
                    Case CellIndices.CustPropsPrompt
                        Return String.Format(CultureInfo.InvariantCulture, "Prop.{0}.Prompt", _prop.NameU)
                    Case CellIndices.CustPropsType
                        Return String.Format(CultureInfo.InvariantCulture, "Prop.{0}.Type", _prop.NameU)
                    Case CellIndices.CustPropsFormat
                        Return String.Format(CultureInfo.InvariantCulture, "Prop.{0}.Format", _prop.NameU)
                    Case CellIndices.CustPropsSortKey
                        Return String.Format(CultureInfo.InvariantCulture, "Prop.{0}.SortKey", _prop.NameU)
                    Case CellIndices.CustPropsInvis
                        Return String.Format(CultureInfo.InvariantCulture, "Prop.{0}.Invisible", _prop.NameU)
                    Case CellIndices.CustPropsAsk
                        Return String.Format(CultureInfo.InvariantCulture, "Prop.{0}.Verify", _prop.NameU)
                    Case CellIndices.CustPropsLangID
                        Return String.Format(CultureInfo.InvariantCulture, "Prop.{0}.LangID", _prop.NameU)
                    Case CellIndices.CustPropsCalendar
                        Return String.Format(CultureInfo.InvariantCulture, "Prop.{0}.Calendar", _prop.NameU)
                    Case CellIndices.CustPropsValue
                        ' The value cell's name has no column suffix. For a NameU of "Cost", this
                        ' gives "Prop.Cost", while the label is "Prop.Cost.Label".
                        Return String.Format(CultureInfo.InvariantCulture, "Prop.{0}", _prop.NameU)
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        ' Gets the name of the row containing the cell.
        Public Overrides ReadOnly Property RowName As String
            Get
                ' The universal name is used here, matching the names built in Name.
                Return _prop.NameU
            End Get
        End Property

        ' Gets the cell value.
        Protected Overrides ReadOnly Property CellValue As String
            Get
                Select Case _column
                    Case CellIndices.CustPropsLabel
                        Return _prop.Label.Ufev.V
                    Case CellIndices.CustPropsPrompt
                        Return _prop.Prompt.Ufev.V
                    Case CellIndices.CustPropsType
                        ' Type is reported as its integer code, not its enum name, so that
                        ' UpdateValue can parse it back.
                        Return CStr(Convert.ToInt32(_prop.Type.Value))
                    Case CellIndices.CustPropsFormat
                        Return _prop.Format.Value
                    Case CellIndices.CustPropsSortKey
                        Return _prop.SortKey.Ufev.V
                    Case CellIndices.CustPropsInvis
                        ' Only BOOL.True yields "1"; every other state reads as "0".
                        Return CStr(If(_prop.Invisible.Value = BOOL.True, 1, 0))
                    Case CellIndices.CustPropsAsk
                        Return CStr(If(_prop.Verify.Value = BOOL.True, 1, 0))
                    Case CellIndices.CustPropsLangID
                        Return CStr(_prop.LangID.Value)
                    Case CellIndices.CustPropsCalendar
                        Return CStr(CInt(_prop.Calendar.Value))
                    Case CellIndices.CustPropsValue
                        Return _prop.Value.Ufev.V
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        ' Sets the value of a literal cell.
        Protected Overrides Sub UpdateValue(ByVal value As String)
            ' There is no Case Else because the constructor already limits _column. This also
            ' means UpdateValue has no path that ignores a write.
            Select Case _column
                Case CellIndices.CustPropsLabel
                    ' Both the Ufev text and the StrValue value are written so they stay equal.
                    ' CellValue reads the Ufev text, and the other copy must not keep the old
                    ' string.
                    _prop.Label.Ufev.V = value
                    DirectCast(_prop.Label, StrValue).Value = value
                Case CellIndices.CustPropsPrompt
                    _prop.Prompt.Ufev.V = value
                    DirectCast(_prop.Prompt, StrValue).Value = value
                Case CellIndices.CustPropsType
                    ' Enum.Parse accepts either a member name (case-sensitive) or a numeric
                    ' string, so the "2" produced by CellValue parses back to the same value. A
                    ' null value throws ArgumentNullException; empty or unknown text throws
                    ' ArgumentException.
                    _prop.Type.Value = CType([Enum].Parse(GetType(TypePropValue), value), TypePropValue)
                Case CellIndices.CustPropsFormat
                    _prop.Format.Value = value
                Case CellIndices.CustPropsSortKey
                    _prop.SortKey.Ufev.V = value
                    DirectCast(_prop.SortKey, StrValue).Value = value
                Case CellIndices.CustPropsInvis
                    _prop.Invisible.Value = ValueAsAsposeBool(value)
                Case CellIndices.CustPropsAsk
                    _prop.Verify.Value = ValueAsAsposeBool(value)
                Case CellIndices.CustPropsLangID
                    ' Convert.ToInt32 turns a null string into 0. It throws FormatException for
                    ' non-numeric text and OverflowException outside the Int32 range.
                    _prop.LangID.Value = Convert.ToInt32(value)
                Case CellIndices.CustPropsCalendar
                    ' The integer is cast straight to CalendarValue with no range check, so any
                    ' integer is stored.
                    _prop.Calendar.Value = CType(Convert.ToInt32(value), CalendarValue)
                Case CellIndices.CustPropsValue
                    _prop.Value.Ufev.V = value
                    ' The value cell keeps both its Ufev text and Val. Both are set so readers of
                    ' either one see the new value.
                    _prop.Value.Val = value
            End Select
        End Sub

        ' Gets the default unit for the cell.
        Protected Overrides ReadOnly Property DefaultUnit As MeasureConst
            Get
                ' Only the text and boolean cells have a unit. Type, LangID, Calendar and Value
                ' all report Undefined.
                Select Case _column
                    Case CellIndices.CustPropsPrompt, CellIndices.CustPropsLabel, CellIndices.CustPropsFormat,
                        CellIndices.CustPropsSortKey
                        Return MeasureConst.STR
                    Case CellIndices.CustPropsInvis, CellIndices.CustPropsAsk
                        Return MeasureConst.BOOL
                    Case CellIndices.CustPropsType
                        Return MeasureConst.Undefined
                    Case Else
                        Return MeasureConst.Undefined
                End Select
            End Get
        End Property

        ' Gets a flag indicating if the value of the cell is defined by a literal string or a formula.
        Protected Overrides ReadOnly Property IsValueCell As Boolean
            Get
                ' Only the Value column is treated as a value cell; all others are literal.
                Return _column = CellIndices.CustPropsValue
            End Get
        End Property

        ' Gets the cell's UnitFormulaErr object.
        Protected Overrides ReadOnly Property Ufe As UnitFormulaErr
            Get
                ' Label, Prompt and SortKey must be cast to StrValue to reach their Ufe. Value
                ' returns its Ufev instead.
                Select Case _column
                    Case CellIndices.CustPropsLabel
                        Return DirectCast(_prop.Label, StrValue).Ufe
                    Case CellIndices.CustPropsPrompt
                        Return DirectCast(_prop.Prompt, StrValue).Ufe
                    Case CellIndices.CustPropsType
                        Return _prop.Type.Ufe
                    Case CellIndices.CustPropsFormat
                        Return _prop.Format.Ufe
                    Case CellIndices.CustPropsSortKey
                        Return DirectCast(_prop.SortKey, StrValue).Ufe
                    Case CellIndices.CustPropsInvis
                        Return _prop.Invisible.Ufe
                    Case CellIndices.CustPropsAsk
                        Return _prop.Verify.Ufe
                    Case CellIndices.CustPropsLangID
                        Return _prop.LangID.Ufe
                    Case CellIndices.CustPropsCalendar
                        Return _prop.Calendar.Ufe
                    Case CellIndices.CustPropsValue
                        Return _prop.Value.Ufev
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        ' Gets the index of the ShapeSheet row containing the cell.
        Public Overrides ReadOnly Property Row As Short
            Get
                ' Prop indexes are 1-based.
                Return CShort(_prop.ID - 1)
            End Get
        End Property

        ''' <summary>
        ''' Gets the CellIndex enumeration value for the named component of a cell name.
        ''' </summary>
        ''' <param name="nameComponents">The cell name components.</param>
        ''' <returns>the CellIndex enumeration value for the named component, or <c>Nothing</c> if the name
        ''' components do not identify a valid cell index.</returns>
        ''' <remarks>The last name component is normally expected to be the column name. A single name 
        ''' component is EXPECTED to be a shape name (in which case this "column" is the value cell of 
        ''' a Property or User-defined cell row).</remarks>
        Friend Shared Function GetCellIndexForName(ByVal nameComponents As IEnumerable(Of String)) As CellIndices?
            Dim columnName As String = Nothing
            ' Count() enumerates the sequence, and it is called again at the ElseIf. For example,
            ' {"Cost", "Label"} gives CustPropsLabel, {"Cost"} gives CustPropsValue, and three
            ' parts give Nothing.
            If nameComponents.Count() = 2 Then
                ' ToLowerInvariant makes the match case-insensitive in any culture. The first component is never checked.
                columnName = nameComponents.ElementAtOrDefault(1).ToLowerInvariant()
                Select Case columnName
                    Case "label"
                        Return CellIndices.CustPropsLabel
                    Case "prompt"
                        Return CellIndices.CustPropsPrompt
                    Case "type"
                        Return CellIndices.CustPropsType
                    Case "format"
                        Return CellIndices.CustPropsFormat
                    Case "sortkey"
                        Return CellIndices.CustPropsSortKey
                    Case "invisible"
                        Return CellIndices.CustPropsInvis
                    ' "verify" maps to CustPropsAsk and "invisible" maps to CustPropsInvis,
                    ' mirroring the suffixes used by Name.
                    Case "verify"
                        Return CellIndices.CustPropsAsk
                    Case "langid"
                        Return CellIndices.CustPropsLangID
                    Case "calendar"
                        Return CellIndices.CustPropsCalendar
                    Case Else
                        Return Nothing
                End Select

            ElseIf nameComponents.Count() = 1 Then
                ' A single component has no column part, so it is taken as the row's value cell.
                Return CellIndices.CustPropsValue
            Else
                Return Nothing
            End If
        End Function
    End Class
End Namespace
