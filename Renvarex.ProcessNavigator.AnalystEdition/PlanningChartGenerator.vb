' Builds a multi-year planning chart from the loaded process nodes, one chart page per year.
' GeneratePlanningChart selects the nodes that are marked for inclusion and have two parseable
' dates, sorts them by name and recreates the target chart file. It then adds a titled page for
' each year with links to its neighbouring years. Each node is placed as a chart element, and
' recurring nodes are repeated once per later year. Rows are numbered by the shared mintRow
' counter across all pages, and the whole run reports to gEventProgress and stops early when the
' user cancels.
Imports System.Collections.ObjectModel
Imports Microsoft.Win32

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Public Class PlanningChartGenerator

    ''' <summary>
    ''' Holds the validated target path, or an empty string when the property setter rejected the
    ''' path.
    ''' </summary>
    Private mstrFileName As String
    Private mintStartYear As Integer
    Private mintEndYear As Integer
    ''' <summary>
    ''' Running row counter shared by all year pages; reset to zero before nodes are placed and
    ''' advanced in ProcessChartElement.
    ''' </summary>
    Private mintRow As Integer
    ''' <summary>
    ''' When True, recurrences of a node reuse the row of the element placed just before them
    ''' instead of taking a new row.
    ''' </summary>
    Private mblnRecurrenceSameRow As Boolean
    ''' <summary>
    ''' Owner list text built once per run by GetProcessOwnersFromPropertiesFiles and passed to
    ''' every chart element.
    ''' </summary>
    Private mstrProcessOwnerFormatList As String = ""

    ''' <summary>
    ''' Orders nodes by name so the chart rows follow alphabetical order; each item must be a
    ''' ShapeBase or the cast fails.
    ''' </summary>
    Private Class SortShapesByName
        Implements IComparer

        Private mblnIngnoreCase As Boolean

        Public Sub New(ByVal blnIngnoreCase As Boolean)
            MyBase.New()
            mblnIngnoreCase = blnIngnoreCase
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' String.Compare with the ignore-case flag, so "audit" and "Audit" compare as equal.
            Return String.Compare(DirectCast(x, ShapeBase).Name, DirectCast(y, ShapeBase).Name, mblnIngnoreCase)
        End Function
    End Class

    Public Sub New(strFileName As String, intStartYear As Integer, intEndYear As Integer, blnRecurrenceSameRow As Boolean)
        ' Assigning through the property rather than the field runs its writability checks, which
        ' may store an empty string.
        FullPathAndFileName = strFileName
        mintStartYear = intStartYear
        mintEndYear = intEndYear
        mblnRecurrenceSameRow = blnRecurrenceSameRow
    End Sub

    Public Property FullPathAndFileName() As String
        Get
            Return mstrFileName
        End Get
        Set(value As String)
            ' An existing file is accepted only if it can be overwritten, because the chart file
            ' is deleted and recreated later.
            If FileSupport.FileExists(value) Then
                If FileSupport.IsFileWritable(value) Then
                    mstrFileName = value
                Else  ' existing file but not writable
                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDGNLFileIsReadOnly), ProcessNavigatorConstants.enumMessageType.trException)
                    mstrFileName = ""
                End If
            Else  'filename is to be created
                ' For a new file, the nearest existing ancestor folder is checked, since the full
                ' folder path may not exist yet.
                Dim strExistingPath As String = FileSupport.GetExistingPath(value)
                If FileSupport.IsPathWritable(strExistingPath) Then
                    mstrFileName = value
                Else
                    gEventProgress.ReportEvent("The path '" & FileSupport.GetPath(value) & "' is not accessible or could not be created. Please select another file.", ProcessNavigatorConstants.enumMessageType.trException)
                    mstrFileName = ""
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Returns a freshly created chart, or Nothing when the user has cancelled or the template is
    ''' read-only; other exceptions propagate to GeneratePlanningChart.
    ''' </summary>
    Private Function CreatePlanningChartFile(strFileName As String) As PlanningChart

        Dim objPlanningChartNew As PlanningChart = Nothing

        ' Any map, hierarchy or chart already open under this name is unloaded first, so the file
        ' is free to delete and none of them keeps using it.
        If gProcessObjects.Maps.IsLoaded(strFileName) Then _
            gProcessObjects.Maps.Delete(strFileName)

        If gProcessObjects.ProcessHierarchies.IsLoaded(strFileName) Then _
            gProcessObjects.ProcessHierarchies.Delete(strFileName)

        If gProcessObjects.PlanningCharts.IsLoaded(strFileName) Then _
            gProcessObjects.PlanningCharts.Delete(strFileName)

        ' The old file is deleted before the cancel check, so a cancelled run still leaves the
        ' previous chart removed.
        If IO.File.Exists(strFileName) Then IO.File.Delete(strFileName)
        If Not Cancelled Then
            Try
                objPlanningChartNew = gProcessObjects.PlanningCharts.CreateOrOpenPlanningChart(strFileName)
                gEventProgress.RaiseProgressIncrement("Created " & strFileName, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
            Catch ex As Renvarex.ProcessNavigator.Common.ProcessObjects.TemplateReadOnlyException
                objPlanningChartNew = Nothing
                gEventProgress.RaiseAnticipatedExceptionFromString("The Planning Chart could not be created.",
                                                                   "Ensure the template file """ & ex.TemplateName & """ is not read-only, and then try generating the Planning Chart again.")
            End Try
        End If
        Return objPlanningChartNew


    End Function

    ''' <summary>
    ''' Passing blnLeaveChartOpen as False closes the drawing application if it was not running on
    ''' entry, or otherwise closes only this chart.
    ''' </summary>
    Public Sub GeneratePlanningChart(blnLeaveChartOpen As Boolean)

        Dim objPlanningChartNew As PlanningChart = Nothing
        Dim strChartFile As String
        Dim blnWasVisioRunning As Boolean = False

        Try
            Try

                ' Captured before any chart work so the Finally block can tell whether this run
                ' started the application.
                blnWasVisioRunning = gProcessObjects.IsVisioRunning

                ' File change processing in the main window is paused for the run and re-enabled
                ' in the Finally block.
                If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = False

                Dim colNodes As Collection(Of Renvarex.ProcessNavigator.Common.ProcessObjects.Node) = gProcessObjects.Maps.Nodes

                gEventProgress.RaiseDisplayProgressMessage("Gathering Planning Chart Data", ProcessNavigatorConstants.MessageStatus.trLow)

                ' Keep a sorted ArrayList of all chartable shapes rather than a Collection of all chart instances.
                Dim arlNodesBySortKey As New ArrayList

                ' This loop creates the ArrayList of chartable shapes
                For Each objNode As Node In colNodes
                    Dim objProperties As Properties = objNode.Properties
                    ' Nodes without a PlanInclude property are left off the chart entirely.
                    If objProperties.Contains("PlanInclude") Then
                        Dim blnPlanInclude As Boolean = True ' Assume True to write out Planning Chart if the property contains unexpected data 
                        Try
                            blnPlanInclude = CBool(objProperties.Item("PlanInclude").Value)
                        Catch ex As Exception
                            gEventProgress.RaiseDisplayProgressMessage("PlanInclude does not convert to a Boolean so it is assumed to be True.", ProcessNavigatorConstants.MessageStatus.trLow)
                        End Try

                        If blnPlanInclude Then
                            ' Both dates are checked before the node is added, so the later
                            ' Date.Parse calls for accepted nodes work on values that have already
                            ' parsed once.
                            If IsValidDate(objProperties, "StartsOn", "'Process start date'") Then
                                If IsValidDate(objProperties, "DueBy", "'Process completion date'") Then
                                    arlNodesBySortKey.Add(objNode)
                                End If
                            End If
                        End If
                    End If
                Next objNode

                ' This sorts the ArrayList of chartable shapes
                arlNodesBySortKey.Sort(New SortShapesByName(True))

                ' An empty selection is reported and no chart file is created or deleted.
                If arlNodesBySortKey.Count = 0 Then
                    gEventProgress.RaiseAnticipatedExceptionFromString("The planning chart could not be created.", "There are no nodes in the selected files that contain valid chart information.")
                Else


                    ' Get all users in the properties files
                    mstrProcessOwnerFormatList = GetProcessOwnersFromPropertiesFiles()

                    gEventProgress.RaiseProgressBegin("Generating the Planning Chart",
                                                   arlNodesBySortKey.Count,
                                                   ProcessNavigatorConstants.MessageStatus.trLow, True)

                    strChartFile = FullPathAndFileName
                    objPlanningChartNew = CreatePlanningChartFile(strChartFile)

                    If objPlanningChartNew IsNot Nothing Then

                        ' Every year page from the start year to the end year is created and
                        ' titled up front, even years that end up with no elements. For 2020 to
                        ' 2022, the 2020 page links to 2021, the 2021 page links to 2020 and 2022,
                        ' and the 2022 page links to 2021.
                        For intYear As Integer = mintStartYear To mintEndYear
                            ' Loop through each of the year templates adding titles and Navigation
                            Dim objPlanningChartPage As PlanningChartPage = GetOrCreatePlanningChartPage(objPlanningChartNew, intYear)

                            objPlanningChartPage.AddTitle()
                            If intYear > mintStartYear Then
                                objPlanningChartPage.AddNavigation(intYear - 1)
                            End If

                            If intYear < mintEndYear Then
                                objPlanningChartPage.AddNavigation(intYear + 1)
                            End If

                        Next

                        ' Add process items to the appropriate charts sorted by name.

                        mintRow = 0
                        For intNode As Integer = 0 To arlNodesBySortKey.Count - 1
                            If Cancelled Then Exit For
                            Dim objNode As Node = arlNodesBySortKey(intNode)

                            ' Re-parses the dates that IsValidDate already accepted for this node.
                            Dim dteStartDate As Date = Date.Parse(objNode.Properties("StartsOn").Value)
                            Dim dteEndDate As Date = Date.Parse(objNode.Properties("DueBy").Value)

                            Dim intYearsSpan As Integer = dteEndDate.Year - dteStartDate.Year

                            Dim blnIsRecurring As Boolean
                            ' The comparison ignores case. blnIsRecurring ends up True, meaning
                            ' the node repeats, unless NonRecurring is "TRUE" or "YES".
                            Select Case objNode.Properties("NonRecurring").Value.ToUpper
                                Case "TRUE", "YES"
                                    blnIsRecurring = False
                                Case Else
                                    blnIsRecurring = True
                            End Select

                            ' The span value created in New arlNodesBySortKey assures that there is a valid end date
                            ProcessChartElement(objPlanningChartNew, objNode, dteStartDate, dteEndDate, False)
                            ' The following loop adds recurrences when blnIsRecurring is set to True
                            If blnIsRecurring Then
                                ' Adds one copy per year offset up to the chart's end year. For
                                ' example, a node running from March to June 2020 on a 2020 to
                                ' 2022 chart gets copies in 2021 and 2022. If the start year is
                                ' already the end year or later, the loop does not run.
                                For intYearSpan As Integer = 1 To mintEndYear - dteStartDate.Year
                                    If Cancelled Then Exit For
                                    ProcessChartElement(objPlanningChartNew, objNode, dteStartDate.AddYears(intYearSpan), dteEndDate.AddYears(intYearSpan), True)
                                Next

                            End If
                            gEventProgress.RaiseProgressIncrement(objNode.Name, ProcessNavigatorConstants.MessageStatus.trLow, Nothing)

                        Next intNode

                    End If

                    ' The chart is saved only when the run was not cancelled.
                    If Not Cancelled AndAlso objPlanningChartNew IsNot Nothing Then
                        gEventProgress.RaiseDisplayProgressMessage("Saving", ProcessNavigatorConstants.MessageStatus.trLow)
                        objPlanningChartNew.Save()
                    End If

                End If

            Catch ex As System.Runtime.InteropServices.COMException

                ' Only this COM error code is reported as the application not responding. Any
                ' other COM error is rethrown and reported by the outer Catch as unanticipated.
                Select Case ex.ErrorCode
                    Case -2147418111 '&H80010001
                        gEventProgress.RaiseAnticipatedExceptionFromString("A problem occurred generating the planning chart.",
                        "Visio doesn't appear to be responding." & System.Environment.NewLine & "Check whether Visio is already open, and close any open Visio dialogs. Then try again.")
                    Case Else
                        Throw
                End Select

            End Try

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error has occurred generating the Planning Chart.", ex)
        Finally

            ' Runs on success, failure and cancel alike, so the progress display is always ended
            ' and the cancel state is always cleared.
            If gEventProgress.Cancelled Then
                gEventProgress.RaiseProgressEnd("Generate Planning Chart cancelled by user.", ProcessNavigatorConstants.MessageStatus.trLow, False)
            Else
                gEventProgress.RaiseProgressEnd("Completed generating the Planning Chart", ProcessNavigatorConstants.MessageStatus.trLow, False)
            End If

            gEventProgress.CancelCompleted()

            If Not blnLeaveChartOpen Then
                If Not blnWasVisioRunning Then
                    gProcessObjects.CloseVisio()
                ElseIf objPlanningChartNew IsNot Nothing Then
                    gProcessObjects.PlanningCharts.EndVisioScope(objPlanningChartNew.FullPathAndFileName, False, True, True)
                End If
            End If ' Only close the view if it wasn't open on entry

            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = True

        End Try

    End Sub

    ''' <summary>
    ''' Builds an Excel-style formula text from the sorted ProcessOwner values. For example, the
    ''' values "Sales" and "Audit" give ="Audit;Sales". It returns an empty string when no
    ''' ProcessOwner property is found.
    ''' </summary>
    Private Function GetProcessOwnersFromPropertiesFiles() As String
        Dim objAllProperties As New Renvarex.DataAccess.Properties
        ' Metrics properties are combined into the property set only when this per-user registry
        ' value is True.
        If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Process Metrics", False)) Then
            Dim objMetrics As New Renvarex.DataAccess.ProcessMetrics
            objMetrics.CombineInto(objAllProperties)
        End If

        ' The property name match ignores case, and only the first matching property is used.
        Dim potObjProcessOwnerProperty = objAllProperties.NodeProperties.FindProperties(Function(p) String.Compare(p.Name, "ProcessOwner", True) = 0)
        Dim objProcessOwnerProperty = potObjProcessOwnerProperty.FirstOrDefault()

        If objProcessOwnerProperty IsNot Nothing Then
            Return String.Format("=""{0}""", String.Join(";", objProcessOwnerProperty.Values.OrderBy(Function(s) s).ToArray()))
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Places one occurrence of a node on each year page its date range touches within the chart's
    ''' years. Years outside the range are skipped.
    ''' </summary>
    Private Sub ProcessChartElement(objPlanningChart As PlanningChart, objNode As Node, dteStart As Date, dteEnd As Date, blnRecurrance As Boolean)
        Dim blnCreateElement As Boolean = False
        ' This loop makes the determination of which year charts apply to the item based on dteStart, dteEnd
        For intYear As Integer = dteStart.Year To dteEnd.Year
            If Cancelled Then Exit For
            If intYear >= mintStartYear Then
                If intYear <= mintEndYear Then
                    Dim objPlanningChartPage As PlanningChartPage = GetOrCreatePlanningChartPage(objPlanningChart, intYear)

                    objPlanningChartPage.Show(False)
                    Dim objChartElement As ChartElement = objPlanningChartPage.CreateChartElement(objNode, dteStart, dteEnd)
                    objChartElement.SetProcessOwnerFields(mstrProcessOwnerFormatList)
                    ' A recurrence in same-row mode skips the increment below, so it is charted on
                    ' the current value of mintRow.
                    If blnRecurrance And mblnRecurrenceSameRow Then
                        blnCreateElement = True
                    End If

                    ' The row is advanced at most once per call, so every page an element spans
                    ' shows it on the same row.
                    If Not blnCreateElement Then
                        mintRow += 1 ' Chart the element on the row within the given year
                        blnCreateElement = True
                    End If

                    objChartElement.Row = mintRow
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks up the page named after the year, and takes a new page from the chart template only
    ''' when that lookup finds nothing.
    ''' </summary>
    Private Function GetOrCreatePlanningChartPage(objPlanningChart As PlanningChart, intYear As Integer) As PlanningChartPage
        ' Check whether a page for the year has been created. Returns the page if it does and creates the page if implied by the test
        Dim objPlanningChartPage As PlanningChartPage
        objPlanningChartPage = objPlanningChart.GetPlanningChartPageByName(intYear.ToString)
        If objPlanningChartPage Is Nothing Then
            objPlanningChartPage = objPlanningChart.GetTemplateTargetPage(intYear.ToString)
            objPlanningChartPage.Year = intYear
            ' Only a newly created page has its year and row count set; a page that already exists
            ' is returned unchanged.
            objPlanningChartPage.TotalRows = 30
        End If
        Return objPlanningChartPage
    End Function

    ' This tests all dates as all dates must be valid to produce an item on the planning chart
    Private Function IsValidDate(objProperties As Properties, strPropName As String, strDefaultCaption As String) As Boolean
        Dim dteTestDate As Date
        Dim blnIsValidDate As Boolean = False

        ' Returns True only when the property exists and its value parses as a date. A missing
        ' property or an unparseable value is reported to the user.
        If objProperties.Contains(strPropName) Then
            Dim strDateValue As String = objProperties(strPropName).Value
            ' An empty value returns False without reporting anything, so the node is dropped
            ' silently.
            If strDateValue <> "" Then
                Try
                    dteTestDate = Date.Parse(strDateValue)
                    blnIsValidDate = True
                Catch ex As FormatException
                    blnIsValidDate = False
                    gEventProgress.RaiseAnticipatedExceptionFromString("The Node '" & objProperties.OwnerShapeBase.Name & "' contains an invalid date for the property '" &
                                                                       strPropName & "' (default caption is " &
                                                                       strDefaultCaption & ").",
                                                                       "This node will not be included in the planning chart.")
                End Try
            End If
        Else
            gEventProgress.RaiseAnticipatedExceptionFromString("The Node '" & objProperties.OwnerShapeBase.Name & "' has no value for the property '" &
                                                               strPropName & "' (default caption is " &
                                                               strDefaultCaption & ").",
                                                               "This node will not be included in the planning chart.")
        End If
        Return blnIsValidDate
    End Function

    ''' <summary>
    ''' Mirrors the progress service's cancel flag and is checked between steps, so a cancel takes
    ''' effect at the next check rather than at once.
    ''' </summary>
    Friend ReadOnly Property Cancelled As Boolean
        Get
            Return gEventProgress.Cancelled
        End Get
    End Property

End Class
