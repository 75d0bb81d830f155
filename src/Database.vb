''' <summary>
''' データベース管理クラス(接続・実行)
''' </summary>
''' <remarks>
''' Holds one connection per database: one for MdbJet and SqlServer, two mirrored files for
''' MdbJetDouble (0 = main file, 1 = second file). GetDataCommand and GetDataTransaction return one
''' element per live database, in the same order; GetAliveIndex maps a position back to the file.
''' Reads (GetDataTable) go to the first live database only.
''' </remarks>
Partial Public Class Database
    Implements IDisposable

#Region "定数"
    ''' <summary>Login.DummyRead matches this text and then offers the sub server.</summary>
    Private Const MSG_NOT_FOUND As String = "サーバーが見つからないかアクセスできません。"
    ''' <summary>Login.DummyRead matches this text and then offers to repair the file.</summary>
    Private Const MSG_BROKEN As String = "データベースに障害が発生しました。↓速やかにシステムを終了してください。"
    Private Const MSG_NOT_CREATED As String = "データベースに接続されていません。"
#End Region

#Region "変数"
    Private mConnections As Common.DbConnection() = Nothing     ' 0:メイン 1:サブ(MdbJetDouble)
    Private mTransactions As Common.DbTransaction() = Nothing   ' 接続ごとの最新トランザクション
    Private mKind As DatabaseKind = DatabaseKind.None
    Private mMainSub As Integer = 0                              ' 0:メインサーバ 1:サブサーバ
    Private mPersistent As Boolean = False                       ' 常時接続中
    Private mOpenCount As Integer = 0                            ' 一時接続の回数
#End Region

#Region "プロパティ"
    ''' <summary>接続中のデータベースの種類(サブサーバ接続中はサブサーバの種類)</summary>
    Public ReadOnly Property Kind() As DatabaseKind
        Get
            Return mKind
        End Get
    End Property

    ''' <summary>接続先(0:メインサーバ 1:サブサーバ)</summary>
    Public ReadOnly Property MainSub() As Integer
        Get
            Return mMainSub
        End Get
    End Property

    ''' <summary>二重化MDBの稼動状態(Normal:両方 AliveMain:メインのみ AliveSub:サブのみ)</summary>
    Public Property OperateState() As DatabaseOperateState = DatabaseOperateState.Normal

    ''' <summary>HDD保存先にコピーしたメインMDBのパス(設定時は GetConnectionStringMdb(0, False) がこちらを返す)</summary>
    Public Property MainMdbHddPath() As String = String.Empty

    ''' <summary>HDDにコピーする前のメインMDBのパス(設定値)</summary>
    Public Property MainMdbPathSetting() As String = String.Empty

    Public ReadOnly Property IsCreated() As Boolean
        Get
            Return mConnections IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property IsOpened() As Boolean
        Get
            Return mConnections IsNot Nothing AndAlso Me.getAliveIndexes().Any(Function(i) mConnections(i).State = ConnectionState.Open)
        End Get
    End Property

    ''' <summary>サブサーバが設定されていて、まだ切り替えていない</summary>
    Public ReadOnly Property CanChangeToSubServer() As Boolean
        Get
            Return mMainSub <> 1 AndAlso Me.GetSettingUseSubServer()
        End Get
    End Property
#End Region

#Region "接続"
    ''' <summary>設定から接続オブジェクトを生成します(接続は開きません)</summary>
    ''' <param name="intMainSub">0:メインサーバ 1:サブサーバ -1:前回と同じ接続先</param>
    Public Sub CreatConnection(ByVal intMainSub As Integer)
        Me.DestroyConnection()
        If intMainSub >= 0 Then mMainSub = intMainSub

        Dim enmKind As DatabaseKind = Me.GetSettingDatabaseKind(False)
        Dim conns As Common.DbConnection() = Nothing
        Try
            Select Case enmKind
                Case DatabaseKind.SqlServer
                    conns = New Common.DbConnection() {New SqlClient.SqlConnection(Me.GetConnectionStringSql(-1).ConnectionString)}
                Case DatabaseKind.MdbJet
                    conns = New Common.DbConnection() {New OleDb.OleDbConnection(Me.GetConnectionStringMdb(0, False).ConnectionString)}
                Case DatabaseKind.MdbJetDouble
                    conns = New Common.DbConnection() {New OleDb.OleDbConnection(Me.GetConnectionStringMdb(0, False).ConnectionString),
                                                       New OleDb.OleDbConnection(Me.GetConnectionStringMdb(1, False).ConnectionString)}
                Case Else
                    Throw New ExceptionDbConnect("データベースの接続設定がありません。", Nothing)
            End Select
        Catch ex As ExceptionDbConnect
            Throw
        Catch ex As Exception
            Throw New ExceptionDbConnect("データベースの接続設定が正しくありません。", ex)
        End Try
        Me.setConnections(enmKind, conns)
    End Sub

    ''' <summary>設定を使わず、指定の SQL Server への接続オブジェクトを生成します</summary>
    ''' <param name="intPort">ポート番号(負数は指定なし)</param>
    Public Sub CreatConnectionSpecifiedSettings(ByVal enmKind As DatabaseKind, ByVal strServer As String, ByVal intPort As Integer,
                                                ByVal strCatalog As String, ByVal blnWindowsLogin As Boolean,
                                                ByVal strUserID As String, ByVal strPassword As String)
        Me.DestroyConnection()
        If enmKind <> DatabaseKind.SqlServer Then
            Throw New ExceptionDbConnect("指定された種類のデータベースには接続できません。", Nothing)
        End If
        If intPort >= 0 Then strServer = strServer & "," & intPort.ToString()
        Try
            Me.setConnections(enmKind, New Common.DbConnection() {
                New SqlClient.SqlConnection(buildConnectionStringSql(strServer, strCatalog, blnWindowsLogin, strUserID, strPassword))})
        Catch ex As Exception
            Throw New ExceptionDbConnect("データベースの接続設定が正しくありません。", ex)
        End Try
    End Sub

    Private Sub setConnections(ByVal enmKind As DatabaseKind, ByVal conns As Common.DbConnection())
        mConnections = conns
        ReDim mTransactions(conns.Length - 1)
        mKind = enmKind
    End Sub

    ''' <summary>接続オブジェクトを破棄します</summary>
    Public Sub DestroyConnection()
        If mConnections IsNot Nothing Then
            For Each conn As Common.DbConnection In mConnections
                conn.Dispose()
            Next
        End If
        mConnections = Nothing
        mTransactions = Nothing
        mKind = DatabaseKind.None
        mPersistent = False
        mOpenCount = 0
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.DestroyConnection()
    End Sub

    ''' <summary>稼動中のデータベースへ接続します</summary>
    ''' <param name="blnPersistent">True:常時接続(CloseConnection(True) まで開いたまま)</param>
    Public Sub OpenConnection(Optional ByVal blnPersistent As Boolean = False)
        Me.checkCreated()
        For Each intIndex As Integer In Me.getAliveIndexes()
            Dim conn As Common.DbConnection = mConnections(intIndex)
            If conn.State <> ConnectionState.Open Then
                Try
                    conn.Close()    ' a Broken connection has to be closed before it opens again
                    conn.Open()
                Catch ex As Exception
                    Throw New ExceptionDbConnect(getErrorMessage(ex), ex) With {.DatabaseIndex = intIndex}
                End Try
            End If
        Next
        If blnPersistent Then
            mPersistent = True
        Else
            mOpenCount += 1
        End If
    End Sub

    ''' <summary>接続を閉じます</summary>
    ''' <param name="blnPersistent">False:一時接続のみ閉じる(常時接続中は開いたまま) True:常時接続も閉じる</param>
    Public Sub CloseConnection(Optional ByVal blnPersistent As Boolean = False)
        If blnPersistent Then
            mPersistent = False
            mOpenCount = 0
        ElseIf mOpenCount > 0 Then
            mOpenCount -= 1
        End If
        If mConnections Is Nothing OrElse mPersistent OrElse mOpenCount > 0 Then Exit Sub

        For Each conn As Common.DbConnection In mConnections
            conn.Close()
        Next
        ' OLE DB session pooling keeps the .mdb (and its .ldb) open after Close; the callers of
        ' CloseConnection(True) zip, move or copy the file right afterwards.
        If blnPersistent AndAlso mKind <> DatabaseKind.SqlServer Then
            OleDb.OleDbConnection.ReleaseObjectPool()
        End If
    End Sub

    ''' <summary>稼動中のデータベースの接続(intIndex は GetDataCommand などの配列の位置)</summary>
    Public Function GetConnection(Optional ByVal intIndex As Integer = 0) As Common.DbConnection
        Me.checkCreated()
        Return mConnections(Me.GetAliveIndex(intIndex))
    End Function

    ''' <summary>配列の位置を、データベースの番号(0:メイン 1:サブ)に変換します</summary>
    Public Function GetAliveIndex(ByVal intIndex As Integer) As Integer
        Return Me.getAliveIndexes()(intIndex)
    End Function

    Private Function getAliveIndexes() As Integer()
        If mKind = DatabaseKind.MdbJetDouble Then
            Select Case Me.OperateState
                Case DatabaseOperateState.AliveMain
                    Return New Integer() {0}
                Case DatabaseOperateState.AliveSub
                    Return New Integer() {1}
                Case Else
                    Return New Integer() {0, 1}
            End Select
        End If
        Return New Integer() {0}
    End Function

    Private Sub checkCreated()
        If mConnections Is Nothing Then
            Throw New ExceptionDbConnect(MSG_NOT_CREATED, Nothing)
        End If
    End Sub
#End Region

#Region "実行"
    ''' <summary>稼動中のデータベースごとのコマンド</summary>
    Public Function GetDataCommand() As Common.DbCommand()
        Me.checkCreated()
        Return Me.getAliveIndexes().Select(Function(i) mConnections(i).CreateCommand()).ToArray()
    End Function

    ''' <summary>稼動中のデータベースごとにトランザクションを開始します(GetDataCommand と同じ順)</summary>
    Public Function GetDataTransaction(ByVal enmLevel As IsolationLevel) As Common.DbTransaction()
        Me.checkCreated()
        Dim intIndexes As Integer() = Me.getAliveIndexes()
        Dim result(intIndexes.Length - 1) As Common.DbTransaction

        For intPos As Integer = 0 To intIndexes.Length - 1
            Dim conn As Common.DbConnection = mConnections(intIndexes(intPos))
            Try
                If conn.State <> ConnectionState.Open Then conn.Open()
                ' The Jet provider supports ReadCommitted only; Serializable or Snapshot would be refused.
                result(intPos) = conn.BeginTransaction(If(TypeOf conn Is OleDb.OleDbConnection, IsolationLevel.ReadCommitted, enmLevel))
                mTransactions(intIndexes(intPos)) = result(intPos)
            Catch ex As Exception
                ' The caller gets no array, so the transactions already begun are ended here.
                For intDone As Integer = 0 To intPos - 1
                    result(intDone).Dispose()
                Next
                Throw New ExceptionDbConnect(getErrorMessage(ex), ex) With {.DatabaseIndex = intIndexes(intPos)}
            End Try
        Next
        Return result
    End Function

    ''' <summary>SQLを実行し、影響を受けた行数を返します</summary>
    ''' <param name="strSql">空文字のときはコマンドに設定済みのSQL(パラメータ付き)をそのまま実行</param>
    ''' <remarks>Provider exceptions are passed on as they are: callers retry on Jet's lock errors.</remarks>
    Public Function ExecuteCommandSql(ByVal cmdExecute As Common.DbCommand, ByVal strSql As String) As Integer
        If Not String.IsNullOrEmpty(strSql) Then cmdExecute.CommandText = strSql
        Me.enlistTransaction(cmdExecute)
        Return cmdExecute.ExecuteNonQuery()
    End Function

    ''' <summary>同じSQLを各コマンド(稼動中のデータベースごと)で実行します</summary>
    Public Function ExecuteCommandSql(ByVal cmdExecutes As Common.DbCommand(), ByVal strSql As String) As Integer()
        Dim result(cmdExecutes.Length - 1) As Integer
        For intPos As Integer = 0 To cmdExecutes.Length - 1
            result(intPos) = Me.ExecuteCommandSql(cmdExecutes(intPos), strSql)
        Next
        Return result
    End Function

    ''' <summary>最初の稼動中のデータベースからデータを取得します(接続は自動で開閉)</summary>
    Public Function GetDataTable(ByVal strSql As String) As DataTable
        Me.checkCreated()
        Using cmdSelect As Common.DbCommand = Me.GetConnection().CreateCommand()
            cmdSelect.CommandText = strSql
            Return Me.GetDataTable(cmdSelect)
        End Using
    End Function

    Public Function GetDataTable(ByVal cmdSelect As Common.DbCommand) As DataTable
        Dim datTable As New DataTable()
        Try
            Me.enlistTransaction(cmdSelect)
            Using adapter As Common.DbDataAdapter = newDataAdapter(cmdSelect)
                adapter.Fill(datTable)
            End Using
        Catch ex As Exception
            datTable.Dispose()
            Dim intIndex As Integer = If(mConnections Is Nothing, -1, Array.IndexOf(mConnections, cmdSelect.Connection))
            Throw New ExceptionDbSelect(getErrorMessage(ex), ex, cmdSelect.CommandText) With {
                .DatabaseIndex = If(intIndex < 0, Integer.MinValue, intIndex)}
        End Try
        Return datTable
    End Function

    ''' <summary>稼動中のデータベースごとのデータアダプタ(SelectCommand にSQLを設定済み)</summary>
    Public Function GetDataAdapter(ByVal strSql As String) As Common.DbDataAdapter()
        Dim cmdSelects As Common.DbCommand() = Me.GetDataCommand()
        For Each cmdSelect As Common.DbCommand In cmdSelects
            cmdSelect.CommandText = strSql
        Next
        Return cmdSelects.Select(Function(c) newDataAdapter(c)).ToArray()
    End Function

    Public Function GetDataAdapter(ByVal cmdSelect As Common.DbCommand) As Common.DbDataAdapter()
        Return New Common.DbDataAdapter() {newDataAdapter(cmdSelect)}
    End Function

    Private Shared Function newDataAdapter(ByVal cmdSelect As Common.DbCommand) As Common.DbDataAdapter
        If TypeOf cmdSelect Is SqlClient.SqlCommand Then
            Return New SqlClient.SqlDataAdapter(DirectCast(cmdSelect, SqlClient.SqlCommand))
        End If
        Return New OleDb.OleDbDataAdapter(DirectCast(cmdSelect, OleDb.OleDbCommand))
    End Function

    ''' <summary>
    ''' Both providers refuse a command without the transaction that is open on its connection, and
    ''' the callers read through GetDataTable while their write transaction is open.
    ''' </summary>
    Private Sub enlistTransaction(ByVal cmd As Common.DbCommand)
        If cmd.Transaction IsNot Nothing OrElse mConnections Is Nothing Then Exit Sub
        Dim intIndex As Integer = Array.IndexOf(mConnections, cmd.Connection)
        ' A committed, rolled back or disposed transaction no longer has a connection.
        If intIndex >= 0 AndAlso mTransactions(intIndex) IsNot Nothing AndAlso mTransactions(intIndex).Connection IsNot Nothing Then
            cmd.Transaction = mTransactions(intIndex)
        End If
    End Sub
#End Region

#Region "エラー判定"
    ''' <summary>接続(ネットワーク・サーバー)が失われたことによる例外か</summary>
    Public Function IsDisconnected(ByVal ex As Exception) As Boolean
        Return isNetworkError(ex)
    End Function

    Private Shared Function getErrorMessage(ByVal ex As Exception) As String
        If isNetworkError(ex) Then Return MSG_NOT_FOUND
        ' 3049: cannot open the database (damaged), 3343: unrecognized database format,
        ' 3340: a saved query is corrupt.
        If hasJetError(ex, "3049", "3343", "3340") Then Return MSG_BROKEN
        Return ex.Message
    End Function

    Private Shared Function isNetworkError(ByVal ex As Exception) As Boolean
        ' 3043: disk or network error, 3044: the path (share) cannot be reached.
        If hasJetError(ex, "3043", "3044") Then Return True
        Do While ex IsNot Nothing
            Dim exSql As SqlClient.SqlException = TryCast(ex, SqlClient.SqlException)
            ' Network layer numbers (no server, refused, timed out, broken pipe ...) and class 20 and
            ' above, after which the connection is closed.
            If exSql IsNot Nothing AndAlso (exSql.Class >= 20 OrElse
                New Integer() {-1, 2, 53, 64, 121, 233, 1231, 10053, 10054, 10060, 10061, 11001}.Contains(exSql.Number)) Then
                Return True
            End If
            ex = ex.InnerException
        Loop
        Return False
    End Function

    ''' <summary>Jet reports its own error number (e.g. 3343) in OleDbError.SQLState.</summary>
    Private Shared Function hasJetError(ByVal ex As Exception, ParamArray strStates As String()) As Boolean
        Do While ex IsNot Nothing
            If TypeOf ex Is OleDb.OleDbException Then
                For Each err As OleDb.OleDbError In DirectCast(ex, OleDb.OleDbException).Errors
                    If strStates.Contains(err.SQLState) Then Return True
                Next
            End If
            ex = ex.InnerException
        Loop
        Return False
    End Function
#End Region

End Class
