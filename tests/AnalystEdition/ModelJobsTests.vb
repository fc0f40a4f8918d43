Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Xunit

' Part 001, import, process metrics, data managers, XSLT reports and options,
' behind the licence check, through the classes as frmMain and clsTaskManager call them, on maps drawn
' from the shipped template (MapFixture).
<Collection("AnalystEdition")>
Public Class ModelJobsTests
    ''' <summary>
    ''' The current-user registry keys of the two editions, which the tests below set and read.
    ''' </summary>
    Private Const c_strAE As String = "SOFTWARE\Renvarex\Process Navigator\Analyst Edition"
    Private Const c_strME As String = "SOFTWARE\Renvarex\Process Navigator\Mapping Edition"
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvxjobs_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Collects the problems reported through the progress events. They serve as the message of a
    ''' failing assert, and some tests assert the list empty or look for an entry in it.
    ''' </summary>
    Private ReadOnly mcolProblems As New List(Of String)

    ''' <summary>
    ''' Per-test setup: creates the folder and points the Rollbacks setting inside it, so the
    ''' rollback sets made by a run land in this test's folder.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mFolder)
        Registry.CurrentUser.CreateSubKey(c_strAE).SetValue("Rollbacks", Path.Combine(mFolder, "Rollbacks"))
        ' Handlers go on both the global gEventProgress and the model's own EventProgress, so a
        ' problem reported through either one reaches mcolProblems.
        For Each objEventProgress As HelperEventProgress In {gEventProgress, gProcessObjects.EventProgress}
            ' Each entry is the source text followed by the exception or its description. For
            ' example, a failed simulation gives an entry that begins "Unanticipated Exception in
            ' Simulation".
            AddHandler objEventProgress.ProgressException, Sub(s, ex) mcolProblems.Add(s & ": " & ex.ToString())
            AddHandler objEventProgress.ProgressExceptionFromString, Sub(s, d) mcolProblems.Add(s & ": " & d)
        Next
    End Sub

    ''' <summary>Runs one task set from a task file, as /TaskSet: /TaskFile: does.</summary>
    Private Sub RunTaskSet(ByVal strTasks As String)
        ' The task file is rewritten in the test folder on each call, and its set is always named
        ' "Jobs".
        Dim strTaskFile As String = Path.Combine(mFolder, "Tasks.xml")
        File.WriteAllText(strTaskFile, "<ProcessNavigator><TaskSets><TaskSet Name=""Jobs"">" & strTasks & "</TaskSet></TaskSets></ProcessNavigator>")
        Dim objTaskManager As New clsTaskManager
        ' The quotes keep the set name and the task file path each a single argument, even when
        ' the temp path contains spaces.
        objTaskManager.CommandLine = "/TaskSet:""Jobs"" /TaskFile:""" & strTaskFile & """"
        objTaskManager.RunTasks()
    End Sub

    ''' <summary>Answers the next modal dialog of type T (a form or a message box) from a timer.</summary>
    Private Function Answer(Of T As Form)(ByVal act As Action(Of T), Optional ByVal strTypeName As String = Nothing) As Timer
        ' A Windows Forms timer ticks on the UI thread, so it still fires while ShowDialog or a
        ' menu click's modal dialog is running its message loop.
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub()
                                 ' When strTypeName is given, only a form whose type has that
                                 ' exact name matches, as with the message box form, which is
                                 ' matched by name. Otherwise the first open form of type T is
                                 ' taken.
                                 Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) strTypeName Is Nothing OrElse f.GetType().Name = strTypeName)
                                 ' The Visible check waits until the dialog is actually shown. The
                                 ' timer stops before act runs, so act runs once even if it leaves
                                 ' the form open.
                                 If frm IsNot Nothing AndAlso frm.Visible Then
                                     tmr.Stop()
                                     act(frm)
                                 End If
                             End Sub
        tmr.Start()
        ' Returned so that the caller can dispose it in a Using block once the dialog has
        ' returned.
        Return tmr
    End Function

    <Fact>
    Public Sub ImportFromCatalogueTaskRebuildsTheMapsOfTheCatalogue()
        Dim strSource As String = Path.Combine(mFolder, "Source")
        ' The source map is drawn and loaded so that a catalogue of it can be written into the
        ' target folder.
        MakeMap(strSource, "order.vsdx", {"Approve order"}, {"Order", "Invoice"}, {"Order>Approve order", "Approve order>Invoice"}, "Sell")
        LoadMaps(strSource)
        Dim strTarget As String = Path.Combine(mFolder, "Target")
        Directory.CreateDirectory(strTarget)
        ' The catalogue is written from the source model, and then the target folder becomes the
        ' loaded root.
        gProcessObjects.WriteXMLCatalogue(Path.Combine(strTarget, "catalogue.xml"))
        LoadMaps(strTarget)

        RunTaskSet("<Task Type=""IMPORTFROMCATALOGUE"" Source=""" & Path.Combine(strTarget, "catalogue.xml") & """/>")

        ' The map is made from the template with the catalogue's page queued as a load-time action;
        ' the Mapping Edition draws it when Visio next opens the map.
        Dim strMap As String = Path.Combine(strTarget, "order.vsdx")
        ' On failure, the message lists every problem collected during the run.
        Assert.True(File.Exists(strMap), String.Join(Environment.NewLine, mcolProblems))
        Using objFile As Renvarex.DataAccess.VisioFileInterface.VisioFileInterface = Renvarex.DataAccess.VisioFileInterface.VisioFileInterface.GetVisioFileInterface(strMap, FileAccess.Read)
            ' Assert.Single requires that exactly one generate-from-catalogue action is queued in
            ' the new map.
            Dim objAction As Renvarex.DataAccess.VisioFileInterface.GenerateFromCatalogueLTPItem = Assert.Single(New Renvarex.DataAccess.VisioFileInterface.LoadTimeProcessingInterface(objFile).ReadGenerateFromCatalogue())
            Assert.Equal(Path.Combine(strTarget, "catalogue.xml"), objAction.CatalogueFileName)
            ' The queued action's single file reference points back to the source map it was
            ' catalogued from.
            Assert.Equal(Path.Combine(strSource, "order.vsdx"), Assert.Single(objAction.ReadGenerateFileFromCatalogue()).FileRef)
        End Using
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub ImportFromCatalogueTaskWithAnUnreadableCatalogueEndsItsRollbackSession()
        Dim strTarget As String = Path.Combine(mFolder, "Target")
        MakeMap(strTarget, "order.vsdx", {"Approve order"}, {"Order"})
        LoadMaps(strTarget)
        ' The XML opens elements that are never closed, so the catalogue cannot be read.
        File.WriteAllText(Path.Combine(strTarget, "catalogue.xml"), "<ProcessNavigator><File>")

        RunTaskSet("<Task Type=""IMPORTFROMCATALOGUE"" Source=""" & Path.Combine(strTarget, "catalogue.xml") & """/>")

        ' The rollback set (a copy of the multi-map root) made as the run began goes when the run fails.
        Dim strRollbacks As String = Path.Combine(mFolder, "Rollbacks")
        ' Passes when the Rollbacks folder was never created, or when it holds no subfolder.
        Assert.Empty(If(Directory.Exists(strRollbacks), Directory.GetDirectories(strRollbacks), New String() {}))
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub RefreshProcessMetricsWritesTheStatusComparisonAndTransformationReports()
        Dim strRoot As String = Path.Combine(mFolder, "Library")
        ' Two sites under Library each get the same order map. That gives one status report per
        ' site, plus reports that compare the two sites.
        For Each strSite As String In {"Maps for As-Is", "Maps for To-Be"}
            MakeMap(Path.Combine(strRoot, strSite), "order.vsdx", {"Approve order"}, {"Order", "Invoice"}, {"Order>Approve order", "Approve order>Invoice"}, "Sell",
                    Sub(objPage)
                        ' The add-in's part as connectors are drawn: each becomes a relationship of the page.
                        For Each shp As Microsoft.Office.Interop.Visio.Shape In objPage.Source.Shapes
                            ' One-dimensional shapes are the connectors; each is added to the page
                            ' as a relationship.
                            If shp.OneD Then objPage.Add(shp)
                        Next
                        ' The single activity's Cost is set to 80, the figure the report's
                        ' end-to-end total is checked against.
                        CType(objPage.Activities(1), Activity).Properties("Cost", True, True).Value = "80"
                    End Sub)
        Next
        Dim strOut As String = Path.Combine(mFolder, "Metrics")
        ' The reports go under the Metrics folder, and the simulation is set to run 20 times.
        Registry.CurrentUser.CreateSubKey(c_strAE).SetValue("Process Metrics Output Path", strOut)
        Registry.CurrentUser.CreateSubKey(c_strAE).SetValue("Simulation Runs", 20)
        ' No metrics file named in Options: the shipped default metrics apply.
        Registry.CurrentUser.CreateSubKey(c_strAE).DeleteValue("Process Metrics File", False)
        LoadMaps(strRoot)

        RunTaskSet("<Task Type=""REFRESHPROCESSMETRICS""/>")

        ' Searched recursively, because the reports are written in subfolders below the output
        ' path.
        Dim strReports As String() = Directory.GetFiles(strOut, "*.docx", SearchOption.AllDirectories)
        ' The report paths, relative to the output folder, are listed in the failure message.
        Dim strNames As String = String.Join(", ", strReports.Select(Function(f) f.Substring(strOut.Length)))
        ' Requires exactly two PSR.docx files (one per site), plus at least one PCR.docx and at
        ' least one PTR.docx.
        Assert.True(strReports.Count(Function(f) Path.GetFileName(f) = "PSR.docx") = 2 AndAlso strReports.Any(Function(f) Path.GetFileName(f) = "PCR.docx") AndAlso strReports.Any(Function(f) Path.GetFileName(f) = "PTR.docx"),
                    strNames & Environment.NewLine & String.Join(Environment.NewLine, mcolProblems))
        ' The To-Be site's status report is picked by the end of its path.
        Using objPSR As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(strReports.First(Function(f) f.EndsWith(Path.Combine("To-Be", "PSR.docx"))), False)
            Assert.Contains("Process Status Report for 'Library\To-Be'", objPSR.MainDocumentPart.Document.Body.InnerText)
            ' The end-to-end total of the activity costs.
            Assert.Contains("Cost" & (80).ToString("c") & "Effort", objPSR.MainDocumentPart.Document.Body.InnerText)
        End Using
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub SimulateTaskReportsTheEndToEndEffortAsTheSumOfTheActivitiesEffort()
        Dim strRoot As String = Path.Combine(mFolder, "Library")
        ' A chain: Take order turns Order into Goods, and Ship goods turns Goods into Invoice.
        MakeMap(strRoot, "order.vsdx", {"Take order", "Ship goods"}, {"Order", "Goods", "Invoice"}, {"Order>Take order", "Take order>Goods", "Goods>Ship goods", "Ship goods>Invoice"}, "Sell",
                Sub(objPage)
                    ' The add-in's part as connectors are drawn: each becomes a relationship of the page.
                    For Each shp As Microsoft.Office.Interop.Visio.Shape In objPage.Source.Shapes
                        If shp.OneD Then objPage.Add(shp)
                    Next
                    ' The effort entered on each activity, in the default's time units (hours).
                    CType(objPage.Activities(1), Activity).Properties("TotalEffort", True, True).Value = "3"
                    ' The second activity takes 4 hours.
                    CType(objPage.Activities(2), Activity).Properties("TotalEffort", True, True).Value = "4"
                End Sub)
        Dim strOut As String = Path.Combine(mFolder, "Metrics")
        Registry.CurrentUser.CreateSubKey(c_strAE).SetValue("Process Metrics Output Path", strOut)
        Registry.CurrentUser.CreateSubKey(c_strAE).DeleteValue("Process Metrics File", False)
        LoadMaps(strRoot)

        RunTaskSet("<Task Type=""SIMULATE""/>")

        ' Only one site, so exactly one status report is expected anywhere under the output path.
        Dim strPSR As String = Assert.Single(Directory.GetFiles(strOut, "PSR.docx", SearchOption.AllDirectories))
        Using objPSR As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(strPSR, False)
            ' The total is 3 + 4 = 7 hours, formatted with "n" in the current culture. InnerText
            ' joins the document's text runs with no separator, so the label and the value appear
            ' run together.
            Assert.Contains("Effort (In units of Hours)" & (7).ToString("n"), objPSR.MainDocumentPart.Document.Body.InnerText)
        End Using
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub ProcessSimulationReportThatFailsTurnsFileChangesBackOn()
        Dim strRoot As String = Path.Combine(mFolder, "Library")
        ' A decision without branches on a page without a node: the simulation fails as it checks the decision.
        MakeMap(strRoot, "order.vsdx", {"Approve order"}, {"Order"}, {"Order>Approve order"},
                onPage:=Sub(objPage) CType(objPage.Activities(1), Activity).Properties("Decision", True, True).Value = "True")
        Registry.CurrentUser.CreateSubKey(c_strAE).SetValue("Process Metrics Output Path", Path.Combine(mFolder, "Metrics"))
        Registry.CurrentUser.CreateSubKey(c_strAE).DeleteValue("Process Metrics File", False)
        LoadMaps(strRoot)
        ' ProcessFileChanges is turned on before the run, so the assert after the failure checks
        ' that it is on again.
        mdlMain.gfrmMainMDI.ProcessFileChanges = True

        ' The simulation report is run from its menu item, on a decision that has no branches.
        mdlMain.gfrmMainMDI.mnuPMPSR.PerformClick()

        ' The failure is reported through the progress events rather than thrown out of
        ' PerformClick.
        Assert.Contains(mcolProblems, Function(s) s.StartsWith("Unanticipated Exception in Simulation"))
        Assert.True(mdlMain.gfrmMainMDI.ProcessFileChanges)
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub RefreshExcelFilesOfARootThatIsGoneIsReported()
        LoadMaps(mFolder)
        ' The root is changed after loading to a folder that was never created.
        ProcessNavigatorSupport.MultiMapRoot(True) = Path.Combine(mFolder, "Gone")

        mdlMain.gfrmMainMDI.mnuRefreshExcelFiles.PerformClick()

        ' The reported problem must name the missing folder.
        Assert.Contains(mcolProblems, Function(s) s.Contains(Path.Combine(mFolder, "Gone")))
    End Sub

    <Fact>
    Public Sub CreateDataManagerWritesARowPerActivityOfTheChosenMaps()
        Dim strRoot As String = Path.Combine(mFolder, "Library")
        ' The node has a Cost with no value yet.
        MakeMap(strRoot, "order.vsdx", {"Approve order"}, {"Order", "Invoice"}, {"Order>Approve order", "Approve order>Invoice"}, "Sell",
                Sub(objPage) CType(objPage.ParentMap.Nodes(1), Node).Properties("Cost", True, True).Visible = True)
        LoadMaps(strRoot)
        Dim strFile As String = Path.Combine(mFolder, "Order Data.xlsx")

        ' Data Manager > Create: the dialog with the multi-map root and an activity property ticked, then
        ' the settings copied into the Data Manager as frmMain.DisplayDM does.
        Dim frmDM As New frmDataManager
        ' Create prepares the dialog for a new Data Manager before it is shown.
        frmDM.Create()
        ' While the dialog is open, the timer ticks the root folder, the first activity property
        ' and the node property whose text starts with "Cost", then presses OK.
        Using tmrDM As Timer = Answer(Of frmDataManager)(Sub(frm)
                                                             frm.tvFolders.Nodes(0).Checked = True
                                                             frm.tvwProperties.Nodes("Loaded Properties").Nodes("Activity").Nodes(0).Checked = True
                                                             frm.tvwProperties.Nodes("Loaded Properties").Nodes("Node").Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith("Cost")).Checked = True
                                                             frm.cmdOK.PerformClick()
                                                         End Sub)
            frmDM.ShowDialog(gfrmMainMDI)
        End Using
        ' The dialog must report that it was accepted; if not, the collected problems explain why.
        Assert.True(frmDM.bolOK, String.Join(Environment.NewLine, mcolProblems))
        ' The file tree lists the map whatever the letter case of its extension.
        Assert.True(frmDM.tvFolders.Nodes(0).Nodes.ContainsKey(Path.Combine(strRoot, "order.vsdx")))
        ' The two ChosenFoldersAndFiles calls split the ticked entries: (False, True) gives the
        ' files and (True, False) gives the folders.
        Dim objDM As New DataManager(strFile)
        objDM.ChosenFiles = frmDM.ChosenFoldersAndFiles(False, True)
        objDM.ChosenFolders = frmDM.ChosenFoldersAndFiles(True, False)
        For Each strProperty In frmDM.ChosenProperties()
            objDM.AddObject(strProperty, False)
        Next
        objDM.LevelScope = frmDM.LevelScope
        objDM.ChosenLevels = frmDM.ChosenLevels
        objDM.EndToEndOnly = frmDM.EndToEndOnly
        objDM.ExternalOnly = frmDM.ExternalOnly
        objDM.InternalOnly = frmDM.InternalOnly
        objDM.SpecificProperties = frmDM.SpecificProperties
        objDM.SyncConflict = frmDM.SyncConflict
        objDM.SyncDirection = frmDM.SyncDirection
        objDM.BaseFile = frmDM.BaseFile
        ' Only a Win32Exception is caught; any other error from Create fails the test.
        Try
            objDM.Create(True)
        Catch ex As System.ComponentModel.Win32Exception
            ' Create opens the new workbook with its program; there is none here.
        End Try

        ' Nothing may have been reported while the workbook was being created.
        Assert.Empty(mcolProblems)
        Dim objWorkbook As New Aspose.Cells.Workbook(strFile)
        ' The activity rows are expected on the worksheet named "Activity".
        Dim objSheet As Aspose.Cells.Worksheet = objWorkbook.Worksheets("Activity")
        Assert.NotNull(objSheet.Cells.FindString("Approve order", Nothing))
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub CreateDataManagerCountsAVsdxBesideTheVsdmMapsAsAFile()
        Dim strRoot As String = Path.Combine(mFolder, "Library")
        ' strMap is the full path that the folder tree uses as the node key.
        Dim strMap As String = MakeMap(strRoot, "order.vsdx", {"Approve order"}, {"Order"})
        LoadMaps(strRoot)

        ' Data Manager > Create with only the drawing ticked; with VSDM maps registered the root lists .vsdx drawings too.
        Dim frmDM As New frmDataManager
        frmDM.Create()
        Using tmrDM As Timer = Answer(Of frmDataManager)(Sub(frm)
                                                             ' Only the drawing's node is ticked, not the root
                                                             ' folder above it.
                                                             frm.tvFolders.Nodes(0).Nodes(strMap).Checked = True
                                                             frm.tvwProperties.Nodes("Loaded Properties").Nodes("Activity").Nodes(0).Checked = True
                                                             frm.cmdOK.PerformClick()
                                                         End Sub)
            frmDM.ShowDialog(gfrmMainMDI)
        End Using

        Assert.True(frmDM.bolOK, String.Join(Environment.NewLine, mcolProblems))
        ' The choice must be exactly that one file, and no folder.
        Assert.Equal({strMap}, frmDM.ChosenFoldersAndFiles(False, True))
        Assert.Empty(frmDM.ChosenFoldersAndFiles(True, False))
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub EditDataManagerKeepsTheTypeOfAChosenPropertyNoLoadedElementHas()
        Dim strRoot As String = Path.Combine(mFolder, "Library")
        MakeMap(strRoot, "order.vsdx", {"Approve order"}, {"Order"})
        LoadMaps(strRoot)
        Dim strFile As String = Path.Combine(mFolder, "Order Data.xlsx")
        ' A set on the library that chose an activity Number property the loaded activities do not have.
        Dim objDM As New DataManager(strFile)
        ' The multi-map root is added as a chosen folder directly, without the dialog.
        objDM.ChosenFolders.Add(ProcessNavigatorSupport.MultiMapRoot(True))
        ' The property is written as "element:name:type": an activity property Budget of type
        ' Number, which no loaded activity has.
        objDM.AddObject("Activity:Budget:Number", False)
        objDM.Create(False)

        ' Data Manager > Edit on that file, then OK: the form's properties are what frmMain saves again.
        Dim frmDM As New frmDataManager
        ' Edit reads the settings back from the file, and must succeed before the dialog is shown.
        Assert.True(frmDM.Edit(strFile))
        Using tmrDM As Timer = Answer(Of frmDataManager)(Sub(frm) frm.cmdOK.PerformClick())
            frmDM.ShowDialog(gfrmMainMDI)
        End Using

        Assert.True(frmDM.bolOK, String.Join(Environment.NewLine, mcolProblems))
        ' After OK, the property must still be listed with its Number type.
        Assert.Equal({"Activity:Budget:Number"}, frmDM.ChosenProperties())
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub UserDefinedReportTransformsTheLoadedMapsIntoTheReportsFolder()
        Dim strRoot As String = Path.Combine(mFolder, "Library")
        MakeMap(strRoot, "order.vsdx", {"Approve order"}, {"Order", "Invoice"}, {"Order>Approve order", "Approve order>Invoice"}, "Sell")
        LoadMaps(strRoot)
        Dim strReports As String = Path.Combine(mFolder, "Reports")
        Directory.CreateDirectory(strReports)
        ' The Reports setting tells the report where to write, so it points to this test's folder.
        Registry.CurrentUser.CreateSubKey(c_strAE).SetValue("Reports", strReports)
        Dim strTransform As String = Path.Combine(mFolder, "Activities.xsl")
        ' The stylesheet writes each Activity/Name in the catalogue as one paragraph.
        File.WriteAllText(strTransform, "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:template match=""/""><html><body>" &
                          "<xsl:for-each select=""//Activity/Name""><p><xsl:value-of select="".""/></p></xsl:for-each></body></html></xsl:template></xsl:stylesheet>")

        ' Reports: the report definition chosen, Generate pressed and the question answered Yes.
        Using tmrYes As Timer = Answer(Of Form)(Sub(frm) frm.DialogResult = DialogResult.Yes, "MessageBoxForm")
            ' Both timers are running before the menu click. The inner one fills in the report
            ' form and presses Generate; the outer one answers Yes to the message box that
            ' follows.
            Using tmrReport As Timer = Answer(Of frmXSLTransform)(Sub(frm)
                                                                      frm.txtXSLFile.Text = strTransform
                                                                      frm.Button4.PerformClick()
                                                                  End Sub)
                ' The click returns only after its modal dialogs close, and the two timers close
                ' them.
                gfrmMainMDI.mnuReports.PerformClick()
            End Using
        End Using

        ' Exactly one report, named with "Activities.html" at its end, must be in the Reports
        ' folder.
        Dim strReport As String = Assert.Single(Directory.GetFiles(strReports, "*Activities.html"))
        ' The stylesheet's paragraph shows that Approve order was in the loaded maps.
        Assert.Contains("<p>Approve order</p>", File.ReadAllText(strReport))
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub UserDefinedReportReadsNoDocumentTheReportDefinitionNames()
        Dim strRoot As String = Path.Combine(mFolder, "Library")
        MakeMap(strRoot, "order.vsdx", {"Approve order"}, {"Order"})
        LoadMaps(strRoot)
        Dim strReports As String = Path.Combine(mFolder, "Reports")
        Directory.CreateDirectory(strReports)
        Registry.CurrentUser.CreateSubKey(c_strAE).SetValue("Reports", strReports)
        ' Notes.xml sits beside the stylesheet and holds text that must not reach any report.
        File.WriteAllText(Path.Combine(mFolder, "Notes.xml"), "<Notes><Note>Kept apart</Note></Notes>")
        Dim strTransform As String = Path.Combine(mFolder, "Notes.xsl")
        ' document('Notes.xml') names a file relative to the stylesheet; the test checks that this
        ' file is not read.
        File.WriteAllText(strTransform, "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:template match=""/""><html><body>" &
                          "<p><xsl:value-of select=""document('Notes.xml')//Note""/></p></body></html></xsl:template></xsl:stylesheet>")

        ' A report definition from elsewhere runs on the catalogue alone: the document it names is not read.
        Using tmrYes As Timer = Answer(Of Form)(Sub(frm) frm.DialogResult = DialogResult.Yes, "MessageBoxForm")
            Using tmrReport As Timer = Answer(Of frmXSLTransform)(Sub(frm)
                                                                      frm.txtXSLFile.Text = strTransform
                                                                      frm.Button4.PerformClick()
                                                                  End Sub)
                gfrmMainMDI.mnuReports.PerformClick()
            End Using
        End Using

        ' No file in the Reports folder may contain the text from Notes.xml.
        Assert.DoesNotContain(Directory.GetFiles(strReports), Function(f) File.ReadAllText(f).Contains("Kept apart"))
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub OptionsAndMappingOptionsDialogsSaveWhatTheUserSets()
        Dim strRoot As String = Path.Combine(mFolder, "Library")
        Dim strOther As String = Path.Combine(mFolder, "Other Library")
        MakeMap(strRoot, "order.vsdx", {"Approve order"}, {"Order"})
        ' A second library holds a different map, so the list shows whether the root really
        ' changed.
        MakeMap(strOther, "invoice.vsdx", {"Send invoice"}, {"Invoice"})
        LoadMaps(strRoot)

        ' Tools > Options: another multi-map root, OK; the map list shows that library.
        Using tmrOptions As Timer = Answer(Of frmOptions)(Sub(frm)
                                                              ' The new root is typed into the text box before OK.
                                                              frm.txtMultiMapRootLocation.Text = strOther
                                                              frm.cmdOK.PerformClick()
                                                          End Sub)
            gfrmMainMDI.mnuToolsOption.PerformClick()
        End Using
        Assert.Equal(strOther, ProcessNavigatorSupport.MultiMapRoot(True))
        ' The map list must show exactly one item, whose second column is the map name without its
        ' extension: "invoice".
        Assert.Equal("invoice", Assert.Single(gfrmMainMDI.lvwMaps.Items.Cast(Of ListViewItem)()).SubItems(1).Text)

        ' Mapping Options: the IDEF tab option turned over and a properties file named (none ships), OK;
        ' the Mapping Edition reads both from the registry.
        Dim strProperties As String = Path.Combine(mFolder, "Properties.xml")
        File.WriteAllText(strProperties, "<Properties><ActivityProperties/><DeliverableProperties/><NodeProperties/></Properties>")
        ' The current value is read first, with False when it is absent, so the test can flip
        ' whichever value is set.
        Dim blnShowIDEF As Boolean = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, c_strME, "ShowIDEFTab", False))
        Dim blnStillOpen As Boolean
        Try
            Using tmrMapping As Timer = Answer(Of Renvarex.ProcessNavigator.MappingEdition.Forms.frmConfigure)(Sub(frm)
                                                                                                                   ' The box is set to the opposite of the stored
                                                                                                                   ' value.
                                                                                                                   frm.chkShowIDEF.CheckState = If(blnShowIDEF, CheckState.Unchecked, CheckState.Checked)
                                                                                                                   frm.txtProperties.Text = strProperties
                                                                                                                   frm.cmdOK.PerformClick()
                                                                                                                   ' If the form is still visible after OK, the OK was
                                                                                                                   ' refused. The form is then closed so the click
                                                                                                                   ' returns, and the assert below fails.
                                                                                                                   blnStillOpen = frm.Visible
                                                                                                                   If blnStillOpen Then frm.Close()
                                                                                                               End Sub)
                gfrmMainMDI.mnuMappingOptions.PerformClick()
            End Using
            Assert.False(blnStillOpen)
            ' The registry must now hold the flipped value.
            Assert.Equal(Not blnShowIDEF, CBool(RegistryInterface.ReadValue(Registry.CurrentUser, c_strME, "ShowIDEFTab", False)))
            ' The properties file named in the dialog must be the one the program now reports.
            Assert.Equal(strProperties, ProcessNavigatorSupport.PropertiesFileName)
        Finally
            ' Removed afterwards, so later tests do not load this empty properties file.
            Registry.CurrentUser.CreateSubKey(c_strME).DeleteValue("Properties XML File", False)
        End Try
        UnloadMaps()
    End Sub

    <Fact>
    Public Sub OptionsWithAMissingTaskFileReturnsToTheCommandLineAutomationTab()
        LoadMaps(mFolder)
        Dim strTab As String = Nothing
        Using tmrOptions As Timer = Answer(Of frmOptions)(Sub(frm)
                                                              ' This task definition file does not exist.
                                                              frm.txtTaskDefinitionFile.Text = Path.Combine(mFolder, "missing.xml")
                                                              frm.cmdOK.PerformClick()
                                                              ' Records which tab the form selects after the
                                                              ' refused OK; Cancel then closes the form so the
                                                              ' click can return.
                                                              strTab = frm.tabControlOptions.SelectedTab.Name
                                                              frm.cmdCancel.PerformClick()
                                                          End Sub)
            gfrmMainMDI.mnuToolsOption.PerformClick()
        End Using
        Assert.Equal("tabCommandLineAutomation", strTab)
    End Sub

    <Fact>
    Public Sub OptionsSavesTheProcessMetricsPathsInTheSaveThatEnablesProcessMetrics()
        LoadMaps(mFolder)
        Dim objKey As RegistryKey = Registry.CurrentUser.CreateSubKey(c_strAE)
        ' The previous values are kept to be restored in Finally; Nothing means the value was
        ' absent, and it is deleted again.
        Dim objEnabled As Object = objKey.GetValue("Enable Process Metrics")
        Dim objOutput As Object = objKey.GetValue("Process Metrics Output Path")
        ' Process Metrics starts out disabled, so the dialog enables it for the first time.
        objKey.SetValue("Enable Process Metrics", False)
        Dim strOutput As String = Path.Combine(mFolder, "Metrics")
        Try
            ' Process Metrics ticked for the first time and an output folder entered, OK.
            Using tmrOptions As Timer = Answer(Of frmOptions)(Sub(frm)
                                                                  frm.chkEnableProcessMetrics.Checked = True
                                                                  frm.txtProcessMetricsReportOutput.Text = strOutput
                                                                  frm.cmdOK.PerformClick()
                                                              End Sub)
                gfrmMainMDI.mnuToolsOption.PerformClick()
            End Using
            ' The output path must be saved by the same OK that enables Process Metrics.
            Assert.Equal(strOutput, CStr(RegistryInterface.ReadValue(Registry.CurrentUser, c_strAE, "Process Metrics Output Path", "")))
        Finally
            objKey = Registry.CurrentUser.CreateSubKey(c_strAE)
            ' Restores the previous value, or removes the value if it was not there before the
            ' test.
            If objEnabled Is Nothing Then objKey.DeleteValue("Enable Process Metrics", False) Else objKey.SetValue("Enable Process Metrics", objEnabled)
            If objOutput Is Nothing Then objKey.DeleteValue("Process Metrics Output Path", False) Else objKey.SetValue("Process Metrics Output Path", objOutput)
        End Try
    End Sub

    <Fact>
    Public Sub OptionsLoadsTheDataTypesOfAPropertiesFileWithARowWithoutAName()
        LoadMaps(mFolder)
        Dim strProperties As String = Path.Combine(mFolder, "Properties.xml")
        ' The second row has a data type but no rowName, and the file's root element is
        ' ProcessNavigator.
        File.WriteAllText(strProperties, "<ProcessNavigator><ActivityProperties><row rowName=""Cost"" rowVisioDataType=""7""/><row rowVisioDataType=""2""/></ActivityProperties></ProcessNavigator>")
        Dim excLoad As Exception = Nothing
        Dim colNames As New List(Of String)
        ' Export tab: Override Data Types ticked, the properties file named and Load pressed.
        Using tmrOptions As Timer = Answer(Of frmOptions)(Sub(frm)
                                                              frm.tabControlOptions.SelectedTab = frm.tabExport
                                                              frm.chkOverrideDataTypes.Checked = True
                                                              frm.txtPropertiesXMLFile.Text = strProperties
                                                              ' An exception thrown inside the timer tick would
                                                              ' not reach the test's call, so it is caught here
                                                              ' and asserted afterwards.
                                                              Try
                                                                  frm.btnLoadDataTypes.PerformClick()
                                                              Catch ex As Exception
                                                                  excLoad = ex
                                                              End Try
                                                              ' Reads the first cell of each row in the data types
                                                              ' grid.
                                                              colNames.AddRange(frm.dgDataTypes.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
                                                              frm.cmdCancel.PerformClick()
                                                          End Sub)
            gfrmMainMDI.mnuToolsOption.PerformClick()
        End Using
        Assert.Null(excLoad)
        ' Only Cost is listed; the row without a name is left out, and loading does not throw.
        Assert.Equal({"Cost"}, colNames)
    End Sub

End Class
