' Top level of a three-level tree: a catalogue file name holding GenerateFileFromCatalogue items,
' each of which holds GeneratePageFromCatalogue items. The XML constructor reads CatalogueFileName
' and then builds each file item, and each file item builds its own pages. One call therefore
' rebuilds the whole tree. Serialize descends the same way, calling each sub-item's Serialize
' inside this element.
Imports System.Xml
Imports System.Text

Public NotInheritable Class GenerateFromCatalogueLTPItem
    Inherits ContainerLTPItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "GenerateFromCatalogue"

#End Region

#Region " Properties "

    Private _CatalogueFileName As String
    Public Property CatalogueFileName() As String
        Get
            Return _CatalogueFileName
        End Get
        Set(ByVal value As String)
            _CatalogueFileName = value
        End Set
    End Property

#End Region

#Region " Constructor "

    Public Sub New(ByVal catalogueFileName As String)
        Me.CatalogueFileName = catalogueFileName
    End Sub

    Public Sub New(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        Me.CatalogueFileName = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "CatalogueFileName"))

        ' Children are matched by element name. Each file item parses its own page children, so
        ' nesting is handled one level at a time.
        For Each fileNode As XmlNode In Me.GetChildNodes(itemNode, namespaceManager, "GenerateFileFromCatalogue")
            Me._subItems.Add(New GenerateFileFromCatalogueLTPItem(fileNode, namespaceManager, solutionXmlInterface))
        Next
    End Sub

#End Region

#Region " Read Methods "

    ''' <summary>
    ''' Gives a typed view of the file items through the inherited ReadLTPItem.
    ''' </summary>
    Public Function ReadGenerateFileFromCatalogue() As GenerateFileFromCatalogueLTPItem()
        Return Me.ReadLTPItem(Of GenerateFileFromCatalogueLTPItem)()
    End Function

#End Region

#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Dim xmlOutput As New StringBuilder

        ' When HasItems is False nothing is written, not even CatalogueFileName.
        If Me.HasItems Then
            xmlOutput.AppendFormat("<{0}>", XML_TAG_NAME)

            xmlOutput.AppendFormat("<CatalogueFileName>{0}</CatalogueFileName>", solutionXmlInterface.XmlEncodeString(Me.CatalogueFileName))

            For Each item As LoadTimeProcessingItem In Me._subItems
                xmlOutput.Append(item.Serialize(solutionXmlInterface))
            Next

            xmlOutput.AppendFormat("</{0}>", XML_TAG_NAME)
        End If

        Return xmlOutput.ToString
    End Function


#End Region

End Class
