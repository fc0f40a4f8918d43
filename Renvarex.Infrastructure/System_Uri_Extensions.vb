Public Module System_Uri_Extensions
    ''' <summary>
    ''' Appends a relative path to the URI, making sure exactly one separator joins them.
    ''' </summary>
    ''' <param name="input">The base URI.</param>
    ''' <param name="path">The path to append.</param>
    ''' <returns>A new URI made of the base URI followed by the path.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function AppendPath(ByVal input As Uri, ByVal path As String) As Uri
        Return New Uri(input.ToString().EnsureTrailingString("/") & path.TrimStart("/"c))
    End Function
End Module
