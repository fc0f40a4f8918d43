Imports System.IO
Imports System.Windows.Forms
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit

' Part 001, jobs 5 to 8 (replace hyperlinks, replace data, replace shapes, off-page connectors):
' behind the licence check, each class called as its frmMain menu handler calls it, on maps drawn
' from the shipped template. The Analyst Edition queues its changes in the files; the result is
' checked in the map as the Analyst Edition reads it from its file again.
<Collection("AnalystEdition")>
Public Class UpdateJobsTests
    Implements IDisposable

    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvxupd_" & Guid.NewGuid().ToString("N"))

    Private Shared sblnDbg As Boolean
    Public Sub New()
        If sblnDbg Then Return
        sblnDbg = True
        AddHandler gEventProgress.ProgressException, Sub(a, ex) Console.WriteLine("DBG " & a & ex.ToString())
        AddHandler gEventProgress.ProgressExceptionFromString, Sub(a, ex) Console.WriteLine("DBG " & a & ex)
        AddHandler gProcessObjects.EventProgress.ProgressException, Sub(a, ex) Console.WriteLine("DBG " & a & ex.ToString())
        AddHandler gProcessObjects.EventProgress.ProgressExceptionFromString, Sub(a, ex) Console.WriteLine("DBG " & a & ex)
        AddHandler gEventProgress.ProgressDisplayMessage, Sub(a, st) Console.WriteLine("MSG " & a)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub ReplaceHyperlinkChangesTheLinksOfTheMapsThatHoldTheText()
        Dim strOrder As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {},
                                         onPage:=Sub(p) p.Activities.Cast(Of Activity)().Single().HyperlinkAddress = "http://old.example/orders/approve.htm")
        LoadMaps(mFolder)

        Dim objUpdate As New clsFileUpdate
        objUpdate.ReplaceHyperlink("old.example", "intranet.example", False)
        Assert.Equal("http://intranet.example/orders/approve.htm", Reloaded(strOrder).Activities.Cast(Of Activity)().Single().HyperlinkAddress)
    End Sub

    <Fact>
    Public Sub ReplaceDataSetsTheChosenPropertyOfEveryActivity()
        Dim strOrder As String = MakeMap(mFolder, "order.vsdx", {"Approve order", "Ship goods"}, {})
        LoadMaps(mFolder)
        Dim encActivity As New Encyclopaedia
        encActivity.Add("Description", "Description")

        Dim objReplaceData As New clsDataReplace
        objReplaceData.ReplaceData("*", "Checked by finance", False, encActivity, New Encyclopaedia, New Encyclopaedia, False)

        Assert.All(Reloaded(strOrder).Activities.Cast(Of Activity)(), Sub(a) Assert.Equal("Checked by finance", a.Properties.Item("Description").Value))
    End Sub

    <Fact>
    Public Sub ReplaceShapesQueuesTheJobInTheMapAndPassesItThroughVisio()
        Dim strOrder As String = MakeMap(mFolder, "order.vsdx", {"Approve order"}, {})
        LoadMaps(mFolder)
        Dim lviJob As New ListViewItem({"Activity", "Decision", "True", "False", "Renvarex Process Map.vssx"})
        Dim colJobs As New Collection From {New ReplaceShapeJobItem(lviJob)}
        Dim dtmBefore As Date = File.GetLastWriteTimeUtc(strOrder)

        Dim objFileUpdate As New clsFileUpdate
        objFileUpdate.ReplaceShapes(colJobs, "Renvarex Process Map.vssx", False, "")

        ' Visio applies the replacement through the Mapping Edition add-in when it opens the map;
        ' the Analyst Edition's part is the queued job and the map saved through Visio.
        Using objFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(strOrder, FileAccess.Read, False)
            Dim objJob As ReplaceShapeLTPItem = Assert.Single(New LoadTimeProcessingInterface(objFile).ReadReplaceShapes())
            Assert.Equal({"Activity", "Decision"}, {objJob.Find, objJob.Replace})
        End Using
        Assert.True(File.GetLastWriteTimeUtc(strOrder) > dtmBefore)
    End Sub

    <Fact>
    Public Sub RefreshOffPageConnectorsLinksAnOutputToTheMapThatTakesItIn()
        Dim strSell As String = MakeMap(mFolder, "sell.vsdx", {"Take order"}, {"Order"}, {"Take order>Order"})
        MakeMap(mFolder, "ship.vsdx", {"Ship goods"}, {"Order"}, {"Order>Ship goods"})
        LoadMaps(mFolder)

        Dim objOPCs As New clsOpc
        objOPCs.RefreshOpcLinks2()

        Dim objOrder As Deliverable = Reloaded(strSell).Deliverables.Cast(Of Deliverable)().Single()
        Assert.Contains(objOrder.OffPageConnections.Cast(Of Hyperlink)(), Function(h) h.Address.EndsWith("ship.vsdx"))
    End Sub

End Class
