' Finds and replaces custom property values on the activities, deliverables and nodes of every
' loaded map. It can work on a chosen set of properties for each element type, or on one named
' property of one element type. Each public ReplaceData overload walks gProcessObjects.Maps and
' passes each element collection to ReplaceCollectionProperties, which selects elements and calls
' ReplaceProperties; SaveLoadTimeActions then saves the map. New values are not written onto the
' map directly but queued through PersistProperty as load-time actions on the parent map, and
' SaveLoadTimeActions saves them. Every loop checks gEventProgress.Cancelled and calls DoEvents,
' so a cancel stops the run between items.
Option Strict On

Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.AnalystEdition.AssemblyConstants
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport

Public Class clsDataReplace

    ''' <summary>
    ''' Replaces values across all maps, using a separate property selection for activities,
    ''' deliverables and nodes; an empty selection skips that element type. All changes run inside
    ''' one rollback session, so a cancelled run is undone with RestoreRollback rather than left
    ''' half-applied. Empty node and change-flag strings are passed, so every element is in scope
    ''' and increments are not gated.
    ''' </summary>
    Public Sub ReplaceData(ByVal strSearchFor As String, _
                                       ByVal strReplaceWith As String, _
                                       ByVal blnMatchCase As Boolean, _
                                       ByVal encSelectedActivityProps As Encyclopaedia, _
                                       ByVal encSelectedDeliverableProps As Encyclopaedia, _
                                       ByVal encSelectedNodeProps As Encyclopaedia, _
                                       ByVal blnForceCreate As Boolean)


        Dim objMap As Map
        Dim objElementCollection As Collection
        Dim objRollback As clsRollback
        Dim intCount As Integer = 1

        objRollback = New clsRollback()
        objRollback.InitiateRollbackSession("Data Replace")
        ' Maps are read by 1-based index, and Count is read again on each pass; a cancel stops the
        ' loop and leaves later maps untouched.
        Do Until (intCount > gProcessObjects.Maps.Count) OrElse gEventProgress.Cancelled
            objMap = gProcessObjects.Maps.Item(intCount)

            ' A map pending approval is reported as an anticipated exception and is neither edited
            ' nor saved.
            If Not objMap.UndergoingApproval Then
                gEventProgress.RaiseDisplayProgressMessage("Processing " & objMap.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)

                If encSelectedActivityProps.Count > 0 Then
                    objElementCollection = objMap.Activities
                    ReplaceCollectionProperties(objMap, objElementCollection, encSelectedActivityProps, blnMatchCase, strSearchFor, strReplaceWith, blnForceCreate, "", "")
                    objElementCollection = Nothing
                End If

                If encSelectedDeliverableProps.Count > 0 Then
                    objElementCollection = objMap.Deliverables
                    ReplaceCollectionProperties(objMap, objElementCollection, encSelectedDeliverableProps, blnMatchCase, strSearchFor, strReplaceWith, blnForceCreate, "", "")
                    objElementCollection = Nothing
                End If

                If encSelectedNodeProps.Count > 0 Then
                    objElementCollection = objMap.Nodes
                    ReplaceCollectionProperties(objMap, objElementCollection, encSelectedNodeProps, blnMatchCase, strSearchFor, strReplaceWith, blnForceCreate, "", "")
                    objElementCollection = Nothing
                End If

                ' Saves the queued actions once per map, after all three element types have been
                ' processed.
                SaveLoadTimeActions(objMap)
                gEventProgress.RaiseProgressIncrement("Processed " & objMap.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)
            Else
                gEventProgress.RaiseAnticipatedExceptionFromString(String.Format("Could not replace data in the map ""{0}""", objMap.FullPathAndFileName), "This map is pending approval and cannot be changed.")
            End If

            DoEvents()

            intCount += 1
        Loop

        ' A cancel restores everything recorded in the session, including maps that finished
        ' before it; the session is terminated in both cases.
        If gEventProgress.Cancelled Then
            objRollback.RestoreRollback()
        End If
        objRollback.TerminateRollbackSession()
        objRollback = Nothing

    End Sub

    ''' <summary>
    ''' Replaces one named property on one element type across all maps, optionally limited to
    ''' listed elements and with increments gated by a change-flag property. Unlike the first
    ''' overload, this one opens no rollback session and does not skip maps pending approval.
    ''' strShapeType is matched case-insensitively against Activity, Deliverable and Node.
    ''' </summary>
    Public Sub ReplaceData(ByVal strShapeType As String, _
                        ByVal strPropertyName As String, _
                        ByVal strSearchFor As String, _
                        ByVal strReplaceWith As String, _
                        ByVal blnMatchCase As Boolean, _
                        ByVal blnForceCreate As Boolean, _
                        ByVal strNodes As String, _
                        ByVal strChangeFlagProperty As String)

        Dim objMap As Map
        Dim objElementCollection As Collection
        Dim encPropertyName As Encyclopaedia
        Dim intCount As Integer = 1

        ' In interactive runs, file-change processing on the main form is switched off while the
        ' maps are saved and switched back on after the loop.
        If RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            gfrmMainMDI.ProcessFileChanges = False
        End If

        Do Until (intCount > gProcessObjects.Maps.Count) OrElse gEventProgress.Cancelled
            objMap = gProcessObjects.Maps.Item(intCount)

            ' A one-entry selection keyed and valued by the property name gives ReplaceProperties
            ' the same input shape as the multi-property overload.
            encPropertyName = New Encyclopaedia
            encPropertyName.Add(strPropertyName, strPropertyName)
            Select Case strShapeType.ToUpper
                Case "Activity".ToUpper
                    objElementCollection = objMap.Activities
                Case "Deliverable".ToUpper
                    objElementCollection = objMap.Deliverables
                Case "Node".ToUpper
                    objElementCollection = objMap.Nodes
            End Select
            ReplaceCollectionProperties(objMap, objElementCollection, encPropertyName, blnMatchCase, strSearchFor, strReplaceWith, blnForceCreate, strNodes, strChangeFlagProperty)
            SaveLoadTimeActions(objMap)

            gEventProgress.RaiseProgressIncrement("Processed " & objMap.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)
            DoEvents()

            intCount += 1
        Loop

        If RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            gfrmMainMDI.ProcessFileChanges = True
        End If

    End Sub

    ''' <summary>
    ''' Saves the map's queued load-time actions and shows the outcome as a progress message; after
    ''' a cancel nothing is saved. An IOException is treated as a locked file and passed to
    ''' ProcessLockedFileException, and then no outcome message is shown.
    ''' </summary>
    Private Sub SaveLoadTimeActions(ByVal objMap As Map)

        Dim enumProcessInformationFileReturn As ProcessNavigatorConstants.enumSaveLoadTimeActionsReturnValue
        Dim blnLockedFileError As Boolean

        If Not gEventProgress.Cancelled Then

            blnLockedFileError = False
            Try
                enumProcessInformationFileReturn = objMap.SaveLoadTimeActions

            Catch objEx As System.IO.IOException
                blnLockedFileError = True
                ProcessLockedFileException(objMap, enumAEFunctionality.trReplaceData, objEx)

            End Try

            If Not blnLockedFileError Then
                'Check the state of the
                'Map in preparation to do some more work

                Dim strMessageToDisplay As String = Nothing
                Select Case enumProcessInformationFileReturn
                    Case ProcessNavigatorConstants.enumSaveLoadTimeActionsReturnValue.trLoadTimeActionsSaved
                        strMessageToDisplay = "Saved changes to " & objMap.FullPathAndFileName
                    Case ProcessNavigatorConstants.enumSaveLoadTimeActionsReturnValue.trNoLoadTimeActions
                        strMessageToDisplay = "No changes required to " & objMap.FullPathAndFileName
                    Case ProcessNavigatorConstants.enumSaveLoadTimeActionsReturnValue.trErrorSavingLoadTimeActions
                        strMessageToDisplay = "Could not save changes to " & objMap.FullPathAndFileName
                End Select
                gEventProgress.RaiseDisplayProgressMessage(strMessageToDisplay, ProcessNavigatorConstants.MessageStatus.trMedium)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the property selection to each element in scope. strNodes is a comma-separated list
    ''' of keys made of the full map path, "!" and the unique ID, compared case-insensitively; an
    ''' empty strNodes puts every element in scope. For example, with "C:\Maps\A!12,C:\Maps\B!7"
    ''' only element 12 of map A and element 7 of map B are changed.
    ''' </summary>
    Private Sub ReplaceCollectionProperties(ByVal objMap As Map, _
                                ByVal objElementCollection As Collection, _
                                ByVal encSelectedProps As Encyclopaedia, _
                                ByVal blnMatchCase As Boolean, _
                                ByVal strSearchFor As String, _
                                ByVal strReplaceWith As String, _
                                ByVal blnForceCreate As Boolean, _
                                ByVal strNodes As String, _
                                ByVal strChangeFlagProperty As String)

        Dim objCurrentElement As ElementBase
        Dim blnChanged As Boolean
        Dim arrNodes() As String
        Dim intCount As Integer = 1

        arrNodes = strNodes.Split(","c)
        blnChanged = False

        'Iterate through the elements in the collection
        Do Until (intCount > objElementCollection.Count) OrElse gEventProgress.Cancelled
            objCurrentElement = CType((objElementCollection(intCount)), ElementBase)
            ' Here blnChanged means the element is selected; resetting it for each element stops a
            ' match carrying over to the next element.
            blnChanged = False
            ' An empty list must be tested first, because splitting an empty string still yields
            ' one empty entry, and that entry matches no element.
            If strNodes <> "" Then
                For Each strElement As String In arrNodes
                    If strElement.ToLower = (objCurrentElement.ParentMap.FullPathAndFileName & "!" & objCurrentElement.UniqueID).ToLower Then
                        blnChanged = True
                        Exit For
                    End If
                Next
            Else
                blnChanged = True
            End If

            If blnChanged Then

                'Check the properties of the element
                gEventProgress.RaiseDisplayProgressMessage("Investigating the properties for the Node " & objCurrentElement.Name, ProcessNavigatorConstants.MessageStatus.trMedium)
                Dim objProperties As Properties = objCurrentElement.Properties

                'Replace Properties of the element according to the specified 
                'change 
                ReplaceProperties(encSelectedProps, objProperties, blnMatchCase, strSearchFor, strReplaceWith, blnForceCreate, strChangeFlagProperty)
            End If

            DoEvents()

            intCount += 1
        Loop

    End Sub

    ''' <summary>
    ''' Computes a new value for each selected property of one element and persists it only when it
    ''' differs from the current value. With blnForceCreate, a missing property is created;
    ''' otherwise it is skipped. A non-empty search string does a replace: "*" swaps in the whole
    ''' value, and any other text replaces every occurrence as a substring. An empty search string
    ''' makes strReplaceWith a command: "++n" adds n, "--n" subtracts n, a bare "++" or "--" steps
    ''' by 1, and other text overwrites the value.
    ''' </summary>
    Private Sub ReplaceProperties(ByVal encSelectedProperties As Encyclopaedia, _
                        ByVal objProperties As Properties, _
                        ByVal blnMatchCase As Boolean, _
                        ByVal strSearchFor As String, _
                        ByVal strReplaceWith As String, _
                        ByVal blnForceCreate As Boolean, _
                        ByVal strChangeFlagProperty As String)

        Dim objProperty As [Property] = Nothing
        Dim intPropertyIndex As Integer = 1
        Dim blnChangeProperty As Boolean = False
        Dim blnMapChanged As Boolean = False

        ' The change flag is evaluated once per element and gates only auto-increment.
        blnMapChanged = MapChanged(encSelectedProperties, objProperties, strChangeFlagProperty)

        Do Until (intPropertyIndex > encSelectedProperties.Count) OrElse gEventProgress.Cancelled
            Dim strPropertyName As String = CStr(encSelectedProperties(intPropertyIndex))
            objProperty = Nothing

            'Do if there is no match string
            If blnForceCreate Then
                'Force the creation of the Property if it does not already exist
                objProperty = objProperties.Item(strPropertyName, True)
            Else
                'Create the Property only if it already exists
                If objProperties.Contains(strPropertyName) Then
                    objProperty = objProperties.Item(strPropertyName)
                End If
            End If

            If objProperty IsNot Nothing Then

                Dim strNewValue As String = objProperty.Value


                If Not strSearchFor = String.Empty Then
                    ' Search for value specified
                    If strSearchFor = "*" Then
                        ' replace entire value
                        strNewValue = strReplaceWith
                    Else
                        ' replace sub-string
                        Dim compMethod As CompareMethod
                        ' Binary makes the match case-sensitive and Text case-insensitive. For
                        ' example, value "Draft Plan", search "draft", replace "Final" with match
                        ' case off gives "Final Plan"; with match case on there is no hit and the
                        ' value is kept.
                        compMethod = CType(IIf(blnMatchCase, CompareMethod.Binary, CompareMethod.Text), CompareMethod)

                        If InStr(objProperty.Value, strSearchFor, compMethod) > 0 Then
                            ' Start 1 and count -1 replace every occurrence, not just the first.
                            strNewValue = Replace(objProperty.Value, strSearchFor, strReplaceWith, 1, -1, compMethod)
                        End If

                    End If
                Else
                    'Search for not specified
                    'If Replace With contains 
                    If strReplaceWith.Trim.StartsWith("++") Then
                        ' When the required change flag is blank or absent, the increment is
                        ' skipped and the value is kept.
                        If blnMapChanged Then
                            Try
                                Dim strVal As String
                                ' A bare "++" carries no amount, so the step is 1; otherwise the
                                ' text after the two-character marker is the amount. For "++2.5"
                                ' on value "4" the result is "6.5".
                                If strReplaceWith.Trim().EndsWith("++") Then
                                    strVal = "1"
                                Else
                                    strVal = strReplaceWith.Trim().Substring(2)
                                End If
                                Dim dbl As Double = CDbl(strVal)
                                ' An empty value counts as zero, written to the property before
                                ' the sum, so "" with "++" yields "1".
                                If objProperty.Value = "" Then
                                    objProperty.Value = "0"
                                End If
                                Dim dblValue As Double = CDbl(objProperty.Value)
                                dblValue += dbl
                                strNewValue = CStr(dblValue)
                            Catch ex As Exception
                                ' A non-numeric amount or value is reported here, and the loop
                                ' moves on to the next property.
                                gEventProgress.RaiseAnticipatedExceptionFromString("Could not Auto-Increment. Please check the property contains a numeric value, and the increment is a valid value.", ex.Message)
                            End Try
                        End If
                    Else
                        'Check for --
                        If strReplaceWith.Trim.StartsWith("--") Then
                            ' Val reads a leading number leniently, so a non-numeric value counts
                            ' as 0 and is refused before CDbl runs. For example, value "7" with
                            ' "--2" gives "5", and a bare "--" gives "6".
                            Try
                                'Check for property value > 0
                                If Val(objProperty.Value) <= 0 Then
                                    gEventProgress.RaiseAnticipatedExceptionFromString("Property " & strPropertyName & " has value 0 or less hence cannot be decremented ", "")
                                Else
                                    Dim strVal As String
                                    If strReplaceWith.Trim().EndsWith("--") Then
                                        strVal = "1"
                                    Else
                                        strVal = strReplaceWith.Trim().Substring(2)
                                    End If
                                    Dim dbl As Double = CDbl(strVal)
                                    Dim dblValue As Double = CDbl(objProperty.Value)
                                    dblValue -= dbl
                                    strNewValue = CStr(dblValue)
                                End If
                            Catch ex As Exception
                                gEventProgress.RaiseAnticipatedExceptionFromString("Could not Auto-Decrement. Please check the property contains a numeric value, and the decrement is a valid value.", ex.Message)
                            End Try
                        Else
                            ' Any other replace text overwrites the value, so an empty search with
                            ' an empty replace clears the property.
                            strNewValue = strReplaceWith
                        End If

                    End If

                End If

                ' Only real changes are queued, so unchanged elements never mark their map dirty.
                If Not strNewValue = objProperty.Value Then
                    PersistProperty(objProperty, strNewValue)
                End If

            End If

            'Go to the next property
            intPropertyIndex += 1
            DoEvents()

        Loop

    End Sub

    ''' <summary>
    ''' Returns True when no flag property is named; otherwise it returns True only when the element
    ''' has that property with a non-blank value. For example, with flag "Changed", a value of "Y"
    ''' allows increments, while "" or a missing property blocks them.
    ''' </summary>
    Private Function MapChanged(ByVal encSelectedProperties As Encyclopaedia, _
            ByVal objProperties As Properties, _
            ByVal strChangeFlagProperty As String) As Boolean

        ' Check whether the change flag has been approved.
        If strChangeFlagProperty.Trim() = "" Then
            Return True
        Else
            If objProperties.Contains(strChangeFlagProperty) Then
                If objProperties(strChangeFlagProperty).Value.Trim() <> "" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        End If


    End Function

    ''' <summary>
    ''' Queues the value as a load-time action on the owning element's parent map, keyed by the
    ''' element's matching reference and carrying the property's data type. It marks the map dirty
    ''' so that SaveLoadTimeActions saves it, then calls ResetStoredValue on the property.
    ''' </summary>
    Private Sub PersistProperty(ByVal objProperty As [Property], ByVal strValue As String)
        Dim objElement As ElementBase = CType(objProperty.Properties.OwnerShapeBase, ElementBase)
        objElement.ParentMap.AddUpdateCustomPropertyLoadTimeAction(objElement.MatchingReference(), objProperty.Name, strValue, objProperty.VisioDataType)
        objElement.ParentMap.Dirty = True
        objElement = Nothing

        objProperty.ResetStoredValue()
    End Sub

    ''' <summary>
    ''' Queues the current value of a property edited directly, but only when the property is dirty.
    ''' </summary>
    Public Sub PersistProperty(ByVal objProperty As [Property])
        If objProperty.Dirty Then
            PersistProperty(objProperty, objProperty.Value)
        End If
    End Sub

End Class
