' Builds the sections of a process status report into a Word document through the shared
' Aspose.Words builder mobjPSRBuilder, one private method per section, for an end-to-end process
' object (E2EP). Each section method writes a Heading 2 title, switches back to Normal style, and
' then either fills a table from the process's activities, deliverables or referenced documents or
' writes a single sentence when there is nothing to list. HyperlinkTableCell is shared by all the
' tables: it turns an element into links to its HTML page, whose folder comes from WebFullPath,
' and to its map file. The time helpers convert stored effort or wait values to hours and then
' into ReportTimeUnits for display. Every table follows the builder's order of StartTable, then
' InsertCell and Write for each cell, EndRow per row and EndTable, so the calls within one table
' must not be interleaved with other output.
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.FileSupport
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Partial Public Class SimulateAndAggregate

    ''' <summary>
    ''' Writes the non-conformance section. A first pass over the activities decides whether any has
    ''' a count above zero, so the table is only started when at least one row will follow. The
    ''' second pass writes one row per such activity.
    ''' </summary>
    Private Sub PSRNonConformances(obje2ep As Renvarex.ProcessNavigator.Common.ProcessObjects.E2EP)
        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 2"
        mobjPSRBuilder.Writeln("Non-Conformances")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"

        Dim NCPresent As Boolean = False

        For Each objAct In obje2ep.E2EPActivities
            ' CDblRenvarex turns the stored property value into a number before comparing, so only
            ' counts that convert to more than zero mark the section as present.
            If CDblRenvarex(objAct.Properties("NonConformancesCount").Value) > 0 Then
                NCPresent = True
                Exit For
            End If
        Next
        If NCPresent = True Then
            mobjPSRBuilder.Writeln("The following non-conformances have been logged.")
            mobjPSRBuilder.Writeln()

            '	insert table and first row
            mobjPSRBuilder.StartTable()
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Activity")
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Number of Non-Conformances")
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Total Cost of all Non-Conformances")
            mobjPSRBuilder.EndRow()

            For Each objAct In obje2ep.E2EPActivities
                If CDblRenvarex(objAct.Properties("NonConformancesCount").Value) > 0 Then
                    mobjPSRBuilder.InsertCell()
                    HyperlinkTableCell(objAct, mobjPSRBuilder)
                    mobjPSRBuilder.InsertCell()
                    ' The count is written as the raw stored value, while the cost in the next
                    ' cell goes through numeric conversion and currency formatting.
                    mobjPSRBuilder.Write(objAct.Properties("NonConformancesCount").Value)
                    mobjPSRBuilder.InsertCell()
                    ' The "c" format writes the cumulative cost as currency in the current
                    ' culture, for example 1234.5 becomes the local form of 1,234.50 with its
                    ' currency symbol.
                    mobjPSRBuilder.Write(CDblRenvarex(objAct.Properties("CumulativeCostOfNonConformance").Value).ToString("c"))
                    mobjPSRBuilder.EndRow()
                End If


            Next
            mobjPSRBuilder.EndTable()
            mobjPSRBuilder.Writeln()

        Else
            mobjPSRBuilder.Writeln("There no Activities with Non-conformances data.")
        End If
    End Sub

    ''' <summary>
    ''' Writes the value stream section. Only activities whose ValueAdded property exactly equals
    ''' the text "Value Added (VA)" are listed, and the same test is used in the detection pass and
    ''' the row pass so they always agree.
    ''' </summary>
    Private Sub PSRValueStreamAnalysis(objE2EP As Renvarex.ProcessNavigator.Common.ProcessObjects.E2EP)
        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 2"
        mobjPSRBuilder.Writeln("Value Stream Analysis")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"

        Dim VAPresent As Boolean = False

        For Each objAct In objE2EP.E2EPActivities
            If objAct.Properties("ValueAdded").Value = "Value Added (VA)" Then
                VAPresent = True
                Exit For
            End If
        Next
        If VAPresent = True Then
            mobjPSRBuilder.Writeln("The objects listed below have been included in the Value Stream through their ValueAdded setting = Value Added (VA). Non-value adding Activities, or Activities without ValueAdded set are not included.")

            '	insert table and first row
            mobjPSRBuilder.StartTable()
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Activity")
            mobjPSRBuilder.InsertCell()
            ' The column header names the unit chosen for the report, which must match the unit
            ' TimeNormalisedToReportingUnits converts into below.
            mobjPSRBuilder.Write("Value Added Time (" & ReportTimeUnits & ")")
            mobjPSRBuilder.EndRow()

            For Each objAct In objE2EP.E2EPActivities
                If objAct.Properties("ValueAdded").Value = "Value Added (VA)" Then
                    mobjPSRBuilder.InsertCell()
                    HyperlinkTableCell(objAct, mobjPSRBuilder)
                    mobjPSRBuilder.InsertCell()
                    ' The stored ValueAddTime is converted to hours and then into ReportTimeUnits.
                    ' The "n2" format shows two decimals with group separators, so a converted
                    ' value of 0.2 prints as 0.20.
                    mobjPSRBuilder.Write(TimeNormalisedToReportingUnits(objAct, "ValueAddTime").ToString("n2"))
                    mobjPSRBuilder.EndRow()
                End If
            Next
            mobjPSRBuilder.EndTable()
            mobjPSRBuilder.Writeln()

        Else
            mobjPSRBuilder.Writeln("There no Activities with a recorded status of Value Added.")
        End If


    End Sub

    ''' <summary>
    ''' Writes a checklist table with one row for every activity, in the order held by
    ''' E2EPActivities. No presence check is made, so an empty process still gets a header row.
    ''' </summary>
    Private Sub PSRExecutionChecklist(objE2EP As Renvarex.ProcessNavigator.Common.ProcessObjects.E2EP)
        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 2"
        mobjPSRBuilder.Writeln("Execution Checklist")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"

        mobjPSRBuilder.Writeln("The Activity Checklist can be used to track execution every time the process Is performed, And Is automatically generated based On the left To right flow Of the End-To-End process.")
        mobjPSRBuilder.Writeln()

        mobjPSRBuilder.StartTable()
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Activity")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Level in Map Hierarchy")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Current Status")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Who With")
        mobjPSRBuilder.EndRow()

        For Each objAct In objE2EP.E2EPActivities
            mobjPSRBuilder.InsertCell()
            HyperlinkTableCell(objAct, mobjPSRBuilder)
            mobjPSRBuilder.InsertCell()
            ' Level is the element's depth in the map hierarchy, written as plain text.
            mobjPSRBuilder.Write(objAct.Level.ToString)
            mobjPSRBuilder.InsertCell()
            ' The status and who-with cells are written empty, leaving blank spaces for whoever
            ' fills in the checklist during execution.
            mobjPSRBuilder.Write("")
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("")
            mobjPSRBuilder.EndRow()
        Next
        mobjPSRBuilder.EndTable()
        mobjPSRBuilder.Writeln()


    End Sub

    ''' <summary>
    ''' Writes the improvement opportunity section from each activity's "Opportunity" content. An
    ''' activity is listed only when CreateCellContentFromTriplet returns a non-empty string for it,
    ''' tested the same way in both passes.
    ''' </summary>
    Private Sub PSRImprovementOpportunities(objE2EP As Renvarex.ProcessNavigator.Common.ProcessObjects.E2EP)
        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 2"
        mobjPSRBuilder.Writeln("Improvement Opportunities")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"

        Dim IOPresent As Boolean = False

        For Each objAct In objE2EP.E2EPActivities
            Dim strContent As String = CreateCellContentFromTriplet(objAct, "Opportunity")
            If strContent.Length > 0 Then
                IOPresent = True
                Exit For
            End If
        Next


        If IOPresent = True Then
            mobjPSRBuilder.Writeln("The following Improvement Opportunitites have been identified by the Process Authors.")
            mobjPSRBuilder.Writeln()

            '	insert table and first row
            mobjPSRBuilder.StartTable()
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Activity")
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Improvement Opportunities")
            mobjPSRBuilder.EndRow()

            For Each objAct In objE2EP.E2EPActivities
                Dim strContent As String = CreateCellContentFromTriplet(objAct, "Opportunity")
                If strContent.Length > 0 Then
                    mobjPSRBuilder.InsertCell()
                    HyperlinkTableCell(objAct, mobjPSRBuilder)
                    mobjPSRBuilder.InsertCell()
                    mobjPSRBuilder.Write(CreateCellContentFromTriplet(objAct, "Opportunity"))
                    mobjPSRBuilder.EndRow()
                End If
            Next
            mobjPSRBuilder.EndTable()
            mobjPSRBuilder.Writeln()

        Else
            mobjPSRBuilder.Writeln("No Improvement Opportunitites have been identified by the Process Authors.")

        End If

    End Sub

    ''' <summary>
    ''' Writes the structural section in three parts: a summary table of element counts, a table of
    ''' external links, and a walkthrough table that groups elements by simulated path rank and
    ''' describes branch points and back loops, followed by a rough pathway estimate.
    ''' </summary>
    Private Sub PSRStructuralInformation(objE2EP As Renvarex.ProcessNavigator.Common.ProcessObjects.E2EP)

        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 2"
        mobjPSRBuilder.Writeln("Structural Information")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"

        mobjPSRBuilder.Writeln("This section contains basic structural information about the end-to-end process.")


        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 3"
        mobjPSRBuilder.Writeln("End-to-End Process Components")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"

        mobjPSRBuilder.Writeln("The process comprises the following process elements:")
        mobjPSRBuilder.StartTable()
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Number of Map Pages")
        mobjPSRBuilder.InsertCell()
        ' Each count row is a label cell and a value cell, taken straight from the sizes of the
        ' process's collections.
        mobjPSRBuilder.Write(objE2EP.E2EPMapPages.Count.ToString)
        mobjPSRBuilder.EndRow()
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Number of Activities")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write(objE2EP.E2EPActivities.Count.ToString)
        mobjPSRBuilder.EndRow()
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Number of Deliverables")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write(objE2EP.E2EPDeliverables.Count.ToString)
        mobjPSRBuilder.EndRow()
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Number of Distinct Responsible Job Roles")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write(objE2EP.E2EPJobRoles.Count.ToString)
        mobjPSRBuilder.EndRow()
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Number of Objects with External Hyperlinks")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write(objE2EP.E2EPReferencedDocuments.Count.ToString)
        mobjPSRBuilder.EndRow()
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Number of Levels")
        mobjPSRBuilder.InsertCell()
        ' MaxLevel is shown as the number of levels in the map hierarchy.
        mobjPSRBuilder.Write(objE2EP.MaxLevel.ToString)
        mobjPSRBuilder.EndRow()
        mobjPSRBuilder.EndTable()
        mobjPSRBuilder.Writeln()

        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 3"
        mobjPSRBuilder.Writeln("Referenced Documents and External Hyperlinks")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"


        Dim refDocsPresent As Boolean = False
        If objE2EP.E2EPReferencedDocuments.Count > 0 Then refDocsPresent = True

        If refDocsPresent = True Then

            mobjPSRBuilder.Writeln("The following links are all referenced from the process. Mailto links, and links to Microsoft Visio documents are not included.")
            mobjPSRBuilder.Writeln()

            Dim objTable As Aspose.Words.Tables.Table
            ' The table object is kept so its first row can be marked as a heading row once the
            ' table is complete.
            objTable = mobjPSRBuilder.StartTable()
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Link")
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Containing Object")
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Containing Object Type")
            mobjPSRBuilder.EndRow()

            Dim ext As String
            ' Each referenced document element can hold several hyperlinks, and every qualifying
            ' link gets its own row naming the element that contains it.
            For Each objElp In objE2EP.E2EPReferencedDocuments
                Dim objhlk As Hyperlink
                For Each objhlk In objElp.Hyperlinks
                    ' Links with an empty address are skipped.
                    If objhlk.Address.Length > 0 Then
                        ' The extension is uppercased so that the comparison with the Visio
                        ' extensions VDX, VSDM and VSDX ignores case.
                        ext = GetExtension(objhlk.Address).ToUpper
                        If ext <> "VDX" AndAlso ext <> "VSDM" AndAlso ext <> "VSDX" Then
                            ' Lowercasing the address makes the mailto test ignore case, which
                            ' matches the exclusion stated in the introductory sentence.
                            If objhlk.Address.ToLower.Contains("mailto") = False Then
                                mobjPSRBuilder.InsertCell()
                                ' The link is styled blue and underlined only while it is
                                ' inserted, then reset to black with no underline so later cell
                                ' text stays plain.
                                mobjPSRBuilder.Font.Color = System.Drawing.Color.Blue
                                mobjPSRBuilder.Underline = Aspose.Words.Underline.Single
                                mobjPSRBuilder.InsertHyperlink(objhlk.Address, objhlk.Address, False)
                                mobjPSRBuilder.Font.Color = System.Drawing.Color.Black
                                mobjPSRBuilder.Underline = Aspose.Words.Underline.None

                                mobjPSRBuilder.InsertCell()
                                ' The containing object cell links back to that element's own HTML
                                ' page and map file, like the other tables.
                                HyperlinkTableCell(objElp, mobjPSRBuilder)

                                mobjPSRBuilder.InsertCell()
                                mobjPSRBuilder.Write(objElp.ElementTypeString)
                            End If
                        End If
                        mobjPSRBuilder.EndRow()
                    End If
                Next objhlk



            Next
            mobjPSRBuilder.EndTable()
            ' Setting HeadingFormat on the first row marks it as a heading row, so Word repeats it
            ' at the top of each page the table spans.
            objTable.FirstRow.RowFormat.HeadingFormat = True
            mobjPSRBuilder.Writeln()
        Else
            ' Style is set back to Normal here even though the section heading above already did
            ' so.
            mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"
            mobjPSRBuilder.Writeln("There are no external links referenced from the process.")
        End If



        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 3"
        mobjPSRBuilder.Writeln("End-to-end Process Walkthrough")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"

        mobjPSRBuilder.Writeln("The following table shows how Renvarex interprets the maps as pathways.")
        mobjPSRBuilder.Writeln("The objects are ordered as if they were being read left to right across the process from beginning to end.")

        mobjPSRBuilder.Writeln()
        ' Both counters run across all ranks and are only used in the summary sentence written
        ' after the table.
        Dim possibleBranches As Integer = 0
        Dim possibleBackLoops As Integer = 0

        mobjPSRBuilder.StartTable()
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Path Rank")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Elements")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Comment")
        mobjPSRBuilder.EndRow()


        ' Ranks run from 1 to maxPathRank. A rank gets a row only when at least one activity or
        ' deliverable has that SimPathRank, so gaps in the numbering produce no empty rows.
        For intRank = 1 To objE2EP.maxPathRank


            Dim ElementThisRank As Boolean = False
            ' The check looks at activities first and only searches deliverables if no activity
            ' has the rank, stopping at the first match.
            For Each objElp In objE2EP.E2EPActivities
                If objElp.SimPathRank = intRank Then
                    ElementThisRank = True
                    Exit For
                End If
            Next

            If ElementThisRank = False Then
                For Each objElp In objE2EP.E2EPDeliverables
                    If objElp.SimPathRank = intRank Then
                        ElementThisRank = True
                        Exit For
                    End If
                Next
            End If

            If ElementThisRank = True Then
                Dim blnBranches As Boolean = False
                Dim blnBackLoops As Boolean = False

                ' Nothing marks an empty list, so the first name is stored without a leading
                ' separator and later names are appended after ", ".
                Dim strBranches As String = Nothing
                Dim strBackLoops As String = Nothing

                mobjPSRBuilder.InsertCell()
                mobjPSRBuilder.Write(intRank.ToString)
                mobjPSRBuilder.InsertCell()

                ' Several elements can share a rank. The flag puts ", " between them, with
                ' activities written before deliverables. Each entry is itself a name link
                ' followed by ", (Visio file)".
                Dim blnWritenElement As Boolean = False
                For Each objElp In objE2EP.E2EPActivities
                    If objElp.SimPathRank = intRank Then
                        If blnWritenElement = True Then mobjPSRBuilder.Write(", ")
                        HyperlinkTableCell(objElp, mobjPSRBuilder)
                        blnWritenElement = True

                        ' An element is treated as a branch point when it has percentage
                        ' relationships out. Their count drives the branch estimate, while the
                        ' names listed come from OutputsAll(True).
                        If objElp.SimPercentageRelationshipsOut.Count > 0 Then
                            blnBranches = True
                            ' Branch counts multiply. Math.Max keeps the first branch from
                            ' multiplying by zero: outputs of 3 then 2 give max(1,0)*3 = 3 and
                            ' then 3*2 = 6.
                            possibleBranches = Math.Max(1, possibleBranches) * objElp.SimPercentageRelationshipsOut.Count

                            For Each objRelationship As ElementBase In objElp.OutputsAll(True)
                                If strBranches Is Nothing Then
                                    strBranches = objRelationship.ConnectName
                                Else
                                    strBranches = strBranches & ", " & objRelationship.ConnectName

                                End If
                            Next objRelationship

                        End If

                        ' Back loops add rather than multiply, one per target, so two looping
                        ' elements with one target each give 2.
                        If objElp.SimBackLoop = True Then
                            blnBackLoops = True
                            For Each objBackLoopTarget In objElp.BackLoopTargets
                                possibleBackLoops = possibleBackLoops + 1
                                If strBackLoops Is Nothing Then
                                    strBackLoops = objBackLoopTarget.ConnectName
                                Else
                                    strBackLoops = strBackLoops & ", " & objBackLoopTarget.ConnectName
                                End If
                            Next objBackLoopTarget
                        End If
                    End If

                Next
                ' Deliverables at this rank go through the same steps as the activities above and
                ' add to the same lists and counters.
                For Each objElp In objE2EP.E2EPDeliverables
                    If objElp.SimPathRank = intRank Then
                        If blnWritenElement = True Then mobjPSRBuilder.Write(", ")
                        HyperlinkTableCell(objElp, mobjPSRBuilder)
                        blnWritenElement = True

                        If objElp.SimPercentageRelationshipsOut.Count > 0 Then
                            blnBranches = True
                            possibleBranches = Math.Max(1, possibleBranches) * objElp.SimPercentageRelationshipsOut.Count
                            For Each objRelationship As ElementBase In objElp.OutputsAll(True)
                                If strBranches Is Nothing Then
                                    strBranches = objRelationship.ConnectName
                                Else
                                    strBranches = strBranches & ", " & objRelationship.ConnectName

                                End If
                            Next objRelationship

                        End If

                        If objElp.SimBackLoop = True Then
                            blnBackLoops = True
                            For Each objBackLoopTarget In objElp.BackLoopTargets
                                possibleBackLoops = possibleBackLoops + 1
                                If strBackLoops Is Nothing Then
                                    strBackLoops = objBackLoopTarget.ConnectName
                                Else
                                    strBackLoops = strBackLoops & ", " & objBackLoopTarget.ConnectName
                                End If
                            Next objBackLoopTarget
                        End If
                    End If

                Next
                ' The comment cell is always created so every row has three cells. It stays empty
                ' when the rank has no branches and no back loops.
                mobjPSRBuilder.InsertCell()
                If blnBranches = True Then mobjPSRBuilder.Write("Branch Point to " & strBranches)
                If blnBackLoops = True Then
                    ' When both kinds are present, they share the cell, joined by " and ".
                    If blnBranches = True Then mobjPSRBuilder.Write(" and ")
                    mobjPSRBuilder.Write("Back Loop to " & strBackLoops)
                End If

                mobjPSRBuilder.EndRow()


            End If

        Next intRank

        mobjPSRBuilder.EndTable()
        mobjPSRBuilder.Writeln()
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"
        mobjPSRBuilder.Write("There are a possible " & possibleBranches & " branches. When multiplied by the " & possibleBackLoops & " back loops this ")
        ' The upper limit multiplies the two counts with each raised to at least 1, so 6 branches
        ' and 0 back loops give 6, and 6 branches and 2 back loops give 12.
        mobjPSRBuilder.Write("gives a possible upper limit of " & Math.Max(possibleBranches, 1) * Math.Max(possibleBackLoops, 1) & " possible pathways (not all will be feasible however.)")
        mobjPSRBuilder.Writeln()

    End Sub

    ''' <summary>
    ''' Returns the multiplier that turns a stored time value into hours. The unit text is read from
    ''' a companion property: TimeUnitsEffort for totaleffort and TimeUnitsWaitTime for waittime,
    ''' matched regardless of case.
    ''' </summary>
    Private Function TimeFactorToConvertToHours(objElement As ElementBase, strPropertyName As String) As Double
        ' The factor starts at 1.0, so relationships, unrecognised unit text and any exception
        ' during the lookup all leave the value treated as hours.
        Dim factor As Double = 1.0
        Dim strUnitsPropertyname As String
        If objElement.ElementType <> ShapeType.trRelationship Then
            ' Only these two property names choose a units property. For any other name, such as
            ' ValueAddTime, the units name is left unassigned and the result stays 1.0 unless the
            ' lookup returns one of the unit strings below.
            If strPropertyName.ToLower = "totaleffort" Then strUnitsPropertyname = "TimeUnitsEffort" Else If strPropertyName.ToLower = "waittime" Then strUnitsPropertyname = "TimeUnitsWaitTime"
            Try
                Select Case objElement.Properties(strUnitsPropertyname).Value.ToLower

                    Case "seconds"
                        ' The unit names are compared in lowercase, so a stored "Minutes" matches
                        ' too. For example, 90 minutes times 1/60 gives 1.5 hours, and 2 working
                        ' days times 7.5 gives 15 hours.
                        factor = (1.0 / 3600.0)
                    Case "minutes"
                        factor = (1.0 / 60.0)
                    Case "hours"
                        factor = 1.0
                    Case "working day (7.5 hours)"
                        factor = 7.5
                    Case "day (24 hours)"
                        factor = 24


                End Select

            Catch ex As Exception

            End Try

        End If

        Return factor
    End Function

    ''' <summary>
    ''' Returns a property as a number, converted to hours only for totaleffort and waittime
    ''' (case-insensitive). Every other property is returned as stored without unit conversion.
    ''' </summary>
    Private Function TimeNormalisedPropertyValue(objElement As ElementBase, strPropertyName As String) As Double
        Select Case strPropertyName.ToLower
            Case "totaleffort", "waittime"
                Return CDblRenvarex(objElement.Properties(strPropertyName).Value) * TimeFactorToConvertToHours(objElement, strPropertyName)
            Case Else
                Return CDblRenvarex(objElement.Properties(strPropertyName).Value)
        End Select

    End Function

    ''' <summary>
    ''' Converts a stored time first to hours and then into ReportTimeUnits by dividing out the
    ''' report unit. For example, 90 minutes becomes 1.5 hours, which is 90 in minutes, 5400 in
    ''' seconds or 0.2 working days.
    ''' </summary>
    Private Function TimeNormalisedToReportingUnits(objElement As ElementBase, strPropertyName As String) As Double
        Dim dblTime As Double = 0
        Try
            Dim NormalisedtoHours = CDblRenvarex(objElement.Properties(strPropertyName).Value) * TimeFactorToConvertToHours(objElement, strPropertyName)
            Dim factor As Double = 1.0
            ' An unrecognised ReportTimeUnits value leaves the factor at 1.0, so the result is
            ' reported in hours.
            Select Case ReportTimeUnits.ToLower

                Case "seconds"
                    factor = 3600.0
                Case "minutes"
                    factor = 60.0
                Case "hours"
                    factor = 1.0

                Case "working day (7.5 hours)"
                    factor = (1.0 / 7.5)
                Case "day (24 hours)"
                    factor = (1.0 / 24.0)

            End Select
            ' Any exception while reading or converting leaves dblTime at 0, so a missing property
            ' shows as zero in the report.
            dblTime = NormalisedtoHours * factor

        Catch ex As Exception

        End Try
        Return dblTime
    End Function
    ''' <summary>
    ''' Writes an element's name as a link to the HTML page generated for its parent map, followed
    ''' by ", " and a "(Visio file)" link to the map file itself. The builder is always left in
    ''' black with no underline. DirectCast requires the ParentMap to be a DocumentBase and throws
    ''' otherwise.
    ''' </summary>
    Private Sub HyperlinkTableCell(objElement As ElementBase, objDocumentBuilder As Aspose.Words.DocumentBuilder)
        ' get the file name that would be created by the html export module
        Dim strHTMLFileName = DirectCast(objElement.ParentMap, Common.ProcessObjects.DocumentBase).HTMLFileName(WebFullPath)

        ' set the font to blue and underline
        objDocumentBuilder.Font.Color = System.Drawing.Color.Blue
        objDocumentBuilder.Underline = Aspose.Words.Underline.Single
        Try
            ' If the link cannot be inserted, the name is written as plain black text instead, so
            ' the cell still identifies the element.
            objDocumentBuilder.InsertHyperlink(objElement.ConnectName, strHTMLFileName, False)

        Catch ex As Exception
            objDocumentBuilder.Font.Color = System.Drawing.Color.Black
            objDocumentBuilder.Underline = Aspose.Words.Underline.None
            objDocumentBuilder.Write(objElement.ConnectName)
        End Try


        ' The reset after the try also covers the successful path, so the ", " separator and later
        ' text are not styled as a link.
        objDocumentBuilder.Font.Color = System.Drawing.Color.Black
        objDocumentBuilder.Underline = Aspose.Words.Underline.None
        objDocumentBuilder.Write(", ")


        Dim strVSDXPath = DirectCast(objElement.ParentMap, Common.ProcessObjects.DocumentBase).FullPathAndFileName
        objDocumentBuilder.Font.Color = System.Drawing.Color.Blue
        objDocumentBuilder.Underline = Aspose.Words.Underline.Single

        Try
            ' A failure to insert the map-file link is swallowed and nothing is written in its
            ' place, leaving only the trailing ", " after the name.
            objDocumentBuilder.InsertHyperlink("(Visio file)", strVSDXPath, False)

        Catch ex As Exception

        End Try
        objDocumentBuilder.Font.Color = System.Drawing.Color.Black
        objDocumentBuilder.Underline = Aspose.Words.Underline.None


    End Sub

    ''' <summary>
    ''' Builds the web folder for the HTML pages from the server root with a guaranteed trailing
    ''' slash, a fixed URL-encoded library segment, the name of mdirmmr's parent folder, the folder
    ''' from FolderNameWithoutMapsFor and a final "html/" segment.
    ''' </summary>
    Private Function WebFullPath() As String
        Return EnsurePathWithTrailingSlash(ProcessNavigatorSupport.WebServerRoot) & "ProcessLibraries%202011/" & mdirmmr.Parent.Name & "/" & FolderNameWithoutMapsFor() & "/html/"
    End Function


End Class
