' Holds one request to change the overall approval status, made of three strings and two flags,
' and turns it to and from an XML fragment named ChangeOverallApprovalStatus. One constructor
' takes the values directly. The other reads them from the child elements of an existing node,
' passing the strings through the solution interface's XmlDecodeString and the flags through
' Convert.ToBoolean. Serialize reverses this and encodes the strings with XmlEncodeString. The
' child element names in the constructor and in Serialize must stay identical for a written item
' to load back.
Imports System.Xml

Public NotInheritable Class ChangeOverallApprovalStatusLTPItem
    Inherits LoadTimeProcessingItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "ChangeOverallApprovalStatus"

#End Region

#Region " Properties "

    Private _ApprovalStatusProperties As String
    Public Property ApprovalStatusProperties() As String
        Get
            Return _ApprovalStatusProperties
        End Get
        Set(ByVal value As String)
            _ApprovalStatusProperties = value
        End Set
    End Property

    Private _ApprovedDesignator As String
    Public Property ApprovedDesignator() As String
        Get
            Return _ApprovedDesignator
        End Get
        Set(ByVal value As String)
            _ApprovedDesignator = value
        End Set
    End Property

    Private _IncrementVersion As Boolean
    Public Property IncrementVersion() As Boolean
        Get
            Return _IncrementVersion
        End Get
        Set(ByVal value As Boolean)
            _IncrementVersion = value
        End Set
    End Property

    Private _IncrementRevision As Boolean
    Public Property IncrementRevision() As Boolean
        Get
            Return _IncrementRevision
        End Get
        Set(ByVal value As Boolean)
            _IncrementRevision = value
        End Set
    End Property

    Private _NodeUniqueId As String
    Public Property NodeUniqueId() As String
        Get
            Return _NodeUniqueId
        End Get
        Set(ByVal value As String)
            _NodeUniqueId = value
        End Set
    End Property


#End Region

#Region " Constructor "

    ''' <summary>
    ''' Values are stored as given with no checks, so null or empty strings reach Serialize
    ''' unchanged.
    ''' </summary>
    Public Sub New(ByVal approvalStatusProperties As String, ByVal approvedDesignator As String, ByVal incrementVersion As Boolean, ByVal incrementRevision As Boolean, ByVal nodeUniqueId As String)
        Me.ApprovalStatusProperties = approvalStatusProperties
        Me.ApprovedDesignator = approvedDesignator
        Me.IncrementVersion = incrementVersion
        Me.IncrementRevision = incrementRevision
        Me.NodeUniqueId = nodeUniqueId
    End Sub

    ''' <summary>
    ''' Each value is the text of the named child element of itemNode, found through
    ''' namespaceManager. Convert.ToBoolean accepts "True" or "False" in any letter case, so the
    ''' text Serialize writes reads back. Any other text, including an empty string, throws
    ''' FormatException.
    ''' </summary>
    Public Sub New(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        Me.ApprovalStatusProperties = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "ApprovalStatusProperties"))
        Me.ApprovedDesignator = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "ApprovedDesignator"))
        Me.IncrementVersion = Convert.ToBoolean(Me.GetChildValue(itemNode, namespaceManager, "IncrementVersion"))
        Me.IncrementRevision = Convert.ToBoolean(Me.GetChildValue(itemNode, namespaceManager, "IncrementRevision"))
        Me.NodeUniqueId = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "NodeUniqueId"))
    End Sub

#End Region

#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' String.Format uses {0} for both the opening and the closing tag and turns each Boolean
        ' into "True" or "False". Example: IncrementVersion True and IncrementRevision False give
        ' <IncrementVersion>True</IncrementVersion><IncrementRevision>False</IncrementRevision>.
        Return String.Format("<{0}><ApprovalStatusProperties>{1}</ApprovalStatusProperties><ApprovedDesignator>{2}</ApprovedDesignator><IncrementVersion>{3}</IncrementVersion><IncrementRevision>{4}</IncrementRevision><NodeUniqueId>{5}</NodeUniqueId></{0}>", XML_TAG_NAME, solutionXmlInterface.XmlEncodeString(Me.ApprovalStatusProperties), solutionXmlInterface.XmlEncodeString(Me.ApprovedDesignator), Me.IncrementVersion, Me.IncrementRevision, solutionXmlInterface.XmlEncodeString(Me.NodeUniqueId))
    End Function

#End Region

End Class
