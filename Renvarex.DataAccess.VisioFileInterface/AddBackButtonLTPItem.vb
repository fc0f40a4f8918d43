''' <summary>
''' Holds an X and Y position, a target address, a target sub-address and a node id for one
''' load-time step, and round-trips them through an element named by XML_TAG_NAME. One constructor
''' takes the values directly; the other reads them back from the child elements that Serialize
''' writes, so the two must agree on names, including the upper-case "NodeUniqueID". Text values go
''' through XmlEncodeString on write and XmlDecodeString on read, while the two coordinates are
''' written unencoded.
''' </summary>
Public NotInheritable Class AddBackButtonLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "AddBackButton"

    Public Property XPos As Double
    Public Property YPos As Double
    Public Property TargetAddress As String
    Public Property TargetSubAddress As String
    Public Property NodeUniqueId As String

    Public Sub New(ByVal xPos As Double, ByVal yPos As Double, ByVal targetAddress As String, ByVal targetSubAddress As String, ByVal nodeUniqueId As String)

        Me.XPos = xPos
        Me.YPos = yPos
        Me.TargetAddress = targetAddress
        Me.TargetSubAddress = targetSubAddress
        Me.NodeUniqueId = nodeUniqueId

    End Sub

    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)

        XPos = Convert.ToDouble(GetChildValue(itemNode, namespaceManager, "XPos"))
        YPos = Convert.ToDouble(GetChildValue(itemNode, namespaceManager, "YPos"))
        TargetAddress = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "TargetAddress"))
        TargetSubAddress = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "TargetSubAddress"))
        NodeUniqueId = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "NodeUniqueID"))

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0}><XPos>{1}</XPos><YPos>{2}</YPos>" &
                             "<TargetAddress>{3}</TargetAddress><TargetSubAddress>{4}</TargetSubAddress><NodeUniqueID>{5}</NodeUniqueID></{0}>",
                             XML_TAG_NAME,
                             XPos,
                             YPos,
                             solutionXmlInterface.XmlEncodeString(TargetAddress),
                             solutionXmlInterface.XmlEncodeString(TargetSubAddress),
                             solutionXmlInterface.XmlEncodeString(NodeUniqueId))
    End Function
End Class
