' Holds one shape replacement rule: the shape to find, its replacement, the stencil, and two flags
' for preserving properties and replacing variants. The XML constructor reads five child elements,
' decoding the three strings with XmlDecodeString and parsing the flags with Convert.ToBoolean.
' Serialize writes the same five elements back, encoding the strings with XmlEncodeString.
' ReplaceShapesLTPItem builds these from children named ReplaceShape, alongside
' ReplaceBackgroundLTPItem entries.
Imports System.Xml

Public NotInheritable Class ReplaceShapeLTPItem
    Inherits LoadTimeProcessingItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "ReplaceShape"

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

    Private _Stencil As String
    Public Property Stencil() As String
        Get
            Return _Stencil
        End Get
        Set(ByVal value As String)
            _Stencil = value
        End Set
    End Property

    Private _PreserveProperties As Boolean
    Public Property PreserveProperties() As Boolean
        Get
            Return _PreserveProperties
        End Get
        Set(ByVal value As Boolean)
            _PreserveProperties = value
        End Set
    End Property

    Private _ReplaceVariants As Boolean
    Public Property ReplaceVariants() As Boolean
        Get
            Return _ReplaceVariants
        End Get
        Set(ByVal value As Boolean)
            _ReplaceVariants = value
        End Set
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Values are stored as given. Nothing is checked, so null or empty strings pass straight
    ''' through to Serialize.
    ''' </summary>
    Public Sub New(ByVal find As String, ByVal replace As String, ByVal stencil As String, ByVal preserveProperties As Boolean, ByVal replaceVariants As Boolean)
        Me.Find = find
        Me.Replace = replace
        Me.Stencil = stencil
        Me.PreserveProperties = preserveProperties
        Me.ReplaceVariants = replaceVariants
    End Sub

    Public Sub New(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        Me.Find = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "Find"))
        Me.Replace = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "Replace"))
        Me.Stencil = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "Stencil"))
        ' Each flag must read "true" or "false" in any letter case. The "True" or "False" that
        ' Serialize writes satisfies this, while blank text throws FormatException.
        Me.PreserveProperties = Convert.ToBoolean(Me.GetChildValue(itemNode, namespaceManager, "PreserveProperties"))
        Me.ReplaceVariants = Convert.ToBoolean(Me.GetChildValue(itemNode, namespaceManager, "ReplaceVariants"))
    End Sub

#End Region

#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' String.Format writes the two Booleans as "True" and "False", whereas
        ' ReplaceHyperlinkLTPItem lowers them; both forms load back. Example: PreserveProperties
        ' True and ReplaceVariants False give
        ' <PreserveProperties>True</PreserveProperties><ReplaceVariants>False</ReplaceVariants>.
        Return String.Format("<{0}><Find>{1}</Find><Replace>{2}</Replace><Stencil>{3}</Stencil><PreserveProperties>{4}</PreserveProperties><ReplaceVariants>{5}</ReplaceVariants></{0}>", XML_TAG_NAME, solutionXmlInterface.XmlEncodeString(Me.Find), solutionXmlInterface.XmlEncodeString(Me.Replace), solutionXmlInterface.XmlEncodeString(Me.Stencil), Me.PreserveProperties, Me.ReplaceVariants)
    End Function

#End Region


End Class
