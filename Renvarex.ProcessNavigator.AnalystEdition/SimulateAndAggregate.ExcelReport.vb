' Builds the simulation reports for one end-to-end process: an Excel workbook of the most likely
' pathways, and sections of a Word Process Status Report written through the shared document
' builder mobjPSRBuilder. SimReportExcel fills a Base Data sheet, one detail sheet per top pathway
' and a Pathways Summary sheet, linking them with named ranges and R1C1 formulas. It also writes
' rows into the shared mobjChecklistWorksheet and mobjSummaryWorksheet, which outlive a single
' call. SimReportPSR appends the report sections in a fixed order, so their position in the
' document follows the order of the calls.
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.MappingEdition.Forms
Imports Aspose.Words
Imports System.IO
Imports Microsoft.Win32
Imports Aspose.Cells

Partial Public Class SimulateAndAggregate

#Region " Reporting Code "

#Region " Aggregate to menu level "

#Region " Excel and Word Reports "

    ''' <summary>
    ''' Writes the detail workbook only when CreatePSR is set and there are fewer than 5000
    ''' execution paths. Errors inside are reported and swallowed, so the simulation can move on to
    ''' the next object.
    ''' </summary>
    Private Sub SimReportExcel(ByVal objE2EP As E2EP)
        ' VB's And evaluates both operands here; the 5000 limit is checked again after the block
        ' to warn the user.
        If CreatePSR And objE2EP.ExecutionPaths.Count < 5000 Then

            Try
                ' Aspose Cells
                '                    
                '                    ' The excel file is built up as follows:
                '                    ' First worksheet = "Base Data" - this contains the elements touched by the simulation
                '                    ' and their base values, one row per element.
                '                    ' Subsequent worksheets are execution paths and each worksheet details the elements
                '                    ' experienced during the pathway. In this case they are named: "Pathway n detail."
                '                    ' Each worksheet derives a total row from the components of the pathway.
                '                    ' Another worksheet provides a summary of the aggregate pathway results as a row in a table.
                '                    ' The base data is linked with the pathway rows by a HLOOKUP function whose row
                '                    ' is found by a MATCH against the AutoNumbers range (known as chaining). Example below:
                '                    ' =HLOOKUP(R1C,BaseData,MATCH(RC3,AutoNumbers,0),0)
                '                    ' The HLOOKUP matches on R1C (the column name) which is the same on both worksheets.


                ' Start Aspose Cells code
                '                    ' used to write detailed path files.
                Dim objWorkbook As Aspose.Cells.Workbook
                ' Sheets are added by name and fetched back by name, so each title used below must
                ' be unique within the workbook.
                objWorkbook = New Aspose.Cells.Workbook
                Dim lngRowNumber As Integer
                lngRowNumber = 0
                Dim strTitle As String = "Base Data"
                Dim objWorksheet As Aspose.Cells.Worksheet
                Dim objRange As Aspose.Cells.Range

                'Add a new worksheet to the Excel object
                objWorkbook.Worksheets.Add(strTitle)

                gEventProgress.RaiseDisplayProgressMessage("Writing worksheet " & strTitle, MessageStatus.trLow)
                objWorksheet = objWorkbook.Worksheets.Item(strTitle)

                Dim lngColNumber As Integer = 0
                With objWorksheet

                    ' Base Data columns are fixed at 0 to 4, and aggregate properties start at
                    ' column 5 in the order of mcolAggregateProperties.Values.
                    .Cells(lngRowNumber, 0).PutValue("Object")
                    .Cells(lngRowNumber, 1).PutValue("Level")
                    .Cells(lngRowNumber, 2).PutValue("AutoNumber")
                    .Cells(lngRowNumber, 3).PutValue("Object Type")
                    .Cells(lngRowNumber, 4).PutValue("Value Added")

                    ' The checklist header shares row 0 with the Base Data header, because
                    ' lngRowNumber is still 0 at this point.
                    mobjChecklistWorksheet.Cells(lngRowNumber, 0).PutValue("Object")
                    mobjChecklistWorksheet.Cells(lngRowNumber, 1).PutValue("Type")
                    mobjChecklistWorksheet.Cells(lngRowNumber, 2).PutValue("Auto-Number")
                    mobjChecklistWorksheet.Cells(lngRowNumber, 3).PutValue("Assigned To")
                    mobjChecklistWorksheet.Cells(lngRowNumber, 4).PutValue("Current Status")
                    mobjChecklistWorksheet.Cells(lngRowNumber, 5).PutValue("Date Completed")
                    lngColNumber = 4
                    ' lngColNumber ends at 4 plus the number of aggregate properties, and this
                    ' width is later used for the BaseData range.
                    For Each objPropertiesXMLProperty In mcolAggregateProperties.Values
                        lngColNumber = lngColNumber + 1
                        .Cells(lngRowNumber, lngColNumber).PutValue(objPropertiesXMLProperty.Name)
                    Next
                    Dim intActivityCounter As Integer = 0
                    ' Only elements marked as touched by the simulation get a Base Data row, so
                    ' row 1 onward maps one-to-one to touched elements.
                    For Each objElementBase As ElementBase In gProcessObjects.AllElements(True, False)
                        If objElementBase.SimTouchedBySimulation Then
                            lngRowNumber = lngRowNumber + 1
                            Dim strObject As String = objElementBase.ConnectName
                            .Cells(lngRowNumber, 0).PutValue(strObject)
                            .Cells(lngRowNumber, 1).PutValue(objElementBase.Level)
                            .Cells(lngRowNumber, 2).PutValue(objElementBase.MultiMapRank)
                            .Cells(lngRowNumber, 3).PutValue(objElementBase.ElementTypeString)
                            ' Assumes every touched element can be cast to ShapeBase and carries a
                            ' "ValueAdded" property; a failed cast or lookup ends up in the outer
                            ' Catch.
                            .Cells(lngRowNumber, 4).PutValue(DirectCast(objElementBase, ShapeBase).Properties("ValueAdded").Value)
                            If objElementBase.ElementType = ShapeType.trActivity Or objElementBase.ElementType = ShapeType.trActivity Then
                                intActivityCounter = intActivityCounter + 1
                                ' Checklist rows use their own counter, so they stay contiguous
                                ' from row 1 even though Base Data rows include non-activity
                                ' elements.
                                mobjChecklistWorksheet.Cells(intActivityCounter, 0).PutValue(strObject)
                                mobjChecklistWorksheet.Cells(intActivityCounter, 1).PutValue(objElementBase.ElementTypeString)
                                mobjChecklistWorksheet.Cells(intActivityCounter, 2).PutValue(objElementBase.MultiMapRank)
                            End If
                            lngColNumber = 4
                            For Each objPropertiesXMLProperty In mcolAggregateProperties.Values
                                lngColNumber = lngColNumber + 1
                                ' Property values are filled only for elements on the seabed that
                                ' actually hold the property; other cells stay blank, and HLOOKUP
                                ' returns them as empty.
                                If objElementBase.OnSeabed(True) Then
                                    If DirectCast(objElementBase, ShapeBase).Properties.Contains(objPropertiesXMLProperty.Name) Then
                                        .Cells(lngRowNumber, lngColNumber).PutValue(CDblRenvarex(DirectCast(objElementBase, ShapeBase).Properties(objPropertiesXMLProperty.Name).Value))
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' The filter covers row 0 from column 0 to the last header cell, which gives
                    ' every header a dropdown.
                    .AutoFilter.SetRange(0, 0, .Cells.EndCellInRow(0).Column)
                    .AutoFitColumns()
                End With
                ' The checklist is sorted after all rows are written, ascending on column index 2,
                ' the Auto-Number column.
                mobjChecklistWorksheet.AutoFilter.SetRange(0, 0, mobjChecklistWorksheet.Cells.EndCellInRow(0).Column)
                mobjChecklistWorksheet.AutoFitColumns()
                mobjChecklistWorksheet.AutoFilter.Sorter.Order1 = Aspose.Cells.SortOrder.Ascending
                mobjChecklistWorksheet.AutoFilter.Sorter.Key1 = 2
                mobjChecklistWorksheet.AutoFilter.Sorter.Sort()

                ' BaseData spans header row 0 through the last element row and columns 0 to
                ' lngColNumber. Example: 10 touched elements and 3 properties give rows 0-10 and
                ' columns 0-7.
                objRange = objWorksheet.Cells.CreateRange(0, 0, lngRowNumber + 1, lngColNumber + 1)
                objRange.Name = "BaseData"
                ' AutoNumbers is column 2 over the same rows, starting at row 0. A MATCH position
                ' against it therefore equals the matching row's index in BaseData, which is what
                ' HLOOKUP's row argument needs.
                objRange = objWorksheet.Cells.CreateRange(0, 2, lngRowNumber + 1, 1)
                objRange.Name = "AutoNumbers"

                '                    ' Create the Summary worksheet
                Dim lngCounter As Integer = 0
                ' Column 0 holds the pathway label and column 1 its likelihood. Metric columns
                ' start at 2, each sitting two columns left of the same metric on a detail sheet.
                objWorkbook.Worksheets.Add("Pathways Summary")
                Dim objSummaryWorksheet As Aspose.Cells.Worksheet
                objSummaryWorksheet = objWorkbook.Worksheets("Pathways Summary")
                Dim objTopPathways As SortedSet(Of E2EP.ExecutionPath)
                With objSummaryWorksheet
                    .Cells(0, 0).PutValue("Pathway")
                    .Cells(0, 1).PutValue("Likelihood")

                    ' The set's iteration order fixes the numbering: the first path yielded
                    ' becomes "Pathway 1", and so on.
                    objTopPathways = mobjE2EP.TopXMostLikelyExecutionPaths(50)
                    For Each objExecutionPath As E2EP.ExecutionPath In objTopPathways
                        lngCounter = lngCounter + 1
                        ' Detail sheet titles are "Pathway n detail", and the summary formulas
                        ' below quote this exact text, so the two must stay in step.
                        strTitle = "Pathway " & lngCounter & " detail"
                        objWorkbook.Worksheets.Add(strTitle)

                        gEventProgress.RaiseDisplayProgressMessage("Writing path worksheet " & strTitle, MessageStatus.trLow)
                        Dim expWorksheet As Aspose.Cells.Worksheet
                        expWorksheet = objWorkbook.Worksheets(strTitle)
                        lngRowNumber = 0

                        With expWorksheet

                            .Cells(lngRowNumber, 0).PutValue("Object")
                            .Cells(lngRowNumber, 1).PutValue("Level")
                            .Cells(lngRowNumber, 2).PutValue("AutoNumber")
                            .Cells(lngRowNumber, 3).PutValue("ValueAdded")
                            ' Detail sheets have one less fixed column than Base Data, so metrics
                            ' start at column 4 here. HLOOKUP finds columns by header name, so the
                            ' offset between the two sheets does not matter.
                            Dim lngColCounter As Integer = 3
                            lngColNumber = lngColCounter
                            For Each objPropertiesXMLProperty In mcolAggregateProperties.Values
                                lngColNumber = lngColNumber + 1
                                .Cells(lngRowNumber, lngColNumber).PutValue(objPropertiesXMLProperty.Name)
                                ' Writes the summary header into row 0 (lngRowNumber is still 0)
                                ' at column minus 2. The same names are rewritten for each
                                ' pathway, with the same result.
                                objSummaryWorksheet.Cells(lngRowNumber, lngColNumber - 2).PutValue(objPropertiesXMLProperty.Name)
                            Next

                            ' Relationships are skipped, so each row is a non-relationship object
                            ' met on the path, in path order.
                            For Each objElementBase As ElementBase In objExecutionPath.PathObjects

                                If Not objElementBase.ElementType = ShapeType.trRelationship Then
                                    lngRowNumber = lngRowNumber + 1
                                    Dim strObject As String = objElementBase.ConnectName
                                    .Cells(lngRowNumber, 0).PutValue(strObject)
                                    .Cells(lngRowNumber, 1).PutValue(objElementBase.Level)
                                    .Cells(lngRowNumber, 2).PutValue(objElementBase.MultiMapRank)
                                    ' Assumes each non-relationship path object is a ShapeBase
                                    ' with a "ValueAdded" property.
                                    .Cells(lngRowNumber, 3).PutValue(DirectCast(objElementBase, ShapeBase).Properties("ValueAdded").Value)
                                    lngColNumber = lngColCounter
                                    For Each objPropertiesXMLProperty In mcolAggregateProperties.Values
                                        lngColNumber = lngColNumber + 1

                                        If DirectCast(objElementBase, ShapeBase).Properties.Contains(objPropertiesXMLProperty.Name) Then
                                            .Cells(lngRowNumber, lngColNumber).PutValue(CDblRenvarex(DirectCast(objElementBase, ShapeBase).Properties(objPropertiesXMLProperty.Name).Value))
                                        End If
                                        ' The formula is assigned to the same cell afterwards, so
                                        ' the cell ends up reading from Base Data. R1C is this
                                        ' column's header on row 1, and RC3 is this row's
                                        ' AutoNumber in column 3 (1-based).
                                        .Cells(lngRowNumber, lngColNumber).R1C1Formula = "=HLOOKUP(R1C,BaseData,MATCH(RC3,AutoNumbers,0),0)"
                                    Next
                                End If
                            Next
                            ' The total row comes right after the last object row. Example: 3
                            ' objects fill rows 1-3, so the total sits on row 4 (0-based), which
                            ' is R5 in R1C1.
                            lngRowNumber = lngRowNumber + 1
                            .Cells(lngRowNumber, 0).PutValue("End-to-End Pathway Total")
                            ' path likelihood
                            objSummaryWorksheet.Cells(lngCounter, 0).PutValue("Pathway " & lngCounter)
                            ' Likelihood is the path's share of all executions. Example: a
                            ' frequency of 30 out of 120 executions gives 0.25.
                            objSummaryWorksheet.Cells(lngCounter, 1).PutValue(objExecutionPath.Frequency / objE2EP.mintTotalExecutions)
                            ' The relative range R[-r+1] to R[-1] runs from the first data row
                            ' down to the row above the total. Example: a total on row 4 gives
                            ' R[-3]:R[-1], which covers rows 1-3.
                            For lngCounter2 As Integer = 4 To lngColNumber
                                .Cells(lngRowNumber, lngCounter2).R1C1Formula = "=SUM(R[" & -lngRowNumber + 1 & "]C[0]:R[-1]C[0])"
                                ' The summary cell two columns left of this one uses C[2] to point
                                ' back at this column, and an absolute row to point at this
                                ' sheet's total row.
                                objSummaryWorksheet.Cells(lngCounter, lngCounter2 - 2).R1C1Formula = "='Pathway " & lngCounter & " detail'!R" & lngRowNumber + 1 & "C[2]"
                            Next
                            ' Add the summary row
                            Dim intFirstMetricColumn As Integer = lngColCounter + 1
                            ' The last metric column is read from the header row, so it matches
                            ' the property count written above.
                            Dim intLastMetricColumn As Integer = .Cells.EndCellInRow(0).Column
                            For intCounter3 As Integer = intFirstMetricColumn To intLastMetricColumn
                                ' Looks up each metric's aggregation method by the header text
                                ' written earlier, and the loop below then rewrites the total
                                ' cells set by the previous SUM loop.
                                Dim strAggregate As String = mcolAggregateProperties.Item(.Cells(0, intCounter3).StringValue).AggregationMethod
                                Select Case strAggregate
                                    Case "MAX"
                                        .Cells(lngRowNumber, intCounter3).R1C1Formula = "=MAX(R[" & -lngRowNumber + 1 & "]C[0]:R[-1]C[0])"
                                    Case "MIN"
                                        .Cells(lngRowNumber, intCounter3).R1C1Formula = "=MIN(R[" & -lngRowNumber + 1 & "]C[0]:R[-1]C[0])"
                                    Case "AVERAGE"
                                        ' Zero cells are excluded from the average. Example:
                                        ' values 0, 4 and 8 average to 6, not 4.
                                        .Cells(lngRowNumber, intCounter3).R1C1Formula = "=AVERAGEIF(R[" & -lngRowNumber + 1 & "]C[0]:R[-1]C[0],""<>0"")"
                                    Case Else
                                        ' Any method other than MAX, MIN or AVERAGE falls back to
                                        ' a plain sum.
                                        .Cells(lngRowNumber, intCounter3).R1C1Formula = "=SUM(R[" & -lngRowNumber + 1 & "]C[0]:R[-1]C[0])"
                                End Select
                                ' Rewrites the same summary link as before, so it points at the
                                ' recalculated total.
                                objSummaryWorksheet.Cells(lngCounter, intCounter3 - 2).R1C1Formula = "='Pathway " & lngCounter & " detail'!R" & lngRowNumber + 1 & "C[2]"
                            Next

                            ' Set the autofilter
                            .AutoFilter.SetRange(0, 0, .Cells.EndCellInRow(0).Column)
                            .AutoFitColumns()


                        End With
                    Next
                End With

                ' Construct the End-to-end Total Row
                objSummaryWorksheet.Cells(lngCounter + 1, 0).PutValue("End-to-end Total")
                ' Rows 1 to lngCounter hold the pathways, so the total row is lngCounter + 1.
                Dim intLastColumn As Integer = objSummaryWorksheet.Cells.EndCellInRow(0).Column
                For intCounter4 As Integer = 2 To intLastColumn
                    ' Each metric column is weighted by likelihood. The range starts at R1, the
                    ' header row, whose text adds nothing to the product, and R1C[-c+1] always
                    ' resolves to the Likelihood column.
                    objSummaryWorksheet.Cells(lngCounter + 1, intCounter4).R1C1Formula =
                        "=SUMProduct(R1C[" & -intCounter4 + 1 & "]:R[-1]C[" & -intCounter4 + 1 & "],R1C[0]:R[-1]C[0])"
                Next

                ' Set the autofilter
                objSummaryWorksheet.AutoFilter.SetRange(0, 0, objSummaryWorksheet.Cells.EndCellInRow(0).Column)
                objSummaryWorksheet.AutoFitColumns()

                ' Evaluates all formulas written so far, so the saved file carries computed values
                ' as well as formulas.
                objWorkbook.CalculateFormula()

                'Build infinite loops
                If objE2EP.IsInfinite Then
                    ' Written only for infinite executions, and it lists the tokens of the current
                    ' execution path rather than any top pathway.
                    strTitle = "Infinite Path"
                    'Add a new worksheet to the Excel object
                    objWorkbook.Worksheets.Add(strTitle)

                    gEventProgress.RaiseDisplayProgressMessage("Writing path worksheet " & strTitle, MessageStatus.trLow)
                    Dim expWorksheet As Aspose.Cells.Worksheet
                    expWorksheet = objWorkbook.Worksheets.Item(strTitle)

                    expWorksheet.Cells(0, 0).PutValue("Object")
                    expWorksheet.Cells(0, 1).PutValue("Level")
                    expWorksheet.Cells(0, 2).PutValue("Probability")
                    lngRowNumber = 1
                    ' One row per token pass, showing the receiving element and its running path
                    ' probability.
                    For Each objTokenPass As TokenPass In objE2EP.CurrentExecutionPath.Tokens
                        expWorksheet.Cells(lngRowNumber, 0).PutValue(objTokenPass.ReceivingElement.ConnectName)
                        expWorksheet.Cells(lngRowNumber, 1).PutValue(objTokenPass.ReceivingElement.Level)
                        expWorksheet.Cells(lngRowNumber, 2).PutValue(objTokenPass.PathProbability)
                        lngRowNumber = lngRowNumber + 1
                    Next

                    expWorksheet.AutoFilter.SetRange(0, 0, expWorksheet.Cells.EndCellInRow(0).Column)
                    expWorksheet.AutoFitColumns()

                End If

                Dim strPathMetricsOutput As String = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Process Metrics Output Path", GetDefaultProcessMetricsFolder()))

                Dim dtmStartTime As Date = Now
                ' An empty EndPointID is shown as "All End Points" in the file name.
                Dim strEndPointID As String = objE2EP.EndPointID
                If strEndPointID = "" Then
                    strEndPointID = "All End Points"
                End If

                ' Build a difference matrix 
                strTitle = "Difference Matrix"
                'Add a new worksheet to the Excel object
                objWorkbook.Worksheets.Add(strTitle)

                gEventProgress.RaiseDisplayProgressMessage("Writing path worksheet " & strTitle, MessageStatus.trLow)
                Dim diffWorksheet As Aspose.Cells.Worksheet
                diffWorksheet = objWorkbook.Worksheets(strTitle)
                ' Builds a square grid, one row and one column per top pathway, with 1-based
                ' labels in the header row and header column. Each cell holds
                ' objE2EP.PathDifference for the zero-based pair of indices.
                For intCounter5 As Integer = 0 To objTopPathways.Count - 1
                    diffWorksheet.Cells(intCounter5 + 1, 0).PutValue("Pathway " & intCounter5 + 1)
                    diffWorksheet.Cells(0, intCounter5 + 1).PutValue("Pathway " & intCounter5 + 1)
                    For intCounter6 As Integer = 0 To objTopPathways.Count - 1
                        diffWorksheet.Cells(intCounter5 + 1, intCounter6 + 1).PutValue(objE2EP.PathDifference(intCounter5, intCounter6))
                    Next
                Next

                ' Finally move the base data worksheet to the last position and delete the first sheet.
                objWorkbook.Worksheets.Item("Base Data").MoveTo(objWorkbook.Worksheets.Count - 1)
                ' Final order of sheets: summary, pathway details, the optional infinite path,
                ' difference matrix, then Base Data. The workbook's initial default sheet is
                ' removed, so only generated sheets remain.
                objWorkbook.Worksheets.RemoveAt("Sheet1")
                ' The file name is built from the start and end points, so running again for the
                ' same pair overwrites the earlier workbook.
                Dim strPathDetailname As String = "From " & objE2EP.StartPointID & " to " & strEndPointID & ".xlsx"
                Dim strPathDetailFilePath = ProcessStatusReportFolder() & "\" & strPathDetailname
                gEventProgress.RaiseDisplayProgressMessage("Saving detailed model to " & strPathDetailFilePath, MessageStatus.trLow)
                ' A failed save is reported on its own, and the master summary row below is still
                ' written.
                Try
                    objWorkbook.Save(strPathDetailFilePath, Aspose.Cells.SaveFormat.Xlsx)
                Catch ex As Exception
                    gEventProgress.RaiseUnanticipatedException("Cannot save detailed model", ex)
                End Try


                ' Static keeps the row counter across calls, so each end-to-end process gets the
                ' next row of mobjSummaryWorksheet. It starts at 1, leaving row 0 for headers.
                Static intSummaryE2EPCount As Integer = 1


                ' Summary values.
                mobjSummaryWorksheet.Cells(intSummaryE2EPCount, 0).PutValue(objE2EP.StartPointID)
                mobjSummaryWorksheet.Cells(intSummaryE2EPCount, 1).PutValue(objE2EP.EndPointID)

                ' Writes a hyperlink.
                mobjSummaryWorksheet.Hyperlinks.Add(mobjSummaryWorksheet.Cells(intSummaryE2EPCount, 2).Name, 1, 1, strPathDetailname)
                ' Master columns 3 onward take one aggregate measure each, one per aggregate
                ' property.
                For lngAggMeasure As Integer = 3 To mcolAggregateProperties.Count + 2
                    ' Links to the detail file's End-to-end Total row, which is R(lngCounter+2) in
                    ' 1-based R1C1. C[-1] maps master column 3 to summary column 2, the first
                    ' metric.
                    mobjSummaryWorksheet.Cells(intSummaryE2EPCount, lngAggMeasure).R1C1Formula = "='[" & strPathDetailname & "]Pathways Summary'!R" & lngCounter + 2 & "C[-1]"
                Next
                ' The counter only advances when the whole block succeeds, so a failure leaves
                ' that row to be overwritten by the next end-to-end process.
                intSummaryE2EPCount = intSummaryE2EPCount + 1
            Catch ex As Exception
                ' Catches failures anywhere in the workbook build except the save, which has its
                ' own handler.
                gEventProgress.RaiseUnanticipatedException("Error writing to report file. Simulation will continue to next object.", ex)
            End Try
        End If
        ' Sits outside the CreatePSR check, so the warning is raised even when no report was
        ' requested.
        If objE2EP.ExecutionPaths.Count >= 5000 Then
            gEventProgress.RaiseAnticipatedExceptionFromString("Pathways exceed 5000 so the Excel detail has not been written.", "Too Many Pathways")
        End If
    End Sub

    ''' <summary>
    ''' Every section writes to the same builder, so the calls must stay in this order. An exception
    ''' ends the remaining sections for this object but does not stop the simulation.
    ''' </summary>
    Private Sub SimReportPSR(ByVal objE2EP As E2EP)
        If CreatePSR Then
            Try
                ' The introduction ends with a page break, so the sections that follow start on a
                ' new page.
                PSRIntroduction(objE2EP)
                PSRCostDetailBreakdown(objE2EP)
                PSRRisks(objE2EP)
                PSRNonConformances(objE2EP)
                PSRValueStreamAnalysis(objE2EP)
                PSRExecutionChecklist(objE2EP)
                PSRImprovementOpportunities(objE2EP)
                PSRStructuralInformation(objE2EP)
            Catch ex As Exception
                gEventProgress.RaiseUnanticipatedException("Error writing To Word report file. Simulation will Continue To Next Object.", ex)
            End Try
        End If
    End Sub

#Region " Process Status Report "

    ''' <summary>
    ''' Writes the title and a two-column table of aggregate metrics for the process, with time
    ''' values converted to ReportTimeUnits.
    ''' </summary>
    Private Sub PSRIntroduction(ByVal objE2EP As E2EP)
        Dim dblTime As Double

        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 1"
        mobjPSRBuilder.Writeln("Process Status Report for '" & objE2EP.StartPoints()(0).Name & "'")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 2"
        mobjPSRBuilder.Writeln("Cost, Time, Effort, Resources & Lean Six Sigma")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"
        mobjPSRBuilder.Writeln("The metrics in this section are estimates derived from a Process Simulation. ")
        mobjPSRBuilder.Writeln()

        ' Writes a table.
        mobjPSRBuilder.StartTable()
        '            ' Call the builder to write a cell to the first column of the row.
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Cost")
        mobjPSRBuilder.InsertCell()
        ' Assumes objE2EP can be cast to ShapeBase and carries a "Cost" property. The "c" format
        ' uses the current culture's currency.
        Dim dblCost As Double = CDblRenvarex(DirectCast(objE2EP, ShapeBase).Properties("Cost").Value)
        mobjPSRBuilder.Write(dblCost.ToString("c"))
        mobjPSRBuilder.EndRow()

        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Effort (In units of " & ReportTimeUnits & ")")
        mobjPSRBuilder.InsertCell()
        ' dblTime is reused for each time row and holds ValueAddTime by the time the efficiency is
        ' calculated.
        dblTime = TimeNormalisedToReportingUnits(objE2EP, "TotalEffort")
        mobjPSRBuilder.Write(dblTime.ToString("n"))
        mobjPSRBuilder.EndRow()

        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Wait Time (In units of " & ReportTimeUnits & ")")
        mobjPSRBuilder.InsertCell()
        dblTime = TimeNormalisedToReportingUnits(objE2EP, "WaitTime")
        mobjPSRBuilder.Write(dblTime.ToString("n"))
        mobjPSRBuilder.EndRow()

        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Cycle Time = Effort + Wait Time (In units of " & ReportTimeUnits & ")")
        mobjPSRBuilder.InsertCell()
        ' Cycle time is recomputed from the two conversions, not taken from the values displayed
        ' above.
        Dim dblCycleTime As Double = TimeNormalisedToReportingUnits(objE2EP, "WaitTime") + TimeNormalisedToReportingUnits(objE2EP, "TotalEffort")
        mobjPSRBuilder.Write(dblCycleTime.ToString("n"))
        mobjPSRBuilder.EndRow()

        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Value Add Time (In units of " & ReportTimeUnits & ")")
        mobjPSRBuilder.InsertCell()
        dblTime = TimeNormalisedToReportingUnits(objE2EP, "ValueAddTime")
        mobjPSRBuilder.Write(dblTime.ToString("n"))
        mobjPSRBuilder.EndRow()

        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Process Cycle Efficiency = Value Add Time/Cycle Time")
        mobjPSRBuilder.InsertCell()
        Dim dblPCE As Double
        ' A zero cycle time gives 0 % rather than dividing by zero.
        If dblCycleTime = 0 Then
            dblPCE = 0.0
        Else
            dblPCE = dblTime / dblCycleTime
        End If
        ' Example: a value-add time of 2 over a cycle time of 8 gives 0.25, shown as a percentage
        ' by the "p" format.
        mobjPSRBuilder.Write(dblPCE.ToString("p"))
        mobjPSRBuilder.EndRow()

        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Cost of Failure (non-conformances)")
        mobjPSRBuilder.InsertCell()
        Dim dblCOF As Double = CDblRenvarex(DirectCast(objE2EP, ShapeBase).Properties("CumulativeCostOfNonConformance").Value)
        mobjPSRBuilder.Write(dblCOF.ToString("c"))
        mobjPSRBuilder.EndRow()

        ' Finalised the table
        mobjPSRBuilder.EndTable()
        mobjPSRBuilder.Writeln()
        mobjPSRBuilder.InsertBreak(BreakType.PageBreak)
    End Sub

    ''' <summary>
    ''' Lists each seabed activity of the process with its frequency, unit cost, cost contribution
    ''' and effort.
    ''' </summary>
    Private Sub PSRCostDetailBreakdown(ByVal obje2ep As E2EP)

        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 2"
        mobjPSRBuilder.Writeln("Cost Detail Breakdown")
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"
        mobjPSRBuilder.Writeln("The seabed objects listed below contribute to costs.")

        ' Writes a table.
        Dim objTable As Aspose.Words.Tables.Table = mobjPSRBuilder.StartTable()
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Activity")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Frequency (per End-to-End Process Execution)")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Cost (per Activity Execution)")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Cost Contribution = Frequency * Cost")
        mobjPSRBuilder.InsertCell()
        mobjPSRBuilder.Write("Total Effort (" & ReportTimeUnits & ")")

        mobjPSRBuilder.EndRow()

        '' Call the builder to write a cell to the first column of the row.
        For Each objActivity As activity In obje2ep.E2EPActivities
            ' Only activities on the seabed are listed, matching the introductory sentence written
            ' above the table.
            If DirectCast(objActivity, ElementBase).OnSeabed(True) Then
                mobjPSRBuilder.InsertCell()
                HyperlinkTableCell(objActivity, mobjPSRBuilder)

                mobjPSRBuilder.InsertCell()
                mobjPSRBuilder.Write(DirectCast(objActivity, ElementBase).SimFrequencyOfOccurrence.ToString("n2"))
                mobjPSRBuilder.InsertCell()
                ' Changed from total activity executions to end-to-end pathway executions.
                mobjPSRBuilder.Write(CDblRenvarex(DirectCast(objActivity, ShapeBase).Properties("Cost").Value).ToString("c"))
                mobjPSRBuilder.InsertCell()
                Dim dblCost As Double = 0.0
                ' Example: a cost of 40 per execution at a frequency of 2.5 per end-to-end run
                ' contributes 100.
                dblCost = CDblRenvarex(DirectCast(objActivity, ShapeBase).Properties("Cost").Value) * DirectCast(objActivity, ElementBase).SimFrequencyOfOccurrence
                mobjPSRBuilder.Write(dblCost.ToString("c"))

                mobjPSRBuilder.InsertCell()
                mobjPSRBuilder.Write(TimeNormalisedToReportingUnits(objActivity, "TotalEffort").ToString("n2"))

                mobjPSRBuilder.EndRow()
            End If
        Next

        ' The table reference is captured at StartTable so the header row can be formatted after
        ' EndTable, which makes it repeat as a heading row.
        mobjPSRBuilder.EndTable()

        '            ' Optionally customize to format first row of table as headings.
        objTable.FirstRow.RowFormat.HeadingFormat = True

        mobjPSRBuilder.Writeln()
    End Sub

    ''' <summary>
    ''' Lists activities with a RiskScore above 1 in a table, or writes a single sentence when there
    ''' are none.
    ''' </summary>
    Private Sub PSRRisks(ByVal obje2ep As e2ep)

        ' May need to annotate the risk with control activities - along with cost and time contribution.
        mobjPSRBuilder.ParagraphFormat.StyleName = "Heading 2"
        mobjPSRBuilder.Writeln("Risks")

        ' Do a loop through the relevent activities for the RiskManagementIndicator - there is a risk if RiskScore > 1
        Dim blnRiskExists As Boolean = False
        ' First pass only decides between the table and the "no risk" sentence, and stops at the
        ' first hit.
        For Each objActivity As activity In obje2ep.E2EPActivities
            If CDblRenvarex(DirectCast(objActivity, ShapeBase).Properties("RiskScore").Value) > 1 Then
                blnRiskExists = True
                Exit For
            End If
        Next

        ' Normal style is set before either branch, so both the table and the fallback sentence
        ' use it.
        mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"
        If blnRiskExists Then
            mobjPSRBuilder.Writeln("The following Activities have been flagged as requiring Risk Management (Risk Score > 1.)")

            mobjPSRBuilder.Writeln()

            '                ' Writes a table.
            Dim objTable As Aspose.Words.Tables.Table = mobjPSRBuilder.StartTable()
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Activity Name")
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Risk Score")
            mobjPSRBuilder.InsertCell()
            mobjPSRBuilder.Write("Controls")

            mobjPSRBuilder.EndRow()

            ' Second pass uses the same strict test: a score of 1 is left out, while 1.5 is
            ' listed.
            For Each objActivity As activity In obje2ep.E2EPActivities
                If CDblRenvarex(DirectCast(objActivity, ShapeBase).Properties("RiskScore").Value) > 1 Then

                    mobjPSRBuilder.InsertCell()
                    HyperlinkTableCell(objActivity, mobjPSRBuilder)
                    mobjPSRBuilder.InsertCell()
                    ' Writes the raw property value, not the converted number used in the
                    ' comparison.
                    mobjPSRBuilder.Write(DirectCast(objActivity, ShapeBase).Properties("RiskScore").Value)
                    mobjPSRBuilder.InsertCell()
                    ' The Controls column is left blank in every row.
                    mobjPSRBuilder.Write("")

                    mobjPSRBuilder.EndRow()
                End If
            Next

            mobjPSRBuilder.EndTable()

            '                ' Optionally customize to format first row of table as headings.
            objTable.FirstRow.RowFormat.HeadingFormat = True

            mobjPSRBuilder.Writeln()
        Else
            ' Written when no activity's RiskScore exceeds 1, and also when the process has no
            ' activities.
            mobjPSRBuilder.Writeln("There no Activities with Risk data.")
        End If
    End Sub

#End Region

#End Region

#End Region

#End Region

End Class
