Imports System.IO
Imports System.Reflection
Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports Xunit
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.MappingEdition.Wrapper
Imports Visio = Microsoft.Office.Interop.Visio

''' <summary>
''' The Mapping Edition add-in as Visio runs it: connected to the stand-in Visio, its ribbon loaded,
''' its commands queued as marker events. Work that the licence gates starts behind the check, at the
''' handlers the sinks call once it has passed.
''' </summary>
Public Class MappingEditionTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each Fact. Each test therefore gets its own
    ''' Visio application, add-in connection, ribbon and temp folder, and Dispose tears all of them
    ''' down again.
    ''' </summary>
    Private ReadOnly mappVisio As New Visio.Application
    ''' <summary>
    ''' The constructor connects this add-in object to mappVisio and loads its ribbon, so every test
    ''' starts with the add-in already running.
    ''' </summary>
    Private ReadOnly mobjConnect As New Connect
    ''' <summary>
    ''' Handed to Ribbon_Load so the add-in has a ribbon to invalidate. Its invalidation calls do
    ''' nothing, so the tests read enabled states afresh through GetEnabled.
    ''' </summary>
    Private ReadOnly mobjRibbon As New TestRibbon
    ''' <summary>
    ''' The GUID in N format is 32 hex digits without dashes, so two test instances never save
    ''' drawings under the same path. Dispose deletes the folder recursively.
    ''' </summary>
    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "rvx-me-" & Guid.NewGuid().ToString("N"))

    Friend Class TestRibbon
        Implements IRibbonUI
        Public Sub Invalidate() Implements IRibbonUI.Invalidate
        End Sub
        Public Sub InvalidateControl(ByVal ControlID As String) Implements IRibbonUI.InvalidateControl
        End Sub
    End Class

    ''' <summary>
    ''' A ribbon control carrying only an Id. The tests pass it to GetEnabled, GetLabel, GetSupertip
    ''' and OnAction with the Id as the one value set, so Context stays Nothing and Tag empty.
    ''' </summary>
    Friend Class TestControl
        Implements IRibbonControl
        Private ReadOnly mstrId As String
        Public Sub New(ByVal strId As String)
            mstrId = strId
        End Sub
        Public ReadOnly Property Id As String Implements IRibbonControl.Id
            Get
                Return mstrId
            End Get
        End Property
        Public ReadOnly Property Context As Object Implements IRibbonControl.Context
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Tag As String Implements IRibbonControl.Tag
            Get
                Return ""
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The order matters. The registry values are written before OnConnection, the folder exists
    ''' before any drawing is saved into it, and the licence is marked as passed only once the
    ''' ribbon is loaded.
    ''' </summary>
    Public Sub New()
        ' The drop tips are turned off, as a user may, so no dialog waits for an answer.
        Using keyME As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition")
            ' Each of the eight tip values is stored as the string "False", not as a registry
            ' DWORD.
            For Each strTip As String In {"Show on Activity", "Show on Decision", "Show on IntDeliverable", "Show on ExtDeliverable", "Show on Node", "Show on Connector", "Show on Swimlane", "Show Double-Click Warning"}
                keyME.SetValue(strTip, "False")
            Next
        End Using
        Directory.CreateDirectory(mstrFolder)
        ' Connects as Visio does at startup, passing no add-in instance and an empty custom array.
        mobjConnect.OnConnection(mappVisio, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, New Object() {})
        mobjConnect.Ribbon_Load(mobjRibbon)
        ' Every test starts with the licence check passed. The unlicensed test turns it off again
        ' for its own run.
        PassedLicenceCheck(True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Documents are closed from the last index down, because closing one renumbers those after
        ' it. Counting up would skip documents or run past the end of the collection.
        For intDoc As Integer = mappVisio.Documents.Count To 1 Step -1
            mappVisio.Documents(intDoc).Close()
        Next
        ' The add-in is shut down before the licence flag is cleared. The folder is removed last,
        ' together with everything the test saved in it.
        mobjConnect.OnBeginShutdown(New Object() {})
        PassedLicenceCheck(False)
        Directory.Delete(mstrFolder, True)
    End Sub

    ''' <summary>A new drawing, as File > New makes it, saved.</summary>
    Friend Shared Function NewDrawing(ByVal appVisio As Visio.Application, ByVal strFile As String) As Visio.Document
        ' An empty template name gives a blank drawing. SaveAsEx with flags 0 saves it under
        ' strFile, so the document has the FullName that the add-in's map collections are keyed
        ' on.
        Dim docNew As Visio.Document = appVisio.Documents.Add("")
        docNew.SaveAsEx(strFile, 0)
        Return docNew
    End Function

    Private Function NewDrawing(ByVal strName As String) As Visio.Document
        ' Instance shortcut that places the drawing inside this test's folder.
        Return NewDrawing(mappVisio, Path.Combine(mstrFolder, strName))
    End Function

    Private Function Enabled(ByVal strId As String) As Boolean
        ' Asks the add-in, as the ribbon would, whether the control with this Id is enabled right
        ' now.
        Return mobjConnect.GetEnabled(New TestControl(strId))
    End Function

    ''' <summary>A drawing made a Process Navigator map by the Enable button, as a user does.</summary>
    Private Function NewMap(ByVal strName As String) As Visio.Document
        ' The drawing is made and saved first, so it is the newest document when the Enable
        ' button's action runs. The same Document object is returned.
        Dim docMap As Visio.Document = NewDrawing(strName)
        mobjConnect.OnAction(New TestControl("btnRenvarexEnable"))
        Return docMap
    End Function

    ''' <summary>A shape of the given Process Navigator type, added while Visio's events are off.</summary>
    Friend Shared Function AddShape(ByVal pagTarget As Visio.Page, ByVal strShapeType As String, ByVal dblX As Double) As Visio.Shape
        ' EventsEnabled is an integer flag: 0 turns events off and -1 (True) turns them back on.
        ' With events off, Visio raises no ShapeAdded for a shape whose ShapeType is not yet set;
        ' the tests call the sink themselves once the shape is finished.
        pagTarget.Application.EventsEnabled = 0
        ' Draws a 1 by 0.5 inch rectangle with its left edge at dblX and its bottom at 4. For
        ' example, X=1 spans 1 to 2 and X=3 spans 3 to 4, so the shapes never overlap.
        Dim shpNew As Visio.Shape = pagTarget.DrawRectangle(dblX, 4, dblX + 1, 4.5)
        ' The type is written as a formula, so it is wrapped in double quotes to make a string
        ' literal: Node becomes "Node".
        VisioSupport.GetOrMakeCustomProperty(shpNew, "ShapeType", True, False).Formula = """" & strShapeType & """"
        pagTarget.Application.EventsEnabled = -1
        Return shpNew
    End Function

    ''' <summary>Calls a handler of the document's map sink, as VisEventProc does once the licence check has passed.</summary>
    Friend Shared Sub CallSink(ByVal docMap As Visio.Document, ByVal strHandler As String, ParamArray objArgs As Object())
        ' Reads the add-in's private static collection of per-document sinks by reflection. Each
        ' sink is stored under its document's FullName, which is why drawings are saved before
        ' they are hooked.
        Dim encDocEvents As Encyclopaedia = GetType(clsAppEventSink).GetField("mcolDocEvents", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim objSink As Object = encDocEvents.Item(docMap.FullName)
        ' Handlers are private instance methods found by name. The arguments must match the
        ' handler's parameters in number and type, or Invoke throws.
        GetType(clsMapEventSink).GetMethod(strHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objSink, objArgs)
    End Sub

    Friend Shared Function AddInModel() As ProcessModel
        ' The add-in's shared ProcessModel lives in a private static field of a module, looked up
        ' by name in the add-in's assembly. This lets the tests read what the sink handlers built.
        Return GetType(Connect).Assembly.GetType("Renvarex.ProcessNavigator.MappingEdition.Wrapper.mdlMain").GetField("gProcessModel", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    <Fact>
    Public Sub Connect_RibbonOffersEnableOnlyOnADrawingThatIsNotAMap()
        ' Reads the ribbon XML for a drawing window, with only a plain drawing open.
        Dim strRibbon As String = mobjConnect.GetCustomUI("Microsoft.Visio.Drawing")
        NewDrawing("plain.vsdx")

        Assert.Contains("onLoad=""Ribbon_Load""", strRibbon)
        ' Before any drawing is enabled, only the Enable button is active; map commands such as
        ' Shape Properties and About stay off.
        Assert.True(Enabled("btnRenvarexEnable"))
        Assert.False(Enabled("btnShapeProps"))
        Assert.False(Enabled("btnAbout"))
        Assert.Equal("Shape Properties", mobjConnect.GetLabel(New TestControl("btnShapeProps")))
        Assert.Equal("Decomposes the currently selected Activity or Deliverable", mobjConnect.GetSupertip(New TestControl("btnDrillDown")))
    End Sub

    <Fact>
    Public Sub EnableButton_MarkerMakesTheDrawingAHookedMap()
        Dim docMap As Visio.Document = NewMap("enabled.vsdx")

        Assert.True(VisioSupport.IsProcessNavigatorDoc(docMap))
        Assert.True(AddInModel().Maps.IsLoaded(docMap.FullName))
        ' Once the document is a map the states swap: Enable turns off and the map commands come
        ' on.
        Assert.False(Enabled("btnRenvarexEnable"))
        Assert.True(Enabled("btnShapeProps"))
    End Sub

    <Fact>
    Public Sub ShapeAdded_WithoutLicenceTheMapIsClosed()
        PassedLicenceCheck(False)
        ' A Windows Forms timer ticks through the message loop, so it fires while the refusal
        ' dialog is pumping messages. ToArray copies the list first, because closing a form
        ' removes it from OpenForms.
        Dim tmrClose As New Timer With {.Interval = 200}
        ' The activation status dialog the refusal shows is closed as a user closes it.
        AddHandler tmrClose.Tick, Sub()
                                      For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                          frmOpen.Close()
                                      Next
                                  End Sub
        tmrClose.Start()

        ' Enable drops the approval lock shape: Visio tells the hooked map of it once the Enable marker is handled.
        Dim strMap As String = NewMap("unlicensed.vsdx").FullName

        tmrClose.Stop()
        ' With the licence refused, the model no longer holds a map under the document's path.
        Assert.False(AddInModel().Maps.IsLoaded(strMap))
    End Sub

    <Fact>
    Public Sub ShapeAdded_ASecondNodeOnAPageIsDeleted()
        Dim docMap As Visio.Document = NewMap("nodes.vsdx")
        Dim pagMap As Visio.Page = docMap.Pages(1)
        Dim shpFirst As Visio.Shape = AddShape(pagMap, "Node", 1)
        Dim shpSecond As Visio.Shape = AddShape(pagMap, "Node", 3)

        ' The sink sees the shapes in drawing order, so the first Node is accepted and the second
        ' is the one removed.
        CallSink(docMap, "pagObj_ShapeAdded", pagMap, shpFirst)
        CallSink(docMap, "pagObj_ShapeAdded", pagMap, shpSecond)

        Dim objMapPage As MapPage = AddInModel().Maps.Item(docMap.FullName).MapPages(1)
        Assert.DoesNotContain(shpSecond, pagMap.Shapes.Cast(Of Visio.Shape))
        ' The page's node is the first shape, matched by its GUID unique ID.
        Assert.Equal(shpFirst.UniqueID(Visio.VisUniqueIDArgs.visGetGUID), objMapPage.Node.UniqueID)
    End Sub

    <Fact>
    Public Sub ConnectionsAdded_ActivityToDeliverableMakesAnOutput()
        Dim docMap As Visio.Document = NewMap("connected.vsdx")
        Dim pagMap As Visio.Page = docMap.Pages(1)
        Dim shpActivity As Visio.Shape = AddShape(pagMap, "Activity", 1)
        Dim shpDeliverable As Visio.Shape = AddShape(pagMap, "Deliverable", 4)
        CallSink(docMap, "pagObj_ShapeAdded", pagMap, shpActivity)
        CallSink(docMap, "pagObj_ShapeAdded", pagMap, shpDeliverable)

        mappVisio.EventsEnabled = 0
        Dim shpConnector As Visio.Shape = pagMap.DrawRectangle(2, 4, 4, 4.1)
        ' OneD set to -1 makes the rectangle a one-dimensional shape, giving it the BeginX and
        ' EndX cells used for gluing.
        shpConnector.OneD = -1
        ' Each end is glued to the middle of its shape (0.5, 0.5 of width and height): the begin
        ' on the activity, the end on the deliverable. This direction is what the test expects to
        ' yield an output.
        shpConnector.Cells("BeginX").GlueToPos(shpActivity, 0.5, 0.5)
        shpConnector.Cells("EndX").GlueToPos(shpDeliverable, 0.5, 0.5)
        mappVisio.EventsEnabled = -1
        CallSink(docMap, "pagObj_ConnectionsAdded", pagMap, shpConnector.Connects)

        Dim objMapPage As MapPage = AddInModel().Maps.Item(docMap.FullName).MapPages(1)
        ' Activities and deliverables on a map page are indexed by their shapes' GUID unique IDs.
        Dim objActivity As Activity = objMapPage.Activities(shpActivity.UniqueID(Visio.VisUniqueIDArgs.visGetGUID))
        Assert.Contains(shpDeliverable.UniqueID(Visio.VisUniqueIDArgs.visGetGUID), objActivity.Outputs.Cast(Of Deliverable).Select(Function(d) d.UniqueID))
    End Sub

    <Fact>
    Public Sub DocumentOpened_AMapLockedByAnotherVisioKeepsItsLockFile()
        Dim strFile As String = Path.Combine(mstrFolder, "locked.vsdx")
        Dim docMap As Visio.Document = NewMap("locked.vsdx")
        ' The map is saved and closed, so the file is next opened from disk, through the add-in,
        ' while a lock file already exists.
        docMap.Save()
        docMap.Close()
        ' The distributed-locking switch is set under this key and removed again in Finally, so
        ' other tests run without locking.
        Using keyAE As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition")
            keyAE.SetValue("Enable Distributed File Locking", "True")
            Try
                ' Another Visio of the same user has the map open.
                FileSupport.CreateLockFile(strFile)

                ' The add-in closes it and opens it read-only, which the user then closes.
                mappVisio.Documents.Open(strFile)
                ' The read-only copy and any other open document are closed in reverse order.
                For intDoc As Integer = mappVisio.Documents.Count To 1 Step -1
                    mappVisio.Documents(intDoc).Close()
                Next

                ' The lock belongs to the other Visio, so closing this session's copy must leave
                ' its lock file in place.
                Assert.True(File.Exists(FileSupport.GetLockFileName(strFile)))
            Finally
                keyAE.DeleteValue("Enable Distributed File Locking", False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Save_WritesTheMapIntoTheSolutionXml()
        Dim docMap As Visio.Document = NewMap("saved.vsdx")

        ' The save makes the Process Navigator solution XML element hold a Map with its pages, as
        ' the checks below expect.
        docMap.Save()

        Assert.Contains("<Map", docMap.SolutionXMLElement("Process Navigator"))
        Assert.Contains("MapPage", docMap.SolutionXMLElement("Process Navigator"))
    End Sub

End Class
