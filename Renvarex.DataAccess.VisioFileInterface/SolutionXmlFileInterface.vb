' Base for classes that read and edit the solution XML element of a Visio file. A subclass sets
' SolutionXmlElement and SolutionXmlNamespaceManager, the manager coming from GetNamespaceManager.
' It then calls Initialise, which records the document type from the first child element's local
' name. Initialise also reads that element's Version and NoVbaSupported children, plus
' UndergoingApproval for maps. Every lookup uses the "visio" prefix, so the manager must be set
' before Initialise or any node lookup. The stored type name drives GetLoadTimeProcessingNode and
' GetPNDocumentTypeNode, and setting PNDocumentTypeString renames that element in the XML.
Imports System.Xml
Imports System.Net

Public MustInherit Class SolutionXmlFileInterface
    Implements IDisposable

#Region " Constants "

    Public Const MAP_CURRENT_VERSION As String = "21"
    ''' <summary>
    ''' Prefix that GetNamespaceManager binds and that every XPath in these classes uses.
    ''' </summary>
    Public Const NAMESPACE_DEFAULT As String = "visio"
    Protected Const SOLUTIONXML_NAME_PROCESSNAVIGATOR As String = "Process Navigator"

#End Region ' Constants


#Region " Properties "

#Region " Public "

    ' Not so much the file type as the object type, hence - N.B., these constants are used by nodes that 
    ' are immediately descendent from the root node.
    Public Const PN_DOCUMENT_TYPE_MAP As String = "Map"
    Public Const PN_DOCUMENT_TYPE_PROCESSHIERARCHY As String = "ProcessHierarchy"
    Public Const PN_DOCUMENT_TYPE_PLANNINGCHART As String = "PlanningChart"
    Public Const PN_DOCUMENT_TYPE_E2EDIAGRAM As String = "E2EDiagram"

#End Region


#Region " Public read-only "

    ''' <summary>
    ''' Becomes True only when Initialise finds a Version element under the document type node.
    ''' </summary>
    Public Property IsProcessNavigatorFile() As Boolean
        Protected Set(ByVal value As Boolean)
            Me._isProcessNavigatorFile = value
        End Set
        Get
            Return Me._isProcessNavigatorFile
        End Get
    End Property

    Public Property Version() As String
        Protected Set(ByVal value As String)
            Me._version = value
        End Set
        Get
            Return Me._version
        End Get
    End Property

    Public Property NoVbaSupported() As Boolean
        Protected Set(ByVal value As Boolean)
            Me._NoVbaSupported = value
        End Set
        Get
            Return Me._NoVbaSupported
        End Get
    End Property


    Public Property UndergoingApproval() As Boolean
        Protected Set(ByVal value As Boolean)
            Me._undergoingApproval = value
        End Set
        Get
            Return Me._undergoingApproval
        End Get
    End Property

#End Region

#Region " Public read-write "

    ''' <summary>
    ''' XML elements cannot be renamed, so the setter builds a new element with the new name in the
    ''' same namespace, moves the old inner XML into it and swaps it in. Attributes of the old
    ''' element are not carried over. The old node is found through the stored type name, so
    ''' _pnDocumentType changes only after the swap. That node must be a direct child of
    ''' SolutionXmlElement for ReplaceChild to work.
    ''' </summary>
    Public Property PNDocumentTypeString() As String
        Set(ByVal value As String)
            Dim node As Xml.XmlElement = CType(GetPNDocumentTypeNode(), XmlElement)
            Dim newElement As Xml.XmlElement = node.OwnerDocument.CreateElement(value, node.NamespaceURI)
            Dim typeNodeXml As String = node.InnerXml
            Me.SolutionXmlElement.ReplaceChild(newElement, node)
            newElement.InnerXml = typeNodeXml
            node = Nothing
            Me._pnDocumentType = value
        End Set
        Get
            Return Me._pnDocumentType
        End Get
    End Property

#End Region

#Region " Public: Inherited Object Properties "

    ''' <summary>
    ''' Returns the text unchanged; being Overridable, a subclass can substitute its own decoding.
    ''' </summary>
    Public Overridable Function XmlDecodeString(value As String) As String
        Return value
    End Function ' XmlDecodeString

    Public Overridable Function XmlEncodeString(value As String) As String
        ' Escapes markup characters, so "a<b & c" becomes "a&lt;b &amp; c".
        Return WebUtility.HtmlEncode(value)
    End Function ' XmlEncodeString

#End Region

#Region " Private variables "

    Private _isProcessNavigatorFile As Boolean
    Private _version As String
    Private _NoVbaSupported As Boolean
    Private _pnDocumentType As String
    Private _undergoingApproval As Boolean

    Private _fileName As String

#End Region

#Region " Protected variables "

    Private _solutionXmlElement As XmlElement

    Private _solutionXmlNamespaceManager As XmlNamespaceManager

#End Region

#Region " Private & Protected properties "

    ''' <summary>
    ''' Set only by the constructor.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return Me._fileName
        End Get
        Private Set(ByVal value As String)
            Me._fileName = value
        End Set
    End Property

    Public Property SolutionXmlNamespaceManager() As XmlNamespaceManager
        Protected Set(ByVal value As XmlNamespaceManager)
            Me._solutionXmlNamespaceManager = value
        End Set
        Get
            Return _solutionXmlNamespaceManager
        End Get
    End Property

    Public Property SolutionXmlElement() As XmlElement
        Protected Set(ByVal value As XmlElement)
            Me._solutionXmlElement = value
        End Set
        Get
            Return Me._solutionXmlElement
        End Get
    End Property

#End Region

#End Region ' Properties


#Region " Constructor & Destructor "

    ''' <summary>
    ''' Only stores the name and resets the parsed values; the XML itself is read in Initialise.
    ''' </summary>
    Protected Sub New(ByVal fileName As String)

        Me.FileName = fileName

        ' Initialise file properties
        Me.IsProcessNavigatorFile = False
        Me._pnDocumentType = Nothing
        Me.Version = Nothing

        Me.UndergoingApproval = False

        Me.SolutionXmlNamespaceManager = Nothing
        Me.SolutionXmlElement = Nothing

    End Sub ' New

    ''' <summary>
    ''' Drops the XML references, while the parsed values stay readable.
    ''' </summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose

        Me.SolutionXmlNamespaceManager = Nothing
        Me.SolutionXmlElement = Nothing

    End Sub

#End Region

#Region " Protected Functions & Sub-routines "


    ''' <summary>
    ''' Binds the prefix to the root element's namespace URI. XPath names without a prefix match
    ''' only elements in no namespace, so elements in a default namespace can be selected only
    ''' through a bound prefix such as "visio:".
    ''' </summary>
    Protected Function GetNamespaceManager(xmlDocument As XmlDocument, Optional defaultNamespaceName As String = Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface.NAMESPACE_DEFAULT) As XmlNamespaceManager
        Dim manager As XmlNamespaceManager = New XmlNamespaceManager(xmlDocument.NameTable)
        manager.AddNamespace(defaultNamespaceName, xmlDocument.DocumentElement.NamespaceURI)
        Return manager
    End Function ' GetNamespaceManager


    ''' <summary>
    ''' Does nothing when SolutionXmlElement is Nothing, leaving the constructor's defaults in
    ''' place.
    ''' </summary>
    Protected Overridable Sub Initialise()

        ' Loop through the child nodes until finds the main document node of interest. It may or may 
        ' not have been the initial node, there may have been processing instructions, etc.
        If Me.SolutionXmlElement IsNot Nothing Then
            ' "visio:*[1]" selects the first child element in that namespace, skipping text,
            ' comments and processing instructions.
            Dim theNodeOfInterest As XmlElement = _
                CType(Me.SolutionXmlElement.SelectSingleNode( _
                String.Format("{0}:*[1]", SolutionXmlFileInterface.NAMESPACE_DEFAULT), _
                Me.SolutionXmlNamespaceManager), _
                XmlElement _
            )
            If theNodeOfInterest IsNot Nothing Then

                ' Document node name

                Me._pnDocumentType = theNodeOfInterest.LocalName

                ' Version

                Dim nodeVersion As XmlElement = _
                    CType(theNodeOfInterest.SelectSingleNode( _
                    String.Format("{0}:Version", SolutionXmlFileInterface.NAMESPACE_DEFAULT), _
                    Me.SolutionXmlNamespaceManager), _
                    XmlElement _
                )
                If nodeVersion IsNot Nothing Then
                    Me.Version = nodeVersion.InnerText
                    Me.IsProcessNavigatorFile = True

                    nodeVersion = Nothing

                End If

                ' Vba Supported

                Dim nodeNoVbaSupported As XmlElement = _
                    CType(theNodeOfInterest.SelectSingleNode( _
                    String.Format("{0}:NoVbaSupported", SolutionXmlFileInterface.NAMESPACE_DEFAULT), _
                    Me.SolutionXmlNamespaceManager), _
                    XmlElement _
                )
                If nodeNoVbaSupported IsNot Nothing Then
                    ' CBool accepts "True" or "False" in any case, and numbers, so "0" gives
                    ' False. Any other text raises InvalidCastException.
                    Me.NoVbaSupported = CBool(nodeNoVbaSupported.InnerText)
                    nodeNoVbaSupported = Nothing
                End If

                ' Undergoing approval

                If Me.PNDocumentTypeString = SolutionXmlFileInterface.PN_DOCUMENT_TYPE_MAP Then

                    Dim nodeUndergoingApproval As XmlElement = _
                        CType(theNodeOfInterest.SelectSingleNode( _
                        String.Format("{0}:UndergoingApproval", SolutionXmlFileInterface.NAMESPACE_DEFAULT), _
                        Me.SolutionXmlNamespaceManager), _
                        XmlElement _
                    )
                    If nodeUndergoingApproval IsNot Nothing Then
                        Me.UndergoingApproval = CBool(nodeUndergoingApproval.InnerText)
                        nodeUndergoingApproval = Nothing
                    End If

                End If

                theNodeOfInterest = Nothing

            End If

        End If

    End Sub ' Initialise


    ''' <summary>
    ''' With type "Map" the path is "visio:Map/visio:LoadTimeProcessing". Returns Nothing when that
    ''' element is absent, and relies on Initialise having stored the type.
    ''' </summary>
    Public Function GetLoadTimeProcessingNode() As XmlNode
        Return Me.SolutionXmlElement.SelectSingleNode( _
            String.Format("{0}:{1}/{0}:LoadTimeProcessing", SolutionXmlFileInterface.NAMESPACE_DEFAULT, Me._pnDocumentType), _
            Me.SolutionXmlNamespaceManager _
        )
    End Function ' GetLoadTimeProcessingNode


    ' Looks the document type node up afresh each time rather than holding on to a node object,
    ' which could otherwise be lost when accessed from VBA.
    Protected Function GetPNDocumentTypeNode() As XmlNode
        ' With type "Map" this selects "visio:Map" directly under the solution element, or Nothing
        ' when there is none.
        Return Me.SolutionXmlElement.SelectSingleNode( _
            String.Format("{0}:{1}", SolutionXmlFileInterface.NAMESPACE_DEFAULT, Me._pnDocumentType), _
            Me.SolutionXmlNamespaceManager _
        )
    End Function ' GetPNDocumentTypeNode


#End Region


End Class
