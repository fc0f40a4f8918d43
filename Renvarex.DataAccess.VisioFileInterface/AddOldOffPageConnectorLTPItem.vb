''' <summary>
''' An off-page connector of the old kind on a deliverable: its connection type, label and the
''' hyperlink to the matching deliverable's map and page.
''' </summary>
Public NotInheritable Class AddOldOffPageConnectorLTPItem
    Inherits LoadTimeProcessingItem

    ''' <summary>
    ''' Element name that Serialize writes around the five fields.
    ''' </summary>
    Public Const XML_TAG_NAME As String = "AddOldOffPageConnector"

    Public Property Type As Integer
    ''' <summary>
    ''' Label is encoded and decoded like the hyperlink fields.
    ''' </summary>
    Public Property Label As String
    Public Property HyperlinkAddress As String
    Public Property HyperlinkSubAddress As String
    ''' <summary>
    ''' Written as the UniqueID element, the same name the reading constructor asks for.
    ''' </summary>
    Public Property UniqueId As String

    ''' <summary>
    ''' Builds an item in code; nothing is encoded until Serialize runs.
    ''' </summary>
    Public Sub New(ByVal type As Integer, ByVal label As String, ByVal hyperlinkAddress As String, ByVal hyperlinkSubAddress As String, ByVal uniqueId As String)
        Me.Type = type
        Me.Label = label
        Me.HyperlinkAddress = hyperlinkAddress
        Me.HyperlinkSubAddress = hyperlinkSubAddress
        Me.UniqueId = uniqueId
    End Sub

    ''' <summary>
    ''' Reads an item from its element: Label, the two hyperlink fields and UniqueID are decoded
    ''' with XmlDecodeString, and Type is parsed as an integer.
    ''' </summary>
    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        ' A Type text that is not a whole number makes Convert.ToInt32 throw.
        Type = Convert.ToInt32(GetChildValue(itemNode, namespaceManager, "Type"))
        Label = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "Label"))
        HyperlinkAddress = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "HyperlinkAddress"))
        HyperlinkSubAddress = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "HyperlinkSubAddress"))
        UniqueId = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "UniqueID"))
    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' Fields are written in the order Type, Label, HyperlinkAddress, HyperlinkSubAddress,
        ' UniqueID; only Type goes in unencoded, e.g. 2 gives <Type>2</Type>.
        Return String.Format("<{0}><Type>{1}</Type><Label>{2}</Label><HyperlinkAddress>{3}</HyperlinkAddress>" &
                             "<HyperlinkSubAddress>{4}</HyperlinkSubAddress><UniqueID>{5}</UniqueID></{0}>",
                             XML_TAG_NAME,
                             Type,
                             solutionXmlInterface.XmlEncodeString(Label),
                             solutionXmlInterface.XmlEncodeString(HyperlinkAddress),
                             solutionXmlInterface.XmlEncodeString(HyperlinkSubAddress),
                             solutionXmlInterface.XmlEncodeString(UniqueId))
    End Function
End Class
