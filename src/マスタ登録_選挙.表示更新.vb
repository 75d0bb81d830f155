' Populates and saves the election master form: it derives default schedule dates from the
' execution day, lists the distinct execution days, copies an ElectionData into the input
' controls, and writes one insert, update or delete. GetElectionDataAllControl reads a whole table
' and hands it to showElectionData, which fills ElectionDataDGV and adds derived columns. The
' methods share form state such as mEditData, mIsEdit, mCanAdd and the DB object. mEditData being
' Nothing marks a new record, which makes setDefaultDay overwrite every date and makes
' showSelectData reset the age. updateData runs its statement on every command/transaction pair
' from DB and commits only if each affected exactly one row.
Option Compare Text
Imports Mirenia.AppGlobal
Imports ExcelCreator
Imports System.Data.Common
Partial Public Class マスタ登録_選挙
    Inherits マスタ登録_Basis

    '#################################################
    '# デフォルト値のセット
    Private Sub setDefaultDay(ByRef datKind As DataRow)
        ' With no kind row passed in and nothing selected in the kind combo, there is no source
        ' for the back-calculation, so nothing is filled.
        If ((datKind Is Nothing) AndAlso (CmbElectionType.SelectedIndex < 0)) Then
            Exit Sub
        End If
        Dim wText As String = TxtExecuteDay.Text.Trim
        If (wText.Length < 1) Then
            Exit Sub
        End If
        Dim wDay As DateTime = DateTime.MinValue
        ' All dates below are offsets from the execution day, so an empty, unparsable or MinValue
        ' execution day leaves every date control as it is.
        If (Not Format.TryParseDate(wText, wDay)) Then
            Exit Sub
        End If
        If (wDay = DateTime.MinValue) Then
            Exit Sub
        End If
        Dim wKindRow As DataRow = datKind
        If (wKindRow Is Nothing) Then
            ' When no row is passed, the kind row is found by the selected combo code in mMst選挙種別;
            ' a failed Select leaves wKindRow Nothing, which ends the method at the ADD_ITEM_ID
            ' check.
            Dim wKind As String = DirectCast(CmbElectionType.SelectedItem, CodeItemString).Code
            Try
                Dim wRows() As DataRow = mMst選挙種別.Select("[選挙種別]='" & wKind & "'")
                If (wRows.Length > 0) Then
                    wKindRow = wRows(0)
                End If
            Catch ex As Exception
                wKindRow = Nothing
            End Try
        End If
        Dim wDefaultBackCalc As Integer = ADD_ITEM_ID
        If (Not wKindRow Is Nothing) Then
            ' 公示告示日逆算
            Try
                ' The back-calc day count comes from the kind row's 公示日逆算 column; a negative value
                ' falls back to ElectionInformation's default for the numeric kind code, and any
                ' exception resets it to ADD_ITEM_ID.
                wDefaultBackCalc = GetInteger(wKindRow.Item("公示日逆算"), ADD_ITEM_ID)
                If (wDefaultBackCalc < 0) Then
                    wDefaultBackCalc = ElectionInformation.GetDefaultNoticeBackCalc(GetInteger(wKindRow.Item("選挙種別")))
                End If
            Catch ex As Exception
                wDefaultBackCalc = ADD_ITEM_ID
            End Try
        End If
        ' ADD_ITEM_ID is the "no back-calc found" value; it also covers a kind row that could not
        ' be found.
        If (wDefaultBackCalc = ADD_ITEM_ID) Then
            Exit Sub
        End If

        ' Worked example with back-calc 12: notice day = execute −12, entry day = −13, delivery
        ' start = −14, delivery end = −1, accept start and before-day start = −11, before-day end
        ' = −1.
        If (setDefaultDay_IsChange(TxtNoticeDay)) Then
            TxtNoticeDay.Text = Format.ToJP(wDay.AddDays(0 - wDefaultBackCalc))
        End If
        If (setDefaultDay_IsChange(TxtEntryDay)) Then
            TxtEntryDay.Text = Format.ToJP(wDay.AddDays(0 - wDefaultBackCalc - 1))
        End If
        If (setDefaultDay_IsChange(TxtDeliveryDayS)) Then
            TxtDeliveryDayS.Text = Format.ToJP(wDay.AddDays(0 - wDefaultBackCalc - 2))
        End If
        If (setDefaultDay_IsChange(TxtDeliveryDayE)) Then
            ' Delivery end and before-day end are fixed to the day before the execution day and do
            ' not depend on the back-calc.
            TxtDeliveryDayE.Text = Format.ToJP(wDay.AddDays(-1))
        End If
        If (setDefaultDay_IsChange(TxtAcceptDayS)) Then
            TxtAcceptDayS.Text = Format.ToJP(wDay.AddDays(0 - wDefaultBackCalc + 1))
        End If
        ''期日前開始日()
        If (setDefaultDay_IsChange(TxtBeforeDayS)) Then
            TxtBeforeDayS.Text = Format.ToJP(wDay.AddDays(0 - wDefaultBackCalc + 1))
        End If
        If (setDefaultDay_IsChange(TxtBeforeDayE)) Then
            TxtBeforeDayE.Text = Format.ToJP(wDay.AddDays(-1))
            ' The range label and its separator are shown only when both ends of the before-day
            ' range have text; if the start was kept because it was already filled, its existing
            ' text is used.
            If TxtBeforeDayS.Text.Length > 0 And TxtBeforeDayE.Text.Length > 0 Then
                Label_TxtBeforeDayE.Visible = True
                Label_Kara.Visible = True
                Label_TxtBeforeDayE.Text = TxtBeforeDayE.Text
            End If
        End If
    End Sub
    ''' <summary>
    ''' Decides whether setDefaultDay may overwrite a date box: on a new record it always may, and
    ''' on an existing record only when the box is blank after trimming, so entered dates are kept.
    ''' </summary>
    Private Function setDefaultDay_IsChange(ByRef txtTarget As ControlBasisTextboxDate) As Boolean
        If (mEditData Is Nothing) Then
            ' 新規追加時には、常に更新
            Return True
        End If

        ' 新規追加時以外には、値が設定されていない場合のみ更新
        Dim wText As String = txtTarget.Text.Trim
        If (wText.Length < 1) Then
            Return True
        End If
        Return False
    End Function

    '#################################################
    '# 一覧表の取得
    Private Sub setElectionList()
        ' mCanAdd is True only when getExecutionDay returns a count in the range 0 to
        ' COUNT_ELECTION_MAX − 1; a negative result also blocks adding.
        Dim wMaxElectionCount As Integer = getExecutionDay()
        mCanAdd = ((wMaxElectionCount >= 0) And (wMaxElectionCount < COUNT_ELECTION_MAX))
        ListElection.Items.Clear()
        ' GROUP BY gives one list entry per execution day, newest first, so the list index equals
        ' the row index used in SelectedIndex.
        Dim wSelectSql As String = "SELECT [執行日] FROM [選挙情報] GROUP BY [執行日] ORDER BY [執行日] DESC ;"
        Dim wTable As DataTable = Nothing
        Dim wDayValue As String
        Try
            wTable = DB.GetDataTable(wSelectSql)
            For idxRows As Integer = 0 To wTable.Rows.Count - 1
                wDayValue = GetString(wTable.Rows(idxRows).Item("執行日"))
                ListElection.Items.Add(Format.ToJP(wDayValue))
                ' The row is selected when its ToGG form equals 執行日付; if no day matches, nothing
                ' is selected.
                If (Format.ToGG(wDayValue) = 執行日付) Then
                    ' 選択日付に一致するものを選択
                    ListElection.SelectedIndex = idxRows
                End If
            Next
        Catch ex As Exception
            ' On failure the list is cleared so it never shows a partial set of days.
            ShowErrorBox(User, "執行日ＩＤの情報取得中にエラーが発生しました。", ex, wSelectSql)
            If wTable IsNot Nothing Then
                wTable.Dispose()
                wTable = Nothing
            End If
            ListElection.Items.Clear()
        End Try
    End Sub


    '#################################################
    '# 選択中のデータを表示
    Private Sub showSelectData(ByRef datElection As ElectionData)
        ' The controls are cleared first, so a Nothing datElection leaves a blank form apart from
        ' the age rule at the end.
        clearControls()
        If (Not datElection Is Nothing) Then
            TxtElectionID.Text = datElection.ID.ToString()
            ' DateTime.MinValue means "not set" on ElectionData, so such dates leave their text
            ' boxes empty.
            If datElection.ExecuteDay <> DateTime.MinValue Then
                TxtExecuteDay.Text = Format.ToJP(datElection.ExecuteDay)
                Dim wWorkDay As DateTime = DateTime.MinValue
                ' The before-day end is always the day before the execution day; its box is then
                ' disabled, and its label stays hidden until the start is also known.
                If Format.TryParseDate(TxtExecuteDay.Text, wWorkDay) Then
                    Dim wSqlDay As String = GetSqlDayValue(wWorkDay)
                    Dim wSelectSql As String = "SELECT [執行日] FROM [選挙情報] WHERE [執行日] = " + wSqlDay + ";"
                    Dim wDayString As String = Format.ToJP(wWorkDay.AddDays(-1))
                    Label_TxtBeforeDayE.Text = wDayString
                    Label_TxtBeforeDayE.Visible = False
                    TxtBeforeDayE.Text = wDayString
                End If
                TxtBeforeDayE.Enabled = False
            End If
            If (datElection.KindCode <> ElectionKind.NONE) Then
                ' The kind code is zero-padded with PLACE_FORMAT_選挙種別 so it matches the combo item
                ' codes; the first matching item is selected, and with no match the combo stays as
                ' clearControls left it.
                Dim wElectionType As String = Format.ToStringNumber(CInt(datElection.KindCode), PLACE_FORMAT_選挙種別)
                For iType As Integer = 0 To CmbElectionType.Items.Count - 1
                    If (wElectionType.Equals(DirectCast(CmbElectionType.Items(iType), CodeItemString).Code)) Then
                        CmbElectionType.SelectedIndex = iType
                        Exit For
                    End If
                Next
            End If
            TxtElectionName.Text = datElection.Name
            TxtElectionNameS.Text = datElection.ShortName
            TxtElectionNameF.Text = datElection.OfficialName
            If datElection.PublicDay <> DateTime.MinValue Then
                TxtNoticeDay.Text = Format.ToJP(datElection.PublicDay)
            End If
            ''在外交付開始日()
            If datElection.OverseasDeliverStart <> DateTime.MinValue Then
                TxtOverseasDayS.Text = Format.ToJP(datElection.OverseasDeliverStart)
            End If
            ''交付開始日()
            If datElection.DeliverStart <> DateTime.MinValue Then
                TxtDeliveryDayS.Text = Format.ToJP(datElection.DeliverStart)
            End If
            ''交付終了日()
            If datElection.DeliverEnd <> DateTime.MinValue Then
                TxtDeliveryDayE.Text = Format.ToJP(datElection.DeliverEnd)
            End If
            ''受理開始日()
            If datElection.AcceptStart <> DateTime.MinValue Then
                TxtAcceptDayS.Text = Format.ToJP(datElection.AcceptStart)
            End If
            ''期日前開始日()
            If datElection.VoteStart <> DateTime.MinValue Then
                TxtBeforeDayS.Text = Format.ToJP(datElection.VoteStart)
            End If
            ' The range label appears only when both the before-day start and end are filled; the
            ' end is filled only when the execution day parsed.
            If TxtBeforeDayS.Text.Length > 0 And TxtBeforeDayE.Text.Length > 0 Then
                Label_TxtBeforeDayE.Visible = True
                Label_Kara.Visible = True
                Label_TxtBeforeDayE.Text = TxtBeforeDayE.Text
            End If
            ''登録基準日
            If datElection.EntryDatum <> DateTime.MinValue Then
                TxtEntryDay.Text = Format.ToJP(datElection.EntryDatum)
            End If
            ''選挙権満年齢
            If datElection.VotingAge >= 0 Then
                TxtAge.Text = datElection.VotingAge.ToString()
            Else
                TxtAge.Text = defaultAgeText(datElection.KindCodeString)
            End If
        End If
        ' When the form is neither editing nor holding edit data, the age is reset to the
        ' kind-less default, even after a record was copied in above.
        If ((Not mIsEdit) And (mEditData Is Nothing)) Then
            TxtAge.Text = defaultAgeText("")
        End If
    End Sub

    '#################################################
    '# 一覧表の取得
    Private Function showAllElectionData(ByVal wTable As DataTable) As Boolean
        Dim rtn As Boolean = True
        Dim wText As String
        Dim wNumber As String
        ずらしDataGridView.RowCount = 0    ' 一覧をリセットする
        ずらしDataGridView.RowCount = wTable.Rows.Count

        ' Grid column 0 holds a 1-based row number, so each table column idxCol lands in grid
        ' column idxCol + 1; for example table column 0 of the third row goes to cell (1, 2) and
        ' cell (0, 2) gets "3".
        For idxRow As Integer = 0 To wTable.Rows.Count - 1
            For idxCol As Integer = 0 To wTable.Columns.Count - 1
                wText = GetString(wTable.Rows(idxRow).Item(idxCol), String.Empty)
                ずらしDataGridView(idxCol + 1, idxRow).Value = wText
            Next
            wNumber = GetString(wTable.Rows(idxRow).Item(0), String.Empty)
            '内容の挿入
            ずらしDataGridView(0, idxRow).Value = CStr(idxRow + 1)
        Next
        Return True
    End Function

    '#################################################
    '# 新規追加実施
    Private Function updateData(ByRef datEdit As ElectionData, ByRef datInput As ElectionData) As Integer
        ' With both arguments Nothing there is nothing to write, and the caller gets ADD_ITEM_ID,
        ' the same value returned on failure.
        If ((datEdit Is Nothing) And (datInput Is Nothing)) Then
            ' 変更なし
            Return ADD_ITEM_ID
        End If
        Dim wUpdateCommands() As DbCommand = Nothing
        Dim wFlagContinue As Boolean = True
        ' 情報存在確認
        Dim wTargetID As Integer
        ' An edit keeps the existing ID; a new record takes its ID from TxtElectionID, and CInt
        ' throws there on non-numeric text, which is caught below and aborts the save.
        If (Not datEdit Is Nothing) Then
            wTargetID = datEdit.ID
        End If
        Dim wSelectSql As String = "SELECT [ID],[執行日] FROM [選挙情報] ORDER BY [ID]ASC;"
        Dim wTable As DataTable = Nothing
        Dim wUpdateSql As String
        Try
            wTable = DB.GetDataTable(wSelectSql)
            If (datEdit Is Nothing) Then
                wTargetID = CInt(TxtElectionID.Text)
            End If
        Catch ex As Exception
            ShowErrorBox(User, "選挙情報の確認中にエラーが発生しました。", ex, wSelectSql)
            wFlagContinue = False
        End Try
        ' When the read or the ID parse fails, the method returns before any connection is opened
        ' or statement built.
        If (Not wFlagContinue) Then
            If wTable IsNot Nothing Then
                wTable.Dispose()
                wTable = Nothing
            End If
            Return ADD_ITEM_ID
        End If
        Dim wUpdateTran() As DbTransaction = Nothing
        ' datInput Nothing means delete, datEdit Nothing means insert, and both present means
        ' update.
        If (datInput Is Nothing) Then
            ' The delete matches on the original ID, execution day and kind, so it affects zero
            ' rows if any of them was changed in the database since loading.
            wUpdateSql = "DELETE FROM [選挙情報] WHERE [ID]=" & datEdit.ID.ToString()
            wUpdateSql &= " AND [執行日]=" & GetSqlDayValue(datEdit.ExecuteDay)
            wUpdateSql &= " AND [選挙種別]=" & GetSqlStringValue(Format.ToStringNumber(CInt(datEdit.KindCode), PLACE_FORMAT_選挙種別)) & ";"
        ElseIf (datEdit Is Nothing) Then
            ' 追加
            wUpdateSql = "INSERT INTO [選挙情報]([ID],[執行日],[選挙種別]"
            wUpdateSql &= ",[選挙正式名称],[選挙名称],[選挙略称]"
            wUpdateSql &= ",[公示告示日],[在外交付開始日]"
            wUpdateSql &= ",[交付開始日],[交付終了日],[受理開始日],[期日前開始日]"
            wUpdateSql &= ",[登録基準日],[執行日満年齢]"
            wUpdateSql &= ",[UpdateTime],[UpdateUser]"
            wUpdateSql &= ")VALUES("
            ' The VALUES list follows the column order above one for one; adding a column needs a
            ' matching value in the same position.
            wUpdateSql &= wTargetID.ToString & "," & GetSqlDayValue(datInput.ExecuteDay) & "," & GetSqlStringValue(Format.ToStringNumber(CInt(datInput.KindCode), PLACE_FORMAT_選挙種別))
            wUpdateSql &= "," & GetSqlStringValue(datInput.OfficialName)
            wUpdateSql &= "," & GetSqlStringValue(datInput.Name)
            wUpdateSql &= "," & GetSqlStringValue(datInput.ShortName)
            wUpdateSql &= "," & GetSqlDayValue(datInput.PublicDay)
            wUpdateSql &= "," & GetSqlDayValue(datInput.OverseasDeliverStart)
            wUpdateSql &= "," & GetSqlDayValue(datInput.DeliverStart)
            wUpdateSql &= "," & GetSqlDayValue(datInput.DeliverEnd)
            wUpdateSql &= "," & GetSqlDayValue(datInput.AcceptStart)
            wUpdateSql &= "," & GetSqlDayValue(datInput.VoteStart)
            wUpdateSql &= "," & GetSqlDayValue(datInput.EntryDatum)
            wUpdateSql &= "," & datInput.VotingAge.ToString
            ' UpdateTime comes from the server clock through DB.GetServerNowSql, not from the
            ' client.
            wUpdateSql &= "," & DB.GetServerNowSql
            wUpdateSql &= "," & GetSqlStringValue(User.UserID)
            wUpdateSql &= ");"
        Else
            ' 更新
            wUpdateSql = "UPDATE [選挙情報] SET [執行日]=" & GetSqlDayValue(datInput.ExecuteDay)
            wUpdateSql &= ",[選挙種別]=" & GetSqlStringValue(Format.ToStringNumber(CInt(datInput.KindCode), PLACE_FORMAT_選挙種別))
            wUpdateSql &= ",[選挙正式名称]=" & GetSqlStringValue(datInput.OfficialName)
            wUpdateSql &= ",[選挙名称]=" & GetSqlStringValue(datInput.Name)
            wUpdateSql &= ",[選挙略称]=" & GetSqlStringValue(datInput.ShortName)
            wUpdateSql &= ",[公示告示日]=" & GetSqlDayValue(datInput.PublicDay)
            wUpdateSql &= ",[在外交付開始日]=" & GetSqlDayValue(datInput.OverseasDeliverStart)
            wUpdateSql &= ",[交付開始日]=" & GetSqlDayValue(datInput.DeliverStart)
            wUpdateSql &= ",[交付終了日]=" & GetSqlDayValue(datInput.DeliverEnd)
            wUpdateSql &= ",[受理開始日]=" & GetSqlDayValue(datInput.AcceptStart)
            wUpdateSql &= ",[期日前開始日]=" & GetSqlDayValue(datInput.VoteStart)
            wUpdateSql &= ",[登録基準日]=" & GetSqlDayValue(datInput.EntryDatum)
            wUpdateSql &= ",[執行日満年齢]=" & datInput.VotingAge.ToString()
            wUpdateSql &= ",[UpdateTime]=" & DB.GetServerNowSql
            wUpdateSql &= ",[UpdateUser]=" & GetSqlStringValue(User.UserID)
            ' The WHERE clause uses the values from when editing began, so a row changed by
            ' someone else matches zero rows and the update is reported as failed.
            wUpdateSql &= " WHERE [ID]=" & datEdit.ID.ToString()
            wUpdateSql &= " AND [執行日]=" & GetSqlDayValue(datEdit.ExecuteDay)
            wUpdateSql &= " AND [選挙種別]=" & GetSqlStringValue(Format.ToStringNumber(CInt(datEdit.KindCode), PLACE_FORMAT_選挙種別)) & ";"
        End If
        Try
            DB.OpenConnection(False)
            ' The transactions and commands are paired by index, which assumes DB returns at least
            ' as many commands as transactions; every pair then runs the same SQL.
            wUpdateTran = DB.GetDataTransaction(IsolationLevel.Serializable)
            wUpdateCommands = DB.GetDataCommand
            For idxCmd As Integer = 0 To wUpdateTran.Length - 1
                wUpdateCommands(idxCmd).Transaction = wUpdateTran(idxCmd)
            Next
            For idxCmd As Integer = 0 To wUpdateTran.Length - 1
                ' Each pair must affect exactly one row; the first pair that does not stops the
                ' loop and marks the whole save for rollback.
                Dim wCountEffective As Integer = DB.ExecuteCommandSql(wUpdateCommands(idxCmd), wUpdateSql)
                wFlagContinue = (wCountEffective = 1)
                If (Not wFlagContinue) Then
                    Dim wErr As String
                    ' Zero affected rows during an edit or delete points to a concurrent change,
                    ' so the user is told to close and check; other counts get the generic
                    ' message.
                    If ((Not datEdit Is Nothing) And (wCountEffective < 1)) Then
                        wErr = "該当する選挙情報が変更されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                    Else
                        wErr = "選挙情報を更新できませんでした。"
                    End If
                    ShowErrorBox(User, wErr, Nothing, wUpdateCommands(idxCmd))
                    ' 更新失敗
                    Exit For
                End If
            Next
            ' On delete, matching 不可能選挙マスタ rows keyed by CodeI are removed on the same commands;
            ' this runs even after a failed count, and the commit or rollback below decides
            ' whether it is kept.
            If (datInput Is Nothing) Then
                wUpdateSql = "DELETE FROM 不可能選挙マスタ WHERE [CodeI]=" & datEdit.ID.ToString() & ";"
                DB.ExecuteCommandSql(wUpdateCommands, wUpdateSql)
            End If
        Catch ex As MessageDialogErrorException
            ShowErrorBox(User, "選挙情報の更新中にエラーが発生しました。", ex, wUpdateSql)
            wFlagContinue = False
        Catch ex As Exception
            ShowErrorBox(User, "更新中にエラーが発生しました。", ex, wUpdateSql)
            wFlagContinue = False
        End Try
        Try
            ' Every transaction is committed when all statements succeeded and otherwise rolled
            ' back; an exception here turns the result into a failure.
            If (Not wUpdateTran Is Nothing) Then
                For idxCmd As Integer = 0 To wUpdateTran.Length - 1
                    If (wFlagContinue) Then
                        wUpdateTran(idxCmd).Commit()
                    Else
                        wUpdateTran(idxCmd).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            ShowErrorBox(User, "更新処理中にエラーが発生しました。", ex)
            wFlagContinue = False
        End Try
        ' Cleanup runs on every path: the connection is closed, then the commands, transactions
        ' and the read table are disposed.
        If (DB.IsOpened()) Then
            DB.CloseConnection(False)
        End If

        If (Not wUpdateCommands Is Nothing) Then
            For idxCmd As Integer = 0 To wUpdateCommands.Length - 1
                wUpdateCommands(idxCmd).Dispose()
                wUpdateCommands(idxCmd) = Nothing
            Next
            wUpdateCommands = Nothing
        End If
        If (Not wUpdateTran Is Nothing) Then
            For idxCmd As Integer = 0 To wUpdateTran.Length - 1
                wUpdateTran(idxCmd).Dispose()
                wUpdateTran(idxCmd) = Nothing
            Next
            wUpdateTran = Nothing
        End If
        If (Not wTable Is Nothing) Then
            wTable.Dispose()
            wTable = Nothing
        End If
        ' The caller gets the record ID on success and ADD_ITEM_ID on any failure.
        If (wFlagContinue) Then
            Return wTargetID
        Else
            Return ADD_ITEM_ID
        End If
    End Function


    Private Function GetElectionDataAllControl(ByRef strTableName As String, ByRef strOrderField As String, Optional ByRef wTable2 As DataTable = Nothing) As Boolean
        ' With no DB object, or one not yet created, the method returns False without reading or
        ' showing anything.
        If DB Is Nothing Then
            Return False
        End If
        If (Not DB.IsCreated()) Then
            Return False
        End If
        Dim wFlagContinue As Boolean = True
        ' strOrderField is appended directly after the table name, so it has to bring its own
        ' leading space and ORDER BY clause, or be empty.
        Dim wSelectSql As String = "SELECT * FROM " & strTableName & strOrderField
        Dim wTable As DataTable = Nothing
        Try
            wTable = DB.GetDataTable(wSelectSql)
            ' The table is passed back through wTable2 and is also the one shown in the grid; on
            ' failure wTable2 keeps the caller's value.
            wTable2 = wTable
        Catch ex As Exception
            ShowErrorBox(User, "情報の取得中にエラーが発生しました。", ex, wSelectSql)
            wFlagContinue = False
            If wTable IsNot Nothing Then
                wTable.Dispose()
                wTable = Nothing
            End If
        End Try
        ' When 選挙区分flag is set, the grid is not filled; the user is asked to check the
        ' classification master and the form closes, while the return value still reflects only
        ' whether the read succeeded.
        If 選挙区分flag = False Then
            If wFlagContinue Then showElectionData(wTable2)
        Else
            ShowInformationBox(Me, "『選挙区分マスタ』を確認した上、選挙登録を行ってください。")
            Me.Close()
        End If

        Return wFlagContinue
    End Function
    ''' <summary>
    ''' Copies each table column into the grid column with the same index, unlike
    ''' showAllElectionData's offset of one, and then fills derived columns 19 to 23 for each row.
    ''' </summary>
    Private Function showElectionData(ByVal wTable As DataTable) As Boolean
        Dim MERGED_COLUMN_INDEX_NUM As Integer = 19
        Dim MERGED_COLUMN_INDEX_KIGEN_FLG As Integer = 20
        Dim TUUKA_KIGOU_INDEX As Integer = 21
        Dim SHUBETUMEI_KIJUN As Integer = 22
        Dim MERGED_COLUMN_INDEX_KIKANN As Integer = 23
        ElectionDataDGV.RowCount = 0    ' 一覧をリセットする
        ElectionDataDGV.RowCount = wTable.Rows.Count
        Dim wText As String
        Dim wTextID As String
        Dim NumOfSheet_Text As String
        Dim deletekigen_key As String
        Dim kukibunn_rst As String
        Dim wSelectSql2 As String
        Dim kukibunn As DataTable
        Dim wDate As DateTime
        Dim kigenkaishibi As String
        Dim kikann_shuryoubi_rst As String

        For idxRow As Integer = 0 To wTable.Rows.Count - 1
            For idxCol As Integer = 0 To wTable.Columns.Count - 1
                wText = GetString(wTable.Rows(idxRow).Item(idxCol), String.Empty)
                ElectionDataDGV(idxCol, idxRow).Value = wText
            Next
            wTextID = GetString(wTable.Rows(idxRow).Item(0), String.Empty)

            ' The "○" mark is set only when the 更新Counttxt count is positive and equals the row
            ' count of 更新済_DGV, for example 3 and 3 rows; rows whose ID appears in that grid's
            ' column 1 get the mark in column 19.
            If CInt(更新Counttxt.Text) > 0 AndAlso CInt(更新Counttxt.Text) - 1 = 更新済_DGV.Rows.Count - 1 Then
                For j As Integer = 0 To 更新済_DGV.Rows.Count - 1
                    Dim l As Integer
                    l = 更新済_DGV(1, j).Value
                    If wTextID = CStr(l) Then
                        deletekigen_key = "○"
                        ElectionDataDGV(MERGED_COLUMN_INDEX_NUM, idxRow).Value = (deletekigen_key)
                    End If
                Next
            End If

            ' Column 20 repeats column 0 (the ID) and column 21 repeats column 4.
            Dim numOfsheet_str As String = ElectionDataDGV(0, idxRow).Value
            ElectionDataDGV(MERGED_COLUMN_INDEX_KIGEN_FLG, idxRow).Value = (numOfsheet_str)
            Dim tuukaKigou_str As String = ElectionDataDGV(4, idxRow).Value
            ElectionDataDGV(TUUKA_KIGOU_INDEX, idxRow).Value = (tuukaKigou_str)
            Dim Senkyo_type As String = ElectionDataDGV(2, idxRow).Value
            ' Column 22 gets the classification text for the row's kind code in column 2, found
            ' through the kind master's c_wk; the lookup needs at least one result row, because
            ' Rows(0) is read directly.
            wSelectSql2 = "SELECT [c_data] FROM [選挙区分マスタ] WHERE [c_key] = (SELECT [c_wk] FROM [選挙種別マスタ] WHERE [c_key] = " + GetSqlStringValue(Senkyo_type) + ");"
            kukibunn = Nothing
            kukibunn = DB.GetDataTable(wSelectSql2)
            kukibunn_rst = GetString(kukibunn.Rows(0).Item("c_data"))
            ElectionDataDGV(SHUBETUMEI_KIJUN, idxRow).Value = (kukibunn_rst)

            Dim kikannNissuu_str As String = ElectionDataDGV(11, idxRow).Value
            NumOfSheet_Text = ElectionDataDGV(1, idxRow).Value

            Dim wDayString As String
            wDate = DateTime.MinValue
            ' When column 1 parses as a date, the range end becomes the day before it, the same
            ' rule showSelectData uses for the before-day end; text that does not parse is only
            ' passed through ToJP.
            If Format.TryParseDate(NumOfSheet_Text, wDate) Then
                kigenkaishibi = GetSqlDayValue(wDate)
                wSelectSql2 = "SELECT [執行日] FROM [選挙情報] WHERE [執行日] = " + kigenkaishibi + ";"
                wDayString = Format.ToJP(wDate.AddDays(-1))
                NumOfSheet_Text = wDayString
            End If
            kikannNissuu_str = Format.ToJP(kikannNissuu_str)
            NumOfSheet_Text = Format.ToJP(NumOfSheet_Text)

            ' Column 23 shows the period as column 11's date, then " ～ ", then that end day, so a
            ' row whose column 1 date is a Sunday ends the period on the Saturday.
            kikann_shuryoubi_rst = (kikannNissuu_str) + " ～ " + (NumOfSheet_Text)
            ElectionDataDGV(MERGED_COLUMN_INDEX_KIKANN, idxRow).Value = (kikann_shuryoubi_rst)
        Next

        Return True
    End Function
    End Class
