Option Compare Text

''' <summary>
''' Options form that loads six appSettings values into its controls, lets the user edit them,
''' validates and saves them, and asks before closing when edits are unsaved. Each value lives in
''' three places: the control, a trimmed working string filled by Form_Load or GetStrings, and a
''' backup string holding the last loaded or saved value.
''' </summary>
Public Class 端末情報登録_オプション設定
    Inherits 設定_Basis

    '***************************************************************
    '** 各項目のキー
    Private Const KEY_CONFIG As String = "ConfigStr"
    Private Const KEY_PROCESS As String = "ProcessCheck"
    Private Const KEY_OYAIP As String = "OyaIPAddress"
    Private Const KEY_CHECK_SETTING As String = "CheckSetting"
    Private Const KEY_MAIN_MDB_SAVE_PATH As String = "MainMdbSavePath"
    Private Const KEY_USE_BA7N As String = "UseBA7N"
    ''' <summary>
    ''' These three strings are used as the combo box items, as the values written under
    ''' CheckSetting, and as the cases matched in getCheckSettingIndex and getCheckSettingString.
    ''' </summary>
    Private Const KEY_CHECK_ALWAYS As String = "ALWAYS"
    Private Const KEY_CHECK_NEVER As String = "NEVER"
    Private Const KEY_CHECK_FORCE As String = "FORCE"

    ''' <summary>
    ''' BtnUpdate_Click compares this with the trimmed length, so 20 characters are accepted and 21
    ''' are rejected.
    ''' </summary>
    Private Const MAXLEN_CONFIGSTR As Long = 20
    Private Const DELIMITER_IP As String = "."
    ''' <summary>
    ''' The IP text box's input filter and CheckIPAddress both use this, so they accept the same
    ''' digits and dots.
    ''' </summary>
    Private Const PERMIT_CHARS As String = "0123456789."

    '***************************************************************
    '** Databaseへ保存する値
    Private Const CSTR_TRUE = "TRUE"
    ''' <summary>
    ''' GetStrings writes boolean options as these upper-case words, and getBool reads them back in
    ''' any case.
    ''' </summary>
    Private Const CSTR_FALSE = "FALSE"

    '***************************************************************
    '** 内部変数
    Private mFlagEdit As Boolean = False
    Private mFirstActivate As Boolean = True
    Private msConfigStr As String = ""
    Private msProcessCheck As String = ""
    Private msOyaIPAdress As String = ""
    Private msCheckSetting As String = ""
    Private msMainMdbSavePath As String = ""
    Private msUseBA7N As String = ""

    '***************************************************************
    '** 内部変数（バックアップ）
    Private msConfigStr_backup As String = ""
    Private msProcessCheck_backup As String = ""
    Private msOyaIPAdress_backup As String = ""
    Private msCheckSetting_backup As String = ""
    Private msMainMdbSavePath_backup As String = ""
    Private msUseBA7N_backup As String = ""

    ''' <summary>
    ''' These defaults stay in effect for any item that Form_Load does not overwrite.
    ''' </summary>
    Public Sub New()
        '** デザイナでサポートされているメソッド
        '** 　InitializeComponent()呼び出しの後で
        '** 　初期化処理をここに記述します。
        InitializeComponent()

        RdoProcFalse.Checked = True
        TxtOyaIP.PermitChars = PERMIT_CHARS
        TxtOyaIP.Text = "1.1.1.1"

        ' If these Add calls were in any other order, the combo would show and save a mode other
        ' than the one stored.
        CmbCheckSetting.Items.Add(KEY_CHECK_ALWAYS)
        CmbCheckSetting.Items.Add(KEY_CHECK_NEVER)
        CmbCheckSetting.Items.Add(KEY_CHECK_FORCE)
        CmbCheckSetting.Text = KEY_CHECK_FORCE

        chkBA7N.Checked = False
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        '** フォーム終了
        '** ここでは単純にFormCloseを発生させるために閉じるとしてます
        '** 実際の動作はFormClosingイベントハンドラで行います。
        Me.Close()
    End Sub

    ''' <summary>
    ''' Releases the error box that Form_Load set up with InitializeErrorBox.
    ''' </summary>
    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        '*****************************************************************
        '** ここはフォーム終了、アプリケーション終了時しか通らない
        '*****************************************************************
        '** エラーボックス・ダイアログの後始末〜。
        DisposeErrorBox()
    End Sub

    ''' <summary>
    ''' Asks only when the working fields differ from their backups or a change handler has set
    ''' mFlagEdit, and answering no sets e.Cancel. A close from BtnUpdate_Click goes straight
    ''' through because that method resets both first.
    ''' </summary>
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '*****************************************************************
        '** ユーザーによるフォーム終了時
        '*****************************************************************
        If (Me.IsChangeStrings() Or mFlagEdit) Then
            '** 未保存のデータがあれば終了確認
            If (Not Me.ShowQuestionBox(Me, "変更した内容は保存されていません。↓設定を終了し変更を破棄してますか？", False)) Then
                ' Cancelling keeps the form open with the unsaved input intact.
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads each key in turn and collects the names of any that fail into one message. It then
    ''' trims the values into the working fields, pushes them into the controls and clears mFlagEdit
    ''' last. The backups keep the values untrimmed, as read, and IsChangeStrings compares against
    ''' them.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '*****************************************************************
        '** フォームがロードされた時
        '*****************************************************************
        Me.InitializeErrorBox(Me, AppGlobal.System)
        ' Drops the cached appSettings so the values below are read from the file as it is now.
        Configuration.ConfigurationManager.RefreshSection("appSettings")
        Dim lstrret As String
        ' This one variable receives every value in turn, so each result is copied into its backup
        ' right after its call, before the next call reuses it.
        Dim lstrValue As String = ""
        lstrret = ""
        '** 設定文字列取得(キー「ConfigStr」)
        If (Not (DB.GetAppSettings(KEY_CONFIG, lstrValue))) Then
            ' Each failing key name is appended on its own line, and the backup is still assigned
            ' afterwards.
            lstrret = lstrret & KEY_CONFIG & vbCrLf
        End If
        Me.msConfigStr_backup = lstrValue
        '** プロセス間通信機能の利用(キー「ProcessCheck」)
        If (Not (DB.GetAppSettings(KEY_PROCESS, lstrValue))) Then
            lstrret = lstrret & KEY_PROCESS & vbCrLf
        End If
        Me.msProcessCheck_backup = lstrValue
        '** 親機のIPアドレス(キー「OyaIPAddress」))
        If (Not (DB.GetAppSettings(KEY_OYAIP, lstrValue))) Then
            lstrret = lstrret & KEY_OYAIP & vbCrLf
        End If
        Me.msOyaIPAdress_backup = lstrValue
        '** 接続設定画面の表示モード(キー「CheckSetting」))
        If (Not (DB.GetAppSettings(KEY_CHECK_SETTING, lstrValue))) Then
            lstrret = lstrret & KEY_CHECK_SETTING & vbCrLf
        End If
        Me.msCheckSetting_backup = lstrValue
        '** メインMDBの保存先(キー「MainMdbSavePath」))
        Me.msMainMdbSavePath_backup = DB.GetSettingMainMdbSavePath()
        '** 当日機能にて交付機から営業用Accessに自動連携を行う(キー「UseBA7N」))
        If (Not (DB.GetAppSettings(KEY_USE_BA7N, lstrValue))) Then
            lstrret = lstrret & KEY_USE_BA7N & vbCrLf
        End If
        Me.msUseBA7N_backup = lstrValue

        '** フォームに反映する
        If (lstrret <> "") Then
            ' One dialog lists every key that failed, and loading then continues with whatever
            ' values were obtained.
            lstrret = "以下をKEYとする値の取得に失敗しました。" & vbCrLf & lstrret
            MessageBox.Show(lstrret, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Me.msConfigStr = Trim(msConfigStr_backup)
        Me.msProcessCheck = Trim(msProcessCheck_backup)
        ' Spaces are removed from anywhere inside the IP, not only from its ends.
        Me.msOyaIPAdress = Me.TrimIPAddress(msOyaIPAdress_backup)
        Me.msCheckSetting = Trim(msCheckSetting_backup).ToUpper()
        Me.msMainMdbSavePath = Trim(msMainMdbSavePath_backup)
        Me.msUseBA7N = Trim(msUseBA7N_backup)

        Me.TxtConfigStr.Text = msConfigStr
        If (msConfigStr <> "") Then
            ' Puts the caret at the start with nothing selected, so the loaded text does not
            ' appear highlighted.
            Me.TxtConfigStr.SelectionStart = 0
            Me.TxtConfigStr.SelectionLength = 0
        End If
        ' getBool decides the radio button, so any stored value other than TRUE, in any case,
        ' selects the False button.
        If (Not (msProcessCheck Is Nothing)) Then
            If (getBool(msProcessCheck)) Then
                Me.RdoProcTrue.Checked = True
            Else
                Me.RdoProcFalse.Checked = True
            End If
        End If
        If (msOyaIPAdress_backup Is Nothing) Then
        Else
            Me.TxtOyaIP.Text = msOyaIPAdress
        End If
        ' The combo items were added as ALWAYS, NEVER, FORCE, so the CheckSettingKind values must
        ' equal those indexes 0, 1, 2 for this to select the right item.
        Me.CmbCheckSetting.SelectedIndex = getCheckSettingIndex(msCheckSetting)

        Me.TxtMainMdbSavePath.Text = msMainMdbSavePath

        ' Follows the same rule as the process check: only a stored TRUE, in any case, ticks the
        ' box.
        If (Not (msUseBA7N Is Nothing)) Then
            If (getBool(msUseBA7N)) Then
                Me.chkBA7N.Checked = True
            Else
                Me.chkBA7N.Checked = False
            End If
        End If

        '** メインMDBモード
        If AppGlobal.SystemModeBefore Then
            Me.Panel当日機能.Visible = False
            Me.GrpSubServer.Height -= Me.Panel当日機能.Height
            Me.Height -= Me.Panel当日機能.Height
        End If

        ' Setting TxtConfigStr.Text above raises TextChanged and sets the flag, so it is cleared
        ' last to start the form unedited.
        Me.mFlagEdit = False
    End Sub

    ''' <summary>
    ''' Any typing here marks the form as edited, so FormClosing asks for confirmation even if the
    ''' text is later typed back to its original value.
    ''' </summary>
    Private Sub TxtConfigStr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtConfigStr.TextChanged
        Me.mFlagEdit = True
    End Sub

    ''' <summary>
    ''' This handler and the similar ones below only set mFlagEdit, which makes a later close ask
    ''' for confirmation.
    ''' </summary>
    Private Sub RdoProcTrue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.mFlagEdit = True
    End Sub

    Private Sub TxtOyaIP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.mFlagEdit = True
    End Sub

    Private Sub CmbCheckSetting_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.mFlagEdit = True
    End Sub
    Private Sub chkBA7N_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.mFlagEdit = True
    End Sub

    ''' <summary>
    ''' Copies the controls into the working fields, validates them and writes all six values. It
    ''' then updates the backups and clears mFlagEdit before closing, so FormClosing finds nothing
    ''' unsaved. A failed check exits after GetStrings has already overwritten the working fields,
    ''' so if the entered values differ from the backups, closing then asks for confirmation.
    ''' </summary>
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click
        '*****************************************************************
        '** 設定(更新)ボタンが押された時
        '*****************************************************************
        Me.GetStrings()

        '** エラーチェック
        If (MAXLEN_CONFIGSTR < Len(Me.msConfigStr)) Then
            ' The length is measured after GetStrings has trimmed the text, so surrounding spaces
            ' do not count.
            Me.ShowErrorBox(User, "ログイン画面の表示文字列の上限は２０文字です。")
            Exit Sub
        End If
        If (Not (Me.CheckIPAddress(Me.msOyaIPAdress))) Then
            Me.ShowErrorBox(User, "ＩＰアドレスが不正です。")
            Exit Sub
        End If

        ' Values are saved one key at a time in this order, and the main MDB path goes through its
        ' own save method rather than SaveAppSettings.
        DB.SaveAppSettings(KEY_CONFIG, Me.msConfigStr)
        DB.SaveAppSettings(KEY_PROCESS, Me.msProcessCheck)
        DB.SaveAppSettings(KEY_OYAIP, Me.msOyaIPAdress)
        DB.SaveAppSettings(KEY_CHECK_SETTING, Me.msCheckSetting)
        DB.SaveSettingMainMdbSavePath(Me.msMainMdbSavePath)
        DB.SaveAppSettings(KEY_USE_BA7N, Me.msUseBA7N)

        ' Re-reads appSettings after saving so later reads in this process see the new values.
        Configuration.ConfigurationManager.RefreshSection("appSettings")

        '** バックアップ更新
        BackupStrings()
        ' This and BackupStrings just above must run before Close at the end, or FormClosing would
        ' ask whether to discard values that were just saved.
        Me.mFlagEdit = False

        '** 終了
        Me.ShowErrorBox(User, "設定を保存しました。↓オプション設定を終了します。")
        Me.Close()
    End Sub

    Private Function CheckIPAddress(ByVal strIP As String) As Boolean
        '*****************************************************************
        '** IPアドレスに不正な文字が含まれていないかをチェックする
        '*****************************************************************
        If (15 < Len(strIP)) Then Return False
        Dim strWork As String = ""
        For i As Integer = 1 To Len(strIP)
            strWork = Mid(strIP, i, 1)
            ' String.Contains compares ordinally, so Option Compare Text does not affect this
            ' test.
            If (Not (PERMIT_CHARS.Contains(strWork))) Then Return False
        Next
        Return True
    End Function

    Private Function TrimIPAddress(ByVal strIP As String) As String
        '*****************************************************************
        '** IPアドレスに含まれる空白をTrimする
        '*****************************************************************
        Dim strWork As String = ""
        For i As Integer = 1 To Len(strIP)
            strWork = strWork & Trim(Mid(strIP, i, 1))
        Next
        Return strWork
    End Function

    ''' <summary>
    ''' Fills the working fields from the controls with the same trimming Form_Load applies, so
    ''' IsChangeStrings compares values in the same form.
    ''' </summary>
    Private Sub GetStrings()
        '*****************************************************************
        '** 各コントロールから文字列を取得する
        '*****************************************************************
        msConfigStr = Trim(TxtConfigStr.Text)

        If (Me.RdoProcTrue.Checked) Then
            ' CStr(True) is "True". Upper-casing gives "TRUE", which matches CSTR_TRUE when
            ' getBool reads it back.
            msProcessCheck = CStr(True).ToUpper()
        Else
            msProcessCheck = CStr(False).ToUpper()
        End If
        msOyaIPAdress = Me.TrimIPAddress(Me.TxtOyaIP.Text)

        Me.msCheckSetting = getCheckSettingString(Me.CmbCheckSetting.SelectedIndex)

        Me.msMainMdbSavePath = Trim(Me.TxtMainMdbSavePath.Text)

        If (Me.chkBA7N.Checked) Then
            msUseBA7N = CStr(True).ToUpper()
        Else
            msUseBA7N = CStr(False).ToUpper()
        End If
    End Sub

    ''' <summary>
    ''' Called only after a successful save, so the saved values become the new baseline for
    ''' IsChangeStrings.
    ''' </summary>
    Private Sub BackupStrings()
        '*****************************************************************
        '** 各バックアップ用文字列を更新する
        '*****************************************************************
        Me.msConfigStr_backup = Me.msConfigStr
        Me.msProcessCheck_backup = Me.msProcessCheck
        Me.msOyaIPAdress_backup = Me.msOyaIPAdress
        Me.msCheckSetting_backup = Me.msCheckSetting
        Me.msMainMdbSavePath_backup = Me.msMainMdbSavePath
        Me.msUseBA7N_backup = Me.msUseBA7N

    End Sub

    ''' <summary>
    ''' Returns True when any of the six working fields differs from its backup. The working fields
    ''' change only in Form_Load and GetStrings, so FormClosing relies on mFlagEdit for typing that
    ''' never reached GetStrings.
    ''' </summary>
    Private Function IsChangeStrings() As Boolean
        '*****************************************************************
        '** 変更の有無を調べる
        '*****************************************************************
        Dim ret As Boolean = True
        ' These comparisons ignore case because of Option Compare Text, so "force" against "FORCE"
        ' counts as unchanged. They compare the working copies filled at load or save, not the
        ' controls.
        If (Me.msConfigStr_backup = Me.msConfigStr _
            And Me.msProcessCheck_backup = Me.msProcessCheck _
            And Me.msOyaIPAdress_backup = Me.msOyaIPAdress _
            And Me.msCheckSetting_backup = Me.msCheckSetting _
            And Me.msMainMdbSavePath_backup = Me.msMainMdbSavePath _
            And Me.msUseBA7N_backup = Me.msUseBA7N) Then
            '** 一致する場合 (変更無し)
            ret = False
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Anything other than TRUE or FALSE in any case, including Nothing, falls through and returns
    ''' the default False.
    ''' </summary>
    Private Function getBool(ByVal pStr As String) As Boolean
        '*****************************************************************
        '** 文字列よりBooleanを判定する
        '*****************************************************************
        If Not (pStr Is Nothing) Then
            Select Case pStr.ToUpper()
                Case CSTR_TRUE
                    Return True
                Case CSTR_FALSE
                    Return False
            End Select
        End If
    End Function
    ''' <summary>
    ''' Maps a stored mode name, in any case, to the enum value that Form_Load uses as the combo
    ''' index.
    ''' </summary>
    Private Function getCheckSettingIndex(ByVal strValue As String) As CheckSettingKind
        If Not (strValue Is Nothing) Then
            Select Case strValue.ToUpper()
                Case KEY_CHECK_ALWAYS
                    Return CheckSettingKind.ALWAYS
                Case KEY_CHECK_NEVER
                    Return CheckSettingKind.NEVER
                Case KEY_CHECK_FORCE
                    Return CheckSettingKind.FORCE
                Case Else
                    ' An unknown stored value shows as FORCE. This matches the constructor
                    ' default.
                    Return CheckSettingKind.FORCE
            End Select
        End If
    End Function
    ''' <summary>
    ''' Does the reverse of getCheckSettingIndex, turning the combo's selected index back into the
    ''' mode name that gets saved.
    ''' </summary>
    Private Function getCheckSettingString(ByVal Index As Integer) As String
        Select Case Index
            Case CheckSettingKind.ALWAYS
                Return KEY_CHECK_ALWAYS
            Case CheckSettingKind.NEVER
                Return KEY_CHECK_NEVER
            Case CheckSettingKind.FORCE
                Return KEY_CHECK_FORCE
            Case Else
                ' With no item selected (index -1), an empty string is saved.
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Opens the folder picker at the path currently in the text box.
    ''' </summary>
    Private Sub BtnMainMdbSavePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strPath As String
        strPath = Me.フォルダ選択(Me.TxtMainMdbSavePath.Text)
        ' An empty result means the dialog was cancelled, so the current path is kept.
        If (strPath <> "") Then
            Me.TxtMainMdbSavePath.Text = strPath
        End If
    End Sub
    ''' <summary>
    ''' Shows a folder dialog rooted at the desktop with the given path preselected. It returns the
    ''' chosen path, or an empty string when the dialog closes without OK, and disposes of the
    ''' dialog before returning.
    ''' </summary>
    Private Function フォルダ選択(ByVal pパス As String) As String
        Dim ビュー As New FolderBrowserDialog()   ' ダイアログボックスの宣言
        Dim ストリングバリアブル As String = ""                      ' 文字列変数の宣言

        With ビュー
            .Description = "フォルダを選択してください。"
            .RootFolder = Environment.SpecialFolder.Desktop
            .SelectedPath = pパス
            .ShowNewFolderButton = True

            ' Passing Me makes this form the dialog's owner, so the dialog stays modal to it.
            If .ShowDialog(Me) = DialogResult.OK Then
                ストリングバリアブル = .SelectedPath
            End If

        End With
        ビュー.Dispose()

        ' 取得したフォルダのパスを返す
        Return ストリングバリアブル

    End Function

End Class
