Option Strict On
Option Explicit On

''' <summary>
''' The progress and message hub. Work raises progress, messages and exceptions here; the owner of
''' the progress window and the logs handles the events. Each message carries a MessageStatus
''' (logging strength) that the handlers compare with the configured "Logging Strength".
''' </summary>
Public Class HelperEventProgress

    Private mblnCancelled As Boolean

#Region " Events "

    Public Event ProgressBegin(ByVal strInformation As String, ByVal intTotal As Integer, ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus, ByVal blnEnableCancel As Boolean)
    Public Event ProgressIncrement(ByVal strInformation As String, ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus, ByVal strObject As String)
    Public Event ProgressStepIncrement(ByVal strInformation As String, ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus, ByVal intStepSize As Integer)
    Public Event ProgressEnd(ByVal strInformation As String, ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus, ByVal blnForceEnd As Boolean)
    Public Event ProgressCancel(ByVal strInformation As String)
    Public Event ProgressDisplayMessage(ByVal strInformation As String, ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus)
    Public Event ProgressException(ByVal strInformation As String, ByVal eException As Exception)
    Public Event ProgressExceptionFromString(ByVal strInformation As String, ByVal strException As String)
    Public Event AddAuditPacket(ByVal strUser As String, ByVal strSourceFile As String, ByVal strSourcePage As String, ByVal strSourceObjectName As String, ByVal strSourceObjectType As String, ByVal strDescription As String, ByVal enumEventType As ProcessNavigatorConstants.enumAuditEventType)

#End Region

#Region " Raise Event Helper Routines "

    Public Sub RaiseProgressBegin(ByVal strInformation As String, ByVal intTotal As Integer, Optional ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus = ProcessNavigatorConstants.MessageStatus.trMedium, Optional ByVal blnEnableCancel As Boolean = False)
        RaiseEvent ProgressBegin(strInformation, intTotal, enumMessageStrength, blnEnableCancel)
    End Sub

    Public Sub RaiseProgressIncrement(ByVal strInformation As String, Optional ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus = ProcessNavigatorConstants.MessageStatus.trMedium, Optional ByVal strObject As String = Nothing)
        RaiseEvent ProgressIncrement(strInformation, enumMessageStrength, strObject)
    End Sub

    ''' <summary>
    ''' Moves the progress on by intSteps items at once.
    ''' </summary>
    Public Sub RaiseProgressMultiIncrement(ByVal strInformation As String, ByVal intSteps As Integer)
        RaiseEvent ProgressStepIncrement(strInformation, ProcessNavigatorConstants.MessageStatus.trMedium, intSteps)
    End Sub

    Public Sub RaiseProgressEnd(ByVal strInformation As String, Optional ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus = ProcessNavigatorConstants.MessageStatus.trMedium, Optional ByVal blnForceEnd As Boolean = False)
        RaiseEvent ProgressEnd(strInformation, enumMessageStrength, blnForceEnd)
    End Sub

    Public Sub RaiseProgressCancel(ByVal strInformation As String)
        RaiseEvent ProgressCancel(strInformation)
    End Sub

    Public Sub RaiseDisplayProgressMessage(ByVal strInformation As String, Optional ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus = ProcessNavigatorConstants.MessageStatus.trMedium)
        RaiseEvent ProgressDisplayMessage(strInformation, enumMessageStrength)
    End Sub

    ''' <summary>
    ''' An exception the code did not expect: the handlers log it with its stack.
    ''' </summary>
    Public Sub RaiseUnanticipatedException(ByVal strInformation As String, ByVal eException As Exception)
        RaiseEvent ProgressException(strInformation, eException)
    End Sub

    ''' <summary>
    ''' A failure the code foresaw, described in words rather than by an exception object.
    ''' </summary>
    Public Sub RaiseAnticipatedExceptionFromString(ByVal strInformation As String, ByVal strException As String)
        RaiseEvent ProgressExceptionFromString(strInformation, strException)
    End Sub

    ''' <summary>
    ''' Every report reaches the progress display and log at trLow strength. A dialog is shown as
    ''' well only in a normal interactive run (never in task or service runs) and not for
    ''' trProgressWindowOnly;
    ''' warnings and errors (trException) get the exclamation icon.
    ''' </summary>
    Public Sub ReportEvent(ByVal strMessage As String, Optional ByVal intMessageType As ProcessNavigatorConstants.enumMessageType = ProcessNavigatorConstants.enumMessageType.trMessage)
        RaiseEvent ProgressDisplayMessage(strMessage, ProcessNavigatorConstants.MessageStatus.trLow)
        If intMessageType <> ProcessNavigatorConstants.enumMessageType.trProgressWindowOnly AndAlso
           ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trNormal Then
            If intMessageType = ProcessNavigatorConstants.enumMessageType.trException Then
                MsgBox(strMessage, MsgBoxStyle.Exclamation)
            Else
                MsgBox(strMessage, MsgBoxStyle.Information)
            End If
        End If
    End Sub

#End Region

#Region " Cancel "

    ''' <summary>
    ''' Set by the Cancel button; long runs poll Cancelled and stop at the next item.
    ''' </summary>
    Public Sub CancelRequested()
        mblnCancelled = True
    End Sub

    ''' <summary>
    ''' Called once a run has stopped (or ended), so the next run starts uncancelled.
    ''' </summary>
    Public Sub CancelCompleted()
        mblnCancelled = False
    End Sub

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return mblnCancelled
        End Get
    End Property

#End Region

End Class
