Option Compare Text

''' <summary>
''' 署名簿審査録: the examination result of the signatures of the execution date (p_sDayVal), limited to the
''' districts of p_Tok: all signatures, valid (照合 0), invalid (照合 1 and up), and the invalid ones per reason of
''' the 汎用マスタ SGJ00 codes. Written to a copy of the template RPT[\Custom]\署名簿審査録.xlsx and printed,
''' previewed or saved. The template holds the variable names **執行日, **署名総数, **有効数, **無効数, and on one row
''' **事由 and **事由数 (a reason's name and count; the next reasons go on the rows below).
''' </summary>
Public Class 署名簿審査録
    Inherits 帳票_Basis

    Public p_sDayVal As Date                 '執行日(帳票メニューから)
    Public p_Tok As String = ""              '投票区コードの一覧(帳票メニューから)

    Private Const rep_name As String = "署名簿審査録"

    Private Sub Command_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click, cmdPreview.Click, cmdSave.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim XLSName As String = WritePrintData()
        System.Windows.Forms.Cursor.Current = Cursors.Arrow
        If XLSName <> "" Then ShowExcelFile(sender Is cmdPreview, sender Is cmdSave, XLSName, rep_name)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 帳票データを作業用のExcelファイルに書き、そのファイル名を返す(データや雛形が無いときは空文字)
    ''' </summary>
    Private Function WritePrintData() As String
        Dim Table As DataTable
        ' The LEFT JOIN keeps signatures without a register row when every district is wanted.
        Using cmd As System.Data.Common.DbCommand = AppGlobal.DB.GetConnection().CreateCommand()
            Dim sql As String = "SELECT s.照合, COUNT(*) AS 件数" &
                " FROM 署名簿情報 AS s LEFT JOIN 選挙人台帳 AS d ON s.個人番号 = d.個人番号 AND s.名簿区分 = d.名簿区分 AND s.執行日 = d.執行日" &
                " WHERE s.執行日 = " & Database.AddParameter(cmd, p_sDayVal.Date)
            If p_Tok <> "" Then sql &= " AND d.投票区コード IN (" & String.Join(",", p_Tok.Split(","c).Select(Function(c) Database.AddParameter(cmd, c.Trim().Trim("'"c))).ToArray()) & ")"
            cmd.CommandText = sql & " GROUP BY s.照合;"
            Table = AppGlobal.DB.GetDataTable(cmd)
        End Using
        If Table.Rows.Count = 0 Then
            ShowInformationBox(Me, gMsgBox("", "A015", 0))
            Return ""
        End If
        ' 照合 code → count; signatures not yet examined (照合 empty) count in the total only.
        Dim Counts As New Dictionary(Of Integer, Integer)
        Dim intAll As Integer = 0
        For Each row As DataRow In Table.Rows
            intAll += CInt(row("件数"))
            If row("照合") IsNot DBNull.Value Then Counts(CInt(row("照合"))) = CInt(row("件数"))
        Next
        Dim Reasons As DataTable = AppGlobal.DB.GetDataTable("SELECT CodeI, DataS FROM 汎用マスタ WHERE ID = 'SGJ00' AND CodeI > 0 ORDER BY CodeI;")

        ' A template under RPT\Custom takes precedence over the standard one under RPT.
        Dim strTemplatePath As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "RPT", "Custom", rep_name & ".xlsx")
        If Not IO.File.Exists(strTemplatePath) Then strTemplatePath = IO.Path.Combine(My.Application.Info.DirectoryPath, "RPT", rep_name & ".xlsx")
        If Not IO.File.Exists(strTemplatePath) Then
            System.Windows.Forms.MessageBox.Show("印刷ﾃﾞｰﾀ用ファイルを取得できません。", "印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End If

        Dim XLSName As String = GetTempXLSName(rep_name, ".xlsx")
        Using TBox As New ExcelCreator6.XlsxCreator
            TBox.OpenBook(XLSName, strTemplatePath)
            Dim posName As Size = TBox.GetVarNamePos("**事由", 0)
            Dim posCount As Size = TBox.GetVarNamePos("**事由数", 0)
            TBox.Cell("**執行日").Str = AppGlobal.Format.ToJP(p_sDayVal)
            TBox.Cell("**署名総数").Long = intAll
            TBox.Cell("**有効数").Long = If(Counts.ContainsKey(0), Counts(0), 0)
            TBox.Cell("**無効数").Long = Counts.Where(Function(c) c.Key <> 0).Sum(Function(c) c.Value)
            For I As Integer = 0 To Reasons.Rows.Count - 1
                Dim intCode As Integer = CInt(Reasons.Rows(I).Item("CodeI"))
                TBox.Pos(posName.Width, posName.Height + I).Str = Convert.ToString(Reasons.Rows(I).Item("DataS"))
                TBox.Pos(posCount.Width, posName.Height + I).Long = If(Counts.ContainsKey(intCode), Counts(intCode), 0)
            Next
            TBox.CloseBook(True)
        End Using
        Return XLSName
    End Function

End Class
