' Edits one account group's name and level, either creating a new group or changing an existing
' one. The caller fills GroupTextbox before the form loads: either with an existing group's name
' or with the new-entry marker text. Load snapshots the stored row into mGrpInfo. The setting
' button then runs the input checks, a confirmation and stale-data check for existing groups, and
' updateData, which writes in a transaction and carries a rename over to user rows before
' committing or rolling back. mIsEdit decides whether closing asks about unsaved edits. Option
' Compare Text makes every String "=" and "<>" here case-insensitive.
Option Compare Text

Public Class アカウントグループ設定old

#Region "メンバー宣言"
    ''' <summary>「＜新規グループ登録＞」文字列</summary>
    Private Const ADD_ITEM_TEXT As String = "（新規登録）"
    ''' <summary>
    ''' Level values stored in the レベル column; Form_Load and getLevel map them one-to-one onto the
    ''' four radio buttons.
    ''' </summary>
    Private Const LEVEL_GUESTUSER As Integer = 0
    Private Const LEVEL_POWERUSER As Integer = 50
    Private Const LEVEL_MASTER As Integer = 90
    Private Const LEVEL_ADMINISTRATOR As Integer = 255
    ''' <summary>
    ''' Returned by getLevel when no radio button is checked; it marks "no level chosen" for
    ''' validation and for unsaved-change detection on new groups.
    ''' </summary>
    Private Const LEVEL_NOSELECT As Integer = -100
    Private Const RESTRICT_NONE As Integer = 0
    ''' <summary>
    ''' Evaluates to 255, since 0 Or 255 is 255.
    ''' </summary>
    Private Const RESTRICT_ALL As Integer = RESTRICT_NONE Or 255
    Private Const DESIGN_NO As Integer = 0
    Private Const DESIGN_OK As Integer = 1
    ''' <summary>グループ情報</summary>
    Private Structure GrpInfoTBL
        ''' <summary>
        ''' Snapshot of the stored row taken in Form_Load; checkCanUpdate compares the level with
        ''' it, and checkNowSaveData uses it to confirm the row is still unchanged.
        ''' </summary>
        Public Sav_Group As String
        Public Sav_Level As Integer
        Public Sav_UpdateTime As System.DateTime
        Public Sav_UpdateUser As String
    End Structure
    ''' <summary>グループ名</summary>
    Private mGroupName As String
    ''' <summary>ユーザID</summary>
    Public mUserID As String
    ''' <summary>データがあればそのデータ</summary>
    Private mGrpInfo As GrpInfoTBL
    ''' <summary>設定状況</summary>
    Private mIsEdit As Boolean

#End Region

#Region "イベントハンドル"

    ''' <summary>画面Load</summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '実行中フラグ
        mIsEdit = True
        'エラーメッセージ初期化
        Call InitializeErrorBox(Me, AppGlobal.System)
        ' The form stays disabled with a wait cursor until Form_Shown restores it, so nothing can
        ' be clicked while the row is loading.
        Me.Enabled = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.UseWaitCursor = True
        'グループ名保持
        mGroupName = Me.GroupTextbox.Text
        ' The marker text means a new group; the box is cleared so the user types a name, while
        ' mGroupName keeps the marker for later checks.
        If mGroupName = ADD_ITEM_TEXT Then
            'データがない場合
            Me.GroupTextbox.Text = Nothing
        End If
        'レベル
        Me.VoteReceiptRadioButton.Checked = False
        Me.AbsentRadioButton.Checked = False
        Me.AllFunctionsRadioButton.Checked = False
        Me.SEButton.Checked = False
        ' Only an administrator can see the SE level option.
        If AppGlobal.User.IsAdministrator Then
            'システム管理者の場合のみSEは表示
            Me.SEButton.Visible = True
        Else
            Me.SEButton.Visible = False
        End If
        If mGroupName = ADD_ITEM_TEXT Then
            'データがない場合はそのまま表示
        Else
            'データがある場合はデータを取得
            Dim dt As DataTable = Nothing
            ' GroupTextbox still holds the caller's group name here, because it is only cleared in
            ' the new-group case.
            dt = getGroupInformationData()
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                'レベル
                Select Case GetInteger(dt.Rows(0)("レベル"))
                    Case LEVEL_GUESTUSER
                        Me.VoteReceiptRadioButton.Checked = True
                    Case LEVEL_POWERUSER
                        Me.AbsentRadioButton.Checked = True
                    Case LEVEL_MASTER
                        Me.AllFunctionsRadioButton.Checked = True
                    Case LEVEL_ADMINISTRATOR
                        Me.SEButton.Checked = True
                    ' An unlisted stored level, such as 10, checks the guest button, but Sav_Level
                    ' keeps 10, so getLevel returns 0 and FormClosing treats the form as edited.
                    Case Else
                        Me.VoteReceiptRadioButton.Checked = True
                End Select
                ' Saved for the stale-data check in checkNowSaveData and the level comparison in
                ' checkCanUpdate.
                mGrpInfo.Sav_Group = GetString(dt.Rows(0)("グループ"))
                mGrpInfo.Sav_Level = GetInteger(dt.Rows(0)("レベル"))
                mGrpInfo.Sav_UpdateTime = GetDate(dt.Rows(0)("UpdateTime"))
                mGrpInfo.Sav_UpdateUser = GetString(dt.Rows(0)("UpdateUser"))
            Else
                ' Reached when the query failed, the database is unavailable, or no row has this
                ' name.
                Call ShowErrorBox(AppGlobal.User, "グループ情報の取得中にエラーが発生しました。↓" & My.Resources.Title & "を一旦終了してください。")
            End If
        End If
        ' When the account being edited belongs to the logged-in user, the buttons show that
        ' user's own level, replacing the loaded one, and are locked.
        If AppGlobal.User.UserID = mUserID Then
            '自ユーザの場合はグループもレベルも変更禁止
            Select Case True
                Case AppGlobal.User.IsAdministrator : Me.SEButton.Checked = True
                Case AppGlobal.User.IsMaster : Me.AllFunctionsRadioButton.Checked = True
                Case AppGlobal.User.IsPowerUser : Me.AbsentRadioButton.Checked = True
                Case AppGlobal.User.IsGuestUser : Me.VoteReceiptRadioButton.Checked = True
                Case Else : Me.VoteReceiptRadioButton.Checked = True
            End Select
            VoteReceiptRadioButton.Enabled = False
            AbsentRadioButton.Enabled = False
            AllFunctionsRadioButton.Enabled = False
            SEButton.Enabled = False
        End If
        Me.GroupTextbox.Select()
    End Sub

    ''' <summary>画面表示完了</summary>
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Undoes the busy state set at the start of Form_Load.
        Me.UseWaitCursor = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Enabled = True
    End Sub

    ''' <summary>画面クローズ</summary>
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'End Ifをつけないと一行IfにCancel処理がはいるので必ずつける
        If mIsEdit Then
            ' Unsaved edits are: a name typed for a new group, a changed name, a level picked for
            ' a new group, or a level that differs from the stored one. For example, existing
            ' group "A" at level 50 that is left untouched gives four False terms, so there is no
            ' prompt.
            If (((mGroupName = ADD_ITEM_TEXT) And (Me.GroupTextbox.Text.Trim <> ""))) _
            Or (((mGroupName <> ADD_ITEM_TEXT) And (mGroupName <> Me.GroupTextbox.Text.Trim))) _
            Or (((mGroupName = ADD_ITEM_TEXT) And (getLevel() <> LEVEL_NOSELECT))) _
            Or (((mGroupName <> ADD_ITEM_TEXT) And (getLevel() <> mGrpInfo.Sav_Level))) Then
                '入力中の部品がある場合
                Dim dlgAns As Boolean
                ' Passing False presumably sets the dialog's default answer; only a negative
                ' answer cancels the close.
                dlgAns = ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False)
                If dlgAns = False Then
                    'キャンセルが選択された場合
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            ' When the form closes without saving, the box is reset to the name it opened with, so
            ' code reading it afterwards sees the original value.
            Me.GroupTextbox.Text = mGroupName
        End If
    End Sub

    ''' <summary>設定ボタン押下時イベントハンドル</summary>
    Private Sub SettingButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingButton.Click
        Dim cnt As Boolean
        '不正な入力内容の有無チェック
        cnt = checkInputData()

        ' New groups have no stored snapshot, so the level confirmation and stale-data check run
        ' only for existing groups.
        If cnt And mGroupName <> ADD_ITEM_TEXT Then
            '更新ロックチェック
            cnt = checkCanUpdate()
        End If
        If cnt And mGroupName <> ADD_ITEM_TEXT Then
            '実際にDBへ保存されている内容を取得
            cnt = checkNowSaveData()
        End If
        If Not cnt Then
            Exit Sub
        End If
        ' Busy state around the database write, undone right after.
        Me.Enabled = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.UseWaitCursor = True

        cnt = updateData()

        Me.UseWaitCursor = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Enabled = True

        If cnt Then
            Call ShowInformationBox(Me, "グループ情報を登録しました。")
        End If
        ' The form closes after any save attempt. mIsEdit is cleared so FormClosing does not ask
        ' again, and on failure the box goes back to the original name.
        Me.GroupTextbox.Enabled = False
        'クローズ保留フラグのリセット
        mIsEdit = False
        If Not cnt Then
            Me.GroupTextbox.Text = mGroupName
        End If

        Me.Close()
    End Sub

    ''' <summary>閉じるボタン押下時イベントハンドル</summary>
    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
#End Region

    ''' <summary>グループ情報の取得</summary>
    Private Function getGroupInformationData() As DataTable

        ' Returns Nothing when there is no usable database; Form_Load then reports an error, while
        ' the duplicate checks treat it as "no duplicate".
        If AppGlobal.DB Is Nothing Then
            Return Nothing
        End If
        If Not AppGlobal.DB.IsCreated Then
            Return Nothing
        End If
        'データがある場合表示する内容を取得
        Dim sql As String = "SELECT [グループ],[レベル],[UpdateTime],[UpdateUser] FROM [グループ情報]"
        ' Looks the group up by the trimmed current text, quoted through GetSqlStringValue.
        sql = sql & " WHERE [グループ]=" & GetSqlStringValue(Trim(GroupTextbox.Text)) & ";"

        Dim dt As DataTable = Nothing
        Try
            'DBから既存DB取得
            dt = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "グループ情報の取得中にエラーが発生しました。", ex, sql)
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try
        Return dt
    End Function

    ''' <summary>入力内容のチェック（不正な値がないか事前チェック）</summary>
    Private Function checkInputData() As Boolean
        'トリム
        Me.GroupTextbox.Text = Me.GroupTextbox.Text.Trim

        ' Rejects an empty name and the new-entry marker, so the marker can never be saved as a
        ' real group.
        Select Case GroupTextbox.Text
            Case Is = "" '未入力
                ShowInformationBox(Me, "グループを入力してください。")
                Me.GroupTextbox.Select()
                Return False
            Case Is = ADD_ITEM_TEXT '名称不正
                ShowInformationBox(Me, "グループに使用できない値が指定されています。")
                Me.GroupTextbox.Select()
                Return False
        End Select
        ' A level must be chosen before saving.
        If getLevel() = LEVEL_NOSELECT Then
            ShowInformationBox(Me, "レベルを指定してください。")
            Me.VoteReceiptRadioButton.Select()
            Return False
        End If
        ' Asks for confirmation only when the logged-in user ID matches the ID shown on アカウント設定
        ' and an existing group is being renamed.
        If AppGlobal.User.UserID = アカウント設定.IDTextbox.Text Then
            If (mGroupName <> ADD_ITEM_TEXT) _
            And (mGroupName <> Me.GroupTextbox.Text) Then
                '更新ユーザが変更する場合のみ
                Dim dlgAns As Boolean
                dlgAns = ShowQuestionBox(Me, "自ユーザのグループを変更しています。↓登録して宜しいですか？", True)
                If dlgAns = False Then
                    Return False
                End If
            End If
        End If

        Dim dt As DataTable = Nothing

        ' The duplicate lookup runs only when the name differs. Under Option Compare Text, "sales"
        ' versus "SALES" counts as unchanged, so no lookup is made.
        If mGroupName <> GroupTextbox.Text Then
            '名称変更
            dt = getGroupInformationData()
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ShowInformationBox(Me, "既に同じグループが登録されています。")
                Me.GroupTextbox.Select()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Confirms a level change for an existing group. If the level is unchanged it returns True at
    ''' once, so its own duplicate-name lookup runs only when the level changed too.
    ''' </summary>
    Private Function checkCanUpdate() As Boolean
        Dim level As Integer
        Dim dlgAns As Boolean
        level = getLevel()
        'レベル
        If level = mGrpInfo.Sav_Level Then
            Return True
        End If
        dlgAns = ShowQuestionBox(Me, "レベルを変更しています。↓登録して宜しいですか？", True)
        If dlgAns = False Then
            Return False
        End If
        Dim dt As DataTable = Nothing
        If mGroupName <> GroupTextbox.Text Then
            '名称変更
            dt = getGroupInformationData()
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ShowInformationBox(Me, "既に同じグループが登録されています。")
                Me.GroupTextbox.Select()
                Return False
            End If
        End If
        Return True

    End Function

    ''' <summary>入力されているレベル情報を取得</summary>
    Private Function getLevel() As Integer
        ' The first checked button in this order decides the result; with none checked the result
        ' is LEVEL_NOSELECT.
        Select Case True
            Case Me.VoteReceiptRadioButton.Checked
                Return LEVEL_GUESTUSER
            Case Me.AbsentRadioButton.Checked
                Return LEVEL_POWERUSER
            Case Me.AllFunctionsRadioButton.Checked
                Return LEVEL_MASTER
            Case Me.SEButton.Checked
                Return LEVEL_ADMINISTRATOR
            Case Else
                Return LEVEL_NOSELECT
        End Select
    End Function

    ''' <summary>実際にDBへ保存されている内容を取得</summary>
    Private Function checkNowSaveData() As Boolean
        ' The caller's Enabled state is restored on every return path below.
        Dim old As Boolean
        old = Me.Enabled
        Me.Enabled = False

        If AppGlobal.DB Is Nothing Then
            Me.Enabled = old
            Return False
        End If
        If Not AppGlobal.DB.IsCreated Then
            Me.Enabled = old
            Return False
        End If

        '対象ユーザに関する-最新-のデータを取得
        Dim sql As String = "SELECT [グループ],[レベル],[UpdateTime],[UpdateUser] FROM [グループ情報]"
        ' The row must still match the snapshot's group, level and UpdateUser; any change to these
        ' since Form_Load leaves no match.
        sql = sql & " WHERE [グループ]=" & GetSqlStringValue(mGrpInfo.Sav_Group)
        sql = sql & " AND   [レベル]=" & mGrpInfo.Sav_Level
        sql = sql & " AND   [UpdateUser]=" & GetSqlStringValue(mGrpInfo.Sav_UpdateUser)
        sql = sql & ";"

        Dim dt As DataTable = Nothing
        Try
            'DBから既存DB取得
            dt = AppGlobal.DB.GetDataTable(sql)
            ' Zero rows means the group was changed or removed elsewhere, so saving stops.
            If dt.Rows.Count < 1 Then
                Call ShowErrorBox(AppGlobal.User, _
                                 "対応する情報が変更されている可能性があります。↓" & _
                                 "この画面を閉じた後、↓" & _
                                 "検索をやりなおして状態を確認してください。", _
                                 Nothing, sql)
                Me.Enabled = old
                Return False
            End If
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "グループ情報の取得中にエラーが発生しました。", ex, sql)
            If dt IsNot Nothing Then
                dt.Dispose()
            End If
            Me.Enabled = old
            Return False
        End Try
        Me.Enabled = old
        Return True
    End Function

    ''' <summary>グループ情報の更新</summary>
    Private Function updateData() As Boolean
        Dim RtCode As Boolean = True

        Dim sql As String = String.Empty

        Dim Transaction() As System.Data.Common.DbTransaction = Nothing
        Dim cmd() As System.Data.Common.DbCommand = Nothing
        ' The marker name chooses INSERT; otherwise the row found by its original name is updated.
        If mGroupName = ADD_ITEM_TEXT Then
            'データ追加
            ' The columns follow the group table as Login rebuilds it (UserAccount's control
            ' fields); each control column takes UserAccount's default, as Login gives new ones.
            Dim fields As String() = AppGlobal.User.getGroupTableControlFieldNames()
            ' The column list and the VALUES list are built from the same fields array in the same
            ' order, so they stay aligned. With fields f1 and f2, the columns read
            ' [グループ],[レベル],[f1],[f2],[UpdateTime],[UpdateUser].
            sql = "INSERT INTO [グループ情報]([グループ],[レベル],[" & String.Join("],[", fields) & "],[UpdateTime],[UpdateUser]"
            sql = sql & ")VALUES("
            sql = sql & GetSqlStringValue(Me.GroupTextbox.Text) & "," & getLevel()
            For Each field As String In fields
                ' Default values are appended as they are, so each must already be SQL literal
                ' text.
                sql = sql & "," & AppGlobal.User.getGroupTableControlFieldDefaultValue(field)
            Next
            ' GetServerNowSql is inserted as an SQL expression, so the server clock supplies the
            ' timestamp.
            sql = sql & "," & AppGlobal.DB.GetServerNowSql & "," & GetSqlStringValue(AppGlobal.User.UserID)
            sql = sql & ");"
        Else
            'データ更新
            sql = "UPDATE [グループ情報] SET "
            sql = sql & " [グループ]= " & GetSqlStringValue(Me.GroupTextbox.Text)           'GroupName
            sql = sql & ",[レベル]=" & CStr(getLevel())
            sql = sql & ",[UpdateTime]=" & AppGlobal.DB.GetServerNowSql
            sql = sql & ",[UpdateUser]=" & GetSqlStringValue(AppGlobal.User.UserID)
            ' Matching on the original name lets one statement both rename the group and change
            ' its level.
            sql = sql & " WHERE [グループ]=" & GetSqlStringValue(mGroupName)
            sql = sql & ";"
        End If
        '更新処理中の排他制御
        Try
            AppGlobal.DB.OpenConnection(False)
            ' Transactions and commands come back as arrays paired by index. The same SQL runs on
            ' each pair under serializable isolation.
            Transaction = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            cmd = AppGlobal.DB.GetDataCommand()

            For i As Integer = 0 To Transaction.Length - 1 Step +1
                cmd(i).Transaction = Transaction(i)
            Next

            Dim show As String
            Dim ans As Integer
            For i As Integer = 0 To Transaction.Length - 1 Step +1
                ans = AppGlobal.DB.ExecuteCommandSql(cmd(i), sql)
                ' Exactly one affected row counts as success. For an update, 0 rows means the
                ' group vanished or was renamed elsewhere; other failures get the generic message.
                RtCode = (ans = 1)
                If Not RtCode Then
                    If mGroupName <> ADD_ITEM_TEXT And ans < 1 Then
                        show = "該当するグループ情報が変更されている可能性があります。↓" & _
                                My.Resources.Title & "を一旦終了して状態を確認してください。"
                    Else
                        show = "グループ情報を登録できませんでした。"
                    End If

                    Call ShowErrorBox(AppGlobal.User, show, Nothing, cmd(i))
                    ' Jumps past the rest of the loop with RtCode False, which skips the user-row
                    ' update and leads to rollback.
                    GoTo EndRoutine
                End If
            Next
        Catch mdee As MessageDialogErrorException
            Call ShowErrorBox(AppGlobal.User, "グループ情報の登録中にエラーが発生しました。", mdee, sql)
            RtCode = False
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "登録中にエラーが発生しました。", ex, sql)
            RtCode = False
        End Try
EndRoutine:
        ' After a successful rename, user rows under the old group name are moved to the new name
        ' inside the same transactions, so both changes commit or roll back together.
        If RtCode And mGroupName <> ADD_ITEM_TEXT And mGroupName <> GroupTextbox.Text Then
            sql = String.Empty
            sql = "UPDATE [ユーザー情報] SET [グループ]=" & _
                   GetSqlStringValue(Me.GroupTextbox.Text)
            sql = sql & ",[UpdateTime]=" & AppGlobal.DB.GetServerNowSql
            sql = sql & ",[UpdateUser]=" & GetSqlStringValue(AppGlobal.User.UserID)
            sql = sql & " WHERE [グループ]=" & GetSqlStringValue(mGroupName)
            sql = sql & ";"
            Try
                Dim ans As Integer
                For i As Integer = 0 To Transaction.Length - 1 Step +1
                    ans = AppGlobal.DB.ExecuteCommandSql(cmd(i), sql)
                    ' Zero matching users is accepted, so a group that has no member accounts
                    ' can still be renamed.
                    RtCode = (ans >= 0)
                    If Not RtCode Then
                        Dim show As String = "該当するユーザー情報が変更されている可能性があります。↓" & _
                           My.Resources.Title & "を一旦終了して状態を確認してください。"
                        Call ShowErrorBox(AppGlobal.User, show, Nothing, cmd(i))
                        GoTo EndRoutine2
                    End If
                Next
            Catch mdee As MessageDialogErrorException
                Call ShowErrorBox(AppGlobal.User, "ユーザー情報の登録中にエラーが発生しました。", mdee, sql)
                RtCode = False
            Catch ex As Exception
                Call ShowErrorBox(AppGlobal.User, "登録中にエラーが発生しました。", ex, sql)
                RtCode = False
            End Try
        End If
EndRoutine2:
        Try
            ' Transaction is Nothing if opening the connection or starting the transactions threw;
            ' otherwise RtCode picks commit or rollback for every transaction.
            If Transaction IsNot Nothing Then
                For i As Integer = 0 To Transaction.Length - 1 Step +1
                    If RtCode Then
                        Transaction(i).Commit()
                    Else
                        Transaction(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
            RtCode = False
        End Try

        ' The connection is closed after commit or rollback, whatever the outcome.
        If AppGlobal.DB.IsOpened Then
            AppGlobal.DB.CloseConnection(False)
        End If
        ' Commands and transactions are disposed and the arrays cleared, even after a failure.
        If cmd IsNot Nothing Then
            For i As Integer = 0 To cmd.Length - 1 Step +1
                cmd(i).Dispose()
                cmd(i) = Nothing
            Next
            Erase cmd
        End If
        If Transaction IsNot Nothing Then
            For i As Integer = 0 To Transaction.Length - 1 Step +1
                Transaction(i).Dispose()
                Transaction(i) = Nothing
            Next
            Erase Transaction
        End If

        Return RtCode
    End Function

    ''' <summary>入力制御</summary>
    Private Sub GroupTextbox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupTextbox.LostFocus
        ' Names are trimmed and uppercased when the box loses focus, so typed names are saved in
        ' upper case.
        Me.GroupTextbox.Text = Me.GroupTextbox.Text.Trim.ToUpper
    End Sub

End Class
