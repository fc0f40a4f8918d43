Imports System.IO
Imports System.Runtime.Serialization.Json
Imports System.Text

Public Module System_String_Extensions
    ''' <summary>
    ''' Provides a default value if the expression is null.
    ''' </summary>
    ''' <param name="input">The string to test.</param>
    ''' <param name="defaultValue">The default value to return if the input is null.</param>
    ''' <returns>The input string if not null, otherwise the default string provided by the defaultValue argument.</returns>
    ''' <remarks>This subroutine allows a Coalesce like function for Strings inside of <see cref="System.Xml.XPath.XPathNavigator.Evaluate"/> queries.</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function WithDefault(ByVal input As String, Optional defaultValue As String = "") As String
        Dim result As String
        ' Only Nothing is replaced; an empty string is returned as it is.
        If input IsNot Nothing Then
            result = input
        Else
            result = defaultValue
        End If
        Return result
    End Function
    ''' <summary>
    ''' Ensures that the specified String is a suffix of the input.
    ''' </summary>
    ''' <param name="trailing">The trailing string we wish to ensure is the suffix of the input.</param>
    ''' <param name="input">The input String to process.</param>
    ''' <param name="comparisonType">An optional argument to control how we compare the input for trailing strings.</param>
    ''' <returns>The input String which ends with the specified String.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function EnsureTrailingString(ByVal input As String, ByVal trailing As String, Optional comparisonType As StringComparison = StringComparison.Ordinal) As String
        Dim output As String
        ' The comparison is ordinal by default, so "Dir/" with "/" is unchanged and "Dir" becomes
        ' "Dir/". A Nothing input throws.
        If Not input.EndsWith(trailing, comparisonType) Then
            output = input & trailing
        Else
            output = input
        End If
        Return output
    End Function
    ''' <summary>
    ''' Replaces the starting substring, if it exists, with the new value, returning a new string.
    ''' </summary>
    ''' <param name="oldValue">The old starting substring.</param>
    ''' <param name="newValue">The new substring.</param>
    ''' <param name="input">The input string.</param>
    ''' <param name="comparisonType">The comparison string to use.</param>
    ''' <returns>The original string with the starting substring replaced if it existed.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ReplaceStart(ByVal input As String, ByVal oldValue As String, ByVal newValue As String, Optional comparisonType As StringComparison = StringComparison.Ordinal) As String
        Dim output As String
        ' Only a single leading occurrence is replaced, and later occurrences are left alone.
        ' "\\srv\share\a" with "\\srv\share" and "Z:" gives "Z:\a".
        If input.StartsWith(oldValue, comparisonType) Then
            output = newValue & input.Substring(oldValue.Length)
        Else
            output = input
        End If

        Return output
    End Function
    ''' <summary>
    ''' Deserializes the JSON string back into an entity of the specified type.
    ''' </summary>
    ''' <typeparam name="T">The entity type.</typeparam>
    ''' <param name="json">The JSON string.</param>
    ''' <returns>The decoded entity.</returns>
    ''' <remarks>The entity must have the DataContract attribute.</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ObjectFromJsonAs(Of T)(ByVal json As String) As T
        ' UTF-8 matches the encoding ToJson writes with, so JSON produced there reads back here.
        Using stream As New MemoryStream(Encoding.UTF8.GetBytes(json))
            Dim serializer As New DataContractJsonSerializer(GetType(T))

            Return CType(serializer.ReadObject(stream), T)
        End Using
    End Function
    ''' <summary>
    ''' Determines whether a string contains the specified substring.
    ''' </summary>
    ''' <param name="input">The <see cref="String" /> to check.</param>
    ''' <param name="value">The substring to find within <paramref name="input" />.</param>
    ''' <param name="comparision">Specifies the culture, case, and sort rules used by this method.</param>
    ''' <returns>
    '''   <c>true</c> if <paramref name="value" /> occurs within <paramref name="input" />; otherwise, <c>false</c>.</returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Contains(input As [String], value As [String], comparision As [StringComparison]) As Boolean
        ' String.Contains takes one argument, so this extension is only chosen when a comparison
        ' is passed.
        Return input.IndexOf(value, comparision) > -1
    End Function
    ''' <summary>
    ''' Replaces all occurrences of a specified string with another specified string.
    ''' </summary>
    ''' <param name="input">The <see cref="String" /> to make replacements on.</param>
    ''' <param name="find">The <see cref="String" /> to find.</param>
    ''' <param name="replaceWith">The <see cref="String" /> to replace <paramref name="find" /> with.</param>
    ''' <param name="comparison">Specifies the culture, case, and sort rules used by this method.</param>
    ''' <returns>A <see cref="String" /> that is equivilant to this instance except all the strings
    ''' specified by <paramref name="find" /> have been replaced with <paramref name="replaceWith" />.</returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReplaceEx([input] As String, find As String, replaceWith As String, comparison As StringComparison) As String
        'compile results here.  Uses a StringBuilder to reduce string
        'fragmentation.
        Dim result As String = [input]
        Dim substringPosition As Integer = 0
        Do
            ' The search resumes after the inserted text, so a replacement that contains the
            ' search text is not matched again. Replacing "x" with "xx" ignoring case turns "aXa"
            ' into "axxa".
            substringPosition = result.IndexOf(find, substringPosition, comparison)
            If substringPosition > -1 Then
                Dim replacedText As New StringBuilder()
                replacedText.Append(result.Substring(0, substringPosition))
                replacedText.Append(replaceWith)
                replacedText.Append(result.Substring(substringPosition + find.Length))
                result = replacedText.ToString()
                ' A Nothing replacement inserts nothing and advances the position by zero.
                substringPosition = substringPosition + (If(replaceWith, String.Empty)).Length
            End If
        Loop While substringPosition > -1
        Return result
    End Function
End Module
