' Reads and updates Visio drawings stored as Open Packaging Convention packages through
' System.IO.Packaging, on top of the VisioFileInterface base. The constructor opens the package,
' which is read-only for an existing file. It then loads the Process Navigator solution XML, which
' it finds by going from the document part to the solutions part and following a relationship.
' When isNewFileFromCopyingTemplate is set, it also retypes the document part, gives page shapes
' new UniqueIDs and resets the app and core properties. Master and shape custom properties are
' read by following r:id relationships from the masters or pages part into each part and
' converting every property Section row. PersistSolutionXML reopens the package for writing when
' needed, and Dispose flushes and closes it.
Imports System.IO
Imports System.IO.Packaging
Imports System.Linq
Imports System.Text
Imports System.Xml

Imports Renvarex.Infrastructure

Public NotInheritable Class OpenPackageConventionVisioFileInterface
    Inherits VisioFileInterface

#Region "Constants"

    ''' <summary>
    ''' Code page used to decode the solution XML on load and to encode it on persist, matching the
    ''' windows-1252 declaration that ReadSolutionXml prepends; the encode and decode overrides use
    ''' it to reinterpret text as UTF-8.
    ''' </summary>
    Private Const ANSI_CODE_PAGE As Integer = 1252

    ''' <summary>
    ''' Attribute on a property Section Row that holds the row's name; a row without it makes the
    ''' .Value access in GetPropertyFromXmlNode throw.
    ''' </summary>
    Private Const PROPERTY_ROW_ATTRIBUTE_NAME As String = "N"

    '** These XML namespaces are required for XPath calls reading Visio's XML content **
    '
    Private Const NAMESPACE_PREFIX_VISIO_MAIN As String = "v"
    Private Const NAMESPACE_VISIO_MAIN As String = "http://schemas.microsoft.com/office/visio/2012/main"
    '
    Private Const NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS As String = "r"
    Private Const NAMESPACE_OFFICE_RELATIONSHIPS As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
    '
    Private Const NAMESPACE_PREFIX_CORE_PROPERTIES As String = "cp"
    Private Const NAMESPACE_CORE_PROPERTIES As String = "http://schemas.openxmlformats.org/package/2006/metadata/core-properties"
    '
    Private Const NAMESPACE_PREFIX_DCMI_METADATA_ELEMENTS As String = "dc"
    Private Const NAMESPACE_DCMI_METADATA_ELEMENTS As String = "http://purl.org/dc/elements/1.1/"
    '
    Private Const NAMESPACE_PREFIX_DCMI_METADATA_TERMS As String = "dcterms"
    Private Const NAMESPACE_DCMI_METADATA_TERMS As String = "http://purl.org/dc/terms/"
    '
    Private Const NAMESPACE_PREFIX_XMLSCHEMA_INSTANCE As String = "xsi"
    ''' <summary>
    ''' Used only for the xsi:type attribute that marks the created and modified dates as
    ''' dcterms:W3CDTF.
    ''' </summary>
    Private Const NAMESPACE_XMLSCHEMA_INSTANCE As String = "http://www.w3.org/2001/XMLSchema-instance"
    ' ** End of namespace block

    Private Const XPATH_FORMATSTRING_SELECT_SOLUTION_RELATIONSHIP_ID As String = "v:Solution[@Name='{0}']/v:Rel/@r:id"

#End Region

#Region "Fields"

    ''' <summary>
    ''' The single package for FileName: opened in the constructor, replaced by a writable reopen in
    ''' PersistSolutionXML when it was opened read-only, and closed and cleared in Dispose or when
    ''' construction fails.
    ''' </summary>
    Private _package As Package

#End Region

#Region "Constructors"

    Friend Sub New(ByVal fileName As String, Optional ByVal isNewFileFromCopyingTemplate As Boolean = False, Optional ByVal fileAccess As FileAccess = FileAccess.ReadWrite)

        MyBase.New(fileName, fileAccess)

        _package = Nothing

        If isNewFileFromCopyingTemplate Then

            ' FileAccess is a flag set (Read = 1, Write = 2, ReadWrite = 3), so Read gives 1 And 2
            ' = 0 and is rejected while Write or ReadWrite pass; the template setup below writes
            ' parts and cannot run read-only.
            If (fileAccess And FileAccess.Write) = 0 Then

                Throw New ArgumentException("Write access is required to create a new file by copying a template.")

            End If

        End If

        ' The quoted separators are written literally in every culture; K writes the offset of the
        ' Date's kind, which for the UTC value below is Z.
        Const m_currentTimeSavedDateFormat As String = "yyyy'-'MM'-'dd'T'HH':'mm':'ssK"

        ' Taken once so that TimeEdited, lastPrinted, created and modified all receive the
        ' identical timestamp.
        Dim currentTime As Date = Date.UtcNow

        Dim formattedCurrentTime As String = currentTime.ToString(m_currentTimeSavedDateFormat)

        ' Mono's Package rewrites the whole file whenever a writable package closes, changed or
        ' not (a file watcher then sees a change on every read), so an existing file opens for
        ' reading and again for writing when its solution xml is persisted.
        _package.OpenWithRetries(fileName, If(isNewFileFromCopyingTemplate, fileAccess, FileAccess.Read))

        Dim solutionXml As New Xml.XmlDocument
        ' Keeps whitespace nodes so the solution element is written back with its original layout
        ' when persisted.
        solutionXml.PreserveWhitespace = True

        ' A missing or unreadable solution part closes the package before the exception
        ' propagates, so a failed constructor does not leave the package open.
        Try
            ' Read xml prior to the declaration
            Using memStream As MemoryStream = ReadSolutionXml()
                ' Load document
                Using stream As New StreamReader(memStream, Encoding.GetEncoding(ANSI_CODE_PAGE))
                    solutionXml.Load(stream)
                End Using
            End Using
        Catch ex As Exception
            ' close the package and rethrow
            _package.Close()
            _package = Nothing
            Throw
        End Try

        ' The prefix given here is the one the XPath on the next line uses, so the two must stay
        ' in step.
        SolutionXmlNamespaceManager = GetNamespaceManager(solutionXml, NAMESPACE_DEFAULT)

        ' assign SolutionXmlElement to the top-level ProcessNavigator element
        SolutionXmlElement = CType(solutionXml.SelectSingleNode(String.Format("/{0}:SolutionXML[@{0}:Name='{1}']", NAMESPACE_DEFAULT, SOLUTIONXML_NAME_PROCESSNAVIGATOR), SolutionXmlNamespaceManager), XmlElement)


        ' Everything from here, including Initialise for existing files, runs under a handler that
        ' closes the package and rethrows, like the one around the solution XML load.
        Try
        If isNewFileFromCopyingTemplate Then

            'process page xml
            Dim pageContentPart As PackagePart = _package.GetPartByRelationshipType(RootRelationship.VisDocument)

            ' Path.GetExtension includes the leading dot; GetContentType upper-cases it, so
            ' matching ignores case and an unknown extension yields an empty string.
            Dim contentType As String = GetContentType(IO.Path.GetExtension(fileName))

            ' A type is applied directly only when the extension is recognised and its type
            ' differs from the current one. An unrecognised extension sets the macro-enabled
            ' drawing type.
            If Not String.IsNullOrEmpty(contentType) AndAlso Not (pageContentPart.ContentType = contentType) Then

                pageContentPart.ChangeContentType(contentType)

            ElseIf String.IsNullOrEmpty(contentType) Then

                pageContentPart.ChangeContentType(GetContentType(EXTENSION_OPEN_PACKAGE_CONVENTION_DOCUMENT_MACRO_ENABLED))

            End If

            ' From here pageContentPart is the pages part reached through the document part, not
            ' the document part; a template without pages skips the ID renewal but still gets its
            ' properties reset.
            pageContentPart = pageContentPart.GetPartByRelationshipType(RelativeRelationship.DocumentPages)

            If Not (pageContentPart Is Nothing) Then

                Dim pageDocument As XmlDocument = pageContentPart.GetXMLDocumentFromPart

                '
                ' set up a namespace manager
                '
                Dim pageDocumentNsManager As New XmlNamespaceManager(pageDocument.NameTable)

                pageDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_VISIO_MAIN, NAMESPACE_VISIO_MAIN)
                pageDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS, NAMESPACE_OFFICE_RELATIONSHIPS)


                ' Each Page element carries a Rel whose r:id names a relationship of the pages
                ' part pointing to that page's own XML part.
                Dim pages As XmlNodeList = pageDocument.DocumentElement.SelectNodes(String.Format("{0}:Page", NAMESPACE_PREFIX_VISIO_MAIN), pageDocumentNsManager)

                For Each pageElement As XmlNode In pages

                    ' A Page without a Rel makes the .Value access below throw, which the outer
                    ' handler turns into closing the package.
                    Dim pageRelationshipAttribute As XmlAttribute = CType(pageElement.SelectSingleNode(String.Format("{0}:Rel/@{1}:id", NAMESPACE_PREFIX_VISIO_MAIN, NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS), pageDocumentNsManager), XmlAttribute)

                    Dim pageRelationship As PackageRelationship = pageContentPart.GetRelationship(pageRelationshipAttribute.Value)

                    If Not (pageRelationship Is Nothing) Then

                        ' The relationship target is relative, so it is resolved against the pages
                        ' part URI to find the page part.
                        Dim pagePart As PackagePart = _package.GetPart(pageRelationship.TargetUri, pageContentPart.Uri)

                        If Not (pagePart Is Nothing) Then

                            Dim shapeDocument As XmlDocument = pagePart.GetXMLDocumentFromPart

                            '
                            ' set up a namespace manager
                            '
                            Dim shapeDocumentNsManager As New XmlNamespaceManager(shapeDocument.NameTable)

                            shapeDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_VISIO_MAIN, NAMESPACE_VISIO_MAIN)
                            shapeDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS, NAMESPACE_OFFICE_RELATIONSHIPS)


                            ' The path selects only each page's top-level shapes; shapes nested
                            ' inside group shapes are not matched and keep their IDs.
                            Dim shapeNodes As XmlNodeList = shapeDocument.DocumentElement.SelectNodes(String.Format("{0}:Shapes/{0}:Shape", NAMESPACE_PREFIX_VISIO_MAIN), shapeDocumentNsManager)

                            For Each shapeNode As XmlNode In shapeNodes

                                ' Each selected shape must carry a UniqueID attribute, otherwise
                                ' the assignment below throws.
                                Dim uniqueID As XmlAttribute = CType(shapeNode.SelectSingleNode("@UniqueID", shapeDocumentNsManager), XmlAttribute)

                                ' Replaces the ID copied from the template with a newly generated
                                ' one for every top-level shape.
                                uniqueID.Value = GenerateNewUniqueID()

                            Next

                            ' Writes the edited page document back into its own part; the package
                            ' is flushed once, after the property parts are written as well.
                            pagePart.WriteXmlToPart(shapeDocument, Nothing, False)

                        End If

                    End If

                Next
            End If ' End processing page content depending on pageContentPart

            ' Set docProps/app.xml's TimeEdited property value to the current time (same time as setting core.xml's modified value.)
            Dim filePropertiesPart As PackagePart = _package.GetPartByRelationshipType(RootRelationship.VisFileProperties)
            Dim filePropertiesDocument As XmlDocument = filePropertiesPart.GetXMLDocumentFromPart
            Dim filePropertiesDocumentNsManager As XmlNamespaceManager = GetNamespaceManager(filePropertiesDocument, NAMESPACE_DEFAULT)
            ' vt is registered because the filetime value lives in the docPropsVTypes namespace
            ' rather than the default one.
            filePropertiesDocumentNsManager.AddNamespace("vt", "http://schemas.openxmlformats.org/officeDocument/2006/docPropsVTypes")
            ' The template's app properties must contain a TimeEdited property with a vt:filetime
            ' child; if not, propertyNode is Nothing, the next line throws and the handler closes
            ' the package.
            Dim propertyNode As XmlNode = filePropertiesDocument.DocumentElement.SelectSingleNode(String.Format("{0}:property[@name='TimeEdited']/vt:filetime", NAMESPACE_DEFAULT), filePropertiesDocumentNsManager)
            propertyNode.InnerText = formattedCurrentTime
            filePropertiesPart.WriteXmlToPart(filePropertiesDocument, Nothing, False)


            ' process the core document content in docProps\core.xml: clear the title, keywords,
            ' category and description and set the dates to the current time
            Dim corePropertiesPart As PackagePart = _package.GetPartByRelationshipType(RootRelationship.VisCoreProperties)

            Dim corePropertiesDocument As XmlDocument = corePropertiesPart.GetXMLDocumentFromPart

            '
            ' set up a namespace manager
            '
            Dim corePropertiesDocumentNsManager As XmlNamespaceManager = GetNamespaceManager(corePropertiesDocument, NAMESPACE_DEFAULT)

            ' The prefixes must be registered before the calls below, which build XPath names such
            ' as dc:title from them.
            corePropertiesDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_CORE_PROPERTIES, NAMESPACE_CORE_PROPERTIES)
            corePropertiesDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_DCMI_METADATA_ELEMENTS, NAMESPACE_DCMI_METADATA_ELEMENTS)
            corePropertiesDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_DCMI_METADATA_TERMS, NAMESPACE_DCMI_METADATA_TERMS)
            corePropertiesDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_XMLSCHEMA_INSTANCE, NAMESPACE_XMLSCHEMA_INSTANCE)

            CreateOrUpdateChildElement(corePropertiesDocument.DocumentElement, NAMESPACE_PREFIX_DCMI_METADATA_ELEMENTS, "title", NAMESPACE_DCMI_METADATA_ELEMENTS, corePropertiesDocumentNsManager, "")
            CreateOrUpdateChildElement(corePropertiesDocument.DocumentElement, NAMESPACE_PREFIX_DCMI_METADATA_ELEMENTS, "title", NAMESPACE_DCMI_METADATA_ELEMENTS, corePropertiesDocumentNsManager, "")
            CreateOrUpdateChildElement(corePropertiesDocument.DocumentElement, NAMESPACE_PREFIX_CORE_PROPERTIES, "keywords", NAMESPACE_CORE_PROPERTIES, corePropertiesDocumentNsManager, "")
            CreateOrUpdateChildElement(corePropertiesDocument.DocumentElement, NAMESPACE_PREFIX_CORE_PROPERTIES, "category", NAMESPACE_CORE_PROPERTIES, corePropertiesDocumentNsManager, "")
            CreateOrUpdateChildElement(corePropertiesDocument.DocumentElement, NAMESPACE_PREFIX_DCMI_METADATA_ELEMENTS, "description", NAMESPACE_DCMI_METADATA_ELEMENTS, corePropertiesDocumentNsManager, "")
            ' lastPrinted is set to the current time rather than cleared, like created and
            ' modified below.
            CreateOrUpdateChildElement(corePropertiesDocument.DocumentElement, NAMESPACE_PREFIX_CORE_PROPERTIES, "lastPrinted", NAMESPACE_CORE_PROPERTIES, corePropertiesDocumentNsManager, formattedCurrentTime)
            ' The callback adds or updates xsi:type="dcterms:W3CDTF" on the element before its
            ' text is set.
            CreateOrUpdateChildElement(corePropertiesDocument.DocumentElement, NAMESPACE_PREFIX_DCMI_METADATA_TERMS, "created", NAMESPACE_DCMI_METADATA_TERMS, corePropertiesDocumentNsManager, formattedCurrentTime, Sub(n) CreateOrUpdateAttribute(n, NAMESPACE_PREFIX_XMLSCHEMA_INSTANCE, "type", NAMESPACE_XMLSCHEMA_INSTANCE, corePropertiesDocumentNsManager, NAMESPACE_PREFIX_DCMI_METADATA_TERMS & ":" & "W3CDTF"))
            CreateOrUpdateChildElement(corePropertiesDocument.DocumentElement, NAMESPACE_PREFIX_DCMI_METADATA_TERMS, "modified", NAMESPACE_DCMI_METADATA_TERMS, corePropertiesDocumentNsManager, formattedCurrentTime, Sub(n) CreateOrUpdateAttribute(n, NAMESPACE_PREFIX_XMLSCHEMA_INSTANCE, "type", NAMESPACE_XMLSCHEMA_INSTANCE, corePropertiesDocumentNsManager, NAMESPACE_PREFIX_DCMI_METADATA_TERMS & ":" & "W3CDTF"))

            corePropertiesPart.WriteXmlToPart(corePropertiesDocument, Nothing, False)

            ' Writes the template edits to the file while the package stays open for the rest of
            ' the session.
            _package.Flush()

        End If

        ' Runs for both new and existing files, after SolutionXmlElement has been assigned; an
        ' exception here also closes the package.
        Initialise()
        Catch
            ' close the package and rethrow
            _package.Close()
            _package = Nothing
            Throw
        End Try

    End Sub

#End Region

#Region "Methods"

    ' If a node exists with the specified name, update its inner text. Otherwise
    ' create new node under parentNode as the last child node having the specified
    ' name and inner text.
    Private Sub CreateOrUpdateChildElement(ByVal parentNode As XmlElement, ByVal prefix As String, ByVal name As String, ByVal namespaceURI As String, ByVal nsManager As XmlNamespaceManager, ByVal innerText As String, Optional ByVal additionalNodeProcessing As System.Action(Of XmlElement) = Nothing)

        ' The lookup is by prefix:name through nsManager, so the prefix must already be registered
        ' there; only direct children are searched and the first match is updated.
        Dim childNode As XmlElement = CType(parentNode.SelectSingleNode(String.Format("{0}:{1}", prefix, name), nsManager), XmlElement)

        If childNode Is Nothing Then
            ' A new element goes last among parentNode's children, with the given prefix and
            ' namespace URI.
            childNode = parentNode.OwnerDocument.CreateElement(prefix, name, namespaceURI)
            parentNode.AppendChild(childNode)
        End If

        ' The callback runs before the text is set, so it can add attributes to new and existing
        ' elements alike; setting InnerText replaces child nodes only, so those attributes
        ' survive.
        If additionalNodeProcessing IsNot Nothing Then
            additionalNodeProcessing(childNode)
        End If

        childNode.InnerText = innerText

    End Sub


    ' If an attribute exists with the specified name, update its value. Otherwise
    ' create an attribute on node having the specified name and value.
    Private Sub CreateOrUpdateAttribute(ByVal node As XmlElement, ByVal prefix As String, ByVal name As String, ByVal namespaceURI As String, ByVal nsManager As XmlNamespaceManager, ByVal value As String)

        ' An existing attribute is found only when nsManager maps prefix to namespaceURI; a match
        ' is overwritten instead of a second attribute being added.
        Dim attribute As XmlAttribute = CType(node.SelectSingleNode(String.Format("@{0}:{1}", prefix, name), nsManager), XmlAttribute)

        If attribute Is Nothing Then
            attribute = node.OwnerDocument.CreateAttribute(prefix, name, namespaceURI)
            node.Attributes.Append(attribute)
        End If

        attribute.Value = value

    End Sub


    ''' <summary>
    ''' Maps an extension to the Visio main part content type for drawings, templates and stencils,
    ''' plain or macro-enabled. It compares the upper-cased extension, dot included as the
    ''' constructor passes it from Path.GetExtension, and any other value, empty included, returns
    ''' an empty string.
    ''' </summary>
    Private Function GetContentType(ByVal extension As String) As String

        Dim contentType As String = ""

        Select Case UCase(extension)

            Case EXTENSION_OPEN_PACKAGE_CONVENTION_DOCUMENT

                contentType = "application/vnd.ms-visio.drawing.main+xml"

            Case EXTENSION_OPEN_PACKAGE_CONVENTION_TEMPLATE

                contentType = "application/vnd.ms-visio.template.main+xml"

            Case EXTENSION_OPEN_PACKAGE_CONVENTION_STENCIL

                contentType = "application/vnd.ms-visio.stencil.main+xml"

            Case EXTENSION_OPEN_PACKAGE_CONVENTION_DOCUMENT_MACRO_ENABLED

                contentType = "application/vnd.ms-visio.drawing.macroEnabled.main+xml"

            Case EXTENSION_OPEN_PACKAGE_CONVENTION_TEMPLATE_MACRO_ENABLED

                contentType = "application/vnd.ms-visio.template.macroEnabled.main+xml"

            Case EXTENSION_OPEN_PACKAGE_CONVENTION_STENCIL_MACRO_ENABLED

                contentType = "application/vnd.ms-visio.stencil.macroEnabled.main+xml"

        End Select

        Return contentType

    End Function

    ''' <summary>
    ''' Reverses the Windows-1252 decoding used when the solution XML was loaded: the string's 1252
    ''' bytes are decoded as UTF-8 before the base decoding. For example, é stored as UTF-8 bytes C3
    ''' A9 is loaded as the two characters Ã©, whose 1252 bytes C3 A9 decode back to é.
    ''' </summary>
    Public Overloads Overrides Function XmlDecodeString(ByVal value As String) As String

        Return MyBase.XmlDecodeString(Encoding.UTF8.GetString(System.Text.Encoding.GetEncoding(ANSI_CODE_PAGE).GetBytes(value)))

    End Function

    ''' <summary>
    ''' Inverse of XmlDecodeString: the string's UTF-8 bytes each become one Windows-1252 character,
    ''' so é becomes Ã© and is saved back as bytes C3 A9 when the solution XML is written with code
    ''' page 1252.
    ''' </summary>
    Public Overloads Overrides Function XmlEncodeString(ByVal value As String) As String

        Return MyBase.XmlEncodeString(Encoding.GetEncoding(ANSI_CODE_PAGE).GetString(System.Text.Encoding.UTF8.GetBytes(value)))

    End Function

    ''' <summary>
    ''' The base Dispose runs first, and the package is then flushed if writable and closed;
    ''' clearing the field leaves this instance without a package afterwards.
    ''' </summary>
    Public Overrides Sub Dispose()

        MyBase.Dispose()

        ' close the package
        If (_package.FileOpenAccess And FileAccess.Write) = FileAccess.Write Then
            _package.Flush()
        End If

        _package.Close()
        _package = Nothing

    End Sub

    ''' <summary>
    ''' Reads dcterms:modified from the core properties part; Date.Parse converts a value ending in
    ''' Z to local time. Without a core properties part the function ends without a Return and
    ''' yields Date's default value, while a part lacking modified makes the InnerText access throw.
    ''' </summary>
    Protected Overrides Function GetVisioTimeSavedDate() As Date

        Dim corePropertiesPart As PackagePart = _package.GetPartByRelationshipType(RootRelationship.VisCoreProperties)

        If Not (corePropertiesPart Is Nothing) Then

            Dim corePropertiesDocument As XmlDocument = corePropertiesPart.GetXMLDocumentFromPart

            '
            ' set up a namespace manager
            '
            Dim corePropertiesDocumentNsManager As New XmlNamespaceManager(corePropertiesDocument.NameTable)

            corePropertiesDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_CORE_PROPERTIES, NAMESPACE_CORE_PROPERTIES)
            corePropertiesDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_DCMI_METADATA_TERMS, NAMESPACE_DCMI_METADATA_TERMS)

            Return Date.Parse(CType(corePropertiesDocument.DocumentElement.SelectSingleNode(NAMESPACE_PREFIX_DCMI_METADATA_TERMS & ":" & "modified", corePropertiesDocumentNsManager), XmlElement).InnerText)

        End If

        'If core opc namespace is unknown then it is more likely this file is not a visio file.

    End Function

    ''' <summary>
    ''' Maps each master's ID attribute to the property rows of its master part. The document part
    ''' leads to the masters part, whose Master elements name their own part through Rel r:id. Rows
    ''' from all top-level shapes of one master are merged into one array in document order. A
    ''' master whose relationship or part is not found gets no entry, and a missing document or
    ''' masters part returns an empty dictionary.
    ''' </summary>
    Public Overrides Function GetMasterProperties() As Dictionary(Of Integer, [Property]())

        Dim MasterProperties As New Dictionary(Of Integer, [Property]())

        ' start by getting the document part (it leads to the masters document holding
        ' the relational information binding master ids with the related master xml)
        Dim partMasters As PackagePart = _package.GetPartByRelationshipType(RootRelationship.VisDocument)

        If Not partMasters Is Nothing Then

            ' get masters from the document
            partMasters = partMasters.GetPartByRelationshipType(RelativeRelationship.DocumentMasters)

            If Not partMasters Is Nothing Then

                Dim docMasters As XmlDocument = partMasters.GetXMLDocumentFromPart

                ' set up a namespace manager
                Dim nsManager As New XmlNamespaceManager(docMasters.NameTable)
                nsManager.AddNamespace(NAMESPACE_PREFIX_VISIO_MAIN, NAMESPACE_VISIO_MAIN)
                nsManager.AddNamespace(NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS, NAMESPACE_OFFICE_RELATIONSHIPS)

                ' query the document master nodes
                Dim masters As XmlNodeList = docMasters.DocumentElement.SelectNodes(String.Format("{0}:Master", NAMESPACE_PREFIX_VISIO_MAIN), nsManager)

                For Each masterNode As XmlNode In masters

                    ' ID must parse as an Int32; a duplicate ID makes the Add below throw because
                    ' dictionary keys are unique.
                    Dim masterId As Integer = Convert.ToInt32(masterNode.Attributes("ID").Value)

                    Dim relAttribute As XmlAttribute = CType(masterNode.SelectSingleNode(String.Format("{0}:Rel/@{1}:id", NAMESPACE_PREFIX_VISIO_MAIN, NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS), nsManager), XmlAttribute)

                    Dim relMaster As PackageRelationship = partMasters.GetRelationship(relAttribute.Value)

                    If Not relMaster Is Nothing Then

                        ' get the master part
                        Dim partMaster As PackagePart = _package.GetPart(relMaster.TargetUri, partMasters.Uri)

                        If Not partMaster Is Nothing Then

                            ' get the shapes from the master
                            Dim docMaster As XmlDocument = partMaster.GetXMLDocumentFromPart

                            ' set up a namespace manager
                            Dim shapeNsManager As New XmlNamespaceManager(docMaster.NameTable)
                            shapeNsManager.AddNamespace(NAMESPACE_PREFIX_VISIO_MAIN, NAMESPACE_VISIO_MAIN)
                            shapeNsManager.AddNamespace(NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS, NAMESPACE_OFFICE_RELATIONSHIPS)

                            Dim props As New List(Of [Property])

                            ' Only Section elements whose N is Property, on the master's top-level
                            ' shapes, are read.
                            Dim propertyRows As XmlNodeList = docMaster.DocumentElement.SelectNodes(String.Format("{0}:Shapes/{0}:Shape/{0}:Section[@N='Property']/{0}:Row", NAMESPACE_PREFIX_VISIO_MAIN), shapeNsManager)

                            For Each propertyRow As XmlNode In propertyRows

                                props.Add(GetPropertyFromXmlNode(propertyRow, shapeNsManager))

                            Next

                            MasterProperties.Add(masterId, props.ToArray)

                        End If

                    End If

                Next

            End If

        End If

        Return MasterProperties

    End Function

    ''' <summary>
    ''' Runs the base implementation on the same dictionaries first, then adds entries for the
    ''' top-level shapes of every foreground page, reached from the document part through the pages
    ''' part and each page's Rel relationship.
    ''' </summary>
    Public Overrides Sub GetShapeProperties(ByRef shapeProperties As Dictionary(Of PageAndShapeUniqueIdReference, [Property]()), ByRef shapeMasterIds As Dictionary(Of String, Integer))

        MyBase.GetShapeProperties(shapeProperties, shapeMasterIds)

        Dim partPage As PackagePart = _package.GetPartByRelationshipType(RootRelationship.VisDocument)

        If Not partPage Is Nothing Then

            ' get pages from the page content document
            partPage = partPage.GetPartByRelationshipType(RelativeRelationship.DocumentPages)

            If Not partPage Is Nothing Then

                Dim docPage As XmlDocument = partPage.GetXMLDocumentFromPart

                ' set up a namespace manager
                Dim nsManager As New XmlNamespaceManager(docPage.NameTable)
                nsManager.AddNamespace(NAMESPACE_PREFIX_VISIO_MAIN, NAMESPACE_VISIO_MAIN)
                nsManager.AddNamespace(NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS, NAMESPACE_OFFICE_RELATIONSHIPS)

                ' query the page nodes that are not background pages
                Dim pages As XmlNodeList = docPage.DocumentElement.SelectNodes(String.Format("{0}:Page[not(@Background) or @Background='0']", NAMESPACE_PREFIX_VISIO_MAIN), nsManager)

                For Each pageNode As XmlNode In pages

                    ' Taken from the PageSheet child; a foreground page without one makes the key
                    ' construction below throw.
                    Dim pageUniqueID As XmlAttribute = CType(pageNode.SelectSingleNode(String.Format("{0}:PageSheet/@UniqueID", NAMESPACE_PREFIX_VISIO_MAIN), nsManager), XmlAttribute)

                    Dim relAttribute As XmlAttribute = CType(pageNode.SelectSingleNode(String.Format("{0}:Rel/@{1}:id", NAMESPACE_PREFIX_VISIO_MAIN, NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS), nsManager), XmlAttribute)

                    ' use the relationship attribute to get a relationship object
                    Dim relPage As PackageRelationship = partPage.GetRelationship(relAttribute.Value)

                    If Not relPage Is Nothing Then

                        ' get the page part
                        Dim partShape As PackagePart = _package.GetPart(relPage.TargetUri, partPage.Uri)

                        If Not partShape Is Nothing Then

                            ' get the shapes from the page
                            Dim docShapes As XmlDocument = partShape.GetXMLDocumentFromPart

                            ' set up a namespace manager
                            Dim shapeNsManager As New XmlNamespaceManager(docShapes.NameTable)
                            shapeNsManager.AddNamespace(NAMESPACE_PREFIX_VISIO_MAIN, NAMESPACE_VISIO_MAIN)
                            shapeNsManager.AddNamespace(NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS, NAMESPACE_OFFICE_RELATIONSHIPS)

                            ' query the shape nodes
                            Dim shapes As XmlNodeList = docShapes.DocumentElement.SelectNodes(String.Format("{0}:Shapes/{0}:Shape", NAMESPACE_PREFIX_VISIO_MAIN), shapeNsManager)

                            For Each shapeNode As XmlNode In shapes

                                Dim uniqueID As XmlAttribute = CType(shapeNode.SelectSingleNode("@UniqueID", shapeNsManager), XmlAttribute)

                                Dim masterAttribute As XmlAttribute = CType(shapeNode.SelectSingleNode("@Master", shapeNsManager), XmlAttribute)

                                ' Only shapes with a non-empty Master attribute are linked. The
                                ' value must convert to Integer, matching the keys
                                ' GetMasterProperties produces. The key is the shape UniqueID
                                ' alone, so a UniqueID already present in shapeMasterIds makes Add
                                ' throw.
                                If Not masterAttribute Is Nothing AndAlso Not String.IsNullOrEmpty(masterAttribute.Value) Then

                                    shapeMasterIds.Add(uniqueID.Value, CType(masterAttribute.Value, Integer))

                                End If

                                ' A shape without property rows still gets an entry, holding an
                                ' empty array.
                                Dim props As New List(Of [Property])

                                Dim propertyRows As XmlNodeList = shapeNode.SelectNodes(String.Format("{0}:Section[@N='Property']/{0}:Row", NAMESPACE_PREFIX_VISIO_MAIN), shapeNsManager)

                                For Each propertyRow As XmlNode In propertyRows

                                    props.Add(GetPropertyFromXmlNode(propertyRow, shapeNsManager))

                                Next

                                ' The key pairs the page UniqueID with the shape UniqueID, so the
                                ' same shape ID on two pages gives two separate entries.
                                shapeProperties.Add(New PageAndShapeUniqueIdReference With {.PageUniqueId = pageUniqueID.Value, .ShapeUniqueId = uniqueID.Value}, props.ToArray)

                            Next

                        End If

                    End If
                Next
            End If
        End If


    End Sub

    ''' <summary>
    ''' Needs write access in the access requested at construction. A package opened read-only, as
    ''' existing files are, is closed and reopened with that access before the solution part is
    ''' written, and it stays writable until Dispose flushes and closes it.
    ''' </summary>
    Protected Overrides Sub PersistSolutionXML()

        'write access to the file is required
        If (MyBase.FileAccess And FileAccess.Write) = 0 Then

            Throw New NotSupportedException("Write access is required to persist solution xml.")

        End If

        ' Exact comparison: only a purely read-only package is reopened, while Write or ReadWrite
        ' packages are written in place.
        If _package.FileOpenAccess = FileAccess.Read Then
            _package.Close()
            _package.OpenWithRetries(FileName, MyBase.FileAccess)
        End If
        ' The solution part is looked up on the current package because a reopen replaces the
        ' package any earlier part belonged to.
        GetSolutionXmlPart.WriteXmlToPart(SolutionXmlElement, Encoding.GetEncoding(ANSI_CODE_PAGE), True)

    End Sub

    ''' <summary>
    ''' Converts one property Section row into a Property: the name comes from N, and a Del
    ''' attribute converted with CBool ("1" gives True) marks it deleted. A deleted row skips every
    ''' cell; otherwise the cells named by PROPERTY_CELL_NAME_LABEL, _VALUE, _TYPE and _INVISIBLE
    ''' fill Description, Value, DataType and Visible, and an absent cell leaves its member at the
    ''' Property default.
    ''' </summary>
    Private Function GetPropertyFromXmlNode(ByVal propertyRowNode As XmlNode, ByVal nsManager As XmlNamespaceManager) As [Property]

        Dim prop As New [Property]

        ' get full names of properties
        prop.Name = propertyRowNode.Attributes(PROPERTY_ROW_ATTRIBUTE_NAME).Value

        Dim deletedAttribute As XmlAttribute = propertyRowNode.Attributes(PROPERTY_ROW_ATTRIBUTE_DEL)

        If (deletedAttribute IsNot Nothing) Then

            prop.Deleted = CBool(deletedAttribute.Value)

        End If

        If Not (prop.Deleted) Then

            'description
            prop.Description = GetPropertyRowCellValue(propertyRowNode, nsManager, PROPERTY_CELL_NAME_LABEL)

            'value
            prop.Value = GetPropertyRowCellValue(propertyRowNode, nsManager, PROPERTY_CELL_NAME_VALUE)
            ' AscW reads only the first character, so any value starting with that code point
            ' becomes empty whatever follows it.
            If (prop.Value IsNot Nothing) AndAlso (prop.Value.Length > 0) AndAlso (AscW(prop.Value) = UNICODE_CODE_POINT_NON_PRINTING_CHAR) Then

                prop.Value = String.Empty

            End If
            'data type
            Dim value As String = GetPropertyRowCellValue(propertyRowNode, nsManager, PROPERTY_CELL_NAME_TYPE)

            If value IsNot Nothing Then

                ' CInt turns numeric text such as "2" into 2; non-numeric text throws.
                prop.DataType = CInt(value)

            End If

            'invisible
            value = GetPropertyRowCellValue(propertyRowNode, nsManager, PROPERTY_CELL_NAME_INVISIBLE)

            If value IsNot Nothing Then

                ' The cell stores invisibility, so it is inverted: 1 gives Visible False and 0
                ' gives True.
                prop.Visible = Not CBool(value)

            End If

        End If

        Return prop

    End Function

    ''' <summary>
    ''' Returns the V attribute of the row's Cell whose N equals cellName. For the value cell only,
    ''' a missing V falls back to the row's InnerText, which joins the text of all its descendants;
    ''' any other missing cell returns Nothing.
    ''' </summary>
    Private Function GetPropertyRowCellValue(ByVal propertyRowNode As XmlNode, ByVal nsManager As XmlNamespaceManager, ByVal cellName As String) As String

        Dim valueAttribute As XmlAttribute = CType(propertyRowNode.SelectSingleNode(String.Format("{0}:Cell[@N='{1}']/@V", NAMESPACE_PREFIX_VISIO_MAIN, cellName), nsManager), XmlAttribute)

        If valueAttribute IsNot Nothing Then

            'get value attribute of the cell

            Return valueAttribute.Value

        ElseIf (valueAttribute Is Nothing) And (String.IsNullOrEmpty(propertyRowNode.InnerText) = False) And (cellName = PROPERTY_CELL_NAME_VALUE) Then

            'there is an inner text and the value cell name is specified but there is no child cell with specified value, 
            'in this case this is because if the value provided is string.empty then V attribute is not generated

            Return propertyRowNode.InnerText

        Else

            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Goes from the document part to the solutions part, then through the r:id on the Rel of the
    ''' Solution named SOLUTIONXML_NAME_PROCESSNAVIGATOR to the relationship target. It returns
    ''' Nothing when the document part, the solutions part or the relationship is missing. A
    ''' solutions document without that Solution element makes the .Value access throw instead.
    ''' </summary>
    Private Function GetSolutionXmlPart() As PackagePart

        Dim documentPart As PackagePart = _package.GetPartByRelationshipType(RootRelationship.VisDocument)

        If Not documentPart Is Nothing Then

            Dim solutionsPart As PackagePart = documentPart.GetPartByRelationshipType(RelativeRelationship.Solutions)

            If Not solutionsPart Is Nothing Then

                Dim solutionsDocument As XmlDocument = solutionsPart.GetXMLDocumentFromPart

                '
                ' set up a namespace manager
                '
                Dim solutionsDocumentNsManager As New XmlNamespaceManager(solutionsDocument.NameTable)

                solutionsDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_VISIO_MAIN, NAMESPACE_VISIO_MAIN)
                solutionsDocumentNsManager.AddNamespace(NAMESPACE_PREFIX_OFFICE_RELATIONSHIPS, NAMESPACE_OFFICE_RELATIONSHIPS)

                ' get the solution relationship id for the Process Navigator solution
                Dim relationshipIDAttribute As XmlAttribute = CType(solutionsDocument.DocumentElement.SelectSingleNode(String.Format(XPATH_FORMATSTRING_SELECT_SOLUTION_RELATIONSHIP_ID, SOLUTIONXML_NAME_PROCESSNAVIGATOR), solutionsDocumentNsManager), XmlAttribute)

                ' use the relationship attribute to get a relationship object
                Dim relSolutionXMLpart As PackageRelationship = solutionsPart.GetRelationship(relationshipIDAttribute.Value)

                If Not relSolutionXMLpart Is Nothing Then

                    ' get the solution xml part
                    Return _package.GetPart(relSolutionXMLpart.TargetUri, solutionsPart.Uri)

                End If ' End if relationship found

            End If

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the solution part's bytes with a windows-1252 XML declaration in front, in a new
    ''' MemoryStream positioned at its start, ready for the 1252 reader in the constructor; a
    ''' missing solution part makes GetStream throw.
    ''' </summary>
    Private Function ReadSolutionXml() As MemoryStream

        Dim part As PackagePart = GetSolutionXmlPart()

        ' The part stream is closed on leaving the Using, after its bytes have been copied into
        ' the returned buffer.
        Using baseStream As IO.Stream = part.GetStream(FileMode.Open, FileAccess.Read)

        ' An xml declaration is always needed to create the XmlDocument object that
        ' will persist the solution node to the Package XmlPart which is why it is
        ' not stored in the file. But it is required for viewing in an xml viewer.
        Dim declarationBytes As Byte() = Encoding.GetEncoding(ANSI_CODE_PAGE).GetBytes("<?xml version=""1.0"" encoding=""windows-1252""?>")

        ' Create a buffer for reading the rest from the base stream.
        Dim contentBytes As Byte() = New Byte(CInt(baseStream.Length - 1)) {}

        ' copy the declaration bytes into the content byte array
        declarationBytes.CopyTo(contentBytes, 0)

        ' Read the contents of the base stream
        Dim totalRead As Integer = 0
        ' Stream.Read may return fewer bytes than asked, so reading repeats until the buffer of
        ' baseStream.Length bytes is full or Read returns 0 at the end of the stream.
        Do While totalRead < contentBytes.Length
            Dim bytesRead As Integer = baseStream.Read(contentBytes, totalRead, contentBytes.Length - totalRead)
            If bytesRead = 0 Then Exit Do
            totalRead += bytesRead
        Loop

        ' The result holds the declaration bytes followed by the part bytes, so a 500-byte part
        ' gives 500 bytes plus the declaration length.
        Dim solutionXmlStreamBytes = declarationBytes.Concat(contentBytes)

        Return New MemoryStream(solutionXmlStreamBytes.ToArray)
        End Using

    End Function

#End Region

End Class
