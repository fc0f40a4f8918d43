' Container that groups RefreshFromCatalogueLTPItem entries under one
' RefreshPropertiesFromCatalogue element. The XML constructor walks the node's direct children and
' keeps only those named RefreshFromCatalogue, in document order. Serialize writes the kept items
' back inside the wrapper, each through its own Serialize.
Imports System.Xml
Imports System.Text

Public NotInheritable Class RefreshPropertiesFromCatalogueLTPItem
    Inherits ContainerLTPItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "RefreshPropertiesFromCatalogue"

#End Region


#Region " Constructor "

    Public Sub New()
        ' Do nothing more.
    End Sub

    Public Sub New(ByVal xmlNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        For Each childNode As XmlNode In xmlNode.ChildNodes
            ' Name includes any namespace prefix, so a prefixed element does not match. Text,
            ' comment and other elements fall through the Select and are dropped.
            Select Case childNode.Name
                Case RefreshFromCatalogueLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New RefreshFromCatalogueLTPItem(childNode, namespaceManager, solutionXmlInterface))
            End Select
        Next
    End Sub

#End Region


#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Dim xmlOutput As New StringBuilder

        ' With no items the wrapper is left out, not written empty, and an empty string is
        ' returned.
        If Me.HasItems Then
            xmlOutput.AppendFormat("<{0}>", XML_TAG_NAME)

            For Each item As LoadTimeProcessingItem In Me._subItems
                xmlOutput.Append(item.Serialize(solutionXmlInterface))
            Next

            xmlOutput.AppendFormat("</{0}>", XML_TAG_NAME)
        End If

        Return xmlOutput.ToString
    End Function

#End Region

End Class
