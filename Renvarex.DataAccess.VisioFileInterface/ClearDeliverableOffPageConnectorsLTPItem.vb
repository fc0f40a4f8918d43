''' <summary>
''' Removes the off-page connectors of the deliverable with the given unique id.
''' </summary>
Public NotInheritable Class ClearDeliverableOffPageConnectorsLTPItem
    Inherits LoadTimeProcessingItem

    ''' <summary>
    ''' Element name of the serialized item.
    ''' </summary>
    Public Const XML_TAG_NAME As String = "ClearDeliverableOffPageConnectors"

    ''' <summary>
    ''' Identifies the deliverable; written under the element name UniqueID.
    ''' </summary>
    Public Property UniqueId As String

    Public Sub New(ByVal uniqueId As String)
        Me.UniqueId = uniqueId
    End Sub

    ''' <summary>
    ''' Takes only the UniqueID child and decodes it with XmlDecodeString.
    ''' </summary>
    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        UniqueId = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "UniqueID"))
    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' Gives one element with a single UniqueID child, the id XML-encoded before it is placed
        ' inside.
        Return String.Format("<{0}><UniqueID>{1}</UniqueID></{0}>", XML_TAG_NAME, solutionXmlInterface.XmlEncodeString(UniqueId))
    End Function
End Class
