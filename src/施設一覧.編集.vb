' Maintains facility master records on this form: it fills the district and facility-category
' combo boxes, normalises typed values when a field loses focus, checks input for each kind of
' operation, proposes the next free facility number and deletes a facility. Every database read
' uses the same retry loop: if the exception is a MessageDialogErrorException, its DatabaseIndex
' is passed to SwitchAliveDatabase, and the read repeats only when that returns Yes. The mIsEdit
' flag is set by each TextChanged handler and checked before closing or clearing. A facility is
' identified by the district code followed by the facility number, and that same key is used in
' 施設マスタ.c_skey and 投票情報.不在施設番号. Delete validation loads the stored record into the form before the
' vote-reference check.
Option Compare Text
Option Explicit On

Imports System.Text.RegularExpressions  '正規表現

Partial Public Class 施設一覧
    Inherits Mirenia.FormBasis

#Region " プロパティー"
#End Region

#Region " Private関数・サブルーチン"
    ''' <summary>
    ''' Reloads DistrictCombobox from 施設分類マスタ in c_key order, with the c_data text shown and the
    ''' c_key code kept in each CodeItemString. Returns False if there is no usable database, or if
    ''' the read fails and the user declines to switch databases. Zero rows leaves the list empty
    ''' but still returns True.
    ''' </summary>
    Private Function getHomeClassMasterData() As Boolean
        ' The list is emptied before the database checks, so an early False return leaves an empty
        ' list rather than stale entries.
        DistrictCombobox.Items.Clear()
        If AppGlobal.DB Is Nothing Then Return False
        If Not AppGlobal.DB.IsCreated Then Return False

        Dim wString As String
        wString = "SELECT [c_key],[c_data] FROM [施設分類マスタ] ORDER BY [c_key]ASC;"

        Dim wResultValue As Boolean
        wResultValue = True
        Do
            ' Integer.MinValue means there is no database to switch to. It is reset on every pass,
            ' so only the latest failure decides whether to retry.
            Dim wDatabaseIndex As Integer = Integer.MinValue
            Dim wTable As DataTable = Nothing
            Try
                wTable = AppGlobal.DB.GetDataTable(wString)
                Dim wI As Integer
                Dim wRow As DataRow
                Dim wCode As String
                Dim wName As String
                For wI = 0 To wTable.Rows.Count - 1
                    wRow = wTable.Rows(wI)
                    wCode = Me.GetString(wRow("c_key"))
                    wName = Me.GetString(wRow("c_data"))

                    DistrictCombobox.Items.Add(New CodeItemString(wName, wCode))
                Next wI
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "施設分類マスタの情報取得中にエラーが発生しました。", ex, wString)
                ' Rows added before the failure are removed so they do not mix with a retry or a
                ' False result.
                DistrictCombobox.Items.Clear()
                wResultValue = False
                ' Only this exception type carries a DatabaseIndex. Any other exception keeps the
                ' sentinel and ends the loop with False.
                If TypeOf ex Is MessageDialogErrorException Then
                    wDatabaseIndex = DirectCast(ex, MessageDialogErrorException).DatabaseIndex
                End If
            Finally
                ' Disposes the table on both success and failure. Nulling it keeps a later pass
                ' from disposing it twice.
                If wTable IsNot Nothing Then
                    wTable.Dispose()
                    wTable = Nothing
                End If
            End Try
            'データベースの切り替えを伴う再試行
            If wResultValue OrElse wDatabaseIndex = Integer.MinValue OrElse SwitchAliveDatabase(wDatabaseIndex) <> System.Windows.Forms.DialogResult.Yes Then Exit Do
            ' Before retrying on the switched database, the list and the result are reset, so a
            ' successful second pass returns True with only that pass's rows.
            DistrictCombobox.Items.Clear()
            wResultValue = True
        Loop
        ' Leaves no district selected, so the user must choose one again after a reload.
        DistrictCombobox.SelectedIndex = -1
        Return wResultValue
    End Function
    ''' <summary>
    ''' Same load-and-retry pattern as the district list, for HomeDivideCombobox from 施設区分マスタ.
    ''' </summary>
    Private Function getHomeDivideMasterData() As Boolean
        HomeDivideCombobox.Items.Clear()
        If AppGlobal.DB Is Nothing Then Return False
        If Not AppGlobal.DB.IsCreated Then Return False

        Dim wString As String
        wString = "SELECT [c_key],[c_data] FROM [施設区分マスタ] ORDER BY [c_key]ASC;"

        Dim wResultValue As Boolean
        wResultValue = True
        Do
            Dim wDatabaseIndex As Integer = Integer.MinValue
            Dim wTable As DataTable = Nothing
            Try
                wTable = AppGlobal.DB.GetDataTable(wString)
                Dim wI As Integer
                Dim wRow As DataRow
                Dim wCode As String
                Dim wName As String
                For wI = 0 To wTable.Rows.Count - 1
                    wRow = wTable.Rows(wI)
                    wCode = Me.GetString(wRow("c_key"))
                    wName = Me.GetString(wRow("c_data"))

                    HomeDivideCombobox.Items.Add(New CodeItemString(wName, wCode))
                Next wI
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "施設区分マスタの情報取得中にエラーが発生しました。", ex, wString)
                HomeDivideCombobox.Items.Clear()
                wResultValue = False
                If TypeOf ex Is MessageDialogErrorException Then
                    wDatabaseIndex = DirectCast(ex, MessageDialogErrorException).DatabaseIndex
                End If
            Finally
                If wTable IsNot Nothing Then
                    wTable.Dispose()
                    wTable = Nothing
                End If
            End Try
            'データベースの切り替えを伴う再試行
            If wResultValue OrElse wDatabaseIndex = Integer.MinValue OrElse SwitchAliveDatabase(wDatabaseIndex) <> System.Windows.Forms.DialogResult.Yes Then Exit Do
            HomeDivideCombobox.Items.Clear()
            wResultValue = True
        Loop
        HomeDivideCombobox.SelectedIndex = -1
        Return wResultValue
    End Function
#End Region

#Region " 施設番号"
    ''' <summary>
    ''' Pads a numeric entry with zeros to PlaceHomeCode2 digits. With 3 digits, "7" becomes "007".
    ''' Non-numeric text is cleared.
    ''' </summary>
    Private Sub HomeCodeText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles HomeCodeTextbox.LostFocus
        HomeCodeTextbox.Text = HomeCodeTextbox.Text.Trim
        If IsNumeric(HomeCodeTextbox.Text) Then
            Dim iDigits As Integer = AppGlobal.System.PlaceHomeCode2
            Try
                ' The format string is built at run time, so with PlaceHomeCode2 = 4 it is "d4"
                ' and 12 becomes "0012".
                HomeCodeTextbox.Text = CInt(HomeCodeTextbox.Text).ToString("d" & iDigits)
            Catch ex As OverflowException
                ' Values outside the Integer range stay as typed and are rejected by the check on save.
            End Try
        Else
            HomeCodeTextbox.Text = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Assignments made by code also raise TextChanged when the text differs, so the padding on
    ''' focus loss or a record load also marks the form as edited.
    ''' </summary>
    Private Sub HomeCodeText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HomeCodeTextbox.TextChanged
        mIsEdit = True
    End Sub
#End Region

#Region " 施設名"
    Private Sub HomeNameText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HomeNameTextbox.TextChanged
        mIsEdit = True
    End Sub
#End Region

#Region " 郵便番号上３桁"
    ''' <summary>
    ''' Pads the upper postal part to three digits, so "12" becomes "012". A value such as "1234"
    ''' keeps four characters and fails the length check in checkInputData.
    ''' </summary>
    Private Sub ZIPCodeOneTextboxNumberOnly_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZIPCodeOneTextboxNumberOnly.LostFocus
        ZIPCodeOneTextboxNumberOnly.Text = ZIPCodeOneTextboxNumberOnly.Text.Trim
        If IsNumeric(ZIPCodeOneTextboxNumberOnly.Text) Then
            Try
                ZIPCodeOneTextboxNumberOnly.Text = String.Format("{0,3:000}", CInt(ZIPCodeOneTextboxNumberOnly.Text))
            Catch ex As OverflowException
                ' Values outside the Integer range stay as typed and are rejected by the length check on save.
            End Try
        Else
            ZIPCodeOneTextboxNumberOnly.Text = String.Empty
        End If
    End Sub
    Private Sub ZIPCodeOneTextboxNumberOnly_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZIPCodeOneTextboxNumberOnly.TextChanged
        mIsEdit = True
    End Sub
#End Region

#Region " 郵便番号下４桁"
    ''' <summary>
    ''' Lower-part padding is on only while ZipCodeSearchRerated is False.
    ''' </summary>
    Private ReadOnly Property ZIP2_PadLeft() As Boolean
        Get
            Return (Not AppGlobal.System.ZipCodeSearchRerated)
        End Get
    End Property
    ''' <summary>
    ''' With padding on, "56" becomes "0056". With padding off, numeric text stays as typed after
    ''' trimming. Non-numeric text is cleared in both cases.
    ''' </summary>
    Private Sub ZIPCodeTwoTextboxNumberOnly_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZIPCodeTwoTextboxNumberOnly.LostFocus
        ZIPCodeTwoTextboxNumberOnly.Text = ZIPCodeTwoTextboxNumberOnly.Text.Trim
        If IsNumeric(ZIPCodeTwoTextboxNumberOnly.Text) Then
            If ZIP2_PadLeft Then
                ZIPCodeTwoTextboxNumberOnly.Text = String.Format("{0,4:0000}", CInt(ZIPCodeTwoTextboxNumberOnly.Text))
            End If
        Else
            ZIPCodeTwoTextboxNumberOnly.Text = String.Empty
        End If
    End Sub
    Private Sub ZIPCodeTwoTextboxNumberOnly_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZIPCodeTwoTextboxNumberOnly.TextChanged
        mIsEdit = True
    End Sub
#End Region

#Region " 住所"
    Private Sub AddressOneTextbox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddressOneTextbox.TextChanged
        mIsEdit = True
    End Sub
#End Region

#Region " 電話"
    Private Sub TelephoneNumberTextboxNumberOnly_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TelephoneNumberTextboxNumberOnly.TextChanged
        mIsEdit = True
    End Sub
#End Region

#Region " 投票管理者"
    Private Sub VoteManagerTextbox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VoteManagerTextbox.TextChanged
        mIsEdit = True
    End Sub
#End Region

#Region " その他イベント・関数"
    ''' <summary>
    ''' When there are unsaved edits, a negative answer to the question sets e.Cancel, so the form
    ''' stays open.
    ''' </summary>
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mIsEdit Then
            Dim wResult As Boolean = Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False)
            If Not wResult Then e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Asks for the same confirmation as closing. The controls are cleared only if the user agrees
    ''' or nothing was edited.
    ''' </summary>
    Private Sub BtnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClear.Click
        If mIsEdit Then
            Dim wResult As Boolean = Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面をクリアしますか？", False)
            If Not wResult Then Exit Sub
        End If
        Me.clearControls()
    End Sub
#End Region

#Region " ボタン処理"
    ''' <summary>
    ''' Runs kind-3 validation (district chosen and still present), then reads the largest c_skey
    ''' for the district. It takes the facility-number part, adds 1 and shows the result padded.
    ''' Example: PlaceHomeCode1 = 2, PlaceHomeCode2 = 3, largest key "01045": Substring(2, 3) is
    ''' "045", 45 + 1 = 46, shown as "046".
    ''' </summary>
    Private Sub AutoNumberButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoNumberButton.Click
        '入力チェック(O.K.なら更新)
        Dim wResult As Boolean = Me.checkInputData(3)
        If Not wResult Then Exit Sub

        'selected choice
        Dim wDistrictCode As String = DirectCast(DistrictCombobox.SelectedItem, CodeItemString).Code

        'check db
        If AppGlobal.DB Is Nothing Then Exit Sub
        If Not AppGlobal.DB.IsCreated Then Exit Sub

        Dim wString As String
        wString = "SELECT MAX([c_skey]) AS [SKEY_MAX] FROM [施設マスタ]"  '選択地区のSKEY最大値
        wString &= " WHERE [c_key]=" & Me.GetSqlStringValue(wDistrictCode)
        wString &= " ;"
        ' The loop repeats only when the read throws a MessageDialogErrorException and the user
        ' agrees to switch databases. Every other path leaves after one pass.
        Do
            Dim wDatabaseIndex As Integer = Integer.MinValue

            Dim wTable As DataTable = Nothing
            Dim wIndex As Integer = Integer.MinValue  'データベースで取得した連番

            Try
                wTable = AppGlobal.DB.GetDataTable(wString)
                Dim iH1 As Integer = AppGlobal.System.PlaceHomeCode1
                Dim iH2 As Integer = AppGlobal.System.PlaceHomeCode2
                ' An empty result, or a SKEY_MAX that is not numeric (MAX over a district with no
                ' facilities gives one row with no value), starts numbering at 0, so the first
                ' proposal is "001" for three digits.
                If wTable.Rows.Count < 1 Then
                    wIndex = 0
                Else
                    Dim wSkey As String
                    wSkey = Me.GetString(wTable.Rows(0).Item("SKEY_MAX"))
                    If IsNumeric(wSkey) Then
                        ' The first PlaceHomeCode1 characters hold the district code and are
                        ' skipped. The next PlaceHomeCode2 characters are parsed as the facility
                        ' number.
                        wIndex = CInt(Me.GetString(wTable.Rows(0).Item("SKEY_MAX")).Substring(iH1, iH2))
                    Else
                        wIndex = 0
                    End If
                End If
                ' At 999 no number is proposed: the box is cleared and focused. The table is
                ' disposed and nulled here, so the Finally block skips it when Exit Do leaves the
                ' Try.
                If wIndex = 999 Then
                    Me.ShowInformationBox(Me, "該当の地区は施設番号が999まで登録されています。↓自動発番はできません。")
                    HomeCodeTextbox.Text = Nothing
                    HomeCodeTextbox.Select()
                    wTable.Dispose()
                    wTable = Nothing
                    Exit Do
                Else
                    ' Example: 12 becomes 13, shown as "013" when PlaceHomeCode2 is 3.
                    wIndex = wIndex + 1
                    HomeCodeTextbox.Text = wIndex.ToString("d" & iH2)
                End If
            Catch ex As Exception
                ' A failed read leaves the facility-number box empty, so no half-computed number
                ' is shown.
                Me.ShowErrorBox(AppGlobal.User, "施設マスタの情報取得中にエラーが発生しました。", ex, wString)
                HomeCodeTextbox.Text = Nothing
                If TypeOf ex Is MessageDialogErrorException Then
                    wDatabaseIndex = DirectCast(ex, MessageDialogErrorException).DatabaseIndex
                End If
            Finally
                If wTable IsNot Nothing Then
                    wTable.Dispose()
                    wTable = Nothing
                End If
            End Try
            'データベースの切り替えを伴う再試行
            If wDatabaseIndex = Integer.MinValue OrElse SwitchAliveDatabase(wDatabaseIndex) <> System.Windows.Forms.DialogResult.Yes Then Exit Do
        Loop
    End Sub
    ''' <summary>
    ''' Deletion needs kind-2 validation and then checkCanDelete. The form is locked with a wait
    ''' cursor while deleteHomeMaster runs. Afterwards the form is cleared and reloaded, whatever
    ''' the delete result was.
    ''' </summary>
    Private Sub BtnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        '入力チェック(O.K.なら更新)
        Dim wResult As Boolean = checkInputData(2)
        If wResult Then
            wResult = checkCanDelete()
        End If
        If Not wResult Then Exit Sub

        ' Disabling the form during the delete stops further clicks and edits until it returns.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        '削除SQL発行
        wResult = deleteHomeMaster()
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
        If wResult Then
            Me.ShowInformationBox(Me, "施設情報を削除しました。")
        End If

        ' Clearing runs whether or not the delete succeeded. A failure is reported only by the
        ' absence of the success message.
        Me.clearControls()

        ' Reset after clearing, because text changes made while clearing would otherwise leave the
        ' form marked as edited.
        mIsEdit = False
        ' Form_Shown is run again to reload the lists. The district index is saved first and
        ' restored afterwards, so the user stays on the same district.
        Dim iIndex As System.Int32 = DistrictList.SelectedIndex
        Me.Form_Shown(sender, e)
        DistrictList.SelectedIndex = iIndex
        FacilitiesList.Select()
    End Sub
#End Region

#Region " データ整合性確認・保存"
    '-------------------- 機能等-------------------------
    'データの整合性チェック(整合性に問題なければTrueを返す)
    '　　　　　　　　　　　　-----------------------------
    '引数
    '　　cKbn:画面上の操作･･･「1」：追加修正,「2」：削除,「3」：自動発番,「4」：郵便番号検索(filter select)
    Private Function checkInputData(ByVal cKbn As Integer) As Boolean
        ' Checks run in a fixed order. The first failure shows a message, focuses the field and
        ' returns False. Each text field is trimmed for every kind, even kinds that do not
        ' validate it. Only kind 2 loads the stored record and checks vote references. Kinds 1 and
        ' 3 recheck the district, and kind 1 alone rechecks the facility category.
        Dim wTable As DataTable
        Dim wString As String
        Dim wString2 As String

        If cKbn <> 4 Then
            'Filterの選択で地区名の入力は常にあるので不要
            '地区名
            wString = DistrictCombobox.Text.Trim
            If wString.Length < 1 Then
                Me.ShowInformationBox(Me, "地区を選択してください。")
                DistrictCombobox.Select()
                Return False
            End If
        End If

        If cKbn = 1 Then
            '施設区分の選択
            wString = HomeDivideCombobox.Text.Trim
            If wString.Length < 1 Then
                Me.ShowInformationBox(Me, "施設区分を選択してください。")
                HomeDivideCombobox.Select()
                Return False
            End If
        End If

        '施設番号
        HomeCodeTextbox.Text = HomeCodeTextbox.Text.Trim
        ' For add/update and delete, the number must be exactly PlaceHomeCode2 characters, all
        ' digits. With 3 digits, "07" and "0a7" are rejected and "007" passes.
        If cKbn = 1 Or cKbn = 2 Then
            wString = HomeCodeTextbox.Text
            If wString.Length < 1 Then
                Me.ShowInformationBox(Me, "施設番号を入力してください。")
                HomeCodeTextbox.Select()
                Return False
            Else
                Dim iDigits As Integer = AppGlobal.System.PlaceHomeCode2
                If wString.Length <> iDigits Or Regex.IsMatch(wString, "[^0-9]+") Then
                    Me.ShowInformationBox(Me, "施設番号を正しく入力してください。")
                    HomeCodeTextbox.Select()
                    Return False
                End If
            End If
        End If

        '施設名
        HomeNameTextbox.Text = HomeNameTextbox.Text.Trim
        wString = HomeNameTextbox.Text
        ' The name is required only for add/update. Over 30 characters, the user is asked to
        ' confirm, and saving continues only on Yes.
        If cKbn = 1 Then
            If wString.Length < 1 Then
                Me.ShowInformationBox(Me, "施設名を入力してください。")
                HomeNameTextbox.Select()
                Return False
            ElseIf wString.Length > 30 Then
                Dim wResult As Boolean = Me.ShowQuestionBox(Me, "施設名が30文字を超えています。" & vbCrLf & "ラベル出力では表示が切れてしまいますが、このまま登録しますか?", False)
                If Not wResult Then
                    HomeNameTextbox.Select()
                    Return False
                End If
            End If
        End If

        '郵便番号上３桁入力チェック
        ZIPCodeOneTextboxNumberOnly.Text = ZIPCodeOneTextboxNumberOnly.Text.Trim
        wString = ZIPCodeOneTextboxNumberOnly.Text
        ' Both postal parts are optional, but a part that is filled must have exactly 3 or 4
        ' digits.
        If cKbn = 1 Or cKbn = 4 Then
            If wString.Length > 0 Then
                If wString.Length <> 3 Or Regex.IsMatch(wString, "[^0-9]+") Then
                    Me.ShowInformationBox(Me, "郵便番号上３桁を正しく入力してください。")
                    ZIPCodeOneTextboxNumberOnly.Select()
                    Return False
                End If
            End If
        End If

        '郵便番号下４桁入力チェック
        ZIPCodeTwoTextboxNumberOnly.Text = ZIPCodeTwoTextboxNumberOnly.Text.Trim
        wString = ZIPCodeTwoTextboxNumberOnly.Text
        If cKbn = 1 Or cKbn = 4 Then
            If wString.Length > 0 Then
                If wString.Length <> 4 Or Regex.IsMatch(wString, "[^0-9]+") Then
                    Me.ShowInformationBox(Me, "郵便番号下４桁を正しく入力してください。")
                    ZIPCodeTwoTextboxNumberOnly.Select()
                    Return False
                End If
            End If
        End If

        If cKbn = 1 Then
            '郵便番号入力チェック(Filter選択時以外)
            wString = ZIPCodeOneTextboxNumberOnly.Text
            wString2 = ZIPCodeTwoTextboxNumberOnly.Text
            ' And binds tighter than Or, so this reads (upper empty and lower filled) or (upper
            ' filled and lower empty). Filling one part without the other is rejected.
            If wString.Length < 1 And wString2.Length > 0 Or wString.Length > 0 And wString2.Length < 1 Then
                Me.ShowInformationBox(Me, "郵便番号の一方のみの入力はできません。")
                ZIPCodeOneTextboxNumberOnly.Select()
                Return False
            End If
        End If

        '住所
        AddressOneTextbox.Text = AddressOneTextbox.Text.Trim

        '電話番号入力チェック
        TelephoneNumberTextboxNumberOnly.Text = TelephoneNumberTextboxNumberOnly.Text.Trim
        wString = TelephoneNumberTextboxNumberOnly.Text
        If cKbn = 1 Then
            If wString.Length > 0 Then
                ' Only digits and hyphens are allowed, so "03-1234-5678" passes and "03(1234)5678"
                ' fails.
                If Regex.IsMatch(wString, "[^0-9-]+") Then
                    Me.ShowInformationBox(Me, "電話番号を正しく入力してください。")
                    TelephoneNumberTextboxNumberOnly.Select()
                    Return False
                End If
            End If
        End If

        '投票管理者
        VoteManagerTextbox.Text = VoteManagerTextbox.Text.Trim

        wTable = Nothing
        ' Delete first reloads the stored record into the form, replacing what was typed. A
        ' missing row and a failed read (Nothing) are both reported as not registered.
        If cKbn = 2 Then
            '対象の施設データを取得
            wTable = getHomeMasterData()
            If wTable Is Nothing OrElse wTable.Rows.Count < 1 Then
                Me.ShowInformationBox(Me, "該当する施設は、未登録または既に削除されています。")
                HomeCodeTextbox.Select()
                Return False
            Else
                Me.showHomeMasterData(wTable)
            End If
        End If
        If cKbn = 2 Then
            '投票情報の施設番号の整合性確認(投票情報にないか)
            wTable = checkVoteInformationData()
            ' Nothing means the database was unavailable or the read failed, and an error box has
            ' already been shown for a failed read. Any row means the facility is referenced in
            ' 投票情報, so deletion is refused.
            If wTable Is Nothing Then
                HomeCodeTextbox.Select()
                Return False
            End If
            If wTable IsNot Nothing Then
                If wTable.Rows.Count > 0 Then
                    Me.ShowInformationBox(Me, "該当する施設は、投票情報に不在施設として登録されています。")
                    HomeCodeTextbox.Select()
                    Return False
                End If
            End If
        End If

        ' Fails only when the check returns a table with zero rows. Then the district list is
        ' reloaded and its selection cleared. A Nothing result lets validation continue.
        If cKbn = 1 Or cKbn = 3 Then
            '選択地区があることを確認(地区情報が変更されていない)
            wTable = checkHomeClassMasterData()
            If wTable IsNot Nothing Then
                If wTable.Rows.Count < 1 Then
                    Me.ShowInformationBox(Me, "既に地区情報が変更されています。")
                    Dim wResult As Boolean = Me.getHomeClassMasterData()
                    DistrictCombobox.Select()
                    Return False
                End If
            End If
        End If

        ' Same existence recheck for the facility category, followed by a reload of that list.
        If cKbn = 1 Then
            '選択施設区分があることを確認(施設区分情報が変更されていない)
            wTable = checkHomeDivideMasterData()
            If wTable IsNot Nothing Then
                If wTable.Rows.Count < 1 Then
                    Me.ShowInformationBox(Me, "既に施設区分情報が変更されています。")
                    Dim wResult As Boolean = Me.getHomeDivideMasterData()
                    HomeDivideCombobox.Select()
                    Return False
                End If
            End If
        End If

        Return True
    End Function
    '------------------------------------------
    '当該の施設マスタのデータを取得する
    '------------------------------------------
    '　戻り値･･･取得できれば「DataTable」
    '------------------------------------------
    Private Function getHomeMasterData() As DataTable
        'selected choice
        Dim wDistrictCode As String = DirectCast(DistrictCombobox.SelectedItem, CodeItemString).Code

        'check db
        If AppGlobal.DB Is Nothing Then Return Nothing
        ' Returns Nothing when no database is usable. The caller treats that the same as a record
        ' that was not found.
        If Not AppGlobal.DB.IsCreated Then Return Nothing

        Dim wString As String
        wString = "SELECT [c_key], [c_skey], [c_data] , [c_swk],"
        wString &= " [c_ad], [c_seki], [c_scd], [c_ad1] "
        wString &= " FROM [施設マスタ]"
        ' The key joins the selected district code and the facility-number text, so district "01"
        ' with number "045" looks up "01045".
        wString &= " WHERE [c_skey]=" & Me.GetSqlStringValue(wDistrictCode & HomeCodeTextbox.Text)
        wString &= " ;"
        Dim wTable As DataTable = Nothing
        ' Reads once. It repeats only after a switch the user confirms. A failed read leaves
        ' wTable as Nothing.
        Do
            Dim wDatabaseIndex As Integer = Integer.MinValue
            Try
                wTable = AppGlobal.DB.GetDataTable(wString)
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "施設マスタの情報取得中にエラーが発生しました。", ex, wString)
                If wTable IsNot Nothing Then
                    wTable.Dispose()
                    wTable = Nothing
                End If
                If TypeOf ex Is MessageDialogErrorException Then
                    wDatabaseIndex = DirectCast(ex, MessageDialogErrorException).DatabaseIndex
                End If
            End Try
            'データベースの切り替えを伴う再試行
            If wDatabaseIndex = Integer.MinValue OrElse SwitchAliveDatabase(wDatabaseIndex) <> System.Windows.Forms.DialogResult.Yes Then Exit Do
        Loop
        Return wTable
    End Function
    '------------------------------------------
    '画面上に【施設マスタ】のデータを表示する
    '------------------------------------------
    '　引数　「wTable」･･･施設マスタのデータ
    '　戻り値･･･取得できれば「True」
    '------------------------------------------
    Private Function showHomeMasterData(ByVal wTable As DataTable) As Boolean
        ' Reads only the first row, so the caller must pass a table with at least one row. The
        ' return value is always True.
        Dim [iN] As Integer
        Dim iSetNo As Integer

        '地区
        Dim wCode As String = Me.GetString(wTable.Rows(0).Item("c_key"))
        ' Selects the district whose code equals c_key. If no item matches, the current selection
        ' is left as it was.
        For [iN] = 0 To DistrictCombobox.Items.Count - 1
            If wCode.Equals(DirectCast(DistrictCombobox.Items([iN]), CodeItemString).Code) Then
                DistrictCombobox.SelectedIndex = [iN]
                Exit For
            End If
        Next [iN]

        '施設区分コード
        wCode = Me.GetString(wTable.Rows(0).Item("c_scd"))
        For [iN] = 0 To HomeDivideCombobox.Items.Count - 1
            If wCode.Equals(DirectCast(HomeDivideCombobox.Items([iN]), CodeItemString).Code) Then
                HomeDivideCombobox.SelectedIndex = [iN]
                Exit For
            End If
        Next [iN]

        '施設番号
        Dim wSkey As String
        Dim iH1 As Integer
        Dim iH2 As Integer
        wSkey = Me.GetString(wTable.Rows(0).Item("c_skey"))
        iH1 = AppGlobal.System.PlaceHomeCode1
        iH2 = AppGlobal.System.PlaceHomeCode2
        ' Shows the facility-number part of the stored key, with the district prefix removed.
        HomeCodeTextbox.Text = wSkey.Substring(iH1, iH2)

        '施設
        HomeNameTextbox.Text = Me.GetString(wTable.Rows(0).Item("c_data"))

        '郵便番号
        Dim wZIP As String = Me.GetString(wTable.Rows(0).Item("c_ad1"))
        ' The postal code is stored as one string. At 7 or more characters it is split into 3 + 4,
        ' so "1234567" gives "123" and "4567". Shorter values clear both boxes.
        If wZIP.Length > 6 Then
            ZIPCodeOneTextboxNumberOnly.Text = wZIP.Substring(0, 3)
            ZIPCodeTwoTextboxNumberOnly.Text = wZIP.Substring(3, 4)
        Else
            ZIPCodeOneTextboxNumberOnly.Text = String.Empty
            ZIPCodeTwoTextboxNumberOnly.Text = String.Empty
        End If

        '住所
        AddressOneTextbox.Text = Me.GetString(wTable.Rows(0).Item("c_ad"))

        '電話番号／投票管理者
        Dim wTel As String = Me.GetString(wTable.Rows(0).Item("c_seki"))
        Dim wTelArray() As String
        Dim wDelimiterZ As String = ChrW(&H3000) '全角空白
        Dim wDelimiterH As String = " " '半角空白
        ' c_seki holds the telephone number and the vote manager in one value. It is split once at
        ' the first full-width space and, separately, at the first half-width space, keeping at
        ' most two parts each time.
        wTelArray = Split(wTel, wDelimiterZ, 2)
        ' Makes index 1 exist when there is no delimiter. The added element is Nothing and becomes
        ' an empty string below.
        ReDim Preserve wTelArray(1)
        If wTelArray(0) Is Nothing Then
            wTelArray(0) = String.Empty
        Else
            wTelArray(0) = Trim(wTelArray(0))
        End If
        If wTelArray(1) Is Nothing Then
            wTelArray(1) = String.Empty
        Else
            wTelArray(1) = Trim(wTelArray(1))
        End If

        Dim wTelArrayH() As String
        wTelArrayH = Split(wTel, wDelimiterH, 2)
        ReDim Preserve wTelArrayH(1)
        If wTelArrayH(0) Is Nothing Then
            wTelArrayH(0) = String.Empty
        Else
            wTelArrayH(0) = Trim(wTelArrayH(0))
        End If
        If wTelArrayH(1) Is Nothing Then
            wTelArrayH(1) = String.Empty
        Else
            wTelArrayH(1) = Trim(wTelArrayH(1))
        End If

        Select Case True
            Case wTelArray(0).Length > 0 And Regex.IsMatch(wTelArray(0), "^[0-9-]+")
                TelephoneNumberTextboxNumberOnly.Text = wTelArray(0)
            Case wTelArrayH(0).Length > 0 And Regex.IsMatch(wTelArrayH(0), "^[0-9-]+")
                TelephoneNumberTextboxNumberOnly.Text = wTelArrayH(0)
            Case Else
                TelephoneNumberTextboxNumberOnly.Text = String.Empty
        End Select

        ' The vote manager is the second part of the full-width split, else the second part of the
        ' half-width split. When no telephone number was found, it is the whole first part.
        ' Example: "X" alone gives no number and the manager "X".
        Select Case True
            Case wTelArray(1).Length > 0
                VoteManagerTextbox.Text = wTelArray(1)
            Case wTelArrayH(1).Length > 0
                VoteManagerTextbox.Text = wTelArrayH(1)
            Case TelephoneNumberTextboxNumberOnly.Text = String.Empty And wTelArray(0).Length > 0
                VoteManagerTextbox.Text = wTelArray(0)
            Case TelephoneNumberTextboxNumberOnly.Text = String.Empty And wTelArrayH(0).Length > 0
                VoteManagerTextbox.Text = wTelArrayH(0)
            Case Else
                VoteManagerTextbox.Text = String.Empty
        End Select

        '敬称
        Dim wStr As String = Me.GetString(wTable.Rows(0).Item("c_swk"))
        ' Selects the honorific whose display text equals c_swk. If the last item does not match
        ' either, the selection is cleared and the stored text is typed into the combo box. An
        ' empty list leaves it unchanged.
        For iSetNo = 0 To HonorificCombobox.Items.Count - 1
            If wStr = HonorificCombobox.GetItemText(HonorificCombobox.Items(iSetNo)) Then
                HonorificCombobox.SelectedIndex = iSetNo
                Exit For
            Else
                If iSetNo = HonorificCombobox.Items.Count - 1 Then
                    HonorificCombobox.SelectedIndex = -1
                    HonorificCombobox.Text = wStr
                End If
            End If
        Next

        Return True
    End Function
    '------------------------------------------
    '投票情報【不在施設テーブル】を整合性チェック
    '------------------------------------------
    '　戻り値･･･途中でエラーとなった場合、「Nothing」
    '------------------------------------------
    Private Function checkVoteInformationData() As DataTable
        'selected choice
        Dim wDistrictCode As String = DirectCast(DistrictCombobox.SelectedItem, CodeItemString).Code

        'check db
        If AppGlobal.DB Is Nothing Then Return Nothing
        ' Returns Nothing when no database is usable, which makes kind-2 validation fail without a
        ' message.
        If Not AppGlobal.DB.IsCreated Then Return Nothing

        Dim wString As String
        wString = "SELECT [不在施設番号] FROM [投票情報]"
        ' Finds any vote record whose 不在施設番号 equals the district code followed by the facility
        ' number.
        wString &= " WHERE [不在施設番号]=" & Me.GetSqlStringValue(wDistrictCode & HomeCodeTextbox.Text)
        wString &= " ;"
        Dim wTable As DataTable = Nothing
        Do
            Dim wDatabaseIndex As Integer = Integer.MinValue
            Try
                wTable = AppGlobal.DB.GetDataTable(wString)
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "投票情報の取得中にエラーが発生しました。", ex, wString)
                If wTable IsNot Nothing Then
                    wTable.Dispose()
                    wTable = Nothing
                End If
                If TypeOf ex Is MessageDialogErrorException Then
                    wDatabaseIndex = DirectCast(ex, MessageDialogErrorException).DatabaseIndex
                End If
            End Try
            'データベースの切り替えを伴う再試行
            If wDatabaseIndex = Integer.MinValue OrElse SwitchAliveDatabase(wDatabaseIndex) <> System.Windows.Forms.DialogResult.Yes Then Exit Do
        Loop
        ' A table with rows means the facility is in use. An empty table means it is not
        ' referenced. Nothing means the read failed.
        Return wTable
    End Function
#End Region

End Class
