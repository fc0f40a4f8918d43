' Lets an analyst apply bulk edits across every loaded map, and for hyperlinks every process
' hierarchy as well: replacing hyperlinks, replacing shapes and reformatting node shapes. It also
' validates a source folder and a search string. Each bulk operation runs inside a rollback
' session and switches off the main form's file-change processing in interactive run modes. It
' then walks a fixed list of file names, reports each failure through gEventProgress, and moves on
' to the next file. Hyperlink and shape replacement add load-time actions to the files. Formatting
' opens each map in its own Visio scope and changes styles, masters and node shapes directly,
' while raising ProgressDone so a handler can stop the work.
Option Strict Off
Option Explicit On
Imports System.IO
Imports Microsoft.Win32
Imports System.IO.MemoryMappedFiles
Imports Renvarex.Infrastructure
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

''' <summary>
''' Holds no document state between calls, so each public operation is self-contained. The fields
''' only carry the format cancel status and the progress counters across the private formatting
''' helpers.
''' </summary>
Friend Class clsFileUpdate
       Inherits System.Object

       'File update interface.
       Private Const c_mstrModuleName As String = "clsFileUpdate"

       ''' <summary>
       ''' Selects which formatting path UpdateFormat takes; lngNode is the only member and the only
       ''' case that method handles.
       ''' </summary>
       Public Enum trUpdateShapeType
           lngNode = 1
       End Enum

       ''' <summary>
       ''' Chosen node layout: lngTitleTop makes SetNodeLayout set SwapTitle to True, and
       ''' lngVersionTop sets it to False.
       ''' </summary>
       Public Enum trNodeLayout
           lngVersionTop = 0
           lngTitleTop = 1
       End Enum

       ''' <summary>
       ''' Value type of the Status property, which only stores and returns it.
       ''' </summary>
       Public Enum trUpdateStatus
           lngIdle = 0
           lngUpdate = 1
           lngUndo = 2
       End Enum

       ''' <summary>
       ''' Result of ValidateSearchFor: trEmpty for an empty or Nothing search string, otherwise
       ''' trValid.
       ''' </summary>
       Public Enum enumStringValidation
           trValid = 0
           trEmpty = 1
       End Enum
       '***************************************************************************************
       'Members
       '***************************************************************************************
       Private mlngCurrentIntermediate As Integer
	''' <summary>
	''' Passed unchanged as the intermediate and total counts of every ProgressDone event raised by
	''' the formatting helpers.
	''' </summary>
	Private mlngCurrentTotal As Integer
	''' <summary>
	''' Backing store for the Status property.
	''' </summary>
	Private mlngUpdateStatus As trUpdateStatus
       ''' <summary>
       ''' Passed ByRef through ProgressDone, so an event handler can change it. The formatting
       ''' helpers and UpdateNodeFormat go on only while it equals trActive, and stop at the next
       ''' check once a handler sets anything else.
       ''' </summary>
       Private mlngFormatCancelStatus As AssemblyConstants.enumCancelStatus

       '***************************************************************************************
       'Events
       '***************************************************************************************
       Public Event ProgressDone(ByVal strFileName As String, ByVal strShapeText As String,
                       ByVal lngIntermediate As Integer, ByVal lngTotal As Integer, ByRef lngCancelStatus As AssemblyConstants.enumCancelStatus)
       Public Event HyperlinkUpdated()

       '***************************************************************************************
       'Methods
       '***************************************************************************************

       Friend Sub ReplaceHyperlink(ByVal strFind As String, ByVal strReplace As String, ByVal blnCaseSensitive As Boolean)
           '*======================================================================================================================================================
           'Purpose:   Replaces all hyperlinks containing strFind with strReplace
           '           The hyperlink replace is added to the load time actions of each map, so that the change is applied each time a file is loaded
           '*======================================================================================================================================================
           Dim objFileList As Collection
           Dim strFileName As String
           Dim strFilePart As String
           Dim lngCount As Integer
           Dim strMessage As String
           Dim blnMapNotUpdated As Boolean

           ' Every loaded map and process hierarchy path is gathered first, so the loop works on a
           ' fixed list even if the loaded collections change while files are processed.
           objFileList = New Collection
           strFileName = ""
           Dim rollbackActions As New clsRollback

           ' All file changes in this run join one rollback session, which is restored on cancel
           ' and ended after the loop.
           rollbackActions.InitiateRollbackSession("Replace Hyperlink")
           ' File-change processing on the main form is switched off only in interactive run
           ' modes, because the non-interactive mode does not use the main form. It is switched
           ' back on after the loop.
           If (ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive) Then
               gfrmMainMDI.ProcessFileChanges = False
           End If

           For Each objItem As Map In gProcessObjects.Maps
               objFileList.Add(objItem.FullPathAndFileName)
           Next
           For Each objItem As ProcessHierarchy In gProcessObjects.ProcessHierarchies
               objFileList.Add(objItem.FullPathAndFileName)
           Next

           ' When this current-user registry flag is True, the content check is skipped and every
           ' file gets the replace action. For example, with the flag False, a file with no
           ' hyperlink containing strFind only gets a "No changes required" message.
           blnMapNotUpdated = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Always Add Replace Hyperlink LTA", False))


           For lngCount = 1 To objFileList.Count
               ' Cancellation is checked before each file. Once it is set, the rollback restores
               ' the files already changed and the loop ends.
               If gEventProgress.Cancelled = False Then
                   Try
                       Dim blnFind As Boolean = False
                       strFileName = objFileList.Item(lngCount)

                       Dim objDocument As DocumentBase
                       ' The document object is looked up by path, so it serves both for the
                       ' approval check and for the hyperlink content check.
                       objDocument = gProcessObjects.GetPNDocumentFromFileName(strFileName)

                       ' check if map is under validation, if yes it is not allowed to change hyperlink
                       If TypeOf (objDocument) Is Map AndAlso DirectCast(objDocument, Map).UndergoingApproval Then
                           gEventProgress.RaiseAnticipatedExceptionFromString(String.Format("Could not replace hyperlinks in the map ""{0}""", objDocument.FullPathAndFileName), "This map is pending approval and cannot be changed.")
                       Else

                           If blnMapNotUpdated = False Then
                               blnFind = objDocument.ContainsHyperlinkSubstring(strFind)
                           End If
                           ' Or, not OrElse, is used, but both operands are plain Boolean locals,
                           ' so evaluating both has no side effect.
                           If blnMapNotUpdated = True Or blnFind = True Then

                               ' This is a low-priority progress message, not an error.
                               gEventProgress.RaiseDisplayProgressMessage("Replacing " & strFind & " in " & strFileName & " with " & strReplace, ProcessNavigatorConstants.MessageStatus.trLow)

                               ' The file is opened read-write, and Using disposes the interface
                               ' even when adding or saving the action throws, so the handle never
                               ' stays open across files.
                               Using f As DataAccess.VisioFileInterface.VisioFileInterface = DataAccess.VisioFileInterface.VisioFileInterface.GetVisioFileInterface(strFileName, FileAccess.ReadWrite, False)
                                   Dim lProcessingInterface As New DataAccess.VisioFileInterface.LoadTimeProcessingInterface(f)
                                   ' The replacement is stored as a load-time action rather than
                                   ' applied to the hyperlinks now, so it takes effect each time
                                   ' the file is loaded.
                                   lProcessingInterface.AddReplaceHyperlink(strFind, strReplace, blnCaseSensitive)
                                   lProcessingInterface.Save(f)
                               End Using
                           Else
                               Call gEventProgress.RaiseDisplayProgressMessage("No changes required to " & strFileName, ProcessNavigatorConstants.MessageStatus.trLow)


                           End If
                       End If


                   Catch exDirectoryNotFound As DirectoryNotFoundException
                       ' DirectoryNotFoundException and FileNotFoundException derive from
                       ' IOException, so they must be caught before the IOException clause, or the
                       ' more general clause would handle them. If extracting the folder fails,
                       ' the full file name is shown instead.
                       Try
                           strFilePart = FileSupport.GetPath(strFileName)
                       Catch ex As Exception
                           strFilePart = strFileName
                       End Try
                       strMessage = "Check that the path """ & strFilePart & """ exists."
                       Call gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, exDirectoryNotFound.Message)
                   Catch exFileNotFound As FileNotFoundException
                       strMessage = "Check that the map """ & strFileName & """ exists."
                       Call gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, exFileNotFound.Message)
                   Catch exIO As IOException
                       ' Locked-file handling looks the path up in the Maps collection and reports
                       ' it as a Replace Hyperlink failure.
                       Call ProcessLockedFileException(gProcessObjects.Maps.Item(strFileName), AssemblyConstants.enumAEFunctionality.trReplaceHyperlink, exIO)
                   Catch exUnauthorized As UnauthorizedAccessException
                       Try
                           ' Only the file name is shown in the message; if extracting it fails,
                           ' the full path is used.
                           strFilePart = FileSupport.GetFileName(strFileName)
                       Catch ex As Exception
                           strFilePart = strFileName
                       End Try
                       strMessage = "Could not replace hyperlinks in the map """ & strFilePart & """, as changes could not be saved."
                       Call gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, exUnauthorized.Message)
                   Catch exOther As Exception
                       ' Any other failure is reported as unanticipated for this file, and the
                       ' loop continues with the next one.
                       Call gEventProgress.RaiseUnanticipatedException("Could not replace hyperlinks in " & CStr(objFileList.Item(lngCount)), exOther)
                   End Try
               Else
                   'Cancel progress on the scanner
                   Call gEventProgress.RaiseProgressCancel("Replace Hyperlink was cancelled")
                   ' Restoring the rollback undoes the files changed so far in this session before
                   ' the loop exits.
                   rollbackActions.RestoreRollback()
                   Exit For
               End If 'gEventProgress.Cancelled = False
           Next 'lngCount

           ' File-change processing is switched back on, and the rollback session is ended,
           ' whether the loop finished or was cancelled.
           If (ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive) Then
               gfrmMainMDI.ProcessFileChanges = True
           End If
           rollbackActions.TerminateRollbackSession()
       End Sub

       Friend Sub ReplaceShapes(ByVal colJobList As Collection, ByVal strStencil As String, ByVal blnUpdateBackground As Boolean, ByVal strBackgroundShape As String)
           '*======================================================================================================================================================
           'Purpose:   Replaces all shapes containing 'search for' with the specified shape in the specified changed stencil
           '           Iterates through the maps in the Maps collection which are not in approval, and adds load-time actions to them.
           '           A Registry Session name indicates which Shape Replace job is being processed, and is cleared afterwards.
           'Outputs:   -
           '*======================================================================================================================================================


           Dim strFileName As String

           ' This is set per file, just before that map is processed, so Visio is closed after a
           ' file only if it was not already running when that file started.
           Dim blnVisioRunning As Boolean

           blnVisioRunning = False

           Dim colFilesToBeUpdated As Collection
           ' The map paths are copied up front, so the count given to RaiseProgressBegin matches
           ' the number of loop passes and the loop does not enumerate Maps while maps are being
           ' changed.
           colFilesToBeUpdated = New Collection


           Dim rollbackActions As New clsRollback

           rollbackActions.InitiateRollbackSession("Replace Shape")
           If (ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive) Then
               gfrmMainMDI.ProcessFileChanges = False
           End If

           For Each objItem As Map In gProcessObjects.Maps
               colFilesToBeUpdated.Add(objItem.FullPathAndFileName)
           Next objItem


           ' The progress total equals the number of loaded maps, and every pass increments it
           ' once in the Finally block, including skipped, failed and approval-blocked maps.
           gEventProgress.RaiseProgressBegin("Replacing shapes", colFilesToBeUpdated.Count, ProcessNavigatorConstants.MessageStatus.trLow, True)

           For Each strFileName In colFilesToBeUpdated
               'Does NOT check out the source file. They should already be checked out.

               Try
                   If gEventProgress.Cancelled = False Then
                       ' A map under approval is reported and skipped, but it still counts one
                       ' progress step.
                       If gProcessObjects.Maps.Item(strFileName).UndergoingApproval = False Then

                           blnVisioRunning = gProcessObjects.IsVisioRunning
                           'Registry Session name indicates which Shape Replace job is being processed
                           RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Replace Shapes", strFileName)
                           Try
                               Call ReplaceShapesChangeMaster(colJobList, strStencil, strFileName, blnUpdateBackground, strBackgroundShape)
                           Finally
                               RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Replace Shapes", "")
                           End Try
                           ' If Visio had to be started for this map, it is closed again straight
                           ' away, so each map that started it gets its own Visio instance.
                           If blnVisioRunning = False Then
                               gProcessObjects.CloseVisio()
                           End If
                       Else
                           gEventProgress.RaiseAnticipatedExceptionFromString(String.Format("Could not replace shapes in the map ""{0}""", strFileName), "This map is pending approval and cannot be changed.")
                       End If

                   Else
                       'Cancel progress on the scanner
                       rollbackActions.RestoreRollback()
                       ' On cancel, the rollback is restored and the loop ends, but the progress
                       ' end still reports completion and the session is still terminated below.
                       Exit For
                   End If

               Catch exCOM As System.Runtime.InteropServices.COMException
                   Select Case exCOM.ErrorCode
                       ' This error code is reported as anticipated, with a message that the map
                       ' could not be opened; every other COM error goes out as unanticipated with
                       ' the exception attached.
                       Case -2147023170
                           Dim strError As String
                           Dim strReason As String
                           strError = "There was a problem when trying to update the format of '" & strFileName & "'."
                           strReason = "This map could not be opened in Visio. It may have been created in a newer version of Visio than the one being used here."
                           Call gEventProgress.RaiseAnticipatedExceptionFromString(strError, strReason)
                       Case Else
                           Dim strError As String
                           strError = "There was a problem when trying to update the format of '" & strFileName & "'."
                           Call gEventProgress.RaiseUnanticipatedException(strError, exCOM)
                   End Select

               Catch exOther As Exception
                   Dim strError As String
                   strError = "There was a problem when trying to update the format of '" & strFileName & "'."
                   Call gEventProgress.RaiseUnanticipatedException(strError, exOther)
               Finally
                   ' One increment per map, whether it succeeded, failed, was blocked or was
                   ' skipped by cancellation, keeps the progress bar consistent with the total
                   ' given to RaiseProgressBegin.
                   gEventProgress.RaiseProgressIncrement(strFileName, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                   RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Replace Shapes", "")
               End Try
           Next strFileName
           gEventProgress.RaiseProgressEnd("Completed replacing shapes", ProcessNavigatorConstants.MessageStatus.trLow, False)
           ' CancelCompleted is called after the progress end on every path, including
           ' cancellation.
           gEventProgress.CancelCompleted()

           If (ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive) Then
               gfrmMainMDI.ProcessFileChanges = True
           End If
           rollbackActions.TerminateRollbackSession()
           rollbackActions = Nothing

       End Sub

       ''' <summary>
       ''' Queues the shape replacement jobs on one map as load-time actions and saves them. It then
       ''' opens and ends a Visio scope on the file, saving it only if queuing raised no error.
       ''' </summary>
       Private Sub ReplaceShapesChangeMaster(ByVal colJobList As Collection, ByVal strStencil As String, ByVal strFileName As String, ByVal blnUpdateBackground As Boolean, ByVal strBackgroundShape As String)
           '*=========================================================================================================================
           'Purpose:   Adds the shape replace jobs to the load-time actions of the map
           'Inputs:
           'Outputs:   -
           '*=========================================================================================================================

           Dim objMap As Map
           Dim lngFindCount As Integer
           Dim blnWarnings As Boolean = False


           Try
               objMap = gProcessObjects.Maps.Item(strFileName)
               ' A path with no loaded map in the collection is passed over without queuing
               ' actions, but the Visio scope below is still opened and ended for it.
               If Not objMap Is Nothing Then
                   lngFindCount = colJobList.Count
                   ' Each job in colJobList becomes one replace-shape action carrying its own
                   ' find, replace, stencil, preserve and variant settings, plus the shared
                   ' background settings. For example, three jobs give three actions.
                   For Each objJob As ReplaceShapeJobItem In colJobList
                       lngFindCount = lngFindCount - 1
                       objMap.AddReplaceShapeLoadTimeAction(objJob.FindWhat, objJob.ReplaceWith, objJob.StencilName, objJob.PreserveProperties, objJob.ReplaceVariants, blnUpdateBackground, strBackgroundShape)
                   Next

                   ' The background action uses the stencil passed to ReplaceShapes, not the
                   ' per-job stencil names, and is added once per map.
                   If blnUpdateBackground Then
                       objMap.AddReplaceBackgroundLoadTimeAction(strStencil, blnUpdateBackground, strBackgroundShape)
                   End If
                   objMap.SaveLoadTimeActions()
                   objMap = Nothing
               End If


           Catch exUnknown As Exception
               ' blnWarnings records a failure in adding or saving the actions; it is passed
               ' negated to EndVisioScope, so the map is not saved, as the error message says.
               blnWarnings = True
               gEventProgress.RaiseUnanticipatedException("An unknown error has occurred during a Shape Replace in the file '" & strFileName & "'. This file will not be saved.", exUnknown)
           End Try


           Dim memmapFile As MemoryMappedFile = Nothing
           Try
               ' A named shared memory block of 10000 bytes is created or opened around the scope
               ' and disposed after it. A failure to create it is swallowed, and the scope still
               ' runs without it.
               memmapFile = MemoryMappedFile.CreateOrOpen("trMEActionLog", 10000)
           Catch ex As Exception
           End Try

           Try
               ' The scope is begun and ended at once, so the map is opened in Visio and closed
               ' again with the save flag set from blnWarnings.
               gProcessObjects.Maps.BeginVisioScope(strFileName)
               gProcessObjects.Maps.EndVisioScope(strFileName, Not blnWarnings, True, True)
           Finally
               If memmapFile IsNot Nothing Then memmapFile.Dispose()
           End Try

       End Sub
       Friend Property Status() As trUpdateStatus
           Get
               Status = mlngUpdateStatus
           End Get
           Set(ByVal Value As trUpdateStatus)
               mlngUpdateStatus = Value
           End Set
       End Property
       ''' <summary>
       ''' Applies the chosen node formatting to every loaded map in turn, one Visio scope per map
       ''' through UpdateNodeFormat. The outer Try guarantees that the progress end, the rollback
       ''' handling, file-change processing and the session end all run even if the per-map loop
       ''' fails.
       ''' </summary>
       Friend Sub UpdateFormat(ByVal lngShapeType As trUpdateShapeType, ByVal blnUpdateBorderColour As Boolean, ByVal blnUpdateTextColour As Boolean, ByRef objBorderColour As Color, ByRef objTextColour As Color, ByVal blnUpdateAllShapes As Boolean, ByVal lngNodeLayout As trNodeLayout)
           '*======================================================================================================================================================
           'Purpose:   Updates the formatting of the shapes of lngShapeType in all the maps. Uses the parameters taken from the calling form
           'Inputs:    lngShapeType -  the type of shape to be updated. At this stage only trNode is valid.
           '           blnUpdateBorderColour - boolean, true if the Border colours are to be updated
           '           blnTextColour - boolean, true if the Text colours are to be updated
           '           blnUpdateAllShapes - boolean, true if all shapes of the current type are to be changed,
           '           false if only the Master shape is to be modified, and thus the type of all subsequent shapes
           '           from drill-down mapping that link to the type
           'Outputs:   -
           '*======================================================================================================================================================

           Dim strFileName As String
           Dim blnVisioRunning As Boolean

           blnVisioRunning = False
           Dim colFilesToBeUpdated As Collection
           colFilesToBeUpdated = New Collection

           Dim rollbackActions As New clsRollback

           Try
               rollbackActions.InitiateRollbackSession("Format Shape")
               If (ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive) Then
                   gfrmMainMDI.ProcessFileChanges = False
               End If
               ' Visio's running state is captured once, before any map is processed, and Visio is
               ' closed after the loop only if it was not running at the start.
               blnVisioRunning = gProcessObjects.IsVisioRunning
               For Each objItem As Map In gProcessObjects.Maps
                   colFilesToBeUpdated.Add(objItem.FullPathAndFileName)
               Next

               gEventProgress.RaiseProgressBegin("Formatting shapes", colFilesToBeUpdated.Count, ProcessNavigatorConstants.MessageStatus.trLow, True)

               ' When the user cancels, later files are skipped but not exited from, so each
               ' remaining file still raises a progress increment. For example, with three maps
               ' and a cancel during the first, two more increments follow with no formatting.
               For Each strFileName In colFilesToBeUpdated
                   Try
                       If gEventProgress.Cancelled = False Then


                           ' Only lngNode has a case; any other value does nothing for the file
                           ' but still counts one progress step.
                           Select Case lngShapeType
                               Case trUpdateShapeType.lngNode
                                   Call UpdateNodeFormat(strFileName, blnUpdateBorderColour, blnUpdateTextColour, objBorderColour, objTextColour, blnUpdateAllShapes, lngNodeLayout)
                           End Select
                       End If
                   Catch exCOM As System.Runtime.InteropServices.COMException
                       Select Case exCOM.ErrorCode
                           Case -2147023170
                               Dim strError As String
                               Dim strReason As String
                               strError = "There was a problem when trying to update the format of '" & strFileName & "'."
                               strReason = "This map could not be opened in Visio. It may have been created in a newer version of Visio than the one being used here."
                               Call gEventProgress.RaiseAnticipatedExceptionFromString(strError, strReason)
                           ' When Visio rejects the call, a message about Visio not responding is
                           ' reported instead of a file-specific one.
                           Case -2147418111 'RPC call was rejected. Typically Visio was busy handling a message box
                               Dim strError As String
                               Dim strReason As String
                               strError = "A problem occurred formatting shapes."
                               strReason = "Visio doesn't appear to be responding." & Environment.NewLine & "Check whether Visio is already open, and close any open Visio dialogs. Then try again."
                               Call gEventProgress.RaiseAnticipatedExceptionFromString(strError, strReason)
                           Case Else
                               Dim strError As String
                               strError = "There was a problem when trying to update the format of '" & strFileName & "'."
                               Call gEventProgress.RaiseUnanticipatedException(strError, exCOM)
                       End Select

                   Catch exNull As NullReferenceException
                       Dim strError As String
                       Dim strReason As String
                       If lngShapeType = trUpdateShapeType.lngNode Then
                           strReason = "Node is not availabe."
                       Else
                           strReason = "Master not available."
                       End If
                       strError = "There was a problem when trying to update the format of '" & strFileName & "'."

                       Call gEventProgress.RaiseAnticipatedExceptionFromString(strError, "")
                       Call gEventProgress.RaiseAnticipatedExceptionFromString(strReason & " Please unload this map and contact Renvarex Support.", "")

                   Catch exOther As Exception
                       Dim strError As String
                       strError = "There was a problem when trying to update the format of '" & strFileName & "'."
                       Call gEventProgress.RaiseUnanticipatedException(strError, exOther)
                   Finally
                       gEventProgress.RaiseProgressIncrement(strFileName, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                   End Try
               Next

               If blnVisioRunning = False Then
                   gProcessObjects.CloseVisio()
               End If

           Catch exOther As Exception
               Call gEventProgress.RaiseUnanticipatedException("A problem occurred formatting shapes.", exOther)
           Finally
               ' Cancellation is judged when the operation ends. A cancelled run restores the
               ' rollback, so changes to maps already formatted are undone, while a completed run
               ' keeps them.
               If gEventProgress.Cancelled = True Then
                   gEventProgress.RaiseProgressEnd("Formatting shapes cancelled by user", ProcessNavigatorConstants.MessageStatus.trLow, False)
                   rollbackActions.RestoreRollback()
               Else
                   gEventProgress.RaiseProgressEnd("Completed formatting shapes", ProcessNavigatorConstants.MessageStatus.trLow, False)
               End If

               gEventProgress.CancelCompleted()
               If (ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive) Then
                   gfrmMainMDI.ProcessFileChanges = True
               End If
               rollbackActions.TerminateRollbackSession()
               rollbackActions = Nothing

           End Try
       End Sub


       ''' <summary>
       ''' Opens one map in a Visio scope and applies border colour, then text colour, then layout.
       ''' Each later step runs only while mlngFormatCancelStatus is still trActive. The scope is
       ''' ended with a save flag that is True only if all steps returned without an exception.
       ''' </summary>
       Private Sub UpdateNodeFormat(ByVal strFile As String, ByVal blnUpdateBorderColour As Boolean, ByVal blnUpdateTextColour As Boolean, ByRef objBorderColour As Color, ByRef objTextColour As Color, ByVal blnUpdateAllShapes As Boolean, ByVal lngNodeLayout As trNodeLayout)
           '*======================================================================================================================================================
           'Purpose:   Updates the formatting of Nodes in precalc and refine maps
           'Inputs:    strFile - the file in which node formatting is to be changed
           'Outputs:   -
           '*======================================================================================================================================================
           Dim objMap As Map

           'The application can run into inconsistencies between the file on disk and the
           'version in Visio. To prevent these errors from affecting modifications to (at least some) shapes,
           'each set of changes is processed in a separate Visio scope.

           objMap = Nothing
           Try
               gProcessObjects.Maps.BeginVisioScope(strFile)
               objMap = gProcessObjects.Maps.Item(strFile)
           Catch exCOM As System.Runtime.InteropServices.COMException
               Dim strError As String
               Dim strReason As String
               strError = """" & strFile & """ could not be opened in Visio, and so the format cannot be applied."

               ' Three known COM error codes become anticipated messages with a hint to the user,
               ' and objMap stays Nothing so the map is skipped. Any other COM error is rethrown
               ' to UpdateFormat's COM handler.
               Select Case exCOM.ErrorCode
                   Case -2032466955, -2032465538
                       strReason = "Check whether this file can be opened in Visio."

                   Case -2032466468
                       strReason = "Check that no-one else is accessing the file."

                   Case Else
                       Throw
               End Select
               Call gEventProgress.RaiseAnticipatedExceptionFromString(strError, strReason)
           End Try

           ' A skipped map never reaches EndVisioScope; only a map that was retrieved has its
           ' scope ended.
           If Not objMap Is Nothing Then
             Dim blnFormatted As Boolean = False
             Try
               If blnUpdateBorderColour = True Then
                   Call UpdateNodeBorderColour(objMap, objBorderColour, blnUpdateAllShapes)
               End If
               ' A ProgressDone handler in the border step can change the cancel status, which
               ' stops the text and layout steps for this map.
               If mlngFormatCancelStatus = AssemblyConstants.enumCancelStatus.trActive Then
                   If blnUpdateTextColour = True Then
                       Call UpdateNodeTextColour(objMap, objTextColour, blnUpdateAllShapes)
                   End If
                   If mlngFormatCancelStatus = AssemblyConstants.enumCancelStatus.trActive Then

                       Call SetNodeLayout(objMap, lngNodeLayout, blnUpdateAllShapes)
                   End If

               End If
               ' This is reached only if none of the steps threw. An exception leaves blnFormatted
               ' False, so the Finally ends the scope without saving, and the exception then goes
               ' on to UpdateFormat.
               blnFormatted = True
             Finally
               objMap = Nothing
               ' A failed update is not saved, but its scope is still ended so the map is closed.
               gProcessObjects.Maps.EndVisioScope(strFile, blnFormatted)
             End Try

           End If

       End Sub

       ''' <summary>
       ''' Sets the title and version order on the map's Node master, and on every node when
       ''' blnUpdateAllShapes is True. It raises no progress events and does not check the cancel
       ''' status.
       ''' </summary>
       Private Sub SetNodeLayout(ByRef objMap As Map, ByVal lngNodeLayout As trNodeLayout, ByVal blnUpdateAllShapes As Boolean)
           Dim objShape As Node
           Dim blnSwapTitle As Boolean

           Select Case lngNodeLayout
               Case trNodeLayout.lngTitleTop
                   blnSwapTitle = True
               Case trNodeLayout.lngVersionTop
                   blnSwapTitle = False
           End Select

           ' The master is always updated, so new nodes take the layout even when existing shapes
           ' are left alone.
           DirectCast(objMap.MasterElementBase("Node"), Node).SwapTitle = blnSwapTitle
           If blnUpdateAllShapes Then

               For Each objShape In objMap.Nodes
                   objShape.SwapTitle = blnSwapTitle
               Next objShape

           End If

       End Sub
       ''' <summary>
       ''' Points the Node master, and optionally every node, at a shared border style whose fill
       ''' colour is set to the chosen colour. It raises ProgressDone after each shape so a handler
       ''' can stop the work.
       ''' </summary>
       Private Sub UpdateNodeBorderColour(ByRef objMap As Map, ByRef objBorderColour As Color, ByVal blnUpdateAllShapes As Boolean)
           '*======================================================================================================================================================
           'Purpose:   Changes the formatting of precalc Nodes
           'Inputs:    objMap- the map object in which Node formating is to be changed
           '           objBorderColour - the new colour for the Node border
           '           blnUpdateAllShapes - boolean, true if all shapes of the current type are to be changed,
           '           false if only the Master shape is to be modified, and thus the type of all subsequent shapes
           '           from drill-down mapping that link to the type
           'Outputs:   -
           '*======================================================================================================================================================

           Dim objMaster As Node
           Dim objShape As Node
           Dim objStyle As Style
           Dim objStyles As Styles

           ' The master is retrieved here and cast implicitly to Node, which Option Strict Off
           ' allows.
           objMaster = objMap.MasterElementBase("Node")

           objStyles = objMap.Styles

           ' The named style is reused if it exists and created otherwise, so repeated runs do not
           ' add duplicate styles.
           If objStyles.Exists("Proc Nav Node Border") Then
               objStyle = objStyles.Item("Proc Nav Node Border")
           Else
               objStyle = objStyles.Add("Proc Nav Node Border")
           End If
           ' The style colour is changed before the cancel check, so the style itself is updated
           ' even when no shape is then switched to it.
           objStyle.FillColour = objBorderColour
           objStyle = Nothing
           objStyles = Nothing

           If mlngFormatCancelStatus = AssemblyConstants.enumCancelStatus.trActive Then
               objMaster.BorderStyle = "Proc Nav Node Border"
               ' The file name is passed in lower case. The cancel status goes ByRef, so its value
               ' after this line reflects what the handler set.
               RaiseEvent ProgressDone(LCase(objMap.FileName), objMaster.Name, mlngCurrentIntermediate, mlngCurrentTotal, mlngFormatCancelStatus)
               objMaster = Nothing

               If blnUpdateAllShapes Then
                   ' The status is checked before each node; once a handler sets it to anything
                   ' but trActive, the remaining nodes keep their current border style.
                   For Each objShape In objMap.Nodes
                       If mlngFormatCancelStatus = AssemblyConstants.enumCancelStatus.trActive Then
                           objShape.BorderStyle = "Proc Nav Node Border"
                           RaiseEvent ProgressDone(LCase(objMap.FileName), objShape.Name, mlngCurrentIntermediate, mlngCurrentTotal, mlngFormatCancelStatus)

                       Else
                           Exit For
                       End If
                   Next objShape
               End If
           End If

       End Sub

       ''' <summary>
       ''' Does for text what UpdateNodeBorderColour does for borders: it sets a shared title
       ''' style's text colour and points the Node master, and optionally every node, at that style.
       ''' ProgressDone can stop the work after any shape.
       ''' </summary>
       Private Sub UpdateNodeTextColour(ByRef objMap As Map, ByRef objTextColour As Color, ByVal blnUpdateAllShapes As Boolean)
           '*======================================================================================================================================================
           'Purpose:   Changes the formatting of pre-calc and refine Nodes
           'Inputs:    objMap- the map object in which Node formatting is to be changed
           '           objTextcolour - the new colour for the Node text
           '           blnUpdateAllShapes - boolean, true if all shapes of the current type are to be changed,
           '           false if only the Master shape is to be modified, and thus the type of all subsequent shapes
           '           from drill-down mapping that link to the type
           'Outputs:   -
           '**************************************************************************************************************

           Dim objMaster As Node
           Dim objShape As Node
           Dim objStyles As Styles
           Dim objStyle As Style

           objMaster = objMap.MasterElementBase("Node")
           objStyles = objMap.Styles


           ' The style is reused or created by name, so repeated runs update one style rather than
           ' adding more.
           If objStyles.Exists("Proc Nav Node Title") Then
               objStyle = objStyles.Item("Proc Nav Node Title")
           Else
               objStyle = objStyles.Add("Proc Nav Node Title")
           End If
           objStyle.TextColour = objTextColour
           objStyle = Nothing
           objStyles = Nothing

           If mlngFormatCancelStatus = AssemblyConstants.enumCancelStatus.trActive Then
               ' Only after the master is updated does the loop over existing nodes run, and only
               ' when blnUpdateAllShapes is True.
               objMaster.TextStyle = "Proc Nav Node Title"
               RaiseEvent ProgressDone(LCase(objMap.FileName), objMaster.Name, mlngCurrentIntermediate, mlngCurrentTotal, mlngFormatCancelStatus)
               objMaster = Nothing

               If blnUpdateAllShapes Then
                   For Each objShape In objMap.Nodes
                       ' This is the same per-node cancel check as for borders: once the status is
                       ' no longer trActive, the remaining nodes are left as they are.
                       If mlngFormatCancelStatus = AssemblyConstants.enumCancelStatus.trActive Then
                           objShape.TextStyle = "Proc Nav Node Title"
                           RaiseEvent ProgressDone(LCase(objMap.FileName), objShape.Name, mlngCurrentIntermediate, mlngCurrentTotal, mlngFormatCancelStatus)

                       Else
                           Exit For
                       End If
                   Next
               End If
           End If

       End Sub

       ''' <summary>
       ''' Runs the checks in a fixed order and returns the first one that fails: specified, exists,
       ''' readable, then inside the multi-map root. For example, an existing, readable folder
       ''' outside the root gives trFolderNotInMultiMapRoot.
       ''' </summary>
       Friend Function ValidateSourceFolder(ByVal strSource As String) As ProcessNavigatorConstants.enumPathValidation
           '*===========================================================================================
           'Purpose:   Checks that the source folder is given, exists, is readable and lies within the multi-map root
           'Inputs:    strSource - the source folder
           'Outputs:   -
           '*===========================================================================================
           Dim lngEvalResult As ProcessNavigatorConstants.enumPathValidation = ProcessNavigatorConstants.enumPathValidation.trValid 'success
           ' In Visual Basic, a string compared with "" also matches Nothing, so a Nothing source
           ' gives trFolderNotSpecified without reaching the file system checks.
           If strSource <> "" Then
               If FileSupport.PathExists(strSource) Then
                   If FileSupport.IsPathReadable(strSource) Then
                       ' The multi-map root is read from ProcessNavigatorSupport on each call,
                       ' with True passed to both that property and the containment check.
                       If FileSupport.IsPathWithinPath(strSource, ProcessNavigatorSupport.MultiMapRoot(True), True) = True Then
                           lngEvalResult = ProcessNavigatorConstants.enumPathValidation.trValid
                       Else
                           lngEvalResult = ProcessNavigatorConstants.enumPathValidation.trFolderNotInMultiMapRoot
                       End If
                   Else
                       lngEvalResult = ProcessNavigatorConstants.enumPathValidation.trFolderNotReadable
                   End If
               Else
                   lngEvalResult = ProcessNavigatorConstants.enumPathValidation.trFolderDoesNotExist
               End If
           Else
               lngEvalResult = ProcessNavigatorConstants.enumPathValidation.trFolderNotSpecified
           End If
           ValidateSourceFolder = lngEvalResult
       End Function
       ''' <summary>
       ''' Nothing and "" both give trEmpty, because Visual Basic string equality treats Nothing as
       ''' an empty string; any other string, even whitespace, gives trValid.
       ''' </summary>
       Friend Function ValidateSearchFor(ByVal strSearchFor As String) As enumStringValidation
           If strSearchFor = "" Then
               ValidateSearchFor = enumStringValidation.trEmpty
           Else
               ValidateSearchFor = enumStringValidation.trValid
           End If
       End Function
   End Class
