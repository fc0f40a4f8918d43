' Runs a four-step wizard that collects the settings for exporting to an Access database file: the
' target file, five table names, a backup folder, whether backups use a dated prefix, and what to
' do when a backup fails. On Load, the form fills its fields from values under the current user's
' registry key. SetStep then shows one step frame at a time and updates the caption and navigation
' buttons. Next validates only the step being left before it advances, while Finish checks the
' file and backup locations, writes every value back to the registry and hides the form. Cancel
' and Finish both hide rather than close, so a caller can read Cancelled and DatabaseFileName
' afterward through the shared DefInstance.
Imports System.IO
Imports System.ComponentModel

Imports Renvarex.DataAccess.Interfaces
Imports Renvarex.ProcessNavigator.AnalystEdition.Interfaces
Imports Renvarex.ProcessNavigator.AnalystEdition.AssemblyConstants
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.AnalystEdition.mdlMain
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Friend Class frmDatabaseWizard
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Shared default instance returned by DefInstance; it is set either by the constructor or by
	''' the property setter.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmDatabaseWizard
	''' <summary>
	''' True only while DefInstance's getter runs New, so the constructor knows to register itself
	''' as the default instance.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean

	''' <summary>
	''' Used only as the total in the caption; the steps themselves are the four enumStep values,
	''' and step n shows frame fraStep(n - 1).
	''' </summary>
	Const c_mintTotalSteps As Integer = 4
	Private mintCurrentStep As Integer

	''' <summary>
	''' Indices into the cmdNav button array; cmdNav_Click maps the clicked button back to one of
	''' these through GetIndex.
	''' </summary>
	Const c_mintHelpButtonIndex As Short = 0
	Const c_mintCancelButtonIndex As Short = 1
	Const c_mintBackButtonIndex As Short = 2
	Const c_mintNextButtonIndex As Short = 3
	Const c_mintFinishButtonIndex As Short = 4

	''' <summary>
	''' Markers replaced inside resource strings: in the caption they become the current and total
	''' step, and in the folder prompt they become the file name and the default folder.
	''' </summary>
	Const c_mstrStart As String = "%Start"
	Const c_mstrEnd As String = "%End"

	''' <summary>
	''' Left offset for hidden step frames, which moves them out of the visible area while the
	''' active frame sits at 0.
	''' </summary>
	Const c_mintFramePosition As Integer = -10000

	''' <summary>
	''' Set only by the Cancel button, and nothing in this form clears it, so once set it stays True
	''' for the life of the instance.
	''' </summary>
	Private mblnCancelled As Boolean

	Private Enum enumStep
		trStep1 = 1
		trStep2 = 2
		trStep3 = 3
		trStep4 = 4
	End Enum

	Public Sub New()
		MyBase.New()
		' Only the first qualifying instance becomes the default; later instances leave the
		' existing default in place.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				' EntryPoint is Nothing when the assembly has no entry method, so the comparison
				' can throw; the empty Catch then leaves the default unset.
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		gEventProgress = gEventProgress
	End Sub

	''' <summary>
	''' Creates a new instance when none exists or the previous one was disposed, for example after
	''' the user closed it; the flag set around New makes the constructor store itself.
	''' </summary>
	Public Shared Property DefInstance() As frmDatabaseWizard
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmDatabaseWizard()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmDatabaseWizard)
			m_vb6FormDefInstance = Value
		End Set
	End Property

	''' <summary>
	''' Callers check this after the form hides to tell a Cancel from a completed Finish.
	''' </summary>
	Friend ReadOnly Property Cancelled() As Boolean
		Get
			Cancelled = mblnCancelled
		End Get
	End Property
	''' <summary>
	''' Fills every field from values under the user's Analyst Edition registry key. Missing values
	''' read as empty text, except the two option settings, which get defaults.
	''' </summary>
	Private Sub PopulateControls()
		Dim strFileName, strValue As String
		Dim intCheck As Short


		strFileName = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database File", "")
		txtDatabaseFileName.Text = strFileName

		strValue = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Activity", "")
		txtTableActivity.Text = strValue

		strValue = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Deliverable", "")
		txtTableDeliverable.Text = strValue

		strValue = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Node", "")
		txtTableNode.Text = strValue

		strValue = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Input", "")
		txtTableInput.Text = strValue

		strValue = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Output", "")
		txtTableOutput.Text = strValue

		strValue = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database BackupPath", "")
		txtBackUpFolder.Text = strValue

		strValue = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database UsePrefix", "")
		strValue = Trim(strValue)
		' An absent prefix setting defaults to on.
		If strValue = "" Then strValue = "1"

		Try
			' CBool accepts numeric or True/False text, and True converted to Short becomes -1, so
			' the next line maps any nonzero result to 1. Example: "1" gives True, then -1, then
			' 1, which is CheckState.Checked; "0" gives 0, which is Unchecked.
			intCheck = CBool(strValue)
			If intCheck < 0 Or intCheck > 0 Then intCheck = 1
		Catch error_Renamed As System.Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when configuring the database export to use a dated prefix for backups.", error_Renamed)
			intCheck = 1
		End Try

		chkUsePrefix.CheckState = intCheck


		strValue = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database FailAction", "")
		' A missing fail action defaults to the first option.
		If strValue = "" Then strValue = "0"
		Try
			' If this parse throws, intCheck keeps the 0 or 1 left by the prefix setting, and that
			' value then picks the option below.
			intCheck = CShort(strValue) + 0
		Catch error_Renamed As System.Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when configuring the database export behaviour when a backup fails.", error_Renamed)
		End Try

		' Only indices 0 to 2 are used in optBackupFailed; any other stored number, such as 5 or
		' -1, selects option 0.
		If intCheck >= 0 And intCheck <= 2 Then
			optBackupFailed(intCheck).Checked = True
		Else
			optBackupFailed(0).Checked = True
		End If


	End Sub

	''' <summary>
	''' Writes the trimmed field values back under the same registry names that PopulateControls
	''' reads, so the next run of the wizard opens with them.
	''' </summary>
	Private Sub UpdateRegistry()
		Dim strText As String
		Dim intCounter As Short
        Dim rdoButton As System.Windows.Forms.RadioButton
		Dim blnFound As Boolean


		'Registry follows layout on form from UL through the Code

		strText = txtDatabaseFileName.Text
		' Appending an empty string turns a Nothing value into text before trimming.
		strText = Trim(strText & "")
		RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database File", strText)
		strText = txtTableActivity.Text
		strText = Trim(strText & "")
		RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Activity", strText)
		strText = txtTableDeliverable.Text
		strText = Trim(strText & "")
		RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Deliverable", strText)
		strText = txtTableNode.Text
		strText = Trim(strText & "")
		RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Node", strText)
		strText = txtTableInput.Text
		strText = Trim(strText & "")
		RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Input", strText)
		strText = txtTableOutput.Text
		strText = Trim(strText & "")
		RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Output", strText)
		strText = txtBackUpFolder.Text
		strText = Trim(strText & "")
		RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database BackupPath", strText)
		' Stored as the Boolean made from the check state (Checked is 1, so True);
		' PopulateControls reads it back through CBool.
		RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database UsePrefix", CBool(chkUsePrefix.CheckState))

		' Scans fmeFail's children for the first checked radio button and stores its Tag. If no
		' button is checked or its Tag is blank, "0" is written. Example: a checked button tagged
		' "2" stores "2", which PopulateControls later uses as an index into optBackupFailed.
		strText = "0"
		intCounter = 0
		Do Until blnFound Or intCounter = fmeFail.Controls.Count

            ' Matching on the type name skips labels and any other controls inside the frame.
            If fmeFail.Controls(intCounter).GetType.Name = "RadioButton" Then
                rdoButton = fmeFail.Controls(intCounter)
                If rdoButton.Checked = True Then
                    blnFound = True
                    strText = Trim(rdoButton.Tag)
                End If
            End If
			intCounter = intCounter + 1
		Loop
		If strText = "" Then strText = "0"
		RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database FailAction", strText)
	End Sub

	''' <summary>
	''' Returns True only when a non-blank path is writable. A missing non-root folder is created
	''' first and then tested, so calling this can leave new folders on disk.
	''' </summary>
	Private Function ValidatePath(ByVal strPath As String) As Boolean
		Dim blnIsWritable As Boolean
		blnIsWritable = False
		strPath = Trim(strPath & "")
		If strPath <> "" Then

            ' Drive roots are never created, only tested for write access.
            If FileSupport.PathIsDriveRoot(strPath) = False Then
                'we just want to create the path
                'the path supplied is accessible/available
                If FileSupport.PathExists(strPath) Then
                    'Get state of the path
                    blnIsWritable = FileSupport.IsPathWritable(strPath)
                Else
                    FileSupport.CreatePath(strPath)
                    If FileSupport.PathExists(strPath) Then
                        'Get state of the path
                        blnIsWritable = FileSupport.IsPathWritable(strPath)
                    End If
                End If
            Else
                'we always have access to existing drives (we can write to the root of the specified drive)
                blnIsWritable = FileSupport.IsPathWritable(strPath)
            End If
        End If
		ValidatePath = blnIsWritable
	End Function

	''' <summary>
	''' Returns False when two non-blank table names collide. Each name is added to a VB Collection
	''' with itself as the key, and the Collection throws on a repeated key; keys compare
	''' case-insensitively, so "Node" and "node" count as duplicates. Blank names are skipped, so
	''' several empty boxes still pass.
	''' </summary>
	Private Function CheckForDuplicateTableNames() As Boolean
		Dim strActivity, strDeliverable, strNode, strInput, strOutput As String
		Dim colTableNames As Collection
		Dim blnNoDuplicates As Boolean = True

		strActivity = Trim(txtTableActivity.Text & "")
		strDeliverable = Trim(txtTableDeliverable.Text & "")
		strNode = Trim(txtTableNode.Text & "")
        strInput = Trim(txtTableInput.Text & "")
		strOutput = Trim(txtTableOutput.Text & "")

		colTableNames = New Collection
		Try
			If strActivity <> "" Then colTableNames.Add(strActivity, strActivity)
			If strInput <> "" Then colTableNames.Add(strInput, strInput)
			If strDeliverable <> "" Then colTableNames.Add(strDeliverable, strDeliverable)
			If strOutput <> "" Then colTableNames.Add(strOutput, strOutput)
			If strNode <> "" Then colTableNames.Add(strNode, strNode)
		Catch error_Renamed As System.Exception
			blnNoDuplicates = False
		End Try

		CheckForDuplicateTableNames = blnNoDuplicates
	End Function

	''' <summary>
	''' Opens a folder picker seeded with the current backup text; an empty result, as when the
	''' picker is dismissed, leaves the field unchanged.
	''' </summary>
	Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
		Dim strFolder As String

		Try
			strFolder = BrowseForFolder2(Me, GetResourceString(enumResourceStringID.trIdO2DBackUpFolderPrompt), txtBackUpFolder.Text)
			If strFolder <> "" Then
				txtBackUpFolder.Text = strFolder
			End If
		Catch error_Renamed As System.Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when browsing for the database backup folder.", error_Renamed)
		End Try

	End Sub

	''' <summary>
	''' Shows a save dialog for the export file, starting from the current name or, when that is
	''' blank, from the last path chosen here.
	''' </summary>
	Private Sub cmdBrowseFileName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseFileName.Click
		Dim strFileName As String
		Dim strInitialFolder As String
		Dim enmAttributes As FileAttribute

		strInitialFolder = ""
		Try
			If txtDatabaseFileName.Text <> "" Then
				strInitialFolder = txtDatabaseFileName.Text
			Else
				strInitialFolder = RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Database File Path", "")
			End If

	        strFileName = frmMain.DefInstance.GetFile("Save Database as", ProcessNavigatorConstants.trFileType.intDatabase, ProcessNavigatorConstants.trDialogFlags.intOkayIfExists, ProcessNavigatorConstants.trdlgType.intsave, strInitialFolder, True)

	        If strFileName <> "" Then
	            ' Remembered even if the file is rejected below, so the next browse starts there.
	            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Database File Path", strFileName)
	            'need to check if we have write access to the file itself
	            If FileSupport.FileExists(strFileName) Then
	                enmAttributes = GetAttr(strFileName)
	                ' Any nonzero result of the mask counts as True, so a file that is read-only,
	                ' hidden or both is rejected and the field is cleared.
	                If (enmAttributes And (FileAttribute.ReadOnly Or FileAttribute.Hidden)) Then
	                    gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIdO2DFileIsReadOnlyMsg), enumMessageType.trMessage)
	                    txtDatabaseFileName.Text = ""
	                Else
	                    txtDatabaseFileName.Text = strFileName
	                End If
	            Else
	                txtDatabaseFileName.Text = strFileName
	            End If
	        End If
		Catch error_Renamed As System.Exception
	        gEventProgress.RaiseUnanticipatedException("An error occurred when browsing for the export database.", error_Renamed)
		End Try

	End Sub


	''' <summary>
	''' Handles all five navigation buttons. Next validates only the step being left and advances
	''' through SetStep when that step passes; on a failure the wizard stays put after a message.
	''' Finish runs the final location checks, saves the settings to the registry and hides the
	''' form.
	''' </summary>
	Private Sub cmdNav_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNav.Click
		Dim intButton As Short
		intButton = cmdNav.GetIndex(CType(eventSender, System.Windows.Forms.Button))
		Dim strMsg As String
		Try
			Select Case intButton
				Case c_mintHelpButtonIndex 'help 
	                ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trDatabaseHelp, True)

				' Hiding rather than closing keeps the instance and its field values alive for the
				' caller.
				Case c_mintCancelButtonIndex 'cancel
					mblnCancelled = True
					Me.Hide()

				Case c_mintBackButtonIndex ' back
					Try
	                    ' Back is disabled on step 1 by SetNavBtns, so a button click normally
	                    ' yields step 1 or higher.
	                    Dim previousStep As enumStep = CurrentStep - 1
	                    SetStep(previousStep)
	                Catch error_Renamed As System.Exception
						strMsg = "An error occurred when trying to navigate to the previous step in the wizard."
	                    gEventProgress.RaiseUnanticipatedException(strMsg, error_Renamed)
					End Try
				Case c_mintNextButtonIndex 'next
					Select Case CurrentStep
						' Step 1 has no inputs to validate.
						Case enumStep.trStep1 'step 1
	                        Dim nextStep As enumStep = CurrentStep + 1
	                        SetStep(nextStep)

						Case enumStep.trStep2 'step 2 database file info
							Dim strDBName, strDBFolder, strDefaultFolder As String
							Dim blnContinue As Boolean
							Dim strTitle As String
	                        strDBName = Trim(txtDatabaseFileName.Text & "")

							If strDBName = "" Then
								gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIdO2DValidFileNameMsg), enumMessageType.trMessage)
								txtDatabaseFileName.Focus()
							ElseIf FileSupport.IsFileWritable(strDBName) = False Then
	                            gEventProgress.ReportEvent("Invalid File Name or Target Location Cannot be Written to. Is the file already open in a session of Microsoft Access?", enumMessageType.trMessage)
	                            txtDatabaseFileName.Focus()
	                        Else
	                            ' strDBFolder holds the extension at this point; a name without
	                            ' one gets ".mdb" appended, so "Export" becomes "Export.mdb".
	                            strDBFolder = FileSupport.GetExtension(Trim(txtDatabaseFileName.Text & ""))
								If strDBFolder = "" Then
									txtDatabaseFileName.Text = txtDatabaseFileName.Text & ".mdb"
								End If
								strDBName = Trim(txtDatabaseFileName.Text & "")
								strDBFolder = FileSupport.GetPath(strDBName)
								strDBFolder = Trim(strDBFolder & "")
								blnContinue = True
								' A bare file name has no folder part, so the user is offered the
								' default database folder. Answering No leaves the wizard on step
								' 2 with the name unchanged apart from any added extension.
								If strDBFolder = "" Then
									'no folder specified of the database
									strDefaultFolder = GetDefaultDatabaseFolder()
									strTitle = Replace(GetResourceString(enumResourceStringID.trIdO2DFolderReplaceMsg), c_mstrStart, "'" & txtDatabaseFileName.Text & "'")
									strTitle = Replace(strTitle, c_mstrEnd, strDefaultFolder)
									strTitle = strTitle & vbNewLine & GetResourceString(enumResourceStringID.trIdO2DDoYouWant2ContinuePrompt)
									If MsgBox(strTitle, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
										'modify the name of the file the user specified so that it contains the default path
										'ensure the thing ends with a slash
										strDBFolder = FileSupport.EnsurePathWithTrailingSlash(strDefaultFolder)
										' Example: "Export.mdb" with a default folder of C:\Data
										' becomes C:\Data\Export.mdb once the trailing slash is
										' ensured.
										strDBFolder = strDBFolder & txtDatabaseFileName.Text
										txtDatabaseFileName.Text = strDBFolder
										Try
											strDBFolder = FileSupport.GetPath(strDBFolder)
											If strDBFolder <> "" Then
												' The step advances only if the folder already
												' exists or could be created; if creation fails, the
												' wizard stays on step 2.
												If Not FileSupport.PathExists(strDBFolder) Then
													FileSupport.CreatePath(strDBFolder)
													If FileSupport.PathExists(strDBFolder) Then
														Dim nextStep As enumStep = CurrentStep + 1
	                                                    SetStep(nextStep)
	                                                End If
	                                            Else
	                                                Dim nextStep As enumStep = CurrentStep + 1
	                                                SetStep(nextStep)
	                                            End If
	                                        End If
	                                    Catch error_Renamed As System.Exception
	                                        gEventProgress.RaiseUnanticipatedException("An error occurred when verifying the database location, '" & strDBFolder & "'.", error_Renamed)
										End Try
									End If

								Else


									Try
	                                    strDBFolder = FileSupport.GetPath(strDBName)
										If strDBFolder <> "" Then
	                                        ' A drive root cannot be created, so it is only tested
	                                        ' for write access.
	                                        If FileSupport.PathIsDriveRoot(strDBFolder) Then
												If Not FileSupport.IsPathWritable(strDBFolder) Then
	                                                gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIdO2DNoAccess2FolderMsg) & vbTab & strDBFolder, enumMessageType.trMessage)
	                                            Else
	                                                Dim nextStep As enumStep = CurrentStep + 1
	                                                SetStep(nextStep)
	                                            End If
	                                        Else
	                                            ' The trailing slash is added before the existence
	                                            ' check. A missing folder is created, and the step
	                                            ' advances only if the folder then exists; an
	                                            ' existing folder must also be writable.
	                                            strDBFolder = FileSupport.EnsurePathWithTrailingSlash(strDBFolder)
	                                            If Not FileSupport.PathExists(strDBFolder) Then
	                                                FileSupport.CreatePath(strDBFolder)
	                                                If FileSupport.PathExists(strDBFolder) Then
	                                                    Dim nextStep As enumStep = CurrentStep + 1
	                                                    SetStep(nextStep)
	                                                End If
	                                            Else
	                                                If Not FileSupport.IsPathWritable(strDBFolder) Then
	                                                    gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIdO2DNoAccess2FolderMsg) & vbTab & strDBFolder, enumMessageType.trMessage)
	                                                Else
	                                                    Dim nextStep As enumStep = CurrentStep + 1
	                                                    SetStep(nextStep)
	                                                End If
	                                            End If
	                                        End If
	                                    End If
	                                Catch error_Renamed As System.Exception
	                                    gEventProgress.RaiseUnanticipatedException("An error occurred when verifying the database location, '" & strDBFolder & "'.", error_Renamed)
	                                End Try
								End If


							End If

						Case enumStep.trStep3 'step 3 table namings
							'validate table names

							If Not CheckForDuplicateTableNames() Then
								gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIdO2DDuplicateTableNamesMsg), enumMessageType.trMessage)
							Else
								If ValidateTableNames() Then
	                                Dim nextStep As enumStep = CurrentStep + 1
	                                SetStep(nextStep)
	                            End If
	                        End If

					End Select

				' Finish is enabled only on step 4. The checks branch on whether the export file
				' already exists. If it does, the backup location is checked and must differ from
				' the database folder unless the prefix is used; if it does not, only the database
				' folder's write access is checked.
				Case c_mintFinishButtonIndex 'finish
					'validate step 4
					'get db folder
					Dim strDBName As String
					Dim strBkUpFolder As String
					Dim blnContinue As Boolean

					blnContinue = True

					strDBName = Trim(txtDatabaseFileName.Text & "")
	                Try
	                    ' This existence test decides which of the two validation branches below
	                    ' runs.
	                    blnContinue = FileSupport.FileExists(strDBName)
						If blnContinue Then
							strBkUpFolder = Trim(txtBackUpFolder.Text & "")
							' With no backup folder set, the user must confirm before going ahead;
							' answering No stops Finish.
							If strBkUpFolder = "" Then
								If MsgBox((GetResourceString(enumResourceStringID.trIdO2DBkUpFolderMissingMsg) & vbNewLine & GetResourceString(enumResourceStringID.trIdO2DOverWriteMsg)) & vbNewLine & GetResourceString(enumResourceStringID.trIdO2DDoYouWant2ContinuePrompt), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = vbNo Then blnContinue = False
							Else 'test if we can access the folder
	                            ' Non-root entries that have a folder part get a trailing slash
	                            ' before GetPath runs; whatever GetPath returns is what gets
	                            ' validated, and an empty result is accepted without a folder
	                            ' check.
	                            If Not FileSupport.PathIsDriveRoot(strBkUpFolder) Then
	                                If FileSupport.GetPath(strBkUpFolder) <> "" Then
	                                    strBkUpFolder = FileSupport.EnsurePathWithTrailingSlash(strBkUpFolder)
	                                End If
	                            End If
	                            'this will be an empty folder if the back up path is simply a back up file
	                            strBkUpFolder = FileSupport.GetPath(strBkUpFolder)
	                            If strBkUpFolder = "" Then
	                                'this is the base case when the backup path is just the file name
	                                blnContinue = True
	                            Else
	                                ' ValidatePath may create the backup folder as a side effect.
	                                blnContinue = ValidatePath(strBkUpFolder)
	                                If blnContinue = False Then
	                                    gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIdO2DNoAccess2FolderMsg) & vbTab & strBkUpFolder, enumMessageType.trMessage)
	                                End If
	                            End If
	                        End If


	                        If blnContinue Then
	                            strDBName = FileSupport.GetPath(strDBName)
	                            ' The database's folder is reduced to a path with a trailing slash
	                            ' so it can be compared with the backup folder in the same form.
	                            strDBName = FileSupport.EnsurePathWithTrailingSlash(strDBName)
	                            If strBkUpFolder <> "" Then
	                                strBkUpFolder = FileSupport.EnsurePathWithTrailingSlash(strBkUpFolder)
	                                ' Both paths carry a trailing slash and are lowercased, so
	                                ' C:\Data\ and c:\data\ match. When they match and the prefix
	                                ' box is not checked, Finish is refused; checking the box lets
	                                ' it pass.
	                                If LCase(strBkUpFolder) = LCase(strDBName) And chkUsePrefix.CheckState <> System.Windows.Forms.CheckState.Checked Then
	                                    'User has selected to save the database and back up the database to the same folder.
	                                    'disable the FINISH button
	                                    'This will result in the database mdb being overwritten by the back up if we are not using a prefix which changes the name of the database
	                                    blnContinue = False
	                                    gEventProgress.ReportEvent(GetResourceString(enumResourceStringID.trIdO2DSameFoldersMsg), enumMessageType.trMessage)
	                                End If
	                            End If
	                        End If
	                    Else
	                        'the case if we check for the location of a file which does not exist 
	                        'i.e. that the database location supplied does not exist
	                        'in this case we want to check to see if the database folder path exists and that we have access to it
	                        strDBName = FileSupport.GetPath(strDBName)
	                        strDBName = FileSupport.EnsurePathWithTrailingSlash(strDBName)
	                        'now see if the folder is accessible
	                        'as it does not exist (and is not specified) we do not need to check if it is read only (or has any attributes)
	                        If FileSupport.IsPathWritable(strDBName) = False Then
	                            ' previousStep is set to step 1 here, so the wizard restarts from
	                            ' the beginning before reporting the folder through the %PATH%
	                            ' marker.
	                            Dim previousStep As enumStep = enumStep.trStep1
	                            SetStep(previousStep)
	                            txtDatabaseFileName.Focus()
	                            gEventProgress.ReportEvent(Replace(GetResourceString(enumResourceStringID.trIdclsDBLocationNoLongerAvailableMsg), "%PATH%", strDBName, , , vbTextCompare), enumMessageType.trMessage)
	                        Else
	                            blnContinue = True
	                        End If


	                    End If

	                    ' Settings reach the registry only after every check passes, and the form
	                    ' is hidden rather than closed so the caller can still read it.
	                    If blnContinue Then
	                        UpdateRegistry()
	                        Me.Hide()
	                    End If

	                Catch error_Renamed As System.Exception
	                    strMsg = "An error occurred when trying to complete the export."
	                    gEventProgress.RaiseUnanticipatedException(strMsg, error_Renamed)
	                End Try
			End Select
		Catch error_Renamed As System.Exception
			strMsg = "An error occurred in the Export to Database wizard."
	        gEventProgress.RaiseUnanticipatedException(strMsg, error_Renamed)
		End Try

	End Sub

	''' <summary>
	''' F1 is routed through the Help button's click path, so both open the same page.
	''' </summary>
	Private Sub frmDatabaseWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Try
			Select Case eventArgs.KeyCode
				Case System.Windows.Forms.Keys.F1 'help
					cmdNav_Click(cmdNav.Item(c_mintHelpButtonIndex), New System.EventArgs())

			End Select
		Catch error_Renamed As System.Exception
	        gEventProgress.RaiseUnanticipatedException("An error occurred in processing key strokes in the Export to Database wizard.", error_Renamed)
		End Try

	End Sub

	''' <summary>
	''' Shows only the frame for the given step (step n uses fraStep(n - 1)) and moves the other
	''' frames off to the left, disabling them so their controls cannot take focus. It then
	''' refreshes the caption and buttons, which both read CurrentStep and so need mintCurrentStep
	''' set first. Example: step 3 puts fraStep(2) at Left 0.
	''' </summary>
	Private Sub SetStep(ByRef intStep As enumStep)
		'sets the wizard based on intStep
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		mintCurrentStep = intStep
		Dim intIndex As Integer
		For intIndex = 0 To Me.fraStep.Count() - 1
			If intIndex = (CurrentStep() - 1) Then
				fraStep(CShort((intIndex))).Left = 0
				fraStep(CShort((intIndex))).Enabled = True
			Else
				fraStep(CShort((intIndex))).Left = c_mintFramePosition
				fraStep(CShort((intIndex))).Enabled = False
			End If
		Next intIndex
		SetCaption()
		SetNavBtns()
        Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Back is off on step 1, Next is off on step 4, and Finish is on only at step 4, so the
	''' validation in cmdNav_Click runs in step order.
	''' </summary>
	Private Sub SetNavBtns()
		Select Case CurrentStep
			Case enumStep.trStep1
				cmdNav(c_mintNextButtonIndex).Enabled = True
				cmdNav(c_mintBackButtonIndex).Enabled = False
				cmdNav(c_mintFinishButtonIndex).Enabled = False
			Case enumStep.trStep2, enumStep.trStep3
				cmdNav(c_mintNextButtonIndex).Enabled = True
				cmdNav(c_mintBackButtonIndex).Enabled = True
				cmdNav(c_mintFinishButtonIndex).Enabled = False
			Case enumStep.trStep4
				cmdNav(c_mintNextButtonIndex).Enabled = False
				cmdNav(c_mintBackButtonIndex).Enabled = True
				cmdNav(c_mintFinishButtonIndex).Enabled = True
		End Select
	End Sub

	''' <summary>
	''' Fills in the step caption resource: %Start becomes the current step number and %End the
	''' total, so the second step gives 2 and 4.
	''' </summary>
	Private Sub SetCaption()
		Dim strCaption As String
		strCaption = GetResourceString(enumResourceStringID.trIdO2DWizardStep)
		strCaption = Replace(strCaption, c_mstrStart, CurrentStep)
		strCaption = Replace(strCaption, c_mstrEnd, c_mintTotalSteps)
		Me.Text = strCaption
	End Sub

	Private Sub frmDatabaseWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		InitialiseForm()
	End Sub

	''' <summary>
	''' SetStep must run before anything reads CurrentStep, which is 0 until then; PopulateControls
	''' runs last and fills the fields from the registry.
	''' </summary>
	Private Sub InitialiseForm()
		SetStep(enumStep.trStep1)
		SetCaption()
		picLogo.Image = GetResourceBitmap(enumResourceBitmapID.trAnalystEdition)

		lblStep(c_mintHelpButtonIndex).Text = GetResourceString(enumResourceStringID.trIdO2DScr1Info1Caption)
		lblStep(4).Text = GetResourceString(enumResourceStringID.trIdO2DScr1Info2Caption)
		lblStep(10).Text = GetResourceString(enumResourceStringID.trIdO2DScr1Info3Caption)
		lblStep(13).Text = GetResourceString(enumResourceStringID.trIdO2DScr1Info5Caption)
		lblStep(8).Text = GetResourceString(enumResourceStringID.trIdo2DScr1Info5pt2Caption)
		lblStep(3).Text = GetResourceString(enumResourceStringID.trIdO2DScr1Info6Caption)
		lblStep(1).Text = GetResourceString(enumResourceStringID.trIdO2DScr1Info7Caption)
		lblStep(2).Text = GetResourceString(enumResourceStringID.trIdO2DScr1Info8Caption)

		lblDatabaseName.Text = GetResourceString(enumResourceStringID.trIdO2DScr2TargetDatabaseCaption)
		lblVersionInfo.Text = GetResourceString(enumResourceStringID.trIdO2DScr2AccessOnlyCaption)

		lblProcessObjects.Text = GetResourceString(enumResourceStringID.trIdO2DScr3ProcessObjctCaption)
		lblTableNames.Text = GetResourceString(enumResourceStringID.trIdO2DScr3DatabaseTableNameCaption)
		lbldefaultNames.Text = GetResourceString(enumResourceStringID.trIdO2DScr3DefaultTableNameCaption)
		lblTableNameInfo.Text = GetResourceString(enumResourceStringID.trIdO2DScr3TableNameCustomiseCaption)

		lblBackUp.Text = GetResourceString(enumResourceStringID.trIdO2DScr4BackUpDatabaseCaption)
		chkUsePrefix.Text = GetResourceString(enumResourceStringID.trIdO2DScr4UsePrefixCaption)
		fmeFail.Text = GetResourceString(enumResourceStringID.trIdO2DScr4BackFailCaption)
		optBackupFailed(0).Text = GetResourceString(enumResourceStringID.trIdO2DScr4BkUpFailedContinueCaption)
		optBackupFailed(1).Text = GetResourceString(enumResourceStringID.trIdO2DScr4BkUpFailedStopExportCaption)
		optBackupFailed(2).Text = GetResourceString(enumResourceStringID.trIdO2DScr4BkUpFailedPromptCaption)

		PopulateControls()
	End Sub

	Private Sub txtBackUpFolder_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBackUpFolder.Enter
		Call SelectText(txtBackUpFolder)
	End Sub

	Private Sub txtDatabaseFileName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDatabaseFileName.Enter
		Call SelectText(txtDatabaseFileName)
	End Sub

	Private Sub txtTableActivity_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableActivity.Enter
		Call SelectText(txtTableActivity)
	End Sub

	Private Sub txtTableDeliverable_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableDeliverable.Enter
		Call SelectText(txtTableDeliverable)
	End Sub

	Private Sub txtTableInput_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableInput.Enter
		Call SelectText(txtTableInput)
	End Sub

	Private Sub txtTableOutput_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableOutput.Enter
		Call SelectText(txtTableOutput)
	End Sub

	''' <summary>
	''' Returns True for an acceptable name and also for an empty one. A name fails if it is longer
	''' than 64 characters, starts with a space, or contains any character with code 0 to 31 or any
	''' of . ! ` [ ] ". Example: "Activity" passes, " Node" fails on the leading space, and
	''' "Out.put" fails at the dot.
	''' </summary>
	Private Function ValidateTableName(ByVal strTableName As String) As Boolean
		Dim blnInvalidCharacters As Boolean
		Dim intIndex As Integer
        Dim intASCIIOfChar As Integer  'the value of the ascii character represented as a number
        Dim strChar As String
		If Len(strTableName) = 0 Then
			blnInvalidCharacters = False
			GoTo Exit_Invalid
		End If

		If Len(strTableName) > 64 Then
			blnInvalidCharacters = True
			GoTo Exit_Invalid
		End If
		If Microsoft.VisualBasic.Left(strTableName, 1) = " " Then
			blnInvalidCharacters = True
			GoTo Exit_Invalid
		End If

		For intIndex = 1 To Len(strTableName)
			If blnInvalidCharacters Then Exit For
            strChar = Mid(strTableName, intIndex, 1)
            intASCIIOfChar = Asc(strChar)
            If intASCIIOfChar >= 0 And intASCIIOfChar <= 31 Then
                blnInvalidCharacters = True
                Exit For
            Else
                Select Case strChar
                    'cannot contain ., !, `, [, ], "
                    Case ".", "!", "`", "[", "]", """"
                        blnInvalidCharacters = True
                        Exit For
                    Case Else
                        blnInvalidCharacters = False
                End Select
            End If
		Next
Exit_Invalid:
		ValidateTableName = Not blnInvalidCharacters
	End Function

	''' <summary>
	''' Checks the five raw box texts in a fixed order and stops at the first bad one, focusing that
	''' box and naming it through %TABLE% in the message. The text is not trimmed here, so a leading
	''' space that CheckForDuplicateTableNames ignores still fails.
	''' </summary>
	Private Function ValidateTableNames() As Boolean
		Dim strTableName As String
		Dim blnInvalidTableNames As Boolean
		blnInvalidTableNames = False

		strTableName = txtTableActivity.Text
		If Not ValidateTableName(strTableName) Then
			txtTableActivity.Focus()
			blnInvalidTableNames = True
			GoTo Exit_Invalid
		End If

		strTableName = txtTableDeliverable.Text
		If Not ValidateTableName(strTableName) Then
			txtTableDeliverable.Focus()
			blnInvalidTableNames = True
			GoTo Exit_Invalid
		End If

		strTableName = txtTableNode.Text
		If Not ValidateTableName(strTableName) Then
			txtTableNode.Focus()
			blnInvalidTableNames = True
			GoTo Exit_Invalid
		End If

		strTableName = txtTableInput.Text
		If Not ValidateTableName(strTableName) Then
			txtTableInput.Focus()
			blnInvalidTableNames = True
			GoTo Exit_Invalid
		End If

		strTableName = txtTableOutput.Text
		If Not ValidateTableName(strTableName) Then
			txtTableOutput.Focus()
			blnInvalidTableNames = True
			GoTo Exit_Invalid
		End If

Exit_Invalid:

		If blnInvalidTableNames Then
            gEventProgress.ReportEvent(Replace(GetResourceString(enumResourceStringID.trIdclsDBInvalidTableNameMsg), "%TABLE%", strTableName, , , vbTextCompare), enumMessageType.trMessage)
            ValidateTableNames = False
        Else
            ValidateTableNames = True
        End If

	End Function

	''' <summary>
	''' Returns the step set by SetStep; the value is 0 before the first SetStep call.
	''' </summary>
	Private ReadOnly Property CurrentStep() As enumStep
		Get
			CurrentStep = mintCurrentStep
		End Get
	End Property

	''' <summary>
	''' Read by the caller after the form hides; trimmed the same way as the value saved to the
	''' registry.
	''' </summary>
	Friend ReadOnly Property DatabaseFileName() As String
		Get
            DatabaseFileName = Trim(txtDatabaseFileName.Text & "")
        End Get
    End Property
End Class
