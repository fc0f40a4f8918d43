' Declares a COM interface with a fixed GUID and dispatch IDs 1 to 3: VisEventProc receives an
' event's code, source object, event ID, sequence number, subject and extra data, all by
' reference; Initialise takes a Visio document; Delete takes no arguments.
Option Explicit On 
Option Strict On

Imports Microsoft.Office.Interop

<System.Runtime.InteropServices.Guid("815E5AE2-F301-4DA3-8621-7D4E384F8C6B")> _
  Public Interface IEventSink

    <System.Runtime.InteropServices.DispId(1)> _
    Function VisEventProc(ByRef eventCode As Integer, _
                          ByRef sourceObj As Object, _
                          ByRef eventID As Integer, _
                          ByRef seqNum As Integer, _
                          ByRef subjectObj As Object, _
                          ByRef moreInfo As Object) As Object

    <System.Runtime.InteropServices.DispId(2)> _
    Sub Initialise(ByRef docObj As Visio.Document)

    <System.Runtime.InteropServices.DispId(3)> _
    Sub Delete()

End Interface
