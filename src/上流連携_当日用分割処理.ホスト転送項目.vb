' Copies two tables, the host transfer item settings and the external-character conversion master,
' from the application database into the OleDb-side database. Each export method follows the same
' path: read every source row into a DataTable, fill the class-level adapter's dataset with the
' destination table, append one new row per source row, then push those rows back through the
' adapter. Both methods share the class-level adapter, dataset, working table and row fields, and
' each clears its table afterwards. Text compare also makes the "NULL" checks below
' case-insensitive, so a stored "null" is written as DBNull too.
Option Compare Text

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

    Private Function exportHostExportItem(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean

        ' Returns False without touching the destination when no usable source connection exists,
        ' so the caller sees the same failure as a read error.
        If AppGlobal.DB Is Nothing Then Return False
        If Not AppGlobal.DB.IsCreated Then Return False

        Dim wExportDatas As System.Data.DataTable = Nothing

        Dim wSQLstr As String
        Dim wSQL As String
        Dim i As Integer
        Dim mRecordCount As Integer

        wSQL = "SELECT * FROM [ホスト転送項目情報]"

        wSQL += "  ;"
        Try
            ' Reads all columns so that each named column used in the copy loop below is present.
            wExportDatas = AppGlobal.DB.GetDataTable(wSQL)

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, _
                               "ホスト転送項目情報テーブルの情報取得中にエラーが発生しました。", ex, wSQL)
            If wExportDatas IsNot Nothing Then
                wExportDatas.Dispose()
                wExportDatas = Nothing
            End If
            Return False
        End Try

        Dim cb As System.Data.OleDb.OleDbCommandBuilder = Nothing
        Dim cmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            ' The builder attaches to the adapter and generates the insert command that Update
            ' uses for the rows added below; it needs the select command set next to learn the
            ' table's schema.
            cb = New System.Data.OleDb.OleDbCommandBuilder(mdbAdapter)

            wSQLstr = "SELECT * FROM ホスト転送項目情報;"

            cmd = New System.Data.OleDb.OleDbCommand(wSQLstr, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = cmd

            ' Rows loaded here come in unchanged, so Update sends only the rows added in the loop,
            ' not these existing ones.
            mdbAdapter.Fill(mdbDataSet, "ホスト転送項目情報")

            mdbDataTable = mdbDataSet.Tables("ホスト転送項目情報")

            ' An empty source gives zero passes, so Update sends nothing and the method still
            ' returns True.
            For i = 0 To wExportDatas.Rows.Count - 1
                mdbDataRow = mdbDataTable.NewRow

                ' These three key columns are copied as returned, with no sentinel check, unlike
                ' the optional columns that follow.
                mdbDataRow.Item("レイアウト番号") = GetInteger(wExportDatas.Rows(i).Item("レイアウト番号"))
                mdbDataRow.Item("項目ID") = GetInteger(wExportDatas.Rows(i).Item("項目ID"))
                mdbDataRow.Item("変換区分") = GetString(wExportDatas.Rows(i).Item("変換区分"))
                ' GetInteger's Integer.MinValue marks a missing number and is written as DBNull.
                ' For example, a blank 選挙番号 stores NULL rather than -2147483648.
                If GetInteger(wExportDatas.Rows(i).Item("選挙番号")) <> Integer.MinValue Then mdbDataRow.Item("選挙番号") = GetInteger(wExportDatas.Rows(i).Item("選挙番号")) Else mdbDataRow.Item("選挙番号") = System.DBNull.Value
                ' The second argument "NULL" is compared against the result, so a value read as
                ' "NULL" is stored as DBNull rather than as that text.
                If GetString(wExportDatas.Rows(i).Item("フィールド名"), "NULL") <> "NULL" Then mdbDataRow.Item("フィールド名") = GetString(wExportDatas.Rows(i).Item("フィールド名")) Else mdbDataRow.Item("フィールド名") = System.DBNull.Value
                If GetInteger(wExportDatas.Rows(i).Item("桁数")) <> Integer.MinValue Then mdbDataRow.Item("桁数") = GetInteger(wExportDatas.Rows(i).Item("桁数")) Else mdbDataRow.Item("桁数") = System.DBNull.Value
                If GetString(wExportDatas.Rows(i).Item("フラグ"), "NULL") <> "NULL" Then mdbDataRow.Item("フラグ") = GetString(wExportDatas.Rows(i).Item("フラグ")) Else mdbDataRow.Item("フラグ") = System.DBNull.Value
                If GetString(wExportDatas.Rows(i).Item("フラグON値"), "NULL") <> "NULL" Then mdbDataRow.Item("フラグON値") = GetString(wExportDatas.Rows(i).Item("フラグON値")) Else mdbDataRow.Item("フラグON値") = System.DBNull.Value
                If GetString(wExportDatas.Rows(i).Item("フラグOFF値"), "NULL") <> "NULL" Then mdbDataRow.Item("フラグOFF値") = GetString(wExportDatas.Rows(i).Item("フラグOFF値")) Else mdbDataRow.Item("フラグOFF値") = System.DBNull.Value
                ' Date.MinValue marks a missing timestamp and is written as DBNull rather than as
                ' year 0001.
                If GetDate(wExportDatas.Rows(i).Item("UpdateTime")) <> Date.MinValue Then mdbDataRow.Item("UpdateTime") = GetDate(wExportDatas.Rows(i).Item("UpdateTime")) Else mdbDataRow.Item("UpdateTime") = System.DBNull.Value
                If GetString(wExportDatas.Rows(i).Item("UpdateUser"), "NULL") <> "NULL" Then mdbDataRow.Item("UpdateUser") = GetString(wExportDatas.Rows(i).Item("UpdateUser")) Else mdbDataRow.Item("UpdateUser") = System.DBNull.Value

                mdbDataTable.Rows.Add(mdbDataRow)

            Next

            ' アクセスのデータベースに反映
            mRecordCount = mdbAdapter.Update(mdbDataSet, "ホスト転送項目情報")

            cmd.Dispose()
            cb.Dispose()

            ' Clearing the shared table keeps the next Fill of this table from starting with rows
            ' left over from this run.
            mdbDataSet.Tables("ホスト転送項目情報").Clear()

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, _
                               "作成処理中にエラーが発生しました。", ex)
            If cmd IsNot Nothing Then cmd.Dispose()
            If cb IsNot Nothing Then cb.Dispose()
            ' The table may not exist yet if the failure came before or during Fill, hence the
            ' Contains check before clearing.
            If mdbDataSet.Tables.Contains("ホスト転送項目情報") Then mdbDataSet.Tables("ホスト転送項目情報").Clear()
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Mirrors exportHostExportItem for the external-character conversion master: same read, fill,
    ''' append and update sequence, with 外字ID as the only column copied without a missing-value
    ''' check.
    ''' </summary>
    Private Function exportWordConvertMaster(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean


        If AppGlobal.DB Is Nothing Then Return False
        If Not AppGlobal.DB.IsCreated Then Return False

        Dim wExportDatas As System.Data.DataTable = Nothing

        Dim wSQLstr As String
        Dim wSQL As String
        Dim i As Integer
        Dim mRecordCount As Integer

        wSQL = "SELECT * FROM [外字変換マスタ]"

        wSQL += "  ;"
        Try
            ' A failure here leaves the destination untouched, because the adapter has not yet
            ' been set up for this table.
            wExportDatas = AppGlobal.DB.GetDataTable(wSQL)

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, _
                               "外字変換マスタテーブルの情報取得中にエラーが発生しました。", ex, wSQL)
            If wExportDatas IsNot Nothing Then
                wExportDatas.Dispose()
                wExportDatas = Nothing
            End If
            Return False
        End Try

        Dim cb As System.Data.OleDb.OleDbCommandBuilder = Nothing
        Dim cmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            cb = New System.Data.OleDb.OleDbCommandBuilder(mdbAdapter)

            wSQLstr = "SELECT * FROM 外字変換マスタ;"

            cmd = New System.Data.OleDb.OleDbCommand(wSQLstr, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = cmd

            ' Only rows appended after this fill are inserted by Update; the filled rows stay
            ' unchanged.
            mdbAdapter.Fill(mdbDataSet, "外字変換マスタ")

            mdbDataTable = mdbDataSet.Tables("外字変換マスタ")

            For i = 0 To wExportDatas.Rows.Count - 1
                mdbDataRow = mdbDataTable.NewRow

                mdbDataRow.Item("外字ID") = GetInteger(wExportDatas.Rows(i).Item("外字ID"))
                ' The character columns use the same "NULL" fallback test, so under text
                ' comparison any casing of the word becomes DBNull.
                If GetString(wExportDatas.Rows(i).Item("外字"), "NULL") <> "NULL" Then mdbDataRow.Item("外字") = GetString(wExportDatas.Rows(i).Item("外字")) Else mdbDataRow.Item("外字") = System.DBNull.Value
                If GetString(wExportDatas.Rows(i).Item("外字コード"), "NULL") <> "NULL" Then mdbDataRow.Item("外字コード") = GetString(wExportDatas.Rows(i).Item("外字コード")) Else mdbDataRow.Item("外字コード") = System.DBNull.Value
                If GetString(wExportDatas.Rows(i).Item("正字"), "NULL") <> "NULL" Then mdbDataRow.Item("正字") = GetString(wExportDatas.Rows(i).Item("正字")) Else mdbDataRow.Item("正字") = System.DBNull.Value
                If GetString(wExportDatas.Rows(i).Item("正字コード"), "NULL") <> "NULL" Then mdbDataRow.Item("正字コード") = GetString(wExportDatas.Rows(i).Item("正字コード")) Else mdbDataRow.Item("正字コード") = System.DBNull.Value
                If GetString(wExportDatas.Rows(i).Item("メモ"), "NULL") <> "NULL" Then mdbDataRow.Item("メモ") = GetString(wExportDatas.Rows(i).Item("メモ")) Else mdbDataRow.Item("メモ") = System.DBNull.Value
                If GetDate(wExportDatas.Rows(i).Item("UpdateTime")) <> Date.MinValue Then mdbDataRow.Item("UpdateTime") = GetDate(wExportDatas.Rows(i).Item("UpdateTime")) Else mdbDataRow.Item("UpdateTime") = System.DBNull.Value
                If GetString(wExportDatas.Rows(i).Item("UpdateUser"), "NULL") <> "NULL" Then mdbDataRow.Item("UpdateUser") = GetString(wExportDatas.Rows(i).Item("UpdateUser")) Else mdbDataRow.Item("UpdateUser") = System.DBNull.Value

                mdbDataTable.Rows.Add(mdbDataRow)

            Next

            ' アクセスのデータベースに反映
            mRecordCount = mdbAdapter.Update(mdbDataSet, "外字変換マスタ")

            cmd.Dispose()
            cb.Dispose()

            ' Emptying the table after a successful update keeps the shared dataset from carrying
            ' these rows into a later call.
            mdbDataSet.Tables("外字変換マスタ").Clear()

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, _
                               "作成処理中にエラーが発生しました。", ex)
            If cmd IsNot Nothing Then cmd.Dispose()
            If cb IsNot Nothing Then cb.Dispose()
            ' Any exception from the builder, fill, row copy or update lands here. Rows inserted
            ' before an update error may already be in the destination.
            If mdbDataSet.Tables.Contains("外字変換マスタ") Then mdbDataSet.Tables("外字変換マスタ").Clear()
            Return False
        End Try

        Return True

    End Function

End Class
