Option Explicit On

Imports System.Text
Imports Renvarex.ProcessNavigator.Common
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Imports Aspose.Cells

'''<summary>Functionality for file support.</summary>
''' 
'''<history>
''' Ver.    Date        Reason
''' 223.0   2014-05-01  Add method GetFilesRecursive() to return a list of files for the passed initial directory and sub sirectories
''' 250.0   2014-05-23  Split file GetLockFilename into GetFileName() and GetLockFilename(), this allows FileNames to be tested separatly without a path
''' 250.0   2015-02-23  Modified UpdateLocalFileFromServer() so that the remote file is checked to load okay into a xmlDocument. If not a BadPropertiesFileException exception is thrown
''' 260.0   2015-08-06  Fix a regression introduced by VSTO adoption which led to locked files never being deleted when println() was used.
''' 260.0   2015-10-01  New Method DeleteFile(string, blnDeleteReadonly)
''' 260.0   2015-11-23  Generate a DiagramException where FileNotFoundException and DirectoryNotFoundException are encoutnered by FileSupport.OpenFileInAssociatedApp()
''' 270.0   2016-12-02  address Exception reported following pn client upgrade to 2.0.130.
''' 291.0   211-10-18   GetMyDocumentsFolder() missed a return value. new method GetTempFolder.
'''</history>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FileSupport

#Region " Private Classs - Native Methods"
  ''' <summary>
  ''' Holds the Win32 call used to turn a mapped drive letter into its network name.
  ''' </summary>
  Private Class NativeMethods
    Friend Const NO_ERROR As Integer = 0
    Friend Const lBUFFER_SIZE As Integer = 255

    ''' <summary>
    ''' The ANSI entry point is named exactly. Both strings are passed by reference so the API
    ''' fills the caller's buffer in place, and lSize carries the buffer length.
    ''' </summary>
    <DllImport("MPR.DLL", EntryPoint:="WNetGetConnectionA", _
    ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Friend Shared Function WNetGetConnection32( _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszLocalName As String, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszRemoteName As String, _
    ByRef lSize As Integer) _
    As Integer
    End Function

    ''' <summary>
    ''' The private constructor stops instances; the class only holds Shared declarations.
    ''' </summary>
    Private Sub New()
    End Sub

  End Class
#End Region

#Region " Public Events"

  '''<summary>Fired when each file is copied</summary>
  Public Shared Event CopyPathCopyingFile(ByVal strFileNameSource As String, ByVal strFileNameTarget As String)

#End Region

#Region " Private Constants"

  ' Managed Error Handling boundary. Add new error codes/msgs below
  Private Const c_mlngErrorOffset As Integer = -2147211504
  Private Const c_mlngErrMissingStringArgument As Integer = &H1
  Private Const c_mstrErrMissingStringArgument As String = "Missing string argument"

  Private Const c_mlngErrMissingFileExtension As Integer = &H2
  Private Const c_mstrErrMissingFileExtension As String = "Missing file extension"

  Private Const c_mlngErrFileDoesNotExist As Integer = &H3
  Private Const c_mstrErrFileDoesNotExist As String = "File does not exist"

  Private Const c_mlngErrCouldNotCreatePath As Integer = &H4
  Private Const c_mstrErrCouldNotCreatePath As String = "Could not create path"
#End Region   ' Constants

#Region " Public Enumerated Types"
  '''<summary>Enumerates the different types of file path</summary>
  Public Enum enumPathType
    ''' <summary>
    ''' trUnknown is the zero value, so an unassigned enumPathType variable reads as unknown.
    ''' </summary>
    trUnknown
    trDrivePath
    trUNCPath
    trHTTPPath
  End Enum
#End Region

#Region " Public Methods"

  '''<summary>Renames a file's extension</summary>
  '''<param name="strFileAndPath">The full path to the file to rename</param>
  '''<param name="strNewExtension">The new extension</param>
  '''<returns>strNewFile on success</returns>
  '''<design>
  '''<para>ReadOnly property must be set back to False in order to perform final steps (Rename)</para>   
  '''</design>
  '''
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-06  Design functionality in PN Step by Step and Online Help to handle duplicate file names in a common directory.
  ''' </history>
  Public Shared Function RenameExtension(ByVal strFileAndPath As String, ByVal strNewExtension As String) As String

    Dim strNewFile As String

    ' If strNewExtension is "" then any extension will be removed
    If strNewExtension <> "" Then
      ' Example: "bak" and ".bak" both turn a.txt into a.bak; "" turns it into a.
      If Left(strNewExtension, 1) <> "." Then
        strNewExtension = "." & strNewExtension
      End If
    End If

    Dim objFile As System.IO.FileInfo
    objFile = New System.IO.FileInfo(strFileAndPath)
    If objFile.Exists Then
      Dim strFileMinusExtension As String
      ' Only the last extension is replaced: a.b.txt becomes a.b.bak.
      strFileMinusExtension = objFile.Name.Substring(0, objFile.Name.Length - objFile.Extension.Length)
      strNewFile = objFile.DirectoryName & "\" & strFileMinusExtension & strNewExtension
      ' The file is copied and then deleted. An existing target is overwritten, and if the
      ' delete throws, both files remain.
      objFile.CopyTo(strNewFile, True)
      objFile.Delete()
    End If
    ' A missing source changes nothing and returns Nothing.
    Return strNewFile
  End Function

  '''<summary>Tests whether a given path contains a drive or a UNC sharename</summary>
  Public Shared Function ContainsPath(ByVal strPath As String) As Boolean
    ' Any recognised type counts, including http: paths.
    If GetPathType(strPath) <> enumPathType.trUnknown Then
      Return True
    Else
      Return False    ' Not a drive path or UNC share path.
    End If

  End Function

  '''<summary>Create a lock file for this file on behalf of this user</summary>
  '''<param name="strSourceFullPathAndFileName">File being locked</param>
  '''<returns>True if file lock successful</returns>
  '''<remarks>
  ''' Any Exception is held internally (no logging occurs). If locking is not enabled by the Registry
  ''' then no locking occurs and no Lock file is written. 
  ''' </remarks>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 107.0   2010-01-11  Create method
  ''' 113.0   2010-06-10  Handle exceptions: ArgumentNullException, PathTooLongException, ArgumentException, etc
  ''' </history>
  Public Shared Function CreateLockFile(ByVal strSourceFullPathAndFileName As String) As Boolean
    Dim strLockFileName As String
    Dim objLockFile As System.IO.FileInfo
    Dim encodedText As Byte()

    Try
      ' Locking is switched on per user through this registry value. When it is off, no lock
      ' file is written and False is returned.
      If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Distributed File Locking", False)) = True Then

        strLockFileName = FileSupport.GetLockFileName(strSourceFullPathAndFileName)
        objLockFile = New System.IO.FileInfo(strLockFileName)

        ' An existing lock file counts as held whoever wrote it, and the caller gets False.
        If objLockFile.Exists Then
          ' The lock file apparently already exists. A user already has the file open.
          Return False
        Else
          ' Create a lock file.
          ' http://msdn.microsoft.com/en-us/library/system.io.fileinfo.openwrite.aspx
          Using objFileStream As FileStream = objLockFile.OpenWrite()
            ' The line starts with the user name because DeleteLockFile only removes a lock
            ' whose first line begins with the current user name. No line break is written after
            ' it.
            Try

              ' Create the line to be added to the file.
              encodedText = New UTF8Encoding(True).GetBytes(System.Windows.Forms.SystemInformation.UserName & " locked file on " & Date.Now & " local time, " & Date.UtcNow & " GMT.")

              ' Add the line to the file.
              objFileStream.Write(encodedText, 0, encodedText.Length)
              objFileStream.Flush()

            Finally
              objFileStream.Close()
            End Try
          End Using

          ' True means a new lock file was written by this call.
          Return True
        End If
      Else
        ' Nothing in a Boolean function returns False, the same value that a swallowed exception
        ' leaves.
        Return Nothing
      End If

    Catch ex As Exception
    End Try

  End Function

  '''<summary>Create a file path - equalivalent to md (MkDir) from the command line</summary>
  '''<param name="strPathToCreate">Path indicating the location at which to create the folder</param>
  '''<returns>return boolean true if created, boolean false if not</returns>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' </history>
  Public Shared Function CreatePath(ByVal strPathToCreate As String) As Boolean

    If IsHTTPPath(strPathToCreate) Then
      strPathToCreate = GetEquivalentUNCPath(strPathToCreate)
    End If

    ' CreateDirectory creates every missing level and succeeds when the folder already exists,
    ' so True also covers an existing folder. An http: path with no UNC form becomes "", which
    ' CreateDirectory rejects with an exception.
    Return System.IO.Directory.CreateDirectory(strPathToCreate).Exists

  End Function

  '''<summary>Deletes the lock file if this user created it</summary>
  '''<param name="strSourceFullPathAndFileName">File being unlocked</param>
  '''<returns>True if Lock file successfully deleted</returns>
  '''<remarks>
  ''' Any Exception is held internally (no logging occurs). If locking is not enabled by the Registry
  ''' then no deleting of the Lock file occurs and Nothing is returned. 
  ''' </remarks>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 107.0   2010-01-11  Create method
  ''' </history>
  Public Shared Function DeleteLockFile(ByVal strSourceFullPathAndFileName As String) As Boolean

    Try
      If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Distributed File Locking", False)) = True Then
        Dim strLockFileName As String
        strLockFileName = FileSupport.GetLockFileName(strSourceFullPathAndFileName)
        If FileSupport.FileExists(strLockFileName) Then
          ' Check whether you were the user who locked the file
          Dim strLine As String = ""
          Using readLockFileObj As New StreamReader(strLockFileName)
            Try
              ' Only the first line is read. An empty lock file gives Nothing here, so ToLower
              ' below throws, the exception is swallowed and the lock stays.
              strLine = readLockFileObj.ReadLine()
            Finally
              readLockFileObj.Close()
            End Try
          End Using

          ' The comparison ignores case and checks that the line begins with the current user
          ' name, as CreateLockFile writes it. The delete clears ReadOnly first.
          If strLine.ToLower.StartsWith(System.Windows.Forms.SystemInformation.UserName.ToLower) Then
            FileSupport.DeleteFile(strLockFileName, True)
          End If
        End If
      Else
        Return Nothing
      End If

    Catch ex As Exception
    End Try
  End Function

  '''<summary>Tests whether a drive letter designator says a drive exists</summary>
  '''<param name="strDrive">A valid drive letter </param>
  '''<returns>True if drive has been mapped, False otherwise</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 107.0   2009-11-06  Handle unmapped drives in Multimap Root (PATH variable)
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' </history>
  Public Shared Function DriveExists(ByVal strDrive As String) As Boolean
    Dim blnDriveExists As Boolean
    Dim saLogicalDrives() As String
    Dim i As Integer

    If Len(strDrive) > 0 Then
      If Not IsUNCPath(strDrive) Then
        ' Only the first character is kept: C:\Temp\x and c both become C:\, which is compared
        ' without regard to case against the drives Environment reports.
        strDrive = Left(strDrive, 1)
        strDrive = strDrive & System.IO.Path.VolumeSeparatorChar & System.IO.Path.DirectorySeparatorChar

        saLogicalDrives = Environment.GetLogicalDrives()

        'Step thru mapped drives
        i = saLogicalDrives.GetLowerBound(0)
        Do Until i > saLogicalDrives.GetUpperBound(0) Or blnDriveExists
          If String.Compare(strDrive, saLogicalDrives(i), True) = 0 Then
            blnDriveExists = True
          Else
            i = i + 1
          End If
        Loop
        Return blnDriveExists
      Else
        Throw New ArgumentException("Argument cannot be a UNC path")
      End If
    Else
      Throw New ArgumentException("Argument not specified")
    End If

  End Function

  '''<summary>Ensures the path ends in a folder delimiter</summary>
  '''<param name="strPath">a path</param>
  '''<returns>String containing a valid path that ends with a folder delimiter</returns>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 117.0   2010-12-10  UNC path length error upon save. Modify EnsurePathWithTrailingSlash to do away with existing separator and impose correct type.
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' </history>
  Public Shared Function EnsurePathWithTrailingSlash(ByVal strPath As String) As String
    Dim strPathWithTrailingSlash As String

    ' Each method uses its own TraceSource name, so its tracing can be switched on separately in
    ' the application configuration.
    Dim objTraceSource As TraceSource = New TraceSource("Helper.FileSupport.EnsurePathWithTrailingSlash")

    objTraceSource.TraceEvent(TraceEventType.Start, 0, "EnsurePathWithTrailingSlash(""{0}"") Called", strPath)
    ' Nothing and "" both fail this test and raise ArgumentException.
    If Len(strPath) > 0 Then
      Dim strFolderDelimiter As String
      Dim strLastCharacter As String

      strFolderDelimiter = GetFolderDelimiter(strPath)
      objTraceSource.TraceEvent(TraceEventType.Verbose, 10, "strFolderDelimiter=""{0}""", strFolderDelimiter)
      strLastCharacter = Microsoft.VisualBasic.Right(strPath, 1)
      objTraceSource.TraceEvent(TraceEventType.Verbose, 20, "strLastCharacter=""{0}""", strLastCharacter)
      If strLastCharacter = Path.DirectorySeparatorChar OrElse _
          strLastCharacter = Path.AltDirectorySeparatorChar Then
        strPathWithTrailingSlash = strPath
        objTraceSource.TraceEvent(TraceEventType.Verbose, 30, "strPathWithTrailingSlash=""{0}""", strPathWithTrailingSlash)
      Else
        strPathWithTrailingSlash = strPath & strFolderDelimiter
        objTraceSource.TraceEvent(TraceEventType.Verbose, 40, "strPathWithTrailingSlash=""{0}""", strPathWithTrailingSlash)
      End If
      objTraceSource.TraceEvent(TraceEventType.Stop, 50, "EnsurePathWithTrailingSlash = strPathWithTrailingSlash ({0})", strPathWithTrailingSlash)
      Return strPathWithTrailingSlash
    Else
      objTraceSource.TraceEvent(TraceEventType.Stop, 60, "Throw New ArgumentException(""Argument not specified"")")
      Throw New ArgumentException("Argument not specified")
    End If

  End Function

  '''<summary>Ensures no path ending in a slash unless it is the path to the root of a drive</summary>
  '''<param name="strFullPath">a full path</param>
  '''<returns>String containing a valid path</returns>
  '''<history>
  ''' Ver.   Date        Reason
  ''' 130.0  2011-10-18  Cannot copy a partner file store into a location which has a folder structure several levels deep.
  ''' </history>
  Public Shared Function EnsureProperFullPath(ByVal strFullPath As String) As String

    ' Nothing compares equal to "" in Visual Basic, so it also returns "".
    If strFullPath <> "" Then
      ' A root keeps its separator: C:\ stays C:\, while C:\Temp\ becomes C:\Temp. Only one
      ' trailing backslash is removed, and a forward slash is kept.
      If strFullPath = System.IO.Path.GetPathRoot(strFullPath) Then
        Return strFullPath
      ElseIf Microsoft.VisualBasic.Right(strFullPath, 1) = System.IO.Path.DirectorySeparatorChar Then
        Return Microsoft.VisualBasic.Left(strFullPath, Len(strFullPath) - 1)
      Else
        Return strFullPath
      End If
    Else
      Return ""
    End If

  End Function

  '''<summary>Checks whether the file exists on the file system</summary>
  '''<param name="strPathAndFileName">The path and file within it</param>
  '''<returns>boolean true if file exists, boolean false if not</returns>
  '''<remarks>The Exists method is unreliable when used with server paths mapped as remote shares
  '''</remarks>
  '''<history>
  ''' Ver.   Date        Reason
  ''' 130.0  2011-10-18  Some files incorrectly reported as Already exists
  ''' 113.0  2010-12-09  Files can be erroneously reported as not existing. At a time when other threads are querying file. Create new method in.
  ''' 101.0  2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' </history>
  Public Shared Function FileExists(ByVal strPathAndFileName As String) As Boolean
    Const c_strRegKey As String = "Software\Renvarex\Helper\FileSupport"
    Const c_strRegEntry As String = "FileRefresh"
    Const c_intFileRefreshDefault As Integer = 10

    Dim objTraceSource As TraceSource = New TraceSource("Helper.FileSupport.FileExists")

    Dim blnFileExists As Boolean
    Dim objFileInfo As System.IO.FileInfo
    Dim strFolder As String
    Dim strFiles() As String
    Dim i As Integer

    objTraceSource.TraceEvent(TraceEventType.Start, 0, "FileExists(""{0}"") Called", strPathAndFileName)
    If IsHTTPPath(strPathAndFileName) Then
      objTraceSource.TraceEvent(TraceEventType.Verbose, 10, "IsHTTPPath(""{0}"") = True", strPathAndFileName)
      strPathAndFileName = GetEquivalentUNCPath(strPathAndFileName)
      objTraceSource.TraceEvent(TraceEventType.Verbose, 20, "strPathAndFileName = ""{0}""", strPathAndFileName)
    End If
    blnFileExists = System.IO.File.Exists(strPathAndFileName)
    objTraceSource.TraceEvent(TraceEventType.Verbose, 30, "blnFileExists = {0}", blnFileExists)
    ' The fallback lists the parent folder and compares each entry with FilesMatch. FilesMatch
    ' also treats a mapped drive path and its UNC path as the same file.
    If blnFileExists = False Then
      ' You will get here if the server path is mapped as a remote share
      ' "File.Exists" is unreliable when used with server paths mapped as remote shares
      strFolder = GetPath(strPathAndFileName)
      objTraceSource.TraceEvent(TraceEventType.Verbose, 40, "strFolder = {0}", strFolder)
      If PathExists(strFolder) Then
        strFiles = Directory.GetFiles(strFolder)
        objTraceSource.TraceData(TraceEventType.Verbose, 50, strFiles)
        objTraceSource.TraceEvent(TraceEventType.Verbose, 60, "Do Until blnFileExists OrElse i > strFiles.GetUpperBound(0)")
        ' i starts at 0 from its declaration. An empty folder has an upper bound of -1, so the
        ' loop body never runs.
        Do Until blnFileExists OrElse i > strFiles.GetUpperBound(0)
          objTraceSource.TraceEvent(TraceEventType.Verbose, 70, "i = {0}, strFiles(i) = ""{1}""", i, strFiles(i))
          If FilesMatch(strPathAndFileName, strFiles(i)) Then
            blnFileExists = True
            objTraceSource.TraceEvent(TraceEventType.Verbose, 80, "blnFileExists = True")
          Else
            i = i + 1
          End If
        Loop
        objTraceSource.TraceEvent(TraceEventType.Verbose, 90, "Loop")
        If blnFileExists Then
          Dim intFileRefresh As Integer

          ' Emulate the "File.Exists" code. Use the "FileInfo.Refresh" method instead.
          ' "FileInfo.Refresh" is reliable when used with server paths mapped as remote shares
          objFileInfo = New FileInfo(strPathAndFileName)
          ' The FileRefresh registry value sets how many refresh passes are made, 10 by default.
          intFileRefresh = CInt(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, c_strRegKey, c_strRegEntry, c_intFileRefreshDefault))
          objTraceSource.TraceEvent(TraceEventType.Verbose, 100, "intFileRefresh = {0}", intFileRefresh)
          i = 0
          objTraceSource.TraceEvent(TraceEventType.Verbose, 110, "Do Until File.Exists(strPathAndFileName) OrElse i = intFileRefresh")
          ' The return value is already True here, and this loop does not change it. It only
          ' gives the share up to intFileRefresh refresh passes, pumping messages with DoEvents,
          ' to report the file before the caller uses it. The counter stops only on equality, so
          ' 0 skips the wait and a negative value leaves File.Exists as the only way out.
          Do Until File.Exists(strPathAndFileName) OrElse i = intFileRefresh
            objTraceSource.TraceEvent(TraceEventType.Verbose, 120, "i = {0}", i)
            objFileInfo.Refresh()
            objTraceSource.TraceEvent(TraceEventType.Verbose, 130, "fileInfoObj.Refresh()")
            ProcessNavigatorSupport.DoEvents()
            objTraceSource.TraceEvent(TraceEventType.Verbose, 140, "Helper.ProcessNavigatorSupport.DoEvents()")
            i = i + 1
          Loop
          objTraceSource.TraceEvent(TraceEventType.Verbose, 150, "Loop")
        End If
      End If
    End If
    objTraceSource.TraceEvent(TraceEventType.Stop, 160, " Return blnFileExists ({0})", blnFileExists)
    Return blnFileExists

  End Function

  '''<summary>Tests whether two paths and file combinations are equivalent</summary>
  '''<param name="strFile1">first file and path</param>
  '''<param name="strFile2">second file and path</param>
  '''<returns>boolean True if they are equivalent</returns>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 130.0   2011-10-18  Some files incorrectly reported as Already exists. 
  ''' 112.0   2010-01-11  Add support for detection of locked files using a lock file
  ''' </history>
  Public Shared Function FilesMatch(ByVal strFile1 As String, ByVal strFile2 As String) As Boolean
    Dim blnFilesMatch As Boolean

    blnFilesMatch = False
    ' The plain comparison ignores case and runs first, so identical paths match without the
    ' drive lookup.
    If String.Compare(strFile1, strFile2, True) = 0 Then
      blnFilesMatch = True
    Else
      Dim strFile1UNC As String
      Dim strFile2UNC As String

      strFile1UNC = GetEquivalentUNCPath(strFile1)
      strFile2UNC = GetEquivalentUNCPath(strFile2)
      ' Both UNC forms must be non-empty. Two local paths with no UNC form both give "" and
      ' would otherwise match each other.
      If strFile1UNC <> String.Empty AndAlso strFile2UNC <> String.Empty Then
        If String.Compare(strFile1UNC, strFile2UNC, True) = 0 Then
          blnFilesMatch = True
        End If
      End If
    End If
    Return blnFilesMatch
  End Function

  '''<summary>Generates a unique filename given a path and an extension</summary>
  '''<param name="strDirectory">A valid directory path</param>
  '''<param name="extension">A 3-character filename extension</param>
  '''<returns>Unique file name in the specified directory path of form "tr???.ext", where ??? is a unique number</returns>
  ''' 
  '''<remarks>Renamed from GetTempFile</remarks>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 112.0   2010-01-11  Add support for detection of locked files using a lock file
  ''' 112.0   2010-01-12  Unique filename is not generated
  ''' </history>
  Public Shared Function GenerateUniqueFilename(ByVal strDirectory As String, Optional ByVal [extension] As String = "tmp") As String
    Const c_strPrefix As String = "tr"

    Dim objTraceSource As TraceSource = New TraceSource("Helper.FileSupport.GenerateUniqueFilename")

    Dim i As Integer = 0
    Dim strLocalReturnValue As String

    objTraceSource.TraceEvent(TraceEventType.Start, 0, "GenerateUniqueFilename(""{0}"", ""{1}"") Called", strDirectory, [extension])
    ' EnsurePathWithTrailingSlash throws for an empty directory, so an empty strDirectory fails
    ' here.
    strDirectory = FileSupport.EnsurePathWithTrailingSlash(strDirectory)
    objTraceSource.TraceEvent(TraceEventType.Verbose, 10, "strDirectory = ""{0}""", strDirectory)
    ' Numbers are tried from 1 upward and the first free one is returned; with tr1.tmp and
    ' tr2.tmp present, the result is tr3.tmp. The name is only checked, not created, so it is
    ' free only at the moment of the check.
    Do
      i = i + 1
      strLocalReturnValue = strDirectory & c_strPrefix & i & "." & [extension]
      objTraceSource.TraceEvent(TraceEventType.Verbose, 10, "strLocalReturnValue = ""{0}""", strLocalReturnValue)
    Loop While FileSupport.FileExists(strLocalReturnValue)
    objTraceSource.TraceEvent(TraceEventType.Stop, 20, "GenerateUniqueFilename = strLocalReturnValue ({0})", strLocalReturnValue)
    Return strLocalReturnValue

  End Function

  '''<summary>Returns the path to the CommonFiles folder</summary>
  '''<returns>String containing CommonFiles folder path</returns>  
  Public Shared Function GetCommonFilesFolder() As String

    Return System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)

  End Function

  '''<summary>Returns the path to the Renvarex folder under the CommonFiles folder</summary>
  '''<returns>String containing Common Files\Renvarex folder path</returns>  
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 115.0   2010-06-14  Add method GetCommonFilesFolder
  ''' 115.0   2010-06-14  Add method GetCommonFilesRenvarexFolder
  ''' 115.0   2010-06-15  Add necessary separator between folder and file suffix
  ''' </history>
  Public Shared Function GetCommonFilesRenvarexFolder() As String

    Dim strbFolder As New System.Text.StringBuilder
    ' The trailing separator has to be present before the folder name is appended; without it,
    ' the name would join the last segment of the Common Files path.
    strbFolder.Append(FileSupport.EnsurePathWithTrailingSlash(GetCommonFilesFolder()))
    strbFolder.Append("Renvarex")
    Return strbFolder.ToString

  End Function

  '''<summary>Returns the common path shared by the two parameter paths</summary>
  '''<param name="strPath1">Path of form "C:\..." or "\\server\share"</param>
  '''<param name="strPath2">Path of form "C:\..." or "\\server\share"</param>    
  '''<returns>Shared path of form "C:\..." or "\\server\share"</returns>
  '''<remarks>Returns "" if the two paths do not share a common path</remarks>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 117.0   2010-09-27  Modify signature to pass by value rather than ByRef. Changed code accordingly
  ''' </history>
  Public Shared Function GetCommonPath(ByVal strPath1 As String, ByVal strPath2 As String) As String
    Dim strPathType1 As enumPathType
    Dim strPathType2 As enumPathType
    Dim blnIncompatiblePathTypes As Boolean
    Dim strNewPath1 As String
    Dim strNewPath2 As String
    Dim blnFoundCommonPath As Boolean
    Dim blnReachedTop As Boolean

    strNewPath1 = strPath1
    strNewPath2 = strPath2

    blnFoundCommonPath = False
    blnReachedTop = False
    ' Get path types
    strPathType1 = GetPathType(strNewPath1)
    strPathType2 = GetPathType(strNewPath2)

    ' Only implmenting support for drive-, or UNC-based paths
    If strPathType1 <> enumPathType.trUnknown AndAlso _
        strPathType2 <> enumPathType.trUnknown Then

      ' Can only compare paths if they are the same type
      If strPathType1 <> strPathType2 Then
        blnIncompatiblePathTypes = True
      ElseIf strPathType1 = enumPathType.trDrivePath AndAlso _
          strPathType2 = enumPathType.trDrivePath Then
        ' For drive types, the common path must be on the same drive
        Dim strDrive1 As String
        Dim strDrive2 As String

        strDrive1 = GetDrive(strNewPath1)
        strDrive2 = GetDrive(strNewPath2)
        ' Drive letters are compared without regard to case, so c: and C: are the same drive.
        If strDrive1.ToUpper <> strDrive2.ToUpper Then
          ' Not on same drive. Can't have a shared path
          blnIncompatiblePathTypes = True
        End If
      End If

      ' Convert incompatible path deltails to a common format UNC path
      If blnIncompatiblePathTypes Then
        ' Paths of different types, or drive paths on different drives, are compared in their
        ' UNC forms. Two letters mapped to the same share can therefore still have a common
        ' path.
        strNewPath1 = GetEquivalentUNCPath(strNewPath1)
        strNewPath2 = GetEquivalentUNCPath(strNewPath2)
      End If

      ' Conversion to UNC gives "" for a drive that is not mapped. This length test therefore
      ' makes an unmapped drive on either side end with "".
      If Len(strNewPath1) >= 3 And Len(strNewPath2) >= 3 Then
        ' Both have at least 3 characters
        Do Until blnFoundCommonPath Or blnReachedTop

          ' This is a textual prefix test that ignores case. Path1 is shortened one folder at a
          ' time until it is a prefix of path2. Example: C:\Temp\a.xml against C:\Temp\Sub\b.xml
          ' shortens to C:\Temp, which is returned.
          If InStr(1, strNewPath2, strNewPath1, CompareMethod.Text) = 1 Then
            blnFoundCommonPath = True
          ElseIf PathIsDriveRoot(strNewPath1) Or PathIsUNCRoot(strNewPath1) Then
            blnReachedTop = True
          Else
            strNewPath1 = GetPath(strNewPath1)
          End If

        Loop

      End If

    End If

    If blnFoundCommonPath Then
      Return EnsureProperFullPath(strNewPath1)
    Else
      Return ""
    End If

  End Function

  '''<summary>Returns the Drive or network sharename</summary>
  '''<param name="strPath">Full path containing an optional drive</param>
  '''<returns>A full path containing any valid drive letter and network sharename</returns>
  '''<remarks>Returns "" if the parameter was not a valid path or was unmapped</remarks>
  Public Shared Function GetDrive(ByRef strPath As String) As String
    ' Returns the Drive and sharename   
    Dim strDrive As String

    ' Example: C:\Temp\x gives C:, and \\srv\share\x gives \\srv\share. A server with no share,
    ' such as \\srv, gives "".
    strDrive = Path.GetPathRoot(strPath)
    If IsUNCPath(strDrive) AndAlso GetUNCSharedResource(strDrive) = "" Then
      strDrive = ""
    End If

    If strDrive <> "" AndAlso Microsoft.VisualBasic.Right(strDrive, 1) = "\" Then
      strDrive = Microsoft.VisualBasic.Left(strDrive, Len(strDrive) - 1)
    End If

    Return strDrive

  End Function

  '''<summary>Returns the UNC path parameter if it is UNC. Else returns the removable media path.</summary>
  '''<param name="strLocalPath">A path containing an unmapped drive designation, a mapped drive designation, or a UNC path</param>
  '''<returns>UNC path. "" if not a UNC path</returns>
  ''' 
  '''<remarks>Does not produce a UNC path for a non-drive-designation path</remarks>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 110.0   2009-11-27  Correct GetEquivalentUNCPath() to Trim strings in WNETGetConnection
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' 101.0   2009-11-02  UNC path translation "http://" file prefix representation
  ''' 113.0   2010-06-23  Remove trailing folder delimiter
  ''' </history>
  Public Shared Function GetEquivalentUNCPath(ByVal strLocalPath As String) As String

    Dim objTraceSource As TraceSource = New TraceSource("Helper.FileSupport.GetEquivalentUNCPath")

    Const c_strHTTPPrefix As String = "http:"

    Dim strLocalReturnValue As String = ""

    objTraceSource.TraceEvent(TraceEventType.Start, 0, "GetEquivalentUNCPath(""{0}"") Called", strLocalPath)
    objTraceSource.TraceEvent(TraceEventType.Verbose, 10, "strLocalReturnValue = """"")
    strLocalReturnValue = "" ' Set default return value to empty string
    If IsUNCPath(strLocalPath) Then
      objTraceSource.TraceEvent(TraceEventType.Verbose, 20, "IsUNCPath({0})=True", strLocalPath)
      objTraceSource.TraceEvent(TraceEventType.Verbose, 30, "strLocalReturnValue = ""{0}""", strLocalPath)
      strLocalReturnValue = strLocalPath
    Else
      objTraceSource.TraceEvent(TraceEventType.Verbose, 40, "IsUNCPath({0})=False", strLocalPath)
      ' The prefix check ignores case, so HTTP: matches too; https: does not.
      If strLocalPath.ToUpper.StartsWith(c_strHTTPPrefix.ToUpper) Then
        ' "http://xyz" becomes "\\xyz"
        objTraceSource.TraceEvent(TraceEventType.Verbose, 50, """{0}"".ToUpper.StartsWith(c_strHTTPPrefix.ToUpper)=True", strLocalPath)
        strLocalPath = strLocalPath.Remove(0, Len(c_strHTTPPrefix))

        ' Replace any "/" characters with "\" characters
        strLocalPath = strLocalPath.Replace("/", "\")

        ' Don't process any "\\" characters at beginning of string
        strLocalPath = strLocalPath.TrimStart(New Char() {"\"c})

        strLocalPath = "\\" & strLocalPath
        objTraceSource.TraceEvent(TraceEventType.Verbose, 60, "strLocalReturnValue = ""{0}""", strLocalPath)
        strLocalReturnValue = strLocalPath
      Else
        objTraceSource.TraceEvent(TraceEventType.Verbose, 70, """{0}"".ToUpper.StartsWith(c_strHTTPPrefix.ToUpper)=False", strLocalPath)
        Dim strDrive As String
        Dim strRemoteName As String
        Dim intPosition As Integer
        Dim lngStatus As Integer
        Dim lngBufferSize As Integer

        ' The drive is everything before the first backslash, so C:\x gives C:. A path without
        ' any backslash, including a bare C:, yields "".
        intPosition = InStr(1, strLocalPath, "\", CompareMethod.Text)
        objTraceSource.TraceEvent(TraceEventType.Verbose, 80, "InStr(1, ""{0}"", ""\"", CompareMethod.Text)={1}", strLocalPath, intPosition)
        If intPosition > 0 Then
          strDrive = Left(strLocalPath, intPosition - 1)
          objTraceSource.TraceEvent(TraceEventType.Verbose, 90, "strDrive={0}", strDrive)
          ' Preset string
          strRemoteName = Space(NativeMethods.lBUFFER_SIZE)
          lngBufferSize = NativeMethods.lBUFFER_SIZE

          Try
            lngStatus = NativeMethods.WNetGetConnection32(strDrive, strRemoteName, lngBufferSize)
          Catch ex As DllNotFoundException
            ' No MPR.DLL (Mono): answered as for a drive that is not mapped.
            lngStatus = -1
          End Try
          objTraceSource.TraceEvent(TraceEventType.Verbose, 100, "lngStatus={0}", lngStatus)
          If lngStatus = NativeMethods.NO_ERROR Then
            ' The API ends the name with a null character; everything from it onward is buffer
            ' padding and is cut off.
            strRemoteName = Left(strRemoteName, InStr(1, strRemoteName, vbNullChar, CompareMethod.Text) - 1)
            objTraceSource.TraceEvent(TraceEventType.Verbose, 110, "strRemoteName={0}", strRemoteName)
            ' Replace Drive Letter with the Remote Name
            strLocalReturnValue = strRemoteName & Microsoft.VisualBasic.Right(strLocalPath, Len(strLocalPath) - (intPosition - 1))
            objTraceSource.TraceEvent(TraceEventType.Verbose, 120, "strLocalReturnValue={0}", strLocalReturnValue)
          End If
        End If

      End If

    End If
    ' Trailing backslashes are always trimmed, so \\srv\share\ becomes \\srv\share.
    strLocalReturnValue = strLocalReturnValue.TrimEnd(New Char() {"\"c})
    objTraceSource.TraceEvent(TraceEventType.Verbose, 130, "strLocalReturnValue={0}", strLocalReturnValue)


    objTraceSource.TraceEvent(TraceEventType.Stop, 140, "Return strLocalReturnValue ({0})", strLocalReturnValue)
    Return strLocalReturnValue
  End Function

  '''<summary>Returns the extension of the path and file specified by the parameter</summary>
  '''<param name="strFileAndPath">Path and file for which to return extension</param>      
  '''<returns>Extension of form "TXT" for instance. "" if no extension</returns>
  Public Shared Function GetExtension(ByVal strFileAndPath As String) As String

    Dim strExtension As String

    strExtension = Path.GetExtension(strFileAndPath)
    If strExtension <> "" Then
      ' Example: a.txt gives txt, and a name without an extension gives "".
      strExtension = Microsoft.VisualBasic.Right(strExtension, Len(strExtension) - 1)
    End If

    Return strExtension

  End Function

  '''<summary>Returns the unambiguous existing path given a path with file name</summary>
  '''<param name="strFullPath">Path, possibly containing file name</param> 
  '''<returns>Path, not containing a file name and guaranteed to exist. "" if no part of the path exists.</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-10  SR00001669: Create Log function on the TestStation does not create C:\Documents and Settings\All Users\Application Data\Renvarex\Process Navigator\7.1\LogFiles
  ''' 113.0   2010-04-12  Compare with root of path - it could be the user root folder.
  ''' </history>
  Public Shared Function GetExistingPath(ByVal strFullPath As String) As String
    Dim blnFound As Boolean

    ' Example: for C:\Logs\New\a.txt where only C:\Logs exists, the walk returns C:\Logs. A path
    ' with no drive, share or http: prefix, unless it exists as given, has no parent through
    ' GetPath, which returns Nothing and ends the walk with "".
    Do Until blnFound OrElse PathExists(strFullPath)
      If strFullPath Is Nothing OrElse PathIsDriveRoot(strFullPath) OrElse PathIsUNCRoot(strFullPath) Then
        blnFound = True
      Else
        strFullPath = GetPath(strFullPath)
      End If
    Loop

    ' Path must exists, but may not be root
    If blnFound Then
      ' A root that does not exist, such as an unmapped drive, gives "".
      If PathExists(strFullPath) Then
        GetExistingPath = strFullPath
      Else
        GetExistingPath = ""
      End If
    Else
      ' If loop did not terminate with blnfound = True
      GetExistingPath = strFullPath
    End If

    If GetExistingPath <> "" Then
      ' Trim any trailing backslash unless it is a root directory
      GetExistingPath = EnsureProperFullPath(GetExistingPath)
    End If

  End Function

  '''<summary>Returns the creation date of the specified file</summary>
  '''<param name="strFile">A valid file path</param>
  '''<returns>Date/time value of form "2/2/2000 10:34:12 pm"</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 102.0   2009-11-30  Step by Step Installer must process certain files if they have newer version number
  ''' </history>
  Public Shared Function GetFileDateCreated(ByVal strFile As String) As Date
    ' Return creation date - a date
    Return File.GetCreationTime(strFile)
  End Function

  '''<summary>Returns the modification date of the specified file</summary>
  '''<param name="strFile">A valid file path</param>
  '''<returns>Date/time value of form "2/2/2000 10:34:12 pm"</returns>
  '''<remarks>Returns Nothing if the file does not exist on the file system</remarks>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 113.0   2010-05-27  Relative paths not substituted properly in PN WebAccess shared  Package
  ''' </history>
  Public Shared Function GetFileDateModified(ByVal strFile As String) As Date
    ' Return modification date - a date
    If FileExists(strFile) Then
      ' Reached only when FileExists finds the file. Otherwise the function ends without a
      ' Return and yields Date.MinValue instead of throwing.
      Return File.GetLastWriteTime(strFile)
    End If
  End Function

  '''<summary>Returns the filename in a given filename and path</summary>
  '''<param name="strFileAndPath">A filename and path. Delimited by "\"</param>
  '''<returns>The file name</returns>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 130.0   2011-10-18  Some files incorrectly reported as Already exists. 
  ''' </history>
  Public Shared Function GetFileName(ByVal strFileAndPath As String) As String
    Return Path.GetFileName(strFileAndPath)
  End Function

  '''<summary>Get the full path name to the lock file associated with the passed filename and path</summary>
  '''<param name="strFileAndPath">filename and path of a file needing anti-concurrent update protection</param>
  '''<returns>the Lock file name</returns>
  '''<requirement name="File Support">
  ''' <para>Create simple locking mechanism for file access in a multiuser environment</para>
  '''</requirement>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 112.0   2010-01-11  Add support for detection of locked files using a lock file
  ''' 250.0   2014-05-23  Split file GetLockFilename into GetFileName() and GetLockFilename(), this allows FileNames to be tested separatly without a path
  ''' 250.0   2014-05-23  Correct use of filename and extension so that they are removed from filename for lock file
  '''</history>
  Public Shared Function GetLockFileName(ByVal strFileAndPath As String) As String
    ' Create the lock file name

    Dim strFileName As String
    Dim strLockFileName As String

    ' Example: C:\maps\Order.vsdx gives C:\maps\~trOrder.~txt. The extra 1 removes the dot, so
    ' the name is expected to have an extension.
    strFileName = FileSupport.GetFileName(strFileAndPath)
    ' Append '~tr' to beginning of file name to create "~tr<file Name>.~txt"
    strLockFileName = "~tr" & strFileName.Substring(0, strFileName.Length - FileSupport.GetExtension(strFileName).Length - 1) & ".~txt"
    Return FileSupport.EnsurePathWithTrailingSlash(FileSupport.GetPath(strFileAndPath)) & strLockFileName

  End Function

  '''<summary>Returns the file size of the specified file</summary>
  '''<param name="strFile">A valid file path</param>
  '''<returns>String containing size of file in KB. "" if file not found</returns>
  Public Shared Function GetFileSize(ByVal strFile As String) As String
    Dim strReturn As String
    Dim lngKiloBytes As Int64
    Dim objFile As System.IO.FileInfo
    strReturn = ""
    objFile = New System.IO.FileInfo(strFile)
    If objFile.Exists Then
      ' The division yields a Double, and CType rounds halves to even. Examples: 1536 bytes is
      ' 1.5 and gives 2 KB; 2560 bytes is 2.5 and gives 2 KB; 1,234,567 bytes gives 1,206 KB.
      ' The "#,#" format prints nothing for 0, so a file of 512 bytes or less gives " KB".
      lngKiloBytes = CType(objFile.Length / 1024, Int64)
      strReturn = lngKiloBytes.ToString("#,#") & " KB"
    End If
    Return strReturn
  End Function

  '''<summary>Returns the file size in bytes for the passed parameter</summary>
  '''<param name="strFile">A valid file path</param>
  '''<returns>Size of file in Bytes. 0 if not a file</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 113.031 2010-06-03  Add method FileSupport.GetFileSizeInBytes() from updating files.
  ''' </history>
  Public Shared Function GetFileSizeInBytes(ByVal strFile As String) As Int64
    Dim objFile As System.IO.FileInfo
    Dim intBytes As Int64

    objFile = New System.IO.FileInfo(strFile)
    If objFile.Exists Then
      intBytes = objFile.Length
    End If

    Return intBytes

  End Function

  '''<summary>Returns a list of files from the starting directory and any sub directories</summary>
  '''<param name="initial">The initial directory to list files from</param>
  '''<returns>A list of file paths</returns>
  '''<remarks>This could be done with Directory.GetFiles(initialPath, "*vs*", SearchOption.AllDirectories) 
  ''' except we want to handle exceptions by skipping that sub directory and carry on.
  ''' An exception occurs with systemprofile
  ''' </remarks>
  Public Shared Function GetFilesRecursive(initial As String) As List(Of String)
    ' http://stackoverflow.com/questions/1648817/handling-unauthorizedaccessexception-in-directory-getfiles

    Dim result As New List(Of String)
    ' An explicit stack walks the tree depth first without recursion, so deep trees do not grow
    ' the call stack. The result is not sorted.
    Dim stack As New Stack(Of String)

    ' Add initial directory
    stack.Push(initial)

    ' Continue processing for each stacked directory
    Do While (stack.Count > 0)
      Dim dir As String = stack.Pop
      ' A folder that cannot be read is skipped along with everything below it. Files added from
      ' it before the failure stay in the list, and an unreadable initial folder gives an empty
      ' list.
      Try
        ' Add files in current directory, their extensions in any letter case, as on Windows
        Dim strDirFiles As String() = Directory.GetFiles(dir)
        result.AddRange(strDirFiles.Where(Function(f) f.EndsWith(".vsdx", StringComparison.OrdinalIgnoreCase)))
        result.AddRange(strDirFiles.Where(Function(f) f.EndsWith(".vsdm", StringComparison.OrdinalIgnoreCase)))
        result.AddRange(strDirFiles.Where(Function(f) f.EndsWith(".vdx", StringComparison.OrdinalIgnoreCase)))
        ' Add child directories
        Dim d As String
        For Each d In Directory.GetDirectories(dir)
          stack.Push(d)
        Next

      Catch ex As Exception
        'Do Nothing
      End Try

    Loop
    Return result
  End Function

  '''<summary>Returns the file version of the specified file</summary>
  '''<param name="strFile">A valid file path</param>
  '''<returns>String containing version of file in form "1.2.3123.12"</returns>
  Public Shared Function GetFileVersion(ByVal strFile As String) As String
    'Get info version is based on outer version
    Dim objProduct As System.Diagnostics.FileVersionInfo
    Dim strVersion As String
    objProduct = System.Diagnostics.FileVersionInfo.GetVersionInfo(strFile)
    strVersion = objProduct.FileMajorPart & "." & objProduct.FileMinorPart & "." & objProduct.FileBuildPart & "." & objProduct.FilePrivatePart
    objProduct = Nothing
    Return strVersion
  End Function

  '''<summary>Returns the path delimiter based on the passed PathType</summary>
  '''<param name="lngPathType">One of the enumPathType values</param>
  '''<returns>delimiter, which is a string so that in future delimiters could be mulit-character</returns>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' </history>
  Public Shared Function GetFolderDelimiter(ByVal lngPathType As enumPathType) As String

    Dim strDelimiter As String = Nothing

    Select Case lngPathType

      Case enumPathType.trUnknown
      ' Do nothing
      Case enumPathType.trDrivePath, enumPathType.trUNCPath
        ' Nothing for trUnknown appends nothing when concatenated, which
        ' EnsurePathWithTrailingSlash relies on.
        strDelimiter = System.IO.Path.DirectorySeparatorChar
      Case enumPathType.trHTTPPath
        strDelimiter = System.IO.Path.AltDirectorySeparatorChar

    End Select
    Return strDelimiter

  End Function

  '''<summary>Returns the path delimiter in a given path</summary>
  '''<param name="strPath">path, optionally containing a file</param>
  '''<returns>The delimiter</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' </history>
  Public Shared Function GetFolderDelimiter(ByVal strPath As String) As String
    Dim strDelimiter As String = Nothing
    Dim strPathType As enumPathType
    Dim lngPathDelimPosition As Int64
    Dim lngFileDelimPosition As Int64
    Dim chrSeparator As Char = Path.DirectorySeparatorChar
    Dim chrAltSeparator As Char = Path.AltDirectorySeparatorChar
    Dim blnContainsFile As Boolean = False

    strPathType = GetPathType(strPath)
    If strPathType <> enumPathType.trUnknown Then
      strDelimiter = GetFolderDelimiter(strPathType)
    Else
      ' For a path of no known type, whichever separator comes first wins. Example: a/b\c gives
      ' /, a\b gives \, and a name with neither gives Nothing.
      lngPathDelimPosition = strPath.IndexOf(chrSeparator)
      lngFileDelimPosition = strPath.IndexOf(chrAltSeparator)
      Dim blnContainsPath As Boolean = strPath.Contains(chrSeparator)
      blnContainsFile = strPath.Contains(chrAltSeparator)
      If blnContainsPath Then
        If Not blnContainsFile Then
          strDelimiter = chrSeparator
        Else
          If lngPathDelimPosition < lngFileDelimPosition Then
            strDelimiter = chrSeparator
          Else
            strDelimiter = chrAltSeparator
          End If
        End If
      ElseIf blnContainsFile Then
        strDelimiter = chrAltSeparator
      End If
    End If
    Return strDelimiter
  End Function

  '''<summary>Given a relative path, a source folder, returns the full path</summary>
  '''<param name="strRelativePathAndFileName">a relative path for which full path is required</param>
  '''<param name="strSourceFolder">The path to the folder from which the passed path is relatively derived</param>
  '''<returns>the full path given a relative path, source path, and source file</returns>
  Public Shared Function GetFullPathFromRelative(ByVal strRelativePathAndFileName As String, ByVal strSourceFolder As String) As String
    Dim blnIsUNC As Boolean
    Dim strFolderDesignator As String = Nothing
    Dim strRelativePathArray() As String
    Dim strSourceFileArray() As String
    Dim c As Integer
    Dim lngNumLevels As Integer
    Dim strTerminalFolder As String = Nothing
    Dim strFilename As String = Nothing

    ' Absolute paths, meaning a colon anywhere or a leading \\, are returned unchanged.
    If Not IsRelativePath(strRelativePathAndFileName) Then
      Return strRelativePathAndFileName
    End If

    ' The relative path is split by its own delimiter. The source folder's delimiter, set below,
    ' rebuilds the result, so ../img/a.png against C:\maps\sub becomes C:\maps\img\a.png.
    strFolderDesignator = GetFolderDelimiter(strRelativePathAndFileName)

    strRelativePathArray = Split(strRelativePathAndFileName, strFolderDesignator, -1, CompareMethod.Text)


    ' A name with no delimiter splits into a single element.
    If UBound(strRelativePathArray) = 0 Then
      ' strRelativePathAndFileName is not a relative path, but a simple filename.
      ' The result is simply the filename appended to the folder containing the lookup file
      Return EnsurePathWithTrailingSlash(strSourceFolder) & strRelativePathAndFileName
    End If

    strFolderDesignator = GetFolderDelimiter(strSourceFolder)
    blnIsUNC = IsUNCPath(strSourceFolder)

    If blnIsUNC Then
      ' The leading \\ is stripped so that splitting does not produce empty elements at the
      ' front. It is put back before returning.
      strSourceFolder = Strings.Right(strSourceFolder, strSourceFolder.Length - "\\".Length)
    End If

    ' A trailing delimiter is removed so that the split has no empty last element.
    If Microsoft.VisualBasic.Right(strSourceFolder, 1) = strFolderDesignator Then
      strSourceFolder = Microsoft.VisualBasic.Left(strSourceFolder, Len(strSourceFolder) - 1)
    End If

    strSourceFileArray = Split(strSourceFolder, strFolderDesignator, -1, CompareMethod.Text)

    ' Walk the relative path from its last element, counting levels up
    For c = UBound(strRelativePathArray) To LBound(strRelativePathArray) Step -1

      Select Case strRelativePathArray(c)
        Case ".", ""
          ' Do nothing
        Case ".."
          lngNumLevels = lngNumLevels + 1
        Case Else
          If strFilename = "" Then
            strFilename = strRelativePathArray(c)
          Else
            strFilename = strRelativePathArray(c) & strFolderDesignator & strFilename
          End If
      End Select

    Next

    ' Example: C:\maps\sub splits into three elements with upper bound 2, and one level up keeps
    ' elements 0 and 1, which is C:\maps. When more levels are requested than exist, the first
    ' element alone becomes the base, such as C: for a drive path.
    If (UBound(strSourceFileArray) - lngNumLevels) < LBound(strSourceFileArray) Then
      ' Error in path. The relative path specifies more levels up
      Return strSourceFileArray(LBound(strSourceFileArray)) & strFolderDesignator & strFilename

    Else
      For c = LBound(strSourceFileArray) To UBound(strSourceFileArray) - lngNumLevels
        ' Keyed on the first element, so the empty one before a leading / is kept.
        If c = LBound(strSourceFileArray) Then
          strTerminalFolder = strSourceFileArray(c)
        Else
          strTerminalFolder = strTerminalFolder & strFolderDesignator & strSourceFileArray(c)
        End If
      Next

      If blnIsUNC Then
        strTerminalFolder = "\\" & strTerminalFolder
      End If

      Return EnsurePathWithTrailingSlash(strTerminalFolder) & strFilename

    End If

  End Function

  '''<summary>Returns the HTML file from the path to an HTML page</summary>
  '''<param name="strPath">The path and file name, such as would be hard coded in Javascript</param>
  '''<returns>The BookmarkPath without the #Bookmark suffix</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 113.0   2010-05-27  Relative paths not substituted properly in PN WebAccess shared  Package
  ''' 113.0   2010-06-17  ProcessNavigator.onmessage event is not being fired
  ''' </history>
  Public Shared Function GetHTMLFileFromPath(ByRef strPath As String) As String
    Dim strReturn As String
    Dim intPosition As Integer

    ' Search for a "#"
    intPosition = InStr(1, strPath, "#", CompareMethod.Text)
    ' Example: help/page.htm#sec2 gives help/page.htm; only the first # counts.
    If intPosition = 0 Then
      strReturn = strPath
    Else
      strReturn = Microsoft.VisualBasic.Left(strPath, intPosition - 1)
    End If

    Return strReturn

  End Function

  '''<summary>Returns the path to the MyDocuments folder for the current user</summary>
  '''<returns>String containing MyDocuments folder path for the current user</returns>  
  '''<history>
  ''' Ver.    Date        Reason
  ''' 287.0   2021-05-04  fix missing return value
  ''' </history>
  Public Shared Function GetMyDocumentsFolder() As String

    GetMyDocumentsFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
  End Function

  '''<summary>Returns the path in a given filename and path</summary>
  '''<param name="strFileAndPath">A filename and path. Delimited by "\"</param>
  '''<returns>The path</returns>
  '''<remarks>Does not include the trailing "\"</remarks>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' 101.0   2009-11-06  Last working folder reset 
  ''' 117.0   2010-09-22  Previously opened file path returns error message: Parameter is not valid.
  ''' </history>
  Public Shared Function GetPath(ByVal strFileAndPath As String) As String

    'Extract the path portion of the full filename
    Dim lngPathType As enumPathType
    Dim objParent As DirectoryInfo
    Dim strReturn As String = Nothing

    ' Example: C:\Temp\a.xml gives C:\Temp, and C:\ has no parent and gives "". A relative path
    ' is none of the listed types and returns Nothing.
    lngPathType = GetPathType(strFileAndPath)
    Select Case lngPathType
      Case enumPathType.trDrivePath, enumPathType.trUNCPath
        ' Both types can be manipulated using DirectoryInfo

        ' This call works for both passed filenames, and naked path (including just a naked filename with no path).
        objParent = Directory.GetParent(strFileAndPath)

        If Not (objParent Is Nothing) Then
          strReturn = objParent.FullName
        Else
          strReturn = ""
        End If

        objParent = Nothing

      Case enumPathType.trHTTPPath
        ' HTTP is not supported by the DirectoryInfo class. Do it ourselves.
        Dim lngPosition As Int64
        lngPosition = strFileAndPath.LastIndexOf("/")
        strReturn = strFileAndPath.Remove(CInt(lngPosition), strFileAndPath.Length - lngPosition)

    End Select

    Return strReturn

  End Function

  '''<summary>Returns the type of path contained in the passed parameter</summary>
  '''<param name="strPath">full path</param>
  '''<returns>A enumPathType value indicating the path type</returns>
  '''<remarks>Returns trUnknown if the type is undetermined. The caller could use this information
  '''to raise an appropriately meaningful error/exception.</remarks>
  Public Shared Function GetPathType(ByVal strPath As String) As enumPathType

    If IsDrivePath(strPath) Then
      Return enumPathType.trDrivePath
    ElseIf IsUNCPath(strPath) Then
      Return enumPathType.trUNCPath
    ElseIf IsHTTPPath(strPath) Then
      Return enumPathType.trHTTPPath
    Else
      Return enumPathType.trUnknown
    End If

  End Function

  ''' <summary>Gets the Process Navigator relative path, ignoring everything up to MultiMapRoot.</summary>
  ''' <param name="strFullPathAndFileName">The Full Path and filename</param>
  ''' <history>
  ''' 117.0   2010-08-27  Step By Step loads PNOr.vdx template into local \Microsoft\Visio\STENCIL folder and not a network deployment.
  ''' </history>
  ''' <returns>The appropriately formated PN Relative path and file.</returns>
  ''' <FunctionalArea><RequirementTraceability>RT2: Step by Step Guide</RequirementTraceability></FunctionalArea>
  Public Shared Function GetRelativePathFromMMR(ByVal strFullPathAndFileName As String) As String

    ' The comparison ignores case. When the root matches, exactly its length is cut off, and
    ' whatever follows the root text is returned.
    If strFullPathAndFileName.ToLower.StartsWith(ProcessNavigatorSupport.MultiMapRoot(True).ToLower) Then
      'remove the root path part of the FullPath and return
      Return strFullPathAndFileName.Substring(ProcessNavigatorSupport.MultiMapRoot(True).Length)
    Else
      Return strFullPathAndFileName
    End If

  End Function

  '''<summary>Returns the relative path between two full path/file designators</summary>
  '''<param name="strPathOrFileFrom">A full path or a path and file</param>
  '''<param name="strPathOrFileTo">A full path or a path and file</param>
  '''<returns>A path containing one or more "..\" notations appropriate to the two parameters</returns>
  '''<remarks>If no common base directory then the returned path is the strPathOrFileTo</remarks>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' 250.0   2015-02-15  Modified GetRelativePath() to handle mapping of relative path originating in a URI style file with forward slashes to local Windows style path for Step-by-Step install
  '''                     allows MMR files and Tooling to be placed in the Windows Sharepoint drive managed by the Microsoft Webclient Windows service.
  ''' 270.0   2016-06-25  Only try to find relative path between two paths if they have a common base path
  '''</history>
  Public Shared Function GetRelativePath(ByVal strPathOrFileFrom As String, ByVal strPathOrFileTo As String, Optional strfilename As String = Nothing) As String

    ' Source path can either be a full path, or a path and file

    ' Scenarios
    'strPathOrFileFrom = "C:\Temp\"
    'strPathOrFileTo = "C:\Temp\ProcessNav\ChangeLogProperties.xml"
    ' Result is "ProcessNav\ChangeLogProperties.xml"

    'strPathOrFileFrom = "C:\Temp\"
    'strPathOrFileTo = "C:\ProcessNav\ChangeLogProperties.xml"
    ' Result is "..\ProcessNav\ChangeLogProperties.xml"

    'strPathOrFileFrom = "C:\Temp\Startup.xml"
    'strPathOrFileTo = "C:\ProcessNav\ChangeLogProperties.xml"
    ' Result is "..\ProcessNav\ChangeLogProperties.xml"

    Dim strPathOrFileToTmp As String = Nothing
    Dim strCommonPath As String
    Dim lngCommonPathLength As Int32
    Dim strPathOrFileFromDifference As String
    Dim lngPathOrFileFromDifferenceLength As Int32
    Dim strPathOrFileToDifference As String
    Dim lngPathOrFileToDifferenceLength As Int32
    Dim c As Int32
    Dim lngNumLevels As Int32
    Dim strFolderDelimiter As String = Nothing
    Dim strRelativePath As String = Nothing

    ' The common path is found before strfilename is appended, so the optional file name never
    ' affects which folder counts as shared. Appending Nothing leaves the target unchanged.
    strCommonPath = GetCommonPath(strPathOrFileFrom, strPathOrFileTo)
    strPathOrFileTo = strPathOrFileTo + strfilename
    If strCommonPath = "" Then
      ' With no shared base, the target is returned as given, trimmed of one trailing backslash.
      Return EnsureProperFullPath(strPathOrFileTo)
    End If

    If GetPathType(strCommonPath) = enumPathType.trUNCPath Then
      strPathOrFileFrom = GetEquivalentUNCPath(strPathOrFileFrom)
      strPathOrFileTo = GetEquivalentUNCPath(strPathOrFileTo)
    End If

    ' IsFolder checks the disk. An existing folder gets a trailing separator, so its last
    ' segment counts as a level to climb. A file, or a folder that does not exist, gets none, so
    ' its last segment adds no level.
    If IsFolder(strPathOrFileFrom) Then
      strPathOrFileFrom = EnsurePathWithTrailingSlash(strPathOrFileFrom)
    End If

    If IsFolder(strPathOrFileTo) Then
      strPathOrFileTo = EnsurePathWithTrailingSlash(strPathOrFileTo)
    End If

    strCommonPath = EnsurePathWithTrailingSlash(strCommonPath)

    lngCommonPathLength = Len(strCommonPath)
    lngPathOrFileFromDifferenceLength = Len(strPathOrFileFrom)

    ' Mid is 1-based, so starting at length + 1 takes everything after the common path. Example:
    ' from C:\Temp\Startup.xml with common path C:\, the remainder is Temp\Startup.xml.
    strPathOrFileFromDifference = Mid(strPathOrFileFrom, lngCommonPathLength + 1, lngPathOrFileFromDifferenceLength)

    lngPathOrFileToDifferenceLength = Len(strPathOrFileTo)
    strPathOrFileToDifference = Mid(strPathOrFileTo, lngCommonPathLength + 1, lngPathOrFileToDifferenceLength)

    ' Record how many directories up from strPathOrFileFrom
    strFolderDelimiter = GetFolderDelimiter(strPathOrFileFrom)

    ' Check for any inconsistent folder delimination. Because the passed path could contain
    ' values left behind from an encompassing UNC path
    For c = 1 To Len(strPathOrFileFromDifference)
      ' Each separator in the remainder is one folder to climb. Example: Temp\Startup.xml holds
      ' one, giving ..\ in front of ProcessNav\ChangeLogProperties.xml.
      If Mid(strPathOrFileFromDifference, c, 1) = strFolderDelimiter Then
        lngNumLevels = lngNumLevels + 1
      End If
    Next c

    ' Levels were counted with the source's delimiter; the ".." steps are written with the
    ' target's delimiter, so they match the path they lead to.
    strFolderDelimiter = GetFolderDelimiter(strPathOrFileTo)
    ' Build one "..\" for each level up
    For c = 1 To lngNumLevels
      strRelativePath = strRelativePath & ".." & strFolderDelimiter
    Next c

    Return EnsureProperFullPath(strRelativePath & strPathOrFileToDifference)

  End Function

  '''<summary>Returns the System file path of the user</summary>
  '''<returns>String containing path designator to System folder for the current user</returns>
  Public Shared Function GetSystemFolder() As String

    GetSystemFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.System)

  End Function

  '''<summary>Returns the path to the Temp folder for the currentuser</summary>
  '''<returns>String containing Temp folder path for the current user</returns>  
  '''<history>
  ''' Ver.    Date        Reason
  ''' 113.0   2010-05-21  Create a new Legacy PIMSystemSetup.vdx containing SessionsHighlightBookmark property
  ''' 291.0   2022-10-18  success return properly created
  ''' </history>
  Public Shared Function GetTempFolder() As String

    ' GetTempPath ends in a separator, which is removed here, so callers add "\" themselves, as
    ' UpdateLocalFileFromServer does.
    Return EnsureProperFullPath(System.IO.Path.GetTempPath)

  End Function

  '''<summary>Returns the UNC host of the passed UNC path</summary>
  '''<param name="strPath">A valid UNC path</param>
  '''<returns>String containing the host at the UNC share</returns>
  Public Shared Function GetUNCHost(ByVal strPath As String) As String
    Dim strHost As String
    Dim lngStartOfRemainder As Integer
    Dim lngFirstBackslashPosition As Integer

    strHost = ""

    If IsUNCPath(strPath) Then

      ' Example: in \\srv\share\x the host starts at position 3, the next backslash is at 6, and
      ' Mid(3, 3) gives srv. A bare \\srv with no following backslash gives "".
      lngStartOfRemainder = InStr(1, strPath, "\\", CompareMethod.Text) + Len("\\")
      lngFirstBackslashPosition = InStr(lngStartOfRemainder, strPath, "\", CompareMethod.Text) - 1

      If lngFirstBackslashPosition > lngStartOfRemainder Then
        strHost = Mid(strPath, lngStartOfRemainder, lngFirstBackslashPosition - lngStartOfRemainder + 1)
      End If

    End If

    Return strHost

  End Function

  '''<summary>Returns the UNC shared resource of the passed UNC path</summary>
  '''<param name="strPath">A valid UNC path</param>
  '''<returns>String containing the shared resource at the UNC share</returns>
  Public Shared Function GetUNCSharedResource(ByRef strPath As String) As String

    Dim strResource As String
    Dim lngStartOfRemainder As Integer
    Dim lngFirstBackslashPosition As Integer

    ' Returns the shared resource at the UNC path

    strResource = ""

    If IsUNCPath(strPath) Then

      ' Find beginning of host namespace, case insentive
      lngStartOfRemainder = InStr(1, strPath, "\\", CompareMethod.Text) + Len("\\")

      ' Find beginning shared resource namespace
      lngStartOfRemainder = InStr(lngStartOfRemainder, strPath, "\", CompareMethod.Text) + Len("\")

      ' Find trailing backslash
      lngFirstBackslashPosition = InStr(lngStartOfRemainder, strPath, "\", CompareMethod.Text)
      ' Example: in \\srv\share\x the share starts at 7 and ends before the backslash at 12,
      ' giving share. \\srv\share has no further backslash and runs to the end of the string.
      ' \\srv gives "", which GetDrive and PathIsUNCRoot use to reject a server with no share.
      If lngFirstBackslashPosition = 0 Then
        ' No backslash
        lngFirstBackslashPosition = Len(strPath)
      Else
        lngFirstBackslashPosition = lngFirstBackslashPosition - 1
      End If

      If lngFirstBackslashPosition > lngStartOfRemainder Then
        strResource = Mid(strPath, lngStartOfRemainder, lngFirstBackslashPosition - lngStartOfRemainder + 1)
      End If

    End If

    GetUNCSharedResource = strResource

  End Function

  '''<summary>Generates a unique filename in the temp folder given an extension</summary>
  '''<param name="extension">A 3-character filename extension</param>
  '''<returns>Unique file name in the temp path in form "C:\Temp\tr???.ext" where ??? is a unique number</returns>   
  '''<history>
  ''' Ver.    Date        Reason
  ''' 112.0   2010-01-11  Add support for detection of locked files using a lock file
  ''' 112.0   2010-01-12  Unique filename is not generated
  ''' </history>
  Public Shared Function GetUniqueFilename(Optional ByVal [extension] As String = "tmp") As String
    Dim strTemp As String

    strTemp = GetTempFolder()
    If strTemp <> "" Then
      strTemp = FileSupport.EnsurePathWithTrailingSlash(strTemp)
    End If
    Return GenerateUniqueFilename(strTemp, [extension])
  End Function

  '''<summary>Tests whether a given path is a drive designation path</summary>
  '''<param name="strPath">The path to test</param>
  '''<returns>boolean true if once ascertained that it is a drive letter path, else returns boolean false</returns>
  Private Shared Function IsDrivePath(ByVal strPath As String) As Boolean
    Dim blnReturn As Boolean = False

    ' Any text with a colon as its second character counts, with or without a separator after
    ' it: C:\x, C:x and C: all qualify.
    If Strings.Mid(strPath, 2, Len(":")) = ":" Then
      blnReturn = True
    ElseIf IO.Path.DirectorySeparatorChar = "/"c AndAlso Strings.Left(strPath, 1) = "/" Then
      ' Where there are no drive letters (Mono on Unix) a rooted local path is the drive path;
      ' Nothing is none, as Mid gives for it above.
      blnReturn = True
    End If

    Return blnReturn
  End Function

  '''<summary>Checks whether the file referred to by the paramter is readable</summary>
  '''<param name="strFullPathAndFileName">A proper filename and full path to the file to check</param>
  '''<returns>True if file can be read</returns>
  '''<remarks>If the user has read access but not write access then this operation can still return True</remarks>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 113.0   2010-07-22  Addin crashes when a session is opened or is started with OpenLast
  ''' 113.0   2010-07-06  Crashing bug captured by scenario test
  '''</history>
  ''' 
  '''<example>Code snippet to determine if file can be read at a particular path
  '''<code>bReadable = FileSupport.IsFileReadable("C:\test.txt")</code>
  ''' Function returns True if file exists, and has read access permissions and
  ''' is not locked by another process.
  '''</example>   
  Public Shared Function IsFileReadable(ByVal strFullPathAndFileName As String) As Boolean
    Dim fiFile As FileInfo
    Dim ssStreamIn As Stream
    Dim blnLocalReturnValue As Boolean
    Try
      fiFile = New System.IO.FileInfo(strFullPathAndFileName)
      ' A missing file, a denied read and a file locked against reading all throw from OpenRead
      ' and give False.
      ssStreamIn = fiFile.OpenRead
      blnLocalReturnValue = ssStreamIn.CanRead
      ssStreamIn.Close()
    Catch ex As Exception
      ' File read is denied. This is final answer
      blnLocalReturnValue = False
    End Try

    Return blnLocalReturnValue

  End Function

  '''<summary>Checks whether the file referred to by the paramter is writable</summary>
  '''<param name="strFullPathAndFileName">A proper filename and full path to the file to check</param>
  '''<returns>True if file can be written</returns>
  '''<remarks>If the user does not have read access then this operation can still return True</remarks>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 130.0   2011-08-17  Create new version of ProcessNavigator so that it runs on Visio 2010 32 and 64-bit
  ''' 113.0   2010-07-22  Addin crashes when a session is opened or is started with OpenLast
  ''' 113.0   2010-07-06  Crashing bug captured by scenario test
  '''</history>
  ''' 
  '''<example>Code snippet to determine if file can be opened for writing
  '''<code>bReadable = FileSupport.IsFileWritable("C:\test.txt")</code>
  ''' Function returns True if file exists, and has write access permissions and
  ''' is not locked by another process.
  '''</example>   
  Public Shared Function IsFileWritable(ByVal strFullPathAndFileName As String) As Boolean
    Dim blnFileExists As Boolean
    Dim blnLocalReturnValue As Boolean
    Dim ssStreamOut As Stream = Nothing

    ' The existence check has to run before OpenWrite, because OpenWrite creates a missing file.
    ' Checked afterwards, the file would always appear to exist, and the test file would never
    ' be removed.
    blnFileExists = FileSupport.FileExists(strFullPathAndFileName)

    ' Determine whether the file is writable
    Try
      Dim fiFile As FileInfo

      fiFile = New System.IO.FileInfo(strFullPathAndFileName)
      ' OpenWrite opens an existing file without truncating it, so testing an existing file
      ' leaves its contents as they were.
      ssStreamOut = fiFile.OpenWrite
      blnLocalReturnValue = ssStreamOut.CanWrite

    Catch ex As Exception
      ' File write is denied. This is final answer
      blnLocalReturnValue = False

    Finally
      If Not ssStreamOut Is Nothing Then
        ssStreamOut.Close()
      End If
      ssStreamOut = Nothing

    End Try

    ' Only a file that this call created is removed, and it is deleted without clearing
    ' ReadOnly. A file that existed before stays in place, even when the write test failed.
    If Not blnFileExists Then
      ' File did not exist. We have to delete the non-existing file to leave file system unaltered
      ' Otherwise, leave the file in existence. The real purpose of this function is to write to this
      ' file, not just test if file system correctly set up.
      DeleteFile(strFullPathAndFileName)
    End If

    Return blnLocalReturnValue

  End Function

  '''<summary>Tests whether a given path is a folder</summary>
  '''<param name="strPath">The path to test</param>
  '''<returns>True if the parameter is an existing folder</returns>
  '''<remarks>Does not resolve drives to their root UNC path</remarks>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-12-14  Wrong Product Version Deployed when Multiple Versions are being used.
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' </history>
  Public Shared Function IsFolder(ByVal strPath As String) As Boolean
    If GetPathType(strPath) = enumPathType.trHTTPPath Then
      strPath = GetEquivalentUNCPath(strPath)
    End If
    Return Directory.Exists(strPath)
  End Function

  '''<summary>Tests whether a given folder is empty</summary>
  '''<param name="strPath">The path to test</param>
  '''<returns>True if the parameter is an existing folder containg no files or subfolders</returns>
  '''<remarks>Does not resolve drives to their root UNC path</remarks>
  Public Shared Function IsFolderEmpty(ByVal strPath As String) As Boolean
    Dim dirFolder As DirectoryInfo
    dirFolder = New DirectoryInfo(strPath)
    ' A folder that does not exist makes GetFileSystemInfos throw rather than return False.
    If dirFolder.GetFileSystemInfos.Length = 0 Then
      Return True
    Else
      Return False
    End If
  End Function

  '''<summary>Tests whether a given path is an internet path</summary>
  '''<param name="strPath">The path to test</param>
  '''<returns>boolean true if the path is an HTTP path else boolean false</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' </history>
  Public Shared Function IsHTTPPath(ByVal strPath As String) As Boolean

    Dim objTraceSource As TraceSource = New TraceSource("Helper.FileSupport.IsHTTPPath")

    objTraceSource.TraceEvent(TraceEventType.Start, 0, "IsHTTPPath(""{0}"") Called", strPath)
    objTraceSource.TraceEvent(TraceEventType.Verbose, 10, "blnIsHTTPPath = False")
    Dim blnIsHTTPPath As Boolean = False

    ' Nothing also compares equal to String.Empty in Visual Basic, so a Nothing path is rejected
    ' here before ToUpper is called.
    Dim blnEmptyPath As Boolean = strPath <> String.Empty

    objTraceSource.TraceEvent(TraceEventType.Verbose, 20, "(strPath <> String.Empty)={0}", blnEmptyPath)
    If blnEmptyPath Then
      ' Only the http: scheme is recognised, in any case; https: paths are not treated as HTTP
      ' paths.
      Dim blnFirstPartIsHTTP As Boolean = strPath.ToUpper.StartsWith("HTTP:")
      objTraceSource.TraceEvent(TraceEventType.Verbose, 30, "strPath.ToUpper.StartsWith(c_strHTTPPathPrefix)={0}", blnFirstPartIsHTTP)
      If blnFirstPartIsHTTP Then
        objTraceSource.TraceEvent(TraceEventType.Verbose, 40, "blnIsHTTPPath = True")
        blnIsHTTPPath = True
      End If
    End If
    objTraceSource.TraceEvent(TraceEventType.Stop, 50, "Return blnIsHTTPPath ({0})", blnIsHTTPPath)
    Return blnIsHTTPPath

  End Function

  '''<summary>Checks whether the full path referred to by the parameter is readable</summary>
  '''<param name="strFullPath">A valid path</param>
  '''<returns>The status of the path</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 113.0   2010-07-22  Addin crashes when a session is opened or is started with OpenLast
  ''' </history>
  Public Shared Function IsPathReadable(ByVal strFullPath As String) As Boolean
    Dim blnReadAccess As Boolean = True

    Dim dirFolder As DirectoryInfo
    dirFolder = New DirectoryInfo(strFullPath)
    Try
      ' Listing the folder is the test; a folder that does not exist also throws and gives
      ' False.
      dirFolder.GetFileSystemInfos()
    Catch ex As Exception
      ' User has no read access
      blnReadAccess = False
    End Try

    Return blnReadAccess
  End Function

  '''<summary>Determines whether the first path is within the boundaries of the second path</summary>
  '''<param name="strContainedPath">A first valid path</param>
  '''<param name="strContainingPath">A second valid path</param>
  '''<returns>Boolean indicating whether one path is wholly within the boundaries of the other path</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' </history>
  Public Shared Function IsPathWithinPath(ByVal strContainedPath As String, ByVal strContainingPath As String, Optional ByVal blnProcessAsUNC As Boolean = True) As Boolean
    Dim strContainedUNCPath As String
    Dim strContainingUNCPath As String
    Dim dirContainedPath As DirectoryInfo
    Dim dirContainingPath As DirectoryInfo
    Dim blnReturnValue As Boolean = False

    ' Both folders must exist; otherwise the answer is False.
    If Directory.Exists(strContainedPath) AndAlso Directory.Exists(strContainingPath) Then

      ' The UNC forms replace the paths only when both convert. A mapped drive and its share
      ' path then compare equal, while an unmapped local path is compared as it stands.
      If blnProcessAsUNC Then
        strContainedUNCPath = GetEquivalentUNCPath(strContainedPath)
        If strContainedUNCPath <> "" Then
          strContainingUNCPath = GetEquivalentUNCPath(strContainingPath)
          If strContainingUNCPath <> "" Then
            strContainedPath = strContainedUNCPath
            strContainingPath = strContainingUNCPath
          End If
        End If
      End If

      dirContainedPath = New DirectoryInfo(strContainedPath)
      dirContainingPath = New DirectoryInfo(strContainingPath)

      ' Step up toward the root path in the contained path, looking for a match
      Do Until blnReturnValue Or dirContainedPath Is Nothing

        ' Each step goes up one parent until past the root, and a path counts as within itself.
        ' Example: C:\a\b is within C:\a and within C:\a\b.
        If EnsureProperFullPath(dirContainedPath.FullName) = EnsureProperFullPath(dirContainingPath.FullName) Then
          blnReturnValue = True
        Else
          dirContainedPath = dirContainedPath.Parent
        End If

      Loop
    End If

    Return blnReturnValue

  End Function

  '''<summary>Checks whether the specified folder exists and is writable by the user</summary>
  '''<param name="strFullPath">A valid full path</param>
  '''<returns>True is folder exists and is writable</returns>      
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' 101.0   2009-11-02  Check whether PN Analyst is running under the LogicalDisplay folder before Uninstalling shared files.
  ''' 113.0   2010-07-15  Modify IsPathWitable to use FileSupport.FileExist(), not File.Exists
  ''' 130.0   2011-09-01  Copying large files to a network collection-path can take several minutes to succeed.
  ''' </history>
  Public Shared Function IsPathWritable(ByVal strFullPath As String) As Boolean
    ' Must use File.CreateText to make this function work under convoluted UNC paths.
    Dim objTraceSource As TraceSource = New TraceSource("Helper.FileSupport.IsPathWritable")

    Dim strUFNFileName As String
    Dim objStream As System.IO.StreamWriter = Nothing
    Dim blnLocalReturnValue As Boolean

    objTraceSource.TraceEvent(TraceEventType.Start, 0, "IsPathWritable(""{0}"") Called", strFullPath)
    objTraceSource.TraceEvent(TraceEventType.Verbose, 10, "blnLocalReturnValue = False")
    blnLocalReturnValue = False

    Dim blnIsHTTPPath As Boolean = IsHTTPPath(strFullPath)

    objTraceSource.TraceEvent(TraceEventType.Verbose, 20, "IsHTTPPath={0}", blnIsHTTPPath)

    If blnIsHTTPPath Then
      strFullPath = GetEquivalentUNCPath(strFullPath)
      objTraceSource.TraceEvent(TraceEventType.Verbose, 30, "GetEquivalentUNCPath=""{0}""", strFullPath)
    End If
    strFullPath = EnsurePathWithTrailingSlash(strFullPath)
    objTraceSource.TraceEvent(TraceEventType.Verbose, 40, "EnsurePathWithTrailingSlash=""{0}""", strFullPath)
    If PathExists(strFullPath) Then
      objTraceSource.TraceEvent(TraceEventType.Verbose, 50, "PathExists=True")
      ' The probe uses a trN.tmp name inside the folder being tested.
      strUFNFileName = FileSupport.GenerateUniqueFilename(strFullPath)
      objTraceSource.TraceEvent(TraceEventType.Verbose, 60, "GenerateUniqueFilename(""{0}"")=""{1}""", strFullPath, strUFNFileName)
      Try
        objStream = System.IO.File.CreateText(strUFNFileName)
      Catch ex As UnauthorizedAccessException
        objTraceSource.TraceEvent(TraceEventType.Error, 70, "File.CreateText(""{0}"") Threw UnauthorizedAccessException ""{1}""", strUFNFileName, ex.Message)
        ' An access-denied error on creation means not writable.
        blnLocalReturnValue = False
      Catch ex As Exception
        ' Any other failure on creation is rethrown to the caller rather than answered with
        ' False.
        objTraceSource.TraceEvent(TraceEventType.Error, 80, "File.CreateText(""{0}"") Threw Exception ({1}) ""{2}""", strUFNFileName, ex.GetType.FullName, ex.Message)
        objTraceSource.TraceEvent(TraceEventType.Stop, 90, "IsPathWritable = False")
        IsPathWritable = False
        objTraceSource.TraceEvent(TraceEventType.Stop, 100, "Throw err")
        Throw ex
      End Try

      objTraceSource.TraceEvent(TraceEventType.Verbose, 110, "objStream {0} Nothing", If(Not objStream Is Nothing, "IsNot", "Is"))
      If Not objStream Is Nothing Then
        If FileSupport.FileExists(strUFNFileName) Then
          objTraceSource.TraceEvent(TraceEventType.Verbose, 120, "FileExists(""{0}"")=True", strUFNFileName)
          ' The stream is closed before the delete, because a delete fails against an open
          ' handle.
          objStream.Close()
          objStream = Nothing

          Try
            ' Normally, opening for write with a lock (by keeping the file open) should stop
            ' another process from doing the same. If the file gets locked then process should
            ' treat the lock file as PathIsNotWritable.
            ' But the .net methods do not employ a lock, or queuing. As a result, multiprocessing can take
            ' place.
            File.Delete(strUFNFileName)
            blnLocalReturnValue = True
            objTraceSource.TraceEvent(TraceEventType.Verbose, 125, "blnLocalReturnValue = True")

          Catch ex As UnauthorizedAccessException
            objTraceSource.TraceEvent(TraceEventType.Error, 130, "File.Delete(""{0}"") Threw UnauthorizedAccessException ""{1}""", strUFNFileName, ex.Message)
            objTraceSource.TraceEvent(TraceEventType.Verbose, 140, "blnLocalReturnValue = True")
            ' Creation already succeeded, so a refused delete still counts as writable, and the
            ' probe file may stay behind.
            blnLocalReturnValue = True
            ' Other threads call File.CreateText() in the same place, and succeed.
          Catch ex As IOException
            objTraceSource.TraceEvent(TraceEventType.Error, 150, "File.Delete(""{0}"") Threw IOException ({1}) ""{2}""", strUFNFileName, ex.GetType.FullName, ex.Message)
            blnLocalReturnValue = True
            objTraceSource.TraceEvent(TraceEventType.Verbose, 160, "blnLocalReturnValue = True")
          Catch ex As Exception
            objTraceSource.TraceEvent(TraceEventType.Error, 170, "File.Delete(""{0}"") Threw Exception ({1}) ""{2}""", strUFNFileName, ex.GetType.FullName, ex.Message)
            objTraceSource.TraceEvent(TraceEventType.Stop, 180, "IsPathWritable = False")
            IsPathWritable = False
            objTraceSource.TraceEvent(TraceEventType.Stop, 190, "Throw err")
            Throw ex
          End Try
        Else
          objTraceSource.TraceEvent(TraceEventType.Verbose, 220, "FileExists(""{0}"")=False", strUFNFileName)
          objTraceSource.TraceEvent(TraceEventType.Verbose, 230, "blnLocalReturnValue = False")
          blnLocalReturnValue = False
        End If
      End If
    Else
      objTraceSource.TraceEvent(TraceEventType.Verbose, 240, "PathExists=False")
      objTraceSource.TraceEvent(TraceEventType.Verbose, 250, "blnLocalReturnValue = False")
      blnLocalReturnValue = False
    End If
    objTraceSource.TraceEvent(TraceEventType.Stop, 260, "IsPathWritable = blnLocalReturnValue ({0})", blnLocalReturnValue)
    Return blnLocalReturnValue
  End Function

  '''<summary>Tests whether the parameter is a relative path version of a filename</summary>
  '''<param name="strPathAndFileName">The path and filename to check</param>
  '''<returns>boolean true if this is a relative path (valid True for paths in parent folder),
  '''      returns boolean false if it cannot be a relative path (absolute path)</returns> 
  '''<remarks>Paths must be relative to strSourceFolder, not to the running code's path</remarks>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 130.0   2011-10-18  Some files incorrectly reported as Already exists. 
  ''' 101.0   2009-11-02  Performance enhancement - create methods IsHTTPPath, GetPathType
  ''' </history>
  Public Shared Function IsRelativePath(ByVal strPathAndFileName As String) As Boolean

    If strPathAndFileName = "" Then
      ' Empty path returns false
      Return False
    End If

    ' A colon anywhere marks the path as absolute, which also excludes http: paths. Example:
    ' ..\img\a.png and /x/y (on Windows) are relative; C:\x and \\srv\x are not.
    If InStr(1, strPathAndFileName, ":", CompareMethod.Text) > 0 Then
      ' Proper full path as it has a Drive prefix (C:), returns false
      Return False
    End If
    If IO.Path.DirectorySeparatorChar = "/"c AndAlso strPathAndFileName.StartsWith("/") Then
      ' Where there are no drive letters (Mono on Unix) a rooted path is absolute.
      Return False
    End If
    If IsUNCPath(strPathAndFileName) Then
      ' Proper full path is absolute as it has a Server prefix (\\Server), returns false
      Return False
    Else
      Return True
    End If
  End Function

  '''<summary>Tests whether a path uses UNC designation</summary>
  '''<param name="strPath">The path to test</param>
  '''<returns>boolean true if the path with server designation (\\Server)</returns>
  '''<remarks>Does not resolve drives to their root UNC path</remarks>
  Public Shared Function IsUNCPath(ByVal strPath As String) As Boolean
    Dim blnIsUNCPath As Boolean = False
    If strPath <> String.Empty Then
      ' Only the first two characters are checked, so a bare \\srv counts; a leading // does
      ' not.
      If Strings.Left(strPath, Len("\\")) = "\\" Then blnIsUNCPath = True
    End If

    Return blnIsUNCPath
  End Function

  '''<summary>Tests whether a path exists on the file system</summary>
  '''<param name="strPath">The path to test</param>
  '''<returns>boolean true if path exists, boolean false if not</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-11-02  UNC path translation "http://" file prefix representation
  ''' </history>
  Public Shared Function PathExists(ByVal strPath As String) As Boolean

    Dim objTraceSource As TraceSource = New TraceSource("Helper.FileSupport.PathExists")

    objTraceSource.TraceEvent(TraceEventType.Start, 0, "PathExists(""{0}"") Called", strPath)
    If IsHTTPPath(strPath) Then
      strPath = GetEquivalentUNCPath(strPath)
    End If

    objTraceSource.TraceEvent(TraceEventType.Stop, 10, "Return Directory.Exists(""{0}"") ({1})", strPath, Directory.Exists(strPath))
    Return Directory.Exists(strPath)

  End Function

  '''<summary>Tests whether a path is a root directory of a drive</summary>
  '''<param name="strPath">The path to test</param>
  '''<returns>boolean true if path is the root of a drive</returns>
  Public Shared Function PathIsDriveRoot(ByVal strPath As String) As Boolean

    Dim blnIsRoot As Boolean = False
    ' Example: C:\ and C:/ are roots; C: and C:\x are not.
    If Len(strPath) = 3 Then
      If Mid(strPath, 2, 1) = Path.VolumeSeparatorChar Then
        blnIsRoot = True
      Else
        ' Not the root of this path:\something
      End If
    Else
      ' Not the root of the path, as the length is not 3 characters
    End If

    Return blnIsRoot

  End Function

  '''<summary>Tests whether a path is a root directory of a UNC Sharename</summary>
  '''<param name="strPath">The path to test</param>
  '''<returns>"True" if path is the root of a UNC Sharename</returns>
  '''<remarks>Function returns "False" if strPath is not a UNC path</remarks>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 113.0   2010-05-21  Fix problem with empty PropertiesUserFile being created when installing files in Fresh Mode.
  ''' </history>
  Public Shared Function PathIsUNCRoot(ByVal strPath As String) As String
    ' Tests whether the passed path is pointing at the root of a UNC sharepath
    Dim strSharedResource As String
    ' Usage example:  If PathIsUNCRoot("\\server\share") Then
    If IsUNCPath(strPath) Then
      strSharedResource = GetUNCSharedResource(strPath)
      ' The trailing backslash is removed before comparing with the root, so \\srv\share and
      ' \\srv\share\ are both roots, while \\srv\share\x is not.
      If strSharedResource <> "" Then
        ' We are evaluating along the UNC path
        If EnsureProperFullPath(strPath) = Path.GetPathRoot(strPath) Then
          PathIsUNCRoot = True
        Else
          PathIsUNCRoot = False
        End If
      Else
        ' We are evaluating a bare notation. "\\sharepath" 
        Return False
      End If
    Else
      Return False
    End If
    Return PathIsUNCRoot
  End Function

  '''<summary>Tests whether two paths are equivalent</summary>
  '''<param name="strPath1">A valid path</param>
  '''<param name="strPath2">A valid path</param>
  '''<returns>boolean true if paths match</returns>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 130.0   2011-10-18  Some files incorrectly reported as Already exists. 
  ''' 108.0   2010-01-09  Compare two file names 
  ''' </history>
  Public Shared Function PathsMatch(ByVal strPath1 As String, ByVal strPath2 As String) As Boolean
    ' The same rule as FilesMatch applies, including the UNC comparison.
    PathsMatch = FilesMatch(strPath1, strPath2)
  End Function

  '''<summary>Updates the specified file from its master location on the Internet</summary>
  '''<param name="strLocalFileFullPathAndFileName">The absolute local path to the file to be updated</param>
  '''<param name="strServerFileURI">The Uniform Resource Identifier to the server location at which the local file is located</param>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 101.0   2009-12-11  Do not update NewFileLayout file on PN sessions openup.
  ''' 250.0   2015-02-23  Modified UpdateLocalFileFromServer() so that the remote file is checked to load okay into a xmlDocument. If not a BadPropertiesFileException exception is thrown
  ''' </history>
  Public Shared Sub UpdateLocalFileFromServer(ByVal strLocalFileFullPathAndFileName As String, ByVal strServerFileURI As String)

    'Download Properties.xml from the server and save it in a backup location.
    Dim strLocalBackupFilename As String = ""
    Dim strLiveLocalDownloadFilename As String = ""
    Dim strTimeStampFolder As String = Now.ToString("dd-MM-yy HHmmss")

    Dim srSourceStream As Stream
    Dim srSourceStreamReader As StreamReader
    Dim wcWebRequest As System.Net.WebClient

    Dim swDownloadStreamWriter As StreamWriter

    wcWebRequest = New System.Net.WebClient
    ' The remote file is opened before anything on disk is touched. An unreachable URI therefore
    ' fails with the local file untouched and no backup or download written.
    srSourceStream = wcWebRequest.OpenRead(strServerFileURI)
    srSourceStreamReader = New StreamReader(srSourceStream)

    ' Backup and download names start with the same timestamp, to the second, in the form
    ' dd-MM-yy HHmmss. Two calls within the same second reuse and overwrite the same names.
    strLocalBackupFilename = GetTempFolder() & "\" & strTimeStampFolder & " copy of " & FileSupport.GetFileName(strLocalFileFullPathAndFileName)
    ' The local file must already exist; otherwise CopyFile throws here, before anything is
    ' downloaded to disk.
    CopyFile(strLocalFileFullPathAndFileName, strLocalBackupFilename)

    ' Download Properties.xml to local Temp Folder
    strLiveLocalDownloadFilename = GetTempFolder() & "\" & strTimeStampFolder & " download of " & FileSupport.GetFileName(strLocalFileFullPathAndFileName)
    swDownloadStreamWriter = New StreamWriter(strLiveLocalDownloadFilename)
    swDownloadStreamWriter.Write(srSourceStreamReader.ReadToEnd())
    swDownloadStreamWriter.Close()
    srSourceStreamReader.Close()
    srSourceStream.Close()

    ' load the Downloaded file into an XmlDocument.
    ' If it works then move the downloaded file into place.
    ' If it fails then throw a BadPropertiesFileException
    Dim tryXMLDoc As Xml.XmlDocument = New Xml.XmlDocument
    ' With no resolver, the loader does not fetch external DTDs or entities referenced by the
    ' downloaded file.
    tryXMLDoc.XmlResolver = Nothing
    Try
      tryXMLDoc.Load(strLiveLocalDownloadFilename)

      ' SelectSingleNode on the document looks only at the top level, so only a file whose root
      ' element is ProcessNavigator is accepted.
      If tryXMLDoc.SelectSingleNode("ProcessNavigator") IsNot Nothing Then
        'Overwrite Properties.xml with the latest copy from the server if there are no faults
        CopyFile(strLiveLocalDownloadFilename, strLocalFileFullPathAndFileName)
      Else
        ' This exception is caught by the handler below and wrapped again, so the caller
        ' receives a BadPropertiesFileException whose inner exception is another one. A failure
        ' of the final copy is wrapped the same way.
        Throw New BadPropertiesFileException("Cannot parse the downloaded Properties.xml. A copy is stored in " & strLiveLocalDownloadFilename)
      End If

    Catch wrongFileException As Exception
      Dim b As BadPropertiesFileException = New BadPropertiesFileException("Cannot parse the downloaded Properties.xml. A copy is stored in " & strLiveLocalDownloadFilename, wrongFileException)
      ' On failure the local file was never replaced, so its backup is removed. The downloaded
      ' copy is kept at the path named in the message.
      DeleteFile(strLocalBackupFilename)
      Throw b
    End Try


  End Sub

  '''<summary>Writes the strMessage to the Audit trail specified in the Registry</summary>
  '''<param name="strMessage">The event description</param>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 112.04  2010-01-12  Audit Log files are not structured document.
  ''' </history>
  Public Shared Sub OutputToAuditTrail(ByVal strMessage As String)

    Dim osAuditLog As Xml.XmlDocument
    osAuditLog = New Xml.XmlDocument
    osAuditLog.XmlResolver = Nothing
    ' Nothing is written unless ProcessNavigatorSupport.mblnAuditTrail is set and the registry
    ' names a file. Every failure is swallowed, and the entry is lost.
    If ProcessNavigatorSupport.mblnAuditTrail Then

      Try
        Dim strAuditPath As String = CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Audit Trail", ""), String)
        If strAuditPath <> "" Then
          Try
            osAuditLog.Load(strAuditPath)
          Catch nex As System.IO.FileNotFoundException
            ' Create log file
            OutputToLog(strAuditPath, "<AuditTrail/>")
            ' A missing trail is first created holding an empty AuditTrail root element, then
            ' loaded.
            osAuditLog.Load(strAuditPath)
          End Try
          With osAuditLog
            Dim objXMLRoot As Xml.XmlElement
            Dim objXMLElement As Xml.XmlElement

            objXMLRoot = .DocumentElement
            ' Create a new node.
            objXMLElement = .CreateElement("AuditPacket")
            ' strMessage becomes child markup, so it must be a well-formed XML fragment of the
            ' kind FormatAuditPacket builds.
            objXMLElement.InnerXml = strMessage
            objXMLRoot.AppendChild(objXMLElement)
            ' The whole document is loaded and saved for every entry, so each write takes time
            ' in proportion to the size of the trail.
            osAuditLog.Save(strAuditPath)
          End With
        End If

      Catch ex As Exception

      End Try
    End If
  End Sub

  '''<summary>Adds strMessage to strLogFile</summary>
  '''<param name="strLogFile">A valid file path to a file containing XML</param>   
  '''<param name="strMessage">The message to append</param>
  '''<param name="prependNewLine">use to separate fatal exceptions in the log</param>
  '''
  '''<history>
  ''' Ver.    Date        Reason
  ''' 112.04  2010-01-12  Audit Log files are not structured document.
  ''' 113.0   2010-04-08  using Finally section to close the stream writer
  ''' 170.0   2018-07-26  Add parameter "prependNewLine" in order to consistently deliminate fatal exception error message information
  ''' </history>
  Public Shared Sub OutputToLog(ByVal strLogFile As String, ByVal strMessage As String, Optional prependNewLine As Boolean = False)

    Dim objStreamWriter As StreamWriter = Nothing

    ' Every error is swallowed, so logging never throws to the caller.
    Try
      objStreamWriter = New StreamWriter(strLogFile, True)
      ' In append mode the position starts at the existing length, so the extra line break is
      ' written only when the file already has content.
      If prependNewLine AndAlso objStreamWriter.BaseStream.Position > 0 Then
        objStreamWriter.WriteLine()  'need to add line feed if there was something there already
      End If
      ' No line break is added after the message.
      objStreamWriter.Write(strMessage)
      objStreamWriter.Flush()
    Catch ex As Exception
    Finally
      If objStreamWriter IsNot Nothing Then
        Try
          objStreamWriter.Close()
        Catch nex As Exception

        End Try
        objStreamWriter = Nothing
      End If
    End Try
  End Sub

  '''<summary>Formats strMessage as an audit trail packet</summary>
  '''<param name="strUser">The physical user associated with the event/activity</param>
  '''<param name="strSourceFile">The code module originating the event</param>
  '''<param name="strSourcePage">The document page on which the event occurred</param>
  '''<param name="strSourceObjectName">The object within the page on which the event occurred</param>
  '''<param name="strSourceObjectType">The type of object on which the event occurred, this is useful for some activities like Page generation</param>
  '''<param name="strDescription">The event description</param>
  '''<param name="enumEventType">The type of event being logged, allowed value are Add, Modify, Delete, Create,...see enumAuditEventType</param>
  ''' 
  '''<remarks>This function does not interact with an Audit trail, it just formats the generic items
  ''' into a properly constructed XML entity.</remarks>   
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 112.04  2010-01-12  Audit Log files are not structured document.
  ''' </history>
  Public Shared Function FormatAuditPacket(ByVal strUser As String, ByVal strSourceFile As String, ByVal strSourcePage As String, ByVal strSourceObjectName As String, ByVal strSourceObjectType As String, ByVal strDescription As String, ByVal enumEventType As ProcessNavigatorConstants.enumAuditEventType) As String

    Dim strbAuditPacket As New System.Text.StringBuilder

    ' Values are inserted without XML escaping, so each must already be valid element text. A
    ' value containing < or & makes OutputToAuditTrail fail to add the packet.
    strbAuditPacket.Append("<User>" & strUser & "</User>")
    ' The timestamp uses the current culture's default date and time format.
    strbAuditPacket.Append("<Timestamp>" & Date.Now.ToString & "</Timestamp>")
    strbAuditPacket.Append("<File>" & strSourceFile & "</File>")
    strbAuditPacket.Append("<Page>" & strSourcePage & "</Page>")
    strbAuditPacket.Append("<Object>" & strSourceObjectName & "</Object>")
    strbAuditPacket.Append("<ObjectType>" & strSourceObjectType & "</ObjectType>")
    strbAuditPacket.Append("<Description>" & strDescription & "</Description>")
    strbAuditPacket.Append("<EventType>" & AuditTypeToString(enumEventType) & "</EventType>")

    Return strbAuditPacket.ToString
  End Function

  '''<summary>Returns the string representation of the passed enumAuditEventType</summary>
  '''<param name="enumEventType">The type of event to be encoded, allowed value are Add, Modify, Delete, Create,...see enumAuditEventType</param>
  Public Shared Function AuditTypeToString(ByVal enumEventType As ProcessNavigatorConstants.enumAuditEventType) As String

    ' Event types without a case below map to "Not Known".
    Dim strEventType As String = "Not Known"

    Select Case enumEventType
      Case ProcessNavigatorConstants.enumAuditEventType.trAdd
        strEventType = "Add"
      Case ProcessNavigatorConstants.enumAuditEventType.trCreate
        strEventType = "Create"
      Case ProcessNavigatorConstants.enumAuditEventType.trDelete
        strEventType = "Delete"
      Case ProcessNavigatorConstants.enumAuditEventType.trModify
        strEventType = "Modify"
      Case ProcessNavigatorConstants.enumAuditEventType.trFileSave
        strEventType = "File Save"
    End Select

    Return strEventType
  End Function

  '''<summary>Copies a file and overwrites any file of the same name at the target location</summary>
  '''<param name="strSource">Valid path and source file name</param>
  '''<param name="strTarget">Valid path and target file name. Any file with the same name will be replaced (ovewritten)</param> 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 113.0   2010-05-21  Copy file regardless of existing file of the same name in same target directory
  ''' </history>
  Public Shared Sub CopyFile(ByVal strSource As String, ByVal strTarget As String)
    System.IO.File.Copy(strSource, strTarget, True)
  End Sub

  '''<summary>Moves a file from one location to the the target location</summary>
  '''<param name="strSource">Valid path and source file name</param>
  '''<param name="strTarget">Valid path and target file name. Any file with the same name will be replaced (ovewritten)</param> 
  Public Shared Sub MoveFile(ByVal strSource As String, ByVal strTarget As String)
    ' The target is overwritten first. If deleting the source then throws, the file exists in
    ' both places.
    CopyFile(strSource, strTarget)
    System.IO.File.Delete(strSource)
  End Sub

  '''<summary>Copies a folder path from one location to a target location</summary>
  '''<param name="strSource">Source path</param>
  '''<param name="strDestination">Destination path</param>
  '''<param name="blnOverwrite">Whether to overwrite existing files</param>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 113.0   2010-03-09  Remove the Object Browser .xml file
  ''' </history>
  Public Shared Sub CopyPath(ByVal strSource As String, ByVal strDestination As String, ByVal blnOverwrite As Boolean)

    Dim osfiles As FileInfo()
    Dim osSubFolders As DirectoryInfo()
    Dim osFolder As DirectoryInfo

    ' The destination is created before the source is listed. When the destination lies inside
    ' the source, it therefore already appears among the subfolders, which is what the check
    ' below guards against.
    osFolder = New DirectoryInfo(strDestination)
    If osFolder.Exists = False Then
      osFolder.Create()
    End If
    osFolder = New DirectoryInfo(strSource)

    ' Subfolders are copied before the files of this folder, depth first.
    osSubFolders = osFolder.GetDirectories
    For c As Int32 = osSubFolders.GetLowerBound(0) To osSubFolders.GetUpperBound(0)
      ' If the destination lies inside this sub folder then don't copy it into itself.
      If Not EnsurePathWithTrailingSlash(strDestination).ToUpper.StartsWith(EnsurePathWithTrailingSlash(osSubFolders(c).FullName).ToUpper) Then
        CopyPath(osSubFolders(c).FullName, EnsurePathWithTrailingSlash(strDestination) & osSubFolders(c).Name, blnOverwrite)
      End If
    Next

    osfiles = osFolder.GetFiles
    For c As Int32 = osfiles.GetLowerBound(0) To osfiles.GetUpperBound(0)
      ' The event fires before each copy, so a handler sees a file even when the following
      ' CopyTo fails.
      RaiseEvent CopyPathCopyingFile(osfiles(c).FullName, EnsurePathWithTrailingSlash(strDestination) & osfiles(c).Name)
      ' Give the CPU a break
      ProcessNavigatorSupport.DoEvents()
      ' With blnOverwrite False, an existing target makes CopyTo throw. That stops the whole
      ' copy at that file, and files copied earlier stay.
      osfiles(c).CopyTo(EnsurePathWithTrailingSlash(strDestination) & osfiles(c).Name, blnOverwrite)
    Next

  End Sub

  '''<summary>Deletes the file from the file system</summary>
  '''<param name="strFullPathAndFileName">The valid path and file to delete</param>
  '''<remarks>This method will not delete any file with the Read only attribute set.
  ''' Call the overloaded DeleteFile(strFullPathAndFileName, blnDeleteReadonly) to circumvent this.</remarks> 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 255.0   2015-06-18  This overloaded method now calls the overload that handles both cases.
  ''' 250.0   2015-01-02  modify PN setup program to make supporting the new SIP file directory structure for both administrators and users.
  ''' </history>
  Public Shared Sub DeleteFile(ByVal strFullPathAndFileName As String)
    DeleteFile(strFullPathAndFileName, False)
  End Sub

  '''<summary>Deletes a file from the file system. 
  '''To circumvent Permission denied when file is ReadOnly call this overload with blnDeleteReadOnly=True.</summary>
  '''<param name="strFullPathAndFileName">The valid path and file to delete</param>
  '''<param name="blnDeleteReadOnly">Whether to clear the ReadOnly attribute before deleting</param>
  ''' 
  '''<history>
  ''' Ver.    Date        Reason
  ''' 255.0   2015-06-18  Correct underlying coding error which emphasised using the overload which is uselessly calling itself. Refactor by calling this method which logically is intended to handle both cases.
  ''' </history>
  Public Shared Sub DeleteFile(ByVal strFullPathAndFileName As String, ByVal blnDeleteReadOnly As Boolean)
    Dim blnFileExists As Boolean
    Dim objFileInfo As FileInfo

    objFileInfo = New FileInfo(strFullPathAndFileName)
    blnFileExists = objFileInfo.Exists
    If blnFileExists Then
      ' Without the flag, a ReadOnly file makes Delete throw.
      If blnDeleteReadOnly Then objFileInfo.IsReadOnly = False
      objFileInfo.Delete()
    End If
    ' File.Delete does not throw for a missing file. This second delete is therefore harmless
    ' after the first, and a missing file is no error.
    File.Delete(strFullPathAndFileName)
  End Sub

  '''<summary>Sets a readonly attribute</summary>
  '''<param name="strFullPathAndFileName">The path and file for which to modify readonly file attribute</param>
  '''<param name="blnReadOnlyValue">The readonly attribute to set</param>  
  Public Shared Sub ModifyReadOnlyAttribute(ByVal strFullPathAndFileName As String, ByVal blnReadOnlyValue As Boolean)
    ' This works on UNC paths.

    Dim objFileInfo As System.IO.FileInfo
    objFileInfo = New FileInfo(strFullPathAndFileName)

    ' The arithmetic below toggles the ReadOnly flag, whose FileAttributes value is 1. It is
    ' only reached when the flag differs from the request. So adding 1 happens only while the
    ' bit is clear, and subtracting 1 only while it is set, and nothing carries into other
    ' attribute bits. Example: Archive (32) becomes 33 when ReadOnly is set, and 33 goes back to
    ' 32 when it is cleared.
    If ((objFileInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) <> blnReadOnlyValue _
      Then
      ' Current state is different from requested
      If blnReadOnlyValue = True Then
        ' Set ReadOnly attribute
        objFileInfo.Attributes = objFileInfo.Attributes + 1
      Else
        ' Clear ReadOnly attribute
        objFileInfo.Attributes = objFileInfo.Attributes - 1
      End If
    Else
      ' Current state is the same as requested - no action need
    End If
  End Sub

  '''<summary>Converts a string to a stream</summary>
  Public Shared Function StringToStream(ByVal layoutString As String) As Stream
    ' Nothing and "" both return Nothing rather than an empty stream, so callers must handle
    ' Nothing.
    If String.IsNullOrEmpty(layoutString) Then
      Return Nothing
    End If
    ' The writer is not disposed because disposing it would also close the MemoryStream being
    ' returned. The text is written as UTF-8 without a byte order mark, which is the
    ' StreamWriter default.
    Dim sw As StreamWriter = New StreamWriter(New MemoryStream)
    sw.Write(layoutString)
    ' Flush moves the buffered text into the MemoryStream; without it the stream would be empty.
    ' The stream is returned positioned at its end, so a reader has to seek to 0 first.
    ' StreamToString on the stream as returned gives "".
    sw.Flush()
    ' if the layoutString is empty then loading the layout stream into the diagramElement 
    ' will cause an error because the SectionsHighlightBookmark XML will be missing an attribute value.
    ' A search on StreamUtilities.InputWithoutEmptySectionHighlights will note this.
    Return sw.BaseStream

  End Function


  '''<summary>Gets the contents of the passed stream as a string</summary>
  ''' <param name="s">the stream whose contents are to be returned as string</param>
  ''' <returns>the stream contents as string or empty string</returns>
  '''<history>
  ''' Ver.    Date        Reason
  ''' 270.0   2016-09-14  Local page state gets lost
  '''</history>
  Public Shared Function StreamToString(ByVal s As Stream) As String
    ' A Nothing or unreadable stream gives "" instead of an exception.
    If s Is Nothing Then
      Return ""
    ElseIf Not s.CanRead Then
      Return ""
    End If
    ' Reading starts at the stream's current position, not at 0. The reader is not disposed,
    ' which leaves the caller's stream open; disposing the reader would close s as well.
    Return New StreamReader(s).ReadToEnd

  End Function

  '''<summary>Calls and sets the licenses for Aspose.Cells, Aspose.Words and Aspose.Diagram.</summary>
  '''<remarks>An exception is thrown if the magnitude of data represented exceeds the license capacity</remarks>
  Public Shared Sub CallAsposeLicence()
    Dim cellsLicense As New Aspose.Cells.License()
    ' The Cells and Words licences are loaded by file name. The Diagram licence comes from a
    ' resource embedded in this assembly, and its name must match the resource's full manifest
    ' name.
    cellsLicense.SetLicense("Aspose.Cells.lic")

    Dim wordsLicense As New Aspose.Words.License()
    wordsLicense.SetLicense("Aspose.Words.lic")

    Dim diagramLicense As New Aspose.Diagram.License()
    Using s As Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Renvarex.ProcessNavigator.Common.Helper.Aspose.Diagram.lic")
      diagramLicense.SetLicense(s)
    End Using


  End Sub

  ''' <summary>
  ''' The workbook formats, numbered as the Excel save dialog's filter index (1 xlsx, 2 xls).
  ''' </summary>
  Public Enum enumOfficeFileFormat
    trFFExcel2007 = 1
    trFFExcel1997 = 2
  End Enum

  ''' <summary> 
  '''  Put a serialised Aspose Cells Workbook stream into a named xls or xlsx file based on the file extension. 
  ''' </summary>    
  ''' <param name="filename">The fullpath including filename and extension for the file to be created</param>
  ''' <param name="stream">The serialised workbook</param>
  ''' <param name="intfilterindex">The file dialog filter index</param>
  ''' <returns>An empty string on success, otherwise the error description</returns>
  ''' <remarks>An exception is thrown if the magnitude of data represented exceeds the license capacity</remarks>
  Public Shared Function SaveWorkbookToFile(stream As Stream, filename As String, intfilterindex As Integer) As String
    ' Licensing runs outside the Try, so its failures reach the caller instead of the returned
    ' text.
    CallAsposeLicence()
    Dim workbook As Workbook
    Dim response As String = ""
    Try
      workbook = New Workbook(stream)
      Dim saveops As New OoxmlSaveOptions()
      saveops.ExportCellName = True
      Dim ext As String = FileSupport.GetExtension(filename).ToLower()
      ' Only .xls, in any case, is saved in the Excel 97-2003 format. Every other extension,
      ' including none, gets the Office Open XML format with cell names exported.
      If ext = "xls" Then
        workbook.Save(filename, New XlsSaveOptions(SaveFormat.Excel97To2003))
      Else
        workbook.Save(filename, saveops)
      End If

    Catch ex As IO.IOException
      ' Any IOException is reported as a locked file.
      response = filename + " is locked. Is it open in a session of Excel?"
    Catch ex As Exception

      response = ex.ToString()
    End Try
    Return response
  End Function

  ''' <summary> 
  ''' Called when the document specified by filename is provided to the Workflow Engine.
  ''' The workbook is read from the file system and converted into SpreadsheetML before being returned to the workflow engine.
  ''' </summary>    
  ''' <param name="filename">The file which is being opened by the workflow engine</param>
  ''' <returns>Returns a stream to the converted XML file, or Nothing on failure.</returns>
  Public Shared Function AsConvertXLS(filename As String) As Stream
    ' Licensing runs outside the Try, so its failures throw rather than return Nothing.
    CallAsposeLicence()
    Dim streamToReturn As New MemoryStream()
    Try
      Dim workbook As New Workbook(filename)
      workbook.Save(streamToReturn, SaveFormat.SpreadsheetML)
      ' The stream is rewound so that the caller reads the SpreadsheetML from the start.
      streamToReturn.Seek(0, SeekOrigin.Begin)
    Catch ex As NullReferenceException
      Return Nothing
    Catch ex As Exception
      Return Nothing
    End Try
    Return streamToReturn
  End Function

  ''' <summary>Wrapper for opening a file in its associated application</summary>
  ''' <param name="strFile">the file being opened</param>
  ''' <param name="strParameters">optional parameters to be passed to the executing application</param>
  ''' 
  ''' <history>
  ''' Ver.    Date        Reason
  ''' 254.0   2016-05-01  modified this function
  ''' </history>
  Public Shared Sub OpenFileInAssociatedApp(strFile As String, strParameters As String)

    Dim processInfo As New ProcessStartInfo(strFile, strParameters)
    ' Mono on Linux finds the desktop's opener (xdg-open) for shell execute but does not run it: it is named here,
    ' given the path as this system names it (MONO_IOMAP maps the program's own file calls, not another program's).
    If Environment.OSVersion.Platform = PlatformID.Unix Then processInfo = New ProcessStartInfo("xdg-open", """" & strFile.Replace("\"c, "/"c) & """ " & strParameters)
    ' With the error dialog off, failures arrive as Win32Exception instead of a system dialog.
    processInfo.ErrorDialog = False
    ' Shell execute is needed for Windows to find the application registered for the file type.
    processInfo.UseShellExecute = True

    Try
      Process.Start(processInfo)
    Catch ex As Win32Exception
      ' A missing file or an unknown file type becomes ArgumentException; any other code is
      ' wrapped in a plain Exception. The original is kept as the inner exception in each case.
      Select Case ex.NativeErrorCode
        Case 1155   'ERROR_NO_ASSOCIATION
          Throw New ArgumentException("The specified file '" & strFile & "' was of unknown file type.", ex)
        Case 2     'ERROR_FILE_NOT_FOUND
          Throw New ArgumentException("The specified file '" & strFile & "' does not exist.", ex)
        Case Else
          Throw New Exception("An unknown error has occurred while opening '" & strFile & "' in its associated application.", ex)
      End Select
    End Try

  End Sub

  ''' <summary>Write/Append some info into the specified file.</summary>
  ''' <param name="strFile">the file to write to</param>
  ''' <param name="strFileData">the data to be written (line)</param>
  ''' <history>
  ''' 112.0   2010-02-24  function Improved.
  ''' </history>
  Public Shared Sub WriteToFile(strFile As String, strFileData As String)

    ' The file is created if missing and appended to otherwise. Unlike OutputToLog, this adds a
    ' line break and lets exceptions reach the caller.
    Dim myStreamWriter As New StreamWriter(strFile, True)
    myStreamWriter.WriteLine(strFileData)
    myStreamWriter.Flush()
    myStreamWriter.Close()

  End Sub

#End Region

End Class
