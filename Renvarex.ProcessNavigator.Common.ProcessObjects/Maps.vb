' Holds the loaded process maps, keyed by the name GetPNFileName returns, and builds model-wide
' views over them. Maps come in three ways: from a catalogue XML file, from a Visio file's
' solution XML, or from an open Visio document. The first two go through ProcessNewlyAddedMap,
' which checks the version and drops duplicates before storing the map in mencStore. The aggregate
' properties (deliverables, activities, E2EPs, matched pairs, unmatched inputs and outputs) cache
' their result in Static locals. Each rebuilds only when gProcessModel.gLastCalcFlag differs from
' the value it saw last time, and UnMatchedInputs and UnMatchedOutputs read
' MatchedDeliverablePairs, so one stale flag can set off the full join.
Option Explicit On
Imports Renvarex.ProcessNavigator.Common.ProcessObjects.VisioInterface
Imports Microsoft.Office.Interop
Imports System.IO
Imports Renvarex.ProcessNavigator.Common
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports System.Xml
Imports Renvarex.DataAccess
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.ProcessObjects.DiagramInterface
Imports System.Xml.XPath
Imports System.Collections.ObjectModel
Imports Aspose.Cells
Imports Renvarex.ProcessNavigator.Common.Exposure

Public Class Maps
    Inherits DocumentsBase
    Private Const c_strModuleName As String = "clsMaps"

    Private Const c_mstrModuleName As String = "clsMaps"

    ''' <summary>
    ''' Normalised file names whose next Add of an open Visio document is skipped once.
    ''' AddIgnoreOnce fills it, and each entry is removed by the Add that consumes it or by
    ''' RemoveIgnoreOnce.
    ''' </summary>
    Private mencIgnoredFiles As New Encyclopaedia
    ''' <summary>
    ''' Backing flag for ExportInProgress. While it is True, Add for a Visio document returns
    ''' without touching the store.
    ''' </summary>
    Private blnExportInProcess As Boolean

    ''' <summary>
    ''' A handler may set blnCancel to True to ask the raiser to stop. The counts are Short, so they
    ''' cannot go past 32767.
    ''' </summary>
    Public Event ProgressDone(ByVal intIntermediate As Short, ByVal intTotal As Short, ByRef blnCancel As Boolean)
    Public Enum enumMapsErrors As Integer
        trUnanticipated
        trCreateOrOpenMapTemplateNotFound
        trCreateOrOpenMapUnknownCreatingPath
        trCreateOrOpenMapInsufficientPermissions
        trCreateOrOpenMapPathIsInvalid
        trCreateOrOpenMapFileIsInvalid
        trCreateOrOpenMapFileInUse
        trCreateOrOpenMapUnrecognisedVisio
    End Enum

    ''' <summary>
    ''' A path-based add reads the file through its solution XML instead of opening it as a Visio
    ''' document.
    ''' </summary>
    Public Overloads Overrides Sub Add(ByVal strFullPathAndFileName As String)
        AddMapUsingDOM(strFullPathAndFileName)
    End Sub

    ''' <summary>
    ''' Registers every map listed in a catalogue file. The root must hold File elements, each with
    ''' a FullPathAndFileName child and a Map child. If FullPathAndFileName is missing,
    ''' SelectSingleNode returns Nothing and the InnerText read throws. These maps get no file
    ''' interface (Nothing), but they pass the same version and duplicate checks as maps read from
    ''' Visio files.
    ''' </summary>
    Public Sub AddMapsFromCatalogue(strCatalogueFullPathAndFileName As String)
        Dim xdocThisDocument As System.Xml.XmlDocument
        Dim xroot As XmlNode
        Dim xParentNode As XmlNodeList
        Dim strFullPathandFileName As String
        Dim xnFile As XmlNode
        Dim xnMap As XmlNode

        Try
            xdocThisDocument = New XmlDocument
            ' Keeps whitespace nodes, so the Map nodes reach Map exactly as they are stored in the
            ' catalogue.
            xdocThisDocument.PreserveWhitespace = True

            Try
                ' A locked or unreadable catalogue is not reported here; the IOException goes to
                ' the caller, and Finally still clears the document.
                xdocThisDocument.Load(strCatalogueFullPathAndFileName)
            Catch objIOException As System.IO.IOException
                Throw
            End Try

            xroot = xdocThisDocument.DocumentElement

            ' Add the File elements from the Catalogue.
            xParentNode = xroot.SelectNodes("File")   ' select child nodes

            For Each xnFile In xParentNode
                strFullPathandFileName = xnFile.SelectSingleNode("FullPathAndFileName").InnerText
                xnMap = xnFile.SelectSingleNode("Map")

                ' The store key comes from the path the Map object reports, not from the catalogue
                ' text directly.
                Dim objMap As New Map(xnMap, enumXMLSourceType.trCatalogue, strFullPathandFileName, Nothing)
                ProcessNewlyAddedMap(objMap, objMap.FullPathAndFileName)

            Next

        Finally
            xdocThisDocument = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads the Map node from a Visio file's solution XML and registers it. The already-loaded
    ''' check runs first, so a repeat add only raises LoadStatus and does not reparse. The file
    ''' interface is disposed in Finally before registration, so ProcessNewlyAddedMap works only
    ''' with the Map object. A file with no solution XML or no Map node leaves objMap as Nothing,
    ''' which ProcessNewlyAddedMap reports as an invalid map.
    ''' </summary>
    Private Sub AddMapUsingDOM(ByVal strFullPathAndFileName As String)
        ' Adds the VisioAPIDocumentCopy (the File). If the object exists, then the pointer is set to it
        ' Otherwise, adds the classes beneath the VisioAPIDocumentCopy.
        Dim blnNoNode As Boolean

        Dim objMap As Map = Nothing

        ' Check whether the file has already been added.
        If IsLoaded(strFullPathAndFileName) Then
            Item(strFullPathAndFileName).LoadStatus = enumLoadStatus.trFull
            Exit Sub
        End If

        Dim objVisioInterface As SolutionXmlFileInterface = Nothing

        Try
            ' check whether this is a Visio file
            Try
                ' The file is opened ReadWrite, so a file held by another process raises
                ' IOException here. The load status event lets listeners show the file as locked
                ' before the exception propagates; objVisioInterface is still Nothing, so Finally
                ' has nothing to dispose.
                objVisioInterface = Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.GetVisioFileInterface(strFullPathAndFileName, FileAccess.ReadWrite, False)
            Catch objIOException As System.IO.IOException
                gProcessModel.FireVDXLoadStatusChanged(strFullPathAndFileName, enumLoadStatus.trLockedByOtherProcess)
                Throw objIOException
            End Try


            If Not objVisioInterface.SolutionXmlElement Is Nothing Then
                ' UseVisioXMLNamespace and the interface's namespace manager qualify the Map name,
                ' so the XPath can match the element in the Visio namespace.
                Dim xnMap As XmlNode = objVisioInterface.SolutionXmlElement.SelectSingleNode(UseVisioXMLNamespace("Map"), objVisioInterface.SolutionXmlNamespaceManager)
                blnNoNode = (xnMap Is Nothing)

                If Not blnNoNode Then
                    ' only create this map object if there is no map object in this document. This always should be the case
                    ' ################ RAISE THE EVENT FOR FILEIMPORT HERE
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading File " & FileSupport.GetRelativePathFromMMR(strFullPathAndFileName), MessageStatus.trHigh)
                    objMap = New Map(xnMap, enumXMLSourceType.trVDX, strFullPathAndFileName, objVisioInterface)
                    ' ################ End RAISE THE EVENT
                End If
            End If
        
        Finally
            ' Runs on success and on failure, so the file is released even when the open or the
            ' Map constructor throws.
            If Not objVisioInterface Is Nothing Then objVisioInterface.Dispose()
            objVisioInterface = Nothing
        End Try
        
        ' if no problems, then set to nothing (starts the garbage collection). VBA will destroy when
        ' there are no pointers
        ProcessNewlyAddedMap(objMap, strFullPathAndFileName)
        objMap = Nothing

    End Sub

    ''' <summary>
    ''' Final gate for maps read from files or catalogues. It rejects a missing map and versions
    ''' below 2.8, ignores a file already stored under its normalised name, and otherwise stores the
    ''' map and raises FireVDXAdded. Rejections are reported through FireInvalidVDX and are not
    ''' thrown.
    ''' </summary>
    Private Sub ProcessNewlyAddedMap(ByVal objMap As Map, ByVal strFullPathAndFileName As String)
        If objMap Is Nothing Then
            gProcessModel.FireInvalidVDX(strFullPathAndFileName, "Cannot Initialise Map. This map may be corrupt or not be a Process Navigator map.")
            Exit Sub
        End If

        ' A version with no dot gets ".0" appended so that System.Version accepts it ("3" becomes
        ' "3.0"). Comparison is per numeric component, so "2.10" (minor 10) passes against 2.8
        ' while "2.7" fails. A string that Version cannot parse throws from the constructor.
        Dim objXMLVersion As New Version(objMap.Version & IIf(objMap.Version.IndexOf("."c) < 0, ".0", ""))
        Dim objCutOverVersion As New Version("2.8")
        If objXMLVersion.CompareTo(objCutOverVersion) < 0 Then
            gProcessModel.FireInvalidVDX(strFullPathAndFileName, "This file is an old version. Please open and save in Visio to upgrade the file.")
            Exit Sub
        End If

        ' Duplicates are dropped without a message. Two paths for which GetPNFileName returns the
        ' same name count as one file.
        Dim strPNFileName As String = GetPNFileName(strFullPathAndFileName)
        If IsLoaded(strPNFileName) Then Exit Sub

        mencStore.Add(objMap, strPNFileName)

        gProcessModel.FireVDXAdded(strPNFileName)
    End Sub

    ''' <summary>
    ''' Uses the document's own FullName as the path.
    ''' </summary>
    Public Overloads Overrides Sub Add(ByVal docArg As Visio.Document, ByVal blnEnableUpgrades As Boolean)
        Add(docArg, blnEnableUpgrades, docArg.FullName)
    End Sub

    ''' <summary>
    ''' Registers an open Visio document. It returns at once while an export runs, and it consumes a
    ''' pending ignore-once entry, so only the first add after AddIgnoreOnce is skipped. A document
    ''' already in the store is only looked up. A new document gets a Map, is stored under its
    ''' normalised name, and gets the classic menu unless the ribbon UI is in use.
    ''' </summary>
    Public Overloads Overrides Sub Add(ByVal docArg As Visio.Document, ByVal blnEnableUpgrades As Boolean, ByVal strFullPathAndFileName As String)
        Dim objMap As Map

        If ExportInProgress Then Exit Sub
        Dim strPNFileName As String = GetPNFileName(strFullPathAndFileName)

        If mencIgnoredFiles.Contains(strPNFileName) Then
            mencIgnoredFiles.Remove(strPNFileName)
            Exit Sub
        End If
        ' check if the Map has already been added. If so, just update the pointer to it.
        If mencStore.Contains(strPNFileName) Then
            objMap = CType(mencStore(strPNFileName), Map)
        Else
            Dim blnUseQueueMarkerAddon As Boolean
            objMap = New Map(docArg, blnEnableUpgrades)
            ' The map keeps the caller's path when it differs from FullName, so the stored map and
            ' its store key name the same file.
            If strFullPathAndFileName <> docArg.FullName Then objMap.FullPathAndFileName = strFullPathAndFileName
            mencStore.Add(objMap, strPNFileName)
            ' Add in the menu commands for Process Navigator. Use root commands to allow access by
            ' all windows. The PNLAYOUTPAGECOMMAND affects the active window only.

            Using objInterface As SolutionXmlFileInterface = New VisioInterface.VisioAPISolutionXmlFileInterface(docArg)
                ' NoVbaSupported decides whether menu items call the QUEUEMARKEREVENT add-on or
                ' document macros. The interface is disposed as soon as that flag has been read.
                blnUseQueueMarkerAddon = objInterface.NoVbaSupported
            End Using

            If Not VisioSupport.UseRibbonUi() Then AddMenu(docArg, blnUseQueueMarkerAddon)
        End If
    End Sub

    ''' <summary>
    ''' Every non-null deliverable of every stored map. The result is cached in Static locals, which
    ''' VB keeps per instance for instance members, and is rebuilt when gProcessModel.gLastCalcFlag
    ''' changes. The same collection object is cleared and refilled, so a caller holding an earlier
    ''' result sees it change. Because the stored flag starts at 0, a model whose flag is still 0
    ''' gets the initial empty collection without a scan.
    ''' </summary>
    Public ReadOnly Property Deliverables() As Collection
        Get
            Static colDeliverables As New Collection
            Static dtmLastCalcFlag As Double = 0
            Dim objMap As Map
            Dim objDeliverable As Deliverable

            If gProcessModel.gLastCalcFlag = dtmLastCalcFlag And Not colDeliverables Is Nothing Then Return colDeliverables
            colDeliverables.Clear()
            For Each objMap In mencStore
                For Each objDeliverable In objMap.Deliverables
                    If Not objDeliverable Is Nothing Then colDeliverables.Add(objDeliverable)
                Next
            Next
            ' The flag is recorded only after a full rebuild, so a rebuild that throws is tried
            ' again on the next read.
            dtmLastCalcFlag = gProcessModel.gLastCalcFlag
            Return colDeliverables
        End Get

    End Property

    ''' <summary>
    ''' While True, Add for an open document does nothing, so documents opened during an export are
    ''' not registered.
    ''' </summary>
    Public Property ExportInProgress() As Boolean
        Get
            Return blnExportInProcess
        End Get
        Set(value As Boolean)
            blnExportInProcess = value
        End Set
    End Property

    ''' <summary>
    ''' Internal input deliverables on any page that appear as InputDeliverable in no matched pair.
    ''' Matching compares GlobalUniqueID, not object identity. Each rebuild creates a new
    ''' collection, so earlier results are left unchanged. Reading this property reads
    ''' MatchedDeliverablePairs, which runs its full join if its own cached flag is stale.
    ''' </summary>
    Public ReadOnly Property UnMatchedInputs As Collection
        Get
            Static mcolUnMatchedInputDeliverables As New Collection
            Static dtmLastCalcFlag As Double
            Dim blnDeliverableMatched As Boolean = False
            Dim objInputDeliverable As Deliverable

            If gProcessModel.gLastCalcFlag = dtmLastCalcFlag And Not mcolUnMatchedInputDeliverables Is Nothing Then Return mcolUnMatchedInputDeliverables

            mcolUnMatchedInputDeliverables = New Collection
            Dim colMatchedPairs As Collection = MatchedDeliverablePairs
            ' find input deliverables that are not matched to a partner

            For Each objPage As MapPage In Me.MapPages
                For Each objInputDeliverable In objPage.PageInputs
                    blnDeliverableMatched = False
                    For Each objPair As MatchedDeliverablePair In colMatchedPairs
                        If objPair.InputDeliverable.GlobalUniqueID = objInputDeliverable.GlobalUniqueID Then
                            blnDeliverableMatched = True
                            Exit For
                        End If
                    Next
                    If blnDeliverableMatched = False Then
                        ' External inputs are left out here; E2ESourceDeliverables adds them
                        ' separately. Items are keyed by GlobalUniqueID, and Collection.Add throws
                        ' ArgumentException if the same GUID is reached twice.
                        If objInputDeliverable.InternalStatus = Deliverable.trInternalStatus.trInternal Then mcolUnMatchedInputDeliverables.Add(objInputDeliverable, objInputDeliverable.GlobalUniqueID)
                    End If
                Next
            Next

            dtmLastCalcFlag = gProcessModel.gLastCalcFlag
            Return mcolUnMatchedInputDeliverables

        End Get
    End Property

    ''' <summary>
    ''' Mirror of UnMatchedInputs for outputs, checked against each pair's OutputDeliverable. Unlike
    ''' the inputs, these items are added without a key, so a repeated deliverable is kept rather
    ''' than thrown on. Each page name and each output name is also sent as a progress message.
    ''' </summary>
    Public ReadOnly Property UnMatchedOutputs() As Collection
        Get
            Static mcolUnMatchedOutputDeliverables As New Collection
            Static dtmLastCalcFlag As Double
            Dim blnDeliverableMatched As Boolean = False
            Dim objOutputDeliverable As Deliverable


            If gProcessModel.gLastCalcFlag = dtmLastCalcFlag And Not mcolUnMatchedOutputDeliverables Is Nothing Then Return mcolUnMatchedOutputDeliverables

            mcolUnMatchedOutputDeliverables = New Collection
            Dim colMatchedPairs As Collection = MatchedDeliverablePairs
            ' find output deliverables that are not matched to a partner

            For Each objPage As MapPage In Me.MapPages
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage(objPage.ParentMap.FullPathAndFileName & ":" & objPage.Name, MessageStatus.trMedium)
                    For Each objOutputDeliverable In objPage.PageOutputs
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage(objOutputDeliverable.Name, MessageStatus.trMedium)
                        blnDeliverableMatched = False
                        For Each objPair As MatchedDeliverablePair In colMatchedPairs
                            If objPair.OutputDeliverable.GlobalUniqueID = objOutputDeliverable.GlobalUniqueID Then
                                blnDeliverableMatched = True
                                Exit For
                            End If
                        Next
                        If blnDeliverableMatched = False Then
                            If objOutputDeliverable.InternalStatus = Deliverable.trInternalStatus.trInternal Then mcolUnMatchedOutputDeliverables.Add(objOutputDeliverable)
                        End If
                    Next
                Next

            dtmLastCalcFlag = gProcessModel.gLastCalcFlag
            Return mcolUnMatchedOutputDeliverables

        End Get
    End Property

    ''' <summary>
    ''' Start points for end-to-end paths. The first part is the unmatched internal inputs. The
    ''' second part is every deliverable on every page whose ConnectedStatus is trInput and whose
    ''' InternalStatus is trExternal. Both parts are keyed by GlobalUniqueID. UnMatchedInputs holds
    ''' only internal deliverables, so the two parts cannot share an entry, but a GUID repeated
    ''' within the second part throws ArgumentException.
    ''' </summary>
    Public ReadOnly Property E2ESourceDeliverables() As Collection
        Get
            Static mcolE2ESourceDeliverables As New Collection
            Static dtmLastCalcFlag As Double

            If gProcessModel.gLastCalcFlag = dtmLastCalcFlag And Not mcolE2ESourceDeliverables Is Nothing Then Return mcolE2ESourceDeliverables

            mcolE2ESourceDeliverables = New Collection
            For Each objUnMatchedInput As Deliverable In UnMatchedInputs
                mcolE2ESourceDeliverables.Add(objUnMatchedInput, objUnMatchedInput.GlobalUniqueID)
            Next

            For Each objMapPage As MapPage In Me.MapPages
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Finding E2E Triggers in " & FileSupport.GetRelativePathFromMMR(objMapPage.ParentMap.FullPathAndFileName) & ":" & objMapPage.Name, MessageStatus.trMedium)
                For Each objDeliverable As Deliverable In objMapPage.Deliverables
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage(objDeliverable.Name, MessageStatus.trHigh)
                    If objDeliverable.ConnectedStatus = Deliverable.trConnectedStatus.trInput And objDeliverable.InternalStatus = Deliverable.trInternalStatus.trExternal Then
                        mcolE2ESourceDeliverables.Add(objDeliverable, objDeliverable.GlobalUniqueID)
                    End If
                Next
            Next

            dtmLastCalcFlag = gProcessModel.gLastCalcFlag
            Return mcolE2ESourceDeliverables
        End Get
    End Property

    ''' <summary>
    ''' All activities of all stored maps. On a rebuild a new collection replaces the cached one, so
    ''' a result handed out earlier keeps its old contents.
    ''' </summary>
    Public ReadOnly Property Activities() As Collection
        Get
            Static mcolActivities As New Collection
            Static dtmLastCalcFlag As Double
            Dim objMap As Map
            Dim objActivity As Activity

            If gProcessModel.gLastCalcFlag = dtmLastCalcFlag And Not mcolActivities Is Nothing Then Return mcolActivities

            mcolActivities.Clear()

            mcolActivities = New Collection
            For Each objMap In mencStore
                For Each objActivity In objMap.Activities
                    If Not objMap Is Nothing Then mcolActivities.Add(objActivity)
                Next
            Next

            dtmLastCalcFlag = gProcessModel.gLastCalcFlag
            Return mcolActivities
        End Get
    End Property

    ''' <summary>
    ''' All E2EPs of all maps, keyed as in each map's dictionary. Dictionary.Add throws
    ''' ArgumentException on a repeated key. The handler reports the clash with the page and file
    ''' names and keeps the first E2EP, so the rebuild still completes.
    ''' </summary>
    Public ReadOnly Property E2EPs() As Dictionary(Of String, E2EP)
        Get
            Static menyE2EPs As New Dictionary(Of String, E2EP)
            Static dtmLastCalcFlag As Double
            Dim objMap As Map
            Dim objE2EP As KeyValuePair(Of String, E2EP)

            If gProcessModel.gLastCalcFlag = dtmLastCalcFlag And Not menyE2EPs Is Nothing Then Return menyE2EPs

            menyE2EPs.Clear()

            menyE2EPs = New Dictionary(Of String, E2EP)
            For Each objMap In mencStore
                For Each objE2EP In objMap.E2EPs
                    If Not objMap Is Nothing Then
                        Try
                            menyE2EPs.Add(objE2EP.Key, objE2EP.Value)
                        Catch objArgumentException As ArgumentException
                            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Duplicate E2EP Object", "The E2EP Object on page """ & objE2EP.Value.MapPage.Name & """ in file " & objE2EP.Value.MapPage.ParentDocumentBase.FullPathAndFileName & " has a conflicitng UniqueID and needs to be recreated. Delete the E2EP object and recreate.")
                        End Try
                    End If
                Next
            Next

            dtmLastCalcFlag = gProcessModel.gLastCalcFlag
            Return menyE2EPs
        End Get
    End Property

    ''' <summary>
    ''' Not cached. Each read walks every stored map and returns a new list of its non-null nodes,
    ''' so reading this inside a loop repeats the full walk every time.
    ''' </summary>
    Public ReadOnly Property Nodes As ObjectModel.Collection(Of Node)
        Get
            Dim objMap As Map
            Dim objNode As Node
            Dim colNodes As New Collection(Of Node)

            For Each objMap In mencStore
                For Each objNode In objMap.Nodes
                    If Not objNode Is Nothing Then colNodes.Add(objNode)
                Next
            Next

            Return colNodes
        End Get
    End Property

    ''' <summary>
    ''' Starts at 1, so with no nodes, or with every node at level 1 or below, the result is 1.
    ''' Nodes at levels 1, 3 and 2 give 3.
    ''' </summary>
    Public ReadOnly Property MaximumLevel As Integer
        Get
            Dim intLevel As Integer = 1

            For Each objNode As Node In Nodes
                If objNode.Level > intLevel Then intLevel = objNode.Level
            Next

            Return intLevel
        End Get
    End Property

    ''' <summary>
    ''' Default property, so Maps(2) returns the level-2 nodes across all maps, in map order and
    ''' then node order. A level that no node has gives an empty list.
    ''' </summary>
    Default Public ReadOnly Property NodesAtLevel(ByVal intLevel As Integer) As ObjectModel.Collection(Of Node)
        Get
            Dim objMap As Map
            Dim objNode As Node
            Dim colNodes As New Collection(Of Node)

            For Each objMap In mencStore
                For Each objNode In objMap.Nodes
                    If Not objNode Is Nothing Then If objNode.Level = intLevel Then colNodes.Add(objNode)
                Next
            Next

            Return colNodes
        End Get
    End Property


    ''' <summary>
    ''' Gives every node at one level a MapRank that counts across all maps. Page ranks are reset
    ''' before they are read. Nodes are then taken rank by rank from 1 up to the highest, and each
    ''' gets the next counter value starting at 0; within one rank, the order from NodesAtLevel
    ''' decides. Page ranks 2, 1, 2 give MapRank values 1, 0, 2. Nodes whose PageRank is below 1 get
    ''' no new MapRank.
    ''' </summary>
    Public Sub RefreshNodeAutoNumber(intLevel As Integer)
        Dim colDeliverablesToAutoNumber As New Collection(Of Node)
        Dim objNodeCollectionAtLevel As Collection(Of Node) = NodesAtLevel(intLevel)
        Dim objNode As Node
        Dim intNodeRank As Integer
        Dim intMaxNodeRank As Integer
        Dim lngCounter As Integer
        Dim lngNDX As Integer
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Refreshing Auto-Number", MessageStatus.trHigh)

        ' Reset the counters
        For Each objNode In objNodeCollectionAtLevel
            objNode.ResetPageRank()
        Next objNode

        ' get the highest page rank in this level
        For Each objNode In objNodeCollectionAtLevel
            intNodeRank = objNode.PageRank
            If intNodeRank > intMaxNodeRank Then intMaxNodeRank = intNodeRank
        Next objNode

        ' loop throuth the levels and create the autonumber in order of Page Rank
        lngCounter = 0
        ' intMaxNodeRank starts at 0, so if no node ranks above 0 this loop does not run and
        ' nothing is numbered.
        For intNodeRank = 1 To intMaxNodeRank
            colDeliverablesToAutoNumber = New Collection(Of Node)
            For Each objNode In objNodeCollectionAtLevel
                ' start assigning the autonumber to the nodes of the lowest rank in this level
                ' and work up the ranks (if necessary) until we have done them all
                If objNode.PageRank = intNodeRank Then colDeliverablesToAutoNumber.Add(objNode)
            Next objNode

            For lngNDX = 0 To colDeliverablesToAutoNumber.Count - 1
                colDeliverablesToAutoNumber(lngNDX).MapRank = lngCounter
                lngCounter += 1
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same rank walk as RefreshNodeAutoNumber, but it returns the nodes in rank order instead of
    ''' writing MapRank. It still resets page ranks first, so reading it has that side effect. Nodes
    ''' with PageRank below 1 are left out, so the result can be shorter than NodesAtLevel.
    ''' </summary>
    Public ReadOnly Property NodesOrderedByPageRankAtLevel(ByVal intLevel As Integer) As ObjectModel.Collection(Of Node)
        Get
            Dim colSortedNodes As New Collection(Of Node)
            Dim intNodeRank As Integer
            Dim intMaxNodeRank As Integer
            Dim intLevelNodeRank As Integer
            Dim objNode As Node

            Dim objNodeCollectionAtLevel As Collection(Of Node) = NodesAtLevel(intLevel)

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Sequencing Nodes", MessageStatus.trHigh)

            ' Reset the counters
            For Each objNode In objNodeCollectionAtLevel
                objNode.ResetPageRank()
            Next objNode

            ' get the highest page rank in this level
            For Each objNode In objNodeCollectionAtLevel
                intLevelNodeRank = objNode.PageRank
                If intLevelNodeRank > intMaxNodeRank Then intMaxNodeRank = intLevelNodeRank
            Next objNode

            For intNodeRank = 1 To intMaxNodeRank
                For Each objNode In objNodeCollectionAtLevel
                    intLevelNodeRank = objNode.PageRank
                    If intLevelNodeRank = intNodeRank Then colSortedNodes.Add(objNode)
                Next
            Next

            Return colSortedNodes
        End Get
    End Property


    ''' <summary>
    ''' Every page of every map in gProcessModel.Maps, keyed by GlobalUniqueID; a GUID shared by two
    ''' pages makes Collection.Add throw ArgumentException. The list is rebuilt on every read.
    ''' </summary>
    Public ReadOnly Property MapPages() As Collection
        Get
            Dim colMapPages As New Collection
            Dim objMap As Map
            Dim objMapPage As MapPage

            For Each objMap In gProcessModel.Maps
                For Each objMapPage In objMap.MapPages
                    colMapPages.Add(objMapPage, objMapPage.GlobalUniqueID)
                Next objMapPage
            Next objMap
            Return colMapPages
        End Get
    End Property

    ''' <summary>
    ''' Files whose deliverables threw IOException during the last MatchedDeliverablePairs rebuild,
    ''' keyed by file path. The set is replaced at the start of each rebuild.
    ''' </summary>
    Private mencMatchedDeliverablePairsLockedFiles As New Encyclopaedia
    ''' <summary>
    ''' Tests every qualifying output against every qualifying input. A pair is kept when
    ''' AreDeliverablesLinked accepts it under the model's OPC link type and both deliverables share
    ''' a Level. The cost is outputs × inputs link tests: 20 outputs and 30 inputs give 600. The
    ''' Static collection is cleared and reused, so a caller holding it sees the new pairs. The
    ''' result is cached until the calc flag changes.
    ''' </summary>
    Public ReadOnly Property MatchedDeliverablePairs() As Collection
        Get
            Static mcolMatchedDeliverablePairs As New Collection
            Static dtmLastCalcFlag As Double
            ' intItems is the integer counter for mcolMatchedDeliverablePairs
            Dim intItems As Integer
            Dim colOutputCandidates As Collection
            Dim colInputCandidates As Collection
            Dim colPageInputs As Collection
            Dim colPageOutputs As Collection
            Dim objInputDeliverable As Deliverable
            Dim objOutputDeliverable As Deliverable
            Dim objPage As MapPage
            Dim blnSkipPage As Boolean
            Dim lngNDX As Integer
            Dim intOPCLinkType As ProcessNavigatorConstants.enumOPCLinkType
            Dim objLockedFile As MatchedDeliverablePairsLockedFile


            If gProcessModel.gLastCalcFlag = dtmLastCalcFlag And Not mcolMatchedDeliverablePairs Is Nothing Then Return mcolMatchedDeliverablePairs
            mcolMatchedDeliverablePairs.Clear()
            colOutputCandidates = New Collection
            colInputCandidates = New Collection

            ' #** set OPC Link Type here
            intOPCLinkType = gProcessModel.OPCLinkType

            ' Reset here, so files found locked in an earlier rebuild are tried again.
            mencMatchedDeliverablePairsLockedFiles = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia

            ' ******************************************* Name Matching
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Identifying Process Pathways", MessageStatus.trMedium)
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Applying Name Matching", MessageStatus.trMedium)
            For Each objPage In Me.MapPages
                blnSkipPage = False
                ' The set was just emptied, so this skips a page only when an earlier page of the
                ' same file has already thrown an IOException in this rebuild.
                If mencMatchedDeliverablePairsLockedFiles.Contains(objPage.ParentMap.FullPathAndFileName) Then
                    blnSkipPage = True
                Else
                    ' Only collect input candidates for the 'Big Left Outer Join'
                    colPageInputs = objPage.PageInputs
                    For lngNDX = 1 To colPageInputs.Count
                        If blnSkipPage Then Exit For
                        objInputDeliverable = CType(colPageInputs(lngNDX), Deliverable)
                        Dim blnMD As Boolean
                        Try
                            ' An IOException here marks the whole file as locked for this rebuild.
                            ' Inputs gathered from this page before the exception stay candidates,
                            ' and the page's outputs are not read.
                            blnMD = DeliverableQualifiesForOPCProcessing(objInputDeliverable)
                        Catch objIOException As System.IO.IOException
                            objLockedFile = New MatchedDeliverablePairsLockedFile(objPage.ParentMap.FullPathAndFileName, objIOException)
                            mencMatchedDeliverablePairsLockedFiles.Add(objLockedFile, objPage.ParentMap.FullPathAndFileName)
                            blnSkipPage = True
                        End Try
                        If Not blnSkipPage Then
                            If blnMD Then colInputCandidates.Add(objInputDeliverable)
                        End If
                    Next
                    If Not blnSkipPage Then
                        ' Only collect output candidates for the 'Big Left Outer Join'
                        colPageOutputs = objPage.PageOutputs
                        For lngNDX = 1 To colPageOutputs.Count
                            If blnSkipPage Then Exit For
                            objOutputDeliverable = CType(colPageOutputs(lngNDX), Deliverable)
                            Dim blnMD As Boolean
                            Try
                                blnMD = DeliverableQualifiesForOPCProcessing(objOutputDeliverable)
                            Catch objIOException As System.IO.IOException
                                objLockedFile = New MatchedDeliverablePairsLockedFile(objPage.ParentMap.FullPathAndFileName, objIOException)
                                mencMatchedDeliverablePairsLockedFiles.Add(objLockedFile, objPage.ParentMap.FullPathAndFileName)
                                blnSkipPage = True
                            End Try
                            If Not blnSkipPage Then
                                If blnMD Then colOutputCandidates.Add(objOutputDeliverable)
                            End If
                        Next
                    End If
                End If
                gProcessModel.EventProgress.RaiseDisplayProgressMessage(objPage.Name, MessageStatus.trMedium)
            Next objPage

            ' ******************************************* Level Matching
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Applying Level Matching", MessageStatus.trMedium)
            ' Actually join the candidate deliverables in Level 1
            For Each objOutputDeliverable In colOutputCandidates
                For Each objInputDeliverable In colInputCandidates
                    ' A deliverable is never paired with itself, judged by GlobalUniqueID.
                    If objInputDeliverable.GlobalUniqueID <> objOutputDeliverable.GlobalUniqueID Then
                        If AreDeliverablesLinked(objInputDeliverable, objOutputDeliverable, intOPCLinkType) Then
                            Try
                                ' Linked deliverables on different levels are dropped without a
                                ' message.
                                If objInputDeliverable.Level = objOutputDeliverable.Level Then
                                    intItems += 1 '  use a separate counter for MatchPairs, but equal to the number of items in the collection
                                    ' intItems starts at 0 on every rebuild, so pairs are numbered
                                    ' from 1 and the last number equals the collection's Count.
                                    Dim objNewPair As New MatchedDeliverablePair(intItems, objInputDeliverable, objOutputDeliverable)
                                    mcolMatchedDeliverablePairs.Add(objNewPair)
                                End If
                            Catch objCircularityException As CircularityException
                                gProcessModel.EventProgress.RaiseUnanticipatedException(objInputDeliverable.Name & " is part of a circularity and has been ignored.", objCircularityException)
                            End Try
                        End If
                    End If
                Next objInputDeliverable
                gProcessModel.EventProgress.RaiseDisplayProgressMessage(objOutputDeliverable.Name, MessageStatus.trMedium)
            Next objOutputDeliverable

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Finished Identifying Process Pathways", MessageStatus.trMedium)
            dtmLastCalcFlag = gProcessModel.gLastCalcFlag
            Return mcolMatchedDeliverablePairs
        End Get
    End Property

    ''' <summary>
    ''' Returns the files recorded by the most recent rebuild of MatchedDeliverablePairs, so it is
    ''' current only after that property has been read.
    ''' </summary>
    Public ReadOnly Property MatchedDeliverablePairsLockedFiles As Collection
        Get
            If Not mencMatchedDeliverablePairsLockedFiles Is Nothing Then
                Return mencMatchedDeliverablePairsLockedFiles.Items
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Live collection. ClearComponentErrors swaps in a new one, so references taken earlier keep
    ''' the old errors.
    ''' </summary>
    Private mcolComponentErrors As New Collection
    Public ReadOnly Property ComponentErrors() As Collection
        Get
            Return mcolComponentErrors
        End Get
    End Property

    ''' <summary>
    ''' lngMatchFailed is 0, and ProcessCandidates relies on that value in its non-zero test.
    ''' </summary>
    Private Enum trPairReturnType As Integer
        lngError = -1
        lngMatchFailed = 0
        lngFirstIsInput = 1
        lngFirstIsOutput = 2
    End Enum
    ''' <summary>
    ''' Takes the ConnectedStatus of the first candidate and scans forward from the second. It stops
    ''' at the first candidate whose status differs, or when both are trBoth. Statuses Input, Input,
    ''' Output stop at the third candidate. Nothing entries after the first are stepped over, but
    ''' the first entry is read directly and so must not be Nothing.
    ''' </summary>
    Private Function ProcessMatchingCandidates(colCandidates As Collection) As Boolean
        ' Function DOESN'T return True of successful otherwise returns False
        ProcessMatchingCandidates = Nothing
        Dim blnMatchFound As Boolean = False
        Dim blnKeepTrying As Boolean
        Dim blnSecondPassHit As Boolean
        Dim intNDX As Integer

        Dim intCandidateCount As Integer = colCandidates.Count
        intNDX = 1

        If intCandidateCount > 0 Then
            Dim objPrimary = DirectCast(colCandidates(intNDX), Deliverable)
            Dim eConPrime As Deliverable.trConnectedStatus = objPrimary.ConnectedStatus
            If eConPrime = Deliverable.trConnectedStatus.trBoth Then blnSecondPassHit = True
            blnKeepTrying = True
            Do While blnKeepTrying
                intNDX += 1
                If intNDX > intCandidateCount Then
                    blnKeepTrying = False
                    Exit Do
                End If
                objPrimary = DirectCast(colCandidates(intNDX), Deliverable)
                If Not objPrimary Is Nothing Then
                    Dim eConSecond As Deliverable.trConnectedStatus = objPrimary.ConnectedStatus
                    ' we've found a second match

                    If eConPrime <> eConSecond Then
                        blnMatchFound = True
                        blnKeepTrying = False
                    Else
                        ' we've found a 'both' input and 'both' output match. This won't be
                        ' useful on it's own - can't create a value for E2E. Therefore this is
                        ' only of use as a match for something else and must be flagged as such
                        ' Then we do a second pass to find it
                        If eConPrime = Deliverable.trConnectedStatus.trBoth And eConSecond = Deliverable.trConnectedStatus.trBoth Then
                            blnMatchFound = True
                            blnKeepTrying = False
                        End If

                    End If
                End If
            Loop


        End If

    End Function


    ''' <summary>
    ''' Each map saves its own selection; RestoreSelections walks the same store to put them back.
    ''' </summary>
    Public Sub SaveSelections()
        Dim objMap As Map

        For Each objMap In mencStore
            objMap.SaveSelection()
        Next
    End Sub

    Public Sub RestoreSelections()
        Dim objMap As Map

        For Each objMap In mencStore
            objMap.RestoreSelection()
        Next
    End Sub

    ''' <summary>
    ''' Passes the Process Navigator template file name to the two-argument overload.
    ''' </summary>
    Public Overloads Overrides Sub BeginVisioScope(ByVal strFullPathAndFilename As String)
        BeginVisioScope(strFullPathAndFilename, ProcessNavigatorSupport.TemplateFileName)
    End Sub

    ''' <summary>
    ''' Opens the file, or creates it from the Process Navigator template, through
    ''' CreateOrOpenDocument. CType throws InvalidCastException if that call returns anything other
    ''' than a Map.
    ''' </summary>
    Public Function CreateOrOpenMap(ByVal strFullPathAndFileName As String) As Map
        Return CType(CreateOrOpenDocument(strFullPathAndFileName, ProcessNavigatorSupport.TemplateFileName), Map)
    End Function

    ''' <summary>
    ''' Collects the top-level activities of each stored map. A map that throws CircularityException
    ''' is reported and removed from the store with Delete, so none of its activities are returned.
    ''' </summary>
    Friend ReadOnly Property TopLevelActivities() As Collection
        Get
            Dim colResults As New Collection
            Dim colMapResults As Collection
            Dim objMap As Map
            Dim objActivity As Activity

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Finding Activities at the root of the hierarchy.", MessageStatus.trMedium)
            For Each objMap In mencStore
                gProcessModel.EventProgress.RaiseDisplayProgressMessage(objMap.FullPathAndFileName, MessageStatus.trMedium)
                ' Rather than error, raise warning to user and prevent error by excluding all activities involved in a transitive closure
                ' from Drilldown
                Try
                    colMapResults = objMap.TopLevelActivities
                    If colMapResults.Count > 0 Then
                        For Each objActivity In colMapResults
                            colResults.Add(objActivity)
                        Next
                    End If
                Catch objCircularityException As CircularityException
                    gProcessModel.EventProgress.RaiseUnanticipatedException(objMap.FullPathAndFileName & " contains a circularity and will be removed from the processing scope in order to continue.", objCircularityException)
                    Delete(objMap.FullPathAndFileName)
                End Try
            Next

            Return colResults
        End Get
    End Property


    ''' <summary>
    ''' Decides the role of the first deliverable in a candidate pair. Input with Output or Both
    ''' gives lngFirstIsInput, and Output with Input or Both gives lngFirstIsOutput. Both with
    ''' Output or Both gives lngFirstIsInput, and Both with anything else gives lngFirstIsOutput.
    ''' Any other pairing, a Nothing argument, or two deliverables on the same page of the same file
    ''' gives lngMatchFailed. Both on page A with Input on page B gives lngFirstIsOutput.
    ''' </summary>
    Private Function ProcessCandidates(ByRef objFirstDeliverable As Deliverable, ByRef objSecondDeliverable As Deliverable) As trPairReturnType
        Try
            ProcessCandidates = trPairReturnType.lngMatchFailed
            If Not objFirstDeliverable Is Nothing And Not objSecondDeliverable Is Nothing Then
                Dim conFirst As Deliverable.trConnectedStatus = objFirstDeliverable.ConnectedStatus
                Dim conSecond As Deliverable.trConnectedStatus = objSecondDeliverable.ConnectedStatus

                Select Case conFirst
                    Case Deliverable.trConnectedStatus.trInput
                        If conSecond = Deliverable.trConnectedStatus.trOutput Or conSecond = Deliverable.trConnectedStatus.trBoth Then ProcessCandidates = trPairReturnType.lngFirstIsInput
                    Case Deliverable.trConnectedStatus.trOutput
                        If conSecond = Deliverable.trConnectedStatus.trInput Or conSecond = Deliverable.trConnectedStatus.trBoth Then ProcessCandidates = trPairReturnType.lngFirstIsOutput
                    Case Deliverable.trConnectedStatus.trBoth
                        ' If we have matched a BOTH with a BOTH, we need to make a single virtual input/output pair. Otherwise their links will be lost.
                        ' Similarly for an input linked to a both or an output linked to a both
                        If conSecond = Deliverable.trConnectedStatus.trOutput Or conSecond = Deliverable.trConnectedStatus.trBoth Then
                            ProcessCandidates = trPairReturnType.lngFirstIsInput
                        Else
                            ProcessCandidates = trPairReturnType.lngFirstIsOutput
                        End If
                End Select
                If ProcessCandidates <> 0 Then
                    ' Same file and same page name counts as no match, so a pair has to cross
                    ' pages or files.
                    If objFirstDeliverable.ParentMap.FullPathAndFileName = objSecondDeliverable.ParentMap.FullPathAndFileName Then
                        If objFirstDeliverable.MapPage.Name = objSecondDeliverable.MapPage.Name Then
                            ProcessCandidates = trPairReturnType.lngMatchFailed
                        End If
                    End If
                End If

            End If
        Catch objException As Exception
            ' lngError is set before rethrowing, but the exception still reaches the caller.
            ProcessCandidates = trPairReturnType.lngError
            Throw objException
        End Try
    End Function

    ''' <summary>
    ''' Writes the flag to a ShowLevelAndID cell on every page's ShapeSheet, creating the property
    ''' if it is missing. Chr(61) is "=", so True becomes the formula "=TRUE".
    ''' </summary>
    Public Sub SetShowLevelAndID(ByRef blnShowLevelAndID As Boolean)
        Dim objMapPage As MapPage
        Dim objPageProperty As Visio.Cell

        For Each objMapPage In Me.MapPages
            ' set the 'show level and ID' property
            objPageProperty = VisioSupport.GetOrMakeCustomProperty(objMapPage.Source.PageSheet, "ShowLevelAndID", True, False)
            VisioSupport.SetFormula(objPageProperty, Chr(61) & UCase(CStr(blnShowLevelAndID)), False)
        Next

    End Sub


    ''' <summary>
    ''' Writes the enum's integer value as a page formula on every page; a value of 2 becomes "=2".
    ''' </summary>
    Public Sub SetAdditionalInfo(ByVal intAdditionalInfo As ProcessNavigatorConstants.enumActivityAdditionalInfo)
        Dim objMapPage As MapPage
        Dim objPageProperty As Visio.Cell
        Dim intInfoSelection As Integer = intAdditionalInfo

        For Each objMapPage In Me.MapPages
            objPageProperty = VisioSupport.GetOrMakeCustomProperty(objMapPage.Source.PageSheet, "AdditionalInfo", True, False)
            VisioSupport.SetFormula(objPageProperty, Chr(61) & intInfoSelection, False)
        Next

    End Sub

    ''' <summary>
    ''' Builds a Process Navigator menu at position 7 of the built-in menu set with ID 2 and
    ''' attaches it to this document only, through SetCustomMenus at the end. When
    ''' blnUseQueueMarkerAddon is True, each item runs the QUEUEMARKEREVENT add-on with a command
    ''' name in AddOnArgs. Otherwise it calls a macro in the document's ThisDocument module. Add
    ''' calls whose result is not configured create entries with no caption or action.
    ''' </summary>
    Protected Overrides Sub AddMenu(ByRef docObj As Visio.Document, Optional blnUseQueueMarkerAddon As Boolean = False)
        ' no need to execute this if ribbon UI is in use
        Dim visApp As Visio.Application
        Dim visUiObject As Visio.UIObject
        Dim visMenusets As Visio.MenuSets
        Dim visMenuset As Visio.MenuSet
        Dim visMenus As Visio.Menus
        Dim visMenu As Visio.Menu
        Dim visMenuItems As Visio.MenuItems
        Dim visMenuItem As Visio.MenuItem
        Dim visHelpMenuItems As Visio.MenuItems
        Dim visWebMenuItems As Visio.MenuItems
        ' Separates the command from its arguments in AddOnArgs. Auto-Layout sends
        ' "PNLAYOUTSHAPES||", and web-page items send "PNOPENWEBPAGEFROMENUM|" followed by the
        ' page enum.
        Dim strDelimiter As String = "|"

        visApp = docObj.Application
        visUiObject = visApp.BuiltInMenus
        visMenusets = visUiObject.MenuSets
        visMenuset = visMenusets.ItemAtID(2)
        visMenus = visMenuset.Menus
        visMenu = visMenus.AddAt(7)
        visMenu.Caption = "&Process Navigator"
        visMenuItems = visMenu.MenuItems

            visMenuItem = visMenuItems.Add()
            With visMenuItem
                .Caption = "&Auto-Layout"
                .ActionText = "Auto-Layout this page"
                .MiniHelp = "Auto-Layout this page"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = String.Format("PNLAYOUTSHAPES{0}{1}", strDelimiter, strDelimiter)
                Else
                    .AddOnName = "ThisDocument.AutoLayout"
                End If

            End With

            visMenuItem = visMenuItems.Add()
            With visMenuItem
                .Caption = "A&uto-Layout Positional Override"
                .ActionText = "Apply a positional override for Auto-Layout"
                .MiniHelp = "Apply a positional override to the selected shapes for Auto-Layout"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = "PNPOSITIONALOVERRIDE"
                Else
                    .AddOnName = "ThisDocument.QueueMarkerEvent(""PNPOSITIONALOVERRIDE"")"
                End If

            End With


            visMenuItem = visMenuItems.Add()

            visMenuItem = visMenuItems.Add()
            With visMenuItem
                .Caption = "&Shape Properties"
                .ActionText = "Load shape properties"
                .MiniHelp = "Loads the properties for the selected shape"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = "PNPROPERTIES"
                Else
                    .AddOnName = "ThisDocument.Properties"
                End If
            End With

            visMenuItem = visMenuItems.Add()
            With visMenuItem
                .Caption = "&Drill-Down"
                .ActionText = "Decompose the currently selected Activity or Deliverable"
                .MiniHelp = "Decomposes the currently selected Activity or Deliverable"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = "PNDRILLDOWN"
                Else
                    .AddOnName = "ThisDocument.DrillDown"
                End If
            End With

            visMenuItem = visMenuItems.Add()

            visMenuItem = visMenuItems.Add()
            With visMenuItem
                .Caption = "&Options..."
                .ActionText = "Configure Process Navigator"
                .MiniHelp = "Shows the Process Navigator Options form"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = "PNCONFIGURE"
                Else
                    .AddOnName = "ThisDocument.Configure"
                End If
            End With

            visMenuItem = visMenuItems.Add()

            visMenuItem = visMenuItems.Add()
            ' Help becomes a submenu; items added to visHelpMenuItems appear under it.
            visMenuItem.Caption = "&Help"
            visHelpMenuItems = visMenuItem.MenuItems      ' go down a level

            visMenuItem = visHelpMenuItems.Add()
            With visMenuItem
                .Caption = "&Process Navigator Help"
                .ActionText = "Show Process Navigator Help"
                .MiniHelp = "Shows the Process Navigator Help File"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = String.Format("PNHELP{0}{1}", strDelimiter, strDelimiter)
                Else
                    .AddOnName = "ThisDocument.Help"
                End If
            End With

            visMenuItem = visHelpMenuItems.Add()

            visMenuItem = visHelpMenuItems.Add()
            With visMenuItem
                .Caption = "Activation &Status"
                .ActionText = "Show the Renvarex Activation Status"
                .MiniHelp = "Shows the Renvarex Activation Status and allows you to enter a new Activation Code"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = "PNACTIVATIONSTATUS"
                Else
                    .AddOnName = "ThisDocument.QueueMarkerEvent(""PNACTIVATIONSTATUS"")"
                End If
            End With

            visMenuItem = visHelpMenuItems.Add()
            With visMenuItem
                .Caption = "&Check for Updates"
                .ActionText = "Check the web for updates"
                .MiniHelp = "Checks the web for updates to Process Navigator"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = "PNCHECKFORUPDATES"
                Else
                    .AddOnName = "ThisDocument.QueueMarkerEvent(""PNCHECKFORUPDATES"")"
                End If
            End With

            visMenuItem = visHelpMenuItems.Add()
            visMenuItem = visHelpMenuItems.Add()

            visMenuItem.Caption = "&Process Navigator on the Web"
            ' The last item added under Help becomes a further submenu that holds the four web
            ' page links.
            visWebMenuItems = visMenuItem.MenuItems      ' go down a level

            visMenuItem = visWebMenuItems.Add()
            With visMenuItem
                .Caption = "&Support Home"
                .ActionText = "Open Process Navigator Support Home"
                .MiniHelp = "Opens the Process Navigator Support Home Web Page"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = String.Format("PNOPENWEBPAGEFROMENUM{0}{1}", strDelimiter, ProcessNavigatorConstants.enumWebPage.trWebSupportHome)
                Else
                    .AddOnName = "ThisDocument.QueueMarkerEvent(""PNOPENWEBPAGEFROMENUM" & strDelimiter & CInt(ProcessNavigatorConstants.enumWebPage.trWebSupportHome) & """)"
                End If
            End With

            visMenuItem = visWebMenuItems.Add()
            With visMenuItem
                .Caption = "&FAQs"
                .ActionText = "Open Process Navigator FAQs"
                .MiniHelp = "Opens the Process Navigator FAQs Web Page"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = String.Format("PNOPENWEBPAGEFROMENUM{0}{1}", strDelimiter, ProcessNavigatorConstants.enumWebPage.trWebSupportFAQs)
                Else
                    .AddOnName = "ThisDocument.QueueMarkerEvent(""PNOPENWEBPAGEFROMENUM" & strDelimiter & CInt(ProcessNavigatorConstants.enumWebPage.trWebSupportFAQs) & """)"
                End If
            End With

            visMenuItem = visWebMenuItems.Add()
            With visMenuItem
                .Caption = "&Knowledge Base"
                .ActionText = "Open Process Navigator Knowledge Base"
                .MiniHelp = "Opens the Process Navigator Knowledge Base Web Page"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = String.Format("PNOPENWEBPAGEFROMENUM{0}{1}", strDelimiter, ProcessNavigatorConstants.enumWebPage.trWebSupportKB)
                Else
                    .AddOnName = "ThisDocument.QueueMarkerEvent(""PNOPENWEBPAGEFROMENUM" & strDelimiter & CInt(ProcessNavigatorConstants.enumWebPage.trWebSupportKB) & """)"
                End If
            End With

            visMenuItem = visWebMenuItems.Add()
            With visMenuItem
                .Caption = "S&upport Forum"
                .ActionText = "Open Process Navigator Support Forum"
                .MiniHelp = "Opens the Process Navigator Support Forum Web Page"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = String.Format("PNOPENWEBPAGEFROMENUM{0}{1}", strDelimiter, ProcessNavigatorConstants.enumWebPage.trWebSupportForum)
                Else
                    .AddOnName = "ThisDocument.QueueMarkerEvent(""PNOPENWEBPAGEFROMENUM" & strDelimiter & CInt(ProcessNavigatorConstants.enumWebPage.trWebSupportForum) & """)"
                End If
            End With

            visMenuItem = visHelpMenuItems.Add()
            visMenuItem = visHelpMenuItems.Add()
            With visMenuItem
                .Caption = "&About"
                .AddOnName = "ThisDocument.QueueMarkerEvent(""PNABOUT"")"
                .ActionText = "About Process Navigator"
                .MiniHelp = "Displays the Process Navigator About dialog"
                If blnUseQueueMarkerAddon Then
                    .AddOnName = "QUEUEMARKEREVENT"
                    .AddOnArgs = "PNABOUT"
                Else
                    .AddOnName = "ThisDocument.QueueMarkerEvent(""PNABOUT"")"
                End If
            End With

        ' commit the menu changes
        docObj.SetCustomMenus(visUiObject)
    End Sub


    ''' <summary>
    ''' Keyed by the same normalised name that the document Add computes. Calling this twice stores
    ''' one entry, which a single Add consumes.
    ''' </summary>
    Public Sub AddIgnoreOnce(ByVal strFullPathAndFileName As String)
        ' Sets the flag to ignore the next document add - this is to avoid a 'save new name' problem
        Dim strIndex As String = GetPNFileName(strFullPathAndFileName)
        With mencIgnoredFiles
            If Not .Contains(strIndex) Then .Add(strIndex, strIndex)
        End With
    End Sub

    ''' <summary>
    ''' Withdraws a pending ignore-once entry if it was never consumed; a missing entry is not an
    ''' error.
    ''' </summary>
    Public Sub RemoveIgnoreOnce(ByVal strFullPathAndFileName As String)
        Dim strIndex As String = GetPNFileName(strFullPathAndFileName)
        With mencIgnoredFiles
            If .Contains(strIndex) Then .Remove(strIndex)
        End With
    End Sub

    Public Sub ClearComponentErrors()
        mcolComponentErrors = New Collection
    End Sub

    ''' <summary>
    ''' Friend, so only code in this assembly can create a Maps.
    ''' </summary>
    Friend Sub New()
    End Sub

End Class
