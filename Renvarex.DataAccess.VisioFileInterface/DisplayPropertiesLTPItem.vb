''' <summary>
''' Shows or hides the display properties of the map's shapes when it is next loaded. Action is
''' the method named by the task, such as "display".
''' </summary>
Public NotInheritable Class DisplayPropertiesLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "DisplayProperties"

    Public Property Action As String

    Public Sub New(ByVal action As String)
        Me.Action = action
    End Sub

    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        Action = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "Action"))
    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0}><Action>{1}</Action></{0}>", XML_TAG_NAME, solutionXmlInterface.XmlEncodeString(Action))
    End Function
End Class
