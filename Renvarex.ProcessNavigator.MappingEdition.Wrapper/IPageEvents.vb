Option Explicit On 
Option Strict On

''' <summary>Marks a sink that handles the page events (shape added and deleted, cell changed,
''' connections added and deleted) that clsDocEventSinkBase passes on from VisEventProc.</summary>
Friend Interface IPageEvents

End Interface
