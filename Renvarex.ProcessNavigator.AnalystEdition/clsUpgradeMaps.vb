' Re-saves every Visio-backed document the process model holds: maps, process hierarchies,
' planning charts and E2E diagrams. Upgrade is the entry point. It notes whether Visio was already
' running, sizes the progress bar from the four collection counts, turns off change tracking and
' hands off to PerformUpgrade, then closes Visio only if it was not running at the start.
' PerformUpgrade takes a snapshot of every document path, forces unattended run mode so no prompts
' appear, and opens and closes each document in turn inside a Visio scope. Errors on a single file
' are reported and skipped; only a Visio that isn't responding stops the batch, and Upgrade
' reports it.
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Friend Class clsUpgradeMaps
    ''' <summary>
    ''' Holds the document currently inside its Visio scope while PerformUpgrade works on it; it is
    ''' set from the matching collection after BeginVisioScope and reset to Nothing in the per-file
    ''' Finally, so it never carries over to the next file.
    ''' </summary>
    Private WithEvents mobjDocument As DocumentBase
#Region "Base functionailty"
    ''' <summary>
    ''' The batch runs only when fi is Nothing; blnWithSave is passed straight to PerformUpgrade,
    ''' which gives it as the save argument of EndVisioScope for every document.
    ''' </summary>
    Public Sub Upgrade(ByVal blnWithSave As Boolean, Optional fi As IO.FileInfo = Nothing)
        Const CstrFunctionDesc As String = "Saving All Visio Documents to HTML"
        Dim blnAlreadyOpen As Boolean
        Dim intTotalFiles As Integer
        Dim strMessageText, strMessageHelp As String
        Dim blnNewWayOfWorking As Boolean = True 'part of 68857

        Try


            ' Captured before anything touches Visio so that the end of the method knows whether
            ' this run started Visio and should close it again.
            blnAlreadyOpen = (gProcessObjects.IsVisioRunning)

            ' In unattended or non-interactive modes a line is logged saying whether a running
            ' Visio was found; interactive modes log nothing here.
            Select Case ProcessNavigatorSupport.RunMode
                Case ProcessNavigatorConstants.enumRunMode.trUnattended, _
                     ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive
                    If blnAlreadyOpen Then
                        gEventProgress.ReportEvent( _
                            GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineHTMLVisioOpen))
                    Else
                        gEventProgress.ReportEvent( _
                            GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineHTMLVisioNotFound))
                    End If
            End Select


            If fi Is Nothing Then
                'Estimate number of docs
                intTotalFiles = gProcessObjects.Maps.Count
                ' Example: 3 maps, 1 process hierarchy, no planning charts and 2 E2E diagrams give
                ' 6, which becomes the progress bar's maximum; PerformUpgrade advances it once per
                ' file, failed files included.
                intTotalFiles += gProcessObjects.ProcessHierarchies.Count
                intTotalFiles += gProcessObjects.PlanningCharts.Count
                intTotalFiles += gProcessObjects.E2EDiagrams.Count

                ' With no documents, no progress begins and Visio is left alone, but the Finally
                ' block still raises the end event and sets change tracking back on.
                If intTotalFiles > 0 Then

                    ' Disable mark as modified/saved events
                    If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then _
                               gfrmMainMDI.ProcessFileChanges = False

                    'Start things off
                    gEventProgress.RaiseProgressBegin( _
                         "Saving " & intTotalFiles & " files", _
                         intTotalFiles, _
                         ProcessNavigatorConstants.MessageStatus.trLow, _
                         True)


                    ' PerformUpgrade changes RunMode while it runs but restores it before
                    ' returning or rethrowing, so the RunMode check below sees the caller's mode
                    ' again.
                    PerformUpgrade(blnWithSave)


                    ' A Visio instance that was already running is left open, so the user's own
                    ' session is not closed.
                    If Not blnAlreadyOpen Then
                        If ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trUnattended Then _
                            gEventProgress.ReportEvent( _
                            GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineHTMLVisioClosing))
                        gProcessObjects.CloseVisio()

                    End If

                End If
            End If

        Catch exCOM As System.Runtime.InteropServices.COMException
            Select Case exCOM.ErrorCode
                ' This code reaches here when PerformUpgrade rethrows for a Visio that isn't
                ' responding; it is reported as an anticipated problem with advice rather than as
                ' an unanticipated failure.
                Case CInt(&H80010001)
                    strMessageText = "Visio isn't responding. It may already be open, and waiting for user-input."
                    strMessageHelp = "If so, close Visio and try the upgrade again."
                    gEventProgress.RaiseAnticipatedExceptionFromString(strMessageText, strMessageHelp)
                    gEventProgress.RaiseProgressEnd("Failure Saving", ProcessNavigatorConstants.MessageStatus.trLow, False)
                Case Else
                    gEventProgress.RaiseUnanticipatedException("Failure Saving", exCOM)
            End Select
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Failure Saving", ex)
        Finally
            ' Cancellation is reported in place of the normal end message, and CancelCompleted is
            ' called either way.
            If Cancelled Then
                gEventProgress.RaiseProgressCancel("Save cancelled by user")
            Else
                gEventProgress.RaiseProgressEnd( _
                                "End of Save", _
                                ProcessNavigatorConstants.MessageStatus.trLow, _
                                False)
            End If
            gEventProgress.CancelCompleted()

            ' re-enable mark as modified/saved events
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then _
                    gfrmMainMDI.ProcessFileChanges = True

        End Try

    End Sub

    ''' <summary>
    ''' Opens and closes every document once, passing blnSave to EndVisioScope. Errors on one file
    ''' are reported and the loop moves on; a Visio that isn't responding restores RunMode and
    ''' propagates to Upgrade.
    ''' </summary>
    Private Sub PerformUpgrade(ByVal blnSave As Boolean, _
                               Optional ByVal fi As IO.FileInfo = Nothing)
        Const CstrFunctionDesc As String = "Saving All Visio Documents to HTML"

        Dim intCtr As Integer
        Dim enumRunMode As ProcessNavigatorConstants.enumRunMode
        Dim strFileName As String
        Dim enumDocType As ProcessNavigatorConstants.enumPNDocumentType
        Dim strMessageText As String, strMessageHelp As String
        Dim blnNewWayOfWorking As Boolean = True 'part of 68857

        ' Ensure prompts not generated.
        enumRunMode = ProcessNavigatorSupport.RunMode
        ' RunMode is restored after the loop completes, or before a Visio that isn't responding
        ' is passed up to Upgrade.
        ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trUnattended

        ' Paths are gathered into one Collection first, in the order maps, hierarchies, planning
        ' charts, E2E diagrams. Each path is later looked up in whichever collection
        ' GetPNDocumentType points to.
        Dim colFilesToBeProcessed As New Collection
        Dim omap As Map
        For Each omap In gProcessObjects.Maps
            colFilesToBeProcessed.Add(omap.FullPathAndFileName)
        Next
        Dim oProcessHierarchy As ProcessHierarchy
        For Each oProcessHierarchy In gProcessObjects.ProcessHierarchies
            colFilesToBeProcessed.Add(oProcessHierarchy.FullPathAndFileName)
        Next
        Dim oPlanningChart As PlanningChart
        For Each oPlanningChart In gProcessObjects.PlanningCharts
            colFilesToBeProcessed.Add(oPlanningChart.FullPathAndFileName)
        Next
        Dim oE2EDiagram As E2EDiagram
        For Each oE2EDiagram In gProcessObjects.E2EDiagrams
            colFilesToBeProcessed.Add(oE2EDiagram.FullPathAndFileName)
        Next


        For Each strFileName In colFilesToBeProcessed

            Try ' Non-Save errors recovery level
                ' Cancelled is checked before each file; once it is set, Exit For skips the
                ' remaining files, including the progress increment for the current one.
                If Not Cancelled Then
                    Dim isOpen As Boolean = False

                    enumDocType = gProcessObjects.GetPNDocumentType(strFileName)

                    'Only process if it is for the type asked for
                    Dim blnProcessFile As Boolean = True

                    Try ' Save errors recovery level

                        If blnProcessFile Then


                            gEventProgress.RaiseDisplayProgressMessage( _
                                "Saving " & strFileName, _
                                ProcessNavigatorConstants.MessageStatus.trLow)

                            ' Set before the open attempt so that the Finally below still ends the
                            ' Visio scope when BeginVisioScope or the Item lookup fails part way.
                            isOpen = True
                            gEventProgress.RaiseDisplayProgressMessage( _
                                "Loading " & strFileName & " in Visio", _
                                ProcessNavigatorConstants.MessageStatus.trLow)

                            ' Open
                            Try
                                ' A path whose type matches none of these cases is neither opened
                                ' nor closed here, but it still advances the progress bar.
                                Select Case enumDocType
                                    Case ProcessNavigatorConstants.enumPNDocumentType.trMap
                                        gProcessObjects.Maps.BeginVisioScope(strFileName)
                                        mobjDocument = gProcessObjects.Maps.Item(strFileName)
                                    Case ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
                                        gProcessObjects.ProcessHierarchies.BeginVisioScope(strFileName)
                                        mobjDocument = gProcessObjects.ProcessHierarchies.Item(strFileName)
                                    Case ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
                                        gProcessObjects.PlanningCharts.BeginVisioScope(strFileName)
                                        mobjDocument = gProcessObjects.PlanningCharts.Item(strFileName)
                                    Case ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
                                        gProcessObjects.E2EDiagrams.BeginVisioScope(strFileName)
                                        mobjDocument = gProcessObjects.E2EDiagrams.Item(strFileName)
                                End Select

                            Catch exCOM As System.Runtime.InteropServices.COMException
                                strMessageText = """" & strFileName & """" & " could not be opened in Visio, and so cannot be saved."
                                ' The listed codes are treated as known open failures: the user
                                ' gets advice, the exception is swallowed, and the file's scope is
                                ' still ended in Finally. Any other COM code is rethrown to the
                                ' save-level handler below.
                                Select Case exCOM.ErrorCode
                                    Case -2032466955, -2032465538
                                        strMessageHelp = "Check whether this file can be opened in Visio."
                                        gEventProgress.RaiseAnticipatedExceptionFromString(strMessageText, strMessageHelp)
                                    Case -2032466468
                                        strMessageHelp = "Check that no-one else is accessing the file."
                                        gEventProgress.RaiseAnticipatedExceptionFromString(strMessageText, strMessageHelp)
                                    Case Else
                                        Throw
                                End Select
                            End Try

                        End If

                    Catch exCOM As System.Runtime.InteropServices.COMException
                        ' The not-responding code is rethrown to the outer per-file handler, which
                        ' restores RunMode and stops the batch; any other COM failure is reported
                        ' against this file only.
                        Select Case exCOM.ErrorCode
                            Case CInt(&H80010001)
                                Throw exCOM
                            Case Else
                                gEventProgress.RaiseUnanticipatedException("Failure Saving " & strFileName, exCOM)
                        End Select
                    Catch ex As Exception
                        gEventProgress.RaiseUnanticipatedException("Failure Saving " & strFileName, ex)
                    Finally
                        ' Closes through the same collection used to open, chosen by the
                        ' enumDocType found in this iteration.
                        If isOpen Then
                            gEventProgress.RaiseDisplayProgressMessage( _
                                "Closing file", _
                                ProcessNavigatorConstants.MessageStatus.trLow)
                            Select Case enumDocType
                                Case ProcessNavigatorConstants.enumPNDocumentType.trMap
                                    gProcessObjects.Maps.EndVisioScope(strFileName, blnSave, True, True)
                                Case ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
                                    gProcessObjects.ProcessHierarchies.EndVisioScope(strFileName, blnSave, True, True)
                                Case ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
                                    gProcessObjects.PlanningCharts.EndVisioScope(strFileName, blnSave, True, True)
                                Case ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
                                    gProcessObjects.E2EDiagrams.EndVisioScope(strFileName, blnSave, True, True)
                            End Select
                        End If

                        mobjDocument = Nothing

                        intCtr += 1

                        ' Let Windows do an 'idle' period
                        ProcessNavigatorSupport.DoEvents()

                    End Try


                Else
                    Exit For
                End If
            Catch exCOM As System.Runtime.InteropServices.COMException When exCOM.ErrorCode = CInt(&H80010001)
                ' Visio isn't responding: the batch stops here, and Upgrade reports it.
                ProcessNavigatorSupport.RunMode = enumRunMode
                ' A bare Throw keeps the original COMException, so Upgrade's handler sees the same
                ' ErrorCode and picks its not-responding branch.
                Throw
            Catch ex As Exception

                ' Any other error reaching this level is reported, and the loop moves on to the
                ' next file.
                gEventProgress.RaiseUnanticipatedException("Failure Saving " & strFileName, ex)

            End Try

            ' Reached for every file not skipped by cancellation, whether it succeeded or failed,
            ' so a run without a cancel advances the bar exactly as many steps as the total
            ' Upgrade computed.
            gEventProgress.RaiseProgressIncrement(strFileName, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)

        Next

        ' restore run mode
        ProcessNavigatorSupport.RunMode = enumRunMode


    End Sub

    ''' <summary>
    ''' Reads the flag from gEventProgress on every access. A cancel raised while a file is being
    ''' processed takes effect at the next loop iteration, and it decides which closing event
    ''' Upgrade raises.
    ''' </summary>
    Friend ReadOnly Property Cancelled() As Boolean
        Get
            Return gEventProgress.Cancelled
        End Get
    End Property

#End Region

End Class
