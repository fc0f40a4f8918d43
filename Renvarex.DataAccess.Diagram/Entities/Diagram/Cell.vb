' Abstract cell whose two helpers turn a plain string or Boolean into the formula and value pair
' passed to SetFormula.
Namespace Entities.Diagram
Public MustInherit Class Cell
    Default Public MustOverride ReadOnly Property ResultStr(unitsName As String) As String
    Public MustOverride ReadOnly Property Result(unitCode As UnitCodes) As Double
    Public MustOverride ReadOnly Property ResultInt(unitCode As UnitCodes, roundBehavior As RoundFlags) As Integer
    Public MustOverride ReadOnly Property Formula As String
    Public MustOverride ReadOnly Property Name As String
    Public MustOverride ReadOnly Property RowName As String
    Public MustOverride Sub SetFormula(formula As String, value As String)
    Public MustOverride ReadOnly Property Row As Short

    Public Sub SetValueAsString(value As String)
        ' All Strings must be transmitted with explicit encoding around the value, 
        ' e.g. "Aspose ""Simplifies"" Document Management", is NOT allowed.
        SetFormula(String.Format("""{0}""", value.Replace("""", """""")), value)
    End Sub

    Public Sub SetValueAsBoolean(value As Boolean)
        ' True gives formula "TRUE" and value "1"; False gives "FALSE" and "0".
        SetFormula(value.ToString().ToUpper(), If(value, "1", "0"))
    End Sub

End Class
End Namespace
