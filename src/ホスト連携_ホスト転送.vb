' Drives a host-transfer screen where the user picks an election date and a saved transfer layout,
' then sees that layout's output settings and field list. Load sets up the error box, fills the
' admission-ticket return table and the date combo, and selecting the last date runs the
' date-change handler. Shown opens the ADO connection and builds the transfer manager on it, then
' loads settings and masters in a chain that stops at the first failure. Only after that are
' editing controls enabled and the first layout selected. Option Compare Text makes string
' comparisons here case-insensitive.
Option Compare Text

Partial Public Class ホスト連携_ホスト転送
    Inherits ホスト連携_Basis

    ''' <summary>
    ''' Friend, so only code in the same assembly can create this form.
    ''' </summary>
    Friend Sub New()
        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private mbln抽出中止 As Boolean = False

    ''' <summary>
    ''' Holds the list code whose change-reason master was last loaded; the date-change handler
    ''' compares against it so the master and ledger list are rebuilt only when the code changes.
    ''' </summary>
    Private mstr名簿区分 As String = ""
    ''' <summary>
    ''' Recomputed from mdat執行日 in Shown and again on every date change.
    ''' </summary>
    Private mstr執行日ＩＤ As String = ""

    Private mstr施設分類コード_市内 As String = ""

    Private mstr稼動自治体コード As String = ""

    ''' <summary>
    ''' One entry per cmb執行日 item, at the same index, holding that item's date and list code; 転送設定表示
    ''' searches it to move the date combo to a layout's list code.
    ''' </summary>
    Private mobj名簿区分別執行日() As st名簿区分別執行日 = New st名簿区分別執行日() {}
    Private mobj執行日ＩＤ() As st執行日ＩＤ = New st執行日ＩＤ() {}

    ''' <summary>
    ''' Reloaded when the list code changes; its reason names are placed in the middle of lst選挙人台帳.
    ''' </summary>
    Private mobj異動事由() As st異動事由 = New st異動事由() {}

    Private mobj名簿区分() As stコード変換マスタ = New stコード変換マスタ() {}
    Private mobj投票状態() As stコード変換マスタ = New stコード変換マスタ() {}
    Private mobj受付区分() As stコード変換マスタ = New stコード変換マスタ() {}
    Private mobj投票事由() As stコード変換マスタ = New stコード変換マスタ() {}

    Private mstr抽出対象投票状態 As String = ""
    Private mintプログレスバー更新件数 As Integer = 1

    ''' <summary>
    ''' Filled once in 画面初期設定; its item names are appended at the end of lst選挙人台帳 each time the
    ''' ledger list is rebuilt.
    ''' </summary>
    Private mobj付帯項目情報() As st付帯項目情報 = New st付帯項目情報() {}
    ''' <summary>
    ''' Eight entries set in 画面初期設定; only the first three pair a transfer item name with a select
    ''' expression that aliases a source column to that item.
    ''' </summary>
    Private mobj入場券返送情報() As st入場券返送情報 = New st入場券返送情報() {}
    Private bln設定変更 As Boolean = False

#Region " 色変数 "

    Private ReadOnly エラー背景色 As System.Drawing.Color = Color.Red
    Private ReadOnly 警告背景色 As System.Drawing.Color = Color.Yellow
    ''' <summary>
    ''' Color.Empty means the grid falls back to its default colour; 一覧クリア uses it to undo highlight
    ''' colours.
    ''' </summary>
    Private ReadOnly 正常背景色 As System.Drawing.Color = Color.Empty
    Private ReadOnly 選択背景色 As System.Drawing.Color = Color.PaleGreen
    Private 一覧１行高さ As Integer = 0
    Private mstr選択レイアウト番号 As String = ""
    Private mint選択レイアウトIndex As Integer = -1

#End Region

    ''' <summary>
    ''' Closes the connection that Shown opened.
    ''' </summary>
    Private Sub ホスト連携_ホスト転送_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        DisposeErrorBox()
        mobjAdoDB.MyConnection.Close()
    End Sub

    Private Sub ホスト連携_ホスト転送_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        InitializeErrorBox(Me, AppGlobal.System)

        画面初期設定()

        setEventHandlerChk投票状態()

    End Sub

    Private Sub ホスト連携_ホスト転送_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim strメッセージ As String = ""
        Dim strConnectString As String = ""


        ' Passes "S" for SQL Server and "J" for any other database kind, then opens the connection
        ' before the transfer manager is built on it.
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            接続AdoDB("S")
        Else
            接続AdoDB("J")
        End If
        mobjAdoDB.MyConnection.Open()

        Dim bln処理結果 As Boolean = True

        mobjホスト転送管理 = New Cホスト転送管理(mobjAdoDB)

        ' Each step runs only if every earlier step returned True, so the first failure skips the
        ' remaining loads.
        If bln処理結果 = True Then
            bln処理結果 = 転送設定データ取得(strメッセージ)
        End If

        If bln処理結果 = True Then
            bln処理結果 = 執行日ＩＤマスタ取得()
        End If

        If bln処理結果 = True Then
            ' Recomputed here because the value set during Load came before 執行日ＩＤマスタ取得 had run.
            mstr執行日ＩＤ = 執行日ＩＤ取得(mdat執行日)
            bln処理結果 = コード変換用マスタ取得()
        End If

        If bln処理結果 = True Then
            bln処理結果 = その他マスタ取得(strメッセージ)
        End If

        If bln処理結果 = True Then


            ' cmb執行日 stays disabled when no election is registered, so editing and extraction
            ' remain off in that case.
            If cmb執行日.Enabled = True Then
                dgv転送項目.ReadOnly = False
                cmd設定更新.Enabled = True
                cmd抽出実行.Enabled = True
                cmd転送ﾌｧｲﾙ結合.Enabled = True
            End If

        Else
            'エラーの場合、メッセージの表示
            If strメッセージ = vbNullString = False Then
                ShowErrorBox(AppGlobal.User, strメッセージ)

            End If

        End If
        ' Moving the selection from -1 to 0 always raises a selection change, so the first layout
        ' is shown even if index 0 was already selected.
        If bln処理結果 Then
            cmbレイアウト設定.SelectedIndex = -1
            cmbレイアウト設定.Enabled = True
            cmbレイアウト設定.SelectedIndex = 0
        End If

    End Sub
    Private Sub 画面初期設定()


        Dim bln処理結果 As Boolean = False

        ' ReDim with upper bound 7 gives eight entries, indexes 0 to 7.
        ReDim mobj入場券返送情報(7)
        mobj入場券返送情報(0).項目名 = mstr転送項目_入場券返送情報有無
        mobj入場券返送情報(0).抽出項目名 = "個人番号" & " AS 入場券返送情報"
        mobj入場券返送情報(1).項目名 = mstr転送項目_入場券返送フラグ
        mobj入場券返送情報(1).抽出項目名 = "入場券返送理由" & " AS 入場券返送フラグ"
        mobj入場券返送情報(2).項目名 = mstr転送項目_入場券再発行フラグ
        mobj入場券返送情報(2).抽出項目名 = "入場券再発行理由" & " AS 入場券再発行フラグ"
        mobj入場券返送情報(3).項目名 = "入場券返送理由"
        mobj入場券返送情報(4).項目名 = "入場券返送日"
        mobj入場券返送情報(5).項目名 = "問い合わせ日"
        mobj入場券返送情報(6).項目名 = "入場券再発行理由"
        mobj入場券返送情報(7).項目名 = "入場券再発行日"


        bln処理結果 = 付帯項目情報取得(mobj付帯項目情報)

        Call 執行日コンボ設定()

        lbl処理件数.Text = ""
        txt出力ファイル.Text = ""
        txt文字数.Text = ""

        Call 一覧クリア(dgv転送項目)

        Me.Height = 720
        Me.Width = 1012

    End Sub
    ''' <summary>
    ''' Builds one combo item per election, with text made of the Japanese-era date, five spaces and
    ''' the list name, and the list code as its value. It then records each item's date and list
    ''' code in mobj名簿区分別執行日.
    ''' </summary>
    Private Sub 執行日コンボ設定()


        Dim objコンボ As Cコンボアイテム
        Dim objConstName As ElectionData()

        objコンボ = New Cコンボアイテム
        objConstName = AppGlobal.Election.GetElectionDataArray

        Dim dat As System.DateTime
        Dim objElection As ElectionData
        Dim str時期表示 As String
        Dim i As Integer

        For Each objElection In objConstName
            dat = objElection.ExecuteDay
            str時期表示 = AppGlobal.Format.ToJP(dat) & "     "
            str時期表示 = str時期表示 & objElection.ListName

            objコンボ.アイテム追加(str時期表示, objElection.ListCode, False)
        Next

        With cmb執行日
            'コンボボックスアイテムのクリア
            .DataSource = Nothing
            .Items.Clear()
            If objConstName.Length <= 0 Then
                ShowInformationBox(Me, "選挙が登録されていません。")
                cmb執行日.Enabled = False
            Else


                objコンボ.コンボ設定(cmb執行日)

                '元データクリア
                .SelectedIndex = -1

                If .Items.Count >= 1 Then

                    ' Sized to the item count so that array indexes match combo indexes.
                    ReDim Preserve mobj名簿区分別執行日(.Items.Count - 1)
                    For i = 0 To .Items.Count - 1
                        ' Items are selected only to read Text and SelectedValue; the change
                        ' handler does nothing while the combo is disabled, and Enabled becomes
                        ' True only after this loop.
                        .SelectedIndex = i
                        ' The first 13 characters hold the date and its padding; Trim removes the
                        ' padding before conversion to a Gregorian yyyy/MM/dd string.
                        mobj名簿区分別執行日(i).執行日 = AppGlobal.Format.ToGG(Strings.Left(.Text, 13).Trim, "yyyy/MM/dd")
                        mobj名簿区分別執行日(i).名簿区分 = CType(.SelectedValue, String).ToString
                    Next
                    .SelectedIndex = -1
                    .Enabled = True
                    ' With the combo now enabled, selecting the last item runs the change handler
                    ' for that date.
                    .SelectedIndex = .Items.Count - 1

                End If
            End If

        End With


    End Sub

    ''' <summary>
    ''' Derives the execution date and list code from the selected item, refreshes the date-based
    ''' state, and rebuilds the election combo with every election on that date and list code.
    ''' </summary>
    Private Sub cmb執行日_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb執行日.SelectedIndexChanged
        If cmb執行日.Enabled = False Then Return

        Dim dat執行日 As Date = AppGlobal.Format.ParseDate(Strings.Left(Me.cmb執行日.Text, 13))
        Dim int名簿区分 As Integer = CInt(Me.cmb執行日.SelectedValue)

        Dim objConstName As ElectionData()
        Dim objConst As ElectionData
        Dim objコンボ As Cコンボアイテム

        mdat執行日 = dat執行日
        ' AddMonths clamps to month end, so from the 31st of May this gives the last day of
        ' February.
        mdat３ヶ月前 = dat執行日.AddMonths(-3)

        mstr執行日ＩＤ = 執行日ＩＤ取得(mdat執行日)


        ' The change-reason master and ledger list are reloaded only when the list code differs
        ' from the one loaded before.
        If mstr名簿区分 <> int名簿区分.ToString Then
            mstr名簿区分 = int名簿区分.ToString
            If 異動事由マスタ取得(mstr名簿区分, mobj異動事由) = False Then
            End If
            Call 選挙人台帳リスト設定(mobj異動事由)

        End If

        '------------------------------------------------------------------------
        'コンボボックスアイテムを作成
        '------------------------------------------------------------------------
        objコンボ = New Cコンボアイテム


        objConstName = AppGlobal.Election.GetElectionDataArray
        Dim ListKind As ElectionListKind = ElectionListKind.NONE
        Dim 選挙件数 As Integer = 0
        ' An upper bound of -1 empties both arrays; they are then grown in step with the combo
        ' items, so index n matches election item n.
        ReDim mstr選挙ID(-1)
        ReDim mint選挙区分(-1)
        For Each objConst In objConstName
            With objConst
                If .ExecuteDay = dat執行日 Then
                    If .ListCode = int名簿区分 Then
                        選挙件数 += 1
                        ' The label joins a two-digit count, the ID in parentheses and the name,
                        ' e.g. count 1 and ID 12 give "01  (12)" followed by the name.
                        objコンボ.アイテム追加(選挙件数.ToString("00 ") + " (" + CType(.ID, String) + ")" + .Name, .ID, False)

                        ReDim Preserve mstr選挙ID(選挙件数 - 1)
                        mstr選挙ID(選挙件数 - 1) = .ID.ToString

                        ReDim Preserve mint選挙区分(選挙件数 - 1)
                        mint選挙区分(選挙件数 - 1) = .WorkKindCode

                    End If
                End If
            End With
        Next
        With cmb選挙
            '------------------------------------------------------------------------
            'コンボアイテムのセット
            '------------------------------------------------------------------------
            'コンボボックスアイテムのクリア
            .DataSource = Nothing
            .Items.Clear()

            objコンボ.コンボ設定(Me.cmb選挙)

            '元データクリア
            .SelectedIndex = -1

            ' The first election is selected when at least one exists; with none, the combo is
            ' left empty.
            If .Items.Count >= 1 Then
                .Enabled = True
                .SelectedIndex = 0
            End If
        End With

    End Sub
    ''' <summary>
    ''' Rebuilds the ledger item list in a fixed order: the fixed first-half items, the
    ''' change-reason names, the fixed second-half items, then the ancillary item names.
    ''' </summary>
    Private Sub 選挙人台帳リスト設定(ByRef obj異動事由() As st異動事由)

        With lst選挙人台帳
            Dim i As Integer

            .Items.Clear()

            .Items.AddRange(lst選挙人台帳前半.Items)
            For i = 0 To obj異動事由.Length - 1

                .Items.Add(obj異動事由(i).str異動事由名)

            Next

            .Items.AddRange(lst選挙人台帳後半.Items)

            For Each 付帯 As st付帯項目情報 In mobj付帯項目情報
                .Items.Add(付帯.付帯項目名)
            Next

        End With

    End Sub

    ''' <summary>
    ''' Clears the grid and resets colours, then adds int一覧行数 rows with eight blank cells each; the
    ''' default of 0 leaves the grid empty, and any added row needs at least eight columns.
    ''' </summary>
    Protected Sub 一覧クリア(ByRef obj一覧 As DataGridView, Optional ByVal int一覧行数 As Integer = 0, Optional ByVal int１行の高さ As Integer = -1)
        Dim i As Integer

        With obj一覧

            .RowsDefaultCellStyle.BackColor = 正常背景色
            .RowsDefaultCellStyle.SelectionBackColor = 正常背景色
            .Rows.Clear()

            ' DataGridViewRowCollection.Add(Integer) rejects counts below 1, so rows are added
            ' only for a positive count.
            If int一覧行数 > 0 Then .Rows.Add(int一覧行数)

            For i = 0 To int一覧行数 - 1

                .Rows(i).Cells(0).Value = ""
                .Rows(i).Cells(1).Value = ""
                .Rows(i).Cells(2).Value = ""
                .Rows(i).Cells(3).Value = ""
                .Rows(i).Cells(4).Value = ""
                .Rows(i).Cells(5).Value = ""
                .Rows(i).Cells(6).Value = ""
                .Rows(i).Cells(7).Value = ""

            Next

            .RowHeadersDefaultCellStyle.Font = .Font

        End With

    End Sub

    ''' <summary>
    ''' Runs the transfer-settings search and, on success, fills the layout combo from the result.
    ''' On failure it shows the error with the exception and SQL, then clears the message so that
    ''' Shown shows nothing more, and returns False.
    ''' </summary>
    Private Function 転送設定データ取得(ByRef strメッセージ As String) As Boolean

        Dim bln処理結果 As Boolean = False
        Dim intRowsCount As Integer

        With mobjホスト転送管理
            If .ホスト転送設定検索("") = False Then
                strメッセージ = "ホスト転送設定情報の取得でエラーが発生しました。"
                ShowErrorBox(AppGlobal.User, strメッセージ, .発生例外, .実行SQL)
                strメッセージ = ""


            Else
                bln処理結果 = True


                intRowsCount = レイアウトコンボ設定()

            End If
        End With

        Return bln処理結果

    End Function
    ''' <summary>
    ''' Adds one item per loaded setting, with the layout name as text and the layout number as
    ''' value, then appends one blank item last. For example, three settings give four items with
    ''' the blank one at index 3, so index 0 is the first stored layout whenever one exists.
    ''' </summary>
    Private Function レイアウトコンボ設定() As Integer

        Dim objコンボ As Cコンボアイテム
        Dim i As Integer
        Dim intRowsCount As Integer

        objコンボ = New Cコンボアイテム

        With mobjホスト転送管理
            intRowsCount = .転送設定件数
            For i = 0 To intRowsCount - 1
                objコンボ.アイテム追加(.転送設定(i).レイアウト名, .転送設定(i).レイアウト番号, False)
            Next i

        End With

        objコンボ.アイテム追加("", "", False)

        With cmbレイアウト設定

            'コンボボックスアイテムのクリア
            .DataSource = Nothing
            .Items.Clear()

            objコンボ.コンボ設定(cmbレイアウト設定)

        End With


        Return intRowsCount

    End Function
    ''' <summary>
    ''' Copies one stored setting into the controls; a negative index uses a new, default structure
    ''' instead. Code values map to combo indexes: file format "1" to 1, otherwise 0; character code
    ''' "2" to 0, "3" to 1, "4" to 3, otherwise 2; BOM "2" to 1, otherwise 0.
    ''' </summary>
    Private Sub 転送設定表示(ByVal intIndex As Integer)

        Const このメソッド名 As String = "転送設定表示"
        Const このクラス名 As String = "ホスト連携_ホスト転送"

        Dim bln処理結果 As Boolean = False
        Dim i As Integer

        Dim sttc As Cホスト転送管理.st転送設定

        sttc = New Cホスト転送管理.st転送設定

        If intIndex >= 0 Then
            sttc = mobjホスト転送管理.転送設定(intIndex)
        End If

        With sttc
            Call SetTextBoxText(txt出力ファイル, .転送ファイル)

            '出力ファイル形式
            If .ファイル形式 = "1" Then
                Call SetComboBoxIndex(cmbファイル形式, 1)
            Else
                Call SetComboBoxIndex(cmbファイル形式, 0)
            End If

            Select Case .文字コード
                Case "2"
                    Call SetComboBoxIndex(cmb文字コード, 0)
                Case "3"
                    Call SetComboBoxIndex(cmb文字コード, 1)
                Case "4"
                    Call SetComboBoxIndex(cmb文字コード, 3)
                Case Else
                    Call SetComboBoxIndex(cmb文字コード, 2)
            End Select

            If .BOM有無 = "2" Then
                Call SetComboBoxIndex(cmbBOM, 1)
            Else
                Call SetComboBoxIndex(cmbBOM, 0)
            End If

            'チェック状態
            Call SetCheckBoxStatus(chk区分変換, (.区分変換６_２ = "1"))
            Call SetCheckBoxStatus(chk補正登録分, (.補正登録分 = "1"))

            Dim flg_条件有り As Boolean
            Call SetCheckBoxStatus(chk１１条, (.裏抽出_１１条 = "1"))
            flg_条件有り = chk１１条.Checked
            Call SetCheckBoxStatus(chk在宅等, (.裏抽出_選挙人属性 = "1"))
            flg_条件有り = flg_条件有り Or chk在宅等.Checked
            Call SetCheckBoxStatus(chk２重登録, (.裏抽出_２重登録 = "1"))
            flg_条件有り = flg_条件有り Or chk２重登録.Checked
            Call SetCheckBoxStatus(chk転出３ヶ月以前, (.裏抽出_転出３ヶ月以前 = "1"))
            flg_条件有り = flg_条件有り Or chk転出３ヶ月以前.Checked
            Call SetCheckBoxStatus(chk予備１, (.裏抽出_予備１ = "1"))
            flg_条件有り = flg_条件有り Or chk予備１.Checked
            Call SetCheckBoxStatus(chkメモ, (.裏抽出_メモ = "1"))
            flg_条件有り = flg_条件有り Or chkメモ.Checked

            ' 抽出状態設定 receives True when any of the six reverse-extraction checkboxes ended up
            ' checked.
            If flg_条件有り = True Then
                Call 抽出状態設定(True)
            Else
                Call 抽出状態設定(False)
            End If
            If .名簿出力順で出力 = "1" Then
                Call SetComboBoxIndex(cmb出力順, 0)
            Else
                Call SetComboBoxIndex(cmb出力順, 1)
            End If


            Dim chk選挙人条件 As CheckBox = Nothing
            Dim chk選挙人条件2 As CheckBox = Nothing
            Dim listChecktitle As List(Of CheckBox) = New List(Of CheckBox)
            ' The panel is disabled while every condition box is cleared and the one to check is
            ' chosen. Code "4" checks both the change and correction date boxes when 抽出形式 is "2",
            ' and code "3" depends on 投票台帳抽出条件; unknown codes fall back to 全件.
            With pnl抽出条件
                .Enabled = False
                chk選挙人条件_修正日.Checked = False
                chk選挙人条件_異動処理日.Checked = False
                chk投票条件_交付受理日.Checked = False

                clearChk投票状態()

                chk抽出条件_どれか.Checked = False
                chk抽出条件_全件.Checked = False
                chk抽出条件_どれもない.Checked = False
                chk抽出条件_どちらか.Checked = False

                opt選挙人条件_全件.Checked = False
                opt選挙人条件_異動日.Checked = False
                opt選挙人条件_修正日.Checked = False
                Select Case sttc.選挙人台帳抽出条件

                    Case "1"
                        chk選挙人条件 = chk選挙人条件_修正日
                    Case "2"
                        chk選挙人条件 = chk選挙人条件_異動処理日
                    Case "4"
                        If sttc.抽出形式 = "2" Then
                            chk選挙人条件 = chk選挙人条件_異動処理日
                            chk選挙人条件2 = chk選挙人条件_修正日
                        Else
                            chk選挙人条件 = chk抽出条件_どれか
                        End If

                    Case "5"
                        chk選挙人条件 = chk抽出条件_どちらか
                    Case "3"
                        If sttc.投票台帳抽出条件 = "1" Then
                            chk選挙人条件 = chk投票条件_交付受理日
                        ElseIf sttc.投票台帳抽出条件 = "2" Then
                            listChecktitle = getListChk投票状態(sttc)
                        Else
                            chk選挙人条件 = chk抽出条件_全件
                        End If
                    Case "9"
                        chk選挙人条件 = chk抽出条件_どれもない
                    Case Else
                        chk選挙人条件 = chk抽出条件_全件
                End Select
                .Enabled = True
            End With
            txt日付条件_台帳.Text = .選挙人台帳抽出条件日
            txt日付条件_台帳.Focus()
            txt日付条件_投票.Text = .投票台帳抽出条件日
            txt日付条件_投票.Focus()

            ' When the layout's list code differs from the selected date's, the search runs
            ' backwards so the last date with that code is selected, which runs the date-change
            ' handler; with no match the selection stays.
            If mobj名簿区分別執行日.Length >= 1 Then

                If mobj名簿区分別執行日(cmb執行日.SelectedIndex).名簿区分 = .名簿区分 Then

                Else

                    For i = mobj名簿区分別執行日.Length - 1 To 0 Step -1
                        If mobj名簿区分別執行日(i).名簿区分 = .名簿区分 Then
                            cmb執行日.SelectedIndex = i
                            Exit For
                        End If
                    Next

                End If
            End If

            ' The chosen condition boxes are checked only after the panel is re-enabled and the
            ' date combo has been adjusted.
            If chk選挙人条件 IsNot Nothing Then chk選挙人条件.Checked = True

            For Each chkTitle As CheckBox In listChecktitle
                chkTitle.Checked = True
            Next

            If Not IsNothing(chk選挙人条件2) Then
                chk選挙人条件2.Checked = True
            End If
        End With


    End Sub

    ''' <summary>
    ''' Fills the item grid for one layout number, with at least 50 rows: three items give 50 rows
    ''' with the first three filled, and 80 give 80 rows. An empty layout number only clears the
    ''' grid to 50 blank rows. A failed search shows an error and returns False.
    ''' </summary>
    Private Function 転送項目設定表示(ByVal strレイアウト番号 As String, ByRef strメッセージ As String) As Boolean

        Const このメソッド名 As String = "転送項目設定表示"
        Const このクラス名 As String = "ホスト連携_ホスト転送"

        Dim bln処理結果 As Boolean = False
        Dim i As Integer
        Dim strフィールド名 As String
        Dim int番号 As Integer

        If strレイアウト番号 = "" Then
            Call 一覧クリア(dgv転送項目, 50)

        Else
            With mobjホスト転送管理
                If .ホスト転送項目検索(strレイアウト番号) = False Then
                    strメッセージ = "ホスト転送項目情報の取得でエラーが発生しました。"
                    ShowErrorBox(AppGlobal.User, strメッセージ, .発生例外, .実行SQL)
                Else

                    bln処理結果 = True

                    If .転送項目件数 = 0 Then
                        Call 一覧クリア(dgv転送項目, 50)
                    Else
                        Call 一覧クリア(dgv転送項目, IIf(.転送項目件数 < 50, 50, .転送項目件数))

                        For i = 0 To .転送項目件数 - 1

                            ' The manager's default indexed member gives the i-th loaded transfer
                            ' item.
                            With mobjホスト転送管理(i)

                                dgv転送項目.Item(0, i).Value = .項目ID
                                dgv転送項目.Item(1, i).Value = .変換区分
                                dgv転送項目.Item(2, i).Value = .桁数
                                strフィールド名 = .選挙番号
                                ' A numeric election number is shown as two digits, so "5" becomes
                                ' "05"; a non-numeric value is shown as it is.
                                If AppGlobal.Format.TryParseInteger(strフィールド名, int番号) = True Then
                                    strフィールド名 = int番号.ToString("00")
                                End If
                                dgv転送項目.Item(3, i).Value = strフィールド名
                                dgv転送項目.Item(4, i).Value = .フィールド名
                                dgv転送項目.Item(5, i).Value = .フラグ
                                dgv転送項目.Item(6, i).Value = .フラグON値
                                dgv転送項目.Item(7, i).Value = .フラグOFF値


                            End With

                        Next i

                    End If

                End If

            End With

        End If

        Return bln処理結果

    End Function


End Class
