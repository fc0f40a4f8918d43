Option Strict On

Namespace Diagram.Implementations

  ''' <summary>
  ''' Wraps one Visio master.
  ''' </summary>
  Friend NotInheritable Class VisioMaster
    Inherits Renvarex.DataAccess.Entities.Diagram.Master

#Region "Initialization"

    Friend Sub New(master As Microsoft.Office.Interop.Visio.Master)
      Me._master = master
    End Sub

#End Region

    ''' <summary>
    ''' The wrapped Visio master; each member below reads or writes straight through to it, so this
    ''' wrapper keeps no copy of any value.
    ''' </summary>
    Private ReadOnly _master As Microsoft.Office.Interop.Visio.Master

    Public Overrides Property Name As String
      Get
        Return Me._master.Name
      End Get
      Set(value As String)
        Me._master.Name = value
      End Set
    End Property

    ''' <summary>
    ''' Name and NameU are forwarded separately; the setter of one does not touch the other here.
    ''' </summary>
    Public Overrides Property NameU As String
      Get
        Return Me._master.NameU
      End Get
      Set(value As String)
        Me._master.NameU = value
      End Set
    End Property

    Public Overrides ReadOnly Property Shapes As Renvarex.DataAccess.Entities.Diagram.Shapes
      Get
        ' A new VisioShapes wrapper around the master's shapes is built on every read rather than
        ' cached.
        Return New VisioShapes(Me._master.Shapes)
      End Get
    End Property

  End Class

End Namespace
