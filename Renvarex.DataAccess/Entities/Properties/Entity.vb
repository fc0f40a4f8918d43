Imports Renvarex.DataAccess.Entities.BaseClasses
Namespace Entities.Properties

    ''' <summary>
    ''' An item of the property tree, a group or a property, with its name, its caption and the
    ''' group that holds it (Nothing at the root).
    ''' </summary>
    Public MustInherit Class Entity : Inherits EntityBase

        Public Sub New(parent As Group)
            Me.Parent = parent
        End Sub

        Public Property Parent As Group
        Public Property Name As String
        Public Property Caption As String

    End Class

End Namespace
