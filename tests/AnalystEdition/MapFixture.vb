Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.AnalystEdition
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

' Shared by the Analyst Edition job tests: the registry as an install leaves it, maps drawn from the
' shipped template through the Visio stand-in, and a folder of maps loaded as frmMain loads it.
Friend Module MapFixture

    ''' <summary>
    ''' The installation folder is the test output (the 001 project copies Process Navigator\Templates
    ''' and Stencils\Renvarex there); .vsd and Visio.Drawing\CurVer name Visio 2013 or later. No user override of template or stencil.
    ''' </summary>
    Friend Sub RegisterInstallation()
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Renvarex\Process Navigator").SetValue("Installation Folder", AppDomain.CurrentDomain.BaseDirectory)
        Registry.ClassesRoot.CreateSubKey(".vsd").SetValue("", "Visio.Drawing.15")
        Registry.ClassesRoot.CreateSubKey("Visio.Drawing\CurVer").SetValue("", "Visio.Drawing.15")
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Renvarex\Process Navigator\Mapping Edition")
            key.DeleteValue("Template File", False)
            key.DeleteValue("Stencil File", False)
        End Using
    End Sub

    ''' <summary>
    ''' Draws a map in strFolder as Generate Next Level does: made from the shipped template through
    ''' gProcessObjects, masters dropped from the shipped stencil, connections glued, then saved (with
    ''' the solution XML the add-in writes on save) and unloaded. A connection "Order>Approve" makes deliverable Order an input of activity Approve;
    ''' "Approve>Invoice" makes Invoice an output. onPage may add more to the page before the save.
    ''' </summary>
    Friend Function MakeMap(ByVal strFolder As String, ByVal strName As String, ByVal strActivities As String(), ByVal strDeliverables As String(),
                            Optional ByVal strConnections As String() = Nothing, Optional ByVal strNode As String = "",
                            Optional ByVal onPage As Action(Of MapPage) = Nothing) As String
        RegisterInstallation()
        DropDisposedMainForms()
        Directory.CreateDirectory(strFolder)
        Dim strFile As String = Path.Combine(strFolder, strName)
        Dim objMap As Map = gProcessObjects.Maps.CreateOrOpenMap(strFile)
        Dim objPage As MapPage = objMap.MapPages(1)
        Dim colElements As New Dictionary(Of String, Object)
        Dim dblX As Double = 1.5
        For Each strActivity As String In strActivities
            colElements(strActivity) = objPage.CreateActivity(strActivity, dblX, 5.0)
            dblX += 2.0
        Next
        dblX = 1.5
        For Each strDeliverable As String In strDeliverables
            colElements(strDeliverable) = objPage.CreateDeliverable(strDeliverable, "Deliverable", dblX, 2.0)
            dblX += 2.0
        Next
        For Each strConnection As String In If(strConnections, {})
            Dim strEnds As String() = strConnection.Split(">"c)
            If TypeOf colElements(strEnds(0)) Is Activity Then
                CType(colElements(strEnds(0)), Activity).ConnectOutput(CType(colElements(strEnds(1)), Deliverable))
            Else
                CType(colElements(strEnds(1)), Activity).ConnectIDEFInput(CType(colElements(strEnds(0)), Deliverable))
            End If
        Next
        If strNode <> "" Then objPage.CreateNode(strNode)
        If onPage IsNot Nothing Then onPage(objPage)
        ' The add-in's part when Visio saves: the map's solution XML written into the drawing.
        Using objFileInterface As New VisioInterface.VisioAPISolutionXmlFileInterface(objMap.Document)
            objFileInterface.UpdateSolutionXML(objMap)
        End Using
        objMap.Save()
        gProcessObjects.Maps.Delete(strFile)
        Return strFile
    End Function

    ''' <summary>A copy of the shipped Excel template, filled as Generate from Excel reads it: one row a shape below its headings.</summary>
    Friend Sub MakeWorkbook(ByVal strFile As String, ParamArray strRows As String()())
        Dim wbk As New Aspose.Cells.Workbook(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Process Navigator", "Templates and Stencils", "Renvarex Minimum Template.xlt"))
        Dim wks As Aspose.Cells.Worksheet = wbk.Worksheets("Process Elements")
        For intRow As Integer = 0 To strRows.Length - 1
            For intColumn As Integer = 0 To 3
                wks.Cells(intRow + 1, intColumn).PutValue(strRows(intRow)(intColumn))
            Next
        Next
        wbk.Save(strFile)
    End Sub

    ''' <summary>
    ''' Behind the licence check, as Main goes on: the main form (one for the whole run, as in the
    ''' program) on the folder as multi-map root, then the maps loaded into gProcessObjects as a task
    ''' run loads them (frmMain.CheckAndAddAllMaps). Maps loaded by an earlier test are unloaded first.
    ''' </summary>
    Friend Sub LoadMaps(ByVal strFolder As String)
        RegisterInstallation()
        DropDisposedMainForms()
        UnloadMaps()
        ProcessNavigatorSupport.MultiMapRoot(True) = strFolder
        ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trUnattended
        If mdlMain.gfrmMainMDI Is Nothing OrElse mdlMain.gfrmMainMDI.IsDisposed Then
            mdlMain.gfrmMainMDI = New frmMain
            mdlMain.gfrmMainMDI.InitialiseForm()
        Else
            mdlMain.gfrmMainMDI.InitialiseMapsList()
        End If
        mdlMain.LoadDocuments()
    End Sub

    ''' <summary>The map as the Analyst Edition reads it from its file again.</summary>
    Friend Function Reloaded(ByVal strFile As String) As Map
        If gProcessObjects.Maps.IsLoaded(strFile) Then gProcessObjects.Maps.Delete(strFile)
        gProcessObjects.Maps.Add(strFile)
        Return gProcessObjects.Maps.Item(strFile)
    End Function

    Friend Sub UnloadMaps()
        For Each strFile As String In gProcessObjects.Maps.Cast(Of Map)().Select(Function(m) m.FullPathAndFileName).ToList()
            gProcessObjects.Maps.Delete(strFile)
        Next
        For Each strFile As String In gProcessObjects.ProcessHierarchies.Cast(Of ProcessHierarchy)().Select(Function(h) h.FullPathAndFileName).ToList()
            gProcessObjects.ProcessHierarchies.Delete(strFile)
        Next
    End Sub

    ''' <summary>
    ''' The program has one main form for its life; a test that disposed its own frmMain leaves the
    ''' form's WithEvents handlers on the model and the progress events, so those are dropped.
    ''' </summary>
    Private Sub DropDisposedMainForms()
        For Each objSource As Object In {gProcessObjects, gProcessObjects.Maps, gEventProgress, gProcessObjects.EventProgress}
            Dim t As Type = objSource.GetType()
            While t IsNot Nothing
                For Each fld As FieldInfo In t.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    Dim del As [Delegate] = TryCast(fld.GetValue(objSource), [Delegate])
                    If del Is Nothing Then Continue For
                    For Each d As [Delegate] In del.GetInvocationList()
                        Dim frm As frmMain = TryCast(d.Target, frmMain)
                        If frm IsNot Nothing AndAlso frm.IsDisposed Then fld.SetValue(objSource, [Delegate].Remove(CType(fld.GetValue(objSource), [Delegate]), d))
                    Next
                Next
                t = t.BaseType
            End While
        Next
    End Sub

End Module
