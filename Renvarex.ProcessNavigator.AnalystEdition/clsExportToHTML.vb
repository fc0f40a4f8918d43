Imports System.IO
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

''' <summary>
''' Export to HTML (Export > HTML wizard, task EXPORTTOHTML). Every loaded document writes the
''' HTML of its pages under the target root through its own ExportToHTML; the target root is
''' backed up first when asked, and listofhtml.xml in the target root lists the pages written.
''' </summary>
Public Class clsExportToHTML

    ''' <summary>
    ''' A header or footer page must be an existing, readable .htm or .html file. Blank is
    ''' reported as trFileNotSpecified.
    ''' </summary>
    Public Function ValidateHeaderFooter(ByVal strFileName As String) As ProcessNavigatorConstants.enumPathValidation
        If Trim(strFileName) = "" Then Return ProcessNavigatorConstants.enumPathValidation.trFileNotSpecified
        If Not FileSupport.FileExists(strFileName) Then Return ProcessNavigatorConstants.enumPathValidation.trFileDoesNotExist
        Select Case LCase(FileSupport.GetExtension(strFileName))
            Case "htm", "html"
            Case Else
                Return ProcessNavigatorConstants.enumPathValidation.trFileWrongType
        End Select
        Try
            Using stmFile As FileStream = File.OpenRead(strFileName)
            End Using
        Catch ex As IOException
            Return ProcessNavigatorConstants.enumPathValidation.trFileNotReadable
        Catch ex As UnauthorizedAccessException
            Return ProcessNavigatorConstants.enumPathValidation.trFileNotReadable
        End Try
        Return ProcessNavigatorConstants.enumPathValidation.trValid
    End Function

    ''' <summary>
    ''' Exports the loaded documents and returns the full name of the listofhtml.xml written in
    ''' the target root. With blnExportModifiedFilesOnly, a document whose HTML file is newer than
    ''' the document itself is left as it is.
    ''' </summary>
    Public Function Export(ByVal strTargetRoot As String, ByVal blnBackup As Boolean, ByVal strBackupRoot As String, _
                           ByVal blnAddHeaderFooter As Boolean, ByVal strHeaderPage As String, ByVal strFooterPage As String, _
                           ByVal blnAddMetadata As Boolean, ByVal blnIncludeProperties As Boolean, _
                           ByVal blnUseVisio2002MouseOver As Boolean, ByVal blnUseDescriptionMouseOver As Boolean, _
                           ByVal blnConvertHyperlinkCircles As Boolean, ByVal blnExportModifiedFilesOnly As Boolean, _
                           ByVal blnMetaDataSingleDescription As Boolean) As String
        Dim lngMetaTagOptions As ProcessNavigatorConstants.enumHTMLMetaTagOptions
        Dim colDocuments As Collections.ObjectModel.Collection(Of DocumentBase)
        Dim strHTMLFile As String

        If Not blnAddMetadata Then
            lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trNoPNMetaTags
        ElseIf blnMetaDataSingleDescription Then
            lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsSingleDescription
        ElseIf blnIncludeProperties Then
            lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTagsWithProperties
        Else
            lngMetaTagOptions = ProcessNavigatorConstants.enumHTMLMetaTagOptions.trPNMetaTags
        End If

        ' The previous site is copied to a time-stamped folder under the backup root.
        If blnBackup AndAlso Directory.Exists(strTargetRoot) Then
            CopyFolder(strTargetRoot, Path.Combine(strBackupRoot, Format(Now, "yyyyMMdd-HHmmss")))
        End If
        Directory.CreateDirectory(strTargetRoot)

        colDocuments = gProcessObjects.AllDocuments
        gEventProgress.RaiseProgressBegin(GetResourceString(AssemblyConstants.enumResourceStringID.trIDCmdLineRunningHTML), colDocuments.Count, ProcessNavigatorConstants.MessageStatus.trMedium, True)
        ' As the other exports do, the map list leaves alone the maps that Visio opens (and may save) for the export.
        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = False
        Try
            For Each objDocument As DocumentBase In colDocuments
                If gEventProgress.Cancelled Then Exit For
                strHTMLFile = objDocument.HTMLFileName(strTargetRoot)
                If blnExportModifiedFilesOnly AndAlso File.Exists(strHTMLFile) AndAlso File.GetLastWriteTime(strHTMLFile) >= File.GetLastWriteTime(objDocument.FullPathAndFileName) Then
                    gEventProgress.RaiseProgressIncrement(objDocument.FullPathAndFileName & " is unchanged", ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
                ElseIf objDocument.EngineName = DocumentBase.ENGINENAME_VISIO AndAlso objDocument.Document Is Nothing Then
                    ' Without Aspose, Visio exports the pages: a document read from its file is opened in
                    ' Visio scope for the export, then closed unsaved and read from its file again.
                    Dim objDocuments As DocumentsBase = New DocumentsBase() {gProcessObjects.Maps, gProcessObjects.ProcessHierarchies, gProcessObjects.PlanningCharts, gProcessObjects.E2EDiagrams}.First(Function(d) d.IsLoaded(objDocument.FullPathAndFileName))
                    objDocuments.BeginVisioScope(objDocument.FullPathAndFileName)
                    objDocuments.Item(objDocument.FullPathAndFileName).ExportToHTML(strTargetRoot, blnAddHeaderFooter, strHeaderPage, strFooterPage, lngMetaTagOptions, blnUseVisio2002MouseOver, blnUseDescriptionMouseOver, blnConvertHyperlinkCircles)
                    objDocuments.EndVisioScope(objDocument.FullPathAndFileName, False)
                    gEventProgress.RaiseProgressIncrement(objDocument.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
                Else
                    objDocument.ExportToHTML(strTargetRoot, blnAddHeaderFooter, strHeaderPage, strFooterPage, lngMetaTagOptions, blnUseVisio2002MouseOver, blnUseDescriptionMouseOver, blnConvertHyperlinkCircles)
                    gEventProgress.RaiseProgressIncrement(objDocument.FullPathAndFileName, ProcessNavigatorConstants.MessageStatus.trMedium, Nothing)
                End If
            Next
        Finally
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then gfrmMainMDI.ProcessFileChanges = True
        End Try
        gProcessObjects.UpdateListOfHTML(strTargetRoot)

        If gEventProgress.Cancelled Then
            gEventProgress.RaiseProgressEnd(GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsHTMLCancelledMsg), ProcessNavigatorConstants.MessageStatus.trHigh, True)
        Else
            gEventProgress.RaiseProgressEnd(GetResourceString(AssemblyConstants.enumResourceStringID.trIDO2HMsgExportCompleted), ProcessNavigatorConstants.MessageStatus.trHigh, False)
        End If
        gEventProgress.CancelCompleted()

        Return Path.Combine(strTargetRoot, "listofhtml.xml")
    End Function

    Private Sub CopyFolder(ByVal strSource As String, ByVal strTarget As String)
        Directory.CreateDirectory(strTarget)
        For Each strFile As String In Directory.GetFiles(strSource)
            File.Copy(strFile, Path.Combine(strTarget, Path.GetFileName(strFile)), True)
        Next
        For Each strFolder As String In Directory.GetDirectories(strSource)
            CopyFolder(strFolder, Path.Combine(strTarget, Path.GetFileName(strFolder)))
        Next
    End Sub

End Class
