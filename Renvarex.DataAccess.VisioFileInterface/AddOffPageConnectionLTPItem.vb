''' <summary>
''' An off-page connection to add to a deliverable: its connection type, the hyperlink to the
''' other map and page with its description, and whether the links are sorted by level.
''' </summary>
Public NotInheritable Class AddOffPageConnectionLTPItem
    Inherits LoadTimeProcessingItem

    ''' <summary>
    ''' Element name that Serialize wraps around the fields.
    ''' </summary>
    Public Const XML_TAG_NAME As String = "AddOffPageConnection"

    Public Property Type As Integer
    Public Property HyperlinkAddress As String
    Public Property HyperlinkSubAddress As String
    Public Property HyperlinkDescription As String
    Public Property SortByLevel As Boolean
    ''' <summary>
    ''' Stored under the element name UniqueID, spelled with a capital D.
    ''' </summary>
    Public Property UniqueId As String

    ''' <summary>
    ''' Builds an item in code; values are kept raw and only encoded when Serialize runs.
    ''' </summary>
    Public Sub New(ByVal type As Integer, ByVal hyperlinkAddress As String, ByVal hyperlinkSubAddress As String, ByVal hyperlinkDescription As String, ByVal sortByLevel As Boolean, ByVal uniqueId As String)
        Me.Type = type
        Me.HyperlinkAddress = hyperlinkAddress
        Me.HyperlinkSubAddress = hyperlinkSubAddress
        Me.HyperlinkDescription = hyperlinkDescription
        Me.SortByLevel = sortByLevel
        Me.UniqueId = uniqueId
    End Sub

    ''' <summary>
    ''' Reads the item back from its element: string fields pass through XmlDecodeString, matching
    ''' the XmlEncodeString used in Serialize, while Type and SortByLevel are converted from text.
    ''' </summary>
    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        ' Text that is not a whole number, such as "2.5", makes Convert.ToInt32 throw a
        ' FormatException.
        Type = Convert.ToInt32(GetChildValue(itemNode, namespaceManager, "Type"))
        HyperlinkAddress = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "HyperlinkAddress"))
        HyperlinkSubAddress = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "HyperlinkSubAddress"))
        HyperlinkDescription = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "HyperlinkDescription"))
        ' Serialize writes the Boolean as "True" or "False", which Convert.ToBoolean reads back
        ' regardless of case.
        SortByLevel = Convert.ToBoolean(GetChildValue(itemNode, namespaceManager, "SortByLevel"))
        UniqueId = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "UniqueID"))
    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' Type and SortByLevel go in unencoded, e.g. Type 3 and True give <Type>3</Type> and
        ' <SortByLevel>True</SortByLevel>; the other four fields are XML-encoded first.
        Return String.Format("<{0}><Type>{1}</Type><HyperlinkAddress>{2}</HyperlinkAddress><HyperlinkSubAddress>{3}</HyperlinkSubAddress>" &
                             "<HyperlinkDescription>{4}</HyperlinkDescription><SortByLevel>{5}</SortByLevel><UniqueID>{6}</UniqueID></{0}>",
                             XML_TAG_NAME,
                             Type,
                             solutionXmlInterface.XmlEncodeString(HyperlinkAddress),
                             solutionXmlInterface.XmlEncodeString(HyperlinkSubAddress),
                             solutionXmlInterface.XmlEncodeString(HyperlinkDescription),
                             SortByLevel,
                             solutionXmlInterface.XmlEncodeString(UniqueId))
    End Function
End Class
