' Two data holders for shape changes: one carries public fields for a file, shape, matching
' reference, property name and new value; the other copies a ListViewItem's cells once into
' read-only find, replace, two flag and stencil values.
Option Explicit On

''' <summary>
''' Represents properties.
''' </summary>
Public Class clsAddedChangedProperties
    Public strFileName As String
    Public strShapeName As String
    Public strMatchingReference As String

    Public strPropertyName As String
    Public strNewValue As String
End Class


''' <summary>
''' Represents replacement data of a shape.
''' </summary>
Public Class ReplaceShapeJobItem
    Private mstrFindWhat As String
    Private mstrReplaceWith As String
    Private mblnPreserveProperties As Boolean
    Private mblnReplaceVariants As Boolean
    Private mstrStencilName As String

    ''' <summary>
    ''' Column order is fixed: item text is the find value, and subitems 1 to 4 give replacement,
    ''' two flags and stencil, so an item with fewer subitems fails when indexed.
    ''' </summary>
    Friend Sub New(objListViewItem As ListViewItem)
        mstrFindWhat = objListViewItem.Text
        mstrReplaceWith = objListViewItem.SubItems(1).Text
        ' CBool parses the cell text, so both flag columns must hold text such as "True" or
        ' "False"; other text raises an exception.
        mblnPreserveProperties = CBool(objListViewItem.SubItems(2).Text)
        mblnReplaceVariants = CBool(objListViewItem.SubItems(3).Text)
        mstrStencilName = objListViewItem.SubItems(4).Text
    End Sub

    Public ReadOnly Property FindWhat() As String
        Get
            Return mstrFindWhat
        End Get
    End Property

    Public ReadOnly Property ReplaceWith() As String
        Get
            Return mstrReplaceWith
        End Get
    End Property

    Public ReadOnly Property PreserveProperties() As Boolean
        Get
            Return mblnPreserveProperties
        End Get
    End Property

    Public ReadOnly Property ReplaceVariants() As Boolean
        Get
            Return mblnReplaceVariants
        End Get
    End Property

    Public ReadOnly Property StencilName() As String
        Get
            Return mstrStencilName
        End Get
    End Property
End Class
