' Typed layer over PagesBase for PlanningChartPage objects that adds no logic of its own. The
' indexers DirectCast the stored PageBase, so a different page type added through the inherited
' base Add would throw InvalidCastException when read, while Nothing passes through.
Imports Renvarex.ProcessNavigator.Common.Helper
Public Class PlanningChartPages : Inherits PagesBase

    Public Overloads Sub Add(objPlanningChartPage As PlanningChartPage, strKey As String)
        MyBase.Add(objPlanningChartPage, strKey)
    End Sub
    Default Public Overloads ReadOnly Property Item(intIndex As Integer) As PlanningChartPage
        Get
            Dim result As PlanningChartPage = DirectCast(MyBase.Item(intIndex), PlanningChartPage)
            Return result
        End Get
    End Property
    Default Public Overloads ReadOnly Property Item(strKey As String) As PlanningChartPage
        Get
            Dim result As PlanningChartPage = DirectCast(MyBase.Item(strKey), PlanningChartPage)
            Return result
        End Get
    End Property
End Class
