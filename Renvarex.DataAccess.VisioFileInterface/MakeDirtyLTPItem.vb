''' <summary>
''' Serialize writes an empty self-closing MakeDirty element with no data. The XML-node constructor
''' therefore ignores its arguments, because there is nothing to read back.
''' </summary>
Public NotInheritable Class MakeDirtyLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "MakeDirty"

    Public Sub New()

    End Sub

    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0} />", XML_TAG_NAME)
    End Function
End Class
