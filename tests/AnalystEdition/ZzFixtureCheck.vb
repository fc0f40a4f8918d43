Imports System.IO
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit
Public Class ZzFixtureCheck
    <Fact>
    Public Sub Loads()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "rvxfx_" & Guid.NewGuid().ToString("N"))
        MakeMap(strFolder, "order.vsdx", {"Approve order"}, {"Order", "Invoice"}, {"Order>Approve order", "Approve order>Invoice"}, "Sell")
        LoadMaps(strFolder)
        Dim objMap As Map = gProcessObjects.Maps.Item(Path.Combine(strFolder, "order.vsdx"))
        Dim objActivity As Activity = Assert.Single(objMap.Activities.Cast(Of Activity)())
        Assert.Equal("Order", Assert.Single(objActivity.IDEFInputs.Cast(Of Deliverable)()).Name)
        Assert.Equal("Invoice", Assert.Single(objActivity.Outputs.Cast(Of Deliverable)()).Name)
        Assert.Equal("Sell", objMap.MapPages(1).Node.Name)
        UnloadMaps()
    End Sub
End Class
