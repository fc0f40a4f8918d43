' Container that holds both ReplaceShapeLTPItem and ReplaceBackgroundLTPItem entries under one
' ReplaceShapes element. The XML constructor dispatches on each direct child's element name,
' builds whichever item type matches, and keeps them in document order. Shape and background items
' can therefore be interleaved, and Serialize writes each one back in that same order.
Imports System.Xml
Imports System.Text

Public NotInheritable Class ReplaceShapesLTPItem
    Inherits ContainerLTPItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "ReplaceShapes"

#End Region


#Region " Constructor "

    Public Sub New()
        ' Do nothing more.
    End Sub

    Public Sub New(ByVal xmlNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        For Each childNode As XmlNode In xmlNode.ChildNodes
            ' Any name other than the two tag constants, such as #text or #comment nodes, is
            ' ignored.
            Select Case childNode.Name
                Case ReplaceShapeLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New ReplaceShapeLTPItem(childNode, namespaceManager, solutionXmlInterface))
                Case ReplaceBackgroundLTPItem.XML_TAG_NAME
                    Me._subItems.Add(New ReplaceBackgroundLTPItem(childNode, namespaceManager, solutionXmlInterface))
            End Select
        Next
    End Sub

#End Region

#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Dim xmlOutput As New StringBuilder

        ' Nothing at all is written when there are no items.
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
