Option Explicit On

Partial Public Class clsAppEventSink

    ''' <summary>
    ''' The COM events interface of this class (EventsId). Its one event, AppWindowsChanged, is
    ''' declared on IclsAppEventSink.
    ''' </summary>
    <System.Runtime.InteropServices.Guid(clsAppEventSink.EventsId)>
    <System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)>
    Public Interface IclsAppEventSinkEvents

    End Interface

End Class
