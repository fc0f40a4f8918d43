' Models one process map: it loads the map from a live Visio document, from a map element in
' solution XML, or from a catalogue file, and exposes its pages and the elements on those pages.
' Most collection properties rebuild on every call by walking MapPages and merging each page's
' items under their UniqueID, so they reflect any shapes added or removed since the last call.
' Each constructor first calls Class_Initialize_Renamed, then fills Pages, then (for Visio
' documents and VDX XML) calls ProcessActions. That call replays the queued load-time actions in a
' fixed order and, in the trMappingEdition application, writes the solution XML back into the
' document. SolutionXML2 and WriteSingleFileCatalogue serialise the map, while
' ReplaceShapeInstances and InstanceBackgrounds edit Visio masters and shapes directly.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.Infrastructure
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.ProcessObjects.VisioInterface
Imports Diagram = Renvarex.DataAccess.Entities.Diagram

Public Class Map
    Inherits DocumentBase

    ''' <summary>
    ''' Errors gathered for the map's components; created empty by Class_Initialize_Renamed,
    ''' replaced with a fresh empty Collection by ClearComponentErrors and exposed read-only through
    ''' ComponentErrors.
    ''' </summary>
    Private mcolComponentErrors As Collection
    ''' <summary>
    ''' Set to True only by ProcessSetVisioExportLoadTimeAction when an IsVisioExport load-time item
    ''' is present; nothing in this class sets it back to False.
    ''' </summary>
    Private mblnIsVisioExport As Boolean = False
    ''' <summary>
    ''' Filled only by the XML constructor when the source is trVDX; VisioTimeSaved returns it for
    ''' solution-XML sources, so maps built from a catalogue keep the default DateTime here.
    ''' </summary>
    Private mdteVisioTimeSaved As DateTime
    ''' <summary>
    ''' Nullable so that Nothing can mean "not read yet": the UndergoingApproval getter loads it
    ''' once from the document's solution XML for Visio sources, and InitFromXMLNode or the setter
    ''' fill it directly.
    ''' </summary>
    Private mblnUndergoingApproval As Boolean?
    ''' <summary>
    ''' Cached version text: read from XML by InitFromXMLNode, loaded lazily by Version for Visio
    ''' sources, and set to "21" once the master upgrade in the Visio constructor has run, which
    ''' makes later loads skip that upgrade.
    ''' </summary>
    Private mstrVersion As String
    ''' <summary>
    ''' Overwritten from the document's solution XML on every read of NoVbaSupported when the source
    ''' is Visio; for other sources nothing assigns it, so it stays False.
    ''' </summary>
    Private mblnNoVbaSupported As Boolean

    'Whether to Treat this Map as an E2E as part of Vision Data
    Private mbolTreatAsE2E As Boolean = False

    ''' <summary>
    ''' Display-properties mode written into the map XML and read back by InitFromXMLNode;
    ''' ProcessDisplayProperties stores the action text here, so values such as "display",
    ''' "invisible" or "delete" can appear besides the default "Off".
    ''' </summary>
    Private mDisplayProperties As String = "Off"
    ''' <summary>
    ''' Tag names of the map's solution XML. Version, NoVbaSupported and UndergoingApproval are
    ''' also read back by the file interface of part 009.
    ''' </summary>
    Private Const c_strMapTagName As String = SolutionXmlFileInterface.PN_DOCUMENT_TYPE_MAP
    ''' <summary>
    ''' Wraps the XML of all pages; InitFromXMLNode rebuilds Pages from this element, and
    ''' SolutionXML2 writes one page fragment per MapPage inside it.
    ''' </summary>
    Private Const c_strMapPagesTagName As String = "MapPages"
    Private Const c_strDisplayPropertiesTagName As String = "DisplayProperties"
    Private Const c_strMatchingReferenceTagName As String = "MatchingReference"
    ''' <summary>
    ''' Holds DateTime ticks and is written only for trVDX saves, so other save types omit it.
    ''' </summary>
    Private Const c_strTimeSavedTagName As String = "TimeSaved"
    Private Const c_strNoVbaSupportTagName As String = "NoVbaSupported"
    Private Const c_strUndergoingApprovalTagName As String = "UndergoingApproval"

    ''' <summary>
    ''' The catalogue an E2E map is written for; empty writes the diagram on its own.
    ''' </summary>
    Private m_strCatalogueFullPathAndFileName As String = ""

#Region "Public Properties"

    'to let us know if the file was exported from visio or maestro.
    Public ReadOnly Property IsVisioExport() As Boolean
        Get
            Return mblnIsVisioExport
        End Get
    End Property

    ''' <summary>
    ''' Builds "Address#SubAddress" for every hyperlink of every element (AllElements leaves out
    ''' relationships and off-page connectors) and tests the substring first against the raw text,
    ''' then against its URL-decoded form. For example, a link "a%20b.vsd#p1" fails a search for "a
    ''' b" in raw form but matches once decoded as "a b.vsd#p1". A match ends the scan of that
    ''' element's hyperlinks, and the result stays True once set.
    ''' </summary>
    Public Overrides Function ContainsHyperlinkSubstring(strHyperlinkSubstring As String) As Boolean
        Dim strHyperlink As String = Nothing

        ContainsHyperlinkSubstring = False

        For Each elmBase As ElementBase In AllElements
            For Each hplObj As Hyperlink In elmBase.Hyperlinks
                strHyperlink = hplObj.Address & "#" & hplObj.SubAddress
                If strHyperlink.Contains(strHyperlinkSubstring) Then
                    ContainsHyperlinkSubstring = True
                    Exit For
                End If

                ' WebUtility.UrlDecode also turns "+" into a space, so a search text containing
                ' spaces can match links that encode spaces either way.
                strHyperlink = System.Net.WebUtility.UrlDecode(strHyperlink)
                If strHyperlink.Contains(strHyperlinkSubstring) Then
                    ContainsHyperlinkSubstring = True
                    Exit For
                End If
            Next hplObj
        Next elmBase
    End Function

    ''' <summary>
    ''' Builds a new Collection on every call, in page order, keyed by each activity's UniqueID; a
    ''' UniqueID repeated on two pages makes Collection.Add throw an ArgumentException, and callers
    ''' that loop over it repeatedly pay the rebuild cost each time.
    ''' </summary>
    Public ReadOnly Property Activities() As Collection
        Get
            Dim actActivity As Activity

            Activities = New Collection

            For Each mpgPage As MapPage In MapPages
                For Each actActivity In mpgPage.Activities
                    Activities.Add(actActivity, actActivity.UniqueID)
                Next
            Next
        End Get
    End Property

    ''' <summary>
    ''' Merges every page's E2EP dictionary into a new one; a key present on two pages makes
    ''' Dictionary.Add throw an ArgumentException rather than overwrite.
    ''' </summary>
    Public ReadOnly Property E2EPs() As Dictionary(Of String, E2EP)
        Get
            E2EPs = New Dictionary(Of String, E2EP)
            For Each mpgPage As MapPage In MapPages
                For Each e2eKvp As KeyValuePair(Of String, E2EP) In mpgPage.E2EPs
                    E2EPs.Add(e2eKvp.Key, e2eKvp.Value)
                Next
            Next
        End Get
    End Property

    ''' <summary>
    ''' Same merge pattern as Activities: a new Collection per call, keyed by UniqueID, so lookups
    ''' by UniqueID work across all pages at once.
    ''' </summary>
    Public ReadOnly Property UnknownShapePlaceholders() As Collection
        Get
            Dim uspUnknownShapePlaceholder As UnknownShapePlaceholder

            UnknownShapePlaceholders = New Collection

            For Each mpgPage As MapPage In MapPages
                For Each uspUnknownShapePlaceholder In mpgPage.UnknownShapePlaceholders
                    UnknownShapePlaceholders.Add(uspUnknownShapePlaceholder, uspUnknownShapePlaceholder.UniqueID)
                Next
            Next
        End Get
    End Property

    ''' <summary>
    ''' Gathers shapes that each page classified as non-map shapes, keyed by UniqueID; like the
    ''' other aggregates it is rebuilt per call and reflects the current state of every page.
    ''' </summary>
    Public ReadOnly Property NonRenvarexShapes() As Collection
        Get
            Dim ntsNonRenvarexShape As NonRenvarexShape

            NonRenvarexShapes = New Collection

            For Each mpgPage As MapPage In MapPages
                For Each ntsNonRenvarexShape In mpgPage.NonRenvarexShapes
                    NonRenvarexShapes.Add(ntsNonRenvarexShape, ntsNonRenvarexShape.UniqueID)
                Next
            Next
        End Get
    End Property

    ''' <summary>
    ''' Hyperlink circles of all pages, keyed by UniqueID; a duplicate key across pages throws from
    ''' Collection.Add.
    ''' </summary>
    Public ReadOnly Property HyperlinkCircles() As Collection
        Get
            Dim hycHyperlinkCircle As HyperlinkCircle

            HyperlinkCircles = New Collection

            For Each mpgPage As MapPage In MapPages
                For Each hycHyperlinkCircle In mpgPage.HyperlinkCircles
                    HyperlinkCircles.Add(hycHyperlinkCircle, hycHyperlinkCircle.UniqueID)
                Next
            Next
        End Get
    End Property

    ''' <summary>
    ''' Flexilanes of all pages in page order, keyed by UniqueID and rebuilt on each read.
    ''' </summary>
    Public ReadOnly Property Flexilanes() As Collection
        Get
            Dim flxFlexilane As Flexilane

            Flexilanes = New Collection

            For Each mpgPage As MapPage In MapPages
                For Each flxFlexilane In mpgPage.Flexilanes
                    Flexilanes.Add(flxFlexilane, flxFlexilane.UniqueID)
                Next
            Next
        End Get
    End Property

    ''' <summary>
    ''' Feedback e-mail shapes of all pages keyed by UniqueID; ProcessRemoveDuplicateFeedbackEmail
    ''' works page by page instead, because it compares shapes that sit on the same page.
    ''' </summary>
    Public ReadOnly Property FeedbackEmails() As Collection
        Get
            Dim fdbFeedbackemail As FeedbackEmail

            FeedbackEmails = New Collection

            For Each mpgPage As MapPage In MapPages
                For Each fdbFeedbackemail In mpgPage.FeedbackEmails
                    FeedbackEmails.Add(fdbFeedbackemail, fdbFeedbackemail.UniqueID)
                Next
            Next
        End Get
    End Property

    ''' <summary>
    ''' Holds at most one entry per page: pages whose LinksPage is Nothing contribute nothing, so an
    ''' empty Collection means no page has one.
    ''' </summary>
    Public ReadOnly Property LinksPages() As Collection
        Get
            LinksPages = New Collection

            For Each pagPage As MapPage In MapPages
                If pagPage.LinksPage IsNot Nothing Then LinksPages.Add(pagPage.LinksPage, pagPage.LinksPage.UniqueID)
            Next
        End Get
    End Property

    ''' <summary>
    ''' One node per page at most, keyed by the node's UniqueID; the back-button and approval-status
    ''' load-time actions look nodes up through this collection.
    ''' </summary>
    Public ReadOnly Property Nodes() As Collection
        Get
            Nodes = New Collection

            For Each pagPage As MapPage In MapPages
                If pagPage.Node IsNot Nothing Then Nodes.Add(pagPage.Node, pagPage.Node.UniqueID)
            Next
        End Get
    End Property

    ''' <summary>
    ''' Deliverables of all pages keyed by UniqueID; the off-page-connector and deliverable-cell
    ''' load-time actions fetch their target by UniqueID here, and a missing key makes
    ''' Collection.Item throw.
    ''' </summary>
    Public ReadOnly Property Deliverables() As Collection
        Get
            Dim delDeliverable As Deliverable

            Deliverables = New Collection

            For Each mpgPage As MapPage In MapPages
                For Each delDeliverable In mpgPage.Deliverables
                    Deliverables.Add(delDeliverable, delDeliverable.UniqueID)
                Next
            Next
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other aggregates this Collection has no keys, so the same activity could be added
    ''' twice without error. Only pages flagged IsTopLevel contribute, each in
    ''' ActivitiesOrderedByPageRank order, and every page visited, top level or not, raises a
    ''' progress message with its name.
    ''' </summary>
    Public ReadOnly Property TopLevelActivities() As Collection
        Get
            Dim tplTopLevelPage As Activity
            Dim mppTopLevelPage As MapPage

            TopLevelActivities = New Collection

            For Each mppTopLevelPage In MapPages
                gProcessModel.EventProgress.RaiseDisplayProgressMessage(mppTopLevelPage.Name, MessageStatus.trMedium)
                If mppTopLevelPage.IsTopLevel Then
                    For Each tplTopLevelPage In mppTopLevelPage.ActivitiesOrderedByPageRank
                        TopLevelActivities.Add(tplTopLevelPage)
                    Next
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Pages is assigned a MapPages instance by Class_Initialize_Renamed and by InitFromXMLNode,
    ''' which is what lets this cast succeed; every page walk in this class goes through it.
    ''' </summary>
    Public ReadOnly Property MapPages() As MapPages
        Get
            MapPages = CType(Pages, MapPages)
        End Get
    End Property

    ''' <summary>
    ''' Concatenates each property's SolutionXML2 fragment, tagged with its element's
    ''' MatchingReference, for all elements except relationships and off-page connectors. No
    ''' enclosing element is added, so the result is a bare fragment and is empty when the map has
    ''' no elements.
    ''' </summary>
    Public ReadOnly Property PropertiesXML2() As String
        Get
            Dim strXML As StringBuilder = New StringBuilder

            For Each elmElement As ElementBase In AllElements
                For Each prpProperty As [Property] In elmElement.Properties
                    strXML.Append(prpProperty.SolutionXML2(elmElement.MatchingReference))
                Next prpProperty
            Next elmElement

            PropertiesXML2 = strXML.ToString
        End Get
    End Property

    ''' <summary>
    ''' Keys are MatchingReference &amp; "#" &amp; property name, so an element "A12" with property
    ''' "Owner" files under "A12#Owner". A repeated key makes SortedList.Add throw, and the empty
    ''' Catch drops it, so the first property with that key is kept; the list is ordered by key.
    ''' </summary>
    Public Function PropertiesIndexedByMatchingReference() As SortedList
        'NB index is the combination of Matching Reference and Property Name because we
        'found shapes with duplicate names in Disco File.
        Dim prpProperty As [Property]

        PropertiesIndexedByMatchingReference = New SortedList

        For Each elmElement As ElementBase In AllElements
            For Each prpProperty In elmElement.Properties

                Try
                    PropertiesIndexedByMatchingReference.Add(elmElement.MatchingReference & "#" & prpProperty.Name, prpProperty)
                Catch
                End Try

            Next prpProperty
        Next elmElement
    End Function

    ''' <summary>
    ''' When mbolTreatAsE2E is set, a temporary E2EDiagram writes the output as trVDX for
    ''' m_strCatalogueFullPathAndFileName, whatever save type was requested. Otherwise the Map
    ''' element is written with DisplayProperties, the page fragments, MatchingReference, TimeSaved
    ''' (trVDX only), Version, NoVbaSupported and UndergoingApproval (trVDX only), in that order.
    ''' </summary>
    Default Public Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim strXML As StringBuilder = New StringBuilder
            Dim ediE2EDiagram As E2EDiagram

            If mbolTreatAsE2E Then
                ediE2EDiagram = New E2EDiagram
                strXML.Append(ediE2EDiagram.SolutionXML2FirstTime(ProcessNavigatorConstants.enumSolutionXMLSaveType.trVDX, m_strCatalogueFullPathAndFileName))
                ediE2EDiagram = Nothing
            Else
                strXML.Append(GetXMLElementOpen(c_strMapTagName))
                strXML.Append(GetXMLElement(c_strDisplayPropertiesTagName, DisplayProperties))
                strXML.Append(GetXMLElementOpen(c_strMapPagesTagName))

                For Each mppMapPage As MapPage In MapPages
                    ' Each page's relationships are re-initialised just before that page
                    ' serialises, so the secondary properties written reflect the current
                    ' connections rather than those found at load time.
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage(" Relationships - " & mppMapPage.Relationships.Count.ToString, MessageStatus.trMedium)

                    For Each rshRelationship As Relationship In mppMapPage.Relationships
                        rshRelationship.InitSecondaryProperties()
                    Next

                    strXML.Append(mppMapPage.SolutionXML2(intSolutionXMLSaveType))
                Next

                strXML.Append(GetXMLElementClose(c_strMapPagesTagName))
                strXML.Append(GetXMLElement(c_strMatchingReferenceTagName, MatchingReference))

                If intSolutionXMLSaveType = ProcessNavigatorConstants.enumSolutionXMLSaveType.trVDX Then
                    ' The ticks of local Now become the TimeSaved value; only trVDX saves carry
                    ' it, so catalogue output stays free of the save time.
                    Dim dteNow As DateTime = Now
                    strXML.Append(GetXMLElement(c_strTimeSavedTagName, CStr(dteNow.Ticks)))
                End If

                ' Version may itself read the document's solution XML for Visio sources, so for
                ' those sources serialising can cause that read.
                strXML.Append(GetXMLElement(c_strVersionTagName, Version))
                strXML.Append(GetXMLElement(c_strNoVbaSupportTagName, NoVbaSupported.ToString))

                ' CStr of a Boolean gives "True" or "False", which CBool in InitFromXMLNode reads
                ' back into mblnUndergoingApproval.
                If intSolutionXMLSaveType = ProcessNavigatorConstants.enumSolutionXMLSaveType.trVDX Then strXML.Append(GetXMLElement(c_strUndergoingApprovalTagName, CStr(UndergoingApproval)))

                strXML.Append(GetXMLElementClose(c_strMapTagName))
            End If

            Return strXML.ToString
        End Get
    End Property

    ''' <summary>
    ''' Builds a model element from a document master. A COMException whose ErrorCode equals the
    ''' single value tested below, raised either while getting the master or while getting its first
    ''' shape, marks the master missing, and the result is Nothing. Any other error is rethrown.
    ''' GetShapeType on the master's first shape picks the wrapper class, and a type not listed also
    ''' yields Nothing. The Visio constructor calls this during the master upgrade.
    ''' </summary>
    Public ReadOnly Property MasterElementBase(ByVal strMasterName As String) As ElementBase
        Get
            Dim blnMasterMissing As Boolean
            Dim elmElementBase As ElementBase = Nothing
            Dim shpMasterShape As Shape = Nothing
            Dim mstMaster As Master = Nothing

            Try
                mstMaster = Document.Masters(strMasterName)
            Catch ex As System.Runtime.InteropServices.COMException
                Select Case ex.ErrorCode
                    Case -2032465660
                        blnMasterMissing = True
                    Case Else
                        Throw ex
                End Select
            Catch ex As Exception
                Throw ex
            End Try

            If Not blnMasterMissing Then
                Try
                    ' The master's first shape stands in for the whole master, both for type
                    ' detection and as the Source of the wrapper built below.
                    shpMasterShape = mstMaster.Shapes.Item(1)
                Catch ex As System.Runtime.InteropServices.COMException
                    Select Case ex.ErrorCode
                        Case -2032465660
                            blnMasterMissing = True
                        Case Else
                            Throw ex
                    End Select
                Catch ex As Exception
                    Throw ex
                End Try
            End If

            If Not blnMasterMissing Then
                ' Connectors map to Relationship and "LinksPageBorder" maps to LinksPage; every
                ' wrapper receives this map as its owner.
                Select Case VisioSupport.GetShapeType(shpMasterShape)
                    Case "Activity"
                        elmElementBase = New Activity(shpMasterShape, Me)
                    Case "Deliverable"
                        elmElementBase = New Deliverable(shpMasterShape, Me)
                    Case "Node"
                        elmElementBase = New Node(shpMasterShape, Me)
                    Case "LinksPageBorder"
                        elmElementBase = New LinksPage(shpMasterShape, Me)
                    Case "Flexilane"
                        elmElementBase = New Flexilane(shpMasterShape, Me)
                    Case "HyperlinkCircle"
                        elmElementBase = New HyperlinkCircle(shpMasterShape, Me)
                    Case "FeedbackEmail"
                        elmElementBase = New FeedbackEmail(shpMasterShape, Me)
                    Case "Connector"
                        elmElementBase = New Relationship(shpMasterShape, Me)
                    Case "E2EP"
                        elmElementBase = New E2EP(shpMasterShape, Me)
                End Select

                If elmElementBase IsNot Nothing Then Return elmElementBase Else Return Nothing
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' The parameterless form leaves out relationships and off-page connectors; callers that need
    ''' them, such as ReplaceHyperlink's solution-XML branch, use the two-argument overload.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property AllElements As IEnumerable(Of ElementBase)
        Get
            Return AllElements(False, False)
        End Get
    End Property

    Public Overloads ReadOnly Property AllElements(ByVal bolIncludeRelationships As Boolean,
                                                   ByVal includeOPCs As Boolean) As IEnumerable(Of ElementBase)
        Get
            ' SelectMany is deferred, so the pages are walked again each time the result is
            ' enumerated and no snapshot is kept.
            Return MapPages.AsEnumerable(Of MapPage).SelectMany(Function(mp)
                                                                    Return mp.AllElements(bolIncludeRelationships, includeOPCs)
                                                                End Function)
        End Get
    End Property

    ''' <summary>
    ''' Returns a new Styles wrapper on each call for Visio sources and Nothing for any other source
    ''' type.
    ''' </summary>
    Public ReadOnly Property Styles() As Styles
        Get
            If SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                Return New Styles(Me)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ComponentErrors() As Collection
        Get
            ComponentErrors = mcolComponentErrors
        End Get
    End Property

#End Region

#Region "Private Routines"

    ''' <summary>
    ''' Must run before anything touches MapPages, because it gives Pages its empty MapPages
    ''' collection and creates the component-error collection; every constructor calls it first, and
    ''' the XML path may then replace Pages.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Pages = New MapPages

        mcolComponentErrors = New Collection
    End Sub

#End Region

#Region "Public Constructors"
    ''' <summary>
    ''' Creates an empty map bound only to a file path, with no document loaded and no pages;
    ''' FileName and Path are both derived from the same path, and Path is given a trailing
    ''' separator.
    ''' </summary>
    Public Sub New(ByVal strFullPathAndFilename As String)
        Class_Initialize_Renamed()
        FullPathAndFileName = strFullPathAndFilename
        FileName = FileSupport.GetFileName(strFullPathAndFilename)
        Path = FileSupport.GetPath(strFullPathAndFilename)
        Path = FileSupport.EnsurePathWithTrailingSlash(Path)
    End Sub

    ''' <summary>
    ''' Builds the map from a Map XML element. For trVDX sources the save time comes from the file
    ''' interface; for trCatalogue sources the real file path is read from the enclosing File
    ''' element, replacing strSourceFile. After the XML is parsed, only trVDX sources run the
    ''' load-time actions and are marked fully loaded.
    ''' </summary>
    Public Sub New(xmlnodeMap As System.Xml.XmlNode,
                   intXMLSourceType As ProcessNavigatorConstants.enumXMLSourceType,
                   strSourceFile As String,
                   ByRef visioFileInterface As Renvarex.DataAccess.VisioFileInterface.VisioFileInterface)

        MyBase.New(intXMLSourceType, visioFileInterface)

        Class_Initialize_Renamed()

        Dim xmlNamespaceManager As System.Xml.XmlNamespaceManager
        ' The namespace manager binds the "visio" prefix to the map node's own namespace URI.
        xmlNamespaceManager = New System.Xml.XmlNamespaceManager(xmlnodeMap.OwnerDocument.NameTable)
        xmlNamespaceManager.AddNamespace("visio", xmlnodeMap.NamespaceURI)

        Dim xmlnodeFileDetails As System.Xml.XmlNode
        Select Case XMLSourceType
            Case ProcessNavigatorConstants.enumXMLSourceType.trVDX
                mdteVisioTimeSaved = visioFileInterface.VisioTimeSavedDate
            Case ProcessNavigatorConstants.enumXMLSourceType.trCatalogue
                ' The XPath climbs to the nearest File ancestor and takes its FullPathAndFileName
                ' child, the layout WriteSingleFileCatalogue produces; if no such node exists
                ' SelectSingleNode returns Nothing and reading InnerText throws a
                ' NullReferenceException.
                xmlnodeFileDetails = xmlnodeMap.SelectSingleNode("ancestor::File/FullPathAndFileName")
                strSourceFile = xmlnodeFileDetails.InnerText
        End Select

        FullPathAndFileName = strSourceFile
        FileName = FileSupport.GetFileName(strSourceFile)
        Path = FileSupport.GetPath(strSourceFile)
        Path = FileSupport.EnsurePathWithTrailingSlash(Path)

        ' Runs after the path fields are set, so pages built from the XML can already use this
        ' map's path.
        InitFromXMLNode(xmlnodeMap)

        'Process Load-Time Actions.
        Select Case XMLSourceType
            ' Catalogue maps skip this block, so they run no load-time actions and keep whatever
            ' LoadStatus the base class gave them.
            Case ProcessNavigatorConstants.enumXMLSourceType.trVDX
                ProcessActions()
                ' The file interface reference is dropped only after ProcessActions has finished
                ' with it.
                mVisioFileInterface = Nothing
                LoadStatus = ProcessNavigatorConstants.enumLoadStatus.trFull
        End Select

    End Sub

#End Region

#Region "Private Routines"
    ''' <summary>
    ''' Every tag is optional: a missing DisplayProperties keeps "Off", a missing Version or
    ''' UndergoingApproval leaves the field Nothing, and a missing MapPages leaves the empty
    ''' collection from Class_Initialize_Renamed.
    ''' </summary>
    Private Sub InitFromXMLNode(xmlnodeMap As System.Xml.XmlNode)
        Dim strValue As String = Nothing
        Dim xmlNamespaceManager As System.Xml.XmlNamespaceManager
        xmlNamespaceManager = New System.Xml.XmlNamespaceManager(xmlnodeMap.OwnerDocument.NameTable)
        xmlNamespaceManager.AddNamespace("visio", xmlnodeMap.NamespaceURI)
        Dim valueNode As System.Xml.XmlNode

        valueNode = xmlnodeMap.SelectSingleNode(UseVisioXMLNamespace(c_strDisplayPropertiesTagName), xmlNamespaceManager)
        If Not valueNode Is Nothing Then
            mDisplayProperties = valueNode.InnerText
        End If

        valueNode = xmlnodeMap.SelectSingleNode(UseVisioXMLNamespace(c_strVersionTagName), xmlNamespaceManager)
        If Not valueNode Is Nothing Then
            mstrVersion = valueNode.InnerText
        End If

        valueNode = xmlnodeMap.SelectSingleNode(UseVisioXMLNamespace(c_strUndergoingApprovalTagName), xmlNamespaceManager)
        If Not valueNode Is Nothing Then
            ' CBool accepts "True" or "False" as written by SolutionXML2; any other text throws an
            ' InvalidCastException out of the constructor.
            mblnUndergoingApproval = CBool(valueNode.InnerText)
        End If

        valueNode = xmlnodeMap.SelectSingleNode(UseVisioXMLNamespace(c_strMapPagesTagName), xmlNamespaceManager)
        If Not valueNode Is Nothing Then
            ' The parsed pages replace the empty MapPages set by Class_Initialize_Renamed; pages
            ' receive this map as their owner.
            Pages = New MapPages(valueNode, Me)
        End If
    End Sub
#End Region

#Region "Internal Constructors"

    ''' <summary>
    ''' Wraps an open Visio document. When upgrade is requested and the stored Version is not
    ''' already "21", every master that passes both VisioSupport shape checks is upgraded through
    ''' MasterElementBase and mstrVersion becomes "21". The document's pages are then added in
    ''' order, VBA is upgraded unless NoVbaSupported is set, and ProcessActions runs last.
    ''' </summary>
    Friend Sub New(ByRef docObj As Microsoft.Office.Interop.Visio.Document,
                   ByVal blnEnableUpgrade As Boolean)

        MyBase.New(docObj)

        Class_Initialize_Renamed()

        If blnEnableUpgrade Then
            ' Reading Version here may load it from the document's solution XML; a value of "21"
            ' turns the upgrade off both for masters and for the AddMapPage calls below.
            If Version = "21" Then
                blnEnableUpgrade = False
            End If
        End If

        Dim intMaxPageCount As Integer
        Dim intPageCount As Short

        If blnEnableUpgrade Then
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading Masters", MessageStatus.trMedium)
            Dim mstThisMaster As Master
            Dim sisCount As Short
            sisCount = Document.Masters.Count
            ' Masters are 1-based; a failure on one master is reported and the loop continues with
            ' the next, so a single bad master does not stop the load.
            For intPageCount = 1 To sisCount
                mstThisMaster = Document.Masters(intPageCount)

                gProcessModel.EventProgress.RaiseDisplayProgressMessage(mstThisMaster.Name, MessageStatus.trMedium)

                If VisioSupport.IsRenvarexShape(mstThisMaster) AndAlso VisioSupport.IsPNMapElement(mstThisMaster) Then
                    Try

                        Dim elementBase = Me.MasterElementBase(mstThisMaster.Name)
                        If Not IsNothing(elementBase) Then
                            elementBase.Upgrade()
                        End If
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred while upgrading the '" & mstThisMaster.Name & "' master.", ex)
                    End Try
                End If
            Next
            ' Recorded only in memory here; it reaches the file when SolutionXML2 writes Version.
            mstrVersion = "21"
        End If

        ' The page count fixes the progress-bar length, but increments are raised only in the
        ' trMappingEdition application.
        intMaxPageCount = Document.Pages.Count

        gProcessModel.EventProgress.RaiseProgressBegin("Loading map", intMaxPageCount, MessageStatus.trMedium, True)

        '** Load the pages in the map.
        For intPageCount = 1 To intMaxPageCount

            'Let the user know the page that we are loading.
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading page " & Document.Pages.Item(intPageCount).Name, MessageStatus.trMedium)

            If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                gProcessModel.EventProgress.RaiseProgressIncrement("", MessageStatus.trMedium, Nothing)
            End If

            ' AddMapPage ignores a page whose name already exists among the MapPages, so re-adding
            ' a page is harmless.
            AddMapPage(Document.Pages.Item(intPageCount), blnEnableUpgrade)

        Next intPageCount

        'Tell the user we have finished
        gProcessModel.EventProgress.RaiseProgressEnd("", MessageStatus.trMedium, False)

        ' NoVbaSupported re-reads the solution XML on this call.
        If NoVbaSupported = False Then
            UpgradeVBA(Document)
        End If

        ProcessActions()

    End Sub

#End Region

#Region "Public Methods"

#Region "Cross-Engine Methods"
    Private Sub Class_Terminate_Renamed()

        mcolComponentErrors = Nothing

    End Sub

    ''' <summary>
    ''' Removes off-page connector shapes from every page and then resets each deliverable's single
    ''' connector reference. Shapes are walked from the last index down, so deleting one does not
    ''' shift the index of a shape still to be visited. A shape is deleted when its ShapeType
    ''' property reads "OffPageConnector" or "OffPageConnector2"; shapes without that cell are never
    ''' touched.
    ''' </summary>
    Private Sub ClearOffPageConnectors()

        Dim strTypeCellFormula As String
        Dim cllTypeCell As Microsoft.Office.Interop.Visio.Cell
        Dim shpShapeVisio As Shape
        Dim lngShapeCount As Integer
        Dim lngShapeIndex As Integer

        For Each mppMapPage As MapPage In MapPages
            lngShapeCount = mppMapPage.Source.Shapes.Count
            For lngShapeIndex = lngShapeCount To 1 Step -1
                shpShapeVisio = mppMapPage.Source.Shapes.Item(lngShapeIndex)
                If shpShapeVisio.CellExists("Prop.ShapeType", 0) Then
                    cllTypeCell = VisioSupport.GetOrMakeCustomProperty(shpShapeVisio, "ShapeType", True, False)
                    strTypeCellFormula = cllTypeCell.ResultStr("")
                    If strTypeCellFormula = "OffPageConnector2" Or strTypeCellFormula = "OffPageConnector" Then
                        VisioSupport.DeleteShape(shpShapeVisio)
                    End If
                End If
            Next lngShapeIndex
            ' Runs after the page's shapes are gone, so the deliverables drop references to
            ' connectors that no longer exist.
            For Each delDeliverable As Deliverable In mppMapPage.Deliverables
                delDeliverable.SetSingleOPCtoNull()
            Next
        Next

    End Sub


    ''' <summary>
    ''' Returns the page named strPageName (compared case-insensitively), creating it if needed. For
    ''' Visio sources a new Visio page is added, wrapped under the key FullPathAndFileName &amp; "!"
    ''' &amp; its PageSheet UniqueID, then renamed. The lookup by that composed key right after Add
    ''' by GlobalUniqueID relies on the two strings being equal. Other sources create an in-memory
    ''' MapPage.
    ''' </summary>
    Public Function CreatePage(ByRef strPageName As String) As MapPage
        Dim pagPageVisio As Page

        If SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
            'name conflict - in process model maps we allow named pages to be overwritten.
            'May be different for Maestro.  Problem is that named pages will clash with 
            'background and foreground pages in AE
            If MapPageExists(strPageName) Then
                ' Named pages are reused rather than duplicated, so calling this twice with one
                ' name returns the same MapPage.
                pagPageVisio = Document.Pages.Item(strPageName)
                CreatePage = Me.MapPages.Item(FullPathAndFileName & "!" & pagPageVisio.PageSheet.UniqueID(1))
            Else
                pagPageVisio = Document.Pages.Add

                ' A new Visio page gets a default name first; a wrapper is added only if no
                ' MapPage already has that name, and the keyed lookup below then finds whichever
                ' wrapper is present.
                If MapPageExists(pagPageVisio.Name) = False Then
                    CreatePage = New MapPage(pagPageVisio, Me)
                    Me.MapPages.Add(CreatePage, CreatePage.GlobalUniqueID)
                End If

                CreatePage = Me.MapPages.Item(FullPathAndFileName & "!" & pagPageVisio.PageSheet.UniqueID(1))
                CreatePage.Name = strPageName
            End If
            If CreatePage IsNot Nothing Then Return CreatePage Else Return Nothing
        Else
            'name conflict - in process model maps we allow named pages to be overwritten.
            'May be different for Maestro.  Problem is that named pages will clash with 
            'background and foreground pages in AE
            If MapPageExists(strPageName) Then
                CreatePage = GetMapPageByName(strPageName)
            Else
                CreatePage = New MapPage(Me)
                CreatePage.Name = strPageName
                Me.MapPages.Add(CreatePage, CreatePage.GlobalUniqueID)
            End If
            If CreatePage IsNot Nothing Then Return CreatePage Else Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Adds a Visio page to the model unless a MapPage of the same name exists (compared
    ''' case-insensitively). Shapes are handed to the new page from the last index to the first, and
    ''' relationships are initialised only after every shape is in, so both ends of a connector
    ''' already exist. The page is then keyed by GlobalUniqueID, and its DrawingResizeType cell is
    ''' forced whether or not the page was new.
    ''' </summary>
    Public Sub AddMapPage(ByVal pagObj As Page,
                          ByVal blnEnableUpgrade As Boolean)
        Dim mppMapPage As MapPage
        Dim intIndex As Short
        Dim shpShape As Shape

        If MapPageExists((pagObj.Name)) = False Then
            ' add map page 
            mppMapPage = New MapPage(pagObj, Me)

            'Let the user know how many shapes we need to process.
            gProcessModel.EventProgress.RaiseDisplayProgressMessage(" Shapes - " & pagObj.Shapes.Count.ToString, MessageStatus.trMedium)

            For intIndex = CShort(pagObj.Shapes.Count) To 1 Step -1
                shpShape = pagObj.Shapes.Item(intIndex)
                mppMapPage.Add(shpShape, blnEnableUpgrade)

                'Let the user know the shape that we are processing.
                gProcessModel.EventProgress.RaiseDisplayProgressMessage(shpShape.Name.ToString, MessageStatus.trMedium)
            Next intIndex

            '*** Add relationship information
            gProcessModel.EventProgress.RaiseDisplayProgressMessage(" Relationships - " & mppMapPage.Relationships.Count.ToString, MessageStatus.trMedium)

            For Each rshRelationship As Relationship In mppMapPage.Relationships
                rshRelationship.InitSecondaryProperties()
            Next

            Me.MapPages.Add(mppMapPage, mppMapPage.GlobalUniqueID)
        End If

        Try
            ' Errors are swallowed, so a page sheet that rejects the formula does not stop the
            ' load.
            pagObj.PageSheet.Cells("DrawingResizeType").FormulaForce = "=2"
        Catch ex As Exception
        End Try

    End Sub

    Public Sub DeleteMapPage(ByRef pagObj As Page)

        ' Uses the same FullPathAndFileName & "!" & PageSheet UniqueID key as CreatePage, so the
        ' page must have been keyed that way, which also depends on FullPathAndFileName being
        ' unchanged since it was added.
        Me.MapPages.Delete(FullPathAndFileName & "!" & pagObj.PageSheet.UniqueID(1))

    End Sub

    ''' <summary>
    ''' Deletes every document master that MasterMatches accepts, checking the local name and then
    ''' the universal name; with blnReplaceVariants a name such as "Activity.3" matches "Activity".
    ''' </summary>
    Public Sub DeleteMaster(ByVal strMasterName As String, ByVal blnReplaceVariants As Boolean)
        For Each mstMasterVisio As Master In Document.Masters
            If MasterMatches(mstMasterVisio, strMasterName, blnReplaceVariants) Then
                Document.Masters(mstMasterVisio.Name).Delete()
            End If
        Next mstMasterVisio
    End Sub

    ''' <summary>
    ''' Opens the stencil as a copy and looks up a master named strBackgroundShape. When found, any
    ''' same-named document master is deleted before the stencil master is dropped into the
    ''' document. The master then goes into an emptied "MEBackground" background page, created if
    ''' absent, and every non-background page uses that page as its background. The stencil is
    ''' closed in Finally on every path once it opened, and a stencil that fails to open is only
    ''' reported.
    ''' </summary>
    Private Sub InstanceBackgrounds(ByVal strBackgroundShape As String, ByVal strStencil As String)
        Dim mstTargetMaster As Master
        Dim blnMasterExists As Boolean = False
        Dim blnSourceExists As Boolean = False
        Dim docStencil As Microsoft.Office.Interop.Visio.Document = Nothing
        Dim mstSourceShape As Master = Nothing

        Try
            docStencil = Document.Application.Documents.OpenEx(strStencil, VisOpenSaveArgs.visOpenCopy)
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Could not open stencil.", ex)
        End Try

        If Not docStencil Is Nothing Then
            Try
                Dim templateExists As Boolean = False
                Dim posTemplate As Integer = 1

                ' The loop stops on the first exact name match; mstSourceShape is used only when
                ' templateExists is True.
                Do Until templateExists Or posTemplate > docStencil.Masters.Count
                    mstSourceShape = docStencil.Masters.Item(posTemplate)
                    If mstSourceShape.Name = strBackgroundShape Then
                        templateExists = True
                    End If

                    posTemplate = posTemplate + 1
                Loop

                If templateExists Then
                    'check if background already copied to this drawing
                    posTemplate = 1
                    ' Detects an existing master of the same name so it can be deleted first;
                    ' without that the drop below would sit beside the old master instead of
                    ' replacing it.
                    Do Until blnMasterExists Or posTemplate > Document.Masters.Count
                        mstTargetMaster = Document.Masters.Item(posTemplate)
                        If mstTargetMaster.Name = strBackgroundShape Then
                            blnMasterExists = True
                        End If
                        posTemplate = posTemplate + 1
                    Loop

                    If blnMasterExists Then
                        DeleteMaster(strBackgroundShape, False)
                    End If
                    mstTargetMaster = Document.Masters.Drop(mstSourceShape, 0, 0)
                    ProcessNavigatorSupport.DoEvents()

                    Me.MapPages.Item(1).Show(False)

                    Dim strBackgroundMapPageName As String = "MEBackground"
                    Dim mppBackgroundMapPage As MapPage

                    If MapPageExists(strBackgroundMapPageName) = False Then
                        strBackgroundMapPageName = "MEBackground"
                        mppBackgroundMapPage = CreatePage(strBackgroundMapPageName)
                        ' -1 is True as an integer, which turns the new page into a background
                        ' page.
                        mppBackgroundMapPage.Source.Background = -1
                    Else
                        mppBackgroundMapPage = GetMapPageByName("MEBackground")
                    End If

                    'Remove all shapes from background page.
                    Dim lngShapeIndex As Integer
                    Dim lngShapeCount As Integer
                    lngShapeCount = mppBackgroundMapPage.Source.Shapes.Count
                    Dim shpShapeVisio As Shape
                    ' Shapes are removed from the last index down, so the page ends up holding
                    ' only the newly dropped background instance.
                    For lngShapeIndex = lngShapeCount To 1 Step -1
                        shpShapeVisio = mppBackgroundMapPage.Source.Shapes.Item(lngShapeIndex)
                        VisioSupport.DeleteShape(shpShapeVisio)
                    Next lngShapeIndex

                    mppBackgroundMapPage.Source.Drop(mstTargetMaster, 1, 1)

                    'Make all pages use the background
                    For Each mppMapPage As MapPage In Me.MapPages
                        ' Background pages are skipped, so "MEBackground" is never given itself as
                        ' its own background.
                        If mppMapPage.IsBackground = False Then
                            mppMapPage.Source.BackPage = mppBackgroundMapPage.Source
                        End If
                    Next

                    'make background visible
                    Document.Application.ActiveWindow.Page = Document.Pages.Item(1).Name
                Else
                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strBackgroundShape & " cannot be found on " & strStencil, _
                        "The specified master does not exist.")
                End If
            Finally
                'Close stencil
                If Not docStencil Is Nothing Then VisioSupport.CloseDocument(docStencil)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Tries the local Name first and falls back to NameU, so a master whose displayed name was
    ''' localised still matches the universal search name.
    ''' </summary>
    Private Function MasterMatches(ByVal objMaster As Master, strMasterSearchName As String, ByVal blnReplaceVariants As Boolean) As Boolean
        MasterMatches = MasterNameMatches(objMaster.Name, strMasterSearchName, blnReplaceVariants)

        If MasterMatches = False Then
            MasterMatches = MasterNameMatches(objMaster.NameU, strMasterSearchName, blnReplaceVariants)
        End If
    End Function

    ''' <summary>
    ''' Compares case-insensitively after an optional variant-suffix strip. With blnReplaceVariants,
    ''' a text after the last "." that parses as an Integer is removed, so "Activity.12" becomes
    ''' "Activity" and matches "activity". A suffix that does not parse, as in "Node.main" or a name
    ''' ending in ".", makes Integer.Parse throw, and the name is then compared whole. blnIsVariant
    ''' is True exactly when the suffix is not a number.
    ''' </summary>
    Private Function MasterNameMatches(ByVal strMasterName As String, strMasterSearchName As String, ByVal blnReplaceVariants As Boolean) As Boolean
        Dim strName As String
        Dim intLastIndex As Integer
        Dim strVariantNumber As String
        Dim blnIsVariant As Boolean

        strName = strMasterName
        If blnReplaceVariants Then
            intLastIndex = strName.LastIndexOf("."c)
            If intLastIndex > -1 Then
                strVariantNumber = strName.Substring(intLastIndex + 1)
                Try
                    Dim intNumberCheck As Integer
                    intNumberCheck = Integer.Parse(strVariantNumber)
                Catch
                    blnIsVariant = True
                End Try
                If Not blnIsVariant Then strName = strName.Substring(0, intLastIndex)
            End If
        End If

        If String.Compare(strName, strMasterSearchName, True) = 0 Then
            MasterNameMatches = True
        End If
    End Function

    ''' <summary>
    ''' Deletes every shape whose master matches strFind when strReplace is empty. Otherwise it
    ''' swaps each two-dimensional instance of the matched masters for an instance of strReplace
    ''' from the stencil, copying properties (when requested), hyperlinks, connection points,
    ''' position, size, glue and text. The old masters are deleted before the new one is dropped,
    ''' and each old shape is deleted only once its replacement has been set up. The stencil is
    ''' closed in Finally whenever it opened.
    ''' </summary>
    Private Sub ReplaceShapeInstances(ByVal strFind As String,
                                      ByVal strReplace As String,
                                      ByVal strStencil As String,
                                      ByVal blnPreserveProperties As Boolean,
                                      ByVal blnReplaceVariants As Boolean)
        Dim shpShapeVisio As Shape
        Dim colShapesReplace As Collection
        Dim docStencil As Microsoft.Office.Interop.Visio.Document = Nothing
        Dim newMaster As Master = Nothing
        Dim newMasterVisio As Master
        Dim counterNumber As Integer

        If strReplace = "" Then

            For Each mpgMapPage As MapPage In MapPages
                ' Walked from the last shape back, so a deletion does not move a shape not yet visited.
                For intShape As Integer = mpgMapPage.Source.Shapes.Count To 1 Step -1
                    shpShapeVisio = mpgMapPage.Source.Shapes(intShape)
                    ' Shapes without a master, such as plain drawn shapes, are never deleted by
                    ' this pass.
                    If Not (shpShapeVisio.Master Is Nothing) Then
                        If MasterMatches(shpShapeVisio.Master, strFind, blnReplaceVariants) Then
                            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Deleting " & shpShapeVisio.Text, MessageStatus.trMedium)
                            VisioSupport.DeleteShape(shpShapeVisio)
                        End If
                    End If
                Next
            Next
        Else

            colShapesReplace = New Collection

            'Open the stencil that holds the replacement shape.
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Verifying new master exists.", MessageStatus.trMedium)
            Try
                docStencil = Document.Application.Documents.OpenEx(strStencil, VisOpenSaveArgs.visOpenCopy)
            Catch ex As Exception
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Could not open stencil " & strStencil, "Stencil Cannot be Opened in Replace Shape")
            End Try

            'Get the replacement shape.
            If Not docStencil Is Nothing Then
                Try
                    Dim blnMasterExists As Boolean = False

                    'Check that the replacement shape exists.
                    counterNumber = 1
                    ' Stencil names are compared case-insensitively; newMaster is used only when a
                    ' match was found.
                    Do Until blnMasterExists Or counterNumber > docStencil.Masters.Count
                        newMaster = docStencil.Masters.Item(counterNumber)
                        If String.Compare(newMaster.Name, strReplace, True) = 0 Then blnMasterExists = True
                        counterNumber = counterNumber + 1
                    Loop

                    If blnMasterExists Then
                        'Check if it is a one-d shape, resulting in connectors being unable to connect to it.
                        If Not newMaster.Shapes.Item(1).OneD Then
                            'check if shape to be replaced is in the drawing
                            counterNumber = 1
                            Dim blnFindMasterExists As Boolean = False
                            ' Confirms the document holds a matching master before any shape is
                            ' collected, so nothing is deleted when strFind is not in the drawing.
                            Do Until blnFindMasterExists OrElse counterNumber > Document.Masters.Count
                                If MasterMatches(Document.Masters.Item(counterNumber), strFind, blnReplaceVariants) Then blnFindMasterExists = True
                                counterNumber = counterNumber + 1
                            Loop

                            If blnFindMasterExists Then

                                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Searching for instances of shapes that have Master.Name beginning with " & strFind, _
                                                                                        MessageStatus.trMedium)

                                For Each mpgMapPage As MapPage In MapPages
                                    ' Forward iteration is safe here because this pass only
                                    ' collects shapes; the deletions come later from
                                    ' colShapesReplace.
                                    For Each shpShapeVisio In mpgMapPage.Source.Shapes
                                        If Not (shpShapeVisio.Master Is Nothing) Then
                                            If MasterMatches(shpShapeVisio.Master, strFind, blnReplaceVariants) Then
                                                ' One-dimensional instances are reported and left in
                                                ' place, so after the old masters are deleted they
                                                ' remain without a replacement.
                                                If Not shpShapeVisio.OneD Then
                                                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Found " & shpShapeVisio.Text, MessageStatus.trMedium)
                                                    colShapesReplace.Add(shpShapeVisio)
                                                Else
                                                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("An error occurred during a Shape Replace operation in the file '" & FullPathAndFileName & "'.", _
                                                                                                                    "The shape with the id '" & shpShapeVisio.ID & "' on the page '" & _
                                                                                                                    CType(shpShapeVisio.ContainingPage, Page).Name & "' will not be replaced as it is 1-d (connector) shape.")
                                                End If
                                            End If
                                        End If
                                    Next
                                Next
                                If blnReplaceVariants Then
                                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Deleting all Masters beginning with " & strFind, MessageStatus.trMedium)
                                Else
                                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Deleting the Master " & strFind, MessageStatus.trMedium)
                                End If
                                ' The old masters go before the new master is dropped, so a master
                                ' of the replacement name dropped afterwards is not itself matched
                                ' and removed.
                                DeleteMaster(strFind, blnReplaceVariants)

                                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Creating Master", MessageStatus.trMedium)
                                'Create the Master in the drawing.
                                newMasterVisio = Document.Masters.Drop(newMaster, 0, 0)

                                For Each shpShapeVisio In colShapesReplace
                                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Processing " & shpShapeVisio.Text, MessageStatus.trMedium)

                                    Dim blnReplaceShape As Boolean = False
                                    Dim strShapeType As String = VisioSupport.GetShapeType(shpShapeVisio)
                                    Dim shpReplacementShape As Shape
                                    Dim cllTempCell As Microsoft.Office.Interop.Visio.Cell
                                    Dim colShapesDelete As Collection = New Collection
                                    Dim rowGeneric As Row
                                    Dim strNodeName As String = Nothing
                                    Dim mpgMapPagedestination As MapPage = Nothing

                                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Creating new instance", MessageStatus.trMedium)
                                    'Create a new instance on the same page as the old shape
                                    Dim blnActivityFound As Boolean
                                    blnActivityFound = False
                                    counterNumber = 1
                                    ' Finds the MapPage by the name of the page that holds the
                                    ' shape; the loop has no count limit, so it assumes such a
                                    ' page exists among the MapPages.
                                    Do Until blnActivityFound = True
                                        mpgMapPagedestination = Me.MapPages.Item(counterNumber)
                                        If mpgMapPagedestination.Name = shpShapeVisio.ContainingPage.Name Then blnActivityFound = True
                                        counterNumber = counterNumber + 1
                                    Loop

                                    mpgMapPagedestination.Show(True)

                                    ' The node name is read from the page model now, because the
                                    ' old node shape is deleted later and its name is written onto
                                    ' the new node's title bar.
                                    If strShapeType = "Node" Then
                                        strNodeName = mpgMapPagedestination.Node.Name
                                    End If

                                    ' Dropped at (1,1) on the old shape's own page; the real
                                    ' position and size are copied from the old shape further
                                    ' down.
                                    shpReplacementShape = shpShapeVisio.ContainingPage.Drop(newMasterVisio, 1, 1)

                                    If Not (shpReplacementShape Is Nothing) Then
                                        Dim strTempFormula As String

                                        'Copy Properties
                                        If blnPreserveProperties Then
                                            ' Copies a custom-property row when it is visible (its
                                            ' Invisible formula, upper-cased, is "FALSE" or empty)
                                            ' or when its name ends with one of the listed
                                            ' suffixes for the shape type, even if hidden;
                                            ' BackButton shapes also copy rows ending in
                                            ' "SHAPETYPE". A hidden Activity row named
                                            ' "Responsibility" is therefore copied, while a hidden
                                            ' Activity row named "Owner" is not. Because "ID" and
                                            ' "LEVEL" are suffix tests, any hidden Activity row
                                            ' whose name ends in them is copied.
                                            If shpShapeVisio.SectionExists(VisSectionIndices.visSectionProp, 0) Then
                                                For counterNumber = 0 To shpShapeVisio.Section(VisSectionIndices.visSectionProp).Count - 1

                                                    rowGeneric = shpShapeVisio.Section(VisSectionIndices.visSectionProp).Row(counterNumber)
                                                    strTempFormula = rowGeneric.Cell(VisCellIndices.visCustPropsInvis).Formula.ToUpper

                                                    'Copy visible properties, the listed exceptions and the shape type of back buttons
                                                    If Not (strTempFormula <> "FALSE" AndAlso _
                                                        strTempFormula <> "" AndAlso _
                                                        Not (strShapeType = "Activity" AndAlso _
                                                             rowGeneric.Name.EndsWith("Responsibility", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Activity" AndAlso _
                                                             rowGeneric.Name.EndsWith("Accountability", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Activity" AndAlso _
                                                             rowGeneric.Name.EndsWith("Consulted", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Activity" AndAlso _
                                                             rowGeneric.Name.EndsWith("Informed", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Activity" AndAlso _
                                                             rowGeneric.Name.EndsWith("Application", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Activity" AndAlso _
                                                             rowGeneric.Name.EndsWith("AdditionalInfo", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Activity" AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("DECISION")) AndAlso _
                                                        Not (strShapeType = "Activity" AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("SHOWLEVELANDID")) AndAlso _
                                                        Not (strShapeType = "Activity" AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("ID")) AndAlso _
                                                        Not (strShapeType = "Activity" AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("LEVEL")) AndAlso _
                                                        Not (rowGeneric.Name.ToUpper.EndsWith("HYPERLINKADDRESSCACHE")) AndAlso _
                                                        Not (rowGeneric.Name.ToUpper.EndsWith("HYPERLINKSUBADDRESSCACHE")) AndAlso _
                                                        Not (rowGeneric.Name.ToUpper.EndsWith("SHADOW")) AndAlso _
                                                        Not (rowGeneric.Name.ToUpper.EndsWith("DRILLDOWNBEHAVIOUR")) AndAlso _
                                                        Not (strShapeType = "Deliverable" AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("PARENT")) AndAlso _
                                                        Not (strShapeType = "Deliverable" AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("VIEWFORMAT")) AndAlso _
                                                        Not (strShapeType = "Deliverable" AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("ORPHAN")) AndAlso _
                                                        Not (strShapeType = "Deliverable" AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("OVERRIDEORPHAN")) AndAlso _
                                                        Not ((strShapeType = "Deliverable" OrElse strShapeType = "Activity") AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("INTERNAL")) AndAlso _
                                                        Not (strShapeType = "Deliverable" AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("PARENT")) AndAlso _
                                                        Not (strShapeType = "Deliverable" AndAlso _
                                                             rowGeneric.Name.ToUpper.EndsWith("DELIVERABLETYPE")) AndAlso _
                                                        Not (strShapeType = "Deliverable" AndAlso _
                                                             rowGeneric.Name.EndsWith("Handover", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Deliverable" AndAlso _
                                                             rowGeneric.Name.EndsWith("StartEnd", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Node" AndAlso _
                                                             rowGeneric.Name.EndsWith("tr_overallApprovalDate", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Node" AndAlso _
                                                             rowGeneric.Name.EndsWith("TR_ApprovalStatus", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Node" AndAlso _
                                                             rowGeneric.Name.EndsWith("tr_OverallApproval", StringComparison.OrdinalIgnoreCase)) AndAlso _
                                                        Not (strShapeType = "Node" AndAlso _
                                                             rowGeneric.Name.EndsWith("ShowLegend", StringComparison.OrdinalIgnoreCase))) OrElse _
                                                        strShapeType = "BackButton" AndAlso rowGeneric.Name.ToUpper.EndsWith("SHAPETYPE") Then

                                                        'Copy cell
                                                        cllTempCell = VisioSupport.GetOrMakeCustomProperty(shpReplacementShape, rowGeneric.Name, True, False)
                                                        'Copy value
                                                        VisioSupport.CopyCellFormula(cllTempCell, rowGeneric.Cell(VisCellIndices.visCustPropsValue), shpShapeVisio, VisioSupport.enumCellType.trString)
                                                        'Copy label
                                                        VisioSupport.CopyCellFormula(cllTempCell.ContainingRow.Cell(VisCellIndices.visCustPropsLabel), rowGeneric.Cell(VisCellIndices.visCustPropsLabel), shpShapeVisio, VisioSupport.enumCellType.trString)
                                                        'Copy prompt
                                                        VisioSupport.CopyCellFormula(cllTempCell.ContainingRow.Cell(VisCellIndices.visCustPropsPrompt), rowGeneric.Cell(VisCellIndices.visCustPropsPrompt), shpShapeVisio, VisioSupport.enumCellType.trString)
                                                        'Copy format
                                                        If rowGeneric.Name.ToUpper <> "ICONTYPE" Then
                                                            ' IconType keeps the replacement master's own format
                                                            ' entry; every other copied row takes the old row's
                                                            ' format.
                                                            VisioSupport.CopyCellFormula(cllTempCell.ContainingRow.Cell(VisCellIndices.visCustPropsFormat), rowGeneric.Cell(VisCellIndices.visCustPropsFormat), shpShapeVisio, VisioSupport.enumCellType.trString)
                                                        End If
                                                        'Copy sort key
                                                        VisioSupport.CopyCellFormula(cllTempCell.ContainingRow.Cell(VisCellIndices.visCustPropsSortKey), rowGeneric.Cell(VisCellIndices.visCustPropsSortKey), shpShapeVisio, VisioSupport.enumCellType.trNumber)

                                                        'Copy hidden status
                                                        Select Case rowGeneric.Name.ToLower
                                                            ' These exact names (compared in lower case) are
                                                            ' forced visible on the replacement even if hidden
                                                            ' on the old shape; a suffix match such as
                                                            ' "xResponsibility" is copied by the filter above
                                                            ' but keeps the old Invisible formula.
                                                            Case "responsibility", "accountability", "consulted", "informed", "application", "additionalinfo", "tr_overallapprovaldate", "tr_approvalstatus", "tr_overallapproval"
                                                                VisioSupport.SetFormula(cllTempCell.ContainingRow.Cell(VisCellIndices.visCustPropsInvis), "=FALSE", True)
                                                            Case Else
                                                                VisioSupport.CopyCellFormula(cllTempCell.ContainingRow.Cell(VisCellIndices.visCustPropsInvis), rowGeneric.Cell(VisCellIndices.visCustPropsInvis), shpShapeVisio, VisioSupport.enumCellType.trNumber)
                                                        End Select

                                                        'Copy ask
                                                        VisioSupport.CopyCellFormula(cllTempCell.ContainingRow.Cell(VisCellIndices.visCustPropsAsk), rowGeneric.Cell(VisCellIndices.visCustPropsAsk), shpShapeVisio, VisioSupport.enumCellType.trNumber)
                                                    End If
                                                Next
                                            End If
                                        End If

                                        'Copy hyperlinks
                                        If shpShapeVisio.SectionExists(VisSectionIndices.visSectionHyperlink, 0) Then
                                            ' Existing hyperlink rows of the replacement are
                                            ' overwritten by index and extra rows are appended;
                                            ' with one row on the replacement and three on the old
                                            ' shape, row 0 is overwritten and two rows are added.
                                            If Not shpReplacementShape.SectionExists(VisSectionIndices.visSectionHyperlink, 0) Then shpReplacementShape.AddSection(VisSectionIndices.visSectionHyperlink)

                                            Dim intTargetCount As Integer
                                            ' Highest existing row index on the replacement, or -1
                                            ' when the section is empty, so every source row
                                            ' appends in that case.
                                            intTargetCount = shpReplacementShape.Section(VisSectionIndices.visSectionHyperlink).Count - 1

                                            For counterNumber = 0 To shpShapeVisio.Section(VisSectionIndices.visSectionHyperlink).Count - 1
                                                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Copying Hyperlink " & counterNumber, MessageStatus.trMedium)
                                                rowGeneric = shpShapeVisio.Section(VisSectionIndices.visSectionHyperlink).Row(counterNumber)
                                                Dim intReplacementShapeIndex As Integer
                                                Dim rowHyperlink As Row

                                                If counterNumber > intTargetCount Then
                                                    intReplacementShapeIndex = shpReplacementShape.AddRow(VisSectionIndices.visSectionHyperlink, 17, 0)
                                                    rowHyperlink = shpReplacementShape.Section(VisSectionIndices.visSectionHyperlink).Row(0 + intReplacementShapeIndex)
                                                Else
                                                    rowHyperlink = shpReplacementShape.Section(VisSectionIndices.visSectionHyperlink).Row(0 + counterNumber)
                                                End If

                                                'new hyperlink
                                                VisioSupport.CopyCellFormula(rowHyperlink.Cell(VisCellIndices.visHLinkSubAddress), rowGeneric.Cell(VisCellIndices.visHLinkSubAddress), shpShapeVisio, VisioSupport.enumCellType.trString)
                                                VisioSupport.CopyCellFormula(rowHyperlink.Cell(VisCellIndices.visHLinkInvisible), rowGeneric.Cell(VisCellIndices.visHLinkInvisible), shpShapeVisio, VisioSupport.enumCellType.trNumber)
                                                VisioSupport.CopyCellFormula(rowHyperlink.Cell(VisCellIndices.visHLinkAddress), rowGeneric.Cell(VisCellIndices.visHLinkAddress), shpShapeVisio, VisioSupport.enumCellType.trString)
                                                VisioSupport.CopyCellFormula(rowHyperlink.Cell(VisCellIndices.visHLinkExtraInfo), rowGeneric.Cell(VisCellIndices.visHLinkExtraInfo), shpShapeVisio, VisioSupport.enumCellType.trString)
                                                VisioSupport.CopyCellFormula(rowHyperlink.Cell(VisCellIndices.visHLinkFrame), rowGeneric.Cell(VisCellIndices.visHLinkFrame), shpShapeVisio, VisioSupport.enumCellType.trString)
                                                VisioSupport.CopyCellFormula(rowHyperlink.Cell(VisCellIndices.visHLinkNewWin), rowGeneric.Cell(VisCellIndices.visHLinkNewWin), shpShapeVisio, VisioSupport.enumCellType.trNumber)
                                                VisioSupport.CopyCellFormula(rowHyperlink.Cell(VisCellIndices.visHLinkDescription), rowGeneric.Cell(VisCellIndices.visHLinkDescription), shpShapeVisio, VisioSupport.enumCellType.trString)
                                            Next
                                        End If

                                        'if there are connection points - transpose scratch references and copy them to the new shape
                                        If shpShapeVisio.SectionExists(VisSectionIndices.visSectionConnectionPts, 0) Then

                                            ' When both shapes are deliverables, the old and new
                                            ' scratch-row numbers are found or created so that
                                            ' connection-point formulas referring to the old
                                            ' shape's scratch rows can be rewritten to the new
                                            ' shape's rows.
                                            Dim blnConstxPointsTrans As Boolean = False
                                            Dim srcFstConXPntRowIndex As Integer
                                            Dim srcSecConXPntRowIndex As Integer
                                            Dim targFstConXPntRowIndex As Integer
                                            Dim targSecConXPntRowIndex As Integer

                                            If strShapeType = "Deliverable" AndAlso VisioSupport.GetShapeType(shpReplacementShape) = "Deliverable" Then
                                                blnConstxPointsTrans = True

                                                Dim FstConXPointsScratchRowCurrent As Row
                                                Dim SecConXPointsScratchRowCurrent As Row
                                                Dim oDelCurrent As Deliverable
                                                oDelCurrent = New Deliverable(shpShapeVisio, Me)

                                                '**Get row index (add 1 to get equivalent scratch reference)
                                                FstConXPointsScratchRowCurrent = oDelCurrent.GetOrMakeFirstConXPointsScratchRow
                                                ' Row Index plus one gives the number used in the
                                                ' formula names, so a scratch row at Index 2 is
                                                ' referred to as "Scratch.X3".
                                                srcFstConXPntRowIndex = FstConXPointsScratchRowCurrent.Index + 1
                                                SecConXPointsScratchRowCurrent = oDelCurrent.GetOrMakeSecondConXPointsScratchRow(srcFstConXPntRowIndex)
                                                srcSecConXPntRowIndex = SecConXPointsScratchRowCurrent.Index + 1

                                                Dim FstConXPointsScratchRowReplacement As Row
                                                Dim SecConXPointsScratchRowReplacement As Row
                                                Dim oDelReplacement As Deliverable
                                                oDelReplacement = New Deliverable(shpReplacementShape, Me)

                                                '**Get row index (add 1 to get equivalent scratch reference)
                                                FstConXPointsScratchRowReplacement = oDelReplacement.GetOrMakeFirstConXPointsScratchRow
                                                targFstConXPntRowIndex = FstConXPointsScratchRowReplacement.Index + 1
                                                SecConXPointsScratchRowReplacement = oDelReplacement.GetOrMakeSecondConXPointsScratchRow(targFstConXPntRowIndex)
                                                targSecConXPntRowIndex = SecConXPointsScratchRowReplacement.Index + 1
                                                ' The replacement's scratch rows get their expected
                                                ' formulas before the connection-point formulas that
                                                ' refer to them are copied in.
                                                oDelReplacement.EnsureCorrectConXPointScratchFormulas(FstConXPointsScratchRowReplacement, SecConXPointsScratchRowReplacement)

                                            End If

                                            ' Rows are reused or appended the same way as for
                                            ' hyperlinks, so the replacement ends with at least as
                                            ' many connection points as the old shape, which the
                                            ' re-glue step below depends on.
                                            If Not shpReplacementShape.SectionExists(VisSectionIndices.visSectionConnectionPts, 0) Then shpReplacementShape.AddSection(VisSectionIndices.visSectionConnectionPts)

                                            Dim intTargetCount As Integer
                                            intTargetCount = shpReplacementShape.Section(VisSectionIndices.visSectionConnectionPts).Count - 1

                                            For counterNumber = 0 To shpShapeVisio.Section(VisSectionIndices.visSectionConnectionPts).Count - 1
                                                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Copying Connection Point " & counterNumber, MessageStatus.trMedium)
                                                rowGeneric = shpShapeVisio.Section(VisSectionIndices.visSectionConnectionPts).Row(counterNumber)
                                                Dim intReplacementShapeIndex As Integer
                                                Dim rowScratch As Row

                                                If counterNumber > intTargetCount Then
                                                    intReplacementShapeIndex = shpReplacementShape.AddRow(VisSectionIndices.visSectionConnectionPts, VisRowIndices.visRowLast, 0)
                                                    rowScratch = shpReplacementShape.Section(VisSectionIndices.visSectionConnectionPts).Row(0 + intReplacementShapeIndex)
                                                Else
                                                    rowScratch = shpReplacementShape.Section(VisSectionIndices.visSectionConnectionPts).Row(0 + counterNumber)
                                                End If
                                                ' A failure on any cell skips the remaining cells of
                                                ' that row without notice, but the row name is still
                                                ' copied below.
                                                Try
                                                    rowScratch.Cell(VisCellIndices.visCnnctX).FormulaForce = TransformScratchRefs(rowGeneric.Cell(VisCellIndices.visCnnctX).Formula, blnConstxPointsTrans, srcFstConXPntRowIndex, srcSecConXPntRowIndex, targFstConXPntRowIndex, targSecConXPntRowIndex)
                                                    rowScratch.Cell(VisCellIndices.visCnnctY).FormulaForce = TransformScratchRefs(rowGeneric.Cell(VisCellIndices.visCnnctY).Formula, blnConstxPointsTrans, srcFstConXPntRowIndex, srcSecConXPntRowIndex, targFstConXPntRowIndex, targSecConXPntRowIndex)
                                                    rowScratch.Cell(VisCellIndices.visCnnctA).FormulaForce = TransformScratchRefs(rowGeneric.Cell(VisCellIndices.visCnnctA).Formula, blnConstxPointsTrans, srcFstConXPntRowIndex, srcSecConXPntRowIndex, targFstConXPntRowIndex, targSecConXPntRowIndex)
                                                    rowScratch.Cell(VisCellIndices.visCnnctB).FormulaForce = TransformScratchRefs(rowGeneric.Cell(VisCellIndices.visCnnctB).Formula, blnConstxPointsTrans, srcFstConXPntRowIndex, srcSecConXPntRowIndex, targFstConXPntRowIndex, targSecConXPntRowIndex)
                                                    rowScratch.Cell(VisCellIndices.visCnnctC).FormulaForce = TransformScratchRefs(rowGeneric.Cell(VisCellIndices.visCnnctC).Formula, blnConstxPointsTrans, srcFstConXPntRowIndex, srcSecConXPntRowIndex, targFstConXPntRowIndex, targSecConXPntRowIndex)
                                                    rowScratch.Cell(VisCellIndices.visCnnctD).FormulaForce = TransformScratchRefs(rowGeneric.Cell(VisCellIndices.visCnnctD).Formula, blnConstxPointsTrans, srcFstConXPntRowIndex, srcSecConXPntRowIndex, targFstConXPntRowIndex, targSecConXPntRowIndex)
                                                Catch ex As Exception

                                                End Try
                                                ' Row names are copied too, so formulas or
                                                ' connectors that refer to a named connection point
                                                ' keep resolving on the new shape.
                                                rowScratch.Name = rowGeneric.Name
                                                rowScratch.NameU = rowGeneric.NameU
                                            Next

                                        End If

                                        'set Position
                                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Setting Position", MessageStatus.trMedium)
                                        ' Position and size are copied as measurement formulas
                                        ' after the connection points, so the new shape takes the
                                        ' old one's place and extent.
                                        cllTempCell = shpReplacementShape.Cells("PinX")
                                        VisioSupport.CopyCellFormula(cllTempCell, shpShapeVisio.Cells("PinX"), shpShapeVisio, VisioSupport.enumCellType.trMeasurement)
                                        cllTempCell = shpReplacementShape.Cells("PinY")
                                        VisioSupport.CopyCellFormula(cllTempCell, shpShapeVisio.Cells("PinY"), shpShapeVisio, VisioSupport.enumCellType.trMeasurement)

                                        'set Size
                                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Setting Size", MessageStatus.trMedium)
                                        cllTempCell = shpReplacementShape.Cells("Width")
                                        VisioSupport.CopyCellFormula(cllTempCell, shpShapeVisio.Cells("Width"), shpShapeVisio, VisioSupport.enumCellType.trMeasurement)
                                        cllTempCell = shpReplacementShape.Cells("Height")
                                        VisioSupport.CopyCellFormula(cllTempCell, shpShapeVisio.Cells("Height"), shpShapeVisio, VisioSupport.enumCellType.trMeasurement)

                                        Dim arsFromConnects As Connects
                                        Dim arsConnect As Connect
                                        'Connection Points
                                        arsFromConnects = shpShapeVisio.FromConnects
                                        ' Walked from the last connect down. Only ToPart values of
                                        ' 100 or more are re-glued, and such a value maps to
                                        ' connection-point row ToPart - 100, so 102 becomes row 2
                                        ' of the replacement. The connector end is glued to that
                                        ' row's Y cell, held in cllScratchX, and brought forward;
                                        ' a glue failure is reported and the replacement goes on.
                                        For counterNumber = arsFromConnects.Count To 1 Step -1
                                            arsConnect = arsFromConnects.Item(counterNumber)
                                            If Not arsConnect.ToPart < 100 Then

                                                Dim intScratchRowIndex As Integer
                                                Dim rowConnectionPoint As Row
                                                Dim rowConnectionPoints As Section
                                                Dim cllScratchX As Microsoft.Office.Interop.Visio.Cell
                                                intScratchRowIndex = arsConnect.ToPart - 100

                                                rowConnectionPoints = shpReplacementShape.Section(VisSectionIndices.visSectionConnectionPts)
                                                rowConnectionPoint = rowConnectionPoints.Row(0 + intScratchRowIndex)
                                                cllScratchX = rowConnectionPoint.Cell(VisCellIndices.visCnnctY)

                                                Try
                                                    arsConnect.FromCell.GlueTo(cllScratchX)
                                                    arsConnect.FromSheet.BringForward()
                                                Catch ex As Exception
                                                    gProcessModel.EventProgress.RaiseUnanticipatedException("Connection Failure for " & shpShapeVisio.Text & ". Check the connectivity once the Shape Replace has finished.", ex)
                                                End Try
                                            End If
                                        Next

                                        Dim strText As String
                                        ' Only an exact "Grid" search name takes its text from the
                                        ' sub-shape named "TitleShape"; other shapes use their own
                                        ' text.
                                        If strFind = "Grid" Then
                                            strText = shpShapeVisio.Shapes.Item("TitleShape").Text
                                        Else
                                            strText = shpShapeVisio.Text
                                        End If

                                        'set Text
                                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Setting Text", MessageStatus.trMedium)
                                        ' The replacement name is compared in lower case; grid,
                                        ' swimlane and node replacements are sent to the back, so
                                        ' other shapes stay above them.
                                        Select Case strReplace.ToLower
                                            Case "grid"
                                                shpReplacementShape.SendToBack()
                                                shpReplacementShape.Text = strText
                                            Case "swimlane"
                                                shpReplacementShape.SendToBack()
                                            Case "node"
                                                shpReplacementShape.SendToBack()
                                                ' A node replacing a node keeps the node name
                                                ' captured from the page model; a node replacing any
                                                ' other shape takes that shape's text.
                                                If strFind.ToUpper = "NODE" Then
                                                    'get Node name
                                                    shpReplacementShape.Shapes.Item("TitleBarShape").Text = strNodeName
                                                Else
                                                    shpReplacementShape.Shapes.Item("TitleBarShape").Text = strText
                                                End If
                                            Case "hyperlink circle", "hyperlink circle 1", "hyperlinkcircle"
                                                ' The text sub-shape is found by HyperlinkTextShape;
                                                ' when its Characters.Text and Text differ, the
                                                ' replacement keeps its master's default text.
                                                If HyperlinkTextShape(shpShapeVisio).Characters.Text <> HyperlinkTextShape(shpShapeVisio).Text Then
                                                    'Don't overwrite Hyperlink Circle text if it has been changed - needs to be treated as a swimlane
                                                Else
                                                    shpReplacementShape.Text = HyperlinkTextShape(shpShapeVisio).Text
                                                End If
                                            Case Else
                                                shpReplacementShape.Text = strText
                                        End Select

                                        'copy format shape for deliverables
                                        If strShapeType = "Deliverable" Then
                                            ' Both shapes must contain a sub-shape named
                                            ' "FormatShape", or Shapes.Item throws and the
                                            ' surrounding Try in the caller catches it.
                                            shpReplacementShape.Shapes.Item("FormatShape").Text = shpShapeVisio.Shapes.Item("FormatShape").Text
                                        End If

                                        blnReplaceShape = True

                                    Else
                                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Cannot instance new shape.", "Check the specified shape exists.")
                                    End If

                                    ' The old shape is removed from the page model before Visio
                                    ' deletes it, so the MapPage no longer holds a wrapper around
                                    ' a deleted shape.
                                    If blnReplaceShape Then
                                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Deleting old shape.", MessageStatus.trMedium)
                                        'Delete the shape.
                                        mpgMapPagedestination.DeleteShape(shpShapeVisio)
                                        VisioSupport.DeleteShape(shpShapeVisio)

                                        'Update after we delete - otherwise unable to get shapeName if replace Node --> Node
                                        'Setting the Name property of the newly deployed shape to "Node" prevents it being named e.g. "Node 1"
                                        Try
                                            If strReplace.ToLower = "node" Then
                                                shpReplacementShape.Name = "Node"
                                            End If
                                        Catch
                                            'in case newly deployed is not Node shape, this fails so don't throw an error
                                        End Try
                                    End If
                                Next
                            Else
                                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("The shape " & strFind & " cannot be found in " & FullPathAndFileName, "Shape Cannot be Found")
                            End If
                        Else
                            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("An error occurred during a Shape Replace operation in the file '" & FullPathAndFileName & "'.", _
                                                                                            "The shape '" & strFind & "' could not be replaced with '" & strReplace & "' as it is 1-d (connector) shape.")
                        End If
                    Else
                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("The shape " & strReplace & " cannot be found on " & strStencil, "The specified master does not exist.")
                    End If
                Finally
                    If Not docStencil Is Nothing Then VisioSupport.CloseDocument(docStencil, MsgBoxResult.No)
                End Try
            End If
        End If

    End Sub

    Private Function GetShapeSide(ByVal xvalue As String, ByVal yvalue As String, ByVal height As Double, ByVal width As Double) As Integer 'top = 1 - right = 2 - bottom = 3 - left = 4
        'in x and y directions of parent shape. Remove len of additional characters from the new value (denoting measurement in
        'inches in Visio)
        yvalue = yvalue.Remove(yvalue.Length - 3)
        Dim yValConvert As Double = CDbl(yvalue)
        xvalue = xvalue.Remove(xvalue.Length - 3)
        Dim xValConvert As Double = CDbl(xvalue)

        If CDbl(yvalue) >= height * (1 - CDbl(xvalue) / width) And CDbl(yvalue) >= height / width * CDbl(xvalue) Then
            GetShapeSide = 1
        End If

        If CDbl(yvalue) <= height * (1 - CDbl(xvalue) / width) And CDbl(yvalue) <= height / width * CDbl(xvalue) Then
            GetShapeSide = 4
        End If

        If CDbl(yvalue) < height * (1 - CDbl(xvalue) / width) And CDbl(yvalue) > height / width * CDbl(xvalue) Then
            GetShapeSide = 2
        End If

        If CDbl(yvalue) > height * (1 - CDbl(xvalue) / width) And CDbl(yvalue) < height / width * CDbl(xvalue) Then
            GetShapeSide = 3
        End If
    End Function

    ''' <summary>
    ''' Rewrites scratch references by plain text replacement when the flag is set. With source rows
    ''' 3 and 4 and target rows 5 and 6, "Scratch.X3" becomes "Scratch.X5" and "Scratch.A4" becomes
    ''' "Scratch.A6". When the flag is False the formula is returned unchanged.
    ''' </summary>
    Private Function TransformScratchRefs(ByVal strFormula As String, _
                                          ByVal blnTransformScratchRefs As Boolean, _
                                          ByVal intSourceFirstRowIndex As Integer, _
                                          ByVal intSourceSecondRowIndex As Integer, _
                                          ByVal intTargetFirstRowIndex As Integer, _
                                          ByVal intTargetSecondRowIndex As Integer) As String

        If blnTransformScratchRefs Then
            TransformScratchRefs = strFormula.Replace("Scratch.X" & intSourceFirstRowIndex.ToString, "Scratch.X" & intTargetFirstRowIndex.ToString)
            TransformScratchRefs = TransformScratchRefs.Replace("Scratch.Y" & intSourceFirstRowIndex.ToString, "Scratch.Y" & intTargetFirstRowIndex.ToString)
            TransformScratchRefs = TransformScratchRefs.Replace("Scratch.A" & intSourceFirstRowIndex.ToString, "Scratch.A" & intTargetFirstRowIndex.ToString)

            TransformScratchRefs = TransformScratchRefs.Replace("Scratch.X" & intSourceSecondRowIndex.ToString, "Scratch.X" & intTargetSecondRowIndex.ToString)
            TransformScratchRefs = TransformScratchRefs.Replace("Scratch.Y" & intSourceSecondRowIndex.ToString, "Scratch.Y" & intTargetSecondRowIndex.ToString)
            TransformScratchRefs = TransformScratchRefs.Replace("Scratch.A" & intSourceSecondRowIndex.ToString, "Scratch.A" & intTargetSecondRowIndex.ToString)

        Else
            TransformScratchRefs = strFormula
        End If

    End Function

    ''' <summary>
    ''' Returns the first sub-shape whose PinX formula mentions the parent's Controls section; for a
    ''' parent with ID 12 the formula must contain "Sheet.12!Controls". It returns Nothing when no
    ''' sub-shape qualifies.
    ''' </summary>
    Private Function HyperlinkTextShape(ByVal shpObj As Shape) As Shape
        Dim intShapeIndex As Integer = 1
        Dim blnHyperlinkTextShape As Boolean = False
        Dim shpHyperlinkTextObj As Shape = Nothing

        Do Until blnHyperlinkTextShape Or intShapeIndex > shpObj.Shapes.Count
            shpHyperlinkTextObj = shpObj.Shapes.Item(intShapeIndex)
            If shpHyperlinkTextObj.Cells("PinX").Formula.IndexOf("Sheet." & shpObj.ID & "!Controls") > -1 Then
                blnHyperlinkTextShape = True
            Else
                intShapeIndex = intShapeIndex + 1
            End If
        Loop

        If blnHyperlinkTextShape Then
            HyperlinkTextShape = shpHyperlinkTextObj
        Else
            HyperlinkTextShape = Nothing
        End If

    End Function

    ''' <summary>
    ''' Compares names with UCase, so "map page-1" matches "Map Page-1", and the scan stops at the
    ''' first match; the ByRef parameter is never written.
    ''' </summary>
    Public Function MapPageExists(ByRef strMapPageName As String) As Boolean
        'Returns True if page exists.
        Dim mppMapPageTemp As MapPage
        Dim intPageCount As Integer

        MapPageExists = False
        intPageCount = 1
        Do Until intPageCount > Me.MapPages.Count Or MapPageExists
            mppMapPageTemp = Me.MapPages.Item(intPageCount)
            If UCase(mppMapPageTemp.Name) = UCase(strMapPageName) Then
                MapPageExists = True
            End If
            intPageCount = intPageCount + 1
        Loop
    End Function

    ''' <summary>
    ''' Re-keys every page under its current GlobalUniqueID; the keys built by CreatePage and
    ''' DeleteMapPage begin with FullPathAndFileName, so they must be refreshed after the file is
    ''' saved under a new name for those lookups to keep working.
    ''' </summary>
    Public Sub SavedAs()

        Dim intIndex As Short

        For intIndex = CShort(Me.MapPages.Count) To 1 Step -1
            Me.MapPages.RenameKey(intIndex, Me.MapPages.Item(intIndex).GlobalUniqueID)
        Next

    End Sub

    ''' <summary>
    ''' ExcelExportHelper populates itself from this map, and its Output text becomes a stream that
    ''' is saved next to the map with the extension changed, so "C:\Maps\a.vsd" becomes
    ''' "C:\Maps\a.xls". A non-empty error string from SaveWorkbookToFile is reported as
    ''' anticipated, and any exception as unanticipated.
    ''' </summary>
    Public Overrides Sub ExportToMultipleExcel()

        Try
            Dim eehExcel = New ExcelExportHelper
            Dim strError As String = ""
            Dim strResult As String
            If eehExcel.PopulateXML2(Me) Then
                strResult = eehExcel.Output
            End If
            eehExcel.Dispose()
            eehExcel = Nothing
            Dim strStream As Stream = FileSupport.StringToStream(strResult)
            strError = FileSupport.SaveWorkbookToFile(strStream, System.IO.Path.ChangeExtension(FullPathAndFileName, "xls"), FileSupport.enumOfficeFileFormat.trFFExcel1997)
            If strError <> "" Then
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("File cannot be converted from xml to xls", "")
            End If
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Failure exporting " & Me.FullPathAndFileName & " to Excel.", ex)

        End Try
    End Sub

    Public Sub SetElementSortKeys(ByVal activityPropSortKeys As Dictionary(Of String, String),
                                  ByVal deliverablePropSortKeys As Dictionary(Of String, String),
                                  ByVal nodePropSortKeys As Dictionary(Of String, String))

        ' The document's Saved flag is remembered and restored in Finally, so writing sort keys
        ' does not leave the document marked as changed.
        Dim isSaved As Boolean = True

        If (Document IsNot Nothing) Then isSaved = Document.Saved

        Try

            For Each mppMapPage As MapPage In Me.MapPages

                ' MapPage.UniqueID must parse as a GUID, because the data-access page is looked up
                ' with New Guid; text that does not parse throws a FormatException.
                Dim pagDiagramPage As Diagram.Page = DataAccessDocument.Pages(New Guid(mppMapPage.UniqueID))

                For Each actActivity As ElementBase In mppMapPage.Activities
                    SetElementSortKeys(actActivity, pagDiagramPage.Shapes, activityPropSortKeys)
                Next

                For Each delDeliverable As ElementBase In mppMapPage.Deliverables
                    SetElementSortKeys(delDeliverable, pagDiagramPage.Shapes, deliverablePropSortKeys)
                Next

                If mppMapPage.Node IsNot Nothing Then SetElementSortKeys(mppMapPage.Node, pagDiagramPage.Shapes, nodePropSortKeys)

            Next

        Finally
            If Document IsNot Nothing Then Document.Saved = isSaved

        End Try

    End Sub

    ''' <summary>
    ''' Finds the data-access shape by VisioShapeID and first adds any property row it lacks, with
    ''' value, label, visibility and type. Each property then takes the sort key listed for its
    ''' lower-cased name; unlisted visible properties get generated keys numbered from the
    ''' dictionary's size. With four listed keys, the first unlisted visible property gets
    ''' [["004"],["User Properties"]] and the next one "005". Dictionary keys must be lower case to
    ''' be found, and hidden unlisted properties keep their existing sort key.
    ''' </summary>
    Private Sub SetElementSortKeys(ByVal element As ElementBase, ByVal shapes As Diagram.Shapes, ByVal sortKeys As Dictionary(Of String, String))

        Dim vdxShape As Diagram.Shape = shapes.ItemFromID(CInt(element.VisioShapeID))
        Dim lowerCasePropName As String = Nothing
        Dim currentIndex As Integer = sortKeys.Count

        For Each prop As [Property] In element.Properties

            lowerCasePropName = prop.Name.ToLower

            If Not vdxShape.CellExists(String.Concat("Prop.", prop.Name)) Then

                ' Add new property with value from XML.

                Dim id As Short = vdxShape.AddNamedRow(Diagram.SectionIndices.visSectionProp, prop.Name, Diagram.RowTags.visTagDefault)
                Dim celProperty As Diagram.Cell

                celProperty = vdxShape.CellsSRC(Diagram.SectionIndices.visSectionProp, CType(id, Diagram.RowIndices), Diagram.CellIndices.visCustPropsValue)
                celProperty.SetValueAsString(prop.Value)

                celProperty = vdxShape.CellsSRC(Diagram.SectionIndices.visSectionProp, CType(id, Diagram.RowIndices), Diagram.CellIndices.visCustPropsLabel)
                celProperty.SetValueAsString(prop.Description)

                celProperty = vdxShape.CellsSRC(Diagram.SectionIndices.visSectionProp, CType(id, Diagram.RowIndices), Diagram.CellIndices.visCustPropsInvis)
                ' Invisible is set as a formula and value pair: a visible property gets "FALSE"
                ' and 0, a hidden one "TRUE" and 1.
                celProperty.SetFormula(If(prop.Visible, "FALSE", "TRUE"), If(prop.Visible, "0", "1"))

                celProperty = vdxShape.CellsSRC(Diagram.SectionIndices.visSectionProp, CType(id, Diagram.RowIndices), Diagram.CellIndices.visCustPropsType)
                ' The cell type is the numeric value of the property's VisioDataType enum, written
                ' both as formula and as value.
                celProperty.SetFormula(CStr(Convert.ToInt32(CInt(prop.VisioDataType))), CStr(Convert.ToInt32(CInt(prop.VisioDataType))))

            End If

            Dim cellX As Diagram.Cell = vdxShape.Cells(String.Format("Prop.{0}.SortKey", prop.Name))

            If sortKeys.ContainsKey(lowerCasePropName) Then

                cellX.SetValueAsString(sortKeys.Item(lowerCasePropName))

            Else

                If prop.Visible Then
                    cellX.SetValueAsString(String.Format("[[""{0:D3}""],[""User Properties""]]", currentIndex))
                    currentIndex += 1
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Exports each non-background page to HTML under the multi-map root and returns the value from
    ''' the first such page, with every later return value ignored. An empty root exports nothing
    ''' and returns Nothing. Under the Aspose engine the version is fixed and a subfolder is used;
    ''' under Visio the version comes from the engine's major version number and the document's
    ''' Saved flag is restored afterwards.
    ''' </summary>
    Public Overrides Function ExportToHTML(ByVal strTargetRoot As String, _
                                           ByVal blnAddHeaderAndFooter As Boolean, _
                                           ByVal strHeaderFileName As String, _
                                           ByVal strFooterFileName As String, _
                                           ByVal lngMetaTagOptions As ProcessNavigatorConstants.enumHTMLMetaTagOptions, _
                                           ByVal blnUseVisio2002MouseOver As Boolean, _
                                           ByVal blnUseDescriptionMouseOver As Boolean, _
                                           ByVal blnConvertHyperlinkCircleLinks As Boolean) As String
        Dim actVisioVersion As VisioSupport.enumVisioVersion
        Dim blnUseSubFolder As Boolean
        Dim blnSaved As Boolean

        Dim mppMapPage As MapPage
        Dim gstrNewHTMLRoot As String

        Dim blnExportFirstLibraryReturned As Boolean
        Dim stringReturned As String
        Dim strLibraryTOCReturned As String = Nothing

        gstrNewHTMLRoot = ProcessNavigatorSupport.MultiMapRoot(True)

        Dim blnExportCompleted As Boolean

        If gstrNewHTMLRoot <> "" Then

            If EngineName = ENGINENAME_ASPOSE Then
                actVisioVersion = VisioSupport.enumVisioVersion.trVisio2003
                blnUseSubFolder = True
            ElseIf EngineName = ENGINENAME_VISIO Then
                ' The major version number is parsed by name into enumVisioVersion, so a major
                ' version with no matching enum member makes Enum.Parse throw.
                actVisioVersion = CType([Enum].Parse(GetType(VisioSupport.enumVisioVersion), CStr(EngineVersion.Major)), VisioSupport.enumVisioVersion)
                blnUseSubFolder = VisioSupport.GetHTMLUseSubFolder(actVisioVersion)
                blnSaved = Document.Saved
            End If

            ' blnExportCompleted is passed to the progress call, and the loop below ends early
            ' once it is True.
            FireExportToHTMLProgress(MapPages.Count, 0, blnExportCompleted)

            Dim intCounter As Integer = 1
            Do Until intCounter > Me.MapPages.Count Or blnExportCompleted

                ProcessNavigatorSupport.DoEvents()

                mppMapPage = Me.MapPages.Item(intCounter)
                If Not mppMapPage.IsBackground Then

                    stringReturned = mppMapPage.ExportToHTML(gstrNewHTMLRoot, _
                                                             strTargetRoot, _
                                                             actVisioVersion, _
                                                             blnUseSubFolder, _
                                                             blnAddHeaderAndFooter, _
                                                             strHeaderFileName, _
                                                             strFooterFileName, _
                                                             lngMetaTagOptions, _
                                                             blnUseVisio2002MouseOver, _
                                                             blnUseDescriptionMouseOver, _
                                                             blnConvertHyperlinkCircleLinks)

                    ' Only the first non-background page's result is kept; the flag stays True
                    ' from then on.
                    If Not blnExportFirstLibraryReturned Then strLibraryTOCReturned = stringReturned
                    blnExportFirstLibraryReturned = True
                End If

                ' Progress advances for every page, including background pages that were not
                ' exported.
                gProcessModel.EventProgress.RaiseProgressIncrement("Page " & mppMapPage.Name & " completed", MessageStatus.trMedium, Nothing)

                intCounter = intCounter + 1
            Loop

            If EngineName = ENGINENAME_VISIO Then
                Document.Saved = blnSaved
            End If

        End If

        Return strLibraryTOCReturned

    End Function

    Public Sub ClearComponentErrors()

        mcolComponentErrors = New Collection

    End Sub

    ''' <summary>
    ''' Solution-XML sources return the time captured at load (the default DateTime for catalogue
    ''' maps); every other source asks the live document each time.
    ''' </summary>
    Public ReadOnly Property VisioTimeSaved() As DateTime
        Get
            If SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                VisioTimeSaved = mdteVisioTimeSaved
            Else
                VisioTimeSaved = Document.TimeSaved
            End If
        End Get
    End Property

    Public Property UndergoingApproval As Boolean
        Get
            ' The document is consulted once at most: after a first read from the solution XML the
            ' cached value is returned, and non-Visio sources that never set it read as False.
            If Not mblnUndergoingApproval.HasValue Then

                If SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then

                    Using solutionXmlFileInterface As Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface = New VisioAPISolutionXmlFileInterface(Document)
                        mblnUndergoingApproval = solutionXmlFileInterface.UndergoingApproval
                    End Using

                End If
            End If

            Return If(mblnUndergoingApproval.HasValue, mblnUndergoingApproval.Value, False)
        End Get

        Set(ByVal value As Boolean)

            ' In a Visio source the new value also locks or unlocks each non-background page, so
            ' ProcessLockForApproval and ProcessUnLockForApproval act on the drawing through this
            ' setter.
            mblnUndergoingApproval = value

            If SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then

                For Each mppMapPage As MapPage In MapPages
                    If (mppMapPage.IsBackground = False) Then
                        mppMapPage.LockForApproval(value)
                    End If
                Next

            End If
        End Set
    End Property

    ''' <summary>
    ''' Visio sources read the value from the document's solution XML once and cache it; other
    ''' sources return whatever InitFromXMLNode stored, which is Nothing when the XML had no Version
    ''' element.
    ''' </summary>
    Public ReadOnly Property Version() As String
        Get
            If SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                If mstrVersion Is Nothing Then
                    Using solutionXmlFileInterface As Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface = New VisioAPISolutionXmlFileInterface(Document)
                        mstrVersion = solutionXmlFileInterface.Version
                    End Using
                End If
            End If

            Version = mstrVersion
        End Get
    End Property

    ''' <summary>
    ''' For Visio sources a solution-XML interface is opened on every read, so the value always
    ''' reflects the document's current state.
    ''' </summary>
    Public ReadOnly Property NoVbaSupported As Boolean
        Get
            If SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                Using solutionXmlFileInterface As Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface = New VisioAPISolutionXmlFileInterface(Document)
                    mblnNoVbaSupported = solutionXmlFileInterface.NoVbaSupported
                End Using
            End If

            Return mblnNoVbaSupported
        End Get
    End Property

    Public Property DisplayProperties() As String
        Get
            Return mDisplayProperties
        End Get
        Set(value As String)
            ' Assigning the current value does nothing. Under trAnalystEdition a change is also
            ' queued as a DisplayProperties load-time action and the actions are saved, for the
            ' next load to apply. Under trMappingEdition the same setter is called by
            ' ProcessDisplayProperties without re-queuing, so the action does not repeat on every
            ' load.
            If value <> mDisplayProperties Then
                mDisplayProperties = value
                If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition Then
                    AddDisplayPropertiesLoadTimeAction(value)
                    SaveLoadTimeActions()
                End If
            End If
        End Set
    End Property

    Public Function UpdateCustomPropertiesCount() As Integer
        ' Counts the queued UpdateCustomProperty load-time items.
        Return mLoadTimeProcessingInterface.ReadUpdateCustomProperties.Count()
    End Function

    Public Function CustomPropertyLTAUpdates() As UpdateCustomPropertyLTPItem()
        Return mLoadTimeProcessingInterface.ReadUpdateCustomProperties
    End Function

#Region "Local Time Actions"

    ''' <summary>
    ''' Runs the queued load-time actions in a fixed order: catalogue generation, catalogue refresh,
    ''' hyperlink updates, custom-property updates, back buttons, deliverable cells, off-page
    ''' connectors, the export flag and translation. Under trMappingEdition, shape and background
    ''' replacement, approval status and display properties follow, and lock and unlock come last.
    ''' Each action sits in its own Try, so one failure is reported and the rest still run. Because
    ''' the element collections are rebuilt on each read, later actions see pages and shapes created
    ''' by earlier ones.
    ''' </summary>
    Protected Overrides Sub ProcessActions(ByVal loadTimeProcessingInterface As LoadTimeProcessingInterface)

        Try
            'Check and cancel if there are no ltas.
            If loadTimeProcessingInterface.HasItems Then

                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Processing load-time actions", MessageStatus.trMedium)

                Dim arrGenerateFromCatalogues As GenerateFromCatalogueLTPItem() = loadTimeProcessingInterface.ReadGenerateFromCatalogue()

                For Each generateFromCatalogue As GenerateFromCatalogueLTPItem In arrGenerateFromCatalogues
                    Try
                        ProcessGenerateFromCatalogueLoadTimeAction(generateFromCatalogue)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Generate From Catalogue load time action.", ex)
                    End Try
                Next

                Dim arrRefreshPropertys As RefreshFromCatalogueLTPItem() = loadTimeProcessingInterface.ReadRefreshFromCatalogue()

                For Each refreshFromCatalogue As RefreshFromCatalogueLTPItem In arrRefreshPropertys
                    Try
                        ProcessRefreshPropertyLoadTimeAction(refreshFromCatalogue)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Refresh Properties load time action.", ex)
                    End Try
                Next

                Dim arrUpdateToVSDMHyperlinks As UpdateToVSDMHyperlinkLTPItem() = loadTimeProcessingInterface.ReadUpdateToVSDMHyperlinks()

                For Each updateToVSDMHyperlink As UpdateToVSDMHyperlinkLTPItem In arrUpdateToVSDMHyperlinks
                    Try
                        ProcessUpdateToVSDMHyperlinkLoadTimeAction(updateToVSDMHyperlink)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Update To VSDM Hyperlinks load time action.", ex)
                    End Try
                Next

                'Process all ReplaceHyperlink actions stored in the LTA.

                Dim arrReplaceHyperlinks As ReplaceHyperlinkLTPItem() = loadTimeProcessingInterface.ReadReplaceHyperlinks()

                For Each replaceHyperlink As ReplaceHyperlinkLTPItem In arrReplaceHyperlinks
                    Try
                        ProcessReplaceHyperlinkLoadTimeAction(replaceHyperlink)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Replace Hyperlinks load time action.", ex)
                    End Try
                Next

                ' Process all Update to Custom Property
                Dim ArrUpdateCustomProperty As UpdateCustomPropertyLTPItem() = loadTimeProcessingInterface.ReadUpdateCustomProperties()

                ' Process Update Custom Property load-time actions.
                For Each UpdateCustomProperty As UpdateCustomPropertyLTPItem In ArrUpdateCustomProperty
                    Try
                        ProcessUpdateCustomPropertyLoadTimeAction(UpdateCustomProperty)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Replace Data load time action.", ex)
                    End Try
                Next UpdateCustomProperty

                Dim arrAddBackButtons As AddBackButtonLTPItem() = loadTimeProcessingInterface.ReadAddBackButtons()

                ' trMappingEdition places a back-button shape at the stored coordinates; any other
                ' calling application only records the target address on the node.
                For Each addBackButton As AddBackButtonLTPItem In arrAddBackButtons
                    If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                        Try
                            ProcessMEAddBackButtonLoadTimeAction(addBackButton)
                        Catch ex As Exception
                            gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Add Backbutton (ME) load time action.", ex)
                        End Try
                    Else
                        Try
                            ProcessAEAddBackButtonLoadTimeAction(addBackButton)
                        Catch ex As Exception
                            gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Add Backbutton (AE) load time action.", ex)
                        End Try

                    End If
                Next

                Dim arrSetDeliverableTypeCells As SetDeliverableTypeCellLTPItem() = loadTimeProcessingInterface.ReadSetDeliverableTypeCells()

                For Each setDeliverableTypeCell As SetDeliverableTypeCellLTPItem In arrSetDeliverableTypeCells
                    Try
                        ProcessSetDeliverableTypeCellLoadTimeAction(setDeliverableTypeCell)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Set Deliverable Type load time action.", ex)
                    End Try
                Next

                'Set Deliverable Parent Cell
                Dim arrSetDeliverableParentCells As SetDeliverableParentCellLTPItem() = loadTimeProcessingInterface.ReadSetDeliverableParentCells()

                For Each setDeliverableParentCell As SetDeliverableParentCellLTPItem In arrSetDeliverableParentCells
                    Try
                        ProcessSetDeliverableParentCellLoadTimeAction(setDeliverableParentCell)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Set Parent Cell load time action.", ex)
                    End Try
                Next

                Dim objOffPageConnectorsLTPItem As OffPageConnectorsLTPItem
                ' All off-page-connector items share this one Try, so an error on one item, such
                ' as a deliverable UniqueID that is not found, stops the remaining connector
                ' items.
                Try
                    objOffPageConnectorsLTPItem = loadTimeProcessingInterface.ReadOffPageConnectors()
                    ProcessOPCActions(objOffPageConnectorsLTPItem)
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Off-Page Connectors load time action.", ex)
                End Try

                Dim objIsVisioExportLTPItem As IsVisioExportLTPItem
                Try
                    ' Errors here are ignored without a report; the IsVisioExport flag simply
                    ' stays False.
                    objIsVisioExportLTPItem = loadTimeProcessingInterface.ReadIsVisioExport()
                    ProcessSetVisioExportLoadTimeAction(objIsVisioExportLTPItem)
                Catch ex As Exception

                End Try

                'Processing translate load time action
                For Each TranslateProperty As TranslateLTPItem In loadTimeProcessingInterface.ReadTranslate()
                    Try
                        ProcessTranslateTimeAction(TranslateProperty)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Translate load time action.", ex)
                    End Try
                Next

                ' these LTA's can only be called by Maestro.
                If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                    ' Processing Shape Replace
                    Try
                        Dim ArrImportShape As ReplaceShapeLTPItem() = loadTimeProcessingInterface.ReadReplaceShapes()
                        For Each replaceshape As ReplaceShapeLTPItem In ArrImportShape
                            Try
                                ProcessReplaceShapeLoadTimeAction(replaceshape)
                            Catch ex As Exception
                                gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Replace Data load time action.", ex)
                            End Try
                        Next replaceshape

                    Catch ex As Exception

                    End Try

                    'Processing Background replacement
                    Try
                        Dim objImportBackground As ReplaceBackgroundLTPItem = loadTimeProcessingInterface.ReadReplaceBackground()
                        If Not objImportBackground Is Nothing Then ProcessReplaceBackgroundLoadTimeAction(objImportBackground)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred Replacing Background", ex)
                    End Try

                    'Processing Overall Approval status change
                    Try
                        Dim objChangeOverallApprovalStatuss As ChangeOverallApprovalStatusLTPItem() = loadTimeProcessingInterface.ReadChangeOverallApprovalStatus()
                        For Each objChangeOverallApprovalStatus As ChangeOverallApprovalStatusLTPItem In objChangeOverallApprovalStatuss
                            ProcessChangeOverallApprovalStatus(objChangeOverallApprovalStatus)
                        Next objChangeOverallApprovalStatus
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred changing Approval Status", ex)
                    End Try

                    'Processing Display Properties
                    Try
                        Dim objdisplayProperties As DisplayPropertiesLTPItem() = loadTimeProcessingInterface.ReadDisplayProperties()
                        For Each dspDisplayProperties As DisplayPropertiesLTPItem In objdisplayProperties
                            ProcessDisplayProperties(dspDisplayProperties)
                        Next dspDisplayProperties
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred in Display Properties", ex)
                    End Try
                End If

                ' Lock runs before unlock, so a queue holding both leaves the map unlocked.
                Try
                    ' Add lock for approval
                    Dim arrLockforApprovals As LockForApprovalLTPItem() = loadTimeProcessingInterface.ReadLockForApproval()

                    For Each lockforapproval As LockForApprovalLTPItem In arrLockforApprovals
                        ProcessLockForApproval(lockforapproval)
                    Next lockforapproval
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred locking for approval", ex)
                End Try

                Try
                    ' Add Unlock for approval
                    Dim arrUnLockforApprovals As UnLockForApprovalLTPItem() = loadTimeProcessingInterface.ReadUnLockForApproval()

                    For Each UnLockforapproval As UnLockForApprovalLTPItem In arrUnLockforApprovals
                        ProcessUnLockForApproval(UnLockforapproval)
                    Next UnLockforapproval
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred unlocking for approval", ex)
                End Try
            End If

            'Delete duplicated feedback email shapes from navigators
            Try
                ' Guarded by a current-user registry flag; ProcessRemoveDuplicateFeedbackEmail
                ' removes shapes only under trMappingEdition.
                If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                                       "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                                                       "Delete Duplicate Feedback E-mails", _
                                                       True)) Then
                    ProcessRemoveDuplicateFeedbackEmail()
                End If
            Catch ex As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred removing duplicate Feedback E-mails", ex)
            End Try

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Finished load-time actions", MessageStatus.trMedium)
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("An error has occurred processing actions in the Map " & Me.FullPathAndFileName, ex)
        Finally
            ' Reset in Finally, so it is cleared even when an action throws.
            mblncheckLTA = False

            ' Under trMappingEdition the document's solution XML is rewritten from this map's
            ' current state, and the map is saved when a MakeDirty item was queued.
            If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                Using solutionXmlFileInterface As VisioAPISolutionXmlFileInterface = New VisioAPISolutionXmlFileInterface(Document)
                    solutionXmlFileInterface.UpdateSolutionXML(Me)
                End Using

                If loadTimeProcessingInterface.ReadMakeDirty IsNot Nothing Then Save(False)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Under trMappingEdition, on each page with more than one feedback e-mail, every ordered pair
    ''' of distinct shapes closer than 0.2 by DistanceFrom is compared, and the shape with the lower
    ''' Index is queued for deletion. With overlapping shapes at indices 2, 5 and 7, the pairs queue
    ''' 2 and 5 and keep 7. Queued shapes are keyed by UniqueID(1), so each is deleted once; it
    ''' returns True if at least one deletion succeeded.
    ''' </summary>
    Private Function ProcessRemoveDuplicateFeedbackEmail() As Boolean
        'Delete duplicated feedback email shapes from navigators (pages) - can cause shape doubling in E2E outputs
        'We delete any Feedback E-mails that result from a successful drop on top of another shape.
        Dim blnSuccess As Boolean = False
        Dim collFeedbackMailDelete As Collection
        Dim mpgMapPage As MapPage, fdbFeedbackemail As FeedbackEmail

        collFeedbackMailDelete = New Collection

        If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
            For Each mpgMapPage In Me.MapPages
                If mpgMapPage.FeedbackEmails.Count > 1 Then
                    For Each fdbFeedbackemail In mpgMapPage.FeedbackEmails
                        Dim fdbFeedbackemailCandidate As FeedbackEmail
                        For Each fdbFeedbackemailCandidate In mpgMapPage.FeedbackEmails
                            If Not fdbFeedbackemail.Source Is fdbFeedbackemailCandidate.Source Then
                                If fdbFeedbackemail.Source.DistanceFrom(fdbFeedbackemailCandidate.Source, 0) < 0.2 Then

                                    Dim fdbFeedbackemailTemp As FeedbackEmail
                                    ' Both orderings of a pair pick the same lower-index shape, so
                                    ' the pair is never counted as two different deletions.
                                    If fdbFeedbackemail.Source.Index > fdbFeedbackemailCandidate.Source.Index Then
                                        fdbFeedbackemailTemp = fdbFeedbackemailCandidate
                                    Else
                                        fdbFeedbackemailTemp = fdbFeedbackemail
                                    End If

                                    If collFeedbackMailDelete.Contains(fdbFeedbackemailTemp.Source.UniqueID(1)) = False Then
                                        collFeedbackMailDelete.Add(fdbFeedbackemailTemp, fdbFeedbackemailTemp.Source.UniqueID(1))
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            Next
        End If

        For Each fdbFeedbackemail In collFeedbackMailDelete
            Try
                ' Removal from the page's collection comes before deleting the Visio shape; any
                ' failure skips that shape silently and goes on to the next.
                fdbFeedbackemail.MapPage.FeedbackEmails.Remove(fdbFeedbackemail.UniqueID)
                Dim strMessage As String
                VisioSupport.DeleteShape(fdbFeedbackemail.Source)
                blnSuccess = True
                If fdbFeedbackemail.ContainingNode IsNot Nothing Then
                    'The feedbackemail exists in node
                    strMessage = "An overlapping Feedback E-mail shape has been removed from " & fdbFeedbackemail.ContainingNode.Name
                Else
                    strMessage = "An overlapping Feedback E-mail shape has been removed from page " & fdbFeedbackemail.MapPage.Name
                End If

                gProcessModel.EventProgress.RaiseDisplayProgressMessage(strMessage, MessageStatus.trMedium)
            Catch

            End Try
        Next

        Return blnSuccess
    End Function

    ''' <summary>
    ''' Any IsVisioExport item present sets mblnIsVisioExport; the returned value is True only when
    ''' the calling application is trMappingEdition.
    ''' </summary>
    Private Function ProcessSetVisioExportLoadTimeAction(ByVal isVisioExport As IsVisioExportLTPItem) As Boolean

        Dim blnProcessSetVisioExportLoadTimeAction As Boolean = False

        If Not isVisioExport Is Nothing Then
            mblnIsVisioExport = True
            If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                blnProcessSetVisioExportLoadTimeAction = True
            End If
        End If

        Return blnProcessSetVisioExportLoadTimeAction

    End Function

    ''' <summary>
    ''' Loads the catalogue XML with whitespace preserved and generates each listed file from its
    ''' root element. An IOException while loading is rethrown unchanged, and the Try in
    ''' ProcessActions reports it.
    ''' </summary>
    Protected Sub ProcessGenerateFromCatalogueLoadTimeAction(ByVal generateFromCatalogue As GenerateFromCatalogueLTPItem)
        Dim strCatalogueFileName As String

        strCatalogueFileName = generateFromCatalogue.CatalogueFileName

        Dim xmlCatalogueDoc As XmlDocument
        Try
            xmlCatalogueDoc = New XmlDocument()
            xmlCatalogueDoc.PreserveWhitespace = True

            Try
                xmlCatalogueDoc.Load(strCatalogueFileName)
            Catch ex As IOException
                Throw
            End Try

            Dim xmlCatalogueRoot As XmlNode
            xmlCatalogueRoot = xmlCatalogueDoc.DocumentElement

            Dim arrGenerateFileFromCatalogue As GenerateFileFromCatalogueLTPItem() = generateFromCatalogue.ReadGenerateFileFromCatalogue()

            For Each generateFileFromCatalogueltpitem As GenerateFileFromCatalogueLTPItem In arrGenerateFileFromCatalogue
                ProcessGenerateFileFromCatalogue(generateFileFromCatalogueltpitem, xmlCatalogueRoot)
            Next
        Finally
            xmlCatalogueDoc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Finds the catalogue's File element whose FullPathAndFileName child equals FileRef, builds a
    ''' temporary Map from its Map element as a catalogue source, and copies each requested page
    ''' into this map. Any failure, including a FileRef with no matching File, which makes the next
    ''' SelectSingleNode run on Nothing, is queued to Visio as a marker event and reported; the
    ''' progress bar is ended in Finally on every path.
    ''' </summary>
    Private Sub ProcessGenerateFileFromCatalogue(ByVal generateFileFromCatalogueItem As GenerateFileFromCatalogueLTPItem,
                                                 ByVal xmlCatalogueRoot As XmlNode)
        'This goes through a File and instances all the MapPages that contain the generic name.
        'We assume 1 map per files, it should resolve multiple maps per file.

        Dim intMaxPageCount As Integer = 0
        Dim intPageCount As Integer = 0
        Try
            Dim strFullPathAndFileName As String
            strFullPathAndFileName = generateFileFromCatalogueItem.FileRef

            Dim xmlFileNode As XmlNode
            xmlFileNode = xmlCatalogueRoot.SelectSingleNode("File[FullPathAndFileName='" & strFullPathAndFileName & "']")

            Dim xmlMapnode As XmlNode
            xmlMapnode = xmlFileNode.SelectSingleNode(c_strMapTagName)

            'Create an object to hold the map.
            Dim mapMap As New Map(xmlMapnode, ProcessNavigatorConstants.enumXMLSourceType.trCatalogue, strFullPathAndFileName, Nothing)

            Dim arrGeneratePageFromCatalogue As GeneratePageFromCatalogueLTPItem() = generateFileFromCatalogueItem.ReadGeneratePageFromCatalogue()

            intMaxPageCount = arrGeneratePageFromCatalogue.Count()
            gProcessModel.EventProgress.RaiseProgressBegin("Importing Pages from XML Catalogue", intMaxPageCount, MessageStatus.trMedium, True)

            For Each generatePageFromCatalogue As GeneratePageFromCatalogueLTPItem In arrGeneratePageFromCatalogue

                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Importing Page " & generatePageFromCatalogue.PageRef, MessageStatus.trMedium)

                ProcessGeneratePageFromCatalogue(generatePageFromCatalogue, mapMap)

                intPageCount = intPageCount + 1

                gProcessModel.EventProgress.RaiseProgressIncrement("Imported Page " & generatePageFromCatalogue.PageRef, MessageStatus.trMedium, Nothing)

            Next
        Catch e As Exception

            Dim strException As String = ""
            ' Trim removes only leading and trailing line feeds from the message.
            Dim strAnticipatedException As String = e.Message.Trim(ControlChars.Lf)
            If Not e.InnerException Is Nothing Then
                strException = e.InnerException.ToString
            End If
            ' The marker event text joins the marker prefix, a title, the trimmed message, the
            ' full exception text and the inner exception text (empty when there is none) with
            ' "|*|" separators.
            Document.Application.QueueMarkerEvent("PNPROGRESSEXCEPTIONASSTRINGS|*|An exception occurred while generating a file from Catalogue XML|*|" & strAnticipatedException & _
                                                  "|*|" & e.ToString & "|*|" & strException)
            gProcessModel.EventProgress.RaiseUnanticipatedException("Import from Catalogue Fail", e)

            gProcessModel.EventProgress.RaiseProgressEnd("Import Fail", MessageStatus.trMedium, False)

        Finally
            gProcessModel.EventProgress.RaiseProgressEnd("Completed Import from Catalogue", MessageStatus.trMedium, False)

        End Try

    End Sub

    ''' <summary>
    ''' Looks the page up by name in the source map (compared case-insensitively) and hands this map
    ''' to OutputTo; a name that is not found gives Nothing and a NullReferenceException that the
    ''' caller's Catch reports.
    ''' </summary>
    Private Sub ProcessGeneratePageFromCatalogue(ByVal generatePageFromCatalogue As GeneratePageFromCatalogueLTPItem,
                                                 ByVal objMap As Map)

        Dim pagObj As MapPage
        Dim strMapPageName As String

        strMapPageName = generatePageFromCatalogue.PageRef

        pagObj = objMap.GetMapPageByName(strMapPageName)

        pagObj.OutputTo(Me)

    End Sub

    ''' <summary>
    ''' Handles each off-page-connector child in stored order and dispatches on its type. Under
    ''' trMappingEdition the variants edit shapes; otherwise they change deliverable state. It
    ''' returns True when at least one child was handled under trMappingEdition, and False when the
    ''' item is Nothing or empty.
    ''' </summary>
    Private Function ProcessOPCActions(ByVal offPageConnectors As OffPageConnectorsLTPItem) As Boolean

        Dim boolAddedConnections As Boolean = False

        If Not offPageConnectors Is Nothing Then

            If offPageConnectors.HasItems Then

                For Each childLoadTimeProcessing As LoadTimeProcessingItem In offPageConnectors.Children

                    If TypeOf childLoadTimeProcessing Is AddOldOffPageConnectorLTPItem Then
                        ' create on/off-page connector for the Original Instance
                        If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                            ProcessMEAddOffPageConnectorLoadTimeAction(CType(childLoadTimeProcessing, AddOldOffPageConnectorLTPItem))
                            boolAddedConnections = True
                        Else
                            ProcessAEAddOffPageConnectorLoadTimeAction(CType(childLoadTimeProcessing, AddOldOffPageConnectorLTPItem))
                        End If

                    ElseIf TypeOf childLoadTimeProcessing Is ClearOffPageConnectorsLTPItem Then
                        ' remove on/off-page connectors
                        If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                            ProcessMEClearOffPageConnectorsLoadTimeAction(CType(childLoadTimeProcessing, ClearOffPageConnectorsLTPItem))
                            boolAddedConnections = True

                        Else
                            ProcessAEClearOffPageConnectorsLoadTimeAction(CType(childLoadTimeProcessing, ClearOffPageConnectorsLTPItem))
                        End If

                    ElseIf TypeOf childLoadTimeProcessing Is ClearDeliverableOffPageConnectorsLTPItem Then
                        ' remove the on/off-page connectors of a single deliverable
                        If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                            ProcessMEClearDeliverableOffPageConnectorsLoadTimeAction(CType(childLoadTimeProcessing, ClearDeliverableOffPageConnectorsLTPItem))
                            boolAddedConnections = True

                        Else
                            ProcessAEClearDeliverableOffPageConnectorsLoadTimeAction(CType(childLoadTimeProcessing, ClearDeliverableOffPageConnectorsLTPItem))
                        End If

                    ElseIf TypeOf childLoadTimeProcessing Is AddOffPageConnectionLTPItem Then
                        ' Create an off-page connection on a deliverable
                        ProcessAddOffPageConnectionLoadTimeAction(CType(childLoadTimeProcessing, AddOffPageConnectionLTPItem))
                        If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                            boolAddedConnections = True
                        End If

                    ElseIf TypeOf childLoadTimeProcessing Is DeleteOffPageConnectionLTPItem Then
                        ' remove on/off-page connector
                        ProcessDeleteOffPageConnectionLoadTimeAction(CType(childLoadTimeProcessing, DeleteOffPageConnectionLTPItem))
                        If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                            boolAddedConnections = True
                        End If

                    End If

                Next

            End If
        End If

        Return boolAddedConnections

    End Function

    ''' <summary>
    ''' Applies to every deliverable in the map: the old-connector flag is cleared and both input
    ''' and output connectors are removed.
    ''' </summary>
    Private Sub ProcessAEClearOffPageConnectorsLoadTimeAction(ByVal clearOffPageConnectors As ClearOffPageConnectorsLTPItem)

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Clearing old Off-Page Connectors", MessageStatus.trMedium)

        For Each delDeliverable As Deliverable In Me.Deliverables
            delDeliverable.HasOldOffPageConnectors = False
            delDeliverable.RemoveInputOffPageConnector(False)
            delDeliverable.RemoveOutputOffPageConnector(False)
        Next

    End Sub

    ''' <summary>
    ''' Under trMappingEdition clearing deletes the connector shapes themselves through
    ''' ClearOffPageConnectors.
    ''' </summary>
    Private Sub ProcessMEClearOffPageConnectorsLoadTimeAction(ByVal clearOffPageConnectors As ClearOffPageConnectorsLTPItem)

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Clearing old Off-Page Connectors", MessageStatus.trMedium)
        Me.ClearOffPageConnectors()

    End Sub

    Private Sub ProcessAEClearDeliverableOffPageConnectorsLoadTimeAction(ByVal clearDeliverableOffPageConnectors As ClearDeliverableOffPageConnectorsLTPItem)
        Dim delDeliverable As Deliverable
        Dim strDeliverableUniqueId As String
        strDeliverableUniqueId = clearDeliverableOffPageConnectors.UniqueId

        ' Collection.Item throws an ArgumentException when the UniqueID is not a key, which ends
        ' the whole connector batch through the shared Try in ProcessActions.
        delDeliverable = Me.Deliverables.Item(strDeliverableUniqueId)

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Clearing Off-Page Connectors for " & delDeliverable.Name, MessageStatus.trMedium)
        delDeliverable.HasOldOffPageConnectors = False
        delDeliverable.RemoveInputOffPageConnector(False)
        delDeliverable.RemoveOutputOffPageConnector(False)
    End Sub

    Private Sub ProcessMEClearDeliverableOffPageConnectorsLoadTimeAction(ByVal clearDeliverableOffPageConnectors As ClearDeliverableOffPageConnectorsLTPItem)
        Dim delDeliverable As Deliverable
        Dim strDeliverableUniqueId As String
        strDeliverableUniqueId = clearDeliverableOffPageConnectors.UniqueId

        delDeliverable = Me.Deliverables.Item(strDeliverableUniqueId)

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Clearing Off-Page Connectors for " & delDeliverable.Name, MessageStatus.trMedium)
        ' The deliverable clears its own connectors, so only this deliverable is affected.
        delDeliverable.ClearOffPageConnectors()
    End Sub


    Private Sub ProcessAEAddOffPageConnectorLoadTimeAction(ByVal AddOldOffPageConnector As AddOldOffPageConnectorLTPItem)
        Dim delDeliverable As Deliverable
        Dim strDeliverableUniqueId As String
        strDeliverableUniqueId = AddOldOffPageConnector.UniqueId

        delDeliverable = Me.Deliverables.Item(strDeliverableUniqueId)

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Adding Off-Page Connector to " & delDeliverable.Name, MessageStatus.trMedium)

        delDeliverable.HasOldOffPageConnectors = True

        'Note : this is an old approach to off page connectors that used to convert them to InputOffPageConnector and OutputOffPageConnectors.  We don't need that
        'any more since that broke the linking between the connectors.  As a result of that, and the fact that we lose links to shapes on the titles
        'on other pages, we will always show all the off page connector bubbles.  However if there are any at load time (i.e. they have the HasOldOffPageConnectors property
        'then we create them.
    End Sub

    ''' <summary>
    ''' Type is narrowed to Short and then cast to trConnectedStatus. A
    ''' TooManyOffPageConnectorsException is reported with advice to the user; any other exception
    ''' goes to the caller.
    ''' </summary>
    Private Sub ProcessMEAddOffPageConnectorLoadTimeAction(ByVal AddOldOffPageConnector As AddOldOffPageConnectorLTPItem)
        Dim delDeliverable As Deliverable

        Dim strLabel As String
        Dim intType As Short
        Dim strHyperlinkAddress As String
        Dim strHyperlinkSubAddress As String
        strLabel = AddOldOffPageConnector.Label
        strHyperlinkAddress = AddOldOffPageConnector.HyperlinkAddress
        strHyperlinkSubAddress = AddOldOffPageConnector.HyperlinkSubAddress
        intType = CShort(AddOldOffPageConnector.Type)

        Dim strDeliverableUniqueId As String
        strDeliverableUniqueId = AddOldOffPageConnector.UniqueId
        delDeliverable = Me.Deliverables.Item(strDeliverableUniqueId)

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Adding Off-Page Connector to " & delDeliverable.Name, MessageStatus.trMedium)

        Try
            delDeliverable.AddOldOffPageConnector(CType(intType, Deliverable.trConnectedStatus), strLabel, strHyperlinkAddress, strHyperlinkSubAddress)
        Catch ex As TooManyOffPageConnectorsException
            'tell the user.  Because the make current call will fail, we don't need to
            'raise an exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Try to reduce the number of off-page connectors on this Deliverable by naming instances of it differently dependent on the end-to-end process.", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Adds one off-page connection to a deliverable. The address is resolved against this map's
    ''' Path, and when the result lies outside the multi-map root (compared in lower case) with a
    ''' non-empty address, the link counts as a library link. A True DisableLibraryLinks property
    ''' then suppresses it; otherwise its description is prefixed with the target library
    ''' designator, so "Order" becomes "LibB:: Order", and ContainsLibraryLinks is set True. An
    ''' empty address is never a library link.
    ''' </summary>
    Private Sub ProcessAddOffPageConnectionLoadTimeAction(ByVal addOffPageConnection As AddOffPageConnectionLTPItem)
        Dim delDeliverable As Deliverable

        Dim strHyperlinkDescription As String
        Dim intType As Short
        Dim strDeliverableUniqueId As String
        Dim strHyperlinkAddress As String
        Dim strHyperlinkSubAddress As String
        Dim boolSortByLevel As Boolean = False

        strHyperlinkAddress = addOffPageConnection.HyperlinkAddress
        strHyperlinkSubAddress = addOffPageConnection.HyperlinkSubAddress
        strHyperlinkDescription = addOffPageConnection.HyperlinkDescription
        intType = CShort(addOffPageConnection.Type)

        strDeliverableUniqueId = addOffPageConnection.UniqueId
        boolSortByLevel = addOffPageConnection.SortByLevel

        delDeliverable = Me.Deliverables.Item(strDeliverableUniqueId)

        Dim boolAddConnection As Boolean = True
        Dim boolisLibraryLink As Boolean = False

        '** Check if the link is based on a relative location to the current file.
        Dim strShortenedFullPathAndFileName As String = FileSupport.GetFullPathFromRelative(strHyperlinkAddress, Path)

        'A link whose target is outside the current multi-map root is a cross-library link
        If Not (strShortenedFullPathAndFileName.ToLower.Contains(ProcessNavigatorSupport.MultiMapRoot(True).ToLower)) And strHyperlinkAddress.Length > 0 Then
            boolisLibraryLink = True

            If delDeliverable.Properties.Contains("DisableLibraryLinks") Then
                If CBool(delDeliverable.Properties.Item("DisableLibraryLinks").Value) Then boolAddConnection = False
            End If
        End If

        If boolAddConnection And boolisLibraryLink Then
            'Here for Library Links
            Dim strTargetLibraryDesignator As String

            strTargetLibraryDesignator = ProcessNavigatorSupport.GetTargetLibraryDesignator(strShortenedFullPathAndFileName, ProcessNavigatorSupport.MultiMapRoot(True))

            strHyperlinkDescription = strTargetLibraryDesignator & ":: " & strHyperlinkDescription

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Adding Cross Library Off-Page Connection to " & delDeliverable.Name, MessageStatus.trMedium)

            'Log to ContainsLibraryLinks
            delDeliverable.Properties.Item("ContainsLibraryLinks", True).VisioDataType = ProcessNavigatorConstants.enumVisioDataTypes.trBool
            delDeliverable.Properties.Item("ContainsLibraryLinks", True).Value = CStr(True)

        End If

        If boolAddConnection And Not boolisLibraryLink Then _
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Adding Off-Page Connection to " & delDeliverable.Name, MessageStatus.trMedium)

        If boolAddConnection Then
            Dim boolOpenInNewWindow As Boolean = False
            ' Only library links can open in a new window, and only when the current-user registry
            ' flag for that is set.
            If boolisLibraryLink And _
                CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Open Cross Library Link in New Window", False)) Then
                boolOpenInNewWindow = True
            End If

            delDeliverable.AddOffPageConnection(CType(intType, Deliverable.trConnectedStatus), strHyperlinkAddress, strHyperlinkSubAddress, strHyperlinkDescription, boolSortByLevel, boolOpenInNewWindow, boolisLibraryLink)

        End If

    End Sub

    ''' <summary>
    ''' The connection to remove is identified by type, address and sub-address together on the
    ''' deliverable named by UniqueId.
    ''' </summary>
    Private Sub ProcessDeleteOffPageConnectionLoadTimeAction(ByVal deleteOffPageConnection As DeleteOffPageConnectionLTPItem)

        Dim delDeliverable As Deliverable

        Dim intType As Short
        Dim strHyperlinkAddress As String
        Dim strHyperlinkSubAddress As String

        strHyperlinkAddress = deleteOffPageConnection.HyperlinkAddress
        strHyperlinkSubAddress = deleteOffPageConnection.HyperlinkSubAddress
        intType = CShort(deleteOffPageConnection.Type)

        Dim strDeliverableUniqueId As String
        strDeliverableUniqueId = deleteOffPageConnection.UniqueId

        delDeliverable = Me.Deliverables.Item(strDeliverableUniqueId)

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Removing Off-Page Connection from " & delDeliverable.Name, MessageStatus.trMedium)
        delDeliverable.DeleteOffPageConnection(CType(intType, Deliverable.trConnectedStatus), strHyperlinkAddress, strHyperlinkSubAddress)

    End Sub

    Private Sub ProcessMEAddBackButtonLoadTimeAction(ByVal addBackButton As AddBackButtonLTPItem)
        Dim nodNode As Node

        Dim XPos As Double
        Dim YPos As Double
        Dim strTargetAddress As String
        Dim strTargetSubAddress As String

        XPos = addBackButton.XPos
        YPos = addBackButton.YPos
        strTargetAddress = addBackButton.TargetAddress
        strTargetSubAddress = addBackButton.TargetSubAddress
        Dim strNodeUniqueId As String
        strNodeUniqueId = addBackButton.NodeUniqueId

        nodNode = Me.Nodes.Item(strNodeUniqueId)
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Adding Back Button to " & nodNode.Name, MessageStatus.trMedium)
        ' The stored coordinates are narrowed from Double to Single for the node's back-button
        ' call.
        nodNode.AddBackButton(CSng(XPos), CSng(YPos), strTargetAddress, strTargetSubAddress)

    End Sub

    Private Sub ProcessAEAddBackButtonLoadTimeAction(ByVal addBackButton As AddBackButtonLTPItem)
        Dim nodNode As Node

        Dim strTargetAddress As String
        Dim strTargetSubAddress As String

        strTargetAddress = addBackButton.TargetAddress
        strTargetSubAddress = addBackButton.TargetSubAddress
        Dim strNodeUniqueId As String

        strNodeUniqueId = addBackButton.NodeUniqueId
        nodNode = Me.Nodes.Item(strNodeUniqueId)
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Adding Back Button to " & nodNode.Name, MessageStatus.trMedium)

        ' Only the back-button target is stored; no shape is placed outside trMappingEdition.
        nodNode.BackButtonHyperlinkAddress = strTargetAddress
        nodNode.BackButtonHyperlinkSubAddress = strTargetSubAddress

    End Sub

    Private Sub ProcessSetDeliverableTypeCellLoadTimeAction(ByVal setDeliverableTypeCell As SetDeliverableTypeCellLTPItem)
        Dim delDeliverable As Deliverable

        Dim strDeliverableType As String
        strDeliverableType = setDeliverableTypeCell.Type

        Dim strDeliverableUniqueId As String
        strDeliverableUniqueId = setDeliverableTypeCell.SourceDeliverableUniqueId

        delDeliverable = Me.Deliverables.Item(strDeliverableUniqueId)
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Modifying Type cell for  " & delDeliverable.Name, MessageStatus.trMedium)

        ' Writes the type text into the deliverable's DeliverableType property.
        delDeliverable.Properties.Item("DeliverableType").Value = strDeliverableType
    End Sub


    Private Sub ProcessSetDeliverableParentCellLoadTimeAction(ByVal setDeliverableParentCell As SetDeliverableParentCellLTPItem)
        Dim delDeliverable As Deliverable

        Dim strDeliverableTarget As String
        strDeliverableTarget = setDeliverableParentCell.TargetName

        Dim strDeliverableUniqueId As String
        strDeliverableUniqueId = setDeliverableParentCell.SourceDeliverableUniqueId

        delDeliverable = Me.Deliverables.Item(strDeliverableUniqueId)
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Modifying Parent cell for  " & delDeliverable.Name, MessageStatus.trMedium)

        ' Writes the target name into the deliverable's Parent property.
        delDeliverable.Properties.Item("Parent").Value = strDeliverableTarget

    End Sub

    Private Sub ProcessMakeDirtyLoadTimeAction(ByVal replaceShape As MakeDirtyLTPItem)
        VisioSupport.GetOrMakeCustomProperty(Document.Pages(1).PageSheet, "trMakeDirty", True, False)
    End Sub

    ''' <summary>
    ''' Errors are reported here, so one failed replacement does not stop the next one in
    ''' ProcessActions.
    ''' </summary>
    Private Sub ProcessReplaceShapeLoadTimeAction(ByVal replaceShape As ReplaceShapeLTPItem)
        Try
            With replaceShape
                ReplaceShapeInstances(.Find, .Replace, .Stencil, .PreserveProperties, .ReplaceVariants)
            End With
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Could not replace Shape", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the translation database and renames every element that has a translation into the
    ''' item's language; AllElements leaves out relationships and off-page connectors. An element
    ''' without a translation keeps its name, and a failure on one element is reported without
    ''' stopping the rest.
    ''' </summary>
    Private Sub ProcessTranslateTimeAction(ByVal translate As TranslateLTPItem)
        Try
            Dim LDB = New LanguageTranslationDatabase(translate.LTDFile, "TranslationDatabase")
            For Each element As ElementBase In AllElements
                Try
                    Dim translation As String = LDB.GetTranslation(element.Name, translate.Language)
                    If Not translation Is Nothing Then
                        element.Name = translation
                    End If
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("No translation found for " & element.Name, ex)
                End Try
            Next
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Could not replace Shape", ex)
        End Try
    End Sub

    Private Sub ProcessLockForApproval(ByVal lockForApproval As LockForApprovalLTPItem)

        ' Lock for approval
        Try
            ' Goes through the UndergoingApproval setter, which in a Visio source also locks each
            ' non-background page.
            UndergoingApproval = True
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Could not Lock for Approval", ex)
        End Try

    End Sub

    Private Sub ProcessUnLockForApproval(ByVal unlockForApproval As UnLockForApprovalLTPItem)

        ' unLock for approval
        Try
            UndergoingApproval = False
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Could not unLock Approval", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Only the node whose UniqueID equals the item's NodeUniqueId is changed.
    ''' </summary>
    Private Sub ProcessChangeOverallApprovalStatus(ByVal changeOverallApprovalStatus As ChangeOverallApprovalStatusLTPItem)

        'Change the overall approval status including resetting the last approval date to today and incrementing the version number or revision (if specified)
        Try
            With changeOverallApprovalStatus

                For Each nodNode As Node In Me.Nodes
                    If .NodeUniqueId = nodNode.UniqueID Then
                        nodNode.ChangeOverallApprovalStatus(.ApprovalStatusProperties, .ApprovedDesignator, .IncrementVersion, .IncrementRevision)
                    End If
                Next

            End With
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Could not Change Approval Status", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Runs only when a current-user registry flag is set, and the action text is stored through
    ''' DisplayProperties. "display" builds one "Description: Value" line per listed display
    ''' property that a non-node element has, joined by CrLf, for example "Cost: 5" and then "Owner:
    ''' Team A". It passes the text and line count to the element and shows the layer on every page.
    ''' "invisible" hides the layer, "delete" removes the generated shapes, and any other action
    ''' only stores the text.
    ''' </summary>
    Private Sub ProcessDisplayProperties(ByVal objdisplayProperties As DisplayPropertiesLTPItem)

        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Process Metrics", False)) Then
            Try

                DisplayProperties = objdisplayProperties.Action

                Select Case objdisplayProperties.Action.ToLower
                    Case "display"
                        For Each elmElement As ElementBase In AllElements
                            If elmElement.ElementType <> ProcessNavigatorConstants.ShapeType.trNode Then
                                Dim strDisplay As String = ""
                                Dim lngNumberOfProperties As Integer = 0
                                Dim pxmlProperties As New PropertiesXML

                                For Each pxpProperty As PropertiesXMLProperty In pxmlProperties.GetDisplayProperties.Values
                                    If elmElement.Properties.Contains(pxpProperty.Name) Then
                                        lngNumberOfProperties = lngNumberOfProperties + 1
                                        Dim strPropertyLine As String = elmElement.Properties.Item(pxpProperty.Name).Description & ": " & elmElement.Properties.Item(pxpProperty.Name).Value
                                        If String.IsNullOrEmpty(strDisplay) Then
                                            strDisplay = strPropertyLine
                                        Else
                                            strDisplay = strDisplay & vbCrLf & strPropertyLine
                                        End If
                                    End If
                                Next pxpProperty
                                ' Elements with none of the display properties get no display
                                ' shape at all.
                                If lngNumberOfProperties > 0 Then elmElement.DisplayProperties(strDisplay, lngNumberOfProperties)
                            End If
                        Next elmElement

                        For Each pagPage As MapPage In Me.MapPages
                            VisioSupport.SetLayerVisibilityAndPrint("Display Properties", True, pagPage.Source)
                        Next
                    Case "invisible"
                        For Each pagPage As MapPage In Me.MapPages
                            VisioSupport.SetLayerVisibilityAndPrint("Display Properties", False, pagPage.Source)
                        Next
                    Case "delete"
                        DeleteDisplayPropertyShapes()

                End Select
            Catch ex As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("Could not Display Properties", ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Deletes shapes whose ShapeType property reads "trDisplayProperties" on every Visio page,
    ''' background pages included, walking each page from the last shape down so deletions do not
    ''' skip shapes.
    ''' </summary>
    Private Sub DeleteDisplayPropertyShapes()
        Dim intShapeCount As Integer
        Dim intShapeIndex As Integer
        Dim shpShapeVisio As Shape

        For Each pagPageVisio As Page In Document.Pages
            intShapeCount = pagPageVisio.Shapes.Count
            intShapeIndex = pagPageVisio.Shapes.Count
            For intShapeIndex = intShapeCount To 1 Step -1
                If pagPageVisio.Shapes.Item(intShapeIndex).CellExists("Prop.ShapeType", 0) Then
                    If pagPageVisio.Shapes.Item(intShapeIndex).Cells("Prop.ShapeType").ResultStr("") = "trDisplayProperties" Then
                        shpShapeVisio = pagPageVisio.Shapes.Item(intShapeIndex)
                        VisioSupport.DeleteShape(shpShapeVisio)
                    End If
                End If
            Next intShapeIndex
        Next pagPageVisio

    End Sub


    Private Sub ProcessReplaceBackgroundLoadTimeAction(ByVal replaceBackground As ReplaceBackgroundLTPItem)
        Try
            With replaceBackground
                ' A queued background item with UpdateBackground False is ignored.
                If .UpdateBackground Then
                    InstanceBackgrounds(.BackgroundShape, .Stencil)
                End If
            End With
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Could not replace Background", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates one property on every element whose MatchingReference, in either of its two forms,
    ''' equals the item's reference after trimming and lower-casing. Properties excluded from output
    ''' are skipped with a message. "text" renames the element instead of setting a property. A
    ''' value and type that already match leave the property untouched. When tr_OverallApproval goes
    ''' from not True to True, the element's approved flag is raised. Any other exception is
    ''' silently dropped by the outer Catch.
    ''' </summary>
    Private Sub ProcessUpdateCustomPropertyLoadTimeAction(ByVal updateCustomProperty As UpdateCustomPropertyLTPItem)
        Dim strMatchingReference As String
        Dim strProperty As String
        Dim strPropertyValue As String
        Dim boolIsFormula As Boolean = False
        Dim postNewPropertyType As ProcessNavigatorConstants.enumVisioDataTypes = ProcessNavigatorConstants.enumVisioDataTypes.trString
        Dim preChangeStrPropertyValue As String = "Null"
        Dim matchFound As Boolean = False

        Try

            strMatchingReference = updateCustomProperty.MatchingReference
            strProperty = updateCustomProperty.PropertyName
            strPropertyValue = updateCustomProperty.NewValue

            boolIsFormula = updateCustomProperty.IsFormula

            Try
                ' A data type that cannot be converted leaves the trString default in place.
                postNewPropertyType = CType(updateCustomProperty.VisioDataType, ProcessNavigatorConstants.enumVisioDataTypes)
            Catch ex As Exception

            End Try

            If ExcludePropertyFromOutput(strProperty) = False Then
                'Handles: MatchingReference and MatchingReferenceCheck
                For Each elmElement As ElementBase In AllElements
                    ' All matching elements are updated, not just the first, so one item can
                    ' change several shapes that share a reference.
                    If elmElement.MatchingReference(, ).ToLower.Trim = strMatchingReference.ToLower.Trim _
                        Or elmElement.MatchingReference(CStr(True), ).ToLower.Trim = strMatchingReference.ToLower.Trim Then
                        matchFound = True
                        Try
                            Dim preChangeApproval As Boolean = False
                            If elmElement.Properties.Contains("tr_OverallApproval") Then
                                Try
                                    ' A value that CBool cannot read counts as not approved.
                                    preChangeApproval = CBool(elmElement.Properties.Item("tr_OverallApproval", False).Value)
                                Catch ex As Exception
                                End Try
                            End If

                            If strProperty.ToLower = "text" Then
                                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Renaming " & elmElement.Name & " to " & strPropertyValue, MessageStatus.trMedium)
                                elmElement.Name = strPropertyValue
                            Else
                                'Only set the Property if it hasn't already been set (can set the property initially at the AE stage)
                                'Cannot delete, because if deleted perpetually deleted, because there is no code to re-initialise the property.  So just set to blank.
                                Dim preChangeStrPropertyType As ProcessNavigatorConstants.enumVisioDataTypes
                                Dim setProperty As Boolean = True
                                If elmElement.Properties.Contains(strProperty) Then
                                    Try
                                        preChangeStrPropertyValue = elmElement.Properties.Item(strProperty, False).Value
                                        preChangeStrPropertyType = elmElement.Properties(strProperty).VisioDataType
                                        ' Both value and type must match for the write to be
                                        ' skipped; for example "5" held as a string and requested
                                        ' as a number is rewritten.
                                        If preChangeStrPropertyValue = strPropertyValue And preChangeStrPropertyType = postNewPropertyType Then setProperty = False
                                    Catch ex As Exception
                                    End Try
                                End If

                                If setProperty Then

                                    ' "trsimdelete" (any case) is stored as the literal value
                                    ' rather than removing the row, and no type change follows.
                                    If strPropertyValue.ToLower = "trsimdelete" Then
                                        'Simulates deleting the property for the upgrade process.
                                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Deleting " & strProperty & " for " & elmElement.Name, MessageStatus.trMedium)
                                        elmElement.Properties.Item(strProperty).Value = strPropertyValue
                                    Else

                                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Modifying " & strProperty & " property cell for " & elmElement.Name & _
                                            " from " & preChangeStrPropertyValue & " to " & strPropertyValue & " with Visio data type " & CInt(postNewPropertyType), MessageStatus.trMedium)

                                        If boolIsFormula Then
                                            ' Formula items go through SetValue; plain values are
                                            ' assigned directly.
                                            elmElement.Properties.Item(strProperty, True, True).SetValue(strPropertyValue, True, True)
                                        Else
                                            elmElement.Properties.Item(strProperty, True, True).Value = strPropertyValue
                                        End If

                                        'Set the Property type
                                        Try
                                            elmElement.Properties.Item(strProperty).VisioDataType = postNewPropertyType
                                        Catch ex As Exception

                                        End Try

                                    End If
                                End If
                            End If

                            'Check whether the approval status changed from non-approved to approved
                            Dim postChangeActivityApprovalStatus As Boolean = False
                            If elmElement.Properties.Contains("tr_OverallApproval") Then
                                Try
                                    postChangeActivityApprovalStatus = CBool(elmElement.Properties.Item("tr_OverallApproval", False).Value)
                                Catch ex As Exception
                                End Try
                            End If

                            ' Only a change into the approved state raises the flag; staying
                            ' approved, or dropping out of approval, leaves it unchanged.
                            If postChangeActivityApprovalStatus = True And Not (postChangeActivityApprovalStatus = preChangeApproval) Then
                                elmElement.OverallApprovalChangedToApprovedFlag = True
                            End If

                        Catch ex2 As PropertyNameInvalidException
                            gProcessModel.EventProgress.RaiseUnanticipatedException("Invalid Property Name", ex2)
                        End Try
                    End If
                Next elmElement

                ' A reference that matches no element is only reported; nothing else changes.
                If matchFound = False Then
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("The Shape with MatchingReference " & strMatchingReference & _
                           " could not be located and therefore the Property " & strProperty & " has not been updated to " & _
                           strPropertyValue, MessageStatus.trMedium)
                End If

            Else
                gProcessModel.EventProgress.RaiseDisplayProgressMessage(strProperty & " is excluded from updates.", MessageStatus.trHigh)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' ShapeName picks the collection ("Activity", "Deliverable" or "Node") where the UniqueId is
    ''' looked up; any other name does nothing. A UniqueId that is not a key makes Collection.Item
    ''' throw, and the per-item Try in ProcessActions reports it. The property is written only when
    ''' its value differs, and when the old value cannot be read it counts as changed.
    ''' </summary>
    Private Sub ProcessRefreshPropertyLoadTimeAction(ByVal refreshFromCatalogue As RefreshFromCatalogueLTPItem)
        Dim strShapeName As String
        Dim strUniqueIdName As String
        Dim strPropertyName As String
        Dim strPropertyValue As String
        Dim strOldPropertyValue As String = Nothing
        Dim elmElement As ElementBase = Nothing

        strShapeName = refreshFromCatalogue.ShapeName
        strUniqueIdName = refreshFromCatalogue.UniqueId
        strPropertyName = refreshFromCatalogue.PropertyName
        strPropertyValue = refreshFromCatalogue.NewValue

        Select Case strShapeName
            Case "Activity"
                elmElement = Activities.Item(strUniqueIdName)
            Case "Deliverable"
                elmElement = Deliverables.Item(strUniqueIdName)
            Case "Node"
                elmElement = Nodes.Item(strUniqueIdName)
        End Select

        If elmElement IsNot Nothing Then
            Dim blnPropertyHasChanged As Boolean = True
            Try
                strOldPropertyValue = elmElement.Properties.Item(strPropertyName, False).Value
                If strOldPropertyValue = strPropertyValue Then
                    blnPropertyHasChanged = False
                End If
            Catch ex As Exception
            End Try

            If blnPropertyHasChanged Then
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Modifying " & _
                   strPropertyName & " property cell for  " & elmElement.Name & " from " & strOldPropertyValue & _
                   " to " & strPropertyValue, MessageStatus.trMedium)
                elmElement.Properties.Item(strPropertyName, True, True).Value = strPropertyValue
            End If
        End If

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Returns the first page whose name matches when both are upper-cased, or Nothing when none
    ''' does.
    ''' </summary>
    Public Function GetMapPageByName(ByVal strMapPageName As String) As MapPage

        Dim intPageCount As Integer
        Dim blnPageFound As Boolean
        Dim mppMapPage As MapPage = Nothing

        intPageCount = 1
        blnPageFound = False
        Do Until intPageCount > Me.MapPages.Count Or blnPageFound = True
            mppMapPage = Me.MapPages.Item(intPageCount)
            If mppMapPage.Name.ToUpper = strMapPageName.ToUpper Then
                blnPageFound = True
            End If
            intPageCount = intPageCount + 1
        Loop

        If blnPageFound Then
            GetMapPageByName = mppMapPage
        Else
            GetMapPageByName = Nothing
        End If

    End Function

    Public Function GetTemplateTargetPage() As MapPage
        ' Uses "Map Page-1" as the default target page name.
        Return GetTemplateTargetPage("Map Page-1")
    End Function

    ''' <summary>
    ''' Returns the page with the given name if one exists. Otherwise the first page is renamed and
    ''' reused only when the map holds one page, or two with the second a background, and that first
    ''' page has no activities, no deliverables and no named node; in every other case, including a
    ''' map with no pages, a new page is created. An empty "Page-1" beside an "MEBackground"
    ''' background page is therefore renamed to the target name.
    ''' </summary>
    Public Function GetTemplateTargetPage(ByVal strTargetMapPageName As String) As MapPage

        Dim boolExists As Boolean

        With Me
            If .MapPageExists(strTargetMapPageName) Then
                GetTemplateTargetPage = .GetMapPageByName(strTargetMapPageName)
            Else
                If ((.MapPages.Count = 0)) Then
                    boolExists = True
                ElseIf (.MapPages.Count > 2) Then
                    boolExists = True
                Else
                    If .MapPages.Count = 2 Then
                        If Not .MapPages.Item(2).IsBackground Then boolExists = True
                    End If

                    If boolExists = False Then
                        With .MapPages.Item(1)
                            If (.Activities.Count > 0 OrElse .Deliverables.Count > 0) Then
                                boolExists = True
                            End If
                        End With
                    End If

                    If boolExists = False Then
                        With .MapPages.Item(1)
                            If Not (.Node Is Nothing) Then
                                If .Node.Name <> String.Empty Then
                                    boolExists = True
                                End If
                            End If
                        End With
                    End If

                End If
                If (boolExists) Then
                    GetTemplateTargetPage = .CreatePage(strTargetMapPageName)
                Else
                    GetTemplateTargetPage = .MapPages.Item(1)
                    GetTemplateTargetPage.Name = strTargetMapPageName
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' For Visio sources, every shape on every Visio page, backgrounds included, has its hyperlinks
    ''' rewritten. For activities and deliverables, the model's HyperlinkAddress is read before the
    ''' rewrite and written back through its setter when it changed. For solution-XML sources,
    ''' element addresses, sub-addresses and each deliverable's off-page connections are rewritten
    ''' in text with ordinal comparison, case-sensitive or not. Each replacement is in its own Try,
    ''' so one failure leaves the others.
    ''' </summary>
    Protected Overrides Sub ReplaceHyperlink(ByVal strFind As String,
                                             ByVal strReplace As String,
                                             ByVal blnCaseSensitive As Boolean)
        Dim pagPageVisio As Page
        Dim shpShapeVisio As Shape
        Dim intPageIndex As Integer
        Dim intShapeIndex As Integer
        Dim strShapeType As String
        Dim strOldLinkAddress As String = Nothing

        If SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
            ' ****************** Maestro Engine *********************
            intPageIndex = 1
            Do Until intPageIndex > Document.Pages.Count
                pagPageVisio = Document.Pages.Item(intPageIndex)
                intShapeIndex = 1
                ' Shapes.Count is read again on each pass, so the loop tracks the page's current
                ' shape count.
                Do Until intShapeIndex > pagPageVisio.Shapes.Count
                    shpShapeVisio = pagPageVisio.Shapes.Item(intShapeIndex)
                    strShapeType = VisioSupport.GetShapeType(shpShapeVisio)
                    Dim strLinkAddress As String
                    Dim boolAllowProportion As Boolean
                    Dim actShape As ElementBase = Nothing

                    'remember the original link as it will need to be compared after the global replace has been completed.
                    Select Case strShapeType.ToUpper
                        Case "ACTIVITY"
                            ' The shape's UniqueID(0) must be a key of Activities (or Deliverables
                            ' below), or the lookup throws out of this method.
                            actShape = Me.Activities(shpShapeVisio.UniqueID(0))
                            boolAllowProportion = True
                        Case "DELIVERABLE"
                            actShape = Me.Deliverables(shpShapeVisio.UniqueID(0))
                            boolAllowProportion = True
                        Case Else
                            boolAllowProportion = False
                    End Select

                    If boolAllowProportion Then strOldLinkAddress = actShape.HyperlinkAddress

                    VisioSupport.UpdateShapeHyperlinks(shpShapeVisio, strFind, strReplace, blnCaseSensitive)

                    If boolAllowProportion Then
                        strLinkAddress = actShape.HyperlinkAddress
                        If strLinkAddress <> strOldLinkAddress Then actShape.HyperlinkAddress = strLinkAddress
                    End If

                    actShape = Nothing
                    shpShapeVisio = Nothing
                    intShapeIndex = intShapeIndex + 1
                Loop
                pagPageVisio = Nothing
                intPageIndex = intPageIndex + 1
            Loop
        ElseIf SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
            ' ****************** Maestro EXPORTED XML ****************
            Dim enmComparison As StringComparison

            enmComparison = If(blnCaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)

            ' Off-page connectors are included here, unlike the parameterless AllElements.
            For Each element As ElementBase In Me.AllElements(False, True)
                With element

                    Try
                        If Not String.IsNullOrEmpty(.HyperlinkAddress) Then .HyperlinkAddress = .HyperlinkAddress.ReplaceEx(strFind, strReplace, enmComparison)
                    Catch
                        ' May cause unanticipated exception.
                    End Try

                    Try
                        If Not String.IsNullOrEmpty(.HyperlinkSubAddress) Then .HyperlinkSubAddress = .HyperlinkSubAddress.ReplaceEx(strFind, strReplace, enmComparison)
                    Catch
                        ' May cause unanticipated exception.
                    End Try

                End With

                If TypeOf element Is Deliverable Then

                    With CType(element, Deliverable)

                        For Each offpageconnection As Hyperlink In .OffPageConnections

                            With offpageconnection

                                Try
                                    If Not String.IsNullOrEmpty(.Address) Then .Address = .Address.ReplaceEx(strFind, strReplace, enmComparison)
                                Catch
                                    ' May cause unanticipated exception.
                                End Try

                                Try
                                    If Not String.IsNullOrEmpty(.SubAddress) Then .SubAddress = .SubAddress.ReplaceEx(strFind, strReplace, enmComparison)
                                Catch
                                    ' May cause unanticipated exception.
                                End Try

                            End With

                        Next

                    End With

                End If

            Next

        End If

    End Sub

#Region "Load-Time Action Writers"

    ''' <summary>
    ''' The load-time action writers below only queue items on the load-time interface; they take
    ''' effect when ProcessActions next runs on load.
    ''' </summary>
    Public Sub AddClearDeliverableOffPageConnectorsLoadTimeAction(ByVal strUniqueID As String)
        mLoadTimeProcessingInterface.AddClearDeliverableOffPageConnectors(strUniqueID)
    End Sub

    Public Sub AddDeleteOffPageConnectionLoadTimeAction(ByVal intType As Deliverable.trConnectedStatus, ByVal strHyperlinkAddress As String, ByVal strHyperlinkSubAddress As String, ByVal strUniqueID As String)
        mLoadTimeProcessingInterface.AddDeleteOffPageConnection(CInt(intType), strHyperlinkAddress, strHyperlinkSubAddress, strUniqueID)
    End Sub

    Public Sub AddLockForApprovalLoadTimeAction()
        mLoadTimeProcessingInterface.AddLockForApproval()
    End Sub

    Public Sub AddUnLockForApprovalLoadTimeAction()
        mLoadTimeProcessingInterface.AddUnLockForApproval()
    End Sub

    Public Sub AddDisplayPropertiesLoadTimeAction(ByVal strMethod As String)
        mLoadTimeProcessingInterface.AddDisplayProperties(strMethod)
    End Sub

    Public Sub AddAddOffPageConnectionLoadTimeAction(ByVal intType As Deliverable.trConnectedStatus, ByVal strHyperlinkAddress As String, ByVal strHyperlinkSubAddress As String, ByVal strHyperlinkDescription As String, ByVal blnSortByLevel As Boolean, ByVal strUniqueID As String)
        mLoadTimeProcessingInterface.AddOffPageConnection(CInt(intType), strHyperlinkAddress, strHyperlinkSubAddress, strHyperlinkDescription, blnSortByLevel, strUniqueID)
    End Sub

    Public Sub AddChangeOverallApprovalStatusLoadTimeAction(ByVal strApprovalStatusProperties As String, ByVal strApprovedDesignator As String, ByVal IncrementVersion As Boolean, ByVal IncrementRevision As Boolean, ByVal strNodeUniqueID As String)
        mLoadTimeProcessingInterface.AddChangeOverallApprovalStatus(strApprovalStatusProperties, strApprovedDesignator, IncrementVersion, IncrementRevision, strNodeUniqueID)
    End Sub

    Public Sub AddUpdateCustomPropertyLoadTimeAction(ByVal strMatchingReference As String, ByVal strPropertyName As String, ByVal strNewValue As String, Optional ByVal enumVisioDataType As ProcessNavigatorConstants.enumVisioDataTypes = ProcessNavigatorConstants.enumVisioDataTypes.trString)
        ' Nothing is stored as an empty string, so the queued value is never null; items queued
        ' here always have IsFormula False.
        If strNewValue Is Nothing Then strNewValue = ""
        mLoadTimeProcessingInterface.AddUpdateCustomProperty(strMatchingReference, strPropertyName, strNewValue, CInt(enumVisioDataType), False)
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Changing " & strPropertyName & " to " & strNewValue & _
            " for shape with MatchingReference " & strMatchingReference, MessageStatus.trMedium)
    End Sub

    Public Sub AddReplaceShapeLoadTimeAction(ByVal strFind As String, ByVal strReplace As String, ByVal strStencil As String, ByVal blnPreserveProperties As Boolean, ByVal blnReplaceVariants As Boolean, ByVal blnUpdateBackground As Boolean, ByVal strBackgroundShape As String)
        mLoadTimeProcessingInterface.AddReplaceShape(strFind, strReplace, strStencil, blnPreserveProperties, blnReplaceVariants)
    End Sub

    ''' <summary>
    ''' Background replacement is queued separately from shape replacement, and ProcessActions reads
    ''' it as a single item.
    ''' </summary>
    Public Sub AddReplaceBackgroundLoadTimeAction(ByVal strStencil As String, ByVal blnUpdateBackground As Boolean, ByVal strBackgroundShape As String)
        mLoadTimeProcessingInterface.AddReplaceBackground(strStencil, blnUpdateBackground, strBackgroundShape)
    End Sub

#End Region

    ''' <summary>
    ''' Writes an indented UTF-8 catalogue holding one File element, with the path both as an
    ''' attribute and as a FullPathAndFileName child, followed by the map's raw XML. That is the
    ''' layout ProcessGenerateFileFromCatalogue and the catalogue constructor look up. An
    ''' IOException while serialising is handed to ProcessLockedFileException, and the File element
    ''' is then left out while the root element is still closed.
    ''' </summary>
    Public Sub WriteSingleFileCatalogue(ByVal strCatalogueFileName As String)
        Dim fileXMLWriter As XmlTextWriter

        FileSupport.CreatePath(FileSupport.GetPath(strCatalogueFileName))

        fileXMLWriter = New XmlTextWriter(strCatalogueFileName, Encoding.UTF8)

        Dim strOutput As String = Nothing

        fileXMLWriter.Formatting = Formatting.Indented
        fileXMLWriter.Indentation = 4

        fileXMLWriter.WriteStartDocument()
        fileXMLWriter.WriteComment("Process Navigator XML Catalogue File")
        fileXMLWriter.WriteStartElement("ProcessNavigatorXmlCatalogue")

        Dim blnException As Boolean = False

        Try
            ' The map XML is built before anything of the File element is written, so a failure
            ' here leaves only the empty root.
            strOutput = Me.SolutionXML2(ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue)
        Catch ex As System.IO.IOException
            blnException = True
            ProcessLockedFileException(Me, AssemblyConstants.enumAEFunctionality.trExportToXMLCatalogue, ex)
        End Try

        If blnException = False Then
            fileXMLWriter.WriteStartElement("File")
            fileXMLWriter.WriteAttributeString("FullPathAndFileName", mdlMain.HTMLEncodeString(Me.FullPathAndFileName))
            fileXMLWriter.WriteStartElement("FullPathAndFileName")
            fileXMLWriter.WriteRaw(mdlMain.HTMLEncodeString(Me.FullPathAndFileName))
            fileXMLWriter.WriteFullEndElement()
            fileXMLWriter.WriteRaw(strOutput)
            fileXMLWriter.WriteFullEndElement()
        End If

        fileXMLWriter.WriteFullEndElement()
        fileXMLWriter.WriteEndDocument()

        fileXMLWriter.Flush()
        fileXMLWriter.Close()

    End Sub

    ''' <summary>
    ''' Keeps activities whose drill-down behaviour is external and whose HyperlinkAddress is not
    ''' empty; the result is unkeyed and in page order.
    ''' </summary>
    Public Function GetExternalDrilldownActivities() As Collection

        Dim result As Collection = New Collection

        Dim colActivities As Collection = Me.Activities

        For Each actActivity As Activity In colActivities
            If actActivity.DrillDownBehaviour = ElementBase.enumDrillDownBehaviour.trDrillDownExternal AndAlso Not String.IsNullOrEmpty(actActivity.HyperlinkAddress) Then
                result.Add(actActivity)
            End If
        Next

        Return result

    End Function

    ''' <summary>
    ''' Runs once per map: PropertiesInitialised guards it, and the file is opened read-only for the
    ''' duration of the Using. Each page loads its properties from the shared interface, then the
    ''' map is marked fully loaded and the properties-loaded event is fired with its path. An
    ''' exception leaves the flag False, so a later call tries again.
    ''' </summary>
    Friend Overrides Sub LoadPropertiesFromVDX()

        If Not PropertiesInitialised Then

            Using visioFileInterface = Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.GetVisioFileInterface(Me.FullPathAndFileName, FileAccess.Read, False)

                For Each mppMapPage As MapPage In Me.MapPages
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage(mppMapPage.Name, MessageStatus.trMedium)
                    mppMapPage.LoadPropertiesFromVDX(visioFileInterface)
                Next

            End Using

            PropertiesInitialised = True
            LoadStatus = ProcessNavigatorConstants.enumLoadStatus.trFull
            gProcessModel.Maps.FirePropertiesLoaded(Me.FullPathAndFileName)

        End If

    End Sub

#End Region

End Class
