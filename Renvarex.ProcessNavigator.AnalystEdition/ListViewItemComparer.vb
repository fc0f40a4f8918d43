Imports System.Collections
Imports System.Windows.Forms

''' <summary>
''' Sorts ListView items by one column, as dates when both texts parse and as text otherwise.
''' Descending order inverts the result.
''' </summary>
Class ListViewItemComparer
    Implements IComparer

    Private mColumn As Integer
    ''' <summary>
    ''' Stays None with the first two constructors, which gives ascending order.
    ''' </summary>
    Private mSortOrder As SortOrder

    Public Sub New()
        mColumn = 0
    End Sub

    Public Sub New(ByVal column As Integer)
        mColumn = column
    End Sub

    ' Use this constructor when changing the method 
    'of sorting
    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        mColumn = column
        mSortOrder = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim returnVal As Integer
        Try
            ' Determine whether the type being compared is a date type.
            Dim firstDate As Date = DateTime.Parse(CType(x, ListViewItem).SubItems(mColumn).Text)
            Dim secondDate As Date = DateTime.Parse(CType(y, ListViewItem).SubItems(mColumn).Text)
            ' Compare the two dates.
            returnVal = DateTime.Compare(firstDate, secondDate)

        Catch
            ' If either compared object does not have a valid date format, 
            ' use a string comparison.
            returnVal = [String].Compare(CType(x, ListViewItem).SubItems(mColumn).Text, CType(y, ListViewItem).SubItems(mColumn).Text)
        End Try
        ' Determine whether the sort order is descending.
        If (mSortOrder = SortOrder.Descending) Then
            ' Invert the value returned by Compare
            returnVal *= -1
        End If
        Return returnVal
    End Function

End Class
