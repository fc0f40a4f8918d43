' Manages one Visio page of a process hierarchy: it keeps the "Process" shapes found on the page,
' builds new process shapes from map nodes and activities, and writes the page out as solution
' XML. Shapes come in through Add, which skips GUIDs it has already seen and wraps each process
' shape in a Process object keyed by the shape's GUID; CreateProcess drops a shape, passes it to
' Add, then fetches the wrapper by that same key. The Node overload of CreateProcess recurses
' through a map's activities. It keeps a set of node IDs on the current recursion path to catch
' cycles, and a set of maps that failed with IO errors so later calls skip them. DeleteShape
' undoes what Add recorded.
Imports Renvarex.DataAccess.VisioFileInterface.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.Helper.RegistryInterface
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.FileSupport
Imports Renvarex.ProcessNavigator.Common.Helper.VisioSupport
Imports Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Public Class ProcessHierarchyPage
    Inherits PageBase
    Private Const c_strProcessHierarchyPageTagName As String = "ProcessHierarchyPage"
    Private Const c_strProcessesTagName As String = "Processes"

    Private mobjProcessHierarchy As ProcessHierarchy
    Private mcolProcesses As Collection
    Private mstrUniqueID As String
    ''' <summary>
    ''' Global IDs of the nodes on the current CreateProcess(Node) recursion path. An ID is added on
    ''' entry and removed on exit, so a node reached again through a separate branch is allowed.
    ''' </summary>
    Private mencCurrentNodeGUIDs As New Encyclopaedia
    ''' <summary>
    ''' Read back by GUID and compared with a shape's Visio ID, so it holds each added shape's ID
    ''' against its GUID.
    ''' </summary>
    Private mencDuplicateUniqueIDCheck As Encyclopaedia 'to avoid the problems with pages having multiple process hierarchy shapes with the same UniqueID (done to allow cut and paste across pages in Visio 2013)
    ''' <summary>
    ''' Full paths of maps whose activities threw an IOException; both CreateProcess overloads
    ''' return Nothing for any element of these maps.
    ''' </summary>
    Private mencDuffMaps As Encyclopaedia 'a list of maps that have cause encyclopaedia errors while being processed

    Friend Sub New(ByRef pagArg As Microsoft.Office.Interop.Visio.Page, ByRef processhierarchyArg As ProcessHierarchy)
        MyBase.New(pagArg, processhierarchyArg)
        Me.mobjProcessHierarchy = processhierarchyArg
        Me.mcolProcesses = New Collection
        mencDuplicateUniqueIDCheck = New Encyclopaedia
        mencDuffMaps = New Encyclopaedia
    End Sub

    ''' <summary>
    ''' Yields the page's Process objects in collection order, which is the order Add inserted them.
    ''' </summary>
    Public Overrides ReadOnly Iterator Property AllElements() As System.Collections.Generic.IEnumerable(Of ElementBase)
        Get
            For Each objElement As ElementBase In Me.mcolProcesses
                Yield objElement
            Next
        End Get
    End Property

    Public Overrides ReadOnly Property HTMLURL() As String
        Get
            Return GetHTMLFileNameFromVSD(ProcessNavigatorSupport.MultiMapRoot(True), _
            ProcessNavigatorSupport.Intranet(True), _
            Me.ParentProcessHierarchy.FullPathAndFileName, Me.Name)
        End Get
    End Property

    Public ReadOnly Property ParentProcessHierarchy() As ProcessHierarchy
        Get
            Return Me.mobjProcessHierarchy
        End Get
    End Property
    Public ReadOnly Property Processes() As Collection
        Get
            Return mcolProcesses
        End Get
    End Property

    ''' <summary>
    ''' While attached to a Visio page, the value is read live from the page sheet's GUID, so the
    ''' setter only affects the value returned when Source is Nothing.
    ''' </summary>
    Public Overrides Property UniqueID() As String
        '   cf Object.UniqueID
        Get
            If Me.Source Is Nothing Then
                Return mstrUniqueID
            Else
                Return DirectCast(Me.Source, Microsoft.Office.Interop.Visio.Page).PageSheet.UniqueID(Microsoft.Office.Interop.Visio.VisUniqueIDArgs.visGetGUID)
            End If
        End Get
        Set(ByVal Value As String)
            Me.mstrUniqueID = Value
        End Set
    End Property

    ''' <summary>
    ''' Prefixes the upper-cased file path, so a page "{P}" in "c:\maps\h.vsd" gives
    ''' "C:\MAPS\H.VSD!{P}".
    ''' </summary>
    Public Overrides ReadOnly Property GlobalUniqueID() As String
        Get
            Return UCase(Me.ParentProcessHierarchy.FullPathAndFileName) & "!" & UniqueID
        End Get
    End Property

    Public Sub Add(ByRef shpArg As Microsoft.Office.Interop.Visio.Shape)
        Add(shpArg, True)
    End Sub

    ''' <summary>
    ''' A shape whose GUID is already recorded is ignored, even after the second read. A repeat Add
    ''' of the same shape, or a pasted copy that shares its GUID, therefore creates no second
    ''' Process. Only shapes typed "Process" are wrapped; other shapes still have their GUID
    ''' recorded.
    ''' </summary>
    Public Sub Add(ByRef shpArg As Microsoft.Office.Interop.Visio.Shape, ByVal blnEnableUpgrade As Boolean)
        Dim strShapeType As String
        Dim procThis As Process
        Dim strShapeID As String

        strShapeID = shpArg.UniqueID(Microsoft.Office.Interop.Visio.VisUniqueIDArgs.visGetGUID)
        If mencDuplicateUniqueIDCheck.Contains(strShapeID) Then
            If shpArg.ID <> mencDuplicateUniqueIDCheck(strShapeID) Then
                strShapeID = shpArg.UniqueID(Microsoft.Office.Interop.Visio.VisUniqueIDArgs.visGetOrMakeGUID)
            End If
        End If

        strShapeID = shpArg.UniqueID(Microsoft.Office.Interop.Visio.VisUniqueIDArgs.visGetGUID)
        If Not mencDuplicateUniqueIDCheck.Contains(strShapeID) Then
            mencDuplicateUniqueIDCheck.Add(shpArg.ID, strShapeID)

            strShapeType = GetShapeType(shpArg)
            Select Case strShapeType
                Case "Process"
                    procThis = New Process(shpArg, Me, blnEnableUpgrade)
                    ' Collection.Add raises an ArgumentException if this key is already in use.
                    Me.mcolProcesses.Add(procThis, procThis.UniqueID)
            End Select
        End If
    End Sub

    Public Overloads Function CreateProcess() As Process
        Dim shp As Microsoft.Office.Interop.Visio.Shape
        Dim proThis As Process

        ' Increments the shared DisabledWindowsCount before dropping the shape; this method does
        ' not decrement it.
        DisabledWindowsCount = DisabledWindowsCount + 1
        shp = DropShape(Me.Source, ProcessNavigatorSupport.ProcessHierarchyStencilFileName, "Process", 1.0F, 1.0F)
        Add(shp)
        ' The lookup uses the dropped shape's GUID, so it only succeeds if Add kept the shape and
        ' wrapped it under that key; otherwise Collection.Item throws.
        proThis = CType(Processes.Item(shp.UniqueID(Microsoft.Office.Interop.Visio.VisUniqueIDArgs.visGetGUID)), Process)
        Return proThis
    End Function

    ''' <summary>
    ''' Returns Nothing when the node's map is already listed as failed. Otherwise it creates a
    ''' process shape linked to the node's map page and recursively adds one child per activity on
    ''' that page.
    ''' </summary>
    Public Overloads Function CreateProcess(ByRef objNode As Node) As Process
        Dim objProcess As Process
        Dim objNewProcess As Process = Nothing
        Dim hypThis As Activity
        Dim blnAlreadyUnderConstruction As Boolean = False
        Dim enumChildType As Process.enumChildType

        If mencDuffMaps.Contains(objNode.ParentMap.FullPathAndFileName) Then
            blnAlreadyUnderConstruction = True
        End If
        If Not blnAlreadyUnderConstruction Then

            ' A node already on the recursion path means the hierarchy loops back on itself. For
            ' example, A drills to B and B drills to A, so re-entering A throws.
            If mencCurrentNodeGUIDs.Contains(objNode.GlobalUniqueID) Then
                Throw New CircularityException("The Node " & objNode.Name & " in " & objNode.ParentMap.FullPathAndFileName & " is part of a circular Activity Hierarchy. The circularity needs to be removed by renaming one of the elements of the chain before processing can continue.")
            End If
            mencCurrentNodeGUIDs.Add(objNode.GlobalUniqueID, objNode.GlobalUniqueID)

            objNewProcess = CreateProcess()
            objNewProcess.Name = objNode.Name
            objNewProcess.HyperlinkAddress = GetRelativePath(Me.ParentProcessHierarchy.FullPathAndFileName, objNode.ParentMap.FullPathAndFileName, Nothing)
            objNewProcess.HyperlinkSubAddress = objNode.MapPage.Name
            SetDoubleClickActionGotoPage(objNewProcess.Source)
            ' When the run is cancelled, the process keeps its name and link but gets no children
            ' or secondary hyperlinks.
            If Not gProcessModel.EventProgress.Cancelled Then
                For Each objActivity As Activity In objNode.MapPage.ActivitiesOrderedByPageRank
                    If Not gProcessModel.EventProgress.Cancelled Then
                        ' An activity without a node becomes a leaf through the Activity overload.
                        ' One with a node recurses, and the child type records which case was
                        ' used.
                        If objActivity.Node Is Nothing Then
                            objProcess = CreateProcess(objActivity)
                            enumChildType = Process.enumChildType.trActivity
                        Else
                            objProcess = CreateProcess(objActivity.Node)
                            enumChildType = Process.enumChildType.trNode
                        End If
                        ' A child comes back as Nothing when its map is listed as failed, so it is
                        ' left unconnected.
                        If objProcess IsNot Nothing Then
                            objNewProcess.ConnectChild(objProcess, enumChildType)
                        End If
                    End If
                Next objActivity
                ' The node's own activity provides the extra hyperlinks, from the second one
                ' onward.
                hypThis = objNode.Activity
                If hypThis IsNot Nothing Then
                    OutputSecondaryHyperlinks(objNewProcess, hypThis)
                End If

            End If
            mencCurrentNodeGUIDs.Remove(objNode.GlobalUniqueID)
        End If
        Return objNewProcess
    End Function

    ''' <summary>
    ''' Reading DrillDownBehaviour can throw an IOException when the map file is locked. In that
    ''' case the error is reported, the map is listed as failed and Nothing is returned; later calls
    ''' for any activity of that map skip straight to returning Nothing.
    ''' </summary>
    Public Overloads Function CreateProcess(ByRef objActivity As Activity) As Process
        Dim objNewProcess As Process = Nothing
        Dim strShortcutAddress As String
        Dim lngActivityBehaviour As Integer
        Dim blnAlreadyUnderConstruction As Boolean = False

        If mencDuffMaps.Contains(objActivity.ParentMap.FullPathAndFileName) Then
            blnAlreadyUnderConstruction = True
        End If
        If Not blnAlreadyUnderConstruction Then
            With objActivity
                Try
                    lngActivityBehaviour = .DrillDownBehaviour
                Catch ioex As System.IO.IOException
                    blnAlreadyUnderConstruction = True
                    mdlMain.ProcessLockedFileException(.ParentMap, AssemblyConstants.enumAEFunctionality.trGenerateProcessHierarchy, ioex)
                    mencDuffMaps.Add(.ParentMap.FullPathAndFileName, .ParentMap.FullPathAndFileName)
                End Try
            End With
        End If
        If Not blnAlreadyUnderConstruction Then
            objNewProcess = CreateProcess()
            objNewProcess.Name = objActivity.Name
            objNewProcess.HyperlinkAddress = GetRelativePath(Me.ParentProcessHierarchy.FullPathAndFileName, objActivity.ParentMap.FullPathAndFileName, Nothing)
            objNewProcess.HyperlinkSubAddress = objActivity.MapPage.Name
            SetDoubleClickActionGotoPage(objNewProcess.Source)
            ' Only hyperlink drill-downs copy the activity's primary hyperlink, resolving a
            ' relative address against the map's folder.
            If lngActivityBehaviour = ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink Then
                strShortcutAddress = objActivity.HyperlinkAddress
                If IsRelativePath(strShortcutAddress) Then
                    strShortcutAddress = GetFullPathFromRelative(strShortcutAddress, objActivity.ParentMap.Path)
                End If
                objNewProcess.AddLinkToDocument(strShortcutAddress, objActivity.HyperlinkSubAddress)
            End If
            OutputSecondaryHyperlinks(objNewProcess, objActivity)
            ' Places the new shape on the page's "Activity" layer.
            AddShapeToSpecifiedLayer(Me.Source, objNewProcess.Source, "Activity", False)
        End If
        Return objNewProcess
    End Function

    ''' <summary>
    ''' Reverses Add: it removes the Process keyed by the shape's GUID and forgets that GUID, so the
    ''' shape can be added again later.
    ''' </summary>
    Public Sub DeleteShape(ByRef shpObj As Microsoft.Office.Interop.Visio.Shape)
        Dim strUniqueID As String
        Dim strShapeType As String
        Dim exArgument As ArgumentException
        Dim exGeneral As Exception

        strUniqueID = shpObj.UniqueID(Microsoft.Office.Interop.Visio.VisUniqueIDArgs.visGetGUID)
        strShapeType = GetShapeType(shpObj)
        Select Case strShapeType
            Case "Process"
                ' An ArgumentException means no Process was stored under this GUID; it is reported
                ' through the progress events rather than thrown. Any other exception propagates.
                Try
                    Call Me.mcolProcesses.Remove(strUniqueID)
                Catch exArgument
                    gProcessModel.EventProgress.RaiseUnanticipatedException("ProcessHierarchyPage.DeleteShape tried to delete a shape that was never added", exArgument)
                Catch exGeneral
                    Throw exGeneral
                End Try
        End Select
        If mencDuplicateUniqueIDCheck.Contains(strUniqueID) Then
            mencDuplicateUniqueIDCheck.Remove(strUniqueID)
        End If
    End Sub

    ''' <summary>
    ''' Layout is delegated entirely to Visio's page layout.
    ''' </summary>
    Public Overrides Sub LayoutShapes()
        DirectCast(Me.Source, Microsoft.Office.Interop.Visio.Page).Layout()
    End Sub

    ''' <summary>
    ''' Each Process loads its own properties from the same file interface.
    ''' </summary>
    Friend Overrides Sub LoadPropertiesFromVDX(ByVal visioFileInterface As Renvarex.DataAccess.VisioFileInterface.VisioFileInterface)
        Dim objProcess As Process

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Processes...", MessageStatus.trLow)
        For Each objProcess In Me.Processes
            objProcess.InitialisePropertiesFromSolutionXML(visioFileInterface)
        Next

    End Sub

    ''' <summary>
    ''' Elements are written in a fixed order: Height, HTMLURL, IsBackground, Name, Processes,
    ''' UniqueID, Width. HTMLURL is only written for save types at or above the single-file
    ''' catalogue. Here the intranet folder comes from the current user's registry, falling back to
    ''' the My Documents folder, rather than from ProcessNavigatorSupport.
    ''' </summary>
    Friend ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As enumSolutionXMLSaveType) As String
        Get
            Dim objProcess As Process
            Dim objRegistry As New RegistryInterface
            Dim objStringBuilder As New System.Text.StringBuilder
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Saving page " & Me.Name & " to SolutionXML", MessageStatus.trLow)
            objStringBuilder.Append(GetXMLElementOpen(c_strProcessHierarchyPageTagName))

            objStringBuilder.Append(GetXMLElement(c_strHeightTagName, Me.Height))
            If intSolutionXMLSaveType >= enumSolutionXMLSaveType.trSingleFileCatalogue Then
                objStringBuilder.Append(GetXMLElement(c_strHTMLURLTagName, GetHTMLFileNameFromVSD(ProcessNavigatorSupport.MultiMapRoot(True), _
                CStr(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Intranet", FileSupport.GetMyDocumentsFolder)), _
                Me.ParentProcessHierarchy.FullPathAndFileName, Me.Name)))
            End If
            objStringBuilder.Append(GetXMLElement(c_strIsBackgroundTagName, Me.IsBackground))
            objStringBuilder.Append(GetXMLElement(c_strNameTagName, Me.Name))
            ' With no processes, an empty Processes element is written instead of an open/close
            ' pair.
            If Me.mcolProcesses.Count = 0 Then
                objStringBuilder.Append(GetXMLElementEmpty(c_strProcessesTagName))
            Else
                objStringBuilder.Append(GetXMLElementOpen(c_strProcessesTagName))
                For Each objProcess In mcolProcesses
                    objStringBuilder.Append(objProcess.SolutionXML2(intSolutionXMLSaveType))
                Next
                objStringBuilder.Append(GetXMLElementClose(c_strProcessesTagName))
            End If
            objStringBuilder.Append(GetXMLElement(c_strUniqueIDTagName, UniqueID))
            objStringBuilder.Append(GetXMLElement(c_strWidthTagName, Me.Width))
            objStringBuilder.Append(GetXMLElementClose(c_strProcessHierarchyPageTagName))
            Return objStringBuilder.ToString
        End Get
    End Property

    Protected Overrides Sub AddPNMetaTags(ByVal strHTMLMapName As String, ByVal lngMetaTagOptions As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.enumHTMLMetaTagOptions)
        '   nothing to do
    End Sub

    Protected Overrides Sub OrderShapesForHTML()
        '   do nothing
    End Sub

    ''' <summary>
    ''' Returns True, marking the shape as counted, for local hyperlinks and process hierarchy
    ''' shapes. When conversion is requested it also returns True for shapes whose master name
    ''' starts with "Hyperlink circle 1". It returns False for everything else.
    ''' </summary>
    Protected Friend Overrides Function ShapeUpdateHyperlinks(ByRef shpObj As Renvarex.DataAccess.Entities.Diagram.Shape, ByVal blnConvertHyperlinkCircleLinks As Boolean) As Boolean
        Dim blnCounted As Boolean

        blnCounted = False
        If IsLocalHyperlink(shpObj) Then
            '   ignore it
            blnCounted = True
        ElseIf VisioSupport.IsPNProcessHierarchyShape(shpObj) Then
            blnCounted = True
        ElseIf blnConvertHyperlinkCircleLinks AndAlso shpObj.Master IsNot Nothing Then
            If Left(shpObj.Master.Name, Len("Hyperlink circle 1")) = "Hyperlink circle 1" Then
                '   ignore it; PNShape won't convert it
                blnCounted = True
            End If
        End If
        Return blnCounted
    End Function

    ''' <summary>
    ''' Adds every hyperlink after the first as a document link on the process. For example, an
    ''' activity with three hyperlinks adds entries 2 and 3. Relative addresses are resolved against
    ''' the activity's map folder.
    ''' </summary>
    Private Sub OutputSecondaryHyperlinks(ByRef objProcess As Process, ByRef objActivity As Activity)
        Dim objHyperlink As Hyperlink
        Dim strAddress As String
        Dim intIndex As Integer

        If objActivity.Hyperlinks.Count > 1 Then
            For intIndex = 2 To objActivity.Hyperlinks.Count
                objHyperlink = objActivity.Hyperlinks(intIndex)
                strAddress = objHyperlink.Address
                If IsRelativePath(strAddress) Then
                    strAddress = GetFullPathFromRelative(strAddress, objActivity.ParentMap.Path)
                End If
                objProcess.AddLinkToDocument(strAddress, objHyperlink.SubAddress)
            Next
        End If
    End Sub


End Class
