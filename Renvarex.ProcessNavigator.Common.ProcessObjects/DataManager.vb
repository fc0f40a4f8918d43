' Keeps a spreadsheet workbook and the element properties of loaded process maps in step. Each
' managed element type has its own worksheet plus a hidden copy of that sheet as it stood after
' the previous run. A run reads the Settings sheet into the public file and filter properties,
' makes sure every managed type has its sheet pair and property columns, loads the chosen map
' files into gProcessModel, and then hands each included element to a DMManagedInstance. That
' instance compares the map value, the current cell and the snapshot cell to decide which side to
' update. Changes bound for maps are queued as load-time actions and saved per map; afterwards
' rows for vanished or excluded elements are deleted, the snapshot sheets are replaced by copies
' of the current sheets and the workbook is saved, so settings must be read before columns,
' columns before rows, and the snapshot taken only after every row is done.
Option Explicit On
Imports System.IO
Imports System.Collections.ObjectModel
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Aspose.Cells

Public Class DataManager
#Region "Variables relating to data manager as a reference Excel file"
    ''' <summary>
    ''' Path of the workbook opened and saved by Synchronise. The constructor taking a path sets
    ''' this field directly, whereas assigning FullPathAndFileName also discards the loaded
    ''' workbook, the managed objects and the file lists.
    ''' </summary>
    Private mstrFullPathAndFileName As String
    ''' <summary>
    ''' Only the value shapeid, in any letter case, turns on the shape-ID search in GetMatchingCell;
    ''' this default lower-cases to text,shapeid and so leaves that search off.
    ''' </summary>
    Private mstrMatchingMethod As String = "Text,ShapeID"
    Private mDirectionOverride As enumDMSyncDirection = enumDMSyncDirection.trNotSet
    ''' <summary>
    ''' One entry per element type name, each holding its managed properties and its current and
    ''' last-sync worksheets. Lookups build a new DMManagedObject from a name and pass it to
    ''' Contains and IndexOf.
    ''' </summary>
    Private colManagedObjects As New Collection(Of DMManagedObject)
    ''' <summary>
    ''' Every instance built by SynchroniseRow during a run is added here; the list is emptied when
    ''' FullPathAndFileName is assigned.
    ''' </summary>
    Private colManagedInstances As New Collection(Of DMManagedInstance)

    ''' <summary>
    ''' Stays Nothing until Synchronise opens the file, or until Create or Edit builds it;
    ''' Synchronise reads from disk only while it is still Nothing.
    ''' </summary>
    Private mobjDataManagerWorkbook As Workbook
    ''' <summary>
    ''' Filled by SettingsRead, or taken from DirectionOverride when that is set, and copied into
    ''' each DMManagedInstance before it synchronises.
    ''' </summary>
    Public SyncDirection As enumDMSyncDirection
    Public SyncConflict As enumDMSyncConflict

    ''' <summary>
    ''' Ties one map element to its row in the current sheet and its row in the last-sync sheet of
    ''' its element type. Row numbers are zero-based and row 0 holds the headings, so 0 in either
    ''' row field means no matching row was found.
    ''' </summary>
    Private Class DMManagedInstance
        Public objManagedObject As DMManagedObject
        Public m_iCurrentRow As Integer
        Public m_iLastSyncRow As Integer
        Public objCurrentWorksheet As Worksheet
        Public objLastSyncWorksheet As Worksheet
        ''' <summary>
        ''' The map element whose name and properties are compared with the sheet, and which is
        ''' renamed when the text property is taken from the sheet.
        ''' </summary>
        Public m_objElement As ElementBase
        Public SyncConflict As enumDMSyncConflict
        Public SyncDirection As enumDMSyncDirection
        ''' <summary>
        ''' Set only in the neither-wins conflict branch, together with objConflictingProperty,
        ''' which ends up holding the last property that conflicted.
        ''' </summary>
        Public ConflictFlag As Boolean
        Public objConflictingProperty As DMManagedProperty
        Private objSyncCell As Cell
        ''' <summary>
        ''' Column read and written for a property named text in place of that property's own
        ''' column; SynchroniseRow sets it from AlternateTextColumnName unless that name is text.
        ''' </summary>
        Public AlternateTextColumnNumber As Integer

        Public Sub New()

            m_iCurrentRow = 0
            m_iLastSyncRow = 0
            ConflictFlag = False
            AlternateTextColumnNumber = 0 'Default is to use ElementBase.Name
        End Sub

        ''' <summary>
        ''' Runs a three-way comparison per managed property between the map value, the cell in the
        ''' current sheet and the cell in the last-sync sheet. If the map value equals the current
        ''' cell nothing happens; if the current cell still equals the snapshot only the map
        ''' changed; if the snapshot equals the map value only the sheet changed; otherwise both
        ''' changed and SyncConflict decides. With the map at C, the cell at B and the snapshot at
        ''' B, a bidirectional run writes C into the sheet; with the map at B, the cell at C and the
        ''' snapshot at B, it queues C for the map.
        ''' </summary>
        Public Function Synchronise() As Boolean
            ' Returns True if a new row has been added, else returns false
            Synchronise = False
            ' An element with no row in the current sheet gets a new row filled from the map.
            ' m_iCurrentRow stays 0 afterwards, so the comparison below is skipped for it in this
            ' run and the True result only tells SynchroniseRow to re-sort the sheet.
            If m_iCurrentRow = 0 Then
                Try
                    AddNewRowToSpreadsheet()
                    Synchronise = True

                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("Failure Adding new object to Data Manager", ex)
                End Try
            End If

            If m_iCurrentRow <> 0 And m_iLastSyncRow = 0 Then
            End If

            ' The comparison needs a row in both sheets; an element that has a current row but no
            ' snapshot row is not updated in either direction in this run.
            If m_iCurrentRow <> 0 And m_iLastSyncRow <> 0 Then
                ' First identify if a row has actually changed
                For Each objManagedProperty In objManagedObject.ManagedProperties
                    ' Starts True so that a comparison that throws counts as a difference and the
                    ' property goes on to the last-sync test.
                    Dim bolChanged As Boolean = True
                    Dim objValue As String
                    Dim iColumnNumber As Integer = objManagedProperty.CurrentColumnNumber
                    Dim iLastSyncColumnNumber As Integer = objManagedProperty.LastSyncColumnNumber
                    ' The text property is taken from the element's name rather than its property
                    ' list, and both sheets are read at the alternate text column.
                    If objManagedProperty.Name.ToLower = "text" Then
                        objValue = m_objElement.Name
                        iColumnNumber = Me.AlternateTextColumnNumber
                        iLastSyncColumnNumber = Me.AlternateTextColumnNumber
                    Else
                        objValue = m_objElement.Properties(objManagedProperty.Name).Value
                    End If
                    Try
                        ' Compares the cell's value with the string from the map; any exception
                        ' while reading is swallowed and leaves bolChanged True.
                        If objCurrentWorksheet.Cells(m_iCurrentRow, iColumnNumber).Value = objValue Then
                            bolChanged = False
                        End If
                    Catch ex As Exception
                    End Try
                    If bolChanged Then ' the current Visio value is different to the current Excel value
                        'Determine if changed since last Visio Updated
                        Dim bolChangedSinceLastSync As Boolean = True
                        Try
                            ' The current cell equal to the snapshot cell means the sheet has not
                            ' been edited since the previous run, so the difference must have come
                            ' from the map.
                            If objCurrentWorksheet.Cells(m_iCurrentRow, iColumnNumber).Value = objLastSyncWorksheet.Cells(m_iLastSyncRow, iLastSyncColumnNumber).Value Then
                                bolChangedSinceLastSync = False
                            End If
                        Catch ex As Exception
                        End Try
                        If Not bolChangedSinceLastSync Then
                            ' Map-side change: to-sheet and bidirectional runs write the map value
                            ' into the sheet, while a to-map-only run writes the unchanged sheet
                            ' value back to the map, undoing the map edit.
                            Select Case SyncDirection
                                Case enumDMSyncDirection.trToExcelOnly, enumDMSyncDirection.trBiDirectional
                                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Updating " & objManagedProperty.Name & " on row " & CStr(m_iCurrentRow))
                                    UpdateCell(objManagedProperty, objCurrentWorksheet.Cells(m_iCurrentRow, objManagedProperty.CurrentColumnNumber))
                                Case enumDMSyncDirection.trToVisioOnly
                                    UpdateVisioCell(objManagedProperty, objCurrentWorksheet)
                            End Select
                        Else
                            ' Despite the name, this tests whether the snapshot cell equals the
                            ' map value; equal means the map has not moved since the last run and
                            ' only the sheet was edited.
                            Dim bolExcelChanged As Boolean = True
                            Try
                                If objLastSyncWorksheet.Cells(m_iLastSyncRow, objManagedProperty.LastSyncColumnNumber).Value = objValue Then
                                    bolExcelChanged = False
                                End If

                            Catch ex As Exception
                            End Try
                            If Not bolExcelChanged Then ' Visio changed since Last Sync, but excel not
                                ' Sheet-only change: to-map and bidirectional runs queue the sheet
                                ' value for the map, while a to-sheet-only run overwrites the edit
                                ' with the map value.
                                Select Case SyncDirection
                                    Case enumDMSyncDirection.trToExcelOnly
                                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Updating " & objManagedProperty.Name & " to  on row " & CStr(m_iCurrentRow))
                                        UpdateCell(objManagedProperty, objCurrentWorksheet.Cells(m_iCurrentRow, objManagedProperty.CurrentColumnNumber))
                                    Case enumDMSyncDirection.trToVisioOnly, enumDMSyncDirection.trBiDirectional
                                        UpdateVisioCell(objManagedProperty, objCurrentWorksheet)
                                End Select
                            Else ' Excel cell and Visio cell have both changed since last sync - A Sync Conflict!
                                ' Both sides differ from the snapshot. One-way runs simply follow
                                ' their direction; only a bidirectional run consults SyncConflict.
                                Select Case SyncDirection
                                    Case enumDMSyncDirection.trToExcelOnly
                                        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Updating " & objManagedProperty.Name & " to  on row " & CStr(m_iCurrentRow))
                                        UpdateCell(objManagedProperty, objCurrentWorksheet.Cells(m_iCurrentRow, objManagedProperty.CurrentColumnNumber))
                                    Case enumDMSyncDirection.trToVisioOnly
                                        UpdateVisioCell(objManagedProperty, objCurrentWorksheet)
                                    Case enumDMSyncDirection.trBiDirectional
                                        Select Case SyncConflict
                                            Case enumDMSyncConflict.trExcelWins
                                                UpdateVisioCell(objManagedProperty, objCurrentWorksheet)
                                            Case enumDMSyncConflict.trVisioWins
                                                gProcessModel.EventProgress.RaiseDisplayProgressMessage("Updating " & objManagedProperty.Name & " to  on row " & CStr(m_iCurrentRow))
                                                UpdateCell(objManagedProperty, objCurrentWorksheet.Cells(m_iCurrentRow, objManagedProperty.CurrentColumnNumber))
                                            ' Nothing is written and the conflict is reported.
                                            ' Because CreateSyncSheets later copies the current
                                            ' sheet over the snapshot, the next run finds this
                                            ' cell equal to its snapshot, treats the map as the
                                            ' changed side and, in a bidirectional run, writes the
                                            ' map value into the sheet.
                                            Case enumDMSyncConflict.trNeitherWinsAndReport
                                                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Sync Conflict " & m_objElement.Name & " has a Sync conflict in property " & objManagedProperty.Name & " in Worksheet " & objCurrentWorksheet.Name & " on Row " & CStr(m_iCurrentRow) & " and has not been updated.", "Sync Conflict")
                                                ConflictFlag = True
                                                objConflictingProperty = objManagedProperty

                                            Case Else
                                                'logical error
                                        End Select
                                    Case Else
                                        'logical error
                                End Select

                            End If

                        End If
                    End If
                Next
            End If
        End Function


        ''' <summary>
        ''' Inserts the new row at index 1, directly under the headings, so every existing data row
        ''' moves down one. Columns 0 to 2 take the matching reference, page name and rank, and each
        ''' managed property is then written through UpdateCell at the column
        ''' IdentifyPropertyColumns found for it.
        ''' </summary>
        Private Sub AddNewRowToSpreadsheet()
            Dim objWorkSheet As Worksheet
            objWorkSheet = objCurrentWorksheet
            Dim iNewRow As Integer = 1
            objWorkSheet.Cells.InsertRow(1) ' Insert a new row below the header row - otherwise the AutoFilter is lost
            objWorkSheet.Cells(iNewRow, 0).PutValue(m_objElement.MatchingReference)
            objWorkSheet.Cells(iNewRow, 1).PutValue(m_objElement.MapPage.Name)
            ' Column 2 is headed AutoNumber; SynchroniseRows sorts on it when any row was added,
            ' since insertion at the top leaves new rows out of order.
            objWorkSheet.Cells(iNewRow, 2).PutValue(m_objElement.MultiMapRank)
            Dim iColumn = 3
            For Each objMP In objManagedObject.ManagedProperties
                UpdateCell(objMP, objWorkSheet.Cells(iNewRow, objMP.CurrentColumnNumber))
            Next

            objWorkSheet = Nothing
        End Sub

        ''' <summary>
        ''' Does not change the map directly: it queues a load-time action on the element's parent
        ''' map, which SynchroniseRows applies through SaveLoadTimeActions once all elements of that
        ''' map are done. Date properties are parsed with CDate; a value that cannot be parsed is
        ''' reported and nothing is queued for it.
        ''' </summary>
        Private Sub UpdateVisioCell(objManagedProperty As DMManagedProperty, objCurrentWorksheet As Worksheet)
            Dim iColumnNumber As Integer = objManagedProperty.CurrentColumnNumber
            If objManagedProperty.Name.ToLower = "text" Then
                iColumnNumber = Me.AlternateTextColumnNumber
            End If
            gProcessModel.EventProgress.RaiseDisplayProgressMessage("Updating " & objManagedProperty.Name & " for Shape " & m_objElement.Name & " to " & CStr(objCurrentWorksheet.Cells(m_iCurrentRow, iColumnNumber).Value))
            If objManagedProperty.VisioPropertyType = enumVisioDataTypes.trDate Then
                Dim strStringValue As String = objCurrentWorksheet.Cells(m_iCurrentRow, objManagedProperty.CurrentColumnNumber).StringValue
                Try
                    ' CDate follows the current culture's date rules, so the same cell text can
                    ' parse differently under different regional settings.
                    Dim objDate As Date = CDate(strStringValue)
                    ' The date is passed on in year-month-day form whatever format the cell text
                    ' used.
                    m_objElement.ParentMap.AddUpdateCustomPropertyLoadTimeAction(m_objElement.MatchingReference, objManagedProperty.Name, objDate.ToString("yyyy-MM-dd"), objManagedProperty.VisioPropertyType)
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Unable to synchronise cell " & objCurrentWorksheet.Cells(m_iCurrentRow, objManagedProperty.CurrentColumnNumber).Name & " on worksheet " & objCurrentWorksheet.Name, "Not a Date Value")
                End Try
            Else
                m_objElement.ParentMap.AddUpdateCustomPropertyLoadTimeAction(m_objElement.MatchingReference, objManagedProperty.Name, CStr(objCurrentWorksheet.Cells(m_iCurrentRow, iColumnNumber).Value), objManagedProperty.VisioPropertyType)
            End If
            ' After a name change from the sheet, the matching reference in column 0 is rebuilt
            ' from the new name and written back, and the element is renamed, so that later
            ' matching and comparisons use the new name.
            If objManagedProperty.Name.ToLower = "text" Then
                ' Try again as it might have been improved Matching Reference Load Time Action not updated
                Dim strOriginalMatchingReference As String = objCurrentWorksheet.Cells(m_iCurrentRow, 0).Value
                Dim strMatchingReference As String
                Dim strNewName As String = objCurrentWorksheet.Cells(m_iCurrentRow, AlternateTextColumnNumber).Value
                strMatchingReference = m_objElement.MatchingReference(, strNewName) ' Deliberately using problematic object to make sure routine handles it correctly
                objCurrentWorksheet.Cells(m_iCurrentRow, 0).PutValue(strMatchingReference)
                m_objElement.Name = objCurrentWorksheet.Cells(m_iCurrentRow, Me.AlternateTextColumnNumber).Value
            End If
        End Sub

        ''' <summary>
        ''' Writes the element's current value into the given cell, and an empty value clears the
        ''' cell's contents instead of writing an empty string. Boolean, currency and number
        ''' properties are converted with CBool or CDbl so the cell holds a real value of that type,
        ''' and the latter two also get a number format; anything else is written as it stands. A
        ''' failed conversion is reported with the cell's address and the cell is not written.
        ''' </summary>
        Private Sub UpdateCell(objManagedProperty As DMManagedProperty, objCell As Cell)
            Dim objValue As Object
            If objManagedProperty.Name.ToLower = "text" Then
                objValue = m_objElement.Name
            Else
                objValue = m_objElement.Properties(objManagedProperty.Name).Value
            End If
            With objCell
                If objValue.Length > 0 Then
                    Dim objStyle As Aspose.Cells.Style = objCell.GetStyle
                    Try
                        'Do the conditions below as otherwise the default horizontal alignment coming from Visio text sets numbers to left alignment.
                        Select Case objManagedProperty.PropertyVisioType
                            Case enumVisioDataTypes.trBool
                                .PutValue(CBool(objValue))
                            Case enumVisioDataTypes.trCurrency
                                .PutValue(CDbl(objValue))
                                objStyle.Number = 5
                            Case enumVisioDataTypes.trNumber
                                .PutValue(CDbl(objValue))
                                objStyle.Number = 1
                            Case Else
                                ' For the text property in a row whose column 0 already holds a
                                ' value, the matching reference is rebuilt from the lower-cased
                                ' name and written back, keeping column 0 in line with the name
                                ' about to be written.
                                If objManagedProperty.Name.ToLower = "text" And objCell.Worksheet.Cells(objCell.Row, 0).Value IsNot Nothing Then
                                    Dim strOriginalMatchingReference As String = objCell.Value
                                    Dim strMatchingReference As String = m_objElement.MatchingReference(, CStr(objValue).ToLower)
                                    objCell.Worksheet.Cells(objCell.Row, 0).PutValue(strMatchingReference)
                                End If
                                .PutValue(objValue)
                        End Select

                        ' Applied after PutValue so the number format chosen above sticks; for
                        ' boolean and other values the style read at the start is written back
                        ' unchanged.
                        objCell.SetStyle(objStyle)
                    Catch ex As Exception
                        Dim strCell As String = ""

                        strCell = "Cell " & objCell.Name & " on worksheet " & objCell.Worksheet.Name

                        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Failure to convert '" & m_objElement.Properties(objManagedProperty.Name).Value & "' to data type '" & objManagedProperty.PropertyType & "'. This cell has not been synchronised.", strCell)
                    End Try
                Else
                    objCell.Worksheet.Cells.ClearContents(objCell.Row, objCell.Column, objCell.Row, objCell.Column)
                End If
            End With

        End Sub

    End Class
#End Region

    ''' <summary>
    ''' Workbook that Create starts from; Nothing or an empty string gives a blank workbook.
    ''' SettingsRead and SettingsWrite keep it in the Base File row.
    ''' </summary>
    Public Property BaseFile As String
    ''' <summary>
    ''' Full paths under ProcessNavigatorSupport.MultiMapRoot, rebuilt by SettingsRead from the
    ''' Files rows.
    ''' </summary>
    Public Property ChosenFiles As Collection(Of String)
    ''' <summary>
    ''' Folders whose matching map files are all loaded; they are not searched recursively.
    ''' </summary>
    Public Property ChosenFolders As Collection(Of String)
    ''' <summary>
    ''' 0 means all levels, 1 seabed only and 2 only the levels in ChosenLevels, as tested in
    ''' ShapeMeetsIncludeConditions.
    ''' </summary>
    Public Property LevelScope As Integer
    Public Property ChosenLevels As Collection(Of Integer)
    Public Property EndToEndOnly As Boolean
    Public Property InternalOnly As Boolean
    Public Property ExternalOnly As Boolean
    ''' <summary>
    ''' An element passes this filter when it has at least one of these properties; an empty list
    ''' applies no filter.
    ''' </summary>
    Public Property SpecificProperties As Collection(Of String)

    ''' <summary>
    ''' Assigning a path discards the managed objects and instances, the loaded workbook and the
    ''' file lists, so the next Synchronise reopens the workbook and rebuilds them from its Settings
    ''' sheet. SynchroniseAllFilesInFolder uses this to reuse one instance for many files.
    ''' </summary>
    Public Property FullPathAndFileName As String
        Get
            Return mstrFullPathAndFileName
        End Get
        Set(value As String)
            colManagedObjects.Clear()
            colManagedInstances.Clear()
            mobjDataManagerWorkbook = Nothing
            BaseFile = Nothing
            ChosenFiles.Clear()
            ChosenFolders.Clear()
            ChosenProperties.Clear()
            mstrFullPathAndFileName = value
        End Set
    End Property

    ''' <summary>
    ''' With the default text, SynchroniseRow looks up no alternate column and instances keep column
    ''' 0 for the text property; any other name is looked up, and appended as a heading if absent,
    ''' in each type's current sheet.
    ''' </summary>
    Public Property AlternateTextColumnName As String
    Public Property MatchingMethod As String
        Get
            Return mstrMatchingMethod
        End Get
        Set(value As String)
            ' Values other than text, shapeid or text,shapeid in any case are ignored and the
            ' previous method is kept.
            Select Case value.ToLower
                Case "text", "shapeid", "text,shapeid"
                    mstrMatchingMethod = value
            End Select
        End Set
    End Property

    'Private Methods
    'Simple Methods


    Public Sub AddObject(strName As String, colProperties As Collection)

        ' Registers an element type with no properties when no entry of that name exists yet.
        Dim objDMMO As New DMManagedObject(strName)
        If Not colManagedObjects.Contains(objDMMO) Then
            colManagedObjects.Add(objDMMO)
        End If
    End Sub

    Public Sub AddObject(strCombinedNameAndProperty As String, bolDelete As Boolean)
        ' Parses a settings entry of the form Object:Property:Type; Task:Owner:String yields
        ' object Task, property Owner and type String, and Task:Owner yields type Type Not
        ' Specified. A missing object or property part is caught and leaves that variable Nothing.
        Dim strObjectName As String, strPropertyName As String, strPropertyType As String
        Try
            strObjectName = strCombinedNameAndProperty.Split(":")(0)
        Catch ex As Exception
        End Try
        Try
            strPropertyName = strCombinedNameAndProperty.Split(":")(1)
        Catch ex As Exception
        End Try
        Try
            strPropertyType = strCombinedNameAndProperty.Split(":")(2)
        Catch ex As Exception
            strPropertyType = "Type Not Specified"
        End Try
        Dim objDMMO As New DMManagedObject(strObjectName)
        If Not colManagedObjects.Contains(objDMMO) Then
            colManagedObjects.Add(objDMMO)
        End If
        ' IndexOf returns the entry already stored, so the property is added to that object rather
        ' than to the temporary one built above.
        colManagedObjects(colManagedObjects.IndexOf(objDMMO)).AddProperty(strPropertyName, strPropertyType, bolDelete)
    End Sub

    ''' <summary>
    ''' Removes the managed objects themselves, not only their properties, so the next settings read
    ''' or AddObject call starts from an empty list.
    ''' </summary>
    Public Sub ClearProperties()
        colManagedObjects.Clear()

    End Sub

    'Complex Methods
    Public Function Synchronise() As Boolean
        ' Returns True only when the workbook was saved. Each stage sets bolOK False on failure so
        ' later stages are skipped, and failures are reported through EventProgress rather than
        ' thrown.
        Synchronise = False

        Try

            Dim bolOK As Boolean = True
            ' Create builds the workbook beforehand, so only a run started on an existing file
            ' reads it from disk here.
            If mobjDataManagerWorkbook Is Nothing Then
                Try
                    mobjDataManagerWorkbook = New Workbook(mstrFullPathAndFileName)
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Cannot access " & mstrFullPathAndFileName, "Check the file can be edited in Excel and is not locked by another process during the synchronise.")
                    bolOK = False
                End Try

            End If

            If bolOK Then
                Try
                    ' Reads the file list, managed properties, filters, sync direction and
                    ' conflict rule; a missing or unreadable Settings sheet stops the run.
                    SettingsRead()

                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Failure reading the Settings sheet in " & mstrFullPathAndFileName & ". Is it a Data Manager? If so please re-create the Data Manager", "Corrupt or Missing Settings Sheet")
                    bolOK = False
                End Try
            End If
            If bolOK Then
                ' Sets each managed object's worksheets and property column numbers, which
                ' SynchroniseRow and DMManagedInstance read, so it has to come before
                ' SynchroniseRows.
                CreateMissingWorksheetsAndColumns()
                'Need to know if the gModelProcess.Maps collection is empty before ever loading it.
                Dim iMapCount As Integer = gProcessModel.Maps.Count
                gProcessModel.EventProgress.RaiseProgressBegin("Load Synchronise Files", ChosenFiles.Count + ChosenFolders.Count, MessageStatus.trLow, True)
                Try
                    LoadFiles() ' The content of the Visio files are synchronised in this method - hopefully!
                    gProcessModel.EventProgress.RaiseProgressEnd("Completed File Load", MessageStatus.trLow)
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseProgressEnd("Failure to Load all Files", MessageStatus.trLow)
                    bolOK = False
                End Try
                If bolOK Then
                    ' Safety Checks
                    If Me.SyncDirection <> enumDMSyncDirection.trToExcelOnly Then
                        ' Runs that may write to maps stop if any loaded map is undergoing
                        ' approval; the list of such maps is reported and nothing is synchronised
                        ' or saved. A to-sheet-only run skips this check.
                        Dim colPendingApprovalMapNames As New Collection(Of String)
                        For Each objMap As Map In gProcessModel.Maps
                            If objMap.UndergoingApproval Then
                                colPendingApprovalMapNames.Add(objMap.FullPathAndFileName)
                                bolOK = False
                            End If
                        Next
                        If Not bolOK Then
                            Dim objStrBld As New Text.StringBuilder
                            With objStrBld
                                .AppendLine("One or more maps are pending approval and cannot be changed. No maps in the data manager file have been synchronised. If you were creating a new data manager, it will not have been created.")
                                .AppendLine("The maps pending approval are:-")
                                For Each strMapFullName As String In colPendingApprovalMapNames
                                    .AppendLine(strMapFullName)
                                Next
                            End With
                            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString(String.Format("Could not synchronise the data manager ""{0}""", FullPathAndFileName), objStrBld.ToString)
                        End If
                    End If
                    If bolOK Then
                        ' The progress total is the element count of the whole model;
                        ' SynchroniseRows raises one increment per element whether or not it is
                        ' included.
                        gProcessModel.EventProgress.RaiseProgressBegin("Synchronise", gProcessModel.AllElements.Count, MessageStatus.trLow, True)
                        SynchroniseRows()
                        gProcessModel.EventProgress.RaiseProgressEnd("Completed Synchronise", MessageStatus.trLow)
                        ' The snapshot is taken only after all rows are synchronised and deleted,
                        ' so the next run compares against the sheets exactly as saved now.
                        CreateSyncSheets()

                        mobjDataManagerWorkbook.Worksheets(mstrSettingsSheetName).IsVisible = False
                        DeleteUnselectedColumns()
                        Try
                            ' A to-map-only override leaves the workbook unsaved and the result
                            ' False, so the snapshot on disk stays as it was and the next run
                            ' compares against that older snapshot.
                            If DirectionOverride <> enumDMSyncDirection.trToVisioOnly Then
                                mobjDataManagerWorkbook.Save(mstrFullPathAndFileName)
                                Synchronise = True
                            End If

                        Catch ex As Exception
                            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Cannot save " & mstrFullPathAndFileName, "Check the file can be edited in Excel and is not locked by another process during the synchronise.")
                            bolOK = False
                        End Try


                    End If
                    ' When the model held no maps beforehand, every map loaded for this run is
                    ' removed again; a model that already held maps keeps whatever LoadFiles left
                    ' in it.
                    If iMapCount = 0 Then
                        For Each objMap As Map In gProcessModel.Maps
                            gProcessModel.Maps.Delete(objMap.FullPathAndFileName)
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Unanticipated Exception in Data Manager", ex)
        End Try
    End Function

    Public Sub DeleteUnselectedColumns()
        For Each objDMManagedObject In colManagedObjects
            objDMManagedObject.DeleteUnselectedColumns()
        Next
    End Sub

    ''' <summary>
    ''' Builds one de-duplicated list of map paths from the chosen files and the matching files
    ''' directly inside each chosen folder, trims gProcessModel.Maps to that list, then loads each
    ''' path. A file that cannot be loaded is reported and the exception rethrown, which Synchronise
    ''' turns into a stopped run.
    ''' </summary>
    Private Sub LoadFiles()


        Dim strVDX As String = ""
        Dim colChosenLoadFiles As New Collection(Of String)
        For Each strChosenFile In ChosenFiles
            If Not colChosenLoadFiles.Contains(strChosenFile) Then
                colChosenLoadFiles.Add(strChosenFile)
            End If
        Next
        ' With a registered Visio version of 15 or higher the pattern is *.vsd?, and since Like's
        ' ? stands for exactly one character it matches names ending in .vsdx or .vsdm but not
        ' .vsd. Lower versions match only .vdx files.
        If Not CInt(VisioSupport.GetRegisteredVisioVersion) < 15 Then
            strVDX = "*.vsd?"
        Else
            strVDX = "*.vdx"
        End If


        ' Folders are not searched recursively. A folder that cannot be read is reported and
        ' stops the load, as an unreadable file does. The pattern matches in any letter case, as on Windows.
        For Each strChosenFolder In ChosenFolders
            Try
                Dim objChosenFolderAsDirInfo As New DirectoryInfo(strChosenFolder)
                For Each objFileInfo In objChosenFolderAsDirInfo.GetFiles().Where(Function(fi) fi.Name.ToLower Like strVDX)
                    If Not colChosenLoadFiles.Contains(objFileInfo.FullName) Then
                        colChosenLoadFiles.Add(objFileInfo.FullName)
                    End If
                Next
            Catch ex As Exception
                ' A map file that the folder tree lists among the folders (a .vsdx beside .vsdm
                ' maps) is not a folder and adds nothing here.
                If Not File.Exists(strChosenFolder) Then
                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString($"Cannot synchronise {strChosenFolder}", "Does the folder exist? If so check it can be read during the synchronise.")
                    Throw
                End If
            End Try
        Next

        ' Maps already in the model but not chosen are deleted so that SynchroniseRows, which
        ' walks every map in gProcessModel.Maps, sees only the chosen ones.
        For Each objMap As Map In gProcessModel.Maps
            If Not colChosenLoadFiles.Contains(objMap.FullPathAndFileName) Then
                gProcessModel.Maps.Delete(objMap.FullPathAndFileName)
            End If

        Next
        For Each strFullPathAndFileName In colChosenLoadFiles
            Try
                gProcessModel.ProcessObjectsLoadVDX(strFullPathAndFileName)
            Catch ex As Exception
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString($"Cannot synchronise {strFullPathAndFileName}", "Does the file exist? If so check the file can be edited in Visio and is not locked by another process during the synchronise.")
                Throw ex
            End Try


            ' One increment per loaded file, against the total set in Synchronise.
            gProcessModel.EventProgress.RaiseProgressIncrement(strFullPathAndFileName)
        Next
    End Sub

    ''' <summary>
    ''' Walks every element on every page of every loaded map, synchronising the ones that pass the
    ''' include filters, and saves each map's queued load-time actions once all of its elements are
    ''' done. It then deletes rows for elements that are gone or excluded, auto-fits each sheet and
    ''' re-sorts sheets that gained rows.
    ''' </summary>
    Private Sub SynchroniseRows()
        Dim colE2EDeliverablesCache As Collection

        'caching
        Dim colMaps As New Collection(Of Map)
        ' Taken once, before any map is saved; ShapeMeetsIncludeConditions checks an element's
        ' GlobalUniqueID against it for the end-to-end filter.
        colE2EDeliverablesCache = gProcessModel.Maps.E2ESourceDeliverables

        'Priming the cache moved as each map gets saved after Load Time Actions are performed, and this may affect the Global ID of the element

        For Each objMap As Map In gProcessModel.Maps
            ' The element walk below runs over this copy of the map list rather than over
            ' gProcessModel.Maps.
            colMaps.Add(objMap)
        Next

        For Each objMap As Map In colMaps
            For Each objMapPage As MapPage In objMap.MapPages
                For Each objElement In objMapPage.AllElements
                    If ShapeMeetsIncludeConditions(objElement, colE2EDeliverablesCache) Then SynchroniseRow(objElement)
                    gProcessModel.EventProgress.RaiseProgressIncrement(objElement.Name)
                Next
            Next
            objMap.SaveLoadTimeActions()
        Next


        'Delete all rows that are in the spreadsheet, that are not in gProcessModel.Shapes
        DeleteRows(colE2EDeliverablesCache)
        For Each objManagedObject As DMManagedObject In colManagedObjects
            ' Auto-fits by the contents of rows 0 to 30 over columns 1 to the property count plus
            ' 4; with three properties that is columns 1 to 7, leaving the hidden column 0 alone.
            objManagedObject.CurrentWorksheet.AutoFitColumns(0, 1, 30, objManagedObject.ManagedProperties.Count + 4)
            If objManagedObject.NewRowAdded Then
                ' New rows are inserted at the top, so the sheet is sorted ascending on column 2,
                ' the AutoNumber column holding each element's rank.
                objManagedObject.CurrentWorksheet.AutoFilter.Sorter.Order1 = SortOrder.Ascending
                objManagedObject.CurrentWorksheet.AutoFilter.Sorter.Key1 = 2
                objManagedObject.CurrentWorksheet.AutoFilter.Sorter.Sort()
            End If
        Next
    End Sub

    ''' <summary>
    ''' The element's type string selects the managed object, and elements of a type with no managed
    ''' object get no row. The instance learns its row in each sheet, the alternate text column and
    ''' the run's direction and conflict rule before its Synchronise is called; any exception is
    ''' reported without stopping the other elements.
    ''' </summary>
    Private Sub SynchroniseRow(objElement As ElementBase)
        Dim objDMManagedInstance As DMManagedInstance
        Dim objWorkSheet As Worksheet
        Dim objMatchingCell As Cell
        Try
            Dim strElementName As String = objElement.ElementTypeString
            Dim objDMManagedObject As New DMManagedObject(strElementName)
            If colManagedObjects.Contains(objDMManagedObject) Then
                objDMManagedObject = colManagedObjects(colManagedObjects.IndexOf(objDMManagedObject))
                objWorkSheet = objDMManagedObject.CurrentWorksheet

                objDMManagedInstance = New DMManagedInstance
                If AlternateTextColumnName.ToLower <> "text" Then
                    ' FindPropertyColumn also appends the heading when it is missing, so naming a
                    ' new alternate text column adds it to every current sheet that receives an
                    ' element.
                    objDMManagedInstance.AlternateTextColumnNumber = FindPropertyColumn(objWorkSheet, AlternateTextColumnName, enumVisioDataTypes.trString)
                End If
                objDMManagedInstance.objManagedObject = objDMManagedObject
                ' Rows are looked up in each sheet separately, since the current sheet gains and
                ' loses rows that the snapshot copy does not.
                objMatchingCell = GetMatchingCell(objDMManagedObject.CurrentWorksheet, objElement)
                objDMManagedInstance.m_objElement = objElement
                objDMManagedInstance.objCurrentWorksheet = objWorkSheet
                If objMatchingCell IsNot Nothing Then objDMManagedInstance.m_iCurrentRow = objMatchingCell.Row
                objMatchingCell = GetMatchingCell(objDMManagedObject.LastSyncWorksheet, objElement)
                objDMManagedInstance.objLastSyncWorksheet = objDMManagedObject.LastSyncWorksheet
                If objMatchingCell IsNot Nothing Then objDMManagedInstance.m_iLastSyncRow = objMatchingCell.Row
                objDMManagedInstance.SyncDirection = SyncDirection
                objDMManagedInstance.SyncConflict = SyncConflict
                If objDMManagedInstance.Synchronise Then objDMManagedObject.NewRowAdded = True
                colManagedInstances.Add(objDMManagedInstance)
            End If
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseUnanticipatedException("Unanticipated Exception Synchronising", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tries the element's matching reference, then its Pre13.4 and 13.5 variants, each with A1 as
    ''' the starting cell. Only when all three fail and MatchingMethod is shapeid does it look for
    ''' cells ending in the shape ID, accepting the first that also starts with the element's
    ''' matching-reference root compared without regard to case. Any exception is swallowed and
    ''' Nothing returned, which callers read as no row.
    ''' </summary>
    Private Function GetMatchingCell(objWorksheet As Worksheet, objElement As ElementBase) As Cell
        GetMatchingCell = Nothing
        Try

            GetMatchingCell = objWorksheet.Cells.FindString(objElement.MatchingReference, objWorksheet.Cells("A1"))
            If GetMatchingCell Is Nothing Then GetMatchingCell = objWorksheet.Cells.FindString(objElement.MatchingReference("Pre13.4"), objWorksheet.Cells("A1")) 'Default for "Text" matching method
            If GetMatchingCell Is Nothing Then GetMatchingCell = objWorksheet.Cells.FindString(objElement.MatchingReference("13.5"), objWorksheet.Cells("A1")) 'Default for " "Text" and " Automatic matching methods

            If GetMatchingCell Is Nothing And MatchingMethod.ToLower = "shapeid" Then
                Dim objFindOptions As New FindOptions
                objFindOptions.LookInType = LookInType.Values
                Dim bolFound As Boolean = False
                objFindOptions.LookAtType = LookAtType.EndWith
                Dim objCurrentMatchingCell As Cell
                objCurrentMatchingCell = objWorksheet.Cells.Find(objElement.VisioShapeID, Nothing, objFindOptions)
                ' Each Find passes the previous hit, so the search continues past it; the loop
                ' ends on the first accepted cell or when Find returns Nothing.
                Do While Not (bolFound Or objCurrentMatchingCell Is Nothing)
                    If objCurrentMatchingCell.StringValue.ToLower.StartsWith(objElement.MatchingReferenceRoot.ToLower) Then
                        bolFound = True
                        GetMatchingCell = objCurrentMatchingCell
                    Else
                        objCurrentMatchingCell = objWorksheet.Cells.Find(objElement.VisioShapeID, objCurrentMatchingCell, objFindOptions)
                    End If
                Loop
            End If 'Else if MatchingMethod is shapeID
        Catch ex As Exception
        End Try
        Return GetMatchingCell
    End Function

    ''' <summary>
    ''' Walks each current sheet from its last data row up to row 1, so deleting a row only shifts
    ''' rows already visited; with data in rows 1 to 5, deleting row 3 moves rows 4 and 5 up, and
    ''' both have been checked. The heading row and rows with nothing in column 0 are kept. A row
    ''' goes when its column 0 value is not found by AllElements(False, False) or its element now
    ''' fails the include filters.
    ''' </summary>
    Private Sub DeleteRows(colE2EDeliverablesCache As Collection)
        Dim iRowNumber As Integer, strGlobalID As String
        For Each objDMManagedObject In colManagedObjects
            iRowNumber = objDMManagedObject.CurrentWorksheet.Cells.MaxDataRow
            For iCounter As Integer = iRowNumber To 1 Step -1
                strGlobalID = objDMManagedObject.CurrentWorksheet.Cells(iCounter, 0).Value
                Dim bolDeleteRow As Boolean = False
                If strGlobalID IsNot Nothing Then
                    If Not gProcessModel.AllElements(False, False).Contains(strGlobalID) Then bolDeleteRow = True
                    If Not bolDeleteRow Then
                        If Not ShapeMeetsIncludeConditions(gProcessModel.AllElements(False, False).Item(strGlobalID), colE2EDeliverablesCache) Then bolDeleteRow = True
                    End If
                    If bolDeleteRow Then
                        objDMManagedObject.CurrentWorksheet.Cells.DeleteRow(iCounter)
                    End If
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Starts as included and applies the filters in turn, skipping the rest once one excludes:
    ''' level scope, end-to-end membership, external-only, internal-only and then specific
    ''' properties. A failure reading or converting the internal property is swallowed and leaves
    ''' the result as it was.
    ''' </summary>
    Private Function ShapeMeetsIncludeConditions(objElement As ElementBase, colE2EDeliverablesCache As Collection) As Boolean
        ShapeMeetsIncludeConditions = True

        Select Case LevelScope

            Case 1
                'Seabed Only
                If Not objElement.OnSeabed(False) Then
                    ShapeMeetsIncludeConditions = False
                End If
            Case 2
                If Not Me.ChosenLevels.Contains(objElement.Level) Then
                    ShapeMeetsIncludeConditions = False
                End If
            Case Else
                'All Levels
        End Select

        If ShapeMeetsIncludeConditions Then If EndToEndOnly Then If Not colE2EDeliverablesCache.Contains(objElement.GlobalUniqueID) Then ShapeMeetsIncludeConditions = False
        If ShapeMeetsIncludeConditions Then
            If ExternalOnly Then
                Try
                    ' Under ExternalOnly an element whose internal property converts to True is
                    ' excluded; InternalOnly below excludes the ones converting to False.
                    If CBool(objElement.Properties("internal").Value) Then ShapeMeetsIncludeConditions = False
                Catch ex As Exception
                End Try
            End If
        End If
        If ShapeMeetsIncludeConditions Then
            If InternalOnly Then
                Try
                    If Not CBool(objElement.Properties("internal").Value) Then ShapeMeetsIncludeConditions = False
                Catch ex As Exception
                End Try
            End If
        End If

        If ShapeMeetsIncludeConditions Then
            ' An element passes if it has at least one of the listed properties, and the loop
            ' stops at the first one found.
            If SpecificProperties.Count > 0 Then
                Dim bolHasSpecificProperty As Boolean = False
                For Each strSpecificPropertyName As String In SpecificProperties
                    If objElement.Properties.Contains(strSpecificPropertyName) Then
                        bolHasSpecificProperty = True
                        Exit For
                    End If
                Next
                ShapeMeetsIncludeConditions = bolHasSpecificProperty
            End If
        End If
    End Function

#Region "Standard Data Manager Routines"
    ''' <summary>
    ''' Same path as FullPathAndFileName, without that property's reset on assignment.
    ''' </summary>
    Public ReadOnly Property ExcelFileName As String
        Get
            Return mstrFullPathAndFileName
        End Get

    End Property

    ''' <summary>
    ''' Finds each setting by its label in column 0 and reads the value in column 1. The scan ends
    ''' after 5000 rows, or once Files, Properties, Level Scope, Chosen Levels, Sync Direction, Sync
    ''' Conflict Resolution and Base File have all been seen; SettingsWrite puts Base File last, so
    ''' the other labels are found by then. A label never found keeps row -1.
    ''' </summary>
    Private Sub SettingsRead()
        Dim objWorkSheet As Worksheet
        objWorkSheet = mobjDataManagerWorkbook.Worksheets(mstrSettingsSheetName)

        ' The file lists are emptied so a reread replaces rather than extends them; managed
        ' properties are not cleared here.
        ChosenFolders.Clear()
        ChosenFiles.Clear()
        Dim iRow As Integer = 0, iFilesRow As Integer = -1, iFilesEndRow As Integer = -1, iPropertiesRow As Integer = -1, iPropertiesEndRow = -1, iScopeRow As Integer = -1, iEndToEndRow As Integer = -1, iExternalRow As Integer = -1, iInternalRow As Integer = -1, iChosenLevelsRow = -1, iSpecificPropertiesRow = -1, iSyncDirectionRow As Integer = -1, iSyncConflictRow As Integer = -1, iBaseFileRow As Integer = -1
        Dim strNameAndPropertyList As String

        While (iFilesRow = -1 Or iPropertiesRow = -1 Or iBaseFileRow = -1 Or iSyncDirectionRow = -1 Or iSyncConflictRow = -1 Or iScopeRow = -1 Or iChosenLevelsRow = -1) And iRow < 5000
            strNameAndPropertyList = objWorkSheet.Cells(iRow, 0).Value

            Select Case strNameAndPropertyList
                Case "Files"
                    iFilesRow = iRow
                Case "Files Finish"
                    iFilesEndRow = iRow

                Case "Properties"
                    iPropertiesRow = iRow
                Case "Properties Finish"
                    iPropertiesEndRow = iRow
                Case "Level Scope"
                    iScopeRow = iRow
                Case "Chosen Levels"
                    iChosenLevelsRow = iRow
                Case "End-To-End Triggers Only"
                    iEndToEndRow = iRow
                Case "External Only"
                    iExternalRow = iRow
                Case "Internal Only"
                    iInternalRow = iRow
                Case "Specific Properties"
                    iSpecificPropertiesRow = iRow
                Case "Sync Direction"
                    iSyncDirectionRow = iRow
                Case "Sync Conflict Resolution"
                    iSyncConflictRow = iRow
                Case "Base File"
                    iBaseFileRow = iRow
            End Select

            iRow = iRow + 1

        End While
        ' Entries run from the Files row itself to the row before Files Finish. An entry whose
        ' extension is VDX, VSDM or VSDX in any case is a map file and anything else a folder,
        ' both relative to MultiMapRoot, while the text multi-map root stands for the root folder
        ' itself; Sales\Orders.vsdx becomes MultiMapRoot followed by that text.
        For iRow = iFilesRow To iFilesEndRow - 1
            Dim strFileName As String
            strFileName = objWorkSheet.Cells(iRow, 1).Value
            If strFileName IsNot Nothing Then
                Dim strExtension As String = FileSupport.GetExtension(strFileName).ToUpper
                Select Case strExtension
                    Case "VDX", "VSDM", "VSDX"
                        ChosenFiles.Add(ProcessNavigatorSupport.MultiMapRoot & strFileName)
                    Case Else
                        If strFileName.ToLower = "multi-map root" Then
                            ChosenFolders.Add(ProcessNavigatorSupport.MultiMapRoot)
                        Else
                            ChosenFolders.Add(ProcessNavigatorSupport.MultiMapRoot & strFileName)
                        End If
                End Select


            End If

        Next
        ' Reading stops at the first empty entry or one shorter than three characters, so a blank
        ' row ends the list even before Properties Finish. Each entry is parsed by AddObject.
        For iRow = iPropertiesRow To iPropertiesEndRow - 1

            Dim strPropertyName As String = objWorkSheet.Cells(iRow, 1).Value
            If strPropertyName Is Nothing Then
                Exit For
            ElseIf strPropertyName.Length < 3 Then
                Exit For
            Else
                AddObject(strPropertyName, False)
            End If
        Next
        ' The filter settings share one handler, so the first failure, such as a non-numeric Level
        ' Scope or a level that cannot become an integer, skips the remaining filter settings and
        ' leaves them at their earlier values.
        Try

            LevelScope = CInt(objWorkSheet.Cells(iScopeRow, 1).Value)

            If LevelScope = 2 Then
                ChosenLevels.Clear()
                ' ChosenLevels is rebuilt only when the scope is 2; each trimmed comma-separated
                ' part is converted to an integer as it is added.
                For Each strChosenLevel As String In objWorkSheet.Cells(iChosenLevelsRow, 1).Value.Split(",".ToCharArray)
                    ChosenLevels.Add(strChosenLevel.ToString.Trim)
                Next
            End If

            EndToEndOnly = objWorkSheet.Cells(iEndToEndRow, 1).BoolValue
            ExternalOnly = objWorkSheet.Cells(iExternalRow, 1).BoolValue
            InternalOnly = objWorkSheet.Cells(iInternalRow, 1).BoolValue

            SpecificProperties.Clear()
            For Each strEachSpecificProperty In objWorkSheet.Cells(iSpecificPropertiesRow, 1).StringValue.Split(",".ToCharArray)
                If strEachSpecificProperty.Trim.Length > 0 Then
                    SpecificProperties.Add(strEachSpecificProperty.Trim)
                End If
            Next
        Catch ex As Exception
        End Try
        ' Direction and conflict rule are read outside the handler above, so an exception here
        ' reaches Synchronise, which reports a corrupt or missing Settings sheet. A set
        ' DirectionOverride takes precedence over the sheet.
        If Me.DirectionOverride <> enumDMSyncDirection.trNotSet Then
            SyncDirection = Me.DirectionOverride
        Else
            SyncDirection = CType(CInt(objWorkSheet.Cells(iSyncDirectionRow, 1).Value), enumDMSyncDirection)
        End If

        SyncConflict = CType(CInt(objWorkSheet.Cells(iSyncConflictRow, 1).Value), enumDMSyncConflict)
        BaseFile = objWorkSheet.Cells(iBaseFileRow, 1).Value
    End Sub


    ''' <summary>
    ''' trNotSet leaves SettingsRead to take the direction from the sheet; any other value replaces
    ''' it, and a to-map-only override also stops Synchronise from saving the workbook.
    ''' </summary>
    Public Property DirectionOverride As enumDMSyncDirection
    Private Const mstrSettingsSheetName As String = "Settings"
    ''' <summary>
    ''' Starts a new data manager. The workbook comes from BaseFile if that file exists, from the
    ''' installed template if BaseFile names a missing file, or blank when BaseFile is empty or
    ''' cannot be read. The Settings sheet is then written from the current properties and a full
    ''' synchronise follows, which also saves the new file.
    ''' </summary>
    Public Sub Create(bolWithOpen As Boolean)

        'The content of the Data Manager will be synchronised
        If BaseFile Is Nothing OrElse BaseFile.Length = 0 Then ' Then no base file.
            mobjDataManagerWorkbook = New Workbook
        Else
            Try

                If FileSupport.FileExists(BaseFile) Then
                    mobjDataManagerWorkbook = New Workbook(BaseFile)
                Else
                    mobjDataManagerWorkbook = New Workbook(ProcessNavigatorSupport.ProcessNavigatorFolder & "\Templates and Stencils\Data Manager Base File.xlsx")
                End If


            Catch ex As Exception
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("The Data Manager Base File cannot be read. A blank file will be used.", "Invalid Data Manager Base File")
                mobjDataManagerWorkbook = New Workbook
            End Try

        End If

        SettingsWrite()
        ' Synchronise sees the workbook already set, skips loading from disk and reads back the
        ' settings just written. And rather than AndAlso means the synchronise runs even when
        ' bolWithOpen is False; the file is opened only when the save succeeded.
        If Synchronise() And bolWithOpen Then
            FileSupport.OpenFileInAssociatedApp(FullPathAndFileName, "")
        End If

    End Sub
    ''' <summary>
    ''' Opens the existing file and loads its settings into the public properties for editing;
    ''' unlike Synchronise it creates no sheets or columns.
    ''' </summary>
    Public Sub Edit()

        mobjDataManagerWorkbook = New Workbook(mstrFullPathAndFileName)
        SettingsRead()
    End Sub




    ''' <summary>
    ''' Synchronises every .xlsx workbook in the folder and then, recursively, every subfolder,
    ''' reusing this instance by assigning each path. A failure on one workbook is reported and the
    ''' rest continue; a failure listing a folder ends the work for that folder and its subfolders,
    ''' while the caller carries on with sibling folders.
    ''' </summary>
    Public Sub SynchroniseAllFilesInFolder(strRootFolder As String)
        Try

            Dim strSubFolder As String, strFullPathAndFileName As String
            For Each strFullPathAndFileName In Directory.GetFiles(strRootFolder, "*.xlsx")

                Me.FullPathAndFileName = strFullPathAndFileName
                Try
                    Me.Synchronise()
                Catch ex As Exception
                    gProcessModel.EventProgress.RaiseUnanticipatedException("Unanticipated error trying to synchronise " & strFullPathAndFileName, ex)
                End Try
            Next
            For Each strSubFolder In Directory.GetDirectories(strRootFolder)
                SynchroniseAllFilesInFolder(strSubFolder)
            Next
        Catch ex As Exception
            gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Cannot synchronise maps in " & strRootFolder, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the Settings sheet from scratch in the layout SettingsRead expects: labels in
    ''' column 0, values in column 1 and a comment in column 2. SettingsRead finds labels by their
    ''' text, so the blank spacer rows do not matter.
    ''' </summary>
    Public Sub SettingsWrite()
        Dim objWorkSheet As Worksheet
        Dim iCurrentRow As Integer = 0, iFilesRow As Integer, iPropertiesRow As Integer

        Try
            ' Removing a sheet that is not there throws, which is ignored, so new and existing
            ' workbooks alike end up with one fresh Settings sheet.
            mobjDataManagerWorkbook.Worksheets.RemoveAt(mstrSettingsSheetName)
        Catch ex As Exception
        End Try
        mobjDataManagerWorkbook.Worksheets.Add(mstrSettingsSheetName)
        objWorkSheet = mobjDataManagerWorkbook.Worksheets(mstrSettingsSheetName)

        'Write column heading
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Object")
        objWorkSheet.Cells(iCurrentRow, 1).PutValue("Values")
        objWorkSheet.Cells(iCurrentRow, 2).PutValue("Comment")

        'Write file list
        iCurrentRow = iCurrentRow + 1
        iFilesRow = iCurrentRow
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Files")
        objWorkSheet.Cells(iCurrentRow, 2).PutValue("Files or folders can be specified. If a folder is specified, all files within the folder at runtime are synchronised.")
        ' The first entry shares the Files row; folders are stored relative to MultiMapRoot by
        ' cutting its length off the front, and the root itself is stored as Multi-Map Root.
        For Each strFolder As String In ChosenFolders
            If strFolder.ToLower = ProcessNavigatorSupport.MultiMapRoot.ToLower Then
                objWorkSheet.Cells(iCurrentRow, 1).PutValue("Multi-Map Root")
            Else
                objWorkSheet.Cells(iCurrentRow, 1).PutValue(strFolder.Substring(ProcessNavigatorSupport.MultiMapRoot.Length))
            End If
            iCurrentRow = iCurrentRow + 1
        Next
        For Each strFile As String In ChosenFiles
            ' A file whose folder is already listed is left out, since loading that folder picks
            ' it up.
            If Not ChosenFolders.Contains(FileSupport.GetPath(strFile)) Then
                objWorkSheet.Cells(iCurrentRow, 1).PutValue(strFile.Substring(ProcessNavigatorSupport.MultiMapRoot.Length))
                iCurrentRow = iCurrentRow + 1
            End If
        Next
        ' With no entries the finish label still goes one row below Files: Files on row 1 gives
        ' Files Finish on row 2, and SettingsRead reads row 1 alone, finds it empty and adds
        ' nothing. With two folders they land on rows 1 and 2 and Files Finish on row 3.
        If iCurrentRow = iFilesRow Then iCurrentRow = iCurrentRow + 1
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Files Finish")

        iCurrentRow = iCurrentRow + 2

        iPropertiesRow = iCurrentRow
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Properties")
        For Each objMO As DMManagedObject In colManagedObjects
            For Each objMP As DMManagedProperty In objMO.ManagedProperties
                ' Written in the Object:Property:Type form that AddObject parses back.
                objWorkSheet.Cells(iCurrentRow, 1).PutValue(objMO.ObjectName & ":" & objMP.Name & ":" & objMP.PropertyType)
                iCurrentRow = iCurrentRow + 1
            Next
        Next
        If iCurrentRow = iPropertiesRow Then iCurrentRow = iCurrentRow + 1
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Properties Finish")

        'Add Level
        iCurrentRow = iCurrentRow + 2
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Level Scope")
        objWorkSheet.Cells(iCurrentRow, 1).PutValue(LevelScope)
        objWorkSheet.Cells(iCurrentRow, 2).PutValue("0 = All Levels, 1 = Seabed Only, 2 = Specific Levels")

        iCurrentRow = iCurrentRow + 1
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Chosen Levels")
        If LevelScope = 2 Then
            Dim strChosenLevels As String = ""
            For Each iLevel As Integer In ChosenLevels
                If strChosenLevels.Length = 0 Then
                    strChosenLevels = iLevel.ToString
                Else
                    ' Levels are joined with a comma and space, so 1 and 3 give 1, 3; SettingsRead
                    ' splits on commas and trims each part.
                    strChosenLevels = strChosenLevels & ", " & iLevel.ToString
                End If
            Next
            objWorkSheet.Cells(iCurrentRow, 1).PutValue(strChosenLevels)
        Else
            objWorkSheet.Cells(iCurrentRow, 1).PutValue("Not relevant")
        End If

        objWorkSheet.Cells(iCurrentRow, 2).PutValue("Comma separated list of levels")


        iCurrentRow = iCurrentRow + 1
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("End-To-End Triggers Only")
        objWorkSheet.Cells(iCurrentRow, 1).PutValue(EndToEndOnly)
        objWorkSheet.Cells(iCurrentRow, 2).PutValue("Only include End-to-End triggers")

        iCurrentRow = iCurrentRow + 1
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("External Only")
        objWorkSheet.Cells(iCurrentRow, 1).PutValue(ExternalOnly)
        objWorkSheet.Cells(iCurrentRow, 2).PutValue("Only include External objects")

        iCurrentRow = iCurrentRow + 1
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Internal Only")
        objWorkSheet.Cells(iCurrentRow, 1).PutValue(InternalOnly)
        objWorkSheet.Cells(iCurrentRow, 2).PutValue("Only include Internal objects")

        iCurrentRow = iCurrentRow + 1
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Specific Properties")
        If SpecificProperties.Count > 0 Then
            Dim strSpecificProperties As String = ""
            For Each strSpecificProperty As String In SpecificProperties
                ' Each name is prefixed with a comma and the leading one removed afterwards: A and
                ' B build ,A,B and then A,B.
                strSpecificProperties = strSpecificProperties & "," & strSpecificProperty
            Next
            strSpecificProperties = strSpecificProperties.Substring(1)
            objWorkSheet.Cells(iCurrentRow, 1).PutValue(strSpecificProperties)
        End If
        objWorkSheet.Cells(iCurrentRow, 2).PutValue("Only include objects that contain one or more of the comma delimited properties")

        iCurrentRow = iCurrentRow + 2
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Sync Direction")
        ' Enums are stored as their integer values and read back with CType over CInt; the column
        ' 2 comment lists the codes.
        objWorkSheet.Cells(iCurrentRow, 1).PutValue(CInt(SyncDirection))
        objWorkSheet.Cells(iCurrentRow, 2).PutValue("0 = To Visio Only, 1 = To Excel Only, 2 = Bidirectional")

        iCurrentRow = iCurrentRow + 1
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Sync Conflict Resolution")
        objWorkSheet.Cells(iCurrentRow, 1).PutValue(CInt(SyncConflict))
        objWorkSheet.Cells(iCurrentRow, 2).PutValue("0 = Excel Wins, 1 = Visio Wins, 2 = Neither Wins and Report and Visio wins next time")

        iCurrentRow = iCurrentRow + 1
        objWorkSheet.Cells(iCurrentRow, 0).PutValue("Base File")
        objWorkSheet.Cells(iCurrentRow, 1).PutValue(BaseFile)
        objWorkSheet.Cells(iCurrentRow, 2).PutValue("Can be blank if no base file is specified")
    End Sub

#End Region

    ''' <summary>
    ''' Replaces each managed type's last-sync sheet with a hidden copy of its current sheet, so the
    ''' state just synchronised becomes the baseline for the next run's comparisons, and points the
    ''' managed object at the new copy.
    ''' </summary>
    Private Sub CreateSyncSheets()
        Dim objLastSyncWorksheet As Worksheet

        For Each objManagedObject In colManagedObjects
            Dim iNewSheetNumber As Integer
            Try
                objLastSyncWorksheet = mobjDataManagerWorkbook.Worksheets(objManagedObject.LastSyncWorksheetName)
            Catch ex As Exception

            End Try
            If Not objLastSyncWorksheet Is Nothing Then

                mobjDataManagerWorkbook.Worksheets.RemoveAt(objManagedObject.LastSyncWorksheetName)
            End If

            ' AddCopy returns the index of the new sheet, which is then given the last-sync name
            ' freed by the removal above.
            iNewSheetNumber = mobjDataManagerWorkbook.Worksheets.AddCopy(objManagedObject.CurrentWorksheet.Index)
            mobjDataManagerWorkbook.Worksheets(iNewSheetNumber).Name = objManagedObject.LastSyncWorksheetName
            mobjDataManagerWorkbook.Worksheets(iNewSheetNumber).SetVisible(False, True)
            objManagedObject.LastSyncWorksheet = mobjDataManagerWorkbook.Worksheets(iNewSheetNumber)
        Next
    End Sub

#Region "Column Functions"
    ''' <summary>
    ''' Must run after SettingsRead has built the managed objects and before any row is
    ''' synchronised.
    ''' </summary>
    Private Sub CreateMissingWorksheetsAndColumns() ' Required for both Edit and Sync
        For Each objDMManagedObject As DMManagedObject In Me.colManagedObjects
            IdentifyPropertyColumns(objDMManagedObject)
        Next

    End Sub

    ''' <summary>
    ''' Finds or creates the type's current sheet, with fixed headings in columns 0 to 3 and column
    ''' 0 hidden, then finds or appends a column for each managed property. The last-sync sheet is
    ''' found or created as a copy of the current sheet, and property column numbers are looked up
    ''' separately there, with missing headings appended there too.
    ''' </summary>
    Private Sub IdentifyPropertyColumns(clsDMManagedObject As DMManagedObject) 'Required for both Edit and Sync
        'clsDMObject relates to the object from the Settings sheet in the data manager.
        Dim objCurrentWorksheet As Worksheet = Nothing

        Dim iCurrentRow As Integer = 0
        Try
            objCurrentWorksheet = mobjDataManagerWorkbook.Worksheets(clsDMManagedObject.CurrentWorksheetName)
        Catch ex As Exception
            'sheet doesn't exist
        End Try


        If objCurrentWorksheet Is Nothing Then
            mobjDataManagerWorkbook.Worksheets.Add(clsDMManagedObject.CurrentWorksheetName)
            objCurrentWorksheet = mobjDataManagerWorkbook.Worksheets(clsDMManagedObject.CurrentWorksheetName)

            'Place permanent columns on worksheet
            objCurrentWorksheet.Cells(iCurrentRow, 0).PutValue("Matching Reference")
            objCurrentWorksheet.Cells.Columns(0).IsHidden = True
            objCurrentWorksheet.Cells(iCurrentRow, 1).PutValue("Map Page")
            objCurrentWorksheet.Cells(iCurrentRow, 2).PutValue("AutoNumber")
            ' Column 3 carries the heading Text, and FindPropertyColumn starts its search at
            ' column 3, so a managed property whose name matches this heading maps to this column.
            objCurrentWorksheet.Cells(iCurrentRow, 3).PutValue("Text")
        End If

        clsDMManagedObject.CurrentWorksheet = objCurrentWorksheet


        'Find the column number for each property. objProperty.
        'If column does not exist then create it.
        For Each objMP As DMManagedProperty In clsDMManagedObject.ManagedProperties

            objMP.CurrentColumnNumber = FindPropertyColumn(objCurrentWorksheet, objMP)
        Next

        ' Set after the property columns are added, so the filter covers every heading up to the
        ' last used column of row 0.
        objCurrentWorksheet.AutoFilter.SetRange(0, 0, objCurrentWorksheet.Cells.EndCellInRow(0).Column)

        Dim objLastSyncWorksheet As Worksheet = Nothing
        Try
            objLastSyncWorksheet = mobjDataManagerWorkbook.Worksheets(clsDMManagedObject.LastSyncWorksheetName)
        Catch ex As Exception
            'sheet doesn't exist
        End Try
        If objLastSyncWorksheet Is Nothing Then
            ' On the first run for a type the snapshot starts as an identical copy of the freshly
            ' made current sheet.
            Dim iNewSheetNumber = mobjDataManagerWorkbook.Worksheets.AddCopy(objCurrentWorksheet.Index)
            mobjDataManagerWorkbook.Worksheets(iNewSheetNumber).Name = clsDMManagedObject.LastSyncWorksheetName
            objLastSyncWorksheet = mobjDataManagerWorkbook.Worksheets(clsDMManagedObject.LastSyncWorksheetName)
        End If


        clsDMManagedObject.LastSyncWorksheet = objLastSyncWorksheet


        'Find the column number for each property. objProperty.
        'If column does not exist then create it.
        For Each objMP As DMManagedProperty In clsDMManagedObject.ManagedProperties

            objMP.LastSyncColumnNumber = FindPropertyColumn(objLastSyncWorksheet, objMP)
        Next
    End Sub


    ''' <summary>
    ''' Searches only row 0, from column 3 to the last used heading, for a cell whose whole content
    ''' equals the name. When none matches, the heading is appended in the next column, which is
    ''' returned; with headings in columns 0 to 5 a new property goes into column 6.
    ''' </summary>
    Private Function FindPropertyColumn(objWorksheet As Worksheet, objColumnName As String, objVisioType As enumVisioDataTypes) As Integer
        Dim iRow As Integer = 0
        Dim clmResult As Integer = -1
        Dim objPropertyCell As Cell

        Dim areProperties As CellArea
        Dim objFindOptions As New FindOptions
        objFindOptions.LookInType = LookInType.Values
        objFindOptions.LookAtType = LookAtType.EntireContent

        areProperties = New CellArea
        areProperties.StartRow = 0
        areProperties.StartColumn = 3
        areProperties.EndRow = 0
        areProperties.EndColumn = objWorksheet.Cells.EndCellInRow(0).Column
        objFindOptions.SetRange(areProperties)
        objPropertyCell = objWorksheet.Cells.Find(objColumnName, Nothing, objFindOptions)

        If objPropertyCell Is Nothing Then
            If objVisioType = enumVisioDataTypes.trDate Then
                Dim iNewStyle As Integer = mobjDataManagerWorkbook.Styles.Add
                Dim objNewStyle As Aspose.Cells.Style = mobjDataManagerWorkbook.Styles(iNewStyle)
                objNewStyle.Number = 15
                Dim objStyleFlag As New StyleFlag
                objStyleFlag.HorizontalAlignment = True
                objStyleFlag.VerticalAlignment = True
                objStyleFlag.ShrinkToFit = True
                objStyleFlag.Borders = True
                objStyleFlag.FontColor = True
                ' The date style goes on the column one past the last heading, the column the new
                ' heading is about to occupy.
                objWorksheet.Cells.Columns(areProperties.EndColumn + 1).ApplyStyle(objNewStyle, objStyleFlag)
            End If


            objWorksheet.Cells(iRow, areProperties.EndColumn + 1).PutValue(objColumnName)
            clmResult = areProperties.EndColumn + 1

        Else
            clmResult = objPropertyCell.Column
        End If

        Return clmResult
    End Function

    Private Function FindPropertyColumn(objWorksheet As Worksheet, objManagedProperty As DMManagedProperty) As Integer
        Return FindPropertyColumn(objWorksheet, objManagedProperty.Name, objManagedProperty.PropertyVisioType)
    End Function

#End Region
    ''' <summary>
    ''' Builds a new list on each read, in the Object:Property:Type form used in the Settings sheet,
    ''' so adding to or clearing the returned list does not change the managed objects.
    ''' </summary>
    Public ReadOnly Property ChosenProperties As Collection(Of String)
        Get
            Dim colChosenProperties As New Collection(Of String)

            For Each objMO As DMManagedObject In colManagedObjects
                For Each objMP As DMManagedProperty In objMO.ManagedProperties
                    Dim strFullName As String = objMO.ObjectName & ":" & objMP.Name & ":" & objMP.PropertyType
                    colChosenProperties.Add(strFullName)
                Next
            Next
            Return colChosenProperties
        End Get
    End Property

    ''' <summary>
    ''' Calls the parameterless constructor first, then stores the path without the reset that the
    ''' FullPathAndFileName setter performs.
    ''' </summary>
    Public Sub New(strFullFileName As String)
        Me.New()
        mstrFullPathAndFileName = strFullFileName
    End Sub
    ''' <summary>
    ''' Creates the lists so that settings reads and path assignment can clear them, defaults to all
    ''' levels, no filters, the text name column and no direction override, and calls
    ''' FileSupport.CallAsposeLicence on each construction.
    ''' </summary>
    Public Sub New()
        ChosenFiles = New Collection(Of String)
        ChosenFolders = New Collection(Of String)
        LevelScope = 0
        ChosenLevels = New Collection(Of Integer)
        EndToEndOnly = False
        InternalOnly = False
        ExternalOnly = False
        SpecificProperties = New Collection(Of String)
        AlternateTextColumnName = "text"
        DirectionOverride = enumDMSyncDirection.trNotSet
        Call FileSupport.CallAsposeLicence()
    End Sub

End Class
