' Lets the user choose how the terminal runs and which database it uses, either SQL Server or one
' or two Access mdb files, and saves those connection settings through AppGlobal. Form_Load reads
' the stored kind, terminal mode and connection strings into the controls, splitting a SQL data
' source such as "host,1433" into a server name and a port. Every edit handler sets mFlagEdit, so
' FormClosing asks before changes are thrown away. BtnOK_Click checks the inputs in a fixed order
' and stops at the first error; it then writes the database kind before the connection strings and
' closes this form and the login reference. Option Compare Text makes = and <> string comparisons
' in this file case-insensitive.
Option Compare Text

Public Class 端末情報登録_接続設定
    Inherits 設定_Basis

#Region " DataMember "

    ''' <summary>
    ''' The port range checked in BtnOK_Click. Both ends are accepted, so 0 and 65535 are valid.
    ''' </summary>
    Private Const PORT_NUMBER_MIN As Int32 = 0
    Private Const PORT_NUMBER_MAX As Int32 = 65535

    ''' <summary>
    ''' True once any input changes after Form_Load finishes. BtnOK_Click clears it before closing,
    ''' so FormClosing does not ask for confirmation after a successful save.
    ''' </summary>
    Private mFlagEdit As Boolean

    ''' <summary>
    ''' Set in Form_Load when the form has an owner that is not the login form. It adds a note to
    ''' the save message that the application will close.
    ''' </summary>
    Private mShowAttention As Boolean
    Private mFromLogin As Boolean

#End Region

#Region " Button Event "

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancel.Click

        '画面終了
        Me.Close()

    End Sub

    ''' <summary>
    ''' Shared by both browse buttons. The sender decides which text box receives the chosen path,
    ''' and the dialog opens on that box's current file name and folder.
    ''' </summary>
    Private Sub BtnMdbPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnMdbPath.Click, BtnMdbPathSub.Click

        '初期フォルダー
        Dim wInitialDir As String

        '表示先のテキストボックス
        Dim wTarget As TextBox

        '参照ボタンの確認
        If sender.Equals(BtnMdbPath) Then
            '1つめ

            wTarget = TxtMdbPath

            '設定
            setDbFileFilter(True)

        Else
            '2つめ

            wTarget = TxtMdbPathSub

            '設定
            setDbFileFilter(True)

        End If

        'フィルター設定
        OfdMdbPath.FilterIndex = 0

        '表示する場合移動元にファイル名を入れる
        OfdMdbPath.FileName = System.IO.Path.GetFileName(wTarget.Text)

        '初期フォルダーを含める
        wInitialDir = ""
        ' Entries of one character or less skip GetDirectoryName. A bare file name such as "a.mdb"
        ' gives an empty directory, so the dialog opens in its default folder.
        If wTarget.Text.Trim.Length > 1 Then wInitialDir = System.IO.Path.GetDirectoryName(wTarget.Text)
        OfdMdbPath.InitialDirectory = wInitialDir

        'ダイアログ表示
        If OfdMdbPath.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            '選択されたファイル名をテキストボックスへ
            Dim wResult As String = OfdMdbPath.FileName

            Dim wExt As String = ""

            ' EndsWith is case-sensitive and Option Compare Text does not change it. A path ending
            ' in ".ZIP" therefore keeps its extension.
            If wResult.EndsWith("zip") Then
                wExt = "zip"
            ElseIf wResult.EndsWith("tlc") Then
                wExt = "tlc"
            End If

            If wExt <> "" Then
                ' The stored path always points at the .mdb name. For example, "C:\data\a.zip"
                ' becomes "C:\data\a.mdb", and the user is told about the switch.
                wResult = wResult.Replace("." & wExt, ".mdb")

                ShowInformationBox(Me, wExt & "ファイル選択時はmdbファイルとして設定します。")
            End If

            wTarget.Text = wResult

        End If

    End Sub

    ''' <summary>
    ''' Each check below exits on its first failure, so nothing is saved unless every rule passes.
    ''' Error boxes usually move focus to the field at fault.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click

        '型____________________________________________________________

        '動作方法
        Dim wTKind As TerminalModeKind

        'DB種類
        '1Mdb or 2Mdb or SQL
        Dim wDbKind As DatabaseKind

        'データベース情報
        Dim wSqlServer As String
        Dim wSqlCatalog As String
        Dim wSqlPassword As String
        Dim wSqlUserID As String
        Dim wSqlIntegratedSecurity As Boolean
        Dim wMdbPath As String
        Dim wMdbPathSub As String
        Dim wMdbPassword As String
        Dim wMdbPasswordSub As String

        Dim wPort As Int32

        '処理中フラグ
        Dim wFlagInsert As Boolean

        '_______________________________________________________________

        '動作方法の保存_______________________________________________________________

        wTKind = TerminalModeKind.SERVER

        'ラジオボタンの状態で動作方法を設定します。
        '※サーバーの場合特定モードを利用できません。
        If AppGlobal.System.SystemBefore Then
            'サーバーの場合は特定モードを利用できない
        Else
            ' Outside SystemBefore, the mode is SPECIFIC when that radio is checked or when
            ' neither radio is checked. Form_Load leaves both unchecked if the stored mode is
            ' neither value, and the code treats that as a first connection. SERVER is kept only
            ' when RdoModeServer is checked.
            If RdoModeSpecific.Checked Then
                '選択されている場合
                wTKind = TerminalModeKind.SPECIFIC

            ElseIf (Not Me.RdoModeSpecific.Checked) And (Not Me.RdoModeServer.Checked) Then
                '初回接続
                wTKind = TerminalModeKind.SPECIFIC

            End If
        End If

        '保存
        AppGlobal.Terminal.ModeKind = wTKind

        'データベースの種類の保存_______________________________________________________________

        'ラジオボタンの状態でデータベースの種類に設定します。
        'SQLServer が選択されている場合はどの設定よりも優先されます。
        wDbKind = DatabaseKind.None

        ' Mdb kinds depend on ChkMdbDouble. Checked gives MdbJetDouble, which needs both mdb
        ' paths; unchecked gives MdbJet.
        If RdoKindSql.Checked Then
            '選択されている場合
            wDbKind = DatabaseKind.SqlServer

        ElseIf RdoKindMdb.Checked Then

            '2Mdb設定がチェックされているか否か
            '  に応じてデータベースの種類を設定します。
            If ChkMdbDouble.Checked Then
                wDbKind = DatabaseKind.MdbJetDouble
            Else
                wDbKind = DatabaseKind.MdbJet
            End If

        End If


        'データベースの種類が未選択の場合エラーになります。
        If wDbKind = DatabaseKind.None Then
            ' The group box caption is the error text, so the user sees which choice is missing.
            ShowErrorBox(AppGlobal.User, GrpKind.Text)
            RdoKindSql.Focus()
            Exit Sub
        End If

        'SqlServer設定の保存_______________________________________________________________

        wSqlServer = Me.TxtSqlServer.Text.Trim

        If wSqlServer.Length < 1 AndAlso wDbKind = DatabaseKind.SqlServer Then
            '選択されている場合
            '設定先が未入力の場合、
            ShowErrorBox(AppGlobal.User, LblSqlServer.Text & "を指定してください。")
            Me.TxtSqlServer.Focus()
            Exit Sub
        End If

        ' Int32.MinValue means that no port was entered. The save step appends a port only when
        ' wPort >= 0, which can be true only after the range check below has passed.
        wPort = Int32.MinValue
        If Me.ChkSqlPort.Checked Then

            'データベースサーバーの指定
            If wSqlServer.Length < 1 Then
                '設定先が未入力の場合、
                ShowErrorBox(AppGlobal.User, LblSqlServer.Text & "を指定してください。")
                Me.TxtSqlServer.Focus()
                Exit Sub
            End If

            '入力されたポート番号を保持
            Dim wTxtPort As String = TxtSqlPort.Text.Trim

            'ポート番号の入力を確認
            If wTxtPort.Length < 1 Then
                '設定先が未入力の場合、
                ShowErrorBox(AppGlobal.User, "ポート番号を指定してください。")
                Me.TxtSqlPort.Focus()
                Exit Sub
            End If

            'ポート番号の書式確認
            Dim wRes As Boolean = Int32.TryParse(wTxtPort, wPort)
            ' TryParse rejects text such as "14a3" or "1,433", and its result stays in wPort for
            ' the range check. These two errors leave focus where it was.
            If wRes = False Then
                '数字でない場合、
                ShowErrorBox(AppGlobal.User, "ポート番号には数字を入力してください。")
                Exit Sub
            End If

            'ポート番号の値を確認
            If wPort < PORT_NUMBER_MIN Or wPort > PORT_NUMBER_MAX Then
                '範囲外の場合、
                ShowErrorBox(AppGlobal.User, "ポート番号には " & PORT_NUMBER_MIN.ToString & " ～ " & PORT_NUMBER_MAX.ToString & " の数値を入力してください。")
                Exit Sub
            End If

        End If

        wSqlCatalog = TxtSqlCatalog.Text.Trim
        ' Server and catalog must be given together or both left empty. This holds for every
        ' database kind, because the SQL settings are always saved.
        If wSqlServer.Length < 1 And wSqlCatalog.Length > 0 Then
            '設定先が未入力の場合、
            ShowErrorBox(AppGlobal.User, LblSqlServer.Text & "を指定してください。")
            Me.TxtSqlServer.Focus()
            Exit Sub

        ElseIf wSqlServer.Length > 0 And wSqlCatalog.Length < 1 Then
            '設定先が未入力の場合、
            ShowErrorBox(AppGlobal.User, LblSqlCatalog.Text & "を指定してください。")
            Me.TxtSqlCatalog.Focus()
            Exit Sub

        End If

        ' With a server entered, one login radio must be selected. Without a server, a selected
        ' login radio is an error only when SqlServer is the chosen kind.
        wSqlIntegratedSecurity = Me.RdoSqlLoginWindows.Checked
        If wSqlServer.Length > 0 Then
            If (Not wSqlIntegratedSecurity) And (Not Me.RdoSqlLoginServer.Checked) Then
                '設定先が未入力の場合、
                ShowErrorBox(AppGlobal.User, LblSqlLogin.Text & "を指定してください。")
                Me.RdoSqlLoginWindows.Focus()
                Exit Sub

            End If

        Else
            If wSqlIntegratedSecurity Or Me.RdoSqlLoginServer.Checked Then
                '選択されている場合、
                If wDbKind = DatabaseKind.SqlServer Then
                    '設定先が未入力の場合、
                    ShowErrorBox(AppGlobal.User, LblSqlServer.Text & "を指定してください。")
                    Me.TxtSqlServer.Focus()
                    Exit Sub

                End If

            End If

        End If

        wSqlUserID = Me.TxtSqlUserID.Text.Trim
        ' A user ID needs a server. An empty user ID with SQL Server login is rejected only when
        ' SqlServer is the chosen kind.
        If wSqlServer.Length < 1 And wSqlUserID.Length > 0 Then
            '設定先が未入力の場合、
            ShowErrorBox(AppGlobal.User, LblSqlServer.Text & "を指定してください。")
            Me.TxtSqlServer.Focus()
            Exit Sub

        ElseIf Me.RdoSqlLoginServer.Checked And wSqlUserID.Length < 1 Then
            If wDbKind = DatabaseKind.SqlServer Then
                '設定先が未入力の場合、
                ShowErrorBox(AppGlobal.User, LblSqlUserID.Text & "を指定してください。")
                Me.TxtSqlServer.Focus()
                Exit Sub
            End If

        End If

        wSqlPassword = Me.TxtSqlPassword.Text.Trim
        If wSqlServer.Length < 1 And wSqlPassword.Length > 0 Then
            '設定先が未入力の場合、
            ShowErrorBox(AppGlobal.User, LblSqlServer.Text & "を指定してください。")
            Me.TxtSqlServer.Focus()
            Exit Sub

        End If

        'mdb設定の保存_______________________________________________________________

        '使用するデータベースの指定
        wMdbPath = Me.TxtMdbPath.Text.Trim
        ' The first file path is required for MdbJet and MdbJetDouble. The second path is checked
        ' separately below for MdbJetDouble.
        If wMdbPath.Length < 1 AndAlso (wDbKind = DatabaseKind.MdbJet Or wDbKind = DatabaseKind.MdbJetDouble) Then
            '設定先が未入力の場合、
            ShowErrorBox(AppGlobal.User, LblMdbPath.Text & "を指定してください。")
            Me.TxtMdbPath.Focus()
            Exit Sub
        End If

        'Mdbパスワードの確認
        wMdbPassword = Me.TxtMdbPassword.Text.Trim
        ' An mdb password without its path is rejected whatever kind is chosen. The sub path and
        ' sub password follow the same rule below.
        If wMdbPath.Length < 1 And wMdbPassword.Length > 0 Then
            '設定先が未入力の場合、
            ShowErrorBox(AppGlobal.User, LblMdbPath.Text & "を指定してください。")
            Me.TxtMdbPath.Focus()
            Exit Sub
        End If

        'Mdb設定の保存_______________________________________________________________

        'Mdb2の使用するデータベースの指定
        wMdbPathSub = Me.TxtMdbPathSub.Text.Trim
        ' Only MdbJetDouble requires the second path. For MdbJet, an empty sub path is accepted
        ' and saved as it is.
        If wMdbPathSub.Length < 1 AndAlso wDbKind = DatabaseKind.MdbJetDouble Then
            '設定先が未入力の場合、
            ShowErrorBox(AppGlobal.User, LblMdbPathSub.Text & "を指定してください。")
            Me.TxtMdbPathSub.Focus()
            Exit Sub
        End If

        'Mdb2パスワードの確認
        wMdbPasswordSub = Me.TxtMdbPasswordSub.Text.Trim
        If wMdbPathSub.Length < 1 And wMdbPasswordSub.Length > 0 Then
            '設定先が未入力の場合、
            ShowErrorBox(AppGlobal.User, LblMdbPathSub.Text & "を指定してください。")
            Me.TxtMdbPathSub.Focus()
            Exit Sub
        End If

        'データベースの保存
        '引数処理の判定
        wFlagInsert = True

        ' All four writes share this one handler. If a later write throws, the kind and any
        ' strings already written stay as they are, because this method undoes nothing.
        Try

            '書き込み処理
            If wPort >= 0 Then
                ' This is the reverse of the split in Form_Load. Server "myhost" with port 1433 is
                ' saved as "myhost,1433", and port 0 is saved as "myhost,0".
                wSqlServer = wSqlServer & "," & wPort.ToString
            End If

            'データベースの種類の保存
            'データベースの接続情報を保存する前に書かないとデータが整合しません
            AppGlobal.DB.SaveSettingDatabaseKind(wDbKind)

            '接続文字列を保存
            AppGlobal.DB.SaveConnectionStringSql(wSqlServer, wSqlCatalog, wSqlIntegratedSecurity, wSqlUserID, wSqlPassword, 0)

            '接続文字列を保存
            AppGlobal.DB.SaveConnectionStringMdb(0, wMdbPath, wMdbPassword)

            '接続文字列を保存
            AppGlobal.DB.SaveConnectionStringMdb(1, wMdbPathSub, wMdbPasswordSub)

        Catch ex As Exception

            'エラーがあればメッセージを表示して終了
            ShowErrorBox(AppGlobal.User, "指定された設定の保存に失敗しました。", ex)
            wFlagInsert = False

        End Try

        'フラグがいいえの時、以降の処理を止める
        If Not wFlagInsert Then
            Exit Sub
        End If

        '設定の保存完了
        Dim wMessage As String = "設定を保存しました。"
        ' The text "↓" appears in the message strings here, so it is kept in the same way when
        ' extending them.
        If mShowAttention Then
            wMessage = wMessage & "↓保存された設定を反映するために " & My.Resources.Title & " を終了します。"
        End If
        ShowInformationBox(Me, wMessage)

        '編集フラグを開放
        '画面の終了に際して確認ダイアログは表示させない
        mFlagEdit = False

        '画面を閉じる
        Me.Close()


        ' This point is reached only after a successful save, because a failed save exits above.
        ' The login form's flag is therefore set and the login reference closed after every save.
        If wFlagInsert = True Then

            'メニューのロックフラグをリセット
            My.Forms.Login.mCloseFlg = True
            'メニュー画面を閉じる
            AppGlobal.LoginRef.Close()
        End If

    End Sub

    Private Sub BtnSubServer_Click(sender As Object, e As EventArgs) Handles BtnSubServer.Click

        ' Forms shown with ShowDialog are not disposed when they close, so each dialog is disposed
        ' here once it returns.
        Dim f As New 端末情報登録_サブ接続設定
        f.ShowDialog(Me)
        If Not f.IsDisposed Then
            f.Dispose()
        End If

        f = Nothing

    End Sub

    Private Sub BtnOption_Click(sender As Object, e As EventArgs) Handles BtnOption.Click

        ' Same pattern as the sub-server dialog: a modal form owned by this one, then disposed.
        Dim f As New 端末情報登録_オプション設定
        f.ShowDialog(Me)
        If Not f.IsDisposed Then
            f.Dispose()
        End If

        f = Nothing

    End Sub

#End Region

#Region " Control Event "

    Private Sub ChkMdbDouble_CheckedChanged(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) Handles ChkMdbDouble.CheckedChanged

        mFlagEdit = True

    End Sub

    Private Sub ChkSqlPort_CheckedChanged(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) Handles ChkSqlPort.CheckedChanged

        ' Toggling Enabled raises TxtSqlPort_EnabledChanged, which updates the port box's back
        ' color.
        If Me.ChkSqlPort.Checked Then
            '選択時、ポート入力可能
            TxtSqlPort.Enabled = True

        Else
            '未選択時、入力不可
            TxtSqlPort.Enabled = False

        End If

        mFlagEdit = True

    End Sub

    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

        '画面が閉じられていればエラー画面を閉じる
        Me.DisposeErrorBox()

    End Sub

    ''' <summary>
    ''' A negative answer from ShowQuestionBox cancels the close and keeps the form open with its
    ''' edits. When mFlagEdit is false, the form closes without asking.
    ''' </summary>
    Private Sub Form_FormClosing(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        '入力が変更されている場合
        If mFlagEdit Then

            '確認メッセージ
            If Not Me.ShowQuestionBox(Me, "変更した内容は保存されていません。" & _
                                          "↓設定を終了し変更を破棄しますか？", False) Then

                '終了をキャンセル
                e.Cancel = True
                Exit Sub

            End If

        End If

    End Sub

    Private Sub 端末情報登録_接続設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' While Ctrl and Shift are both held, all three password boxes show their text in plain
        ' form.
        If e.Control AndAlso e.Shift Then

            '入力された情報をマスクしないプレフィックスキーの指定
            Me.TxtSqlPassword.UseSystemPasswordChar = False
            Me.TxtMdbPassword.UseSystemPasswordChar = False
            Me.TxtMdbPasswordSub.UseSystemPasswordChar = False

        End If

    End Sub

    Private Sub 端末情報登録_接続設定_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        ' When either Ctrl or Shift is released, the text is masked again, so no key-up can leave
        ' the passwords showing once the combination breaks.
        If (Not e.Control) Or (Not e.Shift) Then

            '入力された情報をマスクするプレフィックスキーの指定
            Me.TxtSqlPassword.UseSystemPasswordChar = True
            Me.TxtMdbPassword.UseSystemPasswordChar = True
            Me.TxtMdbPasswordSub.UseSystemPasswordChar = True

        End If

    End Sub

    ''' <summary>
    ''' Setting controls here raises their CheckedChanged and TextChanged handlers, which set
    ''' mFlagEdit. The flag is cleared near the end of this method, so a form that was only opened
    ''' does not ask before closing.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'エラー画面の初期化
        Me.InitializeErrorBox(Me, AppGlobal.System)

        'データベースの種類
        Dim wDbKind As DatabaseKind

        Dim wTKind As TerminalModeKind
        Dim wSql As System.Data.SqlClient.SqlConnectionStringBuilder
        Dim wMdb1 As System.Data.OleDb.OleDbConnectionStringBuilder
        Dim wMdb2 As System.Data.OleDb.OleDbConnectionStringBuilder

        Dim wIsSqlSelected As Boolean
        Dim wIsMdbSelected As Boolean

        'データベースの種類を取得
        wDbKind = AppGlobal.DB.GetSettingDatabaseKind(True)

        wTKind = AppGlobal.Terminal.ModeKind

        'サーバーの場合は選択されている状態にする
        If AppGlobal.System.SystemBefore Then
            wTKind = TerminalModeKind.SERVER
        End If


        'データベース情報を取得
        wSql = AppGlobal.DB.GetConnectionStringSql(0)
        wMdb1 = AppGlobal.DB.GetConnectionStringMdb(0, True)
        wMdb2 = AppGlobal.DB.GetConnectionStringMdb(1, False)

        wIsSqlSelected = (wDbKind = DatabaseKind.SqlServer)
        wIsMdbSelected = (wDbKind = DatabaseKind.MdbJet) Or (wDbKind = DatabaseKind.MdbJetDouble)

        ' When the stored kind is neither SQL nor mdb, the default is SQL under SystemBefore and
        ' mdb otherwise. As a result, one kind radio always starts checked.
        If Not wIsSqlSelected And Not wIsMdbSelected Then
            If AppGlobal.System.SystemBefore Then
                wIsSqlSelected = True
            Else
                wIsMdbSelected = True
            End If
        End If

        '設定された種類のラジオボタンを選択状態にする
        Me.RdoKindSql.Checked = wIsSqlSelected
        Me.RdoKindMdb.Checked = wIsMdbSelected

        '動作方法
        Me.RdoModeSpecific.Checked = (wTKind = TerminalModeKind.SPECIFIC)
        Me.RdoModeServer.Checked = (wTKind = TerminalModeKind.SERVER)

        'サーバーの場合動作方法を非表示
        If AppGlobal.System.SystemBefore Then
            Me.GrpMode.Visible = False
            ' The hidden mode group's space goes to the kind group, which is stretched to the mode
            ' group's right edge. For example, with GrpKind.Left 10, GrpMode.Left 200 and
            ' GrpMode.Width 150, the width becomes 340.
            Me.GrpKind.Width = Me.GrpMode.Left + Me.GrpMode.Width - Me.GrpKind.Left
        End If

        'サーバー名とポート番号を分割
        Dim wSlashFlagIndex As Integer = wSql.DataSource.LastIndexOf(Chr(44))
        ' LastIndexOf(Chr(44)) finds the last comma. For "myhost,1433" the index is 6, so the
        ' server is "myhost" and the port is "1433". A data source without a comma gives -1, which
        ' leaves the port box empty and disabled.
        Me.ChkSqlPort.Checked = (wSlashFlagIndex >= 0)
        If wSlashFlagIndex >= 0 Then

            '分割テキスト
            Dim wSlashed As String = wSql.DataSource

            'ポート番号としてフラグ位置から後ろの文字列を入力する
            Me.TxtSqlServer.Text = wSlashed.Substring(0, wSlashFlagIndex).Trim
            Me.TxtSqlPort.Text = wSlashed.Substring(wSlashFlagIndex + 1, wSlashed.Length - wSlashFlagIndex - 1).Trim

            '入力欄を変更
            Me.TxtSqlPort.Enabled = True
            Me.TxtSqlPort.BackColor = TxtSqlServer.BackColor


        Else
            Me.TxtSqlServer.Text = wSql.DataSource.Trim
            Me.TxtSqlPort.Text = String.Empty

            '入力欄を変更
            Me.TxtSqlPort.Enabled = False
            Me.TxtSqlPort.BackColor = Me.GrpSql.BackColor

        End If

        Me.TxtSqlCatalog.Text = wSql.InitialCatalog
        Me.RdoSqlLoginWindows.Checked = wSql.IntegratedSecurity
        Me.RdoSqlLoginServer.Checked = Not wSql.IntegratedSecurity

        ' The user ID and password boxes are enabled only for SQL Server login, matching what
        ' RdoSqlLoginServer_CheckedChanged does later.
        If Not wSql.IntegratedSecurity Then
            'ユーザーIDとパスワードを入力可能
            Me.TxtSqlUserID.Enabled = True
            Me.TxtSqlPassword.Enabled = True
            Me.TxtSqlUserID.BackColor = TxtSqlServer.BackColor
            Me.TxtSqlPassword.BackColor = TxtSqlServer.BackColor
        Else
            'ユーザーIDとパスワードを入力不可
            Me.TxtSqlUserID.Enabled = False
            Me.TxtSqlPassword.Enabled = False
            Me.TxtSqlUserID.BackColor = Me.TxtSqlUserID.Parent.BackColor
            Me.TxtSqlPassword.BackColor = Me.TxtSqlPassword.Parent.BackColor

        End If
        Me.TxtSqlUserID.Text = wSql.UserID
        Me.TxtSqlPassword.Text = wSql.Password

        ' The password boxes start masked whatever their designer setting was. The Ctrl+Shift
        ' handlers toggle the mask from this state.
        Me.TxtSqlPassword.UseSystemPasswordChar = True
        Me.TxtMdbPassword.UseSystemPasswordChar = True
        Me.TxtMdbPasswordSub.UseSystemPasswordChar = True

        Me.TxtMdbPath.Text = wMdb1.DataSource
        Me.TxtMdbPassword.Text = AppGlobal.DB.GetMdbPassword(wMdb1)
        ' ChkMdbDouble is usable only while the mdb kind is selected, the same rule that
        ' RdoKind_CheckedChanged keeps when the kind changes.
        Me.ChkMdbDouble.Enabled = Me.RdoKindMdb.Checked
        Me.ChkMdbDouble.Checked = (wDbKind = DatabaseKind.MdbJetDouble)

        Me.TxtMdbPathSub.Text = wMdb2.DataSource
        Me.TxtMdbPasswordSub.Text = AppGlobal.DB.GetMdbPassword(wMdb2)

        If AppGlobal.System.SystemBefore Then

            'サブサーバ設定をサーバーから選択可能にする
            Me.BtnSubServer.Visible = True

        End If

        '編集フラグを開放
        mFlagEdit = False

        '保存後にアプリケーション終了の案内を表示するか否か
        mShowAttention = False

        ' When there is no owner, or the owner is the login form, the save message leaves out the
        ' notice that the application will close.
        If Me.Owner IsNot Nothing Then
            mShowAttention = Not (Me.Owner.GetType Is GetType(Mirenia.Login))
        End If

    End Sub

    Private Sub RdoKind_CheckedChanged(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) _
                                       Handles RdoKindMdb.CheckedChanged, RdoKindSql.CheckedChanged

        ' Unchecking the mdb radio clears and disables ChkMdbDouble, so MdbJetDouble cannot stay
        ' selected alongside SQL. Both radios raise this event when the choice switches.
        If sender.Equals(RdoKindMdb) Then
            'Mdbチェックボックス

            If Not Me.RdoKindMdb.Checked Then
                'Mdb選択が解除された場合@2つめ保存をチェックマーク外し
                Me.ChkMdbDouble.Checked = False
            End If

            Me.ChkMdbDouble.Enabled = Me.RdoKindMdb.Checked

        End If

        mFlagEdit = True

    End Sub

    Private Sub RdoSqlLoginServer_CheckedChanged(ByVal sender As Object, _
                                                 ByVal e As System.EventArgs) Handles RdoSqlLoginServer.CheckedChanged

        ' Unchecking this radio also raises this event when Windows login is chosen. The user ID
        ' and password boxes are then disabled and given their parent's color.
        If Me.RdoSqlLoginServer.Checked Then
            'ユーザーIDとパスワードを入力可能
            Me.TxtSqlUserID.Enabled = True
            Me.TxtSqlPassword.Enabled = True
            Me.TxtSqlUserID.BackColor = TxtSqlServer.BackColor
            Me.TxtSqlPassword.BackColor = TxtSqlServer.BackColor
        Else
            'ユーザーIDとパスワードを入力不可
            Me.TxtSqlUserID.Enabled = False
            Me.TxtSqlPassword.Enabled = False
            Me.TxtSqlUserID.BackColor = Me.TxtSqlUserID.Parent.BackColor
            Me.TxtSqlPassword.BackColor = Me.TxtSqlPassword.Parent.BackColor
        End If

        mFlagEdit = True

    End Sub

    ''' <summary>
    ''' The port box's back color follows its Enabled state. Enabled uses the server box's color and
    ''' disabled uses the SQL group's color, the same colors Form_Load applies.
    ''' </summary>
    Private Sub TxtSqlPort_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSqlPort.EnabledChanged

        If TxtSqlPort.Enabled Then
            TxtSqlPort.BackColor = TxtSqlServer.BackColor
        Else
            TxtSqlPort.BackColor = GrpSql.BackColor
        End If

    End Sub

    ''' <summary>
    ''' Any change in these text boxes marks the form as edited, so FormClosing asks before the
    ''' changes are lost.
    ''' </summary>
    Private Sub TextInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                TxtMdbPassword.TextChanged, _
                TxtMdbPath.TextChanged, _
                TxtMdbPasswordSub.TextChanged, _
                TxtMdbPathSub.TextChanged, _
                TxtSqlPassword.TextChanged, _
                TxtSqlUserID.TextChanged, _
                TxtSqlCatalog.TextChanged, _
                TxtSqlServer.TextChanged, _
                TxtSqlPort.TextChanged

        mFlagEdit = True

    End Sub

#End Region

#Region " Function "

    Private Sub setDbFileFilter(ByVal pAdd As Boolean)

        Dim wAdd As String = ""
        ' Option Compare Text makes this comparison case-insensitive, so an extension of "MDB"
        ' adds nothing. Any other extension, such as "tlc", gives the filter
        ' "ＤＢファイル|*.mdb;*.tlc|すべてのファイル|*.*".
        If pAdd AndAlso DatabaseOperateJet.SavingExt(False) <> "mdb" Then
            wAdd = ";*." & DatabaseOperateJet.SavingExt(False)
        End If

        OfdMdbPath.Filter = "ＤＢファイル|*.mdb" & wAdd & "|すべてのファイル|*.*"

    End Sub

#End Region

End Class
