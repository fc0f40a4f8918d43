' Stand-in for Aspose.Words.License (Aspose is paid and not served). It accepts a licence and
' changes nothing: this stand-in has no evaluation limits to lift.
Imports System.IO

Public Class License

    Public Sub SetLicense(licenseName As String)
    End Sub

    Public Sub SetLicense(stream As Stream)
    End Sub

End Class
