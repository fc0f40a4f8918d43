Imports System.IO
Imports Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.Helper.FileSupport
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.Infrastructure
Imports System.IO.MemoryMappedFiles


''' <summary>
''' Keeps the open maps keyed by their PN file name and brackets each map's time in Visio with
''' BeginVisioScope and EndVisioScope.
''' </summary>
Public MustInherit Class DocumentsBase
    Implements IEnumerable

    ' Used to store the document objects
    Protected mencStore As New Encyclopaedia

    ''' <summary>
    ''' Holds the stencil window IDs recorded by BeginVisioScope until CloseRogueStencilWindows
    ''' clears them. Only one snapshot is held, so a second BeginVisioScope before EndVisioScope
    ''' replaces the first.
    ''' </summary>
    Private mencAlreadyOpenStencilIDs As Encyclopaedia

    Friend Sub New()

    End Sub

    ' Loads a file with optional upgrades
    Public MustOverride Sub Add(docArg As Visio.Document, blnEnableUpgrades As Boolean)


    ' Loads a file with optional upgrades
    Public MustOverride Sub Add(docArg As Visio.Document, blnEnableUpgrades As Boolean, strFullPathAndFileName As String)

    Public MustOverride Sub BeginVisioScope(strFullPathAndFilename As String)

    Public Event PropertiesLoaded(strFullPathAndFilename As String)

    ' Adds the PN UI
    Protected MustOverride Sub AddMenu(ByRef docObj As Visio.Document, Optional blnUseQueueMarkerAddon As Boolean = False)

    Public MustOverride Sub Add(strFullPathAndFileName As String)

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator

        Return mencStore.GetEnumerator

    End Function

    ' Adds a file with upgrades
    Public Sub Add(docArg As Visio.Document)


        Add(docArg, True)

    End Sub

    ' Default Property Declaration
    Default Public ReadOnly Property Item(strArg As String) As DocumentBase

        Get
            Item = Nothing
            Dim strFileName As String = GetPNFileName(strArg)
            If mencStore.Contains(UCase(strFileName)) Then Item = CType(mencStore.Item(strFileName), DocumentBase)
        End Get

    End Property

    Public Function IsLoaded(strFullPathAndFileName As String) As Boolean

        Dim blnIsLoaded As Boolean = False
        Dim objDoc As DocumentBase

        objDoc = Me.Item(strFullPathAndFileName)

        If objDoc Is Nothing = False Then
            blnIsLoaded = True
        End If

        Return blnIsLoaded

    End Function

    Public ReadOnly Property Count() As Short

        Get
            ' CShort throws OverflowException once the store holds more than 32767 entries.
            Count = CShort(mencStore.Count)
        End Get

    End Property

    ' Deletes a Document regardless of its status
    Public Sub Delete(strDocumentFileName As String)


        ' 20180425
        strDocumentFileName = GetPNFileName(strDocumentFileName)

        If IsLoaded(strDocumentFileName) = True Then

            mencStore.Remove(strDocumentFileName)
        End If


        gProcessModel.FireVDXDeleted(strDocumentFileName)


        ' 20131129 - Ensures the Calculation cycle is run following a deletion of an object
        gProcessModel.gLastCalcFlag = gProcessModel.gobjRand.NextDouble()


    End Sub

    ''' <summary>
    ''' The map must be loaded, because Item returning Nothing would fail on .Document.
    ''' </summary>
    Public Sub Close(strFileName As String)


        ' Closes this file in Visio
        VisioSupport.CloseDocument(Me.Item(strFileName).Document, Me.Item(strFileName).CloseSaveResponse)

        ' Lets Visio's close events run first. The check below then removes the entry only if they
        ' have not already done so.
        DoEvents()

        ' Ensures the map is deleted
        If IsLoaded(strFileName) = True Then
            Delete(strFileName)
        End If

    End Sub

    ' Creates or opens a document
    Protected Function CreateOrOpenDocument(strFullPathAndFileName As String, strTemplateFileName As String) As DocumentBase

        Dim blnFailedValidation As Boolean
        Dim docAdd As Visio.Document = Nothing
        Dim docDoc As DocumentBase = Nothing
        Dim strPath As String
        Dim strExistingPath As String
        Dim strFileName As String
        Dim intVisioStatus As Short
        Dim intFormat As Integer
        Dim vrVisioVersion As VisioSupport.enumVisioVersion = VisioSupport.GetRegisteredVisioVersion()
        Dim strVisioDocExtension As String = VisioSupport.GetRegisteredVisioDocExtension(False, strTemplateFileName)


        Try
            ' Ensure the Visio file object is being used
            intVisioStatus = vaoGetObjectWrapper()

            If intVisioStatus = visOK Then
                ' Only look for an existing one
                If Me.IsLoaded(strFullPathAndFileName) Then docDoc = Me.Item(strFullPathAndFileName)

                ' An entry already loaded from Visio is returned as it is. Only a missing entry or
                ' one loaded from XML goes on to be opened in Visio.
                If docDoc Is Nothing OrElse docDoc.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then


                    ' Gets the filename
                    strFileName = FileSupport.GetFileName(strFullPathAndFileName)


                    ' Gets the path
                    strPath = FileSupport.GetPath(strFullPathAndFileName)


                    ' Gets the root of this file
                    strExistingPath = FileSupport.GetExistingPath(strPath)


                    ' The user will be prompted for a filename - no more error checking is required
                    If strFileName <> vbNullString Then


                        ' The user could have escaped, leaving the path assignment as an empty string
                        If strExistingPath <> vbNullString Then


                            '' Checks whether the user has the required path permissions
                            '' if there is not already a file of the same name
                            ' 20150624: We will now create the directory the file is in if it doesn't exist, as well as allowing
                            ' a source file with any name other than the .vsdx/.vsdm extension, when we started allowing .vsdx/.vsdm as source types
                            If FileSupport.FileExists(strFullPathAndFileName) = False Then
                                ' Write permission and path creation are checked only for a new
                                ' file. An existing file is opened as found.
                                If IsPathWritable(strExistingPath) = True Then
                                    If FileSupport.CreatePath(strPath) = True Then

                                        ' The test compares against the upper-cased path, so it
                                        ' matches only when the registered extension is itself
                                        ' upper case. A .vsdx or .vsdm name is kept; any other
                                        ' extension is replaced with the registered one in lower
                                        ' case.
                                        If Microsoft.VisualBasic.Right(UCase(strFullPathAndFileName), Len(strVisioDocExtension)) <> strVisioDocExtension Then

                                            Select Case FileSupport.GetExtension(strFullPathAndFileName).ToUpper

                                                Case "VSDX", "VSDM"
                                                    ' No action required
                                                Case Else
                                                    strFullPathAndFileName = System.IO.Path.ChangeExtension(strFullPathAndFileName, LCase(strVisioDocExtension))
                                            End Select


                                        End If

                                        ' Only a missing template is reported and stops the open
                                        ' here. TemplateNotSpecifiedException from an empty
                                        ' template name is not caught and propagates to the
                                        ' caller.
                                        Try
                                            CreateNewFile(strTemplateFileName, strFullPathAndFileName)
                                        Catch tnfe As TemplateNotFoundException
                                            gProcessModel.EventProgress.RaiseUnanticipatedException("Could not create the file '" & strFullPathAndFileName & "'", tnfe)
                                            blnFailedValidation = True
                                        End Try

                                        ' Highly unlikely to be hit under normal circumstances
                                    Else

                                        Dim aexCreatePath As New ApplicationException("The file '" & strFullPathAndFileName & "' couldn't be created due to an unknown error creating the path.")

                                        gProcessModel.EventProgress.RaiseUnanticipatedException(aexCreatePath.Message, aexCreatePath)

                                        blnFailedValidation = True
                                    End If

                                    ' Highly unlikely to be hit as MULTI_USER will be disabled without write permissions
                                Else
                                    Dim aexPermissions As New ApplicationException("The file '" & strFullPathAndFileName & "' cannot be created because you do not have the required" & vbNewLine & "permissions to create the path.")

                                    gProcessModel.EventProgress.RaiseUnanticipatedException(aexPermissions.Message, aexPermissions)

                                    blnFailedValidation = True
                                End If
                            End If


                            ' Proceed if not a failed validation
                            If blnFailedValidation = False Then

                                Dim strVersion As String

                                ' The version label is used only in the progress message below.
                                Select Case vrVisioVersion
                                    Case VisioSupport.enumVisioVersion.trVisio2003
                                        strVersion = "2003"
                                    Case VisioSupport.enumVisioVersion.trVisio2007
                                        strVersion = "2007"
                                    Case VisioSupport.enumVisioVersion.trVisio2010
                                        strVersion = "2010"
                                    Case VisioSupport.enumVisioVersion.trVisio2013
                                        strVersion = "2013"
                                    Case VisioSupport.enumVisioVersion.trVisio2016
                                        strVersion = "2016"
                                    Case Else
                                        strVersion = g_appVisio.version
                                End Select

                                ' Loads the document in Visio
                                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading in Visio : " & strVersion, ProcessNavigatorConstants.MessageStatus.trLow)

                                ' The current alert setting is kept in intFormat so it can be
                                ' put back once the document has been created or opened.
                                intFormat = CInt(g_appVisio.alertresponse)
                                Try
                                    ' 20110523 - When the user declines a save of a Visio document, the ThisDocument_Before_close event is raised.
                                    ' "System is in read only" is not shown
                                    ' Turns the alert off
                                    g_appVisio.alertresponse = 1

                                    ' "Missing Filename or Location" popup dialog
                                    ' remove msgbox prompt during loading of *.vdx files
                                    If FileSupport.FileExists(strFullPathAndFileName) = False Then

                                        ' Creates a new file
                                        docAdd = VisioSupport.CreateDocument(g_appVisio, TemplateFileName, strFullPathAndFileName)

                                    Else

                                        ' Opens an existing file
                                        docAdd = VisioSupport.OpenDocument(g_appVisio, strFullPathAndFileName)

                                    End If

                                Catch COMExcep As System.Runtime.InteropServices.COMException

                                    ' Checks for specific error that can be handled
                                    Select Case COMExcep.ErrorCode
                                        ' The error codes listed here are reported and turn into a
                                        ' Nothing result. Any other COM error is rethrown to the
                                        ' caller.
                                        Case -2032465538
                                            gProcessModel.EventProgress.RaiseUnanticipatedException("The specified file '" & strFullPathAndFileName & "' is in use by another user or process." & vbNewLine &
                                                                                                   "The file cannot be opened as requested.", COMExcep)

                                            ' Required to exit the routine
                                            blnFailedValidation = True

                                        Case -2032466854
                                            gProcessModel.EventProgress.RaiseUnanticipatedException("The specified file '" & strFullPathAndFileName & "' was created in a newer or unrecognized version of Visio." & vbNewLine &
                                                                                               "The file cannot be opened as requested.", COMExcep)

                                            ' Required to exit the routine
                                            blnFailedValidation = True

                                        ' This code stops the open without reporting anything.
                                        Case -2032464848

                                            ' Required to exit the routine
                                            blnFailedValidation = True

                                        Case -2032463768
                                            gProcessModel.EventProgress.RaiseUnanticipatedException("The specified file '" & strFullPathAndFileName & "' cannot be opened as requested. " &
                                                                                               "Ensure the \Windows\System32\config\systemprofile\Desktop folder exists.", COMExcep)

                                            ' Required to exit the routine
                                            blnFailedValidation = True

                                        Case Else

                                            ' Anything else is unanticipated so fall over
                                            Throw COMExcep

                                    End Select

                                Catch Ex As Exception

                                    Throw Ex
                                Finally
                                    g_appVisio.alertresponse = intFormat
                                End Try

                            End If


                        Else

                            Dim aexPath As New ApplicationException("The specified path is invalid.")

                            gProcessModel.EventProgress.RaiseUnanticipatedException(aexPath.Message, aexPath)

                            blnFailedValidation = True

                        End If

                    Else

                        Dim aexFile As New ApplicationException("The specified file is invalid.")

                        gProcessModel.EventProgress.RaiseUnanticipatedException(aexFile.Message, aexFile)

                        blnFailedValidation = True
                    End If

                    ' Proceeds if no registration failure has been encountered so far
                    If blnFailedValidation = False Then

                        ' An XML-sourced entry is removed so that Add below creates a Visio-backed
                        ' entry in its place.
                        If docDoc Is Nothing = False Then

                            If docDoc.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then

                                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Removing from XML scope", ProcessNavigatorConstants.MessageStatus.trHigh)

                                Delete(strFullPathAndFileName)

                                ' Resets the flag to induce a recreation of the Document object
                                docDoc = Nothing
                            End If
                        End If


                        ' Adds the new Visio document to the PN Object Collection
                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Adding to ProcessObjects", ProcessNavigatorConstants.MessageStatus.trHigh)

                        If Not IsLoaded(strFullPathAndFileName) Then

                            Add(docAdd)
                        End If

                        ' The lookup uses the name Visio reports. The path may have had its
                        ' extension changed above, so the argument can no longer be relied on.
                        docDoc = Me.Item(CType(docAdd, IVDocument).FullName)
                    End If
                End If


                ' Returns Nothing when any validation failed above.
                Return docDoc

            Else
                ' Nothing is returned when the Visio object check does not report 7.
                Return Nothing

            End If

        Finally

        End Try
    End Function


    Private Sub CreateNewFile(strTemplate As String, strTargetFile As String)

        ' The interface is disposed at once. Only the copy made by the helper is wanted here.
        Using CopyTemplateAndReturnVisioFileInterface(strTemplate, strTargetFile)
        End Using

    End Sub

    ''' <summary>
    ''' This routine creates a new EBA map. Previously this was done through standard Visio processing and this code performed the initial settings required.
    ''' Following refactoring, this code now uses the standard PN Save processing to save the initial data within the new VDX map.
    ''' </summary>
    ''' <param name="strTargetFile">The file to create or save</param>
    ''' <param name="strCatalogueFilename"></param>
    ''' <param name="strCatFileRef"></param>
    ''' <param name="colMapPageNames">The pages that have been selected to be created.</param>
    ''' <remarks>Refactored 12.0.5.9 code with LTA Obj style (4 tier)</remarks>
    Public Sub CreateNewMapWithLTA(strTargetFile As String, strCatalogueFilename As String, strCatFileRef As String, colMapPageNames As Microsoft.VisualBasic.Collection)

        ' 4 tier
        Using vfiLocal As VisioFileInterface = CopyTemplateAndReturnVisioFileInterface(TemplateFileName, strTargetFile)


            Dim ltaLocal As New LoadTimeProcessingInterface(vfiLocal)

            Dim strPageName As String

            ' Instruct the ETA to create a Visio Process (and nested Visio Book Provision if necessary)
            For Each varPageName In colMapPageNames
                ' Each item must convert to String, or the cast throws.
                strPageName = CType(varPageName, String)
                ltaLocal.AddGeneratePageFromCatalogue(strCatalogueFilename, strCatFileRef, strPageName)
            Next varPageName

            ' Save the content
            ltaLocal.Save(vfiLocal)

        End Using

    End Sub

    ''' <summary>
    ''' The steps run in this order: reject an empty template name, require the template to exist,
    ''' create the target folder, copy, clear read-only, then open. An existing target file is
    ''' copied over.
    ''' </summary>
    Private Function CopyTemplateAndReturnVisioFileInterface(templateFileName As String, targetFileName As String) As VisioFileInterface



        If templateFileName = vbNullString Then Throw New TemplateNotSpecifiedException()

        ' Ensures the template exists
        If Not FileExists(templateFileName) Then Throw New TemplateNotFoundException(templateFileName)

        ' Copies the template into the target location
        ' Allows the target path to be created if it is not found (assume the user has permissions to create the required path)
        If Not PathExists(GetPath(targetFileName)) Then CreatePath(GetPath(targetFileName))
        CopyFile(templateFileName, targetFileName)

        ' Ensures the target file is modifiable
        If Not IsFileWritable(targetFileName) Then ModifyReadOnlyAttribute(targetFileName, False)

        ' 20170816-SlimRules-Open Models as Editable
        ' Open with ReadWrite access to avoid tripping over the template as writable
        Return VisioFileInterface.GetVisioFileInterface(targetFileName, FileAccess.ReadWrite, True)

    End Function

    ''' <summary>
    ''' This routine creates a new EBA map. Previously this was done through standard Visio processing and this code performed the initial settings required.
    ''' Following refactoring, this code now uses the standard PN Save processing to save the initial data within the new VDX map.
    ''' </summary>
    ''' <param name="strTargetFile"></param>
    ''' <param name="strCatalogueFilename"></param>
    ''' <param name="strLayoutStyle"></param>
    ''' <remarks>Refactored 12.0.5.9 code with LTA Obj style (4 tier)</remarks>
    Public Sub CreateNewMapWithMMoaPLTA(strTargetFile As String, strCatalogueFilename As String, strLayoutStyle As String)


        ' 4 tier
        Using vfiLocal As VisioFileInterface = CopyTemplateAndReturnVisioFileInterface(TemplateFileName, strTargetFile)


            Dim ltaLocal As New LoadTimeProcessingInterface(vfiLocal)

            ' This will add a PN Document property to register this file as an E2E map
            vfiLocal.PNDocumentTypeString = "E2EDiagram"

            ' Instruct the ETA to create a MMoa Visio page
            ltaLocal.AddGenerateMMoaPageFromCatalogue(strCatalogueFilename, strLayoutStyle)

            ' Save the content
            ltaLocal.Save(vfiLocal)

        End Using


    End Sub

    ' Initialises the collection of File Objects for those that exist in Visio
    Protected Sub BeginVisioScope(strFullPathAndFilename As String, strTemplateFileName As String)


        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Initialising Visio scope for " & strFullPathAndFilename, ProcessNavigatorConstants.MessageStatus.trLow)

        Dim intVisioStatus As Short
        Dim objDocument As DocumentBase


        ' Ensures the Visio object is being used
        intVisioStatus = vaoGetObjectWrapper()

        If intVisioStatus = visOK Then

            ' Records the stencil windows that are open before the document is opened
            mencAlreadyOpenStencilIDs = BuildStencilWindowIDCollection(g_appVisio)
            Try
                objDocument = CreateOrOpenDocument(strFullPathAndFilename, strTemplateFileName)
            Catch ex As Exception
                gProcessModel.EventProgress.RaiseUnanticipatedException("Initialising in Visio scope has failed.", ex)
                ' The failure is reported and then rethrown with its original stack.
                Throw
            End Try


            If objDocument Is Nothing = False Then

                ' 20131019 - Ensures the Visio AutoRecover is disabled


                objDocument.Document.AutoRecover = False


                ' 20130916 - Adds a check to see if the file requires saving, initiated following the opening of a store & reports file
                If Not objDocument.Document.Saved Then

                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("File has changed. Saving ...", ProcessNavigatorConstants.MessageStatus.trLow)

                    ' Save failures are reported but not rethrown, so the in-scope notification
                    ' below still fires for a read-only file.
                    Try

                        objDocument.Save(False)

                    Catch COMEx As System.Runtime.InteropServices.COMException

                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Could not save """ & objDocument.FullPathAndFileName & """", "This file may be read-only.")

                    Catch Ex As Exception

                        gProcessModel.EventProgress.RaiseUnanticipatedException("Could not save """ & objDocument.FullPathAndFileName & """", Ex)

                    End Try

                End If

                ' 2012020095: Ensures the VDX load is aware of the steps initiated on the map export
                gProcessModel.FireInVisioScope(strFullPathAndFilename)

            End If
        End If

        objDocument = Nothing

    End Sub


    Protected Function vaoGetObjectWrapper() As Short


        Dim blnIncrementFailures As Boolean

        ' Provides a retry mechanism
        Dim blnExitRoutine As Boolean = False
        Dim intAttempts As Integer

        ' At most two calls are made. Only a first RPC_E_CALL_REJECTED in Client mode leads to a
        ' retry, after the user has dismissed the message. Any other error, any failure outside
        ' Client mode, or a second failure of any kind is rethrown.
        Do Until blnExitRoutine = True

            Try

                vaoGetObjectWrapper = vaoGetObject()

                blnExitRoutine = True

                '' 20160923 Replace repeated MSGBOX with a proper error message in the Visio Connect backoffice scenario 
                ' Need to provide a MsgBox for the GUI scenarios to increase the visibility of the problem to the user
            Catch COMEx As System.Runtime.InteropServices.COMException
                ' intAttempts is raised on the first failure, so every later failure takes the
                ' Else branch and is rethrown.
                If intAttempts = 0 Then

                    intAttempts += 1

                    Select Case COMEx.ErrorCode

                        Case -2147418111 ' RPC_E_CALL_REJECTED
                            If RunMode = ProcessNavigatorConstants.enumRunMode.trNormal Then

                                Dim errorMessage As String

                                errorMessage = "Visio doesn't appear to be responding." & System.Environment.NewLine &
                                    "Check whether Visio is already open, and close any open Visio dialogs. Then click OK to continue."

                                System.Windows.Forms.MessageBox.Show(errorMessage)

                                gProcessModel.EventProgress.ReportEvent(errorMessage, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.enumMessageType.trException)

                                ' Required to cause the loop to repeat
                                blnExitRoutine = False

                            Else
                                blnIncrementFailures = True
                                Throw COMEx
                            End If

                        Case Else
                            blnIncrementFailures = True
                            Throw COMEx
                    End Select
                Else
                    blnIncrementFailures = True
                    Throw COMEx

                End If
            End Try
        Loop

    End Function

    ' Ends the VisioScope
    Public Sub EndVisioScope(strFullPathAndFilename As String)


        EndVisioScope(strFullPathAndFilename, True)

    End Sub

    ''' <summary>
    ''' The map must already be in the store, because Item returns Nothing for an unknown name and
    ''' the SourceType check below would then fail. Only Visio-sourced maps are saved, closed and
    ''' reloaded; the action-log report runs in every case.
    ''' </summary>
    Public Sub EndVisioScope(strFullPathAndFilename As String, blnAllowSave As Boolean, Optional blnCloseVisio As Boolean = True, Optional blnReload As Boolean = True)

        ' Pending messages are processed before the scope ends so that queued Visio events run
        ' first.
        DoEvents()

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Ending Visio scope for " & strFullPathAndFilename, ProcessNavigatorConstants.MessageStatus.trLow)

        Dim objDoc As DocumentBase
        objDoc = Me.Item(strFullPathAndFilename)


        If objDoc.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then


            ' Saves the drawing
            If blnAllowSave Then

                ' 20130916 - Adds a check to see if the file requires saving, initiated following the opening of a store & reports file
                If Not objDoc.Document.Saved Then

                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Saving ...", ProcessNavigatorConstants.MessageStatus.trHigh)

                    Try

                        objDoc.Save(False)

                    Catch COMEx As System.Runtime.InteropServices.COMException

                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Could not save """ & objDoc.FullPathAndFileName & """", "This file may be read-only.")

                    Catch Ex As Exception

                        gProcessModel.EventProgress.RaiseUnanticipatedException("Could not save """ & objDoc.FullPathAndFileName & """", Ex)

                    End Try
                End If
            End If


            ' Removes the document from the VisioDocumentCollection instance
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Closing file in Visio session", ProcessNavigatorConstants.MessageStatus.trHigh)

            Dim appEndObjectVisio As Visio.Application

            ' Marking the drawing as saved lets the close go ahead without a save prompt. Any
            ' changes still unsaved at this point are dropped, for example when blnAllowSave is
            ' False or the save above failed.
            objDoc.Document.Saved = True

            ' Obtains a handle to the application object before closing the document
            appEndObjectVisio = objDoc.Document.Application

            ' Required in order to assist Visio in terminating correctly
            ProcessNavigatorSupport.DoEvents()

            VisioSupport.CloseDocument(objDoc.Document)

            ' STARVISIO-157
            CloseRogueStencilWindows(appEndObjectVisio)

            ' The entry is removed before the reload so that Add builds a fresh entry from the
            ' saved file rather than finding the Visio one.
            Delete(strFullPathAndFilename)

            If blnCloseVisio Then gProcessModel.CloseVisio()

            ' PL-204: Reloads the model from the saved file
            If blnReload Then

                ' Re-adds the model to ProcessObjects
                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading from Xml", ProcessNavigatorConstants.MessageStatus.trHigh)
                Add(strFullPathAndFilename)
            End If

        End If

        ' Reports any Action Log entry returned by Visio
        Try

            ' OpenExisting throws when no mapping of this name exists. The empty Catch below turns
            ' that, and any read error, into "nothing to report".
            Using mmfActionLogEntry As MemoryMappedFile = MemoryMappedFile.OpenExisting("trMEActionLog")

                If mmfActionLogEntry IsNot Nothing Then

                    Using mmvs As MemoryMappedViewStream = mmfActionLogEntry.CreateViewStream

                        If mmvs.Length > 0 Then


                            Using br As New BinaryReader(mmvs)

                                ' ReadString expects a length-prefixed string at the start of the view. A
                                ' zero length gives an empty string, which is not reported.
                                Dim strActionLogEntry As String = br.ReadString

                                If Not String.IsNullOrEmpty(strActionLogEntry) Then

                                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Action Log Entry Returned by Visio in map " & strFullPathAndFilename, strActionLogEntry)
                                End If
                            End Using
                        End If
                    End Using
                End If
            End Using
        Catch ex As Exception

            ' intentionally left empty.

        End Try


    End Sub

    ' Raises the event
    Friend Sub FirePropertiesLoaded(strFile As String)

        RaiseEvent PropertiesLoaded(strFile)

    End Sub

    ''' <summary>
    ''' The new document is only created in Visio. It is not added to the store here.
    ''' </summary>
    Public Sub NewDocInVisio(strFullPathAndFileName As String)


        Dim intVisioStatus As Short


        gProcessModel.EventProgress.RaiseDisplayProgressMessage("SCC11", ProcessNavigatorConstants.MessageStatus.trHigh)

        ' Use error proofed process for accessor to the Visio object
        intVisioStatus = vaoGetObjectWrapper()

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("SCC12", ProcessNavigatorConstants.MessageStatus.trHigh)

        If intVisioStatus = visOK Then

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Creating new process map in Visio", ProcessNavigatorConstants.MessageStatus.trLow)

            Try
                g_appVisio.Documents.add(strFullPathAndFileName)

            Catch COMExcep As System.Runtime.InteropServices.COMException

                ' Rethrows the error
                Throw COMExcep

            End Try

        End If

    End Sub

    ''' <summary>
    ''' The opened document is not added to the store here.
    ''' </summary>
    Public Sub LoadInVisio(strFullPathAndFileName As String)

        Dim intVisioStatus As Short


        ' Use error proofed process for accessor to the Visio object
        intVisioStatus = vaoGetObjectWrapper()


        If intVisioStatus = visOK Then

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading " & strFullPathAndFileName & " in Visio", ProcessNavigatorConstants.MessageStatus.trLow)

            Try
                VisioSupport.OpenDocument(g_appVisio, strFullPathAndFileName)

            Catch COMExcep As System.Runtime.InteropServices.COMException

                ' Rethrows the error
                Throw COMExcep

            End Try

        End If

    End Sub

    Public Sub PrintInVisio(strFullPathAndFileName As String)


        Dim intVisioStatus As Short
        Dim docDoc As Visio.Document


        ' Use error proofed process for accessor to the Visio object
        intVisioStatus = vaoGetObjectWrapper()


        If intVisioStatus = visOK Then

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Loading " & strFullPathAndFileName & " in Visio", ProcessNavigatorConstants.MessageStatus.trLow)

            Try
                docDoc = VisioSupport.OpenDocument(g_appVisio, strFullPathAndFileName)

                docDoc.Print()
            Catch COMExcep As System.Runtime.InteropServices.COMException

                ' Rethrows the error
                Throw COMExcep

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Calls vaoGetObject directly, without the retry wrapper, and returns an empty string when the
    ''' check does not report 7.
    ''' </summary>
    Public ReadOnly Property CurrentFileName As String
        Get
            If vaoGetObject() = visOK Then

                CurrentFileName = CType(CType(g_appVisio, Visio.IVApplication).ActiveDocument, Visio.IVDocument).FullName

            Else

                CurrentFileName = vbNullString

            End If
        End Get

    End Property

    ''' <summary>
    ''' Both arguments are ByRef and come back normalised and upper-cased. The new lock file is
    ''' created before the old one is deleted.
    ''' </summary>
    Public Sub SavedAs(ByRef strOldFileName As String, ByRef strNewFileName As String)

        ' Ensures the lock is set down on the processobject file
        FileSupport.CreateLockFile(strNewFileName)
        FileSupport.DeleteLockFile(strOldFileName)

        ' 20180425
        strOldFileName = UCase(GetPNFileName(strOldFileName))
        strNewFileName = UCase(GetPNFileName(strNewFileName))

        ' Takes account of new or existing unsaved file renaming
        If mencStore.Contains(strOldFileName) Then


            mencStore.RenameKey(strOldFileName, strNewFileName)

        End If

        ' 20180219-The FileName property addressed via the FileInterface stuck
        '                           - The change made simply gets the new name into the accessor
        mencStore(strNewFileName).SavedAs()

    End Sub

    ' Builds a collection of stencilwindow ids which exist prior to the document open task
    Private Function BuildStencilWindowIDCollection(ByRef appVisio As Visio.Application) As Encyclopaedia

        BuildStencilWindowIDCollection = New Encyclopaedia

        Dim intStencilCount As Short = appVisio.Windows.Count

        For i As Short = 1 To intStencilCount
            Dim winStencilWindow As Visio.Window = appVisio.Windows(i)


            ' Only stencil windows are recorded. The id remains consistent for each visio session.
            If winStencilWindow.Type = Visio.VisWinTypes.visStencil Then
                ' The ID doubles as the key, as a string, to match the Contains test in
                ' CloseRogueStencilWindows.
                BuildStencilWindowIDCollection.Add(winStencilWindow.ID, CType(winStencilWindow.ID, String))
            End If

            winStencilWindow = Nothing
        Next

    End Function

    ' Closes any stencil windows which has not been included with the DOC open task
    Private Sub CloseRogueStencilWindows(appVisio As Visio.Application)

        Dim intStencilCount As Short = appVisio.Windows.Count

        ' The window count decreases as windows are closed, hence the reverse loop
        For i As Short = intStencilCount To 1 Step -1
            Dim winStencilWindow As Visio.Window = appVisio.Windows(i)

            ' Only stencil windows are considered. The id remains consistent for each visio session.
            If winStencilWindow.Type = Visio.VisWinTypes.visStencil Then

                ' If the stencilwindow is new i.e. was not open before this open task, it is closed.
                If mencAlreadyOpenStencilIDs Is Nothing OrElse mencAlreadyOpenStencilIDs.Contains(CType(winStencilWindow.ID, String)) = False Then
                    winStencilWindow.Close()
                    VisioSupport.NullAndRelease(winStencilWindow)
                End If
            End If

            winStencilWindow = Nothing
        Next

        ' Cleared so that the next scope starts from a fresh snapshot.
        mencAlreadyOpenStencilIDs = Nothing

    End Sub


    ''' <summary>
    ''' Wrapper that ensures backward compatibility of filename extensions following file extension market changes for .VDX and (subsequently) .VSDX files
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetPNFileName(strFileName As String) As String
        ' All store keys pass through this, so Item, Delete and SavedAs agree on naming.
        GetPNFileName = mdlMain.GetPNFileName(strFileName)
    End Function

End Class
