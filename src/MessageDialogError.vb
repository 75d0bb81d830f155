' Shows an error dialog to the user and appends a record of the same error to a log file with one
' file per header, day and machine. Format, which the constructor also runs, sets the title and
' the sender kind. ActionFormat can then classify an exception to choose the sound, the icon and
' whether to log. One of the Show overloads loads the message, exception, source and SQL command
' fields and passes control to Show(usrAccount), which calls Output, builds the dialog text, shows
' it and then clears the fields. Output packs the fields into an ErrorLogText and writes it
' through writeLogText; when a write fails, the record is queued in memory and written ahead of
' the next record that succeeds. MessageDialogErrorException lets callers' exceptions carry an
' action kind, SQL text and a database index.
Option Compare Text

Public Class MessageDialogError
    Inherits MessageDialog

#Region "定数"
    'エラー分類文字列
    '  要素個数を増やす場合はGetLogErrorName()、GetLogHeader()、関数内のSelect文にも追加のを忘れずに
    Private Const LOG_HEADER_COMMON As String = "comm"
    ''' <summary>
    ''' Header strings begin the log file name built in writeLogText_ReadyFile, so each header gets
    ''' its own file per day and machine.
    ''' </summary>
    Private Const LOG_HEADER_ACCEPT As String = "acpt"
    Private Const LOG_HEADER_HOST As String = "host"
    Private Const LOG_HEADER_PRINT As String = "comm"

    ''' <summary>
    ''' getLogErrorName joins a sender label and an action label into the ErrorKind column; for
    ''' example, ACCEPT with DB_UPDATE gives 受付画面(データ更新時エラー).
    ''' </summary>
    Private Const LOG_SENDER_COMMON As String = "一般"
    Private Const LOG_SENDER_ACCEPT As String = "受付画面"
    Private Const LOG_SENDER_HOST As String = "ホストデータ操作"
    Private Const LOG_SENDER_PRINT As String = "帳票印刷"

    ''' <summary>
    ''' Each action label already carries its own parentheses, so it is appended to the sender label
    ''' with no separator.
    ''' </summary>
    Private Const LOG_ACTION_COMMON As String = "(一般不正)"
    Private Const LOG_ACTION_DB_CONNECT As String = "(データベース接続時エラー)"
    Private Const LOG_ACTION_DB_SELECT As String = "(データ取得時エラー)"
    Private Const LOG_ACTION_DB_UPDATE As String = "(データ更新時エラー)"
    Private Const LOG_ACTION_EXECUTE As String = "(その他のエラー)"

    Private Const MESSAGE_TRACE_PAUSE As String = "----------"

    ''' <summary>
    ''' Recorded as the operator ID when Output gets no account, or gets one whose UserID is empty.
    ''' </summary>
    Private Const LOG_USERID_EMPTY As String = "(未設定)"
#End Region

#Region "クラス定数"
    ''' <summary>
    ''' The en-US culture, created with user overrides off, formats only the date part of the log
    ''' file name, so the eight digits do not depend on the user's regional settings; the OccurTime
    ''' column uses the current culture instead.
    ''' </summary>
    Private LOG_DATEFORMAT As New System.Globalization.CultureInfo("en-US", False)
#End Region

#Region "フィールド"
    ''' <summary>表示用メッセージ</summary>
    Private mMessageText As String = Nothing
    ''' <summary>メッセージ原因の例外</summary>
    Private mMessageException As System.Exception = Nothing
    ''' <summary>メッセージ元</summary>
    Private mMessageSource As String = Nothing
    ''' <summary>実行中だったSQLコマンド</summary>
    Private mMessageDbCommand As System.Data.Common.DbCommand = Nothing

    ''' <summary>ログファイル格納ディレクトリパス</summary>
    Private mLogDirectoryPath As String = Nothing
    ''' <summary>ログファイル出力の有無</summary>
    Private mLogOutput As Boolean = False
    ''' <summary>ログ出力時の導出元</summary>
    Private mLogErrorSender As ErrorSenderKind = ErrorSenderKind.COMMON
    ''' <summary>ログ出力時のエラー処理種類</summary>
    Private mLogErrorAction As ErrorActionKind = ErrorActionKind.COMMON

    ''' <summary>ユーザーID</summary>
    Private mUserID As String = String.Empty

    ''' <summary>別クラス呼び出し等で出力できなかったログデータ</summary>
    Private mUnWriteLog As ArrayList = Nothing
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' The queue must exist before any Output call, because writeLogText reads its Count and Output
    ''' adds to it; Format then sets the default title and sender while Owner is still Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'エラー出力されていないログを格納する配列作成
        mUnWriteLog = New ArrayList
        '初期化
        Me.Format(mLogErrorSender)
    End Sub
#End Region

#Region "アクセッサ"
    ''' <summary>エラー処理種類</summary>
    Public Property LogErrorAction() As ErrorActionKind
        Get
            Return mLogErrorAction
        End Get
        Set(ByVal value As ErrorActionKind)
            mLogErrorAction = value
        End Set
    End Property

    ''' <summary>ログファイルに記録する導出元</summary>
    Public Property LogErrorSender() As ErrorSenderKind
        Get
            Return mLogErrorSender
        End Get
        Set(ByVal value As ErrorSenderKind)
            mLogErrorSender = value
        End Set
    End Property

    ''' <summary>ログファイル出力ディレクトリパス</summary>
    Public Property LogDirectoryPath() As String
        Get
            Return mLogDirectoryPath
        End Get
        Set(ByVal value As String)
            mLogDirectoryPath = value
        End Set
    End Property

    ''' <summary>エラーログファイルに出力モードフラグ</summary>
    Public Property LogOutput() As Boolean
        Get
            Return mLogOutput
        End Get
        Set(ByVal value As Boolean)
            ' Output writes nothing while this is False, and ActionFormat overwrites it, so an
            ' override has to be set after ActionFormat runs.
            mLogOutput = value
        End Set
    End Property

    ''' <summary>エラー原因の実行中だったSQLコマンド</summary>
    Public Property MessageCommand() As System.Data.Common.DbCommand
        Get
            Return mMessageDbCommand
        End Get
        Set(ByVal value As System.Data.Common.DbCommand)
            ' A command assigned here is disposed by the next ClearMessage, which Show runs after
            ' displaying, so the dialog takes ownership of it.
            mMessageDbCommand = value
        End Set
    End Property

    ''' <summary>エラー原因となった例外</summary>
    Public Property MessageException() As System.Exception
        Get
            Return mMessageException
        End Get
        Set(ByVal value As System.Exception)
            mMessageException = value
        End Set
    End Property

    ''' <summary>エラー出力元クラス</summary>
    Public Property MessageSource() As String
        Get
            Return mMessageSource
        End Get
        Set(ByVal value As String)
            mMessageSource = value
        End Set
    End Property

    ''' <summary>input message</summary>
    Public Overloads Property MessageText() As String
        Get
            Return mMessageText
        End Get
        Set(ByVal value As String)
            ' Holds only the caller's raw text; Show(usrAccount) joins it with the exception
            ' message and puts the result into the base class MessageText.
            mMessageText = value
        End Set
    End Property
#End Region

#Region "publicメソッド"
    ''' <summary>
    ''' 指定ログディレクトリの有効性を担保(作成)する
    ''' </summary>
    ''' <param name="strDirectoryPath">ログディレクトリパス</param>
    ''' <returns>有効なディレクトリパス(無効だった場合Nothing)</returns>
    Public Shared Function ReadyLogDirectory(ByRef strDirectoryPath As String) As String

        Dim dirInfo As System.IO.DirectoryInfo = Nothing
        ' Works on a copy, so the caller's variable is left unchanged even though it is passed
        ' ByRef.
        Dim dirPath As String = strDirectoryPath

        ' Turning Nothing into empty lets the Length test below treat both cases alike.
        If dirPath Is Nothing Then dirPath = String.Empty
        ' 未設定ならアプリケーションインストールディレクトリ
        If dirPath.Length < 1 Then dirPath = Application.StartupPath

        ' A relative path is resolved against the startup directory rather than the current one:
        ' the current directory is switched to Application.StartupPath for GetFullPath and then
        ' restored, so "logs" with a startup path of C:\App becomes C:\App\logs.
        If System.IO.Path.IsPathRooted(dirPath) = False Then
            Dim strCurrentDirectory As String = System.IO.Directory.GetCurrentDirectory
            System.IO.Directory.SetCurrentDirectory(Application.StartupPath)
            dirPath = System.IO.Path.GetFullPath(dirPath)
            System.IO.Directory.SetCurrentDirectory(strCurrentDirectory)
        End If

        dirInfo = New System.IO.DirectoryInfo(dirPath)

        Try
            ' Any failure to create the directory, such as an invalid path or a missing
            ' permission, returns Nothing instead of throwing; an existing directory is returned
            ' as resolved.
            If dirInfo.Exists = False Then dirInfo.Create()
        Catch exError As System.Exception
            dirPath = Nothing
        Finally
            dirInfo = Nothing
        End Try

        Return dirPath
    End Function

#Region "メソッドlist"
    ''' <summary>設定された例外からエラー種類を判定し、各プロパティに値を設定</summary>
    ''' <param name="expError">原因となった例外</param>
    Public Sub ActionFormat(ByVal expError As System.Exception)

        ' Clearing first also disposes a command left over from an earlier error and drops the old
        ' text and source, so only the new exception remains.
        ClearMessage()  '設定済みのプロパティをクリア

        ' Nothing gives COMMON, a MessageDialogErrorException gives its own ActionKind, and any
        ' other exception gives EXECUTE.
        mLogErrorAction = Me.GetErrorActionKind(expError)
        mMessageException = expError

        ' The four error kinds all get the exclamation sound and icon, turn logging on and set
        ' MessageSourceVisible; COMMON and any other value get the asterisk and no log record.
        Select Case mLogErrorAction
            Case ErrorActionKind.DB_CONNECT
                SoundKind = SoundKind.SYSTEM_EXCLAMATION
                MessageIcon = SystemIcons.Exclamation
                LogOutput = True
                MessageSourceVisible = True
            Case ErrorActionKind.DB_SELECT
                SoundKind = SoundKind.SYSTEM_EXCLAMATION
                MessageIcon = SystemIcons.Exclamation
                LogOutput = True
                MessageSourceVisible = True
            Case ErrorActionKind.DB_UPDATE
                SoundKind = SoundKind.SYSTEM_EXCLAMATION
                MessageIcon = SystemIcons.Exclamation
                LogOutput = True
                MessageSourceVisible = True
            Case ErrorActionKind.EXECUTE
                SoundKind = SoundKind.SYSTEM_EXCLAMATION
                MessageIcon = SystemIcons.Exclamation
                LogOutput = True
                MessageSourceVisible = True
            Case Else
                SoundKind = SoundKind.SYSTEM_ASTERISK
                MessageIcon = SystemIcons.Asterisk
                LogOutput = False
                MessageSourceVisible = False
        End Select
    End Sub

    ''' <summary>プロパティ初期化</summary>
    Public Sub ClearMessage()

        '表示メッセージ
        mMessageText = Nothing
        '例外
        mMessageException = Nothing
        '出力元クラス
        mMessageSource = Nothing
        'SQLコマンド解放
        If (mMessageDbCommand Is Nothing) = False Then
            mMessageDbCommand.Dispose()
        End If
        mMessageDbCommand = Nothing
    End Sub

    ''' <summary>エラーダイアログ表示前の整形</summary>
    ''' <param name="enmSender">ログ出力時に記録する導出元の種類</param>
    Public Shadows Sub Format(ByRef enmSender As ErrorSenderKind)
        ' When called from the constructor, Owner is Nothing; calling again after setting an owner
        ' makes the colours and title follow that owner.
        Me.SetFormColor(Me.Owner)

        'メッセージダイアログのタイトルは必ずシステム名タイトルとする
        '  オーナーが設定されていればその名称、無ければこのアセンブリのシステム名称

        Me.Text = String.Empty
        If (Me.Owner Is Nothing) = False Then
            If TypeOf Me.Owner Is FormBasis Then
                Me.Text = CType(Me.Owner, FormBasis).Text
            Else
                Me.Text = Me.Owner.Text
            End If
        End If
        ' With no owner, or an owner whose caption is empty, the title falls back to
        ' getSystemName.
        If Me.Text.Length < 1 Then Me.Text = FormBasis.getSystemName()

        'ログ出力時の導出元をメンバー変数に設定する
        mLogErrorSender = enmSender

        ' Clearing last makes Format a reset of the message fields, while LogErrorAction and
        ' LogOutput keep their values.
        ClearMessage()
    End Sub

    ''' <summary>例外からエラー処理種類を判定</summary>
    ''' <param name="expError">エラーの例外</param>
    ''' <returns>エラー処理種類</returns>
    Public Function GetErrorActionKind(ByVal expError As System.Exception) As ErrorActionKind

        Dim intReturn As ErrorActionKind = ErrorActionKind.COMMON

        If (expError Is Nothing) = False Then
            If TypeOf expError Is MessageDialogErrorException Then
                intReturn = CType(expError, MessageDialogErrorException).ActionKind
            Else
                ' Ordinary exceptions count as EXECUTE, so ActionFormat logs them as well.
                intReturn = ErrorActionKind.EXECUTE
            End If
        End If

        Return intReturn
    End Function

    ''' <summary>
    ''' ファイルログの出力処理を行う
    ''' </summary>
    ''' <param name="usrAccount">使用中のユーザーアカウント情報</param>
    ''' <returns>True:ログ出力成功</returns>
    Public Function Output(ByRef usrAccount As UserAccount) As Boolean

        ' With logging off, this reports success without touching the file or the queue of
        ' unwritten records.
        If mLogOutput = False Then Return True
        Dim logText As ErrorLogText = New ErrorLogText

        Dim isSuccessful As Boolean
        Dim CmdParamCount As Integer = 0

        ' Without a culture argument, the '/' in the pattern becomes the current culture's date
        ' separator.
        logText.OccurTime = System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")

        logText.OperateID = LOG_USERID_EMPTY
        If (usrAccount Is Nothing) = False Then
            If usrAccount.UserID.Length > 0 Then logText.OperateID = usrAccount.UserID
        End If

        ' Combines the sender stored by Format with the action stored by ActionFormat or
        ' LogErrorAction.
        logText.ErrorKind = Me.getLogErrorName(mLogErrorSender, mLogErrorAction)
        ' Me.Text is the title at this moment, so a title passed to a Show overload is the one
        ' recorded.
        logText.MessageTitle = Me.Text
        logText.MessageText = mMessageText
        If (mMessageException Is Nothing) = False Then
            logText.ExMessage = mMessageException.Message
            logText.ExStackTrace = mMessageException.StackTrace
        End If
        ' Parameter names and values go into two arrays sized to the parameter count, so index i
        ' in each belongs to the same parameter; for example, @id holding 5 gives the name "@id"
        ' and the value "5".
        If (mMessageDbCommand Is Nothing) = False Then
            logText.SqlCmdText = mMessageDbCommand.CommandText
            If mMessageDbCommand.Parameters.Count > 0 Then
                ReDim logText.SqlCmdParameterName(mMessageDbCommand.Parameters.Count - 1)
                ReDim logText.SqlCmdParameterValue(mMessageDbCommand.Parameters.Count - 1)
                For CmdParamCount = 0 To mMessageDbCommand.Parameters.Count - 1
                    logText.SqlCmdParameterName(CmdParamCount) = mMessageDbCommand.Parameters.Item(CmdParamCount).ParameterName
                    logText.SqlCmdParameterValue(CmdParamCount) = System.Convert.ToString(mMessageDbCommand.Parameters.Item(CmdParamCount).Value)
                Next
            End If
        End If
        logText.MessageSource = mMessageSource

        '書き込み実行、成功すればTrue
        isSuccessful = Me.writeLogText(logText)
        ' A failed record stays in memory, and the next successful writeLogText writes it ahead of
        ' its own record, so records keep the order in which they occurred.
        If isSuccessful = False Then mUnWriteLog.Add(logText)

        Return isSuccessful
    End Function

    ''' <summary>メッセージボックスの表示</summary>
    Public Overloads Sub Show()
        ' The UserAccount cast makes this call pick the overload below rather than
        ' Form.Show(owner), so no operator is passed and the log shows (未設定).
        Me.Show(DirectCast(Nothing, UserAccount))
    End Sub

    ''' <summary>メッセージボックスの表示</summary>
    ''' <param name="usrAccount">オペレートユーザー情報</param>
    Public Overloads Sub Show(ByRef usrAccount As UserAccount)
        ' Logging runs before display and its result is ignored, so a failed write never stops the
        ' dialog; the record stays queued instead.
        Me.Output(usrAccount)

        Dim strMessage As String = mMessageText
        If strMessage Is Nothing Then strMessage = String.Empty

        ' Text and exception message are joined by a line break, so "保存できません" with an exception
        ' message "timeout" shows as two lines; if only one is present, it is shown alone.
        If (mMessageException Is Nothing) = False AndAlso mMessageException.Message.Length > 0 Then
            If strMessage.Length > 0 Then strMessage &= vbCrLf
            strMessage &= mMessageException.Message
        End If


        'Mod 2012/02/01
        '接続失敗のメッセージ変更
        If AppGlobal.DB.IsDisconnected(mMessageException) Then
            ' When AppGlobal.DB.IsDisconnected reports the exception, a fixed server-not-found
            ' text, a blank line and a restart instruction replace the combined text, including
            ' any caller text.
            MyBase.MessageText = "指定のサーバーが見つかりません。"
            MyBase.MessageText &= vbCrLf

            MyBase.MessageText &= vbCrLf
            MyBase.MessageText &= "　システムを再起動して　やり直して下さい。"
        Else
            MyBase.MessageText = strMessage
        End If

        '--------------------------------------------------------------------------

        Me.FocusSetOk = True
        ' Only one button is offered: Cancel is hidden, and OK, relabelled as close, returns
        ' DialogResult.OK.
        Me.CancelVisible = False
        Me.ResultButtonOK = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Text = "閉じる"
        Me.ShowIcon = True
        ' MessageIcon is the one ActionFormat chose, or its earlier value if ActionFormat was not
        ' called.
        Me.Icon = MessageIcon

        MyBase.Show()
        ' Fields are cleared after the base Show returns, which disposes any attached command; the
        ' title, sender, action and logging flag carry over to the next use.
        ClearMessage()
    End Sub

    ''' <summary>エラーダイアログ表示</summary>
    ''' <param name="frmOwner">オーナーフォーム</param>
    ''' <param name="usrAccount">オペレートユーザー情報</param>
    Public Overloads Sub Show(ByVal frmOwner As Form, ByRef usrAccount As UserAccount)

        'オーナーの指定
        Me.Owner = frmOwner

        ' Only the owner changes; the title and colours stay as Format last set them, and message
        ' fields set earlier through properties or ActionFormat are used as they are.
        Me.Show(usrAccount)
    End Sub

    ''' <summary>エラーダイアログ表示</summary>
    ''' <param name="frmOwner">オーナーフォーム</param>
    ''' <param name="usrAccount">オペレートユーザー情報</param>
    ''' <param name="strMessage">ダイアログ本文を設定</param>
    Public Overloads Sub Show(ByVal frmOwner As Form,
                              ByRef usrAccount As UserAccount,
                              ByVal strMessage As String)

        'オーナーの指定
        Me.Owner = frmOwner

        'メッセージ完成
        mMessageText = strMessage
        ' Overloads that take a message replace all four fields, while LogOutput and the action
        ' from an earlier ActionFormat still decide whether this is logged; with no exception,
        ' only the caller's text is shown.
        mMessageSource = String.Empty
        mMessageDbCommand = Nothing
        mMessageException = Nothing

        Me.Show(usrAccount)
    End Sub

    ''' <summary>エラーダイアログ表示</summary>
    ''' <param name="frmOwner">オーナーフォーム</param>
    ''' <param name="usrAccount">オペレートユーザー情報</param>
    ''' <param name="strMessage">ダイアログ本文を設定</param>
    ''' <param name="strTitle">ダイアログタイトル</param>
    Public Overloads Sub Show(ByVal frmOwner As Form,
                              ByRef usrAccount As UserAccount,
                              ByVal strMessage As String,
                              ByVal strTitle As String)
        'オーナーの指定
        Me.Owner = frmOwner

        'タイトルの指定
        Me.Text = strTitle

        'メッセージ完成
        mMessageText = strMessage
        ' The title given here is used both for the dialog and for the logged MessageTitle.
        mMessageSource = String.Empty
        mMessageDbCommand = Nothing
        mMessageException = Nothing

        Me.Show(usrAccount)
    End Sub

    ''' <summary>エラーダイアログ表示</summary>
    ''' <param name="frmOwner">オーナーフォーム</param>
    ''' <param name="usrAccount">オペレートユーザー情報</param>
    ''' <param name="strMessage">ダイアログ本文を設定</param>
    ''' <param name="exError">エラー原因の例外</param>
    Public Overloads Sub Show(ByVal frmOwner As Form,
                              ByRef usrAccount As UserAccount,
                              ByVal strMessage As String,
                              ByVal exError As System.Exception)
        'オーナーの指定
        Me.Owner = frmOwner

        'メッセージ完成
        mMessageText = strMessage
        mMessageSource = String.Empty
        mMessageDbCommand = Nothing
        ' The exception's message is shown under the text, and its message and stack trace are
        ' logged; the action kind is not recalculated from it, so ActionFormat must run first for
        ' a matching icon and logging.
        mMessageException = exError

        Me.Show(usrAccount)
    End Sub

    ''' <summary>エラーダイアログ表示</summary>
    ''' <param name="frmOwner">オーナーフォーム</param>
    ''' <param name="usrAccount">オペレートユーザー情報</param>
    ''' <param name="strMessage">ダイアログ本文を設定</param>
    ''' <param name="exError">エラー原因の例外</param>
    ''' <param name="strTitle">ダイアログタイトル</param>
    Public Overloads Sub Show(ByVal frmOwner As Form,
                              ByRef usrAccount As UserAccount,
                              ByVal strMessage As String,
                              ByVal exError As System.Exception,
                              ByVal strTitle As String)
        'オーナーの指定
        Me.Owner = frmOwner

        'タイトルの指定
        Me.Text = strTitle

        'メッセージ完成
        mMessageText = strMessage
        mMessageSource = String.Empty
        mMessageDbCommand = Nothing
        mMessageException = exError

        Me.Show(usrAccount)
    End Sub

    ''' <summary>エラーダイアログ表示</summary>
    ''' <param name="frmOwner">オーナーフォーム</param>
    ''' <param name="usrAccount">オペレートユーザー情報</param>
    ''' <param name="strMessage">ダイアログ本文を設定</param>
    ''' <param name="strSource">エラー出力元クラス名</param>
    ''' <param name="exError">エラー原因の例外</param>
    Public Overloads Sub Show(ByVal frmOwner As Form,
                              ByRef usrAccount As UserAccount,
                              ByVal strMessage As String,
                              ByVal strSource As String,
                              ByVal exError As System.Exception)
        'オーナーの指定
        Me.Owner = frmOwner

        'メッセージ完成
        mMessageText = strMessage
        ' strSource is logged as MessageSource; this code does not add it to the displayed text.
        mMessageSource = strSource
        mMessageDbCommand = Nothing
        mMessageException = exError

        Me.Show(usrAccount)
    End Sub

    ''' <summary>エラーダイアログ表示</summary>
    ''' <param name="frmOwner">オーナーフォーム</param>
    ''' <param name="usrAccount">オペレートユーザー情報</param>
    ''' <param name="strMessage">ダイアログ本文を設定</param>
    ''' <param name="strSource">エラー出力元クラス名</param>
    ''' <param name="exError">エラー原因の例外</param>
    ''' <param name="strTitle">ダイアログタイトル</param>
    Public Overloads Sub Show(ByVal frmOwner As Form,
                              ByRef usrAccount As UserAccount,
                              ByVal strMessage As String,
                              ByVal strSource As String,
                              ByVal exError As System.Exception,
                              ByVal strTitle As String)
        'オーナーの指定
        Me.Owner = frmOwner

        'タイトルの指定
        Me.Text = strTitle

        'メッセージ完成
        mMessageText = strMessage
        mMessageSource = strSource
        mMessageDbCommand = Nothing
        mMessageException = exError

        Me.Show(usrAccount)
    End Sub

    ''' <summary>エラーダイアログ表示</summary>
    ''' <param name="frmOwner">オーナーフォーム</param>
    ''' <param name="usrAccount">オペレートユーザー情報</param>
    ''' <param name="strMessage">ダイアログ本文を設定</param>
    ''' <param name="cmdCommand">実行中だったSQLコマンド</param>
    ''' <param name="exError">エラー原因の例外</param>
    Public Overloads Sub Show(ByVal frmOwner As Form,
                              ByRef usrAccount As UserAccount,
                              ByVal strMessage As String,
                              ByVal cmdCommand As System.Data.Common.DbCommand,
                              ByVal exError As System.Exception)
        'オーナーの指定
        Me.Owner = frmOwner

        'メッセージ完成
        mMessageText = strMessage
        mMessageSource = String.Empty
        ' The command is kept until the ClearMessage after display, so its text and parameters are
        ' logged and it is then disposed.
        mMessageDbCommand = cmdCommand
        mMessageException = exError

        Me.Show(usrAccount)
    End Sub

    ''' <summary>エラーダイアログ表示</summary>
    ''' <param name="frmOwner">オーナーフォーム</param>
    ''' <param name="usrAccount">オペレートユーザー情報</param>
    ''' <param name="strMessage">ダイアログ本文を設定</param>
    ''' <param name="cmdCommand">実行中だったSQLコマンド</param>
    ''' <param name="exError">エラー原因の例外</param>
    ''' <param name="strTitle">ダイアログタイトル</param>
    Public Overloads Sub Show(ByVal frmOwner As Form,
                              ByRef usrAccount As UserAccount,
                              ByVal strMessage As String,
                              ByVal cmdCommand As System.Data.Common.DbCommand,
                              ByVal exError As System.Exception,
                              ByVal strTitle As String)
        'オーナーの指定
        Me.Owner = frmOwner

        'タイトルの指定
        Me.Text = strTitle

        'メッセージ完成
        mMessageText = strMessage
        mMessageSource = String.Empty
        mMessageDbCommand = cmdCommand
        mMessageException = exError


        Me.Show(usrAccount)
    End Sub
#End Region

#End Region

#Region "private"

    ''' <summary>導出元とエラー処理種類からログファイル記録文字列取得サブルーチン</summary>
    ''' <param name="enmSender">導出元</param>
    ''' <param name="enmAction">処理種類</param>
    ''' <returns>ログ記録時種類</returns>
    Private Function getLogErrorName(ByRef enmSender As ErrorSenderKind, ByRef enmAction As ErrorActionKind) As String

        Dim strReturn As String
        ' Unknown sender or action values fall back to the common labels, so the result is never
        ' empty.
        Select Case enmSender
            Case ErrorSenderKind.ACCEPT
                strReturn = LOG_SENDER_ACCEPT
            Case ErrorSenderKind.COMMON
                strReturn = LOG_SENDER_COMMON
            Case ErrorSenderKind.HOST
                strReturn = LOG_SENDER_HOST
            Case ErrorSenderKind.PRINT
                strReturn = LOG_SENDER_PRINT
            Case Else
                strReturn = LOG_SENDER_COMMON
        End Select

        Select Case enmAction
            Case ErrorActionKind.COMMON
                strReturn &= LOG_ACTION_COMMON
            Case ErrorActionKind.DB_CONNECT
                strReturn &= LOG_ACTION_DB_CONNECT
            Case ErrorActionKind.DB_SELECT
                strReturn &= LOG_ACTION_DB_SELECT
            Case ErrorActionKind.DB_UPDATE
                strReturn &= LOG_ACTION_DB_UPDATE
            Case ErrorActionKind.EXECUTE
                strReturn &= LOG_ACTION_EXECUTE
            Case Else
                strReturn &= LOG_ACTION_COMMON
        End Select

        Return strReturn

    End Function

    ''' <summary>導出元からエラー出力ファイル文字列取得サブルーチン</summary>
    ''' <param name="enmSender">導出元</param>
    ''' <returns>導出元で対応するログ文字列</returns>
    Private Function getLogHeader(ByRef enmSender As ErrorSenderKind) As String

        Dim strReturn As String

        Select Case enmSender
            Case ErrorSenderKind.ACCEPT
                strReturn = LOG_HEADER_ACCEPT
            Case ErrorSenderKind.COMMON
                strReturn = LOG_HEADER_COMMON
            Case ErrorSenderKind.HOST
                strReturn = LOG_HEADER_HOST
            ' PRINT takes the common header, so print errors are appended to the same comm file as
            ' common errors.
            Case ErrorSenderKind.PRINT
                strReturn = LOG_HEADER_COMMON
            Case Else
                strReturn = LOG_HEADER_COMMON
        End Select

        Return strReturn
    End Function

    ''' <summary>エラーログファイルへの書き込み</summary>
    ''' <param name="logText">エラーログデータクラス</param>
    ''' <returns>出力成功でTrue</returns>
    Private Function writeLogText(ByRef logText As ErrorLogText) As Boolean

        ' Starts True so that both the skip below, with no record and an empty queue, and a
        ' completed write report success.
        Dim isSuccessful As Boolean = True
        Dim strPath As String

        'スキップ処理
        If (logText Is Nothing) = True AndAlso mUnWriteLog.Count < 1 Then Return True

        'ディレクトリの有効性を確認
        strPath = Me.writeLogText_ReadyDirectory()
        ' A missing directory or file returns False before the queue is touched, so Output then
        ' queues the current record behind the older ones.
        If strPath Is Nothing Then Return False

        strPath = Me.writeLogText_ReadyFile(strPath)
        If strPath Is Nothing Then Return False

        Dim sw As System.IO.StreamWriter = Nothing

        Try

            ' Append mode lets records accumulate in the file; writeLogText_ReadyFile has already
            ' created the file if it was missing.
            sw = New System.IO.StreamWriter(strPath, True, System.Text.Encoding.UTF8)

            ' Queued records are written oldest first, and each is removed only after its line is
            ' written, so an exception during the flush leaves the unwritten ones queued.
            While mUnWriteLog.Count > 0
                sw.WriteLine(CType(mUnWriteLog.Item(0), ErrorLogText).ToLogText())
                mUnWriteLog.RemoveAt(0)
            End While

            sw.WriteLine(logText.ToLogText())

        Catch exError As System.Exception
            isSuccessful = False
        Finally
            If (sw Is Nothing) = False Then
                ' Closing in Finally releases the file even when a write throws.
                sw.Close()
                sw = Nothing
            End If
        End Try

        Return isSuccessful
    End Function

    ''' <summary>ログ出力先ディレクトリの有効性を確認(必要なら作成する)</summary>
    ''' <returns>ディレクトリの有効性が確認された場合、ディレクトリパスを返す(無効だった場合Nothing)</returns>
    Private Function writeLogText_ReadyDirectory() As String

        ' In Visual Basic, = against Nothing is also true for an empty string, so both become
        ' empty before ReadyLogDirectory resolves them; the stored value itself stays unresolved.
        If mLogDirectoryPath = DirectCast(Nothing, String) Then mLogDirectoryPath = String.Empty
        Return MessageDialogError.ReadyLogDirectory(mLogDirectoryPath)
    End Function

    ''' <summary>
    ''' 出力を行うログファイルが使用できるかどうか、確認する
    ''' </summary>
    ''' <param name="strDirPath">出力を行うログファイルのディレクトリパス</param>
    ''' <returns>出力を行うログファイルパス。(有効じゃなかったらNothing)</returns>
    Private Function writeLogText_ReadyFile(ByRef strDirPath As String) As String

        Dim fileInfo As System.IO.FileInfo = Nothing
        Dim fileStream As System.IO.FileStream = Nothing
        ' For example, sender HOST on a terminal named " ws1 " gives host, then the eight-digit
        ' day, then WS1.log.
        Dim strFileName As String = getLogHeader(mLogErrorSender) & System.DateTime.Now.ToString("yyyyMMdd", LOG_DATEFORMAT) &
                                    AppGlobal.Terminal.ComputerName.Trim.ToUpper & ".log"

        '出力するエラーログファイルが使用できるかチェック
        Dim strLogFilePath As String = System.IO.Path.Combine(strDirPath, strFileName)
        fileInfo = New System.IO.FileInfo(strLogFilePath)

        Try
            ' Creating a missing file and disposing the stream at once leaves an empty file for
            ' the StreamWriter to append to; an existing file is not opened here.
            If fileInfo.Exists = False Then fileStream = fileInfo.Create()

        Catch exError As System.Exception
            ' Any failure makes writeLogText return False, and Output then queues the record.
            strLogFilePath = Nothing
        Finally

            If (fileStream Is Nothing) = False Then fileStream.Dispose()
            fileStream = Nothing

            fileInfo = Nothing
        End Try

        Return strLogFilePath
    End Function
#End Region

End Class


''' <summary>
''' Subclasses supply the ActionKind that GetErrorActionKind reads, plus optional SQL text and a
''' database index.
''' </summary>
Public MustInherit Class MessageDialogErrorException
    Inherits System.Exception

    '-----------------------------------------------------------------------
    'プロパティ
    '-----------------------------------------------------------------------

    'フィールド------------------------------------
    Private mSqlString As String = String.Empty
    ''' <summary>
    ''' Integer.MinValue is what the constructors store when no index is given.
    ''' </summary>
    Private mDatabaseIndex As Integer = Integer.MinValue

    'コンストラクタ--------------------------------
    Public Sub New(ByRef strMessage As String)
        MyBase.New(strMessage)
    End Sub

    Public Sub New(ByRef strMessage As String, ByRef expError As System.Exception)
        MyBase.New(strMessage, expError)

        ' Wrapping another MessageDialogErrorException carries its SQL text and index into the new
        ' one; any other inner exception, or Nothing, leaves the defaults.
        If TypeOf expError Is MessageDialogErrorException Then
            mSqlString = CType(expError, MessageDialogErrorException).SqlString
            mDatabaseIndex = CType(expError, MessageDialogErrorException).DatabaseIndex
        Else
            mSqlString = String.Empty
            mDatabaseIndex = Integer.MinValue
        End If
    End Sub

    Public Sub New(ByRef strMessage As String, ByRef expError As System.Exception, ByRef strSQL As String)
        MyBase.New(strMessage, expError)

        ' With explicit SQL, no index is copied from the inner exception, even if it has one.
        mSqlString = strSQL
        mDatabaseIndex = Integer.MinValue
    End Sub

    'アクセッサ------------------------------------
    Public ReadOnly Property SqlString() As String
        Get
            Return mSqlString
        End Get
    End Property

    '-----------------------------------------------------------------------
    'ユーザーカスタム
    '-----------------------------------------------------------------------

    'DBインデックスをもたせて下さいな
    Public Sub New(ByRef strMessage As String, ByRef intDatabaseIndex As Integer)
        Me.New(strMessage)

        mDatabaseIndex = intDatabaseIndex
    End Sub

    Public Sub New(ByRef strMessage As String, ByRef expError As System.Exception, ByRef intDatabaseIndex As Integer)
        ' Each index constructor runs the matching constructor without an index and then
        ' overwrites the index, so a copied index is replaced by the one given.
        Me.New(strMessage, expError)

        mDatabaseIndex = intDatabaseIndex
    End Sub

    Public Sub New(ByRef strMessage As String, ByRef expError As System.Exception, ByRef strSQL As String, ByRef intDatabaseIndex As Integer)
        Me.New(strMessage, expError, strSQL)

        mDatabaseIndex = intDatabaseIndex
    End Sub

    ''' <summary>
    ''' ActionFormat uses this value to choose the icon, the sound and whether to log.
    ''' </summary>
    Public MustOverride ReadOnly Property ActionKind() As ErrorActionKind

    Public Property DatabaseIndex() As Integer
        Get
            Return mDatabaseIndex
        End Get

        Set(ByVal value As Integer)
            mDatabaseIndex = value
        End Set
    End Property
End Class
