' Copies one day's voter entries for the voting record from the source database into the
' same-named table behind mdbAdapter. It reads matching source rows into a DataTable, loads the
' target table into mdbDataSet, appends one new row per source row, and writes them back with
' mdbAdapter.Update. Missing values are turned into DBNull. With Option Compare Text, the string
' tests against "NULL" ignore case.
Option Compare Text

Imports System.Data.OleDb

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis


#Region "Excel書式設定"

#Region "TABLE:投票録投票者情報"
    ''' <summary>
    ''' 投票録投票者情報テーブルへの情報作成
    ''' </summary>
    Private Function exportVotePerson(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean

        ' Without a created source connection nothing is copied and the caller gets False.
        If DB Is Nothing Then Return False
        If DB.IsCreated = False Then Return False

        Dim relDB As DataTable = Nothing

        Dim relRow As Integer
        Dim updated As Integer

        Dim wSQL As String


        wSQL = "SELECT * FROM [投票録投票者情報]"
        ' The window is half-open. From wExeDate up to but not including the same time a day
        ' later, so a timestamp exactly one day later belongs to the next run.
        wSQL &= " WHERE  [投票日] >= " & GetSqlDateTimeValue(wExeDate)
        wSQL &= " AND    [投票日] <  " & GetSqlDateTimeValue(wExeDate.AddDays(1))
        wSQL &= " AND    (" _
              & "           " & getSqlStrWhereElecIDList(wExeDate) _
              & " ) "
        wSQL &= "  ;"
        Try
            ' On failure the error is shown with the SQL text and False is returned before the
            ' target table is touched.
            relDB = DB.GetDataTable(wSQL)
        Catch ex As Exception
            ShowErrorBox(User, "投票録投票者情報テーブルの情報取得中にエラーが発生しました。", ex, wSQL)
            If relDB IsNot Nothing Then
                relDB.Dispose()
                relDB = Nothing
            End If
            Return False
        End Try

        Dim mBuilder As System.Data.OleDb.OleDbCommandBuilder = Nothing
        Dim selComm As OleDbCommand = Nothing
        Try
            ' The command builder derives the INSERT that Update needs from the adapter's
            ' SelectCommand, so both must refer to the same single table.
            mBuilder = New System.Data.OleDb.OleDbCommandBuilder(mdbAdapter)
            ' データテーブルからデータ取得用のコマンドを作成
            ' 【OleDbDataAdapter】のプロパティ【SelectCommand】にコマンドを設定してやる。
            Dim wSelStr As String
            wSelStr = "SELECT * FROM " & "投票録投票者情報" & ";"

            selComm = New System.Data.OleDb.OleDbCommand(wSelStr, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = selComm
            ' 【OleDbDataAdapter】のメソッド【Fill】を使用して、【SelectCommand】で設定されたコマンドを使用し、データベースからデータを取得し【DataSet】に格納
            mdbAdapter.Fill(mdbDataSet, "投票録投票者情報")
            ' 【DataSet】からデータテーブル を取得
            mdbDataTable = mdbDataSet.Tables("投票録投票者情報")

            ' Each row added here has state Added, so Update inserts only these rows. The rows
            ' loaded by Fill stay unchanged.
            For relRow = 0 To relDB.Rows.Count - 1 Step 1

                ' 新規レコードを追加
                mdbDataRow = mdbDataTable.NewRow
                mdbDataRow("選挙ID") = GetInteger(relDB.Rows(relRow)("選挙ID"))
                mdbDataRow("投票日") = GetDate(relDB.Rows(relRow)("投票日"))
                mdbDataRow("投票場所") = GetString(relDB.Rows(relRow)("投票場所"))
                mdbDataRow("項目ID") = GetInteger(relDB.Rows(relRow)("項目ID"))
                mdbDataRow("投票者ID") = GetInteger(relDB.Rows(relRow)("投票者ID"))
                mdbDataRow("投票区コード") = GetInteger(relDB.Rows(relRow)("投票区コード"))

                ' An Integer.MinValue result from GetInteger is taken as no value and stored as
                ' DBNull instead of the number.
                If GetInteger(relDB.Rows(relRow)("簿冊番号")) <> Integer.MinValue Then
                    mdbDataRow("簿冊番号") = GetInteger(relDB.Rows(relRow)("簿冊番号"))
                Else
                    mdbDataRow("簿冊番号") = DBNull.Value
                End If
                If GetInteger(relDB.Rows(relRow)("頁番号")) <> Integer.MinValue Then
                    mdbDataRow("頁番号") = GetInteger(relDB.Rows(relRow)("頁番号"))
                Else
                    mdbDataRow("頁番号") = DBNull.Value
                End If

                mdbDataRow("行番号") = GetInteger(relDB.Rows(relRow)("行番号"))
                mdbDataRow("氏名") = GetString(relDB.Rows(relRow)("氏名"))

                ' "NULL" is passed as the fallback, so a result equal to NULL marks the field as
                ' absent. Source text that reads "null" in any case is also stored as DBNull.
                If GetString(relDB.Rows(relRow)("事由"), "NULL") <> "NULL" Then
                    mdbDataRow("事由") = GetString(relDB.Rows(relRow)("事由"))
                Else
                    mdbDataRow("事由") = DBNull.Value
                End If

                If GetString(relDB.Rows(relRow)("補助者１"), "NULL") <> "NULL" Then
                    mdbDataRow("補助者１") = GetString(relDB.Rows(relRow)("補助者１"))
                Else
                    mdbDataRow("補助者１") = DBNull.Value
                End If

                If GetString(relDB.Rows(relRow)("補助者２"), "NULL") <> "NULL" Then
                    mdbDataRow("補助者２") = GetString(relDB.Rows(relRow)("補助者２"))
                Else
                    mdbDataRow("補助者２") = DBNull.Value
                End If

                ' Date.MinValue from GetDate is treated the same way, as an absent timestamp.
                If GetDate(relDB.Rows(relRow)("UpdateTime")) <> Date.MinValue Then
                    mdbDataRow("UpdateTime") = GetDate(relDB.Rows(relRow)("UpdateTime"))
                Else
                    mdbDataRow("UpdateTime") = System.DBNull.Value
                End If

                If GetString(relDB.Rows(relRow)("UpdateUser"), "NULL") <> "NULL" Then
                    mdbDataRow("UpdateUser") = GetString(relDB.Rows(relRow)("UpdateUser"))
                Else
                    mdbDataRow("UpdateUser") = DBNull.Value
                End If

                mdbDataTable.Rows.Add(mdbDataRow)
            Next

            ' Rows that fail to insert raise an exception and fall into the Catch, which returns
            ' False.
            updated = mdbAdapter.Update(mdbDataSet, "投票録投票者情報")

            selComm.Dispose()
            mBuilder.Dispose()

            ' Clearing the cached table keeps the next Fill from adding to rows of this run. The
            ' inserted rows are already in the database.
            mdbDataSet.Tables("投票録投票者情報").Clear()

        Catch ex As Exception
            ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            If selComm IsNot Nothing Then selComm.Dispose()
            If mBuilder IsNot Nothing Then mBuilder.Dispose()
            If mdbDataSet.Tables.Contains("投票録投票者情報") Then
                mdbDataSet.Tables("投票録投票者情報").Clear()
            End If
            Return False
        End Try

        Return True

    End Function
#End Region

#End Region

End Class
