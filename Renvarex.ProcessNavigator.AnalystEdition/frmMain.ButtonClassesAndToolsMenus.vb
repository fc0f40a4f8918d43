' Provides the main form's picture-based toolbar buttons and sidebar toggle buttons, and handles a
' group of menu commands that act on the documents loaded in gProcessObjects. PNToolBarButton
' stacks four picture boxes in one panel and shows its state by which box is in front.
' PNSideBarButton swaps a Button's image between a normal and a depressed bitmap, and stays
' depressed while selected. Most menu handlers follow one order: disable interaction, turn off
' ProcessFileChanges while many files change, do the work inside Try blocks that report failures
' through gEventProgress, then restore both. The rest write default XML settings to a file, unlock
' maps, re-attach stencils or enable files.
Imports System.Diagnostics
Imports System.Xml
Imports System.IO
Imports System.IO.Compression
Imports System.Threading.Thread
Imports VB = Microsoft.VisualBasic
Imports System.Collections.ObjectModel
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.DrillDown
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Instance Variables "

#End Region

    ''' <summary>
    ''' The four picture boxes sit in one panel, and only the one in front can be seen. Each state
    ''' change is therefore just a BringToFront call, with no image loading.
    ''' </summary>
    Private Class PNToolBarButton
        Private mpnlContainer As Panel
        ''' <summary>
        ''' Only the normal and mouse-over images raise events. When the disabled image is in front
        ''' it receives the mouse instead, so a disabled button never shows hover and never raises
        ''' Click.
        ''' </summary>
        Private WithEvents mimgNormalImage As PictureBox
        Private WithEvents mimgMouseOverImage As PictureBox
        Private mimgClickedImage As PictureBox
        Private mimgDisabledImage As PictureBox

        ''' <summary>
        ''' Only the Disabled setter changes this flag. Nothing else in the class reads it, so the
        ''' disabled image being in front is what actually blocks input.
        ''' </summary>
        Private mblnDisabled As Boolean

        Friend Event Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Friend Sub New(ByVal pnlContainer As Panel, ByVal imgNormalImage As PictureBox, ByVal imgMouseOverImage As PictureBox, ByVal imgClickedImage As PictureBox,
                       ByVal imgDisabledImage As PictureBox, ByVal objToolTip As ToolTip, ByVal strTooltip As String)
            mpnlContainer = pnlContainer
            mimgNormalImage = imgNormalImage
            mimgMouseOverImage = imgMouseOverImage
            mimgClickedImage = imgClickedImage
            mimgDisabledImage = imgDisabledImage
            ' The tooltip goes on the mouse-over image because MouseEnter on the normal image
            ' brings the mouse-over image forward at once. The disabled image is the one under the
            ' pointer while disabled.
            objToolTip.SetToolTip(mimgMouseOverImage, strTooltip)
            objToolTip.SetToolTip(mimgDisabledImage, strTooltip)
        End Sub

        ''' <summary>
        ''' Top, Left and Visible all pass through to the container panel, so moving or hiding the
        ''' button moves or hides all four images together.
        ''' </summary>
        Friend Property Top() As Integer
            Get
                Return mpnlContainer.Top
            End Get
            Set(ByVal Value As Integer)
                mpnlContainer.Top = Value
            End Set
        End Property

        Friend Property Left() As Integer
            Get
                Return mpnlContainer.Left
            End Get
            Set(ByVal Value As Integer)
                mpnlContainer.Left = Value
            End Set
        End Property

        Friend Property Visible() As Boolean
            Get
                Return mpnlContainer.Visible
            End Get
            Set(ByVal Value As Boolean)
                mpnlContainer.Visible = Value
            End Set
        End Property

        Friend Property Disabled() As Boolean
            Get
                Return mblnDisabled
            End Get
            Set(ByVal Value As Boolean)
                mblnDisabled = Value
                ' Re-enabling brings the normal image forward even if the pointer is already over
                ' the button. Hover is shown again only on the next MouseEnter.
                If mblnDisabled Then
                    mimgDisabledImage.BringToFront()
                Else
                    mimgNormalImage.BringToFront()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Hover is tracked across two controls. Enter is caught on the normal image and Leave on
        ''' the mouse-over image, because after entering, the mouse-over image is the one under the
        ''' pointer.
        ''' </summary>
        Private Sub mimgNormalImage_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mimgNormalImage.MouseEnter
            mimgMouseOverImage.BringToFront()
        End Sub
        Private Sub mimgMouseOverImage_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mimgMouseOverImage.MouseLeave
            mimgNormalImage.BringToFront()
        End Sub

        ''' <summary>
        ''' The clicked image covers the mouse-over image while the button is held. The press
        ''' started on the mouse-over image, and WinForms mouse capture makes that control still
        ''' receive the matching MouseUp.
        ''' </summary>
        Private Sub mimgMouseOverImage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mimgMouseOverImage.MouseDown
            mimgClickedImage.BringToFront()
        End Sub

        Private Sub mimgMouseOverImage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mimgMouseOverImage.MouseUp
            mimgMouseOverImage.BringToFront()
            ' The coordinates are relative to the mouse-over image, and capture delivers them even
            ' when the pointer has left it. Releasing 5 pixels to the left gives e.X = -5, so
            ' dragging off before release cancels the click.
            If e.X >= 0 AndAlso e.X <= mimgMouseOverImage.Width AndAlso e.Y >= 0 AndAlso e.Y <= mimgMouseOverImage.Height Then
                'The mouse-up event occurred within the area of the control. Therefore it's a button click.
                RaiseEvent Click(Me, New EventArgs)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A sidebar toggle button whose image shows whether it is selected. While selected it keeps
    ''' the depressed image and does not forward further clicks.
    ''' </summary>
    Private Class PNSideBarButton
        Private WithEvents mcmdButton As Button
        Private mblnCurrentlySelected As Boolean
        Private mintNormalImageResourceIndex As AssemblyConstants.enumResourceBitmapID
        Private mintDepressedImageResourceIndex As AssemblyConstants.enumResourceBitmapID

        Friend Event Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Friend Sub New(ByVal cmdButton As Button, intNormalImageResourceIndex As AssemblyConstants.enumResourceBitmapID, intDepressedImageResourceIndex As AssemblyConstants.enumResourceBitmapID, ByVal blnCurrentlySelected As Boolean)
            mcmdButton = cmdButton
            mintNormalImageResourceIndex = intNormalImageResourceIndex
            mintDepressedImageResourceIndex = intDepressedImageResourceIndex
            ' Assigning through the property rather than the field applies the matching bitmap
            ' straight away.
            Me.CurrentlySelected = blnCurrentlySelected
        End Sub

        Friend Property CurrentlySelected() As Boolean
            Get
                ' Assigning to the property name is VB's way of setting the return value.
                CurrentlySelected = mblnCurrentlySelected
            End Get
            Set(ByVal Value As Boolean)
                mblnCurrentlySelected = Value
                If mblnCurrentlySelected Then
                    Pressed()
                Else
                    Released()
                End If
            End Set
        End Property

        Private Sub Pressed()
            mcmdButton.Image = GetResourceBitmap(mintDepressedImageResourceIndex)
        End Sub

        Private Sub Released()
            mcmdButton.Image = GetResourceBitmap(mintNormalImageResourceIndex)
        End Sub

        Private Sub mcmdButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mcmdButton.KeyDown
            ' Space and Enter activate a Button, so they get the same pressed look as a mouse
            ' press.
            If e.KeyCode = Keys.Space OrElse e.KeyCode = Keys.Enter Then
                Pressed()
            End If
        End Sub

        Private Sub mcmdButton_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mcmdButton.KeyUp
            If e.KeyCode = Keys.Space OrElse e.KeyCode = Keys.Enter Then
                ' A key release restores the normal image only for an unselected button, so a
                ' selected one stays depressed.
                If Not Me.CurrentlySelected Then
                    Released()
                End If
            End If
        End Sub

        Private Sub mcmdButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mcmdButton.MouseDown
            Pressed()
        End Sub

        Private Sub mcmdButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mcmdButton.MouseUp
            ' This is the mouse counterpart of the key-up rule: a selected button keeps its
            ' depressed image after release.
            If Not Me.CurrentlySelected Then
                Released()
            End If
        End Sub

        ''' <summary>
        ''' The class never sets CurrentlySelected itself on a click. The button therefore stays
        ''' depressed after release only if whatever handles Click selects it. Clicking the already
        ''' selected button raises nothing.
        ''' </summary>
        Private Sub mcmdButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mcmdButton.Click
            If Not CurrentlySelected Then
                RaiseEvent Click(sender, e)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Each immediate subdirectory of the multi-map root becomes the root in turn. The maps list is
    ''' rebuilt, the documents are loaded, a simulation runs and its report object is collected. One
    ''' aggregate report is then built from all the collected reports.
    ''' </summary>
    Private Sub mnuPMPTR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPMPTR.Click
        'This sub takes all the contents of the Multiple Maps folder and synchronises the results for each directory

        Dim strOriginalMapRoot As String
        Dim objDirInfo As System.IO.DirectoryInfo
        Dim objDirs As System.IO.DirectoryInfo()
        Dim objReports As Collection(Of SimulateAndAggregate)
        Dim objAggregate As SimulateAndAggregate
        Dim objSingleReport As SimulateAndAggregate

        EnableInteraction(False)

        ' The root is captured before the loop so that the inner Finally can put it back however
        ' the loop ends.
        strOriginalMapRoot = ProcessNavigatorSupport.MultiMapRoot(True)

        objReports = New Collection(Of SimulateAndAggregate)

        'Get the list of sub directories from the Multiple Maps root
        objDirInfo = New DirectoryInfo(ProcessNavigatorSupport.MultiMapRoot(True))
        ' GetDirectories returns only the first level of subfolders. If there are none, the loop
        ' does nothing and the aggregate step receives an empty collection.
        objDirs = objDirInfo.GetDirectories

        'We don't want to process File Changes as we make a lot of changes. All processing explicit
        ProcessFileChanges = False

        'Before we start we need to deselect all the menu items
        ListViewSelectAndCheckAll(lvwMaps, False)
        ' Unchecking everything and syncing load status unloads the maps of the current root
        ' before the root starts changing.
        SyncLoadStatusWithCheckStatus()

        Try
            Try
        'Now, for each sub directory, we set it as the Root and process it so that we capture all the files
        For Each objDirInfo In objDirs
            'Set the root
            ProcessNavigatorSupport.MultiMapRoot(True) = objDirInfo.FullName
            ' A failure while rebuilding the list or loading documents falls outside the
            ' per-directory Try. It ends the whole run through the outer Catch, after the root has
            ' been restored.
            InitialiseMapsList()
            LoadDocuments()
            Try
                'Sync the root and place the results in the mapping file
                objSingleReport = New SimulateAndAggregate()
                ' No PSR and no writing back into the maps, so each directory run only produces a
                ' report object.
                objSingleReport.CreatePSR = False
                objSingleReport.WriteToMaps = False
                ' If this call throws, the report is never added. The aggregate then covers only
                ' the directories that succeeded, and the loop continues.
                objSingleReport.SimEntryPoint(False) 'Minimal reporting of errors etc.
                objReports.Add(objSingleReport)
            Catch axc As Exception
                gEventProgress.RaiseUnanticipatedException("Unanticipated Exception in As-Is to To-Be Comparison", axc)
            End Try
        Next
            Finally
                ProcessNavigatorSupport.MultiMapRoot(True) = strOriginalMapRoot
            End Try
        ' The list is rebuilt for the restored root and cleared again, so no map loaded from the
        ' last subdirectory stays selected.
        InitialiseMapsList()
        ListViewSelectAndCheckAll(lvwMaps, False)
        SyncLoadStatusWithCheckStatus()

        'OK. All the individual results have been captured. Now we produce some form of aggregation.
        objAggregate = New SimulateAndAggregate()
        objAggregate.SimReportPTR(objReports)
        Catch exc As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated Exception in As-Is to To-Be Comparison", exc)
        Finally
            ' File-change processing and interaction are restored whether or not the aggregation
            ' succeeded.
            ProcessFileChanges = True

            EnableInteraction(True)
        End Try

    End Sub

    Private Sub mnuPMDPDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPMDPDisplay.Click
        DisplayProperties("display")
    End Sub

    ''' <summary>
    ''' Sets DisplayProperties on every loaded map to the given action. The three menu handlers pass
    ''' "display", "invisible" or "delete".
    ''' </summary>
    Private Sub DisplayProperties(ByVal strAction As String)
        'Goes through each of the loaded maps and sets their display option to the passed in action
        Dim objDoc As Map
        Dim blnAllWasSelected As Boolean

        EnableInteraction(False)

        Try
            blnAllWasSelected = False
            ' If no maps are loaded, every map in the list is checked and loaded so the action
            ' reaches all of them. The list is unchecked again afterward.
            If gProcessObjects.Maps.Count = 0 Then
                'OK. If the number of maps loaded is 0 then we must be applying the action to all maps, not just the subset
                blnAllWasSelected = True
                ' mblnUserTrigger is cleared while the code checks everything itself, and is set
                ' back in the Finally below.
                mblnUserTrigger = False
                'For now at least always sync load status with check status
                ListViewSelectAndCheckAll(lvwMaps, True)
                SyncLoadStatusWithCheckStatus()
            End If
            ' File-change handling is off while the maps are modified and is switched back on in
            ' the Finally, even if a map throws part-way.
            Me.ProcessFileChanges = False
            Try
                For Each objDoc In gProcessObjects.Maps
                    objDoc.DisplayProperties = strAction
                Next
            Finally
                Me.ProcessFileChanges = True
                If blnAllWasSelected Then
                    mblnUserTrigger = True
                    ' This runs only when everything was checked here, so a selection the user
                    ' made beforehand is left alone.
                    ListViewSelectAndCheckAll(lvwMaps, False)
                End If
            End Try
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated Exception in Display Properties", ex)
        End Try

        EnableInteraction(True)

    End Sub

    Private Sub mnuPMDPInvisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPMDPInvisible.Click
        DisplayProperties("invisible")
    End Sub

    Private Sub mnuPMDPDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPMDPDelete.Click
        DisplayProperties("delete")
    End Sub

    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        'Saves the default Process Metrics settings to a file
        Dim strFileName As String
        Dim sw As StreamWriter

        Try
            SaveFileDialog1.Title = "Save Process Metrics File"
            SaveFileDialog1.DefaultExt = "xml"
            SaveFileDialog1.Filter = "XML|*.xml"
            SaveFileDialog1.FileName = "Process Metrics"

            ' If the dialog is cancelled or no name comes back, nothing is written.
            If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso Not String.IsNullOrEmpty(SaveFileDialog1.FileName) Then
                'We can choose any filename
                strFileName = SaveFileDialog1.FileName
                'Save the file
                sw = My.Computer.FileSystem.OpenTextFileWriter(strFileName, False)
                ' The False argument to OpenTextFileWriter overwrites any existing file instead of
                ' appending to it.
                sw.Write(DefaultProcessMetricsXML)
                sw.Flush()
                sw.Close()
            End If
        Catch exc As Exception
            gEventProgress.RaiseUnanticipatedException("Error Saving Process Metrics file", exc)
        End Try

    End Sub

    Private Sub mnuToolsUnlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsUnlock.Click
        Dim objMap As Map

        Try
            ' Only maps in the locked-for-approval state are touched. Each one records an unlock
            ' as a load-time action and saves it.
            For Each objMap In gProcessObjects.Maps
                Try
                    If objMap.LoadStatus = enumLoadStatus.trLockedForApproval Then
                        objMap.AddUnLockForApprovalLoadTimeAction()
                        objMap.SaveLoadTimeActions()
                    End If
                Catch exAnalysis As Exception
                    ' Errors are caught per map and named by its path, so one failing map does not
                    ' stop the rest from being unlocked.
                    gEventProgress.RaiseUnanticipatedException("Error Unlocking " & objMap.FullPathAndFileName, exAnalysis)
                End Try
            Next
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Error Unlocking Maps", ex)
        End Try

    End Sub

    Private Sub mnuToolsFixStencils_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsFixStencils.Click
        Dim intDocuments As Integer
        Dim objDocumentsToFix() As DocumentsBase

        Try

            ' Interaction and file-change handling are restored in the outer Finally. That
            ' includes the early exit when nothing is selected.
            EnableInteraction(False)

            'Prevent mass updating of the UI for every single imported/exported map
            'Will explicitly update at the end of the code
            If ProcessNavigatorSupport.RunMode <> enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = False

            Try

                'We need to validate that at least one item is selected
                If gProcessObjects.Maps.Count + gProcessObjects.E2EDiagrams.Count + gProcessObjects.ProcessHierarchies.Count + gProcessObjects.PlanningCharts.Count =
                        0 Then
                    gEventProgress.ReportEvent(
                        "At least one map, process hierarchy, planning chart or end-to-end diagram must be selected before re-attaching stencils",
                        enumMessageType.trMessage)
                    ' Exit Try leaves only the inner block, so the outer Finally still runs and
                    ' re-enables the form.
                    Exit Try
                End If

                Using objForm As New frmFixStencils()
                    If objForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        'Must display the progress message loop once files have been selected
                        intDocuments = 0
                        ' The array starts empty. If the template type matches no Case, the count
                        ' stays 0 and an empty array is passed on.
                        ReDim objDocumentsToFix(-1)
                        'Determine number of documents being processed.  If maps generate a progress max based on the number maps and E2ES
                        Select Case objForm.TemplateDocumentType
                            Case enumPNDocumentType.trMap
                                ' With a map template, maps and end-to-end diagrams are fixed
                                ' together. For example, 3 maps and 2 diagrams give a progress
                                ' maximum of 5 and a two-element array holding both collections.
                                intDocuments = gProcessObjects.Maps.Count + gProcessObjects.E2EDiagrams.Count
                                ReDim objDocumentsToFix(1)
                                objDocumentsToFix(0) = gProcessObjects.Maps
                                objDocumentsToFix(1) = gProcessObjects.E2EDiagrams
                            Case enumPNDocumentType.trPlanningChart
                                intDocuments = gProcessObjects.PlanningCharts.Count
                                ReDim objDocumentsToFix(0)
                                objDocumentsToFix(0) = gProcessObjects.PlanningCharts
                            Case enumPNDocumentType.trProcessHierarchy
                                intDocuments = gProcessObjects.ProcessHierarchies.Count
                                ReDim objDocumentsToFix(0)
                                objDocumentsToFix(0) = gProcessObjects.ProcessHierarchies
                        End Select

                        gEventProgress.RaiseProgressBegin("Re-attaching stencils to " & intDocuments & " files", intDocuments, MessageStatus.trLow, True)
                        FixStencils.FixStencilsForProjectEdition(objDocumentsToFix, objForm.TemplateFileName)

                        ' Cancellation is checked only after the fixing call returns, to choose
                        ' between a cancel message and a completion message.
                        If gEventProgress.Cancelled Then
                            gEventProgress.RaiseProgressCancel("Re-attaching stencils was cancelled")
                        Else
                            gEventProgress.RaiseProgressEnd("Completed re-attaching stencils",
                                                                MessageStatus.trLow, False)
                        End If


                    End If

                End Using

            Catch exTA As Renvarex.DataAccess.Exceptions.DataAccessException
                ' Data-access failures are reported as anticipated, using only their message.
                ' Every other exception is reported as unanticipated with the exception itself.
                gEventProgress.RaiseAnticipatedExceptionFromString("Error while re-attaching stencils.", exTA.Message)
            Catch gex As Exception
                gEventProgress.RaiseUnanticipatedException("Error while re-attaching stencils.", gex)
            End Try
        Finally
            'Allows the UI to be updated once all the file processing has completed
            If ProcessNavigatorSupport.RunMode <> enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = True
            ' CancelCompleted runs on every path, including cancellation, errors and the
            ' nothing-selected exit.
            gEventProgress.CancelCompleted()
            EnableInteraction(True)
        End Try

    End Sub

    Private Sub mnuGenerateMatchingRules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenerateMatchingRules.Click
        'Saves the default Matching Rules settings to a file
        Dim strFileName As String
        Dim sw As StreamWriter

        Try
            SaveFileDialog1.Title = "Save Matching Rules File"
            SaveFileDialog1.DefaultExt = "xml"
            SaveFileDialog1.Filter = "XML|*.xml"
            SaveFileDialog1.FileName = "Matching Rules"

            ' As with the process metrics file, a cancelled dialog or an empty name writes
            ' nothing.
            If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso Not String.IsNullOrEmpty(SaveFileDialog1.FileName) Then
                'We can choose any filename
                strFileName = SaveFileDialog1.FileName
                'Save the file
                sw = My.Computer.FileSystem.OpenTextFileWriter(strFileName, False)
                ' The file is overwritten with DefaultMatchingRulesXML in full.
                sw.Write(DefaultMatchingRulesXML)
                sw.Flush()
                sw.Close()
            End If
        Catch exc As Exception
            gEventProgress.RaiseUnanticipatedException("Error Saving Matching Rules file", exc)
        End Try

    End Sub

    Private Sub mnuFileEnableInAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileEnableInAll.Click
        'Selected options to enable all the selected displayed documents with respect to PN

        EnableInteraction(False)

        Try
            ' Enabling all files is delegated to gProcessObjects, and any failure is reported
            ' through its own EventProgress.
            gProcessObjects.EnableAllFiles()
        Catch gex As Exception
            gProcessObjects.EventProgress.RaiseUnanticipatedException("General failure Enabling Renvarex files.", gex)
        End Try

        EnableInteraction(True)

    End Sub

    Private Sub mnuFileEnableInSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileEnableInSelected.Click
        'Selected options to enable all the selected displayed documents with respect to PN
        'Must ensure the load status is refreshed first. It may have been changed by a file system change
        EnableInteraction(False)

        ' Enabling the selected documents is done by the save routine called with both arguments
        ' True. It sits between turning interaction off and back on.
        SaveMapsInVisio(True, True)

        EnableInteraction(True)

    End Sub

    Private Sub mnuFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFeedback.Click
        'Opens the Feedback page
        OpenWebPage("https://support.example/submit/18/feedback")
    End Sub
End Class
