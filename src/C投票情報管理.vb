''' <summary>
''' 投票情報管理（投票情報テーブルへの登録と、異動による不在投票の無効化・有効化）
''' </summary>
''' <remarks>
''' Every call runs on the command the caller passes, inside the caller's transaction. 実行SQL holds the
''' statements of the last call; with blnSQL実行 False they are only built, because C選挙人台帳管理 runs
''' them itself as one batch. That is why the values are written into the SQL text (quoted as in
''' C選挙人台帳管理) and not passed as parameters.
''' </remarks>
Public Class C投票情報管理
    Inherits C管理ベース2

    ''' <summary>
    ''' This is the source shape for 投票データ登録. 投票日 and 投票時刻 are text that the method joins and parses
    ''' into st投票情報2 dates.
    ''' </summary>
    Public Structure st投票情報
        Public 選挙ID As Integer
        Public 投票日 As String
        Public 投票時刻 As String
        Public 投票状態 As String
    End Structure

    ''' <summary>投票情報テーブルの1行（日付・日時は Date.MinValue、文字は Nothing か空文字で NULL）</summary>
    Public Structure st投票情報2
        Public 個人番号 As String
        Public 選挙ID As Integer
        Public 処理ID As String
        ''' <summary>
        ''' 投票状態更新 changes only rows whose 取消日時 is NULL, so a row inserted with a real date here is
        ''' never invalidated or restored.
        ''' </summary>
        Public 取消日時 As Date
        Public 受付区分 As String
        Public 投票状態 As String
        Public 投票事由 As String
        Public 名簿対照処理日時 As Date
        Public 名簿対照処理端末 As String
        Public 投票日 As Date
        Public 投票方法 As String
        Public 投票結果 As String
        Public 投票場所 As String
        Public 投票処理日時 As Date
        Public 投票処理端末 As String
        Public 不在請求日 As Date
        Public 不在請求方法 As String
        Public 不在請求者区分 As String
        Public 不在交付日 As Date
        Public 不在交付方法 As String
        Public 不在交付場所 As String
        Public 不在交付処理日時 As Date
        Public 不在交付処理端末 As String
        Public 不在受理日 As Date
        Public 不在受理方法 As String
        Public 不在受理結果 As String
        Public 不在受理場所 As String
        Public 不在受理処理日時 As Date
        Public 不在受理処理端末 As String
        Public 不在証明書発行 As String
        Public 投票立会人１ As String
        Public 投票立会人２ As String
        Public 代理事由 As String
        Public 代理補助者氏名１ As String
        Public 代理補助者氏名２ As String
        Public 返票事由 As String
        Public 返票受付日 As Date
        Public 返票受付場所 As String
        Public 返票受付処理日時 As Date
        Public 返票受付処理端末 As String
        Public 拒否理由 As String
        Public 不在施設番号 As String
        Public 不在交付一括処理ID As String
        Public 不在受理一括処理ID As String
        Public 不在返票一括処理ID As String
        Public カウンタ As String
        Public 滞在地転送先郵便番号 As String
        Public 滞在地転送先住所１ As String
        Public 滞在地転送先住所２ As String
        Public 引続き証明持参者 As String
    End Structure

    ''' <summary>直前の呼び出しで作成したSQL（C管理ベース2 の1文だけの 実行SQL に代わる）</summary>
    Friend Shadows 実行SQL As String() = New String() {}

    ''' <summary>漢字を入れる列（SQL Server では N'…' で書く）</summary>
    Private Shared ReadOnly ユニコード列 As String() = {"投票立会人１", "投票立会人２", "代理補助者氏名１", "代理補助者氏名２", "滞在地転送先住所１", "滞在地転送先住所２"}

    ''' <summary>選挙資格を戻す異動事由（転出取消・職権回復・補正登録）。この異動では投票状態を変えない</summary>
    Private Shared ReadOnly 資格回復異動事由 As Integer() = {ChangeCodeKind00.転出取消, ChangeCodeKind00.職権回復, ChangeCodeKind01.補正登録}

    ''' <summary>実行SQL を区切り文字でつないだもの（エラー表示用）</summary>
    Default Friend ReadOnly Property SQL連結(ByVal str区切り As String) As String
        Get
            ' An empty 実行SQL, as after a call that returned early, gives an empty string.
            Return String.Join(str区切り, 実行SQL)
        End Get
    End Property

    ''' <summary>列が漢字列で値が文字列リテラルなら、SQL Server 用に N を付ける</summary>
    Public Shared Function GetUnicodeValue(ByVal str列名 As String, ByVal strSQL値 As String) As String
        ' All three conditions must hold. On SQL Server, 投票立会人１ with value '山田' becomes N'山田'. A
        ' NULL value, or any value on another database, is returned unchanged.
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer AndAlso Array.IndexOf(ユニコード列, str列名) >= 0 AndAlso Left(strSQL値, 1) = "'" Then
            Return "N" & strSQL値
        End If
        Return strSQL値
    End Function

    ''' <summary>異動した選挙人の不在投票（交付・受理）を交付無効・受理無効にする。戻り値は更新件数</summary>
    ''' <param name="int異動日">yyyyMMdd。執行日より後の異動では投票は無効にならない</param>
    Friend Function 不在投票無効化更新(ByVal dat執行日 As Date, ByVal str名簿区分 As String, ByVal str個人番号 As String, ByVal str異動事由コード As String,
                                ByVal int異動日 As Integer, ByVal objCmd As System.Data.Common.DbCommand, ByVal blnSQL実行 As Boolean) As Integer
        ' Each public entry empties 実行SQL, so SQL連結 reports only the statements of this call.
        ReDim 実行SQL(-1)
        ' Both sides are in yyyyMMdd form, so the integers order like dates. Day 5 of month 3
        ' gives year*10000 + 305. Any change day after the election day returns 0 and builds no
        ' SQL.
        If int異動日 > dat執行日.Year * 10000 + dat執行日.Month * 100 + dat執行日.Day Then Return 0
        ' One UPDATE is built per pair: 交付 becomes 交付無効 and 受理 becomes 受理無効.
        Return 投票状態更新(dat執行日, str名簿区分, str個人番号, str異動事由コード, objCmd, blnSQL実行,
                      {VoteStateKind.交付, VoteStateKind.受理}, {VoteStateKind.交付無効, VoteStateKind.受理無効})
    End Function

    ''' <summary>異動の取消で、無効にした不在投票を交付・受理に戻す。戻り値は更新件数</summary>
    Friend Function 不在投票有効化更新(ByVal dat執行日 As Date, ByVal str名簿区分 As String, ByVal str個人番号 As String, ByVal str異動事由コード As String,
                                ByVal int異動日 As Integer, ByVal objCmd As System.Data.Common.DbCommand, ByVal blnSQL実行 As Boolean) As Integer
        ReDim 実行SQL(-1)
        ' The pairs are reversed here, and no change-day check is made before restoring.
        Return 投票状態更新(dat執行日, str名簿区分, str個人番号, str異動事由コード, objCmd, blnSQL実行,
                      {VoteStateKind.交付無効, VoteStateKind.受理無効}, {VoteStateKind.交付, VoteStateKind.受理})
    End Function

    ''' <summary>取込んだ選挙人の投票情報（選挙ID・投票状態・投票日・投票時刻）を登録する</summary>
    Friend Function 投票データ登録(ByVal dat執行日 As Date, ByVal str名簿区分 As String, ByVal str個人番号 As String,
                            ByVal obj選挙人台帳 As C選挙人台帳管理.st選挙人台帳, ByVal objCmd As System.Data.Common.DbCommand, ByVal blnSQL実行 As Boolean) As Boolean
        ReDim 実行SQL(-1)
        ' With no vote entries the call returns blnSQL実行 unchanged and builds no SQL.
        If obj選挙人台帳.投票情報 Is Nothing Then Return blnSQL実行
        ' The upper bound is the smaller of 投票情報Index最大 and the last array index, so an index
        ' larger than the array cannot overrun it.
        For i As Integer = 0 To Math.Min(obj選挙人台帳.投票情報Index最大, obj選挙人台帳.投票情報.Length - 1)
            With obj選挙人台帳.投票情報(i)
                ' Entries with no election ID (below 1) or with no state are skipped.
                If .選挙ID < 1 OrElse String.IsNullOrEmpty(.投票状態) Then Continue For
                Dim obj投票情報2 As New st投票情報2
                obj投票情報2.選挙ID = .選挙ID
                obj投票情報2.投票状態 = .投票状態
                ' The result is not checked, so whatever TryParseDate leaves in 投票日 is what gets
                ' written.
                AppGlobal.Format.TryParseDate(.投票日, obj投票情報2.投票日)
                ' The date and time are joined with a space. If that text does not parse, for
                ' example when the time is blank, the processing time falls back to the vote day.
                If Not AppGlobal.Format.TryParseDate(.投票日 & " " & .投票時刻, obj投票情報2.投票処理日時) Then obj投票情報2.投票処理日時 = obj投票情報2.投票日
                ' A failed insert sets blnSQL実行 to False. The remaining entries are then only
                ' built into 実行SQL, and the method returns False.
                If Not 投票情報追加(dat執行日, str名簿区分, str個人番号, "0", obj投票情報2, objCmd, blnSQL実行) Then blnSQL実行 = False
            End With
        Next
        ' The result is True only when the statements were executed and every insert succeeded.
        Return blnSQL実行
    End Function

    ''' <summary>投票情報を1行登録する</summary>
    Friend Function 投票データ登録実行2(ByVal dat執行日 As Date, ByVal str名簿区分 As String, ByVal str個人番号 As String, ByVal str処理ID As String,
                                ByVal obj投票情報2 As st投票情報2, ByVal objCmd As System.Data.Common.DbCommand, ByVal blnSQL実行 As Boolean) As Boolean
        ' 実行SQL is reset here because this is a public entry point.
        ReDim 実行SQL(-1)
        Return 投票情報追加(dat執行日, str名簿区分, str個人番号, str処理ID, obj投票情報2, objCmd, blnSQL実行)
    End Function

    Private Function 投票情報追加(ByVal dat執行日 As Date, ByVal str名簿区分 As String, ByVal str個人番号 As String, ByVal str処理ID As String,
                             ByVal v As st投票情報2, ByVal objCmd As System.Data.Common.DbCommand, ByVal blnSQL実行 As Boolean) As Boolean
        ' strSql is declared outside the Try so the Catch can attach the failing statement to the
        ' exception.
        Dim strSql As String = String.Empty
        Try
            Dim db As Database = AppGlobal.DB
            ' Each pair is a column name and its ready-made SQL literal. The pair order fixes both
            ' the column list and the value list, so the two can never get out of step. UpdateTime
            ' takes the server clock expression, and UpdateUser takes the logged-in user.
            Dim items As String()() = {
                New String() {"個人番号", SqlNumeric(str個人番号)}, New String() {"名簿区分", SqlString(str名簿区分)},
                New String() {"執行日", db.GetSqlDayValue(dat執行日)}, New String() {"選挙ID", v.選挙ID.ToString},
                New String() {"処理ID", SqlNumeric(str処理ID)}, New String() {"取消日時", db.GetSqlDateTimeValue(v.取消日時)},
                New String() {"受付区分", SqlSpaceToNULL(v.受付区分)}, New String() {"投票状態", SqlSpaceToNULL(v.投票状態)},
                New String() {"投票事由", SqlSpaceToNULL(v.投票事由)}, New String() {"名簿対照処理日時", db.GetSqlDateTimeValue(v.名簿対照処理日時)},
                New String() {"名簿対照処理端末", SqlSpaceToNULL(v.名簿対照処理端末)}, New String() {"投票日", db.GetSqlDayValue(v.投票日)},
                New String() {"投票方法", SqlSpaceToNULL(v.投票方法)}, New String() {"投票結果", SqlSpaceToNULL(v.投票結果)},
                New String() {"投票場所", SqlSpaceToNULL(v.投票場所)}, New String() {"投票処理日時", db.GetSqlDateTimeValue(v.投票処理日時)},
                New String() {"投票処理端末", SqlSpaceToNULL(v.投票処理端末)}, New String() {"不在請求日", db.GetSqlDayValue(v.不在請求日)},
                New String() {"不在請求方法", SqlSpaceToNULL(v.不在請求方法)}, New String() {"不在請求者区分", SqlSpaceToNULL(v.不在請求者区分)},
                New String() {"不在交付日", db.GetSqlDayValue(v.不在交付日)}, New String() {"不在交付方法", SqlSpaceToNULL(v.不在交付方法)},
                New String() {"不在交付場所", SqlSpaceToNULL(v.不在交付場所)}, New String() {"不在交付処理日時", db.GetSqlDateTimeValue(v.不在交付処理日時)},
                New String() {"不在交付処理端末", SqlSpaceToNULL(v.不在交付処理端末)}, New String() {"不在受理日", db.GetSqlDayValue(v.不在受理日)},
                New String() {"不在受理方法", SqlSpaceToNULL(v.不在受理方法)}, New String() {"不在受理結果", SqlSpaceToNULL(v.不在受理結果)},
                New String() {"不在受理場所", SqlSpaceToNULL(v.不在受理場所)}, New String() {"不在受理処理日時", db.GetSqlDateTimeValue(v.不在受理処理日時)},
                New String() {"不在受理処理端末", SqlSpaceToNULL(v.不在受理処理端末)}, New String() {"不在証明書発行", SqlNumeric(v.不在証明書発行)},
                New String() {"投票立会人１", SqlSpaceToNULL(v.投票立会人１)}, New String() {"投票立会人２", SqlSpaceToNULL(v.投票立会人２)},
                New String() {"代理事由", SqlSpaceToNULL(v.代理事由)}, New String() {"代理補助者氏名１", SqlSpaceToNULL(v.代理補助者氏名１)},
                New String() {"代理補助者氏名２", SqlSpaceToNULL(v.代理補助者氏名２)}, New String() {"返票事由", SqlSpaceToNULL(v.返票事由)},
                New String() {"返票受付日", db.GetSqlDayValue(v.返票受付日)}, New String() {"返票受付場所", SqlSpaceToNULL(v.返票受付場所)},
                New String() {"返票受付処理日時", db.GetSqlDateTimeValue(v.返票受付処理日時)}, New String() {"返票受付処理端末", SqlSpaceToNULL(v.返票受付処理端末)},
                New String() {"拒否理由", SqlSpaceToNULL(v.拒否理由)}, New String() {"不在施設番号", SqlSpaceToNULL(v.不在施設番号)},
                New String() {"不在交付一括処理ID", SqlNumeric(v.不在交付一括処理ID)}, New String() {"不在受理一括処理ID", SqlNumeric(v.不在受理一括処理ID)},
                New String() {"不在返票一括処理ID", SqlNumeric(v.不在返票一括処理ID)}, New String() {"カウンタ", SqlNumeric(v.カウンタ)},
                New String() {"滞在地転送先郵便番号", SqlSpaceToNULL(v.滞在地転送先郵便番号)}, New String() {"滞在地転送先住所１", SqlSpaceToNULL(v.滞在地転送先住所１)},
                New String() {"滞在地転送先住所２", SqlSpaceToNULL(v.滞在地転送先住所２)}, New String() {"引続き証明持参者", SqlNumeric(v.引続き証明持参者)},
                New String() {"UpdateTime", db.GetServerNowSql()}, New String() {"UpdateUser", SqlString(AppGlobal.User.UserID)}}
            ' Column names are bracketed. Each value passes through GetUnicodeValue, so the six
            ' kanji columns get N'…' on SQL Server.
            strSql = "INSERT INTO [投票情報]([" & String.Join("],[", items.Select(Function(p) p(0))) & "])VALUES(" &
                     String.Join(",", items.Select(Function(p) GetUnicodeValue(p(0), p(1)))) & ")"
            ' The statement is recorded before it runs, so 実行SQL still holds it if execution
            ' throws.
            SQL追加(strSql)
            If blnSQL実行 Then SQL実行EX(objCmd, strSql)
            ' When the statement is only built, this returns False. For that reason batching
            ' callers cannot use the result as a success flag.
            Return blnSQL実行
        Catch ex As Exception
            ' The message names the person and the election so the failing row can be identified.
            mstrエラー内容 = "投票情報の登録でエラーが発生しました。（個人番号:" & str個人番号 & " 選挙ID:" & v.選挙ID.ToString & "）"
            発生例外 = New ExceptionDbUpdate(ex.Message, ex, strSql)
            Return False
        End Try
    End Function

    ''' <summary>選挙人の取消されていない投票情報の投票状態を、変更前(i) から 変更後(i) に書き換える</summary>
    Private Function 投票状態更新(ByVal dat執行日 As Date, ByVal str名簿区分 As String, ByVal str個人番号 As String, ByVal str異動事由コード As String,
                             ByVal objCmd As System.Data.Common.DbCommand, ByVal blnSQL実行 As Boolean,
                             ByVal enm変更前 As VoteStateKind(), ByVal enm変更後 As VoteStateKind()) As Integer
        Dim int事由 As Integer
        ' Only the integer code is compared. A 34 is skipped whatever its change kind, as are 14
        ' and 52. Such a code returns 0 with no SQL built, while a non-numeric code goes on to the
        ' updates.
        If AppGlobal.Format.TryParseInteger(str異動事由コード, int事由) AndAlso Array.IndexOf(資格回復異動事由, int事由) >= 0 Then Return 0
        Dim intResult As Integer = 0
        ' The before and after arrays are paired by index, so they must have the same length.
        For i As Integer = 0 To enm変更前.Length - 1
            ' The states are written as quoted integer text, matching how the 投票状態 column is
            ' compared.
            Dim strSql As String = "UPDATE [投票情報] SET [投票状態]=" & SqlString(CInt(enm変更後(i)).ToString) &
                                   ",[UpdateTime]=" & AppGlobal.DB.GetServerNowSql() & ",[UpdateUser]=" & SqlString(AppGlobal.User.UserID) &
                                   " WHERE [個人番号]=" & SqlNumeric(str個人番号) & " AND [名簿区分]=" & SqlString(str名簿区分) &
                                   " AND [執行日]=" & AppGlobal.DB.GetSqlDayValue(dat執行日) &
                                   " AND [投票状態]=" & SqlString(CInt(enm変更前(i)).ToString) & " AND [取消日時] IS NULL"
            SQL追加(strSql)
            If blnSQL実行 Then
                Try
                    ' The row counts of every statement are summed into the result.
                    intResult += SQL実行EX(objCmd, strSql)
                Catch ex As Exception
                    mstrエラー内容 = "不在投票情報の更新でエラーが発生しました。"
                    発生例外 = New ExceptionDbUpdate(mstrエラー内容, ex, strSql)
                    ' Unlike 投票情報追加, which returns False, a failure here throws the wrapped
                    ' exception to the caller. The caller's transaction then decides what happens.
                    Throw 発生例外
                End Try
            End If
        Next
        ' When blnSQL実行 is False the result is 0, even though the statements were built into
        ' 実行SQL.
        Return intResult
    End Function

    Private Sub SQL追加(ByVal strSql As String)
        ' The array grows by one and keeps its contents, and the new statement goes in the last
        ' slot.
        ReDim Preserve 実行SQL(実行SQL.Length)
        実行SQL(実行SQL.Length - 1) = strSql
    End Sub

End Class
