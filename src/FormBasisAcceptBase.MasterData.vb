' Loads the lookup data that the voting acceptance forms rely on, and turns code columns in voter
' result tables into display text. GetMasterData fills the shared code arrays one master table at
' a time and stops at the first failure. On a failure it empties every array, or it switches to
' another database and retries the whole load. GetMasterDataWitnessName builds the witness name
' list that the current form index and terminal place call for. GetVoterVoteInfoSetNameColumns
' reads those arrays later, so it gives useful text only after a load has succeeded.
Option Compare Text
Partial Public Class FormBasisAcceptBase
    Inherits FormBasisContents

    ' 現在日時
    ' 住民基本台帳
    ' コードマスタ
    ' 投票不可能選挙マスタ
    ' 立会人マスタ
    ' ラベル出力項目
    ' 立会人登録：初期値
    Public Def立会人氏名取得受付日 As DateTime
    ' メッセージ：有効テキスト:返票
    Protected Const ENABLED_TEXT_返票済 As String = "返票"
    ' ラベルレイアウトマスタ名
    Protected LabelLayoutName As String
    ' フォームの状態
    ' システム時刻の保存
    Protected SaveSystemTime As DateTime

    ' マスタデータの取得
    Protected Sub GetMasterData(ByRef isGetWitnessData As Boolean)
        ' DBなし
        If AppGlobal.DB Is Nothing = True Then Return
        ' Answer from SwitchAliveDatabase; the load runs again only while this is Yes.
        Dim Result As System.Windows.Forms.DialogResult
        Do
            ' Holds the first error. Every later step is guarded by a check that this is still
            ' Nothing, so one failure skips all remaining queries.
            Dim myError As MessageDialogErrorException = Nothing
            ' 性別
            Dim aryEnum As System.Type = GetType(SexKind)
            ' Rebuilt from the SexKind enum on every pass, growing one slot per enum member, so a
            ' retry does not add duplicate entries.
            ReDim Mst性別(-1)
            For Each itemCodeInt As Integer In System.Enum.GetValues(aryEnum)
                ' コードデータ性別
                ReDim Preserve Mst性別(Mst性別.Length)
                ' Each item takes the enum member's name as its text and the member's integer as
                ' its code.
                Mst性別(Mst性別.Length - 1) = New CodeItemInteger(System.Enum.GetName(aryEnum, itemCodeInt), itemCodeInt)
            Next
            ' 現在日時の取得
            SaveSystemTime = DateTime.Now
            ' Local time is the fallback. For SQL Server it is replaced with the server's clock,
            ' and SaveSystemTime is taken again right after the read.
            NowDateTime = SaveSystemTime
            Dim strSQL As String = String.Empty
            Dim datCodeMaster As DataTable = Nothing
            ' Only SQL Server asks for server time; other database kinds keep the local time set
            ' above.
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                ' サーバー日付取得
                strSQL = "SELECT TOP 1 " + AppGlobal.DB.GetServerNowSql + " AS [現在日時] " +
                         "FROM TORMEDEX;"
                Try
                    ' Server time comes from a TOP 1 row of TORMEDEX, so the query returns no row
                    ' when that table is empty and the local time stays in place.
                    datCodeMaster = AppGlobal.DB.GetDataTable(strSQL)
                    If datCodeMaster.Rows.Count > 0 Then
                        ' 現在日時の保存
                        NowDateTime = GetDate(datCodeMaster.Rows(0).Item("現在日時"))
                        ' システム時刻の保存
                        SaveSystemTime = DateTime.Now
                    End If
                    ' Cleared on success so that only a failing query's text can reach the error
                    ' box at the end.
                    strSQL = String.Empty
                Catch saveEx As MessageDialogErrorException
                    myError = saveEx
                Catch ex As Exception
                    ' Unexpected exceptions are wrapped as a select error so the retry and
                    ' error-box logic always deal with a MessageDialogErrorException.
                    myError = New ExceptionDbSelect(ex.Message, ex)
                Finally
                    If datCodeMaster Is Nothing = False Then
                        ' The table is disposed and set back to Nothing, because the same variable
                        ' is reused by the later queries in this method.
                        datCodeMaster.Dispose()
                        datCodeMaster = Nothing
                    End If
                End Try
            End If
            ' 選挙執行情報の取得
            If myError Is Nothing = True Then
                Try
                    MstConstituency = New Constituency
                    ' Election data is loaded before the code masters;
                    ' GetVoterVoteInfoSetNameColumns uses this object to turn place codes into
                    ' names.
                    MstConstituency.GetData(AppGlobal.DB)
                Catch saveEx As MessageDialogErrorException
                    myError = saveEx
                Catch ex As Exception
                    myError = New ExceptionCommon(ex.Message, ex)
                End Try
            End If
            Dim strTableName As String
            Dim strColumnCode As String
            Dim strColumnData As String
            Dim strOrderby As String
            ' 投票方法マスタ
            If myError Is Nothing Then
                strTableName = "投票方法マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                ' Each call fills its array from c_key/c_data sorted by c_key and returns Nothing
                ' on success. The returned error becomes myError, which stops every later fetch.
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby,
                                                        Mst投票方法コード, strSQL)
            End If
            ' 投票事由マスタ
            If myError Is Nothing Then
                strTableName = "投票事由マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst投票事由コード, strSQL)
            End If
            ' 投票事由マスタ
            If myError Is Nothing Then
                ' The reason codes are passed through regMasterCodeItem only after a successful
                ' fetch.
                Mst投票事由コード = regMasterCodeItem(Mst投票事由コード)
            End If
            ' 請求区分マスタ
            If myError Is Nothing Then
                strTableName = "請求区分マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst請求区分コード, strSQL)
            End If
            ' 投票状態マスタ
            If myError Is Nothing Then
                strTableName = "投票状態マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst投票状態コード, strSQL)
            End If
            ' 入場券返送理由マスタ
            If myError Is Nothing Then
                strTableName = "入場券返送理由マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst入場券返送理由コード, strSQL)
            End If
            ' 入場券再発行理由マスタ
            If myError Is Nothing Then
                strTableName = "入場券再発行理由マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst入場券再発行理由コード, strSQL)
            End If
            ' 不在受理結果マスタ
            If myError Is Nothing Then
                strTableName = "不在受理結果マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst不在受理結果コード, strSQL)
            End If
            ' 代理事由マスタ
            If myError Is Nothing Then
                strTableName = "代理事由マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst代理事由コード, strSQL)
            End If
            ' 続柄コードマスタ
            If myError Is Nothing Then
                strTableName = "続柄コードマスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                ' The relationship codes are sorted by c_skey, not by their c_key code.
                strOrderby = "c_skey"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst続柄コード, strSQL)
            End If
            ' 町丁目マスタ
            If myError Is Nothing Then
                strTableName = "町丁目マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst町丁目コード, strSQL)
            End If
            ' 返票事由マスタ
            If myError Is Nothing Then
                strTableName = "返票事由マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst返票事由コード, strSQL)
            End If
            ' 拒否理由マスタ
            If myError Is Nothing Then
                strTableName = "拒否理由マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst拒否理由コード, strSQL)
            End If
            ' 不在請求者区分マスタ
            If myError Is Nothing Then
                strTableName = "不在請求者区分マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst不在請求者区分コード, strSQL)
            End If
            ' 不在交付方法マスタ
            If myError Is Nothing Then
                strTableName = "不在交付方法マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst不在交付方法コード, strSQL)
            End If
            ' 不在受理方法マスタ
            If myError Is Nothing Then
                strTableName = "不在受理方法マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst不在受理方法コード, strSQL)
            End If
            ' 受付区分マスタ
            If myError Is Nothing Then
                strTableName = "受付区分マスタ"
                strColumnCode = "c_key"
                strColumnData = "c_data"
                strOrderby = "c_key"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst受付区分コード, strSQL)
            End If
            ' 施設マスタ
            If myError Is Nothing Then
                strTableName = "施設マスタ"
                ' For facilities the code comes from c_skey, so the facility numbers compared
                ' later must match c_skey values.
                strColumnCode = "c_skey"
                strColumnData = "c_data"
                strOrderby = "c_skey"
                myError = getMasterDataCodeItemString(strTableName, strColumnCode, strColumnData, strOrderby, Mst施設コード, strSQL)
            End If
            ' 不可能選挙マスタ
            If myError Is Nothing Then
                ' Emptied before the query, so an empty table or a failure leaves zero-length
                ' arrays rather than data from an earlier load.
                ReDim Mst非実施選挙ID(-1)
                ReDim Mst非実施選挙開票区(-1)
                ' The two arrays are index-aligned: position i holds one election ID and its
                ' count-district code, sorted by ID and then by code.
                strSQL = "SELECT [CodeI]AS[選挙ID],[CodeS]AS[開票区コード] FROM [不可能選挙マスタ] " +
                         "ORDER BY [CodeI]ASC,[CodeS]ASC;"
                Try
                    datCodeMaster = AppGlobal.DB.GetDataTable(strSQL)
                    If datCodeMaster.Rows.Count > 0 Then
                        ReDim Mst非実施選挙ID(datCodeMaster.Rows.Count - 1)
                        ReDim Mst非実施選挙開票区(datCodeMaster.Rows.Count - 1)
                        For idxRow As Integer = 0 To datCodeMaster.Rows.Count - 1
                            ' Each row's election ID and district code are stored at the same
                            ' index in the two parallel arrays.
                            Mst非実施選挙ID(idxRow) = GetInteger(datCodeMaster.Rows(idxRow).Item("選挙ID"))
                            Mst非実施選挙開票区(idxRow) = GetString(datCodeMaster.Rows(idxRow).Item("開票区コード"))
                        Next
                    End If
                    strSQL = String.Empty
                Catch saveEx As MessageDialogErrorException
                    myError = saveEx
                Catch ex As Exception
                    myError = New ExceptionDbSelect(ex.Message, ex)
                Finally
                    If datCodeMaster Is Nothing = False Then
                        datCodeMaster.Dispose()
                        datCodeMaster = Nothing
                    End If
                End Try
            End If
            ' ラベルレイアウトマスタ
            If myError Is Nothing Then
                If String.IsNullOrEmpty(LabelLayoutName) = False Then
                    ' At most six layout rows are read for the current layout, in row-number
                    ' order.
                    strSQL = "SELECT TOP " + (6).ToString + " [CodeI]AS[行番号],[DataI]AS[項目ID] " +
                             "FROM [ラベルレイアウトマスタ] " +
                             "WHERE [CodeS]=" + GetSqlStringValue(LabelLayoutName) + "ORDER BY [CodeI]ASC;"
                    Try
                        datCodeMaster = AppGlobal.DB.GetDataTable(strSQL)
                        ' ReDim (6) creates seven slots, indices 0 to 6. Every slot starts as
                        ' NONE, so row numbers missing from the table print nothing.
                        ReDim Mstラベル出力項目(6)
                        ReDim Mstラベル出力項目追記(6)
                        For idxRow As Integer = 0 To Mstラベル出力項目.Length - 1
                            Mstラベル出力項目(idxRow) = LabelItem.NONE
                            Mstラベル出力項目追記(idxRow) = LabelItem.NONE
                        Next
                        ' Rows whose 行番号 falls outside 0 to 6 are skipped, and a later row with
                        ' the same 行番号 overwrites an earlier one.
                        For idxRow As Integer = 0 To datCodeMaster.Rows.Count - 1
                            Dim idxColumn As Integer = -1
                            ' A conversion failure resets only this row's slot. If the row number
                            ' itself fails to convert, idxColumn stays -1 and no slot changes.
                            Try
                                idxColumn = GetInteger(datCodeMaster.Rows(idxRow).Item("行番号"))
                                If 0 <= idxColumn And idxColumn < Mstラベル出力項目.Length Then
                                    Dim tmpI As Integer = GetInteger(datCodeMaster.Rows(idxRow).Item("項目ID"))
                                    Dim intValue As Integer = tmpI
                                    Dim intValue2 As Integer = Integer.MinValue
                                    ' Item IDs of 100 and above hold two items: hundreds give the
                                    ' extra item and the rest gives the main item. For example,
                                    ' 305 gives main 5 and extra 3. Below 100, the extra item
                                    ' stays Integer.MinValue.
                                    If 100 <= intValue Then
                                        intValue2 = intValue \ 100
                                        intValue = intValue Mod 100
                                    End If
                                    Mstラベル出力項目(idxColumn) = CType(intValue, LabelItem)
                                    Mstラベル出力項目追記(idxColumn) = CType(intValue2, LabelItem)
                                End If
                            Catch ex As Exception
                                If 0 <= idxColumn And idxColumn < Mstラベル出力項目.Length Then
                                    Mstラベル出力項目(idxColumn) = LabelItem.NONE
                                    Mstラベル出力項目追記(idxColumn) = LabelItem.NONE
                                End If
                            End Try
                        Next
                        ' Slot 0 is always the barcode with no extra item, whatever the table says
                        ' for row 0.
                        Mstラベル出力項目(0) = LabelItem.バーコード
                        Mstラベル出力項目追記(0) = LabelItem.NONE
                        strSQL = String.Empty
                    Catch saveEx As MessageDialogErrorException
                        myError = saveEx
                    Catch ex As Exception
                        myError = New ExceptionDbSelect(ex.Message, ex)
                    Finally
                        If datCodeMaster Is Nothing = False Then
                            datCodeMaster.Dispose()
                            datCodeMaster = Nothing
                        End If
                    End Try
                Else
                    ' With no layout name, both label arrays are empty rather than all NONE.
                    ReDim Mstラベル出力項目(-1)
                    ReDim Mstラベル出力項目追記(-1)
                End If
            End If
            ' True means success here: it starts True only when no query error was recorded, and
            ' the barcode and witness steps can turn it False.
            Dim hasError As Boolean = (myError Is Nothing)
            ' バーコード情報の読込
            If hasError Then hasError = GetMasterDataBarcode()
            ' 立会人情報の取得(初期値)
            If hasError Then
                ' Two default witness slots are created and the acceptance date is reset before
                ' getDefaultDataWitnessName fills them.
                ReDim Def立会人氏名(1)
                Def立会人氏名取得受付日 = DateTime.MinValue
                hasError = getDefaultDataWitnessName(DateTime.MinValue)
            End If
            ' 立会人情報の取得
            If hasError Then
                ' The witness list is loaded only when the caller asks for it.
                ' GetMasterDataWitnessName shows its own error box and returns False on failure.
                If isGetWitnessData Then
                    hasError = GetMasterDataWitnessName()
                End If
            End If
            ' エラー
            If hasError = False Then
                ' The box appears only for query errors on a database that is created. Failures
                ' from the barcode or witness steps leave myError as Nothing, so no box is shown
                ' here for them.
                If myError Is Nothing = False Then
                    If AppGlobal.DB.IsCreated Then
                        ShowErrorBox(AppGlobal.User,
                                    "マスターデータの取得中にエラーが発生しました。",
                                    myError, strSQL)
                    End If
                End If
                ' On any failure the form is marked as failed to initialise, and every loaded
                ' array is emptied so later code never sees a partial load.
                FormState = FormAcceptStateKind.INITIALIZE_ERROR
                ' 性別
                ReDim Mst性別(-1)
                ' コードデータ投票方法
                ReDim Mst投票方法コード(-1)
                ' コードデータ投票事由
                ReDim Mst投票事由コード(-1)
                ' コードデータ請求区分
                ReDim Mst請求区分コード(-1)
                ' コードデータ投票状態
                ReDim Mst投票状態コード(-1)
                ' コードデータ入場券返送理由
                ReDim Mst入場券返送理由コード(-1)
                ' コードデータ入場券再発行理由
                ReDim Mst入場券再発行理由コード(-1)
                ' コードデータ不在受理結果
                ReDim Mst不在受理結果コード(-1)
                ' コードデータ代理事由
                ReDim Mst代理事由コード(-1)
                ' コードデータ続柄
                ReDim Mst続柄コード(-1)
                ' コードデータ町丁目
                ReDim Mst町丁目コード(-1)
                ' コードデータ返票事由
                ReDim Mst返票事由コード(-1)
                ' コードデータ拒否理由
                ReDim Mst拒否理由コード(-1)
                ' コードデータ不在請求者区分
                ReDim Mst不在請求者区分コード(-1)
                ' コードデータ不在交付方法
                ReDim Mst不在交付方法コード(-1)
                ' コードデータ不在受理方法
                ReDim Mst不在受理方法コード(-1)
                ' コードデータ受付区分
                ReDim Mst受付区分コード(-1)
                ' コードデータ施設
                ReDim Mst施設コード(-1)
                ' 不可能選挙マスタ
                ReDim Mst非実施選挙ID(-1)
                ReDim Mst非実施選挙開票区(-1)
                ' The witness arrays and flag are cleared only if this call was asked to load
                ' them, so a list loaded earlier is otherwise kept.
                If isGetWitnessData Then
                    ' 立会人名簿
                    ReDim Mst立会人氏名(-1)
                    ReDim Mst立会人対象執行日(-1)
                    ReDim Mst立会人対象投票日(-1)
                    Has立会人マスタ = False
                End If
                ' ラベル出力項目
                ReDim Mstラベル出力項目(-1)
                ' Both label arrays become zero-length here, unlike the seven NONE slots a
                ' successful load sets up.
                ReDim Mstラベル出力項目追記(-1)
                ' 選挙人情報
                AppGlobal.Elector.Dispose()
            End If
            ' データベース切り替えが発生すれば、再取得
            If hasError OrElse
               Nothing Is myError OrElse
               Integer.MinValue = myError.DatabaseIndex Then
                ' The load stops after success, after a failure that recorded no query error, or
                ' after an error that names no alternative database (DatabaseIndex =
                ' Integer.MinValue).
                Exit Do
            End If
            ' The error's database index is handed to SwitchAliveDatabase; a Yes answer repeats
            ' every step from the start against the switched database.
            Result = SwitchAliveDatabase(myError.DatabaseIndex)
        Loop While Result = Windows.Forms.DialogResult.Yes
    End Sub

    ' 立会人マスタの取得(新規登録立会人)
    Public Function GetMasterDataWitnessName() As Boolean
        ' Nothing means the query succeeded; it also decides the Boolean result.
        Dim myError As MessageDialogErrorException
        ' By default the date and place come from 投票日/投票場所 and are matched against the terminal's
        ' acceptance place code.
        Dim strColumnDate() As String = {"[投票日]", "[投票場所]"}
        Dim strPlaceCode As String = AppGlobal.Terminal.AcceptPlaceCode
        ' Same-day forms keep the default columns but match the polling place code. Absentee issue
        ' and absentee acceptance forms switch to their own date and place columns. The issue test
        ' comes first, so it wins if both tests would be true.
        If FormIndexOperate.Is当日(Index) Then
            strPlaceCode = AppGlobal.Terminal.PollsCode
        ElseIf FormIndexOperate.Is不在交付(Index) Then
            strColumnDate(0) = "[不在交付日]"
            strColumnDate(1) = "[不在交付場所]"
        ElseIf FormIndexOperate.Is不在(Index) Then
            strColumnDate(0) = "[不在受理日]"
            strColumnDate(1) = "[不在受理場所]"
        End If
        ' Three sources are unioned: named witnesses from the witness table with their election
        ' date, plus witness 1 and witness 2 from vote rows that are not cancelled and belong to
        ' this place. Blank names are left out, duplicates are removed, and rows are sorted by
        ' execution date and then name.
        Dim strSQL As String = "SELECT DISTINCT i.[執行日],i.[立会人名],i.[投票日] FROM(" +
                               "SELECT DISTINCT e.[執行日],w.[立会人名],w.[投票日] " +
                               "FROM [投票立会人情報] w INNER JOIN [選挙情報] e ON w.[選挙ID]=e.[ID] " +
                               "WHERE NOT(w.[立会人名] IS NULL OR w.[立会人名]='')" +
                               " UNION SELECT DISTINCT [執行日],[投票立会人１]AS[立会人名]," +
                               strColumnDate(0) + "AS[投票日]" +
                               " FROM [投票情報] WHERE [取消日時] IS NULL AND " +
                               strColumnDate(1) + "=" + GetSqlStringValue(strPlaceCode) + " AND NOT ([投票立会人１] IS NULL OR [投票立会人１]='')" +
                               " UNION SELECT DISTINCT [執行日],[投票立会人２]AS[立会人名]," +
                               strColumnDate(0) + "AS[投票日]" +
                               " FROM [投票情報] WHERE [取消日時] IS NULL AND " +
                               strColumnDate(1) + "=" + GetSqlStringValue(strPlaceCode) + " AND NOT ([投票立会人２] IS NULL OR [投票立会人２]='')" +
                               ") i ORDER BY i.[執行日]ASC,i.[立会人名]ASC;"
        Dim datCodeMaster As DataTable = Nothing
        myError = Nothing
        Try
            datCodeMaster = AppGlobal.DB.GetDataTable(strSQL)
            If 0 < datCodeMaster.Rows.Count Then
                ' Three index-aligned arrays are built: name, execution date and vote date for
                ' each distinct row.
                ReDim Mst立会人氏名(datCodeMaster.Rows.Count - 1)
                ReDim Mst立会人対象執行日(datCodeMaster.Rows.Count - 1)
                ReDim Mst立会人対象投票日(datCodeMaster.Rows.Count - 1)
                For idxRow As Integer = 0 To datCodeMaster.Rows.Count - 1
                    Mst立会人氏名(idxRow) = GetString(datCodeMaster.Rows(idxRow).Item("立会人名"))
                    Mst立会人対象執行日(idxRow) = GetDate(datCodeMaster.Rows(idxRow).Item("執行日"))
                    Mst立会人対象投票日(idxRow) = GetDate(datCodeMaster.Rows(idxRow).Item("投票日"))
                Next
            Else
                ReDim Mst立会人氏名(-1)
                ReDim Mst立会人対象執行日(-1)
                ReDim Mst立会人対象投票日(-1)
            End If
            ' The flag is set even when no rows came back; it means the query ran, not that any
            ' witness was found.
            Has立会人マスタ = True
            strSQL = String.Empty
        Catch saveEx As MessageDialogErrorException
            myError = saveEx
        Catch ex As Exception
            myError = New ExceptionDbSelect(ex.Message, ex)
        Finally
            If datCodeMaster Is Nothing = False Then
                datCodeMaster.Dispose()
                datCodeMaster = Nothing
            End If
        End Try
        ' On failure the error is shown with the failing SQL, and the list and flag are reset, so
        ' callers see an empty list.
        If myError Is Nothing = False Then
            ShowErrorBox(AppGlobal.User,
                         "マスターデータの取得中にエラーが発生しました。",
                         myError, strSQL)
            ReDim Mst立会人氏名(-1)
            ReDim Mst立会人対象執行日(-1)
            ReDim Mst立会人対象投票日(-1)
            Has立会人マスタ = False
        End If
        Return (myError Is Nothing)
    End Function

    ' 選択行のコード取得
    Protected Function GetSelectedCodeText(ByRef cmbTarget As ControlBasisCombobox,
                 ByRef strTargetName As String, ByRef strCode As String, ByRef strText As String) As Boolean
        ' strCode is cleared first so a missing selection is caught below. strText is written only
        ' when an item is selected, otherwise it keeps the caller's value.
        strCode = String.Empty
        If 0 <= cmbTarget.SelectedIndex Then
            ' The selected item is cast to CodeItemString, so the combo box must hold only that
            ' type.
            strCode = CType(cmbTarget.SelectedItem, CodeItemString).Code
            strText = CType(cmbTarget.SelectedItem, CodeItemString).Text
        End If
        ' Both no selection and an item with an empty code count as unspecified: the message names
        ' the field, focus moves to the combo box, and the result is False.
        If strCode.Length < 1 Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未指定, strTargetName)
            cmbTarget.Select()
            Return False
        End If
        Return True
    End Function

    ' 選択行のコード取得
    Protected Function GetSelectedCode(ByRef cmbTarget As ControlBasisCombobox,
                 ByRef strTargetName As String, ByRef strCode As String) As Boolean
        ' Thin wrapper for callers that need only the code; the text is thrown away.
        Dim strText As String = ""
        Return GetSelectedCodeText(cmbTarget, strTargetName, strCode, strText)
    End Function

    ' 選挙人リストの文字列変換処理
    Protected Sub GetVoterVoteInfoSetNameColumns(ByRef datVoteInfo As DataTable, ByRef bolAllwaysAdd As Boolean)
        ' Nineteen passes, one per code column. Each pass chooses a source code column and either
        ' a code array or a place lookup, then writes names into a text column.
        For idxCodeColumn As Integer = 0 To 18
            Dim strColumnCode As String = Nothing
            Dim strColumnText As String = Nothing
            ' 選択用コードデータ
            Dim aryCodeData() As CodeItemString = Nothing
            ' ゲート施設テキスト追加
            Dim isPlacePolls As Boolean = False
            Dim isPlaceAccept As Boolean = False
            ' コードに一致するテキスト：受付区分マスタ
            Select Case idxCodeColumn
                Case 0
                    strColumnCode = "受付区分"
                    aryCodeData = Mst受付区分コード
                    ' コードに一致するテキスト：投票状態マスタ
                Case 1
                    strColumnCode = "投票状態"
                    aryCodeData = Mst投票状態コード
                    ' コードに一致するテキスト：投票事由マスタ
                Case 2
                    strColumnCode = "投票事由"
                    aryCodeData = Mst投票事由コード
                Case 3
                    strColumnCode = "投票方法"
                    aryCodeData = Mst投票方法コード
                    ' 住民記録：投票所名変換
                Case 4
                    ' Cases 4 and 5 both read 投票場所 but write different columns: 投票投票所T uses
                    ' polling place names and 投票受付場所T uses acceptance place names.
                    strColumnCode = "投票場所"
                    strColumnText = "投票投票所"
                    isPlacePolls = True
                    ' 住民記録：受付場所名
                Case 5
                    strColumnCode = "投票場所"
                    strColumnText = "投票受付場所"
                    isPlaceAccept = True
                    ' コードに一致するテキスト：請求区分マスタ
                Case 6
                    strColumnCode = "不在請求方法"
                    aryCodeData = Mst請求区分コード
                    ' コードに一致するテキスト：不在請求者区分マスタ
                Case 7
                    strColumnCode = "不在請求者区分"
                    aryCodeData = Mst不在請求者区分コード
                Case 8
                    strColumnCode = "不在交付方法"
                    aryCodeData = Mst不在交付方法コード
                Case 9
                    ' 住民記録：交付場所名
                    strColumnCode = "不在交付場所"
                    isPlaceAccept = True
                Case 10
                    strColumnCode = "不在受理方法"
                    aryCodeData = Mst不在受理方法コード
                Case 11
                    strColumnCode = "不在受理結果"
                    aryCodeData = Mst不在受理結果コード
                Case 12
                    ' 住民記録：受理場所名
                    strColumnCode = "不在受理場所"
                    isPlaceAccept = True
                Case 13
                    strColumnCode = "返票事由"
                    aryCodeData = Mst返票事由コード
                Case 14
                    strColumnCode = "拒否理由"
                    aryCodeData = Mst拒否理由コード
                Case 15
                    strColumnCode = "不在施設番号"
                    aryCodeData = Mst施設コード
                Case 16
                    strColumnCode = "投票結果"
                    ' The vote result column is decoded with the absentee acceptance result codes.
                    aryCodeData = Mst不在受理結果コード
                Case 17
                    strColumnCode = "返票受付場所"
                    strColumnText = "返票投票所"
                    isPlacePolls = True
                Case 18
                    strColumnCode = "返票受付場所"
                    strColumnText = "返票受付場所"
                    isPlaceAccept = True
            End Select
            ' コード名称取得カラム名設定
            If strColumnText Is Nothing Then
                ' The text column is the chosen name plus T; for example, 受付区分 gives 受付区分T and
                ' case 9 gives 不在交付場所T.
                strColumnText = strColumnCode + "T"
            Else
                strColumnText = strColumnText + "T"
            End If
            ' コード名称設定カラムの追加
            Dim isColumnCountable As Boolean = True
            ' When adding is not forced, an existing column with the same name is reused. When it
            ' is forced, the column must not exist yet, because DataTable.Columns.Add throws on a
            ' duplicate name.
            If bolAllwaysAdd = False Then
                For idxColumn As Integer = 0 To datVoteInfo.Columns.Count - 1
                    If datVoteInfo.Columns(idxColumn).ColumnName.Equals(strColumnText) Then
                        isColumnCountable = False
                    End If
                Next
            End If
            If isColumnCountable Then
                datVoteInfo.Columns.Add(strColumnText, Type.GetType("System.String"))
            End If
            For idxRow As Integer = 0 To datVoteInfo.Rows.Count - 1
                ' Every row starts as DBNull, so an empty code or a code with no match leaves
                ' DBNull instead of text from an earlier run.
                datVoteInfo.Rows(idxRow).Item(strColumnText) = DBNull.Value
                Dim strCode As String = Me.GetString(datVoteInfo.Rows(idxRow).Item(strColumnCode))
                If 0 < strCode.Length Then
                    ' Place lookups come first. For code arrays, a linear search takes the text of
                    ' the first item whose code matches exactly.
                    If isPlaceAccept Then
                        datVoteInfo.Rows(idxRow).Item(strColumnText) = MstConstituency.GetAcceptName(strCode)
                    ElseIf isPlacePolls Then
                        datVoteInfo.Rows(idxRow).Item(strColumnText) = MstConstituency.GetPollsName(strCode)
                    ElseIf aryCodeData Is Nothing = False Then
                        For idxCode As Integer = 0 To aryCodeData.Length - 1
                            If aryCodeData(idxCode).Code.Equals(strCode) Then
                                datVoteInfo.Rows(idxRow).Item(strColumnText) = aryCodeData(idxCode).Text
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
            aryCodeData = Nothing
        Next
        ' When the system setting is on, every occurrence of 返票 in the vote state text is replaced
        ' with the configured text. For example, 返票済 becomes that text followed by 済.
        If AppGlobal.System.ReplaceRetuen Then
            For idxRow As Integer = 0 To datVoteInfo.Rows.Count - 1
                Dim strValue As String = Me.GetString(datVoteInfo.Rows(idxRow).Item("投票状態T"))
                If 0 <= strValue.IndexOf(ENABLED_TEXT_返票済) Then
                    datVoteInfo.Rows(idxRow).Item("投票状態T") = strValue.Replace(ENABLED_TEXT_返票済,
                                                                        AppGlobal.System.ReplaceRetuenText)
                End If
            Next
        End If
    End Sub

End Class
