' Leaf item that names one page to generate from a catalogue. It reads PageRef from a child
' element, decoding it, and writes it back encoded inside a GeneratePageFromCatalogue element.
Imports System.Xml

Public NotInheritable Class GeneratePageFromCatalogueLTPItem
    Inherits LoadTimeProcessingItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "GeneratePageFromCatalogue"

#End Region

#Region " Properties "

    Private _PageRef As String
    Public Property PageRef() As String
        Get
            Return _PageRef
        End Get
        Set(ByVal value As String)
            _PageRef = value
        End Set
    End Property


#End Region

#Region " Constructor "

    Public Sub New(ByVal pageRef As String)
        Me.PageRef = pageRef
    End Sub

    Public Sub New(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        Me.PageRef = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "PageRef"))
    End Sub

#End Region

#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' This tag name must stay equal to the name GenerateFileFromCatalogueLTPItem passes to
        ' GetChildNodes, or written pages are not found again on load.
        Return String.Format("<{0}><PageRef>{1}</PageRef></{0}>", XML_TAG_NAME, solutionXmlInterface.XmlEncodeString(Me.PageRef))
    End Function

#End Region

End Class
