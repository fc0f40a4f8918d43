' Keeps the in-memory process model in step with a Visio process hierarchy document by handling
' its document, page and shape events. Before any save, the document's ProcessHierarchy is written
' into the solution XML. A Save As records the old full name so the after-save handler can move
' the hierarchy entry to the new name. Page and shape events look up the hierarchy by upper-cased
' full name, and the page by a combined key, then forward the change. Shape additions are filtered
' by pending popup-hiding counters shared with the base class.
Imports System.Windows.Forms
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects.VisioInterface
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Visio = Microsoft.Office.Interop.Visio
''' <summary>
''' The fixed Guid in ClassId gives the COM-visible sink a stable class identity.
''' </summary>
<System.Runtime.InteropServices.Guid(clsProcessHierarchyEventSink.ClassId), _
    System.Runtime.InteropServices.ComVisible(True)> _
Public Class clsProcessHierarchyEventSink
    Inherits clsDocEventSinkBase
    Public Const ClassId As String = "D50519CF-7138-4f36-B75A-9E14F2008F91"
    ''' <summary>
    ''' Holds the document's full name from before a Save As, so DocumentSavedAs can rename the
    ''' hierarchy entry; it is only meaningful between those two events.
    ''' </summary>
    Private mstrOldFileName As String
    ''' <summary>
    ''' Friend, so instances can only be created inside this assembly.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

    End Sub
    Protected Overrides Sub docObj_BeforeDocumentSave(ByVal doc As Visio.Document)
        Dim mprcHierarchy As ProcessHierarchy
        ' The hierarchy is found by the document's full name, and the Using block disposes the XML
        ' interface right after the update.
        mprcHierarchy = gProcessModel.ProcessHierarchies(doc.FullName)
        ' Update the solution XML file.
        Using clsSXF As New VisioAPISolutionXmlFileInterface(doc)
            clsSXF.UpdateSolutionXML(mprcHierarchy)
        End Using
    End Sub
    Protected Overrides Sub docObj_BeforeDocumentSaveAs(ByVal doc As Visio.Document)
        Dim mprcHierarchy As ProcessHierarchy
        mprcHierarchy = gProcessModel.ProcessHierarchies(doc.FullName)
        ' Update the solution XML file.
        Using clsSXF As New VisioAPISolutionXmlFileInterface(doc)
            clsSXF.UpdateSolutionXML(mprcHierarchy)
        End Using
        ' Taken after the XML update, while doc.FullName still holds the old name;
        ' docObj_DocumentSavedAs reads it.
        mstrOldFileName = doc.FullName
    End Sub
    Protected Overrides Sub docObj_BeforePageDelete(ByVal Page As Visio.Page)
        Dim strPageUID As String

        ' Clears the base-class pending page-delete counter each time a page is about to be
        ' deleted.
        mintDeletePagesCount = 0

        gobjEventProgress.RaiseProgressDisplayMessage("The page '" & Page.Name & "' has been deleted")
        strPageUID = Page.PageSheet.UniqueID(1)
        ' The page is removed from the model's hierarchy before Visio deletes it, while its page
        ' sheet can still be read.
        gProcessModel.ProcessHierarchies(UCase(Page.Document.FullName)).DeleteProcessHierarchyPage(Page)
    End Sub
    Protected Overrides Sub docObj_DocumentSaved(ByVal doc As Visio.Document)
        CheckAndWarnAboutVSDFiles(doc)
    End Sub
    Protected Overrides Sub docObj_DocumentSavedAs(ByVal doc As Visio.Document)
        ' Re-keys the hierarchy from the old name to the new one; this must run before the Item
        ' lookup below, which uses the new name.
        gProcessModel.ProcessHierarchies.SavedAs(mstrOldFileName, doc.FullName)
        ' Documents flagged as Visio exports skip the VSD-file warning.
        If (Not gProcessModel.ProcessHierarchies.Item(doc.FullName).IsVisioExport) Then
            CheckAndWarnAboutVSDFiles(doc)
        End If
    End Sub
    Protected Overrides Sub docObj_PageAdded(ByVal Page As Visio.Page)
        Dim strPageUID As String
        Dim prcHierarchy As ProcessHierarchy
        gobjEventProgress.RaiseProgressDisplayMessage("Page added")
        strPageUID = Page.PageSheet.UniqueID(1)
        prcHierarchy = gProcessModel.ProcessHierarchies(UCase(Page.Document.FullName))
        ' After registering the page, the page-changed handler runs too, so a new page gets the
        ' same processing as an edited one.
        prcHierarchy.AddProcessHierarchyPage(Page, True)
        docObj_PageChanged(Page)
    End Sub
    Protected Overrides Sub pagObj_BeforeShapeDelete(ByVal pagObj As Visio.Page, ByVal Shape As Visio.Shape)
        Dim prchpage As ProcessHierarchyPage
        Dim strHierarchyId As String, strPageId As String
        ' Shapes without text get a generic message.
        If Shape.Text <> "" Then
            gobjEventProgress.RaiseProgressDisplayMessage("The shape '" & Shape.Text & "' has been deleted")
        Else
            gobjEventProgress.RaiseProgressDisplayMessage("A shape has been deleted")
        End If
        ' the process hierarchy doc document Id:
        strHierarchyId = UCase(Shape.Document.FullName)
        ' Page keys combine the upper-cased document name and the page sheet's unique ID,
        ' separated by "!".
        strPageId = strHierarchyId & "!" & Shape.ContainingPage.PageSheet.UniqueID(1)
        prchpage = gProcessModel.ProcessHierarchies(strHierarchyId).ProcessHierarchyPages(strPageId)
        prchpage.DeleteShape(Shape)
    End Sub
    Protected Overrides Sub pagObj_CellChanged(ByVal pagObj As Visio.Page, ByVal Cell As Visio.Cell)

    End Sub
    Protected Overrides Sub pagObj_ConnectionsAdded(ByVal pagObj As Visio.Page, ByVal Connects As Visio.Connects)

    End Sub
    Protected Overrides Sub pagObj_ConnectionsDeleted(ByVal pagObj As Visio.Page, ByVal Connects As Visio.Connects)

    End Sub
    Protected Overrides Sub pagObj_ShapeAdded(ByVal pagObj As Visio.Page, ByVal Shape As Visio.Shape)
        Dim strHierarchyId As String = UCase(Shape.Document.FullName)
        Dim strPageId As String = strHierarchyId & "!" & Shape.ContainingPage.PageSheet.UniqueID(1)
        Dim strProcessShapeUniqueID As String = Shape.UniqueID(1)
        Dim prcHierarchyPage As ProcessHierarchyPage = gProcessModel.ProcessHierarchies(strHierarchyId).ProcessHierarchyPages(strPageId)
        ' Fix for Popup windows rendered in the visio drawing.
        ' if any windows got disabled. Then make sure that we don't add them.

        ' We are O.K with this only when its type is a PN process.

        Dim bHasDisabledWindows As Boolean = prcHierarchyPage.DisabledWindowsCount > 0

        ' While the page has disabled windows or popups are being hidden, only PN process
        ' hierarchy shapes are kept; any other added shape is ignored.
        If ((bHasDisabledWindows Or mintHidePopups > 0)) Then
            If VisioSupport.IsPNProcessHierarchyShape(Shape) Then
                prcHierarchyPage.Add(Shape)
                ' Counts one hidden popup down and floors at zero, e.g. 2 becomes 1, while 0 or
                ' less is set to 0; the page's DisabledWindowsCount is also reduced by one.
                If mintHidePopups <= 0 Then
                    mintHidePopups = 0
                Else
                    mintHidePopups -= 1 ' reset
                End If
                ' And enable the popup windows after HidePopups method is invoked.
                prcHierarchyPage.DisabledWindowsCount -= 1
            End If
        Else
            ' Outside popup hiding, only shapes whose type is "Process" are added to the page;
            ' every other type is ignored.
            Dim strShapeType As String = VisioSupport.GetShapeType(Shape)
            Select Case strShapeType
                Case "Process"
                    With prcHierarchyPage
                        .Add(Shape)
                    End With ' must add again, since process drilled down can be cut and pasted into pages that already have process nodes 
                Case Else
            End Select
        End If
    End Sub

    Protected Overrides Sub docObj_MasterAdded(ByVal Master As Visio.Master)

    End Sub
End Class
