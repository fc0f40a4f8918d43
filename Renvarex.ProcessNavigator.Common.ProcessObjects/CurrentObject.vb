Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>Plans disappear</summary>
''' <remarks>Drill-down may result in Visio's CurrentObject property being set to a empty 
''' or un-initiated Element. When this happens, the Renvarex Shell is no longer able to infer context and 
''' accordingly grays-out plans. This class ensures that the correct shape is retained in context.</remarks>
Public Class CurrentObject

    Friend Sub New()
        Call Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Initialize_Renamed()
        ' A new instance reports trActivity before any object is assigned.
        ShapeType = ProcessNavigatorConstants.ShapeType.trActivity
    End Sub

    Private Sub Class_Terminate_Renamed()
        UnderlyingObject = Nothing

    End Sub
#Region "Private Fields"

    Private mShapeType As ProcessNavigatorConstants.ShapeType

    Private mUnderlyingObject As Object

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Type of the shape.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ShapeType() As ProcessNavigatorConstants.ShapeType
        Get
            Return mShapeType
        End Get
        Set(ByVal Value As ProcessNavigatorConstants.ShapeType)
            mShapeType = Value
        End Set
    End Property


    ''' <summary>
    ''' The underlying object of a ProcessNavigator Element.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Strongly typing this property results in drill-down Subroutines that fail to 
    ''' call the Shutdown subroutine for classmodules.</remarks>
    Public Property UnderlyingObject() As Object
        Get
            ' This returns Nothing until an object has been assigned.
            Return mUnderlyingObject
        End Get
        Set(ByVal Value As Object)
            ' Setting the object does not update ShapeType. Callers must keep the two
            ' properties in step.
            mUnderlyingObject = Value
        End Set
    End Property

#End Region


#Region "Private Constants"
    Private Const c_strModuleName As String = "CurrentObject"
#End Region

End Class
