' Stand-in for System.Data.OleDb with the Jet 4.0 provider (Mono's System.Data.OleDb only throws
' NotImplementedException): OleDbConnection, OleDbConnectionStringBuilder, OleDbTransaction and OleDbSchemaGuid.
' The Data Source of the Jet connection string is an SQLite file, opened through Mono.Data.Sqlite; the provider and
' password keys are accepted and not used. The program's own type wins over System.Data's of the same name.
Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits Common.DbConnection
        Implements ICloneable

        Private mConnectionString As String = ""
        Private mSqlite As Mono.Data.Sqlite.SqliteConnection
        Private ReadOnly mAttached As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Friend Pending As OleDbTransaction
        ' Definitions of the saved queries written through, by name (Nothing for a table).
        Friend ReadOnly Views As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ' How long a statement waits for another connection's lock before it fails the way Jet does.
        Friend Const LockWaitSeconds As Integer = 3

        Shared Sub New()
            JetSql.Register()
        End Sub

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return mConnectionString
            End Get
            Set(value As String)
                If State <> ConnectionState.Closed Then Throw New InvalidOperationException("接続が開いている間は ConnectionString を変更できません。")
                ' Parsed now, so that a malformed string fails here, as with Jet.
                Dim check As New OleDbConnectionStringBuilder(If(value, ""))
                mConnectionString = If(value, "")
            End Set
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return New OleDbConnectionStringBuilder(mConnectionString).DataSource
            End Get
        End Property

        Public ReadOnly Property Provider As String
            Get
                Return New OleDbConnectionStringBuilder(mConnectionString).Provider
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' A fixed string, returned even while the connection is closed, where the real
                ' ServerVersion asks the provider and throws InvalidOperationException on a closed
                ' connection.
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(mSqlite Is Nothing, ConnectionState.Closed, mSqlite.State)
            End Get
        End Property

        Public Overrides Sub Open()
            If State <> ConnectionState.Closed Then Throw New InvalidOperationException("接続は既に開いています。")
            Dim path As String = JetSql.FilePath(DataSource)
            If path = "" OrElse Not IO.File.Exists(path) Then
                If path <> "" AndAlso Not IO.Directory.Exists(IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))) Then
                    Throw JetSql.Failure("'" & DataSource & "' は正しいパスではありません。", -1811, "3044")
                End If
                Throw JetSql.Failure("ファイル '" & DataSource & "' が見つかりません。", -1811, "3024")
            End If
            Dim b As New Mono.Data.Sqlite.SqliteConnectionStringBuilder()
            b.DataSource = path
            b("FailIfMissing") = "True"
            Dim c As New Mono.Data.Sqlite.SqliteConnection(b.ConnectionString)
            Try
                c.Open()
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw JetSql.Failure(ex)
            End Try
            mSqlite = c
            OnStateChange(New StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open))
        End Sub

        Public Overrides Sub Close()
            If mSqlite Is Nothing Then Return
            Pending = Nothing
            mAttached.Clear()
            Views.Clear()
            mSqlite.Dispose()
            mSqlite = Nothing
            OnStateChange(New StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException("Jet の接続ではデータベースを変更できません。")
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Return New OleDbConnection(mConnectionString)
        End Function

        Public Shared Sub ReleaseObjectPool()
            Mono.Data.Sqlite.SqliteConnection.ClearAllPools()
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return DirectCast(BeginDbTransaction(IsolationLevel.ReadCommitted), OleDbTransaction)
        End Function

        Public Shadows Function BeginTransaction(isolationLevel As IsolationLevel) As OleDbTransaction
            Return DirectCast(BeginDbTransaction(isolationLevel), OleDbTransaction)
        End Function

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As Common.DbTransaction
            Inner()
            If Pending IsNot Nothing Then Throw New InvalidOperationException("OleDbConnection は並列トランザクションをサポートしていません。")
            Pending = New OleDbTransaction(Me, isolationLevel)
            Return Pending
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As Common.DbCommand
            Return CreateCommand()
        End Function

        ' Tables (TABLE, VIEW for saved select queries, SYSTEM TABLE) and Columns, with OLE DB's restriction order.
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            Dim r(3) As String
            If restrictions IsNot Nothing Then
                For i As Integer = 0 To Math.Min(3, restrictions.Length - 1)
                    If restrictions(i) IsNot Nothing AndAlso Not TypeOf restrictions(i) Is DBNull Then r(i) = CStr(restrictions(i))
                Next
            End If
            ' Only the Tables and Columns schemas are answered, and every other Guid throws
            ' ArgumentException, unlike the real provider, which serves many more OleDbSchemaGuid
            ' rowsets.
            If schema = OleDbSchemaGuid.Tables Then Return SchemaTables(r(2), r(3))
            If schema = OleDbSchemaGuid.Columns Then Return SchemaColumns(r(2), r(3))
            Throw New ArgumentException("このスキーマはサポートされていません: " & schema.ToString())
        End Function

        Public Overrides Function GetSchema(collectionName As String, restrictionValues As String()) As DataTable
            ' Only the Tables and Columns collections are known here; the real GetSchema also
            ' answers MetaDataCollections, Indexes and others.
            Select Case If(collectionName, "").ToUpperInvariant()
                Case "TABLES" : Return GetOleDbSchemaTable(OleDbSchemaGuid.Tables, restrictionValues)
                Case "COLUMNS" : Return GetOleDbSchemaTable(OleDbSchemaGuid.Columns, restrictionValues)
            End Select
            Throw New ArgumentException("要求されたコレクション (" & collectionName & ") はサポートされていません。")
        End Function

        Public Overrides Function GetSchema(collectionName As String) As DataTable
            Return GetSchema(collectionName, Nothing)
        End Function

        Private Function SchemaTables(name As String, type As String) As DataTable
            ' Gives five columns; the real Tables rowset also has TABLE_GUID, TABLE_PROPID,
            ' DATE_CREATED and DATE_MODIFIED.
            Dim dt As New DataTable("Tables")
            For Each c As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE", "DESCRIPTION"}
                dt.Columns.Add(c, GetType(String))
            Next
            Using cmd As Mono.Data.Sqlite.SqliteCommand = Inner().CreateCommand()
                cmd.CommandText = "SELECT name, type FROM sqlite_master WHERE type IN ('table','view') ORDER BY name"
                Using rd As Mono.Data.Sqlite.SqliteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim n As String = rd.GetString(0)
                        Dim ty As String = If(rd.GetString(1) = "view", "VIEW", If(n.StartsWith("sqlite_"), "SYSTEM TABLE", "TABLE"))
                        If (name Is Nothing OrElse String.Equals(name, n, StringComparison.OrdinalIgnoreCase)) AndAlso (type Is Nothing OrElse type = ty) Then
                            dt.Rows.Add(Nothing, Nothing, n, ty, Nothing)
                        End If
                    End While
                End Using
            End Using
            Return dt
        End Function

        Private Function SchemaColumns(table As String, column As String) As DataTable
            Dim dt As New DataTable("Columns")
            For Each c As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME", "ORDINAL_POSITION", "IS_NULLABLE", "DATA_TYPE"}
                ' DATA_TYPE holds the SQLite declared type as text, where the real Columns rowset
                ' gives a numeric OLE DB type code and has many more columns.
                dt.Columns.Add(c, If(c = "ORDINAL_POSITION", GetType(Long), If(c = "IS_NULLABLE", GetType(Boolean), GetType(String))))
            Next
            For Each t As DataRow In SchemaTables(table, Nothing).Rows
                Using cmd As Mono.Data.Sqlite.SqliteCommand = Inner().CreateCommand()
                    cmd.CommandText = "PRAGMA table_info([" & CStr(t("TABLE_NAME")) & "])"
                    Using rd As Mono.Data.Sqlite.SqliteDataReader = cmd.ExecuteReader()
                        While rd.Read()
                            If column Is Nothing OrElse String.Equals(column, rd.GetString(1), StringComparison.OrdinalIgnoreCase) Then
                                dt.Rows.Add(Nothing, Nothing, t("TABLE_NAME"), rd.GetString(1), rd.GetInt64(0) + 1, rd.GetInt64(3) = 0, rd.GetValue(2))
                            End If
                        End While
                    End Using
                End Using
            Next
            Return dt
        End Function

        ' The open SQLite connection.
        Friend Function Inner() As Mono.Data.Sqlite.SqliteConnection
            If mSqlite Is Nothing OrElse mSqlite.State <> ConnectionState.Open Then Throw New InvalidOperationException("接続が開いていません。")
            Return mSqlite
        End Function

        Friend Function Scalar(sql As String, ParamArray values() As Object) As Object
            Using cmd As Mono.Data.Sqlite.SqliteCommand = Inner().CreateCommand()
                cmd.CommandText = sql
                cmd.CommandTimeout = LockWaitSeconds
                For i As Integer = 0 To values.Length - 1
                    Dim p As Mono.Data.Sqlite.SqliteParameter = cmd.CreateParameter()
                    p.ParameterName = "@p" & (i + 1)
                    p.Value = values(i)
                    cmd.Parameters.Add(p)
                Next
                Try
                    Return cmd.ExecuteScalar()
                Catch ex As Mono.Data.Sqlite.SqliteException
                    Throw JetSql.Failure(ex)
                End Try
            End Using
        End Function

        ' Another .mdb named in the SQL ([path].[table]) is attached under a name of its own.
        Friend Function Attach(path As String) As String
            Dim name As String = Nothing
            ' The connection's own file is its main schema: attached a second time, the two would lock each other.
            If String.Equals(IO.Path.GetFullPath(path), IO.Path.GetFullPath(JetSql.FilePath(DataSource))) Then Return "main"
            If Not mAttached.TryGetValue(path, name) Then
                If Not IO.File.Exists(path) Then Throw JetSql.Failure("ファイル '" & path & "' が見つかりません。", -1811, "3024")
                name = "jet" & (mAttached.Count + 1)
                Scalar("ATTACH DATABASE @p1 AS " & name, path)
                mAttached(path) = name
            End If
            Return name
        End Function

    End Class

    Public NotInheritable Class OleDbConnectionStringBuilder
        Inherits Common.DbConnectionStringBuilder

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property DataSource As String
            Get
                Return Value("Data Source")
            End Get
            Set(value As String)
                Me("Data Source") = value
            End Set
        End Property

        Public Property Provider As String
            Get
                Return Value("Provider")
            End Get
            Set(value As String)
                Me("Provider") = value
            End Set
        End Property

        Private Function Value(key As String) As String
            Dim v As Object = Nothing
            Return If(TryGetValue(key, v), CStr(v), "")
        End Function

    End Class

    ' Jet takes its locks when it writes; the SQLite transaction begins (IMMEDIATE, so that two writers queue rather than
    ' deadlock) with the first statement sent under it. Every isolation level asked for, Snapshot included, gets this.
    Public NotInheritable Class OleDbTransaction
        Inherits Common.DbTransaction

        Private mConnection As OleDbConnection
        Private ReadOnly mLevel As IsolationLevel
        Private mBegun As Boolean

        Friend Sub New(connection As OleDbConnection, level As IsolationLevel)
            mConnection = connection
            mLevel = level
        End Sub

        Public Shadows ReadOnly Property Connection As OleDbConnection
            Get
                Return mConnection
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As Common.DbConnection
            Get
                Return mConnection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return mLevel
            End Get
        End Property

        ''' <summary>
        ''' This Begin is internal and starts the SQLite transaction on first use. It is not the
        ''' real public OleDbTransaction.Begin, which opens a nested transaction and returns it.
        ''' </summary>
        Friend Sub Begin()
            If mBegun Then Return
            mConnection.Scalar("BEGIN IMMEDIATE")
            mBegun = True
        End Sub

        Public Overrides Sub Commit()
            Finish("COMMIT")
        End Sub

        Public Overrides Sub Rollback()
            Finish("ROLLBACK")
        End Sub

        Private Sub Finish(sql As String)
            If mConnection Is Nothing OrElse mConnection.Pending IsNot Me Then Throw New InvalidOperationException("この OleDbTransaction は完了しています。使用できません。")
            ' A commit that fails (locked) leaves the transaction open for a rollback.
            If mBegun Then mConnection.Scalar(sql)
            mConnection.Pending = Nothing
            mConnection = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso mConnection IsNot Nothing AndAlso mConnection.Pending Is Me AndAlso mConnection.State = ConnectionState.Open Then Rollback()
            MyBase.Dispose(disposing)
        End Sub

    End Class

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

End Namespace
