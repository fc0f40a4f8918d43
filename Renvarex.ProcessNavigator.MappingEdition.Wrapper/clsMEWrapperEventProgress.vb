' Relays progress events from up to four HelperEventProgress sources to every document-level
' clsDocEventProgress held in a collection keyed by upper-cased document full name. Each source
' event lands in an EventRaise handler, which drops the extra arguments and calls the matching
' Raise routine, which then loops over all registered documents. Documents join through
' AddDocEventProgress and leave through DeleteDocEventProgress. The forms, properties and
' drill-down sources are attached by the Initialise routines and detached by the Terminate
' routines. Audit packets go to the audit trail file, not to the documents.
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.ProcessNavigator.MappingEdition.Forms
Imports Renvarex.ProcessNavigator.MappingEdition.Progress

<Runtime.InteropServices.ComVisible(False)> _
Friend Class clsMEWrapperEventProgress
    Implements IDisposable

#Region " ProcessObjects HelperEventProgress"

    ''' <summary>
    ''' Hooked to whatever gProcessModel.EventProgress holds when this object is constructed, so a
    ''' later replacement of that object on gProcessModel is not followed.
    ''' </summary>
    Private WithEvents mobjProcessObjectsEventProgress As HelperEventProgress = gProcessModel.EventProgress

#End Region
#Region " MEForms HelperEventProgress"

    ''' <summary>
    ''' Stays Nothing, and so raises nothing here, until InitialiseMEFormsEvents supplies a source;
    ''' the same holds for the properties and drill-down fields below.
    ''' </summary>
    Private WithEvents mobjMEFormsEventProgress As HelperEventProgress

#End Region
#Region " MEProperties HelperEventProgress"

    Private WithEvents mobjMEPropertiesEventProgress As HelperEventProgress

#End Region
#Region " MEDrillDown HelperEventProgress"

    Private WithEvents mobjMEDrillDownEventProgress As HelperEventProgress

#End Region

    ''' <summary>
    ''' Maps each upper-cased document full name to the clsDocEventProgress that owns that
    ''' document's progress display; every Raise routine fans out over all entries.
    ''' </summary>
    Private mcolDocEventProgress As New Encyclopaedia

#Region " Raise Event Helper Routines "

    ''' <summary>
    ''' With no documents registered, the loop does not run and the message is silently dropped; the
    ''' other fan-out routines behave the same way.
    ''' </summary>
    Friend Sub RaiseProgressDisplayMessage(ByVal strInformation As String)
        Dim objDocEventProgress As clsDocEventProgress
        For Each objDocEventProgress In mcolDocEventProgress
            objDocEventProgress.RaiseProgressDisplayMessage(strInformation)
        Next
    End Sub
    Friend Sub RaiseAddAuditPacket( _
      ByVal strSourceFile As String, _
      ByVal strSourcePage As String, _
      ByVal strSourceObjectName As String, _
      ByVal strSourceObjectType As String, _
      ByVal strDescription As String, _
      ByVal enumEventType As ProcessNavigatorConstants.enumAuditEventType _
      )

        ' Only the current Windows user name is added to the caller's values before formatting; no
        ' registered document is involved in auditing.
        Dim strUserName As String = Nothing
        strUserName = System.Windows.Forms.SystemInformation.UserName
        Dim strPacket As String
        strPacket = FileSupport.FormatAuditPacket( _
            strUserName, _
            strSourceFile, _
            strSourcePage, _
            strSourceObjectName, _
            strSourceObjectType, _
            strDescription, _
            enumEventType)
        FileSupport.OutputToAuditTrail(strPacket)

    End Sub
    Friend Sub RaiseProgressException(ByVal strInformation As String, ByVal eException As Exception)
        Dim objDocEventProgress As clsDocEventProgress
        For Each objDocEventProgress In mcolDocEventProgress
            objDocEventProgress.RaiseProgressException(strInformation, eException)
        Next
    End Sub
    Friend Sub RaiseProgressExceptionFromString(ByVal strInformation As String, ByVal strException As String)
        Dim objDocEventProgress As clsDocEventProgress
        For Each objDocEventProgress In mcolDocEventProgress
            objDocEventProgress.RaiseProgressExceptionFromString(strInformation, strException)
        Next
    End Sub
    Friend Sub RaiseProgressBegin(ByVal strInformation As String, ByVal intTotal As Integer, ByVal blnEnableCancel As Boolean)
        Dim objDocEventProgress As clsDocEventProgress
        For Each objDocEventProgress In mcolDocEventProgress
            objDocEventProgress.RaiseProgressBegin(strInformation, intTotal, blnEnableCancel)
        Next
    End Sub
    Friend Sub RaiseProgressIncrement(ByVal strInformation As String)
        Dim objDocEventProgress As clsDocEventProgress
        For Each objDocEventProgress In mcolDocEventProgress
            objDocEventProgress.RaiseProgressIncrement(strInformation)
        Next
    End Sub
    Friend Sub RaiseProgressCancel(ByVal strInformation As String)
        Dim objDocEventProgress As clsDocEventProgress
        For Each objDocEventProgress In mcolDocEventProgress
            objDocEventProgress.RaiseProgressCancel(strInformation)
        Next
    End Sub
    Friend Sub RaiseProgressEnd(ByVal strInformation As String)
        Dim objDocEventProgress As clsDocEventProgress
        For Each objDocEventProgress In mcolDocEventProgress
            objDocEventProgress.RaiseProgressEnd(strInformation)
        Next
    End Sub

#End Region
#Region " Original Event Handler Routines "

    ''' <summary>
    ''' Handles ProgressBegin from all four sources; enumMessageStrength is not passed on, so every
    ''' document receives only text, total and the cancel flag.
    ''' </summary>
    Friend Sub EventRaiseProgressBegin(ByVal strInformation As String, ByVal intTotal As Integer, ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus, ByVal blnEnableCancel As Boolean) _
        Handles mobjProcessObjectsEventProgress.ProgressBegin, mobjMEFormsEventProgress.ProgressBegin, mobjMEPropertiesEventProgress.ProgressBegin, mobjMEDrillDownEventProgress.ProgressBegin
        RaiseProgressBegin(strInformation, intTotal, blnEnableCancel)
    End Sub
    ''' <summary>
    ''' blnForceEnd and enumMessageStrength are discarded, so a forced end reaches the documents the
    ''' same way as a normal one.
    ''' </summary>
    Friend Sub EventRaiseProgressEnd(ByVal strInformation As String, ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus, ByVal blnForceEnd As Boolean) _
        Handles mobjProcessObjectsEventProgress.ProgressEnd, mobjMEFormsEventProgress.ProgressEnd, mobjMEPropertiesEventProgress.ProgressEnd, mobjMEDrillDownEventProgress.ProgressEnd
        RaiseProgressEnd(strInformation)
    End Sub
    ''' <summary>
    ''' strObject and enumMessageStrength are not forwarded; only the information text reaches the
    ''' documents.
    ''' </summary>
    Friend Sub EventRaiseProgressIncrement(ByVal strInformation As String, ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus, ByVal strObject As String) _
        Handles mobjProcessObjectsEventProgress.ProgressIncrement, mobjMEFormsEventProgress.ProgressIncrement, mobjMEPropertiesEventProgress.ProgressIncrement, mobjMEDrillDownEventProgress.ProgressIncrement
        RaiseProgressIncrement(strInformation)
    End Sub
    Friend Sub EventRaiseProgressException(ByVal strInformation As String, ByVal eException As Exception) _
        Handles mobjProcessObjectsEventProgress.ProgressException, mobjMEFormsEventProgress.ProgressException, mobjMEPropertiesEventProgress.ProgressException, mobjMEDrillDownEventProgress.ProgressException
        RaiseProgressException(strInformation, eException)
    End Sub
    Friend Sub EventRaiseDisplayProgressMessage(ByVal strInformation As String, ByVal enumMessageStrength As ProcessNavigatorConstants.MessageStatus) _
        Handles mobjProcessObjectsEventProgress.ProgressDisplayMessage, mobjMEFormsEventProgress.ProgressDisplayMessage, mobjMEPropertiesEventProgress.ProgressDisplayMessage, mobjMEDrillDownEventProgress.ProgressDisplayMessage
        RaiseProgressDisplayMessage(strInformation)
    End Sub
    Friend Sub EventRaiseProgressExceptionFromString(ByVal strInformation As String, ByVal strException As String) _
        Handles mobjProcessObjectsEventProgress.ProgressExceptionFromString, mobjMEFormsEventProgress.ProgressExceptionFromString, mobjMEPropertiesEventProgress.ProgressExceptionFromString, mobjMEDrillDownEventProgress.ProgressExceptionFromString
        RaiseProgressExceptionFromString(strInformation, strException)
    End Sub

#End Region
#Region " Event Progress Handlers"

    ''' <summary>
    ''' Assigning a WithEvents field detaches its handlers from any previous source and attaches
    ''' them to the new one, so calling this again swaps sources rather than doubling the events.
    ''' </summary>
    Friend Sub InitialiseMEFormsEvents(ByVal objEventProgress As HelperEventProgress)
        mobjMEFormsEventProgress = objEventProgress
    End Sub
    Friend Sub InitialiseMEPropertiesEvents(ByVal objEventProgress As HelperEventProgress)
        mobjMEPropertiesEventProgress = objEventProgress
    End Sub
    Friend Sub InitialiseMEDrillDownEvents(ByVal objEventProgress As HelperEventProgress)
        mobjMEDrillDownEventProgress = objEventProgress
    End Sub
    ''' <summary>
    ''' Setting the field to Nothing detaches the Handles clauses, so this source's events stop
    ''' reaching the documents.
    ''' </summary>
    Friend Sub TerminateMEFormsEvents()
        mobjMEFormsEventProgress = Nothing
    End Sub
    Friend Sub TerminateMEPropertiesEvents()
        mobjMEPropertiesEventProgress = Nothing
    End Sub
    Friend Sub TerminateMEDrillDownEvents()
        mobjMEDrillDownEventProgress = Nothing
    End Sub

#End Region
#Region " Initialise and Terminate"

#Region "IDisposable Error Code "

    Friend Sub Dispose() Implements IDisposable.Dispose
        Dim objDocEventProgress As clsDocEventProgress

        ' Clearing this field detaches the process-model handlers. The forms, properties and
        ' drill-down sources are detached only by their Terminate routines.
        mobjProcessObjectsEventProgress = Nothing
        ' Each document wrapper is disposed, but the entries stay in mcolDocEventProgress.
        For Each objDocEventProgress In mcolDocEventProgress
            objDocEventProgress.Dispose()
        Next
    End Sub

#End Region

#End Region

    Friend Sub AddDocEventProgress(ByVal docObj As Document)
        Dim objDocEventProgress As New clsDocEventProgress(docObj)
        ' The key is the upper-cased full name, for example Plan.vsd is stored as PLAN.VSD, so
        ' that DeleteDocEventProgress can match regardless of case.
        mcolDocEventProgress.Add(objDocEventProgress, UCase(docObj.FullName))
    End Sub

    Friend Sub DeleteDocEventProgress(ByVal strFileName As String)
        ' Upper-casing with the same rule as AddDocEventProgress lets a request for plan.vsd find
        ' the entry stored as PLAN.VSD.
        strFileName = UCase(strFileName)
        ' An unregistered name is ignored, so calling this for a document that was never added
        ' does nothing.
        If mcolDocEventProgress.Contains(strFileName) Then
            Dim objDocEventProgress As clsDocEventProgress
            objDocEventProgress = mcolDocEventProgress.Item(strFileName)
            ' The wrapper is disposed before its entry is removed, because once it is removed from
            ' the collection this routine no longer has a reference to it.
            objDocEventProgress.Dispose()
            objDocEventProgress = Nothing
            mcolDocEventProgress.Remove(strFileName)
        End If
    End Sub

End Class
