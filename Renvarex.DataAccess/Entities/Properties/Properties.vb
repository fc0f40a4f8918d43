' Models a tree of editable property definitions. An Entities collection holds Group and Property
' items, and each group owns its own nested Entities. FindProperties walks the tree for matching
' definitions, while each Property carries its edit type, choices, formatting, aggregation and
' default settings.
Imports Renvarex.DataAccess.Entities.BaseClasses
Namespace Entities.Properties

    Public Class Entities : Inherits MutableEntitiesBase(Of Entity)

        Public Sub New(entities As System.Collections.Generic.List(Of Entity))
            MyBase.New(entities)
        End Sub

        ''' <summary>
        ''' Yields matches at this level first, in collection order, then descends into each group
        ''' in turn, so results come out depth-first. Only properties are returned, never groups.
        ''' </summary>
        Public Overloads Iterator Function FindProperties(predicate As Func(Of [Property], Boolean)) As IEnumerable(Of [Property])
            For Each p As [Property] In Me.OfType(Of [Property]).Where(predicate)
                Yield p
            Next
            For Each p As [Property] In Me.OfType(Of Group).SelectMany(Function(g) g.Children.FindProperties(predicate))
                Yield p
            Next

        End Function

    End Class

    Public Class Group : Inherits Entity

        Public Sub New(parent As Group)
            MyBase.New(parent)
            ' Starts empty so a new group can be searched at once; a loader may replace the whole
            ' collection later.
            Me.Children = New Entities(New List(Of Entity))
        End Sub

        Public Property Children As Entities

    End Class

    Public Class [Property] : Inherits Entity

        Public Sub New(parent As Group)
            MyBase.New(parent)
        End Sub

        Public Property Type As EditType = EditType.TextEdit
        Public Property Mask As String
        Public Property VisioDataType As VisioDataType = VisioDataType.String
        Public Property Values As New List(Of String)
        Public Property Value As String
        Public Property RoundingFactor As Double = 0
        Public Property DecimalPlaces As Integer = -1
        Public Property Aggregable As Boolean = False
        Public Property AggregationMethod As AggregationMethod = AggregationMethod.Sum
        Public Property DisplayProperty As Boolean = False
        Public Property Formula As String = ""
        Public Property DefaultValue As String = ""
        Public Property Inheritable As Boolean = False
    End Class

End Namespace
