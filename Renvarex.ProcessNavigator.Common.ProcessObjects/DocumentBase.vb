' Wraps one process map document, opened either live in Visio or read from its SolutionXML, and
' gives derived classes shared path handling, engine detection, saving, export and load-time
' hyperlink processing. Which constructor runs decides the source mode: the Visio constructor
' switches the mode to trVisio and binds the live document, while the others keep trSolutionXML
' and work through a file interface. Path properties fall back from a stored value to the live or
' data-access document, and several other members read them. Load-time actions are gathered in a
' shared LoadTimeProcessingInterface, applied through ProcessActions and written back to the file
' by SaveLoadTimeActions.
Imports System.IO

Imports Renvarex.Infrastructure

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.DataAccess.VisioFileInterface
Imports Visio = Microsoft.Office.Interop.Visio


Public MustInherit Class DocumentBase

    ''' <summary>
    ''' Declared for HTML export progress, and blnCancel is ByRef so a handler could stop the page
    ''' loop in ExportToHTML.
    ''' </summary>
    Public Event ExportToHTMLProgress(ByVal lngTotal As Integer, ByVal lngIntermediate As Integer, ByRef blnCancel As Boolean)
    Private mintXMLSourceType As ProcessNavigatorConstants.enumXMLSourceType
    ''' <summary>
    ''' The live Visio document; it is set only by the Visio constructor, and members such as
    ''' FileName, Path and DataAccessDocument branch on whether it is Nothing.
    ''' </summary>
    Private mdocSource As Visio.Document
    Private mlngCloseSaveResponse As ProcessNavigatorConstants.enumCloseSaveResponse
    ''' <summary>
    ''' Captured by SaveSelection and replayed by RestoreSelection, so SaveSelection has to run
    ''' first for a restore to have any effect.
    ''' </summary>
    Private mselSavedSelection As Visio.Selection
    Private mintLoadStatus As ProcessNavigatorConstants.enumLoadStatus
    Private mblnPropertiesLoaded As Boolean = False
    Protected mVisioFileInterface As VisioFileInterface
    Protected mLoadTimeProcessingInterface As LoadTimeProcessingInterface

    Private mstrMatchingReference As String
    Protected mobjPages As PagesBase
    ''' <summary>
    ''' Created lazily by DataAccessDocument and released by CloseAspose, after which the next read
    ''' creates it again.
    ''' </summary>
    Private _dataAccessDocument As DataAccess.Entities.Diagram.Document = Nothing

    Private mstrFileName As String
    ''' <summary>
    ''' Explicitly assigned path; when set to a non-empty value it overrides every lookup in
    ''' FullPathAndFileName.
    ''' </summary>
    Private mstrFullPathAndFileName As String '** Not always representative for Excel
    Private mstrPath As String

    ''' <summary>
    ''' Stays trSolutionXML unless the Visio constructor switches it to trVisio; EngineName and the
    ''' hyperlink processing branch on it.
    ''' </summary>
    Private mintObjMode As ProcessNavigatorConstants.enumObjMode = ProcessNavigatorConstants.enumObjMode.trSolutionXML
    ''' <summary>
    ''' The base answer is True for any substring, so callers treat every document as a match unless
    ''' a subclass overrides it.
    ''' </summary>
    Public Overridable Function ContainsHyperlinkSubstring(ByVal strHyperlinkSubstring As String) As Boolean

        '** This is implemented in Map/Mapentry
        Return True

    End Function


    Public Property Dirty As Boolean = False
    Public ReadOnly Property Document() As Visio.Document
        Get
            Return mdocSource
        End Get
    End Property
    Public Const ENGINENAME_VISIO As String = "Visio"
    Public Const ENGINENAME_ASPOSE As String = "Aspose"
    ''' <summary>
    ''' Aspose is chosen only when the document did not come from live Visio and Aspose drawing is
    ''' enabled; in every other case the Visio engine is reported.
    ''' </summary>
    Public ReadOnly Property EngineName() As String
        Get
            '** Note: This will change with future versions
            If SourceType <> ProcessNavigatorConstants.enumObjMode.trVisio AndAlso ProcessNavigatorSupport.IsAsposeDrawingEnabled Then
                Return ENGINENAME_ASPOSE
            Else
                '** In all other cases, we'll use the Visio engine
                Return ENGINENAME_VISIO
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing if neither engine branch produces a version, for example when Aspose.Diagram
    ''' is not among the referenced assemblies.
    ''' </summary>
    Public ReadOnly Property EngineVersion() As Version
        Get

            Dim versionToReturn As Version = Nothing
            Select Case EngineName
                Case ENGINENAME_VISIO
                    Dim versionNumber As String = Document.Application.Version
                    ' Visio may report the version as "15,0", which becomes "15.0" here; a plain
                    ' "14" gets ".0" appended below so that Version can parse it.
                    versionNumber = versionNumber.Replace(",", ".") ' fix for machines using a comma decimal separator
                    If versionNumber.IndexOf(".") = -1 Then
                        versionNumber &= ".0" '' to stop errors with no minor version (e.g. "14")
                    End If
                    versionToReturn = New Version(versionNumber)
                Case ENGINENAME_ASPOSE
                    '** Get the Aspose version.
                    '** Adaped from http://stackoverflow.com/questions/479168/how-to-programmatically-read-the-version-of-referenced-assemblies
                    Dim assembliesReferencedFromMap = (GetType(DocumentsBase).Assembly).GetReferencedAssemblies()
                    ' Looks for Aspose.Diagram among the assemblies this library references,
                    ' ignoring case, and takes its compile-time reference version; FirstOrDefault
                    ' yields Nothing when there is none.
                    versionToReturn = assembliesReferencedFromMap _
                                      .Where(Function(a) String.Compare(a.Name, "Aspose.Diagram", True) = 0) _
                                      .Select(Function(a) a.Version) _
                                      .FirstOrDefault()
            End Select
            Return versionToReturn
        End Get
    End Property

    ''' <summary>
    ''' Two documents are equal when their FullPathAndFileName values match ignoring case, so the
    ''' same file reached through differently cased paths counts as one document.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        Dim objOther As DocumentBase = TryCast(obj, DocumentBase)

        ' If parameter is null return false.
        If (objOther Is Nothing) Then
            Return False
        End If

        '** Otherwise, compare the full path and file name.
        Return (Me.FullPathAndFileName.ToLower.Equals(objOther.FullPathAndFileName.ToLower))

    End Function


    Friend MustOverride Sub LoadPropertiesFromVDX()
    ''' <summary>
    ''' Needs Document to be set, and is False for a Visio document that reports an empty Path.
    ''' </summary>
    Public ReadOnly Property ExistsOnDisk As Boolean
        Get
            Return (Document.Path <> vbNullString)
        End Get
    End Property
    ''' <summary>
    ''' With a live document the name is always derived from FullPathAndFileName, and a value
    ''' assigned through the setter is used only while Document is Nothing.
    ''' </summary>
    Public Property FileName() As String
        Get
            If Document Is Nothing Then
                Return mstrFileName
            Else
                Return FileSupport.GetFileName(Me.FullPathAndFileName)
            End If
        End Get
        Set(ByVal Value As String)
            mstrFileName = Value
        End Set
    End Property


    ''' <summary>
    ''' Gives the file name of the pending save-as target, which equals FileName until
    ''' SavingAsFullPathAndFileName is assigned.
    ''' </summary>
    Public ReadOnly Property SaveAsFileName() As String
        Get
            If Document Is Nothing Then
                Return Me.FileName
            Else
                Return FileSupport.GetFileName(Me.SavingAsFullPathAndFileName)
            End If
        End Get
    End Property

    Private mstrSavingAsFullPathAndFileName As String
    ''' <summary>
    ''' Reads as FullPathAndFileName until a value is assigned; assigning Nothing restores that
    ''' fallback.
    ''' </summary>
    Public Property SavingAsFullPathAndFileName() As String
        Get
            If mstrSavingAsFullPathAndFileName Is Nothing Then
                Return Me.FullPathAndFileName
            Else
                Return mstrSavingAsFullPathAndFileName
            End If
        End Get
        Set(value As String)
            mstrSavingAsFullPathAndFileName = value
        End Set
    End Property


    ''' <summary>
    ''' Cached on first read as the lower-cased, trimmed save-as path, so a later change to
    ''' SavingAsFullPathAndFileName does not alter it; if computing it throws, the cached value
    ''' becomes "BadReference" for good.
    ''' </summary>
    Public ReadOnly Property MatchingReference() As String
        Get
            Try
                If mstrMatchingReference Is Nothing Then
                    mstrMatchingReference = SavingAsFullPathAndFileName.ToLower.Trim
                End If
            Catch
                mstrMatchingReference = "BadReference"
            End Try
            Return mstrMatchingReference
        End Get
    End Property


    ''' <summary>
    ''' The parameterless form returns the stored or derived path with HTTP paths already mapped to
    ''' UNC.
    ''' </summary>
    Public Property FullPathAndFileName() As String
        Get
            Return FullPathAndFileName(blnVisioFullName:=False)
        End Get
        Set(ByVal Value As String)
            mstrFullPathAndFileName = Value
        End Set
    End Property
    ''' <summary>
    ''' With blnVisioFullName True it returns the data-access document's FullName unchanged and
    ''' throws when there is none; with False it tries the stored path, then an empty string when
    ''' there is no source at all, then the data-access document.
    ''' </summary>
    Public ReadOnly Property FullPathAndFileName(blnVisioFullName As Boolean) As String
        Get
            Dim toReturn As String
            If blnVisioFullName Then
                If DataAccessDocument IsNot Nothing Then
                    toReturn = DataAccessDocument.FullName
                Else
                    Throw New InvalidOperationException("DocumentBase.FullPathAndFileName(True) cannot be used when the document isn't open in Visio.")
                End If
            Else
                '** Note: c.f. the FullName of the Visio.Document when this may be a HTTP path.

                If mstrFullPathAndFileName <> String.Empty Then
                    toReturn = mstrFullPathAndFileName
                ElseIf Document Is Nothing AndAlso _dataAccessDocument Is Nothing Then
                    '*** No Visio document and no stored path, so there is nothing to read
                    toReturn = String.Empty
                Else
                    '*** We haven't retrieved the FullPathAndFileName yet, so
                    '*** Get the full path name from the Visio document
                    toReturn = DataAccessDocument.FullName
                End If

                ' An HTTP address such as a web-hosted library path is turned into its UNC
                ' equivalent, so callers always get a file-system style path from the False form.
                If FileSupport.IsHTTPPath(toReturn) Then
                    toReturn = FileSupport.GetEquivalentUNCPath(toReturn)
                End If
            End If
            Return toReturn
        End Get
    End Property
    Public ReadOnly Property HTMLFileName(ByVal strTargetRoot As String) As String
        Get
            ' The HTML name depends on the global multi-map root, the target root and this
            ' document's full path; the last argument is passed as an empty string.
            Return GetHTMLFileNameFromVSD(ProcessNavigatorSupport.MultiMapRoot(True), strTargetRoot, Me.FullPathAndFileName, "")
        End Get
    End Property

    Public Property LoadStatus() As ProcessNavigatorConstants.enumLoadStatus
        Get
            Return mintLoadStatus
        End Get
        Set(ByVal value As ProcessNavigatorConstants.enumLoadStatus)

            ' A Map under approval never becomes trFull; a request for trFull is stored as
            ' trLockedForApproval, and the event below reports the stored value.
            If value = ProcessNavigatorConstants.enumLoadStatus.trFull AndAlso TypeOf Me Is Map AndAlso CType(Me, Map).UndergoingApproval Then
                value = ProcessNavigatorConstants.enumLoadStatus.trLockedForApproval
            End If
            mintLoadStatus = value

            gProcessModel.FireVDXLoadStatusChanged(Me.FullPathAndFileName, Me.LoadStatus)

        End Set
    End Property

    ''' <summary>
    ''' Like FileName, the setter value is used only while there is no live Visio document.
    ''' </summary>
    Public Property Path() As String
        Get
            If Document Is Nothing Then
                Return mstrPath
            Else
                Return FileSupport.GetPath(Me.FullPathAndFileName)
            End If
        End Get
        Set(ByVal Value As String)
            mstrPath = Value
        End Set
    End Property
    Public Property Pages() As PagesBase
        Get
            Return mobjPages
        End Get
        Set(ByVal Value As PagesBase)
            mobjPages = Value
        End Set
    End Property

    Public Property PropertiesInitialised() As Boolean
        Get
            Return mblnPropertiesLoaded
        End Get
        Set(ByVal value As Boolean)
            mblnPropertiesLoaded = value
        End Set
    End Property

    Public ReadOnly Property SourceType() As ProcessNavigatorConstants.enumObjMode
        Get
            Return mintObjMode
        End Get
    End Property

    Friend ReadOnly Property XMLSourceType() As ProcessNavigatorConstants.enumXMLSourceType
        Get
            Return mintXMLSourceType
        End Get
    End Property

    ''' <summary>
    ''' Flattens the elements of every page in page order; it throws if Pages has not been assigned.
    ''' </summary>
    Public Overridable ReadOnly Property AllElements() As IEnumerable(Of ElementBase)
        Get
            Return Pages.AsEnumerable(Of PageBase)().SelectMany(Function(p) p.AllElements)
        End Get
    End Property

    Public MustOverride ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String

    ''' <summary>
    ''' The constructor used for Map; it leaves the source mode at trSolutionXML and creates no file
    ''' or load-time interface.
    ''' </summary>
    Public Sub New()

        '** This is used for Map
        Call Initialise()

    End Sub

    ''' <summary>
    ''' A Nothing interface is replaced with a BasicVisioFileInterface; for VDX sources the
    ''' interface must also be a SolutionXmlFileInterface, because the CType below throws otherwise.
    ''' </summary>
    Public Sub New(ByVal intXMLSourceType As ProcessNavigatorConstants.enumXMLSourceType, ByRef visioFileInterface As VisioFileInterface)
        '** If these member variables are not set to anything else by the inheriting class, this should be called
        mintXMLSourceType = intXMLSourceType
        If visioFileInterface IsNot Nothing Then
            mVisioFileInterface = visioFileInterface
        Else
            mVisioFileInterface = New VisioInterface.BasicVisioFileInterface()
        End If
        If intXMLSourceType = ProcessNavigatorConstants.enumXMLSourceType.trVDX Then
            mLoadTimeProcessingInterface = New LoadTimeProcessingInterface(CType(mVisioFileInterface, SolutionXmlFileInterface))
        End If
        Call Initialise()
    End Sub

    ''' <summary>
    ''' Binds a live Visio document and reads its load-time actions through the Visio API; the
    ''' reading interface is disposed when the Using block ends, once the
    ''' LoadTimeProcessingInterface has been built from it.
    ''' </summary>
    Friend Sub New(ByRef docObj As Visio.Document)

        mintObjMode = ProcessNavigatorConstants.enumObjMode.trVisio
        Me.mdocSource = docObj
        Using xmlFileInterface As SolutionXmlFileInterface = New Renvarex.ProcessNavigator.Common.ProcessObjects.VisioInterface.VisioAPISolutionXmlFileInterface(mdocSource)
            mLoadTimeProcessingInterface = New LoadTimeProcessingInterface(xmlFileInterface)
        End Using
        Call Initialise()

        '** Ensure that all the shapes have unique IDs
        Try
            ' Only documents never saved to disk get their shape unique IDs refreshed; a failure
            ' is reported as an anticipated exception and construction continues.
            If Not Me.ExistsOnDisk Then
                Call VisioSupport.RefreshShapeUniqueIDs(docObj)
            End If
        Catch ex As Exception
            Dim strMessage As String = "An error occurred when creating unique IDs for the shapes in the new document, """ & docObj.Name & """."
            Dim strDetail As String = "If there are no shapes in this new document, then this may not be " & _
                "a problem. If you do notice any unexpected behaviour, please contact support@helpdesk.example."
            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strMessage, strDetail)
        End Try


    End Sub


    ''' <summary>
    ''' Every constructor calls this, so each new document resets the global calculation flag to a
    ''' fresh random value.
    ''' </summary>
    Private Sub Initialise()

        '** Set the "don't know" flag to a (small) random number so that this doesn't match
        '** the result of the first update (and so any existing dependency on another flag
        '** is ignored)
        gProcessModel.gLastCalcFlag = gProcessModel.gobjRand.NextDouble()

    End Sub


    Public MustOverride Sub ExportToMultipleExcel()

    Protected MustOverride Sub ProcessActions(ByVal loadTimeProcessingInterface As LoadTimeProcessingInterface)

    Protected MustOverride Sub ReplaceHyperlink(ByVal strFind As String, ByVal strReplace As String, ByVal blnCaseSensitive As Boolean)

    Public Property CloseSaveResponse() As ProcessNavigatorConstants.enumCloseSaveResponse
        Get
            Return mlngCloseSaveResponse

        End Get
        Set(ByVal lngCloseResponse As ProcessNavigatorConstants.enumCloseSaveResponse)

            mlngCloseSaveResponse = lngCloseResponse

        End Set
    End Property


    ''' <summary>
    ''' Exports each foreground page and returns the start URL of the first one exported; it returns
    ''' Nothing when the multi-map root is empty, and a page's own ExportToHTML does the actual
    ''' writing.
    ''' </summary>
    Public Overridable Function ExportToHTML(ByVal strTargetRoot As String, ByVal blnAddHeaderAndFooter As Boolean, ByVal strHeaderFileName As String, ByVal strFooterFileName As String, ByVal lngMetaTagOptions As ProcessNavigatorConstants.enumHTMLMetaTagOptions, ByVal blnUseVisio2002MouseOver As Boolean, ByVal blnUseDescriptionMouseOver As Boolean, ByVal blnConvertHyperlinkCircleLinks As Boolean) As String

        Dim objPage As PageBase, objObjReg As New RegistryInterface()
        Dim lngVisioVersion As VisioSupport.enumVisioVersion, blnUseSubFolder As Boolean
        Dim blnSaved As Boolean, blnTopMapEntry As Boolean, strMultiMapRoot As String, strStartURL As String = Nothing
        Dim blnCancel As Boolean
        Dim lngLoop As Integer

        strMultiMapRoot = ProcessNavigatorSupport.MultiMapRoot(True)

        If strMultiMapRoot <> "" Then

            ' For Visio the major version is mapped to a VisioSupport enum, so for example 14
            ' becomes trVisio2010; majors such as 7 to 9 or 13 that are not listed fall to
            ' trUnknown.
            If Me.EngineName = ENGINENAME_VISIO Then
                '** Get Visio and web version details
                Select Case Me.EngineVersion.Major
                    Case 5 : lngVisioVersion = VisioSupport.enumVisioVersion.trVisio5
                    Case 6 : lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2000
                    Case 10 : lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2002
                    Case 11 : lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2003
                    Case 12 : lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2007
                    Case 14 : lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2010
                    Case 15 : lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2013
                    Case 16 : lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2016
                    Case Else : lngVisioVersion = VisioSupport.enumVisioVersion.trUnknown
                End Select

                blnUseSubFolder = VisioSupport.GetHTMLUseSubFolder(lngVisioVersion)
                ' HTML export can change the document's Saved flag, so it is recorded here and
                ' written back after the loop, but only for the Visio engine.
                blnSaved = Me.Document.Saved
            ElseIf Me.EngineName = ENGINENAME_ASPOSE Then
                lngVisioVersion = VisioSupport.enumVisioVersion.trUnknown

                '** Doesn't make sense not to soft link when using Aspose
                blnUseSubFolder = True
            End If

            '** Say how many pages we have left to export.
            '** mobjPages.Count would return 1 for an aspx page export
            Call FireExportToHTMLProgress(Me.Pages.Count, 0, blnCancel)

            lngLoop = 1
            ' Pages are 1-based; the loop stops after the last page or once blnCancel becomes
            ' True.
            Do Until lngLoop > Me.Pages.Count Or blnCancel

                ' Yields to the message loop between pages so the interface stays responsive
                ' during long exports.
                Call ProcessNavigatorSupport.DoEvents()

                objPage = mobjPages(lngLoop)

                If Not objPage.IsBackground Then

                    strStartURL = objPage.ExportToHTML(strMultiMapRoot, strTargetRoot, lngVisioVersion, blnUseSubFolder, blnAddHeaderAndFooter, strHeaderFileName, strFooterFileName, lngMetaTagOptions, blnUseVisio2002MouseOver, blnUseDescriptionMouseOver, blnConvertHyperlinkCircleLinks)

                    gProcessModel.EventProgress.RaiseProgressIncrement("Completed " & FileName, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)

                    ' blnTopMapEntry makes the return value the URL of the first non-background
                    ' page; later pages still export but do not replace it.
                    If Not blnTopMapEntry Then
                        ExportToHTML = strStartURL
                    End If
                    blnTopMapEntry = True
                End If

                lngLoop += 1
            Loop

            If Me.EngineName = ENGINENAME_VISIO Then
                Me.Document.Saved = blnSaved
            End If

        End If

    End Function

    ''' <summary>
    ''' Formats other than multiple Excel and Visio are ignored without error.
    ''' </summary>
    Public Sub Export(ByVal enumExportFormat As ProcessNavigatorConstants.ExportFormats)

        Select Case enumExportFormat
            Case ProcessNavigatorConstants.ExportFormats.trMultipleExcel
                ExportToMultipleExcel()

            Case ProcessNavigatorConstants.ExportFormats.trVisio
                ExportToVisio()

        End Select


    End Sub
    ''' <summary>
    ''' This method exports the mapped visio document's XML to 
    ''' a non-macro-enabled visio document.
    ''' </summary>
    Private Sub ExportToVisio()

        Dim blnVisioWasRunning As Boolean, docVSD As Visio.Document = Nothing

        Dim strNewFile As String = System.IO.Path.ChangeExtension(Me.FullPathAndFileName, "vsd")

        ' The export is skipped when a .vsd beside the source already exists and was modified more
        ' recently than the source.
        If FileSupport.FileExists(strNewFile) AndAlso FileSupport.GetFileDateModified(Me.FullPathAndFileName) < FileSupport.GetFileDateModified(strNewFile) Then
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("'" & Me.FileName & "' is older than " & FileSupport.GetFileName(strNewFile) & "'", ProcessNavigatorConstants.MessageStatus.trLow)
            Exit Sub
        Else
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("'" & Me.FileName & "' is newer than " & FileSupport.GetFileName(strNewFile) & "'", ProcessNavigatorConstants.MessageStatus.trLow)
        End If

        Try

            blnVisioWasRunning = gProcessModel.IsVisioRunning

            ' Only the case 7 result from vaoGetObject leads to an export; any other result skips
            ' the work, but the Finally block still runs.
            Select Case vaoGetObject()
                Case 7
                    Dim objStencilWindowIDCollection As Helper.Encyclopaedia
                    objStencilWindowIDCollection = VisioSupport.BuildStencilWindowIDCollection(g_appVisio)

                    ''** Add a load-time processing instruction that instructs the loader to copy the fully-processed SolutionXML to the vdx
                    Call Me.AddIsVisioExportLoadTimeAction()

                    ''** Save the load-time actions to the file
                    Call Me.SaveLoadTimeActions()

                    docVSD = VisioSupport.OpenDocument(g_appVisio, Me.FullPathAndFileName, False)
                    If docVSD IsNot Nothing Then
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Retrieving page names", ProcessNavigatorConstants.MessageStatus.trLow)
                        Dim strPageNames() As String = VisioSupport.GetPageNames(docVSD)

                        '*** Remove VBA from exported document (I think that this must happen before we add solution XML)
                        VisioSupport.RemoveVBA(docVSD)

                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Inserting SolutionXML shell", ProcessNavigatorConstants.MessageStatus.trLow)
                        docVSD.SolutionXMLElement("Process Navigator") = "<SolutionXML Name = 'Process Navigator'><Map><Version>2.7</Version></Map></SolutionXML>"


                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Saving to Visio VSD format", ProcessNavigatorConstants.MessageStatus.trLow)
                        Dim blnTriedToCloseAgainstUser As Boolean = False
                        Try
                            ' A retry-later COM error is reported as anticipated and the document
                            ' is still closed; any other COM error is rethrown and ends up in the
                            ' outer handler below.
                            docVSD.SaveAsEx(strNewFile, 2)
                        Catch objException As System.Runtime.InteropServices.COMException
                            Select Case objException.ErrorCode
                                Case -2147417851 'RPC_E_SERVERCALL_RETRYLATER
                                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Unable to save as Visio document ", "For more information regarding this issue, please refer to http://www.helpdesk.example/support/knowledge/knowledge80.html")
                                    blnTriedToCloseAgainstUser = True
                                Case Else
                                    Throw objException
                            End Select
                        End Try
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("... closing", ProcessNavigatorConstants.MessageStatus.trLow)
                        VisioSupport.CloseDocument(docVSD, MsgBoxResult.No)
                    End If

                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Closing any undocked stencils opened by previous document", ProcessNavigatorConstants.MessageStatus.trLow)
                    VisioSupport.CloseRogueStencilWindows(g_appVisio, objStencilWindowIDCollection)

            End Select

        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException(ex.Message, ex)

        Finally
            ''** Close the exported VSD document
            If docVSD IsNot Nothing Then
                VisioSupport.CloseDocument(docVSD, MsgBoxResult.No)
            End If

            ' The alert response is reset to 0 even after a failure, and Visio is closed again
            ' only if it was not running before the export began.
            g_appVisio.AlertResponse = 0

            If Not blnVisioWasRunning Then
                gProcessModel.CloseVisio()
            End If

        End Try


    End Sub

    ''' <summary>
    ''' Save the LoadTimeProcessingInstructions by updating the XML part of the VSDX
    ''' </summary>
    Public Function SaveLoadTimeActions() As ProcessNavigatorConstants.enumSaveLoadTimeActionsReturnValue
        Dim toReturn As ProcessNavigatorConstants.enumSaveLoadTimeActionsReturnValue = ProcessNavigatorConstants.enumSaveLoadTimeActionsReturnValue.trLoadTimeActionsSaved
        Using xmlFileInterface As SolutionXmlFileInterface = VisioFileInterface.GetVisioFileInterface(Me.FullPathAndFileName, FileAccess.ReadWrite, False)
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Saving " & FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trLow)
            toReturn = mLoadTimeProcessingInterface.Save(xmlFileInterface)
        End Using
        Dirty = False
        Return toReturn
    End Function

    Public Sub AddIsVisioExportLoadTimeAction()
        mLoadTimeProcessingInterface.AddIsVisioExport()
    End Sub

    Protected Sub FireExportToHTMLProgress(ByVal lngTotal As Integer, ByVal lngIntermediate As Integer, ByRef blnCancel As Boolean)

    End Sub


    ''' <summary>
    ''' Each shape in the stored selection is selected again in the current active window, and the
    ''' flags value is passed through unchanged.
    ''' </summary>
    Public Sub RestoreSelection()

        Dim lngLoop As Int16, shp As Visio.Shape

        If mselSavedSelection IsNot Nothing Then

            For lngLoop = 1 To mselSavedSelection.Count
                shp = mselSavedSelection(lngLoop)
                Document.Application.ActiveWindow.Select(shp, 256 + 2)
                shp = Nothing
            Next
        End If

    End Sub
    Public Sub Save()
        Me.Save(True)
    End Sub

    ''' <summary>
    ''' Does nothing for a document that has never been saved; the caller's AlertResponse is
    ''' restored in Finally even if Save throws.
    ''' </summary>
    Public Sub Save(blnInteractive As Boolean)
        Dim lngAlertResponse As Integer = Document.Application.AlertResponse

        If Not blnInteractive Then
            '** Hope this works
            Document.Application.AlertResponse = 2
        End If

        Try
            If ExistsOnDisk Then
                Document.Save()
            End If
        Finally
            Document.Application.AlertResponse = lngAlertResponse
        End Try

    End Sub
    ''' <summary>
    ''' The old path is read before SaveAsEx so that the Maps registry can re-key this document from
    ''' the old name to the new one once the save succeeds.
    ''' </summary>
    Public Sub SaveAs(fullPathAndFileName As String, Optional interactive As Boolean = True)
        Dim lngAlertResponse As Integer = Document.Application.AlertResponse
        Dim strOldName As String = Me.FullPathAndFileName
        If Not interactive Then
            '** Hope this works
            Document.Application.AlertResponse = 2
        End If
        Try
            Document.SaveAsEx(fullPathAndFileName, 2)
            gProcessModel.Maps.SavedAs(strOldName, fullPathAndFileName)
        Finally
            Document.Application.AlertResponse = lngAlertResponse
        End Try
    End Sub
    Public Sub SaveSelection()
        mselSavedSelection = Document.Application.ActiveWindow.Selection
    End Sub

    ''' <summary>
    ''' Replaces page-reference hyperlink sub-addresses with literal page names. For example, the
    ''' formula Pages[Step 2]!ThePage!PageName() gives index1 at "pages[" plus 6, the substring up
    ''' to "]" is Step 2, and the cell is forced to ="Step 2".
    ''' </summary>
    Public Sub FixSubAddresses()

        Dim pag As Visio.Page, shp As Visio.Shape, sct As Visio.Section, row As Visio.Row, Cel As Visio.Cell
        Dim strFormula As String, lngIndex1 As Integer, lngIndex2 As Integer, strAddress As String

        For Each pag In Document.Pages
            For Each shp In pag.Shapes
                If shp.SectionExists(Visio.VisSectionIndices.visSectionHyperlink, False) Then
                    sct = shp.Section(Visio.VisSectionIndices.visSectionHyperlink)
                    ' Rows in a shape section are 0-based, while Document.Pages and Shapes here
                    ' are enumerated with For Each.
                    For intRowIndex As Integer = 0 To sct.Count - 1
                        row = sct(intRowIndex)
                        Cel = row(Visio.VisCellIndices.visHLinkSubAddress)
                        strFormula = Cel.Formula
                        lngIndex1 = strFormula.ToLower.IndexOf("pages[")
                        lngIndex2 = strFormula.ToLower.IndexOf("]!thepage!pagename()")
                        ' Formulas that lack either marker are left untouched, and so are cells on
                        ' shapes that have no hyperlink section.
                        If lngIndex1 > -1 AndAlso lngIndex2 > -1 Then
                            lngIndex1 = lngIndex1 + 6
                            strAddress = strFormula.Substring(lngIndex1, lngIndex2 - lngIndex1)
                            Cel.FormulaForce = $"=""{strAddress}"""

                        End If
                    Next
                End If
            Next
        Next


    End Sub

    ''' <summary>
    ''' Applies the actions collected in the shared load-time interface through the subclass's
    ''' ProcessActions override.
    ''' </summary>
    Protected Sub ProcessActions()
        Me.ProcessActions(mLoadTimeProcessingInterface)
    End Sub
    ''' <summary>
    ''' Unpacks one replace-hyperlink action, reports progress, and hands the work to the subclass's
    ''' ReplaceHyperlink.
    ''' </summary>
    Protected Sub ProcessReplaceHyperlinkLoadTimeAction(ByVal replaceHyperlinkItem As ReplaceHyperlinkLTPItem)

        Dim strFind As String = replaceHyperlinkItem.Find
        Dim strReplace As String = replaceHyperlinkItem.Replace
        Dim blnCaseSensitive = replaceHyperlinkItem.CaseSensitive
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Replacing hyperlinks containing " & strFind & " with " & strReplace, ProcessNavigatorConstants.MessageStatus.trLow)
        Call ReplaceHyperlink(strFind, strReplace, blnCaseSensitive)

    End Sub
    ''' <summary>
    ''' Rewrites hyperlinks that point to the VDX so they point to the VSDM; Visio-sourced documents
    ''' are walked through the Visio object model and SolutionXML documents through AllElements.
    ''' </summary>
    Protected Sub ProcessUpdateToVSDMHyperlinkLoadTimeAction(ByVal updateToVSDMHyperlinkItem As UpdateToVSDMHyperlinkLTPItem)
        Dim strOldAddress As String = Nothing
        If SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
            Dim pageVis As Visio.Page = Nothing
            Dim shapeVis As Visio.Shape = Nothing
            Dim hyperlinkVis As Visio.Hyperlink = Nothing
            Dim shapeType As String = Nothing
            Dim isActivity As Boolean = False
            Dim isDeliverable As Boolean = False
            Dim mapMe As Map = Nothing
            Dim pageMe As MapPage = Nothing
            Dim elementMe As ElementBase = Nothing

            For intPageIndex As Int16 = 1 To Document.Pages.Count
                pageVis = Document.Pages(intPageIndex)

                For intShapeIndex As Integer = 1 To pageVis.Shapes.Count
                    shapeVis = pageVis.Shapes(intShapeIndex)
                    shapeType = VisioSupport.GetShapeType(shapeVis)
                    isActivity = (String.Compare(shapeType, "Activity", True) = 0)
                    isDeliverable = (String.Compare(shapeType, "Deliverable", True) = 0)

                    For intHyperlinkIndex As Int16 = 0 To shapeVis.Hyperlinks.Count - 1
                        hyperlinkVis = shapeVis.Hyperlinks(intHyperlinkIndex)
                        strOldAddress = hyperlinkVis.Address

                        ' Passing the Address property ByRef makes VB write the changed value back
                        ' to the Visio hyperlink after the call.
                        UpdateHyperlinkAddress(hyperlinkVis.Address, updateToVSDMHyperlinkItem)
                        '** Push new hyperlink to our hyperlink cache
                        If intHyperlinkIndex = 0 AndAlso (isActivity OrElse isDeliverable) AndAlso String.Compare(strOldAddress, hyperlinkVis.Address, False) <> 0 Then
                            ' DirectCast throws if this document is not a Map, so this branch
                            ' assumes that only maps have Activity and Deliverable shapes.
                            mapMe = DirectCast(Me, Map)
                            '** Assume that the hyperlink change is for the containing page - to improve performance
                            pageMe = mapMe.MapPages($"{mapMe.FullPathAndFileName.ToUpper}!{pageVis.PageSheet.UniqueID(1)}")
                            If isActivity Then
                                '** This activity should already exist as part of the deserialisation process
                                elementMe = pageMe.Activities(shapeVis.UniqueID(1))
                            ElseIf isDeliverable Then
                                '** This deliverable should already exist as part of the deserialisation process
                                elementMe = pageMe.Deliverables(shapeVis.UniqueID(1))
                            End If
                            If elementMe IsNot Nothing Then
                                elementMe.HyperlinkAddress = hyperlinkVis.Address
                            End If
                        End If

                    Next 'Hyperlink
                Next '/ Shape
            Next '/ VisPage

        ElseIf SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
            Dim hyperlinkEntity As Hyperlink = Nothing
            ' In this mode hyperlink collections are 1-based, so position 1 is the element's first
            ' hyperlink.
            For Each allHmeWithHyperlink As ElementBase In From e In AllElements Where e.Hyperlinks.Count > 0
                For intHyperlinkPosition As Int16 = 1 To allHmeWithHyperlink.Hyperlinks.Count
                    hyperlinkEntity = allHmeWithHyperlink.Hyperlinks(intHyperlinkPosition)
                    strOldAddress = hyperlinkEntity.Address
                    UpdateHyperlinkAddress(hyperlinkEntity.Address, updateToVSDMHyperlinkItem)
                    '** Push new hyperlink to our hyperlink cache

                    If intHyperlinkPosition = 1 AndAlso (allHmeWithHyperlink.ElementType = ProcessNavigatorConstants.ShapeType.trActivity OrElse allHmeWithHyperlink.ElementType = ProcessNavigatorConstants.ShapeType.trDeliverable) AndAlso String.Compare(strOldAddress, hyperlinkEntity.Address, False) <> 0 Then
                        allHmeWithHyperlink.HyperlinkAddress = hyperlinkEntity.Address
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Trims the address and compares it, ignoring case, with the item's full and relative VDX
    ''' paths. On a match the last three characters are dropped and vsdm is appended, so
    ''' "Maps\Order.vdx" becomes "Maps\Order.vsdm"; empty or Nothing addresses are left as they are.
    ''' </summary>
    Private Sub UpdateHyperlinkAddress(ByRef hyperlinkAddress As String, ByVal updateToVSDMHyperlinkItem As UpdateToVSDMHyperlinkLTPItem)
        Dim strExistingHyperlinkAddress = hyperlinkAddress.WithDefault("").Trim() 'Makes testing if the Hyperlink Address is empty easier
        If strExistingHyperlinkAddress.Length > 0 AndAlso (String.Compare(strExistingHyperlinkAddress, updateToVSDMHyperlinkItem.FullPathVDX, True) = 0 OrElse String.Compare(strExistingHyperlinkAddress, updateToVSDMHyperlinkItem.RelativePathVDX, True) = 0) Then
            hyperlinkAddress = strExistingHyperlinkAddress.Substring(0, strExistingHyperlinkAddress.Length - 3) & "VSDM".ToLower
        End If
    End Sub
    ''' <summary>
    ''' Close the associated Aspose.Drawing.Diagram object or Diagram Document, and all associated complex type elements
    ''' </summary>
    Public Sub CloseAspose()

        '** Dispose of all the complex elements
        If Pages IsNot Nothing Then
            For Each page As PageBase In Pages
                For Each element As ElementBase In page.AllElementsComplete
                    element.DataAccessSource = Nothing
                Next
                page.DataAccessSource = Nothing
            Next
        End If
        If _dataAccessDocument IsNot Nothing Then
            _dataAccessDocument.Dispose()
            _dataAccessDocument = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Created on first use, from the live Visio document when there is one and otherwise from
    ''' FullPathAndFileName, and then reused until CloseAspose releases it.
    ''' </summary>
    Friend ReadOnly Property DataAccessDocument() As DataAccess.Entities.Diagram.Document
        Get
            If _dataAccessDocument Is Nothing Then
                If Document IsNot Nothing Then
                    _dataAccessDocument = DataAccess.Entities.Diagram.Document.CreateInstance(Document)
                Else
                    _dataAccessDocument = DataAccess.Entities.Diagram.Document.CreateInstance(Me.FullPathAndFileName)
                End If
            End If
            Return _dataAccessDocument
        End Get
    End Property
    Friend ReadOnly Property VisioFileInterface() As VisioFileInterface
        Get
            Return mVisioFileInterface
        End Get
    End Property


End Class
