Imports System.Xml
Imports Microsoft.Win32

Public Class ProcessNavigatorSupport
    Private Shared mlngRunMode As ProcessNavigatorConstants.enumRunMode

    ''' <summary>
    ''' Whenever the process is not user-interactive, the getter overwrites the stored mode. A value
    ''' set earlier does not survive a read in that state.
    ''' </summary>
    Public Shared Property RunMode() As ProcessNavigatorConstants.enumRunMode
        Get
            ' Mono reports every process as not user-interactive, so a display (DISPLAY) counts too.
            If System.Windows.Forms.SystemInformation.UserInteractive = False AndAlso Environment.GetEnvironmentVariable("DISPLAY") = "" Then
                mlngRunMode = ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive
            End If

            Return mlngRunMode
        End Get
        Set(ByVal Value As ProcessNavigatorConstants.enumRunMode)
            mlngRunMode = Value
        End Set
    End Property

    Public Shared Sub DoEvents()

        ' Message pumping is skipped when no user session is interactive.
        If RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            System.Windows.Forms.Application.DoEvents()
        End If

    End Sub

    Public Shared ReadOnly Property ProcessNavigatorFolder() As String
        Get
            Dim strNavRoot As String
            strNavRoot = BaseInstallationFolder
            ' With no installation folder registered, this stays "" rather than becoming a
            ' relative "Process Navigator".
            If strNavRoot <> "" Then
                strNavRoot = FileSupport.EnsurePathWithTrailingSlash(strNavRoot) & "Process Navigator"
            End If
            Return strNavRoot
        End Get
    End Property

    Public Shared ReadOnly Property ProcessNavigatorCSHFolder() As String
        Get
            Dim strNavRoot As String
            strNavRoot = ProcessNavigatorFolder()
            If strNavRoot <> "" Then
                strNavRoot = FileSupport.EnsurePathWithTrailingSlash(strNavRoot) & "Help\Context Sensitive PN"
            End If
            Return strNavRoot
        End Get
    End Property

    Public Shared ReadOnly Property ProcessMetricsTemplateFolder As String
        Get
            Dim strMetricsTemplatesFolder As String
            strMetricsTemplatesFolder = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Process Metrics Templates", ""))
            ' An empty registry value falls back to the Templates and Stencils folder before the
            ' path is normalised.
            If (strMetricsTemplatesFolder = "") Then
                strMetricsTemplatesFolder = ProcessNavigatorTemplateAndStencilsFolder
            End If

            strMetricsTemplatesFolder = FileSupport.EnsureProperFullPath(strMetricsTemplatesFolder)

            Return strMetricsTemplatesFolder

        End Get
    End Property

    Public Shared Property LogAuditTrail As Boolean
        Get
            Dim blnLog As Boolean = False
            ' Any failure to read the value or convert it to Boolean yields False.
            Try
                blnLog = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Log Audit Trail to XML File", False))
            Catch ex As Exception

            End Try
            Return blnLog
        End Get
        Set(value As Boolean)
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Log Audit Trail to XML File", value)
        End Set
    End Property

    Public Shared ReadOnly Property IsAsposeDrawingEnabled As Boolean
        Get
            Dim blnEnabled As Boolean
            ' Any failure to read the value or convert it to Boolean yields False, so drawing
            ' through Aspose stays off.
            Try
                blnEnabled = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Aspose", False))
            Catch ex As Exception
                blnEnabled = False
            End Try
            Return blnEnabled
        End Get
    End Property

    ''' <summary>
    ''' Installation data is read from HKLM, and all user settings in this class come from HKCU.
    ''' </summary>
    Public Shared ReadOnly Property BaseInstallationFolder() As String
        Get
            Dim strInstallationFolder As String

            'Include Wow6432Node in the registry
            If (RegistryInterface.KeyValueExists(Registry.LocalMachine, "SOFTWARE\Renvarex\Process Navigator", "Installation Folder")) Then
                strInstallationFolder = CStr(RegistryInterface.ReadValue(Registry.LocalMachine, "SOFTWARE\Renvarex\Process Navigator", "Installation Folder", ""))
            Else
                ' If the native key lacks the value, the same key under Wow6432Node is read. That
                ' is where a 32-bit install registers on 64-bit Windows. The result is "" if
                ' neither has it.
                strInstallationFolder = CStr(RegistryInterface.ReadValue(Registry.LocalMachine, "SOFTWARE\Renvarex\Process Navigator".Replace("SOFTWARE\", "SOFTWARE\Wow6432Node\"), "Installation Folder", ""))
            End If
            Return strInstallationFolder
        End Get
    End Property

    Public Shared ReadOnly Property ProcessNavigatorRenvarexWithinTemplateAndStencilsFolder() As String
        Get
            'The base installation folder had to be removed for the purposes of installing tool stencils
            Return String.Format("{0}\{1}\{2}", ProcessNavigatorFolder(), "Templates and Stencils", "Renvarex")
        End Get
    End Property

    Public Shared ReadOnly Property ProcessNavigatorTemplateAndStencilsFolder() As String
        Get
            'The base installation folder had to be removed for the purposes of installing tool stencils
            Return String.Format("{0}\{1}", ProcessNavigatorFolder(), "Templates and Stencils")
        End Get
    End Property

    Public Shared ReadOnly Property ProcessNavigatorLegacyTemplateFolder() As String
        Get
            ' The result is a sibling folder named "Templates and Stencils Legacy", with a space
            ' and no backslash. No trailing backslash is added, so callers append one.
            Return String.Format("{0}\{1} {2}", ProcessNavigatorFolder(), "Templates and Stencils", "Legacy")
        End Get
    End Property

    'Returns the correct location for the location of templates and stencils that are naturally version specific to Visio.
    Public Shared ReadOnly Property ProcessNavigatorVisioVersionSpecificTemplateFolder As String
        Get
            ' Only versions below Visio 2013 use the Legacy folder.
            If VisioSupport.GetRegisteredVisioVersion < VisioSupport.enumVisioVersion.trVisio2013 Then
                Return ProcessNavigatorLegacyTemplateFolder()
            Else
                Return ProcessNavigatorTemplateAndStencilsFolder()
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ProcessHierarchyStencilFileName() As String
        Get
            Return GetVersionSpecificStencilFileName("Process Hierarchy.vss", "Process Hierarchy.vssx")
        End Get
    End Property

    Public Shared ReadOnly Property ProcessHierarchyTemplateFileName() As String
        Get
            Return GetVersionSpecificTemplateFileName("Process Hierarchy.vtx", "Renvarex Process Hierarchy.vstx")
        End Get
    End Property

    Public Shared ReadOnly Property PropertiesFileName() As String
        Get
            Dim strDefaultFolder As String = FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorFolder()) & "Properties.xml"
            ' A value under Mapping Edition overrides the default, Properties.xml in the product
            ' folder.
            Return CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Properties XML File", strDefaultFolder))
        End Get
    End Property

    Public Shared ReadOnly Property MatchingRulesFileName() As String
        Get
            Return CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Matching Rules File", ""))
        End Get
    End Property

    Public Shared ReadOnly Property DefaultMatchingRulesXML() As String
        Get
            Return GetResourceString(103)
        End Get
    End Property

    Public Shared ReadOnly Property DefaultProcessMetricsXML() As String
        Get
            Return GetResourceString(102)
        End Get
    End Property

    Public Shared ReadOnly Property ProcessMetricsFileName() As String
        Get
            Return CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Process Metrics File", ""))
        End Get
    End Property

    Public Shared ReadOnly Property PlanningChartStencilFileName() As String
        Get
            Return GetVersionSpecificStencilFileName("Planning Chart.vss", "Planning Chart.vssx")
        End Get
    End Property

    Public Shared ReadOnly Property PlanningChartTemplateFileName() As String
        Get
            Return GetVersionSpecificTemplateFileName("Planning Chart.vtx", "Renvarex Planning Chart.vstx")
        End Get
    End Property

    Public Shared ReadOnly Property E2ETemplateFileName() As String
        Get
            Return TemplateFileName
        End Get
    End Property

    Public Shared ReadOnly Property E2EDiagramStencilFileName() As String
        Get
            Return StencilFileName
        End Get
    End Property

    'Returns a well know template file that is maybe version specific 
    'NOTES: Not using this process diagram templates which are version independant but maintaining the registry value - which was in V13 - of the line below. This is because of tricky Alpha version reasons that don't need to be reiterated here.
    '       It is not wise to use a poGeneralRegistryValueName registry key where it is pointing to a version specific legacy template location and the current visio version is a visio 2013 +
    Private Shared Function GetVersionSpecificTemplateFileName(legacyName As String, visio2013Name As String, Optional poGeneralRegistryValueName As String = Nothing) As String
        ' The default depends on the registered Visio version. Visio 2013 and later use
        ' visio2013Name in the Renvarex folder under Templates and Stencils, and older versions
        ' use legacyName in the Templates and Stencils Legacy folder. A stored registry value
        ' overrides the default only when the file name passed is not blank.
        Dim strSelectedFileOrDefaultOrGeneralRegistryValue As String
        Dim strDefaultVisioVersionEquivalentLocation As String
        Dim strAppropriateDefaultToReturnIfMissing As String
        Dim strIdealDefaultLocationForVisio2013 As String
        Dim strIdealDefaultLocationForVisio2007 As String
        Dim eVisioVersion As VisioSupport.enumVisioVersion

        strIdealDefaultLocationForVisio2007 = FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorTemplateAndStencilsFolder) & legacyName
        strIdealDefaultLocationForVisio2013 = FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorLegacyTemplateFolder) & legacyName
        strDefaultVisioVersionEquivalentLocation = FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorRenvarexWithinTemplateAndStencilsFolder) & visio2013Name

        eVisioVersion = VisioSupport.GetRegisteredVisioVersion()
        If eVisioVersion >= VisioSupport.enumVisioVersion.trVisio2013 Then
            strAppropriateDefaultToReturnIfMissing = strDefaultVisioVersionEquivalentLocation
        Else
            strAppropriateDefaultToReturnIfMissing = strIdealDefaultLocationForVisio2013
        End If

        If String.IsNullOrEmpty(poGeneralRegistryValueName) = False Then 'A specific location is being asked for that will override the chosen default of here.
            strSelectedFileOrDefaultOrGeneralRegistryValue = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", poGeneralRegistryValueName, strAppropriateDefaultToReturnIfMissing))
            ' A stored path is replaced by the version default when it names the legacyName file
            ' in the plain Templates and Stencils folder and that file is missing, or when it
            ' names the other Visio generation's default. Any other custom path is kept. All
            ' comparisons ignore case.
            If (String.Compare(strSelectedFileOrDefaultOrGeneralRegistryValue, strIdealDefaultLocationForVisio2007, True) = 0 AndAlso FileSupport.FileExists(strSelectedFileOrDefaultOrGeneralRegistryValue) = False) OrElse
                ((eVisioVersion >= VisioSupport.enumVisioVersion.trVisio2013 AndAlso String.Compare(strSelectedFileOrDefaultOrGeneralRegistryValue, strIdealDefaultLocationForVisio2013, True) = 0) OrElse
                  (eVisioVersion < VisioSupport.enumVisioVersion.trVisio2013 AndAlso String.Compare(strSelectedFileOrDefaultOrGeneralRegistryValue, strDefaultVisioVersionEquivalentLocation, True) = 0)) Then
                strSelectedFileOrDefaultOrGeneralRegistryValue = strAppropriateDefaultToReturnIfMissing
            End If
        Else
            'The default folder is the important information to use
            strSelectedFileOrDefaultOrGeneralRegistryValue = strAppropriateDefaultToReturnIfMissing
        End If

        'Double check that the stencil file name exists at last
        'For clarification see Renvarex PN Stencil.vss - the legacy stencil file selected, not contingent on Visio version, if not present
        '   then the visio version specific one is used. In this case it doesn't matter what OS you've chosen as all things set this way are legacy files 
        If FileSupport.FileExists(strSelectedFileOrDefaultOrGeneralRegistryValue) = False Then
            ' The result is "" whenever the chosen file is missing, and never a path that does not
            ' exist. Callers must treat "" as "no template available".
            strSelectedFileOrDefaultOrGeneralRegistryValue = ""
        End If

        Return strSelectedFileOrDefaultOrGeneralRegistryValue
    End Function

    ''' <summary>
    ''' This works the same way as GetVersionSpecificTemplateFileName. The only difference is that
    ''' the first override test compares against the Legacy folder file, not the plain Templates and
    ''' Stencils file.
    ''' </summary>
    Private Shared Function GetVersionSpecificStencilFileName(legacyName As String, visio2013Name As String, Optional poGeneralRegistryValueName As String = Nothing) As String
        Dim strSelectedFileOrDefaultOrGeneralRegistryValue As String
        Dim strDefaultVisioVersionEquivalentLocation As String
        Dim strAppropriateDefaultToReturnIfMissing As String
        Dim strIdealDefaultLocationForVisio2013 As String
        Dim eVisioVersion As VisioSupport.enumVisioVersion

        strIdealDefaultLocationForVisio2013 = FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorLegacyTemplateFolder) & legacyName
        strDefaultVisioVersionEquivalentLocation = FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorRenvarexWithinTemplateAndStencilsFolder) & visio2013Name

        eVisioVersion = VisioSupport.GetRegisteredVisioVersion()
        If eVisioVersion >= VisioSupport.enumVisioVersion.trVisio2013 Then
            strAppropriateDefaultToReturnIfMissing = strDefaultVisioVersionEquivalentLocation
        Else
            strAppropriateDefaultToReturnIfMissing = strIdealDefaultLocationForVisio2013
        End If

        If String.IsNullOrEmpty(poGeneralRegistryValueName) = False Then 'A specific location is being asked for that will override the chosen default of here.
            strSelectedFileOrDefaultOrGeneralRegistryValue = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", poGeneralRegistryValueName, strAppropriateDefaultToReturnIfMissing))
            If (String.Compare(strSelectedFileOrDefaultOrGeneralRegistryValue, strIdealDefaultLocationForVisio2013, True) = 0 AndAlso FileSupport.FileExists(strSelectedFileOrDefaultOrGeneralRegistryValue) = False) OrElse
                ((eVisioVersion >= VisioSupport.enumVisioVersion.trVisio2013 AndAlso String.Compare(strSelectedFileOrDefaultOrGeneralRegistryValue, strIdealDefaultLocationForVisio2013, True) = 0) OrElse
                 (eVisioVersion < VisioSupport.enumVisioVersion.trVisio2013 AndAlso String.Compare(strSelectedFileOrDefaultOrGeneralRegistryValue, strDefaultVisioVersionEquivalentLocation, True) = 0)) Then
                strSelectedFileOrDefaultOrGeneralRegistryValue = strAppropriateDefaultToReturnIfMissing
            End If
        Else
            'The default folder is the important information to use
            strSelectedFileOrDefaultOrGeneralRegistryValue = strAppropriateDefaultToReturnIfMissing
        End If

        'Double check that the stencil file name exists at last
        'For clarification see Renvarex PN Stencil.vss - the legacy stencil file selected, not contingent on Visio version, if not present
        '   then the visio version specific one is used. In this case it doesn't matter what OS you've chosen as all things set this way are legacy files 
        If FileSupport.FileExists(strSelectedFileOrDefaultOrGeneralRegistryValue) = False Then
            ' A missing stencil yields "", never a path that does not exist.
            strSelectedFileOrDefaultOrGeneralRegistryValue = ""
        End If

        Return strSelectedFileOrDefaultOrGeneralRegistryValue
    End Function

    Public Shared Property TemplateFileName() As String
        Get
            ' The value read can differ from the value last set. A stored path that names the
            ' other Visio generation's default is swapped, and a missing file comes back as "".
            Return GetVersionSpecificTemplateFileName("Renvarex PN Template.vtx", "Renvarex Process Map.vstx", "Template File")
        End Get
        Set(ByVal Value As String)
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Template File", Value)
        End Set
    End Property

    Public Shared Property StencilFileName() As String
        Get
            Return GetVersionSpecificStencilFileName("Renvarex PN Stencil.vss", "Renvarex Process Map.vssx", "Stencil File")
        End Get
        Set(ByVal Value As String)
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Stencil File", Value)
        End Set
    End Property

    Public Shared Property ExcelTemplateFileName() As String
        Get
            'Contact the registry to get Excel template name
            Dim strDefaultExcelTemplateFolder As String = FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorTemplateAndStencilsFolder())
            Dim strSelectedExcelTemplateFileNameFromRegistry As String

            ' The getter has a side effect. On the first read with no registry value, the default
            ' path is written to the registry.
            strSelectedExcelTemplateFileNameFromRegistry = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Excel Template File", strDefaultExcelTemplateFolder & "Renvarex Minimum Template.xlt"))
            'If the reg key exists, then it is no sense to write it again.
            If RegistryInterface.KeyValueExists(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Excel Template File") = False Then
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Excel Template File", strDefaultExcelTemplateFolder & "Renvarex Minimum Template.xlt")
            End If
            'Check if the file link exists? else clear the filename
            If Not FileSupport.FileExists(strSelectedExcelTemplateFileNameFromRegistry) Then strSelectedExcelTemplateFileNameFromRegistry = ""
            ' The registry keeps the stored path even when the file is missing; only the value
            ' returned is cleared to "".
            Return strSelectedExcelTemplateFileNameFromRegistry
        End Get
        Set(ByVal Value As String)
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Excel Template File", Value)
        End Set
    End Property

    Public Shared Property Intranet(Optional ByVal blnReturnDefault As Boolean = True) As String
        Get
            Dim strIntranet As String

            strIntranet = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Intranet", ""))
            If strIntranet = "" Then
                ' With blnReturnDefault False, an unset value comes back as "". With True, the
                ' default folder is worked out, which can create it on disk.
                If blnReturnDefault Then strIntranet = GetDefaultIntranetFolder()
            End If
            Return strIntranet
        End Get

        Set(ByVal Value As String)
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Intranet", Value)
        End Set
    End Property

    Public Shared Property WebServerRoot() As String
        Get
            Dim strRoot As String
            'Assume everything is in the defaul folder if it is not told a specific folder
            strRoot = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Process Metrics Web Server Root", GetDefaultIntranetFolder))
            ' The default is computed before the registry is read, which can create the default
            ' folder. Stored values shorter than 3 characters, such as "" or "C:", fall back to
            ' the default.
            If strRoot.Length < 3 Then strRoot = GetDefaultIntranetFolder()
            Return strRoot
        End Get
        Set(ByVal Value As String)
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Process Metrics Web Server Root", Value)
        End Set
    End Property

    Public Shared Function GetLibraryDesignator(ByVal strMultiMapRoot As String) As String
        'This function takes the multi map root and gets the next item just gone i.e. library designator
        'For example if the user points to a folder of \\servername\Process Navigator\Maps
        'we wish this to return a result of nothing ""
        'But if the user points to a folder of Process Navigator\Multi-map Root\Library 1\Sites\Site 1
        'we wish this to return 'Library 1'

        Dim strLibraryDesignator As String
        strLibraryDesignator = ""
        Try
            Dim strArrPaths() As String
            strArrPaths = FileSupport.EnsurePathWithTrailingSlash(strMultiMapRoot).Split("\"c)
            ' The path always ends in a backslash, so the split's last element is empty and upper
            ' bound minus 2 is the parent of the last folder. For C:\Maps\Lib\Site the parts are
            ' C:, Maps, Lib, Site and "", so this returns Lib. When that parent is the drive or
            ' the server share itself, the result stays "".
            Dim intRootIndex As Integer = If(strArrPaths.Length > 2 AndAlso strArrPaths(0) = "" AndAlso strArrPaths(1) = "", 3, 0)
            If strArrPaths.GetUpperBound(0) - 2 > intRootIndex Then strLibraryDesignator = strArrPaths(strArrPaths.GetUpperBound(0) - 2)
        Catch ex As Exception
            'Do nothing
        End Try
        Return strLibraryDesignator
    End Function

    Public Shared Function GetSiteDesignator(ByVal strMultiMapRoot As String) As String
        'This function takes the multi map root and gets the next item just gone i.e. site designator
        'For example if the user points to a folder of \\servername\Process Navigator\Maps
        'we wish this to return a result of nothing ""
        'But if the user points to a folder of Process Navigator\Multi-map Root\Library 1\Sites\Site 1
        'we wish this to return 'Site 1'

        Dim strArrPaths() As String
        Dim strSiteDesignator As String
        strSiteDesignator = ""
        strArrPaths = FileSupport.EnsurePathWithTrailingSlash(strMultiMapRoot).Split("\"c)
        ' Upper bound minus 1 is the last folder name, and it is taken only when there are at
        ' least three parts before the trailing empty one. C:\Maps\Lib\Site gives Site, while
        ' C:\Maps gives "".
        If strArrPaths.GetUpperBound(0) >= 3 Then strSiteDesignator = strArrPaths(strArrPaths.GetUpperBound(0) - 1)
        Return strSiteDesignator
    End Function

    Public Shared Function GetServerMapStore(ByVal strMultiMapRoot As String) As String
        'This folder takes the multi map root and gets the folder immediately above the library designator i.e. terminates with the back slash
        Dim strLibraryDesignator As String
        Dim strSiteDesignator As String
        Dim intSlashCount As Integer
        strMultiMapRoot = FileSupport.EnsurePathWithTrailingSlash(strMultiMapRoot)
        strLibraryDesignator = GetLibraryDesignator(strMultiMapRoot)
        strSiteDesignator = GetSiteDesignator(strMultiMapRoot)
        Dim strServerMapStore As String
        intSlashCount = 0
        If strLibraryDesignator.Length > 0 Then intSlashCount = intSlashCount + 1
        If strSiteDesignator.Length > 0 Then intSlashCount = intSlashCount + 1
        ' This strips the site and library names plus one backslash for each name found. For
        ' C:\Maps\Lib\Site\ (17 characters) that removes 3 + 4 + 2, leaving C:\Maps\ (8
        ' characters). The designators must come from this same path, or the lengths will not line
        ' up.
        strServerMapStore = strMultiMapRoot.Substring(0, strMultiMapRoot.Length - strLibraryDesignator.Length - strSiteDesignator.Length - intSlashCount)
        Return strServerMapStore
    End Function

    Public Shared Property ActivityAdditionalInfo() As ProcessNavigatorConstants.enumActivityAdditionalInfo
        Get
            Dim lngActivityAdditionalInfo As Integer
            Dim blnBackwardsCompatibilityShowLevelAndID As Boolean

            lngActivityAdditionalInfo = ProcessNavigatorConstants.enumActivityAdditionalInfo.trInfoBox
            ' This is a one-off migration. When the newer value is absent, the old ShowLevelAndID
            ' setting is converted (True gives 0, otherwise 1) and written, so later reads skip
            ' this block.
            If RegistryInterface.KeyValueExists(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Activity Additional Info Box") = False Then
                blnBackwardsCompatibilityShowLevelAndID = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "ShowLevelAndID", False))
                If blnBackwardsCompatibilityShowLevelAndID = True Then lngActivityAdditionalInfo = ProcessNavigatorConstants.enumActivityAdditionalInfo.trIDAndLevel
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Activity Additional Info Box", lngActivityAdditionalInfo)
            End If

            ' The stored value is read back rather than returning the local, so a value already
            ' present always wins over the migrated default.
            Return CInt(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Activity Additional Info Box", lngActivityAdditionalInfo))
        End Get
        Set(ByVal Value As ProcessNavigatorConstants.enumActivityAdditionalInfo)
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Activity Additional Info Box", CInt(Value))
        End Set
    End Property

    Public Shared Function GetTargetLibraryDesignator(ByVal strTargetPath As String, ByVal strMultiMapRoot As String) As String
        'This function detects the target library designator from the original invoking multi map root
        Dim strServerMapStore As String
        Dim strTargetPathLCase As String
        Dim strTargetLibraryDesignator As String
        strTargetLibraryDesignator = ""
        strServerMapStore = GetServerMapStore(strMultiMapRoot).ToLower
        strTargetPathLCase = strTargetPath.ToLower
        ' Both sides are lower-cased, so the match is case-insensitive. Only the length of the
        ' store is used to cut the original-case target path.
        If strTargetPathLCase.Contains(strServerMapStore) = True Then
            Dim strTargetPathWithoutServerMapStore As String
            Dim strArrTargetLibraryDesignator() As String
            ' The first folder after the server map store is the target's library. With store
            ' c:\maps\ and target C:\Maps\Lib2\Site3\, this gives Lib2.
            strTargetPathWithoutServerMapStore = strTargetPath.Substring(strServerMapStore.Length)
            strArrTargetLibraryDesignator = strTargetPathWithoutServerMapStore.Split("\"c)
            strTargetLibraryDesignator = strArrTargetLibraryDesignator(0)
        End If
        Return strTargetLibraryDesignator
    End Function

    Public Shared Function GetTargetSiteDesignator(ByVal strTargetPath As String, ByVal strMultiMapRoot As String) As String
        'This function detects the target site designator from the original invoking multi map root
        Dim strServerMapStore As String, strTargetPathLCase As String, strTargetSiteDesignator As String
        strTargetSiteDesignator = ""
        strServerMapStore = GetServerMapStore(strMultiMapRoot).ToLower
        strTargetPathLCase = strTargetPath.ToLower
        If strTargetPathLCase.Contains(strServerMapStore) = True Then
            Dim strTargetPathWithoutServerMapStore As String
            Dim strArrTargetLibraryDesignator() As String
            strTargetPathWithoutServerMapStore = strTargetPath.Substring(strServerMapStore.Length)
            strArrTargetLibraryDesignator = strTargetPathWithoutServerMapStore.Split("\"c)
            ' Element 1 is the folder after the library: Site3 in C:\Maps\Lib2\Site3\. A target
            ' with nothing after the library folder has no element 1 and throws.
            strTargetSiteDesignator = strArrTargetLibraryDesignator(1)
        End If
        Return strTargetSiteDesignator
    End Function

    Public Shared Property RollbacksRoot(Optional ByVal blnReturnDefault As Boolean = True) As String
        Get
            Dim strRollbacks As String

            strRollbacks = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Rollbacks", ""))
            If strRollbacks = "" Then
                If blnReturnDefault Then strRollbacks = GetDefaultRollbackFolder()
            End If

            strRollbacks = FileSupport.EnsureProperFullPath(strRollbacks)

            ' The result always ends in a backslash, unlike MultiMapRoot.
            Return FileSupport.EnsurePathWithTrailingSlash(strRollbacks)
        End Get

        Set(ByVal Value As String)
            Value = FileSupport.EnsureProperFullPath(Value)

            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Rollbacks", Value)
        End Set
    End Property


    Public Shared Property MultiMapRoot(Optional ByVal blnReturnDefault As Boolean = True) As String
        Get
            Dim strRoot As String

            strRoot = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Multi-Map Root", ""))
            If strRoot = "" Then
                If blnReturnDefault Then strRoot = GetDefaultMultiMapRootFolder()
            End If

            strRoot = FileSupport.EnsureProperFullPath(strRoot)

            ' Stored under the product key, not Analyst Edition. No trailing backslash is added.
            Return strRoot
        End Get

        Set(ByVal Value As String)
            Value = FileSupport.EnsureProperFullPath(Value)

            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Multi-Map Root", Value)
        End Set
    End Property

    Public Shared Function GetDefaultIntranetFolder() As String
        Return GetDefaultFolder("Process Navigator\Intranet")
    End Function

    Public Shared Function GetDefaultMultiMapRootFolder() As String
        Return GetDefaultFolder("Process Navigator\Multi-Map Root")
    End Function

    Public Shared Function GetDefaultRollbackFolder() As String
        Return GetDefaultFolder("Process Navigator\Rollbacks")
    End Function

    ''' <summary>
    ''' My Documents is tried first, then the temp folder, and the subfolder is created as needed.
    ''' If the root is writable but the subfolder cannot be created or written, the root itself is
    ''' returned. "" is returned only when neither root is writable.
    ''' </summary>
    Public Shared Function GetDefaultFolder(ByVal strSubFolder As String) As String
        Dim strDefaultFolder As String = ""
        Dim strLocalRootFolder As String = FileSupport.GetMyDocumentsFolder()

        If strLocalRootFolder <> "" AndAlso FileSupport.IsPathWritable(strLocalRootFolder) Then
            strDefaultFolder = strLocalRootFolder
            strLocalRootFolder = FileSupport.EnsurePathWithTrailingSlash(strDefaultFolder) & strSubFolder
            ' For subfolder Process Navigator\Intranet this gives <My Documents>\Process
            ' Navigator\Intranet when creation succeeds.
            If FileSupport.CreatePath(strLocalRootFolder) AndAlso FileSupport.IsPathWritable(strLocalRootFolder) Then
                strDefaultFolder = strLocalRootFolder
            End If
        End If
        ' The temp folder is tried only when My Documents was empty or not writable.
        If strDefaultFolder = "" Then
            strLocalRootFolder = FileSupport.GetTempFolder()
            If strLocalRootFolder <> "" AndAlso FileSupport.IsPathWritable(strLocalRootFolder) Then
                strDefaultFolder = strLocalRootFolder
                strLocalRootFolder = FileSupport.EnsurePathWithTrailingSlash(strDefaultFolder) & strSubFolder
                If FileSupport.CreatePath(strLocalRootFolder) AndAlso FileSupport.IsPathWritable(strLocalRootFolder) Then
                    strDefaultFolder = strLocalRootFolder
                End If
            End If
        End If
        Return strDefaultFolder
    End Function

    Public Shared Sub CheckForUpdates()
        Dim strMajor As String, strMinor As String, strBuild As String, strRevision As String
        Dim strReleaseDate As String, strBriefDescription As String, strLinkToDownloadPage As String
        Try
            Dim doc As New XmlDocument
            Dim node As XmlNode
            Dim settings As New XmlReaderSettings
            ' Prohibiting DTDs makes a feed that contains one fail to load. The XmlException lands
            ' in the handler below and is reported as a problem checking for updates.
            settings.DtdProcessing = DtdProcessing.Prohibit
            Using reader As XmlReader = XmlReader.Create("https://updates.example/LatestRelease.xml", settings)
                doc.Load(reader)
            End Using
            ' If the root path is absent, childNode is Nothing and the next line throws. That
            ' exception is also caught below.
            Dim childNode As XmlNode = doc.SelectSingleNode("RenvarexLatestRelease/ProcessNavigator")

            node = childNode.SelectSingleNode("LatestVersionMajor")
            If Not node Is Nothing Then
                strMajor = node.InnerText
            End If
            node = childNode.SelectSingleNode("LatestVersionMinor")
            If Not node Is Nothing Then
                strMinor = node.InnerText
            End If
            node = childNode.SelectSingleNode("LatestVersionBuild")
            If Not node Is Nothing Then
                strBuild = node.InnerText
            End If
            node = childNode.SelectSingleNode("LatestVersionRevision")
            If Not node Is Nothing Then
                strRevision = node.InnerText
            End If
            node = childNode.SelectSingleNode("ReleaseDate")
            If Not node Is Nothing Then
                strReleaseDate = node.InnerText
            End If
            node = childNode.SelectSingleNode("BriefDescription")
            If Not node Is Nothing Then
                strBriefDescription = node.InnerText
            End If
            node = childNode.SelectSingleNode("LinkToDownloadPage")
            If Not node Is Nothing Then
                strLinkToDownloadPage = node.InnerText
            End If

            ' A missing version node leaves its string Nothing, which builds an invalid text such
            ' as "1..2.3". System.Version then throws, and the handler reports a failure rather
            ' than a wrong comparison.
            Dim VersionLatest As New System.Version(strMajor & "." & strMinor & "." & strBuild & "." & strRevision)
            ' The comparison is with the version of the assembly that holds this class.
            If VersionLatest > Reflection.Assembly.GetExecutingAssembly().GetName().Version Then
                ' HtmlDecode turns entities in the feed text, such as &amp;, into plain characters
                ' before they are shown.
                If MsgBox(System.Web.HttpUtility.HtmlDecode("An update is available to version " & VersionLatest.ToString & " released on " & strReleaseDate & "." & vbCrLf & vbCrLf & strBriefDescription & vbCrLf & vbCrLf & "The release can be downloaded from " & strLinkToDownloadPage & vbCrLf & vbCrLf & "Would you like to visit that page now?"), MsgBoxStyle.YesNo, "Renvarex Check for Updates") = MsgBoxResult.Yes Then
                    ' The download link is opened only when it is an absolute http or https
                    ' address. Any other value makes a Yes answer do nothing.
                    If IsWebAddress(strLinkToDownloadPage) Then
                        OpenWebPage(strLinkToDownloadPage)
                    End If
                End If
            Else
                MsgBox("You are already using the latest version " & Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Renvarex Check for Updates")
            End If
        Catch ex As Exception
            ' Every failure here, whether network, XML or version parsing, ends in this message
            ' box. Nothing is rethrown to the caller.
            MsgBox("There is a problem checking for updates right now. Please check your connection and try again." & vbCrLf & vbCrLf & "If the problem continues, please email support@vendor.example so we can help you." & vbCrLf & vbCrLf & "Reported exception is:" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Renvarex Check for Updates")
        End Try
    End Sub

    ''' <summary>
    ''' Relative addresses and schemes other than http and https, for example file or mailto, return
    ''' False. This matters because OpenWebPage passes the text to the associated application.
    ''' </summary>
    Private Shared Function IsWebAddress(ByVal strAddress As String) As Boolean
        Dim uriAddress As Uri = Nothing
        Return Uri.TryCreate(strAddress, UriKind.Absolute, uriAddress) AndAlso
            (uriAddress.Scheme = Uri.UriSchemeHttp OrElse uriAddress.Scheme = Uri.UriSchemeHttps)
    End Function

    ''' <summary>
    ''' Returns 0 for text that is Nothing, empty or not numeric, and when the conversion throws.
    ''' Both the numeric test and the conversion follow the current culture.
    ''' </summary>
    Public Shared Function CDblRenvarex(ByVal strToConvert As String) As Double
        Dim dblToReturn As Double
        dblToReturn = CDbl(0)
        If IsNumeric(strToConvert) Then
            Try
                dblToReturn = CDbl(strToConvert)
            Catch ex As Exception
                'Do nothing if the string does not convert to a double
            End Try
        End If
        Return dblToReturn
    End Function

    Public Shared Sub OpenWebPage(ByVal strWebPage As String)
        FileSupport.OpenFileInAssociatedApp(strWebPage, "")
    End Sub

    Public Shared Sub OpenWebPage(ByVal intWebPage As ProcessNavigatorConstants.enumWebPage, Optional ByVal blnLocal As Boolean = True)
        Dim strFile As String
        If blnLocal Then
            ' The local page is the resource text joined to the context-sensitive help folder. The
            ' resource name is "str" followed by the enum's integer value.
            strFile = ProcessNavigatorCSHFolder() & "\" & GetResourceString(intWebPage)
        Else
            ' For a non-local page the resource text itself is opened, so that resource must hold
            ' a full address.
            strFile = GetResourceString(intWebPage)
        End If
        OpenWebPage(strFile)
    End Sub

    Public Shared Function GetPrintPDFFileNameFromVSD(ByVal strMultiMapRoot As String, ByVal strTargetRoot As String, ByVal strMapFullPathAndFileName As String, ByVal strMapPageName As String, ByVal blnUseSubFolders As Boolean) As String
        Dim strHTMLFileNamePDF As String 'turns path\blah_mypage.vsd to  path\blah_mypage.pdf

        Dim strHTMLFolderComp As String
        Dim strHTMLSubFolderComp As String

        strHTMLFileNamePDF = Nothing

        'I should never assume that the strMapFullPathAndFileName is not in utc! i.e. there might be a slash at the end
        Dim strTempPath As String
        strTempPath = FileSupport.GetPath(strMapFullPathAndFileName)
        strTempPath = FileSupport.EnsurePathWithTrailingSlash(strTempPath)
        strMultiMapRoot = FileSupport.EnsurePathWithTrailingSlash(strMultiMapRoot)
        strTargetRoot = FileSupport.EnsurePathWithTrailingSlash(strTargetRoot)
        ' The map's folder must start with the multi-map root, compared case-insensitively.
        ' Otherwise the result is Nothing, not "".
        If InStr(1, strTempPath, strMultiMapRoot, CompareMethod.Text) = 1 Then
            strHTMLFolderComp = GetHTMLFolderComponent(strMultiMapRoot, strTargetRoot, strMapFullPathAndFileName)
            strHTMLSubFolderComp = GetHTMLSubFolderComponent(GetHTMLBaseFileNameComponent(strMapFullPathAndFileName, strMapPageName), blnUseSubFolders)
            ' Gives <folder>\<base>_files\print.pdf with subfolders on, and <folder>\print.pdf
            ' with subfolders off.
            strHTMLFileNamePDF = System.IO.Path.Combine(strHTMLFolderComp, strHTMLSubFolderComp, "print.pdf")
        End If

        Return strHTMLFileNamePDF
    End Function

    Public Shared Function GetPriImageHTMLFileNameFromVSD(ByVal strMultiMapRoot As String, ByVal strTargetRoot As String, ByVal strMapFullPathAndFileName As String, ByVal strMapPageName As String, ByVal lngVisioVersion As VisioSupport.enumVisioVersion, ByVal blnUseSubFolders As Boolean, ByVal intPageIndex As Integer) As String
        Dim strHTMLFileName As String 'takes path\mypage.vsd and gives blah_mypage.html 
        Dim strRegKey As String

        ' The enum's integer value is used as the Office version number in the key path.
        strRegKey = String.Format("SOFTWARE\Microsoft\Office\{0}.0\Visio\Solution\SaveAsWeb\settings", Convert.ToInt32(lngVisioVersion))
        Dim strPriFormat As String
        strPriFormat = Convert.ToString(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, strRegKey, "priformat", ""))
        ' The native key is read first, then the Wow6432Node view. The default, VML for Visio 2007
        ' and XAML otherwise, applies only when both are empty.
        If String.IsNullOrEmpty(strPriFormat) Then
            'New - check 64 bit OS registry node...
            strPriFormat = Convert.ToString(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, strRegKey.Replace("SOFTWARE\", "SOFTWARE\Wow6432Node\"), "priformat", If(lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2007, "VML", "XAML")))
        End If

        strHTMLFileName = GetImageHTMLFileNameFromVSD(strMultiMapRoot, strTargetRoot, strMapFullPathAndFileName, strMapPageName, blnUseSubFolders, intPageIndex, strPriFormat)

        Return strHTMLFileName
    End Function

    Public Shared Function GetImageHTMLFileNameFromVSD(ByVal strMultiMapRoot As String, ByVal strTargetRoot As String, ByVal strMapFullPathAndFileName As String, ByVal strMapPageName As String, ByVal blnUseSubFolders As Boolean, ByVal intPageIndex As Integer, ByVal strFormat As String) As String
        Dim strHTMLFileName As String 'takes path\mypage.vsd and gives blah_mypage.html 
        Dim strHTMLFolderComp As String
        Dim strHTMLSubFolderComp As String

        strHTMLFileName = Nothing
        'I should never assume that the strMapFullPathAndFileName is not in utc! i.e. there might be a slash at the end
        Dim strTempPath As String
        strTempPath = FileSupport.GetPath(strMapFullPathAndFileName)
        strTempPath = FileSupport.EnsurePathWithTrailingSlash(strTempPath)
        strMultiMapRoot = FileSupport.EnsurePathWithTrailingSlash(strMultiMapRoot)
        strTargetRoot = FileSupport.EnsurePathWithTrailingSlash(strTargetRoot)
        ' The format is lower-cased so the file name does not depend on how the registry spelled
        ' it.
        strFormat = strFormat.ToLower
        If InStr(1, strTempPath, strMultiMapRoot, CompareMethod.Text) = 1 Then
            strHTMLFolderComp = GetHTMLFolderComponent(strMultiMapRoot, strTargetRoot, strMapFullPathAndFileName)
            strHTMLSubFolderComp = GetHTMLSubFolderComponent(GetHTMLBaseFileNameComponent(strMapFullPathAndFileName, strMapPageName), blnUseSubFolders)
            ' With format XAML, page index 2 and subfolders on, this ends in order
            ' entry.page-1_files\xaml_2.html. The result is Nothing when the map is outside the
            ' multi-map root.
            strHTMLFileName = strHTMLFolderComp & strHTMLSubFolderComp & String.Format("{0}_", strFormat) & intPageIndex & ".html"
        End If

        Return strHTMLFileName
    End Function

    Public Shared Function GetSecImageHTMLFileNameFromVSD(ByVal strMultiMapRoot As String, ByVal strTargetRoot As String, ByVal strMapFullPathAndFileName As String, ByVal strMapPageName As String, ByVal lngVisioVersion As VisioSupport.enumVisioVersion, ByVal blnUseSubFolders As Boolean, ByVal intPageIndex As Integer) As String
        Dim strHTMLFileName As String 'takes path\mypage.vsd and gives blah_mypage.html 
        Dim strRegKey As String

        'Check to see if alternative view is even switched on
        strRegKey = String.Format("SOFTWARE\Microsoft\Office\{0}.0\Visio\Solution\SaveAsWeb\settings", Convert.ToInt32(lngVisioVersion))
        Dim strSecFormatPresentForSecViewOn As String
        ' An altformat of 0 means the alternative view is off.
        strSecFormatPresentForSecViewOn = Convert.ToString(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, strRegKey, "altformat", ""))
        If String.IsNullOrEmpty(strSecFormatPresentForSecViewOn) Then
            'New - check 64 bit OS registry node...
            strSecFormatPresentForSecViewOn = Convert.ToString(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, strRegKey.Replace("SOFTWARE\", "SOFTWARE\Wow6432Node\"), "altformat", ""))
        End If

        ' A missing altformat counts as on. A value that is not an integer makes Convert.ToInt32
        ' throw, and nothing here catches it.
        If String.IsNullOrEmpty(strSecFormatPresentForSecViewOn) OrElse Convert.ToInt32(strSecFormatPresentForSecViewOn) <> 0 Then 'do the sec view registry entry fudge as well. It looks like in visio relases earlier than 2016 this value was GIF so that's what i'm going to assume for here for backwards compatibility reasons - if the key is missing.
            Dim strSecFormat As String
            strSecFormat = Convert.ToString(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, strRegKey, "secformat", ""))
            If String.IsNullOrEmpty(strSecFormat) Then
                'New - check 64 bit OS registry node...
                strSecFormat = Convert.ToString(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, strRegKey.Replace("SOFTWARE\", "SOFTWARE\Wow6432Node\"), "secformat", If(lngVisioVersion = VisioSupport.enumVisioVersion.trVisio2007, "VML", "GIF")))
            End If
            strHTMLFileName = GetImageHTMLFileNameFromVSD(strMultiMapRoot, strTargetRoot, strMapFullPathAndFileName, strMapPageName, blnUseSubFolders, intPageIndex, strSecFormat)
        Else
            ' "" here means no secondary view, which differs from Nothing, which means the map is
            ' outside the root.
            strHTMLFileName = ""
        End If

        Return strHTMLFileName
    End Function

    Public Shared Function GetHTMLFolderComponent(ByVal strSourceMultiMapRoot As String, ByVal strTargetRoot As String, ByVal strTargetMapFullPathAndFileName As String) As String
        Dim strTargetMapPath As String
        Dim strSourceLibraryDesignator As String
        Dim strTargetLibraryDesignator As String, strHTMLFolderComp As String

        'normally for TARGET - strMapPath = strMapLibrary & ":\" 
        'NOW I WANT FOR TARGET - strMapPath = strBase "\" strMapLibrary & ":\" strTargetNavigatorExtendDesignator & "\"

        'I should never assume that the strMapFullPathAndFileName is not in utc! i.e. there might be a slash at the end
        strTargetMapPath = FileSupport.GetPath(strTargetMapFullPathAndFileName)
        strTargetMapPath = FileSupport.EnsurePathWithTrailingSlash(strTargetMapPath)

        ' The map's path and the source root are lower-cased before matching, so the folder returned
        ' is the target root as given followed by the rest in lower case.
        strTargetMapPath = strTargetMapPath.ToLower
        strSourceMultiMapRoot = FileSupport.EnsurePathWithTrailingSlash(strSourceMultiMapRoot).ToLower
        strTargetRoot = FileSupport.EnsurePathWithTrailingSlash(strTargetRoot)

        Dim strTargetStorageAtRoot As String

        strTargetStorageAtRoot = strTargetMapPath

        'start of big change for pushing root but not module**********************************************************
        If InStr(1, strTargetMapPath.ToLower, strSourceMultiMapRoot.ToLower, CompareMethod.Text) <> 1 Then
            'Filter to ensure that the TargetMapRoot is not silly e.g. 
            'CompanyData\Archive\Process Navigator\Maps3\Plan-Design\
            strSourceLibraryDesignator = GetLibraryDesignator(strSourceMultiMapRoot)
            ' The map lies outside the source multi-map root, so this branch maps the target's
            ' library folder onto the target root instead. For source root c:\maps\lib1\site1\,
            ' map folder c:\maps\lib2\site1\ and target root d:\web\lib1\site1\, the steps below
            ' give d:\web\lib2\site1\. The target root is expected to end in the same library\site
            ' layout as the source root.
            strTargetLibraryDesignator = GetTargetLibraryDesignator(strTargetMapPath, strSourceMultiMapRoot)
            ' Only the first "\<target library>\" is swapped for the source library, so the path
            ' lines up with the source root: c:\maps\lib2\site1\ becomes c:\maps\lib1\site1\.
            strTargetStorageAtRoot = Replace(strTargetMapPath, "\" & strTargetLibraryDesignator & "\", "\" & strSourceLibraryDesignator & "\", 1, 1)
            ' With the library aligned, the source root prefix is replaced once by the target
            ' root: c:\maps\lib1\site1\ becomes d:\web\lib1\site1\.
            strTargetStorageAtRoot = Replace(strTargetStorageAtRoot, strSourceMultiMapRoot, strTargetRoot, 1, 1, CompareMethod.Text)
            ' This puts the map's own library back, and it replaces every "\<source library>\" in
            ' the path, not just the first: d:\web\lib1\site1\ becomes d:\web\lib2\site1\.
            strTargetStorageAtRoot = Replace(strTargetStorageAtRoot, "\" & strSourceLibraryDesignator & "\", "\" & strTargetLibraryDesignator & "\")
        Else
            ' The map lies under the source root, so only the root prefix changes. For root
            ' c:\maps\, target root d:\web\ and map folder c:\maps\lib\site\, the result is
            ' d:\web\lib\site\.
            strTargetStorageAtRoot = Replace(strTargetMapPath, strSourceMultiMapRoot, strTargetRoot, 1, 1, CompareMethod.Text)
        End If
        'end redefinition of "start of big change for pushing root but not module**********************************************************

        strTargetStorageAtRoot = FileSupport.EnsurePathWithTrailingSlash(strTargetStorageAtRoot)
        strHTMLFolderComp = strTargetStorageAtRoot
        Return strHTMLFolderComp
    End Function

    Public Shared Function GetHTMLSubFolderComponent(ByVal strBaseFileNameComponent As String, ByVal blnUseSubFolders As Boolean) As String
        Dim strHTMLSubFolderComp As String
        If blnUseSubFolders = True Then
            strHTMLSubFolderComp = strBaseFileNameComponent & "_files\"
        Else
            strHTMLSubFolderComp = ""
        End If
        ' Lower-cased so the subfolder matches the lower-case folder and base-name components.
        Return LCase(strHTMLSubFolderComp)
    End Function

    Public Shared Function GetHTMLBaseFileNameComponent(ByVal strMapFullPathAndFileName As String, ByVal strMapPageName As String) As String
        'Return path of html file to store 
        Dim strMapFileName As String
        Dim strHTMLBaseFileComp As String
        strMapFileName = FileSupport.GetFileName(strMapFullPathAndFileName)
        strHTMLBaseFileComp = Left(strMapFileName, Len(strMapFileName) - (Len(FileSupport.GetExtension(strMapFileName)) + 1))
        ' The page name, when given, is appended after a dot.
        If strMapPageName <> "" Then strHTMLBaseFileComp = strHTMLBaseFileComp & "." & strMapPageName
        ' Underscores become spaces, so "Order_Entry" with page "Page-1" gives "order
        ' entry.page-1". It also means "A_B" and "A B" produce the same output name.
        strHTMLBaseFileComp = Replace(strHTMLBaseFileComp, "_", " ", 1, -1, CompareMethod.Text)
        Return LCase(strHTMLBaseFileComp)
    End Function

    Private Shared Function GetResourceString(
    ByVal intID As Integer) As String
        Dim strResource As String
        ' Resources are looked up as "str" plus the number in ProjectResources of this assembly. A
        ' new ResourceManager is created on every call.
        strResource = New System.Resources.ResourceManager _
        (ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly()).GetString( _
        "str" & intID)
        'Make CRLF and TAB resource constants 
        strResource = Replace(Replace(strResource, "\n", vbCrLf, 1, -1, CompareMethod.Binary), "\t", vbTab, 1, -1, CompareMethod.Binary)
        Return strResource
    End Function

    ''' <summary>
    ''' The resources must be embedded as &lt;assembly name&gt;.ProjectResources in the assembly
    ''' that holds this class.
    ''' </summary>
    Private Shared ReadOnly Property ResourceBaseName() As String
        Get
            Return AssemblyName() & ".ProjectResources"
        End Get
    End Property

    Private Shared ReadOnly Property AssemblyName() As String
        Get
            Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        End Get
    End Property

    Public Shared mblnProgressLog As Boolean
    Public Shared mblnActionLog As Boolean
    Public Shared mblnAuditTrail As Boolean
    Public Shared mstrProgressLogFileName As String
    Public Shared mstrActionLogFileName As String
    Public Shared mstrAuditTrailFileName As String
End Class
