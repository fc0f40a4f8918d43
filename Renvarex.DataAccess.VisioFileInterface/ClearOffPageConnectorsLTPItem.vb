''' <summary>
''' Removes every off-page connector of the map. A marker with no data.
''' </summary>
Public NotInheritable Class ClearOffPageConnectorsLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "ClearOffPageConnectors"

    Public Sub New()

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0} />", XML_TAG_NAME)
    End Function
End Class
