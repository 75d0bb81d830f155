' Wraps ADO.NET database access behind an abstract base whose subclasses supply the provider
' objects: the Jet subclass builds OLE DB connection, adapter, command and parameter objects, and
' the SQL Server subclass builds SqlClient ones. Callers fill the Con* fields, call SetConnection
' to build the connection string, take a command from MyCommand and pass it to one of the three
' execute methods. Those methods return False instead of throwing, leaving the message in
' mstrエラー内容 and a wrapping exception in 発生例外. A later success does not clear either field.
Imports System.Data.Common

Public MustInherit Class CDB

#Region "変数宣言"
    '********************************************
    '変数
    '********************************************
    Protected mstrエラー内容 As String

    '接続用文字列
    Friend ConServer As String
    ''' <summary>
    ''' ConDatabase and ConUserID are read only by the SQL Server SetConnection; the Jet one uses
    ''' just ConServer and ConPassword.
    ''' </summary>
    Friend ConDatabase As String
    Friend ConUserID As String
    Friend ConPassword As String

    ''' <summary>
    ''' Each subclass constructor creates this as its provider's own connection type; SetConnection
    ''' only assigns its connection string, and every command from MyCommand is bound to it.
    ''' </summary>
    Public MyConnection As DbConnection
    Public MyDataAdapter As DbDataAdapter
    ''' <summary>
    ''' Set to an ExceptionDbSelect or ExceptionDbUpdate wrapping the caught exception when an
    ''' execute method fails; nothing here resets it, so check the Boolean result before reading it.
    ''' </summary>
    Public 発生例外 As MessageDialogErrorException = Nothing

    'DbType==1 SQLServer DbType==2 JET
    Public MyDbType As DbTypeEnum
#End Region

#Region "する処"

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Each subclass returns a fixed level: ReadCommitted for Jet, Serializable for SQL Server.
    ''' </summary>
    Public MustOverride Function IsolationLevel() As System.Data.IsolationLevel

    'できれば各DB毎にsubclassしたほうがいい
    Public MustOverride ReadOnly Property MyCommand() As DbCommand

    '同上
    Public MustOverride ReadOnly Property MyParameter() As DbParameter

    '新規更新時
    Public MustOverride ReadOnly Property ValueUpdateTime() As String

    ''' <summary>
    ''' Returns SQL text to embed in a statement, not a value; both subclasses return an expression
    ''' for today's date with no time part.
    ''' </summary>
    Public MustOverride ReadOnly Property ValueServerDate() As String


#End Region
    ''' <summary>
    ''' Must run after the Con* fields are set and before the connection is opened; it only assigns
    ''' the connection string.
    ''' </summary>
    Public MustOverride Sub SetConnection()         'DB Connection Style

    Friend ReadOnly Property エラー内容() As String
        Get
            エラー内容 = mstrエラー内容
        End Get
    End Property

#Region "抽出実行"
    '機能      :指定されたコマンドを実行する
    '返り値    :True:成功　False:失敗<br>
    '備考      :多次元配列使用時は引数に注意する事
    Public Function 抽出実行(ByRef objDbCommand As System.Data.Common.DbCommand, _
                        ByRef objDR As System.Data.Common.DbDataReader, _
                        Optional ByVal intCommandTimeout As Integer = 60) As Boolean

        抽出実行 = True

        ' CommandTimeout is in seconds, default 60. On failure objDR is set to Nothing, so the
        ' caller never keeps a reader from an earlier call; on success the caller owns the open
        ' reader and must close it.
        Try
            objDbCommand.CommandTimeout = intCommandTimeout
            objDR = objDbCommand.ExecuteReader

        Catch ex As Exception
            mstrエラー内容 = ex.Message()
            発生例外 = New ExceptionDbSelect(ex.Message, ex)
            objDR = Nothing
            Return False
        End Try
    End Function

    '機能      :指定されたコマンドでScalar値を取得する<br>
    '返り値    :True:成功　False:失敗<br>
    '備考      :
    Public Function 抽出Scalar実行(ByRef objDbCommand As System.Data.Common.DbCommand, _
                    ByRef objValue As Object, Optional ByVal intCommandTimeout As Integer = 60) As Boolean

        抽出Scalar実行 = True

        ' objValue receives whatever ExecuteScalar returns: Nothing when the result has no rows,
        ' DBNull when the first column is null, and Nothing again when the call fails.
        Try
            objDbCommand.CommandTimeout = intCommandTimeout
            'Scalar実行
            objValue = objDbCommand.ExecuteScalar()

        Catch ex As Exception
            mstrエラー内容 = ex.Message()
            発生例外 = New ExceptionDbSelect(ex.Message, ex)
            objValue = Nothing
            Return False
        End Try
    End Function

    Public Function Sql実行(ByRef objDbCommand As System.Data.Common.DbCommand,
                        ByRef intCount As Integer,
                        Optional ByVal intCommandTimeout As Integer = 60) As Boolean
        Sql実行 = True
        ' intCount gets the affected-row count from ExecuteNonQuery; on failure it keeps the value
        ' the caller passed in, and the wrapper is ExceptionDbUpdate rather than
        ' ExceptionDbSelect.
        Try
            objDbCommand.CommandTimeout = intCommandTimeout
            intCount = objDbCommand.ExecuteNonQuery
        Catch ex As Exception
            mstrエラー内容 = ex.Message()
            発生例外 = New ExceptionDbUpdate(ex.Message, ex)
            Return False
        End Try
    End Function
    Public Shared Function NullToSpace(ByVal var As Object) As Object
        ' Only DBNull becomes an empty string; Nothing and every other value, including non-string
        ' ones, come back unchanged.
        If IsDBNull(var) Then
            NullToSpace = ""
        Else
            NullToSpace = var
        End If
    End Function
    Public Shared Function To日付型(ByVal str日付 As Object) As String
        ' Builds a date literal for SQL text. Because the method is Shared, the branch follows
        ' AppGlobal.DB.Kind, not an instance's MyDbType: SQL Server gets CAST('<value formatted
        ' yyyy/MM/dd>' AS datetime), and anything else gets the Jet form #<value>#.
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            To日付型 = "CAST('" & AppGlobal.Format.ToGG(str日付, "yyyy/MM/dd") & "' AS datetime)"
        Else
            To日付型 = "#" & AppGlobal.Format.ToGG(str日付, "yyyy/MM/dd") & "#"
        End If
    End Function
#End Region

    ''' <summary>
    ''' Values 1 and 2 match the comment on MyDbType; each subclass constructor sets its own value.
    ''' </summary>
    Public Enum DbTypeEnum As Integer
        SqlServer = 1
        Jet = 2
    End Enum
End Class

Public Class CDB_Jet
    Inherits CDB
    Public Sub New()
        MyDbType = DbTypeEnum.Jet
        MyConnection = New System.Data.OleDb.OleDbConnection
        MyDataAdapter = New System.Data.OleDb.OleDbDataAdapter()
    End Sub

#Region "接続関連"
    '機能      :Jet接続文字列設定
    '返り値    :
    '備考      :
    Public Overrides Sub SetConnection()
        Dim strConnection As String
        ' Data Source takes ConServer, so for Jet that field holds the database file path.
        strConnection = "Provider=Microsoft.Jet.OLEDB.4.0;"
        strConnection = strConnection & "Data Source=" & ConServer & ";"
        strConnection = strConnection & "Jet OLEDB:Database Password=" & ConPassword & ";"
        MyConnection.ConnectionString = strConnection
    End Sub
#End Region

#Region "おーばらいどする処"
    '機能      :Jet Commandを作成
    '返り値    :Jet用DbCommand
    '備考      :
    Public Overrides ReadOnly Property MyCommand() As System.Data.Common.DbCommand
        Get
            ' Every read of this property returns a new command with empty text bound to
            ' MyConnection, so keep the returned reference; reading it again gives a different
            ' object.
            MyCommand = New System.Data.OleDb.OleDbCommand("", MyConnection)
        End Get
    End Property
    '機能      :Jet Parameterを作成
    '返り値    :Jet用DbParameter
    '備考      :
    Public Overrides ReadOnly Property MyParameter() As System.Data.Common.DbParameter
        Get
            MyParameter = New System.Data.OleDb.OleDbParameter
        End Get
    End Property

    Public Overrides ReadOnly Property ValueUpdateTime() As String
        Get
            ValueUpdateTime = "NOW()"
        End Get
    End Property
    Public Overrides Function IsolationLevel() As System.Data.IsolationLevel
        Return Data.IsolationLevel.ReadCommitted
    End Function


    Public Overrides ReadOnly Property ValueServerDate() As String
        Get
            ValueServerDate = "DATE()"
        End Get
    End Property
#End Region


End Class

Public Class CDB_SqlServer
    Inherits CDB

    Public Sub New()
        MyDbType = CDB.DbTypeEnum.SqlServer
        MyConnection = New System.Data.SqlClient.SqlConnection
        MyDataAdapter = New System.Data.SqlClient.SqlDataAdapter()
    End Sub

#Region "接続関連"
    '機能      :SQLServer接続文字列設定
    '返り値    :
    '備考      :
    Public Overrides Sub SetConnection()
        Dim strConnection As String

        ' All four Con* fields are appended as Server, User ID, Password and database keys, so
        ' this connection always authenticates by user name and password.
        strConnection = "Server=" & ConServer & ";"
        strConnection = strConnection & "User ID=" & ConUserID & ";"
        strConnection = strConnection & "Password=" & ConPassword & ";"
        strConnection = strConnection & "database=" & ConDatabase & ";"

        MyConnection.ConnectionString = strConnection
    End Sub
#End Region

#Region "おーばらいどする処"
    '機能      :SQLServer Commandを作成
    '返り値    :SQLServer用DbCommand
    '備考      :
    Public Overrides ReadOnly Property MyCommand() As System.Data.Common.DbCommand
        Get
            ' As in the Jet class, each read creates a fresh SqlCommand on MyConnection.
            MyCommand = New System.Data.SqlClient.SqlCommand("", MyConnection)
        End Get
    End Property
    '機能      :SQLServer Parameterを作成
    '返り値    :SQLServer用DbParameter
    '備考      :
    Public Overrides ReadOnly Property MyParameter() As System.Data.Common.DbParameter
        Get
            MyParameter = New System.Data.SqlClient.SqlParameter
        End Get
    End Property


    Public Overrides ReadOnly Property ValueUpdateTime() As String
        Get
            ValueUpdateTime = "GetDate()"
        End Get
    End Property
    Public Overrides Function IsolationLevel() As System.Data.IsolationLevel
        Return Data.IsolationLevel.Serializable
    End Function


    Public Overrides ReadOnly Property ValueServerDate() As String
        Get
            ' Style 111 formats GETDATE() as yyyy/mm/dd text; converting that back to datetime
            ' drops the time part, matching Jet's DATE().
            ValueServerDate = "CONVERT(datetime, CONVERT(varchar, GETDATE(), 111))"
        End Get
    End Property
#End Region


End Class
