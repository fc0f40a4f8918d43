' Wraps progress reporting in a public class that forwards every IProgress call, with the same
' arguments, to a Display object built for one Visio document. Callers use trInterface, while the
' interface and the object it wraps stay behind it. Each method passes its call on directly with
' no checks, so call order and the handling of null or bad input are left to Display.
Imports Microsoft.Office.Interop

Public Class trInterface
    Implements Renvarex.ProcessNavigator.MappingEdition.Progress.IProgress
    ''' <summary>
    ''' Typed as the interface so the wrapper uses only IProgress members; it is assigned only in
    ''' the constructor and never replaced.
    ''' </summary>
    Private mobjProgressObject As Renvarex.ProcessNavigator.MappingEdition.Progress.IProgress
    Private WithEvents mwinAnchorWindow As Visio.Window

    Public Sub New(ByRef docObj As Visio.Document)
        ' docObj goes straight to Display; ByRef changes nothing here because the parameter is
        ' never reassigned.
        mobjProgressObject = New Renvarex.ProcessNavigator.MappingEdition.Progress.Display(docObj)
    End Sub
    Sub ProgressDisplayMessage(strInformation As String) Implements IProgress.ProgressDisplayMessage
        mobjProgressObject.ProgressDisplayMessage(strInformation)
    End Sub
    Sub ProgressException(strInformation As String, eException As System.Exception) Implements IProgress.ProgressException
        mobjProgressObject.ProgressException(strInformation, eException)
    End Sub
    Sub ProgressExceptionFromString(strInformation As String, strException As String) Implements IProgress.ProgressExceptionFromString
        mobjProgressObject.ProgressExceptionFromString(strInformation, strException)
    End Sub

    Public Sub TerminateProgress() Implements Renvarex.ProcessNavigator.MappingEdition.Progress.IProgress.TerminateProgress
        mobjProgressObject.TerminateProgress()
    End Sub

    Public Sub ProgressBegin(strInformation As String, intTotal As Integer, blnEnableCancel As Boolean) Implements Renvarex.ProcessNavigator.MappingEdition.Progress.IProgress.ProgressBegin
        mobjProgressObject.ProgressBegin(strInformation, intTotal, blnEnableCancel)
    End Sub

    Public Sub ProgressEnd(strInformation As String) Implements Renvarex.ProcessNavigator.MappingEdition.Progress.IProgress.ProgressEnd
        mobjProgressObject.ProgressEnd(strInformation)
    End Sub

    Public Sub ProgressIncrement(strInformation As String) Implements Renvarex.ProcessNavigator.MappingEdition.Progress.IProgress.ProgressIncrement
        mobjProgressObject.ProgressIncrement(strInformation)
    End Sub

End Class

''' <summary>
''' Friend, so code outside the assembly reaches these operations only through a public implementer
''' such as trInterface.
''' </summary>
Friend Interface IProgress
    Sub ProgressDisplayMessage(strInformation As String)
    Sub ProgressException(strInformation As String, eException As System.Exception)
    Sub ProgressExceptionFromString(strInformation As String, strException As String)
    Sub TerminateProgress()
    Sub ProgressBegin(strInformation As String, intTotal As Integer, blnEnableCancel As Boolean)
    Sub ProgressEnd(strInformation As String)
    Sub ProgressIncrement(strInformation As String)
End Interface
