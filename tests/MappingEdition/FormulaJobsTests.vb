Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.MappingEdition.Wrapper
Imports Visio = Microsoft.Office.Interop.Visio

''' <summary>
''' Mapping Edition jobs that read back the results of the formulas they write into cells: a swimlane (flexilane) dropped
''' and sized to its page, and Change Overall Approval Status applied when Visio opens the map. Behind the licence check.
''' </summary>
Public Class FormulaJobsTests
    Implements IDisposable

    Private ReadOnly mappVisio As New Visio.Application
    Private ReadOnly mobjConnect As New Connect
    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "rvx-fj-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Using keyME As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition")
            keyME.SetValue("Show on Node", "False")
        End Using
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Renvarex\Process Navigator").SetValue("Installation Folder", AppDomain.CurrentDomain.BaseDirectory)
        Directory.CreateDirectory(mstrFolder)
        mobjConnect.OnConnection(mappVisio, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, New Object() {})
        mobjConnect.Ribbon_Load(New MappingEditionTests.TestRibbon)
        PassedLicenceCheck(True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For intDoc As Integer = mappVisio.Documents.Count To 1 Step -1
            mappVisio.Documents(intDoc).Close()
        Next
        mobjConnect.OnBeginShutdown(New Object() {})
        PassedLicenceCheck(False)
        Directory.Delete(mstrFolder, True)
    End Sub

    ''' <summary>A new drawing made a map with Enable, and the shipped stencil opened docked beside it.</summary>
    Private Function NewMap(ByVal strName As String, ByRef docStencil As Visio.Document) As Visio.Document
        Dim docMap As Visio.Document = MappingEditionTests.NewDrawing(mappVisio, Path.Combine(mstrFolder, strName))
        mobjConnect.OnAction(New MappingEditionTests.TestControl("btnRenvarexEnable"))
        docStencil = mappVisio.Documents.OpenEx(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Process Navigator", "Templates and Stencils", "Renvarex", "Renvarex Process Map.vssx"), Visio.VisOpenSaveArgs.visOpenDocked)
        Return docMap
    End Function

    <Fact>
    Public Sub FlexilaneDropped_ItsFormOpensWithTheLabelHeightOfTheShapeSizedToThePage()
        Dim docStencil As Visio.Document = Nothing
        Dim docMap As Visio.Document = NewMap("lanes.vsdx", docStencil)
        Dim strLabelHeight As String = Nothing
        ' The property forms are owned by Visio's main window, found by its process name (see FormsAndLayoutTests).
        Dim strVisio As String = Path.Combine(mstrFolder, "Visio")
        File.Copy("/bin/sleep", strVisio)
        Using prcVisio As Diagnostics.Process = Diagnostics.Process.Start(strVisio, "60"), tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, Sub()
                                     Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frmFlexilane" AndAlso f.Visible)
                                     If frm Is Nothing Then Return
                                     strLabelHeight = frm.Controls.Find("txtLabelHeight", True)(0).Text
                                     frm.Close()
                                 End Sub
            tmr.Start()
            docMap.Pages(1).Drop(docStencil.Masters("Swimlane"), 3, 4)
            prcVisio.Kill()
        End Using

        ' Sized to the page in the horizontal layout, its Height is the page's width (8.5 in) less 0.5 in; Controls.Y1 (6 in) is 75% of it.
        Assert.Equal("25", strLabelHeight)
    End Sub

    <Fact>
    Public Sub ChangeOverallApprovalStatus_AnApprovedNodeGetsItsNextVersionWhenVisioOpensTheMap()
        Dim docStencil As Visio.Document = Nothing
        Dim docMap As Visio.Document = NewMap("approval.vsdx", docStencil)
        Dim shpNode As Visio.Shape = docMap.Pages(1).Drop(docStencil.Masters("Node"), 4, 4)
        shpNode.Cells("Prop.Version").FormulaU = "3"
        shpNode.AddNamedRow(Visio.VisSectionIndices.visSectionProp, "QA", 0)
        shpNode.Cells("Prop.QA").FormulaU = """Approved"""
        Dim strNode As String = MappingEditionTests.AddInModel().Maps.Item(docMap.FullName).Nodes.Cast(Of Node)().Single().UniqueID
        Dim strMap As String = docMap.FullName
        docMap.Save()
        docMap.Close()

        ' The queue Change Overall Approval Status (a task of the Analyst Edition) writes into the map.
        Using objFile As VisioFileInterface = VisioFileInterface.GetVisioFileInterface(strMap)
            Dim objQueue As New LoadTimeProcessingInterface(objFile)
            objQueue.AddChangeOverallApprovalStatus("QA", "Approved", True, False, strNode)
            objQueue.Save(objFile)
        End Using
        docMap = mappVisio.Documents.Open(strMap)

        Assert.Equal(4.0, docMap.Pages(1).Shapes.Cast(Of Visio.Shape).Single(Function(s) s.Name = shpNode.Name).Cells("Prop.Version").ResultIU)
    End Sub

End Class
