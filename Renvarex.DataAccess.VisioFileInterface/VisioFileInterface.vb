' Abstract Visio file base that picks a concrete reader from the file extension. It adds
' load-time-processing editing and shape property lookup to the solution XML handling it inherits.
' Subclasses supply the saved date, the master properties and persistence of the XML. Initialise
' runs the base parsing before reading the saved date. PropertiesInterface is built on first
' access and cached, and WriteLoadTimeProcessing changes the XML and then calls
' PersistSolutionXML.
Imports System.Xml

Public MustInherit Class VisioFileInterface
    Inherits SolutionXmlFileInterface


#Region " Constants "

    Protected Const EXTENSION_DATA_DIAGRAM_DOCUMENT As String = ".VDX"
    Protected Const EXTENSION_DATA_DIAGRAM_TEMPLATE As String = ".VTX"

    Protected Const EXTENSION_OPEN_PACKAGE_CONVENTION_DOCUMENT As String = ".VSDX"
    Protected Const EXTENSION_OPEN_PACKAGE_CONVENTION_TEMPLATE As String = ".VSTX"
    Protected Const EXTENSION_OPEN_PACKAGE_CONVENTION_STENCIL As String = ".VSSX"
    Protected Const EXTENSION_OPEN_PACKAGE_CONVENTION_DOCUMENT_MACRO_ENABLED As String = ".VSDM"
    Protected Const EXTENSION_OPEN_PACKAGE_CONVENTION_TEMPLATE_MACRO_ENABLED As String = ".VSTM"
    Protected Const EXTENSION_OPEN_PACKAGE_CONVENTION_STENCIL_MACRO_ENABLED As String = ".VSSM"

    Protected Const UNICODE_CODE_POINT_NON_PRINTING_CHAR As Integer = &HE000
    Protected Const PROPERTY_ROW_ATTRIBUTE_DEL As String = "Del"

    Protected Const PROPERTY_CELL_NAME_LABEL As String = "Label"
    Protected Const PROPERTY_CELL_NAME_VALUE As String = "Value"
    Protected Const PROPERTY_CELL_NAME_TYPE As String = "Type"
    Protected Const PROPERTY_CELL_NAME_INVISIBLE As String = "Invisible"

#End Region

#Region " Properties "

#Region " Public read-only "


    ''' <summary>
    ''' Set once by the constructor.
    ''' </summary>
    Public Property FileAccess() As System.IO.FileAccess
        Protected Set(ByVal value As System.IO.FileAccess)
            Me._fileAccess = value
        End Set
        Get
            Return Me._fileAccess
        End Get
    End Property

    Public Property VisioTimeSavedDate As DateTime
        Protected Set(ByVal value As DateTime)
            Me._visioTimeSavedDate = value
        End Set
        Get
            Return Me._visioTimeSavedDate
        End Get
    End Property

    Private _visioTimeSavedDate As DateTime

#End Region

#End Region ' Properties


#Region " Constructor "

    Protected Sub New(ByVal fileName As String, ByVal fileAccess As System.IO.FileAccess)
        MyBase.New(fileName)

        Me.FileAccess = fileAccess
    End Sub ' New

#End Region


#Region " Definitions - partial class "

    ''' <summary>
    ''' The extension is compared in upper case, so "plan.vsdx" gives ".VSDX" and an open-package
    ''' reader. Stencil extensions, unknown extensions and names without one fall through and return
    ''' Nothing. A Nothing file name raises NullReferenceException at ToUpper.
    ''' </summary>
    Public Shared Function GetVisioFileInterface(fileName As String, Optional fileAccess As System.IO.FileAccess = System.IO.FileAccess.ReadWrite, Optional isNewFileFromCopyingTemplate As Boolean = False) As Renvarex.DataAccess.VisioFileInterface.VisioFileInterface
        Dim result As VisioFileInterface = Nothing
        Dim extension As String = System.IO.Path.GetExtension(fileName)
        extension = extension.ToUpper
        Select Case extension
            Case Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.EXTENSION_DATA_DIAGRAM_DOCUMENT, Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.EXTENSION_DATA_DIAGRAM_TEMPLATE
                result = New Renvarex.DataAccess.VisioFileInterface.DataDiagramVisioFileInterface(fileName, isNewFileFromCopyingTemplate, fileAccess)
            Case Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.EXTENSION_OPEN_PACKAGE_CONVENTION_DOCUMENT, _
                Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.EXTENSION_OPEN_PACKAGE_CONVENTION_TEMPLATE, _
                Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.EXTENSION_OPEN_PACKAGE_CONVENTION_DOCUMENT_MACRO_ENABLED, _
                Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.EXTENSION_OPEN_PACKAGE_CONVENTION_TEMPLATE_MACRO_ENABLED
                result = New Renvarex.DataAccess.VisioFileInterface.OpenPackageConventionVisioFileInterface(fileName, isNewFileFromCopyingTemplate, fileAccess)

        End Select
        Return result
    End Function ' GetVisioFileInterface

    ''' <summary>
    ''' Filled by the PropertiesInterface getter on first use.
    ''' </summary>
    Private _propertiesInterface As PropertiesInterface = Nothing

    Private _fileAccess As System.IO.FileAccess

    Public Overrides Sub Dispose()
        MyBase.Dispose()
    End Sub

#Region " Public "

    ''' <summary>
    ''' Requires the document type node to exist. Creates a LoadTimeProcessing child if it is
    ''' missing, replaces that child's content with the given XML and saves the solution XML through
    ''' the subclass.
    ''' </summary>
    Public Sub WriteLoadTimeProcessing(loadTimeProcessingXML As String)
        Dim xmlDocument As XmlDocument = Me.SolutionXmlElement.OwnerDocument

        Dim node As XmlNode = Me.SolutionXmlElement.SelectSingleNode( _
            String.Format("{0}:{1}", SolutionXmlFileInterface.NAMESPACE_DEFAULT, Me.PNDocumentTypeString), _
            Me.SolutionXmlNamespaceManager _
        )

        Dim loadTimeProcessingNode As XmlNode = node.SelectSingleNode( _
            String.Format("{0}:LoadTimeProcessing", SolutionXmlFileInterface.NAMESPACE_DEFAULT), _
            Me.SolutionXmlNamespaceManager _
        )
        If loadTimeProcessingNode Is Nothing Then
            ' Created in the solution element's namespace so that prefixed lookups such as
            ' GetLoadTimeProcessingNode can find it.
            loadTimeProcessingNode = xmlDocument.CreateElement("LoadTimeProcessing", Me.SolutionXmlElement.NamespaceURI)
            node.AppendChild(loadTimeProcessingNode)
        End If

        ' RemoveAll drops attributes as well as children. If the new XML is malformed, InnerXml
        ' raises XmlException after the old content is already gone.
        loadTimeProcessingNode.RemoveAll()
        loadTimeProcessingNode.InnerXml = loadTimeProcessingXML

        Me.PersistSolutionXML()

    End Sub

#End Region


#Region " Protected Functions & Sub-routines "

    Protected MustOverride Function GetVisioTimeSavedDate() As DateTime

    Protected MustOverride Sub PersistSolutionXML()

    Public MustOverride Function GetMasterProperties() As Dictionary(Of Integer, [Property]())

    ''' <summary>
    ''' The first access builds the interface, which reads master and shape properties once; later
    ''' accesses return that same object.
    ''' </summary>
    Public ReadOnly Property PropertiesInterface() As PropertiesInterface
        Get
            If Me._propertiesInterface Is Nothing Then
                Me._propertiesInterface = Me.GetPropertiesInterface
            End If
            Return Me._propertiesInterface
        End Get
    End Property

    Protected Function GetPropertiesInterface() As PropertiesInterface
        Return New PropertiesInterface(Me)
    End Function

    ''' <summary>
    ''' ByRef lets this base version or an override replace a Nothing argument for the caller. The
    ''' base version adds no entries.
    ''' </summary>
    Public Overridable Sub GetShapeProperties(ByRef shapeProperties As Dictionary(Of PageAndShapeUniqueIdReference, [Property]()), ByRef shapeMasterIds As Dictionary(Of String, Integer))
        If shapeProperties Is Nothing Then
            shapeProperties = New Dictionary(Of PageAndShapeUniqueIdReference, [Property]())
        End If
        If shapeMasterIds Is Nothing Then
            shapeMasterIds = New Dictionary(Of String, Integer)
        End If
    End Sub

    Protected Function GenerateNewUniqueID() As String
        ' The "B" format gives the GUID in braces with hyphens, 38 characters in all.
        Return System.Guid.NewGuid.ToString("B")
    End Function


    ''' <summary>
    ''' Base parsing runs first, so the document type and version are set before the saved date is
    ''' read through the subclass.
    ''' </summary>
    Protected Overrides Sub Initialise()
        MyBase.Initialise()
        Me.VisioTimeSavedDate = Me.GetVisioTimeSavedDate()
    End Sub

#End Region

#End Region


End Class
