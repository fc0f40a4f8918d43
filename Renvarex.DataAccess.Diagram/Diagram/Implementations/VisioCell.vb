' Adapts one Visio interop Cell to the program's Cell abstraction by passing each read straight to
' the COM object. Unit codes and rounding flags are handed over as their numeric enum values, so
' those enum members must line up with the values Visio expects. RowName turns one specific COM
' error into Nothing.
Option Strict On

Imports System.Runtime.InteropServices

Imports Renvarex.DataAccess.Extensions

Namespace Diagram.Implementations

  Friend NotInheritable Class VisioCell
    Inherits Renvarex.DataAccess.Entities.Diagram.Cell

#Region "Initialization"

    Friend Sub New(cell As Microsoft.Office.Interop.Visio.Cell)
      Me._cell = cell
    End Sub

#End Region

    Private ReadOnly _cell As Microsoft.Office.Interop.Visio.Cell

    Public Overrides ReadOnly Property Formula As String
      Get
        Return Me._cell.Formula
      End Get
    End Property
    ''' <summary>
    ''' FormulaForce sets the formula even on a cell whose formula is guarded, where a plain Formula
    ''' assignment would be refused.
    ''' </summary>
    Public Overrides Sub SetFormula(formula As String, value As String)
      Me._cell.FormulaForce = formula
    End Sub
    Public Overrides ReadOnly Property Name As String
      Get
        Return Me._cell.Name
      End Get
    End Property

    Default Public Overrides ReadOnly Property Result(unitCode As Renvarex.DataAccess.Entities.Diagram.UnitCodes) As Double
      Get
        ' The interop Result takes its units as a Variant, so the enum is boxed with CObj.
        Return Me._cell.Result(CObj(unitCode))
      End Get
    End Property
    Public Overrides ReadOnly Property ResultInt(unitCode As Renvarex.DataAccess.Entities.Diagram.UnitCodes, roundBehavior As Renvarex.DataAccess.Entities.Diagram.RoundFlags) As Integer
      Get
        ' Visio takes the rounding flag as a Short, so the enum is narrowed with CShort.
        Return Me._cell.ResultInt(CObj(unitCode), CShort(roundBehavior))
      End Get
    End Property
    Public Overrides ReadOnly Property ResultStr(unitsName As String) As String
      Get
        Return Me._cell.ResultStr(CObj(unitsName))
      End Get
    End Property

    Public Overrides ReadOnly Property Row As Short
      Get
        Return Me._cell.Row
      End Get
    End Property
    Public Overrides ReadOnly Property RowName As String
      Get
        ' For that one COM error code the getter falls through and returns Nothing. Any other COM
        ' failure propagates to the caller.
        Try
          Return Me._cell.RowName
        Catch e As COMException When e.ErrorCode = -2032466641
        End Try
        Return Nothing
      End Get
    End Property

  End Class

End Namespace
