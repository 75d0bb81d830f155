' Builds two Excel reports from election signature data by filling a copy of an .xlsx template
' through ExcelCreator6. GetPrintData4 counts signatures per book for the election date p_sDayVal,
' optionally within a date range on receipt or entry date, and splits each count into valid (照合 =
' '0') and invalid. GetPrintData5 lists voters whose register row has a memo, one line per memo
' segment. Both look for the template under RPT\Custom first and then RPT, copy it to the temp
' path in XLSName, and find cells by their ** marker names. Both add rows when there are more than
' 20 details, then either show the save dialog or pass the file to ExcelPrint, depending on
' SaveMode.
Option Compare Text

Partial Public Class 署名簿帳票
    Inherits 帳票_Basis

    ''' <summary>
    ''' Path of the temporary workbook copied from the template; each report overwrites it and
    ''' deletes it after printing or saving.
    ''' </summary>
    Private XLSName As String
    ''' <summary>
    ''' True sends the finished workbook to the save dialog instead of ExcelPrint.
    ''' </summary>
    Private SaveMode As Boolean
    ''' <summary>
    ''' Template base name; both template lookups append .xlsx to it, and it also names the temp
    ''' file.
    ''' </summary>
    Private rep_name As String
    ''' <summary>
    ''' SQL text used by GetPrintData5; GetPrintData4 declares a local of the same name, so it
    ''' leaves this field untouched.
    ''' </summary>
    Private MySql As String
    ''' <summary>
    ''' Election date; every query filters 執行日 on it.
    ''' </summary>
    Public p_sDayVal As Date
    Public p_Tok As String = ""              '投票区コードの一覧(帳票メニューから)
    ''' <summary>
    ''' End of the date range; GetPrintData4 parses it into O.
    ''' </summary>
    Public WithEvents _i_day_1 As ControlBasisTextboxDate
    ''' <summary>
    ''' Start of the date range; GetPrintData4 parses it into S.
    ''' </summary>
    Public WithEvents _i_day_0 As ControlBasisTextboxDate
    ''' <summary>
    ''' Selects filtering on 署名簿記入日.
    ''' </summary>
    Public WithEvents _opt_day_1 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Selects filtering on 署名簿受付日; if neither option is checked, no date condition is added.
    ''' </summary>
    Public WithEvents _opt_day_0 As System.Windows.Forms.RadioButton

    ''=========================================================================
    '''<summary>
    '''帳票データ取得1
    '''</summary>
    '''<remarks></remarks>
    '''=========================================================================
    Private Function GetPrintData4(Optional ByRef PrevMode As Boolean = False) As Integer

        Dim I As Integer
        Dim J As Integer
        Dim Arr(,) As Integer
        Dim TBcount As Integer
        Dim TBMaxRow As Integer
        Dim TBSize() As Size

        Dim MySql As String
        Dim S As Date
        Dim O As Date
        Dim Table As DataTable

        Dim TBox As ExcelCreator6.XlsxCreator
        Dim SignatureCount As Integer               '有効計
        ' Sum of column 1 over all books; SignatureCount sums column 2, and their difference is
        ' the invalid total.
        Dim TotalCount As Integer                   '無効計含む合計

        SignatureCount = 0
        S = Nothing
        O = Nothing
        Table = Nothing

        ' Number of detail rows the template is taken to hold before rows are inserted; also the
        ' page-break interval.
        TBMaxRow = 20

        '------------------------------------------------------------- ｴﾗｰﾄﾗｯﾌﾟ設定
        On Error GoTo ErrTrap
        '------------------------------------------------------------- 

        AppGlobal.Format.TryParseDate(Trim(_i_day_0.Text), S)
        ' S and O become the inclusive bounds (>= and <=) of whichever date column is chosen.
        AppGlobal.Format.TryParseDate(Trim(_i_day_1.Text), O)

        ' Yields one row per book number with its count of 個人番号, ordered by book so that Arr
        ' follows book order.
        MySql = "SELECT DISTINCT COUNT(個人番号) AS SCNT, 簿冊番号"
        MySql = MySql & " FROM 署名簿情報"
        MySql = MySql & " WHERE 執行日 ="
        MySql = MySql & GetSqlDayValue(p_sDayVal)
        If _opt_day_0.Checked Then                                                     '受理日
            MySql = MySql & " AND (署名簿受付日 >= " & GetSqlDayValue(S) & ""              '(SG_UKTS >= #2012/01/04#"
            MySql = MySql & " AND 署名簿受付日 <= " & GetSqlDayValue(O) & ")"              '(SG_UKTS <= #2012/01/04#"
        ElseIf _opt_day_1.Checked Then                                                 '記入日
            MySql = MySql & " AND (署名簿記入日 >= " & GetSqlDayValue(S) & ""              '(SG_SMTS >= #2012/01/04#"
            MySql = MySql & " AND 署名簿記入日 <= " & GetSqlDayValue(O) & ")"              '(SG_SMTS <= #2012/01/04#"
        End If
        MySql = MySql & " GROUP BY 簿冊番号"
        MySql = MySql & " ORDER BY 簿冊番号;"

        Table = AppGlobal.DB.GetDataTable(MySql)
        ' No books for the date and range: inform the user and return 0 without building a
        ' workbook.
        If Table.Rows.Count = 0 Then
            ShowInformationBox(Me, gMsgBox("", "A015", 0))
            GetPrintData4 = 0
            Table.Dispose()
            Exit Function
        End If

        TBcount = Table.Rows.Count
        ' The return value is the book count and is set before the workbook is built, so it stands
        ' even if the template is missing.
        GetPrintData4 = TBcount
        ReDim Arr(Table.Rows.Count - 1, 2)

        For I = 0 To Table.Rows.Count - 1
            Arr(I, 0) = DispNumber(Table.Rows(I).Item("簿冊番号"))
            Arr(I, 1) = DispNumber(Table.Rows(I).Item("SCNT"))
            Arr(I, 2) = 0

            TotalCount = TotalCount + DispNumber(Table.Rows(I).Item("SCNT"))
        Next I

        ' The same query with 照合 = '0' added gives the valid count per book; a book missing from
        ' this result keeps a valid count of 0.
        MySql = "SELECT DISTINCT COUNT(個人番号) AS SCNT, 簿冊番号"
        MySql = MySql & " FROM 署名簿情報"
        MySql = MySql & " WHERE 執行日 ="
        MySql = MySql & GetSqlDayValue(p_sDayVal)
        If _opt_day_0.Checked Then                                                     '受理日
            MySql = MySql & " AND (署名簿受付日 >= " & GetSqlDayValue(S) & ""              '(SG_UKTS >= #2012/01/04#"
            MySql = MySql & " AND 署名簿受付日 <= " & GetSqlDayValue(O) & ")"              '(SG_UKTS <= #2012/01/04#"
        ElseIf _opt_day_1.Checked Then                                                 '記入日
            MySql = MySql & " AND (署名簿記入日 >= " & GetSqlDayValue(S) & ""              '(SG_SMTS >= #2012/01/04#"
            MySql = MySql & " AND 署名簿記入日 <= " & GetSqlDayValue(O) & ")"              '(SG_SMTS <= #2012/01/04#"
        End If
        MySql = MySql & " AND 照合 ='0'"
        MySql = MySql & " GROUP BY 簿冊番号"
        MySql = MySql & " ORDER BY 簿冊番号;"
        Table = AppGlobal.DB.GetDataTable(MySql)

        If Table.Rows.Count > 0 Then
            For I = 0 To Arr.GetUpperBound(0)
                For J = 0 To Table.Rows.Count - 1
                    ' Matched by book number, because the second result may have fewer rows than
                    ' Arr. Example: book 3 with 12 signatures, 9 of them valid, gives Arr = (3,
                    ' 12, 9), written as valid 9 and invalid 3.
                    If Arr(I, 0) = DispNumber(Table.Rows(J).Item("簿冊番号")) Then
                        Arr(I, 2) = DispNumber(Table.Rows(J).Item("SCNT"))
                        SignatureCount = SignatureCount + DispNumber(Table.Rows(J).Item("SCNT"))
                    End If
                Next
            Next
        End If

        Table.Dispose()

        '----------------------------------------------------- EXCELファイルコピー(雛形ファイルデータ)
        TBox = New ExcelCreator6.XlsxCreator()
        ReDim TBSize(3)
        '============================================== ﾃﾝﾌﾟﾚｰﾄ情報取得
        Dim strTemplatePath As String
        ' A template under RPT\Custom takes precedence over the default under RPT; if neither
        ' exists, the function exits after the message.
        strTemplatePath = My.Application.Info.DirectoryPath & "\RPT\Custom\" & rep_name & ".xlsx"
        If Not My.Computer.FileSystem.FileExists(strTemplatePath) Then
            strTemplatePath = My.Application.Info.DirectoryPath & "\RPT\" & rep_name & ".xlsx"
            If Not My.Computer.FileSystem.FileExists(strTemplatePath) Then
                System.Windows.Forms.MessageBox.Show("印刷ﾃﾞｰﾀ用ファイルを取得できません。", "印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            End If
        End If
        '==============================================
        XLSName = GetTempXLSName(rep_name, ".xlsx")
        ' A leftover temp file is removed first, so FileCopy starts from a fresh copy of the
        ' template.
        If My.Computer.FileSystem.FileExists(XLSName) Then My.Computer.FileSystem.DeleteFile(XLSName)
        FileCopy(strTemplatePath, XLSName)
        With TBox
            .OpenBook(XLSName, "")
            ' The Width of each returned Size is used as the column and the Height as the row of
            ' the marker cell; all detail rows are written relative to the 簿冊 marker's row.
            TBSize(0) = .GetVarNamePos("**簿冊", 0)
            TBSize(1) = .GetVarNamePos("**有効数", 0)
            TBSize(2) = .GetVarNamePos("**無効数", 0)
            TBSize(3) = .GetVarNamePos("**署名数", 0)

            '---------------------------------------------------------------------------------------------
            If TBcount > TBMaxRow Then
                ' With more books than TBMaxRow, the surplus rows are inserted below the first
                ' detail row and each gets a copy of it, so the formatting carries on. Example: 25
                ' books insert 5 rows and copy row Height + 1 into rows Height + 2 through Height
                ' + 6.
                .RowInsert(TBSize(1).Height + 2, TBcount - TBMaxRow)
                For I = 1 To TBcount - TBMaxRow
                    .RowCopy(TBSize(1).Height + 1, TBSize(1).Height + 1 + I)
                Next
            End If
            '----------------------------------------------------------------------------------------------

            For I = 0 To TBcount - 1
                .Pos(TBSize(0).Width, TBSize(0).Height + I).Str = Arr(I, 0)                                 '簿冊
                .Pos(TBSize(1).Width, TBSize(0).Height + I).Str = Arr(I, 2)                                 '有効数
                ' The invalid count is derived as all signatures minus valid ones.
                .Pos(TBSize(2).Width, TBSize(0).Height + I).Str = Arr(I, 1) - Arr(I, 2)                     '無効数
                .Pos(TBSize(3).Width, TBSize(0).Height + I).Str = Arr(I, 1)                                 '署名数

                ' A page break is set at detail rows 21, 41, 61 and so on, where the 1-based row
                ' exceeds 20 and leaves remainder 1 when divided by TBMaxRow; the break spans the
                ' 簿冊 to 署名数 columns.
                If I + 1 > 20 Then
                    If (I + 1) Mod TBMaxRow = 1 Then
                        .Pos(TBSize(0).Width, TBSize(0).Height + I, TBSize(3).Width, TBSize(0).Height + I).Break = True
                    End If
                End If
            Next

            ' Totals go to single named cells; the invalid total is again derived as all minus
            ' valid.
            .Cell("**有効計").Str = SignatureCount
            .Cell("**無効計").Str = TotalCount - SignatureCount

            .Cell("**署名計").Str = TotalCount

            ' The book is saved before the print step so that ExcelPrint reads the filled file.
            .CloseBook(True)        'xlsx保存
        End With
        TBox.Dispose()

        ' In save mode the dialog is set up with a default name and shown; otherwise the workbook
        ' goes to ExcelPrint, passing PrevMode on.
        If SaveMode Then
            SaveDlg.Title = "ファイル出力先の選択"
            SaveDlg.Filter = "Excelファイル(*.xlsx)|*.xlsx|すべてのファイル(*.*)|*.*"
            SaveDlg.FilterIndex = 1
            SaveDlg.FileName = "簿冊別署名数内訳.xlsx"
            SaveDlg.ShowDialog()
        Else
            Call ExcelPrint(PrevMode, XLSName)
        End If

ExitTrap:
        ' Both the normal path and the error path reach this label, so the temp workbook is
        ' removed either way.
        If My.Computer.FileSystem.FileExists(XLSName) Then My.Computer.FileSystem.DeleteFile(XLSName)

        On Error GoTo 0
        Exit Function
ErrTrap:
        ' Any error after the trap is set lands here. The creator is disposed, the message is
        ' shown, and control goes to ExitTrap; the return value stays as already set.
        If TBox IsNot Nothing Then TBox.Dispose()
        MsgBox(Err.Description, MsgBoxStyle.Critical, My.Application.Info.Description)
        GoTo ExitTrap

    End Function

    ''=========================================================================
    '''<summary>
    '''帳票データ取得2
    '''</summary>
    ''' <param name="PrevMode">プレビューモード指定フラグ</param>
    '''<remarks></remarks>
    '''=========================================================================
    Public Function GetPrintData5(Optional ByRef PrevMode As Boolean = False) As Integer

        Dim I As Integer
        Dim J As Integer
        Dim K As String

        Dim Lcount As Integer

        Dim TBcount As Integer
        Dim TBMaxRow As Integer
        Dim TBSize() As Size

        Dim Table As DataTable

        Dim TBox As ExcelCreator6.XlsxCreator

        '保留者リスト
        Dim IList1(0) As 無効票署名簿情報
        Dim SMoji As String
        Dim SMoji1() As String
        Dim smoji2() As String
        Dim K_CODE As String

        Dim BTemp As String

        '---------------------------
        Table = Nothing
        ' IList1 starts with one element, so index 0 can be filled before any ReDim grows it.
        TBox = New ExcelCreator6.XlsxCreator()

        ' Five markers are looked up, so TBSize runs from 0 to 4.
        ReDim TBSize(4)
        TBMaxRow = 20

        '-----------------------------------------------------------------
        MySql = "SELECT 個人番号, 簿冊番号, 頁番号, 行番号, 漢字氏名, メモ"
        MySql = MySql & " FROM 選挙人台帳"
        ' Reads only the register rows for the election date with a non-null, non-empty メモ,
        ' ordered by 個人番号 so that repeated rows for one voter are adjacent.
        MySql = MySql & " WHERE 選挙人台帳.執行日=" & GetSqlDayValue(p_sDayVal) & ""
        '==================================================================================
        MySql = MySql & " AND ISNULL(メモ,'') <> ''"
        '==================================================================================
        MySql = MySql & " ORDER BY 個人番号;"
        Table = AppGlobal.DB.GetDataTable(MySql)

        ' No such rows: inform the user and return 0.
        If Table.Rows.Count < 1 Then
            ShowInformationBox(Me, gMsgBox("", "A015", 0))
            GetPrintData5 = 0
            Table.Dispose()
            Exit Function
        End If

        '-----------------------------------------------------------------
        Lcount = -1

        ' Lcount is the next free index in IList1; it starts at 0 and ends as the number of
        ' entries written.
        Lcount = Lcount + 1
        ReDim Preserve IList1(Lcount)

        K_CODE = ""

        For I = 0 To Table.Rows.Count - 1
            BTemp = Table.Rows(I).Item("個人番号")

            K = DispString(BTemp)
            ' Only the first row of each 個人番号 is used; later adjacent rows with the same number
            ' are skipped, which relies on the ORDER BY.
            If K <> K_CODE Then
                K_CODE = K

                ReDim Preserve IList1(Lcount)

                IList1(Lcount).個人番号 = DispString(BTemp)
                IList1(Lcount).名簿簿冊 = DispNumber(Table.Rows(I).Item("簿冊番号"))
                IList1(Lcount).名簿頁 = DispNumber(Table.Rows(I).Item("頁番号"))
                IList1(Lcount).名簿行 = DispNumber(Table.Rows(I).Item("行番号"))
                IList1(Lcount).氏名漢字 = DispString(Table.Rows(I).Item("漢字氏名"))

                SMoji = DispString(Table.Rows(I).Item("メモ"))
                ' The memo is split on ↓ into segments and each segment on commas; only the first
                ' comma field of each segment is kept, as 照合状態. Example: memo "A,x↓B,y" yields two
                ' entries for the voter, with 照合状態 "A" and "B".
                SMoji1 = Split(SMoji, "↓")
                smoji2 = Split(SMoji1(0), ",")

                If smoji2.Length > 0 Then
                    ' 簿冊番号 and 行番号 are copied from the register's book and line, not taken from
                    ' the memo.
                    IList1(Lcount).簿冊番号 = IList1(Lcount).名簿簿冊
                    IList1(Lcount).行番号 = IList1(Lcount).名簿行
                    IList1(Lcount).照合状態 = smoji2(0)
                End If

                Lcount = Lcount + 1

                If SMoji1.GetUpperBound(0) > 0 Then
                    ' Each further segment repeats the voter's register data in an entry of its
                    ' own.
                    For J = 1 To SMoji1.GetUpperBound(0)
                        ReDim Preserve IList1(Lcount)

                        IList1(Lcount).個人番号 = DispString(BTemp)
                        IList1(Lcount).名簿簿冊 = DispNumber(Table.Rows(I).Item("簿冊番号"))
                        IList1(Lcount).名簿頁 = DispNumber(Table.Rows(I).Item("頁番号"))
                        IList1(Lcount).名簿行 = DispNumber(Table.Rows(I).Item("行番号"))
                        IList1(Lcount).氏名漢字 = DispString(Table.Rows(I).Item("漢字氏名"))

                        smoji2 = Split(SMoji1(J), ",")

                        If smoji2.Length > 0 Then
                            IList1(Lcount).簿冊番号 = IList1(Lcount).名簿簿冊
                            IList1(Lcount).行番号 = IList1(Lcount).名簿行
                            IList1(Lcount).照合状態 = smoji2(0)
                        End If

                        Lcount = Lcount + 1
                    Next
                End If

            End If
        Next

        ' The return value counts query rows, while TBcount counts list entries; the two differ
        ' when memos have several segments or a voter's rows repeat.
        GetPrintData5 = Table.Rows.Count                                                        '印刷総数  

        TBcount = Lcount

        '-----------------------------------------------------------------
        '============================================== ﾃﾝﾌﾟﾚｰﾄ情報取得
        Dim strTemplatePath As String
        ' Template lookup, temp copy and marker positions follow the same steps as in
        ' GetPrintData4.
        strTemplatePath = My.Application.Info.DirectoryPath & "\RPT\Custom\" & rep_name & ".xlsx"
        If Not My.Computer.FileSystem.FileExists(strTemplatePath) Then
            strTemplatePath = My.Application.Info.DirectoryPath & "\RPT\" & rep_name & ".xlsx"
            If Not My.Computer.FileSystem.FileExists(strTemplatePath) Then
                System.Windows.Forms.MessageBox.Show("印刷ﾃﾞｰﾀ用ファイルを取得できません。", "印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            End If
        End If
        '==============================================
        XLSName = GetTempXLSName(rep_name, ".xlsx")
        If My.Computer.FileSystem.FileExists(XLSName) Then My.Computer.FileSystem.DeleteFile(XLSName)
        FileCopy(strTemplatePath, XLSName)
        With TBox
            .OpenBook(XLSName, "")
            TBSize(0) = .GetVarNamePos("**個人番号", 0)
            TBSize(1) = .GetVarNamePos("**簿冊", 0)
            TBSize(2) = .GetVarNamePos("**行", 0)
            TBSize(3) = .GetVarNamePos("**氏名", 0)
            TBSize(4) = .GetVarNamePos("**コメント", 0)

            '---------------------------------------------------------------------------------------------
            If TBcount > TBMaxRow Then
                ' Detail rows are added past TBMaxRow as in GetPrintData4, measured from the 簿冊
                ' marker's row.
                .RowInsert(TBSize(1).Height + 2, TBcount - TBMaxRow)
                For I = 1 To TBcount - TBMaxRow
                    .RowCopy(TBSize(1).Height + 1, TBSize(1).Height + 1 + I)
                Next
            End If
            '----------------------------------------------------------------------------------------------
            Dim iCnt As Integer = 0
            ' iCnt is the 0-based output row; each entry's 照合状態 goes into the コメント column.
            For I = 0 To IList1.GetUpperBound(0)

                .Pos(TBSize(0).Width, TBSize(0).Height + iCnt).Str = IList1(I).個人番号
                .Pos(TBSize(1).Width, TBSize(0).Height + iCnt).Str = IList1(I).簿冊番号
                .Pos(TBSize(2).Width, TBSize(0).Height + iCnt).Str = IList1(I).行番号
                .Pos(TBSize(3).Width, TBSize(0).Height + iCnt).Str = IList1(I).氏名漢字
                .Pos(TBSize(4).Width, TBSize(0).Height + iCnt).Str = IList1(I).照合状態

                '------------------
                If iCnt + 1 > 20 Then
                    ' Page breaks fall at rows 21, 41 and so on, spanning the 個人番号 to 氏名 columns.
                    If (iCnt + 1) Mod TBMaxRow = 1 Then
                        .Pos(TBSize(0).Width, TBSize(0).Height + iCnt, TBSize(3).Width, TBSize(0).Height + iCnt).Break = True
                    End If
                End If
                '------------------
                iCnt = iCnt + 1
            Next

            .CloseBook(True)        'xlsx保存
        End With
        '============================================================================================
        Table.Dispose()
        TBox.Dispose()

        ' Same save-or-print choice as in GetPrintData4, with a different default file name.
        If SaveMode Then
            SaveDlg.Title = "ファイル出力先の選択"
            SaveDlg.Filter = "Excelファイル(*.xlsx)|*.xlsx|すべてのファイル(*.*)|*.*"
            SaveDlg.FilterIndex = 1
            SaveDlg.FileName = "保留一覧.xlsx"
            SaveDlg.ShowDialog()
        Else
            Call ExcelPrint(PrevMode, XLSName)
        End If

        ' The temp workbook is removed once printing or the dialog has returned.
        If My.Computer.FileSystem.FileExists(XLSName) Then My.Computer.FileSystem.DeleteFile(XLSName)

        On Error GoTo 0
    End Function

End Class
