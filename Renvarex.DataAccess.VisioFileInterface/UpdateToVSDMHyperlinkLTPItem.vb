' Holds a pair of paths for a VDX file, one relative and one full, stored as an
' UpdateToVSDMHyperlink element. Both paths are decoded with XmlDecodeString when read from their
' child elements and encoded with XmlEncodeString when written, so each encode has a matching
' decode. UpdateToVSDMHyperlinksLTPItem collects these items.
Imports System.Xml

Public NotInheritable Class UpdateToVSDMHyperlinkLTPItem
    Inherits LoadTimeProcessingItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "UpdateToVSDMHyperlink"

#End Region

#Region " Properties "

    Private _RelativePathVDX As String
    Public Property RelativePathVDX() As String
        Get
            Return _RelativePathVDX
        End Get
        Set(ByVal value As String)
            _RelativePathVDX = value
        End Set
    End Property

    Private _FullPathVDX As String
    Public Property FullPathVDX() As String
        Get
            Return _FullPathVDX
        End Get
        Set(ByVal value As String)
            _FullPathVDX = value
        End Set
    End Property


#End Region

#Region " Constructor "

    ''' <summary>
    ''' No check ties the two paths together; each is stored as given.
    ''' </summary>
    Public Sub New(ByVal relativePathVDX As String, ByVal fullPathVDX As String)
        Me.RelativePathVDX = relativePathVDX
        Me.FullPathVDX = fullPathVDX
    End Sub

    Public Sub New(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        ' Both child names must match the tags in Serialize exactly. XML names are case-sensitive,
        ' so RelativePathVDX and FullPathVDX must keep their capital letters.
        Me.RelativePathVDX = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "RelativePathVDX"))
        Me.FullPathVDX = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "FullPathVDX"))
    End Sub

#End Region

#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0}><RelativePathVDX>{1}</RelativePathVDX><FullPathVDX>{2}</FullPathVDX></{0}>", XML_TAG_NAME, solutionXmlInterface.XmlEncodeString(Me.RelativePathVDX), solutionXmlInterface.XmlEncodeString(Me.FullPathVDX))
    End Function

#End Region

End Class
