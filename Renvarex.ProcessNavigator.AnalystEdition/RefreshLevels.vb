' Writes each node's level into a custom property on every loaded map, under a property name read
' from the current user's registry. A load-time action is queued only when the stored value
' differs from the level, compared case-insensitively. All the work runs inside a rollback
' session, and progress is reported once per map.
Imports Renvarex.ProcessNavigator.AnalystEdition.mdlMain
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Microsoft.Win32

Public Class RefreshLevels

	Public Sub RefreshLevels()

		Dim pMapCount As Integer
		Dim objRollback As New clsRollback
		pMapCount = gProcessObjects.Maps.Count

		gEventProgress.RaiseProgressBegin("Refreshing Levels", pMapCount, ProcessNavigatorConstants.MessageStatus.trMedium, True)

		If pMapCount > 0 Then
			Try
				objRollback.InitiateRollbackSession("Refresh Levels")
				Dim LevelPropertyName As String = RegistryInterface.ReadValue(Registry.CurrentUser, _
						"SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "AutoLevel Property Name", "ProcessLevel")
				For Each objMap As Map In gProcessObjects.Maps
					For Each objNode As Node In objMap.Nodes
						Try
							' If reading the stored value throws, for example because it is
							' Nothing, the empty Catch skips that node and queues no action for
							' it.
							If objNode.Properties(LevelPropertyName).Value.ToString.ToLower <> objNode.Level.ToString.ToLower Then

								objMap.AddUpdateCustomPropertyLoadTimeAction(objNode.MatchingReference, _
								LevelPropertyName, objNode.Level.ToString, ProcessNavigatorConstants.enumVisioDataTypes.trString)

							End If
						Catch

						End Try

					Next
					' Cancellation is checked only after a whole map's nodes are processed, so
					' that map's queued actions are never saved.
					If gEventProgress.Cancelled Then Exit For
					objMap.SaveLoadTimeActions()
					gEventProgress.RaiseProgressIncrement("Completed " & objMap.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trHigh, Nothing)
				Next
			Catch ex As Exception
				gEventProgress.RaiseUnanticipatedException("An error occurred when refreshing levels.", ex)
			Finally
				' A cancelled run restores the rollback, undoing saves of earlier maps. Either
				' way, the session is terminated afterwards.
				If gEventProgress.Cancelled Then
					gEventProgress.RaiseProgressEnd("Refresh Level cancelled by user.", ProcessNavigatorConstants.MessageStatus.trMedium, False)
					objRollback.RestoreRollback()
				Else
					gEventProgress.RaiseProgressEnd("Completed Refresh Levels", ProcessNavigatorConstants.MessageStatus.trMedium, False)
				End If
				gEventProgress.CancelCompleted()
				objRollback.TerminateRollbackSession()
			End Try
		Else
			gEventProgress.ReportEvent("There are no maps loaded. Load at least one map before Refreshing Levels.", ProcessNavigatorConstants.enumMessageType.trException)
		End If
		' Runs on both branches, including when no maps are loaded.
		gEventProgress.CancelCompleted()
	End Sub

End Class
