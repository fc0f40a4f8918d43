' Declares the form's enumerations for list columns, view modes, toolbar buttons and load flags,
' and loads one file into the shared gProcessObjects collections. LoadSingleDocument first rejects
' a file whose extension does not suit the registered Visio version, unless
' LoadIncorrectFileExtension is set. It then rejects a file that has a lock file. Otherwise it
' asks gProcessObjects for the document type and adds the file to the collection that matches both
' that type and the option flags. Each outcome sets the list item's load status, and failures are
' raised through gEventProgress to be shown when processing ends.
Imports System.ServiceProcess
Imports Microsoft.ServiceBus
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Activation
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Partial Friend Class frmMain

	''' <summary>
	''' Defines view options available for maps list
	''' </summary>
	Private Enum enumMapsListColumn
		trFileLocation = 0
		trFileName = 1
		trExtension = 2
		trFileSize = 3
		trLastModified = 4
		trComplexity = 5
		trLoadState = 6
		trFullPathAndFileName = 7
	End Enum

	''' <summary>
	''' Defines view options available for HTML viewing panel
	''' </summary>
	Friend Enum enumHTMLView
		trNone = 0
		''' <summary>
		''' No member takes the value 1, so trHTMLExport starts at 2.
		''' </summary>
		trHTMLExport = 2
		trReport = 3
		trSupport = 4
	End Enum

	''' <summary>
	''' Defines view options available for maps list
	''' </summary>
	Private Enum enumView
		trNone = 0
		trMapsList = 1
		trHTML = 2
		trReports = 3
		trSupport = 4
		trHelp = 5
	End Enum

	Private Enum enumButton
		''' <summary>
		''' Later members take consecutive values, so trForward is 1 and trPrintPreview is 8.
		''' </summary>
		trBack = 0
		trForward
		trStop
		trRefresh
		trHome
		trSearch
		trSeparator1
		trPrint
		trPrintPreview
	End Enum

	''' <summary>
	''' Each value is a distinct power of two, so values combine with Or; for example LoadMaps Or
	''' LoadE2EDiagrams gives 10, and HasFlag(LoadMaps) on 10 returns True.
	''' </summary>
	<System.Flags()> Public Enum ProcessObjectsLoadOptions
		LoadIncorrectFileExtension = 1
		LoadMaps = 2
		LoadProcessHierarchies = 4
		LoadE2EDiagrams = 8
		LoadPlanningCharts = 16
	End Enum

	''' <summary>
	''' lviItem and documentType are passed ByVal and are reassigned inside, so the values the
	''' caller passes in are ignored and the caller never sees the new ones.
	''' </summary>
	Private Sub LoadSingleDocument(ByVal lviItem As ListViewItem, ByVal poOptions As ProcessObjectsLoadOptions, ByVal fullPathAndFileName As String, ByVal documentType As ProcessNavigatorConstants.enumPNDocumentType)
		' The list item is always looked up again by path, which replaces the lviItem argument.
		lviItem = Me.GetMapItemFromList(fullPathAndFileName)

		Dim extension As String = FileSupport.GetExtension(fullPathAndFileName)
		Dim visioVersion As VisioSupport.enumVisioVersion = VisioSupport.GetRegisteredVisioVersion()

		Dim strMessage As String
		Dim strMessageDetail As String

		' Extensions are compared case-insensitively. On Visio 2013 or later only VSDM and VSDX
		' are accepted, and on earlier versions only VDX. For example, map.vdx on Visio 2013 is
		' rejected here unless the LoadIncorrectFileExtension flag is set.
		If ((visioVersion >= VisioSupport.enumVisioVersion.trVisio2013 AndAlso Not ((String.Compare(extension, "VSDM", True) = 0) OrElse (String.Compare(extension, "VSDX", True) = 0))) OrElse
			 (visioVersion < VisioSupport.enumVisioVersion.trVisio2013 AndAlso Not (String.Compare(extension, "VDX", True) = 0))) AndAlso
			 Not (poOptions).HasFlag(ProcessObjectsLoadOptions.LoadIncorrectFileExtension) Then

			Me.SetMapLoadStatus(lviItem, ProcessNavigatorConstants.enumLoadStatus.trIncorrectFileExtension)

			strMessage = "Cannot load " & fullPathAndFileName

			If (visioVersion >= VisioSupport.enumVisioVersion.trVisio2013) Then
				strMessageDetail = "The file is a Visio 2003-2010 VDX file and must be converted to a Visio 2013-2016 VSDM file before it can be used by Process Navigator on Visio 2013-2016. You can upgrade these files by selecting Multi-Map > Upgrade maps to Visio 2013-2016 VSDM from the menu with Advanced Mode turned on."
			Else
				strMessageDetail = "The file is a Visio 2013-2016 VSDM file and you are using a prior version of Visio. In order to use Visio 2013-2016 VSDM files, all users must upgrade to Visio 2013-2016 and all Visio 2003-2010 VDX files must be converted to Visio 2013-2016 VSDM files."
			End If

			' Log the message and display it to the user at the end of processing.
			gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strMessageDetail)

			' The path is stored lower-cased, so any lookup in mIncorrectFileExtensions must
			' lower-case its key too.
			Me.mIncorrectFileExtensions.Add(fullPathAndFileName.ToLower())
		ElseIf FileSupport.FileExists(FileSupport.GetLockFileName(fullPathAndFileName)) Then

			' A locked file is reported but not added to mIncorrectFileExtensions.
			Me.SetMapLoadStatus(lviItem, ProcessNavigatorConstants.enumLoadStatus.trLockedByOtherProcess)

			strMessage = "Cannot load " & fullPathAndFileName
			strMessageDetail = "The file is locked by another process."
			' Log the message and display it to the user at the end of processing.
			gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strMessageDetail)
		Else
			Me.SetMapLoadStatus(lviItem, ProcessNavigatorConstants.enumLoadStatus.trReading)

			' This is the slowest part of the app startup; make sure we keep the UI responsive while we're doing it.
			ProcessNavigatorSupport.DoEvents()

			' The detected type decides which collection receives the file, if any.
			documentType = gProcessObjects.GetPNDocumentType(fullPathAndFileName)

			' bLoadedFile stays False when the file is missing or the flag for its type is not
			' set, so such files end with the trUnknown status.
			Dim bLoadedFile As Boolean = False
			Select Case documentType
				Case ProcessNavigatorConstants.enumPNDocumentType.trFileDoesNotExist
					' If the file doesn't exist, write an error.
					gEventProgress.RaiseAnticipatedExceptionFromString(fullPathAndFileName & " cannot be found.", "File Not Found")
				Case ProcessNavigatorConstants.enumPNDocumentType.trMap
					If poOptions.HasFlag(ProcessObjectsLoadOptions.LoadMaps) Then
						' The map is added before the circularity check, which is called with its
						' path. A circular map is removed again with ProcessObjectsDeleteVDX, and
						' bLoadedFile stays True so that trCircularityError is not replaced by
						' trUnknown.
						gProcessObjects.Maps.Add(fullPathAndFileName)
						bLoadedFile = True

						' Check if the newly added map file's nodes happen to be part of circular 
						' activity hierarchy chain 
						If gProcessObjects.CheckForCircularity(fullPathAndFileName) Then
							SetMapLoadStatus(lviItem, ProcessNavigatorConstants.enumLoadStatus.trCircularityError)
							' Report the error and remove the map from further processing
							gEventProgress.RaiseUnanticipatedException(fullPathAndFileName & " cannot be loaded. A Node in this map is part of a circular Activity Hierarchy. The circularity needs to be removed by renaming one of the elements of the chain before processing can continue.", New ApplicationException(mc_strCircularityError))

							gProcessObjects.ProcessObjectsDeleteVDX(fullPathAndFileName)
						End If
					End If
				Case ProcessNavigatorConstants.enumPNDocumentType.trProcessHierarchy
					If poOptions.HasFlag(ProcessObjectsLoadOptions.LoadProcessHierarchies) Then
						gProcessObjects.ProcessHierarchies.Add(fullPathAndFileName)
						bLoadedFile = True
					End If
				Case ProcessNavigatorConstants.enumPNDocumentType.trPlanningChart
					If poOptions.HasFlag(ProcessObjectsLoadOptions.LoadPlanningCharts) Then
						gProcessObjects.PlanningCharts.Add(fullPathAndFileName)
						bLoadedFile = True
					End If
				Case ProcessNavigatorConstants.enumPNDocumentType.trE2EDiagram
					If poOptions.HasFlag(ProcessObjectsLoadOptions.LoadE2EDiagrams) Then
						gProcessObjects.E2EDiagrams.Add(fullPathAndFileName)
						bLoadedFile = True
					End If
				Case ProcessNavigatorConstants.enumPNDocumentType.trUnknown
					SetMapLoadStatus(lviItem, ProcessNavigatorConstants.enumLoadStatus.trInvalidMap)
					' Nothing is loaded for an unknown type, but bLoadedFile is set True so that
					' the trInvalidMap status is kept.
					bLoadedFile = True
					' TryFileWithErrorHandling is given the path and a callback that raises the
					' invalid-map exception with mc_strInvalidMap.
					TryFileWithErrorHandling(fullPathAndFileName, Sub(fullPathAndFileName2 As String)
																	  Dim visFile As System.IO.FileInfo = New System.IO.FileInfo(fullPathAndFileName2)
																	  Dim bIsFileReadOnly = visFile.IsReadOnly

																	  gEventProgress.RaiseUnanticipatedException(fullPathAndFileName2 & " is invalid. Cannot Initialise Map. This map may be corrupt or not be a Process Navigator map.", New ApplicationException(mc_strInvalidMap))
																  End Sub)
			End Select

			' This fallback status is set only when no branch above claimed the file.
			If Not bLoadedFile Then
				Me.SetMapLoadStatus(lviItem, ProcessNavigatorConstants.enumLoadStatus.trUnknown)
			End If
		End If
	End Sub

End Class
