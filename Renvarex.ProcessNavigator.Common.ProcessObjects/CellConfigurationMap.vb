' Models the data-manager layer that pairs spreadsheet data with Visio shape properties.
' DataManagerConflicts exposes a collection of conflicts only through its enumerator. Each
' DataManagerConflict pairs one Aspose cell with one Visio property and carries a precedence
' string. DMManagedObject owns a list of DMManagedProperty entries that point back to it, plus two
' worksheets: the current sheet and a last-sync sheet. The column numbers on each property must be
' set before DeleteUnselectedColumns runs, because that method removes columns by those numbers
' from both sheets.
Imports System.Collections.ObjectModel
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants

#Region "Data Manager Conflict Lists"
''' <summary>
''' Collection to hold conflicts between Excel and Visio
''' </summary>
Public Class DataManagerConflicts
    Implements System.Collections.IEnumerable
    ''' <summary>
    ''' Enumeration is delegated straight to this collection.
    ''' </summary>
    Private colDataManagerConflicts As Collection

#Region "  Public Methods "
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return colDataManagerConflicts.GetEnumerator
    End Function
#End Region

End Class

''' <summary>
''' Class to hold conflicts between Excel and Visio
''' </summary>
Public Class DataManagerConflict
    ''' <summary>
    ''' A new conflict starts with "Excel" as its precedence until a caller sets another value.
    ''' </summary>
    Private strPrecedence As String = "Excel"
    Private celConflictingCell As Aspose.Cells.Cell
    Private objConflictingProperty As [Property]


    Public Property ConflictingVisioProperty As [Property]
        Get
            Return objConflictingProperty
        End Get
        Set(value As [Property])
            objConflictingProperty = value
        End Set
    End Property

    Public Property ExcelCell As Aspose.Cells.Cell
        Get
            Return celConflictingCell
        End Get
        Set(value As Aspose.Cells.Cell)
            celConflictingCell = value
        End Set
    End Property

    Public Property Precedence As String
        Get
            Return strPrecedence
        End Get
        Set(value As String)
            strPrecedence = value
        End Set
    End Property

End Class
#End Region

#Region "Data Manger Object Classes"
Public Class DMManagedObject
    Implements IEquatable(Of DMManagedObject)
    ''' <summary>
    ''' Because AddProperty inserts at index 0, the most recently added property comes first in this
    ''' list.
    ''' </summary>
    Public ManagedProperties As New Collection(Of DMManagedProperty)
    Public Property ObjectName As String
    Public ObjectType As ShapeType
    Public CurrentWorksheet As Aspose.Cells.Worksheet
    Public LastSyncWorksheet As Aspose.Cells.Worksheet
    Public Property NewRowAdded As Boolean = False
    Public Sub New(ByVal strObjectName As String)
        ObjectName = strObjectName

        ' Every managed object starts with a "Text" property of type String that is not flagged
        ' for deletion.
        AddProperty("Text", "String", False)
    End Sub
    Public Sub AddProperty(strPropertyName As String, strPropertyType As String, bolDelete As Boolean)
        Dim objAdd As New DMManagedProperty(strPropertyName, strPropertyType, Me, bolDelete)
        ' Contains uses DMManagedProperty.Equals, so a name differing only in case, such as "text"
        ' after "Text", is ignored rather than added twice.
        If Not ManagedProperties.Contains(objAdd) Then ManagedProperties.Insert(0, objAdd)
    End Sub
    Public Sub DeleteUnselectedColumns()
        ' SortedList keeps the column numbers in ascending order. Add throws if two flagged
        ' properties share a column number.
        Dim colDeleteColumnsNumbers As New SortedList(Of Integer, Integer)
        Dim colDeletelastSyncColumnsNumbers As New SortedList(Of Integer, Integer)
        Dim objDelete As DMManagedProperty
        For Each objDelete In ManagedProperties
            If objDelete.ToBeDeleted Then
                colDeleteColumnsNumbers.Add(objDelete.CurrentColumnNumber, objDelete.CurrentColumnNumber)
                colDeletelastSyncColumnsNumbers.Add(objDelete.LastSyncColumnNumber, objDelete.LastSyncColumnNumber)
            End If

        Next
        Dim lstDeleteColumns As IList(Of Integer) = colDeleteColumnsNumbers.Values
        Dim lstDeletelastSyncColumns As IList(Of Integer) = colDeletelastSyncColumnsNumbers.Values

        ' Columns are deleted from the highest number down so that the remaining numbers stay
        ' valid. With flagged columns 2 and 5, column 5 goes first; deleting 2 first would shift
        ' the old column 5 to 4.
        For i As Integer = lstDeleteColumns.Count - 1 To 0 Step -1
            Try
                CurrentWorksheet.Cells.DeleteColumn(lstDeleteColumns(i))
            Catch ex As Exception
                ' A failed deletion is reported through the progress event, and the loop goes on
                ' to the next column.
                gProcessModel.EventProgress.RaiseUnanticipatedException("Exception Deleting Column", ex)
            End Try
        Next
        ' The last-sync sheet is handled the same way, using each property's separate
        ' LastSyncColumnNumber.
        For i As Integer = lstDeletelastSyncColumns.Count - 1 To 0 Step -1
            Try
                LastSyncWorksheet.Cells.DeleteColumn(lstDeletelastSyncColumns(i))
            Catch ex As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("Exception Deleting Column", ex)

            End Try
        Next
    End Sub
    Public Overloads Function Equals(ByVal objOther As DMManagedObject) As Boolean Implements IEquatable(Of DMManagedObject).Equals
        ' Names are compared in lower case, so "Task" and "TASK" are treated as the same object.
        If objOther.ObjectName.ToLower = ObjectName.ToLower Then Return True Else Return False
    End Function

    Public Function CurrentWorksheetName() As String
        Return ObjectName
    End Function
    Public Function LastSyncWorksheetName() As String
        ' The last-sync sheet name is the object name plus " S", so "Task" maps to "Task S".
        Return ObjectName & " S"
    End Function
End Class

Public Class DMManagedProperty
    Implements IEquatable(Of DMManagedProperty)

    Public Property Name As String
    Public Property PropertyType As String
    Public Property ParentObject As DMManagedObject
    Public Property CurrentColumnNumber As Integer
    Public Property LastSyncColumnNumber As Integer
    Public Property ToBeDeleted As Boolean
    ''' <summary>
    ''' The type string is lower-cased before matching, so "NUMBER" and "number" both give trNumber.
    ''' Any unmatched text falls through to trString.
    ''' </summary>
    Function VisioPropertyType() As enumVisioDataTypes
        Select Case PropertyType.ToLower
            Case "boolean"
                Return enumVisioDataTypes.trBool
            Case "currency"
                Return enumVisioDataTypes.trCurrency
            Case "date"
                Return enumVisioDataTypes.trDate
            Case "duration"
                Return enumVisioDataTypes.trDuration
            Case "number"
                Return enumVisioDataTypes.trNumber
            Case Else
                Return enumVisioDataTypes.trString
        End Select

    End Function
    ''' <summary>
    ''' Both column numbers stay at zero until a caller assigns them.
    ''' </summary>
    Public Sub New(strPropertyName As String, strPropertyType As String, ByVal objParent As DMManagedObject, bolDelete As Boolean)
        Name = strPropertyName
        PropertyType = strPropertyType
        ParentObject = objParent
        ToBeDeleted = bolDelete
    End Sub
    Public ReadOnly Property PropertyVisioType() As enumVisioDataTypes
        Get
            ' This match is case-sensitive, unlike VisioPropertyType. "number" therefore yields
            ' trString here, while VisioPropertyType yields trNumber.
            Select Case PropertyType
                Case "Boolean"
                    Return enumVisioDataTypes.trBool
                Case "Currency"
                    Return enumVisioDataTypes.trCurrency
                Case "Date"
                    Return enumVisioDataTypes.trDate
                Case "Duration"
                    Return enumVisioDataTypes.trDuration
                Case "Number"
                    Return enumVisioDataTypes.trNumber
                Case Else
                    Return enumVisioDataTypes.trString
            End Select
        End Get
    End Property

    Public Overloads Function Equals(ByVal objOther As DMManagedProperty) As Boolean Implements IEquatable(Of DMManagedProperty).Equals
        ' Properties are matched by name alone, ignoring case and type, so "Cost" as Currency
        ' equals "cost" as Number.
        If objOther.Name.ToLower = Name.ToLower Then Return True Else Return False
    End Function
End Class
#End Region
