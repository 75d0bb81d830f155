' Copies master tables and early-voting records from a source database (the tormedex table and the
' per-election sensenNN tables) into the server database. M_各種マスタ取り込み runs a fixed chain of master
' imports, including M_sencom取り込み_施設情報, and each later step runs only if the earlier ones returned
' no error. T_投票取り込み deletes every server vote row. It then reads each election's table, turns
' each row into a record with 投票情報登録データ設定 and registers it through C投票情報管理. Conversion problems
' are logged and counted as logical errors, but they do not stop a row from being registered.
' Option Compare Text makes the string comparisons below case-insensitive.
Option Compare Text

Partial Public Class 上流連携_ACT期日前S連携
    Inherits 上流連携_Basis

#Region "定数"
    '***** tormedex ID *****

#End Region

#Region "変数"

#End Region

    ''' <summary>
    ''' Imports facility rows from tormedex into the server's sencom store under mstrTormedexID_施設.
    ''' The facility-code digit count is written first, then the server rows are deleted and
    ''' re-inserted row by row. A failure of one row counts as a registration error and the loop
    ''' goes on. Only failures outside the per-row Try end the import, and they are reported through
    ''' the returned Isエラー.
    ''' </summary>
    Private Function M_sencom取り込み_施設情報(ByRef obj処理件数 As st処理件数, ByRef ActDB As CDbRead, ByRef sb論理エラー As System.Text.StringBuilder) As stエラー情報
        Dim ddrMdb As System.Data.Common.DbDataReader
        Dim intRet As Integer
        Dim objエラー情報 As stエラー情報 = Nothing
        Dim sbヘッダ As New System.Text.StringBuilder
        Dim sb登録エラー As New System.Text.StringBuilder
        Dim strSql, str処理, str処理名 As String

        str処理 = ""
        ddrMdb = Nothing
        strSql = ""
        str処理名 = "施設情報"

        obj処理件数.クリア()
        取り込み開始時処理(str処理名, False)

        str処理 = "施設情報→施設情報の取り込み"
        処理状態表示(str処理)

        Dim str施設コード桁数 As String = Nothing
        Try
            Dim objTormedex As stTormedex

            str処理 = "指定されたＤＢからの施設コード桁数情報の読み込み"
            ' The digit-count setting is a single control row. If it is missing, str施設コード桁数 stays
            ' Nothing and that is what gets written to c_ad.
            strSql = "SELECT * FROM tormedex"
            strSql &= " WHERE c_hd = '00' AND c_id = '20' AND c_key = '08'"
            ddrMdb = ActDB.DbReadStart(strSql)
            If ddrMdb.Read() Then
                str施設コード桁数 = GetString(ddrMdb("c_sb1"))
            End If
            ddrMdb.Close()

            str処理 = "サーバー側の施設コード桁数情報の更新"
            ' The same objTormedex built here is passed to sencom桁数更新 and sencom削除, so both calls
            ' use the facility ID. The loop then reuses the object for each inserted row.
            objTormedex = New stTormedex(mstrTormedexID_施設, "")
            objTormedex.c_ad = str施設コード桁数
            intRet = mDbMirenia.sencom桁数更新(objTormedex)

            str処理 = "指定されたＤＢからの" & str処理名 & "の読み込み"
            strSql = "SELECT * FROM tormedex"
            strSql &= " WHERE c_hd = '20' AND c_id = '08'"
            ' The reader is opened before the server-side delete runs, and the rows are then
            ' streamed from it into the emptied server store.
            ddrMdb = ActDB.DbReadStart(strSql)

            str処理 = "サーバー側の" & str処理名 & "の削除"
            intRet = mDbMirenia.sencom削除(objTormedex)

            While ddrMdb.Read()
                sb論理エラー.Length = 0
                sb登録エラー.Length = 0
                obj処理件数.読込 += 1

                ' Init clears the values left from the previous row, so no field carries over when
                ' the row below leaves it unset.
                objTormedex.Init("")
                objTormedex.c_id = mstrTormedexID_施設
                objTormedex.c_key = GetString(ddrMdb("c_key"))
                ' The server key is the parent key with the sub-key appended. For example, c_key
                ' "01" and c_skey "002" give "01002".
                objTormedex.c_skey = objTormedex.c_key & GetString(ddrMdb("c_skey"))
                objTormedex.c_data = GetString(ddrMdb("c_data"))
                objTormedex.c_wk = ""
                objTormedex.c_swk = ""
                objTormedex.c_ad = GetString(ddrMdb("c_sb2")) & GetString(ddrMdb("c_sb3"))
                objTormedex.c_seki = GetString(ddrMdb("c_sb4")) & "　" & GetString(ddrMdb("c_sb5"))
                ' データ変換 maps c_sskey through mdic施設区分_施設区分 and appends any conversion problem to
                ' sb論理エラー. The problem is checked only after the row is registered.
                objTormedex.c_scd = データ変換(ddrMdb, "c_sskey", Nothing, "", mdic施設区分_施設区分, "施設区分→施設区分", sb論理エラー)
                objTormedex.c_ad1 = GetString(ddrMdb("c_sb1"))
                objTormedex.c_ad2 = ""

                Try
                    str処理 = "サーバー側の" & str処理名 & "の登録"
                    intRet = mDbMirenia.sencom登録(objTormedex)

                    ' The row has already been registered at this point. A conversion problem
                    ' therefore only changes how the row is counted and adds a log block headed by
                    ' its server key.
                    If sb論理エラー.Length <> 0 Then
                        sbヘッダ.Length = 0
                        sbヘッダ.Append(vbCrLf & "----------------------------------------")
                        sbヘッダ.Append(vbCrLf & "施設コード「" & objTormedex.c_skey & "」")
                        sb論理エラー.Insert(0, sbヘッダ.ToString())
                        mlog取り込み.単純ログ出力(sb論理エラー.ToString())

                        obj処理件数.論理エラー += 1
                        ' This skips the 正常登録 increment, so each row read lands in exactly one of
                        ' the counts: 正常登録, 論理エラー or 登録エラー.
                        Continue While
                    End If

                    obj処理件数.正常登録 += 1

                Catch ex As Exception
                    obj処理件数.登録エラー += 1
                    登録エラーログ編集(sb登録エラー, str処理 & "でエラーが発生しました。", ex, New String() {mDbMirenia.実行SQL})
                    登録エラーログ出力(sb登録エラー.ToString())
                End Try
            End While
            ddrMdb.Close()

        Catch ex As Exception
            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = str処理 & "でエラーが発生しました。"
            objエラー情報.objException = ex
            objエラー情報.strエラーSql = mDbMirenia.実行SQL
            例外時処理(objエラー情報)

        Finally
            ' This closes the reader when an exception skipped the Close after the loop.
            If Not IsNothing(ddrMdb) Then
                ddrMdb.Close()
            End If
        End Try

        処理件数表示_各種マスタ(obj処理件数)
        取り込み終了時処理(str処理名, obj処理件数, False)

        Return objエラー情報
    End Function

    ''' <summary>
    ''' Runs the master imports in a fixed order: seven dedicated steps, then one generic
    ''' M_sencom取り込み call per entry of dicTormedex. Progress counts up as each step finishes. The
    ''' first step that returns Isエラー stops the chain, and that error info is returned.
    ''' </summary>
    Private Function M_各種マスタ取り込み(ByRef cmdServer As System.Data.Common.DbCommand, ByRef ActDB As CDbRead, ByVal dat執行日 As Date, ByVal lst選挙コード As List(Of Integer)) As stエラー情報
        Dim dicTormedex As Dictionary(Of String, String)
        Dim intCount As Integer
        Dim objエラー情報 As stエラー情報 = Nothing
        Dim obj処理件数 As st処理件数
        Dim sbLog As New System.Text.StringBuilder
        Dim sb論理エラー As New System.Text.StringBuilder
        Dim strSql, str処理, strWhere As String

        str処理 = ""
        intCount = 0
        strSql = ""
        strWhere = ""

        Dim kvpTormedex As KeyValuePair(Of String, String)

        With sbLog
            .Append(vbCrLf & "***********************************************************")
            .Append(vbCrLf & "各種マスタ取り込み開始" & vbTab & 現在日時())
            .Append(vbCrLf & "***********************************************************")
            mlog取り込み.単純ログ出力(.ToString())
        End With

        ' Maps each tormedex ID to the display name that the generic import uses in its status and
        ' log text.
        dicTormedex = New Dictionary(Of String, String)
        dicTormedex.Add(mstrTormedexID_施設分類, "施設分類")
        dicTormedex.Add(mstrTormedexID_投票券返送理由, "投票券返送理由")
        dicTormedex.Add(mstrTormedexID_委員長名, "委員長名")
        dicTormedex.Add(mstrTormedexID_事務局長名, "事務局長名")
        dicTormedex.Add(mstrTormedexID_個人番号の桁数, "個人番号の桁数")
        dicTormedex.Add(mstrTormedexID_代理投票の事由, "代理投票の事由")

        ' The progress total is seven fixed steps plus one per table in dicTormedex. With six
        ' entries that is 13.
        obj処理件数 = Nothing
        進捗表示(0, 7 + dicTormedex.Count)

        Try
            objエラー情報 = M_sencom取り込み_システム導入自治体情報(obj処理件数, ActDB)
            進捗表示(1, 0)

            ' Each guard tests the result of the previous step, so a failure skips all later steps
            ' and leaves the progress bar at the last step that completed.
            If Not objエラー情報.Isエラー Then
                objエラー情報 = M_sencom取り込み_受付場所情報(obj処理件数, ActDB)
                進捗表示(2, 0)
            End If

            If Not objエラー情報.Isエラー Then
                objエラー情報 = M_sencom取り込み_投票区情報(obj処理件数, ActDB)
                進捗表示(3, 0)
            End If

            If Not objエラー情報.Isエラー Then
                objエラー情報 = M_sencom取り込み_開票区情報(obj処理件数, ActDB)
                進捗表示(4, 0)
            End If

            If Not objエラー情報.Isエラー Then
                objエラー情報 = M_sencom取り込み_施設情報(obj処理件数, ActDB, sb論理エラー)
                進捗表示(5, 0)
            End If

            If Not objエラー情報.Isエラー Then
                objエラー情報 = M_sencom取り込み(obj処理件数, ActDB, mstrTormedexID_投票事由, "20", "投票事由", False)
                進捗表示(6, 0)
            End If

            If Not objエラー情報.Isエラー Then
                objエラー情報 = M_sencom取り込み(obj処理件数, ActDB, mstrTormedexID_続柄, "10", "続柄", True)
                進捗表示(7, 0)
            End If

            intCount = 7
            If Not objエラー情報.Isエラー Then
            ' intCount continues from 7, so the table entries move the progress bar from 8 up to 7
            ' + dicTormedex.Count.
            For Each kvpTormedex In dicTormedex
                objエラー情報 = M_sencom取り込み(obj処理件数, ActDB, kvpTormedex.Key, "20", kvpTormedex.Value, True)
                intCount += 1
                進捗表示(intCount, 0)
                ' This stops at the first table that fails, so objエラー情報 keeps that table's error
                ' for the caller.
                If objエラー情報.Isエラー Then
                    Exit For
                End If
            Next
            End If

            With sbLog
                .Length = 0
                .Append(vbCrLf & "***********************************************************")
                .Append(vbCrLf & "各種マスタ取り込み終了" & vbTab & 現在日時())
                .Append(vbCrLf & "***********************************************************")
                mlog取り込み.単純ログ出力(.ToString())
            End With

        Catch ex As Exception
            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = str処理 & "でエラーが発生しました。"
            objエラー情報.objException = ex
            objエラー情報.strエラーSql = strSql & strWhere
        End Try

        Return objエラー情報
    End Function

    ''' <summary>
    ''' Right-trims str元データ and cuts it to int最大文字数 characters. Whenever it truncates, it appends a
    ''' block to sb論理エラー showing the original and the stored value. For example, a limit of 5 turns
    ''' "ABCDEFG  " into "ABCDE" and logs that change. A value that fits after trimming is returned
    ''' trimmed and logs nothing.
    ''' </summary>
    Private Function 文字数制限取り込み(ByVal str項目名 As String, ByVal int最大文字数 As Integer, ByVal str元データ As String, ByRef sb論理エラー As System.Text.StringBuilder) As String
        Dim strRet As String

        strRet = RTrim(str元データ)
        If strRet.Length > int最大文字数 Then
            strRet = strRet.Substring(0, int最大文字数)

            sb論理エラー.Append(vbCrLf)
            sb論理エラー.Append(vbTab & "列「" & str項目名 & "」" & vbTab & "文字数制限登録" & vbCrLf & vbTab & vbTab & "元データ　" & vbTab & "「" & str元データ & "」" & vbCrLf & vbTab & vbTab & "登録データ" & vbTab & "「" & strRet & "」")
        End If

        Return strRet
    End Function

    ''' <summary>
    ''' Replaces the whole server vote table with the rows for dat執行日 from every election in
    ''' lst選挙コード. It first counts all matching rows to size the progress bar. It then reads each
    ''' election table in turn and registers every row through 投票データ登録実行2. It updates the four count
    ''' labels after each row.
    ''' </summary>
    Private Function T_投票取り込み(ByRef cmdServer As System.Data.Common.DbCommand, ByRef cmdMdb As System.Data.Common.DbCommand, ByVal dat執行日 As Date, ByVal str名簿区分 As String, ByVal lst選挙コード As List(Of Integer)) As stエラー情報
        Dim blnRet As Boolean
        Dim ddrMdb As System.Data.Common.DbDataReader
        Dim int総件数, intRet As Integer
        Dim objエラー情報 As stエラー情報 = Nothing
        Dim obj処理件数 As st処理件数
        Dim obj投票情報 As C投票情報管理.st投票情報2
        Dim obj投票情報管理 As C投票情報管理
        Dim sbヘッダ As New System.Text.StringBuilder
        Dim sb登録エラー As System.Text.StringBuilder
        Dim sb論理エラー As New System.Text.StringBuilder

        sb登録エラー = New System.Text.StringBuilder
        int総件数 = 0
        blnRet = False

        Dim strSql As String
        Dim str処理 As String = ""

        obj投票情報管理 = New C投票情報管理
        obj投票情報 = Nothing

        Dim strWhere, str処理名, str執行日 As String
        Dim int選挙コード, int選挙コード2 As Integer
        Dim blnデータ設定 As Boolean

        str執行日 = AppGlobal.Format.ToGG(dat執行日, "yyyyMMdd")

        strSql = ""
        strWhere = ""
        ddrMdb = Nothing
        obj処理件数 = Nothing

        str処理名 = "投票情報"
        取り込み開始時処理(str処理名, True)

        Try
            str処理 = "サーバー側の投票情報の削除"
            処理状態表示(str処理)
            ' Every existing server vote row is removed first, so the import is a full replacement
            ' rather than a merge.
            strSql = SqlDeleteAll("投票情報")
            cmdServer.CommandText = strSql
            intRet = cmdServer.ExecuteNonQuery()

            ' The execution date is compared as a yyyyMMdd string produced by ToGG.
            strWhere = " WHERE s_sday = " & GetSqlStringValue(str執行日)

            str処理 = "指定されたＤＢからの投票情報の件数読み込み"
            処理状態表示(str処理)
            strSql = ""
            ' Builds one COUNT per election table joined with UNION ALL. For codes {1, 3}, this
            ' gives "SELECT COUNT(*) ... FROM sensen01 WHERE ... UNION ALL SELECT COUNT(*) ...
            ' FROM sensen03 WHERE ...".
            For Each int選挙コード In lst選挙コード
                If strSql <> "" Then
                    strSql &= " UNION ALL"
                End If
                strSql &= " SELECT COUNT(*) AS cnt FROM sensen" & int選挙コード.ToString("00")
                strSql &= strWhere
            Next
            ' Wrapping the union in SUM returns one total, so a single ExecuteScalar gives the
            ' progress maximum.
            strSql = "SELECT SUM(cnt) FROM(" & strSql & ") as a"
            cmdMdb.CommandText = strSql
            int総件数 = DbDataInt32(cmdMdb.ExecuteScalar())
            進捗表示(0, int総件数)

            ' obj処理件数.読込 keeps growing across the tables, so it stays comparable with the total
            ' counted above.
            For Each int選挙コード2 In lst選挙コード
                str処理 = "指定されたＤＢからの投票情報の読み込み"
                処理状態表示(str処理)
                ' sendai supplies d_kojin (the personal number) through the household key and
                ' date. senjim adds the per-election office columns (j_*) matched on s_senid. Both
                ' joins are LEFT, so a vote row without a match still appears, with NULL columns.
                strSql = "SELECT s.*, d_kojin, j.*"
                strSql &= " FROM sensen" & int選挙コード2.ToString("00") & " AS s"
                strSql &= " LEFT JOIN sendai as d"
                strSql &= " ON s_hd = d_hd AND s_wkey = d_wkey AND s_sday = d_sday"
                strSql &= " LEFT JOIN senjim as j"
                strSql &= " ON s_hd = j_hd AND s_wkey = j_wkey AND s_sday = j_sday AND s_senid = j_sid"
                strSql &= strWhere
                cmdMdb.CommandText = strSql
                ddrMdb = cmdMdb.ExecuteReader()

                While ddrMdb.Read()
                    ' The abort flag ends only the current table's loop. Each later table is still
                    ' opened, but its loop exits at its first row.
                    If mbln取込中止 Then
                        Exit While
                    End If

                    obj処理件数.読込 += 1

                    str処理 = "指定されたＤＢからの投票情報の読み込み"
                    sb論理エラー.Length = 0
                    sb登録エラー.Length = 0
                    ' The Boolean result is stored but does not gate registration, so a row
                    ' without a personal number is still sent and counted as a logical error if it
                    ' registers.
                    blnデータ設定 = 投票情報登録データ設定(ddrMdb, obj投票情報, sb論理エラー)

                    ' The header uses the values just mapped, so a missing personal number shows
                    ' up here as "Null".
                    If sb論理エラー.Length <> 0 Then
                        With sbヘッダ
                            .Length = 0
                            .Append(vbCrLf & "----------------------------------------")
                            .Append(vbCrLf & "個人コード「" & obj投票情報.個人番号 & "」")
                            .Append(vbTab & "選挙コード「" & obj投票情報.選挙ID.ToString() & "」")
                            sb論理エラー.Insert(0, .ToString())
                        End With
                        mlog取り込み.単純ログ出力(sb論理エラー.ToString())
                    End If

                    str処理 = "サーバー側の投票情報の登録"
                    With obj投票情報管理
                        blnRet = .投票データ登録実行2(dat執行日, str名簿区分, obj投票情報.個人番号, obj投票情報.処理ID, obj投票情報, cmdServer, True)
                        ' The count depends on both outcomes. A row that fails to register is a
                        ' 登録エラー. A row that registers with conversion problems is a 論理エラー. Only a
                        ' row with no problems is a 正常登録.
                        If blnRet Then
                            If sb論理エラー.Length <> 0 Then
                                obj処理件数.論理エラー += 1
                            Else
                                obj処理件数.正常登録 += 1
                            End If
                        Else
                            obj処理件数.登録エラー += 1
                            登録エラーログ編集(sb登録エラー, .エラー内容, .発生例外, .実行SQL)
                            登録エラーログ出力(sb登録エラー.ToString())
                        End If
                    End With

                    進捗表示(obj処理件数.読込, 0)
                    処理件数表示(lbl読込件数_投票, obj処理件数.読込)
                    処理件数表示(lbl正常件数_投票, obj処理件数.正常登録)
                    処理件数表示(lbl論理エラー件数_投票, obj処理件数.論理エラー)
                    処理件数表示(lbl登録エラー件数_投票, obj処理件数.登録エラー)
                End While
                ' The reader must be closed before cmdMdb runs the next table's ExecuteReader.
                ddrMdb.Close()
            Next

        Catch ex As Exception
            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = str処理 & "でエラーが発生しました。"
            objエラー情報.objException = ex
            objエラー情報.strエラーSql = strSql
        End Try

        If Not ddrMdb Is Nothing Then
            ddrMdb.Close()
        End If

        取り込み終了時処理(str処理名, obj処理件数, True)

        Return objエラー情報
    End Function

    ''' <summary>
    ''' Maps one joined vote row into obj投票情報 and appends any conversion problems to sb論理エラー.
    ''' Returns False only when the personal number is missing. Whether the row is absentee (s_fzkbn
    ''' "1") decides which group of date, place and terminal fields is filled. Problems are
    ''' recorded, never thrown, so the caller always gets a populated record.
    ''' </summary>
    Private Function 投票情報登録データ設定(ByRef ddrMdb As System.Data.Common.DbDataReader, ByRef obj投票情報 As C投票情報管理.st投票情報2, ByRef sb論理エラー As System.Text.StringBuilder) As Boolean
        Dim bln不在 As Boolean
        Dim blnRet As Boolean = True

        ' Only the exact value "1" means absentee. Anything else, including NULL, takes the
        ' non-absentee branch.
        bln不在 = (DbDataString(ddrMdb("s_fzkbn"), Nothing) = "1")

        Dim dat請求日, dat受理日, dat処理日時 As Date
        Dim str場所 As String
        Dim str投票区分 As String = DbDataString(ddrMdb("s_fkbn"), Nothing)

        dat請求日 = Nothing
        dat受理日 = Nothing
        dat処理日時 = Nothing

        Dim str端末 As String = DbDataString(ddrMdb("s_mcn"), Nothing)
        str場所 = DbDataString(ddrMdb("s_mado"), Nothing)
        数値形式日付to日付(DbDataString(ddrMdb("s_kday"), Nothing), dat請求日)
        数値形式日付to日付(DbDataString(ddrMdb("s_jday"), Nothing), dat受理日)
        数値形式日時to日時(DbDataString(ddrMdb("s_jtims"), ""), dat処理日時)

        ' obj投票情報 is passed ByRef, so resetting it here clears every field left from the caller's
        ' previous row.
        obj投票情報 = Nothing

        Dim str受理区分, str船員 As String

        ' For a non-absentee row, s_fkbn "1" gives 受付区分 "01" and "6" gives "02". Any other value
        ' is only logged and leaves 受付区分 Nothing until it is blanked below.
        If Not bln不在 Then
            Select Case str投票区分
                Case "1"
                    obj投票情報.受付区分 = "01"
                Case "6"
                    obj投票情報.受付区分 = "02"
                Case Else
                    sb論理エラー.Append(論理エラー情報編集("投票区分", str投票区分, "不在区分が「1:不在」以外では無効な投票区分"))
            End Select
        Else
            ' For an absentee row, s_fkbn "1" gives "11" and "4" is decided by the sailor column.
            ' Every other value goes through the mdic投票区分_受付区分 lookup.
            Select Case str投票区分
                Case "1"
                    obj投票情報.受付区分 = "11"
                Case "4"
                    str船員 = DbDataString(ddrMdb("s_senin"), Nothing)
                    ' The sailor mapping is 1→"53", 2→"54" and 3→"51". Any other value leaves 受付区分
                    ' unset and logs a logical error.
                    Select Case str船員
                        Case "1"
                            obj投票情報.受付区分 = "53"
                        Case "2"
                            obj投票情報.受付区分 = "54"
                        Case "3"
                            obj投票情報.受付区分 = "51"
                        Case Else
                            sb論理エラー.Append(論理エラー情報編集("船員", str船員, "無効な船員区分"))
                    End Select
                Case Else
                    obj投票情報.受付区分 = データ変換(ddrMdb, "s_fkbn", Nothing, "", mdic投票区分_受付区分, "投票区分→受付区分", sb論理エラー)
            End Select
        End If
        ' This turns an unset 受付区分 into "" so the comparison with "01" below and the registration
        ' get a string.
        If IsNothing(obj投票情報.受付区分) Then
            obj投票情報.受付区分 = ""
        End If

        str受理区分 = DbDataString(ddrMdb("s_jr"), Nothing)
        ' This is a special case checked before the dictionary lookup. For example, s_jr "2" with
        ' 受付区分 "01" gives 投票状態 "6", while s_jr "2" with "02" goes through mdic受理区分_投票状態.
        If str受理区分 = "2" AndAlso obj投票情報.受付区分 = "01" Then
            obj投票情報.投票状態 = "6"
        Else
            obj投票情報.投票状態 = データ変換(ddrMdb, "s_jr", Nothing, "受理区分", mdic受理区分_投票状態, "受理区分→投票状態", sb論理エラー)
        End If

        ' The personal number comes from the LEFT-joined sendai row. When there is no match, the
        ' literal text "Null" is stored and the row is flagged.
        obj投票情報.個人番号 = DbDataString(ddrMdb("d_kojin"), Nothing)
        If IsNothing(obj投票情報.個人番号) Then
            obj投票情報.個人番号 = "Null"
            sb論理エラー.Append(論理エラー情報編集("個人番号", "Null", "必須項目データ未設定"))
            blnRet = False
        End If

        obj投票情報.選挙ID = DbDataInt32(ddrMdb("s_senid"))
        obj投票情報.処理ID = "0"

        ' For absentee rows, 投票状態 chooses the fields to fill. State "1" records the issue place
        ' and terminal. State "2" sets the issue place to "99" and records the receipt date,
        ' place, time and terminal. State "3" sets only the issue place to "99". Any other state
        ' sets none of them.
        If bln不在 Then
            Select Case obj投票情報.投票状態
                Case "1"
                    obj投票情報.不在交付場所 = str場所
                    obj投票情報.不在交付処理端末 = str端末
                Case "2"
                    obj投票情報.不在交付場所 = "99"
                    obj投票情報.不在受理日 = dat受理日
                    obj投票情報.不在受理場所 = str場所
                    obj投票情報.不在受理処理日時 = dat処理日時
                    obj投票情報.不在受理処理端末 = str端末
                Case "3"
                    obj投票情報.不在交付場所 = "99"
            End Select

            obj投票情報.不在請求日 = dat請求日
            obj投票情報.不在請求方法 = データ変換(ddrMdb, "s_skbn", Nothing, "", mdic請求区分_請求区分, "請求区分→不在請求方法", sb論理エラー)
            obj投票情報.不在請求者区分 = データ変換(ddrMdb, "s_skbn", Nothing, "", mdic請求区分_不在請求者区分, "請求区分→不在請求者区分", sb論理エラー)
            ' The issue date is taken from the request date (s_kday), not from a separate column.
            obj投票情報.不在交付日 = dat請求日
            数値形式日時to日時(DbDataString(ddrMdb("s_ktims"), ""), obj投票情報.不在交付処理日時)
            obj投票情報.不在交付方法 = データ変換(ddrMdb, "s_kkbn", Nothing, "", mdic交付区分_不在交付方法, "交付区分→不在交付方法", sb論理エラー)
            obj投票情報.不在受理結果 = データ変換(ddrMdb, "s_ju", Nothing, "", mdic受理事由_不在受理結果, "受理事由→不在受理結果", sb論理エラー)
        Else
            ' For a non-absentee row, the same receipt date, process time and terminal fill both
            ' the vote fields and the roll-check fields. The vote result reuses the mapping used
            ' for absentee receipt results.
            obj投票情報.投票日 = dat受理日
            obj投票情報.投票処理日時 = dat処理日時
            obj投票情報.投票処理端末 = str端末
            obj投票情報.名簿対照処理日時 = dat処理日時
            obj投票情報.名簿対照処理端末 = str端末
            obj投票情報.投票結果 = データ変換(ddrMdb, "s_ju", Nothing, "", mdic受理事由_不在受理結果, "受理事由→投票結果", sb論理エラー)
            obj投票情報.投票場所 = str場所
        End If

        ' This applies to both branches. State "3" also copies the receipt date, place, time and
        ' terminal into the returned-ballot fields.
        If obj投票情報.投票状態 = "3" Then
            obj投票情報.返票受付日 = dat受理日
            obj投票情報.返票受付場所 = str場所
            obj投票情報.返票受付処理日時 = dat処理日時
            obj投票情報.返票受付処理端末 = str端末
        End If

        ' The remaining fields are set the same way for every row: two dictionary mappings, and
        ' direct copies of s_* and j_* columns. The j_* columns are Nothing when senjim had no
        ' matching row.
        obj投票情報.投票事由 = データ変換(ddrMdb, "s_tj", Nothing, "", mdic投票事由_投票事由, "投票事由→投票事由", sb論理エラー)
        obj投票情報.投票方法 = データ変換(ddrMdb, "s_to", Nothing, "", mdic投票方法_投票方法, "投票方法→投票方法", sb論理エラー)
        obj投票情報.不在施設番号 = DbDataString(ddrMdb("s_sisetu"), Nothing)
        obj投票情報.不在証明書発行 = DbDataString(ddrMdb("j_shomei"), Nothing)
        obj投票情報.投票立会人１ = DbDataString(ddrMdb("j_tachiai01"), Nothing)
        obj投票情報.投票立会人２ = DbDataString(ddrMdb("j_tachiai02"), Nothing)
        obj投票情報.代理事由 = DbDataString(ddrMdb("s_hojyocd"), Nothing)
        obj投票情報.代理補助者氏名１ = DbDataString(ddrMdb("s_hojyo1"), Nothing)
        obj投票情報.代理補助者氏名２ = DbDataString(ddrMdb("s_hojyo2"), Nothing)
        obj投票情報.滞在地転送先郵便番号 = DbDataString(ddrMdb("s_myubin"), Nothing)
        obj投票情報.滞在地転送先住所１ = DbDataString(ddrMdb("s_mad1"), Nothing)
        obj投票情報.滞在地転送先住所２ = DbDataString(ddrMdb("s_mad2"), Nothing)

        Return blnRet
    End Function

End Class
