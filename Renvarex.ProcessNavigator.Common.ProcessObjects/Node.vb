' Wraps one process-map node, which is either a Visio group shape or an element read from solution
' XML, and exposes its name, styles, back-button link, approval state and place in the process
' hierarchy. Most members branch on ParentMap.SourceType. XML-sourced nodes answer from private
' fields that the XML constructor fills. Visio-sourced nodes read and write sub-shapes (title bar,
' version bar, four borders, back-button container), which are found by name or else by geometry,
' then renamed so the next lookup goes by name. Activity resolves the drilling activity through
' the back button's hyperlink, and Parent, Level, the orphan checks and the chain and island tests
' build on it. Deliverables on the node's page feed InputNodes and OutputNodes, which PageRank and
' IsProcessChain walk using per-node re-entry guards.
Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.Globalization
Imports Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio

Public Class Node
    Inherits ElementBase
    Implements IEquatable(Of Node)

    Private Const c_strModuleName As String = "clsNode"

#Region "Constants"
    Private Const c_mstrModuleName As String = "clsNode"

    ''' <summary>
    ''' These are the names the node's sub-shapes are looked up by. When a geometric search finds a
    ''' sub-shape, it assigns the matching name, so from then on the cheaper lookup by name
    ''' succeeds.
    ''' </summary>
    Private Const c_mstrBackButtonContainerShapeShapeName As String = "BackButtonContainerShape"
    ''' <summary>
    ''' Friend, so other classes in the assembly can look up the title bar under the same name.
    ''' </summary>
    Friend Const c_mstrTitleBarShapeName As String = "TitleBarShape"
    Private Const c_mstrVersionBarShapeName As String = "VersionBarShape"

    Private Const c_mstrBorderTopShapeName As String = "BorderTopShape"
    Private Const c_mstrBorderRightShapeName As String = "BorderRightShape"
    Private Const c_mstrBorderBottomShapeName As String = "BorderBottomShape"
    Private Const c_mstrBorderLeftShapeName As String = "BorderLeftShape"

    Private Const c_mstrApprovalBarShapeName As String = "ApprovalMessageShape"

    ''' <summary>
    ''' Upgrade parses these strings into System.Version, so they compare field by field as numbers.
    ''' For example, 2.10.0 ranks above 2.9.1 even though it sorts before it as text.
    ''' </summary>
    Private Const c_mstrNodeVersion2_3_1 As String = "2.3.1"
    Private Const c_mstrNodeVersion2_3_2 As String = "2.3.2"
    Private Const c_mstrNodeVersion2_4_0 As String = "2.4.0"
    Private Const c_mstrNodeVersion2_8_1 As String = "2.8.1"
    Private Const c_mstrNodeVersion2_8_2 As String = "2.8.2"
    Private Const c_mstrNodeVersion2_8_3 As String = "2.8.3"
    Private Const c_mstrNodeVersion2_9_0 As String = "2.9.0"
    Private Const c_mstrNodeVersion2_9_1 As String = "2.9.1"
    Private Const c_mstrNodeVersion2_10_0 As String = "2.10.0"
    Private Const c_mstrNodeVersion2_10_1 As String = "2.10.1"
    Private Const c_mstrNodeVersion2_11_0 As String = "2.11.0"
    Private Const c_mstrNodeVersion2_12_0 As String = "2.12.0"
    Private Const c_mstrNodeVersion2_12_1 As String = "2.12.1"
    Private Const c_mstrNodeVersion2_13_0 As String = "2.13.0"
#End Region

    Public Property Aggregated As Boolean = False
    ''' <summary>
    ''' Backing values used only for XML-sourced nodes. The XML constructor fills them, and Name,
    ''' BorderStyle and TextStyle return them when ParentMap.SourceType is trSolutionXML.
    ''' </summary>
    Private mstrBorderStyle As String
    Private mstrName As String
    Private mstrTextStyle As String

    ''' <summary>
    ''' Back-button link for non-Visio maps. Visio maps keep the link on the back-button shape's
    ''' hyperlink instead, and the properties below choose between the two.
    ''' </summary>
    Private mstrBackButtonHyperlinkAddress As String
    Private mstrBackButtonHyperlinkSubAddress As String

    ''' <summary>
    ''' End-to-end state that this class only stores and hands back through its properties.
    ''' </summary>
    Private mbolE2ETraversed As Boolean = False
    Private mE2EShape As Shape
    Private bolE2EInstancedHorizontally As Boolean = False
    ''' <summary>
    ''' Re-entry guards for the recursive PageRank and IsProcessChain walks. Each is set while this
    ''' node's walk is running, so a cycle that leads back here stops instead of recursing without
    ''' end.
    ''' </summary>
    Private mbolInPageRankCalculation As Boolean = False
    Private mbolInProcessChainCheck As Boolean = False
    ''' <summary>
    ''' A value of -1 marks the cached page rank as not yet computed. PageRank fills the cache and
    ''' ResetPageRank restores -1.
    ''' </summary>
    Private mintPageRank As Integer = -1

    ''' <summary>
    ''' Custom-property row names for the computed overall approval flag and its date.
    ''' strApprovalNotNeeded is the authoriser value that counts as approved, alongside the approval
    ''' designator passed in.
    ''' </summary>
    Private Const strOverallApprovalCellName As String = "tr_OverallApproval"
    Private Const strOverallApprovalDateCellName As String = "tr_OverallApprovalDate"
    Private Const strApprovalNotNeeded As String = "Approval Not Needed"

    ''' <summary>
    ''' Two nodes are equal when they share a UniqueID and their maps report the same full path. The
    ''' path test is a case-sensitive string comparison. And evaluates both sides, so objOther and
    ''' both ParentMaps must be non-null.
    ''' </summary>
    Public Overloads Function Equals(objOther As Node) As Boolean Implements IEquatable(Of Node).Equals
        If objOther.UniqueID = Me.UniqueID And objOther.ParentMap.FullPathAndFileName = Me.ParentMap.FullPathAndFileName Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Property Name As String
        Get
            ' XML-sourced maps use the stored name. For Visio maps strName stays Nothing here, so
            ' the shape text is read below.
            Dim strName As String = Nothing
            If Me.ParentMap IsNot Nothing Then
                If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                    strName = mstrName
                End If
            End If
            ' VB's = treats Nothing and "" as equal, so an empty stored name also falls through to
            ' the title bar or source shape text.
            If strName = Nothing Then
                Dim shpTitleBar As Shape = Me.TitleBarShape
                ' A node with no recognisable title bar takes the text of its own group shape.
                If shpTitleBar Is Nothing Then
                    shpTitleBar = Me.Source
                End If
                If shpTitleBar IsNot Nothing Then
                    strName = shpTitleBar.Text
                End If
            End If
            ' Guarantees callers a non-null string even when neither shape exists.
            If strName Is Nothing Then
                strName = ""
            End If

            Return strName
        End Get
        Set
            ' The base name is always updated first. The text then goes either to the field (XML
            ' maps) or to the title bar or source shape (Visio maps).
            MyBase.Name = Value
            If Me.ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                mstrName = Value
            Else
                Dim shpTitleBar As Shape = Me.TitleBarShape
                If shpTitleBar Is Nothing Then
                    shpTitleBar = Me.Source
                End If
                If shpTitleBar IsNot Nothing Then
                    Try
                        shpTitleBar.Text = Value
                    Catch ex As RUNTIME.InteropServices.COMException
                        ' These two COM error codes are reported through the progress event and
                        ' the setter returns normally, so a locked text cell does not abort the
                        ' caller. Every other COM error is rethrown.
                        Select Case ex.ErrorCode
                            Case -2032465766, -2032463809 'The element name cell is read only or locked
                                gProcessModel.EventProgress.RaiseUnanticipatedException(Replace("The %Element name could not be set as it is read only", "%Element", c_strNodeTagName), ex)
                            Case Else
                                Throw ex
                        End Select
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            End If
        End Set
    End Property

    Public Property E2ETraversed As Boolean
        Get
            Return mbolE2ETraversed
        End Get
        Set(value As Boolean)
            mbolE2ETraversed = value
        End Set
    End Property

    Public Property E2EShape As Shape
        Get
            Return mE2EShape
        End Get
        Set(value As Shape)
            mE2EShape = value
        End Set
    End Property

    ''' <summary>
    ''' The parent is the node that contains the activity drilling down to this one. A node that no
    ''' activity reaches is top level and yields Nothing, which Level, IsProcessChain and
    ''' IsProcessIsland use to detect the top.
    ''' </summary>
    Public ReadOnly Property Parent() As Node
        Get
            If Me.Activity IsNot Nothing Then
                Return Me.Activity.ContainingNode
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Resolves the drilling activity without insisting that the activity's own drill-down node is
    ''' this instance.
    ''' </summary>
    Public ReadOnly Property Activity() As Activity
        Get
            Return Me.Activity(False)
        End Get
    End Property

    ''' <summary>
    ''' Finds the activity that drills down to this node. The back button's address names the map
    ''' holding that activity, and the activity itself is matched by name. When the address is empty
    ''' or names this node's own map, the search stays in ParentMap.
    ''' </summary>
    Public ReadOnly Property Activity(ByVal blnCheckLinkBack As Boolean) As Activity
        Get
            Dim objActivity As Activity
            Dim strHyperlinkAddress As String
            Dim blnExternal As Boolean
            Dim PMap As Map
            Dim PNode As Activity = Nothing
            Dim Maps As Maps

            ' Relative back-button addresses are resolved against this map's folder before any
            ' comparison, so a relative and an absolute link to the same file are treated alike.
            strHyperlinkAddress = BackButtonHyperlinkAddress
            If strHyperlinkAddress <> "" Then
                If FileSupport.IsRelativePath(strHyperlinkAddress) Then
                    strHyperlinkAddress = FileSupport.GetFullPathFromRelative(strHyperlinkAddress, ParentMap.Path)
                End If
                ' Full paths are compared without regard to case. Only a different file marks the
                ' link as external.
                If UCase(strHyperlinkAddress) <> UCase(ParentMap.FullPathAndFileName) Then
                    blnExternal = True
                End If
            End If
            If blnExternal Then
                Maps = gProcessModel.Maps
                ' Only maps already loaded are searched. An external map that is not open yields
                ' Nothing rather than being loaded here.
                If Maps.IsLoaded(strHyperlinkAddress) Then
                    PMap = Maps.Item(strHyperlinkAddress)
                Else
                    PMap = Nothing
                End If
                Maps = Nothing
            Else
                PMap = ParentMap
            End If
            If PMap Is Nothing Then
            Else
                ' The first activity whose name equals this node's name, ignoring case, wins.
                ' Later activities with the same name are not considered.
                For Each objActivity In PMap.Activities
                    If UCase(objActivity.Name) = UCase(Name) Then
                        PNode = objActivity
                        Exit For
                    End If
                Next
                PMap = Nothing
            End If
            ' An external match must link back. Its hyperlink, resolved against its own map's
            ' folder, has to point at this node's map file; otherwise the name match is dropped
            ' and Nothing is returned.
            If blnExternal Then
                If PNode Is Nothing Then

                Else
                    strHyperlinkAddress = PNode.HyperlinkAddress
                    If strHyperlinkAddress <> "" Then
                        If FileSupport.IsRelativePath(strHyperlinkAddress) Then
                            strHyperlinkAddress = FileSupport.GetFullPathFromRelative(strHyperlinkAddress, PNode.ParentMap.Path)
                        End If
                        If Not FileSupport.FilesMatch(strHyperlinkAddress, ParentMap.FullPathAndFileName) Then PNode = Nothing
                    Else
                        'No link from related activity to me
                        PNode = Nothing
                    End If
                End If
            End If
            ' With blnCheckLinkBack, the activity's drill-down node must be this very instance by
            ' reference, not merely an equal node.
            If blnCheckLinkBack Then
                If PNode Is Nothing Then

                Else
                    If PNode.Node(False) Is Me Then
                        'We've got it and confirmed that in both directions
                    Else
                        PNode = Nothing
                    End If
                End If
            End If
            Return PNode
        End Get
    End Property

    ''' <summary>
    ''' Collects every hyperlink drill-down activity, across all maps in gProcessModel.Maps, whose
    ''' link targets this node's map and page. Each activity passes two tests in turn: the address
    ''' test first, then the page test.
    ''' </summary>
    Public ReadOnly Property ActivityReusableInstances As System.Collections.ObjectModel.Collection(Of Activity)
        Get
            Dim colReturn As New System.Collections.ObjectModel.Collection(Of Activity)
            Dim strHyperlinkAddress As String
            Dim strHyperlinkSubAddress As String
            Dim blnSameMap As Boolean
            Dim blnSamePage As Boolean
            ' Scans every activity of every map in the model, so the cost grows with the size of
            ' the whole model.
            For Each objMap As Map In gProcessModel.Maps
                For Each objActivity As Activity In objMap.Activities
                    If objActivity.DrillDownBehaviour = ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink Then
                        strHyperlinkAddress = objActivity.HyperlinkAddress
                        strHyperlinkSubAddress = objActivity.HyperlinkSubAddress
                        ' The flags are reset for each activity, so a match on one activity never
                        ' carries into the next.
                        blnSameMap = False
                        blnSamePage = False
                        If strHyperlinkAddress <> "" Then
                            If FileSupport.IsRelativePath(strHyperlinkAddress) Then
                                strHyperlinkAddress = FileSupport.GetFullPathFromRelative(strHyperlinkAddress, objActivity.ParentMap.Path)
                            End If
                            ' Address test: the resolved address must equal this map's path,
                            ' ignoring case. When the address is empty, the activity instead has
                            ' to sit in this same map.
                            If UCase(strHyperlinkAddress) = UCase(Me.ParentMap.FullPathAndFileName) Then blnSameMap = True
                        Else
                            'No link from related activity to me
                            If UCase(Me.ParentMap.FullPathAndFileName) = UCase(objActivity.ParentMap.FullPathAndFileName) Then blnSameMap = True
                        End If
                        If blnSameMap Then
                            If strHyperlinkSubAddress <> "" Then
                                ' Page test: a non-empty sub-address must equal this node's page
                                ' name, ignoring case.
                                If UCase(strHyperlinkSubAddress) = UCase(Me.MapPage.Name) Then blnSamePage = True
                            Else
                                ' With an empty sub-address, the activity passes only when its own
                                ' page is the first page of its map.
                                If objActivity.ParentMap.MapPages.Item(1).UniqueID = objActivity.MapPage.UniqueID Then blnSamePage = True
                            End If
                        End If
                        If blnSamePage Then
                            colReturn.Add(objActivity)
                        End If
                    End If
                Next
            Next
            Return colReturn
        End Get
    End Property

    ''' <summary>
    ''' Uses the node's own HyperlinkAddress without resolving relative paths, and compares it
    ''' case-sensitively. The result is True when there is no address or it equals this map's path;
    ''' otherwise it is whether the named map is loaded.
    ''' </summary>
    Public ReadOnly Property IsActivityMapOpen() As Boolean
        Get
            Dim PMaps As Maps
            Dim blnExternal As Boolean
            Dim strHyperlinkAddress As String

            strHyperlinkAddress = Me.HyperlinkAddress
            If strHyperlinkAddress <> "" Then
                If strHyperlinkAddress <> ParentMap.FullPathAndFileName Then
                    blnExternal = True
                End If
            End If

            If blnExternal Then
                PMaps = gProcessModel.Maps()
                If PMaps.IsLoaded(strHyperlinkAddress) Then
                    IsActivityMapOpen = True
                Else
                    IsActivityMapOpen = False
                End If
                PMaps = Nothing
            Else
                IsActivityMapOpen = True
            End If
        End Get
    End Property
#Region "Called by Main_Renvarex.ProcessNavigator"
    ''' <summary>
    ''' Page inputs and outputs are computed by the node's MapPage; this node only forwards them to
    ''' MissingDeliverables, OutputNodes, InputNodes and PageRank.
    ''' </summary>
    Public ReadOnly Property PageInputs() As Collection
        Get
            Return Me.MapPage.PageInputs
        End Get
    End Property
    Public ReadOnly Property PageOutputs() As Collection
        Get
            Return Me.MapPage.PageOutputs
        End Get
    End Property
    ''' <summary>
    ''' Only a node reached from an activity is checked. Top-level nodes always get an empty
    ''' collection.
    ''' </summary>
    Public ReadOnly Property OrphanInputs() As Collection
        Get
            Dim colReturn As New Collection
            Dim objDeliverable As Deliverable

            If Me.Activity Is Nothing Then
                'OK not an activity. These are not checked
            Else
                For Each objDeliverable In Me.MapPage.Deliverables
                    ' An orphan input has customers but no suppliers, and no parent deliverable
                    ' ties it to the drilling activity.
                    If objDeliverable.Suppliers.Count = 0 Then
                        If objDeliverable.Customers.Count > 0 Then
                            If objDeliverable.Parent Is Nothing Then
                                colReturn.Add(objDeliverable)
                            End If
                        End If
                    End If
                Next
            End If
            Return colReturn
        End Get
    End Property
    Public ReadOnly Property OrphanOutputs() As Collection
        Get
            Dim colReturn As New Collection
            Dim objDeliverable As Deliverable

            If Me.Activity Is Nothing Then
                'OK. Not an Activity
            Else
                For Each objDeliverable In Me.MapPage.Deliverables
                    ' This mirrors OrphanInputs: no customers, at least one supplier, and no
                    ' parent deliverable.
                    If objDeliverable.Customers.Count = 0 Then
                        If objDeliverable.Suppliers.Count > 0 Then
                            'OK I'm an output
                            If objDeliverable.Parent Is Nothing Then
                                colReturn.Add(objDeliverable)
                            End If
                        End If
                    End If
                Next
            End If
            Return colReturn
        End Get
    End Property
    Public ReadOnly Property UnconnectedOrphans() As Collection
        Get
            Dim colReturn As New Collection
            Dim objDeliverable As Deliverable

            ' This is a registry switch under HKCU that defaults to True when absent. When it is
            ' False, no unconnected orphans are reported, so Orphans and ProcessOrphans see none
            ' either.
            Dim blnLookForOrphans As Boolean = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Unconnected Orphans", True))

            If blnLookForOrphans Then
                If Me.Activity Is Nothing Then
                    'OK not an activity
                Else
                    For Each objDeliverable In Me.MapPage.Deliverables
                        ' Matches a deliverable with neither customers nor suppliers and no
                        ' parent, that is, one attached to nothing at all.
                        If objDeliverable.Customers.Count = 0 Then
                            If objDeliverable.Suppliers.Count = 0 Then
                                If objDeliverable.Parent Is Nothing Then
                                    colReturn.Add(objDeliverable)
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            Return colReturn
        End Get
    End Property
    ''' <summary>
    ''' Lists activity inputs that have no counterpart on this node's page; MissingDeliverables does
    ''' the comparison.
    ''' </summary>
    Public ReadOnly Property MissingInputs() As Collection
        Get
            Dim colReturn As Collection = MissingDeliverables(Deliverable.trConnectedStatus.trInput)
            Return colReturn
        End Get
    End Property
    Public ReadOnly Property MissingOutputs() As Collection
        Get
            Dim colReturn As Collection = MissingDeliverables(Deliverable.trConnectedStatus.trOutput)
            Return colReturn
        End Get
    End Property
    ''' <summary>
    ''' Compares the drilling activity's deliverables with the deliverables on this node's page. An
    ''' activity deliverable counts as present when some page deliverable names it as Parent by
    ''' UniqueID. Every activity deliverable not found this way is returned, keyed by its UniqueID.
    ''' </summary>
    Private Function MissingDeliverables(ByVal intDeliverableType As Deliverable.trConnectedStatus) As Collection
        Dim colActivityDeliverables As Collection
        Dim colNodeDeliverables As Collection
        Dim colUnConnectedDeliverables As Collection
        Dim colMissingDeliverables As Collection
        Dim objActivityDeliverable As Deliverable
        Dim blnFound As Boolean

        ' A top-level node has no activity to compare against, so it returns an empty collection.
        If Me.Activity Is Nothing Then
            'Not an Activity
            colMissingDeliverables = New Collection
        Else
            Select Case intDeliverableType
                Case Deliverable.trConnectedStatus.trInput
                    colActivityDeliverables = Me.Activity.Inputs
                    colNodeDeliverables = Me.PageInputs
                Case Deliverable.trConnectedStatus.trOutput
                    colActivityDeliverables = Me.Activity.Outputs
                    colNodeDeliverables = Me.PageOutputs
                ' Any value other than trInput or trOutput is rejected with
                ' ArgumentOutOfRangeException.
                Case Else
                    colActivityDeliverables = New Collection
                    colNodeDeliverables = New Collection

                    Throw New ArgumentOutOfRangeException("", intDeliverableType.ToString, "An invalid argument has been passed to ProcessObjects.Node.MissingDeliverables.")
            End Select
            colUnConnectedDeliverables = Me.MapPage.UnconnectedDeliverables
            colMissingDeliverables = New Collection
            For Each objActivityDeliverable In colActivityDeliverables
                ' Connected page inputs or outputs are tried first. The page's unconnected
                ' deliverables are a second chance, so a child that sits on the page but is not
                ' yet wired still satisfies the activity.
                blnFound = ActivityAndNodeDeliverableMatch(objActivityDeliverable, colNodeDeliverables)
                If Not blnFound Then
                    blnFound = ActivityAndNodeDeliverableMatch(objActivityDeliverable, colUnConnectedDeliverables)
                End If
                If Not blnFound Then
                    ' Keyed by UniqueID so callers can look a missing deliverable up by ID.
                    ' Collection.Add throws ArgumentException if the same key is added twice.
                    colMissingDeliverables.Add(objActivityDeliverable, objActivityDeliverable.UniqueID)
                End If
            Next
        End If

        Return colMissingDeliverables
    End Function
    ''' <summary>
    ''' Does a linear scan of a 1-based VB Collection and stops at the first page deliverable whose
    ''' Parent has the activity deliverable's UniqueID. Page deliverables without a parent are
    ''' skipped. An empty collection returns False without entering the loop.
    ''' </summary>
    Private Function ActivityAndNodeDeliverableMatch(ByVal objActivityDeliverable As Deliverable, ByVal colNodeDeliverables As Collection) As Boolean
        Dim blnFound As Boolean = False
        Dim intCount As Integer = 1
        Dim objNodeDeliverable As Deliverable

        While Not (blnFound OrElse (intCount > colNodeDeliverables.Count))
            objNodeDeliverable = colNodeDeliverables.Item(intCount)
            If objNodeDeliverable.Parent Is Nothing Then
            Else
                If objNodeDeliverable.Parent.UniqueID = objActivityDeliverable.UniqueID Then
                    blnFound = True
                End If
            End If
            intCount += 1
        End While
        Return blnFound
    End Function
    Public Property E2EInstancedHorizontally() As Boolean
        Get
            Return bolE2EInstancedHorizontally
        End Get
        Set(ByVal Value As Boolean)
            bolE2EInstancedHorizontally = Value
        End Set
    End Property

    Public ReadOnly Property Orphans() As Collection
        Get
            ' The three sources cannot overlap. Unconnected orphans have no suppliers and no
            ' customers, orphan inputs have customers only, and orphan outputs have suppliers
            ' only, so no deliverable is added twice.
            Dim colReturn As New Collection
            Dim objDeliverable As Deliverable

            'Always return Unconnected Orphans - Limited to Activity Maps
            For Each objDeliverable In Me.UnconnectedOrphans
                colReturn.Add(objDeliverable)
            Next

            For Each objDeliverable In Me.OrphanInputs
                colReturn.Add(objDeliverable)
            Next

            For Each objDeliverable In Me.OrphanOutputs
                colReturn.Add(objDeliverable)
            Next

            Return colReturn
        End Get
    End Property

    ''' <summary>
    ''' Scans the node's page for the first shape whose shape type is "BackButton". The scan repeats
    ''' on every access, so code that reads BackButton several times in a row walks the page each
    ''' time.
    ''' </summary>
    Public ReadOnly Property BackButton() As Shape
        Get
            Dim shpTemp As Shape = Nothing
            Dim shpShape As Shape = Nothing
            Dim bolFound As Boolean = False
            Dim intPosition As Short

            ' Only Visio-backed nodes have a page of shapes to scan; all others get Nothing.
            If Me.ObjectType = ElementBase.enumObjectType.trVisioShape Then

                With Me.MapPage.Source
                    intPosition = 1
                    While (bolFound = False) And (intPosition <= .Shapes.Count)
                        shpShape = .Shapes(intPosition)
                        If Me.IsBackButton(shpShape) Then
                            bolFound = True
                        End If
                        intPosition += 1S
                    End While
                    ' shpShape holds the last shape examined even when nothing matched, so the
                    ' found flag, not shpShape, decides the result.
                    If bolFound = True Then
                        shpTemp = shpShape
                    End If
                End With
            End If

            Return shpTemp
        End Get
    End Property

    ''' <summary>
    ''' Serialises the node as a Node element. Every child element carries an MR attribute. Its
    ''' value is MatchingReference when one is set; otherwise it is the HTML-encoded map path joined
    ''' to UniqueID with "#", e.g. C:\m\a.vsd#ID7 for UniqueID ID7. The same reference is repeated
    ''' for the Properties wrapper and for each property.
    ''' </summary>
    Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim strResult As New System.Text.StringBuilder

            If Me.MatchingReference IsNot Nothing Then
                strResult.Append(GetXMLElementOpenWithAttributes(c_strNodeTagName, c_strUniqueIDTagName, Me.MatchingReference))
            Else
                strResult.Append(GetXMLElementOpenWithAttributes(c_strNodeTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            If Me.MatchingReference IsNot Nothing Then
                strResult.Append(GetXMLElementWithAttributes(c_strBackButtonHyperlinkAddressTagName, Me.BackButtonHyperlinkAddress, "MR", Me.MatchingReference))
            Else
                strResult.Append(GetXMLElementWithAttributes(c_strBackButtonHyperlinkAddressTagName, Me.BackButtonHyperlinkAddress, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            If Me.MatchingReference IsNot Nothing Then
                strResult.Append(GetXMLElementWithAttributes(c_strBackButtonHyperlinkSubAddressTagName, Me.BackButtonHyperlinkSubAddress, "MR", Me.MatchingReference))
            Else
                strResult.Append(GetXMLElementWithAttributes(c_strBackButtonHyperlinkSubAddressTagName, Me.BackButtonHyperlinkSubAddress, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            If Me.MatchingReference IsNot Nothing Then
                strResult.Append(GetXMLElementWithAttributes(c_strBorderStyleTagName, Me.BorderStyle, "MR", Me.MatchingReference))
            Else
                strResult.Append(GetXMLElementWithAttributes(c_strBorderStyleTagName, Me.BorderStyle, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            ' Level is written only for multi-file catalogues. Computing it walks the activity
            ' hierarchy and can throw CircularityException out of this property.
            If intSolutionXMLSaveType = ProcessNavigatorConstants.enumSolutionXMLSaveType.trMultiFileCatalogue Then
                If Me.MatchingReference IsNot Nothing Then
                    strResult.Append(GetXMLElementWithAttributes(c_strLevelTagName, Me.Level.ToString, "MR", Me.MatchingReference))
                Else
                    strResult.Append(GetXMLElementWithAttributes(c_strLevelTagName, Me.Level.ToString, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
            End If
            If Me.MatchingReference IsNot Nothing Then
                strResult.Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", Me.MatchingReference))
            Else
                strResult.Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            ' Properties are written for every save type at or above trSingleFileCatalogue in the
            ' enum's ordering, and skipped below it.
            If Not intSolutionXMLSaveType < ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                If Me.MatchingReference IsNot Nothing Then
                    strResult.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, Me.MatchingReference))
                Else
                    strResult.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
                For Each prpProperty As [Property] In Me.Properties
                    If Me.MatchingReference IsNot Nothing Then
                        strResult.Append(prpProperty(Me.MatchingReference))
                    Else
                        strResult.Append(prpProperty(HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If
                Next
                strResult.Append(GetXMLElementClose(c_strPropertiesTagName))
            End If
            If Me.MatchingReference IsNot Nothing Then
                strResult.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", Me.MatchingReference))
            Else
                strResult.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            If Me.MatchingReference IsNot Nothing Then
                strResult.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", Me.MatchingReference))
            Else
                strResult.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            If Me.MatchingReference IsNot Nothing Then
                strResult.Append(GetXMLElementWithAttributes(c_strTextStyleTagName, Me.TextStyle, "MR", Me.MatchingReference))
            Else
                strResult.Append(GetXMLElementWithAttributes(c_strTextStyleTagName, Me.TextStyle, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            ' VisioShapeID and UniqueID are written as plain elements without an MR attribute.
            strResult.Append(GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
            strResult.Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))
            If Me.MatchingReference IsNot Nothing Then
                strResult.Append(GetXMLElement(c_strMatchingReference, Me.MatchingReference))
            End If

            strResult.Append(GetXMLElementClose(c_strNodeTagName))
            'Following code sets the approval change properties if required.
            If mdlMain.mblncheckLTA Then
                ' This runs after the XML string is complete, so the approval flags already
                ' written are the values from before this adjustment. The changes affect only the
                ' node's properties, not the returned text.
                If Properties.Contains("IVApprovalChange") And Properties.Contains("IVApprovalDataReplace") Then
                    ' A replacement value of "Approved" resets the pair: the change flag goes
                    ' False and the replacement text is cleared. Any other replacement value marks
                    ' a pending change.
                    If Properties.Item("IVApprovalDataReplace").Value = "Approved" Then
                        Properties.Item("IVApprovalChange", False, False).Value = False
                        Properties.Item("IVApprovalDataReplace", False, False).Value = ""
                    Else
                        Properties.Item("IVApprovalChange", False, False).Value = True
                    End If
                Else
                    ' If either property is missing, both are set: the change flag to True and the
                    ' replacement text to empty.
                    Properties.Item("IVApprovalChange", True, False).Value = True
                    Properties.Item("IVApprovalDataReplace", True, False).Value = ""
                End If
            End If
            Return strResult.ToString
        End Get
    End Property
    ''' <summary>
    ''' Finds the node's back-button container sub-shape, by name first and by size and position
    ''' second.
    ''' </summary>
    Private ReadOnly Property BackButtonContainerShape() As Shape
        Get
            Dim shpResult As Shape = Nothing
            Dim shpShapes As Shapes
            Dim shpChild As Shape
            Dim shpNode As Shape
            Dim intCount As Integer
            Dim bolFound As Boolean = True

            shpNode = Source
            shpShapes = shpNode.Shapes
            Try
                shpResult = shpShapes.Item(c_mstrBackButtonContainerShapeShapeName)
            Catch ex As RUNTIME.InteropServices.COMException
                ' The one COM error code handled here clears bolFound so the geometric search
                ' runs. Any other error is rethrown unchanged.
                Select Case ex.ErrorCode
                    Case -2032465660
                        bolFound = False
                        Exit Try
                End Select
                Throw ex
            Catch ex As System.Exception
                Throw ex
            End Try

            If bolFound Then
            Else
                'Look for the container shape by its size and position
                intCount = 1
                While (bolFound = False) And (intCount <= shpShapes.Count)
                    shpChild = shpShapes.Item(intCount)
                    ' The container is 25 mm wide and 20 mm high, with its pin at its own centre,
                    ' so its lower-left corner sits on the node's local origin: PinX is half its
                    ' width and PinY half its height, i.e. 12.5 mm and 10 mm. Every test is exact
                    ' floating-point equality, so a shape nudged by any amount is not recognised.
                    If shpChild.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visMillimeters) <> 25 Then
                        'This is not our container
                    Else
                        If shpChild.Cells("PinX").Result(Visio.VisUnitCodes.visNoCast) <> 0.5 * shpChild.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                            'This is not our container either
                        Else
                            If shpChild.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visMillimeters) <> 20 Then

                            Else
                                If shpChild.Cells("PinY").Result(Visio.VisUnitCodes.visNoCast) <> 0.5 * shpChild.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) Then

                                Else
                                    bolFound = True
                                    ' Naming it here lets later calls take the direct lookup by
                                    ' name.
                                    shpChild.Name = c_mstrBackButtonContainerShapeShapeName
                                    shpResult = shpChild
                                End If
                            End If
                        End If
                    End If
                    intCount = intCount + 1
                End While
            End If
            If bolFound Then
                Return shpResult
            Else
                Return Nothing
            End If

        End Get
    End Property
    Private ReadOnly Property TitleBarShape() As Shape
        Get
            Dim shpResult As Shape = Nothing
            Dim shpShapes As Shapes
            Dim shpChild As Shape
            Dim shpNode As Shape
            Dim intCount As Integer
            Dim bolFound As Boolean = True

            shpResult = Nothing
            shpNode = Source
            ' A node without a source shape has no title bar, and the final Return yields Nothing.
            If shpNode Is Nothing Then
            Else
                shpShapes = shpNode.Shapes
                Dim bolIsTitle As Boolean
                Try
                    shpResult = shpShapes.Item(c_mstrTitleBarShapeName)
                Catch ex As RUNTIME.InteropServices.COMException
                    Select Case ex.ErrorCode
                        Case -2032465660
                            bolFound = False
                            Exit Try
                    End Select
                    Throw ex
                Catch ex As System.Exception
                    Throw ex
                End Try

                If bolFound Then
                    ' A shape named as the title bar that holds four sub-shapes has the version
                    ' bar's signature. It is given the "Proc Nav Node" text style and unnamed, and
                    ' the geometric search then looks for the real title bar.
                    If shpResult.Shapes.Count = 4 Then

                        'Update Formulae on Shapes to new layout
                        If shpResult.TextStyle <> "Proc Nav Node" Then
                            shpResult.TextStyle = "Proc Nav Node"
                        End If
                        shpResult.Name = ""
                        bolFound = False
                    End If
                End If

                If bolFound Then
                Else
                    'Look for the title bar by its size and position
                    intCount = 1
                    While (bolFound = False) And (intCount <= shpShapes.Count)
                        shpChild = shpShapes.Item(intCount)
                        bolIsTitle = False

                        ' First layout: the title bar spans the full node width with its right and
                        ' top edges flush with the node. For a 100 x 60 mm node and an 18 mm high
                        ' bar, PinX must be exactly 50 mm and PinY 51 mm.
                        If shpChild.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) = shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                            If shpChild.Cells("PinX").Result(Visio.VisUnitCodes.visNoCast) = shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) - 0.5 * shpChild.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                                If shpChild.Cells("PinY").Result(Visio.VisUnitCodes.visNoCast) = shpNode.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) - shpChild.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) / 2 Then
                                    'This is the Title Bar Shape
                                    bolIsTitle = True
                                End If
                            End If
                        Else
                            ' Second layout: the bar is narrower than the node, its pin lies right
                            ' of the node's centre and PinY is exactly 10 mm. This is what the
                            ' 2.3.1 formulas produce: a 100 mm node gives a 75 mm bar at PinX 62.5
                            ' mm.
                            If shpChild.Cells("PinX").Result(Visio.VisUnitCodes.visNoCast) > shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) * 0.5 Then

                                If shpChild.Cells("PinY").Result(Visio.VisUnitCodes.visMillimeters) = 10 Then
                                    bolIsTitle = True
                                End If
                            End If

                        End If
                        ' In either layout the bar must also be wider than tall, lower than the
                        ' node and free of sub-shapes. The sub-shape test is what separates it
                        ' from the version bar, which has four.
                        If bolIsTitle Then
                            If shpChild.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) > shpChild.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                                If shpChild.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) < shpNode.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                                    If shpChild.Shapes.Count = 0 Then
                                        'Found it
                                        bolFound = True
                                        shpChild.Name = c_mstrTitleBarShapeName
                                        shpResult = shpChild
                                    End If
                                End If
                            End If
                        End If
                        intCount += 1
                    End While
                End If
                shpNode = Nothing
                If bolFound Then
                    Return shpResult
                Else
                    Return Nothing
                End If
            End If
            Return shpResult
        End Get
    End Property
    Private ReadOnly Property VersionBarShape() As Shape
        Get
            Dim shpResult As Shape = Nothing
            Dim shpShapes As Shapes
            Dim shpChild As Shape
            Dim shpNode As Shape
            Dim intCount As Integer
            Dim bolFound As Boolean = True

            ' Uses the same two geometric layouts as TitleBarShape; only the sub-shape count,
            ' exactly four, tells the bars apart. Changing either bar's sub-shapes therefore
            ' changes which shape each property finds.
            shpNode = Source
            shpShapes = shpNode.Shapes
            Try
                shpResult = shpShapes.Item(c_mstrVersionBarShapeName)
            Catch ex As RUNTIME.InteropServices.COMException
                Select Case ex.ErrorCode
                    Case -2032465660
                        bolFound = False
                        Exit Try
                End Select
                Throw ex
            Catch ex As System.Exception
                Throw ex
            End Try

            If bolFound Then
            Else
                'Look for the version bar by its size and position
                intCount = 1
                While (bolFound = False) And (intCount <= shpShapes.Count)
                    Dim bolIsSystem As Boolean = False
                    shpChild = shpShapes.Item(intCount)

                    If shpChild.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) = shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                        'OK. This is either the version or revision.
                        If shpChild.Cells("PinX").Result(Visio.VisUnitCodes.visNoCast) = shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) - 0.5 * shpChild.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                            If shpChild.Cells("PinY").Result(Visio.VisUnitCodes.visNoCast) = shpNode.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) - (shpChild.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) / 2) Then
                                bolIsSystem = True
                            End If
                        End If
                    Else
                        If shpChild.Cells("PinX").Result(Visio.VisUnitCodes.visNoCast) > shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) * 0.5 Then

                            If shpChild.Cells("PinY").Result(Visio.VisUnitCodes.visMillimeters) = 10 Then
                                bolIsSystem = True
                            End If
                        End If
                    End If

                    If bolIsSystem Then
                        If shpChild.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) > shpChild.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                            If shpChild.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) < shpNode.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                                If shpChild.Shapes.Count = 4 Then
                                    'Found it
                                    bolFound = True
                                    shpChild.Name = c_mstrVersionBarShapeName
                                    shpResult = shpChild
                                End If
                            End If
                        End If
                    End If

                    intCount += 1
                End While
            End If
            shpNode = Nothing
            shpShapes = Nothing
            shpChild = Nothing

            If bolFound Then
                Return shpResult
            Else
                Return Nothing
            End If

        End Get
    End Property

    ''' <summary>
    ''' The approval bar is found only by name, with no geometric fallback. The handled COM error
    ''' code leads to Nothing; any other error is rethrown.
    ''' </summary>
    Private ReadOnly Property ApprovalBarShape As Shape
        Get
            Dim shpResult As Shape = Nothing
            Dim shpShapes As Shapes
            Dim shpNode As Shape
            Dim bolFound As Boolean = True

            shpNode = Source
            shpShapes = shpNode.Shapes
            Try
                shpResult = shpShapes.Item(c_mstrApprovalBarShapeName)
                Return shpResult
            Catch ex As RUNTIME.InteropServices.COMException
                Select Case ex.ErrorCode
                    Case -2032465660
                        bolFound = False
                        Exit Try
                End Select
                Throw ex
            Catch ex As System.Exception
                Throw ex
            End Try
            Return Nothing
        End Get
    End Property

    Public Property TextStyle() As String
        Get
            ' XML-sourced nodes report the stored style. Visio nodes report the title bar's text
            ' style, or an empty string when no title bar is found.
            If Me.ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                Return Me.mstrTextStyle
            Else
                Dim shpTitleBar As Shape = Me.TitleBarShape
                If shpTitleBar Is Nothing Then
                    Return ""
                Else
                    Return shpTitleBar.TextStyle
                End If
            End If
        End Get
        Set(ByVal value As String)
            ' The setter writes only to the title bar shape and leaves the stored XML value
            ' unchanged. Nothing happens when no title bar is found.
            Dim shpTitleBar As Shape = Me.TitleBarShape
            If shpTitleBar Is Nothing Then
                'No Shape!
            Else
                shpTitleBar.TextStyle = value
            End If
        End Set
    End Property

    Private ReadOnly Property BorderTopShape() As Shape
        Get
            Dim shpResult As Shape = Nothing
            Dim shpShapes As Shapes
            Dim shpChild As Shape
            Dim shpNode As Shape
            Dim intCount As Integer
            Dim bolFound As Boolean = True

            shpNode = Source
            shpShapes = shpNode.Shapes

            Try
                shpResult = shpShapes.Item(c_mstrBorderTopShapeName)
            Catch ex As RUNTIME.InteropServices.COMException
                Select Case ex.ErrorCode
                    Case -2032465660
                        bolFound = False
                        Exit Try
                End Select
                Throw ex
            Catch ex As System.Exception
                Throw ex
            End Try

            If bolFound Then
            Else
                'Look for the border by its size and position
                intCount = 1
                ' The loop stops at the first child that passes all three tests. A border lies
                ' 1.25 mm outside the node edge, so for a node 60 mm high the top border's PinY
                ' must be exactly 61.25 mm.
                While intCount <= shpShapes.Count And Not bolFound
                    shpChild = shpShapes.Item(intCount)
                    'First check it's just above the top of the node
                    If shpChild.Cells("PinY").Result(Visio.VisUnitCodes.visMillimeters) = shpNode.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visMillimeters) + 1.25 Then
                        'The border should be slightly wider than the node
                        If shpChild.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) > shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                            'And centred across the node
                            If shpChild.Cells("PinX").Result(Visio.VisUnitCodes.visNoCast) = shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) * 0.5 Then
                                bolFound = True
                                shpResult = shpChild
                            End If
                        End If
                    End If
                    intCount = intCount + 1
                End While
                If bolFound Then
                    ' Renamed so the next access finds it by name.
                    shpResult.Name = c_mstrBorderTopShapeName
                End If
            End If
            If bolFound Then
                Return shpResult
            Else
                Return Nothing
            End If

        End Get
    End Property

    Private ReadOnly Property BorderRightShape() As Shape
        Get
            Dim shpResult As Shape = Nothing
            Dim shpShapes As Shapes
            Dim shpChild As Shape
            Dim shpNode As Shape
            Dim intCount As Integer
            Dim bolFound As Boolean = True

            shpNode = Source
            shpShapes = shpNode.Shapes

            Try
                shpResult = shpShapes.Item(c_mstrBorderRightShapeName)
            Catch ex As RUNTIME.InteropServices.COMException
                Select Case ex.ErrorCode
                    Case -2032465660
                        bolFound = False
                        Exit Try
                End Select
                Throw ex
            Catch ex As System.Exception
                Throw ex
            End Try

            If bolFound Then
            Else
                'Look for the border by its size and position
                intCount = 1
                ' For a node 100 mm wide, the right border's PinX must be exactly 101.25 mm. It
                ' must also be taller than the node and centred on half the node's height.
                While intCount <= shpShapes.Count And Not bolFound
                    shpChild = shpShapes.Item(intCount)
                    'First check it's just right of the node
                    If shpChild.Cells("PinX").Result(Visio.VisUnitCodes.visMillimeters) = shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visMillimeters) + 1.25 Then
                        'The border should be slightly taller than the node
                        If shpChild.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) > shpNode.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                            'And centred up the node
                            If shpChild.Cells("PinY").Result(Visio.VisUnitCodes.visNoCast) = shpNode.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) * 0.5 Then
                                bolFound = True
                                shpResult = shpChild
                            End If
                        End If
                    End If
                    intCount = intCount + 1
                End While
                If bolFound Then
                    shpResult.Name = c_mstrBorderRightShapeName
                End If
            End If
            If bolFound Then
                Return shpResult
            Else
                Return Nothing
            End If

        End Get
    End Property

    Private ReadOnly Property BorderBottomShape() As Shape
        Get
            Dim shpResult As Shape = Nothing
            Dim shpShapes As Shapes
            Dim shpChild As Shape
            Dim shpNode As Shape
            Dim intCount As Integer
            Dim bolFound As Boolean = True

            shpNode = Source
            shpShapes = shpNode.Shapes

            Try
                shpResult = shpShapes.Item(c_mstrBorderBottomShapeName)
            Catch ex As RUNTIME.InteropServices.COMException
                Select Case ex.ErrorCode
                    Case -2032465660
                        bolFound = False
                        Exit Try
                End Select
                Throw ex
            Catch ex As System.Exception
                Throw ex
            End Try

            If bolFound Then
            Else
                'Look for the border by its size and position
                intCount = 1
                ' The bottom border's PinY is fixed at -1.25 mm whatever the node's size, because
                ' the node's local origin is its bottom edge.
                While intCount <= shpShapes.Count And Not bolFound
                    shpChild = shpShapes.Item(intCount)
                    'First check it's just below the bottom of the node
                    If shpChild.Cells("PinY").Result(Visio.VisUnitCodes.visMillimeters) = -1.25 Then
                        'The border should be slightly wider than the node
                        If shpChild.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) > shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                            'And centred across the node
                            If shpChild.Cells("PinX").Result(Visio.VisUnitCodes.visNoCast) = shpNode.Cells(c_strWidthTagName).Result(Visio.VisUnitCodes.visNoCast) * 0.5 Then
                                bolFound = True
                                shpResult = shpChild
                            End If
                        End If
                    End If
                    intCount = intCount + 1
                End While
                If bolFound Then
                    shpResult.Name = c_mstrBorderBottomShapeName
                End If
            End If
            If bolFound Then
                Return shpResult
            Else
                Return Nothing
            End If

        End Get
    End Property
    Private ReadOnly Property BorderLeftShape() As Shape
        Get
            Dim shpResult As Shape = Nothing
            Dim shpShapes As Shapes
            Dim shpChild As Shape
            Dim shpNode As Shape
            Dim intCount As Integer
            Dim bolFound As Boolean = True
            Dim sngX As Double
            Dim sngXComparator As Double

            shpNode = Source
            shpShapes = shpNode.Shapes

            Try
                shpResult = shpShapes.Item(c_mstrBorderLeftShapeName)
            Catch ex As RUNTIME.InteropServices.COMException
                Select Case ex.ErrorCode
                    Case -2032465660
                        bolFound = False
                        Exit Try
                End Select
                Throw ex
            Catch ex As System.Exception
                Throw ex
            End Try

            If bolFound Then
            Else
                'Look for the border by its size and position
                intCount = 1
                While intCount <= shpShapes.Count And Not bolFound
                    shpChild = shpShapes.Item(intCount)
                    'First check it's just left of the node
                    sngXComparator = -1.25
                    ' Only this border rounds PinX to four decimals before comparing, so a PinX of
                    ' -1.2500001 mm still matches. The other borders compare unrounded values.
                    sngX = Math.Round(shpChild.Cells("PinX").Result(Visio.VisUnitCodes.visMillimeters), 4)
                    If sngX = sngXComparator Then
                        'The border should be slightly taller than the node
                        If shpChild.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) > shpNode.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) Then
                            'And centred up the node
                            If shpChild.Cells("PinY").Result(Visio.VisUnitCodes.visNoCast) = shpNode.Cells(c_strHeightTagName).Result(Visio.VisUnitCodes.visNoCast) * 0.5 Then
                                bolFound = True
                                shpResult = shpChild
                            End If
                        End If
                    End If
                    intCount = intCount + 1
                End While
                If bolFound Then
                    shpResult.Name = c_mstrBorderLeftShapeName
                End If
            End If
            If bolFound Then
                Return shpResult
            Else
                Return Nothing
            End If

        End Get
    End Property

    Public Property BorderStyle() As String
        Get

            Dim shpNodeBorder As Shape
            Dim strNodeBorder As String = Nothing

            Dim strComparator As String
            Dim bolSameStyle As Boolean

            ' XML-sourced nodes return the stored style unchanged.
            If Me.ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                Return Me.mstrBorderStyle
            Else
                shpNodeBorder = Me.BorderTopShape
                If shpNodeBorder Is Nothing Then
                Else
                    strNodeBorder = shpNodeBorder.FillStyle
                End If
                ' Walks top, right, bottom and left, comparing each present border's fill style
                ' with the last style read. bolSameStyle is set at the first difference, and the
                ' getter then returns an empty string. Missing borders are skipped and leave the
                ' previous style as the comparator. Thick, Thick, Thin, Thick returns ""; four
                ' Thick borders return "Thick"; no borders at all return Nothing.
                strComparator = strNodeBorder

                shpNodeBorder = Me.BorderRightShape
                If shpNodeBorder Is Nothing Then
                Else
                    strNodeBorder = shpNodeBorder.FillStyle
                    If strNodeBorder = strComparator Then
                    Else
                        bolSameStyle = True
                    End If
                End If

                If bolSameStyle Then
                Else
                    strComparator = strNodeBorder

                    shpNodeBorder = Me.BorderBottomShape
                    If shpNodeBorder Is Nothing Then
                    Else
                        strNodeBorder = shpNodeBorder.FillStyle
                        If strNodeBorder = strComparator Then
                        Else
                            bolSameStyle = True
                        End If
                    End If
                End If

                If bolSameStyle Then
                Else
                    strComparator = strNodeBorder

                    shpNodeBorder = Me.BorderLeftShape
                    If shpNodeBorder Is Nothing Then
                    Else
                        strNodeBorder = shpNodeBorder.FillStyle
                        If strNodeBorder = strComparator Then
                        Else
                            bolSameStyle = True
                        End If
                    End If
                End If

                shpNodeBorder = Nothing

                If bolSameStyle Then
                    Return ""
                Else
                    Return strNodeBorder
                End If
            End If
        End Get
        Set(ByVal value As String)
            ' Applies the same fill style to each border that can be found, and skips absent
            ' borders silently.
            Dim shpNodeBorder As Shape
            shpNodeBorder = Me.BorderTopShape
            If shpNodeBorder Is Nothing Then
            Else
                shpNodeBorder.FillStyle = value
            End If

            shpNodeBorder = Me.BorderRightShape
            If shpNodeBorder Is Nothing Then
            Else
                shpNodeBorder.FillStyle = value
            End If

            shpNodeBorder = Me.BorderBottomShape
            If shpNodeBorder Is Nothing Then
            Else
                shpNodeBorder.FillStyle = value
            End If

            shpNodeBorder = Me.BorderLeftShape
            If shpNodeBorder Is Nothing Then
            Else
                shpNodeBorder.FillStyle = value
            End If
            shpNodeBorder = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Creates an in-memory node holding only its UniqueID and a new Properties collection bound to
    ''' it.
    ''' </summary>
    Friend Sub New(ByVal strUniqueID As String, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)
        MyBase.New(objContainingMapPage)

        Me.UniqueID = strUniqueID
        mobjProperties = New Properties(Me)
    End Sub

    ''' <summary>
    ''' Reads optional child elements of the XML node. A missing element leaves its field Nothing,
    ''' which the getters above treat as empty.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeNode As Xml.XmlNode, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage)
        ' use the parent constructor
        MyBase.New(xmlnodeNode, objContainingMapPage)

        Dim xmlnodeChild As Xml.XmlNode

        ' XPath needs a prefix bound to the document's namespace. The "visio" prefix is mapped to
        ' the namespace the node element itself uses, so paths built with that prefix resolve
        ' against the node's own children.
        Dim xmlnsNamespaceManager As Xml.XmlNamespaceManager = New Xml.XmlNamespaceManager(xmlnodeNode.OwnerDocument.NameTable)
        xmlnsNamespaceManager.AddNamespace("visio", xmlnodeNode.NamespaceURI)
        Dim VisioFileInterface As Renvarex.DataAccess.VisioFileInterface.VisioFileInterface = ParentMap.VisioFileInterface
        xmlnodeChild = xmlnodeNode.SelectSingleNode(UseVisioXMLNamespace(c_strBackButtonHyperlinkAddressTagName), xmlnsNamespaceManager)
        If xmlnodeChild Is Nothing Then
            'do nothing
        Else
            mstrBackButtonHyperlinkAddress = VisioFileInterface.XmlDecodeString(xmlnodeChild.InnerText)
        End If
        xmlnodeChild = xmlnodeNode.SelectSingleNode(UseVisioXMLNamespace(c_strBackButtonHyperlinkSubAddressTagName), xmlnsNamespaceManager)
        If xmlnodeChild Is Nothing Then
            'do nothing
        Else
            mstrBackButtonHyperlinkSubAddress = VisioFileInterface.XmlDecodeString(xmlnodeChild.InnerText)
        End If
        xmlnodeChild = xmlnodeNode.SelectSingleNode(UseVisioXMLNamespace(c_strBorderStyleTagName), xmlnsNamespaceManager)
        If xmlnodeChild Is Nothing Then
            'do nothing
        Else
            mstrBorderStyle = VisioFileInterface.XmlDecodeString(xmlnodeChild.InnerText)
        End If
        xmlnodeChild = xmlnodeNode.SelectSingleNode(UseVisioXMLNamespace(c_strNameTagName), xmlnsNamespaceManager)
        If xmlnodeChild Is Nothing Then
            'do nothing
        Else
            mstrName = VisioFileInterface.XmlDecodeString(xmlnodeChild.InnerText)
        End If
        xmlnodeChild = xmlnodeNode.SelectSingleNode(UseVisioXMLNamespace(c_strTextStyleTagName), xmlnsNamespaceManager)
        If xmlnodeChild Is Nothing Then
            'do nothing
        Else
            mstrTextStyle = VisioFileInterface.XmlDecodeString(xmlnodeChild.InnerText)
        End If
        ' A node read without a style falls back to the node tag name. OutputTo later passes that
        ' style to CreateNode.
        If Me.Style Is Nothing Then Me.Style = c_strNodeTagName
        VisioFileInterface = Nothing
    End Sub

    ''' <summary>
    ''' With blnEnableUpgrade False, the shape is wrapped as it is. With True, the upgrade chain may
    ''' rewrite its formulas and its ShapeVersion property during construction.
    ''' </summary>
    Friend Sub New(ByRef shpArg As Shape, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage, blnEnableUpgrade As Boolean)
        MyBase.New(shpArg, objContainingMapPage)
        If blnEnableUpgrade Then Me.Upgrade()
    End Sub

    Friend Sub New(ByRef shpArg As Shape, ByRef objParentMap As Map)
        MyBase.New(shpArg, objParentMap)
    End Sub
    Friend Sub New(ByRef shpArg As Shape)
        MyBase.New(shpArg)
    End Sub
    Public Sub Show()
        With Me.MapPage
            .Show(True)
        End With
    End Sub
    ''' <summary>
    ''' Copies each parent deliverable's InternalStatus onto the child deliverables on this node's
    ''' page, writing only where the two differ. Deliverables without a parent are left alone.
    ''' </summary>
    Public Sub RefreshDeliverableAttributes()
        Dim objDeliverable As Deliverable
        Dim objParent As Deliverable

        For Each objDeliverable In Me.MapPage.Deliverables
            objParent = objDeliverable.Parent
            If objParent Is Nothing Then
            Else
                If objParent.InternalStatus = objDeliverable.InternalStatus Then
                    'OK
                Else
                    objDeliverable.InternalStatus = objParent.InternalStatus
                End If
            End If
        Next
    End Sub
    Public Sub ProcessOrphans()
        Dim objDeliverable As Deliverable
        Dim intCounter As Short
        Dim shpShape As Shape

        ' With the "Delete Orphans" registry value True (default False), orphans are deleted from
        ' the page; otherwise they are only flagged.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Delete Orphans", False)) = True Then
            ' Unconnected orphans have no links to undo, so their shapes are deleted directly.
            For Each objDeliverable In Me.UnconnectedOrphans
                shpShape = objDeliverable.Source
                VisioSupport.DeleteShape(shpShape)
                shpShape = Nothing
            Next

            For Each objDeliverable In Me.OrphanInputs
                ' Connections are removed from the last index down, so removing one does not shift
                ' the indexes still to be visited.
                For intCounter = CShort(objDeliverable.Customers.Count) To 1 Step -1
                    objDeliverable.DisconnectCustomer(objDeliverable.Customers(intCounter))
                Next
                shpShape = objDeliverable.Source
                VisioSupport.DeleteShape(shpShape)
                shpShape = Nothing
            Next

            For Each objDeliverable In Me.OrphanOutputs
                For intCounter = CShort(objDeliverable.Suppliers.Count) To 1 Step -1
                    objDeliverable.DisconnectSupplier(objDeliverable.Suppliers(intCounter))
                Next
                shpShape = objDeliverable.Source
                VisioSupport.DeleteShape(shpShape)
                shpShape = Nothing
            Next
        Else
            'Mark Orphan as Orphan
            'Default status is parent
            For Each objDeliverable In Me.Orphans
                ' Each orphan is flagged and its Parent property text cleared, so no parent
                ' reference remains on it.
                objDeliverable.Orphan = True
                objDeliverable.Properties.Item("Parent").Value = ""
            Next

        End If
    End Sub
    ''' <summary>
    ''' Drops a new deliverable on this node's page at (sngX, sngY). It uses the parent
    ''' deliverable's master when a parent is given and the default Deliverable master otherwise,
    ''' and a child also copies the parent's status and size.
    ''' </summary>
    Public Sub AddDeliverable(ByVal strName As String, ByVal sngX As Single, ByVal sngY As Single, ByVal strType As String, Optional ByRef objParent As Deliverable = Nothing)
        Dim objDeliverable As Deliverable
        Dim shpShape As Shape
        Dim strMasterName As String
        Dim pinParent As Shape
        Dim pinChild As Shape
        Dim pinParentWidth As Cell
        Dim pinChildWidth As Cell
        Dim pinParentHeight As Cell
        Dim pinChildHeight As Cell
        Dim pinStub As [Property]

        If objParent Is Nothing Then
            'Drop Default Deliverable
        Else
            'Drop Specific Master of parent
            pinParent = objParent.Source
            strMasterName = pinParent.Master.Name
            shpShape = VisioSupport.DropShape(Me.MapPage.Source, ProcessNavigatorSupport.StencilFileName, strMasterName, sngX, sngY)

            ' The page's deliverable collection may not know the newly dropped shape yet. Indexing
            ' it then throws ArgumentException, so the shape is added to the page and the lookup
            ' is repeated.
            Try
                objDeliverable = MapPage.Deliverables(shpShape.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID))
            Catch ex As ArgumentException
                MapPage.Add(shpShape)
                objDeliverable = Nothing
                objDeliverable = MapPage.Deliverables(shpShape.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID))
            Catch ex As Exception
                Throw ex
            End Try
            'Match the Deliverable Status of the parent
            objDeliverable.InternalStatus = objParent.InternalStatus
            pinParent = Nothing
        End If

        If objParent Is Nothing Then
            'Drop Default Deliverable
            shpShape = VisioSupport.DropShape(Me.MapPage.Source, ProcessNavigatorSupport.StencilFileName, c_strDeliverableTagName, sngX, sngY)

            Try
                objDeliverable = MapPage.Deliverables(shpShape.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID))
            Catch ex As ArgumentException
                MapPage.Add(shpShape)
                objDeliverable = Nothing
                objDeliverable = MapPage.Deliverables(shpShape.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID))
            Catch ex As Exception
                Throw ex
            End Try
        Else
            'Drop Specific Master of parent

        End If

        ' With the "Child Of" registry value True (default False), the name is prefixed, e.g.
        ' "Invoice" becomes "Child of Invoice".
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Child Of", False)) = True Then
            objDeliverable.Name = "Child of " & strName
        Else
            objDeliverable.Name = strName
        End If

        If objParent Is Nothing Then
        Else
            objDeliverable.Parent = objParent
            pinParent = objParent.Source
            pinChild = objDeliverable.Source
            pinParentWidth = pinParent.Cells(c_strWidthTagName)
            pinChildWidth = pinChild.Cells(c_strWidthTagName)
            If pinParentWidth Is Nothing Or pinChildWidth Is Nothing Then
            Else
                ' Copying the parent's width and height formulas makes the child follow the
                ' parent's size. The null tests use Or, so both cells are read before the test is
                ' decided.
                VisioSupport.SetFormula(pinChildWidth, pinParentWidth.Formula, False)
            End If
            pinParentWidth = Nothing
            pinChildWidth = Nothing

            pinParentHeight = pinParent.Cells(c_strHeightTagName)
            pinChildHeight = pinChild.Cells(c_strHeightTagName)
            If pinParentHeight Is Nothing Or pinChildHeight Is Nothing Then
            Else
                VisioSupport.SetFormula(pinChildHeight, pinParentHeight.Formula, False)
            End If
            pinChild = Nothing
            pinParent = Nothing
        End If
        ' The deliverable type property is hidden and set through GetValidCustomPropertyValue
        ' rather than taken raw from strType.
        pinStub = objDeliverable.Properties.Item("DeliverableType")
        pinStub.Visible = False
        pinStub.Value = GetValidCustomPropertyValue(strType)
        pinStub = Nothing
    End Sub

    ''' <summary>
    ''' Drops and tags a back-button shape only when the page has none, but always sets the
    ''' hyperlink, so a second call simply retargets the existing button.
    ''' </summary>
    Public Sub AddBackButton(ByVal sngX As Single, ByVal sngY As Single, ByVal strHyperlinkAddress As String, ByVal strHyperlinkSubAddress As String)
        If Me.BackButton Is Nothing Then

            Dim shpShape As Shape
            Dim shpParent As Page
            Dim cellPosition As Cell

            shpParent = Me.MapPage.Source
            With Me.MapPage
                .DisabledWindowsCount += 1
                shpShape = VisioSupport.DropShape(shpParent, ProcessNavigatorSupport.StencilFileName, "Hyperlink circle 1", sngX, sngY)
                With shpShape
                    cellPosition = .Cells("PinX")
                    ' Pins are frozen at the dropped position by wrapping their current results in
                    ' GUARD, and the size is guarded at 15 mm. GUARD stops user actions in Visio
                    ' from replacing these formulas.
                    VisioSupport.SetFormula(cellPosition, "=GUARD(" & cellPosition.ResultStr(0) & ")", False)
                    cellPosition = .Cells("PinY")
                    VisioSupport.SetFormula(cellPosition, "=GUARD(" & cellPosition.ResultStr(0) & ")", False)
                    cellPosition = .Cells(c_strWidthTagName)
                    VisioSupport.SetFormula(cellPosition, "=GUARD(15 mm)", False)
                    cellPosition = .Cells(c_strHeightTagName)
                    VisioSupport.SetFormula(cellPosition, "=GUARD(15 mm)", False)
                End With
            End With
            ' The shape type tag is what IsBackButton, and through it BackButton, looks for.
            VisioSupport.AddShapeType(shpShape, "BackButton")
        End If
        SetBackButtonHyperLink(strHyperlinkAddress, strHyperlinkSubAddress)
        Source.Application.ActiveWindow.DeselectAll()
    End Sub

    Private Function IsBackButton(ByRef shpObj As Shape) As Boolean
        Dim bolReturn As Boolean = False

        Select Case VisioSupport.GetShapeType(shpObj)
            Case "BackButton"
                bolReturn = True
        End Select
        Return bolReturn
    End Function

    Public Property BackButtonHyperlinkAddress() As String
        Get
            Dim shpButton As Shape
            Dim hprHyperlink As Visio.Hyperlink
            Dim strHyperlinkAddress As String = Nothing

            ' Visio maps read the live hyperlink of the back-button shape. Other maps use the
            ' stored field, falling back to the ExternalFileName property for older map versions.
            If Me.ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                shpButton = Me.BackButton
                If shpButton Is Nothing Then
                Else

                    hprHyperlink = VisioSupport.GetHyperlinkObject(shpButton)
                    If hprHyperlink Is Nothing Then
                    Else
                        strHyperlinkAddress = hprHyperlink.Address
                    End If
                End If
            Else
                strHyperlinkAddress = Me.mstrBackButtonHyperlinkAddress
                If strHyperlinkAddress = "" Then
                    'look for Node Linking information from 4-0 format
                    If Me.ParentMap.Version < "4" Then
                        strHyperlinkAddress = VisioSupport.GetAmendedStringValue(Me.Properties.Item("ExternalFileName").Value)
                    End If
                End If
            End If
            Return strHyperlinkAddress
        End Get
        Set(ByVal value As String)
            ' On a Visio map with no back button the setter does nothing. Otherwise AddHyperlink
            ' runs before the address is written.
            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                If Me.BackButton Is Nothing Then
                Else
                    With Me.BackButton
                        .AddHyperlink()
                        .Hyperlink.Address = value
                    End With
                End If
            Else
                Me.mstrBackButtonHyperlinkAddress = value
            End If
        End Set
    End Property


    Public Property BackButtonHyperlinkSubAddress() As String
        Get

            Dim bolFound As Boolean = True
            Dim strHyperlinkSubAddress As String = Nothing
            Dim shpBackButton As Shape
            Dim hprHyperlink As Visio.Hyperlink

            If Me.ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                shpBackButton = Me.BackButton

                If shpBackButton Is Nothing Then
                Else
                    hprHyperlink = VisioSupport.GetHyperlinkObject(shpBackButton)

                    If hprHyperlink Is Nothing Then
                    Else
                        strHyperlinkSubAddress = hprHyperlink.SubAddress
                    End If
                End If
            Else
                strHyperlinkSubAddress = Me.mstrBackButtonHyperlinkSubAddress
            End If
            Return strHyperlinkSubAddress
        End Get
        Set(ByVal value As String)
            ' Follows the same pattern as the address setter. Each Me.BackButton access rescans
            ' the page.
            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                If Me.BackButton Is Nothing Then
                Else
                    Me.BackButton.AddHyperlink()
                    Me.BackButton.Hyperlink.SubAddress = value
                End If
            Else
                Me.mstrBackButtonHyperlinkSubAddress = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The page must already hold a back button, which AddBackButton ensures before calling this.
    ''' Each Me.BackButton reference rescans the page.
    ''' </summary>
    Private Sub SetBackButtonHyperLink(ByVal strAddress As String, ByVal strSubAddress As String)
        Dim bolIsExternal As Boolean

        ' A link to this node's own map file is internal: the address is cleared and only the
        ' sub-address, which names the page, is kept.
        If FileSupport.FilesMatch(strAddress, Me.ParentMap.FullPathAndFileName) Then
        Else
            bolIsExternal = True
        End If

        Me.BackButton.AddHyperlink()
        With Me.BackButton
            If bolIsExternal Then
                .Hyperlink.Address = strAddress
                If Me.Activity Is Nothing Then

                Else
                    ' When the drilling activity links here with a relative path, the back link is
                    ' rewritten in the same style. The target is split into folder and file name,
                    ' then made relative to this map's folder.
                    If FileSupport.IsRelativePath(Me.Activity.HyperlinkAddress) Then
                        Dim strPath As String = Me.ParentMap.Path
                        Dim strFolder As String = strAddress
                        Dim strFileName As String = Nothing
                        If Not FileSupport.IsFolder(strFolder) Then
                            strFileName = FileSupport.GetFileName(strFolder)
                            ' Remove cuts at the first occurrence of the file name in the path, so
                            ' the folder is everything before it.
                            strFolder = strFolder.Remove(strFolder.IndexOf(strFileName))
                        End If
                        .Hyperlink.Address = FileSupport.GetRelativePath(strPath, strFolder, strFileName)
                    End If
                End If
            Else
                .Hyperlink.Address = ""
            End If
            .Hyperlink.SubAddress = strSubAddress
        End With
        ' A double-click on the button then goes to the linked page.
        VisioSupport.SetDoubleClickActionGotoPage(Me.BackButton)
    End Sub

    Public Overrides Sub Upgrade()

        ' Only shapes recognised as Renvarex shapes are upgraded; all others are left untouched.
        If VisioSupport.IsRenvarexShape(Me.Source) Then
            Dim vsn2_3_1 As System.Version
            Dim vsn2_3_2 As Version
            Dim vsn2_4_0 As Version
            Dim vsn2_8_1 As Version
            Dim vsn2_8_2 As Version
            Dim vsn2_8_3 As Version
            Dim vsn2_9_0 As Version
            Dim vsn2_12_1 As Version
            Dim vsn2_13_0 As Version

            Dim vsnShapeVersion As Version = Nothing
            Dim bolWork As Boolean = True

            ' If the version cannot be read, a warning is raised and every upgrade step is
            ' skipped.
            Try
                vsnShapeVersion = Me.ShapeVersion
            Catch ex As Exception
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("A Node could not be upgraded.", "There was a problem reading the Node's version.")
                bolWork = False
            End Try

            If bolWork Then
                'Check whether the shape needs to be upgraded
                vsn2_3_1 = New Version(c_mstrNodeVersion2_3_1)
                ' CompareTo above zero means the target version is newer than the shape.
                ' vsnShapeVersion is read once, so each step compares against the starting
                ' version: a shape at 2.8.1 runs 2.8.2, 2.8.3, 2.9.0, 2.12.1 and 2.13.0 in that
                ' order. A step returning False leaves bolWork False, and all later steps are
                ' skipped.
                If vsn2_3_1.CompareTo(vsnShapeVersion) > 0 Then
                    bolWork = Me.UpgradeNodeTo2_3_1()
                End If
            End If

            If bolWork Then
                'Check whether the shape needs to be upgraded
                vsn2_3_2 = New Version(c_mstrNodeVersion2_3_2)
                If vsn2_3_2.CompareTo(vsnShapeVersion) > 0 Then
                    bolWork = Me.UpgradeNodeTo2_3_2()
                End If
            End If

            If bolWork Then
                'Check whether the shape needs to be upgraded
                vsn2_4_0 = New Version(c_mstrNodeVersion2_4_0)
                If vsn2_4_0.CompareTo(vsnShapeVersion) > 0 Then
                    bolWork = Me.UpgradeNodeTo2_4_0()
                End If
            End If

            If bolWork Then
                'Check whether the shape needs to be upgraded
                vsn2_8_1 = New Version(c_mstrNodeVersion2_8_1)
                If vsn2_8_1.CompareTo(vsnShapeVersion) > 0 Then
                    bolWork = Me.UpgradeNodeTo2_8_1()
                End If
            End If

            If bolWork Then
                'Check whether the shape needs to be upgraded
                vsn2_8_2 = New Version(c_mstrNodeVersion2_8_2)
                If vsn2_8_2.CompareTo(vsnShapeVersion) > 0 Then
                    bolWork = Me.UpgradeNodeTo2_8_2()
                End If
            End If

            If bolWork Then
                'Check whether the shape needs to be upgraded
                vsn2_8_3 = New Version(c_mstrNodeVersion2_8_3)
                If vsn2_8_3.CompareTo(vsnShapeVersion) > 0 Then
                    bolWork = Me.UpgradeNodeTo2_8_3()
                End If
            End If

            If bolWork Then
                'Check whether the shape needs to be upgraded
                vsn2_9_0 = New Version(c_mstrNodeVersion2_9_0)
                If vsn2_9_0.CompareTo(vsnShapeVersion) > 0 Then
                    bolWork = Me.UpgradeNodeTo2_9_0()
                End If
            End If

            ' Layer membership is enforced between the 2.9.0 and 2.12.1 steps, and it runs even
            ' when an earlier step failed.
            VisioSupport.EnsureLayerMembership(Me.Source, "Nodes", New VisioSupport.LayerOptions(True, True, False, False, False, False, Nothing, 0))

            If bolWork Then
                'Check whether the shape needs to be upgraded
                vsn2_12_1 = New Version(c_mstrNodeVersion2_12_1)
                If vsn2_12_1.CompareTo(vsnShapeVersion) > 0 Then
                    bolWork = Me.UpgradeNodeTo2_12_1()
                End If
            End If

            If bolWork Then
                'Check whether the shape needs to be upgraded
                vsn2_13_0 = New Version(c_mstrNodeVersion2_13_0)
                If vsn2_13_0.CompareTo(vsnShapeVersion) > 0 Then
                    bolWork = Me.UpgradeNodeTo2_13_0()
                End If
            End If

        End If
    End Sub

    Private Function UpgradeNodeTo2_3_1() As Boolean
        Dim bolResult As Boolean = False

        Dim objCultureInfo As CultureInfo = CultureInfo.CurrentCulture
        Dim objTextInfo As TextInfo = objCultureInfo.TextInfo
        Dim objNumberFormat As NumberFormatInfo = objCultureInfo.NumberFormat

        Dim shpObject As Visio.Shape
        Dim intResult As Integer
        Dim intID As Integer

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & IIf(Name = "", c_strNodeTagName, Name) & " to v2.3.1", ProcessNavigatorConstants.MessageStatus.trMedium)

        ' Validation requires all four borders, the title bar and the version bar. If any is
        ' missing, the function exits returning False, which stops the rest of the upgrade chain.
        If ValidateUpgradeNodeTo2_3_1() Then
            Dim intRowCounter As Short
            Dim bolRowFound As Boolean = False
            Dim cellSwapTitle As Visio.Cell
            Dim shpNode As Visio.Shape
            'Add SwapTitle Custom Property
            cellSwapTitle = VisioSupport.GetOrMakeCustomProperty(Me.Source, "SwapTitle", True, False)
            ' SwapTitle starts False, which selects the layout with the title bar at the bottom,
            ' beside the 25 mm container.
            VisioSupport.SetFormula(cellSwapTitle, "=" & False, False)
            ' First looks for an existing "Title at Top" action, so running the upgrade again does
            ' not add a second menu entry.
            shpNode = Me.Source
            'Add the action that toggles the title position
            For intRowCounter = 0 To shpNode.RowCount(Visio.VisSectionIndices.visSectionAction) - 1S
                If shpNode.CellsSRC(Visio.VisSectionIndices.visSectionAction, intRowCounter, Visio.VisCellIndices.visActionMenu).Formula = """Title at Top""" Then
                    bolRowFound = True
                End If
            Next
            If bolRowFound Then
            Else
                ' The new action row is appended after the last existing action row.
                intResult = 0 + CInt(shpNode.RowCount(Visio.VisSectionIndices.visSectionAction))
                shpNode.AddRow(Visio.VisSectionIndices.visSectionAction, CShort(intResult), 0)
                cellSwapTitle = shpNode.CellsSRC(Visio.VisSectionIndices.visSectionAction, CShort(intResult), Visio.VisCellIndices.visActionAction)
                ' The action toggles SwapTitle, and the menu check mark reads the same property so
                ' it mirrors the current state.
                VisioSupport.SetFormula(cellSwapTitle, "=SETF(""Prop.SwapTitle""" & objTextInfo.ListSeparator & "NOT(Prop.SwapTitle))", False)
                cellSwapTitle = shpNode.CellsSRC(Visio.VisSectionIndices.visSectionAction, CShort(intResult), Visio.VisCellIndices.visActionMenu)
                VisioSupport.SetFormula(cellSwapTitle, "=""Title at Top""", False)
                cellSwapTitle = shpNode.CellsSRC(Visio.VisSectionIndices.visSectionAction, CShort(intResult), Visio.VisCellIndices.visActionPrompt)
                VisioSupport.SetFormula(cellSwapTitle, "=""Display the title at the top of the Node""", False)
                cellSwapTitle = shpNode.CellsSRC(Visio.VisSectionIndices.visSectionAction, CShort(intResult), Visio.VisCellIndices.visActionChecked)
                VisioSupport.SetFormula(cellSwapTitle, "=Prop.SwapTitle", False)
            End If
            shpNode = Nothing
        Else
            Exit Function
        End If

        shpObject = Me.BorderTopShape
        shpObject = Me.BorderRightShape
        shpObject = Me.BorderBottomShape
        shpObject = Me.BorderLeftShape

        intID = Me.Source.ID

        shpObject = Me.TitleBarShape
        If shpObject Is Nothing Then
        Else
            With shpObject
                ' Formulas are written in local syntax, so the list and decimal separators come
                ' from the current culture. With SwapTitle False, a 100 mm node gets a 75 mm title
                ' bar centred at 62.5 mm, 20 mm high at PinY 10 mm, leaving 25 mm free on the
                ' left. With SwapTitle True, the bar spans the full width, 18 mm high and flush
                ' with the top.
                VisioSupport.SetFormula(.Cells(c_strWidthTagName), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width-25 mm))", True)
                VisioSupport.SetFormula(.Cells(c_strHeightTagName), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "18 mm" & objTextInfo.ListSeparator & "20 mm))", True)

                VisioSupport.SetFormula(.Cells("PinX"), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width*0" & objNumberFormat.NumberDecimalSeparator & "5" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width*0" & objNumberFormat.NumberDecimalSeparator & "5+12" & objNumberFormat.NumberDecimalSeparator & "5 mm))", True)
                VisioSupport.SetFormula(.Cells("PinY"), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "Sheet." & intID & "!Height-Height/2" & objTextInfo.ListSeparator & "10 mm))", True)
            End With
        End If

        shpObject = Me.VersionBarShape
        If shpObject Is Nothing Then
        Else
            With shpObject
                ' For each SwapTitle value the version bar takes the position the title bar does
                ' not, so toggling the action swaps the two bars.
                VisioSupport.SetFormula(.Cells(c_strWidthTagName), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width-25 mm" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width))", True)
                VisioSupport.SetFormula(.Cells(c_strHeightTagName), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "20 mm" & objTextInfo.ListSeparator & "18 mm))", True)

                VisioSupport.SetFormula(.Cells("PinX"), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width*0" & objNumberFormat.NumberDecimalSeparator & "5+12" & objNumberFormat.NumberDecimalSeparator & "5 mm" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width*0" & objNumberFormat.NumberDecimalSeparator & "5))", True)
                VisioSupport.SetFormula(.Cells("PinY"), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "10 mm" & objTextInfo.ListSeparator & "Sheet." & intID & "!Height-Height/2))", True)
            End With
            ' intID now refers to the version bar, so its first sub-shape is sized and centred to
            ' fill the bar exactly.
            intID = shpObject.ID
            shpObject = shpObject.Shapes.Item(1)
            With shpObject
                VisioSupport.SetFormula(.Cells(c_strWidthTagName), "=GUARD(Sheet." & intID & "!Width)", True)
                VisioSupport.SetFormula(.Cells(c_strHeightTagName), "=GUARD(Sheet." & intID & "!Height)", True)

                VisioSupport.SetFormula(.Cells("PinX"), "=GUARD(Sheet." & intID & "!Width*0" & objNumberFormat.NumberDecimalSeparator & "5)", True)
                VisioSupport.SetFormula(.Cells("PinY"), "=GUARD(Sheet." & intID & "!Height*0" & objNumberFormat.NumberDecimalSeparator & "5)", True)
            End With
        End If

        'Upgrade Version Number 
        Me.Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_3_1
        bolResult = True

        Return bolResult
    End Function

    Private Function UpgradeNodeTo2_3_2() As Boolean
        Dim bolResult As Boolean = False

        Dim objCultureInfo As CultureInfo = CultureInfo.CurrentCulture
        Dim objTextInfo As TextInfo = objCultureInfo.TextInfo
        Dim objNumberFormat As NumberFormatInfo = objCultureInfo.NumberFormat
        Dim shpObject As Visio.Shape

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & IIf(Name = "", c_strNodeTagName, Name) & " to v2.3.2", ProcessNavigatorConstants.MessageStatus.trMedium)

        ' When validation fails, bolResult stays False and the upgrade chain stops here.
        If ValidateUpgradeNodeTo2_3_2() Then

            Dim intID As Integer
            Dim intBackButtonContainerShapeID As Integer
            ' The back-button container is fixed at 25 x 20 mm at the node's lower-left corner.
            ' Its sheet ID then goes into the bars' width formulas, so the bars follow the
            ' container's width instead of a literal 25 mm.
            shpObject = BackButtonContainerShape
            With shpObject
                VisioSupport.SetFormula(.Cells(c_strWidthTagName), "=GUARD(25 mm)", True)
                VisioSupport.SetFormula(.Cells(c_strHeightTagName), "=GUARD(20 mm)", True)
                VisioSupport.SetFormula(.Cells("PinX"), "=GUARD(Width * 0" & objNumberFormat.NumberDecimalSeparator & "5)", True)
                VisioSupport.SetFormula(.Cells("PinY"), "=GUARD(Height * 0" & objNumberFormat.NumberDecimalSeparator & "5)", True)
            End With
            intBackButtonContainerShapeID = shpObject.ID

            intID = Me.Source.ID

            shpObject = TitleBarShape
            With shpObject

                VisioSupport.SetFormula(.Cells(c_strWidthTagName), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width-Sheet." & intBackButtonContainerShapeID & "!Width))", True)

                ' Both bars are now right-aligned by formula, and their PinY still swaps between
                ' top and bottom with SwapTitle.
                VisioSupport.SetFormula(.Cells("PinX"), "=GUARD(Sheet." & intID & "!Width-(Width*0" & objNumberFormat.NumberDecimalSeparator & "5))", True)
                VisioSupport.SetFormula(.Cells("PinY"), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "Sheet." & intID & "!Height-(Height*0" & objNumberFormat.NumberDecimalSeparator & "5)" & objTextInfo.ListSeparator & "Height*0" & objNumberFormat.NumberDecimalSeparator & "5))", True)
            End With

            shpObject = VersionBarShape
            With shpObject

                VisioSupport.SetFormula(.Cells(c_strWidthTagName), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width-Sheet." & intBackButtonContainerShapeID & "!Width" & objTextInfo.ListSeparator & "Sheet." & intID & "!Width))", True)

                VisioSupport.SetFormula(.Cells("PinX"), "=GUARD(Sheet." & intID & "!Width-(Width*0" & objNumberFormat.NumberDecimalSeparator & "5))", True)
                VisioSupport.SetFormula(.Cells("PinY"), "=GUARD(IF(Sheet." & intID & "!Prop.SwapTitle" & objTextInfo.ListSeparator & "Height*0" & objNumberFormat.NumberDecimalSeparator & "5" & objTextInfo.ListSeparator & "Sheet." & intID & "!Height-(Height*0" & objNumberFormat.NumberDecimalSeparator & "5)))", True)
            End With

            'Upgrade Version Number 
            Me.Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_3_2
            bolResult = True
        End If
        Return bolResult
    End Function
    Private Function UpgradeNodeTo2_4_0() As Boolean
        Dim bolResult As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & IIf(Name = "", c_strNodeTagName, Name) & " to v2.4.0", ProcessNavigatorConstants.MessageStatus.trMedium)

        'Upgrade Version Number 
        Me.Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_4_0
        bolResult = True

        Return bolResult
    End Function

    Private Function UpgradeNodeTo2_8_3() As Boolean
        Dim bolResult As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.8.2", ProcessNavigatorConstants.MessageStatus.trMedium)

        'In a global change earlier the enumGeneratedHyperlink property was renamed to ExternalFileName.
        'Added no values. Only removals. So no need to check existing value.
        Properties.DeleteProperty("ExternalFileName")
        Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_8_3
        bolResult = True

        Return bolResult
    End Function

    Private Function UpgradeNodeTo2_9_0() As Boolean
        Dim bolResult As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.8.3", ProcessNavigatorConstants.MessageStatus.trMedium)

        Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_9_0
        bolResult = True

        Return bolResult
    End Function

    Private Function UpgradeNodeTo2_8_1() As Boolean
        Dim shpBackButton As Shape
        Dim shpLocal As Shape
        Dim strBackButtonHyperlink As String
        Dim strResult As String
        Dim strHref As String = Nothing
        Dim strAddress As String

        shpLocal = Me.Source

        Dim bolResult As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & IIf(Me.Name = "", c_strNodeTagName, Me.Name) & " to v2.8.1", ProcessNavigatorConstants.MessageStatus.trMedium)

        'Look for vdx references
        'Vsd will normally get picked up on a scan for links \ ole but vdx references need to be vsd
        shpBackButton = Me.BackButton
        If shpBackButton Is Nothing Then
        Else
            ' Splits the address at the first "#". "C:\maps\top.vsd#Page-2" gives strResult
            ' "C:\maps\top.vsd" and strHref "Page-2". Without a "#", the whole address is the file
            ' part and strHref stays Nothing.
            strBackButtonHyperlink = Me.BackButtonHyperlinkAddress
            If VisioSupport.GetAmendedStringValue(strBackButtonHyperlink) <> "" Then
                'Data Manipulation required
                Dim intHashPosition As Integer = strBackButtonHyperlink.IndexOf("#"c)
                If intHashPosition >= 0 Then
                    'Sub-Address Exists
                    If intHashPosition < strBackButtonHyperlink.Length Then strHref = strBackButtonHyperlink.Substring(intHashPosition + 1)
                    strResult = strBackButtonHyperlink.Substring(0, intHashPosition)
                Else
                    'No Sub-Address
                    strResult = strBackButtonHyperlink
                End If

                ' Only .vsd references, matched regardless of case, are rewritten. The extension
                ' becomes .vdx, an absolute path is made relative to this map, and the sub-address
                ' is appended again after "#".
                If UCase(FileSupport.GetExtension(strResult)) = "VSD" Then

                    strAddress = System.IO.Path.ChangeExtension(strResult, ".vdx")

                    If FileSupport.IsRelativePath(strAddress) Then
                    Else
                        strAddress = FileSupport.GetRelativePath(Me.ParentMap.FullPathAndFileName, strAddress, Nothing)
                    End If

                    ' strHref = "" is also True for Nothing in VB, so a link without a sub-address
                    ' gets no trailing "#".
                    If strHref = "" Then
                    Else
                        strAddress = strAddress & "#" & strHref
                    End If

                    ' Writes through the property setter, which on a Visio map updates the back
                    ' button's hyperlink.
                    Me.BackButtonHyperlinkAddress = strAddress
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Changed file reference " & strBackButtonHyperlink & " to " & strAddress, ProcessNavigatorConstants.MessageStatus.trMedium)

                End If
            End If

        End If

        Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_8_1
        bolResult = True

        Return bolResult

    End Function

    Private Function UpgradeNodeTo2_8_2() As Boolean
        Dim objCultureInfo As CultureInfo = CultureInfo.CurrentCulture
        Dim objTextInfo As TextInfo = objCultureInfo.TextInfo
        Dim intNodeID As Integer
        Dim shpVersion As Shape
        Dim intVersionID As Integer
        Dim bolResult As Boolean = False
        Dim bolFound As Boolean
        Dim intRows As Long
        Dim x As Integer
        Dim cell As Cell = Nothing

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & IIf(Name = "", c_strNodeTagName, Name) & " to v2.8.2", ProcessNavigatorConstants.MessageStatus.trMedium)

        intNodeID = Me.Source.ID
        shpVersion = Me.VersionBarShape
        intVersionID = shpVersion.ID
        ' The revision field lives on the version bar's fourth sub-shape. Bars with fewer than
        ' four sub-shapes skip the formula change but are still stamped 2.8.2.
        If shpVersion.Shapes.Count < 4 Then
            'Forget the revision bit
        Else
            Dim shpRevision As Shape = shpVersion.Shapes.Item(4)
            If shpRevision.SectionExists(Visio.VisSectionIndices.visSectionTextField, 0) Then
                'Has Some Data
                intRows = shpRevision.RowCount(Visio.VisSectionIndices.visSectionTextField)
                x = 0
                ' Stops at the first text field whose formula contains the old
                ' IF(Sheet.<id>!Prop.Version="" test, matched without regard to case through
                ' CompareMethod.Text.
                While x < intRows And Not bolFound
                    cell = shpRevision.CellsSRC(Visio.VisSectionIndices.visSectionTextField, CShort(x), 0)
                    If InStr(cell.Formula, "IF(Sheet." & intNodeID & "!Prop.Version=" & Chr(34) & Chr(34), CompareMethod.Text) > 0 Then bolFound = True
                    x = x + 1
                End While
                If bolFound Then
                    ' The new formula shows "0" for an empty Version or Revision, tested with
                    ' STRSAME, and joins the two with a dot. Version "" and Revision "3" display
                    ' "0.3"; Version "2" and Revision "" display "2.0".
                    cell.Formula = "=IF(StrSame(Sheet." & intNodeID & "!Prop.Version" & objTextInfo.ListSeparator & Chr(34) & Chr(34) & ")" & objTextInfo.ListSeparator & Chr(34) & "0" & Chr(34) & objTextInfo.ListSeparator & "Sheet." & intNodeID & "!Prop.Version)&" & Chr(34) & "." & Chr(34) & "&IF(StrSame(Sheet." & intNodeID & "!Prop.Revision" & objTextInfo.ListSeparator & Chr(34) & Chr(34) & ")" & objTextInfo.ListSeparator & Chr(34) & "0" & Chr(34) & objTextInfo.ListSeparator & "Sheet." & intNodeID & "!Prop.Revision)"
                End If
            End If
            shpRevision = Nothing
        End If

        'Upgrade Version Number 
        Me.Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_8_2
        bolResult = True

        Return bolResult
    End Function

    Public Function ChangeOverallApprovalStatus(ByVal strApprovalStatusProperties As String, ByVal strApprovalDesignator As String, ByVal bolIncrementVersion As Boolean, ByVal bolIncrementRevision As Boolean) As Boolean
        Dim bolResult As Boolean
        Dim strAllAuthorisers() As String
        Dim bolOldValue As Boolean
        Dim strFormula As String
        Dim bolNewValue As Boolean
        ' The formula is set in local syntax, whose list separator is the culture's.
        Dim objTextInfo As TextInfo = CultureInfo.CurrentCulture.TextInfo

        Try
            bolOldValue = False ' whether shape had originally approved or not
            'Make sure cell exists to hold the approval status
            If Not Me.Source.CellExists("Prop.tr_OverallApproval", 0) Then
                ' The hidden tr_OverallApproval property is created on first use with the value
                ' False, so a node never approved reads False as its old value.
                VisioSupport.AddCustomProperty(Me.Source, strOverallApprovalCellName)
                Me.Source.Cells("Prop.tr_OverallApproval").FormulaForce = "=False"
                Me.Source.Cells("Prop.tr_OverallApproval.Invisible").FormulaForce = "=True"
                Me.Source.Cells("Prop.tr_OverallApproval.Verify").FormulaForce = "=False"
            End If

            Try
                ' If the read fails, the old value stays False.
                bolOldValue = CBool(Me.Source.Cells("Prop.tr_OverallApproval").ResultStr(Visio.VisUnitCodes.visNoCast))
            Catch
                'Do nothing - since cell won't always exist
            End Try

            ' strApprovalStatusProperties is a comma-separated list of custom-property names, one
            ' per authoriser. Missing rows are added so the formula refers only to cells that
            ' exist.
            strAllAuthorisers = strApprovalStatusProperties.Split(CType(",", Char))
            strFormula = ""
            strFormula = "=GUARD(AND("
            Dim x As Integer
            Dim shpNode As Shape
            For x = 0 To strAllAuthorisers.GetUpperBound(0)
                If Not Me.Source.CellExists("Prop." & strAllAuthorisers(x), 0) Then
                    Me.Source.AddNamedRow(Visio.VisSectionIndices.visSectionProp, strAllAuthorisers(x), 0)
                End If
                ' Each authoriser contributes
                ' OR(STRSAME(Prop.X,"<designator>",TRUE),STRSAME(Prop.X,"Approval Not
                ' Needed",TRUE)). With "A,B", designator "Approved" and a comma separator, the
                ' cell becomes =GUARD(AND(OR(...Prop.A...),OR(...Prop.B...))). That is True only
                ' when every authoriser's value is the designator or "Approval Not Needed",
                ' ignoring case.
                strFormula = strFormula & "OR(STRSAME(Prop." & strAllAuthorisers(x) & objTextInfo.ListSeparator & Chr(34) & strApprovalDesignator & Chr(34) & objTextInfo.ListSeparator & "TRUE)" & objTextInfo.ListSeparator & "STRSAME(Prop." & strAllAuthorisers(x) & objTextInfo.ListSeparator & Chr(34) & strApprovalNotNeeded & Chr(34) & objTextInfo.ListSeparator & "TRUE))"
                If x < strAllAuthorisers.GetUpperBound(0) Then
                    strFormula = strFormula & objTextInfo.ListSeparator
                End If
            Next
            strFormula = strFormula & "))"
            ' FormulaForce writes the formula even when the cell is protected by GUARD, so
            ' re-running this method replaces the previous approval formula.
            Me.Source.Cells("Prop.tr_OverallApproval").FormulaForce = strFormula
            'Change Label Shape here
            shpNode = Me.ApprovalBarShape
            If shpNode Is Nothing Then
            Else
                ' The approval bar's first geometry is hidden while the overall approval result is
                ' True, so its message shows only on nodes not yet approved.
                shpNode.Cells("Geometry1.NoShow").FormulaForce = Me.Source.NameID & "!Prop.tr_OverallApproval"
            End If

            Try
                ' Read after the formula change, so the comparison with the old value reflects the
                ' current authoriser values.
                bolNewValue = CBool(Me.Source.Cells("Prop.tr_OverallApproval").ResultStr(Visio.VisUnitCodes.visNoCast))
            Catch
                'Do nothing - It won't always exist
            End Try

            'Handle the overall approval change for revision
            ProcessOverallApprovalChange(bolNewValue, bolOldValue, bolIncrementVersion, bolIncrementRevision)

        Catch ex As Exception
            ' Any failure is reported through the progress event, not thrown. bolResult is never
            ' assigned, so the function returns False on every path.
            gProcessModel.EventProgress.RaiseUnanticipatedException("Unanticipated Exception updating Approval Status for " & Me.Name, ex)
        End Try

        Return bolResult
    End Function

    Private Sub ProcessOverallApprovalChange(ByVal bolNewApprovalStatus As Boolean, ByVal bolPriorApprovalStatus As Boolean, ByVal bolIncrementVersion As Boolean, ByVal bolIncrementRevision As Boolean)
        ' A transition happens either when OverallApprovalChangedToApprovedFlag is set or when the
        ' status moves from False to True. Staying True, or becoming False, is not a transition
        ' and changes nothing below.
        If bolIncrementVersion And (OverallApprovalChangedToApprovedFlag Or (bolNewApprovalStatus And Not (bolPriorApprovalStatus = bolNewApprovalStatus))) Then
            ' The version rises by one and the revision restarts at 0. If a revision increment is
            ' also requested, the next step raises the revision to 1, so version 2 revision 5
            ' becomes version 3 revision 1.
            Me.Source.Cells("Prop.Version").ResultIUForce = Me.Source.Cells("Prop.Version").ResultIU + 1
            Me.Source.Cells("Prop.Revision").ResultIUForce = 0
        End If
        If bolIncrementRevision And (OverallApprovalChangedToApprovedFlag Or (bolNewApprovalStatus And Not (bolPriorApprovalStatus = bolNewApprovalStatus))) Then
            Me.Source.Cells("Prop.Revision").ResultIUForce = Me.Source.Cells("Prop.Revision").ResultIU + 1
        End If
        If OverallApprovalChangedToApprovedFlag Or (bolNewApprovalStatus And Not (bolNewApprovalStatus = bolPriorApprovalStatus)) Then
            'Record the approval date
            If Not Me.Source.CellExists("Prop.tr_OverallApprovalDate", 0) Then
                VisioSupport.AddCustomProperty(Me.Source, strOverallApprovalDateCellName)
                Me.Source.Cells("Prop.tr_OverallApprovalDate.Invisible").FormulaForce = "=True"
                Me.Source.Cells("Prop.tr_OverallApprovalDate.Verify").FormulaForce = "=True"
                Me.Source.Cells("Prop.tr_OverallApprovalDate.Type").FormulaForce = "=5"
            End If
            ' Today's local date is stored as a year-month-day text value in a hidden property,
            ' which is created on first use.
            Me.Source.Cells("Prop.tr_OverallApprovalDate").FormulaForce = "=""" & Date.Today.ToString("yyyy-MM-dd") & """"
        End If
        ' The flag is cleared on every call, so it forces at most one transition.
        OverallApprovalChangedToApprovedFlag = False
    End Sub

    Private Function UpgradeNodeTo2_9_1() As Boolean
        Dim bolResult As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.9.0", ProcessNavigatorConstants.MessageStatus.trMedium)

        Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_9_1
        bolResult = True

        Return bolResult
    End Function

    Private Function UpgradeNodeTo2_10_0() As Boolean
        Dim bolResult As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.9.1", ProcessNavigatorConstants.MessageStatus.trMedium)

        Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_10_0
        bolResult = True

        Return bolResult
    End Function

    Private Function UpgradeNodeTo2_11_0() As Boolean
        Dim bolResult As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.10.1", ProcessNavigatorConstants.MessageStatus.trMedium)

        Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_11_0
        bolResult = True

        Return bolResult
    End Function

    Private Function UpgradeNodeTo2_10_1() As Boolean
        Dim bolResult As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.10.0", ProcessNavigatorConstants.MessageStatus.trMedium)

        Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_10_1
        bolResult = True

        Return bolResult
    End Function

    Private Function UpgradeNodeTo2_12_0() As Boolean
        Dim bolResult As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.11.1", ProcessNavigatorConstants.MessageStatus.trMedium)

        Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_12_0
        bolResult = True

        Return bolResult
    End Function

    Private Function UpgradeNodeTo2_12_1() As Boolean
        Dim bolResult As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.12.0", ProcessNavigatorConstants.MessageStatus.trMedium)

        Dim shpChild As Shape = Nothing
        Dim secTextFields As Visio.Section = Nothing
        Dim cellField As Cell = Nothing
        Dim shpVersion As Shape = Me.VersionBarShape
        Dim shpShapes As Shapes = shpVersion.Shapes
        Dim rowField As Visio.Row = Nothing

        'Replace line break text fields so that empty ones display a space
        For intShape As Integer = 1 To shpShapes.Count
            shpChild = shpShapes.Item(intShape)
            If shpChild.SectionExists(Visio.VisSectionIndices.visSectionTextField, 0) Then
                secTextFields = shpChild.Section(Visio.VisSectionIndices.visSectionTextField)
                For intRow As Integer = 0 To secTextFields.Count - 1
                    rowField = secTextFields.Row(CShort(intRow))
                    cellField = rowField.Cell(Visio.VisCellIndices.visFieldCell)
                    If cellField.Formula.IndexOf("CHAR(10)", StringComparison.OrdinalIgnoreCase) > -1 Then
                        cellField.Trigger()
                        If String.Compare(cellField.ResultStr(Visio.VisUnitCodes.visNoCast), " ", True) <> 0 Then
                            cellField.FormulaForce = "=CHAR(10)"
                        Else
                            cellField.FormulaForce = "="" """
                        End If
                    End If
                Next
            End If
        Next

        Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_12_1
        bolResult = True

        Return bolResult
    End Function

    Private Function UpgradeNodeTo2_13_0() As Boolean
        Dim bolResult As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.12.1", ProcessNavigatorConstants.MessageStatus.trMedium)

        Properties.Item("ShapeVersion").Value = c_mstrNodeVersion2_13_0
        bolResult = True

        Return bolResult
    End Function

    ''' <summary>
    ''' All three sub-shapes must be found. Each lookup may rename a shape it found by geometry, so
    ''' validation can change the drawing even when it fails.
    ''' </summary>
    Private Function ValidateUpgradeNodeTo2_3_2() As Boolean
        Dim shpObject As Visio.Shape
        Dim bolResult As Boolean = False

        shpObject = BackButtonContainerShape
        If shpObject Is Nothing Then Return bolResult

        shpObject = TitleBarShape
        If shpObject Is Nothing Then Return bolResult

        shpObject = VersionBarShape
        If shpObject Is Nothing Then Return bolResult

        bolResult = True
        Return bolResult

    End Function

    ''' <summary>
    ''' Fails at the first missing sub-shape, checking the borders, then the title bar, then the
    ''' version bar. Lookups that fall back to geometry rename what they find even when validation
    ''' later fails.
    ''' </summary>
    Private Function ValidateUpgradeNodeTo2_3_1() As Boolean
        Dim shpObject As Visio.Shape
        Dim bolResult As Boolean = False

        shpObject = BorderTopShape
        If shpObject Is Nothing Then Return bolResult

        shpObject = BorderRightShape
        If shpObject Is Nothing Then Return bolResult

        shpObject = BorderBottomShape
        If shpObject Is Nothing Then Return bolResult

        shpObject = BorderLeftShape
        If shpObject Is Nothing Then Return bolResult

        shpObject = TitleBarShape
        If shpObject Is Nothing Then Return bolResult

        shpObject = VersionBarShape
        If shpObject Is Nothing Then Return bolResult

        bolResult = True

        Return bolResult

    End Function

    ''' <summary>
    ''' The level is one, plus the drilling activity's level, plus the node's LevelOffset property.
    ''' Val turns non-numeric text into 0, so an activity at level 2 with offset 0 gives level 3,
    ''' and a top-level node with offset 0 is level 1.
    ''' </summary>
    Public Overrides ReadOnly Property Level As Integer
        Get
            ' In VB, a Static local in an instance member holds one value per Node. It is True
            ' only while this node waits on Activity.Level. If that call comes back into this
            ' property on the same node, the hierarchy loops, so the flag is cleared and
            ' CircularityException is thrown.
            Static bolCircularityAlertFired As Boolean = False
            Dim theError As ApplicationException
            Dim intLevel As Integer

            If bolCircularityAlertFired Then
                bolCircularityAlertFired = False
                theError = New CircularityException("The Node " & Me.Name & " in " & Me.ParentMap.FullPathAndFileName & " is part of a circular Activity Hierarchy. The circularity needs to be removed by renaming one of the elements of the chain before processing can continue.")
                Throw theError
            End If

            If Me.Activity Is Nothing Then
                intLevel = CInt(1 + Val(Me.Properties.Item("LevelOffset").Value))
            Else
                bolCircularityAlertFired = True
                intLevel = CInt(Me.Activity.Level + 1 + Val(Me.Properties.Item("LevelOffset").Value))
                ' Cleared after a normal return. If Activity.Level throws, the flag stays True,
                ' and the next call on this node throws CircularityException.
                bolCircularityAlertFired = False
            End If
            Return intLevel
        End Get
    End Property

    ''' <summary>
    ''' Both get and set create the SwapTitle property when it is missing. The value is read as an
    ''' integer, so any non-zero result counts as True.
    ''' </summary>
    Public Property SwapTitle() As Boolean
        Get
            Dim cellSwapTitle As Cell
            cellSwapTitle = VisioSupport.GetOrMakeCustomProperty(Me.Source, "SwapTitle", True, False)
            Return CBool(cellSwapTitle.ResultInt(Visio.VisUnitCodes.visNoCast, 0))
        End Get
        Set(ByVal Value As Boolean)
            Dim cellSwapTitle As Cell
            cellSwapTitle = VisioSupport.GetOrMakeCustomProperty(Me.Source, "SwapTitle", True, False)
            VisioSupport.SetFormula(cellSwapTitle, Value, False)
        End Set
    End Property

    Public Sub PopulateRoles()
        With MyBase.Properties
            ' Fills owner and manager from the user's registry defaults; absent values become
            ' empty strings.
            .Item("ProcessOwner").Value = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Process Owner", ""))
            .Item("ProcessManager").Value = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Process Manager", ""))
        End With
    End Sub
    ''' <summary>
    ''' Fills the version-management properties from the user's registry defaults, and absent values
    ''' become empty strings.
    ''' </summary>
    Public Sub PopulateVersionManagement()
        With MyBase.Properties
            .Item("Author").Value = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Author", ""))
            .Item("Version").Value = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Version", ""))
            .Item("Revision").Value = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Revision", ""))
            .Item("LastRevised").Value = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Revised", ""))
            .Item("LastRevisedBy").Value = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "RevisedBy", ""))
            .Item("Status").Value = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Status", ""))
        End With
    End Sub

    Public Overrides ReadOnly Property ElementType As Helper.ProcessNavigatorConstants.ShapeType
        Get
            Return ProcessNavigatorConstants.ShapeType.trNode
        End Get
    End Property

    ''' <summary>
    ''' Copies this node into a generated map page. The new node is created with this node's style,
    ''' or with the default master when no master exists for that style. GeneratedUniqueID records
    ''' the new node's ID.
    ''' </summary>
    Friend Sub OutputTo(ByVal objGeneratedMapPage As MapPage)
        Dim NewNode As Node
        Dim address As String
        Dim subAddress As String
        Try
            NewNode = objGeneratedMapPage.CreateNode(Me.Name, Me.Style)
        Catch ex As NodeMasterNotFoundException
            NewNode = objGeneratedMapPage.CreateNode(Me.Name)
        End Try
        Me.GeneratedUniqueID = NewNode.UniqueID

        ' An empty source name, height or width is not copied, so the new node keeps its own
        ' defaults.
        If Me.SourceName = "" Then
        Else : NewNode.SourceName = Me.SourceName
        End If

        If Me.Height = "" Then
        Else : NewNode.Height = Height
        End If
        If Me.Width = "" Then
        Else : NewNode.Width = Width
        End If

        Me.Properties.OutputTo(NewNode)

        address = Me.BackButtonHyperlinkAddress()
        subAddress = Me.BackButtonHyperlinkSubAddress()
        ' A back button is added only when the address or sub-address is non-empty. AddBackButton
        ' then decides whether the link is internal by comparing it with the generated node's map
        ' file.
        If address = "" AndAlso subAddress = "" Then
        Else : NewNode.AddBackButton(0.9, 0.8, address, subAddress)
        End If

    End Sub

    ''' <summary>
    ''' Follows each page output to its paired deliverables and collects their containing nodes.
    ''' Keying by GlobalUniqueID means each node appears once even when several deliverables lead to
    ''' it, in order of first occurrence.
    ''' </summary>
    Public ReadOnly Property OutputNodes() As Collection
        Get
            Dim colReturn As New Collection
            Dim objOutputNodes As Collection
            Dim objDeliverable As Deliverable
            For Each objDeliverable In PageOutputs
                objOutputNodes = objDeliverable.OPCPairedOutputs
                For Each objOutputDeliverable As Deliverable In objOutputNodes
                    If colReturn.Contains(objOutputDeliverable.ContainingNode.GlobalUniqueID) Then
                        'We've already got this node
                    Else
                        colReturn.Add(objOutputDeliverable.ContainingNode, objOutputDeliverable.ContainingNode.GlobalUniqueID)
                    End If
                Next
                objOutputNodes = Nothing
            Next
            Return colReturn
        End Get
    End Property
    ''' <summary>
    ''' Works like OutputNodes, but follows page inputs through their paired inputs.
    ''' </summary>
    Public ReadOnly Property InputNodes() As Collection
        Get
            Dim colReturn As New Collection
            Dim objInputNodes As Collection
            Dim objDeliverable As Deliverable
            For Each objDeliverable In PageInputs
                objInputNodes = objDeliverable.OPCPairedInputs
                For Each objInputDeliverable As Deliverable In objInputNodes
                    If colReturn.Contains(objInputDeliverable.ContainingNode.GlobalUniqueID) Then
                        'We've already got this node
                    Else
                        colReturn.Add(objInputDeliverable.ContainingNode, objInputDeliverable.ContainingNode.GlobalUniqueID)
                    End If
                Next
                objInputNodes = Nothing
            Next
            Return colReturn
        End Get
    End Property
    Public ReadOnly Property PageRank() As Integer
        Get
            ' Computed once and cached until ResetPageRank.
            If mintPageRank = -1 Then
                Dim intMinimumChildRank As Integer
                Try
                    ' Set to 1 before the walk, so a recursive visit back to this node finds a
                    ' cached 1 rather than -1 and stops.
                    mintPageRank = 1
                    For Each objInput As Deliverable In PageInputs
                        Dim matchedDeliverables As Collection = objInput.MatchedDeliverables()
                        ' Any page input with no matched deliverable makes this a first-rank node;
                        ' 1 is returned and stays cached.
                        If matchedDeliverables.Count = 0 Then
                            'Found a Level 1
                            Return 1
                        End If
                    Next
                    If mbolInPageRankCalculation Then
                    Else
                        mbolInPageRankCalculation = True
                        ' The rank ends up one more than the highest input-node rank. With input
                        ' nodes of rank 1 and then 3, rank 1 lifts this node to 2, and 3 being at
                        ' least 2 lifts it to 4.
                        For Each objInputNode As Node In InputNodes
                            intMinimumChildRank = objInputNode.PageRank
                            If intMinimumChildRank >= mintPageRank Then mintPageRank = intMinimumChildRank + 1
                        Next
                    End If

                Catch ex As Exception

                End Try
                ' Exceptions during the walk are swallowed, leaving whatever rank was reached
                ' cached. The guard is cleared afterwards in either case.
                mbolInPageRankCalculation = False
            End If
            Return mintPageRank
        End Get
    End Property

    ''' <summary>
    ''' Clears only this node's cache. Nodes whose rank was derived from this one keep their cached
    ''' values until they are reset too.
    ''' </summary>
    Public Sub ResetPageRank()
        mintPageRank = -1
    End Sub

    Private mintMapRank As Integer = -1

    ''' <summary>
    ''' Assigned from outside; -1 means no rank has been given yet.
    ''' </summary>
    Public WriteOnly Property MapRank As Integer
        Set(value As Integer)
            mintMapRank = value
        End Set
    End Property

    Public Overrides ReadOnly Property MultiMapRank As String
        Get
            Dim intLevel As Integer

            ' An unassigned rank asks the model's maps to renumber nodes at this node's level
            ' before the text is formatted.
            If mintMapRank = -1 Then gProcessModel.Maps.RefreshNodeAutoNumber(Me.Level)
            intLevel = Me.Level
            ' The rank is zero-padded to three digits after the level: level 2 with rank 7 gives
            ' "2.007", rank 42 gives "2.042", and rank 123 gives "2.123".
            If mintMapRank < 10 Then
                Return (CStr(intLevel) & ".00" & CStr(mintMapRank))
            ElseIf mintMapRank < 100 Then
                Return (CStr(intLevel) & ".0" & CStr(mintMapRank))
            Else
                Return (CStr(intLevel) & "." & CStr(mintMapRank))
            End If
        End Get
    End Property

    ''' <summary>
    ''' A top-level node belongs to a chain when it has at most one input node and at most one
    ''' output node; a single output is followed to the end. An end node with one input and no
    ''' outputs is True; one with neither inputs nor outputs is False, and so is a ring of nodes
    ''' feeding each other, which has no end. A child node takes its parent's answer.
    ''' </summary>
    Public ReadOnly Property IsProcessChain As Boolean
        Get
            If Me.Parent Is Nothing Then
                ' Met again while its own output is being followed: the nodes form a ring.
                If mbolInProcessChainCheck Then Return False
                mbolInProcessChainCheck = True
                Try
                    ' InputNodes and OutputNodes are rebuilt on every access, so each count or
                    ' item here re-walks the page's paired deliverables.
                    If Me.InputNodes.Count = 0 Then
                        Select Case Me.OutputNodes.Count
                            Case 0
                                'Island
                                Return False
                            Case 1
                                ' A start node with exactly one output hands the question to the
                                ' next node, so the answer is decided at the far end of the chain.
                                Return CType(OutputNodes.Item(1), Node).IsProcessChain
                            Case Else
                                Return False
                        End Select
                    ElseIf Me.InputNodes.Count = 1 Then
                        Select Case Me.OutputNodes.Count
                            Case 0
                                Return True
                            Case 1
                                Return CType(OutputNodes.Item(1), Node).IsProcessChain
                            Case Else
                                Return False
                        End Select
                    Else
                        Return False
                    End If
                Finally
                    ' Finally clears the guard on every return path, so a later, separate check on
                    ' this node is not mistaken for a ring.
                    mbolInProcessChainCheck = False
                End Try
            Else
                Return Parent.IsProcessChain
            End If
        End Get
    End Property

    ''' <summary>
    ''' Collects the drill-down node of each activity on this node's page, in
    ''' ActivitiesOrderedByPageRank order. Only the first occurrence of each node is kept, by
    ''' GlobalUniqueID, so the result follows the rank of each node's first activity.
    ''' </summary>
    Public ReadOnly Property ChildNodes() As Collection
        Get
            Dim colReturn As New Collection

            For Each objActivity As Activity In MapPage.ActivitiesOrderedByPageRank
                If objActivity.Node Is Nothing Then
                Else
                    If colReturn.Contains(objActivity.Node.GlobalUniqueID) Then
                        'We've already got this node
                    Else
                        colReturn.Add(objActivity.Node, objActivity.Node.GlobalUniqueID)
                    End If
                End If
            Next

            Return colReturn
        End Get
    End Property

    Public ReadOnly Property IsProcessIslandOrChain As Boolean
        Get
            ' Or evaluates both properties even when the first is already True, so both graph
            ' walks always run.
            Return Me.IsProcessChain Or Me.IsProcessIsland
        End Get
    End Property

    Public ReadOnly Property IsProcessIsland As Boolean
        Get
            ' A top-level node is an island only when it has no output nodes and no input nodes. A
            ' child node reports whatever its parent reports, recursing up to the top.
            If Me.Parent Is Nothing Then
                'Inputs Is irrelevant
                If Me.OutputNodes.Count > 0 Then
                    'Not an Island
                    Return False
                ElseIf Me.InputNodes.Count > 0 Then
                    'Not an Island
                    Return False
                Else
                    'By Elimination - yes, a Process Island
                    Return True
                End If
            Else
                'Child Can't be an Island
                Return Parent.IsProcessIsland
            End If
        End Get
    End Property
#End Region
End Class
