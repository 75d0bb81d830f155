Option Compare Text

Imports Microsoft.Office.Interop
Imports Ionic.Zip

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

    ' オブジェクト

    ''' <summary>
    ''' Databaseの 「ユーザー情報」テーブルをエクスポートする
    ''' </summary>
    Private Function exportUserInfo(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        ' These checks return False with no error dialog, unlike the failures caught below.
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated() = False Then Return False
        Dim mySql As String
        Dim myRecCnt As Integer
        Dim mySQLCmd As OleDb.OleDbCommand = Nothing
        Dim myCmdBuilder As OleDb.OleDbCommandBuilder = Nothing

        ' ユーザー情報MDBからデータを取得する
        Dim myUserTable As DataTable = Nothing
        ' The whole central ユーザー情報 table is read into a DataTable here, and the loop below copies
        ' from it by column name.
        mySql = "SELECT * FROM [" & "ユーザー情報" & "]"
        mySql = mySql & "  ;"
        Try
            myUserTable = AppGlobal.DB.GetDataTable(mySql)
        Catch ex As Exception
            ' The error box also shows the SQL text. Nothing in the local file has been changed
            ' yet, so returning False leaves it as it was.
            MyBase.ShowErrorBox(AppGlobal.User, "ユーザー情報テーブルの情報取得中にエラーが発生しました。", ex, mySql)
            If myUserTable Is Nothing = False Then
                myUserTable.Dispose()
                myUserTable = Nothing
            End If
            Return False
        End Try

        ' ユーザー別情報MDBを更新する
        Dim loopCount As Integer
        Try

            ' A new builder is made for each export and disposed after Update, so the INSERT built
            ' for the shared adapter comes from this table's SelectCommand.
            myCmdBuilder = New OleDb.OleDbCommandBuilder(mdbAdapter)
            ' The command builder reads this SelectCommand to generate the INSERT that Update
            ' uses, so it must name the local ユーザー情報 table on the local connection.
            mySql = "SELECT * FROM " & "ユーザー情報" & ";"
            mySQLCmd = New OleDb.OleDbCommand(mySql, Me.mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = mySQLCmd
            ' Fill loads the local table's existing rows and schema, so NewRow gets the right
            ' columns. Update then inserts only the rows added below; loaded rows stay unchanged.
            mdbAdapter.Fill(mdbDataSet, "ユーザー情報")
            mdbDataTable = mdbDataSet.Tables("ユーザー情報")

            ' An empty source table adds no rows, Update sends nothing, and the method still
            ' returns True.
            For loopCount = 0 To myUserTable.Rows.Count - 1
                ' NewRow takes the local table's schema, while values are read from the source by
                ' column name; a column missing on either side throws and ends in the Catch below.
                ' ID, パスワード and グループ are copied without the NULL test, so whatever GetString
                ' returns for a missing value is stored.
                mdbDataRow = mdbDataTable.NewRow

                ' ID
                mdbDataRow("ID") = GetString(myUserTable.Rows(loopCount)("ID"))
                ' パスワード
                mdbDataRow("パスワード") = GetString(myUserTable.Rows(loopCount)("パスワード"))
                ' グループ
                mdbDataRow("グループ") = GetString(myUserTable.Rows(loopCount)("グループ"))
                ' 担当者コード
                If GetString(myUserTable.Rows(loopCount)("担当者コード"), "NULL") <> "NULL" Then
                    ' For the optional text columns GetString is given "NULL" as its fallback, and
                    ' that result is written as a real DBNull; a source text that is literally
                    ' NULL ends up null as well.
                    mdbDataRow("担当者コード") = GetString(myUserTable.Rows(loopCount)("担当者コード"))
                Else
                    mdbDataRow("担当者コード") = DBNull.Value
                End If
                ' 担当者名
                If GetString(myUserTable.Rows(loopCount)("担当者名"), "NULL") <> "NULL" Then
                    mdbDataRow("担当者名") = GetString(myUserTable.Rows(loopCount)("担当者名"))
                Else
                    mdbDataRow("担当者名") = DBNull.Value
                End If
                ' 組織コード
                If GetString(myUserTable.Rows(loopCount)("組織コード"), "NULL") <> "NULL" Then
                    mdbDataRow("組織コード") = GetString(myUserTable.Rows(loopCount)("組織コード"))
                Else
                    mdbDataRow("組織コード") = DBNull.Value
                End If
                ' 組織名
                If GetString(myUserTable.Rows(loopCount)("組織名"), "NULL") <> "NULL" Then
                    mdbDataRow("組織名") = GetString(myUserTable.Rows(loopCount)("組織名"))
                Else
                    mdbDataRow("組織名") = DBNull.Value
                End If
                ' 役職コード
                If GetString(myUserTable.Rows(loopCount)("役職コード"), "NULL") <> "NULL" Then
                    mdbDataRow("役職コード") = GetString(myUserTable.Rows(loopCount)("役職コード"))
                Else
                    mdbDataRow("役職コード") = DBNull.Value
                End If
                ' 役職名
                If GetString(myUserTable.Rows(loopCount)("役職名"), "NULL") <> "NULL" Then
                    mdbDataRow("役職名") = GetString(myUserTable.Rows(loopCount)("役職名"))
                Else
                    mdbDataRow("役職名") = DBNull.Value
                End If
                ' UpdateTime
                If GetDate(myUserTable.Rows(loopCount)("UpdateTime")) <> Nothing Then
                    ' Nothing for a Date is Date.MinValue, so a source UpdateTime that GetDate
                    ' turns into that value is stored as null rather than as year 1.
                    mdbDataRow("UpdateTime") = GetDate(myUserTable.Rows(loopCount)("UpdateTime"))
                Else
                    mdbDataRow("UpdateTime") = DBNull.Value
                End If
                ' UpdateUser
                If GetString(myUserTable.Rows(loopCount)("UpdateUser"), "NULL") <> "NULL" Then
                    mdbDataRow("UpdateUser") = GetString(myUserTable.Rows(loopCount)("UpdateUser"))
                Else
                    mdbDataRow("UpdateUser") = DBNull.Value
                End If

                ' Rows.Add marks the row as Added, which is the state Update looks for when it
                ' decides to send an INSERT.
                mdbDataTable.Rows.Add(mdbDataRow)
            Next loopCount

            ' Update sends one generated INSERT per added row through the shared adapter. No
            ' transaction is opened in this method, so if a row fails, for example on a duplicate
            ' ID, the rows sent before it stay in the local file and the error goes to the Catch.
            myRecCnt = mdbAdapter.Update(mdbDataSet, "ユーザー情報")
            ' The command and builder are disposed only after Update, because the builder supplies
            ' the INSERT during that call.
            mySQLCmd.Dispose()
            myCmdBuilder.Dispose()
            ' The DataSet is shared across exports. Clearing here, or in the Catch after an error,
            ' means the next Fill of this table starts empty.
            mdbDataSet.Tables("ユーザー情報").Clear()

        Catch ex As Exception
            ' Unlike the read failure above, this message carries no SQL text, because the failing
            ' step may be Fill, a column copy or Update.
            MyBase.ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If mySQLCmd Is Nothing = False Then mySQLCmd.Dispose()
            If myCmdBuilder Is Nothing = False Then myCmdBuilder.Dispose()
            ' The Contains check covers a failure before Fill created the table in the DataSet,
            ' where indexing by name would return Nothing.
            If mdbDataSet.Tables.Contains("ユーザー情報") Then mdbDataSet.Tables("ユーザー情報").Clear()
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Databaseの 「グループ情報」テーブルをエクスポートする
    ''' </summary>
    Private Function exportGroupInfo(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        ' These are the same guards as in the other exports: with no central database the method
        ' returns False, shows no dialog and leaves the local file unchanged.
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated() = False Then Return False
        Dim mySQLCmd As OleDb.OleDbCommand = Nothing
        Dim myInsRecNum As Integer
        Dim mySql As String

        ' グループ情報MDBを更新する
        Try

            ' Unlike the other two exports, this one copies inside the database engine with a
            ' single INSERT ... SELECT, with no DataTable, adapter or command builder.
            mySQLCmd = New OleDb.OleDbCommand
            mySQLCmd.Connection = Me.mdbDatabase.mConnection
            ' SELECT * copies by column position, so both グループ情報 tables must have the same columns
            ' in the same order. Rows are appended and existing local rows are kept.
            mySql = "INSERT INTO グループ情報 " & _
                    "SELECT * FROM" & AppGlobal.DB.ConcatDatabaseName("グループ情報")
            ' A timeout of 0 lets the copy run with no time limit.
            mySQLCmd.CommandTimeout = 0
            mySQLCmd.CommandText = mySql

            ' ExecuteNonQuery needs mdbDatabase's connection to be open already; S_createDataBase
            ' opens it before it calls any export. The inserted row count is kept in myInsRecNum.
            myInsRecNum = mySQLCmd.ExecuteNonQuery()

        Catch ex As Exception
            ' The Finally below disposes the command on both the success path and the error path.
            MyBase.ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        Finally
            If mySQLCmd IsNot Nothing Then
                mySQLCmd.Dispose()
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Databaseの 「汎用マスタ」テーブルをエクスポートする
    ''' </summary>
    Private Function exportCommMaster(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        ' The flow is the same as exportUserInfo: read the central 汎用マスタ, load the local one
        ' through the shared adapter, append copies and run Update.
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated() = False Then Return False
        Dim mySql As String
        Dim myRecCnt As Integer
        Dim mySQLCmd As OleDb.OleDbCommand = Nothing
        Dim myCmdBuilder As OleDb.OleDbCommandBuilder = Nothing

        ' 汎用マスタMDBからデータを取得する
        Dim myTable As DataTable = Nothing
        mySql = "SELECT * FROM [" & "汎用マスタ" & "]"
        mySql = mySql & "  ;"
        Try
            myTable = AppGlobal.DB.GetDataTable(mySql)
        Catch ex As Exception
            ' A read failure returns before the shared adapter or DataSet is touched.
            MyBase.ShowErrorBox(AppGlobal.User, "汎用マスタテーブルの情報取得中にエラーが発生しました。", ex, mySql)
            If myTable Is Nothing = False Then
                myTable.Dispose()
                myTable = Nothing
            End If
            Return False
        End Try

        ' ユーザー別情報MDBを更新する
        Dim loopCount As Integer
        Try

            ' As in exportUserInfo, a new builder bound to the shared adapter generates the INSERT
            ' from the SelectCommand that is set next.
            myCmdBuilder = New OleDb.OleDbCommandBuilder(mdbAdapter)
            mySql = "SELECT * FROM " & "汎用マスタ" & ";"
            mySQLCmd = New OleDb.OleDbCommand(mySql, Me.mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = mySQLCmd
            ' Fill brings in the local rows and schema so that NewRow has the local columns; these
            ' loaded rows stay Unchanged and are not sent again by Update.
            mdbAdapter.Fill(mdbDataSet, "汎用マスタ")
            mdbDataTable = mdbDataSet.Tables("汎用マスタ")

            ' An empty 汎用マスタ source adds no rows, and the method still returns True.
            For loopCount = 0 To myTable.Rows.Count - 1
                mdbDataRow = mdbDataTable.NewRow

                ' ID
                mdbDataRow("ID") = GetString(myTable.Rows(loopCount)("ID"))
                ' 設定端末
                If GetString(myTable.Rows(loopCount)("設定端末"), "NULL") <> "NULL" Then
                    mdbDataRow("設定端末") = GetString(myTable.Rows(loopCount)("設定端末"))
                Else
                    mdbDataRow("設定端末") = DBNull.Value
                End If
                ' CodeI
                If GetInteger(myTable.Rows(loopCount)("CodeI")) <> Integer.MinValue Then
                    ' An Integer.MinValue result from GetInteger is treated as a missing number,
                    ' so CodeI, and DataI below, are written as null instead of -2147483648.
                    mdbDataRow("CodeI") = GetInteger(myTable.Rows(loopCount)("CodeI"))
                Else
                    mdbDataRow("CodeI") = DBNull.Value
                End If
                ' CodeS
                If GetString(myTable.Rows(loopCount)("CodeS"), "NULL") <> "NULL" Then
                    mdbDataRow("CodeS") = GetString(myTable.Rows(loopCount)("CodeS"))
                Else
                    mdbDataRow("CodeS") = DBNull.Value
                End If
                ' DataI
                If GetInteger(myTable.Rows(loopCount)("DataI")) <> Integer.MinValue Then
                    mdbDataRow("DataI") = GetInteger(myTable.Rows(loopCount)("DataI"))
                Else
                    mdbDataRow("DataI") = DBNull.Value
                End If
                ' DataS
                If GetString(myTable.Rows(loopCount)("DataS"), "NULL") <> "NULL" Then
                    mdbDataRow("DataS") = GetString(myTable.Rows(loopCount)("DataS"))
                Else
                    mdbDataRow("DataS") = DBNull.Value
                End If
                ' DataD
                If GetDate(myTable.Rows(loopCount)("DataD")) <> Nothing Then
                    ' Comparing a Date with Nothing tests for Date.MinValue, which is stored as
                    ' null; every other DataD value is copied as GetDate returns it.
                    mdbDataRow("DataD") = GetDate(myTable.Rows(loopCount)("DataD"))
                Else
                    mdbDataRow("DataD") = DBNull.Value
                End If
                ' UpdateTime
                If GetDate(myTable.Rows(loopCount)("UpdateTime")) <> Nothing Then
                    mdbDataRow("UpdateTime") = GetDate(myTable.Rows(loopCount)("UpdateTime"))
                Else
                    mdbDataRow("UpdateTime") = DBNull.Value
                End If
                ' UpdateUser
                If GetString(myTable.Rows(loopCount)("UpdateUser"), "NULL") <> "NULL" Then
                    mdbDataRow("UpdateUser") = GetString(myTable.Rows(loopCount)("UpdateUser"))
                Else
                    mdbDataRow("UpdateUser") = DBNull.Value
                End If

                mdbDataTable.Rows.Add(mdbDataRow)
            Next loopCount

            ' Update inserts the added rows. A failure leaves rows inserted before it in place and
            ' jumps to the Catch, which clears the cached table.
            myRecCnt = mdbAdapter.Update(mdbDataSet, "汎用マスタ")
            mySQLCmd.Dispose()
            myCmdBuilder.Dispose()
            ' Clearing the cached 汎用マスタ rows means a later Fill of this table in the shared
            ' DataSet starts empty.
            mdbDataSet.Tables("汎用マスタ").Clear()

        Catch ex As Exception
            MyBase.ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If mySQLCmd Is Nothing = False Then mySQLCmd.Dispose()
            If myCmdBuilder Is Nothing = False Then myCmdBuilder.Dispose()
            If mdbDataSet.Tables.Contains("汎用マスタ") Then mdbDataSet.Tables("汎用マスタ").Clear()
            Return False
        End Try

        Return True
    End Function

End Class
