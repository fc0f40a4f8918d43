' Turns Excel workbooks into process maps, pushes workbook property values back into loaded maps,
' and then redoes drill-downs between maps. GenerateFilesFromExcelInDirectory walks a folder tree
' and converts each workbook to XML. It parses that XML with ExcelImportHelper into an
' Encyclopaedia of maps, writes each map as a temporary catalogue, and records each generated path
' in mencProcessedFiles. When the outermost call finishes, PerformExternalDrillDowns redoes each
' drill-down whose source or target is among those paths. ImportProperties parses workbooks the
' same way, but it matches their elements against maps already loaded and queues new or changed
' properties through CheckForChangeOrAddition. Both entry points run inside a rollback session
' that is restored on cancel, and they suspend the main window's file-change processing unless the
' run mode is non-interactive.
Imports Microsoft.Win32
Imports System.IO
Imports System.Xml
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.DrillDown

Public Class GenerateFilesFromExcel

#Region " Member Variables"

    ''' <summary>
    ''' Paths of the maps generated during one outermost directory import, keyed by path; created
    ''' when the recursion depth is zero and read by PerformExternalDrillDowns before being
    ''' released.
    ''' </summary>
    Private mencProcessedFiles As Encyclopaedia

#End Region

    ''' <summary>
    ''' Only the property-change log is created here; mencProcessedFiles is created for each import
    ''' run.
    ''' </summary>
    Public Sub New()

        'initialise collections etc
        mcolAddedChangedProperties = New Collection

    End Sub

#Region " Generate Files from Excel "

    ''' <summary>
    ''' Recursion depth of GenerateFilesFromExcelInDirectory; zero means the next call is the
    ''' outermost one, which does the setup and the final drill-down pass.
    ''' </summary>
    Private mlngLevel As Integer

    ''' <summary>
    ''' Imports every Excel workbook in strDirectoryName and, unless cancelled, in each subdirectory
    ''' by calling itself. Each level opens its own rollback session, so after a cancel every level
    ''' restores and ends its session as the recursion unwinds.
    ''' </summary>
    Public Sub GenerateFilesFromExcelInDirectory(ByVal strDirectoryName As String)

        Dim objDir As New DirectoryInfo(strDirectoryName)
        Dim xmldataDoc As XmlDocument
        Dim enc As Encyclopaedia
        Dim blnNewMap As Boolean
        Dim colFilesToProcess As New Collection
        Dim objRollback As New clsRollback

        objRollback.InitiateRollbackSession("Generate Files From Excel")

        'Check if this is the initial import
        If mlngLevel = 0 Then
            ' Setup happens only on the outermost call, so nested calls add to the same
            ' processed-file list.
            mencProcessedFiles = New Encyclopaedia
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
                gfrmMainMDI.ProcessFileChanges = False
            End If
        End If

        ' Raised before the subfolder loop, so nested calls see a non-zero depth and skip the
        ' setup above.
        mlngLevel += 1

        gEventProgress.RaiseDisplayProgressMessage("Searching for Excel files in '" & strDirectoryName & "'")

        For Each objFile As FileInfo In objDir.GetFiles("*.xls")
            ' .xls files are keyed by full path so that the .xlsx pass below can test for
            ' duplicates.
            colFilesToProcess.Add(objFile, objFile.FullName)
        Next
        'Searching for *.xls* didn't work.
        For Each objFile As FileInfo In objDir.GetFiles("*.xlsx")
            ' On Windows a three-letter extension pattern such as "*.xls" also matches ".xlsx"
            ' names, so a workbook may already be in the collection; the key test stops it being
            ' processed twice.
            If Not colFilesToProcess.Contains(objFile.FullName) Then
                colFilesToProcess.Add(objFile)
            End If
        Next


        For Each objFileToProcess As FileInfo In colFilesToProcess

            gEventProgress.RaiseDisplayProgressMessage("'" & objFileToProcess.Name & "' is an Excel File")
            Dim stmInput As Stream
            ' The workbook converted to an XML stream; Nothing means it could not be converted,
            ' and that case is reported below instead of loaded.
            stmInput = FileSupport.AsConvertXLS(objFileToProcess.FullName)

            ' A fresh, empty Encyclopaedia. If the XML fails to load, enc stays empty rather than
            ' Nothing and the map loop below runs zero times; only a parse exception sets enc to
            ' Nothing and skips the block.
            enc = New Encyclopaedia

            gEventProgress.RaiseDisplayProgressMessage("Parsing Excel")

            Try
                xmldataDoc = New XmlDocument
                ' Whitespace nodes are kept, so cell text reaches the parser with its spaces
                ' intact.
                xmldataDoc.PreserveWhitespace = True
                Try

                    If stmInput Is Nothing Then
                        xmldataDoc = Nothing
                        gEventProgress.RaiseAnticipatedExceptionFromString("This Excel file " & objFileToProcess.Name & " cannot be processed. Please check that it can be opened without giving an error message.", "")
                    Else
                        xmldataDoc.Load(stmInput)
                    End If
                Catch objIO As System.IO.IOException
                    xmldataDoc = Nothing
                    gEventProgress.RaiseAnticipatedExceptionFromString(objIO.Message, "Please close the file and try refreshing Excel files again.")
                End Try

                If Not xmldataDoc Is Nothing Then
                    Dim objXmlNode As XmlNode = xmldataDoc.DocumentElement
                    Try
                        Dim objExcelImportHelper As New ExcelImportHelper(objXmlNode, True, objFileToProcess.FullName)
                        ' Passes True to the helper and False to InitialiseFromExcel, the reverse
                        ' of ImportProperties; the result holds one Map for each map the workbook
                        ' describes.
                        enc = objExcelImportHelper.InitialiseFromExcel(False)
                    Catch ex As ExcelParseException
                        enc = Nothing
                        gEventProgress.RaiseUnanticipatedException("An Exception occurred when Refreshing Excel Files.", ex)
                    End Try
                End If
            Finally
                xmldataDoc = Nothing
            End Try

            If Not enc Is Nothing Then

                ' Progress is counted in maps, so each RaiseProgressIncrement below moves the bar
                ' one step.
                gEventProgress.RaiseProgressBegin("'" & objFileToProcess.Name & "' contains " & enc.Count.ToString & " maps.", enc.Count, , True)

                For Each newMap As Map In enc
                    If Not gEventProgress.Cancelled Then
                        Dim strMapName As String = newMap.FullPathAndFileName

                        Dim blnFileExists As Boolean = FileSupport.FileExists(strMapName)
                        ' The map is skipped only when it already exists and the workbook's
                        ' modified time is earlier than the map's. For example, a workbook saved
                        ' at 09:00 and a map saved at 10:00 give a Compare result below zero, so
                        ' the map is left alone. A missing map, or equal timestamps, falls through
                        ' to regeneration.
                        Dim blnFileIsOlder As Boolean = blnFileExists AndAlso Date.Compare(FileSupport.GetFileDateModified(objFileToProcess.FullName), FileSupport.GetFileDateModified(strMapName)) < 0
                        If blnFileIsOlder Then
                            gEventProgress.RaiseDisplayProgressMessage("'" & objFileToProcess.Name & "' is older than " & FileSupport.GetFileName(strMapName) & "'")
                        Else

                            ' True only when the target file exists and is loaded right now. It
                            ' decides whether the map is loaded again afterwards and whether a map
                            ' pending approval stays loaded.
                            blnNewMap = blnFileExists AndAlso gProcessObjects.Maps.IsLoaded(strMapName)

                            'The check for an approved underlying map comes before
                            'deleting or adding maps, and these are omitted if the map is approved.
                            'This prevents multiple attempts to generate non-approved maps that should already
                            'exist from generating away subsequent approved maps when 'Including Approved Maps' is checked
                            Dim blnMapIsUndergoingApproval As Boolean = False
                            If blnFileExists Then
                                ' A file that exists but is not loaded is loaded here so that its
                                ' approval state can be read.
                                If Not blnNewMap Then gProcessObjects.Maps.Add(strMapName)
                                blnMapIsUndergoingApproval = gProcessObjects.Maps.Item(strMapName).UndergoingApproval
                                ' The map is unloaded before regeneration unless it was already
                                ' loaded and is pending approval. A map loaded only for the check
                                ' above is unloaded again even when it is pending approval.
                                If Not blnNewMap OrElse Not blnMapIsUndergoingApproval Then
                                    gEventProgress.RaiseDisplayProgressMessage("Unloading '" & strMapName & "'")
                                    gProcessObjects.Maps.Delete(strMapName)
                                End If

                            End If

                            If Not blnMapIsUndergoingApproval Then
                                gEventProgress.RaiseDisplayProgressMessage("'" & objFileToProcess.Name & "' is newer than " & FileSupport.GetFileName(strMapName) & "'")
                                gEventProgress.RaiseDisplayProgressMessage("Writing temporary XML catalogue")

                                'Write the file out to the local file system
                                Dim strExtension As String = "." & FileSupport.GetExtension(strMapName)

                                ' Puts the temporary catalogue beside the map, with the extension
                                ' replaced by a suffix. For "C:\Maps\Sales.vsd" the extension is
                                ' ".vsd", four characters are cut, and the result is
                                ' "C:\Maps\Sales_Catalogue.xml".
                                Dim strTmpXMLCatalogue As String = strMapName.Substring(0, strMapName.Length - strExtension.Length) & "_Catalogue.xml"

                                newMap.WriteSingleFileCatalogue(strTmpXMLCatalogue)

                                'now generate the Visio file from this temporary catalogue
                                gEventProgress.RaiseDisplayProgressMessage("Generating Visio file from temporary XML catalogue")
                                ' Generation reads the catalogue file written just above, so that
                                ' file must exist on disk before this call and is removed only
                                ' after the call returns.
                                GenerateFilesFromCatalogue(strTmpXMLCatalogue, False)

                                'and delete the temporary catalogue
                                gEventProgress.RaiseDisplayProgressMessage("Deleting temporary XML catalogue")
                                Try
                                    FileSupport.DeleteFile(strTmpXMLCatalogue)
                                Catch objEx As Exception
                                    ' Throw away this exception - cant do much here - the file
                                    ' will be deleted at the next cycle
                                End Try

                                ' Recording the path here is what later selects this map's
                                ' drill-downs in PerformExternalDrillDowns.
                                mencProcessedFiles.Add(strMapName, strMapName)

                                ' Only maps that were loaded before the import are loaded again,
                                ' which leaves the console's set of loaded maps as it was.
                                If blnNewMap Then
                                    gEventProgress.RaiseDisplayProgressMessage("Reloading '" & strMapName & "'")
                                    gProcessObjects.Maps.Add(strMapName)
                                End If
                            Else
                                gEventProgress.RaiseAnticipatedExceptionFromString(String.Format("Could not generate the map ""{0}"" from Excel", strMapName), "The target map is pending approval and cannot be changed.")
                            End If
                        End If
                        ' Raised for skipped, refused and generated maps alike, so the bar reaches
                        ' its total unless the loop is cancelled.
                        gEventProgress.RaiseProgressIncrement("Processed " & strMapName)
                    Else
                        gEventProgress.RaiseDisplayProgressMessage("Import cancelled")
                        ' Later workbooks in this folder are still converted and parsed, but each
                        ' of their map loops stops at the first cancelled check.
                        Exit For
                    End If
                Next

                gEventProgress.RaiseProgressEnd("Completed Map Import")

            End If

        Next

        ' Subfolders are entered only when no cancel is pending, so a cancel stops the walk from
        ' going deeper.
        If Not gEventProgress.Cancelled Then

            ' Loop through all directories beneath this one
            For Each objSubDir As DirectoryInfo In objDir.GetDirectories
                GenerateFilesFromExcelInDirectory(objSubDir.FullName)
            Next

        End If

        mlngLevel -= 1

        ' Only the outermost call restores file-change processing and runs the drill-down pass,
        ' once for the whole tree.
        If mlngLevel = 0 Then

            ' Reset the run mode
            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
                gfrmMainMDI.ProcessFileChanges = True
            End If

            If Not gEventProgress.Cancelled Then
                ' Do external drill-downs
                PerformExternalDrillDowns(mencProcessedFiles)
            End If

            ' Clean up variables
            mencProcessedFiles = Nothing

        End If

        ' Each recursion level reads the shared cancel flag, so every level restores its own
        ' rollback session.
        If gEventProgress.Cancelled Then
            objRollback.RestoreRollback()
            gEventProgress.CancelCompleted()
        Else
            gEventProgress.RaiseProgressEnd("Completed Import from Excel")
        End If

        objRollback.TerminateRollbackSession()

    End Sub

#End Region

#Region " Import Properties from Excel "

    ''' <summary>
    ''' Per-file depth counter for ImportProperties; it is raised and lowered within each file
    ''' iteration, so it is zero at the start of every file.
    ''' </summary>
    Private mlngLevel2 As Integer

    ''' <summary>
    ''' Log of every property change or addition queued by CheckForChangeOrAddition, with one
    ''' clsAddedChangedProperties per change.
    ''' </summary>
    Private mcolAddedChangedProperties As Collection

    ''' <summary>
    ''' Selection sort of a VB Collection by a Date-valued property read through CallByName. Each
    ''' pass moves the smallest remaining item (the largest when descending) to position i. For
    ''' times 3, 1, 2 ascending, pass 1 finds 1 at position 2 and moves it before position 1, giving
    ''' 1, 3, 2; pass 2 moves 2 from position 3, giving 1, 2, 3. Moved items are re-added without a
    ''' key unless psKeyPropertyName names a property that holds one.
    ''' </summary>
    Private Sub SortCollection(ByRef col As Collection, ByVal psSortPropertyName As String, ByVal pbAscending As Boolean, Optional ByVal psKeyPropertyName As String = "")

        Dim objItem As Object
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim dateLast As Date
        Dim dateCurrent As Date
        Dim blnInsertLeft As Boolean
        Dim blnHasKey As Boolean

        blnHasKey = (psKeyPropertyName <> "")

        For i = 1 To col.Count - 1
            objItem = col(i)
            ' CallByName reads the property late-bound by name, and its value must convert to
            ' Date.
            dateLast = CallByName(objItem, psSortPropertyName, CallType.Get)
            k = i
            For j = i + 1 To col.Count
                objItem = col(j)
                dateCurrent = CallByName(objItem, psSortPropertyName, CallType.Get)
                If pbAscending Then
                    ' dateLast holds the best value found so far in this pass, not the value at i,
                    ' so k ends on the extreme item.
                    blnInsertLeft = (dateCurrent < dateLast)
                Else
                    blnInsertLeft = (dateCurrent > dateLast)
                End If
                If blnInsertLeft Then
                    dateLast = dateCurrent
                    k = j
                End If
                objItem = Nothing
            Next
            If k <> i Then
                objItem = col(k)
                col.Remove(k)
                If blnHasKey Then
                    Dim strKey As String = CallByName(objItem, psKeyPropertyName, CallType.Get)
                    ' Inserting before position i shifts the items from i onward right by one,
                    ' which keeps the unsorted tail intact.
                    col.Add(objItem, strKey, i)
                Else
                    col.Add(objItem, , i)
                End If
                objItem = Nothing
            End If
            objItem = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Copies element property values into maps already loaded in the console. The source is one
    ''' workbook, or every workbook in strExcelFolder when that is not empty. Each matched element
    ''' with changed or new properties gets load-time actions, which are saved with its map.
    ''' </summary>
    Public Sub ImportProperties(ByVal strExcelFile As String, ByVal blnAllMap As Boolean, ByVal strExcelFolder As String)

        ' Set from the parser. When True, each workbook map is compared only with the loaded map
        ' of the same path; otherwise it is compared with every loaded map.
        Dim mblnExcelFileNamesSpecified As Boolean = False
        Dim xmldataDoc As XmlDocument
        Dim strTempFileName As String = Nothing
        Dim objExcelDataFile As System.IO.FileInfo
        Dim mapToImportFrom As Map
        Dim objConsoleMapElement As ElementBase
        Dim objExcelElement As ElementBase
        Dim mintElementCount As Integer
        Dim objExcelElementProperty As [Property]
        Dim intExcelElementMatchCount As Integer
        Dim objExcelElementMatch As ElementBase
        Dim blnFoundUpdates As Boolean
        Dim colExcelFiles As New Collection
        Dim colConsoleMapsToCheck As Collection
        Dim colListOfSortedFiles As New Collection
        Dim objExcelDataDirectory As System.IO.DirectoryInfo
        Dim objRollback As New clsRollback

        objRollback.InitiateRollbackSession("Import Properties from Excel")

        'Get a list of files to process - either just one... 
        If strExcelFolder = "" Then

            gEventProgress.RaiseDisplayProgressMessage("Loading " & strExcelFile)
            ' In single-file mode the sorted list stays empty, so the copy loop below adds nothing
            ' more.
            colExcelFiles.Add(strExcelFile)

        Else

            'Get list of files in folder
            objExcelDataDirectory = New System.IO.DirectoryInfo(strExcelFolder)
            objExcelDataDirectory.Refresh()

            ' "*.xls*": Windows matches "*.xls" against .xlsx as well; Mono does not.
            For Each objExcelDataFile In objExcelDataDirectory.GetFiles("*.xls*")
                colListOfSortedFiles.Add(objExcelDataFile)
            Next

            ' Files are processed oldest first by UTC last-write time, so when two workbooks queue
            ' a value for the same property, the newer workbook's action is queued last.
            SortCollection(colListOfSortedFiles, "LastWriteTimeUtc", True, "")

        End If

        'Insert the files into our collection
        For Each objExcelDataFile In colListOfSortedFiles
            colExcelFiles.Add(objExcelDataFile.FullName)
        Next

        'Now loop through the list of files
        For Each strExcelFile In colExcelFiles

            ' Mirrors the setup in GenerateFilesFromExcelInDirectory. Because the counter is
            ' lowered at the end of each file, this setup and the reset below run for every file.
            If mlngLevel2 = 0 Then
                mencProcessedFiles = New Encyclopaedia
                If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
                    gfrmMainMDI.ProcessFileChanges = False
                End If
            End If

            mlngLevel2 += 1

            gEventProgress.RaiseDisplayProgressMessage("Parsing " & strExcelFile)

            Dim stmInput As Stream
            ' Nothing means the workbook could not be converted to XML; that case is reported
            ' below instead of loaded.
            stmInput = FileSupport.AsConvertXLS(strExcelFile)

            Dim enc As New Encyclopaedia
            Try
                xmldataDoc = New XmlDocument
                xmldataDoc.PreserveWhitespace = True
                Try

                    If stmInput Is Nothing Then
                        xmldataDoc = Nothing
                        gEventProgress.RaiseAnticipatedExceptionFromString("This Excel file " & strExcelFile & " cannot be processed. Please check that its a valid Excel file.", "")
                    Else
                        gEventProgress.RaiseDisplayProgressMessage("Loading " & strExcelFile & " into ProcessObjects")
                        xmldataDoc.Load(stmInput)
                    End If
                Catch objIO As System.IO.IOException
                    xmldataDoc = Nothing
                    gEventProgress.RaiseAnticipatedExceptionFromString(objIO.Message, "Please close the file and try refreshing Excel files again.")
                End Try

                If Not xmldataDoc Is Nothing Then
                    Dim objXmlNode As XmlNode = xmldataDoc.DocumentElement
                    Try
                        ' Passes False to the helper and True to InitialiseFromExcel. The helper
                        ' also reports whether the workbook names its target map files, which the
                        ' next line reads.
                        Dim objExcelImportHelper As New ExcelImportHelper(objXmlNode, False, strExcelFile)
                        enc = objExcelImportHelper.InitialiseFromExcel(True)
                        mblnExcelFileNamesSpecified = objExcelImportHelper.ExcelFileNamesSpecified
                    Catch objEx As RequiredExcelColumnMissingException
                        enc = Nothing
                        ' A missing required column is reported with its own hint and leaves enc
                        ' Nothing, so this workbook is skipped while later ones are still
                        ' processed.
                        gEventProgress.RaiseUnanticipatedException("Import Properties did not complete due to above error. Please add column or column data and try again.", objEx)
                    Catch objEx As ExcelParseException
                        enc = Nothing
                        gEventProgress.RaiseUnanticipatedException("An Exception occurred when Refreshing Excel Files.", objEx)
                    End Try
                End If
            Finally
                xmldataDoc = Nothing
            End Try

            If Not enc Is Nothing Then

                ' Find total number of elements in all maps
                mintElementCount = 0
                For Each mapToImportFrom In enc
                    ' The progress total is the element count across all workbook maps, one step
                    ' per element.
                    mintElementCount += mapToImportFrom.AllElements.Count
                Next

                gEventProgress.RaiseProgressBegin("Importing Properties", mintElementCount, , True)

                ' Loop over every map in the generated Encyclopaedia
                For Each mapToImportFrom In enc

                    colConsoleMapsToCheck = New Collection

                    If mblnExcelFileNamesSpecified Then
                        ' Just compare this map with the equivalent one in the console
                        Dim mapConsoleMap As Map = gProcessObjects.Maps.Item(mapToImportFrom.FullPathAndFileName)
                        If Not mapConsoleMap Is Nothing Then
                            colConsoleMapsToCheck.Add(mapConsoleMap)
                        End If
                    Else

                        ' Look at every map in the console, and compare with the map from Excel 
                        For Each consoleMapToCheck As Map In gProcessObjects.Maps
                            colConsoleMapsToCheck.Add(consoleMapToCheck)
                        Next

                    End If

                    ' Loop over every console map to check
                    For Each mapConsoleMap As Map In colConsoleMapsToCheck

                        ' Maps pending approval are refused with a message rather than changed.
                        If mapConsoleMap.UndergoingApproval = False Then


                            ' The only thing we can update in Excel are element properties.

                            ' We look for a matching element in the console map, by looking through
                            ' at each shape, including those on other maps.

                            'Do we need to mark this map as changed
                            blnFoundUpdates = False

                            If Not mapConsoleMap Is Nothing Then
                                gEventProgress.RaiseDisplayProgressMessage("Comparing properties for " & mapConsoleMap.FullPathAndFileName)
                                For Each objExcelElement In mapToImportFrom.AllElements
                                    gEventProgress.RaiseProgressIncrement(objExcelElement.Name)

                                    ' Counts the console elements whose reference equals the
                                    ' workbook element's. Only an element with exactly one match
                                    ' is updated, so one with no match or with several (for
                                    ' example two shapes with the same node, style and name) is
                                    ' left untouched.
                                    intExcelElementMatchCount = 0
                                    objExcelElementMatch = Nothing
                                    For Each objConsoleMapElement In mapConsoleMap.AllElements
                                        ' Matching ignores case and surrounding spaces. A workbook carries no Visio page or
                                        ' shape IDs, so both sides are keyed by node, style and name ("Pre13.4").
                                        If objConsoleMapElement.MatchingReference("Pre13.4", Nothing).ToLower.Trim = objExcelElement.MatchingReference("Pre13.4", Nothing).ToLower.Trim Then
                                            intExcelElementMatchCount += 1
                                            objExcelElementMatch = objConsoleMapElement
                                        End If
                                    Next

                                    If intExcelElementMatchCount = 1 Then

                                        For Each objExcelElementProperty In objExcelElement.Properties

                                            ' Each property is checked on its own, and one change
                                            ' is enough to mark the map for saving.
                                            If CheckForChangeOrAddition(objExcelElementProperty, objExcelElementMatch) Then
                                                blnFoundUpdates = True
                                            End If
                                        Next

                                    End If
                                Next
                            Else
                                gEventProgress.RaiseProgressMultiIncrement(mapToImportFrom.FullPathAndFileName & " is not loaded and will not be updated", mapToImportFrom.AllElements.Count)
                            End If

                            If blnFoundUpdates Then
                                gEventProgress.RaiseDisplayProgressMessage("Saving " & mapConsoleMap.FullPathAndFileName)
                                ' Saves the load-time actions queued by CheckForChangeOrAddition
                                ' for this map; a map with no changes is not saved.
                                mapConsoleMap.SaveLoadTimeActions()
                            Else
                                If mapConsoleMap IsNot Nothing Then gEventProgress.RaiseDisplayProgressMessage("No updates needed to " & mapConsoleMap.FullPathAndFileName)
                            End If

                        Else
                            gEventProgress.RaiseAnticipatedExceptionFromString(String.Format("Could not import properties from Excel into the map ""{0}""", mapConsoleMap.FullPathAndFileName), "This map is pending approval and cannot be changed.")
                        End If

                    Next
                Next

                gEventProgress.RaiseProgressEnd("")

            End If

            ' Lowering the counter per file, together with the lines below, turns file-change
            ' processing back on after each workbook.
            mlngLevel2 -= 1

            If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
                gfrmMainMDI.ProcessFileChanges = True
            End If

            mencProcessedFiles = Nothing

        Next

        ' Cancellation is read only here, after every workbook has been processed, and leads to
        ' the rollback session being restored.
        If gEventProgress.Cancelled Then
            objRollback.RestoreRollback()
        End If

        objRollback.TerminateRollbackSession()

        gEventProgress.RaiseProgressEnd("Completed Import from Excel")

    End Sub

    ''' <summary>
    ''' Decides whether one workbook property should be written to the matched console element. If
    ''' it should, the change is logged and a load-time action is queued on the element's map; the
    ''' function returns True exactly when an action was queued.
    ''' </summary>
    Private Function CheckForChangeOrAddition(ByVal objExcelElementProperty As [Property], ByVal objConsoleMapElement As ElementBase) As Boolean

        'Check for change and addition

        'Start with FALSE
        Dim blnFoundUpdates As Boolean = False

        ' A property missing from the console element counts as an addition, whatever its name or
        ' value.
        If objConsoleMapElement.Properties.Contains(objExcelElementProperty.Name) Then

            Dim objConsoleMapElementProperty As [Property] = objConsoleMapElement.Properties(objExcelElementProperty.Name)

            'Step 1: see if there has been a change.
            If objConsoleMapElementProperty.Value <> objExcelElementProperty.Value Then
                'Is this a special excel property such as xAbsoluteOnce or yAbsoluteOnce? If not continue.
                'We dont want to update any properties with this name to avoid losing absoluteonce settings.
                If objExcelElementProperty.Name.ToLower <> "xabsoluteonce" And objExcelElementProperty.Name.ToLower <> "yabsoluteonce" Then
                    ' The per-user registry flag defaults to False. While it is unset or False,
                    ' values that differ only in leading or trailing white space, such as "Owner "
                    ' and "Owner", count as equal and cause no update.
                    If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Import Properties White Space is Significant", False)) = True Then
                        blnFoundUpdates = True
                    Else
                        If objConsoleMapElementProperty.Value.Trim = objExcelElementProperty.Value.Trim Then
                            blnFoundUpdates = False
                        Else
                            blnFoundUpdates = True
                        End If
                    End If
                End If
            End If

        Else

            'This happens when we are adding a new custom property
            blnFoundUpdates = True

        End If

        If blnFoundUpdates = True Then

            Dim newProperty As New clsAddedChangedProperties

            newProperty.strFileName = objConsoleMapElement.ParentMap.FullPathAndFileName
            ' The record keeps the element's default matching reference (both arguments Nothing),
            ' not the "Pre13.4" form used to find the element.
            newProperty.strMatchingReference = objConsoleMapElement.MatchingReference(Nothing, Nothing)
            newProperty.strPropertyName = objExcelElementProperty.Name

            ' The literal "trempty", in any letter case, clears the property to an empty string.
            If objExcelElementProperty.Value.ToLower = "trempty" Then
                newProperty.strNewValue = ""
            Else
                newProperty.strNewValue = objExcelElementProperty.Value
            End If

            mcolAddedChangedProperties.Add(newProperty)

            ' Queued as a string-typed custom property action; nothing is written to the map until
            ' ImportProperties calls SaveLoadTimeActions.
            objConsoleMapElement.ParentMap.AddUpdateCustomPropertyLoadTimeAction(newProperty.strMatchingReference, newProperty.strPropertyName, newProperty.strNewValue, ProcessNavigatorConstants.enumVisioDataTypes.trString)

        End If

        Return blnFoundUpdates

    End Function

#End Region

#Region " Private Helper Functions "

    ''' <summary>
    ''' Snapshot of one activity's external drill-down: its file, page and shape IDs and display
    ''' names, plus the file its hyperlink points to. It is captured so the activity can be found
    ''' again after maps have been loaded and unloaded.
    ''' </summary>
    Private Class ExternalDrillDownItem

        Private mstrSourceFilename As String
        Private mstrSourcePageGUID As String
        Private mstrSourceShapeGUID As String
        Private mstrSourcePageName As String
        Private mstrSourceShapeText As String
        Private mstrTargetFilename As String

        Public Sub New(ByVal objActivity As Activity)

            With objActivity
                ' Lower-cased, like the target path, before both are tested against the
                ' processed-files list.
                mstrSourceFilename = .ParentMap.FullPathAndFileName.ToLower
                mstrSourcePageGUID = .MapPage.GlobalUniqueID
                mstrSourceShapeGUID = .UniqueID
                mstrSourcePageName = .MapPage.Name
                mstrSourceShapeText = .Name

                mstrTargetFilename = .HyperlinkAddress

                If mstrTargetFilename <> "" Then

                    ' A relative hyperlink is resolved against the folder of the map that holds
                    ' the activity and then lower-cased; an empty hyperlink stays empty.
                    If FileSupport.IsRelativePath(mstrTargetFilename) Then
                        mstrTargetFilename = FileSupport.GetFullPathFromRelative(mstrTargetFilename, .ParentMap.Path)
                    End If
                    mstrTargetFilename = mstrTargetFilename.ToLower
                End If
            End With

        End Sub

        Public ReadOnly Property SourceFileName() As String
            Get
                Return mstrSourceFilename
            End Get
        End Property

        Public ReadOnly Property SourcePageUniqueID() As String
            Get
                Return mstrSourcePageGUID
            End Get
        End Property

        Public ReadOnly Property SourceUniqueID() As String
            Get
                Return mstrSourceShapeGUID
            End Get
        End Property

        Public ReadOnly Property SourcePageName() As String
            Get
                Return mstrSourcePageName
            End Get
        End Property

        Public ReadOnly Property SourceName() As String
            Get
                Return mstrSourceShapeText
            End Get
        End Property

        Public ReadOnly Property TargetFileName() As String
            Get
                Return mstrTargetFilename
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Redoes every external drill-down that starts or ends in one of encProcessedFiles. In normal
    ''' run mode it snapshots the set of loaded files first and restores it afterwards. At the end
    ''' it closes Visio if Visio was not running when the method started.
    ''' </summary>
    Private Sub PerformExternalDrillDowns(ByVal encProcessedFiles As Encyclopaedia)

        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            gfrmMainMDI.ProcessFileChanges = False
        End If

        ' Captured before any drill-down can start Visio, so the method can tell afterwards
        ' whether to close it.
        Dim isVisioInitiallyRunning As Boolean = gProcessObjects.IsVisioRunning

        ' First get a list of external drill-downs
        If encProcessedFiles.Count > 0 Then

            ' Take a snapshot of the set of loaded files
            Dim enc As Encyclopaedia = Nothing
            ' The snapshot is taken only in normal run mode; in other modes enc stays Nothing and
            ' no restore is attempted.
            If ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trNormal Then
                enc = gfrmMainMDI.SnapshotLoadedFiles()
            End If

            Dim objActivities As Collection
            Dim colExternalConsoleDrillDowns As New Collection

            Dim objActivity As Activity

            ' Get a list of all external drill-downs
            LoadDocuments()

            For Each objMap As Map In gProcessObjects.Maps
                objActivities = objMap.GetExternalDrilldownActivities

                For Each objActivity In objActivities
                    Dim objEDD As New ExternalDrillDownItem(objActivity)
                    colExternalConsoleDrillDowns.Add(objEDD)
                Next

                objActivities = Nothing
            Next

            Dim colfolderExternalDrillDowns As New Collection

            For Each objEDD As ExternalDrillDownItem In colExternalConsoleDrillDowns
                ' A drill-down is kept when either end is a processed file, so links from
                ' unchanged maps into a regenerated map are redone as well as links out of it.
                If encProcessedFiles.Contains(objEDD.SourceFileName) OrElse encProcessedFiles.Contains(objEDD.TargetFileName) Then
                    colfolderExternalDrillDowns.Add(objEDD)
                End If
            Next


            colExternalConsoleDrillDowns = Nothing

            ' Then perform these external drill-downs
            gEventProgress.RaiseProgressBegin("Performing external drill-downs", colfolderExternalDrillDowns.Count, , True)

            Try

                Dim intDrillDownCounter As Integer = 1
                ' Index loop that stops after the last item or as soon as the user cancels; Or
                ' evaluates both conditions on every test.
                Do Until intDrillDownCounter > colfolderExternalDrillDowns.Count Or gEventProgress.Cancelled

                    Dim objExternalDDItemFolder As ExternalDrillDownItem = colfolderExternalDrillDowns.Item(intDrillDownCounter)

                    ' A failing drill-down is reported and the loop moves on, so the remaining
                    ' ones are still attempted.
                    Try
                        PerformDrillDown(objExternalDDItemFolder)
                    Catch objEx As Exception
                        With objExternalDDItemFolder
                            gEventProgress.RaiseUnanticipatedException("Failure performing external drill-down for '" & .SourceName & "' on '" & .SourcePageName & "' in '" & .SourceFileName & "'", objEx)
                        End With

                    End Try

                    gEventProgress.RaiseProgressIncrement(objExternalDDItemFolder.SourceName)

                    intDrillDownCounter += 1

                Loop

            Finally
                ' Runs even if the loop throws, so the progress display is always ended.
                If gEventProgress.Cancelled Then
                    gEventProgress.RaiseProgressEnd("Perform external drill-downs cancelled by the user")
                Else
                    gEventProgress.RaiseProgressEnd("Finished performing external drill-downs")
                End If
            End Try

            If Not gEventProgress.Cancelled Then
                If ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trNormal Then
                    ' Restore the set of loaded files to the initial condition
                    gfrmMainMDI.RevertLoadStatusToSnapshot(enc)
                End If
            End If

        End If

        ' Visio is left as it was found: it is closed only if it was not running at the start.
        If Not isVisioInitiallyRunning Then
            gProcessObjects.CloseVisio()
        End If

        If ProcessNavigatorSupport.RunMode <> ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive Then
            gfrmMainMDI.ProcessFileChanges = True
        End If

    End Sub

    ''' <summary>
    ''' Opens both maps in Visio scopes, finds the source activity by its page and shape IDs, shows
    ''' its page and runs the drill-down through a new trInterface. The scopes end in the reverse
    ''' order to how they began.
    ''' </summary>
    Private Sub PerformDrillDown(ByVal objExternalDDItem As ExternalDrillDownItem)

        Dim strSourceFileName As String
        Dim strTargetFileName As String
        Dim mapTargetFile As Map
        Dim mapSourceFile As Map
        Dim objSourcePage As MapPage
        Dim objSourceActivity As Activity
        Dim trDD As trInterface

        strTargetFileName = objExternalDDItem.TargetFileName
        strSourceFileName = objExternalDDItem.SourceFileName
        ' The target scope begins first and ends last, so it brackets the source scope.
        gProcessObjects.Maps.BeginVisioScope(strTargetFileName)
        mapTargetFile = gProcessObjects.Maps.Item(strTargetFileName)
        gProcessObjects.Maps.BeginVisioScope(strSourceFileName)
        mapSourceFile = gProcessObjects.Maps.Item(strSourceFileName)

        ' The page and the activity are looked up by the unique IDs stored in the item, not by
        ' their names.
        objSourcePage = mapSourceFile.MapPages(objExternalDDItem.SourcePageUniqueID)

        objSourceActivity = objSourcePage.Activities(objExternalDDItem.SourceUniqueID)

        trDD = New trInterface(gProcessObjects, ProcessNavigatorConstants.enumCallingApplication.trAnalystEdition)
        ' The source page is shown before DrillDown is called on its activity.
        objSourceActivity.MapPage.Show(True)
        trDD.DrillDown(objSourceActivity)
        trDD.Dispose()
        trDD = Nothing

        objSourceActivity = Nothing
        objSourcePage = Nothing
        mapSourceFile = Nothing
        mapTargetFile = Nothing

        gProcessObjects.Maps.EndVisioScope(strSourceFileName, True, False, True)
        gProcessObjects.Maps.EndVisioScope(strTargetFileName, True, False, True)

    End Sub

    ''' <summary>
    ''' Reports whether a file holds Excel XML spreadsheet markup, reading only up to the first
    ''' element. It returns True if that element is in the spreadsheet namespace, or if an
    ''' mso-application instruction before it names Excel.Sheet.
    ''' </summary>
    Private Function IsExcelXMLFile(ByVal strFullPathAndFilename As String) As Boolean

        Dim blnIsExcelXMLFile As Boolean = False
        Dim blnStillProcessing As Boolean = True
        Dim xRead As XmlTextReader = Nothing

        Try

            xRead = New XmlTextReader(strFullPathAndFilename)
            ' With no resolver set, the reader fetches no external resources such as DTDs.
            xRead.XmlResolver = Nothing

            ' Do we matter about the whitespace?
            xRead.WhitespaceHandling = WhitespaceHandling.None

            While blnStillProcessing

                blnStillProcessing = xRead.Read

                If blnStillProcessing Then

                    Select Case xRead.NodeType

                        Case XmlNodeType.Element

                            If xRead.NamespaceURI = "urn:schemas-microsoft-com:office:spreadsheet" Then
                                blnIsExcelXMLFile = True
                                blnStillProcessing = False
                            Else
                                ' Any root element ends the scan, so only the prolog and the root
                                ' element are read, however large the file.
                                blnStillProcessing = False
                            End If

                        Case XmlNodeType.ProcessingInstruction

                            If xRead.Name = "mso-application" Then
                                ' The value must match exactly, quotes included:
                                ' progid="Excel.Sheet".
                                If xRead.Value = "progid=""Excel.Sheet""" Then
                                    blnIsExcelXMLFile = True
                                    blnStillProcessing = False
                                End If
                            End If

                    End Select

                End If

            End While

        Catch objEx As UnauthorizedAccessException
            gEventProgress.RaiseAnticipatedExceptionFromString(objEx.Message, "Please check that you have sufficient permissions to access this file and try again.")
            ' Access errors are reported and then rethrown to the caller; I/O errors below are
            ' only reported, and the function returns False.
            Throw
        Catch objIO As System.IO.IOException
            gEventProgress.RaiseAnticipatedExceptionFromString(objIO.Message, "Please close the file and try refreshing Excel files again.")
        Finally
            If Not xRead Is Nothing Then

                ' Closes the reader whether the scan ended normally or with an exception.
                If Not xRead.ReadState = ReadState.Closed Then
                    xRead.Close()
                End If

                xRead = Nothing

            End If
        End Try

        Return blnIsExcelXMLFile

    End Function

#End Region

End Class
