Option Explicit On

Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Net
Imports System.ComponentModel
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Public Class frmConfigure

    ''' <summary>
    ''' The values must match the order in which the tab pages are added to tabctrlConfigure. The
    ''' validators use tabFileLocations as a SelectedIndex.
    ''' </summary>
    Private Enum ConfigureTabs As Long

        tabGeneral = 0
        tabFileLocations = 1
        tabDrilldown = 2
        tabTipWindows = 3
        tabSoftwareControl = 4

    End Enum

    ''' <summary>
    ''' One result per file check, in the order tested: name present, extension, existence,
    ''' readability.
    ''' </summary>
    Private Enum enumValidation As Integer

        trPassed = 0
        trFileNotReadable = 1
        trIncorrectExtension = 2
        trFileDoesNotExist = 3

    End Enum


    ''' <summary>
    ''' Also used as the form's Name in the designer.
    ''' </summary>
    Private Const c_mstrModuleName As String = "frmConfigure"

    Private mintCurFrame As Short

    'Keep track of whether various values have been changed
    'so that we can tell what actions to take when this form is closed.
    Private mblnShowLevelChanged As Boolean
    Private mblnAdditionalInfoChanged As Boolean
    Private mblnShowIDEFChanged As Boolean
    Private mblnAutoUpgradeChanged As Boolean
    Private mblnShowProgressChanged As Boolean
    Private mblnShowRACIChanged As Boolean
    Private mblnLoggingChanged As Boolean

    'Help Desk module tag
    Private Const c_mlngHelpContextID As Integer = 6

    Private Sub chkShowIDEF_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowIDEF.CheckStateChanged

        'We now set a flag to indicate that this option has been changed.
        'The action will be taken when the cmdOK button is clicked.
        mblnShowIDEFChanged = True

    End Sub

    ''' <summary>
    ''' Nothing has been written yet unless Update was clicked, so closing discards all edits.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

        ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trConfigureHelp, True)

    End Sub

    ''' <summary>
    ''' Saves every option to the registry and applies some of them to open maps. The dialog closes
    ''' only when all three file checks pass. When a check fails, the form stays open on the File
    ''' Locations tab with the failing box focused.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' blnValue is reused for every setting. Each block assigns it on both branches before
        ' writing, so no earlier value carries over.
        Dim blnValue As Boolean
        Dim blnContinue As Boolean


        'If the show level options has been changed then update the registry
        'and ensure the show level or ID is updated for all maps.
        If mblnShowLevelChanged = True Then

            'Update the register.
            If Me.chkShowLevel.CheckState = System.Windows.Forms.CheckState.Checked Then
                blnValue = True
            Else
                blnValue = False
            End If
            ' The four settings above the file checks (ShowLevelAndID, the additional info choice,
            ' ShowIDEFTab, ShowRACITab) are written first. They are saved even if a file check
            ' below fails and the dialog stays open.
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                "ShowLevelAndID", blnValue)

            'Ensure that the change is updated (i.e. show level or ID)
            If Not gProcessObjects Is Nothing Then
                ' Open maps are refreshed only when the process objects and their map collection
                ' exist. Otherwise only the registry value changes.
                If Not gProcessObjects.Maps Is Nothing Then
                    gProcessObjects.Maps.SetShowLevelAndID(blnValue)
                End If
            End If

        End If

        'If the additional info options have been changed then update
        'the registry and ensure the correct settings are used for all maps.
        If mblnAdditionalInfoChanged = True Then

            'Update the register with the required info.
            If optAdditionalInfoIDLevel.Checked = True Then
                ' If neither radio button is checked, ActivityAdditionalInfo keeps its current
                ' value. The maps below are still refreshed with it.
                ProcessNavigatorSupport.ActivityAdditionalInfo = ProcessNavigatorConstants.enumActivityAdditionalInfo.trIDAndLevel
            ElseIf optAdditionalInfoResponsibility.Checked = True Then
                ProcessNavigatorSupport.ActivityAdditionalInfo = ProcessNavigatorConstants.enumActivityAdditionalInfo.trInfoBox
            End If

            'Ensure that the change is updated 
            'i.e. display ID and level or responsibility
            If Not gProcessObjects Is Nothing Then
                If Not gProcessObjects.Maps Is Nothing Then
                    gProcessObjects.Maps.SetAdditionalInfo(ProcessNavigatorSupport.ActivityAdditionalInfo)
                End If
            End If

        End If

        'If the show level options has been changed then update the registry.
        If mblnShowIDEFChanged = True Then

            'Update the register.
            If Me.chkShowIDEF.CheckState = System.Windows.Forms.CheckState.Checked Then
                blnValue = True
            Else
                blnValue = False
            End If
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                "ShowIDEFTab", blnValue)

        End If

        'If the Use the RACI Tab option has been changed then update the registry.
        'N.B. - This will not automatically hide or display the R&R tab.
        If mblnShowRACIChanged = True Then

            'Update the register.
            If Me.chkShowRACI.CheckState = System.Windows.Forms.CheckState.Checked Then
                blnValue = True
            Else
                blnValue = False
            End If
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                "ShowRACITab", blnValue)

        End If

        'OK, validate that the XML Properties Location is correct otherwise flag an error.
        'No need to move on to validate that the Template Location is correct if there is a problem with the properties location.
        'NB - If the validation routine detects any errors then it raises the errors for the user.
        blnContinue = ValidateXMLPropertiesLocation()

        ' The checks run in a fixed order: properties, then template, then stencil. The first
        ' failure stops the rest, so the user sees only one error message per click.
        If blnContinue = True Then

            'No problem with properties location, so save it in the Registry.
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                "Properties XML File", Me.txtProperties.Text)

            'Save server properties file location as well
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                "Server Properties File", Me.txtServerPropertiesFile.Text)

            'Validate that the Template location is correct otherwise flag an error.
            'No need to move on to validate that the Stencil location is correct if there is a problem with the template location.
            blnContinue = ValidateTemplateLocation()

            ' TemplateFileName is assigned before the stencil is checked. It therefore keeps the
            ' new template even when the stencil check then fails.
            If blnContinue = True Then

                'Also saves it in the mdlMain, has to be done that way as it is also used elsewhere.
                ProcessNavigatorSupport.TemplateFileName = Me.txtTemplate.Text

                'FIR455:
                'Validate that the new Stencil Location is correct otherwise flag an error.
                'No need to move on to update registry and property variables if there is a problem with the stencil location.
                blnContinue = ValidateStencilLocation()

                If blnContinue = True Then

                    'Also saves it in the mdlMain previously, has to be done that way as it is also used elsewhere.
                    ProcessNavigatorSupport.StencilFileName = Me.txtStencil.Text

                    'Update the 'fetch on start up' flag.
                    If Me.chkFetchOnStartUp.CheckState = System.Windows.Forms.CheckState.Checked Then
                        blnValue = True
                    Else
                        blnValue = False
                    End If
                    ' Every value written from here on depends on all three file checks passing.
                    RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                        "Sync Server Properties on Startup", blnValue)

                    'Store the value for Alert.
                    If Me.chkAlert.CheckState = System.Windows.Forms.CheckState.Checked Then
                        blnValue = True
                    Else
                        blnValue = False
                    End If

                    RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                        "Alert Invalid", blnValue)

                    'So no problem with the template and stencil file locations.
                    'Put anymore code below here, so that we don't try and assign any other variables if there is a problem.
                    If blnContinue = True Then

                        'Store the value for AutoRoles.
                        If Me.chkAutoRoles.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Auto-fill Node Roles", blnValue)

                        'Store the value for Auto Version.
                        If Me.chkAutoVersion.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Auto-fill Node Version Management", blnValue)

                        'Store the value for Double Click Warning.
                        If Me.chkWarning.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Show Double-Click Warning", blnValue)

                        'Store the value for Delete orphans.
                        If Me.chkDelOrphans.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Delete Orphans", blnValue)

                        'Store the value for Unconnected orphans.
                        If Me.chkUnconnected.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Unconnected Orphans", blnValue)

                        'Store the value for name the page from the activity.
                        If Me.chkNamePage.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Name Page as processobjects.activity", blnValue)

                        'Store the value for automatically adding a shadow on open.
                        If Me.chkAutoShadow.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Auto Add Shadow", blnValue)

                        'Store the value for showing Tip Window on creation of a new Activity.
                        If Me.chkShowNewActivity.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Show on Activity", blnValue)

                        'Store the value for showing Tip Window on creation of a new Decision.
                        If Me.chkShowNewDecision.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Show on Decision", blnValue)

                        'Store the value for showing Tip Window on creation of a new External Deliverable.
                        If Me.chkShowNewExtDeliverable.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Show on ExtDeliverable", blnValue)

                        'Store the value for showing Tip Window on creation of a new Internal Deliverable.
                        If Me.chkShowNewIntDeliverable.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Show on IntDeliverable", blnValue)

                        'Store the value for showing Tip Window on creation of a new Connector.
                        If Me.chkShowNewConnector.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Show on Connector", blnValue)

                        'Store the value for showing Tip Window on creation of a new Node.
                        If Me.chkShowNewNode.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                             "Show on Node", blnValue)

                        'Store the value for showing the progress windows.
                        If mblnShowProgressChanged = True Then
                            ' Show Progress is written only if the user toggled it. Otherwise the
                            ' registry is left alone, and Load's default of True still applies
                            ' when no value exists.
                            If Me.chkShowProgress.CheckState = System.Windows.Forms.CheckState.Checked Then
                                blnValue = True
                            Else
                                blnValue = False
                            End If
                            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                                "Show Progress", blnValue)
                        End If

                        'Store the value for auto-expanding property groups.
                        If Me.chkPropGroupExpand.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                           "Expand Property Groups", blnValue)

                        'Store the value for automatically populating the properties after adding a Tip Window item.
                        If Me.chkAutoPopProperties.CheckState = System.Windows.Forms.CheckState.Checked Then
                            blnValue = True
                        Else
                            blnValue = False
                        End If
                        ' chkAutoPopProperties is hidden in the designer but is still loaded and
                        ' saved like the visible options.
                        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
                            "Auto-Pop Properties", blnValue)

                    End If
                End If

            End If

        End If

        ' The cursor is restored on both the success and the failure path, before any Close.
        Cursor.Current = Cursors.Default

        If blnContinue = True Then Me.Close()

    End Sub

    Private Sub cmdProperties_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProperties.Click

        Dim dlgOpenXML As New CommonDialog

        Dim Ret As String = dlgOpenXML.OpenXMLFile("Select the XML File", False, txtProperties.Text)
        If Ret <> "" Then
            txtProperties.Text = Ret
        End If

    End Sub

    Private Sub cmdRegister_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRegister.Click

        mdlMain.About()

    End Sub

    Private Sub cmdTemplate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTemplate.Click

        Dim dlgTemplate As New CommonDialog

        Dim Ret As String = dlgTemplate.OpenVisioTemplate("Select the Visio Template File", False, txtTemplate.Text)
        If Ret <> "" Then
            txtTemplate.Text = Ret
        End If

    End Sub

    Private Sub cmdStencil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStencil.Click

        Dim dlgStencil As New CommonDialog

        Dim Ret As String = dlgStencil.OpenVisioStencil("Select the Visio Stencil File", False, txtStencil.Text)
        If Ret <> "" Then
            txtStencil.Text = Ret
        End If

    End Sub

    Private Sub cmdUpdates_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdates.Click

        ProcessNavigatorSupport.CheckForUpdates()

    End Sub

    ''' <summary>
    ''' Reads every option from the registry or from ProcessNavigatorSupport each time the form
    ''' opens. Cancel can therefore just close without undoing anything.
    ''' </summary>
    Private Sub frmConfigure_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'NB - All values have to be read in from the registry here so they can be cancelled.
        Dim strStencilPath As String
        Dim strTemplatePath As String
        Dim strPropertiesXMLPath As String
        Dim strServerPropertiesPath As String

        'First the 'Show Level' options.
        '-------------------------------
        'Show Level and ID flag.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "ShowLevelAndID", CStr(False))) = True Then
            Me.chkShowLevel.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkShowLevel.CheckState = Windows.Forms.CheckState.Unchecked
        End If
        ' Setting CheckState above fires CheckStateChanged whenever the loaded value differs from
        ' the designer default. The change flag must be cleared after the control is set, or a
        ' plain OK would be treated as a user change.
        mblnShowLevelChanged = False

        'Additional Info option.
        Select Case ProcessNavigatorSupport.ActivityAdditionalInfo
            ' If the stored value matches neither case, no radio button is selected.
            ' mblnAdditionalInfoChanged then stays False until the user picks one.
            Case ProcessNavigatorConstants.enumActivityAdditionalInfo.trIDAndLevel
                optAdditionalInfoIDLevel.Checked = True
            Case ProcessNavigatorConstants.enumActivityAdditionalInfo.trInfoBox
                optAdditionalInfoResponsibility.Checked = True
        End Select
        ' Cleared after the radio button is set, because setting Checked fires CheckedChanged.
        mblnAdditionalInfoChanged = False


        'Then the IDEF Options
        '----------------------
        'Show IDEF0 buttons.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "ShowIDEFTab", CStr(False))) = True Then
            Me.chkShowIDEF.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkShowIDEF.CheckState = Windows.Forms.CheckState.Unchecked
        End If
        mblnShowIDEFChanged = False

        'Show RACI tab.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "ShowRACITab", CStr(False))) = True Then
            Me.chkShowRACI.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkShowRACI.CheckState = Windows.Forms.CheckState.Unchecked
        End If
        mblnShowRACIChanged = False

        'Then the File Locations
        '-----------------------

        strPropertiesXMLPath = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Properties XML File", FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorSupport.ProcessNavigatorFolder) & "Properties.xml"))
        ' When no registry value exists, the properties path defaults to Properties.xml in the
        ' Process Navigator folder. The server path defaults to empty.
        strServerPropertiesPath = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Server Properties File", ""))

        txtProperties.Text = strPropertiesXMLPath
        txtServerPropertiesFile.Text = strServerPropertiesPath

        'Template File.
        strTemplatePath = ProcessNavigatorSupport.TemplateFileName
        ' The template and stencil paths come from ProcessNavigatorSupport, not straight from the
        ' registry. cmdOK writes them back through the same properties.
        txtTemplate.Text = strTemplatePath

        'Stencil File.
        strStencilPath = ProcessNavigatorSupport.StencilFileName
        txtStencil.Text = strStencilPath


        'Fetch on start up
        If CBool(RegistryInterface.ReadValue _
        (Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Sync Server Properties on Startup", CStr(False))) = True Then
            Me.chkFetchOnStartUp.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkFetchOnStartUp.CheckState = Windows.Forms.CheckState.Unchecked
        End If


        'The Alert
        '---------
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Alert Invalid", CStr(True))) = True Then
            ' Defaults when a value is missing: Alert, Double-Click Warning, Unconnected Orphans,
            ' Name Page, Auto Add Shadow, all tip windows, Show Progress, Expand Property Groups
            ' and Auto-Pop Properties are on. All other options are off.
            Me.chkAlert.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkAlert.CheckState = Windows.Forms.CheckState.Unchecked
        End If


        'Then the Tip windows
        '---------------------
        'Auto-fill node roles.

        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Auto-fill Node Roles", False)) = True Then
            Me.chkAutoRoles.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkAutoRoles.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'Auto-fill node version management.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Auto-fill Node Version Management", False)) = True Then
            Me.chkAutoVersion.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkAutoVersion.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'Show warning when editing
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Show Double-Click Warning", CStr(True))) = True Then
            Me.chkWarning.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkWarning.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'Then, the Drill-Down Options
        '----------------------------
        'Delete orphans.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Delete Orphans", CStr(False))) = True Then
            Me.chkDelOrphans.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkDelOrphans.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'Unconnected orphans.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Unconnected Orphans", CStr(True))) = True Then
            Me.chkUnconnected.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkUnconnected.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'Name new page as Activity.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Name Page as processobjects.activity", CStr(True))) = True Then
            ' The value name "Name Page as processobjects.activity" must stay identical to the one
            ' written in cmdOK_Click, or the saved setting is never read back.
            Me.chkNamePage.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkNamePage.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'Automatically add a shadow on page drill-down.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Auto Add Shadow", CStr(True))) = True Then
            Me.chkAutoShadow.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkAutoShadow.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'New Activity.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Show on Activity", CStr(True))) = True Then
            Me.chkShowNewActivity.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkShowNewActivity.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'New Decision.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Show on Decision", CStr(True))) = True Then
            Me.chkShowNewDecision.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkShowNewDecision.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'New IntDeliverable.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Show on IntDeliverable", CStr(True))) = True Then
            Me.chkShowNewIntDeliverable.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkShowNewIntDeliverable.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'New External Deliverable.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Show on ExtDeliverable", CStr(True))) = True Then
            Me.chkShowNewExtDeliverable.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkShowNewExtDeliverable.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'New Connector.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Show on Connector", CStr(True))) = True Then
            Me.chkShowNewConnector.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkShowNewConnector.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'New Node.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Show on Node", CStr(True))) = True Then
            Me.chkShowNewNode.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkShowNewNode.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'Show progress windows.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
            "Show Progress", True)) = True Then
            Me.chkShowProgress.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkShowProgress.CheckState = Windows.Forms.CheckState.Unchecked
        End If
        ' Cleared after the control is set, for the same reason as the other change flags.
        mblnShowProgressChanged = False

        'Expand element property groups.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
           "Expand Property Groups", True)) = True Then
            Me.chkPropGroupExpand.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkPropGroupExpand.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'Auto-pop Properties after Tip Window Item added.
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", _
           "Auto-Pop Properties", True)) = True Then
            Me.chkAutoPopProperties.CheckState = Windows.Forms.CheckState.Checked
        Else
            Me.chkAutoPopProperties.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        'And finally, the software control.
        '----------------------------------

        mintCurFrame = 1

    End Sub

    ''' <summary>
    ''' Checks the properties path: it needs a file name, an XML extension (any case), an existing
    ''' file, and a readable file. On failure it shows the File Locations tab, focuses the box and
    ''' reports one message. It returns True only when every check passes.
    ''' </summary>
    Private Function ValidateXMLPropertiesLocation() As Boolean

        Dim enmResult As enumValidation

        'Retrieve the XML Properties File Name.  If the retrieved file name is a nullstring then raise an error
        'as we cannot really do much without a properties/server properties file name specified.
        If (FileSupport.GetFileName(txtProperties.Text) <> vbNullString) Then

            ' UCase makes the check case-insensitive, so "props.Xml" passes.
            If (UCase(FileSupport.GetExtension(txtProperties.Text)) = "XML") Then

                'Retrieved file name doesn't/does exist.
                If (FileSupport.FileExists(txtProperties.Text) = True) Then

                    'Retrieved file name does exist, so check if it is readable.
                    If (FileSupport.IsFileReadable(txtProperties.Text) = True) Then

                        'File is readable, so all appears to be OK.
                        enmResult = enumValidation.trPassed

                    Else

                        'File cannot be read so raise an error.
                        enmResult = enumValidation.trFileNotReadable

                    End If

                Else

                    'File does not exist so raise error
                    enmResult = enumValidation.trFileDoesNotExist

                End If

            Else

                'Not XML so flag errors.
                enmResult = enumValidation.trIncorrectExtension

            End If

        Else

            'No File specified so flag errors.
            enmResult = enumValidation.trFileDoesNotExist

        End If

        ' Every branch above sets enmResult, so the result never depends on its zero default.
        If (enmResult = enumValidation.trPassed) Then

            ValidateXMLPropertiesLocation = True

        Else

            'If we have got to this point then a problem was found with the Properties file location and/or name.
            'Move the Edit Box to have the focus and select the contents so the user can quickly change it.
            ValidateXMLPropertiesLocation = False
            ' The tab must be selected before Focus. A control on a tab page that is not showing
            ' cannot take the focus.
            tabctrlConfigure.SelectedIndex = ConfigureTabs.tabFileLocations
            ' Focus raises txtProperties_Enter, which selects the whole path so the user can type
            ' over it.
            txtProperties.Focus()

            'Now, check the reasons why the Properties file checks failed and raise appropriate errors.

            Select Case enmResult

                Case enumValidation.trFileDoesNotExist

                    gEventProgress.ReportEvent("The Properties file you have selected does not exist. " & _
                        "Please select another file.", ProcessNavigatorConstants.enumMessageType.trException)

                Case enumValidation.trFileNotReadable

                    gEventProgress.ReportEvent("The Properties file you have selected is not readable. " & _
                        "Please select another file.", ProcessNavigatorConstants.enumMessageType.trException)

                Case enumValidation.trIncorrectExtension

                    gEventProgress.ReportEvent("The Properties file you have selected does not have an XML extension. " & _
                        "Please specify an XML file.", ProcessNavigatorConstants.enumMessageType.trException)

            End Select

        End If

    End Function

    ''' <summary>
    ''' Checks the template path the same way as the properties path. The accepted extension depends
    ''' on the registered Visio version. An empty file name also fails, reported as "does not
    ''' exist".
    ''' </summary>
    Private Function ValidateTemplateLocation() As Boolean

        Dim reqExtension As String
        Dim OK As Boolean
        Dim enmResult As enumValidation

        ' This is the old-version requirement. It is replaced below for Visio 2013 and later, and
        ' it supplies the {0} text in the wrong-extension message.
        reqExtension = "VTX"
        'Retrieve the Template File Name.  If the retrieved file name is a nullstring then ignore
        'it has been validated elsewhere.
        If (FileSupport.GetFileName(txtTemplate.Text) <> vbNullString) Then

            Dim strExtension As String = UCase(FileSupport.GetExtension(txtTemplate.Text))
            ' For Visio 2013 and later only VSTX or VSTM pass. Older versions accept only VTX. For
            ' example, a .vtx template is rejected on 2013 with "does not have a VSTX or VSTM
            ' extension".
            If VisioSupport.GetRegisteredVisioVersion() >= VisioSupport.enumVisioVersion.trVisio2013 Then
                reqExtension = "VSTX or VSTM"
                If strExtension = "VSTX" OrElse strExtension = "VSTM" Then
                    OK = True
                End If
            Else
                If strExtension = "VTX" Then
                    OK = True
                End If
            End If

            ' OK starts as False, so any extension not matched above counts as wrong.
            If OK Then

                'Retrieved file name doesn't/does exist.
                If (FileSupport.FileExists(txtTemplate.Text) = True) Then

                    'Retrieved file name does exist, so check if it is readable.
                    If (FileSupport.IsFileReadable(txtTemplate.Text) = True) Then

                        'File is readable, so all appears to be OK.
                        enmResult = enumValidation.trPassed

                    Else

                        'File cannot be read so raise an error.
                        enmResult = enumValidation.trFileNotReadable

                    End If

                Else

                    'File does not exist so raise error
                    enmResult = enumValidation.trFileDoesNotExist

                End If

            Else

                'Wrong extension so flag errors.
                enmResult = enumValidation.trIncorrectExtension

            End If

        Else

            'No File specified so flag errors. Shouldn't happen, but it might.
            enmResult = enumValidation.trFileDoesNotExist

        End If

        If (enmResult = enumValidation.trPassed) Then

            ValidateTemplateLocation = True

        Else

            'If we have got to this point then a problem was found with the Template file location and/or name.
            'Move the Edit Box to have the focus and select the contents so the user can quickly change it.
            ValidateTemplateLocation = False
            tabctrlConfigure.SelectedIndex = ConfigureTabs.tabFileLocations
            txtTemplate.Focus()

            'Now, check the reasons why the Template file checks failed and raise appropriate errors.
            Select Case enmResult

                Case enumValidation.trFileDoesNotExist

                    gEventProgress.ReportEvent("The Template file you have selected does not exist. " & _
                        "Please select another file.", ProcessNavigatorConstants.enumMessageType.trException)

                Case enumValidation.trFileNotReadable

                    gEventProgress.ReportEvent("The Template file you have selected is not readable. " & _
                        "Please select another file.", ProcessNavigatorConstants.enumMessageType.trException)

                Case enumValidation.trIncorrectExtension

                    gEventProgress.ReportEvent(String.Format("The Template file you have selected does not have a {0} extension. " & _
                        "Please specify a {0} file.", reqExtension), ProcessNavigatorConstants.enumMessageType.trException)

            End Select

        End If

    End Function

    ' FIR455:
    ' This routine performs validation on the new Stencil File name and if an error is detected,
    ' raises an appropriate error message and select/highlights the file name for easy re-selection.
    Private Function ValidateStencilLocation() As Boolean

        Dim enmResult As enumValidation


        'Retrieve the Stencil File Name.  If the retrieved file name is a nullstring then ignore
        'it has been validated elsewhere.
        If (FileSupport.GetFileName(txtStencil.Text) <> vbNullString) Then

            ' Unlike the template, the stencil accepts either VSS or VSSX whatever the Visio
            ' version. The comparison ignores case.
            If (UCase(FileSupport.GetExtension(txtStencil.Text)) = "VSS") Or (UCase(FileSupport.GetExtension(txtStencil.Text)) = "VSSX") Then

                'Retrieved file name doesn't/does exist.
                If (FileSupport.FileExists(txtStencil.Text) = True) Then

                    'Retrieved file name does exist, so check if it is readable.
                    If (FileSupport.IsFileReadable(txtStencil.Text) = True) Then

                        'File is readable, so all appears to be OK.
                        enmResult = enumValidation.trPassed

                    Else

                        'File cannot be read so raise an error.
                        enmResult = enumValidation.trFileNotReadable

                    End If

                Else

                    'File does not exist so raise error
                    enmResult = enumValidation.trFileDoesNotExist

                End If

            Else

                'Not VSS or VSSX so flag errors.
                enmResult = enumValidation.trIncorrectExtension

            End If

        Else

            'No File specified so flag errors. Shouldn't happen, but it might.
            enmResult = enumValidation.trFileDoesNotExist

        End If

        ' Failure handling matches the properties check. Only the focused box and the wording
        ' differ.
        If (enmResult = enumValidation.trPassed) Then

            ValidateStencilLocation = True

        Else

            'If we have got to this point then a problem was found with the Stencil file location and/or name.
            'Move the Edit Box to have the focus and select the contents so the user can quickly change it.
            ValidateStencilLocation = False
            tabctrlConfigure.SelectedIndex = ConfigureTabs.tabFileLocations
            txtStencil.Focus()

            'Now, check the reasons why the Stencil file checks failed and raise appropriate errors.
            Select Case enmResult

                Case enumValidation.trFileDoesNotExist

                    gEventProgress.ReportEvent("The Stencil file you have selected does not exist. " & _
                        "Please select another file.", ProcessNavigatorConstants.enumMessageType.trException)

                Case enumValidation.trFileNotReadable

                    gEventProgress.ReportEvent("The Stencil file you have selected is not readable. " & _
                        "Please select another file.", ProcessNavigatorConstants.enumMessageType.trException)

                Case enumValidation.trIncorrectExtension

                    gEventProgress.ReportEvent("The Stencil file you have selected does not have a VSS or VSSX extension. " & _
                        "Please specify a VSS or VSSX file.", ProcessNavigatorConstants.enumMessageType.trException)

            End Select

        End If

    End Function

    Private Sub txtProperties_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtProperties.Enter

        ' Selecting the whole path on entry lets typing replace it. The validators depend on this
        ' when they focus the box after a failure.
        Me.txtProperties.SelectionStart = 0
        Me.txtProperties.SelectionLength = Len(Me.txtProperties.Text)

    End Sub


    Private Sub txtStencil_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStencil.Enter

        ' FIR455:
        ' Highlights the contents of the edit box for easy reselection.
        Me.txtStencil.SelectionStart = 0
        Me.txtStencil.SelectionLength = Len(Me.txtStencil.Text)

    End Sub


    Private Sub txtTemplate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTemplate.Enter

        Me.txtTemplate.SelectionStart = 0
        Me.txtTemplate.SelectionLength = Len(Me.txtTemplate.Text)

    End Sub

    Private Sub chkShowLevel_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowLevel.CheckStateChanged

        'We now set a flag to indicate that this option has been changed.
        'The action will be taken when the cmdOK button is clicked.
        mblnShowLevelChanged = True

    End Sub

    Private Sub chkShowProgress_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowProgress.CheckStateChanged

        'We now set a flag to indicate that this option has been changed.
        'The action will be taken when the cmdOK button is clicked.
        mblnShowProgressChanged = True

    End Sub

    ''' <summary>
    ''' Switching radio buttons raises this once for each button. Setting the flag twice has no
    ''' extra effect.
    ''' </summary>
    Private Sub optAdditionalInfo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAdditionalInfoIDLevel.CheckedChanged, optAdditionalInfoResponsibility.CheckedChanged

        ' Only the flag is set here. The registry and the maps are updated in cmdOK_Click.
        mblnAdditionalInfoChanged = True

    End Sub

    Private Sub chkShowRACI_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowRACI.CheckStateChanged

        mblnShowRACIChanged = True

    End Sub

    Private Sub cboFetchNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFetchNow.Click
        Try
            ' Uses whatever is in the two boxes now. The paths are not validated or saved here, so
            ' Update must still be clicked to keep them.
            FileSupport.UpdateLocalFileFromServer(Me.txtProperties.Text, Me.txtServerPropertiesFile.Text)
            ' The success message is reported only if the update returns without throwing.
            gEventProgress.ReportEvent("Successfully updated " & Me.txtProperties.Text & " from " & Me.txtServerPropertiesFile.Text)
        Catch OurBadPropertiesFileException As BadPropertiesFileException
            gEventProgress.RaiseAnticipatedExceptionFromString("Bad Download File", OurBadPropertiesFileException.Message)
        Catch OurWriteException As UnauthorizedAccessException
            gEventProgress.ReportEvent("Cannot update " & Me.txtProperties.Text & ". Is it Read Only?")
        Catch OurWebException As WebException
            gEventProgress.ReportEvent("Cannot read from " & Me.txtServerPropertiesFile.Text & ". Please check the location is correct and that you can browse to it in a normal browser window.")
        Catch OurArgumentException As ArgumentException 'Invalid Uri
            gEventProgress.ReportEvent("This is not a valid URL for a Properties file. Please check the location is correct and that you can browse to it in a normal browser window.")
        Catch OurException As Exception
            ' Anything not caught above is passed on as an unanticipated error with the original
            ' exception attached.
            gEventProgress.RaiseUnanticipatedException("An error occurred when fetching the Properties file.", OurException)
        End Try
    End Sub

    ''' <summary>
    ''' Exposes the shared gEventProgress instance that this form reports its messages through.
    ''' </summary>
    Public ReadOnly Property EventProgress() As HelperEventProgress
        Get
            Return gEventProgress
        End Get
    End Property

End Class
