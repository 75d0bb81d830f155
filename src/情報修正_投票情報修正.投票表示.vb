' Shows one absentee-voting record for a selected elector in the three-column grid
' DgvElectionList, with one field per row. showElectionData first calls clearControlInput(False).
' Then, for each of 45 fields, it writes the label from p_strGridKoumoku into column 0 and the
' display value into column 1, and also into column 2 unless called from certificate copying. Code
' fields pass through getStrMasterValue with a master table name, date fields go through
' AppGlobal.Format.ToJP, and all other fields are shown as read. On a normal call the record's
' keys are kept in the class-level mKey fields; any exception is reported and makes the function
' return False.
Option Compare Text

Partial Public Class 情報修正_投票情報修正
    Inherits 情報修正_Basis

    '''<summary>不在者投票の指定選挙人のデータを、簡略表示する</summary>
    '''<param name="datVote">対象選挙人のデータ</param>
    '''<param name="bCopyFlg">証明書複写からの呼び出し時にTrueが入る</param>
    '''<returns>True:正常にデータを表示, False:表示するデータが無いor例外が発生した</returns>
    Private Function showElectionData(ByRef datVote As DataRow,
                                      Optional ByVal bCopyFlg As Boolean = False) As Boolean

        '取得したデータを表示する

        'データ行が取得できなかった場合
        If datVote Is Nothing Then Return False

        '個人・併記・不在・バーコードラジオボタン、選択中の名簿、選択中の個人番号
        '氏名、生年月日、性別と選挙人詳細を非表示にする
        '削除チェックボックス・修正チェックボックス・住民検索ボタンを、
        '権限に応じてリスト更新中の状態にする
        clearControlInput(False)

        '1.テーブルの項目を取得して設定
        '2.修正ボタン（検索ボタン、検索データ移動ボタン）の有効化
        '（3.ロックの外しと、施錠終了時の処理はフォームが閉じられるまでは行わない

        '変数の初期化
        Dim strData As String = String.Empty
        ' bHintFlg is both the return value and the gate for the two place lookups below. It
        ' starts True and is set False only in the Catch, so both gated blocks run on every pass
        ' through the Try.
        Dim bHintFlg As Boolean = True
        ' datToday is reused for every date column; GetDate's result is compared with
        ' Date.MinValue to tell an unset date from a real one.
        Dim datToday As Date
        ' intReturn is used only for the 不在証明書発行 flag.
        Dim intReturn As Integer
        ' v1 and v2 hold the raw 返票受付場所 code and its looked-up name so the two can be joined into
        ' one cell.
        Dim v1 As String
        Dim v2 As String

        ' グリッドの列数
        DgvElectionList.ColumnCount = 3
        ' グリッドコントロールの行数を設定
        DgvElectionList.RowCount = 45

        ' The grid was sized to 3 columns and 45 rows just above, so the row indexes 0 to 44 used
        ' below must stay within RowCount, and p_strGridKoumoku needs an entry for each index
        ' used; adding a field means raising RowCount as well.
        Try
            '1.テーブルの項目を取得して設定

            '受付区分
            strData = GetString(datVote("受付区分"))
            ' The raw code read from the row is passed with the master table and column names to
            ' getStrMasterValue, and its result, not the code itself, is what the cell shows.
            strData = getStrMasterValue("受付区分マスタ", "c_key",
                                        "c_data", "c_key", strData)
            ' Every field follows the same pattern: column 0 gets the label, column 1 the value,
            ' and column 2 the same value only when bCopyFlg is False. In copy mode this method
            ' leaves column 2 untouched.
            DgvElectionList.Item(0, 0).Value = p_strGridKoumoku(0)
            DgvElectionList.Item(1, 0).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 0).Value = strData
            End If

            '投票状態
            strData = GetString(datVote("投票状態"))
            strData = getStrMasterValue("投票状態マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 1).Value = p_strGridKoumoku(1)
            DgvElectionList.Item(1, 1).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 1).Value = strData
            End If

            '投票事由
            strData = GetString(datVote("投票事由"))
            strData = getStrMasterValue("投票事由マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 2).Value = p_strGridKoumoku(2)
            DgvElectionList.Item(1, 2).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 2).Value = strData
            End If

            '名簿対照処理日時
            strData = String.Empty
            ' Date.MinValue is treated as no date, so an unset 名簿対照処理日時 leaves the cell empty
            ' instead of showing a formatted minimum date.
            datToday = GetDate(datVote("名簿対照処理日時"))
            If datToday <> Date.MinValue Then
                ' Processing timestamps use SETTLED_FORMAT with EraNameTextKind.NORMAL, while
                ' plain dates such as 投票日 below use the one-argument form of ToJP.
                strData = AppGlobal.Format.ToJP(datToday, SETTLED_FORMAT, EraNameTextKind.NORMAL)
            End If
            DgvElectionList.Item(0, 3).Value = p_strGridKoumoku(3)
            DgvElectionList.Item(1, 3).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 3).Value = strData
            End If

            '名簿対照処理端末
            strData = GetString(datVote("名簿対照処理端末"))
            ' Terminal fields have no master table and are shown exactly as GetString returns
            ' them.
            DgvElectionList.Item(0, 4).Value = p_strGridKoumoku(4)
            DgvElectionList.Item(1, 4).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 4).Value = strData
            End If

            '投票日
            strData = String.Empty
            ' Same empty-date rule as above: a stored 投票日 of Date.MinValue shows as a blank cell.
            datToday = GetDate(datVote("投票日"))
            If datToday <> Date.MinValue Then
                strData = AppGlobal.Format.ToJP(datToday)
            End If
            DgvElectionList.Item(0, 5).Value = p_strGridKoumoku(5)
            DgvElectionList.Item(1, 5).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 5).Value = strData
            End If

            '投票方法
            strData = GetString(datVote("投票方法"))
            strData = getStrMasterValue("投票方法マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 6).Value = p_strGridKoumoku(6)
            DgvElectionList.Item(1, 6).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 6).Value = strData
            End If

            '投票結果
            strData = GetString(datVote("投票結果"))
            ' 投票結果 is translated through 不在受理結果マスタ, the same table used for 不在受理結果 in row 21.
            strData = getStrMasterValue("不在受理結果マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 7).Value = p_strGridKoumoku(7)
            DgvElectionList.Item(1, 7).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 7).Value = strData
            End If

            '投票場所
            strData = String.Empty
            If bHintFlg = True Then
                ' The table that resolves the place code depends on AppGlobal.System.SystemBefore:
                ' True uses 受付場所情報 keyed by 受付場所コード, and False uses 投票区_共通投票所マスタ keyed by 投票区コード.
                ' Since the flag is Boolean, one of the two branches runs whenever the outer block
                ' does.
                If AppGlobal.System.SystemBefore = True Then
                    strData = GetString(datVote("投票場所"))
                    strData = getStrMasterValue("受付場所情報", "受付場所コード",
                                                "受付場所名", "受付場所コード", strData)
                ElseIf AppGlobal.System.SystemBefore = False Then
                    strData = GetString(datVote("投票場所"))
                    strData = getStrMasterValue("投票区_共通投票所マスタ", "投票区コード",
                                            "投票区名", "投票区コード", strData)
                End If
            End If
            DgvElectionList.Item(0, 8).Value = p_strGridKoumoku(8)
            DgvElectionList.Item(1, 8).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 8).Value = strData
            End If

            '投票処理日時
            strData = String.Empty
            datToday = GetDate(datVote("投票処理日時"))
            If datToday <> Date.MinValue Then
                strData = AppGlobal.Format.ToJP(datToday, SETTLED_FORMAT, EraNameTextKind.NORMAL)
            End If
            ' Rows 9–10, 17–18, 23–24 and 34–35 each pair a processing timestamp with a terminal
            ' field; each value in a pair is read and written on its own, so one can be blank
            ' while the other is filled.
            DgvElectionList.Item(0, 9).Value = p_strGridKoumoku(9)
            DgvElectionList.Item(1, 9).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 9).Value = strData
            End If

            '投票処理端末
            strData = GetString(datVote("投票処理端末"))
            DgvElectionList.Item(0, 10).Value = p_strGridKoumoku(10)
            DgvElectionList.Item(1, 10).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 10).Value = strData
            End If

            '不在請求日
            strData = String.Empty
            ' 不在請求日, 不在交付日 and 不在受理日 are date-only fields and use the default ToJP form, unlike
            ' the processing timestamps.
            datToday = GetDate(datVote("不在請求日"))
            If datToday <> Date.MinValue Then
                strData = AppGlobal.Format.ToJP(datToday)
            End If
            DgvElectionList.Item(0, 11).Value = p_strGridKoumoku(11)
            DgvElectionList.Item(1, 11).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 11).Value = strData
            End If

            '不在請求方法
            strData = GetString(datVote("不在請求方法"))
            strData = getStrMasterValue("請求区分マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 12).Value = p_strGridKoumoku(12)
            DgvElectionList.Item(1, 12).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 12).Value = strData
            End If

            '不在請求者区分
            strData = GetString(datVote("不在請求者区分"))
            strData = getStrMasterValue("不在請求者区分マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 13).Value = p_strGridKoumoku(13)
            DgvElectionList.Item(1, 13).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 13).Value = strData
            End If

            '不在交付日
            strData = String.Empty
            datToday = GetDate(datVote("不在交付日"))
            If datToday <> Date.MinValue Then
                strData = AppGlobal.Format.ToJP(datToday)
            End If
            DgvElectionList.Item(0, 14).Value = p_strGridKoumoku(14)
            DgvElectionList.Item(1, 14).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 14).Value = strData
            End If

            '不在交付方法
            strData = GetString(datVote("不在交付方法"))
            strData = getStrMasterValue("不在交付方法マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 15).Value = p_strGridKoumoku(15)
            DgvElectionList.Item(1, 15).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 15).Value = strData
            End If

            '不在交付場所
            strData = GetString(datVote("不在交付場所"))
            ' 不在交付場所 and 不在受理場所 are always resolved through 受付場所情報, whatever SystemBefore is set
            ' to.
            strData = getStrMasterValue("受付場所情報", "受付場所コード",
                                                    "受付場所名", "受付場所コード", strData)
            DgvElectionList.Item(0, 16).Value = p_strGridKoumoku(16)
            DgvElectionList.Item(1, 16).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 16).Value = strData
            End If

            '不在交付処理日時
            strData = String.Empty
            datToday = GetDate(datVote("不在交付処理日時"))
            If datToday <> Date.MinValue Then
                strData = AppGlobal.Format.ToJP(datToday, SETTLED_FORMAT, EraNameTextKind.NORMAL)
            End If
            DgvElectionList.Item(0, 17).Value = p_strGridKoumoku(17)
            DgvElectionList.Item(1, 17).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 17).Value = strData
            End If

            '不在交付処理端末
            strData = GetString(datVote("不在交付処理端末"))
            DgvElectionList.Item(0, 18).Value = p_strGridKoumoku(18)
            DgvElectionList.Item(1, 18).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 18).Value = strData
            End If

            '不在受理日
            strData = String.Empty
            datToday = GetDate(datVote("不在受理日"))
            If datToday <> Date.MinValue Then
                strData = AppGlobal.Format.ToJP(datToday)
            End If
            DgvElectionList.Item(0, 19).Value = p_strGridKoumoku(19)
            DgvElectionList.Item(1, 19).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 19).Value = strData
            End If

            '不在受理方法
            strData = GetString(datVote("不在受理方法"))
            strData = getStrMasterValue("不在受理方法マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 20).Value = p_strGridKoumoku(20)
            DgvElectionList.Item(1, 20).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 20).Value = strData
            End If

            '不在受理結果
            strData = GetString(datVote("不在受理結果"))
            strData = getStrMasterValue("不在受理結果マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 21).Value = p_strGridKoumoku(21)
            DgvElectionList.Item(1, 21).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 21).Value = strData
            End If

            '不在受理場所
            strData = GetString(datVote("不在受理場所"))
            strData = getStrMasterValue("受付場所情報", "受付場所コード",
                                        "受付場所名", "受付場所コード", strData)
            DgvElectionList.Item(0, 22).Value = p_strGridKoumoku(22)
            DgvElectionList.Item(1, 22).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 22).Value = strData
            End If

            '不在受理処理日時
            strData = String.Empty
            datToday = GetDate(datVote("不在受理処理日時"))
            If datToday <> Date.MinValue Then
                strData = AppGlobal.Format.ToJP(datToday, SETTLED_FORMAT, EraNameTextKind.NORMAL)
            End If
            DgvElectionList.Item(0, 23).Value = p_strGridKoumoku(23)
            DgvElectionList.Item(1, 23).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 23).Value = strData
            End If

            '不在受理処理端末
            strData = GetString(datVote("不在受理処理端末"))
            DgvElectionList.Item(0, 24).Value = p_strGridKoumoku(24)
            DgvElectionList.Item(1, 24).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 24).Value = strData
            End If

            '不在証明書発行
            strData = String.Empty
            ' A value of 1 shows あり; any other integer, including 0, shows なし.
            intReturn = GetInteger(datVote("不在証明書発行"))
            DgvElectionList.Item(0, 25).Value = p_strGridKoumoku(25)
            '0はなし、1はあり
            If intReturn = 1 Then
                DgvElectionList.Item(1, 25).Value = "あり"
                If bCopyFlg = False Then
                    DgvElectionList.Item(2, 25).Value = "あり"
                End If
            Else
                DgvElectionList.Item(1, 25).Value = "なし"
                If bCopyFlg = False Then
                    DgvElectionList.Item(2, 25).Value = "なし"
                End If
            End If

            '投票立会人１
            strData = GetString(datVote("投票立会人１"))
            ' Witness and proxy-helper names are shown as stored, with no lookup.
            DgvElectionList.Item(0, 26).Value = p_strGridKoumoku(26)
            DgvElectionList.Item(1, 26).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 26).Value = strData
            End If

            '投票立会人２
            strData = GetString(datVote("投票立会人２"))
            DgvElectionList.Item(0, 27).Value = p_strGridKoumoku(27)
            DgvElectionList.Item(1, 27).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 27).Value = strData
            End If

            '代理事由
            strData = GetString(datVote("代理事由"))
            ' 代理事由 is translated through its own master table before display, like the other
            ' reason fields.
            strData = getStrMasterValue("代理事由マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 28).Value = p_strGridKoumoku(28)
            DgvElectionList.Item(1, 28).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 28).Value = strData
            End If

            '代理補助者氏名１
            strData = GetString(datVote("代理補助者氏名１"))
            DgvElectionList.Item(0, 29).Value = p_strGridKoumoku(29)
            DgvElectionList.Item(1, 29).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 29).Value = strData
            End If

            '代理補助者氏名２
            strData = GetString(datVote("代理補助者氏名２"))
            DgvElectionList.Item(0, 30).Value = p_strGridKoumoku(30)
            DgvElectionList.Item(1, 30).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 30).Value = strData
            End If

            '返票事由
            strData = GetString(datVote("返票事由"))
            strData = getStrMasterValue("返票事由マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 31).Value = p_strGridKoumoku(31)
            DgvElectionList.Item(1, 31).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 31).Value = strData
            End If

            '返票受付日
            strData = String.Empty
            datToday = GetDate(datVote("返票受付日"))
            If datToday <> Date.MinValue Then
                ' 返票受付日 is formatted with SETTLED_FORMAT and EraNameTextKind.NORMAL like the
                ' processing timestamps, not with the default form used for the other date-only
                ' fields.
                strData = AppGlobal.Format.ToJP(datToday, SETTLED_FORMAT, EraNameTextKind.NORMAL)
            End If
            DgvElectionList.Item(0, 32).Value = p_strGridKoumoku(32)
            DgvElectionList.Item(1, 32).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 32).Value = strData
            End If

            '返票受付場所
            strData = String.Empty
            ' The raw place code is kept in strData first so that, if no name is found below, the
            ' cell still shows the code.
            strData = GetString(datVote("返票受付場所"))
            DgvElectionList.Item(0, 33).Value = p_strGridKoumoku(33)
            If bHintFlg = True Then
                v1 = String.Empty
                v2 = String.Empty
                v1 = strData
                ' 投票区_共通投票所マスタ is tried first here regardless of SystemBefore, unlike the 投票場所
                ' row, which picks one table by that flag.
                v2 = getStrMasterValue("投票区_共通投票所マスタ", "投票区コード", "投票区名", "投票区コード", strData)

                ' The fallback to 受付場所情報 runs only for a non-empty code that got no name from the
                ' first table; an empty code skips both the fallback and the join below.
                If v1.Length > 0 And v2.Length = 0 Then
                    v2 = getStrMasterValue("受付場所情報", "受付場所コード", "受付場所名", "受付場所コード", strData)
                End If

                ' When both code and name are present, the cell shows "code:name": for example,
                ' code 03 with looked-up name N gives "03:N". If neither table yields a name,
                ' strData is still the bare code.
                If v1.Length > 0 And v2.Length > 0 Then
                    strData = v1 + ":" + v2
                End If
            End If
            DgvElectionList.Item(1, 33).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 33).Value = strData
            End If

            '返票受付処理日時
            strData = String.Empty
            datToday = GetDate(datVote("返票受付処理日時"))
            If datToday <> Date.MinValue Then
                strData = AppGlobal.Format.ToJP(datToday, SETTLED_FORMAT, EraNameTextKind.NORMAL)
            End If
            DgvElectionList.Item(0, 34).Value = p_strGridKoumoku(34)
            DgvElectionList.Item(1, 34).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 34).Value = strData
            End If

            '返票受付処理端末
            strData = GetString(datVote("返票受付処理端末"))
            DgvElectionList.Item(0, 35).Value = p_strGridKoumoku(35)
            DgvElectionList.Item(1, 35).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 35).Value = strData
            End If

            '拒否理由
            strData = GetString(datVote("拒否理由"))
            strData = getStrMasterValue("拒否理由マスタ", "c_key",
                                        "c_data", "c_key", strData)
            DgvElectionList.Item(0, 36).Value = p_strGridKoumoku(36)
            DgvElectionList.Item(1, 36).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 36).Value = strData
            End If

            '不在施設番号
            strData = GetString(datVote("不在施設番号"))
            ' 施設マスタ is matched on c_skey rather than c_key, so the facility number is looked up in
            ' a different key column from the other masters.
            strData = getStrMasterValue("施設マスタ", "c_skey",
                                        "c_data", "c_skey", strData)
            DgvElectionList.Item(0, 37).Value = p_strGridKoumoku(37)
            DgvElectionList.Item(1, 37).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 37).Value = strData
            End If

            '不在交付一括処理ID
            strData = GetString(datVote("不在交付一括処理ID"))
            ' The batch processing IDs are shown as stored and are not resolved against any table.
            DgvElectionList.Item(0, 38).Value = p_strGridKoumoku(38)
            DgvElectionList.Item(1, 38).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 38).Value = strData
            End If

            '不在受理一括処理ID
            strData = GetString(datVote("不在受理一括処理ID"))
            DgvElectionList.Item(0, 39).Value = p_strGridKoumoku(39)
            DgvElectionList.Item(1, 39).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 39).Value = strData
            End If

            '不在返票一括処理ID
            strData = GetString(datVote("不在返票一括処理ID"))
            DgvElectionList.Item(0, 40).Value = p_strGridKoumoku(40)
            DgvElectionList.Item(1, 40).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 40).Value = strData
            End If

            'カウンタ
            strData = GetString(datVote("カウンタ"))
            ' カウンタ is read through GetString, so it is shown as text with no numeric formatting.
            DgvElectionList.Item(0, 41).Value = p_strGridKoumoku(41)
            DgvElectionList.Item(1, 41).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 41).Value = strData
            End If

            '滞在地転送先郵便番号
            strData = GetString(datVote("滞在地転送先郵便番号"))
            DgvElectionList.Item(0, 42).Value = p_strGridKoumoku(42)
            DgvElectionList.Item(1, 42).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 42).Value = strData
            End If

            '滞在地転送先住所１
            strData = GetString(datVote("滞在地転送先住所１"))
            ' The forwarding postcode and address lines are shown as stored, split across rows 42
            ' to 44.
            DgvElectionList.Item(0, 43).Value = p_strGridKoumoku(43)
            DgvElectionList.Item(1, 43).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 43).Value = strData
            End If

            '滞在地転送先住所２
            strData = GetString(datVote("滞在地転送先住所２"))
            DgvElectionList.Item(0, 44).Value = p_strGridKoumoku(44)
            DgvElectionList.Item(1, 44).Value = strData
            If bCopyFlg = False Then
                DgvElectionList.Item(2, 44).Value = strData
            End If

            '2.修正ボタン（検索ボタン、検索データ移動ボタン）の有効化
            If bCopyFlg = False Then
                'キーとなる個人番号と名簿区分は、修正ボタンをEnabled=True
                'にする際に取得するため、ここで取得する
                mKeyPersonNumber = GetLong(datVote("個人番号"))
                ' In copy mode these four keys are not assigned and keep the values from the last
                ' non-copy call, so they can identify a different record from the one now shown in
                ' column 1.
                mKeyListKindCode = GetString(datVote("名簿区分"))
                mKeyExecuteDay = GetDate(datVote("執行日"))
                mKeyElectionID = GetInteger(datVote("選挙ID"))
            End If
        Catch ex As Exception
            ' Any failure here, such as a column name the DataRow does not contain, stops the
            ' filling. Rows already written keep their new values, later rows keep what they held,
            ' and the function returns False.
            ShowErrorBox(AppGlobal.User, "取得した情報の表示中にエラーが発生しました。", ex)
            bHintFlg = False
        End Try

        ' True means all 45 rows were written, plus the keys on a non-copy call. False means the
        ' row was Nothing (returned at the top) or an exception was caught.
        Return bHintFlg
    End Function

End Class
