' Runs as a Windows service that takes jobs from a Service Bus topic subscription and converts one
' file per job in Visio. For each job it downloads the target file into a temp folder named after
' the job, and optionally a stencil and a matching-rules file. It writes the job's settings into
' the registry and has Visio open and save the target file. It then restores the file's window
' XML, uploads the file back to its SAS URI and sends a success reply on a second topic. OnStart
' launches DoWorkAsync, which pumps messages into ProcessMessage one at a time. OnStop cancels the
' pump and waits for DoWorkAsync to signal that every client has closed.
Imports System.Configuration
Imports System.IO
Imports System.Threading
Imports Microsoft.ServiceBus
Imports Microsoft.ServiceBus.Messaging
Imports Renvarex.ProcessNavigator.AnalystEdition.FixStencils

''' <summary>
''' Service host whose lifetime is driven by OnStart and OnStop; the three fields below carry state
''' between those two calls and the background worker.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class VisioOffloadingService
    Inherits System.ServiceProcess.ServiceBase

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Background task running DoWorkAsync; OnStop waits on it, so it must be set before OnStop can
    ''' run.
    ''' </summary>
    Private _workerTask As Task = Nothing
    ''' <summary>
    ''' Its token is given to DoWorkAsync and every message; cancelling it closes the Service Bus
    ''' clients and aborts pending delays and transfers.
    ''' </summary>
    Private _cancellationTokenSource As CancellationTokenSource = Nothing
    ''' <summary>
    ''' Starts unsignalled and is set by DoWorkAsync only after all four Service Bus objects have
    ''' closed, which lets OnStop block until shutdown finishes.
    ''' </summary>
    Private _closeManualResetEvent As ManualResetEvent = Nothing

    Public Const COMMANDLINE_ARG As String = "/VISIOOFFLOADINGSERVICE"

    ''' <summary>
    ''' Bound to the shared progress object so that exceptions it reports during Visio work are
    ''' written to the service log; OnStop clears it to detach the handlers.
    ''' </summary>
    Private WithEvents _eventProgressSink As Common.Helper.HelperEventProgress = gProcessObjects.EventProgress

    Public Sub New()

        InitializeComponent()

    End Sub

    'Service overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.ServiceName = "VisioOffloadingService"
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        ' The event and token source are created before the worker starts because DoWorkAsync and
        ' its cancellation callback use both.
        Tracing.VisioOffloadingServiceEventSource.Log.ServiceStarted()

        _closeManualResetEvent = New ManualResetEvent(initialState:=False)
        _cancellationTokenSource = New CancellationTokenSource()
        ' Task.Run lets OnStart return at once while the Service Bus setup and message pump
        ' continue in the background.
        _workerTask = Task.Run(Function() DoWorkAsync(_cancellationTokenSource.Token))
    End Sub

    Protected Overrides Sub OnStop()
        ' Cancelling first triggers the callback registered in DoWorkAsync, which closes the
        ' clients and so lets the worker task finish.
        _cancellationTokenSource.Cancel()
        Try
            ' If the worker faulted, Wait throws an AggregateException, the catch below logs it,
            ' and the reset-event wait is skipped.
            _workerTask.Wait()
            If _workerTask.IsFaulted Then
                Tracing.VisioOffloadingServiceEventSource.Log.Exception(_workerTask.Exception.ToString())
            End If

            ' Blocks until DoWorkAsync sets the event after the close sequence.
            _closeManualResetEvent.WaitOne()
            _closeManualResetEvent.Dispose()
        Catch ex As Exception
            Tracing.VisioOffloadingServiceEventSource.Log.Exception(ex.ToString())
        End Try

        _eventProgressSink = Nothing

        Tracing.VisioOffloadingServiceEventSource.Log.ServiceEnded()
    End Sub

    ''' <summary>
    ''' Renders message properties one per line for logging, for example guid=a1 and status=success
    ''' give "guid: a1" and "status: success" on two lines; an empty dictionary gives an empty
    ''' string.
    ''' </summary>
    Private Function OutputPropertiesToMessageDetails(ByVal properties As IDictionary(Of String, Object)) As String
        Dim sb As New Text.StringBuilder

        For Each kvp As KeyValuePair(Of String, Object) In properties
            ' A line break is added before each entry except the first, so the result has no
            ' trailing newline.
            If sb.Length > 0 Then sb.AppendLine()
            sb.AppendFormat("{0}: {1}", kvp.Key, kvp.Value)
        Next

        Return sb.ToString()
    End Function

    Private Sub _eventProgressSink_ProgressException(strInformation As String, eException As Exception) Handles _eventProgressSink.ProgressException
        Tracing.VisioOffloadingServiceEventSource.Log.Exception(strInformation & " " & eException.ToString())
    End Sub

    Private Sub _eventProgressSink_ProgressExceptionFromString(strInformation As String, strException As String) Handles _eventProgressSink.ProgressExceptionFromString
        Tracing.VisioOffloadingServiceEventSource.Log.Exception(strInformation & " " & strException)
    End Sub

    ''' <summary>
    ''' Opens a receiver and a sender, starts the message pump and then waits until cancellation has
    ''' closed all of them. Every setting comes from appSettings, and a missing key makes the method
    ''' fault before any message is received.
    ''' </summary>
    Private Async Function DoWorkAsync(ByVal cancellationToken As CancellationToken) As Task
        Dim receiver As Microsoft.ServiceBus.Messaging.MessageReceiver
        Dim receiverFactory As Microsoft.ServiceBus.Messaging.MessagingFactory
        Dim sender As Microsoft.ServiceBus.Messaging.MessageSender
        Dim senderFactory As Microsoft.ServiceBus.Messaging.MessagingFactory
        Dim completionSource As TaskCompletionSource(Of Boolean)

        Dim reader As AppSettingsReader = Await Task.Run(
            Function()
                Return New AppSettingsReader()
            End Function
        )

        Dim mfSettings As New MessagingFactorySettings()
        ' The receiver and sender each get their own factory and shared-access key pair, but both
        ' connect to the same endpoint over AMQP.
        mfSettings.TransportType = Microsoft.ServiceBus.Messaging.TransportType.Amqp
        mfSettings.TokenProvider = TokenProvider.CreateSharedAccessSignatureTokenProvider(CStr(reader.GetValue("Microsoft.ServiceBus.Receiver.SharedAccessKeyName", GetType(String))), CStr(reader.GetValue("Microsoft.ServiceBus.Receiver.SharedAccessKey", GetType(String))))
        receiverFactory = Await MessagingFactory.CreateAsync(reader.GetValue("Microsoft.ServiceBus.Endpoint", GetType(String)), mfSettings)
        ' PeekLock keeps each message locked but undeleted until ProcessMessage completes or
        ' abandons it, and the lock is renewed during long steps.
        receiver = Await receiverFactory.CreateMessageReceiverAsync(SubscriptionClient.FormatSubscriptionPath(CStr(reader.GetValue("Microsoft.ServiceBus.Receiver.Topic", GetType(String))), CStr(reader.GetValue("Microsoft.ServiceBus.Receiver.Subscription", GetType(String)))), ReceiveMode.PeekLock)

        Dim mfSettings2 As New MessagingFactorySettings()
        mfSettings2.TransportType = Microsoft.ServiceBus.Messaging.TransportType.Amqp
        mfSettings2.TokenProvider = TokenProvider.CreateSharedAccessSignatureTokenProvider(CStr(reader.GetValue("Microsoft.ServiceBus.Sender.SharedAccessKeyName", GetType(String))), CStr(reader.GetValue("Microsoft.ServiceBus.Sender.SharedAccessKey", GetType(String))))
        senderFactory = Await MessagingFactory.CreateAsync(reader.GetValue("Microsoft.ServiceBus.Endpoint", GetType(String)), mfSettings2)
        ' Replies go to a separate topic, named by the Sender.Topic setting.
        sender = Await senderFactory.CreateMessageSenderAsync(CStr(reader.GetValue("Microsoft.ServiceBus.Sender.Topic", GetType(String))))

        completionSource = New TaskCompletionSource(Of Boolean)()

        ' Closes the receiver first so that no new message arrives, then the sender and both
        ' factories. Any failure is passed to the completion source so that the wait below ends
        ' either way.
        cancellationToken.Register(
            Async Sub()
                Try
                    Await receiver.CloseAsync()
                    Await receiverFactory.CloseAsync()
                    Await sender.CloseAsync()
                    Await senderFactory.CloseAsync()
                    completionSource.SetResult(True)
                Catch ex As Exception
                    completionSource.TrySetException(ex)
                End Try
            End Sub)

        ' AutoComplete is off, so ProcessMessage itself settles each message. One concurrent call
        ' keeps jobs serial, which matters because each job kills every VISIO process and rewrites
        ' shared registry values.
        receiver.OnMessageAsync(
            Function(m)
                Return Me.ProcessMessage(m, sender, cancellationToken)
            End Function,
            New OnMessageOptions() With {.AutoComplete = False, .MaxConcurrentCalls = 1})

        Tracing.VisioOffloadingServiceEventSource.Log.ReadyForMessages()

        ' Resolves only when the cancellation callback has finished closing. If closing threw,
        ' this await rethrows and the event below is not set.
        Await completionSource.Task

        _closeManualResetEvent.Set()
    End Function

    ''' <summary>
    ''' Downloads one file from an Azure file SAS URI into downloadPath and returns its local path.
    ''' It returns an empty string if the name escapes the folder, the transfer faults or it is
    ''' cancelled, and callers treat empty as failure.
    ''' </summary>
    Private Async Function DownloadFile(fileSasUri As String, downloadPath As String, message As Microsoft.ServiceBus.Messaging.BrokeredMessage, cancellationToken As System.Threading.CancellationToken) As Task(Of String)
        Dim sourceCloudFile = New Microsoft.WindowsAzure.Storage.File.CloudFile(New Uri(fileSasUri))
        ' GetLeftPart(Path) drops the query string, so the SAS token is not written to the log.
        Dim sourceCloudFilename = sourceCloudFile.Uri.GetLeftPart(System.UriPartial.Path)

        IO.Directory.CreateDirectory(downloadPath)

        ' The local name is the last segment of the URI; the check below rejects names that would
        ' leave the folder.
        Dim pathFilename = Path.Combine(downloadPath, sourceCloudFile.Name)

        If Not IsPathWithinFolder(pathFilename, downloadPath) Then
            Tracing.VisioOffloadingServiceEventSource.Log.Exception("File name resolves outside the download folder: " & sourceCloudFilename)
            Return String.Empty
        End If

        ' FileMode.Create overwrites a file of the same name left in the folder.
        Dim downloadTask = sourceCloudFile.DownloadToFileAsync(pathFilename, FileMode.Create, cancellationToken)

        Tracing.VisioOffloadingServiceEventSource.Log.DownloadingFile(sourceCloudFilename)

        Do
            ' Wakes at least every five seconds; each time the download is still running, the
            ' message lock is renewed so the message is not redelivered to another receiver
            ' mid-transfer.
            Task.WaitAny(downloadTask, Task.Delay(TimeSpan.FromSeconds(5), cancellationToken))

            If downloadTask.IsCompleted Then
                Exit Do
            End If

            Tracing.VisioOffloadingServiceEventSource.Log.RenewingMessageLock()
            Await message.RenewLockAsync()
        Loop

        If downloadTask.IsFaulted Then
            Tracing.VisioOffloadingServiceEventSource.Log.Exception(downloadTask.Exception.ToString())
            Return String.Empty
        End If

        If downloadTask.Status = TaskStatus.RanToCompletion Then
            Tracing.VisioOffloadingServiceEventSource.Log.DownloadedFile(sourceCloudFilename)
        Else
            ' Task was canceled
            Return String.Empty
        End If

        Return pathFilename
    End Function

    ''' <summary>
    ''' Compares full, normalised paths without regard to case. With base C:\Temp\,
    ''' C:\Temp\ab\f.vsdx is inside, while C:\TempX\f and C:\Temp\..\x (which normalises to C:\x)
    ''' are not. A path equal to the base also counts as inside.
    ''' </summary>
    Private Shared Function IsPathWithinFolder(ByVal candidatePath As String, ByVal baseFolder As String) As Boolean
        Dim fullBase As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        Dim fullCandidate As String = Path.GetFullPath(candidatePath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)

        Return String.Equals(fullCandidate, fullBase, StringComparison.OrdinalIgnoreCase) OrElse
            fullCandidate.StartsWith(fullBase & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Removes the job's working folder under the temp path. The temp folder itself and any path
    ''' outside it are left alone.
    ''' </summary>
    Private Shared Sub DeleteWorkingDirectory(ByVal guid As String)
        Try
            ' Both paths are normalised and trimmed the same way so that the equality test below
            ' is exact.
            Dim tempRoot As String = Path.GetFullPath(Path.GetTempPath()).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Dim jobDirectory As String = Path.GetFullPath(Path.Combine(Path.GetTempPath(), guid)).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)

            ' The test for equality with the temp root stops a guid such as "." from deleting the
            ' whole temp folder, and IsPathWithinFolder rejects guids such as "..".
            If Not String.Equals(jobDirectory, tempRoot, StringComparison.OrdinalIgnoreCase) AndAlso
                IsPathWithinFolder(jobDirectory, tempRoot) AndAlso Directory.Exists(jobDirectory) Then
                Directory.Delete(jobDirectory, True)
            End If
        Catch ex As Exception
            ' Errors are only logged, so cleanup cannot change a message's outcome.
            Tracing.VisioOffloadingServiceEventSource.Log.Exception(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Kills every process named VISIO and returns False only when one still exists two seconds
    ''' after at least one kill. If none was running or all of them had already exited, it returns
    ''' True without checking again.
    ''' </summary>
    Private Async Function KillVisio() As Task(Of Boolean)
        Dim success As Boolean = False

        Dim visioProcesses = System.Diagnostics.Process.GetProcessesByName("VISIO")
        For i = visioProcesses.Count - 1 To 0 Step -1
            Dim visioProcess = visioProcesses(i)

            Tracing.VisioOffloadingServiceEventSource.Log.KillingVisioProcess(visioProcess.Id)

            If visioProcess.HasExited = False Then
                visioProcess.Kill()
                ' Blocks this thread until the process is gone.
                visioProcess.WaitForExit()
                visioProcess.Dispose()

                success = True
            End If
        Next

        If success = True Then
            Await Task.Delay(2000)

            visioProcesses = System.Diagnostics.Process.GetProcessesByName("VISIO")
            If visioProcesses.Count > 0 Then
                For Each visioProcess In visioProcesses
                    Tracing.VisioOffloadingServiceEventSource.Log.StaleVisioDetected(visioProcess.Id)
                Next
                Return False
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' Handles one job from start to finish. Any exception in the main block sets result False, and
    ''' the message is then abandoned for redelivery; on success it is completed only after the
    ''' reply is sent.
    ''' </summary>
    Private Async Function ProcessMessage(ByVal message As Microsoft.ServiceBus.Messaging.BrokeredMessage, sender As Microsoft.ServiceBus.Messaging.MessageSender, cancellationToken As CancellationToken) As Task

        Dim result As Boolean

        Tracing.VisioOffloadingServiceEventSource.Log.ProcessingMessage(message.MessageId)
        Tracing.VisioOffloadingServiceEventSource.Log.MessageDetails(message.MessageId, OutputPropertiesToMessageDetails(message.Properties))

        result = True

        Dim guid As String
        Dim targetFileSasUri As String
        Dim responsibilityTab As String
        Dim visioVersion As String
        Dim serverName As String
        Dim extension As String

        ' These property reads are outside the Try, so exceptions they raise are not caught by
        ' this method.
        guid = CType(message.Properties("guid"), String)
        targetFileSasUri = CType(message.Properties("targetFileSasUri"), String)
        responsibilityTab = CType(message.Properties("responsibilityTab"), String)
        visioVersion = CType(message.Properties("visioVersion"), String)
        serverName = CType(message.Properties("serverName"), String)
        extension = CType(message.Properties("extension"), String)

        Try
            Dim workingDirectory As String
            workingDirectory = Path.Combine(Path.GetTempPath(), guid)

            ' Stops a guid that would place the working folder outside the temp path.
            If Not IsPathWithinFolder(workingDirectory, Path.GetTempPath()) Then
                Throw New InvalidOperationException("Working directory resolves outside the temporary folder: " & guid)
            End If

            ' Case-sensitive, exact match: only "1" enables the flag; "0", "true" or Nothing all
            ' give False. The same flag drives both registry values below.
            Dim bUseResponsibilityTab = If(String.Compare(responsibilityTab, "1", False) = 0, True, False)

            Common.Helper.RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser,
                         "SOFTWARE\Renvarex\Process Navigator\Mapping Edition",
                         "Activity Additional Info Box",
                         bUseResponsibilityTab)

            Common.Helper.RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser,
                         "SOFTWARE\Renvarex\Process Navigator\Mapping Edition",
                         "ShowLevelAndID",
                         bUseResponsibilityTab)

            ' When no stencil is supplied, or its download fails, an empty path is still written,
            ' so a value left by an earlier job does not carry over.
            Dim stencilFile As String = ""
            If message.Properties.ContainsKey("stencilSasUri") Then
                Dim stencilSasUri As String = CType(message.Properties("stencilSasUri"), String)
                stencilFile = Await DownloadFile(stencilSasUri, workingDirectory, message, cancellationToken)
            End If

            Common.Helper.RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser,
                       "SOFTWARE\Renvarex\Process Navigator\Mapping Edition",
                       "Stencil File",
                       stencilFile)

            Dim matchingRulesFile As String = ""
            If message.Properties.ContainsKey("matchingRulesSasUri") Then
                Dim matchingRulesSasUri As String = CType(message.Properties("matchingRulesSasUri"), String)
                matchingRulesFile = Await DownloadFile(matchingRulesSasUri, workingDirectory, message, cancellationToken)
            End If

            Common.Helper.RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser,
                  "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Matching Rules File", matchingRulesFile)

            ' Both scope filters are cleared for every job.
            Common.Helper.RegistryInterface.WriteValue(
                Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                "SetScopeByExclude", String.Empty)

            Common.Helper.RegistryInterface.WriteValue(
                Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition",
                "SetScopeByInclude", String.Empty)

            ' Visio must not be running before the save; if a stale process survives, the job
            ' fails here and is retried later.
            result = Await KillVisio()

            If result Then
                Dim pathFilename As String
                pathFilename = Await DownloadFile(targetFileSasUri, workingDirectory, message, cancellationToken)

                result = Not String.IsNullOrEmpty(pathFilename)

                If result Then
                    ' The window XML with its page-id attribute is read before Visio rewrites the
                    ' file, so it can be written back after the save.
                    Dim updateStencilTask As Tuple(Of System.Xml.XmlDocument, System.Xml.XmlAttribute)

                    Using sourceStencilFile As FixStencilsFile = FixStencilsFile.CreateInstance(pathFilename)
                        updateStencilTask = sourceStencilFile.GetWindowsXmlDocumentWithPageIdAttribute()
                    End Using

                    ' The save runs on the thread pool so that this method can watch the Visio
                    ' process and keep the lock alive meanwhile.
                    Dim saveTask As Task = Task.Run(
                        Sub()
                            Tracing.VisioOffloadingServiceEventSource.Log.OpeningFileInVisio(pathFilename)
                            gProcessObjects.SaveUsingVisioNoProgressNoDialogs(pathFilename, False, False, False)
                        End Sub)

                    Dim visioProcess As System.Diagnostics.Process
                    ' Polls every five seconds until a VISIO process appears or the save finishes;
                    ' cancellation throws here and the outer catch treats it as failure.
                    Do
                        visioProcess = System.Diagnostics.Process.GetProcessesByName("VISIO").FirstOrDefault()
                        If visioProcess Is Nothing Then
                            Tracing.VisioOffloadingServiceEventSource.Log.WaitingForVisioProcess()
                            Await Task.Delay(TimeSpan.FromSeconds(5), cancellationToken)
                        Else
                            Tracing.VisioOffloadingServiceEventSource.Log.FoundVisioProcess(visioProcess.Id)
                        End If
                    Loop Until visioProcess IsNot Nothing OrElse saveTask.IsCompleted

                    If Not saveTask.IsCompleted Then
                        Dim isVisioBusy As Boolean
                        ' Samples Visio's CPU time five seconds apart, for example 00:00:12.5 then
                        ' 00:00:13.1 means busy, so the lock is renewed and sampling repeats.
                        ' Equal values mean idle and end the loop even if the save has not
                        ' returned.
                        Do
                            isVisioBusy = False
                            If Not visioProcess.HasExited Then
                                Dim cpuTimeBefore As TimeSpan = visioProcess.TotalProcessorTime

                                Await Task.Delay(TimeSpan.FromSeconds(5), cancellationToken)

                                If Not visioProcess.HasExited Then
                                    Dim cpuTimeAfter As TimeSpan = visioProcess.TotalProcessorTime
                                    isVisioBusy = cpuTimeBefore.CompareTo(cpuTimeAfter) <> 0

                                    Tracing.VisioOffloadingServiceEventSource.Log.VisioCPUTimeCheck(cpuTimeBefore.ToString(), cpuTimeAfter.ToString())

                                    If isVisioBusy And Not saveTask.IsCompleted Then
                                        Tracing.VisioOffloadingServiceEventSource.Log.RenewingMessageLock()
                                        Await message.RenewLockAsync()
                                    End If
                                End If
                            End If
                        Loop Until saveTask.IsCompleted OrElse Not isVisioBusy
                    End If

                    If saveTask.IsFaulted Then
                        Tracing.VisioOffloadingServiceEventSource.Log.Exception(saveTask.Exception.ToString())
                        result = False
                    Else
                        ' An unfinished save counts as failure, as happens when the loop above
                        ' stopped on an idle or exited Visio.
                        result = saveTask.IsCompleted
                    End If

                    If result Then
                        Using targetStencilFile As FixStencilsFile = FixStencilsFile.CreateInstance(pathFilename)
                            ' Writes the window section captured before the save back into the
                            ' saved file.
                            targetStencilFile.UpdateWindowsSection(updateStencilTask.Item1)
                        End Using

                        ' The result is uploaded to the same SAS URI it came from, replacing the
                        ' source file.
                        Dim targetCloudFile = New Microsoft.WindowsAzure.Storage.File.CloudFile(New Uri(targetFileSasUri))
                        Dim targetCloudFilename = targetCloudFile.Uri.GetLeftPart(System.UriPartial.Path)

                        Tracing.VisioOffloadingServiceEventSource.Log.UploadingFile(targetCloudFilename)

                        Dim uploadTask = targetCloudFile.UploadFromFileAsync(pathFilename, cancellationToken)

                        Do
                            ' Same five-second wait and lock renewal as in DownloadFile.
                            Task.WaitAny(uploadTask, Task.Delay(TimeSpan.FromSeconds(5), cancellationToken))

                            If uploadTask.IsCompleted Then
                                Exit Do
                            End If

                            Tracing.VisioOffloadingServiceEventSource.Log.RenewingMessageLock()
                            Await message.RenewLockAsync()
                        Loop

                        If uploadTask.IsFaulted Then
                            Tracing.VisioOffloadingServiceEventSource.Log.Exception(uploadTask.Exception.ToString())
                            result = False
                        ElseIf uploadTask.Status = TaskStatus.RanToCompletion Then
                            Tracing.VisioOffloadingServiceEventSource.Log.UploadedFile(targetCloudFilename)
                        Else
                            ' Reached when the upload was cancelled.
                            result = False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Tracing.VisioOffloadingServiceEventSource.Log.Exception(ex.ToString())
            result = False
        End Try

        ' The reply is sent before the message is completed. A failed send is logged and the
        ' message is abandoned so it can be delivered again.
        If result Then
            ' The reply carries the job's guid and serverName back to the requester with status
            ' success; no reply is sent on failure.
            Dim successMessage As New Microsoft.ServiceBus.Messaging.BrokeredMessage()
            successMessage.Properties.Add("guid", guid)
            successMessage.Properties.Add("serverName", serverName)
            successMessage.Properties.Add("status", "success")

            Dim replySent As Boolean = False
            Try
                Await sender.SendAsync(successMessage)
                replySent = True

                Tracing.VisioOffloadingServiceEventSource.Log.ResponseSent(successMessage.MessageId, OutputPropertiesToMessageDetails(successMessage.Properties))
            Catch ex As Exception
                Tracing.VisioOffloadingServiceEventSource.Log.Exception(ex.ToString())
            End Try

            ' Visio is closed in both outcomes before the message is settled.
            Await KillVisio()
            If replySent Then
                Await message.CompleteAsync()
                Tracing.VisioOffloadingServiceEventSource.Log.MessageCompleted(message.MessageId)
            Else
                Await message.AbandonAsync()
                Tracing.VisioOffloadingServiceEventSource.Log.MessageAbandoned(message.MessageId)
            End If
        Else
            Await KillVisio()
            Await message.AbandonAsync()
            Tracing.VisioOffloadingServiceEventSource.Log.MessageAbandoned(message.MessageId)
        End If

        ' Runs after either outcome, removing all files downloaded for this job.
        DeleteWorkingDirectory(guid)
    End Function

End Class
