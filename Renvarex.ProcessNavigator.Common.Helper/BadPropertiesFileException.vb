''' <summary>
''' A Properties.xml downloaded from the server that does not load as a Process Navigator file.
''' </summary>
Public Class BadPropertiesFileException
    Inherits ApplicationException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub

    Public Sub New(ByVal strMessage As String, ByVal objInnerException As Exception)
        MyBase.New(strMessage, objInnerException)
    End Sub

End Class
