' Sets up and tears down the host data import form for both new-roll import and change-data
' update, in manual or automatic mode. The constructor resets all working state, and Load fills
' the title board, the election-date combo and the empty item grid. Shown opens the database
' connection, builds the host-link manager and the item-setting manager on it, and then loads
' batch patterns, import settings and auto-import settings. Each step runs only while blnRet is
' still True, so the first failure skips the rest, shows its error and disables the main tab. The
' caller must set mint新規異動区分 before the form is shown, because Load and Shown both return at once
' while it is 未設定; closing the form frees the error box, closes the connection and ends the log.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class ホスト連携_データ取込Basis
    Inherits ホスト連携_Basis
#Region " 定数 "
#End Region
#Region " 変数 "
    'インターフェース
    Friend WithEvents colフラグ事項 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col表示順 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colソート As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNull不可 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' These three options are disabled by the Shown event when the system municipality names or
    ''' the municipality master are not available, and a notice explains why.
    ''' </summary>
    Friend WithEvents chk自治体削除 As System.Windows.Forms.CheckBox
    Friend WithEvents chk異動住所 As System.Windows.Forms.CheckBox
    Friend WithEvents chk半角カナ As System.Windows.Forms.CheckBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents cmd自動_取込開始 As Mirenia.ControlBasisButton
    Friend WithEvents cmd自動_設定更新 As Mirenia.ControlBasisButton
    Friend WithEvents cmd参照_異動データ保存先 As Mirenia.ControlBasisButton
    Friend WithEvents cmd参照_異動データ監視 As Mirenia.ControlBasisButton
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    ''' <summary>
    ''' Its text comes from 処理状態設定, which asks the auto-import settings object for the wording of
    ''' each processing state.
    ''' </summary>
    Friend WithEvents lbl処理状態 As System.Windows.Forms.Label
    Friend WithEvents cmd自動更新実行 As System.Windows.Forms.Button
    Friend WithEvents chk異動先00国外 As System.Windows.Forms.CheckBox
    Friend WithEvents chk市区町村名削除 As System.Windows.Forms.CheckBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents chk日付All9読み飛ばし As System.Windows.Forms.CheckBox
    Friend WithEvents chk異動事由なし異動日読み飛ばし As System.Windows.Forms.CheckBox
#End Region
#Region " 更新日 "
#End Region
#Region " プロパティ "
#End Region
#Region " 構造体 "
#End Region
#Region " 列挙 "
#End Region
#Region " コンストラクタ "
    ''' <summary>
    ''' Fields are reset before InitializeComponent, and the -1 indices and empty strings mean that
    ''' no layout or batch pattern is selected yet.
    ''' </summary>
    Friend Sub New()
        mobj異動データ自動取込設定 = New Cホスト連携_異動データ自動取込設定
        mobj異動データ自動取込ログ = New Cホスト連携_異動データ自動取込ログ
        mcol名簿区分 = New Collection
        エラー背景色 = Color.Red
        警告背景色 = Color.Yellow
        正常背景色 = Color.Empty
        選択背景色 = Color.PaleGreen
        一覧１行高さ = 0
        mbln取込中止 = False
        パス_取込ログ = ""
        パス_登録エラーログA = ""
        パス_登録エラーログB = ""
        mintMeTop = 0
        mint名簿区分 = ElectionListKind.NONE
        mstrデフォルト設定項目 = ""
        mstr選択レイアウト番号 = ""
        mint選択レイアウトIndex = -1
        mblnレイアウトコンボ設定中 = False
        mstr選択バッチパターン番号 = ""
        mint選択バッチパターンIndex = -1
        mint新規異動区分 = 新規異動区分enum.未設定
        mint手動自動区分 = 手動自動区分enum.未設定
        ' An upper bound of -1 gives an empty array with Length 0 rather than Nothing.
        mobj取込データ情報 = New st取込データ情報(-1) {}

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' This call must come after InitializeComponent, because lbl処理状態 exists only from that
        ' point.
        Me.処理状態設定(Cホスト連携_異動データ自動取込設定.取込処理状態.画面初期表示)

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
#End Region
#Region " デストラクタ "
#End Region
#Region " カーソル位置保存処理 "
#End Region
#Region " フォーム終了処理 "
    ''' <summary>
    ''' Translates a processing-state value into label text, using the shared auto-import settings
    ''' object as the lookup.
    ''' </summary>
    Private Sub 処理状態設定(ByVal enm取込処理状態 As Cホスト連携_異動データ自動取込設定.取込処理状態)
        Me.lbl処理状態.Text = Me.mobj異動データ自動取込設定.設定値_処理状態(enm取込処理状態)
    End Sub
    Private Sub cmd戻る_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd戻る.Click

        '------------------------------------------------------------------------------------
        'クリックイベント

        '------------------------------------------------------------------------------------
        Me.Close()

    End Sub
    ''' <summary>
    ''' mobjAdoDB is created only in the Shown event, so it is Nothing when the form closes before a
    ''' connection was attempted; the check keeps the close from failing in that case.
    ''' </summary>
    Private Sub ホスト連携_データ取込Basis_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        '------------------------------------------------------------------------------------
        'フォームクローズ

        '------------------------------------------------------------------------------------

        '★エラーボックス解放
        Me.DisposeErrorBox()
        '★DB切断
        If IsNothing(mobjAdoDB) = False Then
            mobjAdoDB.MyConnection.Close()
        End If
        'ログ終了
        Me.ログ終了()

    End Sub
#End Region
#Region " フォーム表示処理 "
    ''' <summary>
    ''' Runs before Shown and prepares the screen only; the database is not touched here except for
    ''' the server date read in 画面初期設定.
    ''' </summary>
    Private Sub frmホストデータ取り込み_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '----------------------------------------------------------------------------------
        'フォームロード

        '----------------------------------------------------------------------------------

        '新規異動区分がセットされてない場合は終了
        If Me.mint新規異動区分 = 新規異動区分enum.未設定 Then Exit Sub

        'エラーボックスの初期化
        Me.InitializeErrorBox(Me, AppGlobal.System)

        ' Only automatic mode records a start message.
        If mint手動自動区分 = 手動自動区分enum.自動 Then
            Me.Information表示("自動取込画面開始")
        End If

        '画面表題の設定
        Me.黒板表示(mint新規異動区分)

        ' cmb執行日 is enabled only when at least one election exists, and Shown treats a disabled
        ' combo as a stopped import and ends there.
        Me.画面初期設定()

        '画面のサイズ設定
        Me.Height = 760

    End Sub
    ''' <summary>
    ''' Builds the database-backed objects in a fixed order: connection, host-link manager,
    ''' item-setting manager, master checks, batch patterns, import settings, auto-import settings,
    ''' then the layout. Every step is guarded by blnRet, and strErrMsg and ex keep the cause of the
    ''' failure for the final Error表示.
    ''' </summary>
    Private Sub frmホストデータ取り込み_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        '----------------------------------------------------------------------------------
        '画面表示

        '----------------------------------------------------------------------------------
        Dim blnRet As Boolean
        Dim strErrMsg As String
        Dim strMsgBox As String

        '作業用変数
        Dim ex As Exception


        strErrMsg = ""
        strMsgBox = ""
        strMsgBox = ""
        ex = Nothing

        '新規異動区分がセットされてない場合は終了
        If Me.mint新規異動区分 = 新規異動区分enum.未設定 Then Exit Sub
        '取込中止しているとき
        If Me.cmb執行日.Enabled = False Then
            ログ終了() 'ここでは終了する
            Exit Sub
        End If

        'ＤＢ接続
        Try
            ' The connection type letter follows the configured database kind: "S" for SQL Server
            ' and "J" for any other kind.
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                接続AdoDB("S")
            Else
                接続AdoDB("J")
            End If
            mobjAdoDB.MyConnection.Open()
            blnRet = True

        Catch ex1 As Exception
            strErrMsg = "ＤＢ接続でエラーが発生しました。"
            ex = ex1

        End Try

        'ホスト連携管理のオブジェクト生成
        If blnRet = True Then

            ' The manager shares the open connection and is told whether this run handles change
            ' data before its 初期設定 runs.
            mobjホスト連携管理 = New Cホスト連携管理(mobjAdoDB)
            With mobjホスト連携管理

                '異動　フラグのセット
                .Is異動データ処理 = (mint新規異動区分 = 新規異動区分enum.異動)

                blnRet = .初期設定()
                If Not blnRet Then
                    strErrMsg = .エラー内容
                End If

            End With

        End If

        '＊＊＊　項目設定管理のオブジェクト生成　＊＊＊
        If blnRet = True Then

            ' The default item code comes from mstrデフォルト設定項目, with the fixed value "1"; the
            ' external-character string is taken from the host-link manager created just above.
            mobj項目設定管理 = New Cホスト項目設定管理(mobjAdoDB)
            With mobj項目設定管理

                blnRet = .初期設定()
                If Not blnRet Then
                    strErrMsg = .エラー内容
                    ex = .発生例外
                End If

                .デフォルト項目コード = mstrデフォルト設定項目
                .デフォルト項目設定値 = "1"

                '異動　フラグのセット
                .Is異動データ処理 = (mint新規異動区分 = 新規異動区分enum.異動)

                '外字文字変換用　作成
                .外字文字列 = mobjホスト連携管理.外字文字列データ取得()

            End With

        End If

        '■□■　マスタ存在チェック　■□■
        If blnRet = True Then

            ' Each failed master check appends its own paragraph to strMsgBox and disables the
            ' matching option; the collected notice is shown later, and only in manual mode.
            With mobj項目設定管理

                If Not .Isシステム稼動自治体名有効 Then

                    strMsgBox = strMsgBox & "基本設定の「都道府県名」と「市区町村名」が設定されていないため、" & vbNewLine
                    strMsgBox = strMsgBox & "全般Ｏｐの「" & Me.chk自治体削除.Text & "」は無効です。" & vbNewLine & vbNewLine

                    Me.chk自治体削除.Enabled = False

                End If

                If Not .Isシステム稼動市区町村名有効 Then

                    strMsgBox = strMsgBox & "基本設定の「市区町村名」が設定されていないため、" & vbNewLine
                    strMsgBox = strMsgBox & "全般Ｏｐの「" & Me.chk市区町村名削除.Text & "」は無効です。" & vbNewLine & vbNewLine

                    Me.chk市区町村名削除.Enabled = False

                End If

                If Not .Is自治体情報マスタ有効 Then

                    strMsgBox = strMsgBox & "KEN_Add2テーブルにデータが登録されていないため、" & vbNewLine
                    strMsgBox = strMsgBox & "全般Ｏｐの「" & Me.chk異動住所.Text & "」は無効です。" & vbNewLine & vbNewLine


                    Me.chk異動住所.Enabled = False

                End If

            End With

        End If


        'バッチパターン設定データの取得
        If blnRet = True Then

            ' The combo stays disabled while the patterns load.
            Me.cmbバッチパターン名.Enabled = False
            blnRet = Me.バッチパターン設定データ取得(strErrMsg)

            If blnRet = True Then
                With Me.cmbバッチパターン名
                    ' Resetting to -1 first makes the following assignment a real index change.
                    ' With two or more items the second one (index 1) is picked; otherwise index 0
                    ' is picked.
                    .SelectedIndex = -1
                    .Enabled = True
                    If .Items.Count >= 2 Then
                        .SelectedIndex = 1
                    Else
                        .SelectedIndex = 0
                    End If
                End With
            End If
        End If


        Me.mblnレイアウトコンボ設定中 = True
        If blnRet = True Then

            '取込設定データの取得
            blnRet = Me.取込設定データ取得(strErrMsg)

        End If

        'タブコントローラーのサイズ設定
        If blnRet = True Then

            ' Widens each tab header to 173 pixels and keeps the current header height.
            Me.TabControl1.ItemSize = New System.Drawing.Size(173, Me.TabControl1.ItemSize.Height)

            blnRet = Me.異動データ自動取込設定データ取得(strErrMsg)
            '取得結果件数０件の場合はエラー
            If blnRet = True AndAlso mint手動自動区分 = 手動自動区分enum.自動 AndAlso Me.mobj異動データ自動取込設定.データ件数 = 0 Then
                blnRet = False
                strErrMsg = "異動データ自動取込設定データが登録されていません。"
            End If

        End If

        If blnRet = True Then
            '一覧入力可に

            Me.dgv取込項目.ReadOnly = False

            ' The election code is the selected value, and the date is parsed from the first 13
            ' characters of the display text, the width that 執行日コンボ表示データ編集 is expected to produce.
            If Me.cmb執行日.Enabled = True Then
                '★　名簿区分の取得（ = コンボ選択項目の値）
                mint名簿区分 = CInt(Me.cmb執行日.SelectedValue)

                '選挙情報設定
                mobj項目設定管理.選挙情報取得(AppGlobal.Format.ParseDate(Microsoft.VisualBasic.Left(Me.cmb執行日.Text, 13)), mint名簿区分)

                Me.cmd設定更新.Enabled = True
                Me.cmd実行.Enabled = True
                Me.cmd試食.Enabled = True
                Me.cmdバッチパターン更新.Enabled = True
                Me.cmdバッチパターン削除.Enabled = True

                Me.cmd自動_設定更新.Enabled = True
                Me.cmd自動_取込開始.Enabled = True

            End If

        End If

        If blnRet = True Then

            'レイアウトコンボ設定
            Me.cmbレイアウト設定.SelectedIndex = -1

            Me.mblnレイアウトコンボ設定中 = False

            ' Manual mode selects the newest layout and then shows any master-check notice.
            ' Automatic mode selects the layout named by the first auto-import setting row.
            If Not Me.mint手動自動区分 = 手動自動区分enum.自動 Then
                '最新レイアウト 選択

                Me.最新レイアウト選択()

                If Not strMsgBox = "" Then
                    Me.ShowInformationBox(Me, strMsgBox)
                End If
            Else
                Me.cmbレイアウト設定.SelectedValue = Me.mobj異動データ自動取込設定.データ(0).使用レイアウト番号
                Me.mblnレイアウトコンボ設定中 = False
            End If

            ' An empty item grid after the layout is chosen counts as a failure, even when
            ' strErrMsg is still empty.
            If Me.dgv取込項目.RowCount = 0 Then
                blnRet = False
            End If

        End If

        If blnRet = True Then
            '共通事項
            If Me.TabControl1.Controls.Count >= 5 Then
                Call Me.異動データ自動取込設定データ表示()
            End If

            'ステータスバーの表示

            Me.処理状態設定(Cホスト連携_異動データ自動取込設定.取込処理状態.操作待ち)

        Else
            ' On failure the log is ended here, and the main tab and the settings-delete button
            ' are disabled, so the user can only close the form.
            Me.Error表示(strErrMsg, ex, "")
            Me.ログ終了()
            Me.tabMain.Enabled = False
            Me.cmd設定削除.Enabled = False

        End If

    End Sub
#End Region
#Region " 起動時の黒板表示 "
    ''' <summary>
    ''' For change data in manual mode the board keeps its designer text. Only automatic change mode
    ''' and new-roll mode replace it, and new-roll mode also recolours the board.
    ''' </summary>
    Private Sub 黒板表示(ByVal enm新規異動区分 As 新規異動区分enum)
        '----------------------------------------------------------------------------------
        '黒板表示

        '----------------------------------------------------------------------------------
        Select Case enm新規異動区分

            Case 新規異動区分enum.異動
                If mint手動自動区分 = 手動自動区分enum.自動 Then
                    With Me.lbl黒板
                        .Text = "◎自動◎◎異動◎◎更新◎"
                    End With
                End If

            Case 新規異動区分enum.新規
                With Me.lbl黒板
                    .Text = "◎名簿◎◎取込◎"
                    .ForeColor = Color.White
                    .BackColor = Color.Green
                End With
                With Me.pnl黒板
                    .BackColor = Color.Orange
                End With

        End Select

    End Sub

#End Region
#Region " 画面初期設定 "
    Private Sub 画面初期設定()

        '執行日コンボの設定
        Me.執行日コンボ設定(Me.cmb執行日)

        '名簿登録日
        Me.txt名簿登録日.Text = ""
        ' The registration date is filled only when the box is enabled and the server date was
        ' read; 当日日付取得 returns the default Date #12:00:00 AM# when it fails.
        If Me.txt名簿登録日.Enabled Then
            Dim dtmNow As Date
            dtmNow = Me.当日日付取得()
            If Not dtmNow = #12:00:00 AM# Then
                Me.txt名簿登録日.Text = AppGlobal.Format.ToJP(dtmNow)
            End If
        End If

        '文字数
        Me.txt文字数.Text = ""

        'ファイル取込開始行
        Me.txt取り込み開始行.Text = "1"

        '取込行数
        Me.txt取り込み行数.Text = ""

        '読込行番号
        Me.lbl読み込み行番号.Text = ""
        '正常件数
        Me.lbl正常件数.Text = ""
        '特殊エラー件数
        Me.lbl論理エラー件数.Text = ""
        '登録エラー件数
        Me.lbl登録エラー件数.Text = ""

        '開始時刻
        Me.lbl開始時刻.Text = ""
        '終了時刻
        Me.lbl終了時刻.Text = ""


        ' With the default arguments the grid is emptied and no blank rows are added.
        Me.一覧クリア(Me.dgv取込項目)

    End Sub
    ''' <summary>
    ''' With SQL Server the date comes from the server clock through a one-row query. With any other
    ''' database kind the local clock is returned at once. A failed query is reported and the
    ''' default Date is returned.
    ''' </summary>
    Private Function 当日日付取得() As Date
        '----------------------------------------------------------------------------------
        '当日日付取得

        ' Ｏｒａｃｌｅではタイムゾーンがセットできないので、最初の接続時にシステムのタイムゾーンを、
        ' プレファレンスのタイムゾーンと合わせている
        ' システムのタイムゾーンを直接知るすべはない
        '----------------------------------------------------------------------------------
        Dim dtmNow As Date
        Dim dtb As DataTable
        Dim strSQL As String
        Dim ex As Exception

        dtmNow = #12:00:00 AM#

        If AppGlobal.DB.Kind <> DatabaseKind.SqlServer Then

            Return DateTime.Now

        End If

        '日付取得 ＳＱＬ
        '-----------------------------------------------------------------------
        dtb = Nothing
        ex = Nothing
        strSQL = ""
        '-----------------------------------------------------------------------
        strSQL = "SELECT TOP 1 " & AppGlobal.DB.GetServerNowSql & " AS DateNow FROM TORMEDEX;"

        Try
            dtb = AppGlobal.DB.GetDataTable(strSQL)
            If dtb.Rows.Count > 0 Then
                dtmNow = GetDate(dtb.Rows(0).Item("DateNow"))
            End If

        Catch ex1 As Exception
            ex = ex1
        Finally

            ' The table is disposed in Finally, so it is released whether or not the query throws.
            If Not dtb Is Nothing Then
                dtb.Dispose()
                dtb = Nothing
            End If

        End Try

        If Not ex Is Nothing Then
            Me.Error表示("サーバー日付の取得中にエラーが発生しました。", ex, strSQL)

        End If

        Return dtmNow

    End Function
    ''' <summary>
    ''' Adds one combo item per registered election, using the display text and its ListCode, and
    ''' records each code and name pair through 名簿区分情報保存. The last item is then selected.
    ''' </summary>
    Private Sub 執行日コンボ設定(ByRef cboObj As ControlBasisCombobox)
        '----------------------------------------------------------------------------------
        ' 執行日コンボ設定

        '----------------------------------------------------------------------------------

        '執行日の設定　（コード＝選挙種別 [実日付は先頭からの13文字]）

        Dim objItem As Cコンボアイテム
        Dim eldatArr() As ElectionData
        Dim datTmp As Date
        Dim eldat As ElectionData
        Dim strItem As String

        objItem = New Cコンボアイテム
        eldatArr = AppGlobal.Election.GetElectionDataArray

        For Each eldat In eldatArr

            datTmp = eldat.ExecuteDay
            strItem = 執行日コンボ表示データ編集(datTmp, eldat.ListName)

            objItem.アイテム追加(strItem, eldat.ListCode, False)
            Me.名簿区分情報保存(eldat.ListCode.ToString("d"), eldat.ListName)

        Next

        With cboObj
            .DataSource = Nothing
            .Items.Clear()
            ' With no elections the combo stays empty, its Enabled state is left unchanged, and an
            ' error is shown.
            If eldatArr.Length <= 0 Then
                Me.Error表示("選挙が登録されていません。", Nothing, "")
            Else
                objItem.コンボ設定(cboObj)
                .SelectedIndex = -1
                If .Items.Count >= 1 Then
                    ' For example, four elections give indices 0 to 3, so index 3 is selected.
                    .SelectedIndex = .Items.Count - 1
                End If

                cboObj.Enabled = True

            End If
        End With

    End Sub
    ''' <summary>
    ''' Removes every row and resets the row background colour, then optionally adds int一覧行数 blank
    ''' rows with cells 6 to 8 cleared. Any positive row count therefore needs a grid with at least
    ''' nine columns.
    ''' </summary>
    Protected Sub 一覧クリア(ByRef obj一覧 As DataGridView, Optional ByVal int一覧行数 As Integer = 0, Optional ByVal int１行の高さ As Integer = -1)
        '----------------------------------------------------------------------------------
        ' 一覧クリア

        '----------------------------------------------------------------------------------
        Dim i As Integer

        With obj一覧

            '背景色のクリア
            .RowsDefaultCellStyle.BackColor = 正常背景色

            '全ての行を削除する
            .Rows.Clear()

            If int一覧行数 > 0 Then

                '行の追加
                .Rows.Add(int一覧行数)

            End If

            'データのクリア
            For i = 0 To int一覧行数 - 1

                .Rows(i).Cells(6).Value = ""        'マスキング
                .Rows(i).Cells(7).Value = ""        '論理エラー
                .Rows(i).Cells(8).Value = ""        '登録エラー

            Next

            .RowHeadersDefaultCellStyle.Font = .Font

        End With

    End Sub
    ''' <summary>
    ''' In new-roll mode the delete-registered-data box is always unchecked, and it is locked when
    ''' bln設定変更可 is True and enabled when it is False. In change mode the box and its label are
    ''' hidden.
    ''' </summary>
    Private Sub 画面状態設定(ByVal bln設定変更可 As Boolean)

        With chk登録済みデータ削除

            If Me.mint新規異動区分 = 新規異動区分enum.新規 Then

                If bln設定変更可 = True Then

                    '新規
                    .Checked = False
                    .Enabled = False

                Else
                    .Checked = False
                    .Enabled = True

                End If
            Else
                .Visible = False
                .Checked = False

                Me.lbl登録済みデータ削除.Visible = False
            End If

        End With

    End Sub
#End Region
#Region " 取込設定データ読込み "
    ''' <summary>
    ''' Returns False with a message that includes the manager's error detail when the settings
    ''' search fails. On success it fills the layout combo and ignores the count that レイアウトコンボ設定
    ''' returns.
    ''' </summary>
    Private Function 取込設定データ取得(ByRef strメッセージ As String) As Boolean
        '--------------------------------------------------------------------------------
        '取込設定データ取得

        '--------------------------------------------------------------------------------
        Dim blnRet As Boolean
        Dim intRet2 As Integer

        blnRet = False
        With mobjホスト連携管理

            ' An empty search key is passed to the settings search.
            blnRet = .ホスト取込設定検索("")
            If Not blnRet Then
                strメッセージ = "ホスト取込設定情報の取得でエラーが発生しました。"                '「データ取込Basis」
                strメッセージ = メッセージ編集(strメッセージ, .エラー内容)

            Else
                blnRet = True

                '該当データあり
                intRet2 = レイアウトコンボ設定()

            End If

        End With

        Return blnRet

    End Function

#End Region

#Region " 一覧コントロール設定 "

#End Region
End Class
