' Copies one day's rows of 投票立会人情報 and 投票録集計情報 from the main database into the same-named tables
' of the mdb file opened through Me.mdbDatabase. Each export method first reads rows from
' AppGlobal.DB for a one-day date window, filtered further by getSqlStrWhereElecIDList. It then
' loads the mdb table into the shared Me.mdbDataSet through Me.mdbAdapter, appends one new row per
' source row, and lets an OleDbCommandBuilder generate the INSERTs that Update sends. Both methods
' reuse the same adapter, data set, mdbDataTable and mdbDataRow, so they must run one after the
' other, not at the same time. Each reports failures through ShowErrorBox and returns False; it
' returns True only after Update succeeds.
Option Compare Text

Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.CompilerServices
Imports Microsoft.Office.Interop

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

#Region "PRIVATE変数宣言 mdb"
    ''' <summary>
    ''' Scratch row reused by both export loops; each iteration points it at a fresh NewRow of
    ''' Me.mdbDataTable before filling it.
    ''' </summary>
    Private mdbDataRow As System.Data.DataRow
#End Region

#Region "クラス内関数 mdb作成"

    ''' <summary>
    ''' Copies the execution day's 投票立会人情報 rows into the mdb table of the same name, turning
    ''' sentinel "empty" values back into DBNull. Returns False if the main database is not
    ''' available, the read fails, or the mdb write fails.
    ''' </summary>
    Private Function exportVoteRefer(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean

        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated() = False Then Return False

        Dim wResultTable As DataTable = Nothing
        Dim wSQL As String = ""

        wSQL = "SELECT * FROM [投票立会人情報]"
        ' Half-open window [wExeDate, wExeDate + 1 day): if wExeDate is midnight of a day, rows
        ' from that midnight are included and rows at the next midnight are not.
        wSQL &= " WHERE  [投票日] >= " & GetSqlDateTimeValue(wExeDate)
        wSQL &= " AND    [投票日] <  " & GetSqlDateTimeValue(wExeDate.AddDays(1))

        '----[投票所IDと投票日の組合せ] val
        wSQL &= " AND    (           " & getSqlStrWhereElecIDList(wExeDate) & " ) "

        wSQL &= "  ;"

        Try
            ' On failure the dialog is given the SQL text as well, so the exact query can be seen.
            wResultTable = AppGlobal.DB.GetDataTable(wSQL)

        Catch ex As Exception

            Me.ShowErrorBox(AppGlobal.User, "投票立会人情報テーブルの情報取得中にエラーが発生しました。", ex, wSQL)

            '戻り値生成処理
            If wResultTable IsNot Nothing Then
                wResultTable.Dispose()
                wResultTable = Nothing
            End If

            Return False
        End Try

        Dim mdbCommandBuilder As System.Data.OleDb.OleDbCommandBuilder = Nothing
        Dim mdbCommand As System.Data.OleDb.OleDbCommand = Nothing

        Try

            ' The builder attaches to the adapter and derives the INSERT command from the
            ' SelectCommand set below, so SelectCommand must select the whole target table.
            mdbCommandBuilder = New System.Data.OleDb.OleDbCommandBuilder(Me.mdbAdapter)
            Dim strSQL As String = "SELECT * FROM 投票立会人情報;"
            mdbCommand = New System.Data.OleDb.OleDbCommand(strSQL, Me.mdbDatabase.mConnection)

            Me.mdbAdapter.SelectCommand = mdbCommand
            ' Fill loads the existing mdb rows and gives the table its schema. Those rows are
            ' Unchanged, so Update sends only the rows added below.
            Me.mdbAdapter.Fill(Me.mdbDataSet, "投票立会人情報")

            Me.mdbDataTable = Me.mdbDataSet.Tables("投票立会人情報")


            For b As Integer = 0 To wResultTable.Rows.Count - 1

                Me.mdbDataRow = Me.mdbDataTable.NewRow()
                Me.mdbDataRow("選挙ID") = GetInteger(wResultTable.Rows(b)("選挙ID"))
                Me.mdbDataRow("投票日") = GetDate(wResultTable.Rows(b)("投票日"))
                Me.mdbDataRow("投票場所") = GetString(wResultTable.Rows(b)("投票場所"))
                Me.mdbDataRow("選任種別") = GetInteger(wResultTable.Rows(b)("選任種別"))
                Me.mdbDataRow("立会人ID") = GetInteger(wResultTable.Rows(b)("立会人ID"))
                ' GetString is given "NULL" as a default, and a result equal to "NULL" is written
                ' as DBNull. Under Option Compare Text this comparison ignores case, so "null" or
                ' "Null" is stored as DBNull too.
                If GetString(wResultTable.Rows(b)("立会人名"), "NULL") <> "NULL" Then
                    Me.mdbDataRow("立会人名") = GetString(wResultTable.Rows(b)("立会人名"))
                Else
                    Me.mdbDataRow("立会人名") = System.DBNull.Value
                End If
                If GetString(wResultTable.Rows(b)("党派名"), "NULL") <> "NULL" Then
                    Me.mdbDataRow("党派名") = GetString(wResultTable.Rows(b)("党派名"))
                Else
                    Me.mdbDataRow("党派名") = System.DBNull.Value
                End If
                ' Comparing a Date with Nothing compares it with the default Date value, so a
                ' default date from GetDate is stored as DBNull and never as that default date.
                If GetDate(wResultTable.Rows(b)("選任年月日")) <> Nothing Then
                    Me.mdbDataRow("選任年月日") = GetDate(wResultTable.Rows(b)("選任年月日"))
                Else
                    Me.mdbDataRow("選任年月日") = System.DBNull.Value
                End If
                If GetDate(wResultTable.Rows(b)("立会開始")) <> Nothing Then
                    Me.mdbDataRow("立会開始") = GetDate(wResultTable.Rows(b)("立会開始"))
                Else
                    Me.mdbDataRow("立会開始") = System.DBNull.Value
                End If
                If GetDate(wResultTable.Rows(b)("立会終了")) <> Nothing Then
                    Me.mdbDataRow("立会終了") = GetDate(wResultTable.Rows(b)("立会終了"))
                Else
                    Me.mdbDataRow("立会終了") = System.DBNull.Value
                End If
                If GetDate(wResultTable.Rows(b)("参会時刻")) <> Nothing Then
                    Me.mdbDataRow("参会時刻") = GetDate(wResultTable.Rows(b)("参会時刻"))
                Else
                    Me.mdbDataRow("参会時刻") = System.DBNull.Value
                End If
                If GetDate(wResultTable.Rows(b)("辞職時刻")) <> Nothing Then
                    Me.mdbDataRow("辞職時刻") = GetDate(wResultTable.Rows(b)("辞職時刻"))
                Else
                    Me.mdbDataRow("辞職時刻") = System.DBNull.Value
                End If
                If GetString(wResultTable.Rows(b)("辞職事由"), "NULL") <> "NULL" Then
                    Me.mdbDataRow("辞職事由") = GetString(wResultTable.Rows(b)("辞職事由"))
                Else
                    Me.mdbDataRow("辞職事由") = System.DBNull.Value
                End If
                If GetDate(wResultTable.Rows(b)("UpdateTime")) <> Nothing Then
                    Me.mdbDataRow("UpdateTime") = GetDate(wResultTable.Rows(b)("UpdateTime"))
                Else
                    Me.mdbDataRow("UpdateTime") = System.DBNull.Value
                End If
                If GetString(wResultTable.Rows(b)("UpdateUser"), "NULL") <> "NULL" Then
                    Me.mdbDataRow("UpdateUser") = GetString(wResultTable.Rows(b)("UpdateUser"))
                Else
                    Me.mdbDataRow("UpdateUser") = System.DBNull.Value
                End If

                ' The row is only in Added state here; nothing reaches the mdb file until Update
                ' runs.
                Me.mdbDataTable.Rows.Add(mdbDataRow)
            Next

            ' Issues one INSERT per Added row through the command-builder commands.
            Dim mdbCount As Integer = Me.mdbAdapter.Update(Me.mdbDataSet, "投票立会人情報")
            mdbCommand.Dispose()
            mdbCommandBuilder.Dispose()
            ' Clearing empties the shared data set, so the next Fill for this table does not stack
            ' on stale rows.
            Me.mdbDataSet.Tables("投票立会人情報").Clear()

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If mdbCommand IsNot Nothing Then mdbCommand.Dispose()
            If mdbCommandBuilder IsNot Nothing Then mdbCommandBuilder.Dispose()
            ' Clearing on failure drops rows that were added but not saved, so a later Update on
            ' this table cannot write them by accident.
            If Me.mdbDataSet IsNot Nothing AndAlso Me.mdbDataSet.Tables("投票立会人情報") IsNot Nothing Then
                Me.mdbDataSet.Tables("投票立会人情報").Clear()
            End If
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Same flow as exportVoteRefer, but for 投票録集計情報. Here the counts 集計数男 and 集計数女 use
    ''' Integer.MinValue as their "empty" marker.
    ''' </summary>
    Private Function exportVoteSum(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean

        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated() = False Then Return False

        Dim wResultTable As DataTable = Nothing
        Dim wSQL As String = ""

        ' The date window and the election filter are built exactly as in exportVoteRefer, so both
        ' tables are exported for the same set of rows.
        wSQL = "SELECT * FROM [投票録集計情報]"
        wSQL &= " WHERE  [投票日] >= " & GetSqlDateTimeValue(wExeDate)
        wSQL &= " AND    [投票日] <  " & GetSqlDateTimeValue(wExeDate.AddDays(1))

        '----[投票所IDと投票日の組合せ] val
        wSQL &= " AND    (           " & getSqlStrWhereElecIDList(wExeDate) & " ) "

        wSQL &= "  ;"

        Try
            wResultTable = AppGlobal.DB.GetDataTable(wSQL)

        Catch ex As Exception

            Me.ShowErrorBox(AppGlobal.User, "投票録集計情報テーブルの情報取得中にエラーが発生しました。", ex, wSQL)

            '戻り値生成処理
            If wResultTable IsNot Nothing Then
                wResultTable.Dispose()
                wResultTable = Nothing
            End If

            Return False
        End Try

        Dim mdbCommandBuilder As System.Data.OleDb.OleDbCommandBuilder = Nothing
        Dim mdbCommand As System.Data.OleDb.OleDbCommand = Nothing

        Try

            mdbCommandBuilder = New System.Data.OleDb.OleDbCommandBuilder(Me.mdbAdapter)
            Dim strSQL As String = "SELECT * FROM 投票録集計情報;"
            mdbCommand = New System.Data.OleDb.OleDbCommand(strSQL, Me.mdbDatabase.mConnection)

            Me.mdbAdapter.SelectCommand = mdbCommand
            ' The table name given to Fill matches the one passed to Update and Clear below.
            ' Changing one without the others would write or clear a different DataTable.
            Me.mdbAdapter.Fill(Me.mdbDataSet, "投票録集計情報")

            Me.mdbDataTable = Me.mdbDataSet.Tables("投票録集計情報")


            For b As Integer = 0 To wResultTable.Rows.Count - 1

                Me.mdbDataRow = Me.mdbDataTable.NewRow()
                Me.mdbDataRow("選挙ID") = GetInteger(wResultTable.Rows(b)("選挙ID"))
                Me.mdbDataRow("投票日") = GetDate(wResultTable.Rows(b)("投票日"))
                Me.mdbDataRow("投票場所") = GetString(wResultTable.Rows(b)("投票場所"))
                Me.mdbDataRow("項目ID") = GetInteger(wResultTable.Rows(b)("項目ID"))
                ' A GetInteger result of Integer.MinValue is written as DBNull, so a real count of
                ' 0 is kept as 0 and not nulled.
                If GetInteger(wResultTable.Rows(b)("集計数男")) <> Integer.MinValue Then
                    Me.mdbDataRow("集計数男") = GetInteger(wResultTable.Rows(b)("集計数男"))
                Else
                    Me.mdbDataRow("集計数男") = System.DBNull.Value
                End If
                If GetInteger(wResultTable.Rows(b)("集計数女")) <> Integer.MinValue Then
                    Me.mdbDataRow("集計数女") = GetInteger(wResultTable.Rows(b)("集計数女"))
                Else
                    Me.mdbDataRow("集計数女") = System.DBNull.Value
                End If
                ' As in exportVoteRefer, a default Date means no timestamp and becomes DBNull.
                If GetDate(wResultTable.Rows(b)("UpdateTime")) <> Nothing Then
                    Me.mdbDataRow("UpdateTime") = GetDate(wResultTable.Rows(b)("UpdateTime"))
                Else
                    Me.mdbDataRow("UpdateTime") = System.DBNull.Value
                End If
                If GetString(wResultTable.Rows(b)("UpdateUser"), "NULL") <> "NULL" Then
                    Me.mdbDataRow("UpdateUser") = GetString(wResultTable.Rows(b)("UpdateUser"))
                Else
                    Me.mdbDataRow("UpdateUser") = System.DBNull.Value
                End If

                Me.mdbDataTable.Rows.Add(mdbDataRow)
            Next

            ' Rows read from the mdb are not re-sent; only the appended summary rows are inserted.
            Dim mdbCount As Integer = Me.mdbAdapter.Update(Me.mdbDataSet, "投票録集計情報")
            mdbCommand.Dispose()
            mdbCommandBuilder.Dispose()
            Me.mdbDataSet.Tables("投票録集計情報").Clear()

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If mdbCommand IsNot Nothing Then mdbCommand.Dispose()
            If mdbCommandBuilder IsNot Nothing Then mdbCommandBuilder.Dispose()
            ' The Tables lookup is null-checked because an error raised before Fill can leave the
            ' table absent from the data set.
            If Me.mdbDataSet IsNot Nothing AndAlso Me.mdbDataSet.Tables("投票録集計情報") IsNot Nothing Then
                Me.mdbDataSet.Tables("投票録集計情報").Clear()
            End If
            Return False
        End Try

        Return True
    End Function
#End Region

End Class
