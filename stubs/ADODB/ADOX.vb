' Stand-in for ADOX (Microsoft ADO Ext. for DDL and Security): Catalog, Tables, Table, Columns, Column, Indexes and
' Index as 001 clsDatabase calls them, making the tables of the SQLite file an ADODB.Connection of this stand-in opens.
Imports System.Runtime.InteropServices

Namespace ADOX

    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adBSTR = 8
        adBigInt = 20
        adVarWChar = 202
    End Enum

    Public Enum ColumnAttributesEnum
        adColFixed = 1
        adColNullable = 2
    End Enum

    Public Class Catalog

        Private m_objConnection As ADODB.Connection
        Private ReadOnly m_objTables As Tables

        Public Sub New()
            m_objTables = New Tables(Me)
        End Sub

        Public Property ActiveConnection As Object
            Get
                Return m_objConnection
            End Get
            Set(ByVal Value As Object)
                m_objConnection = DirectCast(Value, ADODB.Connection)
            End Set
        End Property

        Public Sub let_ActiveConnection(ByVal Connection As Object)
            ActiveConnection = Connection
        End Sub

        Friend ReadOnly Property Connection As ADODB.Connection
            Get
                Return m_objConnection
            End Get
        End Property

        ''' <summary>Creates a new, empty database at the Data Source of ConnectionString and connects to it.</summary>
        Public Function Create(ByVal ConnectionString As String) As Object
            Dim l_objBuilder As New System.Data.Common.DbConnectionStringBuilder
            l_objBuilder.ConnectionString = ConnectionString
            Dim l_strFile As String = CStr(l_objBuilder("Data Source"))
            If IO.File.Exists(l_strFile) Then Throw New COMException("Database already exists.", &H80040E17)
            Mono.Data.Sqlite.SqliteConnection.CreateFile(l_strFile)
            Dim l_objConnection As New ADODB.Connection
            l_objConnection.Open(ConnectionString)
            ActiveConnection = l_objConnection
            Return l_objConnection
        End Function

        Public ReadOnly Property Tables As Tables
            Get
                Return m_objTables
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The tables of the catalog's database. A table appended with no columns yet is held here until its first
    ''' column is appended, since SQLite makes no table without columns.
    ''' </summary>
    Public Class Tables

        Private ReadOnly m_objCatalog As Catalog
        Private ReadOnly m_colPending As New Dictionary(Of String, Table)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal Catalog As Catalog)
            m_objCatalog = Catalog
        End Sub

        ''' <summary>The named table; a missing one fails as ADO's "item cannot be found in the collection".</summary>
        Default Public ReadOnly Property Item(ByVal Name As String) As Table
            Get
                If m_colPending.ContainsKey(Name) Then Return m_colPending(Name)
                Dim l_objRows As ADODB.Recordset = m_objCatalog.Connection.Execute("SELECT name FROM sqlite_master WHERE type = 'table' AND name = '" & Name.Replace("'", "''") & "' COLLATE NOCASE")
                If l_objRows.EOF Then Throw New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", &H800A0CC1)
                Dim l_objTable As New Table
                l_objTable.Name = CStr(l_objRows.Fields("name").Value)
                l_objTable.ParentCatalog = m_objCatalog
                l_objTable.Created = True
                Return l_objTable
            End Get
        End Property

        Public Sub Append(ByVal Item As Object)
            Dim l_objTable As Table = DirectCast(Item, Table)
            l_objTable.ParentCatalog = m_objCatalog
            l_objTable.Appended = True
            If l_objTable.Columns.Pending.Count = 0 Then
                m_colPending(l_objTable.Name) = l_objTable
            Else
                l_objTable.Create()
            End If
        End Sub

        Friend Sub Created(ByVal Table As Table)
            m_colPending.Remove(Table.Name)
        End Sub

    End Class

    Public Class Table

        Private ReadOnly m_objColumns As Columns
        Private ReadOnly m_objIndexes As Indexes

        Public Sub New()
            m_objColumns = New Columns(Me)
            m_objIndexes = New Indexes(Me)
        End Sub

        Public Property Name As String

        Public Property ParentCatalog As Catalog

        Public ReadOnly Property Columns As Columns
            Get
                Return m_objColumns
            End Get
        End Property

        Public ReadOnly Property Indexes As Indexes
            Get
                Return m_objIndexes
            End Get
        End Property

        ''' <summary>True once the table is appended to its catalog's tables.</summary>
        Friend Property Appended As Boolean

        ''' <summary>True once the table stands in the database.</summary>
        Friend Property Created As Boolean

        Friend ReadOnly Property Connection As ADODB.Connection
            Get
                Return ParentCatalog.Connection
            End Get
        End Property

        ''' <summary>Creates the table in the database with the columns appended so far.</summary>
        Friend Sub Create()
            Dim l_colDefinitions As New List(Of String)
            For Each l_objColumn As Column In m_objColumns.Pending
                l_colDefinitions.Add(l_objColumn.Definition)
            Next
            Connection.ExecuteNonQuery("CREATE TABLE [" & Name & "] (" & String.Join(", ", l_colDefinitions) & ")")
            m_objColumns.Pending.Clear()
            Created = True
            ParentCatalog.Tables.Created(Me)
        End Sub

    End Class

    Public Class Columns

        Private ReadOnly m_objTable As Table
        Friend ReadOnly Pending As New List(Of Column)

        Friend Sub New(ByVal Table As Table)
            m_objTable = Table
        End Sub

        ''' <summary>The named column; a missing one fails with E_FAIL.</summary>
        Default Public ReadOnly Property Item(ByVal Name As String) As Column
            Get
                If m_objTable.Created Then
                    Dim l_objRows As ADODB.Recordset = m_objTable.Connection.Execute("PRAGMA table_info([" & m_objTable.Name & "])")
                    Do While Not l_objRows.EOF
                        If String.Equals(CStr(l_objRows.Fields("name").Value), Name, StringComparison.OrdinalIgnoreCase) Then
                            Dim l_objColumn As New Column
                            l_objColumn.Name = CStr(l_objRows.Fields("name").Value)
                            l_objColumn.ParentCatalog = m_objTable.ParentCatalog
                            Return l_objColumn
                        End If
                        l_objRows.MoveNext()
                    Loop
                Else
                    For Each l_objColumn As Column In Pending
                        If String.Equals(l_objColumn.Name, Name, StringComparison.OrdinalIgnoreCase) Then Return l_objColumn
                    Next
                End If
                Throw New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", &H80004005)
            End Get
        End Property

        ''' <summary>Adds the column (a Column, or a name of the given Type) to the table.</summary>
        Public Sub Append(ByVal Item As Object, Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal DefinedSize As Integer = 0)
            Dim l_objColumn As Column
            If TypeOf Item Is Column Then
                l_objColumn = DirectCast(Item, Column)
            Else
                l_objColumn = New Column
                l_objColumn.Name = CStr(Item)
                l_objColumn.Type = Type
            End If
            If m_objTable.Created Then
                m_objTable.Connection.ExecuteNonQuery("ALTER TABLE [" & m_objTable.Name & "] ADD COLUMN " & l_objColumn.Definition)
            Else
                Pending.Add(l_objColumn)
                If m_objTable.Appended Then m_objTable.Create()
            End If
        End Sub

    End Class

    Public Class Column

        Private m_intType As DataTypeEnum = DataTypeEnum.adVarWChar

        Public Property Name As String

        Public Property ParentCatalog As Catalog

        Public Property Attributes As ColumnAttributesEnum

        ''' <summary>The column type; adEmpty is no type and fails as in ADOX.</summary>
        Public Property Type As DataTypeEnum
            Get
                Return m_intType
            End Get
            Set(ByVal Value As DataTypeEnum)
                If Value = DataTypeEnum.adEmpty Then Throw New COMException("Type is invalid.", &H800A0BB9)
                m_intType = Value
            End Set
        End Property

        ''' <summary>The SQLite column definition: whole-number types are INTEGER, the rest TEXT.</summary>
        Friend ReadOnly Property Definition As String
            Get
                Select Case m_intType
                    Case DataTypeEnum.adInteger, DataTypeEnum.adBigInt, DataTypeEnum.adSmallInt
                        Return "[" & Name & "] INTEGER"
                    Case Else
                        Return "[" & Name & "] TEXT"
                End Select
            End Get
        End Property

    End Class

    Public Class Indexes

        Private ReadOnly m_objTable As Table

        Friend Sub New(ByVal Table As Table)
            m_objTable = Table
        End Sub

        ''' <summary>
        ''' Creates the index; a primary key or unique index becomes a unique SQLite index. An Access index name
        ''' belongs to its table, a SQLite one to the database: the table name goes before it.
        ''' </summary>
        Public Sub Append(ByVal Item As Object)
            Dim l_objIndex As Index = DirectCast(Item, Index)
            Dim l_colNames As New List(Of String)
            For Each l_strName As String In l_objIndex.Columns.Names
                l_colNames.Add("[" & l_strName & "]")
            Next
            m_objTable.Connection.ExecuteNonQuery("CREATE " & If(l_objIndex.PrimaryKey OrElse l_objIndex.Unique, "UNIQUE ", "") & "INDEX [" & m_objTable.Name & "." & l_objIndex.Name & "] ON [" & m_objTable.Name & "] (" & String.Join(", ", l_colNames) & ")")
        End Sub

    End Class

    Public Class Index

        Public Property Name As String

        Public Property PrimaryKey As Boolean

        Public Property Unique As Boolean

        Public ReadOnly Property Columns As New IndexColumns

    End Class

    ''' <summary>The column names of an index.</summary>
    Public Class IndexColumns

        Friend ReadOnly Names As New List(Of String)

        Public Sub Append(ByVal Item As Object, Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal DefinedSize As Integer = 0)
            Names.Add(CStr(Item))
        End Sub

    End Class

End Namespace
