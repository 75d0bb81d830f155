' Handles saving, deleting and postal-code lookup for one facility row of 施設マスタ, keyed by the
' selected district code plus the facility number text. The update button runs input checks, then
' checkCanUpdate chooses insert or update, depending on whether getHomeMasterData finds the row,
' and confirms that the district and facility-division codes still exist in their masters. The
' write methods share one pattern. They open DB, take parallel arrays of transactions and
' commands, and run the same statement on every pair. They then commit all of them or roll all of
' them back, and retry the whole pass when a failure names a database index and
' SwitchAliveDatabase returns Yes. The read helpers use the same retry rule, driven by
' MessageDialogErrorException.DatabaseIndex.
Option Compare Text
Option Explicit On
Option Infer Off

Partial Public Class 施設一覧
    Inherits Mirenia.FormBasis

    ''' <summary>
    ''' Value written to c_id for each inserted facility row, and required in the WHERE clause of
    ''' the update, so updates touch only rows of this kind.
    ''' </summary>
    Private Const CID_MST_HOME As String = "08"
    ''' <summary>
    ''' Reset to False after every update click, whether or not the save succeeded.
    ''' </summary>
    Private mIsEdit As Boolean

    ''' <summary>
    ''' Returns the 施設分類マスタ rows whose c_key equals the selected district code. An empty table means
    ''' the code no longer exists. Nothing means DB is absent or not created, or the query failed
    ''' and no retry was accepted. The combobox must have a CodeItemString selected, because its
    ''' Code is read before any other check.
    ''' </summary>
    Private Function checkHomeClassMasterData() As DataTable
        Dim districtCode_ As String = CType(DistrictCombobox.SelectedItem, CodeItemString).Code
        If (DB Is Nothing) Then
            Return Nothing
        End If
        If Not DB.IsCreated Then
            Return Nothing
        End If
        Dim sql_ As String = "SELECT [c_key] FROM [施設分類マスタ]"
        sql_ &= " WHERE [c_key]=" & GetSqlStringValue(districtCode_) & " ;"
        Dim retTable_ As DataTable = Nothing
        Dim aliveIndex_ As Integer = 0
        Do
            ' Cleared at the top of every pass, so the loop repeats only when the catch records a
            ' database index and the user accepts switching. Any other exception ends the loop
            ' with Nothing returned.
            aliveIndex_ = Integer.MinValue
            Try
                retTable_ = DB.GetDataTable(sql_)
            Catch ex As Exception
                ShowErrorBox(User, "施設分類マスタ情報の取得中にエラーが発生しました。", ex, sql_)
                If (Not retTable_ Is Nothing) Then
                    retTable_.Dispose() : retTable_ = Nothing
                End If
                If (TypeOf (ex) Is MessageDialogErrorException) Then
                    aliveIndex_ = CType(ex, MessageDialogErrorException).DatabaseIndex
                End If
            End Try
        Loop While (Not aliveIndex_ = Integer.MinValue) AndAlso (SwitchAliveDatabase(aliveIndex_) = Windows.Forms.DialogResult.Yes)
        Return retTable_
    End Function
    ''' <summary>
    ''' Same lookup and retry rules as checkHomeClassMasterData, but against 施設区分マスタ, using the code
    ''' of the selected facility division.
    ''' </summary>
    Private Function checkHomeDivideMasterData() As DataTable
        Dim homeDivide_ As String = CType(HomeDivideCombobox.SelectedItem, CodeItemString).Code
        If (DB Is Nothing) Then
            Return Nothing
        End If
        If Not DB.IsCreated Then
            Return Nothing
        End If
        Dim sql_ As String = "SELECT [c_key] FROM [施設区分マスタ]"
        sql_ &= " WHERE [c_key]=" & GetSqlStringValue(homeDivide_) & " ;"
        Dim retTable_ As DataTable = Nothing
        Dim aliveIndex_ As Integer = 0
        Do
            aliveIndex_ = Integer.MinValue
            Try
                retTable_ = DB.GetDataTable(sql_)
            Catch ex As Exception
                ShowErrorBox(User, "施設区分マスタ情報の取得中にエラーが発生しました。", ex, sql_)
                If (Not retTable_ Is Nothing) Then
                    retTable_.Dispose() : retTable_ = Nothing
                End If
                If (TypeOf (ex) Is MessageDialogErrorException) Then
                    aliveIndex_ = CType(ex, MessageDialogErrorException).DatabaseIndex
                End If
            End Try
        Loop While (Not aliveIndex_ = Integer.MinValue) AndAlso (SwitchAliveDatabase(aliveIndex_) = Windows.Forms.DialogResult.Yes)
        Return retTable_
    End Function
    ''' <summary>
    ''' Deletion is allowed only after the user confirms, the facility row still exists, and
    ''' checkVoteInformationData returns a table with no rows.
    ''' </summary>
    Private Function checkCanDelete() As Boolean
        If Not ShowQuestionBox(Me, "該当する施設を削除します。↓削除して宜しいですか？", False) Then
            Return False
        End If
        Dim check_ As DataTable = Nothing
        check_ = getHomeMasterData()
        If (check_ Is Nothing) OrElse (check_.Rows.Count < 1) Then
            ShowInformationBox(Me, "該当する施設は、未登録または既に削除されています。")
            HomeCodeTextbox.Select()
            Return False
        End If
        check_ = checkVoteInformationData()
        ' A Nothing result from the vote check blocks the deletion here, without showing a message
        ' of its own.
        If check_ Is Nothing Then Return False
        If Not (check_ Is Nothing) AndAlso (check_.Rows.Count > 0) Then
            ShowInformationBox(Me, "該当する施設は、投票情報に不在施設として登録されています。")
            HomeCodeTextbox.Select()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Deletes the row whose c_skey is the district code joined to the facility number text; for
    ''' example, district "01" and number "005" give "01005". Every command must report exactly one
    ''' affected row, or the whole pass is rolled back.
    ''' </summary>
    Private Function deleteHomeMaster() As Boolean
        Dim retResult_ As Boolean = True
        Dim districtCode_ As String = CType(DistrictCombobox.SelectedItem, CodeItemString).Code
        Dim sql_ As String = "DELETE FROM [施設マスタ] "
        sql_ &= " WHERE [c_skey]=" & GetSqlStringValue(districtCode_ & HomeCodeTextbox.Text) & " ;"
        Dim tmpFailedIndex_ As Integer = Integer.MinValue
        Dim aliveIndex_ As Integer = 0
        Dim tran_() As System.Data.Common.DbTransaction = Nothing
        Dim cmd_() As System.Data.Common.DbCommand = Nothing
        ' Each pass starts with fresh indexes, transactions and commands, so a retry after a
        ' database switch rebuilds everything from DB.
        Do
            tmpFailedIndex_ = Integer.MinValue
            aliveIndex_ = Integer.MinValue
            tran_ = Nothing
            cmd_ = Nothing
            Try
                DB.OpenConnection(False)
                tran_ = DB.GetDataTransaction(IsolationLevel.Serializable)
                cmd_ = DB.GetDataCommand()
                Dim cnt_ As Integer = 0
                ' Binds each command to the transaction at the same index, so each statement can
                ' be committed or rolled back with it in the second phase.
                For cnt_ = 0 To tran_.Length - 1
                    cmd_(cnt_).Transaction = tran_(cnt_)
                Next
                aliveIndex_ = Integer.MinValue
                For cnt_ = 0 To tran_.Length - 1
                    ' Recorded before execution so that a generic exception can be attributed to
                    ' the database being written when it was thrown.
                    aliveIndex_ = DB.GetAliveIndex(cnt_)
                    Dim ret_ As Integer = DB.ExecuteCommandSql(cmd_(cnt_), sql_)
                    ' Zero rows means the row is already gone, and more than one means several
                    ' rows matched. Either way the later commands are skipped and all transactions
                    ' are rolled back. No database index is recorded, so no retry is offered.
                    retResult_ = (ret_ = 1)
                    If Not retResult_ Then
                        Dim msg_ As String = Nothing
                        If ret_ < 1 Then
                            msg_ = "施設情報が既に削除されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                        Else
                            msg_ = String.Concat(New String() {"施設情報を削除できませんでした。"})
                        End If
                        ShowErrorBox(User, msg_, Nothing, cmd_(cnt_))
                        Exit For
                    End If
                Next
                aliveIndex_ = Integer.MinValue
            Catch ex As MessageDialogErrorException
                ShowErrorBox(User, "施設情報の削除中にエラーが発生しました。", ex, sql_)
                retResult_ = False
                tmpFailedIndex_ = ex.DatabaseIndex
            Catch ex As Exception
                ShowErrorBox(User, "削除中にエラーが発生しました。", ex, sql_)
                retResult_ = False
                tmpFailedIndex_ = aliveIndex_
            End Try
            ' Second phase: every transaction is committed only when every command succeeded;
            ' otherwise every one is rolled back. If Commit throws partway through, transactions
            ' with lower indexes stay committed, and the failing index is recorded for the retry
            ' prompt.
            Try
                If Not (tran_ Is Nothing) Then
                    aliveIndex_ = Integer.MinValue
                    For cnt_ As Integer = 0 To tran_.Length - 1
                        aliveIndex_ = DB.GetAliveIndex(cnt_)
                        If (retResult_) Then
                            tran_(cnt_).Commit()
                        Else
                            tran_(cnt_).Rollback()
                        End If
                    Next
                    aliveIndex_ = Integer.MinValue
                End If
            Catch ex As Exception
                ShowErrorBox(User, "削除処理中にエラーが発生しました。", ex)
                retResult_ = False
                tmpFailedIndex_ = aliveIndex_
            End Try
            ' The connection, commands and transactions are released on every pass, before the
            ' retry decision, so a retry starts on a new connection.
            If (DB.IsOpened) Then DB.CloseConnection(False)
            If Not (cmd_ Is Nothing) Then
                For cnt_ As Integer = 0 To cmd_.Length - 1
                    cmd_(cnt_).Dispose() : cmd_(cnt_) = Nothing
                Next
                cmd_ = Nothing
            End If
            If Not (tran_ Is Nothing) Then
                For cnt_ As Integer = 0 To tran_.Length - 1
                    tran_(cnt_).Dispose() : tran_(cnt_) = Nothing
                Next
                tran_ = Nothing
            End If
            ' The loop ends on success, when no database index was recorded, or when the user
            ' declines switching. For example, a commit failure on index 1 followed by Yes runs
            ' the whole delete again.
            If (retResult_) OrElse (tmpFailedIndex_ = Integer.MinValue) OrElse (SwitchAliveDatabase(tmpFailedIndex_) <> Windows.Forms.DialogResult.Yes) Then
                Exit Do
            End If
            ' Starts the retry as a success, so the result depends only on what the new pass does.
            retResult_ = True
        Loop
        Return retResult_
    End Function
    ''' <summary>
    ''' The form is disabled while writing. Afterwards the controls are cleared and Form_Shown is
    ''' rerun, whether or not the save succeeded. The previous district selection and the facility
    ''' entry are then restored.
    ''' </summary>
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click
        If Not checkInputData(1) Then Return
        ' Placeholder value; checkCanUpdate sets it to 0 for insert or 1 for update before it is
        ' read.
        Dim wKbn_ As Integer = -1
        If Not checkCanUpdate(wKbn_) Then Return
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor : Me.UseWaitCursor = True
        ' Captured before the controls are cleared. For example, district "01", number "005" and
        ' name "A" give "01005 A", which is assigned to FacilitiesList after the reload.
        Dim tmpLocate_ As String = CType(DistrictCombobox.SelectedItem, CodeItemString).Code & HomeCodeTextbox.Text & " " & HomeNameTextbox.Text
        Dim ret_ As Boolean
        If (wKbn_ = 0) Then
            ret_ = insertHomeMaster()
        Else
            ret_ = updateHomeMaster()
        End If
        Me.UseWaitCursor = False : Me.Cursor = Cursors.Default : Me.Enabled = True
        If ret_ Then
            If (wKbn_ = 0) Then
                ShowInformationBox(Me, "施設情報を追加しました。")
            Else
                ShowInformationBox(Me, "施設情報を更新しました。")
            End If
        End If
        clearControls()
        mIsEdit = False
        ' Saved because Form_Shown is called again below, so the same district can be selected
        ' after the reload.
        Dim listIndex_ As Integer = DistrictList.SelectedIndex
        Form_Shown(sender, e)
        DistrictList.SelectedIndex = listIndex_
        FacilitiesList.Text = tmpLocate_
        FacilitiesList_SelectedIndexChanged(sender, e)
        Return
    End Sub
    ''' <summary>
    ''' Sets wKbn to 0 when no row is found (including a Nothing lookup) and to 1 when one exists,
    ''' then asks for confirmation. Only an existing but empty master table blocks the save; a
    ''' Nothing result from the master checks lets it proceed.
    ''' </summary>
    Private Function checkCanUpdate(ByRef wKbn As Integer) As Boolean
        Dim message_ As String = Nothing
        Dim tmpTable_ As DataTable = Nothing
        tmpTable_ = getHomeMasterData()
        If (tmpTable_ Is Nothing) OrElse (tmpTable_.Rows.Count < 1) Then
            wKbn = 0
            message_ = "該当の地区・施設番号で施設を新規登録します。↓登録して宜しいですか？"
        Else
            wKbn = 1
            message_ = "該当の地区・施設番号で登録済みの施設を上書き更新します。↓更新して宜しいですか？"
        End If
        If Not ShowQuestionBox(Me, message_, True) Then
            Return False
        End If
        ' The setting gives the number of digits; for example, 4 turns 999 into "0999", and the
        ' entered number must equal that text for the warning to appear.
        Dim maxHomeCode_ As Integer = AppGlobal.System.PlaceHomeCode2
        If (wKbn = 0) And (HomeCodeTextbox.Text = 999.ToString("d" & maxHomeCode_)) Then
            message_ = "該当の地区の施設番号が999に達しています。↓登録後は該当地区での自動発番機能は使用できません。↓登録して宜しいですか？"
            If Not ShowQuestionBox(Me, message_, False) Then
                Return False
            End If
        End If
        tmpTable_ = checkHomeClassMasterData()
        ' The selected district code has disappeared from its master, so the combobox is reloaded
        ' and focused, and the save is cancelled.
        If Not (tmpTable_ Is Nothing) AndAlso (tmpTable_.Rows.Count < 1) Then
            ShowInformationBox(Me, "既に地区情報が変更されています。")
            Dim ret_ As Boolean = getHomeClassMasterData()
            DistrictCombobox.Select()
            Return False
        End If
        tmpTable_ = checkHomeDivideMasterData()
        ' The same check for the facility division, which reloads that combobox instead.
        If Not (tmpTable_ Is Nothing) AndAlso (tmpTable_.Rows.Count < 1) Then
            ShowInformationBox(Me, "既に施設区分情報が変更されています。")
            Dim ret_ As Boolean = getHomeDivideMasterData()
            HomeDivideCombobox.Select()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Inserts one facility row. c_key holds the district code, c_skey holds the district code plus
    ''' the facility number, c_wk is written as an empty string, and the address fills both c_ad and
    ''' c_ad2. It uses the same two-phase commit and retry loop as deleteHomeMaster.
    ''' </summary>
    Private Function insertHomeMaster() As Boolean
        Dim retResult_ As Boolean = True
        Dim districtCode_ As String = CType(DistrictCombobox.SelectedItem, CodeItemString).Code
        Dim homeDivideCode_ As String = CType(HomeDivideCombobox.SelectedItem, CodeItemString).Code
        Dim sql_ As String = "INSERT INTO [施設マスタ]([c_id],[c_key],[c_skey]"
        sql_ &= ",[c_data],[c_wk],[c_swk],[c_ad]"
        sql_ &= ",[c_seki],[c_scd],[c_ad1],[c_ad2]"
        sql_ &= ")VALUES("
        sql_ &= GetSqlStringValue(CID_MST_HOME) & ","
        sql_ &= GetSqlStringValue(districtCode_) & ","
        sql_ &= GetSqlStringValue(districtCode_ & HomeCodeTextbox.Text) & ","
        sql_ &= GetSqlStringValue(HomeNameTextbox.Text) & ","
        sql_ &= GetSqlStringValue("") & ","
        sql_ &= GetSqlStringValue(HonorificCombobox.Text) & ","
        sql_ &= GetSqlStringValue(AddressOneTextbox.Text) & ","
        sql_ &= GetSqlStringValue(TelephoneNumberTextboxNumberOnly.Text & ChrW(&H3000) & VoteManagerTextbox.Text) & ","
        sql_ &= GetSqlStringValue(homeDivideCode_) & ","
        ' The two postal-code boxes are joined without a separator; for example, "100" and "0001"
        ' become "1000001".
        sql_ &= GetSqlStringValue(ZIPCodeOneTextboxNumberOnly.Text & ZIPCodeTwoTextboxNumberOnly.Text) & ","
        sql_ &= GetSqlStringValue(AddressOneTextbox.Text)
        sql_ &= ");"

        Dim tmpFailedIndex_ As Integer = Integer.MinValue
        Dim aliveIndex_ As Integer = 0
        Dim tran_() As System.Data.Common.DbTransaction = Nothing
        Dim cmd_() As System.Data.Common.DbCommand = Nothing
        Do
            tmpFailedIndex_ = Integer.MinValue
            aliveIndex_ = Integer.MinValue
            tran_ = Nothing
            cmd_ = Nothing
            Try
                DB.OpenConnection(False)
                tran_ = DB.GetDataTransaction(IsolationLevel.Serializable)
                cmd_ = DB.GetDataCommand()
                Dim cnt_ As Integer = 0
                For cnt_ = 0 To tran_.Length - 1
                    cmd_(cnt_).Transaction = tran_(cnt_)
                Next
                aliveIndex_ = Integer.MinValue
                For cnt_ = 0 To tran_.Length - 1
                    aliveIndex_ = DB.GetAliveIndex(cnt_)
                    Dim ret_ As Integer = DB.ExecuteCommandSql(cmd_(cnt_), sql_)
                    ' Exactly one inserted row counts as success. Any other count rolls back every
                    ' transaction without offering a retry.
                    retResult_ = (ret_ = 1)
                    If Not retResult_ Then
                        Dim msg_ As String = Nothing
                        If ret_ < 1 Then
                            msg_ = "施設情報が既に登録されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                        Else
                            msg_ = String.Concat(New String() {"施設情報を登録できませんでした。"})
                        End If
                        ShowErrorBox(User, msg_, Nothing, cmd_(cnt_))
                        Exit For
                    End If
                Next
                aliveIndex_ = Integer.MinValue
            Catch ex As MessageDialogErrorException
                ShowErrorBox(User, "施設情報の登録中にエラーが発生しました。", ex, sql_)
                retResult_ = False
                tmpFailedIndex_ = ex.DatabaseIndex
            Catch ex As Exception
                ShowErrorBox(User, "登録中にエラーが発生しました。", ex, sql_)
                retResult_ = False
                tmpFailedIndex_ = aliveIndex_
            End Try
            ' Commits everything on success and rolls everything back otherwise. A failure here
            ' records the index for the retry prompt below.
            Try
                aliveIndex_ = Integer.MinValue
                If Not (tran_ Is Nothing) Then
                    For cnt_ As Integer = 0 To tran_.Length - 1
                        aliveIndex_ = DB.GetAliveIndex(cnt_)
                        If (retResult_) Then
                            tran_(cnt_).Commit()
                        Else
                            tran_(cnt_).Rollback()
                        End If
                    Next
                End If
                aliveIndex_ = Integer.MinValue
            Catch ex As Exception
                ShowErrorBox(User, "登録処理中にエラーが発生しました。", ex)
                retResult_ = False
                tmpFailedIndex_ = aliveIndex_
            End Try
            If (DB.IsOpened) Then DB.CloseConnection(False)
            If Not (cmd_ Is Nothing) Then
                For cnt_ As Integer = 0 To cmd_.Length - 1
                    cmd_(cnt_).Dispose() : cmd_(cnt_) = Nothing
                Next
                cmd_ = Nothing
            End If
            If Not (tran_ Is Nothing) Then
                For cnt_ As Integer = 0 To tran_.Length - 1
                    tran_(cnt_).Dispose() : tran_(cnt_) = Nothing
                Next
                tran_ = Nothing
            End If
            ' Retries only when a database index was recorded and the user agrees to switch.
            If (retResult_) OrElse (tmpFailedIndex_ = Integer.MinValue) OrElse (SwitchAliveDatabase(tmpFailedIndex_) <> Windows.Forms.DialogResult.Yes) Then
                Exit Do
            End If
            retResult_ = True
        Loop
        Return retResult_
    End Function
    ''' <summary>
    ''' Rewrites the editable columns of the row matched by c_id, district code and c_skey. c_id,
    ''' c_key, c_skey and c_wk are left unchanged. Zero affected rows means the row changed or
    ''' vanished after checkCanUpdate found it.
    ''' </summary>
    Private Function updateHomeMaster() As Boolean
        Dim retResult_ As Boolean = True
        Dim districtCode_ As String = CType(DistrictCombobox.SelectedItem, CodeItemString).Code
        Dim homeDivideCode_ As String = CType(HomeDivideCombobox.SelectedItem, CodeItemString).Code
        Dim sql_ As String = "UPDATE [施設マスタ] SET "
        sql_ &= " [c_data] = " & GetSqlStringValue(HomeNameTextbox.Text)
        sql_ &= ",[c_swk] = " & GetSqlStringValue(HonorificCombobox.Text)
        sql_ &= ",[c_ad]=" & GetSqlStringValue(AddressOneTextbox.Text)
        sql_ &= ",[c_seki]=" & GetSqlStringValue(TelephoneNumberTextboxNumberOnly.Text & ChrW(&H3000) & VoteManagerTextbox.Text)
        sql_ &= ",[c_scd]=" & GetSqlStringValue(homeDivideCode_)
        sql_ &= ",[c_ad1]=" & GetSqlStringValue(ZIPCodeOneTextboxNumberOnly.Text & ZIPCodeTwoTextboxNumberOnly.Text)
        sql_ &= ",[c_ad2]=" & GetSqlStringValue(AddressOneTextbox.Text)
        sql_ &= " WHERE [c_id]=" & GetSqlStringValue(CID_MST_HOME)
        sql_ &= " AND   [c_key]=" & GetSqlStringValue(districtCode_)
        sql_ &= " AND   [c_skey]=" & GetSqlStringValue(districtCode_ & HomeCodeTextbox.Text)
        sql_ &= ";"

        Dim tmpFailedIndex_ As Integer = Integer.MinValue
        Dim aliveIndex_ As Integer = 0
        Dim tran_() As System.Data.Common.DbTransaction = Nothing
        Dim cmd_() As System.Data.Common.DbCommand = Nothing
        Do
            tmpFailedIndex_ = Integer.MinValue
            aliveIndex_ = Integer.MinValue
            tran_ = Nothing
            cmd_ = Nothing
            Try
                DB.OpenConnection(False)
                tran_ = DB.GetDataTransaction(IsolationLevel.Serializable)
                cmd_ = DB.GetDataCommand()
                Dim cnt_ As Integer = 0
                For cnt_ = 0 To tran_.Length - 1
                    cmd_(cnt_).Transaction = tran_(cnt_)
                Next
                aliveIndex_ = Integer.MinValue
                For cnt_ = 0 To tran_.Length - 1
                    aliveIndex_ = DB.GetAliveIndex(cnt_)
                    Dim ret_ As Integer = DB.ExecuteCommandSql(cmd_(cnt_), sql_)
                    ' Exactly one matched row counts as success; otherwise all transactions are
                    ' rolled back without a retry.
                    retResult_ = (ret_ = 1)
                    If Not retResult_ Then
                        Dim msg_ As String = Nothing
                        If ret_ < 1 Then
                            msg_ = "該当する施設情報が変更されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                        Else
                            msg_ = String.Concat(New String() {"施設情報を更新できませんでした。"})
                        End If
                        ShowErrorBox(User, msg_, Nothing, cmd_(cnt_))
                        Exit For
                    End If
                Next
                aliveIndex_ = Integer.MinValue
            Catch ex As MessageDialogErrorException
                ShowErrorBox(User, "施設情報の更新中にエラーが発生しました。", ex, sql_)
                retResult_ = False
                tmpFailedIndex_ = ex.DatabaseIndex
            Catch ex As Exception
                ShowErrorBox(User, "更新中にエラーが発生しました。", ex, sql_)
                retResult_ = False
                tmpFailedIndex_ = aliveIndex_
            End Try
            Try
                aliveIndex_ = Integer.MinValue
                If Not (tran_ Is Nothing) Then
                    For cnt_ As Integer = 0 To tran_.Length - 1
                        aliveIndex_ = DB.GetAliveIndex(cnt_)
                        If (retResult_) Then
                            tran_(cnt_).Commit()
                        Else
                            tran_(cnt_).Rollback()
                        End If
                    Next
                End If
                aliveIndex_ = Integer.MinValue
            Catch ex As Exception
                ShowErrorBox(User, "更新処理中にエラーが発生しました。", ex)
                retResult_ = False
                tmpFailedIndex_ = aliveIndex_
            End Try
            If (DB.IsOpened) Then DB.CloseConnection(False)
            If Not (cmd_ Is Nothing) Then
                For cnt_ As Integer = 0 To cmd_.Length - 1
                    cmd_(cnt_).Dispose() : cmd_(cnt_) = Nothing
                Next
                cmd_ = Nothing
            End If
            If Not (tran_ Is Nothing) Then
                For cnt_ As Integer = 0 To tran_.Length - 1
                    tran_(cnt_).Dispose() : tran_(cnt_) = Nothing
                Next
                tran_ = Nothing
            End If
            If (retResult_) OrElse (tmpFailedIndex_ = Integer.MinValue) OrElse (SwitchAliveDatabase(tmpFailedIndex_) <> Windows.Forms.DialogResult.Yes) Then
                Exit Do
            End If
            retResult_ = True
        Loop
        Return retResult_
    End Function

    ''' <summary>
    ''' Needs a non-empty value from getInputZip, and asks before discarding an address already
    ''' typed. The search dialog opens only when KEN_add holds at least one code beginning with the
    ''' entered digits.
    ''' </summary>
    Private Sub AddressSelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddressSelectButton.Click
        Dim zipCode_ As String = getInputZip()
        Dim retResult_ As Boolean = Not String.IsNullOrEmpty(zipCode_)
        If Not retResult_ Then Return
        If Not String.IsNullOrEmpty(AddressOneTextbox.Text.Trim) Then
            If Not ShowQuestionBox(Me, "編集中の住所は失われます。住所検索を行いますか？", False) Then Return
        End If
        Dim tmpZipCode_ As String = ZIPCodeOneTextboxNumberOnly.Text & ZIPCodeTwoTextboxNumberOnly.Text
        ' The partial code is padded into a range; for example, "100" searches "1000000" to
        ' "1009999". Only the row count is used; the selected column value is never read.
        Dim sql_ As String = "SELECT TOP 1 RIGHT('000'+f3,7) AS [郵便番号] FROM"
        sql_ &= " KEN_add WHERE [f3] BETWEEN " & GetSqlStringValue(tmpZipCode_.PadRight(7, "0"c))
        sql_ &= " AND " & GetSqlStringValue(tmpZipCode_.PadRight(7, "9"c))
        sql_ &= ""
        Dim retTable_ As DataTable = Nothing
        Dim aliveIndex_ As Integer = 0
        Do
            aliveIndex_ = Integer.MinValue
            retTable_ = Nothing
            Try
                retTable_ = DB.GetDataTable(sql_)
                ' No match ends the loop without a retry, because aliveIndex_ stays at its cleared
                ' value.
                retResult_ = (retTable_.Rows.Count > 0)
                If Not retResult_ Then
                    ShowInformationBox(Me, "指定された郵便番号に対応する住所を取得できませんでした。")
                    ZIPCodeOneTextboxNumberOnly.Select()
                End If
            Catch ex As Exception
                ShowErrorBox(User, "郵便番号の検索中にエラーが発生しました。", ex, sql_)
                retResult_ = False
                If (TypeOf (ex) Is MessageDialogErrorException) Then
                    aliveIndex_ = CType(ex, MessageDialogErrorException).DatabaseIndex
                End If
            Finally
                ' The table is disposed on every pass, since only its row count was needed.
                If Not (retTable_ Is Nothing) Then
                    retTable_.Dispose()
                    retTable_ = Nothing
                End If
            End Try
            If (retResult_) OrElse (aliveIndex_ = Integer.MinValue) OrElse (SwitchAliveDatabase(aliveIndex_) <> Windows.Forms.DialogResult.Yes) Then
                Exit Do
            End If
            retResult_ = True
        Loop
        If (Not retResult_) Then Return
        ' The dialog receives the entered code and the target controls; the address box is passed
        ' twice.
        Dim zipCodeSearch_ As New 郵便番号検索(tmpZipCode_, AddressOneTextbox, Nothing, ZIPCodeOneTextboxNumberOnly, ZIPCodeTwoTextboxNumberOnly, AddressSelectButton, AddressOneTextbox)
        ' Shown modally; it is disposed afterwards unless it has already disposed itself.
        zipCodeSearch_.ShowDialog(Me) : If Not zipCodeSearch_.IsDisposed Then zipCodeSearch_.Dispose()
        zipCodeSearch_ = Nothing
        ' Focuses the address box and places the caret after its last character, ready for further
        ' typing.
        AddressOneTextbox.Select() : AddressOneTextbox.Select(AddressOneTextbox.Text.Length, 0)
    End Sub
End Class
