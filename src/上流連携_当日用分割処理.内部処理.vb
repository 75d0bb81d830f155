' Helpers for an Access-based data export, grouped in one partial class. The first removes rows
' from a target table whose three-part key does not appear in a base table; it shares mdbDataSet,
' mdbAdapter and mdbDatabase.mConnection with the rest of the class. The MDB helpers compact each
' file in place through JRO, mark its row in VoteSelectDGV via rowCountArray, put a file into a
' password-protected ZIP, or encrypt it with EncriptPrg. sqlExecuteUpdate runs one statement on
' every command/transaction pair from AppGlobal.DB, and the UI handlers set mIsEdit whenever an
' input changes.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports JRO
Imports Ionic.Zip

Partial Public Class 上流連携_当日用分割処理
    Inherits Mirenia.上流連携_Basis

#Region " 変数定義部 "

#End Region

#Region " 内部処理用メソッド "
    ''' <summary>
    ''' 削除条件に一致するレコードを削除キーが一致するレコードから除外する。
    ''' </summary>
    ''' <returns>成功:true 失敗:false</returns>
    ''' <remarks></remarks>
    Private Function deletePrmKeyUnMatch(ByVal wBaseTBL As String, ByVal wTargetTBL As String, ByVal wPK1 As String, ByVal wPK2 As String, ByVal wPK3 As String) As Boolean

        ' Loads the key triples of both tables in the same ascending order, then walks them
        ' together like a sorted merge, marking each target row whose key never occurs in the base
        ' table. It then issues one DELETE per marked row against wTargetTBL. Returns False on the
        ' first failure after reporting it.
        Dim wBaseDataTable As DataTable = New DataTable                            '比較するテーブル
        Dim wTargetTable As DataTable = New DataTable
        Dim wList() As String = Nothing
        Dim wStrSql As String
        Dim b As Integer
        Dim c As Integer

        'テーブルをクリア
        mdbDataSet.Tables(wTargetTBL).Clear()
        ' Fill appends to an existing table, so both named tables are emptied first to keep rows
        ' from an earlier call out of the comparison. These calls sit outside any Try, so both
        ' tables must already exist in mdbDataSet.
        mdbDataSet.Tables(wBaseTBL).Clear()

        ''元の削除条件を保持している抽出テーブルの作成
        Try
            Dim wCommBuilder As New OleDbCommandBuilder(mdbAdapter)
            ' Table and column names are spliced in as text. The ORDER BY on all three keys
            ' produces the sorted order that the merge walk below depends on.
            wStrSql = "SELECT @KEY1 , @KEY2 , @KEY3  FROM @BASETBL ORDER BY @KEY1 ASC , @KEY2 ASC , @KEY3 ASC ;"
            wStrSql = wStrSql.Replace("@BASETBL", wBaseTBL)
            wStrSql = wStrSql.Replace("@KEY1", wPK1)
            wStrSql = wStrSql.Replace("@KEY2", wPK2)
            wStrSql = wStrSql.Replace("@KEY3", wPK3)

            'SQL文でデータテーブルを作成
            Dim wCommand As New OleDbCommand(wStrSql, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = wCommand
            mdbAdapter.Fill(mdbDataSet, wBaseTBL)

            wBaseDataTable = mdbDataSet.Tables(wBaseTBL)
            wCommand.Dispose()
            wCommBuilder.Dispose()

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try

        '削除条件の抽出
        Try

            Dim wCommBuilder As New OleDbCommandBuilder(mdbAdapter)
            ' Uses the same key columns and sort order as the base query, so both sides advance
            ' through the keys in step.
            wStrSql = "SELECT  @KEY1 , @KEY2 , @KEY3  FROM @TARGETTBL ORDER BY @KEY1 ASC , @KEY2 ASC , @KEY3 ASC ;"
            wStrSql = wStrSql.Replace("@TARGETTBL", wTargetTBL)
            wStrSql = wStrSql.Replace("@KEY1", wPK1)
            wStrSql = wStrSql.Replace("@KEY2", wPK2)
            wStrSql = wStrSql.Replace("@KEY3", wPK3)

            'SQL文でデータテーブルを作成
            Dim wCommand As New OleDbCommand(wStrSql, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = wCommand
            mdbAdapter.Fill(mdbDataSet, wTargetTBL)

            wTargetTable = mdbDataSet.Tables(wTargetTBL)
            wCommand.Dispose()
            wCommBuilder.Dispose()


        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try


        'データテーブルの数が0件の時はチェックしない
        If wTargetTable.Rows.Count > 0 Then
            'データテーブルの数に合わせて要素の大きさを設定
            ReDim wList(wTargetTable.Rows.Count - 1)
            ' b indexes base rows and c indexes target rows; wList(c) = "ON" marks target row c
            ' for deletion, and entries left Nothing are kept. Example: base keys 1 and 3, target
            ' keys 1, 2, 3 and 4 (same key2 and key3). The 1s match, 3 > 2 marks 2, the 3s match,
            ' then base runs out and 4 is marked.
            b = 0
            c = 0

            'データテーブルを順にチェック
            Do Until (b > wBaseDataTable.Rows.Count - 1 And c > wTargetTable.Rows.Count - 1)

                ' Once the base rows are used up, no remaining target key can match, so all of
                ' them are marked. With an empty base table, every target row is deleted.
                If b > wBaseDataTable.Rows.Count - 1 And c <= wTargetTable.Rows.Count - 1 Then
                    '削除のみ　
                    For c = c To wTargetTable.Rows.Count - 1
                        wList(c) = "ON"
                    Next
                    Exit Do
                ElseIf b <= wBaseDataTable.Rows.Count - 1 And c > wTargetTable.Rows.Count - 1 Then
                    '最後まで終わった？
                    Exit Do
                Else
                    '１項目目で小さい、大きいを見つける
                    If GetLong(wBaseDataTable.Rows(b).Item(wPK1)) > GetLong(wTargetTable.Rows(c).Item(wPK1)) Then
                        'PKの値の大きな方で判断
                        '大きかったらライン消してデータテーブルを１つ進める。
                        wList(c) = "ON"
                        ' A base key larger than the target key means that target key is absent
                        ' from the base, because both lists ascend. Only c moves, so the same base
                        ' row is compared with the next target row.
                        c = c + 1

                    ElseIf GetLong(wBaseDataTable.Rows(b).Item(wPK1)) < GetLong(wTargetTable.Rows(c).Item(wPK1)) Then
                        ' A smaller base key has no counterpart in the target, so that base row is
                        ' simply passed over.
                        b = b + 1

                    Else
                        '2項目目で小さい、大きいを見つける
                        '少ない方を次に進める
                        'PKの値の大きな方で判断
                        '大きかったらライン消してデータテーブルを１つ進める。
                        If GetLong(wBaseDataTable.Rows(b).Item(wPK1)) = GetLong(wTargetTable.Rows(c).Item(wPK1)) Then
                            ' key2 is compared as a string under Option Compare Text, which makes
                            ' the comparison textual and case-insensitive. The walk only works if
                            ' this ordering agrees with the database's ORDER BY.
                            If GetString(wBaseDataTable.Rows(b).Item(wPK2)) > GetString(wTargetTable.Rows(c).Item(wPK2)) Then
                                wList(c) = "ON"
                                c = c + 1
                            ElseIf GetString(wBaseDataTable.Rows(b).Item(wPK2)) < GetString(wTargetTable.Rows(c).Item(wPK2)) Then
                                b = b + 1
                            Else
                                '3項目目で小さい、大きいを見つける
                                If GetString(wBaseDataTable.Rows(b).Item(wPK2)) = GetString(wTargetTable.Rows(c).Item(wPK2)) Then
                                    ' key3 is compared as a date, the last tie-breaker before the
                                    ' keys count as equal.
                                    If GetDate(wBaseDataTable.Rows(b).Item(wPK3)) > GetDate(wTargetTable.Rows(c).Item(wPK3)) Then
                                        wList(c) = "ON"
                                        c = c + 1
                                    ElseIf GetDate(wBaseDataTable.Rows(b).Item(wPK3)) < GetDate(wTargetTable.Rows(c).Item(wPK3)) Then
                                        b = b + 1
                                    Else
                                        If GetDate(wBaseDataTable.Rows(b).Item(wPK3)) = GetDate(wTargetTable.Rows(c).Item(wPK3)) Then

                                            '先頭のキー値を取得するために使う変数
                                            Dim msKey1 As Long
                                            Dim msKey2 As String
                                            Dim msKey3 As Date

                                            '削除一致レコードの最初のキー値を保存する。
                                            msKey1 = GetLong(wBaseDataTable.Rows(b).Item(wPK1))
                                            ' All three keys match. The key is saved so that every
                                            ' duplicate of it can be consumed on both sides, not
                                            ' just one row each.
                                            msKey2 = GetString(wBaseDataTable.Rows(b).Item(wPK2))
                                            msKey3 = GetDate(wBaseDataTable.Rows(b).Item(wPK3))

                                            'Objectのキーと違って、削除キーが同じならば行を進める。
                                            While (msKey1 = GetLong(wBaseDataTable.Rows(b).Item(wPK1)) And _
                                                          msKey2 = GetString(wBaseDataTable.Rows(b).Item(wPK2)) And _
                                                          msKey3 = GetDate(wBaseDataTable.Rows(b).Item(wPK3)))

                                                '削除リストの行を進める
                                                b = b + 1  '一致した行

                                                '削除リストを超えていたらループを抜けてObjectの行をすすめる
                                                If b > wBaseDataTable.Rows.Count - 1 Then
                                                    ' Leaving here keeps the While condition from
                                                    ' reading Rows(b) past the end. VB's And evaluates
                                                    ' every operand, so the condition cannot stop
                                                    ' itself.
                                                    Exit While
                                                End If
                                            End While


                                            'Object、削除リストどちらかの行が超えていたらチェックは終了
                                            'また、Object,削除リストどちらかの行だけ超えている場合も考えられる。
                                            While (msKey1 = GetLong(wTargetTable.Rows(c).Item(wPK1)) And _
                                                          msKey2 = GetString(wTargetTable.Rows(c).Item(wPK2)) And _
                                                          msKey3 = GetDate(wTargetTable.Rows(c).Item(wPK3)))

                                                ' Target rows that share the matched key are skipped
                                                ' unmarked, so they survive the delete.
                                                c = c + 1

                                                If c > wTargetTable.Rows.Count - 1 Then
                                                    Exit While
                                                End If
                                            End While

                                        End If
                                    End If
                                End If
                            End If

                        End If

                    End If

                End If

            Loop

        End If

        '削除
        For c = 0 To wTargetTable.Rows.Count - 1
            ' When the target table is empty, this loop runs zero times, so wList is never read
            ' while it is still Nothing.
            If wList(c) = "ON" Then
                Try
                    '削除条件にマッチしたキーのデータを削除
                    Dim wDeleteCmd As OleDbCommand = New OleDbCommand
                    wStrSql = "DELETE FROM @TARGETTBL WHERE @KEY1 = ?  AND @KEY2 = ? AND @KEY3 = ? ;"
                    wStrSql = wStrSql.Replace("@TARGETTBL", wTargetTBL)
                    wStrSql = wStrSql.Replace("@KEY1", wPK1)
                    wStrSql = wStrSql.Replace("@KEY2", wPK2)
                    wStrSql = wStrSql.Replace("@KEY3", wPK3)
                    ' OleDb binds ? placeholders by position and ignores these names, so they must
                    ' be added in KEY1, KEY2, KEY3 order. The DELETE matches by value, so it
                    ' removes every target row that has this key triple.
                    wDeleteCmd.Parameters.AddWithValue("@DATA1", wTargetTable.Rows(c).Item(wPK1))
                    wDeleteCmd.Parameters.AddWithValue("@DATA2", wTargetTable.Rows(c).Item(wPK2))
                    wDeleteCmd.Parameters.AddWithValue("@DATA3", wTargetTable.Rows(c).Item(wPK3))
                    wDeleteCmd.Connection = mdbDatabase.mConnection
                    wDeleteCmd.CommandText = wStrSql
                    wDeleteCmd.ExecuteNonQuery()
                    wDeleteCmd.Dispose()

                Catch ex As Exception
                    ShowErrorBox(AppGlobal.User, "作成処理中にエラーが発生しました。", ex)
                    Return False
                End Try

            End If
        Next

        'データテーブルの消去
        wTargetTable = Nothing
        wBaseDataTable = Nothing

        ' The shared tables are emptied again so that later users of mdbDataSet do not see these
        ' key rows.
        mdbDataSet.Tables(wTargetTBL).Clear()
        mdbDataSet.Tables(wBaseTBL).Clear()
        Return True

    End Function


    ''' <summary>
    ''' MSAccess圧縮機能の実行
    ''' </summary>
    ''' <param name="wMDBListPrm"></param>
    ''' <param name="wMDBListSub"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function optimizeDataBase(ByVal wMDBListPrm() As String, ByVal wMDBListSub() As String) As Boolean


        Dim i As Integer
        Dim wMdbName As String
        Dim wTmpUserName As String
        Dim wJetEngine As JRO.JetEngine
        Dim wconn1 As String
        Dim j As Integer

        ' Compacts each file in wMDBListPrm into a temporary file, copies the result back over the
        ' original, and then deletes the temporary file. A file that throws is skipped, and the
        ' loop carries on with the next one.
        wJetEngine = New JRO.JetEngineClass

        wconn1 = "Provider=Microsoft.Jet.OLEDB.4.0;"


        wTmpUserName = System.IO.Path.GetTempFileName()
        ' GetTempFileName creates an empty file. It is deleted so that only the name is kept,
        ' because CompactDatabase writes a new database at the destination path.
        System.IO.File.Delete(wTmpUserName)
        j = 0
        ' The For loop restarts from j after a failure, and Exit While ends the loop once every
        ' file has been processed.
        While (True)
            Try
                'MDB圧縮処理　主となるMDB
                For i = j To wMDBListPrm.Length - 1

                    wTmpUserName = System.IO.Path.GetTempFileName
                    System.IO.File.Delete(wTmpUserName)

                    wMdbName = wMDBListPrm(i)
                    Call wJetEngine.CompactDatabase(wconn1 & "Data Source=" & wMdbName, wconn1 & "Data Source=" & wTmpUserName)
                    ' Overwrites the original MDB with the compacted copy. The temporary file is
                    ' then removed so that it does not remain in the temp folder.
                    System.IO.File.Copy(wTmpUserName, wMdbName, True)
                    If System.IO.File.Exists(wTmpUserName) Then
                        System.IO.File.Delete(wTmpUserName)
                    End If

                    If rowCountArray.Count > 0 Then
                        ' rowCountArray(i) gives the grid row for the i-th file, so when
                        ' rowCountArray has entries it must run parallel to wMDBListPrm. DoEvents
                        ' lets the progress mark repaint during the loop.
                        Me.VoteSelectDGV.Rows(CType(rowCountArray(i), Integer)).Cells("col_Progress").Value = "済"
                        Me.VoteSelectDGV.CurrentCell = VoteSelectDGV(0, CType(rowCountArray(i), Integer))
                        Application.DoEvents()  'フォームを再描画
                    End If
                Next

                Exit While
            Catch ex As Exception

                'インデックス0
                If System.IO.File.Exists(wTmpUserName) Then
                    System.IO.File.Delete(wTmpUserName)
                End If
                ' Resumes with the file after the one that failed. Example: with three files, a
                ' failure on index 1 restarts the For at 2, and index 1 is never retried.
                j = i + 1
            End Try
        End While

        ' Reached after every file has been attempted, whether or not any of them failed.
        Return True

    End Function

    ''' <summary>
    ''' データベースのパスワード付きZIP化
    ''' </summary>
    ''' <param name="wMdbName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ZipPassDataBase(ByVal wMdbName As String, ByVal wZipName As String, ByVal wPass As String) As Boolean

        Dim wpos As Integer
        Dim wfile As String
        Dim wDir As String

        Dim bytData() As Byte
        Dim fs As System.IO.FileStream
        Dim fileCnt As Integer
        Dim resCnt As Integer

        ' False stays the result unless the Save below completes.
        ZipPassDataBase = False

        Try

            'パス　所と取得
            wpos = wMdbName.LastIndexOf("\")
            wDir = wMdbName.Substring(1, wpos - 1)
            ' The entry name is the part after the last backslash, so "C:\work\a.mdb" is stored as
            ' "a.mdb" with no folders. With no backslash, wpos is -1 and the Substring above
            ' throws, which lands in the Catch.
            wfile = wMdbName.Substring(wpos + 1)

            ' Entry names are encoded in shift-jis, with the alternate encoding used only when a
            ' name needs it.
            Using wZip As New ZipFile(System.Text.Encoding.GetEncoding("shift-jis"))
                wZip.AlternateEncodingUsage = ZipOption.AsNecessary
                wZip.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression
                wZip.UseZip64WhenSaving = Zip64Option.AsNecessary
                wZip.ZipErrorAction = ZipErrorAction.Skip
                wZip.Password = wPass
                ' A threshold of -1 turns off DotNetZip's parallel deflate, so compression runs on
                ' a single thread.
                wZip.ParallelDeflateThreshold = -1

                fs = New System.IO.FileStream(wMdbName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' CInt throws OverflowException for a file longer than Integer.MaxValue bytes,
                ' which ends in the Catch and returns False.
                fileCnt = CInt(fs.Length)
                ReDim bytData(fileCnt - 1)
                resCnt = fs.Read(bytData, 0, fileCnt)
                fs.Close()


                ' The entry is built from the bytes read into memory, not from the path on disk.
                wZip.AddEntry(wfile, bytData)

                wZip.Save(wZipName)

            End Using

            ' Reached only once Save has written the archive without throwing.
            ZipPassDataBase = True
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "ZIP化処理中にエラーが発生しました。↓" & wMdbName, ex)
        End Try


    End Function

#End Region

#Region "上流連携作成処理 - Facade"

    ''' <summary>
    ''' 暗号化処理
    ''' </summary>
    ''' <param name="pPathMdb">暗号化前ファイル</param>
    ''' <param name="pPathEnc">暗号化後ファイル</param>
    ''' <param name="pPass">パスワード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function encryptDataBase(ByVal pPathMdb As String, ByVal pPathEnc As String, ByVal pPass As String) As Boolean
        Dim cls As EncriptPrg

        encryptDataBase = False
        cls = New EncriptPrg()

        Try
            ' Any exception from EncryptFile is reported with the source path, and the result
            ' stays False.
            cls.EncryptFile(pPathMdb, pPathEnc, pPass)
            encryptDataBase = True
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "暗号化処理中にエラーが発生しました。↓" & pPathMdb, ex)
        End Try
    End Function


    ''' <summary>
    ''' SQL実行関数
    ''' </summary>
    ''' <param name="strSql"></param>
    ''' <remarks></remarks>
    Private Sub sqlExecuteUpdate(ByVal strSql As String)
        '--------------- 関数外で必要な変数を定義 ---------------
        ' SQL発行用Command
            Dim wCmdClass() As System.Data.Common.DbCommand = Nothing
            ' Transaction用
            Dim wTransaction() As System.Data.Common.DbTransaction = Nothing
            ' Transactionコミットフラグ
            Dim mIsCommit As Boolean = True
            ' 実行SQL
            Dim wExecSql As String = String.Empty

            '--------------- ↓以降はコピペで使えるはず ---------------
            Try
                ' Opens the connection and gets parallel arrays of transactions and commands.
                ' Transaction i is bound to command i, so the command array must be at least as
                ' long as the transaction array.
                AppGlobal.DB.OpenConnection(False)
                wTransaction = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Snapshot)
                wCmdClass = AppGlobal.DB.GetDataCommand()

            'Transactionを設定
            For i As Integer = 0 To wTransaction.Length - 1
                wCmdClass(i).Transaction() = wTransaction(i)
            Next

            ' 実行SQLの設定
            wExecSql = strSql

            ' 更新処理の実行
            For j As Integer = 0 To wTransaction.Length - 1
                ' The same SQL runs on every command, once per transaction.
                wCmdClass(j).CommandText = wExecSql
                wCmdClass(j).ExecuteNonQuery()
            Next

            Catch ex As Exception
                ' 例外が発生した時の処理
                Me.OnlyOutputError(AppGlobal.User, Nothing, ex, wExecSql)
                ' A failure on any command makes the block below roll back every transaction
                ' instead of committing it. The error is only logged, since this Sub returns
                ' nothing to its caller.
                mIsCommit = False
            End Try

            Try
                ' コミット処理
                If wTransaction IsNot Nothing Then
                    ' All transactions are committed together or all are rolled back. If an
                    ' exception occurs before wTransaction is assigned, it is still Nothing and
                    ' this step is skipped.
                    For i As Integer = 0 To wTransaction.Length - 1
                        If mIsCommit Then
                            wTransaction(i).Commit()
                        Else
                            wTransaction(i).Rollback()
                        End If
                    Next
                End If
            Catch ex As Exception
                ' 例外が発生した時の処理
                Me.OnlyOutputError(AppGlobal.User, Nothing, ex, String.Empty)
                mIsCommit = False
            End Try
            ' DB閉じる
            If AppGlobal.DB.IsOpened() Then
                ' The connection is closed only if it is still open, then the commands and
                ' transactions are disposed and their references cleared.
                AppGlobal.DB.CloseConnection(False)
            End If
            ' SQL発行用Command 開放
            If wCmdClass IsNot Nothing Then
                For i As Integer = 0 To wCmdClass.Length - 1
                    wCmdClass(i).Dispose()
                    wCmdClass(i) = Nothing
                Next
                wCmdClass = Nothing
            End If
            ' Transaction 開放
            If wTransaction IsNot Nothing Then
                For i As Integer = 0 To wTransaction.Length - 1
                    wTransaction(i).Dispose()
                    wTransaction(i) = Nothing
                Next
                wTransaction = Nothing
            End If
    End Sub

#End Region

#Region "イベント処理区画"

    '実施年度が変わった時のイベント処理/---------------------------------------------------
    Private Sub ExecuteDateCombobox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExecuteDateCombobox.SelectedIndexChanged
        '編集中フラグ
        mIsEdit = True
        ' The form is marked as edited before initializeRevision runs for the newly chosen year.
        initializeRevision()
    End Sub
    '入力値が変わった時に編集中にする--------------------------------------------------------
    Private Sub VoteSelectDGV_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles VoteSelectDGV.CellValueChanged
        ' These handlers only set mIsEdit, so any edit to the grid, the checkbox, the file name or
        ' the folder counts as an unsaved change.
        mIsEdit = True
    End Sub
    '選択が変わった時に編集中にする-------------------------------------------------------
    Private Sub AllVoteCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllVoteCheckBox.CheckedChanged
        mIsEdit = True
    End Sub
    'ファイル名の変更-------------------------------------------------------------------------
    Private Sub PrmDBNameTextbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrmDBNameTextbox.TextChanged
        mIsEdit = True
    End Sub
    'ファイルパスの変更-------------------------------------------------------------------------
    Private Sub PrmDBDirTextbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrmDBDirTextbox.TextChanged
        mIsEdit = True
    End Sub
#End Region

End Class
