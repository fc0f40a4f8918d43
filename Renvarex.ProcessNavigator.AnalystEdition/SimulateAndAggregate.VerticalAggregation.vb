Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.AnalystEdition.mdlMain

Partial Public Class SimulateAndAggregate

    Private Sub AggregateVertically(ByVal objRootNode As Node)

        'Routine is recursive and may be called from Simulate object level above if simulating a process with subprocesses
        'Recursion then via the node and its reusable instances

        ProcessNavigatorSupport.DoEvents()

        'If this node is not touched by simulation then ignore it
        If objRootNode.SimTouchedBySimulation = False Then
            Exit Sub
        End If

        ' A cancelled run leaves Aggregated unset, so the node is picked up again next time.
        If gEventProgress.Cancelled Then
            Exit Sub
        End If

        ' A node can be reached through several activities or reusable instances. The flag is only
        ' set once the run finishes, so each node is aggregated once.
        If objRootNode.Aggregated = True Then
            Exit Sub
        End If


        gEventProgress.RaiseDisplayProgressMessage("Aggregating " & objRootNode.Name, ProcessNavigatorConstants.MessageStatus.trLow)

        Try
            'Child first
            For Each objChildActivity As Activity In objRootNode.MapPage.Activities
                'Only sub-project
                If objChildActivity.SimTouchedBySimulation = False Then
                    Continue For
                End If
                ' Children are aggregated first so that their rolled-up values are already written
                ' onto their activities and reusable instances before this page's shapes are read.
                If objChildActivity.Node IsNot Nothing Then
                    AggregateVertically(objChildActivity.Node)
                Else
                    If objChildActivity.ReusableNode IsNot Nothing Then
                        AggregateVertically(objChildActivity.ReusableNode)
                    End If
                End If
            Next

            If gEventProgress.Cancelled Then
                Exit Sub
            End If

            'In case there are additional properties to aggregate, process each in turn
            For Each objProperty As PropertiesXMLProperty In mcolAggregateProperties.Values

                Dim dblAggregatedValue As Double = 0
                Dim strAggregatedText As String = Nothing

                'Start at the largest value if minimum aggregation is sought so first value aggregated is automatically the minimum found
                If objProperty.AggregationMethod.ToUpper = "MIN" Then
                    ' If no shape supplies a number, this starting value stays and an empty value
                    ' is written for MIN. The same holds for MAX below.
                    dblAggregatedValue = Double.MaxValue
                End If

                If objProperty.AggregationMethod.ToUpper = "MAX" Then
                    dblAggregatedValue = Double.MinValue
                End If

                'For averages we need also to keep a count of numbers found so we can divide at the end. The count will
                'typically be the same as number of activities aggregated because it is typically a numeric which shows
                'up in the repository for every activity. It does not necessarily show up on every Activity shape though
                'so the number of activity shapes aggregated is often not valid for an average.
                Dim intAggregatedCount As Integer = 0

                'Now go through each child element
                For Each objVisioShape As ElementBase In objRootNode.MapPage.AllElements(True, False)

                    'If the effort comes from another process ignore values on the top generating activity on this
                    'Even if property not set on other shapes, take over from parent node
                    If objVisioShape.SimTouchedBySimulation = False Then
                        Continue For
                    End If

                    ' Shapes that never occur are left out entirely, so they cannot pull the MIN,
                    ' MAX or count.
                    If objVisioShape.SimFrequencyOfOccurrence = 0 Then
                        Continue For
                    End If

                    If objVisioShape.ElementType = ProcessNavigatorConstants.ShapeType.trNode Then
                        Continue For
                    End If

                    Dim dblValue As Double = 0

                    ' A failure here loses only this shape's value; the loop goes on to the next
                    ' shape.
                    Try

                        ' Shapes that lack the property add nothing and are not counted.
                        If objVisioShape.Properties.Contains(objProperty.Name) Then
                            If objProperty.AggregationMethod.ToUpper = "CONCATENATE" Then
                                Dim strCurrentValue As String = objVisioShape.Properties(objProperty.Name).Value
                                If strAggregatedText Is Nothing Then
                                    strAggregatedText = strCurrentValue
                                Else
                                    ' Duplicates are matched without regard to case against the
                                    ' first, a middle and the last entry of the list. With "A;B"
                                    ' collected so far, "b" is skipped and "C" gives "A;B;C".
                                    If strAggregatedText.ToUpper <> strCurrentValue.ToUpper And
                                            strAggregatedText.ToUpper.StartsWith(strCurrentValue.ToUpper & ";") = False And
                                            strAggregatedText.ToUpper.Contains(";" & strCurrentValue.ToUpper & ";") = False And
                                            strAggregatedText.ToUpper.EndsWith(";" & strCurrentValue.ToUpper) = False Then
                                        strAggregatedText &= ";" & strCurrentValue
                                        If strAggregatedText = ";" Then
                                            strAggregatedText = ""
                                        End If
                                    End If
                                End If
                            Else
                                If IsNumeric(objVisioShape.Properties(objProperty.Name).Value) Then

                                    'Correct for possibility that value stored in different time units to currently defined
                                    dblValue = TimeNormalisedPropertyValue(objVisioShape, objProperty.Name)

                                    Select Case objProperty.AggregationMethod.ToUpper
                                        Case "AVERAGE", "SUM"
                                            'Include for averaging if it is a non-zero number
                                            If dblValue <> 0 Then
                                                intAggregatedCount += 1
                                            End If
                                            ' Each value is weighted by how often the shape
                                            ' occurs. For AVERAGE this weighted sum is divided
                                            ' later by the count of non-zero values. For example,
                                            ' frequency 2 with value 3 and frequency 1 with value
                                            ' 6 gives a sum of 12, a count of 2 and an average of
                                            ' 6.
                                            dblAggregatedValue += objVisioShape.SimFrequencyOfOccurrence * dblValue
                                        Case "MAX"
                                            dblAggregatedValue = Math.Max(dblAggregatedValue, dblValue)
                                        Case "MIN"
                                            dblAggregatedValue = Math.Min(dblAggregatedValue, dblValue)
                                        Case Else
                                            'Ignore
                                    End Select

                                End If
                            End If
                        End If
                    Catch ex As Exception
                        'Thrown if the value is not a numeric
                    End Try
                Next

                'Average required ?
                'Important: Average will be over the number of Activities NOT the number of activity shapes
                'Recognising that one activity may have several shapes

                If objProperty.AggregationMethod.ToUpper = "AVERAGE" And intAggregatedCount > 0 Then
                    ' The divisor counts only non-zero values, not shapes. Zero values add nothing
                    ' to the sum and nothing to the count.
                    dblAggregatedValue /= intAggregatedCount
                End If

                If objProperty.AggregationMethod.ToUpper = "CONCATENATE" Then
                    objRootNode.Properties(objProperty.Name, True).ValueForce = strAggregatedText
                ElseIf dblAggregatedValue = Double.MaxValue Or dblAggregatedValue = Double.MinValue Then
                    objRootNode.Properties(objProperty.Name, True).ValueForce = ""
                Else
                    objRootNode.Properties(objProperty.Name, True).ValueForce = CStr(dblAggregatedValue)
                End If

                If objRootNode.Activity IsNot Nothing Then
                    ' The node's result is copied onto its activity so the page above reads it
                    ' when it aggregates.
                    objRootNode.Activity.Properties(objProperty.Name, True).ValueForce = objRootNode.Properties(objProperty.Name, True).Value
                End If

                ' Need to do this for any reusable instances of this activity
                For Each objOtherInstance As Activity In objRootNode.ActivityReusableInstances
                    ' Every reused instance receives the same value as the node itself.
                    objOtherInstance.Properties(objProperty.Name, True).ValueForce = objRootNode.Properties(objProperty.Name, True).Value
                Next
            Next
        Finally
        End Try

        'Sets time units for Effort and Wait time below forcing the labelling to be in Hours. These time units are
        'set when the node is aggregated although the labels on the node shape are not always updated. Now we are
        'using the time units stored on the Activity (net create a new node so all nodes in the diagram get handled)
        Try

            If objRootNode.Activity IsNot Nothing Then
                objRootNode.Activity.Properties("TimeUnitsEffort", True).ValueForce = "Hours"
                objRootNode.Activity.Properties("TimeUnitsWaitTime", True).ValueForce = "Hours"
            End If
            'Also the reusable instances
            For Each objOtherInstance As Activity In objRootNode.ActivityReusableInstances
                objOtherInstance.Properties("TimeUnitsEffort", True).ValueForce = "Hours"
                objOtherInstance.Properties("TimeUnitsWaitTime", True).ValueForce = "Hours"
            Next

        Catch ex As Exception
            'In case time units not defined on this shape
        End Try

        ' This is set even when the time unit step failed, so the node is not aggregated again.
        objRootNode.Aggregated = True

    End Sub

    Private Class HorizontalRecursionResult

        Public Property AggregateValue As Double
        Public Property NonZeroObjectCount As Double
        Public Property OnPath As Boolean
        Public Property OutputElement As ElementBase

    End Class

End Class
