' Gives the page collection typed access: Add admits only E2EDiagramPage objects, and both
' indexers cast what PagesBase returns, by position or by key, back to E2EDiagramPage.
Imports Renvarex.ProcessNavigator.Common.Helper
Public Class E2EDiagramPages : Inherits PagesBase

    ''' <summary>
    ''' Typed Add, so only E2EDiagramPage objects enter through this class. PagesBase
    ''' normalises the key.
    ''' </summary>
    Public Overloads Sub Add(objE2EDiagramPage As E2EDiagramPage, strKey As String)
        MyBase.Add(objE2EDiagramPage, strKey)
    End Sub
    Default Public Overloads ReadOnly Property Item(intIndex As Integer) As E2EDiagramPage
        Get
            ' DirectCast throws if PagesBase holds another type here; a Nothing item comes back as
            ' Nothing.
            Dim result As E2EDiagramPage = DirectCast(MyBase.Item(intIndex), E2EDiagramPage)
            Return result
        End Get
    End Property
    Default Public Overloads ReadOnly Property Item(strKey As String) As E2EDiagramPage
        Get
            ' The same cast rule holds for the keyed lookup.
            Dim result As E2EDiagramPage = DirectCast(MyBase.Item(strKey), E2EDiagramPage)
            Return result
        End Get
    End Property
End Class
