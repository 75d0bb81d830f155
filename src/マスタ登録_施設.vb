' Maintains one row of the facility master table as a Windows form: the user picks a district and
' facility type, enters a three-digit facility number and the contact fields, and the form
' inserts, overwrites or deletes the matching row. The row key is always the two-character
' district code followed by the three-digit number, for example "01" and "005" give "01005".
' Form_Load disables the form and Form_Shown re-enables it after clearControls has filled the
' lists, so controls are never used before their lists exist. The save and delete paths share one
' pattern: checkInputData, then a confirmation check, then a serializable transaction. The flag
' mIsEdit drives every "discard edits?" prompt, and the address lookups query the KEN_add postal
' table.
Option Compare Text

Public Class マスタ登録_施設

    '--------------------------------------------------------------------------------
    '   定　数
    '--------------------------------------------------------------------------------
    ' マスタID
    Private Const CID_MST_HOME_CLS As String = "07"             ' 施設分類マスタ
    ''' <summary>
    ''' Written into c_id on insert and required in the WHERE clause of an overwrite, so only rows
    ''' carrying this master ID can be updated here.
    ''' </summary>
    Private Const CID_MST_HOME As String = "08"                 ' 施設マスタ
    Private Const CID_MST_HOME_DEV As String = "16"             ' 施設区分マスタ
    '敬称
    Private Const HONORIFIC_SAMA As String = "様"
    Private Const HONORIFIC_DONO As String = "殿"
    Private Const HONORIFIC_ONCHU As String = "御中"
    ''' <summary>
    ''' These codes are used only as the combobox ValueMember. The database stores the honorific
    ''' text itself, which is why showHomeMasterData matches by display text.
    ''' </summary>
    Private Const HONORIFIC_SAMA_CD As Integer = 0
    Private Const HONORIFIC_DONO_CD As Integer = 1
    Private Const HONORIFIC_ONCHU_CD As Integer = 2

    '--------------------------------------------------------------------------------
    '   変数定義
    '--------------------------------------------------------------------------------
    ''' <summary>編集フラグ</summary>
    Private mIsEdit As Boolean
    ''' <summary>
    ''' Holds the district code that was selected when the district list last dropped down.
    ''' SelectionChangeCommitted compares against it to decide whether to warn and to restore the
    ''' old choice. The empty string means no earlier district, so no warning is shown.
    ''' </summary>
    Private mSav_districtCode As String

    '  敬称名称DataTabel
    Private mHonorificMaster As DataTable

    ''' <summary>
    ''' Preset facility passed by the caller. It must be at least five characters: two for the
    ''' district code, three for the facility number, and the rest for the name. Nothing means the
    ''' form opens empty.
    ''' </summary>
    Private mHomeText As String = String.Empty

    ''' <summary>
    ''' 新規作成
    ''' </summary>
    ''' <param name="frmOrner">
    ''' この画面を呼んだ画面のオブジェクト
    ''' </param>
    Public Sub New(Optional ByRef frmOrner As FormBasis = Nothing, Optional ByRef homeText As String = Nothing)
        InitializeComponent()

        ' With an owner that does not equal Nothing, the delete button is hidden. With no owner,
        ' the Equals call on Nothing throws, and the empty Catch leaves the button at its designed
        ' visibility.
        Try
            If Not (frmOrner.Equals(Nothing)) Then
                Me.DeleteButton.Visible = False
            End If
        Catch ex As Exception

        End Try

        mHomeText = homeText
    End Sub

    ''' <summary>
    ''' 画面ロード時の処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load

        '------------------------------------------------------------
        '   画面初期化
        '------------------------------------------------------------
        mIsEdit = False                                         ' 編集フラグ 初期化

        ' The form stays disabled, with a wait cursor, until Form_Shown has loaded the lists and
        ' re-enabled it.
        Call InitializeErrorBox(Me, AppGlobal.System)

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

    End Sub

    ''' <summary>
    ''' フォーム表示後の処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub Form_Shown(sender As Object, e As System.EventArgs) _
    Handles MyBase.Shown

        '------------------------------------------------------------
        '   コントロール初期化
        '------------------------------------------------------------
        Call clearControls()

        ' Splits the preset text. For example "01005Name" gives facility number "005", district
        ' "01" and name "Name". The district list is reloaded before it is searched for "01". The
        ' stored row is shown only if the key "01005" exists. Otherwise the typed name stays.
        If Not (mHomeText Is Nothing) Then

            Dim dt As DataTable
            Dim bRet As Boolean
            Dim wDistrict As String = String.Empty
            Me.HomeCodeTextbox.Text = mHomeText.Substring(2, 3)
            wDistrict = mHomeText.Substring(0, 2)

            Me.HomeNameTextbox.Text = mHomeText.Substring(5, mHomeText.Length - 5)

            bRet = getHomeClassMasterData()

            For i As Integer = 0 To Me.DistrictCombobox.Items.Count - 1
                If wDistrict.Equals(CType(Me.DistrictCombobox.Items(i), CodeItemString).Code) Then
                    Me.DistrictCombobox.SelectedIndex = i
                    Exit For
                End If
            Next

            dt = getHomeMasterData()
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Call showHomeMasterData(dt)
            End If

            Me.ZIPCodeOneTextboxNumberOnly.Select()
            ' Filling the text boxes above fires their TextChanged handlers, which set mIsEdit. It
            ' is reset here so that a freshly loaded facility does not trigger the unsaved-edits
            ' prompt.
            mIsEdit = False
        End If


        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' 画面コントロールの表示を初期化
    ''' </summary>
    Private Sub clearControls()

        ' Each panel control is first treated as a text box, then as a combobox. Controls of any
        ' other type fail both casts and are skipped by the empty Catch blocks.
        For i As Integer = 0 To EditPanel.Controls.Count - 1
            Try
                CType(EditPanel.Controls(i), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(EditPanel.Controls(i), ControlBasisCombobox).SelectedIndex = -1
                Catch exptn As Exception

                End Try

            End Try
        Next

        Dim wb As Boolean
        ' The return values are ignored. A False result (database not ready) or a query error just
        ' leaves the list empty.
        wb = getHomeClassMasterData()                                  ' 地区 一覧情報設定
        wb = getHomeDivideMasterData()                                  ' 施設区分 一覧情報設定

        '　敬称
        mHonorificMaster = New DataTable
        mHonorificMaster.Columns.Add("Code")
        mHonorificMaster.Columns.Add("Text")
        ' The three rows pair a numeric code with the honorific text. ValueMember exposes the code
        ' and DisplayMember exposes the text, while saving reads HonorificCombobox.Text.
        mHonorificMaster.Rows.Add(HONORIFIC_SAMA_CD, HONORIFIC_SAMA)
        mHonorificMaster.Rows.Add(HONORIFIC_DONO_CD, HONORIFIC_DONO)
        mHonorificMaster.Rows.Add(HONORIFIC_ONCHU_CD, HONORIFIC_ONCHU)
        Me.HonorificCombobox.DataSource = mHonorificMaster
        Me.HonorificCombobox.ValueMember = "Code"
        Me.HonorificCombobox.DisplayMember = "Text"
        Me.HonorificCombobox.SelectedIndex = -1

        Me.DistrictCombobox.Select()                                    ' 分類ボックスにフォーカスセット
        ' Clearing the boxes above raises TextChanged and sets mIsEdit, so the flag and the saved
        ' district are reset last.
        mIsEdit = False                                                 ' 編集フラグ初期化
        mSav_districtCode = String.Empty
    End Sub

    ''' <summary>
    ''' データベースから地区一覧を取得し、画面コントロールに設定する。
    ''' </summary>
    ''' <returns>
    ''' True：取得成功
    ''' False:取得失敗
    ''' </returns>
    Private Function getHomeClassMasterData() As Boolean

        '---------------------------------------------------------------
        '   コントロールクリア
        '---------------------------------------------------------------
        Me.DistrictCombobox.Items.Clear()

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        If (AppGlobal.DB Is Nothing) Then
            ' DBオブジェクト 未作成
            Return False
        End If
        ' Returns False only when the database object is missing or not created. A query failure
        ' further down still returns True, with an empty list and an error box.
        If (AppGlobal.DB.IsCreated = False) Then
            ' DBファイル 未作成
            Return False
        End If

        '------------------------------------------------------------
        '   データベース参照
        '------------------------------------------------------------
        Dim sql As String

        ' Each row becomes a CodeItemString holding the c_data text and the c_key code. Every
        ' later lookup reads the district code through .Code on the selected item.
        sql = "SELECT [c_key],[c_data] FROM [施設分類マスタ]"
        sql += " ORDER BY [c_key]ASC;"

        ' データベース 参照
        Dim dt As System.Data.DataTable = Nothing

        Try
            dt = AppGlobal.DB.GetDataTable(sql)

            Dim key As String
            Dim data As String
            For i As Integer = 0 To dt.Rows.Count - 1
                key = Me.GetString(dt.Rows(i)("c_key"))
                data = Me.GetString(dt.Rows(i)("c_data"))

                '項目追加
                Me.DistrictCombobox.Items.Add(New CodeItemString(data, key))
            Next
        Catch ex As Exception
            ' データベース 参照エラー
            Call Me.ShowErrorBox(AppGlobal.User, "施設分類マスタの情報取得中にエラーが発生しました。", ex, sql)
            ' On any failure the list is cleared completely, so a partly filled list is never left
            ' behind.
            If Not (dt Is Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If

            ' 表示クリア
            Me.DistrictCombobox.Items.Clear()
        End Try

        '------------------------------------------------------------
        '   終了
        '------------------------------------------------------------
        Me.DistrictCombobox.SelectedIndex = -1

        ' SelectedIndex is set to -1 on every path that reaches this point, so the caller must
        ' choose a district again after a reload.
        Return True
    End Function

    ''' <summary>
    ''' 施設区分コンボボックスアイテム設定
    ''' </summary>
    Private Function getHomeDivideMasterData() As Boolean
        '---------------------------------------------------------------
        '   コントロールクリア
        '---------------------------------------------------------------
        Me.HomeDivideCombobox.Items.Clear()

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        If (AppGlobal.DB Is Nothing) Then
            ' DBオブジェクト 未作成
            Return False
        End If
        ' Same contract as getHomeClassMasterData, but for the facility-type list. False means the
        ' database is not ready; a query error still returns True with an empty list.
        If (AppGlobal.DB.IsCreated = False) Then
            ' DBファイル 未作成
            Return False
        End If

        '------------------------------------------------------------
        '   データベース参照
        '------------------------------------------------------------
        Dim sql As String

        ' Rows are ordered by c_key, so the list shows types in key order with their c_data text.
        sql = "SELECT [c_key],[c_data] FROM [施設区分マスタ]"
        sql += " ORDER BY [c_key]ASC;"

        ' データベース 参照
        Dim dt As System.Data.DataTable = Nothing

        Try
            dt = AppGlobal.DB.GetDataTable(sql)

            Dim key As String
            Dim data As String
            For i As Integer = 0 To dt.Rows.Count - 1
                key = Me.GetString(dt.Rows(i)("c_key"))
                data = Me.GetString(dt.Rows(i)("c_data"))

                '項目追加
                Me.HomeDivideCombobox.Items.Add(New CodeItemString(data, key))
            Next
        Catch ex As Exception
            ' データベース 参照エラー
            Call Me.ShowErrorBox(AppGlobal.User, "施設区分マスタの情報取得中にエラーが発生しました。", ex, sql)
            If Not (dt Is Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If

            ' 表示クリア
            Me.HomeDivideCombobox.Items.Clear()
        End Try

        '------------------------------------------------------------
        '   終了
        '------------------------------------------------------------
        Me.HomeDivideCombobox.SelectedIndex = -1

        ' The type list is left with no selection. checkInputData(1) insists on one before saving.
        Return True
    End Function

    '******************************************************************************
    '   TextChanged系
    '******************************************************************************
    Private Sub HomeCodeText_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) _
    Handles HomeCodeTextbox.KeyPress

        ' Only the digits 0 to 9 and Backspace reach the box. Every other keystroke is swallowed
        ' by setting Handled.
        If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And Not e.KeyChar = vbBack Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Normalizes the facility number when focus leaves the box. Text is trimmed and zero-padded to
    ''' three digits, and anything not numeric is cleared.
    ''' </summary>
    Private Sub HomeCodeText_LostFocus(sender As Object, e As EventArgs) _
    Handles HomeCodeTextbox.LostFocus

        Me.HomeCodeTextbox.Text = Me.HomeCodeTextbox.Text.Trim

        If IsNumeric(Me.HomeCodeTextbox.Text) Then
            Try
                ' The format pads but never truncates. For example "7" becomes "007", while "1234"
                ' stays "1234" and is rejected later by the length check in checkInputData.
                Me.HomeCodeTextbox.Text = String.Format("{0,3:000}", CInt(Me.HomeCodeTextbox.Text))
            Catch ex As OverflowException
                ' Values outside the Integer range stay as typed and are rejected by the check on save.
            End Try
        Else
            ' Clearing the text here also raises TextChanged, so mIsEdit becomes True even if
            ' nothing valid was typed.
            Me.HomeCodeTextbox.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' This and the other TextChanged or SelectionChangeCommitted handlers only set mIsEdit. The
    ''' close, clear and facility-search prompts read that flag.
    ''' </summary>
    Private Sub HomeCodeText_TextChanged(sender As Object, e As System.EventArgs) _
    Handles HomeCodeTextbox.TextChanged

        mIsEdit = True

    End Sub

    Private Sub HomeNameText_TextChanged(sender As Object, e As System.EventArgs) _
    Handles HomeNameTextbox.TextChanged

        mIsEdit = True

    End Sub

    Private Sub ZIPCodeOneTextboxNumberOnly_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) _
    Handles ZIPCodeOneTextboxNumberOnly.KeyPress

        ' Same digit-and-Backspace filter as the facility number box.
        If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And Not e.KeyChar = vbBack Then
            e.Handled = True
        End If
    End Sub

    Private Sub ZIPCodeOneTextboxNumberOnly_LostFocus(sender As Object, e As EventArgs) _
    Handles ZIPCodeOneTextboxNumberOnly.LostFocus

        Me.ZIPCodeOneTextboxNumberOnly.Text = Me.ZIPCodeOneTextboxNumberOnly.Text.Trim

        ' Pads the upper postal part to three digits. For example "12" becomes "012"; values
        ' longer than three digits are left as they are.
        If IsNumeric(Me.ZIPCodeOneTextboxNumberOnly.Text) Then
            Try
                Me.ZIPCodeOneTextboxNumberOnly.Text = String.Format("{0,3:000}", CInt(Me.ZIPCodeOneTextboxNumberOnly.Text))
            Catch ex As OverflowException
                ' Values outside the Integer range stay as typed and are rejected by the check on save.
            End Try
        Else
            ' Any non-numeric leftover is dropped rather than kept.
            Me.ZIPCodeOneTextboxNumberOnly.Text = String.Empty
        End If
    End Sub

    Private Sub ZIPCodeOneTextboxNumberOnly_TextChanged(sender As Object, e As System.EventArgs) _
    Handles ZIPCodeOneTextboxNumberOnly.TextChanged

        mIsEdit = True

    End Sub

    Private Sub ZIPCodeTwoTextboxNumberOnly_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) _
    Handles ZIPCodeTwoTextboxNumberOnly.KeyPress

        ' Same digit-and-Backspace filter as the other postal box.
        If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And Not e.KeyChar = vbBack Then
            e.Handled = True
        End If
    End Sub

    Private Sub ZIPCodeTwoTextboxNumberOnly_LostFocus(sender As Object, e As EventArgs) _
    Handles ZIPCodeTwoTextboxNumberOnly.LostFocus

        Me.ZIPCodeTwoTextboxNumberOnly.Text = Me.ZIPCodeTwoTextboxNumberOnly.Text.Trim

        If IsNumeric(Me.ZIPCodeTwoTextboxNumberOnly.Text) Then
            ' Pads the lower postal part to four digits. For example "12" becomes "0012".
            Me.ZIPCodeTwoTextboxNumberOnly.Text = String.Format("{0,4:0000}", CInt(Me.ZIPCodeTwoTextboxNumberOnly.Text))
        Else
            Me.ZIPCodeTwoTextboxNumberOnly.Text = String.Empty
        End If
    End Sub

    Private Sub ZIPCodeTwoTextboxNumberOnly_TextChanged(sender As Object, e As System.EventArgs) _
    Handles ZIPCodeTwoTextboxNumberOnly.TextChanged

        mIsEdit = True

    End Sub

    ''' <summary>
    ''' Address edits count as changes for the unsaved-edits prompts.
    ''' </summary>
    Private Sub AddressOneTextbox_TextChanged(sender As Object, e As System.EventArgs) _
    Handles AddressOneTextbox.TextChanged

        mIsEdit = True

    End Sub

    Private Sub TelephoneNumberTextboxNumberOnly_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) _
    Handles TelephoneNumberTextboxNumberOnly.KeyPress

        ' Unlike the other number fields, the phone box also admits hyphen.
        If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And
           Not e.KeyChar = "-"c And
           Not e.KeyChar = vbBack Then
            ' A rejected keystroke is marked handled so it never reaches the text box.
            e.Handled = True
        End If

    End Sub

    Private Sub TelephoneNumberTextboxNumberOnly_TextChanged(sender As Object, e As System.EventArgs) _
    Handles TelephoneNumberTextboxNumberOnly.TextChanged

        mIsEdit = True
    End Sub

    ''' <summary>
    ''' The absentee-vote manager text is saved together with the phone number in c_seki, so edits
    ''' here also count as changes.
    ''' </summary>
    Private Sub VoteManagerTextbox_TextChanged(sender As Object, e As System.EventArgs) _
    Handles VoteManagerTextbox.TextChanged

        mIsEdit = True

    End Sub

    ''' <summary>
    ''' 画面を閉じる
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub ExitButton_Click(sender As System.Object, e As System.EventArgs) _
    Handles ExitButton.Click

        ' Closing goes through Form_FormClosing, so unsaved edits still trigger the confirmation
        ' there.
        Me.Close()

    End Sub

    ''' <summary>
    ''' 閉じるときに発生
    ''' </summary>
    Private Sub Form_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) _
    Handles MyBase.FormClosing

        '------------------------------------------------------------
        '   編集中の場合、中断確認を行う
        '------------------------------------------------------------
        If (mIsEdit = True) Then
            Dim result As Boolean

            ' ダイアログ表示
            result = Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False)

            ' A False answer cancels the close. With mIsEdit False the form closes without asking.
            If (result = False) Then
                ' 「いいえ(NO)」の場合、クローズ中断
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' クリア
    ''' </summary>
    Private Sub ClearButton_Click(sender As System.Object, e As System.EventArgs) _
    Handles ClearButton.Click

        ' Clearing discards the input only after confirmation when mIsEdit is set. clearControls
        ' then reloads both lists from the database.
        If (mIsEdit = True) Then

            Dim result As Boolean

            result = Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面をクリアしますか？", False)
            If (result = False) Then
                Exit Sub
            End If
        End If

        'コントロールクリア
        Call clearControls()
    End Sub

    ''' <summary>
    ''' 施設番号自動発行
    ''' </summary>
    Private Sub AutoNumberButton_Click(sender As System.Object, e As System.EventArgs) _
    Handles AutoNumberButton.Click
        ' Finds the highest facility number already stored for the selected district and proposes
        ' the next one.
        Dim key As String
        Dim result As Boolean

        Dim maxNo As Integer

        ' checkInputData(3) requires only a selected district that still exists in the district
        ' master, so the facility number box may be empty here.
        result = checkInputData(3)

        If (result = False) Then
            Exit Sub
        End If
        ' The district check above guarantees a selected item, so the cast cannot see Nothing
        ' here.
        key = CType(Me.DistrictCombobox.SelectedItem, CodeItemString).Code

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        If (AppGlobal.DB Is Nothing) Then
            ' DBオブジェクト 未作成
            Exit Sub
        End If
        If (AppGlobal.DB.IsCreated = False) Then
            ' DBファイル 未作成
            Exit Sub
        End If

        '------------------------------------------------------------
        '   データベース参照
        '------------------------------------------------------------
        Dim sql As String

        ' c_skey holds district code plus number, so the maximum within one district is also its
        ' highest number. For example a maximum of "01042" gives 42.
        sql = "SELECT MAX([c_skey]) AS [SKEY_MAX] FROM [施設マスタ]"
        sql = sql & " WHERE [c_key]=" & Me.GetSqlStringValue(key)
        sql = sql & " ;"

        '  データベース参照
        Dim dt As System.Data.DataTable = Nothing

        Try
            dt = AppGlobal.DB.GetDataTable(sql)

            ' An aggregate over no matching rows still returns one row whose value is NULL. Both
            ' an empty table and a non-numeric value start numbering from zero.
            If (dt.Rows.Count < 1) Then
                maxNo = 0
            Else
                Dim str As String = Me.GetString(dt.Rows(0)("SKEY_MAX"))

                If IsNumeric(str) Then
                    ' Characters 3 to 5 of the key are the facility number. For "01042",
                    ' Substring(2, 3) is "042", which gives 42.
                    maxNo = CInt(Me.GetString(dt.Rows(0)("SKEY_MAX")).Substring(2, 3))
                Else
                    maxNo = 0
                End If
            End If

            ' Numbering stops at 999 because the number field holds only three digits. The box is
            ' emptied so the user types a number by hand.
            If maxNo = 999 Then
                Me.ShowInformationBox(Me, "該当の地区は施設番号が999まで登録されています。↓自動発番はできません。")
                Me.HomeCodeTextbox.Text = Nothing
                Me.HomeCodeTextbox.Select()
                dt.Dispose()
                dt = Nothing
                Return
            End If

            maxNo = maxNo + 1
            ' The next number is zero-padded. For example 42 + 1 gives "043", ready for the
            ' length-3 check on save.
            Me.HomeCodeTextbox.Text = String.Format("{0,3:000}", maxNo)

        Catch ex As Exception
            '  データベース参照エラー
            Call Me.ShowErrorBox(AppGlobal.User, "施設マスタの情報取得中にエラーが発生しました。", ex, sql)
            If Not (dt Is Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If
            Me.HomeCodeTextbox.Text = Nothing
            Return
        End Try
        ' The table is disposed here on the success path. The 999 path and the error path dispose
        ' it before returning.
        dt.Dispose()
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the facility identified by the selected district and the facility number, after
    ''' validation, an existence check, a vote-information check and a confirmation.
    ''' </summary>
    Private Sub DeleteButton_Click(sender As System.Object, e As System.EventArgs) _
    Handles DeleteButton.Click

        Dim result As Boolean

        '------------------------------------------------------------
        '   入力チェック
        '------------------------------------------------------------
        result = checkInputData(2)
        ' checkInputData(2) already verifies existence and vote links, and also displays the
        ' stored record. checkCanDelete asks for confirmation and then repeats both database
        ' checks.
        If (result = True) Then
            result = checkCanDelete()
        End If

        If (result = False) Then
            ' チェックエラー
            Exit Sub
        End If

        '------------------------------------------------------------
        '   更新中
        '------------------------------------------------------------
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        ' The form stays disabled during the transaction so no second click can start another
        ' delete.
        result = Me.deleteHomeMaster()

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        If (result = True) Then
            Me.ShowInformationBox(Me, "施設情報を削除しました。")
        End If

        ' The form is cleared whether or not the delete succeeded. Any error was already reported
        ' inside deleteHomeMaster.
        Call Me.clearControls()
        mIsEdit = False
    End Sub

    ''' <summary>
    ''' 入力内容チェック
    ''' </summary>
    Private Function checkInputData(ByVal cKbn As Integer) As Boolean
        ' cKbn  1:登録
        '       2:削除時
        '       3:自動発番時
        Dim dtTmp As DataTable  '郵便番号検索用一時テーブル
        ' cKbn selects the rule set: 1 for save, 2 for delete, 3 for auto-numbering, and 4 applies
        ' only the postal-format checks. Every field is trimmed along the way whatever the mode.
        Dim work As String
        Dim work2 As String
        Dim resultFlgReturn1 As Boolean
        Dim resultFlgReturn2 As Boolean

        ' Every mode except 4 needs a district. The Text check treats a blank display as no
        ' selection.
        If Not (cKbn = 4) Then
            work = Me.DistrictCombobox.Text.Trim                '分類
            If (work.Length < 1) Then
                Me.ShowInformationBox(Me, "地区を選択してください。")
                Me.DistrictCombobox.Select()
                Return False
            End If
        End If

        ' A facility type is required only for saving, because delete and auto-numbering never
        ' touch c_scd.
        If ((cKbn = 1)) Then
            work = Me.HomeDivideCombobox.Text.Trim                '区分分類
            If (work.Length < 1) Then
                Me.ShowInformationBox(Me, "施設区分を選択してください。")
                Me.HomeDivideCombobox.Select()
                Return False
            End If
        End If

        '施設番号
        Me.HomeCodeTextbox.Text = Me.HomeCodeTextbox.Text.Trim

        ' Save and delete need exactly three digits. For example "42" fails, while "042" passes;
        ' the regex finds any non-digit character.
        If (cKbn = 1) Or (cKbn = 2) Then
            work = Me.HomeCodeTextbox.Text                   '施設番号
            If (work.Length < 1) Then
                Me.ShowInformationBox(Me, "施設番号を入力してください。")
                Me.HomeCodeTextbox.Select()
                Return False


            ElseIf (work.Length <> 3) Or (System.Text.RegularExpressions.Regex.IsMatch(work, "[^0-9]+")) Then
                ' The number here is either too short or too long, or it contains a non-digit
                ' character.
                Me.ShowInformationBox(Me, "施設番号を正しく入力してください。")
                Me.HomeCodeTextbox.Select()
                Return False
            End If
        End If

        '施設名称
        Me.HomeNameTextbox.Text = Me.HomeNameTextbox.Text.Trim
        work = Me.HomeNameTextbox.Text
        ' A facility name is required only when saving; deleting works from the key alone.
        If (cKbn = 1) And (work.Length < 1) Then
            Me.ShowInformationBox(Me, "施設名を入力してください。")
            Me.HomeNameTextbox.Select()
            Return False
        End If

        '郵便番号１	
        Me.ZIPCodeOneTextboxNumberOnly.Text = Me.ZIPCodeOneTextboxNumberOnly.Text.Trim
        work = Me.ZIPCodeOneTextboxNumberOnly.Text
        ' The upper postal part may be empty. When present it must be exactly three digits, in
        ' modes 1 and 4.
        If ((cKbn = 1) Or (cKbn = 4)) And (work.Length > 0) And ((work.Length <> 3) Or System.Text.RegularExpressions.Regex.IsMatch(work, "[^0-9]+")) Then
            Me.ShowInformationBox(Me, "郵便番号上３桁を正しく入力してください。")
            Me.ZIPCodeOneTextboxNumberOnly.Select()
            Return False
        End If

        '郵便番号２
        Me.ZIPCodeTwoTextboxNumberOnly.Text = Me.ZIPCodeTwoTextboxNumberOnly.Text.Trim
        work = Me.ZIPCodeTwoTextboxNumberOnly.Text
        ' The lower postal part follows the same rule as the upper part but needs four digits.
        If ((cKbn = 1) Or (cKbn = 4)) And (work.Length > 0) And ((work.Length <> 4) Or System.Text.RegularExpressions.Regex.IsMatch(work, "[^0-9]+")) Then
            Me.ShowInformationBox(Me, "郵便番号下４桁を正しく入力してください。")
            Me.ZIPCodeTwoTextboxNumberOnly.Select()
            Return False
        End If

        '郵便番号チェック
        If (cKbn = 1) Then
            work = Me.ZIPCodeOneTextboxNumberOnly.Text
            work2 = Me.ZIPCodeTwoTextboxNumberOnly.Text
            ' A partial postal code would be stored as three digits in c_ad1, so saving needs both
            ' parts or neither.
            If ((work.Length < 1) And (work2.Length > 0)) Or ((work.Length > 0) And (work2.Length < 1)) Then
                Me.ShowInformationBox(Me, "郵便番号の一方のみの入力はできません。")
                Me.ZIPCodeOneTextboxNumberOnly.Select()
                Return False
            End If
        End If

        '住所１
        Me.AddressOneTextbox.Text = Me.AddressOneTextbox.Text.Trim


        '電話番号
        Me.TelephoneNumberTextboxNumberOnly.Text = Me.TelephoneNumberTextboxNumberOnly.Text.Trim
        ' The phone number is checked only when saving, and an empty value is allowed.
        work = Me.TelephoneNumberTextboxNumberOnly.Text
        ' Only digits and hyphens are allowed.
        If (cKbn = 1) And (work.Length > 0) And (System.Text.RegularExpressions.Regex.IsMatch(work, "[^0-9-]+")) Then
            Me.ShowInformationBox(Me, "電話番号を正しく入力してください。")
            Me.TelephoneNumberTextboxNumberOnly.Select()
            Return False
        End If

        '不在者投票管理者
        Me.VoteManagerTextbox.Text = Me.VoteManagerTextbox.Text.Trim

        dtTmp = Nothing

        '該当データ存在確認
        If (cKbn = 2) Then
            ' For delete, the record must still exist. It is then shown on screen so the
            ' confirmation that follows refers to visible data.
            dtTmp = Me.getHomeMasterData()
            If dtTmp Is Nothing OrElse dtTmp.Rows.Count < 1 Then
                Me.ShowInformationBox(Me, "該当する施設は、未登録または既に削除されています。")
                Me.HomeCodeTextbox.Select()
                Return False

            Else
                ' Loading the record into the controls overwrites anything the user typed in the
                ' other fields.
                Me.showHomeMasterData(dtTmp)
            End If
        End If

        '投票情報チェック 存在する場合処理中止
        If (cKbn = 2) Then
            ' A facility still referenced as an absentee facility in the vote information table
            ' may not be deleted.
            dtTmp = Me.checkVoteInformationData()
            ' Nothing here means the database was unavailable or the query failed, which blocks
            ' the delete.
            If dtTmp Is Nothing Then Return False
            If Not dtTmp Is Nothing AndAlso dtTmp.Rows.Count > 0 Then
                Me.ShowInformationBox(Me, "該当する施設は、投票情報に不在施設として登録されています。")
                Me.HomeCodeTextbox.Select()
                Return False
            End If
        End If


        '地区区分チェック
        If (cKbn = 1) Or (cKbn = 3) Then
            ' Confirms the chosen district still exists in the district master. Nothing (database
            ' unavailable or query error) skips this check, because only an empty result is
            ' treated as a change.
            dtTmp = Me.checkHomeClassMasterData()
            ' When the district has been removed since the list was loaded, the list is reloaded
            ' and the selection is lost, forcing a new choice.
            If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count < 1 Then
                Me.ShowInformationBox(Me, "既に地区情報が変更されています。")

                resultFlgReturn1 = getHomeClassMasterData()
                Me.DistrictCombobox.Select()
                Return False
            End If
        End If

        '施設区分チェック
        If (cKbn = 1) Then
            ' Same guard for the facility type, on save only. An empty result reloads the type
            ' list.
            dtTmp = Me.checkHomeDivideMasterData()
            If dtTmp IsNot Nothing AndAlso dtTmp.Rows.Count < 1 Then
                Me.ShowInformationBox(Me, "既に施設区分情報が変更されています。")

                resultFlgReturn2 = getHomeDivideMasterData()
                Me.HomeDivideCombobox.Select()
                Return False
            End If
        End If

        ' True means every rule for the requested mode passed. For mode 2 the stored record is now
        ' on screen.
        Return True
    End Function

    ''' <summary>
    ''' 施設マスタから該当データを取得
    ''' </summary>
    Private Function getHomeMasterData() As DataTable
        ' Returns the master row for the selected district plus the typed facility number. The
        ' result is Nothing when the database is unavailable or the query fails, and an empty
        ' table when there is no such row.
        Dim key As String

        ' A district must be selected before this call, because the code is read from the selected
        ' item.
        key = CType(Me.DistrictCombobox.SelectedItem, CodeItemString).Code

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        If (AppGlobal.DB Is Nothing) Then
            ' DBオブジェクト 未作成
            Return Nothing
        End If
        ' Nothing from here tells callers to skip or fail. checkCanUpdate then treats the facility
        ' as new.
        If (AppGlobal.DB.IsCreated = False) Then
            ' DBファイル 未作成
            Return Nothing
        End If

        '------------------------------------------------------------
        '   データベース参照
        '------------------------------------------------------------
        Dim sql As String

        ' These are exactly the columns that showHomeMasterData reads back into the controls.
        sql = "SELECT [c_key], [c_skey], [c_data] , [c_swk],"
        sql = sql & " [c_ad], [c_seki], [c_scd], [c_ad1] "
        sql = sql & " FROM [施設マスタ]"
        ' The key is the district code joined to the facility number. For example "01" and "005"
        ' match c_skey "01005".
        sql = sql & " WHERE [c_skey]=" & Me.GetSqlStringValue(key & Me.HomeCodeTextbox.Text)
        sql = sql & " ;"

        ' データベース 参照
        Dim dt As DataTable = Nothing

        ' A query failure shows an error box and leaves dt as Nothing, since the failed call never
        ' assigned it.
        Try
            dt = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ' データベース 参照エラー
            Call Me.ShowErrorBox(AppGlobal.User, "施設マスタの情報取得中にエラーが発生しました。", ex, sql)

            If Not (dt Is Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If

        End Try

        ' Callers must check for both Nothing and zero rows before reading row 0.
        Return dt
    End Function

    ''' <summary>
    ''' テーブルから取得したデータを元に画面に施設情報を表示
    ''' </summary>
    Private Function showHomeMasterData(ByVal wTable As System.Data.DataTable) As Boolean
        ' Loads the first row of the table into every control. The table must have at least one
        ' row and the columns selected by getHomeMasterData.
        Dim getResult As String
        Dim wWork() As String
        Dim wChar As String
        Dim wTasuki() As String
        Dim wTasukiChar As String
        Dim i As Integer

        ' The district is matched by code. When the code is not in the list, the current selection
        ' stays.
        getResult = Me.GetString(wTable.Rows(0)("c_key"))

        ' 地区 選択
        For i = 0 To Me.DistrictCombobox.Items.Count - 1
            If getResult.Equals(CType(Me.DistrictCombobox.Items(i), CodeItemString).Code) Then
                Me.DistrictCombobox.SelectedIndex = i
                Exit For
            End If
        Next

        ' データ 表示
        getResult = Me.GetString(wTable.Rows(0)("c_scd"))
        ' The facility type is matched against c_scd the same way.
        For i = 0 To Me.HomeDivideCombobox.Items.Count - 1
            If getResult.Equals(CType(Me.HomeDivideCombobox.Items(i), CodeItemString).Code) Then
                Me.HomeDivideCombobox.SelectedIndex = i
                Exit For
            End If
        Next

        ' c_skey must be at least five characters. Its last three (for example "005" from "01005")
        ' become the facility number.
        getResult = Me.GetString(wTable.Rows(0)("c_skey"))
        Me.HomeCodeTextbox.Text = getResult.Substring(2, 3)
        Me.HomeNameTextbox.Text = Me.GetString(wTable.Rows(0)("c_data"))

        getResult = Me.GetString(wTable.Rows(0)("c_ad1"))
        ' c_ad1 holds the seven postal digits written on save, split 3 + 4. For example "1234567"
        ' gives "123" and "4567"; anything shorter clears both boxes.
        If (getResult.Length > 6) Then
            Me.ZIPCodeOneTextboxNumberOnly.Text = getResult.Substring(0, 3)
            Me.ZIPCodeTwoTextboxNumberOnly.Text = getResult.Substring(3, 4)
        Else
            Me.ZIPCodeOneTextboxNumberOnly.Text = String.Empty
            Me.ZIPCodeTwoTextboxNumberOnly.Text = String.Empty
        End If
        Me.AddressOneTextbox.Text = Me.GetString(wTable.Rows(0)("c_ad"))


        ' 電話番号・不在者投票管理者設定
        getResult = Me.GetString(wTable.Rows(0)("c_seki"))

        ' c_seki is saved as phone + full-width space + manager. The half-width space split below
        ' is a second reading for values without the full-width space.
        wTasukiChar = "　"
        wChar = " "

        ' 全角スペースで分割する
        wTasuki = Split(getResult, wTasukiChar, 2)
        ' Split returns one element when the separator is absent. The resize guarantees index 1
        ' exists, and that element is Nothing until replaced with an empty string.
        ReDim Preserve wTasuki(1)
        If (wTasuki(0) Is Nothing) Then
            wTasuki(0) = String.Empty
        Else
            wTasuki(0) = Trim(wTasuki(0))
        End If
        If (wTasuki(1) Is Nothing) Then
            wTasuki(1) = String.Empty
        Else
            wTasuki(1) = Trim(wTasuki(1))
        End If

        ' 半角スペースで分割する
        wWork = Split(getResult, wChar, 2)
        ' Same padding as above, for the half-width split.
        ReDim Preserve wWork(1)
        If (wWork(0) Is Nothing) Then
            wWork(0) = String.Empty
        Else
            wWork(0) = Trim(wWork(0))
        End If
        If (wWork(1) Is Nothing) Then
            wWork(1) = String.Empty
        Else
            wWork(1) = Trim(wWork(1))
        End If

        ' 前半の頭に電話番号が含まれているかチェック
        If (wTasuki(0).Length > 0 And System.Text.RegularExpressions.Regex.IsMatch(wTasuki(0), "^[0-9-]+")) Then
            ' Only the start of the part is tested, so any part beginning with a digit or hyphen
            ' is taken whole as the phone. For example "012-345-6789" passes.
            Me.TelephoneNumberTextboxNumberOnly.Text = wTasuki(0)
        ElseIf (wWork(0).Length > 0 And System.Text.RegularExpressions.Regex.IsMatch(wWork(0), "^[0-9-]+")) Then
            Me.TelephoneNumberTextboxNumberOnly.Text = wWork(0)
        Else
            Me.TelephoneNumberTextboxNumberOnly.Text = String.Empty
        End If

        ' スペース以降の文字列が存在する場合、そちらを優先
        If (wTasuki(1).Length > 0) Then
            Me.VoteManagerTextbox.Text = wTasuki(1)
        ElseIf (wWork(1).Length > 0) Then
            Me.VoteManagerTextbox.Text = wWork(1)
        ElseIf (Me.TelephoneNumberTextboxNumberOnly.Text = String.Empty And wTasuki(0).Length > 0) Then
            ' With no separator and no leading digit, the whole value is the manager. For example
            ' "X" gives an empty phone and manager "X".
            Me.VoteManagerTextbox.Text = wTasuki(0)
        ElseIf (Me.TelephoneNumberTextboxNumberOnly.Text = String.Empty And wWork(0).Length > 0) Then
            Me.VoteManagerTextbox.Text = wWork(0)
        Else
            Me.VoteManagerTextbox.Text = String.Empty
        End If

        ' 敬称
        getResult = Me.GetString(wTable.Rows(0)("c_swk"))
        ' c_swk stores the honorific text, so matching uses each item's display text. For example
        ' a stored value equal to the first item's text selects index 0.
        For i = 0 To Me.HonorificCombobox.Items.Count - 1
            If getResult = Me.HonorificCombobox.GetItemText(Me.HonorificCombobox.Items(i)) Then
                Me.HonorificCombobox.SelectedIndex = i
                Exit For
            End If
            ' This runs only when the last item was also not matched. It leaves the stored value
            ' as free text with no list selection.
            If i = Me.HonorificCombobox.Items.Count - 1 Then
                Me.HonorificCombobox.SelectedIndex = -1
                Me.HonorificCombobox.Text = getResult
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' 投票情報の検索　重複施設登録のチェック用
    ''' </summary>
    Private Function checkVoteInformationData() As System.Data.DataTable
        ' Looks for vote information rows whose absentee facility number equals the district plus
        ' facility key. The result is Nothing on database failure and an empty table when there
        ' are no links.
        Dim key As String

        ' As in the other lookups, a district must be selected before this call.
        key = CType(Me.DistrictCombobox.SelectedItem, CodeItemString).Code

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        If (AppGlobal.DB Is Nothing) Then
            ' DBオブジェクト 未作成
            Return Nothing
        End If
        If (AppGlobal.DB.IsCreated = False) Then
            ' DBファイル 未作成
            Return Nothing
        End If

        '------------------------------------------------------------
        '   データベース参照
        '------------------------------------------------------------
        Dim sql As String

        ' Only existence matters, so the query selects just the key column.
        sql = "SELECT [不在施設番号] FROM [投票情報]"
        sql = sql & " WHERE [不在施設番号]=" & Me.GetSqlStringValue(key & Me.HomeCodeTextbox.Text)
        sql = sql & " ;"

        ' データベース 参照
        Dim dt As DataTable = Nothing

        Try
            dt = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ' データベース 参照エラー
            Call Me.ShowErrorBox(AppGlobal.User, "投票情報の取得中にエラーが発生しました。", ex, sql)

            If Not (dt Is Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If

        End Try

        ' Callers treat Nothing as failure and any row as a reason to refuse deletion.
        Return dt
    End Function

    ''' <summary>
    ''' 地区名変更チェック
    ''' </summary>
    Private Function checkHomeClassMasterData() As System.Data.DataTable
        ' Checks whether the selected district code still exists. An empty table means it
        ' disappeared after the list was filled, and Nothing means the database was unavailable or
        ' the query failed.
        Dim key As String
        ' The district must be selected before this call.
        key = CType(Me.DistrictCombobox.SelectedItem, CodeItemString).Code

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        If (AppGlobal.DB Is Nothing) Then
            ' DBオブジェクト 未作成
            Return Nothing
        End If
        If (AppGlobal.DB.IsCreated = False) Then
            ' DBファイル 未作成
            Return Nothing
        End If

        '------------------------------------------------------------
        '   データベース参照
        '------------------------------------------------------------
        Dim sql As String

        ' Filtering on c_key alone is enough, because the list was built from the same column.
        sql = "SELECT [c_key] FROM [施設分類マスタ]"
        sql = sql & " WHERE [c_key]=" & Me.GetSqlStringValue(key)
        sql = sql & " ;"

        ' データベース 参照
        Dim dt As DataTable = Nothing

        Try
            dt = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ' データベース 参照エラー
            Call Me.ShowErrorBox(AppGlobal.User, "施設分類マスタ情報の取得中にエラーが発生しました。", ex, sql)

            If Not (dt Is Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If

        End Try

        ' Callers act only on an empty table. A Nothing result lets validation continue.
        Return dt
    End Function

    ''' <summary>
    ''' 地区区分名称変更チェック
    ''' </summary>
    Private Function checkHomeDivideMasterData() As System.Data.DataTable
        ' Mirrors checkHomeDivideMasterData's district counterpart for facility types. It requires
        ' a selected type; an empty table means the type was removed.
        Dim key As String
        ' A facility type must be selected before this call.
        key = CType(Me.HomeDivideCombobox.SelectedItem, CodeItemString).Code

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        If (AppGlobal.DB Is Nothing) Then
            ' DBオブジェクト 未作成
            Return Nothing
        End If
        If (AppGlobal.DB.IsCreated = False) Then
            ' DBファイル 未作成
            Return Nothing
        End If

        '------------------------------------------------------------
        '   データベース参照
        '------------------------------------------------------------
        Dim sql As String

        ' The type code is checked against the same table that filled the list.
        sql = "SELECT [c_key] FROM [施設区分マスタ]"
        sql = sql & " WHERE [c_key]=" & Me.GetSqlStringValue(key)
        sql = sql & " ;"

        ' データベース 参照
        Dim dt As DataTable = Nothing

        Try
            dt = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ' データベース 参照エラー
            Call Me.ShowErrorBox(AppGlobal.User, "施設区分マスタ情報の取得中にエラーが発生しました。", ex, sql)

            If Not (dt Is Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If

        End Try

        ' An empty table makes the caller reload the type list and abort.
        Return dt
    End Function

    ''' <summary>
    ''' 削除処理前の確認
    ''' </summary>
    Private Function checkCanDelete() As Boolean
        ' Confirms the delete with the user and then rechecks, at this later moment, that the row
        ' exists and has no vote links.
        Dim dt As DataTable = Nothing
        Dim result As Boolean
        ' The question comes before the database checks, so a No answer costs no query.
        result = Me.ShowQuestionBox(Me, "該当する施設を削除します。↓削除して宜しいですか？", False)
        If (result = False) Then
            Return False
        End If

        'マスタデータの存在チェック
        dt = Nothing
        ' The row is looked up again because time may have passed since checkInputData saw it.
        dt = Me.getHomeMasterData()
        If dt Is Nothing OrElse dt.Rows.Count < 1 Then
            Me.ShowInformationBox(Me, "該当する施設は、未登録または既に削除されています。")
            Me.HomeCodeTextbox.Select()
            Return False
        End If

        '投票情報チェック
        dt = Me.checkVoteInformationData()
        ' A database failure blocks the delete just like an existing vote link.
        If dt Is Nothing Then Return False
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            Me.ShowInformationBox(Me, "該当する施設は、投票情報に不在施設として登録されています。")
            Me.HomeCodeTextbox.Select()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' DB 施設マスタから該当データ削除
    ''' </summary>
    Private Function deleteHomeMaster() As Boolean
        ' Deletes the row by key inside a serializable transaction. It returns True only when
        ' every command removed exactly one row and the commit succeeded.
        Dim result As Boolean
        Dim sql As String
        Dim getkey As String
        Dim cmd As System.Data.Common.DbCommand()
        Dim txn As System.Data.Common.DbTransaction() = Nothing
        ' cnt holds the affected-row count of the last executed command.
        Dim cnt As Integer

        '------------------------------------------------------------
        '   初期処理
        '------------------------------------------------------------
        result = True
        ' Read before the transaction starts, so a missing selection fails before any connection
        ' is opened.
        getkey = CType(Me.DistrictCombobox.SelectedItem, CodeItemString).Code
        cmd = Nothing

        '------------------------------------------------------------
        '   削除SQL作成
        '------------------------------------------------------------
        sql = "DELETE FROM [施設マスタ] "
        ' Only c_skey is matched. It already contains the district code.
        sql = sql & " WHERE [c_skey]=" & Me.GetSqlStringValue(getkey & Me.HomeCodeTextbox.Text)
        sql = sql & " ;"

        ' データベース 削除
        Try
            '------------------------------------------------------------
            '   トランザクション　開始
            '------------------------------------------------------------
            AppGlobal.DB.OpenConnection(False)
            ' The database layer returns arrays of transactions and commands that are paired by
            ' index. The command array must be at least as long as the transaction array.
            txn = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            cmd = AppGlobal.DB.GetDataCommand()

            ' Each command is bound to its own transaction before anything runs.
            For i As Integer = 0 To txn.Length - 1
                cmd(i).Transaction = txn(i)
            Next
            '------------------------------------------------------------
            '   データベースの更新
            '------------------------------------------------------------
            For i As Integer = 0 To txn.Length - 1
                ' The same DELETE runs on every command and transaction pair in order.
                cnt = AppGlobal.DB.ExecuteCommandSql(cmd(i), sql)
                ' Exactly one row must be affected. Zero means the row already vanished, and any
                ' other count counts as failure.
                result = (cnt = 1)

                If (result = False) Then
                    Dim msg As String
                    ' A count of zero gets a message suggesting the row was already deleted
                    ' elsewhere.
                    If cnt < 1 Then
                        msg = "施設情報が既に削除されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                    Else
                        msg = "施設情報を削除できませんでした。"
                    End If


                    ' Stopping at the first failure leaves result False, so every transaction is
                    ' rolled back below.
                    Me.ShowErrorBox(AppGlobal.User, msg, Nothing, cmd(i))
                    Exit For
                End If
            Next
        Catch ex As MessageDialogErrorException
            Call Me.ShowErrorBox(AppGlobal.User, "施設情報の削除中にエラーが発生しました。", ex, sql)
            result = False

        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "削除中にエラーが発生しました。", ex, sql)
            result = False
        End Try

        '------------------------------------------------------------
        '   トランザクション　終了
        '------------------------------------------------------------
        Try
            ' A single result decides for all transactions: all commit on success, all roll back
            ' otherwise. txn is Nothing when opening failed before the transactions existed.
            If txn IsNot Nothing Then
                For i As Integer = 0 To txn.Length - 1
                    If result = True Then
                        txn(i).Commit()
                    Else
                        txn(i).Rollback()
                    End If
                Next
            End If


        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "削除処理中にエラーが発生しました。", ex)
            result = False
        End Try

        '------------------------------------------------------------
        '   終了処理
        '------------------------------------------------------------
        If AppGlobal.DB.IsOpened Then
            ' The connection is closed only when it is actually open, which covers failures that
            ' happen before or after it is opened.
            AppGlobal.DB.CloseConnection(False)
        End If

        ' Commands and transactions are disposed element by element, whatever the outcome.
        If Not (cmd Is Nothing) Then
            For i As Integer = 0 To cmd.Length - 1
                cmd(i).Dispose()
                cmd(i) = Nothing
            Next
            cmd = Nothing
        End If

        If Not (txn Is Nothing) Then
            For i As Integer = 0 To txn.Length - 1
                txn(i).Dispose()
                txn(i) = Nothing
            Next
            txn = Nothing
        End If

        Return result
    End Function

    ''' <summary>
    ''' Saves the form: it validates, asks whether to insert or overwrite, runs the matching
    ''' transaction, reports the result and clears the form.
    ''' </summary>
    Private Sub UpdateButton_Click(sender As System.Object, e As System.EventArgs) _
    Handles UpdateButton.Click

        Dim wKbn As Integer
        Dim result As Boolean

        '------------------------------------------------------------
        '   入力チェック
        '------------------------------------------------------------
        result = checkInputData(1)
        ' checkCanUpdate sets wKbn through its ByRef parameter, but only when validation passed.
        ' Otherwise wKbn keeps its default 0 and is never used.
        If (result = True) Then
            ' wKbn is 0 when no row exists for the key (insert) and 1 when one exists (overwrite).
            result = checkCanUpdate(wKbn)
        End If

        If (result = False) Then
            ' チェックエラー
            Exit Sub
        End If

        '------------------------------------------------------------
        '   更新中
        '------------------------------------------------------------
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        ' The form stays disabled while the database work runs, so no second click can fire.
        If (wKbn = 0) Then
            result = Me.insertHomeMaster()
        Else
            result = Me.updateHomeMaster()
        End If

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        If (result = True) Then
            If (wKbn = 0) Then
                Me.ShowInformationBox(Me, "施設情報を追加しました。")
            Else

                Me.ShowInformationBox(Me, "施設情報を更新しました。")
            End If
        End If

        ' The form is cleared after every save attempt, whether or not it succeeded. The database
        ' functions report their own errors.
        Call Me.clearControls()
        mIsEdit = False
    End Sub

    ''' <summary>
    ''' 入力情報内容チェック
    ''' </summary>
    ''' <param name="wKbn">0:新規登録 1:上書き更新</param>
    Private Function checkCanUpdate(ByRef wKbn As Integer) As Boolean
        ' Decides between insert and overwrite by looking the key up. It asks the matching
        ' confirmation and rechecks that the district and type still exist.
        Dim wMessage As String
        Dim result As Boolean
        Dim dt As DataTable = Nothing
        Dim resultZoneCheck As Boolean
        Dim resultDevideCheck As Boolean

        'マスタデータの存在チェック
        dt = Me.getHomeMasterData()
        ' A failed lookup (Nothing) is treated like a missing row, so the facility is offered as a
        ' new registration.
        If dt Is Nothing OrElse dt.Rows.Count < 1 Then
            wKbn = 0
            wMessage = "該当の地区・施設番号で施設を新規登録します。↓登録して宜しいですか？"
        Else
            wKbn = 1
            wMessage = "該当の地区・施設番号で登録済みの施設を上書き更新します。↓更新して宜しいですか？"
        End If

        ' The third argument is True here, unlike the other questions in this form.
        result = Me.ShowQuestionBox(Me, wMessage, True)
        If (result = False) Then
            Return False
        End If

        '新規登録可能性チェック
        If (wKbn = 0) And (Me.HomeCodeTextbox.Text = "999") Then
            ' A new facility numbered 999 makes auto-numbering stop for this district, because
            ' AutoNumberButton refuses to go past 999.
            result = Me.ShowQuestionBox(Me, "該当の地区の施設番号が999に達しています。↓登録後は該当地区での自動発番機能は使用できません。↓登録して宜しいですか？", False)
            If (result = False) Then
                Return False
            End If
        End If

        ' Re-runs the district and type existence checks right before writing. Either failure
        ' reloads the affected list and aborts.
        dt = checkHomeClassMasterData()
        If dt IsNot Nothing AndAlso dt.Rows.Count < 1 Then
            Me.ShowInformationBox(Me, "既に地区情報が変更されています。")
            resultZoneCheck = getHomeClassMasterData()
            Me.DistrictCombobox.Select()
            Return False
        End If

        ' An empty table means the selected facility type was removed. The type list is reloaded
        ' and the save stops.
        dt = checkHomeDivideMasterData()
        If dt IsNot Nothing AndAlso dt.Rows.Count < 1 Then
            Me.ShowInformationBox(Me, "既に施設区分情報が変更されています。")
            resultDevideCheck = getHomeDivideMasterData()
            Me.HomeDivideCombobox.Select()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' DB 施設情報テーブルへの新規登録
    ''' </summary>
    Private Function insertHomeMaster() As Boolean
        ' Inserts a new facility row inside a serializable transaction. It returns True only when
        ' every command inserted exactly one row and the commit succeeded.
        Dim result As Boolean
        Dim sql As String
        Dim getKeyHome As String
        Dim getKeyHomeDevide As String

        '------------------------------------------------------------
        '   初期処理
        '------------------------------------------------------------
        result = True
        ' Both selections were verified by checkInputData(1), so the casts see selected items
        ' here.
        getKeyHome = CType(Me.DistrictCombobox.SelectedItem, CodeItemString).Code
        ' The type code is stored in c_scd.
        getKeyHomeDevide = CType(Me.HomeDivideCombobox.SelectedItem, CodeItemString).Code

        '------------------------------------------------------------
        '   データベース追加処理
        '------------------------------------------------------------

        sql = "INSERT INTO [施設マスタ](" &
                                                "[c_id]," &
                                                "[c_key]," &
                                                "[c_skey]," &
                                                "[c_data]," &
                                                "[c_wk]," &
                                                "[c_swk]," &
                                                "[c_ad]," &
                                                "[c_seki]," &
                                                "[c_scd]," &
                                                "[c_ad1]," &
                                                "[c_ad2]" &
                                                ")" &
                                                "VALUES(" &
                                                Me.GetSqlStringValue(CID_MST_HOME) & "," &
                                                Me.GetSqlStringValue(getKeyHome) & "," &
                                                Me.GetSqlStringValue(getKeyHome & Me.HomeCodeTextbox.Text) & "," &
                                                Me.GetSqlStringValue(Me.HomeNameTextbox.Text) & "," &
                                                Me.GetSqlStringValue("") & "," &
                                                Me.GetSqlStringValue(Me.HonorificCombobox.Text) & "," &
                                                Me.GetSqlStringValue(Me.AddressOneTextbox.Text) & "," &
                                                Me.GetSqlStringValue(Me.TelephoneNumberTextboxNumberOnly.Text & "　" & Me.VoteManagerTextbox.Text) & "," &
                                                Me.GetSqlStringValue(getKeyHomeDevide) & "," &
                                                Me.GetSqlStringValue(Me.ZIPCodeOneTextboxNumberOnly.Text & Me.ZIPCodeTwoTextboxNumberOnly.Text) & "," &
                                                Me.GetSqlStringValue(Me.AddressOneTextbox.Text) &
                                                ");"

        ' データベース 追加
        ' トランザクション　開始
        Dim txn As System.Data.Common.DbTransaction() = Nothing
        ' The transaction and command arrays are paired by index, as in deleteHomeMaster.
        Dim cmd As System.Data.Common.DbCommand() = Nothing

        Dim cnt As Integer

        Try
            '------------------------------------------------------------
            '   トランザクション　開始
            '------------------------------------------------------------
            AppGlobal.DB.OpenConnection(False)
            ' The serializable isolation level keeps the whole insert in one transaction per
            ' connection pair.
            txn = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            cmd = AppGlobal.DB.GetDataCommand()

            For i As Integer = 0 To txn.Length - 1
                cmd(i).Transaction = txn(i)
            Next

            '------------------------------------------------------------
            '   データベースの更新
            '------------------------------------------------------------
            For i As Integer = 0 To txn.Length - 1
                cnt = AppGlobal.DB.ExecuteCommandSql(cmd(i), sql)
                result = (cnt = 1)

                If (result = False) Then
                    Dim msg As String
                    ' A count below one gets a message suggesting the facility may already be
                    ' registered.
                    If cnt < 1 Then
                        msg = "施設情報が既に登録されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                    Else
                        msg = "施設情報を登録できませんでした。"
                    End If

                    Me.ShowErrorBox(AppGlobal.User, msg, Nothing, cmd(i))
                    Exit For
                End If
            Next
        Catch ex As MessageDialogErrorException
            Call Me.ShowErrorBox(AppGlobal.User, "施設情報の登録中にエラーが発生しました。", ex, sql)
            result = False

        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "登録中にエラーが発生しました。", ex, sql)
            result = False
        End Try

        '------------------------------------------------------------
        '   トランザクション　終了
        '------------------------------------------------------------
        Try
            ' All transactions are committed together on success and rolled back together on any
            ' failure.
            If txn IsNot Nothing Then
                For i As Integer = 0 To txn.Length - 1
                    If result = True Then
                        txn(i).Commit()
                    Else
                        txn(i).Rollback()
                    End If
                Next
            End If


        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "登録処理中にエラーが発生しました。", ex)
            result = False
        End Try

        '------------------------------------------------------------
        '   終了処理
        '------------------------------------------------------------
        If AppGlobal.DB.IsOpened Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If Not (cmd Is Nothing) Then
            For i As Integer = 0 To cmd.Length - 1
                cmd(i).Dispose()
                cmd(i) = Nothing
            Next
            cmd = Nothing
        End If

        If Not (txn Is Nothing) Then
            For i As Integer = 0 To txn.Length - 1
                txn(i).Dispose()
                txn(i) = Nothing
            Next
            txn = Nothing
        End If

        Return result

    End Function

    ''' <summary>
    ''' DB 施設テーブルに登録済み施設情報を上書き更新
    ''' </summary>
    Private Function updateHomeMaster() As Boolean
        ' Overwrites the contact fields of an existing row. The key columns are never changed, so
        ' moving a facility to another district is not possible here.
        Dim result As Boolean
        Dim sql As String
        Dim getKeyHome As String
        Dim getKeyHomeDevide As String

        '------------------------------------------------------------
        '   初期処理
        '------------------------------------------------------------
        result = True
        ' These selections were validated before the call, so the casts see selected items.
        getKeyHome = CType(Me.DistrictCombobox.SelectedItem, CodeItemString).Code
        getKeyHomeDevide = CType(Me.HomeDivideCombobox.SelectedItem, CodeItemString).Code


        '------------------------------------------------------------
        '   データベース更新処理
        '------------------------------------------------------------
        sql = "UPDATE [施設マスタ] SET "
        ' The name, honorific, address, c_seki, type and postal code are replaced by the current
        ' control values.
        sql = sql & " [c_data] = " & Me.GetSqlStringValue(Me.HomeNameTextbox.Text)
        sql = sql & ",[c_swk] = " & Me.GetSqlStringValue(Me.HonorificCombobox.Text)
        sql = sql & ",[c_ad]=" & Me.GetSqlStringValue(Me.AddressOneTextbox.Text)
        ' Uses the same phone + full-width space + manager layout as insertHomeMaster, so reading
        ' back works the same way.
        sql = sql & ",[c_seki]=" & Me.GetSqlStringValue(Me.TelephoneNumberTextboxNumberOnly.Text & "　" & Me.VoteManagerTextbox.Text)
        sql = sql & ",[c_scd]=" & Me.GetSqlStringValue(getKeyHomeDevide)
        sql = sql & ",[c_ad1]=" & Me.GetSqlStringValue(Me.ZIPCodeOneTextboxNumberOnly.Text & Me.ZIPCodeTwoTextboxNumberOnly.Text)
        sql = sql & ",[c_ad2]=" & Me.GetSqlStringValue(Me.AddressOneTextbox.Text)
        ' The row must match master ID, district and full key. If another user changed or removed
        ' it, zero rows are affected and the update fails.
        sql = sql & " WHERE [c_id]=" & Me.GetSqlStringValue(CID_MST_HOME)
        sql = sql & " AND   [c_key]=" & Me.GetSqlStringValue(getKeyHome)
        ' The full key is district code plus facility number. For example "01" and "005" give
        ' "01005".
        sql = sql & " AND   [c_skey]=" & Me.GetSqlStringValue(getKeyHome & Me.HomeCodeTextbox.Text)
        sql = sql & ";"

        ' データベース 更新
        ' トランザクション　開始
        Dim txn As System.Data.Common.DbTransaction() = Nothing
        Dim cmd As System.Data.Common.DbCommand() = Nothing

        Dim cnt As Integer

        Try
            '------------------------------------------------------------
            '   トランザクション　開始
            '------------------------------------------------------------
            AppGlobal.DB.OpenConnection(False)
            txn = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            cmd = AppGlobal.DB.GetDataCommand()

            For i As Integer = 0 To txn.Length - 1
                cmd(i).Transaction = txn(i)
            Next

            '------------------------------------------------------------
            '   データベースの更新
            '------------------------------------------------------------
            For i As Integer = 0 To txn.Length - 1
                ' Each command must affect exactly one row. Otherwise the loop stops and
                ' everything is rolled back.
                cnt = AppGlobal.DB.ExecuteCommandSql(cmd(i), sql)
                result = (cnt = 1)

                If (result = False) Then
                    Dim wMsg As String
                    If cnt < 1 Then
                        wMsg = "該当する施設情報が変更されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                    Else
                        wMsg = "施設情報を更新できませんでした。"
                    End If

                    Me.ShowErrorBox(AppGlobal.User, wMsg, Nothing, cmd(i))
                    Exit For
                End If
            Next
        Catch ex As MessageDialogErrorException
            Call Me.ShowErrorBox(AppGlobal.User, "施設情報の更新中にエラーが発生しました。", ex, sql)
            result = False

        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, sql)
            result = False
        End Try

        '------------------------------------------------------------
        '   トランザクション　終了
        '------------------------------------------------------------
        Try
            ' All transactions are committed together on success and rolled back together on any
            ' failure.
            If txn IsNot Nothing Then
                For i As Integer = 0 To txn.Length - 1
                    If result = True Then
                        txn(i).Commit()
                    Else
                        txn(i).Rollback()
                    End If
                Next
            End If


        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
            result = False
        End Try

        '------------------------------------------------------------
        '   終了処理
        '------------------------------------------------------------
        If AppGlobal.DB.IsOpened Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If Not (cmd Is Nothing) Then
            For i As Integer = 0 To cmd.Length - 1
                cmd(i).Dispose()
                cmd(i) = Nothing
            Next
            cmd = Nothing
        End If

        If Not (txn Is Nothing) Then
            For i As Integer = 0 To txn.Length - 1
                txn(i).Dispose()
                txn(i) = Nothing
            Next
            txn = Nothing
        End If

        Return result
    End Function

    ''' <summary>
    ''' 施設選択
    ''' </summary>
    Private Sub HomeButton_Click(sender As System.Object, e As System.EventArgs) _
    Handles HomeButton.Click
        ' Lets the user pick a facility from the list dialog and then loads it into this form.
        Dim form As 施設一覧
        Dim result As System.Windows.Forms.DialogResult
        Dim wDistrictCode As String
        Dim namoHomeClass As Boolean
        Dim dt As DataTable

        ' Picking another facility overwrites the controls, so unsaved edits need confirmation
        ' first.
        If (mIsEdit = True) Then
            ' 変更内容を保存するかを確認
            Dim update As Boolean
            update = Me.ShowQuestionBox(Me, "編集中の情報は失われます。施設検索を行いますか？", False)

            If (update = False) Then
                ' いいえの場合、処理中止
                Exit Sub
            End If
        End If

        ' The district code stays empty unless the dialog returns Yes, and it is used only in that
        ' case.
        wDistrictCode = String.Empty

        ' オプション検索
        form = New 施設一覧(HomeButton, HomeCodeTextbox)

        ' ダイアログ表示
        result = form.ShowDialog(Me)

        ' ResultCode must be at least five characters. For example "01005" gives number "005" and
        ' district "01".
        If (result = System.Windows.Forms.DialogResult.Yes) Then
            Me.HomeCodeTextbox.Text = form.ResultCode.Substring(2, 3)
            wDistrictCode = form.ResultCode.Substring(0, 2)
            Me.HomeNameTextbox.Text = form.ResultName
        End If

        ' The dialog is disposed only after its results have been read.
        If Not (form.IsDisposed) Then
            form.Dispose()
        End If
        form = Nothing

        ' The district list is reloaded before the search, so a district added since the last load
        ' can be found.
        If (result = System.Windows.Forms.DialogResult.Yes) Then

            '分類一覧設定
            namoHomeClass = getHomeClassMasterData()

            ' When the returned district code is not in the list, no district is selected and the
            ' following lookup cannot read a code.
            For i As Integer = 0 To Me.DistrictCombobox.Items.Count - 1
                If wDistrictCode.Equals(CType(Me.DistrictCombobox.Items(i), CodeItemString).Code) Then
                    Me.DistrictCombobox.SelectedIndex = i
                    Exit For
                End If
            Next

            '　施設番号の存在チェック
            dt = getHomeMasterData()
            ' A key with no stored row leaves only the number and the name from the dialog on
            ' screen.
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                Call showHomeMasterData(dt)
            End If

            Me.ZIPCodeOneTextboxNumberOnly.Select()
        End If

    End Sub

    ''' <summary>
    ''' 郵便番号から住所検索
    ''' </summary>
    Private Sub AddressSelectButton_Click(sender As System.Object, e As System.EventArgs) _
    Handles AddressSelectButton.Click
        ' Looks up addresses for the typed postal code and opens the postal search dialog seeded
        ' with it.
        Dim dlg As 郵便番号検索
        Dim result As Boolean
        ' getInputZip shows its own message and returns an empty string when the input is invalid.
        ' Otherwise it returns three or seven digits.
        Dim strTmp As String = getInputZip()
        Dim strZip As String
        Dim strOption As String
        Dim dt As System.Data.DataTable
        Dim cnt As Integer


        '------------------------------------------------------------
        '   入力チェック
        '------------------------------------------------------------
        If (strTmp.Length < 1) Then
            ' 中止
            Exit Sub
        End If


        ' The dialog may replace the address, so a non-empty address needs confirmation first.
        If (Not (Me.AddressOneTextbox.Text.Trim = String.Empty)) Then
            result = Me.ShowQuestionBox(Me, "編集中の住所は失われます。住所検索を行いますか？", False)

            If (result = False) Then
                Exit Sub
            End If
        End If

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        strZip = Me.ZIPCodeOneTextboxNumberOnly.Text & Me.ZIPCodeTwoTextboxNumberOnly.Text

        ' 検索開始　郵便番号検索SQL
        Dim resultSelect As String = "SELECT TOP 1 RIGHT('000'+f3,7) AS [郵便番号] FROM"

        ' 　キーSQL作成
        Dim keySql As String = strZip.PadRight(7, "0"c)
        ' Padding turns a partial code into a range. For example "123" searches f3 BETWEEN
        ' "1230000" AND "1239999", while a full seven-digit code searches a single value.
        Dim keySql2 As String = strZip.PadRight(7, "9"c)
        ' TOP 1 only tests whether any row exists. The dialog performs the real search.
        strOption = resultSelect &
            " KEN_add WHERE [f3] BETWEEN " + Me.GetSqlStringValue(keySql) +
            " AND " + Me.GetSqlStringValue(keySql2) + ""

        '　郵便番号 f3
        '　データベース参照
        dt = Nothing

        ' No rows stops with a message before the dialog opens. A query error stops with an error
        ' box.
        Try
            dt = AppGlobal.DB.GetDataTable(strOption)

            cnt = dt.Rows.Count

            ' Zero matches returns before the dialog is created.
            If cnt.Equals(0) Then
                Me.ShowInformationBox(Me, "指定された郵便番号に対応する住所を取得できませんでした。")
                Me.ZIPCodeOneTextboxNumberOnly.Select()
                Return
            End If

        Catch ex As Exception
            ' データベース参照エラー
            Call Me.ShowErrorBox(AppGlobal.User, "郵便番号の検索中にエラーが発生しました。", ex, strOption)

            If Not (dt Is Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If
            Return
        End Try

        ' 郵便番号検索
        dlg = New 郵便番号検索(strZip, Me.AddressOneTextbox,
                       Nothing, Me.ZIPCodeOneTextboxNumberOnly,
                       Me.ZIPCodeTwoTextboxNumberOnly, Me.AddressSelectButton,
                       Me.AddressOneTextbox)

        ' The dialog receives the postal code and references to the address, postal and button
        ' controls, and it works on those controls directly.
        dlg.ShowDialog(Me)

        If (dlg.IsDisposed = False) Then
            dlg.Dispose()
        End If
        dlg = Nothing


        ' Focus returns to the address with the caret placed after its last character.
        Me.AddressOneTextbox.Select()
        ' A zero-length selection at the end of the text places the caret without selecting
        ' anything.
        Me.AddressOneTextbox.Select(AddressOneTextbox.Text.Length, 0)

    End Sub

    ''' <summary>
    ''' 住所から郵便番号検索
    ''' </summary>
    Private Sub PostSelectButton_Click(sender As System.Object, e As System.EventArgs) _
    Handles PostSelectButton.Click

        '------------------------------------------------------------
        '   初期処理
        '------------------------------------------------------------

        Dim Sel_Pref As String
        ' Searches postal codes from the typed address and opens the postal search dialog when at
        ' least one code matches.
        Dim Sel_City As String
        Dim Sel_Other As String
        ' Wrk1 is cut down step by step, from full address to the text after the prefecture. Wrk2
        ' keeps the trimmed full address for the dialog.
        Dim Wrk1 As String
        Dim Wrk2 As String
        Dim State As String
        Dim Cnt As Integer
        Dim DT As System.Data.DataTable
        Dim str As String
        Dim MemZip As String
        Dim Sql As String
        Dim strZip As String
        Dim strTown As String
        Dim strZipTown As String
        ' Collects formatted "postal  municipality+town" lines. Only its count is used below.
        Dim arrAddressList As New System.Collections.ArrayList
        Dim dlg As 郵便番号検索

        '------------------------------------------------------------
        '   入力チェック
        '------------------------------------------------------------
        Wrk2 = Me.AddressOneTextbox.Text.Trim
        ' An empty address stops the search before any query.
        If Wrk2.Length < 1 Then

            Me.ShowInformationBox(Me, "住所を入力してください。")
            Me.AddressOneTextbox.Select()
            Exit Sub
        End If

        ' The SQL text starts empty.
        Sql = String.Empty

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        Wrk1 = Me.AddressOneTextbox.Text

        ' 都道府県分離
        Sel_Pref = Nothing
        Sel_City = Nothing
        Sel_Other = Nothing

        State = String.Empty
        ' Wrk1 is passed as both the input and the remainder output, so on success it becomes the
        ' text after the prefecture. For example "東京都新宿区西新宿" leaves "新宿区西新宿".
        If (getPrefectureName(Wrk1, Sel_Pref, Wrk1) = True) Then
            If State.Length > 0 Then
                State = State & " AND "
            End If
            ' The prefecture condition goes on f7 and, when present, is always the first
            ' condition.
            State = State & "[f7] LIKE " & Me.GetSqlOutWild(Sel_Pref, 0)
        End If

        ' 市区町村分離
        If (getCityName(Wrk1, Sel_City, Sel_Other) = True) Then
            If State.Length > 0 Then
                State = State & " AND "
            End If
            ' Continuing the example, the city is "新宿区" and is matched against f8.
            State = State & "[f8] LIKE " & Me.GetSqlOutWild(Sel_City, -1)
        End If
        ' If no city marker was found, getCityName puts the whole remainder into Sel_Other, and it
        ' is matched against f9 instead.
        If Sel_Other.Length > 0 Then
            If State.Length > 0 Then
                State = State & " AND "
            End If
            State = State & "[f9] LIKE " & Me.GetSqlOutWild(Sel_Other, -1)
        End If

        ' The fallback keeps the WHERE clause complete when no part of the address was recognized.
        If State.Length < 1 Then
            State = "[ID] IS NULL"
        End If

        ' データベース 参照
        Sql = "SELECT DISTINCT [f3]AS[郵便番号]"
        ' The municipality name is built by joining f7 and f8, and f9 supplies the town-area name.
        Sql = Sql & ",([f7]+[f8])AS[自治体名]"
        Sql = Sql & ",[f9]AS[町域名] FROM [KEN_add]"
        Sql = Sql & " WHERE " & State
        Sql = Sql & " ORDER BY [f3] ASC;"

        DT = Nothing

        ' DT is always disposed in the Finally block, including on the early Exit Sub for zero
        ' rows.
        Try
            DT = AppGlobal.DB.GetDataTable(Sql)

            MemZip = String.Empty
            Cnt = DT.Rows.Count

            If Cnt.Equals(0) Then
                Me.ShowInformationBox(Me, "指定された住所に対応する郵便番号を取得できませんでした。")
                Me.AddressOneTextbox.Select()
                Exit Sub
            End If

            ' Rows are sorted by f3, so equal lines are adjacent and only consecutive duplicates
            ' need to be skipped.
            For i As Integer = 0 To DT.Rows.Count - 1
                str = String.Empty
                strZip = Me.GetString(DT.Rows(i)("郵便番号"))
                strZip = strZip.Trim
                ' Only seven-character codes are formatted. For example "1234567" becomes
                ' "123-4567" followed by the municipality and town names.
                If strZip.Length = 7 Then
                    ' 郵便番号
                    strTown = Me.GetString(DT.Rows(i)("自治体名"))
                    strZipTown = Me.GetString(DT.Rows(i)("町域名"))
                    ' The hyphen is inserted after the third digit of the postal code.
                    str = strZip.Substring(0, 3) & "-" & strZip.Substring(3, 4)

                    '自治体名
                    str = str & "  " & strTown.Trim
                    '町域名
                    str = str & strZipTown.Trim
                End If

                ' 直前の行と同じ内容は追加しない
                If str.Length > 0 And Not MemZip.Equals(str) Then
                    ' MemZip remembers the last added line, so the comparison above skips repeats.
                    arrAddressList.Add(str)

                    MemZip = str
                End If
            Next
        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "郵便番号の検索中にエラーが発生しました。", ex, Sql)
        Finally
            If Not (DT Is Nothing) Then
                DT.Dispose()
                DT = Nothing
            End If
        End Try

        ' This also catches the case where an error was shown above and the list stayed empty.
        If arrAddressList.Count < 1 Then
            Me.ShowInformationBox(Me, "指定された住所に対応する郵便番号を取得できませんでした。")
            Me.AddressOneTextbox.Select()
            Exit Sub
        End If

        ' 郵便番号検索
        dlg = New 郵便番号検索(Wrk2, Me.AddressOneTextbox, Me.AddressTwoTextbox,
                       Me.ZIPCodeOneTextboxNumberOnly,
                       Me.ZIPCodeTwoTextboxNumberOnly, Me.AddressSelectButton,
                       Me.AddressOneTextbox)
        ' This time the dialog is seeded with the address text and also receives the second
        ' address box.
        dlg.ShowDialog(Me)

        If (dlg.IsDisposed = False) Then
            dlg.Dispose()
        End If
        dlg = Nothing

        '------------------------------------------------------------
        '   終了処理
        '------------------------------------------------------------
        ' 該当文字列を選択
        Me.AddressOneTextbox.Select()
        ' The caret ends up after the last character of the address, with nothing selected.
        Me.AddressOneTextbox.Select(AddressOneTextbox.Text.Length, 0)

    End Sub


    ''' <summary>更新前の地区コードを保存</summary>
    Private Sub DistrictCombobox_DropDown(sender As Object, e As System.EventArgs) _
    Handles DistrictCombobox.DropDown

        ' Saves the code that was selected before the user opens the list, so a cancelled change
        ' can restore it.
        If (Me.DistrictCombobox.Text <> String.Empty) Then
            ' 有効データ時
            ' キーを一時保存
            mSav_districtCode = CType(Me.DistrictCombobox.SelectedItem, CodeItemString).Code
        End If
    End Sub


    ''' <summary>
    ''' 地区コード選択
    ''' </summary>
    Private Sub DistrictCombobox_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) _
    Handles DistrictCombobox.SelectionChangeCommitted
        ' Any committed district choice counts as an edit.
        mIsEdit = True

        Dim code As String
        ' SelectionChangeCommitted fires only after the user picks an item, so SelectedItem is set
        ' here.
        code = CType(Me.DistrictCombobox.SelectedItem, CodeItemString).Code

        ' The warning appears only when the district really changes, an earlier district existed,
        ' and a facility number is present. The number belongs to the old district's key.
        If (code <> mSav_districtCode And mSav_districtCode <> String.Empty) And
            Not (Me.HomeCodeTextbox.Text.Trim = String.Empty) Then

            '施設番号が選択されていた場合は警告

            Dim result As Boolean
            ' Changing the district after a facility number has been entered either clears that
            ' number or is rolled back.
            result = Me.ShowQuestionBox(Me, "地区を変更すると、編集中の施設番号はクリアされます。地区を変更しますか？", False)

            ' Yes clears the number. No re-selects the saved district by code.
            If result Then
                Me.HomeCodeTextbox.Text = String.Empty
            Else
                ' Setting SelectedIndex from code does not fire SelectionChangeCommitted, so
                ' restoring the district does not start this handler again.
                For i As Integer = 0 To Me.DistrictCombobox.Items.Count - 1
                    If mSav_districtCode.Equals(CType(Me.DistrictCombobox.Items(i), CodeItemString).Code) Then
                        Me.DistrictCombobox.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' 施設区分選択
    ''' </summary>
    Private Sub HomeDivideCombobox_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) _
    Handles HomeDivideCombobox.SelectionChangeCommitted

        ' Committed type changes count as edits.
        mIsEdit = True
    End Sub

    ''' <summary>
    ''' 郵便番号入力取得
    ''' </summary>
    Private Function getInputZip() As String

        '------------------------------------------------------------
        '   変数定義
        '------------------------------------------------------------
        Dim work As String
        ' Validates the postal boxes and returns "ddd" or "ddddddd". It returns an empty string
        ' after showing a message when the input is invalid.
        Dim value As String = Nothing
        Dim valueZIPCodeOne As Integer
        Dim valueZIPCodeTwo As Integer

        '------------------------------------------------------------
        '   入力チェック
        '------------------------------------------------------------
        ' 郵便番号上位3桁
        work = Me.ZIPCodeOneTextboxNumberOnly.Text.Trim
        ' The upper part is mandatory for the lookup.
        If (work.Length < 1) Then
            Me.ShowInformationBox(Me, "郵便番号を入力してください。")
            Me.ZIPCodeOneTextboxNumberOnly.Select()
            Return String.Empty
        End If
        ' The MinValue sentinel stays when the length is not exactly 3 or the parse fails, so the
        ' range check below rejects both cases.
        valueZIPCodeOne = Integer.MinValue
        If work.Length = 3 AndAlso AppGlobal.Format.TryParseInteger(work, valueZIPCodeOne) = False Then
            valueZIPCodeOne = Integer.MinValue
        End If

        ' The value must lie between 0 and 999.
        If (valueZIPCodeOne < 0 Or valueZIPCodeOne > 999) Then
            Me.ShowInformationBox(Me, "郵便番号に使用できない値が設定されています。")
            Me.ZIPCodeOneTextboxNumberOnly.Select()
            Return String.Empty
        End If

        ' Re-padding restores leading zeros lost by the integer parse. For example "012" parses to
        ' 12 and becomes "012" again.
        value = valueZIPCodeOne.ToString.PadLeft(3, "0"c)

        '------------------------------------------------------------
        ' 郵便番号下位4桁
        work = Me.ZIPCodeTwoTextboxNumberOnly.Text.Trim

        ' The lower part is optional. When it is empty, only the three-digit prefix is returned
        ' and the lookup becomes a range.
        If (work.Length > 0) Then
            valueZIPCodeTwo = Integer.MinValue
            If work.Length = 4 AndAlso AppGlobal.Format.TryParseInteger(work, valueZIPCodeTwo) = False Then
                valueZIPCodeTwo = Integer.MinValue
            End If

            If (valueZIPCodeTwo < 0 Or valueZIPCodeTwo > 9999) Then
                Me.ShowInformationBox(Me, "郵便番号に使用できない値が設定されています。")
                Me.ZIPCodeTwoTextboxNumberOnly.Select()
                Return String.Empty
            End If

            ' Example: "012" and "0034" give "0120034".
            value &= valueZIPCodeTwo.ToString.PadLeft(4, "0"c)
        End If

        '------------------------------------------------------------
        '   終了
        '------------------------------------------------------------
        Return value
    End Function

    ''' <summary>
    ''' 文字列から自治体名検索
    ''' </summary>
    Private Function getCityName(ByRef strAddress As String,
                        ByRef strCity As String,
                        ByRef strOther As String) As Boolean
        ' Splits an address at the first municipality marker found in the priority order 区, 市, 町,
        ' 村. It returns False and leaves the whole input in both outputs when no marker is found.
        Dim str As String
        ' Both outputs start as the full input, so a False return still leaves usable values.
        strCity = strAddress
        strOther = strAddress

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        If (strAddress Is Nothing) Then
            Return False
        End If

        str = strAddress.Trim
        ' At least two characters are needed: one for the name and one for the marker.
        If (str.Length < 2) Then
            Return False
        End If

        '------------------------------------------------------------
        '   検索
        '------------------------------------------------------------
        Dim index As Integer
        Dim chr As Char = Nothing

        ' The sentinel means "not found" if the loop never runs a search.
        index = Integer.MinValue
        ' The markers are tried by priority, not by position. For "横浜市中区山下町" the 区 check runs
        ' first and wins, so the city becomes "横浜市中区".
        For i As Integer = 0 To 3
            '　郡は文字に入ってしまう
            Select Case i
                Case 0
                    ' 区
                    chr = "区"c
                Case 1
                    ' 市
                    chr = "市"c
                Case 2
                    ' 町
                    chr = "町"c
                Case Else
                    ' 村
                    chr = "村"c
            End Select
            ' The search starts at index 1, so a marker in the first character is never taken as
            ' the end of a name.
            index = str.IndexOf(chr, 1)

            ' The first marker found ends the loop.
            If (index >= 1) Then
                Exit For
            End If
        Next

        ' None of the four markers appears after the first character.
        If (index < 1) Then
            Return False
        End If

        ' The city includes its marker. For "新宿区西新宿", index is 2, giving "新宿区" and "西新宿".
        strCity = str.Substring(0, index + 1)
        strOther = str.Substring(index + 1)

        '------------------------------------------------------------
        '   終了処理
        '------------------------------------------------------------
        Return True

    End Function

    ''' <summary>
    ''' 文字列から都道府県名検索
    ''' </summary>
    Private Function getPrefectureName(ByRef strAddress As String,
                              ByRef strPrefecture As String,
                              ByRef strOther As String) As Boolean
        ' Detects a leading prefecture name. It returns True with the prefecture and the trimmed
        ' remainder, or False with both outputs left as the original input.
        Dim str As String

        ' Both outputs start as the full input, so a False return still leaves usable values.
        strPrefecture = strAddress
        strOther = strAddress

        '------------------------------------------------------------
        '   前提条件チェック
        '------------------------------------------------------------
        If (strAddress Is Nothing) Then
            Return False
        End If

        str = strAddress.Trim
        ' Every prefecture name has at least three characters.
        If (str.Length < 3) Then
            Return False
        End If

        '------------------------------------------------------------
        '   検索
        '------------------------------------------------------------
        Dim prefecture As String = Nothing
        Dim index As Integer

        index = Integer.MinValue

        ' Four prefecture names do not end in 県, so they are matched literally, and only at the
        ' very start of the text.
        For i As Integer = 0 To 3
            ' 道府県
            Select Case i
                Case 0
                    prefecture = "北海道"
                Case 1
                    prefecture = "東京都"
                Case 2
                    prefecture = "京都府"
                Case Else
                    prefecture = "大阪府"
            End Select

            ' IndexOf returns 0 only when the name is a prefix. A match later in the string does
            ' not count.
            index = str.IndexOf(prefecture)

            ' Index 0 means the name is at the very start of the text.
            If (index = 0) Then
                ' 前方一致
                Exit For
            End If
        Next

        ' Example: "北海道札幌市" returns "北海道" and leaves "札幌市".
        If (index = 0) Then
            strPrefecture = prefecture
            strOther = str.Substring(prefecture.Length)
            Return True
        End If


        ' 県 検索
        index = str.IndexOf("県"c, 2)

        ' Example: "千葉県" has 県 at index 2 and "神奈川県" at index 3. A 県 further in is not treated as
        ' a prefecture ending.
        If (index = 2 Or index = 3) Then
            ' ３文字目 または ４文字目に出現
            strPrefecture = str.Substring(0, index + 1)
            strOther = str.Substring(index + 1)
            Return True
        End If

        '------------------------------------------------------------
        '   終了処理
        '------------------------------------------------------------
        Dim Return1 As Boolean
        ' No prefecture was recognized, so the caller leaves the prefecture condition out of the
        ' query.
        Return1 = False

        Return Return1
    End Function

    ''' <summary>キーハンドル</summary>
    Private Sub PnlAddress_KeyDown(sender As Object, e As KeyEventArgs) _
    Handles Me.KeyDown

        ' Handled at form level, which receives these keys before the focused control only when
        ' KeyPreview is on. Only the listed address and contact controls are affected.
        If Me.ZIPCodeOneTextboxNumberOnly.Focused = True Or
           Me.ZIPCodeTwoTextboxNumberOnly.Focused = True Or
           Me.AddressOneTextbox.Focused = True Or
           Me.AddressTwoTextbox.Focused = True Or
           Me.TelephoneNumberTextboxNumberOnly.Focused = True Or
           Me.VoteManagerTextbox.Focused = True Or
           Me.HonorificCombobox.Focused = True Then

            ' Any key pressed while the honorific list has focus sends focus straight to the upper
            ' postal box.
            If (Me.HonorificCombobox.Focused = True) Then
                ' 敬称コンボボックスから遷移された場合
                Me.ZIPCodeOneTextboxNumberOnly.Select()
                Return
            End If

            ' Enter moves to the next tab stop, and Shift+Enter moves back. Handled stops the
            ' Enter from reaching the control.
            If (e.KeyCode = Keys.Enter) Then
                Dim flgNext As Boolean

                ' Enter キーで次のフォーカスへ遷移

                ' フォーカス位置変更
                flgNext = Not (e.Modifiers = Keys.Shift)
                ' The control arguments select only tab stops, include nested controls and wrap
                ' around at the ends.
                Me.SelectNextControl(Me.ActiveControl, flgNext, True, True, True)
                e.Handled = True

            End If
        End If
    End Sub
End Class
