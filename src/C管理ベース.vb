' Wraps a shared CDB connection object with helpers that open and close its connection, run
' queries, scalars and non-queries, manage one transaction, and render values as SQL literals.
' Each database helper returns True on success. On failure it does not throw: it stores the error
' text in mstrエラー内容 and an exception in 発生例外, so callers test the Boolean and then read エラー内容.
' BeginTransC, データ抽出C, データ抽出Scalar and SQL実行C take a command from mobjAdoDB.MyCommand the first
' time one is needed, unless SetDbCommand supplied one. That same command then carries the
' transaction and every later statement. The expected order is DbOpenC, BeginTransC, the
' statements, CommitTransC or RollbackTransC, then DbCloseC.
Option Compare Text

Imports System.Data.Common
Imports System.Globalization

''' <summary>
''' 管理処理の基底クラス
''' </summary>
Public Class C管理ベース

#Region " 変数定義 "

    ''' <summary>
    ''' Holds the full text of the last failure, taken from ex.ToString() or from the CDB object's
    ''' エラー内容. It is never cleared on success, so it only describes the failure right after a False
    ''' return.
    ''' </summary>
    Protected mstrエラー内容 As String
    Protected mobjAdoDB As CDB = Nothing
    Protected mobjDR As DbDataReader = Nothing
    ''' <summary>
    ''' One command is reused for every statement. Once BeginTransC sets its Transaction, all later
    ''' SQL through this instance runs inside that transaction.
    ''' </summary>
    Protected mobjCmd As DbCommand = Nothing
    ''' <summary>
    ''' Set only by BeginTransC. Calling CommitTransC or RollbackTransC before BeginTransC raises
    ''' inside their Try, so they return False.
    ''' </summary>
    Protected mobjTran As DbTransaction = Nothing
    Protected mobjValue As Object = Nothing
    ''' <summary>
    ''' Filled by SQL実行C, which passes it ByRef to Sql実行.
    ''' </summary>
    Private mintSQL処理件数 As Integer
    Friend 発生例外 As MessageDialogErrorException = Nothing
    Friend 実行SQL As String = ""
    ''' <summary>
    ''' Both strings build up failed statements across calls, one per line, through SQL保存. Failed
    ''' reads go to 参照 and failed writes go to 更新.
    ''' </summary>
    Friend 実行エラー参照SQL As String = ""
    Friend 実行エラー更新SQL As String = ""

#End Region

#Region " コンストラクタ "

    ''' <summary>
    ''' Only stores the reference; the connection is not opened here.
    ''' </summary>
    Public Sub New(ByRef objAdoDB As CDB)
        mobjAdoDB = objAdoDB
    End Sub

#End Region

#Region " プロパティ "

    Public ReadOnly Property エラー内容() As String
        Get
            Return mstrエラー内容
        End Get
    End Property

    Public ReadOnly Property SQL処理件数() As Integer
        Get
            Return mintSQL処理件数
        End Get
    End Property

    Public ReadOnly Property ValueUpdateTime() As String
        Get
            Return mobjAdoDB.ValueUpdateTime
        End Get
    End Property

    Public ReadOnly Property ValueServerDate() As String
        Get
            Return mobjAdoDB.ValueServerDate
        End Get
    End Property

    ''' <summary>
    ''' Comes from the application's global user, not from the CDB object like the two properties
    ''' above.
    ''' </summary>
    Public ReadOnly Property ValueUpdateUser() As String
        Get
            Return AppGlobal.User.UserID
        End Get
    End Property

#End Region

#Region " メソッド（サブルーチン） "

    Friend Sub SetDbCommand(ByRef objCmd As DbCommand)
        mobjCmd = objCmd
    End Sub

    ''' <summary>
    ''' Adds a CRLF only when the accumulator already holds text, so the first entry has no leading
    ''' break. For example, "" then "A" then "B" gives "A" &amp; vbCrLf &amp; "B".
    ''' </summary>
    Friend Sub SQL保存(ByVal strSql As String, ByRef strSql保存先 As String)
        If strSql保存先 <> "" Then
            strSql保存先 = strSql保存先 & vbCrLf
        End If
        strSql保存先 = strSql保存先 & strSql
    End Sub

#End Region

#Region " メソッド（ファンクション） "

    ''' <summary>
    ''' Errors are wrapped in ExceptionDbConnect, with the original exception kept as the inner
    ''' exception.
    ''' </summary>
    Friend Function DbOpenC() As Boolean
        Dim blnResult As Boolean = False
        With mobjAdoDB
            Try
                .MyConnection.Open()
                blnResult = True
            Catch ex As Exception
                mstrエラー内容 = ex.ToString()
                Me.発生例外 = New ExceptionDbConnect(ex.Message, ex)
            End Try
        End With
        Return blnResult
    End Function

    Friend Function DbCloseC() As Boolean
        Dim blnResult As Boolean = False
        With mobjAdoDB
            Try
                .MyConnection.Close()
                blnResult = True
            Catch ex As Exception
                mstrエラー内容 = ex.ToString()
                Me.発生例外 = New ExceptionDbConnect(ex.Message, ex)
            End Try
        End With
        Return blnResult
    End Function

    ''' <summary>
    ''' The isolation level comes from the CDB object. The transaction is attached to the shared
    ''' command, so later データ抽出C, データ抽出Scalar and SQL実行C calls run inside it. Errors are wrapped in
    ''' ExceptionDbUpdate.
    ''' </summary>
    Friend Function BeginTransC() As Boolean
        Dim blnResult As Boolean = False
        If mobjCmd Is Nothing Then
            mobjCmd = mobjAdoDB.MyCommand
        End If
        With mobjAdoDB
            Try
                mobjTran = .MyConnection.BeginTransaction(.IsolationLevel())
                mobjCmd.Transaction = mobjTran
                blnResult = True
            Catch ex As Exception
                mstrエラー内容 = ex.ToString()
                Me.発生例外 = New ExceptionDbUpdate(ex.Message, ex)
            End Try
        End With
        Return blnResult
    End Function

    Friend Function CommitTransC() As Boolean
        Dim blnResult As Boolean = False
        Try
            mobjTran.Commit()
            blnResult = True
        Catch ex As Exception
            mstrエラー内容 = ex.ToString()
            Me.発生例外 = New ExceptionDbUpdate(ex.Message, ex)
        End Try
        Return blnResult
    End Function

    Friend Function RollbackTransC() As Boolean
        Dim blnResult As Boolean = False
        Try
            mobjTran.Rollback()
            blnResult = True
        Catch ex As Exception
            mstrエラー内容 = ex.ToString()
            Me.発生例外 = New ExceptionDbUpdate(ex.Message, ex)
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' The timeout is both set on the command and passed to 抽出実行. On failure the SQL is appended to
    ''' 実行エラー参照SQL, and the error text and exception are copied from the CDB object rather than
    ''' built here.
    ''' </summary>
    Friend Function データ抽出C(ByVal strSql As String, ByRef objDR As DbDataReader, Optional ByVal intCommandTimeout As Integer = 30) As Boolean
        Dim blnResult As Boolean = False
        データ抽出C = False
        ' Keeps a command given through SetDbCommand or created by an earlier call, so the
        ' transaction binding survives.
        If mobjCmd Is Nothing Then
            mobjCmd = mobjAdoDB.MyCommand
        End If
        mobjCmd.CommandText = strSql
        mobjCmd.CommandTimeout = intCommandTimeout
        実行SQL = strSql
        With mobjAdoDB
            blnResult = .抽出実行(mobjCmd, objDR, intCommandTimeout)
            If Not blnResult Then
                SQL保存(strSql, 実行エラー参照SQL)
                mstrエラー内容 = .エラー内容
                発生例外 = .発生例外
            End If
        End With
        Return blnResult
    End Function

    ''' <summary>
    ''' Unlike データ抽出C, this does not set the timeout on the command; the timeout is only passed to
    ''' 抽出Scalar実行.
    ''' </summary>
    Friend Function データ抽出Scalar(ByVal strSql As String, ByRef objValue As Object, Optional ByVal intCommandTimeout As Integer = 30) As Boolean
        Dim blnResult As Boolean = False
        If mobjCmd Is Nothing Then
            mobjCmd = mobjAdoDB.MyCommand
        End If
        mobjCmd.CommandText = strSql
        実行SQL = strSql
        With mobjAdoDB
            blnResult = .抽出Scalar実行(mobjCmd, objValue, intCommandTimeout)
            If Not blnResult Then
                SQL保存(strSql, 実行エラー参照SQL)
                mstrエラー内容 = .エラー内容
                発生例外 = .発生例外
            End If
        End With
        Return blnResult
    End Function

    Friend Function SQL実行C(ByVal strSql As String, Optional ByVal intCommandTimeout As Integer = 30) As Boolean
        Dim blnResult As Boolean = False
        If mobjCmd Is Nothing Then
            mobjCmd = mobjAdoDB.MyCommand
        End If
        mobjCmd.CommandText = strSql
        実行SQL = strSql
        With mobjAdoDB
            ' mintSQL処理件数 is passed ByRef so Sql実行 can fill it, which is what SQL処理件数 then
            ' reports.
            blnResult = .Sql実行(mobjCmd, mintSQL処理件数, intCommandTimeout)
            If Not blnResult Then
                SQL保存(strSql, 実行エラー更新SQL)
                mstrエラー内容 = .エラー内容
                発生例外 = .発生例外
            Else
                blnResult = True
            End If
        End With
        Return blnResult
    End Function

    ''' <summary>
    ''' The result is inserted unquoted, so it is parsed and re-rendered in invariant culture.
    ''' "1,234.5" becomes "1234.5". Empty or Nothing becomes NULL. Anything else is passed through as it is.
    ''' </summary>
    Friend Function SqlNumeric(ByVal strValue As String) As String
        Dim strResult As String
        Dim decValue As Decimal
        If strValue = "" Then
            strResult = "NULL"
        ElseIf Decimal.TryParse(strValue, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, decValue) Then
            strResult = decValue.ToString(CultureInfo.InvariantCulture)
        Else
            ' Callers also pass SQL expressions such as ValueUpdateTime (Now() / GETDATE()), which go
            ' into the statement unchanged, as does any other text.
            strResult = strValue
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Doubles each single quote and wraps the value in quotes, so O'Neil becomes 'O''Neil'. The N
    ''' prefix is added only when requested, when the result is not the empty literal '', and when
    ''' the database kind is SQL Server.
    ''' </summary>
    Friend Function SqlString(ByVal strValue As String, Optional ByVal blnユニコード対応 As Boolean = False) As String
        strValue = Replace(strValue, "'", "''")
        strValue = "'" & strValue & "'"
        If blnユニコード対応 AndAlso strValue <> "''" AndAlso AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            strValue = "N" & strValue
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' Empty input gives NULL rather than ''. SqlString is called with False so that the N prefix
    ''' is applied only here, under the same SQL Server check.
    ''' </summary>
    Friend Function SqlSpaceToNULL(ByVal strValue As String, Optional ByVal blnユニコード対応 As Boolean = False) As String
        Dim strResult As String = "NULL"
        If strValue <> "" Then
            strResult = SqlString(strValue, False)
            If blnユニコード対応 AndAlso AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                strResult = "N" & strResult
            End If
        End If
        Return strResult
    End Function

    Friend Function 抽出日付西暦変換(ByVal obj日付 As Object) As String
        With AppGlobal.Format
            Return .Convert(CDB.NullToSpace(obj日付).ToString(), "yyyyMMdd", "yyyy/MM/dd")
        End With
    End Function

#End Region

End Class
