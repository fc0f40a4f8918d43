' Stand-in for the Aspose.Diagram cell value types and enums (Aspose is paid and not served): each
' ShapeSheet cell of a row is a value with its unit, formula, error and value text
' (UnitFormulaErr). Diagram.vb reads them from and writes them to the Visio stand-in's cells.
Imports System.Globalization

Public Enum BOOL
    Undefined = 0
    [FALSE] = 1
    [TRUE] = 2
End Enum

''' <summary>The unit of a cell's value; PERCENT is Visio's unit code for percent.</summary>
Public Enum MeasureConst
    UNDEFINED = 0
    STR = 1
    BOOL = 2
    [IN] = 65
    PERCENT = 33
End Enum

''' <summary>A shape data row's type (Visio's Type cell).</summary>
Public Enum TypePropValue
    [String] = 0
    FixedList = 1
    Number = 2
    [Boolean] = 3
    VariableList = 4
    [Date] = 5
    Duration = 6
    Currency = 7
End Enum

Public Enum CalendarValue
    [Default] = 0
End Enum

Public Enum SaveFileFormat
    Vdx = 0
    Vtx = 2
    Vsdx = 15
    Vstx = 16
    Vsdm = 18
    Vstm = 20
End Enum

''' <summary>A cell's unit, formula (F, "" when the cell holds a plain value), error and value text (V).</summary>
Public Class UnitFormulaErr
    Public Property Unit As MeasureConst = MeasureConst.UNDEFINED
    Public Property F As String = ""
    Public Property Err As String = ""
    Public Property V As String = ""

    ' The cell's formula as read from the file, to write back only cells that changed.
    Friend Loaded As String

    ' Reads the cell's formula: a literal becomes a value with its unit, anything else stays a
    ' formula with the value the Visio stand-in gives for it.
    Friend Sub Read(formula As String, result As String)
        Loaded = formula
        Dim text As String = If(formula, "").Trim()
        If text.StartsWith("=") Then text = text.Substring(1)
        Dim number As Double
        F = ""
        If text.Length >= 2 AndAlso text.StartsWith("""") AndAlso text.EndsWith("""") AndAlso Not text.Substring(1, text.Length - 2).Replace("""""", "").Contains("""") Then
            Unit = MeasureConst.STR
            V = text.Substring(1, text.Length - 2).Replace("""""", """")
        ElseIf String.Equals(text, "TRUE", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(text, "FALSE", StringComparison.OrdinalIgnoreCase) Then
            Unit = MeasureConst.BOOL
            V = If(String.Equals(text, "TRUE", StringComparison.OrdinalIgnoreCase), "1", "0")
        ElseIf text.EndsWith("%") AndAlso Double.TryParse(text.TrimEnd("%"c), NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
            Unit = MeasureConst.PERCENT
            V = (number / 100.0).ToString(CultureInfo.InvariantCulture)
        ElseIf text.Length = 0 OrElse Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
            V = text
        Else
            F = text
            V = If(result, "")
        End If
    End Sub

    ' The formula to give the Visio cell: the formula if there is one, else the value as a
    ' literal of its unit.
    Friend Function Formula(value As String) As String
        If Not String.IsNullOrEmpty(F) AndAlso F <> "No Formula" Then Return F
        value = If(value, "")
        Dim number As Double
        Select Case Unit
            Case MeasureConst.BOOL
                Return If(value = "1" OrElse String.Equals(value, "TRUE", StringComparison.OrdinalIgnoreCase), "TRUE", "FALSE")
            Case MeasureConst.PERCENT
                If Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return (number * 100).ToString(CultureInfo.InvariantCulture) & "%"
            Case MeasureConst.STR
                Return Quote(value)
        End Select
        If value.Length > 0 AndAlso Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return value
        Return Quote(value)
    End Function

    Friend Shared Function Quote(value As String) As String
        Return """" & value.Replace("""", """""") & """"
    End Function

    ' Whether the formula to write differs from the one read (a new row's cells always differ).
    Friend Function Changed(formula As String) As Boolean
        Return Loaded Is Nothing OrElse Not String.Equals(Loaded.TrimStart("="c), formula)
    End Function
End Class

''' <summary>A row's value cell (shape data or user cell): its value text and its UnitFormulaErr.</summary>
Public Class Value
    Public Property Val As String = ""
    Public ReadOnly Property Ufev As New UnitFormulaErr

    Friend Sub Read(formula As String, result As String)
        Ufev.Read(formula, result)
        Val = Ufev.V
    End Sub

    Friend Function Formula() As String
        Return Ufev.Formula(Val)
    End Function
End Class

''' <summary>A text cell; Ufe and Ufev are the same UnitFormulaErr.</summary>
Public Class StrValue
    Public Property Value As String = ""
    Private ReadOnly _ufe As New UnitFormulaErr With {.Unit = MeasureConst.STR}

    Public ReadOnly Property Ufe As UnitFormulaErr
        Get
            Return _ufe
        End Get
    End Property

    Public ReadOnly Property Ufev As UnitFormulaErr
        Get
            Return _ufe
        End Get
    End Property

    Friend Sub Read(formula As String, result As String)
        _ufe.Read(formula, result)
        If _ufe.Unit = MeasureConst.UNDEFINED Then _ufe.Unit = MeasureConst.STR
        Value = _ufe.V
    End Sub

    Friend Function Formula() As String
        Return _ufe.Formula(Value)
    End Function
End Class

''' <summary>A hyperlink's text cell.</summary>
Public Class Str2Value
    Inherits StrValue
End Class

Public Class BoolValue
    Public Property Value As BOOL = BOOL.FALSE
    Public ReadOnly Property Ufe As New UnitFormulaErr With {.Unit = MeasureConst.BOOL}

    Friend Sub Read(formula As String, result As String)
        Ufe.Read(formula, result)
        Ufe.Unit = MeasureConst.BOOL
        Value = If(Ufe.V = "1" OrElse String.Equals(Ufe.V, "TRUE", StringComparison.OrdinalIgnoreCase), BOOL.TRUE, BOOL.FALSE)
    End Sub

    Friend Function Formula() As String
        Return Ufe.Formula(If(Value = BOOL.TRUE, "1", "0"))
    End Function
End Class

''' <summary>A shape data row's Type cell.</summary>
Public Class TypeValue
    Public Property Value As TypePropValue = TypePropValue.String
    Public ReadOnly Property Ufe As New UnitFormulaErr

    Friend Sub Read(formula As String, result As String)
        Ufe.Read(formula, result)
        Dim number As Integer
        If Integer.TryParse(Ufe.V, number) Then Value = CType(number, TypePropValue)
    End Sub

    Friend Function Formula() As String
        Return Ufe.Formula(CInt(Value).ToString(CultureInfo.InvariantCulture))
    End Function
End Class

''' <summary>A whole number cell (LangID).</summary>
Public Class IntValue
    Public Property Value As Integer
    Public ReadOnly Property Ufe As New UnitFormulaErr

    Friend Sub Read(formula As String, result As String)
        Ufe.Read(formula, result)
        Dim number As Double
        If Double.TryParse(Ufe.V, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Value = CInt(number)
    End Sub

    Friend Function Formula() As String
        Return Ufe.Formula(Value.ToString(CultureInfo.InvariantCulture))
    End Function
End Class

''' <summary>A shape data row's Calendar cell.</summary>
Public Class CalendarCell
    Public Property Value As CalendarValue = CalendarValue.Default
    Public ReadOnly Property Ufe As New UnitFormulaErr

    Friend Sub Read(formula As String, result As String)
        Ufe.Read(formula, result)
        Dim number As Integer
        If Integer.TryParse(Ufe.V, number) Then Value = CType(number, CalendarValue)
    End Sub

    Friend Function Formula() As String
        Return Ufe.Formula(CInt(Value).ToString(CultureInfo.InvariantCulture))
    End Function
End Class

''' <summary>A number cell; Double.MinValue when the cell is not set.</summary>
Public Class DoubleValue
    Public Property Value As Double = Double.MinValue
    Public ReadOnly Property Ufe As New UnitFormulaErr
End Class
