' Shows the memo column of one voter DataRow and lets power users edit and save it. The
' constructor applies the owner form's theme and decides whether editing is allowed. Form_Load
' fills the text box, turning stored "↓" markers back into line breaks. BtnUpdate_Click validates
' the text, runs an UPDATE in a serializable transaction on each database the DB helper hands out,
' retries on selected OleDb errors, rereads the update stamp and writes the memo back into the
' shared row. The dialog result becomes Yes only after that whole sequence succeeds, through
' mSaveResult being read in FormClosed.
Imports System.Threading
Imports System.Data.Common
Imports System.Data.OleDb

Public Class AcceptMemo

    ''' <summary>
    ''' Upper limit on the stored memo length. It is checked after line breaks become single "↓"
    ''' characters, so each break costs one character rather than two.
    ''' </summary>
    Private Const MAX_LENGTH As Integer = 200

    '初期表示処理
    Private mVoter As DataRow
    ''' <summary>
    ''' Starts as Cancel and becomes Yes only at the end of a fully successful save.
    ''' </summary>
    Private mSaveResult As DialogResult

    ''' <summary>
    ''' mVoter holds the caller's row, and a successful save overwrites its メモ, UpdateTime and
    ''' UpdateUser so the caller sees the saved state. Theme colours need frmOwner. Editing needs
    ''' the row, the owner and a power user. A missing row or owner leaves the update button visible
    ''' but disabled and the memo read-only. Any other user gets the button hidden.
    ''' </summary>
    Public Sub New(ByRef datVoter As DataRow, ByRef frmOwner As FormBasisAccept)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        '保存成功判定
        Me.mSaveResult = System.Windows.Forms.DialogResult.Cancel

        '渡されるデータは出力対象の有権者データ行
        Me.mVoter = datVoter

        'テーマを適用
        If Not (frmOwner Is Nothing) Then
            Me.BackgroundImage = frmOwner.BackgroundImage
            Me.BtnUpdate.BackColor = frmOwner.ThemaColor
            Me.BtnUpdate.BackFocus = frmOwner.ThemaColor
            Me.BtnUpdate.ForeColor = frmOwner.ThemaForeStrongColor
            Me.BtnUpdate.ForeFocusColor = frmOwner.ThemaFocusColor
            Me.BtnClose.BackColor = frmOwner.ThemaColor
            Me.BtnClose.BackFocus = frmOwner.ThemaColor
            Me.BtnClose.ForeColor = frmOwner.ThemaForeStrongColor
            Me.BtnClose.ForeFocusColor = frmOwner.ThemaFocusColor

            Me.TxtMemo.BackColor = Color.White
            Me.TxtMemo.ForeColor = Color.Black
            Me.TxtMemo.BackFocusColor = frmOwner.TextFocusBackColor
            Me.TxtMemo.ForeFocusColor = frmOwner.TextFocusForeColor

        End If

        'モノによって使用可能対象が異なる
        If datVoter Is Nothing Or frmOwner Is Nothing Then
            'データなし
            Me.BtnUpdate.Enabled = False
            Me.BtnUpdate.Visible = True
            Me.TxtMemo.ReadOnly = True
            Me.TxtMemo.TabStop = False
        ElseIf AppGlobal.User.IsPowerUser = True Then
            'Ａユーザ
            Me.BtnUpdate.Enabled = True
            Me.BtnUpdate.Visible = True
            Me.TxtMemo.ReadOnly = False
            Me.TxtMemo.TabStop = True
        Else

            ' Enabled is left as it is here; hiding the button is what keeps these users from
            ' saving.
            Me.BtnUpdate.Visible = False
            Me.TxtMemo.ReadOnly = True
            Me.TxtMemo.TabStop = False

        End If

    End Sub

    ''' <summary>
    ''' Both buttons end in Close, so the result the caller reads is Yes only when BtnUpdate_Click
    ''' set mSaveResult before closing.
    ''' </summary>
    Private Sub Form_FormClosed( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosedEventArgs) _
        Handles MyBase.FormClosed

        '更新できているときだけYesを返す
        Me.DialogResult = Me.mSaveResult

    End Sub

    Private Sub Form_Load( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles MyBase.Load

        If Not (Me.mVoter Is Nothing) Then
            'すでから値がある場合初期表示を行う

            Try

                ' The stored memo uses "↓" in place of CR LF, and this reverses the substitution
                ' made on save, so "a↓b" shows as two lines.
                Me.TxtMemo.Text = GetString(Me.mVoter("メモ")).Replace("↓", Chr(13) & Chr(10))

            Catch ex As Exception

                ' A failed read leaves the memo empty and read-only, so an empty value cannot be
                ' saved over the stored memo.
                Me.ShowErrorBox(AppGlobal.User, "情報の表示中にエラーが発生しました。", ex)

                Me.TxtMemo.Text = String.Empty
                Me.BtnUpdate.Enabled = False
                Me.TxtMemo.ReadOnly = True
                TxtMemo.TabStop = False

            End Try

        End If

        ' In read-only mode the close button is centred horizontally; with client width 300 and
        ' button width 80, Left becomes 110.
        If TxtMemo.ReadOnly Then
            BtnClose.Left = (Me.ClientRectangle.Width - BtnClose.Width) \ 2
        End If

    End Sub

    Private Sub BtnClose_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles BtnClose.Click

        Me.Close()

    End Sub
    Private Sub BtnUpdate_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles BtnUpdate.Click

        ' Trim drops leading and trailing spaces and blank lines before any check.
        Dim strMemo As String = TxtMemo.Text.Trim
        ' "↓" is the storage marker for line breaks, so a typed one would come back as a break on
        ' the next load; such input is rejected.
        If strMemo.IndexOf("↓") >= 0 Then
            Me.ShowInformationBox(Me, "「" & "↓" & "」は使用できません。")
            Me.TxtMemo.Select()
            Exit Sub
        Else
            ' For example, "ab" CR LF "cd" (6 characters) becomes "ab↓cd" (5 characters) before
            ' the length test, and an empty trimmed memo becomes Nothing.
            strMemo = strMemo.Replace(Chr(13) + Chr(10), "↓")
            If strMemo.Length < 1 Then
                strMemo = Nothing
            ElseIf strMemo.Length > MAX_LENGTH Then
                Me.ShowInformationBox(Me, "保存できません。↓入力されている文字数が多すぎます。")
                Me.TxtMemo.Select()
                Exit Sub
            End If
        End If

        ' The form is locked with a wait cursor until the end of the method. The failures handled
        ' below set blnUpdateSuccess instead of returning, so the form is unlocked again.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        '結果
        Dim blnUpdateSuccess As Boolean
        Dim strSql As String = String.Empty

        blnUpdateSuccess = True
        ' The outer loop repeats the whole update when SwitchAliveDatabase answers Yes. The inner
        ' While retries only the two OleDb native errors listed below.
        Do
            ' intAliveDatabaseIndex records which database was being used when an exception
            ' struck, and is reset to MinValue outside the loops. intRetryDatabase keeps that
            ' index for the switch prompt, where MinValue means no database to offer.
            Dim intAliveDatabaseIndex As Integer = Integer.MinValue
            Dim intRetryDatabase As Integer = Integer.MinValue

            'トランザクション＆コマンド
            Dim datTransaction() As DbTransaction = Nothing
            Dim datCommand() As DbCommand = Nothing
            Dim intRetry As Integer = 0
            While True

                Try

                    '更新
                    strSql = "UPDATE [選挙人台帳] SET [メモ]=" & GetSqlStringValue(strMemo)
                    strSql &= ",[UpdateTime]=" & AppGlobal.DB.GetServerNowSql()
                    strSql &= ",[UpdateUser]=" & GetSqlStringValue(AppGlobal.User.UserID)
                    ' The row's 個人番号, 名簿区分 and 執行日 together select the record, so exactly one row
                    ' is expected.
                    strSql &= " WHERE [個人番号]=" & GetLong(mVoter("個人番号")).ToString
                    strSql &= " AND [名簿区分]=" & GetSqlStringValue(GetString(mVoter("名簿区分")))
                    strSql &= " AND [執行日]=" & GetSqlDayValue(GetDate(mVoter("執行日")))
                    strSql &= ";"

                    'Ｔｒａｎｓａｃｔｉｏｎ開始
                    AppGlobal.DB.OpenConnection(False)
                    ' There is one transaction and one command per database index, and each
                    ' command is bound to the transaction with the same index before any SQL runs.
                    datTransaction = AppGlobal.DB.GetDataTransaction(Data.IsolationLevel.Serializable)
                    datCommand = AppGlobal.DB.GetDataCommand()
                    For i = 0 To datTransaction.Length - 1
                        datCommand(i).Transaction = datTransaction(i)
                    Next
                    Dim ix As Integer
                    intAliveDatabaseIndex = Integer.MinValue
                    For ix = 0 To datTransaction.Length - 1
                        intAliveDatabaseIndex = AppGlobal.DB.GetAliveIndex(ix)
                        Dim effect As Integer = AppGlobal.DB.ExecuteCommandSql(datCommand(ix), strSql)
                        ' Anything but exactly one affected row counts as failure, for example 0
                        ' when the record was deleted or its keys changed since the search. The
                        ' loop stops at that database, and later ones are not updated.
                        blnUpdateSuccess = (effect = 1)

                        If Not (blnUpdateSuccess) Then

                            Me.ShowErrorBox(AppGlobal.User, _
                                                            "対応する情報が変更されている可能性があります。" & _
                                                            "↓この画面を閉じた後、" & _
                                                            "↓検索をやりなおして状態を確認してください。", _
                                   Nothing, datCommand(ix))

                            Exit For

                        End If

                    Next
                    intAliveDatabaseIndex = Integer.MinValue


                Catch exOleDbException As OleDbException

                    ' Only the first OleDb error's native code chooses the branch.
                    Select Case exOleDbException.Errors(0).NativeError
                        Case -544083682, _
                            -67306500
                            ' These codes are retried up to three times, so there are at most four
                            ' attempts. The failed attempt's transactions are rolled back, and the
                            ' connection, commands and transactions are closed or disposed, so the
                            ' next pass starts fresh after a 500 ms pause.
                            If intRetry < 3 Then
                                intAliveDatabaseIndex = Integer.MinValue
                                If Not (datTransaction Is Nothing) Then
                                    For i5 As Integer = 0 To datTransaction.Length - 1
                                        intAliveDatabaseIndex = AppGlobal.DB.GetAliveIndex(i5)
                                        datTransaction(i5).Rollback()
                                    Next
                                End If
                                intAliveDatabaseIndex = Integer.MinValue
                                If AppGlobal.DB.IsOpened() Then
                                    AppGlobal.DB.CloseConnection(False)
                                End If

                                If Not (datCommand Is Nothing) Then
                                    For i5 As Integer = 0 To datCommand.Length - 1
                                        datCommand(i5).Dispose()
                                        datCommand(i5) = Nothing
                                    Next
                                    datCommand = Nothing
                                End If
                                If Not (datTransaction Is Nothing) Then
                                    For i5 As Integer = 0 To datTransaction.Length - 1
                                        datTransaction(i5).Dispose()
                                        datTransaction(i5) = Nothing
                                    Next
                                    datTransaction = Nothing
                                End If

                                Thread.Sleep(500)
                                intRetry += 1
                                Continue While
                            Else

                                ' After the last retry intRetryDatabase stays MinValue, so no
                                ' database switch is offered for this case.
                                Me.ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", exOleDbException.GetBaseException, strSql)
                                blnUpdateSuccess = False

                            End If
                        Case Else

                            Me.ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", exOleDbException.GetBaseException, strSql)
                            blnUpdateSuccess = False
                            ' This keeps the database that failed so the prompt after cleanup can
                            ' offer another.
                            intRetryDatabase = intAliveDatabaseIndex

                    End Select

                Catch exMessage As MessageDialogErrorException

                    Me.ShowErrorBox(AppGlobal.User, "情報の更新中にエラーが発生しました。", exMessage, strSql)
                    blnUpdateSuccess = False

                    ' The exception itself says which database failed.
                    intRetryDatabase = exMessage.DatabaseIndex

                Catch ex As Exception

                    Me.ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, strSql)
                    blnUpdateSuccess = False

                    intRetryDatabase = intAliveDatabaseIndex

                End Try
                ' Leaves the retry loop after success or after any error that is not retried.
                Exit While

            End While

            Try

                intAliveDatabaseIndex = Integer.MinValue
                ' All transactions commit together only when every database reported one row.
                ' Otherwise each is rolled back, including those already updated.
                If Not (datTransaction Is Nothing) Then
                    For i5 As Integer = 0 To datTransaction.Length - 1
                        intAliveDatabaseIndex = AppGlobal.DB.GetAliveIndex(i5)
                        If blnUpdateSuccess Then
                            datTransaction(i5).Commit()
                        Else
                            datTransaction(i5).Rollback()
                        End If
                    Next
                End If
                intAliveDatabaseIndex = Integer.MinValue

            Catch ex As Exception

                Me.ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
                blnUpdateSuccess = False

                intRetryDatabase = intAliveDatabaseIndex

            End Try

            ' Cleanup runs on every pass, before a possible repeat of the outer loop, so each
            ' attempt opens its own connection.
            If AppGlobal.DB.IsOpened() Then
                AppGlobal.DB.CloseConnection(False)
            End If
            If Not (datCommand Is Nothing) Then
                For i5 As Integer = 0 To datCommand.Length - 1
                    datCommand(i5).Dispose()
                    datCommand(i5) = Nothing
                Next
                datCommand = Nothing
            End If
            If Not (datTransaction Is Nothing) Then
                For i5 As Integer = 0 To datTransaction.Length - 1
                    datTransaction(i5).Dispose()
                    datTransaction(i5) = Nothing
                Next
                datTransaction = Nothing
            End If

            If Not (blnUpdateSuccess) Then
                '更新に失敗したとき、データベースの解放の確認する
                If intRetryDatabase <> Integer.MinValue Then
                    ' On Yes the flag is reset and the whole update repeats from building the SQL.
                    If SwitchAliveDatabase(intRetryDatabase) = System.Windows.Forms.DialogResult.Yes Then
                        blnUpdateSuccess = True  '再度挑戦
                        Continue Do
                    End If
                End If
            End If
            Exit Do

        Loop

        '更新後の最終更新確認の為に読みなおします
        If blnUpdateSuccess Then

            ' Rereads the stamp the server actually wrote, since UpdateTime came from a
            ' server-side SQL expression rather than a local value.
            strSql = "SELECT [UpdateTime],[UpdateUser] FROM [選挙人台帳]"
            strSql &= " WHERE [個人番号]=" & GetLong(mVoter("個人番号")).ToString
            strSql &= " AND [名簿区分]=" & GetSqlStringValue(GetString(mVoter("名簿区分")))
            strSql &= " AND [執行日]=" & GetSqlDayValue(GetDate(mVoter("執行日")))
            strSql &= ";"

            Do

                Dim datAccordingTable As DataTable = Nothing
                Dim intRetryDatabase As Integer = Integer.MinValue

                Try

                    datAccordingTable = AppGlobal.DB.GetDataTable(strSql)
                    ' Zero rows means the record disappeared after the commit. Exit Try skips the
                    ' copy, while Finally still disposes the table.
                    If (datAccordingTable.Rows.Count < 1) Then

                        Me.ShowErrorBox(AppGlobal.User, _
                                                                    "対応する情報が変更されている可能性があります。" & _
                                                                    "↓この画面を閉じた後、" & _
                                                                    "↓検索をやりなおして状態を確認してください。", Nothing, strSql)

                        blnUpdateSuccess = False

                        Exit Try

                    End If

                    mVoter("UpdateTime") = datAccordingTable.Rows(0).Item("UpdateTime")
                    mVoter("UpdateUser") = datAccordingTable.Rows(0).Item("UpdateUser")

                Catch ex As Exception

                    Me.ShowErrorBox(AppGlobal.User, "情報の確認中にエラーが発生しました。", ex, strSql)
                    blnUpdateSuccess = False

                    ' Only MessageDialogErrorException carries a database index; other errors end
                    ' without the switch prompt.
                    If TypeOf ex Is MessageDialogErrorException Then
                        intRetryDatabase = DirectCast(ex, MessageDialogErrorException).DatabaseIndex
                    End If

                Finally

                    If Not (datAccordingTable Is Nothing) Then
                        datAccordingTable.Dispose()
                        datAccordingTable = Nothing
                    End If

                End Try

                If Not (blnUpdateSuccess) Then
                    '更新に失敗したとき、データベースの解放の確認する
                    If intRetryDatabase <> Integer.MinValue Then
                        If SwitchAliveDatabase(intRetryDatabase) = System.Windows.Forms.DialogResult.Yes Then
                            blnUpdateSuccess = True  '再度挑戦
                            Continue Do
                        End If
                    End If
                End If
                Exit Do

            Loop

        End If

        If blnUpdateSuccess Then
            '結果に反映する
            Try

                ' The row receives the stored form, with "↓" markers or Nothing, which matches
                ' what Form_Load converts back.
                mVoter("メモ") = strMemo

            Catch ex As Exception

                Me.ShowErrorBox(AppGlobal.User, "情報の表示中にエラーが発生しました。", ex)
                blnUpdateSuccess = False

            End Try
        End If

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        ' Close happens only on success; on failure the dialog stays open with the typed text kept
        ' for another attempt.
        If blnUpdateSuccess Then
            Me.mSaveResult = System.Windows.Forms.DialogResult.Yes

            Me.Close()

        End If

    End Sub

End Class
