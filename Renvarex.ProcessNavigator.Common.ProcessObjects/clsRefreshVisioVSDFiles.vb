' Converts every file with a ".vsd" extension under a directory tree into a map file with the
' registered Visio document extension, skipping any whose existing map is newer. For each
' candidate, the map's approval state decides whether conversion may go ahead. A convertible
' document is opened in Visio, its VBA upgraded, a SolutionXML shell written in, and it is saved
' as the map. The map is then reopened under a registry flag so the page names captured earlier
' can be restored. The reporting handler's events are relayed to the model's progress events, and
' Visio is closed at the end only if it was not running on entry.
Imports System.Xml

Imports Microsoft.Win32

Imports Microsoft.Office.Interop.Visio

Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper

Friend Class clsRefreshVisioVSDFiles

	''' <summary>
	''' Set only while one document is being processed and disposed and cleared afterwards;
	''' WithEvents lets the handlers at the end of the class relay its messages.
	''' </summary>
	Private WithEvents mobjVisioReportingHandler As VisioReportingHandler

	''' <summary>
	''' Restricts conversion to documents that VisioSupport.IsProcessNavigatorMap accepts.
	''' </summary>
	Public Sub RefreshVisioVSDFiles(ByVal strDirectoryName As String)

		RefreshVisioVSDFiles(strDirectoryName, True)

	End Sub

	Public Sub RefreshVisioVSDFiles(ByVal strDirectoryName As String, ByVal blnPNFilesOnly As Boolean)

		Dim objDirectoryInfo As New IO.DirectoryInfo(strDirectoryName)
		Dim blnNoVisioOnEntry, blnVisioStarted As Boolean

		Dim objVisioDocumentToConvert As Microsoft.Office.Interop.Visio.Document = Nothing
		' Target extension for the generated map; each VSD's map is its own path with this
		' extension swapped in.
		Dim strExtension As String = VisioSupport.GetRegisteredVisioDocExtension(False, "")
		' Used only to label progress and error messages.
		Dim strFileType As String = If(CInt(VisioSupport.GetRegisteredVisioVersion()) >= 15, "Visio Macro-Enabled Document (VSDM)", "Visio Xml Document (VDX)")

		gProcessModel.EventProgress.RaiseDisplayProgressMessage("Searching for VSD files in '" & strDirectoryName & "'", ProcessNavigatorConstants.MessageStatus.trLow)

		objDirectoryInfo.Refresh()

		' Captured before any file is touched so the outer Finally knows whether this run should
		' close Visio again.
		blnNoVisioOnEntry = Not gProcessModel.IsVisioRunning
		blnVisioStarted = False

		Try

			' Every file is listed and the Where clause keeps only exact ".vsd" names, ignoring
			' case, as Windows' "*.vsd" pattern finds them.
			For Each strFullFileName As String In (From fi As IO.FileInfo In objDirectoryInfo.EnumerateFiles("*", IO.SearchOption.AllDirectories) Where String.Compare(fi.Extension, ".vsd", True) = 0 Select fi.FullName)

				Dim strShortFileName As String = FileSupport.GetFileName(strFullFileName)
				gProcessModel.EventProgress.RaiseDisplayProgressMessage("Found '" & strShortFileName & "'", ProcessNavigatorConstants.MessageStatus.trLow)

				Dim strMapFileName As String = System.IO.Path.ChangeExtension(strFullFileName, strExtension)
				Dim strShortMapFileName As String = FileSupport.GetFileName(strMapFileName)
				Dim blnMapFileExists As Boolean = FileSupport.FileExists(strMapFileName)
				' Example: a VSD modified at 10:00 against a map modified at 11:00 is older and is
				' skipped; equal timestamps count as not older, so the file is converted again.
				Dim blnVSDFileIsOlderThanVDXFile As Boolean = (blnMapFileExists AndAlso FileSupport.GetFileDateModified(strFullFileName) < FileSupport.GetFileDateModified(strMapFileName))

				If blnMapFileExists AndAlso blnVSDFileIsOlderThanVDXFile Then
					gProcessModel.EventProgress.RaiseDisplayProgressMessage("'" & strShortFileName & "' is older than " & strShortMapFileName & "'", ProcessNavigatorConstants.MessageStatus.trLow)
				Else

					' Cases traced: a map that is not loaded is added only to read its approval
					' flag and is then deleted again; a loaded map not under approval is deleted;
					' a loaded map under approval stays loaded and is refused at the Else branch
					' below.
					Dim blnMapAlreadyLoaded As Boolean = (blnMapFileExists AndAlso gProcessModel.Maps.IsLoaded(strMapFileName))
					Dim blnMapUndergoingApproval As Boolean = False

					If blnMapFileExists Then

						If Not blnMapAlreadyLoaded Then gProcessModel.Maps.Add(strMapFileName)
						blnMapUndergoingApproval = (gProcessModel.Maps.Item(strMapFileName).UndergoingApproval)

						If Not blnMapAlreadyLoaded OrElse Not blnMapUndergoingApproval Then
							gProcessModel.EventProgress.RaiseDisplayProgressMessage("Unloading '" & strMapFileName & "'", ProcessNavigatorConstants.MessageStatus.trLow)
							gProcessModel.Maps.Delete(strMapFileName)
						End If

					End If

					If Not blnMapUndergoingApproval Then

						gProcessModel.EventProgress.RaiseDisplayProgressMessage("'" & strShortFileName & "' is newer than " & strShortMapFileName & "'", ProcessNavigatorConstants.MessageStatus.trLow)

						Try

							' Visio work happens only when vaoGetObject returns visOK; otherwise
							' the file is passed over with no message.
							If vaoGetObject() = visOK Then

								blnVisioStarted = True
								mobjVisioReportingHandler = New VisioReportingHandler(g_appVisio)

								' Snapshot of the stencil windows open before this document, so
								' CloseRogueStencilWindows can close only the ones the document
								' brings with it.
								Dim objActiveStencilWindows As Encyclopaedia = VisioSupport.BuildStencilWindowIDCollection(g_appVisio)

								gProcessModel.EventProgress.RaiseDisplayProgressMessage("Inspecting for Process Navigator status", ProcessNavigatorConstants.MessageStatus.trLow)
								objVisioDocumentToConvert = VisioSupport.OpenDocument(g_appVisio, strFullFileName, False)

								If objVisioDocumentToConvert IsNot Nothing Then

									If Not blnPNFilesOnly OrElse VisioSupport.IsProcessNavigatorMap(objVisioDocumentToConvert) Then

										If blnPNFilesOnly Then
											gProcessModel.EventProgress.RaiseDisplayProgressMessage("Found a Process Navigator map", ProcessNavigatorConstants.MessageStatus.trLow)
										End If

										gProcessModel.EventProgress.RaiseDisplayProgressMessage("Retrieving page names", ProcessNavigatorConstants.MessageStatus.trLow)
										' Page names are read before the save so they can be
										' written back once the saved map is reopened.
										Dim astrPageNames() As String = VisioSupport.GetPageNames(objVisioDocumentToConvert)

										gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading VBA", ProcessNavigatorConstants.MessageStatus.trLow)
										UpgradeVBA(objVisioDocumentToConvert)

										gProcessModel.EventProgress.RaiseDisplayProgressMessage("Inserting SolutionXML shell", ProcessNavigatorConstants.MessageStatus.trLow)
										objVisioDocumentToConvert.SolutionXMLElement("Process Navigator") = "<SolutionXML Name = 'Process Navigator'><Map><Version>19</Version></Map></SolutionXML>"

										gProcessModel.EventProgress.RaiseDisplayProgressMessage(String.Format("Saving to {0} format", strFileType), ProcessNavigatorConstants.MessageStatus.trLow)
										Dim blnSaveFailed As Boolean = False

										Try

											objVisioDocumentToConvert.SaveAsEx(strMapFileName, VisOpenSaveArgs.visSaveAsWS)

										Catch exComErrorSaving As System.Runtime.InteropServices.COMException

											' Only this one COM error code becomes an anticipated
											' message and a failed save; any other code is
											' rethrown to the outer Catch, which reports it and
											' moves on to the next file.
											Select Case exComErrorSaving.ErrorCode
												Case &H80010105
													gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(String.Format("Unable to save as {0}", strFileType), "For more information regarding this issue, please refer to http://www.vendor.example/support/knowledge/knowledge80.html")
													blnSaveFailed = True
												Case Else
													Throw exComErrorSaving
											End Select

										End Try

										gProcessModel.EventProgress.RaiseDisplayProgressMessage("... closing", ProcessNavigatorConstants.MessageStatus.trLow)
										' The document is closed before the map is reopened from
										' disk, so the second pass works on the saved file.
										VisioSupport.CloseDocument(objVisioDocumentToConvert, MsgBoxResult.No)

										If Not blnSaveFailed Then

											gProcessModel.EventProgress.RaiseDisplayProgressMessage("Opening to Upgrade Shapes", ProcessNavigatorConstants.MessageStatus.trLow)

											' The flag is set only around the reopen, and the
											' Finally below clears it even if opening, renaming or
											' saving throws.
											RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Upgrade In Progress", True)

											Try

												objVisioDocumentToConvert = VisioSupport.OpenDocument(g_appVisio, strMapFileName)

												If objVisioDocumentToConvert IsNot Nothing Then

													' Lets pending messages be processed before the
													' pages are renamed.
													ProcessNavigatorSupport.DoEvents()
													gProcessModel.EventProgress.RaiseDisplayProgressMessage("Resetting page names", ProcessNavigatorConstants.MessageStatus.trLow)
													VisioSupport.SetPageNames(objVisioDocumentToConvert, astrPageNames)

													objVisioDocumentToConvert.Save()

													gProcessModel.EventProgress.RaiseDisplayProgressMessage("... closing", ProcessNavigatorConstants.MessageStatus.trLow)
													VisioSupport.CloseDocument(objVisioDocumentToConvert, MsgBoxResult.No)

												End If

											Finally
												RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Upgrade In Progress", False)
											End Try

										End If

									Else
										gProcessModel.EventProgress.RaiseDisplayProgressMessage("Not a Process Navigator map", ProcessNavigatorConstants.MessageStatus.trLow)
										gProcessModel.EventProgress.RaiseDisplayProgressMessage("... closing", ProcessNavigatorConstants.MessageStatus.trLow)
										VisioSupport.CloseDocument(objVisioDocumentToConvert, MsgBoxResult.No)
									End If

								End If

								gProcessModel.EventProgress.RaiseDisplayProgressMessage("Closing any undocked stencils opened by previous document", ProcessNavigatorConstants.MessageStatus.trLow)
								VisioSupport.CloseRogueStencilWindows(g_appVisio, objActiveStencilWindows)

								mobjVisioReportingHandler.Dispose()
								mobjVisioReportingHandler = Nothing

							End If

						Catch exCOM As System.Runtime.InteropServices.COMException
							gProcessModel.EventProgress.RaiseUnanticipatedException(exCOM.Message, exCOM)
						Catch ex As Exception
							gProcessModel.EventProgress.RaiseUnanticipatedException(ex.Message, ex)
						Finally
							If objVisioDocumentToConvert IsNot Nothing Then VisioSupport.CloseDocument(objVisioDocumentToConvert, MsgBoxResult.No)
							' Disposes the handler only when an exception skipped the normal
							' disposal above.
							If mobjVisioReportingHandler IsNot Nothing Then
								mobjVisioReportingHandler.Dispose()
								mobjVisioReportingHandler = Nothing
							End If
						End Try

					Else
						gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(String.Format("Could not generate the map ""{0}"" from Visio VSD", strMapFileName), "The target map is pending approval and cannot be changed.")
					End If

				End If

			Next

		Finally

			' Skipped when no file ever obtained Visio, so a session never used here is left
			' alone.
			If blnVisioStarted Then

				g_appVisio.AlertResponse = 0

				' A Visio instance that was already running before the call is left open.
				If blnNoVisioOnEntry Then
					gProcessModel.CloseVisio()
				End If

			End If

		End Try

	End Sub

	''' <summary>
	''' The handlers below forward each reporting handler event to the matching progress event of
	''' gProcessModel at low status.
	''' </summary>
	Private Sub mobjVisioReportingHandler_Display(Text As String) Handles mobjVisioReportingHandler.Display
		gProcessModel.EventProgress.RaiseDisplayProgressMessage(Text, ProcessNavigatorConstants.MessageStatus.trLow)
	End Sub

	Private Sub mobjVisioReportingHandler_DisplayExceptionAsStrings(strInformation As String, strExceptionMessage As String, strExceptionToString As String, strInnerExceptionToString As String) Handles mobjVisioReportingHandler.DisplayExceptionAsStrings
		' The message, its ToString text and the inner exception text are joined with line breaks
		' into one detail string.
		gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strInformation, strExceptionMessage & Environment.NewLine & strExceptionToString & Environment.NewLine & strInnerExceptionToString)
	End Sub

	Private Sub mobjVisioReportingHandler_DisplayExceptionFromString(strInformation As String, strException As String) Handles mobjVisioReportingHandler.DisplayExceptionFromString
		gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(strInformation, strException)
	End Sub

	Private Sub mobjVisioReportingHandler_DisplayException(strInformation As String, Exception As Exception) Handles mobjVisioReportingHandler.DisplayException
		gProcessModel.EventProgress.RaiseUnanticipatedException(strInformation, Exception)
	End Sub
End Class
