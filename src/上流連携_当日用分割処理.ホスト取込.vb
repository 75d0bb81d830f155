' Copies the host import setting and host import item tables from the application database into
' the tables of the same name in a local database, which is reached through the class's OleDb
' adapter, data set and connection. Each function reads every source row into a DataTable. It then
' fills the local table through mdbAdapter, adds one new row for each source row, and lets an
' OleDbCommandBuilder generate the inserts that mdbAdapter.Update sends. Both functions reuse the
' shared mdbAdapter, mdbDataSet, mdbDataTable and mdbDataRow fields, so they must run one after
' another, and each clears its table in mdbDataSet when it finishes. Text comparison mode makes
' the checks against "NULL" below ignore case.
Option Compare Text
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

#Region "ホスト取込設定情報作成"
    ''' <summary>
    ''' Returns False without touching the local database when the application database is absent or
    ''' not created, when the source read fails, or when the local fill or update throws; each
    ''' failure after the database checks shows an error box first.
    ''' </summary>
    Private Function exportHostImportSet(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False
        Dim sqlDT As DataTable = Nothing
        Dim sql As String = ""
        sql = "SELECT * FROM [ホスト取込設定情報]"
        sql &= "  ;"
        Try
            ' The whole source table is loaded at once; an empty table still goes through the fill
            ' and update below, which then insert nothing.
            sqlDT = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "ホスト取込設定情報テーブルの情報取得中にエラーが発生しました。", ex, sql)
            If sqlDT IsNot Nothing Then
                sqlDT.Dispose()
                sqlDT = Nothing
            End If
            Return False
        End Try
        Dim sqlDa As OleDbCommandBuilder = Nothing
        Dim sqlCommand As OleDbCommand = Nothing
        Dim myResultCount As Integer
        Dim wCount As Integer
        Try
            ' The builder must be attached before Update so the adapter can derive its insert
            ' command from the SelectCommand assigned next.
            sqlDa = New OleDbCommandBuilder(mdbAdapter)
            '選択
            sql = "SELECT * FROM ホスト取込設定情報" & ";"
            sqlCommand = New OleDbCommand(sql, mdbDatabase.mConnection)
            'データアダプタのコマンドプロパティに作成
            mdbAdapter.SelectCommand = sqlCommand
            'データアダプタを使用してテーブルへ接続
            mdbAdapter.Fill(mdbDataSet, "ホスト取込設定情報")
            'データテーブルのデータを取得
            mdbDataTable = mdbDataSet.Tables("ホスト取込設定情報")
            'レコードの追加
            For wCount = 0 To sqlDT.Rows.Count - 1 Step 1
                ' Rows loaded by Fill stay Unchanged while rows created here are Added, so Update
                ' inserts only the copied source rows; if the local table rejects one of them,
                ' Update throws and the function returns False.
                mdbDataRow = mdbDataTable.NewRow()
                mdbDataRow("レイアウト番号") = GetInteger(sqlDT.Rows(wCount)("レイアウト番号"))
                mdbDataRow("項目コード") = GetString(sqlDT.Rows(wCount)("項目コード"))
                ' Integer.MinValue (-2147483648) from GetInteger is treated as a missing value, so
                ' it is stored as DBNull rather than as that number.
                If GetInteger(sqlDT.Rows(wCount)("DataI")) <> Integer.MinValue Then
                    mdbDataRow("DataI") = GetInteger(sqlDT.Rows(wCount)("DataI"))
                Else
                    mdbDataRow("DataI") = DBNull.Value
                End If
                ' "NULL" is passed to GetString as a marker, and any result equal to it is stored
                ' as DBNull; because comparison ignores case, a real text value such as "null" or
                ' "Null" is stored as DBNull too.
                If GetString(sqlDT.Rows(wCount)("DataS"), "NULL") <> "NULL" Then
                    mdbDataRow("DataS") = GetString(sqlDT.Rows(wCount)("DataS"))
                Else
                    mdbDataRow("DataS") = DBNull.Value
                End If
                ' Date.MinValue plays the same marker role for dates, so it becomes DBNull instead
                ' of the minimum date.
                If GetDate(sqlDT.Rows(wCount)("DataD")) <> Date.MinValue Then
                    mdbDataRow("DataD") = GetDate(sqlDT.Rows(wCount)("DataD"))
                Else
                    mdbDataRow("DataD") = DBNull.Value
                End If
                If GetDate(sqlDT.Rows(wCount)("UpdateTime")) <> Date.MinValue Then
                    mdbDataRow("UpdateTime") = GetDate(sqlDT.Rows(wCount)("UpdateTime"))
                Else
                    mdbDataRow("UpdateTime") = DBNull.Value
                End If
                If GetString(sqlDT.Rows(wCount)("UpdateUser"), "NULL") <> "NULL" Then
                    mdbDataRow("UpdateUser") = GetString(sqlDT.Rows(wCount)("UpdateUser"))
                Else
                    mdbDataRow("UpdateUser") = DBNull.Value
                End If

                mdbDataTable.Rows.Add(mdbDataRow)
            Next
            'データベースの更新
            myResultCount = mdbAdapter.Update(mdbDataSet, "ホスト取込設定情報")
            sqlCommand.Dispose()
            sqlDa.Dispose()
            ' Clearing removes the rows from the shared data set so they do not carry into the
            ' next fill of this table; the table itself stays in mdbDataSet.
            mdbDataSet.Tables("ホスト取込設定情報").Clear()
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If sqlCommand IsNot Nothing Then sqlCommand.Dispose()
            If sqlDa IsNot Nothing Then sqlDa.Dispose()
            ' The table is checked first because the exception may come before Fill has added it
            ' to the data set.
            If mdbDataSet.Tables.Contains("ホスト取込設定情報") Then mdbDataSet.Tables("ホスト取込設定情報").Clear()
            Return False
        End Try
        Return True
    End Function
#End Region
#Region "ホスト取込項目情報作成"
    ''' <summary>
    ''' Follows the same read, fill, append, update and clear sequence as exportHostImportSet,
    ''' applied to the item table, and returns False on the same failures.
    ''' </summary>
    Private Function exportHostImportItem(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated = False Then Return False
        Dim sqlDT As DataTable = Nothing
        Dim sql As String = ""
        sql = "SELECT * FROM [ホスト取込項目情報]"
        sql &= "  ;"
        Try
            sqlDT = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "ホスト取込項目情報テーブルの情報取得中にエラーが発生しました。", ex, sql)
            If sqlDT IsNot Nothing Then
                sqlDT.Dispose()
                sqlDT = Nothing
            End If
            Return False
        End Try
        Dim sqlDa As OleDbCommandBuilder = Nothing
        Dim sqlCommand As OleDbCommand = Nothing
        Dim myResultCount As Integer
        Dim wCount As Integer
        Try
            sqlDa = New OleDbCommandBuilder(mdbAdapter)
            '選択
            sql = "SELECT * FROM ホスト取込項目情報" & ";"
            sqlCommand = New OleDbCommand(sql, mdbDatabase.mConnection)
            'データアダプタのコマンドプロパティに作成
            mdbAdapter.SelectCommand = sqlCommand
            'データアダプタを使用してテーブルへ接続
            mdbAdapter.Fill(mdbDataSet, "ホスト取込項目情報")
            'データテーブルのデータを取得
            mdbDataTable = mdbDataSet.Tables("ホスト取込項目情報")
            'レコードの追加
            For wCount = 0 To sqlDT.Rows.Count - 1 Step 1
                mdbDataRow = mdbDataTable.NewRow()
                mdbDataRow("レイアウト番号") = GetInteger(sqlDT.Rows(wCount)("レイアウト番号"))
                mdbDataRow("項目コード") = GetString(sqlDT.Rows(wCount)("項目コード"))
                ' The type detail code follows the same "NULL" marker rule, so a text value of
                ' "null" in any case is also stored as DBNull.
                If GetString(sqlDT.Rows(wCount)("型詳細コード"), "NULL") <> "NULL" Then
                    mdbDataRow("型詳細コード") = GetString(sqlDT.Rows(wCount)("型詳細コード"))
                Else
                    mdbDataRow("型詳細コード") = DBNull.Value
                End If
                ' A start position or digit count equal to Integer.MinValue is stored as DBNull,
                ' so it is never kept as a large negative position or length.
                If GetInteger(sqlDT.Rows(wCount)("開始位置")) <> Integer.MinValue Then
                    mdbDataRow("開始位置") = GetInteger(sqlDT.Rows(wCount)("開始位置"))
                Else
                    mdbDataRow("開始位置") = DBNull.Value
                End If
                If GetInteger(sqlDT.Rows(wCount)("桁数")) <> Integer.MinValue Then
                    mdbDataRow("桁数") = GetInteger(sqlDT.Rows(wCount)("桁数"))
                Else
                    mdbDataRow("桁数") = DBNull.Value
                End If
                ' The flag text uses the same case-insensitive "NULL" check as the other text
                ' columns.
                If GetString(sqlDT.Rows(wCount)("フラグ事項"), "NULL") <> "NULL" Then
                    mdbDataRow("フラグ事項") = GetString(sqlDT.Rows(wCount)("フラグ事項"))
                Else
                    mdbDataRow("フラグ事項") = DBNull.Value
                End If
                If GetDate(sqlDT.Rows(wCount)("UpdateTime")) <> Date.MinValue Then
                    mdbDataRow("UpdateTime") = GetDate(sqlDT.Rows(wCount)("UpdateTime"))
                Else
                    mdbDataRow("UpdateTime") = DBNull.Value
                End If
                If GetString(sqlDT.Rows(wCount)("UpdateUser"), "NULL") <> "NULL" Then
                    mdbDataRow("UpdateUser") = GetString(sqlDT.Rows(wCount)("UpdateUser"))
                Else
                    mdbDataRow("UpdateUser") = DBNull.Value
                End If

                mdbDataTable.Rows.Add(mdbDataRow)
            Next
            'データベースの更新
            myResultCount = mdbAdapter.Update(mdbDataSet, "ホスト取込項目情報")
            sqlCommand.Dispose()
            sqlDa.Dispose()
            ' The item table is cleared from the shared data set just as the setting table is, so
            ' later fills start empty.
            mdbDataSet.Tables("ホスト取込項目情報").Clear()
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If sqlCommand IsNot Nothing Then sqlCommand.Dispose()
            If sqlDa IsNot Nothing Then sqlDa.Dispose()
            If mdbDataSet.Tables.Contains("ホスト取込項目情報") Then mdbDataSet.Tables("ホスト取込項目情報").Clear()
            Return False
        End Try
        Return True
    End Function
#End Region
End Class
