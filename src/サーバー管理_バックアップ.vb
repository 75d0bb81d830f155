''' <summary>
''' Copies the database into the backup folder (汎用マスタ BUP00) as &lt;name&gt;_yyyyMMddHHmmss.mdb, or as a .zip of the
''' same name holding &lt;name&gt;_yyyyMMddHHmmss.MDB, the entry サーバー管理_リストア looks for, under the password-zip
''' password (汎用マスタ WKU00/17) when one is stored. A start with BACKUP_MDB or BACKUP_ZIP (Login.New,
''' AppGlobal.AutoExecInfo) runs it at once in that mode, without the question.
''' </summary>
Public Class サーバー管理_バックアップ
    Private mobj共通 As バックアップリストア共通 = Nothing
    ''' <summary>"MDB" or "ZIP" when opened for an automatic run, else "".</summary>
    Private mstr自動実行 As String = ""

    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Call DisposeErrorBox()
    End Sub

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call InitializeErrorBox(Me, AppGlobal.System)
        mobj共通 = New バックアップリストア共通

        ' The pair (form index, mode) is taken out, so the menu that opens again afterwards does not repeat it.
        Dim intPos As Integer = AppGlobal.AutoExecInfo.IndexOf(FormIndex.管理_バックアップ.ToString("d"))
        If intPos >= 0 AndAlso intPos + 1 < AppGlobal.AutoExecInfo.Count Then
            mstr自動実行 = AppGlobal.AutoExecInfo(intPos + 1)
            AppGlobal.AutoExecInfo.RemoveRange(intPos, 2)
        End If

        lbl状態.Text = ""
        Dim strフォルダ As String = ""
        Dim stcエラー As バックアップリストア共通.stエラー情報 = mobj共通.バックアップ先取得(strフォルダ)
        If stcエラー.Isエラー Then
            ShowErrorBox(AppGlobal.User, stcエラー.strメッセージ, stcエラー.objException)
        End If
        If strフォルダ = "" Then strフォルダ = My.Application.Info.DirectoryPath
        txtフォルダ.Text = strフォルダ

        optZip.Checked = (mstr自動実行 = "ZIP")
        optMdb.Checked = Not optZip.Checked
    End Sub

    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If mstr自動実行 <> "" Then
            Application.DoEvents()
            バックアップ実行(True)
        End If
    End Sub

    ''' <summary>
    ''' 戻るボタン
    ''' </summary>
    Private Sub cmd戻る_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd戻る.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 参照ボタン
    ''' </summary>
    Private Sub cmd参照_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd参照.Click
        With DlgFolder
            .Description = "バックアップ先のフォルダを選択してください"
            If System.IO.Directory.Exists(txtフォルダ.Text.Trim) Then .SelectedPath = txtフォルダ.Text.Trim
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then txtフォルダ.Text = .SelectedPath
        End With
    End Sub

    ''' <summary>
    ''' バックアップ実行
    ''' </summary>
    Private Sub cmd実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd実行.Click
        バックアップ実行(False)
    End Sub

    Private Sub バックアップ実行(ByVal blnAuto As Boolean)
        Dim blnOK As Boolean = True
        Dim stcエラー As バックアップリストア共通.stエラー情報 = Nothing
        Dim stp処理 As String = ""
        Dim strメッセージ As String = ""

        lst処理結果.Items.Clear()
        pgb処理中.Value = 0

        Dim strフォルダ As String = txtフォルダ.Text.Trim
        If strフォルダ = "" OrElse Not System.IO.Directory.Exists(strフォルダ) Then
            ShowInformationBox(Me, "バックアップ先のフォルダを指定してください。")
            txtフォルダ.Focus()
            Return
        End If

        Dim strDB As String = If(mobj共通.IsSqlServer, AppGlobal.DB.GetConnectionStringSql(-1).InitialCatalog, mobj共通.サーバー接続文字列)
        Dim strファイル名 As String = System.IO.Path.GetFileNameWithoutExtension(strDB) & "_" & Now.ToString("yyyyMMddHHmmss")
        Dim strバックアップ As String = System.IO.Path.Combine(strフォルダ, strファイル名 & If(optZip.Checked, ".zip", ".mdb"))
        Dim str一時MDB As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "BackupWk.mdb")
        ' In ZIP mode the copy goes to the work file first and only the zip reaches the folder.
        Dim strMDB As String = If(optZip.Checked, str一時MDB, strバックアップ)

        If Not blnAuto Then
            strメッセージ = strバックアップ & vbCrLf & "にバックアップします。"
            strメッセージ = strメッセージ & vbCrLf & vbCrLf & "開始してよろしいですか？"
            If Not ShowQuestionBox(Me, strメッセージ, True) Then Return
        End If

        コントロールEnabled(False)
        Me.Cursor = Cursors.WaitCursor
        Try
            stp処理 = "作業用ＭＤＢの削除"
            If System.IO.File.Exists(str一時MDB) Then System.IO.File.Delete(str一時MDB)

            If mobj共通.IsSqlServer Then
                stp処理 = "サーバーからのデータコピー"
                blnOK = BackupFromServer(strMDB)
            Else
                stp処理 = "データベースファイルのコピー"
                状態表示(stp処理)
                ' The persistent connection (Login) is closed so that Jet has written everything to the file, and opened
                ' again after the copy.
                AppGlobal.DB.CloseConnection(True)
                Try
                    System.IO.File.Copy(mobj共通.サーバー接続文字列, strMDB, True)
                Finally
                    AppGlobal.DB.OpenConnection(True)
                End Try
                lst処理結果.Items.Add("○ " & System.IO.Path.GetFileName(mobj共通.サーバー接続文字列))
            End If

            If blnOK AndAlso optZip.Checked Then
                stp処理 = "ＺＩＰ圧縮"
                状態表示(stp処理)
                stcエラー = mobj共通.Zip圧縮(strバックアップ, New String() {str一時MDB}, New String() {strファイル名 & ".MDB"}, mobj共通.Zipパスワード取得())
                If stcエラー.Isエラー Then
                    ShowErrorBox(AppGlobal.User, stcエラー.strメッセージ, stcエラー.objException)
                    blnOK = False
                Else
                    System.IO.File.Delete(str一時MDB)
                End If
            End If

            If blnOK Then
                stp処理 = "バックアップ先の保存"
                stcエラー = mobj共通.バックアップ先保存(strフォルダ)
                If stcエラー.Isエラー Then
                    ShowErrorBox(AppGlobal.User, stcエラー.strメッセージ, stcエラー.objException)
                End If
                lst処理結果.Items.Add(strバックアップ)
                strメッセージ = "バックアップしました。"
            End If
        Catch ex As Exception
            blnOK = False
            strメッセージ = ""
            Call ShowErrorBox(AppGlobal.User, stp処理 & "でエラーが発生しました。", ex)
        Finally
            Me.Cursor = Cursors.Default
            コントロールEnabled(True)
        End Try

        状態表示(strメッセージ)
        ' An automatic run leaves its result on the screen instead of waiting on a message box.
        If strメッセージ <> "" AndAlso Not blnAuto Then
            ShowInformationBox(Me, strメッセージ)
        End If
    End Sub

    ''' <summary>
    ''' SQL Server: every base table is copied by Jet into a new .mdb through the ODBC link of バックアップリストア共通,
    ''' the reverse of サーバー管理_リストア.RestoreToServer. Returns False when no table could be copied.
    ''' </summary>
    Private Function BackupFromServer(ByVal strMDB As String) As Boolean
        Dim lstテーブル As New List(Of String)
        Dim intエラー数 As Integer = 0
        Dim exエラー As Exception = Nothing

        AppGlobal.DB.OpenConnection(False)
        Try
            Using dtSchema As DataTable = AppGlobal.DB.GetConnection.GetSchema("Tables", New String() {Nothing, Nothing, Nothing, "BASE TABLE"})
                For Each row As DataRow In dtSchema.Rows
                    lstテーブル.Add(row("TABLE_NAME").ToString)
                Next
            End Using
        Finally
            AppGlobal.DB.CloseConnection(False)
        End Try

        ' Jet has no CREATE DATABASE statement; the empty .mdb is made by ADOX, which comes with the Jet provider.
        Dim strJet As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strMDB
        Dim objCatalog As Object = CreateObject("ADOX.Catalog")
        objCatalog.Create(strJet)
        objCatalog.ActiveConnection.Close()

        pgb処理中.Maximum = Math.Max(lstテーブル.Count, 1)
        Using objConnection As New System.Data.OleDb.OleDbConnection(strJet), objCMD As New System.Data.OleDb.OleDbCommand()
            objConnection.Open()
            objCMD.Connection = objConnection
            objCMD.CommandTimeout = 180
            For Each strテーブル As String In lstテーブル
                状態表示("バックアップ中　" & strテーブル, True)
                Dim strName As String = "[" & strテーブル.Replace("]", "]]") & "]"
                objCMD.CommandText = "SELECT * INTO " & strName & " FROM [" & mobj共通.サーバー接続文字列 & "]." & strName
                Try
                    objCMD.ExecuteNonQuery()
                    lst処理結果.Items.Add("○ " & strテーブル)
                Catch ex As Exception
                    intエラー数 += 1
                    If exエラー Is Nothing Then exエラー = ex
                    lst処理結果.Items.Add("× " & strテーブル)
                End Try
            Next
        End Using

        If intエラー数 > 0 OrElse lstテーブル.Count = 0 Then
            ShowErrorBox(AppGlobal.User, "バックアップできなかったテーブルがあります。（" & intエラー数 & "／" & lstテーブル.Count & "件）", exエラー)
        End If
        Return intエラー数 < lstテーブル.Count
    End Function

    ''' <summary>
    ''' コントロールの制御
    ''' </summary>
    Private Sub コントロールEnabled(ByVal blnEnabled As Boolean)
        cmd参照.Enabled = blnEnabled
        cmd実行.Enabled = blnEnabled
        cmd戻る.Enabled = blnEnabled
        txtフォルダ.Enabled = blnEnabled
        GrpFileType.Enabled = blnEnabled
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
