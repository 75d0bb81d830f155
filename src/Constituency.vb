Option Compare Text
Option Explicit On
Imports System.Data.Common

''' <summary>
''' 選挙区の管理を行うクラス
''' </summary>
''' <remarks></remarks>
Public Class Constituency
#Region "テーブル定義関連"
    '旧版テーブル
    Public Enum OldMasters As Integer
        投票区マスタ
        開票区マスタ
        選挙区マスタ
        受付場所マスタ
        選挙区開票区マスタ
        開票区関連付
    End Enum

    '新規テーブルのインデックス
    Public Enum TableNames As Integer
        投票区情報
        開票区情報
        選挙区情報
        受付場所情報
        行政区情報
        選挙区内開票区情報
        行政区内開票区情報
        受付可能開票区情報
        共通投票所情報
        共通投票所投票区情報
    End Enum
#End Region

#Region "パブリック定数"
    ''' <summary>端末制限のコード種別</summary>
    Public Enum TerminalAcceptCodeKind As Integer
        行政区 = 1
        開票区 = 2
    End Enum
#End Region

#Region "プライベート変数"
    ''' <summary>
    ''' The digit counts come from 目次マスタ and also set the length of the '*' placeholder codes. The
    ''' ward digit count is always 5 after a successful load.
    ''' </summary>
    Private mCodeDigitNumConstituency As Integer '選挙区コード桁数
    ''' <summary>
    ''' Counting digit count, read from 目次マスタ key '92'. getDataCounting, getDataConstituency and
    ''' getDataWard each pad '*' to this length to build the placeholder counting code, so GetData
    ''' must set it before calling them. With a count of 0 the placeholder counting code is an empty
    ''' string.
    ''' </summary>
    Private mCodeDigitNumCounting As Integer '開票区コード桁数
    ''' <summary>
    ''' Polls digit count, read from 目次マスタ key '02'. It is only stored and exposed through
    ''' DigitCodePolls; no placeholder polls district is ever built from it.
    ''' </summary>
    Private mCodeDigitNumPolls As Integer '投票区コード桁数
    ''' <summary>
    ''' Accept-place digit count, read from 目次マスタ key '06' and exposed through DigitCodeAccept. A
    ''' negative or non-numeric value is stored as 0.
    ''' </summary>
    Private mCodeDigitNumAccept As Integer '受付場所コード桁数
    ''' <summary>
    ''' Common-polling-station digit count, read from 目次マスタ key 'W8'. A negative or non-numeric
    ''' value becomes 3, but when no 'W8' row is read at all the value stays at the 0 that clearData
    ''' set.
    ''' </summary>
    Private mCodeDigitNumCommonPolls As Integer '共通投票所コード桁数
    ''' <summary>
    ''' Ward digit count. GetData sets it to 5 without reading 目次マスタ, and getDataWard pads the
    ''' placeholder ward code to this length.
    ''' </summary>
    Private mCodeDigitNumWard As Integer '行政区コード桁数

    ''' <summary>
    ''' False means the table was empty and GetData added a '*' placeholder entry for the whole
    ''' area, so the matching Count property is still at least 1.
    ''' </summary>
    Private mHasExplicitWard As Boolean '行政区は存在するか
    ''' <summary>
    ''' Set from the row count of 開票区情報 before the placeholder counting district is appended, so it
    ''' reflects only the real table.
    ''' </summary>
    Private mHasExplicitCounting As Boolean '開票区は存在するか
    ''' <summary>
    ''' Unlike the ward and counting flags, False here means the list is really empty.
    ''' getDataCommonPolls adds no placeholder station, so CountCommonPolls is then 0.
    ''' </summary>
    Private mHasExplicitCommonPolls As Boolean '共通投票所は存在するか

    ''' <summary>
    ''' Constituencies, accept places, wards and terminals refer to entries of mListCounting and
    ''' mListPolls; they do not hold copies.
    ''' </summary>
    Private mListConstituency As New List(Of ConstituencyInfo) '選挙区情報
    ''' <summary>
    ''' Entries are in 開票区コード order as read, with the placeholder appended last when the table is
    ''' empty. Each entry's Polls list holds PollsInfo objects taken from mListPolls, so the same
    ''' polls district reached through different lookups is the same object.
    ''' </summary>
    Private mListCounting As New List(Of CountingInfo) '開票区情報
    ''' <summary>
    ''' Filled first by getDataPolls in 投票区コード order. Every Polls list elsewhere in the class points
    ''' back into this list, so it must be loaded before any of them.
    ''' </summary>
    Private mListPolls As New List(Of PollsInfo) '投票区情報
    ''' <summary>
    ''' Each AcceptInfo.Counting list holds CountingInfo objects from mListCounting, linked by
    ''' getDataAccept after the counting districts are loaded.
    ''' </summary>
    Private mListAccept As New List(Of AcceptInfo) '受付場所
    ''' <summary>
    ''' Each CommonPollsInfo.Polls list holds PollsInfo objects from mListPolls, linked by
    ''' getDataCommonPolls.
    ''' </summary>
    Private mListCommonPolls As New List(Of CommonPollsInfo) '共通投票所情報
    ''' <summary>
    ''' Ward entries keep their Counting lists as references into mListCounting. The placeholder
    ''' ward, when added, is last and links every counting district.
    ''' </summary>
    Private mListWard As New List(Of WardInfo) '行政区

    ''' <summary>
    ''' One entry per terminal name found in 汎用マスタ. Entries point into mListWard and mListCounting,
    ''' which is why getDataTerminal runs after getDataWard and getDataCounting.
    ''' </summary>
    Private mListTerminal As New List(Of TerminalInfo) '端末情報
#End Region

#Region "パブリックプロパティ"
    ''' <summary>選挙区数</summary>
    Public ReadOnly Property CountConstituency() As Integer
        Get
            ' Includes the NONE placeholder constituency when getDataConstituency added one, so
            ' the count can exceed the rows of 選挙区情報 by one.
            Return mListConstituency.Count
        End Get
    End Property

    ''' <summary>開票区数</summary>
    Public ReadOnly Property CountCounting() As Integer
        Get
            ' After a successful GetData this is at least 1, because an empty 開票区情報 yields the
            ' placeholder counting district.
            Return mListCounting.Count
        End Get
    End Property

    ''' <summary>投票区数</summary>
    Public ReadOnly Property CountPolls() As Integer
        Get
            ' Counts only rows of 投票区情報. There is no placeholder polls district, so this can be 0
            ' after a successful load.
            Return mListPolls.Count
        End Get
    End Property

    ''' <summary>受付場所数</summary>
    Public ReadOnly Property CountAccept() As Integer
        Get
            ' Counts only rows of 受付場所情報; no placeholder accept place is ever added.
            Return mListAccept.Count
        End Get
    End Property

    ''' <summary>共通投票所数</summary>
    Public ReadOnly Property CountCommonPolls() As Integer
        Get
            ' 0 whenever 共通投票所情報 is empty, because no placeholder station exists.
            Return mListCommonPolls.Count
        End Get
    End Property

    ''' <summary>行政区数</summary>
    Public ReadOnly Property CountWard() As Integer
        Get
            ' At least 1 after a successful GetData. IsAllWardTerminal compares this count with a
            ' terminal's ward count.
            Return mListWard.Count
        End Get
    End Property

    ''' <summary>選挙区コード桁数</summary>
    Public ReadOnly Property DigitCodeConstituency() As Integer
        Get
            ' 0 before the first GetData and after a failed one, because clearData resets every
            ' digit count.
            Return mCodeDigitNumConstituency
        End Get
    End Property

    ''' <summary>開票区コード桁数</summary>
    Public ReadOnly Property DigitCodeCounting() As Integer
        Get
            Return mCodeDigitNumCounting
        End Get
    End Property

    ''' <summary>投票区コード桁数</summary>
    Public ReadOnly Property DigitCodePolls() As Integer
        Get
            Return mCodeDigitNumPolls
        End Get
    End Property

    ''' <summary>受付場所コード桁数</summary>
    Public ReadOnly Property DigitCodeAccept() As Integer
        Get
            Return mCodeDigitNumAccept
        End Get
    End Property

    ''' <summary>共通投票所コード桁数</summary>
    Public ReadOnly Property DigitCodeCommonPolls() As Integer
        Get
            Return mCodeDigitNumCommonPolls
        End Get
    End Property

    ''' <summary>行政区コード桁数</summary>
    Public ReadOnly Property DigitCodeWard() As Integer
        Get
            ' 5 after a successful GetData and 0 otherwise; it does not come from 目次マスタ.
            Return mCodeDigitNumWard
        End Get
    End Property

    ''' <summary>開票区は存在するか</summary>
    Public ReadOnly Property HasExplicitCounting() As Boolean
        Get
            ' Lets callers tell a real single counting district from the placeholder that stands
            ' for the whole area, since CountCounting is 1 in both cases.
            Return mHasExplicitCounting
        End Get
    End Property

    ''' <summary>行政区は存在するか</summary>
    Public ReadOnly Property HasExplicitWard() As Boolean
        Get
            ' IsAllWardTerminal returns False whenever this is False, because a terminal cannot be
            ' compared with a placeholder ward.
            Return mHasExplicitWard
        End Get
    End Property

    ''' <summary>共通投票所は存在するか</summary>
    Public ReadOnly Property HasExplicitCommonPolls() As Boolean
        Get
            ' No method of this class reads this flag; it is only reported to callers.
            Return mHasExplicitCommonPolls
        End Get
    End Property

    ''' <summary>汎用マスタの端末制限ID</summary>
    Public ReadOnly Property TerminalRestrictionID() As String
        Get
            ' GetData reads only the 汎用マスタ rows of this ID, so the system mode decides which
            ' terminal restrictions are loaded.
            If AppGlobal.SystemModeBefore = True Then
                Return "TMK10"
            End If
            Return "TMK20"
        End Get
    End Property
#End Region

#Region "パブリック関数"
    ''' <summary>新規テーブルに旧版からデータ移行する</summary>
    ''' <param name="dbOperate">データベースクラス</param>
    ''' <param name="infUser">現在のユーザーアカウントクラス</param>
    ''' <remarks></remarks>
    Public Shared Sub ChangeoverData(ByRef dbOperate As Database, ByRef infUser As UserAccount)
        ' Needs a created Database and opens the connection itself when it is closed. It creates
        ' any missing new tables, then either moves the old TORMEDEX masters (when 投票区情報 is empty)
        ' or moves the old ward columns. Every error is thrown only after the connection has been
        ' closed.
        If dbOperate Is Nothing Then
            ' The argument checks throw before any connection work, so nothing needs closing at
            ' this point.
            Dim strError As String = "データベース接続用クラスが準備されていません。"
            Throw New ExceptionCommon(strError)
        End If
        If dbOperate.IsCreated = False Then
            Dim strError As String = "データベース接続が行われていません。"
            Throw New ExceptionCommon(strError)
        End If

        ' Holds the first failure of the method. Later steps are skipped while it is set, and it
        ' is thrown only after the connection has been dealt with.
        Dim objError As MessageDialogErrorException = Nothing
        ' True only when this method opened the connection itself, so a connection the caller
        ' opened is left open at the end.
        Dim isClose As Boolean = False
        If dbOperate.IsOpened = False Then
            '接続が開かれていない場合

            'データベース接続を開く
            Try
                dbOperate.OpenConnection(False)
                isClose = True
            Catch ex As MessageDialogErrorException
                objError = ex
            Catch ex As Exception
                ' Any exception other than a MessageDialogErrorException is wrapped as
                ' ExceptionDbConnect, so callers see one exception family.
                objError = New ExceptionDbConnect(ex.Message, ex)
            End Try
            If objError IsNot Nothing Then
                ' Thrown at once: the connection did not open, so there is nothing to close.
                Throw objError
            End If
        End If

        '必要なテーブル作成
        objError = createTable(dbOperate)

        'コード変換不要の項目
        '目次マスタ
        '・02→投票区桁数
        '・91→選挙区桁数
        '・92→開票区桁数
        '汎用マスタ(端末制限)

        'まず旧テーブルが存在しているか
        '暫定対応：まだ旧マスタが存在すれば必要処理
        '（ただし新テーブルにデータがある場合はもう作成済みなので除く）
        Dim blnNewTableEmpty As Boolean = False
        ' Holds the statement most recently built; the catch blocks pass it to the exception so
        ' the failing SQL is reported with the error.
        Dim strSql As String = String.Empty
        ' Skipped when createTable failed. Every later step is guarded by objError Is Nothing in
        ' the same way, so the first error stops all further work.
        If objError Is Nothing Then
            ' TOP 1 is enough because only the presence of a row matters.
            strSql = "SELECT TOP 1 * FROM 投票区情報;"
            Dim dat As DataTable = Nothing
            Try
                dat = dbOperate.GetDataTable(strSql)
                blnNewTableEmpty = dat.Rows.Count < 1
            Catch ex As Exception
                ' A failed read leaves blnNewTableEmpty False. Neither migration nor the ward move
                ' then runs, and the error is thrown at the end.
                objError = New ExceptionDbSelect(ex.Message, ex, strSql)
                blnNewTableEmpty = False
            Finally
                If dat IsNot Nothing Then
                    ' Disposed in Finally so the table is released whether the read succeeds or
                    ' throws.
                    dat.Dispose()
                    dat = Nothing
                End If
            End Try
        End If
        ' Set only when a view statement fails with an OleDbException; it then lets the
        ' transactions commit even though objError is set.
        Dim blnChangeNeed As Boolean = False
        ' Migration from the old masters runs only while 投票区情報 is empty. When it already had rows,
        ' the old masters are treated as moved and, if nothing failed, changeoverWardData runs
        ' instead. The two never run in the same call.
        If blnNewTableEmpty = True Then
            '正常処理では新テーブルは空のはず

            '旧テーブル問い合わせ
            Dim enuOldmasters() As String = System.Enum.GetNames(GetType(OldMasters))
            ' Array positions follow the OldMasters values, which run from 0 to 5 in declaration
            ' order. The Select Case below and all later datOld(OldMasters.x) lookups rely on that
            ' order.
            Dim strOldmasters(enuOldmasters.Length - 1) As String
            ' One table per old master, indexed by OldMasters value. Every slot is disposed at the
            ' end of the migration branch, whatever happened.
            Dim datOld(strOldmasters.Length - 1) As DataTable '該当マスタの値全部
            ' Filled per master from HasTable and read only by the DROP VIEW step near the end.
            Dim isTableOld(enuOldmasters.Length - 1) As Boolean 'マスタは存在するか
            ' Each pass builds the c_id and query for one old master, reads its rows into datOld
            ' and records whether a database object of the master's name exists.
            For intLoop As Integer = 0 To strOldmasters.Length - 1
                Select Case intLoop
                    Case OldMasters.投票区マスタ
                        ' c_id value of the old polls master. The same strings are reused by the
                        ' final DELETE FROM TORMEDEX, so each master is removed under the c_id it
                        ' was read with.
                        strOldmasters(intLoop) = "02"
                    Case OldMasters.開票区マスタ
                        strOldmasters(intLoop) = "92"
                    Case OldMasters.選挙区マスタ
                        strOldmasters(intLoop) = "91"
                    Case OldMasters.受付場所マスタ
                        strOldmasters(intLoop) = "06"
                    Case OldMasters.選挙区開票区マスタ
                        strOldmasters(intLoop) = "95"
                    ' 開票区関連付 has no c_id of its own. Its empty entry also keeps it out of the
                    ' TORMEDEX delete further down.
                    Case Else
                        strOldmasters(intLoop) = String.Empty
                End Select
                Select Case intLoop
                    ' Pairs come from the old polls rows (c_id '02'). GROUP BY makes them
                    ' distinct, and they are limited to codes that exist in the '91' and '92'
                    ' masters, so a pair pointing at a missing constituency or counting district
                    ' is dropped.
                    Case OldMasters.開票区関連付
                        '選挙区と開票区の組み合わせがあるもの
                        strSql = "SELECT [c_wk]AS[選挙区コード],[c_swk]AS[開票区コード] FROM TORMEDEX WHERE [c_id]='02'"
                        strSql &= " AND [c_wk] IN (SELECT [c_key] FROM TORMEDEX WHERE [c_id]='91')"
                        strSql &= " AND [c_swk] IN (SELECT [c_key] FROM TORMEDEX WHERE [c_id]='92')"
                        strSql &= " GROUP BY [c_wk],[c_swk]"
                        strSql &= " ORDER BY [c_wk] ASC,[c_swk] ASC;"
                    Case Else
                        ' For every master except 開票区関連付, all TORMEDEX rows of its c_id are read.
                        ' ORDER BY c_key fixes the row order that the ward numbering later relies
                        ' on.
                        strSql = "SELECT * FROM TORMEDEX WHERE [c_id]='" & strOldmasters(intLoop) & "'"
                        strSql &= " ORDER BY [c_key] ASC;"
                End Select
                ' Reset first so a failed read leaves Nothing in the slot, which the cleanup at
                ' the end checks before disposing.
                datOld(intLoop) = Nothing
                Try
                    ' A failed read is recorded, but the loop still goes on to the remaining
                    ' masters; HasTable is no longer asked once objError is set.
                    datOld(intLoop) = dbOperate.GetDataTable(strSql)
                Catch ex As Exception
                    objError = New ExceptionDbSelect(ex.Message, ex, strSql)
                End Try

                '旧テーブルがその値を持っているか
                isTableOld(intLoop) = False
                If objError Is Nothing Then
                    Try
                        ' HasTable is asked for the enum name itself, for example 開票区マスタ. The
                        ' result is used only to decide whether that name is dropped as a view
                        ' later.
                        isTableOld(intLoop) = dbOperate.HasTable(enuOldmasters(intLoop))
                    Catch ex As MessageDialogErrorException
                        ' The SqlString of the caught exception is passed on, so the reported
                        ' statement is the one HasTable itself used.
                        objError = New ExceptionDbSelect(ex.Message, DirectCast(ex, Exception), ex.SqlString)
                    Catch ex As Exception
                        ' For other exceptions the master's name is passed where the SQL text
                        ' goes, so the report still says which object was being checked.
                        objError = New ExceptionDbSelect(ex.Message, ex, enuOldmasters(intLoop))
                    End Try
                End If
            Next intLoop


            ' Both are arrays; index i of the commands pairs with index i of the transactions once
            ' they are connected below.
            Dim objTransaction() As DbTransaction = Nothing
            Dim objCommand() As DbCommand = Nothing
            If objError Is Nothing Then
                'トランザクション
                Try
                    ' One command is paired with each transaction by index. All statements below
                    ' run through these commands, so commit or rollback at the end covers the
                    ' whole migration.
                    objTransaction = dbOperate.GetDataTransaction(IsolationLevel.Snapshot)
                    objCommand = dbOperate.GetDataCommand
                    For intLoop As Integer = 0 To objTransaction.Length - 1
                        objCommand(intLoop).Transaction = objTransaction(intLoop)
                    Next intLoop
                Catch ex As Exception
                    objError = New ExceptionDbUpdate(ex.Message, ex)
                End Try
            End If

            'DB
            Dim strCochangeoverGroup() As String = Nothing
            If objError Is Nothing Then
                '移行後グループ
                strCochangeoverGroup = getCochangeoverTableName()

                '新テーブル内容が重複しないために一度クリア
                Try
                    ' Every migration table is emptied, not only 投票区情報 which was checked above.
                    ' This keeps the inserts below from colliding with rows that are already
                    ' there.
                    For intLoor As Integer = 0 To strCochangeoverGroup.Length - 1
                        ' Table names come from getCochangeoverTableName, so the two common-polls
                        ' tables are never emptied here.
                        strSql = "DELETE FROM " & strCochangeoverGroup(intLoor) & ";"
                        dbOperate.ExecuteCommandSql(objCommand, strSql)
                    Next intLoor
                Catch ex As Exception
                    objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                End Try
            End If
            If objError Is Nothing Then
                Try
                    ' Walks the migration tables in TableNames order. Only the first five have an
                    ' old master behind them, so the loop ends at 選挙区内開票区情報.
                    For intLoop As Integer = 0 To strCochangeoverGroup.Length - 1
                        ' Starts outside any valid index. Every Case that does not leave the loop
                        ' replaces it before datOld is indexed.
                        Dim intOldIndex As Integer = Integer.MinValue '該当旧テーブル
                        Select Case intLoop
                            Case TableNames.投票区情報
                                intOldIndex = OldMasters.投票区マスタ
                            Case TableNames.開票区情報
                                intOldIndex = OldMasters.開票区マスタ
                            Case TableNames.選挙区情報
                                intOldIndex = OldMasters.選挙区マスタ
                            Case TableNames.受付場所情報
                                intOldIndex = OldMasters.受付場所マスタ
                            Case TableNames.行政区情報
                                ' 行政区情報 has no old master of its own. One ward row is built from
                                ' each row of the old counting-district master, and its name and
                                ' chairperson come from that row's c_seki.
                                intOldIndex = OldMasters.開票区マスタ
                            ' The loop stops at the first table that has no old master to copy
                            ' from. 行政区内開票区情報 is filled together with each ward row; the other
                            ' relation tables after 行政区情報 are filled by the separate steps below.
                            Case Else
                                '該当なし
                                Exit For
                        End Select

                        ' Row order follows the ORDER BY c_key of the read above, which fixes the
                        ' ward numbers built further down.
                        For intLoopRow As Integer = 0 To datOld(intOldIndex).Rows.Count - 1
                            Dim row As DataRow = datOld(intOldIndex).Rows(intLoopRow)
                            ' True means the row is migrated; only the accept-place exception
                            ' below turns it False.
                            Dim blnNoDeleteRow As Boolean = True '処理対象とする？
                            ' The accept-place row with key "00" and data "(投票所)" is the only old
                            ' accept row left out. Every other row is migrated.
                            If intOldIndex = OldMasters.受付場所マスタ Then
                                Dim strKind As String = getString(row("c_key"))
                                If strKind.Equals("00") Then
                                    Dim strData As String = getString(row("c_data"))
                                    If strData.Equals("(投票所)") Then
                                        '移行しない(注意)
                                        blnNoDeleteRow = False
                                    End If
                                End If
                            End If
                            If blnNoDeleteRow = True Then

                                '移行データ用意
                                Dim lstFieldName As New ArrayList
                                ' lstFieldName and lstValue are filled in step, one value per
                                ' field name, because the INSERT below pairs them by position.
                                Dim lstValue As New ArrayList
                                strSql = String.Empty
                                Select Case intLoop
                                    Case TableNames.投票区情報
                                        '共通項目
                                        '・投票区コード→投票区コード
                                        '・投票区名→投票区名
                                        '・地区名→投票所名
                                        '・開設時間帯→開設時間帯
                                        '・住所+電話+FAX→住所
                                        '選挙区内項目
                                        '・開票区コード→開票区コード
                                        '・区分→指定投票区
                                        '汎用マスタ(検索時背景色)

                                        '開票区→開票区コード
                                        Dim strCounting As String = getString(row("c_wk"))
                                        ' DataTable.Select filter on the old counting master for
                                        ' this polls row's c_wk.
                                        strSql = "[c_key]='" & strCounting & "'"
                                        ' TableNames.開票区情報 and OldMasters.開票区マスタ both have the
                                        ' value 1, so this reads the old counting master loaded
                                        ' above.
                                        Dim rowCode1() As DataRow = datOld(TableNames.開票区情報).Select(strSql)
                                        ' A polls row whose c_wk names no district in the old
                                        ' counting master gets no counting link. The emptied code
                                        ' is stored as NULL.
                                        If rowCode1.Length < 1 Then
                                            strCounting = String.Empty
                                        End If
                                        strSql = String.Empty
                                        '住所取得
                                        Dim strSeki As String = getString(row("c_seki"))
                                        '住所+電話番号+FAX番号
                                        Dim strSekis() As String = strSeki.Split(","c)
                                        ' c_seki holds address, telephone and fax separated by
                                        ' commas. With "A,B" the fax stays empty and is written as
                                        ' NULL; with "A,B,C,D" the fourth part is ignored, and a
                                        ' comma inside the address moves the later parts over by
                                        ' one.
                                        Dim strAdd As String = String.Empty
                                        Dim strTel As String = String.Empty
                                        Dim strFax As String = String.Empty
                                        If strSekis.Length > 0 Then strAdd = strSekis(0)
                                        If strSekis.Length > 1 Then strTel = strSekis(1)
                                        If strSekis.Length > 2 Then strFax = strSekis(2)
                                        ' Stored in the tinyint 指定投票区 column as 0 or 1.
                                        Dim intTargetPolls As Integer = 0 '指定投票区をもつか
                                        ' A polls district is the designated one of its counting
                                        ' district when c_key equals c_ad1. getDataCounting reads
                                        ' this flag back into SpecifyIndex.
                                        If getString(row("c_key")).Equals(getString(row("c_ad1"))) = True Then
                                            intTargetPolls = 1
                                        End If

                                        ' The field names here must match the columns that
                                        ' createTableSql builds for 投票区情報, or the INSERT fails and
                                        ' the whole migration rolls back.
                                        lstFieldName.Add("投票区コード")
                                        lstValue.Add(getString(row("c_key")))
                                        lstFieldName.Add("投票区名")
                                        lstValue.Add(getString(row("c_data")))
                                        lstFieldName.Add("投票所名")
                                        ' The old c_ad2 becomes the polling-place name and c_ad
                                        ' the opening hours, the same mapping that the redefined
                                        ' 投票区マスタ view uses further down.
                                        lstValue.Add(getString(row("c_ad2")))
                                        lstFieldName.Add("開設時間帯")
                                        lstValue.Add(getString(row("c_ad")))
                                        lstFieldName.Add("住所")
                                        lstValue.Add(strAdd)
                                        lstFieldName.Add("電話番号")
                                        lstValue.Add(strTel)
                                        lstFieldName.Add("FAX番号")
                                        lstValue.Add(strFax)
                                        lstFieldName.Add("開票区コード")
                                        lstValue.Add(strCounting)
                                        lstFieldName.Add("指定投票区")
                                        lstValue.Add(intTargetPolls)
                                        lstFieldName.Add("検索時背景色")
                                        ' No colour is carried over for polls districts; the
                                        ' marker is written as an integer literal like every
                                        ' non-string value.
                                        lstValue.Add(Integer.MinValue)
                                    Case TableNames.開票区情報
                                        '共通項目
                                        '・開票区コード→開票区コード
                                        '・開票区名→開票区名
                                        '・開票区略称→開票区略称
                                        '新項目
                                        '旧仕様c_adはPDFファイル名。Pathはない
                                        '汎用マスタ(検索時背景色)
                                        Dim intBackColor As Integer = Integer.MinValue
                                        Dim strSqlDatc_key As String = "[c_skey]='"
                                        strSql = strSqlDatc_key & getString(row("c_key")) & "'"
                                        ' Only the first 選挙区開票区マスタ row with this c_skey is used
                                        ' below; further rows with the same key are ignored.
                                        Dim rowDatc_key() As DataRow = datOld(OldMasters.選挙区開票区マスタ).Select(strSql)
                                        strSql = String.Empty
                                        ' The colour comes from the c_swk field of the first
                                        ' 選挙区開票区マスタ row whose c_skey equals this counting code.
                                        ' With no such row the value stays Integer.MinValue.
                                        If rowDatc_key.Length > 0 Then
                                            intBackColor = getInteger(rowDatc_key(0)("c_swk"))
                                            ' Only 0 to 16777215 (0xFFFFFF) is taken as a colour.
                                            ' Anything else, including the Integer.MinValue that
                                            ' getInteger gives for null or non-numeric text, is
                                            ' stored as Integer.MinValue, which means no colour.
                                            If intBackColor >= 0 And intBackColor <= 16777215 Then
                                                Dim colBack As System.Drawing.Color = System.Drawing.Color.FromArgb(-16777216 + intBackColor)
                                                ' Reverses the byte order of the old value.
                                                ' FromArgb(-16777216 + v) reads v as 0xRRGGBB with
                                                ' alpha 255, and the sum rebuilds it with blue in
                                                ' the highest byte. For example, 255 (0x0000FF)
                                                ' becomes 255 * 65536 = 16711680 (0xFF0000).
                                                ' getColor later reads the stored number as 0xRRGGBB
                                                ' again.
                                                intBackColor = colBack.B * (256 * 256) + colBack.G * 256 + colBack.R
                                            Else
                                                intBackColor = Integer.MinValue
                                            End If
                                        End If
                                        ' The name is trimmed before it is shortened, so leading
                                        ' spaces do not use up the three characters.
                                        Dim strShort As String = getString(row("c_data")).Trim
                                        ' The short name is cut to three characters because 開票区略称
                                        ' is nvarchar(3) in createTableSql.
                                        If strShort.Length > 3 Then
                                            ' For example, a trimmed name of five characters keeps
                                            ' only its first three.
                                            strShort = strShort.Substring(0, 3)
                                        End If
                                        lstFieldName.Add("開票区コード")
                                        lstValue.Add(getString(row("c_key")))
                                        lstFieldName.Add("開票区名")
                                        ' The full name is stored untrimmed; only the short name
                                        ' is trimmed.
                                        lstValue.Add(getString(row("c_data")))
                                        lstFieldName.Add("開票区略称")
                                        lstValue.Add(strShort)
                                        lstFieldName.Add("PDFPath")
                                        ' The old c_ad, a file name, goes into PDFPath unchanged.
                                        lstValue.Add(getString(row("c_ad")))
                                        lstFieldName.Add("検索時背景色")
                                        lstValue.Add(intBackColor)
                                    Case TableNames.選挙区情報
                                        '共通項目
                                        '・選挙区コード→選挙区コード
                                        '・選挙区名→選挙区名
                                        '新項目
                                        '・選挙種別→空
                                        '・表示用選挙区コード→選挙区コードと同じ
                                        '汎用マスタ(検索時背景色)
                                        Dim strCode1 As String = getString(row("c_key")) '使用場所があるのでとっておく
                                        lstFieldName.Add("選挙区コード")
                                        lstValue.Add(strCode1)
                                        ' The empty string becomes NULL, which getElectionKind
                                        ' reads back as NONE. When at least one constituency is
                                        ' migrated, every one has kind NONE, and
                                        ' getDataConstituency then adds no placeholder
                                        ' constituency.
                                        lstFieldName.Add("選挙種別")
                                        lstValue.Add(String.Empty)
                                        lstFieldName.Add("選挙区名")
                                        lstValue.Add(getString(row("c_data")))
                                        lstFieldName.Add("表示用選挙区コード")
                                        ' The display code repeats the code; getDataConstituency
                                        ' would fall back to the code anyway if it were blank.
                                        lstValue.Add(strCode1)
                                        lstFieldName.Add("検索時背景色")
                                        lstValue.Add(Integer.MinValue)
                                    Case TableNames.受付場所情報
                                        '共通項目
                                        '・受付場所コード→受付場所コード
                                        '・受付場所名→受付場所名
                                        '汎用マスタ(背景色)(注意)
                                        lstFieldName.Add("受付場所コード")
                                        lstValue.Add(getString(row("c_key")))
                                        lstFieldName.Add("受付場所名")
                                        lstValue.Add(getString(row("c_data")))
                                        lstFieldName.Add("背景色")
                                        ' The accept table's colour column is 背景色, not 検索時背景色,
                                        ' matching createTableSql and getDataAccept.
                                        lstValue.Add(Integer.MinValue)
                                    Case TableNames.行政区情報
                                        '行政区コードをレコード番号をもとに作成
                                        Dim strCode() As String = getString(row("c_seki")).Split(":"c)
                                        ' c_seki of the old counting master holds name and
                                        ' chairperson separated by ':'. For "A:B" the name is A
                                        ' and the chairperson B; without a colon the chairperson
                                        ' is empty, stored as NULL, and later replaced by the
                                        ' system chairperson in getDataWard.
                                        Dim strName As String = String.Empty
                                        Dim strChairperson As String = String.Empty
                                        If strCode.Length > 0 Then strName = strCode(0)
                                        If strCode.Length > 1 Then strChairperson = strCode(1)
                                        lstFieldName.Add("行政区コード")
                                        ' The ward code is the row position in the old counting
                                        ' master, padded to the five digits that GetData fixes for
                                        ' ward codes. For example, the third row becomes "00003".
                                        ' The old rows were read ORDER BY c_key, so the numbering
                                        ' follows counting-code order.
                                        lstValue.Add((intLoopRow + 1).ToString.PadLeft(5, "0"c))
                                        lstFieldName.Add("行政区名")
                                        lstValue.Add(strName)
                                        lstFieldName.Add("選挙管理委員長名")
                                        lstValue.Add(strChairperson)
                                        lstFieldName.Add("検索時背景色")
                                        lstValue.Add(Integer.MinValue)
                                End Select

                                'DB
                                strSql = "INSERT INTO " & strCochangeoverGroup(intLoop) & "("
                                For intLoopField As Integer = 0 To lstFieldName.Count - 1
                                    strSql &= "[" & DirectCast(lstFieldName(intLoopField), String) & "],"
                                Next intLoopField
                                strSql &= "[UpdateTime],[UpdateUser])VALUES("
                                '挿入用データ
                                For intLoopField As Integer = 0 To lstValue.Count - 1
                                    ' Strings are quoted and every other value is cast to Integer,
                                    ' so only String and Integer values may be placed in lstValue.
                                    If TypeOf lstValue(intLoopField) Is String Then
                                        Dim strChar As String = DirectCast(lstValue(intLoopField), String)
                                        ' An empty string is written as SQL NULL. A blank old
                                        ' field and a link dropped above, such as an unknown
                                        ' 開票区コード, therefore both end up as NULL.
                                        If strChar.Length < 1 Then
                                            strSql &= "NULL,"
                                        Else
                                            ' Single quotes are doubled because the value is
                                            ' placed inside a SQL string literal.
                                            strSql &= "'" & strChar.Replace("'", "''") & "',"
                                        End If
                                    Else
                                        ' Non-string values are written as integer literals, so
                                        ' the Integer.MinValue "no colour" marker goes in as
                                        ' -2147483648, not as NULL. getColor treats it as out of
                                        ' range and returns Color.Empty.
                                        strSql &= CType(lstValue(intLoopField), Integer).ToString & ","
                                    End If
                                Next intLoopField
                                ' GetServerNowSql is inserted as SQL text, unquoted, so the
                                ' database server supplies UpdateTime.
                                strSql &= dbOperate.GetServerNowSql & ","
                                ' The user ID is quoted with doubled single quotes, like the
                                ' string values above.
                                strSql &= "'" & infUser.UserID.Replace("'", "''") & "');"
                                dbOperate.ExecuteCommandSql(objCommand, strSql)
                                ' Each migrated ward contains the counting district it was built from.
                                If intLoop = TableNames.行政区情報 Then
                                    ' Unlike the other inserts, this one runs once per command
                                    ' with parameters. Each command gets its own parameters and
                                    ' then clears them, so the next statement on that command
                                    ' starts without leftovers.
                                    For Each cmdWard As DbCommand In objCommand
                                        strSql = "INSERT INTO " & strCochangeoverGroup(TableNames.行政区内開票区情報)
                                        strSql &= "([行政区コード],[開票区コード],[UpdateTime],[UpdateUser])VALUES("
                                        ' The same padded row number as the ward row just
                                        ' inserted, so the relation points at that ward.
                                        strSql &= Database.AddParameter(cmdWard, (intLoopRow + 1).ToString.PadLeft(5, "0"c)) & ","
                                        ' The old counting row's c_key is the counting district
                                        ' this ward was built from.
                                        strSql &= Database.AddParameter(cmdWard, getString(row("c_key"))) & ","
                                        strSql &= dbOperate.GetServerNowSql & ","
                                        strSql &= Database.AddParameter(cmdWard, infUser.UserID) & ");"
                                        dbOperate.ExecuteCommandSql(cmdWard, strSql)
                                        cmdWard.Parameters.Clear()
                                    Next cmdWard
                                End If

                                'リストクリア
                                lstFieldName.Clear()
                                lstValue.Clear()
                                lstFieldName = Nothing
                                lstValue = Nothing
                            End If
                        Next intLoopRow
                    Next intLoop
                Catch ex As Exception
                    ' strSql holds the statement that failed, whichever table and row it belonged
                    ' to.
                    objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                End Try
            End If

            If objError Is Nothing Then
                '選挙区内開票区情報
                strSql = String.Empty
                Try
                    '旧データ
                    Dim intTargetRecordsCount As Integer = datOld(OldMasters.開票区関連付).Rows.Count
                    ' 選挙区内開票区情報 is filled only when there are pairs at all.
                    Dim blnTranslate As Boolean = intTargetRecordsCount > 0
                    '関連付件数と開票区数を比較
                    If blnTranslate = True Then
                        ' The number of pairs must equal the number of old counting districts.
                        blnTranslate = intTargetRecordsCount = datOld(OldMasters.開票区マスタ).Rows.Count
                        If blnTranslate = True Then
                            '各開票区の関連付は1件のみ（一致必須）
                            For intLoopRow As Integer = 0 To datOld(OldMasters.開票区マスタ).Rows.Count - 1
                                strSql = "[開票区コード]='"
                                strSql &= getString(datOld(OldMasters.開票区マスタ).Rows(intLoopRow)("c_key"))
                                strSql &= "'"
                                ' Each old counting district must appear in exactly one pair. For
                                ' example, with districts 1, 2 and 3, the pairs (A,1), (A,2),
                                ' (B,2) fail because 2 appears twice and 3 not at all. On failure
                                ' nothing is inserted for this table, but the migration still goes
                                ' on.
                                blnTranslate = datOld(OldMasters.開票区関連付).Select(strSql).Length = 1
                                strSql = String.Empty
                                If blnTranslate = False Then Exit For
                            Next intLoopRow
                        End If
                    End If
                    If blnTranslate = True Then
                        For intLoopRow As Integer = 0 To datOld(OldMasters.開票区関連付).Rows.Count - 1
                            Dim rowRelation As DataRow = datOld(OldMasters.開票区関連付).Rows(intLoopRow)
                            ' The statement is assembled from twelve parts with String.Concat.
                            Dim strSeigen(11) As String
                            strSeigen(0) = "INSERT INTO "
                            strSeigen(1) = strCochangeoverGroup(TableNames.選挙区内開票区情報)
                            strSeigen(2) = "([選挙区コード],[開票区コード],[UpdateTime],[UpdateUser])VALUES("
                            strSeigen(3) = "'"
                            ' The aliased columns of the pair query give the constituency and
                            ' counting codes of each pair.
                            strSeigen(4) = getString(rowRelation("選挙区コード"))
                            strSeigen(5) = "','"
                            strSeigen(6) = getString(rowRelation("開票区コード"))
                            strSeigen(7) = "',"
                            strSeigen(8) = dbOperate.GetServerNowSql
                            strSeigen(9) = ",'"
                            strSeigen(10) = infUser.UserID.Replace("'", "''")
                            strSeigen(11) = "');"
                            strSql = String.Concat(strSeigen)
                            dbOperate.ExecuteCommandSql(objCommand, strSql)
                            strSql = String.Empty
                        Next intLoopRow
                    End If
                Catch ex As Exception
                    objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                End Try
            End If

            If objError Is Nothing Then
                '受付可能開票区情報
                strSql = String.Empty
                Try
                    ' Accept-place links are built only when both the old accept master and the
                    ' old counting master have rows.
                    If datOld(OldMasters.受付場所マスタ).Rows.Count > 0 And _
                        datOld(OldMasters.開票区マスタ).Rows.Count > 0 Then
                        ' Every old accept row is compared with every old counting row, so the
                        ' work grows with the product of the two row counts.
                        For intLoopRowAccept As Integer = 0 To datOld(OldMasters.受付場所マスタ).Rows.Count - 1
                            Dim rowAccept As DataRow = datOld(OldMasters.受付場所マスタ).Rows(intLoopRowAccept)
                            ' c_swk of the old accept row holds the acceptable counting codes run
                            ' together.
                            Dim strAcceptCounting As String = getString(rowAccept("c_swk"))
                            ' An empty c_swk inserts no rows. getDataAccept reads an accept place
                            ' without rows as accepting every counting district.
                            If strAcceptCounting.Length > 0 Then
                                '受付可能な開票区の指定があるもの

                                For intLoopRowCounting As Integer = 0 To datOld(OldMasters.開票区マスタ).Rows.Count - 1
                                    ' The old counting master's c_key is the code matched against
                                    ' the tail of c_swk.
                                    Dim strCountingCode As String = getString(datOld(OldMasters.開票区マスタ).Rows(intLoopRowCounting)("c_key"))

                                    ' A counting district is acceptable when its code is the tail
                                    ' of c_swk. For example, with c_swk "1203", both the codes
                                    ' "03" and "3" match, and each matching district gets its own
                                    ' row.
                                    If strAcceptCounting.Length >= strCountingCode.Length Then
                                        ' The length check just above keeps the Substring start at
                                        ' zero or more, so a counting code longer than c_swk never
                                        ' matches.
                                        If strAcceptCounting.Substring(strAcceptCounting.Length - strCountingCode.Length).Equals(strCountingCode) Then
                                            Dim strSeigen(13) As String
                                            strSeigen(0) = "INSERT INTO "
                                            strSeigen(1) = strCochangeoverGroup(TableNames.受付可能開票区情報)
                                            strSeigen(2) = "([受付場所コード],[開票区コード],[UpdateTime],[UpdateUser])VALUES("
                                            strSeigen(3) = "'"
                                            strSeigen(4) = getString(rowAccept("c_key"))
                                            strSeigen(5) = "',"
                                            strSeigen(6) = "'"
                                            strSeigen(7) = strCountingCode
                                            strSeigen(8) = "',"
                                            strSeigen(9) = dbOperate.GetServerNowSql
                                            strSeigen(10) = ","
                                            strSeigen(11) = "'"
                                            strSeigen(12) = infUser.UserID.Replace("'", "''")
                                            strSeigen(13) = "');"
                                            strSql = String.Concat(strSeigen)
                                            dbOperate.ExecuteCommandSql(objCommand, strSql)
                                            strSql = String.Empty
                                        End If
                                    End If
                                Next intLoopRowCounting
                            End If
                        Next intLoopRowAccept
                    End If
                Catch ex As Exception
                    objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                End Try
            End If

            '旧テーブル削除
            If objError Is Nothing Then
                strSql = String.Empty
                Try
                    ' Runs over all six old masters in OldMasters order.
                    For intLoop As Integer = 0 To strOldmasters.Length - 1
                        ' Only masters that have their own c_id and at least one row are deleted
                        ' from TORMEDEX.
                        If strOldmasters(intLoop).Length > 0 AndAlso datOld(intLoop).Rows.Count > 0 Then
                            ' The TORMEDEX rows are removed inside the migration transactions, so
                            ' a rollback at the end keeps them.
                            strSql = "DELETE FROM TORMEDEX WHERE [c_id]='" & strOldmasters(intLoop) & "';"
                            dbOperate.ExecuteCommandSql(objCommand, strSql)
                            strSql = String.Empty
                        End If
                    Next intLoop
                Catch ex As Exception
                    objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                End Try
            End If


            '単純に届出書などの表示上の問題を解決するためビューを追加
            If objError Is Nothing Then
                ' The old master names stay usable as views over the new tables. The polls and
                ' accept views are redefined with the old column names. The other three names are
                ' dropped only when HasTable found them.
                For intLoop As Integer = 0 To datOld.Length - 1
                    ' Reset each pass so that a master with no statement, or a name that HasTable
                    ' did not find, runs nothing.
                    strSql = String.Empty

                    '投票区マスタ
                    Select Case intLoop
                        ' ALTER VIEW redefines an existing view; when no view of that name exists
                        ' the statement fails and is handled by the Try below like any other view
                        ' error.
                        Case OldMasters.投票区マスタ
                            Dim strSeigen(11) As String
                            strSeigen(0) = "ALTER VIEW "
                            strSeigen(1) = enuOldmasters(intLoop)
                            strSeigen(2) = " AS SELECT "
                            strSeigen(3) = "[投票区コード]AS[c_key],"
                            strSeigen(4) = "[投票区名]AS[c_data],"
                            strSeigen(5) = "[開票区コード]AS[c_swk],"
                            strSeigen(6) = "[開設時間帯]AS[c_ad],"
                            ' With SQL Server's default null handling, a NULL in any of the three
                            ' columns makes the whole c_seki NULL.
                            strSeigen(7) = "([住所]+','+[電話番号]+','+[FAX番号])AS[c_seki],"
                            strSeigen(8) = "[投票所名]AS[c_ad2]"
                            strSeigen(9) = " FROM "
                            strSeigen(10) = strCochangeoverGroup(TableNames.投票区情報)
                            strSeigen(11) = ";"
                            strSql = String.Concat(strSeigen)
                        ' The accept view exposes only code and name under the old column names
                        ' c_key and c_data.
                        Case OldMasters.受付場所マスタ
                            Dim strSeigen(7) As String
                            strSeigen(0) = "ALTER VIEW "
                            strSeigen(1) = enuOldmasters(intLoop)
                            strSeigen(2) = " AS SELECT "
                            strSeigen(3) = "[受付場所コード]AS[c_key],"
                            strSeigen(4) = "[受付場所名]AS[c_data]"
                            strSeigen(5) = " FROM "
                            strSeigen(6) = strCochangeoverGroup(TableNames.受付場所情報)
                            strSeigen(7) = ";"
                            strSql = String.Concat(strSeigen)
                        ' For these three names the old object is dropped rather than redefined,
                        ' and only when HasTable reported it.
                        Case OldMasters.開票区マスタ, _
                            OldMasters.選挙区マスタ, _
                            OldMasters.選挙区開票区マスタ
                            If isTableOld(intLoop) = True Then
                                strSql = "DROP VIEW " & enuOldmasters(intLoop) & ";"
                            End If
                    End Select

                    If strSql.Length > 0 Then
                        Try
                            dbOperate.ExecuteCommandSql(objCommand, strSql)
                        Catch ex As Exception
                            objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                            ' An OleDbException here sets blnChangeNeed, which still lets the
                            ' transactions commit below. The error itself is kept and thrown at
                            ' the end of the method.
                            blnChangeNeed = TypeOf ex Is System.Data.OleDb.OleDbException '他DB管轄リポジトリなのでテーブルは作成済み
                        End Try
                    End If

                    ' After the first failure no further view statement runs.
                    If objError IsNot Nothing Then Exit For
                Next intLoop
            End If

            'トランザクション終了
            If objTransaction IsNot Nothing Then
                ' Each transaction is ended on its own; a failure on one does not stop the others
                ' from being ended and disposed.
                For intLoop As Integer = 0 To objTransaction.Length - 1
                    Try
                        ' Or evaluates both sides. The commit happens on success, or after an
                        ' OleDbException on a view statement.
                        If objError Is Nothing Or blnChangeNeed = True Then
                            objTransaction(intLoop).Commit()
                        Else
                            objTransaction(intLoop).Rollback()
                        End If
                    Catch ex2 As Exception
                        ' A commit or rollback failure is reported only when nothing failed
                        ' earlier. Commands and transactions are disposed either way.
                        If objError Is Nothing Then
                            objError = New ExceptionDbConnect(ex2.Message, ex2)
                        End If
                    Finally
                        ' Commands are disposed together with their transactions in Finally,
                        ' whatever the commit or rollback did.
                        objCommand(intLoop).Dispose()
                        objCommand(intLoop) = Nothing
                        objTransaction(intLoop).Dispose()
                        objTransaction(intLoop) = Nothing
                    End Try
                Next intLoop
                objCommand = Nothing
                objTransaction = Nothing
            End If

            strCochangeoverGroup = Nothing

            ' The datOld slot of a failed read is Nothing and is skipped here.
            If datOld IsNot Nothing Then
                For intLoop As Integer = 0 To datOld.Length - 1
                    If datOld(intLoop) IsNot Nothing Then
                        datOld(intLoop).Dispose()
                        datOld(intLoop) = Nothing
                    End If
                Next intLoop
                datOld = Nothing
            End If

            strOldmasters = Nothing
        End If

        '必要な受付場所行政区変換
        If objError Is Nothing And blnNewTableEmpty = False Then
            'これは新テーブルにデータがある場合のみ実行
            objError = changeoverWardData(dbOperate, infUser)
        End If

        ' The connection is closed only when this method opened it. A MessageDialogErrorException
        ' on close is kept only if there is no earlier error. Any other close error is thrown at
        ' once when there is no earlier error, and otherwise dropped so that the earlier error is
        ' the one thrown.
        If isClose = True Then
            'データベース接続を閉じる
            Try
                dbOperate.CloseConnection(False)
            Catch ex As MessageDialogErrorException
                If objError Is Nothing Then objError = ex
            Catch ex As Exception
                If objError Is Nothing Then
                    ' Thrown straight from the Catch: with no earlier error, this close failure
                    ' becomes the method's exception.
                    Throw New ExceptionDbConnect(ex.Message, ex)
                End If
            End Try
        End If

        If objError IsNot Nothing Then
            ' The single exit for every recorded failure, reached only after the connection has
            ' been handled.
            Throw objError
        End If
    End Sub

    ''' <summary>必要な開票区情報・選挙区情報・受付場所情報が設定されているか</summary>
    ''' <param name="dbOperate">データベース接続用クラス</param>
    ''' <param name="infSystem">動作設定保持クラス</param>
    ''' <returns>適切ならTrue</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckProper(ByRef dbOperate As Database, ByRef infSystem As SystemSetting) As Boolean
        ' Returns True only when 投票区情報 and 受付場所情報 each have a row. With PluralWard set, 開票区情報 and
        ' 選挙区情報 must also have one. Each query runs only while the previous ones found rows.
        If infSystem Is Nothing Then
            ' All three checks run before any connection work, so a failing check leaves the
            ' connection untouched.
            Dim strError As String = "動作設定保持クラスが準備されていません。"
            Throw New ExceptionCommon(strError)
        End If
        If dbOperate Is Nothing Then
            Dim strError As String = "データベース接続用クラスが準備されていません。"
            Throw New ExceptionCommon(strError)
        End If
        If dbOperate.IsCreated = False Then
            Dim strError As String = "データベース接続が行われていません。"
            Throw New ExceptionCommon(strError)
        End If

        Dim objError As MessageDialogErrorException = Nothing
        Dim isClose As Boolean = False
        If dbOperate.IsOpened = False Then
            '接続が開かれていない場合

            'データベース接続を開く
            Try
                dbOperate.OpenConnection(False)
                isClose = True
            Catch ex As MessageDialogErrorException
                objError = ex
            Catch ex As Exception
                objError = New ExceptionDbConnect(ex.Message, ex)
            End Try
            If objError IsNot Nothing Then
                Throw objError
            End If
        End If

        ' Starts False, so a failed first query leaves the result False even though the error is
        ' thrown later.
        Dim blnReturn As Boolean = False

        ' TOP 1 suffices because only the presence of a row is tested.
        Dim strSql As String = "SELECT TOP 1 * FROM [投票区情報];"
        Dim dat As DataTable = Nothing
        Try
            dat = dbOperate.GetDataTable(strSql)
            ' If the query throws, blnReturn stays False and the error is thrown after the
            ' connection is closed.
            blnReturn = dat.Rows.Count > 0
        Catch ex As Exception
            objError = New ExceptionDbSelect(ex.Message, ex, strSql)
        Finally
            If dat IsNot Nothing Then
                dat.Dispose()
                dat = Nothing
            End If
        End Try
        If blnReturn = True Then
            ' Asked only when 投票区情報 has at least one row.
            strSql = "SELECT TOP 1 * FROM [受付場所情報];"
            Try
                dat = dbOperate.GetDataTable(strSql)
                blnReturn = dat.Rows.Count > 0
            Catch ex As Exception
                objError = New ExceptionDbSelect(ex.Message, ex, strSql)
            Finally
                If dat IsNot Nothing Then
                    dat.Dispose()
                    dat = Nothing
                End If
            End Try
        End If
        ' And evaluates both sides, so infSystem.PluralWard is read even when blnReturn is already
        ' False.
        If blnReturn = True And infSystem.PluralWard = True Then
            ' With PluralWard set, the counting and constituency tables must also be filled.
            strSql = "SELECT TOP 1 * FROM [開票区情報];"
            Try
                dat = dbOperate.GetDataTable(strSql)
                blnReturn = dat.Rows.Count > 0
            Catch ex As Exception
                objError = New ExceptionDbSelect(ex.Message, ex, strSql)
            Finally
                If dat IsNot Nothing Then
                    dat.Dispose()
                    dat = Nothing
                End If
            End Try

            If blnReturn = True Then
                ' Asked only when 開票区情報 has a row.
                strSql = "SELECT TOP 1 * FROM [選挙区情報];"
                Try
                    dat = dbOperate.GetDataTable(strSql)
                    blnReturn = dat.Rows.Count > 0
                Catch ex As Exception
                    objError = New ExceptionDbSelect(ex.Message, ex, strSql)
                Finally
                    If dat IsNot Nothing Then
                        dat.Dispose()
                        dat = Nothing
                    End If
                End Try
            End If
        End If

        ' Same close handling as ChangeoverData: the connection is closed only when opened here,
        ' and an earlier error wins over a close error.
        If isClose = True Then
            'データベース接続を閉じる
            Try
                dbOperate.CloseConnection(False)
            Catch ex As MessageDialogErrorException
                If objError Is Nothing Then objError = ex
            Catch ex As Exception
                If objError Is Nothing Then
                    Throw New ExceptionDbConnect(ex.Message, ex)
                End If
            End Try
        End If

        If objError IsNot Nothing Then
            Throw objError
        End If

        ' Example: rows in 投票区情報 and 受付場所情報 but an empty 開票区情報 give False with PluralWard set and
        ' True with it unset.
        Return blnReturn
    End Function

    ''' <summary>受付場所の一覧を返す</summary>
    Public Function GetAcceptArray() As CodeItemString()
        ' An empty list gives a zero-length array rather than Nothing, so callers can loop without
        ' a check.
        If mListAccept.Count <= 0 Then
            Return New CodeItemString() {}
        End If
        Dim items(mListAccept.Count - 1) As CodeItemString
        ' Items follow mListAccept, which is in 受付場所コード order, each built from the accept place's
        ' name and code.
        For intLoop As Integer = 0 To mListAccept.Count - 1
            Dim infAccept As AcceptInfo = mListAccept(intLoop)
            items(intLoop) = New CodeItemString(infAccept.Name, infAccept.Code)
        Next intLoop
        Return items
    End Function

    ''' <summary>受付場所名を返す</summary>
    Public Function GetAcceptName(ByRef strAcceptCode As String) As String
        ' A Nothing code gives an empty string instead of failing in Equals.
        If strAcceptCode Is Nothing Then
            Return String.Empty
        End If
        For intLoop As Integer = 0 To mListAccept.Count - 1
            Dim infAccept As AcceptInfo = mListAccept(intLoop)
            ' String.Equals is ordinal, so the code must match exactly, including case.
            If strAcceptCode.Equals(infAccept.Code) Then
                Return infAccept.Name
            End If
        Next intLoop
        ' An unknown code gives an empty string, the same as Nothing.
        Return String.Empty
    End Function

    ''' <summary>受付場所で受付可能な投票区コードを返す</summary>
    Public Function GetAcceptPollsCodes(ByRef strAcceptCode As String) As String()
        ' The result is built in two steps: the accept place's counting codes from
        ' GetAcceptRestrictCode, then the polls districts of those codes.
        Dim strReturn() As String = Nothing
        Dim strCounting() As String = GetAcceptRestrictCode(strAcceptCode)
        Dim items() As CodeItemString = Nothing
        If strCounting IsNot Nothing OrElse strCounting.Length < 1 Then
            ' strCounting is a String array, so this calls the GetPollsArray overload that takes
            ' several counting codes and lists each polls district once.
            items = GetPollsArray(strCounting)
            If items IsNot Nothing OrElse items.Length < 1 Then
                strReturn = New String(items.Length - 1) {}
                For intLoop As Integer = 0 To items.Length - 1
                    ' Only the codes are kept; their order follows the counting codes first, then
                    ' each district's own polls order.
                    strReturn(intLoop) = items(intLoop).Code
                Next intLoop
            End If
        End If
        strCounting = Nothing
        items = Nothing
        If strReturn IsNot Nothing Then
            Return strReturn
        End If
        ' When nothing was built above, a zero-length array is returned instead of Nothing.
        Return New String() {}
    End Function

    ''' <summary>受付場所で受付可能な開票区コードを返す</summary>
    Public Function GetAcceptRestrictCode(ByRef strAcceptCode As String) As String()
        ' A Nothing code matches no accept place and gives an empty array.
        If strAcceptCode Is Nothing Then
            Return New String() {}
        End If
        For intLoop As Integer = 0 To mListAccept.Count - 1
            Dim infAccept As AcceptInfo = mListAccept(intLoop)
            If strAcceptCode.Equals(infAccept.Code) Then
                ' An accept place whose relation rows name no loaded counting district has an
                ' empty Counting list and gives an empty array here.
                If infAccept.Counting.Count < 1 Then
                    Return New String() {}
                End If
                Dim strCodes(infAccept.Counting.Count - 1) As String
                For intLoopCounting As Integer = 0 To infAccept.Counting.Count - 1
                    ' The codes follow the accept place's Counting list, which is in mListCounting
                    ' order.
                    strCodes(intLoopCounting) = DirectCast(infAccept.Counting(intLoopCounting), CountingInfo).Code
                Next intLoopCounting
                Return strCodes
            End If
        Next intLoop
        Return New String() {}
    End Function

    ''' <summary>投票区の属する行政区名を返す</summary>
    Public Function GetWardNameFromPolls(ByRef strPollsCode As String) As String
        If strPollsCode Is Nothing Then
            Return String.Empty
        End If
        ' Takes the first ward in mListWard order whose counting districts contain the code; a
        ' polls district reachable through two wards reports the first.
        Dim infWard As WardInfo = getBelongPollsWard(mListWard, strPollsCode)
        If infWard IsNot Nothing Then
            Return infWard.Name
        End If
        ' An unknown polls code, or one in no ward's counting district, gives an empty string.
        Return String.Empty
    End Function

    ''' <summary>投票区の選挙人を受付可能な受付場所名を返す</summary>
    Public Function GetCanAcceptNames(ByRef strPollsCode As String) As String()
        If strPollsCode Is Nothing Then
            Return New String() {}
        End If
        ' Collects the matching AcceptInfo objects in mListAccept order before the names are
        ' copied out.
        Dim lstAccept As New ArrayList
        Dim strReturn() As String
        For intLoop As Integer = 0 To mListAccept.Count - 1
            Dim infAccept As AcceptInfo = mListAccept(intLoop)
            ' An accept place is listed once even when several of its counting districts contain
            ' the code.
            If isBelongPollsCounting(infAccept.Counting, strPollsCode) Then
                lstAccept.Add(infAccept)
            End If
        Next intLoop
        If lstAccept.Count > 0 Then
            strReturn = New String(lstAccept.Count - 1) {}
        Else
            ' No match gives a zero-length array, so callers can loop without a Nothing check.
            strReturn = New String() {}
        End If
        For intLoop As Integer = 0 To lstAccept.Count - 1
            strReturn(intLoop) = DirectCast(lstAccept(intLoop), AcceptInfo).Name
        Next intLoop
        lstAccept.Clear()
        lstAccept = Nothing
        Return strReturn
    End Function

    ''' <summary>投票区の属する行政区の選挙管理委員長名を返す</summary>
    Public Function GetChairpersonNameFromPolls(ByRef strPollsCode As String) As String
        ' The system-wide chairperson is the default when the polls district is in no ward.
        Dim strReturn As String
        If AppGlobal.System IsNot Nothing Then
            strReturn = AppGlobal.System.ChairpersonName
        Else
            strReturn = String.Empty
        End If
        ' A ward's own chairperson replaces the default only when it is not empty.
        If strPollsCode IsNot Nothing Then
            Dim infWard As WardInfo = getBelongPollsWard(mListWard, strPollsCode)
            ' getDataWard already fills a blank chairperson with the system name when
            ' AppGlobal.System was set at load, so this check mainly matters when it was not.
            If infWard IsNot Nothing AndAlso String.IsNullOrEmpty(infWard.Chairperson) = False Then
                strReturn = infWard.Chairperson
            End If
        End If
        Return strReturn
    End Function

    ''' <summary>共通投票所の一覧を返す</summary>
    Public Function GetCommonPollsArray(Optional ByVal getSE As Boolean = False) As CodeItemString()
        ' With no stations the result is empty even when getSE is True; the SE entry is not added
        ' on its own.
        If mListCommonPolls.Count = 0 Then
            Return New CodeItemString() {}
        End If
        Dim items(mListCommonPolls.Count - 1) As CodeItemString
        For intLoop As Integer = 0 To mListCommonPolls.Count - 1
            Dim infCommonPolls As CommonPollsInfo = mListCommonPolls(intLoop)
            ' Items follow mListCommonPolls, which is in 共通投票所コード order.
            items(intLoop) = New CodeItemString(infCommonPolls.Name, infCommonPolls.Code)
        Next intLoop
        ' The SE entry is appended after the loaded stations.
        If getSE = True Then
            ' ReDim Preserve with upper bound items.Count grows the array by one. For example,
            ' three stations give an upper bound of 3, four slots, and the SE item in slot 3.
            ReDim Preserve items(items.Count)
            items(items.Count - 1) = New CodeItemString(CommonPollsInfo.NameForSE, CommonPollsInfo.CodeForSE)
        End If
        Return items
    End Function

    ''' <summary>共通投票所名を返す</summary>
    Public Function GetCommonPollsName(ByRef strCommonPollsCode As String) As String
        If strCommonPollsCode Is Nothing Then
            Return String.Empty
        End If
        ' The SE code is recognised before the list is searched, so it has a name even when no
        ' station is loaded.
        If CommonPollsInfo.IsCodeForSE(strCommonPollsCode) Then
            Return CommonPollsInfo.NameForSE
        End If
        ' Stations are matched by exact ordinal code; an unknown code gives an empty string.
        For intLoop As Integer = 0 To mListCommonPolls.Count - 1
            Dim infCommonPolls As CommonPollsInfo = mListCommonPolls(intLoop)
            If strCommonPollsCode.Equals(infCommonPolls.Code) Then
                Return infCommonPolls.Name
            End If
        Next intLoop
        Return String.Empty
    End Function

    ''' <summary>共通投票所の背景色を返す</summary>
    Public Function GetCommonPollsPlaceColor(ByRef strCommonPollsCode As String) As System.Drawing.Color
        ' An unknown code, or a station without a colour, gives SystemColors.Desktop, the same
        ' default as GetAcceptPlaceColor.
        Dim colReturn As System.Drawing.Color = System.Drawing.SystemColors.Desktop
        If strCommonPollsCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListCommonPolls.Count - 1
                Dim infCommonPolls As CommonPollsInfo = mListCommonPolls(intLoop)
                ' The stored code was filled by getString at load, which turns NULL into an empty
                ' string, so Equals is called on a real string.
                If infCommonPolls.Code.Equals(strCommonPollsCode) Then
                    If infCommonPolls.Color.Equals(System.Drawing.Color.Empty) = False Then
                        colReturn = infCommonPolls.Color
                    End If
                    ' The search stops at the first match even when that station has no colour.
                    Exit For
                End If
            Next intLoop
        End If
        Return colReturn
    End Function

    ''' <summary>共通投票所が全投票区を受け付けるか</summary>
    Public Function GetCommonPollsIsAll(ByRef strCommonPollsCode As String) As Boolean
        If strCommonPollsCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListCommonPolls.Count - 1
                Dim infCommonPolls As CommonPollsInfo = mListCommonPolls(intLoop)
                ' The first station with the code decides; an unknown code or Nothing gives False.
                If infCommonPolls.Code.Equals(strCommonPollsCode) Then
                    ' HasAllPolls was fixed at load time by getDataCommonPolls from the link count
                    ' and the polls count.
                    Return infCommonPolls.HasAllPolls
                End If
            Next intLoop
        End If
        Return False
    End Function

    ''' <summary>共通投票所で受付可能な投票区コードを返す</summary>
    Public Function GetCommonPollsPollsCodes(ByRef strCommonPollsCode As String) As String()
        Dim strReturn() As String = Nothing
        If strCommonPollsCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListCommonPolls.Count - 1
                Dim infCommonPolls As CommonPollsInfo = mListCommonPolls(intLoop)
                If infCommonPolls.Code.Equals(strCommonPollsCode) Then
                    ' A station with no linked polls districts ends the search and gives an empty
                    ' array rather than Nothing.
                    If infCommonPolls.Polls Is Nothing OrElse infCommonPolls.Polls.Count <= 0 Then
                        Exit For
                    End If
                    strReturn = New String(infCommonPolls.Polls.Count - 1) {}
                    For intLoopPolls As Integer = 0 To infCommonPolls.Polls.Count - 1
                        ' The codes come from the PollsInfo objects linked to the station at load.
                        strReturn(intLoopPolls) = DirectCast(infCommonPolls.Polls(intLoopPolls), PollsInfo).Code
                    Next intLoopPolls
                    Exit For
                End If
            Next intLoop
        End If
        If strReturn IsNot Nothing Then
            Return strReturn
        End If
        Return New String() {}
    End Function

    ''' <summary>投票区の選挙人を受付可能な共通投票所名を返す</summary>
    Public Function GetCanCommonPollsNames(ByRef strPollsCode As String) As String()
        If strPollsCode Is Nothing Then
            Return New String() {}
        End If
        Dim lstCommonPolls As New ArrayList
        Dim strReturn() As String
        For intLoop As Integer = 0 To mListCommonPolls.Count - 1
            Dim infCommonPolls As CommonPollsInfo = mListCommonPolls(intLoop)
            ' A station is listed once when any of its linked polls districts has the code.
            If isBelongPolls(infCommonPolls.Polls, strPollsCode) Then
                lstCommonPolls.Add(infCommonPolls)
            End If
        Next intLoop
        If lstCommonPolls.Count > 0 Then
            strReturn = New String(lstCommonPolls.Count - 1) {}
        Else
            ' No matching station gives a zero-length array.
            strReturn = New String() {}
        End If
        For intLoop As Integer = 0 To lstCommonPolls.Count - 1
            strReturn(intLoop) = DirectCast(lstCommonPolls(intLoop), CommonPollsInfo).Name
        Next intLoop
        lstCommonPolls.Clear()
        lstCommonPolls = Nothing
        Return strReturn
    End Function

    ''' <summary>全選挙種別の選挙区一覧を返す</summary>
    Public Function GetConstituencyArray() As CodeItemString()
        Dim items() As CodeItemString
        ' With isAllKind True, getConstituencyList ignores the kind argument and uses the current
        ' election's kinds, so the Nothing passed here has no effect.
        Dim lstConstituency As ArrayList = getConstituencyList(Nothing, Nothing, True)
        ' No election object, or an election without kinds, gives an empty array.
        If lstConstituency.Count < 1 Then
            items = New CodeItemString() {}
        Else
            items = New CodeItemString(lstConstituency.Count - 1) {}
        End If
        For intLoop As Integer = 0 To lstConstituency.Count - 1
            Dim infConstituency As ConstituencyInfo = DirectCast(lstConstituency(intLoop), ConstituencyInfo)
            items(intLoop) = New CodeItemString(infConstituency.Name, infConstituency.Code)
            ' CodeShow falls back to the code at load, so it is filled whenever the code is.
            items(intLoop).CodeShow = infConstituency.CodeShow
        Next intLoop
        lstConstituency.Clear()
        Return items
    End Function

    ''' <summary>選挙種別の選挙区一覧を返す</summary>
    Public Function GetConstituencyArray(ByRef strKind As String) As CodeItemString()
        ' Nothing or an empty kind means every kind of the current election.
        If String.IsNullOrEmpty(strKind) Then
            Return GetConstituencyArray()
        End If
        ' The text is parsed as an integer; non-numeric text gives NONE, and the other overload
        ' then lists the NONE constituencies.
        Dim intKind As ElectionKind = getElectionKind(strKind)
        Return GetConstituencyArray(intKind)
    End Function

    ''' <summary>選挙種別の選挙区一覧を返す</summary>
    Public Function GetConstituencyArray(ByVal intKind As ElectionKind) As CodeItemString()
        Dim items() As CodeItemString
        ' A kind with no loaded constituency is turned into NONE by getConstituencyList, so the
        ' NONE constituencies, such as the placeholder, are listed instead of nothing.
        Dim lstConstituency As ArrayList = getConstituencyList(intKind, Nothing, False)
        If lstConstituency.Count < 1 Then
            items = New CodeItemString() {}
        Else
            items = New CodeItemString(lstConstituency.Count - 1) {}
        End If
        For intLoop As Integer = 0 To lstConstituency.Count - 1
            Dim infConstituency As ConstituencyInfo = DirectCast(lstConstituency(intLoop), ConstituencyInfo)
            items(intLoop) = New CodeItemString(infConstituency.Name, infConstituency.Code)
            items(intLoop).CodeShow = infConstituency.CodeShow
        Next intLoop
        lstConstituency.Clear()
        Return items
    End Function

    ''' <summary>選挙区内の開票区一覧を返す</summary>
    Public Function GetConstituencyCounting(ByVal strCode As String) As CodeItemString()
        Dim items() As CodeItemString = Nothing
        ' A Nothing code skips the search and gives an empty array.
        If strCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListConstituency.Count - 1
                Dim infConstituency As ConstituencyInfo = mListConstituency(intLoop)
                ' The first constituency with the code decides. It is searched across all loaded
                ' kinds, not only the current election's.
                If infConstituency.Code.Equals(strCode) Then
                    If infConstituency.Counting.Count <= 0 Then
                        Exit For
                    End If
                    items = New CodeItemString(infConstituency.Counting.Count - 1) {}
                    For intLoopCounting As Integer = 0 To infConstituency.Counting.Count - 1
                        Dim infCounting As CountingInfo = DirectCast(infConstituency.Counting(intLoopCounting), CountingInfo)
                        ' Items follow the constituency's Counting list, which is in mListCounting
                        ' order.
                        items(intLoopCounting) = New CodeItemString(infCounting.Name, infCounting.Code)
                    Next intLoopCounting
                    Exit For
                End If
            Next intLoop
        End If
        If items Is Nothing Then
            items = New CodeItemString() {}
        End If
        Return items
    End Function

    ''' <summary>選挙区の選挙種別を返す</summary>
    Public Function GetConstituencyKind(ByVal strCode As String) As ElectionKind
        ' Gives NONE when the code is unknown or when no election is set.
        Dim lstConstituency As ArrayList = getConstituencyList(Nothing, strCode, True)
        ' The first constituency in mListConstituency order that has the code among the current
        ' election's kinds.
        If lstConstituency.Count > 0 Then
            Return DirectCast(lstConstituency(0), ConstituencyInfo).Kind
        End If
        Return ElectionKind.NONE
    End Function

    ''' <summary>選挙区名を返す</summary>
    Public Function GetConstituencyName(ByRef strCode As String) As String
        ' Limited to the current election's kinds, so a loaded constituency of another kind gives
        ' an empty string.
        Dim lstConstituency As ArrayList = getConstituencyList(Nothing, strCode, True)
        If lstConstituency.Count > 0 Then
            Return DirectCast(lstConstituency(0), ConstituencyInfo).Name
        End If
        Return String.Empty
    End Function

    ''' <summary>投票区の属する選挙区名を返す</summary>
    Public Function GetConstituencyNameFromPolls(ByVal strKind As String, ByRef strCode As String) As String
        ' The kind text is parsed as an integer; unparseable text gives NONE.
        Dim intKind As ElectionKind = getElectionKind(strKind)
        Return GetConstituencyNameFromPolls(intKind, strCode)
    End Function

    ''' <summary>投票区の属する選挙区名を返す</summary>
    Public Function GetConstituencyNameFromPolls(ByVal intKind As ElectionKind, ByRef strCode As String) As String
        If strCode Is Nothing Then
            Return String.Empty
        End If
        ' The first constituency of the kind that contains the polls district wins. A kind with no
        ' constituency falls back to the NONE entries.
        Dim lstConstituency As ArrayList = getConstituencyList(intKind, Nothing, False)
        Dim strReturn As String = String.Empty
        For intLoop As Integer = 0 To lstConstituency.Count - 1
            Dim infConstituency As ConstituencyInfo = DirectCast(lstConstituency(intLoop), ConstituencyInfo)
            Dim isBelong As Boolean = False
            ' Walks constituency, then its counting districts, then their polls districts, and
            ' stops at the first hit on every level.
            For intLoopCounting As Integer = 0 To infConstituency.Counting.Count - 1
                Dim infCounting As CountingInfo = DirectCast(infConstituency.Counting(intLoopCounting), CountingInfo)
                For intLoopPolls As Integer = 0 To infCounting.Polls.Count - 1
                    If DirectCast(infCounting.Polls(intLoopPolls), PollsInfo).Code.Equals(strCode) Then
                        isBelong = True
                        Exit For
                    End If
                Next intLoopPolls
                If isBelong = True Then
                    Exit For
                End If
            Next intLoopCounting
            If isBelong = True Then
                strReturn = infConstituency.Name
                Exit For
            End If
        Next intLoop
        lstConstituency.Clear()
        ' An empty string means no constituency of the kind contains the polls district.
        Return strReturn
    End Function

    ''' <summary>開票区の一覧を返す</summary>
    Public Function GetCountingArray() As CodeItemString()
        If mListCounting.Count < 1 Then
            Return New CodeItemString() {}
        End If
        ' Includes the placeholder counting district when 開票区情報 was empty, so after a successful
        ' load there is at least one item.
        Dim items(mListCounting.Count - 1) As CodeItemString
        For intLoop As Integer = 0 To mListCounting.Count - 1
            Dim infCounting As CountingInfo = mListCounting(intLoop)
            items(intLoop) = New CodeItemString(infCounting.Name, infCounting.Code)
        Next intLoop
        Return items
    End Function

    ''' <summary>開票区の属する行政区の選挙管理委員長名を返す</summary>
    Public Function GetCountingChairperson(ByRef strCode As String) As String
        Dim strReturn As String = String.Empty
        If strCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListWard.Count - 1
                Dim infWard As WardInfo = mListWard(intLoop)
                For intLoopCounting As Integer = 0 To infWard.Counting.Count - 1
                    Dim infCounting As CountingInfo = DirectCast(infWard.Counting(intLoopCounting), CountingInfo)
                    ' The first ward that contains the counting district wins.
                    If infCounting.Code.Equals(strCode) Then
                        ' If the first ward containing the district has a blank chairperson, the
                        ' result is empty even when a later ward has one.
                        If String.IsNullOrEmpty(infWard.Chairperson) = False Then
                            strReturn = infWard.Chairperson
                        End If
                        Return strReturn
                    End If
                Next intLoopCounting
            Next intLoop
        End If
        ' Nothing or an unknown counting code gives an empty string.
        Return strReturn
    End Function

    ''' <summary>開票区名を返す</summary>
    Public Function GetCountingName(ByRef strCode As String) As String
        If strCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListCounting.Count - 1
                Dim infCounting As CountingInfo = mListCounting(intLoop)
                ' Exact ordinal match against the loaded codes, the placeholder's '*' code
                ' included.
                If infCounting.Code.Equals(strCode) Then
                    Return infCounting.Name
                End If
            Next intLoop
        End If
        Return String.Empty
    End Function

    ''' <summary>投票区の属する開票区コードを返す</summary>
    Public Function GetCountingCodeFromPolls(ByRef strCode As String) As String
        If strCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListCounting.Count - 1
                Dim infCounting As CountingInfo = mListCounting(intLoop)
                Dim isBelong As Boolean = False
                For intLoopPolls As Integer = 0 To infCounting.Polls.Count - 1
                    ' Returns the first counting district in mListCounting order whose Polls list
                    ' has the code. With only the placeholder district, every loaded polls
                    ' district belongs to it.
                    If DirectCast(infCounting.Polls(intLoopPolls), PollsInfo).Code.Equals(strCode) Then
                        isBelong = True
                        Exit For
                    End If
                Next intLoopPolls
                If isBelong = True Then
                    Return infCounting.Code
                End If
            Next intLoop
        End If
        Return String.Empty
    End Function

    ''' <summary>投票区の属する開票区名を返す</summary>
    Public Function GetCountingNameFromPolls(ByRef strPollsCode As String) As String
        If strPollsCode Is Nothing Then
            Return String.Empty
        End If
        ' Same search as GetCountingCodeFromPolls, done through getBelongPollsCounting, but the
        ' name is returned.
        Dim infCounting As CountingInfo = getBelongPollsCounting(mListCounting, strPollsCode)
        If infCounting IsNot Nothing Then
            Return infCounting.Name
        End If
        Return String.Empty
    End Function

    ''' <summary>開票区のコードと名前を返す</summary>
    Public Function GetCountingSpecify(ByRef strCountingCode As String) As CodeItemString
        If strCountingCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListCounting.Count - 1
                Dim infCounting As CountingInfo = mListCounting(intLoop)
                If infCounting.Code.Equals(strCountingCode) Then
                    Return New CodeItemString(infCounting.Name, infCounting.Code)
                End If
            Next intLoop
        End If
        ' Unlike most lookups here, an unknown or Nothing code gives Nothing, not an empty item,
        ' so callers must check for it.
        Return Nothing
    End Function

    ''' <summary>開票区の属する行政区名を返す</summary>
    Public Function GetCountingWardName(ByRef strCountingCode As String) As String
        ' There is no Nothing check; a Nothing code matches no counting district because
        ' String.Equals returns False for Nothing, and the result is empty.
        For intLoop As Integer = 0 To mListWard.Count - 1
            Dim infWard As WardInfo = mListWard(intLoop)
            For intLoopCounting As Integer = 0 To infWard.Counting.Count - 1
                Dim infCounting As CountingInfo = DirectCast(infWard.Counting(intLoopCounting), CountingInfo)
                If infCounting.Code.Equals(strCountingCode) Then
                    ' The first ward in mListWard order that contains the district wins; with the
                    ' placeholder ward every district gets that ward's name.
                    Return infWard.Name
                End If
            Next intLoopCounting
        Next intLoop
        Return String.Empty
    End Function

    ''' <summary>投票区の一覧を返す</summary>
    Public Function GetPollsArray() As CodeItemString()
        ' Items follow mListPolls, which is in 投票区コード order.
        If mListPolls.Count > 0 Then
            Dim items(mListPolls.Count - 1) As CodeItemString
            For intLoop As Integer = 0 To mListPolls.Count - 1
                Dim infPolls As PollsInfo = mListPolls(intLoop)
                items(intLoop) = New CodeItemString(infPolls.Name, infPolls.Code)
            Next intLoop
            Return items
        End If
        Return New CodeItemString() {}
    End Function

    ''' <summary>開票区内の投票区一覧を返す</summary>
    Public Function GetPollsArray(ByRef strCountingCode As String) As CodeItemString()
        If strCountingCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListCounting.Count - 1
                Dim infCounting As CountingInfo = mListCounting(intLoop)
                If infCounting.Code.Equals(strCountingCode) Then
                    ' A counting district without polls districts gives an empty array.
                    If infCounting.Polls.Count <= 0 Then
                        Exit For
                    End If
                    Dim items(infCounting.Polls.Count - 1) As CodeItemString
                    For intLoopPolls As Integer = 0 To infCounting.Polls.Count - 1
                        Dim infPolls As PollsInfo = DirectCast(infCounting.Polls(intLoopPolls), PollsInfo)
                        ' Items follow the district's Polls list, built from the polls rows whose
                        ' 開票区コード matches.
                        items(intLoopPolls) = New CodeItemString(infPolls.Name, infPolls.Code)
                    Next intLoopPolls
                    Return items
                End If
            Next intLoop
        End If
        Return New CodeItemString() {}
    End Function

    ''' <summary>複数の開票区内の投票区一覧を返す</summary>
    Public Function GetPollsArray(ByVal strCountingCodes() As String) As CodeItemString()
        Dim items() As CodeItemString
        Dim lstPolls As New ArrayList
        If strCountingCodes IsNot Nothing Then
            For intLoop As Integer = 0 To strCountingCodes.Length - 1
                ' Nothing entries are skipped, and unknown codes add nothing.
                If strCountingCodes(intLoop) IsNot Nothing Then
                    For intLoopCounting As Integer = 0 To mListCounting.Count - 1
                        Dim infCounting As CountingInfo = mListCounting(intLoopCounting)
                        If infCounting.Code.Equals(strCountingCodes(intLoop)) Then
                            For intLoopPolls As Integer = 0 To infCounting.Polls.Count - 1
                                Dim infPolls As PollsInfo = DirectCast(infCounting.Polls(intLoopPolls), PollsInfo)
                                ' A polls district reached through several counting codes is
                                ' listed once, in order of first appearance.
                                If lstPolls.Contains(infPolls) = False Then
                                    lstPolls.Add(infPolls)
                                End If
                            Next intLoopPolls
                            ' The inner search stops at the first counting district with the code.
                            Exit For
                        End If
                    Next intLoopCounting
                End If
            Next intLoop
        End If
        ' Example: the codes {"1","1"} list the polls districts of district 1 once, because the
        ' second pass finds each PollsInfo already collected.
        If lstPolls.Count > 0 Then
            items = New CodeItemString(lstPolls.Count - 1) {}
            For intLoop As Integer = 0 To lstPolls.Count - 1
                Dim infPolls As PollsInfo = DirectCast(lstPolls(intLoop), PollsInfo)
                items(intLoop) = New CodeItemString(infPolls.Name, infPolls.Code)
            Next intLoop
        Else
            items = New CodeItemString() {}
        End If
        lstPolls.Clear()
        Return items
    End Function

    ''' <summary>選挙区・開票区内の投票区一覧を返す</summary>
    Public Function GetPollsArray(ByRef strConstituencyCode As String, ByRef strCountingCode As String) As CodeItemString()
        Dim items() As CodeItemString
        ' Only constituencies of the current election's kinds are searched.
        Dim lstConstituency As ArrayList = getConstituencyList(Nothing, strConstituencyCode, True)
        Dim lstPolls As New ArrayList
        For intLoop As Integer = 0 To lstConstituency.Count - 1
            Dim infConstituency As ConstituencyInfo = DirectCast(lstConstituency(intLoop), ConstituencyInfo)
            For intLoopCounting As Integer = 0 To infConstituency.Counting.Count - 1
                Dim infCounting As CountingInfo = DirectCast(infConstituency.Counting(intLoopCounting), CountingInfo)
                ' Only counting districts of the matching constituencies are searched, so a
                ' counting code outside them gives an empty array.
                If infCounting.Code.Equals(strCountingCode) Then
                    For intLoopPolls As Integer = 0 To infCounting.Polls.Count - 1
                        Dim infPolls As PollsInfo = DirectCast(infCounting.Polls(intLoopPolls), PollsInfo)
                        If lstPolls.Contains(infPolls) = False Then
                            lstPolls.Add(infPolls)
                        End If
                    Next intLoopPolls
                End If
            Next intLoopCounting
        Next intLoop
        If lstPolls.Count > 0 Then
            items = New CodeItemString(lstPolls.Count - 1) {}
            For intLoop As Integer = 0 To lstPolls.Count - 1
                Dim infPolls As PollsInfo = DirectCast(lstPolls(intLoop), PollsInfo)
                items(intLoop) = New CodeItemString(infPolls.Name, infPolls.Code)
            Next intLoop
        Else
            items = New CodeItemString() {}
        End If
        lstConstituency.Clear()
        lstPolls.Clear()
        Return items
    End Function

    ''' <summary>選挙区・開票区コンボボックスの選択値から投票区一覧を返す</summary>
    Public Function GetPollsArrayFromAreaCombobox(ByVal FMS As String, ByVal FMK As String) As CodeItemString()
        ' "ALL" is compared with =, so under Option Compare Text its case does not matter. "ALL"
        ' in FMK means every counting district of FMS; "ALL" in FMS means no constituency or ward
        ' filter.
        If FMK = "ALL" Then
            If FMS = "ALL" Then
                ' And and Or evaluate every operand, so AppGlobal.Terminal is read even when
                ' UseTerminalRestriction is False.
                If AppGlobal.System.UseTerminalRestriction And (Not AppGlobal.Terminal.UseTerminalPluralWard Or AppGlobal.System.SearchForOnlyWard) Then
                    ' The result comes from the terminal's counting districts only. A terminal
                    ' with none gives an empty list, not every polls district.
                    Dim strTerminalCounting() As String = GetTerminalCountingCodes(AppGlobal.Terminal.SystemName.ToUpper())
                    Return GetPollsArray(strTerminalCounting)
                End If
                ' Without the terminal condition, "ALL" in both values means every polls district.
                Return GetPollsArray()
            End If
            Dim items() As CodeItemString
            ' When the combobox lists wards, FMS is a ward code and the terminal's counting
            ' districts inside that ward are used. Otherwise FMS is a constituency code.
            If Module1.選挙区開票区Combobox_Is行政区() Then
                ' GetTerminalCounting with a ward code returns only the terminal's counting
                ' districts that lie in that ward; a terminal lacking either restriction gives
                ' none.
                items = GetTerminalCounting(AppGlobal.Terminal.SystemName.ToUpper(), FMS)
            Else
                ' The counting districts of the constituency code, searched across every loaded
                ' constituency.
                items = GetConstituencyCounting(FMS)
            End If
            ' An empty items array has an upper bound of -1, which gives a zero-length strCodes
            ' and an empty result.
            Dim strCodes(items.GetUpperBound(0)) As String
            For intLoop As Integer = 0 To items.GetUpperBound(0)
                strCodes(intLoop) = items(intLoop).Code
            Next intLoop
            Return GetPollsArray(strCodes)
        End If
        If Module1.選挙区開票区Combobox_Is行政区() Then
            If FMS = "ALL" Then
                ' With a ward combobox and FMS "ALL", the counting code is used without any ward
                ' check.
                Return GetPollsArray(FMK)
            End If
            ' A counting code outside the chosen ward gives an empty list.
            Dim strWardCounting() As String = GetWardCountingCode(FMS)
            ' Contains compares with the default string equality, so the counting code must match
            ' the ward's codes exactly.
            If strWardCounting.Contains(FMK) Then
                Return GetPollsArray(FMK)
            End If
            Return New CodeItemString() {}
        End If
        If FMS = "ALL" Then
            Return GetPollsArray(FMK)
        End If
        ' Both values are specific: the polls districts of that counting district inside that
        ' constituency, among the current election's kinds.
        Return GetPollsArray(FMS, FMK)
    End Function

    ''' <summary>投票区名を返す</summary>
    Public Function GetPollsName(ByRef strCode As String) As String
        ' Codes in common polling station format are resolved as station names, not polls district
        ' names.
        If strCode IsNot Nothing AndAlso CommonPollsInfo.IsCodeFormat(strCode) Then
            Return GetCommonPollsName(strCode)
        End If
        If strCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListPolls.Count - 1
                Dim infPolls As PollsInfo = mListPolls(intLoop)
                ' Exact ordinal match; an unknown code gives an empty string.
                If infPolls.Code.Equals(strCode) Then
                    Return infPolls.Name
                End If
            Next intLoop
        End If
        Return String.Empty
    End Function

    ''' <summary>投票所名を返す</summary>
    Public Function GetPollsPlaceName(ByRef strCode As String) As String
        If strCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListPolls.Count - 1
                Dim infPolls As PollsInfo = mListPolls(intLoop)
                If infPolls.Code.Equals(strCode) Then
                    ' Returns the 投票所名 read at load; unlike GetPollsName, it does not resolve
                    ' common-polling-station codes.
                    Return infPolls.PlaceName
                End If
            Next intLoop
        End If
        Return String.Empty
    End Function

    ''' <summary>開票区内の投票区コードを返す</summary>
    Public Function GetPollsSame(ByRef strPollsCode As String) As String()
        If strPollsCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListCounting.Count - 1
                Dim infCounting As CountingInfo = mListCounting(intLoop)
                ' The argument is compared with counting district codes, so a counting code
                ' selects that district's polls codes.
                If infCounting.Code.Equals(strPollsCode) Then
                    If infCounting.Polls.Count <= 0 Then
                        Exit For
                    End If
                    Dim strCodes(infCounting.Polls.Count - 1) As String
                    For intLoopPolls As Integer = 0 To infCounting.Polls.Count - 1
                        strCodes(intLoopPolls) = DirectCast(infCounting.Polls(intLoopPolls), PollsInfo).Code
                    Next intLoopPolls
                    ' Codes follow the district's Polls list order.
                    Return strCodes
                End If
            Next intLoop
        End If
        Return New String() {}
    End Function

    ''' <summary>受付場所の背景色を返す</summary>
    Public Function GetAcceptPlaceColor(ByRef strAcceptCode As String) As System.Drawing.Color
        ' An unknown code or an unset colour gives SystemColors.Desktop, whereas GetWardColor
        ' gives Color.Empty.
        Dim colReturn As System.Drawing.Color = System.Drawing.SystemColors.Desktop
        If strAcceptCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListAccept.Count - 1
                Dim infAccept As AcceptInfo = mListAccept(intLoop)
                If infAccept.Code.Equals(strAcceptCode) Then
                    ' A colour of Color.Empty from getColor is treated as unset, so the default
                    ' remains.
                    If infAccept.Color.Equals(System.Drawing.Color.Empty) = False Then
                        colReturn = infAccept.Color
                    End If
                    Exit For
                End If
            Next intLoop
        End If
        Return colReturn
    End Function

    ''' <summary>投票区の検索時背景色を返す</summary>
    Public Function GetPollsColor(ByRef strKind As String, ByRef strCode As String) As System.Drawing.Color
        Dim intKind As ElectionKind = getElectionKind(strKind)
        Return GetPollsColor(intKind, strCode)
    End Function

    ''' <summary>投票区の検索時背景色を返す。未設定の場合は開票区、選挙区の順に参照する</summary>
    Public Function GetPollsColor(ByVal intKind As ElectionKind, ByRef strCode As String) As System.Drawing.Color
        ' Lookup order: the polls district's own colour, then its counting district's, then the
        ' colour of the constituency of intKind that contains that counting district. The result
        ' is Color.Empty when none is set.
        Dim colReturn As System.Drawing.Color = System.Drawing.Color.Empty
        If strCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListPolls.Count - 1
                Dim infPolls As PollsInfo = mListPolls(intLoop)
                If infPolls.Code.Equals(strCode) Then
                    If infPolls.Color.Equals(System.Drawing.Color.Empty) = False Then
                        colReturn = infPolls.Color
                    End If
                    Exit For
                End If
            Next intLoop

            Dim strCountingCode As String = Nothing
            ' Reached when the polls code is unknown or has no colour. An unknown code then finds
            ' no counting district, and the result stays Color.Empty.
            If colReturn.Equals(System.Drawing.Color.Empty) Then
                For intLoop As Integer = 0 To mListCounting.Count - 1
                    Dim infCounting As CountingInfo = mListCounting(intLoop)
                    Dim isBelong As Boolean = False
                    For intLoopPolls As Integer = 0 To infCounting.Polls.Count - 1
                        If DirectCast(infCounting.Polls(intLoopPolls), PollsInfo).Code.Equals(strCode) Then
                            isBelong = True
                            Exit For
                        End If
                    Next intLoopPolls
                    If isBelong = True Then
                        If infCounting.Color.Equals(System.Drawing.Color.Empty) = False Then
                            colReturn = infCounting.Color
                        Else
                            ' Remembered only when the district has no colour, which is what
                            ' enables the constituency step below.
                            strCountingCode = infCounting.Code
                        End If
                        Exit For
                    End If
                Next intLoop
            End If

            ' The constituency is consulted only when a counting district was found for the code
            ' but has no colour.
            If strCountingCode IsNot Nothing Then
                ' Example: a polls district and its counting district without colour, inside a
                ' constituency of intKind coloured 0x0000FF, give that constituency's colour. A
                ' kind without constituencies uses the NONE ones.
                Dim lstConstituency As ArrayList = getConstituencyList(intKind, Nothing, False)
                For intLoop As Integer = 0 To lstConstituency.Count - 1
                    Dim infConstituency As ConstituencyInfo = DirectCast(lstConstituency(intLoop), ConstituencyInfo)
                    Dim isBelong As Boolean = False
                    For intLoopCounting As Integer = 0 To infConstituency.Counting.Count - 1
                        If DirectCast(infConstituency.Counting(intLoopCounting), CountingInfo).Code.Equals(strCountingCode) Then
                            isBelong = True
                            Exit For
                        End If
                    Next intLoopCounting
                    If isBelong = True Then
                        If infConstituency.Color.Equals(System.Drawing.Color.Empty) = False Then
                            colReturn = infConstituency.Color
                        End If
                        ' The first constituency containing the district decides, even when it has
                        ' no colour.
                        Exit For
                    End If
                Next intLoop
                lstConstituency.Clear()
            End If
        End If
        Return colReturn
    End Function

    ''' <summary>端末で受付可能な開票区一覧を返す</summary>
    Public Function GetTerminalCounting(ByRef strTerminalName As String) As CodeItemString()
        If strTerminalName IsNot Nothing Then
            ' getInfoTerminal matches the name ignoring case.
            Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
            If infTerminal IsNot Nothing AndAlso infTerminal.Counting.Count > 0 Then
                Dim items(infTerminal.Counting.Count - 1) As CodeItemString
                For intLoop As Integer = 0 To infTerminal.Counting.Count - 1
                    Dim infCounting As CountingInfo = DirectCast(infTerminal.Counting(intLoop), CountingInfo)
                    ' Items follow the order the terminal's counting rows were read, which is
                    ' CodeS ascending.
                    items(intLoop) = New CodeItemString(infCounting.Name, infCounting.Code)
                Next intLoop
                Return items
            End If
        End If
        Return New CodeItemString() {}
    End Function

    ''' <summary>端末で受付可能な行政区内の開票区一覧を返す</summary>
    Public Function GetTerminalCounting(ByRef strTerminalName As String, ByRef strWardCode As String) As CodeItemString()
        If strTerminalName IsNot Nothing And strWardCode IsNot Nothing Then
            Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
            ' Both ward and counting restrictions must exist. If either is missing the result is
            ' empty. Only counting districts found in both the ward and the terminal list are
            ' returned.
            If infTerminal IsNot Nothing AndAlso (infTerminal.Ward.Count > 0 And infTerminal.Counting.Count > 0) Then
                Dim lstCounting As New ArrayList
                For intLoop As Integer = 0 To infTerminal.Ward.Count - 1
                    Dim infWard As WardInfo = DirectCast(infTerminal.Ward(intLoop), WardInfo)
                    ' Only the terminal's own wards are searched, so a ward the terminal is not
                    ' restricted to gives an empty array.
                    If infWard.Code.Equals(strWardCode) Then
                        For intLoopCounting As Integer = 0 To infWard.Counting.Count - 1
                            Dim infCounting As CountingInfo = DirectCast(infWard.Counting(intLoopCounting), CountingInfo)
                            For intLoopTerminal As Integer = 0 To infTerminal.Counting.Count - 1
                                If infCounting.Code.Equals(DirectCast(infTerminal.Counting(intLoopTerminal), CountingInfo).Code) Then
                                    ' Districts keep the ward's order, and each is added once
                                    ' because the inner loop stops at its first match.
                                    lstCounting.Add(infCounting)
                                    Exit For
                                End If
                            Next intLoopTerminal
                        Next intLoopCounting
                        Exit For
                    End If
                Next intLoop
                ' With no matching ward or no overlap, lstCounting is empty and the upper bound of
                ' -1 gives a zero-length array.
                Dim items(lstCounting.Count - 1) As CodeItemString
                For intLoop As Integer = 0 To lstCounting.Count - 1
                    Dim infCounting As CountingInfo = DirectCast(lstCounting(intLoop), CountingInfo)
                    items(intLoop) = New CodeItemString(infCounting.Name, infCounting.Code)
                Next intLoop
                lstCounting.Clear()
                Return items
            End If
        End If
        Return New CodeItemString() {}
    End Function

    ''' <summary>端末で受付可能な開票区コードを返す</summary>
    Public Function GetTerminalCountingCodes(ByRef strTerminalName As String) As String()
        If strTerminalName IsNot Nothing Then
            Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
            If infTerminal IsNot Nothing AndAlso infTerminal.Counting.Count > 0 Then
                ' Codes follow the terminal's counting rows in CodeS order.
                Dim strCodes(infTerminal.Counting.Count - 1) As String
                For intLoop As Integer = 0 To infTerminal.Counting.Count - 1
                    strCodes(intLoop) = DirectCast(infTerminal.Counting(intLoop), CountingInfo).Code
                Next intLoop
                Return strCodes
            End If
        End If
        Return New String() {}
    End Function

    ''' <summary>端末で受付可能な開票区名を返す</summary>
    Public Function GetTerminalCountingNames(ByRef strTerminalName As String) As String()
        If strTerminalName IsNot Nothing Then
            Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
            If infTerminal IsNot Nothing AndAlso infTerminal.Counting.Count > 0 Then
                ' Same order as GetTerminalCountingCodes, so the two arrays line up by index.
                Dim strNames(infTerminal.Counting.Count - 1) As String
                For intLoop As Integer = 0 To infTerminal.Counting.Count - 1
                    strNames(intLoop) = DirectCast(infTerminal.Counting(intLoop), CountingInfo).Name
                Next intLoop
                Return strNames
            End If
        End If
        Return New String() {}
    End Function

    ''' <summary>端末で受付可能な投票区コードを返す</summary>
    Public Function GetTerminalPollsCodes(ByRef strTerminalName As String) As String()
        If strTerminalName IsNot Nothing Then
            Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
            ' With both kinds of restriction, only counting districts present in both are used.
            ' With only one kind, all of its counting districts are used. Polls codes are not
            ' deduplicated.
            If infTerminal IsNot Nothing AndAlso (infTerminal.Ward.Count > 0 Or infTerminal.Counting.Count > 0) Then
                Dim strReturn() As String
                Dim lstCounting As New ArrayList
                Dim lstPolls As ArrayList
                ' Example: a terminal restricted to ward W, which holds districts 1 and 2, and to
                ' counting district 2 uses only district 2. With only the ward restriction it
                ' would use districts 1 and 2.
                If infTerminal.Ward.Count > 0 And infTerminal.Counting.Count > 0 Then
                    For intLoop As Integer = 0 To infTerminal.Ward.Count - 1
                        Dim infWard As WardInfo = DirectCast(infTerminal.Ward(intLoop), WardInfo)
                        For intLoopCounting As Integer = 0 To infWard.Counting.Count - 1
                            Dim infCounting As CountingInfo = DirectCast(infWard.Counting(intLoopCounting), CountingInfo)
                            For intLoopTerminal As Integer = 0 To infTerminal.Counting.Count - 1
                                If infCounting.Code.Equals(DirectCast(infTerminal.Counting(intLoopTerminal), CountingInfo).Code) Then
                                    lstCounting.Add(infCounting)
                                    Exit For
                                End If
                            Next intLoopTerminal
                        Next intLoopCounting
                    Next intLoop
                ElseIf infTerminal.Ward.Count < 1 And infTerminal.Counting.Count > 0 Then
                    For intLoop As Integer = 0 To infTerminal.Counting.Count - 1
                        lstCounting.Add(DirectCast(infTerminal.Counting(intLoop), CountingInfo))
                    Next intLoop
                ElseIf infTerminal.Ward.Count > 0 And infTerminal.Counting.Count < 1 Then
                    For intLoop As Integer = 0 To infTerminal.Ward.Count - 1
                        Dim infWard As WardInfo = DirectCast(infTerminal.Ward(intLoop), WardInfo)
                        For intLoopCounting As Integer = 0 To infWard.Counting.Count - 1
                            lstCounting.Add(DirectCast(infWard.Counting(intLoopCounting), CountingInfo))
                        Next intLoopCounting
                    Next intLoop
                End If

                ' Polls codes follow the district order and then each district's Polls order; a
                ' district reached through two of the terminal's wards contributes its codes
                ' twice.
                lstPolls = New ArrayList
                For intLoop As Integer = 0 To lstCounting.Count - 1
                    Dim infCounting As CountingInfo = DirectCast(lstCounting(intLoop), CountingInfo)
                    For intLoopPolls As Integer = 0 To infCounting.Polls.Count - 1
                        lstPolls.Add(DirectCast(infCounting.Polls(intLoopPolls), PollsInfo))
                    Next intLoopPolls
                Next intLoop

                strReturn = Nothing
                If lstPolls.Count > 0 Then
                    strReturn = New String(lstPolls.Count - 1) {}
                    For intLoop As Integer = 0 To lstPolls.Count - 1
                        strReturn(intLoop) = DirectCast(lstPolls(intLoop), PollsInfo).Code
                    Next intLoop
                Else
                    ' A restriction that reaches no polls district gives an empty array, unlike
                    ' the Nothing returned for an unrestricted terminal.
                    strReturn = New String() {}
                End If
                lstCounting.Clear()
                lstPolls.Clear()
                Return strReturn
            End If
        End If
        ' An unknown terminal, or one with no restriction, gives Nothing rather than an empty
        ' array.
        Return Nothing
    End Function

    ''' <summary>端末で受付可能な行政区一覧を返す</summary>
    Public Function GetTerminalWard(ByRef strTerminalName As String) As CodeItemString()
        If strTerminalName IsNot Nothing Then
            Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
            ' Items follow the terminal's ward rows in CodeS order.
            If infTerminal IsNot Nothing AndAlso infTerminal.Ward.Count > 0 Then
                Dim items(infTerminal.Ward.Count - 1) As CodeItemString
                For intLoop As Integer = 0 To infTerminal.Ward.Count - 1
                    Dim infWard As WardInfo = DirectCast(infTerminal.Ward(intLoop), WardInfo)
                    items(intLoop) = New CodeItemString(infWard.Name, infWard.Code)
                Next intLoop
                Return items
            End If
        End If
        Return New CodeItemString() {}
    End Function

    ''' <summary>端末で受付可能な行政区コードを返す</summary>
    Public Function GetTerminalWardCodes(ByRef strTerminalName As String) As String()
        If strTerminalName IsNot Nothing Then
            Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
            If infTerminal IsNot Nothing AndAlso infTerminal.Ward.Count > 0 Then
                ' Zero-length when the terminal is unknown or has no ward restriction.
                Dim strCodes(infTerminal.Ward.Count - 1) As String
                For intLoop As Integer = 0 To infTerminal.Ward.Count - 1
                    strCodes(intLoop) = DirectCast(infTerminal.Ward(intLoop), WardInfo).Code
                Next intLoop
                Return strCodes
            End If
        End If
        Return New String() {}
    End Function

    ''' <summary>端末で受付可能な行政区名を返す</summary>
    Public Function GetTerminalWardNames(ByRef strTerminalName As String) As String()
        If strTerminalName IsNot Nothing Then
            Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
            If infTerminal IsNot Nothing AndAlso infTerminal.Ward.Count > 0 Then
                ' Same order as GetTerminalWardCodes, so the arrays line up by index.
                Dim strNames(infTerminal.Ward.Count - 1) As String
                For intLoop As Integer = 0 To infTerminal.Ward.Count - 1
                    strNames(intLoop) = DirectCast(infTerminal.Ward(intLoop), WardInfo).Name
                Next intLoop
                Return strNames
            End If
        End If
        Return New String() {}
    End Function

    ''' <summary>端末で受付可能な行政区内の投票区コードを返す</summary>
    Public Function GetTerminalWardPollsCodes(ByRef strTerminalName As String) As String()
        ' Unlike GetTerminalPollsCodes, an unknown or unrestricted terminal gives an empty array
        ' here rather than Nothing.
        Dim lstCounting As ArrayList
        Dim lstPolls As ArrayList
        Dim lstWard As ArrayList = Nothing
        If strTerminalName IsNot Nothing Then
            Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
            If infTerminal IsNot Nothing Then
                ' Only the ward restriction is used; the terminal's counting restriction is not
                ' applied here.
                lstWard = infTerminal.Ward
            End If
        End If

        lstCounting = Nothing
        If lstWard IsNot Nothing Then
            For intLoop As Integer = 0 To lstWard.Count - 1
                Dim infWard As WardInfo = DirectCast(lstWard(intLoop), WardInfo)
                ' Wards without counting districts are skipped, and lstCounting is created only
                ' when there is something to add.
                If infWard.Counting IsNot Nothing AndAlso infWard.Counting.Count > 0 Then
                    If lstCounting Is Nothing Then
                        lstCounting = New ArrayList
                    End If
                    For intLoopCounting As Integer = 0 To infWard.Counting.Count - 1
                        ' A counting district linked to two of the terminal's wards is added
                        ' twice, and so are its polls codes.
                        lstCounting.Add(DirectCast(infWard.Counting(intLoopCounting), CountingInfo))
                    Next intLoopCounting
                End If
            Next intLoop
        End If

        lstPolls = Nothing
        If lstCounting IsNot Nothing Then
            For intLoop As Integer = 0 To lstCounting.Count - 1
                Dim infCounting As CountingInfo = DirectCast(lstCounting(intLoop), CountingInfo)
                If infCounting.Polls IsNot Nothing AndAlso infCounting.Polls.Count > 0 Then
                    If lstPolls Is Nothing Then
                        lstPolls = New ArrayList
                    End If
                    For intLoopPolls As Integer = 0 To infCounting.Polls.Count - 1
                        lstPolls.Add(DirectCast(infCounting.Polls(intLoopPolls), PollsInfo))
                    Next intLoopPolls
                End If
            Next intLoop
        End If

        If lstPolls IsNot Nothing AndAlso lstPolls.Count > 0 Then
            Dim strCodes(lstPolls.Count - 1) As String
            For intLoop As Integer = 0 To lstPolls.Count - 1
                strCodes(intLoop) = DirectCast(lstPolls(intLoop), PollsInfo).Code
            Next intLoop
            Return strCodes
        End If
        Return New String() {}
    End Function

    ''' <summary>行政区の一覧を返す</summary>
    Public Function GetWardArray() As CodeItemString()
        ' Includes the placeholder ward when 行政区情報 was empty, so after a successful load there is
        ' at least one item.
        If mListWard.Count > 0 Then
            Dim items(mListWard.Count - 1) As CodeItemString
            For intLoop As Integer = 0 To mListWard.Count - 1
                Dim infWard As WardInfo = mListWard(intLoop)
                items(intLoop) = New CodeItemString(infWard.Name, infWard.Code)
            Next intLoop
            Return items
        End If
        Return New CodeItemString() {}
    End Function

    ''' <summary>行政区名を返す</summary>
    Public Function GetWardName(ByRef strWardCode As String) As String
        If strWardCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListWard.Count - 1
                Dim infWard As WardInfo = mListWard(intLoop)
                ' The placeholder ward is found by its '*' code, or by the LocalCode that replaced
                ' it at load.
                If infWard.Code.Equals(strWardCode) Then
                    Return infWard.Name
                End If
            Next intLoop
        End If
        Return String.Empty
    End Function

    ''' <summary>行政区の選挙管理委員長名を返す</summary>
    Public Function GetWardChairperson(ByRef strWardCode As String) As String
        If strWardCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListWard.Count - 1
                Dim infWard As WardInfo = mListWard(intLoop)
                If infWard.Code.Equals(strWardCode) Then
                    ' Returns the stored name, which getDataWard has already filled from the
                    ' system setting when blank; an unknown code gives an empty string.
                    Return infWard.Chairperson
                End If
            Next intLoop
        End If
        Return String.Empty
    End Function

    ''' <summary>行政区の検索時背景色を返す</summary>
    Public Function GetWardColor(ByRef strWardCode As String) As System.Drawing.Color
        If strWardCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListWard.Count - 1
                Dim infWard As WardInfo = mListWard(intLoop)
                If infWard.Code.Equals(strWardCode) Then
                    ' Returns the stored colour as is, Color.Empty when unset; there is no
                    ' SystemColors.Desktop default here.
                    Return infWard.Color
                End If
            Next intLoop
        End If
        Return System.Drawing.Color.Empty
    End Function

    ''' <summary>行政区内の開票区一覧を返す</summary>
    Public Function GetWardCountingArray(ByRef strWardCode As String) As CodeItemString()
        Dim items() As CodeItemString
        Dim lstCounting As ArrayList = Nothing
        If strWardCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListWard.Count - 1
                Dim infWard As WardInfo = mListWard(intLoop)
                If infWard.Code.Equals(strWardCode) Then
                    ' The ward's list is only read; new CodeItemString objects are returned. For
                    ' the placeholder ward it holds every counting district.
                    lstCounting = infWard.Counting
                    Exit For
                End If
            Next intLoop
        End If
        items = Nothing
        If lstCounting IsNot Nothing AndAlso lstCounting.Count > 0 Then
            items = New CodeItemString(lstCounting.Count - 1) {}
            For intLoop As Integer = 0 To lstCounting.Count - 1
                Dim infCounting As CountingInfo = DirectCast(lstCounting(intLoop), CountingInfo)
                items(intLoop) = New CodeItemString(infCounting.Name, infCounting.Code)
            Next intLoop
        End If
        If items Is Nothing Then
            items = New CodeItemString() {}
        End If
        Return items
    End Function

    ''' <summary>行政区内の開票区コードを返す</summary>
    Public Function GetWardCountingCode(ByRef strWardCode As String) As String()
        Dim strCodes() As String
        Dim lstCounting As ArrayList = Nothing
        If strWardCode IsNot Nothing Then
            For intLoop As Integer = 0 To mListWard.Count - 1
                Dim infWard As WardInfo = mListWard(intLoop)
                If infWard.Code.Equals(strWardCode) Then
                    ' Same search as GetWardCountingArray. The result is a zero-length array,
                    ' never Nothing, which lets GetPollsArrayFromAreaCombobox call Contains on it
                    ' directly.
                    lstCounting = infWard.Counting
                    Exit For
                End If
            Next intLoop
        End If
        strCodes = Nothing
        If lstCounting IsNot Nothing AndAlso lstCounting.Count > 0 Then
            strCodes = New String(lstCounting.Count - 1) {}
            For intLoop As Integer = 0 To lstCounting.Count - 1
                Dim infCounting As CountingInfo = DirectCast(lstCounting(intLoop), CountingInfo)
                strCodes(intLoop) = infCounting.Code
            Next intLoop
        End If
        If strCodes Is Nothing Then
            strCodes = New String() {}
        End If
        Return strCodes
    End Function

    ''' <summary>データベースから選挙区関連の情報を読み込む</summary>
    ''' <param name="dbOperate">データベースクラス</param>
    Public Sub GetData(ByRef dbOperate As Database)
        ' These checks throw before clearData, so a bad argument leaves the loaded lists as they
        ' were.
        If dbOperate Is Nothing Then
            Dim strError As String = "データベース接続用クラスが準備されていません。"
            Throw New ExceptionCommon(strError)
        End If
        If dbOperate.IsCreated = False Then
            Dim strError As String = "データベース接続が行われていません。"
            Throw New ExceptionCommon(strError)
        End If

        ' Cleared first so that a reload replaces the lists instead of appending to them.
        clearData()

        ' Table names are the TableNames member names, so each member name must equal its table
        ' name in the database.
        Dim strTableNames() As String = System.Enum.GetNames(GetType(TableNames))
        ' The array has two extra slots after the TableNames entries: one for the code-digit rows
        ' and one for the terminal restriction rows.
        Dim datTables(strTableNames.Length + 1) As DataTable
        ' Index of the digit rows, just after the TableNames indexes.
        Dim intIndexDigit As Integer = strTableNames.Length '桁数
        Dim intIndexTerminal As Integer = strTableNames.Length + 1 '端末制限
        Dim strSql As String = String.Empty
        Dim objError As MessageDialogErrorException = Nothing
        Try
            ' Covers the TableNames indexes and the two extra slots; each pass reads one table
            ' into its slot.
            For intLoop As Integer = 0 To datTables.Length - 1
                Select Case intLoop
                    Case TableNames.投票区情報
                        ' Each table is read in key order, so the lists built from it keep code
                        ' order.
                        strSql = "SELECT * FROM [" & strTableNames(intLoop) & "] ORDER BY [投票区コード]ASC;"
                    Case TableNames.開票区情報
                        strSql = "SELECT * FROM [" & strTableNames(intLoop) & "] ORDER BY [開票区コード]ASC;"
                    Case TableNames.選挙区情報
                        strSql = "SELECT * FROM [" & strTableNames(intLoop) & "] ORDER BY [選挙区コード]ASC;"
                    Case TableNames.受付場所情報
                        strSql = "SELECT * FROM [" & strTableNames(intLoop) & "] ORDER BY [受付場所コード]ASC;"
                    Case TableNames.行政区情報
                        strSql = "SELECT * FROM [" & strTableNames(intLoop) & "] ORDER BY [行政区コード]ASC;"
                    Case TableNames.選挙区内開票区情報
                        strSql = "SELECT * FROM [" & strTableNames(intLoop) & "] ORDER BY [選挙区コード]ASC,[開票区コード]ASC;"
                    Case TableNames.行政区内開票区情報
                        strSql = "SELECT * FROM [" & strTableNames(intLoop) & "] ORDER BY [行政区コード]ASC,[開票区コード]ASC;"
                    Case TableNames.受付可能開票区情報
                        strSql = "SELECT * FROM [" & strTableNames(intLoop) & "] ORDER BY [受付場所コード]ASC,[開票区コード]ASC;"
                    Case TableNames.共通投票所情報
                        strSql = "SELECT * FROM [" & strTableNames(intLoop) & "] ORDER BY [共通投票所コード]ASC;"
                    Case TableNames.共通投票所投票区情報
                        strSql = "SELECT * FROM [" & strTableNames(intLoop) & "] ORDER BY [共通投票所コード]ASC,[投票区コード]ASC;"
                    Case intIndexDigit
                        ' Only rows with a non-empty c_ad are read. A key with no row keeps the
                        ' digit count of 0 set by clearData.
                        strSql = "SELECT [c_key]AS[ID],[c_ad]AS[桁数] FROM [目次マスタ] WHERE ([c_key]IN('02','06','91','92','W8')) AND ([c_ad]IS NOT NULL)AND(NOT [c_ad]='') ORDER BY [c_key]ASC;"
                    Case intIndexTerminal
                        ' Only 汎用マスタ rows whose ID matches TerminalRestrictionID are read, so the
                        ' system mode decides which restriction set applies.
                        strSql = "SELECT [設定端末],[CodeI]AS[種別],[CodeS]AS[コード値] FROM [汎用マスタ] WHERE [ID]='" & TerminalRestrictionID & "' ORDER BY [設定端末]ASC,[CodeI]ASC,[CodeS]ASC;"
                    Case Else
                        strSql = String.Empty
                End Select
                ' A failing read jumps to the Catch with strSql still holding its query.
                datTables(intLoop) = dbOperate.GetDataTable(strSql)
                strSql = String.Empty
            Next intLoop

            'コード桁数
            For intLoopRow As Integer = 0 To datTables(intIndexDigit).Rows.Count - 1
                Dim row As DataRow = datTables(intIndexDigit).Rows(intLoopRow)
                Dim strID As String = getString(row("ID"))
                ' Each key is matched exactly; the query has already restricted rows to these five
                ' keys.
                If strID.Equals("02") Then
                    mCodeDigitNumPolls = getInteger(row("桁数"))
                    ' A negative or non-numeric value (getInteger gives Integer.MinValue) becomes
                    ' 0. The '*' placeholder codes built from it are then empty strings.
                    If mCodeDigitNumPolls < 0 Then
                        mCodeDigitNumPolls = 0
                    End If
                ElseIf strID.Equals("06") Then
                    mCodeDigitNumAccept = getInteger(row("桁数"))
                    If mCodeDigitNumAccept < 0 Then
                        mCodeDigitNumAccept = 0
                    End If
                ElseIf strID.Equals("91") Then
                    mCodeDigitNumConstituency = getInteger(row("桁数"))
                    If mCodeDigitNumConstituency < 0 Then
                        mCodeDigitNumConstituency = 0
                    End If
                ElseIf strID.Equals("92") Then
                    ' Example: 桁数 "3" gives 3, so the placeholder counting code becomes "***".
                    mCodeDigitNumCounting = getInteger(row("桁数"))
                    If mCodeDigitNumCounting < 0 Then
                        mCodeDigitNumCounting = 0
                    End If
                ElseIf strID.Equals("W8") Then
                    mCodeDigitNumCommonPolls = getInteger(row("桁数"))
                    If mCodeDigitNumCommonPolls < 0 Then
                        ' For common polling stations the fallback is 3, not 0.
                        mCodeDigitNumCommonPolls = 3
                    End If
                End If
            Next intLoopRow
            ' Ward codes always have five digits. This matches the padding used when wards are
            ' migrated and the length of the '*' placeholder ward code.
            mCodeDigitNumWard = 5

            ' The order matters. Counting districts link to mListPolls; constituencies, accept
            ' places and wards link to mListCounting; common polling stations link to mListPolls;
            ' terminals link to both wards and counting districts. Moving a call earlier leaves
            ' its links empty without raising an error.
            getDataPolls(datTables(TableNames.投票区情報))
            getDataCounting(datTables(TableNames.開票区情報), datTables(TableNames.投票区情報))
            getDataConstituency(datTables(TableNames.選挙区情報), datTables(TableNames.選挙区内開票区情報))
            getDataAccept(datTables(TableNames.受付場所情報), datTables(TableNames.受付可能開票区情報))
            getDataCommonPolls(datTables(TableNames.共通投票所情報), datTables(TableNames.共通投票所投票区情報))
            getDataWard(datTables(TableNames.行政区情報), datTables(TableNames.行政区内開票区情報))
            ' Terminals come last because their restriction rows are resolved against the finished
            ' ward and counting lists.
            getDataTerminal(datTables(intIndexTerminal))
        Catch ex As Exception
            ' strSql names the failing query. It is empty when the failure happened in one of the
            ' getData methods.
            objError = New ExceptionDbSelect(ex.Message, ex, strSql)
        Finally
            ' The getData methods keep only values read from the rows, so every table can be
            ' disposed here, on success and on failure.
            For intLoop As Integer = 0 To datTables.Length - 1
                If datTables(intLoop) IsNot Nothing Then
                    datTables(intLoop).Dispose()
                    datTables(intLoop) = Nothing
                End If
            Next intLoop
        End Try
        datTables = Nothing

        If objError IsNot Nothing Then
            ' Cleared again so that no half-loaded lists remain after a failure.
            clearData()
            Throw objError
        End If
    End Sub

    ''' <summary>端末がすべての行政区を受け付けるか</summary>
    Public Function IsAllWardTerminal(ByRef strTerminalName As String) As Boolean
        If HasExplicitWard AndAlso strTerminalName IsNot Nothing Then
            Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
            ' A terminal with no ward restriction gives False here, even though
            ' IsCanVoteOnTerminalWard treats it as unrestricted.
            If infTerminal IsNot Nothing AndAlso infTerminal.Ward.Count > 0 Then
                ' Only the counts are compared. This is meaningful only while real wards exist,
                ' which HasExplicitWard checks.
                Return CountWard = infTerminal.Ward.Count
            End If
        End If
        Return False
    End Function

    ''' <summary>受付場所で投票区の選挙人を受け付けられるか</summary>
    Public Function IsCanVoteInAccept(ByRef strAcceptCode As String, ByRef strPollsCode As String) As Boolean
        ' Or evaluates both sides; the method refuses when either code is Nothing.
        If strAcceptCode Is Nothing Or strPollsCode Is Nothing Then
            Return False
        End If
        For intLoop As Integer = 0 To mListAccept.Count - 1
            Dim infAccept As AcceptInfo = mListAccept(intLoop)
            ' The accept place must be found by code and one of its counting districts must
            ' contain the polls district.
            If strAcceptCode.Equals(infAccept.Code) AndAlso isBelongPollsCounting(infAccept.Counting, strPollsCode) Then
                Return True
            End If
        Next intLoop
        ' False also when the accept code is unknown.
        Return False
    End Function

    ''' <summary>共通投票所で投票区の選挙人を受け付けられるか</summary>
    Public Function IsCanVoteInCommonPolls(ByRef strCommonPollsCode As String, ByRef strPollsCode As String) As Boolean
        If strCommonPollsCode Is Nothing Or strPollsCode Is Nothing Then
            Return False
        End If
        For intLoop As Integer = 0 To mListCommonPolls.Count - 1
            Dim infCommonPolls As CommonPollsInfo = mListCommonPolls(intLoop)
            ' The station must be found by code and have the polls district among its links;
            ' HasAllPolls is not consulted.
            If strCommonPollsCode.Equals(infCommonPolls.Code) AndAlso isBelongPolls(infCommonPolls.Polls, strPollsCode) Then
                Return True
            End If
        Next intLoop
        Return False
    End Function

    ''' <summary>端末の開票区制限で投票区の選挙人を受け付けられるか</summary>
    Public Function IsCanVoteOnTerminalCounting(ByRef strTerminalName As String, ByRef strPollsCode As String) As Boolean
        If strTerminalName Is Nothing Or strPollsCode Is Nothing Then
            Return False
        End If
        Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
        ' An unknown terminal, or one without a counting restriction, accepts every polls
        ' district. A Nothing argument refuses.
        If infTerminal Is Nothing Then
            Return True
        End If
        If infTerminal.Counting.Count < 1 Then
            Return True
        End If
        ' Example: a terminal limited to counting district 1 accepts a polls district of district
        ' 1 and refuses one of district 2.
        Return isBelongPollsCounting(infTerminal.Counting, strPollsCode)
    End Function

    ''' <summary>端末の行政区制限で投票区の選挙人を受け付けられるか</summary>
    Public Function IsCanVoteOnTerminalWard(ByRef strTerminalName As String, ByRef strPollsCode As String) As Boolean
        If strTerminalName Is Nothing Or strPollsCode Is Nothing Then
            Return False
        End If
        Dim infTerminal As TerminalInfo = getInfoTerminal(strTerminalName)
        ' An unknown terminal accepts every polls district, as in the counting check.
        If infTerminal Is Nothing Then
            Return True
        End If
        ' A terminal without a ward restriction accepts every polls district.
        If infTerminal.Ward.Count < 1 Then
            Return True
        End If
        ' Any of the terminal's wards containing the polls district through one of its counting
        ' districts is enough.
        For intLoop As Integer = 0 To infTerminal.Ward.Count - 1
            Dim infWard As WardInfo = DirectCast(infTerminal.Ward(intLoop), WardInfo)
            If isBelongPollsCounting(infWard.Counting, strPollsCode) Then
                Return True
            End If
        Next intLoop
        Return False
    End Function
#End Region

#Region "移行関連"
    ''' <summary>開票区情報に残る旧行政区項目を行政区情報・行政区内開票区情報へ移行する</summary>
    ''' <param name="dbOperate">データベースクラス</param>
    ''' <param name="infUser">現在のユーザーデータ</param>
    ''' <remarks></remarks>
    Private Shared Function changeoverWardData(ByRef dbOperate As Database, ByRef infUser As UserAccount) As MessageDialogErrorException
        ' Uses the same table-name array as ChangeoverData, indexed by TableNames values.
        Dim strCochangeoverGroup() As String = getCochangeoverTableName()

        ' Returned, not thrown, to the caller.
        Dim objError As MessageDialogErrorException = Nothing
        ' True when 開票区情報 still has at least one of the old ward columns.
        Dim blnReturn As Boolean = False
        Dim strSchemaName As String = Nothing
        ' Every counting row is read so that its old ward columns can be copied.
        Dim strSql As String = "SELECT * FROM " & strCochangeoverGroup(TableNames.開票区情報) & " ORDER BY [開票区コード] ASC;"
        Dim dat As DataTable = Nothing
        Try
            dat = dbOperate.GetDataTable(strSql)
            '旧項目が含まれているか
            For intLoop As Integer = 0 To dat.Columns.Count - 1
                ' Select Case follows Option Compare Text, so the old column names are matched
                ' ignoring case.
                Select Case dat.Columns(intLoop).ColumnName
                    Case "行政区コード", "行政区名", "選挙管理委員長名"
                        blnReturn = True
                        ' Cleared so that an error from GetSchemaName is reported without the
                        ' SELECT text.
                        strSql = String.Empty
                        strSchemaName = dbOperate.GetSchemaName(strCochangeoverGroup(TableNames.開票区情報))
                        Exit For
                End Select
            Next intLoop
        Catch ex As Exception
            objError = New ExceptionDbSelect(ex.Message, ex, strSql)
        End Try

        ' And evaluates both sides; both must hold for the move to run.
        If blnReturn = True And objError Is Nothing Then
            Dim objTransaction() As DbTransaction = Nothing
            Dim objCommand() As DbCommand = Nothing
            If objError Is Nothing Then
                'トランザクション
                Try
                    ' The same transaction and command pairing as in ChangeoverData, so every
                    ' statement below can be committed or rolled back together.
                    objTransaction = dbOperate.GetDataTransaction(IsolationLevel.Snapshot)
                    objCommand = dbOperate.GetDataCommand
                    For intLoop As Integer = 0 To objTransaction.Length - 1
                        objCommand(intLoop).Transaction = objTransaction(intLoop)
                    Next intLoop
                Catch ex As Exception
                    objError = New ExceptionDbUpdate(ex.Message, ex)
                End Try
            End If
            If objError Is Nothing Then
                Try
                    ' Only the two ward tables are emptied before they are refilled.
                    For intLoop As Integer = 0 To strCochangeoverGroup.Length - 1
                        Select Case intLoop
                            Case TableNames.行政区情報, TableNames.行政区内開票区情報
                                'なにもしない
                            Case Else
                                Continue For
                        End Select

                        '全データを削除
                        strSql = "DELETE FROM " & strCochangeoverGroup(intLoop) & ";"
                        ' Existing ward and ward-relation rows are replaced, not merged.
                        dbOperate.ExecuteCommandSql(objCommand, strSql)
                    Next intLoop
                Catch ex As Exception
                    objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                End Try
            End If
            If objError Is Nothing Then
                Try
                    ' OrdinalIgnoreCase makes codes that differ only in case share one ward row.
                    Dim lstInsertedWard As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                    For intLoopRow As Integer = 0 To dat.Rows.Count - 1
                        Dim row As DataRow = dat.Rows(intLoopRow)
                        ' The three old columns are read by name, so a table with only some of
                        ' them fails here and reaches the Catch below.
                        Dim strCode As String = getString(row("行政区コード"))
                        Dim strName As String = getString(row("行政区名"))
                        Dim strChairperson As String = getString(row("選挙管理委員長名"))

                        '実データ
                        If String.IsNullOrEmpty(strCode) = False Then
                            ' Only counting rows that carry an old ward code take part; the others
                            ' get neither a ward row nor a relation row.
                            For intLoop As Integer = 0 To strCochangeoverGroup.Length - 1
                                Dim lstFieldName As New ArrayList
                                Dim lstValue As New ArrayList
                                strSql = String.Empty
                                Select Case intLoop
                                    ' A ward code shared by several counting districts gets one
                                    ' 行政区情報 row, taken from the first counting row that carries
                                    ' it. Later rows add only their relation row.
                                    Case TableNames.行政区情報
                                        If lstInsertedWard.Add(strCode) Then
                                            lstFieldName.Add("行政区コード")
                                            lstValue.Add(strCode)
                                            lstFieldName.Add("行政区名")
                                            lstValue.Add(strName)
                                            lstFieldName.Add("選挙管理委員長名")
                                            lstValue.Add(strChairperson)
                                            lstFieldName.Add("検索時背景色")
                                            lstValue.Add(Integer.MinValue)
                                        End If
                                    Case TableNames.行政区内開票区情報
                                        lstFieldName.Add("行政区コード")
                                        lstValue.Add(strCode)
                                        lstFieldName.Add("開票区コード")
                                        ' Each counting row gives its own relation row, so a ward
                                        ' shared by three counting districts gets three relation
                                        ' rows.
                                        lstValue.Add(getString(row("開票区コード")))
                                End Select

                                ' Empty when the ward was already inserted for an earlier row, and
                                ' then no statement is sent.
                                If lstFieldName.Count > 0 Then
                                    strSql = "INSERT INTO " & strCochangeoverGroup(intLoop) & "("
                                    For intLoopField As Integer = 0 To lstFieldName.Count - 1
                                        strSql &= "[" & DirectCast(lstFieldName(intLoopField), String) & "],"
                                    Next intLoopField
                                    strSql &= "[UpdateTime],[UpdateUser])VALUES("
                                    '挿入用データ
                                    For intLoopField As Integer = 0 To lstValue.Count - 1
                                        If TypeOf lstValue(intLoopField) Is String Then
                                            Dim strChar As String = DirectCast(lstValue(intLoopField), String)
                                            If strChar.Length < 1 Then
                                                strSql &= "NULL,"
                                            Else
                                                strSql &= "'" & strChar.Replace("'", "''") & "',"
                                            End If
                                        Else
                                            ' The Integer.MinValue colour marker is written as an
                                            ' integer literal, as in ChangeoverData.
                                            strSql &= CType(lstValue(intLoopField), Integer).ToString & ","
                                        End If
                                    Next intLoopField
                                    strSql &= dbOperate.GetServerNowSql & ","
                                    strSql &= "'" & infUser.UserID.Replace("'", "''") & "');"
                                    dbOperate.ExecuteCommandSql(objCommand, strSql)
                                End If

                                lstFieldName.Clear()
                                lstValue.Clear()
                                lstFieldName = Nothing
                                lstValue = Nothing
                            Next intLoop
                        End If
                    Next intLoopRow

                    '旧項目は削除
                    strSql = "ALTER TABLE " & strCochangeoverGroup(TableNames.開票区情報) & " DROP COLUMN 行政区コード,行政区名,選挙管理委員長名;"
                    ' The old columns are dropped only after every row has been copied, within the
                    ' same transactions.
                    dbOperate.ExecuteCommandSql(objCommand, strSql)
                Catch ex As Exception
                    objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                End Try
            End If
            'トランザクション終了
            If objTransaction IsNot Nothing Then
                For intLoop As Integer = 0 To objTransaction.Length - 1
                    Try
                        ' Commit only when every step succeeded; otherwise every transaction is
                        ' rolled back.
                        If objError Is Nothing Then
                            objTransaction(intLoop).Commit()
                        Else
                            objTransaction(intLoop).Rollback()
                        End If
                    Catch ex2 As Exception
                        If objError Is Nothing Then
                            objError = New ExceptionDbConnect(ex2.Message, ex2)
                        End If
                    Finally
                        objCommand(intLoop).Dispose()
                        objCommand(intLoop) = Nothing
                        objTransaction(intLoop).Dispose()
                        objTransaction(intLoop) = Nothing
                    End Try
                Next intLoop
                objCommand = Nothing
                objTransaction = Nothing
            End If
        End If

        strCochangeoverGroup = Nothing
        If dat IsNot Nothing Then
            dat.Dispose()
            dat = Nothing
        End If

        ' The error is returned, not thrown, so that ChangeoverData can still close the connection
        ' before throwing.
        Return objError
    End Function

    ''' <summary>新規テーブルを作成する。既に存在する場合は作成しない</summary>
    ''' <param name="dbOperate">データベースクラス</param>
    ''' <remarks></remarks>
    Private Shared Function createTable(ByRef dbOperate As Database) As MessageDialogErrorException
        Dim objCommand() As DbCommand = Nothing
        Dim objError As MessageDialogErrorException = Nothing
        ' One flag per migration table, True when that table already exists.
        Dim isCreated() As Boolean = Nothing
        ' Set once any CREATE TABLE succeeds; it decides whether the pause at the end happens.
        Dim isAnyCreated As Boolean = False
        Dim strCochangeoverGroup() As String = getCochangeoverTableName()
        'テーブル確認
        Try
            ' HasTable returns one flag per migration table, in the same order as
            ' strCochangeoverGroup.
            isCreated = dbOperate.HasTable(strCochangeoverGroup)
        Catch ex As MessageDialogErrorException
            objError = ex
        Catch ex As Exception
            objError = New ExceptionDbSelect(ex.Message, ex)
        End Try

        Dim strSchemaName As String = Nothing
        If objError Is Nothing Then
            'テーブル作成用
            For intLoop As Integer = 0 To isCreated.Length - 1
                ' The schema is read once, from 選挙人台帳, only when at least one table is missing.
                If isCreated(intLoop) = False Then
                    '一つでも作成が必要ならば
                    '候補テーブル名問い合わせ
                    Try
                        ' The schema of 選挙人台帳 is used for every new table, so the new tables are
                        ' created in the same schema.
                        strSchemaName = dbOperate.GetSchemaName("選挙人台帳")
                    Catch ex As MessageDialogErrorException
                        objError = ex
                    Catch ex As Exception
                        objError = New ExceptionDbSelect(ex.Message, ex)
                    End Try
                    If objError IsNot Nothing Then Exit For
                    ' A non-empty schema becomes a "[name]." prefix. An empty one leaves the table
                    ' names unqualified.
                    If strSchemaName.Length > 0 Then
                        strSchemaName = "[" & strSchemaName & "]."
                    End If
                    ' Leaves after the first missing table, since one schema lookup serves them
                    ' all.
                    Exit For
                End If
            Next intLoop
        End If

        Dim objTransaction() As DbTransaction = Nothing
        If objError Is Nothing Then
            'トランザクション
            Try
                objTransaction = dbOperate.GetDataTransaction(IsolationLevel.Snapshot)
                objCommand = dbOperate.GetDataCommand
                For intLoop As Integer = 0 To objTransaction.Length - 1
                    objCommand(intLoop).Transaction = objTransaction(intLoop)
                Next intLoop
            Catch ex As Exception
                ' A fixed message replaces the database's text for this step; the original
                ' exception is still attached.
                objError = New ExceptionDbUpdate("トランザクションの設定中にエラーが発生しました。", ex)
            End Try
        End If

        Dim strSql As String = String.Empty
        If objError Is Nothing Then
            For intLoop As Integer = 0 To strCochangeoverGroup.Length - 1
                ' Tables that already exist are skipped entirely: no CREATE, no key and no index.
                If isCreated(intLoop) = False Then
                    'テーブルを作成
                    strSql = createTableSql(strCochangeoverGroup, intLoop, strSchemaName, dbOperate)

                    Try
                        ' CREATE TABLE is sent on each command separately, while the key and index
                        ' statements below are passed the whole command array.
                        For intLoopTransaction As Integer = 0 To objCommand.Length - 1
                            dbOperate.ExecuteCommandSql(objCommand(intLoopTransaction), strSql)
                            isAnyCreated = True
                        Next intLoopTransaction
                    Catch ex As Exception
                        objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                    End Try

                    If objError IsNot Nothing Then Exit For

                    '主キーを設定
                    strSql = createTableKeySql(strCochangeoverGroup, intLoop, strSchemaName, dbOperate)
                    Try
                        ' The primary key is added only to tables created in this call. A table
                        ' that already existed keeps whatever key it has.
                        dbOperate.ExecuteCommandSql(objCommand, strSql)
                    Catch ex As Exception
                        objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                    End Try
                    If objError IsNot Nothing Then Exit For

                    'インデックスを設定
                    strSql = createTableIndexSql(strCochangeoverGroup, intLoop, strSchemaName, dbOperate)
                    Try
                        dbOperate.ExecuteCommandSql(objCommand, strSql)
                    Catch ex As Exception
                        objError = New ExceptionDbUpdate(ex.Message, ex, strSql)
                    End Try
                    If objError IsNot Nothing Then Exit For
                End If
            Next intLoop
        End If

        'トランザクション終了
        Try
            ' Commit or rollback covers every new table created in this call.
            If objTransaction IsNot Nothing Then
                For intLoop As Integer = 0 To objTransaction.Length - 1
                    If objError Is Nothing Then
                        objTransaction(intLoop).Commit()
                    Else
                        objTransaction(intLoop).Rollback()
                    End If
                Next intLoop
            End If
        Catch ex2 As Exception
            If objError Is Nothing Then
                objError = New ExceptionDbConnect(ex2.Message, ex2)
            End If
        Finally
            If objTransaction IsNot Nothing Then
                For intLoop As Integer = 0 To objTransaction.Length - 1
                    ' Disposal happens in Finally, so commands and transactions are released even
                    ' when commit or rollback throws.
                    objCommand(intLoop).Dispose()
                    objCommand(intLoop) = Nothing
                    objTransaction(intLoop).Dispose()
                    objTransaction(intLoop) = Nothing
                Next intLoop
            End If
        End Try

        objCommand = Nothing
        objTransaction = Nothing

        strCochangeoverGroup = Nothing
        isCreated = Nothing

        '必要な場合1秒停止
        If objError Is Nothing And isAnyCreated = True Then
            ' The pause and DoEvents happen only when a table was created and nothing failed.
            System.Threading.Thread.Sleep(1000) '1秒停止(遅延対策)
            ' DoEvents lets the window process pending messages after the one-second pause.
            System.Windows.Forms.Application.DoEvents()
        End If

        Return objError
    End Function

    ''' <summary>インデックス作成のSQL Server・Access両対応クエリ</summary>
    ''' <param name="strTableNames">新テーブル一覧がテーブル順に、内容順にあるもの</param>
    ''' <param name="intIndex">現在処理中の新テーブル番号(strTableNamesのインデックス)</param>
    ''' <param name="strSchemaName">publicスキーマ位置</param>
    ''' <param name="dbOperate">データベースクラス</param>
    ''' <returns>create table indexクエリーテキスト</returns>
    ''' <remarks></remarks>
    Private Shared Function createTableIndexSql( _
                            ByRef strTableNames() As String, _
                            ByVal intIndex As Integer, _
                            ByRef strSchemaName As String, _
                            ByRef dbOperate As Database _
                            ) As String
        Dim strSql As String

        ' SQL Server gets a nonclustered index on the PRIMARY filegroup. Other kinds get a plain
        ' CREATE INDEX.
        If dbOperate.Kind = DatabaseKind.SqlServer Then
            ' Example on SQL Server with the schema prefix "[x]." for 開票区情報: CREATE NONCLUSTERED
            ' INDEX [IX_開票区情報] ON [x].[開票区情報]([開票区コード] ASC)ON [PRIMARY];
            strSql = _
                "CREATE NONCLUSTERED INDEX [IX_" & _
                strTableNames(intIndex) & _
                "] ON " & _
                strSchemaName & "[" & strTableNames(intIndex) & "]("
        Else
            strSql = _
                "CREATE INDEX [IX_" & _
                strTableNames(intIndex) & _
                "] ON " & _
                strSchemaName & "[" & strTableNames(intIndex) & "]("
        End If

        'インデックス項目
        Select Case CType(intIndex, TableNames)
            ' The indexed columns are the same as the primary key columns built by
            ' createTableKeySql.
            Case TableNames.投票区情報
                strSql &= "[投票区コード] ASC"
            Case TableNames.開票区情報
                strSql &= "[開票区コード] ASC"
            Case TableNames.選挙区情報
                strSql &= "[選挙区コード] ASC"
            Case TableNames.受付場所情報
                strSql &= "[受付場所コード] ASC"
            Case TableNames.行政区情報
                strSql &= "[行政区コード] ASC"
            Case TableNames.選挙区内開票区情報
                strSql &= "[選挙区コード] ASC,"
                strSql &= "[開票区コード] ASC"
            Case TableNames.行政区内開票区情報
                strSql &= "[行政区コード] ASC,"
                strSql &= "[開票区コード] ASC"
            Case TableNames.受付可能開票区情報
                strSql &= "[受付場所コード] ASC,"
                strSql &= "[開票区コード] ASC"
            Case Else
                '該当なし
        End Select

        If dbOperate.Kind = DatabaseKind.SqlServer Then
            strSql &= ")ON [PRIMARY];"
        Else
            strSql &= ");"
        End If

        '生成テキストを返す
        Return strSql
    End Function

    ''' <summary>テーブル主キー設定のSQL Server・Access両対応クエリ</summary>
    ''' <param name="strTableNames">新テーブル一覧がテーブル順に、内容順にあるもの</param>
    ''' <param name="intIndex">現在処理中の新テーブル番号(strTableNamesのインデックス)</param>
    ''' <param name="strSchemaName">publicスキーマ位置</param>
    ''' <param name="dbOperate">データベースクラス</param>
    ''' <returns>create table primary key setクエリーテキスト</returns>
    ''' <remarks></remarks>
    Private Shared Function createTableKeySql( _
                            ByRef strTableNames() As String, _
                            ByVal intIndex As Integer, _
                            ByRef strSchemaName As String, _
                            ByRef dbOperate As Database _
                            ) As String
        Dim strAsc As String = String.Empty
        ' ASC is added to key columns only for SQL Server.
        If dbOperate.Kind = DatabaseKind.SqlServer Then
            strAsc = " ASC"
        End If

        Dim strSql As String
        ' Example for another database kind with an empty schema and 受付可能開票区情報: ALTER TABLE
        ' [受付可能開票区情報] ADD PRIMARY KEY([受付場所コード],[開票区コード]);
        strSql = "ALTER TABLE " & strSchemaName & "[" & strTableNames(intIndex) & "]"
        If dbOperate.Kind = DatabaseKind.SqlServer Then
            ' On SQL Server the key is a named clustered constraint, PK_ followed by the table
            ' name.
            strSql &= " ADD CONSTRAINT [PK_" & _
                          strTableNames(intIndex) & _
                          "] PRIMARY KEY CLUSTERED("
        Else
            strSql &= " ADD PRIMARY KEY("
        End If

        '主キー設定
        Select Case CType(intIndex, TableNames)
            Case TableNames.投票区情報
                strSql &= "[投票区コード]" & strAsc
            Case TableNames.開票区情報
                strSql &= "[開票区コード]" & strAsc
            Case TableNames.選挙区情報
                strSql &= "[選挙区コード]" & strAsc
            Case TableNames.受付場所情報
                strSql &= "[受付場所コード]" & strAsc
            Case TableNames.行政区情報
                strSql &= "[行政区コード]" & strAsc
            Case TableNames.選挙区内開票区情報
                ' The relation tables use both codes as a composite key, so each pair can be
                ' stored only once.
                strSql &= "[選挙区コード]" & strAsc & ","
                strSql &= "[開票区コード]" & strAsc
            Case TableNames.行政区内開票区情報
                strSql &= "[行政区コード]" & strAsc & ","
                strSql &= "[開票区コード]" & strAsc
            Case TableNames.受付可能開票区情報
                strSql &= "[受付場所コード]" & strAsc & ","
                strSql &= "[開票区コード]" & strAsc
            Case Else
                '該当なし
        End Select

        If dbOperate.Kind = DatabaseKind.SqlServer Then
            strSql &= ")ON [PRIMARY];"
        Else
            strSql &= ");"
        End If

        '生成テキストを返す
        Return strSql
    End Function

    ''' <summary>テーブル新規作成のSQL Server・Access両対応クエリ</summary>
    ''' <param name="strTableNames">新テーブル一覧がテーブル順に、内容順にあるもの</param>
    ''' <param name="intIndex">現在処理中の新テーブル番号(strTableNamesのインデックス)</param>
    ''' <param name="strSchemaName">publicスキーマ位置</param>
    ''' <param name="dbOperate">データベースクラス</param>
    ''' <returns>create tableクエリーテキスト</returns>
    ''' <remarks></remarks>
    Private Shared Function createTableSql( _
                            ByRef strTableNames() As String, _
                            ByVal intIndex As Integer, _
                            ByRef strSchemaName As String, _
                            ByRef dbOperate As Database _
                            ) As String
        Dim strSql As String
        ' strSchemaName is either empty or a bracketed prefix ending in a dot, as createTable
        ' builds it.
        strSql = "CREATE TABLE " & strSchemaName & "[" & strTableNames(intIndex) & "]("

        '照合順序
        Dim strCollateAsJpCs As String = String.Empty
        ' The collation is set only on SQL Server. Other kinds use their default collation.
        If dbOperate.Kind = DatabaseKind.SqlServer Then
            ' Japanese_CI_AS is case-insensitive, so on SQL Server the key columns compare codes
            ' ignoring case, unlike the ordinal comparisons this class makes in memory.
            strCollateAsJpCs = " COLLATE Japanese_CI_AS"
        End If

        '各テーブルの項目

        Select Case CType(intIndex, TableNames)
            ' Column widths set the code limits: polls codes up to 10 characters, ward codes 6,
            ' and counting, constituency and accept codes 5. Every table in the migration group
            ' needs a case here and in the key and index builders, or the generated SQL has no
            ' columns.
            Case TableNames.投票区情報
                '主キー
                strSql &= "[投票区コード] nvarchar(10)" & strCollateAsJpCs & " NOT NULL,"
                '共通項目
                strSql &= "[投票区名] nvarchar(200)" & strCollateAsJpCs & " NULL,"
                strSql &= "[投票所名] nvarchar(200)" & strCollateAsJpCs & " NULL,"
                strSql &= "[開設時間帯] nvarchar(80)" & strCollateAsJpCs & " NULL,"
                strSql &= "[住所] nvarchar(200)" & strCollateAsJpCs & " NULL,"
                strSql &= "[電話番号] nvarchar(20)" & strCollateAsJpCs & " NULL,"
                strSql &= "[FAX番号] nvarchar(20)" & strCollateAsJpCs & " NULL,"
                '開票区リンク先
                strSql &= "[開票区コード] nvarchar(5)" & strCollateAsJpCs & " NULL,"
                '開票区内の指定投票区
                strSql &= "[指定投票区] tinyint NULL,"
                '汎用マスタリンク
                strSql &= "[検索時背景色] int NULL,"
                '基本項目
                strSql &= "[UpdateTime] datetime NULL,"
                ' UpdateTime and UpdateUser end every table; the migration inserts fill them with
                ' the server time and the user ID.
                strSql &= "[UpdateUser] nvarchar(20)" & strCollateAsJpCs & " NULL"
            Case TableNames.開票区情報
                '主キー
                strSql &= "[開票区コード] nvarchar(5)" & strCollateAsJpCs & " NOT NULL,"
                '共通項目
                strSql &= "[開票区名] nvarchar(200)" & strCollateAsJpCs & " NULL,"
                ' Three characters, which is why migration and getDataCounting cut short names to
                ' three.
                strSql &= "[開票区略称] nvarchar(3)" & strCollateAsJpCs & " NULL,"
                'オリジナル
                strSql &= "[PDFPath] nvarchar(200)" & strCollateAsJpCs & " NULL,"
                '汎用マスタ
                strSql &= "[検索時背景色] int NULL,"
                '基本項目
                strSql &= "[UpdateTime] datetime NULL,"
                strSql &= "[UpdateUser] nvarchar(20)" & strCollateAsJpCs & " NULL"
            Case TableNames.選挙区情報
                '主キー
                strSql &= "[選挙区コード] nvarchar(5)" & strCollateAsJpCs & " NOT NULL,"
                '共通項目
                strSql &= "[選挙種別] nvarchar(14)" & strCollateAsJpCs & " NULL,"
                strSql &= "[選挙区名] nvarchar(200)" & strCollateAsJpCs & " NULL,"
                strSql &= "[表示用選挙区コード] nvarchar(5)" & strCollateAsJpCs & " NULL,"
                '汎用マスタ
                strSql &= "[検索時背景色] int NULL,"
                '基本項目
                strSql &= "[UpdateTime] datetime NULL,"
                strSql &= "[UpdateUser] nvarchar(20)" & strCollateAsJpCs & " NULL"
            Case TableNames.受付場所情報
                '主キー
                strSql &= "[受付場所コード] nvarchar(5)" & strCollateAsJpCs & " NOT NULL,"
                '共通項目
                strSql &= "[受付場所名] nvarchar(200)" & strCollateAsJpCs & " NULL,"
                '汎用マスタ
                strSql &= "[背景色] int NULL,"
                '基本項目
                strSql &= "[UpdateTime] datetime NULL,"
                strSql &= "[UpdateUser] nvarchar(20)" & strCollateAsJpCs & " NULL"
            Case TableNames.行政区情報
                '主キー
                strSql &= "[行政区コード] nvarchar(6)" & strCollateAsJpCs & " NOT NULL,"
                '共通項目
                strSql &= "[行政区名] nvarchar(100)" & strCollateAsJpCs & " NULL,"
                strSql &= "[選挙管理委員長名] nvarchar(100)" & strCollateAsJpCs & " NULL,"
                '汎用マスタ
                strSql &= "[検索時背景色] int NULL,"
                '基本項目
                strSql &= "[UpdateTime] datetime NULL,"
                strSql &= "[UpdateUser] nvarchar(20)" & strCollateAsJpCs & " NULL"
            Case TableNames.選挙区内開票区情報
                'この項目「のみ」が主キー
                strSql &= "[選挙区コード] nvarchar(5)" & strCollateAsJpCs & " NOT NULL,"
                strSql &= "[開票区コード] nvarchar(5)" & strCollateAsJpCs & " NOT NULL,"
                '基本項目
                strSql &= "[UpdateTime] datetime NULL,"
                strSql &= "[UpdateUser] nvarchar(20)" & strCollateAsJpCs & " NULL"
            Case TableNames.行政区内開票区情報
                'この項目「のみ」が主キー
                strSql &= "[行政区コード] nvarchar(6)" & strCollateAsJpCs & " NOT NULL,"
                strSql &= "[開票区コード] nvarchar(5)" & strCollateAsJpCs & " NOT NULL,"
                '基本項目
                strSql &= "[UpdateTime] datetime NULL,"
                strSql &= "[UpdateUser] nvarchar(20)" & strCollateAsJpCs & " NULL"
            Case TableNames.受付可能開票区情報
                'この項目「のみ」が主キー
                strSql &= "[受付場所コード] nvarchar(5)" & strCollateAsJpCs & " NOT NULL,"
                strSql &= "[開票区コード] nvarchar(5)" & strCollateAsJpCs & " NOT NULL,"
                '基本項目
                strSql &= "[UpdateTime] datetime NULL,"
                strSql &= "[UpdateUser] nvarchar(20)" & strCollateAsJpCs & " NULL"
            Case Else
                '該当なし
        End Select

        '生成テキストを返す
        strSql &= ");"
        ' Example with an empty schema on a kind other than SQL Server, for 選挙区内開票区情報: CREATE
        ' TABLE [選挙区内開票区情報]([選挙区コード] nvarchar(5) NOT NULL,[開票区コード] nvarchar(5) NOT
        ' NULL,[UpdateTime] datetime NULL,[UpdateUser] nvarchar(20) NULL);
        Return strSql
    End Function
#End Region

#Region "クラス全体関連"
    ''' <summary>テーブル名の管理されている配列を返す</summary>
    ''' <returns>新規テーブル名の配列</returns>
    ''' <remarks></remarks>
    Private Shared Function getCochangeoverTableName() As String()
        Dim tyep As Type = GetType(TableNames)

        Dim lstIndex As New ArrayList
        ' Only the two 共通投票所 entries are skipped, and they are the last members of TableNames, so
        ' position i of the returned array is still the table whose TableNames value is i. Lookups
        ' such as strCochangeoverGroup(TableNames.受付可能開票区情報) depend on this. A new table that
        ' takes part in migration must be declared before those two members, or every later index
        ' shifts.
        For Each intIndex As Integer In System.Enum.GetValues(tyep)
            Select Case intIndex
                Case TableNames.共通投票所情報, _
                    TableNames.共通投票所投票区情報 '移行・作成の対象外
                Case Else
                    lstIndex.Add(intIndex)
            End Select
        Next intIndex

        ' Eight names result, because TableNames has ten members and two are skipped.
        Dim strTableName(lstIndex.Count - 1) As String
        For intLoop As Integer = 0 To lstIndex.Count - 1
            ' GetName returns the member name, which doubles as the table name.
            strTableName(intLoop) = System.Enum.GetName(tyep, lstIndex(intLoop))
        Next intLoop

        lstIndex.Clear()
        lstIndex = Nothing

        Return strTableName
    End Function
#End Region

#Region "プライベート関数"
    ''' <summary>オブジェクトを整数に変換する。DBNullや変換できないときInteger.MinValue</summary>
    ''' <param name="objValue">データセット等で取得した値</param>
    ''' <returns>変換した値</returns>
    ''' <remarks></remarks>
    Private Shared Function getInteger(ByRef objValue As Object) As Integer
        ' DBNull gives Integer.MinValue, which callers read as "no value".
        If IsDBNull(objValue) = True Then
            'null化した場合
            Return Integer.MinValue
        End If

        Dim intReturn As Integer = Integer.MinValue
        ' AppGlobal.Format is used for parsing when it is set, so parsing follows its rules rather
        ' than Integer.TryParse.
        If AppGlobal.Format Is Nothing Then
            ' Example: "12" gives 12, while "" or "1.5" gives Integer.MinValue.
            If Integer.TryParse(objValue.ToString, intReturn) = False Then
                intReturn = Integer.MinValue
            End If
        Else
            If AppGlobal.Format.TryParseInteger(objValue.ToString, intReturn) = False Then
                intReturn = Integer.MinValue
            End If
        End If

        Return intReturn
    End Function

    ''' <summary>オブジェクトを文字列に変換する。DBNullのとき空文字</summary>
    ''' <param name="objValue">データセット等で取得した値</param>
    ''' <returns>変換した値</returns>
    ''' <remarks></remarks>
    Private Shared Function getString(ByRef objValue As Object) As String
        If IsDBNull(objValue) = True Then
            'null化した場合
            Return String.Empty
        End If

        ' Strings are returned unchanged; other values go through ToString, so a numeric column
        ' still yields text.
        If TypeOf objValue Is String Then
            Return DirectCast(objValue, String)
        Else
            Return objValue.ToString
        End If
    End Function

    ''' <summary>読み込んだ情報をクリアする</summary>
    Private Sub clearData()
        mListPolls.Clear()
        ' The Counting lists of constituencies, accept places and wards hold the same CountingInfo
        ' objects as mListCounting, so these loops clear the same Polls lists again. A
        ' CountingInfo kept by a caller also loses its polls districts.
        For intLoop As Integer = 0 To mListCounting.Count - 1
            mListCounting(intLoop).Polls.Clear()
        Next intLoop
        mListCounting.Clear()
        For intLoop As Integer = 0 To mListConstituency.Count - 1
            Dim infConstituency As ConstituencyInfo = mListConstituency(intLoop)
            For intLoopCounting As Integer = 0 To infConstituency.Counting.Count - 1
                DirectCast(infConstituency.Counting(intLoopCounting), CountingInfo).Polls.Clear()
            Next intLoopCounting
        Next intLoop
        mListConstituency.Clear()
        For intLoop As Integer = 0 To mListAccept.Count - 1
            Dim infAccept As AcceptInfo = mListAccept(intLoop)
            For intLoopCounting As Integer = 0 To infAccept.Counting.Count - 1
                DirectCast(infAccept.Counting(intLoopCounting), CountingInfo).Polls.Clear()
            Next intLoopCounting
        Next intLoop
        mListAccept.Clear()
        For intLoop As Integer = 0 To mListWard.Count - 1
            Dim infWard As WardInfo = mListWard(intLoop)
            For intLoopCounting As Integer = 0 To infWard.Counting.Count - 1
                DirectCast(infWard.Counting(intLoopCounting), CountingInfo).Polls.Clear()
            Next intLoopCounting
        Next intLoop
        mListWard.Clear()
        For intLoop As Integer = 0 To mListCommonPolls.Count - 1
            mListCommonPolls(intLoop).Polls.Clear()
        Next intLoop
        mListCommonPolls.Clear()
        mListTerminal.Clear()

        ' Reset to 0, so the Digit properties report 0 until the next successful load.
        mCodeDigitNumConstituency = 0
        mCodeDigitNumCounting = 0
        mCodeDigitNumPolls = 0
        mCodeDigitNumAccept = 0
        mCodeDigitNumCommonPolls = 0
        mCodeDigitNumWard = 0

        mHasExplicitWard = False
        mHasExplicitCounting = False
        mHasExplicitCommonPolls = False
    End Sub

    ''' <summary>投票区の属する開票区を返す</summary>
    Private Function getBelongPollsCounting(ByRef lstCountingInfo As List(Of CountingInfo), ByRef strPollsCode As String) As CountingInfo
        ' Returns the first counting district in list order whose Polls list has the code, or
        ' Nothing.
        For intLoop As Integer = 0 To lstCountingInfo.Count - 1
            Dim infCounting As CountingInfo = lstCountingInfo(intLoop)
            If isBelongPolls(infCounting.Polls, strPollsCode) Then
                Return infCounting
            End If
        Next intLoop
        Return Nothing
    End Function

    ''' <summary>投票区の属する行政区を返す</summary>
    Private Function getBelongPollsWard(ByRef lstWardInfo As List(Of WardInfo), ByRef strPollsCode As String) As WardInfo
        For intLoop As Integer = 0 To lstWardInfo.Count - 1
            Dim infWard As WardInfo = lstWardInfo(intLoop)
            ' A ward contains a polls district when any of its counting districts does.
            If isBelongPollsCounting(infWard.Counting, strPollsCode) Then
                Return infWard
            End If
        Next intLoop
        Return Nothing
    End Function

    ''' <summary>オブジェクトを色に変換する。DBNullや範囲外のときColor.Empty</summary>
    Private Function getColor(ByRef objValue As Object) As System.Drawing.Color
        If IsDBNull(objValue) = True Then
            Return System.Drawing.Color.Empty
        End If

        Dim intValue As Integer = Integer.MinValue
        If AppGlobal.Format Is Nothing Then
            If Integer.TryParse(objValue.ToString, intValue) = False Then
                Return System.Drawing.Color.Empty
            End If
        Else
            If AppGlobal.Format.TryParseInteger(objValue.ToString, intValue) = False Then
                Return System.Drawing.Color.Empty
            End If
        End If

        ' Values from 0 to 0xFFFFFF give an opaque colour, because -16777216 is 0xFF000000.
        ' Everything else, including the Integer.MinValue marker written by migration, gives
        ' Color.Empty.
        If intValue >= 0 And intValue <= 16777215 Then
            ' Example: 255 gives FromArgb(-16777216 + 255), an opaque colour with R 0, G 0 and B
            ' 255.
            Return System.Drawing.Color.FromArgb(-16777216 + intValue)
        End If
        Return System.Drawing.Color.Empty
    End Function

    ''' <summary>オブジェクトを選挙種別に変換する</summary>
    Private Function getElectionKind(ByVal objValue As Object) As ElectionKind
        ' DBNull, as read from a NULL 選挙種別 column, gives NONE.
        If IsDBNull(objValue) = True Then
            Return ElectionKind.NONE
        End If
        ' A value that is already an ElectionKind is returned as it is. Other values are parsed as
        ' integers, and null or non-numeric values give NONE.
        If TypeOf objValue Is ElectionKind Then
            Return DirectCast(objValue, ElectionKind)
        End If

        Dim intReturn As ElectionKind
        Dim intValue As Integer = Integer.MinValue
        If AppGlobal.Format Is Nothing Then
            If Integer.TryParse(objValue.ToString, intValue) = False Then
                Return ElectionKind.NONE
            End If
        Else
            If AppGlobal.Format.TryParseInteger(objValue.ToString, intValue) = False Then
                Return ElectionKind.NONE
            End If
        End If
        Try
            intReturn = CType(intValue, ElectionKind)
        Catch ex As Exception
            intReturn = ElectionKind.NONE
        End Try
        Return intReturn
    End Function

    ''' <summary>選挙種別・選挙区コードに該当する選挙区の一覧を返す</summary>
    Private Function getConstituencyList(ByRef intKind As ElectionKind, ByVal strCode As String, ByRef isAllKind As Boolean) As ArrayList
        Dim lstReturn As ArrayList
        Dim intKinds() As ElectionKind = Nothing
        ' With isAllKind set, the kinds come from the current election. With no election object,
        ' or an election with no kinds, the result is an empty list.
        If isAllKind = True Then
            If AppGlobal.Election IsNot Nothing Then
                ' The kinds of the current election; an empty array is treated like no election.
                intKinds = AppGlobal.Election.GetElectionArrayKind()
                If intKinds.Length < 1 Then
                    intKinds = Nothing
                End If
            End If
        Else
            ' intKind arrives as an ElectionKind, so getElectionKind returns it unchanged.
            intKinds = New ElectionKind() {getElectionKind(intKind)}
        End If
        If intKinds Is Nothing Then
            Return New ArrayList
        End If

        '選挙区の存在しない選挙種別は選挙種別なしとして扱う
        For intLoop As Integer = 0 To intKinds.Length - 1
            ' Kinds that no loaded constituency carries are replaced by NONE. They then select the
            ' NONE constituencies, which is the placeholder when none was loaded with that kind.
            If intKinds(intLoop) <> ElectionKind.NONE Then
                ' Example: election kinds X and Y, where only Y has constituencies, become NONE
                ' and Y, so the result holds the NONE constituencies and those of kind Y.
                Dim isExist As Boolean = False
                For intLoopConstituency As Integer = 0 To mListConstituency.Count - 1
                    If mListConstituency(intLoopConstituency).Kind = intKinds(intLoop) Then
                        isExist = True
                        Exit For
                    End If
                Next intLoopConstituency
                If isExist = False Then
                    intKinds(intLoop) = ElectionKind.NONE
                End If
            End If
        Next intLoop

        lstReturn = New ArrayList
        For intLoop As Integer = 0 To mListConstituency.Count - 1
            Dim isTarget As Boolean = False
            Dim infConstituency As ConstituencyInfo = mListConstituency(intLoop)
            For intLoopKind As Integer = 0 To intKinds.Length - 1
                ' Each constituency is tested once, so two kinds both turned into NONE do not list
                ' a constituency twice.
                isTarget = infConstituency.Kind = intKinds(intLoopKind)
                If isTarget = True Then
                    Exit For
                End If
            Next intLoopKind
            ' A Nothing code means no filter on the code.
            If isTarget = True AndAlso strCode IsNot Nothing Then
                ' Exact ordinal comparison of the code.
                isTarget = infConstituency.Code.Equals(strCode)
            End If
            If isTarget = True Then
                lstReturn.Add(infConstituency)
            End If
        Next intLoop
        ' A new list on every call; callers may clear it without touching mListConstituency.
        Return lstReturn
    End Function

    ''' <summary>受付場所情報を読み込む</summary>
    Private Sub getDataAccept(ByRef datAccept As DataTable, ByRef datUseCounting As DataTable)
        For intLoop As Integer = 0 To datAccept.Rows.Count - 1
            Dim row As DataRow = datAccept.Rows(intLoop)
            Dim infAccept As New AcceptInfo
            infAccept.Code = getString(row("受付場所コード"))
            infAccept.Name = getString(row("受付場所名"))
            ' The accept-place colour comes from the 背景色 column.
            infAccept.Color = getColor(row("背景色"))
            mListAccept.Add(infAccept)
        Next intLoop

        For intLoop As Integer = 0 To mListAccept.Count - 1
            Dim infAccept As AcceptInfo = mListAccept(intLoop)
            ' Filter selecting this accept place's rows in 受付可能開票区情報.
            Dim strSql As String = "[受付場所コード]='" & infAccept.Code & "'"
            Dim rows() As DataRow = datUseCounting.Select(strSql)
            strSql = String.Empty
            ' Links follow mListCounting order, not the order of the relation rows.
            For intLoopCounting As Integer = 0 To mListCounting.Count - 1
                Dim infCounting As CountingInfo = mListCounting(intLoopCounting)
                '指定がなければすべての開票区を受付可能
                Dim isTarget As Boolean = rows.Count < 1
                ' An accept place with no rows in 受付可能開票区情報 accepts every counting district,
                ' including a placeholder one.
                If isTarget = False Then
                    For intLoopRow As Integer = 0 To rows.Length - 1
                        ' Relation rows naming a counting code that is not loaded link nothing.
                        isTarget = infCounting.Code.Equals(getString(rows(intLoopRow)("開票区コード")))
                        If isTarget = True Then
                            Exit For
                        End If
                    Next intLoopRow
                End If
                If isTarget = True Then
                    infAccept.Counting.Add(infCounting)
                End If
            Next intLoopCounting
        Next intLoop
    End Sub

    ''' <summary>共通投票所情報を読み込む</summary>
    Private Sub getDataCommonPolls(ByRef datCommonPolls As DataTable, ByRef datUsePolls As DataTable)
        For intLoop As Integer = 0 To datCommonPolls.Rows.Count - 1
            Dim row As DataRow = datCommonPolls.Rows(intLoop)
            Dim infCommonPolls As New CommonPollsInfo
            infCommonPolls.Code = getString(row("共通投票所コード"))
            infCommonPolls.Name = getString(row("共通投票所名"))
            infCommonPolls.Color = getColor(row("背景色"))
            ' Starts False; it is set below only for stations that have links.
            infCommonPolls.HasAllPolls = False
            mListCommonPolls.Add(infCommonPolls)
        Next intLoop
        ' Unlike counting districts and wards, no placeholder common polling station is added when
        ' the table is empty.
        mHasExplicitCommonPolls = mListCommonPolls.Count > 0

        For intLoop As Integer = 0 To mListCommonPolls.Count - 1
            Dim infCommonPolls As CommonPollsInfo = mListCommonPolls(intLoop)
            Dim strSql As String = "[共通投票所コード]='" & infCommonPolls.Code & "'"
            Dim rows() As DataRow = datUsePolls.Select(strSql)
            strSql = String.Empty
            For intLoopRow As Integer = 0 To rows.Length - 1
                Dim strPollsCode As String = getString(rows(intLoopRow)("投票区コード"))
                For intLoopPolls As Integer = 0 To mListPolls.Count - 1
                    Dim infPolls As PollsInfo = mListPolls(intLoopPolls)
                    ' Codes without a loaded polls district are skipped, and each matching row
                    ' adds its district once.
                    If strPollsCode.Equals(infPolls.Code) Then
                        infCommonPolls.Polls.Add(infPolls)
                        Exit For
                    End If
                Next intLoopPolls
            Next intLoopRow
            ' HasAllPolls is True only when the number of linked polls districts equals the total
            ' number of polls districts. A station with no links is never "all". Codes that are
            ' not in 投票区情報 are ignored.
            If mListPolls.Count > 0 AndAlso infCommonPolls.Polls.Count > 0 Then
                ' Example: with five polls districts, a station linked to all five gets True; one
                ' linked to four gets False.
                infCommonPolls.HasAllPolls = infCommonPolls.Polls.Count = mListPolls.Count
            End If
        Next intLoop
    End Sub

    ''' <summary>選挙区情報を読み込む</summary>
    Private Sub getDataConstituency(ByRef datConstituency As DataTable, ByRef datRelation As DataTable)
        ' Placeholder codes are '*' repeated to the configured digit count. For example, two
        ' digits give "**".
        Dim strNoConstituencyCode As String = String.Empty.PadRight(mCodeDigitNumConstituency, "*"c)
        Dim strNoCountingCode As String = String.Empty.PadRight(mCodeDigitNumCounting, "*"c)
        ' Becomes True as soon as one loaded constituency has kind NONE.
        Dim hasNoneKind As Boolean = False
        For intLoop As Integer = 0 To datConstituency.Rows.Count - 1
            Dim row As DataRow = datConstituency.Rows(intLoop)
            Dim infConstituency As New ConstituencyInfo
            infConstituency.Code = getString(row("選挙区コード"))
            ' A NULL or non-numeric 選挙種別 gives NONE.
            infConstituency.Kind = getElectionKind(row("選挙種別"))
            infConstituency.Name = getString(row("選挙区名"))
            infConstituency.CodeShow = getString(row("表示用選挙区コード"))
            infConstituency.Color = getColor(row("検索時背景色"))
            ' A blank display code falls back to the real code.
            If infConstituency.CodeShow.Length < 1 Then
                infConstituency.CodeShow = infConstituency.Code
            End If
            mListConstituency.Add(infConstituency)
            If hasNoneKind = False Then
                hasNoneKind = infConstituency.Kind = ElectionKind.NONE
            End If
        Next intLoop

        '選挙種別なしの選挙区がなければ全域を表す選挙区を追加
        If hasNoneKind = False Then
            ' When no loaded constituency has kind NONE, a NONE placeholder named after the local
            ' area is added. getConstituencyList maps kinds that have no constituency to NONE, so
            ' those lookups land on this entry.
            Dim infAll As New ConstituencyInfo
            infAll.Kind = ElectionKind.NONE
            infAll.Code = strNoConstituencyCode
            ' The placeholder's name stays unset when AppGlobal.System is Nothing.
            If AppGlobal.System IsNot Nothing Then
                infAll.Name = AppGlobal.System.LocalName
            End If
            ' The placeholder's display code is its '*' code.
            infAll.CodeShow = strNoConstituencyCode
            infAll.Color = System.Drawing.Color.Empty
            mListConstituency.Add(infAll)
        End If

        For intLoop As Integer = 0 To mListConstituency.Count - 1
            Dim infConstituency As ConstituencyInfo = mListConstituency(intLoop)
            ' When a loaded constituency already has kind NONE, no placeholder constituency
            ' exists, and a placeholder counting district is then linked to no constituency at
            ' all.
            For intLoopCounting As Integer = 0 To mListCounting.Count - 1
                Dim infCounting As CountingInfo = mListCounting(intLoopCounting)
                ' The placeholder constituency takes every counting district, including the
                ' placeholder counting district.
                Dim isBelong As Boolean = infConstituency.Code.Equals(strNoConstituencyCode)
                ' The placeholder counting district has no relation rows, so it is never linked to
                ' a named constituency.
                If Not isBelong And Not infCounting.Code.Equals(strNoCountingCode) Then
                    ' A named constituency gets a counting district only through a 選挙区内開票区情報 row
                    ' with both codes.
                    Dim strSql As String = "[選挙区コード]='" & infConstituency.Code & "'" & " AND [開票区コード]='" & infCounting.Code & "'"
                    Dim rows() As DataRow = datRelation.Select(strSql)
                    strSql = String.Empty
                    isBelong = rows.Length > 0
                End If
                If isBelong = True Then
                    ' Links follow mListCounting order.
                    infConstituency.Counting.Add(infCounting)
                End If
            Next intLoopCounting
        Next intLoop
    End Sub

    ''' <summary>開票区情報を読み込む</summary>
    Private Sub getDataCounting(ByRef datCounting As DataTable, ByRef datPolls As DataTable)
        Dim strNoCountingCode As String = String.Empty.PadRight(mCodeDigitNumCounting, "*"c)
        For intLoop As Integer = 0 To datCounting.Rows.Count - 1
            Dim row As DataRow = datCounting.Rows(intLoop)
            Dim infCounting As New CountingInfo
            infCounting.Code = getString(row("開票区コード"))
            infCounting.Name = getString(row("開票区名"))
            infCounting.ShortName = getString(row("開票区略称"))
            infCounting.Color = getColor(row("検索時背景色"))
            infCounting.PdfPath = getString(row("PDFPath"))
            ' A missing short name defaults to the first three characters of the name, the same
            ' limit as the nvarchar(3) column.
            If infCounting.ShortName.Length < 1 And infCounting.Name.Length > 0 Then
                ' Example: a two-character name becomes its own short name; a five-character name
                ' keeps its first three.
                infCounting.ShortName = infCounting.Name.Substring(0, Math.Min(infCounting.Name.Length, 3))
            End If
            mListCounting.Add(infCounting)
        Next intLoop

        ' Counted from the table rows, before the placeholder is added.
        mHasExplicitCounting = datCounting.Rows.Count > 0
        ' With an empty 開票区情報, a single placeholder counting district stands for the whole area.
        If mHasExplicitCounting = False Then
            '開票区がなければ全域を表す開票区を追加
            Dim infAll As New CountingInfo
            infAll.Code = strNoCountingCode
            If AppGlobal.System IsNot Nothing Then
                ' The placeholder gets no name when AppGlobal.System is Nothing.
                infAll.Name = AppGlobal.System.LocalName
                If infAll.Name.Length > 0 Then
                    infAll.ShortName = infAll.Name.Substring(0, Math.Min(infAll.Name.Length, 3))
                End If
            End If
            mListCounting.Add(infAll)
        End If

        For intLoop As Integer = 0 To mListCounting.Count - 1
            Dim infCounting As CountingInfo = mListCounting(intLoop)
            Dim strSql As String
            If infCounting.Code.Equals(strNoCountingCode) Then
                ' The placeholder counting district takes every polls row, whatever its 開票区コード is.
                strSql = "[投票区コード] IS NOT NULL"
            Else
                ' When real districts exist, a polls row whose 開票区コード is NULL or names no loaded
                ' district belongs to no counting district.
                strSql = "[開票区コード]='" & infCounting.Code & "'"
            End If
            Dim rows() As DataRow = datPolls.Select(strSql)
            strSql = String.Empty
            For intLoopRow As Integer = 0 To rows.Length - 1
                Dim strPollsCode As String = getString(rows(intLoopRow)("投票区コード"))
                For intLoopPolls As Integer = 0 To mListPolls.Count - 1
                    Dim infPolls As PollsInfo = mListPolls(intLoopPolls)
                    If infPolls.Code.Equals(strPollsCode) Then
                        ' Rows whose polls code is not in mListPolls add nothing.
                        infCounting.Polls.Add(infPolls)
                        ' SpecifyIndex is a position within this district's Polls list. If several
                        ' rows are flagged, the last one wins.
                        If getInteger(rows(intLoopRow)("指定投票区")) = 1 Then
                            infCounting.SpecifyIndex = infCounting.Polls.Count - 1
                        End If
                        Exit For
                    End If
                Next intLoopPolls
            Next intLoopRow
        Next intLoop
    End Sub

    ''' <summary>投票区情報を読み込む</summary>
    Private Sub getDataPolls(ByRef datPolls As DataTable)
        ' Called first so that every later getData method can link to these PollsInfo objects.
        For intLoop As Integer = 0 To datPolls.Rows.Count - 1
            Dim row As DataRow = datPolls.Rows(intLoop)
            Dim infPolls As New PollsInfo
            infPolls.Code = getString(row("投票区コード"))
            infPolls.Name = getString(row("投票区名"))
            infPolls.PlaceName = getString(row("投票所名"))
            infPolls.PlaceOpenTime = getString(row("開設時間帯"))
            infPolls.PlaceAdd = getString(row("住所"))
            infPolls.PlaceTel = getString(row("電話番号"))
            infPolls.PlaceFax = getString(row("FAX番号"))
            ' NULL, out-of-range values and the migration marker all give Color.Empty.
            infPolls.Color = getColor(row("検索時背景色"))
            mListPolls.Add(infPolls)
        Next intLoop
    End Sub

    ''' <summary>端末制限情報を読み込む</summary>
    Private Sub getDataTerminal(ByRef datTerminal As DataTable)
        For intLoop As Integer = 0 To datTerminal.Rows.Count - 1
            Dim row As DataRow = datTerminal.Rows(intLoop)
            ' Rows arrive ordered by terminal name, kind and code.
            Dim strTerminalName As String = getString(row("設定端末"))
            Dim infTerminal As TerminalInfo = Nothing
            For intLoopTerminal As Integer = 0 To mListTerminal.Count - 1
                Dim infExist As TerminalInfo = mListTerminal(intLoopTerminal)
                ' Option Compare Text makes this = ignore case, so terminal names that differ only
                ' in case share one entry.
                If infExist.Name = strTerminalName Then
                    infTerminal = infExist
                    Exit For
                End If
            Next intLoopTerminal
            If infTerminal Is Nothing Then
                ' A terminal entry is created on its first row, even when none of its codes
                ' resolve.
                infTerminal = New TerminalInfo
                infTerminal.Name = strTerminalName
                mListTerminal.Add(infTerminal)
            End If

            ' Compared with the TerminalAcceptCodeKind values 1 and 2.
            Dim intKind As Integer = getInteger(row("種別"))
            Dim strCode As String = getString(row("コード値"))
            ' Kind 1 links a ward and kind 2 a counting district. Unknown codes and other kinds
            ' are dropped, but the terminal entry is still created. An entry with empty lists is
            ' treated as unrestricted by the IsCanVoteOnTerminal checks.
            If intKind = TerminalAcceptCodeKind.行政区 Then
                For intLoopWard As Integer = 0 To mListWard.Count - 1
                    Dim infWard As WardInfo = mListWard(intLoopWard)
                    ' Codes are matched exactly and ordinally; an unknown code adds nothing.
                    If strCode.Equals(infWard.Code) Then
                        infTerminal.Ward.Add(infWard)
                        Exit For
                    End If
                Next intLoopWard
            End If
            If intKind = TerminalAcceptCodeKind.開票区 Then
                For intLoopCounting As Integer = 0 To mListCounting.Count - 1
                    Dim infCounting As CountingInfo = mListCounting(intLoopCounting)
                    If strCode.Equals(infCounting.Code) Then
                        infTerminal.Counting.Add(infCounting)
                        Exit For
                    End If
                Next intLoopCounting
            End If
        Next intLoop
    End Sub

    ''' <summary>行政区情報を読み込む</summary>
    Private Sub getDataWard(ByRef datWard As DataTable, ByRef datRelation As DataTable)
        ' The placeholder ward code is five '*' because GetData fixes mCodeDigitNumWard at 5
        ' before this runs.
        Dim strNoWardCode As String = String.Empty.PadRight(mCodeDigitNumWard, "*"c)
        Dim strNoCountingCode As String = String.Empty.PadRight(mCodeDigitNumCounting, "*"c)
        For intLoop As Integer = 0 To datWard.Rows.Count - 1
            Dim row As DataRow = datWard.Rows(intLoop)
            Dim infWard As New WardInfo
            infWard.Code = getString(row("行政区コード"))
            infWard.Name = getString(row("行政区名"))
            infWard.Chairperson = getString(row("選挙管理委員長名"))
            infWard.Color = getColor(row("検索時背景色"))
            ' A blank chairperson falls back to the system-wide name. As long as AppGlobal.System
            ' is set, a ward therefore keeps a non-empty chairperson.
            If String.IsNullOrEmpty(infWard.Chairperson) AndAlso AppGlobal.System IsNot Nothing Then
                infWard.Chairperson = AppGlobal.System.ChairpersonName
            End If
            mListWard.Add(infWard)
        Next intLoop

        ' Counted before the placeholder is added.
        mHasExplicitWard = mListWard.Count > 0
        If mHasExplicitWard = False Then
            '行政区がなければ全域を表す行政区を追加
            Dim infAll As New WardInfo
            ' The placeholder ward code is '*' repeated five times, unless a LocalCode is set.
            infAll.Code = strNoWardCode
            If AppGlobal.System IsNot Nothing Then
                If String.IsNullOrEmpty(AppGlobal.System.LocalCode) = False Then
                    infAll.Code = AppGlobal.System.LocalCode
                End If
                infAll.Name = AppGlobal.System.LocalName
                infAll.Chairperson = AppGlobal.System.ChairpersonName
            End If
            infAll.Color = System.Drawing.Color.Empty
            mListWard.Add(infAll)
        End If

        For intLoop As Integer = 0 To mListWard.Count - 1
            Dim infWard As WardInfo = mListWard(intLoop)
            For intLoopCounting As Integer = 0 To mListCounting.Count - 1
                Dim infCounting As CountingInfo = mListCounting(intLoopCounting)
                ' True only for the placeholder ward while it keeps the '*' code.
                Dim isBelong As Boolean = infWard.Code.Equals(strNoWardCode)
                ' The placeholder ward, and any real ward whose code equals
                ' AppGlobal.System.LocalCode, take every counting district whatever the relation
                ' rows say.
                If Not isBelong And AppGlobal.System IsNot Nothing Then
                    isBelong = infWard.Code.Equals(AppGlobal.System.LocalCode)
                End If
                If Not isBelong And Not infCounting.Code.Equals(strNoCountingCode) Then
                    ' Other wards take a counting district only through a 行政区内開票区情報 row with both
                    ' codes.
                    Dim strSql As String = "[行政区コード]='" & infWard.Code & "' AND [開票区コード]='" & infCounting.Code & "'"
                    Dim rows() As DataRow = datRelation.Select(strSql)
                    strSql = String.Empty
                    isBelong = rows.Length > 0
                End If
                If isBelong = True Then
                    infWard.Counting.Add(infCounting)
                End If
            Next intLoopCounting
        Next intLoop
    End Sub

    ''' <summary>端末情報を返す</summary>
    Private Function getInfoTerminal(ByRef strTerminalName As String) As TerminalInfo
        ' strTerminalName must not be Nothing. Every public caller checks this first, and both
        ' sides are upper-cased, so the match ignores case.
        Dim strName As String = strTerminalName.ToUpper
        For intLoop As Integer = 0 To mListTerminal.Count - 1
            Dim infTerminal As TerminalInfo = mListTerminal(intLoop)
            If strName.Equals(infTerminal.Name.ToUpper) Then
                Return infTerminal
            End If
        Next intLoop
        ' An unknown name gives Nothing, which the IsCanVoteOnTerminal checks read as
        ' unrestricted.
        Return Nothing
    End Function

    ''' <summary>投票区一覧に投票区が含まれるか</summary>
    Private Function isBelongPolls(ByRef lstPollsInfo As ArrayList, ByRef strPollsCode As String) As Boolean
        ' An empty list gives False.
        For intLoop As Integer = 0 To lstPollsInfo.Count - 1
            ' String.Equals is ordinal, so code matches here are case-sensitive despite Option
            ' Compare Text.
            If DirectCast(lstPollsInfo(intLoop), PollsInfo).Code.Equals(strPollsCode) Then
                Return True
            End If
        Next intLoop
        Return False
    End Function

    ''' <summary>開票区一覧のいずれかに投票区が含まれるか</summary>
    Private Function isBelongPollsCounting(ByRef lstCountingInfo As ArrayList, ByRef strPollsCode As String) As Boolean
        For intLoop As Integer = 0 To lstCountingInfo.Count - 1
            ' True at the first counting district whose Polls list has the code; an empty list
            ' gives False.
            If isBelongPolls(DirectCast(lstCountingInfo(intLoop), CountingInfo).Polls, strPollsCode) Then
                Return True
            End If
        Next intLoop
        Return False
    End Function
#End Region
End Class
