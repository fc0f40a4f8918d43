' Exposes a Visio interop Connects collection as the program's Connects abstraction. Each
' enumeration step or index read creates a new VisioConnect around the COM item. An out-of-range
' index surfaces as ArgumentOutOfRangeException instead of a COM error.
Option Strict On

Imports System.Runtime.InteropServices

Imports Renvarex.DataAccess.Extensions

Namespace Diagram.Implementations

  Friend NotInheritable Class VisioConnects
    Inherits Renvarex.DataAccess.Entities.Diagram.Connects

#Region "Initialization"

    Friend Sub New(connects As Microsoft.Office.Interop.Visio.Connects)
      Me._connects = connects
    End Sub

#End Region

    Private ReadOnly _connects As Microsoft.Office.Interop.Visio.Connects

    Public Overrides ReadOnly Property Count As Integer
      Get
        Return Me._connects.Count
      End Get
    End Property

    ''' <summary>
    ''' Both enumerators yield a fresh wrapper per COM item, so the generic and non-generic paths
    ''' return the same sequence.
    ''' </summary>
    Protected Overrides Iterator Function GetEnumerator() As IEnumerator(Of Renvarex.DataAccess.Entities.Diagram.Connect)
      For Each c As Microsoft.Office.Interop.Visio.Connect In Me._connects
        Yield New VisioConnect(c)
      Next
    End Function

    Protected Overrides Iterator Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator
      For Each c As Microsoft.Office.Interop.Visio.Connect In Me._connects
        Yield New VisioConnect(c)
      Next
    End Function

    Default Public Overrides ReadOnly Property Item(index As Integer) As Renvarex.DataAccess.Entities.Diagram.Connect
      Get
        Try
          ' The interop indexer takes a Short, so the index is narrowed with CShort. Only the
          ' matched COM error code is turned into ArgumentOutOfRangeException; other COM errors
          ' propagate unchanged.
          Return New VisioConnect(Me._connects.Item(CShort(index)))
        Catch e As COMException When e.ErrorCode = -2032465751
          Throw New ArgumentOutOfRangeException()
        End Try
      End Get
    End Property

  End Class

End Namespace
