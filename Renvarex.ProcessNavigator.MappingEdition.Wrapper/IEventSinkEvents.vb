Option Explicit On 
Option Strict On

''' <summary>Marks a sink whose events are raised to Visio through VisEventProc.</summary>
Friend Interface IEventSinkEvents

End Interface
