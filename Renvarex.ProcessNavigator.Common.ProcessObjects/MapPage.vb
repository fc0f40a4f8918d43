Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml
Imports System.Linq
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.DataAccess
Imports Renvarex.DataAccess.Diagram
Imports Renvarex.DataAccess.Entities
Imports Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Shape = Microsoft.Office.Interop.Visio.Shape
Imports VisioPage = Microsoft.Office.Interop.Visio.Page

Partial Public Class MapPage
    Inherits PageBase
    ''' <summary>
    ''' Handlers get the cancel flag by reference. Setting it to True stops the PageInputs or
    ''' PageOutputs loop before the next deliverable, and that property then returns Nothing instead
    ''' of a partial list.
    ''' </summary>
    Public Delegate Sub ProgressDoneEventHandler(ByRef bolCancelled As Boolean)
#Region "Member variables"
    ''' <summary>
    ''' Name of the document master that carries the approval overlay. LockForApproval looks the
    ''' master up by this name and has CreateApprovalLockMaster build it under the same name when
    ''' the document lacks it.
    ''' </summary>
    Private Const APPROVAL_LOCK_MASTER As String = VisioSupport.c_strApprovalLock
    ''' <summary>
    ''' Closes the CONTENT value of the last META tag in each form that GetPNMetaTagContent builds,
    ''' giving a closing quote and a bare "&gt;". The other META tags there close with a quote and "
    ''' /&gt;" instead.
    ''' </summary>
    Private Const c_mstrMetaTagEnd As String = """>"

    ''' <summary>
    ''' Tag names of the page's solution XML; MapPage(XmlNode) reads back each child by these.
    ''' </summary>
    Private Const c_strMapPageTagName As String = "MapPage"
    Private Const c_strActivitiesTagName As String = "Activities"
    Private Const c_strDeliverablesTagName As String = "Deliverables"
    Private Const c_strE2EPsTagName As String = "E2EPs"
    Private Const c_strFeedbackEmailsTagName As String = "FeedbackEmails"
    Private Const c_strFlexilanesTagName As String = "Flexilanes"
    Private Const c_strHyperlinkCirclesTagName As String = "HyperlinkCircles"
    Private Const c_strNonRenvarexShapesTagName As String = "NonRenvarexShapes"
    Private Const c_strRelationshipsTagName As String = "Relationships"
    Private Const c_strUnknownShapePlaceholdersTagName As String = "UnknownShapePlaceholders"
    Private Const c_strIDTagName As String = "ID"
    ''' <summary>
    ''' The XmlNode constructor reads neither MatchingReference nor HTMLFile back, so both exist
    ''' only for readers of the saved XML.
    ''' </summary>
    Private Const c_strMatchingReferenceName As String = "MatchingReference"
    Private Const c_strHTMLFileTagName As String = "HTMLFile"

    ''' <summary>
    ''' Set by every constructor. Used for the file path in registry checks, messages and URLs, and
    ''' passed on to each element that this page creates.
    ''' </summary>
    Private mobjParentMap As Map
    ''' <summary>
    ''' Assigned only by the constructor that takes a Visio page. It stays Nothing for pages built
    ''' with the map-only and XmlNode constructors.
    ''' </summary>
    Private mpagSource As Visio.Page
    ''' <summary>
    ''' Backing value for UniqueID. The getter returns it only while no Visio page is attached;
    ''' otherwise it returns the page sheet's GUID.
    ''' </summary>
    Private mstrUniqueID As String

    ''' <summary>
    ''' These collections are keyed by each element's UniqueID, so adding a second element with the
    ''' same ID raises ArgumentException. The Initialise...FromSolutionXML methods report that case
    ''' and drop the later element.
    ''' </summary>
    Private mcolActivities As Collection
    Private mcolDeliverables As Collection
    ''' <summary>
    ''' E2EPs are held in a generic dictionary keyed the same way, so enumeration yields key/value
    ''' pairs and a duplicate key raises ArgumentException on Add.
    ''' </summary>
    Private mdicE2EPs As Dictionary(Of String, E2EP)
    Private mcolFlexilanes As Collection
    Private mcolHyperlinkCircles As Collection
    Private mcolFeedbackEmails As Collection
    Private mcolRelationships As Relationships
    Private mcolUnknownShapePlaceholders As Collection
    ''' <summary>
    ''' Filled by Add with shapes that are not Renvarex elements, and by the XML constructor from
    ''' the NonRenvarexShapes element. An existing entry with the same key is replaced rather than
    ''' rejected.
    ''' </summary>
    Private mcolNonRenvarexShapes As Collection
    ''' <summary>
    ''' ClearComponentErrors assigns a new empty collection instead of emptying this one, so a
    ''' caller still holding the old reference keeps the old contents.
    ''' </summary>
    Private mcolComponentErrors As Collection

    ''' <summary>
    ''' The page holds at most one node, swimlane, links page and approval lock. Add keeps the first
    ''' node it sees, while a later links page, swimlane or lock replaces the earlier one.
    ''' </summary>
    Private mobjNode As Node
    Private mobjSwimlane As Swimlane
    Private mobjLinksPage As LinksPage
    Private mobjApprovalLock As ApprovalLock

    ''' <summary>
    ''' The number of Renvarex elements added to the page.
    ''' </summary>
    Private mlngElementCount As Integer
    ''' <summary>
    ''' Shape IDs by unique ID, to find shapes that share one unique ID (pasted copies).
    ''' </summary>
    Private mencDuplicateUniqueIDCheck As Encyclopaedia
    ''' <summary>
    ''' When set, SolutionXML2 returns an empty string for this page. The setter also pushes the
    ''' value down to the pages below this page's activities.
    ''' </summary>
    Private mbolExcludeTreeFromSolutionXML As Boolean
    ''' <summary>
    ''' Created on the first read of NextDropPosition with a fixed seed.
    ''' </summary>
    Private m_Random As Random
#End Region

    ''' <summary>
    ''' Raised once per deliverable by PageInputs and PageOutputs. It is not raised at all when the
    ''' page has no deliverables.
    ''' </summary>
    Public Event ProgressDone As ProgressDoneEventHandler

    ''' <summary>
    ''' Builds a page that is not yet tied to a Visio page. Without a page, UniqueID returns the
    ''' generated ID that is stored here.
    ''' </summary>
    Friend Sub New(ByRef mapArg As Map)
        MyBase.New(mapArg)

        ' Must come before anything else here, because the name and ID setters and every later
        ' member read the collections it creates.
        Class_Initialize_Renamed()

        mobjParentMap = mapArg
        ' The number is one more than the map's current page count, so a map that already holds
        ' two pages gives "MapPage-3". This name is not checked against existing page names.
        Name = "MapPage-" & CStr(ParentMap.MapPages.Count + 1)
        UniqueID = VisioSupport.GenerateNewUniqueID()
    End Sub

    ''' <summary>
    ''' While either registry value below names this map's file, the getter reports 1 whatever the
    ''' base class holds. Otherwise it passes the base value through unchanged.
    ''' </summary>
    Public Overrides Property DisabledWindowsCount() As Integer
        Get
            Dim strGenerateNextLevelValue As String = CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", _
            "Generate Next Level Target", ""), String)
            Dim strReplaceShapesValue As String = CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", _
             "Replace Shapes", ""), String)

            ' FilesMatch compares each registry value with this map's full path. The registry
            ' reads default to an empty string when the value is missing.
            If (FileSupport.FilesMatch(strGenerateNextLevelValue, ParentMap.FullPathAndFileName) OrElse FileSupport.FilesMatch(strReplaceShapesValue, ParentMap.FullPathAndFileName)) Then
                Return 1
            End If

            Dim currentDisabledWindowsCount = MyBase.DisabledWindowsCount
            Return currentDisabledWindowsCount
        End Get
        Set(value As Integer)
            ' The setter writes only the base count, so while the registry override applies, reads
            ' keep returning 1. For example, the increment in LockForApproval then stores 2 in the
            ' base value.
            MyBase.DisabledWindowsCount = value
        End Set
    End Property

    Public Overrides ReadOnly Property HTMLURL() As String
        Get
            ' The URL comes from the multi-map root, the intranet setting, this map's file and the
            ' page name. It is computed on each read and not cached.
            Dim strHTMLURL As String = mdlMain.GetHTMLFileNameFromVSD(ProcessNavigatorSupport.MultiMapRoot(True),
            ProcessNavigatorSupport.Intranet(True), ParentMap.FullPathAndFileName, Name)
            Return strHTMLURL
        End Get
    End Property
    ''' <summary>
    ''' Removes every shape whose ShapeType is "OffPageConnector" by routing it through DeleteShape,
    ''' which finds the deliverable that owns the connector. Shapes typed "OffPageConnector2" are
    ''' not matched here.
    ''' </summary>
    Friend Sub ClearHangingOPCs()
        Dim shpShape As Shape
        Dim lngShapeCount As Integer

        ' The loop counts down so that, if a removal deletes a shape from the page, the shapes
        ' still to be visited keep their indexes.
        For lngShapeCount = Source.Shapes.Count To 1 Step -1
            shpShape = Source.Shapes(lngShapeCount)
            If VisioSupport.GetShapeType(shpShape) = "OffPageConnector" Then
                DeleteShape(shpShape)
            End If
        Next lngShapeCount
    End Sub
    Public ReadOnly Property ParentMap() As Map
        Get
            Return mobjParentMap
        End Get
    End Property
    ''' <summary>
    ''' Builds a new, unkeyed collection of deliverables whose connection status is input, raising
    ''' ProgressDone after each deliverable checked. For example, with five deliverables and a
    ''' handler that cancels on the third event, the loop stops and Nothing is returned.
    ''' </summary>
    Public ReadOnly Property PageInputs() As Collection
        Get
            Dim objCollection As New Collection
            Dim objDeliv As Deliverable
            Dim lngCount As Short
            Dim bolCancelled As Boolean

            lngCount = 1
            ' The cancel flag is tested before each deliverable, so a cancel set by the event for
            ' the last deliverable still makes the property return Nothing.
            Do Until lngCount > Deliverables.Count Or bolCancelled
                objDeliv = Deliverables(lngCount)
                If objDeliv.ConnectedStatus = Deliverable.trConnectedStatus.trInput Then
                    objCollection.Add(objDeliv)
                End If
                RaiseEvent ProgressDone(bolCancelled)
                lngCount += 1S
            Loop
            If Not bolCancelled Then
                Return objCollection
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Mirrors PageInputs for output deliverables. Unconnected deliverables appear in neither list,
    ''' and UnconnectedDeliverables returns those without raising events.
    ''' </summary>
    Public ReadOnly Property PageOutputs() As Collection
        Get
            Dim objCollection As New Collection
            Dim objDeliv As Deliverable
            Dim lngCount As Short
            Dim bolCancelled As Boolean

            lngCount = 1
            Do Until lngCount > Deliverables.Count Or bolCancelled
                objDeliv = Deliverables(lngCount)
                If objDeliv.ConnectedStatus = Deliverable.trConnectedStatus.trOutput Then
                    objCollection.Add(objDeliv)
                End If

                RaiseEvent ProgressDone(bolCancelled)
                lngCount += 1S
            Loop
            If Not bolCancelled Then
                Return objCollection
            Else
                Return Nothing
            End If
        End Get
    End Property
    Private ReadOnly Property ElementCount() As Integer
        Get
            Return mlngElementCount
        End Get
    End Property
    ''' <summary>
    ''' True by default, and False when a node reports a level above 1 or when the page has no
    ''' activities and no deliverables. For example, a page with no node and three activities is top
    ''' level, while a page with a level-2 node is not, and an empty page is not top level even
    ''' without a node.
    ''' </summary>
    Public ReadOnly Property IsTopLevel() As Boolean
        Get
            Dim bolTopLevel As Boolean = True
            If Node IsNot Nothing Then
                If Node.Level > 1 Then
                    bolTopLevel = False
                End If
            End If
            If mcolActivities.Count + mcolDeliverables.Count = 0 Then bolTopLevel = False
            Return bolTopLevel
        End Get
    End Property
    Public ReadOnly Property Node() As Node
        Get
            Return mobjNode
        End Get
    End Property

    Public ReadOnly Property Deliverables() As Collection
        Get
            Return mcolDeliverables
        End Get
    End Property

    ''' <summary>
    ''' Leaves out relationships and off-page connectors. OutputTo uses this form to decide whether
    ''' auto-layout is needed.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property AllElements() As IEnumerable(Of ElementBase)
        Get
            Return Me.AllElements(False, False)
        End Get
    End Property

    ''' <summary>
    ''' Includes relationships and each deliverable's off-page connectors.
    ''' </summary>
    Public Overrides ReadOnly Property AllElementsComplete() As IEnumerable(Of ElementBase)
        Get
            Return Me.AllElements(True, True)
        End Get
    End Property

    ''' <summary>
    ''' Returns an enumerable list of all elements within this map page.
    ''' </summary>
    ''' <param name="bolIncludeRelationships">Whether to include Relationship objects.</param>
    ''' <param name="includeOPCs">Whether to include the off-page connectors of the deliverables.</param>
    Public Overloads ReadOnly Iterator Property AllElements(bolIncludeRelationships As Boolean, includeOPCs As Boolean) As IEnumerable(Of ElementBase)
        Get
            ' The result is built lazily by Yield, so each collection is read only when
            ' enumeration reaches it, and changing mdicE2EPs during enumeration throws
            ' InvalidOperationException. The order is activities, deliverables each followed by
            ' their connectors, feedback emails, flexilanes, hyperlink circles, non-Renvarex
            ' shapes, placeholders, E2EPs, relationships, and the node last. The swimlane, links
            ' page and approval lock are never yielded.
            For Each objElement As ElementBase In mcolActivities
                Yield objElement
            Next

            For Each objElement As ElementBase In mcolDeliverables
                Yield objElement
                ' DirectCast assumes every entry in the deliverables collection is a Deliverable.
                ' Each deliverable's input connector is yielded before its output connector.
                If includeOPCs Then
                    Dim objDeliverable As Deliverable = DirectCast(objElement, Deliverable)
                    If objDeliverable.InputOffPageConnector IsNot Nothing Then
                        Yield objDeliverable.InputOffPageConnector
                    End If
                    If objDeliverable.OutputOffPageConnector IsNot Nothing Then
                        Yield objDeliverable.OutputOffPageConnector
                    End If
                End If
            Next

            For Each objElement As ElementBase In mcolFeedbackEmails
                Yield objElement
            Next

            For Each objElement As ElementBase In mcolFlexilanes
                Yield objElement
            Next

            For Each objElement As ElementBase In mcolHyperlinkCircles
                Yield objElement
            Next

            For Each objElement As ElementBase In mcolNonRenvarexShapes
                Yield objElement
            Next

            For Each objElement As ElementBase In mcolUnknownShapePlaceholders
                Yield objElement
            Next

            ' The values come in the dictionary's enumeration order, not in drawing order.
            For Each kvpE2EP As KeyValuePair(Of String, E2EP) In mdicE2EPs
                Yield kvpE2EP.Value
            Next

            If bolIncludeRelationships Then
                For Each objElement As ElementBase In mcolRelationships
                    Yield objElement
                Next
            End If

            ' The node comes last, so code that stops at the first element of a given type meets
            ' the page elements before the node.
            If Node IsNot Nothing Then
                Yield Node
            End If
        End Get
    End Property
    Public ReadOnly Property UnknownShapePlaceholders() As Collection
        Get
            Return mcolUnknownShapePlaceholders
        End Get
    End Property
    Public ReadOnly Property NonRenvarexShapes() As Collection
        Get
            Return mcolNonRenvarexShapes
        End Get
    End Property
    ''' <summary>
    ''' Builds a new, unkeyed collection on every read and raises no progress events, unlike
    ''' PageInputs and PageOutputs.
    ''' </summary>
    Friend ReadOnly Property UnconnectedDeliverables() As Collection
        Get
            Dim objDeliverable As Deliverable
            Dim objUnconnectedDeliv As New Collection

            For Each objDeliverable In Deliverables
                If objDeliverable.ConnectedStatus = Deliverable.trConnectedStatus.trUnConnected Then
                    objUnconnectedDeliv.Add(objDeliverable)
                End If
            Next

            Return objUnconnectedDeliv
        End Get
    End Property

    Public ReadOnly Property Activities() As Collection
        Get
            Return mcolActivities
        End Get
    End Property
    Public ReadOnly Property E2EPs() As Dictionary(Of String, E2EP)
        Get
            Return mdicE2EPs
        End Get
    End Property
    ''' <summary>
    ''' Returns the activities as an ordered collection based on the pagerank of each activity.
    ''' </summary>
    Public ReadOnly Property ActivitiesOrderedByPageRank() As Collection
        Get
            Dim objActivity As Activity
            Dim objPageRankOrderedActivities As Collection
            Dim lngPageRank, lngMaxPageRank As Integer
            Dim lngCount As Integer

            objPageRankOrderedActivities = New Collection

            ' Shown before any work so the message appears even when the page has no activities.
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Sequencing activities for " & ParentMap.FullPathAndFileName & ":" & Me.Name, ProcessNavigatorConstants.MessageStatus.trMedium)
            'First remove any pageranks that are already in place
            For Each objActivity In mcolActivities
                ' Every activity's rank is set to -1 first, so the reads below get whatever each
                ' Activity reports after a reset rather than a rank left from an earlier run.
                objActivity.PageRank = -1
            Next objActivity

            'Find the maximum pagerank on the page
            For Each objActivity In mcolActivities
                ' lngMaxPageRank starts at 0, so when no activity reports a rank above 0 the loop
                ' below does not run and an empty collection is returned.
                lngPageRank = objActivity.PageRank
                If lngPageRank > lngMaxPageRank Then
                    lngMaxPageRank = lngPageRank
                End If
            Next objActivity

            'Beginning with minrank 1, step along, adding activities with increasing pagerank to the list
            For lngCount = 1 To lngMaxPageRank
                For Each objActivity In mcolActivities
                    lngPageRank = objActivity.PageRank
                    If lngPageRank = lngCount Then
                        ' The result is keyed by UniqueID, so callers can look activities up in it
                        ' as they do in Activities.
                        objPageRankOrderedActivities.Add(objActivity, objActivity.UniqueID)
                    End If
                Next objActivity
            Next lngCount

            Return objPageRankOrderedActivities

        End Get
    End Property


    Public ReadOnly Property LinksPage() As LinksPage
        Get
            Return mobjLinksPage
        End Get
    End Property
    Public ReadOnly Property ApprovalLock() As ApprovalLock
        Get
            Return mobjApprovalLock
        End Get
    End Property
    Public ReadOnly Property Swimlane() As Swimlane
        Get
            Return mobjSwimlane
        End Get
    End Property

    Public ReadOnly Property Flexilanes() As Collection
        Get
            Return mcolFlexilanes
        End Get
    End Property

    Public ReadOnly Property FeedbackEmails() As Collection
        Get
            Return mcolFeedbackEmails
        End Get
    End Property

    Public ReadOnly Property HyperlinkCircles() As Collection
        Get
            Return mcolHyperlinkCircles
        End Get
    End Property
    ' solution xml flags
    Public Property ExcludeTreeFromSolutionXML() As Boolean
        Get
            Return mbolExcludeTreeFromSolutionXML
        End Get
        Set(ByVal vData As Boolean)
            Dim objActivity As Activity
            Dim theNode As Node

            mbolExcludeTreeFromSolutionXML = vData
            ' also apply the setting to the maps below each activity
            For Each objActivity In Activities
                theNode = objActivity.Node
                If theNode IsNot Nothing Then
                    theNode.MapPage.ExcludeTreeFromSolutionXML = vData
                End If
            Next objActivity
        End Set
    End Property

    ''' <summary>
    ''' Serialises the page as a MapPage element whose name attribute is the HTML-encoded
    ''' MatchingReference. The children are written in a fixed order, the element collections are
    ''' delegated to each element's own XML, and progress messages report the collection sizes.
    ''' </summary>
    Friend ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim objActivity As Activity
            Dim objDeliverable As Deliverable
            Dim objE2EP As KeyValuePair(Of String, E2EP)
            Dim objFlexilane As Flexilane
            Dim objHyperlinkCircle As HyperlinkCircle
            Dim objFeedbackEmail As FeedbackEmail
            Dim objNonRenvarexShape As NonRenvarexShape
            Dim objRelationship As Relationship
            Dim objUnknownShapePlaceholder As UnknownShapePlaceholder
            Dim strSolutionXML As New StringBuilder
            Dim strHTMLFilename As String
            Dim intCurrentCharacter As Integer

            ' When the tree is excluded, nothing is appended and the property returns an empty
            ' string.
            If Not mbolExcludeTreeFromSolutionXML Then
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Saving page " & Name & " to SolutionXML", ProcessNavigatorConstants.MessageStatus.trMedium)

                'Output start of map page tag and name attribute
                strSolutionXML.Append(mdlMain.GetXMLElementOpenWithAttributes(c_strMapPageTagName, _
                                                                        c_strNameTagName, mdlMain.HTMLEncodeString(MatchingReference)))

                gProcessModel.EventProgress.RaiseDisplayProgressMessage(" Activities - " & Me.mcolActivities.Count.ToString, ProcessNavigatorConstants.MessageStatus.trMedium)
                ' An empty collection is written as a self-closing element. The loader tests
                ' HasChildNodes before looping, so both forms read back as empty.
                If mcolActivities.Count = 0 Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty(c_strActivitiesTagName))
                Else
                    strSolutionXML.Append(mdlMain.GetXMLElementOpen(c_strActivitiesTagName))
                    For Each objActivity In mcolActivities
                        strSolutionXML.Append(objActivity.SolutionXML2(intSolutionXMLSaveType))
                    Next objActivity
                    strSolutionXML.Append(mdlMain.GetXMLElementClose(c_strActivitiesTagName))
                End If

                gProcessModel.EventProgress.RaiseDisplayProgressMessage(" Deliverables - " & Me.mcolDeliverables.Count.ToString, ProcessNavigatorConstants.MessageStatus.trMedium)
                If mcolDeliverables.Count = 0 Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty(c_strDeliverablesTagName))
                Else
                    strSolutionXML.Append(mdlMain.GetXMLElementOpen(c_strDeliverablesTagName))
                    For Each objDeliverable In mcolDeliverables
                        ' Each element is asked for its XML through its default indexed member
                        ' with the save type, as the relationships, E2EPs and other element groups
                        ' below are.
                        strSolutionXML.Append(objDeliverable(intSolutionXMLSaveType))
                    Next objDeliverable
                    strSolutionXML.Append(mdlMain.GetXMLElementClose(c_strDeliverablesTagName))
                End If

                gProcessModel.EventProgress.RaiseDisplayProgressMessage(" Other Objects...", ProcessNavigatorConstants.MessageStatus.trMedium)

                ' E2EPs are written in dictionary order through each pair's value.
                If mdicE2EPs.Count = 0 Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty(c_strE2EPsTagName))
                Else
                    strSolutionXML.Append(mdlMain.GetXMLElementOpen(c_strE2EPsTagName))
                    For Each objE2EP In mdicE2EPs
                        strSolutionXML.Append(objE2EP.Value(intSolutionXMLSaveType))
                    Next objE2EP
                    strSolutionXML.Append(mdlMain.GetXMLElementClose(c_strE2EPsTagName))
                End If

                If mcolFeedbackEmails.Count = 0 Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty(c_strFeedbackEmailsTagName))
                Else
                    strSolutionXML.Append(mdlMain.GetXMLElementOpen(c_strFeedbackEmailsTagName))
                    For Each objFeedbackEmail In mcolFeedbackEmails
                        strSolutionXML.Append(objFeedbackEmail(intSolutionXMLSaveType))
                    Next objFeedbackEmail
                    strSolutionXML.Append(mdlMain.GetXMLElementClose(c_strFeedbackEmailsTagName))
                End If


                If mcolFlexilanes.Count = 0 Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty(c_strFlexilanesTagName))
                Else
                    strSolutionXML.Append(mdlMain.GetXMLElementOpen(c_strFlexilanesTagName))
                    For Each objFlexilane In mcolFlexilanes
                        strSolutionXML.Append(objFlexilane(intSolutionXMLSaveType))
                    Next objFlexilane
                    strSolutionXML.Append(mdlMain.GetXMLElementClose(c_strFlexilanesTagName))
                End If

                ' Height, ID and MatchingReference are written between the element collections.
                ' The loader finds each child with SelectSingleNode, so their position in the
                ' output does not matter when reading back.
                strSolutionXML.Append(mdlMain.GetXMLElement(c_strHeightTagName, CStr(Height)))
                strSolutionXML.Append(mdlMain.GetXMLElement(c_strIDTagName, ID))
                strSolutionXML.Append(mdlMain.GetXMLElement(c_strMatchingReferenceName, MatchingReference))

                ' Relies on the enum's numeric order: every save type from trSingleFileCatalogue
                ' upward also writes the HTML URL and file name.
                If intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                    strSolutionXML.Append(mdlMain.GetXMLElement(c_strHTMLURLTagName, HTMLURL))

                    'OK, need to trim the full file name down to something like the generated html file name
                    strHTMLFilename = HTMLURL
                    intCurrentCharacter = 0
                    ' The last backslash is searched first, and the slash only when there is no
                    ' backslash. For "C:\out\Page1.html" the backslash is at index 6, which leaves
                    ' "Page1.html".
                    intCurrentCharacter = strHTMLFilename.LastIndexOf("\")
                    If intCurrentCharacter = -1 Then intCurrentCharacter = strHTMLFilename.LastIndexOf("/")
                    ' A separator at index 0, or none at all, writes no HTMLFile element.
                    If intCurrentCharacter > 0 Then
                        strHTMLFilename = strHTMLFilename.Substring(intCurrentCharacter + 1)
                        ' The search is done on an upper-case copy, so any case of "html" matches.
                        ' In "Page1.html" it is found at index 6, and the substring keeps the
                        ' first 5 characters, "Page1", which drops the dot before it as well.
                        intCurrentCharacter = strHTMLFilename.ToUpper.IndexOf("HTML")
                        If intCurrentCharacter > 0 Then
                            strHTMLFilename = strHTMLFilename.Substring(0, intCurrentCharacter - 1)
                        End If
                        strSolutionXML.Append(mdlMain.GetXMLElement(c_strHTMLFileTagName, strHTMLFilename))
                    End If
                End If

                If mcolHyperlinkCircles.Count = 0 Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty(c_strHyperlinkCirclesTagName))
                Else
                    strSolutionXML.Append(mdlMain.GetXMLElementOpen(c_strHyperlinkCirclesTagName))
                    For Each objHyperlinkCircle In mcolHyperlinkCircles
                        strSolutionXML.Append(objHyperlinkCircle(intSolutionXMLSaveType))
                    Next objHyperlinkCircle
                    strSolutionXML.Append(mdlMain.GetXMLElementClose(c_strHyperlinkCirclesTagName))
                End If
                strSolutionXML.Append(mdlMain.GetXMLElement(c_strIsBackgroundTagName, IsBackground))
                ' A missing links page is written as an empty element. The loader builds a
                ' LinksPage only when that element has children, so the round trip keeps it
                ' Nothing.
                If mobjLinksPage Is Nothing Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty("LinksPage"))
                Else
                    strSolutionXML.Append(mobjLinksPage(intSolutionXMLSaveType))
                End If
                ' The Name element holds the raw page name, while the opening tag's name attribute
                ' holds the encoded MatchingReference. The XML constructor decodes this element
                ' back into Name.
                strSolutionXML.Append(mdlMain.GetXMLElement(c_strNameTagName, Name))
                If mobjNode Is Nothing Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty("Node"))
                Else
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage(" Page Node", ProcessNavigatorConstants.MessageStatus.trMedium)
                    strSolutionXML.Append(mobjNode.SolutionXML2(intSolutionXMLSaveType))
                End If

                gProcessModel.EventProgress.RaiseDisplayProgressMessage(" Non-Renvarex Shapes - " & mcolNonRenvarexShapes.Count.ToString, ProcessNavigatorConstants.MessageStatus.trMedium)
                If mcolNonRenvarexShapes.Count = 0 Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty(c_strNonRenvarexShapesTagName))
                Else
                    strSolutionXML.Append(mdlMain.GetXMLElementOpen(c_strNonRenvarexShapesTagName))
                    For Each objNonRenvarexShape In mcolNonRenvarexShapes
                        strSolutionXML.Append(objNonRenvarexShape(intSolutionXMLSaveType))
                    Next objNonRenvarexShape
                    strSolutionXML.Append(mdlMain.GetXMLElementClose(c_strNonRenvarexShapesTagName))
                End If

                gProcessModel.EventProgress.RaiseDisplayProgressMessage(" Relationships - " & mcolRelationships.Count.ToString, ProcessNavigatorConstants.MessageStatus.trMedium)
                If mcolRelationships.Count = 0 Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty(c_strRelationshipsTagName))
                Else
                    strSolutionXML.Append(mdlMain.GetXMLElementOpen(c_strRelationshipsTagName))
                    For Each objRelationship In mcolRelationships
                        strSolutionXML.Append(objRelationship(intSolutionXMLSaveType))
                    Next objRelationship
                    strSolutionXML.Append(mdlMain.GetXMLElementClose(c_strRelationshipsTagName))
                End If

                If mobjSwimlane Is Nothing Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty("Swimlane"))
                Else
                    strSolutionXML.Append(mobjSwimlane(intSolutionXMLSaveType))
                End If
                ' Written from the UniqueID getter, so a page-backed page saves its page sheet
                ' GUID and a detached page saves its stored value.
                strSolutionXML.Append(mdlMain.GetXMLElement(c_strUniqueIDTagName, UniqueID))

                If mcolUnknownShapePlaceholders.Count = 0 Then
                    strSolutionXML.Append(mdlMain.GetXMLElementEmpty(c_strUnknownShapePlaceholdersTagName))
                Else
                    strSolutionXML.Append(mdlMain.GetXMLElementOpen(c_strUnknownShapePlaceholdersTagName))
                    For Each objUnknownShapePlaceholder In UnknownShapePlaceholders
                        strSolutionXML.Append(objUnknownShapePlaceholder(intSolutionXMLSaveType))
                    Next objUnknownShapePlaceholder
                    strSolutionXML.Append(mdlMain.GetXMLElementClose(c_strUnknownShapePlaceholdersTagName))
                End If

                strSolutionXML.Append(mdlMain.GetXMLElement(c_strWidthTagName, CStr(Width)))
                strSolutionXML.Append(mdlMain.GetXMLElementClose(c_strMapPageTagName))
            End If

            ' The string is built in one StringBuilder and returned whole, so no partial XML is
            ' produced for an excluded page.
            Return strSolutionXML.ToString


        End Get
    End Property

    Public ReadOnly Property ComponentErrors() As Collection
        Get
            Return mcolComponentErrors
        End Get
    End Property
    ''' <summary>
    ''' Uses the stencil master named "Activity". The ByRef coordinates pass through, so callers
    ''' also receive any centre position computed.
    ''' </summary>
    Public Function CreateActivity(ByVal strName As String, Optional ByRef dblX As Double = -999999, Optional ByRef dblY As Double = -999999) As Activity
        Return CreateActivity(strName, "Activity", dblX, dblY)
    End Function

    ''' <summary>
    ''' Drops the activity master, adds it through Add and returns the wrapped Activity renamed to
    ''' strName. Master and Visio errors are mapped to exceptions, and an activity that is already
    ''' known is returned instead of a new one.
    ''' </summary>
    Public Function CreateActivity(ByVal strName As String, ByRef strActivityStyle As String, Optional ByRef dblX As Double = -999999, Optional ByRef dblY As Double = -999999) As Activity
        Dim objNewActivity As Activity = Nothing
        Dim shpNewShape As Visio.Shape
        Dim bolErr As Boolean


        'Drop a new activity on the passed page in the passed location
        If dblX = -999999 Then
            dblX = Source.PageSheet.Cells("PageWidth").Result("") / 2
        End If
        If dblY = -999999 Then
            dblY = Source.PageSheet.Cells("PageHeight").Result("") / 2
        End If

        ' DropShape returns Nothing when the master is not on the stencil. Add then fails on the
        ' shape reference with NullReferenceException, which is turned into
        ' ActivityMasterNotFoundException.
        shpNewShape = VisioSupport.DropShape(Source, ProcessNavigatorSupport.StencilFileName, strActivityStyle, CSng(dblX), CSng(dblY))
        Try
            ' Add raises ArgumentException when a keyed collection already holds this unique ID.
            ' The handler then returns the existing activity under that ID instead of failing.
            Add(shpNewShape)
        Catch objException As ArgumentException
            'The activity was not added because it already exists in the map
            bolErr = True
            'Map to the existing activity - the return value is then used to create a visible copy on the map
            objNewActivity = Activities.Item(shpNewShape.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID)))
        Catch NullRefExcept As NullReferenceException
            'major problem
            bolErr = True
            Throw New ActivityMasterNotFoundException
        Catch objException As Exception
            bolErr = True
            Throw objException
        End Try
        'trap subsequent visio errors
        If Not bolErr Then If shpNewShape IsNot Nothing Then objNewActivity = Activities.Item(shpNewShape.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID)))
        If objNewActivity IsNot Nothing Then
            ' The name is applied after Add, so it overrides whatever name the element took from
            ' the dropped master.
            objNewActivity.Name = strName

            Return objNewActivity
        Else
            Return Nothing
        End If
    End Function

    Public Function CreateNode(ByVal strName As String) As Node
        Return CreateNode(strName, "Node")
    End Function

    ''' <summary>
    ''' Drops a node only when the page has none; otherwise the existing node is renamed and
    ''' returned. This matches Add, which keeps only the first node.
    ''' </summary>
    Public Function CreateNode(ByVal strName As String, ByVal strNodeStyle As String) As Node
        Dim objNewNode As Node = Nothing
        Dim shpNewShape As Visio.Shape
        Dim bolErr As Boolean

        If Me.Node Is Nothing Then
            Dim sngX As Single = CSng(Source.PageSheet.Cells("PageWidth").Result("") / 2)
            Dim sngY As Single = CSng(Source.PageSheet.Cells("PageHeight").Result("") / 2)
            ' The node is always dropped at the page centre; unlike activities, no position can be
            ' passed in.
            shpNewShape = VisioSupport.DropShape(Source, ProcessNavigatorSupport.StencilFileName, strNodeStyle, sngX, sngY)
            Try
                Add(shpNewShape)
            Catch objException As ArgumentException
                'The node was not added because it already exists in the map
                bolErr = True
                objNewNode = Node
            Catch NullRefExcept As NullReferenceException
                bolErr = True
                Throw New NodeMasterNotFoundException
            Catch objException As Exception
                bolErr = True
                Throw objException
            End Try

            'trap subsequent visio errors
            If Not bolErr Then If shpNewShape IsNot Nothing Then objNewNode = Node
        Else
            objNewNode = Node
        End If

        If objNewNode IsNot Nothing Then
            objNewNode.Name = strName

            Return objNewNode
        Else
            Return Nothing
        End If
    End Function

    Public Function CreateLinksPage(ByVal strName As String) As LinksPage
        Return CreateLinksPage(strName, "LinksPageBorder")
    End Function

    ''' <summary>
    ''' Follows the same pattern as CreateNode: a links page is dropped at the centre only when none
    ''' exists, and the existing one is renamed otherwise.
    ''' </summary>
    Public Function CreateLinksPage(ByVal strName As String, ByVal strLinksPageStyle As String) As LinksPage
        Dim objNewLinksPage As LinksPage = Nothing
        Dim shpNewShape As Visio.Shape
        Dim bolErr As Boolean

        If LinksPage Is Nothing Then
            Dim sngX As Single = CSng(Source.PageSheet.Cells("PageWidth").Result("") / 2)
            Dim sngY As Single = CSng(Source.PageSheet.Cells("PageHeight").Result("") / 2)
            shpNewShape = VisioSupport.DropShape(Source, ProcessNavigatorSupport.StencilFileName, strLinksPageStyle, sngX, sngY)
            Try
                Add(shpNewShape)
            Catch ArgException As ArgumentException
                'The LinksPage was not added because it already exists in the map
                bolErr = True
                objNewLinksPage = LinksPage
            Catch NullRefExcept As NullReferenceException
                bolErr = True
                ' A missing master shows up as NullReferenceException from Add, as in
                ' CreateActivity, and is reported as its own exception type.
                Throw New LinksPageMasterNotFoundException
            Catch objException As Exception
                bolErr = True
                Throw objException
            End Try


            'trap subsequent visio errors
            If Not bolErr Then If shpNewShape IsNot Nothing Then objNewLinksPage = LinksPage
        Else
            objNewLinksPage = LinksPage
        End If

        If objNewLinksPage IsNot Nothing Then
            objNewLinksPage.Name = strName

            Return objNewLinksPage
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Creates an unknown shape placeholder and adds it to the map page.
    ''' </summary>
    ''' <param name="strName">Name to be applied to the unknown shape placeholder.</param>
    ''' <param name="dblX">X co-ordinate of the new placeholder.</param>
    ''' <param name="dblY">Y co-ordinate of the new placeholder.</param>
    ''' <returns>The newly created placeholder, or Nothing on error.</returns>
    Public Function CreateUnknownShapePlaceholder(ByVal strName As String, Optional ByRef dblX As Double = -999999, Optional ByRef dblY As Double = -999999) As UnknownShapePlaceholder

        'Drop a new placeholder on the passed page in the passed location
        If dblX = -999999 Then
            dblX = Source.PageSheet.Cells("PageWidth").Result("") / 2
        End If
        If dblY = -999999 Then
            dblY = Source.PageSheet.Cells("PageHeight").Result("") / 2
        End If

        ' create the component shapes
        Dim lngCount As Integer
        ' A 2 by 2 rectangle is drawn around the target point and then resized below. Its pin
        ' stays at the target point, so the final 25 mm by 20 mm shape remains centred there.
        Dim shpMain As Visio.Shape = Source.DrawRectangle(dblX - 1, dblY - 1, dblX + 1, dblY + 1)
        Dim shpText As Visio.Shape
        Dim shpGroup As Visio.Shape
        Dim objCell As Visio.Cell
        Dim objFont As Visio.Font
        Dim objRow As Visio.Row

        ' set the shape characteristics as per the UnknownShapePlaceholder master
        ' main shape
        objCell = shpMain.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormHeight)
        VisioSupport.SetFormula(objCell, "=20 mm", True)
        objCell = Nothing
        objCell = shpMain.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormWidth)
        VisioSupport.SetFormula(objCell, "=25 mm", True)
        ' The "!" is the visible marker of a missing shape. Text editing on this inner shape is
        ' locked below, so users type only into the text shape.
        shpMain.Text = "!"
        objCell = Nothing

        objCell = shpMain.CellsSRC(Visio.VisSectionIndices.visSectionCharacter, 0, Visio.VisCellIndices.visCharacterSize)
        VisioSupport.SetFormula(objCell, "=36 pt", True)
        objFont = Nothing
        ' The font cell is set only when the lookup returns an object, and the 36 pt size applies
        ' either way.
        objFont = Source.Document.Fonts("Times New Roman")
        If objFont IsNot Nothing Then
            objCell = Nothing
            objCell = shpMain.CellsSRC(Visio.VisSectionIndices.visSectionCharacter, 0, Visio.VisCellIndices.visCharacterFont)
            VisioSupport.SetFormula(objCell, "=" & objFont.ID, True)
        End If

        objCell = Nothing
        objCell = shpMain.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowFill, Visio.VisCellIndices.visFillForegnd)
        ' Yellow fill sets the placeholder apart from stencil shapes.
        VisioSupport.SetFormula(objCell, "=RGB(255,255,0)", True)

        objCell = Nothing
        objCell = shpMain.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowLock, Visio.VisCellIndices.visLockTextEdit)
        VisioSupport.SetFormula(objCell, "=1", True)

        'Group the shape
        shpGroup = shpMain.Group
        ' This is the group's ID, not the rectangle's. The formulas below name it as Sheet.<ID>,
        ' so with ID 5 the text height becomes "=GUARD(Sheet.5!Height*0.5)" and follows the group
        ' when it is resized.
        Dim lngMainShapeID As Integer = shpGroup.ID

        ' Naming the shapes after grouping lets later code find the inner shapes by name.
        shpMain.Name = "MainShape"

        'text (so that it scales with the group rather than the half-sheet)
        shpText = shpGroup.DrawRectangle(0, 0, 1, 1)
        ' The text shape is half as tall as the group and just as wide, with its pin on its own
        ' local pin.
        shpText.Name = "TextShape"
        objCell = Nothing
        objCell = shpText.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormPinX)
        VisioSupport.SetFormula(objCell, "=GUARD(LocPinX)", True)
        objCell = Nothing
        objCell = shpText.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormPinY)
        VisioSupport.SetFormula(objCell, "=GUARD(LocPinY)", True)
        objCell = Nothing
        objCell = shpText.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormHeight)
        VisioSupport.SetFormula(objCell, "=GUARD(Sheet." & lngMainShapeID & "!Height*0.5)", True)
        objCell = Nothing
        objCell = shpText.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormWidth)
        VisioSupport.SetFormula(objCell, "=GUARD(Sheet." & lngMainShapeID & "!Width)", True)
        ' Removes every geometry section, so the text shape draws no line or fill and shows only
        ' its text.
        While shpText.SectionExists(Visio.VisSectionIndices.visSectionFirstComponent, 0)
            shpText.DeleteSection(Visio.VisSectionIndices.visSectionFirstComponent)
        End While
        objCell = Nothing
        objCell = shpText.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowLock, Visio.VisCellIndices.visLockTextEdit)
        ' Unlike the main shape, the text shape stays editable, so the label typed under the "!"
        ' goes here.
        VisioSupport.SetFormula(objCell, "=0", True)
        objCell = Nothing
        objCell = shpText.CellsSRC(Visio.VisSectionIndices.visSectionCharacter, 0, Visio.VisCellIndices.visCharacterSize)
        VisioSupport.SetFormula(objCell, "=8 pt", True)

        'Text block of the main shape
        objCell = Nothing
        objCell = shpMain.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowTextXForm, Visio.VisCellIndices.visTxtBlkHeight)
        ' With a group 20 mm high, the text block is 10 mm high and sits 5 mm above the local pin,
        ' filling the upper half where the "!" appears.
        VisioSupport.SetFormula(objCell, "=GUARD(Height*0.5)", True)
        objCell = Nothing
        objCell = shpMain.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowTextXForm, Visio.VisCellIndices.visTxtBlkPinY)
        VisioSupport.SetFormula(objCell, "=GUARD(LocPinY+((Sheet." & lngMainShapeID & "!Height*0.5)/2))", True)

        'Group behaviour
        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowGroup, Visio.VisCellIndices.visGroupIsTextEditTarget)
        ' The group is not the text edit target, so double-clicking edits the inner text shape
        ' directly.
        VisioSupport.SetFormula(objCell, "=0", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowGroup, Visio.VisCellIndices.visGroupDontMoveChildren)
        ' Moving the group does not move its children independently, and the group lock below
        ' keeps users from ungrouping it.
        VisioSupport.SetFormula(objCell, "=1", True)

        'Group protection
        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowLock, Visio.VisCellIndices.visLockGroup)
        VisioSupport.SetFormula(objCell, "=1", True)

        'Connection points
        'See whether the connection point section exists:
        If shpGroup.SectionExists(Visio.VisSectionIndices.visSectionConnectionPts, 0) = 0 Then
            shpGroup.AddSection(Visio.VisSectionIndices.visSectionConnectionPts)
        End If

        ' The number of rows added is four minus the existing count, so a fresh section ends up
        ' with four connection points.
        shpGroup.AddRows(Visio.VisSectionIndices.visSectionConnectionPts, 0, 153, 4 - shpGroup.RowCount(Visio.VisSectionIndices.visSectionConnectionPts))

        objCell = Nothing
        ' The four points sit at the left middle, right middle, top centre and bottom centre, as
        ' fractions of group width and height: (0, 0.5), (1, 0.5), (0.5, 1) and (0.5, 0).
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, 0, Visio.VisCellIndices.visX)
        VisioSupport.SetFormula(objCell, "=Width*0", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, 0, Visio.VisCellIndices.visY)
        VisioSupport.SetFormula(objCell, "=Height*0.5", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, 1, Visio.VisCellIndices.visX)
        VisioSupport.SetFormula(objCell, "=Width*1", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, 1, Visio.VisCellIndices.visY)
        VisioSupport.SetFormula(objCell, "=Height*0.5", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, 2, Visio.VisCellIndices.visX)
        VisioSupport.SetFormula(objCell, "=Width*0.5", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, 2, Visio.VisCellIndices.visY)
        VisioSupport.SetFormula(objCell, "=Height", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, 3, Visio.VisCellIndices.visX)
        VisioSupport.SetFormula(objCell, "=Width*0.5", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, 3, Visio.VisCellIndices.visY)
        VisioSupport.SetFormula(objCell, "=Height*0", True)

        ' missing shape property row
        If shpGroup.SectionExists(Visio.VisSectionIndices.visSectionProp, 0) = 0 Then
            shpGroup.AddSection(Visio.VisSectionIndices.visSectionProp)
        End If

        ' A lone existing row is renamed and reused instead of adding a second row, and lngCount
        ' takes its index. In any other case a named row is inserted at position 0.
        If shpGroup.RowCount(Visio.VisSectionIndices.visSectionProp) = 1 Then
            objRow = shpGroup.Section(Visio.VisSectionIndices.visSectionProp).Row(0)
            objRow.Name = "MissingShape"
            lngCount = objRow.Index
        Else
            lngCount = shpGroup.AddNamedRow(Visio.VisSectionIndices.visSectionProp, "MissingShape", 0)
        End If

        objCell = Nothing
        ' The index of the MissingShape row is used for its cells, so the empty value, the hidden
        ' flag and the no-prompt flag all land on that row.
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionProp, 0 + lngCount, Visio.VisCellIndices.visCustPropsValue)
        VisioSupport.SetFormula(objCell, "=""""", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionProp, 0 + lngCount, Visio.VisCellIndices.visCustPropsInvis)
        VisioSupport.SetFormula(objCell, "=1", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionProp, 0 + lngCount, Visio.VisCellIndices.visCustPropsAsk)
        VisioSupport.SetFormula(objCell, "=0", True)

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowMisc, Visio.VisCellIndices.visComment)
        ' The comment formula reads the missing shape's name from Prop.MissingShape, so the
        ' tooltip names the missing shape once that property is filled.
        VisioSupport.SetFormula(objCell, "=""The shape '""&Prop.MissingShape&""' could not be found.""", True)

        ' user section title row
        If shpGroup.SectionExists(Visio.VisSectionIndices.visSectionUser, 0) = 0 Then
            shpGroup.AddSection(Visio.VisSectionIndices.visSectionUser)
        End If

        ' The same reuse-or-insert rule as the property row applies to the visEquivTitle user row.
        If shpGroup.RowCount(Visio.VisSectionIndices.visSectionUser) = 1 Then
            objRow = shpGroup.Section(Visio.VisSectionIndices.visSectionUser).Row(0)
            objRow.Name = "visEquivTitle"
            lngCount = objRow.Index
        Else
            lngCount = shpGroup.AddNamedRow(Visio.VisSectionIndices.visSectionUser, "visEquivTitle", 0)
        End If

        objCell = Nothing
        objCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionUser, 0 + lngCount, Visio.VisCellIndices.visUserValue)
        ' The title mirrors the comment, so the placeholder's title shows the missing-shape text.
        VisioSupport.SetFormula(objCell, "=Comment", True)


        ' the following mimics the job a master copies, but has to be done manually for master-less shapes (i.e. the ! text details)
        VisioSupport.AddShapeType(shpGroup, "UnknownShapePlaceholder")

        shpMain = Nothing
        shpText = Nothing
        objCell = Nothing


        ' ShapeType has to be set before this Add, because Add picks the collection from the shape
        ' type. Without it, the group would be stored as a non-Renvarex shape and the lookup below
        ' would miss it.
        If shpGroup IsNot Nothing Then
            ' add the shape as a placeholder solution object
            Add(shpGroup)
            ' Looked up by the group's GUID, since Add keyed the new placeholder under it.
            Dim objNewUnknownShapePlaceholder As UnknownShapePlaceholder = UnknownShapePlaceholders.Item(shpGroup.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID)))

            If objNewUnknownShapePlaceholder IsNot Nothing Then
                objNewUnknownShapePlaceholder.Name = strName

                Return objNewUnknownShapePlaceholder
            Else
                Return Nothing
            End If
        Else
            ' couldn't create the shape
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' For a given XML node, loads the connectable element referenced by the ID elements within the activity ID element.
    ''' </summary>
    Friend Function GetConnectableElementFromReferenceIDContainer(xmlContainingNode As System.Xml.XmlNode, xmlNsmgr As XmlNamespaceManager) _
        As VariableConnectionPointsElementBase
        Dim xmlIDNode As XmlNode
        ' when vd-xml establishing the bidirectional link, we don't know whether we're connecting an activity, deliverable or unknown placeholder, or an off-page connector, so we throw the ID onto whatever we find
        Dim objElement As VariableConnectionPointsElementBase = Nothing

        ' The ID children are checked in a fixed order: ActivityID first, then DeliverableID, then
        ' UnknownShapePlaceholderID. The first one present decides which collection is searched.
        xmlIDNode = xmlContainingNode.SelectSingleNode(UseVisioXMLNamespace("ActivityID"), xmlNsmgr)
        If xmlIDNode IsNot Nothing Then
            objElement = Activities(xmlIDNode.InnerText)
        Else
            xmlIDNode = xmlContainingNode.SelectSingleNode(UseVisioXMLNamespace("DeliverableID"), xmlNsmgr)
            ' Indexing a keyed Collection with an ID it does not hold throws ArgumentException
            ' rather than returning Nothing.
            If xmlIDNode IsNot Nothing Then objElement = Deliverables(xmlIDNode.InnerText)
            If xmlIDNode Is Nothing Then
                xmlIDNode = xmlContainingNode.SelectSingleNode(UseVisioXMLNamespace("UnknownShapePlaceholderID"), xmlNsmgr)
                If xmlIDNode IsNot Nothing Then objElement = UnknownShapePlaceholders(xmlIDNode.InnerText)
            End If
        End If
        ' Nothing is returned only when none of the three ID children exists.
        Return objElement
    End Function


    ''' <summary>
    ''' Unlike CreateActivity, exceptions from Add are not caught here and reach the caller. A
    ''' missing master raises DeliverableMasterNotFoundException with the style name in its message.
    ''' </summary>
    Public Function CreateDeliverable(ByRef strName As String, ByRef strDeliverableStyle As String, Optional ByRef dblX As Double = -999999, Optional ByRef dblY As Double = -999999) As Deliverable
        Dim objNewDeliverable As Deliverable = Nothing
        Dim shpNewShape As Visio.Shape

        ' Drop a new deliverable on the passed page in the passed location
        If dblX = -999999 Then
            dblX = Source.PageSheet.Cells("PageWidth").Result("") / 2
        End If
        If dblY = -999999 Then
            dblY = Source.PageSheet.Cells("PageHeight").Result("") / 2
        End If

        shpNewShape = VisioSupport.DropShape(Source, ProcessNavigatorSupport.StencilFileName, strDeliverableStyle,
                                             CSng(dblX), CSng(dblY))
        If shpNewShape IsNot Nothing Then
            Add(shpNewShape)

            ' The deliverable is found under the GUID Add used as its key, and renamed before it
            ' is returned.
            Dim objNewDeliverable_ As Deliverable = Deliverables.Item(shpNewShape.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID)))
            If objNewDeliverable_ IsNot Nothing Then
                objNewDeliverable_.Name = strName
                objNewDeliverable = objNewDeliverable_
            End If
        Else
            objNewDeliverable = Nothing
            Dim msg As String
            msg = String.Format("Deliverable master ({0}) cannot be found", strDeliverableStyle)
            Throw New DeliverableMasterNotFoundException(msg)
        End If
        Return objNewDeliverable

    End Function

    Public Function CreateHyperlinkCircle(ByRef strName As String, Optional ByRef dblX As Double = -999999, Optional ByRef dblY As Double = -999999) As HyperlinkCircle
        ' This default master name is also the prefix that ShapeUpdateHyperlinks tests to
        ' recognise hyperlink circles.
        Return CreateHyperlinkCircle(strName, "Hyperlink circle 1", dblX, dblY)
    End Function
    Public Function CreateHyperlinkCircle(ByRef strName As String, ByRef strHyperlinkCircleStyle As String, Optional ByRef dblX As Double = -999999, Optional ByRef dblY As Double = -999999) As HyperlinkCircle
        Dim objNewHyperlinkCircle As HyperlinkCircle = Nothing
        Dim shpNewShape As Visio.Shape

        ' Drop a new hyperlink circle on the passed page in the passed location
        If dblX = -999999 Then
            dblX = Source.PageSheet.Cells("PageWidth").Result("") / 2
        End If
        If dblY = -999999 Then
            dblY = Source.PageSheet.Cells("PageHeight").Result("") / 2
        End If

        shpNewShape = VisioSupport.DropShape(Source, ProcessNavigatorSupport.StencilFileName, strHyperlinkCircleStyle,
                                             CSng(dblX), CSng(dblY))
        If shpNewShape IsNot Nothing Then
            ' ShapeType is written before Add because Add chooses the collection from it. Without
            ' it, the circle would land in the non-Renvarex shapes and the lookup below would
            ' fail.
            Dim shpCell As Visio.Cell = VisioSupport.GetOrMakeCustomProperty(shpNewShape, "ShapeType", True, False)
            VisioSupport.SetFormula(shpCell, "=""HyperlinkCircle""", True)
            Add(shpNewShape)

            Dim objNewHyperlinkCircle_ As HyperlinkCircle = HyperlinkCircles.Item(shpNewShape.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID)))
            If objNewHyperlinkCircle_ IsNot Nothing Then
                objNewHyperlinkCircle_.Name = strName
                objNewHyperlinkCircle = objNewHyperlinkCircle_
            End If
        Else
            objNewHyperlinkCircle = Nothing
            Throw New HyperlinkCircleMasterNotFoundException
        End If
        Return objNewHyperlinkCircle
    End Function

    Public Function CreateFeedbackEmail(ByRef strName As String, Optional ByRef dblX As Double = -999999, Optional ByRef dblY As Double = -999999) As FeedbackEmail
        Return CreateFeedbackEmail(strName, "Feedback E-mail", dblX, dblY)
    End Function
    Public Function CreateFeedbackEmail(ByRef strName As String, ByRef strFeedbackEmailStyle As String, Optional ByRef dblX As Double = -999999, Optional ByRef dblY As Double = -999999) As FeedbackEmail
        Dim objNewFeedbackEmail As FeedbackEmail = Nothing
        Dim bolOK As Boolean = True

        ' The registry value defaults to True, so unless it is turned off a page may hold only one
        ' feedback email and a second request raises FeedbackEmailAlreadyExistsException.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", ProcessNavigatorConstants.c_gstrOneFeedbackEmail, True)) Then
            If FeedbackEmails.Count > 0 Then
                bolOK = False
                Throw New FeedbackEmailAlreadyExistsException
            End If
        End If

        If bolOK Then
            Dim shpNewShape As Visio.Shape

            objNewFeedbackEmail = Nothing

            ' Drop a new feedbackEmail on the passed page in the passed location
            If dblX = -999999 Then
                dblX = Source.PageSheet.Cells("PageWidth").Result("") / 2
            End If
            If dblY = -999999 Then
                dblY = Source.PageSheet.Cells("PageHeight").Result("") / 2
            End If

            shpNewShape = VisioSupport.DropShape(Source, ProcessNavigatorSupport.StencilFileName, strFeedbackEmailStyle,
                                                 CSng(dblX), CSng(dblY))
            If shpNewShape IsNot Nothing Then
                ' Like the hyperlink circle, the ShapeType is forced before Add so the shape is
                ' filed as a feedback email whatever its master sets.
                Dim shpCell As Visio.Cell = VisioSupport.GetOrMakeCustomProperty(shpNewShape, "ShapeType", True, False)
                VisioSupport.SetFormula(shpCell, "=""FeedbackEmail""", True)
                Add(shpNewShape)

                Dim objNewFeedbackEmail_ As FeedbackEmail = FeedbackEmails.Item(shpNewShape.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID)))
                If objNewFeedbackEmail_ IsNot Nothing Then
                    objNewFeedbackEmail_.Name = strName
                    objNewFeedbackEmail = objNewFeedbackEmail_
                End If
            Else
                objNewFeedbackEmail = Nothing
                Throw New FeedbackEmailMasterNotFoundException
            End If
        End If
        Return objNewFeedbackEmail
    End Function

    ''' <summary>
    ''' Uses the master named "Swimlane". Add files the result by its ShapeType cell, and the lookup
    ''' below searches only the flexilanes.
    ''' </summary>
    Public Function CreateFlexilane(Optional ByRef dblX As Double = -999999, Optional ByRef dblY As Double = -999999) As Flexilane
        Return CreateFlexilane("Swimlane", dblX, dblY)
    End Function

    Public Function CreateFlexilane(ByRef strFlexilaneStyle As String, Optional ByRef dblX As Double = -999999, Optional ByRef dblY As Double = -999999) As Flexilane
        Dim objNewFlexilane As Flexilane = Nothing
        Dim shpNewShape As Visio.Shape

        ' Drop a new Flexilane on the passed page in the passed location
        If dblX = -999999 Then
            dblX = Source.PageSheet.Cells("PageWidth").Result("") / 2
        End If
        If dblY = -999999 Then
            dblY = Source.PageSheet.Cells("PageHeight").Result("") / 2
        End If

        shpNewShape = VisioSupport.DropShape(Source, ProcessNavigatorSupport.StencilFileName, strFlexilaneStyle,
                                             CSng(dblX), CSng(dblY))
        If shpNewShape IsNot Nothing Then
            Add(shpNewShape)

            ' Unlike the other Create methods, no name is applied to the new flexilane.
            Dim objNewFlexilane_ As Flexilane = Flexilanes.Item(shpNewShape.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID)))
            If objNewFlexilane_ IsNot Nothing Then
                objNewFlexilane = objNewFlexilane_
            End If
        Else
            objNewFlexilane = Nothing
            Throw New FlexilaneMasterNotFoundException
        End If
        Return objNewFlexilane
    End Function
    ''' <summary>
    ''' Ordinary adds allow each element to upgrade its shape; the overload with a flag lets
    ''' internal callers turn that off.
    ''' </summary>
    Public Overloads Sub Add(ByRef shpArg As Visio.Shape)
        Add(shpArg, True)
    End Sub
    ''' <summary>
    ''' Wraps a Visio shape in the element class that matches its ShapeType and files it on this
    ''' page. The duplicate check runs first, so a shape already registered with its own ID creates
    ''' no second object.
    ''' </summary>
    Protected Friend Overloads Sub Add(ByRef shpArg As Visio.Shape, blnEnableUpgrade As Boolean)

        'This method instantiates a class over the passed shape based on its master,
        'then adds the class to the MapPage's collection of that type of object
        'The Add function is normally only called by internal code both internally and externally whenever
        'shapes are dropped on a map by the user or by code

        Dim objNewActivity As Activity
        Dim objNewDeliverable As Deliverable
        Dim objNewE2EP As E2EP
        Dim objNewNode As Node
        Dim objNewLinksPage As LinksPage
        Dim objNewSwimlane As Swimlane
        Dim objNewFlexilane As Flexilane
        Dim objNewApprovalLock As ApprovalLock
        Dim strUniqueID As String
        Dim bolIsSaved As Boolean
        Dim shpCell As Visio.Cell

        strUniqueID = shpArg.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID))
        ' A GUID already registered to a different shape ID means the shape is a pasted copy. Its
        ' GUID is deleted so a new one can be made: if shape 12 holds GUID G and a copy, shape 30,
        ' arrives with G, shape 30 gets a new GUID G2.
        If mencDuplicateUniqueIDCheck.Contains(strUniqueID) Then
            If shpArg.ID <> mencDuplicateUniqueIDCheck(strUniqueID) Then
                strUniqueID = shpArg.UniqueID(CInt(VisUniqueIDArgs.visDeleteGUID))
            End If
        End If

        ' The GUID is read again, because the step above may have deleted it; this call makes the
        ' replacement.
        strUniqueID = shpArg.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID))
        ' Only unregistered GUIDs go on. Adding the same shape twice finds its own GUID here and
        ' does nothing, so callers may add shapes without tracking what was already added.
        If Not mencDuplicateUniqueIDCheck.Contains(strUniqueID) Then
            mencDuplicateUniqueIDCheck.Add(shpArg.ID, strUniqueID)

            ' note that shape data cache is on for the pn_vdxCollection which decreases the number of COM calls for this property
            Select Case VisioSupport.GetShapeType(shpArg)

                ' Decisions are stored as activities, keyed by their unique ID, so a later
                ' Collection.Add with the same key raises ArgumentException.
                Case "Activity", "Decision"
                    objNewActivity = New Activity(shpArg, ParentMap, Me, blnEnableUpgrade)

                    mcolActivities.Add(objNewActivity, objNewActivity.UniqueID)
                    ' The element count rises only for activities, deliverables and E2EPs.
                    ' DeleteShape lowers it only for activities and deliverables.
                    mlngElementCount = mlngElementCount + 1
                Case "Deliverable", "External Deliverable"
                    objNewDeliverable = New Deliverable(shpArg, ParentMap, Me, blnEnableUpgrade)
                    mcolDeliverables.Add(objNewDeliverable, objNewDeliverable.UniqueID)

                    mlngElementCount = mlngElementCount + 1
                Case "E2EP"
                    objNewE2EP = New E2EP(shpArg, ParentMap, Me, blnEnableUpgrade)
                    ' Dictionary.Add raises ArgumentException on a repeated key, which
                    ' CreateActivity-style callers can catch.
                    mdicE2EPs.Add(objNewE2EP.UniqueID, objNewE2EP)

                    mlngElementCount = mlngElementCount + 1
                Case "Node"
                    ' A second node is still constructed but not stored; it is only reported, so
                    ' the page keeps its first node.
                    objNewNode = New Node(shpArg, ParentMap, Me, blnEnableUpgrade)
                    If mobjNode Is Nothing Then '_In version 7.5, the new node property is a read-only object rather than an event-enabled property - use the AddNewNode method
                        mobjNode = objNewNode
                    Else
                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("There is more than one node on the map page " & ParentMap.FullPathAndFileName & ".  Any extra Nodes should be deleted.", "")
                    End If
                    ' The page-sheet update is skipped during undo and redo, since Visio restores
                    ' those cells itself.
                    If Not Source.Application.IsUndoingOrRedoing Then
                        ' The document's saved state is read first and put back afterwards, so
                        ' flagging ContainsNode does not mark an unchanged document as modified.
                        bolIsSaved = Source.Document.Saved
                        shpCell = VisioSupport.GetOrMakeCustomProperty(Source.PageSheet, "ContainsNode", True, False)
                        VisioSupport.SetFormula(shpCell, "=" & True, False)
                        If bolIsSaved Then Source.Document.Saved = True
                        If Me.Swimlane IsNot Nothing Then
                            ' The swimlane is reset after ContainsNode changes, so it is redrawn
                            ' with the node present.
                            Me.Swimlane.ResetSwimlaneShape()
                        End If
                    End If
                Case "ApprovalLock"
                    objNewApprovalLock = New ApprovalLock(shpArg, Me, blnEnableUpgrade)
                    ' A later approval lock replaces the earlier one. LockForApproval relies on
                    ' this field to bring the lock to the front.
                    mobjApprovalLock = objNewApprovalLock
                Case "LinksPageBorder"
                    objNewLinksPage = New LinksPage(shpArg, ParentMap, Me, blnEnableUpgrade)
                    mobjLinksPage = objNewLinksPage
                Case "Swimlane"
                    objNewSwimlane = New Swimlane(shpArg, ParentMap, Me, blnEnableUpgrade)
                    mobjSwimlane = objNewSwimlane
                Case "Flexilane"
                    objNewFlexilane = New Flexilane(shpArg, ParentMap, Me, blnEnableUpgrade)
                    mcolFlexilanes.Add(objNewFlexilane, objNewFlexilane.UniqueID)
                Case "HyperlinkCircle"
                    Dim objNewHyperlinkCircle As New HyperlinkCircle(shpArg, ParentMap, Me, blnEnableUpgrade)
                    mcolHyperlinkCircles.Add(objNewHyperlinkCircle, objNewHyperlinkCircle.UniqueID)
                Case "FeedbackEmail"
                    Dim objNewFeedbackEmail As New FeedbackEmail(shpArg, ParentMap, Me, blnEnableUpgrade)
                    mcolFeedbackEmails.Add(objNewFeedbackEmail, objNewFeedbackEmail.UniqueID)
                Case "UnknownShapePlaceholder"
                    Dim objNewUnknownShapePlaceholder As New UnknownShapePlaceholder(shpArg, ParentMap, Me, blnEnableUpgrade)
                    mcolUnknownShapePlaceholders.Add(objNewUnknownShapePlaceholder, objNewUnknownShapePlaceholder.UniqueID)
                Case "Connector"
                    Dim objNewRelationship As New Relationship(shpArg, ParentMap, Me, blnEnableUpgrade)
                    ' Secondary properties are set before the relationship is filed, so it is
                    ' complete when it is added to the collection.
                    objNewRelationship.InitSecondaryProperties()
                    mcolRelationships.Add(objNewRelationship, objNewRelationship.UniqueID)
                ' An entry with the same GUID is replaced rather than rejected. Adding the same
                ' non-Renvarex shape again refreshes its object instead of throwing on the
                ' duplicate key.
                Case "Not a known Renvarex shape."
                    'special handling for non-renvarex shapes (apart from connections) - these are not added to the map object model but need to be retained in case the map page is saved to solution xml
                    Dim objNonRenvarexShape As New NonRenvarexShape(shpArg, ParentMap, Me, blnEnableUpgrade)

                    If mcolNonRenvarexShapes.Contains(objNonRenvarexShape.UniqueID) Then
                        mcolNonRenvarexShapes.Remove(objNonRenvarexShape.UniqueID)
                    End If
                    mcolNonRenvarexShapes.Add(objNonRenvarexShape, objNonRenvarexShape.UniqueID)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Creates an activity from a unique ID alone, with no shape behind it. The keyed add raises
    ''' ArgumentException when the ID is already present, and the element count is not changed.
    ''' </summary>
    Friend Function CreateAndAddShallowActivity(ByVal strUniqueID As String) As Activity
        Dim objNewActivity As New Activity(strUniqueID, ParentMap, Me)

        'Add the activity
        mcolActivities.Add(objNewActivity, objNewActivity.UniqueID)

        ' return the new activity
        Return objNewActivity

    End Function


    ''' <summary>
    ''' When the ID is already present, the returned E2EP is a new object that is not the one stored
    ''' in the dictionary.
    ''' </summary>
    Friend Function CreateAndAddShallowE2EP(ByVal strUniqueID As String) As E2EP
        Dim objNewE2EP As New E2EP(strUniqueID, ParentMap, Me)
        ' the following check is necessary for the dictionary
        If Not mdicE2EPs.ContainsKey(objNewE2EP.UniqueID) Then
            mdicE2EPs.Add(objNewE2EP.UniqueID, objNewE2EP)
        End If

        ' return the new e2ep
        Return objNewE2EP
    End Function

    Friend Function CreateAndAddShallowRelationship(ByVal strUniqueID As String) As Relationship
        Dim objNewRelationship As New Relationship(strUniqueID, ParentMap, Me)

        'Add the relationship
        mcolRelationships.Add(objNewRelationship, objNewRelationship.UniqueID)

        ' return the new relationship
        Return objNewRelationship

    End Function

    Friend Function CreateAndAddShallowDeliverable(ByVal strUniqueID As String) As Deliverable
        Dim objNewDeliverable As New Deliverable(strUniqueID, ParentMap, Me)

        'Add the deliverable
        mcolDeliverables.Add(objNewDeliverable, objNewDeliverable.UniqueID)

        ' return the new deliverable
        Return objNewDeliverable

    End Function

    ''' <summary>
    ''' Replaces any existing node without the multiple-node report that Add makes.
    ''' </summary>
    Friend Function CreateAndAddShallowNode(ByVal strUniqueID As String) As Node
        Dim objNewNode As New Node(strUniqueID, ParentMap, Me)

        'Add the node
        mobjNode = objNewNode

        ' return the new node
        Return objNewNode

    End Function

    ''' <summary>
    ''' Replaces any existing links page. Like the other shallow creators, it takes only a unique
    ''' ID, and no Visio shape is involved.
    ''' </summary>
    Friend Function CreateAndAddShallowLinksPage(ByVal strUniqueID As String) As LinksPage
        Dim objNewLinksPage As New LinksPage(strUniqueID, ParentMap, Me)

        'Add the LinksPage
        mobjLinksPage = objNewLinksPage

        ' return the newLinksPage
        Return objNewLinksPage

    End Function

    Friend Function CreateAndAddShallowHyperlinkCircle(ByVal strUniqueID As String) As HyperlinkCircle
        Dim objNewHyperlinkCircle As New HyperlinkCircle(strUniqueID, ParentMap, Me)

        'Add the hyperlink circle
        mcolHyperlinkCircles.Add(objNewHyperlinkCircle, objNewHyperlinkCircle.UniqueID)

        ' return the new hyperlink circle
        Return objNewHyperlinkCircle

    End Function

    Friend Function CreateAndAddShallowFeedbackEmail(ByVal strUniqueID As String) As FeedbackEmail
        Dim objNewFeedbackEmail As New FeedbackEmail(strUniqueID, ParentMap, Me)

        'Add the feedback email
        mcolFeedbackEmails.Add(objNewFeedbackEmail, objNewFeedbackEmail.UniqueID)

        ' return the new feedback email
        Return objNewFeedbackEmail

    End Function

    Friend Function CreateAndAddShallowFlexilane(ByVal strUniqueID As String) As Flexilane
        Dim objNewFlexilane As New Flexilane(strUniqueID, ParentMap, Me)

        'Add the flexilane
        mcolFlexilanes.Add(objNewFlexilane, objNewFlexilane.UniqueID)

        ' return the new flexilane
        Return objNewFlexilane

    End Function

    Friend Function CreateAndAddShallowUnknownShapePlaceholder(ByVal strUniqueID As String) As UnknownShapePlaceholder
        Dim newUnknownShapePlaceholder As New UnknownShapePlaceholder(strUniqueID, ParentMap, Me)

        'Add the unknown shape placeholder
        mcolUnknownShapePlaceholders.Add(newUnknownShapePlaceholder, newUnknownShapePlaceholder.UniqueID)

        ' return the new unknown shape placeholder
        Return newUnknownShapePlaceholder

    End Function

    ''' <summary>
    ''' Routes the shape by ShapeType, as Add does, and removes its element from the matching
    ''' collection or field. It then unregisters the GUID so another shape may use it later. The
    ''' shape itself stays on the page.
    ''' </summary>
    Public Sub DeleteShape(ByRef shpObj As Visio.Shape)
        'This procedure removes the passed shape from the PNCollection of the map page
        'The procedure is normally called internally on receipt of a ShapeDelete event
        Dim strUniqueID As String = shpObj.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID))

        Select Case VisioSupport.GetShapeType(shpObj)
            Case "Activity", "Decision"
                Try
                    mcolActivities.Remove(strUniqueID)
                Catch objException As ArgumentException
                    gProcessModel.EventProgress.RaiseUnanticipatedException("MapPage.DeleteShape tried to delete a shape that was not added", objException)
                Catch objException As Exception
                    Throw objException
                End Try
                ' The count is lowered even when the removal above failed and was only reported.
                mlngElementCount = mlngElementCount - 1
            Case "Deliverable", "External Deliverable"
                ' The deliverable's off-page connectors are cleared before it leaves the
                ' collection, while it can still be reached by its key.
                mcolDeliverables.Item(strUniqueID).ClearOffPageConnectors()
                Try
                    mcolDeliverables.Remove(strUniqueID)
                Catch objException As ArgumentException
                    gProcessModel.EventProgress.RaiseUnanticipatedException("MapPage.DeleteShape tried to delete a shape that was not added", objException)
                Catch objException As Exception
                    Throw objException
                End Try
                mlngElementCount = mlngElementCount - 1
            Case "Node"
                ' The node field is cleared only when the deleted shape is the stored node, so
                ' deleting a second, unstored node leaves it alone.
                If mobjNode.UniqueID = strUniqueID Then 'the _node that's been deleted is already invalid, so there is no NodeObject
                    mobjNode = Nothing
                    Dim shpCell As Visio.Cell = VisioSupport.GetOrMakeCustomProperty(Source.PageSheet, "ContainsNode", True, False)
                    If shpCell IsNot Nothing Then
                        Try
                            VisioSupport.SetFormula(shpCell, "=" & False, False)
                        Catch ex As COMException
                            Select Case ex.ErrorCode
                                ' This one COM error code from the formula write is ignored, and
                                ' any other COM error is rethrown.
                                Case -2032464748
                                Case Else
                                    Throw ex
                            End Select
                        Catch ex As Exception
                            Throw ex
                        End Try

                    End If
                    If Me.Swimlane IsNot Nothing Then
                        Me.Swimlane.ResetSwimlaneShape()
                    End If
                End If
            Case "LinksPageBorder"
                ' The links page, approval lock and swimlane fields are cleared only when the
                ' stored object carries the deleted shape's ID.
                If mobjLinksPage.UniqueID = strUniqueID Then mobjLinksPage = Nothing
            Case "ApprovalLock"
                If mobjApprovalLock.UniqueID = strUniqueID Then mobjApprovalLock = Nothing
            Case "Swimlane"
                If mobjSwimlane.UniqueID = strUniqueID Then mobjSwimlane = Nothing
            Case "Flexilane"
                Try
                    mcolFlexilanes.Remove(strUniqueID)
                Catch objException As ArgumentException
                    gProcessModel.EventProgress.RaiseUnanticipatedException("MapPage.DeleteShape tried to delete a shape that was not added", objException)
                Catch objException As Exception
                    Throw objException
                End Try
            Case "OffPageConnector", "OffPageConnector2"
                ' Both connector ShapeTypes are handled by DeleteOPC, which finds the owning
                ' deliverable.
                DeleteOPC(shpObj)
            Case "HyperlinkCircle"
                Try
                    mcolHyperlinkCircles.Remove(strUniqueID)
                Catch ArgException As ArgumentException
                    'If the shape was never added, don't worry - it may have been an invalid shape that was ignored
                    If Not Source.Application.IsUndoingOrRedoing Then
                        gProcessModel.EventProgress.RaiseUnanticipatedException("MapPage.DeleteShape tried to delete a shape that was not added", ArgException)
                    End If
                Catch objException As Exception
                    Throw
                End Try
            Case "FeedbackEmail"
                Try
                    mcolFeedbackEmails.Remove(strUniqueID)
                Catch objException As ArgumentException
                    gProcessModel.EventProgress.RaiseUnanticipatedException("MapPage.DeleteShape tried to delete a shape that was not added", objException)
                Catch objException As Exception
                    Throw
                End Try
            Case "E2EP"
                Try
                    mdicE2EPs.Remove(strUniqueID)
                Catch objException As ArgumentException
                    gProcessModel.EventProgress.RaiseUnanticipatedException("MapPage.DeleteShape tried to delete a shape that was not added", objException)
                Catch objException As Exception
                    Throw
                End Try
            Case "UnknownShapePlaceholder"
                Try
                    mcolUnknownShapePlaceholders.Remove(strUniqueID)
                Catch objException As ArgumentException
                    gProcessModel.EventProgress.RaiseUnanticipatedException("MapPage.DeleteShape tried to delete a shape that was not added", objException)
                Catch objException As Exception
                    Throw
                End Try
            Case Else
                ' One-dimensional shapes of unlisted types are treated as relationships, and a
                ' missing key there is ignored silently. Two-dimensional ones are removed from the
                ' non-Renvarex shapes only when present.
                If shpObj.OneD <> 0 Then ' one-dimensional
                    Try
                        mcolRelationships.Remove(strUniqueID)
                    Catch objException As ArgumentException
                    Catch objException As Exception
                        Throw
                    End Try
                Else
                    Try
                        If mcolNonRenvarexShapes.Contains(strUniqueID) Then
                            mcolNonRenvarexShapes.Remove(strUniqueID)
                        End If
                    Catch objException As ArgumentException
                        gProcessModel.EventProgress.RaiseUnanticipatedException("MapPage.DeleteShape tried to delete a shape that was not added", objException)
                    Catch objException As Exception
                        Throw
                    End Try
                End If
        End Select

        ' Unregistering lets a later shape with this GUID pass the duplicate check in Add.
        If mencDuplicateUniqueIDCheck.Contains(strUniqueID) Then mencDuplicateUniqueIDCheck.Remove(strUniqueID)
    End Sub

    ''' <summary>
    ''' Finds the deliverable whose input or output connector has this shape's GUID, then asks that
    ''' deliverable to remove the connector. The shape's Prop.Type cell decides which side is
    ''' searched.
    ''' </summary>
    Private Sub DeleteOPC(ByVal shpObj As Visio.Shape)
        Dim strType As String
        Dim lngCounter As Integer = 1
        Dim blnOPCFound As Boolean = False
        Dim objDeliverable As Deliverable = Nothing
        Dim intStatus As Deliverable.trConnectedStatus
        Dim objOPC As OffPageConnector


        If shpObj.CellExists("Prop.Type", VisExistsFlags.visExistsAnywhere) Then
            strType = shpObj.Cells("Prop.Type").ResultStr("")
            If strType <> "" Then
                Try
                    ' The type text is converted through the enum's underlying integer, so "1"
                    ' converts while text that is not numeric raises InvalidCastException and is
                    ' treated as unconnected.
                    intStatus = CType(strType, Deliverable.trConnectedStatus)
                Catch objException As InvalidCastException
                    intStatus = Deliverable.trConnectedStatus.trUnConnected
                End Try

                'find the deliverable that revealed the OPC
                Do Until lngCounter > Deliverables.Count Or blnOPCFound
                    objDeliverable = Deliverables(lngCounter)
                    Select Case intStatus
                        Case Deliverable.trConnectedStatus.trInput
                            objOPC = objDeliverable.InputOffPageConnector
                        Case Deliverable.trConnectedStatus.trOutput
                            objOPC = objDeliverable.OutputOffPageConnector
                    End Select
                    If Not objOPC Is Nothing Then
                        If objOPC.UniqueID = shpObj.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID)) Then blnOPCFound = True
                    End If
                    lngCounter = lngCounter + 1
                Loop

                ' Nothing is removed when no deliverable owns the connector. The False argument is
                ' passed to both removal calls alike.
                If blnOPCFound Then
                    'remove the OPC based on the enum
                    Select Case intStatus
                        Case Deliverable.trConnectedStatus.trInput
                            objDeliverable.RemoveInputOffPageConnector(False)
                        Case Deliverable.trConnectedStatus.trOutput
                            objDeliverable.RemoveOutputOffPageConnector(False)
                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates every collection and the duplicate-ID index. The node, links page, swimlane and lock
    ''' fields stay Nothing until Add or the XML constructor fills them.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'initialise the MapPage class - this is called after the constructor but before anything else

        'initialise the collection objects
        mcolActivities = New Collection()
        mcolDeliverables = New Collection()
        mdicE2EPs = New Dictionary(Of String, E2EP)
        mcolFlexilanes = New Collection
        mcolHyperlinkCircles = New Collection
        mcolFeedbackEmails = New Collection
        mcolRelationships = New Relationships()
        mcolUnknownShapePlaceholders = New Collection()
        mcolNonRenvarexShapes = New Collection

        mcolComponentErrors = New Collection

        ' The duplicate-ID index starts empty for every page, so GUID clashes are detected within
        ' one page only.
        mencDuplicateUniqueIDCheck = New Helper.Encyclopaedia()
    End Sub

    ''' <summary>
    ''' Rebuilds a page from its solution XML without a Visio page. Each child is found by tag name,
    ''' so a missing child simply leaves its default value or empty collection.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeMapPage As XmlNode, ByRef mapArg As Map)
        MyBase.New(mapArg)

        Class_Initialize_Renamed()

        mobjParentMap = mapArg

        Dim xmlChildNode As XmlNode
        Dim nsmgr As XmlNamespaceManager

        ' The "visio" prefix is bound to the MapPage element's own namespace, so the lookups below
        ' work whether or not the XML uses a namespace.
        nsmgr = New XmlNamespaceManager(xmlnodeMapPage.OwnerDocument.NameTable)
        nsmgr.AddNamespace("visio", xmlnodeMapPage.NamespaceURI)

        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strUniqueIDTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            ' With no Visio page attached, this value is what UniqueID returns afterwards.
            UniqueID = xmlChildNode.InnerText
        End If

        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strIDTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            ID = xmlChildNode.InnerText
        End If

        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strActivitiesTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            InitialiseActivitiesFromSolutionXML(xmlChildNode)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strDeliverablesTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            InitialiseDeliverablesFromSolutionXML(xmlChildNode)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strFlexilanesTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            InitialiseFlexilanesFromSolutionXML(xmlChildNode)
        End If

        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strHeightTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            ' CSng uses the current culture, as does the CStr used when writing, so a value saved
            ' as "2,5" under a comma culture does not read back under a dot culture.
            Height = CSng(xmlChildNode.InnerText)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strE2EPsTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            InitialiseE2EPsFromSolutionXML(xmlChildNode)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strFeedbackEmailsTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            InitialiseFeedbackEmailsFromSolutionXML(xmlChildNode)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strHyperlinkCirclesTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            InitialiseHyperlinkCirclesFromSolutionXML(xmlChildNode)
        End If

        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strIsBackgroundTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            IsBackground = CBool(xmlChildNode.InnerText)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace("LinksPage"), nsmgr)
        ' A links page is built only when the element has children, matching the empty element
        ' that SolutionXML2 writes for a missing one.
        If xmlChildNode IsNot Nothing AndAlso xmlChildNode.HasChildNodes Then
            mobjLinksPage = New LinksPage(xmlChildNode, ParentMap, Me)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strNameTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            ' The map's file interface must be a SolutionXmlFileInterface here; any other type
            ' makes the cast throw InvalidCastException.
            Name = CType(ParentMap.VisioFileInterface, SolutionXmlFileInterface).XmlDecodeString(xmlChildNode.InnerText)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace("Node"), nsmgr)
        If xmlChildNode IsNot Nothing AndAlso xmlChildNode.HasChildNodes Then
            mobjNode = New Node(xmlChildNode, ParentMap, Me)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strNonRenvarexShapesTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            InitialiseNonRenvarexShapesFromSolutionXML(xmlChildNode)
        End If

        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace("Swimlane"), nsmgr)
        If xmlChildNode IsNot Nothing AndAlso xmlChildNode.HasChildNodes Then
            mobjSwimlane = New Swimlane(xmlChildNode, ParentMap, Me)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strUnknownShapePlaceholdersTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            InitialiseUnknownShapePlaceholdersFromSolutionXML(xmlChildNode)
        End If
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strWidthTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            Width = CSng(xmlChildNode.InnerText)
        End If
        ' Relationships come last, so every element collection is already filled when each
        ' Relationship is built from its XML.
        xmlChildNode = xmlnodeMapPage.SelectSingleNode(UseVisioXMLNamespace(c_strRelationshipsTagName), nsmgr)
        If xmlChildNode IsNot Nothing Then
            InitialiseRelationshipsFromSolutionXML(xmlChildNode)
        End If
    End Sub

    ''' <summary>
    ''' Each loader follows one pattern: only children with the expected name are read, so
    ''' whitespace and comment nodes are skipped, and a duplicate ID is reported while the first
    ''' element with that ID is kept.
    ''' </summary>
    Private Sub InitialiseActivitiesFromSolutionXML(ByVal xmlnodeActivities As XmlNode)
        Dim newActivity As Activity

        If xmlnodeActivities.HasChildNodes Then
            For Each xmlChildNode As XmlNode In xmlnodeActivities.ChildNodes
                If xmlChildNode.Name = "Activity" Then
                    newActivity = New Activity(xmlChildNode, ParentMap, Me)
                    Try
                        mcolActivities.Add(newActivity, newActivity.UniqueID)
                    Catch objException As ArgumentException
                        ' The report is raised as a DuplicateKeyException and the load goes on
                        ' with the next child instead of failing.
                        Dim objNewException As New DuplicateKeyException
                        gProcessModel.EventProgress.RaiseUnanticipatedException("The Activity " & newActivity.Name & " has the same Unique ID as another Activity on the same page. Load " &
                             ParentMap.FullPathAndFileName & " in a session of Visio to resolve the issue. The Activity will not be included in Process Navigator scope.", objNewException)
                    End Try
                End If
            Next xmlChildNode
        End If
    End Sub

    Private Sub InitialiseUnknownShapePlaceholdersFromSolutionXML(ByVal xmlnodeUnknownShapePlaceholders As XmlNode)
        Dim newUnknownShapePlaceholder As UnknownShapePlaceholder

        If xmlnodeUnknownShapePlaceholders.HasChildNodes Then
            For Each xmlChildNode As XmlNode In xmlnodeUnknownShapePlaceholders.ChildNodes
                If xmlChildNode.Name = "UnknownShapePlaceholder" Then
                    newUnknownShapePlaceholder = New UnknownShapePlaceholder(xmlChildNode, ParentMap, Me)
                    Try
                        mcolUnknownShapePlaceholders.Add(newUnknownShapePlaceholder, newUnknownShapePlaceholder.UniqueID)
                    Catch objException As ArgumentException
                        Dim objNewException As New DuplicateKeyException
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An Unknown Shape Placeholder has the same Unique ID as another Unknown Shape Placeholder on the same page. Load " &
                             ParentMap.FullPathAndFileName & " in a session of Visio to resolve the issue. The Unknown Shape Placeholder will not be included in the Process Navigator scope.", objNewException)
                    End Try
                End If
            Next xmlChildNode
        End If
    End Sub

    Private Sub InitialiseNonRenvarexShapesFromSolutionXML(ByVal xmlnodeNonRenvarexShapes As XmlNode)
        Dim newNonRenvarexShape As NonRenvarexShape

        If xmlnodeNonRenvarexShapes.HasChildNodes Then
            For Each xmlChildNode As XmlNode In xmlnodeNonRenvarexShapes.ChildNodes
                If xmlChildNode.Name = "NonRenvarexShape" Then
                    newNonRenvarexShape = New NonRenvarexShape(xmlChildNode, ParentMap, Me)
                    Try
                        mcolNonRenvarexShapes.Add(newNonRenvarexShape, newNonRenvarexShape.UniqueID)
                    Catch objException As ArgumentException
                        Dim objNewException As New DuplicateKeyException
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An Non-Renvarex Shape has the same Unique ID as another Non-Renvarex Shape on the same page. Load " &
                             ParentMap.FullPathAndFileName & " in a session of Visio to resolve the issue. The Non-Renvarex Shape will not be included in the Process Navigator scope.", objNewException)
                    End Try
                End If
            Next xmlChildNode
        End If
    End Sub

    Private Sub InitialiseRelationshipsFromSolutionXML(ByVal xmlnodeRelationships As XmlNode)
        Dim newRelationship As Relationship

        If xmlnodeRelationships.HasChildNodes Then
            For Each xmlChildNode As XmlNode In xmlnodeRelationships.ChildNodes
                If xmlChildNode.Name = "Relationship" Then
                    newRelationship = New Relationship(xmlChildNode, ParentMap, Me)
                    Try
                        mcolRelationships.Add(newRelationship, newRelationship.UniqueID)
                    Catch objException As ArgumentException
                        Dim objNewException As New DuplicateKeyException
                        gProcessModel.EventProgress.RaiseUnanticipatedException("The Relationship " & newRelationship.Name & " has the same Unique ID as another Relationship on the same page. Load " &
                             ParentMap.FullPathAndFileName & " in a session of Visio to resolve the issue. The Relationship will not be included in the Process Navigator scope.", objNewException)
                    End Try
                End If
            Next xmlChildNode
        End If
    End Sub

    Private Sub InitialiseDeliverablesFromSolutionXML(ByVal xmlnodeDeliverables As XmlNode)
        Dim newDeliverable As Deliverable

        If xmlnodeDeliverables.HasChildNodes Then
            For Each xmlChildNode As XmlNode In xmlnodeDeliverables.ChildNodes
                If xmlChildNode.Name = "Deliverable" Then
                    newDeliverable = New Deliverable(xmlChildNode, ParentMap, Me)
                    Try
                        mcolDeliverables.Add(newDeliverable, newDeliverable.UniqueID)
                    Catch objException As ArgumentException
                        Dim objNewException As New DuplicateKeyException
                        gProcessModel.EventProgress.RaiseUnanticipatedException("The Deliverable " & newDeliverable.Name & " has the same Unique ID as another Deliverable on the same page. Load " &
                             ParentMap.FullPathAndFileName & " in a session of Visio to resolve the issue. The Deliverable will not be included in the Process Navigator scope.", objNewException)
                    End Try
                End If
            Next xmlChildNode
        End If
    End Sub

    Private Sub InitialiseFlexilanesFromSolutionXML(ByVal xmlnodeFlexilanes As XmlNode)
        Dim newFlexilane As Flexilane

        If xmlnodeFlexilanes.HasChildNodes Then
            For Each xmlChildNode As XmlNode In xmlnodeFlexilanes.ChildNodes
                If xmlChildNode.Name = "Flexilane" Then
                    newFlexilane = New Flexilane(xmlChildNode, ParentMap, Me)
                    Try
                        mcolFlexilanes.Add(newFlexilane, newFlexilane.UniqueID)
                    Catch objException As ArgumentException
                        Dim objNewException As New DuplicateKeyException
                        ' The message refers to flexilanes as swimlanes, which is the name users
                        ' see for them.
                        gProcessModel.EventProgress.RaiseUnanticipatedException("A Swimlane on " & Name & " has the same Unique ID as another Swimlane on the same page. Load " &
                             ParentMap.FullPathAndFileName & " in a session of Visio to resolve the issue. The Swimlane will not be included in the Process Navigator scope.", objNewException)
                    End Try
                End If
            Next xmlChildNode
        End If
    End Sub

    Private Sub InitialiseE2EPsFromSolutionXML(ByVal xmlnodeE2EPs As XmlNode)
        Dim newE2EP As E2EP

        If xmlnodeE2EPs.HasChildNodes Then
            For Each xmlChildNode As XmlNode In xmlnodeE2EPs.ChildNodes
                If xmlChildNode.Name = "E2EP" Then
                    newE2EP = New E2EP(xmlChildNode, ParentMap, Me)
                    Try
                        ' Dictionary.Add raises the same ArgumentException on a repeated key, so
                        ' E2EP duplicates are reported like the Collection-based ones.
                        mdicE2EPs.Add(newE2EP.UniqueID, newE2EP)
                    Catch objException As ArgumentException
                        Dim objNewException As New DuplicateKeyException
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An E2EP on " & Name & " has the same Unique ID as another E2EP on the same page. Load " &
                             ParentMap.FullPathAndFileName & " in a session of Visio to resolve the issue. The E2EP will not be included in the Process Navigator scope.", objNewException)
                    End Try
                End If
            Next xmlChildNode
        End If
    End Sub

    Private Sub InitialiseHyperlinkCirclesFromSolutionXML(ByVal xmlnodeHyperlinkCircles As XmlNode)
        Dim newHyperlinkCircle As HyperlinkCircle

        If xmlnodeHyperlinkCircles.HasChildNodes Then
            For Each xmlChildNode As XmlNode In xmlnodeHyperlinkCircles.ChildNodes
                If xmlChildNode.Name = "HyperlinkCircle" Then
                    newHyperlinkCircle = New HyperlinkCircle(xmlChildNode, ParentMap, Me)
                    Try
                        mcolHyperlinkCircles.Add(newHyperlinkCircle, newHyperlinkCircle.UniqueID)
                    Catch objException As ArgumentException
                        Dim objNewException As New DuplicateKeyException
                        gProcessModel.EventProgress.RaiseUnanticipatedException("A HyperlinkCircle on " & Name & " has the same Unique ID as another HyperlinkCircle on the same page. Load " &
                             ParentMap.FullPathAndFileName & " in a session of Visio to resolve the issue. The HyperlinkCircle will not be included in the Process Navigator scope.", objNewException)
                    End Try
                End If
            Next xmlChildNode
        End If
    End Sub

    Private Sub InitialiseFeedbackEmailsFromSolutionXML(ByVal xmlnodeFeedbackEmails As XmlNode)
        Dim newFeedbackEmail As FeedbackEmail

        If xmlnodeFeedbackEmails.HasChildNodes Then
            For Each xmlChildNode As XmlNode In xmlnodeFeedbackEmails.ChildNodes
                If xmlChildNode.Name = "FeedbackEmail" Then
                    newFeedbackEmail = New FeedbackEmail(xmlChildNode, ParentMap, Me)
                    Try
                        mcolFeedbackEmails.Add(newFeedbackEmail, newFeedbackEmail.UniqueID)
                    Catch objException As ArgumentException
                        Dim objNewException As New DuplicateKeyException
                        gProcessModel.EventProgress.RaiseUnanticipatedException("A FeedbackEmail on " & Name & " has the same Unique ID as another FeedbackEmail on the same page. Load " &
                             ParentMap.FullPathAndFileName & " in a session of Visio to resolve the issue. The FeedbackEmail will not be included in the Process Navigator scope.", objNewException)
                    End Try
                End If
            Next xmlChildNode
        End If
    End Sub


    ''' <summary>
    ''' Wraps a live Visio page and prepares its page sheet: the Options action row, the
    ''' ShowLevelAndID, ContainsNode and AdditionalInfo cells, and the approval lock state. Shapes
    ''' are not read here; they arrive later through Add.
    ''' </summary>
    Friend Sub New(ByRef pagArg As Visio.Page, ByRef mapArg As Map)

        'Call the constructor of the PageBase class
        MyBase.New(pagArg, mapArg)
        Class_Initialize_Renamed()

        'Assign the SubClassed and Visio objects
        mpagSource = pagArg
        mobjParentMap = mapArg

        ' The page-sheet setup is skipped during undo and redo, since Visio restores those cells
        ' itself.
        If Not Source.Application.IsUndoingOrRedoing Then
            ' Determine current values for cells/ properties that will be relevant during this session
            Dim bolShowLevelAndId As Boolean = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition",
            "ShowLevelAndID", False))
            'R2.4.2-1990/2671 Always write the cell information since read-write locks can interfere with the equality check
            Dim lngAdditionalInfo As Integer = ProcessNavigatorSupport.ActivityAdditionalInfo
            Dim bolRowWasAdded As Boolean

            ' The saved flag is captured before any cell is written and put back in the Finally
            ' block, so opening a page does not mark the document as modified even when a write
            ' fails.
            Dim bolIsSaved As Boolean = Source.Document.Saved
            ' alter the page sheet to ensure that the Configure option is available
            Try
                Dim lngRowIndex As Integer
                Dim shpCell As Visio.Cell
                Dim strShapeFormula As String
                Dim objPageSheet As Visio.Shape = Source.PageSheet
                ' this step is necessary to ensure that the new row is not added at the end of the section - this can throw subsequent procedures off if the INSERT-ROW row is missing
                If objPageSheet.SectionExists(Visio.VisSectionIndices.visSectionAction, 0) Then
                    lngRowIndex = 0
                    bolRowWasAdded = True
                    Do Until lngRowIndex > objPageSheet.RowCount(Visio.VisSectionIndices.visSectionAction) - 1 Or Not bolRowWasAdded
                        shpCell = objPageSheet.CellsSRC(Visio.VisSectionIndices.visSectionAction, lngRowIndex, Visio.VisCellIndices.visActionMenu)
                        strShapeFormula = UCase(shpCell.Formula)
                        If InStr(1, strShapeFormula, "CONFIGURE...", CompareMethod.Text) > 0 Or InStr(1, strShapeFormula, "OPTIONS...", CompareMethod.Text) > 0 Then
                            bolRowWasAdded = False
                        End If
                        lngRowIndex += 1
                    Loop
                Else ' if the section doesn't exist already it certainly won't contain a configure shape!
                    bolRowWasAdded = True
                End If

                If bolRowWasAdded Then
                    ' The new row is inserted at index 0, and the formulas below always write row
                    ' 0.
                    objPageSheet.AddRow(Visio.VisSectionIndices.visSectionAction, 0, 0)
                End If

                shpCell = objPageSheet.CellsSRC(Visio.VisSectionIndices.visSectionAction, 0, Visio.VisCellIndices.visActionAction)
                ' Maps that cannot run VBA raise a marker event that the add-in handles, while
                ' others run the document's Configure macro.
                If ParentMap.NoVbaSupported Then

                    VisioSupport.SetFormula(shpCell, "=QUEUEMARKEREVENT(""PNCONFIGURE"")", False)

                Else
                    VisioSupport.SetFormula(shpCell, "=RUNADDON(""ThisDocument.Configure"")", False)
                End If
                shpCell = objPageSheet.CellsSRC(Visio.VisSectionIndices.visSectionAction, 0, Visio.VisCellIndices.visActionMenu)
                VisioSupport.SetFormula(shpCell, "=""Options...""", False)
                shpCell = objPageSheet.CellsSRC(Visio.VisSectionIndices.visSectionAction, 0, Visio.VisCellIndices.visActionPrompt)
                VisioSupport.SetFormula(shpCell, "=""Configure Process Navigator""", False)
                objPageSheet = Nothing

                With Source
                    shpCell = VisioSupport.GetOrMakeCustomProperty(.PageSheet, "ShowLevelAndID", True, False)
                    ' Boolean values are written upper-cased, so True becomes "=TRUE".
                    VisioSupport.SetFormula(shpCell, "=" & UCase(CStr(bolShowLevelAndId)), False)
                    shpCell = VisioSupport.GetOrMakeCustomProperty(.PageSheet, "ContainsNode", True, False)
                    ' ContainsNode starts False on every open; Add sets it to True when a node
                    ' shape is added afterwards.
                    VisioSupport.SetFormula(shpCell, "=" & False, False)
                    shpCell = VisioSupport.GetOrMakeCustomProperty(.PageSheet, "AdditionalInfo", True, False)
                    VisioSupport.SetFormula(shpCell, "=" & UCase(CStr(lngAdditionalInfo)), False)

                    ' see if the map has been toggled as awaiting approval
                    LockForApproval(ParentMap.UndergoingApproval)

                End With
            Finally
                Source.Document.Saved = bolIsSaved
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Ensures that the map page reflects the semi-protected apparence of Process Navigator 'read-only' maps. Allows an explicit override.
    ''' </summary>
    ''' <param name="locked">Optional parameter to explicitly set whether true to lock, and false to unconditionally unlock.</param>
    Friend Sub LockForApproval(Optional locked As Boolean = True)
        'Implements the Process Navigator approval locking functionality by checking
        'the current approval and page background status, and applying changes if required
        Dim lay As Visio.Layer
        Dim shpCell As Visio.Cell
        Dim objMaster As Visio.Master

        ' Background pages and pages without a Visio page are left untouched.
        If Source IsNot Nothing AndAlso Not IsBackground Then
            'add the cell
            shpCell = VisioSupport.GetOrMakeCustomProperty(Source.PageSheet, "ApprovalLock", True, False)
            ' Prop.ApprovalLock becomes "=True" or "=False". Every layer formula set below reads
            ' this cell, so changing it later relocks or unlocks the page without rerunning this
            ' method.
            VisioSupport.SetFormula(shpCell, "=" & locked, False)

            ' The master is built in the document only when it is missing, so later calls reuse
            ' it.
            If Not VisioSupport.MasterExists(Source.Document, APPROVAL_LOCK_MASTER, True) Then
                objMaster = CreateApprovalLockMaster()
            Else
                objMaster = Source.Document.Masters(APPROVAL_LOCK_MASTER)
            End If

            If Not VisioSupport.LayerExists(Source.Layers, "Approval Warning") Then
                'if the map is awaiting approval, it will be locked, otherwise it is Process Navigator read-only
                ' note - on master drop (or shape move) the embedded layer Drop code checks for the presence of the Approval lock master
                '               and, if present, applies the layer and lock
                DisabledWindowsCount = DisabledWindowsCount + 1
                ' The master is dropped only when the Approval Warning layer does not exist yet.
                ' The existing comment explains that the drop applies that layer, so later calls
                ' do not drop a second overlay.
                Source.Drop(objMaster, 0, 0)

            End If

            ' For the warning layer, lock is fixed on and print follows its own visibility, while
            ' its visibility follows the lock property. Every other layer's lock follows the lock
            ' property. With locked True the warning shows and prints and every other layer is
            ' locked; with False the warning hides and the layers unlock.
            For intCount As Integer = 1 To Source.Layers.Count
                lay = Source.Layers(intCount)
                If String.Compare(lay.Name, "Approval Warning", True) = 0 Then
                    shpCell = lay.CellsC(Visio.VisCellIndices.visLayerLock)
                    VisioSupport.SetFormula(shpCell, "=GUARD(1)", True)
                    shpCell = lay.CellsC(Visio.VisCellIndices.visLayerPrint)
                    VisioSupport.SetFormula(shpCell, String.Format("=GUARD(Layers.Visible[{0}])", lay.Index), True)
                    shpCell = lay.CellsC(Visio.VisCellIndices.visLayerVisible)
                Else
                    shpCell = lay.CellsC(Visio.VisCellIndices.visLayerLock)
                End If
                VisioSupport.SetFormula(shpCell, "=GUARD(Prop.ApprovalLock)", True)
            Next
            ' Keeps the overlay above shapes added since it was dropped.
            If ApprovalLock IsNot Nothing Then ApprovalLock.BringToFront()
        End If


    End Sub

    ''' <summary>
    ''' Builds the approval overlay master: a translucent white rectangle stretched over the whole
    ''' page with a large warning text shape in the middle, grouped, typed ApprovalLock and placed
    ''' on the Approval Warning layer.
    ''' </summary>
    Private Function CreateApprovalLockMaster() As Visio.Master
        ' not split out within above routine due to variable declaration restraints
        Dim shpCell As Visio.Cell = Nothing
        Dim shpMaster As Visio.Master = Nothing

        shpMaster = VisioSupport.CreateMaster(Source.Document, APPROVAL_LOCK_MASTER, VisioSupport.VisMasterTypes.visTypeMaster, True, "")
        ' The property section is added before the cells that ThePage formulas in the master read.
        shpMaster.PageSheet.AddSection(Visio.VisSectionIndices.visSectionProp)

        ' Default values on the master's page sheet, ContainsNode False and ApprovalLock True,
        ' give the formulas something to read inside the master itself.
        If Not VisioSupport.CellExists(shpMaster.PageSheet, "ContainsNode") Then
            shpCell = VisioSupport.GetOrMakeCustomProperty(shpMaster.PageSheet, "ContainsNode", True, False)
            VisioSupport.SetFormula(shpCell, "=" & False, False)
        End If

        If Not VisioSupport.CellExists(shpMaster.PageSheet, "ApprovalLock") Then
            shpCell = VisioSupport.GetOrMakeCustomProperty(shpMaster.PageSheet, "ApprovalLock", True, False)
            VisioSupport.SetFormula(shpCell, "=" & True, False)
        End If

        ' No line, and a white fill at 50 percent transparency, so the map stays visible under the
        ' overlay.
        Dim shpLockEnforcer As Visio.Shape = shpMaster.DrawRectangle(0, 0, 1, 1)
        shpCell = shpLockEnforcer.CellsSRC(Visio.VisSectionIndices.visSectionFirstComponent, Visio.VisRowIndices.visRowComponent, Visio.VisCellIndices.visCompNoLine)
        VisioSupport.SetFormula(shpCell, "=GUARD(" & True & ")", True)
        shpCell = shpLockEnforcer.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowFill, Visio.VisCellIndices.visFillForegnd)
        VisioSupport.SetFormula(shpCell, "=GUARD(RGB(255,255,255))", True)
        shpCell = shpLockEnforcer.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowFill, Visio.VisCellIndices.visFillForegndTrans)
        VisioSupport.SetFormula(shpCell, "=GUARD(50%)", True)

        ' create two shapes, one to stretch the full width and height of the map page (locked down invisibly), and a text shape in the center warning that the map is locked

        'Group the shape
        Dim shpGroup As Visio.Shape = shpLockEnforcer.Group
        Dim lngMainShapeID As Integer = shpGroup.ID

        'Stretch with map
        shpCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormPinX)
        ' With the pin on its own local pin and the size tied to the page, the group spans the
        ' page from the origin. This is why LockForApproval can drop it at (0, 0).
        VisioSupport.SetFormula(shpCell, "=GUARD(LocPinX)", True)
        shpCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormPinY)
        VisioSupport.SetFormula(shpCell, "=GUARD(LocPinY)", True)
        shpCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormWidth)
        VisioSupport.SetFormula(shpCell, "=GUARD(ThePage!PageWidth)", True)
        shpCell = shpGroup.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormHeight)
        VisioSupport.SetFormula(shpCell, "=GUARD(ThePage!PageHeight)", True)
        ' ShapeType ApprovalLock makes Add store the dropped overlay in the approval lock field.
        If Not VisioSupport.CellExists(shpGroup, "ShapeType") Then
            shpCell = VisioSupport.GetOrMakeCustomProperty(shpGroup, "ShapeType", True, False)
            VisioSupport.SetFormula(shpCell, "=""ApprovalLock""", False)
        End If

        ' The enforcer rectangle takes the group's size through the Sheet.<ID> reference, as the
        ' placeholder's text shape does.
        shpCell = shpLockEnforcer.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormWidth)
        VisioSupport.SetFormula(shpCell, String.Format("=GUARD(Sheet.{0}!Width)", lngMainShapeID), True)
        shpCell = shpLockEnforcer.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormHeight)
        VisioSupport.SetFormula(shpCell, String.Format("=GUARD(Sheet.{0}!Height)", lngMainShapeID), True)

        Dim shpLockWarning As Visio.Shape = shpGroup.DrawRectangle(0, 0, 1, 1)
        shpCell = shpLockWarning.CellsSRC(Visio.VisSectionIndices.visSectionFirstComponent, Visio.VisRowIndices.visRowComponent, Visio.VisCellIndices.visCompNoLine)
        VisioSupport.SetFormula(shpCell, "=GUARD(" & True & ")", True)
        shpCell = shpLockWarning.CellsSRC(Visio.VisSectionIndices.visSectionFirstComponent, Visio.VisRowIndices.visRowComponent, Visio.VisCellIndices.visCompNoFill)
        VisioSupport.SetFormula(shpCell, "=GUARD(" & True & ")", True)
        shpCell = shpLockWarning.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormPinX)
        ' The warning is centred on the page and drawn with neither line nor fill, so only its
        ' text shows.
        VisioSupport.SetFormula(shpCell, "=GUARD(ThePage!PageWidth/2)", True)
        shpCell = shpLockWarning.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormPinY)
        VisioSupport.SetFormula(shpCell, "=GUARD(ThePage!PageHeight/2)", True)
        shpCell = shpLockWarning.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormWidth)
        ' attach the width to the presence of any other shapes (e.g. examine hyperlink circle master, node master and end2endprocess master, for their usage of ThePage!Width-1.6 in)
        VisioSupport.SetFormula(shpCell, "=GUARD(IF(ThePage!Prop.ContainsNode,ThePage!PageWidth-24 mm,ThePage!PageWidth-0.8 in))", True)
        shpCell = shpLockWarning.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormHeight)
        ' On a page 297 mm wide that holds a node, the warning is 273 mm wide; without a node it
        ' is the page width less 0.8 in. The height shrinks by 64 mm or 0.8 in under the same
        ' rule.
        VisioSupport.SetFormula(shpCell, "=GUARD(IF(ThePage!Prop.ContainsNode,ThePage!PageHeight-64 mm,ThePage!PageHeight-0.8 in))", True)

        ' add the text property to the shape
        shpLockWarning.Text = "This map is currently pending approval and cannot be modified."

        ' add the CharSize property to the shape
        shpCell = shpLockWarning.CellsSRC(Visio.VisSectionIndices.visSectionCharacter, 0, Visio.VisCellIndices.visCharacterSize)
        ' Large red text at 85 percent transparency stays readable without hiding the map beneath
        ' it.
        VisioSupport.SetFormula(shpCell, "=GUARD(60 pt)", True)
        ' set the text colour and its transparency
        shpCell = shpLockWarning.CellsSRC(Visio.VisSectionIndices.visSectionCharacter, 0, Visio.VisCellIndices.visCharacterColor)
        VisioSupport.SetFormula(shpCell, "=GUARD(RGB(255,0,0))", True)
        shpCell = shpLockWarning.CellsSRC(Visio.VisSectionIndices.visSectionCharacter, 0, Visio.VisCellIndices.visCharacterColorTrans)
        VisioSupport.SetFormula(shpCell, "=GUARD(85%)", True)

        ' add the shapes to the layer
        VisioSupport.EnsureLayerMembership(shpGroup, "Approval Warning", New VisioSupport.LayerOptions(False, False, False, True, True, True, Nothing, 0))

        ' return the master
        Return shpMaster
    End Function

    Private Sub Class_Terminate_Renamed()
        'Set the collections to Nothing in the class termination code

        mcolComponentErrors = Nothing
        mencDuplicateUniqueIDCheck = Nothing

    End Sub

    Public ReadOnly Property Relationships() As Relationships
        Get
            Return mcolRelationships
        End Get
    End Property

    ''' <summary>
    ''' Clears the cached connection data on every activity and deliverable, so the next read
    ''' rebuilds it. Call it after connectors have changed.
    ''' </summary>
    Public Sub ResetConnectionCache()
        For Each _activity As Activity In Me.Activities
            _activity.ResetInputsOutputs()
        Next
        For Each _deliv As Deliverable In Me.Deliverables
            _deliv.ResetSuppliersCustomers()
        Next
    End Sub

    ''' <summary>
    ''' Inserts Process Navigator META tags into a published HTML page after the last META tag in
    ''' its head. It does nothing when tags are turned off or the file reads back empty.
    ''' </summary>
    Protected Overrides Sub AddPNMetaTags(ByVal strHTMLMapName As String, ByVal lngMetaTagOptions As ProcessNavigatorConstants.enumHTMLMetaTagOptions)
        Dim strPageContent As String
        Dim lngHeadStart As Integer
        Dim lngHeadEnd As Integer
        Dim lngNewContext As Integer
        Dim strHTMLMetaTags As String
        Dim strNewPageContent As String
        Dim strReturn As String = Nothing

        If lngMetaTagOptions <> ProcessNavigatorConstants.enumHTMLMetaTagOptions.trNoPNMetaTags Then
            strPageContent = OpenHTMLFile(strHTMLMapName)
            If strPageContent <> "" Then
                lngHeadStart = FindHeadTagStart(strPageContent)
                lngHeadEnd = FindHeadTagEnd(strPageContent, lngHeadStart)

                ' The insert position comes from FindNewMetaPosition, which works in 1-based
                ' positions, matching the Left, Mid and Right calls below.
                lngNewContext = FindNewMetaPosition(strPageContent, lngHeadStart, lngHeadEnd)
                strHTMLMetaTags = GetPNMetaTagContent(lngMetaTagOptions, strReturn)
                ' With an insert position of 51, the first 50 characters are kept, characters 49
                ' and 50 are checked for a line break, and the rest from character 51 follows the
                ' tags. A line break is added on each side only where none is already there.
                strNewPageContent = Left(strPageContent, lngNewContext - 1)
                strNewPageContent = strNewPageContent & IIf(Mid(strPageContent, lngNewContext - 2, 2) = vbCrLf, "", vbCrLf)
                strNewPageContent = strNewPageContent & strHTMLMetaTags
                strNewPageContent = strNewPageContent & IIf(Mid(strPageContent, lngNewContext, 2) = vbCrLf, "", vbCrLf)
                strNewPageContent = strNewPageContent & Right(strPageContent, Len(strPageContent) - (lngNewContext - 1))

                'R2.21-965 Special case handling for the page title
                If lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsSingleDescription Then
                    ' The single-description form also replaces the page title with the encoded
                    ' node name. The search is case-sensitive, so only a lower-case title tag is
                    ' matched, and a page without a node gets an empty title.
                    Dim sectionStart = strNewPageContent.IndexOf("<title>")
                    Dim sectionEnd = strNewPageContent.IndexOf("</title>")
                    Dim titleContent = "<title>" & strReturn & "</title>"
                    strNewPageContent = strNewPageContent.Substring(0, sectionStart) & titleContent & strNewPageContent.Substring(sectionEnd + Len("</title>"))
                End If

                ' The file is rewritten only on this path, so a page whose content reads back
                ' empty is never touched.
                SaveHTMLFile(strHTMLMapName, strNewPageContent)
            End If
        End If
    End Sub

    Private Function GetHTMLSafeContentString(ByVal strValue As String) As String
        ' HtmlEncode escapes characters such as ampersands, angle brackets and quotes, so names
        ' and values cannot break the CONTENT attribute.
        GetHTMLSafeContentString = System.Net.WebUtility.HtmlEncode(strValue)
    End Function

    ''' <summary>
    ''' Gathers encoded activity names, deliverable names and, depending on the option, visible
    ''' non-empty property values and hyperlink addresses into comma-separated lists. It returns the
    ''' META tags and passes the encoded node name back through strNodeContent.
    ''' </summary>
    Private Function GetPNMetaTagContent(ByVal lngMetaTagOptions As ProcessNavigatorConstants.enumHTMLMetaTagOptions, ByRef strNodeContent As String) As String
        Dim objActivity As Activity
        Dim strActivities As String = Nothing
        Dim objDeliverable As Deliverable
        Dim strDeliverables As String = Nothing
        Dim strProperties As String = Nothing
        Dim objNode As Node
        Dim objProp As [Property]
        Dim objHyperlink As Hyperlink

        ' active objects on the page
        For Each objActivity In Activities
            ' Each list starts as Nothing, which compares equal to an empty string, so names A and
            ' B give "A, B" without a leading comma.
            strActivities = IIf(strActivities <> "", strActivities & ", ", "") & GetHTMLSafeContentString(objActivity.Name)
            ' Properties are gathered for both the with-properties and the single-description
            ' option, but hyperlink addresses only for the single description.
            If lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsWithProperties Or _
                lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsSingleDescription Then
                Dim objProperties As Properties = objActivity.Properties
                For Each objProp In objProperties
                    If objProp.Visible Then
                        If objProp.Value <> "" Then
                            strProperties = IIf(strProperties <> "", strProperties & ", ", "") & GetHTMLSafeContentString(objProp.Value)
                        End If
                    End If
                Next
                ' also collect hyperlinks
                If lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsSingleDescription Then
                    Dim objHyperlinkCollection As Hyperlinks = objActivity.Hyperlinks
                    For Each objHyperlink In objHyperlinkCollection
                        If objHyperlink.Address <> "" Then
                            strProperties = IIf(strProperties <> "", strProperties & ", ", "") & GetHTMLSafeContentString(objHyperlink.Address)
                        End If
                    Next
                End If
            End If
        Next

        ' deliverables on the page (from here in shape name variables will contain concatenated names, shape property variables will contain shape properties, or hyperlinks)
        For Each objDeliverable In Deliverables
            strDeliverables = IIf(strDeliverables <> "", strDeliverables & ", ", "") & GetHTMLSafeContentString(objDeliverable.Name)
            If lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsWithProperties Or _
                lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsSingleDescription Then
                Dim objProperties As Properties = objDeliverable.Properties
                For Each objProp In objProperties
                    If objProp.Visible Then
                        If objProp.Value <> "" Then
                            strProperties = IIf(strProperties <> "", strProperties & ", ", "") & GetHTMLSafeContentString(objProp.Value)
                        End If
                    End If
                Next
                ' also collect hyperlinks
                If lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsSingleDescription Then
                    Dim objHyperlinkCollection As Hyperlinks = objDeliverable.Hyperlinks
                    For Each objHyperlink In objHyperlinkCollection
                        If objHyperlink.Address <> "" Then
                            strProperties = IIf(strProperties <> "", strProperties & ", ", "") & GetHTMLSafeContentString(objHyperlink.Address)
                        End If
                    Next
                End If
            End If
        Next

        objNode = Me.Node
        If objNode IsNot Nothing Then
            ' strNodeContent stays as passed in when the page has no node; AddPNMetaTags passes
            ' Nothing.
            strNodeContent = GetHTMLSafeContentString(objNode.Name)
            If lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsWithProperties Or _
                lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsSingleDescription Then
                Dim objProperties As Properties = objNode.Properties
                For Each objProp In objProperties
                    If objProp.Visible Then
                        If objProp.Value <> "" Then
                            strProperties = IIf(strProperties <> "", strProperties & ", ", "") & GetHTMLSafeContentString(objProp.Value)
                        End If
                    End If
                Next
            End If
        End If
        If lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsSingleDescription Then
            ' The single description joins the three lists with bare commas, so an empty
            ' deliverable list gives two commas in a row.
            GetPNMetaTagContent = "<META NAME=""Description"" CONTENT=""" & strActivities & "," & strDeliverables & "," & strProperties & c_mstrMetaTagEnd
        Else
            ' This form writes Activities, Deliverables and Node tags, and adds a Properties tag
            ' only for the with-properties option.
            GetPNMetaTagContent = "<META NAME=""Activities"" CONTENT=""" & strActivities & """ />" & vbCrLf & _
                "<META NAME=""Deliverables"" CONTENT=""" & strDeliverables & """ />" & vbCrLf & _
                "<META NAME=""Node"" CONTENT=""" & strNodeContent & c_mstrMetaTagEnd
            If lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsWithProperties Then
                GetPNMetaTagContent = GetPNMetaTagContent & vbCrLf & _
                    "<META NAME=""Properties"" CONTENT=""" & strProperties & c_mstrMetaTagEnd
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns True for a shape with a local hyperlink or a Process Navigator map shape. Otherwise
    ''' it returns True only when conversion is requested and the shape's master name starts with
    ''' the hyperlink circle master name. A Nothing shape gives False.
    ''' </summary>
    Protected Friend Overrides Function ShapeUpdateHyperlinks(ByRef shpObj As Renvarex.DataAccess.Entities.Diagram.Shape, blnConvertHyperlinkCircleLinks As Boolean) As Boolean
        If shpObj Is Nothing Then
            Return False
        End If

        Dim strMasterName As String
        Dim bolIsMapAware As Boolean = False

        ' If the shape itself has a local hyperlink, update it
        If IsLocalHyperlink(shpObj) Then
            Return True
        End If

        If VisioSupport.IsPNMapShape(shpObj) Then
            Return True
        End If

        If blnConvertHyperlinkCircleLinks Then
            ' A shape without a master gives an empty name, which never matches the prefix.
            strMasterName = If(shpObj.Master?.Name, "")
            bolIsMapAware = strMasterName.StartsWith("Hyperlink circle 1")
        End If

        Return bolIsMapAware
    End Function

    ''' <summary>
    ''' Returns the 1-based position just after the "&gt;" that closes the last META tag inside the
    ''' head, or the head start when the page has no META tag at all. The search stops at the first
    ''' match found beyond the head end.
    ''' </summary>
    Private Function FindNewMetaPosition(ByVal strHTMLContent As String, ByVal lngHeadStart As Integer, ByVal lngHeadEnd As Integer) As Integer
        Dim lngStartPosition As Integer
        Dim lngReturn As Integer
        Dim bolNoMaps As Boolean
        Dim bolTooFarAway As Boolean

        lngStartPosition = lngHeadStart
        Do Until bolNoMaps Or bolTooFarAway
            lngStartPosition = InStr(lngStartPosition, strHTMLContent, c_mstrMetaTagStart, CompareMethod.Text)

            ' A miss on the first search means no META tag exists; a later miss or a match beyond
            ' the head end ends the search and keeps the last match found inside the head.
            If lngStartPosition = 0 And lngReturn = 0 Then
                bolNoMaps = True
            ElseIf lngStartPosition > 0 And lngStartPosition <= lngHeadEnd Then
                ' The position moves to the last character of the matched tag start, so the next
                ' search begins inside it and cannot find the same tag again.
                lngStartPosition = lngStartPosition + Len(c_mstrMetaTagStart) - 1
                lngReturn = lngStartPosition
            Else
                bolTooFarAway = True
            End If
        Loop
        If bolNoMaps Then
            lngReturn = lngHeadStart
        Else
            ' The ">" closing the last head META tag is searched from there, and the result is the
            ' position after it.
            lngReturn = InStr(lngReturn, strHTMLContent, ">", CompareMethod.Text) + Len(">")
        End If
        FindNewMetaPosition = lngReturn
    End Function

    ''' <summary>
    ''' Sends links page borders, swimlanes, flexilanes and the node to the back before publishing.
    ''' The node is sent first and so ends up in front of the lanes.
    ''' </summary>
    Protected Overrides Sub OrderShapesForHTML()

        'As of R2 5.0, there are 2 special case shape types that need to be at the back of the drawing for effective function:
        '   Flexilanes and Swimlanes - as most other shapes are set to z-order online when hooked up, but ok on embedded or attached
        '   Nodes - in this case, the node is not online although everything else is

        Dim objFlexilanes As New List(Of Guid)
        Dim shpCurrent As Renvarex.DataAccess.Entities.Diagram.Shape = Nothing
        Dim lngCounter As Integer = DataAccessSource.Shapes.Count

        For index = lngCounter To 1 Step -1
            'Evaluate all shapes on the page
            shpCurrent = DataAccessSource.Shapes(index)

            Select Case VisioSupport.GetShapeType(shpCurrent)
                Case "LinksPageBorder", "Swimlane", "Flexilane"
                    ' Shapes are read from the highest index down, so the list starts with the
                    ' highest-indexed lane. Sending them back in that order leaves the
                    ' lowest-indexed lane rearmost, which keeps the lanes' relative order.
                    objFlexilanes.Add(shpCurrent.UniqueID(UniqueIDArgs.visGetShapeID).Value)
                Case "Node"
                    'Node is a special case - put it in the first shape if the list is not empty, otherwise add both
                    ' this mimicks the drawing order of HTML display and looks a bit neater, too
                    If objFlexilanes.Any Then
                        ' Both branches leave the node at the head of the list, since an empty
                        ' list receives it at index 0 as well.
                        objFlexilanes.Insert(0, shpCurrent.UniqueID(UniqueIDArgs.visGetShapeID).Value)
                    Else
                        objFlexilanes.Add(shpCurrent.UniqueID(UniqueIDArgs.visGetShapeID).Value)
                    End If
                Case Else
                    ' other shapes keep their position
            End Select
        Next

        If objFlexilanes.Any Then
            For Each lngShapeID As Guid In objFlexilanes
                Try
                    ' A shape that cannot be moved is reported, and the remaining shapes are still
                    ' sent back.
                    DataAccessSource.Shapes(lngShapeID).SendToBack()
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Could not send to back in OrderShapesForHTML on " & ParentMap.FileName & ":" & Name & ". Publish will continue but shape behaviour might be affected in HTML view.", "Publish to HTML Send to Back Fail.")
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces the collection instead of emptying it, so references obtained earlier still hold
    ''' the old errors.
    ''' </summary>
    Public Sub ClearComponentErrors()
        mcolComponentErrors = New Collection
    End Sub

    ''' <summary>
    ''' Loads properties from the file interface for activities, deliverables and their off-page
    ''' connectors, flexilanes, the swimlane, the node and the links page. E2EPs, hyperlink circles,
    ''' feedback emails, placeholders and relationships are not visited here.
    ''' </summary>
    Friend Overrides Sub LoadPropertiesFromVDX(ByVal objVisioFileInterface As Renvarex.DataAccess.VisioFileInterface.VisioFileInterface)
        Dim objActivity As Activity
        Dim objDeliverable As Deliverable
        Dim objOPC As OffPageConnector

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Activities...", ProcessNavigatorConstants.MessageStatus.trMedium)
        For Each objActivity In Activities
            objActivity.InitialisePropertiesFromSolutionXML(objVisioFileInterface)
        Next
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Deliverables...", ProcessNavigatorConstants.MessageStatus.trMedium)
        For Each objDeliverable In Deliverables
            objDeliverable.InitialisePropertiesFromSolutionXML(objVisioFileInterface)
            objOPC = objDeliverable.InputOffPageConnector
            If Not objOPC Is Nothing Then objOPC.InitialisePropertiesFromSolutionXML(objVisioFileInterface)
            objOPC = objDeliverable.OutputOffPageConnector
            If Not objOPC Is Nothing Then objOPC.InitialisePropertiesFromSolutionXML(objVisioFileInterface)
        Next

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Swimlanes...", ProcessNavigatorConstants.MessageStatus.trMedium)
        Dim objFlexilane As Flexilane
        For Each objFlexilane In Flexilanes
            objFlexilane.InitialisePropertiesFromSolutionXML(objVisioFileInterface)
        Next
        If Me.Swimlane IsNot Nothing Then
            Me.Swimlane.InitialisePropertiesFromSolutionXML(objVisioFileInterface)
        End If

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Node...", ProcessNavigatorConstants.MessageStatus.trMedium)
        If Me.Node IsNot Nothing Then
            Me.Node.InitialisePropertiesFromSolutionXML(objVisioFileInterface)
        End If

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Links Page Border...", ProcessNavigatorConstants.MessageStatus.trMedium)
        If Me.LinksPage IsNot Nothing Then
            Me.LinksPage.InitialisePropertiesFromSolutionXML(objVisioFileInterface)
        End If

    End Sub

    Public Overrides Property UniqueID() As String
        Get
            If Source IsNot Nothing Then
                ' A page-backed page reports its page sheet's GUID and makes one on first read.
                ' Assigning UniqueID then changes only the stored value, which this getter ignores
                ' while the page is attached.
                Return Source.PageSheet.UniqueID(CInt(VisUniqueIDArgs.visGetOrMakeGUID))
            Else
                Return mstrUniqueID
            End If
        End Get
        Set(ByVal value As String)
            mstrUniqueID = value
        End Set
    End Property

    Public Overrides ReadOnly Property GlobalUniqueID() As String
        Get
            Dim strPNFileName As String = mdlMain.GetPNFileName(ParentMap.FullPathAndFileName)
            strPNFileName = strPNFileName.ToUpper
            ' The file part is upper-cased, so two paths that differ only in case give the same
            ' global ID, in the form FILE!<unique ID>.
            Return strPNFileName & "!" & Me.UniqueID
        End Get
    End Property

    ''' <summary>
    ''' Sets the page's placement and routing style cells, runs Visio's automatic layout, and then
    ''' reapplies each shape's positional override on top of it.
    ''' </summary>
    Public Overrides Sub LayoutShapes()
        Dim objPageSheet As Visio.Shape
        Dim shpCell As Visio.Cell
        objPageSheet = Source.PageSheet
        If objPageSheet IsNot Nothing Then
            shpCell = objPageSheet.Cells("PlaceStyle")
            VisioSupport.SetFormula(shpCell, "=" & CStr(2), False)
            shpCell = objPageSheet.Cells("PlaceDepth")
            VisioSupport.SetFormula(shpCell, "=" & CStr(1), False)
            shpCell = objPageSheet.Cells("RouteStyle")
            VisioSupport.SetFormula(shpCell, "=" & CStr(6), False)
        End If
        ' Layout runs even when the page sheet was not available for the style cells.
        Source.Layout()
        'see if any overrides have been set and rectify the layout as appropriate
        Dim intCount As Integer
        For intCount = 1 To Source.Shapes.Count
            Dim objShape As Visio.Shape = Source.Shapes(intCount)
            Try
                ' A shape whose override fails is reported by name, and the remaining shapes are
                ' still processed.
                VisioSupport.ApplyPositionalOverride(objShape)
            Catch
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(objShape.Name & " could not be positioned. It may have been associated with an anchor shape that has now been deleted. Please re-apply the Positional Override settings.", "Auto-layout Fail")
            End Try
        Next


    End Sub

    ''' <summary>
    ''' Returns the level of the map. Defaults to one for a top-level map.
    ''' </summary>
    Public ReadOnly Property Level As Integer
        Get
            Dim intLevel As Integer
            Dim objNode As Node = Node

            ' A page without a node counts as level 1, which IsTopLevel also treats as top level.
            If objNode Is Nothing Then
                intLevel = 1
            Else
                intLevel = objNode.Level
            End If

            Return intLevel
        End Get
    End Property

    ''' <summary>
    ''' Transfers / updates this map page and all its sub-components from this master map page to the target map page.
    ''' </summary>
    ''' <param name="objGeneratedMap">The target map to generate into.</param>
    ''' <remarks>In R2 code, the Map classes are responsible for determining which maps to be transferred to.</remarks>
    Friend Sub OutputTo(ByVal objGeneratedMap As Map)
        Dim objTemplateMapPage As MapPage
        Dim objActivity, objTemplateActivity As Activity
        Dim objDeliverable, objTemplateDeliverable As Deliverable
        Dim objFlexilane As Flexilane
        Dim objTemplateFeedbackEmail As FeedbackEmail
        Dim objHyperlinkCircle As HyperlinkCircle
        Dim objUnknownShape As UnknownShapePlaceholder
        Dim xmlDoc As XmlDocument
        Dim xmlFirstNode As XmlNode

        'Do nothing if the map page is a background page
        If Not IsBackground Then
            ' The target page is found in the generated map by this page's name. The properties
            ' cache is written while elements are copied and turned off afterwards.
            objTemplateMapPage = objGeneratedMap.GetTemplateTargetPage(Name)
            objTemplateMapPage.PropertiesCacheWrite = True

            Dim objTemplateMasters As Visio.Masters = objGeneratedMap.Document.Masters
            ' Each placeholder whose style names a master in the generated map is rebuilt as the
            ' element type that master's ShapeType cell gives, from the placeholder's VDX XML, and
            ' added to this page. Placeholders that match no master stay and are output later as
            ' unknown shapes.
            For Each objUnknownShapePlaceholder As UnknownShapePlaceholder In UnknownShapePlaceholders
                Dim objTemplateMaster As Visio.Master
                For Each objTemplateMaster In objTemplateMasters
                    If objUnknownShapePlaceholder.Style = objTemplateMaster.Name Then

                        Dim shpCell As Visio.Cell = objTemplateMaster.Shapes.Item(1).Cells("Prop.ShapeType")
                        Dim strShapeType As String = shpCell.ResultStr("")

                        xmlDoc = New XmlDocument
                        ' The placeholder's XML is loaded into its own document, and its first
                        ' child is passed to the element constructor.
                        xmlDoc.LoadXml(objUnknownShapePlaceholder(ProcessNavigatorConstants.enumSolutionXMLSaveType.trVDX))

                        xmlFirstNode = xmlDoc.FirstChild

                        ' create the relevant shape based on the xml fragment, add it, then remove the corresponding unknown shape
                        Select Case strShapeType
                            Case "Activity"
                                objTemplateActivity = New Activity(xmlFirstNode, objUnknownShapePlaceholder.ParentMap, objUnknownShapePlaceholder.MapPage)
                                ' The rebuilt elements are added to these collections without a
                                ' key, so lookups by unique ID do not find them.
                                Me.Activities.Add(objTemplateActivity)
                            Case "Deliverable"
                                objTemplateDeliverable = New Deliverable(xmlFirstNode, objUnknownShapePlaceholder.ParentMap, objUnknownShapePlaceholder.MapPage)
                                Me.Deliverables.Add(objTemplateDeliverable)
                            Case "HyperlinkCircle"
                                Dim objnewHyperlinkCircle As New HyperlinkCircle(xmlFirstNode, objUnknownShapePlaceholder.ParentMap, objUnknownShapePlaceholder.MapPage)
                                Me.HyperlinkCircles.Add(objnewHyperlinkCircle)
                            ' A ShapeType matching no case still removes the placeholder below,
                            ' and nothing replaces it.
                            Case c_strFeedbackEmailsTagName, "Feedback E-mails"
                                Dim objnewFeedbackEmail As New FeedbackEmail(xmlFirstNode, objUnknownShapePlaceholder.ParentMap, objUnknownShapePlaceholder.MapPage)
                                Me.FeedbackEmails.Add(objnewFeedbackEmail)
                        End Select
                        ' remove the placeholder
                        Me.UnknownShapePlaceholders.Remove(objUnknownShapePlaceholder.UniqueID)

                        ' Only the first master whose name matches is used for each placeholder.
                        Exit For
                    End If
                Next
            Next

            ' The output order is node, links page, flexilanes, deliverables, activities, unknown
            ' shapes, hyperlink circles and feedback emails. Each element is in its own Try, so
            ' one failure is reported and the rest are still copied.
            Try
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Node", ProcessNavigatorConstants.MessageStatus.trMedium)
                If Me.Node IsNot Nothing Then
                    Me.Node.OutputTo(objTemplateMapPage)
                End If
            Catch objException As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
            End Try

            Try
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Links Page Border", ProcessNavigatorConstants.MessageStatus.trMedium)
                If Me.LinksPage IsNot Nothing Then
                    Me.LinksPage.OutputTo(objTemplateMapPage)
                End If
            Catch objException As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
            End Try

            Try
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Swimlanes", ProcessNavigatorConstants.MessageStatus.trMedium)
                For Each objFlexilane In Flexilanes
                    Try
                        objFlexilane.OutputTo(objTemplateMapPage)
                    Catch objException As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
                    End Try
                Next objFlexilane
            Catch objException As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
            End Try

            Try
                gProcessModel.EventProgress.RaiseDisplayProgressMessage(c_strDeliverablesTagName, ProcessNavigatorConstants.MessageStatus.trMedium)
                For Each objDeliverable In Deliverables
                    Try
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Deliverable: " & objDeliverable.Name, ProcessNavigatorConstants.MessageStatus.trMedium)
                        objDeliverable.OutputTo(objTemplateMapPage)
                    Catch objException As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
                    End Try
                Next objDeliverable
            Catch objException As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
            End Try
            Try
                gProcessModel.EventProgress.RaiseDisplayProgressMessage(c_strActivitiesTagName, ProcessNavigatorConstants.MessageStatus.trMedium)
                For Each objActivity In Activities
                    Try
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Activity: " & objActivity.Name, ProcessNavigatorConstants.MessageStatus.trMedium)
                        objActivity.OutputTo(objTemplateMapPage)
                    Catch objException As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
                    End Try
                Next objActivity
            Catch objException As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
            End Try
            Try
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Unknown Shapes", ProcessNavigatorConstants.MessageStatus.trMedium)
                For Each objUnknownShape In UnknownShapePlaceholders
                    Try
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Unknown Shape: " & objUnknownShape.Name, ProcessNavigatorConstants.MessageStatus.trMedium)
                        objUnknownShape.OutputTo(objTemplateMapPage)
                    Catch objException As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
                    End Try
                Next objUnknownShape
            Catch objException As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
            End Try

            Try
                For Each objHyperlinkCircle In HyperlinkCircles
                    Try
                        objHyperlinkCircle.OutputTo(objTemplateMapPage)
                    Catch objException As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
                    End Try
                Next objHyperlinkCircle
            Catch objException As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
            End Try

            For Each objTemplateFeedbackEmail In FeedbackEmails
                Try
                    objTemplateFeedbackEmail.OutputTo(objTemplateMapPage)
                Catch ex As FeedbackEmailAlreadyExistsException
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage(ex.Message, ProcessNavigatorConstants.MessageStatus.trMedium)
                Catch objException As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("A problem was encountered while creating this shape.", objException)
                End Try
            Next objTemplateFeedbackEmail

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Turning off Property Cache", ProcessNavigatorConstants.MessageStatus.trMedium)
            ' The cache is switched off before layout, so the layout runs against the written
            ' properties.
            objTemplateMapPage.PropertiesCacheWrite = False

            ' lay out the page if any element has no position
            ProcessNavigatorSupport.DoEvents()
            ' Auto-layout runs only when some element of this page has a position that is set but
            ' empty; elements whose position is Nothing do not trigger it. The layout is applied
            ' to the target page.
            If AllElements.Any(Function(e) e.PageX IsNot Nothing AndAlso e.PageY IsNot Nothing AndAlso (e.PageX = "" OrElse e.PageY = "")) Then

                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Auto-Layout", ProcessNavigatorConstants.MessageStatus.trMedium)
                objTemplateMapPage.LayoutShapes()

                gProcessModel.EventProgress.RaiseDisplayProgressMessage("System Events", ProcessNavigatorConstants.MessageStatus.trMedium)
                ProcessNavigatorSupport.DoEvents()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns pseudo-random drop points with X from 1 to 10 and Y from 2 to 6, since the upper
    ''' bound of Next is exclusive.
    ''' </summary>
    Friend ReadOnly Property NextDropPosition() As Drawing.Point
        Get
            If m_Random Is Nothing Then
                ' The fixed seed gives every page the same sequence of points, so the first point
                ' on every new page is the same.
                m_Random = New Random(909)
            End If
            Dim newPosition As Drawing.Point = New Drawing.Point(m_Random.Next(1, 11), m_Random.Next(2, 7))
            Return newPosition
        End Get
    End Property
End Class
