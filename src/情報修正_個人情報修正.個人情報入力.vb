Option Compare Text

Imports System.Text.RegularExpressions

Imports Terabyte.Components
Imports Terabyte.Drivers

Partial Public Class 情報修正_個人情報修正
    Inherits 情報修正_Basis

#Region " メソッド "

#Region " 入力処理 "

    ''' <summary>
    ''' Checks the edited voter record field by field and stops at the first bad one. For that
    ''' field it shows a message, paints the cell red, selects it and returns False. On True,
    ''' datEdit holds one {column name, SQL literal} pair per field, in the order checked. Text
    ''' goes through GetSqlStringValue, digit-only numbers go in unquoted, and an empty optional
    ''' field becomes the literal NULL. On False, the pairs added before the failing field are
    ''' still in datEdit, and the ByRef outputs checked so far are already set.
    ''' </summary>
    Private Function updatePersonInfoGetInput_All(ByRef w個人番号 As Long, ByRef w名簿区分 As String, ByRef w執行日 As Date, ByRef datEdit As ArrayList) As Boolean
        ' wValue is reused for every field: it is loaded from column 2 of a grid row, checked, and
        ' sometimes overwritten with the normalized date text before being written back to the
        ' cell.
        Dim wValue As String
        Dim wCalendar As Date = Nothing           '日付型再利用
        ' infoindex and changeindex stay 0, so both normalization loops always start at the first
        ' row and cover every row of their grid.
        Dim infoindex As Integer = 0
        Dim changeindex As Integer = 0

        ' Normalization runs before any check and writes straight into the grid. Trimmed or
        ' emptied values stay in the cells even when a later check returns False.
        For i As Integer = infoindex To PersonInfoDGV.Rows.Count - 1

            ' Comparing a String to Nothing with = treats Nothing as an empty string, so this
            ' is true for both Nothing and "". After this loop every cell in column 2 holds a
            ' String, which the Length and Trim calls below rely on.
            If CType(PersonInfoDGV(2, i).Value, String) = Nothing Then
                PersonInfoDGV(2, i).Value = String.Empty
            End If

            ' Rows 1, 6, 9, 10, 11, 32 and 34 keep their value as entered, and every other row
            ' is trimmed. For trimmed rows, a cell of blanks counts as empty and blanks do not
            ' count toward the length limits. Not applies to each comparison separately, since
            ' = binds tighter than Not.
            If Not i = 1 And Not i = 9 And Not i = 10 And Not i = 11 And Not i = 6 And Not i = 32 And Not i = 34 Then
                PersonInfoDGV(2, i).Value = CType(PersonInfoDGV(2, i).Value, String).Trim
            End If

        Next

        ' Unlike the first grid, every row of this grid is trimmed.
        For i As Integer = changeindex To ChangePersonDGV.Rows.Count - 1
            ' Same empty-string normalization as the first grid. It guarantees the String calls on
            ' ChangePersonDGV rows 0 to 4 further down never see Nothing.
            If CType(ChangePersonDGV(2, i).Value, String) = Nothing Then
                ChangePersonDGV(2, i).Value = String.Empty
            End If


            'トリムが必要なもの

            ChangePersonDGV(2, i).Value = CType(ChangePersonDGV(2, i).Value, String).Trim

        Next
        '必須入力項目チェック
        'トランザクション（XX）
        '入力項目チェック「個人情報」

        'トランザクション（0：変更前）
        '宛名番号のチェック（12桁以内であること）
        PersonNoTextbox.Text = CType(PersonInfoDGV(2, 0).Value, String)
        ' PersonNoTextbox was already filled from the cell above, so it shows the typed value even
        ' when one of the checks below rejects it.
        wValue = CType(PersonInfoDGV(2, 0).Value, String)
        ' Row 0 was trimmed, so a cell of only blanks has length 0 here and gets the "enter"
        ' message rather than the "enter correctly" one.
        If wValue.Length < 1 Then
            ShowInformationBox(Me, "宛名番号を入力してください。")
            PersonInfoDGV(2, 0).Style.BackColor = Color.Red
            PersonInfoDGV(2, 0).Selected = True
            PersonInfoDGV.Select()
            Return False
        ElseIf wValue.Length > 12 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ' The pattern matches any character outside ASCII 0-9, so "12a4" and full-width digits
            ' are rejected the same way as a value of 13 digits.
            ShowInformationBox(Me, "宛名番号を正しく入力してください。")
            PersonInfoDGV(2, 0).Style.BackColor = Color.Red
            PersonInfoDGV(2, 0).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            ' The digit string goes into datEdit as typed, leading zeros included. For example,
            ' "000123" is stored as the literal 000123, while w個人番号 becomes 123.
            datEdit.Add(New String() {"個人番号", wValue})
            ' Cannot throw here, because the value is non-empty, digits only and at most 12
            ' long.
            w個人番号 = Long.Parse(wValue)
        End If

        '名簿区分のチェック（必須）
        wValue = CType(PersonInfoDGV(2, 1).Value, String)
        ' Row 1 is not trimmed, so a cell holding only blanks passes this emptiness test and
        ' reaches the combo box lookup.
        If wValue.Length < 1 Then
            ShowInformationBox(Me, "名簿区分を選択してください。")
            PersonInfoDGV(2, 1).Style.BackColor = Color.Red
            PersonInfoDGV(2, 1).Selected = True
            PersonInfoDGV.Select()
            ' Clearing the combo box keeps it from showing a division left over from an earlier
            ' record while the empty cell is flagged.
            NameListDivideCombobox.SelectedIndex = -1
            Return False
        Else
            ' Each item is cast to CodeItemString before its Code is read, so every item in
            ' NameListDivideCombobox has to be of that type or the cast throws.
            For intIndex As Integer = 0 To NameListDivideCombobox.Items.Count - 1
                ' String.Equals compares ordinally, so this match is case-sensitive even under
                ' Option Compare Text. If no item matches, SelectedIndex keeps whatever it was
                ' before.
                If wValue.Equals(CType(NameListDivideCombobox.Items(intIndex), CodeItemString).Code) Then
                    NameListDivideCombobox.SelectedIndex = intIndex
                    Exit For
                End If
            Next

            ' The combo box match above does not gate this. An untrimmed value that matches no
            ' item is still passed through GetSqlStringValue and stored.
            datEdit.Add(New String() {"名簿区分", GetSqlStringValue(wValue)})
            ' The ByRef output is the raw cell text, not the SQL literal added to datEdit.
            w名簿区分 = wValue

        End If
        '執行日のチェック（必須）
        wCalendar = Nothing
        ' wCalendar is reset to Nothing just above each date. An empty cell leaves wCalendar
        ' untouched, so without the reset the date parsed for an earlier field would be reused
        ' for this one.
        wValue = CType(PersonInfoDGV(2, 2).Value, String)
        ' Parsing is attempted only for a non-empty cell. An empty cell skips straight to the
        ' required-value test below with wCalendar still at Nothing.
        If wValue.Length > 0 Then
            'エラーだった場合
            If Not AppGlobal.Format.TryParseDate(wValue, wCalendar) Then
                ' This path means the text was present but not accepted by TryParseDate. An empty
                ' cell instead gets the "enter" message from the next block.
                ShowInformationBox(Me, "執行日に日付として使用できない値が入力されています。")
                PersonInfoDGV(2, 2).Style.BackColor = Color.Red
                PersonInfoDGV(2, 2).Selected = True
                PersonInfoDGV.Select()
                Return False
            End If
        End If

        ' Nothing for a Date is Date.MinValue, so this test catches an empty cell. A value
        ' that parses to Date.MinValue would also be treated as missing.
        If wCalendar = Nothing Then
            ' Reached for an empty cell, because 執行日 is required and has no NULL fallback, unlike
            ' the later optional dates.
            ShowInformationBox(Me, "執行日を入力してください。")
            PersonInfoDGV(2, 2).Style.BackColor = Color.Red
            PersonInfoDGV(2, 2).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            ' The cell is rewritten in the ToJP form. After a successful check the grid shows
            ' the normalized date rather than what was typed.
            wValue = AppGlobal.Format.ToJP(wCalendar)
            PersonInfoDGV(2, 2).Value = wValue

            ' 執行日 and 修正日 go through GetSqlDayValue. The other dates are written as eight
            ' digits with ToString("yyyyMMdd"): the year, then the zero-padded month and day.
            datEdit.Add(New String() {"執行日", GetSqlDayValue(wCalendar)})
            ' The ByRef output gets the parsed Date, so the caller sees the value independent of
            ' its ToJP display form.
            w執行日 = wCalendar
        End If

        '投票区コードのチェック
        wValue = CType(PersonInfoDGV(2, 9).Value, String)
        ' Row 9 is not trimmed, so a cell of blanks counts as entered and takes the Else branch,
        ' reaching TxtPollsCode and datEdit unchanged.
        If wValue.Length < 1 Then
            ' An empty cell is an error only while the cell is editable. A read-only empty
            ' cell is saved as NULL.
            If Not PersonInfoDGV(2, 9).ReadOnly Then
                ShowInformationBox(Me, "投票区コードを選択してください。")
                PersonInfoDGV(2, 9).Style.BackColor = Color.Red
                PersonInfoDGV(2, 9).Selected = True
                PersonInfoDGV.Select()
                ' Clearing the textbox on failure keeps it from showing a code left over from
                ' before the empty cell was flagged.
                TxtPollsCode.Text = String.Empty
                Return False
            Else
                ' Whether the empty cell is allowed depends only on the cell's ReadOnly flag,
                ' which this method reads but never sets.
                datEdit.Add(New String() {"投票区コード", "NULL"})
            End If
        Else


            '3桁以下の空白を0で埋める
            TxtPollsCode.Text = wValue
            ' Only the textbox copy is padded; datEdit below gets the value as entered. With a
            ' width of 3, "7" shows as "007". A value that is already that long or longer is
            ' left as is.
            TxtPollsCode.Text = TxtPollsCode.Text.PadLeft(AppGlobal.System.PlacePollsCode, "0")

            ' No length or digit check applies to this field, so any non-empty text is accepted
            ' here.
            datEdit.Add(New String() {"投票区コード", GetSqlStringValue(wValue)})
        End If

        '簿冊番号のチェック
        '数字6桁以内であること
        '簿冊番号退避を追加
        ListBookTextbox.Text = CType(PersonInfoDGV(2, 12).Value, String)
        ' The textbox is filled from the raw cell before the check, so it changes even when
        ' the check then fails. The same holds for the page and line textboxes below.
        ListBookTextbox.Text = appliBarCodeFormat(ListBookTextbox.Text, 1)
        ' wValue is read from the cell again, not from the textbox, so appliBarCodeFormat above
        ' has no effect on what is validated and stored.
        wValue = CType(PersonInfoDGV(2, 12).Value, String)
        If wValue.Length < 1 Then
            ' Required only while AcceptTextBook is set and the cell is editable. Otherwise an
            ' empty cell becomes NULL.
            If Not AppGlobal.System.AcceptTextBook = Nothing AndAlso Not PersonInfoDGV(2, 12).ReadOnly Then
                ' Both conditions must hold for the error: AcceptTextBook not Nothing and the cell
                ' editable. If either fails, the empty value is saved as NULL.
                ShowInformationBox(Me, "簿冊番号を入力してください。")
                PersonInfoDGV(2, 12).Style.BackColor = Color.Red
                PersonInfoDGV(2, 12).Selected = True
                PersonInfoDGV.Select()
                Return False
            Else
                ' An optional 簿冊番号 is written as the bare literal NULL, matching the unquoted
                ' number used when a value is present.
                datEdit.Add(New String() {"簿冊番号", "NULL"})
            End If
        ElseIf wValue.Length > 6 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ' Seven or more characters, or any non-digit, is rejected. For example, "1234567"
            ' fails on length and "12 34" fails on the pattern.
            ShowInformationBox(Me, "簿冊番号を正しく入力してください。")
            PersonInfoDGV(2, 12).Style.BackColor = Color.Red
            PersonInfoDGV(2, 12).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            ' Digits only and at most 6 long, so the value goes in unquoted as a number. 頁番号
            ' and 行番号 below follow the same rule with 5 digits.
            datEdit.Add(New String() {"簿冊番号", wValue})
        End If
        '頁番号のチェック
        '数字5桁以内であること
        '頁番号退避を追加
        ListPageTextbox.Text = CType(PersonInfoDGV(2, 13).Value, String)
        ' As with 簿冊番号, the textbox is refreshed before validation, using format slot 2 of
        ' appliBarCodeFormat.
        ListPageTextbox.Text = appliBarCodeFormat(ListPageTextbox.Text, 2)
        wValue = CType(PersonInfoDGV(2, 13).Value, String)
        If wValue.Length < 1 Then
            ' Same rule as 簿冊番号, but controlled by AcceptTextPage. An empty page number blocks
            ' saving only when that setting is present and the cell is editable.
            If Not AppGlobal.System.AcceptTextPage = Nothing AndAlso Not PersonInfoDGV(2, 13).ReadOnly Then
                ShowInformationBox(Me, "頁番号入力してください。")
                PersonInfoDGV(2, 13).Style.BackColor = Color.Red
                PersonInfoDGV(2, 13).Selected = True
                PersonInfoDGV.Select()
                Return False
            Else
                datEdit.Add(New String() {"頁番号", "NULL"})
            End If
        ElseIf wValue.Length > 5 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ' The limit is 5 digits, so "123456" or "12a" is rejected, while "00012" passes and is
            ' stored with its zeros.
            ShowInformationBox(Me, "頁番号を正しく入力してください。")
            PersonInfoDGV(2, 13).Style.BackColor = Color.Red
            PersonInfoDGV(2, 13).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"頁番号", wValue})
        End If
        '行番号のチェック（必須）
        '数字5桁以内であること
        '行番号退避を追加
        ListLineTextbox.Text = CType(PersonInfoDGV(2, 14).Value, String)
        ' Format slot 3 of appliBarCodeFormat is applied to the line number copy in the textbox.
        ListLineTextbox.Text = appliBarCodeFormat(ListLineTextbox.Text, 3)
        wValue = CType(PersonInfoDGV(2, 14).Value, String)
        If wValue.Length < 1 Then
            ' Unlike 簿冊番号 and 頁番号, the requirement here depends only on the cell being editable,
            ' with no system setting involved.
            If Not PersonInfoDGV(2, 14).ReadOnly Then
                ShowInformationBox(Me, "行番号を入力してください。")
                PersonInfoDGV(2, 14).Style.BackColor = Color.Red
                PersonInfoDGV(2, 14).Selected = True
                PersonInfoDGV.Select()
                Return False
            Else
                datEdit.Add(New String() {"行番号", "NULL"})
            End If
        ElseIf wValue.Length > 5 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ShowInformationBox(Me, "行番号を正しく入力してください。")
            PersonInfoDGV(2, 14).Style.BackColor = Color.Red
            PersonInfoDGV(2, 14).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"行番号", wValue})
        End If
        '性別のチェック（必須）
        wValue = CType(PersonInfoDGV(2, 10).Value, String)
        ' Row 10 is not trimmed, so a cell holding only blanks passes this check and those blanks
        ' are copied to SexCodeTextbox and datEdit.
        If wValue.Length < 1 Then
            ShowInformationBox(Me, "性別を選択してください。")
            PersonInfoDGV(2, 10).Style.BackColor = Color.Red
            PersonInfoDGV(2, 10).Selected = True
            PersonInfoDGV.Select()
            ' The textbox is emptied on failure, so the format call after this block is never
            ' reached with a stale value.
            SexCodeTextbox.Text = String.Empty
            Return False
        Else
            '性別退避を追加
            SexCodeTextbox.Text = wValue
            ' 性別 is added exactly as entered, without GetSqlStringValue.
            datEdit.Add(New String() {"性別", wValue})
        End If
        ' Runs only after the 性別 check has passed, on the value just copied into the textbox.
        SexCodeTextbox.Text = appliBarCodeFormat(SexCodeTextbox.Text, 4)
        'バーコードのチェック
        '数字18桁以内であること
        wValue = CType(PersonInfoDGV(2, 15).Value, String)
        ' The barcode is optional. An empty cell becomes NULL and blocks nothing.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"バーコード", "NULL"})
        ElseIf wValue.Length > 18 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ShowInformationBox(Me, "バーコードを正しく入力してください。")
            PersonInfoDGV(2, 15).Style.BackColor = Color.Red
            PersonInfoDGV(2, 15).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            ' The value is digits only, but unlike 簿冊番号 it goes through GetSqlStringValue rather
            ' than being added unquoted.
            datEdit.Add(New String() {"バーコード", GetSqlStringValue(wValue)})
        End If
        'カナ氏名のチェック（必須）
        '80文字以内であること
        'カナ氏名退避を追加
        NameKanaTextbox.Text = CType(PersonInfoDGV(2, 3).Value, String)
        ' NameKanaTextbox is set before the checks, so it shows whatever was typed even when the
        ' name is rejected.
        wValue = CType(PersonInfoDGV(2, 3).Value, String)
        If wValue.Length < 1 Then
            ShowInformationBox(Me, "カナ氏名を入力してください。")
            PersonInfoDGV(2, 3).Style.BackColor = Color.Red
            PersonInfoDGV(2, 3).Selected = True
            PersonInfoDGV.Select()
            Return False
        ElseIf wValue.Length > 80 Then
            ' Length counts .NET characters, not bytes. Eighty full-width kana pass, and the 81st
            ' character fails.
            ShowInformationBox(Me, "カナ氏名を正しく入力してください。")
            PersonInfoDGV(2, 3).Style.BackColor = Color.Red
            PersonInfoDGV(2, 3).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"カナ氏名", GetSqlStringValue(wValue)})
        End If
        '漢字氏名のチェック（必須）
        '80文字以内であること
        wValue = CType(PersonInfoDGV(2, 4).Value, String)
        ' 漢字氏名 has the same 1 to 80 character rule as カナ氏名, but on SQL Server its literal gets the
        ' N prefix below.
        If wValue.Length < 1 Then
            ShowInformationBox(Me, "漢字氏名を入力してください。")
            PersonInfoDGV(2, 4).Style.BackColor = Color.Red
            PersonInfoDGV(2, 4).Selected = True
            PersonInfoDGV.Select()
            Return False
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "漢字氏名を正しく入力してください。")
            PersonInfoDGV(2, 4).Style.BackColor = Color.Red
            PersonInfoDGV(2, 4).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            ' On SQL Server the N prefix makes the literal a Unicode string, so kanji are
            ' kept. Other database kinds get the plain quoted literal.
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                datEdit.Add(New String() {"漢字氏名", "N" & GetSqlStringValue(wValue)})
            Else
                datEdit.Add(New String() {"漢字氏名", GetSqlStringValue(wValue)})
            End If
        End If
        '生年月日のチェック（必須）
        wCalendar = Nothing
        ' wCalendar was reset just above, so an empty birth date cannot inherit the 執行日 parsed
        ' earlier.
        wValue = CType(PersonInfoDGV(2, 5).Value, String)
        ' Cleared first, so that a failed check leaves no earlier birth date in the textbox.
        BirthdayTextBox.Text = String.Empty

        'value値が入っていて対象の日にちではない場合
        If wValue.Length > 0 Then
            ' A birth date that fails to parse stops the method before BirthdayTextBox is
            ' refilled, leaving it empty from the reset above.
            If Not AppGlobal.Format.TryParseDate(wValue, wCalendar) Then
                'wCalendarに代入できなかった場合（存在しない日付や文字列でない場合）
                ShowInformationBox(Me, "生年月日に日付として使用できない値が入力されています。")
                PersonInfoDGV(2, 5).Style.BackColor = Color.Red
                PersonInfoDGV(2, 5).Selected = True
                PersonInfoDGV.Select()
                Return False
            End If
        End If

        'wCalendarが初期化状態（入力が無い場合）
        If wCalendar = Nothing Then
            ' 生年月日 is required, so an empty cell is an error here rather than NULL.
            ShowInformationBox(Me, "生年月日を入力してください。")
            PersonInfoDGV(2, 5).Style.BackColor = Color.Red
            PersonInfoDGV(2, 5).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            ' The cell and BirthdayTextBox both receive the ToJP form, while datEdit receives the
            ' eight-digit form.
            wValue = AppGlobal.Format.ToJP(wCalendar)
            PersonInfoDGV(2, 5).Value = wValue
            BirthdayTextBox.Text = wValue
            ' For example, 7 March 1985 is stored as the unquoted literal 19850307.
            datEdit.Add(New String() {"生年月日", wCalendar.ToString("yyyyMMdd")})
        End If
        '（現住所）住所１のチェック（必須）
        '80文字以内であること
        wValue = CType(PersonInfoDGV(2, 18).Value, String)
        ' Row 18 is trimmed, so blanks alone count as missing, and this first line of the current
        ' address is required.
        If wValue.Length < 1 Then
            ShowInformationBox(Me, "（現住所）住所１を入力してください。")
            PersonInfoDGV(2, 18).Style.BackColor = Color.Red
            PersonInfoDGV(2, 18).Selected = True
            PersonInfoDGV.Select()
            Return False
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "（現住所）住所１を正しく入力してください。")
            PersonInfoDGV(2, 18).Style.BackColor = Color.Red
            PersonInfoDGV(2, 18).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                ' Address text takes the N prefix on SQL Server, just as 漢字氏名 does.
                datEdit.Add(New String() {"現住所１", "N" & GetSqlStringValue(wValue)})
            Else
                datEdit.Add(New String() {"現住所１", GetSqlStringValue(wValue)})
            End If
        End If
        '（現住所）住所２のチェック
        '80文字以内であること
        wValue = CType(PersonInfoDGV(2, 19).Value, String)
        ' The second address line is optional, and an empty cell becomes NULL.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"現住所２", "NULL"})
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "（現住所）住所２を正しく入力してください。")
            PersonInfoDGV(2, 19).Style.BackColor = Color.Red
            PersonInfoDGV(2, 19).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                datEdit.Add(New String() {"現住所２", "N" & GetSqlStringValue(wValue)})
            Else
                datEdit.Add(New String() {"現住所２", GetSqlStringValue(wValue)})
            End If
        End If
        '登録日のチェック
        wCalendar = Nothing
        ' 登録日 follows the 執行日 pattern, except that an empty cell is accepted.
        wValue = CType(PersonInfoDGV(2, 8).Value, String)
        If wValue.Length > 0 Then
            'エラーだった場合
            If Not AppGlobal.Format.TryParseDate(wValue, wCalendar) Then
                ShowInformationBox(Me, "登録日に日付として使用できない値が入力されています。")
                PersonInfoDGV(2, 8).Style.BackColor = Color.Red
                PersonInfoDGV(2, 8).Selected = True
                PersonInfoDGV.Select()
                Return False
            End If
        End If

        ' An empty 登録日 becomes NULL. A date that parses to Date.MinValue also lands here and is
        ' saved as NULL.
        If wCalendar = Nothing Then
            datEdit.Add(New String() {"登録日", "NULL"})
        Else
            wValue = AppGlobal.Format.ToJP(wCalendar)
            ' The normalized date is written back only when a date was parsed, so an empty cell
            ' stays empty.
            PersonInfoDGV(2, 8).Value = wValue

            datEdit.Add(New String() {"登録日", wCalendar.ToString("yyyyMMdd")})
        End If
        '国籍区分のチェック
        wValue = CType(PersonInfoDGV(2, 11).Value, String)
        ' Row 11 is not trimmed. Blanks alone are a value here and are passed through
        ' GetSqlStringValue rather than turned into NULL.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"国籍区分", "NULL"})
        Else
            datEdit.Add(New String() {"国籍区分", GetSqlStringValue(wValue)})
        End If

        ' Row 6 is not trimmed either, so only a truly empty cell gets the default or NULL below.
        wValue = CType(PersonInfoDGV(2, 6).Value, String)
        ' Only a new record gets the default 1 for an empty cell. When an existing record is
        ' edited, an empty cell is saved as NULL.
        If wValue.Length < 1 AndAlso mbInsertMode = True Then
            datEdit.Add(New String() {"選挙人属性", "1"}) '追加の場合デフォルトで１をセット
        ElseIf wValue.Length < 1 Then
            ' Edit mode with an empty cell clears the column to NULL rather than keeping the
            ' stored value.
            datEdit.Add(New String() {"選挙人属性", "NULL"})
        Else
            ' Any non-empty text is accepted, with no length or format check.
            datEdit.Add(New String() {"選挙人属性", GetSqlStringValue(wValue)})
        End If
        '証明書不要処理（無）


        '（現住所）住所コードのチェック
        '30桁以内であること
        wValue = CType(PersonInfoDGV(2, 16).Value, String)
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"住所コード", "NULL"})
        ElseIf wValue.Length > 30 Then
            ' Only the length is limited, to 30 characters. Letters and symbols are allowed,
            ' unlike in the digit-only codes.
            ShowInformationBox(Me, "（現住所）住所コードを正しく入力してください。")
            PersonInfoDGV(2, 16).Style.BackColor = Color.Red
            PersonInfoDGV(2, 16).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"住所コード", GetSqlStringValue(wValue)})
        End If
        '（現住所）郵便番号のチェック
        '数字7桁であること
        wValue = CType(PersonInfoDGV(2, 17).Value, String)
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"郵便番号", "NULL"})
        ElseIf Not wValue.Length = 7 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ' Not applies to the whole comparison, so any length other than exactly 7 fails. For
            ' example, "123456" and "12345678" are both rejected, as is "123-456".
            ShowInformationBox(Me, "（現住所）郵便番号は数字７桁で入力してください。")
            PersonInfoDGV(2, 17).Style.BackColor = Color.Red
            PersonInfoDGV(2, 17).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            ' A valid postal code is stored as a string literal, which keeps leading zeros such as
            ' "0600001".
            datEdit.Add(New String() {"郵便番号", GetSqlStringValue(wValue)})
        End If
        '転入届出日のチェック
        wCalendar = Nothing
        ' 転入届出日 and 転入日 below are optional dates handled exactly like 登録日.
        wValue = CType(PersonInfoDGV(2, 20).Value, String)
        If wValue.Length > 0 Then
            'エラーだった場合
            If Not AppGlobal.Format.TryParseDate(wValue, wCalendar) Then
                ShowInformationBox(Me, "転入届出日に日付として使用できない値が入力されています。")
                PersonInfoDGV(2, 20).Style.BackColor = Color.Red
                PersonInfoDGV(2, 20).Selected = True
                PersonInfoDGV.Select()
                Return False
            End If
        End If

        ' Either the cell was empty or it parsed to Date.MinValue. Both cases store NULL.
        If wCalendar = Nothing Then
            datEdit.Add(New String() {"転入届出日", "NULL"})
        Else
            wValue = AppGlobal.Format.ToJP(wCalendar)
            PersonInfoDGV(2, 20).Value = wValue

            datEdit.Add(New String() {"転入届出日", wCalendar.ToString("yyyyMMdd")})
        End If
        '転入日のチェック
        wCalendar = Nothing
        ' wCalendar was reset again just above, so an empty 転入日 cannot reuse the 転入届出日 just
        ' parsed.
        wValue = CType(PersonInfoDGV(2, 21).Value, String)

        If wValue.Length > 0 Then
            'エラーだった場合
            If Not AppGlobal.Format.TryParseDate(wValue, wCalendar) Then
                ShowInformationBox(Me, "転入日に日付として使用できない値が入力されています。")
                PersonInfoDGV(2, 21).Style.BackColor = Color.Red
                PersonInfoDGV(2, 21).Selected = True
                PersonInfoDGV.Select()
                Return False
            End If
        End If

        If wCalendar = Nothing Then
            datEdit.Add(New String() {"転入日", "NULL"})
        Else
            wValue = AppGlobal.Format.ToJP(wCalendar)
            PersonInfoDGV(2, 21).Value = wValue

            datEdit.Add(New String() {"転入日", wCalendar.ToString("yyyyMMdd")})
        End If
        '（前住所）自治体コードのチェック
        '5桁以内であること
        wValue = CType(PersonInfoDGV(2, 22).Value, String)
        ' The municipality code is limited to 1 to 5 ASCII digits and is stored as a string
        ' literal, not as a number.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"前住所自治体コード", "NULL"})
        ElseIf wValue.Length > 5 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ShowInformationBox(Me, "（前住所）自治体コードを正しく入力してください。")
            PersonInfoDGV(2, 22).Style.BackColor = Color.Red
            PersonInfoDGV(2, 22).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"前住所自治体コード", GetSqlStringValue(wValue)})
        End If
        '（前住所）郵便番号のチェック
        '数字7桁であること
        wValue = CType(PersonInfoDGV(2, 23).Value, String)
        ' Same exactly-7-digits rule as the current-address postal code.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"前住所郵便番号", "NULL"})
        ElseIf Not wValue.Length = 7 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ShowInformationBox(Me, "（前住所）郵便番号は数字７桁で入力してください。")
            PersonInfoDGV(2, 23).Style.BackColor = Color.Red
            PersonInfoDGV(2, 23).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"前住所郵便番号", GetSqlStringValue(wValue)})
        End If
        '（前住所）住所１のチェック
        '80文字以内であること
        wValue = CType(PersonInfoDGV(2, 24).Value, String)
        ' The previous-address lines are both optional, with the 80 character limit and the SQL
        ' Server N prefix.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"前住所１", "NULL"})
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "（前住所）住所１を正しく入力してください。")
            PersonInfoDGV(2, 24).Style.BackColor = Color.Red
            PersonInfoDGV(2, 24).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                datEdit.Add(New String() {"前住所１", "N" & GetSqlStringValue(wValue)})
            Else
                datEdit.Add(New String() {"前住所１", GetSqlStringValue(wValue)})
            End If
        End If
        '（前住所）住所２のチェック
        '80文字以内であること
        wValue = CType(PersonInfoDGV(2, 25).Value, String)
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"前住所２", "NULL"})
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "（前住所）住所２を正しく入力してください。")
            PersonInfoDGV(2, 25).Style.BackColor = Color.Red
            PersonInfoDGV(2, 25).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                datEdit.Add(New String() {"前住所２", "N" & GetSqlStringValue(wValue)})
            Else
                datEdit.Add(New String() {"前住所２", GetSqlStringValue(wValue)})
            End If
        End If
        'トランザクション（1：変更後）
        '再転入回復日のチェック
        '日付型であること
        wCalendar = Nothing
        ' These values come from the second grid, which was fully trimmed, and errors here select
        ' cells in ChangePersonDGV rather than PersonInfoDGV.
        wValue = CType(ChangePersonDGV(2, 0).Value, String)
        If wValue.Length > 0 Then
            'エラーだった場合
            If Not AppGlobal.Format.TryParseDate(wValue, wCalendar) Then
                ShowInformationBox(Me, "再転入回復日に日付として使用できない値が入力されています。")
                ChangePersonDGV(2, 0).Style.BackColor = Color.Red
                ChangePersonDGV(2, 0).Selected = True
                ChangePersonDGV.Select()
                Return False
            End If
        End If

        ' The date reset before this block keeps the last PersonInfoDGV date from being saved as
        ' 再転入回復日.
        If wCalendar = Nothing Then
            datEdit.Add(New String() {"再転入回復日", "NULL"})
        Else
            wValue = AppGlobal.Format.ToJP(wCalendar)
            ' The normalized date is written back into ChangePersonDGV, the grid it came from.
            ChangePersonDGV(2, 0).Value = wValue

            datEdit.Add(New String() {"再転入回復日", wCalendar.ToString("yyyyMMdd")})
        End If

        '（異動先）自治体コードのチェック
        '数字5桁以内であること
        wValue = CType(ChangePersonDGV(2, 1).Value, String)
        ' The destination municipality code uses the same 5 digit rule as 前住所自治体コード.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"異動先自治体コード", "NULL"})
        ElseIf wValue.Length > 5 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ShowInformationBox(Me, "（異動先）自治体コードを正しく入力してください。")
            ChangePersonDGV(2, 1).Style.BackColor = Color.Red
            ChangePersonDGV(2, 1).Selected = True
            ChangePersonDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"異動先自治体コード", GetSqlStringValue(wValue)})
        End If
        '（異動先）郵便番号のチェック
        '数字7桁であること
        wValue = CType(ChangePersonDGV(2, 2).Value, String)
        ' The destination postal code uses the exactly-7-digits rule again, with the error shown
        ' on the second grid.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"異動先郵便番号", "NULL"})
        ElseIf Not wValue.Length = 7 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ShowInformationBox(Me, "（異動先）郵便番号は数字７桁で入力してください。")
            ChangePersonDGV(2, 2).Style.BackColor = Color.Red
            ChangePersonDGV(2, 2).Selected = True
            ChangePersonDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"異動先郵便番号", GetSqlStringValue(wValue)})
        End If
        '（異動先）住所１のチェック
        '80文字以内であること
        wValue = CType(ChangePersonDGV(2, 3).Value, String)
        ' Destination address lines are optional, with the 80 character limit and the N prefix on
        ' SQL Server.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"異動先住所１", "NULL"})
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "（異動先）住所１を正しく入力してください。")
            ChangePersonDGV(2, 3).Style.BackColor = Color.Red
            ChangePersonDGV(2, 3).Selected = True
            ChangePersonDGV.Select()
            Return False
        Else

            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                datEdit.Add(New String() {"異動先住所１", "N" & GetSqlStringValue(wValue)})
            Else
                datEdit.Add(New String() {"異動先住所１", GetSqlStringValue(wValue)})
            End If
        End If
        '（異動先）住所２のチェック
        '80文字以内であること
        wValue = CType(ChangePersonDGV(2, 4).Value, String)
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"異動先住所２", "NULL"})
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "（異動先）住所２を正しく入力してください。")
            ChangePersonDGV(2, 4).Style.BackColor = Color.Red
            ChangePersonDGV(2, 4).Selected = True
            ChangePersonDGV.Select()
            Return False
        Else
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                datEdit.Add(New String() {"異動先住所２", "N" & GetSqlStringValue(wValue)})
            Else
                datEdit.Add(New String() {"異動先住所２", GetSqlStringValue(wValue)})
            End If
        End If

        '通称名カナのチェック
        '80文字以内であること
        wValue = CType(PersonInfoDGV(2, 26).Value, String)
        ' The kana alias gets no N prefix on any database, just as カナ氏名 does not.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"通称名カナ", "NULL"})
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "通称名カナを正しく入力してください。")
            PersonInfoDGV(2, 26).Style.BackColor = Color.Red
            PersonInfoDGV(2, 26).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"通称名カナ", GetSqlStringValue(wValue)})
        End If
        '通称名のチェック
        '80文字以内であること
        wValue = CType(PersonInfoDGV(2, 27).Value, String)
        ' 通称名 is also added without the N prefix, unlike 漢字氏名, even on SQL Server.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"通称名", "NULL"})
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "通称名を正しく入力してください。")
            PersonInfoDGV(2, 27).Style.BackColor = Color.Red
            PersonInfoDGV(2, 27).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"通称名", GetSqlStringValue(wValue)})
        End If
        '在宅代理補助者氏名のチェック
        '80文字以内であること
        wValue = CType(PersonInfoDGV(2, 7).Value, String)
        ' This optional name field uses the same 80 character rule and N prefix handling as the
        ' address lines.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"在宅代理補助者氏名", "NULL"})
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "在宅代理補助者氏名を正しく入力してください。")
            PersonInfoDGV(2, 7).Style.BackColor = Color.Red
            PersonInfoDGV(2, 7).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                datEdit.Add(New String() {"在宅代理補助者氏名", "N" & GetSqlStringValue(wValue)})
            Else
                datEdit.Add(New String() {"在宅代理補助者氏名", GetSqlStringValue(wValue)})
            End If
        End If
        '世帯コードのチェック
        '数字11桁以内であること
        wValue = CType(PersonInfoDGV(2, 28).Value, String)
        ' Up to 11 ASCII digits are allowed, stored as a string literal. For example,
        ' "00000000012" keeps its zeros.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"世帯コード", "NULL"})
        ElseIf wValue.Length > 11 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ShowInformationBox(Me, "世帯コードを正しく入力してください。")
            PersonInfoDGV(2, 28).Style.BackColor = Color.Red
            PersonInfoDGV(2, 28).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"世帯コード", GetSqlStringValue(wValue)})
        End If
        '世帯主名のチェック
        '80文字以内であること
        wValue = CType(PersonInfoDGV(2, 29).Value, String)
        ' The householder name follows the optional 80 character text rule, with the N prefix on
        ' SQL Server.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"世帯主名", "NULL"})
        ElseIf wValue.Length > 80 Then
            ShowInformationBox(Me, "世帯主名を正しく入力してください。")
            PersonInfoDGV(2, 29).Style.BackColor = Color.Red
            PersonInfoDGV(2, 29).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                datEdit.Add(New String() {"世帯主名", "N" & GetSqlStringValue(wValue)})
            Else
                datEdit.Add(New String() {"世帯主名", GetSqlStringValue(wValue)})
            End If
        End If
        '続柄コード
        '続柄コード退避を追加
        If Not mHouseHolderCode.Equals(String.Empty) Then
            '続柄チェックボックスにチェックがあれば値を代入する
            wValue = String.Empty
            ' A 続柄コード pair is added only when mHouseHolderCode is non-empty and the box is
            ' checked. Otherwise datEdit has no entry for that column at all, rather than a NULL
            ' one.
            If ChkHouseHolder.Checked Then
                wValue = mHouseHolderCode
                ' The stored value is mHouseHolderCode itself. Nothing typed in the grid affects
                ' this field.
                datEdit.Add(New String() {"続柄コード", GetSqlStringValue(wValue)})
            End If
        End If

        '在外選挙人証番号
        wValue = CType(PersonInfoDGV(2, 30).Value, String)
        ' This number allows up to 40 ASCII digits. It is stored as a string literal, so its size
        ' is not limited by any numeric type here.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"在外選挙人証番号", "NULL"})
        ElseIf wValue.Length > 40 Or Regex.IsMatch(wValue, "[^0-9]+") Then
            ShowInformationBox(Me, "在外選挙人証番号を正しく入力してください。")
            PersonInfoDGV(2, 30).Style.BackColor = Color.Red
            PersonInfoDGV(2, 30).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"在外選挙人証番号", GetSqlStringValue(wValue)})
        End If

        '在外選挙人証画像パス
        wValue = CType(PersonInfoDGV(2, 31).Value, String)
        ' Only the length is checked, with a 255 character limit. The path's existence or format
        ' is not examined.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"在外選挙人証画像パス", "NULL"})
        ElseIf wValue.Length > 255 Then
            ShowInformationBox(Me, "在外選挙人証画像パスを正しく入力してください。")
            PersonInfoDGV(2, 31).Style.BackColor = Color.Red
            PersonInfoDGV(2, 31).Selected = True
            PersonInfoDGV.Select()
            Return False
        Else
            datEdit.Add(New String() {"在外選挙人証画像パス", GetSqlStringValue(wValue)})
        End If
        '資格区分（登録のみ）
        wValue = CType(PersonInfoDGV(2, 32).Value, String)
        ' Row 32 is not trimmed, so blanks alone count as a value and are added to datEdit as
        ' entered.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"資格区分", "NULL"})
        Else
            ' Added as entered, without GetSqlStringValue.
            datEdit.Add(New String() {"資格区分", wValue})
        End If
        ' 修正日 gets its own reset, and an empty cell is saved as NULL rather than rejected, unlike
        ' 執行日.
        wCalendar = Nothing
        wValue = CType(PersonInfoDGV(2, 33).Value, String)
        If wValue.Length > 0 Then
            'エラーだった場合
            If Not AppGlobal.Format.TryParseDate(wValue, wCalendar) Then
                ShowInformationBox(Me, "修正日に日付として使用できない値が入力されています。")
                PersonInfoDGV(2, 33).Style.BackColor = Color.Red
                PersonInfoDGV(2, 33).Selected = True
                PersonInfoDGV.Select()
                Return False
            End If
        End If

        If wCalendar = Nothing Then
            datEdit.Add(New String() {"修正日", "NULL"})
        Else
            wValue = AppGlobal.Format.ToJP(wCalendar)
            PersonInfoDGV(2, 33).Value = wValue

            ' 修正日 uses GetSqlDayValue like 執行日, not the eight-digit form of the other dates.
            datEdit.Add(New String() {"修正日", GetSqlDayValue(wCalendar)})
        End If
        '修正理由のチェック
        '"新規" or 他
        wValue = CType(PersonInfoDGV(2, 34).Value, String)
        ' Row 34 keeps its blanks, so a reason made only of spaces is stored rather than turned
        ' into NULL.
        If wValue.Length < 1 Then
            datEdit.Add(New String() {"修正理由", "NULL"})
        Else
            datEdit.Add(New String() {"修正理由", GetSqlStringValue(wValue)})
        End If

        ' When mGYobiFlg is True, rows 35 to 39 are neither checked nor added to datEdit.
        If (Not mGYobiFlg) Then

            '特定外字フラグ
            '特定__外字が１の場合、取込み時、外字差し替え中フラグを立てる
            '外字フラグの項目を追加
            wValue = CType(PersonInfoDGV(2, 35).Value, String)



            ' The flag is limited to 3 characters, with no digit check, so any short text passes.
            If wValue.Length < 1 Then
                datEdit.Add(New String() {"特定外字フラグ", "NULL"})
            ElseIf wValue.Length > 3 Then
                ShowInformationBox(Me, "特定外字フラグを正しく入力してください。")
                PersonInfoDGV(2, 35).Style.BackColor = Color.Red
                PersonInfoDGV(2, 35).Selected = True
                PersonInfoDGV.Select()
                Return False
            Else
                datEdit.Add(New String() {"特定外字フラグ", GetSqlStringValue(wValue)})
            End If
            '予備１のチェック
            '120文字以内であること
            wValue = CType(PersonInfoDGV(2, 36).Value, String)
            ' 予備１ to 予備４ each allow 0 to 120 characters, with empty stored as NULL and no N prefix
            ' on any database.
            If wValue.Length < 1 Then
                datEdit.Add(New String() {"予備１", "NULL"})
            ElseIf wValue.Length > 120 Then
                ShowInformationBox(Me, "予備１を正しく入力してください。")
                PersonInfoDGV(2, 36).Style.BackColor = Color.Red
                PersonInfoDGV(2, 36).Selected = True
                PersonInfoDGV.Select()
                Return False
            Else
                datEdit.Add(New String() {"予備１", GetSqlStringValue(wValue)})
            End If
            '予備２のチェック
            '120文字以内であること
            wValue = CType(PersonInfoDGV(2, 37).Value, String)
            If wValue.Length < 1 Then
                datEdit.Add(New String() {"予備２", "NULL"})
            ElseIf wValue.Length > 120 Then
                ShowInformationBox(Me, "予備２を正しく入力してください。")
                PersonInfoDGV(2, 37).Style.BackColor = Color.Red
                PersonInfoDGV(2, 37).Selected = True
                PersonInfoDGV.Select()
                Return False
            Else
                datEdit.Add(New String() {"予備２", GetSqlStringValue(wValue)})
            End If
            '予備３のチェック
            '120文字以内であること
            wValue = CType(PersonInfoDGV(2, 38).Value, String)
            If wValue.Length < 1 Then
                datEdit.Add(New String() {"予備３", "NULL"})
            ElseIf wValue.Length > 120 Then
                ShowInformationBox(Me, "予備３を正しく入力してください。")
                PersonInfoDGV(2, 38).Style.BackColor = Color.Red
                PersonInfoDGV(2, 38).Selected = True
                PersonInfoDGV.Select()
                Return False
            Else
                datEdit.Add(New String() {"予備３", GetSqlStringValue(wValue)})
            End If
            '予備４のチェック
            '120文字以内であること
            wValue = CType(PersonInfoDGV(2, 39).Value, String)
            If wValue.Length < 1 Then
                datEdit.Add(New String() {"予備４", "NULL"})
            ElseIf wValue.Length > 120 Then
                ShowInformationBox(Me, "予備４を正しく入力してください。")
                PersonInfoDGV(2, 39).Style.BackColor = Color.Red
                PersonInfoDGV(2, 39).Selected = True
                PersonInfoDGV.Select()
                Return False
            Else
                datEdit.Add(New String() {"予備４", GetSqlStringValue(wValue)})
            End If
        End If

        ' Reached only when every field has passed, so datEdit is complete for the update.
        Return True

    End Function

#End Region

#End Region

End Class
