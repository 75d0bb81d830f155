''' <summary>
''' 当日用合算処理：当日用分割処理で作成した投票区ごとのデータベースの投票情報をメインのデータベースへ戻す
''' </summary>
Partial Public Class 上流連携_当日用合算処理
    Inherits 上流連携_Basis

    ''' <summary>投票情報の行を特定する列</summary>
    Private Const cVoteKey As String = " S.[個人番号] = M.[個人番号] AND S.[名簿区分] = M.[名簿区分] AND S.[執行日] = M.[執行日]" & _
                                       " AND S.[選挙ID] = M.[選挙ID] AND S.[処理ID] = M.[処理ID]"

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeErrorBox(Me, AppGlobal.System)
        ProglessPanel.Visible = False
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' [参照]クリック：合算するデータベースのフォルダを選択する
    ''' </summary>
    Private Sub MergeDBDirReferButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeDBDirReferButton.Click
        Dim wFolderDialog As New FolderBrowserDialog
        wFolderDialog.Description = "合算するデータベースのフォルダを指定してください"
        wFolderDialog.SelectedPath = MergeDBDirTextbox.Text.Trim
        If wFolderDialog.ShowDialog() = DialogResult.OK Then
            MergeDBDirTextbox.Text = wFolderDialog.SelectedPath
        End If
        wFolderDialog.Dispose()
    End Sub

    ''' <summary>
    ''' フォルダ内のデータベースを一覧へセットする
    ''' </summary>
    Private Sub MergeDBDirTextbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeDBDirTextbox.TextChanged
        ' Rows are rebuilt on every text change, so an invalid or partly typed path leaves an
        ' empty list.
        MergeDBDGV.Rows.Clear()
        If Not IO.Directory.Exists(MergeDBDirTextbox.Text.Trim) Then Exit Sub

        ' Files are listed in sorted path order, and that order becomes the merge order; each row
        ' starts selected, with empty count and progress cells.
        For Each wFile As String In IO.Directory.GetFiles(MergeDBDirTextbox.Text.Trim, "*.mdb").OrderBy(Function(f) f)
            MergeDBDGV.Rows.Add(True, wFile, String.Empty, String.Empty)
        Next
    End Sub

    ''' <summary>
    ''' [データベース合算]クリック：選択されたデータベースを順に合算する
    ''' </summary>
    Private Sub MergeDBButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergeDBButton.Click

        ' Only rows whose checkbox cell is ticked are merged.
        Dim wRows As List(Of DataGridViewRow) = MergeDBDGV.Rows.Cast(Of DataGridViewRow).Where(Function(r) CBool(r.Cells("chSelect").Value)).ToList()
        Dim wResult As Boolean = True
        Dim wCount As Integer

        If wRows.Count = 0 Then
            ShowInformationBox(Me, "合算するデータベースを１件以上選択してください。")
            Exit Sub
        End If
        If Not ShowQuestionBox(Me, "選択したデータベースの投票情報をメインのデータベースへ合算します。↓合算して宜しいですか？", True) Then
            Exit Sub
        End If

        ProglessPanel.Visible = True
        ProglessPanel.BringToFront()
        ProcessingPGB.Value = 0
        ' Disabling the form stops the user from starting a second merge or editing the list while
        ' DoEvents lets window messages through.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        For i As Integer = 0 To wRows.Count - 1
            wRows(i).Cells("col_Count").Value = String.Empty
            wRows(i).Cells("col_Progress").Value = "処理中"
            ' DoEvents lets the grid repaint "処理中" before mergeDataBase blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            ' wCount holds the inserted-row count only when mergeDataBase returns True; on failure
            ' the count cell stays empty.
            If mergeDataBase(CStr(wRows(i).Cells("col_FileName").Value), wCount) Then
                wRows(i).Cells("col_Count").Value = wCount
                wRows(i).Cells("col_Progress").Value = "済"
            Else
                wRows(i).Cells("col_Progress").Value = "エラー"
                wResult = False
                ' Answering no stops the loop, and the remaining selected rows keep an empty
                ' progress cell.
                If Not ShowQuestionBox(Me, "処理を継続しますか？", True) Then Exit For
            End If
            ' The bar shows the share of selected files done: with 3 files, after the second it is
            ' CInt(66.67) = 67, and after the last it is 100.
            ProcessingPGB.Value = CInt(100 * (i + 1) / wRows.Count)
        Next

        Me.Cursor = Cursors.Default
        Me.Enabled = True
        ProglessPanel.Visible = False
        ' One failed file makes the final message report an error, even if the user chose to
        ' continue and later files succeeded.
        If wResult Then
            ShowInformationBox(Me, "データベースを合算しました。")
        Else
            ShowInformationBox(Me, "データベース合算中にエラーが発生したデータベースがあります。")
        End If

    End Sub

    ''' <summary>
    ''' 投票区のデータベース１件の投票情報を合算する。投票区側が新しい行は置き換え、メインにない行は追加する。
    ''' </summary>
    ''' <param name="wMdbPath">投票区のデータベース</param>
    ''' <param name="wCount">取り込んだ件数</param>
    ''' <returns>成功:True 失敗:False</returns>
    ''' <remarks>
    ''' A Jet main database reads the district file by name inside one transaction on every live file
    ''' (both of MdbJetDouble); SQL Server cannot open an .mdb, so there the district file's own Jet
    ''' connection writes through the server's linked name instead.
    ''' </remarks>
    Private Function mergeDataBase(ByVal wMdbPath As String, ByRef wCount As Integer) As Boolean

        Dim wSql As String = String.Empty
        Dim wTarget As String
        Dim wSource As String
        Dim wMdb As clsOperateMDB = Nothing
        Dim wCmd() As System.Data.Common.DbCommand = Nothing
        Dim wTran() As System.Data.Common.DbTransaction = Nothing
        Dim wPass As String = String.Empty
        Dim wOpened As Boolean = False

        ' On SQL Server the statements run on the district file's Jet connection, so the main
        ' table is the target and the district table is read locally.
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            wTarget = AppGlobal.DB.ConcatDatabaseName("投票情報")
            wSource = "[投票情報]"
        Else
            ' The district files are copies of the main file and carry its password.
            wPass = AppGlobal.DB.GetMdbPassword(AppGlobal.DB.GetConnectionStringMdb(AppGlobal.DB.GetAliveIndex(0), False))
            wTarget = "[投票情報]"
            wSource = " [;DATABASE=" & wMdbPath & If(wPass.Length > 0, ";PWD=" & wPass, "") & "].[投票情報]"
        End If
        ' Main rows are deleted when the district row with the same key is newer or the main row
        ' has no UpdateTime. Insert then adds every district row that no longer has a key match,
        ' so those rows are replaced by the district version. Where main is as new or newer, its
        ' row stays and the district row is skipped.
        Dim wDelete As String = "DELETE M.* FROM " & wTarget & " AS M WHERE EXISTS (SELECT * FROM " & wSource & " AS S WHERE" & cVoteKey & _
                                " AND (M.[UpdateTime] IS NULL OR S.[UpdateTime] > M.[UpdateTime]))"
        Dim wInsert As String = "INSERT INTO " & wTarget & " SELECT S.* FROM " & wSource & " AS S" & _
                                " WHERE NOT EXISTS (SELECT * FROM " & wTarget & " AS M WHERE" & cVoteKey & ")"

        Try
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                wMdb = New clsOperateMDB
                If Not wMdb.OpenConnection(wMdbPath) Then Throw New ApplicationException(wMdb.ErrorMessage)
                ' This branch uses one command and no transaction, so the delete and the insert
                ' are committed separately.
                wCmd = New System.Data.Common.DbCommand() {New OleDb.OleDbCommand(String.Empty, wMdb.mConnection)}
            Else
                AppGlobal.DB.OpenConnection(False)
                wOpened = True
                ' GetDataTransaction and GetDataCommand return arrays paired by index, one entry
                ' per live main file, and each command joins its own transaction.
                wTran = AppGlobal.DB.GetDataTransaction(IsolationLevel.ReadCommitted)
                wCmd = AppGlobal.DB.GetDataCommand()
                For i As Integer = 0 To wCmd.Length - 1
                    wCmd(i).Transaction = wTran(i)
                Next
            End If

            For i As Integer = 0 To wCmd.Length - 1
                ' A timeout of 0 removes the limit, so large district files are not cut off.
                wCmd(i).CommandTimeout = 0
                wSql = wDelete
                wCmd(i).CommandText = wSql
                wCmd(i).ExecuteNonQuery()
                wSql = wInsert
                wCmd(i).CommandText = wSql
                ' When there are several commands, wCount keeps the insert count from the last
                ' one.
                wCount = wCmd(i).ExecuteNonQuery()
            Next

            ' Commits start only after every file's delete and insert succeed, so a failure on any
            ' file rolls all of them back.
            If wTran IsNot Nothing Then
                For i As Integer = 0 To wTran.Length - 1
                    wTran(i).Commit()
                Next
            End If
        Catch ex As Exception
            If wTran IsNot Nothing Then
                For i As Integer = 0 To wTran.Length - 1
                    ' A transaction that has already committed or rolled back has no Connection,
                    ' so only pending ones are rolled back.
                    If wTran(i).Connection IsNot Nothing Then wTran(i).Rollback()
                Next
            End If
            ShowErrorBox(AppGlobal.User, "合算処理中にエラーが発生しました。↓" & wMdbPath, ex, wSql)
            Return False
        Finally
            If wCmd IsNot Nothing Then
                For i As Integer = 0 To wCmd.Length - 1
                    wCmd(i).Dispose()
                Next
            End If
            If wTran IsNot Nothing Then
                For i As Integer = 0 To wTran.Length - 1
                    wTran(i).Dispose()
                Next
            End If
            If wMdb IsNot Nothing Then wMdb.Dispose()
            ' The main connection is closed only when this method opened it.
            If wOpened Then AppGlobal.DB.CloseConnection(False)
        End Try

        Return True

    End Function

End Class
