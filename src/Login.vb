' Drives application start-up: the constructor reads command-line switches and picks a background
' image, Form_Load creates shared AppGlobal objects and hides inputs, and Form_Shown prepares a
' local MDB (asking for an archive password when only a .zip or .tlc exists) before connecting
' through startConnect. startConnect loads settings, runs the existence-guarded schema and
' master-data upgrades in valueInitialize and arranges the login controls. BtnLogin_Click
' authenticates, retrying on an alternate database, closes after the fourth failure, and otherwise
' hides this form and shows Menu. mInitialized prevents a second connect, mReadOnlyFlg softens the
' close prompt, and Ctrl held sets gExitFlg, which closing can act on.
Option Compare Text

Imports System.Data.OleDb
Imports System.Configuration

''' <summary>
'''  ログインフォーム
''' </summary>
''' <remarks></remarks>
Public Class Login

    '*****************************************************************************
    '**  Class                            :  Login
    '*****************************************************************************

#Region "変数"
    ' ■定数
    Private Const LOGIN_ERROR_RETRY_MAX = 3 ' ログイン失敗の許容回数

    ' 画面サイズ
    Private Const CLIANT_WIDTH = 560
    Private Const CLIANT_HEIGHT = 380

    Private Const KEY_CONFIG As String = "ConfigStr"    'データベースタイトル取得キー

    'ログイン画面プロセスチェック(指定すると、ログイン画面でプロセス確認と交付機確認を入れます)
    'MIRENIA.EXE.CONFIG内にキー指定が必要です。
    Private Const KEY_PROCESS As String = "ProcessCheck"
    '端末接続時(性能アップのための特別)に親機のIPアドレスを指定してください。
    Private Const KEY_OYAIP As String = "OyaIPAddress"
    ''' <summary>
    ''' appSettings key read in Form_Shown only when SystemBefore is False. A value that converts to
    ''' True switches BA7NCooperation on and refreshes the terminal setting; False or a missing key
    ''' leaves whatever the terminal setting already holds. A value that is not a Boolean string
    ''' makes CType throw.
    ''' </summary>
    Private Const KEY_USE_BA7N As String = "UseBA7N"

    '画像ファイル格納ディレクトリ
    Private Const IMAGE_DIRECTORY As String = "Image"
    Private Const IMAGE_DIRECTORY_SUB As String = "Menu"
    Private Const IMAGE_FILE_NAME As String = "LoginBack.png"
    ''' <summary>
    ''' Used instead of IMAGE_FILE_NAME when SystemKind is TRK. Both names are looked up under
    ''' StartupPath\Image\Menu, and a file that cannot be loaded leaves the form without a
    ''' background, which in turn makes LblTitle visible.
    ''' </summary>
    Private Const IMAGE_FILE_NAME_投票履歴管理 As String = "LoginBackTRK.png"

    ''' <summary>
    ''' Set True only at the very end of a successful startConnect. While True, startConnect returns
    ''' 正常 at once without reconnecting, and Form_Shown takes its short path (logout, re-enable
    ''' inputs) instead of preparing and connecting again.
    ''' </summary>
    Private mInitialized As Boolean = False                 ' フォーム初期処理済フラグ
    ''' <summary>
    ''' Counts failed logins in BtnLogin_Click. Failures one to LOGIN_ERROR_RETRY_MAX show the error
    ''' and let the user retry; the next failure closes the form. A successful login resets it to 0.
    ''' </summary>
    Private mLoginErrorCount As Integer = 0                 ' ログイン試行回数
    ''' <summary>
    ''' Filled from the argument following LOGINID. When non-empty, Form_Shown copies it (and
    ''' mLoginPSWD when given) into the text boxes, locks them and clicks BtnLogin.
    ''' </summary>
    Private mLoginID As String = String.Empty               ' ログインID
    Private mLoginPSWD As String = String.Empty             ' パスワード

    ''' <summary>
    ''' Set when start-up cannot continue: the parent-machine check is refused, the archive password
    ''' dialog is not completed, or a configured database cannot be reached in NEVER mode.
    ''' FormClosing then only announces the shutdown instead of asking whether to end.
    ''' </summary>
    Private mReadOnlyFlg As Boolean = False                 ' データベースチェック状況による読み込み専用フラグ

    ''' <summary>
    ''' True only when the ProcessCheck appSettings value converts to True. Form_Shown then runs the
    ''' parent-machine check, using mOyaIPAddress, before any connection, provided SystemBefore is
    ''' False.
    ''' </summary>
    Private mProcessCheck As Boolean = False                ' //立上時にプロセスチェック
    Private mOyaIPAddress As String = String.Empty          ' //親機IPアドレスを保存
#End Region
    '-----------------
    '| プロパティ
    '-----------------
    Public gExitFlg As Boolean = False              'Ctrlキー押下で処理中断
    ''' <summary>
    ''' When already True as the form is first shown, Form_Shown returns at once and no preparation,
    ''' connection or login setup happens.
    ''' </summary>
    Public mCloseFlg As Boolean = False             'データベースチェック状況によりフォームを閉じるフラグ

#Region "フォーム関連イベント"
    'Ctrlキー
    Private mCtrlDown As Boolean = False

    ''' <summary>
    ''' フォーム　コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        Dim strImageDir As String
        Dim strImageFile As String

        ' Reset before parsing so DEBUG must be passed on each launch. RunDebug later decides
        ' whether errors caught while reading the voter ledger or the polls name are shown or only
        ' swallowed.
        AppGlobal.RunDebug = False

        ' コマンドライン引数の解析
        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            ' String.Equals is an ordinal, case-sensitive comparison and is not affected by Option
            ' Compare Text, so each switch must match exactly as written.
            If My.Application.CommandLineArgs(i).Equals("DEBUG") Then
                AppGlobal.RunDebug = True
            ElseIf My.Application.CommandLineArgs(i).Equals("LOGINID") Then
                ' The value is taken from the following argument, so LOGINID must not be the last
                ' argument. That value argument is still visited by the loop afterwards and
                ' compared against the switch names like any other.
                mLoginID = My.Application.CommandLineArgs(i + 1).ToString
            ElseIf My.Application.CommandLineArgs(i).Equals("LOGINPSWD") Then
                mLoginPSWD = My.Application.CommandLineArgs(i + 1).ToString
            ElseIf My.Application.CommandLineArgs(i).Equals("BACKUP_MDB") Then
                ' Queues a pair in AutoExecInfo: the backup form's index as its decimal number
                ' (ToString("d")), followed by the mode, MDB here and ZIP in the next branch.
                AppGlobal.AutoExecInfo.Add(FormIndex.管理_バックアップ.ToString("d"))
                AppGlobal.AutoExecInfo.Add("MDB")
            ElseIf My.Application.CommandLineArgs(i).Equals("BACKUP_ZIP") Then
                AppGlobal.AutoExecInfo.Add(FormIndex.管理_バックアップ.ToString("d"))
                AppGlobal.AutoExecInfo.Add("ZIP")
            End If
        Next

        mLoginErrorCount = 0

        ' このメソッド呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        '*** ログインフォーム サイズ設定を行う
        Me.SetWindowSize(CLIANT_WIDTH, CLIANT_HEIGHT)

        ' 背景画像の設定
        strImageDir = System.IO.Path.Combine(Application.StartupPath, System.IO.Path.Combine(IMAGE_DIRECTORY, IMAGE_DIRECTORY_SUB))
        ' Any failure loading the image (missing file, unreadable format) is caught and leaves
        ' BackgroundImage Nothing, which the title label below uses as its signal to show the
        ' system name as text.
        Try
            strImageFile = IMAGE_FILE_NAME
            Select Case AppGlobal.System.SystemKind
                Case SystemKindKind.TRK
                    strImageFile = IMAGE_FILE_NAME_投票履歴管理
                Case Else
                    strImageFile = IMAGE_FILE_NAME
            End Select
            Me.BackgroundImage = System.Drawing.Image.FromFile(System.IO.Path.Combine(strImageDir, strImageFile))
            Me.BackgroundImageLayout = ImageLayout.Stretch
        Catch ex As Exception
            Me.BackgroundImage = Nothing
        End Try

        ' The system name is always put into LblTitle, but the label is shown only when no
        ' background image was loaded.
        LblTitle.Text = getSystemName()
        LblTitle.Visible = (Me.BackgroundImage Is Nothing)

        ' BtnSetting is stacked exactly over BtnLogin. The code switches which of the two is
        ' visible, and TxtInput_KeyDown clicks whichever one is visible when Enter is pressed.
        BtnSetting.Left = BtnLogin.Left
        BtnSetting.Top = BtnLogin.Top
        BtnSetting.Visible = False

        ' Set after InitializeComponent and the layout steps, so the stored reference points to a
        ' fully built form.
        AppGlobal.LoginRef = Me

        ' フォーム初期処理未実行を明示
        mInitialized = False
    End Sub

    ''' <summary>
    ''' 終了ボタン
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BtnEnd_Click(sender As System.Object, e As System.EventArgs) Handles BtnEnd.Click, BtnCEnd.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' ログイン・設定ボタン
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BtnLogin_Click(sender As System.Object, e As System.EventArgs) Handles BtnLogin.Click, BtnSetting.Click
        ' Handles both buttons. Authentication runs first in either case; afterwards BtnSetting
        ' opens the connection settings dialog and reconnects, while BtnLogin saves terminal
        ' settings if needed, resolves the log path and opens Menu.
        Dim expLogin As MessageDialogErrorException
        Dim strLoginID As String = TxtLoginID.Text.Trim()
        Dim strPassword As String

        ' The ID is trimmed before this check, so an ID of only spaces is rejected as empty and
        ' focus returns to the ID box.
        If strLoginID.Length < 1 Then
            Me.ShowErrorBox(Nothing, "ログインＩＤを入力してください。")
            TxtLoginID.Focus()
            Exit Sub
        End If

        ' The password is trimmed too, so leading or trailing spaces typed into it are dropped
        ' before User.Login receives it.
        strPassword = TxtPassword.Text.Trim()

        ' ログイン処理(接続先切替時は再試行)
        Do
            ' Cleared on every pass so a success after switching databases is not mistaken for the
            ' earlier failure.
            expLogin = Nothing
            Try
                ' The last argument requests a password check unless LoginPasswordOmit is set. Any
                ' exception other than MessageDialogErrorException is wrapped in ExceptionCommon
                ' so both kinds are handled alike below. The loop repeats only while the failure
                ' names a database and SwitchAliveDatabase answers Yes.
                AppGlobal.User.Login(strLoginID, strPassword, AppGlobal.DB, Not AppGlobal.System.LoginPasswordOmit)
            Catch ex As MessageDialogErrorException
                expLogin = ex
            Catch ex As Exception
                expLogin = New ExceptionCommon(ex.Message, ex)
            End Try

            ' Integer.MinValue is the marker this class uses for "no database index"; only a real
            ' index makes asking to switch databases meaningful, so success or a marker-only
            ' failure ends the loop.
            If expLogin Is Nothing OrElse expLogin.DatabaseIndex = Integer.MinValue Then
                Exit Do
            End If
        Loop While Me.SwitchAliveDatabase(expLogin.DatabaseIndex) = System.Windows.Forms.DialogResult.Yes

        ' Worked example with LOGIN_ERROR_RETRY_MAX = 3: failures one, two and three show the
        ' error and re-enable both inputs; the fourth shows the message with the shutdown notice
        ' and closes the form.
        If expLogin IsNot Nothing Then
            mLoginErrorCount += 1
            If mLoginErrorCount <= LOGIN_ERROR_RETRY_MAX Then
                Me.ShowErrorBox(Nothing, expLogin)
                TxtLoginID.Enabled = True
                TxtPassword.Enabled = True
                TxtLoginID.Focus()
                Exit Sub
            End If

            ' Hidden before Close so FormClosing sees Visible = False and skips its confirmation;
            ' the message has already told the user the program is ending.
            Me.ShowErrorBox(Nothing, expLogin.Message & "↓" & getSystemName() & " を終了します。")
            Me.Hide()
            Me.Close()
            Exit Sub
        End If

        ' sender identifies the pressed button, including clicks raised through PerformClick from
        ' Form_Shown, startConnect or the Enter key handler.
        If sender.Equals(BtnSetting) Then
            ' 接続設定
            Me.Enabled = False
            Dim frmSetting As New 端末情報登録_接続設定
            frmSetting.ShowDialog(Me)
            Me.Enabled = True

            ' If the dialog left a database configured, startConnect(-1) is called and any result
            ' other than 正常 closes the form. Because startConnect returns 正常 immediately once
            ' mInitialized is True, this reconnects only when no connection has succeeded yet.
            ' Without a configuration the form stays open for another attempt.
            If AppGlobal.DB.IsSetting() Then
                If Me.startConnect(-1) <> ConnectResult.正常 Then
                    Me.Close()
                End If
                Exit Sub
            End If
        Else
            ' 端末設定の自動保存
            If Not AppGlobal.System.SystemBefore AndAlso Not AppGlobal.Terminal.Initialzed Then
                ' Terminal settings are saved automatically only when SystemBefore is False, the
                ' terminal is not yet initialised and the database is an MDB kind; SQL Server
                ' skips this. A False result from autoSaveTerminalSetting closes the form before
                ' the menu opens.
                Select Case AppGlobal.DB.Kind
                    Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble
                        If Not Me.autoSaveTerminalSetting() Then
                            Me.Close()
                            Exit Sub
                        End If
                End Select
            End If

            ' With SYSTEMID naming the terminal settings are re-read after login; a failure is
            ' only shown and the login continues to the menu.
            If AppGlobal.Terminal.SystemNameKind = SystemNameKindKind.SYSTEMID Then
                Try
                    AppGlobal.Terminal.GetSetting(AppGlobal.DB)
                Catch ex As Exception
                    Me.ShowErrorBox(AppGlobal.User, "端末設定の取得に失敗しました。", ex)
                End Try
            End If

            ' The error-log folder is resolved from the connection kind before the menu opens.
            ' setOutPutPath returns True on every path, so the Close branch is not taken with its
            ' current body.
            If Not AppGlobal.System.SystemBefore Then
                Dim dbKind As DatabaseKind = AppGlobal.DB.Kind
                If Not Me.setOutPutPath(dbKind) Then
                    Me.Close()
                    Exit Sub
                End If
            End If

            ' メニュー表示
            Me.Hide()
            mLoginErrorCount = 0
            ' Menu is shown with this form as owner, which is why the form is hidden rather than
            ' closed: an owned form closes together with its owner. The failure count is reset so
            ' the next login starts fresh.
            Dim frmMenu As New Menu()
            frmMenu.Show(Me)
        End If
    End Sub

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Form_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        '-----------------
        '| 入力コントロール
        '-----------------
        TxtLoginID.Text = String.Empty
        TxtPassword.Text = String.Empty

        '-----------------
        '| 操作可否
        '-----------------
        TxtLoginID.Enabled = False
        TxtPassword.Enabled = False
        ' Inputs start disabled and, further down, hidden; only the end button stays usable until
        ' Form_Shown has connected or decided which setting mode applies.
        BtnLogin.Enabled = False
        BtnSetting.Enabled = False
        BtnEnd.Enabled = True

        ' データベース関連
        If AppGlobal.DB Is Nothing Then
            ' Each shared object is created only while still Nothing, so objects already set up
            ' before this form loads are kept rather than replaced.
            AppGlobal.DB = New Database()
        End If

        ' データ書式処理
        If AppGlobal.Format Is Nothing Then
            AppGlobal.Format = New FormatValue()
        End If

        ' システム設定
        If AppGlobal.System Is Nothing Then
            AppGlobal.System = New SystemSetting()
        End If

        ' 端末設定
        If AppGlobal.Terminal Is Nothing Then
            AppGlobal.Terminal = New TerminalSetting()
        End If

        ' ログインユーザ
        If AppGlobal.User Is Nothing Then
            AppGlobal.User = New UserAccount()
        End If

        ' 選挙情報
        If AppGlobal.Election Is Nothing Then
            AppGlobal.Election = New ElectionInformation()
        End If

        ' *** ログイン画面に表示するシステム名取得方法を設定(読込前に設定すること。)
        AppGlobal.Terminal.SystemNameKind = TerminalSetting.SystemNameKindConfig

        ' *** Configよりプロセスチェック必要をセット
        Dim lProcessCheck As String = ConfigurationManager.AppSettings.Item(KEY_PROCESS)

        ' A missing key yields Nothing, which VB treats as equal to "", so parsing is skipped.
        ' Otherwise CType accepts only Boolean text such as True or False and throws on anything
        ' else; a False value leaves mProcessCheck False.
        If lProcessCheck <> "" Then
            Dim lBool As Boolean = CType(lProcessCheck, Boolean)
            If lBool Then
                mProcessCheck = lBool
                ' The parent IP address is read only when process checking is on; Form_Shown hands
                ' it to the parent-machine confirmation when the database sits on a network path.
                mOyaIPAddress = ConfigurationManager.AppSettings.Item(KEY_OYAIP)
            End If
        End If

        ' 各コントロールを配置
        Me.TxtLoginID.Visible = False
        Me.TxtPassword.Visible = False
        Me.LblLoginID.Visible = False
        Me.LblPassword.Visible = False
        Me.BtnLogin.Visible = False
        Me.BtnSetting.Visible = False
        Me.BtnEnd.Visible = False
        ' Only the loading label is visible while Form_Shown works; its branches decide which
        ' inputs reappear.
        Me.LblLoading.Visible = True

    End Sub

    ''' <summary>
    ''' フォーム表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Form_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown

        ' データベース接続状態
        Dim CreateDbSucceed As Boolean = False

        ' キャンセル指定時
        If mCloseFlg Then Exit Sub

        ' 親機確認・親機起動処理
        If Me.mProcessCheck And Not AppGlobal.System.SystemBefore Then
            ' 使用中のDBを確認(親機IPアドレスの取得)
            If AppGlobal.DB.GetSettingDatabaseKind(False) = DatabaseKind.SqlServer Then
                'SQLの場合は、不要
            Else
                ' The main MDB's DataSource decides the branch: a UNC path (starting with \\)
                ' means the database lives on another machine, so that parent machine must be
                ' confirmed; a local path means this machine starts in the parent role.
                Dim slocalPath As String = String.Empty
                Dim tCn As OleDbConnectionStringBuilder = AppGlobal.DB.GetConnectionStringMdb(0, False)
                slocalPath = tCn.DataSource
                ' Substring(0, 2) requires DataSource to have at least two characters.
                If slocalPath.Substring(0, 2) = "\\" Then
                    ' ローカルディスクにDBがない
                    If FormSelector.Show_親機確認(Me.mOyaIPAddress, 1, Me) = False Then
                        ' Declining or failing the parent check closes the form in read-only mode,
                        ' so closing only announces the shutdown.
                        mReadOnlyFlg = True
                        Me.Close()
                        Exit Sub
                    End If
                Else
                    '*** 自端末にある場合は、親機起動(常にローカルになる)
                    Call FormSelector.Show_親機起動(Me)
                End If
            End If
        End If

        ' When a connection already succeeded (mInitialized True) no preparation or connection is
        ' repeated: the user is logged out, inputs are re-enabled for single sign-on and only the
        ' end button is restored. Focus and the clock are handled by VisibleChanged.
        If mInitialized Then
            ' 二重実行の場合は画面遷移後に。
            AppGlobal.User.Logout()
            If AppGlobal.System.SingleSignOn Then
                Me.TxtLoginID.Enabled = True
                Me.TxtPassword.Enabled = True
            End If

            ' ログイン情報の初期化(2nd時)
            Me.LblLoading.Visible = False
            Me.BtnEnd.Visible = True
            Exit Sub
        End If

        ' *** データベース設定の有無判定
        If AppGlobal.DB.IsSetting Then
            ' データベース設定あり

            If AppGlobal.DB.GetSettingDatabaseKind(False) <> DatabaseKind.SqlServer Then
                ' MDBの場合、ローカルファイルの準備を行う
                Dim pthLocal As String = String.Empty
                ' Index 0 is the main MDB; getMdbPath wraps its DataSource so the .zip and .tlc
                ' sibling names can be derived for unZip.
                Dim tPathM As stMdbPath
                tPathM = getMdbPath(0)

                pthLocal = tPathM.PathMdb

                ' ネットワーク上のDBは対象外
                If pthLocal.Substring(0, 2) <> "\\" Then

                    '原DBを避難場所にコピーする必要があるか？判定
                    Dim BackupHDD As String = AppGlobal.DB.GetSettingMainMdbSavePath
                    ' BackupHDD is the configured save folder for a copy of the main MDB.
                    ' blnBackupMiss stays True when no folder is set or the copy is missing there.
                    ' Example: with a folder set and main.mdb already in it, the unZip step for
                    ' the main database is skipped and no copy is made.
                    Dim strOthMDB As String = ""
                    Dim blnBackupMiss As Boolean = True
                    If BackupHDD <> "" Then
                        Dim strNowOyaFileName As String = System.IO.Path.GetFileName(pthLocal)
                        strOthMDB = System.IO.Path.Combine(BackupHDD, strNowOyaFileName)

                        ' 避難場所に既にある場合はコピーしない
                        If System.IO.File.Exists(strOthMDB) Then
                            blnBackupMiss = False
                        End If
                    End If

                    'ローカルMDBが圧縮・暗号化されている場合に「パスワード確認フォーム」に渡すパスワード
                    Dim PWD As String = ""
                    ' PWD is passed ByRef, so a password accepted for the main archive is offered
                    ' again to the second archive of a MdbJetDouble setup.
                    If blnBackupMiss Then
                        If Me.unZip(tPathM, PWD) = False Then
                            mReadOnlyFlg = True
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                    ' The second MDB (index 1) is checked only for MdbJetDouble, and it goes
                    ' through unZip regardless of the saved-copy check; cancelling closes the form
                    ' as read-only.
                    If AppGlobal.DB.GetSettingDatabaseKind(False) = DatabaseKind.MdbJetDouble Then
                        ' Unzipの処理
                        tPathM = getMdbPath(1)
                        If Me.unZip(tPathM, PWD) = False Then
                            mReadOnlyFlg = True
                            Me.Close()
                            Exit Sub
                        End If
                    End If

                    ' The copy is made after the unZip step, so it is taken from the prepared
                    ' .mdb, and only when the save folder did not already hold one.
                    If BackupHDD <> "" Then
                        If blnBackupMiss Then
                            If System.IO.File.Exists(pthLocal) Then
                                System.IO.File.Copy(pthLocal, strOthMDB) '原DBを避難場所にコピー
                            End If
                        End If
                        ' Both paths are recorded whenever a save folder is configured, including
                        ' when the copy already existed from an earlier start.
                        AppGlobal.DB.MainMdbHddPath = strOthMDB
                        AppGlobal.DB.MainMdbPathSetting = pthLocal
                    End If
                End If

            End If

            ' データベース接続オブジェクト生成開始
            Select Case startConnect(0)
                ' Index 0 connects the main server. エラー接続 reaches this point only when
                ' startConnect found that a sub server can take over, so it leads to
                ' changeToSubServer; every other non-正常 result counts as failure.
                Case ConnectResult.正常
                    CreateDbSucceed = True
                Case ConnectResult.エラー接続
                    ' サブサーバへの切り替え
                    CreateDbSucceed = changeToSubServer()
                Case Else
                    ' エラー
                    CreateDbSucceed = False
            End Select
        End If

        ' 設定タイプにより動作を分岐
        Me.LblLoading.Visible = False
        Me.BtnEnd.Visible = True
        ' CheckSetting decides what follows a failed or absent connection: NEVER closes the form,
        ' FORCE opens the connection settings dialog, and any other value shows the ID and
        ' password fields with BtnSetting as the action button.
        If Not CreateDbSucceed Then
            Select Case AppGlobal.Terminal.CheckSetting
                Case CheckSettingKind.NEVER ' 設定なしは、閉じる!!
                    ' Only a configured but unreachable database marks the close as read-only;
                    ' with no configuration at all the normal exit question appears and the user
                    ' may cancel the close.
                    If AppGlobal.DB.IsSetting() Then
                        ' 設定されてるが接続できない
                        mReadOnlyFlg = True
                    End If
                    Me.Close()

                Case CheckSettingKind.FORCE ' 強制的に設定させる場合

                    Me.Enabled = False
                    Dim frmSetting As New 端末情報登録_接続設定
                    frmSetting.ShowDialog(Me)
                    Me.Enabled = True

                    ' After the dialog, a still missing configuration or a non-正常 startConnect
                    ' closes the form; otherwise the connection made by startConnect stays in use.
                    If Not AppGlobal.DB.IsSetting Then
                        ' 未設定なら終了する
                        Me.Close()
                    ElseIf Me.startConnect(-1) <> ConnectResult.正常 Then
                        ' 失敗したら終了する
                        Me.Close()
                    End If
                    CreateDbSucceed = True

                Case Else ' ログインID入力からの場合

                    Me.TxtLoginID.Visible = True
                    Me.TxtPassword.Visible = True
                    Me.LblLoginID.Visible = True
                    Me.LblPassword.Visible = True
                    Me.TxtLoginID.Enabled = True
                    Me.TxtPassword.Enabled = True
                    ' BtnLogin stays hidden but enabled while BtnSetting is shown in the same
                    ' spot, so Enter in either text box clicks BtnSetting, which logs in and then
                    ' opens the connection settings.
                    Me.BtnLogin.Visible = False
                    Me.BtnLogin.Enabled = True
                    Me.BtnSetting.Visible = True
                    Me.BtnSetting.Enabled = True

                    Me.TxtLoginID.Focus()
            End Select
        End If

        If AppGlobal.System.SystemBefore = False Then
            ' BA7N連携有無使用可否の設定を決定
            Dim sProcessCheck As String = ConfigurationManager.AppSettings.Item(KEY_PROCESS)

            sProcessCheck = ConfigurationManager.AppSettings.Item(KEY_USE_BA7N)
            ' Only a value that converts to True changes anything; False or a missing key keeps
            ' the current BA7NCooperation value.
            If sProcessCheck <> "" Then
                Dim bBool As Boolean = CType(sProcessCheck, Boolean)
                If bBool Then
                    AppGlobal.Terminal.BA7NCooperation = bBool
                    AppGlobal.Terminal.RefreshSetting()
                End If
            End If
        End If

        ' ***BA7N
        Call CheckBA7NConnection(LblIcoBA7N)

        ' DB接続成功
        If CreateDbSucceed Then
            ' 投票所名など
            PollsNameView()
        End If

        ' コマンドライン指定のログイン処理？
        If mLoginID <> String.Empty Then
            ' IDセット
            TxtLoginID.Text = mLoginID

            ' Without LOGINPSWD the password box keeps the empty text set earlier, and the login
            ' is attempted with it.
            If mLoginPSWD <> String.Empty Then
                ' パスワードセット
                TxtPassword.Text = mLoginPSWD
            End If

            ' ログイン関連操作遮断
            TxtLoginID.Enabled = False
            ' Inputs are locked before the automatic click; a failed login re-enables them, so a
            ' wrong command-line password becomes an ordinary failed attempt counted toward the
            ' limit.
            TxtPassword.Enabled = False
            BtnLogin.Visible = True
            BtnLogin.Enabled = True
            BtnSetting.Visible = False
            BtnSetting.Enabled = False

            ' ログイン直接実行
            BtnLogin.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' フォーム終了
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Form_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Prompts only while the form is visible; closing after Hide, as on the fourth failed
        ' login, ends without any prompt. In read-only mode the user is only informed; otherwise
        ' answering No sets e.Cancel and the form stays open.
        If Me.Visible Then
            ' 表示中の場合のみ
            If mReadOnlyFlg Then
                ' 読込専用でクローズ確認
                Me.ShowErrorBox(Nothing, Me.getSystemName & "を終了します。")
            Else
                If Me.ShowQuestionBox(Me, Me.getSystemName & "を終了しますか？", True) = False Then
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' フォームクローズ処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Form_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' データ更新タイマー禁止
        Me.TimNow.Enabled = False

        ' Applies to MDB kinds only: unless UsePasswordZip is MDB, the 接続解除 dialog runs when
        ' ZipCompress is set or Ctrl is held (gExitFlg), and only for a database on a local path.
        ' The MDB connection is then closed with True, and DB is disposed for every kind
        ' afterwards.
        If AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
            If AppGlobal.System.UsePasswordZip <> UsePasswordZipKind.MDB Then
                If AppGlobal.System.ZipCompress Or Me.gExitFlg Then
                    Dim tConnect As OleDbConnectionStringBuilder
                    Dim tPath As String = String.Empty
                    tConnect = AppGlobal.DB.GetConnectionStringMdb(0, False)
                    tPath = tConnect.DataSource
                    If tPath.Substring(0, 2) <> "\\" Then
                        ' ネットワークファイルでない場合は接続解除処理
                        Dim mFrm As 接続解除 = New 接続解除
                        ' The dialog result is not acted on; closing continues whatever the user
                        ' chose.
                        If mFrm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                        End If
                    End If
                End If
            End If
            ' データベースの切断
            AppGlobal.DB.CloseConnection(True)
        End If

        AppGlobal.DB.Dispose()
    End Sub


    ''' <summary>
    ''' フォーム表示非表示時処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Form_VisibleChanged(sender As System.Object, e As System.EventArgs) Handles MyBase.VisibleChanged

        ' Hiding, as done before the menu opens, stops the clock and disposes the error box.
        ' Showing re-enables inputs for single sign-on, clears the password unless it may be
        ' omitted, re-creates the error box and restarts the clock.
        If Me.Visible = False Then
            ' 非表示の時点で処理を行う
            Me.TimNow.Enabled = False
            Me.DisposeErrorBox()
        Else
            ' 表示されたときに処理

            If AppGlobal.System.SingleSignOn Then
                Me.TxtLoginID.Enabled = True
                Me.TxtPassword.Enabled = True
            End If

            ' Focus goes to the password box when a password must be typed, otherwise to the login
            ' button so that Enter logs in directly.
            If AppGlobal.System.LoginPasswordOmit = False Then
                Me.TxtPassword.Text = String.Empty
                Me.TxtPassword.Focus()
            Else
                Me.BtnLogin.Focus()
            End If

            Me.InitializeErrorBox(Me, AppGlobal.System)
            Me.showSystemInformation()
            Me.TimNow.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' ID・パスワード入力欄の KeyDownイベント
    ''' (ENTER押下でボタンの実行をエミュレーション)
    ''' </summary>
    ''' <param name="sender">ID・パスワードのテキストボックス</param>
    ''' <remarks></remarks>
    Private Sub TxtInput_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtLoginID.KeyDown, TxtPassword.KeyDown
        ' KeyData equals Keys.Return only when no modifier is held, so Shift+Enter or Ctrl+Enter
        ' do nothing here. Whichever of the two stacked buttons is visible receives the click, and
        ' both run the same handler.
        If e.KeyData = Keys.Return Then
            If BtnLogin.Visible Then
                BtnLogin.PerformClick()
            Else
                BtnSetting.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Login画面の時間を更新する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TimNow_Tick(sender As System.Object, e As System.EventArgs) Handles TimNow.Tick
        ' Rewrites the whole information block on each tick, not only the clock: machine name,
        ' version and configuration label are set again too.
        Call showSystemInformation()
    End Sub

    ''' <summary>
    ''' フォームキー押下
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Form_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' e.Control is True for any key pressed while Ctrl is held, including Ctrl itself.
        ' gExitFlg then stays True until a key is released with Ctrl no longer held; in that
        ' window BtnCEnd, which closes the form through the same handler as BtnEnd, replaces
        ' BtnEnd when SystemBefore is False and UsePasswordZip is not MDB.
        If e.Control Then
            Me.gExitFlg = True 'KeyDown発生で中断要求
            If AppGlobal.System.SystemBefore = False And AppGlobal.System.UsePasswordZip <> UsePasswordZipKind.MDB Then
                Me.BtnCEnd.Visible = True
                Me.BtnEnd.Visible = False
            End If
            ' mCtrlDown is tracked only with BA7N cooperation; LblIcoBA7N_Click needs it True to
            ' offer the test output.
            If AppGlobal.Terminal.BA7NCooperation = True Then
                mCtrlDown = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' フォームキー押上（解除）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Form_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Mirror of Form_KeyDown: the first key-up without Ctrl held clears gExitFlg, restores
        ' BtnEnd and clears mCtrlDown.
        If e.Control = False Then
            Me.gExitFlg = False 'KeyUp発生で中断解除
            If AppGlobal.System.SystemBefore = False And AppGlobal.System.UsePasswordZip <> UsePasswordZipKind.MDB Then
                Me.BtnCEnd.Visible = False
                Me.BtnEnd.Visible = True
            End If
            If AppGlobal.Terminal.BA7NCooperation = True Then
                mCtrlDown = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' 交付機アイコンクリック(Ctrl押下時にテスト出力)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LblIcoBA7N_Click(sender As System.Object, e As System.EventArgs) Handles LblIcoBA7N.Click
        ' The test output needs BA7N cooperation and Ctrl held at click time. After the question
        ' is confirmed, mCtrlDown is cleared only when CheckBA7NTEST returns True, while the
        ' reminder message appears whatever that result is.
        If AppGlobal.Terminal.BA7NCooperation = True And mCtrlDown = True Then

            Dim strMSG As String = String.Empty
            strMSG = "交付機へのテスト出力を行います。"
            If ShowQuestionBox(Me, strMSG, True, True) Then

                If Me.CheckBA7NTEST Then
                    mCtrlDown = False
                End If
                strMSG = "↓投票用紙が正常に交付されましたら、投票用紙を抜き取り↓"
                strMSG = strMSG & "リモコンのカウンターのクリアを必ず行ってください。"
                ShowInformationBox(Me, strMSG)
            End If

        End If
    End Sub


    ''' <summary>
    ''' MDBパス取得処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function getMdbPath(ByVal pDbMainSub As Integer) As stMdbPath
        ' pDbMainSub is 0 for the main MDB and 1 for the second one, as used by Form_Shown for
        ' MdbJetDouble; only the DataSource part of the connection string is kept.
        Dim tConnect As OleDbConnectionStringBuilder
        tConnect = AppGlobal.DB.GetConnectionStringMdb(pDbMainSub, False)
        getMdbPath = New stMdbPath(tConnect.DataSource)
    End Function

    ''' <summary>
    ''' Returns True when the .mdb already exists or the パスワード確認 dialog ends with Yes, and False
    ''' when none of .mdb, .zip or .tlc exists or the dialog ends any other way. When both archives
    ''' exist the .tlc one is passed to the dialog. On Yes, pPWD receives the dialog's password so
    ''' the next call can offer it again.
    ''' </summary>
    Private Function unZip(ByVal pMdbPath As stMdbPath,
                           Optional ByRef pPWD As String = "") As Boolean

        Dim blnMDB As Boolean = System.IO.File.Exists(pMdbPath.PathMdb)
        Dim blnZIP As Boolean = System.IO.File.Exists(pMdbPath.PathZip)
        Dim blnENC As Boolean = System.IO.File.Exists(pMdbPath.PathEnc)

        Dim dlt As DialogResult

        unZip = True

        ' All three missing: the message lists the folder and the three candidate names; for
        ' main.mdb these are main.mdb, main.zip and main.tlc.
        If blnMDB = False AndAlso blnZIP = False AndAlso blnENC = False Then
            Dim strMsg As String = "使用するデータベースファイルが見つかりません。"
            strMsg = strMsg & vbNewLine
            strMsg = strMsg & vbNewLine & "【フォルダ】"
            strMsg = strMsg & vbNewLine & pMdbPath.Dir
            strMsg = strMsg & vbNewLine
            strMsg = strMsg & vbNewLine & "【データベースファイル】"
            strMsg = strMsg & vbNewLine & "  " & pMdbPath.FileNameMdb & "、" _
                   & pMdbPath.FileNameZip & "、" _
                   & pMdbPath.FileNameEnc & "　のいずれか"
            ShowInformationBox(Me, strMsg)
            Return False
        End If

        If blnMDB = False Then
            Dim paswd As New パスワード確認
            If blnENC Then
                paswd.pZipPath = pMdbPath.PathEnc
            Else
                paswd.pZipPath = pMdbPath.PathZip
            End If
            paswd.pMDBPath = pMdbPath.PathMdb
            paswd.pPWD = pPWD
            ' Shown without an owner; the outcome is read back from the dialog's DialogResult and
            ' only Yes counts as success. The dialog is disposed in both cases.
            paswd.ShowDialog()
            dlt = paswd.DialogResult
            If dlt = System.Windows.Forms.DialogResult.Yes Then
                pPWD = paswd.pPWD
                unZip = True
            Else
                unZip = False
            End If
            paswd.Dispose()
        End If

    End Function

#End Region

    ''' <summary>
    ''' 端末設定の自動保存(投票区コードの判定)
    ''' </summary>
    ''' <returns>保存成功</returns>
    ''' <remarks></remarks>
    Private Function autoSaveTerminalSetting() As Boolean

        ' Finds the polls code from the voter ledger: one distinct code is used as is, several are
        ' narrowed by the code embedded in the MDB file name when the system settings are
        ' initialised. A found code is saved and the terminal settings re-read. Returns False only
        ' when that re-read finally fails; when no code is found nothing is saved and True is
        ' returned.
        Dim _pollsCode As String
        Dim result As Boolean
        Dim sqlString As String
        Dim dt As DataTable = Nothing
        Dim dbIndex As Integer

        _pollsCode = Nothing
        sqlString = "SELECT DISTINCT [投票区コード] FROM [選挙人台帳];"

        ' The query is retried on an alternate database while no code was found, the error carried
        ' a DatabaseIndex and SwitchAliveDatabase answers Yes. A query that succeeds without a
        ' unique code leaves dbIndex at the marker and ends the loop.
        Do
            dbIndex = Integer.MinValue
            Try
                ' データテーブルの生成
                dt = AppGlobal.DB.GetDataTable(sqlString)
                If dt.Rows.Count = 1 Then
                    ' 選択できたら採用
                    _pollsCode = Me.GetString(dt.Rows(0).Item("投票区コード"))
                ElseIf dt.Rows.Count > 1 AndAlso AppGlobal.System.Initialzed Then
                    ' DBのパスによる検索
                    Dim strLocalPath As String = AppGlobal.DB.GetConnectionStringMdb(0, False).DataSource
                    ' Worked example with PlacePollsCode = 3 and a file named ABC012.mdb:
                    ' LastIndexOf(".mdb") equals Length - 4, so the check passes and Substring
                    ' takes the three characters before the extension, "012", which must match
                    ' exactly one ledger code. The Length guard keeps the Substring start index
                    ' from going negative.
                    If strLocalPath.Length > AppGlobal.System.PlacePollsCode + 3 Then
                        Dim intFileName As Integer = strLocalPath.LastIndexOf(".mdb")
                        If intFileName >= strLocalPath.Length - 4 Then
                            strLocalPath = strLocalPath.Substring(intFileName - AppGlobal.System.PlacePollsCode, AppGlobal.System.PlacePollsCode)
                            sqlString = "[投票区コード]=" & Me.GetSqlStringValue(strLocalPath)
                            Dim selectRows As DataRow() = dt.Select(sqlString)
                            If selectRows.Length = 1 Then
                                _pollsCode = Me.GetString(selectRows(0).Item("投票区コード"))
                            End If
                            selectRows = Nothing
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Errors are shown only in debug runs; otherwise the failure just leaves the code
                ' unset, and the loop condition decides whether to retry.
                If AppGlobal.RunDebug Then
                    Call Me.ShowErrorBox(AppGlobal.User, "選挙人台帳の情報取得中にエラーが発生しました。", ex, sqlString)
                End If
                If TypeOf ex Is MessageDialogErrorException Then
                    dbIndex = CType(ex, MessageDialogErrorException).DatabaseIndex
                End If
                _pollsCode = Nothing
            Finally
                If dt IsNot Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If
            End Try
        Loop While _pollsCode Is Nothing AndAlso dbIndex <> Integer.MinValue AndAlso Me.SwitchAliveDatabase(dbIndex) = System.Windows.Forms.DialogResult.Yes

        result = Not (_pollsCode Is Nothing)

        ' 端末設定の保存
        If result Then
            Try
                ' The saved state is reset before PollsCode is assigned and written. A failure
                ' while saving is shown only in debug runs and does not change the result, so the
                ' re-read below still runs.
                AppGlobal.Terminal.ResetSaveSetting()
                AppGlobal.Terminal.PollsCode = _pollsCode
                AppGlobal.Terminal.SaveSetting(AppGlobal.DB, AppGlobal.User)
            Catch ex As Exception
                If AppGlobal.RunDebug Then
                    Call Me.ShowErrorBox(AppGlobal.User, "端末情報の保存中にエラーが発生しました。", ex)
                End If
            End Try
        End If

        ' 端末設定の再取得
        If result Then
            ' Re-read loop: result starts True, is cleared on failure, and the loop exits on
            ' success, on an error without a database index, or when switching is declined;
            ' otherwise result is set True again and the read retried on the switched database.
            Do
                dbIndex = Integer.MinValue
                Try
                    AppGlobal.Terminal.GetSetting(AppGlobal.DB)
                Catch ex As Exception
                    Call Me.ShowErrorBox(AppGlobal.User, "端末設定の取得に失敗しました。↓" & getSystemName() & "を再起動してください。", ex)
                    result = False
                    If TypeOf ex Is MessageDialogErrorException Then
                        dbIndex = CType(ex, MessageDialogErrorException).DatabaseIndex
                    End If
                End Try

                If result OrElse dbIndex = Integer.MinValue OrElse Me.SwitchAliveDatabase(dbIndex) <> System.Windows.Forms.DialogResult.Yes Then
                    Exit Do
                End If
                result = True
            Loop

            If Not result Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' システム情報の表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub showSystemInformation()
        ' Called after connecting, on each show and by the clock timer. The date is formatted
        ' through AppGlobal.Format with an era-style pattern, and the machine label falls back to
        ' the Windows computer name only when no terminal object exists.
        Dim strConfig As String

        LblSystemNow.Text = AppGlobal.Format.ToJP(DateTime.Now, "gy年M月d日 HH:mm")

        If AppGlobal.Terminal IsNot Nothing Then
            LblMachineName.Text = AppGlobal.Terminal.SystemName.ToUpper()
        Else
            LblMachineName.Text = SystemInformation.ComputerName.ToUpper()
        End If

        ' Shows all four assembly version parts joined by dots, for example 1.2.3.4.
        LblNum.Text = My.Application.Info.Version.Major.ToString() & "." _
                    & My.Application.Info.Version.Minor.ToString() & "." _
                    & My.Application.Info.Version.Build.ToString() & "." _
                    & My.Application.Info.Version.Revision.ToString()

        ' A missing ConfigStr key returns Nothing and the label is cleared instead of keeping old
        ' text.
        strConfig = ConfigurationManager.AppSettings.Item(KEY_CONFIG)
        If strConfig IsNot Nothing Then
            LblConfig.Text = strConfig
        Else
            LblConfig.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' データベース接続開始
    ''' </summary>
    ''' <param name="intMainSub">接続先(メイン・サブ)</param>
    ''' <returns>接続結果</returns>
    ''' <remarks></remarks>
    Private Function startConnect(Optional ByVal intMainSub As Integer = -1) As ConnectResult

        ' Once a connection has succeeded, later calls return 正常 without reconnecting, so calls
        ' from Form_Shown, the settings dialog path and the sub-server switch never connect twice.
        If mInitialized Then
            Return ConnectResult.正常
        End If

        ' Without a configured database there is nothing to connect; エラーその他 makes every caller
        ' treat it as a plain failure.
        If Not AppGlobal.DB.IsSetting() Then
            Return ConnectResult.エラーその他
        End If

        Dim result As ConnectResult = ConnectResult.正常
        Dim dbIndex As Integer
        Dim expConnect As Exception
        Dim succeed As Boolean = True

        expConnect = Nothing
        dbIndex = Integer.MinValue

        ' The form is disabled with a wait cursor while connecting, and DoEvents lets it repaint
        ' first. These are restored before returning; on the retry path the recursive call does
        ' the restoring.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        Application.DoEvents()

        Try
            ' intMainSub selects the target: 0 from Form_Shown, 1 from changeToSubServer and -1
            ' after the settings dialog. DummyRead then probes the new connection with a one-row
            ' read.
            AppGlobal.DB.CreatConnection(intMainSub)
            result = Me.DummyRead(expConnect)

            ' valueInitializeSetting runs before any setting is read; the system, terminal, format
            ' and election data are then loaded in this order from the same connection.
            If result = ConnectResult.正常 Then
                Me.valueInitializeSetting()
                AppGlobal.System.GetSetting(AppGlobal.DB)
                AppGlobal.Terminal.GetSetting(AppGlobal.DB)
                AppGlobal.Format.GetFormatData(AppGlobal.DB)
                AppGlobal.Election.GetData(AppGlobal.DB)
            Else
                ' When a sub server can take over, the error is only logged and DummyRead's result
                ' is returned for the caller to act on. Otherwise the error is shown, the result
                ' forced to エラーその他 and any DatabaseIndex kept for a retry. Either way the
                ' half-made connection is destroyed.
                If AppGlobal.DB.CanChangeToSubServer Then
                    Call Me.OnlyOutputError(AppGlobal.User, Nothing, expConnect, Nothing)
                Else
                    Call Me.ShowErrorBox(AppGlobal.User, Nothing, expConnect)
                    result = ConnectResult.エラーその他
                    If expConnect IsNot Nothing AndAlso TypeOf expConnect Is MessageDialogErrorException Then
                        dbIndex = CType(expConnect, MessageDialogErrorException).DatabaseIndex
                    End If
                End If
                AppGlobal.DB.DestroyConnection()
                succeed = False
            End If
        Catch ex As Exception
            Call Me.ShowErrorBox(Nothing, ex)
            succeed = False
            result = ConnectResult.エラーその他
            If TypeOf ex Is MessageDialogErrorException Then
                dbIndex = CType(ex, MessageDialogErrorException).DatabaseIndex
            End If
        End Try

        ' 当日分割テスト用データの確認
        If succeed AndAlso Not AppGlobal.System.SystemBefore AndAlso (AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble) Then
            ' Runs only for MDB kinds with SystemBefore False after a good connection.
            ' GetTestInfo(True) returning 1 only shows a notice, while an exception fails the
            ' whole connection and may trigger a database switch.
            Try
                Dim objSplit As New 上流連携_当日用分割処理
                If objSplit.GetTestInfo(True) = 1 Then
                    Me.ShowInformationBox(Me, "このデータはテスト用のデータになります。")
                End If
            Catch ex As Exception
                Call Me.ShowErrorBox(Nothing, "当日分割テスト用識別情報の取得中にエラーが発生しました。", ex)
                succeed = False
                result = ConnectResult.エラーその他
                If TypeOf ex Is MessageDialogErrorException Then
                    dbIndex = CType(ex, MessageDialogErrorException).DatabaseIndex
                End If
            End Try
        End If

        ' For MDB kinds the shared connection is opened and kept open with OpenConnection(True);
        ' valueInitialize then runs the schema and master-data upgrades for every kind, after the
        ' open whatever its outcome.
        If succeed Then
            If AppGlobal.DB.Kind = DatabaseKind.MdbJet Or AppGlobal.DB.Kind = DatabaseKind.MdbJetDouble Then
                Try
                    AppGlobal.DB.OpenConnection(True)
                Catch ex As Exception
                    Call Me.ShowErrorBox(Nothing, ex)
                    succeed = False
                    result = ConnectResult.エラーその他
                    If TypeOf ex Is MessageDialogErrorException Then
                        dbIndex = CType(ex, MessageDialogErrorException).DatabaseIndex
                    End If
                End Try
            End If
            Me.valueInitialize()
        End If

        LblLoading.Visible = False

        ' 接続先切替による再試行
        If Not succeed AndAlso dbIndex <> Integer.MinValue AndAlso Me.SwitchAliveDatabase(dbIndex) = System.Windows.Forms.DialogResult.Yes Then
            ' After a successful switch the whole connect is repeated with the same intMainSub;
            ' each new failure asks again, so repetition continues until a connect succeeds, no
            ' index is reported, or the user declines.
            Return Me.startConnect(intMainSub)
        End If

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        If Not succeed Then
            Return result
        End If

        ' mInitialized is set only here, after every step succeeded. InitializeErrorBox follows so
        ' the error box is built from the freshly loaded system settings.
        mInitialized = True
        Me.InitializeErrorBox(Me, AppGlobal.System)

        TxtLoginID.Text = String.Empty
        TxtPassword.Text = String.Empty
        LblLoginID.Visible = True
        TxtLoginID.Visible = True

        ' The password label and box are hidden entirely when the system lets the password be
        ' omitted.
        If AppGlobal.System.LoginPasswordOmit Then
            LblPassword.Visible = False
            TxtPassword.Visible = False
        Else
            LblPassword.Visible = True
            TxtPassword.Visible = True
        End If

        ' Three start modes: single sign-on fills SingleSignOnID, locks the fields and clicks
        ' BtnLogin; SYSTEMID naming fills the Windows user name, leaves the fields editable and
        ' clicks BtnLogin; otherwise the user types. In all three BtnLogin replaces BtnSetting as
        ' the visible button.
        If AppGlobal.System.SingleSignOn Then
            TxtLoginID.Enabled = False
            TxtPassword.Enabled = False
            TxtLoginID.Text = AppGlobal.System.SingleSignOnID
            BtnLogin.Visible = True
            BtnLogin.Enabled = True
            BtnSetting.Visible = False
            BtnSetting.Enabled = False
            BtnLogin.PerformClick()
        ElseIf AppGlobal.System.SystemNameKind = SystemNameKindKind.SYSTEMID Then
            TxtLoginID.Enabled = True
            TxtPassword.Enabled = True
            TxtLoginID.Text = Environment.UserName
            BtnLogin.Visible = True
            BtnLogin.Enabled = True
            BtnSetting.Visible = False
            BtnSetting.Enabled = False
            BtnLogin.PerformClick()
        Else
            TxtLoginID.Enabled = True
            TxtPassword.Enabled = True
            BtnLogin.Visible = True
            BtnLogin.Enabled = True
            BtnSetting.Visible = False
            BtnSetting.Enabled = False
            TxtLoginID.Focus()
        End If

        Me.showSystemInformation()

        Return result
    End Function

    ''' <summary>
    ''' サブサーバへの切り替え
    ''' </summary>
    ''' <returns>切り替え成功</returns>
    ''' <remarks></remarks>
    Private Function changeToSubServer() As Boolean
        ' Pings the configured server name first. If it answers, no switch is offered and the user
        ' is told to check the settings and database. If it does not answer, the user is asked,
        ' and on Yes startConnect(1) connects to the sub server and its description is shown.
        ' Returns True only when that connect gives 正常.
        Dim result As Boolean = False
        Dim isAlive As Boolean
        Dim strServerName As String = AppGlobal.DB.GetSettingServerName()

        isAlive = Me.Ping(strServerName)

        If isAlive Then
            Me.ShowErrorBox(Nothing, "データベースに接続できませんでした。↓接続設定内容およびデータベースの起動状態を確認してください。")
        Else
            Dim frmConfirm As New サブサーバ切り替え確認
            Dim dlgResult As DialogResult
            frmConfirm.ShowDialog()
            dlgResult = frmConfirm.DialogResult
            frmConfirm.Dispose()

            If dlgResult = System.Windows.Forms.DialogResult.Yes Then
                With LblLoading
                    .Text = "サブサーバに切り替え中です。"
                    .Visible = True
                End With

                If Me.startConnect(1) = ConnectResult.正常 Then
                    With LblSubConnected
                        .Text = AppGlobal.DB.GetSettingSubConnectingShowing()
                        .Visible = True
                    End With
                    result = True
                End If
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' マスタＤＢ不在時の自動作成処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub valueInitialize()
        ' Runs after every successful connect and brings the schema and master data up to the
        ' layout the program expects. Steps are guarded by sqlHasData, sqlHasTable or HasColumn,
        ' so a database that already has a change is left as it is, and writes go through
        ' sqlExecuteUpdate, which logs a failure rather than throwing. Order matters where later
        ' checks read views created earlier, such as the PBT05 rows queried through
        ' 期日前帳票カスタマイズ関連マスタ.
        Dim strSql As String

        If AppGlobal.DB Is Nothing Then
            ' データベース管理クラスの宣言が必要
            Exit Sub
        End If

        If Not AppGlobal.DB.IsCreated Then
            ' データベースと接続する
            Exit Sub
        End If

        '---------------------
        ' 選挙人異動情報の異動日・異動届出日の未設定値を補正
        Dim strParamIDO_Sql01 As String = "SELECT TOP 1 * FROM 選挙人異動情報 WHERE [異動日] IS NULL OR [異動日]<=0 OR [異動処理日] IS NULL OR [異動処理日]<=0;"
        ' A TOP 1 probe runs before updating so the two UPDATEs execute only when a bad row
        ' exists; they run in one sqlExecuteUpdate call and therefore one transaction. Missing or
        ' non-positive values become Integer.MinValue (-2147483648).
        If sqlHasData(strParamIDO_Sql01) = True Then
            Dim strParamIDO_Sql02 As String = String.Concat("UPDATE [選挙人異動情報] SET [異動日]=", Integer.MinValue, " WHERE [異動日] IS NULL OR [異動日]<= 0;")
            Dim strParamIDO_Sql03 As String = String.Concat("UPDATE [選挙人異動情報] SET [異動届出日]=", Integer.MinValue, " WHERE [異動届出日] IS NULL OR [異動届出日]<= 0;")

            Me.sqlExecuteUpdate(strParamIDO_Sql02, strParamIDO_Sql03)

        End If

        ' ***************************************
        ' チェンジオーバー時の初期データ登録
        Try

            ' Errors from ChangeoverData are logged, with the SQL when the exception carries it,
            ' and the remaining upgrades still run.
            Call Constituency.ChangeoverData(AppGlobal.DB, AppGlobal.User)

        Catch ex As Exception
            If TypeOf ex Is MessageDialogErrorException Then
                Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, CType(ex, MessageDialogErrorException).SqlString)
            Else
                Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, String.Empty)
            End If
        End Try

        ' 和暦マスタに令和の追加 (the era list was read before this step, so it is read again)
        If Me.valueInitializeNengo() Then AppGlobal.Format.GetFormatData(AppGlobal.DB)

        ' グループ情報テーブルの調整
        Call Me.valueInitializeAdjustGroupTable()

        ' ラベル項目マスタの追加処理(連携・当日用分割処理のため)
        If Not sqlHasData("SELECT TOP 1 * FROM ラベル項目マスタ WHERE ID = 'LBM00' AND CodeI = 25;") Then
            ' Rows 25 and 26 are checked separately by their own CodeI, so a partly upgraded table
            ' receives only the row it lacks.
            strSql = "INSERT INTO ラベル項目マスタ([ID],[CodeI],[DataI],[DataS],[UpdateTime],[UpdateUser]) VALUES"
            strSql = strSql & " ('LBM00', 25, 0,'請求方法', " & AppGlobal.DB.GetServerNowSql & ", '634');"
            sqlExecuteUpdate(strSql)
        End If
        If Not sqlHasData("SELECT TOP 1 * FROM ラベル項目マスタ WHERE ID = 'LBM00' AND CodeI = 26;") Then
            strSql = "INSERT INTO ラベル項目マスタ([ID],[CodeI],[DataI],[DataS],[UpdateTime],[UpdateUser]) VALUES"
            strSql = strSql & " ('LBM00', 26 , 0,'投票所名称', " & AppGlobal.DB.GetServerNowSql & ", '634');"
            sqlExecuteUpdate(strSql)
        End If
        ' Row 27 is inserted with CodeS '12'. When no other LBM00 row yet has a CodeS, all rows
        ' below 27 get CodeS from CodeI with 12 skipped: CodeI 11 gives '11', 12 gives '13', 26
        ' gives '27'. The expression is written per engine, CAST and CASE for SQL Server, CStr and
        ' IIf for Jet.
        If Not sqlHasData("SELECT TOP 1 * FROM ラベル項目マスタ WHERE ID = 'LBM00' AND CodeI = 27;") Then
            '性別（1 or 2）を追加する
            strSql = "INSERT INTO ラベル項目マスタ([ID],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser]) VALUES"
            strSql = strSql & " ('LBM00', 27 , '12', 1,'性別（1 or 2）', " & AppGlobal.DB.GetServerNowSql & ", '634');"
            sqlExecuteUpdate(strSql)
            'ラベル項目マスタのCodeS設定
            If Not Me.sqlHasData("SELECT TOP 1 * FROM ラベル項目マスタ WHERE ID = 'LBM00' AND CodeI <> 27 AND CodeS IS NOT NULL;") Then
                strSql = "UPDATE ラベル項目マスタ SET [CodeS] = "
                Select Case AppGlobal.DB.Kind
                    Case DatabaseKind.SqlServer
                        strSql = strSql & "CAST((CASE WHEN [CodeI] < 12 THEN [CodeI] ELSE [CodeI] + 1 END) AS varchar(2)) "
                    Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble
                        strSql = strSql & "CStr(IIf([CodeI] < 12, [CodeI], [CodeI] + 1)) "
                End Select
                strSql = strSql & ", [UpdateTime] = " & AppGlobal.DB.GetServerNowSql
                strSql = strSql & ", [UpdateUser] = '634' "
                strSql = strSql & "WHERE ID = 'LBM00' AND CodeI < 27;"
                sqlExecuteUpdate(strSql)
            End If
        End If

        ' 期日前帳票リスト関連マスタ等のビューを追加
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            ' Views over 汎用マスタ are created on SQL Server only, two per sqlExecuteUpdate call; each
            ' pair is created when its first view name is missing.
            If Not sqlHasTable("期日前帳票リスト関連マスタ") Then
                sqlExecuteUpdate("CREATE VIEW 期日前帳票リスト関連マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='PBT01');",
                                 "CREATE VIEW 期日前帳票統計関連マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='PBT02');")
                sqlExecuteUpdate("CREATE VIEW 期日前帳票提出書類関連マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='PBT03');",
                                 "CREATE VIEW 期日前帳票その他関連マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='PBT04');")
            End If

            '当日帳票状況関連マスタ
            If Not sqlHasTable("当日帳票状況関連マスタ") Then
                sqlExecuteUpdate("CREATE VIEW 当日帳票状況関連マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='PBT11');",
                                 "CREATE VIEW 当日帳票投票数関連マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='PBT12');")
            End If

            ' 不要となった帳票ボタンマスタのビューを削除
            If sqlHasTable("期日前帳票ボタンマスタ") Then
                sqlExecuteUpdate("DROP VIEW 期日前帳票ボタンマスタ;")
            End If
            If sqlHasTable("当日帳票ボタンマスタ") Then
                sqlExecuteUpdate("DROP VIEW 当日帳票ボタンマスタ;")
            End If
        End If

        ' 入場券再発行理由マスタを追加
        If Not sqlHasTable("入場券再発行理由マスタ") Then
            ' R9 rows are copied only while TORMEDEX has none. Each INSERT is its own transaction,
            ' so a failure mid-loop keeps the rows already copied.
            If Not sqlHasData("SELECT TOP 1 * FROM TORMEDEX WHERE [c_id]='R9';") Then
                Dim strSql_001 As String = String.Empty
                Dim drw_001 As DataTable = Nothing
                Try
                    strSql_001 = "SELECT * FROM 入場券返送理由マスタ;"
                    drw_001 = AppGlobal.DB.GetDataTable(strSql_001)

                    For Each drwWkWK As DataRow In drw_001.Rows
                        ' Each row's key, sub-key and data are read as text and quoted through
                        ' GetSqlStringValue before being inserted as an R9 row.
                        strSql_001 = "INSERT INTO TORMEDEX([c_id],[c_key],[c_skey],[c_data])" & " VALUES ('R9'," & Me.GetSqlStringValue(Me.GetString(drwWkWK.Item("c_key"))) & "," & Me.GetSqlStringValue(Me.GetString(drwWkWK.Item("c_skey"))) & "," & Me.GetSqlStringValue(Me.GetString(drwWkWK.Item("c_data"))) & ");"
                        sqlExecuteUpdate(strSql_001)
                    Next
                    drw_001.Dispose() '終了処理
                    drw_001 = Nothing

                Catch ex As Exception
                    Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, strSql_001)
                End Try

                ' The column change runs whether or not the copy above succeeded, and the view is
                ' created whenever it was missing.
                sqlExecuteUpdate("ALTER TABLE 入場券返送情報 ALTER COLUMN 入場券返送理由 nvarchar(14) NULL;")
            End If
            sqlExecuteUpdate("CREATE VIEW 入場券再発行理由マスタ AS (SELECT * FROM TORMEDEX WHERE [c_id]='R9');")
        End If

        ' 自治体情報マスタを追加
        If Not sqlHasTable("自治体情報マスタ") Then
            sqlExecuteUpdate("CREATE VIEW 自治体情報マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='USR00');")
        End If

        ' 施設マスタの敬称を補正
        If sqlHasData("SELECT TOP 1 * FROM [施設マスタ] WHERE [c_swk]= '' OR [c_swk] = 'NULL';") Then
            ' Matches both an empty string and the literal text 'NULL', replacing either with the
            ' default honorific.
            strSql = "UPDATE [施設マスタ] SET [c_swk]='様' WHERE [c_swk]= '' OR [c_swk] = 'NULL';"
            sqlExecuteUpdate(strSql)
        End If

        ' ********************************
        ' 異動事由抄本表記の設定
        ' ***定数登録

        If Not sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'SET00' AND [CodeS] = 'CHT00';") Then
            strSql = String.Empty
            strSql = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])"
            strSql = strSql & " VALUES ('SET00','','CHT00',-1,'異動事由抄本表記'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strSql)
        End If

        If sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'SET00' AND [CodeS] = 'TJO00' AND [DataS] = '投票状態短縮名';") Then
            strSql = String.Empty
            strSql = "UPDATE [汎用マスタ] SET [DataS]='投票状態抄本表記' WHERE [CodeS] = 'TJO00';"
            Call sqlExecuteUpdate(strSql)
        End If

        '返票事由マスタの名称修正
        If sqlHasData("SELECT TOP 1 * FROM [返票事由マスタ] WHERE [c_key]= '0' AND [c_data] = '棄権返送';") Then
            strSql = String.Empty
            strSql = "UPDATE [返票事由マスタ] SET [c_data]='棄権' WHERE [c_key] = '0';"
            Call sqlExecuteUpdate(strSql)
        End If

        '執行日別施設別不在交付件数追加
        If Not Me.sqlHasTable("執行日別施設別不在交付件数") Then
            sqlExecuteUpdate("CREATE VIEW 執行日別施設別不在交付件数 AS (SELECT * FROM 汎用マスタ WHERE [ID]='SCT00');")
        End If

        ' 汎用マスタ「CHR00」コード入れ替え
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            ' Runs on SQL Server while CodeI 41 still holds '1'. The seven UPDATEs shift DataI
            ' values, each guarded by its own old value so a row already changed is not touched
            ' again; afterwards CodeI 41 holds '2' and the probe no longer matches.
            If sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'CHR00' AND [CodeI] = 41 AND [DataI] = '1';") Then
                strSql = String.Empty
                strSql = "UPDATE [汎用マスタ] SET [DataI]='2' WHERE [ID]= 'CHR00' AND [CodeI] = 41 AND [DataI] = '1';"
                Call sqlExecuteUpdate(strSql)
                strSql = "UPDATE [汎用マスタ] SET [DataI]='3' WHERE [ID]= 'CHR00' AND [CodeI] = 42 AND [DataI] = '2';"
                Call sqlExecuteUpdate(strSql)
                strSql = "UPDATE [汎用マスタ] SET [DataI]='4' WHERE [ID]= 'CHR00' AND [CodeI] = 43 AND [DataI] = '3';"
                Call sqlExecuteUpdate(strSql)
                strSql = "UPDATE [汎用マスタ] SET [DataI]='5' WHERE [ID]= 'CHR01' AND [CodeI] = 21 AND [DataI] = '4';"
                Call sqlExecuteUpdate(strSql)
                strSql = "UPDATE [汎用マスタ] SET [DataI]='1' WHERE [ID]= 'CHR01' AND [CodeI] = 31 AND [DataI] = '5';"
                Call sqlExecuteUpdate(strSql)

                strSql = "UPDATE [汎用マスタ] SET [DataI]='5' WHERE [ID]= 'CHR91' AND [CodeI] = 21 AND [DataI] = '4';"
                Call sqlExecuteUpdate(strSql)
                strSql = "UPDATE [汎用マスタ] SET [DataI]='1' WHERE [ID]= 'CHR91' AND [CodeI] = 31 AND [DataI] = '5';"
                Call sqlExecuteUpdate(strSql)
            End If
        End If

        ' *********************************
        ' 帳票ごとの提出書類有無設定
        ' **定数登録
        ' 期日前帳票提出書類関連マスタ「汎用マスタ(PBT03,4)」がなければ書き込み
        If Not sqlHasData("SELECT TOP 1 * FROM [期日前帳票提出書類関連マスタ] WHERE [CodeI]= 4 AND [DataI] = 4;") Then
            ' The check reads through the view 期日前帳票提出書類関連マスタ, while the row is written to the
            ' underlying 汎用マスタ with ID PBT03.
            Dim strSQLPBT03 As String = String.Empty
            strSQLPBT03 = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])"
            strSQLPBT03 = strSQLPBT03 & " VALUES ('PBT03',NULL,4,'1',4,'消込用差分帳票'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strSQLPBT03)
        End If

        ' **コード登録SQL
        If Not sqlHasData("SELECT TOP 1 * FROM [帳票レイアウトマスタ] WHERE [CodeI] = 114;") Then
            Dim strSql1 As String = String.Empty
            strSql1 = "INSERT INTO 帳票レイアウトマスタ([ID],[設定端末],[CodeI],[CodeS],[DataS],[UpdateTime],[UpdateUser])"
            strSql1 = strSql1 & " VALUES ('PLY00','',114,'',''," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strSql1)
        End If

        If Not sqlHasData("SELECT TOP 1 * FROM [帳票レイアウトマスタ] WHERE [CodeI] = 115;") Then
            Dim strSql2 As String = String.Empty
            strSql2 = "INSERT INTO 帳票レイアウトマスタ([ID],[設定端末],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])"
            strSql2 = strSql2 & " VALUES ('PLY00','',115,'',15,''," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strSql2)
        End If

        ' ********************************
        ' VCT00 初期データ登録(当日用)

        If AppGlobal.System.SystemBefore = False Then
            ' Only when SystemBefore is False and no VCT00 row exists at all: twenty rows are
            ' added for CodeI 1 to 10, each with CodeS '1' and '2' and DataI 0, every insert in
            ' its own transaction.
            If Not sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID] = 'VCT00';") Then
                Dim strSql_Lbm_1 As String = String.Empty
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',1,'1',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',1,'2',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',2,'1',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',2,'2',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',3,'1',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',3,'2',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',4,'1',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',4,'2',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',5,'1',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',5,'2',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',6,'1',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',6,'2',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',7,'1',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',7,'2',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',8,'1',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',8,'2',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',9,'1',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',9,'2',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',10,'1',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
                strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])"
                strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('VCT00',10,'2',0," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strSql_Lbm_1)
            End If
        End If

        '選挙種別マスタ修正
        If sqlHasData("SELECT TOP 1 * FROM [選挙種別マスタ] WHERE [c_key]= '04' AND [c_ad] = '参小';") Then
            strSql = String.Empty
            strSql = "UPDATE [選挙種別マスタ] SET [c_ad]='参選' WHERE [c_key] = '04';"
            Call sqlExecuteUpdate(strSql)
        End If

        '速報集計時刻表記変更(期日前)
        If sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='SET00' AND [CodeS]='TIM10';") Then
            ' TIM10 and TIM20 labels are rewritten on every start when the row exists and inserted
            ' otherwise, so the stored wording always matches these texts.
            Dim strTIM10 As String = String.Empty
            strTIM10 = "UPDATE [汎用マスタ] SET [DataS]='速報集計時刻　期日前' WHERE [ID]='SET00' AND [CodeS]='TIM10';"
            Call sqlExecuteUpdate(strTIM10)
        Else
            Dim strTIM10 As String = String.Empty
            strTIM10 = "INSERT INTO 汎用マスタ ( ID, 設定端末, CodeI, CodeS, DataI, DataS, DataD, UpdateTime, UpdateUser )" & " VALUES ('SET00', null, null, 'TIM10', 1, '速報集計時刻　期日前', null, " & AppGlobal.DB.GetServerNowSql & ", '634');"
            Call sqlExecuteUpdate(strTIM10)
        End If

        '速報集計時刻表記変更(当日用)
        If sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='SET00' AND [CodeS]='TIM20';") Then
            Dim strTIM20 As String = String.Empty
            strTIM20 = "UPDATE [汎用マスタ] SET [DataS]='速報集計時刻　当日' WHERE [ID]='SET00' AND [CodeS]='TIM20';"
            Call sqlExecuteUpdate(strTIM20)
        Else
            Dim strTIM20 As String = String.Empty
            strTIM20 = "INSERT INTO 汎用マスタ ( ID, 設定端末, CodeI, CodeS, DataI, DataS, DataD, UpdateTime, UpdateUser ) " & " VALUES ('SET00', null, null, 'TIM20', 1, '速報集計時刻　当日', null, " & AppGlobal.DB.GetServerNowSql & ", '634');"
            Call sqlExecuteUpdate(strTIM20)
        End If

        ' On SQL Server, a newly created 速報集計時刻当日マスタ view is seeded with thirteen TIM20 rows,
        ' CodeI 1 to 13, one per hour, each DataD carrying the time of day on a fixed base date;
        ' each insert is its own transaction.
        If AppGlobal.DB.GetSettingDatabaseKind(False) = DatabaseKind.SqlServer Then
            If AppGlobal.DB.IsTable("速報集計時刻当日マスタ") = False Then
                Dim strTIM20 As String = String.Empty
                strTIM20 = "CREATE VIEW 速報集計時刻当日マスタ AS SELECT * FROM 汎用マスタ WHERE ([ID] = 'TIM20');"
                Call sqlExecuteUpdate(strTIM20)

                ' デフォルト作成(8:00～20:00の1時間毎)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',1,'1900/01/01 8:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',2,'1900/01/01 9:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',3,'1900/01/01 10:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',4,'1900/01/01 11:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',5,'1900/01/01 12:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',6,'1900/01/01 13:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',7,'1900/01/01 14:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',8,'1900/01/01 15:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',9,'1900/01/01 16:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',10,'1900/01/01 17:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',11,'1900/01/01 18:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',12,'1900/01/01 19:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)
                strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',13,'1900/01/01 20:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
                Call sqlExecuteUpdate(strTIM20)

            End If

        End If

        '期日前事後再発行ボタン表記(初期値)
        If Not sqlHasData("SELECT TOP 1 * FROM [F表記期日前マスタ] WHERE [CodeI]= 110 AND [CodeS] = '102';") Then
            ' The check reads through F表記期日前マスタ (and F表記当日マスタ below), while inserts go to 汎用マスタ
            ' with IDs FNC10 and FNC20. VB strings have no escape sequences, so \n is stored as a
            ' backslash followed by n.
            Dim strSQLF_110_202 As String = String.Empty
            strSQLF_110_202 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('FNC10',110,'102','再発行\n取消'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strSQLF_110_202)
        End If

        '当日事後再発行ボタン表記(初期値)
        If Not sqlHasData("SELECT TOP 1 * FROM [F表記当日マスタ] WHERE [CodeI]= 110 AND [CodeS] = '202';") Then
            Dim strSQLF_110_202 As String = String.Empty
            strSQLF_110_202 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('FNC20',110,'202','再発行\n取消'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strSQLF_110_202)
        End If

        '代理事由マスタの名称変更
        If sqlHasData("SELECT TOP 1 * FROM [代理事由マスタ] WHERE [c_key]= '1' AND [c_data] = '文盲';") Then
            ' Renames reason '1' and removes reason '2' together; once renamed, the probe stops
            ' matching, so the delete is not repeated on later starts.
            Dim strDJJ As String = String.Empty
            strDJJ = "UPDATE [代理事由マスタ] SET [c_data]='心身の故障その他の事由' WHERE [c_key] = '1';"
            Call sqlExecuteUpdate(strDJJ)
            strDJJ = "DELETE [代理事由マスタ] WHERE [c_key] = '2';"
            Call sqlExecuteUpdate(strDJJ)
        End If

        '共通マスタ(TORMEDEX)の項目名変更
        If sqlHasData("SELECT TOP 1 * FROM [TORMEDEX] WHERE [c_id]= '00' AND [c_key]= '07' AND [c_data] = '地区名';") Then
            Dim strMTDB As String = String.Empty
            strMTDB = "UPDATE [TORMEDEX] SET [c_data]='施設分類' WHERE [c_id]= '00' AND [c_key]= '07';"
            Call sqlExecuteUpdate(strMTDB)
        End If

        '速報集計時刻20時追加
        If Not sqlHasData("SELECT TOP 1 * FROM [速報集計時刻当日マスタ] WHERE [CodeI] = 13;") Then
            ' Checks CodeI 13 through the 速報集計時刻当日マスタ view; a database holding only rows 1 to 12
            ' receives the missing last hourly row here.
            Dim strTIM20 As String = String.Empty
            strTIM20 = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])" & " VALUES ('TIM20',13,'1900/01/01 20:00'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strTIM20)
        End If

        '期日前帳票カスタマイズ関連追加
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            If Not sqlHasTable("期日前帳票カスタマイズ関連マスタ") Then
                sqlExecuteUpdate("CREATE VIEW 期日前帳票カスタマイズ関連マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='PBT05');")
            End If
        End If

        If Not sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID] = 'SET00' AND [CodeS] = 'PBT05';") Then
            Dim strSQL_汎用マスタ_PBT05 As String = String.Empty
            strSQL_汎用マスタ_PBT05 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('SET00',NULL,'PBT05','-1','期日前帳票ｶｽﾀﾏｲｽﾞ関連'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strSQL_汎用マスタ_PBT05)
        End If


        ' CodeI 1 and 2 are checked and inserted separately, so a list holding one of them gains
        ' only the other.
        If Not sqlHasData("SELECT TOP 1 * FROM [期日前帳票カスタマイズ関連マスタ] WHERE [CodeI] = 1;") Then
            Dim strSql_Lbm_1 As String = String.Empty
            strSql_Lbm_1 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])"
            strSql_Lbm_1 = strSql_Lbm_1 & " VALUES ('PBT05',1,'0',1,'年齢別当日有権者統計表'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strSql_Lbm_1)
        End If
        If Not sqlHasData("SELECT TOP 1 * FROM [期日前帳票カスタマイズ関連マスタ] WHERE [CodeI] = 2;") Then
            Dim strSql_Lbm_2 As String = String.Empty
            strSql_Lbm_2 = "INSERT INTO 汎用マスタ([ID],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])"
            strSql_Lbm_2 = strSql_Lbm_2 & " VALUES ('PBT05',2,'0',2,'日別年代別投票者数'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strSql_Lbm_2)
        End If

        ' 選挙人属性管理情報テーブルの作成
        If Not Me.sqlHasTable("選挙人属性管理情報") Then
            ' Column types differ per engine, bigint and varchar with a clustered primary key on
            ' SQL Server, DECIMAL and text on Jet, while the composite key ヘッダー, 個人番号, 管理コード is
            ' the same in both.
            Dim strSQLPerson As String = String.Empty
            Select Case AppGlobal.DB.Kind
                Case DatabaseKind.SqlServer
                    strSQLPerson = "CREATE TABLE [選挙人属性管理情報]([ヘッダー] [varchar](4) NOT NULL,[個人番号] [bigint] NOT NULL,"
                    strSQLPerson = strSQLPerson & "[申請年月日] [int] NULL,[交付年月日] [int] NULL,[有効期限] [int] NULL,"
                    strSQLPerson = strSQLPerson & "[管理コード] [varchar](15) NOT NULL,[手帳区分] [varchar](2) NULL,[等級] [varchar](5) NULL,[手帳番号] [varchar](50) NULL,"
                    strSQLPerson = strSQLPerson & "[障害内容] [nvarchar](200) NULL,[電話番号] [varchar](15) NULL,[無効日] [int] NULL,[送付先郵便番号] [varchar](7) NULL,"
                    strSQLPerson = strSQLPerson & "[送付先住所] [nvarchar](120) NULL,[代理投票可否] [varchar](1) NULL,[代理人氏名] [nvarchar](40) NULL,[代理人住所] [nvarchar](80) NULL,"
                    strSQLPerson = strSQLPerson & "[代理人生年月日] [varchar](12) NULL,[代理人電話番号] [varchar](15) NULL,[代理人画像] [varchar](120) NULL,[予備１] [nvarchar](200) NULL,"
                    strSQLPerson = strSQLPerson & "[選挙人属性] [nvarchar](14) NULL,[UpdateTime] [datetime] NULL,[UpdateUser] [nvarchar](20) NULL, "
                    strSQLPerson = strSQLPerson & "CONSTRAINT [PK_選挙人属性管理情報] PRIMARY KEY CLUSTERED ([ヘッダー] ASC,[個人番号] ASC,[管理コード] ASC) "
                    strSQLPerson = strSQLPerson & "WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) "
                    strSQLPerson = strSQLPerson & "ON [PRIMARY]) ON [PRIMARY];"
                Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble
                    strSQLPerson = "CREATE TABLE [選挙人属性管理情報]([ヘッダー] text(4) NOT NULL,[個人番号] DECIMAL(19,0) NOT NULL,"
                    strSQLPerson = strSQLPerson & "[申請年月日] INTEGER NULL,[交付年月日] INTEGER NULL,[有効期限] INTEGER NULL,"
                    strSQLPerson = strSQLPerson & "[管理コード] text(15) NOT NULL,[手帳区分] text(2) NULL,[等級] text(5) NULL,[手帳番号] text(50) NULL,"
                    strSQLPerson = strSQLPerson & "[障害内容] text(200) NULL,[電話番号] text(15) NULL,[無効日] INTEGER NULL,[送付先郵便番号] text(7) NULL,"
                    strSQLPerson = strSQLPerson & "[送付先住所] text(120) NULL,[代理投票可否] text(1) NULL,[代理人氏名] text(40) NULL,[代理人住所] text(80) NULL,"
                    strSQLPerson = strSQLPerson & "[代理人生年月日] text(12) NULL,[代理人電話番号] text(15) NULL,[代理人画像] text(120) NULL,[予備１] text(200) NULL,"
                    strSQLPerson = strSQLPerson & "[選挙人属性] text(14) NULL,[UpdateTime] date NULL,[UpdateUser] text(20) NULL, "
                    strSQLPerson = strSQLPerson & "PRIMARY KEY (ヘッダー,個人番号,管理コード));"
            End Select

            sqlExecuteUpdate(strSQLPerson)
        End If

        ' On SQL Server, when no row has c_swk yet, c_swk is derived from the number before 丁目 in
        ' c_data, with insNum mapping full-width digits to ASCII. Example: '本町２丁目' gives '2';
        ' '本町１２丁目' gives '12', because the first digit and the digit before 丁目 sit at different
        ' positions; text without a digit before 丁目 gives ''.
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            ' 町丁目マスタの番号設定
            If Not sqlHasData("SELECT TOP 1 * FROM [町丁目マスタ] WHERE [c_swk] IS NOT NULL AND [c_swk] <> ''") Then

                Dim strReg1 As String = "'%[0-9０-９]%'"
                Dim strPtIdx1 As String = "PATINDEX(" & strReg1 & ",[c_data])"

                Dim strReg2 As String = "'%[0-9０-９]丁目'"
                Dim strPtIdx2 As String = "PATINDEX(" & strReg2 & ",[c_data])"

                Dim insNum As Func(Of String, String) = Function(base As String) _
                             "(CASE " & base & " WHEN '０' THEN '0' WHEN '１' THEN '1' WHEN '２' THEN '2' WHEN '３' THEN '3' WHEN '４' THEN '4' WHEN '５' THEN '5' WHEN '６' THEN '6' WHEN '７' THEN '7' WHEN '８' THEN '8' WHEN '９' THEN '9' ELSE " & base & " END)"

                Dim strSql_up33 As String = _
                    "UPDATE [町丁目マスタ] SET [c_swk] = (" _
                    & "CASE WHEN [c_data] LIKE " & strReg2 _
                    & " THEN " & insNum("SUBSTRING([c_data], " & strPtIdx1 & ", 1)") & " " _
                    & "+ (CASE WHEN " & strPtIdx1 & " <> " & strPtIdx2 & " " _
                    & "THEN " & insNum("SUBSTRING([c_data], " & strPtIdx2 & ", 1)") & " " _
                    & "ELSE '' END) ELSE '' END);"

                Call sqlExecuteUpdate(strSql_up33)

            End If
        End If

        ' 選挙種別マスタ修正
        If sqlHasData("SELECT TOP 1 * FROM [選挙種別マスタ] WHERE [c_id]= 'R2' AND [c_key]= '13' AND ([c_ad1] IS NULL OR [c_ad1] = '');") Then
            Dim strSql_up1 As String = String.Empty
            strSql_up1 = "UPDATE [選挙種別マスタ] SET [c_ad1]='12' WHERE [c_id]= 'R2' AND [c_key]= '13' AND ([c_ad1] IS NULL OR [c_ad1] = '');"
            Call sqlExecuteUpdate(strSql_up1)
        End If

        '在宅投票
        If sqlHasData("SELECT TOP 1 * FROM [投票事由マスタ] WHERE [c_id] = '04' AND [c_key] = '6' AND [c_data] = '在宅郵便';") Then
            ' Key 6's 在宅郵便 entry is renamed, key 3's note updated and 在宅郵便 re-added under key 9.
            ' Afterwards key 6 no longer matches, so the three statements run once.
            Dim strZht As String = String.Empty
            strZht = "UPDATE [投票事由マスタ] SET [c_data]='６号事由', [c_ad] = '天災又は悪天候により投票所に到達することが困難であること' WHERE [c_id]= '04' AND [c_key]= '6';"
            Call sqlExecuteUpdate(strZht)
            strZht = "UPDATE [投票事由マスタ] SET [c_ad] = '入院・歩行困難・監獄・少年鑑別所　等' WHERE [c_id]= '04' AND [c_key]= '3';"
            Call sqlExecuteUpdate(strZht)
            strZht = "INSERT INTO [投票事由マスタ]([c_id],[c_key],[c_skey],[c_data],[c_ad])" & " VALUES ('04','9','0','在宅郵便',NULL);"
            Call sqlExecuteUpdate(strZht)
        End If

        ' 共通投票所情報テーブルの作成
        If Not Me.sqlHasTable("共通投票所情報") Then
            ' Created with engine-specific types; 共通投票所コード alone is the primary key.
            Dim strSQLReferenceNumber As String = Nothing
            Select Case AppGlobal.DB.Kind
                Case DatabaseKind.SqlServer
                    strSQLReferenceNumber = "CREATE TABLE [共通投票所情報]([共通投票所コード] [nvarchar](5) NOT NULL,[共通投票所名] [nvarchar](200) NULL,[背景色] [int] NULL,"
                    strSQLReferenceNumber = strSQLReferenceNumber & "[UpdateTime] [datetime] NULL,[UpdateUser] [nvarchar](20) NULL,"
                    strSQLReferenceNumber = strSQLReferenceNumber & "CONSTRAINT [PK_共通投票所情報] PRIMARY KEY CLUSTERED ([共通投票所コード] ASC)"
                    strSQLReferenceNumber = strSQLReferenceNumber & "WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                    strSQLReferenceNumber = strSQLReferenceNumber & ") ON [PRIMARY];"
                Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble
                    strSQLReferenceNumber = "CREATE TABLE [共通投票所情報]([共通投票所コード] text(5) NOT NULL,[共通投票所名] text(200) NULL,[背景色] INTEGER NULL,"
                    strSQLReferenceNumber = strSQLReferenceNumber & "[UpdateTime] date NULL,[UpdateUser] text(20) NULL,"
                    strSQLReferenceNumber = strSQLReferenceNumber & "PRIMARY KEY ([共通投票所コード]));"
            End Select

            Me.sqlExecuteUpdate(strSQLReferenceNumber)
        End If

        ' 共通投票所投票区情報テーブルの作成
        If Not Me.sqlHasTable("共通投票所投票区情報") Then
            ' Pairs common polling place codes with polls codes; the primary key covers both
            ' columns, so each pair appears once.
            Dim strSQLReferenceNumber As String = Nothing
            Select Case AppGlobal.DB.Kind
                Case DatabaseKind.SqlServer
                    strSQLReferenceNumber = "CREATE TABLE [共通投票所投票区情報]([共通投票所コード] [nvarchar](5) NOT NULL,[投票区コード] [nvarchar](10) NOT NULL,"
                    strSQLReferenceNumber = strSQLReferenceNumber & "[UpdateTime] [datetime] NULL,[UpdateUser] [nvarchar](20) NULL,"
                    strSQLReferenceNumber = strSQLReferenceNumber & "CONSTRAINT [PK_共通投票所投票区情報] PRIMARY KEY CLUSTERED ([共通投票所コード] ASC,[投票区コード] ASC)"
                    strSQLReferenceNumber = strSQLReferenceNumber & "WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                    strSQLReferenceNumber = strSQLReferenceNumber & ") ON [PRIMARY];"
                Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble
                    strSQLReferenceNumber = "CREATE TABLE [共通投票所投票区情報]([共通投票所コード] text(5) NOT NULL,[投票区コード] text(10) NOT NULL,"
                    strSQLReferenceNumber = strSQLReferenceNumber & "[UpdateTime] date NULL,[UpdateUser] text(20) NULL,"
                    strSQLReferenceNumber = strSQLReferenceNumber & "PRIMARY KEY ([共通投票所コード],[投票区コード]));"
            End Select

            Me.sqlExecuteUpdate(strSQLReferenceNumber)
        End If

        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            ' The view lists polls districts and common polling places as one code and name list;
            ' UNION ALL keeps both rows if the same code exists in both tables.
            If Not Me.sqlHasTable("投票区_共通投票所マスタ") Then
                Dim sql As String = "CREATE VIEW 投票区_共通投票所マスタ AS ("
                sql = sql & "SELECT 投票区コード, 投票区名 FROM 投票区情報"
                sql = sql & " UNION ALL"
                sql = sql & " SELECT 共通投票所コード, 共通投票所名 FROM 共通投票所情報"
                sql = sql & ")"
                sqlExecuteUpdate(sql)
            End If
        End If

        ' 代理補助者マスタ等のビューを追加
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            If Not sqlHasTable("期日前代理補助者マスタ") Then
                sqlExecuteUpdate("CREATE VIEW 期日前代理補助者マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='PVH11');")
            End If
            If Not Me.sqlHasTable("当日不在者代理補助者マスタ") Then
                sqlExecuteUpdate("CREATE VIEW 当日不在者代理補助者マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='PVH21');")
            End If
            If Not Me.sqlHasTable("当日代理補助者マスタ") Then
                sqlExecuteUpdate("CREATE VIEW 当日代理補助者マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='PVH22');")
            End If
        End If

        ' 代理補助者の事前設定
        If Not sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'SET00' AND [CodeS] = 'PVH11';") Then
            Dim strPVH11 As String = String.Empty
            strPVH11 = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('SET00',null,'PVH11',1,'代理補助者 期日前'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strPVH11)
        End If
        If Not sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'SET00' AND [CodeS] = 'PVH21';") Then
            Dim strPVH21 As String = String.Empty
            strPVH21 = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('SET00',null,'PVH21',1,'代理補助者 当日不在者'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strPVH21)
        End If
        If Not sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'SET00' AND [CodeS] = 'PVH22';") Then
            Dim strPVH22 As String = String.Empty
            strPVH22 = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('SET00',null,'PVH22',1,'代理補助者 当日'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Call sqlExecuteUpdate(strPVH22)
        End If

        ' 一括登録４抹情報テーブルの作成
        If Not Me.sqlHasTable("一括登録４抹情報") Then
            Dim strSQLReferenceNumber As String = Nothing
            Select Case AppGlobal.DB.Kind
                Case DatabaseKind.SqlServer
                    strSQLReferenceNumber = "CREATE TABLE [一括登録４抹情報]([個人番号] [bigint] NOT NULL, [名簿区分] [nvarchar](14) NOT NULL, [執行日] [datetime] NOT NULL"
                    strSQLReferenceNumber = strSQLReferenceNumber & ", [指定抹消対象日] [int] NOT NULL, [抹消対象異動事由コード] [tinyint] NOT NULL, [抹消対象異動日] [int] NULL"
                    strSQLReferenceNumber = strSQLReferenceNumber & ", [UpdateTime] [datetime] NULL, [UpdateUser] [nvarchar](20) NULL,"
                    strSQLReferenceNumber = strSQLReferenceNumber & "CONSTRAINT [PK_一括登録４抹情報] PRIMARY KEY NONCLUSTERED ([個人番号] ASC, [名簿区分] ASC, [執行日] ASC)"
                    strSQLReferenceNumber = strSQLReferenceNumber & "WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                    strSQLReferenceNumber = strSQLReferenceNumber & ") ON [PRIMARY];"
                Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble
                    strSQLReferenceNumber = "CREATE TABLE [一括登録４抹情報]([個人番号] decimal(19, 0) NOT NULL, [名簿区分] text(14) NOT NULL, [執行日] date NOT NULL"
                    strSQLReferenceNumber = strSQLReferenceNumber & ", [指定抹消対象日] integer NOT NULL, [抹消対象異動事由コード] byte NOT NULL, [抹消対象異動日] integer NULL"
                    strSQLReferenceNumber = strSQLReferenceNumber & ", [UpdateTime] date NULL,[UpdateUser] text(20) NULL,"
                    strSQLReferenceNumber = strSQLReferenceNumber & "PRIMARY KEY ([個人番号], [名簿区分], [執行日]));"
            End Select

            Me.sqlExecuteUpdate(strSQLReferenceNumber)
        End If

        ' 帳票レイアウトマスタに在宅送付書を追加
        If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='PLY00' AND [CodeI]=116;") Then
            Dim strsql_tmp As String = Nothing
            strsql_tmp = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('PLY00',NULL,116,NULL,NULL,'在宅送付書'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Me.sqlExecuteUpdate(strsql_tmp)
        End If
        If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='PLY00' AND [CodeI]=105;") Then
            Dim strsql_tmp As String = Nothing
            strsql_tmp = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('PLY00',NULL,105,NULL,NULL,'滞在者宛通知'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Me.sqlExecuteUpdate(strsql_tmp)
        End If

        ' 帳票レイアウトマスタに施設送付書を追加
        If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='PLY00' AND [CodeI]=103;") Then
            Dim strsql_tmp As String = Nothing
            strsql_tmp = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('PLY00',NULL,103,NULL,NULL,'施設送付書'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Me.sqlExecuteUpdate(strsql_tmp)
        End If

        ' 帳票レイアウトマスタに証明書を追加
        If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='PLY00' AND [CodeI]=102;") Then
            Dim strsql_tmp As String = Nothing
            strsql_tmp = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('PLY00',NULL,102,NULL,NULL,'証明書'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Me.sqlExecuteUpdate(strsql_tmp)
        End If

        ' 帳票レイアウトマスタに施設票を追加
        If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='PLY00' AND [CodeI]=121;") Then
            Dim strsql_tmp As String = Nothing
            strsql_tmp = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])" & " VALUES ('PLY00',NULL,121,NULL,NULL," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Me.sqlExecuteUpdate(strsql_tmp)
        End If
        If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='PLY00' AND [CodeI]=122;") Then
            Dim strsql_tmp As String = Nothing
            strsql_tmp = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeI],[CodeS],[DataI],[UpdateTime],[UpdateUser])" & " VALUES ('PLY00',NULL,122,NULL,NULL," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Me.sqlExecuteUpdate(strsql_tmp)
        End If

        ' 期日前帳票カスタマイズ関連マスタに代理・継紙、不在最終チェックを追加
        If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='PBT05' AND [CodeI]=3;") Then
            Dim strsql_tmp As String = "INSERT INTO [汎用マスタ]([ID],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])"
            strsql_tmp += " VALUES ('PBT05',3,'false',3,'代理・継紙'," & AppGlobal.DB.GetServerNowSql & ", '634');"
            Me.sqlExecuteUpdate(strsql_tmp)
        End If
        If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='PBT05' AND [CodeI]=4;") Then
            Dim strsql_tmp As String = "INSERT INTO [汎用マスタ]([ID],[CodeI],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])"
            strsql_tmp += " VALUES ('PBT05',4,'false',4,'不在最終チェック'," & AppGlobal.DB.GetServerNowSql & ", '634');"
            Me.sqlExecuteUpdate(strsql_tmp)
        End If

        ' 投票情報に、引続き証明持参者追加
        If Not AppGlobal.DB.HasColumn("投票情報", "引続き証明持参者") Then
            ' HasColumn checks the column itself, so the ALTER runs only once; BYTE on Jet and
            ' tinyint on SQL Server both hold 0 to 255.
            Dim strSql_up_J As String = Nothing
            Select Case AppGlobal.DB.Kind
                Case DatabaseKind.SqlServer
                    strSql_up_J = "ALTER TABLE [投票情報] ADD 引続き証明持参者 Tinyint NULL;"
                Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble
                    strSql_up_J = "ALTER TABLE [投票情報] ADD 引続き証明持参者 BYTE NULL;"
            End Select
            Me.sqlExecuteUpdate(strSql_up_J)
        End If

        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            ' 投票事由『ホスト変換投票事由マスタ』
            If Not Me.sqlHasTable("ホスト変換投票事由マスタ") Then
                Dim sql_aViewJ As String = "CREATE VIEW ホスト変換投票事由マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='SCH04');"
                Me.sqlExecuteUpdate(sql_aViewJ)
            End If

            ' 選挙人属性『ホスト変換選挙人属性マスタ』
            If Not Me.sqlHasTable("ホスト変換選挙人属性マスタ") Then
                Dim sql_aViewJ As String = "CREATE VIEW ホスト変換選挙人属性マスタ AS (SELECT * FROM 汎用マスタ WHERE [ID]='SCH15');"
                Me.sqlExecuteUpdate(sql_aViewJ)
            End If
        End If

        ' 投票事由ホスト変換設定
        If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'SET00' AND [CodeS] = 'SCH04';") Then
            Dim strPVH22 As String = String.Empty
            strPVH22 = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('SET00',null,'SCH04',-1,'投票事由ホスト変換'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Me.sqlExecuteUpdate(strPVH22)
        End If
        ' 選挙人属性ホスト変換設定
        If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'SET00' AND [CodeS] = 'SCH15';") Then
            Dim strPVH22 As String = String.Empty
            strPVH22 = "INSERT INTO 汎用マスタ([ID],[設定端末],[CodeS],[DataI],[DataS],[UpdateTime],[UpdateUser])" & " VALUES ('SET00',null,'SCH15',-1,'選挙人属性ホスト変換'," & AppGlobal.DB.GetServerNowSql & ",'634');"
            Me.sqlExecuteUpdate(strPVH22)
        End If

        '期日前帳票カスタマイズ用定型帳票の場合の基本設定
        add_G_PBT05(マスタ登録_多目的_G_PBT05期日前帳票カスタマイズ.PrintButtonList.特殊投票状況一覧)
        add_G_PBT05(マスタ登録_多目的_G_PBT05期日前帳票カスタマイズ.PrintButtonList.簡易投票録)
        add_G_PBT05(マスタ登録_多目的_G_PBT05期日前帳票カスタマイズ.PrintButtonList.お知らせ送付対象者一覧)


        ' 在外移転の追加
        valueInitializeZaigaiItenMaster()

        '自治会マスタビュー作成
        If Not sqlHasTable("自治会マスタ") Then
            ' The view selects TORMEDEX rows with c_id 'AB'.
            sqlExecuteUpdate("CREATE VIEW 自治会マスタ AS SELECT * FROM TORMEDEX WHERE [c_id]='AB';")
        End If

    End Sub
    ''' <summary>
    ''' 初回ログイン前に必要な処理(マスタDB不在時の自動作成処理)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub valueInitializeSetting()

        ' Runs inside startConnect before the system and terminal settings are read, whereas
        ' valueInitialize runs after them. Adds WKU10/120 only when it is missing and 請求区分マスタ
        ' still has the expected row for key '1'; And evaluates both queries.
        Dim strSql As String

        If AppGlobal.DB Is Nothing Then
            ' データベース管理クラスの宣言が必要
            Exit Sub
        End If

        If Not AppGlobal.DB.IsCreated Then
            ' データベースと接続する
            Exit Sub
        End If
        ' *** 汎用マスタに請求区分の設定が無ければ追加する
        If Not sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'WKU10' AND [CodeI] = 120;") And
           sqlHasData("SELECT TOP 1 * FROM [請求区分マスタ] WHERE [c_key]= '1' AND [c_data] = '直接本人';") Then
            strSql = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataS],[UpdateTime],[UpdateUser]) VALUES"
            strSql = strSql & " ('WKU10', 120 , 'V8', " & AppGlobal.DB.GetServerNowSql & ", '634');"
            sqlExecuteUpdate(strSql)
        End If

        ' WKU10(111)のデータをWKU00(29)にコピー
        If sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'WKU10' AND [CodeI] = 111;") And
           Not sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]= 'WKU00' AND [CodeI] =  29;") Then
            Dim strSql09 As String = "INSERT INTO 汎用マスタ([ID],[CodeI],[DataS],[UpdateTime],[UpdateUser])"
            ' INSERT … SELECT TOP 1 copies at most one DataS value, even if several WKU10/111 rows
            ' exist.
            strSql09 = strSql09 & " SELECT TOP 1 'WKU00', 29, DataS, " & AppGlobal.DB.GetServerNowSql & ", '634' FROM [汎用マスタ] WHERE [ID]= 'WKU10' AND [CodeI] = 111;"
            sqlExecuteUpdate(strSql09)
        End If

    End Sub
    ''' <summary>
    ''' グループ情報テーブルを制御項目の設定にあわせて作り変える
    ''' </summary>
    ''' <remarks>
    ''' テーブルがない場合と変換済みの場合は無処理に終わる。
    ''' </remarks>
    Private Sub valueInitializeAdjustGroupTable()
        ' HasColumn returns one flag per requested name, in the same order as strFieldNames; the
        ' copy loop below relies on that alignment to decide which values come from the old table.
        Dim strFieldNames As String() = AppGlobal.User.getGroupTableControlFieldNames()
        Dim hasField As Boolean() = AppGlobal.DB.HasColumn("グループ情報", strFieldNames)
        If hasField Is Nothing Then
            ' テーブルがなければ復帰
            strFieldNames = Nothing
            Exit Sub
        End If

        ' 全てのカラムがあるならば変換済みなので復帰
        Dim foundAll As Boolean = True
        For i As Integer = 0 To hasField.Length - 1
            If hasField(i) = False Then
                foundAll = False
                Exit For
            End If
        Next
        If foundAll Then
            strFieldNames = Nothing
            Exit Sub
        End If

        ' *** 処理の実行
        Dim actionResult As Boolean = True

        ' グループ情報の読込
        Dim _table As DataTable = Nothing
        ' Existing rows are read into memory before the table is dropped so they can be written
        ' back in the new layout; if this read fails nothing is changed.
        Dim _sql As String = "SELECT * FROM [グループ情報];"
        Try
            _table = AppGlobal.DB.GetDataTable(_sql)
        Catch ex As Exception
            Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, _sql)
            actionResult = False
        End Try

        ' テーブルの再作成
        If actionResult Then

            Dim _trans As System.Data.Common.DbTransaction() = Nothing
            Dim _command As System.Data.Common.DbCommand() = Nothing

            ' One transaction per database is bound to the command of the same index. Drop, create
            ' and every insert run inside them, and they are committed only if every statement
            ' succeeded, otherwise rolled back.
            Try
                ' データ移送の接続を行う
                AppGlobal.DB.OpenConnection(False)

                ' トランザクション関連処理
                _trans = AppGlobal.DB.GetDataTransaction(IsolationLevel.Snapshot)
                _command = AppGlobal.DB.GetDataCommand()

                For tt As Integer = 0 To _trans.Length - 1
                    _command(tt).Transaction = _trans(tt)
                Next

                ' -- 旧テーブルの削除
                _sql = "DROP TABLE グループ情報;"
                ' Passing the whole command array runs the DROP on every database; CREATE is built
                ' per command because the column types depend on whether that command is a
                ' SqlCommand.
                AppGlobal.DB.ExecuteCommandSql(_command, _sql)

                ' -- 新テーブルの作成
                For tt As Integer = 0 To _trans.Length - 1
                    _sql = Me.valueInitializeGetGroupTableCreateSql(TypeOf _command(tt) Is SqlClient.SqlCommand, strFieldNames)
                    AppGlobal.DB.ExecuteCommandSql(_command(tt), _sql)
                Next

                ' -- レコード挿入
                For r As Integer = 0 To _table.Rows.Count - 1

                    For i As Integer = 0 To _trans.Length - 1

                        _sql = "INSERT INTO グループ情報([グループ],[レベル],[" & String.Join("],[", strFieldNames) & "],[UpdateTime],[UpdateUser])" _
                             & "VALUES(" & Me.GetSqlStringValue(Me.GetString(_table(r).Item("グループ")))
                        _sql = _sql & "," & Me.GetInteger(_table(r).Item("レベル")).ToString

                        ' Columns present in the old table keep their values through GetInteger;
                        ' new columns get the default the user account defines for that field
                        ' name. Example: fields A and B with flags True and False give …, old A,
                        ' default B, ….
                        For _rc As Integer = 0 To strFieldNames.Length - 1
                            If hasField(_rc) Then
                                _sql = _sql & "," & Me.GetInteger(_table(r).Item(strFieldNames(_rc))).ToString
                            Else
                                _sql = _sql & "," & AppGlobal.User.getGroupTableControlFieldDefaultValue(strFieldNames(_rc))
                            End If
                        Next

                        ' UpdateTime is formatted for the target engine of each command, since the
                        ' commands may point at different kinds of database.
                        _sql = _sql & "," & AppGlobal.DB.GetSqlDateTimeValue(Me.GetDate(_table(r).Item("UpdateTime")), TypeOf _command(i) Is SqlClient.SqlCommand) _
                             & "," & Me.GetSqlStringValue(Me.GetString(_table(r).Item("UpdateUser"))) _
                             & ");"

                        AppGlobal.DB.ExecuteCommandSql(_command(i), _sql)

                    Next


                Next

            Catch ex As Exception
                Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, _sql)
                actionResult = False
            End Try

            ' トランザクションのコミット
            Try
                If _trans IsNot Nothing Then
                    For _t As Integer = 0 To _trans.Length - 1
                        If actionResult Then
                            ' -- 成功
                            _trans(_t).Commit()
                        Else
                            ' -- 失敗
                            _trans(_t).Rollback()
                        End If
                    Next
                End If
            Catch ex As Exception
                Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, String.Empty)
                actionResult = False
            End Try

            ' データ移送の切断
            If AppGlobal.DB.IsOpened Then
                ' The migration's connection is closed and commands and transactions disposed
                ' whatever the outcome, before the loaded table is released.
                AppGlobal.DB.CloseConnection(False)
            End If

            If _command IsNot Nothing Then
                For i As Integer = 0 To _command.Length - 1
                    _command(i).Dispose()
                    _command(i) = Nothing
                Next
                _command = Nothing
            End If

            If _trans IsNot Nothing Then
                For i As Integer = 0 To _trans.Length - 1
                    _trans(i).Dispose()
                    _trans(i) = Nothing
                Next
                _trans = Nothing
            End If

        End If

        '***
        If _table IsNot Nothing Then
            _table.Dispose()
            _table = Nothing
        End If
        strFieldNames = Nothing
        hasField = Nothing

    End Sub


    ''' <summary>
    ''' グループテーブルのCreateSQL取得
    ''' </summary>
    ''' <param name="isToSQLServer"></param>
    ''' <param name="strFieldNames"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function valueInitializeGetGroupTableCreateSql(ByRef isToSQLServer As Boolean,
                                                           ByRef strFieldNames As String()) As String
        ' SQL Server gets nvarchar and tinyint columns plus an ALTER TABLE for a clustered primary
        ' key appended to the same string; Jet gets text, byte and short with the key inline. Each
        ' control field becomes a NOT NULL integer column.
        Dim _sql As String = "CREATE TABLE [グループ情報]("

        If isToSQLServer Then
            _sql = _sql & "[グループ] [nvarchar](20) COLLATE Japanese_CI_AS NOT NULL,"
            _sql = _sql & "[レベル] [tinyint] NOT NULL,"
        Else
            _sql = _sql & "[グループ] text(20) NOT NULL PRIMARY KEY,"
            _sql = _sql & "[レベル] byte NOT NULL,"
        End If

        For i As Integer = 0 To strFieldNames.Length - 1
            If isToSQLServer Then
                _sql = _sql & "[" & strFieldNames(i) & "] [tinyint] NOT NULL,"
            Else
                _sql = _sql & "[" & strFieldNames(i) & "] short NOT NULL,"
            End If
        Next

        If isToSQLServer Then
            _sql = _sql & "[UpdateTime] [datetime] NULL,[UpdateUser] [nvarchar](20) COLLATE Japanese_CI_AS NULL);"
        Else
            _sql = _sql & "[UpdateTime] date NULL,[UpdateUser] text(20) NULL);"
        End If

        If isToSQLServer Then
            _sql = _sql & "ALTER TABLE [グループ情報] ADD CONSTRAINT [PK_グループ情報] PRIMARY KEY CLUSTERED ([グループ] ASC) ON [PRIMARY];"
        End If

        Return _sql
    End Function

    ''' <summary>
    ''' 在外移転の追加処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function valueInitializeZaigaiItenMaster() As Boolean

        ' Adds the 在外移転 change reason after asking the user. Its priority is taken from the 四ヶ月抹消
        ' row: CHR00 and CHR01 rows at or above that priority move down by one and the new row
        ' takes the freed value. Example: if 四ヶ月抹消 has DataI 7, rows with 7, 8, … become 8, 9, …
        ' and 在外移転 gets 7. Returns False when the user declines or no priority row exists.
        Dim tmp_sql As New List(Of String)

        Dim strCHRCodeI As String = ""
        Dim tmpSql As String = String.Empty

        ' ToString("d") renders the enum as its decimal number, which is embedded unquoted as
        ' CodeI and quoted as CodeS.
        strCHRCodeI = ChangeCodeKind01.在外移転.ToString("d")

        Dim res As Boolean = True

        ' 在外移転が未登録の場合は登録確認
        If Not sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='CHR01' AND [CodeI]= " & strCHRCodeI & ";") Then

            ' Declining skips the related CHS00, CHT00 and host-link rows as well, and because the
            ' CHR01 row stays missing, the question is asked again on the next start.
            res = Me.ShowQuestionBox(Me, "異動事由マスタに「在外移転」を登録し、表示優先順位を更新します。↓実行してよろしいですか？", False)

            If res Then

                ' 四ヶ月抹消の表示優先順位を取得する
                Dim tmpTable As DataTable = Nothing
                Dim pPriority As Integer = 0
                Try
                    tmpSql = "SELECT TOP 1 DataI As Priority FROM 汎用マスタ WHERE [ID]='CHR01' AND [CodeI]= " & ChangeCodeKind01.四ヶ月抹消.ToString("d") & ";"
                    tmpTable = AppGlobal.DB.GetDataTable(tmpSql)
                Catch ex As Exception
                    Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, tmpSql)
                End Try

                If IsNothing(tmpTable) = False AndAlso tmpTable.Rows.Count >= 1 Then
                    pPriority = Me.GetInteger(tmpTable.Rows(0).Item("Priority"))
                    tmp_sql.Add("UPDATE 汎用マスタ SET DataI = DataI + 1" _
                                & " WHERE ID IN ('CHR00','CHR01') AND " _
                                & "(DataI >= " & pPriority & ")")
                    tmp_sql.Add("INSERT INTO 汎用マスタ (ID, 設定端末, CodeI, CodeS, DataI, DataS, DataD, UpdateTime, UpdateUser)" _
                                & " VALUES ('CHR01', null, " & strCHRCodeI & ", '" & strCHRCodeI & "'," & pPriority _
                                & " , '在外移転', NULL, " & AppGlobal.DB.GetServerNowSql & ", '634');")
                Else
                    ' Without a 四ヶ月抹消 row no priority can be derived, so nothing at all is added.
                    res = False
                End If
                If tmpTable IsNot Nothing Then
                    tmpTable.Dispose()
                End If
                tmpTable = Nothing
            End If
        End If

        If res Then

            If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='CHS00' AND [CodeI]= " & strCHRCodeI & ";") Then
                tmp_sql.Add("INSERT INTO 汎用マスタ (ID, 設定端末, CodeI, CodeS, DataI, DataS, DataD, UpdateTime, UpdateUser)" _
                            & " VALUES ('CHS00', null, " & strCHRCodeI & ", 'CHR01', NULL, '移転', NULL, " & AppGlobal.DB.GetServerNowSql & ", '634');")
            End If

            If Not Me.sqlHasData("SELECT TOP 1 * FROM [汎用マスタ] WHERE [ID]='CHT00' AND [CodeI]= " & strCHRCodeI & ";") Then
                tmp_sql.Add("INSERT INTO 汎用マスタ (ID, 設定端末, CodeI, CodeS, DataI, DataS, DataD, UpdateTime, UpdateUser)" _
                            & " VALUES ('CHT00', null, " & strCHRCodeI & ", 'CHR01', NULL, '在外移転', NULL, " & AppGlobal.DB.GetServerNowSql & ", '634');")
            End If

            ' The host-link key is '3' followed by the reason code; a code of 41 would give '341'.
            Dim key_xx As String = "3" & strCHRCodeI
            If Not Me.sqlHasData("SELECT TOP 1 * FROM [ホスト連携情報] WHERE [c_id]='Z2' AND [c_key]= " & Me.GetSqlStringValue(key_xx) & " AND c_skey= '0';") Then
                tmp_sql.Add("INSERT INTO ホスト連携情報 (c_id, c_key, c_skey, c_data, c_wk, c_swk, c_ad, c_seki)" _
                            & " VALUES ('Z2', " & Me.GetSqlStringValue(key_xx) & ", '0', '異動事由：在外移転', 'jiyu', '1', '405', '');")
            End If
            If Not Me.sqlHasData("SELECT TOP 1 * FROM [ホスト連携情報] WHERE [c_id]='Z3' AND [c_key]= " & Me.GetSqlStringValue(key_xx) & " AND c_skey= '0';") Then
                tmp_sql.Add("INSERT INTO ホスト連携情報 (c_id, c_key, c_skey, c_data, c_wk, c_swk, c_ad, c_seki)" _
                            & " VALUES ('Z3', " & Me.GetSqlStringValue(key_xx) & ", '0', '異動事由：在外移転', 'jiyu', '1', '405', '');")
            End If
        End If

        If res Then
            If tmp_sql.Count >= 1 Then
                ' The list overload hands every collected statement to one sqlExecuteUpdate call,
                ' so the priority shift and the inserts commit or roll back together.
                sqlExecuteUpdate(tmp_sql)
            End If
        End If

        Return res
    End Function


    ''' <summary>
    ''' 和暦マスタに令和元号の追加
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function valueInitializeNengo() As Boolean

        ' 和暦マスタに令和の追加
        Dim wTable As DataTable = AppGlobal.DB.GetDataTable("SELECT * FROM [和暦マスタ] WHERE [c_key]='5'")
        ' Reads key '5' of 和暦マスタ; the row is inserted into TORMEDEX with c_id '38' when missing,
        ' or rewritten when any of c_skey, c_data or c_wk differs after trimming. Returns True
        ' only when it wrote, which makes valueInitialize reload the format data.
        Dim wRow As DataRow = wTable.AsEnumerable.FirstOrDefault

        If wRow Is Nothing Then
            Me.sqlExecuteUpdate("INSERT INTO [TORMEDEX] ([c_id], [c_key], [c_skey], [c_data], [c_wk]) VALUES ('38', '5', '20190501', " & Me.GetSqlStringValueUnicode("令和") & ", 'R')")
            Return True
        ElseIf wRow.Field(Of String)("c_skey").Trim <> "20190501" Or wRow.Field(Of String)("c_data").Trim <> "令和" Or wRow.Field(Of String)("c_wk").Trim <> "R" Then
            Me.sqlExecuteUpdate("UPDATE [TORMEDEX] SET [c_skey] = '20190501', [c_data] = " & Me.GetSqlStringValueUnicode("令和") & ", [c_wk] = 'R' WHERE [c_id]='38' AND [c_key]='5'")
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Adds one predefined report to the PBT05 list when its CodeI is absent: CodeI and DataI get
    ''' the enum's numeric value, CodeS the text 'False' and DataS the enum member name. The check
    ''' and the insert both use the 期日前帳票カスタマイズ関連マスタ name.
    ''' </summary>
    Private Sub add_G_PBT05(ByVal pPrintButton As マスタ登録_多目的_G_PBT05期日前帳票カスタマイズ.PrintButtonList)
        Dim intIndex As Integer = CInt(pPrintButton)
        Dim strName As String = pPrintButton.ToString

        If Not Me.sqlHasData("SELECT TOP 1 * FROM 期日前帳票カスタマイズ関連マスタ WHERE ID = 'PBT05' AND CodeI = " & intIndex.ToString & ";") Then
            Dim strSQL As String
            strSQL = "INSERT INTO 期日前帳票カスタマイズ関連マスタ("
            strSQL = strSQL & "[ID],[CodeI],[DataI],[CodeS],[DataS],[UpdateTime],[UpdateUser]"
            strSQL = strSQL & ") VALUES ("
            strSQL = strSQL & "'PBT05', " & intIndex.ToString _
                   & "," & intIndex.ToString _
                   & "," & Me.GetSqlStringValue("False") _
                   & "," & Me.GetSqlStringValue(strName) _
                   & ", " & AppGlobal.DB.GetServerNowSql _
                   & ", '634');"

            Me.sqlExecuteUpdate(strSQL)
        End If
    End Sub


    ''' <summary>
    ''' 投票所名の取得表示処理
    ''' </summary>
    ''' <returns>常にTrue</returns>
    ''' <remarks></remarks>
    Private Function PollsNameView() As Boolean

        ' データテーブル
        Dim sqlString As String
        ' When SystemBefore is False, resolves a polls code as autoSaveTerminalSetting does, with
        ' one extra step: if the ledger holds several codes and CommonPollsInfo.IsCodeFormat
        ' accepts the terminal's PollsCode, that code is used and the name is read from 共通投票所情報
        ' instead of 投票区マスタ. The label shows c_ad2 when non-empty, otherwise c_data; the
        ' common-place query aliases its name to both. Errors are shown only in debug runs.
        Dim _pollsCode As String
        Dim dt As DataTable = Nothing

        _pollsCode = Nothing

        Dim blnKyoutu As Boolean = False

        If Not AppGlobal.System.SystemBefore Then

            ' 選挙人台帳の投票区コードによる取得
            sqlString = "SELECT DISTINCT [投票区コード] FROM [選挙人台帳];"

            ' ----------------------
            ' SQL実行による投票区の取得
            ' ----------------------
            Try
                ' データテーブルの生成
                dt = AppGlobal.DB.GetDataTable(sqlString)
                If dt.Rows.Count = 1 Then
                    ' 選択できたら採用
                    _pollsCode = Me.GetString(dt.Rows(0).Item("投票区コード"))
                ElseIf dt.Rows.Count > 1 Then
                    ' 複数選択できたらシステム設定に基づいて検索
                    If AppGlobal.System.Initialzed Then
                        ' システム設定あり

                        If CommonPollsInfo.IsCodeFormat(AppGlobal.Terminal.PollsCode) Then
                            ' 手動設定された場合は設定によることとする
                            _pollsCode = AppGlobal.Terminal.PollsCode
                            blnKyoutu = True
                        Else
                            ' それもない場合はDBのパスによる検索

                            Dim strLocalPath As String = AppGlobal.DB.GetConnectionStringMdb(0, False).DataSource
                            ' Same file-name extraction as in autoSaveTerminalSetting: the
                            ' PlacePollsCode characters just before .mdb must match exactly one
                            ' ledger code.
                            If strLocalPath.Length > AppGlobal.System.PlacePollsCode + 3 Then
                                Dim intFileName As Integer = strLocalPath.LastIndexOf(".mdb")
                                If intFileName >= strLocalPath.Length - 4 Then
                                    strLocalPath = strLocalPath.Substring(intFileName - AppGlobal.System.PlacePollsCode, AppGlobal.System.PlacePollsCode)
                                    sqlString = "[投票区コード]=" & Me.GetSqlStringValue(strLocalPath)
                                    Dim selectRows = dt.Select(sqlString)
                                    If selectRows.Length = 1 Then
                                        _pollsCode = Me.GetString(selectRows(0).Item("投票区コード"))
                                    End If
                                    selectRows = Nothing
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                If AppGlobal.RunDebug Then
                    Call Me.ShowErrorBox(AppGlobal.User, "選挙人台帳の情報取得中にエラーが発生しました。", ex, sqlString)
                End If
                _pollsCode = Nothing
            Finally
                If dt IsNot Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If
            End Try

            Dim result As Boolean = Not (_pollsCode Is Nothing)

            ' ----------------------
            ' 投票所名を画面に表示
            ' ----------------------
            If result Then

                sqlString = "SELECT * FROM 投票区マスタ WHERE c_key = " & Me.GetSqlStringValue(_pollsCode) & ";"

                If blnKyoutu Then
                    sqlString = "SELECT [共通投票所名] As c_data ,[共通投票所名] As c_ad2 FROM 共通投票所情報 WHERE 共通投票所コード = " & Me.GetSqlStringValue(_pollsCode) & ";"
                End If


                Try
                    ' データテーブルの生成
                    dt = AppGlobal.DB.GetDataTable(sqlString)

                    If dt.Rows.Count = 1 Then
                        If Me.GetString(dt.Rows(0).Item("c_ad2")) = "" Then
                            Me.LblPollPlace.Text = Me.GetString(dt.Rows(0).Item("c_data"))
                        Else
                            Me.LblPollPlace.Text = Me.GetString(dt.Rows(0).Item("c_ad2"))
                        End If
                    End If

                Catch ex As Exception
                    If AppGlobal.RunDebug Then
                        Call Me.ShowErrorBox(AppGlobal.User, "投票区情報取得中にエラーが発生しました。", ex, sqlString)
                    End If
                Finally

                    If dt IsNot Nothing Then
                        dt.Dispose()
                        dt = Nothing
                    End If

                End Try
            End If
        Else
            Me.LblPollPlace.Text = ""
        End If
        Return True
    End Function

    ''' <summary>
    ''' SQL実行(単数)
    ''' </summary>
    ''' <param name="strSql">実行するSQL</param>
    ''' <remarks></remarks>
    Private Sub sqlExecuteUpdate(ByRef strSql As String)
        Me.sqlExecuteUpdate(strSql, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' SQL実行(複数)
    ''' </summary>
    ''' <param name="lstSql">実行するSQL(1行目、2行目を順に、さらに3行目以降全部)</param>
    ''' <remarks></remarks>
    Private Sub sqlExecuteUpdate(ByVal lstSql As List(Of String))

        ' Splits the list into first, second and remaining statements for the three-argument
        ' overload; an empty list returns without opening a connection. Example: five statements
        ' become items 0 and 1 plus a list of items 2 to 4, all run in order in one transaction.
        Dim strSQL1 As String = Nothing
        Dim strSQL2 As String = Nothing
        Dim lstSqlL As List(Of String) = Nothing

        Select Case lstSql.Count
            Case 0
                Exit Sub
            Case 1
                strSQL1 = lstSql(0)
            Case 2
                strSQL1 = lstSql(0)
                strSQL2 = lstSql(1)
            Case Else
                strSQL1 = lstSql(0)
                strSQL2 = lstSql(1)
                lstSqlL = New List(Of String)
                For i = 2 To lstSql.Count - 1
                    lstSqlL.Add(lstSql(i))
                Next
        End Select

        Me.sqlExecuteUpdate(strSQL1, strSQL2, lstSqlL)
    End Sub

    ''' <summary>
    ''' SQL実行処理
    ''' </summary>
    ''' <param name="strSql1">実行するSQL1</param>
    ''' <param name="strSql2">実行するSQL2</param>
    ''' <param name="lstSql">実行するSQL（全部）</param>
    ''' <remarks>
    ''' strSql1から順にすべて実行する。
    ''' </remarks>
    Private Sub sqlExecuteUpdate(ByVal strSql1 As String, _
                                 ByVal strSql2 As String, _
                                 Optional ByVal lstSql As List(Of String) = Nothing)

        ' Opens a transient connection, binds one Snapshot transaction per database to the command
        ' of the same index, and runs every statement on all commands. Errors while executing or
        ' committing are logged with the SQL involved rather than thrown; any error rolls back
        ' every transaction, otherwise all are committed. The connection is closed and commands
        ' and transactions disposed afterwards.
        Dim addTrans As System.Data.Common.DbTransaction() = Nothing
        Dim addCmd As System.Data.Common.DbCommand() = Nothing

        Dim transAction As Boolean = True
        Dim strSql As String = String.Empty

        Try
            ' -------
            ' データベース接続
            ' -------

            ' データ移送の接続を行う
            AppGlobal.DB.OpenConnection(False)

            ' トランザクション関連処理
            addTrans = AppGlobal.DB.GetDataTransaction(IsolationLevel.Snapshot)
            ' 更新用のコマンドオブジェクト取得
            addCmd = AppGlobal.DB.GetDataCommand()

            'データベース数(2つを想定)
            For idx As Integer = 0 To addTrans.Length - 1
                addCmd(idx).Transaction = addTrans(idx)
            Next

            ' -------
            ' SQL実行
            ' -------

            ' 1行目
            strSql = strSql1
            AppGlobal.DB.ExecuteCommandSql(addCmd, strSql)

            ' strSql2 is skipped when Nothing or empty, as are empty list entries.
            If strSql2 IsNot Nothing AndAlso strSql2.Length > 0 Then
                ' 2行目
                strSql = strSql2
                AppGlobal.DB.ExecuteCommandSql(addCmd, strSql)
            End If

            If lstSql IsNot Nothing Then
                ' リストの行1行ずつ実行
                For Each s As String In lstSql
                    If s.Length > 0 Then
                        strSql = s
                        AppGlobal.DB.ExecuteCommandSql(addCmd, strSql)
                    End If
                Next
            End If

        Catch ex As Exception
            ' strSql holds the statement that was running, so the log names the one that failed.
            Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, strSql)
            transAction = False
        End Try

        ' トランザクションのコミット
        Try
            ' addTrans is Nothing when the failure came before transactions were obtained; then
            ' there is nothing to commit or roll back.
            If addTrans IsNot Nothing Then
                For i As Integer = 0 To addTrans.Length - 1
                    If transAction Then
                        ' -- 成功
                        addTrans(i).Commit()
                    Else
                        ' -- 失敗
                        addTrans(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, String.Empty)
            transAction = False
        End Try

        ' -------
        ' データベース接続遮断
        ' -------

        ' データ移送の切断
        If (AppGlobal.DB.IsOpened) Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If addCmd IsNot Nothing Then
            For i As Integer = 0 To addCmd.Length - 1
                addCmd(i).Dispose()
                addCmd(i) = Nothing
            Next
            addCmd = Nothing
        End If

        If addTrans IsNot Nothing Then
            For i As Integer = 0 To addTrans.Length - 1
                addTrans(i).Dispose()
                addTrans(i) = Nothing
            Next
            addTrans = Nothing
        End If

    End Sub

    ''' <summary>
    ''' データの存在チェック
    ''' </summary>
    ''' <param name="strSql"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function sqlHasData(ByRef strSql As String) As Boolean
        ' データテーブル
        Dim _dataTable As DataTable = Nothing

        ' True when the query returns at least one row. A query error is logged and counts as "no
        ' data", so with a missing table a guarded insert is still attempted and a guarded update
        ' is skipped.
        sqlHasData = False

        Try
            ' データテーブルの生成
            _dataTable = AppGlobal.DB.GetDataTable(strSql)
            sqlHasData = (_dataTable.Rows.Count > 0)
        Catch ex As Exception
            Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, strSql)
            sqlHasData = False
        Finally
            If _dataTable IsNot Nothing Then
                _dataTable.Dispose()
                _dataTable = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' テーブルの存在を確認する
    ''' </summary>
    ''' <param name="strTableName">対象テーブル名</param>
    ''' <returns>存在すればTrue</returns>
    ''' <remarks></remarks>
    Private Function sqlHasTable(ByRef strTableName As String) As Boolean

        ' Errors are logged and also count as "table absent", which makes the caller attempt to
        ' create it.
        sqlHasTable = False

        Try
            sqlHasTable = AppGlobal.DB.HasTable(strTableName)
        Catch ex As MessageDialogErrorException
            Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, ex.SqlString)
            sqlHasTable = False
        Catch ex As Exception
            Call Me.OnlyOutputError(AppGlobal.User, Nothing, ex, String.Empty)
            sqlHasTable = False
        End Try

    End Function


    ''' <summary>
    ''' エラーログ出力パスの設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Function setOutPutPath(ByRef dbKind As DatabaseKind) As Boolean

        ' SQL Server always logs to the application folder's log subfolder. For MDB kinds the
        ' stored value '1' selects the database folder's log subfolder, '0' the application's, and
        ' any other value is kept as a manually chosen path. Example: '1' with a DataSource in
        ' folder data gives data\log. RefreshSetting runs for every kind, and the function returns
        ' True on every path.
        Dim res As Boolean = True

        Select Case dbKind
            Case DatabaseKind.SqlServer
                ' 出力をアプリケーションの格納パス内の LOG フォルダにする
                AppGlobal.System.ErrorLogDirPath = My.Application.Info.DirectoryPath & "\log"

            Case DatabaseKind.MdbJet, DatabaseKind.MdbJetDouble
                ' 出力を接続先DBの格納パス内の LOG フォルダにする
                Dim tConnect As OleDbConnectionStringBuilder
                Dim tPath As String
                tConnect = AppGlobal.DB.GetConnectionStringMdb(0, False)
                tPath = tConnect.DataSource

                ' Equals compares ordinally, so only exactly '1' or '0' pick the built-in folders;
                ' '1' with an empty DataSource falls through to the last branch and stays '1'.
                If AppGlobal.System.ErrorLogDirPath.Equals("1") And tPath.Length > 0 Then
                    ' データベース格納パス内の LOG フォルダを使用
                    AppGlobal.System.ErrorLogDirPath = System.IO.Path.GetDirectoryName(tConnect.DataSource) & "\log"
                ElseIf AppGlobal.System.ErrorLogDirPath.Equals("0") Then
                    ' アプリケーションの格納パス内の LOG フォルダにする
                    AppGlobal.System.ErrorLogDirPath = My.Application.Info.DirectoryPath & "\log"
                Else
                    ' マニュアル指定が指定されいるとき
                    AppGlobal.System.ErrorLogDirPath = AppGlobal.System.ErrorLogDirPath
                End If
        End Select

        AppGlobal.System.RefreshSetting()

        Return res

    End Function

    ''' <summary>
    ''' データベース接続チェック
    ''' </summary>
    ''' <returns>接続結果</returns>
    ''' <remarks></remarks>
    Private Function DummyRead(ByRef pEx As Exception) As ConnectResult

        ' SQL(ダミーデータ取得)
        Dim sqlString As String
        ' Probes the connection with a one-row read of TORMEDEX and classifies a failure by its
        ' message text: the server-not-found message gives エラー接続, the database-fault message
        ' offers a repair through CompactDB_DAO, and anything else gives エラーその他. pEx receives the
        ' exception on every failure.
        sqlString = "SELECT TOP 1 * FROM TORMEDEX;"

        ' データテーブル
        Dim dt As DataTable = Nothing

        ' 返却用
        DummyRead = ConnectResult.正常

        Dim dtX As ExceptionDbSelect = Nothing

        Try
            ' データテーブルの生成
            dt = AppGlobal.DB.GetDataTable(sqlString)
        Catch ex As Exception
            pEx = ex
            If ex.Message.Contains("サーバーが見つからないかアクセスできません。") Then
                ' ネットワークDB接続失敗
                DummyRead = ConnectResult.エラー接続
            ElseIf ex.Message.Contains("データベースに障害が発生しました。↓速やかにシステムを終了してください。") Then
                ' ローカルDBの場合は修復を試みる

                Dim res As Boolean = False

                '-----------------
                '| 修復の確認
                '-----------------
                res = Me.ShowQuestionBox(Me, "データベースを修復しますか？", False)
                ' When the repair is accepted, the result stays 正常, so startConnect continues with
                ' reading settings from the repaired file; declining gives エラーその他.
                If res Then
                    LblLoading.Text = "データベースを修復中です。"
                    LblLoading.Visible = True

                    ' 修復処理
                    Dim tmpLocalPath As OleDbConnectionStringBuilder = AppGlobal.DB.GetConnectionStringMdb(0, False)

                    Dim res4 As Boolean = False
                    ' The repair works on the main MDB only (index 0).
                    res4 = CompactDB_DAO(tmpLocalPath.DataSource)

                    If res4 Then
                        dtX = Nothing
                        LblLoading.Visible = False
                        LblLoading.Text = "プログラムを起動しています..."
                    End If
                Else
                    DummyRead = ConnectResult.エラーその他
                End If
            Else
                ' その他
                DummyRead = ConnectResult.エラーその他
            End If
        Finally
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Ping送信(サーバの状態を確認する)
    ''' </summary>
    ''' <param name="pHost">応答ありの場合、Trueが返されます。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Ping(ByVal pHost As String) As Boolean
        ' Sends one ping with a three-second timeout; an unresolvable host name and other send
        ' errors are caught and count as no answer. Every unanswered ping is logged, with the
        ' caught exception when there was one.
        Ping = False
        Dim ex As Exception
        Dim strTmp As String = ""

        Dim png As New System.Net.NetworkInformation.Ping()

        Dim rpCode As System.Net.NetworkInformation.PingReply = Nothing

        ex = Nothing
        strTmp = ""
        ' Catch ex reuses the variable declared above, so the exception is still available to the
        ' log call after the Try.
        Try
            '指定されたホスト名に対し、3秒でタイムアウトしてPingを送信
            rpCode = png.Send(pHost, 3000)
        Catch ex
            'pHostのIPアドレスが取得できない時等
        End Try

        'Pingの結果を返す
        If Not IsNothing(rpCode) Then
            If rpCode.Status = System.Net.NetworkInformation.IPStatus.Success Then
                Ping = True
            End If
        End If

        'オブジェクトを解放する
        png.Dispose()

        If Ping = False Then
            Call Me.OnlyOutputError(AppGlobal.User, strTmp, ex, "")
        End If

    End Function

    ''' <summary>
    ''' Access DBの圧縮・修復処理
    ''' </summary>
    ''' <param name="pNowName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CompactDB_DAO(ByVal pNowName As String) As Boolean
        ' Renames the MDB to a timestamped backup and lets DAO's CompactDatabase write a compacted
        ' copy back under the original name; an existing .ldb file is renamed the same way.
        ' Example: main.mdb becomes main_<timestamp>.mdb and the compacted result is main.mdb. The
        ' result is set True in the Finally block once the DAO engine object has been released.
        CompactDB_DAO = False
        'マウスカーソルを待機中にする
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        'DAOのオブジェクト
        Dim mdbE As dao.DBEngine = Nothing
        Dim ex As Exception

        Dim mntPos As Integer
        Dim mstrNow As String = Now
        Dim mstrNew As String
        Dim mstrLdbFile As String
        Dim mstrLdbNew As String

        ' The timestamp is Now converted to text with slashes, colons and spaces removed; its
        ' exact form follows the current culture's date format.
        mstrNow = mstrNow.Replace("/", "")
        mstrNow = mstrNow.Replace(":", "")
        mstrNow = mstrNow.Replace(" ", "")

        mstrNew = pNowName
        'MDB名変更(バックアップファイル)
        mntPos = mstrNew.LastIndexOf(".")
        mstrNew = mstrNew.Substring(0, mntPos) + "_" + mstrNow + ".mdb"
        System.IO.File.Move(pNowName, mstrNew)
        'LDBの名前設定
        mstrLdbFile = pNowName
        mstrLdbFile = mstrLdbFile.Substring(0, mntPos) + ".ldb"
        'LDB新名称
        mstrLdbNew = mstrLdbFile
        mstrLdbNew = mstrLdbNew.Substring(0, mntPos) + "_" + mstrNow + ".ldb"
        'LDBが存在する場合はファイル名変更
        If System.IO.File.Exists(mstrLdbFile) Then
            System.IO.File.Move(mstrLdbFile, mstrLdbNew)
        End If

        'mdbファイル圧縮処理
        Try
            'DBEngineオブジェクトの生成
            mdbE = New dao.DBEngine
            'DB圧縮
            mdbE.CompactDatabase(mstrNew, pNowName)

            '圧縮直後は作動しないことがあるため待機
            System.Threading.Thread.Sleep(10000)
        Catch ex
            MsgBox(ex.GetType.FullName & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
        Finally
            If Not IsNothing(mdbE) Then
                If System.Runtime.InteropServices.Marshal.IsComObject(mdbE) Then
                    'Comオブジェクトの開放処理
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(mdbE)
                    '復帰値
                    CompactDB_DAO = True
                End If
                mdbE = Nothing
            End If
        End Try
        'マウスカーソルを元に戻す
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Function

    ''' <summary>
    ''' MDBファイルのパス情報
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure stMdbPath
        ''' <summary>
        ''' Holds a full .mdb path and derives sibling names by swapping the extension: for
        ''' main.mdb, FileNameZip is main.zip and FileNameEnc is main.tlc, and PathZip and PathEnc
        ''' place them in the same folder, Dir.
        ''' </summary>
        Private _PathMdb As String
        Private _FileNameMdb As String

        Friend ReadOnly Property FileNameMdb As String
            Get
                Return _FileNameMdb
            End Get
        End Property

        Friend ReadOnly Property FileNameZip As String
            Get
                Return System.IO.Path.ChangeExtension(_FileNameMdb, "zip")
            End Get
        End Property

        Friend ReadOnly Property FileNameEnc As String
            Get
                Return System.IO.Path.ChangeExtension(_FileNameMdb, "tlc")
            End Get
        End Property

        Friend ReadOnly Property PathMdb As String
            Get
                Return _PathMdb
            End Get
        End Property

        Friend ReadOnly Property PathZip As String
            Get
                Return System.IO.Path.Combine(Dir, FileNameZip)
            End Get
        End Property

        Friend ReadOnly Property PathEnc As String
            Get
                Return System.IO.Path.Combine(Dir, FileNameEnc)
            End Get
        End Property

        Friend ReadOnly Property Dir As String
            Get
                Return System.IO.Path.GetDirectoryName(_PathMdb)
            End Get
        End Property

        Friend Sub New(ByVal pPathMdb As String)
            _PathMdb = pPathMdb
            _FileNameMdb = System.IO.Path.GetFileName(_PathMdb)
        End Sub
    End Structure

    ''' <summary>
    ''' データベース接続結果
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum ConnectResult As Integer
        正常 = 0
        エラー接続 = 1
        エラーその他 = 2
    End Enum

End Class
