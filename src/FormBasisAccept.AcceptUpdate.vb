' Writes vote-information rows for the selected elections and prints labels and oath forms from
' the accept form. AcceptUpdateData builds one UPDATE or INSERT per selected election and runs it
' on every open database inside snapshot transactions. It retries lock-type failures, commits or
' rolls back all databases together, and then saves the issued data locally. When a database fails
' it can offer to switch to a live database and repeat the whole run. The label and oath methods
' check printer availability and election state, then hand off to base-class printing, a serial
' label routine or the oath form.
Option Compare Text
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports System.text

Imports Microsoft.VisualBasic.ControlChars

Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

#Region "メンバー変数"

    ''' <summary>
    ''' Election grid whose row order matches ElectionState by index. ActionPrintOath reads cell 0
    ''' as the checked flag and cell 1 as the status text of the same-indexed election.
    ''' </summary>
    Public WithEvents DgvElectionList As System.Windows.Forms.DataGridView

#End Region

#Region "住民情報 一覧ボタン"

    ''' <summary>
    ''' Returns True only when every selected election's SQL affected exactly one row on every
    ''' database and all transactions committed. intIndexList holds ElectionState indexes.
    ''' intCancelIndex lists indexes whose existing vote rows are ignored, so an INSERT is built
    ''' instead. strWhereList is borrowed and restored. When strByElectionEditList is given, it is
    ''' indexed by position in intIndexList, not by row index.
    ''' </summary>
    Protected Function AcceptUpdateData( _
                        ByRef intIndexList As ArrayList, _
                        ByRef strEditList As ArrayList, _
                        ByRef strWhereList As ArrayList, _
                        ByRef intCancelIndex As ArrayList, _
                        Optional ByVal strByElectionEditList As List(Of ArrayList) = Nothing _
                            ) As Boolean

        ' Only a form that was enabled on entry is disabled here and re-enabled at the end, so a
        ' caller that already disabled the form keeps control of it.
        Dim bolChangeEnabled As Boolean = Me.Enabled
        If bolChangeEnabled Then
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True
        End If

        ' Outside SystemBefore mode, and when the configured database is not SQL Server, MDBCheck
        ' must pass before any update is tried. On failure the UI state is restored and False is
        ' returned.
        If Not AppGlobal.System.SystemBefore AndAlso AppGlobal.DB.GetSettingDatabaseKind(False) <> DatabaseKind.SqlServer _
            AndAlso Not MDBCheck() Then
            If bolChangeEnabled Then
                Me.UseWaitCursor = False
                Me.Cursor = Cursors.Default
                Me.Enabled = True
            End If
            Return False
        End If

        ' The outer loop runs once normally. It repeats only when an update failed on a known
        ' database and the user agrees to switch to a live database.
        Dim bolRet As Boolean = True
        Do While True
            ' Integer.MinValue means no failing database has been identified. While it holds that
            ' value, the switch dialog at the end is never offered.
            Dim intDatabaseMsg As Integer = Integer.MinValue
            ' Set to the database index before each per-database call, so a catch block can report
            ' which database was in use. It is reset to MinValue afterwards so later errors are
            ' not attributed to that database.
            Dim intAliveIndex As Integer = Integer.MinValue
            Dim cnDB() As Common.DbCommand = Nothing
            Dim trDB() As Common.DbTransaction = Nothing
            Dim strSQL As String = String.Empty
            Dim intTryCount As Integer = 0

            Dim bolOpenFlag As Boolean = False

            Dim bolVoted As Boolean = False

            ' These three lists run in parallel, one entry per election whose SQL builder returned
            ' issue data. They feed acceptUpdateDataLocalSave after a successful commit.
            Dim arrElectionID As New ArrayList     'クエリー用パラメータ
            Dim arrInsertValues As New ArrayList     'クエリー用パラメータ
            Dim arrInsertSource As New ArrayList     'クエリー用パラメータ

            ' Cleared on every attempt, so it reflects only the most recent run's local save.
            mSavedLocalVoterInfo = False

            ' Opening the connection is tried up to four times, 500 ms apart. Continue Do jumps
            ' back to retry, and Exit Do is reached on success or after the final failure.
            Do While True
                Try
                    AppGlobal.DB.OpenConnection(False)
                    'もし失敗したらエラーハンドラへ
                    '失敗したら、リトライします
                    bolOpenFlag = True
                Catch ex As MessageDialogErrorException
                    If intTryCount < 3 Then
                        System.Threading.Thread.Sleep(500)
                        intTryCount += 1
                        Continue Do
                    Else
                        ' bolVoted is still False at this point on every pass, so this branch
                        ' always shows the state-changed message.
                        If Not bolVoted Then
                            Me.ShowErrorBox(AppGlobal.User, "指定された選挙の投票状態が変更されている可能性があります。" & _
                                                                    "↓再検索を行って状態を確認してください。", ex, strSQL)
                        Else
                            Me.ShowErrorBox(AppGlobal.User, "情報の更新中にエラーが発生しました。", ex, strSQL)
                        End If
                        intDatabaseMsg = ex.DatabaseIndex
                        If AppGlobal.DB.IsOpened Then
                            AppGlobal.DB.CloseConnection(False)
                        End If
                        bolRet = False
                    End If
                End Try

                Exit Do
            Loop

            If bolRet Then
                intTryCount = 0
                ' Lock-type OleDb failures restart this loop and rebuild the SQL for every
                ' election from scratch. Any other outcome leaves through Exit Do.
                Do While True
                    strSQL = String.Empty
                    Try
                        ' One snapshot transaction and one command per database. Command i is
                        ' bound to transaction i, so the same SQL is applied to each database in
                        ' the same unit of work.
                        trDB = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Snapshot)
                        cnDB = AppGlobal.DB.GetDataCommand()
                        For intI As Integer = 0 To trDB.Length - 1
                            cnDB(intI).Transaction = trDB(intI)
                        Next
                        For intDBKotei As Integer = 0 To intIndexList.Count - 1
                            Dim intRowIndex As Integer = CInt(intIndexList(intDBKotei))
                            ' Indexes outside ElectionState are passed over without error.
                            If (intRowIndex >= 0 And intRowIndex < Me.ElectionState.Length) Then
                                Dim IntSenkyoID As Integer = ElectionState(intRowIndex).Election.ID
                                Dim DatVotingJyoho() As DataRow = Nothing
                                bolVoted = False
                                If (DataVoteInfo.Rows.Count > 0) Then
                                    ' A cancelled index is treated as having no active vote row.
                                    ' Otherwise only rows for this election with a null 取消日時 count
                                    ' as existing votes.
                                    Dim bolCancel As Boolean = intCancelIndex IsNot Nothing
                                    If (bolCancel) Then
                                        bolCancel = False
                                        For intC As Integer = 0 To intCancelIndex.Count - 1
                                            If (intRowIndex = CInt(intCancelIndex(intC))) Then
                                                bolCancel = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    If (bolCancel) Then
                                        ReDim DatVotingJyoho(-1)
                                    Else
                                        DatVotingJyoho = DataVoteInfo.Select("[選挙ID]=" & IntSenkyoID.ToString() & " AND [取消日時] IS NULL")
                                    End If
                                    bolVoted = DatVotingJyoho.Length > 0
                                End If

                                Dim strOutHakkouSql As ArrayList = Nothing
                                Dim intOutHakkouID As ArrayList = Nothing

                                ' A clone is edited so that the extra column added below does not
                                ' accumulate in the caller's list across elections or retries.
                                Dim arrEditListCopy As ArrayList
                                If Not IsNothing(strByElectionEditList) Then
                                    arrEditListCopy = CType(strByElectionEditList(intDBKotei).Clone(), ArrayList)
                                Else
                                    arrEditListCopy = CType(strEditList.Clone(), ArrayList)
                                End If

                                ' For 県政 elections on a continuing screen, listed functions add
                                ' the column pair 引続き証明持参者 = 1. The SF41 To SF47 range relies on
                                ' the numeric order of FunctionIndex.
                                If Me.NeedContinuing AndAlso ElectionState(intRowIndex).Election.WorkKindCode = ElectionWorkKind.県政 Then
                                    Select Case Me.Index
                                        Case FunctionIndex.F06_不在者投票, FunctionIndex.SF03_不在者投票, FunctionIndex.SF36_引続き証明書発行, _
                                             FunctionIndex.SF41_不在者請求 To FunctionIndex.SF47_不在者送付

                                            arrEditListCopy.Add(New String() {"引続き証明持参者", "1"})
                                    End Select
                                End If

                                strSQL = String.Empty

                                If bolVoted Then
                                    '更新データ作成
                                    Dim strWhereSub As String() = {"[投票情報].[処理ID]", (Me.GetInteger(DatVotingJyoho(0)("処理ID")).ToString)}
                                    strWhereList.Add(strWhereSub)
                                    ' The row's UpdateTime and UpdateUser go into the UPDATE.
                                    ' Because of that, a result other than one affected row is
                                    ' reported below as the vote state possibly having changed.
                                    strSQL = Me.getSqlUpdateVoteInfoText( _
                                                        arrEditListCopy, _
                                                        strWhereList, _
                                                        IntSenkyoID, _
                                                        DatVotingJyoho(0)("UpdateTime"), _
                                                        DatVotingJyoho(0)("UpdateUser"), _
                                                        strOutHakkouSql, _
                                                        intOutHakkouID _
                                                    )
                                    strWhereList.Remove(strWhereSub)
                                Else
                                    '投票情報カラム作成
                                    Dim intSyoriID As Integer = Integer.MinValue

                                    ' Rows for this election are sorted by 処理ID descending, so the
                                    ' first row holds the largest ID. Cancelled rows are included
                                    ' here.
                                    Dim DatVotingJyohoMaxSyoriID() As DataRow = DataVoteInfo.Select("[選挙ID]=" & IntSenkyoID.ToString, "[処理ID] DESC")
                                    If (DatVotingJyohoMaxSyoriID.Length > 0) Then
                                        intSyoriID = Me.GetInteger(DatVotingJyohoMaxSyoriID(0)("処理ID"))
                                    End If

                                    ' The new 処理ID is max + 1, or 0 when no row was found. For
                                    ' example, existing IDs 0, 1 and 2 give 3.
                                    If (intSyoriID = Integer.MinValue) Then
                                        intSyoriID = 0
                                    Else
                                        intSyoriID += 1
                                    End If

                                    '作成されたSQL文の取得
                                    strSQL = Me.getSqlInsertVoteInfoText( _
                                                        arrEditListCopy, _
                                                        IntSenkyoID, _
                                                        intSyoriID, _
                                                        strOutHakkouSql, _
                                                        intOutHakkouID _
                                                    )
                                    DatVotingJyohoMaxSyoriID = Nothing
                                End If

                                intAliveIndex = Integer.MinValue
                                ' The same SQL must change exactly one row on each database. The
                                ' first database that differs stops the loop, and Exit Do below
                                ' skips the remaining elections so that everything is rolled back.
                                For intI As Integer = 0 To trDB.Length - 1
                                    intAliveIndex = AppGlobal.DB.GetAliveIndex(intI)
                                    Dim intUpdateCount As Integer = AppGlobal.DB.ExecuteCommandSql(cnDB(intI), strSQL)
                                    bolRet = (intUpdateCount = 1)

                                    If Not bolRet Then
                                        ' Zero rows on an UPDATE is reported as a possible state
                                        ' change. Any other miscount, or a failed INSERT, gets the
                                        ' generic message.
                                        If bolVoted And intUpdateCount < 1 Then
                                            Me.ShowErrorBox(AppGlobal.User, _
                                                                "指定された選挙の投票状態が変更されている可能性があります。" & _
                                                                "↓再検索を行って状態を確認してください。", _
                                                                Nothing, _
                                                                cnDB(intI).CommandText)
                                        Else
                                            Me.ShowErrorBox(AppGlobal.User, _
                                                                "投票状態を更新できませんでした。", _
                                                                Nothing, _
                                                                cnDB(intI))
                                        End If

                                        Exit For
                                    End If
                                Next
                                intAliveIndex = Integer.MinValue
                                If Not bolRet Then
                                    Exit Do
                                End If

                                ' Issue data is collected only when both outputs were produced. It
                                ' is used only if the commit later succeeds.
                                If Not IsNothing(strOutHakkouSql) And Not IsNothing(intOutHakkouID) Then
                                    arrElectionID.Add(IntSenkyoID)
                                    arrInsertSource.Add(strOutHakkouSql)
                                    arrInsertValues.Add(intOutHakkouID)
                                End If
                            End If
                        Next
                    Catch ex As System.Data.OleDb.OleDbException

                        ' Only the first OleDb error's native code decides the handling.
                        Dim intOleDbError As Integer = ex.Errors(0).NativeError
                        ' These native codes are the only ones retried. Up to three retries are
                        ' made, each after rolling back, closing, disposing and waiting 500 ms.
                        If _
                          intOleDbError = -544083682 Or intOleDbError = -67306500 Or _
                          intOleDbError = -72156238 Or intOleDbError = -536544260 Or _
                          intOleDbError = -198839259 Or intOleDbError = -67044352 Then

                            If intTryCount < 3 Then

                                intAliveIndex = Integer.MinValue
                                ' Each transaction is rolled back before the connection is closed,
                                ' with intAliveIndex tracking which database is being touched.
                                If Not trDB Is Nothing Then
                                    For intI As Integer = 0 To trDB.Length - 1
                                        intAliveIndex = AppGlobal.DB.GetAliveIndex(intI)
                                        trDB(intI).Rollback()
                                    Next
                                End If
                                intAliveIndex = Integer.MinValue

                                If AppGlobal.DB.IsOpened Then
                                    AppGlobal.DB.CloseConnection(False)
                                End If
                                If Not cnDB Is Nothing Then
                                    For intI As Integer = 0 To cnDB.Length - 1
                                        cnDB(intI).Dispose()
                                        cnDB(intI) = Nothing
                                    Next
                                    cnDB = Nothing
                                End If
                                If Not trDB Is Nothing Then
                                    For intI As Integer = 0 To trDB.Length - 1
                                        trDB(intI).Dispose()
                                        trDB(intI) = Nothing
                                    Next
                                    trDB = Nothing
                                End If
                                System.Threading.Thread.Sleep(500)
                                intTryCount += 1
                                ' Clears what the failed attempt collected, so the retry does not
                                ' save issue data twice.
                                arrElectionID.Clear()
                                arrInsertSource.Clear()
                                arrInsertValues.Clear()
                                Continue Do
                            Else
                                ' Fourth lock-type failure: the user is told to wait and retry.
                                ' intDatabaseMsg stays unset, so no database switch is offered.
                                Me.ShowErrorBox(AppGlobal.User, _
                                                "他の端末がデータにアクセス中です。" & _
                                                "↓しばらく待ってから再度実行してください。", CType(ex, Exception), strSQL)
                                bolRet = False
                            End If
                        ElseIf intOleDbError = -105121349 Then

                            Me.ShowErrorBox(AppGlobal.User, _
                                            "指定された選挙の投票状態が変更されている可能性があります。" & _
                                            "↓再検索を行って状態を確認してください。", CType(ex, Exception), strSQL)

                            bolRet = False

                        ElseIf intOleDbError = -536544438 Or intOleDbError = -78972086 Then

                            Me.ShowErrorBox(AppGlobal.User, _
                                            "データベースに障害が発生しました。" & _
                                            "↓速やかに全てのシステムを終了してください。", CType(ex, Exception), strSQL)

                            bolRet = False
                            intDatabaseMsg = intAliveIndex

                        ElseIf intOleDbError = -66913278 Or intOleDbError = -524420377 Then

                            Me.ShowErrorBox(AppGlobal.User, _
                                            "情報の更新中にエラーが発生しました。" & _
                                            "↓システムの状態を確認して、再起動してください。", CType(ex, Exception), strSQL)

                            bolRet = False
                            intDatabaseMsg = intAliveIndex

                        ElseIf intOleDbError = -534578963 Or intOleDbError = -534774783 Then

                            Me.ShowErrorBox(AppGlobal.User, _
                                            "情報の更新中にエラーが発生しました。" & _
                                            "↓指定の選挙台帳が見つかりませんでした。", CType(ex, Exception), strSQL)

                            bolRet = False
                            intDatabaseMsg = intAliveIndex

                        Else
                            Me.ShowErrorBox(AppGlobal.User, _
                                            "情報の更新中にエラーが発生しました。" & ex.Errors(0).NativeError, CType(ex, Exception), strSQL)
                            bolRet = False
                            intDatabaseMsg = intAliveIndex
                        End If

                    Catch ex As MessageDialogErrorException
                        If Not bolVoted Then
                            Me.ShowErrorBox(AppGlobal.User, "指定された選挙の投票状態が変更されている可能性があります。" & _
                                                "↓再検索を行って状態を確認してください。", ex, strSQL)
                        Else
                            Me.ShowErrorBox(AppGlobal.User, "情報の更新中にエラーが発生しました。", ex, strSQL)
                            intDatabaseMsg = ex.DatabaseIndex
                        End If

                        bolRet = False
                    Catch ex As Exception
                        If Not bolVoted Then
                            Me.ShowErrorBox(AppGlobal.User, "指定された選挙の投票状態が変更されている可能性があります。" & _
                                                "↓再検索を行って状態を確認してください。", ex, strSQL)
                        Else
                            Me.ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, strSQL)
                            intDatabaseMsg = intAliveIndex
                        End If

                        bolRet = False
                    End Try

                    Exit Do
                Loop
            End If

            ' Transactions are finished only if the connection was opened. All databases commit on
            ' success, and all roll back on any failure.
            If bolOpenFlag Then

                Try
                    intAliveIndex = Integer.MinValue

                    If Not trDB Is Nothing Then
                        For intI As Integer = 0 To trDB.Length - 1
                            intAliveIndex = AppGlobal.DB.GetAliveIndex(intI)
                            If bolRet Then
                                trDB(intI).Commit()
                            Else
                                trDB(intI).Rollback()
                            End If
                        Next
                    End If
                    intAliveIndex = Integer.MinValue
                Catch ex As Exception
                    Me.ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
                    bolRet = False
                    ' A failed commit or rollback marks the run as failed and records the database
                    ' involved.
                    intDatabaseMsg = intAliveIndex
                End Try
            End If

            If AppGlobal.DB.IsOpened Then
                AppGlobal.DB.CloseConnection(False)
            End If

            If Not cnDB Is Nothing Then
                For intI As Integer = 0 To cnDB.Length - 1
                    cnDB(intI).Dispose()
                    cnDB(intI) = Nothing
                Next
                cnDB = Nothing
            End If
            If Not trDB Is Nothing Then
                For intI As Integer = 0 To trDB.Length - 1
                    trDB(intI).Dispose()
                    trDB(intI) = Nothing
                Next
                trDB = Nothing
            End If

            If bolRet Then
                ' The local save runs only after all databases committed, and its result is kept
                ' in mSavedLocalVoterInfo.
                mSavedLocalVoterInfo = Me.acceptUpdateDataLocalSave(arrElectionID, arrInsertSource, arrInsertValues)
            End If

            ' Each source and values entry is an ArrayList from the SQL builders. Both are cleared
            ' before the outer lists are released.
            For intI As Integer = 0 To arrInsertSource.Count - 1
                DirectCast(arrInsertSource(intI), ArrayList).Clear()
                DirectCast(arrInsertValues(intI), ArrayList).Clear()
                arrInsertSource(intI) = Nothing
                arrInsertValues(intI) = Nothing
            Next
            arrElectionID.Clear()
            arrInsertSource.Clear()
            arrInsertValues.Clear()
            arrElectionID = Nothing
            arrInsertSource = Nothing
            arrInsertValues = Nothing

            ' OrElse short-circuits, so SwitchAliveDatabase is asked only on a failure tied to a
            ' database. Answering Yes repeats the whole update with bolRet reset to True.
            If bolRet OrElse intDatabaseMsg = Integer.MinValue OrElse _
                Me.SwitchAliveDatabase(intDatabaseMsg) <> Windows.Forms.DialogResult.Yes Then
                Exit Do
            Else
                bolRet = True
            End If
        Loop

        If bolChangeEnabled Then
            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End If

        Return bolRet
    End Function

#End Region

#Region "リアルタイム処理"

    ''' <summary>
    ''' FormProcessingKind is 受付 only while DoAccept runs. On failure, focus returns to the search
    ''' field, and the Ctrl state of the function buttons is always cleared.
    ''' </summary>
    Protected Sub ActionButtonAccept(ByRef bolAccept As Boolean)
        Me.FormProcessingKind = ProcessingKind.受付
        Dim bolRet As Boolean = Me.DoAccept(bolAccept)
        If bolRet Then
            Me.IsAccept = True
        End If
        Me.FunctionButtons.IsCtrlDown = False
        If (Not bolRet) Then
            Me.SetDefaultSearchFocus()
        End If
        Me.FormProcessingKind = ProcessingKind.NONE
    End Sub

#End Region

#Region "宛名毎のラベル発行"

    ''' <summary>
    ''' Both the label form and the label printer must be available. Or evaluates both checks, and
    ''' the message is shown only when bolNotAction is set.
    ''' </summary>
    Protected Shadows Function ActionPrintHomeAddressLabel( _
                        ByRef strHomeCode As String, _
                        ByRef bolNotAction As Boolean, _
                        ByRef bolAskPrint As Boolean, _
                        ByRef wHomeData() As String) As Boolean

        If Not PrintLabelForm() Or Not PrintLabel() Then
            If bolNotAction Then
                AppGlobal.Msg.Show(Me, MessageID.PRINTINFラベル実行不可画面)
            End If
            Return False
        End If

        Return MyBase.ActionPrintHomeAddressLabel(strHomeCode, bolNotAction, bolAskPrint, wHomeData)

    End Function

#End Region

#Region "現住所宛名"

    ''' <summary>
    ''' strAction is non-empty only when bolNotAction is set, and it is passed to
    ''' getSelectElectionID with True. A Nothing list means no elections were chosen, and the method
    ''' returns False without printing.
    ''' </summary>
    Protected Function ActionPrintLabel( _
                    ByRef datVoter As DataRow, _
                    ByRef datVoteInfo As DataTable, _
                    ByRef strCodeVote As String, _
                    ByRef strKindVote As String, _
                    ByRef bolNotAction As Boolean, _
                    ByRef bolAskPrint As Boolean) As Boolean

        Dim bolRet As Boolean = True
        Dim strAction As String = String.Empty
        If bolNotAction Then
            strAction = "ラベルの発行"
        End If
        Dim intIDList As ArrayList = getSelectElectionID( _
                                          datVoteInfo, _
                                          strCodeVote, _
                                          strKindVote, _
                                          strAction, True _
                                      )

        bolRet = Not intIDList Is Nothing

        If (bolRet) Then
            bolRet = ActionPrintLabel(datVoter, datVoteInfo, intIDList, bolNotAction, bolAskPrint)
        End If

        If (Not intIDList Is Nothing) Then
            intIDList.Clear()
            intIDList = Nothing
        End If

        Return bolRet
    End Function

    ''' <summary>
    ''' Wraps one voter, its vote table and its ID list into single-element lists, so the batch
    ''' routine ActionPrintLabelBasis handles the single case too.
    ''' </summary>
    Protected Function ActionPrintLabel( _
                    ByRef datVoter As DataRow, _
                    ByRef datVoteInfo As DataTable, _
                    ByRef intIDList As ArrayList, _
                    ByRef bolNotAction As Boolean, _
                    ByRef bolAskPrint As Boolean) As Boolean

        Dim arrVoter As New ArrayList
        Dim arrVoteInfo As New ArrayList
        Dim arrIDList As New ArrayList

        arrVoter.Add(datVoter)
        arrVoteInfo.Add(datVoteInfo)
        arrIDList.Add(intIDList)

        Dim bolRet As Boolean = _
            ActionPrintLabelBasis(arrVoter, arrVoteInfo, arrIDList, bolNotAction, bolAskPrint)

        Return bolRet
    End Function

    ''' <summary>
    ''' Prints the current address to the label printer as six lines: postcode, two lines per
    ''' address field, and the name. The UI is disabled during printing and restored after, whatever
    ''' the result.
    ''' </summary>
    Protected Function ActionPrintNowAddressLabel( _
                        ByRef datVoter As DataRow, _
                        ByRef bolNotAction As Boolean, _
                        ByRef bolAskPrint As Boolean) As Boolean

        If Not PrintLabelForm() Or Not PrintLabel() Then
            If bolNotAction Then
                AppGlobal.Msg.Show(Me, MessageID.PRINTINFラベル実行不可画面)
            End If
            Return False
        End If

        If bolAskPrint Then
            If Not AppGlobal.Msg.Show(Me, MessageID.PRINTQUSラベル実行宛名個人) Then
                Return False
            End If
        End If

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        Dim bolRet As Boolean = True
        Dim strAtenaEdit(5) As String         '印刷文字列

        Dim intLen As Integer
        Dim i As Integer
        Dim strJyusyo1 As String = String.Empty
        Dim strJyusyo2 As String = String.Empty

        Try
            '-------------------------------------------------------------------------------
            '　郵便番号
            '-------------------------------------------------------------------------------

            strAtenaEdit(0) = Me.GetString(datVoter("郵便番号")).Trim()
            ' A hyphen is inserted after the third character, so "1234567" becomes "123-4567".
            ' Shorter codes are left as they are.
            If (strAtenaEdit(0).Length > 3) Then
                strAtenaEdit(0) = strAtenaEdit(0).Substring(0, 3) & "-" & strAtenaEdit(0).Substring(3, strAtenaEdit(0).Length - 3)
            End If

            ' Each address field is split at 16 characters. A 20-character field prints as 16
            ' characters on the first line and 4 on the second. A field of 16 or fewer characters
            ' gets an ideographic space as its second line.
            intLen = 16

            strJyusyo1 = Me.GetString(datVoter("現住所１")).Trim()
            strJyusyo2 = Me.GetString(datVoter("現住所２")).Trim()

            If strJyusyo1.Length > intLen Then
                strAtenaEdit(2) = strJyusyo1.Substring(intLen, strJyusyo1.Length - intLen)
                strAtenaEdit(1) = strJyusyo1.Substring(0, intLen)
            Else
                strAtenaEdit(2) = ChrW(&H3000)
                strAtenaEdit(1) = strJyusyo1
            End If

            If strJyusyo2.Length > intLen Then
                strAtenaEdit(4) = strJyusyo2.Substring(intLen, strJyusyo2.Length - intLen)
                strAtenaEdit(3) = strJyusyo2.Substring(0, intLen)
            Else
                strAtenaEdit(4) = ChrW(&H3000)
                strAtenaEdit(3) = strJyusyo2
            End If

            strAtenaEdit(5) = Me.GetString(datVoter("漢字氏名")).Trim() & " 様"

            ' Any empty slot is replaced with a single space before the array is sent to
            ' RS232c_Atena.
            For i = 0 To strAtenaEdit.Length - 1
                If strAtenaEdit(i).Length < 1 Then strAtenaEdit(i) = " "

            Next

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "個人情報の取得中にエラーが発生しました。", ex)
            bolRet = False
        End Try

        ' Printing is attempted only if building the strings succeeded.
        If bolRet Then
            Try
                アクセスレポート印刷.RS232c_Atena(strAtenaEdit)
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "宛名ラベルの印刷中にエラーが発生しました。", ex)
                bolRet = False
            End Try
        End If

        Erase strAtenaEdit

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        Return bolRet
    End Function

#End Region

#Region "宣誓書発行"

    Protected Overridable Sub ActionPrintOath()
        ActionPrintOath(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Opens the oath form only in the DATA state. strCode must match an entry in Mst投票方法コード, and
    ''' an empty or unknown code stops with a missing-item message.
    ''' </summary>
    Protected Overridable Sub ActionPrintOath(ByRef strCode As String, ByRef strJiyu As String)
        If Me.State <> FormAcceptStateKind.DATA Then
            Return
        End If

        Dim arrElection As ArrayList
        Dim datCheckDay As Date
        Dim strVoteMethod As String
        Dim intI As Integer
        Dim intE As Integer
        Dim bolState As Boolean
        Dim strStateText As String
        Dim strItem() As String
        Dim strCheckDay As String

        If Me.ElectionState.Length < 1 Then
            AppGlobal.Msg.Show(Me, MessageID.PRINTINF宣誓書対象未指定)
            Return
        End If

        '投票方法の名称
        strVoteMethod = Nothing
        If strCode IsNot Nothing AndAlso strCode.Length > 0 Then
            For intI = 0 To Mst投票方法コード.Length - 1
                If Mst投票方法コード(intI).Code.Equals(strCode) Then
                    strVoteMethod = Mst投票方法コード(intI).Text
                    Exit For
                End If
            Next
        End If

        If strVoteMethod Is Nothing Then
            AppGlobal.Msg.Show(Me, MessageID.PRINTINF項目未指定, "投票方法")
            Return
        End If

        '選挙毎の状態
        arrElection = New ArrayList
        ' Each election becomes [ID, vote method name, status, checked flag]. ReDim gives every
        ' iteration a new array, so the list entries do not share one instance.
        For intE = 0 To Me.ElectionState.Length - 1
            ReDim strItem(3)
            strItem(0) = Me.ElectionState(intE).Election.ID.ToString()
            strItem(1) = strVoteMethod
            strStateText = Me.DgvElectionList.Rows(intE).Cells(1).Value.ToString()
            strItem(2) = Nothing
            ' The status is 済 when the grid text matches any of the four completed texts.
            ' Otherwise it is 未 when ShowEnabledState is set or the text is 受付日外, and 不 in every
            ' other case.
            bolState = strStateText.Equals(ENABLED_TEXT_期日前投票済)
            If Not bolState Then
                bolState = strStateText.Equals(ENABLED_TEXT_当日投票済)
            End If
            If Not bolState Then
                bolState = strStateText.Equals(ENABLED_TEXT_不在交付済)
            End If
            If Not bolState Then
                bolState = strStateText.Equals(ENABLED_TEXT_不在受理済)
            End If
            If bolState Then
                strItem(2) = "済"
            End If
            If Not bolState Then
                bolState = Me.ElectionState(intE).ShowEnabledState
                If Not bolState Then
                    bolState = strStateText.Equals(ENABLED_TEXT_受付日外)
                End If
                If bolState Then
                    strItem(2) = "未"
                End If
            End If
            If Not bolState Then
                strItem(2) = "不"
            End If
            ' Cell 0 must hold a Boolean, which becomes "True" or "False".
            strItem(3) = DirectCast(Me.DgvElectionList.Rows(intE).Cells(0).Value, Boolean).ToString()
            arrElection.Add(strItem)
        Next

        '受付確認日
        datCheckDay = Date.MinValue
        If Me.TxtAcceptCheckDay IsNot Nothing Then
            ' Forces the check-day box to finish its lost-focus handling before its text is read.
            ' An empty or unparsable date falls back to today's date from NowDateTime.
            Me.TxtAcceptCheckDay.ActionLostFocus()
            strCheckDay = Me.TxtAcceptCheckDay.Text.Trim()
            If strCheckDay.Length > 0 AndAlso Not AppGlobal.Format.TryParseDate(strCheckDay, datCheckDay) Then
                datCheckDay = Date.MinValue
            End If
        End If
        If Date.Compare(datCheckDay, Date.MinValue) = 0 Then
            datCheckDay = Me.NowDateTime.Date
        End If

        ' The oath form is not opened from a form that has already been disposed.
        If Not Me.IsDisposed Then
            FormSelector.Show_36_宣誓書(Me.KeyPersonNumber.ToString(), Me.KeyListKindCode, Me.KeyExecuteDay, arrElection, datCheckDay, Me, strJiyu)
        End If
    End Sub

#End Region

#Region "送付先宛名"

    ''' <summary>
    ''' Unlike the current-address label, strAction stays empty here and getSelectElectionID gets
    ''' False. A Nothing list returns False, and otherwise the send address is passed to the
    ''' list-taking overload.
    ''' </summary>
    Protected Function ActionPrintSendAddressLabel( _
                          ByRef datVoter As DataRow, _
                          ByRef datVoteInfo As DataTable, _
                          ByRef strCodeVote As String, _
                          ByRef strKindVote As String, _
                          ByRef strSendZip As String, _
                          ByRef strSendAddress1 As String, _
                          ByRef strSendAddress2 As String, _
                          ByRef bolNotAction As Boolean, _
                          ByRef bolAskPrint As Boolean _
                      ) As Boolean
        Dim bolRet As Boolean = True
        Dim strAction As String = String.Empty

        Dim intIDList As ArrayList = getSelectElectionID( _
                                        datVoteInfo, _
                                        strCodeVote, _
                                        strKindVote, _
                                        strAction, False _
                                    )

        bolRet = Not intIDList Is Nothing

        If (bolRet) Then
            bolRet = ActionPrintSendAddressLabel(datVoter, datVoteInfo, intIDList, _
                                                    strSendZip, strSendAddress1, strSendAddress2, _
                                                    bolNotAction, bolAskPrint)
        End If

        If (Not intIDList Is Nothing) Then
            intIDList.Clear()
            intIDList = Nothing
        End If

        Return bolRet
    End Function

#End Region

End Class
