''' <summary>
''' Stores a target name and the unique id of a source deliverable for one load-time step, and
''' round-trips them through a SetDeliverableParentCell element. Serialize writes the two values as
''' TargetName and SourceDeliverableUniqueID children, encoded by the solution interface. The
''' XML-node constructor reads those same children back and decodes them, so renaming an element in
''' one place needs the same change in the other.
''' </summary>
Public NotInheritable Class SetDeliverableParentCellLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "SetDeliverableParentCell"

    Public Property TargetName As String
    Public Property SourceDeliverableUniqueId As String

    Public Sub New(ByVal targetName As String, ByVal sourceDeliverableUniqueId As String)

        Me.TargetName = targetName
        Me.SourceDeliverableUniqueId = sourceDeliverableUniqueId

    End Sub

    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)

        TargetName = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "TargetName"))
        SourceDeliverableUniqueId = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "SourceDeliverableUniqueID"))

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0}><TargetName>{1}</TargetName><SourceDeliverableUniqueID>{2}</SourceDeliverableUniqueID></{0}>",
                             XML_TAG_NAME,
                             solutionXmlInterface.XmlEncodeString(TargetName),
                             solutionXmlInterface.XmlEncodeString(SourceDeliverableUniqueId))
    End Function
End Class
