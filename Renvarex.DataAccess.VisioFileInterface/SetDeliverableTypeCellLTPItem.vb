''' <summary>
''' Pairs a type string with a source deliverable's unique id for one load-time step, stored as a
''' SetDeliverableTypeCell element. The XML-node constructor reads the Type and
''' SourceDeliverableUniqueID children that Serialize writes, decoding each value that was encoded
''' on write. The element name spells "ID" in upper case while the property uses "Id", and both
''' directions must keep that spelling.
''' </summary>
Public NotInheritable Class SetDeliverableTypeCellLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "SetDeliverableTypeCell"

    Public Property Type As String
    Public Property SourceDeliverableUniqueId As String

    Public Sub New(ByVal type As String, ByVal sourceDeliverableUniqueId As String)

        Me.Type = type
        Me.SourceDeliverableUniqueId = sourceDeliverableUniqueId

    End Sub

    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)

        Type = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "Type"))
        SourceDeliverableUniqueId = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "SourceDeliverableUniqueID"))

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0}><Type>{1}</Type><SourceDeliverableUniqueID>{2}</SourceDeliverableUniqueID></{0}>",
                             XML_TAG_NAME,
                             solutionXmlInterface.XmlEncodeString(Type),
                             solutionXmlInterface.XmlEncodeString(SourceDeliverableUniqueId))
    End Function
End Class
