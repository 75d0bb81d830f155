' Sets up a form that prints notices and check lists for the elections held on the day in
' p_sDayVal, and keeps its selection controls in step with each other. The Load handler keeps only
' the matching elections in SenkyoInf. It prefills the polling-district range and fills the
' prefecture and municipality combos from KEN_add2. It also reads the four report layout names and
' row counts from 帳票レイアウトマスタ, with fixed fallbacks, and the chairperson and locality names from
' 行政区情報. Setting SelectedIndex on a combo raises its handler, so the Load order matters. The
' election combo fills the ward combo, the ward combo refills the counting-district combo, and the
' prefecture combo rebuilds the municipality combo by filtering the in-memory table mdtb市区町村. The
' Enter-key handlers reformat typed dates and pad and look up district codes.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports UtilClass
Imports System.Data.OleDb
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Public Class _39_二重登録通知書
    Inherits 帳票_Basis


    ''' <summary>
    ''' The focus colours and error box are set up first. If no election matches p_sDayVal, the
    ''' handler exits at the t_cn = 0 check. The combos, layout names, ward names and 異動事由名 values
    ''' are then left as they were.
    ''' </summary>
    Private Sub _39_二重登録通知書_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Dim i_errwin As Integer

        Dim j As Short
        Dim adcdtb As System.Data.DataTable = Nothing
        Dim t_cn As Short

        Dim muf As ElectionData()
        Dim stErrInf As New stエラー情報

        ' Focus colouring is applied only when the form was opened with an owner.
        If Not Owner Is Nothing Then
            SetFocusBtnColor(Me.Command1, 0)
            Call SetFocusBtnColor(Me._Command2_1, 0)
            Call SetFocusBtnColor(Me._Command2_0, 0)
            Call SetFocusBtnColor(Me._CommandList_0, 0)
            Call SetFocusBtnColor(Me._CommandList_1, 0)
            Call SetFocusBtnColor(Me._command3_0, 0)
            Call SetFocusBtnColor(Me._command3_1, 0)


            Call SetFocusCmbColor(Me.Bx_senkyo, 0)
            Call SetFocusCmbColor(Me._CmbKu_0, 0)
            Call SetFocusCmbColor(Me._CmbKu_1, 0)

            Call SetFocusCmbColor(Me.cmb都道府県, 0)
            Call SetFocusCmbColor(Me.cmb市区町村, 0)


            Call SetFocusTxtColor(Me._i_tok_0, 0)
            Call SetFocusTxtColor(Me._i_tok_1, 0)
            Call SetFocusTxtColor(Me._i_day_0, 0)
            Call SetFocusTxtColor(Me._i_day_1, 0)
        End If

        'エラー時のメッセージボックスの初期化
        InitializeErrorBox(Me, AppGlobal.System)

        ' Elections whose ExecuteDay equals p_sDayVal are copied into SenkyoInf, which grows by
        ' one with each ReDim Preserve. For example, three matches give t_cn = 3 and mSenCNT = 2,
        ' and no match gives mSenCNT = -1.
        muf = AppGlobal.Election.GetElectionDataArray()
        t_cn = 0
        For mtp As Int16 = 0 To muf.GetUpperBound(0)
            If muf(mtp).ExecuteDay = p_sDayVal Then
                ReDim Preserve SenkyoInf(t_cn)
                SenkyoInf(t_cn) = muf(mtp)
                t_cn = t_cn + 1
            End If
        Next
        mSenCNT = t_cn - 1

        frm_sw = 0
        ' The send date defaults to today, shown in the Japanese era format also used by the date
        ' boxes.
        i_day_soufu.Text = AppGlobal.Format.ToJP(Today, "gggy年M月d日")

        ' The lowest and highest c_key fill the start and end district boxes. Each code is then
        ' looked up again to show its c_data name beside it.
        MySql = "select min(c_key) as n,max(c_key) as x from 投票区マスタ;"
        adcdtb = AppGlobal.DB.GetDataTable(MySql)
        If adcdtb.Rows.Count <> 0 Then
            _i_tok_0.Text = DispString(adcdtb.Rows(0).Item("n"), 1, 0)
            _i_tok_1.Text = DispString(adcdtb.Rows(0).Item("x"), 1, 0)
            MySql = "select c_data from 投票区マスタ " &
                    "where c_key='" & Replace(_i_tok_0.Text, "'", "''") & "';"
            adcdtb = AppGlobal.DB.GetDataTable(MySql)
            If adcdtb.Rows.Count <> 0 Then
                _d_tok_0.Text = DispString(adcdtb.Rows(0).Item("c_data"), 1, 0)
            End If

            MySql = "select c_data from 投票区マスタ " &
                    "where c_key='" & Replace(_i_tok_1.Text, "'", "''") & "';"
            adcdtb = AppGlobal.DB.GetDataTable(MySql)
            If adcdtb.Rows.Count <> 0 Then
                _d_tok_1.Text = DispString(adcdtb.Rows(0).Item("c_data"), 1, 0)
            End If

        End If
        adcdtb.Dispose()


        ' getMasterData runs before the early exit, so it runs even when no election matches.
        getMasterData()

        If t_cn = 0 Then
            Exit Sub
        Else

            Bx_senkyo.Items.Clear()

            ' Item j shows "ID  Name" and stores the ID as item data. Combo index j therefore
            ' matches SenkyoInf(j), and Bx_senkyo_SelectedIndexChanged relies on that to index
            ' SenkyoInf directly.
            For j = 0 To SenkyoInf.GetUpperBound(0)
                Bx_senkyo.Items.Add(CStr(SenkyoInf(j).ID) & "  " & SenkyoInf(j).Name)
                VB6.SetItemData(Bx_senkyo, j, SenkyoInf(j).ID)
            Next

            ' This selection raises Bx_senkyo_SelectedIndexChanged. That handler fills the ward
            ' combo when PluralWard is on, shows the election name and calls setTodokedeDateRange.
            Bx_senkyo.SelectedIndex = 0

            FrameSyurui.Enabled = True

            If p_Syurui = enm二重登録通知書種類.照会回答書 Then
                _opt_syurui_syoukai.Checked = True
            Else
                _opt_syurui_tuuti.Checked = True
            End If

            If Not AppGlobal.System Is Nothing Then
                ' The label changes only when plural wards and terminal restriction are both on
                ' and this terminal does not use plural wards.
                If AppGlobal.System.PluralWard AndAlso AppGlobal.System.UseTerminalRestriction = True And AppGlobal.Terminal.UseTerminalPluralWard = False Then
                    Label5.Text = "【行政区】"
                End If
            End If

            If AppGlobal.System.PluralWard Then

                ' _CmbKu_1 is first filled for "ALL". Selecting item 0 of _CmbKu_0 then raises
                ' CmbKu_SelectedIndexChanged, which refills _CmbKu_1 for that ward.
                Call Ku_Kai(Me._CmbKu_1, "ALL")
                Me._CmbKu_0.SelectedIndex = 0
                SSTab2.SelectedIndex = 0
            Else

                SSTab2.Visible = False
            End If


            Me.cmb都道府県.Items.Clear()
            Me.cmb都道府県.MaxDropDownItems = 8
            Me.cmb市区町村.Items.Clear()
            Me.cmb市区町村.MaxDropDownItems = 8
            ' 都道府県_市区町村コンボ

            If stErrInf.Isエラー = False Then
                ' An error from 自治体情報取得 is shown, but loading continues. The prefecture combo is
                ' still filled if the prefecture table was built.
                stErrInf = 自治体情報取得()

                If stErrInf.Isエラー = True Then
                    Call ShowErrorBox(AppGlobal.User, stErrInf.strメッセージ, stErrInf.objEx, stErrInf.strSql)
                End If

                ' mdtb都道府県 is built only when the municipality query returned rows.
                If IsNothing(mdtb都道府県) = False Then
                    Call 都道府県コンボ設定()
                    ' Index 0 is "ALL". Its change handler passes "AL" (the first two characters),
                    ' so the municipality combo is cleared and stays empty.
                    Me.cmb都道府県.SelectedIndex = 0
                End If
            End If

            ''帳票レイアウト
            Repo_Name = Nothing
            ' For layout 115 the row count stays at 15 when no row is found or the query throws
            ' before DataI is read. A blank or missing name falls back to the fixed layout name.
            MaxRow = 15
            Try
                MySql = "SELECT DataS, DataI FROM 帳票レイアウトマスタ"
                MySql = MySql & " WHERE CodeI = 115;"
                adcdtb = AppGlobal.DB.GetDataTable(MySql)
                If adcdtb.Rows.Count > 0 Then
                    Repo_Name = DispString(adcdtb.Rows(0).Item("DataS"), 1, 0)
                    MaxRow = DispNumber(adcdtb.Rows(0).Item("DataI"))
                End If
            Catch ex As Exception
                Repo_Name = Nothing
            End Try
            If Repo_Name Is Nothing Then
                Repo_Name = "39_二重登録通知書"
            ElseIf Repo_Name.Trim() = "" Then
                Repo_Name = "39_二重登録通知書"
            End If
            '  照会回答書
            Repo2_Name = Nothing
            ' Layouts 118, 119 and 120 follow the same pattern. A missing or blank name uses the
            ' fixed default, and a row count below 1 becomes 15.
            Try
                MySql = "SELECT DataS, DataI FROM 帳票レイアウトマスタ"
                MySql = MySql & " WHERE CodeI = 118;"
                adcdtb = AppGlobal.DB.GetDataTable(MySql)
                If adcdtb.Rows.Count > 0 Then
                    Repo2_Name = DispString(adcdtb.Rows(0).Item("DataS"), 1, 0)
                    Repo2_MaxRow = DispNumber(adcdtb.Rows(0).Item("DataI"))
                End If
            Catch ex As Exception

            End Try
            If Repo2_Name Is Nothing OrElse Repo2_Name.Trim() = "" Then
                Repo2_Name = "39_二重登録_照会回答書"
            End If
            If Repo2_MaxRow < 1 Then
                Repo2_MaxRow = 15
            End If

            ' 市区町村名別
            RepoListCity_Name = Nothing
            Try
                MySql = "SELECT DataS, DataI FROM 帳票レイアウトマスタ"
                MySql = MySql & " WHERE CodeI = 119;"
                adcdtb = AppGlobal.DB.GetDataTable(MySql)
                If adcdtb.Rows.Count > 0 Then
                    RepoListCity_Name = DispString(adcdtb.Rows(0).Item("DataS"), 1, 0)
                    RepoListCity_MaxRow = DispNumber(adcdtb.Rows(0).Item("DataI"))
                End If
            Catch ex As Exception

            End Try
            If RepoListCity_Name Is Nothing OrElse RepoListCity_Name.Trim() = "" Then
                RepoListCity_Name = "39_二重登録者確認リスト_市区町村別"
            End If
            If RepoListCity_MaxRow < 1 Then
                RepoListCity_MaxRow = 15
            End If

            ' 投票区別
            RepoListTou_Name = Nothing
            Try
                MySql = "SELECT DataS, DataI FROM 帳票レイアウトマスタ"
                MySql = MySql & " WHERE CodeI = 120;"
                adcdtb = AppGlobal.DB.GetDataTable(MySql)
                If adcdtb.Rows.Count > 0 Then
                    RepoListTou_Name = DispString(adcdtb.Rows(0).Item("DataS"), 1, 0)
                    RepoListTou_MaxRow = DispNumber(adcdtb.Rows(0).Item("DataI"))
                End If
            Catch ex As Exception

            End Try
            If RepoListTou_Name Is Nothing OrElse RepoListTou_Name.Trim() = "" Then
                RepoListTou_Name = "39_二重登録者確認リスト_投票区別"
            End If
            If RepoListTou_MaxRow < 1 Then
                RepoListTou_MaxRow = 15
            End If

            ' A previous selection is restored only when both codes are set. The prefecture match
            ' uses the first two characters of each item, e.g. "13:…" gives "13". Selecting it
            ' raises the cascade, which fills the municipality combo before the inner loop
            ' searches it.
            If mcd都道府県 <> String.Empty And
                    mcd市区町村 <> String.Empty Then
                Dim ii As Integer = 0
                Dim fl As Boolean = False

                For ii = 0 To cmb都道府県.Items.Count - 1
                    If cmb都道府県.Items(ii).ToString.Substring(0, 2) = mcd都道府県 Then
                        cmb都道府県.SelectedIndex = ii
                        fl = True
                        Exit For
                    End If
                Next

                If fl = True Then
                    If mcd市区町村 = "ALL" Then
                        cmb市区町村.SelectedIndex = 0
                    Else
                        ' The loop starts at 1 to skip the "ALL" entry and compares the first five
                        ' characters of each item, e.g. "13101:…" gives "13101".
                        For ii = 1 To cmb市区町村.Items.Count - 1
                            If cmb市区町村.Items(ii).ToString.Substring(0, 5) = mcd市区町村 Then
                                cmb市区町村.SelectedIndex = ii
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            Try
                Dim wkstr As String()

                MySql = "SELECT * FROM 行政区情報;"
                adcdtb = AppGlobal.DB.GetDataTable(MySql)

                ' When 行政区情報 is empty, the system-wide chairperson and locality names are used.
                ' Otherwise the row for the first ward code assigned to this computer is read. No
                ' row falls back to the system values, and two or more rows leave wk_iin and
                ' wk_city unchanged.
                If adcdtb.Rows.Count = 0 Then

                    wk_iin = AppGlobal.System.ChairpersonName             'wkデータ取得

                    wk_city = AppGlobal.System.LocalName

                Else

                    wkstr = mMstConstituency.GetTerminalWardCodes(AppGlobal.Terminal.ComputerName)

                    MySql = "SELECT * FROM 行政区情報 "
                    MySql = MySql & "WHERE 行政区コード='" & Replace(wkstr(0), "'", "''") & "';"

                    adcdtb = AppGlobal.DB.GetDataTable(MySql)

                    If adcdtb.Rows.Count = 0 Then
                        wk_iin = AppGlobal.System.ChairpersonName
                        wk_city = AppGlobal.System.LocalName


                    ElseIf adcdtb.Rows.Count = 1 Then

                        wk_iin = DispString(adcdtb.Rows(0).Item("選挙管理委員長名"), 1, 0)

                        wk_city = DispString(adcdtb.Rows(0).Item("行政区名"), 1, 0)

                    End If
                End If

            Catch ex As Exception
                Call ShowErrorBox(AppGlobal.User, "行政区情報の取得中にエラーが発生しました。", ex, MySql)
            End Try

            Try
                ' The two 異動事由名 values are fetched by codes "12" and "13" of master "CHR00". A
                ' failure is reported but does not stop the form from loading.
                Call GET_MST("CHR00", "12", "", Nothing, m異動事由名_県外転出, Nothing)
                Call GET_MST("CHR00", "13", "", Nothing, m異動事由名_県内転出, Nothing)

            Catch ex As Exception
                Call ShowErrorBox(AppGlobal.User, "異動事由名の取得中にエラーが発生しました。", ex)
            End Try
        End If

    End Sub
    Private Sub CmbKu_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _CmbKu_1.SelectedIndexChanged, _CmbKu_0.SelectedIndexChanged

        ' Only a change on _CmbKu_0 rebuilds _CmbKu_1. The ward code is the first five characters
        ' of the selected item under terminal restriction, otherwise the first three, with spaces
        ' trimmed.
        If eventSender.Equals(_CmbKu_0) Then
            Dim sen_ku As String
            If AppGlobal.System.UseTerminalRestriction Then
                sen_ku = Trim(Strings.Left(VB6.GetItemString(Me._CmbKu_0, Me._CmbKu_0.SelectedIndex), 5))
            Else
                sen_ku = Trim(Strings.Left(VB6.GetItemString(Me._CmbKu_0, Me._CmbKu_0.SelectedIndex), 3))
            End If
            Try
                Call Ku_Kai(Me._CmbKu_1, sen_ku)
            Catch ex As Exception
                Call ShowErrorBox(AppGlobal.User, "開票区情報の取得中にエラーが発生しました。", ex)
            End Try
            ' After the rebuild the first counting-district entry is selected, even when Ku_Kai
            ' threw and the error was shown.
            Me._CmbKu_1.SelectedIndex = 0
        End If


    End Sub


    Private Sub SSTab2_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles SSTab2.SelectedIndexChanged
        ' The Static value is set once from the current tab and then updated on each change. With
        ' PluralWard off, the tab is forced back to 0, and the tab control is hidden by Load in
        ' that case anyway.
        Static sta就区 As Short = SSTab2.SelectedIndex

        If AppGlobal.System.PluralWard = False Then
            SSTab2.SelectedIndex = 0
            Exit Sub
        Else
            sta就区 = SSTab2.SelectedIndex
        End If


    End Sub

    Private Sub i_day_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles _i_day_1.KeyUp, _i_day_0.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim wkday_str As String = ""
        Dim wkday As Date


        ' On Enter, any date TryParseDate accepts is redisplayed in the era format. Unparsable
        ' text is left as typed. From the start box, focus moves to the end box only after a
        ' successful parse.
        If KeyCode = System.Windows.Forms.Keys.Return Then
            ' 西暦等を和暦に変換して再表示
            If eventSender.Equals(_i_day_0) Then
                If AppGlobal.Format.TryParseDate(_i_day_0.Text, wkday) Then
                    wkday_str = AppGlobal.Format.ToJP(wkday, "gggy年M月d日")
                    _i_day_0.Text = wkday_str
                End If
                If wkday_str <> "" Then
                    Call _i_day_1.Focus()
                End If
            Else
                If AppGlobal.Format.TryParseDate(_i_day_1.Text, wkday) Then
                    wkday_str = AppGlobal.Format.ToJP(wkday, "gggy年M月d日")
                    _i_day_1.Text = wkday_str
                End If
            End If

        End If

    End Sub


    Private Sub i_tok_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles _i_tok_1.KeyUp, _i_tok_0.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        Dim adcdtb As System.Data.DataTable = Nothing

        If KeyCode = System.Windows.Forms.Keys.Return Then
            If eventSender.Equals(_i_tok_0) Then
                If Trim(_i_tok_0.Text) <> "" Then
                    ' The code is zero-padded and cut to B_cd.tk characters. For example, with tk
                    ' = 3, "5" becomes "00005" and then "005". The name box is cleared when no
                    ' district has that key.
                    _i_tok_0.Text = Strings.Right("0000" & Trim(_i_tok_0.Text), B_cd.tk)

                    MySql = "select * from 投票区マスタ " &
                            "where c_key='" & Replace(_i_tok_0.Text, "'", "''") & "';"
                    adcdtb = AppGlobal.DB.GetDataTable(MySql)

                    If adcdtb.Rows.Count <> 0 Then
                        _d_tok_0.Text = DispString(adcdtb.Rows(0).Item("c_data"), 1, 0)
                    Else
                        _d_tok_0.Text = ""
                    End If
                End If
                ' Focus moves to the end box even when the start box was left blank. Enter in the
                ' end box does not move focus.
                _i_tok_1.Focus()
            Else
                If Trim(_i_tok_1.Text) <> "" Then
                    _i_tok_1.Text = Strings.Right("0000" & Trim(_i_tok_1.Text), B_cd.tk)

                    MySql = "select * from 投票区マスタ " &
                            "where c_key='" & Replace(_i_tok_1.Text, "'", "''") & "';"
                    adcdtb = AppGlobal.DB.GetDataTable(MySql)

                    If adcdtb.Rows.Count <> 0 Then
                        _d_tok_1.Text = DispString(adcdtb.Rows(0).Item("c_data"), 1, 0)
                    Else
                        _d_tok_1.Text = ""
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Bx_senkyo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bx_senkyo.SelectedIndexChanged

        ' The -1 guard skips the event raised while the combo has no selection, such as after
        ' Items.Clear. The selected index maps straight into SenkyoInf.
        If Bx_senkyo.SelectedIndex <> -1 Then

            If AppGlobal.System.PluralWard Then
                Call Ku_Sen(_CmbKu_0, "ALL", SenkyoInf(Bx_senkyo.SelectedIndex).KindCodeString)
            End If

            Me.i_senkyo.Text = SenkyoInf(Me.Bx_senkyo.SelectedIndex).Name

            Call setTodokedeDateRange()


        End If

    End Sub

    Private Sub cmb都道府県_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb都道府県.SelectedIndexChanged
        Dim tCd都道府県 As String
        tCd都道府県 = cmb都道府県.Text

        ' Padding to two characters keeps Substring from throwing on empty or one-character text.
        ' For example, "13:東京都" gives "13" and "ALL" gives "AL".
        Call 市区町村コンボ設定(tCd都道府県.PadRight(2, " ").Substring(0, 2))

    End Sub

    ''' <summary>
    ''' Adds "ALL" first and then one "NN:name" entry per prefecture row, with codes zero-padded to
    ''' two digits, e.g. "1" becomes "01". The combo is not cleared here, so Load clears it before
    ''' calling.
    ''' </summary>
    Private Sub 都道府県コンボ設定()

        Dim str都道府県コード As String = ""
        Dim str都道府県 As String = ""
        Dim ii As Integer
        cmb都道府県.Items.Add("ALL")

        For ii = 0 To mdtb都道府県.Rows.Count - 1
            With mdtb都道府県.Rows(ii)

                str都道府県コード = GetString(.Item(idx都道府県.都道府県コード), String.Empty)
                str都道府県コード = str都道府県コード.PadLeft(2, "0")

                str都道府県 = GetString(.Item(idx都道府県.都道府県名), String.Empty)
            End With
            cmb都道府県.Items.Add(str都道府県コード & ":" & str都道府県)
        Next

    End Sub
    Private Sub 市区町村コンボ設定(ByVal str都道府県コード As String)
        Dim str自治体コード As String = ""
        Dim str市区町村名 As String = ""
        Dim str都道府県名 As String = ""
        Dim ii As Integer
        cmb市区町村.Items.Clear()

        ' A blank code or "AL" (from the "ALL" entry) leaves the combo empty, without even an
        ' "ALL" item.
        If str都道府県コード.Trim() = "" Or
            str都道府県コード.Trim = "AL" Then Exit Sub

        cmb市区町村.Items.Add("ALL")

        ' The rows are filtered in memory on the first two characters of 自治体コード, so no database
        ' call is made on each prefecture change.
        Dim dr市区町村 As DataRow() = mdtb市区町村.Select("SUBSTRING([自治体コード],1,2) = '" & str都道府県コード & "'")

        For ii = 0 To dr市区町村.Length - 1
            With dr市区町村(ii)

                str自治体コード = GetString(.Item(idx市区町村.自治体コード), String.Empty)
                str市区町村名 = GetString(.Item(idx市区町村.市区町村名), String.Empty)
            End With
            cmb市区町村.Items.Add(str自治体コード & ":" & str市区町村名)
        Next

        ' Item 0 ("ALL") is selected after each rebuild.
        Me.cmb市区町村.SelectedIndex = 0


    End Sub

    ''' <summary>
    ''' Reads every row of KEN_add2 into mdtb市区町村 and derives the prefecture code from the first two
    ''' characters of h1. It uses SUBSTRING on SQL Server and LEFT otherwise. Failures are not
    ''' thrown; they come back in the returned error structure with the message, exception and
    ''' query.
    ''' </summary>
    Private Function 自治体情報取得() As stエラー情報

        Dim stErrInf As New stエラー情報
        Dim flg_分離選択市区 As Boolean = True

        Dim adcdtb As System.Data.DataTable = Nothing
        Dim wkstr As String = String.Empty


        wkstr = "SELECT"

        wkstr = wkstr & " [h1] AS [自治体コード]"       ' 自治体コード
        wkstr = wkstr & ",[h2] AS [市区町村名]"         ' 市区町村名（全角）
        wkstr = wkstr & ",[h7] AS [都道府県名]"         ' 都道府県名（全角）

        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            wkstr = wkstr & ",SUBSTRING(h1,1,2)"        ' 都道府県コード
        Else
            wkstr = wkstr & ",LEFT(h1,2) "              ' 都道府県コード
        End If


        wkstr = wkstr & " AS [都道府県コード]"           ' 都道府県コード

        wkstr = wkstr & " FROM KEN_add2"

        wkstr = wkstr & " ORDER BY 1"

        Using adcdtb

            Try


                mdtb市区町村 = AppGlobal.DB.GetDataTable(wkstr)

                If mdtb市区町村.Rows.Count > 0 Then


                    ' ToTable with distinct = True keeps one row per code and name pair, sorted by
                    ' code, to feed the prefecture combo. A code that appears with two different
                    ' names would give two rows.
                    With New DataView(mdtb市区町村)
                        .Sort = "都道府県コード ASC"

                        mdtb都道府県 = .ToTable(True, "都道府県コード", "都道府県名")
                    End With


                End If

            Catch ex As Exception
                ' The query text is kept so the caller can show it in the error box.
                stErrInf.Isエラー = True
                stErrInf.strメッセージ = "自治体情報の取得でエラーが発生しました。"
                stErrInf.objEx = ex
                stErrInf.strSql = wkstr
            End Try

        End Using


        Return stErrInf
    End Function

End Class
