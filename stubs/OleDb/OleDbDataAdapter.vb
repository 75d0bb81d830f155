' Stand-in for System.Data.OleDb (Jet 4.0 provider): OleDbDataReader, OleDbDataAdapter and OleDbCommandBuilder.
' The reader gives each column the CLR type Jet gives it (Byte, Short, Integer for Jet's Long, COUNT as Integer, dates
' as Date); the adapter and builder are the framework's DbDataAdapter and DbCommandBuilder over these commands.
Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataReader
        Inherits Common.DbDataReader

        Private ReadOnly mReader As Mono.Data.Sqlite.SqliteDataReader
        Private ReadOnly mCommand As Mono.Data.Sqlite.SqliteCommand
        Private ReadOnly mBehavior As CommandBehavior
        Private ReadOnly mConnection As OleDbConnection
        Private mTypes() As Type
        Private mAhead As Integer   ' 1: the first row has been read ahead, 2: the read ahead found no row

        Friend Sub New(reader As Mono.Data.Sqlite.SqliteDataReader, command As Mono.Data.Sqlite.SqliteCommand, behavior As CommandBehavior, connection As OleDbConnection)
            mReader = reader : mCommand = command : mBehavior = behavior : mConnection = connection
            Describe()
        End Sub

        ' SQLite knows the type of an expression column only from its values, so the first row is read ahead for them.
        Private Sub Describe()
            mAhead = 0
            ReDim mTypes(mReader.FieldCount - 1)
            For i As Integer = 0 To mTypes.Length - 1
                mTypes(i) = JetSql.JetType(mReader.GetDataTypeName(i))
                If mTypes(i) IsNot Nothing Then Continue For
                If mAhead = 0 AndAlso (mBehavior And CommandBehavior.SchemaOnly) = 0 Then mAhead = If(Step_(), 1, 2)
                ' A column SQLite cannot type takes the type of the first row's value, and Object
                ' when the query gives no rows or runs with SchemaOnly; the real reader takes
                ' column types from the provider's metadata rather than from a row.
                mTypes(i) = If(mAhead = 1, JetSql.ValueType(mReader.GetValue(i)), GetType(Object))
            Next
        End Sub

        Private Function Step_() As Boolean
            Try
                Return mReader.Read()
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw JetSql.Failure(ex)
            End Try
        End Function

        Public Overrides Function Read() As Boolean
            If mAhead = 1 Then mAhead = 0 : Return True
            If mAhead = 2 Then Return False
            Return Step_()
        End Function

        Public Overrides Function NextResult() As Boolean
            Try
                If Not mReader.NextResult() Then Return False
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw JetSql.Failure(ex)
            End Try
            Describe()
            Return True
        End Function

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return If(mAhead = 0, mReader.HasRows, mAhead = 1)
            End Get
        End Property

        Public Overrides Sub Close()
            If mReader.IsClosed Then Return
            mReader.Close()
            mCommand.Dispose()
            If (mBehavior And CommandBehavior.CloseConnection) <> 0 Then mConnection.Close()
        End Sub

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Dim v As Object
            Try
                v = mReader.GetValue(ordinal)
            Catch ex As FormatException
                ' Text Jet took as a date when it was written ('1900/01/01 8:00'); SQLite kept the text.
                v = mReader.GetString(ordinal)
            End Try
            If mTypes(ordinal) Is GetType(Object) Then Return JetSql.ToType(v, JetSql.ValueType(v))
            Return JetSql.ToType(v, mTypes(ordinal))
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return mTypes(ordinal)
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Dim dt As DataTable = mReader.GetSchemaTable()
            For Each r As DataRow In dt.Rows
                Dim i As Integer = CInt(r("ColumnOrdinal"))
                If i < mTypes.Length Then r("DataType") = mTypes(i)
            Next
            Return dt
        End Function

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mTypes.Length
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mReader.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mReader.RecordsAffected
            End Get
        End Property

        Public Overrides Function GetName(ordinal As Integer) As String
            Return mReader.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Return mReader.GetOrdinal(name)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return mReader.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return mReader.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New Common.DbEnumerator(Me, (mBehavior And CommandBehavior.CloseConnection) <> 0)
        End Function

        ''' <summary>
        ''' The typed getters convert the value with VB's conversion functions, so GetInt32 on a
        ''' Short column or GetString on a number succeeds here, where the real reader throws
        ''' InvalidCastException when the column's type differs.
        ''' </summary>
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return CBool(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return CByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return CChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return CDate(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return CDec(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return CDbl(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return CSng(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return mReader.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return CShort(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return CInt(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return CLng(GetValue(ordinal))
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return CStr(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return mReader.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return mReader.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

    End Class

    Public NotInheritable Class OleDbDataAdapter
        Inherits Common.DbDataAdapter

        ''' <summary>
        ''' Only RowUpdating is raised here, with the common RowUpdatingEventArgs; the real adapter
        ''' also has a RowUpdated event, and both of its events use OleDb-specific argument types.
        ''' </summary>
        Public Event RowUpdating(sender As Object, e As Common.RowUpdatingEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Sub New(selectCommandText As String, selectConnectionString As String)
            SelectCommand = New OleDbCommand(selectCommandText, New OleDbConnection(selectConnectionString))
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property

        Public Shadows Property InsertCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.InsertCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.InsertCommand = value
            End Set
        End Property

        Public Shadows Property UpdateCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.UpdateCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.UpdateCommand = value
            End Set
        End Property

        Public Shadows Property DeleteCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.DeleteCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.DeleteCommand = value
            End Set
        End Property

        ' The command builder fills in the commands from this event.
        Protected Overrides Sub OnRowUpdating(value As Common.RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub

    End Class

    Public NotInheritable Class OleDbCommandBuilder
        Inherits Common.DbCommandBuilder

        Public Sub New()
            ' Brackets are set from the start here, while the real builder's QuotePrefix and
            ' QuoteSuffix start empty.
            QuotePrefix = "["
            QuoteSuffix = "]"
        End Sub

        Public Sub New(adapter As OleDbDataAdapter)
            Me.New()
            DataAdapter = adapter
        End Sub

        Public Shadows Property DataAdapter As OleDbDataAdapter
            Get
                Return DirectCast(MyBase.DataAdapter, OleDbDataAdapter)
            End Get
            Set(value As OleDbDataAdapter)
                MyBase.DataAdapter = value
            End Set
        End Property

        ''' <summary>
        ''' Empty here, so generated parameters get no provider type, precision or scale, unlike the
        ''' real builder, which sets OleDbType, Precision and Scale from the schema row.
        ''' </summary>
        Protected Overrides Sub ApplyParameterInfo(parameter As Common.DbParameter, datarow As DataRow, statementType As StatementType, whereClause As Boolean)
        End Sub

        Protected Overrides Function GetParameterName(parameterOrdinal As Integer) As String
            Return "p" & parameterOrdinal
        End Function

        Protected Overrides Function GetParameterName(parameterName As String) As String
            Return parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(parameterOrdinal As Integer) As String
            Return "?"
        End Function

        Protected Overrides Sub SetRowUpdatingHandler(adapter As Common.DbDataAdapter)
            If adapter Is MyBase.DataAdapter Then
                RemoveHandler DirectCast(adapter, OleDbDataAdapter).RowUpdating, AddressOf OnRowUpdating
            Else
                AddHandler DirectCast(adapter, OleDbDataAdapter).RowUpdating, AddressOf OnRowUpdating
            End If
        End Sub

        Private Sub OnRowUpdating(sender As Object, e As Common.RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub

    End Class

End Namespace
