Option Strict On

Namespace Diagram.Implementations

  ''' <summary>
  ''' Wraps one row of a Visio shape section.
  ''' </summary>
  Friend NotInheritable Class VisioRow
    Inherits Renvarex.DataAccess.Entities.Diagram.Row

#Region "Initialization"

    Friend Sub New(row As Microsoft.Office.Interop.Visio.Row)
      Me._row = row
    End Sub

#End Region

    ''' <summary>
    ''' The wrapped Visio row; Cell, Shape and ContainingSection each return a fresh wrapper on
    ''' every read.
    ''' </summary>
    Private ReadOnly _row As Microsoft.Office.Interop.Visio.Row

    Default Public Overrides ReadOnly Property Cell(index As Renvarex.DataAccess.Entities.Diagram.CellIndices) As Renvarex.DataAccess.Entities.Diagram.Cell
      Get
        ' The CellIndices value goes to Visio unchanged; since CustPropsValue, UserValue and
        ' GeomNoFill are all 0, the cell meant depends on which section this row lies in.
        Return New VisioCell(Me._row.Cell(index))
      End Get
    End Property

    Public Overrides ReadOnly Property Index As Short
      Get
        Return Me._row.Index
      End Get
    End Property

    Public Overrides ReadOnly Property Name As String
      Get
        Return Me._row.Name
      End Get
    End Property

    Public Overrides ReadOnly Property Shape As Renvarex.DataAccess.Entities.Diagram.Shape
      Get
        ' Lets a caller walk back from a row to its shape and, below, to its section.
        Return New VisioShape(Me._row.Shape)
      End Get
    End Property

    Public Overrides ReadOnly Property ContainingSection As Renvarex.DataAccess.Entities.Diagram.Section
      Get
        Return New VisioSection(Me._row.ContainingSection)
      End Get
    End Property

  End Class

End Namespace
