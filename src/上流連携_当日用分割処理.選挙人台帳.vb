' Copies one execution day's elector register rows from the application database into the
' same-named table of a separately opened mdb database, as one step of the day-of split
' processing. exportElectorbook first reads the source rows for the day into a DataTable. It then
' fills the shared mdbDataSet through the shared mdbAdapter and adds one new row per source row.
' Finally it writes them with a single Update whose INSERT text an OleDbCommandBuilder derives.
' The mdb connection, adapter, dataset, table and row fields are shared class state, so
' mdbDatabase.mConnection must be usable before this runs. Option Compare Text makes the "NULL"
' string tests below case-insensitive.
Option Compare Text

Imports Mirenia.CommonConst
Imports Mirenia.Utility
Imports Mirenia.DataBase
Imports Mirenia.TableAdapter

Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis
#Region "選挙人台帳テーブルの更新処理"
    ''' <summary>
    ''' 選挙人台帳テーブルの更新処理
    ''' </summary>
    Private Function exportElectorbook(ByVal wExeDate As Date, _
                                       ByVal wExeID As String _
                                       ) As Boolean

        ' Without a created application database there is nothing to read, so the export reports
        ' failure before any SQL is built.
        If AppGlobal.DB Is Nothing Then Return False
        ' IsCreated is checked separately because a DB object can exist before it is ready for
        ' queries.
        If Not AppGlobal.DB.IsCreated Then Return False

        ' Text of the SELECT issued against the mdb side; it is distinct from SQLSTR, which
        ' targets the source database.
        Dim odbcSQL As String                   'mdbアクセス用変数
        ' Receives the number of rows Update reports as written.
        Dim RowCount As Integer
        ' Declared outside the Try so the error box can show the exact statement that failed.
        Dim SQLSTR As String = ""
        ' Starts as Nothing so the Catch can tell whether a table was obtained before the failure.
        Dim preEXD As System.Data.DataTable = Nothing


        ' All columns are selected because the copy loop below reads each column by name; a column
        ' absent here makes the row access throw, which the second Catch reports.
        SQLSTR = "SELECT * FROM [選挙人台帳]"
        ' The date window is half-open. If wExeDate is midnight of day D, it matches rows from D
        ' 00:00 up to but excluding D+1 00:00, so every time of that day is included once. If
        ' wExeDate carries a time of day, the window starts at that time instead.
        SQLSTR &= " WHERE  [執行日] >= " & GetSqlDateTimeValue(wExeDate)
        ' Using < on the next day avoids missing rows stamped late in the day, which a <= on
        ' 23:59:59 could drop.
        SQLSTR &= " AND    [執行日] <  " & GetSqlDateTimeValue(wExeDate.AddDays(1))
        ' GetDataTable runs the statement and returns the matching rows; its result is the only
        ' input to the copy loop.
        SQLSTR &= "  ;"
        Try
            ' A failure here leaves preEXD as it was, so the Catch only disposes a table that was
            ' actually assigned.
            preEXD = AppGlobal.DB.GetDataTable(SQLSTR)
        Catch ex As Exception
            ' The user sees the message, the exception and SQLSTR, then the function returns False
            ' without touching the mdb.
            ShowErrorBox(AppGlobal.User, _
                          "選挙人台帳テーブルの情報取得中にエラーが発生しました。", ex, SQLSTR)
            ' Releases any table obtained before the failure so nothing stays referenced after the
            ' early return.
            If Not (preEXD Is Nothing) Then
                preEXD.Dispose()
                preEXD = Nothing
            End If
            ' No mdb work is attempted when the source rows could not be read.
            Return False
        End Try


        ' Declared outside the Try so the Finally can dispose it whether or not the export
        ' succeeds.
        Dim objBuilder As OleDbCommandBuilder = Nothing
        ' Declared outside the Try for the same reason as objBuilder.
        Dim accessCommand As OleDbCommand = Nothing
        Try

            ' The builder attaches to mdbAdapter and, at Update time, generates INSERT commands
            ' from the adapter's SelectCommand schema. It is created before SelectCommand is
            ' assigned because it reads that command only when Update runs.
            objBuilder = New OleDbCommandBuilder(mdbAdapter)

            Dim loopCount As Integer

            ' The whole target table is selected so its schema defines NewRow's columns and the
            ' builder's INSERT column list.
            odbcSQL = "SELECT * FROM 選挙人台帳;"
            ' The command runs on the mdb connection held by mdbDatabase, not on AppGlobal.DB.
            accessCommand = New OleDbCommand(odbcSQL, mdbDatabase.mConnection)

            '初期化
            mdbAdapter.SelectCommand = accessCommand
            ' Fill loads the existing mdb rows with state Unchanged, so the later Update sends
            ' only the rows added below. If the target rejects a duplicate key on insert, Update
            ' throws and the Catch returns False.
            mdbAdapter.Fill(mdbDataSet, "選挙人台帳")
            ' Later steps reach the filled table through the shared mdbDataTable field.
            mdbDataTable = mdbDataSet.Tables("選挙人台帳")

            ' When the day has no source rows the loop body never runs, and Update writes nothing
            ' while the function still returns True.
            For loopCount = 0 To preEXD.Rows.Count - 1
                ' NewRow gives a detached row shaped like the mdb table. It becomes part of the
                ' table, with state Added, only when Rows.Add runs at the end of the iteration.
                mdbDataRow = mdbDataTable.NewRow()
                '個人番号
                mdbDataRow("個人番号") = GetLong(preEXD.Rows(loopCount)("個人番号"))
                '名簿区分
                mdbDataRow("名簿区分") = GetString(preEXD.Rows(loopCount)("名簿区分"))
                '執行日
                mdbDataRow("執行日") = GetDate(preEXD.Rows(loopCount)("執行日"))
                '投票区コード
                mdbDataRow("投票区コード") = GetString(preEXD.Rows(loopCount)("投票区コード"))
                '簿冊番号
                If GetInteger(preEXD.Rows(loopCount)("簿冊番号")) <> Integer.MinValue Then
                    ' Reached only when GetInteger did not return Integer.MinValue, which this
                    ' code treats as the missing-value marker. The Else stores DBNull so that
                    ' sentinel never lands in the column.
                    mdbDataRow("簿冊番号") = GetInteger(preEXD.Rows(loopCount)("簿冊番号"))
                Else
                    mdbDataRow("簿冊番号") = DBNull.Value
                End If
                '頁番号
                If GetInteger(preEXD.Rows(loopCount)("頁番号")) <> Integer.MinValue Then
                    mdbDataRow("頁番号") = GetInteger(preEXD.Rows(loopCount)("頁番号"))
                Else
                    mdbDataRow("頁番号") = DBNull.Value
                End If
                '行番号
                mdbDataRow("行番号") = GetInteger(preEXD.Rows(loopCount)("行番号"))
                '性別
                mdbDataRow("性別") = GetInteger(preEXD.Rows(loopCount)("性別"))
                '登録日
                If GetInteger(preEXD.Rows(loopCount)("登録日")) <> Integer.MinValue Then
                    mdbDataRow("登録日") = GetInteger(preEXD.Rows(loopCount)("登録日"))
                Else
                    mdbDataRow("登録日") = DBNull.Value
                End If
                'バーコード
                If GetString(preEXD.Rows(loopCount)("バーコード"), "NULL") <> "NULL" Then
                    ' "NULL" is passed as GetString's fallback and then compared against, so a
                    ' missing value maps to DBNull. Under Option Compare Text, a stored text equal
                    ' to "null" in any letter case is also written as DBNull.
                    mdbDataRow("バーコード") = GetString(preEXD.Rows(loopCount)("バーコード"))
                Else
                    mdbDataRow("バーコード") = DBNull.Value
                End If
                '在外選挙人証番号
                If GetString(preEXD.Rows(loopCount)("在外選挙人証番号"), "NULL") <> "NULL" Then
                    mdbDataRow("在外選挙人証番号") = GetString(preEXD.Rows(loopCount)("在外選挙人証番号"))
                Else
                    mdbDataRow("在外選挙人証番号") = DBNull.Value
                End If
                '在外選挙人証画像パス
                If GetString(preEXD.Rows(loopCount)("在外選挙人証画像パス"), "NULL") <> "NULL" Then
                    mdbDataRow("在外選挙人証画像パス") = GetString(preEXD.Rows(loopCount)("在外選挙人証画像パス"))
                Else
                    mdbDataRow("在外選挙人証画像パス") = DBNull.Value
                End If
                '国籍区分
                If GetString(preEXD.Rows(loopCount)("国籍区分"), "NULL") <> "NULL" Then
                    mdbDataRow("国籍区分") = GetString(preEXD.Rows(loopCount)("国籍区分"))
                Else
                    mdbDataRow("国籍区分") = DBNull.Value
                End If
                '住所コード
                If GetString(preEXD.Rows(loopCount)("住所コード"), "NULL") <> "NULL" Then
                    mdbDataRow("住所コード") = GetString(preEXD.Rows(loopCount)("住所コード"))
                Else
                    mdbDataRow("住所コード") = DBNull.Value
                End If
                '世帯コード
                If GetLong(preEXD.Rows(loopCount)("世帯コード")) <> Long.MinValue Then
                    ' Long.MinValue is the missing-value marker for this 64-bit code, used the
                    ' same way as Integer.MinValue for the integer columns.
                    mdbDataRow("世帯コード") = GetLong(preEXD.Rows(loopCount)("世帯コード"))
                Else
                    mdbDataRow("世帯コード") = DBNull.Value
                End If
                '世帯主名
                If GetString(preEXD.Rows(loopCount)("世帯主名"), "NULL") <> "NULL" Then
                    mdbDataRow("世帯主名") = GetString(preEXD.Rows(loopCount)("世帯主名"))
                Else
                    mdbDataRow("世帯主名") = DBNull.Value
                End If
                '続柄コード
                If GetString(preEXD.Rows(loopCount)("続柄コード"), "NULL") <> "NULL" Then
                    mdbDataRow("続柄コード") = GetString(preEXD.Rows(loopCount)("続柄コード"))
                Else
                    mdbDataRow("続柄コード") = DBNull.Value
                End If

                'カナ氏名
                mdbDataRow("カナ氏名") = GetString(preEXD.Rows(loopCount)("カナ氏名"))
                '漢字氏名
                mdbDataRow("漢字氏名") = GetString(preEXD.Rows(loopCount)("漢字氏名"))
                '通称名
                If GetString(preEXD.Rows(loopCount)("通称名"), "NULL") <> "NULL" Then
                    mdbDataRow("通称名") = GetString(preEXD.Rows(loopCount)("通称名"))
                Else
                    mdbDataRow("通称名") = DBNull.Value
                End If
                '通称名カナ
                If GetString(preEXD.Rows(loopCount)("通称名カナ"), "NULL") <> "NULL" Then
                    mdbDataRow("通称名カナ") = GetString(preEXD.Rows(loopCount)("通称名カナ"))
                Else
                    mdbDataRow("通称名カナ") = DBNull.Value
                End If

                '生年月日
                mdbDataRow("生年月日") = GetInteger(preEXD.Rows(loopCount)("生年月日"))
                '郵便番号
                If GetString(preEXD.Rows(loopCount)("郵便番号"), "NULL") <> "NULL" Then
                    mdbDataRow("郵便番号") = GetString(preEXD.Rows(loopCount)("郵便番号"))
                Else
                    mdbDataRow("郵便番号") = DBNull.Value
                End If
                '現住所１
                mdbDataRow("現住所１") = GetString(preEXD.Rows(loopCount)("現住所１"))
                '現住所２
                If GetString(preEXD.Rows(loopCount)("現住所２"), "NULL") <> "NULL" Then
                    mdbDataRow("現住所２") = GetString(preEXD.Rows(loopCount)("現住所２"))
                Else
                    mdbDataRow("現住所２") = DBNull.Value
                End If

                '転入届出日
                If GetInteger(preEXD.Rows(loopCount)("転入届出日")) <> Integer.MinValue Then
                    ' Date-like columns such as this one are read as integers, so they follow the
                    ' Integer.MinValue rule rather than the Date.MinValue rule used for 修正日.
                    mdbDataRow("転入届出日") = GetInteger(preEXD.Rows(loopCount)("転入届出日"))
                Else
                    mdbDataRow("転入届出日") = DBNull.Value
                End If
                '転入日
                If GetInteger(preEXD.Rows(loopCount)("転入日")) <> Integer.MinValue Then
                    mdbDataRow("転入日") = GetInteger(preEXD.Rows(loopCount)("転入日"))
                Else
                    mdbDataRow("転入日") = DBNull.Value
                End If
                '前住所自治体コード
                If GetInteger(preEXD.Rows(loopCount)("前住所自治体コード")) <> Integer.MinValue Then
                    mdbDataRow("前住所自治体コード") = GetInteger(preEXD.Rows(loopCount)("前住所自治体コード"))
                Else
                    mdbDataRow("前住所自治体コード") = DBNull.Value
                End If
                '前住所郵便番号
                If GetString(preEXD.Rows(loopCount)("前住所郵便番号"), "NULL") <> "NULL" Then
                    mdbDataRow("前住所郵便番号") = GetString(preEXD.Rows(loopCount)("前住所郵便番号"))
                Else
                    mdbDataRow("前住所郵便番号") = DBNull.Value
                End If
                '前住所１
                mdbDataRow("前住所１") = GetString(preEXD.Rows(loopCount)("前住所１"))

                '前住所１
                If GetString(preEXD.Rows(loopCount)("前住所１"), "NULL") <> "NULL" Then
                    mdbDataRow("前住所１") = GetString(preEXD.Rows(loopCount)("前住所１"))
                Else
                    mdbDataRow("前住所１") = DBNull.Value
                End If

                '前住所２
                If GetString(preEXD.Rows(loopCount)("前住所２"), "NULL") <> "NULL" Then
                    mdbDataRow("前住所２") = GetString(preEXD.Rows(loopCount)("前住所２"))
                Else
                    mdbDataRow("前住所２") = DBNull.Value
                End If

                '再転入回復日
                If GetInteger(preEXD.Rows(loopCount)("再転入回復日")) <> Integer.MinValue Then
                    mdbDataRow("再転入回復日") = GetInteger(preEXD.Rows(loopCount)("再転入回復日"))
                Else
                    mdbDataRow("再転入回復日") = DBNull.Value
                End If
                '異動先自治体コード
                If GetInteger(preEXD.Rows(loopCount)("異動先自治体コード")) <> Integer.MinValue Then
                    mdbDataRow("異動先自治体コード") = GetInteger(preEXD.Rows(loopCount)("異動先自治体コード"))
                Else
                    mdbDataRow("異動先自治体コード") = DBNull.Value
                End If
                '異動先郵便番号
                If GetString(preEXD.Rows(loopCount)("異動先郵便番号"), "NULL") <> "NULL" Then
                    mdbDataRow("異動先郵便番号") = GetString(preEXD.Rows(loopCount)("異動先郵便番号"))
                Else
                    mdbDataRow("異動先郵便番号") = DBNull.Value
                End If
                '異動先住所１
                If GetString(preEXD.Rows(loopCount)("異動先住所１"), "NULL") <> "NULL" Then
                    mdbDataRow("異動先住所１") = GetString(preEXD.Rows(loopCount)("異動先住所１"))
                Else
                    mdbDataRow("異動先住所１") = DBNull.Value
                End If
                '異動先住所２
                If GetString(preEXD.Rows(loopCount)("異動先住所２"), "NULL") <> "NULL" Then
                    mdbDataRow("異動先住所２") = GetString(preEXD.Rows(loopCount)("異動先住所２"))
                Else
                    mdbDataRow("異動先住所２") = DBNull.Value
                End If

                '選挙人属性
                If GetString(preEXD.Rows(loopCount)("選挙人属性"), "NULL") <> "NULL" Then
                    mdbDataRow("選挙人属性") = GetString(preEXD.Rows(loopCount)("選挙人属性"))
                Else
                    mdbDataRow("選挙人属性") = DBNull.Value
                End If
                '在宅代理補助者氏名
                If GetString(preEXD.Rows(loopCount)("在宅代理補助者氏名"), "NULL") <> "NULL" Then
                    mdbDataRow("在宅代理補助者氏名") = GetString(preEXD.Rows(loopCount)("在宅代理補助者氏名"))
                Else
                    mdbDataRow("在宅代理補助者氏名") = DBNull.Value
                End If
                'メモ
                If GetString(preEXD.Rows(loopCount)("メモ"), "NULL") <> "NULL" Then
                    mdbDataRow("メモ") = GetString(preEXD.Rows(loopCount)("メモ"))
                Else
                    mdbDataRow("メモ") = DBNull.Value
                End If
                '特定外字フラグ
                If GetString(preEXD.Rows(loopCount)("特定外字フラグ"), "NULL") <> "NULL" Then
                    mdbDataRow("特定外字フラグ") = GetString(preEXD.Rows(loopCount)("特定外字フラグ"))
                Else
                    mdbDataRow("特定外字フラグ") = DBNull.Value
                End If
                '予備１
                If GetString(preEXD.Rows(loopCount)("予備１"), "NULL") <> "NULL" Then
                    mdbDataRow("予備１") = GetString(preEXD.Rows(loopCount)("予備１"))
                Else
                    mdbDataRow("予備１") = DBNull.Value
                End If
                '予備２
                If GetString(preEXD.Rows(loopCount)("予備２"), "NULL") <> "NULL" Then
                    mdbDataRow("予備２") = GetString(preEXD.Rows(loopCount)("予備２"))
                Else
                    mdbDataRow("予備２") = DBNull.Value
                End If
                '予備３
                If GetString(preEXD.Rows(loopCount)("予備３"), "NULL") <> "NULL" Then
                    mdbDataRow("予備３") = GetString(preEXD.Rows(loopCount)("予備３"))
                Else
                    mdbDataRow("予備３") = DBNull.Value
                End If
                '予備４
                If GetString(preEXD.Rows(loopCount)("予備４"), "NULL") <> "NULL" Then
                    mdbDataRow("予備４") = GetString(preEXD.Rows(loopCount)("予備４"))
                Else
                    mdbDataRow("予備４") = DBNull.Value
                End If
                '修正日
                If GetDate(preEXD.Rows(loopCount)("修正日")) <> Date.MinValue Then
                    ' Date.MinValue is the missing-value marker for date columns; any other value
                    ' is copied as a Date.
                    mdbDataRow("修正日") = GetDate(preEXD.Rows(loopCount)("修正日"))
                Else
                    mdbDataRow("修正日") = DBNull.Value
                End If
                '修正理由
                If GetString(preEXD.Rows(loopCount)("修正理由"), "NULL") <> "NULL" Then
                    mdbDataRow("修正理由") = GetString(preEXD.Rows(loopCount)("修正理由"))
                Else
                    mdbDataRow("修正理由") = DBNull.Value
                End If
                '資格区分
                If GetInteger(preEXD.Rows(loopCount)("資格区分")) <> Integer.MinValue Then
                    mdbDataRow("資格区分") = GetInteger(preEXD.Rows(loopCount)("資格区分"))
                Else
                    mdbDataRow("資格区分") = DBNull.Value
                End If
                ' 更新日時
                If GetDate(preEXD.Rows(loopCount)("UpdateTime")) <> Date.MinValue Then
                    ' The source row's update timestamp is carried over as is rather than replaced
                    ' with the export time, so the mdb copy keeps the original edit time.
                    mdbDataRow("UpdateTime") = GetDate(preEXD.Rows(loopCount)("UpdateTime"))
                Else
                    mdbDataRow("UpdateTime") = DBNull.Value
                End If
                ' 更新操作者ID
                If GetString(preEXD.Rows(loopCount)("UpdateUser"), "NULL") <> "NULL" Then
                    ' The operator ID is likewise copied from the source, or stored as DBNull when
                    ' absent.
                    mdbDataRow("UpdateUser") = GetString(preEXD.Rows(loopCount)("UpdateUser"))
                Else
                    mdbDataRow("UpdateUser") = DBNull.Value
                End If


                'データの追加
                mdbDataTable.Rows.Add(mdbDataRow)

            Next

            ' Update issues one builder-generated INSERT per row in Added state. A failure on any
            ' row throws into the Catch below.
            RowCount = mdbAdapter.Update(mdbDataSet, "選挙人台帳")

            ' Emptying the cached table means the next Fill into the shared mdbDataSet starts from
            ' current mdb contents instead of stacking on rows kept from this run.
            mdbDataSet.Tables("選挙人台帳").Clear()


        Catch ex As Exception
            ' Covers failures in Fill, in building rows (for example a missing column or a type
            ' the column rejects) and in Update.
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        Finally
            ' The Finally runs on both the success and the error path. It disposes only the
            ' objects created here and leaves the shared adapter, dataset and connection to their
            ' owner.
            If Not (accessCommand Is Nothing) Then
                accessCommand.Dispose()
            End If
            If Not (objBuilder Is Nothing) Then
                objBuilder.Dispose()
            End If
        End Try

        ' True means the Fill, row building and Update all finished without an exception.
        Return True

    End Function
#End Region
End Class
