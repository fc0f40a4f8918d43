' ProcessHierarchy wraps a Visio process-hierarchy document as a keyed collection of
' ProcessHierarchyPage objects and can be built in two ways. From a live Visio document, the
' constructor walks every page, keeps the matching shapes and then calls ProcessActions. From a
' solution-XML node, it only records the file location and version and marks the load partial;
' LoadPropertiesFromVDX later fills in page properties and marks the load full. Page lookups build
' keys as FullPathAndFileName & "!" & the page-sheet unique ID, so CreatePage,
' DeleteProcessHierarchyPage and SavedAs depend on those keys staying in step with the path.
' SolutionXML2 serialises the pages and version, and ExportToHTML drives the per-page HTML export.
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports System.Web.HttpUtility
Imports Renvarex.DataAccess.VisioFileInterface
Public Class ProcessHierarchy
    Inherits DocumentBase
    ''' <summary>
    ''' Stays Nothing until the XML constructor decodes it or the Version property reads it from the
    ''' live document and caches it.
    ''' </summary>
    Private mstrVersion As String

#Region "Constructors"
    ''' <summary>
    ''' The page collection is created before the loop because AddProcessHierarchyPage adds into it.
    ''' ProcessActions is called only after every page has been loaded.
    ''' </summary>
    Friend Sub New(ByRef docObj As Microsoft.Office.Interop.Visio.Document, blnEnableUpgrade As Boolean)

        MyBase.New(docObj)
        mobjProcessHierarchyPages = New ProcessHierarchyPages

        Dim intCounter As Short

        For intCounter = 1 To Document.Pages.Count
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading page " & Document.Pages(intCounter).Name, MessageStatus.trMedium)
            AddProcessHierarchyPage(Document.Pages(intCounter), blnEnableUpgrade)
        Next intCounter

        ProcessActions()
    End Sub

    ''' <summary>
    ''' Binding the "visio" prefix to the node's own namespace URI lets the version query resolve
    ''' whatever namespace the file declares. The version is decoded through
    ''' SolutionXmlFileInterface, so visioFileInterface must be of that type or the CType cast
    ''' throws InvalidCastException.
    ''' </summary>
    Friend Sub New(ByRef xmlnodeProcessHierarcy As Xml.XmlNode, strSourceFile As String, ByRef visioFileInterface As VisioFileInterface)
        MyBase.New(enumXMLSourceType.trVDX, visioFileInterface)
        Dim xmlNamespaceManager As New Xml.XmlNamespaceManager(xmlnodeProcessHierarcy.OwnerDocument.NameTable)
        xmlNamespaceManager.AddNamespace("visio", xmlnodeProcessHierarcy.NamespaceURI)
        Dim xmlnodeVersion As Xml.XmlNode

        FullPathAndFileName = strSourceFile
        FileName = Global.Renvarex.ProcessNavigator.Common.Helper.FileSupport.GetFileName(strSourceFile)
        Path = Global.Renvarex.ProcessNavigator.Common.Helper.FileSupport.GetPath(strSourceFile)
        ' Path keeps a trailing separator, so callers can append a file name to it directly.
        Path = Global.Renvarex.ProcessNavigator.Common.Helper.FileSupport.EnsurePathWithTrailingSlash(Path)

        xmlnodeVersion = xmlnodeProcessHierarcy.SelectSingleNode(mdlMain.UseVisioXMLNamespace(c_strVersionTagName), xmlNamespaceManager)
        If Not xmlnodeVersion Is Nothing Then
            mstrVersion = CType(Me.VisioFileInterface, Global.Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface).XmlDecodeString(xmlnodeVersion.InnerText)
        End If

        ' Only the location and version are known at this point; page properties come later from
        ' LoadPropertiesFromVDX, which sets the status to trFull.
        LoadStatus = enumLoadStatus.trPartial

    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property IsVisioExport As Boolean
        Get
            Return mblnIsVisioExport
        End Get
    End Property

    Public ReadOnly Property ProcessHierarchyPages As ProcessHierarchyPages
        Get
            ProcessHierarchyPages = mobjProcessHierarchyPages
        End Get
    End Property

    ''' <summary>
    ''' Output is the hierarchy element wrapping a pages element, with each page's XML in collection
    ''' order, followed by the version element inside the outer hierarchy element. Reading Version
    ''' here can make a live Visio document load and cache its version.
    ''' </summary>
    Default Public Overrides ReadOnly Property SolutionXML2(intSolutionXMLSaveType As enumSolutionXMLSaveType) As String
        Get
            Dim objProcessHierarchyPage As ProcessHierarchyPage
            Dim strBuffer As New Text.StringBuilder

            strBuffer.Append(GetXMLElementOpen(Renvarex.ProcessNavigator.Common.ProcessObjects.c_strProcessHierarchyTagName))
            strBuffer.Append(GetXMLElementOpen(Renvarex.ProcessNavigator.Common.ProcessObjects.c_strProcessHierarchyPagesTagName))
            For Each objProcessHierarchyPage In Me.ProcessHierarchyPages
                strBuffer.Append(objProcessHierarchyPage.SolutionXML2(intSolutionXMLSaveType))
            Next objProcessHierarchyPage
            strBuffer.Append(GetXMLElementClose(Renvarex.ProcessNavigator.Common.ProcessObjects.c_strProcessHierarchyPagesTagName))
            strBuffer.Append(GetXMLElement(c_strVersionTagName, Me.Version))

            strBuffer.Append(GetXMLElementClose(Renvarex.ProcessNavigator.Common.ProcessObjects.c_strProcessHierarchyTagName))
            Return strBuffer.ToString
        End Get
    End Property

    ''' <summary>
    ''' For a live Visio source the version is read once through a disposable solution-XML reader
    ''' and then cached. For other sources it returns whatever the XML constructor stored, which may
    ''' be Nothing.
    ''' </summary>
    Public ReadOnly Property Version As String
        Get
            If Me.SourceType = enumObjMode.trVisio Then
                If mstrVersion Is Nothing Then
                    Using svf As SolutionXmlFileInterface = New VisioInterface.VisioAPISolutionXmlFileInterface(Me.Document)
                        mstrVersion = svf.Version
                    End Using
                End If
                Return mstrVersion
            Else
                Return mstrVersion
            End If
        End Get
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' A page whose name already matches an existing entry (case-insensitively) is skipped, so
    ''' repeated calls for the same page add nothing.
    ''' </summary>
    Public Sub AddProcessHierarchyPage(pagObj As Microsoft.Office.Interop.Visio.Page, blnEnableUpgrade As Boolean)

        Dim shpObj As Microsoft.Office.Interop.Visio.Shape
        Dim intCounter As Short
        Dim objProcessHierarchyPage As ProcessHierarchyPage

        ' The extra parentheses make VB pass a copy of the name, so the ByRef parameter of
        ' ProcessHierarchyPageExists cannot write back into the page.
        If Not ProcessHierarchyPageExists((pagObj.Name)) Then
            objProcessHierarchyPage = New ProcessHierarchyPage(pagObj, Me)
            ' Reverse the order so we get process hierarchy shapes on page
            For intCounter = pagObj.Shapes.Count To 1 Step -1
                ' Shapes are visited from the highest index down; with three shapes the order is
                ' 3, 2, 1. Only shapes that pass IsPNProcessHierarchyShape are added.
                shpObj = pagObj.Shapes(intCounter)
                If VisioSupport.IsPNProcessHierarchyShape(shpObj) Then
                    objProcessHierarchyPage.Add(shpObj, blnEnableUpgrade)
                End If
            Next intCounter

            ' The entry is keyed by the page's GlobalUniqueID, the key the other methods rebuild
            ' from the path and the page-sheet ID.
            Call ProcessHierarchyPages.Add(objProcessHierarchyPage, objProcessHierarchyPage.GlobalUniqueID)

        End If

    End Sub

    ' Create page
    Public Function CreatePage(ByRef strPageName As String) As ProcessHierarchyPage
        ' For an existing name, the Visio page is fetched by name and its wrapper is fetched by
        ' the GUID-based key. Argument 1 to UniqueID makes Visio create the GUID if the page sheet
        ' has none.
        Dim pgObj As Microsoft.Office.Interop.Visio.Page
        Dim objMapPage As ProcessHierarchyPage

        If (Me.ProcessHierarchyPageExists(strPageName)) Then
            pgObj = Me.Document.Pages(strPageName)
            ' 1 = visGetOrMakeGUID
            objMapPage = Me.ProcessHierarchyPages(FullPathAndFileName & "!" & pgObj.PageSheet.UniqueID(1))
        Else
            ' A new Visio page is added first. The existence check that follows uses the page's
            ' default name, because the requested name is applied only after registration.
            pgObj = Me.Document.Pages.Add
            ' Need to check if page name exists because it doesn't seem to get set until after ProcessPageSheetChanged fires.
            If Not ProcessHierarchyPageExists(pgObj.Name) Then
                ' A wrapper is created only if none is registered under that default name yet.
                ' Either way, the lookup below retrieves the registered entry by key.
                objMapPage = New ProcessHierarchyPage(pgObj, Me)
                Me.ProcessHierarchyPages.Add(objMapPage, objMapPage.GlobalUniqueID)
            End If
            ' 1 = visGetOrMakeGUID
            objMapPage = Me.ProcessHierarchyPages(Me.FullPathAndFileName & "!" & pgObj.PageSheet.UniqueID(1))
            ' Renaming happens after lookup; the key is built from the page-sheet GUID, not the
            ' name, so the rename leaves the collection key unchanged.
            objMapPage.Name = strPageName
        End If

        If Not objMapPage Is Nothing Then
            Return objMapPage
        Else
            Return Nothing
        End If

    End Function

    Public Sub DeleteProcessHierarchyPage(ByRef pagObj As Microsoft.Office.Interop.Visio.Page)
        ' The key uses the current FullPathAndFileName, so it matches only entries registered
        ' under that same path.
        Me.ProcessHierarchyPages.Delete(Me.FullPathAndFileName & "!" & pagObj.PageSheet.UniqueID(1))
    End Sub

    ''' <summary>
    ''' Returns the navigation string of the first non-background page exported. It returns Nothing
    ''' when the multi-map root is empty, when the engine is not Visio, or when every page is a
    ''' background page.
    ''' </summary>
    Public Overrides Function ExportToHTML(strTargetRoot As String, blnAddHeaderAndFooter As Boolean, strHeaderFileName As String, strFooterFileName As String, lngMetaTagOptions As enumHTMLMetaTagOptions, _
                                    blnUseVisio2002MouseOver As Boolean, blnUseDescriptionMouseOver As Boolean, blnConvertHyperlinkCircleLinks As Boolean) As String

        Dim eVisioVersion As VisioSupport.enumVisioVersion
        Dim blnUseSubFolder As Boolean
        Dim blnSavedFlag As Boolean
        Dim blnCancel As Boolean = False
        Dim blnFirstIteration As Boolean

        Dim objPage As ProcessHierarchyPage
        Dim strMultiMapRoot As String

        Dim strFirstPageNavigation As String = Nothing
        Dim strPageNavigation As String
        Dim intCounter As Integer
        Dim regVisio As New Helper.RegistryInterface

        strMultiMapRoot = ProcessNavigatorSupport.MultiMapRoot(True)
        If strMultiMapRoot = "" Then Exit Function

        If Me.EngineName = ENGINENAME_VISIO Then
            ' The engine's major version number is converted to the Visio version enum, which
            ' selects whether HTML output uses a subfolder.
            eVisioVersion = CInt([Enum].Parse(GetType(VisioSupport.enumVisioVersion), Me.EngineVersion.Major))
            blnUseSubFolder = VisioSupport.GetHTMLUseSubFolder(eVisioVersion)
            ' The document's Saved flag is captured here and restored after the loop, so the
            ' export leaves the document's saved state as it was.
            blnSavedFlag = Document.Saved

            FireExportToHTMLProgress(ProcessHierarchyPages.Count, 0, blnCancel)

            intCounter = 1
            ' The loop ends once the counter passes the page count or blnCancel becomes True. Or
            ' evaluates both operands, which is harmless here.
            Do Until intCounter > ProcessHierarchyPages.Count Or blnCancel
                Call ProcessNavigatorSupport.DoEvents()
                objPage = CType(ProcessHierarchyPages.Item(intCounter), ProcessHierarchyPage)
                If Not objPage.IsBackground Then
                    strPageNavigation = objPage.ExportToHTML(strMultiMapRoot, strTargetRoot, eVisioVersion, blnUseSubFolder, blnAddHeaderAndFooter, strHeaderFileName, strFooterFileName, lngMetaTagOptions, _
                                                             blnUseVisio2002MouseOver, blnUseDescriptionMouseOver, blnConvertHyperlinkCircleLinks)
                    gProcessModel.EventProgress.RaiseProgressIncrement("Completed " & Document.Name, MessageStatus.trMedium, Nothing)
                    ' blnFirstIteration is False until the first non-background page has been
                    ' exported. For example, if page 1 is a background page and pages 2 and 3 are
                    ' not, page 2's navigation is returned.
                    If Not blnFirstIteration Then strFirstPageNavigation = strPageNavigation
                    blnFirstIteration = True
                End If
                intCounter += 1
            Loop

            Document.Saved = blnSavedFlag
        End If
        Return strFirstPageNavigation
    End Function

    Public Overrides Sub ExportToMultipleExcel()

    End Sub

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Actions run in a fixed order: VSDM hyperlink updates, then hyperlink replacements, then the
    ''' Visio-export flag, then a solution-XML refresh. Each VSDM update has its own handler, so one
    ''' failure is reported and the rest still run. A failing replacement skips all later steps and
    ''' goes to the outer handler. Errors reading the export flag are ignored.
    ''' </summary>
    Protected Overrides Sub ProcessActions(loadTimeProcessingInterface As Global.Renvarex.DataAccess.VisioFileInterface.LoadTimeProcessingInterface)
        Dim replaceHyperlinkAction As DataAccess.VisioFileInterface.ReplaceHyperlinkLTPItem()
        Dim setIsVisioExportAction As DataAccess.VisioFileInterface.IsVisioExportLTPItem
        Dim updateToVSDMHyperlinkAction As DataAccess.VisioFileInterface.UpdateToVSDMHyperlinkLTPItem()
        Try
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Starting load-time actions", MessageStatus.trMedium)
            ' When the load-time interface reports no items, everything is skipped except the
            ' start and finish progress messages.
            If loadTimeProcessingInterface.HasItems Then

                updateToVSDMHyperlinkAction = loadTimeProcessingInterface.ReadUpdateToVSDMHyperlinks()
                For Each action As DataAccess.VisioFileInterface.UpdateToVSDMHyperlinkLTPItem In updateToVSDMHyperlinkAction
                    Try
                        ProcessUpdateToVSDMHyperlinkLoadTimeAction(action)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Update To VSDM Hyperlinks load time action.", ex)
                    End Try
                Next

                replaceHyperlinkAction = loadTimeProcessingInterface.ReadReplaceHyperlinks()
                For Each action As DataAccess.VisioFileInterface.ReplaceHyperlinkLTPItem In replaceHyperlinkAction
                    ProcessReplaceHyperlinkLoadTimeAction(action)
                Next action

                Try
                    setIsVisioExportAction = loadTimeProcessingInterface.ReadIsVisioExport()
                    ProcessSetVisioExportLoadTimeAction(setIsVisioExportAction)
                Catch ex As Exception
                End Try

                'Update the NodeXML to account for anything like a new title
                If genumCallingApplication = enumCallingApplication.trMappingEdition Then
                    ' Only the mapping edition rewrites the document's solution XML, so that
                    ' changes such as a new title are reflected in the stored NodeXML.
                    Using svf As VisioInterface.VisioAPISolutionXmlFileInterface = New VisioInterface.VisioAPISolutionXmlFileInterface(Me.Document)
                        svf.UpdateSolutionXML(Me)
                    End Using
                End If

            End If

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Finished load-time actions", MessageStatus.trMedium)
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("An error has occurred processing actions in the Map " & FullPathAndFileName, ex)
        End Try
    End Sub

    Private Sub ProcessSetVisioExportLoadTimeAction(isVisioExport As DataAccess.VisioFileInterface.IsVisioExportLTPItem)
        ' IsVisioExport reports this flag. It stays False when reading the export item throws.
        mblnIsVisioExport = True
    End Sub

    ''' <summary>
    ''' Linear, 1-based scan that stops at the first match and compares with UCase, so "Overview"
    ''' matches "OVERVIEW". An empty collection gives False.
    ''' </summary>
    Public Function ProcessHierarchyPageExists(ByRef strMapPageName As String) As Boolean
        Dim pclProcessHierarchyPage As ProcessHierarchyPage
        Dim blnPageFound As Boolean = False
        Dim intCounter As Integer = 1

        Do Until intCounter > ProcessHierarchyPages.Count Or blnPageFound
            pclProcessHierarchyPage = ProcessHierarchyPages(intCounter)
            If UCase(pclProcessHierarchyPage.Name) = UCase(strMapPageName) Then blnPageFound = True
            intCounter += 1
        Loop

        ProcessHierarchyPageExists = blnPageFound
    End Function

    ''' <summary>
    ''' Works only on a live Visio source and covers every top-level shape on every document page,
    ''' whether or not the page or shape is registered in this hierarchy.
    ''' </summary>
    Protected Overrides Sub ReplaceHyperlink(strFind As String, strReplace As String, blnCaseSensitive As Boolean)
        Dim pagObj As Microsoft.Office.Interop.Visio.Page
        Dim shpObj As Microsoft.Office.Interop.Visio.Shape
        Dim rowCounter As Integer, shapeCounter As Integer

        If Me.SourceType = enumObjMode.trVisio Then
            rowCounter = 1
            Do Until rowCounter > Document.Pages.Count
                pagObj = Document.Pages(rowCounter)
                shapeCounter = 1
                Do Until shapeCounter > pagObj.Shapes.Count
                    shpObj = pagObj.Shapes(shapeCounter)
                    VisioSupport.UpdateShapeHyperlinks(shpObj, strFind, strReplace, blnCaseSensitive)
                    shapeCounter += 1
                Loop
                pagObj = Nothing
                rowCounter += 1
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Re-keys every entry with its page's current GlobalUniqueID, from the last entry to the
    ''' first, so that later key lookups match again.
    ''' </summary>
    Public Sub SavedAs()
        Dim intCounter As Short

        For intCounter = ProcessHierarchyPages.Count To 1 Step -1
            ProcessHierarchyPages.RenameKey(intCounter, ProcessHierarchyPages.Item(intCounter).GlobalUniqueID)
        Next intCounter
    End Sub

    ''' <summary>
    ''' Runs once, guarded by PropertiesInitialised. It opens the source file read-only, loads each
    ''' page's properties, marks the load full and then notifies listeners with the file path.
    ''' </summary>
    Friend Overrides Sub LoadPropertiesFromVDX()
        Dim pclProcessHierarchyPage As ProcessHierarchyPage
        Dim pclVisioFileInterface As VisioFileInterface

        If Not PropertiesInitialised Then
            pclVisioFileInterface = VisioFileInterface.GetVisioFileInterface(FullPathAndFileName, IO.FileAccess.Read, False)
            For Each pclProcessHierarchyPage In ProcessHierarchyPages
                gProcessModel.EventProgress.RaiseDisplayProgressMessage(pclProcessHierarchyPage.Name, MessageStatus.trMedium)
                pclProcessHierarchyPage.LoadPropertiesFromVDX(pclVisioFileInterface)
            Next pclProcessHierarchyPage
            PropertiesInitialised = True
            LoadStatus = enumLoadStatus.trFull
            gProcessModel.ProcessHierarchies.FirePropertiesLoaded(FullPathAndFileName)
        End If
    End Sub
#End Region

#Region "Variables"
    ''' <summary>
    ''' Set to True only when the IsVisioExport load-time action is read without error.
    ''' </summary>
    Private mblnIsVisioExport As Boolean = False
    ''' <summary>
    ''' Created by the live-document constructor and keyed by each page's GlobalUniqueID.
    ''' </summary>
    Private mobjProcessHierarchyPages As ProcessHierarchyPages
#End Region

End Class
