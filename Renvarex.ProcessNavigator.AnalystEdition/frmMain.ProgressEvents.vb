' Turns progress events from several event sinks into screen updates: a progress bar, a
' current-action label, an estimated time remaining, and two rich text logs, one for information
' and one for exceptions. The shared counter mBeginCount controls the display: increments are
' shown only while it is 1, and the progress panel is hidden when it is decremented to zero here.
' The same partial class also handles removed map files, XML hierarchy export, cancel requests,
' view switching and list sorting. It scans folders recursively to add map files, loads every
' listed map, and snapshots the paths of loaded files. Many handlers call DoEvents so the form
' repaints during long work, and catch ObjectDisposedException so events that arrive after the
' controls are disposed are dropped.
Option Explicit On
Option Infer Off
Imports System.ServiceProcess
Imports System.Xml
Imports System.IO
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Aspose.Cells


Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

#Region " Variables, Enumerations and Constants "

#End Region

#Region " Event Handling "

	''' <summary>
	''' Each end lowers mBeginCount by one; only the end that brings it to zero, or a forced end,
	''' writes the closing message, resets the time label and hides the panel. If the count was 2,
	''' the first end leaves it at 1 and changes nothing on screen.
	''' </summary>
	Private Sub mEventProgressSink_ProgressEnd(ByVal strInformation As String, ByVal enumMessageStrength As Common.Helper.ProcessNavigatorConstants.MessageStatus, ByVal blnForceEnd As Boolean) Handles mEventProgressSink.ProgressEnd, mProcessObjectsEventProgressSink.ProgressEnd
		Try
			mBeginCount -= 1
			If mBeginCount = 0 Or blnForceEnd Then
				' The closing message is always logged at trMedium, whatever strength the caller
				' passed in.
				mEventProgressSink_ProgressDisplayMessage(strInformation, Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)

				lblTimeRemaining.Text = "..."
				pnlProgressTop.Visible = False
				ProcessNavigatorSupport.DoEvents()
			End If
		Catch ex As ObjectDisposedException
		End Try
	End Sub

	''' <summary>
	''' A short summary goes to the information log through the display handler, which applies its
	''' strength filter; the full formatted exception always goes to the exception box.
	''' </summary>
	Private Sub mEventProgressSink_ProgressException(ByVal strInformation As String, ByVal eException As System.Exception) Handles mEventProgressSink.ProgressException, mProcessObjectsEventProgressSink.ProgressException, mMappingOptionsEventProgressSink.ProgressException
		Try

			mEventProgressSink_ProgressDisplayMessage(FormatProgressExceptionInfoOutput(strInformation, eException), Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)
			'Restrict the cleaning length to 30000 characters, but only clean after the next list exception has been output. This means that the last exception lives until a new one replaces it.
			If rtxtException.TextLength > 30000 Then rtxtException.Clear()
			' Clearing happens before the append, so a box past 30000 characters is emptied and
			' the new exception starts it afresh rather than being lost.
			Dim strExceptionInfo As String = FormatProgressExceptionOutput(strInformation, eException)
			rtxtException.AppendText(strExceptionInfo)
			' Update forces an immediate repaint; DoEvents then lets other queued window messages
			' run while the caller's work continues.
			rtxtException.Update()
			ProcessNavigatorSupport.DoEvents()
		Catch ex As ObjectDisposedException
		End Try
	End Sub

	''' <summary>
	''' Same flow as the exception handler above, for exceptions that arrive only as text rather
	''' than as an Exception object.
	''' </summary>
	Private Sub mEventProgressSink_ProgressExceptionFromString(ByVal strInformation As String, ByVal strException As String) Handles mEventProgressSink.ProgressExceptionFromString, mProcessObjectsEventProgressSink.ProgressExceptionFromString, mMappingOptionsEventProgressSink.ProgressExceptionFromString
		Try

			Dim strExceptionInfo As String = FormatProgressExceptionFromStringOutput(strInformation, strException)
			mEventProgressSink_ProgressDisplayMessage(FormatProgressExceptionFromStringInfoOutput(strInformation, strException), Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)
			'Restrict the cleaning length to 30000 characters, but only clean after the next list exception has been output. This means that the last exception lives until a new one replaces it.
			If rtxtException.TextLength > 30000 Then rtxtException.Clear()
			rtxtException.AppendText(strExceptionInfo)
			rtxtException.Update()
			ProcessNavigatorSupport.DoEvents()
		Catch ex As ObjectDisposedException
		End Try
	End Sub

	''' <summary>
	''' Cancellation only logs its text at the default strength; it neither changes mBeginCount nor
	''' hides the progress panel.
	''' </summary>
	Private Sub mEventProgressSink_ProgressCancel(ByVal strInformation As String) Handles mEventProgressSink.ProgressCancel, mProcessObjectsEventProgressSink.ProgressCancel
		mEventProgressSink_ProgressDisplayMessage(strInformation)
	End Sub

	''' <summary>
	''' Acts only when mBeginCount is exactly 1, so increments from nested operations do not move
	''' the outer bar. The bar stops stepping at Maximum, but mlngCurrent keeps counting; the label
	''' clamps it, so with mintTotal 10 and 12 increments it reads "Processing 10 of 10".
	''' </summary>
	Private Sub mEventProgressSink_ProgressIncrement(ByVal strInformation As String, ByVal enumMessageStrength As Common.Helper.ProcessNavigatorConstants.MessageStatus, Optional ByVal strObject As String = Nothing) Handles mEventProgressSink.ProgressIncrement, mProcessObjectsEventProgressSink.ProgressIncrement
		Try
			If mBeginCount = 1 Then
				If prgMainProgress.Value < prgMainProgress.Maximum Then
					prgMainProgress.PerformStep()
					prgMainProgress.Update()
				End If
				mlngCurrent += 1
				lblCurrentAction.Text = mstrCurrentAction & ": Processing " & CStr(Math.Min(mlngCurrent, mintTotal)) & " of " & mintTotal
				If strObject IsNot Nothing Then
					lblCurrentAction.Text &= " " & strObject
				End If
				UpdateTimeRemaining()
				mEventProgressSink_ProgressDisplayMessage(strInformation, enumMessageStrength)
			End If
		Catch ex As ObjectDisposedException
		End Try
	End Sub

	''' <summary>
	''' The bar's Step is set to intStepSize for this one step, and Finally restores the original so
	''' later plain increments keep their usual size even if an exception occurs. mlngCurrent still
	''' rises by one, not by the step size, and the message uses the default strength rather than
	''' enumMessageStrength.
	''' </summary>
	Private Sub mEventProgressSink_ProgressStepIncrement(ByVal strInformation As String, ByVal enumMessageStrength As Common.Helper.ProcessNavigatorConstants.MessageStatus, ByVal intStepSize As Integer) Handles mEventProgressSink.ProgressStepIncrement, mProcessObjectsEventProgressSink.ProgressStepIncrement
		Dim intOriginalStep As Integer = Me.prgMainProgress.Step
		Try
			If mBeginCount = 1 Then
				If prgMainProgress.Value < prgMainProgress.Maximum Then
					prgMainProgress.Step = intStepSize
					prgMainProgress.PerformStep()
					prgMainProgress.Update()
				End If
				mlngCurrent += 1
				lblCurrentAction.Text = mstrCurrentAction & ": Processing " & CStr(Math.Min(mlngCurrent, mintTotal)) & " of " & mintTotal
				UpdateTimeRemaining()
				mEventProgressSink_ProgressDisplayMessage(strInformation)
			End If
		Catch ex As ObjectDisposedException
		Finally
			prgMainProgress.Step = intOriginalStep
		End Try
	End Sub

	''' <summary>
	''' Estimates the remaining time by linear extrapolation: remaining items times the average
	''' seconds per item so far, then multiplied by a factor that falls from 3 towards 2 as work
	''' completes. Example: total 100, current 25, 50 s elapsed gives 75 × 2 = 150 s; the factor 2 +
	''' 75/100 = 2.75 makes 412.5 s, which is shown as "6 Minutes 30 Seconds ".
	''' </summary>
	Private Sub UpdateTimeRemaining()
		Dim strTimeRemaining As String = "... calculating"
		Dim tspTimeElapsedSoFar As TimeSpan
		Dim sngTotalTogoSeconds As Double
		Dim tspTimeRemaining As TimeSpan

		Try
			If mintTotal > 0 Then
				tspTimeElapsedSoFar = Now.Subtract(mdatStartTime)
				' With mlngCurrent at zero the Double division gives NaN or Infinity; NaN fails
				' the test below and Infinity makes CLng throw, so the label keeps "...
				' calculating". When mlngCurrent reaches or passes mintTotal, the result is not
				' positive and the same text stays.
				sngTotalTogoSeconds = (mintTotal - mlngCurrent) * (tspTimeElapsedSoFar.TotalSeconds / mlngCurrent)
				If sngTotalTogoSeconds > 0 Then
					sngTotalTogoSeconds = sngTotalTogoSeconds * (2 + ((mintTotal - mlngCurrent) / mintTotal))
					' TimeSpan ticks are 100 nanoseconds, hence seconds times 10,000,000.
					tspTimeRemaining = New TimeSpan(CLng(sngTotalTogoSeconds * 10000000))

					Dim strDaysTogo As String = ""
					Dim strHoursTogo As String = ""
					Dim strMinutesTogo As String = ""
					Dim strSecondsTogo As String = ""
					' Each unit gets a singular or plural word, and zero units are left out
					' entirely.
					If tspTimeRemaining.Days > 1 Then
						strDaysTogo = CStr(tspTimeRemaining.Days) & " Days "
					ElseIf tspTimeRemaining.Days = 1 Then
						strDaysTogo = "1 Day "
					End If
					If tspTimeRemaining.Hours > 1 Then
						strHoursTogo = CStr(tspTimeRemaining.Hours) & " Hours "
					ElseIf tspTimeRemaining.Hours = 1 Then
						strHoursTogo = "1 Hour "
					End If
					If tspTimeRemaining.Minutes > 1 Then
						strMinutesTogo = CStr(tspTimeRemaining.Minutes) & " Minutes "
					ElseIf tspTimeRemaining.Minutes = 1 Then
						strMinutesTogo = "1 Minute "
					End If
					' Seconds are shown exactly under 5 minutes (only when more than 1), as "30
					' Seconds" from 5 to 15 minutes when above 30, and not at all from 15 minutes
					' up. A remainder of one second or less therefore produces an empty label.
					If tspTimeRemaining.TotalMinutes >= 5 And tspTimeRemaining.TotalMinutes < 15 Then
						If tspTimeRemaining.Seconds > 30 Then
							strSecondsTogo = "30 Seconds "
						End If
					ElseIf tspTimeRemaining.TotalMinutes < 5 Then
						If tspTimeRemaining.Seconds > 1 Then
							strSecondsTogo = CStr(tspTimeRemaining.Seconds) & " Seconds "
						End If
					End If
					strTimeRemaining = strDaysTogo & strHoursTogo & strMinutesTogo & strSecondsTogo
				End If
			End If
		Catch
		Finally
			' Runs even when an exception was swallowed above, so the label always shows the last
			' string reached.
			lblTimeRemaining.Text = strTimeRemaining
		End Try
	End Sub

	''' <summary>
	''' Shows a message only when its strength value is numerically no greater than the logging
	''' strength read from the current user's registry, which defaults to trMedium. The Static
	''' locals keep their values between calls on the same form.
	''' </summary>
	Private Sub mEventProgressSink_ProgressDisplayMessage(ByVal strInformation As String, Optional ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus = ProcessNavigatorConstants.MessageStatus.trMedium) Handles mEventProgressSink.ProgressDisplayMessage, mProcessObjectsEventProgressSink.ProgressDisplayMessage, mMappingOptionsEventProgressSink.ProgressDisplayMessage
		Static intMessageCount As Integer = 0
		Static intLoggingStrength As ProcessNavigatorConstants.MessageStatus = CType(0, Common.Helper.ProcessNavigatorConstants.MessageStatus)
		' Zero means the value has not been read yet, so the registry is read only on the first
		' call; a stored value of zero is therefore reread on every call.
		If intLoggingStrength = CType(0, Common.Helper.ProcessNavigatorConstants.MessageStatus) Then intLoggingStrength = CType(CInt(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "Software\Renvarex\Process Navigator", "Logging Strength", Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)), Common.Helper.ProcessNavigatorConstants.MessageStatus)
		If enumMessageStrength <= intLoggingStrength Then
			intMessageCount += 1
			' Every 20th message that passes the filter refreshes the time estimate, keeping it
			' current between progress increments.
			If intMessageCount = 20 Then
				UpdateTimeRemaining()
				intMessageCount = 0
			End If
			Try
				' Null or empty messages still count towards the 20 and still pump DoEvents, but
				' they add no text.
				If strInformation IsNot Nothing Then
					If strInformation.Length > 0 Then
						Dim strOutputFormatted As String = FormatProgressDisplayMessageOutput(strInformation)
						'Restrict the cleaning length to 30000 characters, but only clean after the next list exception has been output. This means that the last exception lives until a new one replaces it.
						If rtxtInformation.TextLength > 30000 Then rtxtInformation.Clear()
						rtxtInformation.AppendText(strOutputFormatted)
						rtxtInformation.Update()
					End If
				End If
				ProcessNavigatorSupport.DoEvents()
			Catch ex As ObjectDisposedException
			End Try
		End If
	End Sub

	''' <summary>
	''' When the process model reports a removed file, the matching list item is marked trUnknown
	''' and is unchecked only while check handling is enabled. The status bar file total is then
	''' recalculated.
	''' </summary>
	Private Sub DeleteVDX(ByVal strMap As String) Handles mobjProcessModel.VDXDeleted
		Dim strPath As String = FileSupport.GetPath(strMap)
		Dim strFile As String = FileSupport.GetFileName(strMap)
		Dim lviMap As ListViewItem = GetMapItemFromList(strMap)
		If lviMap IsNot Nothing Then
			SetMapLoadStatus(lviMap, Common.Helper.ProcessNavigatorConstants.enumLoadStatus.trUnknown)
			If mblnMapsItemCheckEnabled Then
				lviMap.Checked = False
			End If
		End If
		StatusBar1.Panels(0).Text = "Files: " & TotalFiles()
		ProcessNavigatorSupport.DoEvents()
	End Sub

	''' <summary>
	''' Interaction is disabled for the whole export, which needs at least one loaded map. The
	''' dialog is prefilled with the last path stored in the registry, and the chosen path is saved
	''' back before writing, so it is remembered even if the write fails.
	''' </summary>
	Private Sub mnuXMLHierarchy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuXMLHierarchy.Click, tbarExportToXMLHierarchy.Click
		EnableInteraction(False)
		Try
			If gProcessObjects.Maps.Count > 0 Then
				' Set up the file dialogue
				SaveFileDialog1.Title = "Specify Project XML File"
				SaveFileDialog1.DefaultExt = "xml"
				SaveFileDialog1.Filter = "XML|*.xml"
				SaveFileDialog1.OverwritePrompt = True
				SaveFileDialog1.FileName = ""

				SaveFileDialog1.FileName = CStr(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last XML Hierarchy Path", ""))

				If SaveFileDialog1.ShowDialog(Me) = DialogResult.OK Then
					If SaveFileDialog1.FileName <> "" Then
						Common.Helper.RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last XML Hierarchy Path", SaveFileDialog1.FileName)
						gProcessObjects.WriteXml(SaveFileDialog1.FileName)
					End If
				End If
			Else
				gEventProgress.ReportEvent("Please load at least one map before running an export to XML.", ProcessNavigatorConstants.enumMessageType.trException)
			End If
		Catch ex As UnauthorizedAccessException
			Dim strException As String = ex.Message
			Dim strInformation As String = "The XML Hierarchy could not be created. The selected file may be read-only."
			gEventProgress.RaiseAnticipatedExceptionFromString(strInformation, strException)
		Catch ex As Exception
			gEventProgress.RaiseUnanticipatedException("An error has occurred generating XML.", ex)
		End Try
		' These run after success, after a cancelled dialog and after any caught error, because
		' every exception is handled above.
		gEventProgress.CancelCompleted()
		EnableInteraction(True)
	End Sub

	''' <summary>
	''' Only requests cancellation; long loops such as those in AddMaps poll
	''' gEventProgress.Cancelled and stop at their next check.
	''' </summary>
	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Try
			gEventProgress.CancelRequested()
		Catch ex As Exception
			gEventProgress.RaiseUnanticipatedException("An error has occurred when cancelling an operation.", ex)
		End Try
	End Sub

#End Region

#Region " View Handling "
	''' <summary>
	''' Only the maps-list case changes controls; trHTML and trReports just store the value. The
	''' value is stored after the control changes, and DoEvents lets the screen refresh.
	''' </summary>
	Private Property View As enumView
		Get
			Return mintView
		End Get
		Set(ByVal Value As enumView)
			Select Case Value
				Case enumView.trHTML


				Case enumView.trMapsList
					pnlMapsList.Visible = True
					sbarMapControlConsole.CurrentlySelected = True
					sbarPublishedMapViewer.CurrentlySelected = False
					sbarHelp.CurrentlySelected = False
					mnuSelectAll.Enabled = True

				Case enumView.trReports
			End Select
			mintView = Value
			ProcessNavigatorSupport.DoEvents()
		End Set
	End Property
#End Region

#Region " Form Modifications """

#Region " Listview modifications "

	''' <summary>
	''' The Static sorter value lives on between clicks and is handed to ListViewColumnSort on each
	''' one.
	''' </summary>
	Private Sub lvwMaps_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwMaps.ColumnClick
		Static intListViewColumnSorter As Integer
		Try
			ListViewColumnSort(CType(sender, ListView), e.Column, intListViewColumnSorter)
		Catch ex As Exception
			gEventProgress.RaiseUnanticipatedException("An error occurred sorting the list.", ex)
		End Try
		gEventProgress.CancelCompleted()
	End Sub

#End Region

#End Region

#Region " Add Files "
	''' <summary>
	''' Recursive folder scan. The Static intProgressCount tracks recursion depth: only the top call
	''' (depth 1) begins progress, sized to its direct subfolders, and raises one increment per
	''' subfolder. Depths 2 and 3 only display folder names, and deeper levels show only the trHigh
	''' folder message. Example: a root with 4 subfolders gives a total of 4, one step per
	''' subfolder.
	''' </summary>
	Private Sub AddMaps(ByVal strFolder As String, ByVal strExcludeString As String, ByVal strIncludeString As String)
		Static intProgressCount As Integer = 0
		Dim strFolders() As String
		Dim strFolder2 As String = Nothing
		Dim strFile2 As String = Nothing

		Try
			intProgressCount += 1
			' UBound plus one is the subfolder count; for a folder without subfolders UBound is
			' -1, giving 0.
			If intProgressCount = 1 Then gEventProgress.RaiseProgressBegin("Searching for Process Maps", UBound(Directory.GetDirectories(strFolder)) + 1, ProcessNavigatorConstants.MessageStatus.trMedium, True)
			ProcessNavigatorSupport.DoEvents()
			gEventProgress.RaiseDisplayProgressMessage(strFolder, ProcessNavigatorConstants.MessageStatus.trHigh)
			Try
				Try

					' The three extensions are merged and sorted so files are added in path order
					' regardless of type. Extensions match in any letter case, as on Windows.
					Dim strFolderFiles As String() = Directory.GetFiles(strFolder)
					Dim strFiles As String() = strFolderFiles.Where(Function(f) f.EndsWith(".vdx", StringComparison.OrdinalIgnoreCase)).ToArray
					Dim strVSDMFiles As String() = strFolderFiles.Where(Function(f) f.EndsWith(".vsdm", StringComparison.OrdinalIgnoreCase)).ToArray
					Dim strVSDXFiles As String() = strFolderFiles.Where(Function(f) f.EndsWith(".vsdx", StringComparison.OrdinalIgnoreCase)).ToArray

					If strFiles.Count > 0 Then
						HasVDXFiles = True
						EnableVisio2013VSDMUpgrade()
					End If

					Dim lstStrAllMapFiles As New List(Of String)
					lstStrAllMapFiles.AddRange(strFiles)
					lstStrAllMapFiles.AddRange(strVSDMFiles)
					lstStrAllMapFiles.AddRange(strVSDXFiles)

					lstStrAllMapFiles.Sort()

					Dim intc As Integer = 0
					Dim strAllMapFiles As String() = lstStrAllMapFiles.ToArray
					' Stops at the end of the list or when cancellation is requested. A failure on
					' one file is reported and the loop goes on, because Finally always advances
					' intc.
					Do Until intc > strAllMapFiles.GetUpperBound(0) Or gEventProgress.Cancelled
						Try
							strFile2 = strAllMapFiles(intc)
							' Files whose name contains this marker get their extension renamed to
							' "badname" instead of being added to the scope.
							If strFile2.Contains("'s conflicted copy ") Then
								FileSupport.RenameExtension(strFile2, "badname")
							Else
								If AddFile(strFile2, strExcludeString, strIncludeString) = True Then
									Dim lviMap As ListViewItem = CreateMapListItem(strFile2)
								End If
							End If
						Catch ex1 As PathTooLongException
							gEventProgress.RaiseAnticipatedExceptionFromString("Cannot add " & strFile2 & " to the processing scope.", ex1.Message)
						Catch ex1 As Exception
							gEventProgress.RaiseUnanticipatedException("Cannot add " & strFile2 & " to the processing scope.", ex1)
						Finally
							intc += 1
							ProcessNavigatorSupport.DoEvents()
						End Try
					Loop
				Catch ex As IO.IOException
					gEventProgress.RaiseAnticipatedExceptionFromString("Cannot list the map files in " & strFolder, ex.Message)
				End Try
				' An IOException while listing files is reported above and does not stop this
				' recursion. Subfolders are sorted, so traversal is depth-first in name order.
				strFolders = Directory.GetDirectories(strFolder)
				System.Array.Sort(strFolders)
				Dim intc2 As Integer = 0
				Do Until intc2 > strFolders.GetUpperBound(0) Or gEventProgress.Cancelled
					Try
						strFolder2 = strFolders(intc2)
						If intProgressCount = 1 Then gEventProgress.RaiseProgressIncrement(FileSupport.GetRelativePathFromMMR(strFolder2), ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
						If intProgressCount > 1 And intProgressCount <= 3 Then gEventProgress.RaiseDisplayProgressMessage(FileSupport.GetRelativePathFromMMR(strFolder2), ProcessNavigatorConstants.MessageStatus.trMedium)
						AddMaps(strFolder2, strExcludeString, strIncludeString)
					Catch ex As Exception
						gEventProgress.RaiseUnanticipatedException("Cannot access " & strFolder2, ex)
					Finally
						intc2 += 1
						ProcessNavigatorSupport.DoEvents()
					End Try
				Loop
			Catch ex As UnauthorizedAccessException
				gEventProgress.RaiseAnticipatedExceptionFromString("Cannot access " & strFolder, ex.Message)
			Catch ex As PathTooLongException
				gEventProgress.RaiseAnticipatedExceptionFromString("Cannot access " & strFolder, ex.Message)
			Catch ex As DirectoryNotFoundException
				gEventProgress.RaiseAnticipatedExceptionFromString("Cannot access " & strFolder, ex.Message & vbNewLine & "Check that the folder still exists.")
			End Try
		Catch ex As UnauthorizedAccessException
			gEventProgress.RaiseAnticipatedExceptionFromString("Cannot access " & strFolder, ex.Message)
		Catch ex As IOException
			gEventProgress.RaiseAnticipatedExceptionFromString("Cannot access " & strFolder, ex.Message)
		Finally
			ListViewColumnAutoSize(lvwMaps)
		End Try
		' This runs after the Finally, so each call undoes its own increment; when the outermost
		' call returns, the count is back to zero and progress is ended once.
		intProgressCount -= 1
		If intProgressCount = 0 Then gEventProgress.RaiseProgressEnd("Finished Adjusting Processing Scope", ProcessNavigatorConstants.MessageStatus.trMedium, False)
	End Sub

	''' <summary>
	''' Rebuilds the list, then checks every listed file against the exclude and include strings and
	''' loads the ones that pass. One increment is raised per item, so the bar total equals the item
	''' count. BeginUpdate is used only above 20 items, while EndUpdate is always called.
	''' </summary>
	Friend Sub CheckAndAddAllMaps(Optional ByVal strExcludeString As String = "", Optional ByVal strIncludeString As String = "", Optional ByVal options As ProcessObjectsLoadOptions = ProcessObjectsLoadOptions.LoadMaps Or ProcessObjectsLoadOptions.LoadProcessHierarchies Or ProcessObjectsLoadOptions.LoadE2EDiagrams Or ProcessObjectsLoadOptions.LoadPlanningCharts)
		Dim strFullPathAndFileName As String
		Dim intItemCount As Integer
		RefreshMapsList()
		intItemCount = lvwMaps.Items.Count
		gEventProgress.RaiseProgressBegin("Adjusting Processing Scope. " & CStr(intItemCount) & " files will be processed", intItemCount, ProcessNavigatorConstants.MessageStatus.trMedium, True)
		If intItemCount > 20 Then lvwMaps.BeginUpdate()

		Dim intc As Integer = 0
		For Each lviMap As ListViewItem In lvwMaps.Items
			intc += 1
			strFullPathAndFileName = CreateFileNameFromListView(lviMap)
			If AddFile(strFullPathAndFileName, strExcludeString, strIncludeString) = True Then
				ProcessObjectsLoadVDX(strFullPathAndFileName, options)
				gEventProgress.RaiseProgressIncrement("Completed Loading File " & CStr(intc) & " of " & intItemCount & ": " & strFullPathAndFileName, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.MessageStatus.trHigh, Nothing)
			Else
				gEventProgress.RaiseProgressIncrement(strFullPathAndFileName & " is not included in the Processing Scope", Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.MessageStatus.trHigh, Nothing)
			End If
		Next
		lvwMaps.EndUpdate()
		gEventProgress.RaiseProgressEnd("Finished Adjusting Processing Scope", ProcessNavigatorConstants.MessageStatus.trMedium, False)
	End Sub

	''' <summary>
	''' Collects the full paths of all loaded maps, process hierarchies, planning charts and E2E
	''' diagrams into one Encyclopaedia, using each path as both key and value.
	''' </summary>
	Friend Function SnapshotLoadedFiles() As Common.Helper.Encyclopaedia
		Dim encLoadedFiles As New Common.Helper.Encyclopaedia
		For Each objMap As Common.ProcessObjects.Map In gProcessObjects.Maps
			Dim strMapFile As String = objMap.FullPathAndFileName
			encLoadedFiles.Add(strMapFile, strMapFile)
		Next
		For Each objHierarchy As Common.ProcessObjects.ProcessHierarchy In gProcessObjects.ProcessHierarchies
			Dim strHierarchyFile As String = objHierarchy.FullPathAndFileName
			encLoadedFiles.Add(strHierarchyFile, strHierarchyFile)
		Next
		For Each objPlanningChart As Common.ProcessObjects.PlanningChart In gProcessObjects.PlanningCharts
			Dim strPlanningChartFile As String = objPlanningChart.FullPathAndFileName
			encLoadedFiles.Add(strPlanningChartFile, strPlanningChartFile)
		Next
		For Each objE2EDiagram As Common.ProcessObjects.E2EDiagram In gProcessObjects.E2EDiagrams
			Dim strE2EDiagramFile As String = objE2EDiagram.FullPathAndFileName
			encLoadedFiles.Add(strE2EDiagramFile, strE2EDiagramFile)
		Next
		Return encLoadedFiles
	End Function

#End Region

End Class
