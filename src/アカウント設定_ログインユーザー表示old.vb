' Lists user accounts and lets the operator tick rows in the grid and delete them. Load disables
' the form and calls clearControls, which loads rows through getUserInformationData and fills the
' grid through showUserInformationData; Shown re-enables the form afterwards. Delete passes three
' checks in order (a row is ticked, the operator confirms, each ticked row is unchanged in the
' database), then deleteUserInformationData removes the rows in transactions and the grid is
' reloaded. mIsEdit is shared state: ticking a row sets it, and closing then asks for
' confirmation. Option Compare Text makes the string comparisons here case-insensitive.
Option Compare Text
Imports System.Data.Common

Public Class アカウント設定_ログインユーザー表示old
    Inherits 設定_Basis

    ' 状態管理データ
    Private mIsEdit As Boolean

    ' 対象ヴァリュー（ Z_CONTRACTOR / I_CONTRACTORの項目対応を参照 ）
    Private Const LEVEL_GUESTUSER As Integer = 0
    ''' <summary>
    ''' Level values read from group info; getLevelValueToMean maps them to the labels below, and
    ''' LEVEL_ADMINISTRATOR also filters the list query.
    ''' </summary>
    Private Const LEVEL_POWERUSER As Integer = 50
    Private Const LEVEL_MASTER As Integer = 90
    Private Const LEVEL_ADMINISTRATOR As Integer = 255
    Private Const LEVEL_NOSELECT As Integer = -100

    ''' <summary>
    ''' Both LEVEL_NOSELECT and any unlisted level show as an empty label.
    ''' </summary>
    Private Const MEAN_GUESTUSER As String = "投票受付のみ"
    Private Const MEAN_POWERUSER As String = "投票受付・不在"
    Private Const MEAN_MASTER As String = "全ての機能"
    Private Const MEAN_ADMINISTRATOR As String = "ＳＥ"
    Private Const MEAN_NOSELECT As String = ""

    ' その他IO管理情報
    Private mEleSave_wTable As DataTable

    ' 初期起動時
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' 初期値の設定
        mIsEdit = False

        ' エラーボックスの表示位置の調整
        InitializeErrorBox(Me, AppGlobal.System)

        ' --------------------
        ' 操作を受け付けない状態にする
        ' --------------------
        Enabled = False
        ' The form stays disabled with a wait cursor until Form_Shown reverses these three
        ' settings, so the grid loaded by clearControls cannot be used early.
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        UseWaitCursor = True

        ' --------------------
        ' 各コントロールの初期化
        ' --------------------
        Call clearControls()
    End Sub

    ' 表示が完了したら
    ' --------------------
    ' 操作を受け付ける状態にする
    ' --------------------
    Private Sub Form_Shown(ByVal sender As Object, _
                           ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Undoes the disabled, wait-cursor state set in Form_Load, in reverse order.
        UseWaitCursor = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Enabled = True
    End Sub
    ' 初期状態に遷移する Method
    Private Sub clearControls()

        Dim wIdx As Integer
        Dim wTable As DataTable

        ' --------------------
        ' 各コントロールの値を初期化する
        ' --------------------
        For wIdx = 0 To EditPanel.Controls.Count - 1
            ' Each child of EditPanel is tried first as a textbox and then as a combobox; a failed
            ' DirectCast throws, so any other control type falls through both Catch blocks and is
            ' left as it is.
            Try
                DirectCast(DirectCast(Me.EditPanel.Controls(wIdx), Object), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    DirectCast(DirectCast(Me.EditPanel.Controls(wIdx), Object), ControlBasisCombobox).SelectedIndex = -1
                Catch ex2 As Exception
                    ' 対象と違うものは無視
                End Try
            End Try
        Next

        ' データをビューに BIND
        wTable = getUserInformationData()

        ' Nothing means the database was unavailable or the query failed. Zero rows means nothing
        ' is visible. In both cases the form hides, informs and closes. mIsEdit is cleared before
        ' Close so FormClosing does not ask for confirmation.
        If (wTable Is Nothing) OrElse (wTable.Rows.Count() < 1) Then

            ' 情報はりません。
            Me.Hide()
            ShowInformationBox(Me, "一覧表示できるユーザー情報がありません。")
            mIsEdit = False
            Me.Close()
            Return

        End If

        ' Rebuilding the grid also clears every tick, because showUserInformationData sets column
        ' 5 back to False.
        Call showUserInformationData(wTable)

        ' 初期状態のコントロールにピントを設定
        Call AccountListDGV.Select()
        DeleteButton.Enabled = True

        ' --------------------
        ' 編集状態をクリアする
        ' --------------------
        mIsEdit = False

    End Sub

    ' 閉じるボタンが押されたら
    Private Sub CloseButton_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    ) Handles CloseButton.Click

        ' Close raises FormClosing, which may cancel it while edits are pending.
        Call Me.Close()
    End Sub

    ' 画面を閉じる場合
    Private Sub Form_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' ピントを移す（値の更新を確実にするため）
        Call CloseButton.Select()

        ' 編集状態を確認
        If mIsEdit Then
            ' If the operator declines, Cancel keeps the form open with its ticks intact.
            If Not (ShowQuestionBox(Me, "設定中の情報を反映せずに画面を閉じますか？", False)) Then
                e.Cancel = True
                Return
            End If
        End If
    End Sub

    ' ユーザー情報を取得する Method
    Private Function getUserInformationData( _
                                            Optional ByVal wUserID As String = Nothing, _
                                            Optional ByVal wUpdateTime As String = Nothing, _
                                            Optional ByVal wUpdateUser As String = Nothing _
                                        ) As System.Data.DataTable

        Dim wSQL As String
        Dim wData As DataTable

        ' データベースの存在と接続経路の存在を確認する
        If (AppGlobal.DB Is Nothing) Then _
            Return Nothing
        ' Nothing is returned here as well, and callers treat it the same as an empty result.
        If Not (AppGlobal.DB.IsCreated()) Then _
            Return Nothing

        ' --------------------
        ' 該当レコードの検索要求を作成する
        wSQL = "SELECT    [ユーザー情報].[ID]     AS [ID]     , [ユーザー情報].[グループ] AS [グループ], "
        wSQL &= " [グループ情報].[レベル] AS [レベル] , [ユーザー情報].[担当者名] AS [担当者名], "
        wSQL &= " [ユーザー情報].[UpdateTime] AS [UpdateTime], [ユーザー情報].[UpdateUser] AS [UpdateUser] "
        ' The LEFT JOIN keeps users whose group has no matching group-info row; their level comes
        ' back null.
        wSQL &= " FROM [ユーザー情報] LEFT JOIN [グループ情報] "
        wSQL &= " ON   [ユーザー情報].[グループ] = [グループ情報].[グループ] "
        ' With no ID (Nothing or an empty string, which VB's = treats as equal), the full list is
        ' built. For non-administrators, rows with level 255 are filtered out; under SQL null
        ' rules the "<>" test also drops rows whose level is null.
        If (wUserID = Nothing) Then

            ' 一覧表示 
            If (AppGlobal.User.IsAdministrator()) Then
            Else

                ' システムアドミニ以外は、システムアドミニ以外は、参照不可
                wSQL &= " WHERE [レベル] <> " & LEVEL_ADMINISTRATOR

            End If
            ' Sorting by group fixes the grid order, and the No column numbers rows in that order.
            wSQL &= " ORDER BY [ユーザー情報].[グループ] ASC ;"

        Else

            ' 該当検索

            wSQL &= " WHERE [ユーザー情報].[ID] = " & GetSqlStringValue(wUserID)
            ' The single-row lookup matches both ID and UpdateUser. An empty result therefore
            ' means the row is gone or its UpdateUser no longer equals what the grid showed;
            ' checkNowSaveData relies on this.
            wSQL &= " AND   [ユーザー情報].[UpdateUser] = " & GetSqlStringValue(wUpdateUser)
            wSQL &= " ; "
        End If

        ' 検索する
        wData = Nothing
        Try

            wData = AppGlobal.DB.GetDataTable(wSQL)

        Catch ex As Exception
            ' On failure the error is shown and Nothing is returned, so callers see the same
            ' result as "no data".
            Call ShowErrorBox(AppGlobal.User, "ユーザー情報の取得中にエラーが発生しました。", ex, wSQL)
            If (wData IsNot Nothing) Then
                Call wData.Dispose()
                wData = Nothing
            End If
        End Try

        Return wData
    End Function

    ' ユーザー情報を表示する Method
    Private Function showUserInformationData( _
                                                ByVal wTable As DataTable _
                                            ) As Boolean

        ' Setting RowCount to 0 first discards the old rows with their ticks and read-only flags
        ' before the grid is sized to the new table.
        Me.AccountListDGV.RowCount = 0
        Me.AccountListDGV.RowCount = wTable.Rows.Count()

        Dim wIdx As Integer
        Dim wEdit As DateTime

        For wIdx = 0 To Me.AccountListDGV.RowCount - 1

            ' No部の設定
            Me.AccountListDGV(0, wIdx).Value = String.Format("{0,3:000}", wIdx + 1)

            ' 選択部
            Me.AccountListDGV(1, wIdx).Value = Me.GetString(wTable.Rows(wIdx)("グループ"))
            Me.AccountListDGV(2, wIdx).Value = getLevelValueToMean(Me.GetInteger(wTable.Rows(wIdx)("レベル")))
            Me.AccountListDGV(3, wIdx).Value = Me.GetString(wTable.Rows(wIdx)("ID"))
            Me.AccountListDGV(4, wIdx).Value = Me.GetString(wTable.Rows(wIdx)("担当者名"))
            ' Column 5 is the delete tick; later methods read it with CBool, and every row starts
            ' unticked.
            Me.AccountListDGV(5, wIdx).Value = False

            ' 現在ログインしているユーザー自身の情報の場合には、削除対象になり得ないように、選択をロックする
            If AppGlobal.User.UserID = Me.GetString(wTable.Rows(wIdx)("ID")) Then

                ' The logged-in user's own row cannot be ticked, so that account can never be
                ' deleted from this screen.
                Me.AccountListDGV(5, wIdx).ReadOnly = True
            Else

                Me.AccountListDGV(5, wIdx).ReadOnly = False
            End If

            wEdit = Me.GetDate(wTable.Rows(wIdx)("UpdateTime"))
            ' Converting the date with & omits milliseconds, so they are appended as three digits:
            ' 7 ms gives "…:56.007".
            Me.AccountListDGV(6, wIdx).Value = wEdit & "." & String.Format("{0,3:000}", wEdit.Millisecond)
            Me.AccountListDGV(7, wIdx).Value = Me.GetString(wTable.Rows(wIdx)("UpdateUser"))

        Next

        Return True
    End Function

    ' レベルの判別結果を文字に変換する Method
    Private Function getLevelValueToMean(ByVal wLevel As Integer) As String

        ' Any level that matches no constant falls through to the empty string.
        Select Case wLevel
            Case LEVEL_GUESTUSER
                Return MEAN_GUESTUSER
            Case LEVEL_POWERUSER
                Return MEAN_POWERUSER
            Case LEVEL_MASTER
                Return MEAN_MASTER
            Case LEVEL_ADMINISTRATOR
                Return MEAN_ADMINISTRATOR
            Case LEVEL_NOSELECT
                Return MEAN_NOSELECT
        End Select
        Return String.Empty
    End Function

    ' 削除ボタンが押されたら
    Private Sub DeleteButton_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles DeleteButton.Click

        ' The three checks run in order: ticked rows, confirmation, freshness. Any failure returns
        ' with the grid and ticks unchanged.
        Dim wResult As Boolean

        ' エリア確認
        If Not (checkInputData()) Then _
            Return

        ' 一覧内に削除対象が含まれていない場合
        If Not (checkCanDelete()) Then _
            Return

        ' 現在の一覧内の情報が変化している場合

        If Not (checkNowSaveData()) Then _
            Return

        ' 操作を受け付けないようにする
        Enabled = False
        ' The form is locked during deletion and unlocked before the result is reported.
        Cursor = Cursors.WaitCursor
        UseWaitCursor = True

        ' 各情報を削除する Method
        wResult = deleteUserInformationData()

        ' 操作を受け付ける状態に戻す
        UseWaitCursor = False
        Cursor = Cursors.Default
        Enabled = True

        ' On failure the error was already shown inside deleteUserInformationData; the grid is
        ' reloaded either way, which clears all ticks.
        If (wResult) Then

            ' 削除完了メッセージ表示
            ShowInformationBox(Me, "指定したユーザー情報を削除しました。")
        End If

        ' コントロールの初期化
        Call clearControls()

        ' 編集状態をクリアする
        mIsEdit = False
    End Sub

    ' 画面上の入力エリアの値が正常かを確認する Method
    Private Function checkInputData() As Boolean

        Dim wIsChk As Boolean
        Dim wIdx As Integer

        ' 登録のための入力規則が正常であれば、順次実行
        wIsChk = False
        ' The scan stops at the first ticked row; one is enough to proceed.
        For wIdx = 0 To Me.AccountListDGV.RowCount - 1

            ' 削除対象にあるならば
            If CBool(Me.AccountListDGV(5, wIdx).Value) Then

                wIsChk = True
                Exit For
            End If
        Next

        ' 対象選択なしの場合
        If Not (wIsChk) Then
            ShowInformationBox(Me, "削除対象を指定してください。")
            ' Focus returns to the grid so the operator can tick a row.
            Me.AccountListDGV.Select()
            Return False
        End If

        ' 通常終了
        Return True
    End Function

    ' 削除して宜しいですか？
    Private Function checkCanDelete() As Boolean

        ' メッセージ表示
        If Not (ShowQuestionBox(Me, "指定したユーザー情報を全て削除します。↓削除して宜しいですか？", False)) Then _
            Return False

        Return True
    End Function

    ' 現在、一覧表示の情報が変化していないか？
    Private Function checkNowSaveData() As Boolean

        Dim wEnable As Boolean
        Dim wTable As DataTable
        Dim wIdx As Integer

        ' データベースの存在と接続経路の存在を確認する
        wEnable = Me.Enabled
        ' The previous Enabled value is saved and restored on every exit path, so the caller's
        ' locked or unlocked state is preserved.
        Me.Enabled = False

        If (AppGlobal.DB Is Nothing) Then

            ' データベースは存在しないので接続経路は存在しない
            Me.Enabled = wEnable
            Return False
        End If
        If Not (AppGlobal.DB.IsCreated()) Then

            ' データベースはまだ使用出来ない
            Me.Enabled = wEnable
            Return False
        End If

        ' --------------------
        wTable = Nothing

        ' Each ticked row is re-queried by its ID and UpdateUser columns; the first row not found
        ' stops the check.
        For wIdx = 0 To Me.AccountListDGV.RowCount - 1

            ' 該当行が削除対象かを確認する
            If CBool(Me.AccountListDGV(5, wIdx).Value) Then
                wTable = getUserInformationData( _
                                                 wUserID:=CStr(Me.AccountListDGV(3, wIdx).Value), _
                                                 wUpdateTime:=CStr(Me.AccountListDGV(6, wIdx).Value), _
                                                 wUpdateUser:=CStr(Me.AccountListDGV(7, wIdx).Value) _
                                                 )

                ' 該当情報の有無によって処理を切り替え
                If (wTable Is Nothing) OrElse (wTable.Rows.Count() < 1) Then

                    ' 情報はりません。
                    ShowInformationBox(Me, "該当する情報が変更されている可能性があります。↓この画面を閉じた後、↓状態を確認してください。")
                    ' The deletion is refused before any transaction is opened.
                    Me.Enabled = wEnable
                    Return False
                End If

            End If
        Next

        ' --------------------
        Me.Enabled = wEnable

        ' 全ての処理が終了した場合
        Return True
    End Function

    ' データベースへの接続を行い、処理を行う
    Private Function deleteUserInformationData( _
                                                ) As Boolean

        ' 一時格納場所
        Dim wResult As Boolean
        Dim wWriteSql As String
        Dim wWriteRowCount As Integer
        Dim wTranss() As DbTransaction
        Dim wComms() As DbCommand
        Dim wIdx As Integer
        Dim wIdx2 As Integer

        ' 戻り値の初期化
        wResult = True
        wWriteSql = String.Empty        ' 更新クエリ

        ' 一時格納場所の初期化
        wTranss = Nothing               ' トランザクション
        wComms = Nothing                ' コマンド

        ' Every step that can throw is inside this Try, so the commit/rollback and cleanup below
        ' always run.
        Try

            ' データベースを事前に「開く」
            AppGlobal.DB.OpenConnection(False)

            ' トランザクションを作成する
            wTranss = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Serializable)

            ' トランザクションが作成出来ればコマンドも生成
            wComms = AppGlobal.DB.GetDataCommand()
            ' Commands and transactions are paired by index. The command array must have at least
            ' as many elements as the transaction array, or the indexing throws into the generic
            ' Catch.
            For wIdx = 0 To wTranss.Length - 1
                wComms(wIdx).Transaction = wTranss(wIdx)
            Next

            ' 必要な回数、処理を実行する
            For wIdx = 0 To Me.AccountListDGV.RowCount - 1

                ' 該当行が削除対象かを確認する
                If CBool(Me.AccountListDGV(5, wIdx).Value) Then

                    wWriteSql = String.Empty
                    wWriteSql &= "DELETE FROM [ユーザー情報] "
                    ' The delete matches on ID alone; freshness was already checked by
                    ' checkNowSaveData.
                    wWriteSql &= " WHERE [ID]=" & GetSqlStringValue(CStr(Me.AccountListDGV(3, wIdx).Value))
                    wWriteSql &= " ; "

                    ' 必要分へ順次実行する
                    For wIdx2 = 0 To wTranss.Length - 1
                        ' 現在の行の削除を行う
                        wWriteRowCount = AppGlobal.DB.ExecuteCommandSql(wComms(wIdx2), wWriteSql)
                        ' Zero affected rows on any connection marks the whole run as failed and
                        ' skips the remaining connections for this row. Later ticked rows are
                        ' still attempted, but everything is rolled back below.
                        If (wWriteRowCount < 1) Then

                            ' 変更されている可能性
                            Call ShowErrorBox( _
                                                AppGlobal.User, _
                                                "該当するユーザー情報が変更されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。", _
                                                Nothing, _
                                                wComms(wIdx2) _
                                            )
                            ' 状況として記録だけしておく
                            wResult = False
                            Exit For
                        End If
                    Next
                End If
            Next

        Catch ex As MessageDialogErrorException

            ' ユーザー情報削除エラー
            Call ShowErrorBox( _
                            AppGlobal.User, _
                            "ユーザー情報の削除中にエラーが発生しました。", _
                            ex, _
                            wWriteSql _
                            )
            ' Any exception also forces a rollback of every transaction below.
            wResult = False

        Catch ex As Exception

            ' 上位で補足エラー
            Call ShowErrorBox( _
                            AppGlobal.User, _
                            "削除中にエラーが発生しました。", _
                            ex, _
                            wWriteSql _
                        )
            wResult = False
        End Try

        ' トランザクションを閉じる
        ' トランザクションは必ずCommit / Rollbackを行う必要がある
        Try

            ' All transactions are committed only if every delete succeeded; otherwise all are
            ' rolled back. wTranss is Nothing if the failure came before it was created.
            If (wTranss IsNot Nothing) Then
                For wIdx = 0 To wTranss.Length - 1
                    If wResult Then
                        wTranss(wIdx).Commit()
                    Else
                        wTranss(wIdx).Rollback()
                    End If
                Next
            End If

        Catch ex As Exception

            ' 上位で補足エラー
            Call ShowErrorBox(AppGlobal.User, "削除処理中にエラーが発生しました。", ex)
            ' A commit or rollback error is reported and turns the result into failure.
            wResult = False
        End Try

        ' 全ての仕事が終わった後、データベースを閉じる
        If AppGlobal.DB.IsOpened() Then AppGlobal.DB.CloseConnection(False)
        If wComms IsNot Nothing Then
            For wIdx = 0 To wComms.Length - 1
                wComms(wIdx).Dispose()
                wComms(wIdx) = Nothing
            Next
            wComms = Nothing
        End If
        If wTranss IsNot Nothing Then
            For wIdx = 0 To wTranss.Length - 1
                wTranss(wIdx).Dispose()
                wTranss(wIdx) = Nothing
            Next
            wTranss = Nothing
        End If

        ' 結果を反映
        Return wResult
    End Function

    Private Sub AccountListDGV_CellEndEdit(ByVal sender As Object, _
                                           ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles AccountListDGV.CellEndEdit

        ' Only finishing an edit in the tick column (5) marks the form as edited; clearControls
        ' and DeleteButton_Click reset the flag.
        If e.ColumnIndex = 5 Then _
            mIsEdit = True
    End Sub
End Class
