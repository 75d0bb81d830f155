' Copies every row of two tables, ホスト連携情報 and ホスト転送設定情報, from the application-wide database in
' AppGlobal.DB into same-named tables reached through this class's own OleDb adapter and
' connection. Each function reads the source table into a DataTable. It then fills the shared
' mdbDataSet with the target table's current rows, appends one new row per source row, and calls
' Update so the command builder inserts only those appended rows. The fields mdbAdapter,
' mdbDataSet, mdbDataTable and mdbDataRow are shared by both functions, so the calls must run one
' after another. Option Compare Text makes the "NULL" string checks below case-insensitive.
Option Compare Text

Imports Microsoft.office.Interop

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

#Region "ファイル作成関数"

    ''' <summary>
    '''   ホスト連携情報ファイルを作成します。
    ''' </summary>
    ''' <param name="wExeDate">作成処理を実行する日付が格納</param>
    ''' <param name="wExeID">作成処理を実行するIDが格納</param>
    ''' <returns>True:作成成功、False:作成失敗</returns>
    ''' <remarks></remarks>
    Private Function exportHostLinkInfo(ByVal wExeDate As Date, ByVal wExeID As String) _
                     As Boolean

        '初期設定
        If AppGlobal.DB Is Nothing Then Return False
        ' Without a created database connection the function fails quietly, with no error box,
        ' before any query runs.
        If AppGlobal.DB.IsCreated = False Then Return False

        Dim myReader As DataTable = Nothing
        Dim mySQL As String = Nothing
        Dim mySQLDa As String

        'ホスト連携情報のデータを取得
        mySQL = "SELECT * FROM [ホスト連携情報]"
        mySQL &= "  ;"

        Try
            ' The whole source table is loaded into memory at once, so the loop below works on a
            ' detached snapshot rather than a live reader.
            myReader = AppGlobal.DB.GetDataTable(mySQL)

        Catch ex As Exception
            Call ShowErrorBox( _
                 AppGlobal.User, _
                 "ホスト連携情報テーブルの情報取得中にエラーが発生しました。", _
                 ex, _
                 mySQL)

            ' On this path the error box has already been shown, so the function only tidies up
            ' and reports failure to the caller.
            If (myReader Is Nothing) = False Then
                myReader.Dispose()
                myReader = Nothing
            End If
            Return False
        End Try

        Dim mdbCB As System.Data.OleDb.OleDbCommandBuilder = Nothing
        Dim cmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            ' The builder attaches to the adapter now but derives its INSERT statement from
            ' whatever SelectCommand the adapter holds when Update runs, so setting SelectCommand
            ' afterwards still works.
            mdbCB = New System.Data.OleDb.OleDbCommandBuilder(Me.mdbAdapter)

            mySQLDa = "SELECT * FROM ホスト連携情報;"
            cmd = New System.Data.OleDb.OleDbCommand(mySQLDa, Me.mdbDatabase.mConnection)
            Me.mdbAdapter.SelectCommand = cmd

            ' Fill creates the target table in mdbDataSet with the target's column schema, which
            ' NewRow needs, and loads the rows already stored there as Unchanged.
            Me.mdbAdapter.Fill(mdbDataSet, "ホスト連携情報")
            mdbDataTable = Me.mdbDataSet.Tables("ホスト連携情報")

            Dim myRow As Integer     'Datareaderの行カウンタ

            ' An empty source table skips the loop, so Update writes nothing and the function
            ' still returns True.
            For myRow = 0 To myReader.Rows.Count - 1 Step 1
                mdbDataRow = mdbDataTable.NewRow

                ' The three key columns are copied through GetString without a null check, unlike
                ' the columns that follow.
                mdbDataRow.Item("c_id") = GetString(myReader.Rows(myRow).Item("c_id"))
                mdbDataRow.Item("c_key") = GetString(myReader.Rows(myRow).Item("c_key"))
                mdbDataRow.Item("c_skey") = GetString(myReader.Rows(myRow).Item("c_skey"))
                ' The "NULL" text given to GetString is compared back, so a value that reads as
                ' "NULL" is stored as DBNull rather than as that text.
                If GetString(myReader.Rows(myRow).Item("c_data"), "NULL") <> "NULL" Then
                    mdbDataRow.Item("c_data") = GetString(myReader.Rows(myRow).Item("c_data"))
                Else
                    mdbDataRow.Item("c_data") = DBNull.Value
                End If
                If GetString(myReader.Rows(myRow).Item("c_wk"), "NULL") <> "NULL" Then
                    mdbDataRow.Item("c_wk") = GetString(myReader.Rows(myRow).Item("c_wk"))
                Else
                    mdbDataRow.Item("c_wk") = DBNull.Value
                End If
                If GetString(myReader.Rows(myRow).Item("c_swk"), "NULL") <> "NULL" Then
                    mdbDataRow.Item("c_swk") = GetString(myReader.Rows(myRow).Item("c_swk"))
                Else
                    mdbDataRow.Item("c_swk") = DBNull.Value
                End If
                If GetString(myReader.Rows(myRow).Item("c_ad"), "NULL") <> "NULL" Then
                    mdbDataRow.Item("c_ad") = GetString(myReader.Rows(myRow).Item("c_ad"))
                Else
                    mdbDataRow.Item("c_ad") = DBNull.Value
                End If
                If GetString(myReader.Rows(myRow).Item("c_seki"), "NULL") <> "NULL" Then
                    mdbDataRow.Item("c_seki") = GetString(myReader.Rows(myRow).Item("c_seki"))
                Else
                    mdbDataRow.Item("c_seki") = DBNull.Value
                End If
                If GetString(myReader.Rows(myRow).Item("c_scd"), "NULL") <> "NULL" Then
                    mdbDataRow.Item("c_scd") = GetString(myReader.Rows(myRow).Item("c_scd"))
                Else
                    mdbDataRow.Item("c_scd") = DBNull.Value
                End If
                If GetString(myReader.Rows(myRow).Item("c_ad1"), "NULL") <> "NULL" Then
                    mdbDataRow.Item("c_ad1") = GetString(myReader.Rows(myRow).Item("c_ad1"))
                Else
                    mdbDataRow.Item("c_ad1") = DBNull.Value
                End If
                If GetString(myReader.Rows(myRow).Item("c_ad2"), "NULL") <> "NULL" Then
                    mdbDataRow.Item("c_ad2") = GetString(myReader.Rows(myRow).Item("c_ad2"))
                Else
                    mdbDataRow.Item("c_ad2") = DBNull.Value
                End If
                ' Appended rows have the Added state, so Update issues one builder-generated
                ' INSERT each, while the rows filled from the target stay Unchanged and are not
                ' rewritten.
                mdbDataTable.Rows.Add(mdbDataRow)
            Next myRow

            'データに変更を加えた場合
            Dim myCnt As Integer = mdbAdapter.Update(mdbDataSet, "ホスト連携情報")
            cmd.Dispose()
            ' The table is cleared after Update so that the next Fill into the shared data set
            ' does not stack new rows on rows left from this call.
            mdbCB.Dispose()
            'データセットの初期化
            mdbDataSet.Tables("ホスト連携情報").Clear()

        Catch ex As Exception
            If (cmd Is Nothing) = False Then cmd.Dispose()
            If (mdbCB Is Nothing) = False Then mdbCB.Dispose()
            ' The Contains check is needed because Fill may have thrown before the table was
            ' created in the data set, and any pending added rows are discarded here.
            If mdbDataSet.Tables.Contains("ホスト連携情報") Then mdbDataSet.Tables("ホスト連携情報").Clear()
            Call ShowErrorBox( _
                 AppGlobal.User, _
                 "作成処理中にエラーが発生しました。", _
                 ex)

            ' The caller only sees False; whether some rows were already inserted before the
            ' failure is not reported.
            Return False
        End Try

        Return True         '成功で終了

    End Function

    ''' <summary>
    '''   ホスト転送設定情報ファイルを作成します。
    ''' </summary>
    ''' <param name="wExeDate">作成処理を実行する日付が格納</param>
    ''' <param name="wExeID">作成処理を実行するIDが格納</param>
    ''' <returns>True:作成成功、False:作成失敗</returns>
    ''' <remarks></remarks>
    Private Function exportHostExportSet(ByVal wExeDate As Date, ByVal wExeID As String) _
                      As Boolean

        '初期設定
        If AppGlobal.DB Is Nothing Then Return False
        ' The checks, source read and error handling mirror exportHostLinkInfo, but this table's
        ' columns are converted by type rather than all as strings.
        If AppGlobal.DB.IsCreated = False Then Return False

        Dim myReader As DataTable = Nothing
        Dim mySQL As String = Nothing
        Dim mySQLDa As String

        'ホスト転送設定情報のデータを取得
        mySQL = "SELECT * FROM [ホスト転送設定情報]"
        mySQL &= "  ;"

        Try
            myReader = AppGlobal.DB.GetDataTable(mySQL)

        Catch ex As Exception
            Call ShowErrorBox( _
                 AppGlobal.User, _
                 "ホスト転送設定情報テーブルの情報取得中にエラーが発生しました。", _
                 ex, _
                 mySQL)

            If (myReader Is Nothing) = False Then
                myReader.Dispose()
                myReader = Nothing
            End If
            Return False
        End Try

        Dim mdbCB As System.Data.OleDb.OleDbCommandBuilder = Nothing
        Dim cmd As System.Data.OleDb.OleDbCommand = Nothing
        Try
            mdbCB = New System.Data.OleDb.OleDbCommandBuilder(Me.mdbAdapter)

            mySQLDa = "SELECT * FROM ホスト転送設定情報;"
            cmd = New System.Data.OleDb.OleDbCommand(mySQLDa, Me.mdbDatabase.mConnection)
            Me.mdbAdapter.SelectCommand = cmd

            ' The same adapter and data set are reused under a different table name, which relies
            ' on exportHostLinkInfo having cleared its own table first.
            Me.mdbAdapter.Fill(mdbDataSet, "ホスト転送設定情報")
            mdbDataTable = Me.mdbDataSet.Tables("ホスト転送設定情報")

            Dim myRow As Integer     'Datareaderの行カウンタ

            For myRow = 0 To myReader.Rows.Count - 1 Step 1
                mdbDataRow = mdbDataTable.NewRow

                ' レイアウト番号 and 項目コード are copied through GetInteger without a sentinel check, so
                ' they are always written as numbers.
                mdbDataRow.Item("レイアウト番号") = GetInteger(myReader.Rows(myRow).Item("レイアウト番号"))
                mdbDataRow.Item("項目コード") = GetInteger(myReader.Rows(myRow).Item("項目コード"))
                ' Integer.MinValue serves as the "no value" marker: a source value that GetInteger
                ' returns as Integer.MinValue is stored as DBNull.
                If GetInteger(myReader.Rows(myRow).Item("DataI")) <> Integer.MinValue Then
                    mdbDataRow.Item("DataI") = GetInteger(myReader.Rows(myRow).Item("DataI"))
                Else
                    mdbDataRow.Item("DataI") = DBNull.Value
                End If
                If GetString(myReader.Rows(myRow).Item("DataS"), "NULL") <> "NULL" Then
                    mdbDataRow.Item("DataS") = GetString(myReader.Rows(myRow).Item("DataS"))
                Else
                    mdbDataRow.Item("DataS") = DBNull.Value
                End If
                ' CDate(Nothing) is the default Date value, so a date that GetDate returns as that
                ' default is written as DBNull instead of as a real date.
                If GetDate(myReader.Rows(myRow).Item("DataD")) <> CDate(Nothing) Then
                    mdbDataRow.Item("DataD") = GetDate(myReader.Rows(myRow).Item("DataD"))
                Else
                    mdbDataRow.Item("DataD") = DBNull.Value
                End If

                If GetDate(myReader.Rows(myRow).Item("UpdateTime")) <> CDate(Nothing) Then
                    mdbDataRow.Item("UpdateTime") = GetDate(myReader.Rows(myRow).Item("UpdateTime"))
                Else
                    mdbDataRow.Item("UpdateTime") = DBNull.Value
                End If

                If GetString(myReader.Rows(myRow).Item("UpdateUser"), "NULL") <> "NULL" Then
                    mdbDataRow.Item("UpdateUser") = GetString(myReader.Rows(myRow).Item("UpdateUser"))
                Else
                    mdbDataRow.Item("UpdateUser") = DBNull.Value
                End If

                ' As in the first function, each row joins the table in the Added state and is
                ' written by the Update call after the loop.
                mdbDataTable.Rows.Add(mdbDataRow)
            Next myRow

            'データに変更を加えた場合
            Dim myCnt As Integer = mdbAdapter.Update(mdbDataSet, "ホスト転送設定情報")
            cmd.Dispose()
            mdbCB.Dispose()
            'データセットの初期化
            mdbDataSet.Tables("ホスト転送設定情報").Clear()

        Catch ex As Exception
            If (cmd Is Nothing) = False Then cmd.Dispose()
            If (mdbCB Is Nothing) = False Then mdbCB.Dispose()
            ' This clears any partly appended rows, so a later call does not resubmit them through
            ' the shared adapter.
            If mdbDataSet.Tables.Contains("ホスト転送設定情報") Then mdbDataSet.Tables("ホスト転送設定情報").Clear()
            Call ShowErrorBox( _
                 AppGlobal.User, _
                 "作成処理中にエラーが発生しました。", _
                 ex)

            Return False
        End Try

        ' True means every appended row was accepted by Update without an exception.
        Return True         '成功で終了

    End Function

#End Region
End Class
