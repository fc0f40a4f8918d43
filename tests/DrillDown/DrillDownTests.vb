Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Xunit
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.MappingEdition.Wrapper
Imports Visio = Microsoft.Office.Interop.Visio

''' <summary>
''' Drill-down as the add-in's Drill Down button runs it once the licence check has passed.
''' </summary>
Public Class DrillDownTests

    <Fact>
    Public Sub DrillDown_FromAnActivityMakesItsChildMapPage()
        Dim appVisio As New Visio.Application
        Dim objConnect As New Connect
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "rvx-dd-" & Guid.NewGuid().ToString("N"))
        Using keyME As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition")
            For Each strTip As String In {"Show on Activity", "Show on Node", "Show Double-Click Warning"}
                keyME.SetValue(strTip, "False")
            Next
        End Using
        Directory.CreateDirectory(strFolder)
        objConnect.OnConnection(appVisio, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, New Object() {})
        ' A drawing as the product's template makes it: with the approval lock master.
        Dim docMap As Visio.Document = appVisio.Documents.Add("")
        docMap.Masters.Add().Name = VisioSupport.c_strApprovalLock
        docMap.Masters(VisioSupport.c_strApprovalLock).DrawRectangle(0, 0, 1, 1)
        docMap.SaveAsEx(Path.Combine(strFolder, "parent.vsdx"), 0)
        appVisio.QueueMarkerEvent("PNENABLEDOC")

        appVisio.EventsEnabled = 0
        Dim shpActivity As Visio.Shape = docMap.Pages(1).DrawRectangle(2, 4, 3, 4.5)
        VisioSupport.GetOrMakeCustomProperty(shpActivity, "ShapeType", True, False).Formula = """Activity"""
        shpActivity.Text = "Approve order"
        ' The stencil's Activity carries the hyperlink its drill-down points at.
        shpActivity.AddHyperlink()
        Dim objModel As ProcessModel = GetType(Connect).Assembly.GetType("Renvarex.ProcessNavigator.MappingEdition.Wrapper.mdlMain").GetField("gProcessModel", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim objMapPage As MapPage = objModel.Maps.Item(docMap.FullName).MapPages(1)
        objMapPage.Add(shpActivity)
        Dim objActivity As Activity = objMapPage.Activities(shpActivity.UniqueID(Visio.VisUniqueIDArgs.visGetGUID))

        ' Visio's events stay off: the new page's event handlers are behind the licence check.
        Using objDrillDown As New Renvarex.ProcessNavigator.Common.DrillDown.trInterface(objModel, enumCallingApplication.trMappingEdition)
            objDrillDown.DrillDown(objActivity)
        End Using
        appVisio.EventsEnabled = -1

        Assert.NotNull(objActivity.Node)
        Assert.Equal(2, docMap.Pages.Count)

        docMap.Close()
        objConnect.OnBeginShutdown(New Object() {})
        Directory.Delete(strFolder, True)
    End Sub

End Class
