' Holds the loaded Process Navigator documents (maps, process hierarchies, planning charts and
' end-to-end diagrams) in four collections. It answers questions across all four, such as
' flattened elements, whether a file is loaded and which type it has, and it adds or removes files
' through them. It also exports the maps as hierarchy and catalogue XML and drives a running Visio
' instance for selection, page names, saving and shutdown. Settings are read from and written to
' the current user's registry. Most of the code reports through mdlMain.gProcessModel rather than
' Me, and the constructor makes the newest instance that global until Dispose restores the
' previous one.
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Renvarex.Infrastructure
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects.VisioInterface

''' <summary>
''' Owns no unmanaged resources itself; Dispose only hands the global model and calling application
''' back to whatever they were before this instance was built.
''' </summary>
Public Class ProcessModel : Implements System.IDisposable


    ''' <summary>
    ''' Records one loaded file by path and document type, so RevertToSnapshot can later compare and
    ''' rebuild the loaded set.
    ''' </summary>
    Public Class SnapshotItem
        Public FullPathAndFileName As String
        Public DocumentType As ProcessNavigatorConstants.enumPNDocumentType
    End Class

    'Firstly, the events.
    Public Event VDXAdded(ByVal strFullPathAndFilename As String)
    Public Event VDXDeleted(ByVal strFullPathAndFilename As String)
    ''' <summary>
    ''' Friend Fire methods near the end of the class raise these events on behalf of other classes,
    ''' because VB lets only the declaring class raise its own events.
    ''' </summary>
    Public Event VDXLoadStatusChanged(ByVal strFullPathAndFilename As String, ByVal intLoadStatus As ProcessNavigatorConstants.enumLoadStatus)
    Public Event InvalidVDX(ByVal strFullPathAndFilename As String, ByVal strDescription As String)
    Public Event InVisioScope(ByVal strFullPathAndFilename As String)
    Public Event CacheStatusChanged(ByVal bolCacheStatus As Boolean)

    ''' <summary>
    ''' Win32 call that returns the thread id and writes the owning process id into lpdwProcessId;
    ''' CloseVisio uses it to find Visio's process from its window handle.
    ''' </summary>
    Private Declare Auto Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer

    ''' <summary>
    ''' Walks every page of every loaded map and gathers its relationships, skipping Nothing
    ''' entries. Duplicates are dropped through Collection.Contains, which compares using the
    ''' relationship's Equals, so a relationship reachable from several pages appears once.
    ''' </summary>
    Public ReadOnly Property AllRelationships() As Collection(Of Relationship)
        Get
            Dim col As New Collection(Of Relationship)
            For Each objMap As Map In Me.Maps
                For Each objMapPage As MapPage In objMap.MapPages
                    For Each objRelationship As Relationship In objMapPage.Relationships
                        If objRelationship IsNot Nothing Then
                            If Not col.Contains(objRelationship) Then
                                col.Add(objRelationship)
                            End If
                        End If
                    Next
                Next
            Next
            Return col
        End Get
    End Property

    ''' <summary>
    ''' Unlike AllRelationships, this deduplicates by key: each element is stored under its
    ''' MatchingReference string, so two different objects with the same reference keep only the
    ''' first one met. Both optional flags are passed straight to each map's own AllElements.
    ''' </summary>
    Public ReadOnly Property AllElements(Optional ByVal bolIncludeRelationships As Boolean = False, Optional ByVal includeOPCs As Boolean = False) As Microsoft.VisualBasic.Collection
        Get
            Dim col As New Microsoft.VisualBasic.Collection
            For Each objMap As Map In Me.Maps
                For Each objElement As ElementBase In objMap.AllElements(bolIncludeRelationships, includeOPCs)
                    If objElement IsNot Nothing Then
                        ' The key check must come before Add, because adding a duplicate key to a
                        ' Microsoft.VisualBasic.Collection throws.
                        If Not col.Contains(objElement.MatchingReference()) Then
                            col.Add(objElement, objElement.MatchingReference())
                        End If
                    End If
                Next
            Next
            Return col
        End Get
    End Property

    ''' <summary>
    ''' Captures paths and types in a fixed order (maps, hierarchies, planning charts, E2E
    ''' diagrams). The resulting array is plain data and does not track later loads or unloads.
    ''' </summary>
    Public Function SnapshotLoadedFiles() As SnapshotItem()
        Dim res As New List(Of SnapshotItem)

        For Each objMap As Map In Me.Maps
            res.Add(New SnapshotItem() With {.FullPathAndFileName = objMap.FullPathAndFileName, .DocumentType = ProcessNavigatorConstants.enumPNDocumentType.trMap})
        Next

        For Each objProcessHierarchy As ProcessHierarchy In Me.ProcessHierarchies
            res.Add(New SnapshotItem() With {.FullPathAndFileName = objProcessHierarchy.FullPathAndFileName, .DocumentType = ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy})
        Next

        For Each objPlanningChart As PlanningChart In Me.PlanningCharts
            res.Add(New SnapshotItem() With {.FullPathAndFileName = objPlanningChart.FullPathAndFileName, .DocumentType = ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart})
        Next

        For Each objE2EDiagram As E2EDiagram In Me.E2EDiagrams
            res.Add(New SnapshotItem() With {.FullPathAndFileName = objE2EDiagram.FullPathAndFileName, .DocumentType = ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram})
        Next

        Return res.ToArray()

    End Function

    ''' <summary>
    ''' Two passes. First every loaded document that has no snapshot entry with the same type and a
    ''' case-insensitively equal path is deleted; then every snapshot entry not yet loaded is added.
    ''' Example: loaded maps A and B, snapshot of map A plus planning chart C, so B is deleted, A is
    ''' untouched and C is added. A file loaded as one type but listed under another type is deleted
    ''' and then re-added with the snapshot's type.
    ''' </summary>
    Public Sub RevertToSnapshot(ByVal snapshot As SnapshotItem())
        'Takes an Array representing a snapshot of the map
        'and changes the Loaded Files so they match that snapshot

        For i As Integer = Me.Maps.Count To 1 Step -1
            ' The loop runs from Count down to 1 because the collections are 1-based and deleting
            ' an item shifts the later ones down; counting backwards keeps the unvisited indices
            ' valid.
            Dim strFullPathAndFileName As String = Me.Maps.Item(i).FullPathAndFileName
            'Delete any Maps that should not be there
            If snapshot.Where(Function(si) si.DocumentType = ProcessNavigatorConstants.enumPNDocumentType.trMap AndAlso String.Compare(si.FullPathAndFileName, strFullPathAndFileName, True) = 0).FirstOrDefault Is Nothing Then
                Me.Maps.Delete(strFullPathAndFileName)
            End If
        Next

        For i As Integer = Me.PlanningCharts.Count To 1 Step -1
            Dim strFullPathAndFileName As String = Me.PlanningCharts(i).FullPathAndFileName
            'Delete any PlanningCharts that should not be there
            If snapshot.Where(Function(si) si.DocumentType = ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart AndAlso String.Compare(si.FullPathAndFileName, strFullPathAndFileName, True) = 0).FirstOrDefault Is Nothing Then
                Me.PlanningCharts.Delete(strFullPathAndFileName)
            End If
        Next

        For i As Integer = Me.ProcessHierarchies.Count To 1 Step -1
            Dim strFullPathAndFileName As String = Me.ProcessHierarchies(i).FullPathAndFileName
            'Delete any Process Hierarchies that should not be there
            If snapshot.Where(Function(si) si.DocumentType = ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy AndAlso String.Compare(si.FullPathAndFileName, strFullPathAndFileName, True) = 0).FirstOrDefault Is Nothing Then
                Me.ProcessHierarchies.Delete(strFullPathAndFileName)
            End If
        Next

        For i As Integer = Me.E2EDiagrams.Count To 1 Step -1
            Dim strFullPathAndFileName As String = Me.E2EDiagrams(i).FullPathAndFileName
            'Delete any E2EDiagrams that should not be there
            If snapshot.Where(Function(si) si.DocumentType = ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram AndAlso String.Compare(si.FullPathAndFileName, strFullPathAndFileName, True) = 0).FirstOrDefault Is Nothing Then
                Me.E2EDiagrams.Delete(strFullPathAndFileName)
            End If
        Next

        ' IsLoaded guards each Add, so running the same snapshot twice does not try to load a file
        ' a second time.
        For Each si As SnapshotItem In snapshot
            Select Case si.DocumentType
                Case ProcessNavigatorConstants.enumPNDocumentType.trMap
                    If Not Me.Maps.IsLoaded(si.FullPathAndFileName) Then
                        Me.Maps.Add(si.FullPathAndFileName)
                    End If
                Case ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
                    If Not Me.PlanningCharts.IsLoaded(si.FullPathAndFileName) Then
                        Me.PlanningCharts.Add(si.FullPathAndFileName)
                    End If
                Case ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
                    If Not Me.ProcessHierarchies.IsLoaded(si.FullPathAndFileName) Then
                        Me.ProcessHierarchies.Add(si.FullPathAndFileName)
                    End If
                Case ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
                    If Not Me.E2EDiagrams.IsLoaded(si.FullPathAndFileName) Then
                        Me.E2EDiagrams.Add(si.FullPathAndFileName)
                    End If
            End Select
        Next

    End Sub


    ''' <summary>
    ''' Concatenates the four collections in a fixed order with no deduplication; a path loaded in
    ''' two collections would appear twice.
    ''' </summary>
    Public ReadOnly Property AllDocuments() As Collection(Of DocumentBase)
        Get
            Dim col As New Collection(Of DocumentBase)

            For Each objDocument As DocumentBase In Me.Maps
                col.Add(objDocument)
            Next

            For Each objDocument As DocumentBase In Me.ProcessHierarchies
                col.Add(objDocument)
            Next

            For Each objDocument As DocumentBase In Me.PlanningCharts
                col.Add(objDocument)
            Next

            For Each objDocument As DocumentBase In Me.E2EDiagrams
                col.Add(objDocument)
            Next

            Return col

        End Get
    End Property

    'Now the class. Declarations first
    Private objMaps As New Maps()
    Public ReadOnly Property Maps() As Maps
        Get
            Return Me.objMaps
        End Get
    End Property

    Private objProcessHierarchies As New ProcessHierarchies()
    Public ReadOnly Property ProcessHierarchies() As ProcessHierarchies
        Get
            Return Me.objProcessHierarchies
        End Get
    End Property

    Private objPlanningCharts As New PlanningCharts()
    Public ReadOnly Property PlanningCharts() As PlanningCharts
        Get
            Return Me.objPlanningCharts
        End Get
    End Property

    Private objE2EDiagrams As New E2EDiagrams()
    Public ReadOnly Property E2EDiagrams() As E2EDiagrams
        Get
            Return Me.objE2EDiagrams
        End Get
    End Property

    ''' <summary>
    ''' Registry value name read from the Process Navigator key itself, not the Analyst Edition
    ''' subkey; it only matters as the fallback for OPCLinkType.
    ''' </summary>
    Private Const c_strLinkByProperty As String = "Link By Property"

    ''' <summary>
    ''' Defaults to False when the value is absent; CBool then turns whatever is stored into a
    ''' Boolean.
    ''' </summary>
    Private ReadOnly Property IsLinkByProperty() As Boolean
        Get
            'Read Renvarex Key
            Return CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", c_strLinkByProperty, False))
        End Get
    End Property

    Public Function IsLoaded(ByVal strFullPathAndFileName As String) As Boolean
        Try
            ' Or, not OrElse, so all four collections are queried even after a match. Any
            ' exception from any of them makes the whole answer False rather than propagating.
            Return Me.Maps.IsLoaded(strFullPathAndFileName) _
                Or Me.ProcessHierarchies.IsLoaded(strFullPathAndFileName) _
                Or Me.E2EDiagrams.IsLoaded(strFullPathAndFileName) _
                Or Me.PlanningCharts.IsLoaded(strFullPathAndFileName)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Property DMSyncDirection() As ProcessNavigatorConstants.enumDMSyncDirection
        Get
            ' The stored value is an integer converted back to the enum; trBidirectional is used
            ' when the value does not exist.
            Dim retVal As ProcessNavigatorConstants.enumDMSyncDirection = CInt(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Sync Direction", ProcessNavigatorConstants.enumDMSyncDirection.trBidirectional))
            Return retVal
        End Get
        Set(ByVal value As ProcessNavigatorConstants.enumDMSyncDirection)
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Sync Direction", CInt(value))
        End Set
    End Property

    Public Property DMSyncConflict() As ProcessNavigatorConstants.enumDMSyncConflict
        Get
            Dim retVal As ProcessNavigatorConstants.enumDMSyncConflict = CInt(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Sync Conflict", ProcessNavigatorConstants.enumDMSyncConflict.trNeitherWinsAndReport))
            Return retVal
        End Get
        Set(ByVal value As ProcessNavigatorConstants.enumDMSyncConflict)
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Sync Conflict", CInt(value))
        End Set
    End Property

    ''' <summary>
    ''' When "OPC Link Type" has never been written, the result comes from the older "Link By
    ''' Property" flag: True gives trPropertyOnly and False gives trNameOnly. After the setter
    ''' writes a value once, the stored value is used and the older flag is ignored.
    ''' </summary>
    Public Property OPCLinkType() As ProcessNavigatorConstants.enumOPCLinkType
        Get
            'Determine default based upon registry entry
            If Not RegistryInterface.KeyValueExists(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "OPC Link Type") Then
                Return If(IsLinkByProperty, ProcessNavigatorConstants.enumOPCLinkType.trPropertyOnly, ProcessNavigatorConstants.enumOPCLinkType.trNameOnly)
            Else
                Dim retVal As ProcessNavigatorConstants.enumOPCLinkType = CInt(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "OPC Link Type", ProcessNavigatorConstants.enumOPCLinkType.trNameOnly))
                Return retVal
            End If
        End Get
        Set(ByVal value As ProcessNavigatorConstants.enumOPCLinkType)
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "OPC Link Type", CInt(value))
        End Set
    End Property

    ''' <summary>
    ''' Returns the file version of the assembly containing this class, read from its file on disk,
    ''' not the assembly version.
    ''' </summary>
    Public ReadOnly Property Version() As String
        Get
            Dim myAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
            Dim myFileVersionInfo As System.Diagnostics.FileVersionInfo
            myFileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(myAssembly.Location)

            Return myFileVersionInfo.FileVersion

        End Get
    End Property

    ''' <summary>
    ''' Identifies the currently selected shape in Visio.
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' A CurrentObject holding the shape type and underlying object of the selected shape.
    ''' If nothing is selected, the shape type is None.
    ''' </returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CurrentObject() As CurrentObject
        Get
            ' A fresh CurrentObject is returned unchanged unless vaoGetGIO reports -1, the state
            ' in which the active Visio window's selection is read.
            Dim res As New CurrentObject()
            If vaoGetGIO() <> -1 Then
                Return res
            End If

            Dim selection As Microsoft.Office.Interop.Visio.Selection = g_appVisio.ActiveWindow.Selection

            Dim shapeCurrent As Microsoft.Office.Interop.Visio.Shape = Nothing

            ' The first selected shape wins. With nothing selected, the shape that contains the
            ' selection is used instead, for example when editing inside a group.
            If selection.Count > 0 Then
                'This gets the first selected object.
                shapeCurrent = selection(1)
            ElseIf selection.ContainingShape IsNot Nothing Then
                shapeCurrent = selection.ContainingShape
            End If

            If shapeCurrent IsNot Nothing Then
                ' The document name is upper-cased for the lookup, and if a loaded map is found
                ' its own stored spelling replaces it. The page key is then built from the
                ' upper-cased name, "!" and the page sheet's UniqueID, for example
                ' "C:\MAPS\A.VSDX!" followed by that ID; it must match the key format MapPages
                ' uses.
                Dim filenameCurrent As String = UCase(shapeCurrent.Document.FullName)
                Dim objMap As Map = Me.Maps.Item(filenameCurrent)
                If objMap IsNot Nothing Then
                    filenameCurrent = objMap.FullPathAndFileName
                End If

                Dim uidMapPageCurrent As String = filenameCurrent.ToUpper & "!" & shapeCurrent.ContainingPage.PageSheet.UniqueID(1)
                Dim uidShapeCurrent As String = shapeCurrent.UniqueID(1)

                ' When the shape's document is not a loaded map, res is returned as constructed,
                ' with neither ShapeType nor UnderlyingObject set.
                If objMap IsNot Nothing Then
                    Dim mappageCurrent As MapPage = Nothing


                    Dim bolMapPageNotFound As Boolean

                    ' Only ArgumentException is treated as a missing page, and that leaves res
                    ' unset. Any other exception is rethrown to the caller.
                    Try
                        'Under some circumstances there is a mismatch between the Visio UID
                        'and the PN UID. We force the MapPage concerned to be identified.
                        mappageCurrent = objMap.MapPages(uidMapPageCurrent)
                    Catch ex1 As ArgumentException
                        bolMapPageNotFound = True
                    Catch ex As Exception
                        bolMapPageNotFound = True
                        Throw ex
                    End Try

                    If Not bolMapPageNotFound Then

                        With mappageCurrent
                            ' The Shape is preset, so we set up maximum data.
                            Dim strShapeType As String = VisioSupport.GetShapeType(shapeCurrent)
                            ' The shape type string comes from VisioSupport.GetShapeType.
                            ' Activities, deliverables, flexilanes, hyperlink circles and E2EPs
                            ' are looked up on the page by the shape's UniqueID; Swimlane and Node
                            ' come from the page's single property, so the shape ID is not used
                            ' for them.
                            Select Case strShapeType
                                Case "Activity", _
                                    "Decision"
                                    'Since both of these appear as Activities, we treat them similarly.
                                    res.ShapeType = ProcessNavigatorConstants.ShapeType.trActivity
                                    res.UnderlyingObject = .Activities(uidShapeCurrent)
                                Case "Deliverable", "External Deliverable"
                                    'Since they both appear as Deliverables, we treat them similarly.
                                    res.ShapeType = ProcessNavigatorConstants.ShapeType.trDeliverable
                                    res.UnderlyingObject = .Deliverables(uidShapeCurrent)
                                Case "Swimlane"
                                    res.ShapeType = ProcessNavigatorConstants.ShapeType.trSwimlane
                                    res.UnderlyingObject = .Swimlane
                                Case "Node"
                                    res.ShapeType = ProcessNavigatorConstants.ShapeType.trNode
                                    res.UnderlyingObject = .Node

                                Case "Flexilane"
                                    res.ShapeType = ProcessNavigatorConstants.ShapeType.trFlexilane
                                    res.UnderlyingObject = .Flexilanes(uidShapeCurrent)
                                Case "HyperlinkCircle"
                                    res.ShapeType = ProcessNavigatorConstants.ShapeType.trHyperlinkCircle
                                    res.UnderlyingObject = .HyperlinkCircles(uidShapeCurrent)
                                Case "E2EP"
                                    res.ShapeType = ProcessNavigatorConstants.ShapeType.trE2EP
                                    res.UnderlyingObject = .E2EPs(uidShapeCurrent)
                                ' Any other shape type is reported as trNoShapeType, the same
                                ' result as having no shape at all.
                                Case Else
                                    'We currently do not need anything else.
                                    res.ShapeType = ProcessNavigatorConstants.ShapeType.trNoShapeType
                                    res.UnderlyingObject = Nothing
                            End Select
                        End With
                    End If
                End If
            Else
                res.ShapeType = ProcessNavigatorConstants.ShapeType.trNoShapeType
                res.UnderlyingObject = Nothing
            End If

            Return res
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing unless vaoGetGIO reports -1; callers must check for Nothing before using the
    ''' selection.
    ''' </summary>
    Public ReadOnly Property CurrentSelection() As Microsoft.Office.Interop.Visio.Selection
        Get
            Dim res As Microsoft.Office.Interop.Visio.Selection = Nothing
            If vaoGetGIO() = -1 Then
                res = g_appVisio.ActiveWindow.Selection
            End If
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Delegates entirely to the Maps collection.
    ''' </summary>
    Public Sub AddMapsFromCatalogue(ByVal strCatalogueFullPathAndFileName As String)
        Me.objMaps.AddMapsFromCatalogue(strCatalogueFullPathAndFileName)
    End Sub

    Public gobjRand As New Random
    Public gLastCalcFlag As Double = 0

    ''' <summary>
    ''' Progress and error reporting channel. Most methods here raise through
    ''' mdlMain.gProcessModel.EventProgress, which is this object only while this instance is the
    ''' registered global.
    ''' </summary>
    Public ReadOnly Property EventProgress() As HelperEventProgress
        Get
            Return Me._EventProgress
        End Get
    End Property

    Private _EventProgress As New HelperEventProgress

    ''' <summary>
    ''' List of map paths that failed during WriteXml. It exists only while WriteXml runs: it is
    ''' created at the start and set to Nothing at the end, so AddHierarchyDuffMap and
    ''' CheckForHierarchyDuffMap rely on being called from within that export.
    ''' </summary>
    Private mencHierarchyDuffMaps As Encyclopaedia

    ' The model and calling application this instance displaces: the Visio stand-in runs in the Analyst Edition's own
    ' process, so the add-in it connects builds its model there, and Dispose gives the Analyst Edition's back.
    Private ReadOnly mobjDisplacedModel As ProcessModel = mdlMain.gProcessModel
    ''' <summary>
    ''' Field initialisers run before the constructor body, so these two fields capture the previous
    ''' global model and calling application before New overwrites them.
    ''' </summary>
    Private ReadOnly menumDisplacedCallingApplication As ProcessNavigatorConstants.enumCallingApplication = mdlMain.genumCallingApplication

    ''' <summary>
    ''' Registers this instance as mdlMain.gProcessModel, so the last instance constructed is the
    ''' one that global code uses. Dispose puts back the one it displaced.
    ''' </summary>
    Public Sub New(ByVal CallingApplication As ProcessNavigatorConstants.enumCallingApplication)
        ' Instances must be disposed in reverse order of construction for the globals to end up
        ' right. Example: A then B constructed; disposing B restores A, and then disposing A
        ' restores what was there before A. Disposing A first would leave B's displaced value, A,
        ' as the global after B is disposed.
        mdlMain.gProcessModel = Me
        mdlMain.genumCallingApplication = CallingApplication
    End Sub

    ''' <summary>
    ''' Wraps the Unicode entry point HtmlHelpW of the HTML Help control; the enum holds the two
    ''' command codes it accepts as uCommand.
    ''' </summary>
    Private Class clsAPI
        Public Declare Unicode Function HtmlHelp Lib "HHCtrl.ocx" Alias "HtmlHelpW" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As enumHTMLHelpCommand, ByVal dwData As Integer) As Integer
        Public Enum enumHTMLHelpCommand As Integer
            HH_DISPLAY_TOPIC = &H0
            HH_HELP_CONTEXT = &HF
        End Enum
    End Class

    ''' <summary>
    ''' Returns an empty collection when the file does not exist, when its extension is not VDX,
    ''' VSDM or VSDX, or when Visio is not available. For a loaded map the names come from its
    ''' MapPages; otherwise Visio is asked for them.
    ''' </summary>
    Public Function GetSubAddresses(ByVal strFullPathAndFileName As String) As Microsoft.VisualBasic.Collection
        'Returns a collection of the page names contained within a Visio Map.
        'If the map is not loaded, it is opened temporarily in Visio to be processed and then closed.
        Dim objVisioDocument As Microsoft.Office.Interop.Visio.Document = Nothing
        Dim ptr As MapPage
        Dim objColAddresses As New Microsoft.VisualBasic.Collection
        Dim strPageNames() As String = Nothing
        Dim bolMapPageNotFound As Boolean
        If FileSupport.FileExists(strFullPathAndFileName) Then
            Dim i As Short
            Dim strFilename As String
            Dim bolAlreadyOpen As Boolean

            ' The extension is upper-cased, so "a.vsdx" and "A.VSDX" behave the same; VSD files
            ' fall outside the Select and give no addresses.
            strFilename = UCase(FileSupport.GetExtension(strFullPathAndFileName))

            'Only VDX, VSDM or VSDX files can have Sub Addresses.
            Select Case strFilename
                Case "VDX", "VSDM", "VSDX"

                    If Me.Maps.IsLoaded(strFullPathAndFileName) Then
                        With Me.Maps.Item(strFullPathAndFileName)
                            For Each ptr In .MapPages
                                objColAddresses.Add(ptr.Name)
                            Next
                        End With
                    Else
                        If vaoGetGIO() = -1 Then
                            'The valid version of Application object exists.
                            'Get List of Subaddresses by opening map temporarily and
                            'pickup list of all pages.

                            'Check if Visio Document with given Name is already open.
                            bolAlreadyOpen = VisioSupport.DocumentIsOpen(strFullPathAndFileName, DirectCast(g_appVisio, Microsoft.Office.Interop.Visio.Application))

                            ' A document already open in Visio is reused and left open. Otherwise
                            ' it is opened here and closed again after its page names are read.
                            With g_appVisio.Documents
                                If bolAlreadyOpen Then
                                    'Item retrieves the open Visio Document object
                                    objVisioDocument = .Item(strFullPathAndFileName)
                                Else
                                    ' Brackets the OpenEx call so that Maps ignores this one file
                                    ' while Visio opens it, and then stops ignoring it once the
                                    ' open has finished.
                                    Me.Maps.AddIgnoreOnce(strFullPathAndFileName)
                                    Try
                                        objVisioDocument = .OpenEx(strFullPathAndFileName, 24)
                                    Catch ex As COMException
                                        ' These two COM error codes mean the file could not be
                                        ' opened as a Visio document, so it yields no addresses
                                        ' instead of an error. Any other COM error is rethrown.
                                        Select Case ex.ErrorCode()
                                            Case -2032466854 'Error converting a file in an external session.
                                                bolMapPageNotFound = True
                                            Case -2032464848 ' "Invalid Visio document at path"
                                                bolMapPageNotFound = True
                                            Case Else
                                                Throw ex
                                        End Select
                                    Catch ex As Exception
                                        Throw ex
                                    End Try
                                    Me.Maps.RemoveIgnoreOnce(strFullPathAndFileName)

                                End If
                            End With

                            If Not bolMapPageNotFound Then

                                ' GetNames fills the array with the page names, and the loop
                                ' copies them in Visio's page order.
                                objVisioDocument.Pages.GetNames(strPageNames)

                                'Finished getting list of subpages. Close document and exit
                                For i = LBound(strPageNames) To UBound(strPageNames)
                                    objColAddresses.Add(strPageNames(i))
                                Next

                                ' Only a document opened by this call is closed, so a document the
                                ' user already had open stays open.
                                If Not bolAlreadyOpen Then
                                    VisioSupport.CloseDocument(objVisioDocument)
                                End If
                            End If
                            objVisioDocument = Nothing
                        End If
                    End If
            End Select
        End If
        Return objColAddresses
    End Function

    ''' <summary>
    ''' Writes the top-level activities first and then every map deliverable, so that deliverables
    ''' with no activity are still exported. A map whose write raises IOException is reported
    ''' through ProcessLockedFileException and recorded, and later items from that map are skipped
    ''' instead of failing again.
    ''' </summary>
    Public Sub WriteXml(ByVal strTargetFile As String)

        Dim writer As New Xml.XmlTextWriter(strTargetFile, System.Text.Encoding.UTF8)

        ' Reset on every call, so a map that failed in a previous export is retried.
        mencHierarchyDuffMaps = New Encyclopaedia

        'Call InitialiseForXMLOutput() method
        'which reinitialises the static variables
        'responsible for keeping track of what has been processed.
        Activity.InitialiseForXMLOutput()

        'Standard Declarations for writing nice XML.
        writer.Formatting = Xml.Formatting.Indented
        writer.Indentation = 4

        'Begin actually writing the XML.
        writer.WriteStartDocument()
        'Add a Comment
        writer.WriteComment("Process Navigator XML Hierarchy File")

        'Write Process Navigator level
        writer.WriteStartElement("ProcessNavigatorXml")

        writer.WriteStartElement("TopLevelActivities")

        Dim act As Activity
        'Iterate through TopLevelActivities in collection
        'to allow for recursive call to WriteXML on all TopLevelElements

        For Each act In Me.Maps.TopLevelActivities

            'Log what is being processed
            Call mdlMain.gProcessModel.EventProgress.RaiseDisplayProgressMessage(act.Name, ProcessNavigatorConstants.MessageStatus.trMedium)
            Dim blnDuff As Boolean = False

            'Keep a list of invalid maps, to prevent repeated attempts
            'to process same map repeatedly
            If mencHierarchyDuffMaps.Contains(act.ParentMap.FullPathAndFileName) Then
                blnDuff = True
            End If
            ' Only IOException is handled per activity; any other exception ends the export and
            ' leaves the writer unclosed.
            If Not blnDuff Then
                With act
                    Try
                        .WriteXml(writer)
                    Catch ex1 As System.IO.IOException
                        'The Map is locked, we need to display a message to this effect stating
                        'which map needs to be unlocked so the export can continue.

                        'Provide information regarding permissions
                        'where file cannot be accessed
                        Call ProcessLockedFileException(.ParentMap, _
                                                        AssemblyConstants.enumAEFunctionality.trExportToXMLHierarchy, _
                                                        ex1)

                        'In order to prevent duplicate attempts
                        'to process this map, maintain list of problem maps
                        AddHierarchyDuffMap(.ParentMap.FullPathAndFileName)
                    End Try
                End With
            End If
        Next

        ' WriteFullEndElement always emits an explicit closing tag, even when the element has no
        ' children.
        writer.WriteFullEndElement()

        writer.WriteStartElement("Deliverables")

        'Repeat the process using an iteration thru the map files
        'This catches any disconnected deliverables which may not have
        'associated Activities
        Dim objDeliverable As Deliverable
        Dim bolFileAlreadyOutput As Boolean

        ' Uses the same failed-map list as the activity loop, so a map that failed while writing
        ' activities is also skipped here.
        For Each objDeliverable In Me.Maps.Deliverables

            bolFileAlreadyOutput = False

            If mencHierarchyDuffMaps.Contains(objDeliverable.ParentMap.FullPathAndFileName) Then
                bolFileAlreadyOutput = True
            End If
            If Not bolFileAlreadyOutput Then
                With objDeliverable
                    Try
                        .WriteXml(writer)
                    Catch ex As System.IO.IOException
                        'The Map is locked, we need to display a message to this effect stating
                        'which map needs to be unlocked so the export can continue.

                        'Provide information regarding permissions
                        'where file cannot be accessed
                        ProcessLockedFileException(.ParentMap, _
                                                    AssemblyConstants.enumAEFunctionality.trExportToXMLHierarchy, _
                                                    ex)

                        'In order to prevent duplicate attempts
                        'to process this map, maintain list of problem maps
                        AddHierarchyDuffMap(.ParentMap.FullPathAndFileName)

                    End Try
                End With
            End If
        Next

        writer.WriteFullEndElement()

        'End ProcessNavigator and close document
        writer.WriteFullEndElement()

        writer.WriteEndDocument()
        'Flush contents
        writer.Flush()
        ' The file is complete and closed before the "Finished" message is raised and before the
        ' failed-map list is released.
        writer.Close()

        'Hide the current status.
        Call mdlMain.gProcessModel.EventProgress.RaiseDisplayProgressMessage("Finished", ProcessNavigatorConstants.MessageStatus.trMedium)

        'Dispose of the list
        'of Problem maps
        mencHierarchyDuffMaps = Nothing

    End Sub

    ''' <summary>
    ''' Throws if called outside WriteXml, because the list is Nothing then. Adding the same path
    ''' twice depends on how Encyclopaedia handles a duplicate key.
    ''' </summary>
    Friend Sub AddHierarchyDuffMap(ByVal strFullPathAndFileName As String)

        'And memorise invalid map
        Me.mencHierarchyDuffMaps.Add(strFullPathAndFileName, strFullPathAndFileName)

    End Sub

    Friend Function CheckForHierarchyDuffMap(ByVal strFullPathAndFileName As String) As Boolean

        'Check previously recorded invalid map
        Return Me.mencHierarchyDuffMaps.Contains(strFullPathAndFileName)

    End Function

    ''' <summary>
    ''' Loads listofhtml.xml from strFolder. If the file is missing or unreadable, it starts from an
    ''' empty skeleton. New htmlurl entries are appended under the renvarex node, and the user node
    ''' is left as it is.
    ''' </summary>
    Public Sub UpdateListOfHTML(ByVal strFolder As String)

        ' Target file is listofhtml.xml in the given folder; on save the file is rewritten in full
        ' with whatever the document then holds.
        Dim strPathAndFilename As String = strFolder & "\listofhtml.xml"

        Dim xmlDoc As New Xml.XmlDocument
        Dim nodeRenvarex As Xml.XmlNode

        Dim objMapPage As MapPage
        Dim docFrag As Xml.XmlDocumentFragment

        Try
            xmlDoc.Load(strPathAndFilename)
        Catch ex As Exception
            ' Any load failure, whether missing or malformed, replaces the content with the
            ' skeleton. Existing entries in an unreadable file are therefore lost when it is
            ' saved.
            xmlDoc.LoadXml("<htmlfilestoretain><renvarex /><user /></htmlfilestoretain>")
        End Try

        nodeRenvarex = xmlDoc.SelectSingleNode("/htmlfilestoretain/renvarex")
        Dim existingNodes As Xml.XmlNodeList = nodeRenvarex.SelectNodes("descendant::HTMLURL")

        ' For each loaded map this adds one entry per page URL plus one for the map's own HTML
        ' file name. Each text is HtmlEncoded before going into InnerXml, so characters such as &
        ' become entities instead of breaking the fragment parse.
        For Each objMap As Map In mdlMain.gProcessModel.Maps

            For Each objMapPage In objMap.MapPages
                docFrag = xmlDoc.CreateDocumentFragment
                docFrag.InnerXml = "<htmlurl>" & System.Web.HttpUtility.HtmlEncode(objMapPage.HTMLURL) & "</htmlurl>"
                nodeRenvarex.AppendChild(docFrag)
            Next

            docFrag = xmlDoc.CreateDocumentFragment
            docFrag.InnerXml = "<htmlurl>" & System.Web.HttpUtility.HtmlEncode(GetHTMLFileNameFromVSD(ProcessNavigatorSupport.MultiMapRoot(True), ProcessNavigatorSupport.Intranet(True), objMap.FullPathAndFileName, "")) & "</htmlurl>"
            nodeRenvarex.AppendChild(docFrag)

        Next

        ' Then the whole multimap tree on disk is scanned for files that are not loaded maps.
        AddFromTreeRecursively(ProcessNavigatorSupport.MultiMapRoot(True), xmlDoc, nodeRenvarex)

        xmlDoc.Save(strPathAndFilename)

    End Sub

    ''' <summary>
    ''' Recursion is depth first, handling a folder's files before its subfolders. Any exception is
    ''' swallowed, and that stops the rest of this folder and all its subfolders without affecting
    ''' the caller's sibling folders.
    ''' </summary>
    Private Sub AddFromTreeRecursively(ByVal strRootFolder As String, ByVal xmlDoc As Xml.XmlDocument, ByVal nodeRenvarex As Xml.XmlNode)
        Try
            Dim rootInfo As New System.IO.DirectoryInfo(strRootFolder)
            Dim arrDirectories As System.IO.DirectoryInfo() = rootInfo.GetDirectories()
            Dim arrFiles As System.IO.FileInfo() = rootInfo.GetFiles()

            Dim intLow As Integer = arrFiles.GetLowerBound(0)
            Dim intHigh As Integer = arrFiles.GetUpperBound(0)
            Dim i As Integer

            ' GetUpperBound is -1 for an empty array, so an empty folder runs the loop zero times.
            For i = intLow To intHigh
                ' Only files not loaded as maps get a wildcard entry; loaded ones were already
                ' added by UpdateListOfHTML with their exact URLs.
                Dim objMap As Map = mdlMain.gProcessModel.Maps.Item(arrFiles(i).FullName)
                If objMap Is Nothing Then
                    Dim docFrag As Xml.XmlDocumentFragment
                    docFrag = xmlDoc.CreateDocumentFragment

                    'Avoid potentially silly web servers giving undue interest to unpublished maps
                    Dim strHTMLUrl As String = GetHTMLFileNameFromVSD(ProcessNavigatorSupport.MultiMapRoot(True), ProcessNavigatorSupport.Intranet(True), arrFiles(i).FullName, "")

                    'We avoid including unpublished maps in .dropbox folders
                    'Moreover, unpublished maps are registered for purging with wildcard "*.html" - instead of unique suffixed filename
                    If arrFiles(i).FullName.LastIndexOf(".dropbox") > 0 Then
                        'Do not output any .html urls for files which are not published
                        Continue For
                    Else
                        ' The URL is taken to end in ".html"; its last five characters are
                        ' replaced. Example: "site/Sub/Map.html" becomes "site/Sub/Map*.html", so
                        ' variants with a suffix match the pattern.
                        strHTMLUrl = strHTMLUrl.Substring(0, strHTMLUrl.Length - 5) & "*.html"
                        docFrag.InnerXml = "<htmlurl>" & System.Web.HttpUtility.HtmlEncode(strHTMLUrl) & "</htmlurl>"
                        nodeRenvarex.AppendChild(docFrag)
                    End If
                End If
            Next

            Dim intLowDir As Integer = arrDirectories.GetLowerBound(0)
            Dim intHighDir As Integer = arrDirectories.GetUpperBound(0)
            Dim intDir As Integer

            For intDir = intLowDir To intHighDir
                AddFromTreeRecursively(arrDirectories(intDir).FullName, xmlDoc, nodeRenvarex)
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes two files: the given target with WithAttributes set to True, then a second file in
    ''' the same folder named with a "WA" prefix and WithAttributes set to False. Example:
    ''' C:\Out\cat.xml and then C:\Out\WAcat.xml.
    ''' </summary>
    Public Sub WriteXMLCatalogue(ByVal strTargetFile As String)
        mdlMain.WithAttributes = True
        WriteXmlCatalogue2(strTargetFile)
        'Set WithAttributes to False in readiness for generating the subsidiary file.
        Dim strFileName As String = FileSupport.GetFileName(strTargetFile)
        strFileName = "WA" & strFileName
        strTargetFile = FileSupport.EnsurePathWithTrailingSlash(FileSupport.GetPath(strTargetFile)) & strFileName
        mdlMain.WithAttributes = False
        WriteXmlCatalogue2(strTargetFile)
    End Sub

    ''' <summary>
    ''' The match cache is built first and cleared at the end because each map's XML generation can
    ''' use it. Maps are visited from Count down to 1, so File elements appear in reverse collection
    ''' order. A map that fails is reported and left out, and the loop continues.
    ''' </summary>
    Public Sub WriteXmlCatalogue2(ByVal strTargetFile As String)

        'Takes a string targetfile and writes XML to that file.
        Dim objMap As Map
        Dim strXML As String = Nothing
        Dim bolError As Boolean

        'Generate a cache of MatchedMapPages against the DeliverableType of their corresponding Deliverable
        Me.Maps.MatchedMapPagesByDelTypeCache.Generate()

        Dim writer As New Xml.XmlTextWriter(strTargetFile, System.Text.Encoding.UTF8)

        'Standard Declarations for writing nice XML.
        writer.Formatting = Xml.Formatting.Indented
        writer.Indentation = 4

        'Begin actually writing the XML.
        writer.WriteStartDocument()
        'Add a Comment
        writer.WriteComment("Process Navigator XML Catalogue File")

        'Write catalogue level
        writer.WriteStartElement("ProcessNavigatorXmlCatalogue")

        Try

            ' With no maps loaded the output is just the empty root element, and no progress begin
            ' is raised.
            If Me.Maps.Count > 0 Then
                Call mdlMain.gProcessModel.EventProgress.RaiseProgressBegin("Generating Renvarex Solution XML", _
                                                                      CInt(Me.Maps.Count), _
                                                                      ProcessNavigatorConstants.MessageStatus.trLow, _
                                                                      True)

                For i As Integer = Me.Maps.Count To 1 Step -1

                    objMap = Me.Maps.Item(i)
                    bolError = False

                    Call mdlMain.gProcessModel.EventProgress.RaiseDisplayProgressMessage(objMap.FullPathAndFileName, _
                                                                                         ProcessNavigatorConstants.MessageStatus.trMedium)

                    Try
                        Call mdlMain.gProcessModel.EventProgress.RaiseProgressIncrement("", _
                                                                                  ProcessNavigatorConstants.MessageStatus.trLow, _
                                                                                  Nothing)

                        ' The map's indexed default property produces its catalogue XML fragment
                        ' as a string, which is later inserted unchanged.
                        strXML = objMap(ProcessNavigatorConstants.enumSolutionXMLSaveType.trMultiFileCatalogue)

                    Catch ex As CircularityException
                        bolError = True

                        mdlMain.gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("A circularity error has occurred generating XML.", ex.ToString)
                    Catch ex As System.IO.IOException
                        'E.g. Thrown when the Map object is still in the collection
                        'but its link to the Visio document has been destroyed.
                        'In any case, we just want to explain the problem that has arisen.
                        bolError = True

                        mdlMain.gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("IO Exception generating XML.", ex.ToString)

                        Try
                            mdlMain.ProcessLockedFileException(objMap, _
                                                               AssemblyConstants.enumAEFunctionality.trExportToXMLCatalogue, _
                                                               ex)

                        Catch ex1 As Exception
                            mdlMain.gProcessModel.EventProgress.RaiseUnanticipatedException("An error has occurred processing a locked file exception.", ex1)
                        End Try

                    Catch ex As Exception
                        mdlMain.gProcessModel.EventProgress.RaiseUnanticipatedException("An error has occurred generating XML.", ex)
                        bolError = True
                    End Try

                    ' A File element is written only for a map whose XML generated without error,
                    ' so a failed map never leaves a half-written element.
                    If Not bolError Then

                        writer.WriteStartElement("File")

                        ' HTMLEncodeString escapes the path itself; WriteRaw then writes it
                        ' without further escaping, so it is not encoded twice.
                        writer.WriteAttributeString("FullPathAndFileName", HTMLEncodeString(objMap.FullPathAndFileName))

                        writer.WriteStartElement("FullPathAndFileName")
                        writer.WriteRaw(HTMLEncodeString(objMap.FullPathAndFileName))
                        writer.WriteFullEndElement()

                        Dim multiMapPrefix As String = FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorSupport.MultiMapRoot(True))

                        Dim relativePath As String = objMap.FullPathAndFileName
                        ' Replace removes every case-sensitive occurrence of the root prefix with
                        ' its trailing slash. Example: root "C:\Root\" and "C:\Root\Sub\A.vsdx"
                        ' give "Sub\A.vsdx"; a path spelt with different case stays absolute.
                        relativePath = relativePath.Replace(multiMapPrefix, "")

                        writer.WriteStartElement("RelativePath")
                        writer.WriteRaw(HTMLEncodeString(relativePath))
                        writer.WriteFullEndElement()


                        ' Written raw because strXML is already XML markup.
                        writer.WriteRaw(strXML)

                        'File
                        writer.WriteFullEndElement()
                    End If

                    ' Runs for every map, including failed ones, to release that map's Aspose-side
                    ' document after processing.
                    objMap.CloseAspose()

                Next

            End If

        Catch ex As Exception
            mdlMain.gProcessModel.EventProgress.RaiseUnanticipatedException("An error has occurred generating XML", ex)
            mdlMain.gProcessModel.EventProgress.RaiseProgressEnd("Completed Generating Solution XML but with errors, please regenerate the file.", _
                                                              ProcessNavigatorConstants.MessageStatus.trLow, _
                                                              False)
        Finally
            'End ProgressBar
            mdlMain.gProcessModel.EventProgress.RaiseProgressEnd("Completed Generating Solution XML", _
                                                              ProcessNavigatorConstants.MessageStatus.trLow, _
                                                              False)
        End Try

        ' These closes run after the Try, so the file is still completed and closed when the loop
        ' stops on an unexpected exception.
        writer.WriteFullEndElement()
        writer.WriteEndDocument()
        'Flush contents
        writer.Flush()
        writer.Close()

        'Remove any cached MatchedMapPages
        Me.Maps.MatchedMapPagesByDelTypeCache.Clear()

        'Set Status
        Call mdlMain.gProcessModel.EventProgress.RaiseDisplayProgressMessage("Finished", _
                                                                          ProcessNavigatorConstants.MessageStatus.trMedium)

    End Sub

    ''' <summary>
    ''' Returns False when the map is not loaded or has no nodes. Reading Level on every node forces
    ''' the hierarchy walk that throws CircularityException on a cycle; intLevel is kept only to
    ''' make that read happen. Only CircularityException is caught, and other exceptions reach the
    ''' caller.
    ''' </summary>
    Public Function CheckForCircularity(ByVal strFullPathAndFileName As String) As Boolean
        Dim ptrMAP As Map
        Dim bolCircularityError As Boolean = False
        ptrMAP = Me.Maps.Item(strFullPathAndFileName)

        Try
            If ptrMAP IsNot Nothing Then
                If ptrMAP.Nodes IsNot Nothing Then
                    Dim ptr As Node
                    Dim intLevel As Integer

                    For Each ptr In ptrMAP.Nodes
                        intLevel = ptr.Level
                    Next
                End If
            End If

        Catch ex As CircularityException
            bolCircularityError = True
            mdlMain.gProcessModel.EventProgress.RaiseUnanticipatedException("Circularity Error found for file " & ptrMAP.FullPathAndFileName, ex)
            Return bolCircularityError
        End Try

        Return bolCircularityError

    End Function

#Region "VDX Synchronisation Events"
    ''' <summary>
    ''' Friend wrappers so that other classes in this assembly can raise this model's events.
    ''' </summary>
    Friend Sub FireVDXLoadStatusChanged(ByVal strFullPathAndFilename As String, ByVal intLoadStatus As ProcessNavigatorConstants.enumLoadStatus)
        RaiseEvent VDXLoadStatusChanged(strFullPathAndFilename, intLoadStatus)
    End Sub

    Friend Sub FireInvalidVDX(ByVal strFullPathAndFilename As String, ByVal strDescription As String)
        RaiseEvent InvalidVDX(strFullPathAndFilename, strDescription)
    End Sub

    Friend Sub FireInVisioScope(ByVal strFullPathAndFilename As String)
        RaiseEvent InVisioScope(strFullPathAndFilename)
    End Sub

    Friend Sub FireVDXAdded(ByVal strFullPathAndFilename As String)
        RaiseEvent VDXAdded(strFullPathAndFilename)
    End Sub

    Friend Sub FireVDXDeleted(ByVal strFullPathAndFilename As String)
        RaiseEvent VDXDeleted(strFullPathAndFilename)
    End Sub
#End Region

    Public ReadOnly Property IsVisioRunning() As Boolean
        Get
            ' Visio counts as running only when vaoGetGIO is nonzero and vaoIsGIOValid agrees.
            If vaoGetGIO() <> 0 Then
                If visreg.vaoIsGIOValid() Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The process is looked up before Quit, while the window handle can still be read. After Quit
    ''' and release, the loop pumps messages for up to 1000 passes while Visio still looks alive,
    ''' and then kills the process if it has not exited.
    ''' </summary>
    Public Sub CloseVisio()
        Dim objProcess As System.Diagnostics.Process = Nothing
        If Me.IsVisioRunning() Then

            ' If the process lookup fails, objProcess stays Nothing and only Quit and release are
            ' attempted.
            Try
                Dim hwnd As Integer
                Dim procId As Integer

                hwnd = g_appVisio.WindowHandle()
                GetWindowThreadProcessId(hwnd, procId)
                objProcess = System.Diagnostics.Process.GetProcessById(procId)
            Catch ex As Exception
            End Try
            Call mdlMain.gProcessModel.EventProgress.RaiseDisplayProgressMessage("Before CloseVisio g_appVisio.Quit", ProcessNavigatorConstants.MessageStatus.trLow)
            g_appVisio.Quit()
            Call mdlMain.gProcessModel.EventProgress.RaiseDisplayProgressMessage("Before CloseVisio NullAndReleaseVisioAppObjectOnly", ProcessNavigatorConstants.MessageStatus.trLow)
            VisioSupport.NullAndReleaseVisioAppObjectOnly(g_appVisio)
            Dim intWait As Integer
            intWait = 0
            While Me.IsVisioRunning AndAlso intWait <> 1000
                ProcessNavigatorSupport.DoEvents()
                intWait = intWait + 1
            End While
            If objProcess IsNot Nothing Then
                Try
                    If Not objProcess.HasExited Then
                        objProcess.Kill()
                        objProcess.WaitForExit()
                        objProcess.Dispose()
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns vaoGetObject's status code unchanged; callers interpret it.
    ''' </summary>
    Public Function StartVisio() As Short
        Return vaoGetObject()
    End Function

    ''' <summary>
    ''' Returns trFileDoesNotExist for a missing file, the collection's type for a loaded file, and
    ''' otherwise the type read from the file's solution XML. trUnknown is left when none of these
    ''' applies, including the apostrophe case.
    ''' </summary>
    Public Function GetPNDocumentType(ByVal strFilename As String) As ProcessNavigatorConstants.enumPNDocumentType
        Dim objSolutionXMLFileInterface As Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface = Nothing
        Dim objPNDocumentType As ProcessNavigatorConstants.enumPNDocumentType = ProcessNavigatorConstants.enumPNDocumentType.trUnknown
        Dim strDuplicatedFileName As String = ""

        'If the file does not exist, return immediately
        If Not FileSupport.FileExists(strFilename) Then

            Return ProcessNavigatorConstants.enumPNDocumentType.trFileDoesNotExist

        End If

        'Determine the document type from the file type
        objPNDocumentType = GetPNDocumentTypeFromFileName(strFilename)

        ' The file itself is read only when the loaded collections do not already know the type.
        If objPNDocumentType = ProcessNavigatorConstants.enumPNDocumentType.trUnknown Then
            Try
                If strFilename.Contains("'") Then
                    'This would cause the GetVisioFileInterface Method to throw an exception every time
                    Call mdlMain.gProcessModel.FireVDXLoadStatusChanged(strFilename, ProcessNavigatorConstants.enumLoadStatus.trInvalidMap)
                    'Inform the user
                    Call mdlMain.gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strFilename & " cannot be loaded because the filename contains an apostrophe. Please rename the file and try again.", "")
                Else
                    ' On IOException, usually a lock, a copy is made under a unique name and read
                    ' instead. If the copy also gives IOException, the status is set to locked and
                    ' the original exception is rethrown.
                    objSolutionXMLFileInterface = Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.GetVisioFileInterface(strFilename, IO.FileAccess.Read, False)
                End If

            Catch ex As System.IO.IOException
                'Main cause of this problem is that the file is locked.
                'We try opening a copy of it in read mode
                strDuplicatedFileName = FileSupport.GetUniqueFilename(FileSupport.GetExtension(strFilename))
                FileSupport.CopyFile(strFilename, strDuplicatedFileName)

                Try
                    objSolutionXMLFileInterface = Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.GetVisioFileInterface(strDuplicatedFileName, IO.FileAccess.Read, False)
                Catch exInner As System.IO.IOException
                    'File cannot be opened in Process Navigator
                    'Simply status message and pass exception to event handler for message display if necessary
                    Call mdlMain.gProcessModel.FireVDXLoadStatusChanged(strFilename, ProcessNavigatorConstants.enumLoadStatus.trLockedByOtherProcess)
                    Throw ex

                End Try

            Catch ex As System.Xml.XmlException
                'Corrupted XML
                Call mdlMain.gProcessModel.FireVDXLoadStatusChanged(strFilename, ProcessNavigatorConstants.enumLoadStatus.trInvalidMap)
                Throw ex
            Catch ex As Exception
                'General status if another error condition is discovered
                Call mdlMain.gProcessModel.FireVDXLoadStatusChanged(strFilename, ProcessNavigatorConstants.enumLoadStatus.trUnknown)
                Throw ex
            End Try

            ' The interface is disposed straight after the type is read, which releases the file
            ' before the temporary copy is deleted.
            If objSolutionXMLFileInterface IsNot Nothing Then
                objPNDocumentType = objSolutionXMLFileInterface.PNDocumentType()
                objSolutionXMLFileInterface.Dispose()
            End If

            ' Deletes the temporary copy only on the paths that reach here; an exception rethrown
            ' above bypasses this.
            If strDuplicatedFileName.Length > 0 Then

                'If we have made a copy of the file to get around an existing lock
                'we need to dispose of it now, to avoid clutter
                If FileSupport.FileExists(strDuplicatedFileName) Then
                    FileSupport.DeleteFile(strDuplicatedFileName)
                End If
            End If
        End If

        Return objPNDocumentType
    End Function

    ''' <summary>
    ''' Loads the file through a read/write stream, closed before any save, and adds a "Process
    ''' Navigator" solution XML element only if none exists. Files that already have one are not
    ''' written.
    ''' </summary>
    Private Sub EnableThisFile(ByVal FullPathAndFileName As String)

        Dim doc As Aspose.Diagram.Diagram
        Using fileStream As New System.IO.FileStream(FullPathAndFileName, IO.FileMode.Open, IO.FileAccess.ReadWrite)
            doc = New Aspose.Diagram.Diagram(fileStream)
        End Using
        Dim solXML As Aspose.Diagram.SolutionXML = doc.SolutionXMLs("Process Navigator")

        If solXML Is Nothing Then

            Call mdlMain.gProcessModel.EventProgress.RaiseDisplayProgressMessage("Enabling " & FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)

            Dim sln As New Aspose.Diagram.SolutionXML("Process Navigator", "<Map><Version>19</Version><NoVbaSupported>True</NoVbaSupported><LoadTimeProcessing><MakeDirty /></LoadTimeProcessing></Map>")
            doc.SolutionXMLs.Add(sln)
            ' Saved in the format that matches the file's extension, through GetSaveFileFormat.
            doc.Save(FullPathAndFileName, GetSaveFileFormat(FullPathAndFileName))

            sln = Nothing

        End If

        solXML = Nothing
        doc = Nothing

    End Sub

    ''' <summary>
    ''' Visits every file under the multimap root; a failure on one file is reported and the loop
    ''' moves on to the next.
    ''' </summary>
    Public Sub EnableAllFiles()

        Call mdlMain.gProcessModel.EventProgress.RaiseDisplayProgressMessage("Enabling Renvarex in all Visio documents in the Multimap", ProcessNavigatorConstants.MessageStatus.trMedium)

        For Each FullPathAndFilename As String In FileSupport.GetFilesRecursive(ProcessNavigatorSupport.MultiMapRoot(True))

            Try
                EnableThisFile(FullPathAndFilename)
            Catch ex As System.IO.IOException
                Call mdlMain.gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Cannot check or set Enable Renvarex in " & FullPathAndFilename & " as the file is locked.", "IO Exception")
            Catch ex2 As Exception
                Call mdlMain.gProcessModel.EventProgress.RaiseUnanticipatedException("Cannot check or set Enable Renvarex in " & FullPathAndFilename, ex2)
            End Try

        Next

        Call mdlMain.gProcessModel.EventProgress.RaiseDisplayProgressMessage("Finished Enabling Renvarex", ProcessNavigatorConstants.MessageStatus.trMedium)

    End Sub

    Private Function GetSaveFileFormat(ByVal fileName As String) As Aspose.Diagram.SaveFileFormat

        ' The extension is compared lower-cased, so ".VSDX" maps to Vsdx; any unlisted extension,
        ' including none, is saved as Vdx.
        Select Case IO.Path.GetExtension(fileName).ToLower
            Case ".vdx"
                Return Aspose.Diagram.SaveFileFormat.Vdx
            Case ".vtx"
                Return Aspose.Diagram.SaveFileFormat.Vtx
            Case ".vsdm"
                Return Aspose.Diagram.SaveFileFormat.Vsdm
            Case ".vstm"
                Return Aspose.Diagram.SaveFileFormat.Vstm
            Case ".vsdx"
                Return Aspose.Diagram.SaveFileFormat.Vsdx
            Case ".vstx"
                Return Aspose.Diagram.SaveFileFormat.Vstx
            Case Else
                Return Aspose.Diagram.SaveFileFormat.Vdx
        End Select

    End Function

    ''' <summary>
    ''' Same approach as the filename overload but reads the solution XML through the open Visio
    ''' document's API, so no copy is needed. Only IOException sets a status before being rethrown;
    ''' the Finally disposes the interface on every path.
    ''' </summary>
    Public Function GetPNDocumentType(ByRef docObj As Microsoft.Office.Interop.Visio.Document) As ProcessNavigatorConstants.enumPNDocumentType
        Dim objSolutionXMLFileInterface As Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface = Nothing
        Dim objPNDocumentType As ProcessNavigatorConstants.enumPNDocumentType = ProcessNavigatorConstants.enumPNDocumentType.trUnknown

        'Determine the type from the file
        objPNDocumentType = GetPNDocumentTypeFromFileName(docObj.FullName)

        If objPNDocumentType = ProcessNavigatorConstants.enumPNDocumentType.trUnknown Then
            Try
                objSolutionXMLFileInterface = New VisioInterface.VisioAPISolutionXmlFileInterface(docObj)
                objPNDocumentType = objSolutionXMLFileInterface.PNDocumentType()
            Catch ex As System.IO.IOException
                'File cannot be opened in Process Navigator
                'Simply status message and pass exception to event handler for message display if necessary
                Call mdlMain.gProcessModel.FireVDXLoadStatusChanged(docObj.FullName, ProcessNavigatorConstants.enumLoadStatus.trLockedByOtherProcess)
                Throw ex

            Finally
                If objSolutionXMLFileInterface IsNot Nothing Then
                    objSolutionXMLFileInterface.Dispose()
                End If

            End Try
        End If

        Return objPNDocumentType
    End Function

    ''' <summary>
    ''' Returns only documents that are already loaded; an unknown file or any lookup exception
    ''' gives Nothing.
    ''' </summary>
    Public Function GetPNDocumentFromFileName(ByVal strFilename As String) As DocumentBase
        'Returns the loaded document for a given filename
        Dim objDocument As DocumentBase = Nothing

        Try
            Select Case GetPNDocumentTypeFromFileName(strFilename)
                Case ProcessNavigatorConstants.enumPNDocumentType.trMap
                    objDocument = Me.Maps.Item(strFilename)
                Case ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
                    objDocument = Me.E2EDiagrams(strFilename)
                Case ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
                    objDocument = Me.PlanningCharts(strFilename)
                Case ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
                    objDocument = Me.ProcessHierarchies(strFilename)
            End Select
        Catch ex As Exception
            'Pass back a null reference
        End Try
        Return objDocument

    End Function

    ''' <summary>
    ''' Checks the collections in a fixed order and stops at the first match, so a path loaded in
    ''' several collections reports as a map first, then a hierarchy, then a planning chart.
    ''' </summary>
    Private Function GetPNDocumentTypeFromFileName(ByVal strFilename As String) As ProcessNavigatorConstants.enumPNDocumentType
        'Look to see if document is in collections and return deduced document type
        Dim objPNDocumentType As ProcessNavigatorConstants.enumPNDocumentType = ProcessNavigatorConstants.enumPNDocumentType.trUnknown

        If Me.Maps.IsLoaded(strFilename) Then
            objPNDocumentType = ProcessNavigatorConstants.enumPNDocumentType.trMap
        ElseIf Me.ProcessHierarchies.IsLoaded(strFilename) Then
            objPNDocumentType = ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
        ElseIf Me.PlanningCharts.IsLoaded(strFilename) Then
            objPNDocumentType = ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
        ElseIf Me.E2EDiagrams.IsLoaded(strFilename) Then
            objPNDocumentType = ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
        End If

        Return objPNDocumentType

    End Function

    ''' <summary>
    ''' Defaults to True when the registry value is absent.
    ''' </summary>
    Public ReadOnly Property EnableLevelMatching() As Boolean
        Get
            'Read Renvarex Key
            Return CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "OPC Enforce Level Matching", True))
        End Get
    End Property

    ''' <summary>
    ''' Defaults to False when the registry value is absent.
    ''' </summary>
    Public ReadOnly Property TopLevelLinkOnly() As Boolean
        Get
            'Read Renvarex Key
            Return CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "OPC Top Level Link Only", False))
        End Get
    End Property

    ''' <summary>
    ''' Does nothing unless Visio can be obtained. The source is opened in Visio, its solution XML
    ''' replaced, optionally cleaned, saved under the target name and closed, so the changes are
    ''' written only to the target.
    ''' </summary>
    Public Sub SaveAsWithSolutionXML(ByVal sourceFileName As String, ByVal targetFileName As String, ByVal solutionXML As String, Optional ByVal cleanStaleFormulas As Boolean = True)

        If mdlMain.vaoGetObjectWrapper() = visOK Then
            ' The caller's AlertResponse is saved here and restored in Finally, so the temporary
            ' setting does not outlast this call even when a step throws.
            Dim objPreviousAlertResponse As Short = DirectCast(g_appVisio, Microsoft.Office.Interop.Visio.Application).AlertResponse
            Try
                ' A nonzero AlertResponse makes Visio answer its alerts with that value instead of
                ' showing dialogs during the open and save.
                DirectCast(g_appVisio, Microsoft.Office.Interop.Visio.Application).AlertResponse = 1
                Dim docSource As Microsoft.Office.Interop.Visio.Document = DirectCast(g_appVisio, Microsoft.Office.Interop.Visio.Application).Documents.Open(sourceFileName)
                docSource.SolutionXMLElement("Process Navigator") = solutionXML
                If cleanStaleFormulas Then
                    'All this command does is invoke the triggers which check lengths of textboxes and regenerate formulae.
                    docSource.Clean(CType(255, Microsoft.Office.Interop.Visio.VisDocCleanTargets), CType(8, Microsoft.Office.Interop.Visio.VisDocCleanActions), CType(8, Microsoft.Office.Interop.Visio.VisDocCleanActions), CType(8, Microsoft.Office.Interop.Visio.VisDocCleanActions))
                End If
                docSource.SaveAsEx(targetFileName, 2)
                docSource.Close()
                VisioSupport.NullAndRelease(docSource)
            Finally
                DirectCast(g_appVisio, Microsoft.Office.Interop.Visio.Application).AlertResponse = objPreviousAlertResponse
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Finds the file's type and adds it to the matching collection. A map is checked for circular
    ''' activity hierarchies right after loading and unloaded again if one is found. Each expected
    ''' exception type becomes a user message instead of propagating.
    ''' </summary>
    Public Sub ProcessObjectsLoadVDX(ByVal strFullPathAndFileName As String)
        Dim objPNFileType As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.enumPNDocumentType
        Try
            objPNFileType = Me.GetPNDocumentType(strFullPathAndFileName)
            Select Case objPNFileType
                Case ProcessNavigatorConstants.enumPNDocumentType.trFileDoesNotExist
                    Call mdlMain.gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strFullPathAndFileName & " cannot be found.", "File Not Found")
                Case ProcessNavigatorConstants.enumPNDocumentType.trMap
                    Me.Maps.Add(strFullPathAndFileName)
                    ' The map has to be added before the check, because CheckForCircularity looks
                    ' it up in Maps.
                    If Me.CheckForCircularity(strFullPathAndFileName) Then
                        Call mdlMain.gProcessModel.EventProgress.RaiseUnanticipatedException(strFullPathAndFileName & " cannot be loaded. A Node in this map is part of a circular Activity Hierarchy. The circularity needs to be removed by renaming one of the elements of the chain before processing can continue.", _
                         New ApplicationException("Circularity Error"))
                        ProcessObjectsDeleteVDX(strFullPathAndFileName)
                    End If
                Case ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
                    Me.ProcessHierarchies.Add(strFullPathAndFileName)
                Case ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
                    Me.PlanningCharts.Add(strFullPathAndFileName)
                Case ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
                    Me.E2EDiagrams.Add(strFullPathAndFileName)
                ' trUnknown covers files whose solution XML gives no recognised type, and also
                ' names containing an apostrophe, which GetPNDocumentType has already reported
                ' once.
                Case ProcessNavigatorConstants.enumPNDocumentType.trUnknown
                    Call mdlMain.gProcessModel.EventProgress.RaiseUnanticipatedException(strFullPathAndFileName & " is invalid. Cannot Initialise Map. This map may be corrupt or not be a Process Navigator map.", _
                                                              New ApplicationException("Invalid Map"))
            End Select

        Catch ex As ArgumentException
            'Document is already there.
        Catch ex As System.IO.IOException
            Dim rsTitle As String = "Cannot load " & strFullPathAndFileName
            Dim rsDescription As String = "Is the file open in Visio? If so, close the file and try to re-load in Process Navigator."
            Call mdlMain.gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(rsTitle, rsDescription)
        Catch ex As System.Xml.XmlException
            Dim rsTitle As String = "Cannot load " & strFullPathAndFileName
            Dim rsDescription As String = "The file contains invalid XML. The following error was identified:" & Environment.NewLine & ex.Message
            Call mdlMain.gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(rsTitle, rsDescription)
        Catch ex As System.UnauthorizedAccessException
            Dim rsTitle As String = "Cannot load " & strFullPathAndFileName
            Dim rsDescription As String = "Please check that you have sufficient permissions to access this file."
            Call mdlMain.gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(rsTitle, rsDescription)
        Catch ex As Exception
            Dim strResponse As String = "Unanticipated problem loading " & strFullPathAndFileName
            Call mdlMain.gProcessModel.EventProgress.RaiseUnanticipatedException(strResponse, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls Delete on all four collections, whichever one holds the file. If any Delete throws,
    ''' the later ones are skipped and the error is reported.
    ''' </summary>
    Public Sub ProcessObjectsDeleteVDX(ByVal strFullPathAndFileName As String)
        'Delete file from Maps data bag
        Try

            Me.Maps.Delete(strFullPathAndFileName)
            'Delete file from ProcessHierarchies data bag
            Me.ProcessHierarchies.Delete(strFullPathAndFileName)
            'Delete file from PlanningCharts data bag
            Me.PlanningCharts.Delete(strFullPathAndFileName)
            'Delete file from E2EDiagrams data bag
            Me.E2EDiagrams.Delete(strFullPathAndFileName)

        Catch ex As Exception
            Call mdlMain.gProcessModel.EventProgress.RaiseUnanticipatedException("Unanticipated problem unloading " & strFullPathAndFileName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Records a pending property refresh in the file's load-time processing data and saves it;
    ''' nothing is done if progress was cancelled. Using disposes the file interface on both success
    ''' and failure.
    ''' </summary>
    Public Sub RefreshMapWithLTA(ByVal strFileName As String, ByVal strShapeName As String, ByVal strUniqueID As String, ByVal strPropertyName As String, ByVal strNewValue As String)

        If Not gProcessModel.EventProgress.Cancelled Then

            Try
                Using objVisioFileInterface As Renvarex.DataAccess.VisioFileInterface.VisioFileInterface = Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.GetVisioFileInterface(strFileName, IO.FileAccess.ReadWrite, False)
                    Dim objLoadTimeProcessingInterface As New Renvarex.DataAccess.VisioFileInterface.LoadTimeProcessingInterface(objVisioFileInterface)
                    objLoadTimeProcessingInterface.AddRefreshPropertiesFromCatalogue(strShapeName, strUniqueID, strPropertyName, strNewValue)

                    objLoadTimeProcessingInterface.Save(objVisioFileInterface)
                End Using
            Catch ex As System.IO.DirectoryNotFoundException
                ' DirectoryNotFoundException and FileNotFoundException derive from IOException, so
                ' they have to be caught before the general IOException handler below.
                Dim strPath As String
                Dim strTitle As String
                Dim strMessage As String
                Try
                    strPath = FileSupport.GetPath(strFileName)
                Catch
                    strPath = strFileName
                End Try

                strTitle = "Check that the path """ & strPath & """ exists."
                strMessage = ex.Message
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strTitle, strMessage)

            Catch ex As System.IO.FileNotFoundException
                Dim strTitle As String = "Check that the map """ & strFileName & """ exists."
                Dim strMessage As String = ex.Message

                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strTitle, strMessage)
            Catch ex As System.IO.IOException
                ' Any other IOException is passed on as a locked file. The map lookup gives
                ' Nothing when the file is not loaded.
                ProcessLockedFileException(Me.Maps.Item(strFileName), _
                                           AssemblyConstants.enumAEFunctionality.trReplaceHyperlink, _
                                           ex)
            Catch ex As System.UnauthorizedAccessException
                ' UnauthorizedAccessException is not an IOException, so it gets its own handler.
                Dim strFileNameToShow As String
                Try
                    strFileNameToShow = FileSupport.GetFileName(strFileName)
                Catch
                    strFileNameToShow = strFileName
                End Try

                Dim strTitle As String = "Could not Import Properties in the map """ & strFileNameToShow & """, as changes could not be saved."
                Dim strMessage As String = ex.Message
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strTitle, strMessage)
            Catch ex As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("Could not Import Properties in " & strFileName, ex)
            End Try

        Else
            gProcessModel.EventProgress.RaiseProgressCancel("Import Properties was cancelled")
        End If

    End Sub

    ''' <summary>
    ''' Drives Visio without a user. The registry flags are written before Visio starts, so code
    ''' running inside Visio can read them, and cleared in Finally. Visio processes already running
    ''' beforehand are recorded so that KillVisios can leave them alone.
    ''' </summary>
    Public Sub SaveUsingVisioNoProgressNoDialogs(ByVal strTargetFile As String, ByVal blnNoProgress As Boolean, ByVal blnNoDialogs As Boolean, ByVal blnEnableInRenvarex As Boolean)

        'This method can be used as a result of an unattended App to Import Properties from Catalogue.
        If blnNoDialogs Then
            'This ensures that the subsequent method NextLevel does not throw up File Save Dialog Boxes.
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Generate Next Level Target", strTargetFile)
        End If

        ' Any non-empty value acts as the flag; the target path is simply reused as that value.
        If blnNoProgress Then
            'This ensures that the subsequent processing does not display progress.
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Disable Progress", strTargetFile)
        End If

        'Identify running Visio processes prior to invoking limited automation
        Dim visioProcesses As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("VISIO")

        Dim ctr As Short = vaoCreateGIO()
        ' Only when vaoCreateGIO returns -1 is the document opened and saved; otherwise the flags
        ' stay as written here and only the process cleanup runs.
        If ctr = -1 Then
            Dim objVisioDocument As Microsoft.Office.Interop.Visio.Document = Nothing

            Try
                'Enable the targetFile.
                objVisioDocument = VisioSupport.OpenDocument(DirectCast(g_appVisio, Microsoft.Office.Interop.Visio.Application), strTargetFile)
                ' The element is added only when missing, so an existing solution XML in the file
                ' is kept.
                If blnEnableInRenvarex Then
                    'VisioDocument.SolutionXMLElementExists means the VSD file has been enabled to run in Renvarex
                    If Not objVisioDocument.SolutionXMLElementExists("Process Navigator") Then
                        objVisioDocument.SolutionXMLElement("Process Navigator") = "<SolutionXML Name = 'Process Navigator'><Map><NoVbaSupported>True</NoVbaSupported></Map></SolutionXML>"  'Solution XML must be in this exact format in order to work with Visio
                    End If
                End If
                ' A COM failure while saving is reported, and the document is still closed and
                ' Visio shut down by the Finally.
                Try
                    objVisioDocument.Save()
                Catch ex As System.Runtime.InteropServices.COMException
                    Call mdlMain.gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strTargetFile & " cannot be saved. Please check permissions and read-only status.", "File Save Error")
                End Try
            Finally
                'Close the VisioDocument.
                If Not objVisioDocument Is Nothing Then
                    VisioSupport.CloseDocument(objVisioDocument)
                End If

                ' Closes the whole Visio instance created here, not just the document.
                gProcessModel.CloseVisio()

                'Removal of registry entries clear down the macro relationship which handles the closing of the application
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Generate Next Level Target", "")
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Disable Progress", "")

            End Try
        End If

        'Deal with scenario where a user is using Visio for something else at the same time
        'and has left instances of Visio running prior to invoking limited automation.
        'This ensures that these user instances of Visio are not closed down.
        'This sub kills orphaned Visio processes which have arisen during the shutdown sequence.
        VisioSupport.KillVisios(visioProcesses)

    End Sub

    ''' <summary>
    ''' A new helper instance is created for each call, so no state carries over between refreshes.
    ''' </summary>
    Public Sub RefreshVisioVSDFiles(ByVal strDirectoryName As String, ByVal blnPNFilesOnly As Boolean)
        Dim clsRefreshVisioVSDFiles As New clsRefreshVisioVSDFiles

        clsRefreshVisioVSDFiles.RefreshVisioVSDFiles(strDirectoryName, blnPNFilesOnly)

    End Sub

    ''' <summary>
    ''' Returns Nothing unless vaoGetObjectWrapper returns visOK; callers must check before using
    ''' the handler.
    ''' </summary>
    Public Function GetVisioReportingHandler() As VisioReportingHandler
        'Returns an object that can be used to control reporting
        Dim app As Microsoft.Office.Interop.Visio.Application
        Dim ctr As Short
        Dim res As VisioReportingHandler = Nothing

        ctr = vaoGetObjectWrapper()
        If ctr = visOK Then
            app = DirectCast(g_appVisio, Microsoft.Office.Interop.Visio.Application)
            res = New VisioReportingHandler(app)
        End If

        Return res

    End Function

#Region " IDisposable Support "

    ''' <summary>
    ''' Makes a second Dispose call do nothing, so the globals are restored only once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The globals are restored only when disposing is True, which is the only way this class
        ' calls it, as it has no finalizer.
        If Not Me.disposedValue Then
            If disposing Then
                mdlMain.gPropertiesXML = Nothing
                mdlMain.gProcessModel = mobjDisplacedModel
                mdlMain.genumCallingApplication = menumDisplacedCallingApplication
            End If

        End If
        Me.disposedValue = True

    End Sub

    ''' <summary>
    ''' Public entry point; calls the overload with True.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
    End Sub

#End Region

End Class
