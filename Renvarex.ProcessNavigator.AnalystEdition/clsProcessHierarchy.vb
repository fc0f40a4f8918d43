Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Public Class clsProcessHierarchy
    Private mstrFileName As String  ' The path and name of the Process Hierarchy chart to be generated.


    ''' <summary>
    ''' On a rejected path a warning is reported and the name becomes an empty string. For a file
    ''' not yet on disk, the folder from GetExistingPath must be writable.
    ''' </summary>
    Public Property FullPathAndFileName() As String
        Get
            Return mstrFileName
        End Get
        Set(ByVal Value As String)
            If FileSupport.FileExists(Value) Then
                If FileSupport.IsFileWritable(Value) Then
                    mstrFileName = Value
                Else
                    ' File is read-only
                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDGNLFileIsReadOnly), ProcessNavigatorConstants.enumMessageType.trException)
                    mstrFileName = ""
                End If
            Else
                Dim strParentFolder As String
                strParentFolder = FileSupport.GetExistingPath(Value)

                If FileSupport.IsPathWritable(strParentFolder) Then
                    mstrFileName = Value
                Else
                    ' File's parent folder is invalid or inaccessible
                    gEventProgress.ReportEvent("The path '" & FileSupport.GetPath(Value) & "' is not accessible or could not be created. Please select another file.",
                                            ProcessNavigatorConstants.enumMessageType.trException)
                    mstrFileName = ""
                End If
            End If
        End Set
    End Property

    ' Creates a new Process Hierarchy file, replacing any file with the same name.
    Private Function CreateProcessHierarchyFile(strFileName As String) As ProcessHierarchy
        ' Returns Nothing when cancelled or when the template is read-only. The caller treats
        ' Nothing as a signal to stop.
        Dim objProcessHierarchy As ProcessHierarchy = Nothing

        ' Close any open versions, and delete the file if it already exists.
        If gProcessObjects.Maps.IsLoaded(strFileName) Then
            gProcessObjects.Maps.Delete(strFileName)
        End If

        If gProcessObjects.ProcessHierarchies.IsLoaded(strFileName) Then
            gProcessObjects.ProcessHierarchies.Delete(strFileName)
        End If

        ' File.Delete does not throw when the file is absent. The old file is removed before the
        ' cancel check, so cancelling here leaves no file at that path.
        If System.IO.File.Exists(strFileName) Then System.IO.File.Delete(strFileName)
        If Not Cancelled Then
            ' Create new Process Hierarchy file.
            Try
                objProcessHierarchy = gProcessObjects.ProcessHierarchies.CreateOrOpenProcessHierarchy(strFileName)
                gEventProgress.RaiseProgressIncrement("Created " & strFileName, ProcessNavigatorConstants.MessageStatus.trLow)
            Catch exTemplate As TemplateReadOnlyException
                objProcessHierarchy = Nothing
                gEventProgress.RaiseAnticipatedExceptionFromString("The process hierarchy could not be created.",
                                                                   "Ensure the template file """ & exTemplate.TemplateName & """ is not read-only, and then try generating the process hierarchy again.")
            End Try
        End If
        Return objProcessHierarchy
    End Function

    ' Generate a process hierarchy from the currently loaded maps.
    ' If blnLeaveChartOpen is set to True and Visio was not already open, the generated chart will be open when method ends.
    '
    ' Algorithm for creating a hierarchy being viewed as a tree, with leaf nodes created from a map:
    ' 1. Create level 1 process and level 2 processes based on the leaf nodes in the map.
    ' 2. It is now possible that the 2nd level processes are mergeable, as leaf nodes in the map can each have zero or more child processes.
    ' 3. Merge the 2nd level processes whose underlying leaf nodes in the map have matching StartPoint coordinates.
    ' 4. Finally, merge the 1st level processes (all of which are based on the the root node, which as it happens is the only level 1 node in the map).
    '
    ' NOTE: The routine above depends on two things;
    ' (a) that the map both exists and is up-to-date.
    ' (b) that the leaf nodes of the map are both level 2 process nodes, and that they define the StartPoints of the level 2 processes in the map
    Public Sub GenerateProcessHierarchy(blnLeaveChartOpen As Boolean)
        Dim objHierarchy As ProcessHierarchy = Nothing
        Dim objCurrentPage As ProcessHierarchyPage = Nothing
        Dim objProcess As Process
        Dim colProcesses As New Collection  ' Second-level processes pending construction of a DrawingPage.
        Dim colMapPages As Collection   ' Map pages in the current map.
        Dim objRootProcess As Process = Nothing ' Root-level process.
        Dim strHierarchyFileName As String
        Dim strErrorMessage As String, strMessageText As String
        ' VB Collection indexes start at 1.
        Dim intMapPageIndex As Integer = 1
        ' The chart file is created only when the first level 1 node is found. If no page has one,
        ' no file is deleted or created.
        Dim blnTopLevelNodeCreated As Boolean = False
        Dim blnStopped As Boolean = False
        Dim blnVisioAlreadyRunning As Boolean = False

        Try
            Try
                blnVisioAlreadyRunning = gProcessObjects.IsVisioRunning
                ' Outside the console process hierarchy mode, file change processing is paused
                ' here. The Finally block resumes it on every path.
                If Not ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = False
                colMapPages = gProcessObjects.Maps.MapPages

                ' The total is the page count plus 2. For example, 5 pages give 7, one of the
                ' extra steps being the file creation increment.
                gEventProgress.RaiseProgressBegin("Generating the Process Hierarchy", colMapPages.Count + 2, ProcessNavigatorConstants.MessageStatus.trLow, True)
                strHierarchyFileName = FullPathAndFileName
                If Not Cancelled Then
                    ' Loop through all maps in the maps collection, using only those that are toplevel maps with leaf nodes.
                    Do Until blnStopped OrElse Cancelled OrElse intMapPageIndex > colMapPages.Count
                        Dim objMapPage As MapPage
                        Dim objNode As Node

                        objMapPage = CType(colMapPages(intMapPageIndex), MapPage)
                        ' Background pages are skipped but still count one progress step.
                        If Not objMapPage.IsBackground Then
                            objNode = objMapPage.Node
                            If objNode Is Nothing Then
                                strMessageText = "The map page """ & objMapPage.Name & """ in the file """ & objMapPage.ParentMap.FullPathAndFileName & """ does not contain a Node."
                                strErrorMessage = "This map page and any child maps will not be included in the Process Hierachy unless a Node is added."
                                gEventProgress.RaiseAnticipatedExceptionFromString(strMessageText, strErrorMessage)
                            Else
                                If Not Cancelled Then
                                    ' If the leaf node is a root node, create a new toplevel process based on the root node, and add a second level child process to the chart for every leaf node in the map
                                    If objNode.Level = 1 Then
                                        If Not blnTopLevelNodeCreated Then
                                            objHierarchy = CreateProcessHierarchyFile(strHierarchyFileName)
                                            If objHierarchy Is Nothing Then
                                                blnStopped = True
                                            Else
                                                objCurrentPage = objHierarchy.ProcessHierarchyPages(1)
                                                ' This root is created without a node. It only
                                                ' parents the level 2 processes for layout and is
                                                ' deleted before saving.
                                                objRootProcess = objCurrentPage.CreateProcess()
                                                blnTopLevelNodeCreated = True
                                            End If
                                        End If
                                        If Not blnStopped Then
                                            objProcess = objCurrentPage.CreateProcess(objNode)
                                            objRootProcess.ConnectChild(objProcess, Process.enumChildType.trNode)
                                            ' Keyed by UniqueID. Collection.Add throws
                                            ' ArgumentException on a duplicate key, and that
                                            ' exception reaches the outer handler.
                                            colProcesses.Add(objProcess, objProcess.UniqueID)
                                            gEventProgress.RaiseDisplayProgressMessage("Laying out shapes", ProcessNavigatorConstants.MessageStatus.trLow)
                                            ' Layout is rerun after each process is added.
                                            objCurrentPage.LayoutShapes()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        gEventProgress.RaiseProgressIncrement(objMapPage.Name, ProcessNavigatorConstants.MessageStatus.trLow)
                        intMapPageIndex += 1
                    Loop

                    If Not Cancelled Then
                        ' Connect second level processes to the root process. If just the root map was loaded, don't attempt to connect it to itself!
                        If blnTopLevelNodeCreated Then
                            objProcess = Nothing
                            For Each objItem As Process In colProcesses
                                If Not Cancelled Then objRootProcess.DisconnectChild(objItem)
                            Next
                            If Not Cancelled Then
                                ' Remove the RootProcess, which was only used to provide a root for the child processes.
                                objRootProcess.Delete()
                                objCurrentPage.CenterDrawing()
                                If Not Cancelled Then
                                    gEventProgress.RaiseDisplayProgressMessage("Saving", ProcessNavigatorConstants.MessageStatus.trLow)
                                    objHierarchy.Save()
                                End If
                            End If
                        End If
                    End If
                End If
                ' Cleanup
                If objHierarchy IsNot Nothing Then gProcessObjects.ProcessHierarchies.Delete(objHierarchy.FullPathAndFileName)
            Catch exCOM As System.Runtime.InteropServices.COMException
                ' Only this COM error is reported as an anticipated problem. Every other
                ' COMException is rethrown to the outer handler and reported as unanticipated.
                Select Case exCOM.ErrorCode
                    Case -2147418111
                        ' The call was rejected by the called party.
                        ' Visio dialogs will often cause this result
                        strMessageText = "A problem occurred generating the next level."
                        strErrorMessage = "Visio doesn't appear to be responding." & Environment.NewLine & _
                                          "Check whether Visio is already open, and close any open Visio dialogs. Then try again."
                        gEventProgress.RaiseAnticipatedExceptionFromString(strMessageText, strErrorMessage)
                    Case Else
                        ' Not handled, so throw the exception back up to the calling routine
                        Throw
                End Select
            End Try
            ' Exception handlers
        Catch ex As Exception
            ' Every exception from the body ends here, so none reaches the caller.
            gEventProgress.RaiseUnanticipatedException("An error has occurred generating the process hierarchy.", ex)
        Finally
            If Not blnLeaveChartOpen Then
                ' Visio is closed only when this call found it not running. Otherwise only this
                ' chart is closed.
                If Not blnVisioAlreadyRunning Then
                    ' Close Visio if we opened it to generate the Process Hierarchy.
                    gProcessObjects.CloseVisio()
                Else
                    ' Close the processhierarchy chart if we opened it and it is still loaded (a
                    ' finished chart was already removed from the loaded hierarchies above).
                    If objHierarchy IsNot Nothing AndAlso gProcessObjects.ProcessHierarchies.IsLoaded(objHierarchy.FullPathAndFileName) Then gProcessObjects.ProcessHierarchies.EndVisioScope(objHierarchy.FullPathAndFileName, False, True, True)
                End If
            End If

            ' The progress end and CancelCompleted run on every path, including errors.
            If gEventProgress.Cancelled Then
                gEventProgress.RaiseProgressEnd("Generate Process Hierarchy cancelled by user.", ProcessNavigatorConstants.MessageStatus.trLow)
            Else
                gEventProgress.RaiseProgressEnd("Completed generating the Process Hierarchy", ProcessNavigatorConstants.MessageStatus.trLow)
            End If
            gEventProgress.CancelCompleted()
            If Not ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = True
        End Try
    End Sub

    ' Indicates whether the user requested to abort this operation.
    Friend ReadOnly Property Cancelled() As Boolean
        Get
            Return gEventProgress.Cancelled
        End Get
    End Property

End Class
