Option Strict On

Namespace Diagram.Implementations

  ''' <summary>
  ''' Wraps one Visio connect: the shape it runs from, the part of it, and the shape it runs to.
  ''' </summary>
  Friend NotInheritable Class VisioConnect
    Inherits Renvarex.DataAccess.Entities.Diagram.Connect

#Region "Initialization"

    Friend Sub New(connect As Microsoft.Office.Interop.Visio.Connect)
      Me._connect = connect
    End Sub

#End Region

    Private ReadOnly _connect As Microsoft.Office.Interop.Visio.Connect

    Public Overrides ReadOnly Property FromPart As Renvarex.DataAccess.Entities.Diagram.FromParts
      Get
        Return CType(Me._connect.FromPart, Renvarex.DataAccess.Entities.Diagram.FromParts)
      End Get
    End Property

    Public Overrides ReadOnly Property FromSheet As Renvarex.DataAccess.Entities.Diagram.Shape
      Get
        Return New VisioShape(Me._connect.FromSheet)
      End Get
    End Property

    Public Overrides ReadOnly Property ToSheet As Renvarex.DataAccess.Entities.Diagram.Shape
      Get
        Return New VisioShape(Me._connect.ToSheet)
      End Get
    End Property

  End Class

End Namespace
