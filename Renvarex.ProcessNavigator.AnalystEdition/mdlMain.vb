' Serves as the application's entry module: it holds the shared process model and progress
' reporter, and starts one of three things: a Windows service, a task run with no user interface,
' or the interactive main window. Startup first sets the log switches and file names, from the
' command line or from saved per-user settings, before any task or form runs. Progress, exception
' and audit events raised through either reporter flow into the handlers at the end of the module,
' which format them and append them to the progress, action and audit log files. The forms call
' the helpers in between: resource lookup, style-sheet link building, catalogue-driven map
' generation, switch parsing, list view sorting, property saving, and document loading. Document
' loading goes through the main form, or walks the folder tree directly when no user is present,
' with file errors turned into reported messages.
Imports System.Reflection
Imports System.ServiceProcess
Imports System.Drawing
Imports System.ComponentModel
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Xml
Imports System.Windows.Forms.DialogResult
Imports System.Text
Imports System.Web
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.DataAccess.Properties
Imports Renvarex.DataAccess.VisioFileInterface

Module mdlMain

    ''' <summary>
    ''' The single process model shared by the whole program, built when the module is first
    ''' touched. The sink declared just below hooks its EventProgress at that moment, so replacing
    ''' this object later would leave that sink listening to the old reporter.
    ''' </summary>
    Friend gProcessObjects As New ProcessNavigator.Common.ProcessObjects.ProcessModel(ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition)
    ''' <summary>
    ''' Program-wide progress reporter. Callers raise messages, exceptions and audit packets through
    ''' it, and the handlers at the end of this module turn them into log output.
    ''' </summary>
    Friend gEventProgress As New HelperEventProgress
    ''' <summary>
    ''' WithEvents alias of gEventProgress so the Handles clauses below can attach to it. It
    ''' captures the object at module initialisation, so assigning a new reporter to gEventProgress
    ''' would not move the handlers.
    ''' </summary>
    Private WithEvents mEventProgressSink As HelperEventProgress = gEventProgress
    ''' <summary>
    ''' Listens to the reporter owned by the process model, so progress raised inside the model
    ''' reaches the same log handlers as the program's own. It is wired to every handler except the
    ''' audit one, which only the main sink feeds.
    ''' </summary>
    Private WithEvents mProcessObjectsEventProgressSink As HelperEventProgress = gProcessObjects.EventProgress
    ''' <summary>
    ''' Created when the module loads, because the sink on the next line reads its EventProgress at
    ''' that moment. Without a display (Mono can make no form there) it is not created: only the
    ''' forms report through it, and a non-interactive run shows none.
    ''' </summary>
    Friend gfrmConfigure As Renvarex.ProcessNavigator.MappingEdition.Forms.frmConfigure = If(ProcessNavigatorSupport.RunMode = enumRunMode.trWindowsNonUserInteractive, Nothing, New Renvarex.ProcessNavigator.MappingEdition.Forms.frmConfigure)
    ''' <summary>
    ''' Nothing when no configuration form was created, in which case no handler attaches. Only
    ''' ProgressExceptionFromString is handled from this sink.
    ''' </summary>
    Private WithEvents mMappingOptionsEventProgressSink As HelperEventProgress = gfrmConfigure?.EventProgress
    ''' <summary>
    ''' Main MDI window, assigned during interactive startup unless a new-process switch was given.
    ''' LoadDocuments uses it in normal and unattended modes.
    ''' </summary>
    Friend gfrmMainMDI As Renvarex.ProcessNavigator.AnalystEdition.frmMain

    ''' <summary>
    ''' Tag from the /I: switch that is prefixed to progress and action log entries.
    ''' ParseSwitchArgument leaves it Nothing when the switch is absent, and the handlers then skip
    ''' the prefix.
    ''' </summary>
    Private mstrAdditionalLogInfo As String = ""

    ''' <summary>
    ''' Action log entries for exceptions are written only while this is True.
    ''' </summary>
    Public mblnLastTime As Boolean = True
    ''' <summary>
    ''' Read at startup from the per-user settings. When True, the Format functions leave out the
    ''' date and time they otherwise put at the start of each log entry.
    ''' </summary>
    Public g_blnSuppressTimeStamp As Boolean = False

    ''' <summary>
    ''' Looks up a string resource by numeric ID: ID 101 reads key "str101". It then expands the
    ''' %\n% and %\t% placeholders, matched in any letter case, into a line break and a tab. A new
    ''' ResourceManager is built on every call.
    ''' </summary>
    Public Function GetResourceString(ByVal lngID As AssemblyConstants.enumResourceStringID) As String

        Dim rsStringResources As New ResourceManager(App.ResourceBaseName, Assembly.GetExecutingAssembly)
        ' The enum is converted to Short before concatenation, so the key holds the number, not
        ' the member name. An ID outside Short range would overflow here.
        GetResourceString = rsStringResources.GetString("str" & CType(lngID, Short))
        GetResourceString = Replace(GetResourceString, "%\n%", vbNewLine, 1, -1, CompareMethod.Text)
        GetResourceString = Replace(GetResourceString, "%\t%", vbTab, 1, -1, CompareMethod.Text)

    End Function
    ''' <summary>
    ''' Reads the bitmap stored under "bmp" followed by the ID's number, with no transparency
    ''' applied.
    ''' </summary>
    Public Function GetResourceBitmap(ByVal intID As AssemblyConstants.enumResourceBitmapID) As Bitmap

        Dim rsImagesResources As New ResourceManager(App.ResourceBaseName, Assembly.GetExecutingAssembly)
        Dim strResourceID As String = "bmp" & intID
        Dim objResource As Object = rsImagesResources.GetObject(strResourceID)
        Dim bitmapTemp As Bitmap = CType(objResource, Bitmap)
        GetResourceBitmap = bitmapTemp
    End Function
    ''' <summary>
    ''' Same lookup, with magenta made transparent when asked. The bitmap is changed in place before
    ''' it is returned.
    ''' </summary>
    Public Function GetResourceBitmap(ByVal intID As AssemblyConstants.enumResourceBitmapID, ByVal blnTransparency As Boolean) As Bitmap

        Dim rsImagesResources As New ResourceManager(App.ResourceBaseName, Assembly.GetExecutingAssembly)
        Dim strResourceID As String = "bmp" & intID
        Dim objResource As Object = rsImagesResources.GetObject(strResourceID)
        Dim bitmapTemp As Bitmap = CType(objResource, Bitmap)
        If blnTransparency Then
            bitmapTemp.MakeTransparent(System.Drawing.Color.Magenta)
        End If
        GetResourceBitmap = bitmapTemp
    End Function

    ''' <summary>
    ''' Same lookup, with the caller's colour made transparent instead of magenta.
    ''' </summary>
    Public Function GetResourceBitmap(ByVal intID As AssemblyConstants.enumResourceBitmapID, ByVal blnTransparency As Boolean, ByVal colourTransparency As System.Drawing.Color) As Bitmap

        Dim rsImagesResources As New ResourceManager(App.ResourceBaseName, Assembly.GetExecutingAssembly)
        Dim strResourceID As String = "bmp" & intID
        Dim objResource As Object = rsImagesResources.GetObject(strResourceID)
        Dim bitmapTemp As Bitmap = CType(objResource, Bitmap)
        If blnTransparency Then
            bitmapTemp.MakeTransparent(colourTransparency)
        End If
        GetResourceBitmap = bitmapTemp
    End Function


    ''' <summary>
    ''' Icon keys follow the same pattern: "ico" followed by the ID's number.
    ''' </summary>
    Public Function GetResourceIcon(ByVal lngID As AssemblyConstants.enumResourceIconID) As System.Drawing.Icon

        Dim rsImagesResources As New ResourceManager(App.ResourceBaseName, Assembly.GetExecutingAssembly)
        GetResourceIcon = CType(rsImagesResources.GetObject("ico" & lngID), System.Drawing.Icon)
    End Function

    Public Function GetStyleSheetLink(ByVal strHTMLFile As String) As String

        '       only tested for referencing styles file down a directory
        Dim strReturn As String
        Dim strCommonPath As String
        Dim lngCommonLen As Integer
        Dim lngHTMLLen As Integer
        Dim strHTMLRemainder As String
        Dim lngRemainLen As Integer
        Dim lngBackSlashCount As Short
        Dim lngPosition As Short
        Dim strDot As String
        Dim lngStyleLen As Integer
        Dim strStyleRemainder As String
        Dim strStyleLink As String = Nothing
        Dim strStyleFile As String = StyleSheet

        ' No stored style sheet: use styles.css in the install folder if it is there, else ask the
        ' user through the main form's file dialog. Whatever comes back is saved to the setting.
        If strStyleFile = "" Then
            'assume file will be in the Process Navigator folder
            strStyleFile = ProcessNavigatorSupport.ProcessNavigatorFolder
            strStyleFile = FileSupport.EnsurePathWithTrailingSlash(strStyleFile)
            strStyleFile = strStyleFile & "styles.css"
            If FileSupport.FileExists(strStyleFile) Then
                StyleSheet = strStyleFile
            Else
                StyleSheet = frmMain.DefInstance.GetFile("Stylesheet", trFileType.intStyleSheet, trDialogFlags.intOkayIfExists, trdlgType.intOpen, ProcessNavigatorSupport.ProcessNavigatorFolder & "\styles.css", False)
            End If
        End If
        ' Reads the property again because the branch above may have just written it. An empty
        ' value here, such as after a cancelled dialog, gives an empty link.
        If StyleSheet = "" Then
            strReturn = ""
        Else
            ' Per-user setting, default True, that chooses between a relative link and an absolute
            ' file URL.
            If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Use Relative Path", True)) Then
                '           replace first bit of path with relative location (if any)
                strCommonPath = FileSupport.GetCommonPath(strHTMLFile, StyleSheet)
                If strCommonPath = "" Then
                    strReturn = "file:///" & StyleSheet
                Else
                    strCommonPath = FileSupport.EnsurePathWithTrailingSlash(strCommonPath)
                    lngCommonLen = Len(strCommonPath)
                    lngHTMLLen = Len(strHTMLFile)
                    ' Using the full HTML length as the count takes everything after the common
                    ' prefix; Mid accepts a count longer than what remains.
                    strHTMLRemainder = Mid(strHTMLFile, (lngCommonLen + 1), lngHTMLLen)
                    lngRemainLen = Len(strHTMLRemainder)
                    'count back slashes
                    lngBackSlashCount = 0
                    ' Each backslash left in the HTML remainder is one folder below the common
                    ' path, so it needs one "..\" to climb back up.
                    For lngPosition = 1 To lngRemainLen
                        strDot = Mid(strHTMLRemainder, lngPosition, 1)
                        If strDot = "\" Then
                            lngBackSlashCount += 1
                        End If
                    Next
                    For lngPosition = 1 To lngBackSlashCount
                        strStyleLink = strStyleLink & "..\"
                    Next
                    'get starter for stylesheet tag
                    lngCommonLen = Len(strCommonPath)
                    lngStyleLen = Len(StyleSheet)
                    ' Part of the style-sheet path below the common folder, appended after the
                    ' climb.
                    strStyleRemainder = Mid(StyleSheet, (lngCommonLen + 1), lngStyleLen)
                    strReturn = strStyleLink & strStyleRemainder
                End If
            Else
                strReturn = "file:///" & StyleSheet
            End If

            'IE doesn't like backslashes in the filename when doing a relative path on the href
            strReturn = Replace(strReturn, "\", "/")
        End If

        GetStyleSheetLink = strReturn
    End Function

    ''' <summary>
    ''' Fixed subfolder of the install folder. The appended part already starts with a backslash, so
    ''' the install folder path is expected without a trailing one.
    ''' </summary>
    Public Function GetDefaultHierarchyTransformsFolder() As String
        GetDefaultHierarchyTransformsFolder = String.Format("{0}{1}", ProcessNavigatorSupport.ProcessNavigatorFolder, "\Transforms\Hierarchy Transforms")
    End Function

    Public Function GetDefaultCatalogueTransformsFolder() As String
        GetDefaultCatalogueTransformsFolder = String.Format("{0}{1}", ProcessNavigatorSupport.ProcessNavigatorFolder, "\Transforms\Catalogue Transforms")
    End Function

    Public Function GetDefaultProjectsFolder() As String
        ' Per-user default folders come from GetDefaultFolder, each named relative to a common
        ' parent.
        GetDefaultProjectsFolder = ProcessNavigatorSupport.GetDefaultFolder("Process Navigator\Project Files")
    End Function

    Public Function GetDefaultReportsFolder() As String
        GetDefaultReportsFolder = ProcessNavigatorSupport.GetDefaultFolder("Process Navigator\Reports")
    End Function

    Public Function GetDefaultDatabaseFolder() As String
        GetDefaultDatabaseFolder = ProcessNavigatorSupport.GetDefaultFolder("Process Navigator\Database")
    End Function

    Public Function GetDefaultExcelFolder() As String
        GetDefaultExcelFolder = ProcessNavigatorSupport.GetDefaultFolder("Process Navigator\Excel Files")
    End Function

    Public Function GetDefaultProcessMetricsFolder() As String
        GetDefaultProcessMetricsFolder = ProcessNavigatorSupport.GetDefaultFolder("Process Navigator\Process Metrics")
    End Function

    ''' <summary>
    ''' Counts the files carrying the registered Visio document extension in the folder and, through
    ''' recursion, in every subfolder. An access error while listing any folder propagates to the
    ''' caller.
    ''' </summary>
    Private Function CountMaps(ByVal strFolder As String) As Long
        Dim lngReturn As Long
        lngReturn = Directory.GetFiles(strFolder, String.Format("*.{0}", VisioSupport.GetRegisteredVisioDocExtension(False, ""))).Length
        For Each strSubfolder In Directory.GetDirectories(strFolder)
            lngReturn += CountMaps(strSubfolder)
        Next
        CountMaps = lngReturn
    End Function

    Public Function GetDefaultLogArchiveLocation() As String
        GetDefaultLogArchiveLocation = ProcessNavigatorSupport.GetDefaultFolder("Process Navigator\Command Line Log Archive")
    End Function

    ''' <summary>
    ''' Selects the whole text of a text box; a Nothing control is ignored.
    ''' </summary>
    Public Sub SelectText(ByRef txtControl As TextBox)
        If Not txtControl Is Nothing Then
            txtControl.SelectionStart = 0
            ' Appending "" turns a Nothing Text into an empty string, giving a length of 0.
            txtControl.SelectionLength = Len(txtControl.Text & "")
        End If
    End Sub

    ''' <summary>
    ''' Per-user setting that holds the full path of the style sheet. Empty means none has been
    ''' chosen yet, and GetStyleSheetLink then fills it in.
    ''' </summary>
    Public Property StyleSheet() As String
        Get
            StyleSheet = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Style Sheet File", ""), String)
        End Get
        Set(ByVal Value As String)
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Style Sheet File", Value)
        End Set
    End Property

    ''' <summary>
    ''' Entry point. The service switches are checked first and hand the process over to the service
    ''' dispatcher. Otherwise logging is set up first. Then either the task set runs with no user
    ''' interface, or the interactive path runs in this order: splash screen, main window, licence
    ''' check, command-line actions, property sync, rollback purge and the message loop. An
    ''' exception that escapes is reported, and Main then returns.
    ''' </summary>
    <STAThread()>
    Sub Main()
        Dim strOutput As String = Nothing
        Dim blnFullPort As Boolean
        Dim objMaps As Maps
        Dim strProcessNavigatorFolder As String
        Dim strStartupLogging As String

        ' Runs before the switch tests, so the service paths also pass through it.
        Call FileSupport.CallAsposeLicence()

        ' The switch tests use InStr with text comparison. They match in any letter case and
        ' anywhere in the command line, including inside another argument.
        If InStr(1, Command(), "/VISIOOFFLOADINGDEADLETTERSERVICE", CompareMethod.Text) > 0 Then
            ' ServiceBase.Run blocks until the service stops. Nothing else in Main runs for a
            ' service process.
            ServiceBase.Run(New VisioOffloadingDeadletterService)
            Exit Sub
        ElseIf InStr(1, Command(), "/VISIOOFFLOADINGSERVICE", CompareMethod.Text) > 0 Then
            ServiceBase.Run(New VisioOffloadingService)
            Exit Sub
        Else
            ' The default is the string "False", which is converted to Boolean along with any
            ' stored value.
            g_blnSuppressTimeStamp = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Suppress Time Stamp in Log Files", False.ToString), Boolean)

            strProcessNavigatorFolder = ProcessNavigatorSupport.GetDefaultFolder("Process Navigator")
            ' Machine-wide value. Only the exact string "1" turns on the numbered checkpoint lines
            ' written below. Each line is stamped with the time and milliseconds, so the log shows
            ' how far startup got and how long each step took.
            strStartupLogging = CType(RegistryInterface.ReadValue(Registry.LocalMachine, "SOFTWARE\Renvarex\Process Navigator", "PNSTARTUPLOGGING", ""), String)

            Try

                If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "1", Now.ToString, Now.Millisecond.ToString))

                'ensure appearance is no different between Windows 7 and Windows XP forms
                '(there are no forms without a display, and Mono throws there)
                If ProcessNavigatorSupport.RunMode <> enumRunMode.trWindowsNonUserInteractive Then Application.EnableVisualStyles()
                If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "2", Now.ToString, Now.Millisecond.ToString))

                ' Must run before any task or form so that the log switches and file names are set
                ' before the first message is raised. It also deletes the previous run's progress
                ' and action logs.
                CheckLoggingCommandLineArguments()
                If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "3", Now.ToString, Now.Millisecond.ToString))

                ' With no user at a desktop only the task set runs, and Main then returns without
                ' a form or message loop.
                If ProcessNavigatorSupport.RunMode = enumRunMode.trWindowsNonUserInteractive Then
                    If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "4", Now.ToString, Now.Millisecond.ToString))
                    Call ProcessTasks()
                    If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "5", Now.ToString, Now.Millisecond.ToString))
                Else
                    If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "6", Now.ToString, Now.Millisecond.ToString))

                    If gProcessObjects Is Nothing Then
                        'ignore constructing the object for now - let the user in to ask for a licence
                    End If
                    If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "7", Now.ToString, Now.Millisecond.ToString))

                    If gProcessObjects Is Nothing Then
                        If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "8", Now.ToString, Now.Millisecond.ToString))
                        gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDMainMsgAProcessObjectsNotInstalled), enumMessageType.trException)
                    Else
                        If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "9", Now.ToString, Now.Millisecond.ToString))
                        If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "10", Now.ToString, Now.Millisecond.ToString))
                        ' Shown modally, so startup waits here until the splash form closes.
                        Dim frmSplash As New frmSplash
                        If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "11", Now.ToString, Now.Millisecond.ToString))
                        frmSplash.Refresh()
                        If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "12", Now.ToString, Now.Millisecond.ToString))
                        frmSplash.ShowDialog()
                        If strStartupLogging = "1" Then Call FileSupport.WriteToFile(strProcessNavigatorFolder & "\" & "RenvarexLog" & ".txt", String.Format("line {0}: {1}:{2}", "13", Now.ToString, Now.Millisecond.ToString))
                        objMaps = Nothing
                        ' Reading Maps tests whether the process model is usable. A Nothing
                        ' collection is reported as an installation problem, and the main window
                        ' is not created.
                        objMaps = gProcessObjects.Maps
                        If objMaps Is Nothing Then
                            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIDMainMsgAProcessObjectsNotInstalled), enumMessageType.trException)
                        Else

                            ' The new-process switches skip the main window because the branch
                            ' further down opens the new document and returns at once.
                            If InStr(1, Command(), "/NEWVISIOPROCESS", CompareMethod.Text) > 0 Or InStr(1, Command(), "/NEWEXCELPROCESS", CompareMethod.Text) > 0 Then
                                'do not bring up MDI form/start up full application
                            Else
                                'Start up the application by loading and showing the MDI parent form.
                                gfrmMainMDI = New frmMain
                                ' Creates and initialises the main window. It is not passed to
                                ' Application.Run, so the message loop started further down is not
                                ' tied to this form.
                                gfrmMainMDI.InitialiseForm()
                                Cursor.Current = Cursors.Default
                            End If
                        End If
                    End If
                    ' The licence state read here sets blnGeneralSecurity, and everything from the
                    ' command-line actions to the message loop runs only when that flag is set.
                    Dim itfActivate As New ActivationManager(trInterface.enumProducts.trAnalystEdition)
                    Dim fciActivation As New ActivationInfo
                    Dim blnIsGoldMaster As Boolean
                    Dim blnIsTrialLicence As Boolean
                    blnIsGoldMaster = fciActivation.GoldMaster
                    blnIsTrialLicence = False
                    If Not blnIsGoldMaster Then
                        blnIsTrialLicence = fciActivation.TrialLicense
                    End If
                    Dim blnGeneralSecurity As Boolean
                    blnGeneralSecurity = blnIsGoldMaster Or blnIsTrialLicence
                    If blnGeneralSecurity Then
                    Else
                        If itfActivate.IsActivated() Then
                        Else
                            blnGeneralSecurity = True
                        End If
                    End If
                    If blnGeneralSecurity Then
                        If Command() <> "" Then
                            ' Echoes the raw command line into the progress output through a
                            ' resource template whose %CommandLineArguments% placeholder is
                            ' replaced.
                            strOutput = Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIDStartupArgumentsMessage), "%CommandLineArguments%", Command(), 1, -1, CompareMethod.Text)
                            gEventProgress.RaiseDisplayProgressMessage(strOutput, MessageStatus.trMedium)
                        End If


                        ' A task set given to an interactive session runs in unattended mode. The
                        ' mode is put back to normal afterwards, so the main window behaves
                        ' interactively again.
                        If InStr(1, Command(), "/TaskSet:", CompareMethod.Text) > 0 Then
                            ProcessNavigatorSupport.RunMode = enumRunMode.trUnattended
                            ProcessTasks()
                            ProcessNavigatorSupport.RunMode = enumRunMode.trNormal
                        End If

                        ' Both new-process switches return before the message loop starts, so the
                        ' process ends once the new document or spreadsheet has been opened.
                        If InStr(1, Command(), "/NEWVISIOPROCESS", CompareMethod.Text) > 0 Then
                            Call NewVisioProcess()
                            Exit Sub
                        End If

                        If InStr(1, Command(), "/NEWEXCELPROCESS", CompareMethod.Text) > 0 Then
                            Call NewExcelProcess()
                            Exit Sub
                        End If

                        ' Optional refresh of the local properties XML from a server copy, which
                        ' runs only when both settings are non-empty. Each known failure becomes a
                        ' message with its own wording, and no failure stops startup.
                        If CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Sync Server Properties on Startup", False.ToString), Boolean) Then
                            Dim downloadFilePath As String = ""
                            Dim serverLocation As String = ""
                            Try
                                downloadFilePath = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Properties XML File", ""), String)
                                serverLocation = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Server Properties File", ""), String)
                                If downloadFilePath.Length > 0 And serverLocation.Length > 0 Then
                                    gEventProgress.RaiseDisplayProgressMessage($"Attempting to overwrite {downloadFilePath} with {serverLocation}", MessageStatus.trMedium)
                                    Call FileSupport.UpdateLocalFileFromServer(downloadFilePath, serverLocation)
                                    gEventProgress.RaiseDisplayProgressMessage($"Successfully updated {downloadFilePath} from {serverLocation}", MessageStatus.trMedium)
                                End If
                            Catch bpf As BadPropertiesFileException
                                gEventProgress.RaiseAnticipatedExceptionFromString("Bad Download File", bpf.Message)
                            Catch eUAE As UnauthorizedAccessException
                                gEventProgress.RaiseAnticipatedExceptionFromString($"Cannot update {downloadFilePath}. Is it Read Only?", "Local Properties Cannot be Overwritten")
                            Catch eWeb As WebException
                                gEventProgress.RaiseAnticipatedExceptionFromString($"Cannot read from {serverLocation}. Please check the location is correct and that you can browse to it in a normal browser window.", "Invalid URI for Server Properties File")
                            Catch ex As Exception
                                gEventProgress.RaiseUnanticipatedException("An error occurred when fetching the Properties file.", ex)
                            End Try
                        End If

                        Try
                            ' Old rollback sets are purged on each interactive start. A failure is
                            ' reported and startup continues.
                            Dim objRollback As New clsRollback
                            objRollback.PurgeRollbacks()
                        Catch exPurgeException As Exception
                            gEventProgress.RaiseUnanticipatedException("General failure purging rollback sets", exPurgeException)
                        End Try

                        If blnFullPort = False Then
                            ' Any switch starting with /E, in any letter case and anywhere in the
                            ' command line, skips the message loop so Main returns.
                            If InStr(1, Command(), "/E", CompareMethod.Text) = 0 Then
                                ' Runs the message loop without a main form. It keeps the open
                                ' windows responsive until Application.Exit or ExitThread is
                                ' called.
                                Application.Run()
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Last-resort handler: the full exception text is reported, and Main then returns,
                ' ending the program.
                gEventProgress.ReportEvent("A serious error condition has occurred. Process Navigator will exit." & Environment.NewLine & ex.ToString)
                If ex.InnerException IsNot Nothing Then
                    gEventProgress.ReportEvent(ex.ToString)
                End If
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Builds maps from an XML catalogue. Each File entry names a target in the catalogue's folder;
    ''' an existing map there is removed, and a new one is created with the listed page names and
    ''' saved. With rollback on, the run is one rollback session with a progress bar and cancel, and
    ''' a cancel restores that session. With rollback off there is no progress bar and no restore.
    ''' Visio is closed at the end only if it was not running when the method started.
    ''' </summary>
    Public Sub GenerateFilesFromCatalogue(ByVal strCatalogueFile As String, Optional bolWithRollback As Boolean = True)

        Dim xdCatalogue As XmlDocument ' xml document object
        Dim xnRoot As XmlNode 'root node
        Dim xnsmNamespaceMgr As XmlNamespaceManager
        Dim xnlFiles As XmlNodeList 'nodes is catalogue
        Dim lngIdx As Integer 'cntr

        Dim blnVisioWasAlreadyRunning As Boolean
        Dim objRollback As clsRollback = Nothing

        If bolWithRollback Then
            objRollback = New clsRollback
            objRollback.InitiateRollbackSession("Generate From Catalogue")
        End If

        ' Remembered so that Visio is closed afterwards, on success or failure, only when it was
        ' not already running.
        blnVisioWasAlreadyRunning = gProcessObjects.IsVisioRunning

        gEventProgress.RaiseDisplayProgressMessage("Reading Catalogue File", MessageStatus.trMedium)

        Try
            'Open Catalogue document for reading
            xdCatalogue = New XmlDocument
            xdCatalogue.PreserveWhitespace = True

            ' Load errors are reported and rethrown. The outer Catch closes Visio and ends the
            ' rollback session before the error leaves this method.
            Try
                xdCatalogue.Load(strCatalogueFile)
            Catch eUAE As UnauthorizedAccessException
                gEventProgress.RaiseAnticipatedExceptionFromString($"Error when reading catalogue file {strCatalogueFile}. Please check you have sufficient permissions to access this file, refresh the console view and try again.", "")
                Throw

            Catch eIO As IOException
                gEventProgress.RaiseAnticipatedExceptionFromString($"Error when reading catalogue file {strCatalogueFile}. Please refresh the console view and try again.", "")
                Throw

            End Try

            'get document node
            xnRoot = xdCatalogue.DocumentElement

            'add the node and its namespace to the namespacemanager
            xnsmNamespaceMgr = New XmlNamespaceManager(xdCatalogue.NameTable)
            ' XPath has no default namespace, so the root's namespace is registered under the
            ' prefix "visio", and UseVisioXMLNamespace adds that prefix to every element step.
            xnsmNamespaceMgr.AddNamespace("visio", xnRoot.NamespaceURI)


            'get all the content nodes
            xnlFiles = xnRoot.SelectNodes(UseVisioXMLNamespace("File"), xnsmNamespaceMgr)

            If bolWithRollback Then
                ' The total is the number of File nodes. Only generated maps increment it, so
                ' skipped entries leave the bar short of its total.
                gEventProgress.RaiseProgressBegin("Generating Maps from XML Catalogue", xnlFiles.Count, MessageStatus.trMedium, True)
            End If

            For lngIdx = 0 To xnlFiles.Count - 1
                ' Cancel is checked once per file. A cancel stops the loop, and the rollback is
                ' restored after it.
                If gEventProgress.Cancelled Then
                    Exit For
                Else
                    Dim xnSingleFile As XmlNode
                    Dim xnFullPath As XmlNode
                    Dim xnRelativePath As XmlNode

                    xnSingleFile = xnlFiles.Item(lngIdx)
                    xnFullPath = xnSingleFile.SelectSingleNode(UseVisioXMLNamespace("FullPathAndFileName"), xnsmNamespaceMgr)
                    xnRelativePath = xnSingleFile.SelectSingleNode(UseVisioXMLNamespace("RelativePath"), xnsmNamespaceMgr)

                    ' A path containing an apostrophe is reported and skipped, and the loop goes
                    ' on with the next entry.
                    If xnFullPath.InnerText.Contains("'") Then
                        gEventProgress.RaiseAnticipatedExceptionFromString($"The map {xnFullPath.InnerText} cannot be imported because the file name contains an apostrophe. Please re-export and try again.", "")
                    Else
                        Dim strLookupFullMapName As String
                        Dim strLookupRelativeMapName As String
                        Dim strCatalogueFolder As String
                        Dim strCurrentFullPath As String

                        ' The full path from the catalogue is kept as given and passed on to map
                        ' creation; only its file name is used to build the target.
                        strLookupFullMapName = xnFullPath.InnerText
                        strLookupRelativeMapName = Nothing
                        If Not IsNothing(xnRelativePath) Then strLookupRelativeMapName = xnRelativePath.InnerText
                        strCatalogueFolder = FileSupport.GetPath(strCatalogueFile)
                        strCatalogueFolder = FileSupport.EnsurePathWithTrailingSlash(strCatalogueFolder)
                        'files of the same name in a folder other than the catalogue's are not used, so that only relative maps are generated
                        If Not IsNothing(strLookupRelativeMapName) Then
                            ' Example: a catalogue at C:\Cat\list.xml with RelativePath
                            ' "Sales\Order.vsdx" gives C:\Cat\Sales\Order.vsdx. With no
                            ' RelativePath and a full path of D:\Old\Order.vsdx, only the file
                            ' name is kept, giving C:\Cat\Order.vsdx.
                            strCurrentFullPath = strCatalogueFolder & strLookupRelativeMapName
                        Else
                            strCurrentFullPath = strCatalogueFolder & FileSupport.GetFileName(strLookupFullMapName)
                        End If

                        ' Rejects targets whose resolved path leaves the catalogue folder, such as
                        ' a RelativePath of "..\x.vsdx". The entry is reported and the loop
                        ' continues.
                        If Not IsPathWithinFolder(strCurrentFullPath, strCatalogueFolder) Then
                            gEventProgress.RaiseAnticipatedExceptionFromString($"The map {strCurrentFullPath} cannot be generated because it is not located within the catalogue folder {strCatalogueFolder}.", "")
                            Continue For
                        End If


                        'this bit checks if map exists in the catalogue folder, and removes it before it is created again
                        Dim blnMapUndergoingApproval As Boolean = False
                        If FileSupport.FileExists(strCurrentFullPath) Then
                            Dim bolIsLoaded As Boolean
                            ' An existing file is loaded into the model if needed, so that its
                            ' approval state can be read.
                            bolIsLoaded = gProcessObjects.Maps.IsLoaded(strCurrentFullPath)
                            If Not bolIsLoaded Then
                                gProcessObjects.Maps.Add(strCurrentFullPath)
                            End If
                            ' The approval flag decides both whether the existing map is deleted
                            ' and whether a new one is generated below.
                            blnMapUndergoingApproval = gProcessObjects.Maps.Item(strCurrentFullPath).UndergoingApproval

                            'only delete the map if it wasn't already loaded into process navigator, or loaded and not under approval
                            If Not bolIsLoaded OrElse Not blnMapUndergoingApproval Then
                                'if this map already exists, delete it from the system
                                gProcessObjects.Maps.Delete(strCurrentFullPath)
                            End If
                        End If

                        'only go ahead if the map isn't undergoing approval!
                        If Not blnMapUndergoingApproval Then
                            Dim objCollPageNames As New Microsoft.VisualBasic.Collection
                            Dim xnMap As XmlNode
                            Dim xnlPages As XmlNodeList
                            Dim xnCurrent As XmlNode
                            Dim xnName As XmlNode
                            Dim strPageName As String

                            xnMap = xnSingleFile.SelectSingleNode(UseVisioXMLNamespace("Map"), xnsmNamespaceMgr)
                            ' Page names are collected in document order from
                            ' Map/MapPages/MapPage/Name and passed to map creation as one
                            ' collection.
                            xnlPages = xnMap.SelectNodes(UseVisioXMLNamespace("MapPages/MapPage"), xnsmNamespaceMgr)
                            For Each xnCurrent In xnlPages
                                xnName = xnCurrent.SelectSingleNode(UseVisioXMLNamespace("Name"), xnsmNamespaceMgr)
                                strPageName = xnName.InnerText
                                objCollPageNames.Add(strPageName)
                            Next

                            gEventProgress.RaiseDisplayProgressMessage($"Creating Map  '{strCurrentFullPath}'", MessageStatus.trMedium)

                            ' Creates the map from the target path, the catalogue file, the
                            ' original full path and the page names. The save that follows writes
                            ' it to disk before the next entry is processed.
                            gProcessObjects.Maps.CreateNewMapWithLTA(strCurrentFullPath, strCatalogueFile, strLookupFullMapName, objCollPageNames)

                            'save the visio filename out before proceeding
                            gProcessObjects.SaveUsingVisioNoProgressNoDialogs(strCurrentFullPath, True, True, False)

                            If bolWithRollback Then
                                gEventProgress.RaiseProgressIncrement($"Processed '{strCurrentFullPath}'", MessageStatus.trMedium, Nothing)
                            End If

                        Else
                            ' A map pending approval is left untouched and reported, and the loop
                            ' continues.
                            gEventProgress.RaiseAnticipatedExceptionFromString(String.Format("Could not generate the map ""{0}"" from catalogue", strCurrentFullPath), "The target map is pending approval and cannot be changed.")

                        End If

                    End If

                End If

            Next 'File

        Catch
            ' Any failure, including a rethrown load error, closes Visio if this method started it
            ' and ends the progress bar and rollback session. The error is then rethrown to the
            ' caller; no restore is done on this path.
            If Not blnVisioWasAlreadyRunning Then gProcessObjects.CloseVisio()
            If bolWithRollback Then
                gEventProgress.RaiseProgressEnd("Generate Maps from XML Catalogue failed.", MessageStatus.trMedium, False)
                objRollback.TerminateRollbackSession()
            End If
            Throw
        Finally
            xdCatalogue = Nothing
        End Try

        'close Visio before leaving
        If Not blnVisioWasAlreadyRunning Then gProcessObjects.CloseVisio()

        If bolWithRollback Then
            ' On cancel, the rollback set taken for this session is restored before the session is
            ' ended.
            If gEventProgress.Cancelled Then
                gEventProgress.RaiseProgressEnd("Generate Maps from XML Catalogue cancelled by user.", MessageStatus.trMedium, False)
                objRollback.RestoreRollback()
            Else
                gEventProgress.RaiseProgressEnd("Generate Maps from XML Catalogue completed.", MessageStatus.trMedium, False)
            End If
            objRollback.TerminateRollbackSession()
        Else
            ' Without rollback no progress bar was begun, so only the cancel state is completed.
            gEventProgress.CancelCompleted()
        End If

    End Sub
    ''' <summary>
    ''' Compares full, normalised paths without regard to letter case. A separator is added to the
    ''' folder so that C:\Cat does not accept C:\Catalog\x.vsdx. C:\Cat\Sub\x.vsdx passes, while
    ''' C:\Cat\..\x.vsdx resolves to C:\x.vsdx and fails. An empty folder stands for the current
    ''' directory.
    ''' </summary>
    Private Function IsPathWithinFolder(ByVal strPath As String, ByVal strFolder As String) As Boolean
        Dim strFullFolder As String = Path.GetFullPath(If(String.IsNullOrEmpty(strFolder), ".", strFolder))
        If Not strFullFolder.EndsWith(Path.DirectorySeparatorChar.ToString) Then
            strFullFolder &= Path.DirectorySeparatorChar
        End If
        Dim strFullPath As String = Path.GetFullPath(strPath)
        Return strFullPath.StartsWith(strFullFolder, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function UseVisioXMLNamespace(ByVal strXPathString As String) As String
        Dim strReturn As String
        strReturn = strXPathString
        If Not strReturn.StartsWith("@") AndAlso Not strReturn.StartsWith("/") Then
            strReturn = "visio:" & strReturn
        End If
        strReturn = strReturn.Replace("/", "/visio:")
        ' The blanket replacements also prefix attribute names; these two lines remove the prefix
        ' again after "/" and after "[".
        strReturn = strReturn.Replace("/visio:@", "/@")
        strReturn = strReturn.Replace("[", "[visio:")
        strReturn = strReturn.Replace("[visio:@", "[@")
        Return strReturn
    End Function

    ''' <summary>
    ''' Opens a new drawing in Visio from the configured template. When the stored file is missing,
    ''' the user picks one, and that pick becomes the new default. The numbered SCC messages at high
    ''' strength record how far the method got. A COM failure is reported as an installation
    ''' problem; anything else is reported as unanticipated.
    ''' </summary>
    Friend Sub NewVisioProcess()
        Dim strTemplateName As String = ""
        Dim objDialog As New Renvarex.ProcessNavigator.Common.Helper.CommonDialog
        Try

            gEventProgress.RaiseDisplayProgressMessage("SCC2", MessageStatus.trHigh)
            strTemplateName = ProcessNavigatorSupport.TemplateFileName

            gEventProgress.RaiseDisplayProgressMessage("SCC3", MessageStatus.trHigh)
            If Not FileSupport.FileExists(strTemplateName) Then
                gEventProgress.RaiseDisplayProgressMessage("SCC4", MessageStatus.trHigh)

                strTemplateName = objDialog.OpenVisioTemplate("Select the Process Navigator Visio Template File", True, "")

                gEventProgress.RaiseDisplayProgressMessage("SCC5", MessageStatus.trHigh)
                If strTemplateName <> "" Then
                    gEventProgress.RaiseDisplayProgressMessage("SCC6", MessageStatus.trHigh)

                    ' Only a non-empty pick is saved, so a cancelled picker keeps the old setting.
                    ProcessNavigatorSupport.TemplateFileName = strTemplateName
                End If
                gEventProgress.RaiseDisplayProgressMessage("SCC7", MessageStatus.trHigh)
            End If
            gEventProgress.RaiseDisplayProgressMessage("SCC8", MessageStatus.trHigh)

            ' A cancelled picker leaves the name empty, so no drawing is opened.
            If strTemplateName <> "" Then
                gEventProgress.RaiseDisplayProgressMessage("SCC9", MessageStatus.trHigh)

                gProcessObjects.Maps.NewDocInVisio(strTemplateName)
            End If
            gEventProgress.RaiseDisplayProgressMessage("SCC10", MessageStatus.trHigh)

        Catch excpCOMException As COMException
            gEventProgress.RaiseAnticipatedExceptionFromString("Failure starting Visio session. Check Process Navigator is properly installed and working in the Visio environment.", "Visio COM Exception")

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Error in opening New Process.", ex)

        End Try

    End Sub

    ''' <summary>
    ''' This bit will read the Excel Template application in, then open a new process.
    ''' </summary>
    Friend Sub NewExcelProcess()
        Dim ps As System.Diagnostics.ProcessStartInfo
        Dim aProcess As New System.Diagnostics.Process
        Dim strTemplateName As String = ""
        Dim objDialog As New Renvarex.ProcessNavigator.Common.Helper.CommonDialog

        Try

            ' The stored template path is used if the file exists. Otherwise the user picks one,
            ' and a non-empty pick becomes the new default.
            strTemplateName = ProcessNavigatorSupport.ExcelTemplateFileName

            If Not FileSupport.FileExists(strTemplateName) Then


                strTemplateName = objDialog.OpenExcelTemplate("Select the Process Navigator Excel Template File", True, "")

                If strTemplateName <> "" Then
                    ProcessNavigatorSupport.ExcelTemplateFileName = strTemplateName
                End If
            End If

            If strTemplateName <> "" Then
                ' Starting the template path itself relies on the system opening the file with the
                ' program registered for its type.
                ps = New System.Diagnostics.ProcessStartInfo(strTemplateName)
                ' Mono on Linux finds the desktop's opener (xdg-open) but does not run it: it is named here,
                ' given the path as this system names it.
                If Environment.OSVersion.Platform = PlatformID.Unix Then ps = New System.Diagnostics.ProcessStartInfo("xdg-open", """" & strTemplateName.Replace("\"c, "/"c) & """")
                aProcess.StartInfo = ps
                ' Start returns once the program is launched; this method does not wait for it.
                aProcess.Start()
            End If

        Catch excpWin32 As Win32Exception
            ' A Win32Exception from Start is reported as the template being unopenable; other
            ' errors are reported as unanticipated.
            gEventProgress.RaiseAnticipatedExceptionFromString("Cannot open Excel Template file " & strTemplateName, "")

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Error in opening New Process.", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the value that follows a switch. The result is Nothing when the switch is missing,
    ''' when only spaces follow it, or when the value starts with "/". The switch is found in any
    ''' letter case, and leading spaces are skipped. A value starting with a double quote runs to
    ''' the next quote; any other value runs to the next space or the end. Example: in /P:"C:\My
    ''' Logs\p.txt" /A:x the quote is at 4 and the closing quote at 21, giving C:\My Logs\p.txt. In
    ''' /I:run1 /P:x, switch /I: gives run1.
    ''' </summary>
    Friend Function ParseSwitchArgument(ByVal strCommandLine As String, ByVal strSwitch As String) As String

        Dim lngPosition As Integer = InStr(1, strCommandLine, strSwitch, CompareMethod.Text)
        Dim lngNextSpace As Integer
        Dim blnBadArgument As Boolean
        Dim strCharacter As String = Nothing

        If lngPosition > 0 Then
            lngPosition = lngPosition + Len(strSwitch)
            ' Walks past spaces; running past the end means there is no value.
            Do Until Mid(strCommandLine, lngPosition, 1) <> " " Or blnBadArgument
                lngPosition += 1
                If lngPosition > Len(strCommandLine) Then blnBadArgument = True
            Loop
            If Not blnBadArgument Then
                strCharacter = Mid(strCommandLine, lngPosition, 1)
                If strCharacter = Chr(34) Then
                    lngPosition += 1
                    lngNextSpace = InStr(lngPosition, strCommandLine, Chr(34), CompareMethod.Text)
                Else
                    If strCharacter = "/" Then
                        blnBadArgument = True
                    Else
                        lngNextSpace = InStr(lngPosition, strCommandLine, " ", CompareMethod.Text)
                    End If
                End If
                If Not blnBadArgument Then
                    ' With no closing quote or space, the value runs to the end of the line. A
                    ' switch at the very end returns an empty string, not Nothing.
                    If lngNextSpace = 0 Then lngNextSpace = Len(strCommandLine) + 1

                    Return Mid(strCommandLine, lngPosition, lngNextSpace - lngPosition)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns True when the file does not exist or is already loaded in the model. Otherwise it
    ''' opens the file read-only and returns what IsProcessNavigatorFile reports. Only that last
    ''' case reads the file, and the Using block disposes the interface.
    ''' </summary>
    Public Function IsValidMapFile(ByVal strFileName As String) As Boolean

        If FileSupport.FileExists(strFileName) Then
            If gProcessObjects.Maps.IsLoaded(strFileName) Then
                'it's OK
                IsValidMapFile = True
            Else
                Using viInterface As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(strFileName, IO.FileAccess.Read, False)
                    IsValidMapFile = viInterface.IsProcessNavigatorFile
                End Using
            End If
        Else
            'no file - doesn't matter that xml not loaded
            IsValidMapFile = True
        End If

    End Function

    ''' <summary>
    ''' Halves the number and tests whether the half is whole. 4 gives 2, which is even. 3 gives
    ''' 1.5, which CInt rounds to 2; the values are not equal, so 3 is odd. A non-integer input such
    ''' as 2.5 also gives odd.
    ''' </summary>
    Public Function IsOddOrEven(ByVal dblNumber As Double) As AssemblyConstants.enumOddEvenReturnValue

        Dim dblResult As Double

        dblResult = dblNumber / 2

        If CInt(dblResult) = dblResult Then
            Return AssemblyConstants.enumOddEvenReturnValue.trEven
        Else
            Return AssemblyConstants.enumOddEvenReturnValue.trOdd
        End If

    End Function
    ''' <summary>
    ''' Counts the backslashes immediately before lngPos, stopping at the first other character or
    ''' at the start of the string. Example: in "a\\\b", position 4 (the last backslash) has two
    ''' backslashes before it.
    ''' </summary>
    Public Function GetNumberOfBackslashesBeforePosition(ByVal strString As String, ByVal lngPos As Integer) As Integer
        Dim lngX As Integer
        Dim blnNotFound As Boolean
        Dim lngReturnValue As Integer

        lngX = lngPos - 1
        Do Until lngX < 1 Or blnNotFound
            If Mid(strString, lngX, 1) = "\" Then
                lngReturnValue += 1
                lngX -= 1
            Else
                blnNotFound = True
            End If
        Loop
        Return lngReturnValue
    End Function
    ''' <summary>
    ''' Reduces every run of backslashes, working from the right end of the string. A run of n
    ''' backslashes becomes n/2 when n is even and (n-1)/2 when it is odd. So "a\\\\b" becomes
    ''' "a\\b", and "a\\\b" becomes "a\b". The character after a run is kept.
    ''' </summary>
    Public Function ParseJavascriptBackslashes(ByVal strValue As String) As String

        Dim lngPosition As Integer
        Dim lngNumberBackslashes As Integer
        Dim strReturn As String

        strReturn = strValue

        ' -1 makes InStrRev search from the end of the string on the first pass.
        lngPosition = -1
        While lngPosition <> 0
            lngPosition = InStrRev(strReturn, "\", lngPosition, CompareMethod.Text)
            If lngPosition > 0 Then
                ' The count of backslashes before the found one, plus one, is the length of the
                ' whole run ending at lngPosition.
                lngNumberBackslashes = GetNumberOfBackslashesBeforePosition(strReturn, lngPosition)
                lngNumberBackslashes += 1
                Select Case IsOddOrEven(lngNumberBackslashes)
                    Case AssemblyConstants.enumOddEvenReturnValue.trOdd
                        ' Left keeps everything before the run, the shortened run replaces it, and
                        ' Right keeps everything after the run's last backslash.
                        strReturn = Left(strReturn, lngPosition - lngNumberBackslashes) & New String("\"c, CType(((lngNumberBackslashes - 1) / 2), Integer)) & Right(strReturn, Len(strReturn) - lngPosition)
                    Case AssemblyConstants.enumOddEvenReturnValue.trEven
                        strReturn = Left(strReturn, lngPosition - lngNumberBackslashes) & New String("\"c, CType((lngNumberBackslashes / 2), Integer)) & Right(strReturn, Len(strReturn) - lngPosition)
                End Select
                ' Moving to just before the run makes the next search start left of it. Only text
                ' to the right was shortened, so earlier positions still hold. Reaching 0 ends the
                ' loop.
                lngPosition -= lngNumberBackslashes
            End If
        End While

        ParseJavascriptBackslashes = strReturn
    End Function


    ''' <summary>
    ''' Fills the unanticipated-error template with the number, description, component, module and
    ''' procedure. Each placeholder is itself read from resources and is replaced once, in any
    ''' letter case.
    ''' </summary>
    Public Function UnanticipatedErrorMessage(ByVal lngErrorNumber As Integer, ByVal strErrorDescription As String, ByVal strComponent As String, ByVal strModule As String, ByVal strProcedure As String) As String

        Dim strMessage As String = GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgUnanticipatedError)
        strMessage = Replace(strMessage, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgUnanticipatedErrorErrorNumberSearch), CStr(lngErrorNumber), 1, 1, CompareMethod.Text)
        strMessage = Replace(strMessage, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgUnanticipatedErrorErrorDescriptionSearch), strErrorDescription, 1, 1, CompareMethod.Text)
        strMessage = Replace(strMessage, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgUnanticipatedErrorComponentSearch), strComponent, 1, 1, CompareMethod.Text)
        strMessage = Replace(strMessage, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgUnanticipatedErrorModuleSearch), strModule, 1, 1, CompareMethod.Text)
        strMessage = Replace(strMessage, GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgUnanticipatedErrorProcedureSearch), strProcedure, 1, 1, CompareMethod.Text)

        Return strMessage

    End Function
    ''' <summary>
    ''' Sets the control's text to the full path as given.
    ''' </summary>
    Public Sub EllipsisPath(ByVal strPath As String, ByRef ctl As Control)

        ctl.Text = strPath

    End Sub
    ''' <summary>
    ''' Sizes each column to its content (width -1), except the columns headed Complexity, Extension
    ''' and Load State, which keep their width. If the Path column comes out under 100 pixels, it is
    ''' sized to its header instead (-2). An empty list is left alone.
    ''' </summary>
    Public Sub ListViewColumnAutoSize(ByRef listView As ListView)
        If listView.Items.Count > 0 Then
            For Each columnAdded As ColumnHeader In listView.Columns
                'for some reason some columns auto-sized AFTER the alloted space where other columns were.
                'select the difficult ones and defer
                If columnAdded.Text = "Complexity" OrElse columnAdded.Text = "Extension" OrElse columnAdded.Text = "Load State" Then
                    'do nothing
                Else
                    columnAdded.Width = -1
                    If columnAdded.Text = "Path" Then
                        If columnAdded.Width < 100 Then columnAdded.Width = -2
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sorts a list view by the clicked column. intCurrentSortColumn is the caller's stored column:
    ''' a click on a new column records it and sorts ascending, and a repeat click on the same
    ''' column flips the direction. The new comparer receives both the column and the direction.
    ''' </summary>
    Friend Sub ListViewColumnSort(ByVal listView As ListView, ByVal intColumnClicked As Integer, ByRef intCurrentSortColumn As Integer)

        'make sure the listview is current and outputted correctly
        If Not listView.ListViewItemSorter Is Nothing Then listView.ListViewItemSorter = Nothing

        If intColumnClicked <> intCurrentSortColumn Then
            'if the is a click on a new column then reset the sort order.
            intCurrentSortColumn = intColumnClicked
            listView.Sorting = SortOrder.Ascending
        Else
            If listView.Sorting = SortOrder.Ascending Then
                listView.Sorting = SortOrder.Descending
            Else
                listView.Sorting = SortOrder.Ascending
            End If
        End If

        'Specify the listview column to sort on as a ListViewItemComparer
        'object, which is a custom implementation of the IComparer
        'interface.
        listView.ListViewItemSorter = New ListViewItemComparer(intColumnClicked, listView.Sorting)
    End Sub

    ''' <summary>
    ''' Marks every item as selected. Each item is set in turn, so the list's MultiSelect setting
    ''' decides whether all of them stay selected.
    ''' </summary>
    Friend Sub ListViewSelectAll(ByVal listView As ListView)

        Dim itmListViewItem As ListViewItem
        For Each itmListViewItem In listView.Items
            itmListViewItem.Selected = True
        Next

    End Sub

    ''' <summary>
    ''' Checks or unchecks only the items that are currently selected.
    ''' </summary>
    Friend Sub ListViewCheckAllSelected(ByVal listView As ListView, ByVal bolChecked As Boolean)
        Dim itmListViewItem As ListViewItem

        For Each itmListViewItem In listView.Items
            If itmListViewItem.Selected Then
                itmListViewItem.Checked = bolChecked
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets both the selection and the check mark of every item to the same value.
    ''' </summary>
    Friend Sub ListViewSelectAndCheckAll(ByVal listView As ListView, ByVal bolChecked As Boolean)

        Dim itmListViewItem As ListViewItem

        For Each itmListViewItem In listView.Items
            itmListViewItem.Selected = bolChecked
            itmListViewItem.Checked = bolChecked
        Next

    End Sub

    ''' <summary>
    ''' Shows a folder picker that starts at strInitialValue or, when that is empty, at the default
    ''' reports folder, and returns SelectedPath. The dialog result is not read, so a cancel returns
    ''' the starting path.
    ''' </summary>
    Public Function BrowseForFolder2(ByVal frmParent As System.Windows.Forms.Form, ByVal strDescription As String, ByVal strInitialValue As String) As String

        Dim dia As New FolderBrowserDialog

        dia.Description = strDescription
        dia.ShowNewFolderButton = True
        If strInitialValue <> "" Then
            dia.SelectedPath = strInitialValue
        Else
            dia.SelectedPath = GetDefaultReportsFolder()
        End If


        dia.ShowDialog(frmParent)

        Dim strResult As String = dia.SelectedPath
        ' The path is read before Dispose, so the returned value does not depend on the disposed
        ' dialog.
        dia.Dispose()

        BrowseForFolder2 = strResult

    End Function


    ''' <summary>
    ''' Passes the full command line and the start time to a new task manager, then runs it.
    ''' </summary>
    Private Sub ProcessTasks()
        Dim clsTaskManager As New clsTaskManager

        clsTaskManager.CommandLine = Command()
        clsTaskManager.StartDateTime = Now
        clsTaskManager.RunTasks()

    End Sub

    ''' <summary>
    ''' Saves pending edits in three passes. First, every property of each element that is not
    ''' shallow is persisted; a failing property is reported and the rest go on. Next, the dirty
    ''' maps are counted to give the progress bar its total. Last, each dirty map saves its
    ''' load-time actions, with one increment per map. After a cancel the remaining maps are
    ''' skipped, though the loop still runs to the end.
    ''' </summary>
    Public Sub PersistProperties()

        Dim objDataReplace As New clsDataReplace
        Dim lngDirtyCount As Integer

        For Each elmElement As ElementBase In gProcessObjects.AllElements(False, False)
            If Not elmElement.IsShallow Then
                'should save point to file directly - i.e. not in memory
                For Each stpProperty As Common.ProcessObjects.Property In elmElement.Properties
                    Try
                        objDataReplace.PersistProperty(stpProperty)
                    Catch exCritException As Exception
                        gEventProgress.RaiseUnanticipatedException("Failure saving Property " & stpProperty.Name & " in " & FileSupport.GetRelativePathFromMMR(elmElement.ParentMap.FullPathAndFileName), exCritException)
                    End Try
                Next
            End If
        Next

        For Each mapCurrentMap As Map In gProcessObjects.Maps
            If mapCurrentMap.Dirty Then
                lngDirtyCount += 1
            End If
        Next
        ' The total counts only dirty maps, matching the increments raised in the loop below.
        gEventProgress.RaiseProgressBegin("Save In Progress", lngDirtyCount, MessageStatus.trMedium, True)

        For Each mapCurrentMap As Map In gProcessObjects.Maps
            If mapCurrentMap.Dirty Then
                Try
                    'for Visio files
                    If Not gEventProgress.Cancelled Then
                        mapCurrentMap.SaveLoadTimeActions()
                        gEventProgress.RaiseProgressIncrement($"{FileSupport.GetRelativePathFromMMR(mapCurrentMap.FullPathAndFileName)} saved", MessageStatus.trMedium, " Files")
                    End If
                Catch exCritExcep As Exception
                    gEventProgress.RaiseUnanticipatedException("Failure saving " & FileSupport.GetRelativePathFromMMR(mapCurrentMap.FullPathAndFileName), exCritExcep)
                End Try
            End If
        Next

        gEventProgress.RaiseProgressEnd("Finished Saving Properties", MessageStatus.trMedium, False)

    End Sub

    ''' <summary>
    ''' Handle exceptional case where the system tries to load a Visio file that's not accessible for some reason
    ''' </summary>
    ''' <param name="fullPathAndFileName"></param>
    ''' <param name="intAEFunctionality"></param>
    ''' <param name="ex"></param>
    ''' <remarks>
    ''' All invocations of this code use the same substring at the end of the error message, so just place
    ''' it here as a constant, or deal with it in one place.
    ''' </remarks>
    Friend Sub ProcessLockedFileException(ByVal fullPathAndFileName As String, ByVal intAEFunctionality As AssemblyConstants.enumAEFunctionality, ByVal ex As IOException)
        ' Looks the map up by path in the model and passes it to the overload below.
        ProcessLockedFileException(gProcessObjects.Maps.Item(fullPathAndFileName), intAEFunctionality, ex)
    End Sub

    ''' <summary>
    ''' Removes a map that could not be opened from the model, marks it as not loaded, and reports
    ''' which operation it was left out of, with the exception text as detail. Messages for the
    ''' export, generation and report operations end with a full stop after the quoted path. Those
    ''' for the shape, connector, hyperlink and data operations close the quote first and then add
    ''' the full stop. A functionality not listed leaves the message as Nothing.
    ''' </summary>
    Friend Sub ProcessLockedFileException(ByVal objMap As Map, ByVal intAEFunctionality As AssemblyConstants.enumAEFunctionality, ByVal ex As IOException)
        Dim strSelectWarningSnippet As String
        strSelectWarningSnippet = Environment.NewLine & "Check that the map isn't in use elsewhere, for instance, already open in Visio."
        Dim strSelectWarningSnippetA As String
        strSelectWarningSnippetA = "." & strSelectWarningSnippet
        Dim strSelectWarningSnippetB As String
        strSelectWarningSnippetB = """." & strSelectWarningSnippet
        Dim strAnticipatedError As String = Nothing
        'delete object otherwise you A) won't delete map from memory, and B) upset the view
        gProcessObjects.Maps.Delete(objMap.FullPathAndFileName)

        'set Map to not loaded
        objMap.LoadStatus = ProcessNavigator.Common.Helper.ProcessNavigatorConstants.enumLoadStatus.trUnknown

        Select Case intAEFunctionality
            Case AssemblyConstants.enumAEFunctionality.trExportToDatabase
                strAnticipatedError = "The map """ & objMap.FullPathAndFileName & """ could not be included in the database export" & strSelectWarningSnippetA
            Case AssemblyConstants.enumAEFunctionality.trExportToXMLCatalogue
                strAnticipatedError = "The map """ & objMap.FullPathAndFileName & """ could not be included in the XML catalogue" & strSelectWarningSnippetA
            Case AssemblyConstants.enumAEFunctionality.trExportToXMLHierarchy
                strAnticipatedError = "The map """ & objMap.FullPathAndFileName & """ could not be included in the XML hierarchy" & strSelectWarningSnippetA
            Case AssemblyConstants.enumAEFunctionality.trGenerateNextLevel
                strAnticipatedError = "The map """ & objMap.FullPathAndFileName & """ could not be included in the next level" & strSelectWarningSnippetA
            Case AssemblyConstants.enumAEFunctionality.trGenerateProcessHierarchy
                strAnticipatedError = "The map """ & objMap.FullPathAndFileName & """ could not be included in the process hierarchy" & strSelectWarningSnippetA
            Case AssemblyConstants.enumAEFunctionality.trReports
                strAnticipatedError = "The map """ & objMap.FullPathAndFileName & """ could not be included in the report" & strSelectWarningSnippetA
            Case AssemblyConstants.enumAEFunctionality.trFormatShapes
                strAnticipatedError = "Could not format Shapes for the map """ & objMap.FullPathAndFileName & strSelectWarningSnippetB
            Case AssemblyConstants.enumAEFunctionality.trRefreshOffPageConnectors
                strAnticipatedError = "Could not refresh Off-Page Connectors for the map """ & objMap.FullPathAndFileName & strSelectWarningSnippetB
            Case AssemblyConstants.enumAEFunctionality.trReplaceHyperlink
                strAnticipatedError = "Could not replace hyperlinks for the map """ & objMap.FullPathAndFileName & strSelectWarningSnippetB
            Case AssemblyConstants.enumAEFunctionality.trReplaceData
                strAnticipatedError = "Could not replace data for the map """ & objMap.FullPathAndFileName & strSelectWarningSnippetB
        End Select
        gEventProgress.RaiseAnticipatedExceptionFromString(strAnticipatedError, ex.Message)
    End Sub

    ''' <summary>
    ''' Handles ProgressBegin from both reporters by logging its text like any other progress
    ''' message; the total and the cancel flag are not used here.
    ''' </summary>
    Private Sub mEventProgressSink_ProgressBegin(ByVal strInformation As String, ByVal intTotal As Integer, ByVal enumMessageStrength As MessageStatus, ByVal blnEnableCancel As Boolean) Handles mEventProgressSink.ProgressBegin, mProcessObjectsEventProgressSink.ProgressBegin

        mEventProgressSink_ProgressDisplayMessage(strInformation, enumMessageStrength)

    End Sub
    ''' <summary>
    ''' A cancel notice is logged at medium strength, whatever strength the sender meant.
    ''' </summary>
    Private Sub mEventProgress_ProgressCancel(ByVal strInformation As String) Handles mEventProgressSink.ProgressCancel, mProcessObjectsEventProgressSink.ProgressCancel
        mEventProgressSink_ProgressDisplayMessage(strInformation, MessageStatus.trMedium)
    End Sub
    ''' <summary>
    ''' Writes one progress message to the progress log. This happens only when logging is on, the
    ''' text is non-empty, and the message's strength value is not above the configured threshold.
    ''' The threshold is read from the per-user setting on first use and kept in a Static variable.
    ''' A stored 0 cannot be told apart from unread, so in that case the setting is read again on
    ''' each call.
    ''' </summary>
    Private Sub mEventProgressSink_ProgressDisplayMessage(ByVal strInformation As String, Optional ByVal enumMessageStrength As MessageStatus = MessageStatus.trMedium) Handles mEventProgressSink.ProgressDisplayMessage, mProcessObjectsEventProgressSink.ProgressDisplayMessage

        Static lngLogginStrength As MessageStatus

        If lngLogginStrength = CType(0, MessageStatus) Then
            lngLogginStrength = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "Software\Renvarex\Process Navigator", "Logging Strength", MessageStatus.trMedium), ProcessNavigatorConstants.MessageStatus)
        End If

        If ProcessNavigatorSupport.mblnProgressLog Then
            If Not strInformation Is Nothing Then
                If strInformation.Length > 0 Then
                    If Not enumMessageStrength > lngLogginStrength Then
                        Dim strOutput As String = FormatProgressDisplayMessageOutput(strInformation)
                        If Not mstrAdditionalLogInfo Is Nothing Then
                            ' With a /I: tag, each entry starts with the tag and a space.
                            strOutput = mstrAdditionalLogInfo & " " & strOutput
                        End If
                        FileSupport.OutputToLog(ProcessNavigatorSupport.mstrProgressLogFileName, strOutput, False)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes an audit packet when the audit trail is enabled. Only the main reporter's packets
    ''' arrive here, not the process model's.
    ''' </summary>
    Private Sub mEventProgressSink_AuditTrail(ByVal strUser As String, ByVal strSourceFile As String, ByVal strSourcePage As String, ByVal strSourceObjectName As String, ByVal strSourceObjectType As String, ByVal strDescription As String, ByVal enumEventType As enumAuditEventType) Handles mEventProgressSink.AddAuditPacket
        If ProcessNavigatorSupport.mblnAuditTrail Then
            Dim strOutput As String = FileSupport.FormatAuditPacket(strUser, strSourceFile, strSourcePage, strSourceObjectName, strSourceObjectType, strDescription, enumEventType)
            FileSupport.OutputToLog(ProcessNavigatorSupport.mstrAuditTrailFileName, strOutput, False)
        End If
    End Sub


    ''' <summary>
    ''' ProgressEnd is logged like a plain message; blnForceEnd is not used here.
    ''' </summary>
    Private Sub mEventProgressSink_ProgressEnd(ByVal strInformation As String, ByVal enumMessageStrength As MessageStatus, ByVal blnForceEnd As Boolean) Handles mEventProgressSink.ProgressEnd, mProcessObjectsEventProgressSink.ProgressEnd

        mEventProgressSink_ProgressDisplayMessage(strInformation, enumMessageStrength)

    End Sub
    ''' <summary>
    ''' Logs an exception in two places. The progress log gets a short entry with the message and
    ''' context. When the action log is on and mblnLastTime is True, the action log gets the full
    ''' formatted entry. With a /I: tag, line breaks in that entry are flattened to spaces and the
    ''' tag is prefixed, so each entry sits on one tagged line. The flag passed to OutputToLog tells
    ''' it whether a tag is present.
    ''' </summary>
    Private Sub mEventProgressSink_ProgressException(ByVal strInformation As String, ByVal eException As Exception) Handles mEventProgressSink.ProgressException, mProcessObjectsEventProgressSink.ProgressException

        mEventProgressSink_ProgressDisplayMessage(FormatProgressExceptionInfoOutput(strInformation, eException))

        If ProcessNavigatorSupport.mblnActionLog Then
            If mblnLastTime Then
                Dim strOutput As New StringBuilder(FormatProgressExceptionOutput(strInformation, eException))
                Dim blnAdditionalLogInfoPresent As Boolean = Not mstrAdditionalLogInfo Is Nothing
                If blnAdditionalLogInfoPresent Then
                    ReplaceNewLines(strOutput)
                    strOutput.Insert(0, mstrAdditionalLogInfo & " ")
                End If
                FileSupport.OutputToLog(ProcessNavigatorSupport.mstrActionLogFileName, strOutput.ToString, blnAdditionalLogInfoPresent)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same steps as the exception handler, for failures described only by strings. It also listens
    ''' to the configuration form's reporter.
    ''' </summary>
    Private Sub mEventProgress_ProgressExceptionFromString(ByVal strInformation As String, ByVal strException As String) Handles mEventProgressSink.ProgressExceptionFromString, mMappingOptionsEventProgressSink.ProgressExceptionFromString, mProcessObjectsEventProgressSink.ProgressExceptionFromString

        mEventProgressSink_ProgressDisplayMessage(FormatProgressExceptionFromStringInfoOutput(strInformation, strException))

        If ProcessNavigatorSupport.mblnActionLog Then
            If mblnLastTime Then
                Dim strOutput As New StringBuilder(FormatProgressExceptionFromStringOutput(strInformation, strException))
                Dim blnAdditionalLogInfoPresent As Boolean = Not mstrAdditionalLogInfo Is Nothing
                If blnAdditionalLogInfoPresent Then
                    ReplaceNewLines(strOutput)
                    strOutput.Insert(0, mstrAdditionalLogInfo & " ")
                End If
                FileSupport.OutputToLog(ProcessNavigatorSupport.mstrActionLogFileName, strOutput.ToString, blnAdditionalLogInfoPresent)
            End If
        End If

    End Sub

    ''' <summary>
    ''' CRLF is replaced first, so each Windows line break becomes one space instead of two; lone CR
    ''' or LF characters follow.
    ''' </summary>
    Private Sub ReplaceNewLines(ByRef sbOutput As StringBuilder)
        sbOutput.Replace(vbNewLine, " ")
        sbOutput.Replace(vbCr, " ")
        sbOutput.Replace(vbLf, " ")
    End Sub

    ''' <summary>
    ''' Increments are logged as plain messages at the strength they were raised with.
    ''' </summary>
    Private Sub mEventProgress_ProgressIncrement(ByVal strInformation As String, ByVal enumMessageStrength As MessageStatus, ByVal strObject As String) Handles mEventProgressSink.ProgressIncrement, mProcessObjectsEventProgressSink.ProgressIncrement

        mEventProgressSink_ProgressDisplayMessage(strInformation, enumMessageStrength)

    End Sub

    ''' <summary>
    ''' Sets up each of the three logs from the command line or from saved settings. A /P:, /A: or
    ''' /T: switch turns its log on and takes the file name from the switch; both are saved as
    ''' per-user settings for later runs. Without the switch, the saved on/off value and file name
    ''' are used. The /I: tag always comes from the command line. Finally, the action and progress
    ''' logs from the previous run are deleted; the audit trail is kept.
    ''' </summary>
    Private Sub CheckLoggingCommandLineArguments()
        Dim strCommand As String = Command()

        ProcessNavigatorSupport.mblnProgressLog = InStr(1, strCommand, "/P:", CompareMethod.Text) > 0
        If ProcessNavigatorSupport.mblnProgressLog Then
            ProcessNavigatorSupport.mstrProgressLogFileName = ParseSwitchArgument(strCommand, "/P:")
        End If

        ProcessNavigatorSupport.mblnActionLog = InStr(1, strCommand, "/A:", CompareMethod.Text) > 0
        If ProcessNavigatorSupport.mblnActionLog Then
            ProcessNavigatorSupport.mstrActionLogFileName = ParseSwitchArgument(strCommand, "/A:")
        End If

        ProcessNavigatorSupport.mblnAuditTrail = InStr(1, strCommand, "/T:", CompareMethod.Text) > 0
        If ProcessNavigatorSupport.mblnAuditTrail Then
            ProcessNavigatorSupport.mstrAuditTrailFileName = ParseSwitchArgument(strCommand, "/T:")
        End If

        ' Nothing when /I: is absent, which the log handlers treat as no tag.
        mstrAdditionalLogInfo = ParseSwitchArgument(strCommand, "/I:")

        If ProcessNavigatorSupport.mblnProgressLog Then
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Log Progress Window to File", True)
            ' A switch with no usable value still turns the log on, but leaves the saved file name
            ' as it was.
            If Not ProcessNavigatorSupport.mstrProgressLogFileName Is Nothing Then
                If ProcessNavigatorSupport.mstrProgressLogFileName.Length > 0 Then
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Progress Log", ProcessNavigatorSupport.mstrProgressLogFileName)
                End If
            End If
        Else
            ProcessNavigatorSupport.mblnProgressLog = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Log Progress Window to File", False), Boolean)
            ProcessNavigatorSupport.mstrProgressLogFileName = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Progress Log", ""), String)
        End If

        If ProcessNavigatorSupport.mblnActionLog Then
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Log User Actions Required Window to File", True)
            If Not ProcessNavigatorSupport.mstrActionLogFileName Is Nothing Then
                If ProcessNavigatorSupport.mstrActionLogFileName.Length > 0 Then
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "User Actions Required Log", ProcessNavigatorSupport.mstrActionLogFileName)
                End If
            End If
        Else
            ProcessNavigatorSupport.mblnActionLog = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Log User Actions Required Window to File", False), Boolean)
            ProcessNavigatorSupport.mstrActionLogFileName = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "User Actions Required Log", ""), String)
        End If

        If ProcessNavigatorSupport.mblnAuditTrail Then
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Log Audit Trail to XML File", True)
            If Not ProcessNavigatorSupport.mstrAuditTrailFileName Is Nothing Then
                If ProcessNavigatorSupport.mstrAuditTrailFileName.Length > 0 Then
                    RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Audit Trail", ProcessNavigatorSupport.mstrAuditTrailFileName)
                End If
            End If
        Else
            ProcessNavigatorSupport.mblnAuditTrail = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Log Audit Trail to XML File", False), Boolean)
            ProcessNavigatorSupport.mstrAuditTrailFileName = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Audit Trail", ""), String)
        End If

        'get logs out of the way on startup
        Try
            ' Failures to delete, such as a file in use or an empty name, are ignored.
            FileSupport.DeleteFile(ProcessNavigatorSupport.mstrActionLogFileName)
        Catch ex As Exception

        End Try
        Try
            FileSupport.DeleteFile(ProcessNavigatorSupport.mstrProgressLogFileName)
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Progress log entry: an optional timestamp and a space, then the text, then a line break.
    ''' </summary>
    Friend Function FormatProgressDisplayMessageOutput(ByVal strInformation As String) As String
        Dim sbTemp As New StringBuilder
        If Not g_blnSuppressTimeStamp Then
            Call sbTemp.Append(Now.ToString)
            Call sbTemp.Append(" ")
        End If
        Call sbTemp.Append(strInformation)
        Call sbTemp.Append(Environment.NewLine)
        FormatProgressDisplayMessageOutput = sbTemp.ToString
    End Function

    ''' <summary>
    ''' Message, then context, for the progress log; no timestamp.
    ''' </summary>
    Friend Function FormatProgressExceptionInfoOutput(ByVal strInformation As String, ByVal eException As Exception) As String
        Dim sbTemp As New StringBuilder
        sbTemp.Append(eException.Message)
        sbTemp.Append(Environment.NewLine)
        sbTemp.Append(strInformation)
        FormatProgressExceptionInfoOutput = sbTemp.ToString
    End Function

    ''' <summary>
    ''' Action log entry: two blank lines to separate it from the previous entry, an optional
    ''' timestamp, then the context. An ApplicationException puts its message before the context and
    ''' the entry ends there. Any other exception adds a support block after the context with the
    ''' message, the context again, the inner message if there is one, and the full ToString text
    ''' with its stack trace.
    ''' </summary>
    Friend Function FormatProgressExceptionOutput(ByVal strInformation As String, ByVal eException As Exception) As String
        Dim sbTemp As New StringBuilder
        sbTemp.Append(Environment.NewLine)
        sbTemp.Append(Environment.NewLine)
        If Not g_blnSuppressTimeStamp Then
            Call sbTemp.Append(Now.ToString)
            Call sbTemp.Append(Environment.NewLine)
        End If
        If TypeOf eException Is ApplicationException Then
            'just supress the message in this instance - we know exactly what we're dealing with
            sbTemp.Append(eException.Message)
            sbTemp.Append(Environment.NewLine)
        End If
        sbTemp.Append(strInformation)
        sbTemp.Append(Environment.NewLine)

        If Not TypeOf eException Is ApplicationException Then
            sbTemp.Append(Environment.NewLine)
            sbTemp.Append("=== Begin For Renvarex Support ===")
            sbTemp.Append(Environment.NewLine)
            sbTemp.Append("The following content may be useful to the Renvarex support team.")
            sbTemp.Append(Environment.NewLine)
            sbTemp.Append("Please copy and paste it into an e-mail to support@vendor.example")
            sbTemp.Append(Environment.NewLine)
            sbTemp.Append("and attach any referenced files if you would like help understanding")
            sbTemp.Append(Environment.NewLine)
            sbTemp.Append("how to avoid this issue reoccurring.")
            sbTemp.Append(Environment.NewLine)
            sbTemp.Append(eException.Message)
            sbTemp.Append(Environment.NewLine)
            sbTemp.Append(strInformation)
            sbTemp.Append(Environment.NewLine)
            If eException.InnerException IsNot Nothing Then
                sbTemp.Append(Environment.NewLine)
                sbTemp.Append(eException.InnerException.Message)
            End If
            sbTemp.Append(Environment.NewLine)
            sbTemp.Append(eException.ToString)
            sbTemp.Append(Environment.NewLine)
            sbTemp.Append("=== Finish For Renvarex Support ===")
        End If

        FormatProgressExceptionOutput = sbTemp.ToString
    End Function

    ''' <summary>
    ''' Context, then detail, for the progress log; no timestamp.
    ''' </summary>
    Friend Function FormatProgressExceptionFromStringInfoOutput(ByVal strInformation As String, ByVal strException As String) As String
        Dim sbTemp As New StringBuilder
        sbTemp.Append(strInformation)
        sbTemp.Append(Environment.NewLine)
        sbTemp.Append(strException)
        FormatProgressExceptionFromStringInfoOutput = sbTemp.ToString
    End Function

    ''' <summary>
    ''' Action log entry for string-only failures: an optional timestamp line, then the context and
    ''' detail lines.
    ''' </summary>
    Friend Function FormatProgressExceptionFromStringOutput(ByVal strInformation As String, ByVal strException As String) As String
        Dim sbTemp As New StringBuilder
        If Not g_blnSuppressTimeStamp Then
            Call sbTemp.Append(Now.ToString)
            Call sbTemp.Append(Environment.NewLine)
        End If
        sbTemp.Append(strInformation)
        sbTemp.Append(Environment.NewLine)
        sbTemp.Append(strException)
        sbTemp.Append(Environment.NewLine)
        FormatProgressExceptionFromStringOutput = sbTemp.ToString
    End Function

    ''' <summary>
    ''' Loads every document in scope. The exclude and include filters come from per-user settings
    ''' and are separated by "|". In normal and unattended modes the main form does the loading,
    ''' with all four document kinds flagged. Without a user, the folder tree under the multi-map
    ''' root is walked directly.
    ''' </summary>
    Friend Sub LoadDocuments()
        Dim strExcludeString As String = ""
        Dim strIncludeString As String = ""
        strExcludeString = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "SetScopeByExclude", ""), String)
        strIncludeString = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "SetScopeByInclude", ""), String)

        Select Case ProcessNavigatorSupport.RunMode
            Case enumRunMode.trNormal, enumRunMode.trUnattended

                'this line updates the progress bar and user text when run interactively (i.e. form timer kicks in)
                gfrmMainMDI.CheckAndAddAllMaps(strExcludeString, strIncludeString, frmMain.ProcessObjectsLoadOptions.LoadMaps Or frmMain.ProcessObjectsLoadOptions.LoadProcessHierarchies Or frmMain.ProcessObjectsLoadOptions.LoadE2EDiagrams Or frmMain.ProcessObjectsLoadOptions.LoadPlanningCharts)

            Case enumRunMode.trWindowsNonUserInteractive

                LoadDocumentsNonUserInteractive(ProcessNavigatorSupport.MultiMapRoot(True), strExcludeString, strIncludeString)

        End Select
    End Sub

    ''' <summary>
    ''' Single-file variant. In interactive modes strFile is ignored and the main form reloads
    ''' everything. Without a user, only that file is added, and only if it passes the filters.
    ''' </summary>
    Friend Sub LoadDocuments(ByVal strFile As String)
        Dim strExcludeString As String = ""
        Dim strIncludeString As String = ""
        strExcludeString = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "SetScopeByExclude", ""), String)
        strIncludeString = CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "SetScopeByInclude", ""), String)

        Select Case ProcessNavigatorSupport.RunMode
            Case enumRunMode.trNormal, enumRunMode.trUnattended

                gfrmMainMDI.CheckAndAddAllMaps(strExcludeString, strIncludeString, frmMain.ProcessObjectsLoadOptions.LoadMaps Or frmMain.ProcessObjectsLoadOptions.LoadProcessHierarchies Or frmMain.ProcessObjectsLoadOptions.LoadE2EDiagrams Or frmMain.ProcessObjectsLoadOptions.LoadPlanningCharts)

            Case enumRunMode.trWindowsNonUserInteractive

                If AddFile(strFile, strExcludeString, strIncludeString) Then
                    ProcessObjectsAddDocument(strFile)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Remove document from the running process.
    ''' </summary>
    ''' <param name="strFile"></param>
    ''' <remarks></remarks>
    Friend Sub RemoveDocument(ByVal strFile As String)

        ' Only the non-interactive mode removes the document from the model here.
        If ProcessNavigatorSupport.RunMode = enumRunMode.trWindowsNonUserInteractive Then
            ProcessObjectsRemoveDocument(strFile)
        End If
        'do nothing in the other modes - the form will handle the removal from application

    End Sub

    ''' <summary>
    ''' Evaluates whether a file can be added into the list of files
    ''' </summary>
    ''' <param name="strFile"></param>
    ''' <param name="strExcludeString"></param>
    ''' <param name="strIncludeString"></param>
    ''' <remarks></remarks>
    Friend Function AddFile(ByVal strFile As String, ByVal strExcludeString As String, ByVal strIncludeString As String) As Boolean

        ' Matching is by substring against the whole path, in any letter case. Example: the
        ' exclude string "draft|old" rejects C:\Maps\Draft\a.vsdx. If nothing is excluded and the
        ' include string "sales" is set, only paths containing "sales" pass. An empty include
        ' string admits every path that was not excluded. Exclusion wins over inclusion.
        Dim arrIncludeWords As String() = strIncludeString.Split("|"c)
        Dim arrExcludeWords As String() = strExcludeString.Split("|"c)

        Dim blnAdd1 As Boolean = True
        Dim blnAdd2 As Boolean = False

        'exclude files unless blank
        For Each strWord In arrExcludeWords
            If strWord <> "" Then
                If strFile.ToLower.Contains(strWord.ToLower) Then
                    blnAdd1 = False
                    Exit For
                End If
            End If
        Next

        'include files if appropriate
        If blnAdd1 = True And strIncludeString <> "" Then
            For Each strWord In arrIncludeWords
                If strWord <> "" Then
                    If strFile.ToLower.Contains(strWord.ToLower) Then
                        blnAdd2 = True
                    End If
                End If
            Next
            ' Once an include string is set, the result is whether any include word matched.
            blnAdd1 = blnAdd2
        End If

        Return blnAdd1

    End Function

    ''' <summary>
    ''' Adds every document in a folder tree when no user is present. Files in the folder itself
    ''' ending in .vdx, .vsdm or .vsdx are collected, sorted, filtered by AddFile and added one at a
    ''' time. Each subfolder is then handled the same way. An IO error while listing files is
    ''' reported, and the subfolders are still visited.
    ''' </summary>
    Private Sub LoadDocumentsNonUserInteractive(ByVal strFolder As String, ByVal strExcludeString As String, ByVal strIncludeString As String)

        gEventProgress.RaiseDisplayProgressMessage($"Loading files from {strFolder}...", MessageStatus.trHigh)

        Try

            Dim di As New DirectoryInfo(strFolder)
            di.Refresh()

            Try
                Dim ls As New List(Of String)
                ' Only the top folder is listed; subfolders are handled by the recursion below.
                ' Extensions match in any letter case, as on Windows.
                Dim fiFiles As FileInfo() = di.GetFiles("*", SearchOption.TopDirectoryOnly)
                ls.AddRange(fiFiles.Where(Function(fi) fi.Name.EndsWith(".vdx", StringComparison.OrdinalIgnoreCase)).Select(Function(fi As FileInfo) fi.FullName))
                ls.AddRange(fiFiles.Where(Function(fi) fi.Name.EndsWith(".vsdm", StringComparison.OrdinalIgnoreCase)).Select(Function(fi As FileInfo) fi.FullName))
                ls.AddRange(fiFiles.Where(Function(fi) fi.Name.EndsWith(".vsdx", StringComparison.OrdinalIgnoreCase)).Select(Function(fi As FileInfo) fi.FullName))

                ' Sorting merges the three extension groups into one list ordered by full path, so
                ' files load in path order rather than grouped by extension.
                ls.Sort()

                Dim strFile As String
                For Each strFile In ls.Where(Function(f) AddFile(f, strExcludeString, strIncludeString))

                    Call ProcessObjectsAddDocument(strFile)

                Next

            Catch ex_IO As IOException
                gEventProgress.RaiseAnticipatedExceptionFromString($"Unable to load files in {strFolder}", ex_IO.Message)
            End Try

            'now load in folders and recurse

            Dim colDirectories As IEnumerable(Of String) = di.GetDirectories.Select(Function(d) (d.FullName))

            Try
                ' Each recursive call catches its own errors, so a failing subfolder does not stop
                ' its siblings. The handlers here catch errors raised by the enumeration itself.
                For Each strFolderCandidate In colDirectories
                    Call LoadDocumentsNonUserInteractive(strFolderCandidate, strExcludeString, strIncludeString)
                Next
            Catch eUAE As UnauthorizedAccessException
                gEventProgress.RaiseAnticipatedExceptionFromString($"Unable to load files in {strFolder}", $"Cannot access {strFolder}")
            Catch eException As Exception
                gEventProgress.RaiseUnanticipatedException($"Unanticipated error when trying to access {strFolder}", eException)
            End Try

        Catch eUAE As UnauthorizedAccessException
            ' The outer handlers catch errors from listing the subfolders and from the
            ' DirectoryInfo setup; that folder's branch is then skipped.
            gEventProgress.RaiseAnticipatedExceptionFromString($"Unable to load files in {strFolder}", $"Cannot access {strFolder}")
        Catch eException As Exception
            gEventProgress.RaiseUnanticipatedException($"Unanticipated error when trying to access {strFolder}", eException)
        End Try

    End Sub
    ''' <summary>
    ''' Pass simple calls to the ProcessModel object via here for error trapping etc
    ''' </summary>
    ''' <param name="strFullPathAndFileName"></param>
    ''' <remarks>
    ''' It was not worth rewriting everything to code to invoke gProcessObjects.Maps.Add etc., 
    ''' so simply pass these calls through here.
    ''' Ideally this object would now not be a module but a non-static class
    ''' that could be instantiated with a pointer to gProcessObjects and
    ''' have methods that matched the ProcessModel methods exactly.
    ''' </remarks>
    Private Sub ProcessObjectsAddDocument(ByVal strFullPathAndFileName As String)
        ' The document kind decides which collection receives the file, and a kind not listed is
        ' ignored. The add runs inside TryFileWithErrorHandling, so load failures are reported
        ' rather than thrown.
        Dim PNDocType As enumPNDocumentType
        TryFileWithErrorHandling(strFullPathAndFileName,
                                 Sub(fullPathAndFileName As String)
                                     PNDocType = gProcessObjects.GetPNDocumentType(fullPathAndFileName)
                                     Select Case PNDocType
                                         Case ProcessNavigatorConstants.enumPNDocumentType.trMap
                                             gProcessObjects.Maps.Add(fullPathAndFileName)
                                         Case ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
                                             gProcessObjects.ProcessHierarchies.Add(fullPathAndFileName)
                                         Case ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
                                             gProcessObjects.PlanningCharts.Add(fullPathAndFileName)
                                         Case ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
                                             gProcessObjects.E2EDiagrams.Add(fullPathAndFileName)
                                     End Select

                                 End Sub)

    End Sub
    ''' <summary>
    ''' Pass simple calls to the ProcessModel object via here for error trapping etc
    ''' </summary>
    ''' <param name="strFullPathAndFileName"></param>
    ''' <remarks>
    ''' It was not worth rewriting everything to code to invoke gProcessObjects.Maps.Add etc., 
    ''' so simply pass these calls through here.
    ''' Ideally this object would now not be a module but a non-static class
    ''' that could be instantiated with a pointer to gProcessObjects and
    ''' have methods that matched the ProcessModel methods exactly.
    ''' </remarks>
    Private Sub ProcessObjectsRemoveDocument(ByVal strFullPathAndFileName As String)
        ' Mirror of the add: the document kind decides which collection the file is deleted from,
        ' and failures are reported rather than thrown.
        Dim PNDocType As enumPNDocumentType

        TryFileWithErrorHandling(strFullPathAndFileName,
                                 Sub(fullPathAndFileName As String)
                                     PNDocType = gProcessObjects.GetPNDocumentType(fullPathAndFileName)
                                     Select Case PNDocType
                                         Case ProcessNavigatorConstants.enumPNDocumentType.trMap
                                             gProcessObjects.Maps.Delete(fullPathAndFileName)
                                         Case ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
                                             gProcessObjects.ProcessHierarchies.Delete(fullPathAndFileName)
                                         Case ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
                                             gProcessObjects.PlanningCharts.Delete(fullPathAndFileName)
                                         Case ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
                                             gProcessObjects.E2EDiagrams.Delete(fullPathAndFileName)
                                     End Select
                                 End Sub)
    End Sub
    ''' <summary>
    ''' Runs an action on a file path and turns the usual load failures into reported messages with
    ''' advice. IO errors suggest the file is open elsewhere, XML errors show the parser's message,
    ''' access errors ask about permissions, and a null reference asks whether the file is enabled.
    ''' An ArgumentException is reported only when no user is present and is dropped silently in the
    ''' other two modes. Anything else is reported as unanticipated; nothing is rethrown.
    ''' </summary>
    Public Sub TryFileWithErrorHandling(ByVal fullPathAndFileName As String, ByVal action As Action(Of String))

        Try
            action.Invoke(fullPathAndFileName)

        Catch ex_Arg As ArgumentException

            Select Case ProcessNavigatorSupport.RunMode
                Case enumRunMode.trUnattended

                Case enumRunMode.trNormal

                Case enumRunMode.trWindowsNonUserInteractive
                    gEventProgress.RaiseAnticipatedExceptionFromString("Cannot load " & fullPathAndFileName & ".", "File name invalid.")
            End Select

        Catch eIO As IOException
            gEventProgress.RaiseAnticipatedExceptionFromString("Cannot load " & fullPathAndFileName, "Is the file open in Visio? If so, close the file and try to re-load in Process Navigator.")
        Catch ex As XmlException
            gEventProgress.RaiseAnticipatedExceptionFromString("Cannot load " & fullPathAndFileName, "The file contains invalid XML. The following error was identified:" & Environment.NewLine & ex.Message)
        Catch eUAE As UnauthorizedAccessException
            gEventProgress.RaiseAnticipatedExceptionFromString("Cannot load " & fullPathAndFileName, "Please check that you have sufficient permissions to access this file.")
        Catch enre As NullReferenceException
            gEventProgress.RaiseAnticipatedExceptionFromString("Cannot load " & fullPathAndFileName, "Please check that the file is enabled.")
        Catch eException As Exception
            gEventProgress.RaiseUnanticipatedException("Unanticipated problem loading " & fullPathAndFileName, eException)
        End Try
    End Sub

    ''' <summary>
    ''' Reports a file copy in the progress display
    ''' </summary>
    ''' <param name="strSource"></param>
    ''' <param name="strTarget"></param>
    Public Sub HandleCopyFileCopyingFileEvent(ByVal strSource As String, ByVal strTarget As String)
        ' Both paths are shown in the form GetRelativePathFromMMR returns.
        gEventProgress.RaiseDisplayProgressMessage("Copying " & FileSupport.GetRelativePathFromMMR(strSource) & " to " & FileSupport.GetRelativePathFromMMR(strTarget), MessageStatus.trMedium)
    End Sub

    ''' <summary>
    ''' HTML-encodes a string, then replaces the control character 0x0E with the numeric reference
    ''' "&amp;#xE00E;".
    ''' </summary>
    Public Function HTMLEncodeString(ByVal strString As String) As String
        Dim stringBuilder As New StringBuilder(HttpUtility.HtmlEncode(strString))
        stringBuilder.Replace(ChrW(&HE).ToString, "&#xE00E;")
        HTMLEncodeString = stringBuilder.ToString
    End Function
End Module
