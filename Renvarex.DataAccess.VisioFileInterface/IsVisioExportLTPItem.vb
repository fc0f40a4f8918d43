''' <summary>
''' Serializes a fixed VisioExport element with its IsVisioExport child set to True; it carries no
''' data and has no XML-reading constructor.
''' </summary>
Public NotInheritable Class IsVisioExportLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "VisioExport"

    Public Sub New()

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0}><IsVisioExport>True</IsVisioExport></{0}>", XML_TAG_NAME)
    End Function
End Class
