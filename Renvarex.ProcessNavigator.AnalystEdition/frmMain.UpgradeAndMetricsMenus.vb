' Menu handlers on the main form. They upgrade Visio 2003-2010 maps and templates to the Visio
' 2013-2016 macro-enabled formats, build a Data Manager Excel workbook, process files that have
' gone from disk, and run simulation reports. The long-running handlers share one pattern:
' EnableInteraction(False) at the start, gfrmMainMDI.ProcessFileChanges switched off during the
' work, and both set back at the end. Progress goes through gEventProgress as a begin, increment
' and end sequence. After a Visio-based conversion, Visio is closed again only if it was not
' already running when the handler started. The comparison report changes MultiMapRoot(True) for
' each subfolder in turn and sets it back before merging the results.
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Text
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.AnalystEdition.frmVisio2013Upgrade
Imports Renvarex.Publication.Progress
Imports Renvarex.ProcessNavigator.MappingEdition.Forms
Imports Renvarex.Infrastructure
Imports System.Web.HttpUtility
Imports Renvarex.ProcessNavigator.Common.Activation
Imports System.Drawing
Imports System.ServiceProcess
Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.Configuration.Install
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.DrillDown
Imports System.Collections.Generic
Imports System.Linq
Imports Renvarex.DataAccess
Imports mdlMain
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.Common.Helper.FileSupport
Imports Renvarex.DataAccess.ProcessObjectsMappingEditionExtraAdjacentProperties
Imports Renvarex.ProcessNavigator.AnalystEdition.AssemblyConstants
Imports Renvarex.DataAccess.frmExcelImport
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.DataAccess.ProcessObjectsBase
Imports params = Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport.CommandLineParameters

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "   Member Variables"


#End Region

#Region "   Event Handlers"

#Region "       Form-specific Event Handlers"

    ''' <summary>
    ''' Converts the VDX maps chosen in the upgrade dialog to VSDM and can archive the old files. It
    ''' then rewrites hyperlinks across the whole multi-map so links to the converted VDX files
    ''' point at their VSDM replacements.
    ''' </summary>
    Private Sub mnuVSDMUpgrade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVSDMUpgrade.Click
        Const strVDX As String = "VDX"
        Const strVSDM As String = "VSDM"
        Try
            EnableInteraction(False)

            ' File-change processing is suspended while this handler loads, writes and moves
            ' files, and the outer Finally turns it back on. In non-user-interactive Windows mode
            ' it is left alone at both points.
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = False
            ' The load status is snapshotted before every map is force-loaded for the approval
            ' check, and the inner Finally restores it. The user's loaded set therefore comes back
            ' even if loading throws.
            Dim encSnapshot = gfrmMainMDI.SnapshotLoadedFiles
            Dim UndergoingApproval As New Collection(Of String)
            Try
                ' Maps with an unexpected file extension are loaded too, so UndergoingApproval is
                ' checked for every map under the root.
                gfrmMainMDI.CheckAndAddAllMaps("", "", ProcessObjectsLoadOptions.LoadIncorrectFileExtension Or ProcessObjectsLoadOptions.LoadMaps)
                For Each m As Map In gProcessObjects.Maps
                    If m.UndergoingApproval Then UndergoingApproval.Add(m.FullPathAndFileName)
                Next
            Finally
                gfrmMainMDI.RevertLoadStatusToSnapshot(encSnapshot)
            End Try

            ' One map pending approval blocks the whole upgrade. All such paths are listed, and
            ' the Return still passes through the outer Finally.
            If UndergoingApproval.Count > 0 Then
                Dim strb As New StringBuilder
                With strb
                    .AppendLine("One or more maps are pending approval and cannot be changed. Ensure that no maps in the multi-map root are pending approval before trying again.")
                    .AppendLine("The maps pending approval are:-")
                    For Each m In UndergoingApproval
                        .AppendLine(m)
                    Next
                End With
                gEventProgress.RaiseAnticipatedExceptionFromString("Could not start the Visio 2013-2016 upgrade process", strb.ToString)
                Return
            End If

            ' Holds the VDX files that were actually converted. The hyperlink pass below rewrites
            ' links only for these, and an empty list skips that pass entirely.
            Dim lst As New List(Of String)
            ' Only list rows whose file name ends in ".vdx" are offered, compared
            ' case-insensitively because both sides are lowercased. For example "Order.VDX" is
            ' offered and "Order.vsdm" is not.
            Using frm = New frmVisio2013Upgrade(lvwMaps.
                Items.AsEnumerable(Of ListViewItem).
                Where(Function(lvi) CreateFileNameFromListView(lvi).ToLower.EndsWith("." & strVDX.ToLower)).
                Select(Function(lvi) New MapForList With {.FullPathAndFileName = CreateFileNameFromListView(lvi), .Name = lvi.SubItems(enumMapsListColumn.trFileName).Text, .Path = lvi.SubItems(enumMapsListColumn.trFileLocation).Text}).ToArray)
                ' Cancelling or choosing nothing ends the handler with no message. Using disposes
                ' the dialog and the outer Finally restores state.
                If frm.ShowDialog <> DialogResult.OK OrElse frm.MapsToUpgrade.Count <= 0 Then Return

                ' The progress total equals the number of selected maps. Each loop pass increments
                ' once, whether that map was upgraded or skipped.
                gEventProgress.RaiseProgressBegin("Upgrading maps to Visio 2013-2016 " & strVSDM, frm.MapsToUpgrade.Count, Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium, True)

                ' Remembered so Visio is closed at the end only if it was not running before. In
                ' unattended and non-interactive modes its presence is also reported.
                Dim bolWasRunning As Boolean = gProcessObjects.IsVisioRunning
                Select Case ProcessNavigatorSupport.RunMode
                    Case ProcessNavigatorConstants.enumRunMode.trUnattended, ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive
                        If bolWasRunning Then
                            gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIDCmdLineHTMLVisioOpen))
                        Else
                            gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIDCmdLineHTMLVisioNotFound))
                        End If
                    Case ProcessNavigatorConstants.enumRunMode.trNormal
                        'Nothing.
                    Case Else
                        'Nothing.
                End Select


                For Each VDXFileName In frm.MapsToUpgrade
                    gEventProgress.RaiseDisplayProgressMessage("Processing '" & VDXFileName & "'", Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)
                    ' For example "C:\Root\A\Order.vdx" becomes "C:\Root\A\Order.vsdm".
                    Dim strVSDMFileName = IO.Path.ChangeExtension(VDXFileName, strVSDM.ToLower)

                    ' A map is upgraded when no VSDM exists, when the mode is Always, or when the
                    ' mode is Newer and the VDX was modified later than the VSDM. For example, an
                    ' existing VSDM under Newer is replaced only if the VDX is newer; otherwise
                    ' the map is skipped and reported.
                    If Not (FileExists(strVSDMFileName) AndAlso frm.OverwriteExistingVSDM <> VSDMUpgradeOverwrite.Always) OrElse
                        (frm.OverwriteExistingVSDM = VSDMUpgradeOverwrite.Newer AndAlso
                         GetFileDateModified(VDXFileName) > GetFileDateModified(strVSDMFileName)) Then
                        Dim strVSDM2003 As String = Nothing


                        ' The file is opened read-only, and the solution XML is copied to a string
                        ' before Using releases the file.
                        Using objVisioFileInterface As DataDiagramVisioFileInterface = VisioFileInterface.GetVisioFileInterface(VDXFileName, IO.FileAccess.Read, False)
                            strVSDM2003 = objVisioFileInterface.SolutionXmlElement.OuterXml
                        End Using

                        ' A plain text replace removes every occurrence of the Visio 2003 core
                        ' default-namespace attribute from the captured XML.
                        strVSDM2003 = strVSDM2003.Replace(" xmlns=""http://schemas.microsoft.com/visio/2003/core""", "")

                        ' Both names are lowercased and the replace is case-sensitive. So
                        ' "order.vdx" in the XML becomes "order.vsdm", but "Order.VDX" is left
                        ' unchanged.
                        Dim strOldFileName = GetFileName(VDXFileName).ToLower
                        Dim strNewFileName = GetFileName(strVSDMFileName).ToLower

                        strVSDM2003 = strVSDM2003.Replace(strOldFileName, strNewFileName)


                        gEventProgress.RaiseDisplayProgressMessage(String.Format("Creating '{0}'", strVSDMFileName), Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)
                        gProcessObjects.SaveAsWithSolutionXML(VDXFileName, strVSDMFileName, strVSDM2003, True)

                        If frm.ArchiveVDXFiles Then
                            ' The archive keeps the map's position under the multi-map root by
                            ' cutting the root's length off the front of the path. With root
                            ' "C:\Root" and file "C:\Root\A\Order.vdx", the remainder
                            ' "\A\Order.vdx" is joined onto the archive folder.
                            Dim strArchivedFileName = PathConcat(frm.ArchiveVDXFilesFolder, VDXFileName.Substring(MultiMapRoot(True).Length))

                            gEventProgress.RaiseDisplayProgressMessage(String.Format("Archiving '{0}' to '{1}'", VDXFileName, strArchivedFileName), Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)
                            ' A failed archive is reported but does not stop the loop. The map
                            ' still counts as upgraded, because its VSDM has already been written.
                            Try
                                CreatePath(GetPath(strArchivedFileName))

                                MoveFile(VDXFileName, strArchivedFileName)
                            Catch ex As Exception
                                gEventProgress.RaiseAnticipatedExceptionFromString(String.Format("'{0}' was not archived due to an exception.", VDXFileName),
                                                                                   String.Format("The VDX file will need to be archived manually.{0}The exception was:-{0}{1}", Environment.NewLine, ex.ToString))
                            End Try
                        End If
                        ' Added whether or not archiving succeeded, so hyperlinks to this VDX are
                        ' still redirected.
                        lst.Add(VDXFileName)
                    Else
                        gEventProgress.RaiseAnticipatedExceptionFromString(String.Format("'{0}' was not upgraded", VDXFileName), String.Format("This is because '{0}' already exists.", strVSDMFileName))
                    End If
                    gEventProgress.RaiseProgressIncrement(String.Format("Processed '{0}'", VDXFileName), Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
                Next

                ' Visio is closed only when this handler found it not running. Closing is
                ' announced only in unattended mode.
                If Not bolWasRunning Then
                    If ProcessNavigatorSupport.RunMode = Common.Helper.ProcessNavigatorConstants.enumRunMode.trUnattended Then
                        gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIDCmdLineHTMLVisioClosing))
                    End If
                    gProcessObjects.CloseVisio()
                End If

                'Process the hyperlinks in each map to replace the links to VDX with links to VSDM

                If lst.Count > 0 Then
                    ' Every .vdx and .vsdm file under the root is visited, searching all
                    ' subdirectories. Maps that were not upgraded are included, so any remaining
                    ' map has its links to upgraded files rewritten.
                    Dim di As New DirectoryInfo(MultiMapRoot(True))
                    di.Refresh()
                    Dim MapFiles As New List(Of String)
                    ' Extensions match in any letter case, as on Windows.
                    Dim fiMapFiles As FileInfo() = di.GetFiles("*", SearchOption.AllDirectories)
                    ' Extensions are matched with OrdinalIgnoreCase, so ".VDX" and ".vdx" are both
                    ' collected.
                    MapFiles.AddRange(fiMapFiles.Where(Function(fi) fi.Name.EndsWith(".vdx", StringComparison.OrdinalIgnoreCase)).Select(Function(fi) fi.FullName))
                    MapFiles.AddRange(fiMapFiles.Where(Function(fi) fi.Name.EndsWith(".vsdm", StringComparison.OrdinalIgnoreCase)).Select(Function(fi) fi.FullName))

                    ' Sorting makes the hyperlink pass run in path order.
                    MapFiles.Sort()

                    ' The upgrade progress run ends here, and a second run starts that is sized to
                    ' the number of map files found.
                    gEventProgress.RaiseProgressEnd("", Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium, False)
                    gEventProgress.RaiseProgressBegin("Updating hyperlinks across entire Multi-map", MapFiles.Count, Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium, True)
                    For Each strMapFileName In MapFiles
                        Try
                            ' Each map is opened read-write, given one update per converted VDX,
                            ' and saved once. An IOException on one map goes to
                            ' ProcessLockedFileException and the loop carries on. Any other
                            ' exception escapes to the outer Catch and stops the remaining maps.
                            Using objVisioFileInterface As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(strMapFileName, IO.FileAccess.ReadWrite, False)
                                Dim objLThelper As New LoadTimeProcessingInterface(objVisioFileInterface)
                                For Each strVDXOldFullPathAndFileName In lst
                                    ' The link is worked out relative to the map being edited, so
                                    ' relative hyperlinks stored in that map can be matched
                                    ' alongside the full path.
                                    Dim strVDXOldRelativePathAndFileName = GetRelativePath(strMapFileName, strVDXOldFullPathAndFileName, Nothing)
                                    objLThelper.AddUpdateToVSDMHyperlink(strVDXOldRelativePathAndFileName, strVDXOldFullPathAndFileName)
                                Next
                                objLThelper.Save(objVisioFileInterface)
                            End Using
                            gEventProgress.RaiseProgressIncrement(String.Format("Hyperlinks updated in '{0}'", strMapFileName), Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
                        Catch ex As IOException
                            ProcessLockedFileException(strMapFileName, enumAEFunctionality.trReplaceHyperlink, ex)
                        End Try
                    Next
                End If

                ' Rebuilds the list so the new VSDM files appear and archived VDX files are gone.
                RefreshMapsList()


                gEventProgress.RaiseProgressEnd("Completed upgrading maps to Visio 2013-2016 " & strVSDM, Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium, False)


            End Using

        Catch ex As Exception
            ' Any failure not caught above ends the run. The Finally restores file-change
            ' processing, signals CancelCompleted and re-enables interaction.
            gEventProgress.RaiseUnanticipatedException("General error while upgrading maps to Visio 2013-2016 VSDM.", ex)
        Finally
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = True
            gEventProgress.CancelCompleted()
            EnableInteraction(True)
        End Try

    End Sub

    ''' <summary>
    ''' Upgrades one user-chosen VTX template to VSTM in the same way as the map upgrade, with the
    ''' same Visio start and close handling. There is no archive step and no hyperlink pass.
    ''' </summary>
    Private Sub mnuVSTMUpgrade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVSTMUpgrade.Click
        Const strVTX As String = "VTX"
        Const strVSTM As String = "VSTM"
        OpenFileDialog1.Title = "Specify Template to upgrade"
        OpenFileDialog1.DefaultExt = strVTX.ToLower
        OpenFileDialog1.Filter = "Visio 2003-1010 Template|*." & strVTX.ToLower
        OpenFileDialog1.FileName = ""
        ' A cancelled dialog or an empty file name is reported as a cancellation before
        ' interaction is disabled, so nothing needs restoring.
        If OpenFileDialog1.ShowDialog(Me) <> Windows.Forms.DialogResult.OK OrElse
            String.IsNullOrEmpty(OpenFileDialog1.FileName) Then
            gEventProgress.RaiseDisplayProgressMessage("Upgrade template to Visio 2013-2016 VSTM cancelled.", Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)
            Return
        End If
        ' A failure is reported and ends the progress; the Finally restores interaction and
        ' file-change processing.
        Try
            EnableInteraction(False)


            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = False

            ' The progress total is 1 because only one template is converted.
            gEventProgress.RaiseProgressBegin("Upgrading template to Visio 2013-2016 " & strVSTM, 1, Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium, True)

            Dim bolWasRunning As Boolean = gProcessObjects.IsVisioRunning
            Select Case ProcessNavigatorSupport.RunMode
                Case ProcessNavigatorConstants.enumRunMode.trUnattended, ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive
                    If bolWasRunning Then
                        gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIDCmdLineHTMLVisioOpen))
                    Else
                        gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIDCmdLineHTMLVisioNotFound))
                    End If
                Case ProcessNavigatorConstants.enumRunMode.trNormal
                    'Nothing.
            Case Else
                'Nothing.
            End Select

            Dim VDXFileName = OpenFileDialog1.FileName
            gEventProgress.RaiseDisplayProgressMessage("Processing '" & VDXFileName & "'", Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)
            ' For example "C:\T\Base.vtx" becomes "C:\T\Base.vstm".
            Dim strCurrentVisio2007FileName = IO.Path.ChangeExtension(VDXFileName, strVSTM.ToLower)

            Dim strVSTM2003 As String = Nothing


            Using objVisioFileInterface As DataDiagramVisioFileInterface = VisioFileInterface.GetVisioFileInterface(VDXFileName, IO.FileAccess.Read, False)
                strVSTM2003 = objVisioFileInterface.SolutionXmlElement.OuterXml
            End Using

            strVSTM2003 = strVSTM2003.Replace(" xmlns=""http://schemas.microsoft.com/visio/2003/core""", "")


            Dim strOldFileName = GetFileName(VDXFileName).ToLower
            Dim strNewFileName = GetFileName(strCurrentVisio2007FileName).ToLower

            ' The same lowercase, case-sensitive name replacement is used as for maps.
            strVSTM2003 = strVSTM2003.Replace(strOldFileName, strNewFileName)


            gEventProgress.RaiseDisplayProgressMessage(String.Format("Creating '{0}'", strCurrentVisio2007FileName), Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)
            gProcessObjects.SaveAsWithSolutionXML(VDXFileName, strCurrentVisio2007FileName, strVSTM2003, True)

            gEventProgress.RaiseProgressIncrement(String.Format("Processed '{0}'", VDXFileName), Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)


            ' As with maps, Visio is closed only if it was not running before the conversion
            ' started.
            If Not bolWasRunning Then
                If ProcessNavigatorSupport.RunMode = Common.Helper.ProcessNavigatorConstants.enumRunMode.trUnattended Then
                    gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIDCmdLineHTMLVisioClosing))
                End If
                gProcessObjects.CloseVisio()
            End If

            gEventProgress.RaiseProgressEnd("Completed upgrading template to Visio 2013-2016 " & strVSTM, Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium, False)
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("General error while upgrading template to Visio 2013-2016 VSTM.", ex)
            gEventProgress.RaiseProgressEnd("", Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium, True)
        Finally
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = True
            EnableInteraction(True)

        End Try

    End Sub

    ''' <summary>
    ''' Both Mapping Edition items are made visible every time the context menu opens.
    ''' </summary>
    Private Sub cmMapScope_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmMapScope.Popup
        mnuEditInMappingEdition.Visible = True
        mnuPrintInMappingEdition.Visible = True
    End Sub

    Private Sub mnuEndToEndCreate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DisplayDM(True)
    End Sub

    ''' <summary>
    ''' Asks for the target Excel file first and shows the Data Manager form only if that dialog
    ''' returns OK. The form's choices are copied onto a DataManager, which builds the workbook.
    ''' </summary>
    Private Sub DisplayDM(ByVal bolE2EP As Boolean)
        EnableInteraction(False)
        Try
            Dim Create As New SaveFileDialog

            Create.Title = "Specify the Data Manager Excel File"
            Create.DefaultExt = ""
            Create.Filter = "Microsoft Excel 2007/2010 xlsx|*.xlsx|Microsoft Excel 2003 xls|*.xls"
            Create.OverwritePrompt = True
            Create.FileName = ""

            ' The dialog starts in the folder last used for this export, read from the current
            ' user's registry. If no value is stored it falls back to GetDefaultExcelFolder.
            Dim strInitialDirectory As String = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Export To Single Excel Path", GetDefaultExcelFolder))
            Create.InitialDirectory = strInitialDirectory
            If Create.ShowDialog(gfrmMainMDI) = Windows.Forms.DialogResult.OK Then
                Dim frmDM As New frmDataManager

                frmDM.Create()
                frmDM.ShowDialog(Me)

                ' bolOK is checked after the modal form closes. Any other result abandons the
                ' export with nothing written.
                If frmDM.bolOK Then
                    Dim objDM = New DataManager(Create.FileName)
                    ' The same call is made with its flags swapped: (False, True) gives the chosen
                    ' files and (True, False) gives the chosen folders.
                    objDM.ChosenFiles = frmDM.ChosenFoldersAndFiles(False, True)
                    objDM.ChosenFolders = frmDM.ChosenFoldersAndFiles(True, False)
                    For Each strProperty In frmDM.ChosenProperties()
                        objDM.AddObject(strProperty, False)
                    Next

                    objDM.LevelScope = frmDM.LevelScope
                    objDM.ChosenLevels = frmDM.ChosenLevels
                    objDM.EndToEndOnly = frmDM.EndToEndOnly
                    objDM.ExternalOnly = frmDM.ExternalOnly
                    objDM.InternalOnly = frmDM.InternalOnly
                    objDM.SpecificProperties = frmDM.SpecificProperties
                    objDM.SyncConflict = frmDM.SyncConflict
                    objDM.SyncDirection = frmDM.SyncDirection
                    objDM.BaseFile = frmDM.BaseFile
                    ' The folder is saved before the workbook is built, so it is remembered even
                    ' if creation fails.
                    RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Export To Single Excel Path", GetPath(Create.FileName))

                    Try
                        ' Any existing file is deleted first, since the save dialog already asked
                        ' before overwriting. A failed delete is ignored and creation is tried
                        ' anyway.
                        IO.File.Delete(Create.FileName)
                    Catch ex As Exception
                        'Nothing.
                    End Try
                    Try

                        objDM.Create(True)
                    Catch ex As Exception
                        ' A creation failure shows only the exception message, as an anticipated
                        ' error.
                        gEventProgress.RaiseAnticipatedExceptionFromString("Failure Synchronising", ex.Message)
                    End Try

                    frmDataManager.Close()
                    frmDataManager = Nothing
                End If

            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An unexpected error occurred creating the Data Manager", ex)
        End Try
        ' Reached on every path, because both the outer and inner exceptions are caught above.
        EnableInteraction(True)

    End Sub


    ''' <summary>
    ''' Each path queued in m_FileDeleteCache that no longer exists is removed from the process
    ''' objects and from the map list. Paths that still exist are dropped from the cache without any
    ''' action.
    ''' </summary>
    Private Sub timFileDelete_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timFileDelete.Tick
        Try
            For Each strFileName In m_FileDeleteCache
                Dim fiFileInfo = New FileInfo(strFileName)
                If Not fiFileInfo.Exists Then
                    gEventProgress.RaiseDisplayProgressMessage(strFileName & " has been deleted from disk.", Common.Helper.ProcessNavigatorConstants.MessageStatus.trMedium)
                    gProcessObjects.ProcessObjectsDeleteVDX(strFileName)
                    gfrmMainMDI.DeleteMapListItem(strFileName)
                End If
            Next
            ' The cache is cleared and the timer stopped only after the whole loop completes. If
            ' anything throws first, both stay as they are, so the next tick goes over the same
            ' paths again.
            m_FileDeleteCache.Clear()
            timFileDelete.Stop()

        Catch ex As Exception
            'Nothing.
        End Try
    End Sub

    ''' <summary>
    ''' Runs the simulation over the loaded maps. If none are loaded, every list row is selected and
    ''' checked first, so the simulation has maps to work on.
    ''' </summary>
    Private Sub mnuPMPSR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPMPSR.Click

        EnableInteraction(False)

        If gProcessObjects.Maps.Count = 0 Then
            mblnUserTrigger = True
            ListViewSelectAndCheckAll(lvwMaps, True)
        End If

        'Do the simulations
        Dim sim1 As New SimulateAndAggregate
        Try
            ' File-change processing is off while the simulation runs and is turned back on in
            ' both the success and the failure path.
            ProcessFileChanges = False
            sim1.SimEntryPoint(False)

            Dim colMaps As New Collection(Of Map)
            For Each objMap As Map In gProcessObjects.Maps
                colMaps.Add(objMap)
            Next

            ProcessFileChanges = True

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated Exception in Simulation", ex)
            ProcessFileChanges = True

        End Try
        EnableInteraction(True)


    End Sub

    ''' <summary>
    ''' Treats each immediate subfolder of the multi-map root as its own multi-map. For each one it
    ''' loads the maps and simulates them without producing a report or writing to maps, then merges
    ''' all the results into one comparison report.
    ''' </summary>
    Private Sub mnuPMPCR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPMPCR.Click

        EnableInteraction(False)

        ' The original root is kept so it can be put back at the end, after the loop has changed
        ' it for each subfolder.
        Dim MMR As String = MultiMapRoot(True)
        Dim colSimulators As New Collection(Of SimulateAndAggregate)
        'Create a collection to hold all sims.
        Dim d As New DirectoryInfo(MultiMapRoot(True))
        ' Only direct subfolders are visited. Maps stored directly in the root are not simulated.
        Dim arrSubFolders() As DirectoryInfo = d.GetDirectories

        ProcessFileChanges = False
        ' Every row is unchecked and the load status synced before switching roots, so no maps
        ' from the root stay loaded into the first subfolder's run.
        ListViewSelectAndCheckAll(lvwMaps, False)
        SyncLoadStatusWithCheckStatus()

        'For each Folder
        For Each diSubFolder In arrSubFolders

            Try
                'Load Maps based on folder
                MultiMapRoot(True) = diSubFolder.FullName
                InitialiseMapsList()
                LoadDocuments()

                'Sim on Folder
                Dim sim2 As New SimulateAndAggregate
                sim2.CreatePSR = False
                sim2.WriteToMaps = False
                sim2.SimEntryPoint(False)

                'Add Sim to collection
                colSimulators.Add(sim2)
            Catch ex As Exception
                ' A folder whose maps cannot be loaded or whose simulation fails is reported and
                ' left out of the comparison, and the remaining folders still run.
                gEventProgress.RaiseUnanticipatedException("Unanticipated Exception in As-Is to To-Be Comparison", ex)
            End Try


        Next

        'Merge all into a single PCR Object
        MultiMapRoot(True) = MMR
        ' With the root restored, the list is rebuilt and unchecked so the loaded state no longer
        ' holds the last subfolder's maps.
        InitialiseMapsList()
        ListViewSelectAndCheckAll(lvwMaps, False)
        SyncLoadStatusWithCheckStatus()
        Dim sim As New SimulateAndAggregate
        ' Only subfolders whose load and simulation succeeded reach this merge.
        sim.SimReportPCR(colSimulators)

        ProcessFileChanges = True
        EnableInteraction(True)

    End Sub

#End Region

#End Region

End Class
