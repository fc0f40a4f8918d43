' Keeps the planning chart objects in gProcessModel.PlanningCharts in step with a Visio document
' by overriding the base sink's document, page and master handlers. Before any save, the chart is
' written to its solution XML. On Save As, the old full name is stored in mstrOldFileName so that
' the later DocumentSavedAs handler can move the chart to its new name. Page and shape changes go
' to the chart, or to the chart page found with a "FILENAME!pageID" key. Shape additions are
' filtered by two counters: the module-level mintHidePopups and the page's DisabledWindowsCount.
Option Explicit On
Option Strict On

Imports Renvarex.ProcessNavigator.Common.ProcessObjects

<System.Runtime.InteropServices.Guid(clsPlanningChartEventSink.ClassId), System.Runtime.InteropServices.ComVisible(True)> _
Public Class clsPlanningChartEventSink
    Inherits clsDocEventSinkBase

#Region " COM GUIDs "

    ' This GUID provides the COM identity for this class.
    ' If you change it, existing clients will no longer
    ' be able to access the class.
    Public Const ClassId As String = "0241EFEA-6F85-4657-991B-96FECBB4E1BD"

#End Region

    ''' <summary>
    ''' Friend, so only this assembly can create a sink; it adds nothing to the base constructor.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
    End Sub

#Region " Document Events "

    ''' <summary>
    ''' Written in docObj_BeforeDocumentSaveAs and read in docObj_DocumentSavedAs, so it only holds
    ''' the right name when those two run in that order for the same document.
    ''' </summary>
    Private mstrOldFileName As String

    ''' <summary>
    ''' Puts the chart's current state into its solution XML before Visio writes the file. The Using
    ''' block disposes the XML interface even if UpdateSolutionXML throws.
    ''' </summary>
    Protected Overrides Sub docObj_BeforeDocumentSave(ByVal doc As Microsoft.Office.Interop.Visio.Document)

        Dim objPlanningChart As PlanningChart

        objPlanningChart = gProcessModel.PlanningCharts.Item(doc.FullName)

        Using objVisioAPIXMLFileInterface As New Renvarex.ProcessNavigator.Common.ProcessObjects.VisioInterface.VisioAPISolutionXmlFileInterface(doc)
            objVisioAPIXMLFileInterface.UpdateSolutionXML(objPlanningChart)
        End Using

    End Sub

    '************************************************************************************************************************************
    'Need to detect when a Planning Chart is saved as
    'Need to update Solution XML file name and reference to the Planning Chart name
    '************************************************************************************************************************************
    Protected Overrides Sub docObj_BeforeDocumentSaveAs(ByVal doc As Microsoft.Office.Interop.Visio.Document)

        Dim objPlanningChart As PlanningChart

        objPlanningChart = gProcessModel.PlanningCharts.Item(doc.FullName)

        Using objVisioAPIXMLFileInterface As New Renvarex.ProcessNavigator.Common.ProcessObjects.VisioInterface.VisioAPISolutionXmlFileInterface(doc)
            objVisioAPIXMLFileInterface.UpdateSolutionXML(objPlanningChart)
        End Using

        'This value is to pass through to the DocumentSavedAs event - it represents the Planning Charts OLD file name
        mstrOldFileName = doc.FullName

    End Sub

    ''' <summary>
    ''' Resets the base class's mintDeletePagesCount to zero before removing the page from the chart
    ''' model.
    ''' </summary>
    Protected Overrides Sub docObj_BeforePageDelete(ByVal Page As Microsoft.Office.Interop.Visio.Page)

        Dim strUniqueID As String

        mintDeletePagesCount = 0

        gobjEventProgress.RaiseProgressDisplayMessage("The page '" & Page.Name & "' has been deleted")

        strUniqueID = Page.PageSheet.UniqueID(1)

        ' Charts are keyed by the upper-cased full name of the page's document. The cast to
        ' IVDocument is only there to reach FullName under Option Strict.
        gProcessModel.PlanningCharts.Item(UCase(CType(Page.Document, Microsoft.Office.Interop.Visio.IVDocument).FullName)).DeletePlanningChartPage(Page)

    End Sub

    ''' <summary>
    ''' A plain save only runs the VSD check, because docObj_BeforeDocumentSave has already updated
    ''' the solution XML.
    ''' </summary>
    Protected Overrides Sub docObj_DocumentSaved(ByVal doc As Microsoft.Office.Interop.Visio.Document)
        CheckAndWarnAboutVSDFiles(doc)
    End Sub

    Protected Overrides Sub docObj_DocumentSavedAs(ByVal doc As Microsoft.Office.Interop.Visio.Document)

        ' The chart must be moved from the old name to the new one first, because the next line
        ' looks it up by the new name. The VSD warning is skipped for charts flagged as Visio
        ' exports.
        gProcessModel.PlanningCharts.SavedAs(mstrOldFileName, doc.FullName)
        If gProcessModel.PlanningCharts.Item(doc.FullName).IsVisioExport = False Then
            CheckAndWarnAboutVSDFiles(doc)
        End If

    End Sub

    ''' <summary>
    ''' The page is added to its chart (second argument True) before docObj_PageChanged is called
    ''' directly for it.
    ''' </summary>
    Protected Overrides Sub docObj_PageAdded(ByVal Page As Microsoft.Office.Interop.Visio.Page)

        Dim strPageID As String

        gobjEventProgress.RaiseProgressDisplayMessage("Page added")

        strPageID = Page.PageSheet.UniqueID(1)

        'call docObj_PageChanged (since VISIO fails to send the WindowChanged event when the page properties are opened)
        gProcessModel.PlanningCharts.Item(UCase(CType(Page.Document, Microsoft.Office.Interop.Visio.IVDocument).FullName)).AddPlanningChartPage(Page, True)
        docObj_PageChanged(Page)

    End Sub

#End Region

#Region " Page Events "

    ''' <summary>
    ''' The progress message uses the shape's text when there is any, and generic wording otherwise.
    ''' </summary>
    Protected Overrides Sub pagObj_BeforeShapeDelete(ByVal pagObj As Microsoft.Office.Interop.Visio.Page, ByVal Shape As Microsoft.Office.Interop.Visio.Shape)

        If Shape.Text <> "" Then
            gobjEventProgress.RaiseProgressDisplayMessage("The shape '" & Shape.Text & "' has been deleted")
        Else
            gobjEventProgress.RaiseProgressDisplayMessage("A shape has been deleted")
        End If

        Dim objPlanningChartPage As Renvarex.ProcessNavigator.Common.ProcessObjects.PlanningChartPage
        Dim strFileName As String
        Dim strKey As String

        strFileName = UCase(CType(Shape.Document, Microsoft.Office.Interop.Visio.IVDocument).FullName)
        ' The page key joins the upper-cased file name and the page sheet's unique ID with "!".
        ' For example, a file name of "C:\PLAN.VSD" and a page ID P give the key "C:\PLAN.VSD!P".
        strKey = strFileName & "!" & CType(Shape.ContainingPage.PageSheet, Microsoft.Office.Interop.Visio.IVShape).UniqueID(1)
        objPlanningChartPage = gProcessModel.PlanningCharts.Item(strFileName).PlanningChartPages.Item(strKey)

        objPlanningChartPage.DeleteShape(Shape)

    End Sub

    ''' <summary>
    ''' Empty overrides: cell changes, connections and new masters make no change to the planning
    ''' chart model.
    ''' </summary>
    Protected Overrides Sub pagObj_CellChanged(ByVal pagObj As Microsoft.Office.Interop.Visio.Page, ByVal Cell As Microsoft.Office.Interop.Visio.Cell)

    End Sub

    Protected Overrides Sub pagObj_ConnectionsAdded(ByVal pagObj As Microsoft.Office.Interop.Visio.Page, ByVal Connects As Microsoft.Office.Interop.Visio.Connects)
    End Sub

    Protected Overrides Sub pagObj_ConnectionsDeleted(ByVal pagObj As Microsoft.Office.Interop.Visio.Page, ByVal Connects As Microsoft.Office.Interop.Visio.Connects)
    End Sub

    ''' <summary>
    ''' There are two paths. While the page's DisabledWindowsCount or mintHidePopups is above zero,
    ''' only shapes that pass IsPNPlanningChartShape are added. Each one uses up one pending popup,
    ''' if there is any, and lowers DisabledWindowsCount. Otherwise only shapes of type "Process"
    ''' are added.
    ''' </summary>
    Protected Overrides Sub pagObj_ShapeAdded(ByVal pagObj As Microsoft.Office.Interop.Visio.Page, ByVal Shape As Microsoft.Office.Interop.Visio.Shape)

        Dim objPlanningChartPage As Renvarex.ProcessNavigator.Common.ProcessObjects.PlanningChartPage
        Dim strFileName As String
        Dim strKey As String
        Dim blnDeleteOperation As Boolean
        Dim strShapeType As String
        Dim strShapeUniqueID As String

        strFileName = UCase(CType(Shape.Document, Microsoft.Office.Interop.Visio.IVDocument).FullName)
        strKey = strFileName & "!" & CType(Shape.ContainingPage.PageSheet, Microsoft.Office.Interop.Visio.IVShape).UniqueID(1)
        strShapeUniqueID = CType(Shape, Microsoft.Office.Interop.Visio.IVShape).UniqueID(1)

        objPlanningChartPage = gProcessModel.PlanningCharts.Item(strFileName).PlanningChartPages.Item(strKey)

        ' True whenever the page has pending disabled windows, whatever the name suggests. For
        ' example, with DisabledWindowsCount 1 and mintHidePopups 0, the first PN shape is added
        ' and the count drops to 0, so the next shape goes through the type check instead.
        blnDeleteOperation = objPlanningChartPage.DisabledWindowsCount > 0

        If blnDeleteOperation Or mintHidePopups > 0 Then
            'If Shape is a ProcessNavigator shape, Add to corresponding Map page process object
            If Renvarex.ProcessNavigator.Common.Helper.VisioSupport.IsPNPlanningChartShape(Shape) Then
                objPlanningChartPage.Add(Shape)
                ' Each added shape consumes one pending popup count, and the count never goes below zero
                ' here.
                If mintHidePopups > 0 Then
                    mintHidePopups = CShort(mintHidePopups - 1)
                Else
                    mintHidePopups = 0
                End If
                With objPlanningChartPage
                    ' Decremented for every shape added through this branch, whichever counter
                    ' triggered it.
                    .DisabledWindowsCount -= 1
                End With
            End If
        Else
            ' Any type other than "Process", including an empty string, leaves the model
            ' unchanged.
            strShapeType = Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetShapeType(Shape)
            Select Case strShapeType
                Case "Process"
                    With objPlanningChartPage
                        .Add(Shape)
                    End With
                Case Else
                    'Do nothing (the Shape is being added from the stencil)
            End Select

        End If

    End Sub

#End Region

#Region " Master Events "

    Protected Overrides Sub docObj_MasterAdded(ByVal Master As Microsoft.Office.Interop.Visio.Master)

    End Sub

#End Region

End Class
