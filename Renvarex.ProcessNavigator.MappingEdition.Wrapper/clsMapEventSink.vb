' Keeps the in-memory process model (gProcessModel maps, map pages, activities, deliverables,
' nodes, lanes) in step with a Visio map document by handling its document, page, shape,
' connection and cell events. Shape and page handlers add or remove model elements, send audit
' packets and progress messages through gobjEventProgress, and may open trInterface dialogs, each
' gated by a current-user registry value. Connection events go through ConnectionsAdded, which
' classifies the shape at each glued end and passes each pair to ProcessConnections; that method
' uses ConvertDynamicConnections, ReferenceElements and ProcessMultipleConnection to record
' inputs, outputs, suppliers and customers. Repeated warnings are held back by timestamps in
' colEventTimeDelay. Save-as needs BeforeDocumentSaveAs to run before DocumentSavedAs, because the
' old file name passes between them in mstrOldFileName.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Visio
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Visio = Microsoft.Office.Interop.Visio

''' <summary>
''' Exposed to COM under a fixed GUID and overrides the event handlers of clsDocEventSinkBase;
''' counters such as mintHidePopups and mintDeletePagesCount, and the helpers
''' CheckAndWarnAboutVSDFiles, Properties and IsMultipleConnection, are not declared in this class
''' and are shared with the code around it.
''' </summary>
<System.Runtime.InteropServices.Guid("DEF10AC2-2BC6-4D52-9D30-59F055388104"), System.Runtime.InteropServices.ComVisible(True)> _
Public Class clsMapEventSink
    Inherits clsDocEventSinkBase

    ''' <summary>
    ''' Holds the same GUID text as the Guid attribute on the class, so the two values have to be
    ''' changed together or COM clients and this constant will disagree.
    ''' </summary>
    Public Const ClassId As String = "DEF10AC2-2BC6-4D52-9D30-59F055388104"
    ''' <summary>
    ''' Friend limits construction to code in the same assembly; the base constructor has to run
    ''' first so the inherited event wiring exists.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Written by docObj_BeforeDocumentSaveAs with the name the document had before the save-as and
    ''' read by docObj_DocumentSavedAs to re-key the map, so it is only meaningful between those two
    ''' events.
    ''' </summary>
    Private mstrOldFileName As String
    ''' <summary>
    ''' Maps an upper-cased event name (for example "VALIDCONNECTION") to the Date it was last
    ''' recorded; RecordEventTime replaces entries and CheckEventTime reads them to hold back a
    ''' repeated warning.
    ''' </summary>
    Private colEventTimeDelay As New Collection

    ''' <summary>
    ''' Classifies the shape at one glued end of a connector; lngOther must stay 0 because
    ''' ConvertDynamicConnections tests the value as a Boolean, so only the two nonzero members make
    ''' it rewrite connector formulas.
    ''' </summary>
    Private Enum trConnectionElements As Integer
        lngOther = 0
        lngActivity = 1
        lngDeliverable = 2
    End Enum

    ''' <summary>
    ''' Registers the new page with its map and audits it, then sends it through the page-changed
    ''' handler so a new page gets the same follow-up handling as a page that changed.
    ''' </summary>
    Protected Overrides Sub docObj_PageAdded(ByVal Page As Visio.Page)
        gobjEventProgress.RaiseProgressDisplayMessage("Page added")
        Dim strPageID As String = Page.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
        ' Maps are looked up by the upper-cased full file name, the same key form the shape and
        ' connection handlers use.
        gProcessModel.Maps.Item(UCase(Page.Document.FullName)).AddMapPage(Page, True)
        gobjEventProgress.RaiseAddAuditPacket(Page.Document.FullName, Page.Name, "", "Page", "User Added", ProcessNavigatorConstants.enumAuditEventType.trCreate)
        docObj_PageChanged(Page)
    End Sub

    ''' <summary>
    ''' Runs before Visio removes the page, while its PageSheet GUID and the map page's node can
    ''' still be read.
    ''' </summary>
    Protected Overrides Sub docObj_BeforePageDelete(ByVal Page As Visio.Page)
        Dim strPageID As String = Page.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
        Dim strFile As String = Page.Document.FullName
        ' MapPages keys have the form FileName!PageGUID, with the page GUID created on demand by
        ' visGetOrMakeGUID if the PageSheet had none.
        Dim strKey As String = strFile & "!" & strPageID
        mintDeletePagesCount = 0

        Dim objMap As Renvarex.ProcessNavigator.Common.ProcessObjects.Map = gProcessModel.Maps.Item(strFile)
        ' During undo or redo the drill-down cleanup is skipped, because Visio is replaying
        ' earlier changes and the node's activity has to be left as the replay expects it.
        If Page.Application.IsUndoingOrRedoing = False Then
            Dim objNode As Renvarex.ProcessNavigator.Common.ProcessObjects.Node = objMap.MapPages(strKey).Node
            If Not objNode Is Nothing Then
                ' Activity(True) fetches the activity that drills down to this page's node; when
                ' the page has no node or no such activity exists, cleanup is skipped and the page
                ' is still deleted below.
                Dim objActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity = objNode.Activity(True)
                If Not objActivity Is Nothing Then
                    objActivity.CleanUpDrillDown()
                End If
            End If
        End If

        gobjEventProgress.RaiseProgressDisplayMessage("The page '" & Page.Name & "' has been deleted")
        gobjEventProgress.RaiseAddAuditPacket(strFile, Page.Name, "", "Page", "User Delete", ProcessNavigatorConstants.enumAuditEventType.trDelete)
        ' The map page is removed only after the messages and audit packet, which still read
        ' Page.Name, and after the drill-down cleanup, which needs the map page's node.
        objMap.DeleteMapPage(Page)
    End Sub


    ''' <summary>
    ''' After a plain save, warns about VSD files through CheckAndWarnAboutVSDFiles and then forces
    ''' garbage collection.
    ''' </summary>
    Protected Overrides Sub docObj_DocumentSaved(ByVal doc As Visio.Document)
        CheckAndWarnAboutVSDFiles(doc)
        ' Two collect and wait rounds are used because objects freed by finalizers in the first
        ' round, such as COM wrappers, can only be reclaimed by the second.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Completes a save-as: the map is re-keyed from the name captured in
    ''' docObj_BeforeDocumentSaveAs to the new name, and only after that can it be found by
    ''' doc.FullName.
    ''' </summary>
    Protected Overrides Sub docObj_DocumentSavedAs(ByVal doc As Visio.Document)
        gProcessModel.Maps.SavedAs(mstrOldFileName, doc.FullName)
        ' Documents marked as a Visio export skip the VSD warning; all others get the same check
        ' as a plain save.
        If gProcessModel.Maps.Item(doc.FullName).IsVisioExport = False Then
            CheckAndWarnAboutVSDFiles(doc)
        End If

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Before a plain save, corrects sub-addresses in the map and writes the map into the
    ''' document's solution XML, then audits the save.
    ''' </summary>
    Protected Overrides Sub docObj_BeforeDocumentSave(ByVal doc As Visio.Document)
        Dim objMap As Renvarex.ProcessNavigator.Common.ProcessObjects.Map = gProcessModel.Maps.Item(doc.FullName)
        ' FixSubAddresses runs before UpdateSolutionXML so the XML written into the file holds the
        ' corrected addresses.
        objMap.FixSubAddresses()
        ' The Using block disposes the XML interface even when UpdateSolutionXML throws.
        Using objSolutionXMLInterface As Common.ProcessObjects.VisioInterface.VisioAPISolutionXmlFileInterface = New Common.ProcessObjects.VisioInterface.VisioAPISolutionXmlFileInterface(doc)
            objSolutionXMLInterface.UpdateSolutionXML(objMap)
        End Using
        gobjEventProgress.RaiseAddAuditPacket(doc.FullName, "", "", "File", "User File Save", ProcessNavigatorConstants.enumAuditEventType.trFileSave)
    End Sub

    ''' <summary>
    ''' Before a save-as, records the target name, clears matching references on every element and
    ''' rewrites the solution XML; a CircularityException from any step in the Try is shown to the
    ''' user instead of ending the save.
    ''' </summary>
    Protected Overrides Sub docObj_BeforeDocumentSaveAs(ByVal doc As Visio.Document)
        Dim strOldVisioFileName As String = Nothing
        ' Captured before Visio renames the document; docObj_DocumentSavedAs needs this old name
        ' to find the map entry it must re-key.
        mstrOldFileName = doc.FullName

        Try
            Dim objVisioApplication As Visio.Application = doc.Application
            ' EventInfo(0) returns the extra text Visio passes with the event in progress; it is
            ' parsed into an Encyclopaedia and its "saveasfile" entry, when present, gives the
            ' save-as file name.
            Dim strEventInfo As String = objVisioApplication.EventInfo(0)
            If Not strEventInfo Is Nothing Then
                Dim objEventInfo As Encyclopaedia = VisioSupport.ParseEventInfo(strEventInfo)
                If objEventInfo.Contains("saveasfile") Then
                    strOldVisioFileName = objEventInfo.Item("saveasfile")
                End If
            End If

            Dim objMap As Renvarex.ProcessNavigator.Common.ProcessObjects.Map = gProcessModel.Maps.Item(doc.FullName)
            ' Nothing is stored here when the event text is missing or has no "saveasfile" entry.
            objMap.SavingAsFullPathAndFileName = strOldVisioFileName

            ' Every element in the map has NullifyMatchingReference called before the sub-address
            ' fix and the XML write that follow.
            For Each objElement As Common.ProcessObjects.ElementBase In objMap.AllElements
                objElement.NullifyMatchingReference()
            Next

            objMap.FixSubAddresses()
            Using objSolutionXMLInterface As Common.ProcessObjects.VisioInterface.VisioAPISolutionXmlFileInterface = New Common.ProcessObjects.VisioInterface.VisioAPISolutionXmlFileInterface(doc)
                objSolutionXMLInterface.UpdateSolutionXML(objMap)
            End Using
            gobjEventProgress.RaiseAddAuditPacket(doc.FullName, "", "", "File", "User File Save As", ProcessNavigatorConstants.enumAuditEventType.trFileSave)
        Catch ex As Common.ProcessObjects.CircularityException
            ' The exception text names the current file; example: with a saveasfile entry the text
            ' "loop in OLD" becomes "loop in NEW", and without one the " in OLD" part is removed,
            ' leaving "loop".
            Dim strPreviousFile As String = doc.FullName
            Dim strMessage As String = ex.Message
            If Not strOldVisioFileName Is Nothing Then
                strMessage = Replace(strMessage, strPreviousFile, strOldVisioFileName)
            Else
                strMessage = Replace(strMessage, " in " & strPreviousFile, "")
            End If
            Dim strFriendly As String = "For example, this could happen if there were an Activity and Node with the same name on the same page." & System.Environment.NewLine & "Process Navigator will not be able to process this file correctly."
            ' The rewritten message and the explanation above go to the user as a progress
            ' exception, so the save-as itself continues.
            gobjEventProgress.RaiseProgressExceptionFromString(strMessage, strFriendly)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a shape dropped or pasted on a map page into a model element of the matching kind,
    ''' applies the one-per-page rules for swimlanes, nodes and link borders, and may open the drop
    ''' dialog for that kind.
    ''' </summary>
    Protected Overrides Sub pagObj_ShapeAdded(ByVal pagObj As Visio.Page, ByVal Shape As Visio.Shape)
        Dim objActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity = Nothing
        Dim objDeliverable As Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable = Nothing
        Dim objTempActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity
        Dim objTempSwimlane As Renvarex.ProcessNavigator.Common.ProcessObjects.Swimlane
        Dim objTempFlexilane As Renvarex.ProcessNavigator.Common.ProcessObjects.Flexilane
        Dim strFullPathAndFileName As String
        Dim strBookmarkKey As String
        Dim strKey As String
        Dim objConnect1 As Visio.Connect
        Dim objConnect2 As Visio.Connect
        Dim shpConnectedShape As Visio.Shape
        Dim bytCount1 As Short
        Dim bytCount2 As Short
        Dim blnUseExistingEval As Boolean
        Dim strConnectedShapeID As String
        Dim strOtherShapeID As String

        ' ResponsibilityShape shapes, shapes with no containing page and eval markers are ignored
        ' entirely, with no audit and no model change.
        If Shape.Name <> "ResponsibilityShape" Then
            If Not Shape.ContainingPage Is Nothing Then
                'Ignore Eval Markers
                If IsEvalMarker(Shape) = False Then
                    'Cache some values for use in this procedure and later on
                    strFullPathAndFileName = UCase(Shape.Document.FullName)
                    ' Key of the page's map page, e.g. FILE!PageGUID with FILE upper-cased; strKey
                    ' is the shape's own GUID, the key used in the page's Activities, Deliverables
                    ' and Flexilanes collections.
                    strBookmarkKey = strFullPathAndFileName & "!" & Shape.ContainingPage.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                    strKey = Shape.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                    Dim objMapPage As Renvarex.ProcessNavigator.Common.ProcessObjects.MapPage = gProcessModel.Maps.Item(strFullPathAndFileName).MapPages(strBookmarkKey)
                    ' While the page has disabled windows or popups are hidden, shapes are added
                    ' quietly: no audit, no dialogs and none of the type-specific rules below.
                    Dim blnDisabledWindows As Boolean = objMapPage.DisabledWindowsCount > 0

                    ' Each quiet map shape uses up one count, taking mintHidePopups first; e.g.
                    ' with mintHidePopups 2 and DisabledWindowsCount 1, the first two map shapes
                    ' bring popups to 0, the third brings the window count to 0 and the fourth
                    ' gets full handling.
                    If blnDisabledWindows Or mintHidePopups > 0 Then
                        'First Edit handling if Edit is disabled. Also ignore if ResponsibilityShape.
                        If Renvarex.ProcessNavigator.Common.Helper.VisioSupport.IsPNMapShape(Shape) Then
                            objMapPage.Add(Shape)
                            If mintHidePopups > 0 Then
                                mintHidePopups = mintHidePopups - 1
                            Else
                                objMapPage.DisabledWindowsCount -= 1
                            End If
                        End If
                    Else
                        ' The audit packet is sent before the shape is sorted, so it is sent even
                        ' for a swimlane or node that is deleted again below.
                        gobjEventProgress.RaiseAddAuditPacket(strFullPathAndFileName, objMapPage.Name, Shape.Text, Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetShapeType(Shape), "User Addition", ProcessNavigatorConstants.enumAuditEventType.trCreate)
                        ' GetShapeType returns a type name string, and each Case must match that
                        ' text exactly; a name that matches no Case falls to the connector
                        ' handling under Case Else.
                        Select Case Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetShapeType(Shape)
                            Case "External Deliverable"
                                objMapPage.Add(Shape)
                                objDeliverable = objMapPage.Deliverables.Item(strKey)

                                ' The registry value defaults to "True", so the dialog is shown
                                ' when the setting has never been written; each registry gate in
                                ' this method works the same way.
                                If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                        "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Show on ExtDeliverable", CStr(True))) = True Then
                                    ' Dialog pattern used throughout: the trInterface's events are
                                    ' connected to gobjEventProgress before the modal dialog opens
                                    ' and disconnected before Dispose, so no events reach a
                                    ' disposed form.
                                    Dim trInterface As Forms.trInterface = New Forms.trInterface(gProcessModel)
                                    Call gobjEventProgress.InitialiseMEFormsEvents(trInterface.EventProgress)
                                    trInterface.ShowElementDrop(ProcessNavigatorConstants.StencilMaster.etExternalDeliverable, objDeliverable)
                                    Call gobjEventProgress.TerminateMEFormsEvents()
                                    trInterface.Dispose()
                                    trInterface = Nothing
                                End If

                            Case "Deliverable"
                                objMapPage.Add(Shape)
                                objDeliverable = objMapPage.Deliverables.Item(strKey)

                                ' Any value other than "FALSE", in any letter case, is stored as
                                ' "True"; e.g. an empty value or "yes" becomes "True", while
                                ' "false" stays as it is and stays external.
                                If objDeliverable.Properties.Item("Internal").Value.ToUpper <> "FALSE" Then
                                    objDeliverable.Properties.Item("Internal").Value = "True"
                                End If

                                Dim strInternal As String = objDeliverable.Properties.Item("Internal").Value
                                ' IIf maps an empty value to 0 so CBool yields False instead of
                                ' failing on an empty string; an internal deliverable then gets
                                ' the internal dialog, any other the external one.
                                If CBool(IIf(strInternal = String.Empty, 0, strInternal)) Then
                                    If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                                "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Show on IntDeliverable", CStr(True))) = True Then
                                        Dim trInterface As Forms.trInterface = New Forms.trInterface(gProcessModel)
                                        Call gobjEventProgress.InitialiseMEFormsEvents(trInterface.EventProgress)
                                        trInterface.ShowElementDrop(ProcessNavigatorConstants.StencilMaster.etInternalDeliverable, objDeliverable)
                                        Call gobjEventProgress.TerminateMEFormsEvents()
                                        trInterface.Dispose()
                                        trInterface = Nothing
                                    End If
                                Else
                                    If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                        "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Show on ExtDeliverable", CStr(True))) = True Then
                                        Dim trInterface As Forms.trInterface = New Forms.trInterface(gProcessModel)
                                        Call gobjEventProgress.InitialiseMEFormsEvents(trInterface.EventProgress)
                                        trInterface.ShowElementDrop(ProcessNavigatorConstants.StencilMaster.etExternalDeliverable, objDeliverable)
                                        Call gobjEventProgress.TerminateMEFormsEvents()
                                        trInterface.Dispose()
                                        trInterface = Nothing
                                    End If
                                End If

                            ' A decision shape is stored in the page's Activities collection, so
                            ' it is fetched from there and not from a separate decisions
                            ' collection.
                            Case "Decision"
                                objMapPage.Add(Shape)
                                objTempActivity = objMapPage.Activities.Item(strKey)

                                If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                        "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Show on Decision", CStr(True))) = True Then
                                    Dim trInterface As Forms.trInterface = New Forms.trInterface(gProcessModel)
                                    Call gobjEventProgress.InitialiseMEFormsEvents(trInterface.EventProgress)
                                    trInterface.ShowElementDrop(ProcessNavigatorConstants.StencilMaster.etDecision, objTempActivity)
                                    Call gobjEventProgress.TerminateMEFormsEvents()
                                    trInterface.Dispose()
                                    trInterface = Nothing
                                End If

                            Case "Activity"
                                objMapPage.Add(Shape)
                                objActivity = objMapPage.Activities(strKey)

                                ' An activity whose "Decision" property is true gets the decision
                                ' dialog and registry gate; an empty property counts as false
                                ' through the same IIf-to-0 step used for deliverables.
                                Dim strDecision As String = objActivity.Properties.Item("Decision").Value
                                If CBool(IIf(strDecision = String.Empty, 0, strDecision)) Then
                                    If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                                "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Show on Decision", CStr(True))) = True Then
                                        Dim trInterface As Forms.trInterface = New Forms.trInterface(gProcessModel)
                                        Call gobjEventProgress.InitialiseMEFormsEvents(trInterface.EventProgress)
                                        trInterface.ShowElementDrop(ProcessNavigatorConstants.StencilMaster.etDecision, objActivity)
                                        Call gobjEventProgress.TerminateMEFormsEvents()
                                        trInterface.Dispose()
                                        trInterface = Nothing
                                    End If
                                Else
                                    If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                                "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Show on Activity", CStr(True))) = True Then
                                        Dim trInterface As Forms.trInterface = New Forms.trInterface(gProcessModel)
                                        Call gobjEventProgress.InitialiseMEFormsEvents(trInterface.EventProgress)
                                        trInterface.ShowElementDrop(ProcessNavigatorConstants.StencilMaster.etActivity, objActivity)
                                        Call gobjEventProgress.TerminateMEFormsEvents()
                                        trInterface.Dispose()
                                        trInterface = Nothing
                                    End If
                                End If

                            Case "Swimlane"
                                With objMapPage
                                    ' A page holds one swimlane: the first is added and its
                                    ' properties are applied, and any later swimlane shape is
                                    ' deleted from the drawing again.
                                    If .Swimlane Is Nothing Then
                                        .Add(Shape)
                                        objTempSwimlane = .Swimlane
                                        Properties(objTempSwimlane)
                                    Else
                                        VisioSupport.DeleteShape(Shape)
                                    End If
                                End With

                            ' Flexilanes are not limited per page; each new one is stretched to
                            ' the page size before its properties are applied.
                            Case "Flexilane"
                                With objMapPage
                                    .Add(Shape)
                                    objTempFlexilane = .Flexilanes.Item(strKey)
                                    objTempFlexilane.SizeToPage()
                                    Properties(objTempFlexilane)
                                End With

                            Case "Node"
                                Dim blnReplaceShapes As Boolean = False
                                With objMapPage
                                    ' Replace mode is on only when the "Replace Shapes" value
                                    ' names this same file, compared without regard to letter
                                    ' case; any other value, or none, leaves it off.
                                    If CStr(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator", "Replace Shapes", "")).ToUpper = strFullPathAndFileName.ToUpper Then
                                        blnReplaceShapes = True
                                    End If

                                    If blnReplaceShapes = True Then
                                        ' In replace mode the existing node's shape is deleted
                                        ' first, so the .Node check below sees no node and the new
                                        ' shape becomes the page's node.
                                        objMapPage.DeleteShape(.Node.Source)
                                    End If

                                    ' A page holds one node; a second node shape is deleted unless
                                    ' it is the existing node's own shape reported again.
                                    If .Node Is Nothing Then
                                        .Add(Shape)
                                        Dim objNode As Renvarex.ProcessNavigator.Common.ProcessObjects.Node = .Node
                                        ' Roles and version management are filled in and the node
                                        ' dialog is shown only for a node added by hand; a node
                                        ' that replaces another gets none of this.
                                        If blnReplaceShapes = False Then
                                            ' These two auto-fill settings default to False,
                                            ' unlike the dialog settings, so they run only when
                                            ' they have been turned on.
                                            If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                                    "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto-fill Node Roles", False)) = True Then
                                                objNode.PopulateRoles()
                                            End If

                                            If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                                    "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto-fill Node Version Management", False)) = True Then
                                                objNode.PopulateVersionManagement()
                                            End If

                                            If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                                    "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Show on Node", CStr(True))) = True Then
                                                Dim trInterface As Forms.trInterface = New Forms.trInterface(gProcessModel)
                                                Call gobjEventProgress.InitialiseMEFormsEvents(trInterface.EventProgress)
                                                trInterface.ShowElementDrop(ProcessNavigatorConstants.StencilMaster.etNode, objNode)
                                                Call gobjEventProgress.TerminateMEFormsEvents()
                                                trInterface.Dispose()
                                                trInterface = Nothing
                                            End If
                                        End If
                                    Else
                                        If Shape.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID) <> .Node.UniqueID Then
                                            VisioSupport.DeleteShape(Shape)
                                        End If
                                    End If
                                End With

                            Case "LinksPageBorder"
                                With objMapPage
                                    ' As with nodes, a page keeps one links-page border, and a
                                    ' second border shape is deleted unless it is the existing
                                    ' border's own shape.
                                    If .LinksPage Is Nothing Then
                                        .Add(Shape)
                                    Else
                                        If Shape.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID) <> .LinksPage.UniqueID Then
                                            VisioSupport.DeleteShape(Shape)
                                        End If
                                    End If
                                End With

                            Case "Process Background"
                                'Check to see if a background page exists in this Map, and, if not, create it.
                                Dim objMap As Renvarex.ProcessNavigator.Common.ProcessObjects.Map = gProcessModel.Maps.Item(strFullPathAndFileName)
                                ' Only a page that is not itself a background page is offered the
                                ' conversion, and never while Visio is undoing or redoing.
                                If objMap.MapPages(strBookmarkKey).IsBackground = False Then
                                    If Shape.Application.IsUndoingOrRedoing = False Then
                                        If MsgBox("Do you wish to make this shape a background page?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Process Navigator") = MsgBoxResult.Yes Then
                                            ' On Yes, the dropped shape is deleted and replaced by
                                            ' the shared background page named MEBackground, which
                                            ' is created only if the map does not have it yet.
                                            VisioSupport.DeleteShape(Shape)
                                            Dim objPage As Renvarex.ProcessNavigator.Common.ProcessObjects.MapPage
                                            If Not objMap.MapPageExists("MEBackground") Then
                                                objPage = objMap.CreatePage("MEBackground")
                                                ' -1 is the COM value for True, so this makes the
                                                ' new Visio page a background page.
                                                objPage.Source.Background = -1
                                                ' The new background page gets a fresh "Process
                                                ' Background" master placed at position 0,0.
                                                VisioSupport.DropShape(objPage.Source, "Mapping Edition.vss", "Process Background", 0, 0)
                                                objMap.MapPages.Item(objMap.FullPathAndFileName & "!" & pagObj.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)).Show(False)
                                            End If

                                            ' The current page is attached to the background page
                                            ' by name, whether that page was created just now or
                                            ' already existed.
                                            pagObj.BackPage = "MEBackground"
                                        End If
                                    End If
                                End If

                                objMap = Nothing

                            ' These shape types are added to the map page without any dialog or
                            ' extra checks.
                            Case "HyperlinkCircle"
                                objMapPage.Add(Shape)

                            Case "E2EP"
                                objMapPage.Add(Shape)

                            Case "FeedbackEmail"
                                objMapPage.Add(Shape)

                            Case "UnknownShapePlaceholder"
                                objMapPage.Add(Shape)

                            Case "ApprovalLock"
                                objMapPage.Add(Shape)

                            Case Else
                                ' Basic connector detection
                                If Shape.OneD Then
                                    objMapPage.Add(Shape)
                                    'A connector that is not yet connected at both ends gets the drop prompt.
                                    If Shape.Connects.Count < 2 Then
                                        If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                                                "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Show on Connector", CStr(True))) = True Then
                                            Dim trInterface As Forms.trInterface = New Forms.trInterface(gProcessModel)
                                            Call gobjEventProgress.InitialiseMEFormsEvents(trInterface.EventProgress)
                                            trInterface.ShowElementDrop(ProcessNavigatorConstants.StencilMaster.etConnector, Nothing)
                                            Call gobjEventProgress.TerminateMEFormsEvents()
                                            trInterface.Dispose()
                                            trInterface = Nothing
                                        End If
                                    Else
                                        'Record the references of a connector that is already connected
                                        '(For example, a connector that was copied and pasted).
                                        For bytCount1 = 1 To Shape.Connects.Count
                                            ' A connector that arrives already glued (for example
                                            ' a pasted one) raises no ConnectionsAdded for its
                                            ' existing glue, so its relations are rebuilt here
                                            ' from its Connects.
                                            objConnect1 = Shape.Connects.Item(bytCount1)
                                            shpConnectedShape = objConnect1.ToSheet
                                            strConnectedShapeID = shpConnectedShape.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)

                                            Select Case Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetShapeType(shpConnectedShape)
                                                Case "Activity"
                                                    blnUseExistingEval = False
                                                    ' An ArgumentException means the connected activity
                                                    ' is not in this map page's Activities collection;
                                                    ' that end is then skipped and no relations are
                                                    ' recorded for it.
                                                    Try
                                                        objActivity = objMapPage.Activities.Item(strConnectedShapeID)
                                                    Catch exArgument As System.ArgumentException
                                                        blnUseExistingEval = True
                                                    End Try

                                                    If blnUseExistingEval = False Then
                                                        ' Each other glued end of the same connector that
                                                        ' lands on a deliverable is paired with this
                                                        ' activity.
                                                        For bytCount2 = 1 To Shape.Connects.Count
                                                            If bytCount2 <> bytCount1 Then
                                                                objConnect2 = Shape.Connects.Item(bytCount2)
                                                                If VisioSupport.GetShapeType(objConnect2.ToSheet) = "Deliverable" Then
                                                                    'Add object reference to activity Deliverables Collection
                                                                    strOtherShapeID = objConnect2.ToSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                                                                    ' ToPart for connection-point row i equals
                                                                    ' visConnectionPoint + i, so the subtraction gives
                                                                    ' the row index GetShapeSide expects, e.g. row 3
                                                                    ' gives 3; a right side matches no Case and records
                                                                    ' nothing.
                                                                    If objConnect1.FromPart = VisFromParts.visEnd Then
                                                                        Select Case objActivity.GetShapeSide(objConnect1.ToPart - VisToParts.visConnectionPoint)
                                                                            Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssLeft
                                                                                objActivity.AddIDEFInput(strOtherShapeID)
                                                                            Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.sstop
                                                                                objActivity.AddIDEFControl(strOtherShapeID)
                                                                            Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssBottom
                                                                                objActivity.AddIDEFMechanism(strOtherShapeID)
                                                                        End Select
                                                                    Else
                                                                        ' When the activity is glued to the connector's
                                                                        ' begin, the flow leaves the activity, so the
                                                                        ' deliverable is stored as one of its outputs
                                                                        ' whatever the side.
                                                                        objActivity.AddOutput(strOtherShapeID)
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                    End If

                                                Case "Deliverable"
                                                    blnUseExistingEval = False
                                                    Try
                                                        ' A deliverable missing from this map page is
                                                        ' skipped in the same way as a missing activity
                                                        ' above.
                                                        objDeliverable = objMapPage.Deliverables.Item(strConnectedShapeID)
                                                    Catch exArgument As System.ArgumentException
                                                        blnUseExistingEval = True
                                                    End Try

                                                    If blnUseExistingEval = False Then
                                                        For bytCount2 = 1 To Shape.Connects.Count
                                                            If bytCount2 <> bytCount1 Then
                                                                objConnect2 = Shape.Connects.Item(bytCount2)
                                                                If VisioSupport.GetShapeType(objConnect2.ToSheet) = "Activity" Then
                                                                    'Add the activity reference to the deliverable
                                                                    strOtherShapeID = objConnect2.ToSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                                                                    ' Glue at the connector's end means the flow arrives
                                                                    ' at the deliverable, so the activity is its
                                                                    ' supplier; glue at the begin makes the activity a
                                                                    ' customer.
                                                                    If objConnect1.FromPart = VisFromParts.visEnd Then
                                                                        objDeliverable.AddSupplier(strOtherShapeID)
                                                                    Else
                                                                        objDeliverable.AddCustomer(strOtherShapeID)
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                            End Select
                                        Next
                                    End If
                                Else
                                    ' Unrecognised two-dimensional shapes are kept in the map page
                                    ' so later lookups by their GUID succeed.
                                    objMapPage.Add(Shape)
                                End If
                        End Select
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before Visio deletes a shape: audits it, cleans up a deleted node's drill-down, removes
    ''' the shape from the map page and, for connectors, removes the input, output, supplier and
    ''' customer links it carried.
    ''' </summary>
    Protected Overrides Sub pagObj_BeforeShapeDelete(ByVal pagObj As Visio.Page, ByVal Shape As Visio.Shape)
        Dim objMapPage As Renvarex.ProcessNavigator.Common.ProcessObjects.MapPage
        Dim bytCount1 As Short
        Dim bytCount2 As Short
        Dim shpConnectedShape As Visio.Shape
        Dim strFullPathAndFileName As String
        Dim strBookmarkKey As String = ""
        Dim varConnectedShapePageID As String
        Dim objConnect1 As Visio.Connect
        Dim objConnect2 As Visio.Connect
        Dim objActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity = Nothing
        Dim objDeliverable As Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable
        Dim strKey As String

        ' Shapes without text are deleted without a progress message.
        If Not Shape.Text = "" Then
            gobjEventProgress.RaiseProgressDisplayMessage("The shape '" & Shape.Text & "' has been deleted")
        End If

        'Build the bookmark key of the shape's page
        strFullPathAndFileName = UCase(Shape.Document.FullName)
        ' Building the key can throw, for example when the shape has no containing page; the
        ' exception is swallowed, the key stays empty and the whole handler then does nothing.
        Try
            strBookmarkKey = strFullPathAndFileName & "!" & Shape.ContainingPage.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
        Catch ex As Exception
        End Try

        If strBookmarkKey <> "" Then
            'Process the shape delete in the MAP
            objMapPage = gProcessModel.Maps.Item(strFullPathAndFileName).MapPages.Item(strBookmarkKey)

            gobjEventProgress.RaiseAddAuditPacket(strFullPathAndFileName, objMapPage.Name, Shape.Text, Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetShapeType(Shape), "User Deletion", ProcessNavigatorConstants.enumAuditEventType.trDelete)
            ' Drill-down cleanup is skipped during undo and redo, as in docObj_BeforePageDelete.
            If pagObj.Application.IsUndoingOrRedoing = False Then
                'If it is a node, set any activities details
                If Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetShapeType(Shape) = "Node" Then
                    Dim objNode As Renvarex.ProcessNavigator.Common.ProcessObjects.Node = objMapPage.Node
                    If Not objNode Is Nothing Then
                        ' Only the shape that is the page's current node triggers cleanup; any
                        ' other node-typed shape on the page is just deleted.
                        If objNode.UniqueID = Shape.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID) Then
                            objActivity = objNode.Activity
                            If Not objActivity Is Nothing Then
                                objActivity.CleanUpDrillDown()
                            End If
                        End If
                    End If
                End If
            End If

            'Delete the shape
            objMapPage.DeleteShape(Shape)

            ' Reset because each connected end below builds its own file name and page key from
            ' the connected shape.
            strFullPathAndFileName = Nothing
            strBookmarkKey = Nothing

            ' Because this is a before-delete event, the connector's Connects are still readable
            ' here even though the shape has already been removed from the map page.
            If Shape.OneD Then
                'Need to remove all references to the connector from any activities it connected to
                For bytCount1 = 1 To Shape.Connects.Count
                    objConnect1 = Shape.Connects.Item(bytCount1)
                    shpConnectedShape = objConnect1.ToSheet
                    strFullPathAndFileName = UCase(shpConnectedShape.Document.FullName)
                    ' Each connected shape is found through its own document and page, not through
                    ' the page whose event this is.
                    strBookmarkKey = strFullPathAndFileName & "!" & shpConnectedShape.ContainingPage.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                    varConnectedShapePageID = shpConnectedShape.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)

                    Select Case Renvarex.ProcessNavigator.Common.Helper.VisioSupport.GetShapeType(shpConnectedShape)
                        Case "Activity"
                            objActivity = gProcessModel.Maps.Item(strFullPathAndFileName).MapPages.Item(strBookmarkKey).Activities.Item(varConnectedShapePageID)
                            For bytCount2 = 1 To Shape.Connects.Count
                                If bytCount2 <> bytCount1 Then
                                    objConnect2 = Shape.Connects.Item(bytCount2)
                                    If VisioSupport.GetShapeType(objConnect2.ToSheet) = "Deliverable" Then
                                        'Remove the deliverable UniqueID from the Activity InputOutput's collection
                                        strKey = objConnect2.ToSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                                        If objConnect1.FromPart = VisFromParts.visEnd Then
                                            ' The side is found from the connection-point row, as
                                            ' in pagObj_ShapeAdded; CanRemoveInput is called with
                                            ' False here and with True in
                                            ' pagObj_ConnectionsDeleted.
                                            Select Case objActivity.GetShapeSide(objConnect1.ToPart - VisToParts.visConnectionPoint)
                                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.sstop
                                                    If objActivity.CanRemoveInput(strKey, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.sstop, False) = True Then
                                                        objActivity.RemoveIDEFControl(strKey)
                                                    End If
                                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssLeft
                                                    If objActivity.CanRemoveInput(strKey, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssLeft, False) = True Then
                                                        objActivity.RemoveIDEFInput(strKey)
                                                    End If
                                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssBottom
                                                    If objActivity.CanRemoveInput(strKey, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssBottom, False) = True Then
                                                        objActivity.RemoveIDEFMechanism(strKey)
                                                    End If
                                            End Select
                                        Else
                                            ' Glue at the connector's begin means the activity
                                            ' produced the deliverable, so the deliverable is
                                            ' removed from its outputs.
                                            objActivity.RemoveOutput(strKey)
                                        End If
                                    End If
                                End If
                            Next

                        Case "Deliverable"
                            objDeliverable = gProcessModel.Maps.Item(strFullPathAndFileName).MapPages.Item(strBookmarkKey).Deliverables.Item(varConnectedShapePageID)
                            For bytCount2 = 1 To Shape.Connects.Count
                                If bytCount2 <> bytCount1 Then
                                    objConnect2 = Shape.Connects.Item(bytCount2)
                                    If VisioSupport.GetShapeType(objConnect2.ToSheet) = "Activity" Then
                                        'Remove the activity UniqueID from the Deliverable's collections
                                        strKey = objConnect2.ToSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                                        ' Glue at the connector's end means the activity supplied
                                        ' this deliverable, so it is removed as a supplier.
                                        If objConnect1.FromPart = VisFromParts.visEnd Then
                                            objDeliverable.RemoveSupplier(strKey)
                                        Else
                                            objActivity = gProcessModel.Maps.Item(strFullPathAndFileName).MapPages.Item(strBookmarkKey).Activities.Item(strKey)
                                            ' The customer link is removed only while the
                                            ' activity's input collections still list the
                                            ' deliverable's GUID.
                                            If objActivity.ExistsInInputsCollections(varConnectedShapePageID) = True Then
                                                'Remove the activity UniqueID from the Deliverable's Customers collection
                                                objDeliverable.RemoveCustomer(strKey)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                    End Select
                Next
            End If

            ' objActivity holds the last activity touched above, from the node cleanup or the
            ' connector loop; if it has a node, that node re-checks its orphans after the
            ' deletion.
            If Not objActivity Is Nothing Then
                If Not objActivity.Node Is Nothing Then
                    objActivity.Node.ProcessOrphans()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Undoes the links that a glued connector carried when one or more of its connections are
    ''' removed, working on the two shapes at either end.
    ''' </summary>
    Protected Overrides Sub pagObj_ConnectionsDeleted(ByVal pagObj As Visio.Page, ByVal Connects As Visio.Connects)
        Dim conConnector As Visio.Connect
        Dim conConnect As Visio.Connect
        Dim strCurrentVisioFileName As String
        Dim strOtherVisioFileName As String
        Dim strCurrentBookmarkKey As String
        Dim strOtherBookmarkKey As String
        Dim strCurrentElementGUID As String
        Dim strOtherElementGUID As String
        Dim bytCount As Short
        Dim objConnect1 As Visio.Shape

        Dim objActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity
        Dim objDeliverable As Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable
        Dim objMap As Renvarex.ProcessNavigator.Common.ProcessObjects.Map
        Dim objMapPage As Renvarex.ProcessNavigator.Common.ProcessObjects.MapPage

        Dim strCurrentFileName As String = UCase(Connects.Document.FullName)
        objMap = gProcessModel.Maps.Item(strCurrentFileName)
        ' objMap and objMapPage are looked up here, so a missing map or page fails before the Try
        ' below.
        objMapPage = objMap.MapPages(strCurrentFileName & "!" & pagObj.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID))
        objConnect1 = Connects.FromSheet
        Dim strOldSheetGuid As String = objConnect1.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
        Dim strShapeType As String

        Try
            gobjEventProgress.RaiseProgressDisplayMessage("Connection Deleted")
            ' Each entry is one removed glue point; ToSheet is the shape the connector was glued
            ' to at that point.
            For bytCount = 1 To Connects.Count
                conConnector = Connects.Item(bytCount)

                strCurrentVisioFileName = UCase(pagObj.Document.FullName)
                strCurrentBookmarkKey = strCurrentVisioFileName & "!" & pagObj.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                strCurrentElementGUID = conConnector.ToSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)

                ' When the connector's FromSheet reports exactly one connect, Item(1) is taken as
                ' the other end; any other count resets the page's connection cache.
                If conConnector.FromSheet.Connects.Count = 1 Then
                    conConnect = conConnector.FromSheet.Connects.Item(1)

                    ' The other end is looked up with the same document and page as the current
                    ' one, so both ends must lie on pagObj.
                    strOtherVisioFileName = UCase(pagObj.Document.FullName)
                    strOtherBookmarkKey = strOtherVisioFileName & "!" & pagObj.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                    strOtherElementGUID = conConnect.ToSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)

                    'Remove any references between the two objects here.
                    'If the element to be deleted is not a Node, IDEF connection reference only.

                    strShapeType = VisioSupport.GetShapeType(conConnector.ToSheet)
                    ' Only activity-to-deliverable and deliverable-to-activity pairs carry links;
                    ' any other pair of shape types changes nothing.
                    Select Case strShapeType
                        Case "Activity"
                            'Activity InputOutputs
                            If VisioSupport.GetShapeType(conConnect.ToSheet) = "Deliverable" Then
                                objActivity = gProcessModel.Maps.Item(strCurrentVisioFileName).MapPages(strCurrentBookmarkKey).Activities.Item(strCurrentElementGUID)
                                objDeliverable = gProcessModel.Maps.Item(strOtherVisioFileName).MapPages(strOtherBookmarkKey).Deliverables.Item(strOtherElementGUID)
                                ' Names are compared so that a connect pointing at the same shape
                                ' as the removed one is not unlinked from itself.
                                If conConnector.ToSheet.Name <> conConnect.ToSheet.Name Then
                                    If VisioSupport.GetShapeType(conConnect.ToSheet) <> "Activity" Then
                                        ' The removed glue sat on the connector's end at the
                                        ' activity, so the deliverable was an input on that side
                                        ' and is removed from the matching input collection if
                                        ' CanRemoveInput allows.
                                        If conConnector.FromPart = VisFromParts.visEnd Then
                                            Select Case objActivity.GetShapeSide(conConnector.ToPart - VisToParts.visConnectionPoint)
                                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.sstop
                                                    If objActivity.CanRemoveInput(strOtherElementGUID, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.sstop, True) = True Then
                                                        objActivity.RemoveIDEFControl(strOtherElementGUID)
                                                    End If
                                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssLeft
                                                    If objActivity.CanRemoveInput(strOtherElementGUID, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssLeft, True) = True Then
                                                        objActivity.RemoveIDEFInput(strOtherElementGUID)
                                                    End If
                                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssBottom
                                                    If objActivity.CanRemoveInput(strOtherElementGUID, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssBottom, True) = True Then
                                                        objActivity.RemoveIDEFMechanism(strOtherElementGUID)
                                                    End If
                                            End Select

                                            ' The customer link goes only after the deliverable
                                            ' has left all of the activity's input collections, so
                                            ' a deliverable still glued on another side stays a
                                            ' customer.
                                            If objActivity.ExistsInInputsCollections(strOtherElementGUID) = False Then
                                                objDeliverable.RemoveCustomer(strCurrentElementGUID)
                                            End If
                                        Else
                                            ' The removed glue sat on the connector's begin, so
                                            ' the activity produced the deliverable: output and
                                            ' supplier links are removed together.
                                            objActivity.RemoveOutput(strOtherElementGUID)
                                            objDeliverable.RemoveSupplier(strCurrentElementGUID)
                                        End If
                                    End If
                                End If
                            End If

                        Case "Deliverable"
                            'Activity InputOutputs
                            If VisioSupport.GetShapeType(conConnect.ToSheet) = "Activity" Then
                                objDeliverable = gProcessModel.Maps.Item(strCurrentVisioFileName).MapPages(strCurrentBookmarkKey).Deliverables.Item(strCurrentElementGUID)
                                objActivity = gProcessModel.Maps.Item(strOtherVisioFileName).MapPages(strOtherBookmarkKey).Activities.Item(strOtherElementGUID)

                                If conConnector.ToSheet.Name <> conConnect.ToSheet.Name Then
                                    If VisioSupport.GetShapeType(conConnect.ToSheet) <> "Deliverable" Then
                                        ' Mirror of the activity case: end glue on the deliverable
                                        ' means the activity was its supplier.
                                        If conConnector.FromPart = VisFromParts.visEnd Then
                                            objDeliverable.RemoveSupplier(strOtherElementGUID)
                                            objActivity.RemoveOutput(strCurrentElementGUID)
                                        Else
                                            ' The side is read from conConnect, the remaining glue
                                            ' on the activity, because the removed glue here was
                                            ' on the deliverable.
                                            Select Case objActivity.GetShapeSide(conConnect.ToPart - VisToParts.visConnectionPoint)
                                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.sstop
                                                    If objActivity.CanRemoveInput(strCurrentElementGUID, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.sstop, True) = True Then
                                                        objActivity.RemoveIDEFControl(strCurrentElementGUID)
                                                    End If
                                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssLeft
                                                    If objActivity.CanRemoveInput(strCurrentElementGUID, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssLeft, True) = True Then
                                                        objActivity.RemoveIDEFInput(strCurrentElementGUID)
                                                    End If
                                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssBottom
                                                    If objActivity.CanRemoveInput(strCurrentElementGUID, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssBottom, True) = True Then
                                                        objActivity.RemoveIDEFMechanism(strCurrentElementGUID)
                                                    End If
                                            End Select

                                            If objActivity.ExistsInInputsCollections(strCurrentElementGUID) = False Then
                                                objDeliverable.RemoveCustomer(strOtherElementGUID)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                    End Select

                Else
                    ' With no single partner end, the cached connection state of the page is reset
                    ' instead of removing links one by one.
                    gProcessModel.Maps.Item(strCurrentVisioFileName).MapPages(strCurrentBookmarkKey).ResetConnectionCache()
                End If
            Next
        Catch ex As COMException
            ' Only this one COM error code is absorbed; every other exception is thrown again.
            If ex.ErrorCode = -2032463820 Then
                'In the case that the "UndoEnabled" property gets turned off the cache is not coherent anymore
                'and has to be reset to avoid errors
                gProcessModel.Maps.Item(UCase(pagObj.Document.FullName)).MapPages.Item(UCase(pagObj.Document.FullName) & "!" & pagObj.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)).ResetConnectionCache()
            Else
                Throw ex
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Resizing a page resets the shape of the page's swimlane so it follows the new page size;
    ''' other cells are ignored.
    ''' </summary>
    Protected Overrides Sub pagObj_CellChanged(ByVal pagObj As Visio.Page, ByVal Cell As Visio.Cell)
        Select Case Cell.Name
            Case "PageHeight", "PageWidth"
                Dim objPage As Visio.Page = Cell.Shape.ContainingPage
                Dim strFullPathAndFileName As String = UCase(objPage.Document.FullName)
                Dim strBookmarkKey As String = strFullPathAndFileName & "!" & objPage.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                Dim objMapPage As Renvarex.ProcessNavigator.Common.ProcessObjects.MapPage
                Dim objMap As Renvarex.ProcessNavigator.Common.ProcessObjects.Map
                objPage = Nothing

                ' A page that belongs to no known map, or is missing from its map, raises
                ' ArgumentException; that case is mapped to Nothing and the event is ignored.
                Try
                    objMap = gProcessModel.Maps.Item(strFullPathAndFileName)
                Catch exArgument As System.ArgumentException
                    objMap = Nothing
                Catch ex As Exception
                    Throw ex
                End Try

                If Not objMap Is Nothing Then
                    Try
                        objMapPage = objMap.MapPages.Item(strBookmarkKey)
                    Catch exArgument As System.ArgumentException
                        objMapPage = Nothing
                    Catch ex As Exception
                        Throw ex
                    End Try

                    If Not objMapPage Is Nothing Then
                        Dim objSwimlane As Renvarex.ProcessNavigator.Common.ProcessObjects.Swimlane = objMapPage.Swimlane
                        If Not objSwimlane Is Nothing Then
                            objSwimlane.ResetSwimlaneShape()
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' For each glued end reported by Visio, pairs it with every glued end of the same connector
    ''' and hands each pair to ProcessConnections, so a connector glued at both ends yields the
    ''' pairs (A,B) and (B,A).
    ''' </summary>
    Protected Overrides Sub pagObj_ConnectionsAdded(ByVal pagObj As Visio.Page, ByVal Connects As Visio.Connects)
        Dim conCurrentConnection As Visio.Connect = Nothing
        Dim conOtherConnection As Visio.Connect = Nothing
        Dim bytCount1 As Short
        Dim bytCount2 As Short
        Dim objMap As Renvarex.ProcessNavigator.Common.ProcessObjects.Map
        Dim objMapPage As Renvarex.ProcessNavigator.Common.ProcessObjects.MapPage
        Dim strCurrentFileName As String
        Dim blnSkip As Boolean
        Dim lngCurrentType As trConnectionElements
        Dim lngOtherType As trConnectionElements
        Dim shpFromShape As Visio.Shape
        Dim colFromConnects As Visio.Connects = Nothing

        strCurrentFileName = UCase(Connects.Document.FullName)
        objMap = gProcessModel.Maps.Item(strCurrentFileName)
        ' The page key is built from the upper-cased file name and the PageSheet GUID, as in the
        ' other handlers.
        objMapPage = objMap.MapPages(strCurrentFileName & "!" & pagObj.PageSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID))
        Dim shpConnector As Visio.Shape = Connects.FromSheet
        Dim strConnectorGuid As String = shpConnector.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)

        For bytCount1 = 1 To Connects.Count
            blnSkip = False
            ' Reading a connect can fail with COM errors; the listed codes mark that entry to be
            ' skipped, any other error is thrown again.
            Try
                conCurrentConnection = Connects.Item(bytCount1)
            Catch ex As COMException
                Select Case ex.ErrorCode
                    Case -2032465756, -2032463820
                        blnSkip = True
                    Case Else
                        Throw ex
                End Select
            Catch ex As Exception
                Throw ex
            End Try

            If blnSkip = False Then
                shpFromShape = conCurrentConnection.FromSheet
                Try
                    ' The connector's full Connects collection is needed to find the other end;
                    ' one listed COM error skips this end.
                    colFromConnects = shpFromShape.Connects
                Catch ex As COMException
                    Select Case ex.ErrorCode
                        Case -2032466967
                            blnSkip = True
                        Case Else
                            Throw ex
                    End Select
                Catch ex As Exception
                    Throw ex
                End Try

                If blnSkip = False Then
                    ' The inner loop also meets the current connect itself; ProcessConnections
                    ' ignores a pair whose two ends are on the same shape.
                    For bytCount2 = 1 To colFromConnects.Count
                        ' Reset for each inner item so that a skipped item does not skip the ones
                        ' after it.
                        blnSkip = False
                        Try
                            conOtherConnection = colFromConnects.Item(bytCount2)
                        Catch ex As COMException
                            Select Case ex.ErrorCode
                                Case -2032466967, -2032465765, -2032465757, -2032465756, -2032465751
                                    blnSkip = True
                                Case Else
                                    Throw ex
                            End Select
                        Catch ex As Exception
                            Throw ex
                        End Try

                        If blnSkip = False Then
                            ' Any shape type other than Activity or Deliverable is lngOther, which
                            ' ProcessConnections never links.
                            Select Case VisioSupport.GetShapeType(conCurrentConnection.ToSheet)
                                Case "Activity"
                                    lngCurrentType = trConnectionElements.lngActivity
                                Case "Deliverable"
                                    lngCurrentType = trConnectionElements.lngDeliverable
                                Case Else
                                    lngCurrentType = trConnectionElements.lngOther
                            End Select

                            Select Case VisioSupport.GetShapeType(conOtherConnection.ToSheet)
                                Case "Activity"
                                    lngOtherType = trConnectionElements.lngActivity
                                Case "Deliverable"
                                    lngOtherType = trConnectionElements.lngDeliverable
                                Case Else
                                    lngOtherType = trConnectionElements.lngOther
                            End Select

                            ProcessConnections(objMapPage, conCurrentConnection, lngCurrentType, conOtherConnection, lngOtherType)
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Records the link made by one pair of glued ends: same-type pairs may raise an
    ''' invalid-connection alert, and activity/deliverable pairs become outputs and suppliers or
    ''' side inputs and customers.
    ''' </summary>
    Private Sub ProcessConnections(ByRef objMapPage As Renvarex.ProcessNavigator.Common.ProcessObjects.MapPage, ByRef conCurrentConnection As Visio.Connect, ByVal lngCurrentConnectionToSheetType As trConnectionElements, ByRef conOtherConnection As Visio.Connect, ByVal lngOtherConnectionToSheetType As trConnectionElements)
        Dim objActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity = Nothing
        Dim objDeliverable As Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable = Nothing
        Dim conRelevantConnection As Visio.Connect = Nothing
        Dim blnShouldProcess As Boolean = True
        ' Static locals keep their values between calls on this sink; they remember the last
        ' same-type pair and the last right-side connector so a duplicate report can be detected.
        Static strActivityID As String
        Static strDeliverableID As String
        Static strRightSideInputShapeID As String
        Dim blnPersist As Boolean
        Dim strCurrentID As String
        Dim strOtherID As String
        Dim blnBlending As Boolean
        Dim blnLeft As Boolean

        'First determine whether we need to validate connections from this Map
        blnBlending = CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                    "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Alert Invalid", CStr(True)))

        ' blnLeft, which turns on the IDEF warnings below, can only be True when "Alert Invalid"
        ' is on (default True) and "ShowIDEFTab" is on (default False).
        If blnBlending = True Then
            'Then check whether IDEF warnings are to be shown.
            If CBool(Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, _
                        "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "ShowIDEFTab", CStr(False))) = True Then
                blnLeft = True
            End If
        End If

        ' GUIDs of the shapes at the two glued ends; equal GUIDs mean the pair is one end paired
        ' with itself, and nothing is done.
        strCurrentID = conCurrentConnection.ToSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
        strOtherID = conOtherConnection.ToSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)

        If strCurrentID <> strOtherID Then
            ' Two ends of the same type, such as activity to activity, form an invalid connection;
            ' two lngOther ends are left alone.
            If lngCurrentConnectionToSheetType = lngOtherConnectionToSheetType Then
                If Not (lngCurrentConnectionToSheetType = trConnectionElements.lngOther Or lngOtherConnectionToSheetType = trConnectionElements.lngOther) Then
                    If blnBlending = True Then
                        blnShouldProcess = False
                        ' The stored IDs are compared crosswise because the second report of a
                        ' pair arrives swapped; e.g. after (A,B) is stored, (B,A) matches and is
                        ' alerted again only if more than a second has passed.
                        If strDeliverableID = strCurrentID And strActivityID = strOtherID Then
                            If CheckEventTime("ValidConnection") = True Then
                                blnShouldProcess = True
                            End If
                        Else
                            blnShouldProcess = True
                        End If

                        If blnShouldProcess = True Then
                            Dim objFromShape As Visio.Shape = conOtherConnection.FromSheet
                            ' The alert is not shown here: a marker event of the form
                            ' PNSHOWINVALIDCONNECTION|file|page name|connector GUID is queued for
                            ' Visio to raise later.
                            objMapPage.Source.Application.QueueMarkerEvent("PNSHOWINVALIDCONNECTION|" & objFromShape.Document.FullName & "|" & objFromShape.ContainingPage.Name & "|" & objFromShape.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID))
                            objFromShape = Nothing
                        End If
                    End If

                    ' The time and pair are recorded even when alerts are off, so the crosswise
                    ' check always compares against the latest same-type pair.
                    RecordEventTime("ValidConnection")
                    strActivityID = strCurrentID
                    strDeliverableID = strOtherID
                End If
            Else
                ' Cleared so that a later same-type pair is not taken for a repeat of one recorded
                ' before this valid connection.
                strActivityID = ""
                strDeliverableID = ""

                'Retrieve the activity object and the deliverable object
                ConvertDynamicConnections(conCurrentConnection, lngCurrentConnectionToSheetType)

                ' By now ConvertDynamicConnections has re-glued the current end if it was dynamic;
                ' links are recorded only when both ends resolve to an activity and a deliverable
                ' on this map page.
                If Not (lngCurrentConnectionToSheetType = trConnectionElements.lngOther Or lngOtherConnectionToSheetType = trConnectionElements.lngOther) Then
                    If ReferenceElements(objMapPage, strCurrentID, strOtherID, lngCurrentConnectionToSheetType, lngOtherConnectionToSheetType, objActivity, objDeliverable) = True Then
                        ' Activity at the connector's begin or deliverable at its end means the
                        ' flow runs from activity to deliverable, so it becomes an output and a
                        ' supplier.
                        If (lngCurrentConnectionToSheetType = trConnectionElements.lngActivity And conCurrentConnection.FromPart = VisFromParts.visBegin) Or (lngCurrentConnectionToSheetType = trConnectionElements.lngDeliverable And conCurrentConnection.FromPart = VisFromParts.visEnd) Then
                            objActivity.AddOutput(objDeliverable.UniqueID)
                            objDeliverable.AddSupplier(objActivity.UniqueID)
                        Else
                            ' For an input, the side must be read from the glue on the activity:
                            ' the current connect when it is the activity, the other connect when
                            ' the current end is the deliverable.
                            If lngCurrentConnectionToSheetType = trConnectionElements.lngActivity And conCurrentConnection.FromPart = VisFromParts.visEnd Then
                                conRelevantConnection = conCurrentConnection
                            ElseIf lngCurrentConnectionToSheetType = trConnectionElements.lngDeliverable And conCurrentConnection.FromPart = VisFromParts.visBegin Then
                                conRelevantConnection = conOtherConnection
                            End If

                            'Add object ID to the Activity InputOutput's collection
                            Select Case objActivity.GetShapeSide(conRelevantConnection.ToPart - VisToParts.visConnectionPoint)
                                ' The connection-point row of the glue on the activity picks the
                                ' side: left gives an input, top a control, bottom a mechanism,
                                ' each only if ProcessMultipleConnection agrees.
                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssLeft
                                    If ProcessMultipleConnection(objActivity, conRelevantConnection.FromSheet, objDeliverable.UniqueID, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssLeft, blnLeft) = True Then
                                        objActivity.AddIDEFInput(objDeliverable.UniqueID)
                                    End If
                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.sstop
                                    If ProcessMultipleConnection(objActivity, conRelevantConnection.FromSheet, objDeliverable.UniqueID, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.sstop, blnLeft) = True Then
                                        objActivity.AddIDEFControl(objDeliverable.UniqueID)
                                    End If

                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssBottom
                                    If ProcessMultipleConnection(objActivity, conRelevantConnection.FromSheet, objDeliverable.UniqueID, Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssBottom, blnLeft) = True Then
                                        objActivity.AddIDEFMechanism(objDeliverable.UniqueID)
                                    End If
                                Case Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides.ssRight
                                    'An input on the right side of an activity shows a warning unless the activity is a decision
                                    If blnLeft = True Then
                                        ' With IDEF warnings on, a right-side input to a
                                        ' non-decision activity is shown as a warning and is not
                                        ' recorded as a customer; with warnings off, it is still
                                        ' recorded as a customer.
                                        If objActivity.IsDecision = False Then
                                            blnPersist = True
                                            blnShouldProcess = False

                                            ' The warning repeats for the same connector only
                                            ' after more than a second, so the two reports of one
                                            ' connection show a single dialog.
                                            If strRightSideInputShapeID = conRelevantConnection.FromSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID) Then
                                                If CheckEventTime("RightSideInput") = True Then
                                                    blnShouldProcess = True
                                                End If
                                            Else
                                                blnShouldProcess = True
                                            End If

                                            If blnShouldProcess Then
                                                Dim trInterface As Forms.trInterface = New Forms.trInterface(gProcessModel)
                                                Call gobjEventProgress.InitialiseMEFormsEvents(trInterface.EventProgress)

                                                trInterface.ShowRightSideInput(conRelevantConnection.FromSheet)

                                                Call gobjEventProgress.TerminateMEFormsEvents()
                                                trInterface.Dispose()
                                                trInterface = Nothing
                                            End If
                                            RecordEventTime("RightSideInput")

                                            strRightSideInputShapeID = conRelevantConnection.FromSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
                                        End If
                                    End If
                            End Select

                            'Add object the activity GUID to the Deliverable's Customers collection
                            If blnPersist = False Then
                                ' The customer link is added even when ProcessMultipleConnection
                                ' refused the side input; only the right-side warning path skips
                                ' it.
                                objDeliverable.AddCustomer(objActivity.UniqueID)
                            End If
                        End If

                        ' A deliverable connected at both ends (status trBoth) is no longer an
                        ' orphan; any other status leaves the flag unchanged.
                        If objDeliverable.ConnectedStatus = Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable.trConnectedStatus.trBoth Then
                            objDeliverable.Orphan = False
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fetches the activity and the deliverable for the two GUIDs into the ByRef outputs by type,
    ''' returning False and resetting the page's connection cache when a lookup fails.
    ''' </summary>
    Private Function ReferenceElements(ByRef objMapPage As Renvarex.ProcessNavigator.Common.ProcessObjects.MapPage, ByVal strConObj1GUID As String, ByVal strConObj2GUID As String, ByVal lngConObj1Type As trConnectionElements, ByVal lngConObj2Type As trConnectionElements, ByRef objReturnedActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity, ByRef objReturnedDeliverable As Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable) As Boolean
        Dim intCount As Integer
        Dim strKeys(1) As String
        Dim lngTypes(1) As Integer


        ReferenceElements = True
        strKeys(0) = strConObj1GUID
        strKeys(1) = strConObj2GUID
        lngTypes(0) = lngConObj1Type
        lngTypes(1) = lngConObj2Type

        ' The loop covers exactly two entries, index 0 and 1; lngOther entries fetch nothing.
        For intCount = LBound(strKeys) To UBound(strKeys)
            ' After a failed lookup the loop stops; e.g. when the first key is a missing activity,
            ' the second lookup is never tried.
            If ReferenceElements = False Then
                Exit For
            Else
                Try
                    Select Case lngTypes(intCount)
                        Case trConnectionElements.lngActivity
                            objReturnedActivity = objMapPage.Activities.Item(strKeys(intCount))
                        Case trConnectionElements.lngDeliverable
                            objReturnedDeliverable = objMapPage.Deliverables.Item(strKeys(intCount))
                    End Select
                Catch exArgument As System.ArgumentException
                    ' A missing key means the cached connection state no longer matches the page,
                    ' so it is reset before False is returned.
                    objMapPage.ResetConnectionCache()
                    ReferenceElements = False
                Catch ex As Exception
                    Throw ex
                End Try
            End If
        Next
    End Function

    ''' <summary>
    ''' Stores the current time for an event name, replacing any earlier entry, because a Collection
    ''' does not allow two entries with the same key.
    ''' </summary>
    Private Sub RecordEventTime(ByVal strEvent As String)
        Dim strKey As String
        Dim dtmDateTime As Date

        strKey = UCase(strEvent)
        Try
            ' Removing a key that was never recorded raises ArgumentException, which is ignored so
            ' that the first recording works.
            colEventTimeDelay.Remove(strKey)
        Catch exArgument As System.ArgumentException

        Catch ex As Exception
            Throw ex
        End Try

        dtmDateTime = Now
        colEventTimeDelay.Add(dtmDateTime, strKey)
    End Sub

    ''' <summary>
    ''' Returns True when the event was never recorded or DateDiff reports more than one second
    ''' since it was; e.g. recorded at 10:00:00, a check at 10:00:03 gives 3 and True, while a check
    ''' in the same second gives False.
    ''' </summary>
    Private Function CheckEventTime(ByVal strEvent As String) As Boolean
        Dim strKey As String
        Dim dtmTempDateTime As Date
        Dim strReturned As String
        Dim dtmCurrentDateTime As Date

        strKey = UCase(strEvent)
        ' The result is carried as the text of a Boolean and converted back at the end; it starts
        ' as "False".
        strReturned = CStr(False)
        Try
            dtmTempDateTime = colEventTimeDelay.Item(strKey)
        Catch exArgument As System.ArgumentException
            ' A key never recorded is given the zero OLE Automation date, which the next test
            ' treats as never recorded.
            dtmTempDateTime = Date.FromOADate(0)
        Catch ex As Exception
            Throw ex
        End Try

        If dtmTempDateTime = Date.FromOADate(0) Then
            strReturned = CStr(True)
        Else
            dtmCurrentDateTime = Now

            'Compare date difference
            If DateDiff(DateInterval.Second, dtmTempDateTime, dtmCurrentDateTime) > 1 Then
                strReturned = CStr(True)
            End If
        End If

        CheckEventTime = CBool(strReturned)
    End Function

    ''' <summary>
    ''' Decides whether a deliverable may be recorded on one side of an activity: an extra
    ''' connection on a side is refused when IDEF warnings are on and accepted when they are off.
    ''' </summary>
    Private Function ProcessMultipleConnection(ByRef objActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity, ByRef shpConnector As Visio.Shape, ByVal strDeliverableUniqueID As String, ByRef lngShapeSide As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides, ByVal blnShowIDEFWarnings As Boolean) As Boolean
        ' Static, so it keeps the side of the last warning between calls on this sink; a warning
        ' for the same side repeats only after more than a second.
        Static lngSide As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides
        'After optional warning dialogues, only one Visio connection to one activity or node can be made from the left side,
        'one from the top side and one from the bottom side of the activity to be recorded in the map.

        'Record first warning event via timer routine

        If IsMultipleConnection(objActivity, strDeliverableUniqueID, lngShapeSide) = True Then
            If blnShowIDEFWarnings = True Then
                Dim trInterface As Forms.trInterface
                Dim blnShouldProcess As Boolean
                blnShouldProcess = False

                If lngSide = lngShapeSide Then
                    If CheckEventTime("MultipleConnection") = True Then
                        blnShouldProcess = True
                    End If
                Else
                    blnShouldProcess = True
                End If

                If blnShouldProcess Then
                    trInterface = New Forms.trInterface(gProcessModel)
                    Call gobjEventProgress.InitialiseMEFormsEvents(trInterface.EventProgress)
                    trInterface.ShowMultipleConnectors(lngShapeSide, shpConnector)
                    Call gobjEventProgress.TerminateMEFormsEvents()
                    trInterface.Dispose()
                    trInterface = Nothing
                End If

                ' Time and side are recorded whether or not a dialog was shown, so a burst of
                ' repeats on one side keeps holding the dialog back.
                RecordEventTime("MultipleConnection")

                lngSide = lngShapeSide
                ' False tells ProcessConnections not to add the deliverable to that side's
                ' collection.
                ProcessMultipleConnection = False
            Else
                ProcessMultipleConnection = True
            End If
        Else
            ProcessMultipleConnection = True
        End If
    End Function

    ''' <summary>
    ''' When the connector end glued to an activity or deliverable is dynamic, rewrites that end's X
    ''' and Y cells to a fixed connection point of that shape, chosen by shape type and connector
    ''' end.
    ''' </summary>
    Private Sub ConvertDynamicConnections(ByRef conObj As Visio.Connect, ByVal lngConObjToSheetShapeType As trConnectionElements)
        Dim shpConnector As Visio.Shape
        Dim strFromShapeName As String
        ' The list separator of the current culture is placed between the PNT arguments so the
        ' formula text follows the user's locale.
        Dim objCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        Dim info As System.Globalization.TextInfo = objCulture.TextInfo
        Dim strConnectorRemoteSheetReference As String = Nothing

        Try
            ' lngOther is 0 and counts as False, so only activity and deliverable ends are
            ' rewritten.
            If lngConObjToSheetShapeType Then
                shpConnector = conObj.FromSheet
                ' Despite its name, this is the name of the shape the connector is glued to, used
                ' as the sheet reference in the formula.
                strFromShapeName = conObj.ToSheet.Name

                ' End X1 Y1
                If conObj.FromPart = VisFromParts.visEnd Then
                    ' Only an end that IsDynamicConnection reports as dynamic is rewritten; a
                    ' statically glued end keeps its formulas.
                    If Common.Helper.VisioSupport.IsDynamicConnection(shpConnector, Common.Helper.VisioSupport.trEndOfConnector.trEnd) Then
                        Select Case lngConObjToSheetShapeType
                            Case trConnectionElements.lngDeliverable
                                ' With "," as separator and a deliverable named Sheet.5, the end
                                ' gets =PAR(PNT(Sheet.5!Connections.X1, Sheet.5!Connections.Y1));
                                ' an activity would get row X2/Y2.
                                strConnectorRemoteSheetReference = "=PAR(PNT(" & strFromShapeName & "!Connections.X1" & info.ListSeparator & " " & strFromShapeName & "!Connections.Y1))"
                            Case trConnectionElements.lngActivity
                                ' End X2 Y2
                                strConnectorRemoteSheetReference = "=PAR(PNT(" & strFromShapeName & "!Connections.X2" & info.ListSeparator & " " & strFromShapeName & "!Connections.Y2))"
                        End Select

                        ' The same point formula is written into both the EndX and EndY cells.
                        Call Common.Helper.VisioSupport.SetFormula(shpConnector.Cells("EndX"), strConnectorRemoteSheetReference, False)
                        Call Common.Helper.VisioSupport.SetFormula(shpConnector.Cells("EndY"), strConnectorRemoteSheetReference, False)
                    End If
                Else
                    ' At the connector's begin, a deliverable uses connection row X2/Y2 and an
                    ' activity uses X4/Y4.
                    If Common.Helper.VisioSupport.IsDynamicConnection(shpConnector, Common.Helper.VisioSupport.trEndOfConnector.trBegin) Then
                        Select Case lngConObjToSheetShapeType
                            Case trConnectionElements.lngDeliverable
                                ' End X2 Y2
                                strConnectorRemoteSheetReference = "=PAR(PNT(" & strFromShapeName & "!Connections.X2" & info.ListSeparator & " " & strFromShapeName & "!Connections.Y2))"
                            Case trConnectionElements.lngActivity
                                ' End X4 Y4
                                strConnectorRemoteSheetReference = "=PAR(PNT(" & strFromShapeName & "!Connections.X4" & info.ListSeparator & " " & strFromShapeName & "!Connections.Y4))"
                        End Select

                        Call Common.Helper.VisioSupport.SetFormula(shpConnector.Cells("BeginX"), strConnectorRemoteSheetReference, False)
                        Call Common.Helper.VisioSupport.SetFormula(shpConnector.Cells("BeginY"), strConnectorRemoteSheetReference, False)
                    End If
                End If
            End If
        Catch ex As COMException
            ' Only this COM error code is absorbed; any other is thrown again.
            If ex.ErrorCode = -2032464748 Then
                ' Failed to set formula because the surface was readonly, ignore this.
            Else
                Throw ex
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Function IsEvalMarker(ByRef shpObj As Visio.Shape) As Boolean
        'Purpose:       Determines whether the shape is an EvalMarker shape.  If so,
        'returns true and processing is avoided.

        If shpObj.Name = "EvalMarker" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' When a master added to the document is a map element, the map's element for that master name
    ''' is upgraded; other masters are ignored.
    ''' </summary>
    Protected Overrides Sub docObj_MasterAdded(ByVal Master As Visio.Master)
        If VisioSupport.IsPNMapElement(Master) Then
            Dim objMap As Common.ProcessObjects.Map = gProcessModel.Maps.Item(Master.Document.FullName)
            ' The element is found by master name in the map stored under the document's full
            ' name, so the map must already be registered.
            Dim objElement As Common.ProcessObjects.ElementBase = objMap.MasterElementBase(Master.Name)
            objElement.Upgrade()
        End If
    End Sub
End Class
