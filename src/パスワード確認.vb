' Shows a password dialog that either decrypts an encrypted file or extracts one entry from a zip
' archive, chosen by whether pZipPath ends with "tlc". The caller sets pZipPath and pMDBPath, and
' optionally pPWD, before showing the form; a preset pPWD makes the Shown event submit it at once.
' BtnYes_Click does the work on the UI thread, using DoEvents to keep the screen painted. On
' success it closes with DialogResult.Yes and leaves the accepted password in pPWD. ZipProgress
' hooks the zip's progress events and turns byte counts into progress bar and label updates.
Option Compare Text

Imports System.IO
Imports Ionic.Zip

Public Class パスワード確認

#Region "メンバー変数"

    ''' <summary>
    ''' Must not be Nothing, because Form_Load calls isEncryption, which calls EndsWith on this
    ''' value.
    ''' </summary>
    Public pZipPath As String = String.Empty

    ''' <summary>
    ''' In zip mode its file name selects the entry and its folder is the extraction target; in
    ''' decrypt mode it is the output path.
    ''' </summary>
    Public pMDBPath As String = String.Empty
    ''' <summary>
    ''' Input and output: a non-empty value is auto-submitted in Form_Shown, and success overwrites
    ''' it with the password that worked.
    ''' </summary>
    Public pPWD As String = ""

    ''' <summary>
    ''' Copied into DialogResult in FormClosed; Form_Load presets No, so closing by any other route
    ''' reports No.
    ''' </summary>
    Private mResult As DialogResult

#End Region

#Region "フォームのイベント"

    Private Sub BtnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNo.Click
        mResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub BtnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYes.Click
        ' Starts True, and every failure path below sets it False.
        Dim extractOK As Boolean = True
        Dim pwd As String = Nothing
        Dim pCurDir As String = Nothing
        Dim isPasswordNotMatch As Boolean = False
        Dim Ex As Exception = Nothing

        pwd = Me.TxtPassword.Text.Trim
        ' An empty entry keeps the dialog open, and the prompt wording depends on the mode.
        If pwd = "" Then
            If isEncryption() Then
                Me.ShowInformationBox(Me, "復号用のパスワードを入力してください。")
            Else
                Me.ShowInformationBox(Me, "解凍用のパスワードを入力してください。")
            End If
            Exit Sub
        End If

        ' The controls are locked and the UI repainted before the blocking work starts, because no
        ' other code runs until it ends.
        Me.pnlPwd.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        System.Windows.Forms.Application.DoEvents()

        Dim zipPath As String = String.Empty
        pCurDir = String.Empty
        zipPath = Me.pZipPath

        pCurDir = IO.Path.GetDirectoryName(pMDBPath)

        If isEncryption() Then
            extractOK = decryptFile(zipPath, Me.pMDBPath, pwd, isPasswordNotMatch, Ex)
        Else
            Dim readOptions As ReadOptions = New ReadOptions

            ' Entry names are read with code page 932, so the name lookup below matches names
            ' stored in that encoding.
            readOptions.Encoding = System.Text.Encoding.GetEncoding(932)
            readOptions.StatusMessageWriter = System.Console.Out
            Try
            Using mZip As ZipFile = ZipFile.Read(zipPath, readOptions)

                mZip.Password = pwd
                ' An existing file at the target is left in place rather than overwritten.
                mZip.ExtractExistingFile = ExtractExistingFileAction.DoNotOverwrite

                Dim zipProgress As New ZipProgress
                With zipProgress
                    .myZip = mZip
                    .myProgressBar = Me.pgb取込
                    .myProgressLabelMsg = Me.lblProgress
                    .myProcessName = "解凍"
                    .StartExtractProgress()
                End With

                Dim entry As ZipEntry = Nothing

                ' The entry is picked by the bare file name of pMDBPath.
                entry = mZip(Path.GetFileName(pMDBPath))
                Try
                    entry.Extract(pCurDir)
                Catch extractEx As Exception
                    ' A wrong password is recognised only by this exact message text, which Option
                    ' Compare Text compares case-insensitively; any other error is kept in Ex for
                    ' the error box.
                    If extractEx.Message = "The password did not match." Then
                        extractOK = False
                        isPasswordNotMatch = True
                    Else
                        Ex = extractEx
                        extractOK = False
                    End If
                End Try

                ' Always reached once the archive is open, because the inner Try catches every
                ' extraction error.
                With zipProgress
                    .EndExtractProgress()
                End With
            End Using
            Catch readEx As Exception
                ' Catches failures to open or read the archive and anything else thrown in the
                ' Using block.
                Ex = readEx
                extractOK = False
            End Try
        End If

        ' The UI is restored whatever the outcome.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.pnlPwd.Enabled = True
        System.Windows.Forms.Application.DoEvents()

        If extractOK Then
            mResult = Windows.Forms.DialogResult.Yes
            Me.pPWD = pwd
            Me.Close()
        Else
            ' A wrong password keeps the dialog open for another try, and the progress display is
            ' cleared in both failure cases.
            If isPasswordNotMatch Then
                Me.ShowInformationBox(Me, "入力されたパスワードが間違っています。↓正しいパスワードを入力してください。")
                Me.TxtPassword.Focus()
            Else
                Me.ShowErrorBox(AppGlobal.User, "エラーが発生しました。", Ex)
            End If
            Me.pgb取込.Value = 0
            Me.lblProgress.Text = ""
        End If
    End Sub

    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Me.DialogResult = mResult
    End Sub

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Default result, so only a successful BtnYes_Click changes it.
        mResult = Windows.Forms.DialogResult.No
        Me.InitializeErrorBox(Me, AppGlobal.System)

        PicIcon.Image = Bitmap.FromHicon(SystemIcons.Exclamation.Handle)
        Me.lblProgress.Text = ""

        If isEncryption() Then
            Me.LblMessage1.Text = "暗号化ファイルのパスワードを入力してください。"
            Me.BtnYes.Text = "復号"
        End If
    End Sub

    Private Sub Form_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' If a preset password is wrong, the usual mismatch message appears and the dialog stays
        ' open.
        If Me.pPWD <> "" Then
            Me.TxtPassword.Text = Me.pPWD
            Me.BtnYes.PerformClick()
        End If
    End Sub

    Private Sub TxtPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtPassword.KeyDown
        ' Enter takes the same path as clicking the button.
        If e.KeyData = Keys.Enter Then
            Me.BtnYes.PerformClick()
        End If
    End Sub

#End Region

#Region "メソッド"

    ''' <summary>
    ''' Returns True only for the Completed end state. PasswordNotMatch sets the ByRef flag and
    ''' removes any output file. An exception is handed back through pEx. Any other end state
    ''' returns False with neither set.
    ''' </summary>
    Private Function decryptFile(ByVal pPathEnc As String, ByVal pPathDec As String, ByVal pPass As String, ByRef pIsPasswordNotMatch As Boolean, ByRef pEx As Exception) As Boolean
        Dim EncriptPrg As New EncriptPrg

        decryptFile = False
        Try
            With EncriptPrg
                .myProgressBar = Me.pgb取込
                .myProgressLabelMsg = Me.lblProgress
                .myProcessName = "復号"
            End With

            Select Case EncriptPrg.DecryptFile(pPathEnc, pPathDec, pPass)
                Case Mirenia.Encryption.enmEndState.PasswordNotMatch
                    ' 復号したとき、パスワードが間違っていた場合
                    pIsPasswordNotMatch = True
                    ' Deletes the output so that a failed decrypt leaves no file at the target
                    ' path.
                    If File.Exists(pPathDec) Then
                        File.Delete(pPathDec)
                    End If
                Case Mirenia.Encryption.enmEndState.Completed
                    decryptFile = True
            End Select
        Catch ex As Exception
            pEx = ex
        End Try
    End Function

    Private Function isEncryption() As Boolean
        ' String.EndsWith ignores Option Compare and is case-sensitive, so "a.tlc" gives True and
        ' "a.TLC" or "a.zip" gives False.
        isEncryption = pZipPath.EndsWith("tlc")
    End Function

#End Region

End Class

''' <summary>
''' Holds per-instance progress state that is set up on its first UpdateProgress call, so each zip
''' operation needs a new instance with myZip set before any Start method is called.
''' </summary>
Friend Class ZipProgress

#Region "メンバー変数"

    Friend myZip As ZipFile
    Friend myProgressBar As ProgressBar
    Friend myProgressLabelMsg As Label
    Friend myProgressLabelBytes As Label
    Friend myProcessName As String

    ''' <summary>
    ''' Divisor that keeps byte counts within the Integer range of ProgressBar.Maximum.
    ''' </summary>
    Private mZip_Ratio As Integer = 1
    ''' <summary>
    ''' Number of progress updates intended per transfer.
    ''' </summary>
    Private mZip_HyoujiKaisuu As Integer = 100
    Private mZip_BytesPerKai As Long = 0
    ''' <summary>
    ''' Byte threshold for the next update; 0 means the first-call setup has not run yet.
    ''' </summary>
    Private mZip_NextBytes As Long = 0

#End Region

#Region "Zip進捗イベント処理"

    ' 解凍プログレスイベントを追加
    Friend Sub StartExtractProgress()
        AddHandler myZip.ExtractProgress, AddressOf zip_ExtractProgress
    End Sub
    ' 解凍プログレスイベントを削除
    Friend Sub EndExtractProgress()
        RemoveHandler myZip.ExtractProgress, AddressOf zip_ExtractProgress
    End Sub
    ' 圧縮プログレスイベントを追加
    Friend Sub StartSaveProgress()
        AddHandler myZip.SaveProgress, AddressOf zip_SaveProgress
    End Sub
    ' 圧縮プログレスイベントを削除
    Friend Sub EndSaveProgress()
        RemoveHandler myZip.SaveProgress, AddressOf zip_SaveProgress
    End Sub

    ' 解凍プログレス
    Private Sub zip_ExtractProgress(ByVal sender As Object, ByVal e As ExtractProgressEventArgs)
        Select Case e.EventType
            Case ZipProgressEventType.Extracting_BeforeExtractEntry
                '解凍するエントリを表示
                Console.WriteLine("{0} の展開を開始", e.CurrentEntry.FileName)
                Console.WriteLine("展開先:{0}", e.ExtractLocation)

            Case ZipProgressEventType.Extracting_EntryBytesWritten
                '解凍処理中に呼び出される
                '展開の進捗状況
                Console.WriteLine("{0}/{1} バイト展開しました", e.BytesTransferred, e.TotalBytesToTransfer)
                ' The thresholds come from the first call's total, so later entries reuse the
                ' first entry's scale.
                UpdateProgress(e.TotalBytesToTransfer, e.BytesTransferred)

            Case ZipProgressEventType.Extracting_AfterExtractEntry
                '解凍したエントリを表示
                Console.WriteLine("{0} の展開が終了", e.CurrentEntry.FileName)
                ShowProgressMessage(myProcessName & "が終わりました。")
                ' Lets the finish message repaint before extraction returns.
                System.Windows.Forms.Application.DoEvents()

        End Select
    End Sub

    ' 圧縮プログレス
    Private Sub zip_SaveProgress(ByVal sender As Object, ByVal e As SaveProgressEventArgs)
        Select Case e.EventType
            Case ZipProgressEventType.Saving_Started
                '作られるZIPファイルの名前を表示
                Console.WriteLine("{0} の作成開始", e.ArchiveName)

            Case ZipProgressEventType.Saving_BeforeWriteEntry
                '書き込むエントリを表示
                Console.WriteLine("{0} の書き込み開始", e.CurrentEntry.FileName)

            Case ZipProgressEventType.Saving_EntryBytesRead
                '書き込み処理中に呼び出される
                '書き込みの進捗状況
                Console.WriteLine("{0}/{1} バイト 書き込みました", e.BytesTransferred, e.TotalBytesToTransfer)
                UpdateProgress(e.TotalBytesToTransfer, e.BytesTransferred)

            Case ZipProgressEventType.Saving_AfterWriteEntry
                '書き込まれたエントリを表示
                Console.WriteLine("{0} の書き込み終了", e.CurrentEntry.FileName)
                Console.WriteLine("{0} 個中 {1} 個のエントリの書き込みが完了しました", e.EntriesTotal, e.EntriesSaved)
                System.Windows.Forms.Application.DoEvents()

            Case ZipProgressEventType.Saving_Completed
                '作られたZIPファイルの名前を表示
                Console.WriteLine("{0} の作成終了", e.ArchiveName)
                ShowProgressMessage(myProcessName & "が終わりました。")
                System.Windows.Forms.Application.DoEvents()

        End Select
    End Sub

#End Region

#Region "処理中画面を制御する"

    Friend Sub UpdateProgress(ByVal pTotalBytesToTransfer As Long, ByVal pBytesTransferred As Long)
        ' If the total is under 100 bytes, the step is 0 and this setup runs again on every call.
        If mZip_NextBytes = 0 Then
            '初回時に、表示情報を計算
            '表示開始時の情報を表示
            ShowProgressMessage(myProcessName & "中です。")

            'プログレスバーの最大値を設定
            If pTotalBytesToTransfer > Integer.MaxValue Then
                ' Ceiling division: a total of 5,000,000,000 gives (5,000,000,000 + 2,147,483,646)
                ' \ 2,147,483,647 = 3, so Maximum is 1,666,666,666.
                mZip_Ratio = (pTotalBytesToTransfer + Integer.MaxValue - 1) \ Integer.MaxValue
            End If

            '100回で完了するように、表示間隔を計算
            mZip_BytesPerKai = pTotalBytesToTransfer \ mZip_HyoujiKaisuu
            mZip_NextBytes = mZip_BytesPerKai

            If Not IsNothing(myProgressBar) Then
                myProgressBar.Maximum = pTotalBytesToTransfer \ mZip_Ratio
            End If
        End If

        ' The threshold moves forward one step per update, so a large jump in bytes is caught up
        ' over later events.
        If pBytesTransferred >= mZip_NextBytes Then
            '表示間隔になっていれば、表示
            mZip_NextBytes += mZip_BytesPerKai
            If Not IsNothing(myProgressBar) Then
                myProgressBar.Value = pBytesTransferred \ mZip_Ratio
            End If

            If Not IsNothing(myProgressBar) Then
                Console.WriteLine("{0}　進捗表示", myProgressBar.Value)
            End If

            If Not IsNothing(myProgressLabelBytes) Then
                ' Updated only when a bytes label has been assigned; the dialog does not assign
                ' one.
                myProgressLabelBytes.Text = pBytesTransferred & "/" & pTotalBytesToTransfer
            End If

            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Friend Sub ShowProgressMessage(ByVal pMessage As String)
        If Not IsNothing(myProgressLabelMsg) Then
            myProgressLabelMsg.Text = pMessage
        End If
    End Sub
#End Region

End Class
