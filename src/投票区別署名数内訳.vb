' Command_Click calls WritePrintData, which gets one row per polling district with its signature
' count and valid count, fills a temporary copy of the template, and returns the copy's path. An
' empty path means there was no data or no template, so nothing is shown. The invalid count is
' never queried; it is always the total minus the valid count. The template's variable-name cells
' give the column of each value and the row of the first entry.
Option Compare Text

''' <summary>
''' 投票区別署名数内訳: the signatures of the execution date (p_sDayVal), limited to the districts of p_Tok,
''' counted per polling district (valid, invalid, total), written to a copy of the template
''' RPT[\Custom]\投票区別署名数内訳.xlsx and printed, previewed or saved.
''' The template's first data row holds the variable names **投票区, **投票区名, **有効数, **無効数 and **署名数;
''' it has 20 data rows (more are inserted as copies of the second), and **有効計, **無効計, **署名計 take the totals.
''' </summary>
Public Class 投票区別署名数内訳
    Inherits 帳票_Basis

    Public p_sDayVal As Date                 '執行日(帳票メニューから)
    Public p_Tok As String = ""              '投票区コードの一覧(帳票メニューから)

    Private Const rep_name As String = "投票区別署名数内訳"
    Private Const TBMaxRow As Integer = 20   '雛形のデータ行数

    Private Sub Command_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click, cmdPreview.Click, cmdSave.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim XLSName As String = WritePrintData()
        System.Windows.Forms.Cursor.Current = Cursors.Arrow
        ' The two flags say whether Preview or Save was pressed; cmdPrint passes both as False.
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
        Using cmd As System.Data.Common.DbCommand = AppGlobal.DB.GetConnection().CreateCommand()
            ' The CASE adds 1 for each signature with 照合 0 and 0 for any other value, so 有効数 is
            ' the valid count. The INNER JOIN drops signatures that have no matching register row.
            Dim sql As String = "SELECT d.投票区コード, t.投票区名, COUNT(*) AS 署名数, SUM(" & AppGlobal.DB.QueryCaseWhen("s.照合 = 0", "1", "1 = 1", "0") & ") AS 有効数" &
                " FROM (署名簿情報 AS s INNER JOIN 選挙人台帳 AS d ON s.個人番号 = d.個人番号 AND s.名簿区分 = d.名簿区分 AND s.執行日 = d.執行日)" &
                " LEFT JOIN 投票区情報 AS t ON d.投票区コード = t.投票区コード" &
                " WHERE s.執行日 = " & Database.AddParameter(cmd, p_sDayVal.Date)
            ' Each comma-separated code has its spaces and single quotes trimmed and becomes its
            ' own parameter. For example, "'01', '02'" gives IN (01, 02) as two parameters.
            If p_Tok <> "" Then sql &= " AND d.投票区コード IN (" & String.Join(",", p_Tok.Split(","c).Select(Function(c) Database.AddParameter(cmd, c.Trim().Trim("'"c))).ToArray()) & ")"
            cmd.CommandText = sql & " GROUP BY d.投票区コード, t.投票区名 ORDER BY d.投票区コード;"
            Table = AppGlobal.DB.GetDataTable(cmd)
        End Using
        ' No matching signatures in the selected districts means no workbook is made.
        If Table.Rows.Count = 0 Then
            ShowInformationBox(Me, gMsgBox("", "A015", 0))
            Return ""
        End If

        Dim strTemplatePath As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "RPT", "Custom", rep_name & ".xlsx")
        ' The template in RPT\Custom is used when it exists; otherwise the one in RPT is used.
        If Not IO.File.Exists(strTemplatePath) Then strTemplatePath = IO.Path.Combine(My.Application.Info.DirectoryPath, "RPT", rep_name & ".xlsx")
        If Not IO.File.Exists(strTemplatePath) Then
            System.Windows.Forms.MessageBox.Show("印刷ﾃﾞｰﾀ用ファイルを取得できません。", "印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End If

        Dim XLSName As String = GetTempXLSName(rep_name, ".xlsx")
        ' Index 0 holds the valid total, 1 the invalid total and 2 the overall total.
        Dim Total(2) As Integer                  '有効計・無効計・署名計
        Using TBox As New ExcelCreator6.XlsxCreator
            TBox.OpenBook(XLSName, strTemplatePath)
            Dim TBSize() As Size = (From name As String In {"**投票区", "**投票区名", "**有効数", "**無効数", "**署名数"} Select TBox.GetVarNamePos(name, 0)).ToArray()
            ' With 23 districts, 3 rows are inserted just below the second data row. The second
            ' data row is then copied into each of them, so the table has 23 formatted rows.
            If Table.Rows.Count > TBMaxRow Then
                TBox.RowInsert(TBSize(0).Height + 2, Table.Rows.Count - TBMaxRow)
                For I As Integer = 1 To Table.Rows.Count - TBMaxRow
                    TBox.RowCopy(TBSize(0).Height + 1, TBSize(0).Height + 1 + I)
                Next
            End If
            For I As Integer = 0 To Table.Rows.Count - 1
                Dim Y As Integer = TBSize(0).Height + I
                Dim intAll As Integer = CInt(Table.Rows(I).Item("署名数"))
                Dim intValid As Integer = CInt(Table.Rows(I).Item("有効数"))
                TBox.Pos(TBSize(0).Width, Y).Str = Convert.ToString(Table.Rows(I).Item("投票区コード"))
                TBox.Pos(TBSize(1).Width, Y).Str = Convert.ToString(Table.Rows(I).Item("投票区名"))
                TBox.Pos(TBSize(2).Width, Y).Long = intValid
                TBox.Pos(TBSize(3).Width, Y).Long = intAll - intValid
                TBox.Pos(TBSize(4).Width, Y).Long = intAll
                Total(0) += intValid : Total(1) += intAll - intValid : Total(2) += intAll
                ' A page holds 20 districts: entries 21, 41, ... start a new page.
                If I >= TBMaxRow AndAlso I Mod TBMaxRow = 0 Then TBox.Pos(TBSize(0).Width, Y, TBSize(4).Width, Y).Break = True
            Next
            ' The totals are written after the loop, once every district has been added.
            TBox.Cell("**有効計").Long = Total(0)
            TBox.Cell("**無効計").Long = Total(1)
            TBox.Cell("**署名計").Long = Total(2)
            TBox.CloseBook(True)
        End Using
        ' The path is returned only after the book is closed.
        Return XLSName
    End Function

End Class
