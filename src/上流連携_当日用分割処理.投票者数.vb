' Copies one day's 投票者数情報 and 投票録情報 rows, limited by an election-ID filter, from the application
' database into same-named tables reached through mdbDatabase.mConnection. Each function runs a
' date-bounded SELECT through AppGlobal.DB, loads the whole target table into the shared
' mdbDataSet via mdbAdapter, appends one copied row per source row, and lets an
' OleDbCommandBuilder produce the INSERTs when Update runs. The mdbAdapter, mdbDataSet,
' mdbDataTable and mdbDataRow fields are shared state, so each function clears its target table
' before returning. Option Compare Text makes the "NULL" string checks below case-insensitive.
Option Compare Text

Imports Mirenia.Common
Imports Mirenia.TextFiles
Imports System.Data.OleDb


Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis


    ''' <summary>
    ''' Returns False when AppGlobal.DB is absent or not created, without showing a message; when
    ''' the source query fails or filling or updating the target fails, it also returns False, after
    ''' reporting through ShowErrorBox.
    ''' </summary>
    Private Function exportVoterCount(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean

        ' select voter counts on date.
        If AppGlobal.DB Is Nothing Then Return False
        If Not AppGlobal.DB.IsCreated Then Return False

        Dim tAdapter As OleDbDataAdapter
        Dim tOleSet As DataSet
        Dim tTable As DataTable = Nothing
        Dim lCommand As OleDbCommand = Nothing
        Dim lCommandBuilder As OleDbCommandBuilder = Nothing
        Dim lRecCount As Integer
        Dim lRowIdx As Integer
        Dim tOleDBConnection As OleDbConnection

        Dim sqlStr As String
        Dim sqlstrSelectTable As String

        Dim tmpValue As String

        Dim tSelectIDList As String
        Dim i As Integer
        Dim tSearchCount As Integer

        '----------------------------------------------------
        ' Get recordset by SELECT statement.
        sqlstrSelectTable = "SELECT * FROM [投票者数情報]"
        sqlStr = sqlstrSelectTable
        ' The half-open range keeps rows stamped at any time on the day. With wExeDate at
        ' midnight, a row at 23:59 passes and one at the next midnight does not; a wExeDate that
        ' carries a time of day shifts both bounds by that time.
        sqlStr &= " WHERE  [投票日] >= " & GetSqlDateTimeValue(wExeDate)
        sqlStr &= " AND    [投票日] <  " & GetSqlDateTimeValue(wExeDate.AddDays(1))
        ' Wrapping the election-ID condition in parentheses keeps any OR it contains from escaping
        ' the AND with the date bounds.
        sqlStr &= " AND    (           " & getSqlStrWhereElecIDList(wExeDate) & " ) "

        '----------------------------------------------------
        sqlStr &= "  ;"

        Try
            ' tTable is only assigned if GetDataTable returns, so the copy loop below runs only
            ' with a filled source table.
            tTable = AppGlobal.DB.GetDataTable(sqlStr)
        Catch oExcept As Exception
            ShowErrorBox(AppGlobal.User, "投票者数情報テーブルの情報取得中にエラーが発生しました。", oExcept, sqlStr)
            If Not tTable Is Nothing Then
                tTable.Dispose()
                tTable = Nothing
            End If
            Return False
        End Try


        Try

            ''----------------------------------------------------
            lCommandBuilder = New OleDbCommandBuilder(mdbAdapter)
            ' The command builder creates the INSERT for Update from this SelectCommand, so the
            ' select must name exactly one target table.
            sqlStr = "SELECT * FROM 投票者数情報;"
            lCommand = New OleDbCommand(sqlStr, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = lCommand

            ' Fill loads every existing row of the target table; those rows stay unchanged, so
            ' Update writes only the rows added in the loop.
            mdbAdapter.Fill(mdbDataSet, "投票者数情報")
            mdbDataTable = mdbDataSet.Tables("投票者数情報")

            ' An empty source table adds no rows, Update then writes nothing, and the function
            ' still returns True.
            For lRowIdx = 0 To tTable.Rows.Count - 1
                mdbDataRow = mdbDataTable.NewRow
                mdbDataRow("種別") = GetInteger(tTable.Rows(lRowIdx)("種別"))
                mdbDataRow("選挙ID") = GetInteger(tTable.Rows(lRowIdx)("選挙ID"))
                mdbDataRow("選挙区コード") = GetString(tTable.Rows(lRowIdx)("選挙区コード"))
                mdbDataRow("投票場所") = GetString(tTable.Rows(lRowIdx)("投票場所"))
                mdbDataRow("投票日") = GetDate(tTable.Rows(lRowIdx)("投票日"))
                mdbDataRow("性別") = GetInteger(tTable.Rows(lRowIdx)("性別"))
                mdbDataRow("投票者数") = GetInteger(tTable.Rows(lRowIdx)("投票者数"))

                ' A Date.MinValue result from GetDate is written as DBNull rather than as that
                ' date.
                If GetDate(tTable.Rows(lRowIdx)("UpdateTime")) <> Date.MinValue Then
                    mdbDataRow("UpdateTime") = GetDate(tTable.Rows(lRowIdx)("UpdateTime"))
                Else
                    mdbDataRow("UpdateTime") = DBNull.Value
                End If

                ' GetString gets "NULL" as its second argument, and that result is written as
                ' DBNull; under Option Compare Text a stored value such as "null" or "Null" is
                ' also written as DBNull.
                If GetString(tTable.Rows(lRowIdx)("UpdateUser"), "NULL") <> "NULL" Then
                    mdbDataRow("UpdateUser") = GetString(tTable.Rows(lRowIdx)("UpdateUser"))
                Else
                    mdbDataRow("UpdateUser") = DBNull.Value
                End If

                mdbDataTable.Rows.Add(mdbDataRow)
            Next

            ' Update sends one builder-generated INSERT for each added row; lRecCount receives the
            ' number of rows affected.
            lRecCount = mdbAdapter.Update(mdbDataSet, "投票者数情報")
            lCommand.Dispose()
            lCommandBuilder.Dispose()
            ' Clearing the shared table drops both the loaded and the added rows, so the next Fill
            ' into mdbDataSet starts empty.
            mdbDataSet.Tables("投票者数情報").Clear()

        Catch ex As Exception

            ' The shared dataset table is cleared here too, so a failed run leaves no pending rows
            ' behind for a later Update.
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If lCommand IsNot Nothing Then lCommand.Dispose()
            If lCommandBuilder IsNot Nothing Then lCommandBuilder.Dispose()
            ' Fill may fail before the table exists in mdbDataSet, hence the Contains check before
            ' clearing.
            If mdbDataSet.Tables.Contains("投票者数情報") Then mdbDataSet.Tables("投票者数情報").Clear()
            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Follows the same flow as exportVoterCount for 投票録情報, with more nullable columns mapped to
    ''' DBNull.
    ''' </summary>
    Private Function exportVoteRec(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean

        If AppGlobal.DB Is Nothing Then Return False
        If Not AppGlobal.DB.IsCreated Then Return False


        Dim tAdapter As OleDbDataAdapter
        Dim tOleSet As DataSet = Nothing
        Dim tTable As DataTable = Nothing
        Dim lCommand As OleDbCommand = Nothing
        Dim lCommandBuilder As OleDbCommandBuilder = Nothing
        Dim lRecCount As Integer
        Dim lRowIdx As Integer
        Dim tOleDBConnection As OleDbConnection

        Dim sqlStr As String
        Dim sqlstrSelectTable As String

        Dim tmpValue As String

        Dim tSelectIDList As String
        Dim i As Integer
        Dim tSearchCount As Integer


        '----------------------------------------------------
        ' Get recordset by SELECT statement.
        sqlstrSelectTable = "SELECT * FROM [投票録情報]"
        sqlStr = sqlstrSelectTable
        sqlStr &= " WHERE  [投票日] >= " & GetSqlDateTimeValue(wExeDate)
        sqlStr &= " AND    [投票日] <  " & GetSqlDateTimeValue(wExeDate.AddDays(1))
        ' Uses the same day range and election filter as exportVoterCount, so both tables are
        ' copied for the same elections.
        sqlStr &= " AND    (           " & getSqlStrWhereElecIDList(wExeDate) & " ) "

        '----------------------------------------------------
        sqlStr &= "  ;"

        Try
            tTable = AppGlobal.DB.GetDataTable(sqlStr)
        Catch oExcept As Exception
            ShowErrorBox(AppGlobal.User, "投票録情報テーブルの情報取得中にエラーが発生しました。", oExcept, sqlStr)
            If Not tTable Is Nothing Then
                tTable.Dispose()
                tTable = Nothing
            End If
            Return False
        End Try


        Try

            ''----------------------------------------------------
            lCommandBuilder = New OleDbCommandBuilder(mdbAdapter)
            sqlStr = "SELECT * FROM 投票録情報;"
            lCommand = New OleDbCommand(sqlStr, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = lCommand

            mdbAdapter.Fill(mdbDataSet, "投票録情報")
            mdbDataTable = mdbDataSet.Tables("投票録情報")

            For lRowIdx = 0 To tTable.Rows.Count - 1
                mdbDataRow = mdbDataTable.NewRow
                mdbDataRow("選挙ID") = GetInteger(tTable.Rows(lRowIdx)("選挙ID"))
                mdbDataRow("投票日") = GetDate(tTable.Rows(lRowIdx)("投票日"))
                mdbDataRow("投票場所") = GetString(tTable.Rows(lRowIdx)("投票場所"))
                ' For 開設場所 and the two 確認者 columns, the "NULL" result from GetString, compared
                ' without case, becomes DBNull.
                If GetString(tTable.Rows(lRowIdx)("開設場所"), "NULL") <> "NULL" Then
                    mdbDataRow("開設場所") = GetString(tTable.Rows(lRowIdx)("開設場所"))
                Else
                    mdbDataRow("開設場所") = DBNull.Value
                End If

                ' 投票開始 and 投票終了 use Date.MinValue from GetDate as the marker for a missing time.
                If GetDate(tTable.Rows(lRowIdx)("投票開始")) <> Date.MinValue Then
                    mdbDataRow("投票開始") = GetDate(tTable.Rows(lRowIdx)("投票開始"))
                Else
                    mdbDataRow("投票開始") = DBNull.Value
                End If

                If GetDate(tTable.Rows(lRowIdx)("投票終了")) <> Date.MinValue Then
                    mdbDataRow("投票終了") = GetDate(tTable.Rows(lRowIdx)("投票終了"))
                Else
                    mdbDataRow("投票終了") = DBNull.Value
                End If

                If GetString(tTable.Rows(lRowIdx)("確認者氏名"), "NULL") <> "NULL" Then
                    mdbDataRow("確認者氏名") = GetString(tTable.Rows(lRowIdx)("確認者氏名"))
                Else
                    mdbDataRow("確認者氏名") = DBNull.Value
                End If

                If GetString(tTable.Rows(lRowIdx)("確認者住所"), "NULL") <> "NULL" Then
                    mdbDataRow("確認者住所") = GetString(tTable.Rows(lRowIdx)("確認者住所"))
                Else
                    mdbDataRow("確認者住所") = DBNull.Value
                End If

                ' Integer.MinValue from GetInteger marks a missing count for each of the four 従事者数
                ' columns, so that number is stored as DBNull instead.
                If GetInteger(tTable.Rows(lRowIdx)("従事者数選管")) <> Integer.MinValue Then
                    mdbDataRow("従事者数選管") = GetInteger(tTable.Rows(lRowIdx)("従事者数選管"))
                Else
                    mdbDataRow("従事者数選管") = DBNull.Value
                End If

                If GetInteger(tTable.Rows(lRowIdx)("従事者数職員")) <> Integer.MinValue Then
                    mdbDataRow("従事者数職員") = GetInteger(tTable.Rows(lRowIdx)("従事者数職員"))
                Else
                    mdbDataRow("従事者数職員") = DBNull.Value
                End If

                If GetInteger(tTable.Rows(lRowIdx)("従事者数他")) <> Integer.MinValue Then
                    mdbDataRow("従事者数他") = GetInteger(tTable.Rows(lRowIdx)("従事者数他"))
                Else
                    mdbDataRow("従事者数他") = DBNull.Value
                End If

                If GetInteger(tTable.Rows(lRowIdx)("従事者数計")) <> Integer.MinValue Then
                    mdbDataRow("従事者数計") = GetInteger(tTable.Rows(lRowIdx)("従事者数計"))
                Else
                    mdbDataRow("従事者数計") = DBNull.Value
                End If

                If GetDate(tTable.Rows(lRowIdx)("UpdateTime")) <> Date.MinValue Then
                    mdbDataRow("UpdateTime") = GetDate(tTable.Rows(lRowIdx)("UpdateTime"))
                Else
                    mdbDataRow("UpdateTime") = DBNull.Value
                End If

                If GetString(tTable.Rows(lRowIdx)("UpdateUser"), "NULL") <> "NULL" Then
                    mdbDataRow("UpdateUser") = GetString(tTable.Rows(lRowIdx)("UpdateUser"))
                Else
                    mdbDataRow("UpdateUser") = DBNull.Value
                End If

                mdbDataTable.Rows.Add(mdbDataRow)
            Next

            ' As with 投票者数情報, only the rows added in the loop are inserted; the rows loaded by
            ' Fill are not written back.
            lRecCount = mdbAdapter.Update(mdbDataSet, "投票録情報")
            lCommand.Dispose()
            lCommandBuilder.Dispose()
            mdbDataSet.Tables("投票録情報").Clear()

        Catch ex As Exception

            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If lCommand IsNot Nothing Then lCommand.Dispose()
            If lCommandBuilder IsNot Nothing Then lCommandBuilder.Dispose()
            ' Clearing only when the table exists covers a failure in Fill before 投票録情報 was
            ' created in mdbDataSet.
            If mdbDataSet.Tables.Contains("投票録情報") Then mdbDataSet.Tables("投票録情報").Clear()
            Return False

        End Try

        ' True means every source row for the day was passed to Update without an exception.
        Return True

    End Function

End Class
