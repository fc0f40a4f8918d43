Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Xunit

' Part 001: start-up and its licence gate, the map list, the logging switches, and the jobs
' through the classes as frmMain and clsTaskManager call them (behind the licence check).
<Collection("AnalystEdition")>
Public Class AnalystEditionTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own GUID-named folder
    ''' under the temp path.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvx001_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mFolder)
    End Sub

    <Fact>
    Public Sub MainWithNoLicenceShowsTheWindowThenTheActivationDialogAndEnds()
        Dim blnDialogSeen As Boolean = False
        Dim blnMainShown As Boolean = False
        ' This is a Windows Forms timer. Its ticks run on the UI thread only while a message loop
        ' is pumping, which here is the loop that mdlMain.Main runs.
        Dim tmrCloser As New Timer With {.Interval = 200}
        AddHandler tmrCloser.Tick, Sub()
                                       ' The list is copied first because closing a form changes
                                       ' Application.OpenForms during the walk.
                                       For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If frm.GetType().Name = "frmActivation" Then
                                               ' The main window's visibility is read while the
                                               ' activation dialog is open. This proves the window
                                               ' was shown before the dialog appeared.
                                               blnMainShown = mdlMain.gfrmMainMDI IsNot Nothing AndAlso mdlMain.gfrmMainMDI.Visible
                                               blnDialogSeen = True
                                               ' Closing the dialog is what lets mdlMain.Main
                                               ' return. Without it the test would block.
                                               frm.Close()
                                           End If
                                       Next
                                   End Sub
        tmrCloser.Start()
        Try
            mdlMain.Main()
        Finally
            tmrCloser.Stop()
            ' gfrmMainMDI is shared module state. Clearing it stops the next test in the
            ' collection from seeing this run's window.
            If mdlMain.gfrmMainMDI IsNot Nothing Then mdlMain.gfrmMainMDI.Dispose()
            mdlMain.gfrmMainMDI = Nothing
        End Try
        Assert.True(blnDialogSeen)
        Assert.True(blnMainShown)
    End Sub

    <Fact>
    Public Sub InitialiseFormListsBothMapsOfTheMultiMapRoot()
        ' Empty files are enough here. One map sits at the root and one in a subfolder, and the
        ' expected count of 2 requires the search to reach into subfolders.
        File.WriteAllText(Path.Combine(mFolder, "Order to Cash.vsdx"), "")
        Directory.CreateDirectory(Path.Combine(mFolder, "Finance"))
        File.WriteAllText(Path.Combine(mFolder, "Finance", "Close the Books.vsdx"), "")
        ProcessNavigatorSupport.MultiMapRoot(True) = mFolder
        mdlMain.gfrmMainMDI = New frmMain
        Try
            mdlMain.gfrmMainMDI.InitialiseForm()
            ' SubItems(1) is the column the map name is read from. StartsWith allows for whatever
            ' text follows the name.
            Dim colNames As List(Of String) = mdlMain.gfrmMainMDI.lvwMaps.Items.Cast(Of ListViewItem).Select(Function(lvi) lvi.SubItems(1).Text).ToList()
            Assert.Equal(2, colNames.Count)
            Assert.Contains(colNames, Function(n) n.StartsWith("Order to Cash"))
            Assert.Contains(colNames, Function(n) n.StartsWith("Close the Books"))
        Finally
            mdlMain.gfrmMainMDI.Dispose()
            mdlMain.gfrmMainMDI = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub TheProgressLogSwitchWritesTheProgressLog()
        ' The program is started as a user starts it, with /P:; the start-up messages reach the
        ' file before the licence dialog, and the run is then ended. The log is named relative to
        ' the working folder: a value that starts with "/" reads as the next switch.
        Dim strLog As String = Path.Combine(mFolder, "progress.log")
        Dim strText As String = ""
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" /P:progress.log", GetType(frmMain).Assembly.Location))
        psi.UseShellExecute = False
        psi.WorkingDirectory = mFolder
        ' Pointing HOME at the test folder keeps anything the child process keeps under the user's
        ' home inside this test's folder.
        psi.EnvironmentVariables("HOME") = mFolder
        Using prc As Process = Process.Start(psi)
            ' The log is polled every 250 ms for up to 90 seconds, stopping as soon as the
            ' start-up message appears.
            Dim dteEnd As Date = Now.AddSeconds(90)
            Do While Now < dteEnd AndAlso Not strText.Contains("Searching for Process Maps")
                Threading.Thread.Sleep(250)
                If File.Exists(strLog) Then
                    ' FileShare.ReadWrite lets the test read the log while the still-running child
                    ' has it open for writing.
                    Using srLog As New StreamReader(New FileStream(strLog, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        strText = srLog.ReadToEnd()
                    End Using
                End If
            Loop
            ' The child is killed if it is still running when polling stops.
            If Not prc.HasExited Then prc.Kill()
        End Using
        Assert.Contains("Searching for Process Maps", strText)
    End Sub

    <Fact>
    Public Sub WithoutADisplayTheTaskSetRunsAsAScheduledRunAndEnds()
        ' A scheduled run: no display, so no window; the task set runs and the program ends.
        File.WriteAllText(Path.Combine(mFolder, "tasks.xml"), "<ProcessNavigator><TaskSets><TaskSet Name=""Nightly""><Task Type=""SETMULTIMAPROOT"" NewFolder=""" & mFolder & """/></TaskSet></TaskSets></ProcessNavigator>")
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" /TaskSet:Nightly /TaskFile:tasks.xml /P:progress.log", GetType(frmMain).Assembly.Location))
        psi.UseShellExecute = False
        psi.WorkingDirectory = mFolder
        psi.EnvironmentVariables("HOME") = mFolder
        ' Removing DISPLAY gives the child no display, which is what selects the scheduled,
        ' windowless run.
        psi.EnvironmentVariables.Remove("DISPLAY")
        Using prc As Process = Process.Start(psi)
            ' WaitForExit returns False if the process has not ended within 90 seconds.
            Assert.True(prc.WaitForExit(90000))
        End Using
        Dim strText As String = File.ReadAllText(Path.Combine(mFolder, "progress.log"))
        Assert.Contains("Finished task set Nightly", strText)
        ' Lower-casing the log makes any casing of "error" fail the test.
        Assert.DoesNotContain("error", strText.ToLower())
    End Sub

    <Fact>
    Public Sub ExportToProjectWritesATaskPerActivityLinkedToItsPredecessor()
        Dim strSource As String = Path.Combine(mFolder, "hierarchy.xml")
        Dim strTarget As String = Path.Combine(mFolder, "project.xml")
        ' Sell (ID 1) is a top-level activity with children Take Order (ID 2, UniqueID A2) and
        ' Ship Goods (ID 3). Ship Goods names A2 as its predecessor.
        File.WriteAllText(strSource,
            "<ProcessNavigatorXml><TopLevelActivities>" &
            "<Activity><ID>1</ID><Name>Sell</Name><Children>" &
            "<Activity><ID>2</ID><Name>Take Order</Name><Children/><Predecessors/><UniqueID>A2</UniqueID></Activity>" &
            "<Activity><ID>3</ID><Name>Ship Goods</Name><Children/><Predecessors><UniqueID>A2</UniqueID></Predecessors><UniqueID>A3</UniqueID></Activity>" &
            "</Children><Predecessors/><UniqueID>A1</UniqueID></Activity>" &
            "</TopLevelActivities></ProcessNavigatorXml>")

        clsExportToProject.ExportToProject(strSource, strTarget)

        Dim xmlProject As New XmlDocument
        xmlProject.Load(strTarget)
        Dim nsm As New XmlNamespaceManager(xmlProject.NameTable)
        nsm.AddNamespace("p", "http://schemas.microsoft.com/project")
        Dim colTasks As XmlNodeList = xmlProject.SelectNodes("/p:Project/p:Tasks/p:Task", nsm)
        ' Tasks are expected in document order, with the parent first and then its children.
        Assert.Equal({"Sell", "Take Order", "Ship Goods"}, colTasks.Cast(Of XmlNode).Select(Function(t) t.SelectSingleNode("p:Name", nsm).InnerText).ToArray())
        ' colTasks(2) is Ship Goods. It sits one level below the top-level Sell, hence outline
        ' level 2.
        Assert.Equal("2", colTasks(2).SelectSingleNode("p:OutlineLevel", nsm).InnerText)
        ' The expected "2" is Take Order's ID, not the A2 text the source used to name the
        ' predecessor.
        Assert.Equal("2", colTasks(2).SelectSingleNode("p:PredecessorLink/p:PredecessorUID", nsm).InnerText)
    End Sub

End Class
