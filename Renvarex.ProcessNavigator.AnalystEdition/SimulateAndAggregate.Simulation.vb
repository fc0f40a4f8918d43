Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Collections.ObjectModel
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper


Partial Public Class SimulateAndAggregate


    Protected Sub Simulate(ByVal objE2EP As E2EP)
        Dim objStartDeliverables As Collection(Of ElementBase)


        objStartDeliverables = objE2EP.StartPoints
        ' Path ranks must be set before any run, because token ordering and the stall fallback
        ' both compare SimPathRank.
        ApplyPathRank(objStartDeliverables)


        gEventProgress.RaiseDisplayProgressMessage("Simulating E2EP from " & objE2EP.StartPointID & " to " & objE2EP.EndPointID, Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow)

        ' This must be set before SimulateTriggers, since SimulateComplexPath reads and extends
        ' mobjE2EP.ExecutionPaths.
        mobjE2EP = objE2EP

        Call SimInitialiseSimulation(objE2EP) 'preps work table

        Call SimulateTriggers(objE2EP)

    End Sub

    Private Sub SimulateTriggers(ByVal objE2EP As E2EP)
        Dim objStartElements As Collection(Of ElementBase)

        objStartElements = objE2EP.StartPoints
        ' Each start point is simulated and aggregated on its own; a cancel stops the loop without
        ' raising that start point's progress increment.
        For Each objStartDeliverable In objStartElements
            Try
                If gEventProgress.Cancelled = False Then
                    '--speed track for status monitoring
                    gEventProgress.RaiseDisplayProgressMessage("Simulation Commencing for " & objStartDeliverable.Name, Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow)
                    '--reset frequencies for next trigger
                    For Each objElement As ElementBase In gProcessObjects.AllElements(False, False)
                        ' Counts from the previous trigger are cleared here so they are not added
                        ' into this trigger's frequencies.
                        objElement.SimFrequencyOfOccurrence = 0
                        objElement.SimCumulativePassedTokensAllRuns.Clear()
                    Next
                    '--has this trigger been simulated in the scope of another?
                    If objStartDeliverable.SimSimulated = False Then
                        'set global - to be eased back at start of carrying explicit flow
                        TokenPass.StartLevel = objStartDeliverable.Level
                        ' Frequencies are reported and aggregated only when every run finished
                        ' without the three-failure stop.
                        If SimulateComplexPath(objStartDeliverable) Then
                            gEventProgress.RaiseDisplayProgressMessage("With respect to Trigger " & objStartDeliverable.Name & " on Map " & objStartDeliverable.ContainingNode.Name & " in file " & FileSupport.GetRelativePathFromMMR(objStartDeliverable.ParentMap.FullPathAndFileName), Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow)

                            gEventProgress.RaiseDisplayProgressMessage("the relative frequencies of occurrence are 1 apart from the following:   (if none shown then all objects happen once)", Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow)

                            For Each objElement As ElementBase In gProcessObjects.AllElements(True, False)
                                If objElement.SimCumulativePassedTokensAllRuns.Count > 0 Then
                                    ' The divisor is always SimulationRuns. For example, 150
                                    ' passed tokens over 100 runs gives 1.5. Elements that passed
                                    ' no tokens keep the 0 set above.
                                    Dim dblRelativeFreq As Double = objElement.SimCumulativePassedTokensAllRuns.Count / SimulationRuns
                                    objElement.SimFrequencyOfOccurrence = dblRelativeFreq
                                    If dblRelativeFreq <> 1 Then gEventProgress.RaiseDisplayProgressMessage(dblRelativeFreq.ToString & " for " & objElement.Name & " on Map " & objStartDeliverable.ContainingNode.Name & " in file " & FileSupport.GetRelativePathFromMMR(objStartDeliverable.ParentMap.FullPathAndFileName), Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow)
                                End If
                            Next
                            Call Aggregate(objStartDeliverable)
                        End If
                    End If
                Else
                    Exit For
                End If
            Catch ex As ApplicationException
                'Fix for going ga ga on a mapping file
                gEventProgress.RaiseAnticipatedExceptionFromString("Invalid Or Infinite Process.", "Simulation Halted on Current Path")
                objE2EP.IsInfinite = True
            End Try

            gEventProgress.RaiseProgressIncrement("Simulation complete for " & objStartDeliverable.Name, Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow, " End-to-End Processes")
        Next
    End Sub

    Private Function SimulateComplexPath(ByVal objStartDeliverable As ElementBase) As Boolean
        Dim intRun As Integer = 0
        Dim blnReturn As Boolean = True
        Dim intNoRunsProduced As Integer = 0
        Dim colTokenPasses As Collection(Of TokenPass)
        Dim colSuccessfulTokenPasses As Collection(Of TokenPass)
        Dim objTokenPass As TokenPass

        ' Runs stop after SimulationRuns, after a run sets blnReturn to False, or once 100
        ' execution paths exist.
        While intRun < SimulationRuns And blnReturn And mobjE2EP.ExecutionPaths.Count < 100
            gEventProgress.RaiseDisplayProgressMessage("Simulation " & intRun + 1, Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)

            SimInitialiseRun()          'this initialises the relevant SimProperties and clears the queue
            colTokenPasses = New Collection(Of TokenPass)
            colSuccessfulTokenPasses = New Collection(Of TokenPass)

            blnReturn = True            'Assume success until proven otherwise.

            mobjE2EP.OpenNewPath()

            If gEventProgress.Cancelled = False Then
                Dim strTokenName As String
                ' The token name uses the zero-based run index.
                strTokenName = "Token " & intRun.ToString
                'Start-up creates the first Token Pass which contains the first token that will flow in every direction
                objTokenPass = New TokenPass(objStartDeliverable, objStartDeliverable, strTokenName, 1, False)


                'After initialisation, everything's regimented.  But the TokenPass mechanism deals with queueing the subsequent steps

                colTokenPasses.Add(objTokenPass)
                objStartDeliverable.SimSimulated = True 'enable activity status
                For Each objTokenPass In colTokenPasses
                    '--speed track
                    objTokenPass.GivingElement.SimFrequencyOfOccurrence = 1 'set frequency of starter
                Next

                Dim intCurrentSweep As Integer = 0

                'Not really a sweep here.  This is the beginning of several iterations.

                Dim colElementsToBeProcessed As New Collection(Of ElementBase)

                While intCurrentSweep < SweepMax And colTokenPasses.Count > 0 And gEventProgress.Cancelled = False

                    colSuccessfulTokenPasses.Clear()
                    colElementsToBeProcessed.Clear()
                    'Tokens are released from generic elements in batches rather than one by one.
                    'In a single sweep, all generic objects fire once.  Any token processed by more than one sub-path
                    'then has an extra element in the queue for the next round of generic elements

                    '       The first role of this tier of processing is to reset primary status and load the next tranche

                    'This stage copies the contents of the queue to the successful queue.
                    'It does this carefully using an insertion process so that the token objects are moved to the successful queue in 
                    'order of their giving element's path rank.  This ensures that receiving elements are by definition processed in
                    'path rank order and that flows directly affected by tokens have 'arrived' before receiving elements are processed.

                    Dim objGreatestToken As TokenPass
                    ' This is a selection by highest giving-element SimPathRank. Because the test
                    ' is a strict ">", tokens with equal rank keep their queue order. Each pick
                    ' scans the whole queue, so the cost grows with the square of the queue size.
                    While colTokenPasses.Count > 0
                        objGreatestToken = colTokenPasses(0)
                        For Each tokTestToken In colTokenPasses
                            If tokTestToken.GivingElement.SimPathRank > objGreatestToken.GivingElement.SimPathRank Then
                                objGreatestToken = tokTestToken
                            End If
                        Next
                        mobjE2EP.AddObjectToPath(objGreatestToken) 'exec path diagram
                        colSuccessfulTokenPasses.Add(objGreatestToken)
                        colTokenPasses.Remove(objGreatestToken)
                    End While
                    colTokenPasses.Clear()

                    'In the light of the token release mechanism now iterate through the successful tokens to determine the next batch of tokens.
                    For Each tokTokenPass In colSuccessfulTokenPasses
                        'Distribute the SimCountDown and the received tokens to the receiving element
                        tokTokenPass.ReceivingElement.SimReceiveToken(tokTokenPass)
                        'load all the receiving elements in the successful group into a collection to ensure that 
                        'all receiving tokens are seeing in entirety before a new token is launched.
                        'This metthod ensures that all join elements are in order
                        If colElementsToBeProcessed.Contains(tokTokenPass.ReceivingElement) = False Then
                            colElementsToBeProcessed.Add(tokTokenPass.ReceivingElement)
                        End If
                    Next


                    'process start points in process flow order and group elements together
                    For Each objElement In colElementsToBeProcessed
                        'now process the tokens and add the additional batch to the queue, counting each as it's added
                        intCurrentSweep += objElement.SimProcessTokens(colTokenPasses, False) 'use a sweepmax counter to overcome possible infinite loop within the while loop
                    Next

                    If colTokenPasses.Count = 0 Then
                        'none of the tokens that have entered the queue were used by generic objects.  .
                        'there are tokens on the execution path which have more than one token on a join path at the time
                        'that the generic element tries to fire.  Maybe this token will bring the token onto the path needed
                        'to release the generic object.


                        'This situation may also be the result of data in the warehouse, otherwise recall that tokens cannot
                        'move backwards.  So a join will stop tokens on its secondary input branch potentially building up if
                        'the primary branch direct receivers cja join is too high in the process flow.

                        'Now process those tokens at a higher level and issue a warning message.

                        'Note also that two (usually beside) generic objects may each have a token in play, but each is waiting for a
                        'lower level to complete.  When those tokens move downstream join operators may allow the tokens to move
                        'await a token here to fire a join element.

                        Dim elmLeastElement As ElementBase = Nothing
                        ' When nothing was queued, the element with the lowest SimPathRank that is
                        ' still counting down and holds tokens this run is chosen. On equal rank,
                        ' the first one found wins.
                        For Each elmTestElement As ElementBase In gProcessObjects.AllElements(False, False)
                            If elmTestElement.SimCountdownToFire > 0 _
                            And elmTestElement.SimCumulativeReceivedTokensThisRunOnly.Count > 0 Then
                                'use this counter to wait for at least one token to exist if generic
                                If elmLeastElement Is Nothing Then
                                    elmLeastElement = elmTestElement
                                Else
                                    If elmTestElement.SimPathRank < elmLeastElement.SimPathRank Then
                                        elmLeastElement = elmTestElement
                                    End If
                                End If
                            End If
                        Next
                        ' Only one element is forced per stalled sweep. The True argument marks
                        ' this as the forced firing.
                        If elmLeastElement Is Nothing = False Then elmLeastElement.SimProcessTokens(colTokenPasses, True) 'we are at the lowest level in a token generating sense

                    End If

                    intCurrentSweep += 1

                    ProcessNavigatorSupport.DoEvents()
                End While


                ' A run counts as unproduced only when it ended by reaching SweepMax.
                If intCurrentSweep >= SweepMax Then
                    intNoRunsProduced += 1
                    ' This holds only when runs 0, 1 and 2 all hit SweepMax. If any of the first
                    ' three runs succeeds, later failures never stop the loop.
                    If intRun = 2 And intNoRunsProduced = 3 Then
                        gEventProgress.RaiseAnticipatedExceptionFromString("Three unsuccessful attempts have been made to simulate the process beginning with " _
                                                & objStartDeliverable.Name & " (E2EPID " _
                                                & CType(objStartDeliverable, ShapeBase).Properties("E2EPID").Value _
                                                & ") And it may Not therefore be a terminating process.", "Possible Infinite Loop")
                        blnReturn = False
                    End If
                End If
                If gEventProgress.Cancelled Then blnReturn = False
                intRun += 1

                ' This closes the path opened by OpenNewPath at the start of the run.
                mobjE2EP.ClosePath()
            Else
                blnReturn = False
                Exit While
            End If

            Dim lngRunRemainder As Long = 0
            ' The remainder is 0 on every 50th completed run (50, 100, ...), so progress is
            ' reported once per 50 runs and only while the simulation is still succeeding.
            Math.DivRem(CLng(intRun), 50L, lngRunRemainder)
            If blnReturn And lngRunRemainder = 0 Then
                gEventProgress.RaiseProgressIncrement(intRun & " runs complete", Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
            End If

        End While

        Return blnReturn

    End Function

End Class
