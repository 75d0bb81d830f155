' Configures and runs the automatic import of host transfer data, and routes its messages either
' to a log file or to dialog boxes. The settings button checks the on-screen fields, asks for
' confirmation, registers the settings record and keeps its pattern number in the tab's Tag. A run
' sets the status to running, starts a new log record with the start time, runs the batch step
' when a batch pattern is set, and runs the import only if the batch did not fail. It then sets
' the final status, registers the log record, closes the log and copies the log files into the
' run's save folder. The save and delete helpers copy or remove the source file and the batch
' output, recording which step failed.
Option Compare Text
Option Explicit On
Option Strict Off

Imports Mirenia.libCsv
Imports MR = Mirenia.My.Resources
Partial Public Class ホスト連携_データ取込Basis
    Inherits ホスト連携_Basis


    '----------------------------------------------------------------------
    '　定義
    '----------------------------------------------------------------------
    '未設定,0
    '手動,1
    '自動,2
    Protected Enum 手動自動区分enum
        未設定
        手動
        自動
    End Enum
    ''' <summary>
    ''' Only the value 自動 sends Error表示 and Information表示 output to the log file and makes
    ''' Question表示 answer yes without asking; 未設定 and 手動 both use dialog boxes.
    ''' </summary>
    Protected mint手動自動区分 As 手動自動区分enum
    '----------------------------------------------------------------------
    '　定義
    '----------------------------------------------------------------------
    Private Structure st取込データ情報
        Dim int読み込み行番号 As Integer
        Dim bln強制登録可 As Boolean
        Dim str論理エラー内容 As String
        Dim str項目別データ() As String
        Dim str項目別エラー() As Cホスト項目設定管理.st取込エラー
    End Structure
    '0,固定長
    '1,ＣＳＶ
    Private Enum ファイル形式Index
        固定長
        ＣＳＶ
    End Enum
    '0,あり
    '1,なし
    Private Enum 改行有無Index
        あり       '0,"改行あり"
        なし      '1,"改行なし"
    End Enum
    '0,Unicode
    '1,UnicodeBE
    '2,SJis
    '3,UTF 
    Private Enum 文字コードIndex
        Unicode
        UnicodeBE
        SJis
        UTF
    End Enum

    Private Enum 文字数バイト数
        文字数
        バイト数
    End Enum

    '未設定,0
    '新規,1
    '異動,2
    Protected Enum 新規異動区分enum
        未設定
        新規
        異動
    End Enum

    ''' <summary>
    ''' The aliases give the editable column range: 入力開始列 equals 先頭 (6) and 入力終了列 equals 該当値 (8), so
    ''' the range covers 先頭, 幅 and 該当値.
    ''' </summary>
    Private Enum col
        項目CD
        項目属性
        個別属性
        必須
        項目名
        型
        先頭
        幅
        該当値
        表示順
        ソート
        Null不可
        入力開始列 = 先頭
        入力終了列 = 該当値
    End Enum

    '----------------------------------------------------------------------
    '   コントロール定義
    '----------------------------------------------------------------------
    '自動取込
    Private mobj異動データ自動取込設定 As Cホスト連携_異動データ自動取込設定
    Private mobj異動データ自動取込ログ As Cホスト連携_異動データ自動取込ログ
    ''' <summary>
    ''' The log record for the current run. Its 自動取込開始日時 names the backup subfolder, and the
    ''' 取込ファイル保存先 set by 自動取込データ保存 is later the destination for the log copies.
    ''' </summary>
    Private mobj自動取込ログデータ As Cホスト連携_異動データ自動取込ログ.st異動データ自動取込ログ
    ''' <summary>
    ''' Read only after a run without errors, to choose between the 取込実行中止 and 取込実行完了 statuses.
    ''' </summary>
    Private mbln取込中止 As Boolean
    ''' <summary>
    ''' Created on demand by ログ初期化 and released by ログ終了, so each run after a close writes to a fresh
    ''' log object.
    ''' </summary>
    Private mobjログ As Cホストデータ取り込みログ
    ''' <summary>
    ''' These three paths are copied from the log object by ログ終了 before it is released, so ログコピー can
    ''' still use them afterwards.
    ''' </summary>
    Private パス_取込ログ As String
    Private パス_登録エラーログA As String
    Private パス_登録エラーログB As String

    '----------------------------------------------------------------------
    '   コントロール定義(CONTROL_BOTTOM)
    '----------------------------------------------------------------------
    '自動取込

    Friend WithEvents tabIdouJidou As System.Windows.Forms.TabPage
    Public WithEvents cmb自動_使用レイアウト As ControlBasisCombobox
    Public WithEvents cmb自動_執行日 As ControlBasisCombobox
    Public WithEvents cmb自動_バッチパターン As ControlBasisCombobox
    Friend WithEvents txt自動_異動データファイル As ControlBasisTextbox
    Friend WithEvents txt自動_異動データ監視フォルダ As ControlBasisTextbox
    Friend WithEvents txt自動_異動データ保存先 As ControlBasisTextbox
    ''' <summary>
    ''' 自動取込設定更新
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmd自動_設定更新_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd自動_設定更新.Click
        Dim blnErr As Boolean
        Dim objFoucs As Control
        Dim strメッセージ As String
        Dim strオペレーション As String
        Dim udtデータセット As Cホスト連携_異動データ自動取込設定.st異動データ自動取込設定
        Dim objValue As Object

        blnErr = False
        strメッセージ = ""
        strオペレーション = ""
        objFoucs = Nothing

        udtデータセット = New Cホスト連携_異動データ自動取込設定.st異動データ自動取込設定
        ' An empty Tag means no settings record is registered yet; this decides between the
        ' register and update wording below and is rewritten with the pattern number on success.
        udtデータセット.設定パターン番号 = tabIdouJidou.Tag.ToString
        udtデータセット.異動データファイル名 = txt自動_異動データファイル.Text.Trim
        ' Missing fields are collected into one message, one per line. objFoucs keeps the first
        ' missing field, so if the file name and the save folder are both empty, the message has
        ' two lines and focus goes to the file-name box.
        If udtデータセット.異動データファイル名 = "" Then
            If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
            strメッセージ = strメッセージ & "異動データファイル名を入力してください。"
            objFoucs = txt自動_異動データファイル
        End If
        udtデータセット.異動データ監視フォルダ = txt自動_異動データ監視フォルダ.Text.Trim
        If udtデータセット.異動データ監視フォルダ = "" Then
            If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
            strメッセージ = strメッセージ & "異動データ監視フォルダを入力してください。"
            If IsNothing(objFoucs) Then objFoucs = txt自動_異動データ監視フォルダ
        End If
        udtデータセット.異動データ保存先フォルダ = txt自動_異動データ保存先.Text.Trim
        If udtデータセット.異動データ保存先フォルダ = "" Then
            If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
            strメッセージ = strメッセージ & "異動データ保存先フォルダを入力してください。"
            If IsNothing(objFoucs) Then objFoucs = txt自動_異動データ保存先
        End If

        objValue = cmb自動_バッチパターン.SelectedValue
        ' No selection, or a value of zero or less such as "0", is stored as an empty string; the
        ' run and file helpers treat an empty pattern as "no batch step".
        If IsNothing(objValue) OrElse Val(objValue.ToString) <= 0 Then
            objValue = ""
        End If
        udtデータセット.実行バッチパターン番号 = objValue.ToString

        '取込対象名簿区分
        udtデータセット.取込対象名簿区分 = CType(cmb自動_執行日.SelectedValue, ElectionListKind).ToString("d")
        '取込対象執行日
        udtデータセット.取込対象執行日 = Strings.Left(cmb自動_執行日.Text, 13)

        objValue = cmb自動_使用レイアウト.SelectedValue
        If IsNothing(objValue) Then objValue = ""
        udtデータセット.使用レイアウト番号 = objValue.ToString
        ' Validation is reported only after every field has been read, so all missing entries are
        ' listed together and nothing is saved.
        If strメッセージ <> "" Then
            ShowInformationBox(Me, strメッセージ)
            objFoucs.Focus()
            Exit Sub
        End If

        If tabIdouJidou.Tag.ToString <> "" Then
            strメッセージ = "登録済みの自動取込設定データを表示されている内容で更新します。"
            strオペレーション = "更新"
        Else
            strメッセージ = "表示されている自動取込設定データを登録します。"
            strオペレーション = "登録"
        End If
        strメッセージ = strメッセージ & vbCrLf & "よろしいですか？"
        ' Declining the confirmation leaves the settings and the Tag unchanged.
        If ShowQuestionBox(Me, strメッセージ, True) = False Then
            strメッセージ = ""
            Exit Sub
        End If

        '自動取込設定データの登録
        blnErr = mobj異動データ自動取込設定.データ登録(udtデータセット, strメッセージ)
        If blnErr Then
            blnErr = mobj異動データ自動取込設定.データ検索()
        End If
        If Not blnErr Then
            ShowErrorBox(AppGlobal.User, mobj異動データ自動取込設定.エラー内容, mobj異動データ自動取込設定.発生例外, mobj異動データ自動取込設定.実行SQL)
            Exit Sub
        End If

        strメッセージ = "自動取込設定データを" & strオペレーション & "しました。"
        ShowInformationBox(Me, strメッセージ)

        tabIdouJidou.Tag = udtデータセット.設定パターン番号
    End Sub

    '----------------------------------------------------------------------
    '   処理名：自動取込データ保存
    '  機能概要：
    '  引数リスト：
    '  戻り値：True=正常終了/False=異常終了
    '----------------------------------------------------------------------
    Private Function 自動取込データ保存(ByRef strメッセージ As String) As Boolean

        ' True means success, matching the header's return convention.
        Dim blnErrReturn As Boolean
        Dim udtデータセット As Cホスト連携_異動データ自動取込設定.st異動データ自動取込設定
        Dim syncFile監視フォルダ As String
        Dim syncFile保存先 As String
        Dim strBackup先フォルダ As String
        Dim strログメッセージ As String

        blnErrReturn = False
        ' Works on the first loaded settings record, so the settings must already be loaded before
        ' this is called.
        udtデータセット = mobj異動データ自動取込設定.データ(0)
        syncFile監視フォルダ = ""
        syncFile保存先 = ""
        strBackup先フォルダ = ""
        strログメッセージ = ""
        ' strメッセージ is set before each step, so when an exception is caught the ByRef message names
        ' the step that failed and the log text shows its paths.
        Try
            With My.Computer.FileSystem
                strBackup先フォルダ = udtデータセット.異動データ保存先フォルダ

                'フォルダが存在しない場合は作成
                strメッセージ = "異動データ保存先フォルダの存在チェック"
                strログメッセージ = vbCrLf & vbTab & strBackup先フォルダ
                If .DirectoryExists(strBackup先フォルダ) = False Then
                    strメッセージ = "異動データ保存先フォルダの作成"
                    strログメッセージ = vbCrLf & vbTab & strBackup先フォルダ
                    .CreateDirectory(strBackup先フォルダ)
                    Information表示(strメッセージ & strログメッセージ)
                End If

                'フォルダが存在しない場合は作成
                strBackup先フォルダ = .CombinePath(udtデータセット.異動データ保存先フォルダ, AppGlobal.Format.ToGG(mobj自動取込ログデータ.自動取込開始日時, "yyyyMMdd_HHmmss"))
                mobj自動取込ログデータ.取込ファイル保存先 = strBackup先フォルダ
                strメッセージ = "異動データ保存先サブフォルダの作成"
                strログメッセージ = vbCrLf & vbTab & strBackup先フォルダ
                If .DirectoryExists(strBackup先フォルダ) = False Then
                    .CreateDirectory(strBackup先フォルダ)
                    Information表示(strメッセージ & strログメッセージ)
                End If

                syncFile監視フォルダ = .CombinePath(udtデータセット.異動データ監視フォルダ, udtデータセット.異動データファイル名)
                syncFile保存先 = .CombinePath(strBackup先フォルダ, udtデータセット.異動データファイル名)
                strメッセージ = "異動データ保存先サブフォルダへの異動データファイルのコピー"
                strログメッセージ = vbCrLf & vbTab & "コピー元：" & syncFile監視フォルダ
                strログメッセージ = strログメッセージ & vbCrLf & vbTab & "コピー先：" & syncFile保存先
                '処理実行
                .CopyFile(syncFile監視フォルダ, syncFile保存先)
                Information表示(strメッセージ & strログメッセージ)

                'バッチ変換する場合のみ、バッチ変換済みファイルをコピー
                If udtデータセット.実行バッチパターン番号 <> "" Then
                    strメッセージ = "異動データ保存先サブフォルダへのバッチ変換済みファイルのコピー"
                    ' The batch output path comes from the batch-destination text box, and the
                    ' file is copied under its own file name.
                    syncFile監視フォルダ = txtバッチOp変換先.Text
                    Dim strFileName As String = .GetName(txtバッチOp変換先.Text)
                    syncFile保存先 = .CombinePath(strBackup先フォルダ, strFileName)
                    strログメッセージ = vbCrLf & vbTab & syncFile監視フォルダ & vbCrLf & vbTab & syncFile保存先
                    '処理実行
                    .CopyFile(syncFile監視フォルダ, syncFile保存先)
                    Information表示(strメッセージ & strログメッセージ)
                End If

            End With

            blnErrReturn = True

        Catch ex As Exception
            ' 処理中にException
            strメッセージ = strメッセージ & "でエラーが発生しました。"
            Error表示(strメッセージ & strログメッセージ, ex)

        End Try

        Return blnErrReturn
    End Function

    '----------------------------------------------------------------------
    '   処理名：自動取込データ削除
    '  機能概要：
    '  引数リスト：
    '  戻り値：True=正常終了/False=異常終了
    '----------------------------------------------------------------------
    Private Function 自動取込データ削除(ByRef strメッセージ As String) As Boolean

        Dim blnErrReturn As Boolean
        Dim udtデータセット As Cホスト連携_異動データ自動取込設定.st異動データ自動取込設定
        Dim syncFile監視フォルダ As String
        Dim strログメッセージ As String

        blnErrReturn = False
        udtデータセット = mobj異動データ自動取込設定.データ(0)
        syncFile監視フォルダ = ""
        strログメッセージ = ""
        Try
            With My.Computer.FileSystem

                ' The source file is deleted first. If that fails, the Catch is reached before the
                ' batch output is touched.
                syncFile監視フォルダ = .CombinePath(udtデータセット.異動データ監視フォルダ, udtデータセット.異動データファイル名)
                strメッセージ = "監視フォルダ内の異動データファイルの削除"
                strログメッセージ = vbCrLf & vbTab & syncFile監視フォルダ
                '処理実行
                .DeleteFile(syncFile監視フォルダ)
                Information表示(strメッセージ & strログメッセージ)

                'バッチ変換する場合のみ、バッチ変換済みファイルを削除
                If udtデータセット.実行バッチパターン番号 <> "" Then
                    syncFile監視フォルダ = txtバッチOp変換先.Text
                    strメッセージ = "バッチ変換先ファイルの削除"
                    strログメッセージ = vbCrLf & vbTab & syncFile監視フォルダ
                    '処理実行
                    .DeleteFile(syncFile監視フォルダ)
                    Information表示(strメッセージ & strログメッセージ)
                End If
            End With

            blnErrReturn = True

        Catch ex As Exception
            ' 処理中にException
            strメッセージ = strメッセージ & "でエラーが発生しました。"
            Error表示(strメッセージ & strログメッセージ, ex)

        End Try

        Return blnErrReturn
    End Function

    '----------------------------------------------------------------------
    '   処理名：自動取込実行
    '----------------------------------------------------------------------
    Private Sub cmd自動更新実行_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd自動更新実行.Click

        Dim blnErrReturn As Boolean
        Dim strメッセージ As String
        Dim udtDBErr As バックアップリストア共通.stエラー情報
        Dim udtデータセット As Cホスト連携_異動データ自動取込設定.st異動データ自動取込設定

        strメッセージ = ""
        udtデータセット = mobj異動データ自動取込設定.データ(0)
        udtDBErr = New バックアップリストア共通.stエラー情報

        '************************************************************
        '* 取込中ステータスへの更新/自動取込ログ登録
        '************************************************************
        処理状態設定(Cホスト連携_異動データ自動取込設定.取込処理状態.取込実行中)
        ' A new record per run clears the previous run's fields, including 取込ファイル保存先, so ログコピー
        ' skips the copy when no save folder was set in this run.
        mobj自動取込ログデータ = New Cホスト連携_異動データ自動取込ログ.st異動データ自動取込ログ
        mobj自動取込ログデータ.自動取込開始日時 = Now

        '************************************************************
        '* バッチ処理
        '************************************************************
        If udtデータセット.実行バッチパターン番号 <> "" Then
            udtDBErr = バッチ実行処理()
        End If
        If udtDBErr.Isエラー Then
            strメッセージ = "バッチ実行エラーにより異動データ自動取込処理中止"
            Error表示(strメッセージ)
        Else
            udtDBErr = 取込実行処理()
            If udtDBErr.Isエラー Then
                strメッセージ = "取込処理エラーにより異動データ自動取込処理中止"
                Error表示(strメッセージ)
            End If
        End If

        ' Any error gives エラー発生; otherwise the abort flag picks 中止 or 完了. Error表示 has already set
        ' エラー発生 when the error was reported.
        If udtDBErr.Isエラー = False Then
            If mbln取込中止 = False Then
                処理状態設定(Cホスト連携_異動データ自動取込設定.取込処理状態.取込実行完了)
            Else
                処理状態設定(Cホスト連携_異動データ自動取込設定.取込処理状態.取込実行中止)
            End If
        Else
            処理状態設定(Cホスト連携_異動データ自動取込設定.取込処理状態.エラー発生)
        End If

        If udtDBErr.Isエラー = False Then
            mobj自動取込ログデータ.処理結果 = "処理完了"
        Else
            mobj自動取込ログデータ.処理結果 = "処理中断"
        End If
        mobj自動取込ログデータ.自動取込終了日時 = Now
        ' The confirmation state is stored as the numeric string of 未確認.
        mobj自動取込ログデータ.確認状態 = Cホスト連携_異動データ自動取込ログ.ログ確認状態enum.未確認.ToString("d")
        blnErrReturn = False
        With mobj異動データ自動取込ログ
            ' A failure to register the log is reported, but it does not change the status already
            ' set above.
            blnErrReturn = .データ登録(mobj自動取込ログデータ)
            If blnErrReturn = False Then
                strメッセージ = "異動データ自動取込ログデータの登録でエラーが発生しました。"
                strメッセージ = strメッセージ & vbCrLf & vbTab & "(" & .エラー内容 & ")"
                Error表示(strメッセージ, .発生例外, .実行SQL)
            End If
        End With
        ログ終了()
        ログコピー(パス_取込ログ, mobj自動取込ログデータ.取込ファイル保存先)
        ログコピー(パス_登録エラーログA, mobj自動取込ログデータ.取込ファイル保存先)
        ログコピー(パス_登録エラーログB, mobj自動取込ログデータ.取込ファイル保存先)

    End Sub

    Private Sub ログコピー(ByVal strCopy元パス As String, ByVal strCopy先フォルダ As String)

        ' An empty source path (no log file) or an empty destination folder skips the copy instead
        ' of failing.
        If strCopy元パス <> "" AndAlso strCopy先フォルダ <> "" Then
            Dim syncFile保存先 As String
            Dim strFileName As String

            With My.Computer.FileSystem
                strFileName = .GetName(strCopy元パス)
                syncFile保存先 = .CombinePath(strCopy先フォルダ, strFileName)
                '処理実行
                .CopyFile(strCopy元パス, syncFile保存先)
            End With
        End If

    End Sub

    Private Sub Error表示(ByVal strメッセージ As String, Optional ByRef objException As Exception = Nothing, Optional ByVal strSql As String = "")
        処理状態設定(Cホスト連携_異動データ自動取込設定.取込処理状態.エラー発生)
        ' The status is set to エラー発生 before the message is shown or logged. In automatic mode each
        ' entry is a timestamped line, with the exception message and SQL added on their own
        ' tab-indented lines.
        If mint手動自動区分 = 手動自動区分enum.自動 Then
            ログ初期化()
            Dim time As String = AppGlobal.Format.ToGG(Now, "HH:mm:ss")
            If Not IsNothing(objException) Then
                strメッセージ = strメッセージ & vbCrLf & vbTab & objException.Message
            End If
            If strSql <> "" Then
                strメッセージ = strメッセージ & vbCrLf & vbTab & strSql
            End If
            mobjログ.単純ログ出力(vbCrLf & time & " " & strメッセージ)
        Else
            ShowErrorBox(AppGlobal.User, strメッセージ, objException, strSql)
        End If
    End Sub

    Private Sub Information表示(ByVal strメッセージ As String)
        If mint手動自動区分 = 手動自動区分enum.自動 Then
            ログ初期化()
            Dim time As String = AppGlobal.Format.ToGG(Now, "HH:mm:ss")
            mobjログ.単純ログ出力(vbCrLf & time & " " & strメッセージ)
        Else
            ShowInformationBox(Me, strメッセージ)
        End If
    End Sub

    Private Function Question表示(ByVal strメッセージ As String, ByVal blnFocusOK As Boolean) As Boolean
        Dim ret As Boolean = True
        ' In automatic mode no question is shown and the result is always True, so steps that need
        ' confirmation go ahead unattended.
        If mint手動自動区分 <> 手動自動区分enum.自動 Then
            ret = ShowQuestionBox(Me, strメッセージ, blnFocusOK)
        End If
        Return ret
    End Function

    Private Sub ログ初期化()
        ' The object is created only once per run; it has no host data file name, and its encoding
        ' comes from 文字コード指定取得.
        If mobjログ Is Nothing Then
            mobjログ = New Cホストデータ取り込みログ
            With mobjログ
                .ホストデータファイル = ""
                .文字エンコーディング = 文字コード指定取得()
                .Is論理エラーログ出力 = True
            End With
        End If
    End Sub
    Private Sub ログ終了()
        If IsNothing(mobjログ) = False Then
            With mobjログ
                .ファイルClose()
                パス_取込ログ = .パス_取込ログ
                パス_登録エラーログA = .パス_登録エラーログA
                パス_登録エラーログB = .パス_登録エラーログB
            End With
            ' Releasing the object makes the next ログ初期化 create a new log, while the captured paths
            ' remain available for copying.
            mobjログ = Nothing
        End If
    End Sub

    Private Sub ホスト連携_データ取込Basis_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
    End Sub

End Class
