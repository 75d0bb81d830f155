' Restores the application's data from a chosen backup, either a plain .mdb file or a .zip archive
' that holds one. The run button validates the path, checks that a zip holds the expected entry,
' asks for confirmation and opens a log file. It then copies or extracts the backup into the
' working file BackupWk.mdb beside the executable. For SQL Server it copies each table from that
' file into the server; otherwise it copies the file over the path held in サーバー接続文字列, and on
' success the whole application closes. The shared fields mstr処理時間 and mobjログ collect the step
' times and log lines for one run, and Option Compare Text makes "=" string comparisons here
' ignore case.
Option Compare Text

Imports System.IO
Imports System.Text
Imports System.Data.Common

Public Class サーバー管理_リストア
    ''' <summary>
    ''' Timestamped step lines for the current run, one per line with a tab after the time; it is
    ''' reset at the start of each restore and shown in txt処理時間 afterwards.
    ''' </summary>
    Dim mstr処理時間 As String = ""
    ''' <summary>
    ''' Created in Form_Load and used for unzipping, the zip password, the server connection string
    ''' and the server table check.
    ''' </summary>
    Dim mobj共通 As バックアップリストア共通 = Nothing
    ''' <summary>
    ''' Only non-Nothing while a restore is running; RestoreToServer, MtoS_共通's caller and
    ''' outputErrorLog write to it, so they must run only inside that window.
    ''' </summary>
    Private mobjログ As Cホストデータ取り込みログ = Nothing

    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles Me.Disposed
        ' Pairs with the InitializeErrorBox call in Form_Load.
        Call DisposeErrorBox()
    End Sub

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call InitializeErrorBox(Me, AppGlobal.System)
        mobj共通 = New バックアップリストア共通

        lbl状態.Text = ""
        ' The default path ends with a backslash, which バックアップ先チェック rejects, so a file must still
        ' be chosen or typed.
        txtファイル.Text = My.Application.Info.DirectoryPath & "\"

        optMdb.Checked = True

    End Sub

    ''' <summary>
    ''' 戻るボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmd戻る_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd戻る.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 参照ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmd参照_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd参照.Click
        Dim strフォルダ As String
        Dim strファイル As String = ""
        Dim strエラー As String

        strフォルダ = ""
        strエラー = ""

        ' A typed folder is used as it is; otherwise the folder part of the typed file path seeds
        ' the dialog.
        If Directory.Exists(txtファイル.Text) Then
            strフォルダ = txtファイル.Text
        Else
            strフォルダ = Path.GetDirectoryName(txtファイル.Text)
        End If

        If ファイル参照(optMdb.Checked, strフォルダ, strファイル, strエラー) Then
            txtファイル.Text = strファイル
        Else
            ' A cancelled dialog returns False with strエラー still empty, so cancelling shows no
            ' message.
            If strエラー <> "" Then
                ShowErrorBox(AppGlobal.User, "ファイル指定時にエラーが発生しました" & vbCrLf & "(" & strエラー & ")")
            End If
        End If
    End Sub

    ''' <summary>
    ''' ファイル参照のダイアログを開いてファイルのフルパスを返す
    ''' </summary>
    ''' <param name="blnMDB"></param>
    ''' <param name="str保存先フォルダー"></param>
    ''' <param name="str保存ファイル名"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ファイル参照(ByVal blnMDB As Boolean, _
                                  ByVal str保存先フォルダー As String, _
                                  ByRef str保存ファイル名 As String, _
                                  ByRef strエラー情報 As String) As Boolean
        Dim blnReturn As Boolean = False

        Dim DlgOpen As New OpenFileDialog
        With DlgOpen
            .FileName = str保存ファイル名
            ' An empty folder falls back to the application directory.
            If str保存先フォルダー.Length <> 0 Then
                .InitialDirectory = str保存先フォルダー
            Else
                .InitialDirectory = My.Application.Info.DirectoryPath & "\"
            End If

            .Filter = "ＭＤＢファイル(*.mdb)|*.mdb|ＺＩＰファイル(*.zip)|*.zip|すべてのファイル(*.*)|*.*"
            ' Filter index 1 shows .mdb files and index 2 shows .zip files, matching the selected
            ' option button.
            .FilterIndex = IIf(blnMDB, 1, 2)
            .Title = "リストアするファイルを選択してください"

            .RestoreDirectory = True
            .CheckFileExists = True
            .CheckPathExists = True
            ' The out parameter changes only when the user confirms with OK; a cancel leaves it as
            ' passed.
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                str保存ファイル名 = .FileName
                blnReturn = True
            End If
        End With

        Return blnReturn
    End Function

    ''' <summary>
    ''' リストア実行
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmd実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd実行.Click
        Dim blnOK As Boolean = True                                     '// エラーなしを初期値とする

        Dim blnExec As Boolean

        Dim stcエラー As バックアップリストア共通.stエラー情報 = Nothing

        Dim strメッセージ As String = ""

        Dim strバックアップファイル As String
        Dim str一時MDB As String
        Dim str一時Zip As String

        Dim stp処理 As String = ""

        ' Both working files have fixed names in the application directory, so each run overwrites
        ' or deletes the previous run's files.
        str一時MDB = My.Application.Info.DirectoryPath & "\BackupWk.mdb"
        str一時Zip = My.Application.Info.DirectoryPath & "\BackupWk.Zip"

        strバックアップファイル = ""

        Dim strバックアップフォルダ As String = ""
        Dim strバックアップファイル名 As String = ""
        Dim strバックアップ拡張子 As String = ""

        ' The 0 converts to False; the unzip calls below set this flag, and the code reads it
        ' afterwards.
        Dim Bl_ZipHanni_Bar As Boolean = 0
        lst処理結果.Items.Clear()
        pgb処理中.Value = 0

        ' On success the three ByRef values hold the folder with its trailing separator, the name
        ' without extension, and ".mdb" or ".zip".
        strメッセージ = バックアップ先チェック(strバックアップフォルダ, strバックアップファイル名, strバックアップ拡張子)

        If strメッセージ <> "" Then
            ShowInformationBox(Me, strメッセージ)
            txtファイル.Focus()
            blnOK = False
        End If

        If blnOK AndAlso optZip.Checked Then
            ' The flag read after this call decides whether the archive holds an entry named after
            ' the file; for example data.zip must contain data.MDB. No destination or password is
            ' passed here.
            stcエラー = mobj共通.Zip解凍(strバックアップフォルダ & strバックアップファイル名 & strバックアップ拡張子, _
                                               strバックアップファイル名 & ".MDB", _
                                               Bl_ZipHanni_Bar, "", "")
            If stcエラー.Isエラー Then
                ShowErrorBox(AppGlobal.User, stcエラー.strメッセージ, stcエラー.objException)
                blnOK = False
            ElseIf Bl_ZipHanni_Bar = False Then
                strメッセージ = "指定のＺｉＰファイル内にはバックアップしたＭＤＢファイルがありません。"
                ShowInformationBox(Me, strメッセージ)
                blnOK = False
            End If
        End If

        If blnOK Then
            strメッセージ = "指定のファイルからリストアします。"
            strメッセージ = strメッセージ & vbCrLf & vbCrLf & "開始してよろしいですか？"

            blnExec = ShowQuestionBox(Me, strメッセージ, True)
            If blnExec Then
                コントールEnabled(False)
                Me.Cursor = Cursors.WaitCursor

                strメッセージ = ""

                Try

                    ' The log is opened before any file is touched, and a failure here stops the
                    ' run before the working files change.
                    mobjログ = New Cホストデータ取り込みログ()
                    With mobjログ
                        If .ファイル名指定初期設定("リストア", "") = False Then
                            strメッセージ = "リストア処理ログの出力でエラーが発生しました。"
                            strメッセージ = strメッセージ & vbCrLf & vbCrLf & .エラー内容
                            ShowErrorBox(AppGlobal.User, strメッセージ)
                            strメッセージ = ""
                            blnOK = False
                        Else
                            .単純ログ出力("バックアップファイル：" & strバックアップフォルダ & strバックアップファイル名 & strバックアップ拡張子)
                            .単純ログ出力("開始：" & Now.ToLongTimeString)
                        End If
                    End With

                    If blnOK Then
                        stp処理 = "作業用ＭＤＢの削除"
                        ' Removes a working MDB left by an earlier run before it is recreated.
                        If System.IO.File.Exists(str一時MDB) Then
                            System.IO.File.Delete(str一時MDB)
                        End If

                        mstr処理時間 = ""
                        mstr処理時間 += Now.ToLongTimeString & vbTab & " 指定ファイル　コピー" & vbCrLf
                        If optZip.Checked Then
                            ' The archive is copied to the working zip first, so extraction reads
                            ' only the copy and never the chosen file.
                            FileCopy(strバックアップフォルダ & strバックアップファイル名 & strバックアップ拡張子, str一時Zip)

                            stp処理 = "ＺＩＰファイルの解凍"
                            状態表示("")
                            mstr処理時間 += Now.ToLongTimeString & vbTab & " 指定ファイル　解凍" & vbCrLf

                            Dim strZipファイル As String = strバックアップファイル名 & ".MDB"
                            ' Extracts into the application directory as BackupWk.mdb, the same
                            ' path as str一時MDB, so both branches leave the data in one working
                            ' file.
                            stcエラー = mobj共通.Zip解凍(str一時Zip, _
                                                        strZipファイル, _
                                                        Bl_ZipHanni_Bar, _
                                                        My.Application.Info.DirectoryPath, _
                                                        "BackupWk.mdb", _
                                                        mobj共通.Zipパスワード取得())
                            If stcエラー.Isエラー Then
                                ShowErrorBox(AppGlobal.User, stcエラー.strメッセージ, stcエラー.objException)
                                blnOK = False
                            End If

                        Else
                            stp処理 = "作業用ＭＤＢの作成"
                            FileCopy(strバックアップフォルダ & strバックアップファイル名 & strバックアップ拡張子, str一時MDB)
                        End If
                    End If

                    If blnOK Then
                        ' For SQL Server the tables are copied row by row; otherwise サーバー接続文字列 is
                        ' used as a file path and the working MDB replaces that file.
                        If mobj共通.IsSqlServer Then
                            stp処理 = "作業用ＭＤＢからのデータコピー"
                            blnOK = RestoreToServer(str一時MDB, strメッセージ)
                        Else
                            stp処理 = "作業用ＭＤＢからのコピー"
                            FileCopy(str一時MDB, mobj共通.サーバー接続文字列)
                            strメッセージ = "リストアしました。"
                            blnOK = True
                        End If
                    End If

                    ' The working files are deleted only after success, so after a failure they
                    ' stay in the application directory.
                    If blnOK Then
                        If System.IO.File.Exists(str一時MDB) Then
                            System.IO.File.Delete(str一時MDB)
                        End If

                        If System.IO.File.Exists(str一時Zip) Then
                            System.IO.File.Delete(str一時Zip)
                        End If
                    End If

                    状態表示("")
                    Me.Cursor = Cursors.Default

                Catch ex As Exception
                    ' The message is cleared so a failed step shows only its error box and never
                    ' the closing notice below.
                    Me.Cursor = Cursors.Default

                    strメッセージ = ""
                    Call ShowErrorBox(AppGlobal.User, stp処理 & "でエラーが発生しました。", ex)
                Finally
                    ' Runs on success, failure or exception, so the log always gets its end time
                    ' and is closed.
                    mobjログ.単純ログ出力("終了：" & Now.ToLongTimeString)
                    mobjログ.ファイルClose()
                    mobjログ = Nothing
                    コントールEnabled(True)
                End Try

                txt処理時間.Text = mstr処理時間

                If strメッセージ <> "" Then
                    ' A Boolean compared with Nothing is compared with False, so this branch shows
                    ' the message alone when the restore failed.
                    If blnOK = Nothing Then
                        ShowInformationBox(Me, strメッセージ)
                    Else
                        ' After a successful restore the message tells the user the application
                        ' will end, then this form and the login form are closed with
                        ' Login.mCloseFlg set first.
                        Dim strMessage As String = ""
                        strMessage = strメッセージ & vbCrLf & My.Resources.Title & " を終了します。"
                        ShowInformationBox(Me, strMessage)

                        Me.UseWaitCursor = False
                        Me.Cursor = Cursors.Default
                        Me.Enabled = True

                        Me.Close()

                        Login.mCloseFlg = True
                        AppGlobal.LoginRef.Close()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' コントロールの制御
    ''' </summary>
    ''' <param name="blnEnabled"></param>
    ''' <remarks></remarks>
    Private Sub コントールEnabled(ByVal blnEnabled As Boolean)
        ' Disabled for the whole run so the buttons and the file type group cannot start a second
        ' restore or change the option mid-run.
        cmd参照.Enabled = blnEnabled
        cmd実行.Enabled = blnEnabled
        cmd戻る.Enabled = blnEnabled
        GrpFileType.Enabled = blnEnabled
    End Sub

    ''' <summary>
    ''' 指定のバックアップ先をチェック
    ''' </summary>
    ''' <param name="strバックアップフォルダ"></param>
    ''' <param name="strバックアップファイル"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function バックアップ先チェック(ByRef strバックアップフォルダ As String, _
                                            ByRef strバックアップファイル As String, _
                                            ByRef strバックアップ拡張子 As String) As String
        Dim strエラー As String = ""

        Dim strPutPath As String = ""
        Dim strフォルダ As String = ""
        Dim strファイル As String = ""
        Dim str拡張子 As String = ""

        ' Every rejected path returns a non-empty message, and the ByRef values are written only
        ' when all checks pass.
        strPutPath = txtファイル.Text.Trim

        If strPutPath = "" Then
            strエラー = "リストアするファイルを指定してください。"

        ElseIf strPutPath.EndsWith("\") Then
            strエラー = "リストアするファイルを指定してください。"

        ElseIf Directory.Exists(strPutPath) Then
            strエラー = "リストアするファイルを指定してください。"

        Else
            ' Either slash counts as the separator; a position below 2 such as "\x" (0) or "C:x"
            ' (-1) has no usable folder and is rejected.
            Dim pos As Integer = strPutPath.LastIndexOfAny({"\"c, "/"c})
            If pos < 2 Then
                strエラー = "リストアするファイルを指定してください。"
            Else
                ' The folder keeps its trailing separator, so folder, name and extension can be
                ' joined without adding one.
                strフォルダ = strPutPath.Substring(0, pos + 1)

                If Not Directory.Exists(strフォルダ) Then
                    strエラー = "指定のフォルダは存在しません。"

                Else
                    strファイル = strPutPath.Substring(pos + 1)

                    ' A name without a dot gets the extension of the selected option, and the
                    ' completed path is written back; for example C:\bk\data with Zip selected
                    ' becomes C:\bk\data.zip.
                    If strファイル.IndexOf(".") < 0 Then
                        If optMdb.Checked Then
                            str拡張子 = ".mdb"
                        Else
                            str拡張子 = ".zip"
                        End If
                        strファイル = strファイル & str拡張子
                        txtファイル.Text = strフォルダ & strファイル
                    Else
                        ' Only the last four characters are taken, so "a.b" yields "a.b" and is
                        ' rejected below as neither .mdb nor .zip.
                        str拡張子 = Strings.Right(strファイル, 4).ToLower
                    End If

                    If str拡張子 = ".mdb" OrElse str拡張子 = ".zip" Then
                        strファイル = strファイル.Substring(0, (strファイル.Length - 4))
                        If Not System.IO.File.Exists(strフォルダ & strファイル & str拡張子) Then
                            strエラー = "指定のファイは存在しません。"
                        Else
                            strバックアップフォルダ = strフォルダ
                            strバックアップファイル = strファイル

                            strバックアップ拡張子 = str拡張子

                            ' The option buttons are set to match the extension actually found,
                            ' which decides the zip or mdb path in the restore.
                            optMdb.Checked = (str拡張子 = ".mdb")
                            optZip.Checked = (str拡張子 = ".zip")
                        End If

                    Else
                        strエラー = "MDBファイルまたはZIPファイルを指定してください。"
                    End If
                End If
            End If
        End If

        Return strエラー
    End Function

    ''' <summary>
    ''' 状態欄に状態を表示しインジゲータを更新
    ''' </summary>
    ''' <param name="str状態"></param>
    ''' <param name="blnインジケーター更新"></param>
    ''' <remarks></remarks>
    Private Sub 状態表示(ByVal str状態 As String, _
                                Optional ByVal blnインジケーター更新 As Boolean = False)
        lbl状態.Text = str状態

        If blnインジケーター更新 Then
            ' Each call with True advances the bar by one, so it must not be called more often
            ' than the Maximum set by RestoreToServer.
            pgb処理中.Value += 1
        End If

        ' Lets the form repaint during the long synchronous restore so status and progress stay
        ' visible.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Microsoftサーバーにリストア
    ''' </summary>
    ''' <param name="strバックアップMDB"></param>
    ''' <param name="strメッセージ"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RestoreToServer(ByVal strバックアップMDB As String, _
                                       ByRef strメッセージ As String) As Boolean
        ' Serves as the stage flag: the table copy below runs only if opening the MDB, reading its
        ' tables and the server table check all succeed.
        Dim blnReturn As Boolean = False

        Dim intテーブル数 As Integer = 0
        Dim intエラー数 As Integer = 0

        Dim strテーブルList() As String = Nothing
        Dim strテーブル名 As String = ""

        Dim intリストア件数 As Integer = 0

        Dim stcエラー As バックアップリストア共通.stエラー情報 = Nothing

        Dim objCMD As New System.Data.OleDb.OleDbCommand()

        Dim objMdb As New clsOperateMDB

        Dim wCommand As DbCommand()
        Dim strメッセージ2 As String = ""

        blnReturn = objMdb.OpenConnection(strバックアップMDB)
        If Not blnReturn Then
            strメッセージ = "作業用ＭＤＢのＯＰＥＮでエラーが発生しました。" & vbCrLf & vbCrLf & objMdb.ErrorMessage
        Else
            Dim strエラー処理 As String

            strエラー処理 = "ＭＤＢ内テーブル情報取得"

            ' objCMD runs on the working MDB's connection and is reused later by MtoS_共通 for the
            ' INSERT statements.
            objCMD.Connection = objMdb.mConnection
            mstr処理時間 += Now.ToLongTimeString & vbTab & strエラー処理 & vbCrLf
            Dim strlisttbl As List(Of String) = Nothing
            stcエラー = getTableListInMDB(objCMD, strlisttbl)

            If stcエラー.Isエラー Then
                blnReturn = False
                strメッセージ = "リストアできませんでした。" _
                                & "（" & strエラー処理 & "エラー）" _
                                & vbCrLf & vbCrLf & stcエラー.strメッセージ
                outputErrorLog(strエラー処理, stcエラー)
            ElseIf strlisttbl.Count = 0 Then
                blnReturn = False
                strメッセージ = "リストアできませんでした。" _
                                & "（指定のＭＤＢ内にリストア対象のテーブルがありません。）"
                ' Copies the message into the error record so outputErrorLog writes it.
                stcエラー.strメッセージ = strメッセージ
                outputErrorLog(strエラー処理, stcエラー)
            Else
                'テーブル名のリスト化
                strテーブルList = strlisttbl.ToArray()

                strエラー処理 = "テーブル存在チェック"
                mstr処理時間 += Now.ToLongTimeString & vbTab & strエラー処理 & vbCrLf
                ' The whole name array is passed to the server table check before the copy loop
                ' reads it.
                stcエラー = mobj共通.テーブル存在チェック(strテーブルList)
                If Not stcエラー.Isエラー Then
                    blnReturn = True
                Else
                    blnReturn = False

                    strメッセージ = "リストアできませんでした。" _
                                    & "（" & strエラー処理 & "エラー）" _
                                    & vbCrLf & vbCrLf & stcエラー.strメッセージ
                    outputErrorLog(strエラー処理, stcエラー)

                End If

            End If

        End If

        If Not blnReturn Then
        Else
            ' Reached only when every check above succeeded; the server connection is opened here
            ' and closed again before this branch ends.
            mstr処理時間 += Now.ToLongTimeString & vbTab & " ＭＤＢ　Ｏｐｅｎ" & vbCrLf

            wCommand = Nothing

            AppGlobal.DB.OpenConnection(False)
            ' Only the first command in the returned array is used, for the TRUNCATE statements.
            wCommand = AppGlobal.DB.GetDataCommand

            ' Maximum counts every entry, but only entries marked with ● advance the bar, so it
            ' never goes past its Maximum.
            pgb処理中.Maximum = strテーブルList.Length
            pgb処理中.Value = 0
            strメッセージ2 = ""

            For intCount As Integer = 0 To strテーブルList.Length - 1

                strテーブル名 = strテーブルList(intCount)
                ' Only names starting with ● at this point are restored, with the marker removed;
                ' other entries are skipped without a log line.
                If strテーブル名.StartsWith("●") Then
                    strテーブル名 = strテーブル名.Substring(1)

                    strメッセージ2 = vbTab & "開始：" & vbTab & Now.ToLongTimeString()
                    stcエラー = MtoS_共通(wCommand(0), objCMD, strテーブル名, intリストア件数)

                    strメッセージ2 = strメッセージ2 & vbTab & "終了：" & vbTab & Now.ToLongTimeString()
                    strメッセージ2 = strメッセージ2 & vbTab & strテーブル名
                    strメッセージ2 = strメッセージ2 & vbTab & "件数：" & vbTab & intリストア件数.ToString
                    ' A failed table is counted and logged with its message, exception and SQL,
                    ' and the loop goes on to the next table.
                    If Not stcエラー.Isエラー Then
                        intテーブル数 += 1
                    Else
                        intエラー数 += 1
                        strメッセージ2 &= vbCrLf
                        strメッセージ2 &= stcエラー.strメッセージ & vbCrLf
                        strメッセージ2 &= "エラー内容：" & stcエラー.objException.ToString() & vbCrLf
                        strメッセージ2 &= "エラーSQL：" & stcエラー.strエラーSql & vbCrLf
                    End If
                    mobjログ.単純ログ出力(strメッセージ2)
                End If
            Next intCount

            strメッセージ2 = vbCrLf & "リストア正常テーブル数：" & intテーブル数.ToString
            strメッセージ2 &= vbCrLf & "リストア異常テーブル数：" & intエラー数.ToString
            mobjログ.単純ログ出力(strメッセージ2)

            ' At least one restored table counts as success; for example 3 marked tables with 1
            ' failure return True with the partial message, while 0 successes return False.
            If intテーブル数 = 0 Then
                blnReturn = False
                strメッセージ = "リストアできませんでした。"
            Else
                blnReturn = True

                If intエラー数 <> 0 Then
                    strメッセージ = "一部のテーブルのリストアができませんでした。"
                Else
                    strメッセージ = "全テーブルをリストアしました。"
                End If
            End If

            mstr処理時間 += Now.ToLongTimeString & vbTab & " ＭＤＢ　Ｃｌｏｓｅ" & vbCrLf

            If AppGlobal.DB.IsOpened Then
                AppGlobal.DB.CloseConnection(False)
            End If

            ' The command array exists only if the server branch ran, hence the Nothing check
            ' before disposing each command.
            If Not wCommand Is Nothing Then
                For intCount As Integer = 0 To wCommand.Length - 1
                    wCommand(intCount).Dispose()
                    wCommand(intCount) = Nothing
                Next intCount
                wCommand = Nothing
            End If
        End If

        ' The working MDB connection is closed and disposed whatever happened above, including
        ' when it never opened.
        objMdb.CloseConnection()
        objMdb.Dispose()
        objMdb = Nothing

        Return blnReturn
    End Function

    ''' <summary>
    ''' リストア処理（Access環境）
    ''' </summary>
    Private Function MtoS_共通(ByRef wCommand As DbCommand, ByRef objCMD As System.Data.OleDb.OleDbCommand, _
        ByVal strテーブル名 As String, ByRef intリストア件数 As Integer) As バックアップリストア共通.stエラー情報

        Dim objエラー情報 As バックアップリストア共通.stエラー情報 = Nothing
        Dim intRet As Integer

        Dim strエラー処理 As String = ""

        Dim sql As New StringBuilder
        ' Reset first so a failed insert reports 0 rows.
        intリストア件数 = 0

        状態表示("リストア中　" & strテーブル名, True)
        Try
            mstr処理時間 += Now.ToLongTimeString & vbTab & "削除 " & strテーブル名 & vbCrLf
            strエラー処理 = strテーブル名 & "データの削除"

            With sql
                .Length = 0
                ' Runs on the server command and empties the server table before the insert, so a
                ' failed insert leaves that table without its old rows; a name such as a]b is
                ' written [a]]b] to escape the bracket.
                .Append("TRUNCATE TABLE [" & strテーブル名.Replace("]", "]]") & "]")
            End With
            wCommand.CommandText = sql.ToString
            ' The 180-second timeout is set only on the server command; objCMD keeps its own
            ' timeout for the insert.
            wCommand.CommandTimeout = 180
            intRet = wCommand.ExecuteNonQuery()

            With sql
                .Length = 0
                .Append("INSERT INTO ")
                .Append("[")
                ' The statement is run by the MDB connection, which reads the local table and
                ' writes into the table reached through the bracketed connection string.
                .Append(mobj共通.サーバー接続文字列)
                .Append("].[" & strテーブル名.Replace("]", "]]") & "]")
                .Append(" SELECT * FROM [" & strテーブル名.Replace("]", "]]") & "]")
            End With

            mstr処理時間 += Now.ToLongTimeString & vbTab & "開始 " & strテーブル名 & vbCrLf
            objCMD.CommandText = sql.ToString
            ' Updated before each step so the catch below names the step that failed, delete or
            ' restore.
            strエラー処理 = strテーブル名 & "データのリストア"

            intリストア件数 = objCMD.ExecuteNonQuery()

        Catch ex As Exception
            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = strエラー処理 & "でエラーが発生しました。"
            objエラー情報.objException = ex
            objエラー情報.strエラーSql = sql.ToString()
        End Try

        ' The result mark goes both to the on-screen list and to the timing text.
        Dim str戻り As String = IIf(objエラー情報.Isエラー, "×", "○").ToString

        lst処理結果.Items.Add(str戻り & " " & strテーブル名)

        mstr処理時間 += Now.ToLongTimeString & vbTab & "終了 " & str戻り & vbCrLf

        Return objエラー情報
    End Function

    ''' <summary>
    ''' 操作対象がMdb場合にファイル種別名を変更する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub optMDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMdb.Click
        拡張子変更(".zip", ".mdb")
    End Sub

    ''' <summary>
    ''' 操作対象がzip場合にファイル種別名を変更する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub optZip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optZip.Click
        拡張子変更(".mdb", ".zip")
    End Sub

    ''' <summary>
    ''' ファイルパス欄の拡張子を変更する
    ''' </summary>
    ''' <param name="str変更前"></param>
    ''' <param name="str変更後"></param>
    ''' <remarks></remarks>
    Private Sub 拡張子変更(ByVal str変更前 As String, ByVal str変更後 As String)

        Dim strファイル As String = txtファイル.Text
        ' The check ignores case through ToLower, so "x.ZIP" becomes "x.mdb", while a path with
        ' any other ending is left unchanged.
        If Strings.Right(strファイル, 4).ToLower = str変更前 Then
            txtファイル.Text = strファイル.Substring(0, (strファイル.Length - 4)) & str変更後
        End If
    End Sub
    '//------------------------------------------------------------------------
    '// 概要   : ユーザテーブル一覧を取得
    '// 戻り値 : テーブル一覧
    '//------------------------------------------------------------------------
    Private Function getTableListInMDB(ByRef objCMD As System.Data.OleDb.OleDbCommand, _
                                ByRef pListTable As List(Of String)) As バックアップリストア共通.stエラー情報

        Dim objエラー情報 As バックアップリストア共通.stエラー情報 = Nothing

        ' The list is always replaced, so on error the caller gets an empty list with the error
        ' record set.
        pListTable = New List(Of String)

        Try
            ' The fourth restriction limits the result to rows whose TABLE_TYPE is "TABLE".
            Dim objSchemaTable As DataTable = objCMD.Connection.GetOleDbSchemaTable( _
                                    OleDb.OleDbSchemaGuid.Tables, _
                                     New Object() {Nothing, Nothing, Nothing, "TABLE"})

            Dim ii As Integer

            For ii = 0 To objSchemaTable.Rows.Count - 1
                ' Names are stored in upper case, and these are the names RestoreToServer checks
                ' and copies.
                pListTable.Add(objSchemaTable.Rows(ii)("TABLE_NAME").ToString().ToUpper())
            Next

        Catch ex As Exception
            objエラー情報.Isエラー = True
            objエラー情報.strメッセージ = "ユーザーテーブル情報の取得でエラーが発生しました。"
            objエラー情報.objException = ex
            objエラー情報.strエラーSql = "GetOleDbSchemaTable"
        End Try

        Return objエラー情報

    End Function

    Private Sub outputErrorLog(ByVal pStep As String, _
                               ByVal objエラー情報 As バックアップリストア共通.stエラー情報 _
                               )

        '' エラー内容をログに出力する

        Dim strLogStr As String = vbCrLf

        strLogStr += pStep & vbCrLf
        strLogStr += objエラー情報.strメッセージ & vbCrLf
        If objエラー情報.objException IsNot Nothing Then
            strLogStr += "エラー内容：" & objエラー情報.objException.ToString() & vbCrLf
        End If
        ' The exception and SQL lines are added only when present; a record built only from a
        ' message logs the step and message alone.
        If objエラー情報.strエラーSql IsNot Nothing AndAlso objエラー情報.strエラーSql.Length() >= 1 Then
            strLogStr += "エラーSQL：" & objエラー情報.strエラーSql & vbCrLf
        End If

        ' Writes through mobjログ, so this may be called only while a restore run has the log open.
        mobjログ.単純ログ出力(strLogStr)

    End Sub
End Class
