' Stands in for Microsoft Visio's ShapeSheet calculation, for the formulas the code writes into cells whose results it
' reads back (a flexilane sized to its page, a node's overall approval, a positional override): numbers with units,
' "text", TRUE/FALSE, + - * / and parentheses, references to a cell of the same shape (Height, Controls.Y1, Prop.QA …),
' of its page (ThePage!PageHeight) or of another shape of its page ('Sheet.5'!PinX), and the functions MAX, AND, OR,
' STRSAME and GUARD. A formula with anything else is not calculated here. It is calculated when the cell is read, so it
' follows the cells it refers to, as in Visio.

Imports System.Globalization
Imports System.Text.RegularExpressions

Friend NotInheritable Class CellFormula

    Private Shared ReadOnly mNumberPattern As New Regex("\G\s*((?:\d+\.?\d*|\.\d+)(?:[eE][-+]?\d+)?)(?:\s*([A-Za-z]+|%))?")
    Private Shared ReadOnly mNamePattern As New Regex("\G\s*([A-Za-z_][A-Za-z0-9_]*(?:\.[A-Za-z0-9_]+)*)(?:!([A-Za-z_][A-Za-z0-9_]*(?:\.[A-Za-z0-9_]+)*))?")

    Private ReadOnly mText As String
    Private ReadOnly mShape As Shape
    Private mPos As Integer

    ''' <summary>The formula goes beyond what this stand-in calculates.</summary>
    Private Class NotCalculated
        Inherits Exception
    End Class

    Private Sub New(ByVal text As String, ByVal shp As Shape)
        mText = text
        mShape = shp
    End Sub

    ''' <summary>The value of a formula (without its "="), or Nothing when it is not one this stand-in calculates.</summary>
    Public Shared Function Calculate(ByVal text As String, ByVal shp As Shape) As CellValue
        Dim f As New CellFormula(text, shp)
        Try
            Dim v As CellValue = f.Sum()
            If f.Peek() <> ControlChars.NullChar Then Return Nothing
            Return v
        Catch ex As NotCalculated
            Return Nothing
        End Try
    End Function

    ''' <summary>The next character that is not a space (NullChar at the end), left unread.</summary>
    Private Function Peek() As Char
        While mPos < mText.Length AndAlso Char.IsWhiteSpace(mText(mPos))
            mPos += 1
        End While
        Return If(mPos < mText.Length, mText(mPos), ControlChars.NullChar)
    End Function

    Private Sub Expect(ByVal c As Char)
        If Peek() <> c Then Throw New NotCalculated()
        mPos += 1
    End Sub

    Private Function Sum() As CellValue
        Dim v As CellValue = Product()
        Do
            Dim c As Char = Peek()
            If c <> "+"c AndAlso c <> "-"c Then Return v
            mPos += 1
            Dim w As CellValue = Product()
            v = Number(If(c = "+"c, Num(v) + Num(w), Num(v) - Num(w)), If(v.Unit <> VisUnitCodes.visNumber, v.Unit, w.Unit))
        Loop
    End Function

    Private Function Product() As CellValue
        Dim v As CellValue = Unary()
        Do
            Dim c As Char = Peek()
            If c <> "*"c AndAlso c <> "/"c Then Return v
            mPos += 1
            Dim w As CellValue = Unary()
            If c = "*"c Then
                v = Number(Num(v) * Num(w), If(v.Unit <> VisUnitCodes.visNumber, v.Unit, w.Unit))
            Else
                If Num(w) = 0 Then Throw New NotCalculated()
                ' A length divided by a length is a plain number.
                v = Number(Num(v) / Num(w), If(w.Unit = VisUnitCodes.visNumber, v.Unit, VisUnitCodes.visNumber))
            End If
        Loop
    End Function

    Private Function Unary() As CellValue
        If Peek() = "-"c Then
            mPos += 1
            Dim v As CellValue = Unary()
            Return Number(-Num(v), v.Unit)
        End If
        Return Primary()
    End Function

    Private Function Primary() As CellValue
        Dim c As Char = Peek()
        If c = "("c Then
            mPos += 1
            Dim v As CellValue = Sum()
            Expect(")"c)
            Return v
        End If
        If c = """"c Then
            Dim intEnd As Integer = mPos + 1
            Do
                intEnd = mText.IndexOf(""""c, intEnd)
                If intEnd < 0 Then Throw New NotCalculated()
                If intEnd + 1 < mText.Length AndAlso mText(intEnd + 1) = """"c Then
                    intEnd += 2
                Else
                    Exit Do
                End If
            Loop
            Dim strText As String = mText.Substring(mPos + 1, intEnd - mPos - 1).Replace("""""", """")
            mPos = intEnd + 1
            Return New CellValue() With {.IsString = True, .Text = strText, .Unit = VisUnitCodes.visUnitsString}
        End If
        If c = "'"c Then
            ' A cell of another shape of the same page, by its name in quotes ('Sheet.5'!PinX).
            Dim intEnd As Integer = mText.IndexOf("'"c, mPos + 1)
            If intEnd < 0 OrElse mShape Is Nothing OrElse mShape.mPage Is Nothing Then Throw New NotCalculated()
            Dim strShape As String = mText.Substring(mPos + 1, intEnd - mPos - 1)
            mPos = intEnd + 1
            Expect("!"c)
            Dim mCell As Match = mNamePattern.Match(mText, mPos)
            If Not mCell.Success OrElse mCell.Groups(2).Success Then Throw New NotCalculated()
            mPos += mCell.Length
            Dim shpOther As Shape
            Try
                shpOther = mShape.mPage.Shapes.Item(strShape)
            Catch ex As System.Runtime.InteropServices.COMException
                Throw New NotCalculated()
            End Try
            Return Reference(shpOther, mCell.Groups(1).Value)
        End If
        Dim m As Match = mNumberPattern.Match(mText, mPos)
        If m.Success Then
            Dim intUnit As Integer = VisUnitCodes.visNumber
            Dim intLength As Integer = m.Length
            If m.Groups(2).Success Then
                intUnit = CellValue.UnitFromSuffix(m.Groups(2).Value)
                ' Letters that are no unit are not read with the number.
                If intUnit = VisUnitCodes.visUnitsInval Then
                    intUnit = VisUnitCodes.visNumber
                    intLength = m.Groups(1).Index + m.Groups(1).Length - mPos
                End If
            End If
            mPos += intLength
            Return Number(CellValue.ToInternal(Double.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture), intUnit), intUnit)
        End If
        m = mNamePattern.Match(mText, mPos)
        If Not m.Success Then Throw New NotCalculated()
        mPos += m.Length
        Dim strName As String = m.Groups(1).Value
        If m.Groups(2).Success Then
            ' Only the page's cells are reached from a shape (ThePage!PageHeight).
            If Not String.Equals(strName, "ThePage", StringComparison.OrdinalIgnoreCase) Then Throw New NotCalculated()
            Return Reference(PageSheet(), m.Groups(2).Value)
        End If
        If Peek() = "("c Then
            mPos += 1
            Return [Function](strName.ToUpperInvariant(), Arguments())
        End If
        If String.Equals(strName, "TRUE", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strName, "FALSE", StringComparison.OrdinalIgnoreCase) Then
            Return Truth(String.Equals(strName, "TRUE", StringComparison.OrdinalIgnoreCase))
        End If
        Return Reference(mShape, strName)
    End Function

    Private Function Arguments() As List(Of CellValue)
        Dim colArgs As New List(Of CellValue)
        If Peek() = ")"c Then
            mPos += 1
            Return colArgs
        End If
        Do
            colArgs.Add(Sum())
            Dim c As Char = Peek()
            mPos += 1
            If c = ")"c Then Return colArgs
            ' The list separator: "," or, where the user's locale has it, ";".
            If c <> ","c AndAlso c <> ";"c Then Throw New NotCalculated()
        Loop
    End Function

    Private Function [Function](ByVal strName As String, ByVal colArgs As List(Of CellValue)) As CellValue
        Select Case strName
            Case "GUARD"
                If colArgs.Count = 1 Then Return colArgs(0)
            Case "MAX"
                If colArgs.Count > 0 Then
                    Dim vMax As CellValue = colArgs(0)
                    For Each v As CellValue In colArgs
                        If Num(v) > Num(vMax) Then vMax = v
                    Next
                    Return vMax
                End If
            Case "AND", "OR"
                If colArgs.Count > 0 Then
                    Dim blnAnd As Boolean = strName = "AND"
                    For Each v As CellValue In colArgs
                        If IsTrue(v) <> blnAnd Then Return Truth(Not blnAnd)
                    Next
                    Return Truth(blnAnd)
                End If
            Case "STRSAME"
                If colArgs.Count = 2 OrElse colArgs.Count = 3 Then
                    Dim blnIgnoreCase As Boolean = colArgs.Count = 3 AndAlso IsTrue(colArgs(2))
                    Return Truth(String.Compare(colArgs(0).ToText(VisUnitCodes.visNoCast), colArgs(1).ToText(VisUnitCodes.visNoCast), If(blnIgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)) = 0)
                End If
        End Select
        Throw New NotCalculated()
    End Function

    Private Function PageSheet() As Shape
        If mShape Is Nothing Then Throw New NotCalculated()
        If mShape.mType = VisShapeTypes.visTypePage Then Return mShape
        If mShape.mPage IsNot Nothing Then Return mShape.mPage.PageSheet
        If mShape.mMaster IsNot Nothing Then Return mShape.mMaster.PageSheet
        Throw New NotCalculated()
    End Function

    Private Shared Function Reference(ByVal shp As Shape, ByVal strName As String) As CellValue
        Dim c As Cell = If(shp Is Nothing, Nothing, shp.FindCell(strName, False))
        If c Is Nothing Then Throw New NotCalculated()
        Return c.Evaluate()
    End Function

    Private Shared Function Number(ByVal value As Double, ByVal unit As Integer) As CellValue
        Return New CellValue() With {.Number = value, .Unit = unit}
    End Function

    Private Shared Function Truth(ByVal value As Boolean) As CellValue
        Return New CellValue() With {.IsBoolean = True, .Number = If(value, 1, 0)}
    End Function

    ''' <summary>A value as a number in internal units; text that is no number is not calculated (Visio's #VALUE!).</summary>
    Private Shared Function Num(ByVal v As CellValue) As Double
        If Not v.IsString Then Return v.Number
        Dim dbl As Double
        If v.Text = "" Then Return 0
        If Double.TryParse(v.Text, NumberStyles.Float, CultureInfo.InvariantCulture, dbl) Then Return dbl
        Throw New NotCalculated()
    End Function

    Private Shared Function IsTrue(ByVal v As CellValue) As Boolean
        If v.IsString AndAlso (String.Equals(v.Text, "TRUE", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(v.Text, "FALSE", StringComparison.OrdinalIgnoreCase)) Then
            Return String.Equals(v.Text, "TRUE", StringComparison.OrdinalIgnoreCase)
        End If
        Return Num(v) <> 0
    End Function

End Class
