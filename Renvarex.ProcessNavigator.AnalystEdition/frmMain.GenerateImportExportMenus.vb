' Handles the main form's menu and toolbar commands for printing selected maps in Visio, replacing
' shapes, importing from XML catalogues and Excel or Visio files, exporting, generating planning
' charts and end-to-end diagrams, and creating, synchronising and editing Data Manager workbooks.
' Most handlers follow the same order: call EnableInteraction(False), do the work inside a Try,
' send failures to gEventProgress as anticipated or unanticipated exceptions, call
' gEventProgress.CancelCompleted, then call EnableInteraction(True). Bulk file operations set the
' shared ProcessFileChanges flag to False while they run and set it back to True afterwards.
' Several dialogs read their starting path from a per-user registry value and write the chosen
' path back only after the user confirms.
Imports System.IO
Imports System.Xml.XPath
Imports System.Xml.Serialization

Imports Renvarex.ProcessNavigator.MappingEdition.Forms
Imports Renvarex.ProcessNavigator.Common.Activation

Imports Renvarex.ProcessNavigator.Common.DrillDown
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds a fixed product prefix to every caption except the program title itself. For example,
    ''' setting the caption to a console name shows that name after the prefix, while setting it to
    ''' the title resource string shows the title alone.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            ' The title string is looked up again on every set and compared exactly, so a caption
            ' that only differs in case still gets the prefix.
            If Value = GetResourceString(AssemblyConstants.enumResourceStringID.trProgramTitle) Then
                MyBase.Text = Value
            Else
                MyBase.Text = ("Process Navigator - " & Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Prints each map selected in lvwMaps through Visio. COM failures are sorted by their error
    ''' code into user-facing messages, and every path ends with CancelCompleted.
    ''' </summary>
    Private Sub mnuPrintInMappingEdition_Click(sender As Object, e As EventArgs) Handles mnuPrintInMappingEdition.Click
        Dim strFullPathAndFileName As String
        Dim strMessage As String

        Try
            ' The Try encloses the whole loop, so the first failure stops all remaining selected
            ' items from printing.
            For Each lvi As ListViewItem In lvwMaps.SelectedItems
                strFullPathAndFileName = CreateFileNameFromListView(lvi)
                ' Uncheck the box if it is checked. This ensures that all boxes are unchecked
                ' when Visio starts.
                If lvi.Checked Then lvi.Checked = False
                ' following will open in Visio
                ' If the file is not a Visio file, then an expected COMexception is raised 

                ' Deletes Visio VDX data before calling print in Mapping Edition
                gProcessObjects.ProcessObjectsDeleteVDX(strFullPathAndFileName)
                ' The VDX data for the same path is deleted just before this call, so each map
                ' goes to Visio without it.
                gProcessObjects.Maps.PrintInVisio(strFullPathAndFileName)
            Next

        Catch exCOM As System.Runtime.InteropServices.COMException
            ' ErrorCode holds the HRESULT reported by the COM call, and the Select below compares
            ' against it.
            Dim exCOMCode As Integer = exCOM.ErrorCode

            Select Case exCOMCode

                ' Both of these codes produce the same "Visio was not available" message.
                Case -2147023174, -2147023170
                    strMessage = "Visio was not available. Check that Visio is installed and runs correctly." & Environment.NewLine & _
                    "If the problem persists, try closing and re-opening Process Navigator."
                    gEventProgress.RaiseAnticipatedExceptionFromString( _
                    "A problem occurred printing maps in Visio. Please close Visio and retry.", _
                    strMessage)

                ' This code is reported as Visio not responding, and the user is told to close any
                ' open Visio dialogs.
                Case -2147418111
                    strMessage = "Visio doesn't appear to be responding." & Environment.NewLine & _
                    "Check whether Visio is already open, and close any open Visio dialogs. Then try again."
                    gEventProgress.RaiseAnticipatedExceptionFromString( _
                    "A problem occurred printing maps in Visio. Please close Visio and retry.", _
                    strMessage)


                ' This code is reported as a deleted file, and the user is told to refresh the
                ' console view.
                Case -2032465466
                    strMessage = "File has been deleted." & Environment.NewLine & _
                    "Please refresh the console view."
                    gEventProgress.RaiseAnticipatedExceptionFromString( _
                    "A problem occurred printing maps in Visio. Please close Visio and retry.", _
                    strMessage)

                ' Any other COM code is passed on as an unanticipated exception, with the original
                ' exception attached.
                Case Else
                    gEventProgress.RaiseUnanticipatedException( _
                    "An unexpected problem occurred printing maps in Visio. Please close Visio and retry.", _
                    exCOM)
            End Select

        Catch exNull As NullReferenceException
            ' A NullReferenceException gets the same text as the "Visio not available" COM codes.
            strMessage = "Visio was not available. Check that Visio is installed and runs correctly." & Environment.NewLine & _
            "If the problem persists, try closing and re-opening Process Navigator."
            gEventProgress.RaiseAnticipatedExceptionFromString( _
            "A problem occurred printing maps in Visio. Please close Visio and retry.", _
            strMessage)

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException( _
            "An unexpected problem occurred printing maps in Visio. Please close Visio and retry.", _
            ex)

        End Try

        ' Sits outside the Try, so it runs after success and after every handled failure.
        gEventProgress.CancelCompleted()

    End Sub

    ''' <summary>
    ''' Copies the console label's text to the MDI caption only when the maps panel becomes visible,
    ''' not when it is hidden.
    ''' </summary>
    Private Sub pnlMapsList_VisibleChanged(sender As Object, e As EventArgs) Handles pnlMapsList.VisibleChanged
        If (pnlMapsList.Visible) Then
            gfrmMainMDI.Text = Me.lblMapControlConsol.Text
        End If
    End Sub

    ''' <summary>
    ''' Selects every item in lvwMaps and then signals completion so the progress display is
    ''' released.
    ''' </summary>
    Private Sub mnuSelectAll_Click(sender As Object, e As EventArgs) Handles mnuSelectAll.Click
        ListViewSelectAll(lvwMaps)
        gEventProgress.CancelCompleted()
    End Sub

    ''' <summary>
    ''' Runs the shape-replacement dialog and clsFileUpdate. It goes ahead only if at least one map,
    ''' process hierarchy, planning chart or E2E diagram is loaded.
    ''' </summary>
    Private Sub mnuEditReplaceShape_Click(sender As Object, e As EventArgs) _
    Handles mnuEditReplaceShape.Click, _
            tbarReplaceShapes.Click
        Dim ifrm As frmReplaceShape = Nothing
        Dim FileUpdate As clsFileUpdate
        Dim intCount As Integer
        Dim blnCanClose As Boolean = False

        EnableInteraction(False)

        ' The four collection counts are added together. For example, 0 maps and 2 planning charts
        ' gives 2, so the dialog is still offered.
        intCount = gProcessObjects.Maps.Count
        intCount += gProcessObjects.ProcessHierarchies.Count
        intCount += gProcessObjects.PlanningCharts.Count
        intCount += gProcessObjects.E2EDiagrams.Count

        If intCount > 0 Then
            Try
                ' The flag is turned off for the whole dialog and replace run. The Finally block
                ' turns it back on even if ReplaceShapes throws.
                ProcessFileChanges = False

                ifrm = New frmReplaceShape

                ' Shapes are replaced only when the dialog returns OK. The job list, stencil and
                ' background options all come from the dialog.
                If ifrm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    FileUpdate = New clsFileUpdate
                    FileUpdate.ReplaceShapes(ifrm.JobList, ifrm.Stencil, ifrm.UpdateBackground, ifrm.BackgroundShape)
                End If
            Catch ex As Exception
                gEventProgress.RaiseUnanticipatedException("An error occurred when replacing shapes.", ex)
            Finally
                ' The dialog is closed in Finally, so it is released whether the user cancelled or
                ' the replace failed.
                If Not ifrm Is Nothing Then
                    ifrm.Close()
                    ifrm = Nothing
                End If
                ProcessFileChanges = True
            End Try
        Else
            ' With nothing loaded, the user gets a message instead of the dialog.
            gEventProgress.ReportEvent("There are no maps loaded. Load at least one map before Replacing Shapes.", ProcessNavigatorConstants.enumMessageType.trException)
        End If

        gEventProgress.CancelCompleted()

        EnableInteraction(True)
    End Sub

    ''' <summary>
    ''' FileName is cleared before the dialog opens and the dialog result is not checked. A
    ''' cancelled dialog leaves an empty name, so the test on FileName is what skips generation.
    ''' </summary>
    Private Sub mnuGenerateMapsFromXMLCatalogue_Click( _
        sender As Object, e As EventArgs)

        Try
            OpenFileDialog1.Title = "Specify Catalogue File"
            OpenFileDialog1.DefaultExt = "xml"
            OpenFileDialog1.Filter = "XML Document|*.xml"
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.ShowDialog(Me)

            If OpenFileDialog1.FileName <> "" Then
                GenerateFilesFromCatalogue( _
                    OpenFileDialog1.FileName, _
                    True)
            End If

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("General error when Generating Maps from XML Catalogue.", ex)
        End Try

        gEventProgress.CancelCompleted()

    End Sub

    ''' <summary>
    ''' Catalogue import that remembers the last file chosen. It starts the dialog at the registry
    ''' value and saves the new choice before generating.
    ''' </summary>
    Private Sub mnuGenerateMapsFromXMLCatalogue2_Click(sender As Object, e As EventArgs) _
    Handles mnuGenerateMapsFromXMLCatalogue2.Click, _
            tbarImportFromXMLCatalogue.Click

        EnableInteraction(False)

        Try
            OpenFileDialog1.Title = "Specify Catalogue File"
            OpenFileDialog1.DefaultExt = "xml"
            OpenFileDialog1.Filter = "XML Document|*.xml"
            OpenFileDialog1.FileName = ""

            ' Loads the last catalogue path into the dialog. If the registry value is missing, it
            ' falls back to an empty string, so the dialog opens with no file name.
            OpenFileDialog1.FileName = CStr(RegistryInterface.ReadValue( _
                Microsoft.Win32.Registry.CurrentUser, _
                "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                "Last Import From Catalogue Path", ""))

            If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If OpenFileDialog1.FileName <> "" Then
                    ' The path is saved only after OK with a non-empty name, so cancelling keeps
                    ' the earlier remembered path.
                    RegistryInterface.WriteValue( _
                        Microsoft.Win32.Registry.CurrentUser, _
                        "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                        "Last Import From Catalogue Path", _
                         OpenFileDialog1.FileName)

                    ' The flag is changed only outside the non-user-interactive run mode. In that
                    ' mode, ProcessFileChanges is left as it was.
                    If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive _
                        Then gfrmMainMDI.ProcessFileChanges = False

                    ' The path goes to GenerateFilesFromCatalogue with True as its second
                    ' argument, the same call made by the handler without registry memory.
                    GenerateFilesFromCatalogue(OpenFileDialog1.FileName, True)

                    If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive _
                        Then gfrmMainMDI.ProcessFileChanges = True
                End If
            End If

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("General error when Generating Maps from XML Catalogue.", ex)
        End Try

        gEventProgress.CancelCompleted()

        EnableInteraction(True)

    End Sub

    ''' <summary>
    ''' Rebuilds files from every Excel workbook found under the Multi-Map root. A progress message
    ''' is shown before and after the run.
    ''' </summary>
    Private Sub mnuRefreshExcelFiles_Click(sender As Object, e As EventArgs) _
    Handles mnuRefreshExcelFiles.Click, _
            tbarImportFromXMLExcel.Click
        Dim blnCanClose As Boolean = False
        Dim ActiveFileCount As Integer
        Dim objImportFromXmlExcel As GenerateFilesFromExcel

        EnableInteraction(False)

        Try
            gEventProgress.RaiseDisplayProgressMessage("Refreshing Excel Files", ProcessNavigatorConstants.MessageStatus.trLow)
            objImportFromXmlExcel = New GenerateFilesFromExcel
            ' MultiMapRoot(True) supplies the directory that GenerateFilesFromExcelInDirectory
            ' scans.
            objImportFromXmlExcel.GenerateFilesFromExcelInDirectory(MultiMapRoot(True))
            gEventProgress.RaiseDisplayProgressMessage("Completed Refreshing Excel Files", ProcessNavigatorConstants.MessageStatus.trLow)

        Catch ioex As IO.IOException
            ' An IOException shows its own message with advice to check file and folder access.
            ' Any other exception is reported as unanticipated.
            gEventProgress.RaiseAnticipatedExceptionFromString(ioex.Message, "Check that the Excel files and their folders can be read, then try refreshing Excel files again.")
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("General error when Refreshing Excel Files.", ex)
        End Try

        gEventProgress.CancelCompleted()

        EnableInteraction(True)

    End Sub

    ''' <summary>
    ''' Refreshes Visio VSD files under the Multi-Map root. The inner Try exists so a missing
    ''' directory gets a specific message and the flag is always restored.
    ''' </summary>
    Private Sub mnuRefreshVSDFiles_Click(sender As Object, e As EventArgs) _
    Handles mnuRefreshVSDFiles.Click, _
            tbarImportFromVSDVisio.Click
        EnableInteraction(False)
        Try

            gEventProgress.RaiseDisplayProgressMessage("Refreshing Visio VSD Files", ProcessNavigatorConstants.MessageStatus.trLow)
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive _
                Then gfrmMainMDI.ProcessFileChanges = False
            ' DirectoryNotFoundException is handled here. Any other exception still runs the
            ' Finally below and then reaches the outer Catch.
            Try
                gProcessObjects.RefreshVisioVSDFiles(MultiMapRoot(True), True)
            Catch exDir As System.IO.DirectoryNotFoundException

                ' The first string is the detail shown to the user and the second is the short
                ' heading.
                gEventProgress.RaiseAnticipatedExceptionFromString("The Multi-Map directory cannot be accessed. Ensure it is set correctly before Importing from Visio", "Multi-Map Root Directory Not Found")
            Finally
                If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive _
                    Then gfrmMainMDI.ProcessFileChanges = True
            End Try
            ' Because the inner Catch handles a missing directory, this completion message is
            ' still shown after that error.
            gEventProgress.RaiseDisplayProgressMessage("Completed Refreshing Visio VSD Files", ProcessNavigatorConstants.MessageStatus.trLow)

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("General error when Refreshing Visio VSD Files.", ex)

        End Try

        gEventProgress.CancelCompleted()

        EnableInteraction(True)

    End Sub

    ''' <summary>
    ''' Creates a new clsExport for each request and passes the chosen format through. The callers
    ''' catch any exception it raises.
    ''' </summary>
    Private Sub Export(enumExportFormat As ProcessNavigatorConstants.ExportFormats)
        Dim objExport As clsExport
        objExport = New clsExport
        objExport.Export(enumExportFormat)
    End Sub

    ''' <summary>
    ''' Exports to several Excel files through the shared Export helper. It also handles the
    ''' matching toolbar button.
    ''' </summary>
    Private Sub mnuExcelXML_Click(sender As Object, e As EventArgs) _
    Handles mnuExcelXML.Click, _
            tbarExportToMultipleExcel.Click

        EnableInteraction(False)

        Try
            Export(ProcessNavigatorConstants.ExportFormats.trMultipleExcel)
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("General error when Exporting to Excel Files.", ex)
        End Try

        gEventProgress.CancelCompleted()

        EnableInteraction(True)

    End Sub

    ''' <summary>
    ''' Exports everything to one Excel workbook through clsExportExcelFiles, not through the shared
    ''' Export helper.
    ''' </summary>
    Private Sub mnuSingleExcelXML_Click(sender As Object, e As EventArgs) _
    Handles mnuSingleExcelXML.Click, _
            tbarExportToSingleExcel.Click

        EnableInteraction(False)

        Try

            Dim ExportExcelFiles As New clsExportExcelFiles

            ExportExcelFiles.ExportSingleExcelFile()

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("General error when Exporting to Excel File.", ex)
        End Try

        gEventProgress.CancelCompleted()

        EnableInteraction(True)

    End Sub

    ''' <summary>
    ''' The body is compiled only when COMMANDBARS is not 1. Otherwise the handler does nothing.
    ''' </summary>
    Private Sub mnuActivationStatus_Click(sender As Object, e As EventArgs) Handles mnuActivationStatus.Click

#If COMMANDBARS <> 1 Then

        Dim intfActivation As ActivationManager
        Dim ActivationInfo As ActivationInfo

        intfActivation = New ActivationManager(Common.Activation.trInterface.enumProducts.trAnalystEdition)
        intfActivation.ShowActivationStatus()

        ' The shared Activation is read after the status dialog closes, so any change made in that
        ' dialog affects the check below.
        ActivationInfo = ActivationManager.Activation

        ' Menu options are restricted only when both GoldMaster and CheckServerActivation are
        ' False. VB's And evaluates both properties every time.
        If Not ActivationInfo.GoldMaster And Not ActivationInfo.CheckServerActivation Then
            RestrictMenuOptionsForActivationType(ActivationInfo.ActivationType)
        End If
#End If
    End Sub

    ''' <summary>
    ''' Opens the planning chart wizard when maps are loaded. It passes the file name, year range
    ''' and recurrence option to PlanningChartGenerator.
    ''' </summary>
    Private Sub mnuGeneratePlanningChart_Click(sender As Object, e As EventArgs) _
    Handles mnuGeneratePlanningChart.Click, _
            tbarGeneratePlanningChart.Click
        EnableInteraction(False)
        Try
            If gProcessObjects.Maps.Count > 0 Then

                Dim ifrm As New frmGeneratePlanningChartWizard

                If ifrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim Generator As New PlanningChartGenerator( _
                        ifrm.FileName, ifrm.StartYear, ifrm.EndYear, _
                        ifrm.RecurrenceSameRow)

                    ' GeneratePlanningChart is called with True after the generator is built from
                    ' the wizard's values.
                    Generator.GeneratePlanningChart(True)
                End If

                ' CancelCompleted is called only in the branch where maps are loaded.
                gEventProgress.CancelCompleted()

            Else
                gEventProgress.ReportEvent("There are no process maps loaded. Load at least one map before generating a Planning Chart.", ProcessNavigatorConstants.enumMessageType.trException)
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated exception generating Planning Chart.", ex)
        End Try
        EnableInteraction(True)
    End Sub

    ''' <summary>
    ''' Creates a new Visio process document. It does not call EnableInteraction, so the form stays
    ''' usable while it runs.
    ''' </summary>
    Private Sub mnuNewProcess_Click(sender As Object, e As EventArgs) Handles mnuNewProcess.Click, tbarNewVisioProcess.Click
        Try
            NewVisioProcess()
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An Unanticipated Exception occurred creating a new Visio Process", ex)
        End Try
    End Sub

    Private Sub mnuVisioVSD_Click(sender As Object, e As EventArgs) Handles mnuVisioVSD.Click, tbarExportToVisio.Click

        EnableInteraction(False)

        Try
            Export(ProcessNavigatorConstants.ExportFormats.trVisio)
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("General error when Exporting to Visio VSD Files.", ex)
        End Try

        gEventProgress.CancelCompleted()

        EnableInteraction(True)

    End Sub

    Private Sub lvwMaps_SelectedIndexChanged(sender As Object, e As EventArgs)


    End Sub

    ''' <summary>
    ''' The Excel counterpart of mnuNewProcess_Click, with the same error handling.
    ''' </summary>
    Private Sub mnuNewExcel_Click(sender As Object, e As EventArgs) Handles mnuNewExcel.Click, tbarNewExcelProcess.Click
        Try
            NewExcelProcess()
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An Unanticipated Exception occurred creating a new Excel Process", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the support forum web page. Any failure is reported instead of being thrown to the
    ''' caller.
    ''' </summary>
    Private Sub sbarHelp_Click(sender As Object, e As EventArgs) Handles sbarHelp.Click
        Try
            OpenWebPage(ProcessNavigatorConstants.enumWebPage.trWebSupportForum, True)
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when attempting to open the Process Navigator Forum webpage.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every off-page connector link through clsOpc, with interaction disabled for the
    ''' whole run.
    ''' </summary>
    Private Sub mnuDeleteallOffPageConnectors_Click(sender As Object, e As EventArgs) Handles mnuDeleteallOffPageConnectors.Click
        EnableInteraction(False)
        Try
            Dim opc As clsOpc
            opc = New clsOpc
            opc.DeleteAllOpcLinks()
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when deleting OPCs.", ex)
        End Try
        gEventProgress.CancelCompleted()
        EnableInteraction(True)

    End Sub

    ''' <summary>
    ''' Runs a named task set from the dialog only when it was confirmed and the typed name is not
    ''' empty. The dialog is disposed in Finally.
    ''' </summary>
    Private Sub mnuToolsRunTaskFile_Click(sender As Object, e As EventArgs) Handles mnuToolsRunTaskFile.Click
        EnableInteraction(False)
        Dim ifrm As frmRunTaskSet = New frmRunTaskSet

        Try
            ifrm.ShowDialog()
            If ifrm.blnOK Then
                Dim strTaskSetName As String = ifrm.txtTaskSetName.Text
                If strTaskSetName.Length > 0 Then RunTaskSet(strTaskSetName)
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated Exception running tast set.", ex)
        Finally
            If ifrm IsNot Nothing Then ifrm.Dispose()
        End Try

        EnableInteraction(True)
    End Sub

    ''' <summary>
    ''' Shows the E2E generator wizard modally. All generation happens inside the wizard, after
    ''' which completion is signalled.
    ''' </summary>
    Private Sub mnuGenerateE2E_Click(sender As Object, e As EventArgs) Handles mnuGenerateE2E.Click
        EnableInteraction(False)
        Dim ifrm As New frmE2EGeneratorWizard
        ifrm.ShowDialog()
        ifrm = Nothing
        gEventProgress.CancelCompleted()
        EnableInteraction(True)
    End Sub

    ''' <summary>
    ''' Asks for a target file and generates a single-page model diagram with E2EGenerator. It needs
    ''' at least one loaded map.
    ''' </summary>
    Private Sub mnuGenerateSinglePageModel_Click(sender As Object, e As EventArgs)
        Try
            ' Check maps are present
            If gProcessObjects.Maps.Count > 0 Then
                SaveFileDialog1.Title = "Specify Target File"
                ' The file extension comes from VisioSupport and is used for both the default
                ' extension and the filter.
                SaveFileDialog1.DefaultExt = VisioSupport.GetRegisteredVisioDocExtension(False, "")
                SaveFileDialog1.Filter = "Visio XML Document|*." & VisioSupport.GetRegisteredVisioDocExtension(False, "")
                SaveFileDialog1.OverwritePrompt = True
                SaveFileDialog1.FileName = ""
                ' The clear just above is replaced at once by the remembered path. An empty string
                ' is used if nothing was stored.
                SaveFileDialog1.FileName = CStr(RegistryInterface.ReadValue( _
                    Microsoft.Win32.Registry.CurrentUser, _
                    "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                    "Last Single Page Model Diagram Path", ""))

                If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    If SaveFileDialog1.FileName <> "" Then
                        ' write the filename to the registry
                        RegistryInterface.WriteValue( _
                            Microsoft.Win32.Registry.CurrentUser, _
                            "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                            "Last Single Page Model Diagram Path", _
                             SaveFileDialog1.FileName)

                        ' The chosen file name is set on the generator before
                        ' GenerateE2EDiagram(True) runs.
                        Dim E2EGenerator As New E2EGenerator
                        E2EGenerator.FullPathAndFileName = SaveFileDialog1.FileName
                        If E2EGenerator.FullPathAndFileName <> "" Then
                            E2EGenerator.GenerateE2EDiagram(True)
                        Else
                            mnuGenerateSinglePageModel_Click(sender, e)
                        End If
                    End If
                End If
            Else
                gEventProgress.ReportEvent("Please load at least one map before generating the diagram.", ProcessNavigatorConstants.enumMessageType.trMessage)
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error has occurred generating the model.", ex)
        End Try

        gEventProgress.CancelCompleted()

    End Sub

    ''' <summary>
    ''' Opens the Data Manager creation flow by calling DisplayDM with False.
    ''' </summary>
    Private Sub mnuCreateDataManager_Click(sender As Object, e As EventArgs) Handles mnuCreateDataManager.Click
        DisplayDM(False)

    End Sub

    ''' <summary>
    ''' Recalculates levels through RefreshLevels while ProcessFileChanges is off.
    ''' </summary>
    Private Sub mnuRefreshLevels_Click(sender As Object, e As EventArgs) Handles mnuRefreshLevels.Click
        EnableInteraction(False)
        Dim objLevels As RefreshLevels
        Try
            objLevels = New RefreshLevels
            ProcessFileChanges = False
            objLevels.RefreshLevels()
            ' The flag should be set to True explicitly
            ProcessFileChanges = True
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error has occurred refreshing levels.", ex)
        End Try
        EnableInteraction(True)
    End Sub


    ''' <summary>
    ''' Shows the shared configuration form modally, owned by the MDI form.
    ''' </summary>
    Private Sub mnuMappingOptions_Click(sender As Object, e As EventArgs) Handles mnuMappingOptions.Click, tbarMappingOptions.Click

        Try
            gfrmConfigure.ShowDialog(gfrmMainMDI)
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error has occurred setting Mapping Options.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Synchronises a chosen Data Manager workbook. The dialog opens in the folder last saved under
    ''' the single-Excel export registry value.
    ''' </summary>
    Private Sub MenuItem8_Click(sender As Object, e As EventArgs) Handles MenuItem8.Click
        EnableInteraction(False)

        ' Open Excel File
        Dim dlgOpenExcel As New OpenFileDialog()
        With (dlgOpenExcel)
            .Title = "Specify Excel File"
            .DefaultExt = ""
            .Filter = "Microsoft Excel 2007/2010 xlsx|*.xlsx|Microsoft Excel 2003 xls|*.xls"
            .FileName = ""

            Dim strLastExportExcelFilePath As String
            Dim strLastExportToSingleExcelFolder As String

            ' When no folder has been stored yet, GetDefaultExcelFolder supplies the starting
            ' directory.
            strLastExportToSingleExcelFolder = CStr(RegistryInterface.ReadValue( _
                Microsoft.Win32.Registry.CurrentUser, _
                "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                "Last Export To Single Excel Path", GetDefaultExcelFolder))

            strLastExportExcelFilePath = strLastExportToSingleExcelFolder
            dlgOpenExcel.InitialDirectory = strLastExportExcelFilePath

            If .ShowDialog(gfrmMainMDI) = Windows.Forms.DialogResult.OK Then
                Dim objRollback As New clsRollback
                Dim dmObject = New DataManager(.FileName)
                ' The rollback session is opened before Synchronise and closed after it, so the
                ' synchronise changes fall inside one session.
                objRollback.InitiateRollbackSession("Synchronise")
                dmObject.Synchronise()
                ' After a successful synchronise, only the folder part of the chosen file is
                ' saved, so the next dialog opens in that folder.
                objRollback.TerminateRollbackSession()
                ' Update the last open excel file path in the registry
                RegistryInterface.WriteValue( _
                    Microsoft.Win32.Registry.CurrentUser, _
                    "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                    "Last Export To Single Excel Path", _
                     FileSupport.GetPath(.FileName))
            End If
        End With
        EnableInteraction(True)

    End Sub

    ''' <summary>
    ''' Loads a Data Manager workbook into frmDataManager for editing. If the user confirms, it
    ''' rewrites the workbook's files, folders, properties and sync settings and then synchronises.
    ''' </summary>
    Private Sub mnuEditDataManager_Click(sender As Object, e As EventArgs) Handles mnuEditDataManager.Click
        Dim objForm As frmDataManager
        Dim blnEditOK As Boolean
        Dim objDM As DataManager
        Dim ColNewProperties As ObjectModel.Collection(Of String)

        EnableInteraction(False)

        Dim dlgOpenDataManager As New OpenFileDialog()
        With (dlgOpenDataManager)
            .Title = "Select the Data Manager File"
            .DefaultExt = ""
            .Filter = "Microsoft Excel 2007/2010 xlsx|*.xlsx|Microsoft Excel 2003 xls|*.xls"
            .FileName = ""

            Dim strLastExportExcelFilePath As String
            Dim strLastExportToSingleExcelFolder As String

            ' Reads the same remembered folder that MenuItem8_Click writes. This handler never
            ' updates that value.
            strLastExportToSingleExcelFolder = CStr(RegistryInterface.ReadValue( _
                Microsoft.Win32.Registry.CurrentUser, _
                "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", _
                "Last Export To Single Excel Path", GetDefaultExcelFolder))

            strLastExportExcelFilePath = strLastExportToSingleExcelFolder
            dlgOpenDataManager.InitialDirectory = strLastExportExcelFilePath

            If .ShowDialog(gfrmMainMDI) = Windows.Forms.DialogResult.OK Then
                objForm = New frmDataManager

                blnEditOK = True
                Try
                    ' Any exception while loading the file is shown as "not a valid Data Manager
                    ' file", and the edit dialog is skipped.
                    blnEditOK = objForm.Edit(.FileName)
                Catch ex As Exception
                    gEventProgress.ReportEvent("This is not a valid Data Manager file.")
                    blnEditOK = False
                End Try

                If blnEditOK Then
                    objForm.ShowDialog(Me)
                    ' The workbook is changed only if the form's bolOK is set after the dialog
                    ' closes.
                    If objForm.bolOK Then
                        objDM = New DataManager(.FileName)
                        objDM.Edit()
                        'need to delete properties, and add new properties. This ensures that deleted properties are removed
                        'before adding new properties.
                        objDM.ChosenFiles = objForm.ChosenFoldersAndFiles(False, True)
                        ' The Boolean arguments choose between returning folders (True, False) and
                        ' files (False, True).
                        objDM.ChosenFolders = objForm.ChosenFoldersAndFiles(True, False)
                        'remove properties from list of new properties
                        ColNewProperties = New ObjectModel.Collection(Of String)
                        ' Collects properties the workbook already held that the form did not
                        ' choose. For example, if the workbook has A and B and the form chose B
                        ' and C, this collection holds only A.
                        For Each strProp As String In objDM.ChosenProperties
                            If objForm.ChosenProperties.Contains(strProp) = False Then
                                ColNewProperties.Add(strProp)
                            End If
                        Next
                        ' The difference is computed before ClearProperties is called. In the
                        ' example, B and C are then added with False and A with True.
                        objDM.ClearProperties()

                        For Each strCP As String In objForm.ChosenProperties
                            objDM.AddObject(strCP, False)
                        Next
                        For Each newProp As String In ColNewProperties
                            objDM.AddObject(newProp, True)
                        Next
                        ' The level, scope, filter, conflict, direction and base-file settings are
                        ' copied straight from the form.
                        objDM.LevelScope = objForm.LevelScope
                        objDM.ChosenLevels = objForm.ChosenLevels
                        objDM.EndToEndOnly = objForm.EndToEndOnly
                        objDM.ExternalOnly = objForm.ExternalOnly
                        objDM.InternalOnly = objForm.InternalOnly
                        objDM.SpecificProperties = objForm.SpecificProperties
                        objDM.SyncConflict = objForm.SyncConflict
                        objDM.SyncDirection = objForm.SyncDirection
                        objDM.BaseFile = objForm.BaseFile

                        Try
                            ' Settings are written before Synchronise runs. A failure in either
                            ' step is reported as an anticipated exception carrying the
                            ' exception's message.
                            objDM.SettingsWrite()
                            objDM.Synchronise()
                        Catch ex As Exception
                            gEventProgress.RaiseAnticipatedExceptionFromString("Failure Editing", ex.Message)
                        Finally

                        End Try
                        frmDataManager.Close()
                        frmDataManager = Nothing
                    End If
                End If
            End If
        End With


        ' Interaction is re-enabled on every path out of the With block, including a cancelled
        ' file dialog.
        EnableInteraction(True)
    End Sub
End Class
