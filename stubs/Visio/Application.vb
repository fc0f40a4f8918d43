' Stands in for Microsoft Visio's interop library (Microsoft.Office.Interop.Visio): the application, its
' windows and selection, event lists, the COM add-ins registered for it and the legacy menu objects. It runs in the
' caller's process, without a window.

Imports System.Runtime.InteropServices

''' <summary>A Visio instance: documents, windows and the events advised on them.</summary>
Public Class IVApplication

    Friend mDocuments As Documents
    Friend mWindows As Windows
    Friend mActiveWindow As Window
    Friend mEventList As EventList
    Friend mNextDocID As Integer
    Friend mNextWindowID As Integer
    Friend mClipboard As List(Of Shape)
    Friend mSeq As Integer
    Private mDispatchDepth As Integer
    Private mUserAction As Integer
    Private ReadOnly mMarkers As New Queue(Of Object())
    Private ReadOnly mEventInfo As New Stack(Of String)
    Private mBuiltInMenus As UIObject
    Private ReadOnly mCOMAddIns As New Microsoft.Office.Core.COMAddIns

    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>Visio started by a user or a program (asHost True), or only its document and file code, as Aspose.Diagram's
    ''' engine (asHost False): that connects no add-ins and is not the running Visio.</summary>
    Friend Sub New(ByVal asHost As Boolean)
        mDocuments = New Documents(CType(Me, Application))
        mWindows = New Windows(CType(Me, Application))
        mEventList = New EventList(CType(Me, Application), Nothing)
        If Not asHost Then Return
        mActiveObject = CType(Me, Application)
        ConnectAddIns()
    End Sub

    ''' <summary>
    ''' As Visio starts, it connects the COM add-ins registered for it to load at start-up (Software\Microsoft\Visio\Addins\
    ''' &lt;ProgId&gt; with LoadBehavior 3, the current user's before the machine's): each ProgId made as CreateObject makes
    ''' it, then OnConnection for each and OnStartupComplete once all are connected.
    ''' </summary>
    Private Sub ConnectAddIns()
        Dim custom As Array = New Object() {}
        For Each keyRoot As Microsoft.Win32.RegistryKey In {Microsoft.Win32.Registry.CurrentUser, Microsoft.Win32.Registry.LocalMachine}
            Using keyAddIns As Microsoft.Win32.RegistryKey = keyRoot.OpenSubKey("Software\Microsoft\Visio\Addins")
                If keyAddIns Is Nothing Then Continue For
                For Each strProgId As String In keyAddIns.GetSubKeyNames()
                    Using keyAddIn As Microsoft.Win32.RegistryKey = keyAddIns.OpenSubKey(strProgId)
                        If CInt(keyAddIn.GetValue("LoadBehavior", 0)) <> 3 OrElse mCOMAddIns.mList.Exists(Function(a) String.Compare(a.ProgId, strProgId, True) = 0) Then Continue For
                        mCOMAddIns.mList.Add(New Microsoft.Office.Core.COMAddIn(strProgId, CreateObject(strProgId)))
                    End Using
                Next
            End Using
        Next
        For Each objAddIn As Microsoft.Office.Core.COMAddIn In mCOMAddIns.mList
            CType(objAddIn.Object, Extensibility.IDTExtensibility2).OnConnection(Me, Extensibility.ext_ConnectMode.ext_cm_Startup, objAddIn, custom)
        Next
        For Each objAddIn As Microsoft.Office.Core.COMAddIn In mCOMAddIns.mList
            CType(objAddIn.Object, Extensibility.IDTExtensibility2).OnStartupComplete(custom)
        Next
    End Sub

    ''' <summary>The COM add-ins Visio connected as it started.</summary>
    Public ReadOnly Property COMAddIns As Microsoft.Office.Core.COMAddIns
        Get
            Return mCOMAddIns
        End Get
    End Property

    Private Shared mActiveObject As Application

    ''' <summary>
    ''' The running Visio, as GetObject(, "Visio.Application") finds it in Windows' running object table
    ''' (Mono has none): the latest Application started and not quit, or Nothing.
    ''' </summary>
    Public Shared ReadOnly Property ActiveObject As Application
        Get
            Return mActiveObject
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return CType(Me, Application)
        End Get
    End Property

    Public ReadOnly Property Documents As Documents
        Get
            Return mDocuments
        End Get
    End Property

    Public ReadOnly Property Windows As Windows
        Get
            Return mWindows
        End Get
    End Property

    Public ReadOnly Property ActiveWindow As Window
        Get
            Return mActiveWindow
        End Get
    End Property

    Public ReadOnly Property ActiveDocument As Document
        Get
            If mActiveWindow Is Nothing Then Return Nothing
            Return mActiveWindow.mDocument
        End Get
    End Property

    Public ReadOnly Property ActivePage As Page
        Get
            If mActiveWindow Is Nothing Then Return Nothing
            Return mActiveWindow.Page
        End Get
    End Property

    Public ReadOnly Property EventList As EventList
        Get
            Return mEventList
        End Get
    End Property

    ''' <summary>The answer given for an alert instead of showing it (0: alerts would show; nothing shows here).</summary>
    Public Property AlertResponse As Short
    Public Property DeferRecalc As Short
    Public Property ScreenUpdating As Short = -1
    Public Property ShowChanges As Boolean = True
    Public Property Visible As Boolean = True
    Public Property EventsEnabled As Short = -1
    Public Property UndoEnabled As Boolean = True
    Public Property LiveDynamics As Boolean = True

    ''' <summary>Folders searched for stencils, templates and add-ons, separated by ";".</summary>
    Public Property StencilPaths As String = ""
    Public Property TemplatePaths As String = ""
    Public Property AddonPaths As String = ""

    ''' <summary>Visio runs in the caller's process here.</summary>
    Public ReadOnly Property ProcessID As Integer
        Get
            Return System.Diagnostics.Process.GetCurrentProcess().Id
        End Get
    End Property

    Public ReadOnly Property IsUndoingOrRedoing As Boolean
        Get
            ' Always False here, since nothing is undone or redone; Visio answers True while it
            ' runs an undo or redo.
            Return False
        End Get
    End Property

    ''' <summary>Visio 2013's version.</summary>
    Public ReadOnly Property Version As String
        Get
            Return "15.0"
        End Get
    End Property

    Public ReadOnly Property TypelibMajorVersion As Short
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property TypelibMinorVersion As Short
        Get
            Return 15
        End Get
    End Property

    Public ReadOnly Property ProductName As String
        Get
            Return "Microsoft Visio"
        End Get
    End Property

    Public ReadOnly Property Language As Integer
        Get
            ' Fixed here; Visio reports the language its own user interface runs in.
            Return 1033
        End Get
    End Property

    ''' <summary>No window of its own: 0.</summary>
    Public ReadOnly Property WindowHandle32 As Integer
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property WindowHandle As Short
        Get
            Return 0
        End Get
    End Property

    ''' <summary>The folder of this library.</summary>
    Public ReadOnly Property Path As String
        Get
            ' Visio gives the folder it is installed in, so code that looks for Visio's own files
            ' beside this path finds this library's folder instead.
            Return System.IO.Path.GetDirectoryName(GetType(IVApplication).Assembly.Location) & System.IO.Path.DirectorySeparatorChar
        End Get
    End Property

    ''' <summary>The extra information of the event being handled (the marker's context string, "/saveasfile=..." ...).</summary>
    Public ReadOnly Property EventInfo(ByVal eventSeqNum As Integer) As String
        Get
            ' The eventSeqNum argument is ignored: this gives the extra information of the
            ' innermost event being handled now, or "" outside a handler, where Visio looks the
            ' event up by its sequence number.
            If mEventInfo.Count = 0 Then Return ""
            Return mEventInfo.Peek()
        End Get
    End Property

    Public ReadOnly Property BuiltInMenus As UIObject
        Get
            ' Visio hands out a fresh copy of its built-in menus, filled with its own menu sets,
            ' on each call; here one empty UIObject is made on first use and the same one is
            ' returned afterwards, so changes made to it stay.
            If mBuiltInMenus Is Nothing Then mBuiltInMenus = New UIObject()
            Return mBuiltInMenus
        End Get
    End Property

    Public Property CustomMenus As UIObject

    Public Sub SetCustomMenus(ByVal MenusObject As UIObject)
        ' Only stored here; Visio puts these menus into its user interface.
        CustomMenus = MenusObject
    End Sub

    ''' <summary>Queues a marker event: it reaches the sinks advised on visEvtApp + visEvtMarker once the events
    ''' being handled now and those queued before it are done (at once when none are).</summary>
    Public Function QueueMarkerEvent(ByVal ContextString As String) As Integer
        mMarkers.Enqueue(New Object() {VisEventCodes.visEvtApp + VisEventCodes.visEvtMarker, Nothing, Me, ContextString})
        If mDispatchDepth = 0 AndAlso mUserAction = 0 Then DrainMarkers()
        Return mSeq + mMarkers.Count
    End Function

    Public Sub Quit()
        mEventList.Fire(VisEventCodes.visEvtApp + VisEventCodes.visEvtBeforeQuit, CType(Me, Application), Me, Nothing)
        For Each d As Document In mDocuments.mList.ToArray()
            d.Close()
        Next
        ' Visio shuts its add-ins down once its documents are closed.
        Dim custom As Array = New Object() {}
        For Each objAddIn As Microsoft.Office.Core.COMAddIn In mCOMAddIns.mList
            CType(objAddIn.Object, Extensibility.IDTExtensibility2).OnBeginShutdown(custom)
            CType(objAddIn.Object, Extensibility.IDTExtensibility2).OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
        Next
        mCOMAddIns.mList.Clear()
        If mActiveObject Is Me Then mActiveObject = Nothing
    End Sub

    ''' <summary>Sends an event to the sinks advised on the document's list and on the application's list.</summary>
    Friend Function FireEvent(ByVal code As Integer, ByVal doc As Document, ByVal subject As Object, ByVal moreInfo As Object) As Boolean
        If EventsEnabled = 0 Then Return False
        ' An added event (shape, page, master, connection) raised by a user's action or inside a handler waits in the queue
        ' until the action or the handler is done.
        If (mUserAction > 0 OrElse mDispatchDepth > 0) AndAlso code < 0 Then
            mMarkers.Enqueue(New Object() {code, doc, subject, moreInfo})
            Return False
        End If
        Dim blnCancel As Boolean = Dispatch(code, doc, subject, moreInfo)
        If mDispatchDepth = 0 Then DrainMarkers()
        Return blnCancel
    End Function

    ''' <summary>Hands one event to the sinks of the document's list, then of the application's; True when one cancels it.</summary>
    Private Function Dispatch(ByVal code As Integer, ByVal doc As Document, ByVal subject As Object, ByVal moreInfo As Object) As Boolean
        Dim blnCancel As Boolean = False
        mDispatchDepth += 1
        mEventInfo.Push(If(TryCast(moreInfo, String), ""))
        Try
            If doc IsNot Nothing AndAlso doc.mEventList.Fire(code, doc, subject, moreInfo) Then blnCancel = True
            If mEventList.Fire(code, CType(Me, Application), subject, moreInfo) Then blnCancel = True
        Finally
            mEventInfo.Pop()
            mDispatchDepth -= 1
        End Try
        Return blnCancel
    End Function

    ''' <summary>Runs one action of a Visio user (the host's commands): as with Visio's event queue, the handlers hear of
    ''' the shapes and connections it adds once it is done, e.g. of a connector drawn between two shapes once it is glued.</summary>
    Friend Sub RunUserAction(ByVal act As Action)
        mUserAction += 1
        Try
            act()
        Finally
            mUserAction -= 1
        End Try
        If mDispatchDepth = 0 AndAlso mUserAction = 0 Then DrainMarkers()
    End Sub

    Private Sub DrainMarkers()
        While mMarkers.Count > 0
            Dim objQueued As Object() = mMarkers.Dequeue()
            Dispatch(CInt(objQueued(0)), CType(objQueued(1), Document), objQueued(2), objQueued(3))
        End While
    End Sub

    Friend Function NextSeq() As Integer
        mSeq += 1
        Return mSeq
    End Function

    Friend Sub OpenWindow(ByVal doc As Document)
        ' A stencil opened while a drawing window is active is docked in that window, as Visio does.
        If doc.Type = VisDocumentTypes.visTypeStencil AndAlso mActiveWindow IsNot Nothing AndAlso mActiveWindow.mType = VisWinTypes.visDrawing Then
            If Not mActiveWindow.mDocked.Contains(doc) Then mActiveWindow.mDocked.Add(doc)
            Return
        End If
        Dim win As New Window(CType(Me, Application), doc)
        mNextWindowID += 1
        win.mID = mNextWindowID
        If doc.Type = VisDocumentTypes.visTypeStencil Then
            win.mType = VisWinTypes.visStencil
            win.mSubType = 0
        End If
        If doc.mPages.mList.Count > 0 Then win.mPage = doc.mPages.mList(0)
        mWindows.mList.Add(win)
        If win.mType = VisWinTypes.visDrawing OrElse mActiveWindow Is Nothing Then win.Activate()
    End Sub

    Friend Sub CloseWindowsOf(ByVal doc As Document)
        For Each win As Window In mWindows.mList
            win.mDocked.Remove(doc)
        Next
        For Each win As Window In mWindows.mList.ToArray()
            If win.mDocument Is doc Then win.Close()
        Next
    End Sub

    Friend Sub ForgetSelected(ByVal shp As Shape)
        For Each win As Window In mWindows.mList
            win.mSelected.Remove(shp)
        Next
    End Sub

End Class

''' <summary>The Visio application; CreateObject("Visio.Application") and New Application both give one.</summary>
<ComVisible(True), ProgId("Visio.Application"), Guid("00021A20-0000-0000-C000-000000000046")>
Public Class Application
    Inherits IVApplication
    Public Sub New()
    End Sub
    Friend Sub New(ByVal asHost As Boolean)
        MyBase.New(asHost)
    End Sub
End Class

''' <summary>A drawing or stencil window.</summary>
Public Class IVWindow

    Friend mApp As Application
    Friend mDocument As Document
    Friend mPage As Page
    Friend mID As Integer
    Friend mType As Short = VisWinTypes.visDrawing
    Friend mSubType As Short = 128
    Friend mSelected As New List(Of Shape)
    Friend mZoom As Double = 1
    Friend mDocked As New List(Of Document)

    Friend Sub New(ByVal app As Application, ByVal doc As Document)
        mApp = app
        mDocument = doc
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return mApp
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return mDocument
        End Get
    End Property

    Public ReadOnly Property ID As Integer
        Get
            Return mID
        End Get
    End Property

    Public ReadOnly Property Index As Short
        Get
            Return CShort(mApp.mWindows.mList.IndexOf(CType(Me, Window)) + 1)
        End Get
    End Property

    Public ReadOnly Property Type As Short
        Get
            Return mType
        End Get
    End Property

    Public ReadOnly Property SubType As Short
        Get
            Return mSubType
        End Get
    End Property

    Public ReadOnly Property Caption As String
        Get
            Return mDocument.Name
        End Get
    End Property

    Public ReadOnly Property WindowHandle32 As Integer
        Get
            Return 0
        End Get
    End Property

    Public Property Visible As Boolean = True

    ''' <summary>The page shown: a Page, set by a Page or its name.</summary>
    Public Property Page As Object
        Get
            If mPage IsNot Nothing AndAlso Not mDocument.mPages.mList.Contains(mPage) Then mPage = Nothing
            If mPage Is Nothing AndAlso mDocument.mPages.mList.Count > 0 Then mPage = mDocument.mPages.mList(0)
            Return mPage
        End Get
        Set(ByVal value As Object)
            If TypeOf value Is String Then
                mPage = mDocument.Pages.Item(CStr(value))
            Else
                mPage = CType(value, Page)
            End If
            mSelected.Clear()
        End Set
    End Property

    Public Property PageFromName As String
        Get
            Dim p As Page = CType(Page, Page)
            Return If(p Is Nothing, "", p.Name)
        End Get
        Set(ByVal value As String)
            Page = value
        End Set
    End Property

    Public Property Zoom As Double
        Get
            Return mZoom
        End Get
        Set(ByVal value As Double)
            mZoom = value
        End Set
    End Property

    Public ReadOnly Property Selection As Selection
        Get
            Dim sel As New Selection(CType(Page, Page))
            sel.mShapes.AddRange(mSelected)
            sel.mWindow = CType(Me, Window)
            Return sel
        End Get
    End Property

    Public Sub [Select](ByVal SheetObject As Shape, ByVal SelectAction As Short)
        If SelectAction = VisSelectArgs.visDeselect Then
            mSelected.Remove(SheetObject)
        ElseIf SelectAction = VisSelectArgs.visDeselectAll Then
            mSelected.Clear()
        Else
            If (SelectAction And VisSelectArgs.visDeselectAll) <> 0 Then mSelected.Clear()
            If Not mSelected.Contains(SheetObject) Then mSelected.Add(SheetObject)
        End If
    End Sub

    Public Sub SelectAll()
        mSelected.Clear()
        Dim p As Page = CType(Page, Page)
        If p IsNot Nothing Then mSelected.AddRange(p.mShapes.mList)
    End Sub

    Public Sub DeselectAll()
        mSelected.Clear()
    End Sub

    Public Sub Activate()
        mApp.mActiveWindow = CType(Me, Window)
        mApp.FireEvent(VisEventCodes.visEvtApp + VisEventCodes.visEvtWinActivate, Nothing, Me, Nothing)
    End Sub

    Public Sub Close()
        If Not mApp.mWindows.mList.Contains(CType(Me, Window)) Then Return
        mApp.FireEvent(VisEventCodes.visEvtCodeBefWinClose, Nothing, Me, Nothing)
        mApp.mWindows.mList.Remove(CType(Me, Window))
        If mApp.mActiveWindow Is Me Then
            mApp.mActiveWindow = Nothing
            If mApp.mWindows.mList.Count > 0 Then mApp.mWindows.mList(mApp.mWindows.mList.Count - 1).Activate()
        End If
    End Sub

    ''' <summary>The full names of the stencils docked in the window.</summary>
    Public Sub DockedStencils(ByRef NameArray As String())
        NameArray = mDocked.ConvertAll(Function(d) d.FullName).ToArray()
    End Sub

    ''' <summary>
    ''' ViewFit, CenterViewOnShape and ScrollViewTo do nothing here, since no window is drawn, and
    ''' Zoom only keeps the value it is given; in Visio these move or zoom the visible view.
    ''' </summary>
    Public Sub ViewFit(Optional ByVal Flags As Object = Nothing)
    End Sub

    Public Sub CenterViewOnShape(ByVal Shape As Shape, ByVal Flags As Integer)
    End Sub

    Public Sub ScrollViewTo(ByVal x As Double, ByVal y As Double)
    End Sub

End Class

Public Class Window
    Inherits IVWindow
    Friend Sub New(ByVal app As Application, ByVal doc As Document)
        MyBase.New(app, doc)
    End Sub
End Class

Public Class IVWindows
    Implements IEnumerable

    Friend mApp As Application
    Friend mList As New List(Of Window)

    Friend Sub New(ByVal app As Application)
        mApp = app
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return mApp
        End Get
    End Property

    Public ReadOnly Property Count As Short
        Get
            Return CShort(mList.Count)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Short) As Window
        Get
            Return mList(Index - 1)
        End Get
    End Property

    Public ReadOnly Property ItemFromID(ByVal nID As Integer) As Window
        Get
            Return mList.Find(Function(w) w.mID = nID)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.ToArray().GetEnumerator()
    End Function

End Class

Public Class Windows
    Inherits IVWindows
    Friend Sub New(ByVal app As Application)
        MyBase.New(app)
    End Sub
End Class

''' <summary>Selected shapes of a window (or a page's shapes taken as a selection).</summary>
Public Class IVSelection
    Implements IEnumerable

    Friend mPage As Page
    Friend mWindow As Window
    Friend mShapes As New List(Of Shape)

    Friend Sub New(ByVal page As Page)
        mPage = page
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return mShapes.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Shape
        Get
            Return mShapes(Index - 1)
        End Get
    End Property

    Public ReadOnly Property PrimaryItem As Shape
        Get
            If mShapes.Count = 0 Then Return Nothing
            Return mShapes(0)
        End Get
    End Property

    Public ReadOnly Property ContainingPage As Page
        Get
            Return mPage
        End Get
    End Property

    ''' <summary>The sheet of the page the selected shapes are on.</summary>
    Public ReadOnly Property ContainingShape As Shape
        Get
            If mShapes.Count > 0 AndAlso mShapes(0).mParent IsNot Nothing Then Return mShapes(0).mParent
            If mPage Is Nothing Then Return Nothing
            Return mPage.PageSheet
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return mPage?.Application
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return mPage?.Document
        End Get
    End Property

    Public Property IterationMode As Integer

    Public Sub [Select](ByVal SheetObject As Shape, ByVal SelectAction As Short)
        If SelectAction = VisSelectArgs.visDeselect Then
            mShapes.Remove(SheetObject)
        ElseIf Not mShapes.Contains(SheetObject) Then
            mShapes.Add(SheetObject)
        End If
        If mWindow IsNot Nothing Then mWindow.Select(SheetObject, SelectAction)
    End Sub

    Public Sub Copy(Optional ByVal Flags As Object = Nothing)
        If mShapes.Count = 0 Then Return
        Dim doc As Document = mShapes(0).mDoc
        ' The copies go to a list kept on the application, not to the Windows clipboard as Visio's
        ' Copy does, so only code that reads that list sees them.
        doc.mApp.mClipboard = mShapes.ConvertAll(Function(s) s.CopyTo(Nothing, Nothing, doc, Nothing))
    End Sub

    Public Sub Delete()
        For Each shp As Shape In mShapes.ToArray()
            shp.Delete()
        Next
        mShapes.Clear()
    End Sub

    ''' <summary>Puts the selected shapes into a new group round them and returns it.</summary>
    Public Function Group() As Shape
        If mShapes.Count = 0 Then Return Nothing
        Dim owner As Shapes = mShapes(0).OwnerShapes()
        Dim dblLeft As Double = Double.MaxValue, dblBottom As Double = Double.MaxValue
        Dim dblRight As Double = Double.MinValue, dblTop As Double = Double.MinValue
        For Each shp As Shape In mShapes
            ' The box is worked from each shape's pin plus and minus half its width and height, so
            ' it assumes the pin is at the centre and ignores rotation, where Visio groups round
            ' the shapes' drawn extents.
            Dim dblW As Double = shp.Cells("Width").ResultIU / 2
            Dim dblH As Double = shp.Cells("Height").ResultIU / 2
            dblLeft = Math.Min(dblLeft, shp.Cells("PinX").ResultIU - dblW)
            dblRight = Math.Max(dblRight, shp.Cells("PinX").ResultIU + dblW)
            dblBottom = Math.Min(dblBottom, shp.Cells("PinY").ResultIU - dblH)
            dblTop = Math.Max(dblTop, shp.Cells("PinY").ResultIU + dblH)
        Next
        Dim grp As Shape = owner.NewShape()
        grp.Cells("Width").mFormula = CellValue.FormatNumber(dblRight - dblLeft) & " in"
        grp.Cells("Height").mFormula = CellValue.FormatNumber(dblTop - dblBottom) & " in"
        grp.Cells("PinX").mFormula = CellValue.FormatNumber((dblLeft + dblRight) / 2) & " in"
        grp.Cells("PinY").mFormula = CellValue.FormatNumber((dblBottom + dblTop) / 2) & " in"
        grp.Cells("LocPinX").mFormula = CellValue.FormatNumber((dblRight - dblLeft) / 2) & " in"
        grp.Cells("LocPinY").mFormula = CellValue.FormatNumber((dblTop - dblBottom) / 2) & " in"
        For Each shp As Shape In mShapes
            owner.mList.Remove(shp)
            shp.Cells("PinX").mFormula = CellValue.FormatNumber(shp.Cells("PinX").ResultIU - dblLeft) & " in"
            shp.Cells("PinY").mFormula = CellValue.FormatNumber(shp.Cells("PinY").ResultIU - dblBottom) & " in"
            shp.mParent = grp
            grp.mShapes.mList.Add(shp)
        Next
        owner.Adopt(grp, True)
        mShapes.Clear()
        mShapes.Add(grp)
        If mWindow IsNot Nothing Then
            mWindow.mSelected.Clear()
            mWindow.mSelected.Add(grp)
        End If
        Return grp
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mShapes.ToArray().GetEnumerator()
    End Function

End Class

Public Class Selection
    Inherits IVSelection
    Friend Sub New(ByVal page As Page)
        MyBase.New(page)
    End Sub
End Class

''' <summary>The events advised on an application or document.</summary>
Public Class IVEventList
    Implements IEnumerable

    Friend mApp As Application
    Friend mDoc As Document
    Friend mList As New List(Of [Event])
    Private Shared mNextID As Integer

    Friend Sub New(ByVal app As Application, ByVal doc As Document)
        mApp = app
        mDoc = doc
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return mList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As [Event]
        Get
            Return mList(Index - 1)
        End Get
    End Property

    Public ReadOnly Property ItemFromID(ByVal nID As Integer) As [Event]
        Get
            Return mList.Find(Function(e) e.mID = nID)
        End Get
    End Property

    ''' <summary>Advises a sink: its VisEventProc(eventCode, source, eventID, seqNum, subject, moreInfo) is called for the code.</summary>
    Public Function AddAdvise(ByVal EventCode As Short, ByVal SinkIUnkOrIDisp As Object, ByVal IIDSink As String, ByVal TargetArgs As String) As [Event]
        Dim ev As New [Event](CType(Me, EventList))
        mNextID += 1
        ev.mID = mNextID
        ev.mEventCode = EventCode
        ev.mSink = SinkIUnkOrIDisp
        ev.mTargetArgs = If(TargetArgs, "")
        ev.mAction = VisEventCodes.visActCodeAdvise
        mList.Add(ev)
        Return ev
    End Function

    ''' <summary>An event that would run an add-on by name; add-ons do not run here, the event is only kept.</summary>
    Public Function Add(ByVal EventCode As Short, ByVal Action As Short, ByVal Target As String, ByVal TargetArgs As String) As [Event]
        Dim ev As New [Event](CType(Me, EventList))
        mNextID += 1
        ev.mID = mNextID
        ev.mEventCode = EventCode
        ev.mAction = Action
        ev.mTarget = If(Target, "")
        ev.mTargetArgs = If(TargetArgs, "")
        mList.Add(ev)
        Return ev
    End Function

    ''' <summary>Calls the sinks advised for the code; True when one of them answered True (a query event cancelled).</summary>
    Friend Function Fire(ByVal code As Integer, ByVal source As Object, ByVal subject As Object, ByVal moreInfo As Object) As Boolean
        Dim intCode As Integer = code And &HFFFF
        Dim blnCancel As Boolean = False
        For Each ev As [Event] In mList.ToArray()
            If ev.mEnabled AndAlso ev.mSink IsNot Nothing AndAlso (ev.mEventCode And &HFFFF) = intCode AndAlso mList.Contains(ev) Then
                Dim objResult As Object = ev.Deliver(source, subject, moreInfo)
                If TypeOf objResult Is Boolean AndAlso CBool(objResult) Then blnCancel = True
            End If
        Next
        Return blnCancel
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.ToArray().GetEnumerator()
    End Function

End Class

Public Class EventList
    Inherits IVEventList
    Friend Sub New(ByVal app As Application, ByVal doc As Document)
        MyBase.New(app, doc)
    End Sub
End Class

''' <summary>One advised event.</summary>
Public Class IVEvent

    Friend mList As EventList
    Friend mID As Integer
    Friend mEventCode As Short
    Friend mSink As Object
    Friend mAction As Short
    Friend mTarget As String = ""
    Friend mTargetArgs As String = ""
    Friend mEnabled As Boolean = True

    Friend Sub New(ByVal list As EventList)
        mList = list
    End Sub

    Public ReadOnly Property ID As Integer
        Get
            Return mID
        End Get
    End Property

    Public ReadOnly Property Index As Integer
        Get
            Return mList.mList.IndexOf(CType(Me, [Event])) + 1
        End Get
    End Property

    Public ReadOnly Property EventList As EventList
        Get
            Return mList
        End Get
    End Property

    Public Property [Event] As Short
        Get
            Return mEventCode
        End Get
        Set(ByVal value As Short)
            mEventCode = value
        End Set
    End Property

    Public ReadOnly Property EventCode As Short
        Get
            Return mEventCode
        End Get
    End Property

    Public Property Action As Short
        Get
            Return mAction
        End Get
        Set(ByVal value As Short)
            mAction = value
        End Set
    End Property

    Public Property Target As String
        Get
            Return mTarget
        End Get
        Set(ByVal value As String)
            mTarget = If(value, "")
        End Set
    End Property

    Public Property TargetArgs As String
        Get
            Return mTargetArgs
        End Get
        Set(ByVal value As String)
            mTargetArgs = If(value, "")
        End Set
    End Property

    Public Property Enabled As Short
        Get
            Return If(mEnabled, CShort(-1), CShort(0))
        End Get
        Set(ByVal value As Short)
            mEnabled = (value <> 0)
        End Set
    End Property

    Public Sub Delete()
        mList.mList.Remove(CType(Me, [Event]))
    End Sub

    ''' <summary>Calls the sink's VisEventProc as Visio does, on the sink's class or one of its interfaces.</summary>
    Friend Function Deliver(ByVal source As Object, ByVal subject As Object, ByVal moreInfo As Object) As Object
        Dim t As Type = mSink.GetType()
        Dim mi As System.Reflection.MethodInfo = t.GetMethod("VisEventProc")
        If mi Is Nothing Then
            For Each itf As Type In t.GetInterfaces()
                mi = itf.GetMethod("VisEventProc")
                If mi IsNot Nothing Then Exit For
            Next
        End If
        If mi Is Nothing Then Return Nothing
        ' Each delivery takes a new sequence number, so two sinks hearing the same event get
        ' different numbers; Visio gives one event a single sequence number for all its sinks.
        Dim args() As Object = {CInt(mEventCode), source, mID, mList.mApp.NextSeq(), subject, moreInfo}
        Try
            Return mi.Invoke(mSink, args)
        Catch ex As System.Reflection.TargetInvocationException
            ' Visio does not pass a sink's failure back to the code that caused the event.
            Trace.WriteLine("VisEventProc failed: " & ex.InnerException.ToString())
            Return Nothing
        End Try
    End Function

End Class

Public Class [Event]
    Inherits IVEvent
    Friend Sub New(ByVal list As EventList)
        MyBase.New(list)
    End Sub
End Class

''' <summary>A set of menus (legacy Visio user interface); kept so add-ins can build on it.</summary>
Public Class IVUIObject

    Friend mMenuSets As New MenuSets()

    Public ReadOnly Property MenuSets As MenuSets
        Get
            Return mMenuSets
        End Get
    End Property

End Class

Public Class UIObject
    Inherits IVUIObject
End Class

Public Class IVMenuSets
    Implements IEnumerable

    Friend mList As New List(Of MenuSet)

    Public ReadOnly Property Count As Integer
        Get
            Return mList.Count
        End Get
    End Property

    ''' <summary>The menu set of the context id, made when there is none yet.</summary>
    Public ReadOnly Property ItemAtID(ByVal lID As Integer) As MenuSet
        Get
            Dim ms As MenuSet = mList.Find(Function(x) x.mSetID = lID)
            If ms Is Nothing Then
                ms = New MenuSet()
                ms.mSetID = lID
                mList.Add(ms)
            End If
            Return ms
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As MenuSet
        Get
            Return mList(Index - 1)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.ToArray().GetEnumerator()
    End Function

End Class

Public Class MenuSets
    Inherits IVMenuSets
End Class

Public Class IVMenuSet

    Friend mSetID As Integer
    Friend mMenus As New Menus()

    Public ReadOnly Property SetID As Integer
        Get
            Return mSetID
        End Get
    End Property

    Public ReadOnly Property Menus As Menus
        Get
            Return mMenus
        End Get
    End Property

End Class

Public Class MenuSet
    Inherits IVMenuSet
End Class

Public Class IVMenus
    Implements IEnumerable

    Friend mList As New List(Of Menu)

    Public ReadOnly Property Count As Integer
        Get
            Return mList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Menu
        Get
            Return mList(Index)
        End Get
    End Property

    Public Function Add() As Menu
        Dim m As New Menu()
        mList.Add(m)
        Return m
    End Function

    Public Function AddAt(ByVal lIndex As Integer) As Menu
        Dim m As New Menu()
        mList.Insert(Math.Max(0, Math.Min(lIndex, mList.Count)), m)
        Return m
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.ToArray().GetEnumerator()
    End Function

End Class

Public Class Menus
    Inherits IVMenus
End Class

Public Class IVMenu

    Friend mMenuItems As New MenuItems()

    Public Property Caption As String = ""

    Public ReadOnly Property MenuItems As MenuItems
        Get
            Return mMenuItems
        End Get
    End Property

End Class

Public Class Menu
    Inherits IVMenu
End Class

Public Class IVMenuItems
    Implements IEnumerable

    Friend mList As New List(Of MenuItem)

    Public ReadOnly Property Count As Integer
        Get
            Return mList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As MenuItem
        Get
            Return mList(Index)
        End Get
    End Property

    Public Function Add() As MenuItem
        Dim mi As New MenuItem()
        mList.Add(mi)
        Return mi
    End Function

    Public Function AddAt(ByVal lIndex As Integer) As MenuItem
        Dim mi As New MenuItem()
        mList.Insert(Math.Max(0, Math.Min(lIndex, mList.Count)), mi)
        Return mi
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.ToArray().GetEnumerator()
    End Function

End Class

Public Class MenuItems
    Inherits IVMenuItems
End Class

Public Class IVMenuItem

    Friend mMenuItems As New MenuItems()

    Public Property Caption As String = ""
    Public Property AddOnName As String = ""
    Public Property AddOnArgs As String = ""
    Public Property ActionText As String = ""
    Public Property MiniHelp As String = ""
    Public Property BeginGroup As Boolean
    Public Property CmdNum As Integer
    Public Property Enabled As Boolean = True
    Public Property State As Integer

    Public ReadOnly Property MenuItems As MenuItems
        Get
            Return mMenuItems
        End Get
    End Property

End Class

Public Class MenuItem
    Inherits IVMenuItem
End Class
