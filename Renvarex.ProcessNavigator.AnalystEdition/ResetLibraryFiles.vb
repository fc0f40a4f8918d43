' Resets a three-store map library (sandpit, prelive, live) so that each store is brought in line
' with the others. ResetFiles loads the prelive maps and sorts them into locked and fully approved
' maps. It then queues unlock actions on the locked maps and copies approved maps into live where
' live lacks them. Last, it loads the live maps and copies any that sandpit or prelive lacks. All
' loads go through the shared MultiMapRoot and gProcessObjects.Maps, and every write is skipped
' when ReportOnly is set.
Option Explicit On
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports System.Collections.ObjectModel

Public Class ResetLibraryFiles
    Private m_strSandpitMapStoreRoot As String
    Private m_strPreliveMapStoreRoot As String
    Private m_strLiveMapStoreRoot As String
    Private m_bolReportOnly As Boolean
    Private m_colLockedInSandpit As New Collection(Of Map)
    Private m_colLockedInPrelive As New Collection(Of Map)
    Private m_colApprovedInSandpit As New Collection(Of Map)
    Private m_colApprovedInPrelive As New Collection(Of Map)

    ''' <summary>
    ''' Stays False if any root fails to normalise in the constructor, and ResetFiles then does
    ''' nothing.
    ''' </summary>
    Private m_blnCanProcess As Boolean = False
    Public Sub New(ByVal SandpitMapStoreRoot As String, ByVal PreliveMapStoreRoot As String, ByVal LiveMapStoreRoot As String, ByVal ReportOnly As Boolean)
        Try
            m_strSandpitMapStoreRoot = FileSupport.EnsurePathWithTrailingSlash(SandpitMapStoreRoot)
            m_strPreliveMapStoreRoot = FileSupport.EnsurePathWithTrailingSlash(PreliveMapStoreRoot)
            m_strLiveMapStoreRoot = FileSupport.EnsurePathWithTrailingSlash(LiveMapStoreRoot)
            m_bolReportOnly = ReportOnly
            m_blnCanProcess = True
        Catch ex As Exception
            gEventProgress.RaiseAnticipatedExceptionFromString("Cannot set Sandpit or Prelive Root", If(ex.InnerException, ex).ToString)
        End Try

    End Sub

    ''' <summary>
    ''' The steps must run in this order. The two Process*Prelive methods read the collections
    ''' filled by FindLockedAndApprovedFiles. ProcessLiveFiles runs last because it repoints
    ''' MultiMapRoot to live and reloads gProcessObjects.Maps, which replaces the prelive maps. By
    ''' then any copies into live have been made.
    ''' </summary>
    Protected Friend Sub ResetFiles()

        If m_blnCanProcess Then
            Try
                FindLockedAndApprovedFiles()

                If m_colLockedInPrelive.Count > 0 Then
                    gEventProgress.RaiseDisplayProgressMessage(CStr(m_colLockedInPrelive.Count) & " locked files found in Prelive, unlocking...", ProcessNavigatorConstants.MessageStatus.trMedium)
                    ProcessLockedPreliveFiles()
                Else
                    gEventProgress.RaiseDisplayProgressMessage("No locked files found in the Prelive", ProcessNavigatorConstants.MessageStatus.trMedium)
                End If

                If m_colApprovedInPrelive.Count > 0 Then
                    gEventProgress.RaiseDisplayProgressMessage(CStr(m_colApprovedInPrelive.Count) & " approved files found in Prelive, checking for Live version...", ProcessNavigatorConstants.MessageStatus.trMedium)
                    ProcessApprovedPreliveFiles()
                Else
                    gEventProgress.RaiseDisplayProgressMessage("No approved files found in the Prelive", ProcessNavigatorConstants.MessageStatus.trMedium)
                End If

                ProcessLiveFiles()

            Catch ex As Exception
                gEventProgress.RaiseUnanticipatedException("Failure in Reset Files", ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' MultiMapRoot is set before LoadDocuments so the load fills gProcessObjects.Maps from the
    ''' prelive store. The maps list is reinitialised only when the run mode is not non-interactive.
    ''' One map can land in both collections.
    ''' </summary>
    Private Sub FindLockedAndApprovedFiles()
        ProcessNavigatorSupport.MultiMapRoot = m_strPreliveMapStoreRoot
        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            gfrmMainMDI.InitialiseMapsList()
        End If

        LoadDocuments()
        For Each objMap As Map In gProcessObjects.Maps
            If objMap.LoadStatus = ProcessNavigatorConstants.enumLoadStatus.trLockedForApproval Then
                m_colLockedInPrelive.Add(objMap)
            End If

            If IsMapApproved(objMap) Then
                m_colApprovedInPrelive.Add(objMap)
            End If
        Next objMap

    End Sub

    ''' <summary>
    ''' Each map has its own Try, so a failure is reported and the loop moves on to the next locked
    ''' map.
    ''' </summary>
    Private Sub ProcessLockedPreliveFiles()

        For Each objMap As Map In m_colLockedInPrelive
            Try
                gEventProgress.RaiseDisplayProgressMessage("Adding unlock LTA to " & objMap.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)

                ' The unlock is recorded as a load-time action that is saved with the map. In
                ' report mode nothing is written and only the message is raised.
                If Not m_bolReportOnly Then
                    objMap.AddUnLockForApprovalLoadTimeAction()
                    objMap.SaveLoadTimeActions()
                Else
                    gEventProgress.RaiseDisplayProgressMessage("ReportOnly mode, LTA has not been added", ProcessNavigatorConstants.MessageStatus.trMedium)
                End If

            Catch ex As Exception
                gEventProgress.RaiseUnanticipatedException("Cannot unlock Prelive map " & objMap.FullPathAndFileName, ex)
            End Try
        Next objMap

    End Sub

    ''' <summary>
    ''' Approved prelive maps are copied into live only where no live file exists at the same
    ''' relative path. An existing live file is never overwritten.
    ''' </summary>
    Private Sub ProcessApprovedPreliveFiles()

        For Each objMap As Map In m_colApprovedInPrelive
            ' Gets the path relative to the store by cutting off the root length, which relies on
            ' FullPathAndFileName starting with the stored prelive root. For example, root
            ' "C:\Prelive\" (11 chars) and map "C:\Prelive\A\b.vsd" give "A\b.vsd", which becomes
            ' live root & "A\b.vsd".
            Dim strRelativeMapPath As String = objMap.FullPathAndFileName.Substring(m_strPreliveMapStoreRoot.Length)
            Dim strLiveMapFullPathAndFileName As String = m_strLiveMapStoreRoot & strRelativeMapPath

            If Not FileSupport.FileExists(strLiveMapFullPathAndFileName) Then
                ' Only the copy is inside the Try, so a failed copy is raised as an anticipated
                ' exception and the remaining maps are still processed.
                Try
                    gEventProgress.RaiseDisplayProgressMessage("Copying " & objMap.FullPathAndFileName & " to " & strLiveMapFullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)

                    If Not m_bolReportOnly Then
                        FileSupport.CopyFile(objMap.FullPathAndFileName, strLiveMapFullPathAndFileName)
                    Else
                        gEventProgress.RaiseDisplayProgressMessage("ReportOnly mode, copy has not taken place", ProcessNavigatorConstants.MessageStatus.trMedium)
                    End If

                Catch ex As Exception
                    gEventProgress.RaiseAnticipatedExceptionFromString("Could not copy to " & strLiveMapFullPathAndFileName & " from " & objMap.FullPathAndFileName, If(ex.InnerException, ex).ToString)
                End Try
            End If
        Next objMap

    End Sub

    ''' <summary>
    ''' Reloads the shared map collection from the live store. Each live map is then pushed down to
    ''' sandpit and prelive at the same relative path wherever the target file is missing.
    ''' </summary>
    Private Sub ProcessLiveFiles()

        ProcessNavigatorSupport.MultiMapRoot = m_strLiveMapStoreRoot
        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            gfrmMainMDI.InitialiseMapsList()
        End If

        LoadDocuments()

        For Each objMap As Map In gProcessObjects.Maps
            ' Uses the same root-length trim as the prelive pass, here against the live root, to
            ' rebuild the matching sandpit and prelive paths.
            Dim strRelativeMapPath As String = objMap.FullPathAndFileName.Substring(m_strLiveMapStoreRoot.Length)
            Dim strPreliveMapFullPathAndFileName As String = m_strPreliveMapStoreRoot & strRelativeMapPath
            Dim strSandpitMapFullPathAndFileName As String = m_strSandpitMapStoreRoot & strRelativeMapPath

            ' The sandpit and prelive copies have separate checks and Try blocks, so a failed
            ' sandpit copy does not stop the prelive copy for the same map.
            If Not FileSupport.FileExists(strSandpitMapFullPathAndFileName) Then
                Try
                    gEventProgress.RaiseDisplayProgressMessage("Copying " & objMap.FullPathAndFileName & " to " & strSandpitMapFullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)

                    If Not m_bolReportOnly Then
                        FileSupport.CopyFile(objMap.FullPathAndFileName, strSandpitMapFullPathAndFileName)
                    Else
                        gEventProgress.RaiseDisplayProgressMessage("ReportOnly mode, copy has not taken place", ProcessNavigatorConstants.MessageStatus.trMedium)
                    End If

                Catch ex As Exception
                    gEventProgress.RaiseAnticipatedExceptionFromString("Could not copy to " & strSandpitMapFullPathAndFileName & " from " & objMap.FullPathAndFileName, If(ex.InnerException, ex).ToString)
                End Try
            End If

            ' Prelive maps that already exist are left as they are, including ones that were just
            ' unlocked or approved.
            If Not FileSupport.FileExists(strPreliveMapFullPathAndFileName) Then
                Try
                    gEventProgress.RaiseDisplayProgressMessage("Copying " & objMap.FullPathAndFileName & " to " & strPreliveMapFullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium)

                    If Not m_bolReportOnly Then
                        FileSupport.CopyFile(objMap.FullPathAndFileName, strPreliveMapFullPathAndFileName)
                    Else
                        gEventProgress.RaiseDisplayProgressMessage("ReportOnly mode, copy has not taken place", ProcessNavigatorConstants.MessageStatus.trMedium)
                    End If

                Catch ex As Exception
                    gEventProgress.RaiseAnticipatedExceptionFromString("Could not copy to " & strPreliveMapFullPathAndFileName & " from " & objMap.FullPathAndFileName, If(ex.InnerException, ex).ToString)
                End Try
            End If
        Next objMap

    End Sub

    Private Sub ProcessLockedInSandpitAndPreliveFiles()

        ProcessNavigatorSupport.MultiMapRoot = m_strPreliveMapStoreRoot

        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            gfrmMainMDI.InitialiseMapsList()
        End If
        LoadDocuments()

        Try

            For Each objMap As Map In m_colLockedInPrelive
                Try

                    For Each objSandpitMap As Map In m_colLockedInSandpit
                        Dim strPreliveMapName As String = objMap.FullPathAndFileName.Substring(m_strPreliveMapStoreRoot.Length)
                        Dim strSandpitMapName As String = objSandpitMap.FullPathAndFileName.Substring(m_strSandpitMapStoreRoot.Length)

                        If strPreliveMapName.ToLower = strSandpitMapName.ToLower Then
                            Dim objPreliveMap As Map = gProcessObjects.Maps.Item(objMap.FullPathAndFileName)
                        End If
                    Next objSandpitMap

                Catch ex As Exception

                End Try
            Next objMap

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A map counts as approved only when every node's "tr_OverallApproval" property converts to
    ''' True. A node whose property is missing or cannot be converted throws inside the inner Try,
    ''' is not counted, and so makes the map unapproved. For example, 3 nodes with 2 True gives 2 ≠
    ''' 3, so the result is False. A map with no nodes gives 0 = 0, so the result is True.
    ''' </summary>
    Private Function IsMapApproved(ByVal objMap As Map) As Boolean
        Dim bolMapApproved As Boolean = False
        Try
            Dim intTotalApprovedShapes As Integer = 0

            For Each objNode As Node In objMap.Nodes
                Dim bolApproval As Boolean = False
                Try
                    bolApproval = CBool(objNode.Properties("tr_OverallApproval").Value)
                    If bolApproval = True Then
                        intTotalApprovedShapes += 1
                    End If
                Catch ex As Exception
                End Try
            Next objNode

            ' Any exception outside the per-node loop leaves the result at its default of False.
            If intTotalApprovedShapes = objMap.Nodes.Count Then
                bolMapApproved = True
            End If

        Catch ex As Exception

        End Try
        Return bolMapApproved

    End Function
    Private Function IsMapReadyForApproval(ByVal objMap As Map) As Boolean
        Dim bolMapReadyForApproval As Boolean = False
        Try
            Dim intTotalReadyForApprovalShapes As Integer = 0

            For Each objNode As Node In objMap.Nodes
                Try
                    Dim strReadyForApproval As String = objNode.Properties("ReadyForApproval").Value

                    If strReadyForApproval.ToLower = "yes" Then
                        intTotalReadyForApprovalShapes += 1
                    End If
                Catch ex As Exception
                End Try
            Next objNode

            If intTotalReadyForApprovalShapes = objMap.Nodes.Count Then
                bolMapReadyForApproval = True
            End If

        Catch ex As Exception

        End Try
        Return bolMapReadyForApproval

    End Function
End Class
