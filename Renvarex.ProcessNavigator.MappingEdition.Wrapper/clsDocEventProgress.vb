' Forwards progress reporting for one Visio document to a single progress display object created
' in the constructor. Callers raise begin, increment, message, exception and end notifications,
' each passed through unchanged. Dispose terminates the display and releases it, so no other call
' may follow it.
Option Explicit On

<System.Runtime.InteropServices.ComVisible(False)>
Friend Class clsDocEventProgress
    Implements IDisposable

    ''' <summary>
    ''' Created once per instance and set to Nothing by Dispose; every Raise method dereferences it.
    ''' </summary>
    Private mobjProgressDisplay As MappingEdition.Progress.trInterface

    Friend Sub New(ByRef docObj As Microsoft.Office.Interop.Visio.Document)
        mobjProgressDisplay = New MappingEdition.Progress.trInterface(docObj)
    End Sub

    Friend Sub Dispose()

        'Terminate the progress display
        mobjProgressDisplay.TerminateProgress()
        ' Cleared after termination, so calling Dispose again, or any Raise method afterwards,
        ' throws NullReferenceException.
        mobjProgressDisplay = Nothing

    End Sub

    Friend Sub RaiseProgressDisplayMessage(ByVal strInformation As String)

        'Raise the display event
        mobjProgressDisplay.ProgressDisplayMessage(strInformation)

    End Sub

    Friend Sub RaiseProgressException(ByVal strInformation As String, ByVal eException As System.Exception)

        'Raise the display event
        mobjProgressDisplay.ProgressException(strInformation, eException)

    End Sub

    Friend Sub RaiseProgressExceptionFromString(ByVal strInformation As String, ByVal strException As String)

        'Raise the display event
        mobjProgressDisplay.ProgressExceptionFromString(strInformation, strException)

    End Sub

    ''' <summary>
    ''' The total and cancel flag go to the display unchanged; this class keeps no count of
    ''' increments.
    ''' </summary>
    Friend Sub RaiseProgressBegin(ByVal strInformation As String, ByVal intTotal As Integer, ByVal blnEnableCancel As Boolean)

        'Raise the event
        mobjProgressDisplay.ProgressBegin(strInformation, intTotal, blnEnableCancel)

    End Sub

    Friend Sub RaiseProgressIncrement(ByVal strInformation As String)

        'Raise the display event
        mobjProgressDisplay.ProgressIncrement(strInformation)

    End Sub

    Friend Sub RaiseProgressCancel(ByVal strInformation As String)

    End Sub

    Friend Sub RaiseProgressEnd(ByVal strInformation As String)

        'Raise the display event
        mobjProgressDisplay.ProgressEnd(strInformation)

    End Sub

    ''' <summary>
    ''' Lets Using blocks and IDisposable callers reach the Friend Dispose above.
    ''' </summary>
    Private Sub IDisposable_Dispose() Implements System.IDisposable.Dispose
        Me.Dispose()
    End Sub
End Class
