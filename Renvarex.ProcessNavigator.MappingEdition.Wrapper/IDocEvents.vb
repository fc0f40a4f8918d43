Option Explicit On 
Option Strict On

''' <summary>The docObj_PageChanged and docObj_QueryCancelPageDelete events
''' are raised after the corresponding Visio event handlers in
''' clsDocEventSinkBase</summary>
''' <remarks>Because the IEventSink interface is defined for this class
''' and all child classes, to prevent ambiguity errors at compile time
''' all classes should implement both IEventSink and IDocEvents</remarks>
Friend Interface IDocEvents

    ''' <summary>
    ''' Raised after the base Visio handler. pagObj_PageAdded in the planning-chart sink also calls
    ''' it directly.
    ''' </summary>
    Sub docObj_PageChanged(ByVal Page As Microsoft.Office.Interop.Visio.Page)
    ''' <summary>
    ''' Following Visio's QueryCancel events, returning True asks Visio to cancel the page deletion.
    ''' </summary>
    Function docObj_QueryCancelPageDelete(ByVal Page As Microsoft.Office.Interop.Visio.Page) As Boolean

End Interface
