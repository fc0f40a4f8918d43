' Exports all loaded maps into one Excel workbook chosen through a save dialog, and remembers the
' last folder used under the current user's registry key. ExportSingleExcelFile builds the
' workbook stream with gProcessObjects.Maps.ExportToExcel and writes it with
' FileSupport.SaveWorkbookToFile. Both steps run inside one progress run that is always ended.
Imports System.IO
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.AnalystEdition.AssemblyConstants

Public Class clsExportExcelFiles

    ''' <summary>
    ''' With no maps loaded, it reports an error instead of opening the dialog. The progress run
    ''' begins before the dialog opens, so closing the dialog with Cancel still ends the run in the
    ''' Finally block.
    ''' </summary>
    Public Sub ExportSingleExcelFile()

        Dim intMapsCount As Integer = gProcessObjects.Maps.Count
        Dim sfdialog As SaveFileDialog
        Dim strSaveError As String

        If intMapsCount > 0 Then
            gEventProgress.RaiseProgressBegin("Exporting to single Excel file", intMapsCount, ProcessNavigatorConstants.MessageStatus.trMedium, True)
            Try
                Dim objStream As Stream
                sfdialog = New SaveFileDialog
                sfdialog.Title = "Specify Excel File"
                sfdialog.DefaultExt = ""
                sfdialog.Filter = "Microsoft Excel 2007/2010 xlsx|*.xlsx|Microsoft Excel 2003 xls|*.xls"
                sfdialog.OverwritePrompt = True
                sfdialog.FileName = ""
                ' The dialog opens in the last export folder stored for the current user, or in
                ' GetDefaultExcelFolder when none is stored.
                Dim strDefaultPath As String = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Export To Single Excel Path", GetDefaultExcelFolder()))
                sfdialog.InitialDirectory = strDefaultPath

                If sfdialog.ShowDialog(CType(gfrmMainMDI, System.Windows.Forms.IWin32Window)) = DialogResult.OK Then

                    If sfdialog.FileName <> "" Then
                        Dim file As FileInfo = New FileInfo(sfdialog.FileName)
                        ' FilterIndex is 1-based, so 1 is the xlsx filter, and a name such as
                        ' "Report.xls" or "Report" is changed to end in ".xlsx". With the xls
                        ' filter, the name is kept as typed.
                        If sfdialog.FilterIndex = 1 Then
                            If file.Extension <> ".xlsx" Then
                                sfdialog.FileName = Path.ChangeExtension(sfdialog.FileName, ".xlsx")
                            End If
                        End If

                        ' The folder is stored before exporting, so it is remembered even if the
                        ' export then fails.
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Export To Single Excel Path", FileSupport.GetPath(sfdialog.FileName))
                        Try
                            ' A file that is in use or read-only ends the export with a message.
                            ' Exit Sub still runs the Finally block, so the progress run is ended.
                            objStream = gProcessObjects.Maps.ExportToExcel(sfdialog.FileName)
                        Catch ex1 As IOException
                            gEventProgress.RaiseAnticipatedExceptionFromString("The target file " & sfdialog.FileName & " cannot be written to. It may be in use by another application.", ex1.Message)
                            Exit Sub
                        Catch ex2 As UnauthorizedAccessException
                            gEventProgress.RaiseAnticipatedExceptionFromString("The target file " & sfdialog.FileName & " cannot be written to. It may be read-only.", ex2.Message)
                            Exit Sub
                        End Try
                    End If
                    ' SaveWorkbookToFile is given FilterIndex with the file name and returns an
                    ' error text, which is empty on success.
                    strSaveError = FileSupport.SaveWorkbookToFile(objStream, sfdialog.FileName, sfdialog.FilterIndex)

                    If strSaveError <> "" Then
                        gEventProgress.RaiseAnticipatedExceptionFromString("An error has occurred while exporting to Excel.", strSaveError)
                    End If
                End If

            Finally
                If gEventProgress.Cancelled Then
                    gEventProgress.RaiseProgressCancel("Export to single Excel file cancelled by user")
                    gEventProgress.CancelCompleted()
                End If
                gEventProgress.RaiseProgressEnd("End of Export to single Excel file")
            End Try
        Else
            'If no maps are selected to export, raise an error to the user,
            'otherwise, the dialog remains open and the user thinks something is going on.

            gEventProgress.ReportEvent("At least one map  must be selected before exporting to Excel", ProcessNavigatorConstants.enumMessageType.trException)

        End If
    End Sub


End Class
