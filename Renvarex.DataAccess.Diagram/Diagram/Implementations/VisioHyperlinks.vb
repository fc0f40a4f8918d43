' Exposes a Visio interop Hyperlinks collection as the program's Hyperlinks abstraction. Each
' enumeration step or index read creates a new VisioHyperlink around the COM item. A bad index
' surfaces as ArgumentOutOfRangeException rather than as a COM error.
Option Strict On

Imports System.Runtime.InteropServices

Imports Renvarex.DataAccess.Extensions

Namespace Diagram.Implementations

  Friend NotInheritable Class VisioHyperlinks
    Inherits Renvarex.DataAccess.Entities.Diagram.Hyperlinks

#Region "Initialization"

    Friend Sub New(hyperlinks As Microsoft.Office.Interop.Visio.Hyperlinks)
      Me._hyperlinks = hyperlinks
    End Sub

#End Region

    Private ReadOnly _hyperlinks As Microsoft.Office.Interop.Visio.Hyperlinks

    Public Overrides ReadOnly Property Count As Integer
      Get
        Return Me._hyperlinks.Count
      End Get
    End Property

    ''' <summary>
    ''' Each COM hyperlink is wrapped as it is reached, with no caching. The non-generic enumerator
    ''' below repeats the same loop.
    ''' </summary>
    Protected Overrides Iterator Function GetEnumerator() As IEnumerator(Of Renvarex.DataAccess.Entities.Diagram.Hyperlink)
      For Each link As Microsoft.Office.Interop.Visio.Hyperlink In Me._hyperlinks
        Yield New VisioHyperlink(link)
      Next
    End Function

    Protected Overrides Iterator Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator
      For Each link As Microsoft.Office.Interop.Visio.Hyperlink In Me._hyperlinks
        Yield New VisioHyperlink(link)
      Next
    End Function

    Default Public Overrides ReadOnly Property Item(index As Integer) As Renvarex.DataAccess.Entities.Diagram.Hyperlink
      Get
        Try
          ' This interop indexer takes a Variant, so the index is boxed with CObj. Only the one
          ' COM error code is mapped to ArgumentOutOfRangeException; anything else propagates.
          Return New VisioHyperlink(Me._hyperlinks.Item(CObj(index)))
        Catch e As COMException When e.ErrorCode = -2032465751
          Throw New ArgumentOutOfRangeException()
        End Try
      End Get
    End Property

  End Class

End Namespace
