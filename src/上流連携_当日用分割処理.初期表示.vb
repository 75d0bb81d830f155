' Prepares the form in two stages. Load clears the edit flag, sets up the error box, locks the
' form under a wait cursor, clears the controls and deletes all work tables. Shown lists the
' target tables, runs the revision setup, loads the zip password when password zip mode is not
' MDB, sets the test-mode checkbox, and only then unlocks the form.
Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

    Private Sub Form_Load( _
                    ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load

        ' 初期化
        mIsEdit = False

        InitializeErrorBox(Me, AppGlobal.System)

        ' The form stays disabled until the end of Form_Shown, so the user cannot act before setup
        ' finishes.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        '20190204 作業用テーブル追加開始----------------------------------------------------------------
        '画面制御
        clearControls()
        '作業用テーブル削除
        deleteWorkMdbAll()
        '20190204 作業用テーブル追加终了----------------------------------------------------------------

    End Sub

    Private Sub Form_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Dim L_strSQL As String = String.Empty               'SQL文


        '対象テーブルの設定
        showTables()

        '20190225 追加処理開始 *********************************************************
        '分割解除
        '事前処理
        initializeRevision()
        '20190225 追加処理終了 *********************************************************

        'パスワード取得
        If AppGlobal.System.UsePasswordZip <> UsePasswordZipKind.MDB Then
            'パスワードzipを使用している

            '読込用SQL生成
            L_strSQL = String.Empty
            L_strSQL = "SELECT DataS FROM 汎用マスタ"
            ' Only the first matching row's DataS is used; if no row matches, TxtZipPass keeps its
            ' current text.
            L_strSQL += " WHERE ID = 'WKU00' AND CodeI = 17;"

            'パスワードファイル読込
            Dim dt As DataTable = Nothing
            Try
                dt = AppGlobal.DB.GetDataTable(L_strSQL)
                If dt.Rows.Count > 0 Then
                    '読込データが有る
                    Me.TxtZipPass.Text = GetString(dt.Rows(0)("DataS"))
                End If
            Catch ex As Exception
                ' The failed SQL is passed to the error box, and Form_Shown still goes on to
                ' unlock the form.
                Me.ShowErrorBox(AppGlobal.User, DatabaseOperateJet.SavingExt(False) & "ファイルのパスワード取得中にエラーが発生しました。", ex, L_strSQL)
                If Not dt Is Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If
            End Try
        End If

        'テストモードかチェック
        Me.ChkForTest.Checked = Me.GetTestInfo(True) = 1

        ' This undoes the lock set in Form_Load, in reverse order.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

End Class
