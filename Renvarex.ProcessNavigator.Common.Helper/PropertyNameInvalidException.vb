''' <summary>
''' A shape data property name that Visio rejects (too long or with invalid characters).
''' </summary>
Public Class PropertyNameInvalidException
    Inherits ApplicationException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub

End Class
