' Exposes a Visio interop Shapes collection as the program's Shapes abstraction, with each access
' producing a new VisioShape around the COM shape. Lookups differ in how they report failure. The
' integer indexer maps two COM error codes to ArgumentOutOfRangeException, and the GUID and ID
' lookups return Nothing for one of those codes. The name lookups let every COM error propagate.
Option Strict On

Imports System.Runtime.InteropServices

Imports Renvarex.DataAccess.Extensions

Namespace Diagram.Implementations

  Friend NotInheritable Class VisioShapes
    Inherits Renvarex.DataAccess.Entities.Diagram.Shapes

#Region "Initialization"

    Friend Sub New(shapes As Microsoft.Office.Interop.Visio.Shapes)
      Me._shapes = shapes
    End Sub

#End Region

    Private ReadOnly _shapes As Microsoft.Office.Interop.Visio.Shapes

    Public Overrides ReadOnly Property Count As Integer
      Get
        Return Me._shapes.Count
      End Get
    End Property

    Protected Overrides Iterator Function GetEnumerator() As IEnumerator(Of Renvarex.DataAccess.Entities.Diagram.Shape)
      For Each s As Microsoft.Office.Interop.Visio.Shape In Me._shapes
        Yield New VisioShape(s)
      Next
    End Function

    Protected Overrides Iterator Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator
      For Each s As Microsoft.Office.Interop.Visio.Shape In Me._shapes
        Yield New VisioShape(s)
      Next
    End Function

    Default Public Overrides ReadOnly Property Item(index As Integer) As Renvarex.DataAccess.Entities.Diagram.Shape
      Get
        Try
          ' Either of the two COM codes becomes ArgumentOutOfRangeException, so callers never
          ' receive the raw COM error for those two cases.
          Return New VisioShape(Me._shapes.Item(index))
        Catch e As COMException When e.ErrorCode = -2032465756 _
                                  OrElse e.ErrorCode = -2032465751
          Throw New ArgumentOutOfRangeException()
        End Try
      End Get
    End Property
    Default Public Overrides ReadOnly Property Item(uniqueID As System.Guid) As Renvarex.DataAccess.Entities.Diagram.Shape
      Get
        Try
          ' Format "B" writes the GUID in braces, for example
          ' {00000000-0000-0000-0000-000000000000}, which is the string form passed to the Visio
          ' lookup. The caught COM code yields Nothing, although the integer indexer raises an
          ' exception for that same code.
          Return New VisioShape(Me._shapes.Item(uniqueID.ToString("B")))
        Catch e As COMException When e.ErrorCode = -2032465756
          Return Nothing
        End Try
      End Get
    End Property
    Default Public Overrides ReadOnly Property Item(name As String) As Renvarex.DataAccess.Entities.Diagram.Shape
      Get
        ' The name is boxed to Variant, and there is no Catch here, so any COM error from a bad
        ' name reaches the caller.
        Return New VisioShape(Me._shapes.Item(CObj(name)))
      End Get
    End Property
    Public Overrides ReadOnly Property ItemFromID(id As Integer) As Renvarex.DataAccess.Entities.Diagram.Shape
      Get
        Try
          ' The caught COM code is returned as Nothing, matching the GUID lookup rather than the
          ' integer indexer.
          Return New VisioShape(Me._shapes.ItemFromID(id))
        Catch e As COMException When e.ErrorCode = -2032465756
          Return Nothing
        End Try
      End Get
    End Property
    Public Overrides ReadOnly Property ItemU(nameU As String) As Renvarex.DataAccess.Entities.Diagram.Shape
      Get
        ' Like the name indexer, this has no Catch, so COM errors from an unknown NameU propagate.
        Return New VisioShape(Me._shapes.ItemU(CObj(nameU)))
      End Get
    End Property

  End Class

End Namespace
