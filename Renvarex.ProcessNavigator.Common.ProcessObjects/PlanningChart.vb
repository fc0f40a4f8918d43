' Wraps a Visio planning chart as a collection of PlanningChartPage objects and writes it back out
' as solution XML. Built from a live Visio document, it loads every page and its planning-chart
' shapes, then runs load-time actions. Built from a VDX XML node, it reads only the file location
' and version and leaves page properties for LoadPropertiesFromVDX. Pages are found by
' case-insensitive name, but the collection is keyed by each page's GlobalUniqueID.
#Region " Imports "

Imports System.Xml
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.DataAccess.VisioFileInterface
Imports System.IO
Imports Renvarex.ProcessNavigator.Common.ProcessObjects.VisioInterface
Imports Microsoft.Office.Interop.Visio

#End Region

Public Class PlanningChart
    Inherits DocumentBase
    ''' <summary>
    ''' Element names for the outer chart element and for the wrapper around the page list in
    ''' SolutionXML2.
    ''' </summary>
    Private Const c_strPlanningChartTagName As String = SolutionXmlFileInterface.PN_DOCUMENT_TYPE_PLANNINGCHART
    Private Const c_strPlanningChartPagesTagName As String = "PlanningChartPages"

#Region " New "

    Friend Sub New(ByRef docObj As Document, ByVal blnEnableUpgrade As Boolean)

        MyBase.New(docObj)

        ' Setting this before loading means the Version getter never has to read the version from
        ' the document's solution XML, because it only does that while mstrVersion is Nothing.
        mstrVersion = "1"
        ' Created before the loop because AddPlanningChartPage adds each page to
        ' PlanningChartPages.
        Pages = New PlanningChartPages
        Dim i As Short
        For i = 1 To Document.Pages.Count
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading page " & Document.Pages.Item(i).Name, ProcessNavigatorConstants.MessageStatus.trLow)
            ' A page whose name matches an already loaded page, ignoring case, is skipped.
            AddPlanningChartPage(Document.Pages.Item(i), blnEnableUpgrade)
        Next i

        ' Runs only after every page has been added, so load-time actions see the full page set.
        ProcessActions()

    End Sub

    ''' <summary>
    ''' No pages are built here, and LoadPropertiesFromVDX fills in their properties later.
    ''' </summary>
    Friend Sub New(ByRef xmlnodePlanningChart As XmlNode, _
                   ByVal strSourceFile As String, _
                   ByRef visioFileInterface As VisioFileInterface)

        MyBase.New(ProcessNavigatorConstants.enumXMLSourceType.trVDX, visioFileInterface)

        Dim xmlnamespacemgr As XmlNamespaceManager
        xmlnamespacemgr = New XmlNamespaceManager(xmlnodePlanningChart.OwnerDocument.NameTable)
        ' Binds the "visio" prefix to the node's own namespace so that the prefixed query built by
        ' UseVisioXMLNamespace matches elements in the file.
        xmlnamespacemgr.AddNamespace("visio", xmlnodePlanningChart.NamespaceURI)

        MyBase.FullPathAndFileName = strSourceFile
        MyBase.FileName = FileSupport.GetFileName(strSourceFile)
        MyBase.Path = FileSupport.GetPath(strSourceFile)
        ' Path always ends with a separator, so file names can be appended to it directly.
        MyBase.Path = FileSupport.EnsurePathWithTrailingSlash(MyBase.Path)

        'version
        Dim xmlnodeversion As XmlNode
        xmlnodeversion = xmlnodePlanningChart.SelectSingleNode(UseVisioXMLNamespace(c_strVersionTagName), xmlnamespacemgr)
        ' If the version element is missing, mstrVersion stays Nothing.
        If xmlnodeversion IsNot Nothing Then
            mstrVersion = Me.VisioFileInterface.XmlDecodeString(xmlnodeversion.InnerText)
        End If

        'LoadStatus is initially 8
        'it shows 8 (not loaded) because the NodeSet class needs to know load state 
        'when asked to initialise
        LoadStatus = enumLoadStatus.trUnknown

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Only ProcessSetVisioExportLoadTimeAction sets this.
    ''' </summary>
    Private mblnIsVisioExport As Boolean = False

    Public ReadOnly Property IsVisioExport As Boolean
        Get
            Return mblnIsVisioExport
        End Get
    End Property

    Public ReadOnly Property PlanningChartPages() As PlanningChartPages
        Get
            Return CType(mobjPages, PlanningChartPages)
        End Get
    End Property

    ''' <summary>
    ''' Output nests every page's XML inside the pages element, then the version element, all within
    ''' the chart element. The save type is passed unchanged to each page.
    ''' </summary>
    Default Public Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get

            Dim objMapPage As PlanningChartPage
            Dim strbuilder As New System.Text.StringBuilder

            strbuilder.Append(GetXMLElementOpen(c_strPlanningChartTagName))
            strbuilder.Append(GetXMLElementOpen(c_strPlanningChartPagesTagName))
            For Each objMapPage In Me.PlanningChartPages
                strbuilder.Append(objMapPage.SolutionXML2(intSolutionXMLSaveType))
            Next
            strbuilder.Append(GetXMLElementClose(c_strPlanningChartPagesTagName))

            'version
            strbuilder.Append(GetXMLElement(c_strVersionTagName, Version))

            strbuilder.Append(GetXMLElementClose(c_strPlanningChartTagName))

            Return strbuilder.ToString()

        End Get
    End Property

    Private mstrVersion As String
    Public ReadOnly Property Version() As String
        Get
            If MyBase.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                ' Read at most once from a Visio source, then cached. The Using block disposes the
                ' file interface as soon as the value has been read.
                If mstrVersion Is Nothing Then
                    Using objSolutionXMLFileInterface As SolutionXmlFileInterface = New VisioAPISolutionXmlFileInterface(Me.Document)
                        mstrVersion = objSolutionXMLFileInterface.Version
                    End Using
                End If
            End If
            Return mstrVersion
        End Get
    End Property

#End Region

#Region " Methods "

    Public Function GetTemplateTargetPage() As PlanningChartPage
        ' Default target page name when the caller gives none.
        Return GetTemplateTargetPage("Map Page-1")
    End Function

    ''' <summary>
    ''' Returns the page with this name if one exists. Otherwise page 1 is renamed and reused only
    ''' when it is the only page, or is followed by a background page at index 2, and it has no
    ''' shapes. Otherwise a new page is created. Example: two pages, page 2 a background and page 1
    ''' empty, so page 1 is renamed to the target. Example: one page with 3 shapes, so a new page is
    ''' created. With zero pages a new page is always created.
    ''' </summary>
    Public Function GetTemplateTargetPage(ByVal strTargetPageName As String) As PlanningChartPage

        Dim objMapPage As PlanningChartPage
        Dim blnUseNewMapPageName As Boolean

        With Me
            If .PlanningChartPageExists(strTargetPageName) Then
                objMapPage = .GetPlanningChartPageByName(strTargetPageName)
            Else

                If .PlanningChartPages.Count = 0 Then
                    blnUseNewMapPageName = True
                Else
                    If .PlanningChartPages.Count > 2 Then
                        blnUseNewMapPageName = True
                    End If

                    ' Only the pair of one foreground page plus one background page can still
                    ' qualify for reuse.
                    If .PlanningChartPages.Count = 2 Then
                        'make sure that the second page is the background page
                        If Not .PlanningChartPages.Item(2).IsBackground Then
                            blnUseNewMapPageName = True
                        End If
                    End If

                    If Not blnUseNewMapPageName Then
                        'now we know that we are dealing with 1 foreground and 1 background page
                        'So make sure that the foreground page is blank
                        Dim objMapPageToCheck As PlanningChartPage = .PlanningChartPages.Item(1)
                        ' A page that already has shapes is never reused, so existing content is
                        ' not overwritten.
                        If objMapPageToCheck.Source.Shapes.Count > 0 Then
                            blnUseNewMapPageName = True
                        End If
                    End If

                    If Not blnUseNewMapPageName Then
                        'object is good
                        Dim objCheck As PlanningChartPage = .PlanningChartPages.Item(1)
                    End If


                End If

                If blnUseNewMapPageName Then
                    objMapPage = .CreatePage(strTargetPageName)
                Else
                    objMapPage = .PlanningChartPages.Item(1)
                    objMapPage.Name = strTargetPageName
                End If

            End If
        End With

        Return objMapPage

    End Function

    ''' <summary>
    ''' Linear scan comparing upper-cased names; stops at the first match and returns Nothing when
    ''' no name matches.
    ''' </summary>
    Public Function GetPlanningChartPageByName(ByVal strPlanningChartPageName As String) As PlanningChartPage

        Dim blnFound As Boolean = False
        Dim i As Integer = 1
        Dim objPlanningChartPage As PlanningChartPage = Nothing

        Do While (i <= PlanningChartPages.Count) And (Not blnFound)
            objPlanningChartPage = PlanningChartPages.Item(i)
            If objPlanningChartPage.Name.ToUpper = strPlanningChartPageName.ToUpper Then
                blnFound = True
            End If
            i = i + 1
        Loop

        If blnFound Then
            Return objPlanningChartPage
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Shapes are walked from last to first, and only those that VisioSupport accepts as
    ''' planning-chart shapes are added to the page wrapper.
    ''' </summary>
    Public Sub AddPlanningChartPage(ByVal pagObj As Page, ByVal blnEnableUpgrade As Boolean)

        If PlanningChartPageExists((pagObj.Name)) = False Then
            Dim objPlanningChartPage As New PlanningChartPage(pagObj, Me)

            Dim shpObj As Shape
            Dim i As Short
            For i = pagObj.Shapes.Count To 1 Step -1
                shpObj = pagObj.Shapes.Item(i)
                If VisioSupport.IsPNPlanningChartShape(shpObj) Then
                    objPlanningChartPage.Add(shpObj, blnEnableUpgrade)
                End If
            Next
            ' The page is stored under its GlobalUniqueID, not its name, so name lookups must scan
            ' the collection.
            PlanningChartPages.Add(objPlanningChartPage, objPlanningChartPage.GlobalUniqueID)
        End If

    End Sub

    ''' <summary>
    ''' Both branches fetch the wrapper by the file path plus "!" plus the page sheet's unique ID,
    ''' which relies on that string matching the GlobalUniqueID the page was added under.
    ''' </summary>
    Public Function CreatePage(ByRef strPageName As String) As PlanningChartPage

        Dim pagObj As Page
        Dim objMapPage As PlanningChartPage

        'check to see if page exists
        If PlanningChartPageExists(strPageName) Then
            pagObj = Document.Pages.Item(strPageName)
            objMapPage = Me.PlanningChartPages.Item(Me.FullPathAndFileName & "!" & pagObj.PageSheet.UniqueID(1))
        Else
            ' Visio gives the new page a default name. It is wrapped and added only if no existing
            ' page has that name, then renamed to the requested name.
            pagObj = Document.Pages.Add()
            If PlanningChartPageExists(pagObj.Name) = False Then
                objMapPage = New PlanningChartPage(pagObj, Me)
                PlanningChartPages.Add(objMapPage, objMapPage.GlobalUniqueID)
            End If

            objMapPage = Me.PlanningChartPages.Item(Me.FullPathAndFileName & "!" & pagObj.PageSheet.UniqueID(1))
            objMapPage.Name = strPageName
        End If

        If objMapPage Is Nothing Then
            Return Nothing
        Else
            Return objMapPage
        End If

    End Function

    Public Sub DeletePlanningChartPage(ByRef pagObj As Page)

        ' Uses the same key format as CreatePage.
        Me.PlanningChartPages.Delete(Me.FullPathAndFileName & "!" & pagObj.PageSheet.UniqueID(1))

    End Sub

    Public Overrides Sub ExportToMultipleExcel()

    End Sub

    Protected Overrides Sub ProcessActions(ByVal loadTimeProcessingInterface As LoadTimeProcessingInterface)
        ' Each hyperlink update runs in its own Try, so one failure is reported and the rest still
        ' run. A failure in a replace-hyperlink action jumps to the outer handler and skips the
        ' remaining steps, including persisting.
        Try

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Starting load-time actions", ProcessNavigatorConstants.MessageStatus.trLow)

            If loadTimeProcessingInterface.HasItems Then

                For Each itmt As UpdateToVSDMHyperlinkLTPItem In loadTimeProcessingInterface.ReadUpdateToVSDMHyperlinks
                    Try
                        ProcessUpdateToVSDMHyperlinkLoadTimeAction(itmt)
                    Catch ex As Exception
                        gProcessModel.EventProgress.RaiseUnanticipatedException("An error occurred processing the Update To VSDM Hyperlinks load time action.", ex)
                    End Try
                Next

                For Each objReplaceHyperlink As ReplaceHyperlinkLTPItem In loadTimeProcessingInterface.ReadReplaceHyperlinks
                    ProcessReplaceHyperlinkLoadTimeAction(objReplaceHyperlink)
                Next

                'get IsVisioExport if pre-written back
                Try
                    ' Any exception while reading or applying the export marker is swallowed, and
                    ' IsVisioExport keeps its current value.
                    Dim itmExport As IsVisioExportLTPItem = loadTimeProcessingInterface.ReadIsVisioExport
                    ProcessSetVisioExportLoadTimeAction(itmExport)
                Catch ex As Exception

                End Try

                ' Only the Mapping Edition writes the updated solution XML back into the Visio
                ' document.
                If genumCallingApplication = ProcessNavigatorConstants.enumCallingApplication.trMappingEdition Then
                    'persist any changes
                    Using objVisioXmlFileInterface As New VisioAPISolutionXmlFileInterface(Me.Document)
                        objVisioXmlFileInterface.UpdateSolutionXML(Me)
                    End Using
                End If

            End If

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Finished load-time actions", ProcessNavigatorConstants.MessageStatus.trLow)

        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("An error has occurred processing actions in the Map " & Me.FullPathAndFileName, ex)
        End Try

    End Sub

    Private Sub ProcessSetVisioExportLoadTimeAction(isVisioExport As IsVisioExportLTPItem)
        ' Reaching this sets the flag; the item's contents are not inspected.
        mblnIsVisioExport = True
    End Sub

    ''' <summary>
    ''' Same case-insensitive name scan as GetPlanningChartPageByName, but it returns only whether a
    ''' match exists.
    ''' </summary>
    Public Function PlanningChartPageExists(ByRef strMapPageName As String) As Boolean

        Dim objMapPage As PlanningChartPage
        Dim blnFound As Boolean = False
        Dim i As Integer = 1

        Do While (i <= Me.PlanningChartPages.Count) And (Not blnFound)
            objMapPage = Me.PlanningChartPages.Item(i)
            If UCase(objMapPage.Name) = UCase(strMapPageName) Then
                blnFound = True
            End If
            i = i + 1
        Loop

        Return blnFound

    End Function

    Protected Overrides Sub ReplaceHyperlink(ByVal strFind As String, ByVal strReplace As String, ByVal blnCaseSensitive As Boolean)

        ' Applies only to a live Visio source. It visits every shape in each page's top-level
        ' Shapes collection, not just planning-chart shapes.
        If MyBase.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then

            Dim vsoPage As Page
            Dim vsoShape As Shape
            Dim i As Integer = 1

            ' Counts are re-read on every pass, so they reflect the live Visio collections.
            Do While i <= Document.Pages.Count
                vsoPage = Document.Pages.Item(i)
                Dim j As Integer = 1
                Do While j <= vsoPage.Shapes.Count
                    vsoShape = vsoPage.Shapes.Item(j)
                    Call VisioSupport.UpdateShapeHyperlinks(vsoShape, strFind, strReplace, blnCaseSensitive)
                    j = j + 1
                Loop
                vsoPage = Nothing
                i = i + 1
            Loop

        End If

    End Sub

    ''' <summary>
    ''' Re-keys every page with its current GlobalUniqueID. Keys built as in CreatePage include
    ''' FullPathAndFileName, so they must be refreshed after the file is saved under a new name.
    ''' </summary>
    Public Sub SavedAs()
        Dim i As Short
        For i = PlanningChartPages.Count To 1 Step -1
            PlanningChartPages.RenameKey(i, PlanningChartPages.Item(i).GlobalUniqueID)
        Next
    End Sub

    Friend Overrides Sub LoadPropertiesFromVDX()

        Dim pnvReadVdx As VisioFileInterface

        ' Runs at most once. If reading throws, PropertiesInitialised stays False and a later call
        ' tries again.
        If MyBase.PropertiesInitialised = False Then
            ' One read-only file interface is opened and shared by all pages, and the Finally
            ' block disposes it even when a page fails.
            pnvReadVdx = Global.Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.GetVisioFileInterface(MyBase.FullPathAndFileName, IO.FileAccess.Read, False)
            Try
                For Each objPlanningChartPage As PlanningChartPage In Me.PlanningChartPages
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage(objPlanningChartPage.Name, ProcessNavigatorConstants.MessageStatus.trLow)
                    objPlanningChartPage.LoadPropertiesFromVDX(pnvReadVdx)
                Next
            Finally
                If pnvReadVdx IsNot Nothing Then
                    pnvReadVdx.Dispose()
                End If
            End Try
            MyBase.PropertiesInitialised = True
            ' The load status becomes full and listeners are notified only after every page has
            ' loaded its properties.
            LoadStatus = ProcessNavigatorConstants.enumLoadStatus.trFull
            gProcessModel.PlanningCharts.FirePropertiesLoaded(FullPathAndFileName)
        End If

    End Sub

#End Region

End Class
