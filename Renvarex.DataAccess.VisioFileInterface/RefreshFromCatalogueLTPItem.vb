' Describes one property refresh on a shape: the shape name, its unique id, the property name and
' the value to set. The XML constructor reads the four child elements and Serialize writes them
' back. The fields are not handled alike: only PropertyName and NewValue go through the solution
' interface's decode step on load. RefreshPropertiesFromCatalogueLTPItem collects items of this
' class from its children.
Imports System.Security
Imports System.Xml

Public NotInheritable Class RefreshFromCatalogueLTPItem
    Inherits LoadTimeProcessingItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "RefreshFromCatalogue"

#End Region

#Region " Properties "

    Private _ShapeName As String
    Public Property ShapeName() As String
        Get
            Return _ShapeName
        End Get
        Set(ByVal value As String)
            _ShapeName = value
        End Set
    End Property

    Private _UniqueId As String
    Public Property UniqueId() As String
        Get
            Return _UniqueId
        End Get
        Set(ByVal value As String)
            _UniqueId = value
        End Set
    End Property

    Private _PropertyName As String
    Public Property PropertyName() As String
        Get
            Return _PropertyName
        End Get
        Set(ByVal value As String)
            _PropertyName = value
        End Set
    End Property

    Private _NewValue As String
    Public Property NewValue() As String
        Get
            Return _NewValue
        End Get
        Set(ByVal value As String)
            _NewValue = value
        End Set
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Stores the four values as given. No check links UniqueId to ShapeName.
    ''' </summary>
    Public Sub New(ByVal shapeName As String, ByVal uniqueId As String, ByVal propertyName As String, ByVal newValue As String)
        Me.ShapeName = shapeName
        Me.UniqueId = uniqueId
        Me.PropertyName = propertyName
        Me.NewValue = newValue
    End Sub

    Public Sub New(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        ' ShapeName is not passed through XmlDecodeString. This matches Serialize, which escapes
        ' it with SecurityElement.Escape instead of XmlEncodeString.
        Me.ShapeName = Me.GetChildValue(itemNode, namespaceManager, "ShapeName")
        ' The element is spelled UniqueID with a capital D. XML names are case-sensitive, so this
        ' string must match the tag Serialize writes exactly.
        Me.UniqueId = Me.GetChildValue(itemNode, namespaceManager, "UniqueID")
        ' PropertyName and NewValue are the only two fields paired with XmlEncodeString on the way
        ' out.
        Me.PropertyName = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "PropertyName"))
        Me.NewValue = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "NewValue"))
    End Sub

#End Region


#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' Only PropertyName and NewValue pass through XmlEncodeString. ShapeName is escaped as plain
        ' XML text, and UniqueId goes into the markup exactly as held.
        Return String.Format("<{0}><ShapeName>{1}</ShapeName><UniqueID>{2}</UniqueID><PropertyName>{3}</PropertyName><NewValue>{4}</NewValue></{0}>", XML_TAG_NAME, SecurityElement.Escape(Me.ShapeName), Me.UniqueId, solutionXmlInterface.XmlEncodeString(Me.PropertyName), solutionXmlInterface.XmlEncodeString(Me.NewValue))
    End Function

#End Region

End Class
