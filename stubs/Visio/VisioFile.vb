' Stands in for Microsoft Visio's interop library (Microsoft.Office.Interop.Visio): reading and writing drawings.

Friend NotInheritable Class VisioFile

    Public Shared Sub Load(ByVal doc As Document, ByVal fileName As String)
        Throw New NotSupportedException("Reading " & fileName & " is not done yet.")
    End Sub

    Public Shared Sub Save(ByVal doc As Document, ByVal fileName As String)
        Throw New NotSupportedException("Writing " & fileName & " is not done yet.")
    End Sub

End Class
