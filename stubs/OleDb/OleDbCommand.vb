' Stand-in for System.Data.OleDb (Jet 4.0 provider): OleDbCommand, OleDbParameter and OleDbParameterCollection.
' The command text is Jet SQL; JetSql translates it for SQLite when the command runs. Parameters (? or @name) are
' bound by position, as Jet binds them.
Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Inherits Common.DbCommand
        Implements ICloneable

        Private mText As String = ""
        Private mConnection As OleDbConnection
        Private mTransaction As OleDbTransaction
        Private ReadOnly mParameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            mConnection = connection
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection, transaction As OleDbTransaction)
            Me.New(cmdText, connection)
            mTransaction = transaction
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return mText
            End Get
            Set(value As String)
                mText = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' CommandTimeout is never read when the command runs: Build sets the SQLite command's
        ''' timeout to OleDbConnection.LockWaitSeconds instead. A negative value is stored here,
        ''' where the real OleDbCommand throws ArgumentException.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer = 30
        ''' <summary>
        ''' CommandType is never consulted: the text is always translated as Jet SQL, so
        ''' StoredProcedure and TableDirect do not behave as they do with the real OleDbCommand.
        ''' </summary>
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean = True
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.Both

        Public Shadows Property Connection As OleDbConnection
            Get
                Return mConnection
            End Get
            Set(value As OleDbConnection)
                mConnection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As Common.DbConnection
            Get
                Return mConnection
            End Get
            Set(value As Common.DbConnection)
                mConnection = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Public Shadows Property Transaction As OleDbTransaction
            Get
                Return mTransaction
            End Get
            Set(value As OleDbTransaction)
                mTransaction = value
            End Set
        End Property

        Protected Overrides Property DbTransaction As Common.DbTransaction
            Get
                Return mTransaction
            End Get
            Set(value As Common.DbTransaction)
                mTransaction = DirectCast(value, OleDbTransaction)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As Common.DbParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Public Shadows Function CreateParameter() As OleDbParameter
            Return New OleDbParameter()
        End Function

        Protected Overrides Function CreateDbParameter() As Common.DbParameter
            Return CreateParameter()
        End Function

        ''' <summary>
        ''' Does nothing, whereas the real Cancel tries to stop a running command.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Prepares nothing and checks no connection; the real Prepare throws
        ''' InvalidOperationException when Connection is not set or not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' Copies only the text, connection, transaction, timeout and parameters; the real
            ' clone also carries CommandType, DesignTimeVisible and UpdatedRowSource.
            Dim c As New OleDbCommand(mText, mConnection, mTransaction)
            c.CommandTimeout = CommandTimeout
            For Each p As OleDbParameter In mParameters
                c.Parameters.Add(DirectCast(p.Clone(), OleDbParameter))
            Next
            Return c
        End Function

        ' The SQLite command for this text (parameter values written in), under the connection's transaction.
        Private Function Build() As Mono.Data.Sqlite.SqliteCommand
            If mConnection Is Nothing OrElse mConnection.State <> ConnectionState.Open Then Throw New InvalidOperationException("コマンドを実行するには、開いている有効な Connection が必要です。")
            Dim sql As String = JetSql.Translate(mText, mConnection,
                Function(k)
                    If k >= mParameters.Count Then Throw JetSql.Failure("1 つ以上の必要なパラメータの値が設定されていません。", -1)
                    Return JetSql.Literal(mParameters(k))
                End Function)
            If mConnection.Pending IsNot Nothing Then mConnection.Pending.Begin()
            Dim cmd As Mono.Data.Sqlite.SqliteCommand = mConnection.Inner().CreateCommand()
            cmd.CommandText = sql
            cmd.CommandTimeout = OleDbConnection.LockWaitSeconds
            Return cmd
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using cmd As Mono.Data.Sqlite.SqliteCommand = Build()
                Try
                    Return cmd.ExecuteNonQuery()
                Catch ex As Mono.Data.Sqlite.SqliteException
                    Throw JetSql.Failure(ex)
                End Try
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using r As OleDbDataReader = ExecuteReader()
                If r.FieldCount > 0 AndAlso r.Read() Then Return r.GetValue(0)
            End Using
            Return Nothing
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Dim cmd As Mono.Data.Sqlite.SqliteCommand = Build()
            Try
                Return New OleDbDataReader(cmd.ExecuteReader(behavior), cmd, behavior, mConnection)
            Catch ex As Mono.Data.Sqlite.SqliteException
                cmd.Dispose()
                Throw JetSql.Failure(ex)
            End Try
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As Common.DbDataReader
            Return ExecuteReader(behavior)
        End Function

    End Class

    Public NotInheritable Class OleDbParameter
        Inherits Common.DbParameter
        Implements ICloneable

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Overrides Property DbType As DbType = DbType.String
        ''' <summary>
        ''' Setting Value leaves DbType at String here, whereas the real OleDbParameter infers its
        ''' type from the value when none was set.
        ''' </summary>
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.String
        End Sub

        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

        Public Overrides Function ToString() As String
            Return ParameterName
        End Function

    End Class

    Public NotInheritable Class OleDbParameterCollection
        Inherits Common.DbParameterCollection

        Private ReadOnly mList As New List(Of OleDbParameter)

        Friend Sub New()
        End Sub

        Default Public Shadows Property Item(index As Integer) As OleDbParameter
            Get
                Return mList(index)
            End Get
            Set(value As OleDbParameter)
                mList(index) = value
            End Set
        End Property

        Default Public Shadows Property Item(parameterName As String) As OleDbParameter
            Get
                Return mList(Find(parameterName))
            End Get
            Set(value As OleDbParameter)
                mList(Find(parameterName)) = value
            End Set
        End Property

        Private Function Find(parameterName As String) As Integer
            Dim i As Integer = IndexOf(parameterName)
            If i < 0 Then Throw New IndexOutOfRangeException("パラメータ '" & parameterName & "' はこのコレクションにありません。")
            Return i
        End Function

        Public Overloads Function Add(value As OleDbParameter) As OleDbParameter
            ' Accepts Nothing, and a parameter already in this or another collection, where the
            ' real Add throws ArgumentNullException or ArgumentException.
            mList.Add(value)
            Return value
        End Function

        Public Overrides Function Add(value As Object) As Integer
            mList.Add(DirectCast(value, OleDbParameter))
            Return mList.Count - 1
        End Function

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, value))
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            mList.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(mList, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return mList
            End Get
        End Property

        Public Overrides Function GetEnumerator() As IEnumerator
            Return mList.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(index As Integer) As Common.DbParameter
            Return mList(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As Common.DbParameter
            Return Item(parameterName)
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return mList.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return mList.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            mList.Insert(index, DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            ' A parameter that is not in the list is silently ignored here; the real Remove throws
            ' ArgumentException.
            mList.Remove(DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            mList.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            mList.RemoveAt(Find(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(index As Integer, value As Common.DbParameter)
            mList(index) = DirectCast(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As Common.DbParameter)
            mList(Find(parameterName)) = DirectCast(value, OleDbParameter)
        End Sub

    End Class

End Namespace
