' A settings form for the secondary ("sub") server connection: whether it is used, whether it is
' SQL Server or an Access .mdb file, the connection details for each, a switching password and a
' text shown while it is connected. Form_Load reads every value through AppGlobal.DB into the
' controls and then clears mFlagEdit. Change handlers set mFlagEdit again. BtnUpdate_Click checks
' the fields in a fixed order, stops at the first message, then writes every setting back through
' AppGlobal.DB and closes. FormClosing asks for confirmation when mFlagEdit is still set. With
' Option Compare Text, string comparisons in this file ignore case.
Option Compare Text

Partial Public Class 端末情報登録_サブ接続設定
#Region "定数"
    ''' <summary>
    ''' The allowed TCP port range, used both for the range check and for the error text.
    ''' </summary>
    Private Const PORT_NUMBER_MIN As Integer = 0
    Private Const PORT_NUMBER_MAX As Integer = 65535

#End Region
#Region "変数"
    ''' <summary>画面上でのデータ内容を変更したかを表すフラグ。True：変更あり</summary>
    ''' <remarks></remarks>
    Private mFlagEdit As Boolean

#End Region
#Region "イベント"
    ''' <summary>
    ''' The dialog starts from the current path. A cancelled dialog leaves the text box unchanged.
    ''' </summary>
    Private Sub BtnMdbPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMdbPath.Click
        OfdMdbPath.FileName = TxtMdbPath.Text

        If OfdMdbPath.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            TxtMdbPath.Text = OfdMdbPath.FileName
        End If
    End Sub
    ''' <summary>
    ''' Close raises FormClosing, which may cancel the close when there are unsaved edits.
    ''' </summary>
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each check runs only while tMsg is still empty, so only the first failure is reported.
    ''' tFocusObject remembers which control to focus for that failure. Saving happens only when no
    ''' check has set a message.
    ''' </summary>
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click
        Const PREFIX_NO_VALUE As String = "を指定してください。"

        Dim tMsg As String = ""
        Dim tFocusObject As Windows.Forms.Control = Nothing

        ' 入力チェック・パラメータ取得
        '---->
        ' 画面表示に使用する項目
        Dim tMdbPath As String
        Dim tMdbPassword As String
        ' 内部で保存する項目（入力チェックで必要）
        Dim tFlagUseSubServer As Boolean = ChkUseSubServer.Checked
        Dim tToSubPassword As String = ""
        Dim tSubConnecting As String = ""

        ' Server, catalog and login are required only when the sub server is used and the SQL kind
        ' is selected.
        Dim tFlagUseSqlServer As Boolean = False
        Dim tSQLServer As String = ""
        ' Integer.MinValue marks "no port", because the save step appends a port only when it is 0
        ' or more. With the box unchecked the value stays MinValue and nothing is appended.
        Dim tPortNumber As Integer = Integer.MinValue
        Dim tSQLCatalog As String = ""
        Dim tFlagWindowsLogin As Boolean = False
        Dim tSQLLoginID As String = ""
        Dim tSQLPWD As String = ""

        '※サーバ関連設定の入力チェック
        '-サーバ側でSQLを使用する場合の入力
        '--SQL Server
        tFlagUseSqlServer = tFlagUseSubServer And RdoKindSql.Checked

        tSQLServer = TxtSqlServer.Text.Trim
        If tFlagUseSqlServer Then
            If tSQLServer.Length < 1 Then
                tFocusObject = TxtSqlServer
                tMsg = LblSqlServer.Text & PREFIX_NO_VALUE
            End If

        End If

        '--ポート番号
        If tMsg = "" Then
            Dim tPortNumber_p As String = TxtSqlPort.Text.Trim
            ' The port is checked whenever ChkSqlPort is ticked, whether or not tFlagUseSqlServer
            ' is set.
            If ChkSqlPort.Checked Then
                If tPortNumber_p.Length < 1 Then
                    tFocusObject = TxtSqlPort
                    tMsg = "ポート番号を指定してください。"
                Else
                    ' Text that is not a number, or does not fit an Integer (for example
                    ' "99999999999"), fails TryParse and gets the "digits" message. "70000" and
                    ' "-1" parse but fail the range check.
                    If Integer.TryParse(tPortNumber_p, tPortNumber) Then
                        'OK

                        If (tPortNumber < PORT_NUMBER_MIN) Or ( _
                                tPortNumber > PORT_NUMBER_MAX) Then
                            tFocusObject = TxtSqlPort
                            tMsg = "ポート番号には " & _
                                    PORT_NUMBER_MIN.ToString & _
                                    " ～ " & _
                                    PORT_NUMBER_MAX.ToString & _
                                    " の数値を入力してください。"
                        End If
                    Else
                        tFocusObject = TxtSqlPort
                        tMsg = "ポート番号には数字を入力してください。"
                    End If
                End If

            End If

        End If

        '--使用するデータベース名
        If tMsg = "" Then
            ' The catalog is always read but is required only for SQL use.
            tSQLCatalog = TxtSqlCatalog.Text.Trim
            If tFlagUseSqlServer Then
                If tSQLCatalog.Length < 1 Then
                    tFocusObject = TxtSqlCatalog
                    tMsg = LblSqlCatalog.Text & PREFIX_NO_VALUE
                End If

            End If

        End If

        '--ログインID・パスワード
        If tMsg = "" Then
            tSQLLoginID = TxtSqlUserID.Text.Trim
            ' Server login needs an ID only when SQL is used. Windows login sets
            ' tFlagWindowsLogin. If neither radio is checked and SQL is used, the error focuses
            ' the Windows radio.
            If RdoSqlLoginServer.Checked Then
                '----ログインIDを必須とする
                If tFlagUseSqlServer AndAlso tSQLLoginID.Length < 1 Then
                    tMsg = LblSqlUserID.Text & PREFIX_NO_VALUE
                    tFocusObject = TxtSqlUserID
                End If
            Else
                If RdoSqlLoginWindows.Checked Then
                    '----WindowsNTのログインアカウントを使用する
                    tFlagWindowsLogin = True
                Else
                    '----↑が両方ともチェックされていないケース
                    If tFlagUseSqlServer Then
                        tMsg = LblSqlLogin.Text & PREFIX_NO_VALUE
                        tFocusObject = RdoSqlLoginWindows
                    End If
                End If

            End If

            ' The password is never validated and may be empty.
            tSQLPWD = TxtSqlPassword.Text.Trim
            'パスワードは入力がない場合もあるので入力チェックはなし

        End If

        '-ファイルサーバで直接Accessを開く場合の入力
        '--.mdbファイルへのパス
        tFlagUseSubServer = ChkUseSubServer.Checked
        tMdbPath = TxtMdbPath.Text.Trim
        '--.mdbファイルへのアクセスに必要なパスワード
        tMdbPassword = TxtMdbPassword.Text.Trim
        ' The .mdb path is required only when the sub server is used and the mdb kind is selected.
        ' The .mdb password may be empty.
        If tMsg = "" Then
            If tFlagUseSubServer Then
                If RdoKindMdb.Checked Then
                    If tMdbPath.Length < 1 Then
                        tMsg = LblMdbPath.Text & PREFIX_NO_VALUE
                        tFocusObject = TxtMdbPath
                    End If
                End If
            End If

        End If

        '-共通
        '--サブ接続へ移行する際のパスワード
        '--サブ接続中に表示する文字列
        If tMsg = "" Then
            ' These two values are read only when every check has passed.
            tToSubPassword = TxtToSubPassword.Text.Trim
            tSubConnecting = TxtSubConnecting.Text.Trim
        End If

        ' 保存処理
        '---->
        If tMsg = "" Then
            Dim tResult As Boolean = True
            Try
                ' This produces "server,port", for example "srv" with 1433 becomes "srv,1433".
                ' Form_Load splits on that last comma.
                If tPortNumber >= 0 Then
                    '有効ポート番号
                    tSQLServer &= "," & tPortNumber.ToString
                End If
                ' Both the SQL and the mdb connection strings are saved whatever kind is selected,
                ' so the fields of the unselected kind are kept too. The selected kind itself is
                ' saved last.
                AppGlobal.DB.SaveSettingUseSubServer(tFlagUseSubServer)
                AppGlobal.DB.SaveSettingSwitchingSubPWD(tToSubPassword)
                AppGlobal.DB.SaveSettingSubConnectingShowing(tSubConnecting)
                AppGlobal.DB.SaveConnectionStringSql(tSQLServer, tSQLCatalog, tFlagWindowsLogin, _
                        tSQLLoginID, _
                        tSQLPWD, _
                        DatabaseKind.SqlServer)
                AppGlobal.DB.SaveConnectionStringMdb(DatabaseKind.MdbJet, _
                        tMdbPath, _
                        tMdbPassword)
                AppGlobal.DB.SaveSettingSubServerDbKind( _
                        CType( _
                        IIf(RdoKindMdb.Checked, _
                            DatabaseKind.MdbJet, DatabaseKind.SqlServer), DatabaseKind))
            Catch ex As Exception
                ' If any call throws, calls earlier in the Try may already have run. The form
                ' stays open with mFlagEdit unchanged.
                ShowErrorBox(AppGlobal.User, _
                        "指定された設定の保存に失敗しました。", ex)
                tResult = False
            End Try

            If Not tResult Then
                Exit Sub
            End If

            tMsg = "設定を保存しました。"
            ShowInformationBox(Me, tMsg)
            ' The flag is cleared before Close so that FormClosing does not ask about discarding
            ' changes.
            mFlagEdit = False
            Me.Close()

        Else
            ' On a validation failure only the message is shown and focus moves to the offending
            ' field. Nothing is saved.
            ShowErrorBox(AppGlobal.User, tMsg)
            If Not IsNothing(tFocusObject) Then
                tFocusObject.Focus()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggling the box changes Enabled, and TxtSqlPort_EnabledChanged then recolours the field.
    ''' </summary>
    Private Sub ChkSqlPort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSqlPort.CheckedChanged
        If ChkSqlPort.Checked Then
            TxtSqlPort.Enabled = True
        Else
            TxtSqlPort.Enabled = False

        End If
        mFlagEdit = True
    End Sub

    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' This pairs with InitializeErrorBox, which Form_Load calls.
        DisposeErrorBox()

    End Sub

    ''' <summary>
    ''' When there are unsaved edits, a true answer lets the close go ahead and a false answer
    ''' cancels it. The message joins its two sentences with MSG_CRLF.
    ''' </summary>
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Const MSG_CRLF As String = "↓"
        If mFlagEdit Then
            '編集状態だったら
            '確認メッセージを表示 
            Dim tMsg As String = "変更した内容は保存されていません。" & MSG_CRLF & _
            "設定を終了し変更を破棄しますか？"
            If Me.ShowQuestionBox(Me, tMsg, False) Then
                '保存せずに終了

            Else
                '修正を行う
                e.Cancel = True

            End If

        End If

    End Sub

    Private Sub 端末情報登録_サブ接続設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' The password boxes show plain text only while Ctrl and Shift are both held.
        If (e.Control = True) AndAlso (e.Shift = True) Then
            SetUsePasswordChar(False)

        End If

    End Sub

    Private Sub 端末情報登録_サブ接続設定_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Masking returns as soon as either key is no longer reported as held.
        If (e.Control = False) Or _
        (e.Shift = False) Then
            SetUsePasswordChar(True)

        End If

    End Sub

    ''' <summary>
    ''' Applies the same masking state to all three password boxes.
    ''' </summary>
    Private Sub SetUsePasswordChar(ByVal pUse As Boolean)
        TxtSqlPassword.UseSystemPasswordChar = pUse
        TxtToSubPassword.UseSystemPasswordChar = pUse
        TxtMdbPassword.UseSystemPasswordChar = pUse

    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'エラーメッセージ表示処理の初期化
        InitializeErrorBox(Me, AppGlobal.System)

        '-接続設定
        ChkUseSubServer.Checked = AppGlobal.DB.GetSettingUseSubServer()

        '--サブサーバ側でSQL Serverを使うか、mdbを使うか
        RdoKindSql.Checked = Not (AppGlobal.DB.GetSettingSubServerDbKind() = DatabaseKind.MdbJet)
        ' Any stored kind other than MdbJet selects SQL. The mdb radio is set to the opposite, so
        ' exactly one of the two is checked.
        RdoKindMdb.Checked = Not RdoKindSql.Checked

        '---接続文字列（　mdb　）
        Dim tConnStrMdb As System.Data.OleDb.OleDbConnectionStringBuilder = _
                AppGlobal.DB.GetConnectionStringMdb(DatabaseKind.MdbJet, False)
        ' The .mdb file path is stored as the OleDb DataSource.
        TxtMdbPath.Text = tConnStrMdb.DataSource
        '----mdbへのアクセスパスワード
        TxtMdbPassword.Text = AppGlobal.DB.GetMdbPassword(tConnStrMdb)

        '---接続文字列（SQL Server）
        Dim tConnStrSql As System.Data.SqlClient.SqlConnectionStringBuilder = _
                AppGlobal.DB.GetConnectionStringSql(DatabaseKind.SqlServer)

        '----データソース（サーバー名・ポート番号）
        Dim tDataSourceIndex As Integer = tConnStrSql.DataSource.LastIndexOf(","c)
        '-----ポート番号の有無
        ChkSqlPort.Checked = tDataSourceIndex >= 0
        ' The data source is split at its last comma. "srv,1433" gives index 3, server "srv" and
        ' port "1433". With no comma, the whole string is the server and the port box is left
        ' empty and disabled.
        If tDataSourceIndex >= 0 Then
            'ポート番号がある場合
            Dim tDataSource As String = tConnStrSql.DataSource
            'サーバー名
            TxtSqlServer.Text = tDataSource.Substring(0, tDataSourceIndex).Trim
            'ポート番号
            TxtSqlPort.Text = tDataSource.Substring(tDataSourceIndex + 1, tDataSource.Length - tDataSourceIndex - 1).Trim
            TxtSqlPort.Enabled = True
            TxtSqlPort.BackColor = TxtSqlServer.BackColor

        Else
            'ポート番号がない場合
            'サーバー名
            TxtSqlServer.Text = tConnStrSql.DataSource.Trim
            'ポート番号
            TxtSqlPort.Text = ""
            TxtSqlPort.Enabled = False
            TxtSqlPort.BackColor = GrpSubServer.BackColor

        End If
        '----SQL Serverで使用するデータベース名
        TxtSqlCatalog.Text = tConnStrSql.InitialCatalog
        '----Windowsのログインアカウントを使用するか
        ' ↓は 条件が逆なことに注意
        RdoSqlLoginWindows.Checked = tConnStrSql.IntegratedSecurity
        ' Both radios follow IntegratedSecurity, so exactly one of them is checked. The ID and
        ' password boxes are editable only for SQL Server login, and disabled boxes take their
        ' parent's background colour.
        RdoSqlLoginServer.Checked = Not tConnStrSql.IntegratedSecurity
        If tConnStrSql.IntegratedSecurity = False Then
            TxtSqlUserID.Enabled = True
            TxtSqlPassword.Enabled = True
            TxtSqlUserID.BackColor = TxtSqlServer.BackColor
            TxtSqlPassword.BackColor = TxtSqlServer.BackColor
        Else
            TxtSqlUserID.Enabled = False
            TxtSqlPassword.Enabled = False
            TxtSqlUserID.BackColor = TxtSqlUserID.Parent.BackColor
            TxtSqlPassword.BackColor = TxtSqlPassword.Parent.BackColor
        End If
        '----SQL Server へログインするID
        TxtSqlUserID.Text = tConnStrSql.UserID
        '----SQL Server へログインする際のパスワード
        TxtSqlPassword.Text = tConnStrSql.Password

        '-サーバー切り替え
        TxtSubConnecting.Text = AppGlobal.DB.GetSettingSubConnectingShowing
        ' Setting Checked and Text above fires the change handlers, which set mFlagEdit, so it is
        ' cleared at the end of loading.
        TxtToSubPassword.Text = AppGlobal.DB.GetSettingSwitchingSubPWD()

        'パスワードの文字を伏せる
        SetUsePasswordChar(True)

        mFlagEdit = False   'データを編集していない状態

    End Sub

    ''' <summary>
    ''' Uses the same enable and colour rule as Form_Load, and marks the form as edited.
    ''' </summary>
    Private Sub RdoSqlLoginServer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RdoSqlLoginServer.CheckedChanged
        If RdoSqlLoginServer.Checked Then
            TxtSqlUserID.Enabled = True
            TxtSqlPassword.Enabled = True
            TxtSqlUserID.BackColor = TxtSqlServer.BackColor
            TxtSqlPassword.BackColor = TxtSqlServer.BackColor
        Else
            TxtSqlUserID.Enabled = False
            TxtSqlPassword.Enabled = False
            TxtSqlUserID.BackColor = TxtSqlUserID.Parent.BackColor
            TxtSqlPassword.BackColor = TxtSqlPassword.Parent.BackColor
        End If

        mFlagEdit = True
    End Sub
    ''' <summary>
    ''' When enabled, the port box matches the server box colour. When disabled, it matches the
    ''' group box background.
    ''' </summary>
    Private Sub TxtSqlPort_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSqlPort.EnabledChanged
        'mdbとsqlを切り替えた際にポート欄の色が他と異なることを修正

        If TxtSqlPort.Enabled Then
            TxtSqlPort.BackColor = TxtSqlServer.BackColor

        Else
            TxtSqlPort.BackColor = GrpSubServer.BackColor

        End If

    End Sub

    ''' <summary>
    ''' This shared handler marks the form as edited for these text boxes. TxtMdbPath,
    ''' TxtMdbPassword and TxtSubConnecting are not in its list.
    ''' </summary>
    Private Sub TextInput_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtToSubPassword.TextChanged, TxtSqlPassword.TextChanged, TxtSqlUserID.TextChanged, TxtSqlCatalog.TextChanged, TxtSqlPort.TextChanged, TxtSqlServer.TextChanged
        'テキストボックスのテキスト変更時
        mFlagEdit = True

    End Sub

#End Region
End Class
