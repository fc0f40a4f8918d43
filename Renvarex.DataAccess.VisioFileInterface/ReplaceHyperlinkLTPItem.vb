' Holds one hyperlink find-and-replace rule with a case-sensitivity flag and round-trips it
' through a ReplaceHyperlink element. Find and Replace are decoded on load and encoded on save
' through the solution interface. The flag is parsed with Convert.ToBoolean.
' ReplaceHyperlinksLTPItem collects these rules from its children.
Imports System.Xml

Public NotInheritable Class ReplaceHyperlinkLTPItem
    Inherits LoadTimeProcessingItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "ReplaceHyperlink"

#End Region

#Region " Properties "

    Private _Find As String
    Public Property Find() As String
        Get
            Return _Find
        End Get
        Set(ByVal value As String)
            _Find = value
        End Set
    End Property

    Private _Replace As String
    Public Property Replace() As String
        Get
            Return _Replace
        End Get
        Set(ByVal value As String)
            _Replace = value
        End Set
    End Property

    Private _CaseSensitive As Boolean
    Public Property CaseSensitive() As Boolean
        Get
            Return _CaseSensitive
        End Get
        Set(ByVal value As Boolean)
            _CaseSensitive = value
        End Set
    End Property

#End Region

#Region " Constructor "

    Public Sub New(ByVal find As String, ByVal replace As String, ByVal caseSensitive As Boolean)
        Me.Find = find
        Me.Replace = replace
        Me.CaseSensitive = caseSensitive
    End Sub

    Public Sub New(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        Me.Find = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "Find"))
        Me.Replace = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "Replace"))
        ' Convert.ToBoolean ignores case, so both the lower-case text Serialize writes and "True"
        ' or "False" load. Blank text throws FormatException.
        Me.CaseSensitive = Convert.ToBoolean(Me.GetChildValue(itemNode, namespaceManager, "CaseSensitive"))
    End Sub

#End Region

#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' Unlike the other items here, this flag is written in lower case, as "true" or "false".
        ' Example: CaseSensitive True gives <CaseSensitive>true</CaseSensitive>.
        Return String.Format("<{0}><Find>{1}</Find><Replace>{2}</Replace><CaseSensitive>{3}</CaseSensitive></{0}>", XML_TAG_NAME, solutionXmlInterface.XmlEncodeString(Me.Find), solutionXmlInterface.XmlEncodeString(Me.Replace), Me.CaseSensitive.ToString.ToLower)
    End Function

#End Region


End Class
