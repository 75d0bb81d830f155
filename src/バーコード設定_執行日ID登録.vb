' Maintains the rows of 執行日IDマスタ, each pairing a numeric ID with a date, by listing the stored
' dates in a combo box followed by an optional new-entry item. Picking an item fills IdTextbox and
' ExecutionDayOneTextbox; EditStartButton then copies the current ID and date into 執行日ＩＤ and 執行日付,
' and UpdateButton_Click and DeleteButton_Click compare the inputs with that copy to choose
' between insert, update or delete. Before writing, they run duplicate and reference checks
' through checkNowSaveData, then saveEditData executes the statement inside serializable
' transactions, and loadElectionData with showSelectData rebuilds the list. mIsEdit gates most
' handlers, and DeleteButton becomes usable only while Ctrl is held. Option Compare Text makes
' every = and <> between strings in this file a text comparison rather than a binary one.
Option Compare Text

Public Class バーコード設定_執行日ID登録
    Inherits マスタ登録_Basis

    ''' <summary>
    ''' Sets two limits: UpdateButton_Click accepts IDs from 0 to 99 inclusive, and the new-entry
    ''' item is offered only while getExecutionDay's count is below 99, so a count of 98 still
    ''' allows one more entry and a count of 99 does not.
    ''' </summary>
    Private Const COUNT_ELECTION_MAX As Integer = 99    '一年に行われる最大の選挙数

    ''' <summary>
    ''' Display text of the trailing combo item for a new row; handlers compare SelectCombobox.Text
    ''' with it to tell adding apart from editing.
    ''' </summary>
    Private Const ADD_ITEM_TEXT As String = "（新規登録）"
    ''' <summary>
    ''' Sentinel for "no existing row". It cannot collide with a valid ID in the range 0 to 99, and
    ''' getExecutionDay also returns it on failure, which makes the count negative so that adding is
    ''' disabled.
    ''' </summary>
    Private Const ADD_ITEM_ID As Integer = Integer.MinValue

    ''' <summary>
    ''' Table returned by getGeneralMastorData at load; FormClosing disposes it.
    ''' </summary>
    Private mMst執行 As DataTable
    ''' <summary>
    ''' Snapshot of the ID being edited, taken from IdTextbox. UpdateButton_Click and
    ''' DeleteButton_Click parse it, and an unparsable value such as the empty string set in New
    ''' means a new row.
    ''' </summary>
    Private 執行日ＩＤ As String
    ''' <summary>
    ''' Snapshot of the selected date, converted with Format.ToGG; showSelectData uses it to
    ''' reselect the same row after a reload.
    ''' </summary>
    Private 執行日付 As String

    ''' <summary>
    ''' Whether the new-entry item may be appended to the combo, recomputed from getExecutionDay at
    ''' load and on every reload.
    ''' </summary>
    Private mCanAdd As Boolean

    Private mEditData As ElectionData

    ''' <summary>
    ''' True from EditStartButton until a successful save or a cancel. While it is set, the combo
    ''' selection handler does nothing and closing the form asks for confirmation.
    ''' </summary>
    Private mIsEdit As Boolean
    ''' <summary>
    ''' Records that KeyDown enabled DeleteButton, so that KeyUp disables it only after it has
    ''' actually been enabled.
    ''' </summary>
    Private mCtrlDown As Boolean

    '' ''終了処理
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closing during an edit asks first, and declining cancels the close with all inputs left
        ' as they were.
        If mIsEdit Then
            If Not ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False) Then
                e.Cancel = True                              '終了をキャンセル
                Exit Sub
            End If
        End If

        '読み込み済みの台帳マスタとデータテーブルを開放
        If mMst執行 IsNot Nothing Then
            ' The table is released here because the form owns it.
            mMst執行.Dispose()
            mMst執行 = Nothing
        End If

        mEditData = Nothing
    End Sub
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        ' The delete state is reset before Close, since FormClosing may still cancel and leave the
        ' form open.
        DeleteButton.Enabled = False
        mCtrlDown = False
        Me.Close()
    End Sub
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyData carries modifier flags, so any key pressed with Ctrl held passes this mask test.
        ' This is the only place that enables DeleteButton.
        If (e.KeyData And Keys.Control) = Keys.Control Then
            DeleteButton.Enabled = True
            mCtrlDown = True
        End If
    End Sub
    Private Sub Form_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If mCtrlDown Then
            ' A key-up whose data lacks the Control flag makes the button unusable again.
            If (e.KeyData And Keys.Control) <> Keys.Control Then
                DeleteButton.Enabled = False
                mCtrlDown = False
            End If
        End If
    End Sub
    '' '' ''**************************************************************************
    '' '' ''フォームのロード処理
    '' '' ''**************************************************************************
    Private Sub バーコード設定_執行日ID登録_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' All edit state is reset here so that each load starts in browse mode.
        mCanAdd = True

        mIsEdit = False
        mCtrlDown = False

        mEditData = Nothing
        DeleteButton.Enabled = False
        Me.InitializeErrorBox(Me, AppGlobal.System)

        ' A connection failure is reported but loading continues, and the later queries then
        ' report their own errors.
        Try
            AppGlobal.DB.OpenConnection(False)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "執行日ＩＤの情報取得中にエラーが発生しました。", ex)
        End Try

        ' For example, a count of 5 gives mCanAdd True, while a failed query returns ADD_ITEM_ID,
        ' which gives False and also skips loading the list.
        Dim mCount As Integer = getExecutionDay()
        mCanAdd = (mCount >= 0) And (mCount < COUNT_ELECTION_MAX)

        ' The combo is filled only when the count query succeeded; otherwise it stays empty.
        If 0 <= (mCount) Then
            mMst執行 = getGeneralMastorData()
        End If

        clearControls()
    End Sub
    ''' <summary>
    ''' Sets browse mode: only the combo box and EditStartButton accept input until editing starts.
    ''' </summary>
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        SelectCombobox.Enabled = True
        EditStartButton.Enabled = True
        EditPanel.Enabled = False
        UpdateButton.Enabled = False
        EditCancelButton.Enabled = False
        DeleteButton.Enabled = False
        Me.UseWaitCursor = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Enabled = True

    End Sub
    Private Sub EditStartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditStartButton.Click

        DeleteButton.Enabled = False
        mCtrlDown = False

        ' Editing needs a selected item, whether an existing date or the new-entry item.
        If SelectCombobox.SelectedIndex < 0 Then
            ShowInformationBox(Me, "執行日を選択してください")
            SelectCombobox.Select()
            Return
        End If

        SelectCombobox.Enabled = False
        EditStartButton.Enabled = False

        ' For an existing date, the ID is reloaded first so that the snapshot taken below matches
        ' the database rather than any leftover text.
        If SelectCombobox.Text <> ADD_ITEM_TEXT Then
            getExecutionID(AppGlobal.Format.ToGG(SelectCombobox.Text))
        End If

        ' The snapshot is taken after the reload. UpdateButton_Click compares the edited inputs
        ' with it to detect changes and to build the WHERE clause of the update.
        mIsEdit = True
        執行日付 = AppGlobal.Format.ToGG(SelectCombobox.Text)
        執行日ＩＤ = IdTextbox.Text

        EditPanel.Enabled = True
        UpdateButton.Enabled = True
        EditCancelButton.Enabled = True
        IdTextbox.Select()
    End Sub
    Private Function getGeneralMastorData() As DataTable

        ' The combo is cleared before the availability checks, so an unavailable database leaves
        ' it empty and returns Nothing.
        SelectCombobox.Items.Clear()

        If AppGlobal.DB Is Nothing Then Return Nothing
        If Not AppGlobal.DB.IsCreated Then Return Nothing

        Dim tSQL As String = "SELECT * FROM 執行日IDマスタ ORDER BY DataD"
        Dim tTable As DataTable = Nothing

        Try
            tTable = AppGlobal.DB.GetDataTable(tSQL)

            ' Rows are added in DataD order, so combo index i matches row i and the new-entry
            ' item, when present, sits at index Rows.Count, which showSelectData relies on.
            For i As Integer = 0 To tTable.Rows.Count - 1
                Dim iID As String
                Dim iDay As String
                iID = GetString(tTable.Rows(i)("CodeI"))
                執行日ＩＤ = iID

                iDay = GetString(tTable.Rows(i)("DataD"))
                SelectCombobox.Items.Add(AppGlobal.Format.ToJP(iDay))

            Next


            If mCanAdd Then
                SelectCombobox.Items.Add(New CodeItemInteger(ADD_ITEM_TEXT, ADD_ITEM_ID))
            End If
        Catch ex As Exception
            ' On failure the table is disposed and the combo emptied, so the caller receives
            ' Nothing and no stale items remain.
            ShowErrorBox(AppGlobal.User, "執行日ＩＤの情報取得中にエラーが発生しました。", ex, tSQL)
            If tTable IsNot Nothing Then
                tTable.Dispose()
                tTable = Nothing
            End If
            SelectCombobox.Items.Clear()
        End Try
        ' The form starts with nothing selected, and the user must pick an item.
        SelectCombobox.SelectedIndex = -1

        Return (tTable)
    End Function
    Private Function getExecutionDay() As Integer

        ' Returns the number of 汎用マスタ rows with ID 'EXD00': 0 when the result has no rows,
        ' ADD_ITEM_ID when the query fails. The table is always disposed in Finally.
        Dim tCount As Integer = 0
        Dim tSQL As String = "SELECT COUNT(*)AS[件数] FROM [汎用マスタ] WHERE ID = 'EXD00'"
        Dim tTable As DataTable = Nothing
        Try
            Try
                tTable = AppGlobal.DB.GetDataTable(tSQL)
                If 0 < tTable.Rows.Count Then
                    tCount = GetInteger(tTable.Rows(0)("件数"))

                End If
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "執行日件数の取得中にエラーが発生しました。", ex, tSQL)
                tCount = ADD_ITEM_ID
            End Try
        Finally
            If tTable IsNot Nothing Then
                tTable.Dispose()
                tTable = Nothing
            End If
        End Try

        Return (tCount)
    End Function
    Private Sub clearControls()
        ' Each control is tried first as a ControlBasisTextbox and then as a ControlBasisCombobox;
        ' a failed DirectCast throws, is caught, and the control is left unchanged.
        For i As Integer = 0 To EditPanel.Controls.Count - 1
            Try
                DirectCast(EditPanel.Controls.Item(i), ControlBasisTextbox).Text = String.Empty
            Catch ex1 As Exception
                Try
                    DirectCast(EditPanel.Controls.Item(i), ControlBasisCombobox).SelectedIndex = -1
                Catch ex2 As Exception
                End Try
            End Try
        Next
    End Sub
    '選択ボックスの選択アイテムが変更された時の処理
    Private Sub SelectCombobox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectCombobox.SelectedIndexChanged

        ' Ignored while editing, so reloading the list during an edit does not overwrite what the
        ' user typed.
        If Not mIsEdit Then
            ' A change to no selection only prompts the user and puts focus back on the combo.
            If SelectCombobox.SelectedIndex < 0 Then
                ShowInformationBox(Me, "執行日を選択してください")
                SelectCombobox.Select()
                Return
            End If
            ' For an existing date, the snapshot fields are updated and the date is shown in its
            ' Format.ToJP form.
            If SelectCombobox.Text <> ADD_ITEM_TEXT Then
                執行日付 = AppGlobal.Format.ToGG(SelectCombobox.Text)
                執行日ＩＤ = IdTextbox.Text
                ExecutionDayOneTextbox.Text = AppGlobal.Format.ToJP(SelectCombobox.Text)
            End If

            ' An existing date loads its ID, while the new-entry item clears both inputs for fresh
            ' entry.
            If SelectCombobox.Text <> ADD_ITEM_TEXT Then
                getExecutionID(AppGlobal.Format.ToGG(SelectCombobox.Text))
            Else
                IdTextbox.Clear()
                ExecutionDayOneTextbox.Clear()
            End If


            IdTextbox.Select()
        End If
    End Sub
    Private Function getExecutionID(ByRef xExecutionDay As String) As DataTable

        ' IdTextbox is cleared first, so any early return or failure leaves it empty.
        IdTextbox.Clear()
        If AppGlobal.DB Is Nothing Then Return Nothing
        If Not AppGlobal.DB.IsCreated Then Return Nothing

        Dim tSQL As String
        ' The new-entry text and the empty string skip the query and return Nothing.
        If xExecutionDay <> ADD_ITEM_TEXT AndAlso xExecutionDay <> "" Then
            tSQL = "SELECT CodeI FROM 汎用マスタ WHERE DataD = " + GetSqlDayValue(AppGlobal.Format.ParseDate(xExecutionDay))
        Else
            Return Nothing
        End If

        Dim tTable As DataTable = Nothing
        Try
            tTable = AppGlobal.DB.GetDataTable(tSQL)

            ' When several 汎用マスタ rows share the date, the CodeI of the last row ends up in
            ' IdTextbox. The returned table is not disposed here.
            For i As Integer = 0 To tTable.Rows.Count - 1
                Dim iID As String
                iID = GetString(tTable.Rows(i)("CodeI"))
                IdTextbox.Text = iID
            Next
        Catch ex As Exception

            ShowErrorBox(AppGlobal.User, "執行日ＩＤの情報取得中にエラーが発生しました。", ex, tSQL)
            If tTable IsNot Nothing Then
                tTable.Dispose()
                tTable = Nothing
            End If
            IdTextbox.Clear()

        End Try

        Return (tTable)

    End Function
    '' ''************************************************************************************************
    '' '' ''画面の入力データをチェックし、正常な場合にはElectionDataオブジェクトを返す
    '' '' ''************************************************************************************************
    Private Function getInputData() As ElectionData

        ' Returns an ElectionData whose ExecuteDay is parsed from the date box, or Nothing after
        ' prompting when the box is blank or holds an unparsable date.
        Dim mData As New ElectionData

        Dim tCheck As Boolean = True
        Dim tDayText As String = ExecutionDayOneTextbox.Text.Trim
        If tDayText.Length < 1 Then
            ShowInformationBox(Me, "執行日を入力してください。")
            ExecutionDayOneTextbox.Select()
            tCheck = False
        ElseIf Not (AppGlobal.Format.TryParseDate(tDayText, mData.ExecuteDay)) Then
            ShowInformationBox(Me, "執行日に日付として使用できない値が入力されています。")
            ExecutionDayOneTextbox.Select()
            tCheck = False

        End If


        If Not tCheck Then mData = Nothing
        Return (mData)
    End Function
    '' ''**************************************************************************
    '' '' ''執行日ID更新処理の実行 まず更新をチェックマークにて追加と更新の判定をして日付テキストを挿入。
    '' '' ''**************************************************************************

    Private Sub UpdateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateButton.Click


        DeleteButton.Enabled = False
        mCtrlDown = False

        Dim wSqlStr As String = String.Empty
        Dim tCheck As Boolean = True

        Dim tSendDayText As String = String.Empty
        Dim tSendDay As Boolean = True

        ' Does nothing outside edit mode.
        If Not mIsEdit Then
            Return
        End If

        ' ID check: "12" passes, "abc" fails parsing, and "100" or "-1" fail the range test below.
        Dim tID As String = IdTextbox.Text.Trim

        If tID.Length < 1 Then
            ShowInformationBox(Me, "執行日ＩＤを入力してください。")
            IdTextbox.Select()
            Return
        End If

        Dim tIntID As Integer = 0
        If Not (AppGlobal.Format.TryParseInteger(tID, tIntID)) Then
            ShowInformationBox(Me, "執行日ＩＤに数値として使用できない値が入力されています。")
            IdTextbox.Select()
            Return
        End If

        If (tIntID < 0) Or (tIntID > COUNT_ELECTION_MAX) Then
            ShowInformationBox(Me, "執行日ＩＤは0から99の間で設定して下さい。")
            IdTextbox.Select()
            Return
        End If

        Dim tDayText As String = ExecutionDayOneTextbox.Text.Trim
        Dim tDayDate As System.DateTime = DateTime.MinValue
        Dim tDayInputed As Boolean = False

        ' An empty date and an unparsable date each stop here with a prompt.
        If tDayText.Length > 0 Then
            If Not (AppGlobal.Format.TryParseDate(tDayText, tDayDate)) Then
                ShowInformationBox(Me, "執行日に日付として使用できない値が入力されています。")
                ExecutionDayOneTextbox.Select()
                tCheck = False
                Return

            End If
        Else
            ShowInformationBox(Me, "執行日を入力してください。")
            ExecutionDayOneTextbox.Select()
            tCheck = False
            Return

        End If

        If Not tDayInputed Then
            tDayInputed = (tDayDate <> DateTime.MinValue)
        End If

        Dim iExeID As Integer = ADD_ITEM_ID
        Dim iExeDay As DateTime = DateTime.MinValue

        ' If either snapshot fails to parse, as with the new-entry item whose snapshot ID is
        ' empty, the row is treated as new.
        If (Not AppGlobal.Format.TryParseInteger(執行日ＩＤ, iExeID) Or Not AppGlobal.Format.TryParseDate(執行日付, iExeDay)) Then
            iExeID = ADD_ITEM_ID
        End If

        Dim wIsAdd As Boolean = (iExeID = ADD_ITEM_ID)

        ' An existing row whose ID and date both match the snapshot means there is nothing to
        ' save.
        If (Not wIsAdd) AndAlso (tIntID = iExeID) And (tDayDate = iExeDay) Then
            ShowInformationBox(Me, "値が変更されていません。")
            Return
        End If
        ' The duplicate query tests only the fields that changed. For example, editing ID 3 to 5
        ' on the same date tests only CodeI=5, and any row found means ID 5 is taken. A new row,
        ' or a change to both fields, tests either field.
        If wIsAdd Then
            tSendDayText = "入力されたデータが既存データと重複しています"
            wSqlStr = "SELECT TOP 1 * FROM [執行日IDマスタ] WHERE [CodeI]=" & tIntID.ToString & " OR [DataD]=" & GetSqlDayValue(tDayDate) & ";"

        ElseIf tIntID = iExeID Then
            tSendDayText = "執行日付が既存データと重複しています"
            wSqlStr = "SELECT TOP 1 * FROM [執行日IDマスタ] WHERE [DataD]=" & GetSqlDayValue(tDayDate) & ";"
        ElseIf tDayDate = iExeDay Then
            tSendDayText = "執行日ＩＤが既存データと重複しています"
            wSqlStr = "SELECT TOP 1 * FROM [執行日IDマスタ] WHERE [CodeI]=" & tIntID.ToString & ";"
        Else
            tSendDayText = "入力されたデータが既存データと重複しています"
            wSqlStr = "SELECT TOP 1 * FROM [執行日IDマスタ] WHERE [CodeI]=" & tIntID.ToString & " OR [DataD]=" & GetSqlDayValue(tDayDate) & ";"
        End If

        ' False means either a matching row or a failed query; sqlMessage reports it and rebuilds
        ' the list while edit mode stays on.
        tCheck = checkNowSaveData(wSqlStr)
        If tCheck = False Then
            sqlMessage(tCheck, tSendDayText)
            Return
        End If

        ' For an existing row, any 投票情報 row on the original date blocks the change outright.
        If wIsAdd = False Then
            wSqlStr = "SELECT TOP 1 * FROM 投票情報 WHERE 執行日 = " & GetSqlDayValue(iExeDay) & ";"
            tCheck = checkNowSaveData(wSqlStr)
            If tCheck = False Then
                sqlMessage(tCheck, "投票情報に元々の執行日を持つ情報が存在しています。")
                Return
            End If
        End If

        If tCheck = False Then Return


        ' Only a change of date checks 選挙人台帳; rows on the old date need the user's confirmation
        ' instead of blocking.
        If Not wIsAdd And (Not (iExeDay = tDayDate)) Then

            wSqlStr = "SELECT TOP 1 * FROM 選挙人台帳 WHERE 執行日 = " & GetSqlDayValue(iExeDay) & ";"
            tCheck = checkNowSaveData(wSqlStr)

            If Not tCheck Then
                If Not ShowQuestionBox(Me, "選挙人台帳に元々の執行日を持つ情報が存在しています。変更してもよろしいですか？", False) Then
                    Return
                Else
                    tCheck = True
                End If
            End If
        End If

        ' The form is disabled during the write so that no other handler can run until
        ' saveEditData returns.
        Me.Enabled = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.UseWaitCursor = True
        ' bolSave True selects insert or update inside saveEditData, depending on whether iExeID
        ' is ADD_ITEM_ID.
        tCheck = saveEditData(tIntID, tDayDate, iExeID, iExeDay, True)
        If tCheck Then
            ShowInformationBox(Me, "執行日情報を修正しました。")
            ' On success the form returns to browse mode and the list is rebuilt.
            loadElectionData(tIntID)
        End If
        Me.UseWaitCursor = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Enabled = True

    End Sub
    Private Function checkNowSaveData(ByRef wSqlStr As String) As Boolean
        Dim tResult As Integer

        Dim tCheck As Boolean = True
        tResult = 0
        Dim tTable As DataTable = Nothing
        Try
            ' Callers use TOP 1 queries, so exactly one row means a match and returns False. No
            ' rows returns True, and a failed query also returns False.
            tTable = AppGlobal.DB.GetDataTable(wSqlStr)

            If tTable.Rows.Count = 1 Then
                tCheck = False
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "情報の確認中にエラーが発生しました。", ex, wSqlStr)
            tCheck = False
        End Try

        Return (tCheck)
    End Function
    '' ''**************************************************************************
    '' ''更新処理の実行
    '' ''**************************************************************************
    Private Function updateData(ByRef eID As String, ByRef eDay As String, ByRef f_Check As Boolean) As Integer

        ' Reads the rows matching either eID or eDay, keeping the values of the last one. With
        ' f_Check True it builds an insert, or an update keyed by date, by IdTextbox or by the
        ' snapshot ID, depending on which values differ; it then moves the snapshot to the new
        ' values. With f_Check False it deletes by the combo's date. Execution follows the same
        ' transaction pattern as saveEditData.
        Dim tCheck As Boolean = True
        Dim tResult As Integer

        Dim tID As Integer = ADD_ITEM_ID
        Dim tSql As String = "SELECT * FROM 執行日IDマスタ WHERE CodeI = '" & eID & "' OR DataD = '" & eDay & "'"
        Dim tTable As DataTable = Nothing
        Dim tResultTable As DataTable = Nothing

        Dim tResultID As String = String.Empty
        Dim tResultSelectDay As String = String.Empty

        Try
            tResultTable = AppGlobal.DB.GetDataTable(tSql)

            For i As Integer = 0 To tResultTable.Rows.Count - 1
                Dim iID As String
                iID = GetString(tResultTable.Rows(i)("CodeI"))
                tResultID = iID

                Dim iDay As String
                iDay = GetString(tResultTable.Rows(i)("DataD"))
                tResultSelectDay = iDay

            Next

        Catch ex As Exception

            ShowErrorBox(AppGlobal.User, "執行日ＩＤの情報取得中にエラーが発生しました。", ex, tSql)
            If tResultTable IsNot Nothing Then
                tResultTable.Dispose()
                tResultTable = Nothing
            End If
            IdTextbox.Clear()


        End Try

        ' Comparisons here are between strings, since eID, eDay and the stored values are all
        ' text.
        If f_Check Then
            '新規登録の場合
            If 執行日付 = ADD_ITEM_TEXT Then
                tSql = "INSERT INTO 執行日IDマスタ " + _
                    "(ID,CodeI,DataD,UpdateTime,UpdateUser) " + _
                    "VALUES ('EXD00', '" + eID + "' ,'" + eDay + "','" + _
                     AppGlobal.Format.ToGG(Now) + "', " + _
                     GetSqlStringValue(AppGlobal.User.UserID) + ")"

            ElseIf eID <> tResultID And eDay = tResultSelectDay Then
                tSql = "UPDATE 執行日IDマスタ SET CodeI = '" + eID + "',UpdateTime= '" + AppGlobal.Format.ToGG(Now) + "' ,UpdateUser =  " + GetSqlStringValue(AppGlobal.User.UserID) + " WHERE DataD = '" + eDay + "'"
            ElseIf eID = tResultID And eDay <> tResultSelectDay Then
                tSql = "UPDATE 執行日IDマスタ SET DataD = '" + eDay + "',UpdateTime= '" + AppGlobal.Format.ToGG(Now) + "' ,UpdateUser = " + GetSqlStringValue(AppGlobal.User.UserID) + " WHERE CodeI = '" + IdTextbox.Text + "'"
            Else
                tSql = _
                "UPDATE 執行日IDマスタ " + _
                "SET CodeI = '" + eID + "',DataD = '" + eDay + "',UpdateTime= '" + AppGlobal.Format.ToGG(Now) + "',  UpdateUser = " + GetSqlStringValue(AppGlobal.User.UserID) + " where CodeI = '" + 執行日ＩＤ + "'"

            End If
            執行日ＩＤ = eID
            執行日付 = eDay
        ElseIf Not f_Check Then

            tSql = "DELETE FROM 執行日IDマスタ WHERE DataD = '" + AppGlobal.Format.ToGG(SelectCombobox.Text) + "'"

        End If

        Dim tTrans() As System.Data.Common.DbTransaction = Nothing

        Dim tCom() As System.Data.Common.DbCommand = Nothing

        Try
            AppGlobal.DB.OpenConnection(False)
            tTrans = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Serializable)
            tCom = AppGlobal.DB.GetDataCommand()
            ' Each command is paired with the transaction at the same index before any execution.
            For i As Integer = 0 To tTrans.Length - 1
                tCom(i).Transaction = tTrans(i)
            Next

            For i As Integer = 0 To tTrans.Length - 1

                tResult = AppGlobal.DB.ExecuteCommandSql(tCom(i), tSql)
                ' Success requires exactly one affected row per command, and the first failure
                ' stops the loop.
                tCheck = (tResult = 1)

                If Not tCheck Then
                    Dim tMessage As String
                    If tResultID IsNot Nothing And tResultSelectDay Is Nothing And tResult < 1 Then
                        tMessage = "該当する執行日情報が変更されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                    Else
                        tMessage = "執行日情報を更新できませんでした。"
                    End If
                    ShowErrorBox(AppGlobal.User, tMessage, Nothing, tCom(i))
                    Exit For

                End If

            Next
        Catch ex As MessageDialogErrorException
            ShowErrorBox(AppGlobal.User, "執行日情報の更新中にエラーが発生しました。", ex, tSql)
            tCheck = False
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, tSql)
            tCheck = False
        End Try


        Try
            If tTrans IsNot Nothing Then
                For i As Integer = 0 To tTrans.Length - 1
                    ' Every transaction commits only if all commands succeeded; otherwise all roll
                    ' back.
                    If tCheck Then
                        tTrans(i).Commit()
                    Else
                        tTrans(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
            tCheck = False
        End Try

        If AppGlobal.DB.IsOpened Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If tCom IsNot Nothing Then
            For i As Integer = 0 To tCom.Length - 1
                tCom(i).Dispose()
                tCom(i) = Nothing
            Next
            tCom = Nothing
        End If
        If tTrans IsNot Nothing Then
            For i As Integer = 0 To tTrans.Length - 1
                tTrans(i).Dispose()
                tTrans(i) = Nothing
            Next
            tTrans = Nothing
        End If

        If tTable IsNot Nothing Then
            tTable.Dispose()
            tTable = Nothing
        End If

        If tCheck Then
            Return (tID)
        Else
            Return (ADD_ITEM_ID)
        End If

    End Function
    '' '' ''更新用の画面表示をロードする
    '' '' ''************************************************************************************************
    Private Sub loadElectionData(ByRef intID As Integer)

        Dim tResult As Boolean

        ' Returns the form to browse mode after a successful save or delete.
        tResult = True

        ' mIsEdit is cleared before showSelectData, so the reload refreshes 執行日ＩＤ from the rows
        ' and selection changes are handled normally again.
        mIsEdit = False
        mCtrlDown = False

        mEditData = Nothing

        showSelectData()

        DeleteButton.Enabled = False
        SelectCombobox.Enabled = True
        EditStartButton.Enabled = True
        EditPanel.Enabled = False
        UpdateButton.Enabled = False
        EditCancelButton.Enabled = False


    End Sub
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditCancelButton.Click

        ' Reloads the ID for the snapshot date first, restoring IdTextbox to its stored value
        ' before edit mode ends.
        getExecutionID(執行日付)
        DeleteButton.Enabled = False
        mCtrlDown = False
        EditPanel.Enabled = False
        UpdateButton.Enabled = False
        EditCancelButton.Enabled = False

        ' Outside edit mode only the buttons are reset.
        If Not mIsEdit Then
            Return
        End If
        ' The new-entry item gets an empty date box, while an existing date gets the snapshot date
        ' back in Format.ToJP form.
        If SelectCombobox.Text = ADD_ITEM_TEXT Then
            ExecutionDayOneTextbox.Text = ""

        ElseIf (SelectCombobox.Text <> ADD_ITEM_TEXT) Then
            ExecutionDayOneTextbox.Text = AppGlobal.Format.ToJP(執行日付)
        End If
        SelectCombobox.Enabled = True
        EditStartButton.Enabled = True
        mIsEdit = False
        mEditData = Nothing
        EditStartButton.Select()

    End Sub
    Private Sub showSelectData()

        DeleteButton.Enabled = False
        mCtrlDown = False
        EditPanel.Enabled = False
        UpdateButton.Enabled = False
        EditCancelButton.Enabled = False

        ' Adding is re-evaluated on every reload, so a save or delete that changes the count also
        ' changes whether the new-entry item appears.
        Dim mCount As Integer = getExecutionDay()
        mCanAdd = (mCount >= 0) And (mCount < COUNT_ELECTION_MAX)

        SelectCombobox.Items.Clear()
        Dim wSqlStr As String = "SELECT * FROM 執行日IDマスタ ORDER BY DataD"
        Dim tTable As DataTable = Nothing
        Try
            tTable = AppGlobal.DB.GetDataTable(wSqlStr)

            For i As Integer = 0 To tTable.Rows.Count - 1
                Dim iID As String
                Dim iDay As String
                iID = GetString(tTable.Rows(i)("CodeI"))
                ' Outside edit mode the snapshot ID follows each row and ends as the last row's
                ' CodeI, while edit mode keeps the user's snapshot.
                If Not mIsEdit Then 執行日ＩＤ = iID
                iDay = GetString(tTable.Rows(i)("DataD"))
                SelectCombobox.Items.Add(AppGlobal.Format.ToJP(iDay))

                ' Reselects the row whose date equals the snapshot; while editing, the selection
                ' handler ignores this change.
                If AppGlobal.Format.ToGG(iDay) = 執行日付 Then
                    SelectCombobox.SelectedIndex = i
                End If

            Next

            If mCanAdd Then
                SelectCombobox.Items.Add(New CodeItemInteger(ADD_ITEM_TEXT, ADD_ITEM_ID))
            End If

            ' Restores the inputs after the reload. When 執行日付 holds the new-entry text, index
            ' Rows.Count selects the appended new-entry item. When the combo shows no text, both
            ' inputs are cleared and focus returns to the combo.
            If IdTextbox.Text = 執行日ＩＤ And ExecutionDayOneTextbox.Text = AppGlobal.Format.ToJP(執行日付) Then
                SelectCombobox.Text = IdTextbox.Text
                IdTextbox.Text = 執行日ＩＤ
                Exit Sub
            ElseIf 執行日付 = ADD_ITEM_TEXT Then
                SelectCombobox.SelectedIndex = tTable.Rows.Count
                IdTextbox.Text = IdTextbox.Text
                ExecutionDayOneTextbox.Text = ExecutionDayOneTextbox.Text
            ElseIf ExecutionDayOneTextbox.Text = AppGlobal.Format.ToJP(執行日付) Then
                SelectCombobox.Text = IdTextbox.Text
                IdTextbox.Text = IdTextbox.Text
            ElseIf SelectCombobox.Text = "" Then
                SelectCombobox.SelectedIndex = -1
                IdTextbox.Clear()
                ExecutionDayOneTextbox.Clear()
                SelectCombobox.Select()
            ElseIf IdTextbox.Text <> 執行日ＩＤ And ExecutionDayOneTextbox.Text = 執行日付 Then
                SelectCombobox.SelectedIndex = SelectCombobox.SelectedIndex
                IdTextbox.Text = IdTextbox.Text
                ExecutionDayOneTextbox.Text = ExecutionDayOneTextbox.Text
            ElseIf IdTextbox.Text <> 執行日ＩＤ And ExecutionDayOneTextbox.Text <> 執行日付 Then
                SelectCombobox.SelectedIndex = SelectCombobox.SelectedIndex
                IdTextbox.Text = IdTextbox.Text
                ExecutionDayOneTextbox.Text = ExecutionDayOneTextbox.Text
            Else
                SelectCombobox.SelectedIndex = SelectCombobox.SelectedIndex
                IdTextbox.Text = IdTextbox.Text

            End If

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "執行日ＩＤの情報取得中にエラーが発生しました。", ex, wSqlStr)
            If tTable IsNot Nothing Then
                tTable.Dispose()
                tTable = Nothing
            End If
            SelectCombobox.Items.Clear()
            ' On failure, control jumps to label 0 to reload the ID for the snapshot date into
            ' IdTextbox.
            GoTo 0
        End Try

        ' The normal path ends here and skips the error branch.
        Exit Sub
0:
        getExecutionID(執行日付)
        Exit Sub
    End Sub
    '' ''**************************************************************************
    '' ''執行日IDを削除する前に、投票情報と選挙人台帳を確認する
    '' ''**************************************************************************
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click

        Dim tChecked As Boolean
        Dim tCheckMessage As Boolean = False
        DeleteButton.Enabled = False
        mCtrlDown = False

        Dim iExeID As Integer = ADD_ITEM_ID
        Dim iExeDay As DateTime = DateTime.MinValue

        ' In edit mode the snapshot identifies the row. Otherwise the current combo date and
        ' IdTextbox are used.
        Dim tExeID As String = 執行日ＩＤ
        Dim tExeDay As String = 執行日付
        If Not mIsEdit Then
            tExeDay = AppGlobal.Format.ToGG(SelectCombobox.Text)
            tExeID = IdTextbox.Text
        End If

        ' Both values must parse, so the new-entry item, an empty selection or an empty ID ends
        ' with a prompt.
        If (Not AppGlobal.Format.TryParseInteger(tExeID, iExeID) Or Not AppGlobal.Format.TryParseDate(tExeDay, iExeDay)) Then
            ShowInformationBox(Me, "削除する執行日を選択してください。")
            SelectCombobox.Select()
            Return
        End If

        ' Any 投票情報 row on this date blocks the delete.
        Dim wSqlStr As String = "SELECT TOP 1 * FROM 投票情報 WHERE 執行日 = " & GetSqlDayValue(iExeDay) & ";"

        tChecked = checkNowSaveData(wSqlStr)

        If tChecked = False Then
            sqlMessage(tChecked, "投票情報に元々の執行日を持つ情報が存在しています。")
            Return
        End If

        wSqlStr = "SELECT TOP 1 * FROM 選挙人台帳 WHERE 執行日 = " & GetSqlDayValue(iExeDay) & ";"

        ' 選挙人台帳 rows on this date only ask for confirmation; declining puts the snapshot date back
        ' into the date box.
        tChecked = checkNowSaveData(wSqlStr)

        If tChecked = False Then
            Dim tQuestionCheck As Boolean = ShowQuestionBox(Me, "選挙人台帳に元々の執行日を持つ情報が存在しています。変更してもよろしいですか？", False)

            If tQuestionCheck = True Then
                tChecked = True
            ElseIf tQuestionCheck = False Then

                ExecutionDayOneTextbox.Text = 執行日付
                Return

            End If


        End If

        Me.Enabled = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.UseWaitCursor = True
        ' bolSave False builds a DELETE keyed by both the ID and the date of the existing row.
        tChecked = saveEditData(ADD_ITEM_ID, DateTime.MinValue, iExeID, iExeDay, False)
        If tChecked Then
            ShowInformationBox(Me, "執行日情報を修正しました。")
            loadElectionData(ADD_ITEM_ID)
        End If
        Me.UseWaitCursor = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Enabled = True

        ' The inputs are cleared whatever the outcome.
        IdTextbox.Clear()
        ExecutionDayOneTextbox.Clear()
        SelectCombobox.Select()

    End Sub
    '' '' ''**************************************************************************
    '' '' ''メッセージボックスが開かれた後の処理
    '' '' ''**************************************************************************
    Private Sub sqlMessage(ByRef wResult As Boolean, ByRef reMessage As String)
        ' Only a failed check (False) is reported; True does nothing.
        If wResult = False Then
            ShowInformationBox(Me, reMessage)
            ' showSelectData disables the edit controls, so while editing they are re-enabled
            ' after it. Edit mode stays on so the user can correct the input.
            showSelectData()
            If mIsEdit Then
                EditPanel.Enabled = True
                UpdateButton.Enabled = True
                EditCancelButton.Enabled = True
            End If
            DeleteButton.Enabled = False

        End If
    End Sub
    '' ''**************************************************************************
    '' ''データ更新処理共通部
    '' ''**************************************************************************
    Private Function saveEditData(ByRef intIputID As Integer, ByRef datInputDay As Date, ByRef intExcID As Integer, ByRef datExcDay As Date, ByRef bolSave As Boolean) As Boolean

        ' Guards: a delete needs both the existing ID and date; a save needs both input values; an
        ' update needs the existing date whenever an existing ID is given.
        If ((Not bolSave) And ((intExcID = ADD_ITEM_ID) Or (datExcDay = DateTime.MinValue))) Then Return False
        If ((bolSave) And ((intIputID = ADD_ITEM_ID) Or (datInputDay = DateTime.MinValue))) Then Return False
        If ((bolSave) And (intExcID <> ADD_ITEM_ID) And (datExcDay = DateTime.MinValue)) Then Return False
        ' True when a stored row is targeted, which covers both update and delete; False means
        ' insert.
        Dim tAdd As Boolean = intExcID <> ADD_ITEM_ID
        ' The ID is written as a number, for example 5 produces CodeI=5.
        Dim tPwd As String = intIputID.ToString()
        Dim tDay As String = GetSqlDayValue(datInputDay)

        Dim tResult As Boolean = True
        Dim tCount As Integer

        Dim tSqlStr As String

        ' The update time comes from the server's own time expression rather than the client
        ' clock.
        Dim tTime As String = AppGlobal.DB.GetServerNowSql
        Dim tUser As String = GetSqlStringValue(AppGlobal.User.UserID)
        If Not bolSave Then
            tSqlStr = "DELETE FROM [執行日IDマスタ] "
        ElseIf Not tAdd Then
            tSqlStr = "INSERT INTO [執行日IDマスタ]([ID],[CodeI],[DataD],[UpdateTime],[UpdateUser])VALUES('EXD00'"
            tSqlStr &= "," & tPwd & "," & tDay
            tSqlStr &= "," & tTime & "," & tUser & ");"
        Else
            tSqlStr = "UPDATE [執行日IDマスタ] SET "
            tSqlStr &= "[CodeI]=" & tPwd
            tSqlStr &= ",[DataD]=" & tDay
            tSqlStr &= ",[UpdateTime]=" & tTime
            tSqlStr &= ",[UpdateUser]=" & tUser
        End If
        ' Matching both old values means a row changed since the snapshot matches nothing. For
        ' example, updating ID 3 to 5 gives SET [CodeI]=5 ... WHERE [CodeI]=3 AND [DataD]=old
        ' date, and 0 affected rows triggers the "may have changed" message.
        If tAdd Then
            tSqlStr &= " WHERE [CodeI]=" & intExcID.ToString
            tSqlStr &= " AND [DataD]=" & GetSqlDayValue(datExcDay) & ";"

        End If

        Dim tTrans() As System.Data.Common.DbTransaction = Nothing

        Dim tCom() As System.Data.Common.DbCommand = Nothing


        Try
            AppGlobal.DB.OpenConnection(False)
            ' Serializable isolation keeps other writers from changing the matched row before
            ' commit.
            tTrans = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Serializable)
            tCom = AppGlobal.DB.GetDataCommand()
            For i As Integer = 0 To tTrans.Length - 1
                tCom(i).Transaction = tTrans(i)
            Next

            For i As Integer = 0 To tTrans.Length - 1

                tCount = AppGlobal.DB.ExecuteCommandSql(tCom(i), tSqlStr)
                ' Exactly one affected row counts as success; 0 or more than 1 fails and causes a
                ' rollback.
                tResult = (tCount = 1)

                If Not tResult Then
                    If tAdd And (tCount < 1) Then
                        ShowErrorBox(AppGlobal.User, "該当する執行日IDが変更されている可能性があります。↓この画面を一旦閉じて状態を確認してください。", Nothing, tCom(i))
                    Else
                        ShowErrorBox(AppGlobal.User, "執行日IDを更新できませんでした。↓データベースを確認してください。", Nothing, tCom(i))
                    End If
                    Exit For

                End If

            Next
        Catch ex As MessageDialogErrorException
            ShowErrorBox(AppGlobal.User, "執行日IDの更新中にエラーが発生しました。", ex, tSqlStr)
            tResult = False
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, tSqlStr)
            tResult = False
        End Try


        ' A failed commit or rollback also returns False.
        Try
            If tTrans IsNot Nothing Then
                For i As Integer = 0 To tTrans.Length - 1
                    If tResult Then
                        tTrans(i).Commit()
                    Else
                        tTrans(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
            tResult = False
        End Try

        ' The connection is closed before commands and transactions are disposed.
        If AppGlobal.DB.IsOpened Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If tCom IsNot Nothing Then
            For i As Integer = 0 To tCom.Length - 1
                tCom(i).Dispose()
                tCom(i) = Nothing
            Next
            tCom = Nothing
        End If
        If tTrans IsNot Nothing Then
            For i As Integer = 0 To tTrans.Length - 1
                tTrans(i).Dispose()
                tTrans(i) = Nothing
            Next
            tTrans = Nothing
        End If

        Return (tResult)
    End Function

    Public Sub New()

        ' The snapshots start as empty strings, so string comparisons in the handlers work before
        ' any selection, and an unparsable snapshot means a new row.
        mMst執行 = Nothing

        執行日ＩＤ = ""
        執行日付 = ""
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub
End Class
