' Code-behind for saving and deleting transfer layouts on the host transfer form. On update, the
' form-level check and the grid check run first. Then 転送設定登録 has 転送設定内容取得 build a settings record
' and item array from the form controls and the dgv転送項目 grid, and passes them to mobjホスト転送管理.
' After a save or delete, 転送設定データ取得 reloads the layout list and the combo box is reselected. The
' selected layout number mstr選択レイアウト番号 and the grid, read and written through the default property
' 転送項目一覧データ, are the state these steps share. Option Compare Text makes the string = comparisons
' here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Public Class ホスト連携_ホスト転送
    Inherits ホスト連携_Basis

    ''' <summary>
    ''' Deletes the layout shown in the combo box, after a confirmation prompt. An empty
    ''' mstr選択レイアウト番号 means the layout was never saved, so there is nothing to delete.
    ''' </summary>
    Private Sub cmd設定削除_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd設定削除.Click

        Dim blnRtn As Boolean
        Dim strMsg As String = ""

        If mstr選択レイアウト番号 = "" Then
            ShowInformationBox(Me, "表示されているレイアウトは未登録の状態です。")
            Exit Sub
        End If

        strMsg = "表示されているレイアウトを削除します。"
        strMsg = strMsg & "よろしいですか？"
        If ShowQuestionBox(Me, strMsg, False) = False Then Exit Sub

        With mobjホスト転送管理
            blnRtn = .転送設定削除(mstr選択レイアウト番号)
            If blnRtn = False Then
                strMsg = "転送設定データの削除でエラーが発生しました。"
                ' The error text from mobjホスト転送管理 is appended in parentheses, and the message is
                ' shown by the error box at the end of the method.
                strMsg = strMsg & vbCrLf & "(" & .エラー内容 & ")"
            Else
                strMsg = "転送設定データを削除しました。"
                ShowInformationBox(Me, strMsg)
                cmbレイアウト設定.Enabled = False
                ' blnRtn now holds the reload result, so a failed reload also reaches the error
                ' box below.
                blnRtn = 転送設定データ取得(strMsg)
                ' Going through -1 before 0 makes the index actually change, even when 0 was
                ' already selected before the delete.
                cmbレイアウト設定.SelectedIndex = -1
                cmbレイアウト設定.Enabled = True
                cmbレイアウト設定.SelectedIndex = 0
            End If
        End With

        If blnRtn = False Then
            ShowErrorBox(User, strMsg)
        End If

    End Sub

    ''' <summary>
    ''' Saves the grid and settings, either as a new layout or over the selected one. The grid check
    ''' only runs once the form-level check passes, and both add their messages to strMsg.
    ''' </summary>
    Private Sub cmd設定更新_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd設定更新.Click

        Dim blnRtn As Boolean
        Dim strMsg As String = ""

        blnRtn = 転送設定入力チェック(strMsg, True)
        If blnRtn Then
            blnRtn = 一覧入力チェック(strMsg)
        End If

        If blnRtn Then
            Dim strレイアウト番号 As String = ""
            Dim strレイアウト名 As String
            ' With "save as" checked, strレイアウト番号 stays "", so the layout is always added as a new
            ' one.
            If chk別名保存.Checked Then
                strMsg = "新しいレイアウトとして追加登録します。"
                strMsg = strMsg & vbCrLf & "よろしいですか？"
                If ShowQuestionBox(Me, strMsg, True) = False Then Return
            Else
                ' Without "save as", an empty selection also means the save is an insert. Only an
                ' existing number turns it into an update.
                strレイアウト番号 = mstr選択レイアウト番号
                If strレイアウト番号 = "" Then
                    strMsg = "新規のレイアウトを追加登録します。"
                Else
                    strMsg = "登録済みのレイアウトを更新します。"
                End If
                strMsg = strMsg & vbCrLf & "よろしいですか？"
                If ShowQuestionBox(Me, strMsg, True) = False Then Return
            End If

            blnRtn = 転送設定登録(strレイアウト番号, strMsg)
            If blnRtn Then
                ' The name is captured before the reload, because the reload repopulates the combo
                ' box and its text.
                strレイアウト名 = cmbレイアウト設定.Text
                cmbレイアウト設定.Enabled = False
                blnRtn = 転送設定データ取得(strMsg)
                cmbレイアウト設定.SelectedIndex = -1
                cmbレイアウト設定.Enabled = True
                If cmbレイアウト設定.Items.Count >= 1 Then
                    ' A new layout (number "") selects the first entry. An updated one is found
                    ' again by its name.
                    If strレイアウト番号 = "" Then
                        cmbレイアウト設定.SelectedIndex = 0
                    Else
                        cmbレイアウト設定.Text = strレイアウト名
                    End If
                End If
            End If
        End If

        If blnRtn = False Then
            ' When 転送設定登録 fails, it has already shown its own error box and cleared strMsg, so
            ' this test avoids a second, empty box.
            If strMsg <> "" Then
                ShowErrorBox(User, strMsg)
            End If
        Else
            ShowInformationBox(Me, strMsg)
        End If

    End Sub

    ''' <summary>
    ''' Resets columns 1 to 7 of every row to Color.Empty so the cells fall back to the grid's
    ''' default style. Column 0 is left untouched.
    ''' </summary>
    Private Sub 一覧背景色クリア()

        Dim i As Integer
        Dim j As Integer

        With dgv転送項目
            For i = 0 To .RowCount - 1
                For j = 1 To 7
                    With .Rows(i).Cells(j).Style
                        .BackColor = Color.Empty
                        .SelectionBackColor = Color.Empty
                    End With
                Next j
            Next i
        End With

    End Sub

    ''' <summary>
    ''' Validates every grid row and highlights each bad cell. Rows with an empty conversion code
    ''' (column 1) are skipped entirely. One flag per error kind makes each message appear only
    ''' once, however many cells fail. The result is True only when strメッセージ ends up empty, so any
    ''' text passed in also counts as a failure. Cleaned values are written back to the grid as the
    ''' check goes.
    ''' </summary>
    Private Function 一覧入力チェック(ByRef strメッセージ As String) As Boolean

        Dim i As Integer
        Dim blnチェックＯＫ As Boolean = True
        Dim intRtn_選挙番号 As Integer
        Dim str変換区分 As String
        Dim str選挙番号 As String
        Dim str数値変換後選挙番号 As String = ""

        ' 未定義の変換区分チェック
        Dim blnErrKubun As Boolean
        ' 変換区分「TJ」順序チェック
        Dim blnErrTJok As Boolean
        ' 変換区分=「J」先頭順序チェック
        Dim blnErrJHead As Boolean
        ' 桁数数値チェック
        Dim blnErrKetasu As Boolean
        ' 選挙番号数値チェック
        Dim blnErrSenkyo As Boolean
        ' 選挙番号"00"一覧多選択チェック
        Dim blnErr00Multi_00 As Boolean
        Dim blnErr00Multi_99 As Boolean
        ' 項目名未定義チェック
        Dim blnErrKome As Boolean
        ' 文字コードチェック
        Dim blnErrMoji As Boolean

        blnErrKubun = False
        blnErrTJok = False
        blnErrJHead = False
        blnErrKetasu = False
        blnErrSenkyo = False
        blnErr00Multi_00 = False
        blnErr00Multi_99 = False
        blnErrKome = False
        blnErrMoji = False

        一覧背景色クリア()

        For i = 0 To dgv転送項目.Rows.Count - 1

            With Me

                ' 入力チェック
                str数値変換後選挙番号 = ""

                ' 変換区分チェック
                ' (未入力チェックは行わない)
                str変換区分 = .転送項目一覧データ(1, i).Trim
                ' 数字(半角）
                str変換区分 = StrConv(str変換区分, VbStrConv.Narrow)
                ' Writing the trimmed, half-width code back means later rows that look at row i-1
                ' already see it in normalized form.
                .転送項目一覧データ(1, i) = str変換区分
                If str変換区分 <> "" Then
                    ' 変換区分チェック
                    If Me.変換区分チェック(str変換区分) = False Then
                        Me.背景色設定(1, i, エラー背景色)
                        blnErrKubun = True
                        blnチェックＯＫ = False
                    End If

                    ' For "&H" rows, only column 4 is checked, and it must convert with CByte. For
                    ' example, "13" or "&HD" pass, while "256" overflows and is flagged.
                    If str変換区分 = "&H" Then

                        ' 項目名(HEX値)チェック
                        str選挙番号 = .転送項目一覧データ(4, i).Trim
                        Try
                            Dim bt16 As Byte
                            bt16 = CByte(str選挙番号)
                        Catch ex As Exception
                            Me.背景色設定(4, i, エラー背景色)
                            blnErrMoji = True
                            blnチェックＯＫ = False
                        End Try

                    Else

                        ' 桁数チェック
                        str選挙番号 = .転送項目一覧データ(2, i).Trim
                        str選挙番号 = StrConv(str選挙番号, VbStrConv.Narrow)

                        ' A "TJ" row with an empty digit count gets "0" so it passes the numeric
                        ' check. Its preceding row must carry "TK" or "TC", so a "TJ" in the first
                        ' row always fails.
                        If str変換区分 = mstr変換区分_TJ Then
                            ' 変換区分「TJ」
                            If str選挙番号 = "" Then str選挙番号 = "0"

                            ' 前項目の変換区分="TK","TC"以外ならエラー
                            If i = 0 OrElse .転送項目一覧データ(1, i - 1).Trim <> "TK" AndAlso .転送項目一覧データ(1, i - 1).Trim <> "TC" Then
                                blnErrTJok = True
                                ' 変換区分背景色をエラー色
                                Me.背景色設定(1, i, エラー背景色)
                                blnチェックＯＫ = False
                            End If
                        End If

                        ' Any code starting with "J" needs a non-empty code in the row directly
                        ' above. The first row always fails this check.
                        If str変換区分.StartsWith("J") Then
                            ' 変換区分「J...」
                            If i = 0 OrElse .転送項目一覧データ(1, i - 1).Trim = "" Then
                                blnErrJHead = True
                                Me.背景色設定(1, i, エラー背景色)
                                blnチェックＯＫ = False
                            End If
                        End If

                        .転送項目一覧データ(2, i) = str選挙番号
                        If Format.TryParseInteger(str選挙番号, intRtn_選挙番号) = False Then
                            blnErrKetasu = True
                            Me.背景色設定(2, i, エラー背景色)
                            blnチェックＯＫ = False
                        End If

                        ' 選挙番号(00)一覧チェック
                        str選挙番号 = .転送項目一覧データ(3, i).Trim
                        str選挙番号 = StrConv(str選挙番号, VbStrConv.Narrow)
                        ' The election number is optional. When present it must parse as an
                        ' integer in 0 to 99, and is rewritten as two digits, for example "5"
                        ' becomes "05". Seeing "00" and seeing any other number are tracked
                        ' separately for the conflict check below.
                        If str選挙番号 <> "" Then
                            If Format.TryParseInteger(str選挙番号, intRtn_選挙番号) = False Then
                                blnErrSenkyo = True
                                Me.背景色設定(3, i, エラー背景色)
                                blnチェックＯＫ = False
                            ElseIf intRtn_選挙番号 < 0 OrElse intRtn_選挙番号 > 99 Then
                                blnErrSenkyo = True
                                Me.背景色設定(3, i, エラー背景色)
                                blnチェックＯＫ = False
                            Else
                                str数値変換後選挙番号 = intRtn_選挙番号.ToString("00")
                                str選挙番号 = str数値変換後選挙番号
                                If str数値変換後選挙番号 = "00" Then
                                    blnErr00Multi_00 = True
                                Else
                                    blnErr00Multi_99 = True
                                End If
                            End If
                        End If
                        ' If parsing failed, the cell keeps the narrowed raw text rather than a
                        ' two-digit value.
                        .転送項目一覧データ(3, i) = str選挙番号

                        str選挙番号 = .転送項目一覧データ(4, i).Trim

                        ' 取得項目名チェック ・・・テーブル変換区分時のみ
                        If Me.is抽出変換区分(str変換区分) = True Then
                            If Me.テーブル抽出項目名チェック(str数値変換後選挙番号, str選挙番号) = False Then
                                blnErrKome = True
                                Me.背景色設定(4, i, エラー背景色)
                                blnチェックＯＫ = False
                            End If
                        End If

                    End If
                End If

            End With
        Next i

        If blnErrKubun Then
            If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
            strメッセージ = strメッセージ & "未定義の変換区分が入力されています。"
        End If

        If blnErrTJok Then
            If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
            strメッセージ = strメッセージ & "変換区分「TJ」は、変換区分「TK」「TC」の次の項目に設定してください。"
        End If

        If blnErrJHead Then
            If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
            strメッセージ = strメッセージ & "「J」で始まる変換区分は、二つ目以降の項目に設定してください。"
        End If

        If blnErrKetasu Then
            If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
            strメッセージ = strメッセージ & "桁数が未入力、または数値以外が入力されています。"
        End If

        If blnErrSenkyo Then
            If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
            strメッセージ = strメッセージ & "不正な選挙番号が入力されています。"
        End If

        ' "00" together with any other number flags every non-empty election-number cell in the
        ' grid, not just the one that conflicts.
        If blnErr00Multi_00 Then
            If blnErr00Multi_99 Then
                If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
                strメッセージ = strメッセージ & "選挙番号""00""指定時は、他の選挙番号は指定できません。"
                For i = 0 To dgv転送項目.Rows.Count - 1
                    With Me
                        If .転送項目一覧データ(3, i) <> "" Then
                            .背景色設定(3, i, エラー背景色)
                        End If
                    End With
                Next i
            End If
        End If

        If blnErrKome Then
            If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
            strメッセージ = strメッセージ & "未定義の項目名が入力されています。"
        End If

        If blnErrMoji Then
            If strメッセージ <> "" Then strメッセージ = strメッセージ & vbCrLf
            strメッセージ = strメッセージ & "「&H」指定時は「項目名」欄に文字コード（0～255または&H0～&HFF)を入力してください。"
        End If

        Return strメッセージ = ""

    End Function

    ''' <summary>
    ''' The selection color is set as well, so a highlighted cell still shows the color while it is
    ''' selected.
    ''' </summary>
    Private Sub 背景色設定(ByVal intCol As Integer, ByVal intRow As Integer, ByVal obj色 As Color)

        With dgv転送項目(intCol, intRow).Style
            .BackColor = obj色
            .SelectionBackColor = obj色
        End With

    End Sub

    ''' <summary>
    ''' A code is valid when it equals the first two characters of some entry in lst変換区分.
    ''' mstr変換区分_改行 is rejected before the list is searched, even if it appears in the list.
    ''' </summary>
    Private Function 変換区分チェック(ByVal str変換区分 As String) As Boolean

        Dim i As Integer
        Dim blnRtn As Boolean = False

        If str変換区分 = mstr変換区分_改行 Then
            Return blnRtn
        End If

        With lst変換区分
            For i = 0 To .Items.Count - 1
                If Strings.Left(.Items(i).ToString, 2) = str変換区分 Then
                    blnRtn = True
                    Exit For
                End If
            Next i
        End With

        Return blnRtn

    End Function

    ''' <summary>
    ''' The list is chosen by the election number: "" searches lst選挙人台帳, and any other value
    ''' searches lst投票台帳. A match is an exact comparison of the item's text, case-insensitive under
    ''' Option Compare Text.
    ''' </summary>
    Private Function テーブル抽出項目名チェック(ByVal str選挙番号 As String, ByVal str項目名 As String) As Boolean

        Dim i As Integer
        Dim blnRtn As Boolean = False
        Dim obj項目名一覧 As ControlBasisListbox

        If str選挙番号 = "" Then
            obj項目名一覧 = lst選挙人台帳
        Else
            obj項目名一覧 = lst投票台帳
        End If

        With obj項目名一覧
            For i = 0 To .Items.Count - 1
                If .Items(i).ToString = str項目名 Then
                    blnRtn = True
                    Exit For
                End If
            Next i
        End With

        Return blnRtn

    End Function

    ''' <summary>
    ''' Default indexed property over the grid, taking (column, row). A cell holding Nothing reads
    ''' as "", so callers can Trim the result directly.
    ''' </summary>
    Default Protected Property 転送項目一覧データ(ByVal intCol As Integer, ByVal intRow As Integer) As String
        Set(ByVal Value As String)
            dgv転送項目(intCol, intRow).Value = Value
        End Set
        Get

            Dim obj値 As Object
            obj値 = dgv転送項目(intCol, intRow).Value
            If obj値 Is Nothing Then obj値 = ""

            Return obj値.ToString

        End Get
    End Property

    ''' <summary>
    ''' Builds the record from the form, then overrides its layout number with the argument. Passing
    ''' "" therefore stores it as a new layout. On failure it shows the error with the exception and
    ''' SQL from mobjホスト転送管理, then clears the message so the caller does not show it a second time.
    ''' </summary>
    Private Function 転送設定登録(ByVal strレイアウト番号 As String, ByRef strメッセージ As String) As Boolean

        Dim blnRtn As Boolean = False
        Dim typ転送設定 As Cホスト転送管理.st転送設定
        Dim typ転送項目() As Cホスト転送管理.st転送項目 = Nothing

        typ転送設定 = Nothing
        転送設定内容取得(typ転送設定, typ転送項目)

        typ転送設定.レイアウト番号 = strレイアウト番号

        With mobjホスト転送管理
            blnRtn = .転送設定登録(typ転送設定, typ転送項目, False)
            If blnRtn = False Then
                strメッセージ = "転送設定データのデータベースへの登録でエラーが発生しました。"
                ShowErrorBox(User, strメッセージ, .発生例外, .実行SQL)
                strメッセージ = ""
            Else
                strメッセージ = "転送設定データを登録しました。"
            End If
        End With

        Return blnRtn

    End Function

    ''' <summary>
    ''' Translates control states into the record's code strings and converts each grid row that has
    ''' a code into a 転送項目 entry. Along the way it works out which data sources need extracting and
    ''' builds the comma-separated extraction column list. It relies on 一覧入力チェック having already
    ''' normalized the grid.
    ''' </summary>
    Private Sub 転送設定内容取得(ByRef obj転送設定 As Cホスト転送管理.st転送設定, ByRef obj転送項目() As Cホスト転送管理.st転送項目)

        Dim i As Integer
        Dim str変換区分 As String
        Dim intArrayIndex As Integer
        Dim str選挙番号 As String
        Dim intRtn_選挙番号 As Integer
        Dim int行番号 As Integer
        Dim str列名 As String

        obj転送設定 = Nothing
        ReDim obj転送項目(-1)

        With obj転送設定
            .レイアウト番号 = mstr選択レイアウト番号
            .レイアウト名 = cmbレイアウト設定.Text.Trim
            .転送ファイル = txt出力ファイル.Text
            If Me.cmbファイル形式.SelectedIndex = 1 Then
                .ファイル形式 = "1"
            Else
                .ファイル形式 = "2"
            End If
            ' Combo index to code mapping is 2 to "1", 0 to "2", 1 to "3", and anything else,
            ' including -1, to "4".
            Select Case Me.cmb文字コード.SelectedIndex
                Case 2
                    .文字コード = "1"
                Case 0
                    .文字コード = "2"
                Case 1
                    .文字コード = "3"
                Case Else
                    .文字コード = "4"
            End Select
            If Me.cmbBOM.SelectedIndex = 1 Then
                .BOM有無 = "2"
            Else
                .BOM有無 = "1"
            End If

            If Me.chk区分変換.Checked Then
                .区分変換６_２ = "1"
            Else
                .区分変換６_２ = "0"
            End If
            If Me.chk補正登録分.Checked Then
                .補正登録分 = "1"
            Else
                .補正登録分 = "0"
            End If

            If Me.chk１１条.Checked Then
                .裏抽出_１１条 = "1"
            Else
                .裏抽出_１１条 = "0"
            End If
            If Me.chk在宅等.Checked Then
                .裏抽出_選挙人属性 = "1"
            Else
                .裏抽出_選挙人属性 = "0"
            End If
            If Me.chk２重登録.Checked Then
                .裏抽出_２重登録 = "1"
            Else
                .裏抽出_２重登録 = "0"
            End If
            If Me.chk転出３ヶ月以前.Checked Then
                .裏抽出_転出３ヶ月以前 = "1"
            Else
                .裏抽出_転出３ヶ月以前 = "0"
            End If
            If Me.cmb出力順.SelectedIndex = 0 Then
                .名簿出力順で出力 = "1"
            Else
                .名簿出力順で出力 = "0"
            End If

            If chk予備１.Checked Then
                .裏抽出_予備１ = "1"
            Else
                .裏抽出_予備１ = "0"
            End If
            If chkメモ.Checked Then
                .裏抽出_メモ = "1"
            Else
                .裏抽出_メモ = "0"
            End If

            .名簿区分 = mstr名簿区分

            .執行日 = Format.ToGG(mdat執行日, "yyyy/MM/dd")

            ' Clone gives the record its own array, so later changes to mstr選挙ID do not reach the
            ' saved record.
            .選挙ID = CType(mstr選挙ID.Clone, String())

            If opt抽出形式_OR連結.Checked Then
                .抽出形式 = "1"
            ElseIf opt抽出形式_通常.Checked Then
                .抽出形式 = "0"
            Else
                .抽出形式 = "2"
            End If

            ' The code depends on the combination of options. 修正日 alone gives "1", and 修正日 with
            ' 異動日 gives "4". 異動日 alone gives "2", and 異動日 with 返戻 gives "5". 全件 gives "3", and
            ' none of these gives "9".
            If opt選挙人条件_修正日.Checked Then
                If opt選挙人条件_異動日.Checked = False Then
                    .選挙人台帳抽出条件 = "1"
                Else
                    .選挙人台帳抽出条件 = "4"
                End If
            ElseIf opt選挙人条件_異動日.Checked Then
                If opt選挙人条件_返戻.Checked = False Then
                    .選挙人台帳抽出条件 = "2"
                Else
                    .選挙人台帳抽出条件 = "5"
                End If
            ElseIf opt選挙人条件_全件.Checked Then
                .選挙人台帳抽出条件 = "3"
            Else
                .選挙人台帳抽出条件 = "9"
            End If
            .選挙人台帳抽出条件日 = txt日付条件_台帳.Text
            ' The return value is not checked, so an unparsable date text is still stored as
            ' entered.
            Format.TryParseDate(.選挙人台帳抽出条件日, .選挙人台帳抽出条件日dat)

            If opt投票条件_交付受理済.Checked Then
                .投票台帳抽出条件 = "1"
            ElseIf Me.is投票状態Checked Then
                .投票台帳抽出条件 = "2"
                Call Me.set抽出条件_投票状態(obj転送設定)
            ElseIf opt投票条件_全件.Checked Then
                .投票台帳抽出条件 = "3"
            Else
                .投票台帳抽出条件 = "9"
            End If
            .投票台帳抽出条件日 = txt日付条件_投票.Text
            Format.TryParseDate(.投票台帳抽出条件日, .投票台帳抽出条件日dat)
            .抽出列 = ""
            ' Holds one flag per election ID, all starting False. A slot is set when its 処理ID
            ' column is first added below.
            ReDim .選挙ID抽出フラグ(.選挙ID.Length - 1)
            .Is選挙番号０ = False

            With dgv転送項目
                For i = 0 To .Rows.Count - 1

                    str変換区分 = Me.転送項目一覧データ(1, i).Trim
                    If str変換区分 <> "" Then

                        ' Items are created only for rows with a code, and 項目ID counts those items
                        ' from 1. For example, codes in grid rows 0 and 2 produce IDs "1" and "2".
                        intArrayIndex = obj転送項目.Length
                        ReDim Preserve obj転送項目(intArrayIndex)
                        With obj転送項目(intArrayIndex)
                            .項目ID = (intArrayIndex + 1).ToString

                            .変換区分 = str変換区分
                            .桁数 = Me.転送項目一覧データ(2, i).Trim
                            If Format.TryParseInteger(.桁数, .桁数Int) = False Then
                                .桁数Int = 0
                            End If
                            ' Validation guaranteed a "TK" or "TC" row right above, so the
                            ' previous item is that row. Its digit count becomes the joined
                            ' length, with a full-width space separator after "TK" and a
                            ' half-width one after "TC".
                            If i >= 1 AndAlso .変換区分 = mstr変換区分_TJ Then
                                .結合桁数Int = obj転送項目(intArrayIndex - 1).桁数Int
                                Select Case obj転送項目(intArrayIndex - 1).変換区分
                                    Case "TK"
                                        .結合区切り文字 = "　"c
                                    Case "TC"
                                        .結合区切り文字 = " "c
                                End Select
                            End If
                            ' The joined length is a running total. For example, digit count 4
                            ' followed by two "J" rows of 3 and 2 gives joined lengths 7 and then
                            ' 9.
                            If i >= 1 AndAlso .変換区分.StartsWith("J") Then
                                If obj転送項目(intArrayIndex - 1).結合桁数Int = 0 Then
                                    .結合桁数Int = obj転送項目(intArrayIndex - 1).桁数Int + obj転送項目(intArrayIndex).桁数Int
                                Else
                                    .結合桁数Int = obj転送項目(intArrayIndex - 1).結合桁数Int + obj転送項目(intArrayIndex).桁数Int
                                End If
                            End If
                            .選挙番号 = Me.転送項目一覧データ(3, i).Trim
                            .フィールド名 = Me.転送項目一覧データ(4, i).Trim

                            If Me.is抽出変換区分(str変換区分) Then
                                ' テーブル変換区分時
                                .Is抽出実行 = True

                                ' An empty election number means voter register extraction. The
                                ' field name then raises at most one extra source flag, taken from
                                ' the first test that matches.
                                If .選挙番号 = "" Then
                                    obj転送設定.Is選挙人台帳抽出 = True
                                    If Me.異動情報項目チェック(.フィールド名) Then
                                        obj転送設定.Is異動情報抽出 = True
                                    ElseIf .フィールド名 = mstr転送項目_資格NEC Then
                                        obj転送設定.Is異動情報抽出 = True
                                    ElseIf Me.Is付帯項目(.フィールド名) Then
                                        obj転送設定.Is付帯情報抽出 = True
                                    ElseIf Me.Is入場券返送情報項目(.フィールド名) Then
                                        obj転送設定.Is入場券返送情報抽出 = True
                                    End If

                                Else
                                    ' A non-numeric number, or one outside 0 to the number of
                                    ' election IDs, turns extraction off for this item only.
                                    If Integer.TryParse(.選挙番号, intRtn_選挙番号) = False Then
                                        .Is抽出実行 = False
                                    ElseIf intRtn_選挙番号 < 0 OrElse intRtn_選挙番号 > mstr選挙ID.Length Then
                                        .Is抽出実行 = False
                                    End If

                                    If .Is抽出実行 Then
                                        If .フィールド名 = mstr転送項目_抄本区分AGS Then
                                            obj転送設定.Is異動情報抽出 = True
                                        Else
                                            obj転送設定.Is投票台帳抽出 = True
                                            int行番号 = 0
                                            str選挙番号 = mstr全選挙抽出
                                            ' Number n reads 選挙ID(n - 1). Number 0 uses mstr全選挙抽出
                                            ' and marks Is選挙番号０.
                                            If CType(.選挙番号, Integer) <> 0 Then
                                                int行番号 = CType(.選挙番号, Integer) - 1
                                                str選挙番号 = obj転送設定.選挙ID(int行番号)
                                            Else
                                                obj転送設定.Is選挙番号０ = True
                                            End If

                                            str列名 = ""
                                            ' The 処理ID column for an election slot is added only
                                            ' the first time that slot is used.
                                            If obj転送設定.選挙ID抽出フラグ(int行番号) = False Then
                                                obj転送設定.選挙ID抽出フラグ(int行番号) = True
                                                str列名 = 選挙台帳抽出列編集(str選挙番号, .選挙番号, "", "処理ID")
                                                obj転送設定.抽出列 = Me.抽出列保存編集(obj転送設定.抽出列, str列名)
                                            End If

                                            Select Case .フィールド名

                                                Case mstr転送項目_投票処理区分NEC
                                                    str列名 = 選挙台帳抽出列編集(str選挙番号, .選挙番号, mstr付加文字_投票処理区分, "受付区分")
                                                    str列名 = str列名 & "," & 選挙台帳抽出列編集(str選挙番号, .選挙番号, mstr付加文字_投票処理区分, "不在施設番号")
                                                Case mstr転送項目_投票状態別日付
                                                    str列名 = 選挙台帳抽出列編集(str選挙番号, .選挙番号, mstr付加文字_投票状態別日付, "投票状態")
                                                    str列名 = str列名 & "," & 選挙台帳抽出列編集(str選挙番号, .選挙番号, mstr付加文字_投票状態別日付, "投票日")
                                                    str列名 = str列名 & "," & 選挙台帳抽出列編集(str選挙番号, .選挙番号, mstr付加文字_投票状態別日付, "不在交付日")
                                                    str列名 = str列名 & "," & 選挙台帳抽出列編集(str選挙番号, .選挙番号, mstr付加文字_投票状態別日付, "不在受理日")
                                                    str列名 = str列名 & "," & 選挙台帳抽出列編集(str選挙番号, .選挙番号, mstr付加文字_投票状態別日付, "返票受付日")
                                                Case mstr転送項目_投票状態別交付日
                                                    str列名 = 選挙台帳抽出列編集(str選挙番号, .選挙番号, mstr付加文字_投票状態別日付, "投票状態")
                                                    str列名 = str列名 & "," & 選挙台帳抽出列編集(str選挙番号, .選挙番号, mstr付加文字_投票状態別日付, "投票日")
                                                    str列名 = str列名 & "," & 選挙台帳抽出列編集(str選挙番号, .選挙番号, mstr付加文字_投票状態別日付, "不在交付日")
                                                Case Else
                                                    ' This produces "t<ID>.<field> AS t<number><field>".
                                                    ' For example, ID "A1", number "02" and field "X"
                                                    ' give "tA1.X AS t02X".
                                                    str列名 = "t" & str選挙番号 & "." & .フィールド名 & " AS t" & .選挙番号 & .フィールド名
                                            End Select
                                            ' The substring test skips a column text already in
                                            ' the list. A multi-column text is skipped only when
                                            ' the whole text is already present.
                                            If obj転送設定.抽出列.IndexOf(str列名) < 0 Then
                                                obj転送設定.抽出列 = Me.抽出列保存編集(obj転送設定.抽出列, str列名)
                                            End If
                                        End If
                                    End If
                                End If
                            ElseIf .変換区分 = "CD" Then
                                obj転送設定.Is異動情報抽出 = True
                            End If
                            .フラグ = Me.転送項目一覧データ(5, i).Trim
                            ' Splitting an empty flag cell yields a one-element array holding "".
                            .フラグ複数 = .フラグ.Split(","c)
                            For int行番号 = 0 To .フラグ複数.Count - 1
                                .フラグ複数(int行番号) = .フラグ複数(int行番号).Trim
                            Next int行番号

                            .フラグON値 = Me.転送項目一覧データ(6, i).Trim
                            .フラグOFF値 = Me.転送項目一覧データ(7, i).Trim
                        End With
                    End If
                Next i
            End With
        End With

        ' 追加条件 (1/2)
        If obj転送設定.Is選挙人台帳抽出 Then
            ' Voter register extraction by movement date (condition "2") also requires movement
            ' information.
            If obj転送設定.選挙人台帳抽出条件 = "2" Then
                obj転送設定.Is異動情報抽出 = True
            End If
        End If

        ' 追加条件 (2/2)
        If obj転送項目.Length >= 2 Then
            Dim blnＣＲ As Boolean = False
            Dim blnＬＦ As Boolean = False

            If obj転送項目(obj転送項目.Length - 2).変換区分 = "&H" Then
                If CShort(Trim(obj転送項目(obj転送項目.Length - 2).フィールド名)) = 13 Then
                    blnＣＲ = True
                End If
            End If

            If obj転送項目(obj転送項目.Length - 1).変換区分 = "&H" Then
                If CShort(Trim(obj転送項目(obj転送項目.Length - 1).フィールド名)) = 10 Then
                    blnＬＦ = True
                End If
            End If

            If blnＣＲ Then
                If blnＬＦ Then
                    obj転送設定.Is最終項目改行 = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends with a comma separator unless the saved list is still empty.
    ''' </summary>
    Private Function 抽出列保存編集(ByVal str保存済み抽出列 As String, ByVal str抽出列 As String) As String

        If str保存済み抽出列 <> "" Then str保存済み抽出列 = str保存済み抽出列 & ","
        str保存済み抽出列 = str保存済み抽出列 & str抽出列
        Return str保存済み抽出列

    End Function

    ''' <summary>
    ''' For example, ID "A1", number "02", suffix "" and column 処理ID give "tA1.処理ID AS t02処理ID".
    ''' </summary>
    Private Function 選挙台帳抽出列編集(ByVal str選挙ID As String, ByVal str選挙番号 As String, ByVal str付加文字 As String, ByVal str抽出列名 As String) As String

        Dim str列名 As String
        str列名 = "t" & str選挙ID & "." & str抽出列名 & " AS t" & str選挙番号 & str付加文字 & str抽出列名
        Return str列名

    End Function

    ''' <summary>
    ''' Sets the wait cursor on the grid as well as the form, and puts both back together.
    ''' </summary>
    Private Sub マウスポインタ設定(ByVal blnWait As Boolean)

        If blnWait = True Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Me.dgv転送項目.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Else
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.dgv転送項目.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub

End Class
