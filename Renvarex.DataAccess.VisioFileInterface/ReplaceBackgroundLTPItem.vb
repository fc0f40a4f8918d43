' Holds one background replacement, made of a stencil, an update flag and a background shape name,
' stored as a ReplaceBackground element. It shares the ReplaceShapes container with
' ReplaceShapeLTPItem, and the container tells the two apart by this element name. Strings pass
' through XmlDecodeString on load and XmlEncodeString on save. The flag goes through
' Convert.ToBoolean on load and Boolean formatting on save.
Imports System.Xml

Public NotInheritable Class ReplaceBackgroundLTPItem
    Inherits LoadTimeProcessingItem

#Region " Constants "

    Public Const XML_TAG_NAME As String = "ReplaceBackground"

#End Region

#Region " Properties "

    Private _Stencil As String
    Public Property Stencil() As String
        Get
            Return _Stencil
        End Get
        Set(ByVal value As String)
            _Stencil = value
        End Set
    End Property

    Private _UpdateBackground As Boolean
    Public Property UpdateBackground() As Boolean
        Get
            Return _UpdateBackground
        End Get
        Set(ByVal value As Boolean)
            _UpdateBackground = value
        End Set
    End Property

    Private _BackgroundShape As String
    Public Property BackgroundShape() As String
        Get
            Return _BackgroundShape
        End Get
        Set(ByVal value As String)
            _BackgroundShape = value
        End Set
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Values are stored unchecked. The flag defaults to nothing special and is simply copied.
    ''' </summary>
    Public Sub New(ByVal stencil As String, ByVal updateBackground As Boolean, ByVal backgroundShape As String)
        Me.Stencil = stencil
        Me.UpdateBackground = updateBackground
        Me.BackgroundShape = backgroundShape
    End Sub

    Public Sub New(ByVal itemNode As XmlNode, ByVal namespaceManager As XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)
        Me.Stencil = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "Stencil"))
        ' Convert.ToBoolean ignores case and reads the "True" or "False" that Serialize writes.
        ' Any other text throws FormatException, which propagates out of the containing
        ' ReplaceShapesLTPItem constructor as well.
        Me.UpdateBackground = Convert.ToBoolean(Me.GetChildValue(itemNode, namespaceManager, "UpdateBackground"))
        Me.BackgroundShape = solutionXmlInterface.XmlDecodeString(Me.GetChildValue(itemNode, namespaceManager, "BackgroundShape"))
    End Sub

#End Region

#Region " Serialization "

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' The flag is formatted by String.Format as "True" or "False". Example: UpdateBackground
        ' False gives <UpdateBackground>False</UpdateBackground> between the encoded Stencil and
        ' BackgroundShape.
        Return String.Format("<{0}><Stencil>{1}</Stencil><UpdateBackground>{2}</UpdateBackground><BackgroundShape>{3}</BackgroundShape></{0}>", XML_TAG_NAME, solutionXmlInterface.XmlEncodeString(Me.Stencil), Me.UpdateBackground, solutionXmlInterface.XmlEncodeString(Me.BackgroundShape))
    End Function

#End Region

End Class
