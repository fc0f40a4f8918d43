Imports System.Text

''' <summary>
''' Holds the off-page connector instructions of a map (clear all, add old connector, add or delete
''' a connection, clear one deliverable's connectors), applied in stored order.
''' </summary>
Public NotInheritable Class OffPageConnectorsLTPItem
    Inherits ContainerLTPItem

    Public Const XML_TAG_NAME As String = "OffPageConnectors"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Children with other names are dropped.
    ''' </summary>
    Public Sub New(ByVal xmlNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        For Each childNode As Xml.XmlNode In xmlNode.ChildNodes
            Select Case childNode.Name
                Case ClearOffPageConnectorsLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New ClearOffPageConnectorsLTPItem)
                Case AddOldOffPageConnectorLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New AddOldOffPageConnectorLTPItem(childNode, namespaceManager, solutionXmlInterface))
                Case AddOffPageConnectionLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New AddOffPageConnectionLTPItem(childNode, namespaceManager, solutionXmlInterface))
                Case DeleteOffPageConnectionLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New DeleteOffPageConnectionLTPItem(childNode, namespaceManager, solutionXmlInterface))
                Case ClearDeliverableOffPageConnectorsLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New ClearDeliverableOffPageConnectorsLTPItem(childNode, namespaceManager, solutionXmlInterface))
            End Select
        Next
    End Sub

    ''' <summary>
    ''' With no sub-items the result is an empty string.
    ''' </summary>
    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Dim xmlOutput As New StringBuilder
        If Me.HasItems Then
            xmlOutput.AppendFormat("<{0}>", XML_TAG_NAME)
            For Each item As LoadTimeProcessingItem In Me._subItems
                xmlOutput.Append(item.Serialize(solutionXmlInterface))
            Next
            xmlOutput.AppendFormat("</{0}>", XML_TAG_NAME)
        End If
        Return xmlOutput.ToString
    End Function

End Class
