Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Microsoft.Win32
Imports Xunit
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.MappingEdition.Wrapper
Imports Visio = Microsoft.Office.Interop.Visio

''' <summary>
''' Drill-down as the add-in's Drill Down button runs it once the licence check has passed, on a map
''' the add-in has hooked. A message box or dialog the drill-down shows is closed and fails the test.
''' </summary>
Public Class DrillDownTests
    Implements IDisposable

    Private ReadOnly mappVisio As New Visio.Application
    Private ReadOnly mobjConnect As New Connect
    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "rvx-dd-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mcolShown As New List(Of String)
    Private ReadOnly mtmrClose As New Timer With {.Interval = 200}

    Public Sub New()
        Using keyME As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition")
            For Each strTip As String In {"Show on Activity", "Show on Node", "Show Double-Click Warning"}
                keyME.SetValue(strTip, "False")
            Next
        End Using
        ' The install's folder and Visio 2013 or later, as start.sh registers them (the add-in adds the install's
        ' templates and stencils folder to Visio's StencilPaths).
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Renvarex\Process Navigator").SetValue("Installation Folder", AppDomain.CurrentDomain.BaseDirectory)
        Registry.ClassesRoot.CreateSubKey(".vsd").SetValue("", "Visio.Drawing.15")
        Registry.ClassesRoot.CreateSubKey("Visio.Drawing\CurVer").SetValue("", "Visio.Drawing.15")
        ' As the options dialog records them: the shipped stencil the node is dropped from and the
        ' template a new map is made from.
        ProcessNavigatorSupport.StencilFileName = Shipped("Renvarex Process Map.vssx")
        ProcessNavigatorSupport.TemplateFileName = Shipped("Renvarex Process Map.vstx")
        Directory.CreateDirectory(mstrFolder)
        mobjConnect.OnConnection(mappVisio, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, New Object() {})
        PassedLicenceCheck(True)
        AddHandler mtmrClose.Tick, Sub()
                                       For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToArray()
                                           mcolShown.Add(frmOpen.GetType().Name & ": " & frmOpen.Text)
                                           frmOpen.Close()
                                       Next
                                   End Sub
        mtmrClose.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mtmrClose.Dispose()
        For intDoc As Integer = mappVisio.Documents.Count To 1 Step -1
            mappVisio.Documents(intDoc).Close()
        Next
        mobjConnect.OnBeginShutdown(New Object() {})
        PassedLicenceCheck(False)
        Using keyME As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition", True)
            keyME.DeleteValue("Stencil File", False)
            keyME.DeleteValue("Template File", False)
        End Using
        ' The folder stays: Mono's file dialog keeps it as its last folder, and from a deleted one a later dialog
        ' of the run opens on a Desktop folder that is not there.
    End Sub

    ''' <summary>A file of the shipped templates and stencils, found in the source tree beside this test.</summary>
    Private Shared Function Shipped(ByVal strFile As String, <CallerFilePath> Optional ByVal strThisFile As String = "") As String
        Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(strThisFile), "..", "..", "Renvarex.ProcessNavigator.AnalystEdition", "Templates and Stencils", "Renvarex", strFile))
    End Function

    Private Function AddInModel() As ProcessModel
        Return GetType(Connect).Assembly.GetType("Renvarex.ProcessNavigator.MappingEdition.Wrapper.mdlMain").GetField("gProcessModel", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    ''' <summary>A saved drawing made a map by the Enable marker, with an activity added as the page's sink adds it.</summary>
    Private Function NewActivity(ByVal strName As String) As Activity
        ' A new drawing, as File > New makes it.
        Dim docMap As Visio.Document = mappVisio.Documents.Add("")
        docMap.SaveAsEx(Path.Combine(mstrFolder, "parent.vsdx"), 0)
        mappVisio.QueueMarkerEvent("PNENABLEDOC")

        ' Visio's events stay off: the new shapes' event handlers are behind the licence check.
        mappVisio.EventsEnabled = 0
        Dim shpActivity As Visio.Shape = docMap.Pages(1).DrawRectangle(2, 4, 3, 4.5)
        VisioSupport.GetOrMakeCustomProperty(shpActivity, "ShapeType", True, False).Formula = """Activity"""
        shpActivity.Text = strName
        Dim objMapPage As MapPage = AddInModel().Maps.Item(docMap.FullName).MapPages(1)
        objMapPage.Add(shpActivity)
        Return objMapPage.Activities(shpActivity.UniqueID(Visio.VisUniqueIDArgs.visGetGUID))
    End Function

    Private Sub DrillDown(ByVal objElement As Object)
        Using objDrillDown As New Renvarex.ProcessNavigator.Common.DrillDown.trInterface(AddInModel(), enumCallingApplication.trMappingEdition)
            AddHandler objDrillDown.EventProgress.ProgressDisplayMessage, Sub(strMessage, intStrength) mcolShown.Add(strMessage)
            objDrillDown.DrillDown(objElement)
        End Using
        mappVisio.EventsEnabled = -1
    End Sub

    <Fact>
    Public Sub DrillDown_FromAnActivityMakesItsChildMapPage()
        Dim objActivity As Activity = NewActivity("Approve order")
        ' The activity's properties form stores its basic option, Drill-down, so.
        objActivity.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownDefault)

        DrillDown(objActivity)

        Assert.Empty(mcolShown)
        Assert.NotNull(objActivity.Node)
        Assert.Equal(2, objActivity.ParentMap.Document.Pages.Count)
        Assert.Equal(objActivity.Node.MapPage.Name, objActivity.HyperlinkSubAddress)
    End Sub

    <Fact>
    Public Sub DrillDown_ExternalMakesTheChildMapFileWithItsNode()
        ' An activity with no drill-down set drills to an external file; the target is named as the
        ' properties form names it.
        ' The child map is a copy of the installed template; opened, it docks the stencil installed beside it.
        Dim strInstalled As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Process Navigator", "Templates and Stencils", "Renvarex")
        ProcessNavigatorSupport.TemplateFileName = Path.Combine(strInstalled, "Renvarex Process Map.vstx")
        Dim objActivity As Activity = NewActivity("Ship order")
        Assert.Equal(ElementBase.enumDrillDownBehaviour.trDrillDownExternal, objActivity.DrillDownBehaviour)
        objActivity.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownExternal, "child.vsdx")

        DrillDown(objActivity)

        Assert.Empty(mcolShown)
        ' The node is looked up as the drill-down looks it up, without the link-back check.
        Dim objNode As Node = objActivity.Node(False)
        Assert.Equal(Path.Combine(mstrFolder, "child.vsdx"), objNode.ParentMap.FullPathAndFileName, ignoreCase:=True)
        Assert.True(File.Exists(Path.Combine(mstrFolder, "child.vsdx")))
        Assert.Equal("child.vsdx", objActivity.HyperlinkAddress)
        Assert.Equal(objNode.MapPage.Name, objActivity.HyperlinkSubAddress)
        Dim strDocked As String() = Nothing
        mappVisio.Windows.Cast(Of Visio.Window).First(Function(w) w.Document Is objNode.ParentMap.Document).DockedStencils(strDocked)
        Assert.Equal({Path.Combine(strInstalled, "Renvarex Process Map.vssx")}, strDocked)
    End Sub

    <Fact>
    Public Sub DrillDown_FromTheButtonDrillsIntoTheSelectedActivity()
        Dim objActivity As Activity = NewActivity("Pack order")
        objActivity.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownDefault)
        mappVisio.ActiveWindow.Select(objActivity.Source, Visio.VisSelectArgs.visSelect)

        ' The Drill Down button and a double-click queue PNDRILLDOWN; past the licence check the
        ' add-in drills down with no element, so from the shape selected in Visio.
        DrillDown(Nothing)

        Assert.Empty(mcolShown)
        Assert.NotNull(objActivity.Node)
    End Sub

    <Fact>
    Public Sub DrillDown_IntoAnActivityLinkedToItsChildMapGoesToTheChildPage()
        Dim objActivity As Activity = NewActivity("Bill order")
        objActivity.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownDefault)
        DrillDown(objActivity)
        ' Back on the parent page, the activity now linked to its child map is drilled into from the Drill Down button.
        mappVisio.ActiveWindow.Page = objActivity.MapPage.Name
        mappVisio.ActiveWindow.Select(objActivity.Source, Visio.VisSelectArgs.visSelect)

        mappVisio.QueueMarkerEvent("PNDRILLDOWN")

        Assert.Empty(mcolShown)
        Assert.Equal(objActivity.Node.MapPage.Name, mappVisio.ActivePage.Name)
    End Sub

    <Fact>
    Public Sub DrillDown_CancelInTheTargetFileDialogLeavesTheMapAsItWas()
        ' An activity with no drill-down set and no target file: the user is asked for one and cancels.
        Dim objActivity As Activity = NewActivity("Return order")

        DrillDown(objActivity)

        ' No exception; the drill-down then reports, as written, that no node was made.
        Assert.Equal("DialogForm: Select the target file for the drill-down", mcolShown.First())
        Assert.Equal("", objActivity.HyperlinkAddress)
        Assert.Equal(1, objActivity.ParentMap.Document.Pages.Count)
    End Sub

    <Fact>
    Public Sub DrillDown_AgainIntoAnActivityLinkedToItsChildMapFileGoesToTheChildPage()
        Dim objActivity As Activity = NewActivity("Invoice order")
        objActivity.SetDrillDownBehaviour(ElementBase.enumDrillDownBehaviour.trDrillDownExternal, "child.vsdx")
        DrillDown(objActivity)
        ' Back in the parent map's window, the activity now linked to its child map file is drilled into from the Drill Down button.
        mappVisio.Windows.Cast(Of Visio.Window).First(Function(w) w.Document Is objActivity.ParentMap.Document).Activate()
        mappVisio.ActiveWindow.Select(objActivity.Source, Visio.VisSelectArgs.visSelect)

        mappVisio.QueueMarkerEvent("PNDRILLDOWN")

        Assert.Empty(mcolShown)
        Assert.Equal(Path.Combine(mstrFolder, "child.vsdx"), mappVisio.ActiveDocument.FullName, ignoreCase:=True)
        Assert.Equal(objActivity.Node(False).MapPage.Name, mappVisio.ActivePage.Name)
    End Sub

End Class
