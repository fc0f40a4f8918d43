' Exports the loaded process maps into an ACE OLE DB database file through ADO and ADOX. It writes
' one row per deliverable, node and activity, plus link rows for each activity's inputs and
' outputs. Export drives the run: ValidateDataBaseFile copies the target to a temporary file
' (after an optional backup) or creates a new file, CreateTables brings the five tables to schema
' and empties them, and the Update methods insert rows as SQL text built from placeholder
' templates. Deliverables and nodes are written before activities, because activity rows and links
' look their IDs up by UniqueID. Only an uncancelled run copies the temporary file over FileName.
Option Strict Off
Option Explicit On

Imports ADOX
Imports ADODB
Imports System.Diagnostics
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Activation.BasicProcessNavigatorLicenses
Imports Renvarex.ProcessNavigator.Common.Helper.RegistryInterface
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.FileSupport

''' <summary>
''' Each instance holds the state of one export: table names and backup settings read in the
''' constructor, the two column lists, the temporary file path, and the Static ID counters of the
''' Update methods. Static locals in instance methods live per instance, so a new instance starts
''' numbering at 1.
''' </summary>
Friend Class clsDatabase
	''' <summary>
	''' Target database path, set through FileName; the export only reads it by copying it to
	''' mstrTempFileName and writes it by copying the temporary file back.
	''' </summary>
	Private mstrDataBaseFileName As String
	''' <summary>
	''' Connection opened on the temporary copy in ValidateDataBaseFile and handed to the catalog;
	''' every command reaches the file through the catalog's ActiveConnection.
	''' </summary>
	Private mconAdoConnection As ADODB.Connection
	''' <summary>
	''' Backup path chosen in ValidateDataBaseFile: either a dated, numbered name or the plain file
	''' name inside mstrBackUpPath.
	''' </summary>
	Private mstrBackUpFileName As String
	
	Private Const c_mstrProviderMSAccess97 As String = "Provider=Microsoft.Jet.OLEDB.3.51;"
	Private Const c_mstrProviderMSAccess2000And2002 As String = "Provider=Microsoft.ACE.OLEDB.12.0;"
	''' <summary>
	''' Data source fragment; c_mstrDelimiter inside it is replaced with the temporary file path,
	''' not with FileName.
	''' </summary>
	Private Const c_mstrDataSource As String = "Data Source=%s;"
	Private Const c_mstrDelimiter As String = "%s"
	
	''' <summary>
	''' Default table names, used when the matching registry value is missing or blank.
	''' </summary>
	Private Const c_mstrtblActivity As String = "tblActivity"
	Private Const c_mstrtblNode As String = "tblNode"
	Private Const c_mstrtblDeliverable As String = "tblDeliverable"
	Private Const c_mstrtblInput As String = "tblInput"
	Private Const c_mstrtblOutput As String = "tblOutput"
	
	''' <summary>
	''' Table names actually used, read from the registry in Class_Initialize_Renamed; every SQL
	''' statement and catalog lookup goes through these fields.
	''' </summary>
	Private mstrtblActivity As String
	Private mstrtblNode As String
	Private mstrtblDeliverable As String
	Private mstrtblInput As String
	Private mstrtblOutput As String
	
	''' <summary>
	''' Backup folder from the registry; blank means no backup is taken.
	''' </summary>
	Private mstrBackUpPath As String
	Private mblnBackUp As Boolean
	''' <summary>
	''' What ValidateDataBaseFile does when the backup copy fails: 0 carries on, 1 stops the export,
	''' 2 asks the user, and any other number carries on like 0.
	''' </summary>
	Private mintFailAction As Integer
	''' <summary>
	''' True gives backups a dated, numbered name so older backups are kept; False keeps one backup
	''' per file name and replaces it each time.
	''' </summary>
	Private mblnUsePrefix As Boolean
	
	''' <summary>
	''' Fixed column names; the ID entry of mcolMainTable stands for the per-table key column
	''' ActivityID, NodeID or DeliverableID.
	''' </summary>
	Private Const c_strID As String = "ID"
	Private Const c_strName As String = "Name"
	Private Const c_strPageName As String = "PageName"
	Private Const c_strFullDrawingPath As String = "FullDrawingPath"
	Private Const c_strUniqueID As String = "UniqueID"
	Private Const c_strActivityID As String = "ActivityID"
	Private Const c_strNodeID As String = "NodeID"
	Private Const c_strDeliverableID As String = "DeliverableID"
	
	''' <summary>
	''' Put in front of every map property name to form its column, so a property Owner becomes
	''' column trOwner and stays apart from the fixed columns.
	''' </summary>
	Private Const c_strFieldNamePrefix As String = "tr"
	
	''' <summary>
	''' Column lists built in Class_Initialize_Renamed: the main list for the activity, node and
	''' deliverable tables, the relations list for the input and output tables. The Update methods
	''' build their value lists in this same order, so list and values must change together.
	''' </summary>
	Private mcolMainTable As Collection
	Private mcolRelationsTable As Collection
	
	Private Const c_mstrQueryDefString As String = "Deliverable"
	''' <summary>
	''' SQL templates; each %s...%s token is swapped whole by Replace, so values become part of the
	''' SQL text, which is why text values go through ValidateSQLStringValue first.
	''' </summary>
	Private Const c_mstrInsertStringWithFieldNames As String = "INSERT INTO %stablename%s (%sfieldnames%s) VALUES (%svalues%s)"
	Private Const c_mstrDeleteString As String = "Delete %sdelete%s from %stablename%s"
	
	''' <summary>
	''' Select template; the value sits between single quotes, so the lookups double any single
	''' quote in it, e.g. abc'1 becomes 'abc''1'.
	''' </summary>
	Private Const c_mstrSelectString As String = "SELECT %what%s from %stablename%s WHERE %sfieldnames%s = '%svalues%s'"
	
	Private Const c_mstrParameterString As String = "PARAMETERS [prmUniueID] TEXT(255);"
	Private Const c_mstrParameter As String = "[prmUniueID]"
	
	Private Const c_mstrSelectWhat As String = "%what%s"
	Private Const c_mstrTableName As String = "%stablename%s"
	
	Private Const c_mstrFieldNames As String = "%sfieldnames%s"
	Private Const c_mstrValues As String = "%svalues%s"
	
	''' <summary>
	''' Square brackets wrap table and column names, so a table name with spaces read from the
	''' registry still parses.
	''' </summary>
	Private Const c_mstrBStart As String = "["
	Private Const c_mstrBClose As String = "]"
	''' <summary>
	''' Delimits text values in INSERT statements; quotes inside a value are doubled by
	''' ValidateSQLStringValue.
	''' </summary>
	Private Const c_mstrDoubleQuote As String = """"
	
	Private Const c_mstrDelete As String = "%sdelete%s"
	
	Private Const c_mstrStar As String = "*"
	
	''' <summary>
	''' COM HRESULTs compared with COMException.ErrorCode; both lead to the locked-file report
	''' instead of a rethrow.
	''' </summary>
	Private Const c_mintConnectionFailed As Integer = &H80004005
	Private Const c_mintTableLockedError As Integer = &H80040E40
	''' <summary>
	''' Token in the locked-file resource text, replaced with FileName before reporting.
	''' </summary>
	Private Const c_mstrError As String = "%serror%s"
	
	''' <summary>
	''' VB6 Format pattern for backup names; mmm yields the short month name, not its number.
	''' </summary>
	Private Const c_mstrDateFormat As String = "yyyy-mmm-dd"
	
	
	Private mblnErrorWhileUpdating As Boolean
	
	''' <summary>
	''' Unique temporary file that all writing goes to; Export copies it over FileName when finished
	''' or deletes it on cancel.
	''' </summary>
	Private mstrTempFileName As String
	
	''' <summary>
	''' True when FileName existed and was writable; Export then deletes FileName before copying the
	''' temporary file to that name.
	''' </summary>
	Private mblnUsingOldDatabaseFile As Boolean
	''' <summary>
	''' Paths of maps whose properties could not be read; later objects from those maps are skipped,
	''' so each locked map is reported once.
	''' </summary>
	Private mencDuffMaps As Common.Helper.Encyclopaedia
	
	''' <summary>
	''' Only a selector for CheckAndCreateField: trLong makes it set the column type to adInteger,
	''' while trString leaves the type to the adVarWChar passed on Append.
	''' </summary>
	Private Enum trFieldDataType
		trLong = ADODB.DataTypeEnum.adBigInt
		trString = ADODB.DataTypeEnum.adBSTR
	End Enum
	
	''' <summary>
	''' Whether CheckAndCreateField also builds a unique primary-key index named Primary plus the
	''' field name.
	''' </summary>
	Private Enum trFieldType
		Ordinary = 0
		PrimaryKey = 1
	End Enum
	
	
	
	
	Public Enum enumDatabaseFormat
		trMSAccess97 = 0
		trMSAccess2000And2002 = 1
		trMSAccess2007 = 2
		trMSAccess2010 = 3
	End Enum
	
	Private mlngDatabaseFormat As enumDatabaseFormat
	
	
	
	''' <summary>
	''' Ensures a column exists in tblSourceTable, creating it nullable, and as primary key when
	''' asked, if it is absent; an existing column is left as it is, whatever its type. Returns True
	''' when the column exists or was made, and also when tblSourceTable is Nothing or when adding
	''' the key failed and was reported. Returns False only after reporting a locked file; any other
	''' error propagates to the caller.
	''' </summary>
	Private Function CheckAndCreateField(ByRef tblSourceTable As Table, ByVal strFieldName As String, ByVal intFieldDataType As trFieldDataType, ByVal intFieldType As trFieldType) As Boolean
		Dim strMessage As String
		Dim objNewDatabaseColumn As Column
		Dim objNewDatabaseIndex As Index
		Dim lngDataType As ADODB.DataTypeEnum
		Try
			objNewDatabaseColumn = Nothing
			If Not tblSourceTable Is Nothing Then
				If intFieldDataType = trFieldDataType.trLong Then
					lngDataType = ADODB.DataTypeEnum.adInteger
				ElseIf intFieldDataType = trFieldDataType.trString Then 
				Else
				End If
				Try
					' A failed lookup surfaces as a COMException; the listed codes leave
					' objNewDatabaseColumn as Nothing so the column is created below, and any
					' other code is rethrown.
					objNewDatabaseColumn = tblSourceTable.Columns(strFieldName)
				Catch objException As System.Runtime.InteropServices.COMException
					Select Case objException.ErrorCode
						Case &H80020005, &H80004005, &H800A0CC1
							'Do not redeclare error. Just will be interpreted as
							'table not found.
						Case Else
							Throw objException
					End Select
				Catch objException As Exception
					Throw objException
				End Try
				If (objNewDatabaseColumn Is Nothing) Then
					objNewDatabaseColumn = New Column
					objNewDatabaseColumn.ParentCatalog = tblSourceTable.ParentCatalog()
					objNewDatabaseColumn.Name = strFieldName
					Try
						' A failed type assignment is ignored; Append below still passes
						' adVarWChar.
						objNewDatabaseColumn.Type = lngDataType
					Catch objException As Exception
					End Try
					objNewDatabaseColumn.Attributes = ColumnAttributesEnum.adColNullable
					tblSourceTable.Columns.Append(objNewDatabaseColumn, ADOX.DataTypeEnum.adVarWChar)
					' Fetched again so the reference is the appended column the table now holds.
					objNewDatabaseColumn = tblSourceTable.Columns(strFieldName)
					
					'And the field is an index: set it as such
					If intFieldType = trFieldType.PrimaryKey Then
						objNewDatabaseIndex = New Index
						' Index named e.g. PrimaryActivityID; being primary and unique, a repeated
						' ID value in the same table would be rejected by the database on insert.
						objNewDatabaseIndex.Name = "Primary" & strFieldName
						objNewDatabaseIndex.Columns.Append(strFieldName, ADOX.DataTypeEnum.adVarWChar)
						objNewDatabaseIndex.PrimaryKey = True
						objNewDatabaseIndex.Unique = True
						Try
							tblSourceTable.Indexes.Append(objNewDatabaseIndex)
						Catch objException As System.Runtime.InteropServices.COMException
							Select Case objException.ErrorCode
								' With this code the failure is reported with database, table and
								' field filled into the resource text, and the method still goes
								' on to return True.
								Case c_mintConnectionFailed
									strMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBPrimaryKeyFailMsg)
									strMessage = Replace(strMessage, "%database%", Me.FileName)
									strMessage = Replace(strMessage, "%table%", tblSourceTable.Name)
									strMessage = Replace(strMessage, "%field%", strFieldName)
									gEventProgress.RaiseUnanticipatedException(strMessage, objException)
								Case Else
									Throw objException
							End Select
						Catch objException As Exception
							Throw objException
						End Try
						
						objNewDatabaseIndex = Nothing
					End If
				End If
			End If
			objNewDatabaseColumn = Nothing
			CheckAndCreateField = True
		Catch objException As System.Runtime.InteropServices.COMException
			CheckAndCreateField = False
			' A locked or unreachable file is reported here and turns into a False result, which
			' CreateTables and the Update methods treat as a field failure.
			Select Case objException.ErrorCode
				Case c_mintConnectionFailed, c_mintTableLockedError
					'Database file is being used by another user or error 2 oh 3 per your user defined error
					strMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg1Msg) & vbNewLine & GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg2Msg)
					strMessage = Replace(strMessage, c_mstrError, FileName)
					gEventProgress.RaiseUnanticipatedException(strMessage, objException)
				Case Else
					Throw objException
			End Select
		Catch objException As Exception
			CheckAndCreateField = False
			Throw objException
		Finally
			objNewDatabaseColumn = Nothing
			objNewDatabaseIndex = Nothing
		End Try
	End Function
	
	''' <summary>
	''' Brings the five tables to the expected schema and empties them, in the order activity, node,
	''' deliverable, input, output. Tables and columns that already exist are kept, including
	''' tr-prefixed property columns from earlier exports, so only the rows are replaced. Returns
	''' True when every step ran; a failed CheckAndCreateField aborts through an
	''' ApplicationException swallowed below, and a locked file is reported, both leaving the result
	''' False.
	''' </summary>
	Private Function CreateTables(ByRef objAdoCatalog As Catalog) As Boolean
		Dim strMessage As String
		Dim tblSourceTable As Table
		Dim lngNumberOfFields As Integer
		Dim lngCurrentField As Integer
		Dim strCurrentFieldName As String
		Dim strSQL As String
		Dim cmdAdo As ADODB.Command
		tblSourceTable = Nothing
		
		Try
			
			'Create Activity Table
			
			Try
				' Same not-found rule as in CheckAndCreateField: this code leaves tblSourceTable
				' as Nothing and the table is created below; other codes are rethrown.
				tblSourceTable = objAdoCatalog.Tables(mstrtblActivity)
			Catch objException As System.Runtime.InteropServices.COMException
				Select Case objException.ErrorCode
					Case &H800A0CC1
						'Do not redeclare error. Just will be interpreted as
						'table not found.
					Case Else
						Throw objException
				End Select
			Catch objException As Exception
				Throw objException
			End Try
			
			If (tblSourceTable Is Nothing) Then
				tblSourceTable = New Table
				tblSourceTable.ParentCatalog = objAdoCatalog
				tblSourceTable.Name = mstrtblActivity
				' The new table has no columns yet; the loop below adds them.
				objAdoCatalog.Tables.Append(tblSourceTable)
			End If
			
			lngNumberOfFields = mcolMainTable.Count
			For lngCurrentField = 1 To lngNumberOfFields
				' The ID entry becomes ActivityID, a numeric primary key; every other main column
				' (Name, PageName, FullDrawingPath, UniqueID) is created as a text column.
				strCurrentFieldName = mcolMainTable.Item(lngCurrentField)
				If strCurrentFieldName <> "" Then
					If strCurrentFieldName = c_strID Then
						If Not CheckAndCreateField(tblSourceTable, c_strActivityID, trFieldDataType.trLong, trFieldType.PrimaryKey) Then
							CreateTables = False
							Throw New System.ApplicationException
						End If
					Else
						If Not CheckAndCreateField(tblSourceTable, strCurrentFieldName, trFieldDataType.trString, trFieldType.Ordinary) Then
							CreateTables = False
							Throw New System.ApplicationException
						End If
					End If
				End If
			Next 
			
			' Activity rows also carry NodeID, a plain numeric column that UpdateActivity fills
			' from NodeToTableId.
			CreateTables = CheckAndCreateField(tblSourceTable, c_strNodeID, trFieldDataType.trLong, trFieldType.Ordinary)
			
			tblSourceTable = Nothing
			
			'Delete QueryDef (Table) if existing and Recreate
			
			strSQL = c_mstrDeleteString
			' Turns the template into "Delete * from [tblActivity]" (or the registry name), so
			' every export rewrites all rows while the schema stays.
			strSQL = Replace(strSQL, c_mstrDelete, c_mstrStar)
			strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblActivity & c_mstrBClose)
			cmdAdo = New ADODB.Command
			' The command runs on the catalog's connection, i.e. on the temporary copy, never on
			' FileName.
			cmdAdo.ActiveConnection = objAdoCatalog.ActiveConnection
			cmdAdo.CommandText = strSQL
			cmdAdo.Execute()
			cmdAdo.ActiveConnection = Nothing
			
			cmdAdo = Nothing
			
			
			'Create Node Table
			
			Try
				tblSourceTable = objAdoCatalog.Tables(mstrtblNode)
			Catch objException As System.Runtime.InteropServices.COMException
				Select Case objException.ErrorCode
					Case &H800A0CC1
						'Do not redeclare error. Just will be interpreted as
						'table not found.
					Case Else
						Throw objException
				End Select
			Catch objException As Exception
				Throw objException
			End Try
			
			If (tblSourceTable Is Nothing) Then
				tblSourceTable = New Table
				tblSourceTable.ParentCatalog = objAdoCatalog
				tblSourceTable.Name = mstrtblNode
				objAdoCatalog.Tables.Append(tblSourceTable)
			End If
			
			lngNumberOfFields = mcolMainTable.Count
			For lngCurrentField = 1 To lngNumberOfFields
				strCurrentFieldName = mcolMainTable.Item(lngCurrentField)
				If strCurrentFieldName <> "" Then
					If strCurrentFieldName = c_strID Then
						' Nodes key on NodeID; the node table has no other numeric column.
						If Not CheckAndCreateField(tblSourceTable, c_strNodeID, trFieldDataType.trLong, trFieldType.PrimaryKey) Then
							CreateTables = False
							Throw New System.ApplicationException
						End If
					Else
						If Not CheckAndCreateField(tblSourceTable, strCurrentFieldName, trFieldDataType.trString, trFieldType.Ordinary) Then
							CreateTables = False
							Throw New System.ApplicationException
						End If
					End If
				End If
			Next 
			tblSourceTable = Nothing
			
			'Delete QueryDef (Table) if existing and Recreate
			
			strSQL = c_mstrDeleteString
			strSQL = Replace(strSQL, c_mstrDelete, c_mstrStar)
			strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblNode & c_mstrBClose)
			cmdAdo = New ADODB.Command
			cmdAdo.ActiveConnection = objAdoCatalog.ActiveConnection
			cmdAdo.CommandText = strSQL
			cmdAdo.Execute()
			cmdAdo.ActiveConnection = Nothing
			
			cmdAdo = Nothing
			
			
			'Create Deliverable Table
			
			Try
				tblSourceTable = objAdoCatalog.Tables(mstrtblDeliverable)
			Catch objException As System.Runtime.InteropServices.COMException
				Select Case objException.ErrorCode
					Case &H800A0CC1
						'Do not redeclare error. Just will be interpreted as
						'table not found.
					Case Else
						Throw objException
				End Select
			Catch objException As Exception
				Throw objException
			End Try
			
			If (tblSourceTable Is Nothing) Then
				tblSourceTable = New Table
				tblSourceTable.ParentCatalog = objAdoCatalog
				tblSourceTable.Name = mstrtblDeliverable
				objAdoCatalog.Tables.Append(tblSourceTable)
			End If
			
			lngNumberOfFields = mcolMainTable.Count
			For lngCurrentField = 1 To lngNumberOfFields
				strCurrentFieldName = mcolMainTable.Item(lngCurrentField)
				If strCurrentFieldName <> "" Then
					If strCurrentFieldName = c_strID Then
						' Deliverables key on DeliverableID, the value DeliverableToTableId later
						' reads back when linking activities.
						If Not CheckAndCreateField(tblSourceTable, c_strDeliverableID, trFieldDataType.trLong, trFieldType.PrimaryKey) Then
							CreateTables = False
							Throw New System.ApplicationException
						End If
					Else
						If Not CheckAndCreateField(tblSourceTable, strCurrentFieldName, trFieldDataType.trString, trFieldType.Ordinary) Then
							CreateTables = False
							Throw New System.ApplicationException
						End If
					End If
				End If
			Next 
			tblSourceTable = Nothing
			
			'Delete QueryDef (Table) if existing and Recreate
			
			strSQL = c_mstrDeleteString
			strSQL = Replace(strSQL, c_mstrDelete, c_mstrStar)
			strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblDeliverable & c_mstrBClose)
			cmdAdo = New ADODB.Command
			cmdAdo.ActiveConnection = objAdoCatalog.ActiveConnection
			cmdAdo.CommandText = strSQL
			cmdAdo.Execute()
			cmdAdo.ActiveConnection = Nothing
			
			cmdAdo = Nothing
			tblSourceTable = Nothing
			
			'Create Input Table
			
			Try
				tblSourceTable = objAdoCatalog.Tables(mstrtblInput)
			Catch objException As System.Runtime.InteropServices.COMException
				Select Case objException.ErrorCode
					Case &H800A0CC1
						'Do not redeclare error. Just will be interpreted as
						'table not found.
					Case Else
						Throw objException
				End Select
			Catch objException As Exception
				Throw objException
			End Try
			
			If (tblSourceTable Is Nothing) Then
				tblSourceTable = New Table
				tblSourceTable.ParentCatalog = objAdoCatalog
				tblSourceTable.Name = mstrtblInput
				objAdoCatalog.Tables.Append(tblSourceTable)
			End If
			
			' The relation tables use the relations list: ID becomes the primary key, ActivityID
			' and DeliverableID numeric link columns; no text columns are made.
			lngNumberOfFields = mcolRelationsTable.Count
			For lngCurrentField = 1 To lngNumberOfFields
				strCurrentFieldName = mcolRelationsTable.Item(lngCurrentField)
				If strCurrentFieldName <> "" Then
					If strCurrentFieldName = c_strID Then
						If Not CheckAndCreateField(tblSourceTable, strCurrentFieldName, trFieldDataType.trLong, trFieldType.PrimaryKey) Then
							CreateTables = False
							Throw New System.ApplicationException
						End If
					Else
						If Not CheckAndCreateField(tblSourceTable, strCurrentFieldName, trFieldDataType.trLong, trFieldType.Ordinary) Then
							CreateTables = False
							Throw New System.ApplicationException
						End If
					End If
				End If
			Next 
			tblSourceTable = Nothing
			
			'Delete QueryDef (Table) if existing and Recreate
			
			strSQL = c_mstrDeleteString
			strSQL = Replace(strSQL, c_mstrDelete, c_mstrStar)
			strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblInput & c_mstrBClose)
			cmdAdo = New ADODB.Command
			cmdAdo.ActiveConnection = objAdoCatalog.ActiveConnection
			cmdAdo.CommandText = strSQL
			cmdAdo.Execute()
			cmdAdo.ActiveConnection = Nothing
			
			cmdAdo = Nothing
			tblSourceTable = Nothing
			
			'Create Output Table
			
			Try
				' The output table gets the same columns as the input table, since
				' UpdateRelationShipTables writes both with one field list.
				tblSourceTable = objAdoCatalog.Tables(mstrtblOutput)
			Catch objException As System.Runtime.InteropServices.COMException
				Select Case objException.ErrorCode
					Case &H800A0CC1
						'Do not redeclare error. Just will be interpreted as
						'table not found.
					Case Else
						Throw objException
				End Select
			Catch objException As Exception
				Throw objException
			End Try
			
			If (tblSourceTable Is Nothing) Then
				tblSourceTable = New Table
				tblSourceTable.ParentCatalog = objAdoCatalog
				tblSourceTable.Name = mstrtblOutput
				objAdoCatalog.Tables.Append(tblSourceTable)
			End If
			
			lngNumberOfFields = mcolRelationsTable.Count
			For lngCurrentField = 1 To lngNumberOfFields
				strCurrentFieldName = mcolRelationsTable.Item(lngCurrentField)
				If strCurrentFieldName <> "" Then
					If strCurrentFieldName = c_strID Then
						If Not CheckAndCreateField(tblSourceTable, strCurrentFieldName, trFieldDataType.trLong, trFieldType.PrimaryKey) Then
							CreateTables = False
							Throw New System.ApplicationException
						End If
					Else
						If Not CheckAndCreateField(tblSourceTable, strCurrentFieldName, trFieldDataType.trLong, trFieldType.Ordinary) Then
							CreateTables = False
							Throw New System.ApplicationException
						End If
					End If
				End If
			Next 
			tblSourceTable = Nothing
			
			'Delete QueryDef (Table) if existing and Recreate
			
			strSQL = c_mstrDeleteString
			strSQL = Replace(strSQL, c_mstrDelete, c_mstrStar)
			strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblOutput & c_mstrBClose)
			cmdAdo = New ADODB.Command
			cmdAdo.ActiveConnection = objAdoCatalog.ActiveConnection
			cmdAdo.CommandText = strSQL
			cmdAdo.Execute()
			cmdAdo.ActiveConnection = Nothing
			
			cmdAdo = Nothing
			tblSourceTable = Nothing
			
			
			CreateTables = True
			
		Catch objException As System.Runtime.InteropServices.COMException
			Select Case objException.ErrorCode
				Case c_mintConnectionFailed, c_mintTableLockedError
					'Database file is being used by another user or error 2 oh 3 per your user defined error
					strMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg1Msg) & vbNewLine & GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg2Msg)
					strMessage = Replace(strMessage, c_mstrError, FileName)
					gEventProgress.RaiseUnanticipatedException(strMessage, objException)
				Case Else
					Throw objException
			End Select
		Catch objException As ApplicationException
			'Ignore Application exceptions; Offending field and table will already have been reported
		Catch objException As Exception
			Throw objException
		Finally
			tblSourceTable = Nothing
			cmdAdo = Nothing
		End Try
	End Function
	
	''' <summary>
	''' Finds the DeliverableID that UpdateDeliverable stored for this deliverable, matching on
	''' UniqueID. Returns 0 when either argument is Nothing or no row matches, and callers treat 0
	''' as not exported. It only finds rows written earlier in the same export, which is why Export
	''' writes deliverables before activities.
	''' </summary>
	Private Function DeliverableToTableId(ByRef catDatabase As Catalog, ByRef objDeliverable As Deliverable) As Integer
		Dim strSQL As String
		Dim strUniqueID As String
		Dim tblSourceTable As Table
		Dim lngId As Integer
		Dim rstResult As ADODB.Recordset
		Dim cmdAdo As ADODB.Command
		
		lngId = 0
		If Not catDatabase Is Nothing And Not objDeliverable Is Nothing Then
			tblSourceTable = catDatabase.Tables(mstrtblDeliverable)
			If Not tblSourceTable Is Nothing Then
				strUniqueID = objDeliverable.UniqueID
				strSQL = c_mstrSelectString
				' For UniqueID abc'1 the template becomes: SELECT * from [tblDeliverable] WHERE
				' UniqueID = 'abc''1'.
				strSQL = Replace(strSQL, c_mstrSelectWhat, c_mstrStar)
				strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblDeliverable & c_mstrBClose)
				strSQL = Replace(strSQL, c_mstrFieldNames, c_strUniqueID)
				strSQL = Replace(strSQL, c_mstrValues, Replace(strUniqueID, "'", "''"))
				
				cmdAdo = New ADODB.Command
				cmdAdo.ActiveConnection = catDatabase.ActiveConnection
				cmdAdo.CommandText = strSQL
				rstResult = Nothing
				rstResult = cmdAdo.Execute()
				
				' BOF and EOF both True means no row matched; with several matches only the first
				' row's ID is used.
				If Not rstResult Is Nothing AndAlso Not (rstResult.BOF And rstResult.EOF) Then
					rstResult.MoveFirst()
					lngId = rstResult.Fields(c_strDeliverableID).Value
				End If
				rstResult.Close()
				rstResult = Nothing
				cmdAdo = Nothing
			End If
		End If
		tblSourceTable = Nothing
		rstResult = Nothing
		cmdAdo = Nothing
		DeliverableToTableId = lngId
	End Function
	
	''' <summary>
	''' Same lookup as DeliverableToTableId against the node table, returning NodeID, or 0 when no
	''' node row has this UniqueID.
	''' </summary>
	Private Function NodeToTableId(ByRef catDatabase As Catalog, ByRef objnode As Node) As Integer
		Dim strSQL As String
		Dim strUniqueID As String
		Dim tblSourceTable As Table
		Dim lngId As Integer
		Dim rstResult As ADODB.Recordset
		Dim cmdAdo As ADODB.Command
		
		lngId = 0
		If Not catDatabase Is Nothing And Not objnode Is Nothing Then
			tblSourceTable = catDatabase.Tables(mstrtblNode)
			If Not tblSourceTable Is Nothing Then
				strUniqueID = objnode.UniqueID
				strSQL = c_mstrSelectString
				strSQL = Replace(strSQL, c_mstrSelectWhat, c_mstrStar)
				strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblNode & c_mstrBClose)
				strSQL = Replace(strSQL, c_mstrFieldNames, c_strUniqueID)
				strSQL = Replace(strSQL, c_mstrValues, Replace(strUniqueID, "'", "''"))
				
				cmdAdo = New ADODB.Command
				cmdAdo.ActiveConnection = catDatabase.ActiveConnection
				cmdAdo.CommandText = strSQL
				rstResult = Nothing
				rstResult = cmdAdo.Execute()
				
				If Not rstResult Is Nothing AndAlso Not (rstResult.BOF And rstResult.EOF) Then
					rstResult.MoveFirst()
					lngId = rstResult.Fields(c_strNodeID).Value
				End If
				rstResult.Close()
				rstResult = Nothing
				cmdAdo = Nothing
			End If
		End If
		tblSourceTable = Nothing
		rstResult = Nothing
		cmdAdo = Nothing
		NodeToTableId = lngId
	End Function
	
	''' <summary>
	''' Writes one input row per input deliverable and one output row per output deliverable of the
	''' activity, linking lngID, the ActivityID just inserted, to each deliverable's DeliverableID.
	''' Deliverables not found in the table (ID 0) are skipped without using up a relation ID. A
	''' locked file is reported; other errors propagate to UpdateActivity.
	''' </summary>
	Private Sub UpdateRelationShipTables(ByRef catDatabase As Catalog, ByRef objActivity As Activity, ByVal lngID As Integer)
		' One relation counter for both tables, kept for the life of the instance: an activity
		' with two inputs and one output gets input IDs 1 and 2 and output ID 3, and the next
		' activity continues at 4.
		Static mintDeliverableRelationId As Integer
		
		Dim strMessage As String
		Dim colDeliverables As Collection
		Dim objDeliverable As Deliverable
		Dim lngDeliverableId As Integer
		Dim strFields As String
		
		Dim strValues As String
		Dim strSQL As String
		
		Dim cmdAdo As ADODB.Command

		Try
			
			If Not catDatabase Is Nothing And Not objActivity Is Nothing Then
				'Input Deliverables
				colDeliverables = objActivity.Inputs
				If Not colDeliverables Is Nothing And colDeliverables.Count > 0 Then
					For	Each objDeliverable In colDeliverables
						If Not objDeliverable Is Nothing Then
							lngDeliverableId = DeliverableToTableId(catDatabase, objDeliverable)
							If lngDeliverableId <> 0 Then
								If mintDeliverableRelationId < 1 Then
									mintDeliverableRelationId = 1
								Else
									mintDeliverableRelationId = mintDeliverableRelationId + 1
								End If
								' Columns and values line up by position:
								' [ID],[ActivityID],[DeliverableID] receives e.g. 5,3,12, all as
								' unquoted numbers.
								strFields = c_mstrBStart & c_strID & c_mstrBClose & ","
								strFields = strFields & c_mstrBStart & c_strActivityID & c_mstrBClose & ","
								strFields = strFields & c_mstrBStart & c_strDeliverableID & c_mstrBClose
								
								strValues = mintDeliverableRelationId & "," & lngID & "," & lngDeliverableId
								
								strSQL = c_mstrInsertStringWithFieldNames
								strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblInput & c_mstrBClose)
								strSQL = Replace(strSQL, c_mstrFieldNames, strFields)
								strSQL = Replace(strSQL, c_mstrValues, strValues)
								
								cmdAdo = New ADODB.Command
								cmdAdo.ActiveConnection = catDatabase.ActiveConnection
								cmdAdo.CommandText = strSQL
								cmdAdo.Execute()
								cmdAdo = Nothing
							End If
						End If
					Next 
				End If
				colDeliverables = Nothing
				'Output Deliverables
				colDeliverables = objActivity.Outputs
				If Not colDeliverables Is Nothing And colDeliverables.Count > 0 Then
					For	Each objDeliverable In colDeliverables
						If Not objDeliverable Is Nothing Then
							lngDeliverableId = DeliverableToTableId(catDatabase, objDeliverable)
							If lngDeliverableId <> 0 Then
								If mintDeliverableRelationId < 1 Then
									mintDeliverableRelationId = 1
								Else
									mintDeliverableRelationId = mintDeliverableRelationId + 1
								End If
								strFields = c_mstrBStart & c_strID & c_mstrBClose & ","
								strFields = strFields & c_mstrBStart & c_strActivityID & c_mstrBClose & ","
								strFields = strFields & c_mstrBStart & c_strDeliverableID & c_mstrBClose
								
								strValues = mintDeliverableRelationId & "," & lngID & "," & lngDeliverableId
								
								strSQL = c_mstrInsertStringWithFieldNames
								strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblOutput & c_mstrBClose)
								strSQL = Replace(strSQL, c_mstrFieldNames, strFields)
								strSQL = Replace(strSQL, c_mstrValues, strValues)
								
								cmdAdo = New ADODB.Command
								cmdAdo.ActiveConnection = catDatabase.ActiveConnection
								cmdAdo.CommandText = strSQL
								cmdAdo.Execute()
								cmdAdo = Nothing
							End If
						End If
					Next 
				End If
			End If
			
		Catch objException As System.Runtime.InteropServices.COMException
			Select Case objException.ErrorCode
				Case c_mintConnectionFailed, c_mintTableLockedError
					'Database file is being used by another user or error 2 oh 3 per your user defined error
					strMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg1Msg) & vbNewLine & GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg2Msg)
					strMessage = Replace(strMessage, c_mstrError, FileName)
					gEventProgress.RaiseUnanticipatedException(strMessage, objException)
				Case Else
					Throw objException
			End Select
		Catch objException As Exception
			Throw objException
		Finally
			cmdAdo = Nothing
		End Try
	End Sub
	
	''' <summary>
	''' Writes all loaded maps to FileName and returns 0; on an unexpected exception it sets -1 and
	''' rethrows. Progress is reported per item through gEventProgress. Failures of single items are
	''' collected in fErrorWhileUpdating and only change the final message, while a cancel stops
	''' between items and discards the temporary file.
	''' </summary>
	Public Function Export() As Integer
		Dim strMessage As String = Nothing
		Dim fClosing As Boolean
		Dim docMaps As Maps ' Documents
		Dim colDeliverables As Collection
		Dim colActivities As Collection
		Dim colNodes As System.Collections.ObjectModel.Collection(Of Node)
		Dim objActivity As Activity = Nothing
		Dim objDeliverable As Deliverable = Nothing
		Dim objNode As Node = Nothing
		Dim cncDatabase As Catalog
		Dim lngItemCount As Integer
		Dim lngItemsPerMainItem As Integer
		Dim lngItemsToExport As Integer
		Dim lngCounter As Integer
		Dim fOk As Boolean
		Dim fErrorWhileUpdating As Boolean
		Try
			Export = 0
			
			docMaps = mdlMain.gProcessObjects.Maps

			' Missing or empty maps end the export after a report, before any file is touched; the
			' Finally block still closes the progress display.
			If docMaps Is Nothing Then
				mdlMain.gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trMapsNotAvailable), Common.Helper.ProcessNavigatorConstants.enumMessageType.trException)
				Exit Function
			End If
			If docMaps.Count < 1 Then
				mdlMain.gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trNoMapsLoaded), Common.Helper.ProcessNavigatorConstants.enumMessageType.trException)
				Exit Function
			End If
			
			colDeliverables = docMaps.Deliverables
			colActivities = docMaps.Activities
			colNodes = docMaps.Nodes
			lngItemsPerMainItem = 10
			
			If Not colDeliverables Is Nothing Then
				lngItemsToExport = lngItemsToExport + colDeliverables.Count
			End If
			If Not colActivities Is Nothing Then
				lngItemsToExport = lngItemsToExport + colActivities.Count
			End If
			If Not colNodes Is Nothing Then
				lngItemsToExport = lngItemsToExport + colNodes.Count
			End If
			mblnErrorWhileUpdating = False
			' The progress total is the sum of the three counts, e.g. 4 deliverables, 3 activities
			' and 2 nodes give 9 steps.
			gEventProgress.RaiseProgressBegin("Beginning Export To Database", lngItemsToExport, Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow, True)
			cncDatabase = New Catalog
			' Prepares the temporary database and its tables; when this returns False nothing is
			' written and FileName is left untouched.
			fOk = ValidateDataBaseFile(cncDatabase)
			If fOk Then
				' Deliverables go first, then nodes, then activities, because activity rows and
				' their links read DeliverableID and NodeID back from rows already written.
				If Not colDeliverables Is Nothing And colDeliverables.Count > 0 Then
					fClosing = True
					lngCounter = 1
					lngItemCount = colDeliverables.Count
					' Cancelled is read before each item, so a cancel takes effect between items,
					' never in the middle of one.
					While fClosing
						If Cancelled Then
							fClosing = False
						Else
							If Not (lngCounter > lngItemCount) Then
								Try
									' The VB Collection is 1-based, so lngCounter indexes it
									' directly from 1 to Count.
									objDeliverable = colDeliverables.Item(lngCounter)
								Catch objException As Exception
								End Try
								
								If Not objDeliverable Is Nothing Then
									gEventProgress.RaiseProgressIncrement(objDeliverable.Name, Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
									If Not UpdateDeliverable(cncDatabase, objDeliverable) Then
										fErrorWhileUpdating = True
									End If
								End If
								lngCounter = lngCounter + 1
							Else
								fClosing = False
							End If
						End If
					End While
					colDeliverables = Nothing
				End If
				If Not Cancelled Then
					If Not colNodes Is Nothing And colNodes.Count > 0 Then
						fClosing = True
						lngCounter = 1
						lngItemCount = colNodes.Count
						While fClosing
							If Cancelled Then
								fClosing = False
							Else
								If Not (lngCounter > lngItemCount) Then
									Try
										' colNodes is a generic Collection(Of Node), which is
										' 0-based, hence lngCounter - 1.
										objNode = colNodes.Item(lngCounter - 1)
									Catch objException As Exception
									End Try
									
									If Not objNode Is Nothing Then
										gEventProgress.RaiseProgressIncrement(objNode.Name, Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
										If Not UpdateNode(cncDatabase, objNode) Then
											fErrorWhileUpdating = True
										End If
									End If
									lngCounter = lngCounter + 1
								Else
									fClosing = False
								End If
							End If
						End While
						colNodes = Nothing
					End If
					If Not Cancelled Then
						If Not colActivities Is Nothing And colActivities.Count > 0 Then
							fClosing = True
							lngCounter = 1
							lngItemCount = colActivities.Count
							While fClosing
								If Cancelled Then
									fClosing = False
								Else
									If Not (lngCounter > lngItemCount) Then
										Try
											objActivity = colActivities.Item(lngCounter)
										Catch objException As Exception
										End Try
										
										If Not objActivity Is Nothing Then
											gEventProgress.RaiseProgressIncrement(objActivity.Name, Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
											If Not UpdateActivity(cncDatabase, objActivity) Then
												fErrorWhileUpdating = True
											End If
										End If
										lngCounter = lngCounter + 1
									Else
										fClosing = False
									End If
								End If
							End While
							colActivities = Nothing
						End If
					End If
				End If
				' Closing the connection releases the temporary file so it can be copied or
				' deleted below.
				cncDatabase.ActiveConnection.Close()
				
				If Cancelled Then
					Try
						' On cancel only the temporary file is removed; FileName and any backup
						' stay as they were.
						DeleteFile(mstrTempFileName)
						gEventProgress.CancelCompleted()
					Catch objException As Exception
					End Try
					gEventProgress.RaiseDisplayProgressMessage(GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBExportCancelledMsg), Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow)
				Else
					' The old target is deleted before the temporary file is copied to its name; a
					' failed delete is ignored, and the copy below decides the outcome.
					If mblnUsingOldDatabaseFile Then
						Try
							DeleteFile(FileName)
						Catch objException As Exception
						End Try
					End If
					Try
						' FileName is replaced only after the whole export ran. Errors from single
						' items only change the final message to "uncompleted". When the copy
						' fails, the temp file is kept and the message names it.
						CopyFile(mstrTempFileName, FileName)
						DeleteFile(mstrTempFileName)
					Catch objException As Exception
						fErrorWhileUpdating = True
						strMessage = "The database " & FileName & " could not be replaced. The exported database is kept in " & mstrTempFileName & "."
						gEventProgress.RaiseUnanticipatedException(strMessage, objException)
					End Try
					If fErrorWhileUpdating Then
						gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBExportUnCompletedMsg), Common.Helper.ProcessNavigatorConstants.enumMessageType.trException)
					Else
						gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBExportCompletedMsg), Common.Helper.ProcessNavigatorConstants.enumMessageType.trMessage)
					End If
				End If
			End If
		Catch objException As Exception
			Export = -1
			Throw objException
		Finally
			' The column lists are dropped after every run, so another Export needs a new
			' instance, whose constructor builds them again.
			mcolMainTable = Nothing
			mcolRelationsTable = Nothing
			gEventProgress.RaiseProgressEnd("Finished Export To Database", Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow, False)
			' Resets the cursor on every exit path, including errors.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		End Try
	End Function
	
	''' <summary>
	''' Set trims surrounding spaces, so " data.mdb " is stored as "data.mdb"; every file operation
	''' uses the trimmed value.
	''' </summary>
	Public Property FileName() As String
		Get
			FileName = mstrDataBaseFileName
		End Get
		Set(ByVal Value As String)
			mstrDataBaseFileName = Trim(Value)
		End Set
	End Property
	
	''' <summary>
	''' Inserts one deliverable row into the temporary database: fixed columns first, then one
	''' tr-prefixed text column per property, creating missing columns on the fly. Returns False
	''' after reporting a locked file, a value too long for its field or a column that could not be
	''' made. Returns True both on success and when the deliverable's map is in mencDuffMaps and
	''' nothing is written.
	''' </summary>
	Private Function UpdateDeliverable(ByRef catDatabase As Catalog, ByRef objDeliverable As Deliverable) As Boolean
		' ID counter kept for the life of the instance; it rises before any check, so skipped or
		' failed deliverables still use a number, e.g. if the second of three fails the rows hold
		' IDs 1 and 3.
		Static mintDeliverableId As Integer
		
		Dim strMessage As String
		Dim strReportMessage As String
		
		Dim tblSourceTable As Table
		
		Dim strFieldNames As String
		Dim strFieldValue As String
		
		Dim strSQL As String
		
		Dim cmdAdo As ADODB.Command
		
		Dim objProperty As Renvarex.ProcessNavigator.Common.ProcessObjects.Property
		Dim strPropertyName As String
		Dim strPropertyValue As String
		Dim lngFieldCounter As Integer
		Dim lngFieldNumber As Integer
		Dim objProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties
		
		Try
			UpdateDeliverable = True
			mintDeliverableId = mintDeliverableId + 1
			If Not catDatabase Is Nothing And Not objDeliverable Is Nothing Then
				tblSourceTable = catDatabase.Tables(mstrtblDeliverable)
				If Not tblSourceTable Is Nothing Then
					Dim fDamnedFileOpen As Boolean = False
					' A map that already failed is skipped at once, so its locked-file report is
					' not repeated for every object on it.
					If mencDuffMaps.Contains(objDeliverable.ParentMap.FullPathAndFileName) Then
						fDamnedFileOpen = True
					End If
					If Not fDamnedFileOpen Then
						With objDeliverable
							Try
								' Reading Properties goes to the map file; an IOException marks
								' the whole map as locked, reports it once and records its path.
								objProperties = .Properties
							Catch ex As System.IO.IOException
								fDamnedFileOpen = True
								ProcessLockedFileException(.ParentMap, AssemblyConstants.enumAEFunctionality.trExportToDatabase, ex)
								mencDuffMaps.Add(.ParentMap.FullPathAndFileName, .ParentMap.FullPathAndFileName)
							End Try
						End With
					End If
					If Not fDamnedFileOpen Then
						lngFieldNumber = mcolMainTable.Count
						
						' Builds [DeliverableID],[Name],[PageName],[FullDrawingPath],[UniqueID],
						' from the main list, each name followed by a comma.
						For lngFieldCounter = 1 To lngFieldNumber
							strPropertyName = mcolMainTable.Item(lngFieldCounter)
							If strPropertyName <> "" Then
								If strPropertyName = c_strID Then
									strPropertyName = c_strDeliverableID
								End If
								strFieldNames = strFieldNames & c_mstrBStart & strPropertyName & c_mstrBClose & ","
							End If
						Next 
						
						
						' Values follow the field order: the ID unquoted, then name, page name,
						' map path and UniqueID, each in double quotes.
						strFieldValue = CStr(mintDeliverableId) & ",""" & ValidateSQLStringValue(objDeliverable.Name) & ""","
						strFieldValue = strFieldValue & """" & ValidateSQLStringValue(objDeliverable.MapPage.Name) & ""","
						strFieldValue = strFieldValue & """" & ValidateSQLStringValue(objDeliverable.ParentMap.FullPathAndFileName) & ""","
						strFieldValue = strFieldValue & """" & ValidateSQLStringValue(objDeliverable.UniqueID) & ""","
						
						If Not objProperties Is Nothing Then
							' Each property extends both lists together, so a property Owner with
							' value Sales appends [trOwner], and "Sales", keeping names and values
							' the same length.
							For	Each objProperty In objProperties
								If Not objProperty Is Nothing Then
									strPropertyName = c_strFieldNamePrefix & objProperty.Name
									If strPropertyName <> "" Then
										' The column is added the first time any deliverable
										' carries this property; rows written before it hold Null
										' there, since new columns are nullable.
										If CheckAndCreateField(tblSourceTable, strPropertyName, trFieldDataType.trString, trFieldType.Ordinary) Then
											strFieldNames = strFieldNames & c_mstrBStart & strPropertyName & c_mstrBClose & ","
											strPropertyValue = objProperty.Value
											strFieldValue = strFieldValue & """" & ValidateSQLStringValue(strPropertyValue) & ""","
										Else
											UpdateDeliverable = False
											strReportMessage = "Unable to find field, '" & strPropertyName & "', in table, '" & tblSourceTable.Name & "'."
											Throw New ApplicationException(strReportMessage)
										End If
									End If
								End If
							Next 
						End If
						
						' Drops the trailing comma the loops leave; both lists always end in one,
						' because the fixed columns are always present.
						strFieldNames = Left(strFieldNames, Len(strFieldNames) - 1)
						strFieldValue = Left(strFieldValue, Len(strFieldValue) - 1)
						
						strSQL = c_mstrInsertStringWithFieldNames
						strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblDeliverable & c_mstrBClose)
						strSQL = Replace(strSQL, c_mstrFieldNames, strFieldNames)
						strSQL = Replace(strSQL, c_mstrValues, strFieldValue)
						cmdAdo = New ADODB.Command
						cmdAdo.ActiveConnection = catDatabase.ActiveConnection
						cmdAdo.CommandText = strSQL
						cmdAdo.Execute()
						cmdAdo = Nothing
					End If
				End If
			End If
			
		Catch objException As System.Runtime.InteropServices.COMException
			UpdateDeliverable = False
			Select Case objException.ErrorCode
				Case c_mintConnectionFailed, c_mintTableLockedError
					'Database file is being used by another user or error 2 oh 3 per your user defined error
					strMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg1Msg) & vbNewLine & GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg2Msg)
					strMessage = Replace(strMessage, c_mstrError, FileName)
					gEventProgress.RaiseUnanticipatedException(strMessage, objException)
				' Reported as an anticipated problem naming the deliverable, its page and its map;
				' the result is False, and Export moves on to the next item.
				Case &H80040E57
					'ADO returns this when a text string is too long for the appropriate field
					'Failed to enter a valid value in 'WeirdTxt' field. Value exceeds specified field length.
					strMessage = "A Deliverable could not be recorded in the database." & Environment.NewLine & "Deliverable: " & objDeliverable.Name & Environment.NewLine & "Map page: " & objDeliverable.MapPage.Name & Environment.NewLine & "Map:" & objDeliverable.ParentMap.FullPathAndFileName
					strReportMessage = "Data associated with this Deliverable cannot fit in the appropriate data field. For example, a database field may accept a maximum of 255 characters, but some data may exceed this." & Environment.NewLine & "Check the Deliverable's name, its map's file name, and its properties."
					gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strReportMessage)
				Case Else
					Throw objException
			End Select
		Catch objException As ApplicationException
			UpdateDeliverable = False
			gEventProgress.RaiseUnanticipatedException(objException.Message, objException)
		Catch objException As Exception
			UpdateDeliverable = False
			Throw objException
		Finally
			tblSourceTable = Nothing
			cmdAdo = Nothing
		End Try
	End Function
	
	''' <summary>
	''' Inserts one activity row in the same way as UpdateDeliverable, adds the NodeID of the
	''' activity's node, and after a successful insert writes its input and output links through
	''' UpdateRelationShipTables with the same ID. The deliverable and node rows of this export must
	''' exist already, since both kinds of link are looked up by UniqueID.
	''' </summary>
	Private Function UpdateActivity(ByRef catDatabase As Catalog, ByRef objActivity As Activity) As Boolean
		Static mintActivityId As Integer
		
		Dim strMessage As String
		Dim strReportMessage As String
		
		Dim tblSourceTable As Table
		Dim tblDeliverableTable As Table
		
		Dim objNode As Node
		
		Dim strFieldNames As String
		Dim strFieldValue As String
		Dim strSQL As String
		Dim cmdAdo As ADODB.Command
		Dim objProperty As Renvarex.ProcessNavigator.Common.ProcessObjects.Property
		Dim strPropertyName As String
		Dim strPropertyValue As String
		Dim lngFieldCounter As Integer
		Dim lngFieldNumber As Integer
		Dim objProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties
		
		Try
			UpdateActivity = True
			' The first activity gets 1 and each later call adds one, also for activities that are
			' skipped or fail, so IDs follow the visiting order.
			If mintActivityId < 1 Then
				mintActivityId = 1
			Else
				mintActivityId = mintActivityId + 1
			End If
			
			If Not catDatabase Is Nothing And Not objActivity Is Nothing Then
				' The deliverable table is only checked for presence; nothing here reads from it.
				tblDeliverableTable = catDatabase.Tables(mstrtblDeliverable)
				tblSourceTable = catDatabase.Tables(mstrtblActivity)
				If Not tblSourceTable Is Nothing And Not tblDeliverableTable Is Nothing Then
					Dim fDamnedFileOpen As Boolean = False
					If mencDuffMaps.Contains(objActivity.ParentMap.FullPathAndFileName) Then
						fDamnedFileOpen = True
					End If
					If Not fDamnedFileOpen Then
						With objActivity
							Try
								objProperties = .Properties
							Catch ex As System.IO.IOException
								fDamnedFileOpen = True
								ProcessLockedFileException(.ParentMap, AssemblyConstants.enumAEFunctionality.trExportToDatabase, ex)
								mencDuffMaps.Add(.ParentMap.FullPathAndFileName, .ParentMap.FullPathAndFileName)
							End Try
						End With
					End If
					If Not fDamnedFileOpen Then
						lngFieldNumber = mcolMainTable.Count
						
						For lngFieldCounter = 1 To lngFieldNumber
							strPropertyName = mcolMainTable.Item(lngFieldCounter)
							If strPropertyName <> "" Then
								If strPropertyName = c_strID Then
									strPropertyName = c_strActivityID
								End If
								strFieldNames = strFieldNames & c_mstrBStart & strPropertyName & c_mstrBClose & ","
							End If
						Next 
						
						' NodeID comes right after the main columns, so its value must come right
						' after the UniqueID value below.
						strFieldNames = strFieldNames & c_mstrBStart & c_strNodeID & c_mstrBClose & ","
						
						strFieldValue = CStr(mintActivityId) & ",""" & ValidateSQLStringValue(objActivity.Name) & ""","
						strFieldValue = strFieldValue & """" & ValidateSQLStringValue(objActivity.MapPage.Name) & ""","
						strFieldValue = strFieldValue & """" & ValidateSQLStringValue(objActivity.ParentMap.FullPathAndFileName) & ""","
						strFieldValue = strFieldValue & """" & ValidateSQLStringValue(objActivity.UniqueID) & ""","
						
						objNode = objActivity.Node
						' An activity without a node gets SQL Null; a node that has no row gives 0
						' from NodeToTableId.
						If objNode Is Nothing Then
							strFieldValue = strFieldValue & "Null" & ","
						Else
							strFieldValue = strFieldValue & NodeToTableId(catDatabase, objNode) & ","
						End If
						
						If Not objProperties Is Nothing Then
							For	Each objProperty In objProperties
								If Not objProperty Is Nothing Then
									strPropertyName = c_strFieldNamePrefix & objProperty.Name
									If strPropertyName <> "" Then
										If CheckAndCreateField(tblSourceTable, strPropertyName, trFieldDataType.trString, trFieldType.Ordinary) Then
											strFieldNames = strFieldNames & c_mstrBStart & strPropertyName & c_mstrBClose & ","
											strPropertyValue = objProperty.Value
											strFieldValue = strFieldValue & """" & ValidateSQLStringValue(strPropertyValue) & ""","
										Else
											UpdateActivity = False
											strReportMessage = "Unable to find field, '" & strPropertyName & "', in table, '" & tblSourceTable.Name & "'."
											Throw New ApplicationException(strReportMessage)
										End If
									End If
								End If
							Next 
						End If
						
						strFieldNames = Left(strFieldNames, Len(strFieldNames) - 1)
						strFieldValue = Left(strFieldValue, Len(strFieldValue) - 1)
						
						strSQL = c_mstrInsertStringWithFieldNames
						strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblActivity & c_mstrBClose)
						strSQL = Replace(strSQL, c_mstrFieldNames, strFieldNames)
						strSQL = Replace(strSQL, c_mstrValues, strFieldValue)
						cmdAdo = New ADODB.Command
						cmdAdo.ActiveConnection = catDatabase.ActiveConnection
						cmdAdo.CommandText = strSQL
						cmdAdo.Execute()
						cmdAdo = Nothing
						' Links are written only after the activity row went in, so an activity
						' whose insert fails gets no input or output rows.
						UpdateRelationShipTables(catDatabase, objActivity, mintActivityId)
					End If
				End If
			End If
			
		Catch objException As System.Runtime.InteropServices.COMException
			UpdateActivity = False
			Select Case objException.ErrorCode
				Case c_mintConnectionFailed, c_mintTableLockedError
					'Database file is being used by another user or error 2 oh 3 per your user defined error
					strMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg1Msg) & vbNewLine & GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg2Msg)
					strMessage = Replace(strMessage, c_mstrError, FileName)
					gEventProgress.RaiseUnanticipatedException(strMessage, objException)
				Case &H80040E57
					'ADO returns this when a text string is too long for the appropriate field
					'Failed to enter a valid value in 'WeirdTxt' field. Value exceeds specified field length.
					strMessage = "An Activity could not be recorded in the database." & Environment.NewLine & "Activity: " & objActivity.Name & Environment.NewLine & "Map page: " & objActivity.MapPage.Name & Environment.NewLine & "Map:" & objActivity.ParentMap.FullPathAndFileName
					strReportMessage = "Data associated with this Activity cannot fit in the appropriate data field. For example, a database field may accept a maximum of 255 characters, but some data may exceed this." & Environment.NewLine & "Check the Activity's name, its map's file name, and its properties."
					gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strReportMessage)
				Case Else
					Throw objException
			End Select
		Catch objException As ApplicationException
			UpdateActivity = False
			gEventProgress.RaiseUnanticipatedException(objException.Message, objException)
		Catch objException As Exception
			UpdateActivity = False
			Throw objException
		Finally
			tblDeliverableTable = Nothing
			tblSourceTable = Nothing
			cmdAdo = Nothing
			objProperties = Nothing
			objProperty = Nothing
		End Try
	End Function
	
	''' <summary>
	''' Inserts one node row with the same column layout and property handling as UpdateDeliverable,
	''' the node table keying on NodeID. The node table is looked up only after the locked-map
	''' check, so a skipped node never touches the catalog.
	''' </summary>
	Private Function UpdateNode(ByRef catDatabase As Catalog, ByRef objNode As Node) As Boolean
		Static mintNodeId As Integer
		
		Dim strMessage As String
		Dim strReportMessage As String

		Dim tblSourceTable As Table

		Dim strFieldNames As String
		Dim strFieldValue As String

		Dim strSQL As String

		Dim cmdAdo As ADODB.Command

		Dim objProperty As Renvarex.ProcessNavigator.Common.ProcessObjects.Property
		Dim strPropertyName As String
		Dim strPropertyValue As String
		Dim lngFieldCounter As Integer
		Dim lngFieldNumber As Integer
		Dim objProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties

		objProperties = Nothing
		Try
			UpdateNode = True
			' The first node gets 1 and every call adds one, so node IDs follow export order and
			' skipped nodes leave gaps.
			If mintNodeId < 1 Then
				mintNodeId = 1
			Else
				mintNodeId = mintNodeId + 1
			End If

			If Not catDatabase Is Nothing And Not (objNode Is Nothing) Then
				Dim fDamnedFileOpen As Boolean = False
				If mencDuffMaps.Contains(objNode.ParentMap.FullPathAndFileName) Then
					fDamnedFileOpen = True
				End If
				If Not fDamnedFileOpen Then
					With objNode
						Try
							objProperties = .Properties
						Catch ex As System.IO.IOException
							fDamnedFileOpen = True
							ProcessLockedFileException(.ParentMap, AssemblyConstants.enumAEFunctionality.trExportToDatabase, ex)
							mencDuffMaps.Add(.ParentMap.FullPathAndFileName, .ParentMap.FullPathAndFileName)
						End Try
					End With
				End If
				If Not fDamnedFileOpen Then
					tblSourceTable = catDatabase.Tables(mstrtblNode)
					If Not tblSourceTable Is Nothing Then
						
						lngFieldNumber = mcolMainTable.Count
						
						For lngFieldCounter = 1 To lngFieldNumber
							strPropertyName = mcolMainTable.Item(lngFieldCounter)
							If strPropertyName <> "" Then
								If strPropertyName = c_strID Then
									strPropertyName = c_strNodeID
								End If
								strFieldNames = strFieldNames & c_mstrBStart & strPropertyName & c_mstrBClose & ","
							End If
						Next lngFieldCounter
						
						
						' Same value order as the node field list: ID, name, page, map path,
						' UniqueID, then the properties.
						strFieldValue = CStr(mintNodeId) & ",""" & ValidateSQLStringValue(objNode.Name) & ""","
						strFieldValue = strFieldValue & """" & ValidateSQLStringValue(objNode.MapPage.Name) & ""","
						strFieldValue = strFieldValue & """" & ValidateSQLStringValue(objNode.ParentMap.FullPathAndFileName) & ""","
						strFieldValue = strFieldValue & """" & ValidateSQLStringValue(objNode.UniqueID) & ""","
						
						
						If Not objProperties Is Nothing Then
							For Each objProperty In objProperties
								If Not objProperty Is Nothing Then
									strPropertyName = c_strFieldNamePrefix & objProperty.Name
									If strPropertyName <> "" Then
										If CheckAndCreateField(tblSourceTable, strPropertyName, trFieldDataType.trString, trFieldType.Ordinary) Then
											strFieldNames = strFieldNames & c_mstrBStart & strPropertyName & c_mstrBClose & ","
											strPropertyValue = objProperty.Value
											strFieldValue = strFieldValue & """" & ValidateSQLStringValue(strPropertyValue) & ""","
										Else
											UpdateNode = False
											strReportMessage = "Unable to find field, '" & strPropertyName & "', in table, '" & tblSourceTable.Name & "'."
											Throw New ApplicationException(strReportMessage)
										End If
									End If
									
								End If
							Next 
						End If
						
						strFieldNames = Left(strFieldNames, Len(strFieldNames) - 1)
						strFieldValue = Left(strFieldValue, Len(strFieldValue) - 1)
						
						strSQL = c_mstrInsertStringWithFieldNames
						strSQL = Replace(strSQL, c_mstrTableName, c_mstrBStart & mstrtblNode & c_mstrBClose)
						strSQL = Replace(strSQL, c_mstrFieldNames, strFieldNames)
						strSQL = Replace(strSQL, c_mstrValues, strFieldValue)
						cmdAdo = New ADODB.Command
						cmdAdo.ActiveConnection = catDatabase.ActiveConnection
						cmdAdo.CommandText = strSQL
						cmdAdo.Execute()
						
						cmdAdo = Nothing
					End If
				End If
			End If
			
		Catch objException As System.Runtime.InteropServices.COMException
			UpdateNode = False
			Select Case objException.ErrorCode
				Case c_mintConnectionFailed, c_mintTableLockedError
					'Database file is being used by another user or error 2 oh 3 per your user defined error
					strMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg1Msg) & vbNewLine & GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg2Msg)
					strMessage = Replace(strMessage, c_mstrError, FileName)
					gEventProgress.RaiseUnanticipatedException(strMessage, objException)
				Case &H80040E57
					'ADO returns this when a text string is too long for the appropriate field
					'Failed to enter a valid value in 'WeirdTxt' field. Value exceeds specified field length.
					strMessage = "A Node could not be recorded in the database." & Environment.NewLine & "Node: " & objNode.Name & Environment.NewLine & "Map page: " & objNode.MapPage.Name & Environment.NewLine & "Map:" & objNode.ParentMap.FullPathAndFileName
					strReportMessage = "Data associated with this Node cannot fit in the appropriate data field. For example, a database field may accept a maximum of 255 characters, but some data may exceed this." & Environment.NewLine & "Check the Node's name, its map's file name, and its properties."
					gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strReportMessage)
				Case Else
					Throw objException
			End Select
		Catch objException As ApplicationException
			UpdateNode = False
			gEventProgress.RaiseUnanticipatedException(objException.Message, objException)
		Catch objException As Exception
			UpdateNode = False
			Throw objException
		Finally
			tblSourceTable = Nothing
			cmdAdo = Nothing
			objProperties = Nothing
			objProperty = Nothing
		End Try
	End Function
	
	
	''' <summary>
	''' Prepares the temporary database the export writes into and binds objAdoCatalog to it. An
	''' existing, writable FileName is optionally backed up, then copied to a new temporary file
	''' that is opened with the ACE 12.0 provider; a missing FileName leads to a new database
	''' created at the temporary path. A read-only target, a backup failure that the fail action
	''' does not accept, or a file that cannot be opened yields False; otherwise CreateTables
	''' decides the result.
	''' </summary>
	Private Function ValidateDataBaseFile(ByRef objAdoCatalog As Catalog) As Boolean
		Dim strDataBaseName As String
		
		Dim strMessage As String
		Dim strReportMessage As String
		
		Dim blnOkToContinue As Boolean
		
		Dim tblSourceTable As Table
		
		Dim blnFileDoesNotExist As Boolean
		
		Dim strBackUpFileName As String
		
		Dim lngIndex As Integer
		
		Dim strConnectionString As String
		
		Dim blnFileExists As Boolean
		Dim blnFileNotWritable As Boolean
		Dim blnFileCouldNotBeCopied As Boolean
		Dim blnFileNotCopied As Boolean
		
		Dim strProviderAndDataSource As String
		
		Dim blnFileCopyFileFailed As Boolean
		
		Try
			blnOkToContinue = True
			
			Dim blnBackupNameCheckFailed As Boolean = False
			
			' A new unique temporary name for each run; the connection string points at it, never
			' at FileName.
			mstrTempFileName = GetUniqueFilename("tmp")
			
			strProviderAndDataSource = c_mstrProviderMSAccess2000And2002
			
			strConnectionString = strProviderAndDataSource & c_mstrDataSource
			strConnectionString = Replace(strConnectionString, c_mstrDelimiter, mstrTempFileName)
			If FileExists(FileName) Then
				If IsFileWritable(FileName) Then
					mblnUsingOldDatabaseFile = True
					' Trimmed and given a trailing separator so a file name can be appended
					' directly.
					mstrBackUpPath = Trim(mstrBackUpPath)
					If mstrBackUpPath <> "" Then
						mstrBackUpPath = EnsurePathWithTrailingSlash(mstrBackUpPath)
						' Looks for the first free dated name, in the pattern yyyy-mmm-dd Copy (1)
						' of Data.mdb, then Copy (2) and so on, until no such file exists.
						If mblnUsePrefix Then
							blnFileExists = True
							lngIndex = 0
							Do 
								lngIndex = lngIndex + 1
								strBackUpFileName = mstrBackUpPath & Microsoft.VisualBasic.Compatibility.VB6.Support.Format(Now, c_mstrDateFormat) & " Copy (" & lngIndex & ") of " & GetFileName(FileName)
								Try
									blnFileExists = FileExists(strBackUpFileName)
								Catch objException As Exception
									' If the existence check throws, the search ends with no name,
									' and the backup step is reported as not accessible.
									blnBackupNameCheckFailed = True
									strBackUpFileName = ""
									blnFileExists = False
								End Try
							Loop While blnFileExists
							If strBackUpFileName <> "" Then
								mstrBackUpFileName = strBackUpFileName
							End If
						Else
							' Without the prefix there is one backup per file name; an old one is
							' deleted first, and a failed delete is ignored.
							mstrBackUpFileName = mstrBackUpPath & GetFileName(FileName)
							Try
								If FileExists(mstrBackUpFileName) Then
									Try
										DeleteFile(mstrBackUpFileName)
									Catch objException As Exception
									End Try
								End If
							Catch objException As Exception
								blnBackupNameCheckFailed = True
							End Try
						End If
						If blnBackupNameCheckFailed Then
							gEventProgress.RaiseAnticipatedExceptionFromString(AssemblyConstants.enumResourceStringID.trIdclsDBNoAccessFatalMsg, "")
							blnOkToContinue = False
						Else
							Try
								CopyFile(FileName, mstrBackUpFileName)
							Catch objException As Exception
								blnFileCopyFileFailed = True
							End Try
							' The backup counts as failed when the copy threw or the file is not
							' there afterwards; mintFailAction then decides whether the export may
							' go on.
							If blnFileCopyFileFailed Or Not FileExists(mstrBackUpFileName) Then
								Select Case mintFailAction
									Case 0
										blnOkToContinue = True
									Case 1
										blnOkToContinue = False
									Case 2
										' Answering No stops the export; Yes keeps blnOkToContinue
										' True.
										If MsgBox(GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBBackUpFailedpromptMsg), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
											blnOkToContinue = False
										End If
								End Select
							End If
						End If
					End If
					' The temporary file is copied from FileName, so tables other than the five,
					' and their data, carry over to the result unchanged.
					If Not blnBackupNameCheckFailed Then
						mconAdoConnection = New ADODB.Connection
						Try
							CopyFile(FileName, mstrTempFileName)
							If FileExists(mstrTempFileName) Then
								' The opened connection becomes the catalog's, which CreateTables
								' and every Update method use for their commands.
								mconAdoConnection.Open(strConnectionString)
								objAdoCatalog.let_ActiveConnection(mconAdoConnection)
							Else
								strMessage = Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBInvalidDBFile1Msg), c_mstrDelimiter, FileName, , , CompareMethod.Text)
								strMessage = strMessage & vbNewLine & GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBInvalidDBFile2Msg)
								gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, "")
							End If
						Catch objException As System.Runtime.InteropServices.COMException
							Select Case objException.ErrorCode
								' This code while copying or opening is reported as a file whose
								' format is not recognised; other COM errors get the general
								' invalid-file report.
								Case c_mintConnectionFailed
									strMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBInvalidDBFile1Msg)
									strMessage = Replace(strMessage, c_mstrDelimiter, FileName, , , CompareMethod.Text)
									strMessage = strMessage & " The format isn't recognised."
									strReportMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBInvalidDBFile2Msg)
									gEventProgress.RaiseAnticipatedExceptionFromString(strMessage, strReportMessage)
									blnOkToContinue = False
								Case Else
									strMessage = Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBInvalidDBFile1Msg), c_mstrDelimiter, FileName, , , CompareMethod.Text)
									strMessage = strMessage & vbNewLine & GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBInvalidDBFile2Msg)
									gEventProgress.RaiseUnanticipatedException(strMessage, objException)
									blnOkToContinue = False
							End Select
						Catch objException As Exception
							strMessage = Replace(GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBInvalidDBFile1Msg), c_mstrDelimiter, FileName, , , CompareMethod.Text)
							strMessage = strMessage & vbNewLine & GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBInvalidDBFile2Msg)
							gEventProgress.RaiseUnanticipatedException(strMessage, objException)
							blnOkToContinue = False
						End Try
					End If
				Else
					' A read-only target stops the export before any backup, copy or connection.
					gEventProgress.RaiseAnticipatedExceptionFromString(GetResourceString(AssemblyConstants.enumResourceStringID.trIdO2DFileIsReadOnlyMsg), "")
					blnOkToContinue = False
				End If
			Else
				blnOkToContinue = True
				Try
					mconAdoConnection = New ADODB.Connection
					' Catalog.Create makes a new, empty database file at the temporary path and
					' opens the catalog on it.
					objAdoCatalog.Create(strConnectionString)
				Catch objException As Exception
					blnOkToContinue = False
					Throw objException
				End Try
			End If
			If Not blnOkToContinue Then
				ValidateDataBaseFile = False
				Exit Function
			End If
			' Tables are prepared only once the file is open; their result becomes this method's
			' result.
			If Not CreateTables(objAdoCatalog) Then
				ValidateDataBaseFile = False
				Exit Function
			End If
			ValidateDataBaseFile = True
		Catch objException As System.Runtime.InteropServices.COMException
			Select Case objException.ErrorCode
				Case Is = c_mintConnectionFailed, c_mintTableLockedError
					'Database file is being used by another user or error 2 oh 3 per your user defined error
					strMessage = GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg1Msg) & vbNewLine & GetResourceString(AssemblyConstants.enumResourceStringID.trIdclsDBFileLockedMsg2Msg)
					strMessage = Replace(strMessage, c_mstrError, FileName)
					gEventProgress.RaiseUnanticipatedException(strMessage, objException)
				Case Else
					Throw objException
			End Select
		Catch objException As Exception
			Throw objException
		Finally
		End Try
	End Function
	
	''' <summary>
	''' Doubles each double quote so the value can sit inside a double-quoted SQL literal, e.g. the
	''' text 2" pipe becomes 2"" pipe; single quotes are left alone.
	''' </summary>
	Private Function ValidateSQLStringValue(ByVal strString As String) As String
		Dim strTemp As String
		ValidateSQLStringValue = ""
		strTemp = Replace(strString, c_mstrDoubleQuote, c_mstrDoubleQuote & c_mstrDoubleQuote, , , CompareMethod.Text)
		ValidateSQLStringValue = strTemp
	End Function
	
	''' <summary>
	''' Builds the column lists and reads per-user settings from the application's key under
	''' HKEY_CURRENT_USER: five table names, the backup folder, the fail action and the prefix
	''' switch. Blank or missing values fall back to defaults, so an empty key gives tblActivity,
	''' tblNode, tblDeliverable, tblInput and tblOutput, no backup, fail action 0 and prefixed
	''' backup names.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mcolMainTable = New Collection
		' Order matters: ID must come first and UniqueID fifth, matching the value order built in
		' the Update methods.
		mcolMainTable.Add(c_strID,  ,  ,  )
		mcolMainTable.Add(c_strName,  ,  ,  )
		mcolMainTable.Add(c_strPageName,  ,  ,  )
		mcolMainTable.Add(c_strFullDrawingPath,  ,  ,  )
		mcolMainTable.Add(c_strUniqueID,  ,  ,  )
		mcolRelationsTable = New Collection
		mcolRelationsTable.Add(c_strID,  ,  ,  )
		mcolRelationsTable.Add(c_strActivityID,  ,  ,  )
		mcolRelationsTable.Add(c_strDeliverableID,  ,  ,  )
		
		
		Dim strTempTableName As String
		strTempTableName = ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Activity", "")
		strTempTableName = Trim(strTempTableName)
		If strTempTableName = "" Then
			strTempTableName = c_mstrtblActivity
		End If
		mstrtblActivity = strTempTableName
		
		strTempTableName = ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Node", "")
		strTempTableName = Trim(strTempTableName)
		If strTempTableName = "" Then
			strTempTableName = c_mstrtblNode
		End If
		mstrtblNode = strTempTableName
		
		strTempTableName = ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Deliverable", "")
		strTempTableName = Trim(strTempTableName)
		If strTempTableName = "" Then
			strTempTableName = c_mstrtblDeliverable
		End If
		mstrtblDeliverable = strTempTableName
		
		strTempTableName = ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Input", "")
		strTempTableName = Trim(strTempTableName)
		If strTempTableName = "" Then
			strTempTableName = c_mstrtblInput
		End If
		mstrtblInput = strTempTableName
		
		strTempTableName = ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database Output", "")
		strTempTableName = Trim(strTempTableName)
		If strTempTableName = "" Then
			strTempTableName = c_mstrtblOutput
		End If
		mstrtblOutput = strTempTableName
		
		strTempTableName = ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database BackupPath", "")
		mstrBackUpPath = Trim(strTempTableName)
		
		strTempTableName = ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database FailAction", "")
		If strTempTableName = "" Then
			strTempTableName = "0"
		End If
		Dim intTemp As Integer
		Try
			' A value that cannot be converted to a Short falls back to 0, i.e. carry on after a
			' failed backup.
			intTemp = CShort(strTempTableName) + 0
		Catch objException As Exception
			intTemp = 0
		End Try
		mintFailAction = intTemp
		
		
		strTempTableName = ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Database UsePrefix", "")
		strTempTableName = Trim(strTempTableName)
		If strTempTableName = "" Then
			strTempTableName = "1"
		End If
		Try
			' CBool then CShort maps true to -1 and false to 0, e.g. "1" -> True -> -1, which the
			' check below turns into 1; "0" gives 0 and leaves mblnUsePrefix False, and text that
			' is not a Boolean falls back to 1.
			intTemp = CShort(CBool(strTempTableName))
		Catch objException As Exception
			intTemp = 1
		End Try
		If intTemp < 0 Or intTemp > 0 Then
			intTemp = 1
		End If
		If intTemp = 1 Then
			mblnUsePrefix = True
		End If
	End Sub

	''' <summary>
	''' Reads the cancel flag from the shared progress object on every access, so the export loops
	''' see a cancel as soon as it is set.
	''' </summary>
	Private ReadOnly Property Cancelled() As Boolean
		Get
			Cancelled = gEventProgress.Cancelled
		End Get
	End Property
	
	''' <summary>
	''' Reads the settings first, then creates the empty locked-map set used by the Update methods.
	''' </summary>
	Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
		mencDuffMaps = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia
	End Sub
	
	
End Class
