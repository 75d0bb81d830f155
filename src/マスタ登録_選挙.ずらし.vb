' Handles the "zurashi" operation for the election master form, plus the handlers for adding an
' election, saving one, and toggling a radio button. updateNewElectionData first deletes every
' 選挙情報 row whose ID is positive, all in one transaction. It then inserts one row per line of
' ずらしDataGridView, each in its own connection and transaction, and finally reloads the list and
' closes the form. Btn新規 proposes the next free ID, and BtnUpdate validates and saves the entry,
' then logs it in 更新済_DGV. 更新Counttxt is shared state: BtnUpdate counts up from it and the zurashi
' routine resets it to zero. Option Compare Text makes string comparisons here case-insensitive,
' and Option Strict forces the explicit CInt and CStr conversions.
Option Compare Text
Option Strict On

Partial Public Class マスタ登録_選挙
    Inherits マスタ登録_Basis

#Region "メソッド"

#Region "ずらし"
    ''' <summary>
    ''' 選挙情報を更新
    ''' </summary>
    Private Function updateNewElectionData() As Boolean

        '入力内容確認
        Dim result As Boolean = Me.checkNowSaveData()
        ' Validation gates the whole routine: when checkNowSaveData fails, nothing is read,
        ' deleted or inserted.
        If result = False Then Return False

        ' The field is cleared before the read so that the Finally block below only ever disposes
        ' the table loaded by this call.
        mElectionSave_wTable = Nothing
        Dim wSQLStr As String = "SELECT * FROM [選挙情報] WHERE [ID] > 0"

        Try
            '前回内容保持
            mElectionSave_wTable = DB.GetDataTable(wSQLStr)

        Catch ex As Exception
            ShowErrorBox(User, "情報の取得中にエラーが発生しました。", ex, wSQLStr)
            result = False
        Finally
            ' The Finally block disposes the loaded table whether the read succeeded or threw, so
            ' the field is always Nothing once this block ends.
            If mElectionSave_wTable Is Nothing = False Then
                mElectionSave_wTable.Dispose()
                mElectionSave_wTable = Nothing
            End If
        End Try

        ' Only rows with a positive ID are removed; rows with ID 0 or below survive. wSQLStr is
        ' reused so that the error boxes below show the statement that was running.
        wSQLStr = "DELETE FROM [選挙情報] WHERE [ID] > 0"


        ' DB returns parallel arrays of transactions and commands that are paired by index. Both
        ' start as Nothing, so the commit and dispose guards below skip them if OpenConnection or
        ' GetDataTransaction throws.
        Dim sqlTransaction() As System.Data.Common.DbTransaction = Nothing
        Dim sqlCommand() As System.Data.Common.DbCommand = Nothing

        Try

            'DB接続を開く
            DB.OpenConnection(False)

            'トランザクションオブジェクトを取得
            sqlTransaction = DB.GetDataTransaction(IsolationLevel.Serializable)

            'SQLコマンドを取得
            sqlCommand = DB.GetDataCommand()

            'SQLコマンドにトランザクションを設定
            For i As Integer = 0 To sqlTransaction.Length - 1
                ' Index pairing requires GetDataCommand to return at least as many commands as
                ' there are transactions.
                sqlCommand(i).Transaction = sqlTransaction(i)
            Next

            '更新データをすべて変更
            For i As Integer = 0 To sqlTransaction.Length - 1
                Dim updateCount As Integer = DB.ExecuteCommandSql(sqlCommand(i), wSQLStr)
                ' result keeps only the last command's outcome; earlier counts are overwritten,
                ' and Commit below runs only if that last command succeeded.
                result = (updateCount >= 0)
            Next


        Catch ex As MessageDialogErrorException
            ShowErrorBox(User, "選挙情報の更新中にエラーが発生しました。", ex, wSQLStr)
            result = False
        Catch ex As Exception
            ShowErrorBox(User, "更新中にエラーが発生しました。", ex, wSQLStr)
            result = False
        End Try

        ' Commit and rollback sit in their own Try, so a failure while committing still reaches
        ' the close and dispose steps.
        Try
            'トランザクションを反映する
            If sqlTransaction IsNot Nothing Then
                For i As Integer = 0 To sqlTransaction.Length - 1
                    If result = True Then
                        sqlTransaction(i).Commit()
                    Else
                        sqlTransaction(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            ShowErrorBox(User, "更新処理中にエラーが発生しました。", ex)
            result = False
        End Try

        ' The connection is closed before the commands and transactions are disposed.
        If DB.IsOpened = True Then DB.CloseConnection(False)

        If sqlCommand IsNot Nothing Then
            For i As Integer = 0 To sqlCommand.Length - 1
                sqlCommand(i).Dispose()
                sqlCommand(i) = Nothing
            Next
            ' Resetting to Nothing matters because the per-row inserts below reuse these same
            ' variables and test them against Nothing.
            sqlCommand = Nothing
        End If

        If sqlTransaction IsNot Nothing Then
            For i As Integer = 0 To sqlTransaction.Length - 1
                sqlTransaction(i).Dispose()
                sqlTransaction(i) = Nothing
            Next
            ' The same reset applies here: each insert iteration starts with both arrays empty.
            sqlTransaction = Nothing
        End If

        ' If the delete failed or was rolled back, no inserts run and the method returns False.
        If result = False Then Return False

        Dim NewElectionData As DataTable = Nothing
        Dim wRow As DataRow = Nothing
        Dim wColumn As DataColumn = Nothing

        ' A staging table of twenty string columns. Grid cells are copied by column index, so grid
        ' column k lands in column k here, and a grid with more than twenty columns would make the
        ' DataRow indexer throw.
        NewElectionData = New DataTable
        wColumn = New DataColumn("NewID", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("ID", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("執行日", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("選挙種別", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("選挙正式名称", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("選挙名称", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("選挙略称", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("公示告示日", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("在外交付開始日", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("交付開始日", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("交付終了日", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("受理開始日", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("期日前開始日", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("登録基準日", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("執行日満年齢", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("予備１", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("予備２", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("予備３", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("UpdateTime", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        wColumn = New DataColumn("UpdateUser", GetType(System.String))
        NewElectionData.Columns.Add(wColumn)
        ' Each grid row is staged, turned into one INSERT, and run in its own transaction before
        ' the next row starts.
        For i As Integer = 0 To ずらしDataGridView.Rows.Count - 1
            wRow = NewElectionData.NewRow
            For col As Integer = 0 To ずらしDataGridView.Columns.Count - 1
                wRow(col) = ずらしDataGridView(col, i).Value
            Next col

            ' The row is added before it is read back through Rows(i); index i matches because the
            ' staging table started empty.
            NewElectionData.Rows.Add(wRow)

            ' updateTime receives the result of each TryParseDate call below.
            Dim updateTime As Date = Nothing
            'ID
            Dim newEl_ID As String = GetString(NewElectionData.Rows(i).Item(0), String.Empty)
            ' Item(0) is the NewID column, and the ID column at Item(1) is never read, so rows are
            ' renumbered from the grid's first column. When that cell is empty, the position is
            ' used instead; for example, the third grid row (i = 2) gets ID "3".
            If newEl_ID = String.Empty Then
                newEl_ID = CStr(i + 1)
            End If

            '執行日
            Dim newEl_ExeCuteDate As String = GetString(NewElectionData.Rows(i).Item(2), String.Empty)
            ' A parsed date goes in through GetSqlDayValue. Text that does not parse, including an
            ' empty cell, is quoted with GetSqlStringValue and inserted as a string rather than
            ' dropped.
            If AppGlobal.Format.TryParseDate(newEl_ExeCuteDate, updateTime) Then
                newEl_ExeCuteDate = GetSqlDayValue(updateTime)
            Else
                newEl_ExeCuteDate = GetSqlStringValue(newEl_ExeCuteDate)
            End If

            '選挙種別'
            Dim newEl_SunType As String = GetString(NewElectionData.Rows(i).Item(3), String.Empty)

            '正式選挙名称
            Dim newEl_NmaeFull As String = GetString(NewElectionData.Rows(i).Item(4), String.Empty)

            '選挙名称
            Dim newEl_Name As String = GetString(NewElectionData.Rows(i).Item(5), String.Empty)
            '選挙略称
            Dim newEl_AbName As String = GetString(NewElectionData.Rows(i).Item(6), String.Empty)

            '公示告示日
            Dim newEl_Open As String = GetString(NewElectionData.Rows(i).Item(7), String.Empty)
            If AppGlobal.Format.TryParseDate(newEl_Open, updateTime) Then
                newEl_Open = GetSqlDayValue(updateTime)
            Else
                newEl_Open = GetSqlStringValue(newEl_Open)
            End If

            '在外交付開始日'
            Dim newEl_SentFirstDate As String = GetString(NewElectionData.Rows(i).Item(8), String.Empty)
            ' Unlike the other dates, 在外交付開始日 becomes an empty string when it does not parse or is
            ' blank, and that empty value picks the INSERT variant without this column.
            If AppGlobal.Format.TryParseDate(newEl_SentFirstDate, updateTime) Then
                newEl_SentFirstDate = GetSqlDayValue(updateTime)
            Else
                newEl_SentFirstDate = String.Empty
            End If

            '交付開始日
            Dim newEl_SentStartDate As String = GetString(NewElectionData.Rows(i).Item(9), String.Empty)
            If AppGlobal.Format.TryParseDate(newEl_SentStartDate, updateTime) Then
                newEl_SentStartDate = GetSqlDayValue(updateTime)
            Else
                newEl_SentStartDate = GetSqlStringValue(newEl_SentStartDate)
            End If
            '交付終了日
            Dim newEl_SentFinisdDate As String = GetString(NewElectionData.Rows(i).Item(10), String.Empty)
            If AppGlobal.Format.TryParseDate(newEl_SentFinisdDate, updateTime) Then
                newEl_SentFinisdDate = GetSqlDayValue(updateTime)
            Else
                newEl_SentFinisdDate = GetSqlStringValue(newEl_SentFinisdDate)
            End If
            '受理開始日
            Dim newEl_AcceptanceDate As String = GetString(NewElectionData.Rows(i).Item(11), String.Empty)
            If AppGlobal.Format.TryParseDate(newEl_AcceptanceDate, updateTime) Then
                newEl_AcceptanceDate = GetSqlDayValue(updateTime)
            Else
                newEl_AcceptanceDate = GetSqlStringValue(newEl_AcceptanceDate)
            End If
            '期日前開始日
            Dim newEl_VoteDate As String = GetString(NewElectionData.Rows(i).Item(12), String.Empty)
            If AppGlobal.Format.TryParseDate(newEl_VoteDate, updateTime) Then
                newEl_VoteDate = GetSqlDayValue(updateTime)
            Else
                newEl_VoteDate = GetSqlStringValue(newEl_VoteDate)
            End If
            '登録基準日
            Dim newEl_VoteRegi As String = GetString(NewElectionData.Rows(i).Item(13), String.Empty)
            If AppGlobal.Format.TryParseDate(newEl_VoteRegi, updateTime) Then
                newEl_VoteRegi = GetSqlDayValue(updateTime)
            Else
                newEl_VoteRegi = GetSqlStringValue(newEl_VoteRegi)
            End If

            '執行日満年齢'
            Dim newEl_EAge As String = GetString(NewElectionData.Rows(i).Item(14), String.Empty)
            ' DEFAULT_AGE is used as a column index into the staged row. The resulting value fills
            ' the UpdateTime slot of the INSERT.
            Dim wAge As String = GetString(NewElectionData.Rows(i).Item(DEFAULT_AGE), String.Empty)
            If AppGlobal.Format.TryParseDate(wAge, updateTime) Then
                wAge = GetSqlDayValue(updateTime)
            Else
                wAge = GetSqlStringValue(wAge)
            End If

            ' Item(19) is the staged UpdateUser column, and its value fills the UpdateUser slot.
            Dim wBikou As String = GetString(NewElectionData.Rows(i).Item(19), String.Empty)
            ' The two branches differ only in whether 在外交付開始日 appears in both the column list and
            ' the value list. The first branch has fifteen columns matched in order to fifteen
            ' values.
            If newEl_SentFirstDate = "" Then
                wSQLStr = "INSERT INTO [選挙情報]([ID],[執行日],[選挙種別]"
                wSQLStr &= ",[選挙正式名称],[選挙名称],[選挙略称]"
                wSQLStr &= ",[公示告示日]"
                wSQLStr &= ",[交付開始日],[交付終了日],[受理開始日],[期日前開始日]"
                wSQLStr &= ",[登録基準日],[執行日満年齢]"
                wSQLStr &= ",[UpdateTime],[UpdateUser]"
                wSQLStr &= ")VALUES("
                ' Values must follow the column order exactly. After 登録基準日 come the quoted 執行日満年齢,
                ' then wAge for UpdateTime, then wBikou for UpdateUser. The date values are
                ' already quoted or formatted, so they are concatenated as they are.
                wSQLStr &= GetSqlStringValue(newEl_ID) & ","
                wSQLStr &= newEl_ExeCuteDate & ","
                ' CInt needs a numeric 選挙種別 cell; empty or non-numeric text throws here. Because
                ' this line is outside any Try, the exception leaves the method after the delete
                ' above has already been committed.
                wSQLStr &= GetSqlStringValue(AppGlobal.Format.ToStringNumber(CInt(newEl_SunType), PLACE_FORMAT_選挙種別))
                wSQLStr &= "," & GetSqlStringValue(newEl_NmaeFull)
                wSQLStr &= "," & GetSqlStringValue(newEl_Name)
                wSQLStr &= "," & GetSqlStringValue(newEl_AbName)

                wSQLStr &= "," & newEl_Open
                wSQLStr &= "," & newEl_SentStartDate
                wSQLStr &= "," & newEl_SentFinisdDate
                wSQLStr &= "," & newEl_AcceptanceDate
                wSQLStr &= "," & newEl_VoteDate
                wSQLStr &= "," & newEl_VoteRegi
                wSQLStr &= "," & GetSqlStringValue(newEl_EAge)
                wSQLStr &= "," & wAge
                wSQLStr &= "," & GetSqlStringValue(wBikou)
                wSQLStr &= ");"
            Else
                ' This variant has sixteen columns, with 在外交付開始日 placed between 公示告示日 and 交付開始日,
                ' and its value in the matching position.
                wSQLStr = "INSERT INTO [選挙情報]([ID],[執行日],[選挙種別]"
                wSQLStr &= ",[選挙正式名称],[選挙名称],[選挙略称]"
                wSQLStr &= ",[公示告示日],[在外交付開始日]"
                wSQLStr &= ",[交付開始日],[交付終了日],[受理開始日],[期日前開始日]"
                wSQLStr &= ",[登録基準日],[執行日満年齢]"
                wSQLStr &= ",[UpdateTime],[UpdateUser]"
                wSQLStr &= ")VALUES("
                wSQLStr &= GetSqlStringValue(newEl_ID) & ","
                wSQLStr &= newEl_ExeCuteDate & ","
                wSQLStr &= GetSqlStringValue(AppGlobal.Format.ToStringNumber(CInt(newEl_SunType), PLACE_FORMAT_選挙種別))
                wSQLStr &= "," & GetSqlStringValue(newEl_NmaeFull)
                wSQLStr &= "," & GetSqlStringValue(newEl_Name)
                wSQLStr &= "," & GetSqlStringValue(newEl_AbName)

                wSQLStr &= "," & newEl_Open
                wSQLStr &= "," & newEl_SentFirstDate
                wSQLStr &= "," & newEl_SentStartDate
                wSQLStr &= "," & newEl_SentFinisdDate
                wSQLStr &= "," & newEl_AcceptanceDate
                wSQLStr &= "," & newEl_VoteDate
                wSQLStr &= "," & newEl_VoteRegi
                wSQLStr &= "," & GetSqlStringValue(newEl_EAge)
                wSQLStr &= "," & wAge
                wSQLStr &= "," & GetSqlStringValue(wBikou)
                wSQLStr &= ");"
            End If


            ' Every grid row gets a fresh connection and transaction. A failing row is rolled back
            ' alone, and rows committed earlier stay.
            Try

                'DB接続を開く
                DB.OpenConnection(False)

                'トランザクションオブジェクトを取得
                sqlTransaction = DB.GetDataTransaction(IsolationLevel.Serializable)

                'SQLコマンドを取得
                sqlCommand = DB.GetDataCommand()

                'SQLコマンドにトランザクションを設定
                For row As Integer = 0 To sqlTransaction.Length - 1
                    sqlCommand(row).Transaction = sqlTransaction(row)
                Next

                '更新データをすべて変更
                For row As Integer = 0 To sqlTransaction.Length - 1
                    Dim updateCount As Integer = DB.ExecuteCommandSql(sqlCommand(row), wSQLStr)
                    ' Success means exactly one affected row. As in the delete, only the last
                    ' command's count decides whether this row commits.
                    result = (updateCount = 1)
                Next


            Catch ex As MessageDialogErrorException
                ShowErrorBox(User, "選挙情報の更新中にエラーが発生しました。", ex, wSQLStr)
                result = False
            Catch ex As Exception
                ShowErrorBox(User, "更新中にエラーが発生しました。", ex, wSQLStr)
                result = False
            End Try

            ' This uses the same commit-or-rollback pattern as the delete, driven by this row's
            ' result.
            Try
                'トランザクションを反映する
                If sqlTransaction IsNot Nothing Then
                    For row As Integer = 0 To sqlTransaction.Length - 1
                        If result = True Then
                            sqlTransaction(row).Commit()
                        Else
                            sqlTransaction(row).Rollback()
                        End If
                    Next
                End If
            Catch ex As Exception
                ShowErrorBox(User, "更新処理中にエラーが発生しました。", ex)
                result = False
            End Try

            ' The connection is closed at the end of each row, and the next iteration opens it
            ' again.
            If DB.IsOpened = True Then DB.CloseConnection(False)

            ' Commands are disposed and cleared per row, so the next iteration's guards start from
            ' Nothing.
            If sqlCommand IsNot Nothing Then
                For row As Integer = 0 To sqlCommand.Length - 1
                    sqlCommand(row).Dispose()
                    sqlCommand(row) = Nothing
                Next
                sqlCommand = Nothing
            End If

            ' Transactions are disposed and cleared per row for the same reason.
            If sqlTransaction IsNot Nothing Then
                For row As Integer = 0 To sqlTransaction.Length - 1
                    sqlTransaction(row).Dispose()
                    sqlTransaction(row) = Nothing
                Next
                sqlTransaction = Nothing
            End If

        Next i

        ' After the loop the list is reloaded, the label marks the operation as done, and the 更新済
        ' tracking controls are reset so the counter restarts at 0.
        Call setElectionList()
        Label_ずらし.Visible = True
        Label_ずらし.Text = "ずらし処理 - 済み"
        更新済_DGV.RowCount = 0
        更新済txt.Text = String.Empty
        更新Counttxt.Text = "0"
        ' The loop does not stop on a failed row. The value returned is the last row's insert
        ' outcome, or the delete outcome when the grid has no rows.
        ShowInformationBox(Me, "一件の選挙情報を削除して↓ずらし処理を終了しました。")
        ShowInformationBox(Me, "『ずらし処理』の後↓変動された選挙情報を反映するために ↓" & My.Resources.Title & "を一旦終了してから↓もう一度内容を確認してください。")
        ' The form closes whatever the outcome, right after the two messages.
        Me.Close()

        Return result
    End Function

#End Region

#End Region 'メソッド

#Region "イベント"

    Private Sub Btn新規_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn新規.Click

        ' When 選挙区分flag is True, no entry is prepared; the user is told to check the 選挙区分 master
        ' and the form closes.
        If 選挙区分flag = False Then

            '入力項目クリア
            Call clearControls()
            BtnDelete.Enabled = False
            削除_GroupBox.Enabled = False
            ' The ID box is disabled, so the new ID comes only from the query below.
            TxtElectionID.Enabled = False

            Dim wSQLstr As String
            Dim wStr As String
            Dim wInt As Integer

            Dim mElectionChoice_wTable As DataTable
            mElectionChoice_wTable = Nothing

            'ElectionData 作成
            wSQLstr = "SELECT [ID] FROM [選挙情報] " _
                                & "WHERE [ID] = (SELECT MAX([ID]) FROM [選挙情報])"
            ' The subquery picks the current maximum ID. On an empty table MAX yields NULL, no row
            ' matches, and the branch below sets "1".
            Try
                mElectionChoice_wTable = DB.GetDataTable(wSQLstr)


                If mElectionChoice_wTable.Rows.Count > 0 Then
                    wStr = GetString(mElectionChoice_wTable.Rows(0).Item(0), String.Empty)
                    ' Integer.Parse throws on non-numeric text. The Catch below shows an error,
                    ' and TxtElectionID keeps whatever clearControls left in it.
                    wInt = Integer.Parse(wStr)

                    ' Example: if the highest stored ID is 7, the proposed new ID is "8".
                    wInt += 1

                    TxtElectionID.Text = wInt.ToString

                ElseIf mElectionChoice_wTable.Rows.Count = 0 Then
                    TxtElectionID.Text = "1"
                End If


            Catch ex As Exception
                ShowErrorBox(User, "投票情報の確認中にエラーが発生しました。", ex, wSQLstr)
            Finally
                If mElectionChoice_wTable IsNot Nothing Then
                    mElectionChoice_wTable.Dispose()
                    mElectionChoice_wTable = Nothing
                End If
            End Try

            'ロックする箇所を開放する
            mIsEdit = True
            ' These controls stay enabled until a save or cancel changes them again.
            EditPanel.Enabled = True
            BtnUpdate.Enabled = True
            BtnCancel.Enabled = True
            CmbElectionType.Enabled = True

            ' Btn新規 stays disabled until BtnUpdate re-enables it after a successful save.
            Btn新規.Enabled = False
            TxtExecuteDay.Select()
        Else
            ShowInformationBox(Me, "『選挙区分マスタ』を確認した上、選挙登録を行ってください。")
            Me.Close()
        End If
    End Sub

    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click

        ' The form is locked with a wait cursor during the save. Both exit paths below undo this:
        ' the early return and the normal end.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        更新済txt.Text = String.Empty
        BtnDelete.Enabled = False
        削除_GroupBox.Enabled = False

        ' Validation has two steps: checkNowSaveData first, then getInputData, where a Nothing
        ' result also counts as failure.
        Dim iTiming As Boolean = checkNowSaveData()
        Dim selectedID As Integer
        Dim inputData As ElectionData = Nothing
        If iTiming = True Then
            inputData = getInputData()
            If inputData Is Nothing Then iTiming = False
        End If

        If iTiming = False Then
            Me.UseWaitCursor = False

            Me.Cursor = Cursors.Default
            Me.Enabled = True

            'メッセージでキャンセル
            Return
        End If

        ' The ID is captured before updateData runs, so loadElectionData reloads the same election
        ' afterwards.
        selectedID = CInt(TxtElectionID.Text)

        '更新
        If iTiming = True Then
            ' updateData receives the data currently being edited and the new input; no return
            ' value is checked.
            updateData(mEditData, inputData)
        End If

        更新済txt.Text = TxtElectionID.Text
        ' Example: with the counter at "2", it becomes "3", the grid is set to two rows, and the
        ' added row ["3", ID] becomes the third.
        Dim updateCnt As Integer = CInt(更新Counttxt.Text)
        更新Counttxt.Text = CStr(updateCnt + 1)
        更新済_DGV.RowCount = CInt(更新Counttxt.Text) - 1
        更新済_DGV.Rows.Add(New Object() {更新Counttxt.Text, 更新済txt.Text})

        If iTiming = True Then

            ' The confirmation is shown before the record is reloaded from the database.
            ShowInformationBox(Me, "入力した選挙情報を↓反映して更新しました。")
            'ElectionData 作成
            Call loadElectionData(selectedID)
        End If

        Me.UseWaitCursor = False

        Me.Cursor = Cursors.Default
        Me.Enabled = True

        ' Re-enabling Btn新規 and locking the type combo returns the form to its browse state.
        Btn新規.Enabled = True
        CmbElectionType.Enabled = False
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged

        ' CheckedChanged fires both when RadioButton2 is checked and when it is unchecked, so this
        ' handler also runs when the choice moves to RadioButton1. CheckBox1 is hidden for
        ' RadioButton2 and shown for RadioButton1, and stays unchanged if neither is checked.
        If RadioButton2.Checked = True Then
            CheckBox1.Visible = False
        End If

        If RadioButton1.Checked = True Then
            CheckBox1.Visible = True
        End If

    End Sub
#End Region 'イベント

End Class
