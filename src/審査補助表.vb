' Builds one of three Excel review sheets for signature rolls, picked in ComboBox1, from the 署名簿情報
' table joined to the 選挙人台帳 ledger. The button handler first checks that txt_BoNo holds only
' digits and commas. That text and the field p_Tok then go straight into SQL IN lists as roll and
' precinct filters. Each report method queries the database and asks for a save path, then copies
' a template workbook from RPT under the startup folder and reads the page size from its cell A1.
' It stamps one copy of the template's first page per output page, fills it, deletes the template
' page, saves and starts the file. The three report methods share the class fields for page size,
' current row, page and roll counters and output path, so each one sets these before use.
Option Compare Text

Imports ExcelCreator6.XlsxReader

Public Class 審査補助表
    '********************************************************************
    '　機能： 【メニュー】Ｂ−（３−）審査補助表
    '********************************************************************

#Region " 共通変数 "
    ''' <summary>
    ''' Pasted as-is inside an IN (...) list, so it must be empty, meaning no precinct filter, or a
    ''' comma list valid in SQL.
    ''' </summary>
    Public p_Tok As String              '投票区
    Private iTable1 As DataTable = Nothing
    Private iTable2 As DataTable = Nothing
    Private MySql As String
    '-------------------------------------------------------------------------------
    ' クラス変数
    '-------------------------------------------------------------------------------
    Private BUF As String
    ''' <summary>
    ''' Reused for two different splits: the roll-number pieces during validation, and the
    ''' "columns,rows" page size read from template cell A1.
    ''' </summary>
    Private B() As String
    Private App As String
    Private sPath As String
    Private ret As Integer
    ''' <summary>
    ''' Rows per template page, from the second part of A1; every output page starts at a multiple
    ''' of this.
    ''' </summary>
    Private Y1 As Integer
    ''' <summary>
    ''' Column count of a template page, from the first part of A1; it sets the last column of the
    ''' copy range and of the print area.
    ''' </summary>
    Private X1 As Integer
    Private X As Integer
    ''' <summary>
    ''' Zero-based row offset from A1 of the next row to write; in reports 2 and 3 it carries over
    ''' from row to row and is reset only at a page break.
    ''' </summary>
    Private Y As Integer
    ''' <summary>
    ''' Index of the current output page; page 0 is the template itself, which is deleted at the
    ''' end, so the first filled page is 1.
    ''' </summary>
    Private CNT頁 As Integer
    ''' <summary>
    ''' Roll number shown on the current page; 0 means none yet, so the first data row always opens
    ''' a page unless its roll number is 0.
    ''' </summary>
    Private CNT簿 As Integer
    ''' <summary>
    ''' One Process object, reused to start each saved workbook.
    ''' </summary>
    Private Pcs As New System.Diagnostics.Process
#End Region

    Private Sub 審査補助表_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A trailing backslash is added so "RPT\..." can be appended directly when the template is
        ' copied.
        App = Application.StartupPath
        If App.EndsWith("\") = False Then
            App += "\"
        End If

        '初期表示
        ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the roll-number filter, then runs the report for the selected index; an index
    ''' outside 0 to 2 runs nothing.
    ''' </summary>
    Private Sub _Command2_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Command2_1.Click

        If txt_BoNo.Text <> "" Then
            'カンマと数字以外は入力不可
            B = txt_BoNo.Text.Split(",")
            For i = 0 To B.Length - 1
                ' A piece fails if its first character sorts below "0" or above "9" under Option
                ' Compare Text, or if it is not all digits; an empty piece, as between two commas,
                ' fails because "" sorts below "0".
                If ((B(i) <> ",") And _
                    ((Microsoft.VisualBasic.Left(B(i), 1) < "0") Or ("9" < Microsoft.VisualBasic.Left(B(i), 1)))) Or _
                    Not System.Text.RegularExpressions.Regex.IsMatch(B(i), "\A[0-9]*\z") Then
                    MessageBox.Show("【署名簿の番号】欄は数字とカンマのみを入力して下さい。" & vbCrLf & _
                                     "不正な文字「" & B(i) & "」があります。", _
                                    "操作エラー", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    ' The first bad piece stops the click; no report runs.
                    Exit Sub
                End If
            Next
        End If

        'コンボボックスの選択の状態から、処理を分岐する
        Select Case ComboBox1.SelectedIndex

            Case 0  '１号　有効な署名簿の署名審査結果集計表

                補助表１号()

            Case 1  '２号　審査補助表

                補助表２号()

            Case 2  '３号　代筆補助表

                補助表３号()

        End Select

    End Sub

#Region " 補助表１号 "
    ''' <summary>
    ''' Writes one row per roll number with total, valid and invalid counts, plus one invalid count
    ''' per reason code from the master table, ten rolls per page.
    ''' </summary>
    Private Sub 補助表１号()
        Dim Wsplit() As String
        Dim Wkey As Double

        '出力範囲
        Dim sConst_Most_X As Integer = 7    '項目数の最大数 

        'コード・項目名を取得
        MySql = "select * from [汎用マスタ]"
        ' The rows of master ID 'SGJ00' are the reason labels; their count sets how many
        ' per-reason columns and subqueries follow, and the i-th label (from 0) stands for 照合 = i
        ' + 1.
        MySql += " where ID = 'SGJ00' and CodeI > 0"
        MySql += " order by CodeI"
        iTable2 = AppGlobal.DB.GetDataTable(MySql)

        ' With no labels this is ReDim Wsplit(-1), an empty array, so all per-reason loops are
        ' skipped.
        ReDim Wsplit(iTable2.Rows.Count - 1)

        For i As Integer = 0 To iTable2.Rows.Count - 1
            Wsplit(i) = iTable2.Rows(i).Item("DataS").ToString
        Next
        iTable2.Clear()

        'データ取得

        MySql = "select A.A1簿冊番号, isnull(A.総数, 0) as 総数, isnull(B.有効数, 0) as 有効数, isnull(C.無効数, 0) as 無効数"

        For i As Integer = 0 To Wsplit.Length - 1
            ' Each per-reason column reads from the subquery aliased iClass.Xls_Yoko(i + 4), built
            ' in the join loop below; isnull turns a roll with no rows for that reason into 0.
            MySql += ", isnull(" & iClass.Xls_Yoko(i + 4) & ".無効" & i + 1 & ",0) as 無効" & i + 1
        Next

        ' Shared FROM and WHERE text; it ends inside the WHERE clause so each subquery can append
        ' its own 照合 condition with "and".
        Dim sFrom As String = " from [署名簿情報] A1" _
            & " left join [選挙人台帳] A2" _
            & " on A1.個人番号 = A2.個人番号"
        sFrom += " where A1.個人番号 <> 0"

        '投票区
        If p_Tok <> "" Then
            sFrom += " and 投票区コード in (" & p_Tok & ")"
        End If
        If txt_BoNo.Text <> "" Then
            'カンマが最後にある場合はカットする
            If Microsoft.VisualBasic.Right(txt_BoNo.Text, 1) = "," Then
                txt_BoNo.Text = Microsoft.VisualBasic.Left(txt_BoNo.Text, txt_BoNo.Text.Length - 1)
            End If
            sFrom += " and A1.簿冊番号 in (" & txt_BoNo.Text & ")"
        End If

        ' Subquery A has one row per roll and drives the result, so a roll with no valid or no
        ' invalid rows still appears, with 0 from isnull.
        MySql += " from (select A1.簿冊番号 as A1簿冊番号, count(*) as 総数" & sFrom
        MySql += " group by A1.簿冊番号) A"

        ' The counts take the same rows as 総数: the 投票区 and 個人番号 conditions hold for them too.
        MySql += " left join (select A1.簿冊番号, count(*) as 有効数" & sFrom
        MySql += " and 照合 = 0"
        MySql += " group by A1.簿冊番号) B"
        MySql += " on A.A1簿冊番号 = B.簿冊番号"

        MySql += " left join (select A1.簿冊番号, count(*) as 無効数" & sFrom
        ' Any nonzero 照合 counts here, including codes with no label; a null 照合 matches neither = 0
        ' nor <> 0, so such rows count only in 総数.
        MySql += " and 照合 <> 0"
        MySql += " group by A1.簿冊番号) C"
        MySql += " on A.A1簿冊番号 = C.簿冊番号"

        For i As Integer = 0 To Wsplit.Length - 1
            MySql += " left join (select A1.簿冊番号, count(*) as 無効" & i + 1 & sFrom
            MySql += " and 照合 = " & i + 1
            ' This alias must differ from A, B and C, which the fixed subqueries use.
            MySql += " group by A1.簿冊番号) " & iClass.Xls_Yoko(i + 4)
            MySql += " on A.A1簿冊番号 = " & iClass.Xls_Yoko(i + 4) & ".簿冊番号 "
        Next

        MySql += " order by A.A1簿冊番号"
        iTable1 = AppGlobal.DB.GetDataTable(MySql)

        'データが無い場合
        If iTable1.Rows.Count = 0 Then
            MessageBox.Show("対象者は居ませんでした。", _
                           "処理終了",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
            iTable1.Clear()
            Exit Sub
        End If

        'ユーザー設定用
        Dim iSaveFileDialog1 As New SaveFileDialog
        iSaveFileDialog1.FileName = "審査補助表_第１号.xlsx"
        iSaveFileDialog1.InitialDirectory = _
            System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        iSaveFileDialog1.Filter = _
            "Excelファイル(*.xlsx)|*.xlsx|すべてのファイル(*.*)|*.*"
        iSaveFileDialog1.Title = "保存先のファイルを選択してください"
        iSaveFileDialog1.RestoreDirectory = True

        If iSaveFileDialog1.ShowDialog() = _
            Windows.Forms.DialogResult.OK Then
            sPath = iSaveFileDialog1.FileName
        Else
            MessageBox.Show("処理を中断します。", _
                           "処理終了",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
            iTable1.Clear()
            Exit Sub
        End If

        'テンプレートをコピー
        System.IO.File.Copy(App & "RPT\審査補助表_第１号.xlsx", sPath, True)
        ' Edits go to the copy at sPath, which File.Copy overwrote if it already existed.
        XlsxCreator1.OpenBook(sPath, "")

        ' Template A1 must hold "columns,rows"; for example "20,40" gives X1 = 20 and Y1 = 40.
        ' Each part is converted to Integer implicitly, so a non-numeric part throws.
        B = XlsxCreator1.Cell("A1").Str.Split(",")
        If B.Length < 2 Then
            MessageBox.Show("[A1]に頁情報がありません。" & vbCrLf & _
                            "処理を中断します。", _
                           "処理終了", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Information)
            iTable1.Clear()
            ' Closes without saving; the copied template stays at sPath.
            XlsxCreator1.CloseBook(False)
            Exit Sub
        End If

        X1 = B(0)                         '頁桁数
        Y1 = B(1)                         '頁行数

        XlsxCreator1.Cell("R1").Str = "作成日：" & _
            AppGlobal.Format.ToJP(Date.Today, "gy年M月d日")

        For i As Integer = 0 To Wsplit.Length - 1
            ' Label i goes to I5 shifted i columns right, which is column 8 + i, the same column
            ' the data rows use for reason i + 1.
            XlsxCreator1.Cell("I5", i, 0).Str = Wsplit(i)
        Next

        For i As Integer = 0 To iTable1.Rows.Count - 1

            '改頁処理
            If i Mod 10 = 0 Then
                CNT頁 = i \ 10 + 1
                XlsxCreator1.Cell("A1:" & iClass.Xls_Yoko(X1) & Y1).Copy("A" & (Y1 * CNT頁 + 1))
                XlsxCreator1.Cell("A" & (Y1 * (CNT頁 + 1))).Break = True
                XlsxCreator1.PrintArea(0, 0, X1 - 1, Y1 * (CNT頁 + 1) - 1)
                For j As Integer = 1 To Y1
                    Wkey = XlsxCreator1.Cell("A" & j).RowHeight
                    XlsxCreator1.Cell("A" & (Y1 * CNT頁 + j)).RowHeight = Wkey
                Next
            End If
            ' Example with Y1 = 40 and i = 12: page 2, Y = 80 + 7 + 2 = 89, sheet row 90, the
            ' tenth row of page 2. After the 40 template rows are deleted it becomes row 50, the
            ' tenth row of the second printed page.
            Y = (Y1 * (i \ 10 + 1)) + sConst_Most_X + (i Mod 10)

            XlsxCreator1.Cell("A1", 0, Y).Str = Convert.ToString(iTable1.Rows(i).Item("A1簿冊番号"))
            ' Convert.ToInt16 throws OverflowException for a count above 32767.
            XlsxCreator1.Cell("A1", 4, Y).Long = Convert.ToInt16(iTable1.Rows(i).Item("総数"))
            XlsxCreator1.Cell("A1", 5, Y).Long = Convert.ToInt16(iTable1.Rows(i).Item("有効数"))
            XlsxCreator1.Cell("A1", 6, Y).Long = Convert.ToInt16(iTable1.Rows(i).Item("無効数"))
            For j As Integer = 0 To Wsplit.Length - 1
                XlsxCreator1.Cell("A1", 8 + j, Y).Long = Convert.ToInt16(iTable1.Rows(i).Item("無効" & j + 1))
            Next
        Next

        ' Removes the template page, rows 1 to Y1, so every filled page moves up one page height.
        XlsxCreator1.RowDelete(1, Y1)
        ' Makes Excel recalculate the template's formulas when the saved file is opened.
        XlsxCreator1.FullCalcOnLoad = True
        XlsxCreator1.CloseBook(True)

        '少し待つ
        System.Threading.Thread.Sleep(2000)
        ' sPath is started as the process file name about two seconds after the book is closed.
        Pcs.StartInfo.FileName = sPath
        Pcs.Start()

    End Sub
#End Region

#Region " 補助表２号 "
    ''' <summary>
    ''' Lists each signer row with address, name, birth date, ledger position, differences, memo and
    ''' review result. Each signer takes two sheet rows, and a new page starts for each roll number
    ''' or every ten signers, with valid and invalid totals per page.
    ''' </summary>
    Private Sub 補助表２号()

        Dim Wkey As Double

        '出力範囲
        Dim Y_Num As Integer = 6          '場所情報
        Dim Bo_Cnt(1) As Integer

        Bo_Cnt(0) = 0
        Bo_Cnt(1) = 0

        'データ取得

        MySql = "select A.簿冊番号 as A簿冊番号, A.行番号 as A行番号, B.簿冊番号 as B簿冊番号, B.頁番号 as B頁番号, B.行番号 as B行番号, *"
        MySql += " from [署名簿情報] A" _
            & " left join [選挙人台帳] B" _
            & " on A.個人番号 = B.個人番号"
        ' Because of the left join, a signer with no ledger match keeps null ledger columns; when
        ' p_Tok is set, the B.投票区コード condition drops such rows.
        MySql += " where A.個人番号 <> ''"


        '投票区
        If p_Tok <> "" Then
            MySql += " and B.投票区コード in (" & p_Tok & ")"
        End If
        If txt_BoNo.Text <> "" Then
            'カンマが最後にある場合はカットする
            If Microsoft.VisualBasic.Right(txt_BoNo.Text, 1) = "," Then
                txt_BoNo.Text = Microsoft.VisualBasic.Left(txt_BoNo.Text, txt_BoNo.Text.Length - 1)
            End If
            MySql += " and A.簿冊番号 in (" & txt_BoNo.Text & ")"
        End If
        ' Sorting by roll keeps each roll's rows together, so the roll-change test below gives one
        ' run of pages per roll.
        MySql += " order by A.簿冊番号, A.行番号"
        iTable1 = AppGlobal.DB.GetDataTable(MySql)

        'データが無い場合
        If iTable1.Rows.Count = 0 Then
            MessageBox.Show("対象者は居ませんでした。", _
                           "処理終了",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
            iTable1.Clear()
            Exit Sub
        End If

        'ユーザー設定用
        Dim iSaveFileDialog1 As New SaveFileDialog
        iSaveFileDialog1.FileName = "審査補助表_第２号.xlsx"
        iSaveFileDialog1.InitialDirectory = _
            System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        iSaveFileDialog1.Filter = _
            "Excelファイル(*.xlsx)|*.xlsx|すべてのファイル(*.*)|*.*"
        iSaveFileDialog1.Title = "保存先のファイルを選択してください"
        iSaveFileDialog1.RestoreDirectory = True

        If iSaveFileDialog1.ShowDialog() = _
            Windows.Forms.DialogResult.OK Then
            sPath = iSaveFileDialog1.FileName
        Else
            MessageBox.Show("処理を中断します。", _
                           "処理終了",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
            iTable1.Clear()
            Exit Sub
        End If

        'テンプレートをコピー
        System.IO.File.Copy(App & "RPT\審査補助表_第２号.xlsx", sPath, True)
        XlsxCreator1.OpenBook(sPath, "")

        B = XlsxCreator1.Cell("A1").Str.Split(",")
        If B.Length < 2 Then
            MessageBox.Show("[A1]に頁情報がありません。" & vbCrLf & _
                            "処理を中断します。", _
                           "処理終了", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Information)
            iTable1.Clear()
            XlsxCreator1.CloseBook(False)
            Exit Sub
        End If

        X1 = B(0)                         '頁桁数
        Y1 = B(1)                         '頁行数

        'コード・項目名を取得
        MySql = "select * from [汎用マスタ]"
        MySql += " where ID = 'SGJ00' and CodeI > 0"
        MySql += " order by CodeI"
        iTable2 = AppGlobal.DB.GetDataTable(MySql)

        ' Labels go on row 4 from column G (offset 6); a 照合 of k later marks column G + k − 1,
        ' under the k-th label.
        If iTable2.Rows.Count > 0 Then
            For i As Integer = 0 To iTable2.Rows.Count - 1
                XlsxCreator1.Cell("A1", 6 + i, 3).Str = iTable2.Rows(i).Item("DataS").ToString
            Next
        End If
        iTable2.Clear()

        ' Reset because these fields keep their values from any earlier report run.
        CNT頁 = 0
        CNT簿 = 0

        ' A new page starts when the roll number changes or when the page already holds ten
        ' signers. Rows with a null 照合 add to neither count but still take a slot.
        For i As Integer = 0 To iTable1.Rows.Count - 1

            '改頁処理
            If CNT簿 <> CInt(iTable1.Rows(i).Item("簿冊番号")) Or _
                Y - Y1 * CNT頁 - Y_Num = 20 Then

                ' Before a new page opens, the closed page's totals go to U27 to U29, shifted down
                ' by that page's offset; this is skipped on the first page, where CNT簿 is still 0.
                If CNT簿 > 0 Then
                    XlsxCreator1.Cell("U27", 0, Y1 * CNT頁).Value = Bo_Cnt(0)
                    XlsxCreator1.Cell("U28", 0, Y1 * CNT頁).Value = Bo_Cnt(1)
                    XlsxCreator1.Cell("U29", 0, Y1 * CNT頁).Value = Bo_Cnt(0) + Bo_Cnt(1)
                    Bo_Cnt(0) = 0
                    Bo_Cnt(1) = 0
                End If

                CNT頁 += 1
                XlsxCreator1.Cell("A1:" & iClass.Xls_Yoko(X1) & Y1).Copy("A" & (Y1 * CNT頁 + 1))
                ' The break goes at the first row of the new page so each roll or block of ten
                ' prints on its own sheet page.
                XlsxCreator1.Cell("A" & (Y1 * CNT頁 + 1)).Break = True

                For j As Integer = 1 To Y1
                    Wkey = XlsxCreator1.Cell("A" & j).RowHeight
                    XlsxCreator1.Cell("A" & (Y1 * CNT頁 + j)).RowHeight = Wkey
                Next
                XlsxCreator1.Cell("C2", 0, Y1 * CNT頁).Str = Convert.ToString(iTable1.Rows(i).Item("簿冊番号"))
                ' Remembered so the next row can be compared to detect a roll change.
                CNT簿 = iTable1.Rows(i).Item("簿冊番号")
                ' With Y1 = 40, page 1 gives Y = 46, sheet row 47, which becomes row 7 once the
                ' template rows are deleted.
                Y = Y1 * CNT頁 + Y_Num + 0
            End If
            XlsxCreator1.Cell("A1", 0, Y + 0).Str = Convert.ToString(iTable1.Rows(i).Item("A行番号"))

            If Convert.ToString(iTable1.Rows(i).Item("署名簿記入日")) <> "" Then
                XlsxCreator1.Cell("A1", 1, Y + 0).Str = AppGlobal.Format.ToJP(iTable1.Rows(i).Item("署名簿記入日"), "gy年M月d日")
            End If
            ' Address on the first row of the slot, name on the second.
            XlsxCreator1.Cell("A1", 2, Y + 0).Str = Convert.ToString(iTable1.Rows(i).Item("現住所１")) & "　" & Convert.ToString(iTable1.Rows(i).Item("現住所２"))
            XlsxCreator1.Cell("A1", 2, Y + 1).Str = Convert.ToString(iTable1.Rows(i).Item("漢字氏名"))
            If Convert.ToString(iTable1.Rows(i).Item("生年月日")) <> "" Then
                If Convert.ToInt32(iTable1.Rows(i).Item("生年月日")) > 0 Then
                    ' 生年月日 is held as a number; 19800115 formats to "1980/01/15", since "/" is
                    ' copied literally in a numeric format, and ToJP then turns it into era form.
                    ' Empty or 0 values are skipped.
                    BUF = CInt(Convert.ToString(iTable1.Rows(i).Item("生年月日"))).ToString("0000/00/00")
                    XlsxCreator1.Cell("A1", 3, Y + 1).Str = AppGlobal.Format.ToJP(BUF, "gy年M月d日")
                End If
            End If

            XlsxCreator1.Cell("A1", 4, Y + 0).Str = _
                iClass.Conv名簿番号(Convert.ToString(iTable1.Rows(i).Item("投票区コード")), _
                             Convert.ToString(iTable1.Rows(i).Item("B簿冊番号")), _
                             Convert.ToString(iTable1.Rows(i).Item("B頁番号")), _
                             Convert.ToString(iTable1.Rows(i).Item("B行番号")))

            XlsxCreator1.Cell("A1", 5, Y + 0).Str = _
                iClass.SET13_10_add(Convert.ToString(iTable1.Rows(i).Item("相違点")))
            ' Marks 有 when any proxy name is recorded.
            XlsxCreator1.Cell("A1", 18, Y + 0).Str = _
                IIf(Convert.ToString(iTable1.Rows(i).Item("代筆氏名")) <> "", "有", "").ToString
            XlsxCreator1.Cell("A1", 20, Y + 0).Str = _
                iClass.SET13_10_add(Convert.ToString(iTable1.Rows(i).Item("メモ")))

            ' A "0" marks 有効 in column T and counts as valid; any other value k marks ○ at column
            ' G + k − 1 and counts as invalid.
            If iTable1.Rows(i).Item("照合") IsNot System.DBNull.Value Then
                If Convert.ToString(iTable1.Rows(i).Item("照合")) = "0" Then
                    XlsxCreator1.Cell("T1", 0, Y + 0).Str = "有効"
                    Bo_Cnt(0) += 1
                Else
                    XlsxCreator1.Cell("G1", CInt(iTable1.Rows(i).Item("照合")) - 1, Y + 0).Str = "○"
                    Bo_Cnt(1) += 1
                End If
            End If
            ' Each signer uses two rows, so a gap of 20 rows from the page's first data row means
            ' ten signers.
            Y += 2

        Next

        ' Totals for the last page, since the loop writes totals only when a further page opens.
        XlsxCreator1.Cell("U27", 0, Y1 * CNT頁).Value = Bo_Cnt(0)
        XlsxCreator1.Cell("U28", 0, Y1 * CNT頁).Value = Bo_Cnt(1)
        XlsxCreator1.Cell("U29", 0, Y1 * CNT頁).Value = Bo_Cnt(0) + Bo_Cnt(1)

        XlsxCreator1.RowDelete(1, Y1)
        XlsxCreator1.FullCalcOnLoad = True
        XlsxCreator1.CloseBook(True)

        '少し待つ
        System.Threading.Thread.Sleep(2000)
        Pcs.StartInfo.FileName = sPath
        Pcs.Start()

    End Sub
#End Region

#Region " 補助表３号 "

    ''' <summary>
    ''' Same page layout and break rules as report 2, but only rows with a proxy name. It shows the
    ''' proxy's address, name, birth date and roll number, is judged by 代筆照合, takes labels from
    ''' SGJ01 and puts totals in T27 to T29.
    ''' </summary>
    Private Sub 補助表３号()

        Dim Wkey As Double

        '出力範囲
        Dim Y_Num As Integer = 6          '場所情報
        Dim Bo_Cnt(1) As Integer

        Bo_Cnt(0) = 0
        Bo_Cnt(1) = 0

        'データ取得

        MySql = "select A.簿冊番号 as A簿冊番号, A.行番号 as A行番号, *" _
            & " from [署名簿情報] A" _
            & " left join [選挙人台帳] B" _
            & " on A.個人番号 = B.個人番号"
        ' A null 代筆氏名 is also excluded, since comparing null with '' is not true.
        MySql += " where 代筆氏名 <> ''"

        '投票区
        If p_Tok <> "" Then
            MySql += " and B.投票区コード in (" & p_Tok & ")"
        End If
        If txt_BoNo.Text <> "" Then
            'カンマが最後にある場合はカットする
            If Microsoft.VisualBasic.Right(txt_BoNo.Text, 1) = "," Then
                txt_BoNo.Text = Microsoft.VisualBasic.Left(txt_BoNo.Text, txt_BoNo.Text.Length - 1)
            End If
            MySql += " and A.簿冊番号 in (" & txt_BoNo.Text & ")"
        End If
        MySql += " order by A.簿冊番号, A.行番号"
        iTable1 = AppGlobal.DB.GetDataTable(MySql)

        'データが無い場合
        If iTable1.Rows.Count = 0 Then
            MessageBox.Show("対象者は居ませんでした。", _
                           "処理終了",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
            iTable1.Clear()
            Exit Sub
        End If

        'ユーザー設定用
        Dim iSaveFileDialog1 As New SaveFileDialog
        iSaveFileDialog1.FileName = "審査補助表_第３号.xlsx"
        iSaveFileDialog1.InitialDirectory = _
            System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        iSaveFileDialog1.Filter = _
            "Excelファイル(*.xlsx)|*.xlsx|すべてのファイル(*.*)|*.*"
        iSaveFileDialog1.Title = "保存先のファイルを選択してください"
        iSaveFileDialog1.RestoreDirectory = True

        If iSaveFileDialog1.ShowDialog() = _
            Windows.Forms.DialogResult.OK Then
            sPath = iSaveFileDialog1.FileName
        Else
            MessageBox.Show("処理を中断します。", _
                           "処理終了",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
            iTable1.Clear()
            Exit Sub
        End If

        'テンプレートをコピー
        System.IO.File.Copy(App & "RPT\審査補助表_第３号.xlsx", sPath, True)
        XlsxCreator1.OpenBook(sPath, "")
        B = XlsxCreator1.Cell("A1").Str.Split(",")
        If B.Length < 2 Then
            MessageBox.Show("[A1]に頁情報がありません。" & vbCrLf & _
                            "処理を中断します。", _
                           "処理終了", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Information)
            iTable1.Clear()
            XlsxCreator1.CloseBook(False)
            Exit Sub
        End If
        X1 = B(0)                         '頁桁数
        Y1 = B(1)                         '頁行数

        'コード・項目名を取得
        MySql = "select * from [汎用マスタ]"
        ' SGJ01 labels start at column H (offset 7); a 代筆照合 of k marks column H + k − 1, under the
        ' k-th label.
        MySql += " where ID = 'SGJ01' and CodeI > 0"
        MySql += " order by CodeI"
        iTable2 = AppGlobal.DB.GetDataTable(MySql)

        If iTable2.Rows.Count > 0 Then
            For i As Integer = 0 To iTable2.Rows.Count - 1
                XlsxCreator1.Cell("A1", 7 + i, 3).Str = iTable2.Rows(i).Item("DataS").ToString
            Next
        End If
        iTable2.Clear()

        CNT頁 = 0
        CNT簿 = 0

        ' A new page starts when the roll number changes or when the page already holds ten
        ' signers. Rows with a null 代筆照合 add to neither count.
        For i As Integer = 0 To iTable1.Rows.Count - 1

            '改頁処理
            If CNT簿 <> CInt(iTable1.Rows(i).Item("簿冊番号")) Or _
                Y - Y1 * CNT頁 - Y_Num = 20 Then

                ' Closed-page totals for this report sit one column left of report 2's, in column
                ' T.
                If CNT簿 > 0 Then
                    XlsxCreator1.Cell("T27", 0, Y1 * CNT頁).Value = Bo_Cnt(0)
                    XlsxCreator1.Cell("T28", 0, Y1 * CNT頁).Value = Bo_Cnt(1)
                    XlsxCreator1.Cell("T29", 0, Y1 * CNT頁).Value = Bo_Cnt(0) + Bo_Cnt(1)
                    Bo_Cnt(0) = 0
                    Bo_Cnt(1) = 0
                End If
                CNT頁 += 1
                XlsxCreator1.Cell("A1:" & iClass.Xls_Yoko(X1) & Y1).Copy("A" & (Y1 * CNT頁 + 1))
                XlsxCreator1.Cell("A" & (Y1 * CNT頁 + 1)).Break = True
                For j As Integer = 1 To Y1
                    Wkey = XlsxCreator1.Cell("A" & j).RowHeight
                    XlsxCreator1.Cell("A" & (Y1 * CNT頁 + j)).RowHeight = Wkey
                Next
                XlsxCreator1.Cell("C2", 0, Y1 * CNT頁).Str = Convert.ToString(iTable1.Rows(i).Item("簿冊番号"))
                CNT簿 = iTable1.Rows(i).Item("簿冊番号")
                Y = Y1 * CNT頁 + Y_Num + 0
            End If
            XlsxCreator1.Cell("A1", 0, Y + 0).Str = Convert.ToString(iTable1.Rows(i).Item("A行番号"))

            If Convert.ToString(iTable1.Rows(i).Item("署名簿記入日")) <> "" Then
                XlsxCreator1.Cell("A1", 1, Y + 0).Str = AppGlobal.Format.ToJP(iTable1.Rows(i).Item("署名簿記入日"), "gy年M月d日")
            End If
            XlsxCreator1.Cell("A1", 2, Y + 0).Str = Convert.ToString(iTable1.Rows(i).Item("漢字氏名"))
            ' Any "↓" in the proxy address becomes a full-width space, so the address prints on
            ' one line.
            XlsxCreator1.Cell("A1", 3, Y + 0).Str = Convert.ToString(iTable1.Rows(i).Item("代筆住所")).Replace("↓", "　")
            XlsxCreator1.Cell("A1", 3, Y + 1).Str = Convert.ToString(iTable1.Rows(i).Item("代筆氏名"))
            If Convert.ToString(iTable1.Rows(i).Item("代筆生年月日")) <> "" Then
                ' Same number-to-date step as the signer's birth date in report 2: 19800115
                ' becomes "1980/01/15" before ToJP.
                BUF = CInt(Convert.ToString(iTable1.Rows(i).Item("代筆生年月日"))).ToString("0000/00/00")
                XlsxCreator1.Cell("A1", 4, Y + 1).Str = AppGlobal.Format.ToJP(BUF, "gy年M月d日")
            End If
            XlsxCreator1.Cell("A1", 5, Y + 1).Str = Convert.ToString(iTable1.Rows(i).Item("代筆名簿番号"))

            XlsxCreator1.Cell("A1", 6, Y + 0).Str = _
                iClass.SET13_10_add(Convert.ToString(iTable1.Rows(i).Item("代筆相違点")))
            XlsxCreator1.Cell("A1", 19, Y + 0).Str = _
                iClass.SET13_10_add(Convert.ToString(iTable1.Rows(i).Item("メモ")))

            ' A "0" marks 有効 in column S; any other value k marks ○ at column H + k − 1. A null
            ' adds to neither total.
            If iTable1.Rows(i).Item("代筆照合") IsNot System.DBNull.Value Then
                If Convert.ToString(iTable1.Rows(i).Item("代筆照合")) = "0" Then
                    XlsxCreator1.Cell("S1", 0, Y + 0).Str = "有効"
                    Bo_Cnt(0) += 1
                Else
                    XlsxCreator1.Cell("H1", CInt(iTable1.Rows(i).Item("代筆照合")) - 1, Y + 0).Str = "○"
                    Bo_Cnt(1) += 1
                End If
            End If
            Y += 2

        Next

        ' Totals for the last page, which the loop never closes.
        XlsxCreator1.Cell("T27", 0, Y1 * CNT頁).Value = Bo_Cnt(0)
        XlsxCreator1.Cell("T28", 0, Y1 * CNT頁).Value = Bo_Cnt(1)
        XlsxCreator1.Cell("T29", 0, Y1 * CNT頁).Value = Bo_Cnt(0) + Bo_Cnt(1)

        ' Removes the template page and saves, then the book is opened as in the other reports.
        XlsxCreator1.RowDelete(1, Y1)
        XlsxCreator1.FullCalcOnLoad = True
        XlsxCreator1.CloseBook(True)

        '少し待つ
        System.Threading.Thread.Sleep(2000)
        Pcs.StartInfo.FileName = sPath
        Pcs.Start()

    End Sub
#End Region

End Class
