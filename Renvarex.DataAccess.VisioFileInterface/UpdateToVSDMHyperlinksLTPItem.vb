' Container for UpdateToVSDMHyperlinkLTPItem entries under an UpdateToVSDMHyperlinks element.
' Loading walks the direct children and keeps only those named UpdateToVSDMHyperlink, in document
' order. Saving writes each kept item back through its own Serialize inside the wrapper.
Imports System.Xml
Imports System.Text

Public NotInheritable Class UpdateToVSDMHyperlinksLTPItem
    Inherits ContainerLTPItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "UpdateToVSDMHyperlinks"

#End Region


#Region " Constructor "

    Public Sub New()
        ' Do nothing more.
    End Sub

    Public Sub New(ByVal xmlNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        For Each childNode As XmlNode In xmlNode.ChildNodes
            ' Matching is on the full element name, so prefixed elements, text and comments are
            ' skipped.
            Select Case childNode.Name
                Case UpdateToVSDMHyperlinkLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New UpdateToVSDMHyperlinkLTPItem(childNode, namespaceManager, solutionXmlInterface))
            End Select
        Next
    End Sub

#End Region


#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Dim xmlOutput As New StringBuilder

        ' With no items the wrapper is left out and the result is an empty string.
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
