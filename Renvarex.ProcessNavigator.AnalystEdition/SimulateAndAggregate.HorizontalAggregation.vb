' Prepares and runs the simulation's aggregation steps over the process maps held in
' gProcessObjects. ValidateProperties checks decision branch probabilities and fills in missing
' ones. SimInitialiseSimulation and SimInitialiseAggregation reset per-element simulation state,
' and ApplyPathRank ranks elements outward from start deliverables to flag back loops. Aggregate
' optionally aggregates vertically and then calls AggregateHorizontally2, which writes one value
' per entry of mcolAggregateProperties onto mobjE2EP. SimRecurseAndAggregate also computes an
' aggregate, by a depth-first walk that shares mcolSimOnPathElements, mobjE2EP and
' mobjCurrentPathwayEndPoint across its recursive calls.
Option Strict Off
Option Explicit On
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.IO

Partial Public Class SimulateAndAggregate

  ''' <summary>
  ''' Holds the elements whose SimRecurseAndAggregate visit ended on an accepted path; a later visit
  ''' to an element already recursed reads its OnPath from membership here.
  ''' </summary>
  Private mcolSimOnPathElements As New Collections.Generic.List(Of ElementBase)

  ''' <summary>
  ''' Builds the library home page address from four parts joined in order: the web server root, the
  ''' fixed toolkit page with its query string, the name of mdirmmr's parent folder as the library
  ''' argument, and FolderNameWithoutMapsFor as the site argument. Each folder part ends with the
  ''' separator that FileSupport adds.
  ''' </summary>
  Private Function LibraryHomePage() As String

    Dim strMMRRoot As String
    strMMRRoot = FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorSupport.WebServerRoot)
    Dim strTBT As String
    ' Spaces are written as %20 because this text goes into an address unchanged.
    strTBT = "Renvarex%20Browser%20Toolkit%202011/MobileHomepage/frames.aspx?sitetype=click&library="
    Dim strLibraryRelativeToWebRoot As String
    strLibraryRelativeToWebRoot = FileSupport.EnsurePathWithTrailingSlash(mdirmmr.Parent.Name)
    Dim strProcessLibraryRelativeToWebRoot As String
    strProcessLibraryRelativeToWebRoot = FileSupport.EnsurePathWithTrailingSlash(FolderNameWithoutMapsFor)

    LibraryHomePage = strMMRRoot & strTBT & strLibraryRelativeToWebRoot & "&site=" & strProcessLibraryRelativeToWebRoot

  End Function

  ''' <summary>
  ''' Joins the values of the properties named strPropertyRootName plus "1", "2" and "3" into one
  ''' newline-separated cell text, skipping empty ones. For values "A", "" and "C" the result is
  ''' "A", a newline, then "C"; three empty values give "". The element must be a ShapeBase carrying
  ''' all three properties with non-Nothing values, or the cast or the Length call throws.
  ''' </summary>
  Private Function CreateCellContentFromTriplet(ByVal objElement As ElementBase, ByVal strPropertyRootName As String) As String

    Dim strContent As String
    strContent = ""

    Dim strValue1 As String, strValue2 As String, strValue3 As String
    strValue1 = DirectCast(objElement, ShapeBase).Properties(strPropertyRootName & "1").Value
    strValue2 = DirectCast(objElement, ShapeBase).Properties(strPropertyRootName & "2").Value
    strValue3 = DirectCast(objElement, ShapeBase).Properties(strPropertyRootName & "3").Value

    If strValue1.Length > 0 Then strContent = strValue1
    ' A separator is added only when earlier text exists, so a lone second value has no leading
    ' newline.
    If strValue2.Length > 0 Then
      If strContent.Length > 0 Then strContent = strContent & vbNewLine & strValue2 Else strContent = strValue2
    End If
    If strValue3.Length > 0 Then
      If strContent.Length > 0 Then strContent = strContent & vbNewLine & strValue3 Else strContent = strValue3
    End If
    CreateCellContentFromTriplet = strContent

  End Function

  ''' <summary>
  ''' Returns False if any decision's outgoing probabilities sum above 1, but keeps checking the
  ''' remaining decisions so each one is reported. Sums below 1 are repaired in place on the
  ''' relationships and do not fail validation.
  ''' </summary>
  Protected Function ValidateProperties() As Boolean

    Dim objDecision As ElementBase
    Dim dblTotalProbability As Double

    ValidateProperties = True

    For Each objDecision In gProcessObjects.Maps.Activities
      If DirectCast(objDecision, ShapeBase).SimIsDecision Then
        dblTotalProbability = 0
        For Each objRelationship As Relationship In objDecision.SimRelationshipsOut
          ' Summing as Decimal keeps totals such as 0.1 + 0.2 + 0.7 at exactly 1, which repeated
          ' Double addition may miss, so the exact comparison with 1 below does not reject valid
          ' decisions.
          dblTotalProbability = CDbl(CDec(dblTotalProbability) + CDec(objRelationship.SimProbability))
        Next
        If dblTotalProbability <> 1 Then
          Dim strMessage As String
          strMessage = "The decision With label " & objDecision.Name & vbNewLine & "On page " & objDecision.ContainingNode.Name & vbNewLine _
            & "In file " & DirectCast(objDecision.ParentMap, DocumentBase).FullPathAndFileName & vbNewLine & _
            "has invalid probabilities that sum To " & CStr(dblTotalProbability * 100) & "% On its outgoing branches."
          If dblTotalProbability > 1 Then
            gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, "Probabilities sum To greater Then 100%, simulation cannot proceed.")
            ValidateProperties = False
          Else
            gEventProgress.RaiseDisplayProgressMessage(strMessage & vbNewLine & "Probabilities sum To less than 100%. The remaining " & CStr((1 - dblTotalProbability) * 100) & "% will be automatically apportioned.", ProcessNavigatorConstants.MessageStatus.trLow)
            ' Counts the branches that already have a positive probability.
            Dim lngUnspecifiedBranches As Integer
            lngUnspecifiedBranches = 0
            For Each objRelationship As Relationship In objDecision.SimRelationshipsOut
              If objRelationship.SimProbability > 0 Then
                lngUnspecifiedBranches = lngUnspecifiedBranches + 1
              End If
            Next
            ' When every branch is positive, the shortfall is spread evenly over all of them: 0.4
            ' and 0.4 sum to 0.8, so each gains 0.1 and becomes 0.5. A decision with no outgoing
            ' branches lands here with both counts at zero, and the loop body never runs.
            If lngUnspecifiedBranches = objDecision.SimRelationshipsOut.Count Then
              For Each objRelationship As Relationship In objDecision.SimRelationshipsOut
                objRelationship.SimProbability = objRelationship.SimProbability + (1 - dblTotalProbability) / objDecision.SimRelationshipsOut.Count
              Next
            Else
              ' Otherwise only zero-probability branches share the shortfall. For 0.5, 0.2 and 0
              ' the total is 0.7 and the third branch receives 0.3; with two zero branches, each
              ' would receive 0.15.
              For Each objRelationship As Relationship In objDecision.SimRelationshipsOut
                If objRelationship.SimProbability = 0 Then objRelationship.SimProbability = (1 - dblTotalProbability) / (objDecision.SimRelationshipsOut.Count - lngUnspecifiedBranches)
              Next
            End If
          End If
        End If
      End If
    Next

  End Function

  ''' <summary>
  ''' Marks every element as touched with a frequency of 1, resets the Aggregated flag on all nodes,
  ''' aggregates vertically from each level-1 node and then calls Persist, with no horizontal pass.
  ''' </summary>
  Private Sub AggregateVerticallyOnly()

    For Each objElement As ElementBase In gProcessObjects.AllElements(False, False)
      objElement.SimTouchedBySimulation = True
      objElement.SimFrequencyOfOccurrence = 1
    Next

    For Each objNode As Node In gProcessObjects.Maps.Nodes
      objNode.Aggregated = False
    Next
    For Each objNode As Node In gProcessObjects.Maps.NodesAtLevel(1)
      AggregateVertically(objNode)
    Next

    Persist()

  End Sub

  Private Sub Aggregate(ByVal objSingleStartPoint As ElementBase)

    Dim blnWriteVerticallyAggregatedValuesToMap As Boolean
    ' The registry setting defaults to True when absent, so vertical aggregation runs unless it is
    ' switched off.
    blnWriteVerticallyAggregatedValuesToMap = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Simulation Write to Map", True))

    ' A cancelled run skips all aggregation, including the reset of node flags.
    If Not gEventProgress.Cancelled Then

      SimInitialiseAggregation()

      If blnWriteVerticallyAggregatedValuesToMap Then 'TouchedBySimulation is used on-map to show pathways 
        ' Vertical aggregation covers only the nodes at the start point's level, and the progress
        ' total is that node count.
        gEventProgress.RaiseProgressBegin("Vertical Aggregation In Progress", gProcessObjects.Maps.NodesAtLevel(objSingleStartPoint.Level).Count, ProcessNavigatorConstants.MessageStatus.trLow, True)
        For Each objNode As Node In gProcessObjects.Maps.NodesAtLevel(objSingleStartPoint.Level)
          AggregateVertically(objNode)
          gEventProgress.RaiseProgressIncrement(objNode.Name, ProcessNavigatorConstants.MessageStatus.trLow, " Maps")
        Next
        gEventProgress.RaiseProgressEnd("Vertical Aggregation Complete", ProcessNavigatorConstants.MessageStatus.trLow, False)
      End If

      gEventProgress.RaiseDisplayProgressMessage("Horizontal Aggregation In Progress For " & objSingleStartPoint.Name, ProcessNavigatorConstants.MessageStatus.trLow)
      ' Horizontal aggregation runs whether or not the vertical pass was enabled.
      AggregateHorizontally2(objSingleStartPoint)

    End If

  End Sub

  ''' <summary>
  ''' For each aggregate property, combines the values of shapes of its shape type that the
  ''' simulation touched and that sit on the start point's level. Each value is time-normalised and
  ''' weighted by its frequency of occurrence, and the result is forced onto mobjE2EP. The process
  ''' cycle efficiency is then derived from the written totals.
  ''' </summary>
  Private Sub AggregateHorizontally2(ByVal objSingleStartPoint As ElementBase)

    For Each objProperty As PropertiesXMLProperty In mcolAggregateProperties.Values
      Dim dblAggregate As Double
      Dim lngObjectCount As Integer

      ' MIN is seeded with the largest Double, so any qualifying value becomes the minimum, and an
      ' empty value is written when no element qualifies.
      If objProperty.AggregationMethod.ToUpper = "MIN" Then dblAggregate = Double.MaxValue Else dblAggregate = 0
      lngObjectCount = 0

      For Each objElement As ElementBase In gProcessObjects.AllElements(True, False)
        If objElement.ElementType = objProperty.Shapetype Then
          If objElement.SimTouchedBySimulation Then
            If objElement.Level = objSingleStartPoint.Level Then
              If objElement.ElementType <> ProcessNavigatorConstants.ShapeType.trNonRenvarexShape Then
                Select Case objProperty.AggregationMethod.ToUpper
                  Case "SUM", "AVERAGE"
                    dblAggregate = dblAggregate + TimeNormalisedPropertyValue(objElement, objProperty.Name) * objElement.SimFrequencyOfOccurrence
                  Case "MAX"
                    dblAggregate = Math.Max(dblAggregate, TimeNormalisedPropertyValue(objElement, objProperty.Name) * objElement.SimFrequencyOfOccurrence)
                  Case "MIN"
                    dblAggregate = Math.Min(dblAggregate, TimeNormalisedPropertyValue(objElement, objProperty.Name) * objElement.SimFrequencyOfOccurrence)
                End Select
                ' Under Option Strict Off the Double converts to Boolean, so only elements whose
                ' raw value is non-zero are counted; zero values still add to the sum but not to
                ' the count.
                If ProcessNavigatorSupport.CDblRenvarex(DirectCast(objElement, ShapeBase).Properties(objProperty.Name).Value) Then lngObjectCount = lngObjectCount + 1
              End If
            End If
          End If
        End If
      Next

      Select Case objProperty.AggregationMethod.ToUpper
        Case "AVERAGE"
          ' AVERAGE divides the frequency-weighted sum by that count: values 10 and 20 with
          ' frequencies 0.5 and 1 give (5 + 20) / 2 = 12.5. A zero count writes the text "#DIV/0!"
          ' instead of dividing.
          If lngObjectCount Then
            DirectCast(mobjE2EP, ShapeBase).Properties(objProperty.Name).ValueForce = (dblAggregate / lngObjectCount).ToString
          Else
            DirectCast(mobjE2EP, ShapeBase).Properties(objProperty.Name).ValueForce = "#DIV/0!"
          End If
        Case "MIN"
          If dblAggregate = Double.MaxValue Then
            DirectCast(mobjE2EP, ShapeBase).Properties(objProperty.Name).ValueForce = ""
          Else
            DirectCast(mobjE2EP, ShapeBase).Properties(objProperty.Name).ValueForce = dblAggregate.ToString
          End If
        Case Else
          DirectCast(mobjE2EP, ShapeBase).Properties(objProperty.Name).ValueForce = dblAggregate.ToString
      End Select

    Next

    'Compute backend efficiency values
    Try
      ' Double division by zero yields infinity or NaN rather than an exception, so a zero cycle
      ' time still writes a value. The Catch only absorbs failures while reading or writing the
      ' properties, which leaves the previous efficiency in place.
      DirectCast(mobjE2EP, ShapeBase).Properties("ProcessCycleEfficiency").ValueForce = CStr(TimeNormalisedPropertyValue(mobjE2EP, "ValueAddTime") / TimeNormalisedPropertyValue(mobjE2EP, "CycleTime"))
    Catch Ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Gives every element reachable from the start deliverables a rank equal to the length of the
  ''' longest route found to it, starting at 1. It then records each link from a higher-ranked
  ''' element to a lower-ranked one as a back loop on the source element. If A has rank 3 and links
  ''' to B with rank 2, B is added to A's BackLoopTargets; links between equal ranks are not
  ''' recorded.
  ''' </summary>
  Private Sub ApplyPathRank(ByVal colE2EStartDeliverables As Collections.ObjectModel.Collection(Of ElementBase))

    ' Ranks and flags are cleared on all elements first, so ranks left from an earlier run cannot
    ' block the raise in SimRecursePaths.
    For Each objElement As ElementBase In gProcessObjects.AllElements(False, False)
      objElement.SimRecursed = False
      objElement.SimPathRank = 0
    Next

    For Each objStartDeliverable As ElementBase In colE2EStartDeliverables
      gEventProgress.RaiseDisplayProgressMessage("Applying Path Rank", ProcessNavigatorConstants.MessageStatus.trLow)
      objStartDeliverable.SimPathRank = 1
      objStartDeliverable.SimRecursed = True
      SimRecursePaths(objStartDeliverable, objStartDeliverable)
    Next

    For Each objElement As ElementBase In gProcessObjects.AllElements(False, False)
      ' Unranked elements, which no start deliverable reaches, are skipped.
      If objElement.SimPathRank > 0 Then
        For Each objNextElement As ElementBase In objElement.OutputsAll(True)
          If objElement.SimPathRank > objNextElement.SimPathRank Then
            'Back-loop detected - record it as such
            objElement.BackLoopTargets.Add(objNextElement)
          End If
        Next
      End If
    Next

  End Sub

  Private Sub SimInitialiseRun()

    For Each objElement As ElementBase In gProcessObjects.AllElements(True, False)
      objElement.SimInitialiseRun()
    Next

  End Sub

  ''' <summary>
  ''' Clears per-element simulation flags, frequencies and start point lists, and sets every
  ''' aggregate property to "0" on elements that have it and are not OnSeabed(False). It then binds
  ''' each start point of objE2EP to it through DataHolder and zeroes the same properties on objE2EP
  ''' itself. The cleared SimRecursed flags are what SimRecurseAndAggregate needs before its walk.
  ''' </summary>
  Private Sub SimInitialiseSimulation(ByVal objE2EP As E2EP)

    For Each objElement As ElementBase In gProcessObjects.AllElements(True, False)
      objElement.SimSimulated = False
      objElement.SimRecursed = False
      objElement.SimPotentialStartPoints.Clear()
      objElement.SimFrequencyOfOccurrence = 0
      objElement.SimTouchedBySimulation = False
      For Each objProperty As PropertiesXMLProperty In mcolAggregateProperties.Values
        Try
          If Not objElement.OnSeabed(False) Then
            If DirectCast(objElement, ShapeBase).Properties.Contains(objProperty.Name) Then
              DirectCast(objElement, ShapeBase).Properties(objProperty.Name).Value = CStr(0)
            End If
          End If
        Catch ex As Exception
          ' do nothing: attempting to address properties on relationships throws exception. 
        End Try
      Next
    Next

    For Each objElement As ElementBase In objE2EP.StartPoints
      objElement.DataHolder = objE2EP
    Next

    For Each objProperty As PropertiesXMLProperty In mcolAggregateProperties.Values
      If DirectCast(objE2EP, ShapeBase).Properties.Contains(objProperty.Name) Then
        DirectCast(objE2EP, ShapeBase).Properties(objProperty.Name).Value = CStr(0)
      End If
    Next

  End Sub

  ''' <summary>
  ''' Clears the Aggregated flag on every node of every map and sets ValueAdded to "Mixed" on each
  ''' element that has that property and is not OnSeabed(True).
  ''' </summary>
  Private Sub SimInitialiseAggregation()

    'Looks like we may not have to reinitialise the Aggregated flag
    For Each objMap As Map In gProcessObjects.Maps
      For Each objNode As Node In objMap.Nodes
        objNode.Aggregated = False
      Next
    Next

    For Each objElement As ElementBase In gProcessObjects.AllElements(False, False)
      If DirectCast(objElement, ShapeBase).Properties.Contains("ValueAdded") Then
        If Not objElement.OnSeabed(True) Then
          DirectCast(objElement, ShapeBase).Properties("ValueAdded").Value = "Mixed"
        End If
      End If
    Next

  End Sub

  ''' <summary>
  ''' Depth-first walk that returns one property's aggregate over the shapes below objRootShape that
  ''' lead to an accepted end point. SimRecursed is never reset here, so a shape reached by a second
  ''' route returns an empty result carrying the OnPath of its first visit, and is counted only once.
  ''' </summary>
  Private Function SimRecurseAndAggregate(ByVal objRootShape As ElementBase, ByVal objAggregableProperty As PropertiesXMLProperty) As HorizontalRecursionResult

    ' The result starts at zero with OnPath False, so an early exit contributes nothing to its
    ' caller.
    SimRecurseAndAggregate = New HorizontalRecursionResult
    If objRootShape.SimRecursed Then
      ' An element still on the current recursion stack has SimRecursed set but is not yet in the
      ' list, so a link back into it reports OnPath False and a loop adds nothing.
      SimRecurseAndAggregate.OnPath = mcolSimOnPathElements.Contains(objRootShape)
      Exit Function
    Else
      objRootShape.SimRecursed = True
      ' Clears membership left from an earlier walk, so only this visit decides whether the
      ' element is added again at the end.
      mcolSimOnPathElements.Remove(objRootShape)
      Dim colOutputs As Collection
      colOutputs = objRootShape.OutputsAll(True)
      Dim colEndPoints As Collections.ObjectModel.Collection(Of ElementBase)
      colEndPoints = mobjE2EP.EndPoints
      ' A shape with no outputs ends a pathway. It is accepted when mobjE2EP names no end points
      ' or when it is one of them; any other leaf leaves OnPath False.
      If colOutputs.Count = 0 Then
        mobjCurrentPathwayEndPoint = objRootShape
        If colEndPoints Is Nothing Then
          SimRecurseAndAggregate.OnPath = True
        ElseIf colEndPoints.Count = 0 Then
          SimRecurseAndAggregate.OnPath = True
        ElseIf mobjCurrentPathwayEndPoint Is Nothing Then
          SimRecurseAndAggregate.OnPath = True
        ElseIf colEndPoints.Contains(mobjCurrentPathwayEndPoint) Then
          SimRecurseAndAggregate.OnPath = True
        End If
      End If
      For Each objNextElement As ElementBase In colOutputs
        Dim objRecursionResult As New HorizontalRecursionResult
        objRecursionResult = SimRecurseAndAggregate(objNextElement, objAggregableProperty)
        If objRecursionResult.OnPath Then SimRecurseAndAggregate.OnPath = True
        ' Only children that reach an accepted end point are merged, and any such child makes this
        ' shape on-path too.
        If objRecursionResult.OnPath Then
          SimRecurseAndAggregate.NonZeroObjectCount += objRecursionResult.NonZeroObjectCount
          Select Case objAggregableProperty.AggregationMethod.ToUpper
            Case "MIN"
              ' A zero running value is treated as unset, so children returning 0 and then 5 yield
              ' 5.
              If SimRecurseAndAggregate.AggregateValue = 0 Then
                SimRecurseAndAggregate.AggregateValue = objRecursionResult.AggregateValue
              Else
                SimRecurseAndAggregate.AggregateValue = Math.Min(SimRecurseAndAggregate.AggregateValue, objRecursionResult.AggregateValue)
              End If
            Case "MAX"
              SimRecurseAndAggregate.AggregateValue = Math.Max(SimRecurseAndAggregate.AggregateValue, objRecursionResult.AggregateValue)
            Case Else 'Includes SUM and AVERAGE
              SimRecurseAndAggregate.AggregateValue += objRecursionResult.AggregateValue
              'Incorporate the aggregated value of the property at this object i.e. the relationship on the current object
              Dim objRelationship As Relationship
              ' For SUM and AVERAGE, the link to the child also adds its own value, weighted by
              ' the child's frequency: a link value of 2 into a child with frequency 0.5 adds 1.
              objRelationship = objRootShape.MapPage.Relationships.GetItemBySourceTarget(DirectCast(objRootShape, ShapeBase).UniqueID, DirectCast(objNextElement, ShapeBase).UniqueID)
              If DirectCast(objRelationship, ShapeBase).Properties.Contains(objAggregableProperty.Name) Then
                Try
                  SimRecurseAndAggregate.AggregateValue += objNextElement.SimFrequencyOfOccurrence * ProcessNavigatorSupport.CDblRenvarex(DirectCast(objRelationship, ShapeBase).Properties(objAggregableProperty.Name).Value)
                Catch ex As Exception
                  ' do nothing: attempting to address properties on relationships throws exception. 
                End Try
              End If
          End Select
        End If
      Next
      ' The shape's own value is added only when the shape is on a path and the value is numeric.
      ' SUM and AVERAGE weight it by frequency, while MIN and MAX use it raw, and a non-zero value
      ' raises the count.
      Try
        'Incorporate the aggregated value of the property at this object
        If SimRecurseAndAggregate.OnPath Then
          If DirectCast(objRootShape, ShapeBase).Properties.Contains(objAggregableProperty.Name) Then
            If IsNumeric(DirectCast(objRootShape, ShapeBase).Properties(objAggregableProperty.Name).Value) Then
              Select Case objAggregableProperty.AggregationMethod.ToUpper
                Case "MIN"
                  If SimRecurseAndAggregate.AggregateValue = 0 Then
                    SimRecurseAndAggregate.AggregateValue = ProcessNavigatorSupport.CDblRenvarex(DirectCast(objRootShape, ShapeBase).Properties(objAggregableProperty.Name).Value)
                  Else
                    SimRecurseAndAggregate.AggregateValue = Math.Min(SimRecurseAndAggregate.AggregateValue, ProcessNavigatorSupport.CDblRenvarex(DirectCast(objRootShape, ShapeBase).Properties(objAggregableProperty.Name).Value))
                  End If
                Case "MAX"
                  SimRecurseAndAggregate.AggregateValue = Math.Max(SimRecurseAndAggregate.AggregateValue, ProcessNavigatorSupport.CDblRenvarex(DirectCast(objRootShape, ShapeBase).Properties(objAggregableProperty.Name).Value))
                Case Else 'Includes SUM and AVERAGE
                  SimRecurseAndAggregate.AggregateValue += objRootShape.SimFrequencyOfOccurrence * ProcessNavigatorSupport.CDblRenvarex(DirectCast(objRootShape, ShapeBase).Properties(objAggregableProperty.Name).Value)
              End Select
              If ProcessNavigatorSupport.CDblRenvarex(DirectCast(objRootShape, ShapeBase).Properties(objAggregableProperty.Name).Value) Then SimRecurseAndAggregate.NonZeroObjectCount += 1
            End If
          End If
        End If
      Catch ex As Exception

      End Try
      ' Recording on-path shapes lets later visits through other routes return OnPath True without
      ' adding their values twice.
      If SimRecurseAndAggregate.OnPath Then mcolSimOnPathElements.Add(objRootShape)

    End If

  End Function

  ''' <summary>
  ''' Depth-first walk that raises each output's rank to one more than objRootShape's whenever it is
  ''' not already higher, so an element reached by several routes ends with the rank of the longest
  ''' one. With S to A to B plus S to B directly, B ends at 3 whichever route is walked first.
  ''' </summary>
  Private Sub SimRecursePaths(ByVal objStartDeliverable As ElementBase, ByVal objRootShape As ElementBase)

    For Each objNextElement As ElementBase In objRootShape.OutputsAll(True)
      ' SimRecursed marks elements on the current recursion stack, which stops the walk from
      ' looping round a cycle.
      If Not objNextElement.SimRecursed Then
        If objNextElement.SimPathRank <= objRootShape.SimPathRank Then
          objNextElement.SimPathRank = objRootShape.SimPathRank + 1
          ' Every outgoing relationship of objRootShape is given the rank of the output just
          ' raised, so after the loop they all carry the rank of the last output raised.
          For Each objRelationship As Relationship In objRootShape.SimRelationshipsOut
            DirectCast(objRelationship, ElementBase).SimPathRank = objNextElement.SimPathRank
          Next
          objNextElement.SimRecursed = True
          SimRecursePaths(objStartDeliverable, objNextElement)
        End If
      End If
    Next
    ' Clearing the flag on the way out lets other routes reach this element again and raise its
    ' rank further.
    objRootShape.SimRecursed = False
    gEventProgress.RaiseDisplayProgressMessage(objRootShape.Name & " Path Rank: " & CStr(objRootShape.SimPathRank), ProcessNavigatorConstants.MessageStatus.trLow)

  End Sub

End Class
