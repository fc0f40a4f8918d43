' Stands in for the VBA project (VBIDE) that Visio's Document.VBProject gives: the ThisDocument component and
' its code module, held as lines in memory (a drawing's VBA is not written to its file here).

Public Class VBProject

    Public ReadOnly Property VBComponents As New VBComponents

End Class

Public Class VBComponents

    Private ReadOnly mComponents As New Dictionary(Of String, VBComponent)(StringComparer.OrdinalIgnoreCase) From {{"ThisDocument", New VBComponent}}

    Default Public ReadOnly Property Item(ByVal Index As Object) As VBComponent
        Get
            Return mComponents(CStr(Index))
        End Get
    End Property

End Class

Public Class VBComponent

    Public ReadOnly Property CodeModule As New CodeModule

End Class

Public Class CodeModule

    Private ReadOnly mLines As New List(Of String)

    Public ReadOnly Property CountOfLines As Integer
        Get
            Return mLines.Count
        End Get
    End Property

    ''' <summary>The lines before the first procedure.</summary>
    Public ReadOnly Property CountOfDeclarationLines As Integer
        Get
            Dim n As Integer = mLines.FindIndex(Function(l) System.Text.RegularExpressions.Regex.IsMatch(l, "^\s*(Public |Private |Friend )?(Sub|Function|Property) ", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
            Return If(n < 0, mLines.Count, n)
        End Get
    End Property

    Public ReadOnly Property Lines(ByVal StartLine As Integer, ByVal Count As Integer) As String
        Get
            Return String.Join(vbCrLf, mLines.Skip(StartLine - 1).Take(Count))
        End Get
    End Property

    Public Sub DeleteLines(ByVal StartLine As Integer, Optional ByVal Count As Integer = 1)
        mLines.RemoveRange(StartLine - 1, Count)
    End Sub

    Public Sub InsertLines(ByVal Line As Integer, ByVal Code As String)
        mLines.InsertRange(Math.Min(Line - 1, mLines.Count), Code.Split({vbCrLf, vbLf}, StringSplitOptions.None))
    End Sub

    Public Sub AddFromString(ByVal Code As String)
        InsertLines(CountOfDeclarationLines + 1, Code)
    End Sub

End Class
