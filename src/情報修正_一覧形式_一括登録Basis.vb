' Lists electors of the chosen election date and list kind whose movement records match the ticked
' reasons, lets the user tick rows, and then inserts or removes a type-1 movement record with the
' current code (mstr処理対象異動事由コード) plus a matching row in 一括登録４抹情報. The 判定開始 and 読込 buttons build a
' query with 処理対象取得SQLNew, run it through 対象者取得 and render it with 該当者一覧表示. The 登録 and 解除 buttons
' copy ticked rows into mobj処理対象 through 一覧選択者情報取得 and pass them to 更新メイン, which rechecks, writes,
' and then commits or rolls back every row together. Ctrl+Alt switches between normal mode (code
' "33") and 誤載 mode (code "31") through SetExecutionButton. The list is cleared whenever the mode,
' the election or the parsed target date changes, so ticked rows are written with the date and
' code they were read under. Dates travel as yyyyMMdd integers, with Integer.MinValue standing for
' Date.MinValue.
Option Compare Text

Imports System.Data.Common

Public Class 情報修正_一覧形式_一括登録Basis

#Region "□□□ 画面共通部 □□□"

#Region "■■■クラス変数■■■"

    ''' <summary>
    ''' Movement code that every type-1 insert, delete and existence check uses. SetExecutionButton
    ''' assigns "31" in 誤載 mode and "33" otherwise. The text is concatenated unquoted into SQL, so
    ''' it must stay a bare numeric literal.
    ''' </summary>
    Protected mstr処理対象異動事由コード As String = Nothing
    ''' <summary>
    ''' Month count for every Ｎヵ月後 call: the erasure date in 抹消異動日取得, the default target date in
    ''' 抹消対象異動日最大, and the limit check after the calendar dialog.
    ''' </summary>
    Protected mint抹消基準月数 As Integer = 4
    ''' <summary>
    ''' Target date of the list currently on screen. 該当者一覧表示 sets it,
    ''' BlottingOutDayTextboxDate_TextChanged compares against it, and 一覧選択者情報取得 and cmd４抹登録_Click
    ''' pass it on, so registration uses the date the list was read with rather than whatever the
    ''' text box now holds.
    ''' </summary>
    Private mdat対象日 As Date = CDate(Nothing)
    ''' <summary>
    ''' Set only by cmd４抹登録_Click when it parses the processing-date box. 選挙人異動情登録SQL reads it when
    ''' writing 異動処理日.
    ''' </summary>
    Private mdat異動処理日 As Date = CDate(Nothing)
    ''' <summary>
    ''' Read only by ExecutionButton_Click, where it picks the message wording and whether 件数取得 and
    ''' 更新メイン take the register path or the release path.
    ''' </summary>
    Private mbln更新処理 As Boolean = True
    ''' <summary>
    ''' Mode flag. True selects the 誤載 queries, hides the date-related columns and disables the date
    ''' and registration panels.
    ''' </summary>
    Private mbln誤載解除 As Boolean = False
    ''' <summary>
    ''' Set on the first Ctrl+Alt KeyDown and cleared on any KeyUp, so auto-repeat while the keys
    ''' are held toggles the mode only once.
    ''' </summary>
    Private mblnKey押下中 As Boolean = False
    ''' <summary>
    ''' Snapshot of the ticked rows, filled just before each 更新メイン call. 登録状況確認 receives elements
    ''' ByRef and may overwrite int異動日 and strエラー内容 in place.
    ''' </summary>
    Private mobj処理対象() As st処理対象

    ''' <summary>
    ''' Filled once by getMasterData. Every query builder passes it to SearchVoterRefineWardSql with
    ''' alias "s" to narrow the elector rows.
    ''' </summary>
    Private mMstConstituency As Constituency

    ''' <summary>
    ''' These four names are the column aliases that 処理対象取得SQLNew substitutes for its @ placeholders
    ''' and that 該当者一覧表示 reads back, so changing one keeps the SQL and the reader in step.
    ''' </summary>
    Private Const mstr抽出項目名_異動事由短縮名 As String = "異動事由短縮名"
    Private Const mstr抽出項目名_異動事由コード_転出等 As String = "異動事由コード_転出等"
    Private Const mstr抽出項目名_異動日_転出等 As String = "異動日_転出等"
    Private Const mstr抽出項目名_異動日_一括登録 As String = "異動日_一括登録"

#End Region

#Region "■■■画面遷移等の設定部■■■"

    ''' <summary>
    ''' Any key pressed while both Ctrl and Alt are down toggles the mode, including Alt itself
    ''' pressed while Ctrl is held.
    ''' </summary>
    Private Sub 情報修正_一覧形式_一括登録Basis_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        '画面でのキーイベント制御
        '　CTRL+Altキー + x キー制御は該当項目のみに行う

        If e.Control And e.Alt Then

            If mblnKey押下中 Then Exit Sub

            mblnKey押下中 = True

            '誤載解除を切り替える
            mbln誤載解除 = Not mbln誤載解除
            ' blnDismiss carries the toggled value, and SetExecutionButton writes it back to
            ' mbln誤載解除, so the flag and the screen stay in agreement. The call also empties the
            ' list.
            Me.SetExecutionButton(False, mbln誤載解除)

        End If

    End Sub

    ''' <summary>
    ''' Releasing any key re-arms the Ctrl+Alt toggle.
    ''' </summary>
    Private Sub 情報修正_一覧形式_一括登録Basis_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        mblnKey押下中 = False

    End Sub

    ''' <summary>
    ''' Applies one mode to everything that depends on it: the movement code, header and button
    ''' captions, colours, panel and column visibility. It clears the list first, because rows read
    ''' under the other code would be written or deleted with the wrong code.
    ''' </summary>
    Private Sub SetExecutionButton(ByVal blnExecute As Boolean, _
                                   Optional ByVal blnDismiss As Boolean = False)

        Dim str名称 As String = ""
        Dim Color文字色 As Color = Nothing

        If blnDismiss Then
            '誤載解除モードへ設定
            mbln誤載解除 = True

            str名称 = "誤載"
            Color文字色 = Color.Red
            ' In 誤載 mode every type-1 insert, delete and lookup uses "31". 異動無効条件 excludes
            ' electors with a type-1 "31" record in both modes.
            mstr処理対象異動事由コード = "31"
            Me.lblH抹消者数.Text = "誤載者数"
        Else
            '正常モードへ設定
            mbln誤載解除 = False

            str名称 = "４抹"
            Color文字色 = Color.White
            mstr処理対象異動事由コード = "33"
            Me.lblH抹消者数.Text = "抹消者数"
        End If

        ' 誤載 mode only reads and releases records, so the date entry, the update panel and the
        ' registration panel are locked.
        Me.pnl日付.Enabled = Not mbln誤載解除
        Me.SystemUpdateCustomPanel.Enabled = Not mbln誤載解除
        Me.pnl登録.Enabled = Not mbln誤載解除

        '該当者情報のクリア
        Me.該当者一覧クリア()

        ' In 誤載 mode the query returns NULL for the transfer date and the reason short name, so
        ' those columns are hidden rather than left blank.
        With Me.dgv対象者
            '抹消日
            .Columns(col.抹消日).HeaderText = str名称 & "日"

            '異動日
            .Columns(col.異動日).Visible = Not mbln誤載解除
            '異動区分
            .Columns(col.異動区分).Visible = Not mbln誤載解除
        End With

        '処理ボタン名称設定
        Me.cmd４抹読込.Text = "    " & str名称 & "読込"
        ' Leading spaces leave room for the button image. Both buttons get the mode name, for
        ' example "４抹読込" in normal mode.
        Me.cmd４抹解除.Text = "    " & str名称 & "解除"

        Me.cmd４抹読込.ForeColor = Color文字色
        Me.cmd４抹解除.ForeColor = Color文字色

        '誤載モードボタン設定
        Me.cmd抹消者一覧.Visible = Not mbln誤載解除
        Me.lbl抹消者一覧.Visible = Not mbln誤載解除
        Me.lbl４抹読込.Visible = Not mbln誤載解除
        Me.lbl４抹解除.Visible = Not mbln誤載解除

        ' 画面初期化 places these labels exactly over their normal-mode counterparts, so toggling
        ' visibility swaps them in place.
        Me.lbl誤載読込.Visible = mbln誤載解除
        Me.lbl誤載解除.Visible = mbln誤載解除

    End Sub

    ''' <summary>
    ''' Order matters: the error box is initialised before anything can report an error, master data
    ''' is loaded before 画面初期化 selects an election (which may trigger queries), and the processing
    ''' date copies today's text once that text is set.
    ''' </summary>
    Private Sub 情報修正_一覧形式_一括登録Basis_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dat最大異動日 As Date
        Dim str部 As String
        Dim blnret As Boolean = False

        'メッセージ表示ウィンドウの初期化
        InitializeErrorBox(Me, AppGlobal.System)

        '本日の日付
        Me.TodayDateTextboxDate.Text = AppGlobal.Format.ToJP(DateTime.Now, "gy年M月d日")

        '抹消の対象日付
        dat最大異動日 = Me.抹消対象異動日最大(Date.Now)
        '完全月日指定あり　又は　施行規則第10条の２第１項に該当する場合
        If AppGlobal.System.ForMnthErsn = True Then
            ' When ForMnthErsn is on, 抹消異動日取得 adds a day less at the end, so the default here is
            ' pulled back by one day to match.
            dat最大異動日 = dat最大異動日.AddDays(-1)
        End If
        ' Shown in the Japanese-era pattern "gy年M月d日". Later parsing goes through
        ' AppGlobal.Format.TryParseDate.
        Me.BlottingOutDayTextboxDate.Text = AppGlobal.Format.ToJP(dat最大異動日, "gy年M月d日")

        '県内転出、県外転出の文字を設定する
        str部 = AppGlobal.System.PrefectureName.Trim
        ' Only the last character of the prefecture name goes into the two checkbox captions. With
        ' an empty name the designer captions are left unchanged.
        If str部.Length <> 0 Then
            str部 = Strings.Right(str部, 1)
            Me.PrefectureTransferCheckBox.Text = str部 & "内転出"
            Me.TransferOutsidePrefectureCheckBox.Text = str部 & "外転出"
        End If

        '名簿の情報の取得
        blnret = Me.getMasterData()

        '異動処理日
        Me.IdouSyoriDateTextboxDate.Text = Me.TodayDateTextboxDate.Text

        '画面の初期化
        画面初期化()
    End Sub

    ''' <summary>画面の初期化</summary>
    Private Sub 画面初期化()
        ' Returned by 執行日コンボ設定. Isエラー defaults to False, so only an explicit failure disables the
        ' combo.
        Dim udtエラー情報 As stエラー情報 = Nothing

        ' Stacks the 誤載 labels on the normal labels so SetExecutionButton only has to flip
        ' visibility.
        Me.lbl誤載読込.Location = Me.lbl４抹読込.Location
        Me.lbl誤載解除.Location = Me.lbl４抹解除.Location

        '執行日コンボの設定
        Me.cmb執行日.Items.Clear()
        ' Builds the election list from the database. On success the combo is left disabled, so
        ' the Else branch below is the only path that re-enables it.
        udtエラー情報 = Me.執行日コンボ設定()

        If udtエラー情報.Isエラー Then
            MyBase.ShowErrorBox(AppGlobal.User, udtエラー情報.strメッセージ, udtエラー情報.objEx, udtエラー情報.strSql)
        End If
        If Not udtエラー情報.Isエラー Then
            With Me.cmb執行日
                ' Going through -1 before 0 guarantees SelectedIndexChanged fires even when index
                ' 0 was already selected, so the list-clearing handler always runs.
                .SelectedIndex = -1
                .Enabled = True
                .SelectedIndex = 0
            End With
        Else
            Me.cmb執行日.Enabled = False
        End If

        '該当者リストのクリア
        Me.該当者一覧クリア()
    End Sub

#End Region

#End Region

#Region "□□□ 異動作成・取消 画面対応 □□□"
#Region "■■■更新処理部■■■"

    ''' <summary>
    ''' Validates the target date and reasons, counts affected electors with 件数取得, asks for
    ''' confirmation and runs 更新メイン on mobj処理対象 as last collected by 一覧選択者情報取得. Whatever the
    ''' outcome, it returns the screen to normal mode.
    ''' </summary>
    Private Sub ExecutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim blnret As Boolean = False
        Dim dat指定抹消対象日 As Date
        ' IIf returns Object, so ToString is needed to get the label text.
        Dim str目的 As String = IIf(mbln更新処理, "【更新】", "【解除】").ToString
        Dim str部 As String = ""
        Dim strtmp As String = ""
        Dim int件数 As Integer

        '入力チェック

        '抹消の対象日付入力チェック
        str部 = Me.BlottingOutDayTextboxDate.Text.Trim
        If str部.Length = 0 Then
            strtmp = "抹消の対象日付を入力してください。"
        Else
            ' On a parse failure the date stays at its default value, but the message below stops
            ' processing, so that value is never used.
            If Not AppGlobal.Format.TryParseDate(str部, dat指定抹消対象日) Then
                strtmp = "抹消の対象日付に日付として使用できない値が入力されています。"
                Me.BlottingOutDayTextboxDate.Select()
            End If
        End If

        '事由のチェック
        If Not mbln誤載解除 AndAlso _
           Not Me.PrefectureTransferCheckBox.Checked AndAlso Not Me.TransferOutsidePrefectureCheckBox.Checked AndAlso _
           Not Me.ForeignCountriesTransferCheckBox.Checked AndAlso Not Me.OfficialPowerDeletionCheckBox.Checked Then
            If strtmp.Length > 0 Then strtmp &= vbNewLine
            strtmp &= "ひとつ以上の事由を指定してください。"
        End If

        If strtmp <> "" Then
            MyBase.ShowInformationBox(Me, strtmp)
        Else
            '該当件数
            int件数 = Me.件数取得(dat指定抹消対象日, mbln更新処理)

            '失敗していない場合
            If int件数 >= 0 Then
                If int件数 = 0 Then
                    '該当者がいない場合
                    MyBase.ShowInformationBox(Me, str目的 & "対象者はおりません。")
                Else
                    ' StrConv with VbStrConv.Wide turns the digits into full-width characters, so
                    ' 12 is shown as "１２".
                    strtmp = StrConv(int件数.ToString, VbStrConv.Wide) & "件 が" & str目的 & "対象となります。" & vbNewLine & "宜しいですか？"
                    If Not MyBase.ShowQuestionBox(Me, strtmp, True) Then
                        MyBase.ShowInformationBox(Me, "処理を中止します。")
                    Else
                        'データベースを更新する
                        blnret = Me.更新メイン(dat指定抹消対象日, mbln更新処理)
                        If blnret Then
                            MyBase.ShowInformationBox(Me, "正常に" & str目的 & "されました。")
                        End If
                    End If
                End If
            End If
        End If

        ' Passing no dismiss argument forces normal mode, which also clears the list, even after a
        ' failed or cancelled run.
        Me.SetExecutionButton(True)

    End Sub

#Region "■■■共通処理■■■"
    ''' <summary>
    ''' Builds "SELECT COUNT(*) ... FROM 選挙人台帳 AS s WHERE" followed by the reason/date existence
    ''' test (normal mode only), then either the not-yet-registered test or the registered test,
    ''' then the ward restriction. It returns -1 when the query fails.
    ''' </summary>
    Private Function 件数取得(ByVal dat対象日付 As Date, _
                                       ByVal bln更新 As Boolean) As Integer
        Dim str抽出SQL As String = ""
        ' Default "-1" survives only if the query throws, so CInt at the end yields -1 as the
        ' failure signal.
        Dim str件数 As String = "-1"
        Dim blnret As Boolean = False
        Dim tblResult As DataTable = Nothing
        Dim excReturn As MessageDialogErrorException = Nothing

        '該当件数を取得する
        str抽出SQL = "SELECT COUNT(*) AS 件数"
        str抽出SQL &= " FROM 選挙人台帳 AS s"
        str抽出SQL &= " WHERE"

        ' The trailing " AND " joins this test to the register or release condition that always
        ' follows.
        If Not Me.mbln誤載解除 Then
            str抽出SQL &= Me.処理対象異動条件(dat対象日付)
            str抽出SQL &= " AND "
        End If

        If bln更新 Then
            str抽出SQL &= Me.異動無効条件
        Else
            str抽出SQL &= Me.解除有効条件
        End If

        ' Appended after all other conditions, so the text built above must already form a
        ' complete WHERE clause.
        str抽出SQL = SearchVoterRefineWardSql(str抽出SQL, mMstConstituency, "s")

        Try

            tblResult = AppGlobal.DB.GetDataTable(str抽出SQL)

            If tblResult.Rows.Count > 0 Then
                str件数 = Me.GetString(tblResult.Rows(0).Item("件数"))
            End If

        Catch exc As MessageDialogErrorException
            excReturn = exc
        Catch ex As Exception
            excReturn = New ExceptionDbSelect(ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the table is disposed before any error box
            ' appears.
            If Not tblResult Is Nothing Then
                tblResult.Dispose()
                tblResult = Nothing
            End If
        End Try

        If Not excReturn Is Nothing Then
            '該当件数データの取得中にエラーが発生しました。'
            MyBase.ShowErrorBox(AppGlobal.User, "該当件数データの取得中にエラーが発生しました。", excReturn, str抽出SQL)
        End If

        Return CInt(str件数)

    End Function

    ''' <summary>
    ''' Alternative selector returning only the keys, plus, when bln異動日転出後4ヶ月 is set, the earliest
    ''' matching transfer date per elector. The LEFT JOIN keeps electors without a matching row, and
    ''' GROUP BY is appended after the ward restriction so it ends up last in the statement.
    ''' </summary>
    Private Function 処理対象取得SQL(ByVal dat対象日付 As Date, _
                                     ByVal bln更新 As Boolean, _
                                     ByVal bln異動日転出後4ヶ月 As Boolean) As String
        Dim str抽出SQL As String = ""
        Dim str後処理 As String = ""
        Dim str転出等異動事由コード As String = ""

        str抽出SQL = "SELECT s.個人番号,s.名簿区分,s.執行日"

        If bln異動日転出後4ヶ月 Then
            str抽出SQL &= ",MIN(i.異動日) AS 異動日"
        End If

        str抽出SQL &= " FROM 選挙人台帳 AS s"

        str転出等異動事由コード = Me.対象異動事由コード取得

        If bln異動日転出後4ヶ月 Then
            str抽出SQL &= " LEFT JOIN 選挙人異動情報 AS i"
            str抽出SQL &= " ON i.個人番号 = s.個人番号"
            str抽出SQL &= " AND i.名簿区分 = s.名簿区分"
            str抽出SQL &= " AND i.執行日 = s.執行日"
            str抽出SQL &= " AND i.異動事由種別 = 0"
            str抽出SQL &= " AND i.異動事由コード IN (" & str転出等異動事由コード & ")"
            ' Dates are stored as yyyyMMdd integers. BETWEEN Integer.MinValue and the target's
            ' eight-digit value means "on or before the target date".
            str抽出SQL &= " AND i.異動日 BETWEEN "
            str抽出SQL &= Integer.MinValue.ToString
            str抽出SQL &= " AND "
            str抽出SQL &= AppGlobal.Format.ToGG(dat対象日付, "yyyyMMdd")

            str後処理 = " GROUP BY s.個人番号,s.名簿区分,s.執行日"
        End If

        str抽出SQL &= " WHERE"

        If Not Me.mbln誤載解除 Then
            str抽出SQL &= Me.処理対象異動条件(dat対象日付)
            str抽出SQL &= " AND "
        End If

        If bln更新 Then
            str抽出SQL &= Me.異動無効条件
        Else
            str抽出SQL &= Me.解除有効条件
        End If

        str抽出SQL = SearchVoterRefineWardSql(str抽出SQL, mMstConstituency, "s")

        str抽出SQL &= str後処理

        Return str抽出SQL
    End Function

    '   転出の対象の異動事由を取得
    Private Function 処理対象取得SQLNew(ByVal dat対象日付 As Date, _
                                        ByVal bln誤載解除 As Boolean, _
                                        ByVal bln更新 As Boolean) As String
        '対象者を取得するＳＱＬを返す

        Dim str一覧用SQL As String = ""
        ' Builds the list query from three parts: the select list, a FROM built from "@(" plus one
        ' ")" per join, and a WHERE on the chosen election and list kind. Each join adds one "("
        ' to str括弧, and at the end "@(" is replaced by that many openers, giving nested
        ' parentheses such as "FROM (((s JOIN i) JOIN jt) JOIN jj)". Column aliases start as @
        ' names and are replaced by the class constants. Three shapes exist: 判定 (the earliest
        ' transfer-type record), 読込 (previously registered rows joined to 一括登録４抹情報), and 誤載
        ' (type-1 rows with the current code only).
        Dim str共通表示用SQL As String = ""
        Dim str条件SQL As String = ""
        Dim str後処理 As String = ""
        Dim str括弧 As String = ""

        str一覧用SQL = "SELECT s.個人番号, s.名簿区分, s.執行日"
        str一覧用SQL &= ", s.投票区コード, s.簿冊番号, s.頁番号, s.行番号"
        str一覧用SQL &= ", s.カナ氏名, s.漢字氏名, s.性別, s.生年月日, s.現住所１, s.現住所２, s.異動先住所１, s.異動先住所２"

        '基本Ｆｒｏｍ部
        str共通表示用SQL &= " FROM @(選挙人台帳 AS s"

        ' Both election keys come from the combo, and 一覧選択者情報取得 reads the same combo later, which
        ' is why a combo change clears the list.
        str条件SQL &= " WHERE s.執行日 = " & Me.GetSqlDayValue(Me.選択執行日)

        str条件SQL &= " AND s.名簿区分 = " & Me.GetSqlStringValue(Me.選択名簿区分)
        ' The ward restriction follows the two base conditions, and each branch below adds further
        ' " AND ..." terms after it.
        str条件SQL = SearchVoterRefineWardSql(str条件SQL, mMstConstituency, "s")

        '一覧表のソート条件
        str後処理 &= " ORDER BY s.投票区コード, s.簿冊番号, s.頁番号, s.行番号, s.個人番号"

        'Ｆｒｏｍ部の選択条件
        If bln誤載解除 = False Then
            '誤載解除でない場合
            str一覧用SQL &= ", jt.DataS AS @異動事由短縮名"

            ' 判定 shape: joins every type-0 movement record whose code is among the ticked reasons.
            ' No target-date filter is applied here. 該当者一覧表示 leaves later-dated electors unticked
            ' instead.
            If bln更新 Then
                Dim str転出等異動事由コード As String

                str転出等異動事由コード = Me.対象異動事由コード取得

                str一覧用SQL &= ", i.異動事由コード AS @異動事由コード_転出等"
                str一覧用SQL &= ", i.異動日 AS @異動日_転出等"
                str一覧用SQL &= ", NULL AS @異動日_一括登録"

                str共通表示用SQL &= " INNER JOIN 選挙人異動情報 AS i"
                str共通表示用SQL &= " ON i.個人番号 = s.個人番号"
                str共通表示用SQL &= " AND i.名簿区分 = s.名簿区分"
                str共通表示用SQL &= " AND i.執行日 = s.執行日"
                ' Closes the first join. The matching "(" is added to str括弧 on the next line, and
                ' the same pattern is repeated for each join.
                str共通表示用SQL &= ")"

                str括弧 &= "("
                ' CodeS = 'CHR00' picks one set of rows from the short-name table. The join is
                ' LEFT so electors still appear when no short name exists.
                str共通表示用SQL &= " LEFT JOIN (SELECT * FROM 異動事由短縮マスタ WHERE CodeS = 'CHR00') AS jt"
                str共通表示用SQL &= " ON i.異動事由コード = jt.CodeI"
                str共通表示用SQL &= ")"

                str括弧 &= "("
                str共通表示用SQL &= " LEFT JOIN 異動事由住基マスタ AS jj"
                str共通表示用SQL &= " ON i.異動事由コード = jj.CodeI"
                str共通表示用SQL &= ")"

                str括弧 &= "("

                ' Drops electors who already carry a blocking record, including a type-1 record
                ' with the current code, so someone registered once is not offered again.
                str条件SQL &= " AND " & Me.異動無効条件

                str条件SQL &= " AND i.異動事由種別 = 0"
                str条件SQL &= " AND i.異動事由コード IN (" & str転出等異動事由コード & ")"

                '   最古異動日条件
                str条件SQL &= " AND EXISTS (SELECT 1 FROM "
                ' Keeps only the movement row whose date equals that elector's earliest matching
                ' date. Several rows on the same earliest date all pass, and the display step
                ' merges them.
                str条件SQL &= Me.最古異動日sql(dat対象日付, str転出等異動事由コード)
                str条件SQL &= " AS saiko"
                str条件SQL &= " WHERE i.個人番号 = saiko.個人番号"
                str条件SQL &= " AND i.名簿区分 = saiko.名簿区分"
                str条件SQL &= " AND i.執行日 = saiko.執行日"
                str条件SQL &= " AND i.異動日 = saiko.異動日最古"

                str条件SQL &= ")"

                ' Appended to the ORDER BY, so rows sharing the same elector are further ordered
                ' by jj.CodeI.
                str後処理 &= " , jj.CodeI"


            Else

                ' 読込 shape: the original reason and transfer date come from the bookkeeping row
                ' written by 登録４抹情報SQL, and the registered erasure date comes from the type-1
                ' movement row.
                str一覧用SQL &= ", m.抹消対象異動事由コード AS @異動事由コード_転出等"
                str一覧用SQL &= ", m.抹消対象異動日 AS @異動日_転出等"
                str一覧用SQL &= ", i.異動日 AS @異動日_一括登録"

                '   一括登録４抹情報を結合
                str共通表示用SQL &= " INNER JOIN 一括登録４抹情報 AS m"
                str共通表示用SQL &= " ON m.個人番号 = s.個人番号"
                str共通表示用SQL &= " AND m.名簿区分 = s.名簿区分"
                str共通表示用SQL &= " AND m.執行日 = s.執行日"
                str共通表示用SQL &= ")"

                str括弧 &= "("
                str共通表示用SQL &= " LEFT JOIN (SELECT * FROM 異動事由短縮マスタ WHERE CodeS = 'CHR00') AS jt"
                str共通表示用SQL &= " ON m.抹消対象異動事由コード = jt.CodeI"
                str共通表示用SQL &= ")"

                str括弧 &= "("
                str共通表示用SQL &= " INNER JOIN 選挙人異動情報 AS i"
                str共通表示用SQL &= " ON i.個人番号 = s.個人番号"
                str共通表示用SQL &= " AND i.名簿区分 = s.名簿区分"
                str共通表示用SQL &= " AND i.執行日 = s.執行日"
                str共通表示用SQL &= ")"

                str括弧 &= "("
                ' Only bookkeeping rows stored for the same target date are read back, so 読込 must
                ' use the date that was used at registration.
                str条件SQL &= " AND m.指定抹消対象日 = "
                str条件SQL &= AppGlobal.Format.ToGG(dat対象日付, "yyyyMMdd")

                'Ｗｈｅｒｅ部の選択条件
                str条件SQL &= " AND i.異動事由種別 = 1"
                str条件SQL &= " AND i.異動事由コード = " & mstr処理対象異動事由コード

            End If

        Else
            '   誤記載コードの場合

            '   結果一覧項目
            str一覧用SQL &= ", NULL AS @異動事由短縮名"
            str一覧用SQL &= ", NULL AS @異動事由コード_転出等"
            str一覧用SQL &= ", NULL AS @異動日_転出等"
            str一覧用SQL &= ", i.異動日 AS @異動日_一括登録"

            str共通表示用SQL &= " INNER JOIN 選挙人異動情報 AS i"
            str共通表示用SQL &= " ON i.個人番号 = s.個人番号"
            str共通表示用SQL &= " AND i.名簿区分 = s.名簿区分"
            str共通表示用SQL &= " AND i.執行日 = s.執行日"
            str共通表示用SQL &= ")"

            str括弧 &= "("

            'Ｗｈｅｒｅ部の選択条件
            str条件SQL &= " AND i.異動事由種別 = 1"
            str条件SQL &= " AND i.異動事由コード = " & mstr処理対象異動事由コード

        End If

        '   Ｆｒｏｍ部のプレースホルダーの置換(Replaceメソッドを使用)
        str共通表示用SQL = str共通表示用SQL.Replace("@(", str括弧)

        '   結果一覧項目名のプレースホルダーの置換(Replaceメソッドを使用)
        str一覧用SQL = str一覧用SQL.Replace("@異動事由短縮名", mstr抽出項目名_異動事由短縮名)
        str一覧用SQL = str一覧用SQL.Replace("@異動事由コード_転出等", mstr抽出項目名_異動事由コード_転出等)
        str一覧用SQL = str一覧用SQL.Replace("@異動日_転出等", mstr抽出項目名_異動日_転出等)
        str一覧用SQL = str一覧用SQL.Replace("@異動日_一括登録", mstr抽出項目名_異動日_一括登録)

        ' Final order is select list, FROM, WHERE, then ORDER BY.
        Return str一覧用SQL & str共通表示用SQL & str条件SQL & str後処理

    End Function

    ''' <summary>
    ''' Returns a parenthesised derived table giving, per elector key, the earliest date among
    ''' type-0 records with the listed codes. It is ready to follow "FROM" inside the EXISTS in
    ''' 処理対象取得SQLNew. No date limit is applied, so the earliest record counts even if it is after
    ''' the target date.
    ''' </summary>
    Private Function 最古異動日sql(ByVal dat対象日付 As Date, _
                            ByVal str対象異動事由コード As String) As String

        Dim str最古異動日SQL As String = ""

        str最古異動日SQL &= " ("

        '   最古の選挙人異動情報を検索
        str最古異動日SQL &= " SELECT 個人番号, 名簿区分, 執行日, MIN(異動日) AS 異動日最古"
        str最古異動日SQL &= " FROM 選挙人異動情報"
        str最古異動日SQL &= " WHERE 異動事由種別 = 0"
        str最古異動日SQL &= " AND 異動事由コード IN (" & str対象異動事由コード & ")"
        str最古異動日SQL &= " GROUP BY 個人番号, 名簿区分, 執行日"

        str最古異動日SQL &= ")"

        Return str最古異動日SQL

    End Function
#End Region

#Region "■■■更新処理用■■■"
    ''' <summary>
    ''' Builds the INSERT for one erasure record: type 1, the current mode code, 異動修正区分 1, the
    ''' computed erasure date, and server-side update stamps. 更新メイン requires it to affect exactly
    ''' one row.
    ''' </summary>
    Private Function 選挙人異動情登録SQL(ByVal str個人番号 As String, _
                                         ByVal str名簿区分 As String, _
                                         ByVal dat執行日 As Date, _
                                         ByVal int異動日 As Integer) As String
        Dim str登録SQL As String = ""

        str登録SQL = "INSERT INTO 選挙人異動情報"
        str登録SQL &= "("
        str登録SQL &= " 個人番号"
        str登録SQL &= ",名簿区分"
        str登録SQL &= ",執行日"
        str登録SQL &= ",異動事由種別"
        str登録SQL &= ",異動事由コード"
        str登録SQL &= ",異動届出日"
        str登録SQL &= ",異動日"
        str登録SQL &= ",異動処理日"
        str登録SQL &= ",異動修正区分"
        str登録SQL &= ",UpdateTime"
        str登録SQL &= ",UpdateUser"
        str登録SQL &= ")"
        str登録SQL &= " VALUES "
        str登録SQL &= "("
        ' 個人番号 is inserted as a bare numeric literal, while 名簿区分 and 執行日 go through the quoting
        ' helpers.
        str登録SQL &= str個人番号
        str登録SQL &= "," & Me.GetSqlStringValue(str名簿区分)
        str登録SQL &= "," & Me.GetSqlDayValue(dat執行日)
        str登録SQL &= ",1"
        str登録SQL &= "," & Me.mstr処理対象異動事由コード
        ' Integer.MinValue is this class's integer form of Date.MinValue (see DateToInteger).
        str登録SQL &= "," & Integer.MinValue.ToString
        str登録SQL &= "," & int異動日.ToString
        str登録SQL &= "," & 異動処理日SqlValue(Me.mdat異動処理日)
        str登録SQL &= ",1"
        str登録SQL &= "," & AppGlobal.DB.GetServerNowSql()
        str登録SQL &= "," & Me.GetSqlStringValue(AppGlobal.User.UserID)
        str登録SQL &= ")"

        Return str登録SQL

    End Function

    ''' <summary>
    ''' Combines the date part of the processing date with the current time of day. On SQL Server
    ''' the time is taken from the server's GETDATE(); style 114 yields hh:mi:ss:mmm. On other
    ''' databases it is built from the client clock to the second.
    ''' </summary>
    Private Function 異動処理日SqlValue(ByVal dat異動処理日 As Date) As String

        Dim str年月日 = AppGlobal.Format.ToGG(dat異動処理日)
        Dim str登録SQL = ""

        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            '   SQLServer
            str登録SQL = "CONVERT(DATETIME, '" & str年月日 & "' + ' ' + CONVERT(VARCHAR, GETDATE(), 114))"
        Else
            '   Access
            Dim dat現在時刻 As Date = Date.Now
            ' Year, month and day come from the chosen processing date; hour, minute and second
            ' come from the moment of the call.
            Dim dat異動処理日時 As New Date(dat異動処理日.Year, dat異動処理日.Month, dat異動処理日.Day, dat現在時刻.Hour, dat現在時刻.Minute, dat現在時刻.Second)

            str登録SQL = Me.GetSqlTimeValue(dat異動処理日時)
        End If

        Return str登録SQL

    End Function

    ''' <summary>
    ''' Removes every type-1 record with the current code for one elector and election. 更新メイン treats
    ''' anything other than exactly one deleted row as a failure, so duplicates stop the release.
    ''' </summary>
    Private Function 選挙人異動情削除SQL(ByVal str個人番号 As String, _
                                         ByVal str名簿区分 As String, _
                                         ByVal dat執行日 As Date) As String
        Dim str登録SQL As String = ""

        str登録SQL = "DELETE FROM 選挙人異動情報"
        str登録SQL &= " WHERE "
        str登録SQL &= "     個人番号 = " & str個人番号
        str登録SQL &= " AND 名簿区分 = " & Me.GetSqlStringValue(str名簿区分)
        str登録SQL &= " AND 執行日 = " & Me.GetSqlDayValue(dat執行日)
        str登録SQL &= " AND 異動事由種別 = 1"
        str登録SQL &= " AND 異動事由コード = " & Me.mstr処理対象異動事由コード

        Return str登録SQL

    End Function

#End Region

#End Region
#Region "■■■処理制御部■■■"

    ''' <summary>
    ''' SQL Server expression for today's server date at midnight. Style 111 formats the date as
    ''' yyyy/mm/dd, which drops the time, and converting back gives a datetime at 00:00.
    ''' </summary>
    Private Function ValueServerDate() As String
        Return "CONVERT(datetime, CONVERT(varchar, GETDATE(), 111))"
    End Function

    ''' <summary>
    ''' Builds an UPDATE that stamps the elector row with the server's date, 修正理由 '3', and the
    ''' current user and time.
    ''' </summary>
    Private Function 選挙人台帳更新SQL(ByVal str個人番号 As String, _
                                       ByVal str名簿区分 As String, _
                                       ByVal dat執行日 As Date) As String

        Dim str登録SQL As String = ""

        str登録SQL = "UPDATE 選挙人台帳"
        str登録SQL &= " SET "
        str登録SQL &= " 修正日 = " & AppGlobal.DB.GetServerDateSql()
        str登録SQL &= ",修正理由 = '3'"
        str登録SQL &= ",UpdateTime = " & AppGlobal.DB.GetServerNowSql()
        str登録SQL &= ",UpdateUser = " & Me.GetSqlStringValue(AppGlobal.User.UserID)
        str登録SQL &= " WHERE "
        str登録SQL &= "     個人番号 = " & str個人番号
        str登録SQL &= " AND 名簿区分 = " & Me.GetSqlStringValue(str名簿区分)
        str登録SQL &= " AND 執行日 = " & Me.GetSqlDayValue(dat執行日)

        Return str登録SQL

    End Function
#End Region

#Region "■■■画面部の処理■■■"
    ''' <summary>
    ''' Builds the comma-separated IN list from the four reason checkboxes in a fixed order. For
    ''' example, ticking the first and third gives "13,11". With nothing ticked the result is empty,
    ''' which would produce "IN ()", so the click handlers reject that case before querying.
    ''' </summary>
    Private Function 対象異動事由コード取得() As String
        Dim str部 As String = ""

        If Me.PrefectureTransferCheckBox.Checked Then str部 = "13"
        If Me.TransferOutsidePrefectureCheckBox.Checked Then
            str部 &= IIf(str部 = "", "", ",").ToString & "12"
        End If
        If Me.ForeignCountriesTransferCheckBox.Checked Then
            str部 &= IIf(str部 = "", "", ",").ToString & "11"
        End If
        If Me.OfficialPowerDeletionCheckBox.Checked Then
            str部 &= IIf(str部 = "", "", ",").ToString & "51"
        End If

        Return str部
    End Function

#Region "  ★処理対象条件  "
    ''' <summary>
    ''' Existence test for an elector with a type-0 record of a ticked reason dated on or before
    ''' dat異動日. It is correlated to alias s, so the outer query must use "選挙人台帳 AS s".
    ''' </summary>
    Private Function 処理対象異動条件(ByVal dat異動日 As Date) As String
        Dim str一覧用SQL As String = ""
        Dim str部 As String = ""

        str部 = Me.対象異動事由コード取得

        str一覧用SQL = ""

        'WHERE
        str一覧用SQL = " Exists (SELECT 1 FROM 選挙人異動情報 AS i WHERE "

        '   選挙人台帳 条件
        str一覧用SQL &= " i.個人番号 = s.個人番号"
        str一覧用SQL &= " AND i.名簿区分 = s.名簿区分"
        str一覧用SQL &= " AND i.執行日 = s.執行日"

        '異動区分、種別
        str一覧用SQL &= " AND i.名簿区分 = '0'"
        str一覧用SQL &= " AND i.異動事由種別 = 0"
        str一覧用SQL &= " AND i.異動事由コード IN (" & str部 & ")"

        '異動日
        str一覧用SQL &= " AND i.異動日 BETWEEN "
        str一覧用SQL &= Integer.MinValue.ToString
        str一覧用SQL &= " AND "
        str一覧用SQL &= AppGlobal.Format.ToGG(dat異動日, "yyyyMMdd")

        str一覧用SQL &= " )"

        Return str一覧用SQL
    End Function

    ''' <summary>
    ''' NOT EXISTS over records that rule an elector out of registration: type-0 code 14, type-1
    ''' code 31, or type-1 with the current code. In 誤載 mode this gives "31,31", which matches the
    ''' same rows as "31" alone.
    ''' </summary>
    Private Function 異動無効条件() As String
        Dim str一覧用SQL As String = ""

        str一覧用SQL = " Not Exists (SELECT 1 FROM 選挙人異動情報 AS i WHERE "

        '   選挙人台帳 条件
        str一覧用SQL &= " i.個人番号 = s.個人番号"
        str一覧用SQL &= " AND i.名簿区分 = s.名簿区分"
        str一覧用SQL &= " AND i.執行日 = s.執行日"

        str一覧用SQL &= " AND i.名簿区分 = '0'"
        str一覧用SQL &= " AND ("
        str一覧用SQL &= " (   i.異動事由種別 = 0"
        str一覧用SQL &= " AND i.異動事由コード IN (14))"
        str一覧用SQL &= " OR "
        str一覧用SQL &= " (   i.異動事由種別 = 1"
        str一覧用SQL &= " AND i.異動事由コード IN (31," & mstr処理対象異動事由コード & "))"


        ' Extra excluded codes come from OmitCheckBox.Tag as a comma list, applied only when the
        ' box is both visible and ticked. An empty Tag adds nothing.
        If OmitCheckBox.Visible AndAlso OmitCheckBox.Checked Then
            Dim str部 As String = Me.OmitCheckBox.Tag

            If str部.Length > 0 Then
                str一覧用SQL &= " OR "
                str一覧用SQL &= " (   i.異動事由種別 = 1"
                str一覧用SQL &= " AND i.異動事由コード IN (" & str部 & "))"
            End If
        End If

        ' Closes the OR group and then the subquery, in that order.
        str一覧用SQL &= " )"

        str一覧用SQL &= " )"

        Return str一覧用SQL
    End Function

    ''' <summary>
    ''' Existence test for an elector who already has a type-1 record with the current code. It
    ''' selects the targets for release in 件数取得.
    ''' </summary>
    Private Function 解除有効条件() As String
        Dim str一覧用SQL As String = ""

        str一覧用SQL = " Exists (SELECT 1 FROM 選挙人異動情報 AS i WHERE "

        '   選挙人台帳 条件
        str一覧用SQL &= " i.個人番号 = s.個人番号"
        str一覧用SQL &= " AND i.名簿区分 = s.名簿区分"
        str一覧用SQL &= " AND i.執行日 = s.執行日"

        str一覧用SQL &= " AND i.名簿区分 = '0'"
        str一覧用SQL &= " AND ("
        str一覧用SQL &= "     i.異動事由種別 = 1"
        str一覧用SQL &= " AND i.異動事由コード = " & Me.mstr処理対象異動事由コード & ")"

        str一覧用SQL &= " )"

        Return str一覧用SQL
    End Function

#End Region

#Region " コマンド制御 "

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

#Region "■■■更新処理■■■"

    ''' <summary>
    ''' Writes or removes records for every entry of mobj処理対象 inside the transactions returned by
    ''' the database helper, which come with commands paired by index. Each elector is processed on
    ''' every transaction. The first failure leaves both loops, and then every transaction is
    ''' committed only if blnComplete is still True; otherwise all are rolled back. With no
    ''' transactions or no electors, blnComplete stays False, so everything is rolled back and an
    ''' error box is shown.
    ''' </summary>
    Private Function 更新メイン(ByVal dat異動日 As Date, _
                                ByVal bln更新 As Boolean) As Boolean

        Dim cmdUpdate() As DbCommand = Nothing
        Dim cdtTrans() As DbTransaction = Nothing
        Dim blnComplete As Boolean = False
        Dim strSQL As String = ""
        Dim strMsg As String = ""
        Dim excRow As Exception = Nothing
        Dim strErrMsg As String = ""
        Dim toyo As New C投票情報管理
        Dim int移送先投票区コード As Integer = Integer.MinValue
        Dim int異動事由コード As Integer = Integer.MinValue
        Dim int異動日 As Integer = Integer.MinValue
        Dim dat異動日_転出等 As DateTime = Date.MinValue
        Dim bln移転 As Boolean
        Dim intTorokusu As Integer

        ' With the per-transfer option enabled and ticked, each elector's erasure date comes from
        ' that elector's own transfer date instead of the target date.
        bln移転 = (Me.chk異動日転出後4ヶ月.Enabled _
                   And Me.chk異動日転出後4ヶ月.Checked)

        '   マウスポインタの設定
        Me.マウスポインタ設定(True)

        Try
            AppGlobal.DB.OpenConnection(False)

            strMsg = "トランザクションの開始でエラーが発生しました。"

            ' Serializable isolation keeps the recheck in 登録状況確認 and the following INSERT
            ' consistent with each other while other sessions write.
            cdtTrans = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Serializable)
            cmdUpdate = AppGlobal.DB.GetDataCommand()

            'ProgressBar初期設定
            Me.setPGB(cdtTrans.Length * Me.mobj処理対象.Length)

            ' Every command must be enlisted in its transaction before the first ExecuteReader or
            ' ExecuteNonQuery.
            For inti = 0 To cdtTrans.Length - 1
                cmdUpdate(inti).Transaction = cdtTrans(inti)
            Next

            For i = 0 To cdtTrans.Length - 1
                '   DBを更新します。

                strMsg = "更新処理中にエラーが発生しました。"

                For j As Integer = 0 To mobj処理対象.GetUpperBound(0)
                    Me.setPGB()
                    With mobj処理対象(j)
                        If bln更新 Then

                            Dim int抹消異動日 As Integer

                            '   ４か月抹消の登録を行う

                            '更新（異動）時に、登録情報が適か再確認して
                            '適なら抹消異動情報を登録

                            '   異動情報が登録すべき情報になっているかチェックします。
                            If 登録状況確認(mobj処理対象(j), cmdUpdate(i), strSQL) = False Then
                                strMsg = "転出等または４か月抹消の異動情報の登録状態が変更されています。"
                                strMsg &= "↓判定をやりなおして状態を確認してください。"
                                blnComplete = False
                                Exit For
                            End If

                            '   選挙人異動情報に登録を行います。
                            '   指定の抹消対象日から異動日を算出
                            int抹消異動日 = Me.抹消異動日取得(DateToInteger(dat異動日))

                            If bln移転 Then
                                '   最古の異動日から異動日を算出(一覧の異動日)
                                Dim int抹消異動日_移転 As Integer
                                int抹消異動日_移転 = Me.抹消異動日取得(mobj処理対象(j).int異動日)

                                ' Integer.MinValue means the row had no usable transfer date, so
                                ' the target-based date is kept.
                                If Not int抹消異動日_移転 = Integer.MinValue Then
                                    int抹消異動日 = int抹消異動日_移転
                                End If

                            End If

                            '   選挙人異動情報に登録
                            strSQL = 選挙人異動情登録SQL(mobj処理対象(j).str個人番号, mobj処理対象(j).str名簿区分, mobj処理対象(j).dat執行日, int抹消異動日)
                            cmdUpdate(i).CommandText = strSQL
                            intTorokusu = cmdUpdate(i).ExecuteNonQuery()

                            ' Anything other than one inserted row counts as failure and leads to
                            ' a rollback.
                            blnComplete = (intTorokusu = 1)

                            If blnComplete Then
                                ' Absentee-vote flags are updated only when InvalidProcess is on.
                                ' The same command, and therefore the same transaction, is passed
                                ' in.
                                If AppGlobal.System.InvalidProcess Then
                                    Try
                                        int移送先投票区コード = toyo.不在投票無効化更新(mobj処理対象(j).dat執行日, _
                                                                         mobj処理対象(j).str名簿区分, _
                                                                         mobj処理対象(j).str個人番号, _
                                                                         Me.mstr処理対象異動事由コード, _
                                                                         int抹消異動日, _
                                                                         cmdUpdate(i), _
                                                                         True)
                                    Catch ex As Exception
                                        ' The value from toyo's default member becomes strSQL,
                                        ' which the outer Catch copies into strErrMsg for the
                                        ' error box. Throw keeps the original exception, so
                                        ' everything is rolled back.
                                        strSQL = toyo(vbCrLf)

                                        Throw
                                    End Try
                                End If

                                '   一括登録４抹情報に登録
                                blnComplete = Me.一括４抹情報登録(mobj処理対象(j), cmdUpdate(i), strSQL)
                            End If
                        Else
                            '   ４か月抹消の登録を解除する

                            '   不在者投票関連のフラグを更新する
                            If AppGlobal.System.InvalidProcess Then
                                Try
                                    int移送先投票区コード = toyo.不在投票有効化更新(mobj処理対象(j).dat執行日, _
                                                                                    mobj処理対象(j).str名簿区分, _
                                                                                    mobj処理対象(j).str個人番号, _
                                                                                    Me.mstr処理対象異動事由コード, _
                                                                                    0, _
                                                                                    cmdUpdate(i), _
                                                                                    True)
                                Catch ex As Exception
                                    strSQL = toyo(vbCrLf)

                                    Throw
                                End Try
                            End If

                            ' 選挙人異動情報Tableの登録情報を抹消解除
                            strSQL = 選挙人異動情削除SQL(mobj処理対象(j).str個人番号, mobj処理対象(j).str名簿区分, mobj処理対象(j).dat執行日)
                            cmdUpdate(i).CommandText = strSQL
                            intTorokusu = cmdUpdate(i).ExecuteNonQuery

                            ' Exactly one type-1 record must be deleted for the release to count
                            ' as successful.
                            blnComplete = (intTorokusu = 1)

                            '   一括登録４抹情報の削除
                            If blnComplete AndAlso Not mbln誤載解除 Then
                                intTorokusu = Me.一括４抹情報削除(mobj処理対象(j), cmdUpdate(i), strSQL)
                            End If
                        End If

                        If Not blnComplete Then
                            strErrMsg = strSQL
                            Exit For
                        End If

                    End With
                Next

                ' Stops the outer transaction loop as soon as an elector has failed.
                If Not blnComplete Then Exit For
            Next

        Catch ex As Exception
            ' Any exception in the loops, including a recheck or absentee-vote error, ends up here
            ' and forces a rollback.
            strErrMsg = strSQL
            excRow = ex
            blnComplete = False
        End Try

        ' Commit or rollback is applied uniformly to every transaction. An exception here is
        ' reported only when no earlier exception exists, so the first cause is kept.
        Try
            If Not cdtTrans Is Nothing Then
                For intTrans As Integer = 0 To cdtTrans.Length - 1
                    If blnComplete Then
                        cdtTrans(intTrans).Commit()
                    Else
                        cdtTrans(intTrans).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            If excRow Is Nothing Then
                excRow = ex
                strMsg = "トランザクションの終了でエラーが発生しました。"
            End If
            blnComplete = False
        End Try

        ' Closed before commands and transactions are disposed, and before any dialog is shown.
        If AppGlobal.DB.IsOpened() Then AppGlobal.DB.CloseConnection(False)

        If Not cmdUpdate Is Nothing Then
            For i As Integer = 0 To cmdUpdate.Length - 1
                cmdUpdate(i).Dispose()
                cmdUpdate(i) = Nothing
            Next
            cmdUpdate = Nothing
        End If

        If Not cdtTrans Is Nothing Then
            For i As Integer = 0 To cdtTrans.Length - 1
                cdtTrans(i).Dispose()
                cdtTrans(i) = Nothing
            Next
            cdtTrans = Nothing
        End If

        '   マウスポインタの設定解除
        Me.マウスポインタ設定(False)

        ' strMsg names the stage that failed, and strErrMsg carries the SQL being run at the time.
        If Not blnComplete Then MyBase.ShowErrorBox(AppGlobal.User, strMsg, excRow, strErrMsg) 'エラー処理

        Return blnComplete 'この変数でTrue,False判定を行う

    End Function

#End Region

#Region "■■■処理共通部■■■"

    ''' <summary>
    ''' Adds months measured from the following day, so month-ends stay month-ends. Worked example
    ''' with 4 months: 31 Jan → 1 Feb → 1 Jun → 31 May, and 15 Jan → 16 Jan → 16 May → 15 May. With
    ''' a negative count, 31 May → 1 Jun → 1 Feb → 31 Jan.
    ''' </summary>
    Private Function Ｎヵ月後(ByVal dat基準日 As Date, _
                             ByVal int月数 As Integer) As Date
        dat基準日 = dat基準日.AddDays(1)
        dat基準日 = dat基準日.AddMonths(int月数)
        dat基準日 = dat基準日.AddDays(-1)

        Return dat基準日

    End Function

#End Region

#Region "■■■異動処理日■■■"
    Private Sub IdouSyoriDateTextboxDate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles IdouSyoriDateTextboxDate.GotFocus
    End Sub

    ''' <summary>
    ''' Normalises the typed date text when focus leaves the box.
    ''' </summary>
    Private Sub IdouSyoriDateTextboxDate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles IdouSyoriDateTextboxDate.LostFocus
        Me.OnFocus(IdouSyoriDateTextboxDate)
    End Sub

    Private Sub IdouSyoriDateTextboxDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles IdouSyoriDateTextboxDate.DoubleClick
        ' Calendar dialog that writes the picked date into the processing-date box.
        Dim ac As New AcceptCalendar(IdouSyoriDateTextboxDate, Me)
        ac.ShowDialog(Me)
    End Sub


#End Region

#Region "■■■抹消の対象日付部■■■"

    ''' <summary>
    ''' When a list is shown and the parsed date differs from the date the list was read with, the
    ''' list is cleared, so ticked rows cannot be registered under a date other than the one
    ''' displayed. Unparsable text gives Date.MinValue, which also differs and so also clears the
    ''' list.
    ''' </summary>
    Private Sub BlottingOutDayTextboxDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlottingOutDayTextboxDate.TextChanged
        Dim str指定抹消対象日 As String = ""
        Dim dat指定抹消対象日 As Date

        dat指定抹消対象日 = Me.抹消対象日付取得(str指定抹消対象日)

        If Me.dgv対象者.RowCount >= 1 Then
            If dat指定抹消対象日 <> mdat対象日 Then
                '対象日が変わった場合は一覧をクリア
                Me.該当者一覧クリア()
            End If
        End If
    End Sub

    Private Sub BlottingOutDayTextboxDate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlottingOutDayTextboxDate.GotFocus
        Me.OnFocus(BlottingOutDayTextboxDate)
    End Sub

    Private Sub BlottingOutDayTextboxDate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlottingOutDayTextboxDate.LostFocus
        Me.OnFocus(BlottingOutDayTextboxDate)
    End Sub

    ''' <summary>
    ''' After the calendar closes, the chosen date is compared with today minus mint抹消基準月数 months. A
    ''' later date only raises a notice and the chosen value is kept.
    ''' </summary>
    Private Sub BlottingOutDayTextboxDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlottingOutDayTextboxDate.DoubleClick
        Dim ac As New AcceptCalendar(BlottingOutDayTextboxDate, Me)
        Dim dat抹消日付 As Date = Nothing
        Dim dat抹消日付限 As Date = Nothing

        'カレンダー入力
        ac.ShowDialog(Me)

        dat抹消日付 = Date.MinValue
        dat抹消日付限 = Date.MinValue

        dat抹消日付 = AppGlobal.Format.ParseDate(AppGlobal.Format.ToGG(Me.BlottingOutDayTextboxDate.Text))
        dat抹消日付限 = AppGlobal.Format.ParseDate(AppGlobal.Format.ToGG(Date.Now.AddMonths(mint抹消基準月数 * -1)))

        If dat抹消日付 > dat抹消日付限 Then
            Me.ShowInformationBox(Me, "設定された日付が先の日付になっています。")
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when Format is not set, when the box is read-only, or when the trimmed text is
    ''' empty. Otherwise it replaces the text with the normalised form from
    ''' ActionDateControlLostFocus.
    ''' </summary>
    Private Sub OnFocus(ByRef txtDateInput As ControlBasisTextbox)
        Dim strText As String = Nothing
        If Not AppGlobal.Format Is Nothing Then
            If Not txtDateInput.ReadOnly Then


                strText = txtDateInput.Text.Trim
                If strText.Length < 1 Then
                    strText = Nothing
                End If
            End If
        End If

        If strText Is Nothing Then Exit Sub

        txtDateInput.Text = AppGlobal.Format.ActionDateControlLostFocus(strText)
    End Sub

#End Region

#Region "■■■抹消の対象日付部の処理■■■"
    ''' <summary>
    ''' Turns a yyyyMMdd transfer date into the erasure date: Ｎヵ月後 with mint抹消基準月数 months, minus one
    ''' day unless ForMnthErsn is on, then plus one day. For 15 Jan with ForMnthErsn off: 15 May →
    ''' 14 May → 15 May. With it on the result is 16 May. Integer.MinValue or an unparsable date
    ''' returns Integer.MinValue.
    ''' </summary>
    Friend Function 抹消異動日取得(ByVal int転出等異動日 As Integer) As Integer

        Dim dat抹消日 As Date
        Dim dat抹消異動日 As Integer = Integer.MinValue
        Dim datTemp As Date = Date.MinValue

        dat抹消日 = Date.MinValue

        If int転出等異動日 <> Integer.MinValue Then
            If AppGlobal.Format.TryParseDate(AppGlobal.Format.IntDateSprit(int転出等異動日), datTemp) Then
                dat抹消日 = Me.Ｎヵ月後(datTemp, mint抹消基準月数)
                If AppGlobal.System.ForMnthErsn = True Then
                Else
                    dat抹消日 = dat抹消日.AddDays(-1)
                End If

                ' The final +1 day makes the erasure record take effect on the day after the
                ' computed end of the period.
                dat抹消異動日 = DateToInteger(dat抹消日.AddDays(1))
            End If
        End If

        Return dat抹消異動日

    End Function

    ''' <summary>
    ''' Maps Date.MinValue to Integer.MinValue and Date.MaxValue to Integer.MaxValue; any other date
    ''' becomes its yyyyMMdd integer. If parsing the formatted text fails, the result is
    ''' Integer.MinValue. ByRef is not needed, because the argument is never modified.
    ''' </summary>
    Friend Function DateToInteger(ByRef datDate As Date) As Integer
        If datDate = Date.MinValue Then Return Integer.MinValue
        If datDate = Date.MaxValue Then Return Integer.MaxValue

        Dim intValue As Integer = Integer.MinValue
        If Not AppGlobal.Format.TryParseInteger(AppGlobal.Format.ToGG(datDate, "yyyyMMdd"), intValue) Then Return Integer.MinValue

        Return intValue
    End Function

    ''' <summary>
    ''' Finds the latest date whose Ｎヵ月後 point is not after dat抹消日. It starts mint抹消基準月数 months back
    ''' and steps forward one day at a time. Example with 15 May: it starts at 15 Jan (which maps to
    ''' 15 May, so it qualifies), tries 16 Jan (which maps to 16 May, too late), and returns 15 Jan.
    ''' If the starting point already maps past dat抹消日, that starting point is returned.
    ''' </summary>
    Private Function 抹消対象異動日最大(ByVal dat抹消日 As Date) As Date

        Dim dat最大異動日 As Date
        Dim dat_抹消基準日 As Date
        Dim dat_抹消対象日 As Date

        dat最大異動日 = Ｎヵ月後(dat抹消日, mint抹消基準月数 * -1)

        dat_抹消基準日 = dat最大異動日

        Do
            dat_抹消対象日 = Ｎヵ月後(dat最大異動日, mint抹消基準月数)
            If dat_抹消対象日 > dat抹消日 Then Exit Do

            dat_抹消基準日 = dat最大異動日
            dat最大異動日 = dat最大異動日.AddDays(1)

        Loop While (dat_抹消対象日 <= dat抹消日)

        ' dat_抹消基準日 always holds the last candidate that qualified, never the one that broke the
        ' loop.
        Return dat_抹消基準日

    End Function

#End Region

#Region "■■■マスタ取得■■■"

    ''' <summary>マスタの情報を取得</summary>
    Private Function getMasterData() As Boolean
        Dim etException As MessageDialogErrorException = Nothing

        ' Without a database object nothing is loaded and the method reports failure.
        If AppGlobal.DB Is Nothing Then Return False

        '投票区
        If Not etException Is Nothing Then Exit Function
        Try
            ' Replaced on every call, so the ward restriction always uses the most recently loaded
            ' master data.
            mMstConstituency = New Constituency
            mMstConstituency.GetData(AppGlobal.DB)
        Catch ex As MessageDialogErrorException
            etException = ex
        Catch ex As Exception
            etException = New ExceptionCommon(ex.Message, ex)
        End Try

        'エラーが発生した場合
        If Not etException Is Nothing Then
            ' Errors are shown only when the database object has been created.
            If AppGlobal.DB.IsCreated Then
                MyBase.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", etException)
            End If
        End If

        Return etException Is Nothing
    End Function

#End Region

#Region "■■■執行日コンボ■■■"

    ''' <summary>
    ''' The combo's value member holds the list kind code set by 執行日コンボ設定.
    ''' </summary>
    Private Function 選択名簿区分() As String
        '執行日 選択名簿区分
        Return Me.cmb執行日.SelectedValue.ToString

    End Function

    ''' <summary>
    ''' The combo text begins with the election date padded to twelve characters by 執行日コンボ設定. The
    ''' first eleven characters are given to ParseDate.
    ''' </summary>
    Private Function 選択執行日() As Date
        '執行日 選択値から抽出
        Return AppGlobal.Format.ParseDate(Me.cmb執行日.Text.Substring(0, 11))

    End Function

    ''' <summary>
    ''' Chooses the list kind code from SystemData and loads the distinct election date and list
    ''' kind pairs from the election tables, newest first. Each pair becomes a combo item whose text
    ''' is the date plus the kind name and whose value is the kind code. An empty result is reported
    ''' as an error, and the combo setup is skipped.
    ''' </summary>
    Private Function 執行日コンボ設定() As stエラー情報

        Dim udtエラー情報 As stエラー情報 = Nothing
        Dim dtb執行日データ As DataTable = Nothing

        Dim コンボ As New Cコンボアイテム
        Dim strSQL As String = ""
        Dim int件数 As Integer
        Dim str執行日 As String
        Dim str名簿区分名 As String
        Dim str名簿区分 As String = ""
        Dim strコード As String = ""

        '執行日コンボを初期化
        With Me.cmb執行日
            .DataSource = Nothing
            .Items.Clear()
        End With

        Select Case AppGlobal.System.SystemData

            Case SystemDataKind.一般
                '名簿区分【0:通常選挙人名簿2:県議名簿 3:土地改良区4:海区名簿】 

                strコード = GetSqlStringValue(CType(ElectionListKind.通常, ElectionListKind).ToString("d"))
                '選挙情報から執行日を取得する
            Case SystemDataKind.農業委員会
                ' ToString("d") gives the enum's numeric value as text, and GetSqlStringValue
                ' quotes it for the IN list.
                strコード = GetSqlStringValue(CType(ElectionListKind.農業委員会, ElectionListKind).ToString("d"))
            Case SystemDataKind.海区
                strコード = GetSqlStringValue(CType(ElectionListKind.海区, ElectionListKind).ToString("d"))
            Case SystemDataKind.財産区
                strコード = GetSqlStringValue(CType(ElectionListKind.財産区, ElectionListKind).ToString("d"))
            Case SystemDataKind.土地改良区
                strコード = GetSqlStringValue(CType(ElectionListKind.土地改良区, ElectionListKind).ToString("d"))
        End Select
        Try
            '執行日コンボの作成
            strSQL = "SELECT DISTINCT"
            strSQL &= " s.執行日"
            strSQL &= ",m.名簿区分"
            strSQL &= ",m.名簿区分名"
            strSQL &= " FROM 選挙情報 AS s"
            strSQL &= " INNER JOIN"
            strSQL &= "(SELECT"
            strSQL &= " ss.c_key AS 選挙種別"
            strSQL &= ",ss.c_swk AS 名簿区分"
            strSQL &= ",mk.c_data AS 名簿区分名"
            strSQL &= " FROM 選挙種別マスタ AS ss "
            strSQL &= " INNER JOIN 名簿区分マスタ AS mk"
            strSQL &= " ON ss.c_swk = mk.c_key"
            strSQL &= " WHERE mk.c_key IN (" & strコード & ")"
            strSQL &= " ) AS m"
            strSQL &= " ON s.選挙種別 = m.選挙種別"
            strSQL &= " ORDER BY"
            strSQL &= " 執行日 DESC"
            strSQL &= ",名簿区分"

            dtb執行日データ = AppGlobal.DB.GetDataTable(strSQL)

            For i As Integer = 0 To dtb執行日データ.Rows.Count - 1

                str執行日 = AppGlobal.Format.ToJP(dtb執行日データ.Rows(i).Item("執行日"))
                str名簿区分名 = dtb執行日データ.Rows(i).Item("名簿区分名").ToString
                ' Padding the date to a fixed width lines up the kind names and lets 選択執行日 cut the
                ' date back out by position.
                str執行日 = str執行日.PadRight(12, " "c) & str名簿区分名
                str名簿区分 = dtb執行日データ.Rows(i).Item("名簿区分").ToString

                コンボ.アイテム追加(str執行日, str名簿区分, False)
            Next i

            If dtb執行日データ.Rows.Count = 0 Then
                udtエラー情報.Isエラー = True
                udtエラー情報.strメッセージ = "選挙が登録されていません。"
                ' Leaves before the combo is bound, so the combo stays empty and 画面初期化 disables
                ' it.
                Exit Try
            End If

            ' Disabled while it is bound, so selection changes during binding are not treated as
            ' user input. 画面初期化 re-enables it.
            Me.cmb執行日.Enabled = False
            コンボ.コンボ設定(Me.cmb執行日)

        Catch ex As Exception
            udtエラー情報.Isエラー = True
            udtエラー情報.strメッセージ = "執行日データの取得でエラーが発生しました。"
            udtエラー情報.objEx = ex
            udtエラー情報.strSql = strSQL
        End Try

        ' Runs after both the success path and the Catch, so the table is always released.
        If Not dtb執行日データ Is Nothing Then
            dtb執行日データ.Dispose()
            dtb執行日データ = Nothing
        End If

        Return udtエラー情報

    End Function

#End Region

#End Region

#Region "■■■一覧部■■■"
    ''' <summary>
    ''' Column indexes of dgv対象者. The order must match the grid's columns, because cells are
    ''' addressed by these values. 適 (index 0) is the tick column that 一覧選択者情報取得 and the
    ''' double-click handler read.
    ''' </summary>
    Private Enum col
        適 = 0
        名簿番号
        カナ氏名
        漢字氏名
        性別
        生年月日
        異動事由コード
        異動区分
        異動日int
        異動日
        抹消日
        異動届出日
        現住所
        異動先住所
        個人番号
    End Enum

    ''' <summary>
    ''' Resets counts, progress and grid, and disables the registration panel and the release
    ''' button, so nothing can be written until a fresh read succeeds.
    ''' </summary>
    Private Sub 該当者一覧クリア()

        Me.lbl対象者数.Text = ""
        Me.lbl抹消者数.Text = ""

        Me.setPGB(0)
        Me.pnl登録.Enabled = False
        Me.cmd４抹解除.Enabled = False

        With Me.dgv対象者
            .Rows.Clear()
            .TabStop = False
        End With


    End Sub

    ''' <summary>
    ''' Fills the grid from the query result and sets mdat対象日. Consecutive rows with the same 個人番号
    ''' are merged into one line. In 判定 a line is ticked when its transfer date is on or before
    ''' dat対象日. In 読込 every line is ticked and shows its registered erasure date.
    ''' </summary>
    Private Sub 該当者一覧表示(ByVal dat対象日 As Date, _
                          ByVal bln更新 As Boolean, _
                          ByRef dtb該当者 As DataTable)


        Dim i As Integer = -1
        Dim int対象者数 As Integer = 0
        Dim int抹消者数 As Integer = 0
        Dim long個人番号 As Long = -1
        Dim long前個人番号 As Long = -1

        Dim dtr該当者 As DataRow
        Dim str性別 As String
        Dim str部 As String
        Dim int異動日_転出等 As Integer
        Dim int異動日_一括登録 As Integer
        Dim bln_抹消 As Boolean

        mdat対象日 = dat対象日

        Dim bln4か月抹消者のみ As Boolean = Me.chk４か月抹消者のみ表示.Checked
        Dim int抹消異動日 As Integer

        ' An empty result only shows a notice. The loop is then skipped and the counts below are
        ' written as 0.
        If dtb該当者.Rows.Count = 0 Then
            Me.ShowInformationBox(Me, "指定条件の該当者が見つかりませんでした。")
        End If

        'マウスポインタの設定
        Me.マウスポインタ設定(True)
        For Each dtr該当者 In dtb該当者.Rows

            long個人番号 = Me.GetLong(dtr該当者("個人番号"))

            ' Relies on the query's ORDER BY ending with 個人番号, which keeps duplicate rows of one
            ' elector adjacent.
            If long個人番号 <> long前個人番号 Then

                int対象者数 += 1
                long前個人番号 = long個人番号

                ' A NULL transfer date becomes Integer.MinValue, which compares as earlier than
                ' any target date, so such electors are ticked.
                int異動日_転出等 = Me.GetInteger(dtr該当者(mstr抽出項目名_異動日_転出等), Integer.MinValue)

                bln_抹消 = False
                str部 = ""

                If bln更新 Then
                    '抹消異動日条件取得（最古の異動日　＋　１日）
                    If int異動日_転出等 <= CInt(dat対象日.ToString("yyyyMMdd")) Then
                        bln_抹消 = True
                        int抹消者数 += 1

                        '   抹消異動日の取得
                        int抹消異動日 = Me.抹消異動日取得(int異動日_転出等)

                        '   上記項目が取得できなかった場合、
                        '   抹消異動日 ＝ （指定の抹消対象日）　＋　１日とする。
                        If int抹消異動日 = Integer.MinValue Then
                            int抹消異動日 = Me.抹消異動日取得(DateToInteger(dat対象日))
                        End If

                        str部 = Me.GetDateIntJP(int抹消異動日)
                    End If
                Else
                    bln_抹消 = True
                    int抹消者数 += 1
                    int異動日_一括登録 = Me.GetInteger(dtr該当者(mstr抽出項目名_異動日_一括登録))
                    str部 = Me.GetDateIntJP(int異動日_一括登録)

                End If

                ' With the "ticked only" option on, unticked electors are counted but not added to
                ' the grid.
                If Not bln4か月抹消者のみ OrElse bln_抹消 Then

                    Me.dgv対象者.Rows.Add()
                    ' i follows the row just added. The grid is cleared before each read, so new
                    ' rows are appended at i.
                    i = i + 1

                    With Me.dgv対象者.Rows(i)
                        .Cells(col.適).Value = bln_抹消
                        .Cells(col.異動事由コード).Value = Me.GetString(dtr該当者(mstr抽出項目名_異動事由コード_転出等))
                        .Cells(col.異動区分).Value = Me.GetString(dtr該当者(mstr抽出項目名_異動事由短縮名))


                        ' The raw integer is kept in its own column so that 一覧選択者情報取得 can read it
                        ' back without parsing display text.
                        .Cells(col.異動日int).Value = int異動日_転出等
                        .Cells(col.異動日).Value = Me.GetDateIntJP(int異動日_転出等)


                        ' 抹消日
                        .Cells(col.抹消日).Value = str部
                        .Cells(col.名簿番号).Value = Me.名簿番号編集(dtr該当者)
                        .Cells(col.カナ氏名).Value = Me.GetString(dtr該当者("カナ氏名"))
                        .Cells(col.漢字氏名).Value = Me.GetString(dtr該当者("漢字氏名"))

                        str性別 = Me.GetString(dtr該当者("性別"))
                        Select Case str性別
                            Case "1"
                                str部 = "男"
                            Case "2"
                                str部 = "女"
                            Case Else
                                str部 = ""
                        End Select
                        .Cells(col.性別).Value = str部
                        .Cells(col.生年月日).Value = Me.GetDateIntJP(dtr該当者("生年月日"))

                        .Cells(col.現住所).Value = Me.住所編集(Me.GetString(dtr該当者("現住所１")), Me.GetString(dtr該当者("現住所２")))

                        ' Left-padded with zeros to PlacePersonNumber digits. This padded text is
                        ' what 一覧選択者情報取得 reads back as the person key.
                        .Cells(col.個人番号).Value = Me.GetString(dtr該当者("個人番号")).PadLeft(AppGlobal.System.PlacePersonNumber, "0"c)

                        .Cells(col.異動先住所).Value = Me.住所編集(Me.GetString(dtr該当者("異動先住所１")), Me.GetString(dtr該当者("異動先住所２")))

                    End With
                End If
            End If
        Next

        Me.dgv対象者.TabStop = True
        ' Counts are electors, not result rows, because duplicates were merged above.
        Me.lbl対象者数.Text = int対象者数.ToString("#,##0")
        Me.lbl抹消者数.Text = int抹消者数.ToString("#,##0")

        'マウスポインタの設定解除
        Me.マウスポインタ設定(False)

    End Sub

    ''' <summary>
    ''' Joins the four roll-number parts with "-" and skips empty ones. For example, "12", "", "3",
    ''' "4" gives "12-3-4", and if the first part is empty there is no leading dash.
    ''' </summary>
    Private Function 名簿番号編集(ByRef dtr該当者 As DataRow) As String

        Dim str名簿番号 As String = ""
        Dim str部 As String
        Dim str出力 As String = ""
        Dim strseparator As String = ""

        str名簿番号 = Me.GetString(dtr該当者("投票区コード"))
        If str名簿番号 <> "" Then
            str出力 = str名簿番号
            strseparator = "-"
        End If

        str名簿番号 = Me.GetString(dtr該当者("簿冊番号"))
        If str名簿番号 <> "" Then
            str出力 = str出力 & strseparator & str名簿番号
            strseparator = "-"
        End If

        str名簿番号 = Me.GetString(dtr該当者("頁番号"))
        If str名簿番号 <> "" Then
            str出力 = str出力 & strseparator & str名簿番号
            strseparator = "-"
        End If

        str名簿番号 = Me.GetString(dtr該当者("行番号"))
        If str名簿番号 <> "" Then
            str出力 = str出力 & strseparator & str名簿番号
        End If

        Return str出力
    End Function

    Private Function 住所編集(ByVal str住所１ As String, ByVal str住所２ As String) As String

        Dim str区切り As String = ""

        ' The two parts are joined with a full-width space. Trim removes that space again when
        ' either part is empty.
        str区切り = str住所１.Trim & "　" & str住所２.Trim


        Return str区切り.Trim
    End Function

    ''' <summary>
    ''' Paints a 1-based row number, right-aligned and inset by 2 pixels, in each row header. The
    ''' column-header row (RowIndex -1) is left to default painting.
    ''' </summary>
    Private Sub dgv対象者_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgv対象者.CellPainting

        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim rc As Rectangle = e.CellBounds
            rc.Inflate(-2, -2)

            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, _
                e.CellStyle.Font, rc, e.CellStyle.ForeColor, _
                TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)

            ' Prevents the default header painting from drawing over the number.
            e.Handled = True
        End If


    End Sub

#End Region

#Region "■■■判定部■■■"

    ''' <summary>
    ''' Returns Date.MinValue and sets strMsg when the box is empty or unparsable. On success strMsg
    ''' is left untouched, so callers pass an empty string and test it afterwards.
    ''' </summary>
    Private Function 抹消対象日付取得(ByRef strMsg As String) As Date
        Dim str抹消日 As String = ""
        Dim dat抹消日 As Date = Date.MinValue

        str抹消日 = Me.BlottingOutDayTextboxDate.Text.Trim
        If str抹消日.Length = 0 Then
            strMsg = "抹消の対象日付を入力してください。"
        Else
            If Not AppGlobal.Format.TryParseDate(str抹消日, dat抹消日) Then
                strMsg = "抹消の対象日付に日付として使用できない値が入力されています。"
            End If
        End If

        Return dat抹消日

    End Function

    ''' <summary>
    ''' Runs the 判定 query for the current mode. Date and reason errors are collected into one
    ''' message. The registration panel is enabled only when at least one row was added.
    ''' </summary>
    Private Sub cmd判定開始_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd判定開始.Click

        Dim strtmp As String = ""
        Dim str部 As String = ""
        Dim dat抹消日 As Date
        Dim blnret As Boolean = False

        Dim dtb該当者 As DataTable

        '該当者一覧クリア
        Me.該当者一覧クリア()
        Me.lbl結果名.Text = "判定結果"

        '抹消の対象日付入力チェック
        dat抹消日 = Me.抹消対象日付取得(strtmp)
        If strtmp <> "" Then
            Me.BlottingOutDayTextboxDate.Select()
        End If

        'チェックボックスのどれか一つでもチェックされているかどうか
        If Not Me.PrefectureTransferCheckBox.Checked _
           AndAlso Not Me.TransferOutsidePrefectureCheckBox.Checked _
           AndAlso Not Me.ForeignCountriesTransferCheckBox.Checked _
           AndAlso Not Me.OfficialPowerDeletionCheckBox.Checked Then
            If strtmp <> "" Then
                strtmp &= vbNewLine
            End If
            strtmp &= "ひとつ以上の事由を指定してください。"
        End If

        If strtmp <> "" Then
            Me.ShowInformationBox(Me, strtmp)
            Exit Sub
        End If

        '該当者の一覧を表示する
        dtb該当者 = Me.対象者取得(dat抹消日, mbln誤載解除, True)
        ' 対象者取得 returns Nothing after it has shown its own error box.
        If IsNothing(dtb該当者) = False Then
            Me.該当者一覧表示(dat抹消日, True, dtb該当者)

            If Me.dgv対象者.RowCount >= 1 Then
                Me.pnl登録.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads back registered rows. In 誤載 mode no date check is made, because that query does not
    ''' use the date. The release button is enabled only when rows appear.
    ''' </summary>
    Private Sub cmd４抹読込_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd４抹読込.Click
        Dim strtmp As String = ""
        Dim str部 As String = ""
        Dim dat指定抹消対象日 As Date
        Dim blnret As Boolean = False

        Dim dat抹消日 As Date
        Dim dtb該当者 As DataTable


        Me.該当者一覧クリア()
        Me.lbl結果名.Text = "読込結果"

        If Not mbln誤載解除 Then
            '抹消の対象日付入力チェック
            dat抹消日 = Me.抹消対象日付取得(strtmp)
            If strtmp <> "" Then
                Me.BlottingOutDayTextboxDate.Select()
            End If
        End If
        If strtmp <> "" Then
            Me.ShowInformationBox(Me, strtmp)
            Exit Sub
        End If


        dtb該当者 = Me.対象者取得(dat抹消日, mbln誤載解除, False)

        If IsNothing(dtb該当者) = False Then
            Me.該当者一覧表示(dat抹消日, False, dtb該当者)

            If Me.dgv対象者.RowCount >= 1 Then
                Me.cmd４抹解除.Enabled = True
            End If
        End If

    End Sub

#Region "●●●判定処理●●●"

    ''' <summary>
    ''' Runs the query from 処理対象取得SQLNew under a wait cursor. On failure it shows the error with the
    ''' SQL and returns Nothing.
    ''' </summary>
    Private Function 対象者取得(ByVal dat対象日付 As Date, _
                                ByVal bln誤載解除 As Boolean, _
                                ByVal bln更新 As Boolean) As DataTable

        Dim str対象者取得SQL As String = Me.処理対象取得SQLNew(dat対象日付, bln誤載解除, bln更新)
        Dim excReturn As MessageDialogErrorException = Nothing
        Dim dtb該当 As DataTable = Nothing


        Me.マウスポインタ設定(True)
        Try

            dtb該当 = AppGlobal.DB.GetDataTable(str対象者取得SQL)

        Catch exc As MessageDialogErrorException
            excReturn = exc
        Catch ex As Exception
            excReturn = New ExceptionDbSelect(ex.Message, ex)
        End Try
        Me.マウスポインタ設定(False)

        '取得中にエラーが発生した場合
        If Not excReturn Is Nothing Then
            '対象者データの取得中にエラーが発生しました。'
            MyBase.ShowErrorBox(AppGlobal.User, "対象者データの取得中にエラーが発生しました。", excReturn, str対象者取得SQL)
        End If

        Return dtb該当

    End Function

    ''' <summary>
    ''' Rereads the elector's movement records on the transaction's command and looks only at the
    ''' earliest one. It fails if that date is later than the listed date, or if a type-1 record
    ''' with the current code already exists, or if no records exist. Otherwise it overwrites int異動日
    ''' with the stored earliest date. The failure reason goes into strエラー内容.
    ''' </summary>
    Private Function 登録状況確認(ByRef obj処理対象 As 情報修正_一覧形式_一括登録Basis.st処理対象, _
                                  ByVal dbcCommand As DbCommand, _
                                  ByRef strSQL As String) As Boolean

        Dim drd As DbDataReader
        Dim int適用異動日 As Integer
        Dim blnRet As Boolean = False

        strSQL = 登録状況確認SQL(obj処理対象)
        dbcCommand.CommandText = strSQL
        drd = dbcCommand.ExecuteReader

        With drd
            If .Read Then
                int適用異動日 = Me.GetInteger(.Item("異動日"))

                If int適用異動日 > obj処理対象.int異動日 Then
                    obj処理対象.strエラー内容 = "転出等の異動日変更あり"
                ElseIf Me.GetString(.Item("有無４抹異動情報")) = "1" Then
                    obj処理対象.strエラー内容 = "４抹異動情報登録済み"

                Else
                    obj処理対象.int異動日 = int適用異動日
                    blnRet = True

                End If
            Else
                obj処理対象.strエラー内容 = "転出等の異動情報なし"
            End If
        End With

        ' The reader must be closed before the same command runs the INSERT that follows.
        drd.Close()

        drd = Nothing

        Return blnRet

    End Function

    ''' <summary>
    ''' Selects every movement record of one elector, earliest first. A correlated scalar subquery
    ''' returns 1 per row when a type-1 record with the current code exists, and NULL otherwise.
    ''' </summary>
    Private Function 登録状況確認SQL(ByVal obj処理対象 As 情報修正_一覧形式_一括登録Basis.st処理対象) As String
        Dim strSQL As String = ""

        strSQL = "SELECT it.個人番号, it.異動日"
        strSQL &= ",("
        strSQL &= " SELECT 1 FROM 選挙人異動情報 AS i4"
        strSQL &= " WHERE i4.異動事由種別 = 1"
        strSQL &= " AND i4.異動事由コード = " & Me.mstr処理対象異動事由コード
        strSQL &= " AND it.個人番号 = i4.個人番号"
        strSQL &= " AND it.名簿区分 = i4.名簿区分"
        strSQL &= " AND it.執行日 = i4.執行日"
        strSQL &= ") AS 有無４抹異動情報"
        strSQL &= " FROM 選挙人異動情報 AS it"
        strSQL &= " WHERE 個人番号 = " & obj処理対象.str個人番号
        strSQL &= " AND 執行日 = " & Me.GetSqlDayValue(obj処理対象.dat執行日)
        strSQL &= " AND 名簿区分 = " & Me.GetSqlStringValue(obj処理対象.str名簿区分)
        strSQL &= " ORDER BY it.異動日"
        Return strSQL
    End Function

    ''' <summary>
    ''' Deletes any bookkeeping row for the elector first, so repeated registration replaces it
    ''' instead of adding a second row. Success depends only on the INSERT affecting one row.
    ''' </summary>
    Private Function 一括４抹情報登録(ByVal obj処理対象 As 情報修正_一覧形式_一括登録Basis.st処理対象, _
                                      ByVal dbcCommand As DbCommand, _
                                      ByRef strSQL As String) As Boolean

        Dim blnret As Boolean = False
        Dim int戻り As Integer = 0


        int戻り = Me.一括４抹情報削除(obj処理対象, dbcCommand, strSQL)

        strSQL = 登録４抹情報SQL(obj処理対象)
        dbcCommand.CommandText = strSQL
        int戻り = dbcCommand.ExecuteNonQuery

        Return (int戻り = 1)
    End Function


    ''' <summary>
    ''' Returns the number of deleted rows. That can be 0 when nothing was stored.
    ''' </summary>
    Private Function 一括４抹情報削除(ByVal obj処理対象 As 情報修正_一覧形式_一括登録Basis.st処理対象, _
                                      ByVal dbcCommand As DbCommand, _
                                      ByRef strSQL As String) As Integer

        Dim blnret As Boolean = False
        Dim int戻り As Integer = 0

        'SQLDELETE
        strSQL = 削除４抹情報SQL(obj処理対象)
        dbcCommand.CommandText = strSQL
        int戻り = dbcCommand.ExecuteNonQuery

        Return int戻り

    End Function

    Private Function 削除４抹情報SQL(ByVal obj処理対象 As 情報修正_一覧形式_一括登録Basis.st処理対象) As String

        Dim strSQL As String = ""
        Dim str登録内容 As String = ""

        '2013/04/03 情報選定のチェックがOKなものは更新でなくDELETE。無ければinsert;
        strSQL = "DELETE FROM 一括登録４抹情報"
        strSQL &= " WHERE 個人番号 = " & obj処理対象.str個人番号
        strSQL &= " AND 執行日 = " & Me.GetSqlDayValue(obj処理対象.dat執行日)
        strSQL &= " AND 名簿区分 = " & Me.GetSqlStringValue(obj処理対象.str名簿区分)

        Return strSQL
    End Function


    ''' <summary>
    ''' Stores the target date, the original reason code and the transfer date that 登録状況確認
    ''' confirmed. The 読込 query finds these rows by matching the target date.
    ''' </summary>
    Private Function 登録４抹情報SQL(ByVal obj処理対象 As 情報修正_一覧形式_一括登録Basis.st処理対象) As String

        Dim strSQL As String = ""
        Dim str登録内容 As String = ""

        '2013/04/03 情報選定のチェックがOKなものは更新でなくDELETE。無ければinsert;
        strSQL = "INSERT INTO 一括登録４抹情報"
        strSQL &= "("
        strSQL &= " 個人番号"
        strSQL &= ",名簿区分"
        strSQL &= ",執行日"
        strSQL &= ",指定抹消対象日"
        strSQL &= ",抹消対象異動事由コード"
        strSQL &= ",抹消対象異動日"
        strSQL &= ",UpdateTime"
        strSQL &= ",UpdateUser"
        strSQL &= ")"
        strSQL &= " VALUES "
        strSQL &= "("
        strSQL &= obj処理対象.str個人番号
        strSQL &= "," & Me.GetSqlStringValue(obj処理対象.str名簿区分)
        strSQL &= "," & Me.GetSqlDayValue(obj処理対象.dat執行日)
        strSQL &= "," & AppGlobal.Format.ToGG(obj処理対象.dat指定抹消対象日, "yyyyMMdd")
        strSQL &= "," & obj処理対象.str抹消対象転出等異動事由コード
        strSQL &= "," & obj処理対象.int異動日.ToString
        strSQL &= "," & AppGlobal.DB.GetServerNowSql()
        strSQL &= "," & Me.GetSqlStringValue(AppGlobal.User.UserID)
        strSQL &= ")"

        Return strSQL
    End Function

#End Region

#End Region

#Region "■■■実行部■■■"
    ''' <summary>
    ''' Validates the processing date into mdat異動処理日, collects ticked rows, confirms, and registers
    ''' with mdat対象日 (the date the list was read with). After success it reruns 判定, and the newly
    ''' registered electors drop out of the list.
    ''' </summary>
    Private Sub cmd４抹登録_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd４抹登録.Click
        Dim str異動処理日 As String = ""
        Dim strMsg As String = ""
        Dim blnret As Boolean = False

        Dim str部 As String = ""

        '   異動処理日日付のチェック

        '抹消の異動処理日入力チェック
        str異動処理日 = Me.IdouSyoriDateTextboxDate.Text.Trim
        If str異動処理日.Length = 0 Then
            strMsg = "抹消の異動処理日を入力してください。"
        Else
            If Not AppGlobal.Format.TryParseDate(str異動処理日, mdat異動処理日) Then
                strMsg = "抹消の異動処理日に日付として使用できない値が入力されています。"
            End If
        End If

        '   抹消の異動処理日
        If strMsg <> "" Then
            Me.ShowInformationBox(Me, strMsg)
            Me.IdouSyoriDateTextboxDate.Select()
            Exit Sub
        End If

        '   ４抹処理する対象者配列の取得
        mobj処理対象 = Me.一覧選択者情報取得()

        '   ４抹件数が０件の場合処理を抜ける
        If mobj処理対象.GetLength(0) = 0 Then
            ' An empty selection is rejected here before 更新メイン is called.
            strMsg = "更新する行をチェックしてください。"
            Me.ShowInformationBox(Me, strMsg)
            Exit Sub

        End If

        strMsg = "チェックされている行の選挙人に４か月抹消の異動データを登録します。"
        strMsg &= vbCrLf & "実行してよろしいですか？"

        '   Yesの場合処理
        If Me.ShowQuestionBox(Me, strMsg, False) = False Then Exit Sub

        '   エラー判別用データ配列
        Dim udtエラー情報 As New stエラー情報

        blnret = Me.更新メイン(Me.mdat対象日, True)

        If blnret Then
            'データベースを更新した場合
            MyBase.ShowInformationBox(Me, "正常に登録されました。")

            Me.cmd判定開始_Click(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Collects ticked rows and releases them. The date argument is ignored on the release path.
    ''' After success it re-reads, so the released rows disappear.
    ''' </summary>
    Private Sub cmd４抹解除_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd４抹解除.Click
        Dim strMsg As String = ""
        Dim blnret As Boolean = False
        Dim str処理 As String = IIf(mbln誤載解除, "誤載", "４か月抹消").ToString

        '処理対象情報の取得（チェックONのみ）
        mobj処理対象 = Me.一覧選択者情報取得()

        If mobj処理対象.GetLength(0) = 0 Then
            strMsg = "更新する行をチェックしてください。"
            Me.ShowInformationBox(Me, strMsg)
            Exit Sub
        End If

        strMsg = "チェックされている行の選挙人の" & str処理 & "の異動データを解除します。"
        strMsg &= vbNewLine & "実行してよろしいですか？"

        If Not Me.ShowQuestionBox(Me, strMsg, False) Then Exit Sub

        Dim udtエラー情報 As New stエラー情報

        blnret = Me.更新メイン(CDate(Nothing), False)

        If blnret Then
            'データベースを更新した場合
            MyBase.ShowInformationBox(Me, "正常に解除されました。")

            Me.cmd４抹読込_Click(Nothing, Nothing)
        End If
    End Sub

#Region "●●●実行部処理●●●"
    ''' <summary>
    ''' Copies each ticked row into a new st処理対象, growing the array by one per row. Election and
    ''' list kind come from the combo as it is now, and the target date comes from mdat対象日. With
    ''' nothing ticked it returns an empty, non-Nothing array, so callers can test GetLength(0).
    ''' </summary>
    Private Function 一覧選択者情報取得() As st処理対象()

        Dim dgr該当者 As DataGridViewRow
        Dim int対象数 As Integer = -1
        '   戻り値の設定のためクラスから変数に変更
        Dim obj処理対象() As st処理対象 = New st処理対象() {}

        For i As Integer = 0 To Me.dgv対象者.Rows.Count - 1
            dgr該当者 = Me.dgv対象者.Rows(i)

            If CBool(dgr該当者.Cells(col.適).Value) = True Then
                int対象数 += 1

                '   処理対象の数に応じて戻り値の配列を拡張
                ReDim Preserve obj処理対象(int対象数)
                With obj処理対象(int対象数)
                    .str個人番号 = dgr該当者.Cells(col.個人番号).Value.ToString
                    .dat執行日 = Me.選択執行日
                    .str名簿区分 = Me.選択名簿区分
                    .str抹消対象転出等異動事由コード = dgr該当者.Cells(col.異動事由コード).Value.ToString
                    .int異動日 = CInt(dgr該当者.Cells(col.異動日int).Value)
                    .dat指定抹消対象日 = Me.mdat対象日
                End With
            End If
        Next

        Return obj処理対象

    End Function

#End Region
#End Region

#Region "■■■プログレスバー■■■"
    ''' <summary>
    ''' With a non-negative argument it resets the bar and sets its maximum. With no argument it
    ''' advances by one.
    ''' </summary>
    Private Sub setPGB(Optional ByVal intMaximum As Integer = -1)

        If intMaximum >= 0 Then
            Me.pgb処理.Value = 0
            Me.pgb処理.Maximum = intMaximum
        Else
            Me.pgb処理.Value += 1
        End If

    End Sub
#End Region

#Region "■■■マウスポインタ設定■■■"
    ''' <summary>
    ''' The grid keeps its own cursor, so both the form and the grid are switched.
    ''' </summary>
    Private Sub マウスポインタ設定(ByVal blnWait As Boolean)

        If blnWait Then
            '   処理中の表示 (砂時計)
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Me.dgv対象者.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Else
            '   通常の表示 (矢印)
            Me.Cursor = Cursors.Default
            Me.dgv対象者.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub
#End Region

#Region "■■■その他イベント■■■"

    ''' <summary>
    ''' A different election or list kind invalidates the ticked rows, because 一覧選択者情報取得 reads these
    ''' keys from the combo.
    ''' </summary>
    Private Sub cmb執行日_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb執行日.SelectedIndexChanged

        '執行日の変更時

        Me.該当者一覧クリア()

    End Sub

    ''' <summary>
    ''' Validates the target date, then finds the earliest non-empty AcceptStart among elections
    ''' whose ExecuteDay equals the selected date. It passes that start date, the selected election
    ''' date and the target date to the 異動者一覧 dialog. If no election qualifies, the start date stays
    ''' Date.MaxValue.
    ''' </summary>
    Private Sub cmd抹消者一覧_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd抹消者一覧.Click
        Dim str結果 As String = ""
        Dim dat指定抹消対象日 As Date

        dat指定抹消対象日 = Me.抹消対象日付取得(str結果)

        If str結果 <> "" Then
            Me.ShowInformationBox(Me, str結果)
        Else

            Module1.GetBarInf()
            Dim objElection() As ElectionData
            Dim dat移転開始日 As Date
            Dim dat表示対象日 As Date

            objElection = AppGlobal.Election.GetElectionDataArray()

            dat移転開始日 = Date.MaxValue
            dat表示対象日 = Me.選択執行日

            For inti = 0 To objElection.GetUpperBound(0)
                If objElection(inti).ExecuteDay = dat表示対象日 _
                   AndAlso objElection(inti).AcceptStart > Date.MinValue _
                   AndAlso objElection(inti).AcceptStart < dat移転開始日 Then

                    dat移転開始日 = objElection(inti).AcceptStart

                End If
            Next


            With My.Forms._06_異動者一覧
                .p_kDate = dat移転開始日
                .p_sDayVal = dat表示対象日
                .p_mDate = dat指定抹消対象日
                .ShowDialog(Me)
            End With

        End If

    End Sub

    ''' <summary>
    ''' Toggles the tick cell of the current row. An empty cell counts as unticked, so the first
    ''' double-click ticks it.
    ''' </summary>
    Private Sub dgv対象者_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv対象者.DoubleClick
        Dim cellCurrent As System.Windows.Forms.DataGridViewCell

        If dgv対象者.CurrentRow Is Nothing Then Exit Sub
        cellCurrent = dgv対象者.CurrentRow.Cells(0)

        cellCurrent.Value = Not CBool(cellCurrent.Value)


    End Sub

#End Region

#End Region
#End Region

#Region "◇◇◇構造体◇◇◇"
    ''' <summary>
    ''' Error result passed back by value. A default instance has Isエラー False and empty fields.
    ''' </summary>
    Private Structure stエラー情報
        Dim Isエラー As Boolean '戻り値としてTrue,Falseがどうか判定する
        Dim objEx As Exception
        Dim strSql As String
        Dim strメッセージ As String '表示するメッセージ
    End Structure

    ''' <summary>
    ''' One ticked elector as given to 更新メイン. int異動日 holds the yyyyMMdd transfer date and may be
    ''' replaced by 登録状況確認.
    ''' </summary>
    Private Structure st処理対象
        Dim str個人番号 As String
        Dim dat執行日 As Date
        Dim str名簿区分 As String
        Dim int異動日 As Integer
        Dim dat指定抹消対象日 As Date
        Dim str抹消対象転出等異動事由コード As String
        Dim strエラー内容 As String
    End Structure


#End Region
End Class
