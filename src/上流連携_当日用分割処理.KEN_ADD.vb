' Copies every row of the KEN_add and KEN_add2 tables read through AppGlobal.DB into same-named
' tables reached by mdbDatabase.mConnection, appending them as new rows. Each function first loads
' the source rows into a DataTable, then points the shared mdbAdapter at the target table, fills
' mdbDataSet with its current rows, adds one new row per source row and calls Update so that only
' the added rows are written. The two functions share mdbAdapter, mdbDataSet, mdbDataTable and
' mdbDataRow, so their calls must not overlap, and each clears its cached table when done. Both
' show an error box and return False on any failure, and return True otherwise.
Option Compare Text

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

#Region "処理(KEN_ADD)"

    '20110301 KEN_addに書き込み
    Private Function exportKEN_add(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        ' Without a created AppGlobal.DB there is nothing to read from, so the export reports
        ' failure before touching the target.
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False
        Dim sql As String
        Dim mdbSQL As String
        Dim wkDr As DataRow
        Dim rCnt As Integer

        'ワークテーブルからレコードを読み込む
        '-----------------------------------------------------------------------
        Dim wTable As DataTable = Nothing
        'SQL文の設定
        sql = "SELECT * FROM [KEN_add]"
        sql &= "  ;"

        ' If the read throws, wTable has not been assigned yet, and the function stops before any
        ' row reaches the target.
        Try
            wTable = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "KEN_addテーブルの情報取得中にエラーが発生しました。", ex, sql)
            If wTable IsNot Nothing Then
                wTable.Dispose() : wTable = Nothing
            End If
            Return False
        End Try

        ' The command builder attaches to mdbAdapter and, at Update time, derives its INSERT from
        ' whatever SelectCommand the adapter holds then, so the KEN_add select set below decides
        ' the target columns.
        Try
            'データシートをＤＢ設定
            Dim mdbCommandBuilder As New OleDb.OleDbCommandBuilder(mdbAdapter)
            Dim mdbSelectCommand As OleDb.OleDbCommand

            'テーブルをアダプターにマッピング
            mdbSQL = "SELECT * FROM KEN_add;"
            mdbSelectCommand = New OleDb.OleDbCommand(mdbSQL, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = mdbSelectCommand
            ' Fill loads the target's existing rows as Unchanged, while rows added in the loop are
            ' Added, so Update sends inserts for the copies alone.
            mdbAdapter.Fill(mdbDataSet, "KEN_add")
            'テーブル取得
            mdbDataTable = mdbDataSet.Tables("KEN_add")

            ' One target row is made per source row; an empty source table skips the loop and
            ' Update then writes nothing.
            For i As Integer = 0 To wTable.Rows.Count - 1
                'レコードを追加
                'メモリー上にあるテーブルに対して追加や削除など
                mdbDataRow = mdbDataTable.NewRow()
                ' ID through f5, f7 and f8 are copied as converted by GetInteger or GetString,
                ' with no null test.
                mdbDataRow("ID") = GetInteger(wTable.Rows(i).Item("ID"))
                mdbDataRow("f1") = GetInteger(wTable.Rows(i).Item("f1"))
                mdbDataRow("f2") = GetString(wTable.Rows(i).Item("f2"))
                mdbDataRow("f3") = GetString(wTable.Rows(i).Item("f3"))
                mdbDataRow("f4") = GetString(wTable.Rows(i).Item("f4"))
                mdbDataRow("f5") = GetString(wTable.Rows(i).Item("f5"))
                ' GetString is given "NULL" as its fallback, and when it returns that text the
                ' column is stored as DBNull. Option Compare Text makes this comparison
                ' case-insensitive, so a source string such as "null" is stored as DBNull too.
                If GetString(wTable.Rows(i).Item("f6"), "NULL") <> "NULL" Then
                    mdbDataRow("f6") = GetString(wTable.Rows(i).Item("f6"))
                Else
                    mdbDataRow("f6") = DBNull.Value
                End If
                mdbDataRow("f7") = GetString(wTable.Rows(i).Item("f7"))
                mdbDataRow("f8") = GetString(wTable.Rows(i).Item("f8"))
                If GetString(wTable.Rows(i).Item("f9"), "NULL") <> "NULL" Then
                    mdbDataRow("f9") = GetString(wTable.Rows(i).Item("f9"))
                Else
                    mdbDataRow("f9") = DBNull.Value
                End If
                ' Integer.MinValue from GetInteger is treated as no value, so f10 to f15 become
                ' DBNull in that case; a source value equal to Integer.MinValue also ends up as
                ' DBNull.
                If GetInteger(wTable.Rows(i).Item("f10")) <> Integer.MinValue Then
                    mdbDataRow("f10") = GetInteger(wTable.Rows(i).Item("f10"))
                Else
                    mdbDataRow("f10") = DBNull.Value
                End If
                If GetInteger(wTable.Rows(i).Item("f11")) <> Integer.MinValue Then
                    mdbDataRow("f11") = GetInteger(wTable.Rows(i).Item("f11"))
                Else
                    mdbDataRow("f11") = DBNull.Value
                End If
                If GetInteger(wTable.Rows(i).Item("f12")) <> Integer.MinValue Then
                    mdbDataRow("f12") = GetInteger(wTable.Rows(i).Item("f12"))
                Else
                    mdbDataRow("f12") = DBNull.Value
                End If
                If GetInteger(wTable.Rows(i).Item("f13")) <> Integer.MinValue Then
                    mdbDataRow("f13") = GetInteger(wTable.Rows(i).Item("f13"))
                Else
                    mdbDataRow("f13") = DBNull.Value
                End If
                If GetInteger(wTable.Rows(i).Item("f14")) <> Integer.MinValue Then
                    mdbDataRow("f14") = GetInteger(wTable.Rows(i).Item("f14"))
                Else
                    mdbDataRow("f14") = DBNull.Value
                End If
                If GetInteger(wTable.Rows(i).Item("f15")) <> Integer.MinValue Then
                    mdbDataRow("f15") = GetInteger(wTable.Rows(i).Item("f15"))
                Else
                    mdbDataRow("f15") = DBNull.Value
                End If
                'データセットに行を追加
                mdbDataTable.Rows.Add(mdbDataRow)
            Next

            ' Update returns the count of rows written. The cached KEN_add table is then cleared
            ' so that a later Fill of the same name in mdbDataSet does not start with these rows.
            rCnt = mdbAdapter.Update(mdbDataSet, "KEN_add")
            mdbSelectCommand.Dispose()
            mdbCommandBuilder.Dispose()
            mdbDataSet.Tables("KEN_add").Clear()
        Catch ex As Exception
            ' Any failure in the fill, the copy loop or the update lands here, and the caller sees
            ' False.
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try
        Return True
    End Function

    '20110301 KEN_add2に書き込み
    Private Function exportKEN_add2(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        ' Same flow as exportKEN_add, applied to KEN_add2 and its h1 to h7 columns.
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False
        Dim sql As String
        Dim mdbSQL As String
        Dim wkDr As DataRow
        Dim rCnt As Integer

        'ワークテーブルからレコードを読み込む
        '-----------------------------------------------------------------------
        Dim wTable As DataTable = Nothing
        'SQL文の設定
        sql = "SELECT * FROM [KEN_add2]"
        sql &= "  ;"

        Try
            wTable = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "KEN_add2テーブルの情報取得中にエラーが発生しました。", ex, sql)
            If wTable IsNot Nothing Then
                wTable.Dispose() : wTable = Nothing
            End If
            Return False
        End Try

        ' The shared mdbAdapter is reused, so its SelectCommand is replaced with the KEN_add2
        ' select before Fill, and the builder's INSERT follows it.
        Try
            'データシートをＤＢ設定
            Dim mdbCommandBuilder As New OleDb.OleDbCommandBuilder(mdbAdapter)
            Dim mdbSelectCommand As OleDb.OleDbCommand

            'テーブルをアダプターにマッピング
            mdbSQL = "SELECT * FROM KEN_add2;"
            mdbSelectCommand = New OleDb.OleDbCommand(mdbSQL, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = mdbSelectCommand
            mdbAdapter.Fill(mdbDataSet, "KEN_add2")
            'テーブル取得
            mdbDataTable = mdbDataSet.Tables("KEN_add2")

            For i As Integer = 0 To wTable.Rows.Count - 1
                'レコードを追加
                'メモリー上にあるテーブルに対して追加や削除など
                mdbDataRow = mdbDataTable.NewRow()
                ' h1 is copied as given; h2 to h7 use the same "NULL" fallback test as f6 and f9
                ' in exportKEN_add, so any of them may end up DBNull.
                mdbDataRow("h1") = GetString(wTable.Rows(i).Item("h1"))
                If GetString(wTable.Rows(i).Item("h2"), "NULL") <> "NULL" Then
                    mdbDataRow("h2") = GetString(wTable.Rows(i).Item("h2"))
                Else
                    mdbDataRow("h2") = DBNull.Value
                End If
                If GetString(wTable.Rows(i).Item("h3"), "NULL") <> "NULL" Then
                    mdbDataRow("h3") = GetString(wTable.Rows(i).Item("h3"))
                Else
                    mdbDataRow("h3") = DBNull.Value
                End If
                If GetString(wTable.Rows(i).Item("h4"), "NULL") <> "NULL" Then
                    mdbDataRow("h4") = GetString(wTable.Rows(i).Item("h4"))
                Else
                    mdbDataRow("h4") = DBNull.Value
                End If
                If GetString(wTable.Rows(i).Item("h5"), "NULL") <> "NULL" Then
                    mdbDataRow("h5") = GetString(wTable.Rows(i).Item("h5"))
                Else
                    mdbDataRow("h5") = DBNull.Value
                End If
                If GetString(wTable.Rows(i).Item("h6"), "NULL") <> "NULL" Then
                    mdbDataRow("h6") = GetString(wTable.Rows(i).Item("h6"))
                Else
                    mdbDataRow("h6") = DBNull.Value
                End If
                If GetString(wTable.Rows(i).Item("h7"), "NULL") <> "NULL" Then
                    mdbDataRow("h7") = GetString(wTable.Rows(i).Item("h7"))
                Else
                    mdbDataRow("h7") = DBNull.Value
                End If

                'データセットに行を追加
                mdbDataTable.Rows.Add(mdbDataRow)
            Next

            ' Inserts only the added rows, then clears the cached KEN_add2 table in mdbDataSet, as
            ' exportKEN_add does for KEN_add.
            rCnt = mdbAdapter.Update(mdbDataSet, "KEN_add2")
            mdbSelectCommand.Dispose()
            mdbCommandBuilder.Dispose()
            mdbDataSet.Tables("KEN_add2").Clear()
        Catch ex As Exception
            ' Errors from the fill, the copy or the update all end here with False.
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try
        Return True
    End Function
#End Region

End Class
