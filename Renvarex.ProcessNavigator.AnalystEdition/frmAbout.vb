' Shows an About dialog: labels, logo and window title come from resource lookups, the version
' comes from the executing assembly, and a list view shows every assembly loaded in the current
' application domain. The Load handler fills everything, handing each non-dynamic assembly's path
' to UpdateFileInformation for a version and size row. The buttons start the System Information
' tool found through the registry, close the form, or open the help web page. Failures in the tool
' launch and close are reported through gEventProgress rather than rethrown. One shared instance
' is handed out through DefInstance.
Imports System.Reflection
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Friend Class frmAbout
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Backing store for DefInstance, shared by all callers so they reach the same open form.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmAbout
    ''' <summary>
    ''' True only while DefInstance is constructing a new form.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    Private Const c_mstrModuleName As String = "Form: frmAbout"
    Private Const c_mstrModuleToLog As String = "frmAbout"

    Public Shared Property DefInstance() As frmAbout
        Get
            ' A new form is built when none exists yet or the previous one was disposed, so the
            ' getter does not return a disposed form.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmAbout()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmAbout)
            ' Assigning Nothing here makes the next Get build a fresh form.
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Sub UpdateFileInformation(ByVal strFileName As String)
        ' Trimming first makes a blank or whitespace-only path count as empty, so no row is added
        ' for it.
        strFileName = Trim(strFileName)

        If strFileName <> "" Then

            If FileSupport.FileExists(strFileName) Then

                Dim lvwItem As ListViewItem
                ' Items.Add returns the new row, and subitems are appended in column order
                ' (version, then size), so they must stay in step with the list view's columns.
                lvwItem = lvwVersionInfo.Items.Add(strFileName)      ' File Name

                'Get the File Version information from the FileHelper object:
                lvwItem.SubItems.Add(FileSupport.GetFileVersion(strFileName))

                ' Get the size of the file as a formatted string
                Dim bytes As String
                bytes = FileSupport.GetFileSize(strFileName)
                lvwItem.SubItems.Add(bytes)
            End If
        End If
    End Sub

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        picLogo.Image = GetResourceBitmap(AssemblyConstants.enumResourceBitmapID.trAnalystEdition)
        lblCopyRight.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trCopyrightInformation)
        lblDisclaimer.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trWarningMessageinHelpDialog)

        ' Set up the Text and Version Information
        lblTitle.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trProgramTitle)
        Dim strTempVersion As String
        strTempVersion = Assembly.GetExecutingAssembly.GetName().Version.Major & "." & _
        Assembly.GetExecutingAssembly.GetName().Version.Minor & "." & _
        Assembly.GetExecutingAssembly.GetName().Version.Build
        If strTempVersion <> "" Then
            strTempVersion = GetResourceString(AssemblyConstants.enumResourceStringID.trIDAboutAEVersion) & strTempVersion
        End If
        lblVersion.Text = strTempVersion
        Me.Text = "About " & GetResourceString(AssemblyConstants.enumResourceStringID.trProgramTitle)

        Dim asm As [Assembly]
        For Each asm In System.AppDomain.CurrentDomain.GetAssemblies()
            ' Dynamic assemblies have no file on disk, and reading Location on them throws, so
            ' they get a row holding only their full name.
            If asm.IsDynamic Then
                lvwVersionInfo.Items.Add(asm.FullName)
            Else
                UpdateFileInformation(asm.Location)
            End If
        Next

        ' Runs after all rows are added so the column widths fit the final contents.
        ListViewColumnAutoSize(lvwVersionInfo)

    End Sub

    Private Sub cmdSysInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSysInfo.Click
        Dim strMsInfo As String = ""
        Dim strMsInfoPath As String = ""
        Try
            ' The registry value is tried first as a full executable path. When it is empty, the
            ' fallback folder value gets MSINFO32.EXE appended.
            strMsInfo = CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.LocalMachine, "Software\Microsoft\Shared Tools\MSInfo", "Path", ""), String)

            If strMsInfo = "" Then
                strMsInfoPath = CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.LocalMachine, "Software\Microsoft\Shared Tools Location", "MSInfo", ""), String)
                If FileSupport.PathExists(strMsInfoPath) Then
                    strMsInfo = strMsInfoPath & "\MSINFO32.EXE"
                Else
                    ' Throwing here sends control to the catch that names the missing folder,
                    ' strMsInfoPath.
                    Throw New System.IO.DirectoryNotFoundException
                End If
            End If

            If FileSupport.FileExists(strMsInfo) Then
                ' The path is wrapped in quotes so a folder name containing spaces reaches Shell
                ' as one command.
                Shell("""" & strMsInfo & """", AppWinStyle.NormalFocus)
            Else
                Throw New System.IO.FileNotFoundException
            End If

        Catch excep As System.IO.FileNotFoundException
            gEventProgress.RaiseUnanticipatedException(String.Concat("Unable to display system information.", _
                                                                      "  The System Information file, '", strMsInfo, _
                                                                      "', cannot be found."), _
                                                                     excep)
        Catch excep As System.IO.DirectoryNotFoundException
            gEventProgress.RaiseUnanticipatedException(String.Concat("Unable to display system information.", _
                                                                      "  The System Information folder, '", strMsInfoPath, _
                                                                      "', cannot be found"), _
                                                                     excep)

        Catch excep As Exception
            ' Catches any other failure, such as a registry read error, with a generic message.
            gEventProgress.RaiseUnanticipatedException("Unable to display system information", excep)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        'Unload this form
        Try
            Me.Close()
        Catch excep As Exception
            gEventProgress.RaiseUnanticipatedException("Error when trying to close the About form.", excep)

        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ProcessNavigatorSupport.OpenWebPage(enumWebPage.trWebHelp, True)
    End Sub
End Class
