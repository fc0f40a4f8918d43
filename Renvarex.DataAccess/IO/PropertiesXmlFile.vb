' Abstract base for property-definition readers. It keeps the constructor's file name for
' subclasses and declares three loaders, each returning the property tree for activities,
' deliverables or nodes.
Imports Renvarex.DataAccess.Entities.Properties

Namespace IO

    Friend MustInherit Class PropertiesXmlFile

        Private _fileName As String

        Protected ReadOnly Property FileName As String
            Get
                Return _fileName
            End Get
        End Property

        Public MustOverride Function GetActivityProperties() As Entities.Properties.Entities
        Public MustOverride Function GetDeliverableProperties() As Entities.Properties.Entities
        Public MustOverride Function GetNodeProperties() As Entities.Properties.Entities

        Public Sub New(fileName As String)
            _fileName = fileName
        End Sub

    End Class

End Namespace
