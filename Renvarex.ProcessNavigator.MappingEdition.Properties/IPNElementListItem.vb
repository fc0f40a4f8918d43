''' <summary>
''' Represents an item inside a list of items, whose binding value is an element
''' </summary>
Friend Interface IPNElementListItem
    ReadOnly Property UniqueID As String
    ReadOnly Property Name As String
    ''' <summary>
    ''' Redeclared so every implementer must provide its own text.
    ''' </summary>
    Shadows Function ToString() As String
End Interface
