Imports System.Xml

''' <summary>
''' One load-time instruction kept in a drawing's SolutionXML. Each item reads itself from its
''' element and writes itself back as XML text.
''' </summary>
Public MustInherit Class LoadTimeProcessingItem

    Public MustOverride Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String

    ''' <summary>
    ''' The text of the named child element, or Nothing when the element has no such child.
    ''' </summary>
    Protected Function GetChildValue(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal childName As String) As String
        Dim childNode As XmlNode = itemNode.SelectSingleNode(String.Format("{0}:{1}", SolutionXmlFileInterface.NAMESPACE_DEFAULT, childName), namespaceManager)
        If childNode Is Nothing Then
            Return Nothing
        End If
        Return childNode.InnerText
    End Function

    ''' <summary>
    ''' The child elements of the given name, in document order.
    ''' </summary>
    Protected Function GetChildNodes(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal childName As String) As XmlNodeList
        Return itemNode.SelectNodes(String.Format("{0}:{1}", SolutionXmlFileInterface.NAMESPACE_DEFAULT, childName), namespaceManager)
    End Function

End Class
