' Builds print data for move-in records and sends it to a report. A button click copies a template
' print MDB to a temporary file and opens it. It then calls an extraction routine that queries the
' electoral roll for people whose previous address was in another municipality and who moved in
' within the entered date range. Each such person becomes one row in the work table snklp02new.
' The handler then adds one header row to snk_com and calls AcPrint. The shared errorNo field
' records the running stage, so the error branch can report it and close the print connection.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports EBDatabase
Partial Public Class _39_二重登録通知書
    Inherits Mirenia.帳票_Basis

    '印刷ファイル

    'ワークテーブル名称

    '印刷ファイル

    'データベース関連 2005/06

    '表94,95のキー項目


    '**********************************************************************
    '出力データ設定(照校用)
    '**********************************************************************
    Private Function Get_PrintData(ByVal pReportKind As mReportKind) As Integer
        ' Returns the number of rows written to snklp02new, or 0 when the local municipality code
        ' is blank or no roll rows match; the caller treats 0 as nothing to print. mDatabase must
        ' already be open on the print MDB, because mAdapter fills and updates through that
        ' connection.
        Dim dt As DataTable : dt = Nothing

        Dim lRow1 As Integer
        Dim i As Integer

        Dim iIndex As String
        Dim iTemp As Integer
        Dim iTenCount As Integer
        Dim iTenNo As Integer

        Dim sMuban As String
        Dim sTenAd As String
        Dim sWhere As String
        Dim sOrder As String
        Dim Cmd As OleDb.OleDbCommand
        Dim strWork() As String
        Dim barCode As String

        Dim str住所 As String

        Dim date_temp As Integer

        Dim i_kaip As String
        Dim i_kaik As String

        iIndex = ""
        sMuban = ""
        sTenAd = ""

        Dim temp_Date As Date
        Dim Temp_Date2 As Date

        ' Stops before any query. The local code is later converted with CDbl and compared with
        ' each row's previous-address code to drop moves within the same municipality.
        If AppGlobal.System.LocalCode.Trim = "" Then
            ShowInformationBox(Me, $"自治体コードが設定されていません")
            Return 0
        End If


        ' The work table is loaded first so that mAdapter holds a SELECT for it; the
        ' OleDbCommandBuilder near the end derives its INSERT from that command.
        F_TEMP_TBL = "snklp02new"
        'ADOクラス生成
        mDataTable.Clear()
        MySql = "SELECT * FROM " & F_TEMP_TBL & ";"
        Cmd = New OleDb.OleDbCommand(MySql, mDatabase.mConnection)
        mAdapter.SelectCommand = Cmd
        mAdapter.Fill(mDataSet, F_TEMP_TBL)
        mDataTable = mDataSet.Tables(F_TEMP_TBL)

        AppGlobal.Format.TryParseDate(Trim(_i_day_0.Text), temp_Date)

        AppGlobal.Format.TryParseDate(Trim(_i_day_1.Text), Temp_Date2)

        'グリッドバーを更新
        j_bar.Value = 0
        job_msg.Text = "データ抽出中・・"
        job_msg.Refresh()

        '********************************************************
        '異動データ取得(名前、郵便番号、住所)
        '********************************************************
        'イベント処理中にエラーが発生するとエラー処理ルーチンが呼ばれる
        errorNo = 2

        j_bar.Value = 15

        '抽出データ
        MySql = "SELECT DISTINCT 選挙人台帳.*"
        ' Check lists also need the idou32 expression and the polling-district name; the LEFT JOIN
        ' keeps roll rows whose district code has no entry in 投票区マスタ.
        If pReportKind <> mReportKind.通知書_照会回答書 Then
            MySql &= $", {sqlSelectIdoou32("選挙人台帳")} AS idou32"
            MySql &= ", t.c_data AS 投票区名"
        End If
        MySql &= " FROM 選挙人台帳"
        If pReportKind <> mReportKind.通知書_照会回答書 Then
            MySql &= " LEFT JOIN 投票区マスタ AS t"
            MySql &= " ON 選挙人台帳.投票区コード = t.c_key"
        End If
        ' Only rows for the current election day that carry a previous-address municipality code
        ' are candidates.
        sWhere = $" WHERE 執行日={GetSqlDayValue(p_sDayVal)}"
        sWhere &= $" AND 前住所自治体コード IS NOT NULL"
        '0019 市区町村の追加
        If cmb市区町村.Text = "" Or cmb市区町村.Text = "ALL" Then
            ' With no municipality chosen, a prefecture choice becomes a half-open range built
            ' from its first two characters: for "13..." the filter is 13000 <= code < 14000.
            If cmb都道府県.Text <> "" And cmb都道府県.Text <> "ALL" Then
                sWhere &= $" AND (前住所自治体コード>={CType(cmb都道府県.Text.Substring(0, 2), Integer)}000"
                sWhere &= $" AND 前住所自治体コード<{CType(cmb都道府県.Text.Substring(0, 2), Integer) + 1}000)"
            Else
                ' With neither a municipality nor a prefecture chosen, codes 1000 through 47999
                ' are accepted.
                sWhere &= $" AND (前住所自治体コード > 999 AND 前住所自治体コード < 48000)" '0019
            End If
        Else
            ' A chosen municipality is matched exactly on the integer value of its first five
            ' characters.
            sWhere &= $" AND 前住所自治体コード={CType(cmb市区町村.Text.Substring(0, 5), Integer)}"
        End If


        ' The three option buttons choose which date the range applies to: move-in date, move-in
        ' notification date, or either one. The bounds are formatted with the yyyyMMdd pattern.
        If _opt_day_0.Checked Then
            sWhere &= $" AND (転入日 >= {AppGlobal.Format.ToGG(temp_Date, "yyyyMMdd")}"
            sWhere &= $" AND 転入日 <= {AppGlobal.Format.ToGG(Temp_Date2, "yyyyMMdd")})"
        ElseIf _opt_day_1.Checked Then
            sWhere &= $" AND (転入届出日 >= {AppGlobal.Format.ToGG(temp_Date, "yyyyMMdd")}"
            sWhere &= $" AND 転入届出日 <= {AppGlobal.Format.ToGG(Temp_Date2, "yyyyMMdd")})"
        ElseIf _opt_day_2.Checked Then
            sWhere &= $" AND ((転入日 >= {AppGlobal.Format.ToGG(temp_Date, "yyyyMMdd")}"
            sWhere &= $" AND 転入日 <= {AppGlobal.Format.ToGG(Temp_Date2, "yyyyMMdd")})"
            sWhere &= $" OR (転入届出日 >= {AppGlobal.Format.ToGG(temp_Date, "yyyyMMdd")}"
            sWhere &= $" AND 転入届出日 <= {AppGlobal.Format.ToGG(Temp_Date2, "yyyyMMdd")}))"
        End If

        ' This condition is added whatever option is set, so rows with neither date are excluded
        ' even when no date option is checked.
        sWhere &= $" AND (転入日 IS NOT NULL OR 転入届出日 IS NOT NULL)"

        sOrder = " ORDER BY 前住所自治体コード,投票区コード,簿冊番号,頁番号,行番号;" '0019 
        ' The sort order must lead with the grouping key. The loop below starts a new group
        ' whenever the previous-address code changes (the district code for the district list), so
        ' rows with the same key have to arrive together.
        If pReportKind = mReportKind.確認リスト_市区町村別 Then
            sOrder = " ORDER BY 前住所自治体コード,カナ氏名,投票区コード,簿冊番号,頁番号,行番号;" '0019
        ElseIf pReportKind = mReportKind.確認リスト_投票区別 Then
            sOrder = " ORDER BY 投票区コード,簿冊番号,頁番号,行番号;" '0019
        End If

        MySql = MySql & sWhere & sOrder


        dt = AppGlobal.DB.GetDataTable(MySql)
        ' When nothing matches, message A015 is shown and 0 is returned without adding any rows to
        ' the work table.
        If dt.Rows.Count < 1 Then
            ShowInformationBox(Me, gMsgBox("", "A015", 0))
            dt.Dispose()
            Return 0
        End If
        j_bar.Value = 30

        '取得件数をカウント（画面表示用）
        lRow1 = dt.Rows.Count
        job_msg.Text = "データ出力中・・"
        job_msg.Refresh()

        'イベント処理中にエラーが発生するとエラー処理ルーチンが呼ばれる
        errorNo = 3

        ' Holds the key fields handed to MakeBarCode; only indexes 0 to 4 are filled.
        ReDim strWork(7)

        ' Rows per page for the chosen report; iTenNo is divided by it below to number pages
        ' within each group.
        If pReportKind = mReportKind.通知書_照会回答書 Then
            iTenCount = MaxRow
        ElseIf pReportKind = mReportKind.確認リスト_市区町村別 Then
            iTenCount = RepoListCity_MaxRow
        ElseIf pReportKind = mReportKind.確認リスト_投票区別 Then
            iTenCount = RepoListTou_MaxRow
        End If

        ' iTemp counts groups and iTenNo counts rows in the current group. The trackers below are
        ' seeded from the first row so that this row does not register as a change.
        iTemp = 0
        iTenNo = 0
        i_kaip = DispString(dt.Rows(0)("前住所自治体コード"), 1, 0) '0019
        ' GetCityData fills sMuban and sTenAd for the municipality and returns a string; a row is
        ' written only while that string is non-empty.
        iIndex = GetCityData(DispNumber(dt.Rows(0)("前住所自治体コード")), sMuban, sTenAd)
        i_kaik = DispString(dt.Rows(0)("投票区コード"), 1, 0) '0019

        For i = 0 To dt.Rows.Count - 1

            'グリッドバーを更新
            If i > dt.Rows.Count / 3 Then
                ' The bar moves to 50 past a third of the rows and to 70 past two thirds; with 300
                ' rows that happens at i = 101 and i = 201.
                j_bar.Value = 50
            End If
            If i > dt.Rows.Count / 1.5 Then
                j_bar.Value = 70
            End If

            'データ表示
            If DispNumber(dt.Rows(i)("前住所自治体コード")) > 0 And DispNumber(dt.Rows(i)("前住所自治体コード")) <> CDbl(AppGlobal.System.LocalCode) Then


                'ヘッダー表示用(表示切替)
                If pReportKind <> mReportKind.確認リスト_投票区別 Then
                    '自治体が切り替わった時点
                    If i_kaip.Trim <> "" And i_kaip.Trim <> DispString(dt.Rows(i)("前住所自治体コード"), 1, 0) Then
                        ' A new previous-address municipality starts a group: the group number
                        ' rises, the in-group counter restarts and that municipality's data is
                        ' looked up.
                        iTemp = iTemp + 1
                        iTenNo = 0
                        i_kaip = DispString(dt.Rows(i)("前住所自治体コード"), 1, 0)
                        iIndex = GetCityData(DispNumber(dt.Rows(i)("前住所自治体コード")), sMuban, sTenAd)
                    End If
                Else
                    '投票区が切り替わった時点
                    If i_kaik.Trim <> "" And i_kaik.Trim <> DispString(dt.Rows(i)("投票区コード"), 1, 0) Then
                        ' For the district list a group is a polling district. Municipality data
                        ' is then fetched for every row, because rows inside one district are not
                        ' sorted by municipality.
                        iTemp = iTemp + 1
                        iTenNo = 0
                        i_kaik = DispString(dt.Rows(i)("投票区コード"), 1, 0)

                    End If
                    '自治体コード／投票区コードの表示
                    iIndex = GetCityData(DispNumber(dt.Rows(i)("前住所自治体コード")), sMuban, sTenAd)
                End If

                ' Rows whose municipality lookup returned an empty string are skipped and do not
                ' advance iTenNo.
                If iIndex <> "" Then
                    barCode = ""

                    strWork(0) = DispString(dt.Rows(i)("投票区コード"), 1, 0)
                    strWork(1) = DispString(dt.Rows(i)("簿冊番号"), 1, 0)
                    strWork(2) = DispString(dt.Rows(i)("頁番号"), 1, 0)
                    strWork(3) = DispString(dt.Rows(i)("行番号"), 1, 0)
                    strWork(4) = DispString(dt.Rows(i)("性別"), 1, 0)
                    ' These five fields give the row key here and, with the second argument True,
                    ' the check lists' lp_tj.
                    barCode = MakeBarCode(strWork, False)

                    mDataRow = mDataTable.NewRow()
                    mDataRow.Item("lp_wkey") = barCode
                    mDataRow.Item("lp_wk") = barCode
                    ' lp_sday gets p_sDay here; the check-list branch below overwrites it with
                    ' p_sDayVal formatted by ToJP.
                    mDataRow.Item("lp_sday") = p_sDay
                    mDataRow.Item("lp_sen") = getSenkyoName() '県議　21/3/18
                    mDataRow.Item("lp_kanji") = DispString(dt.Rows(i)("漢字氏名"), 1, 0)
                    mDataRow.Item("lp_kana") = DispString(dt.Rows(i)("カナ氏名"), 1, 0)
                    mDataRow.Item("lp_bday") = AppGlobal.Format.ToJP(AppGlobal.Format.ToStringNumber(DispNumber(dt.Rows(i)("生年月日")), "0000/00/00"), AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER)
                    ' Any sex code other than "1", empty included, prints as 女.
                    mDataRow.Item("lp_sex") = IIf(DispString(dt.Rows(i)("性別"), 1, 0) = "1", "男", "女")

                    str住所 = DispString(dt.Rows(i)("前住所１"), 1, 0) & " " & DispString(dt.Rows(i)("前住所２"), 1, 0)

                    ' The two previous-address parts, joined by a space, are cut to their first 50
                    ' characters.
                    mDataRow.Item("lp_ad") = VB.Left(str住所, 50)

                    ' The notification date is used when it is 1 or more; a notification date of 0
                    ' falls back to the move-in date.
                    date_temp = IIf(DispNumber(dt.Rows(i)("転入届出日")) < 1, DispNumber(dt.Rows(i)("転入日")), DispNumber(dt.Rows(i)("転入届出日")))

                    mDataRow.Item("lp_jday") = AppGlobal.Format.ToJP(AppGlobal.Format.ToStringNumber(date_temp, "0000/00/00"), AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER)
                    mDataRow.Item("lp_mcity") = wk_city   '県議　21/3/18
                    mDataRow.Item("lp_yotei") = iIndex

                    mDataRow.Item("lp_tona") = DispString(dt.Rows(i)("前住所自治体コード"), 1, 0)
                    ' Check lists move the date into lp_kday and leave lp_jday blank. They also
                    ' carry a second barcode and get further columns from setKakuninListData.
                    If pReportKind <> mReportKind.通知書_照会回答書 Then
                        'チェックリスト用
                        mDataRow.Item("lp_jr") = "転入"
                        mDataRow.Item("lp_kday") = mDataRow.Item("lp_jday")
                        mDataRow.Item("lp_jday") = ""
                        mDataRow.Item("lp_sday") = AppGlobal.Format.ToJP(p_sDayVal)
                        mDataRow.Item("lp_tj") = MakeBarCode(strWork, True)
                        setKakuninListData(dt.Rows(i), mDataRow)
                    End If

                    ' This is the 1-based page number within the group: with 10 rows per page, the
                    ' 24th row (iTenNo 23) gets 23 \ 10 + 1 = 3.
                    mDataRow.Item("lp_jrna") = iTenNo \ iTenCount + 1
                    ' Group number; the first group is 0.
                    mDataRow.Item("lp_pj") = CInt(iTemp)
                    mDataRow.Item("lp_muban") = sMuban
                    mDataRow.Item("lp_tenad") = sTenAd

                    mDataTable.Rows.Add(mDataRow)
                    iTenNo = iTenNo + 1
                End If
            End If
        Next i
        '********************************************************
        '異動データ取得(名前、郵便番号、住所) ここまで
        '********************************************************

        'グリッドバーを更新
        j_bar.Value = 90
        '更新
        Dim oleCB As OleDb.OleDbCommandBuilder
        Dim iUpdate As Integer
        oleCB = New OleDb.OleDbCommandBuilder(mAdapter)
        iUpdate = 0
        ' The command builder derives an INSERT from the adapter's SELECT. Update writes the rows
        ' added above and returns how many were written, which becomes this function's result.
        iUpdate = mAdapter.Update(mDataSet, F_TEMP_TBL)

        'ADOクラス生成
        mDataTable.Clear()
        ' Reloads the work table from the MDB after the write.
        mAdapter.Fill(mDataSet, F_TEMP_TBL)
        mDataTable = mDataSet.Tables(F_TEMP_TBL)
        '行数
        lRow1 = iUpdate

        oleCB.Dispose()
        Cmd.Dispose()
        dt.Dispose()

        '終了
        j_bar.Value = 100

        Return lRow1
    End Function
    '********************************************************************************
    '転送ボタン処理
    '
    '引数　　：なし
    '戻り値　：なし
    '履歴　　：新規作成　H13/04/XX
    '　　　　：スレッド処遇中対応　H13/10/01
    '********************************************************************************
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_1.Click, _Command2_0.Click, _CommandList_1.Click, _CommandList_0.Click
        ' Any runtime error jumps to Err_Renamed, which picks its message from errorNo.
        On Error GoTo Err_Renamed

        Dim iRet As Integer

        Dim oleCB As OleDb.OleDbCommandBuilder
        Dim Cmd As OleDb.OleDbCommand

        Dim c_kanno As String = "" 'H16/12/12
        Dim c_sikutyouson As String = "" 'H16/12/12
        Dim wCitycode As String = ""

        Dim iWork_kuName As String
        Dim oWork_kuName As String
        Dim TempWhere As String
        Dim DspWhere As String
        Dim strTemp As String
        Dim ReportKind As mReportKind
        Dim Report_Name As String = ""
        Dim CmdIndex As Short


        ' The two buttons of each pair differ only in CmdIndex, which is passed to AcPrint. The
        ' tuuti option picks Repo_Name or Repo2_Name; for list buttons, the kaipage option picks
        ' grouping by municipality or by polling district.
        Select Case True
            Case eventSender.Equals(_Command2_0)
                CmdIndex = 0
                ReportKind = mReportKind.通知書_照会回答書
                If _opt_syurui_tuuti.Checked Then
                    Report_Name = Repo_Name
                Else
                    Report_Name = Repo2_Name
                End If
            Case eventSender.Equals(_Command2_1)
                CmdIndex = 1
                ReportKind = mReportKind.通知書_照会回答書
                If _opt_syurui_tuuti.Checked Then
                    Report_Name = Repo_Name
                Else
                    Report_Name = Repo2_Name
                End If
            Case eventSender.Equals(_CommandList_0)
                CmdIndex = 0
                If _opt_kaipage_sikutyouson.Checked Then
                    ReportKind = mReportKind.確認リスト_市区町村別
                    Report_Name = RepoListCity_Name
                Else
                    ReportKind = mReportKind.確認リスト_投票区別
                    Report_Name = RepoListTou_Name
                End If
            Case eventSender.Equals(_CommandList_1)
                CmdIndex = 1
                If _opt_kaipage_sikutyouson.Checked Then
                    ReportKind = mReportKind.確認リスト_市区町村別
                    Report_Name = RepoListCity_Name
                Else
                    ReportKind = mReportKind.確認リスト_投票区別
                    Report_Name = RepoListTou_Name
                End If
        End Select


        'マウスカーソルを砂時計へ
        Cursor.Current = Cursors.WaitCursor
        'コマンドボタン使用不許可
        Me.Enabled = False

        'イベント処理中にエラーが発生するとエラー処理ルーチンが呼ばれる
        errorNo = 1


        '印刷用MDBのファイル名を決定
        PrnDbName = GetTempName()
        '印刷用MDBを複写　既に有る時は削除
        If Dir(PrnDbName) <> "" Then Kill(PrnDbName)
        ' Each run starts from a fresh copy of the template MDB under a temporary name, replacing
        ' any file already there.
        FileCopy(My.Application.Info.DirectoryPath & "\RPT\printdborg1.mdb", PrnDbName)

        mDatabase = New clsOperateMDB
        mDatabase.OpenConnection(PrnDbName)

        '印刷の対象となるデータがない時にメッセージを出すため
        '報チェック必要な項目(抽出データが１件もないとき)
        If _opt_syurui_tuuti.Checked Then
            '通知書用抽出関数
            iRet = Get_PrintData(ReportKind)
        Else
            '照合依頼用抽出関数
            iRet = Get_PrintData2(ReportKind)
            ' Only on the Get_PrintData2 path are c_kanno and c_sikutyouson filled from the local
            ' municipality. On the Get_PrintData path they stay empty, so lp_wk2 and lp_wk3 are
            ' written blank.
            If iRet Then
                wCitycode = GetCityData(DispNumber(AppGlobal.System.LocalCode), c_kanno, c_sikutyouson)
            End If
        End If

        ' Nothing was extracted: restore the cursor and form, close the print MDB and stop before
        ' the header is written or anything is printed.
        If iRet = 0 Then  '選挙Noでチェック
            'マウスカーソルを元に戻す
            Cursor.Current = Cursors.Arrow
            'グリッドバーを更新
            job_msg.Text = "印刷の対象となるデータは有りませんでした。"
            job_msg.Refresh()
            j_bar.Value = 0
            mDatabase.mConnection.Close()
            'コマンドボタン使用許可
            Me.Enabled = True
            Exit Sub
        End If

        ' The first part of the condition text depends on the tab: the polling-district range in
        ' upper case, or the electoral and counting district names.
        If SSTab2.SelectedIndex = 0 Then '通知
            DspWhere = "(投票区：" & StrConv(_i_tok_0.Text, VbStrConv.Uppercase) & "～" & StrConv(_i_tok_1.Text, VbStrConv.Uppercase) & ") "
        Else
            'リスト
            If _CmbKu_0.SelectedIndex > 0 Then
                ' Item text from the fifth character onward is used; index 0 counts as no
                ' selection.
                iWork_kuName = Trim(Mid(VB6.GetItemString(_CmbKu_0, _CmbKu_0.SelectedIndex), 5))
            Else
                iWork_kuName = "指定なし"
            End If
            iWork_kuName = "選挙区：" & iWork_kuName

            If _CmbKu_1.SelectedIndex > 0 Then
                oWork_kuName = Trim(Mid(VB6.GetItemString(_CmbKu_1, _CmbKu_1.SelectedIndex), 5))
            Else
                oWork_kuName = "指定なし"
            End If
            oWork_kuName = "開票区：" & oWork_kuName

            DspWhere = "(" & iWork_kuName & "　" & oWork_kuName & ")"
        End If

        ' The date range is appended to the condition text whichever tab is shown.
        TempWhere = "(処理日：" & AppGlobal.Format.ToJP(_i_day_0.Text, AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER) & "～" & AppGlobal.Format.ToJP(_i_day_1.Text, AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER) & ") "

        strTemp = i_day_soufu.Text


        'ADOテーブルオープン
        mDataTable.Clear()
        ' snk_com receives a single header row keyed by mstrKey_通知, holding the condition text,
        ' the sending date and fixed print items.
        MySql = "SELECT * FROM snk_com;"
        Cmd = New OleDb.OleDbCommand(MySql, mDatabase.mConnection)
        mAdapter.SelectCommand = Cmd
        mAdapter.Fill(mDataSet, "snk_com")
        mDataTable = mDataSet.Tables("snk_com")

        mDataRow = mDataTable.NewRow()
        mDataRow.Item("lp_key") = mstrKey_通知
        mDataRow.Item("lp_wk1") = DspWhere & TempWhere
        mDataRow.Item("lp_wk4") = strTemp

        '手交方法を追加 H13/05/11
        mDataRow.Item("lp_wk5") = "投　　票　　方　　法"

        mDataRow.Item("lp_wk6") = i_go.Text.Trim

        '12/7→不具合報告･･･2ヶ所
        mDataRow.Item("lp_wk2") = c_kanno
        mDataRow.Item("lp_wk3") = c_sikutyouson

        '追加
        mDataTable.Rows.Add(mDataRow)

        ' On the Get_PrintData path errorNo is still 3 here, so a failure saving this header is
        ' reported as a data-write error.
        oleCB = New OleDb.OleDbCommandBuilder(mAdapter)
        iRet = mAdapter.Update(mDataSet, "snk_com")
        oleCB.Dispose()
        Cmd.Dispose()

        'マウスカーソルを元に戻す
        Cursor.Current = Cursors.Arrow

        'グリッドバーを更新
        j_bar.Value = 0
        job_msg.Text = "転送中・・・"
        job_msg.Refresh()

        'イベント処理中にエラーが発生するとエラー処理ルーチンが呼ばれる
        errorNo = 4

        'レポート印刷
        AcPrint(Report_Name, CmdIndex, 1)

        ' The print connection is closed only after AcPrint returns.
        mDatabase.mConnection.Close()

        '進捗バークリア
        job_msg.Text = ""
        job_msg.Refresh()
        'コマンドボタン使用許可
        Me.Enabled = True

        ' The normal path leaves here, before the Err_Renamed label.
        On Error GoTo 0
        Exit Sub

Err_Renamed:

        ' errorNo 1 covers work on the print MDB before the roll query, 2 the roll query, 3
        ' writing rows, and 4 printing. Every case closes the print connection, and the form is
        ' re-enabled afterwards.
        Select Case errorNo
            Case 1
                ShowErrorBox(AppGlobal.User, "印刷用MDB操作中にエラーが発生しました。")
                If mDatabase IsNot Nothing AndAlso mDatabase.mConnection IsNot Nothing Then
                    mDatabase.mConnection.Close()
                End If
            Case 2
                ' The failing SQL text is included in the message when MySql is set.
                If MySql <> "" Then
                    ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。('" & MySql & "')")
                Else
                    ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。")
                End If
                mDatabase.mConnection.Close()
            Case 3
                ShowErrorBox(AppGlobal.User, "印刷データ書込み中にエラーが発生しました。")
                mDatabase.mConnection.Close()
            Case 4
                ShowErrorBox(AppGlobal.User, "印刷処理中にエラーが発生しました。")
                mDatabase.mConnection.Close()
        End Select

        'コマンドボタン使用許可
        Me.Enabled = True
        On Error GoTo 0

    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub


    Private Sub _39_二重登録通知書_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Sets the shared frm_sw flag to 1 each time this form is activated.
        frm_sw = 1
    End Sub

    Private Sub _39_二重登録通知書_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'メッセージボックス表示がある場合に設定
        DisposeErrorBox()
    End Sub
End Class
