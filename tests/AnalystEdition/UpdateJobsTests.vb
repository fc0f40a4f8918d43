Imports System.IO
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit

' Part 001, replace hyperlinks, replace data and refresh off-page connectors:
' behind the licence check, each class called as its frmMain menu handler calls it, on maps drawn
' from the shipped template. The Analyst Edition queues its changes in the files; the result is
' checked in the map as the Analyst Edition reads it from its file again.
<Collection("AnalystEdition")>
Public Class UpdateJobsTests
    Implements IDisposable

    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvxupd_" & Guid.NewGuid().ToString("N"))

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
    Public Sub RefreshOffPageConnectorsLinksAnOutputToTheMapThatTakesItIn()
        ' Only deliverables marked internal to the process are linked across maps.
        Dim MarkInternal As Action(Of MapPage) = Sub(p) p.Deliverables.Cast(Of Deliverable)().Single().InternalStatus = Deliverable.trInternalStatus.trInternal
        Dim strSell As String = MakeMap(mFolder, "sell.vsdx", {"Take order"}, {"Order"}, {"Take order>Order"}, onPage:=MarkInternal)
        MakeMap(mFolder, "ship.vsdx", {"Ship goods"}, {"Order"}, {"Order>Ship goods"}, onPage:=MarkInternal)
        LoadMaps(mFolder)

        Dim objOPCs As New clsOpc
        objOPCs.RefreshOpcLinks2()

        Dim objOrder As Deliverable = Reloaded(strSell).Deliverables.Cast(Of Deliverable)().Single()
        Assert.Contains(objOrder.OffPageConnections.Cast(Of Hyperlink)(), Function(h) h.Address.EndsWith("ship.vsdx"))
    End Sub

End Class
