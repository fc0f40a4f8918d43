' Represents one file to generate from a catalogue, named by FileRef, together with the pages to
' generate into it. Reading an XML node fills FileRef. It then adds one
' GeneratePageFromCatalogueLTPItem for each matching child to the inherited sub-item list, in
' document order. Serialize writes the same structure back, with FileRef first and each page
' written by its own Serialize.
Imports System.Xml
Imports System.Text

Public NotInheritable Class GenerateFileFromCatalogueLTPItem
    Inherits ContainerLTPItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "GenerateFileFromCatalogue"

#End Region


#Region " Properties "

    Private _FileRef As String
    Public Property FileRef() As String
        Get
            Return _FileRef
        End Get
        Set(ByVal value As String)
            _FileRef = value
        End Set
    End Property

#End Region


#Region " Constructor "

    Public Sub New(ByVal fileRef As String)
        Me.FileRef = fileRef
    End Sub

    Public Sub New(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        Me.FileRef = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "FileRef"))

        ' Only children named GeneratePageFromCatalogue become sub-items. Each page item reads its
        ' own PageRef.
        For Each pageNode As XmlNode In Me.GetChildNodes(itemNode, namespaceManager, "GeneratePageFromCatalogue")
            Me._subItems.Add(New GeneratePageFromCatalogueLTPItem(pageNode, namespaceManager, solutionXmlInterface))
        Next

    End Sub

#End Region


#Region " Read Methods "

    ''' <summary>
    ''' Gives a typed view of the page items through the inherited ReadLTPItem.
    ''' </summary>
    Public Function ReadGeneratePageFromCatalogue() As GeneratePageFromCatalogueLTPItem()
        Return Me.ReadLTPItem(Of GeneratePageFromCatalogueLTPItem)()
    End Function

#End Region


#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Dim xmlOutput As New StringBuilder

        ' When HasItems is False the result is an empty string, so FileRef is not written for a
        ' file with no pages.
        If Me.HasItems Then
            xmlOutput.AppendFormat("<{0}>", XML_TAG_NAME)

            xmlOutput.AppendFormat("<FileRef>{0}</FileRef>", solutionXmlInterface.XmlEncodeString(Me.FileRef))

            For Each item As LoadTimeProcessingItem In Me._subItems
                xmlOutput.Append(item.Serialize(solutionXmlInterface))
            Next

            xmlOutput.AppendFormat("</{0}>", XML_TAG_NAME)
        End If

        Return xmlOutput.ToString
    End Function

#End Region

End Class
