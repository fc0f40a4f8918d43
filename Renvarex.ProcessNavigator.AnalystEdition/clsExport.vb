' Exports every loaded map, process hierarchy and planning chart in the chosen format, one
' document at a time, under a single cancellable progress run. Export drives the run, and
' GetExportDescription supplies the label used in its start, cancel and end messages.
Option Strict On

Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.AnalystEdition.AssemblyConstants

Public Class clsExport

    ''' <summary>
    ''' The progress range is the total of all three document kinds, and each exported document
    ''' advances it by one. For a Visio export, Visio is started only if it was not already running,
    ''' and the Finally block closes it only in that case, so a session that was already open stays
    ''' open.
    ''' </summary>
    Public Sub Export(ByVal enumExportFormat As ProcessNavigatorConstants.ExportFormats)

        Dim intExportDocuments As Integer = CShort(gProcessObjects.Maps.Count + _
                                                    gProcessObjects.ProcessHierarchies.Count + _
                                                    gProcessObjects.PlanningCharts.Count)
        Dim strExportDescription As String = ""
        Dim intActivityCount As Integer = 1
        Dim blnVisioWasRunning As Boolean = False

        If intExportDocuments > 0 Then

            Try
                strExportDescription = GetExportDescription(enumExportFormat)
                ' In interactive runs, file-change processing on the main form stays off for the
                ' whole export.
                If RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
                    gfrmMainMDI.ProcessFileChanges = False
                End If

                gEventProgress.RaiseProgressBegin(strExportDescription, intExportDocuments, ProcessNavigatorConstants.MessageStatus.trMedium, True)
                blnVisioWasRunning = gProcessObjects.IsVisioRunning
                If enumExportFormat = ProcessNavigatorConstants.ExportFormats.trVisio And Not blnVisioWasRunning Then
                    gProcessObjects.StartVisio()
                End If

                gEventProgress.RaiseDisplayProgressMessage("Exporting " & gProcessObjects.Maps.Count() & " maps", ProcessNavigatorConstants.MessageStatus.trMedium)
                ' Each document checks for cancellation, so after a cancel the loops run to their
                ' end without exporting anything more.
                For Each objMap As Map In gProcessObjects.Maps
                    If Not gEventProgress.Cancelled Then
                        objMap.Export(enumExportFormat)
                        gEventProgress.RaiseProgressIncrement(objMap.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)
                    End If
                Next objMap
                gEventProgress.RaiseDisplayProgressMessage("Exporting " & gProcessObjects.ProcessHierarchies.Count() & " hierarchies", ProcessNavigatorConstants.MessageStatus.trMedium)
                For Each objProcessHierarchy As ProcessHierarchy In gProcessObjects.ProcessHierarchies
                    If Not gEventProgress.Cancelled Then
                        objProcessHierarchy.Export(enumExportFormat)
                        gEventProgress.RaiseProgressIncrement(objProcessHierarchy.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)
                    End If
                Next objProcessHierarchy
                gEventProgress.RaiseDisplayProgressMessage("Exporting " & gProcessObjects.PlanningCharts.Count() & " planning charts", ProcessNavigatorConstants.MessageStatus.trMedium)
                For Each objPlanningChart As PlanningChart In gProcessObjects.PlanningCharts
                    If Not gEventProgress.Cancelled Then
                        objPlanningChart.Export(enumExportFormat)
                        gEventProgress.RaiseProgressIncrement(objPlanningChart.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)
                    End If
                Next objPlanningChart

            Finally
                ' This block runs whether the export finishes, fails or is cancelled. A cancel is
                ' reported and acknowledged, file-change processing is restored for interactive
                ' runs, and the progress run is always ended.
                If gEventProgress.Cancelled Then
                    gEventProgress.RaiseProgressCancel("User Cancelled " & strExportDescription)
                    gEventProgress.CancelCompleted()
                End If
                If enumExportFormat = ProcessNavigatorConstants.ExportFormats.trVisio And Not blnVisioWasRunning Then
                    gProcessObjects.CloseVisio()
                End If
                If RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
                    gfrmMainMDI.ProcessFileChanges = True
                End If
                gEventProgress.RaiseProgressEnd("Completed " & strExportDescription, ProcessNavigatorConstants.MessageStatus.trMedium)

            End Try

        Else
            'If no maps are selected to export, raise an error to the user,
            'otherwise, the dialog remains open and the user thinks something is going on.
            gEventProgress.ReportEvent("At least one map must be selected before exporting", ProcessNavigatorConstants.enumMessageType.trException)
        End If
    End Sub

    ''' <summary>
    ''' Maps the export format to a resource string; formats other than Visio and multiple Excel
    ''' keep the label "Unknown Format".
    ''' </summary>
    Private Function GetExportDescription(ByVal enumExportFormat As ProcessNavigatorConstants.ExportFormats) As String

        Dim strExportDescription As String = "Unknown Format"

        Select Case enumExportFormat

            Case ProcessNavigatorConstants.ExportFormats.trVisio
                strExportDescription = GetResourceString(AssemblyConstants.enumResourceStringID.trIDExportingToVisio)
            Case ProcessNavigatorConstants.ExportFormats.trMultipleExcel
                strExportDescription = GetResourceString(AssemblyConstants.enumResourceStringID.trIDExportingToMultipleExcel)
        End Select

        Return strExportDescription

    End Function

End Class
