Option Compare Text
Option Explicit On
Option Strict On
Option Infer Off

Public Class アカウント設定

#Region "変数定義"

    ''' <summary>
    ''' The placeholder is always the first item in GroupCombobox and carries LEVEL_NOSELECT.
    ''' checkInputData refuses a group whose text equals it, so it is never saved as a group name.
    ''' </summary>
    Private Const ADD_ITEM_TEXT As String = "（新規登録）"
    ''' <summary>
    ''' These level codes are the values of the [レベル] column in [グループ情報].
    ''' GroupCombobox_SelectedIndexChanged maps each one to the MEAN_ text below, and
    ''' getGroupInformationData leaves out LEVEL_ADMINISTRATOR rows for users who are not
    ''' administrators.
    ''' </summary>
    Private Const LEVEL_GUESTUSER As Integer = 0
    Private Const LEVEL_POWERUSER As Integer = 50
    Private Const LEVEL_MASTER As Integer = 90
    Private Const LEVEL_ADMINISTRATOR As Integer = 255
    ''' <summary>
    ''' This negative code is used only by the placeholder item, so it cannot match a level read
    ''' from the group table.
    ''' </summary>
    Private Const LEVEL_NOSELECT As Integer = -100

    ''' <summary>
    ''' These are the label texts shown in LevelNameLabel for the level codes above, in the same
    ''' order.
    ''' </summary>
    Private Const MEAN_GUESTUSER As String = "投票受付のみ"
    Private Const MEAN_POWERUSER As String = "投票受付・不在"
    Private Const MEAN_MASTER As String = "全ての機能"
    Private Const MEAN_ADMINISTRATOR As String = "ＳＥ"
    Private Const MEAN_NOSELECT As String = ""

    ''' <summary>
    ''' Becomes True when the user changes a field or commits a group choice. SearchButton_Click and
    ''' Form_FormClosing ask before they throw edits away. Code that refills the fields sets it back
    ''' to False afterwards, because setting Text also raises TextChanged.
    ''' </summary>
    Private mIsEdit As Boolean

    ''' <summary>
    ''' Holds the record last loaded by SearchButton_Click. The checks compare the form against it,
    ''' checkNowSaveData tests its ID, UpdateUser and UpdateTime, and updateData uses its ID in the
    ''' WHERE clause.
    ''' </summary>
    Private mUserInfo As UserInfoTBL


    ''' <summary>
    ''' One row of [ユーザー情報] plus the level of its group. Sav_Level is read from the matched combobox
    ''' item, not from the user row.
    ''' </summary>
    Private Structure UserInfoTBL
        Public Sav_ID As String                             'ユーザーＩＤ
        Public Sav_Password As String                       'パスワード
        Public Sav_Group As String                          'グループ
        Public Sav_ChargerCode As String                    'コード（担当者）
        Public Sav_ChargerName As String					'名称（担当者）
        Public Sav_OrganizationCode As String				'コード（組織）
        Public Sav_OrganizationName As String				'名称（組織）
        Public Sav_OfficialPositionCode As String			'コード（役職）
        Public Sav_OfficialPositionName As String			'名称（役職）
        Public Sav_UpdateTime As DateTime                   '更新日時
        Public Sav_UpdateUser As String                     '更新者
        Public Sav_Level As Integer                         'レベル
    End Structure


#End Region

#Region "Form Event"

    ''' <summary>
    ''' The form starts disabled with a wait cursor. Form_Shown undoes this after the first
    ''' clearControls has loaded the group list, so nothing can be typed before that.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mIsEdit = False
        InitializeErrorBox(Me, AppGlobal.System)

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
    End Sub

    Private Sub Form_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' When login passwords are omitted the password box stays disabled. checkInputData then
        ' does not trim it, but updateData and InsertData still write whatever text it holds.
        If AppGlobal.System.LoginPasswordOmit Then
            PasswordLabel.Enabled = False
            PasswordTextbox.Enabled = False
        End If

        '画面クリア処理
        clearControls()

        ' Undoes the steps of Form_Load in reverse order once the form is filled.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub


#End Region

#Region "Filed Focus Event"



    Private Sub IDTextbox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles IDTextbox.LostFocus
        '****************************************************************************
        'メソッド名　　：（イベント）IDTextbox_LostFocus
        '功　　　能　　：ID項目よりフォーカスが外れた時、前後の空白を
        '　　　　　　　　削除してテキストを反映する
        '引　　　数　　：sender,EventArgs
        '復　帰　値　　：なし
        '備　　　考　　：
        '****************************************************************************

        '前後の空白を削除する
        IDTextbox.Text = IDTextbox.Text.Trim()
    End Sub


    ''' <summary>
    ''' Codes typed in lower case are made upper case when focus leaves the box. The save path
    ''' itself only trims them.
    ''' </summary>
    Private Sub ChargerCodeTextbox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChargerCodeTextbox.LostFocus
        '****************************************************************************
        'メソッド名　　：（イベント）ChargerCodeTextbox_LostFocus
        '功　　　能　　：担当者コード項目よりフォーカスが外れた時、大文字に変換して
        '　　　　　　　　テキストを反映する
        '引　　　数　　：sender,EventArgs
        '復　帰　値　　：なし
        '備　　　考　　：
        '****************************************************************************

        '大文字に変換処理を行う
        ChargerCodeTextbox.Text = ChargerCodeTextbox.Text.Trim().ToUpper
    End Sub


    ''' <summary>
    ''' Any change of text marks the form as edited, including changes made by code.
    ''' </summary>
    Private Sub ChargerCodeTextbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChargerCodeTextbox.TextChanged
        mIsEdit = True
    End Sub

    Private Sub ChargerNameTextbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChargerNameTextbox.TextChanged
        mIsEdit = True
    End Sub

    Private Sub OfficialPositionCodeTextbox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles OfficialPositionCodeTextbox.LostFocus
        '****************************************************************************
        'メソッド名　　：（イベント）OfficialPositionCodeTextbox_LostFocus
        '功　　　能　　：役職コード項目よりフォーカスが外れた時、大文字に変換して
        '　　　　　　　　テキストを反映する
        '引　　　数　　：sender,EventArgs
        '復　帰　値　　：なし
        '備　　　考　　：
        '****************************************************************************

        '大文字に変換処理を行う
        OfficialPositionCodeTextbox.Text = OfficialPositionCodeTextbox.Text.Trim().ToUpper
    End Sub

    Private Sub OfficialPositionCodeTextbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OfficialPositionCodeTextbox.TextChanged
        mIsEdit = True
    End Sub

    Private Sub OfficialPositionNameTextbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OfficialPositionNameTextbox.TextChanged
        mIsEdit = True
    End Sub


    Private Sub OrganizationCodeTextbox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrganizationCodeTextbox.LostFocus
        '****************************************************************************
        'メソッド名　　：（イベント）OrganizationCodeTextbox_LostFocus
        '功　　　能　　：組織コード項目よりフォーカスが外れた時、大文字に
        '　　　　　　　　変換してテキストを反映する
        '引　　　数　　：sender,EventArgs
        '復　帰　値　　：なし
        '備　　　考　　：
        '****************************************************************************

        '大文字に変換処理を行う
        OrganizationCodeTextbox.Text = OrganizationCodeTextbox.Text.Trim().ToUpper
    End Sub


    Private Sub OrganizationCodeTextbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrganizationCodeTextbox.TextChanged
        mIsEdit = True
    End Sub

    Private Sub OrganizationNameTextbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrganizationNameTextbox.TextChanged
        mIsEdit = True
    End Sub

    Private Sub PasswordTextbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextbox.TextChanged
        mIsEdit = True
    End Sub

    ''' <summary>
    ''' Keeps LevelNameLabel matched to the level code of the chosen item. For example, a group
    ''' stored with level 50 shows MEAN_POWERUSER, and a code outside the constant set leaves the
    ''' label empty.
    ''' </summary>
    Private Sub GroupCombobox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupCombobox.SelectedIndexChanged
        Dim CodeInt As Integer = CType(GroupCombobox.SelectedItem, CodeItemInteger).Code

        Select Case CodeInt
            Case LEVEL_GUESTUSER
                LevelNameLabel.Text = MEAN_GUESTUSER
            Case LEVEL_POWERUSER
                LevelNameLabel.Text = MEAN_POWERUSER
            Case LEVEL_MASTER
                LevelNameLabel.Text = MEAN_MASTER
            Case LEVEL_ADMINISTRATOR
                LevelNameLabel.Text = MEAN_ADMINISTRATOR
            Case LEVEL_NOSELECT
                LevelNameLabel.Text = MEAN_NOSELECT
            Case Else
                LevelNameLabel.Text = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' WinForms raises SelectionChangeCommitted only for a choice the user makes, so reselecting by
    ''' code after a search or a dialog does not mark the form as edited.
    ''' </summary>
    Private Sub GroupCombobox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupCombobox.SelectionChangeCommitted
        mIsEdit = True
    End Sub

#End Region

#Region "画面初期化"


    ''' <summary>
    ''' Empties every input field, disables the update button so the next save is treated as a new
    ''' entry, and reloads the group list. Callers that need a clean state set mIsEdit to False
    ''' after calling this.
    ''' </summary>
    Private Sub clearControls()
        Dim LoopCnt As Integer

        'コントロール初期化処理
        For LoopCnt = 0 To EditPanel.Controls.Count - 1
            ' Each control in the panel is first cast to a textbox. If that cast throws, it is
            ' cast to a combobox. A control of any other type fails both casts and is left
            ' unchanged.
            Try
                CType(EditPanel.Controls(LoopCnt), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(EditPanel.Controls(LoopCnt), ControlBasisCombobox).SelectedIndex = -1
                Catch ex2 As Exception
                End Try
            End Try
        Next

        LevelNameLabel.Text = ""

        ' Update is enabled only after SearchButton_Click loads a record. InsertButton_Click and
        ' EditButton_Click read this state to tell whether a record is loaded.
        UpdateButton.Enabled = False

        getGroupInformationData()


        IDTextbox.Select()
    End Sub

    ''' <summary>
    ''' Rebuilds GroupCombobox from [グループ情報] and clears the selection. Returns False only when there
    ''' is no database. A query error is reported, leaves only the placeholder in the list, and
    ''' still returns True.
    ''' </summary>
    Private Function getGroupInformationData() As Boolean
        GroupCombobox.Items.Clear()
        ' The placeholder is added before the database check, so index 0 always holds it, even
        ' with no connection.
        GroupCombobox.Items.Add(New CodeItemInteger(ADD_ITEM_TEXT, LEVEL_NOSELECT))

        'DB接続されているかを調べる
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False

        Dim sql As String

        ' Administrators get every group. Others get the query that leaves out level 255, so they
        ' can neither see nor assign an administrator group.
        If AppGlobal.User.IsAdministrator Then
            sql = "SELECT [グループ],[レベル] FROM [グループ情報]"
            sql += " ORDER BY [グループ]ASC;"
        Else
            sql = "SELECT [グループ],[レベル] FROM [グループ情報]"
            sql += " WHERE [レベル] <> " + CStr(LEVEL_ADMINISTRATOR)
            sql += " ORDER BY [グループ]ASC;"
        End If

        Dim dt As DataTable = Nothing
        Dim LoopCnt As Integer
        Dim LevelInt As Integer
        Dim GroupStr As String
        Try
            dt = AppGlobal.DB.GetDataTable(sql)

            For LoopCnt = 0 To dt.Rows.Count - 1
                LevelInt = GetInteger(dt.Rows(LoopCnt)("レベル"))
                GroupStr = GetString(dt.Rows(LoopCnt)("グループ"))
                ' Each item keeps the group's level as its Code. The level label, the own-level
                ' check and the level prompts all read that Code back.
                GroupCombobox.Items.Add(New CodeItemInteger(GroupStr, LevelInt))
            Next
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "グループ情報の取得中にエラーが発生しました。", ex, sql)

            If Not dt Is Nothing Then
                dt.Dispose()
                dt = Nothing
            End If

            GroupCombobox.Items.Clear()
            GroupCombobox.Items.Add(New CodeItemInteger(ADD_ITEM_TEXT, LEVEL_NOSELECT))
        End Try

        ' Nothing is left selected after a reload. SearchButton_Click and EditButton_Click then
        ' reselect a group by its name.
        GroupCombobox.SelectedIndex = -1

        Return True
    End Function

    ''' <summary>
    ''' 指定されたコントロールの内容をチェックする
    ''' </summary>
    ''' <param name="cKbn">0:空白 1:INSERT 2:UPDATE</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function checkInputData(ByVal cKbn As Integer) As Boolean
		
        '該当レコード取得
        Dim dt As DataTable

        '前後空白の削除
        IDTextbox.Text = IDTextbox.Text.Trim()
		
        ' cKbn is 1 for a new entry and 2 for an update. Checks run in a fixed order and stop at
        ' the first failure, which shows a message and moves focus to the field concerned. The
        ' order is: required ID and group, the own-record guards, trimming, duplicate ID lookups,
        ' reserved IDs, and last whether the group still exists.
        If IDTextbox.Text.Length < 1 Then
            ShowInformationBox(Me, "ＩＤを入力してください。")
            IDTextbox.Select()
            Return False
        End If
		
        ' The password is trimmed only while its box is enabled.
        If PasswordTextbox.Enabled Then
            PasswordTextbox.Text = PasswordTextbox.Text.Trim()
        End If

        ' Under Option Compare Text the comparison with the placeholder ignores letter case.
        If GroupCombobox.Text.Trim.Length < 1 Or GroupCombobox.Text = ADD_ITEM_TEXT Then
            ShowInformationBox(Me, "グループを選択してください。")
            GroupCombobox.Select()
            Return False
        End If

        ' When updating the logged-in user's own record, the ID may not change. For example,
        ' logged in as u1 with u1 loaded, typing u2 stops here. Because of Option Compare Text, a
        ' change only in case, such as u1 to U1, passes.
        If cKbn = 2 And AppGlobal.User.UserID = mUserInfo.Sav_ID And IDTextbox.Text <> mUserInfo.Sav_ID Then
            ShowInformationBox(Me, "自ユーザのＩＤの変更はできません。")
            IDTextbox.Select()
            Return False
        End If

        ' For the own record, the group may change only to one with the same level code. For
        ' example, with stored level 50, picking a group of level 90 is refused.
        If cKbn = 2 And AppGlobal.User.UserID = mUserInfo.Sav_ID And mUserInfo.Sav_Level <> CType(GroupCombobox.SelectedItem, CodeItemInteger).Code Then
            ShowInformationBox(Me, "自ユーザのレベルの変更を伴うグループの変更はできません。")
            GroupCombobox.Select()
            Return False
        End If

        '前後空白の削除
        ChargerCodeTextbox.Text = ChargerCodeTextbox.Text.Trim()
        ChargerNameTextbox.Text = ChargerNameTextbox.Text.Trim()
        OrganizationCodeTextbox.Text = OrganizationCodeTextbox.Text.Trim()
        OrganizationNameTextbox.Text = OrganizationNameTextbox.Text.Trim()
        OfficialPositionCodeTextbox.Text = OfficialPositionCodeTextbox.Text.Trim()
        OfficialPositionNameTextbox.Text = OfficialPositionNameTextbox.Text.Trim()

        dt = Nothing

        ' A string that equals Nothing also matches an empty string. This step makes sure ToUpper
        ' is never called on a Nothing ID.
        If mUserInfo.Sav_ID = Nothing Then
            mUserInfo.Sav_ID = String.Empty
        End If

        '更新の場合はＩＤが変わっているときのみ
        If cKbn = 2 And mUserInfo.Sav_ID.ToUpper <> IDTextbox.Text.ToUpper Then
            dt = getUserInformationData()

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                '既に存在する場合
                ShowInformationBox(Me, "既に同じＩＤが登録されています。")
                IDTextbox.Select()
                Return False
            End If
        End If

        '新規追加時はなぜかＩＤが存在する状態のままそこにINSERTしていたため新規の場合の最低限のデータ重複チェック追加
        If cKbn = 1 Then
            ' For a new entry, any existing row with the typed ID blocks the insert.
            dt = getUserInformationData()

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                '既に存在する場合
                ShowInformationBox(Me, "既に同じＩＤが登録されています。")
                IDTextbox.Select()
                Return False
            End If
        End If

        '固定ユーザＩＤかチェックする
        If AppGlobal.User.IsFixUserID(IDTextbox.Text) Then
            ' IDs that AppGlobal.User.IsFixUserID reports as fixed are refused with the same
            ' duplicate message.
            ShowInformationBox(Me, "既に同じＩＤが登録されています。")
            IDTextbox.Select()
            Return False
        End If

        ' Reads the selected group again by its name. An empty result means it is gone since the
        ' list was loaded, so the list is reloaded and the save stops. A Nothing table, returned
        ' with no database or after a query error, does not stop the save.
        dt = CheckGroupInformationData()
        If Not dt Is Nothing AndAlso dt.Rows.Count < 1 Then
            'データが存在しない場合（もしくは取得に失敗した場合）
            ShowInformationBox(Me, "既にグループ情報が変更されています。")
            Dim Ret As Boolean = getGroupInformationData()
            GroupCombobox.Select()

            Return False
        End If

        Return True
    End Function

    ''' <summary>
	''' アップデート処理を行っていいか確認する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
	Private Function checkCanUpdate() As Boolean
		' Runs after checkInputData(2). It asks the user to confirm each sensitive difference from
		' the loaded record, and answering No to any prompt cancels the update. The duplicate ID
		' and group checks at the end run again just before saving.
		Dim LevelInt As Integer
		Dim rc As Boolean
		Dim dt As DataTable

        ' Option Compare Text applies, so a change only in the case of the ID raises no prompt.
        If IDTextbox.Text <> mUserInfo.Sav_ID Then
            rc = ShowQuestionBox(Me, "ＩＤを変更しています。↓登録して宜しいですか？", True)
            If rc = False Then Return False
        End If

        If PasswordTextbox.Text <> mUserInfo.Sav_Password Then
            rc = ShowQuestionBox(Me, "パスワードを変更しています。↓登録して宜しいですか？", True)
            If rc = False Then Return False
        End If

        ' A group change is confirmed only when the record being edited belongs to the logged-in
        ' user.
        If AppGlobal.User.UserID = mUserInfo.Sav_ID And mUserInfo.Sav_Group <> GroupCombobox.Text Then
            rc = ShowQuestionBox(Me, "自ユーザのグループを変更しています。↓登録して宜しいですか？", True)
            If rc = False Then Return False
        End If

        ' Levels are compared through the item's Code. A different group name with the same level,
        ' for example 50 and 50, raises no level prompt.
        LevelInt = CType(GroupCombobox.SelectedItem, CodeItemInteger).Code
        If LevelInt <> mUserInfo.Sav_Level Then
            rc = ShowQuestionBox(Me, "レベルを変更しています。↓登録して宜しいですか？", True)
            If rc = False Then Return False
        End If

        dt = Nothing

        If mUserInfo.Sav_ID = Nothing Then
            mUserInfo.Sav_ID = String.Empty
        End If

        'ＩＤが変わっているときのみ
        If mUserInfo.Sav_ID.ToUpper <> IDTextbox.Text.ToUpper Then
            ' The lookup uses the typed ID and is skipped when the ID differs from the loaded one
            ' only in case.
            dt = getUserInformationData()

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                '既に存在する場合
                ShowInformationBox(Me, "既に同じＩＤが登録されています。")
                IDTextbox.Select()
                Return False
            End If
        End If

        dt = CheckGroupInformationData()
        If Not dt Is Nothing AndAlso dt.Rows.Count < 1 Then
            'データが存在しない場合（もしくは取得に失敗した場合）
            ShowInformationBox(Me, "既にグループ情報が変更されています。")
            Dim Ret As Boolean = getGroupInformationData()
            GroupCombobox.Select()

            Return False
        End If

        Return True
	End Function

    ''' <summary>
    ''' Called only when a record is loaded and the user registers a new entry starting from it.
    ''' Each prompt compares the form with that loaded record, and the checks at the end look up the
    ''' typed ID and the selected group.
    ''' </summary>
    Private Function checkCanInsert() As Boolean
        Dim LevelInt As Integer
        Dim rc As Boolean
        Dim dt As DataTable

        If IDTextbox.Text <> mUserInfo.Sav_ID Then
            rc = ShowQuestionBox(Me, "ＩＤを変更して新規登録します。↓登録して宜しいですか？", True)
            If rc = False Then Return False
        End If

        If PasswordTextbox.Text <> mUserInfo.Sav_Password Then
            rc = ShowQuestionBox(Me, "パスワードを変更して新規登録します。↓登録して宜しいですか？", True)
            If rc = False Then Return False
        End If

        LevelInt = CType(GroupCombobox.SelectedItem, CodeItemInteger).Code
        If LevelInt <> mUserInfo.Sav_Level Then
            rc = ShowQuestionBox(Me, "レベルを変更して新規登録します。↓登録して宜しいですか？", True)
            If rc = False Then Return False
        End If

        dt = Nothing
        dt = getUserInformationData()

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            '既に存在する場合
            ShowInformationBox(Me, "既に同じＩＤが登録されています。")
            IDTextbox.Select()
            Return False
        End If

        dt = CheckGroupInformationData()
        If Not dt Is Nothing AndAlso dt.Rows.Count < 1 Then
            'データが存在しない場合（もしくは取得に失敗した場合）
            ShowInformationBox(Me, "既にグループ情報が変更されています。")
            Dim Ret As Boolean = getGroupInformationData()
            GroupCombobox.Select()

            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Looks up the selected group by its displayed text. Returns Nothing with no database or when
    ''' the query fails. Otherwise it returns a table whose row count tells callers whether the
    ''' group still exists.
    ''' </summary>
    Private Function CheckGroupInformationData() As DataTable
        'DB接続されているかを調べる
        If AppGlobal.DB Is Nothing Then Return Nothing
        If AppGlobal.DB.IsCreated = False Then Return Nothing

        Dim sql As String

        sql = "SELECT [グループ],[レベル]"
        sql += ",[UpdateTime],[UpdateUser]"
        sql += " FROM [グループ情報]"
        sql += " WHERE [グループ]=" + GetSqlStringValue(GroupCombobox.Text)
        sql += " ;"

        Dim dt As DataTable = Nothing
        Try
            dt = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "グループ情報の取得中にエラーが発生しました。", ex, sql)

            If Not dt Is Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Checks that the stored row still has the loaded ID, the same UpdateUser and the same
    ''' UpdateTime, and runs just before updateData. The form is disabled while it runs, and its
    ''' earlier Enabled state is restored on every return path.
    ''' </summary>
    Private Function checkNowSaveData() As Boolean
        Dim EnabledSave As Boolean
        '該当レコード取得
        Dim dt As DataTable

        EnabledSave = Me.Enabled
        Me.Enabled = False

        'DB接続されているかを調べる
        If AppGlobal.DB Is Nothing Then
            Me.Enabled = EnabledSave
            Return False
        End If
        If AppGlobal.DB.IsCreated = False Then
            Me.Enabled = EnabledSave
            Return False
        End If

        Dim sql As String

        sql = "SELECT [ID],[UpdateTime],[UpdateUser]"
        sql += " FROM [ユーザー情報]"
        sql += " WHERE [ID]=" + GetSqlStringValue(mUserInfo.Sav_ID)
        ' Filtering by UpdateUser too means that when a different user has since saved the row, no
        ' row comes back.
        sql += " AND   [UpdateUser]=" + GetSqlStringValue(mUserInfo.Sav_UpdateUser)
        sql += ";"

        dt = Nothing
        Try
			dt = AppGlobal.DB.GetDataTable(sql)

			' No row, or a different time, both mean the record changed after loading. For
			' example, loaded at time T and saved elsewhere at T2: T2 <> T, so the update is
			' refused and the user is asked to search again.
			If dt.Rows.Count < 1 OrElse GetDate(dt.Rows(0)("UpdateTime")) <> mUserInfo.Sav_UpdateTime Then
                Dim msg As String = String.Concat(New String() {"対応する情報が変更されている可能性があります。↓この画面を閉じた後、↓検索をやりなおして状態を確認してください。"})
                ShowErrorBox(AppGlobal.User, msg, Nothing, sql)

                Me.Enabled = EnabledSave
                Return False
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "ユーザー情報の取得中にエラーが発生しました。", ex, sql)

            If Not dt Is Nothing Then
                dt.Dispose()
            End If
            Me.Enabled = EnabledSave
            Return False
        End Try
        Me.Enabled = EnabledSave
        Return True
    End Function
	
    ''' <summary>
    ''' Writes the form into the row with the loaded ID. If the ID changed, it also replaces the old
    ''' ID in the UpdateUser columns of the listed tables. All of this runs in serializable
    ''' transactions, one per command. Rtn decides whether every transaction commits or every one
    ''' rolls back, and it is also the return value.
    ''' </summary>
    Private Function updateData() As Boolean
        'DB更新結果フラグ（初期値は成功(True)とする
        Dim Rtn As Boolean = True

        Dim sql As String
        Dim trans() As System.Data.Common.DbTransaction = Nothing
        Dim dcmd() As System.Data.Common.DbCommand = Nothing

        Dim Ret As Integer

        'ユーザー情報テーブルのUPDATE文を作成
        sql = "UPDATE [ユーザー情報] SET "
        sql += " [ID] = " + GetSqlStringValue(IDTextbox.Text)
        ' A text that equals Nothing, which includes an empty text, is written as an empty string
        ' literal.
        If PasswordTextbox.Text = Nothing Then
            sql += ",[パスワード]=''"
        Else
            sql += ",[パスワード]=" + GetSqlStringValue(PasswordTextbox.Text)
        End If
        sql += ",[グループ]=" + GetSqlStringValue(GroupCombobox.Text)
        sql += ",[担当者コード]=" + GetSqlStringValue(ChargerCodeTextbox.Text)
        sql += ",[担当者名]=" + GetSqlStringValue(ChargerNameTextbox.Text)
        sql += ",[組織コード]=" + GetSqlStringValue(OrganizationCodeTextbox.Text)
        sql += ",[組織名]=" + GetSqlStringValue(OrganizationNameTextbox.Text)
        sql += ",[役職コード]=" + GetSqlStringValue(OfficialPositionCodeTextbox.Text)
        sql += ",[役職名]=" + GetSqlStringValue(OfficialPositionNameTextbox.Text)
        ' UpdateTime is set by the SQL that GetServerNowSql returns, so the database supplies it.
        ' checkNowSaveData compares this stored value on the next save.
        sql += ",[UpdateTime]=" + AppGlobal.DB.GetServerNowSql()
        sql += ",[UpdateUser]=" + GetSqlStringValue(AppGlobal.User.UserID)
        ' The row is found by the loaded ID, so a new ID typed in the text box renames that row.
        sql += " WHERE [ID]=" + GetSqlStringValue(mUserInfo.Sav_ID)
        sql += ";"

        Try
			'トランザクション開始
			AppGlobal.DB.OpenConnection(False)
			' The transactions and commands come back as arrays. Each command is bound to the
			' transaction with the same index.
			trans = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Serializable)
			dcmd = AppGlobal.DB.GetDataCommand()
			For i As Integer = 0 To trans.Length - 1
				dcmd(i).Transaction = trans(i)
			Next

			For i As Integer = 0 To trans.Length - 1
                ' The same statement runs on every command, and exactly one affected row counts as
                ' success. A count of 0 means no row with the loaded ID remains; any other count
                ' gets the general failure message.
                Ret = AppGlobal.DB.ExecuteCommandSql(dcmd(i), sql)
                Rtn = (Ret = 1)
                If Rtn = False Then
                    'データが取得できなかった場合（取得に失敗した場合）
                    Dim msg As String
                    If Ret < 1 Then
                        msg = "該当するユーザー情報が変更されている可能性があります。↓" + My.Resources.Title + "を一旦終了して状態を確認してください。"
                    Else
                        msg = String.Concat(New String() {"ユーザー情報を更新できませんでした。"})
                    End If
                    ShowErrorBox(AppGlobal.User, msg, Nothing, dcmd(i))
                    ' Jumps out of the Try and skips any remaining commands. With Rtn False, the
                    ' block below rolls back every transaction.
                    GoTo ENDLINE
                End If
            Next
        Catch e As MessageDialogErrorException
            ShowErrorBox(AppGlobal.User, "ユーザー情報の更新中にエラーが発生しました。", e, sql)
            Rtn = False
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, sql)
            Rtn = False
        End Try
ENDLINE:


		'ここまででエラーがなく、かつＩＤが変わっている場合のみ
		'各テーブルの更新者を更新する
		If Rtn = True And IDTextbox.Text <> mUserInfo.Sav_ID Then
			Dim sql2 As String = String.Empty
			' sql2 is the shared tail, a SET of UpdateUser to the new ID WHERE UpdateUser equals
			' the old ID, ending in a semicolon. Putting it after each UPDATE and table name gives
			' one statement per table.
			sql2 = " "
			sql2 += " SET [UpdateUser]=" + GetSqlStringValue(IDTextbox.Text)
			sql2 += " WHERE [UpdateUser]=" + GetSqlStringValue(mUserInfo.Sav_ID)
			sql2 += ";"

			sql = String.Empty
			sql = " "
			sql += " UPDATE    [選挙人台帳] " + sql2
			sql += " UPDATE    [選挙人異動情報] " + sql2
			sql += " UPDATE    [入場券返送情報] " + sql2
			sql += " UPDATE    [選挙情報] " + sql2
			sql += " UPDATE    [投票者数情報] " + sql2
			sql += " UPDATE    [投票録情報] " + sql2
			sql += " UPDATE    [投票立会人情報] " + sql2
			sql += " UPDATE    [投票録集計情報] " + sql2
			sql += " UPDATE    [投票録投票者情報] " + sql2
			sql += " UPDATE    [投票情報] " + sql2
            sql += " UPDATE    [ユーザー情報] " + sql2
            sql += " UPDATE    [グループ情報] " + sql2
            sql += " UPDATE    [汎用マスタ] " + sql2
			sql += " UPDATE    [ホスト取込設定情報] " + sql2
			sql += " UPDATE    [ホスト取込項目情報] " + sql2
			sql += " UPDATE    [ホスト転送設定情報] " + sql2
			sql += " UPDATE    [ホスト転送項目情報] " + sql2
			sql += " UPDATE    [外字変換マスタ] " + sql2
            sql += " UPDATE    [メッセージマスタ] " + sql2

			' Splitting on semicolons gives one piece per table plus an empty piece after the last
			' one, which the length test skips. Each piece gets its terminator back and is run on
			' every command.
			Dim strList() As String = Split(sql, ";")
			Dim i As Integer
			For i = 0 To strList.Length - 1
				If strList(i).Trim.Length > 0 Then
					sql = strList(i) + " ;"
					Try
						Dim c As Integer
						For c = 0 To trans.Length - 1
							Ret = AppGlobal.DB.ExecuteCommandSql(dcmd(c), sql)
						Next
					Catch e As MessageDialogErrorException
						ShowErrorBox(AppGlobal.User, "ユーザー情報の更新中にエラーが発生しました。", e, sql)
						Rtn = False
						' The Try encloses the loop over commands, so this Exit For leaves the
						' loop over statements. The remaining tables are skipped, and Rtn False
						' makes everything roll back.
						Exit For
					Catch ex As Exception
						ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, sql)
						Rtn = False
						Exit For
					End Try
				End If
			Next
		End If

        ' Commits or rolls back every transaction according to Rtn. An error at this point is
        ' reported and also makes the method return False.
        Try
            'トランザクション終了
            If Not trans Is Nothing Then
                Dim i As Integer
                For i = 0 To trans.Length - 1
                    If Rtn = True Then
                        trans(i).Commit()
                    Else
                        trans(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
            Rtn = False
        End Try

        '後処理
        If AppGlobal.DB.IsOpened Then AppGlobal.DB.CloseConnection(False)

		' Commands are disposed before their transactions, and both arrays are cleared.
		If Not dcmd Is Nothing Then
			For i As Integer = 0 To dcmd.Length - 1
				dcmd(i).Dispose()
				dcmd(i) = Nothing
			Next
			dcmd = Nothing
		End If

		If Not trans Is Nothing Then
			For i As Integer = 0 To trans.Length - 1
				trans(i).Dispose()
				trans(i) = Nothing
			Next
			trans = Nothing
		End If

		Return Rtn
    End Function


	''' <summary>
	''' Follows the same transaction pattern as updateData with one INSERT of the form values. The
	''' new row takes the server time and the logged-in user as its updater.
	''' </summary>
	Private Function InsertData() As Boolean
		'DB更新結果フラグ（初期値は成功(True)とする
		Dim Rtn As Boolean = True
		Dim sql As String
		Dim trans() As System.Data.Common.DbTransaction = Nothing
		Dim dcmd() As System.Data.Common.DbCommand = Nothing

		Dim Ret As Integer

        'ユーザー情報テーブルのINSERT文を作成
        sql = "INSERT INTO [ユーザー情報]([ID],[パスワード],[グループ]"
        sql += ",[担当者コード],[担当者名],[組織コード],[組織名]"
        sql += ",[役職コード],[役職名]"
        sql += ",[UpdateTime],[UpdateUser]"
        sql += ")VALUES("
        sql += GetSqlStringValue(IDTextbox.Text) + ","
        If PasswordTextbox.Text = Nothing Then
            sql += "''" + ","
        Else
            sql += GetSqlStringValue(PasswordTextbox.Text) + ","
        End If
        sql += GetSqlStringValue(GroupCombobox.Text) + ","
        sql += GetSqlStringValue(ChargerCodeTextbox.Text) + ","
        sql += GetSqlStringValue(ChargerNameTextbox.Text) + ","
        sql += GetSqlStringValue(OrganizationCodeTextbox.Text) + ","
        sql += GetSqlStringValue(OrganizationNameTextbox.Text) + ","
        sql += GetSqlStringValue(OfficialPositionCodeTextbox.Text) + ","
        sql += GetSqlStringValue(OfficialPositionNameTextbox.Text) + ","
		sql += AppGlobal.DB.GetServerNowSql() + "," + GetSqlStringValue(AppGlobal.User.UserID)        '更新日時、更新者
        sql += ");"

		Try
			'トランザクション開始
			AppGlobal.DB.OpenConnection(False)
			trans = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Serializable)
			dcmd = AppGlobal.DB.GetDataCommand()
			For i As Integer = 0 To trans.Length - 1
				dcmd(i).Transaction = trans(i)
			Next

			For i As Integer = 0 To trans.Length - 1
                Ret = AppGlobal.DB.ExecuteCommandSql(dcmd(i), sql)
                ' Exactly one inserted row per command counts as success. Anything else shows an
                ' error and leads to a rollback of all transactions.
                Rtn = (Ret = 1)
                If Rtn = False Then
                    'データが取得できなかった場合（取得に失敗した場合）
                    Dim msg As String
                    If Ret < 1 Then
                        msg = "ユーザー情報が既に登録されている可能性があります。↓" + My.Resources.Title + "を一旦終了して状態を確認してください。"
                    Else
                        msg = String.Concat(New String() {"ユーザー情報を登録できませんでした。"})
                    End If
                    ShowErrorBox(AppGlobal.User, msg, Nothing, dcmd(i))
                    GoTo ENDLINE
                End If
            Next

		Catch e As MessageDialogErrorException
            ShowErrorBox(AppGlobal.User, "ユーザー情報の登録中にエラーが発生しました。", e, sql)
            Rtn = False
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "登録中にエラーが発生しました。", ex, sql)
            Rtn = False
        End Try
ENDLINE:
		Try
			'トランザクション終了
			If Not trans Is Nothing Then
                Dim i As Integer
                For i = 0 To trans.Length - 1
                    If Rtn = True Then
                        trans(i).Commit()
                    Else
                        trans(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "登録処理中にエラーが発生しました。", ex)
            Rtn = False
        End Try

        '後処理
        If AppGlobal.DB.IsOpened Then AppGlobal.DB.CloseConnection(False)

		If Not dcmd Is Nothing Then
			For i As Integer = 0 To dcmd.Length - 1
				dcmd(i).Dispose()
				dcmd(i) = Nothing
			Next
			dcmd = Nothing
		End If

		If Not trans Is Nothing Then
			For i As Integer = 0 To trans.Length - 1
				trans(i).Dispose()
				trans(i) = Nothing
			Next
			trans = Nothing
		End If

		Return Rtn
	End Function

#End Region

#Region "ボタンイベント"

    ''' <summary>
    ''' With an empty ID, this opens the user list dialog. Otherwise it loads the record with that
    ''' ID into the form and into mUserInfo, which enables updating. Either way it first asks
    ''' whether to drop unsaved edits.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        IDTextbox.Text = IDTextbox.Text.Trim()

        ' An empty text equals Nothing here, so a blank ID after trimming takes the list branch.
        If IDTextbox.Text = Nothing Then
            If mIsEdit Then
                If Me.ShowQuestionBox(Me, "編集中の情報は失われます。一覧画面を表示しますか？", False) = False Then Exit Sub
            End If
            Dim Res As Boolean = loadUserInformationList()
        Else
            If mIsEdit Then
                If Me.ShowQuestionBox(Me, "編集中の情報は失われます。検索を行いますか？", False) = False Then Exit Sub
            End If

            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True
            ' The group text is saved because getGroupInformationData clears the selection. It is
            ' put back when the ID is not found.
            Dim SelStr As String = GroupCombobox.Text

            Dim Ret As Boolean = getGroupInformationData()

            Dim dt As DataTable = Nothing
            dt = getUserInformationData()

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                'データを画面にセット
                IDTextbox.Text = GetString(dt.Rows(0)("ID"))
                PasswordTextbox.Text = GetString(dt.Rows(0)("パスワード"))
                ChargerCodeTextbox.Text = GetString(dt.Rows(0)("担当者コード"))
                ChargerNameTextbox.Text = GetString(dt.Rows(0)("担当者名"))
                OrganizationCodeTextbox.Text = GetString(dt.Rows(0)("組織コード"))
                OrganizationNameTextbox.Text = GetString(dt.Rows(0)("組織名"))
                OfficialPositionCodeTextbox.Text = GetString(dt.Rows(0)("役職コード"))
                OfficialPositionNameTextbox.Text = GetString(dt.Rows(0)("役職名"))

                Dim GroupStr As String = GetString(dt.Rows(0)("グループ"))
                Dim CmbIndex As Integer
                For CmbIndex = 0 To GroupCombobox.Items.Count - 1
                    ' String.Equals is an ordinal, case-sensitive comparison, unlike = under
                    ' Option Compare Text, so the group name must match exactly.
                    If GroupStr.Equals(CType(GroupCombobox.Items(CmbIndex), CodeItemInteger).Text) Then
                        GroupCombobox.SelectedIndex = CmbIndex
                        Exit For
                    End If
                Next

                ' When the user's group is not in the list, the record is treated as not found and
                ' the form is cleared. This happens, for example, when a non-administrator loads a
                ' user of a level 255 group, which the filtered list leaves out.
                If GroupCombobox.SelectedIndex = -1 Then
                    clearControls()
                    mIsEdit = False
                    ShowInformationBox(Me, "該当するＩＤはありません。")
                    Me.UseWaitCursor = False
                    Me.Cursor = Cursors.Default
                    Me.Enabled = True
                    Exit Sub
                End If

                '更新のときに比較したいデータを保存しておく
                mUserInfo.Sav_ID = GetString(dt.Rows(0)("ID"))
                mUserInfo.Sav_Password = GetString(dt.Rows(0)("パスワード"))

                mUserInfo.Sav_Group = GetString(dt.Rows(0)("グループ"))
                mUserInfo.Sav_ChargerCode = GetString(dt.Rows(0)("担当者コード"))
                mUserInfo.Sav_ChargerName = GetString(dt.Rows(0)("担当者名"))
                mUserInfo.Sav_OrganizationCode = GetString(dt.Rows(0)("組織コード"))
                mUserInfo.Sav_OrganizationName = GetString(dt.Rows(0)("組織名"))
                mUserInfo.Sav_OfficialPositionCode = GetString(dt.Rows(0)("役職コード"))
                mUserInfo.Sav_OfficialPositionName = GetString(dt.Rows(0)("役職名"))
                mUserInfo.Sav_UpdateTime = GetDate(dt.Rows(0)("UpdateTime"))
                mUserInfo.Sav_UpdateUser = GetString(dt.Rows(0)("UpdateUser"))

                mUserInfo.Sav_Level = CType(GroupCombobox.SelectedItem, CodeItemInteger).Code

                ' Filling the text boxes raised TextChanged, so the edited flag is reset only
                ' after all values are in place.
                mIsEdit = False

                UpdateButton.Enabled = True

                IDTextbox.Select()

            ElseIf Not dt Is Nothing AndAlso dt.Rows.Count = 0 Then
                ' With no matching row, the earlier group selection is restored and update stays
                ' disabled, so a following save is an insert.
                Dim CmbIndex As Integer
                For CmbIndex = 0 To GroupCombobox.Items.Count - 1
                    If SelStr.Equals(CType(GroupCombobox.Items(CmbIndex), CodeItemInteger).Text) Then
                        GroupCombobox.SelectedIndex = CmbIndex
                        Exit For
                    End If
                Next


                ShowInformationBox(Me, "該当するＩＤはありません。")
                IDTextbox.Select()

                UpdateButton.Enabled = False
            Else
                ' A Nothing table, returned with no database or after a query error, also leaves
                ' update disabled.
                UpdateButton.Enabled = False
            End If

            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Reads the row whose ID equals the text box, not the loaded ID. Returns Nothing with no
    ''' database or after a query error, so callers test for Nothing before counting rows.
    ''' </summary>
    Private Function getUserInformationData() As DataTable
        'DB接続されているかを調べる
        If AppGlobal.DB Is Nothing Then Return Nothing
        If AppGlobal.DB.IsCreated = False Then Return Nothing

        Dim sql As String

        sql = "SELECT [ID], [パスワード], [グループ] ,"
        sql += " [担当者コード], [担当者名], [組織コード], [組織名], [役職コード], [役職名], "
        sql += " [UpdateTime], [UpdateUser]"
        sql += " FROM [ユーザー情報]"
        sql += " WHERE [ID]=" + GetSqlStringValue(IDTextbox.Text)
        sql += " ;"

        Dim dt As DataTable = Nothing
        Try
            dt = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "ユーザー情報の取得中にエラーが発生しました。", ex, sql)

            If Not dt Is Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Opens the group settings dialog for the selected group. Afterwards it reloads the group list
    ''' and reselects whatever name the dialog's textbox holds when it closes, so a group renamed
    ''' there stays selected.
    ''' </summary>
    Private Sub EditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditButton.Click
        If GroupCombobox.Text = Nothing Or GroupCombobox.SelectedIndex = -1 Then
            ShowInformationBox(Me, "グループを選択してください。")
            GroupCombobox.Select()
            Exit Sub
        End If

        Dim acg As New アカウントグループ設定old
        acg.GroupTextbox.Text = Me.GroupCombobox.Text

        ' The loaded user's ID is passed only while a record is loaded, which is when update is
        ' enabled. Otherwise an empty string is passed.
        If UpdateButton.Enabled Then
            acg.mUserID = mUserInfo.Sav_ID
        Else
            acg.mUserID = String.Empty
        End If

        acg.StartPosition = FormStartPosition.CenterParent
        acg.ShowDialog(Me)

        Dim SelStr As String = acg.GroupTextbox.Text
        acg.Dispose()

        Dim Ret As Boolean = getGroupInformationData()
        Dim CmbIndex As Integer = 0
        For CmbIndex = 0 To GroupCombobox.Items.Count - 1
            ' This is an exact, case-sensitive match. If no item matches, the list is left with
            ' nothing selected.
            If SelStr.Equals(CType(GroupCombobox.Items(CmbIndex), CodeItemInteger).Text) Then
                GroupCombobox.SelectedIndex = CmbIndex
                Exit For
            End If
        Next
    End Sub

    Private Sub ReturnButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReturnButton.Click
        Me.Close()
    End Sub

    Private Sub Form_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mIsEdit Then
            ' Answering No cancels the close and keeps the edits on screen.
            If Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False) = False Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    Private Sub UpdateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateButton.Click
        ' Runs the input check, then the confirmations, then the stale-data test, each only if the
        ' one before passed. The form is cleared after the update whether it succeeded or not, so
        ' the record must be searched again.
        Dim Res As Boolean = checkInputData(2) '更新の場合入力チェック

		If Res Then Res = checkCanUpdate()

		If Res Then Res = checkNowSaveData()

		If Res = False Then Exit Sub

		Me.Enabled = False
		Me.Cursor = Cursors.WaitCursor
		Me.UseWaitCursor = True

		Res = updateData()

		Me.UseWaitCursor = False
		Me.Cursor = Cursors.Default
		Me.Enabled = True

        If Res Then Call ShowInformationBox(Me, "ユーザー情報を更新しました。")

        clearControls()
        mIsEdit = False
    End Sub


    Private Sub InsertButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertButton.Click
        Dim Res As Boolean = checkInputData(1) '新規の場合入力チェック

        ' Confirmations run only when a record is loaded. For a blank form, checkInputData(1) is
        ' the only check before the insert.
        If Res Then
            If UpdateButton.Enabled Then
                Res = checkCanInsert()
            End If
        End If

        If Res = False Then Exit Sub

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

		Res = InsertData()

		Me.UseWaitCursor = False
		Me.Cursor = Cursors.Default
		Me.Enabled = True

        If Res Then Call ShowInformationBox(Me, "ユーザー情報を新規登録しました。")

        ' The form is cleared even after a failed insert, and the edited flag is reset because
        ' clearing changes the text.
        clearControls()
        mIsEdit = False

    End Sub

    ''' <summary>
    ''' Clears the form, shows the user list modally, then disposes of it. Always returns True.
    ''' </summary>
    Private Function loadUserInformationList() As Boolean
        clearControls()

        Dim frm As New アカウント設定_ログインユーザー表示old
        frm.StartPosition = FormStartPosition.CenterParent
        frm.ShowDialog(Me)
        frm.Dispose()

        mIsEdit = False
        Return True
    End Function

#End Region

End Class
