Imports Microsoft.Office.Interop
Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' Class to track approval locks.
''' </summary>
''' <remarks></remarks>
Partial Public Class ApprovalLock
    Inherits ShapeBase
    ''' <summary>
    ''' The containing page, used as the prefix of GlobalUniqueID and as the source of the parent
    ''' map.
    ''' </summary>
    Private mobjContainingMapPage As MapPage
    Private mobjParentMap As Map

    ''' <summary>
    ''' objContainingMapPage must not be Nothing, because its ParentMap is read here and cached, so
    ''' ParentMap keeps the map the page had at construction.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Visio.Shape, ByVal objContainingMapPage As MapPage, ByVal blnEnableUpgrade As Boolean)
    MyBase.New(shpArg, objContainingMapPage)

    mobjContainingMapPage = objContainingMapPage
    mobjParentMap = objContainingMapPage.ParentMap
  End Sub

  ''' <summary>
  ''' Joins the page's global ID and this shape's UniqueID with "!"; for a page ID "P1" and a shape
  ''' ID "7" the result is "P1!7".
  ''' </summary>
  Public Overrides ReadOnly Property GlobalUniqueID As String
    Get
      Dim sb As New Text.StringBuilder
      sb.Append(MapPage.GlobalUniqueID)
      sb.Append("!")
      sb.Append(UniqueID)
      Return sb.ToString
    End Get
  End Property

  Public ReadOnly Property MapPage As MapPage
    Get
      Return mobjContainingMapPage
    End Get
  End Property

  Public ReadOnly Property ParentMap As Map
    Get
      Return mobjParentMap
    End Get
  End Property

  ''' <summary>
  ''' Does nothing when there is no underlying Visio shape.
  ''' </summary>
  Public Sub BringToFront()
    If Not Source Is Nothing Then
      Source.BringToFront()
    End If
  End Sub

  Public Sub Delete()
    Dim shp As Visio.Shape = Me.Source
    VisioSupport.DeleteShape(shp)
  End Sub

End Class
