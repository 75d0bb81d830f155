' Loads lookup data from database tables into arrays and fields used by the host transfer,
' validates the transfer settings form, and handles the list, grid, tab and checkbox events that
' edit the transfer item grid. Each loader builds a SELECT, reads a DataTable, copies rows into
' structures, disposes the table in Finally, and on error shows a message box with the SQL and
' returns False. 執行日ＩＤマスタ取得 must run before 執行日ＩＤ取得 reads mobj執行日ＩＤ. その他マスタ取得 chains two
' single-value lookups and stops at the first failure. Option Compare Text makes the string
' comparisons here case-insensitive.
Option Compare Text

Imports Mirenia.ホスト連携_Basis
Imports Mirenia.AppConst
Imports Mirenia.AppConst.CodeMst
Imports Mirenia.AppConst.ExternalApp
Imports Mirenia.SettingFile

Partial Public Class ホスト連携_ホスト転送
    Inherits ホスト連携_Basis

    ''' <summary>
    ''' Reads every row of the table named by strマスタ, sorted by CodeS, into objマスタ as pairs: CodeS
    ''' becomes str内部コード and DataS becomes strホスト側コード.
    ''' </summary>
    Private Function マスタデータ取得(ByVal strマスタ As String, ByRef objマスタ() As stコード変換マスタ) As Boolean
        マスタデータ取得 = False

        Dim i As Integer
        Dim intCnt As Integer = -1, strSQL As String, e As MessageDialogErrorException = Nothing

        strSQL = "SELECT * FROM " & strマスタ
        strSQL &= " ORDER BY CodeS"

        ' An upper bound of -1 makes a zero-length array, so whatever the caller passed in is
        ' discarded and an empty table leaves an empty array while still returning True.
        ReDim objマスタ(intCnt)

        Dim dt As DataTable = Nothing
        Try
            dt = AppGlobal.DB.GetDataTable(strSQL)

            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    intCnt = intCnt + 1
                    ' The array grows by one element per row, so three rows give lengths 1, 2 and
                    ' 3 in turn and end with indexes 0 to 2.
                    ReDim Preserve objマスタ(intCnt)

                    With objマスタ(intCnt)
                        .str内部コード = GetString(dt.Rows(i).Item("CodeS"))
                        .strホスト側コード = GetString(dt.Rows(i).Item("DataS"))
                    End With
                Next
            End If
        Catch ex As MessageDialogErrorException
            ' Database errors that are not already MessageDialogErrorException are wrapped in
            ' ExceptionDbSelect, so one error path below reports both kinds.
            e = ex

        Catch ex As Exception
            e = New ExceptionDbSelect(ex.Message, ex)

        Finally
            ' Finally disposes the table whether the read succeeded or threw.
            If (dt IsNot Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        If (e IsNot Nothing) Then
            ' The error box includes the SQL text, and the function keeps its initial False.
            ShowErrorBox(AppGlobal.User, strマスタ & "データの取得中にエラーが発生しました。", e, strSQL)
        Else
            マスタデータ取得 = True
        End If
    End Function

    ''' <summary>
    ''' Returns the ID of the first entry whose date equals dat執行日, or "" if none does. Expects
    ''' 執行日ＩＤマスタ取得 to have run, since the array is allocated there.
    ''' </summary>
    Private Function 執行日ＩＤ取得(ByVal dat執行日 As Date) As String
        執行日ＩＤ取得 = ""

        Dim i As Integer
        For i = 0 To mobj執行日ＩＤ.Length - 1
            ' The comparison is exact Date equality, so a stored date with a time part does not
            ' match a date-only argument.
            If (mobj執行日ＩＤ(i).執行日 = dat執行日) Then
                執行日ＩＤ取得 = mobj執行日ＩＤ(i).執行日ＩＤ
                ' Leaving at the first match means that when two entries share a date, the one
                ' earlier in the array wins.
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Fills mobj執行日ＩＤ from 執行日IDマスタ, with CodeI as the ID and DataD as the date. There is no ORDER
    ''' BY, so the database's row order decides which duplicate date 執行日ＩＤ取得 finds first.
    ''' </summary>
    Private Function 執行日ＩＤマスタ取得() As Boolean
        執行日ＩＤマスタ取得 = False

        Dim i As Integer, intCnt As Integer, strSQL As String, e As MessageDialogErrorException = Nothing

        strSQL = "SELECT CodeI,DataD"
        strSQL &= " FROM 執行日IDマスタ"
        ' Rows with a null date are excluded, so every loaded entry has a date from DataD.
        strSQL &= " WHERE DataD IS NOT NULL"

        Dim dt As DataTable = Nothing
        Try
            ' If the query throws, the reset below is never reached, so mobj執行日ＩＤ keeps whatever
            ' it held before and the function returns False.
            dt = AppGlobal.DB.GetDataTable(strSQL)

            ' Counting from -1 and growing with Preserve from an empty array replaces earlier
            ' content on a reload, and an empty table leaves an empty array.
            intCnt = -1
            ReDim mobj執行日ＩＤ(intCnt)
            For i = 0 To dt.Rows.Count - 1
                intCnt = intCnt + 1
                ReDim Preserve mobj執行日ＩＤ(intCnt)

                With mobj執行日ＩＤ(intCnt)
                    .執行日ＩＤ = GetString(dt.Rows(i).Item("CodeI"))
                    .執行日 = GetDate(dt.Rows(i).Item("DataD"))
                End With
            Next
        Catch ex As MessageDialogErrorException
            e = ex

        Catch ex As Exception
            e = New ExceptionDbSelect(ex.Message, ex)

        Finally
            If (dt IsNot Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        If (e IsNot Nothing) Then
            ShowErrorBox(AppGlobal.User, "執行日ＩＤマスタデータの取得中にエラーが発生しました。", e, strSQL)
        Else
            執行日ＩＤマスタ取得 = True
        End If
    End Function

    ''' <summary>
    ''' Sets mstr施設分類コード_市内 from the configured code length, then mstr稼動自治体コード. strメッセージ is set only
    ''' when the length is blank or not numeric. On database failures the error box has already been
    ''' shown and strメッセージ is left as it was.
    ''' </summary>
    Private Function その他マスタ取得(ByRef strメッセージ As String) As Boolean
        その他マスタ取得 = False

        Dim intCodeLen As Integer
        Dim str施設分類コード長 As String = ""
        その他マスタ取得 = 施設分類コード長取得(str施設分類コード長)
        If (その他マスタ取得 = True) Then
            ' A missing setting row leaves the length as "", so it fails here just like a
            ' non-numeric value.
            If (str施設分類コード長 = "" OrElse Integer.TryParse(str施設分類コード長, intCodeLen) = False) Then
                strメッセージ = "施設分類のコード長が未設定のため処理できません。"
                その他マスタ取得 = False
            Else
                ' For example, a length of 3 gives "001", and a length of 0 or 1 gives "1".
                mstr施設分類コード_市内 = "1".PadLeft(intCodeLen, "0"c)
            End If
        End If

        ' Runs only when the code length step succeeded. Its result becomes the overall result.
        If (その他マスタ取得 = True) Then
            その他マスタ取得 = 稼動自治体コード取得(mstr稼動自治体コード)
        End If
    End Function

    ''' <summary>
    ''' Reads c_ad from the TORMEDEX row with c_id '00' and c_key '07'. It returns True with an
    ''' empty string when no such row exists.
    ''' </summary>
    Private Function 施設分類コード長取得(ByRef str施設分類コード長 As String) As Boolean
        施設分類コード長取得 = False

        Dim i As Integer
        Dim intCnt As Integer = -1, strSQL As String, e As MessageDialogErrorException = Nothing

        strSQL = "SELECT c_ad FROM TORMEDEX"
        strSQL &= " WHERE c_id = '00'"
        strSQL &= " AND c_key = '07'"

        ' The value is reset before the query, so a missing row or a failed query leaves "".
        str施設分類コード長 = ""

        Dim dt As DataTable = Nothing
        Try
            dt = AppGlobal.DB.GetDataTable(strSQL)

            If dt.Rows.Count > 0 Then
                ' i is never assigned and stays 0, so only the first matching row is read.
                str施設分類コード長 = GetString(dt.Rows(i).Item("c_ad"))
            End If
        Catch ex As MessageDialogErrorException
            e = ex

        Catch ex As Exception
            e = New ExceptionDbSelect(ex.Message, ex)

        Finally
            If (dt IsNot Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        If (e IsNot Nothing) Then
            ShowErrorBox(AppGlobal.User, "施設分類コード長データの取得中にエラーが発生しました。", e, strSQL)
        Else
            施設分類コード長取得 = True
        End If
    End Function

    ''' <summary>
    ''' Reads c_wk from the TORMEDEX row with c_id '18' and c_key '1'. An empty result is accepted
    ''' by その他マスタ取得, which does not check it.
    ''' </summary>
    Private Function 稼動自治体コード取得(ByRef str稼動自治体コード As String) As Boolean
        稼動自治体コード取得 = False

        Dim i As Integer
        Dim intCnt As Integer = -1, strSQL As String, e As MessageDialogErrorException = Nothing

        strSQL = "SELECT c_wk FROM TORMEDEX"
        strSQL &= " WHERE c_id = '18'"
        strSQL &= " AND c_key = '1'"

        str稼動自治体コード = ""

        Dim dt As DataTable = Nothing
        Try
            dt = AppGlobal.DB.GetDataTable(strSQL)

            If dt.Rows.Count > 0 Then
                ' As in 施設分類コード長取得, i stays 0, so only the first matching row is read.
                str稼動自治体コード = GetString(dt.Rows(i).Item("c_wk"))
            End If

        Catch ex As MessageDialogErrorException
            e = ex

        Catch ex As Exception
            e = New ExceptionDbSelect(ex.Message, ex)

        Finally
            If (dt IsNot Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        If (e IsNot Nothing) Then
            ShowErrorBox(AppGlobal.User, "稼動自治体コードデータの取得中にエラーが発生しました。", e, strSQL)
        Else
            稼動自治体コード取得 = True
        End If
    End Function

    ''' <summary>
    ''' Collects rows of 汎用マスタ with ID 'SFT00', in CodeI order, keeping only numbers of 1 or more.
    ''' The number is stored as a full-width string and DataS becomes the item name.
    ''' </summary>
    Private Function 付帯項目情報取得(ByRef obj付帯項目情報() As st付帯項目情報) As Boolean
        付帯項目情報取得 = False

        Dim i As Integer
        Dim int付帯項目番号 As Integer
        ' obj付帯項目情報 is not reset here. If no row qualifies, the array is left exactly as the
        ' caller passed it. Otherwise it is resized to the number of qualifying rows and
        ' overwritten from index 0.
        Dim intCnt As Integer = -1, strSQL As String, e As MessageDialogErrorException = Nothing

        strSQL = "SELECT"
        strSQL &= " CodeI"
        strSQL &= ",DataS"
        strSQL &= " FROM 汎用マスタ"
        strSQL &= " WHERE ID = 'SFT00'"
        strSQL &= " ORDER BY CodeI"

        Dim dt As DataTable = Nothing
        Try
            dt = AppGlobal.DB.GetDataTable(strSQL)

            For i = 0 To dt.Rows.Count - 1
                ' GetInteger receives 0 as its fallback argument, so rows that yield 0 are dropped
                ' by the Case below along with negative numbers.
                int付帯項目番号 = GetInteger(dt.Rows(i).Item("CodeI"), 0)
                Select Case int付帯項目番号
                    Case Is >= 1
                        intCnt = intCnt + 1
                        ReDim Preserve obj付帯項目情報(intCnt)
                        With obj付帯項目情報(intCnt)
                            ' StrConv with vbWide turns 12 into "１２".
                            .付帯項目番号 = StrConv(int付帯項目番号.ToString, vbWide, 0)
                            .付帯項目名 = GetString(dt.Rows(i).Item("DataS"))
                        End With
                End Select
            Next
        Catch ex As MessageDialogErrorException
            e = ex

        Catch ex As Exception
            e = New ExceptionDbSelect(ex.Message, ex)

        Finally
            If (dt IsNot Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try

        If (e IsNot Nothing) Then
            ShowErrorBox(AppGlobal.User, "選挙人付帯項目情報マスタの取得中にエラーが発生しました。", e, strSQL)
        Else
            付帯項目情報取得 = True
        End If
    End Function

    ''' <summary>
    ''' Has two modes. When bln設定データ更新 is True, only the layout name is checked. Otherwise it checks
    ''' the output file, the 執行日 selection, both date conditions and the extraction options. Each
    ''' failing check appends a message and marks its control, and the first failing control gets
    ''' focus. The result is False exactly when some control was recorded.
    ''' </summary>
    Private Function 転送設定入力チェック(ByRef strメッセージ As String, Optional ByVal bln設定データ更新 As Boolean = False) As Boolean
        転送設定入力チェック = True

        Dim bln入力チェック As Boolean = False
        Dim ctl未入力 As Control = Nothing, Value As Date = Date.MinValue

        strメッセージ = ""

        If (bln設定データ更新 = True) Then
            With cmbレイアウト設定
                .BackColor = 正常背景色
                If (.Text.Trim.Length = 0) Then
                    .BackColor = エラー背景色
                    strメッセージ &= "レイアウト名を入力してください。" & vbCrLf
                    If (ctl未入力 Is Nothing) Then
                        ctl未入力 = cmbレイアウト設定
                    End If
                End If
            End With
        Else
            'ファイル名チェック
            With txt出力ファイル
                Dim strファイル As String = .Text.Trim
                Dim blnファイル作成Folderチェック As Boolean = False

                .BackColor = 正常背景色
                ' An empty path, a trailing backslash, or an existing directory are each rejected.
                ' Otherwise the parent folder must exist. "C:\out\a.txt" passes when C:\out
                ' exists, but a bare "a.txt" fails because GetDirectoryName returns "" and
                ' Directory.Exists("") is False.
                If (strファイル.Length = 0) Then
                    strメッセージ &= "転送するファイルを入力してください。" & vbCrLf
                ElseIf (strファイル.EndsWith("\") = True) Then
                    strメッセージ &= "転送するファイルを入力してください。"
                ElseIf (IO.Directory.Exists(strファイル) = True) Then
                    strメッセージ &= "転送するファイルを入力してください。"
                Else
                    Dim strFolder As String = IO.Path.GetDirectoryName(strファイル)
                    If (IO.Directory.Exists(strFolder) = False) Then
                        strメッセージ &= "指定のフォルダは存在しません。"
                    Else
                        blnファイル作成Folderチェック = True
                    End If
                End If
                ' Any path not cleared by the folder check keeps the error colour and can become
                ' the focus target.
                If (blnファイル作成Folderチェック = False) Then
                    .BackColor = エラー背景色
                    If (ctl未入力 Is Nothing) Then
                        ctl未入力 = txt出力ファイル
                    End If
                End If
            End With

            'キー入力チェック(執行日)
            With cmb執行日
                .BackColor = 正常背景色
                If (.SelectedIndex < 0) Then
                    strメッセージ &= "執行日を選択してください。" & vbCrLf
                    If (ctl未入力 Is Nothing) Then
                        ctl未入力 = cmb執行日
                    End If
                End If
            End With

            'キー入力チェック(台帳日付条件)
            With txt日付条件_台帳
                .BackColor = 正常背景色
                ' An empty date condition is allowed. Only non-empty text that TryParseDate
                ' rejects fails, and the parsed Value is discarded.
                If (.Text.Trim.Length > 0 AndAlso AppGlobal.Format.TryParseDate(.Text, Value) = False) Then
                    strメッセージ &= "日付として使用できない値が入力されています。" & vbCrLf
                    If (ctl未入力 Is Nothing) Then
                        ctl未入力 = txt日付条件_台帳
                    End If
                End If
            End With

            'キー入力チェック(投票日付条件)
            With txt日付条件_投票
                .BackColor = 正常背景色
                If (.Text.Trim.Length > 0 AndAlso AppGlobal.Format.TryParseDate(.Text, Value) = False) Then
                    strメッセージ &= "日付として使用できない値が入力されています。" & vbCrLf
                    If (ctl未入力 Is Nothing) Then
                        ctl未入力 = txt日付条件_投票
                    End If
                End If
            End With

            '抽出条件チェック
            pnl基本抽出条件_選挙人台帳.BackColor = pnl抽出条件.BackColor
            pnl基本抽出条件_投票台帳.BackColor = pnl抽出条件.BackColor
            pnl基本抽出条件_その他.BackColor = pnl抽出条件.BackColor
            ' At least one of the seven checkboxes or a vote status must be chosen. On failure all
            ' three basic condition panels are coloured together and focus goes to chk選挙人条件_修正日.
            If chk選挙人条件_修正日.Checked = False AndAlso _
               chk選挙人条件_異動処理日.Checked = False AndAlso _
               chk投票条件_交付受理日.Checked = False AndAlso _
               chk抽出条件_どれか.Checked = False AndAlso _
               chk抽出条件_どちらか.Checked = False AndAlso _
               chk抽出条件_全件.Checked = False AndAlso _
               chk抽出条件_どれもない.Checked = False AndAlso _
               is投票状態Checked() = False Then
                strメッセージ &= "抽出条件を指定してください。" & vbCrLf
                pnl基本抽出条件_選挙人台帳.BackColor = エラー背景色
                pnl基本抽出条件_投票台帳.BackColor = エラー背景色
                pnl基本抽出条件_その他.BackColor = エラー背景色
                If (ctl未入力 Is Nothing) Then
                    ctl未入力 = chk選挙人条件_修正日
                End If
            End If
            pnl裏抽出条件.BackColor = pnl抽出条件.BackColor
            ' In 裏抽出 mode at least one of the six options must not be Unchecked, so an
            ' Indeterminate checkbox counts as chosen.
            If (Is裏抽出() = True) Then
                If (chk１１条.CheckState = CheckState.Unchecked _
                 AndAlso chk在宅等.CheckState = CheckState.Unchecked _
                 AndAlso chk２重登録.CheckState = CheckState.Unchecked _
                 AndAlso chk転出３ヶ月以前.CheckState = CheckState.Unchecked _
                 AndAlso chk予備１.CheckState = CheckState.Unchecked _
                 AndAlso chkメモ.CheckState = CheckState.Unchecked) Then
                    strメッセージ &= "裏抽出時は１個以上のチェックが必要です。" & vbCrLf
                    pnl裏抽出条件.BackColor = エラー背景色
                    If (ctl未入力 Is Nothing) Then
                        ctl未入力 = chk１１条
                    End If
                End If
            End If
        End If

        If (ctl未入力 IsNot Nothing) Then
            ctl未入力.Focus()
            転送設定入力チェック = False
        End If
    End Function

    Private Sub lst選挙人台帳_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst選挙人台帳.DoubleClick
        選挙台帳項目設定()
    End Sub

    Private Sub lst選挙人台帳_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lst選挙人台帳.KeyPress
        ' Pressing Enter in the list applies the selection the same way a double-click does.
        If (Asc(e.KeyChar) = Keys.Enter) Then
            選挙台帳項目設定()
        End If
    End Sub

    Private Sub 選挙台帳項目設定()
        ' Both list handlers write into the grid row that has the current cell.
        Dim intCurrentRow As Integer = dgv転送項目.CurrentCell.RowIndex, strTemp As String
        With lst選挙人台帳
            If (.SelectedIndex >= 0) Then
                strTemp = .SelectedItem.ToString
                ' The selected item goes to column 4 and column 3 is cleared before 異動事由項目設定
                ' receives the item and the row.
                Me(4, intCurrentRow) = strTemp
                Me(3, intCurrentRow) = ""
                異動事由項目設定(strTemp, intCurrentRow)
            End If
        End With
    End Sub

    Private Sub lst投票台帳_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst投票台帳.DoubleClick
        投票台帳項目設定()
    End Sub

    Private Sub lst投票台帳_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lst投票台帳.KeyPress
        If (Asc(e.KeyChar) = Keys.Enter) Then
            投票台帳項目設定()
        End If
    End Sub

    Private Sub 投票台帳項目設定()
        Dim intCurrentRow As Integer = dgv転送項目.CurrentCell.RowIndex
        With lst投票台帳
            If (.SelectedIndex >= 0) Then
                Me(4, intCurrentRow) = .SelectedItem.ToString
                ' Unlike the 選挙人台帳 list, column 3 here gets the first two characters of the
                ' selected 選挙 text, or the whole text if it is shorter.
                Me(3, intCurrentRow) = Strings.Left(cmb選挙.Text, 2)
            End If
        End With
    End Sub

    Private Sub lst変換区分_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst変換区分.DoubleClick
        選択変換区分設定()
    End Sub

    Private Sub lst変換区分_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lst変換区分.KeyPress
        If (Asc(e.KeyChar) = Keys.Enter) Then
            選択変換区分設定()
        End If
    End Sub

    Private Sub 選択変換区分設定()
        With lst変換区分
            If (.SelectedIndex >= 0) Then
                ' The first two characters of the list item act as the conversion code, so each
                ' item's text must be at least two characters long.
                Dim strTemp As String = .SelectedItem.ToString.Substring(0, 2)
                With dgv転送項目
                    ' For the 改行 code, two rows are written: the current row gets "&H" and "13",
                    ' and the next row gets "&H" and "10". Any values already in that next row are
                    ' overwritten.
                    If (strTemp = mstr変換区分_改行) Then
                        Me(1, .CurrentCell.RowIndex) = "&H"
                        Me(4, .CurrentCell.RowIndex) = "13"

                        ' When the current row is the last one, a row is added first so the index
                        ' below exists.
                        If (dgv転送項目.RowCount = .CurrentCell.RowIndex + 1) Then
                            一覧行追加()
                        End If

                        Me(1, .CurrentCell.RowIndex + 1) = "&H"
                        Me(4, .CurrentCell.RowIndex + 1) = "10"
                    Else
                        ' For any other code, only column 1 of the current row is set.
                        Me(1, .CurrentCell.RowIndex) = strTemp
                    End If
                End With
            End If
        End With
    End Sub

    Private Sub cmd行追加_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd行追加.Click
        一覧行追加()
    End Sub

    Private Sub cmd行削除_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd行削除.Click
        一覧行削除()
    End Sub

    Private Sub cmd行挿入_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd行挿入.Click
        一覧行挿入()
    End Sub

    Public Sub 一覧行追加()
        With dgv転送項目
            .Rows.Add()
        End With
    End Sub

    Public Sub 一覧行削除()
        With dgv転送項目
            ' Deletion is refused when only one row remains, so the grid always keeps at least one
            ' row.
            If (.RowCount >= 2) Then
                .Rows.RemoveAt(.CurrentCell.RowIndex)
            End If
        End With
    End Sub

    Private Sub 一覧行挿入()
        With dgv転送項目
            ' The new row is inserted at the current index, which pushes the current row down by
            ' one.
            .Rows.Insert(.CurrentCell.RowIndex)
        End With
    End Sub

    Private Sub tabMain_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles tabMain.SelectedIndexChanged
        ' The execution-date and layout panels are shared between tabs, and each tab change moves
        ' them into the selected page.
        pnl執行日.Parent = tabMain.TabPages.Item(tabMain.SelectedIndex)
        Dim strRefText As String = cmbレイアウト設定.Text
        pnlレイアウト設定.Parent = tabMain.TabPages.Item(tabMain.SelectedIndex)
        ' The layout combo text is saved before moving the panel and written back if the move
        ' changed it.
        If (cmbレイアウト設定.Text <> strRefText) Then
            cmbレイアウト設定.Text = strRefText
        End If
        ' The add, delete and insert row buttons are enabled only on the tab at index 1.
        cmd行削除.Enabled = (tabMain.SelectedIndex = 1)
        cmd行挿入.Enabled = cmd行削除.Enabled
        cmd行追加.Enabled = cmd行削除.Enabled
    End Sub

    Private Sub cmd転送ﾌｧｲﾙ表示_Click(sender As Object, e As System.EventArgs) Handles cmd転送ﾌｧｲﾙ表示.Click
        Dim strファイル As String = txt出力ファイル.Text.Trim
        If (strファイル <> "") Then
            Try
                ' Process.Start opens the file with the program associated with its type. Any
                ' failure is shown in an error box instead of being thrown.
                Process.Start(strファイル)

            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "転送ファイルの表示でエラーが発生しました。", ex)

            End Try
        End If
    End Sub

    Private Sub txt処理時間_Click(sender As Object, e As EventArgs) Handles txt処理時間.Click
        ' Clicking the processing-time box moves it to a fixed vertical position.
        txt処理時間.Top = 524
    End Sub

    ''' <summary>
    ''' Each extraction checkbox passes itself to 基本抽出条件設定 whenever its checked state changes.
    ''' </summary>
    Private Sub chk選挙人条件_修正日_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk選挙人条件_修正日.CheckedChanged
        基本抽出条件設定(chk選挙人条件_修正日)
    End Sub

    Private Sub chk選挙人条件_異動処理日_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk選挙人条件_異動処理日.CheckedChanged
        基本抽出条件設定(chk選挙人条件_異動処理日)
    End Sub

    Private Sub chk投票条件_交付受理日_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk投票条件_交付受理日.CheckedChanged
        基本抽出条件設定(chk投票条件_交付受理日)
    End Sub

    Private Sub chk抽出条件_どちらか_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk抽出条件_どちらか.CheckedChanged
        基本抽出条件設定(chk抽出条件_どちらか)
    End Sub

    Private Sub chk抽出条件_どれか_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk抽出条件_どれか.CheckedChanged
        基本抽出条件設定(chk抽出条件_どれか)
    End Sub

    Private Sub chk抽出条件_全件_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk抽出条件_全件.CheckedChanged
        基本抽出条件設定(chk抽出条件_全件)
    End Sub

    Private Sub chk抽出条件_どれもない_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk抽出条件_どれもない.CheckedChanged
        基本抽出条件設定(chk抽出条件_どれもない)
    End Sub

End Class
