' Stand-in for ADODB (Microsoft ActiveX Data Objects): Connection, Command, Recordset, Fields and DataTypeEnum as
' 001 clsDatabase calls them. The "Data Source" file of the connection string is a SQLite database (Mono.Data.Sqlite);
' the Access forms of the SQL sent (DELETE * FROM, "double-quoted" text) are translated, the rest is sent as written.
Imports System.Data.Common
Imports System.Runtime.InteropServices
Imports System.Text
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adBSTR = 8
        adBigInt = 20
        adVarWChar = 202
    End Enum

    Public Class Connection

        Friend SqliteConnection As SqliteConnection

        Public Property ConnectionString As String

        ''' <summary>
        ''' Opens the SQLite file named by the Data Source of ConnectionString. A file that is not a database fails
        ''' here as ADO does (E_FAIL), not at the first command.
        ''' </summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            ' UserID, Password and Options are ignored in this stub, while ADO hands them to the
            ' provider; only the Data Source entry of the connection string is used.
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim l_objBuilder As New DbConnectionStringBuilder
            l_objBuilder.ConnectionString = Me.ConnectionString
            Dim l_strFile As String = CStr(l_objBuilder("Data Source"))
            SqliteConnection = New SqliteConnection("Data Source=" & l_strFile & ";Version=3")
            Try
                SqliteConnection.Open()
                Using l_objCheck As SqliteCommand = SqliteConnection.CreateCommand()
                    l_objCheck.CommandText = "SELECT count(*) FROM sqlite_master"
                    l_objCheck.ExecuteScalar()
                End Using
            Catch l_objException As SqliteException
                SqliteConnection.Dispose()
                SqliteConnection = Nothing
                Throw New COMException(l_objException.Message, &H80004005)
            End Try
        End Sub

        Public Sub Close()
            If SqliteConnection IsNot Nothing Then
                SqliteConnection.Close()
                SqliteConnection.Dispose()
                SqliteConnection = Nothing
            End If
        End Sub

        ''' <summary>Runs Sql (Access forms translated) and returns its rows as a Recordset.</summary>
        Friend Function Execute(ByVal Sql As String) As Recordset
            Try
                Using l_objCommand As SqliteCommand = SqliteConnection.CreateCommand()
                    l_objCommand.CommandText = TranslateAccessSql(Sql)
                    Dim l_objTable As New DataTable
                    Using l_objReader As SqliteDataReader = l_objCommand.ExecuteReader()
                        l_objTable.Load(l_objReader)
                    End Using
                    ' A statement that returns no rows still gives an open, empty Recordset here
                    ' with EOF True, where ADO returns a closed one.
                    Return New Recordset(l_objTable)
                End Using
            Catch l_objException As SqliteException
                Throw ToComException(l_objException)
            End Try
        End Function

        ''' <summary>Runs a statement that returns no rows (used by ADOX).</summary>
        Friend Sub ExecuteNonQuery(ByVal Sql As String)
            Try
                Using l_objCommand As SqliteCommand = SqliteConnection.CreateCommand()
                    l_objCommand.CommandText = Sql
                    l_objCommand.ExecuteNonQuery()
                End Using
            Catch l_objException As SqliteException
                Throw ToComException(l_objException)
            End Try
        End Sub

        ''' <summary>A busy or locked database file is E_FAIL as with Access; any other error is an error in the command.</summary>
        Friend Shared Function ToComException(ByVal SqliteException As SqliteException) As COMException
            Select Case SqliteException.ErrorCode
                Case SQLiteErrorCode.Busy, SQLiteErrorCode.Locked, SQLiteErrorCode.ReadOnly, SQLiteErrorCode.CantOpen
                    Return New COMException(SqliteException.Message, &H80004005)
                Case Else
                    Return New COMException(SqliteException.Message, &H80040E14)
            End Select
        End Function

        ''' <summary>
        ''' Access SQL to SQLite: "DELETE * FROM" becomes "DELETE FROM" and "double-quoted" text literals become
        ''' 'single-quoted'; [bracketed] names and 'single-quoted' literals pass as written.
        ''' </summary>
        Friend Shared Function TranslateAccessSql(ByVal Sql As String) As String
            Dim l_strSql As String = Text.RegularExpressions.Regex.Replace(Sql, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim l_objResult As New StringBuilder
            Dim l_intPos As Integer = 0
            Do While l_intPos < l_strSql.Length
                Dim l_chrThis As Char = l_strSql(l_intPos)
                Select Case l_chrThis
                    Case "["c, "'"c
                        Dim l_chrClose As Char = If(l_chrThis = "["c, "]"c, "'"c)
                        Dim l_intEnd As Integer = l_strSql.IndexOf(l_chrClose, l_intPos + 1)
                        Do While l_chrClose = "'"c AndAlso l_intEnd >= 0 AndAlso l_intEnd + 1 < l_strSql.Length AndAlso l_strSql(l_intEnd + 1) = "'"c
                            l_intEnd = l_strSql.IndexOf(l_chrClose, l_intEnd + 2)
                        Loop
                        If l_intEnd < 0 Then l_intEnd = l_strSql.Length - 1
                        l_objResult.Append(l_strSql, l_intPos, l_intEnd - l_intPos + 1)
                        l_intPos = l_intEnd + 1
                    Case """"c
                        Dim l_objText As New StringBuilder
                        l_intPos += 1
                        Do While l_intPos < l_strSql.Length
                            If l_strSql(l_intPos) = """"c Then
                                If l_intPos + 1 < l_strSql.Length AndAlso l_strSql(l_intPos + 1) = """"c Then
                                    l_objText.Append(""""c)
                                    l_intPos += 2
                                Else
                                    l_intPos += 1
                                    Exit Do
                                End If
                            Else
                                l_objText.Append(l_strSql(l_intPos))
                                l_intPos += 1
                            End If
                        Loop
                        l_objResult.Append("'"c).Append(l_objText.ToString().Replace("'", "''")).Append("'"c)
                    Case Else
                        l_objResult.Append(l_chrThis)
                        l_intPos += 1
                End Select
            Loop
            Return l_objResult.ToString()
        End Function

    End Class

    Public Class Command

        Public Property ActiveConnection As Connection

        Public Property CommandText As String

        Public Function Execute() As Recordset
            Return ActiveConnection.Execute(CommandText)
        End Function

    End Class

    ''' <summary>The rows a command returned, read forward from the first.</summary>
    Public Class Recordset

        Private m_objTable As DataTable
        Private m_intPosition As Integer

        Friend Sub New(ByVal Table As DataTable)
            m_objTable = Table
            m_intPosition = 0
        End Sub

        Public ReadOnly Property BOF As Boolean
            Get
                Return m_objTable.Rows.Count = 0
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return m_intPosition >= m_objTable.Rows.Count
            End Get
        End Property

        Public Sub MoveFirst()
            m_intPosition = 0
        End Sub

        ''' <summary>
        ''' MoveNext past the end only raises the position here, while ADO raises an error when EOF
        ''' is already True.
        ''' </summary>
        Public Sub MoveNext()
            m_intPosition += 1
        End Sub

        ''' <summary>
        ''' Reading Fields at EOF fails here with the .NET row-index error, not ADO's error that BOF
        ''' or EOF is True.
        ''' </summary>
        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(m_objTable.Rows(m_intPosition))
            End Get
        End Property

        ''' <summary>
        ''' Close leaves an empty but usable recordset here, so BOF and EOF read True afterwards,
        ''' while ADO raises an error when a closed recordset is used.
        ''' </summary>
        Public Sub Close()
            m_objTable = New DataTable
        End Sub

    End Class

    Public Class Fields

        Private ReadOnly m_objRow As DataRow

        Friend Sub New(ByVal Row As DataRow)
            m_objRow = Row
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return New Field(m_objRow, Index)
            End Get
        End Property

    End Class

    Public Class Field

        Private ReadOnly m_objRow As DataRow
        Private ReadOnly m_objIndex As Object

        Friend Sub New(ByVal Row As DataRow, ByVal Index As Object)
            m_objRow = Row
            m_objIndex = Index
        End Sub

        Public ReadOnly Property Value As Object
            Get
                Return If(TypeOf m_objIndex Is String, m_objRow(CStr(m_objIndex)), m_objRow(CInt(m_objIndex)))
            End Get
        End Property

    End Class

End Namespace
