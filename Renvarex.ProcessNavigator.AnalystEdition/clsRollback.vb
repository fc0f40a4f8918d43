Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Public Class clsRollback

    Private mstrPath As String
    Private mstrLabel As String
    Private datCreationDate As Date
    Private Const mstrDescriptionFilename As String = "Rollback Description.txt"
    Private mbolRollbackEnabled As Boolean = True
    Private mintPurgeDays As Integer = 1

    Private Const mstrDateFormat As String = "yyyy MMM dd HHmmss"

    Public Sub New()

        datCreationDate = Now
        ' The set's folder name is the creation time in mstrDateFormat, fixed for the life of this
        ' instance. PurgeRollbacks parses folder names back with the same format, so changing it
        ' leaves older sets unpurged. Two sessions started in the same second share one folder.
        mstrPath = datCreationDate.ToString(mstrDateFormat)

        mbolRollbackEnabled = Renvarex.ProcessNavigator.Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Rollback", True)
        ' The value 1 is passed as the fallback when the registry holds no purge period.
        mintPurgeDays = Renvarex.ProcessNavigator.Common.Helper.RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Rollback Purge Days", 1)

    End Sub

    Public Sub InitiateRollbackSession(ByVal strLabel As String)

        Try

            If mbolRollbackEnabled Then
                Dim strDescription As String = ""

                ' Note the session label 
                mstrLabel = strLabel

                ' Save a copy of the existing multi-map root
                gEventProgress.RaiseDisplayProgressMessage("Creating Rollback Set prior to " & strLabel, MessageStatus.trLow)


                ' Backup the current multi map up to this point in time
                'Create a new folder for this rollback set based on the current time and date and It's label

                AddHandler FileSupport.CopyPathCopyingFile, AddressOf HandleCopyFileCopyingFileEvent
                ' The handler is attached only around this copy, so the shared event reports just
                ' this set.
                Try
                    FileSupport.CopyPath(ProcessNavigatorSupport.MultiMapRoot(True), FullPath, True)
                Finally
                    RemoveHandler FileSupport.CopyPathCopyingFile, AddressOf HandleCopyFileCopyingFileEvent
                End Try

                ' Store the Description
                strDescription = "Renvarex Rollback set " & mstrPath & " created prior to " & strLabel
                strDescription &= vbNewLine
                strDescription &= vbNewLine & "Multi-Map Root  = " & ProcessNavigatorSupport.MultiMapRoot(True)
                strDescription &= vbNewLine & "Rollback Folder = " & FullPath

                AddToDescription(strDescription)
            End If


        Catch UnauthorisedAccessEx As System.UnauthorizedAccessException
            ' Once this flag is cleared, Restore, Terminate and Purge do nothing for this
            ' instance.
            mbolRollbackEnabled = False
            gEventProgress.RaiseAnticipatedExceptionFromString("Rollback folder cannot be accessed - rollback operations are disabled", "Unauthorised Access")
        Catch PathTooLongEx As System.IO.PathTooLongException
            ' PathTooLongException derives from IOException, so this catch must stay ahead of the
            ' IOException one.
            mbolRollbackEnabled = False
            gEventProgress.RaiseAnticipatedExceptionFromString("Rollback folder contains a path that is too long - rollback operations are disabled", "Path Length Too Long")
        Catch IOEx As System.IO.IOException
            ' HDD Full
            mbolRollbackEnabled = False
            Try
                ' This removes the partly copied set so no incomplete set is left behind.
                System.IO.Directory.Delete(FullPath, True)
            Catch
            End Try
            gEventProgress.RaiseAnticipatedExceptionFromString("Insufficient disk space to create Rollback folder - rollback operations are disabled", "Insufficient Disk Space")
        End Try

    End Sub

    Public Sub RestoreRollback()
        If mbolRollbackEnabled Then
            ' First prune the rollback.
            gEventProgress.RaiseDisplayProgressMessage("Restoring Rollback Set", MessageStatus.trLow)

            ' Pruning first means only files that changed since the set was made are copied back.
            PruneRollback()

            'Copy back all files in the rollback to the multi-map root.
            AddHandler FileSupport.CopyPathCopyingFile, AddressOf HandleCopyFileCopyingFileEvent
            Try
                FileSupport.CopyPath(FullPath, ProcessNavigatorSupport.MultiMapRoot(True), True)
            Finally
                RemoveHandler FileSupport.CopyPathCopyingFile, AddressOf HandleCopyFileCopyingFileEvent
            End Try


            ' Delete the Rollback Description file from the multi-map root 
            ' This file should not have been in the rollback folder as it is created by us and is not a freerange
            FileSupport.DeleteFile(FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorSupport.MultiMapRoot(True)) & mstrDescriptionFilename)


            AddToDescription("Restored Rollback Set" & vbNewLine & "Copied all remaining files in the Rollback Set back into the Multi-Map Root")
        End If
    End Sub

    Public Sub TerminateRollbackSession()
        ' Close the rollback session down

        If mbolRollbackEnabled Then

            ' Prune the rollback before we inform anyone else - whether we are deleting it or saving it
            gEventProgress.RaiseDisplayProgressMessage("Closing Rollback Session", MessageStatus.trMedium)

            ' The default is True, which deletes the whole set. Otherwise the set is pruned and
            ' kept until PurgeRollbacks removes it.
            If RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Delete Rollback Sets on Completion", True) Then
                Try
                    System.IO.Directory.Delete(FullPath, True)
                Catch ex As Exception
                End Try
            Else
                PruneRollback()
                AddToDescription("Closed Rollback Set")
            End If
        End If
    End Sub

    Public Sub PurgeRollbacks()

        ' Purge all old rollbacks
        ' ie Scan the Rollback folders root for old rollbacks (ie > a certain number of days old), 
        ' and delete them immediately.

        If mbolRollbackEnabled Then
            Dim strFolderName As String = ""
            Try
                gEventProgress.RaiseDisplayProgressMessage("Purging Old Rollback Sets", MessageStatus.trLow)

                Dim dirRollbackdir As New System.IO.DirectoryInfo(ProcessNavigatorSupport.RollbacksRoot(True))

                Dim adirSubdirs As System.IO.DirectoryInfo() = dirRollbackdir.GetDirectories

                Dim intArrayHighLimit As Integer = adirSubdirs.GetUpperBound(0)
                Dim intArrayLowLimit As Integer = adirSubdirs.GetLowerBound(0)

                For intFolder As Integer = intArrayHighLimit To intArrayLowLimit Step -1
                    strFolderName = adirSubdirs(intFolder).Name

                    ' Each folder has its own try, so one failed delete does not stop the rest.
                    Try
                        Dim datetempDate As Date
                        Dim bolOK As Boolean
                        Dim lngDateDiff As Long

                        lngDateDiff = 0

                        ' A null provider means the current culture, so the MMM month name must
                        ' match the culture the folder was named under. Folders whose names do not
                        ' parse are never deleted.
                        bolOK = Date.TryParseExact(strFolderName, mstrDateFormat, Nothing, Globalization.DateTimeStyles.None, datetempDate)

                        If bolOK Then
                            ' DateDiff by Day counts calendar-day boundaries, not elapsed 24-hour
                            ' periods. With mintPurgeDays = 1, a set made late on one day counts 1
                            ' the next morning and is deleted from the second day after.
                            lngDateDiff = DateDiff(DateInterval.Day, datetempDate, Now)

                            ' Purge all rollbacks more than default 1(or Registry value) days old.
                            If lngDateDiff > mintPurgeDays Then
                                System.IO.Directory.Delete(adirSubdirs(intFolder).FullName, True)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Catch dirNotFound As System.IO.DirectoryNotFoundException
                gEventProgress.RaiseAnticipatedExceptionFromString("Rollback folders cannot be purged. Please check you have full Read/Write access to " & FullPath, "Directory Not Found")
            End Try
        End If
    End Sub

    Private Sub PruneRollback()
        ' Delete any file from the rollback folder that has not been
        ' changed from the equivalent file in the multi-map root.
        ' Remove any Folders that have become empty

        PruneTreeRecursively(ProcessNavigatorSupport.MultiMapRoot(True))


        AddToDescription("Pruned Rollback Set" & vbNewLine & "Deleted all files in the rollback set that were the same as their counterpart in the Multi-Map root.")
    End Sub

    Private ReadOnly Property FullPath() As String
        Get
            ' The trailing slash lets callers append file names directly.
            Return FileSupport.EnsurePathWithTrailingSlash(ProcessNavigatorSupport.RollbacksRoot(True) & mstrPath)
        End Get
    End Property

    Private Sub AddToDescription(ByVal strToWrite As String)
        ' Save to the description file
        FileSupport.WriteToFile(FullPath & mstrDescriptionFilename, Now.ToString)
        FileSupport.WriteToFile(FullPath & mstrDescriptionFilename, strToWrite & vbNewLine)
    End Sub

    Private Sub PruneTreeRecursively(ByVal strMMRFolder As String)

        Dim MMRdir As System.IO.DirectoryInfo
        Dim MMRfiles As System.IO.FileInfo()
        Dim MMRsubdirs As System.IO.DirectoryInfo()

        ' This maps a multi-map folder to its rollback twin by cutting off the root prefix.
        ' strMMRFolder must begin with exactly MultiMapRoot(True).
        Dim strRollbackFolder As String = FileSupport.EnsurePathWithTrailingSlash(FullPath & strMMRFolder.Substring(ProcessNavigatorSupport.MultiMapRoot(True).Length))

        Try
            ' Delete duplicate files.
            MMRdir = New System.IO.DirectoryInfo(strMMRFolder)

            MMRsubdirs = MMRdir.GetDirectories
            MMRfiles = MMRdir.GetFiles

            Dim intFileHighLimit As Integer = MMRfiles.GetUpperBound(0)
            Dim intFileLowLimit As Integer = MMRfiles.GetLowerBound(0)

            Dim intFile As Integer

            For intFile = intFileHighLimit To intFileLowLimit Step -1

                Dim strRollbackFileNameAndPath As String = strRollbackFolder & MMRfiles(intFile).Name
                Dim rollbackFile As New System.IO.FileInfo(strRollbackFileNameAndPath)

                ' Only the timestamps are compared, not the contents. A rollback file that is
                ' missing gets a LastWriteTime that does not match a real file, so it is not
                ' deleted.
                If MMRfiles(intFile).LastWriteTime = rollbackFile.LastWriteTime Then
                    ' If the rollback file is the same as the mmroot file (by date and time), then delete the rollback file
                    Try
                        FileSupport.DeleteFile(strRollbackFileNameAndPath)
                    Catch ex As Exception
                        ' Ignore File Delete error
                    End Try
                End If
            Next

            ' Recursively prune each subdirectory
            Dim intSubDirHighLimit As Integer = MMRsubdirs.GetUpperBound(0)
            Dim intSubDirLowLimit As Integer = MMRsubdirs.GetLowerBound(0)

            For intSubDir As Integer = intSubDirHighLimit To intSubDirLowLimit Step -1
                PruneTreeRecursively(MMRsubdirs(intSubDir).FullName)
            Next

            ' Once all subdirectories have been pruned, then check if there are
            ' any files or directories in the current rollback folder, and if not delete the folder.
            If My.Computer.FileSystem.GetFiles(strRollbackFolder).Count = 0 _
                AndAlso My.Computer.FileSystem.GetDirectories(strRollbackFolder).Count = 0 Then
                ' This non-recursive delete only runs after the subfolders are pruned, so emptied
                ' children are gone first. The description file keeps the top rollback folder from
                ' ever being empty.
                System.IO.Directory.Delete(strRollbackFolder)
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private ReadOnly Property CreationDate() As Date
        Get
            Return datCreationDate
        End Get
    End Property

    Private ReadOnly Property Description() As String
        Get
            Dim srOpenFile As New System.IO.StreamReader(FullPath & mstrDescriptionFilename)
            Return srOpenFile.ReadToEnd
        End Get
    End Property


    Private ReadOnly Property Label() As String
        Get
            Return mstrLabel
        End Get
    End Property

End Class
