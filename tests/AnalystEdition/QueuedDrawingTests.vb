Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.DataAccess.VisioFileInterface
Imports Xunit
Imports Visio = Microsoft.Office.Interop.Visio

' Part 001 jobs whose drawing the Mapping Edition does (generate from Excel, the same path as import from a
' catalogue; replace shapes): behind the licence check the Analyst Edition writes the map with its queued
' load-time actions, then Visio opens the map with the add-in connected (as the host example stubs/VisioHost does)
' and the add-in applies the queue and clears it.
<Collection("AnalystEdition")>
Public Class QueuedDrawingTests
    Implements IDisposable

    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvxltp_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mcolProblems As New List(Of String)
    Private ReadOnly mtmrAnswer As New Timer With {.Interval = 300}

    Public Sub New()
        Directory.CreateDirectory(mFolder)
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Analyst Edition").SetValue("Rollbacks", mFolder & "_Rollbacks")
        ' What the add-in asks of a user as it draws the queue: the drop tips of the shapes it adds, closed, and its
        ' connectivity rules on a connector from one activity to the next, answered No (the connector stays).
        AddHandler mtmrAnswer.Tick, Sub() Array.ForEach(Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Name = "frmDrop" OrElse f.Name = "frmValidConnection").ToArray(), Sub(f) f.Close())
        mtmrAnswer.Start()
        For Each objEventProgress As HelperEventProgress In {gEventProgress, gProcessObjects.EventProgress}
            AddHandler objEventProgress.ProgressException, Sub(s, ex) mcolProblems.Add(s & ": " & ex.ToString())
            AddHandler objEventProgress.ProgressExceptionFromString, Sub(s, d) mcolProblems.Add(s & ": " & d)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        UnloadMaps()
        mtmrAnswer.Dispose()
    End Sub

    ''' <summary>
    ''' Visio as a user starts it on the map, with the Mapping Edition add-in registered as its install registers it (the
    ''' test output holds it when the MappingEdition folder is built too): Visio connects the add-in, opens, saves and
    ''' closes the drawing, and shuts the add-in down as it quits.
    ''' </summary>
    Private Sub OpenInVisio(ByVal strMap As String)
        RegisterAddIn(True)
        Dim appVisio As New Visio.Application
        Try
            Dim objME As ProcessModel = GetType(ProcessModel).Assembly.GetType("Renvarex.ProcessNavigator.Common.ProcessObjects.mdlMain").GetField("gProcessModel", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
            AddHandler objME.EventProgress.ProgressException, Sub(s, ex) mcolProblems.Add("ME " & s & ": " & ex.ToString())
            AddHandler objME.EventProgress.ProgressExceptionFromString, Sub(s, d) mcolProblems.Add("ME " & s & ": " & d)
            Dim docMap As Visio.Document = appVisio.Documents.Open(strMap)
            docMap.Save()
            docMap.Close()
        Finally
            appVisio.Quit()
            RegisterAddIn(False)
        End Try
    End Sub

    Friend Shared Sub RegisterAddIn(ByVal blnRegister As Boolean)
        ' The add-in's jobs begin behind its own licence check.
        PassedLicenceCheck(blnRegister)
        If blnRegister Then
            Registry.CurrentUser.CreateSubKey("Software\Microsoft\Visio\Addins\trMEWrapper_Net.Connect").SetValue("LoadBehavior", 3)
        Else
            Registry.CurrentUser.DeleteSubKey("Software\Microsoft\Visio\Addins\trMEWrapper_Net.Connect")
        End If
    End Sub

    Private Shared Function QueuedActions(ByVal strMap As String) As Boolean
        Using objFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(strMap, FileAccess.Read)
            Return New LoadTimeProcessingInterface(objFile).HasItems
        End Using
    End Function

    <Fact>
    Public Sub ReplaceShapesSwapsTheMasterWhenVisioOpensTheMap()
        Dim strMap As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order"})
        ' Visio is closed on the drawn map, as a user leaves it.
        gProcessObjects.CloseVisio()
        LoadMaps(mFolder)
        Dim strStencil As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Process Navigator", "Templates and Stencils", "Renvarex", "Renvarex Process Map.vssx")
        Dim colJobs As New Collection
        colJobs.Add(New ReplaceShapeJobItem(New ListViewItem({"Activity", "Decision", "True", "False", strStencil})))
        colJobs.Add(New ReplaceShapeJobItem(New ListViewItem({"Deliverable", "Decision", "True", "False", strStencil})))

        Dim objUpdate As New clsFileUpdate
        objUpdate.ReplaceShapes(colJobs, strStencil, False, "")
        Assert.True(QueuedActions(strMap), String.Join(Environment.NewLine, mcolProblems))

        OpenInVisio(strMap)

        Assert.False(QueuedActions(strMap), String.Join(Environment.NewLine, mcolProblems))
        Dim appVisio As New Visio.Application
        Dim docMap As Visio.Document = appVisio.Documents.Open(strMap)
        Assert.Equal({"ApprovalLock", "Decision", "Decision"}, docMap.Pages(1).Shapes.Cast(Of Visio.Shape)().Where(Function(s) s.Master IsNot Nothing).Select(Function(s) s.Master.Name).OrderBy(Function(s) s))
        appVisio.Quit()
        Assert.Equal("", String.Join(Environment.NewLine, mcolProblems))
    End Sub

    <Fact>
    Public Sub ReplaceShapesWithNoReplacementDeletesEveryShapeOfTheMaster()
        Dim strMap As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {"Order", "Invoice"})
        gProcessObjects.CloseVisio()
        LoadMaps(mFolder)
        Dim strStencil As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Process Navigator", "Templates and Stencils", "Renvarex", "Renvarex Process Map.vssx")
        Dim colJobs As New Collection
        colJobs.Add(New ReplaceShapeJobItem(New ListViewItem({"Deliverable", "", "True", "False", strStencil})))

        Dim objUpdate As New clsFileUpdate
        objUpdate.ReplaceShapes(colJobs, strStencil, False, "")
        OpenInVisio(strMap)

        Dim appVisio As New Visio.Application
        Dim docMap As Visio.Document = appVisio.Documents.Open(strMap)
        Assert.Equal({"Activity", "ApprovalLock"}, docMap.Pages(1).Shapes.Cast(Of Visio.Shape)().Where(Function(s) s.Master IsNot Nothing).Select(Function(s) s.Master.Name).OrderBy(Function(s) s))
        appVisio.Quit()
    End Sub

    ''' <summary>
    ''' Generate from Excel on a workbook of two activities, the second following the first, in a plain run with the
    ''' add-in registered: the Visio the job starts to save the new map connects it, and it draws the map from the
    ''' temporary catalogue before the job deletes it. Returns the map.
    ''' </summary>
    Private Function GenerateFromExcelWithTheAddIn() As String
        MakeWorkbook(Path.Combine(mFolder, "sales.xlsx"), New String() {"Activity", "A1", "Take order", ""}, New String() {"Activity", "A2", "Ship goods", "A1"})
        LoadMaps(mFolder)
        RegisterAddIn(True)
        Try
            Dim objGenerate As New GenerateFilesFromExcel
            objGenerate.GenerateFilesFromExcelInDirectory(mFolder)
        Finally
            RegisterAddIn(False)
        End Try
        Return Directory.GetFiles(mFolder).Single(Function(f) f.ToUpper().EndsWith(".VSDM"))
    End Function

    <Fact>
    Public Sub GenerateFromExcelDrawsTheActivitiesOfTheWorkbook()
        Dim strMap As String = GenerateFromExcelWithTheAddIn()

        Assert.False(QueuedActions(strMap), String.Join(Environment.NewLine, mcolProblems))
        Assert.Equal({"Ship goods", "Take order"}, Reloaded(strMap).Activities.Cast(Of Activity)().Select(Function(a) a.Name).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub GenerateFromExcelSavesTheRelationshipsOfTheFirstDrawing()
        Dim strMap As String = GenerateFromExcelWithTheAddIn()

        Assert.Equal(1, Reloaded(strMap).MapPages(1).Relationships.Count)
    End Sub

    <Fact>
    Public Sub RefreshOffPageConnectorsDrawsTheConnectorWithItsHyperlinkWhenVisioOpensTheMap()
        Dim MarkInternal As Action(Of MapPage) = Sub(p) p.Deliverables.Cast(Of Deliverable)().Single().InternalStatus = Deliverable.trInternalStatus.trInternal
        Dim strSell As String = MakeMap(mFolder, "sell.vsdx", {"Take order"}, {"Order"}, {"Take order>Order"}, onPage:=MarkInternal)
        MakeMap(mFolder, "ship.vsdx", {"Ship goods"}, {"Order"}, {"Order>Ship goods"}, onPage:=MarkInternal)
        gProcessObjects.CloseVisio()
        LoadMaps(mFolder)
        Dim objOPCs As New clsOpc
        objOPCs.RefreshOpcLinks2()

        OpenInVisio(strSell)

        Dim appVisio As New Visio.Application
        Dim shpOPC As Visio.Shape = appVisio.Documents.Open(strSell).Pages(1).Shapes.Cast(Of Visio.Shape)().Single(Function(s) s.CellExists("Prop.ShapeType", 0) <> 0 AndAlso s.Cells("Prop.ShapeType").ResultStr("") = "OffPageConnector2")
        Assert.EndsWith("ship.vsdx", shpOPC.Hyperlinks(0).Address)
        appVisio.Quit()
    End Sub

End Class
