' Counts rows of 投票情報 (and of 署名簿情報 in the Excel path) per receipt date, time bucket and 性別 code,
' shows them in the cnt_lst grid and prints them. Printing goes either through a report database
' written with OleDb (cnt_all or cnt_all_put, then LST_prin or LST_prin_all) or through Excel (the
' _ToExcel methods and cnt_all_FoldAll). The i_honcd value chooses the path: "AA" loops over
' places, "BB" runs the period report, and any other code tallies one place. Fields carry state
' between steps: mDatabase and mDataSet hold the report file, MySql the last SQL, errorNo the
' stage reached, and ALLPutFlg and ALLPutCnt a batch run. Option Compare Text makes every VB
' string comparison here ignore letter case.
Option Compare Text

Imports System.IO
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class _22_時間別投票状況
    Inherits Mirenia.帳票_Basis

    ''' <summary>
    ''' w_na and wk_in have 21 slots (indexes 0 to 20), filled by cnt_bunkatu. The header builders
    ''' put w_na(P_i) and two spaces in front of the place text only when P_i is not 0.
    ''' </summary>
    Dim w_na(20) As String
    Dim wk_in(20) As String
    ''' <summary>
    ''' Names the report-file table that the last tally wrote to: "lp_tim" after cnt_all and
    ''' "lp_tim_all" after cnt_all_put. LST_prin and LST_prin_all refill this table after they add
    ''' their header row.
    ''' </summary>
    Dim F_TEMP_TBL As String
    ''' <summary>
    ''' Holds the last SQL text built in most methods. The error handlers append it to their
    ''' message, so a failing query can be shown as it was sent.
    ''' </summary>
    Dim MySql As String
    ''' <summary>
    ''' Connection to the report file opened by cnt_all or cnt_all_put. The print methods and the
    ''' error handlers close mConnection when they finish.
    ''' </summary>
    Dim mDatabase As clsOperateMDB
    ''' <summary>
    ''' The adapter, data set, table and row are shared by the tally and print methods. Each step
    ''' points SelectCommand at a table, fills it into mDataSet by name, adds rows and writes them
    ''' back through an OleDbCommandBuilder.
    ''' </summary>
    Dim mAdapter As New System.Data.OleDb.OleDbDataAdapter()
    Dim mDataSet As New DataSet()
    Dim mDataTable As New DataTable()
    Dim mDataRow As DataRow
    Public p_sDay As String = "" '選挙の投票日
    Public p_sDayVal As DateTime = DateTime.MinValue '選挙の投票日
    Public p_S_kaisi As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Election list indexed by sen_na.SelectedIndex. It supplies ExecuteDay for 執行日, ID for 選挙ID,
    ''' and KindCodeString for reloading the 開票区 combos.
    ''' </summary>
    Private SenkyoInf() As Mirenia.ElectionData
    Private mSenCNT As Short
    ''' <summary>
    ''' Place master loaded in Load, with an extra "00" row inserted at index 0. The i_honcd combo
    ''' and both batch loops read their places from it.
    ''' </summary>
    Private 受付場所マスタ As DataTable = Nothing
    ''' <summary>
    ''' Stage marker raised as a run advances: 1 setup, 2 data fetch, 3 writing or aggregation, 4
    ''' printing. The error handlers choose their message from the value reached.
    ''' </summary>
    Private errorNo As Short

    ''' <summary>
    ''' ALLPutFlg is True only while Command2_Click runs the "AA" batch, and
    ''' i_honcd_SelectedIndexChanged ignores selection changes while it is set. ALLPutCnt counts the
    ''' places, or runs, that produced data.
    ''' </summary>
    Private ALLPutFlg As Boolean
    Private ALLPutCnt As Integer
    ''' <summary>
    ''' Template names that UseExcel receives and that the print methods combine with
    ''' GetXlsDirectoryPath. excelBase and excelBasePart hold the same file name.
    ''' </summary>
    Private excelBase As String = "時間別投票状況期日前.xls"
    Private excelBasePart As String = "時間別投票状況期日前.xls"
    Private excelBase_FoldAll As String = "期日前投票集計表_時間別投票数.xls"
    ''' <summary>
    ''' Rows of 速報集計時刻マスタ, with CodeI as Byte and DataD as DateTime, loaded in Load. They define
    ''' both the grid columns of SetDispColumn(False) and the time-code buckets of CaseWhenOnTime.
    ''' </summary>
    Private timeTable As DataTable
    ''' <summary>
    ''' "00" serves two roles. As a place code it selects all places through the &gt;= '00' filters.
    ''' As a Format pattern it pads an hour to two digits, e.g. Format(8, "00") gives "08" for
    ''' column lp_m08.
    ''' </summary>
    Private Const mPlaceCode_All As String = "00"

    ''' <summary>
    ''' Tallies one place into report table lp_tim and into the grid, using the fixed 8-to-20 column
    ''' layout. It returns False when no election is chosen or no dates are found. It returns True
    ''' otherwise, including when no place is selected, in which case it does nothing. Three queries
    ''' run in order: the distinct receipt dates, then hourly counts from 投票日 and 投票処理日時, then
    ''' hourly counts from 不在受理日 and 不在受理処理日時. The option buttons decide which of the last two run.
    ''' </summary>
    Public Function cnt_all(ByRef sw_mod As Short, ByRef P_i As Short) As Boolean

        Dim i As Integer

        Dim lp As Integer
        Dim lp2 As Integer
        Dim day_rec As String
        Dim NowDate As Date = Nothing
        Dim p_max As Integer

        Dim senkyo_id As String

        Dim wk_mpe As Integer
        Dim wk_wpe As Integer
        Dim lp_wk_m As Integer
        Dim lp_wk_w As Integer

        Dim upd_rec As Integer
        Dim SimDateFrom As Integer

        Dim DataKugiri As Boolean

        Dim TARRAY(-1) As 時間別投票

        Dim sqlCmdBd As OleDb.OleDbCommandBuilder
        Dim Cmd_SQL As OleDb.OleDbCommand
        Dim 開票時(,) As Integer

        Dim w_cd As String

        Dim dt As DataTable = Nothing

        cnt_all = True

        '----------------------------------------------------
        '   選挙が未定の場合の処理
        '----------------------------------------------------
        If Trim(sen_na.Text) = "" Then
            ShowInformationBox(Me, "選挙を指定して下さい")
            cnt_all = False
        ElseIf i_honcd.SelectedIndex <> -1 Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            cnt_lst.Rows.Clear()
            cnt_lst.Rows.Add(1)
            errorNo = 1

            DataKugiri = True
            ' PrnDbName names the report file that mDatabase opens, and the lp_tim table written
            ' further down lives in that file.
            PrnDbName = CreateReportFile("printdborg5")
            mDatabase = New clsOperateMDB()
            mDatabase.OpenConnection(PrnDbName)

            j_bar.Value = 5
            job_msg.Text = "集計処理（１）・・・"
            job_msg.Refresh()

            '----------------------------------------------------
            '   印刷用MDB操作処理
            '----------------------------------------------------
            errorNo = 2
            w_cd = i_honcd.SelectedValue
            NowDate = SenkyoInf(sen_na.SelectedIndex).ExecuteDay
            senkyo_id = SenkyoInf(sen_na.SelectedIndex).ID.ToString


            '----------------------------------------------------
            '   集計データの取出し処理　　↓

            If _Opt_kbn_0.Checked = True Then
                ' First query: the distinct receipt dates. _Opt_kbn_0 reads 投票日 and _Opt_kbn_1
                ' reads 不在受理日. _Opt_kbn_2 takes 不在受理日 when it is set and falls back to 投票日, using
                ' CASE on SQL Server and IIf on Jet.
                MySql = "SELECT DISTINCT 投票情報.投票日 AS 受領日"
            ElseIf _Opt_kbn_1.Checked = True Then
                MySql = "SELECT DISTINCT 投票情報.不在受理日 AS 受領日"
            ElseIf _Opt_kbn_2.Checked = True Then
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    MySql = "SELECT DISTINCT"
                    MySql &= " 受領日 = "
                    MySql &= " CASE "
                    MySql &= " WHEN 投票情報.不在受理日 IS NULL THEN 投票情報.投票日"
                    MySql &= " ELSE 投票情報.不在受理日"
                    MySql &= " END "
                Else
                    MySql = "SELECT DISTINCT"
                    MySql &= " IIf(IsNull(投票情報.不在受理日), 投票情報.投票日, 投票情報.不在受理日) AS 受領日"
                End If
            End If
            '----------------------------------------------------
            '   集計データの取出し処理　　↑

            MySql &= " FROM 投票情報"
            ' The register is joined here only for PluralWard, because only the 投票区コード filter
            ' further down reads from it.
            If AppGlobal.System.PluralWard Then
                MySql &= " LEFT JOIN 選挙人台帳"
                MySql &= " ON 投票情報.個人番号 = 選挙人台帳.個人番号"
                MySql &= " AND 投票情報.名簿区分 = 選挙人台帳.名簿区分"
                MySql &= " AND 投票情報.執行日 = 選挙人台帳.執行日"
            End If
            MySql &= " WHERE "

            ' With the "00" code the filter becomes >= '00', which matches every place code that
            ' sorts at or above "00" as text. Any other code must match exactly. Under _Opt_kbn_2
            ' a match on either place column is enough.
            Select Case w_cd
                Case mPlaceCode_All
                    If _Opt_kbn_0.Checked = True Then
                        MySql &= " 投票情報.投票場所>='" & w_cd & "'"
                    ElseIf _Opt_kbn_1.Checked = True Then
                        MySql &= " 投票情報.不在受理場所>='" & w_cd & "'"
                    ElseIf _Opt_kbn_2.Checked = True Then
                        MySql &= " (投票情報.投票場所>='" & w_cd & "' OR " & " 投票情報.不在受理場所>='" & w_cd & "')"
                    End If
                Case Else
                    If _Opt_kbn_0.Checked = True Then
                        MySql &= " 投票情報.投票場所='" & w_cd & "'"
                    ElseIf _Opt_kbn_1.Checked = True Then
                        MySql &= " 投票情報.不在受理場所='" & w_cd & "'"
                    ElseIf _Opt_kbn_2.Checked = True Then
                        MySql &= " (投票情報.投票場所='" & w_cd & "' OR " & " 投票情報.不在受理場所='" & w_cd & "')"
                    End If

            End Select
            MySql &= " AND 投票情報.執行日=" & GetSqlDayValue(NowDate)
            MySql &= " AND 投票情報.選挙ID=" & senkyo_id
            MySql &= " AND 投票情報.取消日時 IS NULL"

            ' Record filters per option: 受付区分 '01' with 投票状態 '6', or '11' with '1' or '2', or the
            ' union of both pairs.
            If _Opt_kbn_0.Checked = True Then
                MySql &= " AND 投票情報.受付区分='01'"
                MySql &= " AND 投票情報.投票状態='6'"
            ElseIf _Opt_kbn_1.Checked = True Then
                MySql &= " AND 投票情報.受付区分='11'"
                MySql &= " AND 投票情報.投票状態 IN ('1','2')"
            Else
                MySql &= " AND 投票情報.受付区分 IN ('01','11')"
                MySql &= " AND 投票情報.投票状態 IN ('1','2','6')"
            End If

            If AppGlobal.System.PluralWard Then
                ' MakeTok builds the IN list from the two 開票区 combos. An empty result leaves the
                ' query without a 投票区コード filter.
                Dim kuArray As String = Mirenia.MakeTok(_CmbKu_0, _CmbKu_1)
                If kuArray <> "" Then
                    MySql &= " AND 選挙人台帳.投票区コード IN (" & kuArray & ")"
                End If
            End If

            ' SQL Server sorts by the 受領日 alias. Jet sorts by the column for the single-source
            ' options and leaves _Opt_kbn_2 unsorted, which the DataView sort further down puts in
            ' order.
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                MySql &= " ORDER BY 受領日;"
            ElseIf _Opt_kbn_0.Checked = True Then
                MySql &= " ORDER BY 投票情報.投票日;"
            ElseIf _Opt_kbn_1.Checked = True Then
                MySql &= " ORDER BY 投票情報.不在受理日;"
            ElseIf _Opt_kbn_2.Checked = True Then
                MySql &= ";"
            End If

            dt = AppGlobal.DB.GetDataTable(MySql)

            ' The grid gets one row per date plus one more, which the totals row uses after the
            ' loop.
            cnt_lst.Rows.Clear()
            cnt_lst.Rows.Add(dt.Rows.Count + 1)
            ' With no dates the connection is closed here and the method returns False, which
            ' LST_prin treats as nothing to print.
            If dt.Rows.Count = 0 Then
                j_bar.Value = 0
                job_msg.Text = "カウントの対象となるデータがないか、選挙が指定されておりません。"
                job_msg.Refresh()
                Cursor.Current = System.Windows.Forms.Cursors.Arrow
                If Not mDatabase Is Nothing Then
                    mDatabase.mConnection.Close()
                End If
                dt.Dispose()
                cnt_all = False
                Exit Function
            End If

            ' TARRAY is filled in the view's order, so the dv.Sort below puts the Jet _Opt_kbn_2
            ' dates in ascending order, and the grid rows follow that order.
            Dim dv As DataView = dt.DefaultView
            If _Opt_kbn_2.Checked And _
              (AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble) And _
               dt.Rows.Count > 1 Then
                dv.Sort = "受領日"
            End If

            ' One element per date. Slots 0 to 23 of lp_m and lp_w take the counts per hour, and
            ' slot 24 takes the running total for the date. lp_tday is the key that the count rows
            ' are matched on below.
            ReDim TARRAY(dt.Rows.Count - 1)
            For lp = 0 To TARRAY.GetUpperBound(0)
                ReDim TARRAY(lp).lp_m(24)
                ReDim TARRAY(lp).lp_w(24)
                TARRAY(lp).lp_tday = DispDate(dv(lp)("受領日"), False)
                TARRAY(lp).lp_sen = senkyo_id
            Next

            '----------------------------------------------------

            j_bar.Value = 20
            job_msg.Text = "集計処理（２）・・・"
            job_msg.Refresh()

            '----------------------------------------------------
            '   集計データの取出し処理　　↓
            If _Opt_kbn_0.Checked = True Or _
               _Opt_kbn_2.Checked = True Then
                ' Second query, for _Opt_kbn_0 and _2: counts per date, hour and 性別. The hour is
                ' the first two characters of the time text, e.g. 09:41:05 gives "09", the slot
                ' for hour 9.
                MySql = "SELECT DISTINCT 投票情報.投票日 AS 受領日"
                MySql &= ",投票情報.選挙ID"
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    MySql &= ",LEFT(convert(char,投票情報.投票処理日時,114),2) AS 投票時"
                ElseIf AppGlobal.DB.Kind = DatabaseKind.MdbJet Or _
                       AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                    MySql &= ",Format(投票情報.投票処理日時, 'HH') AS 投票時"
                End If
                MySql &= ",選挙人台帳.性別, COUNT(投票情報.個人番号) AS TCNT"
                MySql &= ""
                MySql &= " FROM 投票情報 LEFT JOIN 選挙人台帳"
                MySql &= " ON 投票情報.個人番号 = 選挙人台帳.個人番号"
                MySql &= " AND 投票情報.名簿区分 = 選挙人台帳.名簿区分"
                MySql &= " AND 投票情報.執行日 = 選挙人台帳.執行日"
                MySql &= " WHERE "

                ' This place filter always reads 投票場所, under _Opt_kbn_2 as well.
                Select Case w_cd
                    Case mPlaceCode_All
                        MySql &= " 投票情報.投票場所>='" & w_cd & "'"
                    Case Else
                        MySql &= " 投票情報.投票場所='" & w_cd & "'"

                End Select
                MySql &= " AND 投票情報.執行日=" & GetSqlDayValue(NowDate)
                MySql &= " AND 投票情報.選挙ID=" & senkyo_id
                MySql &= " AND 投票情報.取消日時 IS NULL"
                MySql &= " AND 投票情報.受付区分='01'"
                MySql &= " AND 投票情報.投票状態='6'"
                If AppGlobal.System.PluralWard Then
                    Dim kuArray As String = Mirenia.MakeTok(_CmbKu_0, _CmbKu_1)
                    If kuArray <> "" Then
                        MySql &= " AND 選挙人台帳.投票区コード IN (" & kuArray & ")"
                    End If
                End If
                ' GROUP BY repeats the hour expression because a SELECT alias cannot be grouped on
                ' by name. Each combination of date, 選挙ID, hour and 性別 then appears once.
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    MySql &= " GROUP BY 投票情報.投票日,選挙ID,LEFT(convert(char,投票情報.投票処理日時,114),2),性別;"
                ElseIf AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                    MySql &= " GROUP BY 投票情報.投票日,選挙ID,Format(投票情報.投票処理日時, 'HH'),性別;"
                End If

                dt = AppGlobal.DB.GetDataTable(MySql)

                ' Nested scan: every count row is compared with every date. 性別 1 fills lp_m and 性別
                ' 2 fills lp_w, and rows whose DispNumber(性別) is neither 1 nor 2 add nothing. The
                ' hour slot is assigned rather than added because this pass runs first and each
                ' group appears once. Slot 24 still accumulates.
                For lp = 0 To TARRAY.GetUpperBound(0)
                    For i = 0 To dt.Rows.Count - 1
                        If TARRAY(lp).lp_tday = DispDate(dt.Rows(i).Item("受領日"), False) Then
                            If DispNumber(dt.Rows(i).Item("性別")) = 1 Then
                                TARRAY(lp).lp_m(CShort(DispNumber(dt.Rows(i).Item("投票時")))) = DispNumber(dt.Rows(i).Item("TCNT"))
                                TARRAY(lp).lp_m(24) = TARRAY(lp).lp_m(24) + DispNumber(dt.Rows(i).Item("TCNT"))
                            ElseIf DispNumber(dt.Rows(i).Item("性別")) = 2 Then
                                TARRAY(lp).lp_w(CShort(DispNumber(dt.Rows(i).Item("投票時")))) = DispNumber(dt.Rows(i).Item("TCNT"))
                                TARRAY(lp).lp_w(24) = TARRAY(lp).lp_w(24) + DispNumber(dt.Rows(i).Item("TCNT"))
                            End If
                        End If
                    Next
                Next
            End If
            '   集計データの取出し処理　　↑
            '----------------------------------------------------


            '   集計データの取出し処理　　↓
            If _Opt_kbn_1.Checked = True Or _
               _Opt_kbn_2.Checked = True Then
                ' Third query, for _Opt_kbn_1 and _2, keyed on 不在受理日 and 不在受理処理日時. 投票状態<='2'
                ' compares text, so it takes any code that sorts at or below '2'.
                MySql = "SELECT DISTINCT 投票情報.不在受理日 AS 受領日"
                MySql &= ",投票情報.選挙ID"
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    MySql &= ",LEFT(convert(char,投票情報.不在受理処理日時,114),2) AS 投票時"
                ElseIf AppGlobal.DB.Kind = DatabaseKind.MdbJet Or _
                       AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                    MySql &= ",Format(投票情報.不在受理処理日時, 'HH') AS 投票時"
                End If
                MySql &= ",選挙人台帳.性別, COUNT(投票情報.個人番号) AS TCNT"
                MySql &= ""
                MySql &= " FROM 投票情報 LEFT JOIN 選挙人台帳"
                MySql &= " ON 投票情報.個人番号 = 選挙人台帳.個人番号"
                MySql &= " AND 投票情報.名簿区分 = 選挙人台帳.名簿区分"
                MySql &= " AND 投票情報.執行日 = 選挙人台帳.執行日"
                MySql &= " WHERE "

                Select Case w_cd
                    Case mPlaceCode_All
                        MySql &= " 投票情報.不在受理場所>='" & w_cd & "'"
                    Case Else
                        MySql &= " 投票情報.不在受理場所='" & w_cd & "'"

                End Select
                MySql &= " AND 投票情報.執行日=" & GetSqlDayValue(NowDate)
                MySql &= " AND 投票情報.選挙ID=" & senkyo_id
                MySql &= " AND 投票情報.取消日時 IS NULL"
                MySql &= " AND 投票情報.受付区分='11'"
                MySql &= " AND 投票情報.投票状態<='2'"
                If AppGlobal.System.PluralWard Then
                    Dim kuArray As String = Mirenia.MakeTok(_CmbKu_0, _CmbKu_1)
                    If kuArray <> "" Then
                        MySql &= " AND 選挙人台帳.投票区コード IN (" & kuArray & ")"
                    End If
                End If
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    MySql &= " GROUP BY 投票情報.不在受理日,選挙ID,LEFT(convert(char,投票情報.不在受理処理日時,114),2),性別;"
                ElseIf AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                    MySql &= " GROUP BY 投票情報.不在受理日,選挙ID,Format(投票情報.不在受理処理日時, 'HH'),性別;"
                End If

                dt = AppGlobal.DB.GetDataTable(MySql)

                ' This pass adds onto the hour slots, so under _Opt_kbn_2 both sources sum. If the
                ' second query left lp_m(9) at 5 and this one has 3 for the same date and hour,
                ' lp_m(9) ends at 8 and lp_m(24) grows by 3.
                For lp = 0 To TARRAY.GetUpperBound(0)
                    For i = 0 To dt.Rows.Count - 1
                        If TARRAY(lp).lp_tday = DispDate(dt.Rows(i).Item("受領日"), False) Then
                            If DispNumber(dt.Rows(i).Item("性別")) = 1 Then
                                TARRAY(lp).lp_m(CShort(DispNumber(dt.Rows(i).Item("投票時")))) _
                                = TARRAY(lp).lp_m(CShort(DispNumber(dt.Rows(i).Item("投票時")))) _
                                + DispNumber(dt.Rows(i).Item("TCNT"))
                                TARRAY(lp).lp_m(24) = TARRAY(lp).lp_m(24) + DispNumber(dt.Rows(i).Item("TCNT"))
                            ElseIf DispNumber(dt.Rows(i).Item("性別")) = 2 Then
                                TARRAY(lp).lp_w(CShort(DispNumber(dt.Rows(i).Item("投票時")))) _
                                = TARRAY(lp).lp_w(CShort(DispNumber(dt.Rows(i).Item("投票時")))) _
                                + DispNumber(dt.Rows(i).Item("TCNT"))
                                TARRAY(lp).lp_w(24) = TARRAY(lp).lp_w(24) + DispNumber(dt.Rows(i).Item("TCNT"))
                            End If
                        End If
                    Next
                Next
            End If
            '   集計データの取出し処理　↑
            '----------------------------------------------------

            j_bar.Value = 40
            job_msg.Text = "集計処理（３）・・・"
            job_msg.Refresh()

            '----------------------------------------------------
            '   印刷用MDBオープン処理
            '----------------------------------------------------
            F_TEMP_TBL = "lp_tim"

            mDataTable.Clear()

            ' Filling lp_tim gives mDataSet the table's schema, so NewRow below has the lp_*
            ' columns and Update can insert the added rows.
            MySql = "SELECT * FROM " & F_TEMP_TBL & ";"

            Cmd_SQL = New OleDb.OleDbCommand(MySql, mDatabase.mConnection)

            mAdapter.SelectCommand = Cmd_SQL

            mAdapter.Fill(mDataSet, F_TEMP_TBL)

            mDataTable = mDataSet.Tables(F_TEMP_TBL)

            errorNo = 3

            ' One report row per date. Hours 0 to 7 collapse into lp_m07 and lp_w07, hours 8 to 19
            ' get one column each (lp_m08 to lp_m19), and hours 20 to 23 collapse into lp_m20 and
            ' lp_w20.
            For lp = 0 To TARRAY.GetUpperBound(0)
                mDataRow = mDataTable.NewRow()
                mDataRow("lp_tday") = AppGlobal.Format.ToGG(TARRAY(lp).lp_tday, "yyyyMMdd")
                mDataRow("lp_sen") = TARRAY(lp).lp_sen

                mDataRow("lp_m07") = TARRAY(lp).lp_m(0) + TARRAY(lp).lp_m(1) + TARRAY(lp).lp_m(2) + TARRAY(lp).lp_m(3) + TARRAY(lp).lp_m(4) + TARRAY(lp).lp_m(5) + TARRAY(lp).lp_m(6) + TARRAY(lp).lp_m(7)
                mDataRow("lp_w07") = TARRAY(lp).lp_w(0) + TARRAY(lp).lp_w(1) + TARRAY(lp).lp_w(2) + TARRAY(lp).lp_w(3) + TARRAY(lp).lp_w(4) + TARRAY(lp).lp_w(5) + TARRAY(lp).lp_w(6) + TARRAY(lp).lp_w(7)
                For i = 8 To 19
                    mDataRow("lp_m" & Format(i, mPlaceCode_All)) = TARRAY(lp).lp_m(i)
                    mDataRow("lp_w" & Format(i, mPlaceCode_All)) = TARRAY(lp).lp_w(i)
                Next i
                mDataRow("lp_m20") = TARRAY(lp).lp_m(20) + TARRAY(lp).lp_m(21) + TARRAY(lp).lp_m(22) + TARRAY(lp).lp_m(23)
                mDataRow("lp_w20") = TARRAY(lp).lp_w(20) + TARRAY(lp).lp_w(21) + TARRAY(lp).lp_w(22) + TARRAY(lp).lp_w(23)
                mDataRow("lp_wk") = AppGlobal.Format.ToJP(TARRAY(lp).lp_tday, AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER)

                mDataTable.Rows.Add(mDataRow)

            Next

            j_bar.Value = 60

            ' The command builder derives its INSERT from the adapter's current SelectCommand,
            ' SELECT * FROM lp_tim. Update then writes the rows added above and returns how many
            ' it wrote.
            sqlCmdBd = New System.Data.OleDb.OleDbCommandBuilder(mAdapter)
            upd_rec = mAdapter.Update(mDataSet, F_TEMP_TBL)

            ' After the insert the table is cleared and refilled from the file, so mDataTable
            ' holds what was stored.
            mDataTable.Clear()

            mAdapter.Fill(mDataSet, F_TEMP_TBL)

            mDataTable = mDataSet.Tables(F_TEMP_TBL)

            sqlCmdBd.Dispose()
            Cmd_SQL.Dispose()

            ' 開票時 sums every date per hour for the totals row: column 0 takes lp_m, column 1 takes
            ' lp_w and column 2 takes both.
            ReDim 開票時(24, 2)
            ' Grid placement for the fixed layout: value i goes to column i + lp2, which is i - 6.
            ' Hour 8 lands in column 2 and hour 20 in column 14. The row total goes to column
            ' p_max + lp2 + 1 = 15 and again to column 1.
            SimDateFrom = 8
            p_max = 20
            lp2 = -6
            For lp = 0 To TARRAY.GetUpperBound(0)

                cnt_lst(0, lp).Value = AppGlobal.Format.ToJP(TARRAY(lp).lp_tday, "gyy.MM.dd", EraNameTextKind.UPPER)
                lp_wk_m = 0
                lp_wk_w = 0
                ' The column for 8 also carries the hours before 8, since hours 0 to 8 are summed,
                ' and the column for 20 carries hours 20 to 23. The visible columns therefore add
                ' up to the whole day.
                For i = SimDateFrom To p_max
                    Select Case i
                        Case 8
                            wk_mpe = TARRAY(lp).lp_m(0) + TARRAY(lp).lp_m(1) + TARRAY(lp).lp_m(2) + TARRAY(lp).lp_m(3) + TARRAY(lp).lp_m(4) + TARRAY(lp).lp_m(5) + TARRAY(lp).lp_m(6) + TARRAY(lp).lp_m(7) + TARRAY(lp).lp_m(8)
                            lp_wk_m = lp_wk_m + wk_mpe
                            wk_wpe = TARRAY(lp).lp_w(0) + TARRAY(lp).lp_w(1) + TARRAY(lp).lp_w(2) + TARRAY(lp).lp_w(3) + TARRAY(lp).lp_w(4) + TARRAY(lp).lp_w(5) + TARRAY(lp).lp_w(6) + TARRAY(lp).lp_w(7) + TARRAY(lp).lp_w(8)
                            lp_wk_w = lp_wk_w + wk_wpe
                        Case 20
                            wk_mpe = TARRAY(lp).lp_m(20) + TARRAY(lp).lp_m(21) + TARRAY(lp).lp_m(22) + TARRAY(lp).lp_m(23)
                            lp_wk_m = lp_wk_m + wk_mpe
                            wk_wpe = TARRAY(lp).lp_w(20) + TARRAY(lp).lp_w(21) + TARRAY(lp).lp_w(22) + TARRAY(lp).lp_w(23)
                            lp_wk_w = lp_wk_w + wk_wpe
                        Case Else
                            wk_mpe = TARRAY(lp).lp_m(i)
                            lp_wk_m = lp_wk_m + wk_mpe

                            wk_wpe = TARRAY(lp).lp_w(i)
                            lp_wk_w = lp_wk_w + wk_wpe

                    End Select
                    ' Each cell reads total(m,w), with every number right-aligned in five places:
                    ' 12, 7 and 5 give "   12(    7,    5)".
                    day_rec = String.Format("{0,5:####0}({1,5:####0},{2,5:####0})", wk_mpe + wk_wpe, wk_mpe, wk_wpe)

                    cnt_lst(i + lp2, lp).Value = day_rec
                Next i
                ' Hours 0 to 23 of this date are added into 開票時 for the totals row. Slot 24 is not
                ' used here.
                For i = 0 To 23
                    開票時(i, 0) = 開票時(i, 0) + TARRAY(lp).lp_m(i)
                    開票時(i, 2) = 開票時(i, 2) + TARRAY(lp).lp_m(i)
                    開票時(i, 1) = 開票時(i, 1) + TARRAY(lp).lp_w(i)
                    開票時(i, 2) = 開票時(i, 2) + TARRAY(lp).lp_w(i)
                Next i
                day_rec = String.Format("{0,5:####0}({1,5:####0},{2,5:####0})", lp_wk_m + lp_wk_w, lp_wk_m, lp_wk_w)
                cnt_lst(p_max + lp2 + 1, lp).Value = day_rec

                cnt_lst(1, lp).Value = day_rec
            Next lp


            ' After the loop lp equals the number of dates, which is the index of the extra totals
            ' row, so the cells below reuse lp for that row.
            cnt_lst(0, cnt_lst.Rows.Count - 1).Value = "    計"
            lp_wk_m = 0
            lp_wk_w = 0
            For i = SimDateFrom To p_max
                Select Case i
                    Case 8
                        wk_mpe = 開票時(0, 0) + 開票時(1, 0) + 開票時(2, 0) + 開票時(3, 0) + 開票時(4, 0) + 開票時(5, 0) + 開票時(6, 0) + 開票時(7, 0) + 開票時(8, 0)
                        lp_wk_m = lp_wk_m + wk_mpe
                        wk_wpe = 開票時(0, 1) + 開票時(1, 1) + 開票時(2, 1) + 開票時(3, 1) + 開票時(4, 1) + 開票時(5, 1) + 開票時(6, 1) + 開票時(7, 1) + 開票時(8, 1)
                        lp_wk_w = lp_wk_w + wk_wpe
                    Case 20
                        wk_mpe = 開票時(20, 0) + 開票時(21, 0) + 開票時(22, 0) + 開票時(23, 0)
                        lp_wk_m = lp_wk_m + wk_mpe
                        wk_wpe = 開票時(20, 1) + 開票時(21, 1) + 開票時(22, 1) + 開票時(23, 1)
                        lp_wk_w = lp_wk_w + wk_wpe
                    Case Else
                        wk_mpe = 開票時(i, 0)
                        lp_wk_m = lp_wk_m + wk_mpe

                        wk_wpe = 開票時(i, 1)
                        lp_wk_w = lp_wk_w + wk_wpe

                End Select
                day_rec = String.Format("{0,5:####0}({1,5:####0},{2,5:####0})", wk_mpe + wk_wpe, wk_mpe, wk_wpe)
                cnt_lst(i + lp2, lp).Value = day_rec

                ' Progress runs from 68 to 80 as i goes from 8 to 20.
                j_bar.Value = 60 + i

            Next i
            day_rec = String.Format("{0,5:####0}({1,5:####0},{2,5:####0})", lp_wk_m + lp_wk_w, lp_wk_m, lp_wk_w)
            cnt_lst(p_max + lp2 + 1, cnt_lst.Rows.Count - 1).Value = day_rec
            '   ↑　注意！！   J_VRHACn01
            cnt_lst(1, cnt_lst.Rows.Count - 1).Value = day_rec


            '----------------------------------------------------

            j_bar.Value = 0
            job_msg.Text = ""
            job_msg.Refresh()


            Cursor.Current = System.Windows.Forms.Cursors.Arrow

        End If

    End Function

    ''' <summary>
    ''' Returns the distinct dates of 署名簿受付日, cut to the date by CONVERT, for rows whose 照合 equals
    ''' Sen_ID, in ascending order. Unless w_cd is "00", only one 受付場所 is kept. Sen_ID is appended
    ''' unquoted, so it must be numeric text. The column is named 受領日, which is the name the callers
    ''' read.
    ''' </summary>
    Private Function GetExistsDate(ByVal w_cd As String, ByVal w_sday As DateTime, ByVal Sen_ID As String, Optional partArea As Boolean = True) As DataTable

        MySql = "SELECT DISTINCT CONVERT(DATE, 署名簿受付日) AS 受領日 FROM 署名簿情報"
        MySql &= " WHERE 照合 = " & Sen_ID.ToString()
        If w_cd <> mPlaceCode_All Then
            MySql &= " AND 受付場所 = " & AppGlobal.DB.GetSqlString(w_cd, False)
        End If
        MySql &= " ORDER BY 1"

        Return AppGlobal.DB.GetDataTable(MySql)
    End Function

    ''' <summary>
    ''' Returns True for every fileName. Each caller takes its Excel branch when the result is True.
    ''' </summary>
    Private Function UseExcel(ByVal fileName As String) As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Excel-path tally for one place. The dates come from 署名簿情報 through GetExistsDate. The counts
    ''' come from the 署名簿情報 query and, per option, the 投票情報 queries, all merged by RestructToExcel.
    ''' The grid columns follow the timeTable codes. PrintData (ByRef) gets one element per date.
    ''' Returns False when no election is chosen or no dates exist, and True when no place is
    ''' selected or the tally completes.
    ''' </summary>
    Private Function cnt_all_ToExcel(ByRef sw_mod As Short, ByRef P_i As Short, ByRef PrintData() As 時間別投票) As Boolean
        Dim i As Integer '連番
        Dim lp As Integer '受領日リスト用
        Dim lp2 As Integer
        Dim cd As String '場所コード
        Dim day_rec As String 'LISTデータ

        Dim lp_m As Integer
        Dim lp_w As Integer
        Dim lp_mc As Integer '男件数
        Dim lp_wc As Integer '女件数
        Dim 開票時(,) As Integer
        Dim sql As String

        Dim dt As DataTable = Nothing

        If Trim(sen_na.Text) = "" Then
            ShowInformationBox(Me, "状態を指定して下さい")
            cnt_all_ToExcel = False
            Exit Function
        ElseIf i_honcd.SelectedIndex = -1 Then
            cnt_all_ToExcel = True
            Exit Function
        End If

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        cnt_lst.Rows.Clear()
        cnt_lst.Rows.Add(1)

        ' With chk_Xls clear the grid shows the fixed 8-to-20 layout, which does not match the
        ' time-code columns this method fills. The timeTable layout is therefore rebuilt first.
        If Not chk_Xls.Checked Then SetDispColumn(False)
        errorNo = 1
        If Not UseExcel(excelBase) Then
            Return False
        End If

        '----------------------------------------------------
        '   印刷用XLS操作処理
        j_bar.Value = 5
        job_msg.Text = "集計処理（１）・・・"
        job_msg.Refresh()

        '----------------------------------------------------
        errorNo = 2
        cd = i_honcd.SelectedValue
        ' sen_na is bound to 照合マスタ in setStateList, so SelectedValue is the Byte CodeI of the
        ' chosen row, taken here as text.
        Dim w_na_sen = sen_na.SelectedValue.ToString
        Dim NowDate As Date = Nothing

        dt = GetExistsDate(cd, NowDate, w_na_sen, True)

        cnt_lst.Rows.Clear()
        cnt_lst.Rows.Add(dt.Rows.Count + 1)
        If dt.Rows.Count = 0 Then
            j_bar.Value = 0
            job_msg.Text = "カウントの対象となるデータがありません。"
            job_msg.Refresh()
            Cursor.Current = System.Windows.Forms.Cursors.Arrow
            If Not mDatabase Is Nothing Then
                mDatabase.mConnection.Close()
            End If
            dt.Dispose()
            cnt_all_ToExcel = False
            Exit Function
        End If

        ' In the Jet _Opt_kbn_2 case, dt itself is reordered: the sorted rows are copied out, dt
        ' is cleared and the rows are imported back. This is needed because the loop below reads
        ' dt.Rows by index rather than through a view.
        If _Opt_kbn_2.Checked And _
            (AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble) And _
               dt.Rows.Count > 1 Then
            Dim tmp As New DataTable
            tmp = dt.Clone
            Dim dv As New DataView(dt)
            dv.Sort = "受領日"

            For Each drv As DataRowView In dv
                tmp.ImportRow(drv.Row)
            Next
            dt.Clear()
            For j As Integer = 0 To tmp.Rows.Count - 1
                dt.ImportRow(tmp.Rows(j))
            Next
        End If

        ' In this path lp_m and lp_w are indexed by time code, so every code from timeTable must
        ' stay within 0 to 24.
        ReDim PrintData(dt.Rows.Count - 1)
        For lp = 0 To PrintData.GetUpperBound(0)
            ReDim PrintData(lp).lp_m(24)
            ReDim PrintData(lp).lp_w(24)
            PrintData(lp).lp_tday = DispDate(dt.Rows(lp)("受領日"), False)
            PrintData(lp).lp_sen = w_na_sen
        Next

        '----------------------------------------------------

        j_bar.Value = 20
        job_msg.Text = "集計処理（２）・・・"
        job_msg.Refresh()

        '----------------------------------------------------
        '   集計データの取出し処理　　↓
        MySql = cnt_all_QueryToExcel_避難者(cd, w_na_sen)
        dt = AppGlobal.DB.GetDataTable(MySql)
        RestructToExcel(PrintData, dt)

        If _Opt_kbn_0.Checked = True Or _
           _Opt_kbn_2.Checked = True Then
            sql = cnt_all_QueryToExcel_期日前(cd, NowDate, w_na_sen)
            dt = AppGlobal.DB.GetDataTable(sql)
            RestructToExcel(PrintData, dt)
        End If

        If _Opt_kbn_1.Checked = True Or _
           _Opt_kbn_2.Checked = True Then
            sql = cnt_all_QueryToExcel_不在(cd, NowDate, w_na_sen)
            dt = AppGlobal.DB.GetDataTable(sql)
            RestructToExcel(PrintData, dt)
        End If
        '   集計データの取出し処理　↑
        '----------------------------------------------------

        j_bar.Value = 40
        job_msg.Text = "集計処理（３）・・・"
        job_msg.Refresh()

        ReDim 開票時(24, 2)

        ' The CodeI range decides which slots are shown. Code i goes to column i + lp2, which is i
        ' + 1, and the date total to column timeMax + 2. The cells line up with
        ' SetDispColumn(False) when CodeI runs from 1 to the number of timeTable rows. Min and Max
        ' throw InvalidOperationException on an empty timeTable.
        Dim timeMin As Integer = (From row In timeTable Select row.Field(Of Byte)("CodeI")).Min
        Dim timeMax As Integer = (From row In timeTable Select row.Field(Of Byte)("CodeI")).Max

        lp2 = 1
        For lp = 0 To PrintData.GetUpperBound(0)
            cnt_lst(0, lp).Value = AppGlobal.Format.ToJP(PrintData(lp).lp_tday, "gyy.MM.dd", EraNameTextKind.UPPER)

            ' Row totals add up only the shown codes timeMin to timeMax, not slot 24.
            lp_mc = 0
            lp_wc = 0
            For i = timeMin To timeMax
                lp_m = PrintData(lp).lp_m(i)
                lp_mc = lp_mc + lp_m

                lp_w = PrintData(lp).lp_w(i)
                lp_wc = lp_wc + lp_w

                day_rec = FormatDispCell(lp_m, lp_w)
                cnt_lst(i + lp2, lp).Value = day_rec
            Next
            ' Slots 0 to 23 of each date are added into 開票時 for the totals row below.
            For i = 0 To 23
                開票時(i, 0) = 開票時(i, 0) + PrintData(lp).lp_m(i)
                開票時(i, 2) = 開票時(i, 2) + PrintData(lp).lp_m(i)
                開票時(i, 1) = 開票時(i, 1) + PrintData(lp).lp_w(i)
                開票時(i, 2) = 開票時(i, 2) + PrintData(lp).lp_w(i)
            Next
            day_rec = FormatDispCell(lp_mc, lp_wc)
            cnt_lst(timeMax + lp2 + 1, lp).Value = day_rec

            cnt_lst(1, lp).Value = day_rec
        Next

        ' lp now equals the number of dates, which is the index of the totals row.
        cnt_lst(0, cnt_lst.Rows.Count - 1).Value = "    計"

        lp_mc = 0
        lp_wc = 0
        For i = timeMin To timeMax
            lp_m = 開票時(i, 0)
            lp_mc = lp_mc + lp_m
            lp_w = 開票時(i, 1)
            lp_wc = lp_wc + lp_w

            day_rec = FormatDispCell(lp_m, lp_w)
            cnt_lst(i + lp2, lp).Value = day_rec

            j_bar.Value = 60 + i
        Next
        day_rec = FormatDispCell(lp_mc, lp_wc)
        cnt_lst(timeMax + lp2 + 1, cnt_lst.Rows.Count - 1).Value = day_rec

        cnt_lst(1, cnt_lst.Rows.Count - 1).Value = day_rec

        '----------------------------------------------------

        j_bar.Value = 0
        job_msg.Text = ""
        job_msg.Refresh()

        Cursor.Current = System.Windows.Forms.Cursors.Arrow
        Return True
    End Function

    ''' <summary>
    ''' Renders total(m,w) with each number right-aligned in a five-character field: m_kaz 7 and
    ''' w_kaz 5 give "   12(    7,    5)". A count wider than five digits widens its field rather
    ''' than being cut.
    ''' </summary>
    Private Function FormatDispCell(ByVal m_kaz As Integer, ByVal w_kaz As Integer) As String
        Return String.Format("{0,5:####0}({1,5:####0},{2,5:####0})", m_kaz + w_kaz, m_kaz, w_kaz)
    End Function

    ''' <summary>
    ''' Inner query for records keyed on 投票日. It returns one row per record with its keys, 受領日, and
    ''' the time code that CaseWhenOnTime computes from 投票処理日時. CountQuery then groups and counts
    ''' it. The w_cd "00" widens the place filter to &gt;= '00'.
    ''' </summary>
    Private Function cnt_all_QueryToExcel_期日前(ByVal w_cd As String, ByVal w_sday As DateTime, ByVal Sen_ID As String, Optional partArea As Boolean = True) As String
        Dim result As String = "SELECT 個人番号,名簿区分,執行日,選挙ID, 投票日 AS 受領日, (" &
                                CaseWhenOnTime("投票処理日時") &
                                ") AS 時刻コード" &
                                " FROM 投票情報" &
                                " WHERE "
        Select Case w_cd
            Case mPlaceCode_All
                result &= " 投票場所>='" & w_cd & "'"
            Case Else
                result &= " 投票場所='" & w_cd & "'"
        End Select
        result &= " AND 執行日=" & GetSqlDayValue(w_sday) &
                  " AND 選挙ID=" & Sen_ID &
                  " AND 取消日時 IS NULL" &
                  " AND 受付区分='01'"
        result &= " AND 投票状態='6'"
        Return CountQuery(result, partArea)
    End Function

    ''' <summary>
    ''' Same shape as the 投票日 query, but keyed on 不在受理日, 不在受理場所 and 不在受理処理日時. It keeps 受付区分 '11' and
    ''' the 投票状態 values that sort at or below '2' as text.
    ''' </summary>
    Private Function cnt_all_QueryToExcel_不在(ByVal w_cd As String, ByVal w_sday As DateTime, ByVal Sen_ID As String, Optional partArea As Boolean = True) As String
        Dim result As String = "SELECT 個人番号,名簿区分,執行日,選挙ID,不在受理日 AS 受領日,(" &
                                CaseWhenOnTime("不在受理処理日時") &
                                ") AS 時刻コード FROM 投票情報 WHERE "
        Select Case w_cd
            Case mPlaceCode_All
                result &= " 不在受理場所>='" & w_cd & "'"
            Case Else
                result &= " 不在受理場所='" & w_cd & "'"
        End Select
        result &= " AND 執行日=" & GetSqlDayValue(w_sday) &
                  " AND 選挙ID=" & Sen_ID &
                  " AND 取消日時 IS NULL" &
                  " AND 受付区分='11'"
        result &= " AND 投票状態<='2'"
        Return CountQuery(result, partArea)
    End Function

    ''' <summary>
    ''' Wraps a record-level query as derived table t, so the computed 時刻コード can be grouped by name.
    ''' It joins the register with LEFT JOIN to get 性別 and counts records per date, 選挙ID, code and
    ''' 性別. A record with no register match still counts, under a null 性別. The 投票区コード filter applies
    ''' only with PluralWard, partArea True and a non-empty MakeTok list.
    ''' </summary>
    Private Function CountQuery(ByVal 投票情報 As String, partArea As Boolean) As String
        Dim result As String
        result = "SELECT DISTINCT t.受領日,t.選挙ID,t.時刻コード,選挙人台帳.性別," &
                 " COUNT(t.個人番号) AS TCNT FROM (" &
                   投票情報 &
                 ") AS t" &
                 " LEFT JOIN 選挙人台帳" &
                 " ON t.個人番号 = 選挙人台帳.個人番号" &
                 " AND t.名簿区分 = 選挙人台帳.名簿区分" &
                 " AND t.執行日 = 選挙人台帳.執行日"
        If AppGlobal.System.PluralWard Then
            If partArea Then
                Dim kuArray = Mirenia.MakeTok(_CmbKu_0, _CmbKu_1)
                If kuArray <> "" Then
                    result &= " WHERE 選挙人台帳.投票区コード IN (" & kuArray & ")"
                End If
            End If
        End If
        result &= " GROUP BY t.受領日,選挙ID,t.時刻コード,性別;"

        Return result
    End Function

    ''' <summary>
    ''' Merges count rows into PrintData. The rows are grouped by 受領日, and each element takes the
    ''' group whose key equals lp_tday; there is at most one, since GroupBy keys are distinct. TCNT
    ''' is added to slot 時刻コード and to slot 24. Field(Of T) needs the exact column types (Int32, Byte
    ''' or DateTime as written) or it throws InvalidCastException. The lp_m and lp_w arrays are
    ''' shared references, so the additions reach the caller's elements.
    ''' </summary>
    Private Sub RestructToExcel(ByRef PrintData() As 時間別投票, wTable As DataTable)
        Dim gWTable = wTable.AsEnumerable().GroupBy(Function(n) n.Field(Of DateTime)("受領日"))

        Dim row As DataRow
        Dim tcnt As Integer
        For sameDateCount As Integer = 0 To PrintData.GetUpperBound(0)
            With PrintData(sameDateCount)
                Dim subRows = gWTable.SingleOrDefault(Function(g) g.Key = .lp_tday)
                If subRows Is Nothing Then Continue For
                For Each row In subRows
                    ' Column lookup by name falls back to a case-insensitive match, so the tcnt
                    ' column from cnt_all_QueryToExcel_避難者 is found too.
                    tcnt = row.Field(Of Int32)("TCNT")
                    Dim ikode As Integer
                    ' A DBNull in 性別 reads as 0 and is skipped. Values other than 1 and 2 are
                    ' ignored.
                    Select Case row.Field(Of Byte?)("性別").GetValueOrDefault()
                        Case 1
                            ikode = row.Field(Of Int32)("時刻コード")
                            .lp_m(ikode) += tcnt
                            .lp_m(24) += tcnt
                        Case 2
                            ikode = row.Field(Of Int32)("時刻コード")
                            .lp_w(ikode) += tcnt
                            .lp_w(24) += tcnt
                    End Select
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Report-database batch. For every place whose 開票区コード is not '0' it repeats the date and count
    ''' queries of cnt_all and adds one lp_tim_all row per date, tagged with the place code and a
    ''' header text. ALLPutCnt grows once per place that has dates, and LST_prin_all reads it to
    ''' decide whether anything prints. All rows are written by one Update after the loop.
    ''' </summary>
    Public Function cnt_all_put(ByRef sw_mod As Short, ByRef P_i As Short) As Boolean
        Dim lp As Integer
        Dim i As Integer
        Dim NowDate As Date = Nothing

        Dim upd_rec As Integer

        Dim senkyo_id As String
        Dim w_cd As String

        Dim TARRAY() As 時間別投票
        Dim dt As DataTable = Nothing
        Dim sqlCmdBd As OleDb.OleDbCommandBuilder
        Dim Cmd_SQL As OleDb.OleDbCommand
        Dim dv As DataView

        '----------------------------------------------------
        '   選挙が未定の場合の処理
        '----------------------------------------------------
        If Trim(sen_na.Text) = "" Then
            ShowInformationBox(Me, "選挙を指定して下さい")
            cnt_all_put = False
            Exit Function
        End If
        If i_honcd.SelectedIndex = -1 Then
            cnt_all_put = True
            Exit Function
        End If

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        cnt_lst.Rows.Clear()
        cnt_lst.Rows.Add(1)
        errorNo = 1

        '----------------------------------------------------
        '   印刷用MDB作成処理
        '----------------------------------------------------
        PrnDbName = CreateReportFile("printdborg5")
        mDatabase = New clsOperateMDB()
        mDatabase.OpenConnection(PrnDbName)

        j_bar.Value = 5
        job_msg.Text = "集計処理（１）・・・"
        job_msg.Refresh()
        '----------------------------------------------------
        cnt_lst.Rows.Clear()
        cnt_lst.Rows.Add(1)

        '----------------------------------------------------
        '   印刷用MDBオープン処理
        '----------------------------------------------------
        errorNo = 2

        ' lp_tim_all is read once before the loop, so the rows of every place go into the same
        ' table.
        F_TEMP_TBL = "lp_tim_all"

        mDataTable.Clear()

        MySql = "SELECT * FROM " & F_TEMP_TBL & ";"

        Cmd_SQL = New OleDb.OleDbCommand(MySql, mDatabase.mConnection)

        mAdapter.SelectCommand = Cmd_SQL

        mAdapter.Fill(mDataSet, F_TEMP_TBL)

        mDataTable = mDataSet.Tables(F_TEMP_TBL)

        '----------------------------------------------------
        For Each w_row In 受付場所ComboboxSource_Filter(受付場所マスタ.Select("[開票区コード]<>'0'").CopyToDataTable, "", "", False).Select
            '   集計データの取出し処理　注意！！
            '    ↓
            w_cd = w_row.Field(Of String)("受付場所コード")
            ' The places come from the master without the rows whose 開票区コード is '0', passed through
            ' 受付場所ComboboxSource_Filter with empty codes. CopyToDataTable throws
            ' InvalidOperationException when the Select matches no rows. The election is read
            ' again on each pass from sen_na's current index.
            NowDate = SenkyoInf(sen_na.SelectedIndex).ExecuteDay
            senkyo_id = SenkyoInf(sen_na.SelectedIndex).ID.ToString

            If _Opt_kbn_0.Checked = True Then
                MySql = "SELECT DISTINCT 投票情報.投票日 AS 受領日"
            ElseIf _Opt_kbn_1.Checked = True Then
                MySql = "SELECT DISTINCT 投票情報.不在受理日 AS 受領日"
            ElseIf _Opt_kbn_2.Checked = True Then
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    MySql = "SELECT DISTINCT"
                    MySql &= " 受領日 = "
                    MySql &= " CASE "
                    MySql &= " WHEN 投票情報.不在受理日 IS NULL THEN 投票情報.投票日"
                    MySql &= " ELSE 投票情報.不在受理日"
                    MySql &= " END "
                Else
                    MySql = "SELECT DISTINCT"
                    MySql &= " IIf(IsNull(投票情報.不在受理日), 投票情報.投票日, 投票情報.不在受理日) AS 受領日"
                End If
            End If

            MySql &= " FROM 投票情報"
            If AppGlobal.System.PluralWard Then
                MySql &= " LEFT JOIN 選挙人台帳"
                MySql &= " ON 投票情報.個人番号 = 選挙人台帳.個人番号"
                MySql &= " AND 投票情報.名簿区分 = 選挙人台帳.名簿区分"
                MySql &= " AND 投票情報.執行日 = 選挙人台帳.執行日"
            End If
            MySql &= " WHERE "

            Select Case w_cd
                Case mPlaceCode_All
                    If _Opt_kbn_0.Checked = True Then
                        MySql &= " 投票情報.投票場所>='" & w_cd & "'"
                    ElseIf _Opt_kbn_1.Checked = True Then
                        MySql &= " 投票情報.不在受理場所>='" & w_cd & "'"
                    ElseIf _Opt_kbn_2.Checked = True Then
                        MySql &= " (投票情報.投票場所>='" & w_cd & "' OR " & " 投票情報.不在受理場所>='" & w_cd & "')"
                    End If
                Case Else
                    If _Opt_kbn_0.Checked = True Then
                        MySql &= " 投票情報.投票場所='" & w_cd & "'"
                    ElseIf _Opt_kbn_1.Checked = True Then
                        MySql &= " 投票情報.不在受理場所='" & w_cd & "'"
                    ElseIf _Opt_kbn_2.Checked = True Then
                        MySql &= " (投票情報.投票場所='" & w_cd & "' OR " & " 投票情報.不在受理場所='" & w_cd & "')"
                    End If

            End Select
            MySql &= " AND 投票情報.執行日=" & GetSqlDayValue(NowDate)
            MySql &= " AND 投票情報.選挙ID=" & senkyo_id
            MySql &= " AND 投票情報.取消日時 IS NULL"

            If _Opt_kbn_0.Checked = True Then
                MySql &= " AND 投票情報.受付区分='01'"
                MySql &= " AND 投票情報.投票状態='6'"
            ElseIf _Opt_kbn_1.Checked = True Then
                MySql &= " AND 投票情報.受付区分='11'"
                MySql &= " AND 投票情報.投票状態 IN ('1','2')"

            Else
                MySql &= " AND 投票情報.受付区分 IN ('01','11')"
                MySql &= " AND 投票情報.投票状態 IN ('1','2','6')"
            End If

            ' Unlike cnt_all, the 投票区コード filter is skipped when the 開票区 combo text starts with
            ' "ALL", in any letter case under Option Compare Text.
            If AppGlobal.System.PluralWard AndAlso Strings.Left(_CmbKu_1.Text, 3) <> "ALL" Then
                Dim kuArray As String = Mirenia.MakeTok(_CmbKu_0, _CmbKu_1)
                If kuArray <> "" Then
                    MySql &= " AND 選挙人台帳.投票区コード IN (" & kuArray & ")"
                End If
            End If
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                MySql &= " ORDER BY 受領日;"
            ElseIf _Opt_kbn_0.Checked = True Then
                MySql &= " ORDER BY 投票情報.投票日;"
            ElseIf _Opt_kbn_1.Checked = True Then
                MySql &= " ORDER BY 投票情報.不在受理日;"
            ElseIf _Opt_kbn_2.Checked = True Then
                MySql &= ";"
            End If
            dt = AppGlobal.DB.GetDataTable(MySql)

            ' A place with no dates is skipped entirely: it adds no rows and does not raise the
            ' count.
            If dt.Rows.Count > 0 Then
                ALLPutCnt += 1
                dv = dt.DefaultView
                If _Opt_kbn_2.Checked And _
                  (AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble) And _
                   dt.Rows.Count > 1 Then
                    dv.Sort = "受領日"
                End If

                ReDim TARRAY(dt.Rows.Count - 1)
                For lp = 0 To TARRAY.GetUpperBound(0)
                    ReDim TARRAY(lp).lp_m(24)
                    ReDim TARRAY(lp).lp_w(24)
                    TARRAY(lp).lp_tday = DispDate(dv(lp)("受領日"), False)
                    TARRAY(lp).lp_sen = senkyo_id
                Next
                '  ↑　注意！！ 
                '    J_VRHACn01

                '----------------------------------------------------

                j_bar.Value = 20
                job_msg.Text = "集計処理（２）・・・"
                job_msg.Refresh()

                '   集計データの取出し処理　注意！！
                '    ↓
                If _Opt_kbn_0.Checked = True Or _
                   _Opt_kbn_2.Checked = True Then
                    MySql = "SELECT DISTINCT 投票情報.投票日 AS 受領日"
                    MySql &= ",投票情報.選挙ID"
                    If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                        MySql &= ",LEFT(convert(char,投票情報.投票処理日時,114),2) AS 投票時"
                    ElseIf AppGlobal.DB.Kind = DatabaseKind.MdbJet Or _
                           AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                        MySql &= ",Format(投票情報.投票処理日時, 'HH') AS 投票時"
                    End If
                    MySql &= ",選挙人台帳.性別, COUNT(投票情報.個人番号) AS TCNT"
                    MySql &= ""
                    MySql &= " FROM 投票情報 LEFT JOIN 選挙人台帳"
                    MySql &= " ON 投票情報.個人番号 = 選挙人台帳.個人番号"
                    MySql &= " AND 投票情報.名簿区分 = 選挙人台帳.名簿区分"
                    MySql &= " AND 投票情報.執行日 = 選挙人台帳.執行日"
                    MySql &= " WHERE "
                    Select Case w_cd
                        Case mPlaceCode_All
                            MySql &= " 投票情報.投票場所>='" & w_cd & "'"
                        Case Else
                            MySql &= " 投票情報.投票場所='" & w_cd & "'"

                    End Select
                    MySql &= " AND 投票情報.執行日=" & GetSqlDayValue(NowDate)
                    MySql &= " AND 投票情報.選挙ID=" & senkyo_id
                    MySql &= " AND 投票情報.取消日時 IS NULL"
                    MySql &= " AND 投票情報.受付区分='01'"
                    MySql &= " AND 投票情報.投票状態='6'"
                    If AppGlobal.System.PluralWard AndAlso Strings.Left(_CmbKu_1.Text, 3) <> "ALL" Then
                        Dim kuArray As String = Mirenia.MakeTok(_CmbKu_0, _CmbKu_1)
                        If kuArray <> "" Then
                            MySql &= " AND 選挙人台帳.投票区コード IN (" & kuArray & ")"
                        End If
                    End If
                    If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                        MySql &= " GROUP BY 投票情報.投票日,選挙ID,LEFT(convert(char,投票情報.投票処理日時,114),2),性別;"
                    ElseIf AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                        MySql &= " GROUP BY 投票情報.投票日,選挙ID,Format(投票情報.投票処理日時, 'HH'),性別;"
                    End If

                    dt = AppGlobal.DB.GetDataTable(MySql)

                    For lp = 0 To TARRAY.GetUpperBound(0)
                        For i = 0 To dt.Rows.Count - 1
                            If TARRAY(lp).lp_tday = DispDate(dt.Rows(i).Item("受領日"), False) Then
                                If DispNumber(dt.Rows(i).Item("性別")) = 1 Then
                                    TARRAY(lp).lp_m(CShort(DispNumber(dt.Rows(i).Item("投票時")))) = DispNumber(dt.Rows(i).Item("TCNT"))
                                    TARRAY(lp).lp_m(24) = TARRAY(lp).lp_m(24) + DispNumber(dt.Rows(i).Item("TCNT"))
                                ElseIf DispNumber(dt.Rows(i).Item("性別")) = 2 Then
                                    TARRAY(lp).lp_w(CShort(DispNumber(dt.Rows(i).Item("投票時")))) = DispNumber(dt.Rows(i).Item("TCNT"))
                                    TARRAY(lp).lp_w(24) = TARRAY(lp).lp_w(24) + DispNumber(dt.Rows(i).Item("TCNT"))
                                End If
                            End If
                        Next
                    Next
                End If
                '   集計データの取出し処理　↑　注意！！
                '----------------------------------------------------

                '   集計データの取出し処理　注意！！
                '   ↓
                If _Opt_kbn_1.Checked = True Or _
                   _Opt_kbn_2.Checked = True Then
                    MySql = "SELECT DISTINCT 投票情報.不在受理日 AS 受領日"
                    MySql &= ",投票情報.選挙ID"
                    If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                        MySql &= ",LEFT(convert(char,投票情報.不在受理処理日時,114),2) AS 投票時"
                    ElseIf AppGlobal.DB.Kind = DatabaseKind.MdbJet Or _
                           AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                        MySql &= ",Format(投票情報.不在受理処理日時, 'HH') AS 投票時"
                    End If
                    MySql &= ",選挙人台帳.性別, COUNT(投票情報.個人番号) AS TCNT"
                    MySql &= ""
                    MySql &= " FROM 投票情報 LEFT JOIN 選挙人台帳"
                    MySql &= " ON 投票情報.個人番号 = 選挙人台帳.個人番号"
                    MySql &= " AND 投票情報.名簿区分 = 選挙人台帳.名簿区分"
                    MySql &= " AND 投票情報.執行日 = 選挙人台帳.執行日"
                    MySql &= " WHERE "

                    Select Case w_cd
                        Case mPlaceCode_All
                            MySql &= " 投票情報.不在受理場所>='" & w_cd & "'"
                        Case Else
                            MySql &= " 投票情報.不在受理場所='" & w_cd & "'"

                    End Select
                    MySql &= " AND 投票情報.執行日=" & GetSqlDayValue(NowDate)
                    MySql &= " AND 投票情報.選挙ID=" & senkyo_id
                    MySql &= " AND 投票情報.取消日時 IS NULL"
                    MySql &= " AND 投票情報.受付区分='11'"
                    MySql &= " AND 投票情報.投票状態<='2'"
                    If AppGlobal.System.PluralWard AndAlso Strings.Left(_CmbKu_1.Text, 3) <> "ALL" Then
                        Dim kuArray As String = Mirenia.MakeTok(_CmbKu_0, _CmbKu_1)
                        If kuArray <> "" Then
                            MySql &= " AND 選挙人台帳.投票区コード IN (" & kuArray & ")"
                        End If
                    End If
                    If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                        MySql &= " GROUP BY 投票情報.不在受理日,選挙ID,LEFT(convert(char,投票情報.不在受理処理日時,114),2),性別;"
                    ElseIf AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                        MySql &= " GROUP BY 投票情報.不在受理日,選挙ID,Format(投票情報.不在受理処理日時, 'HH'),性別;"
                    End If

                    dt = AppGlobal.DB.GetDataTable(MySql)

                    For lp = 0 To TARRAY.GetUpperBound(0)
                        For i = 0 To dt.Rows.Count - 1
                            If TARRAY(lp).lp_tday = DispDate(dt.Rows(i).Item("受領日"), False) Then
                                If DispNumber(dt.Rows(i).Item("性別")) = 1 Then
                                    TARRAY(lp).lp_m(CShort(DispNumber(dt.Rows(i).Item("投票時")))) _
                                    = TARRAY(lp).lp_m(CShort(DispNumber(dt.Rows(i).Item("投票時")))) _
                                    + DispNumber(dt.Rows(i).Item("TCNT"))
                                    TARRAY(lp).lp_m(24) = TARRAY(lp).lp_m(24) + DispNumber(dt.Rows(i).Item("TCNT"))
                                ElseIf DispNumber(dt.Rows(i).Item("性別")) = 2 Then
                                    TARRAY(lp).lp_w(CShort(DispNumber(dt.Rows(i).Item("投票時")))) _
                                    = TARRAY(lp).lp_w(CShort(DispNumber(dt.Rows(i).Item("投票時")))) _
                                    + DispNumber(dt.Rows(i).Item("TCNT"))
                                    TARRAY(lp).lp_w(24) = TARRAY(lp).lp_w(24) + DispNumber(dt.Rows(i).Item("TCNT"))
                                End If
                            End If
                        Next
                    Next
                End If
                '   集計データの取出し処理　↑　注意！！

                '----------------------------------------------------

                j_bar.Value = 40
                job_msg.Text = "集計処理（３）・・・"
                job_msg.Refresh()

                '----------------------------------------------------
                '   印刷用MDB更新処理
                '----------------------------------------------------

                i_honcd.SelectedValue = w_cd
                ' Selecting w_cd in i_honcd just before this line makes i_honcd.Text name this
                ' place, and Mid(..., 4) drops its first three characters. ALLPutFlg keeps
                ' i_honcd_SelectedIndexChanged from reacting, and Command2_Click reselects "AA"
                ' afterwards.
                Dim w_out1 As String = "(投票場所：" & Mid(i_honcd.Text, 4) & ") "

                Dim w_out2 As String
                If AppGlobal.System.PluralWard Then
                    If Strings.Left(_CmbKu_1.Text, 3) = "ALL" Then
                        w_out2 = "(開票区：全開票区) "
                    Else
                        ' Substring(3) drops the first three characters of the 開票区 text and throws
                        ' if the text is shorter than that.
                        w_out2 = "(開票区：" & _CmbKu_1.Text.Substring(3).Trim & ") "
                    End If
                Else
                    w_out2 = ""
                End If


                ' Mid(sen_na.Text, 14, 20) takes characters 14 to 33 of the election text,
                ' trimmed. The option suffix then tells which sources were counted.
                Dim w_out3 As String = "(選挙名：" & Trim(Mid(sen_na.Text, 14, 20)) & ")"
                If _Opt_kbn_0.Checked = True Then
                    w_out3 = w_out3 & "：期日前投票"
                ElseIf _Opt_kbn_1.Checked = True Then
                    w_out3 = w_out3 & "：不在者投票"
                ElseIf _Opt_kbn_2.Checked = True Then
                    w_out3 = w_out3 & "：期日前投票 ＆ 不在者投票"
                End If

                errorNo = 3

                For lp = 0 To TARRAY.GetUpperBound(0)

                    mDataRow = mDataTable.NewRow()
                    ' Each row carries the place code and the header text next to the same hour
                    ' columns that cnt_all writes to lp_tim.
                    mDataRow("lp_acd") = w_cd
                    mDataRow("lp_awk") = w_out1 & w_out3 & w_out2
                    mDataRow("lp_tday") = AppGlobal.Format.ToGG(TARRAY(lp).lp_tday, "yyyyMMdd")
                    mDataRow("lp_sen") = TARRAY(lp).lp_sen
                    mDataRow("lp_m07") = TARRAY(lp).lp_m(0) + TARRAY(lp).lp_m(1) + TARRAY(lp).lp_m(2) + TARRAY(lp).lp_m(3) + TARRAY(lp).lp_m(4) + TARRAY(lp).lp_m(5) + TARRAY(lp).lp_m(6) + TARRAY(lp).lp_m(7)
                    mDataRow("lp_w07") = TARRAY(lp).lp_w(0) + TARRAY(lp).lp_w(1) + TARRAY(lp).lp_w(2) + TARRAY(lp).lp_w(3) + TARRAY(lp).lp_w(4) + TARRAY(lp).lp_w(5) + TARRAY(lp).lp_w(6) + TARRAY(lp).lp_w(7)

                    For i = 8 To 19

                        mDataRow("lp_m" & Format(i, mPlaceCode_All)) = TARRAY(lp).lp_m(i)
                        mDataRow("lp_w" & Format(i, mPlaceCode_All)) = TARRAY(lp).lp_w(i)

                    Next i
                    mDataRow("lp_m20") = TARRAY(lp).lp_m(20) + TARRAY(lp).lp_m(21) + TARRAY(lp).lp_m(22) + TARRAY(lp).lp_m(23)
                    mDataRow("lp_w20") = TARRAY(lp).lp_w(20) + TARRAY(lp).lp_w(21) + TARRAY(lp).lp_w(22) + TARRAY(lp).lp_w(23)
                    mDataRow("lp_wk") = AppGlobal.Format.ToJP(TARRAY(lp).lp_tday, AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER)

                    mDataTable.Rows.Add(mDataRow)

                Next

                j_bar.Value = 60
            End If
        Next

        ' One Update writes the rows of every place, with the builder taking its INSERT from
        ' SELECT * FROM lp_tim_all. When no place had data nothing is written, and LST_prin_all
        ' stops on ALLPutCnt = 0.
        sqlCmdBd = New System.Data.OleDb.OleDbCommandBuilder(mAdapter)

        upd_rec = mAdapter.Update(mDataSet, F_TEMP_TBL)

        mDataTable.Clear()

        mAdapter.Fill(mDataSet, F_TEMP_TBL)

        mDataTable = mDataSet.Tables(F_TEMP_TBL)

        sqlCmdBd.Dispose()
        Cmd_SQL.Dispose()

        j_bar.Value = 0
        job_msg.Text = ""
        job_msg.Refresh()

        Cursor.Current = System.Windows.Forms.Cursors.Arrow

        Return True

    End Function
    ''' <summary>
    ''' Excel batch. For each place whose 開票区コード is not '0' it gathers the dates with GetExistsDate
    ''' and builds a 時間別投票 element per date from the 投票情報 count queries. The array is stored in dic
    ''' under a PageBasicData key; dic is filled in place, so the caller sees the entries. ALLPutCnt
    ''' grows once per place that has dates. Returns False only when no election is chosen.
    ''' </summary>
    Private Function cnt_all_put_ToExcel(ByRef sw_mod As Short,
                                           ByRef P_i As Short,
                                           ByVal dic As Dictionary(Of PageBasicData, 時間別投票()) _
                                           ) As Boolean
        Dim lp As Integer '受領日リスト用

        Dim senkyo_id As String
        Dim w_cd As String
        Dim NowDate As Date = Nothing

        Dim TARRAY() As 時間別投票
        Dim dt As DataTable = Nothing
        Dim dv As DataView
        Dim rg As Boolean
        '----------------------------------------------------
        '   選挙が未定の場合の処理
        '----------------------------------------------------
        If Trim(sen_na.Text) = "" Then
            ShowInformationBox(Me, "選挙を指定して下さい")
            Return False
        End If
        If i_honcd.SelectedIndex = -1 Then
            Return True
        End If

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        cnt_lst.Rows.Clear()
        cnt_lst.Rows.Add(1)
        errorNo = 1

        If Not UseExcel(excelBasePart) Then
            Return False
        End If

        '----------------------------------------------------
        j_bar.Value = 5
        job_msg.Text = "集計処理（１）・・・"
        job_msg.Refresh()
        '----------------------------------------------------

        cnt_lst.Rows.Clear()
        cnt_lst.Rows.Add(1)

        errorNo = 2

        '----------------------------------------------------
        '   集計データの取出し処理　注意！！
        '    ↓
        For Each w_row In 受付場所ComboboxSource_Filter(受付場所マスタ.Select("[開票区コード]<>'0'").CopyToDataTable, "", "", False).Select
            w_cd = w_row.Field(Of String)("受付場所コード")
            NowDate = SenkyoInf(sen_na.SelectedIndex).ExecuteDay
            senkyo_id = SenkyoInf(sen_na.SelectedIndex).ID.ToString
            ' rg is False when the 開票区 combo text starts with "ALL". It is passed as partArea, so
            ' CountQuery then leaves out the 投票区コード filter.
            rg = Not Strings.Left(_CmbKu_1.Text, 3) = "ALL"
            dt = GetExistsDate(w_cd, NowDate, sen_na.SelectedValue.ToString, rg)

            If dt.Rows.Count > 0 Then
                ALLPutCnt = ALLPutCnt + 1
                dv = dt.DefaultView
                If _Opt_kbn_2.Checked And _
                  (AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble) And _
                   dt.Rows.Count > 1 Then
                    dv.Sort = "受領日"
                End If

                ReDim TARRAY(dt.Rows.Count - 1)
                For lp = 0 To TARRAY.GetUpperBound(0)
                    ReDim TARRAY(lp).lp_m(24)
                    ReDim TARRAY(lp).lp_w(24)
                    TARRAY(lp).lp_tday = DispDate(dv(lp)("受領日"), False)
                    TARRAY(lp).lp_sen = senkyo_id
                Next

                '----------------------------------------------------

                j_bar.Value = 20
                job_msg.Text = "集計処理（２）・・・"
                job_msg.Refresh()
                '   集計データの取出し処理　注意！！
                '    ↓
                If _Opt_kbn_0.Checked = True Or
                   _Opt_kbn_2.Checked = True Then
                    Dim sql As String = cnt_all_QueryToExcel_期日前(w_cd, NowDate, senkyo_id, rg)
                    dt = AppGlobal.DB.GetDataTable(sql)
                    RestructToExcel(TARRAY, dt)
                End If

                If _Opt_kbn_1.Checked = True Or _
                   _Opt_kbn_2.Checked = True Then
                    Dim sql As String = cnt_all_QueryToExcel_不在(w_cd, NowDate, senkyo_id, rg)
                    dt = AppGlobal.DB.GetDataTable(sql)
                    RestructToExcel(TARRAY, dt)
                End If
                '   集計データの取出し処理　↑　注意！！

                '----------------------------------------------------

                j_bar.Value = 40
                job_msg.Text = "集計処理（３）・・・"
                job_msg.Refresh()

                ' The place must be selected before GetBesicData runs, because that method reads
                ' the place name from i_honcd.Text.
                i_honcd.SelectedValue = w_cd

                errorNo = 3

                ' PageBasicData is a structure, so the Dictionary compares keys by all three
                ' fields. Add throws ArgumentException if an equal key is already present.
                Dim key As PageBasicData
                key.code = w_cd
                key.name = 受付場所ComboboxSource_Format(w_row)
                key.detail = GetBesicData(P_i)

                dic.Add(key, TARRAY)

                j_bar.Value = 60
            End If
        Next

        j_bar.Value = 0
        job_msg.Text = ""
        job_msg.Refresh()

        Cursor.Current = System.Windows.Forms.Cursors.Arrow
        Return True

    End Function

    '更新：2007/09/28
    '      2007/09/21

    Public Function cnt_bunkatu() As Integer
        ' Fills w_na and wk_in from the Constituency data. For constituency lpi, w_na(lpi) gets
        ' its text and wk_in(lpi) a comma-separated list of its quoted poll codes, ending with a
        ' trailing comma. The second loop trims that comma from index 1 upward, stops at the first
        ' empty list and returns the last index it trimmed. With three constituencies that all
        ' have polls, indexes 0 to 2 are filled, 1 and 2 are trimmed, and the result is 2. At most
        ' 21 constituencies fit into the arrays.
        Dim lpi As Integer
        Dim lpj As Short
        Dim out_cnt As Integer

        '------------------------------
        ' 初期化
        '   投票区
        '------------------------------
        Dim ku As New Constituency
        ku.GetData(AppGlobal.DB)
        Dim kuArray() = ku.GetConstituencyArray("ALL")
        out_cnt = 0
        If kuArray.Length <> 0 Then
            Array.Clear(wk_in, 0, wk_in.Length)
            Array.Clear(w_na, 0, w_na.Length)
            For lpi = 0 To kuArray.GetUpperBound(0)
                Dim pollArray() = ku.GetPollsArray(kuArray(lpi).Code)
                wk_in(lpi) = ""
                For lpj = 0 To CShort(pollArray.GetUpperBound(0))
                    ' w_na is set inside the poll loop, so a constituency without polls keeps a
                    ' cleared name and an empty list, and that empty list ends the trimming loop.
                    w_na(lpi) = kuArray(lpi).Text

                    wk_in(lpi) = wk_in(lpi) & "'" & pollArray(lpj).Code & "',"
                Next lpj

            Next lpi

            For lpj = 1 To 20

                If wk_in(lpj) = "" Then
                    Exit For
                End If
                wk_in(lpj) = Strings.Left(wk_in(lpj), Len(wk_in(lpj)) - 1)
                out_cnt = lpj
            Next lpj
        End If

        cnt_bunkatu = out_cnt

    End Function

    '更新：2007/09/28

    Private Sub cnt_lst_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles cnt_lst.CellMouseDoubleClick
        '    ↑　セルのダブルクリック
        If e.RowIndex < 0 Then Return
        If e.ColumnIndex = 0 Then Return

        _d_wk_day_2.Text = cnt_lst(e.ColumnIndex, e.RowIndex).Value
        ' Clicks on the header and on column 0, the date column, are ignored. wday turns a grid
        ' column into a two-digit hour of the fixed layout: column 2 gives "08" and column 14
        ' gives "20". Column 15, the right-hand total, gives "*". The totals row, whose label
        ' trims to "計", gives "*" for the date as well.
        Dim wday As String = IIf(e.ColumnIndex <> 15, VB6.Format(e.ColumnIndex + 6, mPlaceCode_All), "*")
        Dim w_week As String = IIf(Trim(cnt_lst(0, e.RowIndex).Value) <> "計", cnt_lst(0, e.RowIndex).Value, "*")

        _d_wk_day_0.Text = w_week
        _d_wk_day_1.Text = wday

        If w_week = "*" Or Trim(w_week) = "" Then
            Exit Sub
        End If
        ' Positions 4 and 7 hold the dots of gyy.MM.dd text when the era takes one character. They
        ' become slashes before the text is handed to VB6.Format with yyyymmdd.
        Mid(w_week, 4, 1) = "/"
        Mid(w_week, 7, 1) = "/"
        w_week = VB6.Format(w_week, "yyyymmdd")

    End Sub

    '======================================
    '   集計処理
    '======================================
    Private Sub Command1_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Tally button: it fills the grid only and prints nothing. Errors jump to L0, which closes
        ' the report connection if one was opened and reports by errorNo: 1 setup, 2 data fetch
        ' (with MySql when set), 3 aggregation.
        On Error GoTo L0

        If UseExcel(excelBase) Then
            Dim PrintData(-1) As 時間別投票
            cnt_all_ToExcel(1, 0, PrintData)
        Else
            cnt_all(1, 0)
            If Not IsNothing(mDatabase) Then
                mDatabase.mConnection.Close()
            End If
        End If

        On Error GoTo 0
        Exit Sub
L0:
        If Not IsNothing(mDatabase) Then
            mDatabase.mConnection.Close()
        End If

        If errorNo = 1 Then
            ShowErrorBox(AppGlobal.User, "集計用MDB操作中にエラーが発生しました。", Err.GetException.GetBaseException)
        End If
        If errorNo = 2 Then
            If MySql <> "" Then
                ShowErrorBox(AppGlobal.User, "集計データ取得中にエラーが発生しました。('" & MySql & "')", Err.GetException.GetBaseException)
            Else
                ShowErrorBox(AppGlobal.User, "集計データ取得中にエラーが発生しました。", Err.GetException.GetBaseException)
            End If
        End If
        If errorNo = 3 Then
            ShowErrorBox(AppGlobal.User, "データ集計中にエラーが発生しました。", Err.GetException.GetBaseException)
            mDatabase.mConnection.Close()
        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' The two i_honcd values that run batch paths rather than a single-place tally. Command2_Click
    ''' branches on them, and the single-place print methods test against this list.
    ''' </summary>
    Private ReadOnly Property isAllPlace As String()
        Get
            Return New String() {"AA", "BB"}
        End Get
    End Property
    '****************************************************************************/
    '   時間別男女別投票数（ＭＤＢ作成）
    '/****************************************************************************
    Private Function LST_prin(ByRef IDX As Short, ByRef P_i As Short) As Boolean

        ' Report-database print for one place. cnt_all fills lp_tim, then this method adds one
        ' header row to snk_com and hands off to AcPrint with "08_時間別". A False from cnt_all ends
        ' the run, unless the batch flag is set and the selection is "AA" or "BB". Errors jump to
        ' L0, which resets the batch fields, closes the connection and reports by errorNo.
        Dim lp_pu As String

        Dim upd_rec As Integer

        Dim txt_Renamei As String
        Dim txt_kuName As String
        Dim txt_senNa As String
        Dim txt_shori As String

        Dim sqlCmdBd As OleDb.OleDbCommandBuilder
        Dim Cmd_SQL As OleDb.OleDbCommand

        On Error GoTo L0

        LST_prin = True

        '----------------------------------------------------
        '   選挙が未定の場合の処理
        '----------------------------------------------------
        If cnt_all(1, P_i) = False Then
            LST_prin = False

            ' Without the batch flag, a failed tally ends with the no-data message. In a batch
            ' only the "AA" and "BB" selections go on.
            If ALLPutFlg = False Then
                Cursor.Current = System.Windows.Forms.Cursors.Arrow
                job_msg.Text = "印刷の対象となるデータは有りませんでした。"
                job_msg.Refresh()
                j_bar.Value = 0
                mDatabase.mConnection.Close()
                Exit Function
            ElseIf Not isAllPlace.Contains(CStr(i_honcd.SelectedValue)) Then

                mDatabase.mConnection.Close()
                Exit Function
            End If
        Else
            If ALLPutFlg Then
                ALLPutCnt += 1
            End If
        End If

        If (ALLPutFlg AndAlso isAllPlace.Contains(CStr(i_honcd.SelectedValue)) = False AndAlso ALLPutCnt = 0) Then
            Cursor.Current = System.Windows.Forms.Cursors.Arrow
            job_msg.Text = "印刷の対象となるデータは有りませんでした。"
            job_msg.Refresh()
            j_bar.Value = 0
            mDatabase.mConnection.Close()
            Exit Function
        End If

        j_bar.Value = 0
        job_msg.Text = "転送中・・・"
        job_msg.Refresh()

        lp_pu = ""

        ' The header starts with w_na(P_i) and two spaces only when P_i is not 0.
        ' Mid(i_honcd.Text, 4) drops the first three characters of the place text.
        txt_Renamei = IIf(P_i = 0, lp_pu, w_na(P_i) & "  ") & "(投票場所：" & (Mid(i_honcd.Text, 4)) & ") "

        If AppGlobal.System.PluralWard Then
            If Strings.Left(_CmbKu_1.Text, 3) = "ALL" Then
                txt_kuName = "(開票区：全開票区) "
            Else
                txt_kuName = "(開票区：" & _CmbKu_1.Text.Substring(3).Trim & ") "
            End If
        Else
            txt_kuName = ""
        End If


        '   11.06.23 汎用帳票　実行日確定変更
        txt_senNa = "(選挙名：" & Trim(Mid(sen_na.Text, 14, 20)) & ")"


        If _Opt_kbn_0.Checked = True Then
            txt_senNa = txt_senNa & "：期日前投票"
        ElseIf _Opt_kbn_1.Checked = True Then
            txt_senNa = txt_senNa & "：不在者投票"
        ElseIf _Opt_kbn_2.Checked = True Then
            txt_senNa = txt_senNa & "：期日前投票 ＆ 不在者投票"
        End If
        txt_shori = "印刷時刻：" & PrintTime(0)

        '------------------------------------------------------------------
        '    印刷用ＭＤＢ作成・日付データコード
        '        ↓
        '------------------------------------------------------------------
        mDataTable.Clear()

        ' SelectCommand is switched to snk_com before the OleDbCommandBuilder is created, so the
        ' builder derives its INSERT for snk_com and Update writes the single header row with key
        ' "01".
        MySql = "SELECT * FROM snk_com;"

        Cmd_SQL = New OleDb.OleDbCommand(MySql, mDatabase.mConnection)

        mAdapter.SelectCommand = Cmd_SQL

        mAdapter.Fill(mDataSet, "snk_com")

        mDataTable = mDataSet.Tables("snk_com")

        mDataRow = mDataTable.NewRow()
        mDataRow("lp_key") = "01"
        mDataRow("lp_wk1") = txt_Renamei & txt_senNa & txt_kuName
        mDataRow("lp_wk2") = " "
        mDataRow("lp_wk3") = " "
        mDataRow("lp_wk4") = txt_shori
        mDataRow("lp_wk5") = "投　　票　　区　　分"

        mDataTable.Rows.Add(mDataRow)

        '   追加
        sqlCmdBd = New System.Data.OleDb.OleDbCommandBuilder(mAdapter)

        upd_rec = mAdapter.Update(mDataSet, "snk_com")

        mDataTable.Clear()

        mAdapter.Fill(mDataSet, F_TEMP_TBL)

        mDataTable = mDataSet.Tables(F_TEMP_TBL)

        '   End　追加

        '    ↑
        '   End 印刷用ＭＤＢ作成・日付データコード
        '------------------------------------------------------------------

        errorNo = 4
        ' errorNo 4 marks the print stage, and the connection is closed after AcPrint returns.
        AcPrint("08_時間別", IDX, 1)

        job_msg.Text = ""
        job_msg.Refresh()

        sqlCmdBd.Dispose()
        Cmd_SQL.Dispose()

        mDatabase.mConnection.Close()
        On Error GoTo 0
        Exit Function
L0:
        ' The handler resets the batch fields first, so a failed run leaves no flag behind for the
        ' next button press.
        ALLPutFlg = False
        ALLPutCnt = 0

        If Not IsNothing(mDatabase) Then
            mDatabase.mConnection.Close()
        End If

        '---------------------------------------------------------------------------------------------------------------------
        'エラー
        If errorNo = 1 Then
            ShowErrorBox(AppGlobal.User, "印刷用MDB操作中にエラーが発生しました。", Err.GetException.GetBaseException)
        End If
        If errorNo = 2 Then
            If MySql <> "" Then
                ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。('" & MySql & "')", Err.GetException.GetBaseException)
            Else
                ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。", Err.GetException.GetBaseException)
            End If
        End If
        If errorNo = 3 Then
            ShowErrorBox(AppGlobal.User, "印刷データ書込み中にエラーが発生しました。", Err.GetException.GetBaseException)
            mDatabase.mConnection.Close()
        End If
        If errorNo = 4 Then
            ShowErrorBox(AppGlobal.User, "印刷処理中にエラーが発生しました。", Err.GetException.GetBaseException)
            mDatabase.mConnection.Close()
        End If
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Excel print for one place. cnt_all_ToExcel fills the grid and PrintData, then the template
    ''' path is checked, the temp .xlsx is removed and ExcelPrint runs. It returns True after
    ''' printing, and False when there is nothing to print or the template is missing. Printing
    ''' errors are shown by the inner Catch. Other errors reach the outer Catch, which resets the
    ''' batch fields and reports by errorNo.
    ''' </summary>
    Private Function LST_prin_ToExcel(ByRef IDX As Short, ByRef P_i As Short) As Boolean
        Dim result As Boolean = True
        Dim PrintData(-1) As 時間別投票
        Try
            If cnt_all_ToExcel(1, P_i, PrintData) = False Then
                result = False

                If ALLPutFlg = False Then
                    Cursor.Current = System.Windows.Forms.Cursors.Arrow
                    job_msg.Text = "印刷の対象となるデータは有りませんでした。"
                    job_msg.Refresh()
                    j_bar.Value = 0
                    Return False
                ElseIf Not isAllPlace.Contains(CStr(i_honcd.SelectedValue)) Then
                    Return False
                End If
            Else
                If ALLPutFlg Then
                    ALLPutCnt += 1
                End If
            End If

            ' This is reached only in a batch run with nothing counted and an "AA" or "BB"
            ' selection, where result is already False from the failed tally.
            If ALLPutFlg AndAlso isAllPlace.Contains(CStr(i_honcd.SelectedValue)) AndAlso ALLPutCnt = 0 Then
                Cursor.Current = System.Windows.Forms.Cursors.Arrow
                job_msg.Text = "印刷の対象となるデータは有りませんでした。"
                job_msg.Refresh()
                j_bar.Value = 0
                Return result
            End If

            j_bar.Value = 0
            job_msg.Text = "転送中・・・"
            job_msg.Refresh()

            Dim fileName = excelBase
            Dim filePath = IO.Path.Combine(GetXlsDirectoryPath(), fileName)
            Dim tempFilePath = calvolinCommon.GetTempXLSName(IO.Path.GetFileNameWithoutExtension(fileName), ".xlsx")
            If Not IO.File.Exists(filePath) Then
                Return False
            End If

            ' File.Delete does nothing when the file is absent, so a leftover temp file from an
            ' earlier run is removed without a check.
            IO.File.Delete(tempFilePath)

            errorNo = 4
            Try
                ' IDX = 1 is passed as a Boolean. Command2_Click sets IDX to 1 for _Command2_1 and
                ' to 0 for _Command2_0.
                ExcelPrint(IDX = 1, tempFilePath)
                If AppGlobal.System.XLSPrevToSave And IDX = 1 Then
                    OpenSaveDialog(fileName, tempFilePath)
                End If
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "印刷処理中にエラーが発生しました。", ex)
            End Try

            job_msg.Text = ""
            job_msg.Refresh()

            Return True

        Catch ex As Exception
            ' Falling out of this Catch returns False, the default value of the Boolean result.
            ALLPutFlg = False : ALLPutCnt = 0

            If errorNo = 2 Then
                If MySql <> "" Then
                    ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。('" & MySql & "')", ex)
                Else
                    ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。", ex)
                End If
            End If
            If errorNo = 3 Then
                ShowErrorBox(AppGlobal.User, "印刷データ書込み中にエラーが発生しました。", ex)
            End If
            If errorNo = 4 Then
                ShowErrorBox(AppGlobal.User, "印刷処理中にエラーが発生しました。", ex)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds the page header text used as PageBasicData.detail. It holds the optional w_na(P_i)
    ''' prefix, the place from i_honcd.Text, the election name with the option suffix, and the 開票区
    ''' part when PluralWard is set. Unlike LST_prin it carries no print time.
    ''' </summary>
    Private Function GetBesicData(P_i As Short) As String
        Dim lp_pu As String = ""
        Dim txt_Renamei As String = IIf(P_i = 0, lp_pu, w_na(P_i) & "  ") & "(投票場所：" & (Mid(i_honcd.Text, 4)) & ") "
        Dim txt_kuName As String = ""
        If AppGlobal.System.PluralWard Then
            If Strings.Left(_CmbKu_1.Text, 3) = "ALL" Then
                txt_kuName = "(開票区：全開票区) "
            Else
                txt_kuName = "(開票区：" & _CmbKu_1.Text.Substring(3).Trim & ") "
            End If
        End If
        Dim txt_senNa As String = "(選挙名：" & sen_na_SelectedText() & ")"


        If _Opt_kbn_0.Checked = True Then
            txt_senNa = txt_senNa & "：期日前投票"
        ElseIf _Opt_kbn_1.Checked = True Then
            txt_senNa = txt_senNa & "：不在者投票"
        ElseIf _Opt_kbn_2.Checked = True Then
            txt_senNa = txt_senNa & "：期日前投票 ＆ 不在者投票"
        End If

        Return txt_Renamei & txt_senNa & txt_kuName
    End Function
    Private Function LST_prin_all(ByRef IDX As Short, ByRef P_i As Short) As Boolean

        ' Report-database batch print. cnt_all_put writes lp_tim_all for every place that has
        ' data, then one snk_com header row is added and AcPrint runs "08_時間別一括". While ALLPutCnt
        ' is still 0 it shows the no-data message and stops before adding the header.
        Dim lp_pu As String

        Dim upd_rec As Integer

        Dim txt_Renamei As String
        Dim txt_kuName As String
        Dim txt_senNa As String
        Dim txt_shori As String

        Dim sqlCmdBd As OleDb.OleDbCommandBuilder
        Dim Cmd_SQL As OleDb.OleDbCommand

        On Error GoTo L0

        LST_prin_all = True

        '----------------------------------------------------
        '   選挙が未定の場合の処理
        '----------------------------------------------------
        cnt_all_put(1, P_i)

        If ALLPutCnt = 0 Then
            Cursor.Current = System.Windows.Forms.Cursors.Arrow
            job_msg.Text = "印刷の対象となるデータは有りませんでした。"
            job_msg.Refresh()
            j_bar.Value = 0
            mDatabase.mConnection.Close()
            Exit Function
        End If

        j_bar.Value = 0
        job_msg.Text = "転送中・・・"
        job_msg.Refresh()

        lp_pu = ""

        ' After cnt_all_put, i_honcd still holds the last place it selected, so the header names
        ' that place.
        txt_Renamei = IIf(P_i = 0, lp_pu, w_na(P_i) & "  ") & "(投票場所：" & (Mid(i_honcd.Text, 4)) & ") "

        If AppGlobal.System.PluralWard Then
            If Strings.Left(_CmbKu_1.Text, 3) = "ALL" Then
                txt_kuName = "(開票区：全開票区) "
            Else
                txt_kuName = "(開票区：" & _CmbKu_1.Text.Substring(3).Trim & ") "
            End If
        Else
            txt_kuName = ""
        End If
        '   11.06.23 汎用帳票　実行日確定変更
        txt_senNa = "(選挙名：" & sen_na_SelectedText() & ")"


        If _Opt_kbn_0.Checked = True Then
            txt_senNa = txt_senNa & "：期日前投票"
        ElseIf _Opt_kbn_1.Checked = True Then
            txt_senNa = txt_senNa & "：不在者投票"
        ElseIf _Opt_kbn_2.Checked = True Then
            txt_senNa = txt_senNa & "：期日前投票 ＆ 不在者投票"
        End If
        txt_shori = "印刷時刻：" & PrintTime(0)

        '------------------------------------------------------------------
        '    印刷用ＭＤＢ作成・日付データコード
        '        ↓
        '------------------------------------------------------------------
        mDataTable.Clear()

        MySql = "SELECT * FROM snk_com;"

        Cmd_SQL = New OleDb.OleDbCommand(MySql, mDatabase.mConnection)

        mAdapter.SelectCommand = Cmd_SQL

        mAdapter.Fill(mDataSet, "snk_com")

        mDataTable = mDataSet.Tables("snk_com")

        mDataRow = mDataTable.NewRow()
        mDataRow("lp_key") = "01"
        mDataRow("lp_wk1") = txt_Renamei & txt_senNa & txt_kuName
        mDataRow("lp_wk2") = " "
        mDataRow("lp_wk3") = " "
        mDataRow("lp_wk4") = txt_shori
        mDataRow("lp_wk5") = "投　　票　　区　　分"

        mDataTable.Rows.Add(mDataRow)

        '   追加
        sqlCmdBd = New System.Data.OleDb.OleDbCommandBuilder(mAdapter)

        upd_rec = mAdapter.Update(mDataSet, "snk_com")

        mDataTable.Clear()

        ' Here F_TEMP_TBL is lp_tim_all, as set by cnt_all_put.
        mAdapter.Fill(mDataSet, F_TEMP_TBL)

        mDataTable = mDataSet.Tables(F_TEMP_TBL)

        '   End　追加

        '    ↑
        '   End 印刷用ＭＤＢ作成・日付データコード
        '------------------------------------------------------------------

        errorNo = 4
        AcPrint("08_時間別一括", IDX, 1)

        job_msg.Text = ""
        job_msg.Refresh()

        sqlCmdBd.Dispose()
        Cmd_SQL.Dispose()

        mDatabase.mConnection.Close()
        On Error GoTo 0
        Exit Function
L0:
        ALLPutFlg = False
        ALLPutCnt = 0

        If Not IsNothing(mDatabase) Then
            mDatabase.mConnection.Close()
        End If

        '---------------------------------------------------------------------------------------------------------------------
        'エラー
        If errorNo = 1 Then
            ShowErrorBox(AppGlobal.User, "印刷用MDB操作中にエラーが発生しました。", Err.GetException.GetBaseException)
        End If
        If errorNo = 2 Then
            If MySql <> "" Then
                ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。('" & MySql & "')", Err.GetException.GetBaseException)
            Else
                ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。", Err.GetException.GetBaseException)
            End If
        End If
        If errorNo = 3 Then
            ShowErrorBox(AppGlobal.User, "印刷データ書込み中にエラーが発生しました。", Err.GetException.GetBaseException)
            mDatabase.mConnection.Close()
        End If
        If errorNo = 4 Then
            ShowErrorBox(AppGlobal.User, "印刷処理中にエラーが発生しました。", Err.GetException.GetBaseException)
            mDatabase.mConnection.Close()
        End If
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Returns characters 14 to 33 of the election combo text, trimmed, the same slice that
    ''' LST_prin and cnt_all_put take inline.
    ''' </summary>
    Private Function sen_na_SelectedText() As String
        Return Trim(Mid(sen_na.Text, 14, 20))
    End Function

    ''' <summary>
    ''' Excel batch print. cnt_all_put_ToExcel fills dic and ALLPutCnt. When no place was counted
    ''' the method returns False; otherwise the template is checked and ExcelPrint runs. Errors go
    ''' to L0, which resets the batch fields and reports by errorNo, treating any stage other than 3
    ''' and 4 as a data-fetch error.
    ''' </summary>
    Private Function LST_prin_all_ToExcel(ByRef IDX As Short, ByRef P_i As Short) As Boolean
        On Error GoTo L0
        Dim dic = New Dictionary(Of PageBasicData, 時間別投票())
        cnt_all_put_ToExcel(1, P_i, dic)
        If ALLPutCnt = 0 Then
            Cursor.Current = System.Windows.Forms.Cursors.Arrow
            job_msg.Text = "印刷の対象となるデータは有りませんでした。"
            job_msg.Refresh()
            j_bar.Value = 0
            Return False
        End If
        j_bar.Value = 0
        job_msg.Text = "転送中・・・"
        job_msg.Refresh()


        Dim fileName = excelBasePart
        Dim filePath = IO.Path.Combine(GetXlsDirectoryPath(), fileName)
        Dim tempFilePath = calvolinCommon.GetTempXLSName(IO.Path.GetFileNameWithoutExtension(fileName), ".xlsx")
        If Not IO.File.Exists(filePath) Then
            Return False
        End If

        IO.File.Delete(tempFilePath)

        errorNo = 4

        ExcelPrint(IDX = 1, tempFilePath)

        If AppGlobal.System.XLSPrevToSave And IDX = 1 Then
            OpenSaveDialog(fileName, tempFilePath)
        End If

        job_msg.Text = ""
        job_msg.Refresh()

        On Error GoTo 0
        Exit Function
L0:
        ALLPutFlg = False
        ALLPutCnt = 0
        If errorNo = 4 Then
            ShowErrorBox(AppGlobal.User, "印刷処理中にエラーが発生しました。", Err.GetException.GetBaseException)
        ElseIf errorNo = 3 Then
            ShowErrorBox(AppGlobal.User, "印刷データ書込み中にエラーが発生しました。", Err.GetException.GetBaseException)
        Else
            ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。", Err.GetException.GetBaseException)
        End If
        On Error GoTo 0
    End Function


    Private Sub LST_prin_FoldAll(ByVal isPrev As Integer)
        '/****************************************************************************
        '   印刷処理（一括)
        '/****************************************************************************

        Dim ds_DataTable As Data.DataTable = Nothing

        ' Three guarded steps follow, each with its own errorNo and message: fetch the counts,
        ' write the workbook from the template, print it. Any failure shows its box and ends the
        ' run.
        Dim senData As ElectionData = SenkyoInf(sen_na.SelectedIndex)

        Try
            errorNo = 2
            ds_DataTable = cnt_all_FoldAll(senData)

            ' A null table or a table with no rows ends the run with only a status message.
            If ds_DataTable Is Nothing OrElse Not ds_DataTable.AsEnumerable().Any() Then
                job_msg.Text = "印刷の対象となるデータは有りませんでした。"
                Exit Sub
            End If

        Catch ex As Exception
            ' MySql holds the period query, which cnt_all_FoldAll stores just before running it,
            ' so the box shows the SQL that failed.
            ShowErrorBox(AppGlobal.User, "印刷データ取得中にエラーが発生しました。", ex, MySql)
            Exit Sub
        End Try

        Dim TempFileName As String = excelBase_FoldAll

        Dim OutputFullPath As String = ""

        Try
            errorNo = 3
            OutputFullPath = WriteExcel_FoldAll(TempFileName, senData, ds_DataTable)
            ' An empty path from WriteExcel_FoldAll is turned into a FileNotFoundException, so the
            ' Catch below reports it like any other write failure.
            If String.IsNullOrEmpty(OutputFullPath) Then
                '   excelテンプレートが見つからない
                Throw New FileNotFoundException("""" & TempFileName & """から帳票を作成できませんでした。")
            End If
        Catch ex As Exception
            '   Excel作成処理中にエラーが発生しました。
            ShowErrorBox(AppGlobal.User, "印刷データ書込み中にエラーが発生しました。", ex)
            Exit Sub
        End Try

        '--------------------------------------------------
        '   Excel印刷
        '-------------------------------------------------
        Try
            errorNo = 4
            ExcelPrint((isPrev = 1), OutputFullPath)
            If AppGlobal.System.XLSPrevToSave And isPrev = 1 Then
                OpenSaveDialog(TempFileName, OutputFullPath)
            End If

        Catch ex As Exception
            '   Excel印刷処理中にエラーが発生しました。
            ShowErrorBox(AppGlobal.User, "印刷処理中にエラーが発生しました。", ex)
            Exit Sub
        End Try


    End Sub
    ''    期日前投票数集計表_時間別投票数用SELECTクエリ
    Private Function cnt_all_FoldAll(ByVal senData As ElectionData) As DataTable
        ' Builds one query for the period report. An inner query picks the place, date and time
        ' columns of 投票情報 per option, limited to the election's 名簿区分, 執行日 and 選挙ID and to the date
        ' span. The outer query maps the times to codes and counts per place, date, code and 性別.
        ' The SQL is stored in MySql before it runs.
        Dim date_from As DateTime
        Dim date_to As DateTime

        Dim condVote As String = ""
        Dim condAccept As String = ""
        Dim condPlace As String = "NULL"
        Dim condDate As String = "NULL"
        Dim condTimeSec As String = "NULL"
        Dim cntOnTime As String

        '   条件の作成
        If _Opt_kbn_0.Checked Then
            condVote = "投票状態 = '6'"
            condAccept = "受付区分 = '01'"
            condPlace = "投票場所"
            condDate = "投票日"
            condTimeSec = "投票処理日時"
        ElseIf _Opt_kbn_1.Checked Then
            condVote = "投票状態 = '2'"
            condAccept = "受付区分 = '11'"
            condPlace = "不在受理場所"
            condDate = "不在受理日"
            condTimeSec = "不在受理処理日時"
        Else
            condVote = "投票状態 IN ('2', '6')"
            condAccept = "受付区分 IN ('01', '11')"
            ' Under the combined option the place, date and time columns are chosen per record by
            ' 投票状態: '6' reads the 投票 columns and '2' reads the 不在受理 columns.
            condPlace = QueryCaseWhen("投票状態 = '6'", "投票場所", "投票状態 = '2'", "不在受理場所")
            condDate = QueryCaseWhen("投票状態 = '6'", "投票日", "投票状態 = '2'", "不在受理日")
            condTimeSec = QueryCaseWhen("投票状態 = '6'", "投票処理日時", "投票状態 = '2'", "不在受理処理日時")
        End If

        '   集計期間
        Dim res_date_from As Boolean = AppGlobal.Format.TryParseDate(txtDateFrom.Text, date_from)
        If Not res_date_from Then
            date_from = DateTime.MinValue
        End If
        Dim res_date_to As Boolean = AppGlobal.Format.TryParseDate(txtDateTo.Text, date_to)
        If Not res_date_to Then
            date_to = DateTime.MaxValue
        End If

        '   投票情報テーブル抽出クエリ
        Dim qryInfo As String = "SELECT 個人番号, 名簿区分, 執行日, "
        qryInfo &= condPlace & " AS 受付場所, "
        qryInfo &= condDate & " AS 受領日, "
        qryInfo &= "(" & condTimeSec & ") AS 受付時刻 "
        qryInfo &= " FROM 投票情報 "
        ' ToString("d") writes ListCode as plain decimal digits before GetSqlString quotes it.
        qryInfo &= "WHERE 名簿区分 = " & AppGlobal.DB.GetSqlString(senData.ListCode.ToString("d"), True)
        qryInfo &= " AND 執行日 = " & GetSqlDayValue(senData.ExecuteDay)
        qryInfo &= " AND 選挙ID = " & senData.ID.ToString()
        qryInfo &= " AND 取消日時 IS NULL "
        qryInfo &= " AND " & condVote
        qryInfo &= " AND " & condAccept
        qryInfo &= " AND (" & condDate & " BETWEEN " & GetSqlDayValue(date_from) & " AND " & GetSqlDayValue(date_to) & ")"
        ' 選挙人台帳との結合クエリ
        cntOnTime = CaseWhenOnTime("t.受付時刻")
        ' The outer query maps t.受付時刻 to codes with CaseWhenOnTime and repeats that expression in
        ' GROUP BY. With an empty timeTable the expression is empty and the SQL cannot run. INNER
        ' JOIN drops records without a register match, unlike the LEFT JOIN in CountQuery.
        Dim query As String = "SELECT DISTINCT t.受付場所, t.受領日, " & cntOnTime & " AS 時刻コード, 選挙人台帳.性別, COUNT(t.個人番号) AS TCNT" &
                                            " FROM (" & qryInfo &
            ") AS t" &
            " INNER JOIN 選挙人台帳" &
            " ON t.個人番号 = 選挙人台帳.個人番号" &
            " AND t.名簿区分 = 選挙人台帳.名簿区分" &
            " AND t.執行日 = 選挙人台帳.執行日"
        '   投票区情報
        If AppGlobal.System.PluralWard Then
            If Strings.Left(_CmbKu_1.Text, 3) <> "ALL" Then
                Dim kuArray As String = Mirenia.MakeTok(_CmbKu_0, _CmbKu_1)
                If kuArray <> "" Then
                    '   単一投票区指定なら投票区でチェック
                    query &= " WHERE 選挙人台帳.投票区コード IN (" & kuArray & ")"
                End If
            End If
        End If
        query &= " GROUP BY t.受付場所, t.受領日, " &
                         cntOnTime & ",性別;"
        MySql = query
        Return AppGlobal.DB.GetDataTable(query)

    End Function
    ''' <summary>
    ''' Passes its arguments unchanged and in order to AppGlobal.DB.QueryCaseWhen. As
    ''' cnt_all_FoldAll uses it, the arguments alternate between condition and value.
    ''' </summary>
    Public Function QueryCaseWhen(ParamArray cond_value As String()) As String
        Return AppGlobal.DB.QueryCaseWhen(cond_value)
    End Function

    ''' <summary>
    ''' Offers to save a copy of the printed workbook. Copy overwrites an existing file at the
    ''' chosen path, and Cancel leaves the file at fromPath as it is.
    ''' </summary>
    Private Sub OpenSaveDialog(fileName As String, fromPath As String)
        SaveDlg.FileName = fileName
        If SaveDlg.ShowDialog() = DialogResult.OK Then
            IO.File.Copy(fromPath, SaveDlg.FileName, True)
        End If
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_0.Click, _Command2_1.Click
        ' Print buttons: _Command2_0 sends IDX 0 and any other sender IDX 1. The batch fields are
        ' cleared first, then the i_honcd value picks the path. Select Case compares text under
        ' Option Compare Text, so letter case does not matter.
        Dim IDX As Short

        '------------------------------
        '   初期化
        '------------------------------
        Dim wkCode As String = ""
        Dim guchi As String = ""
        ALLPutFlg = False : ALLPutCnt = 0

        If eventSender.Equals(_Command2_0) Then
            IDX = 0
        Else
            IDX = 1
        End If

        job_msg.Text = ""
        job_msg.Refresh()


        Select Case i_honcd.SelectedValue
            Case "AA"
                Try
                    ' ALLPutFlg is set before the batch, so the place changes the batch makes in
                    ' i_honcd do not rerun i_honcd_SelectedIndexChanged. Finally clears the flags
                    ' and reselects "AA", even when printing throws.
                    ALLPutFlg = True
                    If UseExcel(excelBasePart) Then
                        LST_prin_all_ToExcel(IDX, 0)
                    Else
                        LST_prin_all(IDX, 0)
                    End If
                Finally
                    ALLPutFlg = False : ALLPutCnt = 0
                    i_honcd.SelectedValue = "AA"
                End Try
            Case "BB"
                If UseExcel(excelBase_FoldAll) = False Then
                    ShowErrorBox(AppGlobal.User, excelBase_FoldAll & " の雛形ファイルが見つかりません。")
                    Exit Sub
                End If
                LST_prin_FoldAll(IDX)
            Case Else
                If UseExcel(excelBase) Then
                    LST_prin_ToExcel(IDX, 0)
                Else
                    LST_prin(IDX, 0)
                End If
        End Select
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Me.Close()
    End Sub

    Private Sub _22_時間別投票状況_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Keys keeps the modifiers in the high word (Shift &H10000, Control &H20000, Alt &H40000),
        ' so dividing by &H10000 gives 1, 2 or 4, or their sums. For example, Ctrl+A (&H20041)
        ' gives 2.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
    End Sub

    Private Sub _22_時間別投票状況_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        ' Setup order matters. timeTable is loaded before SetDispColumn, because the non-fixed
        ' layout builds its columns from it. The place master gets its "00" row before it is
        ' bound, so index 0 selects the all-place tally.
        Dim 計 As String = ""

        Dim dt As DataTable = Nothing
        If Not Me.Owner Is Nothing Then
            SetFocusBtnColor(Command1, 0)
            SetFocusBtnColor(Command3, 0)
            SetFocusBtnColor(_Command2_0, 0)
            SetFocusBtnColor(_Command2_1, 0)

            SetFocusCmbColor(i_honcd, 0)
            SetFocusCmbColor(sen_na, 0)
            SetFocusCmbColor(_CmbKu_0, 0)
            SetFocusCmbColor(_CmbKu_1, 0)

        End If

        cnt_lst.ColumnHeadersDefaultCellStyle.Font = New Font("MS UI Gothic", 11)
        cnt_lst.DefaultCellStyle.Font = New Font("MS UI Gothic", 11)

        InitializeErrorBox(Me, AppGlobal.System)

        ' There is no ORDER BY, so rows come in the database's order. SetDispColumn and
        ' CaseWhenOnTime both take that order as ascending time.
        timeTable = AppGlobal.DB.GetDataTable("SELECT CodeI, DataD From [速報集計時刻マスタ]")

        SetDispColumn(Not chk_Xls.Checked)

        i_honcd.Items.Clear()
        Try
            '-- 開票所コンボボックス設定
            受付場所マスタ = 受付場所ComboboxSource()
            受付場所マスタ.Rows.InsertAt(受付場所ComboboxSource_NewRow(受付場所マスタ, mPlaceCode_All, "全庁集計", "0", "0"), 0)

            i_honcd.DisplayMember = "受付場所名"
            i_honcd.ValueMember = "受付場所コード"
            i_honcd.DataSource = 受付場所ComboboxSource_Filter(受付場所マスタ, "", "", False)
            i_honcd.SelectedIndex = 0
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "受付場所マスタデータの取得中にエラーが発生しました。", ex, MySql)
        End Try

        If Not dt Is Nothing Then
            dt.Dispose() : dt = Nothing
        End If

        sen_na.Items.Clear()
        setStateList(sen_na)
        If sen_na.Items.Count > 0 Then
            sen_na.SelectedIndex = 0
        End If

        If Not AppGlobal.System Is Nothing AndAlso AppGlobal.System.PluralWard Then
            If 選挙区開票区Combobox_Is行政区() Then
                Label5.Text = "【行政区】"
            End If
        End If

        If AppGlobal.System.PluralWard Then
        Else
            Frame6.Visible = False
        End If

        ' Reader-level users can still tally, but they cannot print or switch the Excel layout.
        If AppGlobal.User.IsLevelReader(False) Then
            chk_Xls.Enabled = False
            _Command2_0.Enabled = False
            _Command2_1.Enabled = False

        End If
    End Sub
    Private Sub i_honcd_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles i_honcd.Format
        ' Each bound row is formatted through 受付場所ComboboxSource_Format. e.ListItem is a
        ' DataRowView because the combo is bound to a DataTable.
        Dim row = DirectCast(e.ListItem, DataRowView).Row
        e.Value = 受付場所ComboboxSource_Format(row)
    End Sub

    Private Function 受付場所ComboboxSource_Format(row As DataRow) As String
        ' 受付場所コード is a String and the 00 pattern has no effect on strings, so the code is written
        ' as stored, followed by two spaces and the name. A code "05" gives text starting "05  ".
        Return String.Format("{0:00}  {1}", row.Field(Of String)("受付場所コード"), row.Field(Of String)("受付場所名"))
    End Function

    ''' <summary>
    ''' Sets both span boxes to today's date text, which cnt_all_FoldAll parses back with
    ''' TryParseDate.
    ''' </summary>
    Private Sub InitializeDateSpan()
        Dim todayText = AppGlobal.Format.ToJP(Today)
        txtDateFrom.Text = todayText
        txtDateTo.Text = todayText
    End Sub
    ''' <summary>
    ''' Rebuilds the grid columns in this order: date, left total, time columns, right total.
    ''' fixRange True gives thirteen hour columns for 8 to 20 (indexes 2 to 14), as cnt_all expects.
    ''' False gives one column per timeTable row, as cnt_all_ToExcel expects. With no timeTable and
    ''' fixRange False, it stops after the first two columns.
    ''' </summary>
    Private Sub SetDispColumn(fixRange As Boolean)
        cnt_lst.Columns.Clear()
        cnt_lst.Columns.Add("日付", "日付")
        cnt_lst.Columns.Add("横計1", "横計:計(男,女)")
        cnt_lst.Columns(0).Frozen = True

        Dim j, Max As Integer
        If fixRange Then
            '---------------------------
            '       固定範囲
            '---------------------------
            cnt_lst.Columns.Add("８時", "８時:計(男,女)")
            cnt_lst.Columns.Add("９時", "９時:計(男,女)")
            cnt_lst.Columns.Add("10時", "10時:計(男,女)")
            cnt_lst.Columns.Add("11時", "11時:計(男,女)")
            cnt_lst.Columns.Add("12時", "12時:計(男,女)")
            cnt_lst.Columns.Add("13時", "13時:計(男,女)")
            cnt_lst.Columns.Add("14時", "14時:計(男,女)")
            cnt_lst.Columns.Add("15時", "15時:計(男,女)")
            cnt_lst.Columns.Add("16時", "16時:計(男,女)")
            cnt_lst.Columns.Add("17時", "17時:計(男,女)")
            cnt_lst.Columns.Add("18時", "18時:計(男,女)")
            cnt_lst.Columns.Add("19時", "19時:計(男,女)")
            cnt_lst.Columns.Add("20時", "20時:計(男,女)")

        Else
            '---------------------------------
            '       時刻マスタ該当者のみ（通常）
            '---------------------------------
            If timeTable Is Nothing Then Exit Sub
            Dim timeValue As DateTime
            Dim datetimeText As String
            For Each row As DataRow In timeTable.Rows
                timeValue = row.Field(Of DateTime)("DataD")
                ' Whole hours show as H時 and other times as H時mm分: 09:00 gives "9時" and 13:30
                ' gives "13時30分".
                datetimeText = If(timeValue.Minute = 0, timeValue.ToString("H時"), timeValue.ToString("H時mm分"))
                cnt_lst.Columns.Add(datetimeText, datetimeText & ":計(男,女)")
            Next
        End If

        cnt_lst.Columns.Add("横計2", "横計:計(男,女)")

        cnt_lst.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        cnt_lst.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        cnt_lst.Columns(0).Width = VB6.TwipsToPixelsX(1200)
        cnt_lst.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        cnt_lst.Columns(1).Width = VB6.TwipsToPixelsX(2500)

        ' j from 0 to Max sets columns 2 to Max + 2, which covers every time column and the
        ' right-hand total. For example, 13 gives columns 2 to 15.
        Max = If(fixRange, 13, timeTable.Rows.Count)
        For j = 0 To Max
            Dim ColIdx As Integer = j + 2
            cnt_lst.Columns(ColIdx).Width = VB6.TwipsToPixelsX(2100)
            cnt_lst.Columns(ColIdx).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        cnt_lst.Rows.Add(2)

    End Sub

    ''' <summary>
    ''' Builds a SQL expression that maps a time column to a timeTable CodeI. The code of row i
    ''' covers DataD(i) up to DataD(i+1); row 0 also covers everything before DataD(1), and the last
    ''' row covers everything from its own DataD on. With 08:00, 09:00 and 10:00 holding codes 1, 2
    ''' and 3, 07:30 gives 1, 09:15 gives 2 and 10:45 gives 3. SQL Server gets a CASE and Jet gets a
    ''' Switch.
    ''' </summary>
    Private Function CaseWhenOnTime(Optional ByVal checkColumn As String = "[投票処理日時]") As String
        '--------------------------------------
        'CaseWhen系クエリの時刻コードを
        '時刻マスタで設定された時刻で作る
        '--------------------------------------
        If timeTable Is Nothing OrElse timeTable.Rows.Count < 1 Then
            Return String.Empty
        End If
        Dim getTimeSql = Function(i As Integer) AppGlobal.DB.GetSqlTimeValue(timeTable.Rows(i).Field(Of DateTime)("DataD"), True)
        Dim getTimeSqlKode = Function(i As Integer) timeTable.Rows(i).Field(Of Byte)("CodeI")

        Dim sqlIfFullString As String = ""
        Dim sqlWhenElseString As String = ""
        Dim sqlElseLogic As String = ""

        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            ' Style 108 gives fixed-width hh:mi:ss text, so comparing it with the time literal as
            ' text follows clock order. A null time fails every WHEN and falls to the ELSE, the
            ' last code.
            sqlIfFullString = "CASE WHEN CONVERT(VARCHAR(8), {0}, 108) < {1} THEN {2}"
            sqlWhenElseString = " WHEN CONVERT(VARCHAR(8), {0}, 108) >= {1} AND CONVERT(VARCHAR(8), {0}, 108) < {2} THEN {3}"
            sqlElseLogic = " ELSE {0} END "
        ElseIf AppGlobal.DB.Kind = DatabaseKind.MdbJet Or _
               AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
            ' Jet replaces a null time with 00:00:00, so a null time takes the first code whenever
            ' DataD of row 1 is after midnight.
            sqlIfFullString = "Switch(TimeValue(IIf(IsNull({0}), #00:00:00#, {0})) < {1},{2}"
            sqlWhenElseString = ",TimeValue(IIf(IsNull({0}), #00:00:00#, {0})) >= {1} AND TimeValue(IIf(IsNull({0}), #00:00:00#, {0})) < {2}, {3}"
            sqlElseLogic = ", True, {0})"

        End If
        ' The first branch reads row 1, or row 0 when the table has only one row. With no rows
        ' the method has already returned an empty string.
        Dim returnResult As String = String.Format(sqlIfFullString, checkColumn,
                                       getTimeSql(If(timeTable.Rows.Count > 1, 1, 0)),
                                       getTimeSqlKode(0))
        Dim sFmt As String = sqlWhenElseString
        ' The middle branches cover rows 1 to Rows.Count - 2, and the last row is left to the
        ' ELSE.
        For i = 1 To timeTable.Rows.Count - 2
            returnResult &= String.Format(sFmt, checkColumn,
                                         getTimeSql(i),
                                         getTimeSql(i + 1),
                                         getTimeSqlKode(i))
        Next
        returnResult &= String.Format(sqlElseLogic, getTimeSqlKode(timeTable.Rows.Count - 1))

        Return returnResult
    End Function

    Private Sub _22_時間別投票状況_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Releases what InitializeErrorBox set up in Load.
        DisposeErrorBox()
    End Sub

    Private Sub i_honcd_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles i_honcd.SelectedIndexChanged
        ' Selection changes made by a batch run are ignored. "AA" disables the tally button. "BB"
        ' also forces chk_Xls on, which rebuilds the columns through chk_Xls_CheckedChanged, and
        ' shows the date span that cnt_all_FoldAll reads. Other codes enable both controls.
        If ALLPutFlg Then Exit Sub
        pnlDateSpan.Visible = False
        Select Case i_honcd.SelectedValue
            Case "AA"
                Command1.Enabled = False
                chk_Xls.Enabled = True
            Case "BB"
                Command1.Enabled = False
                chk_Xls.Checked = True
                chk_Xls.Enabled = False
                pnlDateSpan.Visible = True
            Case Else
                Command1.Enabled = True
                chk_Xls.Enabled = True
        End Select

    End Sub

    Private Function i_honcd_ItemRow(ByVal index As Integer) As DataRow
        ' The items are DataRowView objects because i_honcd is bound to a DataTable. DirectCast
        ' throws for any other item type.
        Return DirectCast(i_honcd.Items(index), DataRowView).Row
    End Function
    Private Function i_honcd_ItemValue(ByVal index As Integer) As String
        Return i_honcd_ItemRow(index).Field(Of String)("受付場所コード")
    End Function
    Private Function i_honcd_ItemText(ByVal index As Integer) As String
        Return i_honcd_ItemRow(index).Field(Of String)("受付場所名")
    End Function
    Private Sub sen_na_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sen_na.SelectedIndexChanged

        If Command1.Enabled Then
            Command1.Focus()
        End If

        If AppGlobal.System.PluralWard Then
            選挙区開票区ComboBox_Reload(_CmbKu_0, _CmbKu_1, SenkyoInf(sen_na.SelectedIndex).KindCodeString)
        End If
    End Sub
    Private Sub CmbKu_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles _CmbKu_0.SelectedIndexChanged
        Try
            ' _CmbKu_1 is set to its first item after the reload, whether the reload succeeded or
            ' not.
            Ku1_Reload(_CmbKu_0, _CmbKu_1)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "開票区情報の取得中にエラーが発生しました。", ex)
        End Try

        _CmbKu_1.SelectedIndex = 0
    End Sub

    Private Sub _CmbKu_1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _CmbKu_1.SelectedIndexChanged
        If AppGlobal.System.PluralWard Then
            Dim guchi = AreaTab.選挙区開票区Container.Ku0_SelectedCode()
            Dim ku = AreaTab.選挙区開票区Container.Ku1_SelectedCode()
            ' Rebinds i_honcd to the master, filtered by the codes that AreaTab reports for the
            ' two 開票区 combos.
            i_honcd.DataSource = 受付場所ComboboxSource_Filter(受付場所マスタ, guchi, ku, False)
        End If
    End Sub

    Private Sub chk_Xls_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Xls.CheckedChanged
        ' Checked selects the timeTable layout, and unchecked selects the fixed 8-to-20 layout.
        SetDispColumn(Not chk_Xls.Checked)
    End Sub

    Private Sub setStateList(pCombo As System.Windows.Forms.ComboBox)
        ' Key is bound as the value, so sen_na.SelectedValue is the Byte CodeI that the Excel
        ' queries compare with 照合.
        pCombo.ValueMember = "Key"
        pCombo.DisplayMember = "Value"
        pCombo.DataSource = getStateMaster()
    End Sub
    Private Function getStateMaster() As List(Of KeyValuePair(Of Byte, String))
        ' On failure the error box is shown and an empty list is returned, which leaves sen_na
        ' with no items.
        Dim result As New List(Of KeyValuePair(Of Byte, String))
        Dim sql = "SELECT CodeI, CodeS AS StateName FROM 照合マスタ ORDER BY CodeI"
        Dim dt As DataTable = Nothing
        Try
            dt = AppGlobal.DB.GetDataTable(sql)
            result = (From row In dt
                     Select New KeyValuePair(Of Byte, String)(
                        row.Field(Of Byte)("CodeI"),
                        row.Field(Of String)("StateName")
                     )).ToList
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "状態マスタの取得中にエラーが発生しました。", ex, sql)
        Finally
            If Not dt Is Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Counts 署名簿情報 records joined to the register, per date (cut by CONVERT), per time code from
    ''' 署名簿受付日 and per 性別. INNER JOIN drops records with no register match. 照合 is compared with
    ''' ｐState unquoted. A place other than "00" is quoted by GetSqlString.
    ''' </summary>
    Private Function cnt_all_QueryToExcel_避難者(ByVal pPlace As String, ByVal ｐState As String) As String
        Dim result As String = ""
        result = "SELECT 受領日, 時刻コード, 性別, COUNT(*) AS tcnt FROM"
        result &= "("
        result &= "SELECT CONVERT(DATE, 署名簿受付日) AS 受領日"
        result &= ", 性別"
        result &= ", (" & CaseWhenOnTime("署名簿受付日") & ") AS 時刻コード"
        result &= " FROM 署名簿情報 AS s"
        result &= " INNER JOIN 選挙人台帳 AS d"
        result &= " ON s.個人番号 = d.個人番号 AND s.名簿区分 = d.名簿区分 AND s.執行日 = d.執行日"
        result &= " WHERE 照合 = " & ｐState
        If Not (pPlace = mPlaceCode_All) Then
            result &= " AND 受付場所 = " & AppGlobal.DB.GetSqlString(pPlace, False)
        End If
        result &= ") AS dt"
        result &= " GROUP BY 受領日, 時刻コード, 性別"
        result &= " ORDER BY 受領日, 時刻コード, 性別"

        Return result
    End Function


    ''' <summary>
    ''' Key for the per-place pages built by cnt_all_put_ToExcel: the place code, the formatted
    ''' place name, and the header text from GetBesicData.
    ''' </summary>
    Public Structure PageBasicData
        Public code As String
        Public name As String
        Public detail As String
    End Structure

    ''' <summary>
    ''' Tally for one receipt date. The tally methods size lp_m and lp_w to 25 slots. Slots 0 to 23
    ''' take hours, or time codes in the Excel path, and slot 24 takes the total, for 性別 1 and 2
    ''' respectively. Copying the structure shares the arrays.
    ''' </summary>
    Private Structure 時間別投票
        Public lp_tday As DateTime
        Public lp_sen As String
        Public lp_m() As Integer
        Public lp_w() As Integer
        Public lp_wk As String
        Public lp_cd As String
    End Structure

End Class
