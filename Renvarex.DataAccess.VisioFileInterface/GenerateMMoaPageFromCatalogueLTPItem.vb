''' <summary>
''' Carries a catalogue file name and a layout style for one load-time step and converts them to and
''' from a GenerateMMoaPageFromCatalogue element. The XML-node constructor reads the same two child
''' elements that Serialize writes. Each value goes through the solution interface's XmlEncodeString
''' when written and XmlDecodeString when read.
''' </summary>
Public NotInheritable Class GenerateMMoaPageFromCatalogueLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "GenerateMMoaPageFromCatalogue"

    Public Property CatalogueFileName As String
    Public Property LayoutStyle As String

    Public Sub New(ByVal catalogueFileName As String, ByVal layoutStyle As String)

        Me.CatalogueFileName = catalogueFileName
        Me.LayoutStyle = layoutStyle

    End Sub

    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)

        CatalogueFileName = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "CatalogueFileName"))
        LayoutStyle = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "LayoutStyle"))

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0}><CatalogueFileName>{1}</CatalogueFileName><LayoutStyle>{2}</LayoutStyle></{0}>",
                             XML_TAG_NAME,
                             solutionXmlInterface.XmlEncodeString(CatalogueFileName),
                             solutionXmlInterface.XmlEncodeString(LayoutStyle))
    End Function
End Class
