Option Compare Text

Partial Public Class _22_時間別投票状況

    ''' <summary>
    ''' Writes the fold-all summary (rows of cnt_all_FoldAll: 受付場所, 受領日, 時刻コード, 性別, TCNT) to a work copy
    ''' of the template in the xlsx folder and returns its path, or "" when the template is missing.
    ''' The template holds the variable names **選挙名, **集計期間, **時刻 (header: the start time of each time code
    ''' of 速報集計時刻マスタ goes from this cell rightwards), and on its first data row **受付場所, **受領日, **男女,
    ''' **件数 and **計. Every place and day takes three rows (男, 女, 計), copies of the template's three data rows:
    ''' the counts per time code from the **件数 column rightwards, the row's sum in the **計 column.
    ''' </summary>
    Private Function WriteExcel_FoldAll(ByVal TempFileName As String, ByVal senData As ElectionData, ByVal table As DataTable) As String
        Dim strTemplatePath As String = IO.Path.Combine(GetXlsDirectoryPath(), TempFileName)
        If Not IO.File.Exists(strTemplatePath) Then Return ""
        Dim XLSName As String = calvolinCommon.GetTempXLSName(IO.Path.GetFileNameWithoutExtension(TempFileName), ".xlsx")

        Dim times As DataRow() = timeTable.AsEnumerable().OrderBy(Function(r) r.Field(Of Byte)("CodeI")).ToArray()
        Dim timeIndex As New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To times.Length - 1
            timeIndex(times(i).Field(Of Byte)("CodeI")) = i
        Next
        Dim groups = table.AsEnumerable().GroupBy(Function(r) New With {Key .場所 = Convert.ToString(r("受付場所")), Key .日 = CDate(r("受領日"))}) _
                          .OrderBy(Function(g) g.Key.場所).ThenBy(Function(g) g.Key.日).ToArray()

        Using xls As New ExcelCreator6.XlsxCreator
            xls.OpenBook(XLSName, strTemplatePath)
            xls.Cell("**選挙名").Str = senData.Name
            xls.Cell("**集計期間").Str = txtDateFrom.Text & "～" & txtDateTo.Text
            Dim posTime As Size = xls.GetVarNamePos("**時刻", 0)
            For i As Integer = 0 To times.Length - 1
                xls.Pos(posTime.Width + i, posTime.Height).Str = times(i).Field(Of DateTime)("DataD").ToString("H:mm") & "～"
            Next
            Dim posPlace As Size = xls.GetVarNamePos("**受付場所", 0)
            Dim posDay As Size = xls.GetVarNamePos("**受領日", 0)
            Dim posSex As Size = xls.GetVarNamePos("**男女", 0)
            Dim posCount As Size = xls.GetVarNamePos("**件数", 0)
            Dim posSum As Size = xls.GetVarNamePos("**計", 0)
            For g As Integer = 0 To groups.Length - 1
                Dim Y As Integer = posPlace.Height + g * 3
                If g > 0 Then
                    xls.RowInsert(Y, 3)
                    For k As Integer = 0 To 2
                        xls.RowCopy(posPlace.Height + k, Y + k)
                    Next
                End If
                ' counts(0) men, (1) women, (2) all, one entry per time code.
                Dim counts(2, times.Length - 1) As Integer
                For Each row As DataRow In groups(g)
                    Dim intTime As Integer = timeIndex(CInt(row("時刻コード")))
                    Dim intSex As Integer = If(IsDBNull(row("性別")), 0, CInt(row("性別")))
                    If intSex = SexKind.男 OrElse intSex = SexKind.女 Then counts(intSex - 1, intTime) += CInt(row("TCNT"))
                    counts(2, intTime) += CInt(row("TCNT"))
                Next
                Dim key = groups(g).Key
                Dim placeRow As DataRow = 受付場所マスタ.AsEnumerable().FirstOrDefault(Function(r) Convert.ToString(r("受付場所コード")) = key.場所)
                xls.Pos(posPlace.Width, Y).Str = If(placeRow Is Nothing, key.場所, Convert.ToString(placeRow("受付場所名")))
                xls.Pos(posDay.Width, Y).Str = AppGlobal.Format.ToJP(key.日)
                For k As Integer = 0 To 2
                    xls.Pos(posSex.Width, Y + k).Str = {"男", "女", "計"}(k)
                    Dim intSum As Integer = 0
                    For i As Integer = 0 To times.Length - 1
                        xls.Pos(posCount.Width + i, Y + k).Long = counts(k, i)
                        intSum += counts(k, i)
                    Next
                    xls.Pos(posSum.Width, Y + k).Long = intSum
                Next
            Next
            xls.CloseBook(True)
        End Using
        Return XLSName
    End Function

End Class
