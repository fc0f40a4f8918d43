''' <summary>
''' Records a target address and a source node's unique id for one load-time step as a
''' SetExternalFileNameCell element. Serialize and the XML-node constructor use the same
''' TargetAddress and SourceNodeUniqueID child names and pair XmlEncodeString with XmlDecodeString.
''' As a result, an instance built either way serializes to the same shape.
''' </summary>
Public NotInheritable Class SetExternalFileNameCellLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "SetExternalFileNameCell"

    Public Property TargetAddress As String
    Public Property SourceNodeUniqueId As String

    Public Sub New(ByVal targetAddress As String, ByVal sourceNodeUniqueId As String)

        Me.TargetAddress = targetAddress
        Me.SourceNodeUniqueId = sourceNodeUniqueId

    End Sub

    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)

        TargetAddress = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "TargetAddress"))
        SourceNodeUniqueId = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "SourceNodeUniqueID"))

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0}><TargetAddress>{1}</TargetAddress><SourceNodeUniqueID>{2}</SourceNodeUniqueID></{0}>",
                             XML_TAG_NAME,
                             solutionXmlInterface.XmlEncodeString(TargetAddress),
                             solutionXmlInterface.XmlEncodeString(SourceNodeUniqueId))
    End Function
End Class
