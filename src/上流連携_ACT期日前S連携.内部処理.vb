' Lets the user enter SQL Server connection settings, checks that the target database holds the
' expected tables, and loads its election master rows into an election-date combo. Clicking 接続
' runs 接続情報入力チェック first, which fills a connection structure from the form. It then sets the
' checking state and calls 接続実行, which builds mDbAct and runs DB定義確認, 選挙名マスタ取得 and 執行日コンボ設定 in
' that order. The form becomes 接続確認済み only when 接続実行 and 接続情報更新 both return True; otherwise it
' goes back to the edit state. Errors pass between steps as stエラー情報 values, and the first failure
' stops the chain. Option Compare Text makes every string = and Select Case comparison in the file
' case-insensitive.
Option Compare Text

Partial Public Class 上流連携_ACT期日前S連携
    Inherits 上流連携_Basis

#Region " 内部処理 -----------------------------------------------------------------------"

    ' ========================================================================
    ' 機能　：処理状態表示
    ' 　引数：String
    ' 引数説明：str処理状態_in(IN)　　：処理状態
    ' 　戻値：なし
    ' ========================================================================
    Private Sub 処理状態表示(ByVal str処理状態 As String)

        ' Refresh repaints the label straight away, so the new status shows even while the UI
        ' thread stays busy in a long run.
        lbl状態1.Text = str処理状態
        lbl状態1.Refresh()

    End Sub

    ' ========================================================================
    ' 機能　：進捗情報の表示
    ' 　引数：
    ' 引数説明：intカウント_in(in)：カウンターの値
    '　　　　：[int最大値_in=0](in)：カウンター最大値
    ' 　戻値：なし
    ' ========================================================================
    Private Sub 進捗表示(ByVal intカウント As Integer, Optional ByVal int最大値 As Integer = 0)

        ' A nonzero int最大値 resets the bar and sets its range; a zero int最大値 means the call only
        ' reports progress.
        With pgb処理1
            If int最大値 <> 0 Then
                'バーを初期化する
                .Value = 0
                .Maximum = int最大値
            Else
                '進捗(バー)を設定する
                If (.Maximum >= intカウント) Then
                    .Value = intカウント
                End If
            End If
        End With

        ' Pumps pending window messages so the label and bar redraw during a loop that does not
        ' return to the message loop.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Builds an SQL statement that empties the named table; the table name is concatenated exactly
    ''' as given.
    ''' </summary>
    Private Function SqlDeleteAll(ByVal strTable As String) As String

        Dim strSql As String = ""

        ' SQL Server gets TRUNCATE TABLE, which removes every row without deleting them one by
        ' one; other database kinds get a plain DELETE with no WHERE clause.
        If (AppGlobal.DB.Kind = DatabaseKind.SqlServer) Then
            strSql = "TRUNCATE TABLE " & strTable
        Else
            strSql = "DELETE FROM " & strTable
        End If

        Return strSql
    End Function


    ' ========================================================================
    ' 機能　：データテーブル項目値取得
    ' （IsDBNullを実施して値を取得、項目がNULLなら　""）
    ' 　引数：object
    ' 引数説明：objValue_in(in)：対象データテーブル項目値
    ' objEmpty_in(in): 空文字の場合に見たす値を指定 省略時はNothing
    ' 　戻値：string
    ' ========================================================================
    Private Function DbDataString(ByVal objValue As Object, _
            Optional ByVal objEmpty As String = Nothing) As String

        Dim str As String = Nothing

        ' DBNull gives Nothing, an empty value gives objEmpty, and any other value is
        ' right-trimmed. For example, "AB  " becomes "AB". A value made only of spaces is not ""
        ' before trimming, so it comes back as "" and not as objEmpty.
        If (IsDBNull(objValue) = False) Then
            If (objValue.ToString() <> "") Then
                str = RTrim(Convert.ToString(objValue))
            Else
                str = objEmpty
            End If
        End If

        Return str

    End Function

    ' ========================================================================
    ' 機能　：データテーブル項目値取得
    ' （IsDBNullを実施して値を取得、項目がNULLならMinValue)
    ' 　引数：object
    ' 引数説明：objValue_in(in)：対象データテーブル項目値
    '　戻値：DateTime
    ' ========================================================================
    Private Function DbDataDate(ByVal objValue As Object) As DateTime

        ' DateTime.MinValue marks a NULL column, so callers must compare with MinValue to tell
        ' NULL apart from a real date.
        Dim dat As DateTime = DateTime.MinValue

        If (IsDBNull(objValue) = False) Then
            dat = Convert.ToDateTime(objValue)
        End If

        Return dat

    End Function

    ' ========================================================================
    ' 機能　：データテーブル項目値取得
    ' （IsDBNullを実施して値を取得、項目がNULLならMinValue）
    ' 　引数：object
    ' 引数説明：objValue_in(in)：対象データテーブル項目値
    '　戻値：Int32
    ' ========================================================================
    Private Function DbDataInt32(ByVal objValue As Object) As Int32

        ' Int32.MinValue stands for NULL, which keeps a stored 0 distinct from a missing value.
        Dim int As Int32 = Int32.MinValue

        If (IsDBNull(objValue) = False) Then
            int = Convert.ToInt32(objValue)
        End If

        Return int

    End Function

    ' ========================================================================
    ' 機能　：データテーブル項目値取得
    ' （IsDBNullを実施して値を取得、項目がNULLならFALSE）
    ' 　引数：object
    ' 引数説明：objValue_in(in)：対象データテーブル項目値
    '　戻値：boolean
    ' ========================================================================
    Private Function DbDataBoolean(ByVal objValue As Object) As Boolean

        ' NULL and a stored false both come back as False and cannot be told apart.
        Dim bln As Boolean = False

        If (IsDBNull(objValue) = False) Then
            bln = Convert.ToBoolean(objValue)
        End If

        Return bln

    End Function

    ' ========================================================================
    ' 機能　：サーバーマスタからの情報取得
    ' 　引数：なし
    ' 引数説明：なし
    ' 　戻値：関数結果　　：Function型　stE(ErrorInfo型)
    '       ：empty_errorInfo or エラー情報
    ' ========================================================================
    Private Function Serverマスタ取得() As 上流連携_ACT期日前S連携.stエラー情報

        Dim stE As 上流連携_ACT期日前S連携.stエラー情報 : stE = New 上流連携_ACT期日前S連携.stエラー情報

        ' The type master is read first, and the conversion master is read only if that read
        ' succeeded, so the caller receives the first error that occurs.
        stE = 選挙種別マスタ取得()

        If (stE.Isエラー = False) Then
            stE = 変換マスタ取得()
        End If

        Return stE

    End Function

    ' ========================================================================
    ' 機能　：サーバー情報取得(選挙種別マスタ)
    ' 　引数：なし
    ' 引数説明：なし
    ' 　戻値：関数結果　　：Function型　stE(ErrorInfo型)
    '       ：empty_errorInfo or エラー情報
    ' ========================================================================
    Private Function 選挙種別マスタ取得() As 上流連携_ACT期日前S連携.stエラー情報

        Dim st選挙 As st選挙種別情報
        Dim stE As 上流連携_ACT期日前S連携.stエラー情報 : stE = New 上流連携_ACT期日前S連携.stエラー情報
        Dim strSql As String = ""

        ' The column aliases give the Japanese names that the loop below reads back through
        ' dr.Item.
        strSql = strSql & "SELECT"

        strSql = strSql & " c_key AS [選挙種別]"
        strSql = strSql & ",c_data AS [名称]"
        strSql = strSql & ",c_wk AS [選挙区分]"
        strSql = strSql & ",c_swk AS [名簿区分]"
        strSql = strSql & ",c_ad AS [短縮名]"
        strSql = strSql & ",c_seki AS [略称]"
        strSql = strSql & ",c_ad1 AS [公示日逆算]"

        strSql = strSql & "FROM 選挙種別マスタ"

        Dim dt As DataTable = Nothing
        Dim dr As DataRow
        Dim ex As Exception


        Try
            ' The query runs against the application's own AppGlobal.DB connection, not against
            ' the user-specified mDbAct.
            dt = AppGlobal.DB.GetDataTable(strSql)

            ' Rows are appended to mlst選挙種別情報 and the list is not cleared here, so each call adds
            ' to whatever the list already holds.
            For Each dr In dt.Rows

                st選挙.選挙種別 = GetString(dr.Item("選挙種別"))
                st選挙.選挙名称 = GetString(dr.Item("名称"))
                st選挙.選挙短縮名 = GetString(dr.Item("短縮名"))
                st選挙.選挙略称 = GetString(dr.Item("略称"))
                ' A NULL or negative back-count is replaced with the default for the election
                ' type; see 公示日逆算値.
                st選挙.公示日逆算値 = 公示日逆算値(st選挙.選挙種別, dr.Item("公示日逆算"))

                st選挙.名簿区分 = GetString(dr.Item("名簿区分"))

                mlst選挙種別情報.Add(st選挙)
            Next

        Catch ex
            ' If an exception occurs part-way through the rows, the rows already added stay in
            ' mlst選挙種別情報.
            stE.Isエラー = True
            stE.strメッセージ = "サーバー側選挙種別マスタの取得でエラーが発生しました。"
            stE.strエラーSql = strSql                   ' 2009/11/18
            stE.objException = ex
        End Try

        ' The table is disposed on both the success path and the error path.
        If (dt Is Nothing = False) Then
            dt.Dispose() : dt = Nothing
        End If

        Return stE

    End Function

    ' ========================================================================
    ' 機能　：公示日逆算値取得
    ' 　引数：str選挙種別、obj公示日逆算値：投票所の点検日を求めるのに必要
    ' 　戻値：int　:逆算値を返す。
    ' 処理　：種別マスタの逆算値を求める。DB値がNULLまたは負数の場合、
    '       ：初期設定から取る
    ' ========================================================================
    Private Function 公示日逆算値(ByVal str選挙種別 As String, _
                               ByVal obj公示日逆算値 As Object) As Integer

        ' NULL is read as Integer.MinValue, which is negative, so NULL falls into the same default
        ' branch as a negative value.
        Dim int日付の前後値 As Integer = Integer.MinValue
        Dim int逆算日 As Integer = Integer.MinValue
        'DBのNull文字対応で処理
        int逆算日 = GetInteger(obj公示日逆算値, int日付の前後値)

        ' Zero is kept as a valid back-count, and only values below zero are replaced. For
        ' example, NULL becomes MinValue, and since that is < 0 the result is
        ' GetDefaultNoticeBackCalc(CInt(type)).
        If (int逆算日 < 0) Then 'DBの値が負数なら取り込み可能値ではない
            ' CInt throws if the type code is not numeric; the Try block in 選挙種別マスタ取得 catches that
            ' and reports it as a master-read error.
            int逆算日 = ElectionInformation.GetDefaultNoticeBackCalc(CInt(str選挙種別))
        End If

        Return int逆算日

    End Function

    ' ========================================================================
    ' 機能　：選挙種別情報取得
    ' 引数説明：str選挙種別(In)：選挙種別
    ' 　戻値：関数結果　　：Function型　st選挙種別情報
    ' ========================================================================
    Private Function 選挙種別情報取得(ByVal str選挙種別 As String) As st選挙種別情報

        Dim st選挙 As New st選挙種別情報

        ' Linear search that returns the first entry whose type matches, compared
        ' case-insensitively under Option Compare Text. The For Each overwrites the initial New
        ' value.
        For Each st選挙 In mlst選挙種別情報
            If (st選挙.選挙種別 = str選挙種別) Then
                Return st選挙
            End If

        Next

        ' When nothing matches, the result is an empty structure rather than an error, so callers
        ' get default field values.
        Return New st選挙種別情報
    End Function

    Private Sub ログ表示(ByVal strパス_ログ As String)

        Try
            ' Process.Start on a file path opens it with the shell's associated program; any
            ' failure is shown in an error box instead of being thrown to the caller.
            System.Diagnostics.Process.Start(strパス_ログ)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "ログの表示でエラーが発生しました。", ex)
        End Try

    End Sub

    ' ========================================================================
    ' 機能　：DB定義確認
    '       ：指定されたデータベースが想定しているデータベースか確認する
    ' 　引数：なし
    ' 引数説明：なし
    ' 　戻値：関数結果　　：Function型　stErr(エラー情報)
    '       ：empty_errorInfo or エラー情報
    ' ========================================================================
    Private Function DB定義確認() As 上流連携_ACT期日前S連携.stエラー情報


        Dim intCnt As Integer

        Dim dtTable As DataTable = Nothing
        Dim dr As DataRow
        Dim i As Int32

        Dim strTable As String
        Dim strProc As String
        Dim dbCon As System.Data.Common.DbConnection

        Dim stE As 上流連携_ACT期日前S連携.stエラー情報 : stE = New 上流連携_ACT期日前S連携.stエラー情報

        ' intCnt counts the required table names found. There are 4 fixed names plus sensen01 to
        ' sensen10, which makes 14.
        intCnt = 0

        ' strProc holds the name of the current step, so the catch message can say which step
        ' failed.
        strProc = ""

        Try

            strProc = "指定されたＤＢへの接続"
            ' The connection is opened only for the schema check; it is closed again below
            ' whatever the outcome.
            mDbAct.OpenConnection(False)
            dbCon = mDbAct.GetConnection()

            strProc = "指定されたＤＢ内の連携対象テーブル存在確認"
            dtTable = dbCon.GetSchema("Tables")
            For i = 0 To dtTable.Rows.Count - 1
                dr = dtTable.Rows(i)
                ' The table name is lower-cased before the Select Case, so the stored case of the
                ' name does not matter.
                strTable = dtTable.Rows(i)("TABLE_NAME").ToString.ToLower
                Select Case strTable
                    Case "senmas", "tormedex", "sendai", "senbak"
                        intCnt = intCnt + 1
                    Case "sensen01", "sensen02", "sensen03", "sensen04", "sensen05", _
                         "sensen06", "sensen07", "sensen08", "sensen09", "sensen10"
                        intCnt = intCnt + 1
                End Select

                ' The scan stops early once the count reaches 14.
                If (intCnt = 14) Then
                    Exit For
                End If

            Next

            If (intCnt <> 14) Then
                stE.Isエラー = True
                stE.strメッセージ = "指定されたＤＢには選挙情報マスタ等がありません。"
                stE.strメッセージ = stE.strメッセージ & vbCrLf & "取り込み対象のＤＢとは異なるようです。"
            End If

        Catch ex As Exception

            stE.Isエラー = True
            stE.strメッセージ = strProc + "でエラーが発生しました。"
            stE.objException = ex

        End Try

        Try
            ' A close failure is swallowed so that it cannot replace the result of the check.
            If (mDbAct.IsOpened = True) Then mDbAct.CloseConnection(False)
        Catch ex2 As Exception
        End Try

        If (dtTable Is Nothing = False) Then
            dtTable.Dispose() : dtTable = Nothing
        End If

        Return stE

    End Function

    ' ========================================================================
    ' 機能　：選挙名マスタ取得
    ' 　引数：なし
    ' 引数説明：なし
    ' 　戻値：関数結果　　：Function型　stE(ErrorInfo型)
    '       ：empty_errorInfo or エラー情報
    ' ========================================================================
    Private Function 選挙名マスタ取得(ByVal strMDBPath As String) As 上流連携_ACT期日前S連携.stエラー情報

        Dim dbread As CDbRead

        Dim chk選挙区分 As Boolean = False
        Dim chk執行日 As Boolean = False
        Dim chk基準日 As Boolean = False
        Dim chk選挙種別 As Boolean = False

        Dim st選挙名 As stM_選挙名
        Dim strSql As String = ""
        Dim stE As 上流連携_ACT期日前S連携.stエラー情報 : stE = New 上流連携_ACT期日前S連携.stエラー情報

        Dim reader As System.Data.Common.DbDataReader = Nothing

        'mlstM_選挙名初期化
        mlstM_選挙名.Clear()

        dbread = New CDbRead(mDbAct)

        Try

            ' senmas is left-joined to senopt on m_hd and m_sday. Rows with a non-empty m_delf are
            ' skipped, and rows come back ordered by m_sday and then m_id, which 執行日コンボ設定 relies
            ' on.
            strSql = "SELECT m.*, o_key, o_mei"
            strSql = strSql & " FROM senmas as m"
            strSql = strSql & " LEFT JOIN senopt"
            strSql = strSql & " ON m_hd = o_hd"
            strSql = strSql & " AND m_sday = o_sday"
            strSql = strSql & " WHERE IsNULL(m_delf, '') = ''"
            strSql = strSql & " ORDER BY m_sday, m_id"

            Dim sb As New System.Text.StringBuilder

            reader = dbread.DbReadStart(strSql)
            ' Problems in a row only set a flag and reading carries on; the flags are judged
            ' together after the loop.
            While reader.Read

                Dim strbuf執行日 As String = ""
                Dim strbuf選挙種別 As String = ""
                Dim strbuf基準日 As String = ""
                st選挙名 = New stM_選挙名

                st選挙名.選挙コード = GetInteger(reader("m_id"))

                strbuf選挙種別 = GetString(reader("m_sno"))

                ' TryGetValue writes the mapped type into st選挙名.選挙種別. If the key is missing,
                ' 選挙種別情報 stays empty and chk選挙種別 records the problem.
                If (mdic選挙種別_選挙種別.TryGetValue(strbuf選挙種別, st選挙名.選挙種別) = False) Then
                    chk選挙種別 = True
                Else
                    st選挙名.選挙種別情報 = 選挙種別情報取得(st選挙名.選挙種別)
                End If

                strbuf執行日 = GetString(reader("m_sday"))
                ' The base date is parsed only when the execution date parsed, so a bad execution
                ' date hides a bad base date in the same row.
                If (数値形式日付to日付(strbuf執行日, st選挙名.投票日) = False) Then
                    chk執行日 = True
                Else
                    strbuf基準日 = GetString(reader("m_stan"))
                    If (数値形式日付to日付(strbuf基準日, st選挙名.基準日) = False) Then
                        chk基準日 = True
                    End If
                End If
                st選挙名.選挙正式名称 = GetString(reader("m_long"))
                st選挙名.選挙名 = GetString(reader("m_senna"))
                st選挙名.選挙略名 = GetString(reader("m_tan"))
                ' strbuf執行日 is reused as a scratch buffer for three integer columns; the
                ' TryParseInteger results are not checked.
                strbuf執行日 = GetString(reader("m_skikan"))
                AppGlobal.Format.TryParseInteger(strbuf執行日, st選挙名.期日前投票期間)
                strbuf執行日 = GetString(reader("m_zkmae"))
                AppGlobal.Format.TryParseInteger(strbuf執行日, st選挙名.在外投票可能日)
                strbuf執行日 = GetString(reader("m_kmae"))
                AppGlobal.Format.TryParseInteger(strbuf執行日, st選挙名.交付可能日)
                ' A NULL m_20 gives 20. A senmas row with no matching senopt row gives NULL join
                ' columns, so 執行日ID becomes 0.
                st選挙名.投票可能年齢 = GetInteger(reader("m_20"), 20)
                st選挙名.執行日ID = GetInteger(reader("o_key"), 0)
                st選挙名.執行日ID名 = GetString(reader("o_mei"))

                mlstM_選挙名.Add(st選挙名)
            End While

        Catch ex As Exception

            stE.Isエラー = True
            stE.strメッセージ = "指定されたＤＢからの選挙情報マスタ(senmas)の読み込みでエラーが発生しました。"
            stE.objException = ex
            stE.strエラーSql = strSql

        Finally

            ' Finally closes the reader and ends the read session even when reading threw.
            If (reader Is Nothing = False) Then
                reader.Close()
            End If

            dbread.DbReadEnd()
        End Try

        ' The post-read checks run in a fixed priority order: no rows, then unknown type, then bad
        ' execution date, then bad base date. Only the first one that applies is reported.
        If (stE.Isエラー = False) Then
            If (mlstM_選挙名.Count <= 0) Then
                stE.Isエラー = True
                stE.strメッセージ = "指定されたＤＢには選挙情報マスタ(senmas)が登録されていません。"
            ElseIf (chk選挙種別 = True) Then
                stE.Isエラー = True
                stE.strメッセージ = "指定されたＤＢには、選挙種別変換マスタに未登録の選挙種別の選挙が登録されています。"
            ElseIf (chk執行日 = True) Then
                stE.Isエラー = True
                stE.strメッセージ = "指定されたＤＢには、執行日が未登録の選挙が登録されています。"
            ElseIf (chk基準日 = True) Then
                stE.Isエラー = True
                stE.strメッセージ = "指定されたＤＢには、基準日が未登録の選挙が登録されています。"
            End If
        End If
        Return stE

    End Function

    ' ========================================================================
    ' 機能　：日付変換   数値形式文字列→Date
    ' 　引数：数値形式文字列
    ' 引数説明：str日付　:in
    '         ：dat日付　:out
    ' 　戻値：Boolean
    ' ========================================================================
    Private Function 数値形式日付to日付(ByVal str日付 As String, _
            ByRef dat日付 As DateTime _
            ) As Boolean

        Dim str年月日 As String

        ' The numeric-form string goes through IntDateSprit and then TryParseDate; the result is
        ' False when the text cannot be parsed, and dat日付 is set by TryParseDate.
        str年月日 = AppGlobal.Format.IntDateSprit(str日付)

        Return AppGlobal.Format.TryParseDate(str年月日, dat日付)

    End Function

    ' ========================================================================
    ' 機能　：日時変換   数値形式文字列→Date
    ' 　引数：数値形式文字列
    ' 引数説明：str日付　:in
    '         ：dat日付　:out
    ' 　戻値：Boolean
    ' ========================================================================
    Private Function 数値形式日時to日時(ByVal str日付 As String _
            , ByRef dat日付 As DateTime _
            ) As Boolean

        With AppGlobal.Format
            Dim str年月日 As String
            Dim st年月日 As String
            Dim str時分秒 As String
            Dim st時分秒 As String
            Dim str区切文字 As String
            Dim i As Integer
            ' The first eight characters are the date part; anything after them is a time part
            ' made of two-digit pairs.
            str年月日 = Strings.Left(str日付, 8)
            st年月日 = .IntDateSprit(str年月日)

            str時分秒 = ""
            If (str日付.Length >= 9) Then
                str時分秒 = str日付.Substring(8, str日付.Length - 8)
            End If

            st時分秒 = ""
            str区切文字 = " "
            ' The first pair is prefixed with a space and later pairs with the culture's
            ' TimeSeparator. For example, "093015" becomes " 09:30:15" when the separator is ":".
            ' The time part must have an even length, because Substring(i, 2) throws on a final
            ' single character.
            For i = 0 To str時分秒.Length - 1 Step 2
                st時分秒 = st時分秒 & str区切文字 & str時分秒.Substring(i, 2)
                str区切文字 = AppGlobal.Format.FormatGG.TimeSeparator
            Next

            Return AppGlobal.Format.TryParseDate(st年月日 & st時分秒, dat日付)

        End With

    End Function

    ' ========================================================================
    ' 機能　：処理件数表示
    ' 　引数：ByRef Label Label
    ' 引数説明：objLbl_in(in) ：ラベル
    ' 引数説明：int件数_in(in)：件数
    ' 　戻値：なし
    ' ========================================================================
    Private Sub 処理件数表示(ByRef lbl As System.Windows.Forms.Label, ByVal int件数 As Integer)

        ' Adds thousands separators, so 1234567 shows as "1,234,567" and 0 shows as "0".
        lbl.Text = int件数.ToString("#,##0")

    End Sub

    ' ========================================================================
    ' 機能　：執行日コンボに値を設定
    ' 引数説明：cboObj_in(in) ：コンボボックスオブジェクト
    ' 　戻値：なし
    ' ========================================================================
    Private Sub 執行日コンボ設定(ByRef cboObj As ControlBasisCombobox)

        Dim cmb As New Cコンボアイテム
        Dim dat選挙執行日 As DateTime
        Dim st選挙 As stM_選挙名
        Dim str表示データ As String
        Dim str名簿区分名 As String

        For Each st選挙 In mlstM_選挙名
            'コンボボックス用データ取得
            '選挙執行日取得
            dat選挙執行日 = st選挙.投票日

            '名簿区分名取得
            str名簿区分名 = ""
            ' TryGetValue sets str名簿区分名 to Nothing when the key is missing; the concatenation
            ' below treats that as "", so the item text ends with blanks.
            mdic名簿区分.TryGetValue(st選挙.選挙種別情報.名簿区分, str名簿区分名)
            '表示データ作成
            str表示データ = 執行日コンボ表示データ編集(dat選挙執行日, _
                str名簿区分名)
            'コンボボックスに設定
            cmb.アイテム追加(str表示データ, _
                                st選挙.選挙種別情報.名簿区分, False)
        Next

        With cboObj
            ' DataSource is cleared before Items.Clear, because a bound ComboBox does not allow
            ' its Items collection to be changed.
            .DataSource = Nothing
            .Items.Clear()
            If (mlstM_選挙名.Count >= 1) Then
                cmb.コンボ設定(cboObj)
                .SelectedIndex = -1
                If (.Items.Count >= 1) Then
                    ' The last item is selected. Rows were read in m_sday order, so this is the
                    ' latest election date.
                    .SelectedIndex = .Items.Count - 1
                End If
            End If
        End With

    End Sub

    ' ========================================================================
    ' 機能　：執行日データ編集(コンボボックスの表示データ(執行日)を編集）
    ' 　引数：DateTime　選挙執行日
    ' 引数説明：dat執行日_in(in)：選挙執行日
    ' 　戻値：String　　　：名簿区分名を含む執行日
    ' ========================================================================
    Private Function 執行日コンボ表示データ編集(ByVal dat執行日 As DateTime, _
      ByVal str名簿区分名 As String) As String

        ' The five-space pad sits between the Japanese date and the category name; 執行日コンボ表示データ取得
        ' reads the date back from the first 13 characters.
        Return AppGlobal.Format.ToJP(dat執行日) & "     " & str名簿区分名

    End Function

    ' ========================================================================
    ' 機能　：執行日、名簿区分取得(執行日、名簿区分取得　コンボボックス表示データから）
    ' 　　　：執行日コンボ表示データ編集（）の逆
    ' 引数説明：dat執行日_out(out)  ：選挙執行日
    '         ：str名簿区分_out(out) ：名簿区分
    ' 　戻値：なし
    ' ========================================================================
    Private Sub 執行日コンボ表示データ取得(ByRef dat執行日 As DateTime, ByRef str名簿区分 As String)

        str名簿区分 = Convert.ToString(cmb執行日.SelectedValue)
        ' This reverses 執行日コンボ表示データ編集. Substring(0, 13) throws if the combo text is shorter than
        ' 13 characters, and it assumes the date text fits inside those characters.
        dat執行日 = AppGlobal.Format.ParseDate(cmb執行日.Text.Substring(0, 13).Trim)

    End Sub


    ' ========================================================================
    ' 機能　：取り込み状態設定
    ' 　引数：なし
    ' 引数説明：なし
    ' 　戻値：なし
    ' ========================================================================
    Private Sub 取り込み状態設定()

        cmb執行日.Focus()

    End Sub

    ' ========================================================================
    ' 機能　：画面状態設定
    ' 　引数：上流連携_ACT期日前S連携.enm画面状態　画面状態値
    ' 引数説明：w画面状態　:　画面状態
    ' 　戻値：なし
    ' ========================================================================
    Private Sub 画面状態設定(ByVal w画面状態 As 上流連携_ACT期日前S連携.enm画面状態)


        ' Sets which controls are enabled for each of the three screen states. A value not listed
        ' here leaves the controls as they are.
        Select Case w画面状態
            Case 上流連携_ACT期日前S連携.enm画面状態.接続情報変更
                '編集状態
                GrpSql.Enabled = True
                cmd接続.Enabled = True

                cmd変更.Enabled = False
                GroupBox1.Enabled = False

                cmd取込.Enabled = False
                cmdログ.Enabled = False
                cmd戻る.Enabled = True

                TxtSqlServer.Focus()

            Case 上流連携_ACT期日前S連携.enm画面状態.接続確認中
                '接続確認中
                GrpSql.Enabled = False
                cmd接続.Enabled = False

                cmd変更.Enabled = False
                GroupBox1.Enabled = False

                cmd取込.Enabled = False
                cmdログ.Enabled = False
                cmd戻る.Enabled = False

            Case 上流連携_ACT期日前S連携.enm画面状態.接続確認済み
                '確認済み
                GrpSql.Enabled = False
                cmd接続.Enabled = False

                cmd変更.Enabled = True
                GroupBox1.Enabled = True

                cmd取込.Enabled = True
                cmdログ.Enabled = True
                cmd戻る.Enabled = True

        End Select

    End Sub

#End Region

#Region " イベント処理 -----------------------------------------------------------------------"


    Private Sub cmd変更_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd変更.Click

        '画面状態設定(入力状態)
        画面状態設定(enm画面状態.接続情報変更)

    End Sub
    ' ========================================================================
    ' 機能　：接続情報の接続ボタンから呼び出される
    ' 　引数：System.Object
    '     ：
    ' 引数説明：sender
    '     ：e
    ' 　戻値：なし
    ' ========================================================================
    Private Sub cmd接続_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles cmd接続.Click

        Dim w_接続情報 As 上流連携_ACT期日前S連携.st接続情報 : w_接続情報 = New 上流連携_ACT期日前S連携.st接続情報
        Dim w_validメッセージ As String
        Dim w_変更あり As Boolean
        ' The check fills w_接続情報 by reference from the form; when it returns a message, the
        ' handler stops before changing the screen state.
        w_validメッセージ = 接続情報入力チェック(w_接続情報)
        w_変更あり = False

        If (w_validメッセージ <> "") Then
            ShowErrorBox(AppGlobal.User, w_validメッセージ)
            Return
        End If

        '画面状態設定(接続確認中)
        画面状態設定(enm画面状態.接続確認中)

        ' AndAlso means the settings are updated only after a successful connection.
        If (接続実行(w_接続情報) = True _
                AndAlso 接続情報更新(w_接続情報) = True _
                ) Then
            ' Clearing mFlagEdit means closing the form after a successful save no longer asks to
            ' discard changes.
            mFlagEdit = False

            取り込み状態設定()
            w_変更あり = True
        End If

        If (w_変更あり = True) Then
            '画面状態設定(接続確認済み)
            画面状態設定(enm画面状態.接続確認済み)
        Else
            '画面状態設定(変更前状態で再表示)
            画面状態設定(enm画面状態.接続情報変更)
        End If

    End Sub

    ' ========================================================================
    ' 機能　：接続実行
    ' 　引数：なし
    ' 引数説明：なし
    ' 　戻値：関数結果　　：Function型　　Boolean
    ' ========================================================================
    Private Function 接続実行(ByVal w接続情報 As 上流連携_ACT期日前S連携.st接続情報) As Boolean

        Dim flag接続成功 As Boolean : flag接続成功 = False

        Me.Cursor = Cursors.WaitCursor

        Try

            'データベースオープン
            mDbAct = New Database
            mDbAct.CreatConnectionSpecifiedSettings( _
                    DatabaseKind.SqlServer, w接続情報.SqlServer, w接続情報.Port, w接続情報.SqlCatalog _
                    , w接続情報.SqlLoginWindows, w接続情報.SqlUserID, w接続情報.SqlPassword)

            Dim stErr As 上流連携_ACT期日前S連携.stエラー情報

            'テーブルスキーマを比較し、想定しているテーブルがデータベースにあるのか確認する
            stErr = DB定義確認()
            Dim strメッセージ As String = ""
            If (stErr.Isエラー = False) Then
                '選挙名マスタ取得
                stErr = 選挙名マスタ取得("")
            End If

            ' On a check failure the combo is emptied, so it never shows dates from an earlier
            ' database, and Exit Try skips the combo fill and the success flag.
            If (stErr.Isエラー = True) Then

                With cmb執行日
                    .DataSource = Nothing
                    .Items.Clear()
                End With
                エラーメッセージ表示(stErr)
                Exit Try
            End If

            執行日コンボ設定(cmb執行日)

            flag接続成功 = True

        Catch ex As Exception

            ' The cursor is reset before the error box so the dialog does not appear under a wait
            ' cursor; it is reset again below for the other paths.
            Me.Cursor = Cursors.Default
            ShowErrorBox(AppGlobal.User, "指定されたＤＢへの接続でエラーが発生しました。", ex)

        End Try

        Me.Cursor = Cursors.Default

        Return (flag接続成功)

    End Function

    ' ========================================================================
    ' 機能　：エラーメッセージ表示
    ' 　引数：stエラー情報　　：エラー情報
    ' 引数説明：objエラー情報_in(in)：エラー情報
    ' 　戻値：なし
    ' ========================================================================
    Private Sub エラーメッセージ表示(ByVal objエラー情報 As 上流連携_ACT期日前S連携.stエラー情報)

        Me.Cursor = Cursors.Default

        ' The error box receives the message together with the exception and the failing SQL
        ' carried in the error structure.
        ShowErrorBox(AppGlobal.User, objエラー情報.strメッセージ, objエラー情報.objException, objエラー情報.strエラーSql)
        Return

    End Sub

#End Region

#Region "クリア処理 ----------------------------------------------------------------"
    ''' <summary>
    ''' Neither login radio is left checked, so 接続情報入力チェック will ask for a login method until the
    ''' user picks one.
    ''' </summary>
    Private Sub 接続情報クリア()

        TxtSqlServer.Text = ""
        ChkSqlPort.Checked = False
        TxtSqlPort.Text = ""
        TxtSqlCatalog.Text = ""
        RdoSqlLoginWindows.Checked = False
        RdoSqlLoginServer.Checked = False
        TxtSqlUserID.Text = ""
        TxtSqlPassword.Text = ""
    End Sub

#End Region

#Region "セット処理 ----------------------------------------------------------------"
    Private Sub 接続情報表示(ByRef obj接続情報 As 上流連携_ACT期日前S連携.st接続情報)

        TxtSqlServer.Text = obj接続情報.SqlServer

        ' A Port of -1 or any negative number means "no port": the checkbox is cleared and the
        ' text box left blank, matching the -1 that 接続情報入力チェック stores.
        ChkSqlPort.Checked = obj接続情報.Port >= 0
        If (obj接続情報.Port >= 0) Then
            TxtSqlPort.Text = obj接続情報.Port.ToString
        Else
            TxtSqlPort.Text = ""
        End If

        TxtSqlCatalog.Text = obj接続情報.SqlCatalog
        RdoSqlLoginWindows.Checked = obj接続情報.SqlLoginWindows
        RdoSqlLoginServer.Checked = Not obj接続情報.SqlLoginWindows
        TxtSqlUserID.Text = obj接続情報.SqlUserID
        TxtSqlPassword.Text = obj接続情報.SqlPassword

    End Sub

#End Region

#Region "チェック処理 ----------------------------------------------------------------"
    ''' <summary>
    ''' Checks run in order — server, port, catalog, login — and stop at the first failure. The
    ''' result is "" when everything is valid; fields are copied into obj接続情報 as each check passes.
    ''' </summary>
    Private Function 接続情報入力チェック(ByRef obj接続情報 As 上流連携_ACT期日前S連携.st接続情報) As String

        Dim ctl As Control : ctl = Nothing
        Dim str As String : str = ""

        obj接続情報.SqlServer = TxtSqlServer.Text.Trim
        If (obj接続情報.SqlServer.Length < 1) Then
            ctl = TxtSqlServer
            str = LblSqlServer.Text & "を指定してください。"
        End If

        If (str = "") Then

            Dim strポート As String = TxtSqlPort.Text.Trim()

            'ポート番号指定の有無をチェック
            If (ChkSqlPort.Checked = True) Then
                'ポート番号指定あり
                If (strポート.Length < 1) Then
                    'ポート番号空白を許さない
                    ctl = TxtSqlPort
                    str = "ポート番号を指定してください。"
                ElseIf (Integer.TryParse(strポート, obj接続情報.Port) = False) Then
                    ctl = TxtSqlPort
                    str = "ポート番号には数字を入力してください。"
                ElseIf (obj接続情報.Port < 0 Or obj接続情報.Port > PORT_NUMBER_MAX) Then
                    ctl = TxtSqlPort
                    str = "ポート番号には " & (0).ToString() & " ～ " & PORT_NUMBER_MAX.ToString() & " の数値を入力してください。"
                End If
            Else
                ' With the port box unchecked, -1 is stored as the marker for no explicit port.
                obj接続情報.Port = -1
            End If
        End If

        If (str = "") Then
            obj接続情報.SqlCatalog = TxtSqlCatalog.Text.Trim
            If (obj接続情報.SqlCatalog.Length < 1) Then
                ctl = TxtSqlCatalog
                str = LblSqlCatalog.Text & "を指定してください。"
            End If
        End If

        If (str = "") Then
            obj接続情報.SqlUserID = TxtSqlUserID.Text.Trim
            ' A server login needs a user ID. A Windows login sets SqlLoginWindows, which
            ' otherwise keeps the value already in the structure.
            If (RdoSqlLoginServer.Checked = True) Then
                If (obj接続情報.SqlUserID.Length < 1) Then
                    str = LblSqlUserID.Text & "を指定してください。"
                    ctl = TxtSqlUserID
                End If
            ElseIf (RdoSqlLoginWindows.Checked = True) Then
                obj接続情報.SqlLoginWindows = True
            Else
                str = LblSqlLogin.Text & "を指定してください。"
                ctl = RdoSqlLoginWindows
            End If
            ' The password is trimmed and stored for both login methods.
            obj接続情報.SqlPassword = TxtSqlPassword.Text.Trim
        End If

        If (str <> "") Then
            ' Focus moves to the control that failed the check, so the user can correct it
            ' straight away.
            If (IsNothing(ctl) = False) Then
                ctl.Focus()
            End If
        End If

        Return str

    End Function
#End Region

    Private Sub ChkSqlPort_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkSqlPort.CheckedChanged

        ' The port text box can be edited only while the port checkbox is ticked.
        If (ChkSqlPort.Checked = True) Then
            TxtSqlPort.Enabled = True
        Else
            TxtSqlPort.Enabled = False
        End If

        ' Any change of the checkbox, including one made by 接続情報表示 when it sets Checked in code,
        ' marks the settings as edited.
        mFlagEdit = True

    End Sub

    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Answering no to the discard question cancels the close; mFlagEdit is cleared only after
        ' a successful connect and update.
        If (mFlagEdit = True) Then
            Dim str As String = "変更した接続情報は保存されていません。↓設定を終了し変更を破棄しますか？"
            If (Me.ShowQuestionBox(Me, str, False) = False) Then
                e.Cancel = True
                Return
            End If
        End If

    End Sub

End Class
