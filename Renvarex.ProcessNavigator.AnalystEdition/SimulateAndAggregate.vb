' Runs either a simulation or a vertical-only aggregation over the loaded maps inside a rollback
' session, then builds a Word status report and an Excel metrics workbook from the results. The
' constructor loads the aggregable property definitions, a snapshot of the maps pending approval,
' the three report templates and the site root folder. SimEntryPoint refuses to run while that
' snapshot is non-empty; otherwise it dispatches to AggregateVerticallyOnly or SimulateProcesses.
' SimulateProcesses first saves maps that carry new custom properties and generates start points
' and E2EPs. It then writes the report headings, simulates and reports each E2EP, saves the
' outputs and calls Persist. The documents, builders, workbook and worksheets are instance fields
' shared by these steps.
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.DataAccess

Imports Microsoft.Win32
Imports System.IO
Imports Renvarex.ProcessNavigator.Common.Activation
Imports System.Math
Imports Microsoft.WindowsAzure.Storage.Blob
Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Text
Imports Aspose.Cells
Imports Aspose.Words


Partial Public Class SimulateAndAggregate

    ''' <summary>
    ''' The value is read from the current user's registry when the instance is created, with 5000
    ''' passed as the fallback value.
    ''' </summary>
    Public Property SweepMax As Integer = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Simulation Iterations Maximim", 5000)
    ''' <summary>
    ''' Scales the progress bar in SimulateProcesses: the bar length is E2EP count times this value
    ''' divided by 50.
    ''' </summary>
    Public Property SimulationRuns As Integer = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Simulation Runs", 1000)
    Dim mcolMapsToSaveFollowingSimulateAndAggregate As New Collection(Of Map)

    Dim mcolSources As New Collection(Of ElementBase)
    Dim mobjCurrentPathwayEndPoint As ElementBase
    Public mobjE2EP As E2EP 'The End-to-end Process
    ''' <summary>
    ''' A new workbook starts with a default sheet named "Sheet1", which SimulateProcesses removes
    ''' before saving.
    ''' </summary>
    Dim mobjSummaryWorkbook As New Workbook
    Dim mobjSummaryWorksheet As Worksheet
    Dim mobjPSR As Document
    Dim mobjPSRBuilder As DocumentBuilder
    Dim mobjPCR As Document
    Dim mobjPCRBuilder As DocumentBuilder
    Dim mobjPTR As Document
    Dim mobjPTRBuilder As DocumentBuilder
    Dim mobjOverviewWorksheet As Worksheet
    Dim mobjKeyMetricsWorksheet As Worksheet
    Dim mobjChecklistWorksheet As Worksheet
    ''' <summary>
    ''' Sorted by key, so the key order fixes the left-to-right order of the property columns in the
    ''' summary sheet.
    ''' </summary>
    Dim mcolAggregateProperties As SortedDictionary(Of String, PropertiesXMLProperty)  'List of fields to aggregate

    ''' <summary>
    ''' Filled once in the constructor, so SimEntryPoint tests the approval state as it was at
    ''' construction, not at the moment of the call.
    ''' </summary>
    Dim mapsPendingApproval As Collection(Of String)

    Public Property SimulatedE2EPs As New SortedDictionary(Of String, E2EP)

    Public Property CreatePSR As Boolean = True
    Public Property WriteToMaps As Boolean = True

    Public Property MMR As String           'The Parent directory for this site

    Dim mdirmmr As System.IO.DirectoryInfo

    Private Property mstrWebFullPath As String

    ''' <summary>
    ''' Taken when the field is initialised, so every timestamp written into the report shows
    ''' construction time rather than the time simulation began.
    ''' </summary>
    Private mdatNow As Date = Now
    Private mstrNow As String = mdatNow.ToLongDateString & " " & mdatNow.ToShortTimeString

    'Show time units based on the Admin Tool settings
    Public Property ReportTimeUnits As String = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Process Metrics Time Units", "Hours")

    Private ReadOnly Property AsIs() As Boolean
        Get
            ' The check ignores case and matches three spellings. For example, a folder named
            ' "Maps for AS-IS" gives True and "Maps for To Be" gives False.
            If mdirmmr.Name.ToLower.Contains("asis") Or mdirmmr.Name.ToLower.Contains("as-is") Or mdirmmr.Name.ToLower.Contains("as is") Then Return True Else Return False
        End Get
    End Property

    Public Sub New()
        'Get the aggregable properties
        Dim objPropertiesXML As New PropertiesXML
        mcolAggregateProperties = objPropertiesXML.GetAggregableProperties

        'See if any are pending approval just now
        mapsPendingApproval = GetMapsPendingApproval()

        ' If any one template fails to load, the Catch replaces all three with blank documents,
        ' including any that had loaded.
        Try
            mobjPSR = New Document(BaseFilePSR)
            mobjPCR = New Document(BaseFilePCR)
            mobjPTR = New Document(BaseFilePTR)

        Catch ex As Exception
            mobjPSR = New Document
            mobjPCR = New Document
            mobjPTR = New Document
        End Try
        ' The builders are created after the Try, so they wrap whichever documents ended up in the
        ' fields.
        mobjPSRBuilder = New DocumentBuilder(mobjPSR)
        mobjPCRBuilder = New DocumentBuilder(mobjPCR)
        mobjPTRBuilder = New DocumentBuilder(mobjPTR)

        ' mdirmmr is derived from MMR only here, so assigning MMR later does not change the folder
        ' used by the title, FolderNameWithoutMapsFor or AsIs.
        MMR = ProcessNavigatorSupport.MultiMapRoot(True)        'Must remeber to set this for each site
        mdirmmr = New System.IO.DirectoryInfo(MMR)

    End Sub

    ''' <summary>
    ''' Nothing runs while any map is pending approval. The cancel check and the termination
    ''' below run on every path, so the rollback session ends however the work finished. A
    ''' failure restores the rollback set, as a cancel does, before the exception goes on.
    ''' </summary>
    Public Sub SimEntryPoint(ByVal bolAggregateOnly As Boolean)

        ' Each call gets its own rollback object, so a session never spans two calls.
        Dim mobjRollback As New clsRollback
        Dim bolFailed As Boolean = False

        Try

        If mapsPendingApproval.Count = 0 Then

            ' Both branches open a named session before any map is touched, so the Finally below
            ' always has an open session to restore or terminate.
            If bolAggregateOnly Then

                mobjRollback.InitiateRollbackSession("Aggregation")
                AggregateVerticallyOnly()

            Else

                mobjRollback.InitiateRollbackSession("Simulation")
                SimulateProcesses()

            End If

        Else  'one or more maps are pending approval - gather these up

            ' Builds one message listing every pending map on its own line after the two heading
            ' lines.
            Dim objStringBuilder As New StringBuilder
            With objStringBuilder
                .AppendLine("One or more maps are pending approval and cannot be changed.")
                .AppendLine("The maps pending approval are:-")
                For Each strMapName As String In mapsPendingApproval
                    .AppendLine(strMapName)
                Next
            End With
            gEventProgress.RaiseAnticipatedExceptionFromString("Simulation or Aggregation Cannot Start", objStringBuilder.ToString)

        End If

        Catch
            ' The flag lets the Finally block tell a failure apart from a normal finish; the bare
            ' Throw passes the original exception on unchanged.
            bolFailed = True
            Throw
        Finally
        ' Cancellation is tested first, so a cancel that also raised an exception signals
        ' CancelCompleted, and RestoreRollback runs at most once.
        If gEventProgress.Cancelled Then
            mobjRollback.RestoreRollback()
            gEventProgress.CancelCompleted()
        ElseIf bolFailed Then
            mobjRollback.RestoreRollback()
        End If

        mobjRollback.TerminateRollbackSession()
        End Try

    End Sub

    '"Maps for" replaces "SubAreas for" but use the same code
    Private Function FolderNameWithoutMapsFor() As String

        Dim strLastFolderName As String

        strLastFolderName = mdirmmr.Name

        ' The prefix test ignores case, but the rest of the name keeps its own casing.
        If strLastFolderName.ToLower.StartsWith("maps for ") Then

            ' 9 is the length of "maps for ". For example, "Maps for Finance" becomes "Finance".
            strLastFolderName = strLastFolderName.Substring(9)

        End If

        Return strLastFolderName

    End Function

    Private Sub SimulateProcesses()

        Dim intProcessCount As Integer = 0

        ' If validation fails, nothing is saved, generated or reported; only the message at the
        ' end is raised.
        If ValidateProperties() Then

            Dim colMapsToSave As New Collection(Of String)

            For Each objMap As Map In gProcessObjects.Maps

                ' Only maps with pending custom property updates are considered, and any map whose
                ' lock file exists is left unsaved.
                If objMap.UpdateCustomPropertiesCount > 0 Then

                    'Does it have a lock on it as present, if not flag it for saving so that the custom properties are not lost
                    If Not FileSupport.FileExists(FileSupport.GetLockFileName(objMap.FullPathAndFileName)) Then

                        colMapsToSave.Add(objMap.FullPathAndFileName)

                    End If

                End If

            Next


            'Save any maps that have new custom properties as we're about to close them
            For Each strFilename As String In colMapsToSave
                'Save the files to keep the custom properties
                gProcessObjects.ProcessObjectsDeleteVDX(strFilename)
                ' For each collected file the order is delete, save without progress or dialogs,
                ' then load. This puts the saved map back into gProcessObjects before start points
                ' and E2EPs are generated from it.
                gProcessObjects.SaveUsingVisioNoProgressNoDialogs(strFilename, False, False, False)
                gProcessObjects.ProcessObjectsLoadVDX(strFilename)
            Next

            'Generate any Start Points and E2EPs
            gProcessObjects.Maps.simAutoGenerateStartPointsAndE2EPs()

            ' Keys are StartPointID followed directly by EndPointID, so a pair that has already
            ' been simulated is skipped if it appears again.
            Dim colProcessingCompleted As New Collection(Of String)
            intProcessCount = gProcessObjects.Maps.E2EPs.Count
            ' Truncate drops the fraction. For example, 3 E2EPs with 1000 runs gives 3000 / 50 =
            ' 60 steps; 0 E2EPs gives 0.
            gEventProgress.RaiseProgressBegin("Simulation In Progress", CInt(Truncate((intProcessCount * SimulationRuns) / 50)), ProcessNavigatorConstants.MessageStatus.trLow, True)


            ' The timestamp goes into the primary header in Subtitle style; the title and intro
            ' text then go to the template bookmarks.
            mobjPSRBuilder.MoveToHeaderFooter(Aspose.Words.HeaderFooterType.HeaderPrimary)
            mobjPSRBuilder.ParagraphFormat.StyleName = "Subtitle"
            mobjPSRBuilder.Write(mstrNow)
            mobjPSRBuilder.MoveToBookmark("StartTitle")
            mobjPSRBuilder.ParagraphFormat.StyleName = "Title"
            ' The title combines the parent folder name with the trimmed folder name. For example,
            ' "Sites\Maps for Finance" is shown as 'Sites\Finance'.
            mobjPSRBuilder.Writeln("Process Status Report for '" & mdirmmr.Parent.Name & "\" & FolderNameWithoutMapsFor() & "' ")
            mobjPSRBuilder.Writeln()
            mobjPSRBuilder.Writeln("Report started on ")
            ' The same moment is shown in local time and then in UTC, labelled GMT.
            mobjPSRBuilder.Writeln(mstrNow & " (" & mdatNow.ToUniversalTime.ToShortTimeString & " GMT)")
            mobjPSRBuilder.MoveToBookmark("StartContent")
            mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"

            mobjPSRBuilder.Writeln("This report Is generated from maps contained in the following location:")

            mobjPSRBuilder.Writeln(mdirmmr.FullName)
            mobjPSRBuilder.Writeln("The corresponding library location is: ")
            mobjPSRBuilder.Font.Color = System.Drawing.Color.Blue
            mobjPSRBuilder.Underline = Aspose.Words.Underline.Single
            ' If the hyperlink cannot be inserted, the address is written as plain black text
            ' instead.
            Try
                mobjPSRBuilder.InsertHyperlink(LibraryHomePage, LibraryHomePage, False)
            Catch ex As Exception
                mobjPSRBuilder.Font.Color = System.Drawing.Color.Black
                mobjPSRBuilder.Underline = Aspose.Words.Underline.None
                mobjPSRBuilder.Write(LibraryHomePage)
            End Try

            ' Formatting is reset after both paths so that the text that follows is not blue and
            ' underlined.
            mobjPSRBuilder.Font.Color = System.Drawing.Color.Black
            mobjPSRBuilder.Underline = Aspose.Words.Underline.None

            mobjPSRBuilder.Writeln()
            ' Chooses singular or plural wording. For example, 1 gives "There is 1 such Process"
            ' and 4 gives "There are 4 such Processes".
            mobjPSRBuilder.Writeln("It contains a process status report for each End-to-end Process found in the site. There " & If(intProcessCount = 1, "is ", "are ") & intProcessCount.ToString & " such " & If(intProcessCount = 1, "Process ", "Processes ") & " in this report.")
            mobjPSRBuilder.Writeln("The report is organised and grouped according to the triggering Deliverable of each End-to-end Process as shown below:")
            mobjPSRBuilder.Writeln()
            ' Word field switches: heading levels 1 to 3, entries as hyperlinks, page numbers
            ' hidden in web view, and paragraph outline levels included. The entries are filled in
            ' only when UpdateFields runs after all E2EPs have been reported.
            mobjPSRBuilder.InsertTableOfContents("\o ""1-3"" \h \z \u")
            mobjPSRBuilder.Writeln()
            mobjPSRBuilder.ParagraphFormat.StyleName = "Normal"

            mobjPSRBuilder.Writeln("This report was generated by the Renvarex Process Library solution on " & mstrNow)
            mobjPSRBuilder.Writeln("The report contains information about processes, various data and analyses. Some of the data are estimates derived from Process Simulation, and some of the data are fixed values that have been entered by our Process Authors.")
            mobjPSRBuilder.Writeln("The report content and structure is being constantly expanded and refined by the Renvarex team. For the latest version, please contact Renvarex.")
            mobjPSRBuilder.Writeln("The report look and feel can be defined in a Word template, please contact Renvarex for details.")

            Const conOverviewSheetName As String = "Simulation Overview"
            ' Sheets are added in this order and found again by name, so these four constants must
            ' stay distinct.
            mobjSummaryWorkbook.Worksheets.Add(conOverviewSheetName)
            mobjOverviewWorksheet = mobjSummaryWorkbook.Worksheets(conOverviewSheetName)

            Const conKeyMetricsSheetName As String = "Key Metrics"
            mobjSummaryWorkbook.Worksheets.Add(conKeyMetricsSheetName)
            mobjKeyMetricsWorksheet = mobjSummaryWorkbook.Worksheets(conKeyMetricsSheetName)

            Const conSummarySheetName As String = "Simulation Summary"
            mobjSummaryWorkbook.Worksheets.Add(conSummarySheetName)
            mobjSummaryWorksheet = mobjSummaryWorkbook.Worksheets(conSummarySheetName)

            Const conChecklistSheetName As String = "Checklist"
            mobjSummaryWorkbook.Worksheets.Add(conChecklistSheetName)
            mobjChecklistWorksheet = mobjSummaryWorkbook.Worksheets(conChecklistSheetName)

            ' Starts at 2 because the loop increments before writing, so the first aggregable
            ' property lands in column 3, after StartPointID, EndPointID and Detail Link.
            Dim intPropertyCount As Integer = 2
            mobjKeyMetricsWorksheet.Cells(0, 0).PutValue("StartPointID")
            mobjKeyMetricsWorksheet.Cells(0, 1).PutValue("EndPointID")
            mobjKeyMetricsWorksheet.Cells(0, 2).PutValue("Cost")
            mobjKeyMetricsWorksheet.Cells(0, 3).PutValue("Cycle Time")
            mobjKeyMetricsWorksheet.Cells(0, 4).PutValue("Effort")
            mobjKeyMetricsWorksheet.Cells(0, 5).PutValue("Value Add Time")
            mobjKeyMetricsWorksheet.Cells(0, 6).PutValue("Process Cycle Efficiency")

            mobjSummaryWorksheet.Cells(0, 0).PutValue("StartPointID")
            mobjSummaryWorksheet.Cells(0, 1).PutValue("EndPointID")
            mobjSummaryWorksheet.Cells(0, 2).PutValue("Detail Link")

            mobjOverviewWorksheet.Cells(0, 0).PutValue("Simulation Overview")
            mobjOverviewWorksheet.Cells(2, 0).PutValue("Start")
            mobjOverviewWorksheet.Cells(2, 1).PutValue(Now.ToString)
            mobjOverviewWorksheet.Cells(3, 0).PutValue("Finish")

            ' For example, two aggregable properties fill header columns 3 and 4 of the summary
            ' sheet.
            For Each objPropertiesXMLProperty As PropertiesXMLProperty In mcolAggregateProperties.Values
                intPropertyCount += 1
                mobjSummaryWorksheet.Cells(0, intPropertyCount).PutValue(objPropertiesXMLProperty.Name)
            Next
            mobjOverviewWorksheet.Cells(5, 0).PutValue("StartID")
            mobjOverviewWorksheet.Cells(5, 1).PutValue("EndID")
            mobjOverviewWorksheet.Cells(5, 2).PutValue("File")
            mobjOverviewWorksheet.Cells(5, 3).PutValue("Page")
            mobjOverviewWorksheet.Cells(5, 4).PutValue("Starting Objects")

            ' Overview data rows begin under the header on row 5; key metrics rows begin under the
            ' header on row 0.
            Dim intStartRowPosition As Integer = 6
            Dim intKeyMetricsPosition As Integer = 1

            'Process each E2EP
            For Each objE2EP As E2EP In gProcessObjects.Maps.E2EPs.Values
                ' An E2EP with no start points is not simulated; only a message naming its
                ' StartPointID is raised.
                If objE2EP.StartPoints.Count > 0 Then 'One exists as the start of an E2EP
                    If Not colProcessingCompleted.Contains(objE2EP.StartPointID & objE2EP.EndPointID) Then 'I have not yet processed this
                        ' Once cancelled, the loop keeps iterating but skips all remaining
                        ' simulation and reporting.
                        If Not gEventProgress.Cancelled Then

                            mobjOverviewWorksheet.Cells(intStartRowPosition, 0).PutValue(objE2EP.StartPointID)
                            mobjOverviewWorksheet.Cells(intStartRowPosition, 1).PutValue(objE2EP.EndPointID)
                            mobjOverviewWorksheet.Cells(intStartRowPosition, 2).PutValue(CType(objE2EP, ElementBase).ParentMap.FileName)
                            mobjOverviewWorksheet.Cells(intStartRowPosition, 3).PutValue(CType(CType(objE2EP, ElementBase).MapPage, PageBase).Name)

                            ' The header cells on row 5 are rewritten for each E2EP, so the E2EP
                            ' with the most start points decides how many headers exist. For
                            ' example, 2 start points use columns 4 and 5, labelled "Start Point
                            ' 1" and "Start Point 2".
                            For n As Integer = 0 To objE2EP.StartPoints.Count - 1
                                mobjOverviewWorksheet.Cells(5, n + 4).PutValue("Start Point " & CStr(n + 1))
                                mobjOverviewWorksheet.Cells(intStartRowPosition, n + 4).PutValue("Level " & objE2EP.StartPoints(n).Level & ": " & objE2EP.StartPoints(n).Name)
                            Next
                            ' The overview row is kept and the position advances even if the
                            ' simulation that follows is cancelled.
                            intStartRowPosition += 1

                            ' Must run before the reports and key metrics, which read the Cost,
                            ' CycleTime and other properties it leaves on objE2EP.
                            Simulate(objE2EP)

                            If Not gEventProgress.Cancelled Then
                                SimReportExcel(objE2EP)
                                SimReportPSR(objE2EP)
                                ' This is recorded only after both reports succeed, so a cancelled
                                ' pair is not marked as done.
                                colProcessingCompleted.Add(objE2EP.StartPointID & objE2EP.EndPointID)
                                ' SortedDictionary.Add throws if two simulated E2EPs share a start
                                ' deliverable name.
                                SimulatedE2EPs.Add(objE2EP.StartDeliverable.Name, objE2EP)
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 0).PutValue(objE2EP.StartPointID)
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 1).PutValue(objE2EP.EndPointID)
                                ' Each metric is converted with CDblRenvarex and given a built-in
                                ' Excel number format: 5 is whole-number currency, 1 is a plain
                                ' integer and 9 is a percentage with no decimals.
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 2).PutValue(ProcessNavigatorSupport.CDblRenvarex(objE2EP.Properties("Cost").Value))
                                Dim objCostCellStyle As Aspose.Cells.Style = mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 2).GetStyle()
                                objCostCellStyle.Number = 5
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 2).SetStyle(objCostCellStyle)
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 3).PutValue(ProcessNavigatorSupport.CDblRenvarex(objE2EP.Properties("CycleTime").Value))
                                objCostCellStyle = mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 3).GetStyle()
                                objCostCellStyle.Number = 1
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 3).SetStyle(objCostCellStyle)
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 4).PutValue(ProcessNavigatorSupport.CDblRenvarex(objE2EP.Properties("ActivityTime").Value))
                                objCostCellStyle = mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 4).GetStyle()
                                objCostCellStyle.Number = 1
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 4).SetStyle(objCostCellStyle)
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 5).PutValue(ProcessNavigatorSupport.CDblRenvarex(objE2EP.Properties("ValueAddTime").Value))
                                objCostCellStyle = mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 5).GetStyle()
                                objCostCellStyle.Number = 1
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 5).SetStyle(objCostCellStyle)
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 6).PutValue(ProcessNavigatorSupport.CDblRenvarex(objE2EP.Properties("ProcessCycleEfficiency").Value))
                                objCostCellStyle = mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 6).GetStyle()
                                objCostCellStyle.Number = 9
                                mobjKeyMetricsWorksheet.Cells(intKeyMetricsPosition, 6).SetStyle(objCostCellStyle)
                                ' Advances only for E2EPs that finished, so key metric rows have
                                ' no gaps when an E2EP is skipped.
                                intKeyMetricsPosition += 1
                            End If

                        End If
                    End If
                Else
                    gEventProgress.RaiseAnticipatedExceptionFromString("Simulation Cannot Start", "No Start Point Identified corresponding to " & objE2EP.StartPointID)
                End If
            Next
            ' When cancelled, no finish time, files, Persist or progress end are produced;
            ' SimEntryPoint's Finally then restores the rollback set.
            If Not gEventProgress.Cancelled Then
                mobjOverviewWorksheet.Cells(3, 1).PutValue(Now.ToString)
                ' The filter spans row 0 from the first column to the last used cell in that row,
                ' so it covers every aggregable property column.
                mobjSummaryWorksheet.AutoFilter.SetRange(0, 0, mobjSummaryWorksheet.Cells.EndCellInRow(0).Column)
                mobjSummaryWorksheet.AutoFitColumns()
                ' The overview filter sits on header row 5, below the title and the start and
                ' finish rows.
                mobjOverviewWorksheet.AutoFilter.SetRange(5, 0, mobjOverviewWorksheet.Cells.EndCellInRow(5).Column)
                mobjOverviewWorksheet.AutoFitColumns()
                mobjKeyMetricsWorksheet.AutoFilter.SetRange(0, 0, mobjKeyMetricsWorksheet.Cells.EndCellInRow(0).Column)
                mobjKeyMetricsWorksheet.AutoFitColumns()
                ' Removes the default sheet that came with the new workbook, leaving only the four
                ' named sheets.
                mobjSummaryWorkbook.Worksheets.RemoveAt("Sheet1")
                ' Fills the table of contents inserted earlier, now that all E2EP sections exist.
                mobjPSR.UpdateFields()
                ' When CreatePSR is False no files are written, but Persist and the progress end
                ' below still run.
                If Me.CreatePSR Then
                    Dim strSummaryFileName As String = ProcessStatusReportFolder() & "\Metrics Model.xlsx"
                    Dim strPSRFileName As String = ProcessStatusReportFolder() & "\PSR.docx"
                    Dim strPSRPDFFileName As String = ProcessStatusReportFolder() & "\PSR.pdf"
                    gEventProgress.RaiseDisplayProgressMessage("Saving Process Status Reports to " & ProcessStatusReportFolder(), ProcessNavigatorConstants.MessageStatus.trLow)
                    gEventProgress.RaiseDisplayProgressMessage("Saving " & strPSRFileName, ProcessNavigatorConstants.MessageStatus.trLow)
                    ' Each save is tried once more after the user is asked to close the file; a
                    ' second failure raises a message instead of stopping the run, so the later
                    ' saves and Persist still go ahead.
                    Try
                        mobjPSR.Save(strPSRFileName, Aspose.Words.SaveFormat.Docx)
                    Catch ex As Exception
                        MsgBox("The PSR Word file is open, please close it and then click OK.")
                        Try
                            mobjPSR.Save(strPSRFileName, Aspose.Words.SaveFormat.Docx)
                        Catch ex2 As Exception
                            gEventProgress.RaiseAnticipatedExceptionFromString("Cannot save Process Status Report to Word.", "File Save Error")
                        End Try
                    End Try
                    gEventProgress.RaiseDisplayProgressMessage("Saving " & strPSRPDFFileName, ProcessNavigatorConstants.MessageStatus.trLow)
                    Try
                        mobjPSR.Save(strPSRPDFFileName, Aspose.Words.SaveFormat.Pdf)
                    Catch ex As Exception
                        MsgBox("The PSR PDF file is open, please close it and then click OK.")
                        Try
                            mobjPSR.Save(strPSRPDFFileName, Aspose.Words.SaveFormat.Pdf)
                        Catch ex2 As Exception
                            gEventProgress.RaiseAnticipatedExceptionFromString("Cannot save Process Status Report to PDF.", "File Save Error")
                        End Try
                    End Try
                    gEventProgress.RaiseDisplayProgressMessage("Saving " & strSummaryFileName, ProcessNavigatorConstants.MessageStatus.trLow)
                    Try
                        mobjSummaryWorkbook.Save(strSummaryFileName, Aspose.Cells.SaveFormat.Xlsx)
                    Catch ex As Exception
                        MsgBox("The Excel summary workbook file is open, please close it and then click OK.")
                        Try
                            mobjSummaryWorkbook.Save(strSummaryFileName, Aspose.Cells.SaveFormat.Xlsx)
                        Catch ex2 As Exception
                            gEventProgress.RaiseAnticipatedExceptionFromString("Cannot save Process Status Report to Excel", "File Save Error")
                        End Try
                    End Try
                End If
                ' Runs only after the report saves have been attempted, whether or not they
                ' succeeded.
                Persist()
                gEventProgress.RaiseProgressEnd("Completed Simulation Runs", ProcessNavigatorConstants.MessageStatus.trLow, False)

            End If 'Not cancelled
        Else 'Property validation failed
            ' Raised instead of running when ValidateProperties returns False.
            gEventProgress.RaiseAnticipatedExceptionFromString("Simulation Cannot Start", "Invalid Properties")
        End If 'Property validation passed
    End Sub


End Class
