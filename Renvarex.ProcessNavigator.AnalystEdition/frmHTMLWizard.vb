' Runs a three-step wizard dialog that collects HTML export settings: a target folder, an optional
' backup folder, header and footer pages, metadata and mouse-over options. When the form loads,
' InitialiseForm fills the captions and restores every setting from the current user's registry
' key. SetStep then shows one step frame at a time and sets which navigation buttons are enabled.
' Next and Finish first run ValidateSettings, which checks the header and footer files only on
' step 3. Finish writes every setting back to the registry and hides the form, and Cancel sets
' Cancelled before hiding it. The Friend read-only properties expose the current control values to
' other code.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.Common.Helper

Friend Class frmHTMLWizard

#Region "Default instance"
    ''' <summary>
    ''' Shared default-instance slot, so code elsewhere can reach a single form instance through
    ''' DefInstance.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmHTMLWizard
    ''' <summary>
    ''' True only while the DefInstance getter is constructing a form, so the constructor knows to
    ''' register itself as the default.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmHTMLWizard
        Get
            ' A disposed form, for example one the user has closed, is replaced by a new instance
            ' instead of being handed back.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmHTMLWizard()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmHTMLWizard)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' Registers this instance as the default if none exists yet. That happens either because
    ''' DefInstance is creating it, or because this form type declares the assembly's entry point.
    ''' </summary>
    Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' Assembly.EntryPoint is Nothing when there is no entry point, so reading
                ' DeclaringType throws. The empty Catch then leaves the default instance unset.
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        ' While this flag is True, the check-box CheckStateChanged handlers skip ModifyFrames. Any
        ' event raised while the designer code runs is therefore ignored.
        IsInitialising = True

        InitializeComponent()

        IsInitialising = False

        gEventProgress = gEventProgress
    End Sub

#End Region

#Region "Constants / enums"
    Public Enum enumSource
        trOpenFiles = 0
        trFolder = 1
    End Enum

#End Region

#Region "Class Level Declarations"
    Private mblnIsInitialising As Boolean
    Private mblnCancelled As Boolean
    ''' <summary>
    ''' Step numbers start at 1. The matching fraStep frame index is always the step minus 1.
    ''' </summary>
    Private Enum enumStep
        trStep1 = 1
        trStep2 = 2
        trStep3 = 3
    End Enum
    ''' <summary>
    ''' Used only as the "%End" value in the window caption.
    ''' </summary>
    Private Const c_mlngTotalSteps As Integer = 3
    Private mlngCurrentStep As Integer
    ''' <summary>
    ''' Indices into the cmdNav control array. cmdNav_Click dispatches on them and SetNavBtns
    ''' enables or disables buttons by them. The F1 handler assumes Help is index 0.
    ''' </summary>
    Private Const c_mlngHelpButtonIndex As Integer = 0
    Private Const c_mlngCancelButtonIndex As Integer = 1
    Private Const c_mlngBackButtonIndex As Integer = 2
    Private Const c_mlngNextButtonIndex As Integer = 3
    Private Const c_mlngFinishButtonIndex As Integer = 4
    ''' <summary>
    ''' Left offset that moves a step frame out of view while it is not the current step.
    ''' </summary>
    Private Const c_mlngFramePosition As Integer = -10000
    Private Const c_mstrFolderDelimiter As String = "\"
    Private Const c_mstrFolderDelimiterForHTML As String = "/"
#End Region

#Region "Public properties"
    ''' <summary>
    ''' Unlike TargetRoot, HeaderPage and FooterPage, this returns the text untrimmed, so it is
    ''' saved to the registry exactly as typed.
    ''' </summary>
    Friend ReadOnly Property BackupRoot() As String
        Get
            With txtBackupFolder
                BackupRoot = .Text
            End With
        End Get
    End Property
    Friend ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = mblnCancelled
        End Get
    End Property
    ''' <summary>
    ''' Trimmed text, used only when saving. The validation methods read the text boxes directly and
    ''' untrimmed.
    ''' </summary>
    Friend ReadOnly Property HeaderPage() As String
        Get
            HeaderPage = Trim(txtHeaderpage.Text)
        End Get
    End Property
    Friend ReadOnly Property FooterPage() As String
        Get
            FooterPage = Trim(txtFooterPage.Text)
        End Get
    End Property
    Friend ReadOnly Property TargetRoot() As String
        Get
            TargetRoot = Trim(txtTargetFolder.Text)
        End Get
    End Property
    ''' <summary>
    ''' Only Checked gives True; Indeterminate and Unchecked both give False.
    ''' </summary>
    Friend ReadOnly Property BackupHTML() As Boolean
        Get
            Dim intBackupOriginals As Short = chkBackUp.CheckState
            If intBackupOriginals = System.Windows.Forms.CheckState.Checked Then
                BackupHTML = True
            Else
                BackupHTML = False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Uses CheckBox.Checked, which is also True for the Indeterminate state. The other Boolean
    ''' properties here compare against CheckState.Checked only.
    ''' </summary>
    Friend ReadOnly Property ExportModifiedFilesOnly() As Boolean
        Get
            Return chkExportModifiedFilesOnly.Checked
        End Get
    End Property
    Friend ReadOnly Property AddHeaderFooter() As Boolean
        Get
            Dim intAddHeaderFooter As Short = chkHeaderAndFooter.CheckState
            If intAddHeaderFooter = System.Windows.Forms.CheckState.Checked Then
                AddHeaderFooter = True
            Else
                AddHeaderFooter = False
            End If
        End Get
    End Property
    Friend ReadOnly Property AddMetadata() As Boolean
        Get
            If chkMetadata.CheckState = System.Windows.Forms.CheckState.Checked Then
                AddMetadata = True
            Else
                AddMetadata = False
            End If
        End Get
    End Property
    Friend ReadOnly Property IncludeProperties() As Boolean
        Get
            If chkIncludeProperties.CheckState = System.Windows.Forms.CheckState.Checked Then
                IncludeProperties = True
            Else
                IncludeProperties = False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the check box value even when ModifyFrames has disabled the box because the
    ''' installed Visio version is too old.
    ''' </summary>
    Friend ReadOnly Property UseVisio2002MouseOver() As Boolean
        Get
            If chkUseVisio2002MouseOver.CheckState = System.Windows.Forms.CheckState.Checked Then
                UseVisio2002MouseOver = True
            Else
                UseVisio2002MouseOver = False
            End If
        End Get
    End Property
    Friend ReadOnly Property UseDescriptionMouseOver() As Boolean
        Get
            If chkUseDescriptionMouseOver.CheckState = System.Windows.Forms.CheckState.Checked Then
                UseDescriptionMouseOver = True
            Else
                UseDescriptionMouseOver = False
            End If
        End Get
    End Property
    Friend ReadOnly Property UpdateHyperlinkCircleLinks() As Boolean
        Get
            If chkUpdateHyperlinkCircleLinks.CheckState = System.Windows.Forms.CheckState.Checked Then
                UpdateHyperlinkCircleLinks = True
            Else
                UpdateHyperlinkCircleLinks = False
            End If
        End Get
    End Property

#End Region

#Region "Private properties"
    Private Property IsInitialising As Boolean
        Get
            IsInitialising = mblnIsInitialising
        End Get
        Set(ByVal Value As Boolean)
            mblnIsInitialising = Value
        End Set
    End Property
    ''' <summary>
    ''' Converts the stored Integer to the enum implicitly, which Option Strict Off allows.
    ''' </summary>
    Private ReadOnly Property CurrentStep() As enumStep
        Get
            CurrentStep = mlngCurrentStep
        End Get
    End Property

#End Region

#Region "Private methods"
    ''' <summary>
    ''' The order matters. SetStep positions the frames and buttons for step 1, then the captions
    ''' are loaded, then PopulateControls sets the check boxes. ModifyFrames runs last so the
    ''' enabled state matches the loaded values even when no CheckStateChanged event fired, which
    ''' happens when a loaded value equals the designer default.
    ''' </summary>
    Private Sub InitialiseForm()
        ' This Sub initialises the Form
        SetStep(enumStep.trStep1)

        SetCaption()

        picLogo.Image = GetResourceBitmap(AssemblyConstants.enumResourceBitmapID.trAnalystEdition)
        lblStep(0).Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr1Info1Caption)
        lblStep(4).Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr1Info2Caption)

        fraFileLocations.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr2FileLocationsFrameCaption)
        lblTargetFolder.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr2TargetFolderCaption)
        cmdBrowse.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr2BrowseTargetButtonCaption)
        chkBackUp.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr2BackUpExistingFilesCaption)
        fraBackUpOption.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr2BackUpOptionsCaption)
        lblBackupFolder.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr2BackupRootLabelCaption)
        cmdBrowseBackup.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr2BrowseBackupButtonCaption)
        lblVersionInfo1.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr2BackupVersionInfoCaption)

        chkHeaderAndFooter.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr3AddHeaderAndFooterPageCaption)
        fraHeaderAndFooter.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr3HeaderAndFooterSettingCaption)
        lblHeader.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr3HeaderpageCaption)
        lblFooter.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr3FooterCaption)
        chkMetadata.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr3AddMetadataCaption)
        fraMetadata.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr3MetadataSettingsCaption)
        chkIncludeProperties.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr3MetadataIncludePropertiesCaption)
        chkUpdateHyperlinkCircleLinks.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HScr3ConvertHyperlinkCircleCaption)

        PopulateControls()

        ModifyFrames()

    End Sub
    ''' <summary>
    ''' Enables or disables each option group as a whole together with its inner controls. Disabling
    ''' leaves the text and check values in place, so the properties still return them.
    ''' </summary>
    Private Sub ModifyFrames()

        ' turn textboxes and 'advanced' buttons on or off
        ' depending on the state of the corresponding checkmarks

        Dim intBackupOriginals As Short = chkBackUp.CheckState
        Dim intAddHeaderFooter As Short = chkHeaderAndFooter.CheckState

        Dim intAddMetadata As Short = chkMetadata.CheckState

        If intBackupOriginals = System.Windows.Forms.CheckState.Checked Then
            fraBackUpOption.Enabled = True
            txtBackupFolder.Enabled = True
            cmdBrowseBackup.Enabled = True
        Else
            fraBackUpOption.Enabled = False
            txtBackupFolder.Enabled = False
            cmdBrowseBackup.Enabled = False
        End If

        If intAddHeaderFooter = System.Windows.Forms.CheckState.Checked Then
            fraHeaderAndFooter.Enabled = True
            txtHeaderpage.Enabled = True
            txtFooterPage.Enabled = True
            cmdHeaderPage.Enabled = True
            cmdFooterPage.Enabled = True
        Else
            fraHeaderAndFooter.Enabled = False
            txtHeaderpage.Enabled = False
            txtFooterPage.Enabled = False
            cmdHeaderPage.Enabled = False
            cmdFooterPage.Enabled = False
        End If

        If intAddMetadata = System.Windows.Forms.CheckState.Checked Then
            fraMetadata.Enabled = True
            chkIncludeProperties.Enabled = True
        Else
            fraMetadata.Enabled = False
            chkIncludeProperties.Enabled = False
        End If

        ' Depends only on the registered Visio version, not on any check box. With a version below
        ' Visio 2003 the mouse-over group is disabled.
        If VisioSupport.GetRegisteredVisioVersion >= VisioSupport.enumVisioVersion.trVisio2003 Then
            grpVisio2003.Enabled = True
            chkUseVisio2002MouseOver.Enabled = True
            chkUseDescriptionMouseOver.Enabled = True
        Else
            grpVisio2003.Enabled = False
            chkUseVisio2002MouseOver.Enabled = False
            chkUseDescriptionMouseOver.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Every value comes from the same HKCU key that UpdateRegistry writes, with a default used
    ''' when the value is absent. Backup, header/footer, metadata, include properties and
    ''' description mouse-over default to off. Hyperlink-circle conversion, 2002 mouse-over and
    ''' export-modified-only default to on. A stored value that CBool cannot convert throws
    ''' InvalidCastException, and nothing in this method catches it.
    ''' </summary>
    Private Sub PopulateControls()
        ' populate values from Registry.

        Dim varValue As String

        ' target root
        varValue = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Intranet", "")
        ' The VB Trim function returns an empty string for Nothing, so a missing value still
        ' leaves an empty text box.
        varValue = Trim(varValue)
        txtTargetFolder.Text = varValue

        ' back up existing files
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Backup", False)) = False Then
            chkBackUp.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            chkBackUp.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        'backup root
        varValue = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Backup Root", "")
        varValue = Trim(varValue)

        txtBackupFolder.Text = varValue

        'header and footer
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML AddHeaderAndFooter", False)) = False Then
            chkHeaderAndFooter.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            chkHeaderAndFooter.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        varValue = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Header file", "")
        varValue = Trim(varValue)
        txtHeaderpage.Text = varValue
        varValue = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Footer file", "")
        varValue = Trim(varValue)
        txtFooterPage.Text = varValue

        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Add Metadata", False)) = True Then
            chkMetadata.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkMetadata.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Include Properties", False)) = True Then
            chkIncludeProperties.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkIncludeProperties.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Convert Hyperlink Circle", True)) = True Then
            chkUpdateHyperlinkCircleLinks.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkUpdateHyperlinkCircleLinks.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Use Visio 2002 Mouse Over", True)) = True Then
            chkUseVisio2002MouseOver.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkUseVisio2002MouseOver.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Use Description Mouse Over", False)) = True Then
            chkUseDescriptionMouseOver.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkUseDescriptionMouseOver.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Export Modified Files Only", True)) = True Then
            chkExportModifiedFilesOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkExportModifiedFilesOnly.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Writes back the same value names PopulateControls reads, so the next time the wizard loads
    ''' it restores these choices. The Boolean properties are stored as Booleans and read back
    ''' through CBool. The "Last HTML Header/Footer Path" values are saved by the browse handlers,
    ''' not here.
    ''' </summary>
    Private Sub UpdateRegistry()
        Dim strValue As String

        strValue = TargetRoot
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Intranet", strValue)
        strValue = BackupRoot
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Backup Root", strValue)
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Backup", BackupHTML)
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML AddHeaderAndFooter", AddHeaderFooter)
        strValue = HeaderPage
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Header file", strValue)
        strValue = FooterPage
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Footer file", strValue)
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Add Metadata", AddMetadata)
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Include Properties", IncludeProperties)
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Convert Hyperlink Circle", UpdateHyperlinkCircleLinks)
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Use Visio 2002 Mouse Over", UseVisio2002MouseOver)
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Use Description Mouse Over", UseDescriptionMouseOver)
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Export Modified Files Only", ExportModifiedFilesOnly)

    End Sub

    ''' <summary>
    ''' Steps 1 and 2 pass with no checks, so Next from those steps always advances. On step 3 with
    ''' headers and footers turned on, the header is checked first and the footer only if the header
    ''' passed. Focus goes to whichever box failed. Example: a valid header and a missing footer
    ''' file make ValidateFooter report the error, focus moves to txtFooterPage, and the result is
    ''' False. With headers and footers turned off, the result is True.
    ''' </summary>
    Private Function ValidateSettings() As Boolean
        ' This Function validates the settings displayed on the form
        ValidateSettings = True

        Select Case CurrentStep
            Case enumStep.trStep1

            Case enumStep.trStep2

            Case enumStep.trStep3
                ' add header and footer
                If AddHeaderFooter = True Then
                    ValidateSettings = ValidateHeader()
                End If

                If ValidateSettings = True Then
                    If AddHeaderFooter = True Then
                        ValidateSettings = ValidateFooter()
                    End If

                    If ValidateSettings = False Then
                        txtFooterPage.Focus()
                    End If
                Else
                    txtHeaderpage.Focus()
                End If

        End Select

    End Function
    ''' <summary>
    ''' Passes the raw header text to clsExportToHTML.ValidateHeaderFooter and maps its result. A
    ''' valid path and an empty path (trFileNotSpecified) both pass. The three file errors build a
    ''' message whose "%FileType%" placeholder is replaced, case-insensitively, with "header", and
    ''' the message is reported through gEventProgress. Any other result, including
    ''' trFolderNotSpecified, leaves blnOK at its default False and reports with no message text.
    ''' </summary>
    Private Function ValidateHeader() As Boolean
        Dim objOutput As clsExportToHTML = Nothing
        Dim blnOK As Boolean
        Dim strMessageText As String = Nothing
        Dim strFooter As String

        objOutput = New clsExportToHTML
        strFooter = txtHeaderpage.Text
        Select Case objOutput.ValidateHeaderFooter(strFooter)
            Case ProcessNavigatorConstants.enumPathValidation.trValid, ProcessNavigatorConstants.enumPathValidation.trFileNotSpecified
                blnOK = True
            Case ProcessNavigatorConstants.enumPathValidation.trFileDoesNotExist
                blnOK = False
                strMessageText = GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgFileDoesNotExist)
                strMessageText = Replace(strMessageText, "%FileType%", "header", , , CompareMethod.Text)
            Case ProcessNavigatorConstants.enumPathValidation.trFileNotReadable
                blnOK = False
                strMessageText = GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgPathNotReadable)
                strMessageText = Replace(strMessageText, "%FileType%", "header", , , CompareMethod.Text)
            Case ProcessNavigatorConstants.enumPathValidation.trFileWrongType
                blnOK = False
                strMessageText = GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgFileWrongType)
                strMessageText = Replace(strMessageText, "%FileType%", "header", , , CompareMethod.Text)
            Case ProcessNavigatorConstants.enumPathValidation.trFolderNotSpecified
        End Select

        If blnOK = False Then
            gEventProgress.ReportEvent(strMessageText)
        End If

        Return blnOK
    End Function
    ''' <summary>
    ''' Mirrors ValidateHeader for the footer box, substituting "footer" into the messages. Any
    ''' change to the accepted results should be made in both methods.
    ''' </summary>
    Private Function ValidateFooter() As Boolean
        Dim objOutput As clsExportToHTML = Nothing
        Dim blnOK As Boolean
        Dim strMessageText As String = Nothing
        Dim strFooter As String

        objOutput = New clsExportToHTML
        strFooter = txtFooterPage.Text
        Select Case objOutput.ValidateHeaderFooter(strFooter)
            Case ProcessNavigatorConstants.enumPathValidation.trValid, ProcessNavigatorConstants.enumPathValidation.trFileNotSpecified
                blnOK = True
            Case ProcessNavigatorConstants.enumPathValidation.trFileDoesNotExist
                blnOK = False
                strMessageText = GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgFileDoesNotExist)
                strMessageText = Replace(strMessageText, "%FileType%", "footer", , , CompareMethod.Text)
            Case ProcessNavigatorConstants.enumPathValidation.trFileNotReadable
                blnOK = False
                strMessageText = GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgPathNotReadable)
                strMessageText = Replace(strMessageText, "%FileType%", "footer", , , CompareMethod.Text)
            Case ProcessNavigatorConstants.enumPathValidation.trFileWrongType
                blnOK = False
                strMessageText = GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgFileWrongType)
                strMessageText = Replace(strMessageText, "%FileType%", "footer", , , CompareMethod.Text)
            Case ProcessNavigatorConstants.enumPathValidation.trFolderNotSpecified
        End Select

        If blnOK = False Then
            gEventProgress.ReportEvent(strMessageText)
        End If

        Return blnOK
    End Function

#End Region

#Region "Event handlers"

    ''' <summary>
    ''' Each option check box re-runs ModifyFrames so its group follows the new state once
    ''' initialisation is over.
    ''' </summary>
    Private Sub chkBackUp_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBackUp.CheckStateChanged
        If Not IsInitialising Then
            ModifyFrames()
        End If
    End Sub
    Private Sub chkCoverPage_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Not IsInitialising Then
            ModifyFrames()
        End If
    End Sub

    Private Sub chkHeaderAndFooter_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHeaderAndFooter.CheckStateChanged
        If Not IsInitialising Then
            ModifyFrames()
        End If
    End Sub
    Private Sub chkMetadata_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMetadata.CheckStateChanged
        If Not IsInitialising Then
            ModifyFrames()
        End If
    End Sub
    ''' <summary>
    ''' The folder dialog starts at the trimmed current target text. An empty result from
    ''' BrowseForFolder2 leaves the text box unchanged, and any exception is reported rather than
    ''' propagated.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        Try
            Dim strFolder As String

            strFolder = txtTargetFolder.Text
            strFolder = Trim(strFolder)

            strFolder = BrowseForFolder2(Me, GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HTargetFolderMsg), strFolder)

            If strFolder <> "" Then
                txtTargetFolder.Text = strFolder
            End If
        Catch ex As Exception
            Dim strMsg As String
            strMsg = "An error occurred when browsing to the target folder."
            gEventProgress.RaiseUnanticipatedException(strMsg, ex)
        End Try


    End Sub
    ''' <summary>
    ''' Same pattern as cmdBrowse_Click, applied to the backup folder box.
    ''' </summary>
    Private Sub cmdBrowseBackup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseBackup.Click
        Try
            Dim strFolder As String

            strFolder = txtBackupFolder.Text
            strFolder = Trim(strFolder)

            strFolder = BrowseForFolder2(Me, GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HBackupFolderMsg), strFolder)
            If strFolder <> "" Then
                txtBackupFolder.Text = strFolder
            End If
        Catch ex As Exception
            Dim strMsg As String
            strMsg = "An error occurred when browsing to the backup folder."
            gEventProgress.RaiseUnanticipatedException(strMsg, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The dialog starts at the current footer path or, when the box is empty, at the last footer
    ''' path saved in the registry. A chosen file is written back as that last path, so later
    ''' browsing from an empty box starts there.
    ''' </summary>
    Private Sub cmdFooterPage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFooterPage.Click
        Dim strFile As String

        Try
            If txtFooterPage.Text <> "" Then
                strFile = txtFooterPage.Text
            Else
                strFile = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last HTML Footer Path", "")
            End If
            strFile = frmMain.DefInstance.GetFile(GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HFooterPageFileMsg), ProcessNavigatorConstants.trFileType.intHTMLorTextFiles, ProcessNavigatorConstants.trDialogFlags.intOkayIfExists, ProcessNavigatorConstants.trdlgType.intOpen, strFile, False)

            If strFile <> "" Then
                txtFooterPage.Text = strFile
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last HTML Footer Path", txtFooterPage.Text)
            End If
        Catch ex As Exception
            Dim strMsg As String
            strMsg = "An error occurred when browsing to the Footer Page file."
            gEventProgress.RaiseUnanticipatedException(strMsg, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as cmdFooterPage_Click for the header page, using its own "Last HTML Header
    ''' Path" registry value.
    ''' </summary>
    Private Sub cmdHeaderPage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHeaderPage.Click
        Dim strFile As String

        Try
            If txtHeaderpage.Text <> "" Then
                strFile = txtHeaderpage.Text
            Else
                strFile = RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last HTML Header Path", "")
            End If
            strFile = frmMain.DefInstance.GetFile(GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HHeaderPageFileMsg), ProcessNavigatorConstants.trFileType.intHTMLorTextFiles, ProcessNavigatorConstants.trDialogFlags.intOkayIfExists, ProcessNavigatorConstants.trdlgType.intOpen, strFile, False)

            If strFile <> "" Then
                txtHeaderpage.Text = strFile
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last HTML Header Path", txtHeaderpage.Text)
            End If
        Catch ex As Exception
            Dim strMsg As String
            strMsg = "An error occurred when browsing to the Header Page file."
            gEventProgress.RaiseUnanticipatedException(strMsg, ex)
        End Try

    End Sub


    ''' <summary>
    ''' Dispatches on the index of the clicked button in the cmdNav control array. Back, Next and
    ''' Finish each have their own Try, so errors report a message specific to that action. The
    ''' outer Try covers Help, Cancel and the index lookup.
    ''' </summary>
    Private Sub cmdNav_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNav.Click
        Dim Index As Short = cmdNav.GetIndex(eventSender)

        Try
            Dim lngNewStep As enumStep

            Select Case Index
                Case c_mlngHelpButtonIndex ' help
                    ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trHTMLHelp, True)
                Case c_mlngCancelButtonIndex ' cancel
                    mblnCancelled = True
                    Me.Hide()
                Case c_mlngBackButtonIndex ' back
                    Try
                        ' Back is disabled on step 1 by SetNavBtns, so this never goes below step
                        ' 1 from the button.
                        lngNewStep = CurrentStep - 1
                        SetStep(lngNewStep)
                    Catch ex As Exception
                        Dim strMsg As String
                        strMsg = "An error occurred when trying to navigate to the previous step in the wizard."
                        gEventProgress.RaiseUnanticipatedException(strMsg, ex)
                    End Try
                Case c_mlngNextButtonIndex ' next
                    Try
                        ' Next is disabled on step 3, so this moves only from 1 to 2 or from 2 to
                        ' 3.
                        If ValidateSettings() Then
                            lngNewStep = CurrentStep + 1
                            SetStep(lngNewStep)
                        End If
                    Catch ex As Exception
                        Dim strMsg As String
                        strMsg = "An error occurred when trying to navigate to the next step in the wizard."
                        gEventProgress.RaiseUnanticipatedException(strMsg, ex)
                    End Try

                Case c_mlngFinishButtonIndex ' finish
                    Try
                        ' Settings are saved only after step-3 validation passes. On failure the
                        ' form stays open with focus on the bad field, and Cancelled stays
                        ' unchanged.
                        If ValidateSettings() Then
                            UpdateRegistry()
                            Me.Hide()
                        End If
                    Catch ex As Exception
                        Dim strMsg As String
                        strMsg = "An error occurred when trying to complete the HTML export."
                        gEventProgress.RaiseUnanticipatedException(strMsg, ex)
                    End Try
            End Select

        Catch ex As Exception
            Dim strMsg As String
            strMsg = "An error occurred in the Export to HTML wizard."
            gEventProgress.RaiseUnanticipatedException(strMsg, ex)
        End Try

    End Sub

    ''' <summary>
    ''' F1 is routed through the Help branch of cmdNav_Click by passing button 0 as the sender.
    ''' GetIndex therefore resolves it to c_mlngHelpButtonIndex.
    ''' </summary>
    Private Sub frmHTMLWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        Try
            ' F1 = help
            If KeyCode = System.Windows.Forms.Keys.F1 Then
                cmdNav_Click(cmdNav.Item(0), New System.EventArgs)
            End If
        Catch ex As Exception
            Dim strMsg As String
            strMsg = "An error occurred in processing key strokes in the Export to HTML wizard."
            gEventProgress.RaiseUnanticipatedException(strMsg, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Shows the frame whose index equals the step minus 1 at Left 0 and enabled. Every other frame
    ''' is moved to -10000 and disabled, so it cannot take focus. Example: step 2 puts fraStep(1) at
    ''' 0 and fraStep(0) and fraStep(2) at -10000. The caption and buttons are refreshed afterwards
    ''' because both read CurrentStep.
    ''' </summary>
    Private Sub SetStep(ByRef lngStep As enumStep)
        Dim cntr As Integer

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        mlngCurrentStep = lngStep

        For cntr = 0 To fraStep.Count() - 1
            If cntr = (CurrentStep - 1) Then
                fraStep(cntr).Left = 0
                fraStep(cntr).Enabled = True
            Else
                fraStep(cntr).Left = c_mlngFramePosition
                fraStep(cntr).Enabled = False
            End If
        Next

        SetCaption()
        SetNavBtns()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Help and Cancel are never touched here and keep their designer state. Step 1 allows only
    ''' Next, step 2 allows Next and Back, and step 3 allows Back and Finish.
    ''' </summary>
    Private Sub SetNavBtns()
        Select Case CurrentStep
            Case enumStep.trStep1
                cmdNav(c_mlngNextButtonIndex).Enabled = True
                cmdNav(c_mlngBackButtonIndex).Enabled = False
                cmdNav(c_mlngFinishButtonIndex).Enabled = False
            Case enumStep.trStep2
                cmdNav(c_mlngNextButtonIndex).Enabled = True
                cmdNav(c_mlngBackButtonIndex).Enabled = True
                cmdNav(c_mlngFinishButtonIndex).Enabled = False
            Case enumStep.trStep3
                cmdNav(c_mlngNextButtonIndex).Enabled = False
                cmdNav(c_mlngBackButtonIndex).Enabled = True
                cmdNav(c_mlngFinishButtonIndex).Enabled = True
        End Select
    End Sub
    ''' <summary>
    ''' Fills the "%Start" and "%End" placeholders of the resource caption. For step 2 this gives 2
    ''' and 3. These Replace calls use the default case-sensitive comparison, unlike the
    ''' "%FileType%" replacements.
    ''' </summary>
    Private Sub SetCaption()
        Dim strFormCaption As String

        strFormCaption = GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2HWizardStep)
        strFormCaption = Replace(strFormCaption, "%Start", CurrentStep)
        strFormCaption = Replace(strFormCaption, "%End", c_mlngTotalSteps)
        Me.Text = strFormCaption
    End Sub
    ''' <summary>
    ''' Load runs the first time an instance is shown, so the registry is read once per instance.
    ''' Re-showing a hidden instance keeps the values currently in the controls.
    ''' </summary>
    Private Sub frmHTMLWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        InitialiseForm()
    End Sub
    ''' <summary>
    ''' Each of the four path text boxes calls SelectText with itself whenever it receives focus.
    ''' </summary>
    Private Sub txtBackUpFolder_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBackupFolder.Enter
        SelectText(txtBackupFolder)
    End Sub
    Private Sub txtFooterPage_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFooterPage.Enter
        SelectText(txtFooterPage)
    End Sub
    Private Sub txtHeaderpage_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHeaderpage.Enter
        SelectText(txtHeaderpage)
    End Sub
    Private Sub txtTargetFolder_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTargetFolder.Enter
        SelectText(txtTargetFolder)
    End Sub

#End Region

End Class
