Option Strict On
Option Explicit On 

Imports System.Text

''' <summary>
''' Holds output text in memory for the failure dialog's details box.
''' </summary>
Friend Class clsOutput

    Private mobjStringBuilder As StringBuilder

    Friend Sub New()
        mobjStringBuilder = New StringBuilder
    End Sub

    ' Add a line to the file
    Public Sub Output( _
        ByVal strOutput As String, _
        ByVal intNumberOfNewLines As Integer _
        )

        ' Append value
        mobjStringBuilder.Append(strOutput + GetNewLines(intNumberOfNewLines))

    End Sub

    ' Clear the file
    Public Sub Clear()
        mobjStringBuilder = New StringBuilder
    End Sub

    ' Get everything so far
    Public Function Read() As String
        Return mobjStringBuilder.ToString
    End Function

    ' Add a line to the file
    Private Function GetNewLines( _
        ByVal intNumberOfNewLines As Integer _
        ) As String

        Dim sbCR As New StringBuilder

        ' Zero or a negative count adds no line break, so Output then appends the text alone.
        If intNumberOfNewLines > 0 Then
            For intLine As Integer = 1 To intNumberOfNewLines
                sbCR.Append(Environment.NewLine)
            Next
        End If

        Return sbCR.ToString

    End Function

End Class
