' Copies the election records for one execution day from the main database into the matching table
' of an MDB file, as one step of splitting data for election-day use. The rows are read through
' AppGlobal.DB, then added to a DataTable filled through the shared mdbAdapter, mdbDataSet and
' mdbDatabase connection. The adapter then writes them back. Option Compare Text makes the "NULL"
' checks below ignore case.
Option Compare Text

Imports System.Data.OleDb

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

#Region "Defined MDB data access objects"
#End Region


#Region " 選挙情報"


    '----------------------------------------------------------------------------
    '　機能：選挙情報データをエクスポートする関数
    '
    '   引数：wExeDate          -   執行日
    '         wExeID            -   選挙種類ID
    '
    ' 戻り値：True      - 正常終了
    '         False     - 異常終了
    '
    '----------------------------------------------------------------------------
    Private Function exportElectionInfo(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean

        ' Fails quietly, with no message, when the shared database object is missing or not yet
        ' created, so callers only see False.
        If AppGlobal.DB Is Nothing Then
            Return False
        End If
        If Not AppGlobal.DB.IsCreated() Then
            Return False
        End If

        Dim SQLcmd As String    ' SQL 文文字列

        Dim SrcDataTable As System.Data.DataTable = Nothing

        '-- 選挙情報 --
        'SQL 文の作成
        SQLcmd = "SELECT * FROM [選挙情報]"
        ' The two bounds form a 24-hour window that starts at wExeDate and excludes the next
        ' start. When wExeDate is midnight, this is exactly that calendar day.
        SQLcmd = SQLcmd & _
                 " WHERE  [執行日] >= " & GetSqlDateTimeValue(wExeDate)
        SQLcmd = SQLcmd & _
                 " AND    [執行日] <  " & GetSqlDateTimeValue(wExeDate.AddDays(1))

        SQLcmd = SQLcmd & "  ;"

        'SQL 文の実行
        Try

            ' On success SrcDataTable holds every matching source row. A query that matches
            ' nothing gives zero rows, not an error.
            SrcDataTable = AppGlobal.DB.GetDataTable(SQLcmd)

        Catch ex As Exception

            ShowErrorBox(AppGlobal.User, _
                         "選挙情報テーブルの情報取得中にエラーが発生しました。", ex, SQLcmd)
            ' GetDataTable threw, so SrcDataTable is normally still Nothing here. The check only
            ' disposes a table that was actually assigned.
            If SrcDataTable IsNot Nothing Then
                SrcDataTable.Dispose()
                SrcDataTable = Nothing
            End If
            Return False

        End Try

        'OLEDB Transfer
        Dim JetConnector As System.Data.OleDb.OleDbCommandBuilder = Nothing
        Dim JetCommand As System.Data.OleDb.OleDbCommand = Nothing

        Dim Count As Integer   'データ反映数

        ' The command builder attached to mdbAdapter generates the INSERT the later Update call
        ' needs. It can only do that once SelectCommand is set and the table's schema is known
        ' from Fill.
        Try
            'JETコネクタの取得
            JetConnector = New System.Data.OleDb.OleDbCommandBuilder(mdbAdapter)

            '実行文を作成
            SQLcmd = "SELECT * FROM 選挙情報;"

            'JETコマンドオブジェクト取得
            JetCommand = New System.Data.OleDb.OleDbCommand(SQLcmd, mdbDatabase.mConnection)

            'コマンド設定
            mdbAdapter.SelectCommand = JetCommand

            'データセットへ反映
            mdbAdapter.Fill(mdbDataSet, "選挙情報")

            'データセットからデータテーブルの取得
            mdbDataTable = mdbDataSet.Tables("選挙情報")

            ' After Fill, this table holds the MDB's existing rows as Unchanged. Only rows added
            ' below are marked Added and sent by Update.
            With mdbDataTable

                ' With zero source rows, the loop adds nothing and Update writes nothing, yet the
                ' function still returns True.
                For RecordCount As Integer = 0 To SrcDataTable.Rows.Count - 1

                    'データ行の取得
                    mdbDataRow = .NewRow

                    With mdbDataRow

                        'フィールドへデータを適正な型でコピー
                        .Item("ID") = GetString(SrcDataTable.Rows(RecordCount).Item("ID"))
                        ' ID, execution date and election type are copied without a null check,
                        ' unlike the optional columns that follow.
                        .Item("執行日") = GetDate(SrcDataTable.Rows(RecordCount).Item("執行日"))
                        .Item("選挙種別") = GetString(SrcDataTable.Rows(RecordCount).Item("選挙種別"))
                        ' For the optional text columns, "NULL" is passed as GetString's fallback
                        ' and then used as a marker: a result equal to it becomes DBNull. Because
                        ' of Option Compare Text, a stored text "null" in any case also becomes
                        ' DBNull.
                        If GetString(SrcDataTable.Rows(RecordCount).Item("選挙正式名称"), "NULL") <> "NULL" Then
                            .Item("選挙正式名称") = GetString(SrcDataTable.Rows(RecordCount).Item("選挙正式名称"))
                        Else
                            .Item("選挙正式名称") = System.DBNull.Value
                        End If

                        If GetString(SrcDataTable.Rows(RecordCount).Item("選挙名称"), "NULL") <> "NULL" Then
                            .Item("選挙名称") = GetString(SrcDataTable.Rows(RecordCount).Item("選挙名称"))
                        Else
                            .Item("選挙名称") = System.DBNull.Value
                        End If

                        If GetString(SrcDataTable.Rows(RecordCount).Item("選挙略称"), "NULL") <> "NULL" Then
                            .Item("選挙略称") = GetString(SrcDataTable.Rows(RecordCount).Item("選挙略称"))
                        Else
                            .Item("選挙略称") = System.DBNull.Value
                        End If

                        ' Date columns use Date.MinValue from GetDate as the empty marker and
                        ' write DBNull in its place, so the MDB gets no minimum-date values.
                        If GetDate(SrcDataTable.Rows(RecordCount).Item("公示告示日")) <> Date.MinValue Then
                            .Item("公示告示日") = GetDate(SrcDataTable.Rows(RecordCount).Item("公示告示日"))
                        Else
                            .Item("公示告示日") = System.DBNull.Value
                        End If

                        If GetDate(SrcDataTable.Rows(RecordCount).Item("在外交付開始日")) <> Date.MinValue Then
                            .Item("在外交付開始日") = GetDate(SrcDataTable.Rows(RecordCount).Item("在外交付開始日"))
                        Else
                            .Item("在外交付開始日") = System.DBNull.Value
                        End If

                        If GetDate(SrcDataTable.Rows(RecordCount).Item("交付開始日")) <> Date.MinValue Then
                            .Item("交付開始日") = GetDate(SrcDataTable.Rows(RecordCount).Item("交付開始日"))
                        Else
                            .Item("交付開始日") = System.DBNull.Value
                        End If

                        If GetDate(SrcDataTable.Rows(RecordCount).Item("交付終了日")) <> Date.MinValue Then
                            .Item("交付終了日") = GetDate(SrcDataTable.Rows(RecordCount).Item("交付終了日"))
                        Else
                            .Item("交付終了日") = System.DBNull.Value
                        End If

                        If GetDate(SrcDataTable.Rows(RecordCount).Item("受理開始日")) <> Date.MinValue Then
                            .Item("受理開始日") = GetDate(SrcDataTable.Rows(RecordCount).Item("受理開始日"))
                        Else
                            .Item("受理開始日") = System.DBNull.Value
                        End If

                        If GetDate(SrcDataTable.Rows(RecordCount).Item("期日前開始日")) <> Date.MinValue Then
                            .Item("期日前開始日") = GetDate(SrcDataTable.Rows(RecordCount).Item("期日前開始日"))
                        Else
                            .Item("期日前開始日") = System.DBNull.Value
                        End If

                        If GetDate(SrcDataTable.Rows(RecordCount).Item("登録基準日")) <> Date.MinValue Then
                            .Item("登録基準日") = GetDate(SrcDataTable.Rows(RecordCount).Item("登録基準日"))
                        Else
                            .Item("登録基準日") = System.DBNull.Value
                        End If

                        ' The age column uses Integer.MinValue as its empty marker in the same
                        ' way.
                        If GetInteger(SrcDataTable.Rows(RecordCount).Item("執行日満年齢")) <> Integer.MinValue Then
                            .Item("執行日満年齢") = GetInteger(SrcDataTable.Rows(RecordCount).Item("執行日満年齢"))
                        Else
                            .Item("執行日満年齢") = System.DBNull.Value
                        End If

                        If GetString(SrcDataTable.Rows(RecordCount).Item("予備１"), "NULL") <> "NULL" Then
                            .Item("予備１") = GetString(SrcDataTable.Rows(RecordCount).Item("予備１"))
                        Else
                            .Item("予備１") = System.DBNull.Value
                        End If

                        If GetString(SrcDataTable.Rows(RecordCount).Item("予備２"), "NULL") <> "NULL" Then
                            .Item("予備２") = GetString(SrcDataTable.Rows(RecordCount).Item("予備２"))
                        Else
                            .Item("予備２") = System.DBNull.Value
                        End If

                        If GetString(SrcDataTable.Rows(RecordCount).Item("予備３"), "NULL") <> "NULL" Then
                            .Item("予備３") = GetString(SrcDataTable.Rows(RecordCount).Item("予備３"))
                        Else
                            .Item("予備３") = System.DBNull.Value
                        End If

                        ' UpdateTime and UpdateUser are carried over from the source rather than
                        ' being set at export time.
                        If GetDate(SrcDataTable.Rows(RecordCount).Item("UpdateTime")) <> Date.MinValue Then
                            .Item("UpdateTime") = GetDate(SrcDataTable.Rows(RecordCount).Item("UpdateTime"))
                        Else
                            .Item("UpdateTime") = System.DBNull.Value
                        End If

                        If GetString(SrcDataTable.Rows(RecordCount).Item("UpdateUser"), "NULL") <> "NULL" Then
                            .Item("UpdateUser") = GetString(SrcDataTable.Rows(RecordCount).Item("UpdateUser"))
                        Else
                            .Item("UpdateUser") = System.DBNull.Value
                        End If

                    End With

                    'データセットの更新
                    mdbDataTable.Rows.Add(mdbDataRow)

                Next RecordCount

                ' Update sends only the rows added in this call, using the builder's INSERT. Count
                ' receives the number of rows written.
                Count = mdbAdapter.Update(mdbDataSet, "選挙情報")

            End With

            '後処理
            JetCommand.Dispose()
            JetConnector.Dispose()

            ' Emptying the shared dataset table means the next call's Fill starts clean rather
            ' than on top of rows already loaded.
            mdbDataSet.Tables("選挙情報").Clear()

        Catch ex As Exception

            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            ' The Contains check covers failures that happen before Fill has created the table.
            If mdbDataSet.Tables.Contains("選挙情報") Then mdbDataSet.Tables("選挙情報").Clear()
            Return False

        Finally

            ' The Finally block runs on both the success and the error path, so the command and
            ' builder are released either way.
            If JetCommand IsNot Nothing Then
                JetCommand.Dispose()
            End If
            If JetConnector IsNot Nothing Then
                JetConnector.Dispose()
            End If

        End Try

        ' Reached only when both the read and the MDB update finished without an exception.
        Return True

    End Function
#End Region

End Class
