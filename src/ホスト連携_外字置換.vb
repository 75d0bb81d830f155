''' <summary>
''' Replaces the gaiji registered in 外字変換マスタ (外字 → 正字) in the name and address columns of
''' 選挙人台帳, in one transaction on each database.
''' </summary>
Public Class ホスト連携_外字置換

    ''' <summary>
    ''' Each name is joined into the SELECT in 外字置換実行 and can appear in an UPDATE SET list, so every
    ''' name here must be a column of 選挙人台帳 on each database.
    ''' </summary>
    Private ReadOnly 置換対象列 As String() = {"漢字氏名", "通称名", "世帯主名", "現住所１", "現住所２", "前住所１", "前住所２",
                                          "異動先住所１", "異動先住所２", "在宅代理補助者氏名"}
    ''' <summary>
    ''' Filled on Load and read by 外字置換 for every cell. Rows apply in 外字ID order, so a later master
    ''' row sees text already changed by earlier ones.
    ''' </summary>
    Private mdt外字変換 As DataTable

    Friend Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
    End Sub

    Private Sub ホスト連携_外字置換_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeErrorBox(Me, AppGlobal.System)
        ' Rows without a 外字 are left out: an empty search text cannot be replaced.
        Dim strSql As String = "SELECT 外字, 外字コード, 正字, 正字コード, メモ FROM 外字変換マスタ WHERE 外字 <> '' ORDER BY 外字ID"
        Try
            mdt外字変換 = AppGlobal.DB.GetDataTable(strSql)
            dgv外字変換.DataSource = mdt外字変換
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "外字変換マスタの取得中にエラーが発生しました。", ex, strSql)
        End Try
        ' If there are no master rows, or the read failed and mdt外字変換 stayed Nothing, 実行 stays
        ' disabled, so 外字置換 never runs without a table.
        cmd実行.Enabled = (mdt外字変換 IsNot Nothing AndAlso mdt外字変換.Rows.Count > 0)
    End Sub

    Private Sub ホスト連携_外字置換_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        DisposeErrorBox()
        If mdt外字変換 IsNot Nothing Then mdt外字変換.Dispose()
    End Sub

    Private Sub cmd戻る_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd戻る.Click
        Me.Close()
    End Sub

    Private Sub cmd実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd実行.Click
        Dim int件数 As Integer

        If Not ShowQuestionBox(Me, "選挙人台帳の氏名・住所の外字を正字に置き換えます。" & vbCrLf & "宜しいですか？", False) Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Dim blnOK As Boolean = 外字置換実行(int件数)
        Me.Cursor = Cursors.Default
        ' 外字置換実行 shows its own error box, so only success is reported here.
        If blnOK Then ShowInformationBox(Me, "外字を正字に置き換えました。（" & int件数.ToString & "件）")
    End Sub

    ''' <summary>
    ''' Reads the key and the target columns of every row, replaces in code (Jet SQL has no REPLACE)
    ''' and writes back only the changed columns. int件数 counts the rows changed on the first database.
    ''' </summary>
    Private Function 外字置換実行(ByRef int件数 As Integer) As Boolean
        ' Transactions and commands come one per database, paired by index. exError keeps the
        ' first failure for the commit or rollback step below.
        Dim objTran() As Common.DbTransaction = Nothing
        Dim objCmd() As Common.DbCommand = Nothing
        Dim exError As Exception = Nothing
        Dim strSelect As String = "SELECT 個人番号, 名簿区分, 執行日, " & String.Join(", ", 置換対象列) & " FROM 選挙人台帳"
        Dim strSql As String = ""

        int件数 = 0
        Try
            AppGlobal.DB.OpenConnection(False)
            objTran = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            objCmd = AppGlobal.DB.GetDataCommand()
            For i As Integer = 0 To objTran.Length - 1
                objCmd(i).Transaction = objTran(i)
                strSql = strSelect
                objCmd(i).CommandText = strSql
                Using dt台帳 As DataTable = AppGlobal.DB.GetDataTable(objCmd(i))
                    For Each row As DataRow In dt台帳.Rows
                        Dim lstSet As New List(Of String)
                        ' Clearing the parameters per row restarts placeholder numbering at @p0
                        ' for each UPDATE.
                        objCmd(i).Parameters.Clear()
                        For Each str列 As String In 置換対象列
                            ' DBNull cells are skipped. For example, with a master row mapping 髙
                            ' to 高, "髙橋" becomes "高橋", which differs, so "漢字氏名 = @p0" is added.
                            If Not IsDBNull(row(str列)) AndAlso 外字置換(CStr(row(str列))) <> CStr(row(str列)) Then
                                lstSet.Add(str列 & " = " & パラメータ追加(objCmd(i), 外字置換(CStr(row(str列)))))
                            End If
                        Next
                        If lstSet.Count > 0 Then
                            ' The audit columns are set only when a target column changed, so
                            ' untouched rows keep their UpdateTime.
                            lstSet.Add("UpdateTime = " & AppGlobal.DB.GetServerNowSql())
                            lstSet.Add("UpdateUser = " & パラメータ追加(objCmd(i), AppGlobal.User.UserID))
                            ' The key parameters are added after the SET ones, matching their
                            ' order in the text. Two changed columns give @p0 and @p1, UpdateUser
                            ' @p2, and the keys @p3 to @p5.
                            strSql = "UPDATE 選挙人台帳 SET " & String.Join(", ", lstSet) &
                                     " WHERE 個人番号 = " & パラメータ追加(objCmd(i), row("個人番号")) &
                                     " AND 名簿区分 = " & パラメータ追加(objCmd(i), row("名簿区分")) &
                                     " AND 執行日 = " & パラメータ追加(objCmd(i), row("執行日"))
                            AppGlobal.DB.ExecuteCommandSql(objCmd(i), strSql)
                            ' Every database gets the same updates, so counting only i = 0 counts
                            ' each row once.
                            If i = 0 Then int件数 += 1
                        End If
                    Next
                End Using
                objCmd(i).Parameters.Clear()
            Next
        Catch ex As Exception
            ' The exception is held rather than shown, so the transactions are still ended before
            ' the message appears.
            exError = ex
        End Try

        Try
            If objTran IsNot Nothing Then
                For Each objT As Common.DbTransaction In objTran
                    ' All transactions commit only if every database succeeded. Any failure rolls
                    ' all of them back.
                    If exError Is Nothing Then objT.Commit() Else objT.Rollback()
                Next
            End If
        Catch ex As Exception
            ' A commit failure replaces nothing already kept, so the first cause is the one
            ' reported.
            If exError Is Nothing Then exError = ex
        End Try
        If AppGlobal.DB.IsOpened() Then AppGlobal.DB.CloseConnection(False)
        If objCmd IsNot Nothing Then Array.ForEach(objCmd, Sub(c) c.Dispose())
        If objTran IsNot Nothing Then Array.ForEach(objTran, Sub(t) t.Dispose())

        ' strSql is the last statement built, either the SELECT or the UPDATE that was running.
        If exError IsNot Nothing Then ShowErrorBox(AppGlobal.User, "外字の置き換えでエラーが発生しました。", exError, strSql)
        Return exError Is Nothing
    End Function

    Private Function 外字置換(ByVal str値 As String) As String
        For Each rowMaster As DataRow In mdt外字変換.Rows
            ' Each master row replaces every occurrence, and a NULL 正字 removes the 外字. The Load
            ' query's filter keeps empty 外字 out, which String.Replace would reject.
            str値 = str値.Replace(CStr(rowMaster("外字")), If(IsDBNull(rowMaster("正字")), "", CStr(rowMaster("正字"))))
        Next
        Return str値
    End Function

    ''' <summary>
    ''' Adds a value parameter and returns its placeholder. Placeholders are numbered in the order
    ''' they are added, which must be their order in the SQL (Jet binds them by position).
    ''' </summary>
    Private Shared Function パラメータ追加(ByVal objCmd As Common.DbCommand, ByVal objValue As Object) As String
        Dim objParameter As Common.DbParameter = objCmd.CreateParameter()
        ' The name comes from the current count, so the first parameter is @p0 and the fourth is
        ' @p3.
        objParameter.ParameterName = "@p" & objCmd.Parameters.Count.ToString
        ' Nothing becomes DBNull.Value; other values, including DBNull from a row, pass through
        ' unchanged.
        objParameter.Value = If(objValue, DBNull.Value)
        objCmd.Parameters.Add(objParameter)
        Return objParameter.ParameterName
    End Function

End Class
