' Saves edited vote fields for one person and election as either a new history row or an in-place
' update of the current row in the vote table, then reflects the saved values in the election
' grid. updateVoteInfo first reads the latest row for the key to choose INSERT or UPDATE, builds
' one SQL string from the field list returned by updateVoteInfoGetInput, runs it on every command
' and transaction pair from AppGlobal.DB, and commits all pairs only if each affected exactly one
' row. The key comes from datVote when VoteFlg is set, otherwise from the NoVote fields.
Option Compare Text

Partial Public Class 情報修正_投票情報修正
    Inherits 情報修正_Basis

    ''' <summary>
    ''' Returns True only when the statement affected exactly one row in every transaction and all
    ''' commits succeeded; each failure path shows its own message and returns False.
    ''' </summary>
    Private Function updateVoteInfo(ByRef datVote As DataRow) As Boolean

        If datVote Is Nothing Then
            Me.ShowInformationBox(Me, "更新を行う投票情報が指定されていません。")
            Return False
        End If


        'Inquiryクラスから更新するフィールドを取得
        Dim aryList As ArrayList = updateVoteInfoGetInput()
        ' A Nothing list ends the call before the confirmation prompt.
        If aryList Is Nothing Then Return False

        'ユーザーに確認メッセージを表示
        If Me.ShowQuestionBox(Me, "投票情報を更新します。↓更新して宜しいですか？", True) = False Then
            Return False
        End If

        'フィールド(配列)
        Dim fld() As String

        'SWで使用する値
        Dim SSstr As String     '執行日
        Dim IDstr As String     '選挙ID
        Dim Pstr As String      '処理ID
        'クエリ文字列
        Dim sql As String = String.Empty

        ' The form stays disabled with a wait cursor until the end of the method; an exception
        ' that escapes between here and the restore at the end would leave it disabled.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        Dim ret As Boolean = True

        '投票情報がある場合
        If VoteFlg = True Then
            ' The two branches format 執行日 differently: the datVote path uses the day form and the
            ' NoVote path uses the date-time form.
            SSstr = GetSqlDayValue(GetDate(datVote("執行日")))  '執行日
            IDstr = GetInteger(datVote("選挙ID")).ToString      '選挙ID
            Pstr = GetInteger(datVote("処理ID")).ToString       '処理ID
        Else
            SSstr = GetSqlDateTimeValue(NoVote執行日)      '執行日
            IDstr = NoVote選挙ID.ToString()                '選挙ID
            Pstr = NoVote処理ID.ToString()                 '処理ID

        End If

        '投票情報取得テーブル
        Dim datTable As DataTable = Nothing
        'レコードロックフラグ
        Dim RecLock As Boolean = False


        '個人番号追加、処理IDは既存の物以上のもの　2013/10/19
        sql = "SELECT * FROM [投票情報] WHERE "
        ' 個人番号 and 名簿区分 always come from datVote, even when the other key parts come from the
        ' NoVote fields.
        sql += "[個人番号] = " & GetLong(datVote("個人番号")).ToString
        sql += " and [名簿区分] = " & GetSqlStringValue(GetString(datVote("名簿区分")))
        sql += " and [執行日] = " & SSstr
        sql += " and [選挙ID] = " & IDstr
        ' The ">=" takes in every later history row for the key, so the newest one decides below
        ' whether to update or insert.
        sql += " and [処理ID] >= " & Pstr

        '投票情報を取得する
        Try
            datTable = AppGlobal.DB.GetDataTable(sql)

            ' With no rows, RecLock stays False and Pstr keeps the incoming 処理ID, so a first row
            ' is inserted under that ID.
            If datTable.Rows.Count > 0 Then
                '処理IDを降順にソート
                datTable.DefaultView.Sort = "[処理ID] DESC"

                'ソート後１行目を取得
                Dim dr As DataRow = datTable.DefaultView(0).Row
                ' A newest row that is not cancelled is updated in place. If it is cancelled, a
                ' new row is inserted one ID higher; for example, when the newest 処理ID is 3 and
                ' cancelled, the insert uses 4.
                If dr.IsNull("取消日時") Then
                    'レコードロックあり
                    RecLock = True

                    '処理Id取得
                    Pstr = dr.Field(Of Integer)("処理ID").ToString
                Else
                    'レコードロックなし
                    RecLock = False

                    '処理Id取得
                    Pstr = (dr.Field(Of Integer)("処理ID") + 1).ToString
                End If
            End If

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "投票情報の取得中にエラーが発生しました。", ex, sql)
            ' ret False here makes the SQL built below go unexecuted, because execution is gated
            ' on ret.
            ret = False

        Finally
            If datTable IsNot Nothing Then
                datTable.Dispose()
                datTable = Nothing
            End If
        End Try


        '登録のSQL挿入文を作る
        '投票情報がなければ
        If RecLock = False Then
            Try
                sql = "INSERT INTO [投票情報]([個人番号],[名簿区分],[執行日],[選挙ID],[処理ID],[取消日時],"
                sql += "[受付区分],[投票状態],[投票事由],[名簿対照処理日時],[名簿対照処理端末],"
                sql += "[投票日],[投票方法],[投票結果],[投票場所],[投票処理日時],[投票処理端末],[不在請求日],"
                sql += "[不在請求方法],[不在請求者区分],[不在交付日],[不在交付方法],[不在交付場所],[不在交付処理日時],"
                sql += "[不在交付処理端末],[不在受理日],[不在受理方法],[不在受理結果],[不在受理場所],"
                sql += "[不在受理処理日時],[不在受理処理端末],[不在証明書発行],[投票立会人１],[投票立会人２],[代理事由],"
                sql += "[代理補助者氏名１],[代理補助者氏名２],[返票事由],[返票受付日],[返票受付場所],[返票受付処理日時],"
                sql += "[返票受付処理端末],[拒否理由],[不在施設番号],[不在交付一括処理ID],[不在受理一括処理ID],[不在返票一括処理ID],"
                sql += "[カウンタ],[滞在地転送先郵便番号],[滞在地転送先住所１],[滞在地転送先住所２],"
                sql += "[UpdateUser]"

                ' Values follow aryList order with no names, so updateVoteInfoGetInput must return
                ' exactly one entry per listed column between 受付区分 and 滞在地転送先住所２, in that order.
                sql += ")VALUES("
                sql += GetLong(datVote("個人番号")).ToString & ","
                sql += GetSqlStringValue(GetString(datVote("名簿区分"))) & ","
                sql += SSstr & "," & IDstr & "," & Pstr & ","
                sql += "NULL"
                For index As Integer = 0 To aryList.Count - 1
                    fld = DirectCast(aryList(index), String())
                    ' Each entry is a two-element array of column name and value; the converted
                    ' value is concatenated as an SQL literal as it stands.
                    fld(1) = C投票情報管理.GetUnicodeValue(fld(0), fld(1))
                    sql += "," & fld(1)
                Next

                'Update情報追加2010/06/23
                sql += "," & GetSqlStringValue(AppGlobal.User.UserID)

                sql += ")"

            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "情報の更新準備中にエラーが発生しました。", ex)
                ret = False
            End Try

        Else
            Try
                sql = "UPDATE [投票情報] SET"

                'Update情報追加　2010/06/23

                For index As Integer = 0 To aryList.Count - 1
                    fld = DirectCast(aryList(index), String())
                    fld(1) = C投票情報管理.GetUnicodeValue(fld(0), fld(1))

                    If index = 0 Then
                        ' The first field gets no leading comma, so SET is followed by a
                        ' comma-separated list; an empty aryList would leave "SET,[UpdateTime]".
                        sql &= " [" & fld(0) & "]=" & fld(1)
                    Else
                        sql &= ",[" & fld(0) & "]=" & fld(1)
                    End If
                Next

                '更新日時　追加　20100623
                '現在時刻の取得を変更
                sql += ",[UpdateTime]=" & AppGlobal.DB.GetServerNowSql

                'UserIDを更新データとして追加
                sql += ",[UpdateUser]=" & GetSqlStringValue(AppGlobal.User.UserID)

                '取得したIDを管掌して更新する
                sql += " WHERE [個人番号]=" & GetLong(datVote("個人番号")).ToString & " AND [名簿区分]=" & GetSqlStringValue(GetString(datVote("名簿区分")))
                '執行日、選挙IDの有り無しでIFを分ける
                If VoteFlg = True Or NoVote選挙ID = Integer.MinValue Then
                    sql += " AND [執行日]=" & GetSqlDayValue(GetDate(datVote("執行日")))       '執行日
                    sql += " AND [選挙ID]=" & GetInteger(datVote("選挙ID")).ToString           '選挙ID
                    sql += " AND [処理ID]=" & GetInteger(datVote("処理ID")).ToString           '処理ID
                Else
                    sql += " and [執行日] = " & GetSqlDateTimeValue(NoVote執行日)
                    sql += " and [選挙ID] = " & NoVote選挙ID
                    sql += " and [処理ID] = " & NoVote処理ID
                End If
                sql += " AND [取消日時] IS NULL"
                ' Matching the UpdateUser loaded earlier and 取消日時 IS NULL means a row cancelled,
                ' or updated by a different user, after the search affects zero rows, and that is
                ' reported as a conflict below.
                sql += " AND [UpdateUser]=" & GetSqlStringValue(GetString(datVote("UpdateUser")))

                sql += ";"

            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "情報の更新準備中にエラーが発生しました。", ex)
                ret = False
            End Try

        End If

        'トランザクション設定
        Dim trans() As System.Data.Common.DbTransaction = Nothing
        Dim cmd() As System.Data.Common.DbCommand = Nothing

        If ret = True Then
            Try

                AppGlobal.DB.OpenConnection(False)

                ' The transaction and command arrays are paired by index; the same SQL runs once
                ' on each pair.
                trans = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
                cmd = AppGlobal.DB.GetDataCommand

                For index As Integer = 0 To trans.Length - 1
                    cmd(index).Transaction = trans(index)
                Next

                '更新したカウントを取る
                Dim result As Integer

                Dim Str As String


                For index As Integer = 0 To trans.Length - 1
                    result = AppGlobal.DB.ExecuteCommandSql(cmd(index), sql)
                    ' Any count other than 1 stops the loop and leaves ret False, so every
                    ' transaction is rolled back below.
                    If result = 1 Then
                        ret = True
                    Else
                        ret = False
                    End If

                    '更新件数が1件でなければエラーメッセージ
                    If ret = False Then
                        Str = "該当する投票情報が変更されている可能性があります。" & _
                            "↓検索をやりなおして状態を確認してください。"
                        ShowErrorBox(AppGlobal.User, Str, Nothing, cmd(index))
                        Exit For
                    End If

                Next

            Catch ex As MessageDialogErrorException
                ShowErrorBox(AppGlobal.User, "投票情報の更新中にエラーが発生しました。", ex, sql)
                ret = False

            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", ex, sql)
                ret = False
            End Try


        End If

        Try

            ' Commit or rollback is applied to all transactions together according to the final
            ' ret, including a failure raised by an earlier pair's commit.
            If trans IsNot Nothing Then
                For index As Integer = 0 To trans.Length - 1
                    If ret = True Then
                        trans(index).Commit()
                    Else
                        trans(index).Rollback()

                    End If
                Next
            Else
                ' No transactions means nothing was opened for this statement, so there is nothing
                ' to finish.
                Exit Try
            End If

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", ex)
            ret = False

        End Try

        ' The connection is closed whether the update succeeded or not, before the commands and
        ' transactions are disposed.
        If AppGlobal.DB.IsOpened = True Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If cmd IsNot Nothing Then
            For index As Integer = 0 To cmd.Length - 1
                cmd(index).Dispose()
                cmd(index) = Nothing
            Next
            cmd = Nothing
        End If
        If trans IsNot Nothing Then
            For index As Integer = 0 To trans.Length - 1
                trans(index).Dispose()
                trans(index) = Nothing
            Next
            trans = Nothing
        End If

        '投票情報更新が成功なら
        If ret = True Then
            ShowInformationBox(Me, "投票情報を更新しました。")
            For index As Integer = 0 To aryList.Count - 1
                fld = DirectCast(aryList(index), String())
                ' Grid row index is assumed to match aryList index. Column 2 holds the edited
                ' value and column 1 the stored one; changed cells are highlighted and column 1
                ' takes the new value, so a second save shows no difference.
                If CStr(Me.DgvElectionList(1, index).Value) <> CStr(Me.DgvElectionList(2, index).Value) Then
                    DgvElectionList(2, index).Style.BackColor = Color.Yellow
                    DgvElectionList(1, index).Value = CStr(DgvElectionList(2, index).Value)
                End If
            Next
        End If

        If aryList IsNot Nothing Then
            aryList.Clear()
            aryList = Nothing
        End If

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        ' This is set only after a successful save, so later calls take their keys from datVote
        ' instead of the NoVote fields.
        If ret = True Then VoteFlg = True

        ' When ret is False, the grid, VoteFlg and the database stay as they were before the call.
        Return ret
    End Function

End Class
