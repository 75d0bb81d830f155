' Copies one execution day's rows of two tables, elector changes and returned admission tickets,
' from the application database into a second database reached through an OLE DB adapter. Each
' export reads the day's source rows, fills the shared dataset from the destination table, appends
' one converted row per source row, and lets the adapter's command builder write the added rows
' back. The methods share the class fields for the adapter, dataset, current table, current row
' and destination connection, so their calls must not overlap. Each clears its dataset table when
' it finishes, so the next call starts from an empty table.
Option Compare Text

Imports System.Data.OleDb

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

    ''' <summary>
    ''' Returns False after showing an error box if the source query or the destination write fails,
    ''' and also returns False, without a message, when the application database is missing or not
    ''' created.
    ''' </summary>
    Private Function exportElectorChange(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False

        Dim wSelectSQL As String
        Dim wOleCmd As OleDbCommand = Nothing
        Dim wBuilder As OleDbCommandBuilder = Nothing
        Dim wCNT As Integer
        Dim I As Integer

        Dim wDatabaseExportDataTable As DataTable = Nothing
        Dim wSQL As String

        wSQL = "SELECT * FROM [選挙人異動情報]"
        ' The half-open range takes the 24 hours starting at wExeDate; a midnight value covers
        ' exactly that calendar day, and a row stamped at the next midnight falls into the next
        ' day's export.
        wSQL &= " WHERE  [執行日] >= " & GetSqlDateTimeValue(wExeDate)
        wSQL &= " AND    [執行日] <  " & GetSqlDateTimeValue(wExeDate.AddDays(1))
        wSQL &= "  ;"

        Try
            wDatabaseExportDataTable = AppGlobal.DB.GetDataTable(wSQL)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "選挙人異動情報テーブルの情報取得中にエラーが発生しました。", ex, wSQL)
            If wDatabaseExportDataTable Is Nothing = False Then
                wDatabaseExportDataTable.Dispose()
                wDatabaseExportDataTable = Nothing
            End If
            Return False
        End Try

        Try
            ' The builder attaches to the adapter and derives its INSERT from the SelectCommand
            ' set below, so it must exist before Update is called.
            wBuilder = New OleDbCommandBuilder(mdbAdapter)
            wSelectSQL = "SELECT * FROM 選挙人異動情報;"
            wOleCmd = New OleDbCommand(wSelectSQL, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = wOleCmd

            ' データ アダプターを使用して、DataSet に結果を入力します。
            mdbAdapter.Fill(mdbDataSet, "選挙人異動情報")
            '最初にアタッチされたデータ テーブルを取得します。
            mdbDataTable = mdbDataSet.Tables("選挙人異動情報")

            For I = 0 To wDatabaseExportDataTable.Rows.Count - 1
                '行オブジェクトを作成します。
                mdbDataRow = mdbDataTable.NewRow()
                '値を入力します。 
                mdbDataRow("個人番号") = GetLong(wDatabaseExportDataTable.Rows(I)("個人番号"))
                ' An empty source table skips the loop, and Update then writes nothing.
                mdbDataRow("名簿区分") = GetString(wDatabaseExportDataTable.Rows(I)("名簿区分"))
                mdbDataRow("執行日") = GetDate(wDatabaseExportDataTable.Rows(I)("執行日"))
                mdbDataRow("異動事由種別") = GetInteger(wDatabaseExportDataTable.Rows(I)("異動事由種別"))
                mdbDataRow("異動事由コード") = GetInteger(wDatabaseExportDataTable.Rows(I)("異動事由コード"))
                ' Integer.MinValue is the marker this code compares against for a missing value,
                ' so a missing date number is stored as a database null rather than as that
                ' extreme integer.
                If GetInteger(wDatabaseExportDataTable.Rows(I)("異動届出日")) <> Integer.MinValue Then mdbDataRow("異動届出日") = GetInteger(wDatabaseExportDataTable.Rows(I)("異動届出日")) Else mdbDataRow("異動届出日") = DBNull.Value
                If GetInteger(wDatabaseExportDataTable.Rows(I)("異動日")) <> Integer.MinValue Then mdbDataRow("異動日") = GetInteger(wDatabaseExportDataTable.Rows(I)("異動日")) Else mdbDataRow("異動日") = DBNull.Value
                If GetDate(wDatabaseExportDataTable.Rows(I)("異動処理日")) <> Date.MinValue Then mdbDataRow("異動処理日") = GetDate(wDatabaseExportDataTable.Rows(I)("異動処理日")) Else mdbDataRow("異動処理日") = DBNull.Value
                mdbDataRow("異動修正区分") = GetInteger(wDatabaseExportDataTable.Rows(I)("異動修正区分"))
                If GetDate(wDatabaseExportDataTable.Rows(I)("UpdateTime")) <> Date.MinValue Then mdbDataRow("UpdateTime") = GetDate(wDatabaseExportDataTable.Rows(I)("UpdateTime")) Else mdbDataRow("UpdateTime") = DBNull.Value
                ' The fallback "NULL" marks a missing user; because of Option Compare Text, a
                ' stored text of "null" in any letter case also becomes a database null.
                If GetString(wDatabaseExportDataTable.Rows(I)("UpdateUser"), "NULL") <> "NULL" Then mdbDataRow("UpdateUser") = GetString(wDatabaseExportDataTable.Rows(I)("UpdateUser")) Else mdbDataRow("UpdateUser") = DBNull.Value
                mdbDataTable.Rows.Add(mdbDataRow)
            Next

            ' Inserts each Added row through the builder's generated command and returns the
            ' number of rows written.
            wCNT = mdbAdapter.Update(mdbDataSet, "選挙人異動情報")
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        Finally
            If wOleCmd IsNot Nothing Then wOleCmd.Dispose()
            If wBuilder IsNot Nothing Then wBuilder.Dispose()
            ' Runs on success and on failure, so rows from this call do not stay in the shared
            ' dataset and merge with the next Fill.
            If mdbDataSet.Tables.Contains("選挙人異動情報") Then mdbDataSet.Tables("選挙人異動情報").Clear()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Follows the same three steps as the elector change export for the returned ticket table,
    ''' with the same failure results and the same shared dataset fields.
    ''' </summary>
    Private Function exportTicketReturn(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False

        Dim wSelectSQL As String
        Dim wOleCmd As OleDbCommand = Nothing
        Dim wBuilder As OleDbCommandBuilder = Nothing
        Dim wCNT As Integer
        Dim I As Integer

        Dim wDatabaseExportDataTable As DataTable = Nothing
        Dim wSQL As String

        wSQL = "SELECT * FROM [入場券返送情報]"
        wSQL &= " WHERE  [執行日] >= " & GetSqlDateTimeValue(wExeDate)
        ' Uses the same 24-hour half-open window on the execution date as the elector change
        ' query.
        wSQL &= " AND    [執行日] <  " & GetSqlDateTimeValue(wExeDate.AddDays(1))
        wSQL &= "  ;"

        Try
            wDatabaseExportDataTable = AppGlobal.DB.GetDataTable(wSQL)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "入場券返送情報テーブルの情報取得中にエラーが発生しました。", ex, wSQL)
            If wDatabaseExportDataTable Is Nothing = False Then
                wDatabaseExportDataTable.Dispose()
                wDatabaseExportDataTable = Nothing
            End If
            Return False
        End Try

        Try
            wBuilder = New OleDbCommandBuilder(mdbAdapter)
            wSelectSQL = "SELECT * FROM 入場券返送情報;"
            wOleCmd = New OleDbCommand(wSelectSQL, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = wOleCmd

            ' データ アダプターを使用して、DataSet に結果を入力します。
            mdbAdapter.Fill(mdbDataSet, "入場券返送情報")
            '最初にアタッチされたデータ テーブルを取得します。
            mdbDataTable = mdbDataSet.Tables("入場券返送情報")

            For I = 0 To wDatabaseExportDataTable.Rows.Count - 1
                '行オブジェクトを作成します。
                mdbDataRow = mdbDataTable.NewRow()
                '値を入力します。 
                mdbDataRow("個人番号") = GetLong(wDatabaseExportDataTable.Rows(I)("個人番号"))
                mdbDataRow("名簿区分") = GetString(wDatabaseExportDataTable.Rows(I)("名簿区分"))
                mdbDataRow("執行日") = GetDate(wDatabaseExportDataTable.Rows(I)("執行日"))
                mdbDataRow("入場券返送理由") = GetString(wDatabaseExportDataTable.Rows(I)("入場券返送理由"))
                ' Date.MinValue is the marker this code treats as no date, so an unset return,
                ' inquiry or reissue date is written as a database null.
                If GetDate(wDatabaseExportDataTable.Rows(I)("入場券返送日")) <> Date.MinValue Then mdbDataRow("入場券返送日") = GetDate(wDatabaseExportDataTable.Rows(I)("入場券返送日")) Else mdbDataRow("入場券返送日") = DBNull.Value
                If GetDate(wDatabaseExportDataTable.Rows(I)("問い合わせ日")) <> Date.MinValue Then mdbDataRow("問い合わせ日") = GetDate(wDatabaseExportDataTable.Rows(I)("問い合わせ日")) Else mdbDataRow("問い合わせ日") = DBNull.Value
                ' A missing reissue reason is written as a null, and so is a stored text of "null"
                ' in any case.
                If GetString(wDatabaseExportDataTable.Rows(I)("入場券再発行理由"), "NULL") <> "NULL" Then mdbDataRow("入場券再発行理由") = GetString(wDatabaseExportDataTable.Rows(I)("入場券再発行理由")) Else mdbDataRow("入場券再発行理由") = DBNull.Value
                If GetDate(wDatabaseExportDataTable.Rows(I)("入場券再発行日")) <> Date.MinValue Then mdbDataRow("入場券再発行日") = GetDate(wDatabaseExportDataTable.Rows(I)("入場券再発行日")) Else mdbDataRow("入場券再発行日") = DBNull.Value
                If GetDate(wDatabaseExportDataTable.Rows(I)("UpdateTime")) <> Date.MinValue Then mdbDataRow("UpdateTime") = GetDate(wDatabaseExportDataTable.Rows(I)("UpdateTime")) Else mdbDataRow("UpdateTime") = DBNull.Value
                If GetString(wDatabaseExportDataTable.Rows(I)("UpdateUser"), "NULL") <> "NULL" Then mdbDataRow("UpdateUser") = GetString(wDatabaseExportDataTable.Rows(I)("UpdateUser")) Else mdbDataRow("UpdateUser") = DBNull.Value
                mdbDataTable.Rows.Add(mdbDataRow)
            Next

            ' As in the elector export, only the rows added in the loop are inserted into the
            ' destination table.
            wCNT = mdbAdapter.Update(mdbDataSet, "入場券返送情報")
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        Finally
            If wOleCmd IsNot Nothing Then wOleCmd.Dispose()
            If wBuilder IsNot Nothing Then wBuilder.Dispose()
            ' Empties the table whether the insert succeeded or failed, leaving the shared dataset
            ' empty for the next export.
            If mdbDataSet.Tables.Contains("入場券返送情報") Then mdbDataSet.Tables("入場券返送情報").Clear()
        End Try

        Return True
    End Function

End Class
