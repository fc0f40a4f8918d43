''' <summary>
''' Keeps the info/exception splitter at the same fraction of the panel width when the form is
''' resized, with a default of 0.5. Each resize stamps the time and restarts a 500 ms auto-reset
''' timer, which runs on the form's thread. A tick whose signal time is later than that stamp
''' reapplies the split as width times the fraction. The resizing flag stops SplitterMoved from
''' overwriting the fraction during that update, while a user drag stores position divided by width,
''' skipped at zero width. Example: a width of 400 with a drag to 100 stores 0.25, and a resize to
''' 800 puts the splitter at 200.
''' </summary>
Friend Class frmProgress
    Dim msglInfoExceptionSplit As Single
    Dim mblnIsInitialising As Boolean
    Dim mblnIsResizing As Boolean
    Dim callbackTimer As New System.Timers.Timer
    Dim dateLastCalled As Date
    Friend Sub New()
        MyBase.New()
        IsInitialising = True
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        IsInitialising = False
        msglInfoExceptionSplit = 0.5

        callbackTimer.Interval = 500
        callbackTimer.SynchronizingObject = Me
        callbackTimer.AutoReset = True
        AddHandler callbackTimer.Elapsed, AddressOf CallbackTimer_Elapsed

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub frmProgress_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        If Not IsInitialising Then
            If callbackTimer.Enabled Then callbackTimer.Stop()
            dateLastCalled = Now()
            callbackTimer.Start()
        End If
    End Sub
    Private Sub CallbackTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)
        If DateTime.Compare(e.SignalTime, dateLastCalled) > 0 Then
            ResizeDelayed()
        End If
    End Sub
    Private Sub ResizeDelayed()
        Me.mblnIsResizing = True
        SetInfoExceptionSplit()
        Me.mblnIsResizing = False
    End Sub
    Friend Sub SetInfoExceptionSplit()
        'Maintain the split position
        splInfoException.SplitPosition = pnlProgressTextWindows.Width * msglInfoExceptionSplit
    End Sub

    Private Sub splInfoException_SplitterMoved(sender As System.Object, e As System.Windows.Forms.SplitterEventArgs) Handles splInfoException.SplitterMoved
        'Saves the split position if resizing has not caused the SplitterMoved event to occur
        If Not Me.mblnIsResizing Then
            If pnlProgressTextWindows.Width > 0 Then
                msglInfoExceptionSplit = splInfoException.SplitPosition / pnlProgressTextWindows.Width
            End If
        End If
    End Sub

    Private Property IsInitialising As Boolean
        Get
            Return mblnIsInitialising
        End Get
        Set(value As Boolean)
            mblnIsInitialising = value
        End Set
    End Property
End Class
