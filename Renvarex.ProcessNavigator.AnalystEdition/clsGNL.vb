' Builds a next-level map from a chosen set of pages on one or more source maps: one page on a new
' Visio file gets an activity for each valid source page, wired to deliverables copied from that
' page's inputs and outputs, while back buttons and deliverable links are written into the source
' maps. Callers set FullPathAndFileName (validated in its setter), PageName and MapPages, then
' call GenerateNextLevel. GNLMaps groups the selected pages by source map through the nested
' GNLMap class, so each source file is opened, edited and saved once. Progress, cancellation and
' errors all go through the shared gEventProgress object, and the target path is kept in the
' registry only while a run is in progress.
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.DataAccess.Properties
Imports Renvarex.Infrastructure

''' <summary>
''' Holds the settings for one Generate Next Level run and performs it. The settings must be
''' assigned before GenerateNextLevel is called, because that method reads all three.
''' </summary>
Public Class clsGNL
    ''' <summary>
    ''' MapPages values are read as MapPage objects. A page's ParentMap decides which source map it
    ''' is grouped under.
    ''' </summary>
    Private mcolMapPages As Collection 'Collection of mappages to be defined (or hyperlinked?) on the new map(s)
    ''' <summary>
    ''' Cache behind GNLMaps, holding GNLMap items keyed by source map path. It stays Nothing until
    ''' GNLMaps is first read while MapPages is set.
    ''' </summary>
    Private mencGNLMaps As Encyclopaedia
    ''' <summary>
    ''' Either a path that passed every check in the FullPathAndFileName setter, or "" when the last
    ''' assignment was rejected.
    ''' </summary>
    Private mstrFullPathAndFileName As String 'fully qualified filename of map to be created
    Private mstrPageName As String

    ''' <summary>
    ''' Placeholder text that the resource messages use for the file name. It is swapped out with
    ''' Replace before a message is shown.
    ''' </summary>
    Private Const c_mstrFile As String = "%File"
    ''' <summary>
    ''' Placeholder text for the current directory in the missing-path prompt.
    ''' </summary>
    Private Const c_mstrPath As String = "%Path"

    Public Sub New()
        gEventProgress = gEventProgress
    End Sub

    ''' <summary>
    ''' Groups the selected pages of a single source map. Its constructor filters the parent's full
    ''' MapPages down to the pages whose ParentMap path equals this map's path, using an exact
    ''' string comparison.
    ''' </summary>
    Private Class GNLMap
        Private mstrFullPathAndFileName As String
        Private mcolGNLMapPages As Collection 'collection of pages to generate next level from
        Friend Sub New(ByVal Map As Map, ByVal MyParent As clsGNL)
            InitialiseFullPathAndFileName(Map.FullPathAndFileName)
            InitialiseGNLMapPages(MyParent.MapPages)
        End Sub
        Friend ReadOnly Property FullPathAndFileName() As String
            Get
                Return mstrFullPathAndFileName
            End Get
        End Property
        Friend ReadOnly Property GNLMapPages() As Collection
            Get
                Return mcolGNLMapPages
            End Get
        End Property
        Private Sub InitialiseFullPathAndFileName(ByVal strFullPathAndFileName As String)
            mstrFullPathAndFileName = strFullPathAndFileName
        End Sub
        'fills the collection of pages on the source map which need to be used for map generation in generate next level
        Private Sub InitialiseGNLMapPages(ByVal colMapPages As Collection)
            If mcolGNLMapPages Is Nothing Then
                mcolGNLMapPages = New Collection
                Dim objMapPage As MapPage
                For Each objMapPage In colMapPages
                    If objMapPage.ParentMap.FullPathAndFileName = Me.FullPathAndFileName Then
                        mcolGNLMapPages.Add(objMapPage)
                    End If
                Next
            End If
        End Sub

    End Class
    ''' <summary>
    ''' The target map file. The setter stores the value only if every check passes. On each
    ''' rejection it reports the reason and stores "", so a later read never returns a value that
    ''' failed validation.
    ''' </summary>
    Friend Property FullPathAndFileName() As String
        Get
            Return mstrFullPathAndFileName
        End Get
        Set(ByVal Value As String)
            'FullPathAndFileName must be valid, but doesn't need to exist
            If Value <> "" Then
                ' The uppercased extension must equal the registered Visio document extension. For
                ' example, a text file is rejected here before any path checks are made.
                If UCase(FileSupport.GetExtension(Value)) <> VisioSupport.GetRegisteredVisioDocExtension(False, "") Then
                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDGNLFileIsNotVisioFile), ProcessNavigatorConstants.enumMessageType.trException)
                    mstrFullPathAndFileName = ""
                    Exit Property
                End If
                ' A bare file name with no folder triggers a Yes/No prompt. For example,
                ' "Level2.vsd" with the current directory C:\Maps becomes "C:\Maps\Level2.vsd" on
                ' Yes, after EnsurePathWithTrailingSlash adds the separator. No stores "".
                If Trim(FileSupport.GetPath(Value)) = "" Then
                    Dim strMsg As String
                    ' The resource message contains the %File and %Path placeholders, which are
                    ' replaced here by the typed value and CurDir.
                    strMsg = Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLPathReplacementMsg), c_mstrFile, Value)
                    strMsg = Replace(strMsg, c_mstrPath, CurDir)
                    strMsg = strMsg & vbCrLf & GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2DDoYouWant2ContinuePrompt)
                    If MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        Value = FileSupport.EnsurePathWithTrailingSlash(CurDir) & Value
                    Else
                        mstrFullPathAndFileName = ""
                        Exit Property
                    End If
                End If
                ' An existing file must itself be writable, because GenerateNextLevel deletes and
                ' recreates it.
                If FileSupport.FileExists(Value) Then
                    If Not FileSupport.IsFileWritable(Value) Then
                        gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDGNLFileIsReadOnly), ProcessNavigatorConstants.enumMessageType.trException)
                        mstrFullPathAndFileName = ""
                    Else
                        mstrFullPathAndFileName = Value
                    End If
                Else
                    ' A file that does not exist yet is accepted only if the path that
                    ' GetExistingPath returns for it is writable.
                    Dim strPath As String
                    strPath = FileSupport.GetExistingPath(Value)
                    If FileSupport.IsPathWritable(strPath) Then
                        mstrFullPathAndFileName = Value
                    Else
                        gEventProgress.ReportEvent("The path '" & FileSupport.GetPath(Value) & "' is not accessible or could not be created. Please select another file,", ProcessNavigatorConstants.enumMessageType.trException)
                        mstrFullPathAndFileName = ""
                    End If
                End If
            Else
                gEventProgress.ReportEvent("Please select a file.", ProcessNavigatorConstants.enumMessageType.trException)
                mstrFullPathAndFileName = ""
            End If
        End Set
    End Property
    ''' <summary>
    ''' The pages selected across any number of source maps. GNLMaps is built from this collection
    ''' once, so replacing it after GNLMaps has been read does not regroup the pages.
    ''' </summary>
    Friend Property MapPages() As Collection
        Get
            Return mcolMapPages
        End Get
        Set(ByVal Value As Collection)
            mcolMapPages = Value
        End Set
    End Property
    ''' <summary>
    ''' Name passed to GetTemplateTargetPage, which picks the page on the new map that receives
    ''' every generated activity and deliverable.
    ''' </summary>
    Friend Property PageName() As String
        Get
            Return mstrPageName
        End Get
        Set(ByVal Value As String)
            mstrPageName = Value
        End Set
    End Property
    ''' <summary>
    ''' Runs the generation. The target file is rebuilt from scratch. Then, for each source map,
    ''' each valid page gets a back button, an activity with drill-down settings, and connected
    ''' input and output deliverables. Finally the target page is laid out and saved. Errors on one
    ''' page are reported and the next page is tried. An IO error skips the rest of that source map.
    ''' A missing activity or deliverable master aborts the whole run.
    ''' </summary>
    Friend Sub GenerateNextLevel()
        Dim intWorkCompleted As Integer
        Dim vsi As VisioFileInterface = Nothing
        Dim vtpi As LoadTimeProcessingInterface = Nothing
        Try
            Try
                ' File-change processing in the main window is switched off for the run and
                ' switched back on in the outer Finally. The same run-mode test guards both,
                ' because that window is not touched in non-interactive mode.
                If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = False
                ' The progress total is 3 steps (created page, layout, save) plus 7 per selected
                ' page. The 7 are: back button, activity, shadow, hyperlink, sub-address, inputs,
                ' and the per-page completion. MapPages must be set, or this line throws into the
                ' outer handler.
                gEventProgress.RaiseProgressBegin("Generating Next Level", 3 + MapPages.Count * 7, ProcessNavigatorConstants.MessageStatus.trLow, True)
                ' The target path stays in this registry value only for the duration of the run.
                ' The outer Finally writes "" back.
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Generate Next Level Target", FullPathAndFileName)
                gEventProgress.RaiseDisplayProgressMessage("Creating " & FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trLow)
                'First we set up the target within which to place the new map
                If gProcessObjects.Maps.IsLoaded(FullPathAndFileName) Then
                    gProcessObjects.Maps.Delete(FullPathAndFileName)
                End If
                If gProcessObjects.ProcessHierarchies.IsLoaded(FullPathAndFileName) Then gProcessObjects.ProcessHierarchies.Delete(FullPathAndFileName)
                If IO.File.Exists(FullPathAndFileName) Then IO.File.Delete(FullPathAndFileName)
                Dim objMap As Map
                Try
                    ' Both template exceptions are reported with a suggested remedy and leave
                    ' objMap as Nothing. The check that follows then ends progress and leaves the
                    ' method. The outer Finally still runs.
                    objMap = gProcessObjects.Maps.CreateOrOpenMap(FullPathAndFileName)
                Catch exATE As TemplateNotSpecifiedException
                    objMap = Nothing
                    Dim strMessage As String = exATE.Message & ", so the next level map could not be created."
                    Dim strSolution As String = "Open the Visio environment, and ensure a suitable Process Navigator template is specified in the 'Process Navigator > Options' dialog." & Environment.NewLine & "Then try generating the next level again."
                    gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strSolution)
                Catch exTRO As TemplateReadOnlyException
                    objMap = Nothing
                    Dim strMessage As String = "The next level map could not be created."
                    Dim strSolution As String = "Ensure the template file """ & exTRO.TemplateName & """ is not read-only, and then try generating the next level again."
                    gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strSolution)
                End Try
                If objMap Is Nothing Then
                    gEventProgress.RaiseProgressEnd("", ProcessNavigatorConstants.MessageStatus.trLow, False)
                    gEventProgress.ReportEvent(Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLErrorAndAbortMsg), c_mstrFile, FullPathAndFileName), ProcessNavigatorConstants.enumMessageType.trException)
                    Exit Sub
                End If
                Dim objNewPage As MapPage
                ' Every new activity and deliverable from every source map goes onto this single
                ' page.
                objNewPage = objMap.GetTemplateTargetPage(PageName)
                gEventProgress.RaiseProgressIncrement("Created page " & PageName, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                ' Counts the "Created page" step, so that intWorkCompleted matches the number of
                ' increments raised so far.
                intWorkCompleted += 1
                'Now we cycle through each Map that has an entry in the Collection
                For Each objGNLMap As GNLMap In GNLMaps
                    'Now we cycle through each page. We only create a new page on the target map if the page was specified in the Pagenames Collection
                    Dim intPageWorkCompleted As Integer = intWorkCompleted
                    ' Seven steps per page of this map, matching the share that RaiseProgressBegin
                    ' reserved for those pages.
                    Dim intTotalPageMapWork As Integer = objGNLMap.GNLMapPages.Count * 7
                    Try
                        For Each objMapPage As MapPage In objGNLMap.GNLMapPages
                            ' Pages without a Node or a Node name are reported and skipped. Their
                            ' 7 steps are made up in the map's Finally.
                            If ValidateSourceMapPage(objMapPage) Then
                                'We create an Activity as the basis of the new process on the new map
                                Dim objNewActivity As Activity
                                Try
                                    Dim objDeliverable As Deliverable
                                    Dim objPageDeliverable As Deliverable 'existing deliverable on page
                                    Dim objDeliverableToBeConnected As Deliverable
                                    Dim blnDeliverableExists As Boolean
                                    Dim colDeliverables As Collection
                                    Dim lngDeliverableCount As Integer

                                    ' The source map file is opened read-write once per map, because the
                                    ' back button and the deliverable cells are written into the source
                                    ' map itself. The changes are saved at 323 after all of that
                                    ' map's pages are processed.
                                    If vsi Is Nothing Then
                                        ' Opened only when the first valid page of a map is
                                        ' reached. A map whose pages all fail validation never
                                        ' opens its file, and so skips the save step as well.
                                        vsi = VisioFileInterface.GetVisioFileInterface(objGNLMap.FullPathAndFileName, IO.FileAccess.ReadWrite, False)
                                        vtpi = New LoadTimeProcessingInterface(CType(vsi, SolutionXmlFileInterface))
                                    End If

                                    gEventProgress.RaiseDisplayProgressMessage(objGNLMap.FullPathAndFileName & ":" & objMapPage.Name, ProcessNavigatorConstants.MessageStatus.trLow)
                                    'create a link back to the map page on the original map
                                    Dim strBackLink As String
                                    ' Relative path from the source map to the new map. The back
                                    ' button stores it together with the new page's name and the
                                    ' source node's UniqueID.
                                    strBackLink = FileSupport.GetRelativePath(objMapPage.ParentMap.FullPathAndFileName, objNewPage.ParentMap.FullPathAndFileName(True), Nothing)
                                    vtpi.AddBackButton(0.9, 0.8, strBackLink, objNewPage.Name, objMapPage.Node.UniqueID)
                                    gEventProgress.RaiseProgressIncrement("Added Back Button", ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                                    intWorkCompleted += 1

                                    'create a new activity to cover the page on the new map
                                    objNewActivity = objNewPage.CreateActivity(objMapPage.Node.Name, -999999.0, -999999.0)
                                    gEventProgress.RaiseProgressIncrement("Creating an Activity for " & objMapPage.Node.Name, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                                    intWorkCompleted += 1

                                    'Add a Shadow to the Activity
                                    If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Auto Add Shadow", True)) Then objNewActivity.Properties("Shadow").Value = "TRUE"
                                    gEventProgress.RaiseProgressIncrement("Created shadow", ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                                    intWorkCompleted += 1

                                    'and now set up the information which allows it to drilldown back to the original page
                                    If Not FileSupport.FilesMatch(objMapPage.ParentMap.FullPathAndFileName, objNewPage.ParentMap.FullPathAndFileName) Then
                                        objNewActivity.Properties("DrillDownBehaviour").Value = ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink
                                        strBackLink = FileSupport.GetRelativePath(objNewPage.ParentMap.FullPathAndFileName, objMapPage.ParentMap.FullPathAndFileName, Nothing)
                                        objNewActivity.HyperlinkAddress = strBackLink
                                    End If
                                    gEventProgress.RaiseProgressIncrement("Set Hyperlink", ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                                    intWorkCompleted += 1
                                    objNewActivity.HyperlinkSubAddress = objMapPage.Name
                                    gEventProgress.RaiseProgressIncrement("Set sub-address", ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                                    intWorkCompleted += 1

                                    'first the Inputs into the new Activity
                                    colDeliverables = objMapPage.PageInputs
                                    lngDeliverableCount = 1
                                    If colDeliverables IsNot Nothing Then
                                        Do While lngDeliverableCount <= colDeliverables.Count And Not gEventProgress.Cancelled
                                            objDeliverable = CType(colDeliverables(lngDeliverableCount), Deliverable)
                                            ' Keeps the UI responsive and lets a Cancel request
                                            ' reach gEventProgress.Cancelled between deliverables.
                                            ProcessNavigatorSupport.DoEvents()
                                            ' Records on the source map that this deliverable,
                                            ' identified by its UniqueID, is an input of the
                                            ' generated activity.
                                            vtpi.AddSetDeliverableTypeCell("Input", objDeliverable.UniqueID)
                                            blnDeliverableExists = False
                                            If objNewPage.Deliverables.Count > 0 Then
                                                'see if this input already exists on the target page
                                                Dim lngPageDeliverableCount As Integer = 1
                                                ' A target deliverable is reused when its name
                                                ' matches the source's OPCLinkString (ignoring case)
                                                ' and its InternalStatus is equal. For example, page
                                                ' A's output "Order" and page B's input "ORDER",
                                                ' with the same status, share one shape that links
                                                ' both activities. The loop stops as soon as a match
                                                ' is found, so objPageDeliverable still holds the
                                                ' match afterwards.
                                                Do While lngPageDeliverableCount <= objNewPage.Deliverables.Count And Not blnDeliverableExists
                                                    objPageDeliverable = CType(objNewPage.Deliverables(lngPageDeliverableCount), Deliverable)
                                                    If objPageDeliverable.Name.ToUpper = objDeliverable.OPCLinkString.ToUpper Then
                                                        If objPageDeliverable.InternalStatus = objDeliverable.InternalStatus Then
                                                            blnDeliverableExists = True
                                                        End If
                                                    End If
                                                    lngPageDeliverableCount += 1
                                                Loop
                                            End If
                                            If blnDeliverableExists Then
                                                objDeliverableToBeConnected = objPageDeliverable
                                            Else
                                                'Create a Deliverable as the input to this Activity
                                                Try
                                                    ' If the source's style master is missing, the
                                                    ' problem is reported and a second attempt uses the
                                                    ' "Deliverable" master. If that attempt also throws,
                                                    ' the exception is rethrown below and the whole run
                                                    ' aborts.
                                                    objDeliverableToBeConnected = objNewPage.CreateDeliverable(objDeliverable.OPCLinkString, objDeliverable.Style, -999999.0, -999999.0)
                                                Catch exDMNF As DeliverableMasterNotFoundException
                                                    objDeliverableToBeConnected = Nothing
                                                    Dim strMessage As String = "The Deliverable """ & objDeliverable.Name & """ could not be created as a """ & objDeliverable.Style & """."
                                                    Dim strSolution As String = "Generate Next level will try to create the Deliverable as a different type." & Environment.NewLine & "Check whether the Deliverable master """ & objDeliverable.Style & """ exists on the stencil."
                                                    gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strSolution)
                                                End Try
                                                If objDeliverableToBeConnected Is Nothing Then
                                                    objDeliverableToBeConnected = objNewPage.CreateDeliverable(objDeliverable.OPCLinkString, "Deliverable", -999999.0, -999999.0)
                                                End If
                                                ' New deliverables take the source's InternalStatus,
                                                ' so later pages match them through the
                                                ' name-and-status test above.
                                                objDeliverableToBeConnected.InternalStatus = objDeliverable.InternalStatus
                                            End If
                                            ' Links the source deliverable's UniqueID to the name
                                            ' of the target-page deliverable it was mapped to,
                                            ' whether that deliverable was reused or newly
                                            ' created.
                                            vtpi.AddSetDeliverableParentCell(objDeliverableToBeConnected.Name, objDeliverable.UniqueID)
                                            objNewActivity.ConnectIDEFInput(objDeliverableToBeConnected)
                                            lngDeliverableCount = lngDeliverableCount + 1
                                        Loop
                                        colDeliverables = Nothing
                                    End If
                                    gEventProgress.RaiseProgressIncrement("Connected Inputs", ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                                    intWorkCompleted += 1
                                    'then the outputs
                                    colDeliverables = objMapPage.PageOutputs
                                    lngDeliverableCount = 1
                                    If colDeliverables IsNot Nothing Then
                                        Do While lngDeliverableCount <= colDeliverables.Count And Not gEventProgress.Cancelled
                                            objDeliverable = CType(colDeliverables(lngDeliverableCount), Deliverable)
                                            ProcessNavigatorSupport.DoEvents()
                                            vtpi.AddSetDeliverableTypeCell("Output", objDeliverable.UniqueID)
                                            blnDeliverableExists = False
                                            If objNewPage.Deliverables.Count > 0 Then
                                                'see if this output already exists on the target page
                                                Dim lngPageDeliverableCount As Integer = 1
                                                Do While lngPageDeliverableCount <= objNewPage.Deliverables.Count And Not blnDeliverableExists
                                                    objPageDeliverable = CType(objNewPage.Deliverables(lngPageDeliverableCount), Deliverable)
                                                    If objPageDeliverable.Name.ToUpper = objDeliverable.OPCLinkString.ToUpper Then
                                                        If objPageDeliverable.InternalStatus = objDeliverable.InternalStatus Then
                                                            blnDeliverableExists = True
                                                        End If
                                                    End If
                                                    lngPageDeliverableCount += 1
                                                Loop
                                            End If
                                            If blnDeliverableExists Then
                                                objDeliverableToBeConnected = objPageDeliverable
                                            Else
                                                'Create a Deliverable as the output of this Activity
                                                Try
                                                    objDeliverableToBeConnected = objNewPage.CreateDeliverable(objDeliverable.OPCLinkString, objDeliverable.Style, -999999.0, -999999.0)
                                                Catch exDME As DeliverableMasterNotFoundException
                                                    objDeliverableToBeConnected = Nothing
                                                    Dim strMessage As String = "The Deliverable """ & objDeliverable.Name & """ could not be created as a """ & objDeliverable.Style & """."
                                                    Dim strSolution As String = "Generate Next level will try to create the Deliverable as a different type." & Environment.NewLine & "Check whether the Deliverable master """ & objDeliverable.Style & """ exists on the stencil."
                                                    gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strSolution)
                                                End Try
                                                If objDeliverableToBeConnected Is Nothing Then
                                                    objDeliverableToBeConnected = objNewPage.CreateDeliverable(objDeliverable.OPCLinkString, "Deliverable", -999999.0, -999999.0)
                                                End If
                                                objDeliverableToBeConnected.InternalStatus = objDeliverable.InternalStatus
                                            End If
                                            vtpi.AddSetDeliverableParentCell(objDeliverableToBeConnected.Name, objDeliverable.UniqueID)
                                            objNewActivity.ConnectOutput(objDeliverableToBeConnected)
                                            lngDeliverableCount = lngDeliverableCount + 1
                                        Loop
                                        colDeliverables = Nothing
                                    End If
                                Catch exIo As IO.IOException
                                    Throw exIo
                                Catch exAMNF As ActivityMasterNotFoundException
                                    Throw exAMNF
                                Catch exDMNF As DeliverableMasterNotFoundException
                                    Throw exDMNF
                                Catch exE As Exception
                                    gEventProgress.RaiseUnanticipatedException("An error occurred Generating Next Level for " & objGNLMap.FullPathAndFileName & ":" & objMapPage.Name & ". Generate Next Level will attempt to continue for the remaining pages.", exE)
                                Finally
                                    ' Runs for every page that passed validation, whether it
                                    ' finished or failed. This is the seventh step of the page.
                                    gEventProgress.RaiseProgressIncrement("Completed " & objGNLMap.FullPathAndFileName & ":" & objMapPage.Name, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                                    intWorkCompleted += 1
                                End Try
                            End If
                        Next
                        ' Saves everything recorded for this source map once, after all of its
                        ' pages. vsi is set to Nothing only after a successful save. On
                        ' UnauthorizedAccessException the handle is still present, and the Finally
                        ' disposes it.
                        If vtpi IsNot Nothing Then
                            gEventProgress.RaiseDisplayProgressMessage("Saving " & objGNLMap.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trLow)
                            Try
                                vtpi.Save(vsi)
                                vsi.Dispose()
                                vsi = Nothing
                            Catch exUAE As UnauthorizedAccessException
                                gEventProgress.RaiseAnticipatedExceptionFromString("It has not been possible to save changes to " & objGNLMap.FullPathAndFileName, exUAE.Message)
                            End Try
                        End If
                    Catch exIO As IO.IOException
                        ' An IO failure on this source map is passed to ProcessLockedFileException
                        ' for the map loaded at that path. Generation then continues with the next
                        ' source map.
                        ProcessLockedFileException(gProcessObjects.Maps.Item(objGNLMap.FullPathAndFileName), AssemblyConstants.enumAEFunctionality.trGenerateNextLevel, exIO)
                    Finally
                        ' The handles are cleared for each map, so the next source map opens its
                        ' own file when its first valid page is reached.
                        If vsi IsNot Nothing Then vsi.Dispose()
                        vsi = Nothing
                        vtpi = Nothing
                        ' Pads the progress bar for the steps this map did not raise. For example,
                        ' a map with 2 selected pages reserves 14 steps. If one page failed
                        ' validation and the other completed, 7 were raised, so 7 are added here
                        ' and the total still ends at the figure given to RaiseProgressBegin.
                        Dim lngRemainingWork As Integer = intTotalPageMapWork - (intWorkCompleted - intPageWorkCompleted)
                        For lngCount As Integer = 1 To lngRemainingWork
                            gEventProgress.RaiseProgressIncrement("", ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                        Next
                        intWorkCompleted += lngRemainingWork
                    End Try
                Next
                ' After a cancel, the new map is neither laid out nor saved. Source maps already
                ' saved keep their back buttons and cells.
                If Not gEventProgress.Cancelled Then
                    gEventProgress.RaiseProgressIncrement("Laying out shapes", ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                    objNewPage.LayoutShapes()
                    gEventProgress.RaiseProgressIncrement("Saving", ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                    objNewPage.ParentMap.Save()
                End If
                ' Removes the generated map from the loaded maps once it has been saved, using the
                ' same Delete call that cleared the target path at the start.
                If objMap IsNot Nothing Then gProcessObjects.Maps.Delete(objMap.FullPathAndFileName)
            Catch exAMNF As ActivityMasterNotFoundException
                Dim strMessage As String = "Generate Next Level has been aborted." & Environment.NewLine & _
                                          "An Activity could not be created. Check whether an Activity master exists on either the main or Document stencil in the Renvarex Noun-Verb template."
                gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, "")
                gEventProgress.RaiseProgressEnd("", ProcessNavigatorConstants.MessageStatus.trLow, False)
                Exit Sub
            Catch exDMNF As DeliverableMasterNotFoundException
                Dim strMessage As String = "Generate Next Level has been aborted." & Environment.NewLine & _
                                          "A Deliverable could not be created. Check whether a Deliverable master exists on either the main or Document stencil in the Renvarex Noun-Verb template."
                gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, "")
                gEventProgress.RaiseProgressEnd("", ProcessNavigatorConstants.MessageStatus.trLow, False)
                Exit Sub
            Catch exCom As System.Runtime.InteropServices.COMException
                ' Only the COM error code handled here is reported as Visio not responding. Any
                ' other COM error is rethrown to the outer handler and reported as unanticipated.
                Select Case exCom.ErrorCode
                    Case -2147418111
                        'VisioOS appears to be busy...
                        Dim strMessage As String = "A problem occurred generating the next level."
                        Dim strSolution As String = "Visio doesn't appear to be responding." & Environment.NewLine & "Check whether Visio is already open, and close any open Visio dialogs. Then try again."
                        gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strSolution)
                    Case Else
                        Throw
                End Select
            End Try
        Catch exE As Exception
            gEventProgress.RaiseUnanticipatedException("An error has occurred generating the next level.", exE)
        Finally
            ' Always runs, including after the early Exit Sub paths. It ends progress with a
            ' cancelled or completed message, acknowledges the cancel, clears the registry target
            ' and turns file-change processing back on.
            If gEventProgress.Cancelled Then
                gEventProgress.RaiseProgressEnd("Generate Next Level cancelled by user.", ProcessNavigatorConstants.MessageStatus.trLow, False)
            Else
                gEventProgress.RaiseProgressEnd("Completed generating the next level.", ProcessNavigatorConstants.MessageStatus.trLow, False)
            End If
            gEventProgress.CancelCompleted()
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Generate Next Level Target", "")
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = True
        End Try
        Exit Sub
    End Sub
    ''' <summary>
    ''' Built lazily from mcolMapPages, with one GNLMap per distinct source map path. It returns
    ''' Nothing if MapPages was never set. A GNLMap is built for each selected page but kept only
    ''' for the first page from each map, since its page list already covers that map's other pages.
    ''' </summary>
    Private ReadOnly Property GNLMaps() As Encyclopaedia
        Get
            If mencGNLMaps Is Nothing Then
                If mcolMapPages IsNot Nothing Then
                    mencGNLMaps = New Encyclopaedia
                    For Each objMapPage As MapPage In mcolMapPages
                        Dim objGNLMap As New GNLMap(objMapPage.ParentMap, Me)
                        If Not mencGNLMaps.Contains(objGNLMap.FullPathAndFileName) Then
                            mencGNLMaps.Add(objGNLMap, objGNLMap.FullPathAndFileName)
                        End If
                    Next
                End If
            End If
            Return mencGNLMaps
        End Get
    End Property
    ''' <summary>
    ''' Returns True only for a page with a Node that has a non-empty Name. The Node's Name becomes
    ''' the activity name and its UniqueID goes into the back button, so pages failing these checks
    ''' are reported and skipped.
    ''' </summary>
    Private Function ValidateSourceMapPage(ByVal objMapPage As MapPage) As Boolean
        Dim exApp As System.Exception

        If objMapPage.Node Is Nothing Then
            exApp = New ApplicationException("Top Level Pages must contain a Node in order to be part of Generate Next Level.")
            ' Replace starts at position 1 and makes one replacement, comparing as text. Only the
            ' first case-insensitive occurrence of the file placeholder is replaced with "file:
            ' page".
            gEventProgress.RaiseUnanticipatedException(Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLNoNodeOnSourceMapPage), GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLFile), objMapPage.ParentMap.FileName & ": " & objMapPage.Name, 1, 1, CompareMethod.Text), exApp)
            Return False
        ElseIf objMapPage.Node.Name = "" Then
            exApp = New ApplicationException("Nodes must have a valid name in order to be part of Generate Next Level.")
            gEventProgress.RaiseUnanticipatedException(Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLNoNodeNameOnSourceMapPage), GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLFile), objMapPage.ParentMap.FileName & ": " & objMapPage.Name, 1, 1, CompareMethod.Text), exApp)
            Return False
        End If
        Return True
    End Function

End Class
