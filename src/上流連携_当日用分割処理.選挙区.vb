' Copies master data from the main database (AppGlobal.DB) into the work Access database, using
' the shared adapter mdbAdapter, data set mdbDataSet, fields mdbDataTable and mdbDataRow, and
' connection mdbDatabase.mConnection. Each export reads the whole source table into memory and
' fills the same-named work table into mdbDataSet to get its schema. It then appends one new row
' per source row and pushes them with Update through a command builder. Last, it clears that data
' set table so the next export can reuse the shared objects. Helpers build an election-ID filter,
' save divide defaults, delete temporary database files and cut down the elector book in the work
' database.
Option Compare Text
Option Explicit On
Option Strict On

Imports ExcelCreator
Imports System
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

    '分割エディタDB用

    ''' <summary>
    ''' Copies every TORMEDEX row from the main database into the work database. Returns False if the
    ''' main database is missing or any step fails.
    ''' </summary>
    Private Function exportTORMEDEX(ByVal wExeDate As Date, ByVal wExeID As String) As Boolean
        ' Both guards return False before the work database is touched, so no partial copy is left
        ' behind when the main database is unavailable.
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated() = False Then Return False

        Dim natvals As Integer
        Dim sql As String
        Dim sqlSrc As String
        Dim mysqlcmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim mysqlbld As System.Data.OleDb.OleDbCommandBuilder = Nothing
        Dim dt As DataTable = Nothing

        '全体対象(PMN「区分管理」)データテーブル取得
        sqlSrc = "SELECT * FROM [TORMEDEX]"
        sqlSrc += "  ;"
        Try
            dt = AppGlobal.DB.GetDataTable(sqlSrc)
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "SENCOMテーブルの情報取得中にエラーが発生しました。", ex, sqlSrc)
            ' dt is only assigned once GetDataTable returns, so after an exception it is normally
            ' still Nothing; the check keeps disposal from failing in that case.
            If dt Is Nothing = False Then
                dt.Dispose()
                dt = Nothing
            End If
            Return False
        End Try

        'SQL文
        Try
            '空のデータセットを作る
            mysqlbld = New OleDbCommandBuilder(mdbAdapter)
            sql = "SELECT * FROM TORMEDEX;"
            mysqlcmd = New OleDbCommand(sql, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = mysqlcmd
            ' Fill loads rows already in the work table as Unchanged, so the later Update sends
            ' only the rows added in the loop below as inserts.
            mdbAdapter.Fill(mdbDataSet, "TORMEDEX")

            ' mdbDataTable and mdbDataRow are class-level fields that every export method reuses,
            ' so these exports must not run at the same time.
            mdbDataTable = mdbDataSet.Tables("TORMEDEX")

            Dim intCnt As Integer
            ' An empty source table skips the loop; Update then writes nothing and the function
            ' still returns True.
            For intCnt = 0 To dt.Rows.Count - 1
                '新しいレコードを作成する
                mdbDataRow = mdbDataTable.NewRow()

                mdbDataRow("c_id") = Me.GetString(dt.Rows(intCnt).Item("c_id"))
                mdbDataRow("c_key") = Me.GetString(dt.Rows(intCnt).Item("c_key"))
                mdbDataRow("c_skey") = Me.GetString(dt.Rows(intCnt).Item("c_skey"))
                ' Each nullable column is checked against the marker "NULL", passed as GetString's
                ' second argument; when they match, DBNull is stored instead of text. Because
                ' Option Compare Text is on, this comparison ignores case, so a stored value of
                ' "null" also becomes DBNull.
                If Me.GetString(dt.Rows(intCnt).Item("c_data"), "NULL") <> "NULL" Then
                    mdbDataRow("c_data") = Me.GetString(dt.Rows(intCnt).Item("c_data"))
                Else
                    mdbDataRow("c_data") = System.DBNull.Value
                End If
                If Me.GetString(dt.Rows(intCnt).Item("c_wk"), "NULL") <> "NULL" Then
                    mdbDataRow("c_wk") = Me.GetString(dt.Rows(intCnt).Item("c_wk"))
                Else
                    mdbDataRow("c_wk") = System.DBNull.Value
                End If
                If Me.GetString(dt.Rows(intCnt).Item("c_swk"), "NULL") <> "NULL" Then
                    mdbDataRow("c_swk") = Me.GetString(dt.Rows(intCnt).Item("c_swk"))
                Else
                    mdbDataRow("c_swk") = System.DBNull.Value
                End If
                If Me.GetString(dt.Rows(intCnt).Item("c_ad"), "NULL") <> "NULL" Then
                    mdbDataRow("c_ad") = Me.GetString(dt.Rows(intCnt).Item("c_ad"))
                Else
                    mdbDataRow("c_ad") = System.DBNull.Value
                End If
                If Me.GetString(dt.Rows(intCnt).Item("c_seki"), "NULL") <> "NULL" Then
                    mdbDataRow("c_seki") = Me.GetString(dt.Rows(intCnt).Item("c_seki"))
                Else
                    mdbDataRow("c_seki") = System.DBNull.Value
                End If
                If Me.GetString(dt.Rows(intCnt).Item("c_scd"), "NULL") <> "NULL" Then
                    mdbDataRow("c_scd") = Me.GetString(dt.Rows(intCnt).Item("c_scd"))
                Else
                    mdbDataRow("c_scd") = System.DBNull.Value
                End If
                If Me.GetString(dt.Rows(intCnt).Item("c_ad1"), "NULL") <> "NULL" Then
                    mdbDataRow("c_ad1") = Me.GetString(dt.Rows(intCnt).Item("c_ad1"))
                Else
                    mdbDataRow("c_ad1") = System.DBNull.Value
                End If
                If Me.GetString(dt.Rows(intCnt).Item("c_ad2"), "NULL") <> "NULL" Then
                    mdbDataRow("c_ad2") = Me.GetString(dt.Rows(intCnt).Item("c_ad2"))
                Else
                    mdbDataRow("c_ad2") = System.DBNull.Value
                End If

                '作成したレコードを追加する
                mdbDataTable.Rows.Add(mdbDataRow)
            Next
            ' Update writes each row added in the loop and returns how many rows it wrote.
            natvals = mdbAdapter.Update(mdbDataSet, "TORMEDEX")

            mysqlcmd.Dispose()
            mysqlbld.Dispose()

            'データセットの全テーブル情報を消去 
            mdbDataSet.Tables("TORMEDEX").Clear()
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If mysqlcmd Is Nothing = False Then mysqlcmd.Dispose()
            If mysqlbld Is Nothing = False Then mysqlbld.Dispose()
            ' Contains is checked because the failure may have happened before Fill created the
            ' table in the data set.
            If mdbDataSet.Tables.Contains("TORMEDEX") Then mdbDataSet.Tables("TORMEDEX").Clear()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' intTableIdx picks one of nine tables, 0 to 8, and a generic column list drives the copy. Any
    ''' other index returns False before either database is read.
    ''' </summary>
    Private Function exportConstituency(ByVal wExeDate As Date, ByVal wExeID As String, ByRef intTableIdx As Integer) As Boolean
        If AppGlobal.DB Is Nothing Then Return False
        If AppGlobal.DB.IsCreated() = False Then Return False

        Dim natvals As Integer
        Dim sql As String
        Dim mysqlcmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim mysqlbld As System.Data.OleDb.OleDbCommandBuilder = Nothing

        Dim strTablename As String = Nothing    '選挙区・受付場所・選挙区内開票区・受付可能開票区・共通投票区・投票区情報・開票区情報テーブル名
        Dim strColName() As String = Nothing    'カラム名配列

        ' Each ReDim sets the column count, and it must reserve two slots after the table's own
        ' columns. For example, case 0 uses ReDim(11), which gives 12 slots: columns 0 to 9 come
        ' from the next Select, and slots 10 and 11 hold UpdateTime and UpdateUser.
        Select Case intTableIdx
            Case 0  '投票区情報
                strTablename = "投票区情報"
                ReDim strColName(11)
            Case 1  '開票区情報
                strTablename = "開票区情報"
                ReDim strColName(6)
            Case 2  '選挙区情報
                strTablename = "選挙区情報"
                ReDim strColName(6)
            Case 3  '受付場所情報
                strTablename = "受付場所情報"
                ReDim strColName(4)
            Case 4  '選挙区内開票区情報
                strTablename = "選挙区内開票区情報"
                ReDim strColName(3)
            Case 5  '受付可能開票区情報
                strTablename = "受付可能開票区情報"
                ReDim strColName(3)
            Case 6  '行政区情報
                strTablename = "行政区情報"
                ReDim strColName(5)
            Case 7  '行政区内開票区情報
                strTablename = "行政区内開票区情報"
                ReDim strColName(3)
            Case 8  '共通投票所情報
                strTablename = "共通投票所情報"
                ReDim strColName(4)
            Case Else
                Return False
        End Select

        Dim strColType() As TypeCode = Nothing  'カラムデータ種別配列
        ReDim strColType(strColName.Length - 1)

        ' A default of True means a null source value is stored as DBNull. Key columns are set to
        ' False below, so they are always converted, even when the source value is null.
        Dim blnDefaultIsDBNull(strColName.Length - 1) As Boolean
        Dim intColIdx As Integer
        Dim intColIdxLT As Integer
        For intColIdx = 0 To strColName.Length - 1
            blnDefaultIsDBNull(intColIdx) = True
        Next

        '全体対象(PMN「区分管理」)データテーブルの
        'カラム名とカラムデータ種別と削除文生成用カラムキー値を取得
        Select Case intTableIdx
            Case 0
                strColName(0) = "投票区コード" : strColType(0) = TypeCode.String : blnDefaultIsDBNull(0) = False
                strColName(1) = "投票区名" : strColType(1) = TypeCode.String
                strColName(2) = "投票所名" : strColType(2) = TypeCode.String
                strColName(3) = "開設時間帯" : strColType(3) = TypeCode.String
                strColName(4) = "住所" : strColType(4) = TypeCode.String
                strColName(5) = "電話番号" : strColType(5) = TypeCode.String
                strColName(6) = "FAX番号" : strColType(6) = TypeCode.String
                strColName(7) = "開票区コード" : strColType(7) = TypeCode.String
                strColName(8) = "指定投票区" : strColType(8) = TypeCode.Byte
                strColName(9) = "検索時背景色" : strColType(9) = TypeCode.Int32
            Case 1
                strColName(0) = "開票区コード" : strColType(0) = TypeCode.String : blnDefaultIsDBNull(0) = False
                strColName(1) = "開票区名" : strColType(1) = TypeCode.String
                strColName(2) = "開票区略称" : strColType(2) = TypeCode.String
                strColName(3) = "PDFPath" : strColType(3) = TypeCode.String
                strColName(4) = "検索時背景色" : strColType(4) = TypeCode.Int32
            Case 2
                strColName(0) = "選挙区コード" : strColType(0) = TypeCode.String : blnDefaultIsDBNull(0) = False
                strColName(1) = "選挙種別" : strColType(1) = TypeCode.String
                strColName(2) = "選挙区名" : strColType(2) = TypeCode.String
                strColName(3) = "表示用選挙区コード" : strColType(3) = TypeCode.String
                strColName(4) = "検索時背景色" : strColType(4) = TypeCode.Int32
            Case 3
                strColName(0) = "受付場所コード" : strColType(0) = TypeCode.String : blnDefaultIsDBNull(0) = False
                strColName(1) = "受付場所名" : strColType(1) = TypeCode.String
                strColName(2) = "背景色" : strColType(2) = TypeCode.Int32
            Case 4
                strColName(0) = "選挙区コード" : strColType(0) = TypeCode.String : blnDefaultIsDBNull(0) = False
                strColName(1) = "開票区コード" : strColType(1) = TypeCode.String : blnDefaultIsDBNull(1) = False
            Case 5
                strColName(0) = "受付場所コード" : strColType(0) = TypeCode.String : blnDefaultIsDBNull(0) = False
                strColName(1) = "開票区コード" : strColType(1) = TypeCode.String : blnDefaultIsDBNull(1) = False
            Case 6
                strColName(0) = "行政区コード" : strColType(0) = TypeCode.String : blnDefaultIsDBNull(0) = False
                strColName(1) = "行政区名" : strColType(1) = TypeCode.String
                strColName(2) = "選挙管理委員長名" : strColType(2) = TypeCode.String
                strColName(3) = "検索時背景色" : strColType(3) = TypeCode.Int32
            Case 7
                strColName(0) = "行政区コード" : strColType(0) = TypeCode.String : blnDefaultIsDBNull(0) = False
                strColName(1) = "開票区コード" : strColType(1) = TypeCode.String : blnDefaultIsDBNull(1) = False
            Case 8
                strColName(0) = "共通投票所コード" : strColType(0) = TypeCode.String : blnDefaultIsDBNull(0) = False
                strColName(1) = "共通投票所名" : strColType(1) = TypeCode.String
                strColName(2) = "背景色" : strColType(2) = TypeCode.Int32
            Case Else
                Return False
        End Select

        ' These positions are computed from the array length, so UpdateTime and UpdateUser always
        ' take the last two slots. A wrong ReDim size would overwrite a named column or leave an
        ' empty name.
        strColName(strColName.Length - 2) = "UpdateTime" : strColType(strColType.Length - 2) = TypeCode.DateTime
        strColName(strColName.Length - 1) = "UpdateUser" : strColType(strColType.Length - 1) = TypeCode.String

        Dim sqlSrc As String = "SELECT * FROM [" & strTablename & "];"
        Dim dt As DataTable = Nothing
        Try
            dt = AppGlobal.DB.GetDataTable(sqlSrc)
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, strTablename & "テーブルの情報取得中にエラーが発生しました。", ex, sqlSrc)
            If dt Is Nothing = False Then
                dt.Dispose()
                dt = Nothing
            End If
            Return False
        End Try

        'SQL文
        Try
            '空のデータセットを作る
            mysqlbld = New OleDbCommandBuilder(mdbAdapter)
            ' The table name is always one of the fixed names chosen above, and brackets let the
            ' SQL take the Japanese identifiers as they are.
            sql = "SELECT * FROM [" & strTablename & "];"
            mysqlcmd = New OleDbCommand(sql, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = mysqlcmd
            mdbAdapter.Fill(mdbDataSet, strTablename)

            mdbDataTable = mdbDataSet.Tables(strTablename)

            Dim intCnt As Integer
            For intCnt = 0 To dt.Rows.Count - 1
                '新しいレコードを作成する
                mdbDataRow = mdbDataTable.NewRow()

                For intColIdxLT = 0 To strColName.Length - 1
                    ' For example, a null 投票区名 (default True) is written as DBNull, while a null
                    ' 投票区コード (default False) still goes through GetString.
                    If Information.IsDBNull(dt.Rows(intCnt).Item(strColName(intColIdxLT))) = False Or blnDefaultIsDBNull(intColIdxLT) = False Then
                        ' Int32 columns such as 検索時背景色 have no Case of their own, so they go
                        ' through Case Else and are assigned as strings from GetString.
                        Select Case strColType(intColIdxLT)
                            Case TypeCode.String
                                mdbDataRow(strColName(intColIdxLT)) = Me.GetString(dt.Rows(intCnt).Item(strColName(intColIdxLT)))
                            Case TypeCode.DateTime
                                mdbDataRow(strColName(intColIdxLT)) = Me.GetDate(dt.Rows(intCnt).Item(strColName(intColIdxLT)))
                            Case TypeCode.UInt32
                                mdbDataRow(strColName(intColIdxLT)) = Me.GetInteger(dt.Rows(intCnt).Item(strColName(intColIdxLT)))
                            Case TypeCode.Byte
                                ' CByte throws an OverflowException for values outside 0 to 255.
                                ' The outer Catch handles it, and the whole table copy returns
                                ' False.
                                mdbDataRow(strColName(intColIdxLT)) = CByte(Me.GetInteger(dt.Rows(intCnt).Item(strColName(intColIdxLT)), 0))
                            Case Else
                                mdbDataRow(strColName(intColIdxLT)) = Me.GetString(dt.Rows(intCnt).Item(strColName(intColIdxLT)))
                        End Select
                    Else
                        mdbDataRow(strColName(intColIdxLT)) = System.DBNull.Value
                    End If
                Next

                '作成したレコードを追加する
                mdbDataTable.Rows.Add(mdbDataRow)
            Next
            natvals = mdbAdapter.Update(mdbDataSet, strTablename)

            mysqlcmd.Dispose()
            mysqlbld.Dispose()

            'データセットの全テーブル情報を消去 
            mdbDataSet.Tables(strTablename).Clear()

            strColName = Nothing
            strColType = Nothing
            blnDefaultIsDBNull = Nothing
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            If mysqlcmd Is Nothing = False Then mysqlcmd.Dispose()
            If mysqlbld Is Nothing = False Then mysqlbld.Dispose()
            If mdbDataSet.Tables.Contains(strTablename) Then mdbDataSet.Tables(strTablename).Clear()
            If dt Is Nothing = False Then
                dt.Dispose()
                dt = Nothing
            End If
            Return False
        End Try
        ' On success the source table is disposed here; the Catch path disposes it before
        ' returning.
        If dt Is Nothing = False Then
            dt.Dispose()
            dt = Nothing
        End If

        Return True
    End Function

    ''' <summary>
    ''' DBNull gives intErrorValue. Text that parses as a Boolean gives 1 or 0. Any other text is
    ''' parsed as an integer, through AppGlobal.Format when it is set. For example, "True" gives 1,
    ''' "5" gives 5 (it is not limited to 0 or 1), and "abc" gives intErrorValue.
    ''' </summary>
    Private Function GetBit(ByRef objValue As Object, ByRef intErrorValue As Integer) As Integer
        If IsDBNull(objValue) = True Then Return intErrorValue

        Dim blnValue As Boolean
        If Boolean.TryParse(objValue.ToString(), blnValue) = True Then
            If blnValue = True Then Return 1
            Return 0
        End If

        Dim intValue As Integer = intErrorValue
        If AppGlobal.Format Is Nothing Then
            '書式情報がなければそのまま変換
            If Integer.TryParse(objValue.ToString(), intValue) = False Then
                intValue = intErrorValue
            End If
        Else
            '書式情報があれば書式に合わせて変換
            If AppGlobal.Format.TryParseInteger(objValue.ToString(), intValue) = False Then
                intValue = intErrorValue
            End If
        End If
        Return intValue
    End Function
    ''' <summary>
    ''' Integer.MinValue is the default error sentinel, so callers can tell a failed parse from a
    ''' real 0 or 1.
    ''' </summary>
    Private Function GetBit(ByRef objValue As Object) As Integer
        Return GetBit(objValue, Integer.MinValue)
    End Function

    '選挙ID指定
    Private Function getSqlStrWhereElecIDList(ByVal wExeDate As Date) As String
        Dim intIdCnt As Integer
        Dim intElecCnt As Integer
        Dim idwork() As String = {}
        Dim wMaxIDcnt As Integer = -1
        For intIdCnt = 0 To mElection.Length - 1
            ' Date equality compares the full value, so an ExecuteDay with a time part does not
            ' match a date-only wExeDate.
            If wExeDate = mElection(intIdCnt).ExecuteDay And mElection(intIdCnt).ID <> 0 Then
                wMaxIDcnt = wMaxIDcnt + 1
                ' The array grows by one for each matching election, and wMaxIDcnt stays equal to
                ' its upper bound.
                ReDim Preserve idwork(wMaxIDcnt)
                idwork(wMaxIDcnt) = CStr(mElection(intIdCnt).ID)
            End If
        Next
        Select Case wMaxIDcnt
            Case -1
                getSqlStrWhereElecIDList = "選挙ID > 0 AND 選挙ID < 0"
            Case Else
                getSqlStrWhereElecIDList = "選挙ID = " & idwork(0)
                For intElecCnt = 1 To wMaxIDcnt
                    getSqlStrWhereElecIDList = getSqlStrWhereElecIDList & " OR 選挙ID = " & idwork(intElecCnt)
                Next
        End Select
    End Function

    '管理データ保存関数
    Private Function saveParamGlobal() As Boolean

        'DB分割(総合)
        AppGlobal.System.DivideDefaultAll = AllVoteCheckBox.Checked

        '名前(PMDB)
        AppGlobal.System.DivideDefaultName1 = PrmDBNameTextbox.Text

        'システム管理テーブルへ格納
        AppGlobal.System.SaveDivideDefault(AppGlobal.DB)
        Return True
    End Function

    '一時MDB出力用
    Private Function deleteWorkDB() As Boolean
        ' The paths are the base and work databases in the application directory, numbered by
        ' mBaseDbcnt and mWorkDbcnt, along with their .ldb lock files.
        Dim wtmpMDB As String
        Dim wtmpMDBl As String
        Dim wtmpMDBw As String
        Dim wtmpMDBlw As String

        wtmpMDB = My.Application.Info.DirectoryPath & "\distbase" & mBaseDbcnt & ".mdb"
        wtmpMDBl = My.Application.Info.DirectoryPath & "\distbase" & mBaseDbcnt & ".ldb"
        wtmpMDBw = My.Application.Info.DirectoryPath & "\distwork" & mWorkDbcnt & ".mdb"
        wtmpMDBlw = My.Application.Info.DirectoryPath & "\distwork" & mWorkDbcnt & ".ldb"

        ' On Error Resume Next skips any file that cannot be deleted, for example while it is
        ' still open, so the function always returns True whatever is left on disk.
        On Error Resume Next
        If File.Exists(wtmpMDB) Then Kill(wtmpMDB)
        If File.Exists(wtmpMDBl) Then Kill(wtmpMDBl)
        If File.Exists(wtmpMDBw) Then Kill(wtmpMDBw)
        If File.Exists(wtmpMDBlw) Then Kill(wtmpMDBlw)

        Return True
    End Function

    '選挙人台帳間引き
    Private Function thinoutElectorbook(ByVal wMDBListVot As String, ByRef ElectorbookCnt As Integer) As Boolean

        Dim wStr As String
        Try
            '選挙人台帳事前整理
            Dim ColName() As String
            Dim ColData() As String
            Dim ColType() As Integer
            Dim wColName As String
            Dim wColData As String
            Dim i As Integer
            Dim CmdUP As OleDb.OleDbCommand
            CmdUP = New OleDb.OleDbCommand

            wStr = "DELETE FROM 選挙人台帳 "
            ' The target code is embedded in the SQL text through GetSqlStringValue rather than as
            ' a parameter.
            wStr = wStr & " WHERE  投票区コード <> " & GetSqlStringValue(wMDBListVot)
            wStr = wStr & "  ;"
            CmdUP.CommandText = wStr
            CmdUP.Connection = mdbDatabase.mConnection
            ' The DELETE must run before the count, so ElectorbookCnt reflects only the rows kept
            ' for wMDBListVot.
            CmdUP.ExecuteNonQuery()
            CmdUP.Dispose()
            Dim rstmpMDB As OleDbDataReader
            Dim wCommand As New OleDb.OleDbCommand

            wStr = "SELECT COUNT(*) AS 件数 FROM 選挙人台帳;"
            wCommand.CommandText = wStr
            wCommand.Connection = mdbDatabase.mConnection
            rstmpMDB = wCommand.ExecuteReader()
            ' COUNT(*) always returns exactly one row, so Read succeeds and an emptied table gives
            ' 0.
            rstmpMDB.Read()
            ElectorbookCnt = GetInteger(rstmpMDB("件数"))
            rstmpMDB.Close()
            wCommand.Dispose()
        Catch ex As Exception
            ' Any failure in the delete or the count is reported, and the function returns False;
            ' the value of ElectorbookCnt is then not reliable.
            Call ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try
        Return True
    End Function
End Class
