' Copies one execution day's vote records from the main database into the 投票情報 table reached
' through this class's adapter and connection. exportVoteInfo first queries AppGlobal.DB for rows
' whose 執行日 falls in the day starting at wExeDate. It then fills mdbDataSet from the target table
' so that new rows get its schema, and copies each source row column by column into a new row. An
' OleDbCommandBuilder turns those rows into INSERTs when Update runs. Empty source values are
' detected through sentinel results of GetDate, GetString and GetInteger and are written as
' DBNull.
Option Compare Text
Option Explicit On

Imports System.Data.OleDb

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis
    ''' <summary> 投票情報テーブル作成</summary>
    ''' <param name="wExeDate">実行日</param>
    ''' <param name="wExeID">実行ID</param>
    ''' <returns>true:成功 false:失敗</returns>
    Private Function exportVoteInfo(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        ' Returns False silently, with no error box, when the main database object is missing or
        ' not yet created. Callers cannot tell this case apart from a failed query.
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False

        Dim wDt As DataTable = Nothing          '処理データテーブル
        Dim wSQL As String = ""                 'SQL文
        Dim wCmdBdr As OleDbCommandBuilder = Nothing
        Dim wSelectCmd As OleDbCommand = Nothing
        Dim wCnt As Integer                     '処理件数
        Dim wStr As String = vbNullString

        '---------------------------------------------------------------------------
        'データ取得SQL文生成
        '---------------------------------------------------------------------------
        wSQL = "SELECT * FROM [投票情報]"
        ' Half-open window: it takes rows from wExeDate itself up to, but not including, the same
        ' time one day later. With wExeDate at midnight this is exactly that calendar day. A time
        ' part on wExeDate moves both bounds by the same amount. GetSqlDateTimeValue produces the
        ' SQL text for each bound.
        wSQL &= " WHERE " & " [執行日] >= " & GetSqlDateTimeValue(wExeDate) &
                " AND    [執行日] <  " & GetSqlDateTimeValue(wExeDate.AddDays(1))
        wSQL &= "  ;"

        '---------------------------------------------------------------------------
        'データ取得
        '---------------------------------------------------------------------------
        Try
            ' Any exception here is reported with the SQL text included and ends the export before
            ' anything is written to the target.
            wDt = AppGlobal.DB.GetDataTable(wSQL)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "投票情報テーブルの情報取得中にエラーが発生しました。", ex, wSQL)
            If wDt IsNot Nothing Then
                wDt.Dispose()
                wDt = Nothing
            End If
            Return False
        End Try

        '---------------------------------------------------------------------------
        '投票情報作成
        '---------------------------------------------------------------------------
        Try
            ' The builder attaches itself to mdbAdapter and derives the INSERT from the
            ' SelectCommand set just below when Update runs. The select must therefore name the
            ' single target table, because a join or computed column would leave the builder
            ' unable to generate commands.
            wCmdBdr = New OleDbCommandBuilder(mdbAdapter)
            wStr = "SELECT * FROM 投票情報;"
            ' The select runs on mdbDatabase.mConnection rather than through AppGlobal.DB. Reading
            ' and writing go through different objects and connections.
            wSelectCmd = New OleDbCommand(wStr, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = wSelectCmd
            ' Fill loads the existing target rows into mdbDataSet mainly for the schema, since
            ' NewRow needs the columns. Those filled rows stay Unchanged, so Update does not write
            ' them back. Only the rows added below become INSERTs.
            mdbAdapter.Fill(mdbDataSet, "投票情報")
            mdbDataTable = mdbDataSet.Tables("投票情報")
            ' When the source result is empty the loop is skipped and Update has nothing to send.
            ' The function still returns True.
            For j As Integer = 0 To wDt.Rows.Count - 1
                mdbDataRow = mdbDataTable.NewRow()
                ' The first five columns are copied without an empty check, so whatever the
                ' helpers return for a null source value is stored as is.
                mdbDataRow("個人番号") = GetLong(wDt.Rows(j)("個人番号"))
                mdbDataRow("名簿区分") = GetString(wDt.Rows(j)("名簿区分"))
                mdbDataRow("執行日") = GetDate(wDt.Rows(j)("執行日"))
                mdbDataRow("選挙ID") = GetInteger(wDt.Rows(j)("選挙ID"))
                mdbDataRow("処理ID") = GetInteger(wDt.Rows(j)("処理ID"))
                ' Date pattern used for every nullable date column: a GetDate result equal to
                ' Nothing (the default Date value) counts as empty. It is stored as DBNull instead
                ' of that default date.
                If GetDate(wDt.Rows(j)("取消日時")) <> Nothing Then
                    mdbDataRow("取消日時") = GetDate(wDt.Rows(j)("取消日時"))
                Else
                    mdbDataRow("取消日時") = DBNull.Value
                End If
                mdbDataRow("受付区分") = GetString(wDt.Rows(j)("受付区分"))
                mdbDataRow("投票状態") = GetString(wDt.Rows(j)("投票状態"))
                ' String pattern used for every nullable text column: GetString is given "NULL" as
                ' its second argument, and a result equal to "NULL" becomes DBNull. Because of
                ' Option Compare Text this comparison ignores case. A stored text of "null" or
                ' "Null" is therefore also written as DBNull.
                If GetString(wDt.Rows(j)("投票事由"), "NULL") <> "NULL" Then
                    mdbDataRow("投票事由") = GetString(wDt.Rows(j)("投票事由"))
                Else
                    mdbDataRow("投票事由") = DBNull.Value
                End If
                If GetDate(wDt.Rows(j)("名簿対照処理日時")) <> Nothing Then
                    mdbDataRow("名簿対照処理日時") = GetDate(wDt.Rows(j)("名簿対照処理日時"))
                Else
                    mdbDataRow("名簿対照処理日時") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("名簿対照処理端末"), "NULL") <> "NULL" Then
                    mdbDataRow("名簿対照処理端末") = GetString(wDt.Rows(j)("名簿対照処理端末"))
                Else
                    mdbDataRow("名簿対照処理端末") = DBNull.Value
                End If
                If GetDate(wDt.Rows(j)("投票日")) <> Nothing Then
                    mdbDataRow("投票日") = GetDate(wDt.Rows(j)("投票日"))
                Else
                    mdbDataRow("投票日") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("投票方法"), "NULL") <> "NULL" Then
                    mdbDataRow("投票方法") = GetString(wDt.Rows(j)("投票方法"))
                Else
                    mdbDataRow("投票方法") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("投票結果"), "NULL") <> "NULL" Then
                    mdbDataRow("投票結果") = GetString(wDt.Rows(j)("投票結果"))
                Else
                    mdbDataRow("投票結果") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("投票場所"), "NULL") <> "NULL" Then
                    mdbDataRow("投票場所") = GetString(wDt.Rows(j)("投票場所"))
                Else
                    mdbDataRow("投票場所") = DBNull.Value
                End If
                If GetDate(wDt.Rows(j)("投票処理日時")) <> Nothing Then
                    mdbDataRow("投票処理日時") = GetDate(wDt.Rows(j)("投票処理日時"))
                Else
                    mdbDataRow("投票処理日時") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("投票処理端末"), "NULL") <> "NULL" Then
                    mdbDataRow("投票処理端末") = GetString(wDt.Rows(j)("投票処理端末"))
                Else
                    mdbDataRow("投票処理端末") = DBNull.Value
                End If
                If GetDate(wDt.Rows(j)("不在請求日")) <> Nothing Then
                    mdbDataRow("不在請求日") = GetDate(wDt.Rows(j)("不在請求日"))
                Else
                    mdbDataRow("不在請求日") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("不在請求方法"), "NULL") <> "NULL" Then
                    mdbDataRow("不在請求方法") = GetString(wDt.Rows(j)("不在請求方法"))
                Else
                    mdbDataRow("不在請求方法") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("不在請求者区分"), "NULL") <> "NULL" Then
                    mdbDataRow("不在請求者区分") = GetString(wDt.Rows(j)("不在請求者区分"))
                Else
                    mdbDataRow("不在請求者区分") = DBNull.Value
                End If
                If GetDate(wDt.Rows(j)("不在交付日")) <> Nothing Then
                    mdbDataRow("不在交付日") = GetDate(wDt.Rows(j)("不在交付日"))
                Else
                    mdbDataRow("不在交付日") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("不在交付方法"), "NULL") <> "NULL" Then
                    mdbDataRow("不在交付方法") = GetString(wDt.Rows(j)("不在交付方法"))
                Else
                    mdbDataRow("不在交付方法") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("不在交付場所"), "NULL") <> "NULL" Then
                    mdbDataRow("不在交付場所") = GetString(wDt.Rows(j)("不在交付場所"))
                Else
                    mdbDataRow("不在交付場所") = DBNull.Value
                End If
                If GetDate(wDt.Rows(j)("不在交付処理日時")) <> Nothing Then
                    mdbDataRow("不在交付処理日時") = GetDate(wDt.Rows(j)("不在交付処理日時"))
                Else
                    mdbDataRow("不在交付処理日時") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("不在交付処理端末"), "NULL") <> "NULL" Then
                    mdbDataRow("不在交付処理端末") = GetString(wDt.Rows(j)("不在交付処理端末"))
                Else
                    mdbDataRow("不在交付処理端末") = DBNull.Value
                End If
                If GetDate(wDt.Rows(j)("不在受理日")) <> Nothing Then
                    mdbDataRow("不在受理日") = GetDate(wDt.Rows(j)("不在受理日"))
                Else
                    mdbDataRow("不在受理日") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("不在受理方法"), "NULL") <> "NULL" Then
                    mdbDataRow("不在受理方法") = GetString(wDt.Rows(j)("不在受理方法"))
                Else
                    mdbDataRow("不在受理方法") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("不在受理結果"), "NULL") <> "NULL" Then
                    mdbDataRow("不在受理結果") = GetString(wDt.Rows(j)("不在受理結果"))
                Else
                    mdbDataRow("不在受理結果") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("不在受理場所"), "NULL") <> "NULL" Then
                    mdbDataRow("不在受理場所") = GetString(wDt.Rows(j)("不在受理場所"))
                Else
                    mdbDataRow("不在受理場所") = DBNull.Value
                End If
                If GetDate(wDt.Rows(j)("不在受理処理日時")) <> Nothing Then
                    mdbDataRow("不在受理処理日時") = GetDate(wDt.Rows(j)("不在受理処理日時"))
                Else
                    mdbDataRow("不在受理処理日時") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("不在受理処理端末"), "NULL") <> "NULL" Then
                    mdbDataRow("不在受理処理端末") = GetString(wDt.Rows(j)("不在受理処理端末"))
                Else
                    mdbDataRow("不在受理処理端末") = DBNull.Value
                End If
                ' Integer pattern used for the nullable numeric columns: Integer.MinValue from
                ' GetInteger marks an empty value and is written as DBNull. A source value that
                ' really is Integer.MinValue is handled the same way.
                If GetInteger(wDt.Rows(j)("不在証明書発行")) <> Integer.MinValue Then
                    mdbDataRow("不在証明書発行") = GetInteger(wDt.Rows(j)("不在証明書発行"))
                Else
                    mdbDataRow("不在証明書発行") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("投票立会人１"), "NULL") <> "NULL" Then
                    mdbDataRow("投票立会人１") = GetString(wDt.Rows(j)("投票立会人１"))
                Else
                    mdbDataRow("投票立会人１") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("投票立会人２"), "NULL") <> "NULL" Then
                    mdbDataRow("投票立会人２") = GetString(wDt.Rows(j)("投票立会人２"))
                Else
                    mdbDataRow("投票立会人２") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("代理事由"), "NULL") <> "NULL" Then
                    mdbDataRow("代理事由") = GetString(wDt.Rows(j)("代理事由"))
                Else
                    mdbDataRow("代理事由") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("代理補助者氏名１"), "NULL") <> "NULL" Then
                    mdbDataRow("代理補助者氏名１") = GetString(wDt.Rows(j)("代理補助者氏名１"))
                Else
                    mdbDataRow("代理補助者氏名１") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("代理補助者氏名２"), "NULL") <> "NULL" Then
                    mdbDataRow("代理補助者氏名２") = GetString(wDt.Rows(j)("代理補助者氏名２"))
                Else
                    mdbDataRow("代理補助者氏名２") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("返票事由"), "NULL") <> "NULL" Then
                    mdbDataRow("返票事由") = GetString(wDt.Rows(j)("返票事由"))
                Else
                    mdbDataRow("返票事由") = DBNull.Value
                End If
                If GetDate(wDt.Rows(j)("返票受付日")) <> Nothing Then
                    mdbDataRow("返票受付日") = GetDate(wDt.Rows(j)("返票受付日"))
                Else
                    mdbDataRow("返票受付日") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("返票受付場所"), "NULL") <> "NULL" Then
                    mdbDataRow("返票受付場所") = GetString(wDt.Rows(j)("返票受付場所"))
                Else
                    mdbDataRow("返票受付場所") = DBNull.Value
                End If
                If GetDate(wDt.Rows(j)("返票受付処理日時")) <> Nothing Then
                    mdbDataRow("返票受付処理日時") = GetDate(wDt.Rows(j)("返票受付処理日時"))
                Else
                    mdbDataRow("返票受付処理日時") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("返票受付処理端末"), "NULL") <> "NULL" Then
                    mdbDataRow("返票受付処理端末") = GetString(wDt.Rows(j)("返票受付処理端末"))
                Else
                    mdbDataRow("返票受付処理端末") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("拒否理由"), "NULL") <> "NULL" Then
                    mdbDataRow("拒否理由") = GetString(wDt.Rows(j)("拒否理由"))
                Else
                    mdbDataRow("拒否理由") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("不在施設番号"), "NULL") <> "NULL" Then
                    mdbDataRow("不在施設番号") = GetString(wDt.Rows(j)("不在施設番号"))
                Else
                    mdbDataRow("不在施設番号") = DBNull.Value
                End If
                ' The three batch IDs below follow the same Integer.MinValue rule, so a missing
                ' batch link stays DBNull in the target rather than becoming a number.
                If GetInteger(wDt.Rows(j)("不在交付一括処理ID")) <> Integer.MinValue Then
                    mdbDataRow("不在交付一括処理ID") = GetInteger(wDt.Rows(j)("不在交付一括処理ID"))
                Else
                    mdbDataRow("不在交付一括処理ID") = DBNull.Value
                End If
                If GetInteger(wDt.Rows(j)("不在受理一括処理ID")) <> Integer.MinValue Then
                    mdbDataRow("不在受理一括処理ID") = GetInteger(wDt.Rows(j)("不在受理一括処理ID"))
                Else
                    mdbDataRow("不在受理一括処理ID") = DBNull.Value
                End If
                If GetInteger(wDt.Rows(j)("不在返票一括処理ID")) <> Integer.MinValue Then
                    mdbDataRow("不在返票一括処理ID") = GetInteger(wDt.Rows(j)("不在返票一括処理ID"))
                Else
                    mdbDataRow("不在返票一括処理ID") = DBNull.Value
                End If
                If GetInteger(wDt.Rows(j)("カウンタ")) <> Integer.MinValue Then
                    mdbDataRow("カウンタ") = GetInteger(wDt.Rows(j)("カウンタ"))
                Else
                    mdbDataRow("カウンタ") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("滞在地転送先郵便番号"), "NULL") <> "NULL" Then
                    mdbDataRow("滞在地転送先郵便番号") = GetString(wDt.Rows(j)("滞在地転送先郵便番号"))
                Else
                    mdbDataRow("滞在地転送先郵便番号") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("滞在地転送先住所１"), "NULL") <> "NULL" Then
                    mdbDataRow("滞在地転送先住所１") = GetString(wDt.Rows(j)("滞在地転送先住所１"))
                Else
                    mdbDataRow("滞在地転送先住所１") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("滞在地転送先住所２"), "NULL") <> "NULL" Then
                    mdbDataRow("滞在地転送先住所２") = GetString(wDt.Rows(j)("滞在地転送先住所２"))
                Else
                    mdbDataRow("滞在地転送先住所２") = DBNull.Value
                End If
                ' UpdateTime and UpdateUser are copied from the source row rather than set for
                ' this run. The target keeps the original update stamps.
                If GetDate(wDt.Rows(j)("UpdateTime")) <> Nothing Then
                    mdbDataRow("UpdateTime") = GetDate(wDt.Rows(j)("UpdateTime"))
                Else
                    mdbDataRow("UpdateTime") = DBNull.Value
                End If
                If GetString(wDt.Rows(j)("UpdateUser"), "NULL") <> "NULL" Then
                    mdbDataRow("UpdateUser") = GetString(wDt.Rows(j)("UpdateUser"))
                Else
                    mdbDataRow("UpdateUser") = DBNull.Value
                End If
                ' Adding the row marks it Added. Nothing reaches the database until Update runs.
                mdbDataTable.Rows.Add(mdbDataRow)
            Next
            ' Update runs the builder's INSERT once for each Added row, and wCnt receives the
            ' number of rows affected. A row the target rejects, for instance one that breaks a
            ' key, throws into the Catch below.
            wCnt = mdbAdapter.Update(mdbDataSet, "投票情報")
            wSelectCmd.Dispose()
            wCmdBdr.Dispose()
            ' Clearing empties the table held in the shared data set. A later Fill then starts
            ' from an empty table instead of adding to or merging with this call's rows.
            mdbDataSet.Tables("投票情報").Clear()
        Catch ex As Exception
            ' Any failure while filling, copying or updating ends up here. The command and the
            ' builder are released and False is returned.
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If wSelectCmd IsNot Nothing Then wSelectCmd.Dispose()
            If wCmdBdr IsNot Nothing Then wCmdBdr.Dispose()
            Return False
        End Try

        ' Reached only after both the read stage and the write stage have completed without an
        ' exception.
        Return True

    End Function

End Class
