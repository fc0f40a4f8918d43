Imports System.IO

''' <summary>
''' Path helpers shared by the parts that read the Process Navigator files.
''' </summary>
Public Module CommonCode
    ''' <summary>
    ''' Joins two path pieces with exactly one separator between them. Unlike Path.Combine, a second
    ''' piece that starts with a separator is appended, not taken as a root.
    ''' </summary>
    ''' <param name="path1">The leading path.</param>
    ''' <param name="path2">The path to append.</param>
    Public Function PathConcat(ByVal path1 As String, ByVal path2 As String) As String
        Dim separators() As Char = {"\"c, "/"c}
        Return path1.TrimEnd(separators) & Path.DirectorySeparatorChar & path2.TrimStart(separators)
    End Function
End Module
