' Fills the personal-information editing form from one voter DataRow. Each field is read from a
' named column, written to a text box or combo where the form has one, and copied into
' PersonInfoDGV or ChangePersonDGV. In those grids each row holds one field: column 1 holds the
' text shown to the user and column 2 the stored code or value. Coded fields are resolved by a
' linear scan over the Code and Text columns of in-memory master tables, and integer dates are
' checked as calendar dates. A code or date that fails its check leaves column 2 unwritten, paints
' that cell red and shows an information box, so one bad record can raise several boxes in a row.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Public Class 情報修正_個人情報修正
    Inherits Mirenia.情報修正_Basis

    '個人情報を表示する
    Private Function showPersone(ByRef datVoter As DataRow) As Boolean
        ' The result defaults to True and becomes False only in the Catch block, so a record with
        ' unresolved codes or invalid dates still counts as shown.
        showPersone = True

        Dim lngCd As Long
        Dim rtnCd As Boolean

        Dim strName As String
        Dim strAddr1 As String
        Dim strAddr2 As String
        Dim strCodeTmp As String

        Dim datInsert As Date

        Dim i As Integer

        ' Held False while the controls below are set in code, and set back to True after the Try
        ' block on both the success and the error path. Any handler that tests mbEnableEvent
        ' therefore sees False for every change made here.
        mbEnableEvent = False

        Try

            '個人番号
            lngCd = GetLong(datVoter.Item("個人番号"))
            ' Left-pads the number with zeros to AppGlobal.System.PlacePersonNumber characters.
            ' For example, 123 with a width of 8 becomes "00000123". A value already that long or
            ' longer is left unchanged.
            PersonNoTextbox.Text = lngCd.ToString().PadLeft(AppGlobal.System.PlacePersonNumber, "0"c)
            ' Both grid columns receive the padded text, not the raw Long.
            PersonInfoDGV.Item(1, 0).Value = PersonNoTextbox.Text
            PersonInfoDGV.Item(2, 0).Value = PersonNoTextbox.Text

            '名簿区分
            strCodeTmp = GetString(datVoter.Item("名簿区分")).Trim()
            For i = 0 To NameListDivideCombobox.Items.Count - 1
                ' The code is trimmed before comparison, and String.Equals is an exact,
                ' case-sensitive match that Option Compare Text does not affect. If no item
                ' matches, SelectedIndex is not changed, so the grid below copies whatever the
                ' combo already showed.
                If CType(NameListDivideCombobox.Items(i), CodeItemString).Code.Equals(strCodeTmp) Then
                    NameListDivideCombobox.SelectedIndex = i
                    Exit For
                End If
            Next i
            ' Column 1 gets the combo's display text, while column 2 keeps the raw code from the
            ' row.
            PersonInfoDGV.Item(1, 1).Value = NameListDivideCombobox.Text
            PersonInfoDGV.Item(2, 1).Value = strCodeTmp

            '執行日
            strCodeTmp = AppGlobal.Format.ToJP(GetDate(datVoter.Item("執行日")))
            For i = 0 To ExecuteDayCombo.Items.Count - 1
                ' Items are compared with the date rendered by AppGlobal.Format.ToJP, so a match
                ' needs the combo items to hold strings in exactly that format.
                If ExecuteDayCombo.Items.Item(i).Equals(strCodeTmp) Then
                    ExecuteDayCombo.SelectedIndex = i
                    Exit For
                End If
            Next i
            PersonInfoDGV.Item(1, 2).Value = ExecuteDayCombo.Text
            ' Unlike the other coded fields, both columns get the combo text, because the date has
            ' no separate code to store.
            PersonInfoDGV.Item(2, 2).Value = ExecuteDayCombo.Text

            ' rtnCd is the "found in master" flag for each lookup, so it is reset before every
            ' scan; otherwise an earlier match would carry over.
            rtnCd = False
            '投票区コード
            strCodeTmp = GetString(datVoter.Item("投票区コード"))
            strName = String.Empty
            For i = 0 To mVoteMaster.Rows.Count - 1
                ' This = comparison runs under Option Compare Text, so it is a text comparison,
                ' unlike the .Equals checks used for the combos.
                If GetString(mVoteMaster.Rows(i).Item("Code")) = strCodeTmp Then
                    strName = GetString(mVoteMaster.Rows(i).Item("Text"))
                    rtnCd = True
                    Exit For
                End If
            Next
            ' The text box shows the code padded to AppGlobal.System.PlacePollsCode digits, while
            ' grid column 2 keeps the unpadded code.
            TxtPollsCode.Text = strCodeTmp
            TxtPollsCode.Text = TxtPollsCode.Text.PadLeft(AppGlobal.System.PlacePollsCode, "0"c)
            ' strName stays empty when no master row matches, so column 1 shows a blank rather
            ' than a stale name.
            PersonInfoDGV.Item(1, 9).Value = strName
            If rtnCd Then
                PersonInfoDGV.Item(2, 9).Value = strCodeTmp
            Else
                '一致する項目なし
                Call ShowInformationBox(Me, "選挙人情報の中に、登録されていない投票区の設定があります。↓登録されていない投票区を空欄で表示します。")
                ' On a miss, column 2 is not written and only turns red, which marks the field for
                ' the user. Only this branch shows the information box.
                PersonInfoDGV.Item(2, 9).Style.BackColor = Color.Red
            End If

            '簿冊番号
            ListBookTextbox.Text = GetString(datVoter.Item("簿冊番号"), CStr(String.Empty))
            ' The grid takes the value before appliBarCodeFormat rewrites the text box, so both
            ' columns hold the unformatted book number. The same order is used for the page
            ' number, the line number, the sex code and the execution-date ID, with field indexes
            ' 1 to 5.
            PersonInfoDGV.Item(1, 12).Value = ListBookTextbox.Text
            PersonInfoDGV.Item(2, 12).Value = ListBookTextbox.Text
            ListBookTextbox.Text = appliBarCodeFormat(ListBookTextbox.Text, 1)
            '頁番号
            ListPageTextbox.Text = GetString(datVoter.Item("頁番号"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 13).Value = ListPageTextbox.Text
            PersonInfoDGV.Item(2, 13).Value = ListPageTextbox.Text
            ListPageTextbox.Text = appliBarCodeFormat(ListPageTextbox.Text, 2)
            '行番号
            ListLineTextbox.Text = GetString(datVoter.Item("行番号"))
            PersonInfoDGV.Item(1, 14).Value = ListLineTextbox.Text
            PersonInfoDGV.Item(2, 14).Value = ListLineTextbox.Text
            ListLineTextbox.Text = appliBarCodeFormat(ListLineTextbox.Text, 3)

            rtnCd = False
            '性別
            strCodeTmp = GetString(datVoter.Item("性別"))
            strName = String.Empty
            ' The same lookup pattern as for the polling district is used here, this time against
            ' mSexMaster. The text box is filled whether or not the code is found.
            For i = 0 To mSexMaster.Rows.Count - 1
                If strCodeTmp = GetString(mSexMaster.Rows(i).Item("Code")) Then
                    strName = GetString(mSexMaster.Rows(i).Item("Text"))
                    rtnCd = True
                    Exit For
                End If
            Next
            SexCodeTextbox.Text = strCodeTmp
            PersonInfoDGV.Item(1, 10).Value = strName
            If rtnCd Then
                PersonInfoDGV.Item(2, 10).Value = strCodeTmp
            Else
                '一致する項目なし
                Call ShowInformationBox(Me, "選挙人情報の中に、登録されていない性別の設定があります。↓登録されていない性別を空欄で表示します。")
                PersonInfoDGV.Item(2, 10).Style.BackColor = Color.Red
            End If
            SexCodeTextbox.Text = appliBarCodeFormat(SexCodeTextbox.Text, 4)
            '性別区分色変更
            Select Case strCodeTmp
                Case (1).ToString()
                    PersonPanel.BorderWidth = PERSONAL_BORDER_WIDTH_S
                    PersonPanel.BorderColor = AppGlobal.System.PersonalColorM
                Case (2).ToString()
                    PersonPanel.BorderWidth = PERSONAL_BORDER_WIDTH_S
                    PersonPanel.BorderColor = AppGlobal.System.PersonalColorF
            End Select

            ' Cleared first so that when no master date matches, appliBarCodeFormat receives an
            ' empty string rather than the previous voter's ID.
            ExeDateIDTextbox.Text = String.Empty
            '執行日ID
            For i = 0 To mExeDateIDMaster.Rows.Count - 1
                ' Both sides are cut to .Date, so any time part stored in either value cannot
                ' prevent a match.
                datInsert = GetDate(mExeDateIDMaster.Rows(i).Item("Text")).Date
                If datInsert = GetDate(datVoter.Item("執行日")).Date Then
                    ExeDateIDTextbox.Text = GetString(mExeDateIDMaster.Rows(i).Item("Code"))
                    Exit For
                End If
            Next i
            ExeDateIDTextbox.Text = appliBarCodeFormat(ExeDateIDTextbox.Text, 5)
            'バーコード
            strCodeTmp = GetString(datVoter.Item("バーコード"), CStr(String.Empty))
            ' strAddr2 only carries the barcode here and is overwritten when 現住所２ is read further
            ' down.
            strAddr2 = strCodeTmp
            PersonInfoDGV.Item(1, 15).Value = strAddr2
            PersonInfoDGV.Item(2, 15).Value = strAddr2
            'カナ氏名
            Select Case AppGlobal.System.AcceptKanaText
                Case AcceptKanaTextKind.HIRAGANA
                    NameKanaTextbox.Text = StrConv(GetString(datVoter.Item("カナ氏名")), VbStrConv.Hiragana Or VbStrConv.Narrow)
                Case Else
                    NameKanaTextbox.Text = StrConv(GetString(datVoter.Item("カナ氏名")), VbStrConv.Narrow Or VbStrConv.Katakana)
            End Select
            PersonInfoDGV.Item(1, 3).Value = NameKanaTextbox.Text
            PersonInfoDGV.Item(2, 3).Value = NameKanaTextbox.Text
            '漢字氏名
            strName = String.Empty
            strName = GetString(datVoter.Item("漢字氏名"))
            PersonInfoDGV.Item(1, 4).Value = strName
            PersonInfoDGV.Item(2, 4).Value = strName
            '生年月日
            BirthdayTextBox.Text = GetDateIntJP(datVoter.Item("生年月日"))
            PersonInfoDGV.Item(1, 5).Value = BirthdayTextBox.Text
            If AppGlobal.Format.TryParseDate(VB6.Format(GetInteger(datVoter.Item("生年月日")), "0000/00/00"), datInsert) Then
                PersonInfoDGV.Item(2, 5).Value = BirthdayTextBox.Text
            Else
                '一致する項目なし
                Call ShowInformationBox(Me, "選挙人情報の中に、暦上の日付を設定していない生年月日の設定があります。↓暦上の日付を設定していない生年月日を空欄で表示します。")
                PersonInfoDGV.Item(2, 5).Style.BackColor = Color.Red
            End If

            '現住所１
            strAddr1 = GetString(datVoter.Item("現住所１"))
            PersonInfoDGV.Item(1, 18).Value = strAddr1
            PersonInfoDGV.Item(2, 18).Value = strAddr1
            '現住所２
            strAddr2 = GetString(datVoter.Item("現住所２"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 19).Value = strAddr2
            PersonInfoDGV.Item(2, 19).Value = strAddr2
            '登録日
            strCodeTmp = GetString(datVoter.Item("登録日"), CStr(String.Empty))
            ' An empty date is treated as valid: both columns are blanked and no check or message
            ' follows. The same rule applies to 転入届出日, 転入日 and 再転入回復日.
            If strCodeTmp = String.Empty Then
                PersonInfoDGV.Item(1, 8).Value = strCodeTmp
                PersonInfoDGV.Item(2, 8).Value = strCodeTmp
            Else
                strCodeTmp = GetDateIntJP(datVoter.Item("登録日"))
                PersonInfoDGV.Item(1, 8).Value = strCodeTmp
                If AppGlobal.Format.TryParseDate(VB6.Format(GetInteger(datVoter.Item("登録日")), "0000/00/00"), datInsert) Then
                    PersonInfoDGV.Item(2, 8).Value = strCodeTmp
                Else
                    '一致する項目なし
                    Call ShowInformationBox(Me, "選挙人情報の中に、暦上の日付以外の値を設定している登録日の設定があります。↓暦上の日付以外の値を設定している登録日を空欄で表示します。")
                    PersonInfoDGV.Item(2, 8).Style.BackColor = Color.Red
                End If
            End If
            '国籍区分
            rtnCd = False
            ' The value is trimmed before the lookup, so surrounding spaces do not cause a false
            ' miss. The 選挙人属性, 資格区分 and 修正理由 lookups below do not trim their values.
            strCodeTmp = GetString(datVoter.Item("国籍区分"), CStr(String.Empty)).Trim()
            ' An empty nationality code is accepted as "not set" without consulting
            ' mCountryMaster. Only a non-empty code that matches no master row is flagged.
            If strCodeTmp = String.Empty Then
                PersonInfoDGV.Item(1, 11).Value = strCodeTmp
                PersonInfoDGV.Item(2, 11).Value = strCodeTmp
            Else
                For i = 0 To mCountryMaster.Rows.Count - 1
                    If strCodeTmp = GetString(mCountryMaster.Rows(i).Item("Code")) Then
                        PersonInfoDGV.Item(1, 11).Value = GetString(mCountryMaster.Rows(i).Item("Text"))
                        rtnCd = True
                        Exit For
                    End If
                Next
                If rtnCd Then
                    PersonInfoDGV.Item(2, 11).Value = strCodeTmp
                Else
                    '一致する項目なし
                    Call ShowInformationBox(Me, "選挙人情報の中に、登録されていない国籍区分の設定があります。↓登録されていない国籍区分を空欄で表示します。")
                    PersonInfoDGV.Item(2, 11).Style.BackColor = Color.Red
                End If
            End If
            '選挙人属性
            rtnCd = False
            strCodeTmp = GetString(datVoter.Item("選挙人属性"), CStr(String.Empty))
            ' The same rule applies here: an empty attribute is shown blank in both columns, and
            ' only an unknown non-empty code is flagged red.
            If strCodeTmp = String.Empty Then
                PersonInfoDGV.Item(2, 6).Value = strCodeTmp
                PersonInfoDGV.Item(1, 6).Value = strCodeTmp
            Else
                For i = 0 To mVotorAttrMaster.Rows.Count - 1
                    If strCodeTmp = GetString(mVotorAttrMaster.Rows(i).Item("Code")) Then
                        PersonInfoDGV.Item(1, 6).Value = GetString(mVotorAttrMaster.Rows(i).Item("Text"))
                        rtnCd = True
                        Exit For
                    End If
                Next
                If rtnCd Then
                    PersonInfoDGV.Item(2, 6).Value = strCodeTmp
                Else
                    '一致する項目なし
                    Call ShowInformationBox(Me, "選挙人情報の中に、登録されていない選挙人属性の設定があります。↓登録されていない選挙人属性を空欄で表示します。")
                    PersonInfoDGV.Item(2, 6).Style.BackColor = Color.Red
                End If
            End If
            '住所コード
            strCodeTmp = GetString(datVoter.Item("住所コード"), CStr(String.Empty))
            ' Plain text fields such as this one are copied unchanged into both columns, with no
            ' lookup or check.
            PersonInfoDGV.Item(1, 16).Value = strCodeTmp
            PersonInfoDGV.Item(2, 16).Value = strCodeTmp
            '郵便番号
            strCodeTmp = GetString(datVoter.Item("郵便番号"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 17).Value = strCodeTmp
            PersonInfoDGV.Item(2, 17).Value = strCodeTmp
            '転入届出日
            strCodeTmp = GetString(datVoter.Item("転入届出日"), CStr(String.Empty))
            If strCodeTmp = String.Empty Then
                PersonInfoDGV.Item(1, 20).Value = strCodeTmp
                PersonInfoDGV.Item(2, 20).Value = strCodeTmp
            Else
                strCodeTmp = GetDateIntJP(datVoter.Item("転入届出日"))
                PersonInfoDGV.Item(1, 20).Value = strCodeTmp
                If AppGlobal.Format.TryParseDate(VB6.Format(GetInteger(datVoter.Item("転入届出日")), "0000/00/00"), datInsert) Then
                    PersonInfoDGV.Item(2, 20).Value = strCodeTmp
                Else
                    '一致する項目なし
                    Call ShowInformationBox(Me, "選挙人情報の中に、暦上の日付以外の値を設定している転入届出日の設定があります。↓暦上の日付以外の値を設定している転入届出日を空欄で表示します。")
                    PersonInfoDGV.Item(2, 20).Style.BackColor = Color.Red
                End If
            End If
            '転入日
            strCodeTmp = GetString(datVoter.Item("転入日"), CStr(String.Empty))
            If strCodeTmp = String.Empty Then
                PersonInfoDGV.Item(1, 21).Value = strCodeTmp
                PersonInfoDGV.Item(2, 21).Value = strCodeTmp
            Else
                strCodeTmp = GetDateIntJP(datVoter.Item("転入日"))
                PersonInfoDGV.Item(1, 21).Value = strCodeTmp
                If AppGlobal.Format.TryParseDate(VB6.Format(GetInteger(datVoter.Item("転入日")), "0000/00/00"), datInsert) Then
                    PersonInfoDGV.Item(2, 21).Value = strCodeTmp
                Else
                    '一致する項目なし
                    Call ShowInformationBox(Me, "選挙人情報の中に、暦上の日付以外の値を設定している転入日の設定があります。↓暦上の日付以外の値を設定している転入日を空欄で表示します。")
                    PersonInfoDGV.Item(2, 21).Style.BackColor = Color.Red
                End If
            End If
            '前住所自治体コード
            strCodeTmp = GetString(datVoter.Item("前住所自治体コード"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 22).Value = strCodeTmp
            PersonInfoDGV.Item(2, 22).Value = strCodeTmp
            '前住所郵便番号
            strCodeTmp = GetString(datVoter.Item("前住所郵便番号"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 23).Value = strCodeTmp
            PersonInfoDGV.Item(2, 23).Value = strCodeTmp
            '前住所１
            strCodeTmp = GetString(datVoter.Item("前住所１"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 24).Value = strCodeTmp
            PersonInfoDGV.Item(2, 24).Value = strCodeTmp
            '前住所２
            strCodeTmp = GetString(datVoter.Item("前住所２"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 25).Value = strCodeTmp
            PersonInfoDGV.Item(2, 25).Value = strCodeTmp
            '再転入回復日
            strCodeTmp = GetString(datVoter.Item("再転入回復日"), CStr(String.Empty))
            If strCodeTmp = String.Empty Then
                ' The re-registration and moved-to fields go to ChangePersonDGV, which uses the
                ' same column-1/column-2 layout as PersonInfoDGV.
                ChangePersonDGV.Item(1, 0).Value = strCodeTmp
                ChangePersonDGV.Item(2, 0).Value = strCodeTmp
            Else
                strCodeTmp = GetDateIntJP(datVoter.Item("再転入回復日"))
                ChangePersonDGV.Item(1, 0).Value = strCodeTmp
                If AppGlobal.Format.TryParseDate(VB6.Format(GetInteger(datVoter.Item("再転入回復日")), "0000/00/00"), datInsert) Then
                    ChangePersonDGV.Item(2, 0).Value = strCodeTmp
                Else
                    '一致する項目なし
                    Call ShowInformationBox(Me, "選挙人情報の中に、暦上の日付以外の値を設定している再転入回復日の設定があります。↓暦上の日付以外の値を設定している再転入回復日を空欄で表示します。")
                    ChangePersonDGV.Item(2, 0).Style.BackColor = Color.Red
                End If
            End If
            '異動先自治体コード
            strCodeTmp = GetString(datVoter.Item("異動先自治体コード"), CStr(String.Empty))
            ChangePersonDGV.Item(1, 1).Value = strCodeTmp
            ChangePersonDGV.Item(2, 1).Value = strCodeTmp
            '異動先郵便番号
            strCodeTmp = GetString(datVoter.Item("異動先郵便番号"), CStr(String.Empty))
            ChangePersonDGV.Item(1, 2).Value = strCodeTmp
            ChangePersonDGV.Item(2, 2).Value = strCodeTmp
            '異動先住所１
            strCodeTmp = GetString(datVoter.Item("異動先住所１"), CStr(String.Empty))
            ChangePersonDGV.Item(1, 3).Value = strCodeTmp
            ChangePersonDGV.Item(2, 3).Value = strCodeTmp
            '異動先住所２
            strCodeTmp = GetString(datVoter.Item("異動先住所２"), CStr(String.Empty))
            ChangePersonDGV.Item(1, 4).Value = strCodeTmp
            ChangePersonDGV.Item(2, 4).Value = strCodeTmp
            '通称名カナ
            strCodeTmp = GetString(datVoter.Item("通称名カナ"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 26).Value = strCodeTmp
            PersonInfoDGV.Item(2, 26).Value = strCodeTmp
            '通称名
            strCodeTmp = GetString(datVoter.Item("通称名"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 27).Value = strCodeTmp
            PersonInfoDGV.Item(2, 27).Value = strCodeTmp
            '在宅代理補助者氏名
            strCodeTmp = GetString(datVoter.Item("在宅代理補助者氏名"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 7).Value = strCodeTmp
            PersonInfoDGV.Item(2, 7).Value = strCodeTmp
            '世帯コード
            strCodeTmp = GetString(datVoter.Item("世帯コード"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 28).Value = strCodeTmp
            PersonInfoDGV.Item(2, 28).Value = strCodeTmp
            '世帯主名
            strCodeTmp = GetString(datVoter.Item("世帯主名"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 29).Value = strCodeTmp
            PersonInfoDGV.Item(2, 29).Value = strCodeTmp
            '続柄コード
            If mHouseHolderCode.Equals(String.Empty) = False Then
                ChkHouseHolder.Enabled = True
                strCodeTmp = GetString(datVoter.Item("続柄コード"), CStr(String.Empty))
                ' The checkbox is ticked when the relationship code exactly equals
                ' mHouseHolderCode; String.Equals here is case-sensitive. mHouseHolderFlg_BK
                ' stores the same loaded state.
                If strCodeTmp.Equals(mHouseHolderCode) Then
                    ChkHouseHolder.Checked = True
                    mHouseHolderFlg_BK = True
                Else
                    ChkHouseHolder.Checked = False
                    mHouseHolderFlg_BK = False
                End If
            End If

            '在外選挙人証番号
            strCodeTmp = GetString(datVoter.Item("在外選挙人証番号"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 30).Value = strCodeTmp
            PersonInfoDGV.Item(2, 30).Value = strCodeTmp
            '在外選挙人証 画像パス
            strCodeTmp = GetString(datVoter.Item("在外選挙人証画像パス"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 31).Value = strCodeTmp
            PersonInfoDGV.Item(2, 31).Value = strCodeTmp

            rtnCd = False
            '資格区分
            strCodeTmp = GetString(datVoter.Item("資格区分"), CStr(String.Empty))
            If strCodeTmp = String.Empty Then
                PersonInfoDGV.Item(2, 32).Value = strCodeTmp
                PersonInfoDGV.Item(1, 32).Value = strCodeTmp
            Else
                ' The licence lookup follows the same pattern as the nationality and attribute
                ' lookups: empty means blank, and an unknown code means a message and a red cell.
                For i = 0 To mLicenceMaster.Rows.Count - 1
                    If strCodeTmp = GetString(mLicenceMaster.Rows(i).Item("Code")) Then
                        PersonInfoDGV.Item(1, 32).Value = GetString(mLicenceMaster.Rows(i).Item("Text"))
                        rtnCd = True
                        Exit For
                    End If
                Next
                If rtnCd Then
                    PersonInfoDGV.Item(2, 32).Value = strCodeTmp
                Else
                    '一致する項目なし
                    Call ShowInformationBox(Me, "選挙人情報の中に、登録されていない資格区分の設定があります。↓登録されていない資格区分を空欄で表示します。")
                    PersonInfoDGV.Item(2, 32).Style.BackColor = Color.Red
                End If
            End If
            '修正日
            datInsert = GetDate(datVoter.Item("修正日"))
            ' A Date.MinValue result from GetDate is taken to mean no edit date is recorded.
            ' Column 1 then stays blank and column 2 is pre-filled with the current date in
            ' AppGlobal.Format.ToJP form, so the original and edited columns differ from the
            ' start.
            If datInsert = Date.MinValue Then
                datInsert = Date.Now
                PersonInfoDGV.Item(1, 33).Value = String.Empty
                PersonInfoDGV.Item(2, 33).Value = AppGlobal.Format.ToJP(datInsert)
            Else
                ' With a recorded date, both columns show the same formatted value.
                strCodeTmp = AppGlobal.Format.ToJP(datInsert)
                PersonInfoDGV.Item(1, 33).Value = strCodeTmp
                PersonInfoDGV.Item(2, 33).Value = strCodeTmp
            End If
            '修正理由
            rtnCd = False
            strCodeTmp = GetString(datVoter.Item("修正理由"), CStr(String.Empty))
            If strCodeTmp = String.Empty Then
                PersonInfoDGV.Item(2, 34).Value = strCodeTmp
                PersonInfoDGV.Item(1, 34).Value = strCodeTmp
            Else
                ' Edit reasons are resolved against mEditReasonMaster in the same way, with a red
                ' column-2 cell for an unregistered code.
                For i = 0 To mEditReasonMaster.Rows.Count - 1
                    If strCodeTmp = GetString(mEditReasonMaster.Rows(i).Item("Code")) Then
                        PersonInfoDGV.Item(1, 34).Value = GetString(mEditReasonMaster.Rows(i).Item("Text"))
                        rtnCd = True
                        Exit For
                    End If
                Next
                If rtnCd Then
                    PersonInfoDGV.Item(2, 34).Value = strCodeTmp
                Else
                    '一致する項目なし
                    Call ShowInformationBox(Me, "選挙人情報の中に、登録されていない修正理由の設定があります。↓登録されていない修正理由を空欄で表示します。")
                    PersonInfoDGV.Item(2, 34).Style.BackColor = Color.Red
                End If
            End If

            '特定外字フラグ
            strCodeTmp = GetString(datVoter.Item("特定外字フラグ"), CStr(String.Empty))
            ' The flag and the reserve fields are copied as raw text into rows 35 to 39 with no
            ' interpretation.
            PersonInfoDGV.Item(1, 35).Value = strCodeTmp
            PersonInfoDGV.Item(2, 35).Value = strCodeTmp
            '予備１
            strCodeTmp = GetString(datVoter.Item("予備１"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 36).Value = strCodeTmp
            PersonInfoDGV.Item(2, 36).Value = strCodeTmp
            '予備２
            strCodeTmp = GetString(datVoter.Item("予備２"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 37).Value = strCodeTmp
            PersonInfoDGV.Item(2, 37).Value = strCodeTmp
            '予備３
            strCodeTmp = GetString(datVoter.Item("予備３"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 38).Value = strCodeTmp
            PersonInfoDGV.Item(2, 38).Value = strCodeTmp
            '予備４
            strCodeTmp = GetString(datVoter.Item("予備４"), CStr(String.Empty))
            PersonInfoDGV.Item(1, 39).Value = strCodeTmp
            PersonInfoDGV.Item(2, 39).Value = strCodeTmp

        Catch excp As Exception

            ' Any exception, including a missing column in datVoter or a grid row index out of
            ' range, stops filling at that field. Controls already set keep their new values, the
            ' error box is shown, and the function returns False.
            Me.ShowErrorBox(AppGlobal.User, "検索結果の表示中にエラーが発生しました。", excp)
            showPersone = False

        End Try
        ' Reached on both paths because the Catch block does not rethrow.
        mbEnableEvent = True
    End Function

End Class
