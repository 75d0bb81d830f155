' Handles data loading and input checks for the election master registration form.
' getElectionMastorData fills CmbElectionType from 選挙種別マスタ, and picking a kind copies that kind's
' names and age into the text boxes. Leaving TxtExecuteDay reloads the 選挙情報 rows for that day.
' getInputData turns the controls into an ElectionData. checkCanUpdate and checkCanDelete refuse
' changes once 投票情報 rows point at the election, and checkNowSaveData compares the cached
' AppGlobal.Election with a fresh read. loadElectionData resets the shared edit state (mIsEdit,
' mEditData, mCanAdd), refreshes AppGlobal.Election and redraws the list.
Partial Public Class マスタ登録_選挙
    Inherits マスタ登録_Basis

    ''' <summary>
    ''' 開催種別の選択が変更された時
    ''' </summary>
    ''' <param name='sender'>発生元オブジェクト</param>
    ''' <param name='e'>イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub CmbElectionType_SelectedIndexChanged(sender As Object, _
                                                     e As EventArgs) Handles CmbElectionType.SelectedIndexChanged

        ' SelectedIndex is -1 whenever the list is cleared or deselected, which clearControls and
        ' getElectionMastorData both do, so those resets must not try to fill defaults.
        If CmbElectionType.SelectedIndex < 0 Then
            Exit Sub
        End If

        ' The item's Code is the 選挙種別 key stored by getElectionMastorData, and it is the key used
        ' to find the master row below.
        Dim strSelectItem As String = DirectCast(CmbElectionType.SelectedItem, CodeItemString).Code
        Dim recMaster As DataRow = Nothing

        Try
            ' Only the first matching row is used. If Select throws, for example on a malformed
            ' filter, the Catch leaves recMaster as Nothing and the handler exits without touching
            ' any control.
            Dim recBacks() As DataRow = mMst選挙種別.Select("[選挙種別]='" & strSelectItem & "'")
            If 0 < recBacks.Length Then
                recMaster = recBacks(0)
            End If
        Catch ex As Exception
            recMaster = Nothing
        End Try

        If recMaster Is Nothing Then
            Exit Sub
        End If

        ' With no record being edited (mEditData is Nothing), each name box is overwritten with
        ' the master default. While editing, only empty boxes are filled, so saved names survive a
        ' kind change. For example, an edited name of "X" stays "X", but an empty box receives the
        ' master 名称.
        If (mEditData Is Nothing) Or _
           (TxtElectionName.Text.Length < 1) Then
            TxtElectionName.Text = Me.GetString(recMaster("名称"))
        End If
        If (mEditData Is Nothing) Or _
           (TxtElectionNameF.Text.Length < 1) Then
            TxtElectionNameF.Text = Me.GetString(recMaster("正式名"))
        End If
        If (mEditData Is Nothing) Or _
           (TxtElectionNameS.Text.Length < 1) Then
            TxtElectionNameS.Text = Me.GetString(recMaster("短縮名"))
        End If
        ' The age box is trimmed before the length test, so whitespace-only text counts as empty
        ' here, unlike the three name boxes.
        If (mEditData Is Nothing) Or _
           (TxtAge.Text.Trim.Length < 1) Then
            TxtAge.Text = defaultAgeText(recMaster)
        End If

        ' Day defaults are applied on every kind change, in edit mode as well, and after the text
        ' boxes are filled.
        setDefaultDay(recMaster)

    End Sub

    ''' <summary>
    ''' 執行日テキストボックスからフォーカスが離れた時
    ''' </summary>
    ''' <param name="sender">発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub TxtExecuteDay_LostFocus(sender As Object, _
                                        e As EventArgs) Handles TxtExecuteDay.LostFocus

        Dim dtExecuteDay As DateTime = Nothing
        Dim strInputDay As String = TxtExecuteDay.Text
        ' If the text does not parse, focus is sent back to the box and nothing else updates, so
        ' the label and the loaded data stay as they were.
        If Not AppGlobal.Format.TryParseDate(strInputDay, dtExecuteDay) Then
            Me.TxtExecuteDay.Select()
            Exit Sub
        End If
        ' The parsed date is turned into the SQL day literal that the WHERE clause below compares
        ' with [執行日].
        Dim strExecuteDay As String = GetSqlDayValue(dtExecuteDay)
        Dim strSql As String = "SELECT [執行日] FROM [選挙情報] WHERE [執行日] = " & strExecuteDay & ";"

        ' The label gets the day before the execution day but stays hidden. It is shown only when
        ' both early-vote boxes hold text, and then it shows the end-box text instead of this
        ' computed day.
        Dim strBeforeDateE As String = AppGlobal.Format.ToJP(dtExecuteDay.AddDays(-1))
        Label_TxtBeforeDayE.Text = strBeforeDateE
        Label_TxtBeforeDayE.Visible = False
        If TxtBeforeDayS.Text.Length > 0 And TxtBeforeDayE.Text.Length > 0 Then
            Label_TxtBeforeDayE.Visible = True
            Label_Kara.Visible = True
            Label_TxtBeforeDayE.Text = TxtBeforeDayE.Text
        End If

        ' The raw box text goes through ToGG here rather than the parsed dtExecuteDay, so
        ' getExecutionID receives whatever form ToGG produces from the typed text.
        getExecutionID(AppGlobal.Format.ToGG(TxtExecuteDay.Text))

        Dim dtElection As DataTable = Nothing
        ' Fills the form controls from the 選挙情報 rows of the same execution day. The returned table
        ' is not used further in this handler.
        GetElectionDataAllControl("選挙情報", " WHERE [執行日] = " & strExecuteDay & ";", dtElection)

    End Sub

    ''' <summary>
    ''' 削除が可能か確認する
    ''' </summary>
    ''' <param name='datDelete'>削除するデータ</param>
    ''' <remarks></remarks>
    Private Function checkCanDelete(ByRef datDelete As ElectionData) As Boolean

        ' Deletion is allowed by default. Only an existing 投票情報 row for this ID, or a failed
        ' query, turns it off.
        Dim result As Boolean = True

        'データベース内の投票情報を検索するSQL 選挙ID
        Dim strSqlTemplate As String
        ' TOP 1 is enough because only the existence of a linked vote row matters, not how many
        ' there are.
        strSqlTemplate = "SELECT TOP 1 * FROM [投票情報] WHERE [選挙ID]=" & datDelete.ID.ToString() & ";"

        '実行
        Dim dtbCheck As DataTable = Nothing
        Try
            dtbCheck = AppGlobal.DB.GetDataTable(strSqlTemplate)

            '関連データの有無
            If 0 < dtbCheck.Rows.Count Then
                '論外なのでエラー
                ShowInformationBox(Me, "関連する投票情報が存在します。↓選挙情報の削除を行うことはできません。")
                result = False
            End If

        Catch expErr As Exception
            '失敗しているので中断
            Call ShowErrorBox(AppGlobal.User, _
                              "投票情報の確認中にエラーが発生しました。", _
                              expErr, strSqlTemplate)
            ' A failed check counts as "cannot delete", so the caller never deletes without a
            ' successful lookup.
            result = False

        Finally
            ' The Finally block disposes the table on both the success path and the error path.
            If dtbCheck IsNot Nothing Then
                dtbCheck.Dispose()
                dtbCheck = Nothing
            End If
        End Try

        Return result

    End Function

    ''' <summary>
    ''' 変更が可能か確認する
    ''' </summary>
    ''' <param name='datEdit'>保存された古いデータ</param>
    ''' <param name='datInput'>入力されている新規データ</param>
    ''' <remarks></remarks>
    Private Function checkCanUpdate(ByRef datEdit As ElectionData, _
                                    ByRef datInput As ElectionData) As Boolean

        '編集データが無いので確認不要
        If datEdit Is Nothing Then
            ' A record that has not been saved yet has no stored ID, so no vote rows can refer to
            ' it.
            Return True
        End If

        Dim result As Boolean = True

        'データベース内の投票情報を検索するSQL 選挙ID
        Dim strSqlTemplate As String
        ' The lookup uses the stored record's ID, because any existing votes are linked to the
        ' saved election and not to the new input.
        strSqlTemplate = "SELECT TOP 1 * FROM [投票情報] WHERE [選挙ID]=" & datEdit.ID.ToString() & ";"

        '実行
        Dim dtbCheck As DataTable = Nothing
        Try
            dtbCheck = AppGlobal.DB.GetDataTable(strSqlTemplate)

            '関連データの有無
            If 0 < dtbCheck.Rows.Count Then
                '執行日変更の場合論外なのでエラー
                If datEdit.ExecuteDay <> datInput.ExecuteDay Then
                    ' Each later test is guarded by result, so only the first differing field is
                    ' reported. For example, if both the execution day and the age changed, only
                    ' the execution-day message appears. Names, the public day, the overseas start
                    ' and the entry day are not checked, so they may change even when votes exist.
                    ShowInformationBox(Me, "関連する投票情報が存在します。↓執行日の変更を行うことはできません。")
                    result = False
                End If
                '選挙種別
                If result Then
                    If datEdit.KindCode <> datInput.KindCode Then
                        ShowInformationBox(Me, "関連する投票情報が存在します。↓選挙種別の変更を行うことはできません。")
                        result = False
                    End If
                End If
                '交付開始日
                If result Then
                    If datEdit.DeliverStart <> datInput.DeliverStart Then
                        ShowInformationBox(Me, "関連する投票情報が存在します。↓交付開始日の変更を行うことはできません。")
                        result = False
                    End If
                End If
                '交付終了日
                If result Then
                    If datEdit.DeliverEnd <> datInput.DeliverEnd Then
                        ShowInformationBox(Me, "関連する投票情報が存在します。↓交付終了日の変更を行うことはできません。")
                        result = False
                    End If
                End If
                '受理開始日
                If result Then
                    If datEdit.AcceptStart <> datInput.AcceptStart Then
                        ShowInformationBox(Me, "関連する投票情報が存在します。↓受理開始日の変更を行うことはできません。")
                        result = False
                    End If
                End If
                '期日前投票開始日
                If result Then
                    If datEdit.VoteStart <> datInput.VoteStart Then
                        ShowInformationBox(Me, "関連する投票情報が存在します。↓期日前投票開始日の変更を行うことはできません。")
                        result = False
                    End If
                End If
                '執行日満年齢
                If result Then
                    ' The voting age is the last field that is frozen once votes exist.
                    If datEdit.VotingAge <> datInput.VotingAge Then
                        ShowInformationBox(Me, "関連する投票情報が存在します。↓執行日満年齢の変更を行うことはできません。")
                        result = False
                    End If
                End If
            End If

        Catch expErr As Exception
            '失敗しているので中断
            Call ShowErrorBox(AppGlobal.User, _
                              "投票情報の確認中にエラーが発生しました。", _
                              expErr, strSqlTemplate)
            ' A query error blocks the update in the same way as a conflicting field does.
            result = False

        Finally
            If dtbCheck IsNot Nothing Then
                dtbCheck.Dispose()
                dtbCheck = Nothing
            End If
        End Try

        Return result

    End Function

    ''' <summary>
    ''' 保存されている選挙情報が最新か確認する
    ''' </summary>
    ''' <remarks></remarks>
    Private Function checkNowSaveData() As Boolean

        Dim resultNow As Boolean = True
        ' The form is disabled while the database is read so the user cannot act in between. The
        ' previous Enabled value is restored afterward rather than being forced back to True.
        Dim EBackup As Boolean = Me.Enabled
        Me.Enabled = False

        Dim datJust As New ElectionInformation
        Try
            ' A fresh ElectionInformation is loaded and compared with the cached
            ' AppGlobal.Election. The result depends on how ElectionInformation.Equals compares
            ' the two objects.
            datJust.GetData(AppGlobal.DB)
            resultNow = AppGlobal.Election.Equals(datJust)

            If Not resultNow Then
                ShowInformationBox(Me, "選択した執行日の全ての選挙情報が削除されたか、" &
                                        "↓選挙情報が他のユーザーによって変更されている可能性があります。↓" &
                                        My.Resources.Title & "を一旦終了してから" &
                                        "↓もう一度内容を確認してください。")
            End If
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, _
                              "選挙情報の確認中にエラーが発生しました。", ex)
            ' Any read error is treated as "not current", so callers stop instead of saving over
            ' data they could not verify.
            resultNow = False
        End Try

        datJust = Nothing
        ' This restore runs after the Try block in both outcomes, so a failed read does not leave
        ' the form locked.
        Me.Enabled = EBackup

        Return resultNow

    End Function

    ''' <summary>
    ''' コントロールをクリアするプロシージャ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub clearControls()

        Dim index As Integer
        ' Each child is first cast to ControlBasisTextbox. DirectCast throws for any other type,
        ' and the Catch then tries ControlBasisCombobox. Controls that are neither, such as
        ' labels, fail both casts and are silently left unchanged.
        For index = 0 To EditPanel.Controls.Count - 1
            Try
                DirectCast(EditPanel.Controls(index), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    DirectCast(EditPanel.Controls(index), ControlBasisCombobox).SelectedIndex = -1
                Catch ex1 As Exception
                End Try
            End Try
        Next
        ' The same clearing applies to EditPanel_Sub. 執行日Panel is not touched here;
        ' clearControls_Sub handles it separately.
        For index = 0 To EditPanel_Sub.Controls.Count - 1
            Try
                DirectCast(EditPanel_Sub.Controls(index), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    DirectCast(EditPanel_Sub.Controls(index), ControlBasisCombobox).SelectedIndex = -1
                Catch ex1 As Exception
                End Try
            End Try
        Next
        ' Hides the two labels that TxtExecuteDay_LostFocus may have made visible, so a cleared
        ' form shows no leftover early-vote range.
        Label_Kara.Visible = False
        Label_TxtBeforeDayE.Visible = False

    End Sub

    ''' <summary>
    ''' Clears only the text boxes and combo boxes in 執行日Panel, using the same cast-and-catch test
    ''' as clearControls, so the execution-day area can be reset on its own.
    ''' </summary>
    Private Sub clearControls_Sub()

        Dim index As Integer
        For index = 0 To 執行日Panel.Controls.Count - 1
            Try
                DirectCast(執行日Panel.Controls(index), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    DirectCast(執行日Panel.Controls(index), ControlBasisCombobox).SelectedIndex = -1
                Catch ex1 As Exception
                End Try
            End Try
        Next

    End Sub

    ''' <summary>
    ''' 選挙の個数を返す
    ''' </summary>
    ''' <returns>個数(エラー時は-1)</returns>
    ''' <remarks></remarks>
    Private Function getElectionCount() As Integer

        Dim result As Integer = 0
        ' COUNT(*) always returns one row, and its value is read through the [件数] alias.
        Dim strSql As String = "SELECT COUNT(*)AS[件数] FROM [選挙情報];"
        Dim dtInfo As DataTable = Nothing
        Try
            dtInfo = AppGlobal.DB.GetDataTable(strSql)
            If 0 < dtInfo.Rows.Count Then
                result = GetInteger(dtInfo.Rows(0)("件数"))
            End If

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "選挙情報の確認中にエラーが発生しました。", ex, strSql)
            ' On error this returns ADD_ITEM_ID, which the summary documents as -1.
            ' loadElectionData treats any count below zero as a failure.
            result = ADD_ITEM_ID

        Finally
            If dtInfo IsNot Nothing Then
                dtInfo.Dispose()
                dtInfo = Nothing
            End If
        End Try
        Return result

    End Function

    ''' <summary>
    ''' 選挙種別の一覧を取得し、コンボボックスのアイテムにする
    ''' </summary>
    ''' <returns>取得したDataTable</returns>
    ''' <remarks></remarks>
    Private Function getElectionMastorData() As DataTable

        ' The list is cleared before the database checks, so the early returns below leave an
        ' empty combo and not stale items.
        Me.CmbElectionType.Items.Clear()
        If AppGlobal.DB Is Nothing Then
            Return Nothing
        End If
        If Not AppGlobal.DB.IsCreated Then
            Return Nothing
        End If

        ' Syubetu picks the c_swk value for the current system kind. For the four named kinds
        ' AddKubun stays ADD_ITEM_ID and only that one value is queried. For example, 海区 gives
        ' WHERE [c_swk]='2', while any other system queries c_swk '0' OR '9'.
        Dim Syubetu As Integer = 0
        Dim AddKubun As Integer = ADD_ITEM_ID

        Select Case AppGlobal.System.SystemData
            Case SystemDataKind.農業委員会
                Syubetu = 1
            Case SystemDataKind.海区
                Syubetu = 2
            Case SystemDataKind.財産区
                Syubetu = 3
            Case SystemDataKind.土地改良区
                Syubetu = 4
            Case Else
                Syubetu = 0
                AddKubun = 9
        End Select

        ' The aliases rename the master's columns to the names read elsewhere. For example, 名称,
        ' 正式名 and 短縮名 are the columns CmbElectionType_SelectedIndexChanged reads from a kind row.
        Dim strSql As String = "SELECT" &
                               " [c_key]AS[選挙種別],[c_wk]AS[選挙区分],[c_swk]AS[名簿区分]," &
                               "[c_seki]AS[名称],[c_data]AS[正式名],[c_ad]AS[短縮名]," &
                               "[c_ad1]AS[公示日逆算],[c_ad2]AS[執行日満年齢]" &
                               " FROM [選挙種別マスタ]"
        strSql = strSql & " WHERE [c_swk]='" & AppGlobal.Format.ToStringNumber(Syubetu, "0") & "'"
        If AddKubun <> ADD_ITEM_ID Then
            strSql = strSql & " OR [c_swk]='" & AppGlobal.Format.ToStringNumber(AddKubun, "0") & "'"
        End If
        ' Sorting by c_key puts the combo items in code order.
        strSql = strSql & " ORDER BY [c_key]ASC;"

        Dim dtMaster As DataTable = Nothing
        Try
            dtMaster = AppGlobal.DB.GetDataTable(strSql)

            Dim rowIndex As Integer
            Dim strCode As String
            Dim strName As String
            For rowIndex = 0 To dtMaster.Rows.Count - 1
                strCode = Me.GetString(dtMaster.Rows(rowIndex)("選挙種別"))
                strName = Me.GetString(dtMaster.Rows(rowIndex)("名称"))
                ' Each item pairs the display name with the kind code. The code is read back later
                ' by the selection handler and by getInputData.
                Me.CmbElectionType.Items.Add(New CodeItemString(strName, strCode))
            Next

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "選挙種別の情報取得中にエラーが発生しました。", ex, strSql)
            ' On failure the table is disposed and Nothing is returned, and the combo is cleared
            ' so that no partial list remains.
            If dtMaster IsNot Nothing Then
                dtMaster.Dispose()
                dtMaster = Nothing
            End If
            Me.CmbElectionType.Items.Clear()
        End Try
        ' The list starts with no selection, so the selection handler's negative-index guard
        ' returns and no defaults are applied yet.
        Me.CmbElectionType.SelectedIndex = -1

        Return dtMaster

    End Function

    ''' <summary>
    ''' 執行日IDマスタの情報を取得する
    ''' </summary>
    ''' <returns>取得したデータテーブル(エラー・見つからない=Nothing)</returns>
    ''' <remarks></remarks>
    Private Function getExecuteDayIdData() As DataTable

        ' A missing or uncreated database returns Nothing, exactly as a query error does, so
        ' callers cannot tell the two cases apart.
        If AppGlobal.DB Is Nothing Then
            Return Nothing
        End If
        If Not AppGlobal.DB.IsCreated Then
            Return Nothing
        End If

        ' The aliases expose CodeI, DataD and DataS as 執行日ID, 執行日 and 内容.
        Dim strSql As String = "SELECT [CodeI]AS[執行日ID],[DataD]AS[執行日],[DataS]AS[内容]" & _
                               " FROM [執行日IDマスタ];"

        Dim dtThis As DataTable = Nothing
        Try
            dtThis = AppGlobal.DB.GetDataTable(strSql)

        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "執行日の情報取得中にエラーが発生しました。", ex, strSql)
            If dtThis IsNot Nothing Then
                dtThis.Dispose()
                dtThis = Nothing
            End If
        End Try
        Return dtThis

    End Function

    ''' <summary>
    ''' 執行日IDマスタのデータを削除する
    ''' </summary>
    ''' <returns>実行結果のデータテーブル(エラー=Nothing)</returns>
    ''' <remarks></remarks>
    Private Function deleteExecuteDayIdData() As DataTable

        If AppGlobal.DB Is Nothing Then
            Return Nothing
        End If
        If Not AppGlobal.DB.IsCreated Then
            Return Nothing
        End If

        ' There is no WHERE clause, so every row of 執行日IDマスタ is removed.
        Dim strSql As String = "DELETE" & _
                               " FROM [執行日IDマスタ];"

        Dim dtThis As DataTable = Nothing
        Try
            dtThis = AppGlobal.DB.GetDataTable(strSql)

        Catch ex As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "執行日の情報取得中にエラーが発生しました。", ex, strSql)
            If dtThis IsNot Nothing Then
                dtThis.Dispose()
                dtThis = Nothing
            End If
        End Try
        ' Returns whatever GetDataTable produced for the statement, or Nothing after an error.
        Return dtThis

    End Function

    ''' <summary>
    ''' 区分マスタのデータ数を取得
    ''' </summary>
    ''' <returns>取得したデータ数(エラー・対象項目なし＝-1、既存なし＝0)</returns>
    ''' <remarks></remarks>
    Private Function get選挙区分マスタData() As Integer

        ' An empty table yields 0, while an error yields ADD_ITEM_ID, which the summary gives as
        ' -1.
        Dim result As Integer = 0
        Dim strSql As String = "SELECT COUNT(*)AS[件数] FROM [選挙区分マスタ]"
        Dim dtExist As DataTable = Nothing
        Try
            dtExist = AppGlobal.DB.GetDataTable(strSql)
            If 0 < dtExist.Rows.Count Then
                result = GetInteger(dtExist.Rows(0)("件数"))
            End If

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "選挙区分マスタの取得中にエラーが発生しました。", ex, strSql)
            result = ADD_ITEM_ID

        Finally
            If dtExist IsNot Nothing Then
                dtExist.Dispose()
                dtExist = Nothing
            End If
        End Try

        Return result

    End Function

    ''' <summary>
    ''' 入力内容から選挙情報を作成する
    ''' </summary>
    ''' <returns>取得した選挙情報(エラー・見つからない場合=Null)</returns>
    ''' <remarks></remarks>
    Private Function getInputData() As ElectionData

        ' The fields are checked in screen order. The first failure shows a message and focuses
        ' its control, and every later check is skipped through isOk, so the user sees only one
        ' message.
        Dim result As New ElectionData()
        Dim isOk As Boolean = True

        Dim txtWork As String = TxtExecuteDay.Text.Trim
        '執行日
        If txtWork.Length < 1 Then
            ShowInformationBox(Me, "執行日を入力してください。")
            TxtExecuteDay.Select()
            isOk = False

        ElseIf Not AppGlobal.Format.TryParseDate(txtWork, result.ExecuteDay) Then
            ShowInformationBox(Me, "執行日に日付として使用できない値が入力されています。")
            TxtExecuteDay.Select()
            isOk = False

        End If
        '選挙ID
        If isOk Then
            txtWork = TxtElectionID.Text.Trim
            If txtWork.Length < 1 Then
                ShowInformationBox(Me, "「選挙ID」を入力してください。")
                TxtElectionID.Select()
                ' The election ID is only checked for presence and is not copied into result. A
                ' missing ID also re-enables Btn新規.
                Me.Btn新規.Enabled = True
                isOk = False
            End If
        End If
        '選挙種別
        If isOk Then
            If CmbElectionType.SelectedIndex < 0 Then
                ShowInformationBox(Me, "選挙種別を指定してください。")
                CmbElectionType.Select()
                isOk = False

            Else
                Dim intKind As Integer = ADD_ITEM_ID
                ' The combo code must parse as an integer and map to an ElectionKind other than
                ' NONE. Otherwise one shared message is shown.
                isOk = AppGlobal.Format.TryParseInteger(DirectCast(CmbElectionType.SelectedItem, CodeItemString).Code, intKind)
                If isOk Then
                    Try
                        result.KindCode = CType(intKind, ElectionKind)
                        isOk = (result.KindCode <> ElectionKind.NONE)
                    Catch ex As Exception
                        isOk = False
                    End Try
                End If
                If Not isOk Then
                    ShowInformationBox(Me, "選挙種別に使用できない値が指定されています。")
                    CmbElectionType.Select()
                    isOk = False
                End If
            End If
        End If
        '執行選挙名
        If isOk Then
            ' The execution name is required, while the short and official names below may be left
            ' empty.
            result.Name = TxtElectionName.Text.Trim
            If result.Name.Length < 1 Then
                ShowInformationBox(Me, "執行選挙名を入力してください。")
                TxtElectionName.Select()
                isOk = False
            End If
        End If
        '短縮名
        If isOk Then
            result.ShortName = TxtElectionNameS.Text.Trim
        End If
        '正式名
        If isOk Then
            result.OfficialName = TxtElectionNameF.Text.Trim
        End If
        '公示日・告示日
        If isOk Then
            txtWork = TxtNoticeDay.Text.Trim
            ' Optional dates: empty text leaves the field at its ElectionData default, and only
            ' non-empty text that fails to parse is an error. AndAlso keeps the parse from running
            ' on empty text.
            If (0 < txtWork.Length) AndAlso (Not AppGlobal.Format.TryParseDate(txtWork, result.PublicDay)) Then
                ShowInformationBox(Me, _
                                   "公示日/告示日に日付として使用" & _
                                   "できない値が入力されています。")
                TxtNoticeDay.Select()
                isOk = False
            End If
        End If
        '在外交付開始日
        If isOk Then
            txtWork = TxtOverseasDayS.Text.Trim
            If (0 < txtWork.Length) AndAlso (Not AppGlobal.Format.TryParseDate(txtWork, result.OverseasDeliverStart)) Then
                ShowInformationBox(Me, _
                                   "在外交付開始日に日付として使用" & _
                                   "できない値が入力されています。")
                TxtOverseasDayS.Select()
                isOk = False
            End If
        End If
        '交付開始日
        If isOk Then
            txtWork = TxtDeliveryDayS.Text.Trim
            If (0 < txtWork.Length) AndAlso (Not AppGlobal.Format.TryParseDate(txtWork, result.DeliverStart)) Then
                ShowInformationBox(Me, _
                                   "交付開始日に日付として使用" & _
                                   "できない値が入力されています。")
                TxtDeliveryDayS.Select()
                isOk = False
            End If
        End If
        '交付終了日
        If isOk Then
            txtWork = TxtDeliveryDayE.Text.Trim
            If (0 < txtWork.Length) AndAlso (Not AppGlobal.Format.TryParseDate(txtWork, result.DeliverEnd)) Then
                ShowInformationBox(Me, _
                                   "交付終了日に日付として使用" & _
                                   "できない値が入力されています。")
                TxtDeliveryDayE.Select()
                isOk = False
            End If
        End If
        '受理開始日
        If isOk Then
            txtWork = TxtAcceptDayS.Text.Trim
            If (0 < txtWork.Length) AndAlso (Not AppGlobal.Format.TryParseDate(txtWork, result.AcceptStart)) Then
                ShowInformationBox(Me, _
                                   "受理開始日に日付として使用" & _
                                   "できない値が入力されています。")
                TxtAcceptDayS.Select()
                isOk = False
            End If
        End If
        '期日前投票期間
        If isOk Then
            txtWork = TxtBeforeDayS.Text.Trim
            If (0 < txtWork.Length) AndAlso (Not AppGlobal.Format.TryParseDate(txtWork, result.VoteStart)) Then
                ShowInformationBox(Me, _
                                   "期日前投票開始日に日付として使用" & _
                                   "できない値が入力されています。")
                TxtBeforeDayS.Select()
                isOk = False
            End If
        End If
        '登録基準日
        If isOk Then
            txtWork = TxtEntryDay.Text.Trim
            If (0 < txtWork.Length) AndAlso (Not AppGlobal.Format.TryParseDate(txtWork, result.EntryDatum)) Then
                ShowInformationBox(Me, _
                                   "登録基準日に日付として使用" & _
                                   "できない値が入力されています。")
                TxtEntryDay.Select()
                isOk = False
            End If
        End If
        '執行日満年齢
        If isOk Then
            ' The age is required and must be an integer of zero or more. For example, "18"
            ' passes, while "-1" and "abc" fail with the same message.
            txtWork = TxtAge.Text.Trim
            If txtWork.Length < 1 Then
                ShowInformationBox(Me, "執行日満年齢を入力してください。")
                TxtAge.Select()
                isOk = False
            Else
                isOk = AppGlobal.Format.TryParseInteger(txtWork, result.VotingAge)
                If isOk Then
                    isOk = (0 <= result.VotingAge)
                End If
                If Not isOk Then
                    ShowInformationBox(Me, "執行日満年齢に使用できない値が入力されています。")
                    TxtAge.Select()
                    isOk = False
                End If
            End If
        End If

        If Not isOk Then
            ' Any failed check returns Nothing instead of a partly filled object, so callers must
            ' test for Nothing before saving.
            result = Nothing
        End If

        Return result

    End Function

    ''' <summary>
    ''' 選挙情報の一覧を再取得し表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub loadElectionData(ByRef intID As Integer)

        '不正保護対策
        Dim isOk As Boolean = True
        ' The edit state is reset first, so the form has no selected record even if a later step
        ' fails.
        mIsEdit = False
        mEditData = Nothing
        BtnDelete.Enabled = False
        削除_GroupBox.Enabled = False

        '個数チェック
        Dim intCount As Integer = getElectionCount()
        ' A negative count marks failure. Adding is allowed only when the count is below
        ' COUNT_ELECTION_MAX, so a count equal to the maximum disables it.
        isOk = (0 <= intCount)
        mCanAdd = isOk And (intCount < COUNT_ELECTION_MAX)

        '再取得
        If isOk Then
            Try
                ' The global cache is refreshed only after a successful count, and a failure here
                ' tells the user to exit the application.
                AppGlobal.Election.GetData(AppGlobal.DB)
            Catch expErr As Exception
                Call ShowErrorBox(AppGlobal.User, _
                                  "選挙情報の再取得中にエラーが発生しました。↓" & My.Resources.Title & "を一旦終了してください。")
                isOk = False
            End Try
        End If
        ' The list and the edit panel are re-enabled whether or not the reload succeeded, while
        ' Update and Cancel stay off until editing starts.
        ListElection.Enabled = True
        EditPanel.Enabled = True
        BtnUpdate.Enabled = False
        BtnCancel.Enabled = False
        'コントロールのクリア
        Call clearControls()
        'SQL文の作成
        Dim strWkDay As String = String.Empty
        Dim dtfDay As Date = Nothing
        ' The execution-day box is read after clearControls has run, so the day lookup runs only
        ' if that box still holds a parsable date.
        If AppGlobal.Format.TryParseDate(TxtExecuteDay.Text, dtfDay) Then
            strWkDay = GetSqlDayValue(dtfDay)
        End If
        Dim dtElection As DataTable = Nothing
        If 0 < strWkDay.Length Then
            isOk = GetElectionDataAllControl("選挙情報", " WHERE [執行日] = " & strWkDay & ";", dtElection)
        End If
        ' The election list is redrawn on every path, including after a failed count or reload.
        Call setElectionList()

    End Sub
End Class
