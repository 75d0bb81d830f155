' Sets up the selection screen for a report listing residents whose records changed, inheriting
' from 帳票_Basis. Callers fill the public p_ fields before Load runs. Load builds defaults: today's
' date range, the full polling-district range from 投票区マスタ, and the elections whose execution day
' equals p_sDayVal. Selecting an election raises Bx_senkyo_SelectedIndexChanged, which relabels
' the change-reason checkboxes from the reason master tables that suit that election's list kind.
' SenkyoInf stays index-aligned with the Bx_senkyo items, and handlers use that alignment to reach
' the chosen election. When p_mDate is set, set4matuIkkatu locks most criteria for the four-month
' bulk deletion list.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ExcelCreator.XlsxCreator

Partial Public Class _06_異動者一覧
    Inherits 帳票_Basis

    ''' <summary>
    ''' SQL text buffer shared and overwritten by every method that queries the database.
    ''' </summary>
    Private MySql As String
    ''' <summary>
    ''' Elections whose ExecuteDay equals p_sDayVal, in their original order; index i matches item i
    ''' of Bx_senkyo because both are filled in the same loop order.
    ''' </summary>
    Private SenkyoInf() As ElectionData
    ''' <summary>
    ''' Upper bound of SenkyoInf as computed in Load.
    ''' </summary>
    Private mSenCNT As Short
    ''' <summary>
    ''' Toggle for the select-all image: 0 means the next click clears the reason boxes, 1 means it
    ''' checks them.
    ''' </summary>
    Private chk_sw As Byte
    ''' <summary>
    ''' Reset to 0 on Load.
    ''' </summary>
    Dim frm_sw As Byte
    Private mTitle As String = ""                      '帳票タイトル(４か月抹消一括のとき)
    Public p_Zok As String = ""                        '選挙人属性(人数一覧から)
    Public p_Tok As String = ""                        '投票区コードの一覧(帳票メニューから)
    Public p_sDayVal As DateTime = DateTime.MinValue   '執行日
    Public p_kDate As DateTime = DateTime.MinValue     '移転開始日
    Public p_mDate As DateTime = DateTime.MinValue     '指定抹消対象日(４か月抹消一括から)

#Region "異動情報構造体"
    ''' <summary>
    ''' One change record: reason code, change date held as an Integer, and the processing
    ''' timestamp.
    ''' </summary>
    Private Structure 異動情報
        Dim 異動事由コード As String
        Dim 異動日 As Integer
        Dim 異動処理日時 As Date
    End Structure
#End Region

    '-----</異動情報>-----

    Private Sub snklp_u020_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim set_i As Short
        Dim Celection_sql As Short
        Dim i As Short
        Dim wSenkyoInf() As ElectionData
        Dim rs As System.Data.DataTable = Nothing

        ' Focus colouring is applied only when the form was shown with an owner.
        If Not Me.Owner Is Nothing Then

            SetFocusBtnColor(Command1)
            SetFocusBtnColor(_Command2_0)
            SetFocusBtnColor(_Command2_1)
            SetFocusBtnColor(_Command2_2)
            SetFocusCmbColor(Bx_basyo, 0)
            SetFocusCmbColor(_CmbKu_1, 0)
            SetFocusCmbColor(_CmbKu_0, 0)
            SetFocusCmbColor(Bx_senkyo, 0)
            SetFocusTxtColor(_i_tok_1, 0)
            SetFocusTxtColor(_i_tok_0, 0)
            SetFocusTxtColor(_i_day_1, 0)
            SetFocusTxtColor(_i_day_0, 0)

        End If

        ' Paired with DisposeErrorBox in FormClosed.
        Call InitializeErrorBox(Me, AppGlobal.System) ' システム情報の設定 2011/06/20

        frm_sw = 0

        ' Both ends of the period default to today, in the same era format that i_day_KeyUp writes
        ' back after parsing.
        _i_day_0.Text = AppGlobal.Format.ToJP(Today(), "gggy年M月d日")
        _i_day_1.Text = AppGlobal.Format.ToJP(Today(), "gggy年M月d日")

        '-----</期間指定>-----

        '-----<投票区指定>-----
        Bx_basyo.Text = "全投票場所"

        ' The lowest and highest district keys become the default from/to range, so by default
        ' every district is covered.
        MySql = "select min(c_key) as n,max(c_key) as x from 投票区マスタ;"
        rs = AppGlobal.DB.GetDataTable(MySql)
        If rs.Rows.Count <> 0 Then 'ﾚｺｰﾄﾞあり
            _i_tok_0.Text = DispString(rs.Rows(0)("n"), 1, 0)
            _i_tok_1.Text = DispString(rs.Rows(0)("x"), 1, 0)
            ' Single quotes are doubled so the key text can be embedded as an SQL string literal.
            MySql = "select c_data from 投票区マスタ where c_key='" & Replace(_i_tok_0.Text, "'", "''") & "';"
            rs = AppGlobal.DB.GetDataTable(MySql)
            If rs.Rows.Count <> 0 Then _d_tok_0.Text = DispString(rs.Rows(0)("c_data"), 1, 0)
            MySql = "select c_data from 投票区マスタ where c_key='" & Replace(_i_tok_1.Text, "'", "''") & "';"
            rs = AppGlobal.DB.GetDataTable(MySql)
            If rs.Rows.Count <> 0 Then _d_tok_1.Text = DispString(rs.Rows(0)("c_data"), 1, 0)

        End If

        ' Index 0 of the location list is the "all locations" entry, with item data "00".
        i = 0
        Bx_basyo.Items.Add((" 全投票場所"))
        VB6.SetItemData(Bx_basyo, i, "00")
        Bx_basyo.SelectedIndex = 0

        wSenkyoInf = AppGlobal.Election.GetElectionDataArray()

        set_i = 0

        ' Keeps only elections whose ExecuteDay exactly equals p_sDayVal, growing SenkyoInf one
        ' slot per match; e.g. with four elections where the 2nd and 4th match, SenkyoInf gets 2
        ' entries and set_i ends at 2.
        For Celection_sql = 0 To UBound(wSenkyoInf)
            If wSenkyoInf(Celection_sql).ExecuteDay = p_sDayVal Then
                ReDim Preserve SenkyoInf(set_i)
                SenkyoInf(set_i) = wSenkyoInf(Celection_sql)
                set_i = set_i + 1
            End If
        Next Celection_sql

        mSenCNT = UBound(SenkyoInf)

        '-----<選挙区>-----
        chk19.Text = CStr(SenkyoInf(0).VotingAge) & "歳"



        '-----<選挙区選択:ログイン者に関連した情報に>-----
        If set_i = 0 Then Exit Sub

        ' Combo items are added in SenkyoInf order, so SelectedIndex can index SenkyoInf directly.
        Bx_senkyo.Items.Clear()
        Bx_senkyo.Text = ""
        For Celection_sql = 0 To UBound(SenkyoInf)
            '----<選挙名称をセット>-----
            Bx_senkyo.Items.Add((SenkyoInf(Celection_sql).ID & " " & SenkyoInf(Celection_sql).Name))
            ' Item data carries the election ID, read back in Bx_senkyo_SelectedIndexChanged to
            ' find the list kind.
            VB6.SetItemData(Bx_senkyo, Celection_sql, SenkyoInf(Celection_sql).ID)
        Next Celection_sql
        ' Setting the index raises Bx_senkyo_SelectedIndexChanged, which loads the reason checkbox
        ' labels for the first election.
        Bx_senkyo.SelectedIndex = 0

        If AppGlobal.System IsNot Nothing Then
            ' Area tabs and district combos are built for the selected election's kind code.
            Call AreaTab.SetAreaComboTab(SSTab2, _CmbKu_0.Name, _CmbKu_1.Name, Label5.Name, SenkyoInf(Bx_senkyo.SelectedIndex).KindCodeString)
        End If

        '------在宅　船員　を調べる------
        If p_Zok.Trim() <> "" Then
            ' An attribute passed in from the count list presets the home-voting or seafarer
            ' checkbox; other values leave both unchanged.
            Select Case p_Zok
                Case "在宅", "在宅代理"
                    chk20.CheckState = System.Windows.Forms.CheckState.Checked
                Case "船員"
                    chk21.CheckState = System.Windows.Forms.CheckState.Checked
            End Select
        End If

        ' Default time window covers the whole day, 00:00 to 23:59.
        _i_tim_2.Text = "00" : _i_tim2_0.Text = "00"
        _i_tim_3.Text = "23" : _i_tim2_1.Text = "59"

        ' #12:00:00 AM# is the Date value 0001-01-01 00:00, equal to DateTime.MinValue, so the
        ' bulk mode runs only when a caller set p_mDate.
        If p_mDate <> #12:00:00 AM# Then
            Call set4matuIkkatu()
        End If

        ' The dbg control is wired to Command2_Click at run time rather than through a Handles
        ' clause.
        AddHandler dbg.Click, AddressOf Command2_Click
    End Sub
    '----- 4か月一括用抹消処理
    Private Sub set4matuIkkatu()
        ' Locks the period, reason and other criteria panels so the list uses only the fixed
        ' bulk-deletion settings; _chkTaisho_8 is disabled while the other reason boxes are
        ' unchecked.
        Frame2.Enabled = False
        _opt_day_2.Checked = True
        _chkTaisho_8.Enabled = False
        _chkTaisho_0.CheckState = System.Windows.Forms.CheckState.Unchecked ' 21 在外医32 一時帰省
        _chkTaisho_1.CheckState = System.Windows.Forms.CheckState.Unchecked ' 41 在外選挙人名簿
        _chkTaisho_2.CheckState = System.Windows.Forms.CheckState.Unchecked
        _chkTaisho_3.CheckState = System.Windows.Forms.CheckState.Unchecked
        _chkTaisho_4.CheckState = System.Windows.Forms.CheckState.Unchecked
        _chkTaisho_5.CheckState = System.Windows.Forms.CheckState.Unchecked
        _chkTaisho_6.CheckState = System.Windows.Forms.CheckState.Unchecked
        _chkTaisho_7.CheckState = System.Windows.Forms.CheckState.Unchecked
        _chkTaisho_9.CheckState = System.Windows.Forms.CheckState.Unchecked
        _chkTaisho_10.CheckState = System.Windows.Forms.CheckState.Unchecked
        _chkTaisho_12.CheckState = System.Windows.Forms.CheckState.Unchecked
        _chkTaisho_ZaigaiIten.CheckState = System.Windows.Forms.CheckState.Unchecked
        Panel2.Enabled = False
        GroupBox1.Enabled = False
        ' The title embeds p_mDate in Japanese format; mTitle stays empty outside this mode.
        mTitle = "４か月抹消一括登録抹消者一覧表（抹消の対象日付：" & AppGlobal.Format.ToJP(p_mDate) & "）"
    End Sub
    Private Sub CmbKu_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _CmbKu_1.SelectedIndexChanged, _CmbKu_0.SelectedIndexChanged


        ' A failure while reloading district data is reported in the error box instead of escaping
        ' the event handler.
        Try

            Call AreaTab.Ku1_Reload(_CmbKu_0, _CmbKu_1)

        Catch ex As Exception

            ShowErrorBox(AppGlobal.User, "開票区情報の取得中にエラーが発生しました。", ex)

        End Try

    End Sub

    Private Sub SSTab2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab2.SelectedIndexChanged
        ' Static, so initialised from the tab index only on the first call and kept between calls.
        Static bb As Short = SSTab2.SelectedIndex
        ' Without plural wards only the first tab is allowed; resetting the index raises this
        ' handler again, but the repeat call changes nothing.
        If AppGlobal.System.PluralWard = False Then
            SSTab2.SelectedIndex = 0
            Exit Sub
        End If

        bb = SSTab2.SelectedIndex
    End Sub

    Private Sub snklp_u020_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Releases what InitializeErrorBox set up in Load.
        Call DisposeErrorBox() ' システム情報の解放：2011/06/20

    End Sub

    '-----
    Private Sub i_day_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _i_day_1.KeyUp, _i_day_0.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        Dim wDate As String = ""
        ' On Enter a parseable date is rewritten in era format; unparseable text is left as typed.
        If KeyCode = System.Windows.Forms.Keys.Return Then
            If eventSender.Equals(_i_day_0) Then
                Dim parsedDate As Date
                If AppGlobal.Format.TryParseDate(_i_day_0.Text, parsedDate) Then
                    wDate = AppGlobal.Format.ToJP(parsedDate, "gggy年M月d日")
                    _i_day_0.Text = wDate
                End If

                ' Focus moves to the end date only after the start date parsed, because wDate
                ' stays empty otherwise.
                If wDate <> "" Then _i_day_1.Focus()
            Else
                Dim parsedDate As Date
                If AppGlobal.Format.TryParseDate(_i_day_1.Text, parsedDate) Then
                    wDate = AppGlobal.Format.ToJP(parsedDate, "gggy年M月d日")
                    _i_day_1.Text = wDate
                End If
            End If
        End If
    End Sub
    Private Sub i_tok_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _i_tok_1.KeyUp, _i_tok_0.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        Dim rs As System.Data.DataTable = Nothing

        If KeyCode = System.Windows.Forms.Keys.Return Then
            If eventSender.Equals(_i_tok_0) Then
                ' Left-pads with zeros and keeps the rightmost B_cd.tk characters; e.g. with a
                ' width of 3, "5" becomes "005".
                If VB.Trim(_i_tok_0.Text) <> "" Then
                    _i_tok_0.Text = VB.Right("0000" & VB.Trim(_i_tok_0.Text), B_cd.tk)
                    MySql = "select * from 投票区マスタ where c_key='" & Replace(_i_tok_0.Text, "'", "''") & "';"
                    rs = AppGlobal.DB.GetDataTable(MySql)
                    ' The name label is cleared when no district has that key.
                    If rs.Rows.Count <> 0 Then _d_tok_0.Text = DispString(rs.Rows(0)("c_data"), 1, 0) Else _d_tok_0.Text = ""
                    rs.Dispose()
                End If
                ' Focus moves on to the end field even when the start field is blank.
                _i_tok_1.Focus()
            Else
                If VB.Trim(_i_tok_1.Text) <> "" Then
                    _i_tok_1.Text = VB.Right("0000" & VB.Trim(_i_tok_1.Text), B_cd.tk)
                    MySql = "select * from 投票区マスタ where c_key='" & Replace(_i_tok_1.Text, "'", "''") & "';"
                    rs = AppGlobal.DB.GetDataTable(MySql)
                    If rs.Rows.Count <> 0 Then _d_tok_1.Text = DispString(rs.Rows(0)("c_data"), 1, 0) Else _d_tok_1.Text = ""
                    rs.Dispose()
                End If
            End If
        End If

    End Sub





    Private Sub optSort_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optSort_1.CheckedChanged, _optSort_0.CheckedChanged
        ' Late-bound Checked relies on Option Strict Off; only the option being turned on acts.
        If eventSender.Checked Then
            If eventSender.Equals(_optSort_0) Then
                chk_ido.Enabled = False
                chk_ido.CheckState = System.Windows.Forms.CheckState.Unchecked
            Else
                ' The change-order checkbox is re-enabled for the second sort option unless the
                ' system data kind is 洋上.
                If AppGlobal.System.SystemData <> SystemDataKind.洋上 Then chk_ido.Enabled = True
            End If
        End If
    End Sub

    Private Sub _Image2_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Image2_0.Click
        ' Only enabled boxes change, so boxes disabled by set4matuIkkatu or the 国民投票 branch keep
        ' their state; the first click clears because chk_sw starts at 0.
        If chk_sw = 0 Then
            If _chkTaisho_0.Enabled Then _chkTaisho_0.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_1.Enabled Then _chkTaisho_1.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_2.Enabled Then _chkTaisho_2.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_3.Enabled Then _chkTaisho_3.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_4.Enabled Then _chkTaisho_4.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_5.Enabled Then _chkTaisho_5.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_6.Enabled Then _chkTaisho_6.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_7.Enabled Then _chkTaisho_7.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_8.Enabled Then _chkTaisho_8.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_9.Enabled Then _chkTaisho_9.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_10.Enabled Then _chkTaisho_10.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_12.Enabled Then _chkTaisho_12.CheckState = System.Windows.Forms.CheckState.Unchecked
            If _chkTaisho_ZaigaiIten.Enabled Then _chkTaisho_ZaigaiIten.CheckState = System.Windows.Forms.CheckState.Unchecked
            chk_sw = 1
        Else
            If _chkTaisho_0.Enabled Then _chkTaisho_0.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_1.Enabled Then _chkTaisho_1.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_2.Enabled Then _chkTaisho_2.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_3.Enabled Then _chkTaisho_3.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_4.Enabled Then _chkTaisho_4.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_5.Enabled Then _chkTaisho_5.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_6.Enabled Then _chkTaisho_6.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_7.Enabled Then _chkTaisho_7.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_8.Enabled Then _chkTaisho_8.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_9.Enabled Then _chkTaisho_9.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_10.Enabled Then _chkTaisho_10.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_12.Enabled Then _chkTaisho_12.CheckState = System.Windows.Forms.CheckState.Checked
            If _chkTaisho_ZaigaiIten.Enabled Then _chkTaisho_ZaigaiIten.CheckState = System.Windows.Forms.CheckState.Checked
            chk_sw = 0
        End If
    End Sub

    Private Sub chk_jType_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub chk_jType_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Bx_senkyo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bx_senkyo.SelectedIndexChanged

        Dim mSelectValue As String

        Dim i As Integer
        Dim wListKind As ElectionListKind
        Dim irs As System.Data.DataTable = Nothing

        ' The item data is the election ID stored by Load.
        mSelectValue = VB6.GetItemData(Bx_senkyo, Bx_senkyo.SelectedIndex)

        ' Finds the selected election's list kind by matching ID.
        For i = 0 To SenkyoInf.GetUpperBound(0)
            If SenkyoInf(i).ID = CInt(mSelectValue) Then
                wListKind = SenkyoInf(i).ListCode
                Exit For
            End If
        Next i

        ' The age label is indexed by SelectedIndex, relying on SenkyoInf and the combo items
        ' being in the same order.
        chk19.Text = CStr(SenkyoInf(Bx_senkyo.SelectedIndex).VotingAge) & "歳"

        ' Reason names from the resident-register master relabel the matching checkboxes by CodeI;
        ' rows with other codes are ignored.
        MySql = "SELECT CodeI, DataS FROM 異動事由住基マスタ "

        irs = AppGlobal.DB.GetDataTable(MySql)
        If irs.Rows.Count > 0 Then

            For i = 0 To irs.Rows.Count - 1

                Select Case DispNumber(irs.Rows(i)("CodeI"))
                    Case 11 ' "196"   性別間違い                            11層　　割り当てやめ
                        _chkTaisho_9.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                    Case 12 ' "197"   確定日                                12層　　割り当てやめ
                        _chkTaisho_3.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                    Case 13 ' "198"   施行日                                13層　　割り当てやめ
                        _chkTaisho_4.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                    Case 14 ' "199"   住所区分名称の変更                    14層　　割り当てやめ
                        _chkTaisho_10.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                    Case 41 ' "22"
                        _chkTaisho_1.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                    Case 51 ' 52
                        _chkTaisho_7.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                    Case 52 ' "27"
                        _chkTaisho_12.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                End Select

            Next i
            '住民

        End If


        ' Each list kind reads its own reason master; only 通常 and 国民投票 relabel boxes, while the
        ' other kinds run the query without changing any label.
        Select Case wListKind
            Case ElectionListKind.通常
                MySql = "SELECT CodeI, DataS FROM 異動事由一般マスタ "
                irs = AppGlobal.DB.GetDataTable(MySql)
                If irs.Rows.Count > 0 Then
                    For i = 0 To irs.Rows.Count - 1

                        Select Case DispNumber(irs.Rows(i)("CodeI"))
                            Case 21
                                _chkTaisho_0.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                            Case 31
                                _chkTaisho_2.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                            Case 32
                                _chkTaisho_5.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                            Case 33
                                _chkTaisho_8.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                            Case 34
                                _chkTaisho_6.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                            Case 61
                                _chkTaisho_ZaigaiIten.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                        End Select

                    Next i
                End If
                ' For ordinary lists reason box 8 is turned on and made selectable.
                _chkTaisho_8.CheckState = System.Windows.Forms.CheckState.Checked
                _chkTaisho_8.Enabled = True
            Case ElectionListKind.農業委員会
                MySql = "SELECT CodeI, DataS FROM 異動事由農業マスタ "
                irs = AppGlobal.DB.GetDataTable(MySql)
                If irs.Rows.Count > 0 Then
                End If
            Case ElectionListKind.海区
                MySql = "SELECT CodeI, DataS FROM 異動事由海区マスタ "
                irs = AppGlobal.DB.GetDataTable(MySql)
                If irs.Rows.Count > 0 Then
                End If
            Case ElectionListKind.財産区
                MySql = "SELECT CodeI, DataS FROM 異動事由財産マスタ "
                irs = AppGlobal.DB.GetDataTable(MySql)
                If irs.Rows.Count > 0 Then
                End If
            Case ElectionListKind.土地改良区
                MySql = "SELECT CodeI, DataS FROM 異動事由土地マスタ "
                irs = AppGlobal.DB.GetDataTable(MySql)
                If irs.Rows.Count > 0 Then
                End If
            Case ElectionListKind.国民投票
                MySql = "SELECT CodeI, DataS FROM 異動事由国民マスタ "
                irs = AppGlobal.DB.GetDataTable(MySql)
                If irs.Rows.Count > 0 Then
                    For i = 0 To irs.Rows.Count - 1

                        Select Case DispNumber(irs.Rows(i)("CodeI"))
                            Case 21
                                _chkTaisho_0.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                            Case 31
                                _chkTaisho_2.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                            Case 32
                                _chkTaisho_5.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                            Case 34
                                _chkTaisho_6.Text = DispString(irs.Rows(i)("DataS"), 1, 0)
                        End Select

                    Next i
                End If
                ' National referendum lists have no reason box 8: it is cleared, shown as "－" and
                ' disabled, so the select-all toggle skips it.
                _chkTaisho_8.CheckState = System.Windows.Forms.CheckState.Unchecked
                _chkTaisho_8.Text = "－"
                _chkTaisho_8.Enabled = False
        End Select
        ' District combos are reloaded for the new election's kind code only on plural-ward
        ' systems.
        If Bx_senkyo.SelectedIndex <> -1 Then
            If AppGlobal.System.PluralWard Then
                AreaTab.選挙区開票区ComboBox_Reload(_CmbKu_0, _CmbKu_1, SenkyoInf(Bx_senkyo.SelectedIndex).KindCodeString)
            End If
        End If

        irs.Dispose()


    End Sub

    ''' <summary>
    ''' The time-of-day fields can be edited only while _opt_day_1 is the chosen period mode.
    ''' </summary>
    Private Sub _opt_day_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _opt_day_1.CheckedChanged
        _i_tim_2.Enabled = _opt_day_1.Checked
        _i_tim2_0.Enabled = _opt_day_1.Checked
        _i_tim_3.Enabled = _opt_day_1.Checked
        _i_tim2_1.Enabled = _opt_day_1.Checked
    End Sub

    Private Sub _Image2_0_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
End Class
