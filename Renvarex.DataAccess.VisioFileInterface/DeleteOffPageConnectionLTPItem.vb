''' <summary>
''' An off-page connection to remove from a deliverable, found by connection type and hyperlink.
''' </summary>
Public NotInheritable Class DeleteOffPageConnectionLTPItem
    Inherits LoadTimeProcessingItem

    ''' <summary>
    ''' OffPageConnectorsLTPItem matches child elements against this name, and Serialize writes it
    ''' back, so a change here changes both reading and writing.
    ''' </summary>
    Public Const XML_TAG_NAME As String = "DeleteOffPageConnection"

    Public Property Type As Integer
    Public Property HyperlinkAddress As String
    Public Property HyperlinkSubAddress As String
    Public Property UniqueId As String

    ''' <summary>
    ''' AddDeleteOffPageConnection builds entries through this constructor and adds each one to the
    ''' single OffPageConnectors container.
    ''' </summary>
    Public Sub New(ByVal type As Integer, ByVal hyperlinkAddress As String, ByVal hyperlinkSubAddress As String, ByVal uniqueId As String)
        Me.Type = type
        Me.HyperlinkAddress = hyperlinkAddress
        Me.HyperlinkSubAddress = hyperlinkSubAddress
        Me.UniqueId = uniqueId
    End Sub

    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        ' A missing Type element gives Nothing, which Convert.ToInt32 turns into 0, but
        ' non-numeric text throws.
        Type = Convert.ToInt32(GetChildValue(itemNode, namespaceManager, "Type"))
        ' Each string is XML-decoded here and encoded again in Serialize, so a value read and
        ' written back keeps its text.
        HyperlinkAddress = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "HyperlinkAddress"))
        HyperlinkSubAddress = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "HyperlinkSubAddress"))
        ' The element is spelled "UniqueID", the same spelling Serialize writes, since lookup is
        ' case-sensitive.
        UniqueId = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "UniqueID"))
    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' Type is written unencoded because it is an integer.
        Return String.Format("<{0}><Type>{1}</Type><HyperlinkAddress>{2}</HyperlinkAddress><HyperlinkSubAddress>{3}</HyperlinkSubAddress><UniqueID>{4}</UniqueID></{0}>",
                             XML_TAG_NAME,
                             Type,
                             solutionXmlInterface.XmlEncodeString(HyperlinkAddress),
                             solutionXmlInterface.XmlEncodeString(HyperlinkSubAddress),
                             solutionXmlInterface.XmlEncodeString(UniqueId))
    End Function
End Class
