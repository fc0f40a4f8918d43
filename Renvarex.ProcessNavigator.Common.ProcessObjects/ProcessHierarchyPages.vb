' Typed layer over PagesBase for ProcessHierarchyPage objects, adding no logic of its own. Keys
' are still normalised by PagesBase. The indexers DirectCast stored pages, so a different page
' type added through the inherited base Add throws InvalidCastException when read.
Imports Renvarex.ProcessNavigator.Common.Helper
Public Class ProcessHierarchyPages : Inherits PagesBase

    Public Overloads Sub Add(objProcessHierarchyPage As ProcessHierarchyPage, strKey As String)
        MyBase.Add(objProcessHierarchyPage, strKey)
    End Sub
    Default Public Overloads ReadOnly Property Item(intIndex As Integer) As ProcessHierarchyPage
        Get
            Dim result As ProcessHierarchyPage = DirectCast(MyBase.Item(intIndex), ProcessHierarchyPage)
            Return result
        End Get
    End Property
    Default Public Overloads ReadOnly Property Item(strKey As String) As ProcessHierarchyPage
        Get
            Dim result As ProcessHierarchyPage = DirectCast(MyBase.Item(strKey), ProcessHierarchyPage)
            Return result
        End Get
    End Property
End Class
