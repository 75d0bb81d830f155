Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

#Region " 執行データベースの作成 "

    ''' <summary>
    ''' 構成情報のテーブル(exportConstituency の添字順)
    ''' </summary>
    Private ReadOnly cConstituencyTables() As String = _
        {"投票区情報", "開票区情報", "選挙区情報", "受付場所情報", "選挙区内開票区情報", _
         "受付可能開票区情報", "行政区情報", "行政区内開票区情報", "共通投票所情報"}

    ''' <summary>
    ''' 作業用の元データベース(distbase)を作成し、投票区に依らないテーブルを出力する
    ''' </summary>
    ''' <returns>成功:True 失敗:False</returns>
    ''' <remarks>
    ''' The base is a copy of the main file (an empty Jet file filled from the server for SQL Server), so
    ''' tables this screen does not handle reach every district as they are. Every listed table is emptied
    ''' first, because the export functions append; the checked ones are then refilled for the execution
    ''' date. The elector tables are left to S_expansionDataBase.
    ''' </remarks>
    Private Function S_createDataBase() As Boolean

        ' The execution date is the combo text converted by ToGG. If CDate cannot read the result
        ' it throws here, before the Try, so the caller receives the exception.
        Dim wExeDate As Date = CDate(AppGlobal.Format.ToGG(ExecuteDateCombobox.Text))
        ' The selected item's Code holds comma-separated fields and the execution ID is the second
        ' one: a Code of "A,B" gives "B", and a Code with no comma throws
        ' IndexOutOfRangeException.
        Dim wExeID As String = CType(ExecuteDateCombobox.SelectedItem, CodeItemString).Code.Split(","c)(1)
        Dim wResult As Boolean = True
        Dim wSql As String = String.Empty

        ' The counter gives each run a new file name (distbase1.mdb, distbase2.mdb and so on).
        ' S_expansionDataBase rebuilds the same name from mBaseDbcnt, so it must run after this
        ' call and before the next one.
        mBaseDbcnt += 1
        Dim wBaseMdb As String = My.Application.Info.DirectoryPath & "\distbase" & mBaseDbcnt & ".mdb"

        mdbDatabase = New clsOperateMDB
        Try
            If IO.File.Exists(wBaseMdb) Then IO.File.Delete(wBaseMdb)

            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                Dim wCatalog As Object = CreateObject("ADOX.Catalog")
                ' For SQL Server there is no local file to copy, so ADOX creates an empty Jet
                ' file; its connection is closed so that OpenConnection can open the file next.
                wCatalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & wBaseMdb)
                wCatalog.ActiveConnection.Close()
            Else
                ' Otherwise the first alive MDB is copied whole, so its tables, data and password
                ' come with it.
                IO.File.Copy(AppGlobal.DB.GetConnectionStringMdb(AppGlobal.DB.GetAliveIndex(0), False).DataSource, wBaseMdb, True)
            End If

            If Not mdbDatabase.OpenConnection(wBaseMdb, getBasePassword()) Then
                Throw New ApplicationException(mdbDatabase.ErrorMessage)
            End If

            Dim wCmd As New OleDb.OleDbCommand(String.Empty, mdbDatabase.mConnection)
            wCmd.CommandTimeout = 0

            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                'サーバーのテーブルを作業用データベースへ作成する(一覧のテーブルは列のみ)
                Dim wServerTables As DataTable
                AppGlobal.DB.OpenConnection(False)
                Try
                    wServerTables = AppGlobal.DB.GetConnection.GetSchema("Tables", New String() {Nothing, Nothing, Nothing, "BASE TABLE"})
                Finally
                    AppGlobal.DB.CloseConnection(False)
                End Try
                For Each wRow As DataRow In wServerTables.Rows
                    Dim wName As String = wRow("TABLE_NAME").ToString
                    ' SELECT INTO creates each server base table in the work file with its rows.
                    ' For tables in tableName, WHERE 1 = 0 copies only the columns, because the
                    ' exports refill them.
                    wSql = "SELECT * INTO [" & wName & "] FROM" & AppGlobal.DB.ConcatDatabaseName(wName)
                    If tableName.Contains(wName, StringComparer.OrdinalIgnoreCase) Then wSql &= " WHERE 1 = 0"
                    wCmd.CommandText = wSql
                    wCmd.ExecuteNonQuery()
                Next
            End If

            '一覧のテーブルを空にする
            Dim wBaseTables As List(Of String) = getMdbTables()
            ' getMdbTables returns upper-case names, so each listed name is upper-cased before the
            ' check; listed tables that are missing from the file are skipped.
            For Each wName As String In tableName
                If wBaseTables.Contains(wName.ToUpper) Then
                    wSql = "DELETE FROM [" & wName & "]"
                    wCmd.CommandText = wSql
                    wCmd.ExecuteNonQuery()
                End If
            Next
            ' 前日補正情報 always ends up empty: an existing one is cleared, and a missing one is
            ' created with the fixed column set.
            If wBaseTables.Contains("前日補正情報") Then
                wSql = "DELETE FROM [前日補正情報]"
            Else
                wSql = "CREATE TABLE [前日補正情報] ([ID] TEXT(2), [項目1] TEXT(255), [項目2] TEXT(255), [項目3] TEXT(255), [UpdateTime] DATETIME, [UpdateUser] TEXT(50))"
            End If
            wCmd.CommandText = wSql
            wCmd.ExecuteNonQuery()
            wCmd.Dispose()
        Catch ex As Exception
            ' wSql holds the last statement built, so the dialog shows the one that failed; it is
            ' empty if the failure came before any SQL, such as during the file copy or the open.
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex, wSql)
            mdbDatabase.Dispose()
            Return False
        End Try

        '選択されたテーブルを出力する(前日補正は投票区別のテーブルのみ)
        If ChkRevision.CheckState = CheckState.Unchecked Then
            ' When the revision checkbox is checked this loop does not run and the work file keeps
            ' only the emptied tables; S_expansionDataBase then adds the district and revision
            ' data.
            For wRow As Integer = 0 To TableSelectDGV.Rows.Count - 1
                If Not CBool(TableSelectDGV.Rows(wRow).Cells("chSelectTable").Value) Then Continue For

                Select Case CStr(TableSelectDGV.Rows(wRow).Cells("col_TableName").Value)
                    Case "KEN_ADD" : wResult = S_exportKEN_add(wExeDate, wExeID)
                    Case "KEN_ADD2" : wResult = S_exportKEN_add2(wExeDate, wExeID)
                    Case "選挙情報" : wResult = exportElectionInfo(wExeDate, wExeID)
                    Case "投票者数情報" : wResult = exportVoterCount(wExeDate, wExeID)
                    Case "投票録情報" : wResult = exportVoteRec(wExeDate, wExeID)
                    Case "投票立会人情報" : wResult = exportVoteRefer(wExeDate, wExeID)
                    Case "投票録集計情報" : wResult = exportVoteSum(wExeDate, wExeID)
                    Case "投票録投票者情報" : wResult = exportVotePerson(wExeDate, wExeID)
                    Case "ユーザー情報" : wResult = exportUserInfo(wExeDate, wExeID)
                    Case "グループ情報" : wResult = exportGroupInfo(wExeDate, wExeID)
                    Case "汎用マスタ" : wResult = exportCommMaster(wExeDate, wExeID)
                    Case "ホスト取込設定情報" : wResult = exportHostImportSet(wExeDate, wExeID)
                    Case "ホスト取込項目情報" : wResult = exportHostImportItem(wExeDate, wExeID)
                    Case "ホスト連携情報" : wResult = exportHostLinkInfo(wExeDate, wExeID)
                    Case "ホスト転送設定情報" : wResult = exportHostExportSet(wExeDate, wExeID)
                    Case "ホスト転送項目情報" : wResult = exportHostExportItem(wExeDate, wExeID)
                    Case "外字変換マスタ" : wResult = exportWordConvertMaster(wExeDate, wExeID)
                    Case "メッセージマスタ" : wResult = exportMessageMaster(wExeDate, wExeID)
                    Case "TORMEDEX" : wResult = exportTORMEDEX(wExeDate, wExeID)
                    Case Else
                        ' Any other name is looked up in cConstituencyTables and its position
                        ' chooses the table, so 開票区情報 gives 1. A name found in neither place
                        ' exports nothing and leaves wResult True.
                        Dim wIdx As Integer = Array.IndexOf(cConstituencyTables, CStr(TableSelectDGV.Rows(wRow).Cells("col_TableName").Value))
                        If wIdx >= 0 Then wResult = exportConstituency(wExeDate, wExeID, wIdx)
                End Select
                ' The first export that returns False stops the loop, and that False is returned
                ' after the work file is closed.
                If Not wResult Then Exit For

                ' Progress runs from 4 to 58 over this loop. With 10 rows, the third gives 4 +
                ' CInt(54 * 3 / 10) = 20, and the last row gives 58, where S_expansionDataBase
                ' continues.
                ProcessingPGB.Value = 4 + CInt(54 * (wRow + 1) / TableSelectDGV.Rows.Count)
                System.Windows.Forms.Application.DoEvents()
            Next
        End If

        ' Only the connection is closed; the distbase file stays on disk as the source that
        ' S_expansionDataBase copies.
        mdbDatabase.Dispose()
        Return wResult

    End Function

    ''' <summary>
    ''' 作業用の元データベースを投票区ごとのデータベースへ展開し、投票区別のテーブルを出力する
    ''' </summary>
    ''' <param name="wMDBListPrm">作成するデータベースのファイル名</param>
    ''' <param name="wMDBListSub">作成するサブデータベースのファイル名</param>
    ''' <param name="wMDBListVot">作成する投票区番号("ALL":全投票区)</param>
    ''' <returns>成功:True 失敗:False</returns>
    Private Function S_expansionDataBase(ByVal wMDBListPrm() As String, ByVal wMDBListSub() As String, ByVal wMDBListVot() As String) As Boolean

        Dim wExeDate As Date = CDate(AppGlobal.Format.ToGG(ExecuteDateCombobox.Text))
        Dim wExeID As String = CType(ExecuteDateCombobox.SelectedItem, CodeItemString).Code.Split(","c)(1)
        Dim wBaseMdb As String = My.Application.Info.DirectoryPath & "\distbase" & mBaseDbcnt & ".mdb"
        Dim wResult As Boolean = True

        ' The arrays are parallel: entry i of wMDBListVot names the district written into file
        ' wMDBListPrm(i).
        For i As Integer = 0 To wMDBListPrm.Length - 1
            numCount = 0
            mdbDatabase = New clsOperateMDB
            Try
                ' Each district file starts as a full copy of the work file, so the tables written
                ' by S_createDataBase appear in every one.
                IO.File.Copy(wBaseMdb, wMDBListPrm(i), True)
                If Not mdbDatabase.OpenConnection(wMDBListPrm(i), getBasePassword()) Then
                    Throw New ApplicationException(mdbDatabase.ErrorMessage)
                End If
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。↓" & wMDBListPrm(i), ex)
                mdbDatabase.Dispose()
                Return False
            End Try

            ' AndAlso stops at the first export that fails, so later tables are not written to
            ' that file.
            wResult = S_exportElectorbook(wExeDate, wExeID, wMDBListVot(i)) _
                AndAlso S_exportElectorChange(wExeDate, wExeID, wMDBListVot(i)) _
                AndAlso S_exportTicketReturn(wExeDate, wExeID, wMDBListVot(i)) _
                AndAlso S_exportVoteInfo(wExeDate, wExeID, wMDBListVot(i))
            ' The extra elector table is exported only when the copied file has it.
            If wResult AndAlso getMdbTables().Contains("選挙人台帳付帯情報") Then
                wResult = S_exportElectorbookExtra(wExeDate, wExeID, wMDBListVot(i))
            End If
            If wResult AndAlso ChkRevision.CheckState = CheckState.Checked Then
                wResult = insertRevisionDB(wMDBListVot(i)) AndAlso insertRevisionPath(wMDBListPrm(i))
            End If
            ' The connection is closed before any return, so a finished or failed file is not left
            ' open.
            mdbDatabase.Dispose()
            If Not wResult Then Return False

            ' rowCountArray holds the grid rows of the district files only; the all-district file comes last.
            If i < rowCountArray.Count Then
                VoteSelectDGV.Rows(CInt(rowCountArray(i))).Cells("col_Count").Value = numCount
                VoteSelectDGV.Rows(CInt(rowCountArray(i))).Cells("col_Progress").Value = "済"
            End If
            ' Progress continues from 58 to 95. With 4 files, the second gives 58 + CInt(18.5) =
            ' 76, because CInt rounds halves to even.
            ProcessingPGB.Value = 58 + CInt(37 * (i + 1) / wMDBListPrm.Length)
            System.Windows.Forms.Application.DoEvents()
        Next

        Return True

    End Function

    ''' <summary>
    ''' 作業用データベースのパスワード(メインMDBの複写なのでメインMDBと同じ)
    ''' </summary>
    Private Function getBasePassword() As String
        ' For SQL Server the work file was created by ADOX with no password, so an empty one is
        ' used.
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then Return String.Empty
        Return AppGlobal.DB.GetMdbPassword(AppGlobal.DB.GetConnectionStringMdb(AppGlobal.DB.GetAliveIndex(0), False))
    End Function

    ''' <summary>
    ''' 開いている作業用データベースのテーブル名(大文字)
    ''' </summary>
    Private Function getMdbTables() As List(Of String)
        Dim wDT As DataTable = mdbDatabase.mConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        ' Names are upper-cased, so callers must compare against upper-case text.
        Return wDT.AsEnumerable().Select(Function(r) r("TABLE_NAME").ToString.ToUpper).ToList()
    End Function

#End Region

End Class
