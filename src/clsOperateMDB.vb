' Wraps one OleDbConnection to an Access database through the Jet 4.0 provider, building its
' connection string from the data source, user ID and password fields. The OpenConnection
' overloads that take arguments store them and go through OpenConnection(True). That overload
' rebuilds the string in CreateConnection and then opens, while the parameterless OpenConnection
' only opens what is already configured. GetData runs a query into a DataTable and can open and
' close the connection around it. Failures come back as False or Nothing, with the reason left in
' ErrorMessage, which most calls clear at their start.
Option Explicit On
Imports System.Data.OleDb

''' <summary>
''' Holds a single connection for the object's life; the connection field is public and starts with
''' an empty connection string until an OpenConnection overload that rebuilds it has run.
''' </summary>
Public Class clsOperateMDB

    ' プロバイダ
    Private cPropProvider As String = "Microsoft.Jet.OLEDB.4.0"
    ''' <summary>
    ''' An empty string in any of these fields means that key is left out of the connection string
    ''' entirely.
    ''' </summary>
    Private mPropDataSource As String = String.Empty
    Private mPropUserID As String = String.Empty
    Private mPropPassword As String = String.Empty
    ''' <summary>
    ''' Message of the last failure; it is reset at the start of most operations, so it must be read
    ''' right after the call that failed.
    ''' </summary>
    Private mPropErrorMessage As String = String.Empty

    ' DBコネクションオブジェクト
    Public mConnection As New OleDbConnection

    '-------------------------------------------------
    ' コンストラクタ
    '-------------------------------------------------
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="strDataSource">データソース(mdbファイルのパスなど)</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal strDataSource As String)
        '-------------------------------------------------
        ' パラメータ設定
        '-------------------------------------------------
        mPropDataSource = strDataSource
    End Sub

    '-------------------------------------------------
    ' プロパティ
    '-------------------------------------------------
    ''' <summary>
    ''' エラーメッセージプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return mPropErrorMessage
        End Get
    End Property
    ''' <summary>
    ''' データソースプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DataSource() As String
        Get
            Return mPropDataSource
        End Get
        Set(ByVal strDataSource As String)
            ' Changing DataSource, Password or UserID has no effect on the current connection
            ' until an OpenConnection overload rebuilds the connection string.
            mPropDataSource = strDataSource
        End Set
    End Property
    ''' <summary>
    ''' パスワードプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Password() As String
        Get
            Return mPropPassword
        End Get
        Set(ByVal strPassword As String)
            mPropPassword = strPassword
        End Set
    End Property
    ''' <summary>
    ''' ユーザーIDプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserID() As String
        Get
            Return mPropUserID
        End Get
        Set(ByVal strUserID As String)
            mPropUserID = strUserID
        End Set
    End Property

    '-------------------------------------------------
    ' メソッド
    '-------------------------------------------------
    ''' <summary>
    ''' DB切断
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CloseConnection() As Boolean
        ' エラー要素の初期化
        mPropErrorMessage = String.Empty

        ' 戻り値となるリターンコード
        Dim mblnReturn As Boolean = True

        '-------------------------------------------------
        ' データベースクローズ
        '-------------------------------------------------
        If mConnection.State <> ConnectionState.Closed Then
            ' Only a connection that is not already Closed is closed, so repeated calls are
            ' harmless; a failed Close returns False and keeps its message.
            Try
                mConnection.Close()
            Catch eMsg As Exception
                mPropErrorMessage = eMsg.Message
                mblnReturn = False
            End Try
        End If

        Return mblnReturn
    End Function

    ''' <summary>
    ''' リソース解放
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose()
        ' After this runs mConnection is Nothing; only the OpenConnection overloads that rebuild
        ' the string create a new connection again, through CreateConnection.
        If mConnection IsNot Nothing Then
            ' データベースクローズ
            CloseConnection()

            ' オブジェクト解放
            OleDb.OleDbConnection.ReleaseObjectPool()
            ' ReleaseObjectPool runs before Dispose, marking the OLE DB pooling as clearable once
            ' the last underlying connection is released.
            mConnection.Dispose()
            mConnection = Nothing
        End If
    End Sub

    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <param name="strSQL">検索ステートメント</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetData(ByVal strSQL As String) As DataTable
        ' The single-argument form always opens the connection before the query and closes it
        ' afterwards.
        Return GetData(strSQL, True)
    End Function
    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <param name="strSQL">検索ステートメント</param>
    ''' <param name="bolOpenConnection">コネクションを開放するか否か(True=する,False=しない)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetData(ByVal strSQL As String, ByVal bolOpenConnection As Boolean) As DataTable
        ' エラー要素の初期化
        mPropErrorMessage = String.Empty

        ' 戻り値となるリターンコード
        Dim mblnReturn As Boolean = True
        Dim dtResult As DataTable = Nothing

        '-------------------------------------------------
        ' データベースオープン
        '-------------------------------------------------
        If bolOpenConnection Then
            ' When bolOpenConnection is False the connection is used in whatever state the caller
            ' left it; the adapter's Fill opens a closed connection itself and closes it again
            ' afterwards.
            mblnReturn = OpenConnection()
        End If

        If mblnReturn Then
            '-------------------------------------------------
            ' SQL実行
            '-------------------------------------------------
            Dim odbAdapterResult As OleDbDataAdapter = Nothing
            Dim dsResult As DataSet = Nothing
            Try
                odbAdapterResult = New OleDbDataAdapter(strSQL, mConnection)
                dsResult = New DataSet
                odbAdapterResult.Fill(dsResult)
                ' Tables(0) throws when the statement yields no result set, which lands in the
                ' Catch and ends in Nothing; Copy keeps the rows alive after the DataSet is
                ' disposed in Finally.
                dtResult = dsResult.Tables(0).Copy
            Catch eMsg As Exception
                mPropErrorMessage = eMsg.Message
                mblnReturn = False
            Finally
                If odbAdapterResult IsNot Nothing Then
                    odbAdapterResult.Dispose()
                    odbAdapterResult = Nothing
                End If
                If dsResult IsNot Nothing Then
                    dsResult.Clear()
                    dsResult.Dispose()
                    dsResult = Nothing
                End If
            End Try
        End If

        '-------------------------------------------------
        ' データベースクローズ
        '-------------------------------------------------
        If bolOpenConnection Then
            ' CloseConnection clears ErrorMessage, so the query's message is saved and restored
            ' when closing succeeds. Example: a failed query with message M and a clean close
            ' return Nothing with ErrorMessage M, while a failed close replaces M with the close
            ' error.
            Dim strPrevError As String = mPropErrorMessage
            If CloseConnection() = False Then
                mblnReturn = False
            Else
                mPropErrorMessage = strPrevError
            End If
        End If

        ' 処理結果を返す
        If mblnReturn Then
            Return dtResult
        Else
            ' A table already copied is thrown away when the later close fails, so the caller gets
            ' either a complete result or Nothing, never a table together with an error.
            If dtResult IsNot Nothing Then
                dtResult.Clear()
                dtResult.Dispose()
                dtResult = Nothing
            End If
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Access DB への接続
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenConnection() As Boolean
        ' エラー要素の初期化
        mPropErrorMessage = String.Empty

        ' 戻り値となるリターンコード
        Dim mblnReturn As Boolean = True

        '-------------------------------------------------
        ' データベースオープン
        '-------------------------------------------------
        Try
            ' Opening only from Closed makes repeated calls harmless; with an empty or invalid
            ' connection string Open throws, which is caught and returned as False with the
            ' message.
            If mConnection.State = ConnectionState.Closed Then
                mConnection.Open()
            End If
        Catch eMsg As Exception
            mPropErrorMessage = eMsg.Message
            mblnReturn = False
        End Try

        Return mblnReturn
    End Function
    ''' <summary>
    ''' Access DB への接続
    ''' </summary>
    ''' <param name="bolCreateConnection">新しい接続文字列を作成するかどうか</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenConnection(ByVal bolCreateConnection As Boolean) As Boolean
        ' エラー要素の初期化
        mPropErrorMessage = String.Empty

        ' 戻り値となるリターンコード
        Dim mblnReturn As Boolean = True

        '-------------------------------------------------
        ' データベースクリエイト
        '-------------------------------------------------
        If bolCreateConnection Then
            ' If building the string fails, opening is skipped and CreateConnection's message
            ' stays in ErrorMessage; otherwise OpenConnection clears it and records its own
            ' result.
            mblnReturn = CreateConnection()
        End If

        '-------------------------------------------------
        ' データベースオープン
        '-------------------------------------------------
        If mblnReturn Then
            mblnReturn = OpenConnection()
        End If

        Return mblnReturn
    End Function
    ''' <summary>
    ''' Access DB への接続
    ''' </summary>
    ''' <param name="strDataSource">データソース(mdbファイルのパスなど)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenConnection(ByVal strDataSource As String) As Boolean
        ' The argument forms overwrite only the fields they take; the one-argument form, for
        ' example, keeps any earlier UserID and Password, and every form rebuilds the string
        ' before opening.
        mPropDataSource = strDataSource
        Return OpenConnection(True)
    End Function
    ''' <summary>
    ''' Access DB への接続
    ''' </summary>
    ''' <param name="strDataSource">データソース(mdbファイルのパスなど)</param>
    ''' <param name="strPassword">パスワード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenConnection(ByVal strDataSource As String, ByVal strPassword As String) As Boolean
        mPropDataSource = strDataSource
        mPropPassword = strPassword
        Return OpenConnection(True)
    End Function
    ''' <summary>
    ''' Access DB への接続
    ''' </summary>
    ''' <param name="strDataSource">データソース(mdbファイルのパスなど)</param>
    ''' <param name="strUserID">ユーザID</param>
    ''' <param name="strPassword">パスワード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenConnection(ByVal strDataSource As String, ByVal strUserID As String, ByVal strPassword As String) As Boolean
        mPropDataSource = strDataSource
        mPropUserID = strUserID
        mPropPassword = strPassword
        Return OpenConnection(True)
    End Function

    ''' <summary>
    ''' 接続文字列作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateConnection() As Boolean
        ' エラー要素の初期化
        mPropErrorMessage = (String.Empty)

        ' 戻り値となるリターンコード
        Dim mblnReturn As Boolean = True

        '-------------------------------------------------
        ' データベースクローズ
        '-------------------------------------------------
        If mConnection IsNot Nothing Then
            ' The connection is closed first because ConnectionString cannot be changed while a
            ' connection is open.
            CloseConnection()
        End If
        '-------------------------------------------------
        ' データベースクリエイト
        '-------------------------------------------------
        If mConnection Is Nothing Then
            ' A new connection object is needed only after Dispose has set the field to Nothing.
            mConnection = New OleDbConnection()
        End If

        '-------------------------------------------------
        ' データベースオープンする
        '-------------------------------------------------
        If mblnReturn = True Then

            '-------------------------------------------------
            'ConnectionString作成
            '-------------------------------------------------
            Dim connstring As String = "Provider=""" & cPropProvider & """;"

            ' データソース(Access DB ファイル(*.mdb)の完全パス)の設定
            If mPropDataSource.Equals(String.Empty) = False Then
                ' mblnReturn is still True when this block is reached, so the string is always
                ' built; the data source is wrapped in double quotes as given, while user ID and
                ' password pass through QuoteValue.
                connstring = connstring & "Data Source=""" & mPropDataSource & """;"
            End If

            ' ユーザーID(ワークグループファイルで設定されるもの)の設定
            If mPropUserID.Equals(String.Empty) = False Then
                connstring = connstring & "User ID=" & QuoteValue(mPropUserID) & ";"
            End If

            ' パスワードの設定
            If mPropPassword.Equals(String.Empty) = False Then
                connstring = connstring & "Jet OLEDB:Database Password=" & QuoteValue(mPropPassword) & ";"
            End If

            ' A malformed string makes the ConnectionString setter throw, which is caught and
            ' returned as False with the message kept.
            Try
                'ConnectionStringプロパティ設定
                mConnection.ConnectionString = connstring
            Catch eMsg As Exception
                mPropErrorMessage = (eMsg.Message)
                mblnReturn = False
            End Try

        End If

        Return mblnReturn
    End Function

    ''' <summary>
    ''' 接続文字列の値を二重引用符で囲む(内部の二重引用符は二重化)
    ''' </summary>
    Private Function QuoteValue(ByVal strValue As String) As String
        ' Example: ab"c becomes "ab""c", so a quote or semicolon inside the value cannot end it
        ' early in the connection string.
        Return """" & strValue.Replace("""", """""") & """"
    End Function

End Class
