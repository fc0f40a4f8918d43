#Region "Option Directives"
Option Explicit On
Option Strict On
Option Infer Off
#End Region

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.DataAccess.VisioFileInterface
Imports Microsoft.Office.Interop

Partial Public Class E2EDiagramPage
  Inherits PageBase
  Private mobjE2EDiagram As E2EDiagram
  Private mcolChartElements As Collection
  Private mencDuplicateUniqueIDCheck As Encyclopaedia
  ''' <summary>
  ''' Maps that caused errors while being processed.
  ''' </summary>
  Private mencDuffMaps As Encyclopaedia
  Private mstrUniqueID As String
  Friend Sub New(ByRef pagArg As Visio.Page, ByRef E2EDiagramArg As ProcessObjects.E2EDiagram)
    MyBase.New(pagArg, E2EDiagramArg)
    mobjE2EDiagram = E2EDiagramArg
    mcolChartElements = New Collection
    mencDuplicateUniqueIDCheck = New Encyclopaedia
    mencDuffMaps = New Encyclopaedia
  End Sub

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
  Public Overrides ReadOnly Property HTMLURL() As String
    Get
    End Get
  End Property
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

  Friend Overrides Sub LoadPropertiesFromVDX(ByVal visioFileInterface As VisioFileInterface)
  End Sub

  Public Overrides ReadOnly Property GlobalUniqueID() As String
    Get
      'The filename of this file will be produced from the fullName
      Dim strFileName As String = GetPNFileName(Me.GetFullName).ToUpper
      Return strFileName & "!" & Me.UniqueID
    End Get
  End Property

#Region " properties "
  Public Overrides Property UniqueID() As String
    Get
      If Source Is Nothing Then
        Return mstrUniqueID
      Else
        Return Source.PageSheet.UniqueID(1)
      End If
    End Get
    Set(ByVal value As String)
      mstrUniqueID = value
    End Set
  End Property

#End Region

  Public Overrides Sub LayoutShapes()
  End Sub

  Protected Overrides Sub AddPNMetaTags(ByVal strHTMLMapName As String, ByVal lngMetaTagOptions As ProcessNavigatorConstants.enumHTMLMetaTagOptions)
  End Sub

  Protected Overrides Sub OrderShapesForHTML()
  End Sub

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
  Protected Friend Overrides Function ShapeUpdateHyperlinks(ByRef shpObj As Shape, ByVal blnConvertHyperlinkCircleLinks As Boolean) As Boolean
  End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

  Public Overrides ReadOnly Iterator Property AllElements As IEnumerable(Of ElementBase)
    Get
    End Get
  End Property

  Public Sub AddTitle()
    VisioSupport.DropShape(Me.Source, ProcessNavigatorSupport.E2EDiagramStencilFileName, "Chart Title", 0, 0)
  End Sub
End Class
