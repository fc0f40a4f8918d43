' Container for ReplaceHyperlinkLTPItem rules under a ReplaceHyperlinks element. Loading keeps
' only the direct children whose name equals ReplaceHyperlink, in their original order. Saving
' writes each rule back through its own Serialize inside the wrapper.
Imports System.Xml
Imports System.Text

Public NotInheritable Class ReplaceHyperlinksLTPItem
    Inherits ContainerLTPItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "ReplaceHyperlinks"

#End Region


#Region " Constructor "

    Public Sub New()
        ' Do nothing more.
    End Sub

    Public Sub New(ByVal xmlNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        For Each childNode As XmlNode In xmlNode.ChildNodes
            ' Children with any other name, including text and comment nodes, are skipped without
            ' error.
            Select Case childNode.Name
                Case ReplaceHyperlinkLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New ReplaceHyperlinkLTPItem(childNode, namespaceManager, solutionXmlInterface))
            End Select
        Next
    End Sub

#End Region

#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Dim xmlOutput As New StringBuilder

        ' An empty container serializes to an empty string rather than an empty element.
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
