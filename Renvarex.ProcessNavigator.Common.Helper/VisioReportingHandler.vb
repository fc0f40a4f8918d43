#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Imports "

Imports Microsoft.Office.Interop
Imports VisioApp = Microsoft.Office.Interop.Visio.Application

#End Region

''' <summary>
''' The GUIDs on the class and its two interfaces are repeated as ClassId, InterfaceId and
''' EventsId below. Each pair must stay identical, and changing them alters the identity that
''' COM clients bind to.
''' </summary>
<Runtime.InteropServices.ComVisible(True)>
<Runtime.InteropServices.Guid("483AF06E-1BCF-4a3f-8687-460FCDAA286D")>
Public Class VisioReportingHandler
    Implements IVisioReportingHandler, IVisioReportingHandlerEvents

#Region " IVisioReportingHandler Declarations and Interface "

    <Runtime.InteropServices.Guid("6EA60480-8A2E-4963-A320-2186A22B8DDA")>
    Public Interface IVisioReportingHandler

        ''' <summary>
        ''' Late-bound COM callers use these DISPIDs. Renumbering breaks existing callers.
        ''' </summary>
        <System.Runtime.InteropServices.DispIdAttribute(1)>
        Function VisEventProc(ByRef eventCode As Integer, ByRef sourceObj As Object, ByRef eventID As Integer, ByRef seqNum As Integer, ByRef subjectObj As Object, ByRef moreInfo As Object) As Object

        <System.Runtime.InteropServices.DispIdAttribute(2)>
        Sub Dispose()

    End Interface

#End Region

#Region " IVisioReportingHandlerEvents Declarations and Interface "

    <Runtime.InteropServices.Guid("FA1B4DF4-E5D9-454d-AE71-B38B3E0D2EEE")>
    Public Interface IVisioReportingHandlerEvents

        ''' <summary>
        ''' DISPIDs 1 to 4 identify the events to COM sinks and must stay fixed.
        ''' </summary>
        <System.Runtime.InteropServices.DispIdAttribute(1)>
        Event Display(ByVal Text As String)

        <System.Runtime.InteropServices.DispIdAttribute(2)>
        Event DisplayException(ByVal strInformation As String, ByVal Exception As Exception)

        <System.Runtime.InteropServices.DispIdAttribute(3)>
        Event DisplayExceptionAsStrings(ByVal strInformation As String, ByVal strExceptionMessage As String, ByVal strExceptionToString As String, ByVal strInnerExceptionToString As String)

        <System.Runtime.InteropServices.DispIdAttribute(4)>
        Event DisplayExceptionFromString(ByVal strInformation As String, ByVal strException As String)

    End Interface

#End Region

#Region " Constants "

    Public Const ClassId As String = "483AF06E-1BCF-4a3f-8687-460FCDAA286D"
    Public Const InterfaceId As String = "6EA60480-8A2E-4963-A320-2186A22B8DDA"
    Public Const EventsId As String = "FA1B4DF4-E5D9-454d-AE71-B38B3E0D2EEE"

#End Region

#Region " Member Variables "

    ''' <summary>
    ''' Holds every Visio.Event this object registered, so Dispose can delete exactly those.
    ''' </summary>
    Private mcolMyEvents As Collection

#End Region

#Region " Events "

    Public Event Display(ByVal Text As String) Implements IVisioReportingHandlerEvents.Display

    Public Event DisplayException(ByVal strInformation As String, ByVal Exception As Exception) Implements IVisioReportingHandlerEvents.DisplayException

    Public Event DisplayExceptionAsStrings(ByVal strInformation As String, ByVal strExceptionMessage As String, ByVal strExceptionToString As String, ByVal strInnerExceptionToString As String) Implements IVisioReportingHandlerEvents.DisplayExceptionAsStrings

    Public Event DisplayExceptionFromString(ByVal strInformation As String, ByVal strException As String) Implements IVisioReportingHandlerEvents.DisplayExceptionFromString

#End Region

#Region " Event Initialise "

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Initialises a new instance of the <see cref="VisioReportingHandler"/> class. </summary>
    ''' <param name="appVisio">
    '''     The Visio Application used to progress the diagram. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Sub New(ByVal appVisio As Visio.Application)

        Try
            ' initialise the collection of events to catch.
            mcolMyEvents = New Collection

            Dim events As Visio.EventList = appVisio.EventList
            ' Only one advise is added under this name. When VisioSupport.EventExists reports
            ' it present, nothing is stored, and Dispose then has nothing to delete.
            If Not VisioSupport.EventExists(events, "PNVisioReportingHandler App Marker") Then
                ' Me is the sink, so Visio calls VisEventProc for every marker queued on the
                ' application. The last argument tags the advise with the same name checked
                ' above.
                Dim objEvent As Visio.Event = events.AddAdvise(
                                CShort(Visio.VisEventCodes.visEvtCodeAppMarker), Me, "", "PNVisioReportingHandler App Marker")
                'Store so can delete later
                mcolMyEvents.Add(objEvent)
            End If

        Catch Exception As Exception
            ' No handler can be attached before New returns, so this event has no listener
            ' yet. A failure here leaves the object with no advise registered.
            RaiseEvent DisplayException("An exception occurred while initialising the reporting of Visio progress", _
                                        Exception)
        End Try

    End Sub

#End Region

#Region " methods "

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Event handler for Visio events. </summary>
    ''' <param name="eventCode">
    '''     The type of event (i.e. a visEvt constant). </param>
    ''' <param name="sourceObj">
    '''     Not used except in add-ins that respond to events on masters that have been
    '''     dropped into a document. </param>
    ''' <param name="eventID">
    '''     For events on shapes, identifies the shape affected. </param>
    ''' <param name="seqNum">
    '''     The sequence in which the events occurred; event order is important, so Automation
    '''     programs should monitor this sequence number to avoid processing events that occur
    '''     during a primary event (such as a selection change).. </param>
    ''' <param name="subjectObj">
    '''     The object (for example, window, cell, and so on) affected by the – or in response
    '''     to the – event. </param>
    ''' <param name="moreInfo">
    '''     For events on a cell, contains a reference to the cell. </param>
    ''' <returns>
    '''     The value of the EventEnabled property. </returns>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function VisEventProc(ByRef eventCode As Integer, ByRef sourceObj As Object, _
                                 ByRef eventID As Integer, ByRef seqNum As Integer, _
                                 ByRef subjectObj As Object, ByRef moreInfo As Object) As Object _
                Implements IVisioReportingHandler.VisEventProc

        Dim EventProc_ReturnValue As Object = Nothing

        Try
            ' Only application marker events are handled. Any other code falls through and
            ' Nothing is returned.
            Select Case eventCode
                Case Visio.VisEventCodes.visEvtCodeAppMarker
                    ' For marker events the subject is the Visio Application, whose EventInfo
                    ' carries the marker text.
                    appVisio_MarkerEvent(CType(subjectObj, VisioApp), seqNum)
            End Select
        Catch Exception As Exception
            ' Exceptions are reported here rather than passed back into Visio. This also
            ' catches marker text with too few fields for its tag.
            RaiseEvent DisplayException("An exception occurred while reporting progress", Exception)
        End Try

        Return EventProc_ReturnValue

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Handles marker events sent by Visio </summary>
    ''' <param name="appVisio">
    '''     The source generating the event. </param>
    ''' <param name="intSequenceNum">
    '''     The sequence in which the events occurred; event order is important, so Automation
    '''     programs should monitor this sequence number to avoid processing events that occur
    '''     during a primary event (such as a selection change).. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Private Sub appVisio_MarkerEvent(ByVal appVisio As VisioApp, ByVal intSequenceNum As Integer)

        Dim strEventInfo As String
        Dim strMarkerInfo() As String

        ' Get the marker input
        strEventInfo = appVisio.EventInfo(0)

        ' Guards the prefix test. Text shorter than two characters, including an empty string,
        ' is ignored.
        If Len(strEventInfo) >= 2 Then

            ' This is a binary comparison, so the prefix must be upper-case "PN". The tag
            ' after it is matched case-insensitively below.
            If Left(strEventInfo, 2) = "PN" Then ' check its a marker from this app.

                ' Example: "PNProgressDisplayMessage|*|Loading shapes" splits into the tag and
                ' "Loading shapes", which is raised through Display. Fields beyond those a
                ' case reads are ignored. A tag with fewer fields than its case reads throws
                ' IndexOutOfRangeException.
                strMarkerInfo = Split(strEventInfo, "|*|", -1, CompareMethod.Text)
                ' Unrecognised tags that still start with "PN" are dropped without any report.
                Select Case UCase(strMarkerInfo(0))
                    Case "PNPROGRESSDISPLAYMESSAGE"
                        RaiseEvent Display(strMarkerInfo(1))
                    Case "PNPROGRESSEXCEPTIONASSTRINGS"
                        ' Needs five fields: tag, information, message, ToString text and
                        ' inner exception text.
                        RaiseEvent DisplayExceptionAsStrings(strMarkerInfo(1), strMarkerInfo(2), strMarkerInfo(3), _
                                                             strMarkerInfo(4))
                    Case "PNPROGRESSEXCEPTIONFROMSTRING"
                        ' Needs three fields: tag, information and exception text.
                        RaiseEvent DisplayExceptionFromString(strMarkerInfo(1), strMarkerInfo(2))
                End Select

            End If

        End If

    End Sub

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Release the events to catch. </summary>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Sub Dispose() Implements IVisioReportingHandler.Dispose

        Dim objMyEvent As Visio.Event

        Try
            Dim Index As Integer
            ' Counts down because each Remove shifts later items to lower indexes. Counting up
            ' would skip items and run past the end.
            For Index = mcolMyEvents.Count To 1 Step -1
                objMyEvent = CType(mcolMyEvents.Item(Index), Visio.Event)
                mcolMyEvents.Remove(Index)
                ' Deleting the Visio event stops further calls into VisEventProc for that
                ' advise.
                objMyEvent.Delete()
                VisioSupport.NullAndRelease(objMyEvent)
            Next Index

            ' A second Dispose then fails on Count. That exception is caught and raised as
            ' DisplayException.
            mcolMyEvents = Nothing

        Catch Exception As Exception
            RaiseEvent DisplayException("An exception occurred while terminating the reporting of Visio progress",
                                        Exception)
        End Try

    End Sub

#End Region

End Class
