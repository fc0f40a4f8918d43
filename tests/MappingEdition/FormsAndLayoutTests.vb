Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.MappingEdition.Wrapper
Imports Visio = Microsoft.Office.Interop.Visio

''' <summary>
''' Mapping Edition jobs 31, 32 and 34 (layout, shape properties, options, progress, help) through the
''' add-in connected to the stand-in Visio. Screens the licence gates start behind the check, where
''' mdlInterface goes once it has passed.
''' </summary>
Public Class FormsAndLayoutTests
    Implements IDisposable

    ''' <summary>
    ''' The Visio application the add-in connects to; each test instance has its own, and Dispose
    ''' closes every document still open in it.
    ''' </summary>
    Private ReadOnly mappVisio As New Visio.Application
    ''' <summary>
    ''' Connected in the constructor through OnConnection and Ribbon_Load and shut down in Dispose
    ''' with OnBeginShutdown; Press and the OnAction_* calls drive the add-in through it.
    ''' </summary>
    Private ReadOnly mobjConnect As New Connect
    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "rvx-fl-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Set from a timer tick when answering a dialog throws; that exception happens inside the
    ''' dialog's message loop and would not reach the test, so Dispose rethrows it wrapped.
    ''' </summary>
    Private mexAnswer As Exception
    ''' <summary>
    ''' Collects errors that forms report through progress events instead of throwing; Dispose
    ''' asserts the list is empty, so a reported error fails the test too.
    ''' </summary>
    Private ReadOnly mcolProblems As New List(Of String)

    Public Sub New()
        ' Every tip setting is written as "False" before each test so no tip dialog waits
        ' unanswered; the drop-tip test turns "Show on Activity" back on for itself, and the next
        ' constructor resets it.
        Using keyME As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition")
            For Each strTip As String In {"Show on Activity", "Show on Decision", "Show on IntDeliverable", "Show on ExtDeliverable", "Show on Node", "Show on Connector", "Show on Swimlane", "Show Double-Click Warning"}
                keyME.SetValue(strTip, "False")
            Next
        End Using
        ' The installation folder, as the installer leaves it, and Visio 2013 as the registered Visio.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Renvarex\Process Navigator").SetValue("Installation Folder", AppDomain.CurrentDomain.BaseDirectory)
        Registry.ClassesRoot.CreateSubKey(".vsd").SetValue("", "Visio.Drawing.15")
        Registry.ClassesRoot.CreateSubKey("Visio.Drawing\CurVer").SetValue("", "Visio.Drawing.15")
        Directory.CreateDirectory(mstrFolder)
        ' Connection, ribbon load and licence pass run in this order for every test; Dispose
        ' undoes them in reverse, shutting down before the licence flag is cleared.
        mobjConnect.OnConnection(mappVisio, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, New Object() {})
        mobjConnect.Ribbon_Load(New MappingEditionTests.TestRibbon)
        PassedLicenceCheck(True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closed from the last index down, because each Close shrinks the 1-based collection and
        ' counting up would skip documents or pass Count.
        For intDoc As Integer = mappVisio.Documents.Count To 1 Step -1
            mappVisio.Documents(intDoc).Close()
        Next
        mobjConnect.OnBeginShutdown(New Object() {})
        PassedLicenceCheck(False)
        ' Deleted only after the documents are closed and the add-in is shut down, so no open map
        ' still refers to a file in it.
        Directory.Delete(mstrFolder, True)
        ' These checks come last so that all cleanup has run before a failure is raised.
        If mexAnswer IsNot Nothing Then Throw New Exception("A dialog was not answered", mexAnswer)
        Assert.True(mcolProblems.Count = 0, String.Join(vbLf, mcolProblems))
    End Sub

    Private Sub Press(ByVal strId As String)
        ' Builds a ribbon control carrying the given ID and hands it to OnAction, as a click on
        ' that button would.
        mobjConnect.OnAction(New MappingEditionTests.TestControl(strId))
    End Sub

    Private Function NewMap(ByVal strName As String) As Visio.Document
        ' The map is saved in the test folder and then enabled, so later steps can find it in the
        ' add-in model by its FullName.
        Dim docMap As Visio.Document = MappingEditionTests.NewDrawing(mappVisio, Path.Combine(mstrFolder, strName))
        Press("btnRenvarexEnable")
        Return docMap
    End Function

    ''' <summary>A shape of the given type dropped on the page: the map sink adds it to the model.</summary>
    Private Function DropShape(ByVal pagTarget As Visio.Page, ByVal strShapeType As String, ByVal dblX As Double) As Visio.Shape
        Dim shpNew As Visio.Shape = MappingEditionTests.AddShape(pagTarget, strShapeType, dblX)
        MappingEditionTests.CallSink(pagTarget.Document, "pagObj_ShapeAdded", pagTarget, shpNew)
        Return shpNew
    End Function

    ''' <summary>The shipped stencil, opened docked as Visio opens a stencil.</summary>
    Private Function OpenStencil() As Visio.Document
        ' The path is relative to the test's base directory, the same folder the constructor
        ' registers as the installation folder.
        Return mappVisio.Documents.OpenEx(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Process Navigator", "Templates and Stencils", "Renvarex", "Renvarex Process Map.vssx"), Visio.VisOpenSaveArgs.visOpenDocked)
    End Function

    ''' <summary>A master of the shipped stencil dropped on the page while Visio's events are off, then added to the map as the sink adds it.</summary>
    Private Function DropMaster(ByVal pagTarget As Visio.Page, ByVal strMaster As String) As Visio.Shape
        Dim docStencil As Visio.Document = OpenStencil()
        ' EventsEnabled takes 0 for off and -1 (True) for on; only the Drop itself runs with
        ' events off.
        mappVisio.EventsEnabled = 0
        Dim shpNew As Visio.Shape = pagTarget.Drop(docStencil.Masters(strMaster), 4, 4)
        mappVisio.EventsEnabled = -1
        ' Added by hand to the first page of the map that NewMap made known to the model, looked
        ' up by the document's FullName.
        MappingEditionTests.AddInModel().Maps.Item(pagTarget.Document.FullName).MapPages(1).Add(shpNew)
        Return shpNew
    End Function

    ''' <summary>Answers the next dialog of the given type name from a timer, as a user does.</summary>
    Private Function Answer(ByVal strTypeName As String, ByVal act As Action(Of Form)) As Timer
        ' The timer polls every 300 ms on the UI thread; a Windows Forms timer keeps ticking while
        ' a modal dialog runs its own message loop, which is how the answer reaches a dialog the
        ' test is blocked on.
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub()
                                 ' Matching on Visible skips forms still listed in OpenForms but
                                 ' hidden.
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = strTypeName AndAlso f.Visible)
                                 If frm IsNot Nothing Then
                                     ' Stopped before acting, so a later tick cannot answer the
                                     ' same dialog twice while act runs.
                                     tmr.Stop()
                                     Try
                                         ' Xvfb has no window manager to activate the dialog as it opens: the test does.
                                         If Form.ActiveForm IsNot frm Then GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {EventArgs.Empty})
                                         act(frm)
                                     Catch ex As Exception
                                         mexAnswer = ex
                                         ' Closing the form lets the modal call that opened it
                                         ' return, so the test reaches Dispose, which rethrows the
                                         ' stored exception.
                                         frm.Close()
                                     End Try
                                 End If
                             End Sub
        tmr.Start()
        ' Returned so the caller's Using disposes it, which stops the polling if the dialog never
        ' appeared.
        Return tmr
    End Function

    ''' <summary>Errors the forms report to their progress events, so a test sees them.</summary>
    Private Sub Watch(ByVal objEventProgress As HelperEventProgress)
        ' Both exception events are recorded with their source text; plain display messages do not
        ' count as problems.
        AddHandler objEventProgress.ProgressException, Sub(s, ex) mcolProblems.Add(s & ": " & ex.ToString())
        AddHandler objEventProgress.ProgressExceptionFromString, Sub(s, d) mcolProblems.Add(s & ": " & d)
    End Sub

    Private Shared Function Ctl(Of T As Control)(ByVal frm As Form, ByVal strName As String) As T
        ' Find with True searches nested containers such as tab pages; a missing name throws at
        ' (0) and a wrong type at CType, and inside a dialog answer either one ends up in
        ' mexAnswer.
        Return CType(frm.Controls.Find(strName, True)(0), T)
    End Function

    <Fact>
    Public Sub AutoLayout_PlacesAShapeWhereItsPositionalOverrideSays()
        Dim docMap As Visio.Document = NewMap("layout.vsdx")
        Dim pagMap As Visio.Page = docMap.Pages(1)
        Dim shpActivity As Visio.Shape = DropShape(pagMap, "Activity", 1)
        ' "=254 mm" is 254 / 25.4 = 10 inches, the PinX the layout is expected to produce,
        ' compared to 6 decimal places.
        VisioSupport.GetOrMakeCustomProperty(shpActivity, "XAbsolute", True, False).Formula = "=254 mm"

        Press("btnAutoLayout")

        Assert.Equal(10.0, shpActivity.Cells("PinX").Result(""), 6)
        Assert.Equal("=2", pagMap.PageSheet.Cells("PlaceStyle").Formula)
    End Sub

    <Fact>
    Public Sub PositionalOverride_TiesTheSecondShapeToTheFirst()
        Dim docMap As Visio.Document = NewMap("positional.vsdx")
        Dim pagMap As Visio.Page = docMap.Pages(1)
        Dim shpAnchor As Visio.Shape = DropShape(pagMap, "Activity", 1)
        Dim shpMoved As Visio.Shape = DropShape(pagMap, "Activity", 4)
        ' The anchor is selected first and the shape to move second; the form is expected to tie
        ' the later shape to the earlier one.
        mappVisio.ActiveWindow.Select(shpAnchor, 2)
        mappVisio.ActiveWindow.Select(shpMoved, 2)

        Using tmr As Timer = Answer("frmPositionalOverride", Sub(frm)
                                                                   ' Worked value: 25 mm / 25.4 = 0.9842519685 in,
                                                                   ' added to the anchor's PinX.
                                                                   Ctl(Of RadioButton)(frm, "optXRelative").Checked = True
                                                                   Ctl(Of TextBox)(frm, "txtXPos").Text = "25"
                                                                   Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                               End Sub)
            ' ShowPositionalOverride returns once the timer's cmdOK click closes the modal form,
            ' and only then is the interface disposed.
            Using objTr As New Renvarex.ProcessNavigator.MappingEdition.Forms.trInterface(MappingEditionTests.AddInModel())
                objTr.ShowPositionalOverride()
            End Using
        End Using

        ' 25 mm from the anchor, in inches.
        Assert.Equal("='" & shpAnchor.Name & "'!PinX+0.9842519685", shpMoved.Cells("PinX").Formula)
        ' The formula refers to the anchor by name; the result check confirms that it evaluates to
        ' the anchor's PinX plus the offset.
        Assert.Equal(shpAnchor.Cells("PinX").Result("") + 0.9842519685, shpMoved.Cells("PinX").Result(""), 6)
    End Sub

    <Fact>
    Public Sub PositionalOverride_TakesAnOffsetTypedWithAThousandsSeparator()
        Dim docMap As Visio.Document = NewMap("positional1000.vsdx")
        Dim pagMap As Visio.Page = docMap.Pages(1)
        Dim shpAnchor As Visio.Shape = DropShape(pagMap, "Activity", 1)
        Dim shpMoved As Visio.Shape = DropShape(pagMap, "Activity", 4)
        mappVisio.ActiveWindow.Select(shpAnchor, 2)
        mappVisio.ActiveWindow.Select(shpMoved, 2)

        Using tmr As Timer = Answer("frmPositionalOverride", Sub(frm)
                                                                   Ctl(Of RadioButton)(frm, "optXRelative").Checked = True
                                                                   ' The comma is expected to be read as a thousands
                                                                   ' separator: 1000 mm / 25.4 = 39.3700787402 in,
                                                                   ' rather than a decimal fraction.
                                                                   Ctl(Of TextBox)(frm, "txtXPos").Text = "1,000"
                                                                   Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                               End Sub)
            Using objTr As New Renvarex.ProcessNavigator.MappingEdition.Forms.trInterface(MappingEditionTests.AddInModel())
                objTr.ShowPositionalOverride()
            End Using
        End Using

        ' 1000 mm from the anchor, in inches.
        Assert.Equal(shpAnchor.Cells("PinX").Result("") + 39.3700787402, shpMoved.Cells("PinX").Result(""), 6)
    End Sub

    ''' <summary>
    ''' The property forms are owned by Visio's main window, which part 013 finds by process name; this
    ''' process stands in for Visio's (the stand-in itself runs inside the test).
    ''' </summary>
    Private Shared Function StartVisioProcess(ByVal strFolder As String) As Diagnostics.Process
        Dim strVisio As String = Path.Combine(strFolder, "Visio")
        ' The sleep program is copied under the name Visio so the started process carries that
        ' name; it is copied once per folder and run with 60 so it outlives the dialog.
        If Not File.Exists(strVisio) Then File.Copy("/bin/sleep", strVisio)
        Return Diagnostics.Process.Start(strVisio, "60")
    End Function

    Private Sub ShowProperties(ByVal shpSelected As Visio.Shape, ByVal strForm As String, ByVal act As Action(Of Form))
        ' As a user's click (the host's select:) selects it.
        mappVisio.ActiveWindow.Select(shpSelected, Visio.VisSelectArgs.visDeselectAll + Visio.VisSelectArgs.visSelect)
        Using prcVisio As Diagnostics.Process = StartVisioProcess(mstrFolder)
            Try
                Using tmr As Timer = Answer(strForm, act)
                    Using objTr As New Renvarex.ProcessNavigator.MappingEdition.Properties.trInterface(MappingEditionTests.AddInModel())
                        ' Attached before Properties runs, so errors the form reports while it is
                        ' open are collected.
                        Watch(objTr.EventProgress)
                        objTr.Properties(Nothing)
                    End Using
                End Using
            Finally
                ' Killed in the Finally so the process never outlives the test, even when the
                ' dialog fails.
                prcVisio.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ActivityProperties_OKWritesTheNameAndTheGridValueTheUserSet()
        Dim docMap As Visio.Document = NewMap("activity.vsdx")
        Dim shpActivity As Visio.Shape = DropShape(docMap.Pages(1), "Activity", 1)

        ShowProperties(shpActivity, "frmActivityProperties", Sub(frm)
                                                                 Ctl(Of TextBox)(frm, "txtName").Text = "Approve order"
                                                                 ' The properties tab is shown first, as a user would
                                                                 ' open it, before the OWNER row's value is set.
                                                                 Ctl(Of TabControl)(frm, "TabControl1").SelectedTab = Ctl(Of TabPage)(frm, "tabProperties")
                                                                 Ctl(Of DevExpress.XtraVerticalGrid.VGridControl)(frm, "vgridProperties").Rows("OWNER").Properties.Value = "Sales"
                                                                 Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                             End Sub)

        Assert.Equal("Approve order", shpActivity.Text)
        ' The OWNER grid row is expected to land in the shape's Prop.Owner cell on OK.
        Assert.Equal("Sales", shpActivity.Cells("Prop.Owner").ResultStr(""))
    End Sub

    <Fact>
    Public Sub ShapeProperties_OpensTheFormOfTheShapeSelectedLast()
        Dim docMap As Visio.Document = NewMap("selection.vsdx")
        Dim pagMap As Visio.Page = docMap.Pages(1)
        Dim colOpened As New List(Of String)
        ' An Activity is selected before the loop; should its form open instead of the expected
        ' one, the inner timer closes it, the expected name is never recorded and the final assert
        ' fails.
        mappVisio.ActiveWindow.Select(DropShape(pagMap, "Activity", 1), Visio.VisSelectArgs.visSelect)

        ' The array is built before the loop starts, so all four shapes are on the page first; the
        ' Swimlane and the hyperlink circle come from stencil masters, the others from DropShape.
        For Each objCase As Object() In {New Object() {DropShape(pagMap, "Deliverable", 3), "frmDeliverableProperties"}, New Object() {DropShape(pagMap, "Node", 5), "frmNodeProperties"},
                                          New Object() {DropMaster(pagMap, "Swimlane"), "frmFlexilane"}, New Object() {DropMaster(pagMap, "Hyperlink circle 1"), "frmHyperlinkCircleProperties"}}
            Using tmrActivity As Timer = Answer("frmActivityProperties", Sub(frm) frm.Close())
                ShowProperties(CType(objCase(0), Visio.Shape), CStr(objCase(1)), Sub(frm)
                                                                                    colOpened.Add(frm.GetType().Name)
                                                                                    frm.Close()
                                                                                End Sub)
            End Using
        Next

        ' The expected order follows the case order, one form for each selected shape.
        Assert.Equal({"frmDeliverableProperties", "frmNodeProperties", "frmFlexilane", "frmHyperlinkCircleProperties"}, colOpened)
    End Sub

    ''' <summary>Draws a connector from a shape to a cell of another as the host does: in one user action, as with Visio's connector tool.</summary>
    Private Function ConnectShapes(ByVal shpFrom As Visio.Shape, ByVal celTo As Visio.Cell) As Visio.Shape
        Dim docStencil As Visio.Document = OpenStencil()
        Dim shpConnector As Visio.Shape = Nothing
        ' The begin point is glued to the centre of shpFrom (0.5 of its width and of its height),
        ' and the end point to the given cell.
        mappVisio.RunUserAction(Sub()
                                    shpConnector = shpFrom.ContainingPage.Drop(docStencil.Masters("Dynamic Connector"), 0, 0)
                                    shpConnector.Cells("BeginX").GlueToPos(shpFrom, 0.5, 0.5)
                                    shpConnector.Cells("EndX").GlueTo(celTo)
                                End Sub)
        Return shpConnector
    End Function

    <Fact>
    Public Sub ConnectionRules_AConnectorDeletedWithYesIsGoneFromTheSavedMap()
        Dim docMap As Visio.Document = NewMap("rules.vsdx")
        Dim shpSecond As Visio.Shape = DropShape(docMap.Pages(1), "Deliverable", 4)
        Dim strConnector As String
        ' The dialog is answered with Delete; the connector's GUID is read as soon as
        ' ConnectShapes returns, while the timer is still alive.
        Using tmr As Timer = Answer("frmValidConnection", Sub(frm) Ctl(Of Button)(frm, "cmdDelete").PerformClick())
            strConnector = ConnectShapes(DropShape(docMap.Pages(1), "Deliverable", 1), shpSecond.Cells("PinX")).UniqueID(Visio.VisUniqueIDArgs.visGetGUID)
        End Using
        ' Saved first so the check runs against the solution XML of the saved map.
        docMap.Save()

        Assert.DoesNotContain(strConnector, docMap.SolutionXMLElement("Process Navigator"))
    End Sub

    <Fact>
    Public Sub Enable_TheFirstShapeDroppedAfterwardsGetsItsDropTip()
        Dim docMap As Visio.Document = NewMap("firstdrop.vsdx")
        Dim docStencil As Visio.Document = OpenStencil()
        ' Turns on the one tip the constructor switched off; the next test's constructor writes
        ' "False" again.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition").SetValue("Show on Activity", "True")
        Dim colShown As New List(Of String)

        Using tmr As Timer = Answer("frmDrop", Sub(frm)
                                                   colShown.Add(frm.Name)
                                                   frm.Close()
                                               End Sub)
            ' Dropped with events on, unlike DropMaster, so the add-in's own drop handling runs
            ' and exactly one frmDrop is expected.
            docMap.Pages(1).Drop(docStencil.Masters("Activity"), 4, 4)
        End Using

        Assert.Equal({"frmDrop"}, colShown)
    End Sub

    <Fact>
    Public Sub MultipleConnections_ARefusedSecondSideIsNotAnInputOfTheActivity()
        Dim docMap As Visio.Document = NewMap("multiple.vsdx")
        ' Taken from the stencil master, whose connection point rows 0 and 2 the two connectors
        ' glue to.
        Dim shpActivity As Visio.Shape = DropMaster(docMap.Pages(1), "Activity")
        Dim shpDeliverable As Visio.Shape = DropShape(docMap.Pages(1), "Deliverable", 1)
        ' On for this test only and removed in the Finally, since the constructor does not reset
        ' it.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition").SetValue("ShowIDEFTab", "True")
        Try
            ' The top side first, then the left side, which frmMultiple refuses.
            ConnectShapes(shpDeliverable, shpActivity.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, 0, 0))
            Using tmr As Timer = Answer("frmMultiple", Sub(frm) Ctl(Of Button)(frm, "cmdOK").PerformClick())
                ConnectShapes(shpDeliverable, shpActivity.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, 2, 0))
            End Using
            docMap.Save()
        Finally
            Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition").DeleteValue("ShowIDEFTab", False)
        End Try

        ' Expected result: the refused connection left no IDEF input, while the accepted first one
        ' appears under IDEFControls.
        Assert.Contains("<IDEFInputs/>", docMap.SolutionXMLElement("Process Navigator"))
        Assert.Contains("<IDEFControls>", docMap.SolutionXMLElement("Process Navigator"))
    End Sub

    <Fact>
    Public Sub HyperlinkCircleProperties_PageChosenFromTheLinkedMapIsTheSubAddress()
        Dim docMap As Visio.Document = NewMap("circle.vsdx")
        ' The linked map gets a page named Orders and is saved and closed, so the page list the
        ' dialog offers is read from the file.
        Dim docLinked As Visio.Document = MappingEditionTests.NewDrawing(mappVisio, Path.Combine(mstrFolder, "linked.vsdx"))
        docLinked.Pages.Add().Name = "Orders"
        docLinked.Save()
        docLinked.Close()
        Dim shpCircle As Visio.Shape = DropMaster(docMap.Pages(1), "Hyperlink circle 1")

        ' This timer stays alive across the whole properties dialog, because frmPageName opens
        ' from inside it through cmdSubAddress.
        Using tmrPage As Timer = Answer("frmPageName", Sub(frm)
                                                           Ctl(Of ComboBox)(frm, "cboPageName").SelectedItem = "Orders"
                                                           Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                       End Sub)
            ShowProperties(shpCircle, "frmHyperlinkCircleProperties", Sub(frm)
                                                                          ' Relative addressing is cleared, so the absolute
                                                                          ' path typed is expected back unchanged as Address.
                                                                          Ctl(Of CheckBox)(frm, "chkRelative").CheckState = CheckState.Unchecked
                                                                          Ctl(Of TextBox)(frm, "txtAddress").Text = Path.Combine(mstrFolder, "linked.vsdx")
                                                                          Ctl(Of Button)(frm, "cmdSubAddress").PerformClick()
                                                                          Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                                      End Sub)
        End Using

        Dim lnkCircle As Visio.Hyperlink = shpCircle.Hyperlinks(0)
        Assert.Equal(Path.Combine(mstrFolder, "linked.vsdx"), lnkCircle.Address)
        Assert.Equal("Orders", lnkCircle.SubAddress)
    End Sub

    <Fact>
    Public Sub Options_ShowLevelAndIDReachesThePagesOfOpenMaps()
        Dim docMap As Visio.Document = NewMap("options.vsdx")
        ' The stored value (False when absent) is inverted, so the form always changes the setting
        ' and the assert cannot pass on an untouched cell.
        Dim blnShow As Boolean = Not CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "ShowLevelAndID", False))

        Dim strProperties As String = Path.Combine(mstrFolder, "Properties.xml")
        ' A Properties file with empty sections for the three shape kinds is handed to the form;
        ' the Finally removes the registry value that records it.
        File.WriteAllText(strProperties, "<Properties><ActivityProperties/><DeliverableProperties/><NodeProperties/></Properties>")

        Try
            Using tmr As Timer = Answer("frmConfigure", Sub(frm)
                                                            Ctl(Of CheckBox)(frm, "chkShowLevel").CheckState = If(blnShow, CheckState.Checked, CheckState.Unchecked)
                                                            Ctl(Of TextBox)(frm, "txtProperties").Text = strProperties
                                                            Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                        End Sub)
                Using objTr As New Renvarex.ProcessNavigator.MappingEdition.Forms.trInterface(MappingEditionTests.AddInModel())
                    Watch(objTr.EventProgress)
                    objTr.ShowConfigure()
                End Using
            End Using
        Finally
            Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition").DeleteValue("Properties XML File", False)
        End Try

        ' UCase(CStr(True)) gives "TRUE", so the expected formula is "=TRUE" or "=FALSE".
        Assert.Equal("=" & UCase(CStr(blnShow)), docMap.Pages(1).PageSheet.Cells("Prop.ShowLevelAndID").Formula)
    End Sub

    <Fact>
    Public Sub HelpAndWebButtons_HandTheirPagesToTheOpener()
        ' Cleared first so that only the pages opened in this test are counted.
        OpenerLog.Clear()
        NewMap("help.vsdx")

        mobjConnect.OnAction_WebCall(New MappingEditionTests.TestControl("btnPNHelp"))
        mobjConnect.OnAction_WebCall(New MappingEditionTests.TestControl("btnWebFAQs"))

        Dim strOpened As String() = OpenerLog.Opened(2)
        ' Each button's page is matched by the end of its link, in any order.
        Assert.Contains(strOpened, Function(l) l.EndsWith("/Web.htm"))
        Assert.Contains(strOpened, Function(l) l.EndsWith("/WebSupportFAQs.htm"))
    End Sub

    <Fact>
    Public Sub Options_ShowProgressOffKeepsTheProgressWindowClosed()
        ' Written as frmConfigure writes it when "Show Process Navigator Progress windows" is cleared.
        RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Show Progress", False)
        Try
            NewMap("quiet.vsdx")
            ' A web call is made with the setting off; afterwards no visible frmProgress may
            ' remain.
            mobjConnect.OnAction_WebCall(New MappingEditionTests.TestControl("btnPNHelp"))
        Finally
            ' Removed in the Finally so later tests see the default again.
            Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition").DeleteValue("Show Progress", False)
        End Try
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.GetType().Name = "frmProgress" AndAlso f.Visible)
    End Sub

    <Fact>
    Public Sub About_ShowsTheVersionOfTheAddIn()
        ' Set from the timer callback and read only after the Using ends.
        Dim strVersion As String = Nothing
        NewMap("about.vsdx")

        Using tmr As Timer = Answer("frmAbout", Sub(frm)
                                                    strVersion = Ctl(Of Label)(frm, "lblVersion").Text
                                                    Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                End Sub)
            Using objTr As New Renvarex.ProcessNavigator.MappingEdition.Forms.trInterface(MappingEditionTests.AddInModel())
                objTr.ShowAbout()
            End Using
        End Using

        Assert.Equal("Version " & GetType(Renvarex.ProcessNavigator.MappingEdition.Forms.trInterface).Assembly.GetName().Version.ToString(3), strVersion)
    End Sub

    <Fact>
    Public Sub CheckForUpdates_WithoutAConnectionTheUserIsTold()
        Dim strCaption As String = Nothing
        NewMap("updates.vsdx")

        Using tmr As Timer = Answer("MessageBoxForm", Sub(frm)
                                                          strCaption = frm.Text
                                                          ' Setting DialogResult on a modal form closes it,
                                                          ' which lets the pressed action return.
                                                          frm.DialogResult = DialogResult.OK
                                                      End Sub)
            Press("btnCheckUpdates")
        End Using

        Assert.Equal("Renvarex Check for Updates", strCaption)
    End Sub

    <Fact>
    Public Sub QuickSimulation_ShowsItsMessage()
        Dim strCaption As String = Nothing
        NewMap("quicksim.vsdx")

        Using tmr As Timer = Answer("MessageBoxForm", Sub(frm)
                                                          strCaption = frm.Text
                                                          frm.DialogResult = DialogResult.OK
                                                      End Sub)
            mobjConnect.OnAction_Simulation(New MappingEditionTests.TestControl("btnQuickSim"))
        End Using

        Assert.Equal("Quick Sim", strCaption)
    End Sub

    <Fact>
    Public Sub NodeProperties_AProcessOwnerTheUserAddsIsRememberedForTheNextNode()
        Dim docMap As Visio.Document = NewMap("node.vsdx")
        Dim shpNode As Visio.Shape = DropShape(docMap.Pages(1), "Node", 1)

        ShowProperties(shpNode, "frmNodeProperties", Sub(frm)
                                                         Dim vgridNode As DevExpress.XtraVerticalGrid.VGridControl = Ctl(Of DevExpress.XtraVerticalGrid.VGridControl)(frm, "vgridProperties")
                                                         Ctl(Of TextBox)(frm, "txtName").Text = "Sell"
                                                         ' Add from the grid's context menu.
                                                         CType(frm.GetType().GetProperty("mnuAdd", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), MenuItem).PerformClick()
                                                         Ctl(Of TextBox)(frm, "txtNodeUserProperty").Text = "ProcessOwner"
                                                         Ctl(Of Button)(frm, "cmdNodeAdd").PerformClick()
                                                         ' The row that cmdNodeAdd adds is expected to be the
                                                         ' focused one.
                                                         vgridNode.FocusedRow.Properties.Value = "Jane Smith"
                                                         Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                     End Sub)

        Assert.Equal("Sell", shpNode.Text)
        Assert.Equal("Jane Smith", shpNode.Cells("Prop.ProcessOwner").ResultStr(""))
        ' The owner is also expected in the current user's registry, where a later node's form can
        ' read it.
        Assert.Equal("Jane Smith", RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Process Owner", ""))
        ' Removed so that later tests start without a remembered owner.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition").DeleteValue("Process Owner", False)
    End Sub

    <Fact>
    Public Sub DeliverableProperties_OKMakesTheDeliverableExternal()
        Dim docMap As Visio.Document = NewMap("deliverable.vsdx")
        Dim shpDeliverable As Visio.Shape = DropShape(docMap.Pages(1), "Deliverable", 1)

        ShowProperties(shpDeliverable, "frmDeliverableProperties", Sub(frm)
                                                                       Ctl(Of RadioButton)(frm, "optExternal").Checked = True
                                                                       Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                                   End Sub)

        ' Upper-cased so the check holds whatever case the cell's result string uses.
        Assert.Equal("FALSE", shpDeliverable.Cells("Prop.Internal").ResultStr("").ToUpper())
    End Sub

    <Fact>
    Public Sub DeliverableDropped_IsInternalInItsFormAndInTheSavedMap()
        Dim docMap As Visio.Document = NewMap("internal.vsdx")
        Dim shpDeliverable As Visio.Shape = DropShape(docMap.Pages(1), "Deliverable", 1)
        Dim blnInternalShown As Boolean

        ShowProperties(shpDeliverable, "frmDeliverableProperties", Sub(frm)
                                                                       ' Read before OK: a newly dropped deliverable is
                                                                       ' expected to show as internal, and the saved XML to
                                                                       ' carry InternalStatus 1.
                                                                       blnInternalShown = Ctl(Of RadioButton)(frm, "optInternal").Checked
                                                                       Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                                   End Sub)
        docMap.Save()

        Assert.True(blnInternalShown)
        Assert.Contains("<InternalStatus>1</InternalStatus>", docMap.SolutionXMLElement("Process Navigator"))
    End Sub

    <Fact>
    Public Sub FlexilaneProperties_OKWritesTheLaneCountAndTheLaneName()
        Dim docMap As Visio.Document = NewMap("flexilane.vsdx")
        Dim shpFlexilane As Visio.Shape = DropMaster(docMap.Pages(1), "Swimlane")

        ShowProperties(shpFlexilane, "frmFlexilane", Sub(frm)
                                                         ' Lane 0 gets the caption and lane 1 is disabled, so
                                                         ' the lane count is expected to fall to 1 and the
                                                         ' first sub-shape to carry "Sales".
                                                         Ctl(Of TextBox)(frm, "_txtLaneCaption_0").Text = "Sales"
                                                         Ctl(Of CheckBox)(frm, "_chkLaneEnabled_1").CheckState = CheckState.Unchecked
                                                         Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                                     End Sub)

        Assert.Equal(1.0, shpFlexilane.Cells("Prop.CountOfSwimlanes").ResultIU)
        Assert.Equal("Sales", shpFlexilane.Shapes(1).Text)
    End Sub

    <Fact>
    Public Sub FlexilaneDropped_ItsFormOpensWithTheLabelHeightOfTheShapeSizedToThePage()
        Dim docMap As Visio.Document = NewMap("lanes.vsdx")
        Dim strLabelHeight As String = Nothing
        ' One Using disposes both the process and the timer; the Drop runs with events on, so the
        ' add-in opens the form itself.
        Using prcVisio As Diagnostics.Process = StartVisioProcess(mstrFolder), tmr As Timer = Answer("frmFlexilane", Sub(frm)
                                                                                                                        strLabelHeight = Ctl(Of Control)(frm, "txtLabelHeight").Text
                                                                                                                        frm.Close()
                                                                                                                    End Sub)
            docMap.Pages(1).Drop(OpenStencil().Masters("Swimlane"), 3, 4)
            prcVisio.Kill()
        End Using

        ' Sized to the page in the horizontal layout, its Height is the page's width (8.5 in) less 0.5 in; Controls.Y1 (6 in) is 75% of it.
        Assert.Equal("25", strLabelHeight)
    End Sub

    <Fact>
    Public Sub ChangeOverallApprovalStatus_AnApprovedNodeGetsItsNextVersionWhenVisioOpensTheMap()
        Dim docMap As Visio.Document = NewMap("approval.vsdx")
        ' Dropped with events on, so the add-in adds the node to the model; Single requires the
        ' map to hold exactly one node.
        Dim shpNode As Visio.Shape = docMap.Pages(1).Drop(OpenStencil().Masters("Node"), 4, 4)
        ' The node starts at version 3 with QA set to "Approved"; the inner quote marks make the
        ' formula a string.
        shpNode.Cells("Prop.Version").FormulaU = "3"
        shpNode.AddNamedRow(Visio.VisSectionIndices.visSectionProp, "QA", 0)
        shpNode.Cells("Prop.QA").FormulaU = """Approved"""
        Dim strNode As String = MappingEditionTests.AddInModel().Maps.Item(docMap.FullName).Nodes.Cast(Of Node)().Single().UniqueID
        Dim strMap As String = docMap.FullName
        docMap.Save()
        ' Saved and closed so the file interface edits the map while Visio no longer holds it.
        docMap.Close()

        ' The queue Change Overall Approval Status (a task of the Analyst Edition) writes into the map.
        Using objFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(strMap)
            Dim objQueue As New LoadTimeProcessingInterface(objFile)
            objQueue.AddChangeOverallApprovalStatus("QA", "Approved", True, False, strNode)
            objQueue.Save(objFile)
        End Using
        ' Reopening is expected to run the queued status change, so version 3 should now read 4.
        docMap = mappVisio.Documents.Open(strMap)

        Assert.Equal(4.0, docMap.Pages(1).Shapes.Cast(Of Visio.Shape).Single(Function(s) s.Name = shpNode.Name).Cells("Prop.Version").ResultIU)
    End Sub

End Class
