Option Explicit On
Option Infer Off

Imports Microsoft.VisualBasic

''' <summary>
''' Holds only shared members; the private constructor keeps it from being instantiated.
''' </summary>
Public Class XPathHelper

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Generates an XPath node comparison against a specified search term. Returns the generated XPath expression.
    ''' </summary>
    ''' <param name="nodeName">The XPath to the node.</param>
    ''' <param name="searchTerm">The search term the node is being compared against.</param>
    ''' <param name="caseSensitive">Indicates whether the comparison should be case sensitive. If false the node is translated to lower-case, else the node name is used as given.</param>
    ''' <param name="equalityType">Indicates whether the comparison should find those elements equal or not equal to the specified search term.</param>
    ''' <returns>An XPath expression representing node comparison against a search term.</returns>
    ''' <remarks>This level of abstraction allows us to compare nodes using whatever method we want to in the future
    ''' without being concerned about all of the calling method.</remarks>
    Public Shared Function NodeToStringComparison(ByVal nodeName As String, ByVal searchTerm As String, Optional ByVal caseSensitive As Boolean = False, Optional ByVal equalityType As EqualityType = EqualityType.Equal) As String
        'If we are making this query case insensitive make sure the search term is all lowercase.
        If Not caseSensitive Then
            ' Lower-cases the term to match the translate() call on the node side. Only A to Z
            ' is folded, exactly as translate() does, so other letters keep their case on both sides.
            searchTerm = ToLowerAsciiOnly(searchTerm)
        End If
        Return WrapNodeInTranslateCaseFunction(nodeName, caseSensitive) & IIf(equalityType = EqualityType.Equal, "=", "!=") & WrapInputAsXPathSafeString(searchTerm)
    End Function

    Private Shared Function ToLowerAsciiOnly(ByVal value As String) As String
        Dim chars() As Char = value.ToCharArray()
        For i As Integer = 0 To chars.Length - 1
            If chars(i) >= "A"c AndAlso chars(i) <= "Z"c Then
                chars(i) = ChrW(AscW(chars(i)) + 32)
            End If
        Next
        Return New String(chars)
    End Function

    ''' <summary>
    ''' XPath 1.0 string literals have no escape for their own delimiter, so a term holding
    ''' quotes is rebuilt from pieces. O'Brien becomes concat('O',"'",'Brien'), and a term
    ''' without quotes is simply wrapped, so abc becomes 'abc'.
    ''' </summary>
    Private Shared Function WrapInputAsXPathSafeString(ByVal input As String) As String
        'XPath does not handle quotes within a string. Therefore you need to concatenate the string parts if a quote is found.
        Dim quoteList() As Char = {"'"c, """"c}
        Dim allStringParts As New ArrayList
        Dim beginLastFind As Integer = -1
        Dim quoteFind As Integer = -1
        'Detect if there are any occurances of a single or double quote in our search term.
        'If there is an occurance, then the search term should be a concatenation of the string split by the occurance
        'of a quote.
        Do
            'Need to increment forward to find any other quotes.
            quoteFind = input.IndexOfAny(quoteList, beginLastFind + 1)
            If quoteFind > -1 Then
                Dim stringPart As String = input.Substring(beginLastFind + 1, quoteFind - beginLastFind - 1)

                'Add the portion of the string before the quote.
                If Not String.IsNullOrEmpty(stringPart) Then
                    allStringParts.Add(String.Format("'{0}'", stringPart))
                End If
                'Add the quote.
                Dim foundQuote As Char = CType(input.Substring(quoteFind, 1), Char)
                'Need to swap the delimiters if we are using quotes.
                If foundQuote = "'"c Then
                    ' A single quote can only appear inside a double-quoted literal, and a
                    ' double quote only inside a single-quoted one.
                    allStringParts.Add(String.Format("""{0}""", foundQuote))
                Else
                    allStringParts.Add(String.Format("'{0}'", foundQuote))
                End If
                ' The next search starts just past this quote, so adjacent quotes each become
                ' their own piece.
                beginLastFind = quoteFind
            ElseIf beginLastFind > -1 Then
                Dim stringPart As String = input.Substring(beginLastFind + 1)
                'Add whatever is left at the end of the string.
                If Not String.IsNullOrEmpty(stringPart) Then
                    allStringParts.Add(String.Format("'{0}'", stringPart))
                End If
                ' Ends the loop once the text after the last quote has been added.
                beginLastFind = -1
            End If
        Loop While (beginLastFind > -1)

        If allStringParts.Count = 1 Then
            Return CStr(allStringParts(0))
        ElseIf allStringParts.Count > 0 Then
            Return String.Format("concat({0})", String.Join(",", CType(allStringParts.ToArray(GetType(String)), String())))
        Else
            Return String.Format("'{0}'", input)
        End If
    End Function

    Private Shared Function WrapNodeInTranslateCaseFunction(ByVal nodeName As String, ByVal caseSensitive As Boolean) As String
        If Not caseSensitive Then
            ' Only the node is translated here; the search term was already lower-cased by the
            ' caller.
            Return String.Format("translate({0},'ABCDEFGHIJKLMNOPQRSTUVWXYZ','abcdefghijklmnopqrstuvwxyz')", nodeName)
        Else
            Return nodeName
        End If
    End Function

    Public Enum EqualityType
        Equal = 0
        NotEqual = 1
    End Enum

End Class
