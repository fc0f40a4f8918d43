Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Public Module System_IO_DirectoryInfo_Extensions
    ''' <summary>
    ''' Enumerates all of the files in the directory with the specified extensions.
    ''' </summary>
    ''' <param name="directory">The directory to enumerate.</param>
    ''' <param name="searchOption">Specifies whether to recurse into subdirectories.</param>
    ''' <returns>An IEnumerable of <see cref="FileInfo"/> with the FileInfo for each found file that matches the extension
    ''' list provided.</returns>
    ''' <param name="extensions">An array of extensions to attempt to match.</param>
    ''' <remarks>
    ''' <para>Files are returned in as a iterative collection, similar to DirectoryInfo's EnumerateFiles method. Filtering is performed
    ''' on the file's lower-case extension.</para>
    ''' <example>This example demonstrates how to retrieve all files with the specified extensions.
    ''' <code>
    ''' Dim di As New DirectoryInfo("C:\temp")
    ''' Dim extensions() As String = {".txt", ".dat" }
    ''' Dim fileList As IEnumerable(Of FileInfo)
    ''' fileList = di.EnumerateFilesWithExtensions(extensions)
    ''' </code>
    ''' </example>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function EnumerateFilesWithExtensions(ByVal directory As DirectoryInfo, ByVal extensions() As String, Optional ByVal searchOption As SearchOption = SearchOption.TopDirectoryOnly) As IEnumerable(Of FileInfo)
        ' Extensions must be given in lower case with the leading dot, such as ".txt". The filter
        ' runs lazily as files are enumerated.
        Return directory.EnumerateFiles("*", searchOption).Where(Function(fi) extensions.Contains(fi.Extension.ToLower))
    End Function

    ''' <summary>
    ''' Determimes if the directory supplied is a UNC Path or not. UNC Paths start with a \\ designating
    ''' a network resource.
    ''' </summary>
    ''' <param name="directory">The directory expected to be a UNC path.</param>
    ''' <returns>True if directory is a UNC Path, False otherwise.</returns>
    ''' <remarks>This is just a simple check of the string representation of the path,
    ''' not to determine if the path supplied actually exists.</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsUNCPath(ByVal directory As DirectoryInfo) As Boolean
        Dim bIsUNCPath As Boolean = False
        ' A Nothing directory is reported as not UNC.
        If Not directory Is Nothing Then
            If directory.FullName.StartsWith("\\") Then
                bIsUNCPath = True
            End If
        End If
        Return bIsUNCPath
    End Function
    ''' <summary>
    ''' Returns a string representing the equivalent UNC path to this directory.
    ''' </summary>
    ''' <param name="directory">The directory to get a UNC path for.</param>
    ''' <returns>A string in UNC form (\\) pointing to the network location of this directory.</returns>
    ''' <remarks>There are two conditions for this function:
    ''' <list type="bullet">
    ''' <item>The starting path is mapped to a Network resource.</item>
    ''' <item>The starting path is a UNC path, already.</item>
    ''' </list>
    ''' No checking is performed to determine if the directory exists or not.</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function EquivalentUNCPath(ByVal directory As DirectoryInfo) As String
        Dim strNative, strUNC, strLocalName, strRemoteName As String
        Dim lBufferSize As Integer
        Dim lStartPos As Integer

        strUNC = ""
        strNative = directory.FullName
        If IsUNCPath(directory) Then
            strUNC = strNative
        ElseIf strNative.ToUpper.StartsWith("http:".ToUpper) Then
            strNative = strNative.Remove(0, Len("http:"))
            strNative = strNative.Replace("/", "\")
            strNative = strNative.TrimStart("\"c)
            strNative = "\\" + strNative
            strUNC = strNative
        Else
            ' Everything before the first backslash is treated as the drive, so "Z:\Reports\Q1"
            ' gives "Z:".
            lStartPos = InStr(1, strNative, "\", CompareMethod.Text)
            If lStartPos > 0 Then
                strLocalName = Left(strNative, lStartPos - 1)
                ' The API writes the remote name into this preallocated 255-character buffer, and
                ' lBufferSize tells it how much room there is.
                strRemoteName = Space$(NativeMethods.lBUFFER_SIZE)
                lBufferSize = NativeMethods.lBUFFER_SIZE
                ' If the drive is not mapped or the call fails, the result stays empty.
                ' Where MPR.DLL does not exist (not Windows) no drive is mapped.
                Dim lResult As Integer = -1
                Try
                    lResult = NativeMethods.WNetGetConnection32(strLocalName, strRemoteName, lBufferSize)
                Catch exNoDll As DllNotFoundException
                End Try
                If lResult = NativeMethods.NO_ERROR Then
                    ' The remote name ends at the first null character, and the rest of the buffer
                    ' is padding. With Z: mapped to \\host\share, Z:\Reports\Q1 gives
                    ' \\host\share\Reports\Q1.
                    strRemoteName = Left(strRemoteName, InStr(1, strRemoteName, vbNullChar, CompareMethod.Text) - 1)
                    strUNC = strRemoteName & Right(strNative, Len(strNative) - (lStartPos - 1))
                End If
            End If
        End If
        ' A drive root such as Z:\ comes back as \\host\share, without the trailing backslash.
        strUNC = strUNC.TrimEnd("\"c)
        Return strUNC
    End Function
    Private Class NativeMethods
        Friend Const NO_ERROR As Integer = 0
        Friend Const lBUFFER_SIZE As Integer = 255

        ''' <summary>
        ''' The ANSI entry point is used with VBByRefStr, so the API can write into the string
        ''' passed in.
        ''' </summary>
        <DllImport("MPR.DLL", EntryPoint:="WNetGetConnectionA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Friend Shared Function WNetGetConnection32(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszLocalName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszRemoteName As String, ByRef lSize As Integer) As Integer
        End Function
        Private Sub New()
        End Sub
    End Class

End Module
