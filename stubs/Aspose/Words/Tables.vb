' Stand-in for Aspose.Words.Tables.Table, RowCollection, Row and RowFormat (Aspose is paid and not
' served): a table of the Open XML document and its rows.
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Tables

    Public Class Table

        Friend ReadOnly Element As W.Table

        Friend Sub New(element As W.Table)
            Me.Element = element
        End Sub

        Public ReadOnly Property Rows As RowCollection
            Get
                Return New RowCollection(Element)
            End Get
        End Property

        Public ReadOnly Property FirstRow As Row
            Get
                Dim row As W.TableRow = Element.Elements(Of W.TableRow)().FirstOrDefault()
                Return If(row Is Nothing, Nothing, New Row(row))
            End Get
        End Property

        Public ReadOnly Property LastRow As Row
            Get
                Dim row As W.TableRow = Element.Elements(Of W.TableRow)().LastOrDefault()
                Return If(row Is Nothing, Nothing, New Row(row))
            End Get
        End Property

    End Class

    Public Class RowCollection

        Private ReadOnly _table As W.Table

        Friend Sub New(table As W.Table)
            _table = table
        End Sub

        ''' <summary>
        ''' In Aspose.Words a negative index counts from the end, with -1 as the last row, and an
        ''' index past either end gives Nothing. Here ElementAt throws ArgumentOutOfRangeException
        ''' in both cases.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return New Row(_table.Elements(Of W.TableRow)().ElementAt(index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _table.Elements(Of W.TableRow)().Count()
            End Get
        End Property

        ''' <summary>The row's index in the table, or -1.</summary>
        Public Function IndexOf(row As Row) As Integer
            Dim index As Integer = 0
            For Each element As W.TableRow In _table.Elements(Of W.TableRow)()
                If row IsNot Nothing AndAlso element Is row.Element Then Return index
                index += 1
            Next
            Return -1
        End Function

    End Class

    Public Class Row

        Friend ReadOnly Element As W.TableRow

        Friend Sub New(element As W.TableRow)
            Me.Element = element
        End Sub

        Public ReadOnly Property RowFormat As RowFormat
            Get
                Return New RowFormat(Element)
            End Get
        End Property

        Public Sub Remove()
            Element.Remove()
        End Sub

    End Class

    Public Class RowFormat

        Private ReadOnly _row As W.TableRow

        Friend Sub New(row As W.TableRow)
            _row = row
        End Sub

        ''' <summary>Whether the row repeats as the table's heading on each page.</summary>
        Public Property HeadingFormat As Boolean
            Get
                Return _row.TableRowProperties IsNot Nothing AndAlso _row.TableRowProperties.GetFirstChild(Of W.TableHeader)() IsNot Nothing
            End Get
            Set(value As Boolean)
                If _row.TableRowProperties Is Nothing Then _row.PrependChild(New W.TableRowProperties())
                Dim header As W.TableHeader = _row.TableRowProperties.GetFirstChild(Of W.TableHeader)()
                If value AndAlso header Is Nothing Then
                    _row.TableRowProperties.Append(New W.TableHeader())
                ElseIf Not value AndAlso header IsNot Nothing Then
                    header.Remove()
                End If
            End Set
        End Property

    End Class

End Namespace
