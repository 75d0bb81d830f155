' Cancels a vote record from the edit form. DeleteVoteInfo first runs the grid input checks
' through updateVoteInfoGetInput, which walks the numbered input steps in order and stops at the
' first failure. It then asks for confirmation, checks that the record exists, and stamps its
' cancel time with an UPDATE run inside serializable transactions. The grid DgvElectionList is the
' shared input: row 0 column 2 holds the reception type choice, row 1 column 2 holds the vote
' state choice, and column 0 gives the label used in messages. VoteFlg decides whether a missing
' record blocks the cancel, and it is set after every attempt that gets past confirmation.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Data.Common
Imports CommonXls

Partial Public Class 情報修正_投票情報修正
    Inherits 情報修正_Basis

    ''' <summary>
    ''' 投票状況テーブルから対象レコードを削除する
    ''' </summary>
    ''' <param name="datVote">削除対象とする投票データ</param>
    ''' <returns> 
    ''' 成功   ：True 
    ''' 失敗　：False
    ''' </returns>
    ''' <remarks></remarks>
    Private Function DeleteVoteInfo(ByRef datVote As DataRow) As Boolean
        ' Returning here, before the form is disabled, leaves the UI state untouched; every later
        ' path runs through to the re-enable block at the end.
        If datVote Is Nothing Then
            ShowInformationBox(Me, "取消を行う投票情報が指定されていません。")
            Return False
        End If

        ' The gathered list only acts as a gate here: Nothing means some input step has already
        ' shown its own message, so no extra message is shown.
        Dim datEdit As ArrayList = updateVoteInfoGetInput()
        If datEdit Is Nothing Then
            Return False
        End If

        '確認メッセージ
        If ShowQuestionBox(Me, "投票情報を取消します。↓取消して宜しいですか？", True) = False Then
            Return False
        End If

        '排他制御
        Me.Enabled = False
        ' The form stays disabled with a wait cursor for the whole database phase; no Return
        ' occurs between here and the restore at the end, so the form is always re-enabled.
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        Dim bRet As Boolean = True
        Dim strSql As String = String.Empty
        Dim recSelectResult As DataTable = Nothing
        Dim bResult As Boolean = False

        '選択された投票者の有権者情報がすでに投票情報として取消されていなかを確認
        strSql = "SELECT * FROM [投票情報]" & _
                 " WHERE " & "[個人番号] = " & GetLong(datVote.Item("個人番号"))
        ' The existence check combines the row's person number and roster type with the form's
        ' NoVote執行日, NoVote選挙ID and NoVote処理ID, while the UPDATE below takes all of its keys from
        ' datVote.
        strSql = strSql & " and [名簿区分] = " & GetSqlStringValue(GetString(datVote.Item("名簿区分")))
        strSql = strSql & " and [執行日] = " & GetSqlDateTimeValue(NoVote執行日)
        strSql = strSql & " and [選挙ID] = " & NoVote選挙ID
        strSql = strSql & " and [処理ID] = " & NoVote処理ID
        Try
            recSelectResult = AppGlobal.DB.GetDataTable(strSql)
            If recSelectResult.Rows.Count > 0 Then
                bResult = True
            End If
        Catch ex As Exception
            ' A query error leaves bResult False and sets bRet False; bRet then suppresses the
            ' not-found message and blocks the update.
            ShowErrorBox(AppGlobal.User, "投票情報の取得中にエラーが発生しました。", ex, strSql)
            bRet = False
        Finally
            If Not recSelectResult Is Nothing Then
                recSelectResult.Dispose()
                recSelectResult = Nothing
            End If
        End Try

        ' A missing record only stops the cancel when VoteFlg is False; with VoteFlg True the
        ' UPDATE is built even if the SELECT found nothing, and the row count check below then
        ' decides.
        If (VoteFlg = False) And (bResult = False) Then
            If bRet = True Then
                ShowInformationBox(Me, "取消を行う投票情報が見つかりません。")
            End If
            bRet = False
        Else
            Try
                strSql = "UPDATE [投票情報] SET"

                '取消日時
                strSql = strSql & " [取消日時] =" & AppGlobal.DB.GetServerNowSql

                strSql = strSql & ",[UpdateTime]=" & AppGlobal.DB.GetServerNowSql
                strSql = strSql & ",[UpdateUser]=" & GetSqlStringValue(AppGlobal.User.UserID)
                strSql = strSql & " WHERE " & "[個人番号]=" & GetLong(datVote.Item("個人番号"))
                strSql = strSql & " AND " & "[名簿区分]=" & GetSqlStringValue(GetString(datVote.Item("名簿区分")))
                strSql = strSql & " AND " & "[執行日]=" & GetSqlDayValue(GetDate(datVote.Item("執行日")))
                strSql = strSql & " AND " & "[選挙ID]=" & GetInteger(datVote.Item("選挙ID"))
                strSql = strSql & " AND " & "[処理ID]=" & GetInteger(datVote.Item("処理ID"))
                ' The UPDATE matches only rows whose 取消日時 is still NULL and whose UpdateUser
                ' equals the value read into datVote. It therefore hits zero rows if the record
                ' was already cancelled, or changed by another user, since it was loaded.
                strSql = strSql & " AND " & "[取消日時] IS NULL"
                strSql = strSql & " AND " & "[UpdateUser]=" & GetSqlStringValue(GetString(datVote.Item("UpdateUser")))
                strSql = strSql & ";"
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "情報の取消準備中にエラーが発生しました。", ex)
                bRet = False
            End Try
        End If

        Dim tran() As DbTransaction = Nothing
        Dim com() As DbCommand = Nothing
        If bRet = True Then
            Try
                AppGlobal.DB.OpenConnection(False)

                '更新処理トランザクション開始
                tran = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)

                com = AppGlobal.DB.GetDataCommand()

                Dim i As Integer
                ' Transactions and commands come back as parallel arrays; each command is bound to
                ' the transaction at the same index before any SQL runs.
                For i = 0 To tran.Length - 1
                    com(i).Transaction = tran(i)
                Next

                For i = 0 To tran.Length - 1
                    ' The same UPDATE runs on every command and must affect exactly one row. For
                    ' example, with two transactions, results of 1 then 0 rows set bRet False and
                    ' exit the loop, and both transactions are rolled back below.
                    Dim modRet As Integer = AppGlobal.DB.ExecuteCommandSql(com(i), strSql)
                    If modRet = 1 Then
                        bRet = True
                    Else
                        bRet = False
                    End If
                    If bRet = False Then
                        Dim msgSTR(0) As String
                        msgSTR(0) = "該当する投票情報が変更されている可能性があります。↓検索をやりなおして状態を確認してください。"
                        ShowErrorBox(AppGlobal.User, String.Concat(msgSTR), Nothing, com(i))
                        Exit For
                    End If
                Next
            Catch ex1 As MessageDialogErrorException
                ShowErrorBox(AppGlobal.User, "投票情報の取消中にエラーが発生しました。", ex1, strSql)
                bRet = False
            Catch ex2 As Exception
                ShowErrorBox(AppGlobal.User, "取消中にエラーが発生しました。", ex2, strSql)
                bRet = False
            End Try
        End If

        Try
            If Not tran Is Nothing Then
                Dim i As Integer
                For i = 0 To tran.Length - 1
                    ' Commit or rollback applies to all transactions together, based on the final
                    ' bRet, so one failure undoes the update everywhere.
                    If bRet = True Then
                        tran(i).Commit()
                    Else
                        tran(i).Rollback()
                    End If
                Next
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "取消処理中にエラーが発生しました。", ex)
            bRet = False
        End Try

        '後処理
        If AppGlobal.DB.IsOpened Then AppGlobal.DB.CloseConnection(False)

        ' Commands and transactions are disposed after the connection closes; the Nothing checks
        ' skip this when a failure happened before they were created.
        If Not com Is Nothing Then
            Dim i As Integer
            For i = 0 To com.Length - 1
                com(i).Dispose()
                com(i) = Nothing
            Next
            com = Nothing
        End If

        If Not tran Is Nothing Then
            Dim i As Integer
            For i = 0 To tran.Length - 1
                tran(i).Dispose()
                tran(i) = Nothing
            Next
            tran = Nothing
        End If

        If bRet Then
            ShowInformationBox(Me, "投票情報を取消しました。")
        End If

        If Not datEdit Is Nothing Then
            datEdit.Clear()
            datEdit = Nothing
        End If
        '排他制御解除
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        ' VoteFlg is set after every attempt, success or failure, so the next call skips the
        ' not-found block at the existence check.
        VoteFlg = True

        Return bRet
    End Function


    ''' <summary>
    ''' 更新項目の入力値を取得する
    ''' </summary>
    ''' <returns> 
    ''' 正常に取得　：更新情報
    ''' エラー  　　：Nothing 
    ''' </returns>
    ''' <remarks></remarks>
    Private Function updateVoteInfoGetInput() As ArrayList
        Dim edit As New ArrayList

        Dim strRcpTypeID As String = Nothing
        Dim strVoteStatusID As String = Nothing
        Dim strVoteStatusName As String = Nothing
        Dim bRet As Boolean = False


        For i = 0 To DgvElectionList.Rows.Count - 1
            ' Under Option Compare Text, comparing with Nothing is also true for an empty string,
            ' so empty and missing cells both end up as String.Empty before the steps read column
            ' 2.
            If CStr(DgvElectionList.Item(2, i).Value) = Nothing Then
                DgvElectionList.Item(2, i).Value = String.Empty
            End If
        Next

        '受付区分情報
        bRet = updateVoteInfoGetInput_1(strRcpTypeID, strVoteStatusID, edit)

        ' Each step runs only if all earlier ones succeeded. The ByRef reception type, state and
        ' state name set by earlier steps feed the later ones, and edit accumulates their
        ' name/value pairs.
        If bRet Then
            bRet = updateVoteInfoGetInput_2(strRcpTypeID, strVoteStatusID, strVoteStatusName, edit)
        End If

        If bRet Then
            bRet = updateVoteInfoGetInput_3(strRcpTypeID, strVoteStatusID, edit)
        End If

        If bRet Then
            bRet = updateVoteInfoGetInput_4(strRcpTypeID, strVoteStatusID, edit)
        End If

        If bRet Then
            bRet = updateVoteInfoGetInput_5(strRcpTypeID, strVoteStatusID, strVoteStatusName, edit)
        End If

        If bRet Then
            bRet = updateVoteInfoGetInput_6(strRcpTypeID, strVoteStatusID, strVoteStatusName, edit)
        End If

        If bRet Then
            bRet = updateVoteInfoGetInput_7(strRcpTypeID, strVoteStatusID, strVoteStatusName, edit)
        End If

        If bRet Then
            bRet = updateVoteInfoGetInput_8(strRcpTypeID, strVoteStatusID, strVoteStatusName, edit)
        End If

        ' Any failed step discards the pairs already collected, so callers get either the full
        ' list or Nothing.
        If bRet = False Then
            edit.Clear()
            edit = Nothing
        End If

        Return edit
    End Function


    ''' <summary>
    ''' 更新項目の入力値を取得する
    ''' </summary>
    ''' <returns> 
    ''' 正常に取得　：True
    ''' エラー  　　：False 
    ''' </returns>
    ''' <remarks></remarks>
    Private Function updateVoteInfoGetInput_1(ByRef str受付区分 As String, ByRef str投票状態 As String, ByRef datEdit As ArrayList) As Boolean
        Dim strSelectID As String = String.Empty
        Dim error内容 As String = String.Empty

        ' Column 0 holds the label passed to the not-selected message. Column 2 holds the selected
        ' display text, which is converted to String implicitly under Option Strict Off.
        Dim key As String = DgvElectionList.Item(0, 0).Value.ToString
        strSelectID = DgvElectionList.Item(2, 0).Value

        '受付区分
        str受付区分 = String.Empty
        str受付区分 = getStrComboID("受付区分マスタ", "c_key", "c_data", "c_key", strSelectID)
        If str受付区分.Length > 0 Then
            ' The key is zero-padded to two characters, so "1" becomes "01" and matches the
            ' two-digit literals tested below; the vote state key is not padded.
            str受付区分 = str受付区分.PadLeft(2, "0"c)
            datEdit.Add(New String() {"受付区分", GetSqlStringValue(str受付区分)})
        Else
            ' On a missing choice the cell is painted red and selected so the user lands on it;
            ' pairs already added stay in datEdit until the caller clears it.
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未選択, key)
            DgvElectionList.Item(2, 0).Style.BackColor = Color.Red
            DgvElectionList.Item(2, 0).Selected = True
            DgvElectionList.Select()
            Return False
        End If

        '投票状態
        key = DgvElectionList.Item(0, 1).Value.ToString
        str投票状態 = String.Empty
        strSelectID = String.Empty
        strSelectID = DgvElectionList.Item(2, 1).Value
        str投票状態 = getStrComboID("投票状態マスタ", "c_key", "c_data", "c_key", strSelectID)
        If str投票状態.Length > 0 Then
            datEdit.Add(New String() {"投票状態", GetSqlStringValue(str投票状態)})
        Else
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未選択, key)
            DgvElectionList.Item(2, 1).Style.BackColor = Color.Red
            DgvElectionList.Item(2, 1).Selected = True
            DgvElectionList.Select()
            Return False
        End If

        ' Compatibility rules: 01 rejects states 1, 2, 7, 8 and 9; 02 rejects 1, 2, 6, 8 and 9; 11
        ' to 16, 51 and 52 reject 6, 7 and 10; 53 and 54 reject 1, 6, 7, 8 and 10. Any other
        ' reception type accepts every state. For example, 01 with state 7 fails, while 02 with
        ' state 7 passes.
        Dim boolRet As Boolean = True
        If str受付区分.Equals("01") Then
            '受付区分が「01（投票済）」

            If str投票状態.Equals("7") Then
                '「7（交付未済み）」の場合は指定不能
                boolRet = False
            ElseIf (str投票状態.Equals("1")) Or (str投票状態.Equals("2")) Then
                '「1（未開封）」「2（開封済み）」
                boolRet = False
            ElseIf (str投票状態.Equals("8")) Or (str投票状態.Equals("9")) Then
                '「8（当確認）」「9（再交付中）」
                boolRet = False
            End If

        ElseIf str受付区分.Equals("02") Then
            '受付区分が「02（投票未遂）」

            If str投票状態.Equals("6") Then
                '「6（発送済み）」の場合は指定不能
                boolRet = False
            ElseIf (str投票状態.Equals("1")) Or (str投票状態.Equals("2")) Then
                '「1（未開封）」「2（開封済み）」
                boolRet = False
            ElseIf (str投票状態.Equals("8")) Or (str投票状態.Equals("9")) Then
                '「8（当確認）」「9（再交付中）」
                boolRet = False
            End If

        ElseIf (str受付区分.Equals("11")) Or (str受付区分.Equals("12")) Or (str受付区分.Equals("13")) Or (str受付区分.Equals("14")) Or (str受付区分.Equals("15")) Or (str受付区分.Equals("16")) Or _
               (str受付区分.Equals("51")) Or (str受付区分.Equals("52")) Then
            '受付区分が「11（登録拒否）」「12（登録拒否）」「13（登録拒否）」「14（登録拒否）」「15（登録拒否）」「16（登録拒否）」「51（不在者返還）」「52（不在者返還）」
            If (str投票状態.Equals("6")) Or (str投票状態.Equals("7")) Then
                '「6（発送済み）」の場合は指定不能
                boolRet = False
            ElseIf (str投票状態.Equals("10")) Then
                '「10（不在者投票中）」
                boolRet = False
            End If

        ElseIf (str受付区分.Equals("53")) Or (str受付区分.Equals("54")) Then
            '受付区分が「53（移送返還）」「54（移送返還）」
            If (str投票状態.Equals("1")) Or (str投票状態.Equals("6")) Then
                '「１（未開封）」「6（発送済み）」の場合は指定不能
                boolRet = False
            ElseIf (str投票状態.Equals("7")) Or (str投票状態.Equals("8")) Then
                '「7（交付済み）」「8（当確認）」は指定不能
                boolRet = False
            ElseIf (str投票状態.Equals("10")) Then
                '「10（不在者投票中）」
                boolRet = False
            End If

        End If

        ' An invalid pair flags the vote state cell in row 1, not the reception type cell.
        If boolRet = False Then
            ShowInformationBox(Me, "受付区分に対して指定できない投票状態が選択されています。")
            DgvElectionList.Item(2, 1).Style.BackColor = Color.Red
            DgvElectionList.Item(2, 1).Selected = True
            DgvElectionList.Select()
        End If

        Return boolRet
    End Function
End Class
