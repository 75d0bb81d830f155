Option Compare Text

Partial Public Class _06_異動者一覧
    Inherits 帳票_Basis

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 印刷開始 prints and プレビュー (and the hidden dbg button) previews the list as a workbook;
    ''' CSV集計 saves the same rows as a CSV file.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_0.Click, _Command2_1.Click, _Command2_2.Click
        Dim dt As DataTable = Nothing
        Try
            ' The wait cursor and the status text stay until Finally, which restores the cursor
            ' and clears the bar on every exit.
            Me.Cursor = Cursors.WaitCursor
            job_msg.Text = "データ抽出中・・" : job_msg.Refresh()
            ' An empty table also comes back when no reason box or neither 修正区分 box is ticked, so
            ' that case ends with the no-data message too.
            dt = Get異動者一覧()
            If dt.Rows.Count = 0 Then
                job_msg.Text = "印刷の対象となるデータは有りませんでした。"
                ' Returning inside Try still runs Finally, so the table is disposed and the cursor
                ' restored.
                Return
            End If
            j_bar.Value = 50
            job_msg.Text = "データ出力中・・" : job_msg.Refresh()
            ' The buttons are told apart by reference; for the workbook path the first argument to
            ' ShowExcelFile is False only for _Command2_0.
            If eventSender Is _Command2_2 Then
                ShowSaveToCsv(cdlgSaveSave, _Command2_2.Text, "異動者一覧", dt)
            Else
                ShowExcelFile(eventSender IsNot _Command2_0, False, Write異動者一覧(dt), "異動者一覧")
            End If
            job_msg.Text = ""
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "異動者一覧の出力中にエラーが発生しました。", ex)
        Finally
            ' dt stays Nothing when Get異動者一覧 throws, hence the check.
            If dt IsNot Nothing Then dt.Dispose()
            j_bar.Value = 0
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' One row per change entry of the selected election's roll. A person is listed when one of
    ''' his entries has a ticked reason and 修正区分 and lies in the period; with _chk_opt_4 all of
    ''' that person's entries are printed, otherwise only the matching ones.
    ''' </summary>
    Private Function Get異動者一覧() As DataTable
        Dim senkyo As ElectionData = SenkyoInf(Bx_senkyo.SelectedIndex)
        ' Every condition in w is prefixed with this alias: "x." points it at the correlated
        ' subquery's rows, so a person qualifies through any matching entry while all his i rows
        ' are returned; "i." filters the joined entries themselves.
        Dim a As String = If(_chk_opt_4.Checked, "x.", "i.")
        Using cmd As System.Data.Common.DbCommand = AppGlobal.DB.GetConnection().CreateCommand()
            ' Values enter through Database.AddParameter, whose returned text is spliced into sql,
            ' so parameters are added to cmd in the order their placeholders appear. The INNER
            ' JOIN drops entries without a roll row, while the LEFT JOINs keep rows whose reason
            ' or district name is missing.
            Dim sql As String = "SELECT s.投票区コード, t.c_data AS 投票区名, s.簿冊番号, s.頁番号, s.行番号, s.漢字氏名, s.カナ氏名, s.生年月日" &
                ", s.現住所１, s.現住所２, j.名称 AS 異動事由, i.異動日, i.異動処理日" &
                " FROM ((選挙人異動情報 AS i INNER JOIN 選挙人台帳 AS s" &
                " ON s.個人番号 = i.個人番号 AND s.名簿区分 = i.名簿区分 AND s.執行日 = i.執行日)" &
                " LEFT JOIN 異動事由コードマスタ AS j" &
                " ON j.名簿区分 = i.名簿区分 AND j.異動事由種別 = i.異動事由種別 AND j.異動事由コード = i.異動事由コード)" &
                " LEFT JOIN 投票区マスタ AS t ON t.c_key = s.投票区コード" &
                " WHERE i.執行日 = " & Database.AddParameter(cmd, senkyo.ExecuteDay.Date) &
                " AND i.名簿区分 = " & Database.AddParameter(cmd, CInt(senkyo.ListCode).ToString)

            ' District: the polls handed over by the report menu, else the ward tab, else the code range.
            Dim 投票区() As String = Nothing
            ' Each code is trimmed of spaces and single quotes, so "'001', '002'" yields 001 and
            ' 002.
            If p_Tok <> "" Then
                投票区 = p_Tok.Split(","c).Select(Function(c) c.Trim().Trim("'"c)).ToArray()
            ElseIf SSTab2.SelectedIndex = 1 AndAlso AreaTab.選挙区開票区Container IsNot Nothing Then
                投票区 = AreaTab.選挙区開票区Container.LoadTokSpanCodes().DefaultIfEmpty("").ToArray()
            End If
            ' A tab selection with no codes arrives as one empty string, giving IN with a single
            ' empty code rather than no district filter.
            If 投票区 IsNot Nothing Then
                sql &= " AND s.投票区コード IN (" & String.Join(",", 投票区.Select(Function(c) Database.AddParameter(cmd, c))) & ")"
            Else
                ' The bounds compare as text, and either one may be blank to leave that end open.
                If _i_tok_0.Text.Trim <> "" Then sql &= " AND s.投票区コード >= " & Database.AddParameter(cmd, _i_tok_0.Text.Trim)
                If _i_tok_1.Text.Trim <> "" Then sql &= " AND s.投票区コード <= " & Database.AddParameter(cmd, _i_tok_1.Text.Trim)
            End If
            ' DateTime.MinValue means no 抹消 date was handed over.
            If p_mDate <> DateTime.MinValue Then
                sql &= " AND EXISTS (SELECT 1 FROM 一括登録４抹情報 AS m WHERE m.個人番号 = s.個人番号 AND m.名簿区分 = s.名簿区分" &
                       " AND m.執行日 = s.執行日 AND m.指定抹消対象日 = " & Database.AddParameter(cmd, CInt(AppGlobal.Format.ToGG(p_mDate, "yyyyMMdd"))) & ")"
            End If
            ' With both boxes ticked no 照合 condition is added, so only a 署名簿情報 row must exist; one
            ' box alone picks 照合 = 0 or non-zero.
            If chk_Yuko.Checked OrElse chk_Muko.Checked Then
                sql &= " AND EXISTS (SELECT 1 FROM 署名簿情報 AS g WHERE g.個人番号 = s.個人番号 AND g.名簿区分 = s.名簿区分 AND g.執行日 = s.執行日" &
                       If(chk_Yuko.Checked = chk_Muko.Checked, "", If(chk_Yuko.Checked, " AND g.照合 = 0", " AND g.照合 <> 0")) & ")"
            End If

            ' Reason checkboxes in the order Bx_senkyo_SelectedIndexChanged labels them: kind 0 = 住基, kind 1 = the roll's own master.
            Dim w As String = ""
            For Each m As Tuple(Of CheckBox, Integer, Integer) In {
                    Tuple.Create(_chkTaisho_9, 0, CInt(ChangeCodeKind00.国外転出)), Tuple.Create(_chkTaisho_3, 0, CInt(ChangeCodeKind00.県外転出)),
                    Tuple.Create(_chkTaisho_4, 0, CInt(ChangeCodeKind00.県内転出)), Tuple.Create(_chkTaisho_10, 0, CInt(ChangeCodeKind00.転出取消)),
                    Tuple.Create(_chkTaisho_1, 0, CInt(ChangeCodeKind00.死亡)), Tuple.Create(_chkTaisho_7, 0, CInt(ChangeCodeKind00.職権消除)),
                    Tuple.Create(_chkTaisho_12, 0, CInt(ChangeCodeKind00.職権回復)), Tuple.Create(_chkTaisho_0, 1, CInt(ChangeCodeKind01.十一条)),
                    Tuple.Create(_chkTaisho_2, 1, CInt(ChangeCodeKind01.誤載)), Tuple.Create(_chkTaisho_5, 1, CInt(ChangeCodeKind01.新住所地)),
                    Tuple.Create(_chkTaisho_8, 1, CInt(ChangeCodeKind01.四ヶ月抹消)), Tuple.Create(_chkTaisho_6, 1, CInt(ChangeCodeKind01.補正登録)),
                    Tuple.Create(_chkTaisho_ZaigaiIten, 1, CInt(ChangeCodeKind01.在外移転))}
                ' Each ticked box adds "(kind AND code)", joined by OR; the first one opens a
                ' parenthesis that is closed after the loop, so two ticks give "((…) OR (…))".
                If m.Item1.Checked Then w &= If(w = "", "(", " OR ") & "(" & a & "異動事由種別 = " & Database.AddParameter(cmd, m.Item2) & " AND " & a & "異動事由コード = " & Database.AddParameter(cmd, m.Item3) & ")"
            Next
            ' This returns before any query runs.
            If w = "" OrElse Not (chk_jType_0.Checked OrElse chk_jType_1.Checked) Then Return New DataTable
            w &= ")"
            If _opt_day_0.Checked Then
                ' 異動日 is compared as the integer of its yyyyMMdd text, both ends inclusive.
                w &= " AND " & a & "異動日 BETWEEN " & Database.AddParameter(cmd, CInt(AppGlobal.Format.ToGG(AppGlobal.Format.ParseDate(_i_day_0.Text), "yyyyMMdd"))) &
                     " AND " & Database.AddParameter(cmd, CInt(AppGlobal.Format.ToGG(AppGlobal.Format.ParseDate(_i_day_1.Text), "yyyyMMdd")))
            ElseIf _opt_day_1.Checked Then
                ' Start and end get hours and minutes from the time boxes, at second 0 and second
                ' 59; 9 and 30 to 17 and 45 covers 9:30:00 to 17:45:59. Val turns blank boxes into
                ' 0.
                w &= " AND " & a & "異動処理日 BETWEEN " & Database.AddParameter(cmd, AppGlobal.Format.ParseDate(_i_day_0.Text).Add(New TimeSpan(Val(_i_tim_2.Text), Val(_i_tim2_0.Text), 0))) &
                     " AND " & Database.AddParameter(cmd, AppGlobal.Format.ParseDate(_i_day_1.Text).Add(New TimeSpan(Val(_i_tim_3.Text), Val(_i_tim2_1.Text), 59)))
            End If
            ' 修正区分: 選管 entries carry "1", 住基 (host import) entries "0" or nothing.
            If chk_jType_0.Checked <> chk_jType_1.Checked Then
                ' NULL is tested on its own because "<> '1'" is not true for a NULL value in SQL.
                w &= If(chk_jType_1.Checked, " AND " & a & "異動修正区分 = '1'", " AND (" & a & "異動修正区分 IS NULL OR " & a & "異動修正区分 <> '1')")
            End If
            If _chk_opt_4.Checked Then
                ' The subquery matches the same person, roster and execution day as the outer
                ' entry.
                sql &= " AND EXISTS (SELECT 1 FROM 選挙人異動情報 AS x WHERE x.個人番号 = i.個人番号 AND x.名簿区分 = i.名簿区分 AND x.執行日 = i.執行日 AND " & w & ")"
            Else
                sql &= " AND " & w
            End If
            ' The date sort uses the same date column the period filter chose; otherwise rows
            ' follow roll position, then change date.
            sql &= If(_optSort_0.Checked, " ORDER BY " & If(_opt_day_1.Checked, "i.異動処理日", "i.異動日") & ", s.投票区コード, s.簿冊番号, s.頁番号, s.行番号",
                                          " ORDER BY s.投票区コード, s.簿冊番号, s.頁番号, s.行番号, i.異動日")
            cmd.CommandText = sql
            Return AppGlobal.DB.GetDataTable(cmd)
        End Using
    End Function

    ''' <summary>
    ''' Writes the list to a work .xlsx: the title, a header row, then one row per entry (dates in
    ''' era form); with 投票区で改頁 each new district starts a page. Returns the file name.
    ''' </summary>
    Private Function Write異動者一覧(ByVal dt As DataTable) As String
        Dim XLSName As String = GetTempXLSName("異動者一覧", ".xlsx")
        Using xls As New ExcelCreator6.XlsxCreator
            xls.CreateBook(XLSName, 1, ExcelCreator6.xlVersion.x2010)
            ' Row 0 holds the title, or the form caption when mTitle is empty, a full-width space
            ' and the election name.
            xls.Pos(0, 0).Str = If(mTitle <> "", mTitle, Me.Text) & "　" & Bx_senkyo.Text
            For c As Integer = 0 To dt.Columns.Count - 1
                ' Row 1 shows the SQL aliases, so renaming an alias changes the printed header.
                xls.Pos(c, 1).Str = dt.Columns(c).ColumnName
            Next
            For r As Integer = 0 To dt.Rows.Count - 1
                For c As Integer = 0 To dt.Columns.Count - 1
                    ' Columns whose name ends in 日 (生年月日, 異動日, 異動処理日) go through ToJP; the others
                    ' print ToString, which gives an empty string for DBNull.
                    xls.Pos(c, r + 2).Str = If(dt.Columns(c).ColumnName.EndsWith("日"), AppGlobal.Format.ToJP(dt.Rows(r)(c)), dt.Rows(r)(c).ToString)
                Next
                ' A break goes on each row whose district differs from the row above, never on the
                ' first row; under the date sort districts interleave, so breaks can fall on many
                ' rows.
                If chk_ido.Checked AndAlso r > 0 AndAlso Not dt.Rows(r)("投票区コード").Equals(dt.Rows(r - 1)("投票区コード")) Then
                    xls.Pos(0, r + 2, dt.Columns.Count - 1, r + 2).Break = True
                End If
            Next
            xls.CloseBook(True)
        End Using
        ' The caller passes this path straight to ShowExcelFile.
        Return XLSName
    End Function

End Class
