' Builds the split-off databases from the upstream data. The button handler first checks the
' inputs and the correction dates, then stores the archive password. It then creates and fills the
' databases, optionally optimizes them, and protects each file with a password zip or encryption.
' The export functions each run one INSERT … SELECT on mdbDatabase.mConnection, copying rows from
' the DB.ConcatDatabaseName source tables. Their filters come from shared form state: the
' execution date, an optional polling-district code and the correction window. checkTable reports
' whether a table exists, choosing its schema query by the configured database kind.
Option Compare Text

Imports System.Data.OleDb
Imports System.Data.Common

Imports Mirenia.AppGlobal
Imports Mirenia.AppGlobal.Format

Partial Public Class 上流連携_当日用分割処理
    Inherits Mirenia.上流連携_Basis

#Region "変数の定義"

    'パフォーマンス測定用
#End Region

    ''' <summary>
    ''' Runs the whole export as a fixed sequence. Each stage runs only while returnValue is still
    ''' True, and the progress bar moves through 4, 58, 95, 98 and 100. Cleanup (saving parameters
    ''' and deleting the work DB) runs whether or not the export succeeded.
    ''' </summary>
    Private Sub OutputDBButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputDBButton.Click

        Dim returnValue As Boolean
        Dim workResult As Boolean
        Dim updateKey As String
        ' Starts at Integer.MinValue so that, when the correction box is unchecked, the later ">
        ' 0" test never fails the run.
        Dim revisionStart As Integer = Integer.MinValue

        Dim intCounter As Integer

        Dim hour As Integer
        Dim minute As Integer
        Dim second As Integer
        Dim resultTime As String

        returnValue = checkInputData()

        ' The row-count list is cleared on every click, so counts from an earlier run never carry
        ' over.
        rowCountArray.Clear()

        ' These arrays start with one element and are only filled by makeMDBList when the input
        ' check passed. The same three arrays then drive creation, optimization and the
        ' zip/encrypt loop.
        Dim folderName As String() = New String(0) {} ' フォルダ名
        Dim fileName As String() = New String(0) {}   ' mdbファイル名格納
        Dim key As String() = New String(0) {}
        If returnValue Then
            makeMDBList(folderName, fileName, key)
        End If

        ' DateTime.Compare returns a positive value only when the start date is later than the end
        ' date. For example, start one day after end gives 1, which blocks the run below. Equal
        ' dates give 0 and are allowed.
        If ChkRevision.CheckState = CheckState.Checked Then
            revisionStart = DateTime.Compare(CDate(Format.ToGG(TxtRevisionStart.Text)), CDate(Format.ToGG(TxtRevisionEnd.Text)))
        End If

        If revisionStart > 0 Then
            Me.ShowInformationBox(Me, "前日補正の日付を正しく入力してください。")
            returnValue = False
        End If

        ' Under any protection mode other than plain MDB, a password is required. An empty or
        ' blank-only box stops the run.
        If AppGlobal.System.UsePasswordZip <> UsePasswordZipKind.MDB And TxtZipPass.Text.Trim = "" Then
            Me.ShowInformationBox(Me, DatabaseOperateJet.SavingExt(False) & "ファイルのパスワードを入力してください。")
            returnValue = False
        ElseIf AppGlobal.System.UsePasswordZip <> UsePasswordZipKind.MDB And Not TxtZipPass.Text.Trim = "" Then
            updateKey = String.Empty
            updateKey = "UPDATE 汎用マスタ SET DataS = " & GetSqlStringValue(TxtZipPass.Text)
            updateKey &= ", UpdateTime = " & DB.GetServerNowSql & ", " & _
                                        "UpdateUser = " & GetSqlStringValue(User.UserID)

            updateKey &= " WHERE ID = " & GetSqlStringValue("WKU00") & " AND " & _
                    "CodeI = 17"                                                                                                       '#630 Add Condition

            Call sqlExecuteUpdate(updateKey)
        End If

        If returnValue Then
            ' checkCanoutput is reached only if every earlier check left returnValue True.
            returnValue = checkCanoutput(folderName, fileName)
        End If

        If Not returnValue Then
            Exit Sub
        End If

        ' SaveTestInfo is called only after all validation has passed.
        SaveTestInfo()


        '"処理件数""処理状態"の初期化
        For intCounter = 0 To VoteSelectDGV.Rows.Count - 1
            VoteSelectDGV.Rows(intCounter).Cells("col_Count").Value = String.Empty
            VoteSelectDGV.Rows(intCounter).Cells("col_Progress").Value = String.Empty
        Next intCounter

        ProglessPanel.Visible = True
        ProglessPanel.BringToFront()
        ' DoEvents lets the progress panel repaint before the long database work blocks the UI
        ' thread. Disabling the form keeps the user from clicking while work runs.
        ProcessingPGB.Value = 4
        System.Windows.Forms.Application.DoEvents()
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        returnValue = S_createDataBase()

        ProcessingPGB.Value = 58
        System.Windows.Forms.Application.DoEvents()
        ' Disabling the form and setting the wait cursor are repeated after each DoEvents, so the
        ' form stays locked during the next stage.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        If returnValue Then
            returnValue = S_expansionDataBase(folderName, fileName, key)
        End If

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        ' Optimization runs only when the box is checked and creation and expansion both
        ' succeeded.
        If OptimizedCheckBox.Checked Then
            If returnValue Then
                returnValue = optimizeDataBase(folderName, fileName)
            End If
        End If

        If AppGlobal.System.UsePasswordZip <> UsePasswordZipKind.MDB Then
            If returnValue Then
                Dim passKey As String
                passKey = String.Empty

                passKey = TxtZipPass.Text.Trim

                ' Each database path gets its protected copy named by swapping ".mdb" for ".zip"
                ' or for the extension from SavingExt(True). returnValue is overwritten on every
                ' pass, so once the loop ends it reflects only the last file handled. Answering
                ' "no" to the continue prompt ends the loop at the failed file.
                For i As Integer = 0 To folderName.Length - 1
                    Dim FilePast As String = folderName(i)
                    Dim FilePastNext As String = folderName(i).Replace(".mdb", ".zip")
                    If AppGlobal.System.UsePasswordZip = UsePasswordZipKind.PasswordZip Then
                        returnValue = ZipPassDataBase(FilePast, FilePastNext, passKey)
                    Else
                        returnValue = encryptDataBase(FilePast, FilePast.Replace(".mdb", DatabaseOperateJet.SavingExt(True)), passKey)
                    End If
                    If Not returnValue Then
                        If Not Me.ShowQuestionBox(Me, "処理を継続しますか？", True) Then
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        ProcessingPGB.Value = 95
        System.Windows.Forms.Application.DoEvents()
        ' Global parameters are saved only for a normal run, not for a correction (前日補正) run.
        If ChkRevision.CheckState = CheckState.Unchecked Then
            workResult = saveParamGlobal()
        End If
        ProcessingPGB.Value = 98
        System.Windows.Forms.Application.DoEvents()
        ' The work database is deleted whether or not the export succeeded. workResult does not
        ' affect the message chosen below.
        workResult = deleteWorkDB()

        ProcessingPGB.Value = 100
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
        If returnValue Then
            '処理時間を抽出する
            mBenchSw.Stop()
            ' TimeSpan.ToString gives "hh:mm:ss.fffffff", so fixed offsets 0, 3 and 6 pick the
            ' hours, minutes and seconds. For example, "01:02:03.4560000" becomes 1時間2分3秒.
            resultTime = mBenchSw.Elapsed.ToString()
            hour = CInt(resultTime.Substring(0, 2))
            minute = CInt(resultTime.Substring(3, 2))
            second = CInt(resultTime.Substring(6, 2))
            resultTime = CStr(String.Format("{0:#0}時間{1:#0}分{2:#0}秒", hour, minute, second))

            ' The elapsed time is shown only when benchmarking is on. Otherwise a plain completion
            ' message is shown.
            If mBenchFlg Then
                Me.ShowInformationBox(Me, "データベースを作成しました。↓↓【作成開始から完了までの経過時間】 " + resultTime)
            Else
                Me.ShowInformationBox(Me, "データベースを作成しました。")
            End If

        Else
            Me.ShowInformationBox(Me, "データベース作成中にエラーが発生した為、作成を中止しました。")
        End If
        ProglessPanel.Visible = False

        ' Clearing mIsEdit marks the form as having no unsaved edits after an export attempt,
        ' successful or not.
        mIsEdit = False
    End Sub

#Region "執行データベースへの出力処理"

    '***************************************************************************************************************

    Private Function S_exportElectorbook(ByVal wExeDate As DateTime, _
                                                ByVal wExeID As String, _
                                                ByVal tohyoKu As String) As Boolean
        ' Returns False without touching anything when the source database object is absent or not
        ' yet created. Every export below makes the same two checks.
        If DB Is Nothing Then
            Return False
        End If

        If Not DB.IsCreated Then
            Return False
        End If

        Try

            Dim aCmd As OleDb.OleDbCommand
            aCmd = New OleDb.OleDbCommand()
            aCmd.Connection = mdbDatabase.mConnection
            Dim sql As String
            Dim iResult As Integer
            ' Copies every column of 選挙人台帳 from the source database into the open output database.
            ' The target table must therefore have the same column layout.
            sql = "INSERT INTO 選挙人台帳 " & _
                  "SELECT * FROM " & DB.ConcatDatabaseName("選挙人台帳")

            ' When tohyoKu is a specific district, only that district's rows are copied. The OleDb
            ' "?" placeholder is positional and is bound by the single parameter added below; a
            ' Nothing code is sent as an empty string.
            If isAllOrCommonPolls(tohyoKu) = False Then
                sql = sql & " WHERE [投票区コード] = ?" & _
                             " AND 選挙人台帳.執行日=#" & Format.ToGG(ExecuteDateCombobox.Text) & "#"
                aCmd.Parameters.AddWithValue("@tohyoKu", If(tohyoKu, String.Empty))
            Else
                sql = sql & " WHERE 選挙人台帳.執行日 = #" & Format.ToGG(ExecuteDateCombobox.Text) & "#"
            End If

            ' For a correction run, rows are kept by UpdateTime from the start day through the
            ' whole end day. "< end + 1" means up to but not including midnight at the start of
            ' the day after the end date.
            If ChkRevision.CheckState = CheckState.Checked Then
                sql = sql & " AND 選挙人台帳.UpdateTime >= #" & Format.ToGG(TxtRevisionStart.Text) & "#"
                sql = sql & " AND 選挙人台帳.UpdateTime < #" & Format.ToGG(TxtRevisionEnd.Text) & "# +1"
            End If

            aCmd.CommandTimeout = 0
            aCmd.CommandText = sql
            iResult = aCmd.ExecuteNonQuery()

            ' Only this export stores its affected-row count in numCount. The other exports
            ' discard theirs.
            numCount = iResult

        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try

        Return True

    End Function
    '***************************************************************************************************************

    Private Function S_exportElectorChange(ByVal wExeDate As DateTime, _
                                                    ByVal wExeID As String, _
                                                    ByVal tohyoKu As String) As Boolean
        If DB Is Nothing Then
            Return False
        End If

        If Not DB.IsCreated Then
            Return False
        End If

        Try

            Dim aCmd As OleDb.OleDbCommand
            aCmd = New OleDb.OleDbCommand()
            aCmd.Connection = mdbDatabase.mConnection
            Dim sql As String
            Dim iResult As Integer

            ' Copies 選挙人異動情報 with an explicit column list and DISTINCT. Duplicate rows from the
            ' source or from the join are collapsed into one.
            sql = "INSERT INTO 選挙人異動情報"
            sql &= " SELECT DISTINCT 選挙人異動情報.個人番号,選挙人異動情報.名簿区分,選挙人異動情報.執行日,選挙人異動情報.異動事由種別,選挙人異動情報.異動事由コード"
            sql &= ",選挙人異動情報.異動届出日,選挙人異動情報.異動日,選挙人異動情報.異動処理日,選挙人異動情報.異動修正区分,選挙人異動情報.UpdateTime,選挙人異動情報.UpdateUser"

            sql = sql & " FROM " & DB.ConcatDatabaseName("選挙人異動情報")

            ' The district code lives on 選挙人台帳, so the change records are joined to it by 個人番号 to
            ' filter by [投票区コード]. Without a district filter, no join is made.
            If isAllOrCommonPolls(tohyoKu) = False Then
                sql = sql & " LEFT JOIN " & DB.ConcatDatabaseName("選挙人台帳") & " ON" & _
                      " [選挙人異動情報].個人番号 = [選挙人台帳].個人番号"
                sql = sql & " WHERE [投票区コード] = ?" & _
                            " AND 選挙人異動情報.執行日 = #" & Format.ToGG(ExecuteDateCombobox.Text) & "#"
                aCmd.Parameters.AddWithValue("@tohyoKu", If(tohyoKu, String.Empty))
            Else
                sql = sql & " WHERE 選挙人異動情報.執行日 = #" & Format.ToGG(ExecuteDateCombobox.Text) & "#"
            End If

            ' The same correction window as the ledger export is applied, but here on
            ' 選挙人異動情報.UpdateTime.
            If ChkRevision.CheckState = CheckState.Checked Then
                sql = sql & " AND 選挙人異動情報.UpdateTime >= #" & Format.ToGG(TxtRevisionStart.Text) & "#"
                sql = sql & " AND 選挙人異動情報.UpdateTime < #" & Format.ToGG(TxtRevisionEnd.Text) & "# +1"
            End If

            aCmd.CommandTimeout = 0
            aCmd.CommandText = sql
            iResult = aCmd.ExecuteNonQuery()

        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try

        Return True

    End Function
    '***************************************************************************************************************

    Private Function S_exportTicketReturn(ByVal wExeDate As DateTime, _
                                                    ByVal wExeID As String, _
                                                    ByVal tohyoKu As String) As Boolean
        If DB Is Nothing Then
            Return False
        End If

        If Not DB.IsCreated Then
            Return False
        End If

        Try

            Dim aCmd As OleDb.OleDbCommand
            aCmd = New OleDb.OleDbCommand()
            aCmd.Connection = mdbDatabase.mConnection
            Dim sql As String
            Dim iResult As Integer

            ' Copies the admission-ticket return records with DISTINCT and the listed columns,
            ' following the same pattern as the other detail exports.
            sql = "INSERT INTO 入場券返送情報"
            sql &= " SELECT DISTINCT 入場券返送情報.個人番号,入場券返送情報.名簿区分,入場券返送情報.執行日,入場券返送情報.入場券返送理由,入場券返送情報.入場券返送日"
            sql &= ",入場券返送情報.問い合わせ日,入場券返送情報.入場券再発行理由,入場券返送情報.入場券再発行日,入場券返送情報.UpdateTime,入場券返送情報.UpdateUser"

            sql = sql & " FROM " & DB.ConcatDatabaseName("入場券返送情報")

            ' Filters by district through a join to 選挙人台帳 on 個人番号 whenever a specific district is
            ' requested.
            If isAllOrCommonPolls(tohyoKu) = False Then
                sql = sql & " LEFT JOIN " & DB.ConcatDatabaseName("選挙人台帳") & " ON" & _
                      " [入場券返送情報].個人番号 = [選挙人台帳].個人番号"
                sql = sql & " WHERE [投票区コード] = ?" & _
                             " AND 入場券返送情報.執行日 = #" & Format.ToGG(ExecuteDateCombobox.Text) & "#"
                aCmd.Parameters.AddWithValue("@tohyoKu", If(tohyoKu, String.Empty))
            Else
                sql = sql & " WHERE 入場券返送情報.執行日 = #" & Format.ToGG(ExecuteDateCombobox.Text) & "#"
            End If

            If ChkRevision.CheckState = CheckState.Checked Then
                sql = sql & " AND 入場券返送情報.UpdateTime >= #" & Format.ToGG(TxtRevisionStart.Text) & "#"
                sql = sql & " AND 入場券返送情報.UpdateTime < #" & Format.ToGG(TxtRevisionEnd.Text) & "# +1"
            End If

            aCmd.CommandTimeout = 0
            aCmd.CommandText = sql
            iResult = aCmd.ExecuteNonQuery()

        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try

        Return True

    End Function
    '***************************************************************************************************************

    Private Function S_exportVoteInfo(ByVal wExeDate As DateTime, _
                                                ByVal wExeID As String, _
                                                ByVal tohyoKu As String) As Boolean
        If DB Is Nothing Then
            Return False
        End If

        If Not DB.IsCreated Then
            Return False
        End If

        Try

            Dim aCmd As OleDb.OleDbCommand
            aCmd = New OleDb.OleDbCommand()
            aCmd.Connection = mdbDatabase.mConnection
            Dim sql As String
            Dim iResult As Integer

            ' The explicit column list must match the column order of the target 投票情報 table,
            ' because INSERT … SELECT fills columns by position.
            sql = "INSERT INTO 投票情報"
            sql &= " SELECT DISTINCT 投票情報.個人番号,投票情報.名簿区分,投票情報.執行日,投票情報.選挙ID,投票情報.処理ID,投票情報.取消日時,投票情報.受付区分,投票情報.投票状態,投票情報.投票事由"
            sql &= ",投票情報.名簿対照処理日時,投票情報.名簿対照処理端末,投票情報.投票日,投票情報.投票方法,投票情報.投票結果,投票情報.投票場所,投票情報.投票処理日時,投票情報.投票処理端末"
            sql &= ",投票情報.不在請求日,投票情報.不在請求方法,投票情報.不在請求者区分,投票情報.不在交付日,投票情報.不在交付方法,投票情報.不在交付場所,投票情報.不在交付処理日時,投票情報.不在交付処理端末"
            sql &= ",投票情報.不在受理日,投票情報.不在受理方法,投票情報.不在受理結果,投票情報.不在受理場所,投票情報.不在受理処理日時,投票情報.不在受理処理端末"
            sql &= ",投票情報.不在証明書発行,投票情報.投票立会人１,投票情報.投票立会人２,投票情報.代理事由,投票情報.代理補助者氏名１,投票情報.代理補助者氏名２"
            sql &= ",投票情報.返票事由,投票情報.返票受付日,投票情報.返票受付場所,投票情報.返票受付処理日時,投票情報.返票受付処理端末,投票情報.拒否理由"
            sql &= ",投票情報.不在施設番号,投票情報.不在交付一括処理ID,投票情報.不在受理一括処理ID,投票情報.不在返票一括処理ID,投票情報.カウンタ"
            sql &= ",投票情報.滞在地転送先郵便番号,投票情報.滞在地転送先住所１,投票情報.滞在地転送先住所２,投票情報.UpdateTime,投票情報.UpdateUser"
            sql &= ",投票情報.引続き証明持参者"

            sql = sql & " FROM " & DB.ConcatDatabaseName("投票情報")

            ' District filtering joins 選挙人台帳 by 個人番号, so only voting records of people registered
            ' in that district are copied.
            If isAllOrCommonPolls(tohyoKu) = False Then
                sql = sql & " LEFT JOIN " & DB.ConcatDatabaseName("選挙人台帳") & " ON" & _
                      " [投票情報].個人番号 = [選挙人台帳].個人番号"
                sql = sql & " WHERE [投票区コード] = ?" & _
                             " AND 投票情報.執行日 = #" & Format.ToGG(ExecuteDateCombobox.Text) & "#"
                aCmd.Parameters.AddWithValue("@tohyoKu", If(tohyoKu, String.Empty))
            Else
                sql = sql & " WHERE 投票情報.執行日 = #" & Format.ToGG(ExecuteDateCombobox.Text) & "#"
            End If

            ' For correction runs, only voting records updated within the start-to-end-day window
            ' are copied.
            If ChkRevision.CheckState = CheckState.Checked Then
                sql = sql & " AND 投票情報.UpdateTime >= #" & Format.ToGG(TxtRevisionStart.Text) & "#"
                sql = sql & " AND 投票情報.UpdateTime < #" & Format.ToGG(TxtRevisionEnd.Text) & "# +1"
            End If


            aCmd.CommandTimeout = 0
            aCmd.CommandText = sql
            iResult = aCmd.ExecuteNonQuery()

        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try

        Return True

    End Function
    '***************************************************************************************************************

    Private Function S_exportElectorbookExtra(ByVal wExeDate As DateTime, _
                                                    ByVal wExeID As String, _
                                                    ByVal tohyoKu As String) As Boolean
        If DB Is Nothing Then
            Return False
        End If

        If Not DB.IsCreated Then
            Return False
        End If

        Try

            Dim aCmd As OleDb.OleDbCommand
            aCmd = New OleDb.OleDbCommand()
            aCmd.Connection = mdbDatabase.mConnection
            Dim sql As String
            Dim iResult As Integer

            ' Copies the ten supplementary item columns of 選挙人台帳付帯情報, filtered by execution date
            ' and optionally by district.
            sql = "INSERT INTO 選挙人台帳付帯情報"
            sql &= " SELECT DISTINCT 選挙人台帳付帯情報.個人番号,選挙人台帳付帯情報.名簿区分,選挙人台帳付帯情報.執行日,"
            sql &= "選挙人台帳付帯情報.項目１,選挙人台帳付帯情報.項目２,選挙人台帳付帯情報.項目３,選挙人台帳付帯情報.項目４,"
            sql &= "選挙人台帳付帯情報.項目５,選挙人台帳付帯情報.項目６,選挙人台帳付帯情報.項目７,選挙人台帳付帯情報.項目８,"
            sql &= "選挙人台帳付帯情報.項目９,選挙人台帳付帯情報.項目１０,選挙人台帳付帯情報.UpdateTime,選挙人台帳付帯情報.UpdateUser"

            sql = sql & " FROM " & DB.ConcatDatabaseName("選挙人台帳付帯情報")

            ' This export applies no UpdateTime window, so a correction run still copies every
            ' matching row for the execution date.
            If isAllOrCommonPolls(tohyoKu) = False Then
                sql = sql & " LEFT JOIN " & DB.ConcatDatabaseName("選挙人台帳") & " ON" & _
                      " [選挙人台帳付帯情報].個人番号 = [選挙人台帳].個人番号"
                sql = sql & " WHERE [投票区コード] = ?" & _
                             " AND 選挙人台帳付帯情報.執行日 = #" & Format.ToGG(ExecuteDateCombobox.Text) & "#"
                aCmd.Parameters.AddWithValue("@tohyoKu", If(tohyoKu, String.Empty))
            Else
                sql = sql & " WHERE 選挙人台帳付帯情報.執行日 = #" & Format.ToGG(ExecuteDateCombobox.Text) & "#"
            End If

            ' A timeout of 0 lets the bulk copy run without a time limit.
            aCmd.CommandTimeout = 0
            aCmd.CommandText = sql
            iResult = aCmd.ExecuteNonQuery()

        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try

        Return True

    End Function
    '***************************************************************************************************************


    Private Function S_exportKEN_add(ByVal wExeDate As DateTime, ByVal wExeID As String) As Boolean

        If DB Is Nothing Then
            Return False
        End If

        If Not DB.IsCreated Then
            Return False
        End If

        ' Copies the whole KEN_add table inside a transaction on a separate connection. That
        ' connection is built from mdbDatabase.mConnection's connection string. No date or
        ' district filter is applied.
        Dim cn As OleDb.OleDbConnection
        Dim sqlKEN_add As String
        Dim tran As OleDb.OleDbTransaction = Nothing

        cn = New OleDb.OleDbConnection()

        '	データアダプタからコマンドビルを作成
        Dim builder As OleDbCommandBuilder = New OleDbCommandBuilder(Me.mdbAdapter)
        Try
            '	トランザクション開始、接続
            sqlKEN_add = "SELECT TOP 1 * FROM KEN_add;"

            ' This command is used only to read the output connection's connection string. Its
            ' SELECT is never executed.
            Dim cmdSelectFrom As OleDbCommand = New OleDbCommand(sqlKEN_add, Me.mdbDatabase.mConnection)
            cn.ConnectionString = cmdSelectFrom.Connection.ConnectionString

            cn.Open()

            Dim cmdInsertInto As OleDbCommand = New OleDbCommand()
            cmdInsertInto.Connection = cn

            ' The insert runs inside a transaction that is committed in the second Try block.
            ' Until that commit, the copied rows are not final.
            tran = cn.BeginTransaction()
            cmdInsertInto.Transaction = tran
            cmdInsertInto.CommandTimeout = 0

            cmdInsertInto.CommandText = "INSERT INTO KEN_add SELECT * FROM" & DB.ConcatDatabaseName("KEN_add")
            Dim result As Integer = cmdInsertInto.ExecuteNonQuery()

        Catch ex As Exception
            '	 失敗しときはエラーメッセージ
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            ' On a failure before commit, the connection is closed and False is returned. The
            ' transaction is left uncommitted.
            cn.Close()
            Return False
        Finally
            ' The command builder is disposed on both the success and failure paths.
            builder.Dispose()
        End Try

        Try
            ' tran is always set when this line is reached, because any failure before
            ' BeginTransaction returns from the first block. A failed commit triggers a rollback,
            ' and the connection is closed either way.
            tran.Commit()
        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            tran.Rollback()
            Return False
        Finally
            cn.Close()
        End Try

        Return True

    End Function
    '***************************************************************************************************************

    Private Function S_exportKEN_add2(ByVal wExeDate As DateTime, ByVal wExeID As String) As Boolean

        If DB Is Nothing Then
            Return False
        End If

        If Not DB.IsCreated Then
            Return False
        End If

        ' Uses the same transactional whole-table copy as the KEN_add export, applied here to
        ' KEN_add2.
        Dim cn As OleDb.OleDbConnection
        Dim sqlKEN_add2 As String
        Dim tran As OleDb.OleDbTransaction = Nothing

        cn = New OleDb.OleDbConnection()

        '	データアダプタからコマンドビルを作成
        Dim builder As OleDbCommandBuilder = New OleDbCommandBuilder(Me.mdbAdapter)
        Try
            '	トランザクション開始、接続
            sqlKEN_add2 = "SELECT TOP 1 * FROM KEN_add2;"

            Dim cmdSelectFrom As OleDbCommand = New OleDbCommand(sqlKEN_add2, Me.mdbDatabase.mConnection)
            cn.ConnectionString = cmdSelectFrom.Connection.ConnectionString

            cn.Open()

            Dim cmdInsertInto As OleDbCommand = New OleDbCommand()
            cmdInsertInto.Connection = cn

            ' The KEN_add2 insert shares this transaction, which the commit block below ends.
            tran = cn.BeginTransaction()
            cmdInsertInto.Transaction = tran
            cmdInsertInto.CommandTimeout = 0

            cmdInsertInto.CommandText = "INSERT INTO KEN_add2 SELECT * FROM" & DB.ConcatDatabaseName("KEN_add2")
            cmdInsertInto.ExecuteNonQuery()

        Catch ex As Exception
            '	 失敗しときはエラーメッセージ
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            cn.Close()
            Return False
        Finally
            builder.Dispose()
        End Try

        Try
            ' A commit failure rolls back the KEN_add2 copy and reports False. The connection is
            ' closed in every case.
            tran.Commit()
        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            tran.Rollback()
            Return False
        Finally
            cn.Close()
        End Try

        Return True

    End Function
#End Region

    ''' <summary>
    ''' Returns True only if some table name, in upper case, equals tableName exactly. Callers must
    ''' therefore pass the name in upper case, since for example "Ken_add" never matches.
    ''' </summary>
    Private Function checkTable(ByVal tableName As String) As Boolean
        Dim kind As DatabaseKind
        Dim ret As Boolean = False
        kind = DB.GetSettingDatabaseKind(False)

        ' The way the table list is read depends on the configured database kind. MdbJetDouble has
        ' no branch, so that kind always yields False.
        Select Case kind
            Case DatabaseKind.SqlServer
                Dim cn As DbConnection = Nothing
                Dim dt As DataTable = Nothing
                Dim i As Integer
                Try
                    DB.OpenConnection(False)
                    cn = DB.GetConnection
                    ' The schema restriction's fourth element, "BASE TABLE", limits the list to
                    ' real tables and leaves views out.
                    dt = cn.GetSchema("Tables", New String() {Nothing, Nothing, Nothing, "BASE TABLE"})
                    For i = 0 To dt.Rows.Count - 1
                        If tableName.Equals(dt.Rows(i).Item("TABLE_NAME").ToString.ToUpper) Then
                            ret = True
                        End If
                    Next
                Catch ex As Exception
                    Me.ShowErrorBox(User, "テーブル情報取得中にエラーが発生しました。", ex)
                    ' On failure the error is shown and ret keeps whatever value it had, normally
                    ' False. The connection is still closed below.
                    If dt IsNot Nothing Then dt.Dispose() : dt = Nothing
                End Try
                ' The shared DB connection is closed here after success or failure. dt is disposed
                ' if it is still held.
                If DB.IsOpened Then DB.CloseConnection(False)
                If cn IsNot Nothing Then cn = Nothing
                If dt IsNot Nothing Then dt.Dispose() : dt = Nothing

            Case DatabaseKind.MdbJet
                Dim dt As DataTable = Nothing
                Dim cnString As OleDbConnectionStringBuilder
                Dim cn As New OleDbConnection()
                Dim i As Integer
                Try

                    ' Opens its own Jet connection from the MDB connection string instead of using
                    ' the shared DB connection.
                    cnString = DB.GetConnectionStringMdb(0, False)
                    cn.ConnectionString = cnString.ConnectionString
                    cn.Open()
                    ' The "TABLE" restriction returns only user tables, leaving out system tables
                    ' and queries.
                    dt = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, _
                                                New Object() {Nothing, Nothing, Nothing, "TABLE"})
                    For i = 0 To dt.Rows.Count - 1
                        If tableName.Equals(dt.Rows(i).Item("TABLE_NAME").ToString.ToUpper) Then
                            ret = True
                        End If
                    Next

                Catch ex As Exception
                    Me.ShowErrorBox(User, "テーブル情報取得中にエラーが発生しました。", ex)
                    cn.Close()
                End Try
                ' Close is called again after the Try. It also runs after the Catch has already
                ' closed the connection, which is allowed for OleDbConnection.
                cn.Close()
            Case DatabaseKind.MdbJetDouble

        End Select
        Return ret
    End Function
End Class
