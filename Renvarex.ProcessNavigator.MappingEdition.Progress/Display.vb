Imports Microsoft.Office.Interop
Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' The progress display of one Visio document: every IProgress call is shown in a frmProgress
''' window titled with the document's name. The window is made on the first message and closed by
''' TerminateProgress.
''' </summary>
Friend Class Display
    Implements IProgress

    Private mstrDocumentName As String
    Private mfrmProgress As frmProgress
    Private mintTotal As Integer
    Private mintCurrent As Integer

    Friend Sub New(ByRef docObj As Visio.Document)
        mstrDocumentName = docObj.Name
    End Sub

    ''' <summary>
    ''' Shows the window, making it again if it was closed by the user, unless Mapping Options'
    ''' Show Progress is off.
    ''' </summary>
    Private Function ProgressForm() As frmProgress
        If mfrmProgress Is Nothing OrElse mfrmProgress.IsDisposed Then
            mfrmProgress = New frmProgress
            mfrmProgress.Text = "Process Navigator Progress - " & mstrDocumentName
        End If
        If Not mfrmProgress.Visible AndAlso CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, ProcessNavigatorConstants.c_gstrPOGeneralKey, _
            ProcessNavigatorConstants.c_strShowProgressKey, ProcessNavigatorConstants.c_blnShowProgressDefault)) Then mfrmProgress.Show()
        Return mfrmProgress
    End Function

    Private Sub AddInformation(strInformation As String)
        If String.IsNullOrEmpty(strInformation) Then Exit Sub
        With ProgressForm().rtxtInformation
            .AppendText(Format(Now, "HH:mm:ss") & " " & strInformation & vbCrLf)
            .Update()
        End With
    End Sub

    Private Sub AddException(strInformation As String, strException As String)
        AddInformation(strInformation)
        With ProgressForm().rtxtException
            .AppendText(strInformation & vbCrLf & strException & vbCrLf & vbCrLf)
            .Update()
        End With
    End Sub

    Sub ProgressDisplayMessage(strInformation As String) Implements IProgress.ProgressDisplayMessage
        AddInformation(strInformation)
    End Sub

    Sub ProgressException(strInformation As String, eException As System.Exception) Implements IProgress.ProgressException
        AddException(strInformation, eException.Message)
    End Sub

    Sub ProgressExceptionFromString(strInformation As String, strException As String) Implements IProgress.ProgressExceptionFromString
        AddException(strInformation, strException)
    End Sub

    Sub TerminateProgress() Implements IProgress.TerminateProgress
        If mfrmProgress IsNot Nothing Then
            mfrmProgress.Close()
            mfrmProgress.Dispose()
            mfrmProgress = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The caption shows the step count; the cancel flag has no button to act on in this window.
    ''' </summary>
    Sub ProgressBegin(strInformation As String, intTotal As Integer, blnEnableCancel As Boolean) Implements IProgress.ProgressBegin
        mintTotal = intTotal
        mintCurrent = 0
        ProgressForm().txtProgressCaption.Text = strInformation
        AddInformation(strInformation)
    End Sub

    Sub ProgressEnd(strInformation As String) Implements IProgress.ProgressEnd
        ProgressForm().txtProgressCaption.Text = "Progress"
        AddInformation(strInformation)
    End Sub

    Sub ProgressIncrement(strInformation As String) Implements IProgress.ProgressIncrement
        mintCurrent += 1
        ProgressForm().txtProgressCaption.Text = "Processing " & CStr(Math.Min(mintCurrent, mintTotal)) & " of " & mintTotal
        AddInformation(strInformation)
    End Sub

End Class
