' Deletes election records for the date typed in the execute-day box and removes that date's
' 執行日IDマスタ row once no election remains for it. One handler walks every grid row, and the other
' deletes the single election whose ID is in the ID box, or runs a shifting delete when CheckBox1
' is checked. Both parse the date, lock the form behind a wait cursor and ask for confirmation
' first. Each record then passes checkNowSaveData, checkCanDelete and updateData in that order,
' and an ADD_ITEM_ID result from updateData counts as failure.
Option Compare Text

Partial Public Class マスタ登録_選挙
    Inherits マスタ登録_Basis

    ' ADD_ITEM_ID is Integer.MinValue, used as a sentinel: updateData returning it means no ID was
    ' produced, so no real election ID may equal it.

#Region "Member"
#End Region

#Region "検索範囲-一括削除"
    ''' <summary>
    ''' Bulk delete: each election in ElectionDataDGV goes through the same checks as a single
    ''' delete, and then the date's master row is cleared if the date is now empty.
    ''' </summary>
    Private Sub 一括削除(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '選択した執行日に登録されている選挙情報を一括削除する
        Dim ExecuteDay As Date
        Dim ExecuteDayStr As String
        '日付チェック.
        Dim FormatData As FormatValue = AppGlobal.Format
        ' An unparsable date exits silently, before any control is disabled.
        If FormatData.TryParseDate(TxtExecuteDay.Text, ExecuteDay) = False Then Exit Sub
        BtnDelete.Enabled = False
        削除_GroupBox.Enabled = False
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        ' The SQL date literal is concatenated directly into all three statements built after the
        ' loop.
        ExecuteDayStr = GetSqlDayValue(ExecuteDay)
        Dim Qtext As String = String.Empty
        Qtext += "『" + TxtExecuteDay.Text + "』に登録されている全ての選挙情報を↓削除します。"
        Qtext += "削除して宜しいですか？"
        Dim ret As Boolean = ShowQuestionBox(Me, Qtext, False)
        ' Declining restores the cursor and re-enables the form, but BtnDelete and 削除_GroupBox
        ' stay disabled.
        If ret = False Then
            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Me.Enabled = True
            Exit Sub
        End If
        Dim Row As Integer
        Row = ElectionDataDGV.Rows.Count - 1
        ' Rows are visited from the bottom up; with three rows, i takes 2, 1, then 0.
        For i As Integer = Row To 0 Step -1
            Dim mDataDGV As ElectionData = Nothing
            CheckBox1.Visible = False
            ElectionDataDGV.Rows(i).Selected = True
            Dim itemId As String
            ' Column 0 must hold a numeric election ID, because Integer.Parse throws on anything
            ' else.
            itemId = ElectionDataDGV.Rows(i).Cells(0).Value.ToString
            Dim id As Integer = Integer.Parse(itemId)
            mDataDGV = AppGlobal.Election.GetElectionData(id)
            ' An ID with no stored election stops the whole batch, and rows handled before it stay
            ' deleted.
            If mDataDGV Is Nothing Then
                ElectionDataDGV.Rows(i).Selected = True
                Me.UseWaitCursor = False
                Me.Cursor = Cursors.Default
                Me.Enabled = True
                Exit Sub
            End If
            ' Here True means "may proceed": each step only runs while the previous one succeeded.
            Dim hasUpdateError As Boolean = checkNowSaveData()
            If hasUpdateError = True Then
                hasUpdateError = checkCanDelete(mDataDGV)
            End If
            ' Preset to the sentinel so that loadElectionData only receives an ID that updateData
            ' actually returned.
            Dim selectedId As Integer = ADD_ITEM_ID
            If hasUpdateError = True Then
                selectedId = updateData(mDataDGV, Nothing)
                hasUpdateError = selectedId <> ADD_ITEM_ID
            End If
            If hasUpdateError = True Then loadElectionData(selectedId)
        Next

        Dim CheckSql As String
        CheckSql = "SELECT [ID] FROM [選挙情報] WHERE [執行日] =" + ExecuteDayStr + ";"
        Dim ElectionDT As DataTable
        ElectionDT = Nothing
        Dim CheckExecSql As String
        CheckExecSql = "SELECT * FROM [執行日IDマスタ] WHERE [DataD]=" + ExecuteDayStr + ";"
        Dim CheckExecDT As DataTable
        CheckExecDT = Nothing
        Dim DeleteExecSql As String
        DeleteExecSql = "DELETE FROM [執行日IDマスタ] WHERE [DataD]=" + ExecuteDayStr + ";"
        Dim DeleteExecDT As DataTable
        DeleteExecDT = Nothing
        Try
            ElectionDT = AppGlobal.DB.GetDataTable(CheckSql)
            ' The confirmation and the master-row removal happen only when no 選挙情報 row is left for
            ' the date, so a partly failed batch shows no message here.
            If ElectionDT.Rows.Count = 0 Then
                '登録されている選挙情報が空の場合
                ShowInformationBox(Me, "選択した執行日『" + TxtExecuteDay.Text + "』↓全ての選挙情報を削除しました。")
                Try
                    CheckExecDT = AppGlobal.DB.GetDataTable(CheckExecSql)
                    If CheckExecDT.Rows.Count > 0 Then
                        ' The DELETE goes through GetDataTable, and the returned table is never
                        ' read.
                        DeleteExecDT = AppGlobal.DB.GetDataTable(DeleteExecSql)
                        ShowInformationBox(Me, "『" + TxtExecuteDay.Text + "』の【執行日IDマスタ】を↓削除しました。")
                        執行日IDtxt.Text = String.Empty
                        執行日MEMOtxt.Text = String.Empty
                    End If
                Catch ex As Exception
                    ShowErrorBox(AppGlobal.User, "【執行日IDマスタ】の確認中にエラーが発生しました。", ex, CheckSql)
                Finally
                    If CheckExecDT IsNot Nothing Then
                        CheckExecDT.Dispose()
                        CheckExecDT = Nothing
                    End If
                End Try
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "選挙情報の確認中にエラーが発生しました。", ex, CheckSql)
        Finally
            If ElectionDT IsNot Nothing Then
                ElectionDT.Dispose()
                ElectionDT = Nothing
            End If
        End Try

        ' Whatever the outcome, the form is unlocked and every date and ID field is cleared.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
        TxtExecuteDay.Text = String.Empty
        TxtEntryDay.Text = String.Empty
        執行日IDtxt.Text = String.Empty
        執行日MEMOtxt.Text = String.Empty
        ' The box was just emptied, so this test always passes and the update button ends up
        ' disabled.
        If TxtExecuteDay.Text = String.Empty Then
            '更新ボタン使用不可
            執行日UpdateButton.Enabled = False
        End If

    End Sub
#End Region

#Region "一件削除"
    ''' <summary>
    ''' Single delete: removes the election in TxtElectionID, or with CheckBox1 checked runs the
    ''' shifting delete and reloads the whole election list.
    ''' </summary>
    Private Sub 一件削除(ByVal sender As System.Object, ByVal e As System.EventArgs)

        '日付チェック.
        Dim ExecuteDay As Date
        Dim FormatData As FormatValue = AppGlobal.Format
        If FormatData.TryParseDate(TxtExecuteDay.Text, ExecuteDay) = False Then Exit Sub
        '選挙の削除を行う
        Dim ElectionID As Integer
        Dim ExecuteDayStr As String
        Dim ElectionNameStr As String
        Dim ret As Boolean
        BtnDelete.Enabled = False
        削除_GroupBox.Enabled = False
        '一括削除か一件削除かの判定.
        Dim しない如何判定 As Boolean = False
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        Dim ElectionData As ElectionData = Nothing
        Dim DataGridElectionData As ElectionData = Nothing
        ' The checkbox is made visible here, while the bulk loop hides it.
        CheckBox1.Visible = True


        Dim stringId As String = TxtElectionID.Text
        ' An empty or non-numeric ID box stops here, before the confirmation dialog.
        If Integer.TryParse(stringId, ElectionID) Then
            ElectionData = AppGlobal.Election.GetElectionData(ElectionID)
        Else
            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Me.Enabled = True
            ShowInformationBox(Me, "削除する選挙を選択してください。")
            ElectionDataDGV.Select()
            Exit Sub
        End If
        ' The confirmation text uses the raw box text, while the later SQL uses the parsed
        ' ExecuteDay.
        ExecuteDayStr = TxtExecuteDay.Text
        ElectionNameStr = TxtElectionName.Text
        Dim Qtext As String = String.Empty
        Qtext += "『" + ExecuteDayStr + "』― " + ElectionNameStr + "の選挙情報を↓削除します。"
        Qtext += "削除して宜しいですか？"
        ret = ShowQuestionBox(Me, Qtext, False)
        If ret = False Then
            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Me.Enabled = True
            Exit Sub
        End If


        ret = checkNowSaveData()
        Dim hasUpdateError As Boolean = checkNowSaveData()
        ' With CheckBox1 checked, checkCanDelete is skipped, so only the save check gates
        ' updateData.
        If hasUpdateError = True AndAlso CheckBox1.Checked = False Then hasUpdateError = checkCanDelete(ElectionData)
        ' The ID box was already validated by TryParse above, so CInt succeeds here.
        Dim selectedId As Integer = CInt(TxtElectionID.Text)
        ' updateData receives the form's mEditData, not the ElectionData fetched above, and
        ' success is any return other than ADD_ITEM_ID.
        If hasUpdateError = True Then hasUpdateError = updateData(mEditData, Nothing) <> ADD_ITEM_ID
        ' Normal path: report success, reload, then check whether the date has any elections left.
        If CheckBox1.Checked = False Then
            If hasUpdateError = True Then
                ShowInformationBox(Me, "選挙情報を削除しました。")
                loadElectionData(selectedId)
            End If
            '執行日IDマスタの削除について.
            Dim CheckSql As String
            Dim ExecuteDaySql As String = GetSqlDayValue(ExecuteDay)
            CheckSql = "SELECT [ID] FROM [選挙情報] WHERE [執行日] =" + ExecuteDaySql + ";"
            Dim ElectionDT As DataTable
            ElectionDT = Nothing
            Dim CheckExecSql As String
            CheckExecSql = "SELECT * FROM [執行日IDマスタ] WHERE [DataD]=" + ExecuteDaySql + ";"
            Dim CheckExecDT As DataTable
            CheckExecDT = Nothing
            Dim DeleteExecSql As String
            DeleteExecSql = "DELETE FROM [執行日IDマスタ] WHERE [DataD]=" + ExecuteDaySql + ";"
            Dim DeleteExecDT As DataTable
            DeleteExecDT = Nothing
            Try
                ElectionDT = AppGlobal.DB.GetDataTable(CheckSql)
                ' The master row for the date is deleted only once its last election is gone.
                If ElectionDT.Rows.Count = 0 Then
                    '登録されている選挙情報が空の場合
                    Try
                        CheckExecDT = AppGlobal.DB.GetDataTable(CheckExecSql)
                        If CheckExecDT.Rows.Count > 0 Then
                            DeleteExecDT = AppGlobal.DB.GetDataTable(DeleteExecSql)
                            ShowInformationBox(Me, "『" + TxtExecuteDay.Text + "』の選挙情報は全て削除されましたので↓【執行日IDマスタ】を削除しました。")
                            執行日IDtxt.Text = String.Empty
                            執行日MEMOtxt.Text = String.Empty
                        End If
                        執行日IDtxt.Text = String.Empty
                        ListElection.Select()
                    Catch ex As Exception
                        ShowErrorBox(AppGlobal.User, "【執行日IDマスタ】の確認中にエラーが発生しました。", ex, CheckSql)
                    Finally
                        If CheckExecDT IsNot Nothing Then
                            CheckExecDT.Dispose()
                            CheckExecDT = Nothing
                        End If
                    End Try
                End If
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "選挙情報の確認中にエラーが発生しました。", ex, CheckSql)
            Finally
                If ElectionDT IsNot Nothing Then
                    ElectionDT.Dispose()
                    ElectionDT = Nothing
                End If
            End Try
        Else
            ' Shifting path: after a successful updateData, the list is reloaded around the
            ' deleted ID.
            If hasUpdateError = True Then
                'ずらし削除
                ShowInformationBox(Me, "ずらし削除処理を行います。")
                loadElectionData(selectedId)
            End If

            Dim sql As String
            Dim dt As DataTable
            ' Ordering by 執行日 and then ID gives showAllElectionData a chronological list.
            sql = "SELECT * FROM [選挙情報] ORDER BY [執行日], [ID] ASC ;"
            dt = Nothing
            Try
                dt = AppGlobal.DB.GetDataTable(sql)
            Catch idbex As Exception
                ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", idbex, sql)
                ' A failed fetch clears the flag, so updateNewElectionData is not run on a list
                ' that did not load.
                hasUpdateError = False
            End Try
            If dt IsNot Nothing Then
                showAllElectionData(dt)
                dt.Dispose()
                dt = Nothing
            End If
            ' Runs only when updateData succeeded and the full list loaded.
            If hasUpdateError = True Then updateNewElectionData()

        End If
        ' Unlike the bulk handler, the date and name fields are left as they were.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

#End Region

End Class
