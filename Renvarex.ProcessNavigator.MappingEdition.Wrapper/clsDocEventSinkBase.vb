Imports System.Runtime.InteropServices
Imports Visio = Microsoft.Office.Interop.Visio

Imports pnHelper = Renvarex.ProcessNavigator.Common.Helper
Imports pnProcObjects = Renvarex.ProcessNavigator.Common.ProcessObjects

Partial Public MustInherit Class clsDocEventSinkBase
	Implements IDocEvents
	Implements IPageEvents
	Implements IEventSink
	Implements IEventSinkEvents


	Private mcolMyEvents As Collection
	Protected mintDeletePagesCount As Integer

	Protected Sub docObj_PageChanged(ByVal Page As Visio.Page) Implements IDocEvents.docObj_PageChanged

		' Cater for the case where the user manually changes the case of the letters in a page name, ignoring any
		' protection added by Process Navigator.
		' Visio sends an additional PageChanged event when the page name is changed, and in the case where the user
		' directly changes the page name, will lead us into PageChanged, where we reset the name.
		' In the case where the page name is changed by the page property window, we may get into this event during
		' UNDO, meaning that the name seen is not necessarily anything we want to correct.

		Dim changedPageName As String = pnHelper.VisioSupport.GetPNMapPageName(Page.Name, Page.Document)
		' Renaming raises another PageChanged, so the name is set only when it differs; once
		' it matches, the repeated event does nothing.
		If changedPageName <> Page.Name Then

			' changedPageName has to be decided within PageChanged and not AppDrawingPageChanged as the event args
			' for PageChanged do not tell us which page name was changed, and right now we don't have a way to
			' work out what that page name change is.

			Try
				Page.Name = changedPageName
			Catch COMEx As COMException


				' This error code is tolerated only while Visio is undoing or redoing.
				' Anything else is rethrown and reported by the catch blocks in VisEventProc.
				Select Case COMEx.ErrorCode

					Case -2032464748
						If Page.Application.IsUndoingOrRedoing = True Then
							' Tolerated while Visio is undoing or redoing a page rename.

						Else
							Throw
						End If

					Case Else
						Throw
				End Select

			End Try
		End If

	End Sub

	Public Function docObj_QueryCancelPageDelete(ByVal Page As Visio.Page) As Boolean _
		Implements IDocEvents.docObj_QueryCancelPageDelete

		Dim returnBool As Boolean

		' If user removes all pages then don't allow it
		Dim intNumPages As Integer = Page.Document.Pages.Count

		' Counts delete queries since the last cancel. For a 3-page document, deleting all
		' pages asks three times: the first two return False and the third returns True and
		' resets the count to 0, so one page is kept.
		mintDeletePagesCount = mintDeletePagesCount + 1

		If mintDeletePagesCount = intNumPages Then
			returnBool = True
			mintDeletePagesCount = 0
		Else
			returnBool = False
		End If

		Return returnBool

	End Function

	''' <summary>
	''' Single entry point for every advise added in Initialise. Exceptions are reported here
	''' and not passed back to Visio.
	''' </summary>
	Public Function VisEventProc(ByRef eventCode As Integer, ByRef sourceObj As Object, ByRef eventID As Integer, ByRef seqNum As Integer, _
								 ByRef subjectObj As Object, ByRef moreInfo As Object) As Object Implements IEventSink.VisEventProc

		Dim varRetVal As Object = Nothing
		Dim strExc As String
		Dim varReturnValue As Object = Nothing

		Try

			' Page, connection and shape-added events run only when registration passes. Save,
			' shape delete, cell change and master-added events always run.
			Select Case eventCode

				' NOTE: If you add a VisEventProc event also add the event to the Initialise method

				Case Visio.VisEventCodes.visEvtAdd + Visio.VisEventCodes.visEvtPage ' Page added
					If mdlMain.CheckRegistration Then
						docObj_PageAdded(subjectObj)
					End If

				Case Visio.VisEventCodes.visEvtCodeQueryCancelPageDel ' Query cancel page delete
					If mdlMain.CheckRegistration Then
						' This is the only event whose result is returned, and Visio reads
						' True as cancelling the page delete.
						varReturnValue = docObj_QueryCancelPageDelete(subjectObj)
					End If
				Case Visio.VisEventCodes.visEvtDel + Visio.VisEventCodes.visEvtPage
					If mdlMain.CheckRegistration Then
						docObj_BeforePageDelete(subjectObj)
					End If
				Case Visio.VisEventCodes.visEvtMod + Visio.VisEventCodes.visEvtPage
					If mdlMain.CheckRegistration Then
						docObj_PageChanged(subjectObj)
					End If

				Case Visio.VisEventCodes.visEvtCodeBefDocSave
					docObj_BeforeDocumentSave(subjectObj)
				Case Visio.VisEventCodes.visEvtCodeBefDocSaveAs
					'Saving a drawing under the same name as the currently open document triggers both the 7 and 8 events.
					If Not IsSaveAsEventTemporary(moreInfo) Then
						If IsSaveAsEventVisio(subjectObj.application) Then
							docObj_BeforeDocumentSaveAs(subjectObj)
						End If
					End If

				Case Visio.VisEventCodes.visEvtCodeDocSave
					docObj_DocumentSaved(subjectObj)
				Case Visio.VisEventCodes.visEvtCodeDocSaveAs
					If Not IsSaveAsEventTemporary(moreInfo) Then
						docObj_DocumentSavedAs(subjectObj)
					End If
				Case Visio.VisEventCodes.visEvtAdd + Visio.VisEventCodes.visEvtConnect ' Connection between shapes added
					If mdlMain.CheckRegistration Then
						' When copying and pasting a series of connectors, several connections are added at once
						Try
							' Only COMExceptions from this handler are swallowed; other
							' exceptions reach the outer catch.
							pagObj_ConnectionsAdded(subjectObj.fromsheet.containingpage, subjectObj)
						Catch COMEx As COMException
							' Most COMExceptions we're tolerant of are caught here
						End Try


					End If
				Case Visio.VisEventCodes.visEvtAdd + Visio.VisEventCodes.visEvtShape ' Shape added
					If mdlMain.CheckRegistration Then
						pagObj_ShapeAdded(subjectObj.containingpage, subjectObj)
					End If

				Case Visio.VisEventCodes.visEvtDel + Visio.VisEventCodes.visEvtConnect
					If mdlMain.CheckRegistration Then
						pagObj_ConnectionsDeleted(subjectObj.fromsheet.containingpage, subjectObj)
					End If
				Case Visio.VisEventCodes.visEvtDel + Visio.VisEventCodes.visEvtShape
					pagObj_BeforeShapeDelete(subjectObj.containingpage, subjectObj)
				Case Visio.VisEventCodes.visEvtMod + Visio.VisEventCodes.visEvtCell
					' Cell events whose cell has no shape are skipped, since there is no page
					' to pass on.
					If Not subjectObj.shape Is Nothing Then
						pagObj_CellChanged(subjectObj.shape.containingpage, subjectObj)
					End If
				Case Visio.VisEventCodes.visEvtCodeShapeDelete ' Shapes deleted

				Case Visio.VisEventCodes.visEvtAdd + Visio.VisEventCodes.visEvtMaster ' Master added
					docObj_MasterAdded(subjectObj)

			End Select

			' Assigned only after the Select finishes, so any exception makes the function
			' return Nothing.
			varRetVal = varReturnValue

		Catch CircularEx As pnProcObjects.CircularityException
			strExc = "For example, this could happen if there were an Activity and Node " & _
					 "with the same name on the same page." & Environment.NewLine & _
					 "Process Navigator will not be able to process this file correctly."
			mdlMain.gobjEventProgress.RaiseProgressExceptionFromString(CircularEx.Message, strExc)

		Catch ex As Exception
			mdlMain.gobjEventProgress.RaiseProgressException("An error occurred in the VisEventProc event", ex)

		End Try

		Return varRetVal

	End Function

	''' <summary>
	''' Returns True when the save-as target has a Visio extension, or when Visio gives no
	''' SaveAsFile key at all.
	''' </summary>
	Private Function IsSaveAsEventVisio(ByRef appVisio As Visio.Application) As Boolean

		Dim enc As pnHelper.Encyclopaedia = _
			pnHelper.VisioSupport.ParseEventInfo(appVisio.EventInfo(0))

		' WHERE SAVED AS FILE HAS A VALID EXTENSION IT SHOULD ALWAYS HAVE A KEY OF
		' "SaveAsFile". WHERE VISIO IS SAVING AS FOR ANY OTHER REASON IT DOES NOT
		' HAVE THE "SaveAsFile" KEY.
		If enc.Contains("saveasfile") Then

			' SaveAsEvent triggered only if FILE has one of the file extensions listed below.
			' SaveAs triggered when an attempt to save document is made.
			' This includes when application does a Windows 'Save As' command,
			' when 'Save' command is used and unsaved content is detected,
			' or document has never been saved before.
			Dim strFile As String = enc("saveasfile")
			' The extension is upper-cased before matching, so "plan.vsdx" gives "VSDX" and
			' returns True. Any extension not listed returns False and the save-as handler is
			' skipped.
			Select Case UCase(pnHelper.FileSupport.GetExtension(strFile))
				Case "VSD", "VDX", "VSS", "VSX", "VTX", "VSDX", "VSTM", "VSSX", "VSSM", "VSTX", "VSDM", "VST"
					Return True

				Case Else
					Return False

			End Select
		Else
			Return True
		End If

	End Function

	''' <summary>
	''' Each advise is added only if no event with that name exists, so calling this again on
	''' the same document adds no duplicates. mcolMyEvents keeps only the advises this call
	''' added, so Delete removes only those.
	''' </summary>
	Public Sub Initialise(ByRef docObj As Visio.Document) Implements IEventSink.Initialise

		Dim adv As Visio.Event

		mcolMyEvents = New Collection
		Dim pnEventsDoc As Visio.EventList = docObj.EventList

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Page Added") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtAdd + Visio.VisEventCodes.visEvtPage), Me, "", "PN Page Added")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Query Cancel Page Delete") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtCodeQueryCancelPageDel), Me, "", "PN Query Cancel Page Delete")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Page Deleted") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtDel + Visio.VisEventCodes.visEvtPage), Me, "", "PN Page Deleted")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Page Changed") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtMod + Visio.VisEventCodes.visEvtPage), Me, "", "PN Page Changed")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Before Document Save") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtCodeBefDocSave), Me, "", "PN Before Document Save")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Before Document Save As") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtCodeBefDocSaveAs), Me, "", "PN Before Document Save As")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Document Saved") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtCodeDocSave), Me, "", "PN Document Saved")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Document Saved As") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtCodeDocSaveAs), Me, "", "PN Document Saved As")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Document Connection Added") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtAdd + Visio.VisEventCodes.visEvtConnect), Me, "", "PN Document Connection Added")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Document Connection Deleted") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtDel + Visio.VisEventCodes.visEvtConnect), Me, "", "PN Document Connection Deleted")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Document Shape Added") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtAdd + Visio.VisEventCodes.visEvtShape), Me, "", "PN Document Shape Added")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Document Shape Deleted") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtDel + Visio.VisEventCodes.visEvtShape), Me, "", "PN Document Shape Deleted")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Document Cell Changed") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtMod + Visio.VisEventCodes.visEvtCell), Me, "", "PN Document Cell Changed")
			mcolMyEvents.Add(adv)
		End If

		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Shapes Deleted") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtCodeShapeDelete), Me, "", "PN Shapes Deleted")
			mcolMyEvents.Add(adv)
		End If
		If Not pnHelper.VisioSupport.EventExists(pnEventsDoc, "PN Master Added") Then
			adv = pnEventsDoc.AddAdvise(CShort(Visio.VisEventCodes.visEvtAdd + Visio.VisEventCodes.visEvtMaster), Me, "", "PN Master Added")
			mcolMyEvents.Add(adv)
		End If
	End Sub

	Public Sub Delete() Implements IEventSink.Delete
		Dim adv As Visio.Event
		Dim intEventCount As Integer

		intEventCount = mcolMyEvents.Count
		' Walks backwards because removing from a 1-based Collection shifts the later items;
		' going down keeps each index valid.
		For i As Integer = intEventCount To 1 Step -1
			adv = mcolMyEvents(i)
			mcolMyEvents.Remove(i)
			' Removes the advise from Visio's event list so VisEventProc is no longer called
			' for it.
			adv.Delete()
			pnHelper.VisioSupport.NullAndRelease(adv)
		Next i
		mcolMyEvents = Nothing
	End Sub

	''' <summary>
	''' Case-insensitive search of the event's extra info; an autosave or mail file marker makes
	''' the save-as event count as temporary.
	''' </summary>
	Private Function IsSaveAsEventTemporary(ByVal moreInfo As String) As Boolean
		If InStr(1, moreInfo, "/autosavefile=", CompareMethod.Text) > 0 Or _
			   InStr(1, moreInfo, "/mailfile=", CompareMethod.Text) > 0 Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Matches only the exact extension VSD, so VSDX files get no warning. The message box is
	''' modal and blocks until it is dismissed.
	''' </summary>
	Protected Sub CheckAndWarnAboutVSDFiles(ByVal doc As Visio.Document)
		If UCase(pnHelper.FileSupport.GetExtension(doc.FullName)) = "VSD" Then
			MsgBox("Process Navigator has detected that you have saved a file using the Visio Drawing file type (VSD)." & _
				   ControlChars.NewLine & ControlChars.NewLine & _
				   "It is recommended that you use the Visio XML Drawing file type (VDX) as Process Navigator can only process VSD files when they are open in Visio, " & _
				   "while it can process VDX files regardless.",
				   MsgBoxStyle.Exclamation, "Process Navigator")
		End If
	End Sub

End Class
