''' <summary>
''' Empties the election data - voters, their moves and votes, the records kept per election day, the elections and
''' their day IDs - so that a new election starts from what the start-up initialisation (Login.valueInitialize,
''' Constituency.ChangeoverData) builds on: masters, settings, districts, host layouts and users, which stay. Runs only
''' after an administrator passes サーバー管理_パスワード確認, in one transaction on every database, and then ends the
''' program as the restore does, because the loaded elections and settings are stale.
''' </summary>
Public Class サーバー管理_初期化
    ''' <summary>Emptied in this order: rows that hang on a voter or an election day first, 選挙情報 last.</summary>
    Private ReadOnly m対象テーブル() As String = {"投票情報", "入場券返送情報", "署名簿情報", "一括登録４抹情報", "選挙人異動情報",
                                                  "選挙人台帳付帯情報", "選挙人台帳", "投票録投票者情報", "投票録集計情報", "投票録情報",
                                                  "投票立会人情報", "投票者数情報", "選挙情報"}
    ''' <summary>The 汎用マスタ rows behind 執行日IDマスタ, the IDs of the election days of 選挙情報.</summary>
    Private Const mstrID_執行日ID As String = "EXD00"
    Private Const mstr執行日IDマスタ As String = "執行日IDマスタ"
    Private mobjログ As Cホストデータ取り込みログ = Nothing

    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Call DisposeErrorBox()
    End Sub

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call InitializeErrorBox(Me, AppGlobal.System)
        lbl状態.Text = ""
        対象表示()
    End Sub

    ''' <summary>
    ''' 戻るボタン
    ''' </summary>
    Private Sub cmd戻る_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd戻る.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 初期化実行
    ''' </summary>
    Private Sub cmd実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd実行.Click
        Dim strメッセージ As String = "選挙人・投票・選挙のデータをすべて削除します。"
        strメッセージ = strメッセージ & vbCrLf & "削除したデータは元に戻せません。"
        strメッセージ = strメッセージ & vbCrLf & vbCrLf & "開始してよろしいですか？"
        If Not ShowQuestionBox(Me, strメッセージ, True) Then Return

        Using frm確認 As New サーバー管理_パスワード確認
            If frm確認.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
        End Using

        コントロールEnabled(False)
        Me.Cursor = Cursors.WaitCursor
        Dim blnOK As Boolean = False
        Try
            mobjログ = New Cホストデータ取り込みログ()
            If mobjログ.ファイル名指定初期設定("初期化", "") = False Then
                ShowErrorBox(AppGlobal.User, "初期化処理ログの出力でエラーが発生しました。" & vbCrLf & vbCrLf & mobjログ.エラー内容)
            Else
                mobjログ.単純ログ出力("開始：" & Now.ToLongTimeString & vbTab & "ユーザー：" & AppGlobal.User.UserID)
                blnOK = 初期化処理()
                mobjログ.単純ログ出力("終了：" & Now.ToLongTimeString & vbTab & If(blnOK, "正常", "中止（ロールバック）"))
            End If
        Finally
            mobjログ.ファイルClose()
            mobjログ = Nothing
            Me.Cursor = Cursors.Default
            コントロールEnabled(True)
        End Try

        If blnOK Then
            状態表示("初期化しました。")
            ShowInformationBox(Me, "初期化しました。" & vbCrLf & My.Resources.Title & " を終了します。")
            Me.Close()
            Login.mCloseFlg = True
            AppGlobal.LoginRef.Close()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the tables in order, then the 執行日IDマスタ rows, on every database (MdbJetDouble writes both files);
    ''' commits only when all succeeded. A table missing from the database is skipped.
    ''' </summary>
    Private Function 初期化処理() As Boolean
        Dim blnOK As Boolean = False
        Dim strSql As String = ""
        Dim stp処理 As String = "初期化の準備"
        Dim intCnt As Integer
        Dim int件数 As Integer
        Dim objTransaction() As System.Data.Common.DbTransaction = Nothing
        Dim objCommand() As System.Data.Common.DbCommand = Nothing

        pgb処理中.Maximum = m対象テーブル.Length + 1
        pgb処理中.Value = 0
        Try
            Dim blnテーブル有() As Boolean = AppGlobal.DB.HasTable(m対象テーブル)

            AppGlobal.DB.OpenConnection(False)
            objTransaction = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            objCommand = AppGlobal.DB.GetDataCommand
            For intCnt = 0 To objTransaction.Length - 1
                objCommand(intCnt).Transaction = objTransaction(intCnt)
            Next

            For intCnt = 0 To m対象テーブル.Length - 1
                stp処理 = m対象テーブル(intCnt) & "の削除"
                状態表示("初期化中　" & m対象テーブル(intCnt), True)
                If blnテーブル有(intCnt) Then
                    strSql = "DELETE FROM [" & m対象テーブル(intCnt) & "]"
                    int件数 = AppGlobal.DB.ExecuteCommandSql(objCommand, strSql)(0)
                    結果表示(intCnt, m対象テーブル(intCnt), "○", int件数)
                Else
                    結果表示(intCnt, m対象テーブル(intCnt), "－", 0)
                End If
            Next

            stp処理 = mstr執行日IDマスタ & "の削除"
            状態表示("初期化中　" & mstr執行日IDマスタ, True)
            strSql = "DELETE FROM [汎用マスタ] WHERE [ID] = @ID"
            For intCnt = 0 To objCommand.Length - 1
                Dim prmID As System.Data.Common.DbParameter = objCommand(intCnt).CreateParameter()
                prmID.ParameterName = "@ID"
                prmID.Value = mstrID_執行日ID
                objCommand(intCnt).Parameters.Clear()
                objCommand(intCnt).Parameters.Add(prmID)
                int件数 = AppGlobal.DB.ExecuteCommandSql(objCommand(intCnt), strSql)
                If intCnt = 0 Then 結果表示(m対象テーブル.Length, mstr執行日IDマスタ, "○", int件数)
            Next

            stp処理 = "初期化の確定"
            For intCnt = 0 To objTransaction.Length - 1
                objTransaction(intCnt).Commit()
            Next
            blnOK = True

        Catch ex As Exception
            mobjログ.単純ログ出力(stp処理 & "でエラーが発生しました。" & vbCrLf & "エラー内容：" & ex.ToString & vbCrLf & "エラーSQL：" & strSql)
            ShowErrorBox(AppGlobal.User, stp処理 & "でエラーが発生しました。" & vbCrLf & "初期化は行われませんでした。", ex, strSql)
            ' Rollback errors are ignored so that the first failure is the one reported.
            If objTransaction IsNot Nothing Then
                Try
                    For intCnt = 0 To objTransaction.Length - 1
                        objTransaction(intCnt).Rollback()
                    Next
                Catch exRollback As Exception
                End Try
            End If
            ' Nothing was deleted, so the marks of the tables done before the failure are taken back.
            対象表示()
        End Try

        If AppGlobal.DB.IsOpened Then AppGlobal.DB.CloseConnection(False)
        If objCommand IsNot Nothing Then
            For intCnt = 0 To objCommand.Length - 1
                objCommand(intCnt).Dispose()
            Next
        End If
        If objTransaction IsNot Nothing Then
            For intCnt = 0 To objTransaction.Length - 1
                objTransaction(intCnt).Dispose()
            Next
        End If

        Return blnOK
    End Function

    ''' <summary>
    ''' 対象テーブルをリストに表示
    ''' </summary>
    Private Sub 対象表示()
        lst処理結果.Items.Clear()
        lst処理結果.Items.AddRange(m対象テーブル)
        lst処理結果.Items.Add(mstr執行日IDマスタ)
    End Sub

    ''' <summary>
    ''' 処理結果をリストとログに表示
    ''' </summary>
    Private Sub 結果表示(ByVal intIndex As Integer, ByVal strテーブル As String, ByVal str結果 As String, ByVal int件数 As Integer)
        lst処理結果.Items(intIndex) = str結果 & " " & strテーブル & If(str結果 = "○", "（" & int件数 & "件）", "")
        mobjログ.単純ログ出力(str結果 & vbTab & strテーブル & vbTab & "件数：" & vbTab & int件数)
    End Sub

    ''' <summary>
    ''' コントロールの制御
    ''' </summary>
    Private Sub コントロールEnabled(ByVal blnEnabled As Boolean)
        cmd実行.Enabled = blnEnabled
        cmd戻る.Enabled = blnEnabled
    End Sub

    ''' <summary>
    ''' 状態欄に状態を表示しインジゲータを更新
    ''' </summary>
    Private Sub 状態表示(ByVal str状態 As String, Optional ByVal blnインジケーター更新 As Boolean = False)
        lbl状態.Text = str状態
        If blnインジケーター更新 AndAlso pgb処理中.Value < pgb処理中.Maximum Then
            pgb処理中.Value += 1
        End If
        Application.DoEvents()
    End Sub
End Class
