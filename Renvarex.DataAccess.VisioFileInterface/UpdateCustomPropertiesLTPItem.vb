' Groups UpdateCustomPropertyLTPItem entries under one UpdateCustomProperties element, using the
' _subItems list and HasItems inherited from ContainerLTPItem. The XML-node constructor walks the
' node's direct children and keeps only those whose name matches the single-property tag, skipping
' anything else without error. Serialize wraps each sub-item's own output in the container tag.
Imports System.Text

Public NotInheritable Class UpdateCustomPropertiesLTPItem
    Inherits ContainerLTPItem

    Public Const XML_TAG_NAME As String = "UpdateCustomProperties"

    Public Sub New()

    End Sub

    Public Sub New(ByVal xmlNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)

        For Each itemNode As Xml.XmlNode In xmlNode.ChildNodes
            Select Case itemNode.Name
                Case UpdateCustomPropertyLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New UpdateCustomPropertyLTPItem(itemNode, namespaceManager, solutionXmlInterface))
            End Select
        Next

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Dim updateBuilder As New StringBuilder()
        ' When HasItems is false, Serialize returns an empty string and writes no wrapper element
        ' at all.
        If Me.HasItems Then
            updateBuilder.AppendFormat("<{0}>", XML_TAG_NAME)
            For Each item As LoadTimeProcessingItem In _subItems
                updateBuilder.Append(item.Serialize(solutionXmlInterface))
            Next
            updateBuilder.AppendFormat("</{0}>", XML_TAG_NAME)

        End If
        Return updateBuilder.ToString()
    End Function

End Class
