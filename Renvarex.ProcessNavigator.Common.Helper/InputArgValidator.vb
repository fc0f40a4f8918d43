' Checks one named string value against a chosen kind of entity and records the result as a status
' code. A caller builds an instance with the name, the value, the kind and whether a value is
' required. For the typed-file kind it sets Extension first, then calls Validate and reads
' StatusCode or FailureDescription. Validate resets the shared status field and passes the value
' to one private check, which overwrites that field; the file and path checks ask FileSupport
' about the file system. FailureDescription only translates the status left by the last Validate,
' so reading it before any Validate gives the empty trOK text.
Option Explicit On
Imports System.Web

<Runtime.InteropServices.ComVisible(False)> _
Public Class InputArgValidator

#Region "Public Member Variables"

#Region "Public Enumerations"
''' <summary>
''' Selects which check Validate runs. trHTMLBackupRoot and trString accept any non-empty text.
''' trOptionalReadableFile and trOptionalString have no branch in Validate, so any non-empty value
''' passes for them as well, and only the required flag decides what happens when the value is
''' empty.
''' </summary>
Public Enum enumEntityType
    trBoolean = 0
    trExistingWritablePath = 2
    trExistingReadableFile = 3
    trExistingReadableTypedFile = 4
    trExistingPathCreatableWritableFile = 5
    trReportID = 6
    trHTMLBackupRoot = 7
    trString = 8
    trOptionalReadableFile = 9
    trOptionalString = 10
End Enum

''' <summary>
''' Path and file variants of the same failure share one message in FailureDescription, so callers
''' that must tell them apart have to compare StatusCode rather than the text.
''' </summary>
Public Enum enumStatusCodes
    trOK = 0
    trNoValueSpecified = 1
    trNotABoolean = 2
    trPathDoesNotExist = 3
    trPathIsNotReadable = 4
    trPathNotWritable = 5
    trPathNotValid = 6
    trFileDoesNotExist = 8
    trFileIsNotReadable = 9
    trFileNotWritable = 10
    trFileNotValid = 11
    trNotAnInteger = 13
    trNotAValidReport = 15
    trBackupRootIsTargetSubFolder = 16
    trWrongType = 17
End Enum

#End Region

#End Region

#Region "Private Member Variables"
    Private mstrName As String
    Private mstrValue As String
    Private mintEntityType As enumEntityType
    Private mblnRequired As Boolean
    Private mintStatusCode As enumStatusCodes

    ''' <summary>
    ''' The report ID range is inclusive: 2000 and 2010 pass, while 1999 and 2011 give
    ''' trNotAValidReport.
    ''' </summary>
    Private Const c_intMinReportID As Integer = 2000
    Private Const c_intMaxReportID As Integer = 2010
    Private mstrHTMLTargetRoot As String
    Private mstrExtension As String
#End Region

#Region "Public Member Functions"
    Public Sub New(ByVal strName As String _
                    , ByVal strValue As String _
                    , ByVal intEntityType As enumEntityType _
                    , ByVal blnRequired As Boolean)
        mstrName = strName
        mstrValue = strValue
        mintEntityType = intEntityType
        mblnRequired = blnRequired
    End Sub

    Public Sub Validate()
        ' The trHTMLBackupRoot and trString branches assign nothing, so without this reset a
        ' second call on the same instance would keep an earlier failure.
        mintStatusCode = enumStatusCodes.trOK
        ' VB's = treats Nothing as equal to "", so a null value counts as missing; a value of only
        ' spaces is not empty and goes on to the typed check.
        If mstrValue = "" Then
            ' if the flag is not set then no problem 
            If mblnRequired Then
                mintStatusCode = enumStatusCodes.trNoValueSpecified
            Else
                mintStatusCode = enumStatusCodes.trOK
            End If
        Else
            Select Case mintEntityType
                Case enumEntityType.trBoolean
                    ValidateBoolean(mstrValue)
                Case enumEntityType.trExistingWritablePath
                    ValidateExistingWritablePath(mstrValue)
                Case enumEntityType.trExistingReadableFile
                    ValidateExistingReadableFile(mstrValue)
                Case enumEntityType.trExistingReadableTypedFile
                    ValidateExistingReadableTypedFile(mstrValue)
                Case enumEntityType.trExistingPathCreatableWritableFile
                    ValidateExistingPathCreatableWritableFile(mstrValue)
                Case enumEntityType.trReportID
                    ValidateReportID(mstrValue)
                Case enumEntityType.trHTMLBackupRoot, enumEntityType.trString
            End Select
        End If
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Semicolon-separated list of accepted extensions, read only by the typed-file check. Both
    ''' sides are upper-cased, so "vdx;VSD" accepts either case, provided each entry is written in
    ''' the form FileSupport.GetExtension returns. Left unset or empty, any extension is accepted.
    ''' </summary>
    Public Property Extension() As String
        Get
            Extension = mstrExtension
        End Get
        Set(ByVal Value As String)
            mstrExtension = Value
        End Set
    End Property

    ''' <summary>
    ''' Picks a message template for the status and puts the argument name into it. Example: name
    ''' "Report Id" with trNotAnInteger gives "Report Id is not numeric", while trOK gives "".
    ''' </summary>
    Public ReadOnly Property FailureDescription() As String
        Get
            FailureDescription = Nothing
                Select Case mintStatusCode
                Case enumStatusCodes.trOK
                    FailureDescription = ""
                Case enumStatusCodes.trNoValueSpecified
                    FailureDescription = "%Argument% not specified"
                Case enumStatusCodes.trNotABoolean
                    FailureDescription = "%Argument% is not True or False"
                Case enumStatusCodes.trPathDoesNotExist, enumStatusCodes.trFileDoesNotExist
                    FailureDescription = "%Argument% does not exist"
                Case enumStatusCodes.trPathIsNotReadable, enumStatusCodes.trFileIsNotReadable
                    FailureDescription = "%Argument% is not readable"
                Case enumStatusCodes.trPathNotWritable, enumStatusCodes.trFileNotWritable
                    FailureDescription = "%Argument% is not writable"
                Case enumStatusCodes.trPathNotValid, enumStatusCodes.trFileNotValid
                    FailureDescription = "%Argument% is not valid"
                Case enumStatusCodes.trNotAnInteger
                    FailureDescription = "%Argument% is not numeric"
                Case enumStatusCodes.trNotAValidReport
                    FailureDescription = "%Argument% is not a valid report"
            Case enumStatusCodes.trWrongType
                FailureDescription = "%Argument% is the wrong type"
                End Select
                If Not mintStatusCode = enumStatusCodes.trOK Then
                    ' vbTextCompare makes the placeholder match regardless of case, and every
                    ' occurrence of it is replaced.
                    FailureDescription = Replace(FailureDescription, "%Argument%", mstrName, , , vbTextCompare)
                End If
        End Get
    End Property

    Public ReadOnly Property StatusCode() As enumStatusCodes
        Get
            StatusCode = mintStatusCode
        End Get
    End Property
#End Region

#Region "Private Functions"
    Private Sub ValidateBoolean(ByVal strBooleanValue As String)
        ' UCase makes the test case-insensitive, so "true", "False" and "TRUE" pass, while "1",
        ' "yes" and " true" with a leading space fail.
        Select Case UCase(strBooleanValue)
            Case "TRUE", "FALSE"
            mintStatusCode = enumStatusCodes.trOK
            Case Else
            mintStatusCode = enumStatusCodes.trNotABoolean
        End Select
    End Sub

    Private Sub ValidateReportID(ByVal strReportID As String)
        Dim intReportID As Integer
        Try
            ' CInt rounds decimals, so "2005.4" becomes 2005 and passes. Non-numeric text throws
            ' InvalidCastException and gives trNotAnInteger. A number outside the Integer range
            ' throws OverflowException and is reported as not a valid report.
            intReportID = CInt(strReportID)
            mintStatusCode = enumStatusCodes.trOK
        Catch objException As System.InvalidCastException
            mintStatusCode = enumStatusCodes.trNotAnInteger
        Catch objException As System.OverflowException
            mintStatusCode = enumStatusCodes.trNotAValidReport
        End Try
        ' The range is tested only after a clean conversion, so the default 0 in intReportID is
        ' never judged.
        If mintStatusCode = enumStatusCodes.trOK Then
            If intReportID < c_intMinReportID Or intReportID > c_intMaxReportID Then
                mintStatusCode = enumStatusCodes.trNotAValidReport
            End If
        End If
    End Sub

    Private Sub ValidateExistingWritablePath(ByVal strPath As String)
        ' Existence is tested first, so a missing folder reports trPathDoesNotExist rather than
        ' trPathNotWritable.
        If FileSupport.PathExists(strPath) Then
            mintStatusCode = enumStatusCodes.trOK
        Else
            mintStatusCode = enumStatusCodes.trPathDoesNotExist
        End If
        If mintStatusCode = enumStatusCodes.trOK Then
            If FileSupport.IsPathWritable(strPath) Then
                mintStatusCode = enumStatusCodes.trOK
            Else
                mintStatusCode = enumStatusCodes.trPathNotWritable
            End If
        End If
    End Sub

    Private Sub ValidateExistingReadableFile(ByVal strFile As String)
        ' Follows the same order as the path check: a missing file gives trFileDoesNotExist, and
        ' only a file that exists is tested for readability.
        If FileSupport.FileExists(strFile) Then
            mintStatusCode = enumStatusCodes.trOK
        Else
            mintStatusCode = enumStatusCodes.trFileDoesNotExist
        End If
        If mintStatusCode = enumStatusCodes.trOK Then
            If FileSupport.IsFileReadable(strFile) Then
                mintStatusCode = enumStatusCodes.trOK
            Else
                mintStatusCode = enumStatusCodes.trFileIsNotReadable
            End If
        End If
    End Sub

    Private Sub ValidateExistingReadableTypedFile(ByVal strFile As String)
        ValidateExistingReadableFile(strFile)
        If mintStatusCode = enumStatusCodes.trOK Then
            ' Nothing = "" is also true in VB, so an unset Extension skips the type test and the
            ' readable result stands.
            If Not Extension = "" Then
                Dim arrValidExtensions() As String
                arrValidExtensions = Extension.ToUpper.Split(";"c)
                Dim strExtension As String
                strExtension = FileSupport.GetExtension(strFile).ToUpper
                Dim blnMatchExtension As Boolean
                Dim i As Integer
                i = arrValidExtensions.GetLowerBound(0)
                ' Stops at the first exact match; blnMatchExtension starts False, so an extension
                ' absent from the list ends as trWrongType.
                Do Until i > arrValidExtensions.GetUpperBound(0) Or blnMatchExtension
                    If arrValidExtensions(i) = strExtension Then blnMatchExtension = True
                    i += 1
                Loop
                If blnMatchExtension Then
                    mintStatusCode = enumStatusCodes.trOK
                Else
                    mintStatusCode = enumStatusCodes.trWrongType
                End If
            End If
        End If
    End Sub
    Private Sub ValidateExistingPathCreatableWritableFile(ByVal strFile As String)
        ' An existing file must itself be writable. A file not yet created passes if its folder,
        ' as returned by FileSupport.GetPath, exists and is writable, so the status then comes
        ' from ValidateExistingWritablePath.
        If FileSupport.FileExists(strFile) Then
            If FileSupport.IsFileWritable(strFile) Then
                mintStatusCode = enumStatusCodes.trOK
            Else
                mintStatusCode = enumStatusCodes.trFileNotWritable
            End If
        Else
            ' A value with no file-name part, as FileSupport.GetFileName sees it, cannot name a
            ' file to create and gives trFileNotValid.
            If Not FileSupport.GetFileName(strFile) = "" Then
                Dim strPath As String
                strPath = FileSupport.GetPath(strFile)
                ValidateExistingWritablePath(strPath)
            Else
                mintStatusCode = enumStatusCodes.trFileNotValid
            End If
        End If
    End Sub
#End Region

End Class
