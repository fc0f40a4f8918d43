Imports System.IO
Imports System.Security
Imports System.Threading
Imports Renvarex.Infrastructure.Configuration
Imports System.Xml

Public Module System_Xml_Extensions
    ''' <summary>
    ''' Load the XmlDocument into memory, automatically retrying the configured number of times before failing with an appropriate exception.
    ''' </summary>
    ''' <param name="xmlDocument">The XmlDocument.</param>
    ''' <param name="filename">The XML filename to attempt to load.</param>
    ''' <remarks>When a file is requested for open and a sharing violation occurs the load will wait for the configured retry interval before
    ''' retrying. After the configured number of retries any exceptions that occur are allowed to bubble up to the calling routine.
    ''' This method allows robust file parsing in a multi-threaded environment.</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub LoadWithRetries(ByRef xmlDocument As XmlDocument, ByVal filename As String)
        ' The retry count and interval are read from AppSettings on every call.
        LoadWithRetries(xmlDocument, filename, AppSettings.MaxRetries, AppSettings.RetryInterval)
    End Sub

    ''' <summary>
    ''' Load the XmlDocument into memory, automatically retrying a specified number of times before failing with an appropriate exception.
    ''' </summary>
    ''' <param name="xmlDocument">The XmlDocument.</param>
    ''' <param name="filename">The XML filename to attempt to load.</param>
    ''' <param name="retries">The maximum number of retries before failing.</param>
    ''' <param name="waitMilliseconds">The maximum number of milliseconds to wait before initiating a retry.</param>
    ''' <remarks>When a file is requested for open and a sharing violation occurs the load will wait for the specified 
    ''' number of milliseconds before retrying. After the maximum number of retries any exceptions that occur are allowed to 
    ''' bubble up to the calling routine. This method allows robust file parsing in a multi-threaded environment.</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub LoadWithRetries(ByRef xmlDocument As XmlDocument, ByVal filename As String, retries As Integer, waitMilliseconds As Integer)
        Dim bLoaded As Boolean = False
        Dim iAttempts As Integer = 0
        ' The file is loaded at most retries times, so retries=3 gives three attempts with two
        ' sleeps between them.
        While Not bLoaded
            Try
                xmlDocument.Load(filename)
                bLoaded = True
            Catch exXml As XmlException
                ' These failures will not clear up by waiting, so they are rethrown at once
                ' without counting as an attempt. FileNotFound and DirectoryNotFound derive from
                ' IOException and must be caught before the general handler, which would retry
                ' them.
                Throw
            Catch exIoArgNull As ArgumentNullException
                Throw
            Catch exIoArg As ArgumentException
                Throw
            Catch exIoLongPath As PathTooLongException
                Throw
            Catch exIoNotFoundDir As DirectoryNotFoundException
                Throw
            Catch exIoNotFoundFile As FileNotFoundException
                Throw
            Catch exIoAccess As UnauthorizedAccessException
                Throw
            Catch exIoNotSupported As NotSupportedException
                Throw
            Catch exIoSecurity As SecurityException
                Throw
            Catch ex As Exception
                ' Anything else, such as the IOException from a sharing violation, counts as a
                ' failed attempt.
                iAttempts += 1
                If iAttempts = retries Then
                    ' The last attempt's exception is rethrown with its original stack.
                    Throw
                Else
                    Thread.Sleep(waitMilliseconds)
                End If
            End Try
        End While
    End Sub
End Module
