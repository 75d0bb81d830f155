Option Compare Text

Partial Public Class 情報修正_個人情報修正
    Inherits 情報修正_Basis


#Region "メンバー変数宣言"

#End Region

#Region "全項目検索処理"


    ''' <summary>
    ''' DBから表示データの取得
    ''' </summary>
    Private Function getVoterChangeInfo(ByVal wPersonNo As Long, ByVal wListDivide As String, ByVal wExecuteDate As Date, ByRef wTable As DataTable, ByRef bViewMode As Boolean) As Boolean

        bViewMode = True

        If AppGlobal.DB Is Nothing Then
            Return False
        End If

        If AppGlobal.DB.IsCreated = False Then
            Return False
        End If

        getVoterChangeInfo = True

        Dim wRowCount As Integer

        Dim wSQL As String

        ' The three key values are pasted into the SQL text by string replacement of @1, @2 and
        ' @3: the person number as its plain digits, the list division through GetSqlStringValue
        ' and the execution date through GetSqlDayValue.
        wSQL = "SELECT 個人番号, 名簿区分, 執行日, 異動事由種別, 異動事由コード, 異動届出日, 異動日, 異動処理日 FROM 選挙人異動情報 WHERE 個人番号=@1 AND 名簿区分=@2 AND 執行日=@3"

        wSQL = wSQL.Replace("@1", wPersonNo.ToString)
        wSQL = wSQL.Replace("@2", GetSqlStringValue(wListDivide))
        wSQL = wSQL.Replace("@3", GetSqlDayValue(wExecuteDate))

        Try
            ' wTable and mDataTableIdoujouhou end up referring to the same DataTable object. The
            ' 処理フラグ column added next therefore also appears in the table handed back to the
            ' caller.
            wTable = AppGlobal.DB.GetDataTable(wSQL)
            ' 異動情報テーブルを保存
            mDataTableIdoujouhou = wTable

            mDataTableIdoujouhou.Columns.Add("処理フラグ", GetType(String))
        Catch ex As Exception
            ' Only a failure of this first query makes the function return False after the DB
            ' checks pass. bViewMode is still True at that point.
            ShowErrorBox(AppGlobal.User, "選挙人異動情報の取得に失敗しました。", ex, wSQL)
            Return False
        End Try

        ' Counts only vote rows that have not been cancelled (取消日時 IS NULL) for the same person,
        ' list division and execution date.
        wSQL = "SELECT COUNT(*) FROM 投票情報 WHERE 個人番号=@1 AND 名簿区分=@2 AND 執行日=@3 AND 取消日時 IS NULL"
        wSQL = wSQL.Replace("@1", wPersonNo.ToString)
        wSQL = wSQL.Replace("@2", GetSqlStringValue(wListDivide))
        wSQL = wSQL.Replace("@3", GetSqlDayValue(wExecuteDate))
        wRowCount = GetDBScalarInteger(wSQL)

        ' Outcomes: count 0 gives bViewMode False. Count 2 with mCHANGEGUARD False also gives
        ' False. Count 2 with mCHANGEGUARD True leaves bViewMode True.
        If wRowCount > 0 Then

            bViewMode = True

            ' 変更処理を抑制する
            If mCHANGEGUARD = False Then
                bViewMode = False

            End If
        Else
            bViewMode = False
        End If

    End Function

#End Region

#Region "更新ボタン"

    ''' <summary>
    ''' 個人情報修正画面「更新」ボタン処理
    ''' </summary>
    Private Sub UpdatePersoneChange()

        Dim wNewPersonNo As Long
        Dim wQuery As String = ""

        Dim wCommands() As System.Data.Common.DbCommand = Nothing
        Dim wTransactions() As System.Data.Common.DbTransaction = Nothing

        Dim wRet As Boolean = True
        Dim wListDivide As String = ""
        Dim wExecuteDate As Date
        Dim w事由コード As String = ""
        Dim wSQL As String = ""
        Dim w区分 As String = ""
        Dim w投票情報管理クラス As New C投票情報管理

        ' Receives the return value of the vote validation/invalidation calls below.
        Dim iState As Integer = Integer.MinValue

        'チェックに使用
        Dim chkFlg As Boolean = False
        ' Not reset between rows or between transactions, so within one button press the
        ' invalidation for an added row runs at most once after it is set.
        Dim updflg As Boolean = False

        Dim cInputList As ArrayList

        ' Also fills the new person number, list division and execution date through ByRef.
        ' Nothing means the input could not be gathered and no database work has started yet.
        cInputList = updatePersonInfoGetInput(wNewPersonNo, wListDivide, wExecuteDate)
        If cInputList Is Nothing Then
            Exit Sub
        End If

        Dim tw異動情報 As DataTable

        tw異動情報 = updateChangeInfoGetInput()
        If tw異動情報 Is Nothing Then
            Exit Sub
        End If

        ' The three checks run in this order and each can abort before any connection or
        ' transaction is opened.
        wRet = checkPersonAssociate(wNewPersonNo, wListDivide, wExecuteDate)
        If wRet = False Then
            Exit Sub
        End If

        wRet = updateCheckComplecate()
        If wRet = False Then
            Exit Sub
        End If

        wRet = checkChangeInsOrUpd(tw異動情報, wNewPersonNo, wListDivide, wExecuteDate)

        If wRet = False Then
            Exit Sub
        End If


        Try

            AppGlobal.DB.OpenConnection(False)

            ' Transactions and commands come back as parallel arrays. Each command is bound to the
            ' transaction with the same index, and every statement below is executed once per
            ' pair.
            wTransactions = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            wCommands = AppGlobal.DB.GetDataCommand

            For i = 0 To wTransactions.Length - 1
                wCommands(i).Transaction = wTransactions(i)
            Next

            For t As Integer = 0 To wTransactions.Length - 1

                ' Each cInputList entry is a two-element String array: (0) column name and (1) an
                ' already formatted SQL literal.
                If mbInsertMode = True Then
                    wSQL = "INSERT INTO [選挙人台帳] (@COLUMNS) VALUES(@VALUES)"

                    Dim wsColumns As String = String.Empty
                    Dim wsValues As String = String.Empty

                    ' For example, entries {A, 1} and {B, 'x'} produce columns " [A], [B]" and
                    ' values "1,'x'". UpdateTime and UpdateUser are then appended to both lists.
                    For i1 As Integer = 0 To cInputList.Count - 1
                        Dim wColumn() As String = CType(cInputList(i1), String())

                        If i1 > 0 Then
                            wsColumns &= ","
                            wsValues &= ","
                        End If

                        wsColumns &= " [" & wColumn(0) & "]"
                        wsValues &= wColumn(1)
                    Next

                    wsColumns &= ",[UpdateTime]"
                    wsColumns &= ",[UpdateUser]"

                    wsValues &= "," & AppGlobal.DB.GetServerNowSql
                    wsValues &= "," & GetSqlStringValue(AppGlobal.User.UserID)

                    wSQL = wSQL.Replace("@COLUMNS", wsColumns)
                    wSQL = wSQL.Replace("@VALUES", wsValues)

                    wSQL &= ";"

                    ' No inserted row is treated as a failure. The exception goes to the general
                    ' handler, which sets wRet False so every transaction is rolled back.
                    If AppGlobal.DB.ExecuteCommandSql(wCommands(t), wSQL) = 0 Then
                        Throw New Exception
                    End If

                    ' The statement is stacked for the update log only on the last command, so it
                    ' is logged once however many commands exist.
                    If t = wCommands.Length - 1 Then
                        StackUpdateLog(wSQL)
                    End If
                Else
                    wSQL = "UPDATE [選挙人台帳] SET"

                    For i1 As Integer = 0 To cInputList.Count - 1
                        Dim wColumn() As String = CType(cInputList(i1), String())

                        If i1 = 0 Then
                            wSQL &= " [" & wColumn(0) & "]=" & wColumn(1)
                        Else
                            wSQL &= ",[" & wColumn(0) & "]=" & wColumn(1)
                        End If
                    Next

                    wSQL &= ",[UpdateTime]=" & AppGlobal.DB.GetServerNowSql
                    wSQL &= ",[UpdateUser]=" & GetSqlStringValue(AppGlobal.User.UserID)

                    wSQL &= " WHERE [個人番号]=" & mKeyPersonNo   ' 更新する場合は、キー値は変更前の内容にしないと更新件数がゼロになる
                    wSQL &= " AND [名簿区分]=" & GetSqlStringValue(mKeyListDivide)
                    wSQL &= " AND [執行日]=" & GetSqlDayValue(mKeyExecuteDate)

                    wSQL &= ";"

                    If AppGlobal.DB.ExecuteCommandSql(wCommands(t), wSQL) = 0 Then
                        Throw New Exception
                    End If

                    If t = wCommands.Length - 1 Then
                        StackUpdateLog(wSQL)
                    End If

                End If

                ' Clearing wSQL means an error raised later in the change-information steps
                ' reports only wQuery.
                wSQL = String.Empty

                '変更区分(1=追加、2=更新、3=削除、0=変更なし)

                If mViewMode = False Then

                    ' 選挙人異動情報を削除
                    wQuery = "DELETE FROM @TABLE "
                    ' Change-information rows are written only when mViewMode is False. The delete
                    ' is built as a template with key placeholders so it can be filled with either
                    ' the old or the new keys.
                    wQuery = wQuery + "WHERE "
                    wQuery = wQuery + "個人番号=@PK_KOJIN AND 名簿区分=@PK_LIST AND 執行日=@PK_EXEC ;"
                    wQuery = wQuery.Replace("@TABLE", "選挙人異動情報")
                    ' wDelQuery keeps the unfilled template, because the branch below fills it
                    ' twice with different keys.
                    Dim wDelQuery As String = wQuery

                    If mbInsertMode = True Then
                        ' The result of this delete is deliberately ignored.
                        wQuery = wQuery.Replace("@PK_KOJIN", wNewPersonNo.ToString)
                        wQuery = wQuery.Replace("@PK_LIST", GetSqlStringValue(wListDivide))
                        wQuery = wQuery.Replace("@PK_EXEC", GetSqlDayValue(wExecuteDate))

                        ' 選挙人異動情報は無いので、削除するレコードも無い
                        If AppGlobal.DB.ExecuteCommandSql(wCommands(t), wQuery) = 0 Then
                        End If

                        If t = wCommands.Length - 1 Then
                            StackUpdateLog(wQuery)
                        End If
                    ElseIf wNewPersonNo <> mKeyPersonNo Or wListDivide <> mKeyListDivide Or wExecuteDate <> mKeyExecuteDate Then
                        wQuery = wDelQuery.Replace("@PK_KOJIN", mKeyPersonNo.ToString)
                        wQuery = wQuery.Replace("@PK_LIST", GetSqlStringValue(mKeyListDivide))
                        wQuery = wQuery.Replace("@PK_EXEC", GetSqlDayValue(mKeyExecuteDate))

                        If AppGlobal.DB.ExecuteCommandSql(wCommands(t), wQuery) = 0 Then
                        End If

                        wQuery = wDelQuery.Replace("@PK_KOJIN", wNewPersonNo.ToString)
                        wQuery = wQuery.Replace("@PK_LIST", GetSqlStringValue(wListDivide))
                        wQuery = wQuery.Replace("@PK_EXEC", GetSqlDayValue(wExecuteDate))
                        If AppGlobal.DB.ExecuteCommandSql(wCommands(t), wQuery) = 0 Then
                        End If

                        ' Only the second, new-key delete is stacked for the update log.
                        If t = wCommands.Length - 1 Then
                            StackUpdateLog(wQuery)
                        End If
                    End If

                    Dim w投票処理日 As Date = Date.MinValue
                    ' DataGridView indexing is (column, row), so this reads column 2 of row 33.
                    ' The date stays Date.MinValue unless parsing succeeds.
                    Dim w投票処理日str As String = CStr(PersonInfoDGV(2, 33).Value)
                    AppGlobal.Format.TryParseDate(w投票処理日str, w投票処理日)


                    ' 選挙人異動情報を追加
                    Dim w開始 As Integer = 0
                    ' Two passes over the same rows. With 3 rows, pass 0 visits 0,1,2 and pass 1
                    ' visits 2,1,0. With 0 rows, w総数 is -1 and neither loop body runs.
                    Dim w総数 As Integer = tw異動情報.Rows.Count - 1
                    Dim wStep As Integer = 1

                    For i As Integer = 0 To 1

                        If i = 1 Then
                            w開始 = w総数
                            w総数 = 0
                            wStep = -1
                        End If

                        For ic As Integer = w開始 To w総数 Step wStep

                            ' Kept for the 14/52 check that decides whether updflg is set.
                            w事由コード = GetString(tw異動情報.Rows(ic).Item("異動事由コード"))

                            w区分 = GetString(tw異動情報.Rows(ic).Item("追加・更新・削除設定"))

                            ' "0" means no change. It leaves wQuery empty and is skipped by the
                            ' check that follows the Select.
                            Select Case w区分
                                Case "1"
                                    ' 追加の場合
                                    wQuery = "INSERT INTO @TABLE "
                                    wQuery = wQuery + "(個人番号, 名簿区分, 執行日, 異動事由種別, 異動事由コード, 異動届出日, 異動日, 異動処理日, 異動修正区分 , UpdateTime, UpdateUser)"
                                    wQuery = wQuery + "VALUES(@PK_KOJIN, @PK_LIST, @PK_EXEC, @PK_IDOU_SYUBETSU, @PK_IDOU_CD, @TODOKE, @IDOU, @SYORIBI, @E_KBN, @UT, @UU) ; "

                                Case "2"
                                    ' 更新
                                    wQuery = "UPDATE @TABLE SET  "
                                    wQuery = wQuery & " 異動届出日     = @TODOKE , "
                                    wQuery = wQuery & " 異動日         = @IDOU , "
                                    wQuery = wQuery & " 異動処理日     = @SYORIBI , "
                                    wQuery = wQuery & " 異動修正区分   = @E_KBN , "
                                    wQuery = wQuery & " UpdateTime     = @UT , "
                                    wQuery = wQuery & " UpdateUser     = @UU  "
                                    wQuery = wQuery & " WHERE  "
                                    wQuery = wQuery & "     個人番号       = @PK_KOJIN "
                                    wQuery = wQuery & " AND 名簿区分       = @PK_LIST "
                                    wQuery = wQuery & " AND 執行日         = @PK_EXEC "
                                    wQuery = wQuery & " AND 異動事由種別   = @PK_IDOU_SYUBETSU "
                                    wQuery = wQuery & " AND 異動事由コード = @PK_IDOU_CD ; "

                                Case "3"
                                    ' 削除
                                    wQuery = "DELETE FROM @TABLE "
                                    wQuery = wQuery & " WHERE  "
                                    wQuery = wQuery & "     個人番号       = @PK_KOJIN "
                                    wQuery = wQuery & " AND 名簿区分       = @PK_LIST "
                                    wQuery = wQuery & " AND 執行日         = @PK_EXEC "
                                    wQuery = wQuery & " AND 異動事由種別   = @PK_IDOU_SYUBETSU "
                                    wQuery = wQuery & " AND 異動事由コード = @PK_IDOU_CD ; "
                                Case "0"
                                    ' 何もしない
                            End Select

                            If GetString(tw異動情報.Rows(ic).Item("追加・更新・削除設定")) <> "0" Then

                                ' Every row is written under the new key values. @IDOU cannot
                                ' match inside @PK_IDOU_SYUBETSU or @PK_IDOU_CD, because there the
                                ' @ precedes PK.
                                wQuery = wQuery.Replace("@TABLE", "選挙人異動情報")

                                wQuery = wQuery.Replace("@PK_KOJIN", wNewPersonNo.ToString)
                                wQuery = wQuery.Replace("@PK_LIST", GetSqlStringValue(wListDivide))
                                wQuery = wQuery.Replace("@PK_EXEC", GetSqlDayValue(wExecuteDate))
                                wQuery = wQuery.Replace("@PK_IDOU_SYUBETSU", GetString(tw異動情報.Rows(ic).Item("異動事由種別")))
                                wQuery = wQuery.Replace("@PK_IDOU_CD", GetString(tw異動情報.Rows(ic).Item("異動事由コード")))
                                ' Date and code values from the table are inserted as raw text
                                ' from GetString with no quoting. The table must therefore already
                                ' hold SQL-ready values.
                                wQuery = wQuery.Replace("@TODOKE", GetString(tw異動情報.Rows(ic).Item("異動届出日")))
                                wQuery = wQuery.Replace("@IDOU", GetString(tw異動情報.Rows(ic).Item("異動日")))
                                ' 異動処理日 and UpdateTime are both set from the server's current time
                                ' expression rather than from the client clock.
                                wQuery = wQuery.Replace("@SYORIBI", AppGlobal.DB.GetServerNowSql)
                                wQuery = wQuery.Replace("@E_KBN", GetString(tw異動情報.Rows(ic).Item("異動修正区分")))
                                wQuery = wQuery.Replace("@UT", AppGlobal.DB.GetServerNowSql)
                                wQuery = wQuery.Replace("@UU", GetSqlStringValue(AppGlobal.User.UserID))

                                ' As a result, every add and update is executed before any delete,
                                ' and deletes run in reverse row order. Rows with any other
                                ' combination jump to ENDSTR without executing SQL or touching
                                ' vote data.
                                If i <> 1 AndAlso w区分 <> "3" Then
                                    ' 1回目は削除以外を処理
                                ElseIf i = 1 AndAlso w区分 = "3" Then
                                    ' 2回目は削除のみを処理
                                Else
                                    GoTo ENDSTR
                                End If

                                ' 投票情報無効化処理　追加/投票情報はクリア
                                If AppGlobal.System.InvalidProcess Then


                                    '判断フラグをON
                                    chkFlg = True

                                    Select Case w区分
                                        ' 追加の場合
                                        Case "1"

                                            ' 「投票している／投票していない」の再更新の場合は、無効化更新は１度だけ行う
                                            If updflg = False Then

                                                ' 無効化更新
                                                iState = w投票情報管理クラス.不在投票無効化更新( _
                                                wExecuteDate, _
                                                wListDivide.ToString, _
                                                wNewPersonNo.ToString, _
                                                GetString(tw異動情報.Rows(ic).Item("異動事由コード")), _
                                                GetInteger(tw異動情報.Rows(ic).Item("異動日")), _
                                                wCommands(t), _
                                                True)

                                                ' updflg is set only when the invalidation reports a
                                                ' state of 1 or more and the reason code is neither
                                                ' 14 nor 52. Those two codes let later added rows
                                                ' invalidate again.
                                                If iState >= 1 AndAlso w事由コード <> CStr(14) AndAlso w事由コード <> CStr(52) Then
                                                    updflg = True
                                                End If

                                            End If

                                        ' 削除の場合
                                        Case "3"

                                            ' 有効化更新
                                            iState = w投票情報管理クラス.不在投票有効化更新( _
                                            wExecuteDate, _
                                            wListDivide.ToString, _
                                            wNewPersonNo.ToString, _
                                            GetString(tw異動情報.Rows(ic).Item("異動事由コード")), _
                                            0, _
                                            wCommands(t), _
                                            True)

                                        ' 更新の場合
                                        Case "2"

                                            ' 有効化更新
                                            iState = w投票情報管理クラス.不在投票有効化更新( _
                                            wExecuteDate, _
                                            wListDivide.ToString, _
                                            wNewPersonNo.ToString, _
                                            GetString(tw異動情報.Rows(ic).Item("異動事由コード")), _
                                            0, _
                                            wCommands(t), _
                                            True)

                                            ' For an updated row, validation runs first and
                                            ' invalidation second, using the row's 異動日 as an
                                            ' integer. Only the second result is kept in iState.
                                            iState = w投票情報管理クラス.不在投票無効化更新( _
                                            wExecuteDate, _
                                            wListDivide.ToString, _
                                            wNewPersonNo.ToString, _
                                            GetString(tw異動情報.Rows(ic).Item("異動事由コード")), _
                                            GetInteger(tw異動情報.Rows(ic).Item("異動日")), _
                                            wCommands(t), _
                                            True)

                                    End Select

                                    '判断フラグをOFF
                                    chkFlg = False

                                End If

                                ' A delete that matches nothing is tolerated, for example when the
                                ' key-based delete above already removed the row. An add or update
                                ' that affects zero rows aborts everything.
                                If AppGlobal.DB.ExecuteCommandSql(wCommands(t), wQuery) = 0 Then
                                    '削除以外であればエラー
                                    If GetString(tw異動情報.Rows(ic).Item("追加・更新・削除設定")) <> "3" Then
                                        Throw New Exception
                                    End If
                                End If

                                If t = wCommands.Length - 1 Then
                                    StackUpdateLog(wQuery)
                                End If

                            End If
' Both skipped and executed rows land here, so wQuery is empty at the start of the next row.
ENDSTR:
                            wQuery = String.Empty

                        Next

                    Next

                End If
            Next

        Catch ex As MessageDialogErrorException
            ' If the error came from inside a vote call, the reported SQL is replaced by every
            ' statement the vote manager recorded, each followed by ";".
            If chkFlg Then
                wQuery = String.Empty
                For iLog As Integer = 0 To w投票情報管理クラス.実行SQL.Count - 1
                    wQuery &= w投票情報管理クラス.実行SQL(iLog) & ";"
                Next
            End If
            ShowErrorBox(AppGlobal.User, "個人情報・異動情報の登録/更新中にエラーが発生しました。", ex, wSQL & wQuery)
            wRet = False
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "登録/更新中にエラーが発生しました。", ex, wSQL & wQuery)
            wRet = False
        End Try

        Try
            If wTransactions IsNot Nothing Then
                For t As Integer = 0 To wTransactions.Length - 1
                    ' Every transaction is committed only if the whole loop succeeded; otherwise
                    ' every one is rolled back. An exception during commit or rollback also marks
                    ' the operation as failed.
                    If wRet = True Then
                        wTransactions(t).Commit()
                    Else
                        wTransactions(t).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
            wRet = False
        End Try

        ' The stacked statements reach the update log only on success. The stack is cleared in
        ' every case, so nothing carries over to the next press.
        If wRet = True Then
            OutputUpdateLog()
        End If

        ClearUpdateLog()

        ' Reached on both success and failure after the connection was used. Commands and
        ' transactions are disposed afterwards.
        If AppGlobal.DB.IsOpened = True Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If wCommands IsNot Nothing Then
            For t As Integer = 0 To wCommands.Length - 1
                wCommands(t).Dispose()
                wCommands(t) = Nothing
            Next
            wCommands = Nothing
        End If

        If wTransactions IsNot Nothing Then
            For t As Integer = 0 To wTransactions.Length - 1
                wTransactions(t).Dispose()
                wTransactions(t) = Nothing
            Next
            wTransactions = Nothing
        End If

        If cInputList IsNot Nothing Then
            cInputList.Clear()
            cInputList = Nothing
        End If

        ' The form is re-enabled and the cursor restored whether the update succeeded or failed.
        Me.UseWaitCursor = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Enabled = True

        If wRet = True Then
            ' The message distinguishes whether change information was also written, which matches
            ' the mViewMode gate in the loop.
            If mViewMode = True Then
                ShowInformationBox(Me, "個人情報を登録・更新しました。")
            Else
                ShowInformationBox(Me, "個人情報および異動情報を登録・更新しました。")
            End If
            ' After success the grids are reinitialised and searchPerson is called with 2, so the
            ' screen reloads from the database.
            Me.TabControl1.SelectedTab = Me.TabPage1
            wRet = initPersonInfoDGV()
            wRet = initChangePerInfoDGV()
            wRet = initChangeInfoDGV_Zyuk()
            searchPerson(2, Nothing, Nothing)
        End If

    End Sub

#Region "更新処理-インプットデータの取得"

    ''' <summary>
    ''' 更新処理-インプットデータの取得
    ''' </summary>
    Private Function updatePersonInfoGetInput(ByRef w個人番号 As Long, ByRef w名簿区分 As String, ByRef w執行日 As Date) As ArrayList

        ' The function result starts as an empty list that updatePersonInfoGetInput_All fills,
        ' together with the three ByRef key values.
        updatePersonInfoGetInput = New ArrayList

        Dim bRet As Boolean


        bRet = updatePersonInfoGetInput_All(w個人番号, w名簿区分, w執行日, updatePersonInfoGetInput)
        If bRet = False Then

            ' On failure the partial list is cleared and Nothing is returned. UpdatePersoneChange
            ' treats Nothing as a signal to stop.
            updatePersonInfoGetInput.Clear()
            updatePersonInfoGetInput = Nothing

            Exit Function
        End If

    End Function
#End Region

#Region "更新処理-インプットデータの取得"

    ''' <summary>
    ''' 更新処理-異動情報テーブル用-インプットデータ取得
    ''' </summary>
    Private Function updateChangeInfoGetInput() As DataTable

        ' Same pattern as the person input: an empty DataTable is filled by
        ' updateChangeInfoGetInput_All. Nothing is returned if filling fails.
        updateChangeInfoGetInput = New DataTable

        Dim bRet As Boolean

        bRet = updateChangeInfoGetInput_All(updateChangeInfoGetInput)
        If bRet = False Then

            updateChangeInfoGetInput.Clear()
            updateChangeInfoGetInput = Nothing
            Exit Function
        End If

    End Function

#End Region

#End Region

End Class
