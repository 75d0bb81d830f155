' Builds the print data for a double-registration notice or inquiry-reply form and its two
' confirmation lists, and stores the election name and document number used on them.
' Get_PrintData2 selects voter-register rows joined to their movement records, filtered by
' destination municipality and a date range. It turns each kept row into a row of the temp print
' table and writes the rows back through mAdapter, using mDataSet and mDataTable across the fill,
' add and update steps. The kind option buttons relabel the date options and reload the settings
' held in tormedex under c_id '96'. The two command buttons delete that settings row and insert it
' again.
Option Compare Text

Imports System.Data.OleDb
Partial Public Class _39_二重登録通知書
    Inherits 帳票_Basis

#Region " Windows フォーム デザイナで生成されたコード "

    Friend WithEvents j_bar As System.Windows.Forms.ProgressBar
    Public WithEvents job_msg As System.Windows.Forms.Label
    Friend WithEvents Bx_senkyo As ControlBasisCombobox
    ''' <summary>
    ''' _i_day_0 and _i_day_1 are the start and end of the date range that Get_PrintData2 parses.
    ''' _opt_day_0 to _opt_day_2 choose which movement date the range is applied to.
    ''' </summary>
    Friend WithEvents _i_day_1 As ControlBasisTextboxDate
    Friend WithEvents _i_day_0 As ControlBasisTextboxDate
    Public WithEvents _opt_day_1 As System.Windows.Forms.RadioButton
    Public WithEvents _opt_day_0 As System.Windows.Forms.RadioButton
    Friend WithEvents cmb市区町村 As ControlBasisCombobox
    Friend WithEvents cmb都道府県 As ControlBasisCombobox
    Public WithEvents _opt_day_2 As System.Windows.Forms.RadioButton
    Public WithEvents FrameSyurui As System.Windows.Forms.GroupBox
    Public WithEvents _opt_syurui_tuuti As System.Windows.Forms.RadioButton
    Friend WithEvents i_go As ControlBasisTextbox
    Friend WithEvents i_senkyo As ControlBasisTextbox
    Friend WithEvents _command3_0 As ControlBasisButton
    Public WithEvents FrameBango As System.Windows.Forms.GroupBox
#End Region

#Region "メンバー変数定義"
    ''' <summary>
    ''' Holds the SQL text that Get_PrintData2 builds up piece by piece.
    ''' </summary>
    Private MySql As String
    ''' <summary>
    ''' Name of the temp print table. Get_PrintData2 sets it before it fills or updates anything.
    ''' </summary>
    Private F_TEMP_TBL As String

    ''' <summary>
    ''' Its connection is the one given to the select command of the temp table.
    ''' </summary>
    Private mDatabase As clsOperateMDB
    ''' <summary>
    ''' Reused for each output row added to mDataTable.
    ''' </summary>
    Private mDataRow As DataRow

    ''' <summary>
    ''' Indexed by Bx_senkyo.SelectedIndex in getSenkyoName, so it must line up with the combo's
    ''' items.
    ''' </summary>
    Private SenkyoInf() As ElectionData

    ''' <summary>
    ''' Set to 2 during extraction and to 3 during output, marking which stage was reached.
    ''' </summary>
    Private errorNo As Short

    ''' <summary>
    ''' c_key values in tormedex (c_id '96', c_skey '0') that keep notice and reply settings apart.
    ''' </summary>
    Const mstrKey_通知 As String = "01"
    Const mstrKey_照会回答 As String = "02"

#End Region

#Region "ロジックメソッド"

    ''' <summary>
    ''' Returns the number of rows that mAdapter.Update writes to the temp table. It returns 0 when
    ''' the local municipality code is blank or no register rows match. A source row produces no
    ''' output when its destination code is zero or is the local code, or when GetCityData returns
    ''' an empty string for it.
    ''' </summary>
    Private Function Get_PrintData2(ByVal pReportKind As mReportKind) As Integer
        Dim MyCommand As OleDbCommand
        Dim ListMyData As String          'リスト設定用
        Dim MyRecCount As Integer
        Dim Address As String
        Dim MyRe As String

        Dim mYotei As String = ""
        Dim sMuban As String = ""          '無番地等
        Dim sPrtSs As String = ""          '転送自庁宛名の添え書き

        'データセットするバーコードの配列
        Dim a_code As String() 'データセットするバーコードの配列

        Dim FROM_DATE_MIN As Date
        Dim FROM_DATE_MAX As Date

        Dim intRepoMaxRow As Integer
        Dim pTableCount As Integer

        Dim iCnt As Integer
        Dim intIdouDay As Integer
        Dim JCode As String
        Dim MyDataTable As DataTable = Nothing

        If AppGlobal.System.LocalCode.Trim = "" Then
            ShowInformationBox(Me, "自治体コードが設定されていません")
            Return 0
        End If

        '2014/02/20 共通文書番号システム導入 ADD --------------------------------
        F_TEMP_TBL = "snklp02new"
        '---------------------------------------------------------------------------

        Call mDataTable.Clear()

        ' Selecting the whole temp table gives the adapter a select command. The
        ' OleDbCommandBuilder below needs that command to produce the insert statements for
        ' Update.
        MySql = "SELECT * FROM " & F_TEMP_TBL & ";"

        'Select実行
        MyCommand = New OleDbCommand(MySql, mDatabase.mConnection)
        mAdapter.SelectCommand = MyCommand
        Call mAdapter.Fill(mDataSet, F_TEMP_TBL)

        'データセットテーブルの設定 
        mDataTable = mDataSet.Tables(F_TEMP_TBL)

        Call AppGlobal.Format.TryParseDate(Trim(_i_day_0.Text), FROM_DATE_MIN)
        Call AppGlobal.Format.TryParseDate(Trim(_i_day_1.Text), FROM_DATE_MAX)

        j_bar.Value = 0
        job_msg.Text = "データ抽出中・・"
        job_msg.Refresh()

        errorNo = 2
        j_bar.Value = 15

        '2014/02/20 ADD 共通文書番号システム導入 -----------------------------------↓↓
        MySql = "SELECT DISTINCT s.*"
        ' Gives one date per row: 異動日, or 異動届出日 when 異動日 is null. Integer.MinValue stands in for
        ' null on both sides of the comparison. For example, a null 異動日 with 異動届出日 D yields D.
        MySql &= ",CASE WHEN ISNULL(i.異動日, " & Integer.MinValue.ToString & ") = " & Integer.MinValue.ToString & " THEN ISNULL(i.異動届出日, " & Integer.MinValue.ToString & ") ELSE i.異動日 END AS 異動日_異動届出日"
        '2015/10/13 課題番号:201510-008_共通文書番号 ------------------------------------------↓↓
        If pReportKind <> mReportKind.通知書_照会回答書 Then
            MySql &= ", i.異動事由コード"
            MySql &= ", " & sqlSelectIdoou32("s") & " AS idou32"
            MySql &= ", t.c_data AS 投票区名"
        End If
        '2015/10/13 課題番号:201510-008_共通文書番号 ------------------------------------------↑↑
        '2014/02/20 ADD 共通文書番号システム導入 -----------------------------------↑↑

        MySql = MySql & " FROM 選挙人台帳 AS s"
        MySql = MySql & " INNER JOIN 選挙人異動情報 AS i"
        MySql = MySql & " ON s.個人番号 = i.個人番号 "
        MySql = MySql & " AND s.名簿区分 = i.名簿区分"
        MySql = MySql & " AND s.執行日 = i.執行日"
        '2015/10/13 課題番号:201510-008_共通文書番号 ------------------------------------------↓↓
        If pReportKind <> mReportKind.通知書_照会回答書 Then
            MySql = MySql & " LEFT JOIN 投票区マスタ AS t"
            MySql = MySql & " ON s.投票区コード = t.c_key"
        End If
        '2015/10/13 課題番号:201510-008_共通文書番号 ----------------------------------------↑↑

        'Where条件の指定
        MyRe = " WHERE s.執行日=" & GetSqlDayValue(p_sDayVal) & ""

        ' A prefecture selection keeps a code range from its first two characters. For example,
        ' prefix 13 keeps 13000 <= code < 14000.
        MyRe &= " AND 異動先自治体コード IS NOT NULL"

        '選択市区町村
        If cmb市区町村.Text = "" Or cmb市区町村.Text = "ALL" Then
            If cmb都道府県.Text <> "" And cmb都道府県.Text <> "ALL" Then
                MyRe = MyRe & " AND (異動先自治体コード>=" & CInt(cmb都道府県.Text.Substring(0, 2)) & "000"
                MyRe = MyRe & " AND 異動先自治体コード<" & CInt(cmb都道府県.Text.Substring(0, 2)) + 1 & "000)"
            Else
                ' With no prefecture chosen, 999 < code < 48000 keeps every code from prefix 01
                ' through 47.
                MyRe = MyRe & " AND (異動先自治体コード > 999 AND 異動先自治体コード < 48000)"
            End If
        Else
            ' A chosen municipality filters on the first five characters of the combo text,
            ' converted to a number.
            MyRe = MyRe & " AND 異動先自治体コード=" & CInt(cmb市区町村.Text.Substring(0, 5))
        End If

        ' Each mode compares the stored date numbers with the range bounds formatted as yyyyMMdd.
        ' The third mode accepts a row when either date falls in the range.
        If Me._opt_day_0.Checked Then
            MyRe = MyRe & " AND (異動日 >= " & AppGlobal.Format.ToGG(FROM_DATE_MIN, "yyyyMMdd")
            MyRe = MyRe & " AND 異動日 <= " & AppGlobal.Format.ToGG(FROM_DATE_MAX, "yyyyMMdd") & ")"
        ElseIf Me._opt_day_1.Checked Then
            MyRe = MyRe & " AND (異動届出日 >= " & AppGlobal.Format.ToGG(FROM_DATE_MIN, "yyyyMMdd")
            MyRe = MyRe & " AND 異動届出日 <= " & AppGlobal.Format.ToGG(FROM_DATE_MAX, "yyyyMMdd") & ")"
        ElseIf Me._opt_day_2.Checked Then
            '転出日又は届出日
            MyRe = MyRe & " AND ((異動日 >= " & AppGlobal.Format.ToGG(FROM_DATE_MIN, "yyyyMMdd")
            MyRe = MyRe & " AND 異動日 <= " & AppGlobal.Format.ToGG(FROM_DATE_MAX, "yyyyMMdd") & ")"
            MyRe = MyRe & " OR (異動届出日 >= " & AppGlobal.Format.ToGG(FROM_DATE_MIN, "yyyyMMdd")
            MyRe = MyRe & " AND 異動届出日 <= " & AppGlobal.Format.ToGG(FROM_DATE_MAX, "yyyyMMdd") & "))"
        End If

        ' Only reason type 0 with code 12 or 13 is kept. The output loop names these two codes as
        ' 県外転出 and 県内転出.
        MyRe = MyRe & " AND i.異動事由種別 = 0" '2015/10/14 課題番号:201510-008_共通文書番号
        MyRe = MyRe & " AND i.異動事由コード IN (12, 13)"

        ' The default order groups rows by destination code, which the page-break logic below
        ' relies on. The municipality list sorts by kana within each destination. The district
        ' list orders by 投票区コード so that it can break on the district.
        ListMyData = " ORDER BY 異動先自治体コード,投票区コード,簿冊番号,頁番号,行番号;"
        '確認リスト_市区町村別
        If pReportKind = mReportKind.確認リスト_市区町村別 Then
            ListMyData = " ORDER BY 異動先自治体コード,カナ氏名,投票区コード,簿冊番号,頁番号,行番号;"
        ElseIf pReportKind = mReportKind.確認リスト_投票区別 Then
            '確認リスト_投票区別
            ListMyData = " ORDER BY 投票区コード,簿冊番号,頁番号,行番号;"
        End If

        MySql = MySql & MyRe & ListMyData

        MyDataTable = AppGlobal.DB.GetDataTable(MySql)
        If MyDataTable.Rows.Count < 1 Then
            ShowInformationBox(Me, Module1.gMsgBox("", "A015", 0))
            MyDataTable.Dispose()
            Return 0
        End If
        j_bar.Value = 30
        MyRecCount = MyDataTable.Rows.Count     '.RecordCount

        job_msg.Text = "データ出力中・・"
        job_msg.Refresh()

        errorNo = 3
        ' Gives eight elements, but only elements 0 to 4 are filled before MakeBarCode is called.
        ReDim a_code(7)

        'バーコード用

        Select Case pReportKind

            Case mReportKind.通知書_照会回答書
                intRepoMaxRow = Repo2_MaxRow
            Case mReportKind.確認リスト_市区町村別
                intRepoMaxRow = RepoListCity_MaxRow
            Case mReportKind.確認リスト_投票区別
                intRepoMaxRow = RepoListTou_MaxRow
            Case Else
        End Select

        Dim intCount As Integer = 0
        Dim intJyusyoLine As Integer = 0
        ' The break keys and the first city data are seeded from the first row, so that row does
        ' not count as a break.
        Dim strJyusyoTo_Bak As String = Module1.DispString(MyDataTable.Rows(0)("異動先自治体コード"))
        mYotei = GetCityData(Module1.DispNumber(MyDataTable.Rows(0)("異動先自治体コード")), sMuban, sPrtSs)
        Dim strToCode_Bak As String = Module1.DispString(MyDataTable.Rows(0)("投票区コード"))

        For pTableCount = 0 To MyDataTable.Rows.Count - 1

            ' Moves the progress bar to 50 after a third of the rows and to 70 after two thirds.
            If pTableCount > MyDataTable.Rows.Count / 3 Then
                j_bar.Value = 50
            End If

            If pTableCount > MyDataTable.Rows.Count / 1.5 Then
                j_bar.Value = 70
            End If

            ' Rows whose destination code is zero or empty, or equal to the local code, produce no
            ' output.
            If DispNumber(MyDataTable.Rows(pTableCount)("異動先自治体コード")) > 0 And DispNumber(MyDataTable.Rows(pTableCount)("異動先自治体コード")) <> AppGlobal.System.LocalCode Then
                ' The notice and the municipality list break on a change of destination code and
                ' fetch the city data only then. The district list breaks on 投票区コード and fetches
                ' the city data on every row, because destinations vary within a district. For
                ' example, destinations A, A, B give intCount 0, 0, 1 and intJyusyoLine 0, 1, 0.
                If pReportKind <> mReportKind.確認リスト_投票区別 Then
                    If strJyusyoTo_Bak.Trim <> "" And _
                              strJyusyoTo_Bak.Trim <> Module1.DispString(MyDataTable.Rows(pTableCount)("異動先自治体コード")) Then
                        intCount = intCount + 1
                        intJyusyoLine = 0
                        strJyusyoTo_Bak = Module1.DispString(MyDataTable.Rows(pTableCount)("異動先自治体コード"))
                        mYotei = GetCityData(Module1.DispNumber(MyDataTable.Rows(pTableCount)("異動先自治体コード")), sMuban, sPrtSs)
                    End If

                Else
                    '2014/02/24 投票区別の改ページ
                    If strToCode_Bak.Trim <> "" And _
                                strToCode_Bak.Trim <> Module1.DispString(MyDataTable.Rows(pTableCount)("投票区コード")) Then
                        intCount = intCount + 1
                        intJyusyoLine = 0
                        strToCode_Bak = Module1.DispString(MyDataTable.Rows(pTableCount)("投票区コード"))
                    End If
                    mYotei = GetCityData(Module1.DispNumber(MyDataTable.Rows(pTableCount)("異動先自治体コード")), sMuban, sPrtSs)
                End If

                ' A row with empty city data is skipped and does not advance intJyusyoLine.
                If mYotei <> "" Then
                    JCode = ""
                    a_code(0) = Module1.DispString(MyDataTable.Rows(pTableCount)("投票区コード"))
                    a_code(1) = Module1.DispString(MyDataTable.Rows(pTableCount)("簿冊番号"))
                    a_code(2) = Module1.DispString(MyDataTable.Rows(pTableCount)("頁番号"))
                    a_code(3) = Module1.DispString(MyDataTable.Rows(pTableCount)("行番号"))
                    a_code(4) = Module1.DispString(MyDataTable.Rows(pTableCount)("性別"))
                    ' The False form fills lp_wkey and lp_wk. The True form fills lp_tj for the
                    ' top of the notice.
                    JCode = Module1.MakeBarCode(a_code, False)

                    mDataRow = mDataTable.NewRow()

                    mDataRow("lp_wkey") = JCode          'バーコード
                    mDataRow("lp_wk") = JCode           '作業用キー
                    mDataRow("lp_sday") = AppGlobal.Format.ToJP(p_sDayVal)     '抽出基準日
                    mDataRow("lp_sen") = Me.getSenkyoName()         '選挙名

                    mDataRow("lp_kanji") = Module1.DispString(MyDataTable.Rows(pTableCount)("漢字氏名"))     '漢字氏名
                    mDataRow("lp_kana") = Module1.DispString(MyDataTable.Rows(pTableCount)("カナ氏名"))      'カナ氏名
                    mDataRow("lp_bday") = AppGlobal.Format.ToJP(AppGlobal.Format.ToStringNumber(Module1.DispNumber(MyDataTable.Rows(pTableCount)("生年月日")), "0000/00/00"), AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER)     '生年月日
                    mDataRow("lp_sex") = IIf(Module1.DispString(MyDataTable.Rows(pTableCount)("性別")) = "1", "男", "女")  '性別

                    '異動先住所
                    Address = Module1.DispString(MyDataTable.Rows(pTableCount)("異動先住所１")) & " " & _
                                Module1.DispString(MyDataTable.Rows(pTableCount)("異動先住所２"))

                    ' The destination address is cut to 50 characters. lp_ju is cut the same way.
                    mDataRow("lp_ad") = Strings.Left(Address, 50)
                    '異動日
                    intIdouDay = Module1.DispNumber(MyDataTable.Rows(pTableCount)("異動日_異動届出日"))
                    mDataRow("lp_jday") = AppGlobal.Format.ToJP(AppGlobal.Format.ToStringNumber(intIdouDay, "0000/00/00"), AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER)

                    mDataRow("lp_mcity") = wk_city        '全部印刷の時などで「市」が付くエリアにのみセット

                    '----------------------------------------------------------------------------------------------------------------------------------------
                    mDataRow("lp_yotei") = mYotei       '送付予定自治体
                    mDataRow("lp_tona") = Module1.DispString(MyDataTable.Rows(pTableCount)("異動先自治体コード"))     '確認リスト(最終行):異動先市区町村コード

                    ' These fields use columns that are selected only for the confirmation lists.
                    If pReportKind <> mReportKind.通知書_照会回答書 Then
                        '異動事由

                        mDataRow("lp_jr") = "転出"

                        Select Case Module1.DispString(MyDataTable.Rows(pTableCount)("異動事由コード"))
                            Case "12"
                                mDataRow("lp_ido0") = m異動事由名_県外転出
                            Case "13"
                                mDataRow("lp_ido0") = m異動事由名_県内転出
                            Case Else
                                mDataRow("lp_ido0") = ""
                        End Select

                        mDataRow("lp_tj") = Module1.MakeBarCode(a_code, True)        '通知書(上部)のバーコード

                        '確認リスト
                        setKakuninListData(MyDataTable.Rows(pTableCount), mDataRow)
                    End If

                    mDataRow("lp_jrna") = intJyusyoLine \ intRepoMaxRow + 1       'ブレイク単位毎の改ページ用

                    ' lp_pj is the break counter, which goes up once for each new destination or
                    ' district.
                    mDataRow("lp_pj") = intCount       'ページ
                    mDataRow("lp_muban") = sMuban               '無番地等

                    mDataRow("lp_tenad") = sPrtSs          '転送自庁宛名の添え書き

                    mDataTable.Rows.Add(mDataRow)

                    intJyusyoLine = intJyusyoLine + 1
                End If
            End If
        Next

        j_bar.Value = 90

        ' The builder derives the insert commands from the select command. Update's count becomes
        ' the return value. The table is then cleared and refilled so that mDataTable matches what
        ' is stored.
        Dim MyComm As OleDbCommandBuilder
        MyComm = New OleDbCommandBuilder(mAdapter)

        iCnt = 0
        iCnt = mAdapter.Update(mDataSet, F_TEMP_TBL)
        Call mDataTable.Clear()
        Call mAdapter.Fill(mDataSet, F_TEMP_TBL)
        mDataTable = mDataSet.Tables(F_TEMP_TBL)
        MyRecCount = iCnt

        MyComm.Dispose()
        MyCommand.Dispose()
        MyDataTable.Dispose()

        j_bar.Value = 100
        Get_PrintData2 = MyRecCount

    End Function


    '2014/02/20 共通文書番号システム導入 ADD --------------------------------
    Private Function sqlSelectIdoou32(ByVal pTable As String) As String

        Dim r As String = ""

        r = "(SELECT '○' FROM 選挙人異動情報 AS i32"
        r &= " WHERE @Table.個人番号 = i32.個人番号"
        r &= " AND @Table.名簿区分 = i32.名簿区分"
        r &= " AND @Table.執行日 = i32.執行日"
        r &= " AND i32.異動事由種別 = 1"
        r &= " AND i32.異動事由コード = 32"
        r &= ")"

        sqlSelectIdoou32 = r.Replace("@Table", pTable)

    End Function
    '---------------------------------------------------------------------------

    '2014/03/07 共通文書番号システム導入 ADD -------------------------------------
    '確認リスト出力データ
    Private Sub setKakuninListData(ByVal pGetData As DataRow, ByRef pSetData As DataRow)

        '資格
        Select Case Module1.DispString(pGetData("資格区分"))
            Case "1"
                pSetData("lp_fkbn") = "１号資格"
            Case "2"
                pSetData("lp_fkbn") = "２号資格"
            Case Else
                pSetData("lp_fkbn") = ""
        End Select
        '投票区コード
        pSetData("lp_sot") = Module1.DispString(pGetData("投票区コード"))
        '投票区名
        pSetData("lp_to") = Module1.DispString(pGetData("投票区名"))
        '2015/07/15 課題番号:201405-005_個人番号対応
        pSetData("lp_kojin") = Module1.DispString(pGetData("個人番号"))
        '現住所
        Dim strAddress As String
        strAddress = Module1.DispString(pGetData("現住所１")) & " " & _
                    Module1.DispString(pGetData("現住所２"))
        ' A null part becomes whatever DispString returns for it, and the joined text is cut to 50
        ' characters.
        pSetData("lp_ju") = Strings.Left(strAddress, 50)
        pSetData("lp_ido1") = Module1.DispString(pGetData("idou32"))

    End Sub
    '2014/03/07 共通文書番号システム導入 ADD -------------------------------------

    Private Function getSenkyoName() As String

        Dim r As String

        r = Me.i_senkyo.Text.Trim
        If r = "" Then
            r = SenkyoInf(Bx_senkyo.SelectedIndex).Name
        End If

        Return r

    End Function

    ''' <summary>
    ''' Both kind buttons share this handler, and it does nothing while FrameSyurui is disabled. The
    ''' notice kind uses 転入 labels and defaults to the filing date. The other kind uses 転出 labels
    ''' and defaults to the movement date.
    ''' </summary>
    Private Sub _opt_syurui_tuuti_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _opt_syurui_tuuti.CheckedChanged, _opt_syurui_syoukai.CheckedChanged

        Dim sObj As stTormedex96 = New stTormedex96

        If Me.FrameSyurui.Enabled = False Then
            Exit Sub
        End If

        If sender.Equals(_opt_syurui_tuuti) Then
            Me._opt_day_0.Text = "転入日"
            Me._opt_day_1.Text = "転入届出日"
            Me._opt_day_2.Text = "転入日又は届出日"

            Me._opt_day_1.Checked = True

        Else
            Me._opt_day_0.Text = "転出日"
            Me._opt_day_1.Text = "転出届出日"
            Me._opt_day_2.Text = "転出日又は届出日"

            Me._opt_day_0.Checked = True

        End If

        ' Reloads the stored name and number, because getTormedex96 keys on the kind now selected.
        If getTormedex96(sObj) = True Then
            Me.i_senkyo.Text = sObj.strSenkyo
            Me.i_go.Text = sObj.strBunsyoBangou
        End If

    End Sub

    ''' <summary>
    ''' Loaded by getMasterData.
    ''' </summary>
    Private mMstConstituency As Constituency
    ''' <summary>
    ''' Returns False when there is no database or the load fails. The error box is shown only when
    ''' the database is created.
    ''' </summary>
    Private Function getMasterData() As Boolean

        If AppGlobal.DB Is Nothing Then
            Return False
        Else

            Dim ex As MessageDialogErrorException = Nothing

            If ex Is Nothing Then
                Try
                    Me.mMstConstituency = New Constituency
                    Call Me.mMstConstituency.GetData(AppGlobal.DB)
                Catch myEx As MessageDialogErrorException
                    ex = myEx
                Catch exCom As Exception
                    ' Other exceptions are wrapped in ExceptionCommon so that one error path
                    ' reports both kinds.
                    ex = New ExceptionCommon(exCom.Message, exCom)
                End Try
            End If

            If ex IsNot Nothing Then
                If AppGlobal.DB.IsCreated Then
                    Call Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex)
                End If
            End If

            Return ex Is Nothing

        End If

    End Function


    ''' <summary>
    ''' sencomのデータを更新
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _command3_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _command3_0.Click, _command3_1.Click

        Dim strSQL As String = Nothing
        Dim blnGetData As Boolean = True
        Dim strPrtKey As String = Nothing
        Dim cKey As String = String.Empty
        Dim sObj As stTormedex96 = New stTormedex96

        '通知の場合
        If Me._opt_syurui_tuuti.Checked Then
            strPrtKey = mstrKey_通知

        Else
            '照会回答の場合
            strPrtKey = mstrKey_照会回答
        End If

        ' If reading the current settings fails, nothing is deleted or inserted.
        If getTormedex96(sObj) = True Then

            If sender.Equals(_command3_0) Then
                sObj.strSenkyo = i_senkyo.Text.Trim
                cKey = "選挙名"
            Else
                sObj.strBunsyoBangou = i_go.Text.Trim
                cKey = FrameBango.Text
            End If
            '削除
            strSQL = "delete from tormedex where"
            strSQL = strSQL & " c_id='96'"
            strSQL = strSQL & " AND c_key='" & strPrtKey & "'"
            strSQL = strSQL & " AND c_skey='0'"
            strSQL = strSQL & ";"

            '実行
            If UpdateData(strSQL, cKey) = True Then
                '登録
                strSQL = "insert into tormedex values("
                strSQL = strSQL & "'96',"
                strSQL = strSQL & "'" & strPrtKey & "',"
                strSQL = strSQL & "'0',"
                strSQL = strSQL & "'" & Replace(sObj.strSenkyo, "'", "''") & "',"
                strSQL = strSQL & "'',"
                strSQL = strSQL & "'',"
                strSQL = strSQL & "'',"
                strSQL = strSQL & "'" & Replace(sObj.strBunsyoBangou, "'", "''") & "',"
                strSQL = strSQL & "'',"
                strSQL = strSQL & "'',"
                strSQL = strSQL & "'');"
                '実行
                If UpdateData(strSQL, cKey) = True Then
                    Me.ShowInformationBox(Me, cKey & "を更新しました")
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' sencomからデータを取得
    ''' </summary>
    ''' <param name="objTormedex96"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getTormedex96(ByRef objTormedex96 As stTormedex96) As Boolean

        Dim strSQL As String = Nothing
        Dim blnGetData As Boolean = True
        Dim strPrtKey As String = Nothing
        Dim objTable As DataTable = Nothing

        '通知の場合
        If Me._opt_syurui_tuuti.Checked Then
            strPrtKey = mstrKey_通知

        Else
            '照会回答の場合
            strPrtKey = mstrKey_照会回答
        End If

        Try
            strSQL = "select * from tormedex where"
            strSQL = strSQL & " c_id='96'"
            strSQL = strSQL & " AND c_key='" & strPrtKey & "'"
            strSQL = strSQL & " AND c_skey='0'"
            strSQL = strSQL & ";"

            objTable = AppGlobal.DB.GetDataTable(strSQL)
            If objTable.Rows.Count > 0 Then
                objTormedex96.strSenkyo = Module1.DispString(objTable.Rows(0)("c_data"))
                objTormedex96.strBunsyoBangou = Module1.DispString(objTable.Rows(0)("c_seki"))
            End If
            objTable.Dispose()

        Catch exCom As Exception
            Me.ShowErrorBox(AppGlobal.User, "選挙名情報、文書番号情報の取得中にエラーが発生しました。", exCom, strSQL)
            blnGetData = False
        End Try

        getTormedex96 = blnGetData

    End Function

#End Region

End Class
