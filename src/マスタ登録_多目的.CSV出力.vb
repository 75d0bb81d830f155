' Writes master tables to a CSV stream as titled sections, picks the save path through a dialog,
' and opens the signature-list form from two buttons. createCsvFile_Output writes one header line
' for the item, then for each table name queries its rows in key order and writes a caption line,
' one CSV line per row and a blank line. toCsvField quotes each value, and getCsvProgressText
' builds the animated status text. While it runs, the method updates LblStateCsv and advances
' PrgCsv by one per table, so the caller must leave PrgCsv room for that many steps.
Imports System.IO

Partial Public Class マスタ登録_多目的
    Inherits マスタ登録_Basis

    ''' <summary>共通初期化 - Prgのsleepミリ秒指定（開始時）</summary>
    Private Const CSV_SLEEP_ITEM_START As Integer = 1000
    ''' <summary>共通初期化 - Prgのsleepミリ秒指定（終了時）</summary>
    Private Const CSV_SLEEP_ITEM_END As Integer = 800
    ''' <summary>共通初期化 - Prgのsleepミリ秒指定（通常）</summary>
    Private Const CSV_SLEEP_ITEM As Integer = 100

#Region "CSV出力ロジック"

    ''' <summary>
    ''' CSVファイルを作成するメソッド［strItemTitle = 設定項目名称を設定。 strItemTables = 対象とするテーブル群を設定。］
    ''' </summary>
    ''' <param name="ioWriter">対象書込ストリーム</param>
    ''' <param name="strItemTitle">設定項目名称</param>
    ''' <param name="isTormedex">c_key/c_skey形式のテーブルかどうか</param>
    ''' <param name="strItemCodes">設定項目固有コード配列（CD）</param>
    ''' <param name="strItemTables">対象とするテーブル名群配列</param>
    ''' <returns>正常終了時はTrue、エラー発生時はFalse</returns>
    Private Function createCsvFile_Output( _
        ByRef ioWriter As StreamWriter, _
        ByRef strItemTitle As String, _
        ByRef isTormedex As Boolean, _
        ByRef strItemCodes() As String, _
        ByRef strItemTables() As String _
    ) As Boolean

        ' 対象テーブルの指定がなければ対象なしとして除外
        If strItemTables Is Nothing Then Return True

        ' 配列要素が存在しなければ対象なしとして除外
        If strItemTables.Length < 1 Then Return True

        ' タイトル内に全角コロンが入っている場合、コロンより前の文字列のみを表示に使用する
        Dim strCaptionTitle As String = strItemTitle
        ' IndexOf returns -1 when there is no full-width colon, and the whole title is kept. With
        ' "地区：説明" the colon is at 2, so the caption becomes "地区". Only the status label uses the
        ' shortened caption; the header line written to the file keeps the full title.
        Dim intCheckColon As Integer = strItemTitle.IndexOf("："c)
        If intCheckColon >= 0 Then
            strCaptionTitle = strItemTitle.Substring(0, intCheckColon).Trim
        End If

        ' 外部処理ステータス更新（項目準備段階）
        Me.LblStateCsv.Text = strCaptionTitle & "のデータ取得準備中"
        ' DoEvents lets the label repaint before Sleep blocks the UI thread, so the preparing text
        ' stays visible for the pause.
        Application.DoEvents()
        Threading.Thread.Sleep(CSV_SLEEP_ITEM_START)

        ' Becomes False only in the Catch block, so an empty or missing table list counts as
        ' success.
        Dim isSuccess As Boolean = True

        ' クエリに使用する変数の宣言と初期化
        Dim objDataTable As DataTable = Nothing
        ' Declared outside the Try so the Catch block can pass the query that was running to the
        ' error box.
        Dim strSQL As String = Nothing

        Try

            ' 書き込み開始行（設定項目名称）
            ioWriter.WriteLine("●＝＝＝＝＝＝＝＝＝＝＝＝＝【" & strItemTitle & "】＝＝＝＝＝＝＝＝＝＝＝＝＝●")

            Dim intMasterIndex As Integer

            ' When strItemCodes is given, it is read with the same index, so it must have at least
            ' as many elements as strItemTables.
            For intMasterIndex = 0 To strItemTables.Length - 1

                '外部処理ステータス更新（抽出項目名）
                If strItemCodes IsNot Nothing Then
                    ' With code "A01" at index 1 the label reads "A01処理中 ．", and the dots grow as
                    ' the index rises.
                    LblStateCsv.Text = strItemCodes(intMasterIndex) & getCsvProgressText(intMasterIndex)
                Else
                    LblStateCsv.Text = getCsvProgressText(intMasterIndex)
                End If
                Application.DoEvents()

                Dim strDbObjectName As String = strItemTables(intMasterIndex)

                ' Only this one name is checked. When IsTable reports that it is not a table, the
                ' FROM clause uses whatever FromViewToSQL returns, while the caption line still
                ' shows the original name.
                If strDbObjectName.Equals("速報集計時刻当日マスタ") Then
                    If AppGlobal.DB.IsTable(strDbObjectName) = False Then
                        strDbObjectName = AppGlobal.DB.FromViewToSQL(strDbObjectName)
                    End If
                End If

                ' isTormedex picks both the ORDER BY columns and the column list written below. Each
                ' table must have the matching columns, or the query or the row access throws.
                If isTormedex Then
                    '対象テーブルの取得
                    strSQL = "SELECT * FROM " & strDbObjectName & " ORDER BY c_key ASC, c_skey ASC;"
                Else
                    '対象テーブルの取得
                    strSQL = "SELECT * FROM " & strDbObjectName & " ORDER BY CodeI ASC,CodeS ASC;"
                End If

                objDataTable = AppGlobal.DB.GetDataTable(strSQL)

                ' The caption reads "code：table" when codes are given, and "※ table" when they are
                ' not.
                If strItemCodes IsNot Nothing Then
                    '書き込み項目名
                    ioWriter.WriteLine(strItemCodes(intMasterIndex) & "：" & strItemTables(intMasterIndex))
                Else
                    '書き込み項目名
                    ioWriter.WriteLine("※ " & strItemTables(intMasterIndex))
                End If

                Dim intItemIndex As Integer
                ' A table with no rows still gets its caption line and the blank separator line.
                For intItemIndex = 0 To objDataTable.Rows.Count - 1

                    If isTormedex Then
                        ' The 11 tormedex columns are written in a fixed order. Each value is
                        ' trimmed before quoting, so leading and trailing spaces never reach the
                        ' file.
                        Dim strLine As String = _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_id")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_key")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_skey")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_data")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_wk")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_swk")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_ad")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_seki")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_scd")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_ad1")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("c_ad2")).Trim)
                        ioWriter.WriteLine(strLine)
                    Else
                        ' The 9 columns of the CodeI/CodeS layout, with each value trimmed and
                        ' quoted in the same way.
                        Dim strLine As String = _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("ID")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("設定端末")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("CodeI")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("CodeS")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("DataI")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("DataS")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("DataD")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("UpdateTime")).Trim) & "," & _
                        toCsvField(Me.GetString(objDataTable.Rows(intItemIndex)("UpdateUser")).Trim)
                        ioWriter.WriteLine(strLine)
                    End If
                    ' Processes pending window messages after every row so the form stays
                    ' responsive during large tables.
                    Application.DoEvents()

                Next

                ' Setting the table to Nothing after Dispose keeps the Catch block from disposing
                ' it a second time. Clearing strSQL means an error after this point reports an
                ' empty query.
                objDataTable.Dispose()
                objDataTable = Nothing
                strSQL = String.Empty

                '項目間の改行
                ioWriter.WriteLine(String.Empty)
                Threading.Thread.Sleep(CSV_SLEEP_ITEM)
                ' One step per finished table. An exception part-way through leaves the bar at the
                ' count of tables completed so far.
                Me.PrgCsv.Value += 1

            Next

            ' 外部処理ステータス更新（項目完了）
            Me.LblStateCsv.Text = strCaptionTitle & "のデータ取得完了"
            Application.DoEvents()
            Threading.Thread.Sleep(CSV_SLEEP_ITEM_END)

        Catch ex As Exception
            ' The error box gets the query of the table being read when the failure happened, and
            ' the method returns False instead of rethrowing.
            Me.ShowErrorBox(AppGlobal.User, "CSVファイルの出力中にエラーが発生しました。", ex, strSQL)

            isSuccess = False

            If objDataTable IsNot Nothing Then
                objDataTable.Dispose()
                objDataTable = Nothing
            End If

        End Try

        Return isSuccess

    End Function

    ''' <summary>
    ''' (|index| Mod 6) + 4 ranges from 4 to 9, and "処理中 " is already 4 characters. Index 0 adds no
    ''' dots, index 1 adds one, and index 5 adds five. Index 6 wraps back to none, so the dots cycle
    ''' as tables advance.
    ''' </summary>
    Private Function getCsvProgressText(ByRef intIndex As Integer) As String

        Dim intRemainder As Integer = (Math.Abs(intIndex) Mod 6) + 4

        Return ("処理中 ".PadRight(intRemainder, "．"c))
    End Function

    ''' <summary>
    ''' Values containing a comma, a double quote, CR or LF are wrapped in quotes, with inner quotes
    ''' doubled. For example, a"b,c becomes "a""b,c", and plain values are returned unchanged.
    ''' </summary>
    Private Function toCsvField(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return strValue
        Return """" & strValue.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' CSV保存するパスを取得する
    ''' </summary>
    ''' <param name="strDefaultDir">検索対象とするディレクトリパス</param>
    ''' <param name="strDefaultFile">標準的に付与するファイル名称</param>
    ''' <returns>指定されたCSVパス（キャンセル時は長さが0の文字列を返却）</returns>
    Private Function getSaveCsvFilePath(ByRef strDefaultDir As String, ByVal strDefaultFile As String) As String

        Dim strFilePath As String = String.Empty
        Dim objException As Exception = Nothing
        Dim objSaveFileDialog As New SaveFileDialog

        Try

            With objSaveFileDialog

                .Title = "書き込みCSVファイルを選択もしくはファイル名を入力"
                .Filter = "CSVファイル(*.csv)|*.csv"
                .FileName = strDefaultFile
                .InitialDirectory = strDefaultDir
                ' CheckFileExists False lets the user type a name for a file that does not exist
                ' yet, while CheckPathExists still requires an existing folder.
                .CheckPathExists = True
                .CheckFileExists = False
                ' No confirmation appears when an existing file is chosen. What happens to that
                ' file depends on how the caller opens its writer.
                .OverwritePrompt = False
                .RestoreDirectory = True

                If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    strFilePath = .FileName
                End If

            End With

        Catch ex As Exception
            objException = ex
        End Try

        ' The dialog is disposed on both the success path and the error path, and only then is any
        ' captured exception rethrown to the caller.
        objSaveFileDialog.Dispose()
        objSaveFileDialog = Nothing

        If objException IsNot Nothing Then Throw objException

        Return strFilePath

    End Function

#End Region

    ''' <summary>
    ''' Both buttons use the same default form instance and set both properties before the modal
    ''' ShowDialog, so values left over from an earlier opening are always replaced.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        My.Forms.マスタ登録_多目的_G_署名簿.p_TTL = "無効事由（署名人）"
        My.Forms.マスタ登録_多目的_G_署名簿.p_ID = "SGJ00"
        My.Forms.マスタ登録_多目的_G_署名簿.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the same form as Button1, passing the 代筆者 title and the SGJ01 ID instead.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        My.Forms.マスタ登録_多目的_G_署名簿.p_TTL = "無効事由（代筆者）"
        My.Forms.マスタ登録_多目的_G_署名簿.p_ID = "SGJ01"
        My.Forms.マスタ登録_多目的_G_署名簿.ShowDialog()
    End Sub

End Class
