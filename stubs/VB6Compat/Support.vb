' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support (VB6.Format): VB6 date formats on top of
' Microsoft.VisualBasic.Strings.Format.
Imports System.Text

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ''' <summary>
        ''' Formats Expression with a VB6 format string. In a VB6 date format "m" is the month unless it follows an
        ''' hour (then the minute), "n" is the minute; other expressions format as Strings.Format does.
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Not TypeOf Expression Is Date Then Return Strings.Format(Expression, Style)
            Dim l_objResult As New StringBuilder
            Dim l_blnAfterHour As Boolean = False
            Dim l_intPos As Integer = 0
            Do While l_intPos < Style.Length
                Dim l_chrThis As Char = Style(l_intPos)
                Dim l_intRun As Integer = 1
                Do While l_intPos + l_intRun < Style.Length AndAlso Char.ToLowerInvariant(Style(l_intPos + l_intRun)) = Char.ToLowerInvariant(l_chrThis)
                    l_intRun += 1
                Loop
                Dim l_strRun As String = Style.Substring(l_intPos, l_intRun)
                Select Case Char.ToLowerInvariant(l_chrThis)
                    Case "m"c
                        l_objResult.Append(If(l_blnAfterHour AndAlso l_intRun <= 2, New String("m"c, l_intRun), New String("M"c, l_intRun)))
                    Case "n"c
                        l_objResult.Append(New String("m"c, Math.Min(l_intRun, 2)))
                    ' A run of "y" goes to .NET unchanged, so a lone "y" gives the year without
                    ' century, where VB6.Format gives the day of the year.
                    Case "y"c, "d"c, "s"c
                        l_objResult.Append(l_strRun.ToLowerInvariant())
                    ' Hours always use the 24-hour clock here, and "AM/PM" is escaped below as
                    ' literal text; VB6.Format switches to a 12-hour clock and writes AM or PM.
                    Case "h"c
                        l_objResult.Append(New String("H"c, Math.Min(l_intRun, 2)))
                        l_blnAfterHour = True
                    Case "\"c
                        l_objResult.Append(Style.Substring(l_intPos, Math.Min(2, Style.Length - l_intPos)))
                        l_intRun = Math.Min(2, Style.Length - l_intPos)
                    Case Else
                        For Each l_chrLiteral As Char In l_strRun
                            l_objResult.Append("\"c).Append(l_chrLiteral)
                        Next
                End Select
                If Char.ToLowerInvariant(l_chrThis) <> "h"c AndAlso Char.IsLetter(l_chrThis) Then l_blnAfterHour = False
                l_intPos += l_intRun
            Loop
            Return CDate(Expression).ToString(l_objResult.ToString())
        End Function

    End Module

End Namespace
