Option Compare Text
Option Explicit On

Partial Public Class 情報修正_投票情報修正
    Inherits 情報修正_Basis

    ''' <summary>
    ''' Validates rows 11 to 18, reading each label from column 0 and each value from column 2. It
    ''' stops at the first bad field, which is left red and selected, and returns False with datEdit
    ''' holding only the pairs added before that field. On success it appends eight column/value
    ''' pairs in row order. A field is required only when 受付区分 is 11 to 16, 51 or 52 and 投票状態 is
    ''' "1".
    ''' </summary>
    Private Function updateVoteInfoGetInput_3(ByRef str受付区分 As String, _
                                              ByRef str投票状態 As String, _
                                              ByRef datEdit As ArrayList) As Boolean

        ' bolRet holds only the IsDate result for row 17; the other date rows test TryParseDate's
        ' return value directly.
        Dim bolRet As Boolean

        ' strTmp holds the trimmed cell text of the current row and strCode holds the master key
        ' looked up from it. Each is reassigned before any row that uses it, so a value from one
        ' row never reaches the next.
        Dim strTmp, strCode As String

        Dim dtDay As DateTime
        ' strFocus holds the label text of the row being checked and is passed to each message, so
        ' the user sees which field failed. It is read again from column 0 at the start of each
        ' row.
        Dim strFocus As String = String.Empty
        strTmp = String.Empty

        ' Labels come from column 0 and values from column 2 of the same row index, so the order
        ' of the grid's rows decides which database column each value is stored in.
        strFocus = Me.DgvElectionList.Item(0, 11).Value.ToString

        strTmp = CStr(Me.DgvElectionList.Item(2, 11).Value).Trim
        ' Full-width characters are narrowed before parsing, so a date typed in full-width digits
        ' parses the same as half-width input.
        strTmp = StrConv(strTmp, VbStrConv.Narrow)

        ' Resetting dtDay to Date.MinValue is what lets an empty row 11 be stored as NULL below,
        ' because the NULL test compares dtDay with Nothing rather than checking the text.
        dtDay = Date.MinValue
        If strTmp.Length > 0 Then
            ' TryParseDate fills dtDay through its second argument when it succeeds. On failure
            ' the field is flagged and the function stops before this call adds any pair.
            If Not AppGlobal.Format.TryParseDate(strTmp, dtDay) Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, strFocus)
                Me.DgvElectionList.Item(2, 11).Style.BackColor = Color.Red
                ' Selecting the cell and then the grid leaves the offending cell current for the
                ' user to correct.
                Me.DgvElectionList.Item(2, 11).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        Else
            ' String.Equals is an ordinal comparison and is not affected by Option Compare Text.
            If (str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                str受付区分.Equals("51") Or str受付区分.Equals("52")) _
                AndAlso str投票状態.Equals("1") Then
                ' An empty row 11 is an error only under the combined rule; with any other 受付区分,
                ' or with a 投票状態 other than "1", the blank is accepted and stored as NULL. For
                ' example, 受付区分 "11" with 投票状態 "2" lets the date be left empty.
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 11).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 11).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If
        ' Date.MinValue equals Nothing for DateTime, so an empty field that was never parsed is
        ' written as NULL.
        If dtDay = Nothing Then
            ' The text NULL is added as the value, so every field reached still contributes
            ' exactly one pair.
            datEdit.Add(New String() {"不在請求日", "NULL"})
        Else
            ' The parsed date is formatted by GetSqlDayValue, while the NULL branch adds the plain
            ' text NULL without any formatting helper.
            datEdit.Add(New String() {"不在請求日", GetSqlDayValue(dtDay)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 12).Value.ToString

        strCode = String.Empty
        strTmp = String.Empty

        strTmp = CStr(Me.DgvElectionList.Item(2, 12).Value).Trim
        ' The displayed text is mapped to its master key, and an empty key is treated as no
        ' selection. The text is not narrowed first, so it must match the master data as entered.
        strCode = getStrComboID("請求区分マスタ", "c_key", "c_data", "c_key", strTmp)

        ' Any case where getStrComboID returns an empty key, blank text included, is handled here
        ' exactly like an empty field.
        If strCode.Length < 1 Then
            If (str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                str受付区分.Equals("51") Or str受付区分.Equals("52")) _
                AndAlso str投票状態.Equals("1") Then

                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 12).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 12).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If

        ' The emptiness test is repeated because the block above returns only when the field is
        ' required. An empty key that is not required reaches this line and is stored as NULL.
        If strCode.Length < 1 Then
            datEdit.Add(New String() {"不在請求方法", "NULL"})
        Else
            ' A non-empty key goes through GetSqlStringValue before it is stored, so datEdit holds
            ' the formatted value rather than the raw key.
            datEdit.Add(New String() {"不在請求方法", GetSqlStringValue(strCode)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 13).Value.ToString

        strTmp = String.Empty
        strCode = String.Empty

        strTmp = CStr(Me.DgvElectionList.Item(2, 13).Value).Trim
        ' Row 13 follows the same steps as row 12 (lookup, required check, then key or NULL), but
        ' reads a different master table.
        strCode = getStrComboID("不在請求者区分マスタ", "c_key", "c_data", "c_key", strTmp)

        If strCode.Length < 1 Then
            If (str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                str受付区分.Equals("51") Or str受付区分.Equals("52")) _
                AndAlso str投票状態.Equals("1") Then

                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 13).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 13).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If

        If strCode.Length < 1 Then
            datEdit.Add(New String() {"不在請求者区分", "NULL"})
        Else
            datEdit.Add(New String() {"不在請求者区分", GetSqlStringValue(strCode)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 14).Value.ToString

        ' dtDay must be reset here. Without the reset, an empty row 14 would keep the date parsed
        ' for row 11, fail the Nothing test below and be stored as 不在交付日 instead of NULL.
        dtDay = Date.MinValue
        strTmp = CStr(Me.DgvElectionList.Item(2, 14).Value).Trim
        ' The text is narrowed as for row 11, so full-width digits here parse the same as
        ' half-width ones.
        strTmp = StrConv(strTmp, VbStrConv.Narrow)

        If strTmp.Length > 0 Then
            If Not AppGlobal.Format.TryParseDate(strTmp, dtDay) Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, strFocus)
                Me.DgvElectionList.Item(2, 14).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 14).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        Else

            If (str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                str受付区分.Equals("51") Or str受付区分.Equals("52")) _
                AndAlso str投票状態.Equals("1") Then

                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 14).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 14).Selected = True
                Me.DgvElectionList.Select()
                Return False
            End If
        End If
        ' As with row 11, NULL is chosen when dtDay still holds its reset value, not by looking at
        ' the text length.
        If dtDay = Nothing Then
            datEdit.Add(New String() {"不在交付日", "NULL"})
        Else
            datEdit.Add(New String() {"不在交付日", GetSqlDayValue(dtDay)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 15).Value.ToString

        strTmp = String.Empty
        strCode = String.Empty

        strTmp = CStr(Me.DgvElectionList.Item(2, 15).Value).Trim
        ' The 不在交付方法 master is read with the same c_key/c_data column pair used for rows 12 and
        ' 13.
        strCode = getStrComboID("不在交付方法マスタ", "c_key", "c_data", "c_key", strTmp)

        If strCode.Length < 1 Then
            If (str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                str受付区分.Equals("51") Or str受付区分.Equals("52")) _
                AndAlso str投票状態.Equals("1") Then

                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 15).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 15).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If

        If strCode.Length < 1 Then
            datEdit.Add(New String() {"不在交付方法", "NULL"})
        Else
            datEdit.Add(New String() {"不在交付方法", GetSqlStringValue(strCode)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 16).Value.ToString

        strTmp = String.Empty
        strCode = String.Empty
        strTmp = CStr(Me.DgvElectionList.Item(2, 16).Value).Trim
        ' The place lookup reads 受付場所情報 with its own code and name columns instead of the
        ' c_key/c_data layout of the other master tables. The same table serves row 22 in
        ' updateVoteInfoGetInput_4.
        strCode = getStrComboID("受付場所情報", "受付場所コード", "受付場所名", "受付場所コード", strTmp)

        If strCode.Length < 1 Then
            If (str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                str受付区分.Equals("51") Or str受付区分.Equals("52")) _
                AndAlso str投票状態.Equals("1") Then

                ' The place field reports 項目未選択 rather than 項目未入力, since it is chosen from a list.
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未選択, strFocus)
                Me.DgvElectionList.Item(2, 16).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 16).Selected = True
                Me.DgvElectionList.Select()
                Return False
            End If
        End If

        If strCode.Length < 1 Then
            datEdit.Add(New String() {"不在交付場所", "NULL"})
        Else
            datEdit.Add(New String() {"不在交付場所", GetSqlStringValue(strCode)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 17).Value.ToString

        ' dtDay is reset here too, but for row 17 it is assigned only after all checks pass, by
        ' ParseDate further down.
        dtDay = Date.MinValue
        strTmp = CStr(Me.DgvElectionList.Item(2, 17).Value).Trim
        strTmp = StrConv(strTmp, VbStrConv.Narrow)

        If strTmp.Length > 0 Then
            ' Row 17 is checked with the runtime IsDate function rather than
            ' AppGlobal.Format.TryParseDate. The stored value comes from
            ' AppGlobal.Format.ParseDate below, so it depends on ParseDate, not on IsDate.
            bolRet = IsDate(strTmp)
            If bolRet = False Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, strFocus)
                Me.DgvElectionList.Item(2, 17).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 17).Selected = True
                Me.DgvElectionList.Select()
                Return False
            End If
        End If

        ' The empty check is separate from the format check above, because the format check only
        ' runs on non-empty input.
        If strTmp.Length < 1 Then

            If (str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                str受付区分.Equals("51") Or str受付区分.Equals("52")) _
                AndAlso str投票状態.Equals("1") Then

                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 17).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 17).Selected = True
                Me.DgvElectionList.Select()
                Return False
            End If
        End If

        ' Parsing happens only after the required check has passed, so an empty field never
        ' reaches ParseDate.
        If strTmp <> String.Empty Then
            dtDay = AppGlobal.Format.ParseDate(strTmp)
        End If
        ' Unlike rows 11 and 14, NULL here is chosen by the text length, so any value left in
        ' dtDay has no effect on the result.
        If strTmp.Length < 1 Then
            datEdit.Add(New String() {"不在交付処理日時", "NULL"})
        Else
            ' This column is formatted with GetSqlDateTimeValue, while the two date-only columns
            ' use GetSqlDayValue.
            datEdit.Add(New String() {"不在交付処理日時", GetSqlDateTimeValue(dtDay)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 18).Value.ToString
        ' The terminal value is stored as typed after trimming, with no lookup or narrowing.
        strTmp = CStr(Me.DgvElectionList.Item(2, 18).Value).Trim

        If strTmp.Length < 1 Then
            If (str受付区分.Equals("11") Or str受付区分.Equals("12") Or str受付区分.Equals("13") Or _
                str受付区分.Equals("14") Or str受付区分.Equals("15") Or str受付区分.Equals("16") Or _
                str受付区分.Equals("51") Or str受付区分.Equals("52")) _
                AndAlso str投票状態.Equals("1") Then

                ' The terminal row reports 項目未選択, the same message as the place field in row 16.
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未選択, strFocus)
                Me.DgvElectionList.Item(2, 18).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 18).Selected = True
                Me.DgvElectionList.Select()
                Return False
            End If
        End If
        If strTmp.Length < 1 Then
            datEdit.Add(New String() {"不在交付処理端末", "NULL"})
        Else
            ' The trimmed text goes straight to GetSqlStringValue, and no length or character rule
            ' for this column is checked here.
            datEdit.Add(New String() {"不在交付処理端末", GetSqlStringValue(strTmp)})
        End If

        ' Reaching this line means each of rows 11 to 18 has added its pair, in row order.
        Return True

    End Function

    ''' <summary>
    ''' Validates rows 19 to 25 in the same way as updateVoteInfoGetInput_3, but with different
    ''' rules. A field is required when 受付区分 is one of the codes listed below and 投票状態 is "2" or
    ''' "9". Any value is rejected when 受付区分 is "01" or "02". On success it appends seven pairs.
    ''' </summary>
    Private Function updateVoteInfoGetInput_4(ByRef str受付区分 As String, _
                                              ByRef str投票状態 As String, _
                                              ByRef datEdit As ArrayList) As Boolean

        ' bolRet holds only the IsDate result for row 23.
        Dim bolRet As Boolean

        Dim strTmp As String = String.Empty
        Dim strCode As String
        Dim dtDay As DateTime
        ' strFocus holds the current row's label for messages and is read again at the start of
        ' each row that can raise one, as in updateVoteInfoGetInput_3.
        Dim strFocus As String

        strCode = String.Empty

        'データ不備がある場合のカーソルセット
        strFocus = Me.DgvElectionList.Item(0, 19).Value.ToString

        ' The cell is trimmed here and narrowed just below, so row 19's date is checked and parsed
        ' in half-width form.
        strTmp = CStr(Me.DgvElectionList.Item(2, 19).Value).Trim
        dtDay = Date.MinValue
        strTmp = StrConv(strTmp, VbStrConv.Narrow)

        '新規登録、訂正登録、削除時
        Dim 新規訂正削除時 As Boolean
        新規訂正削除時 = str受付区分.Equals("11") Or _
                        str受付区分.Equals("12") Or _
                        str受付区分.Equals("13") Or _
                        str受付区分.Equals("14") Or _
                        str受付区分.Equals("15") Or _
                        str受付区分.Equals("16") Or _
                        str受付区分.Equals("51") Or _
                        str受付区分.Equals("52") Or _
                        str受付区分.Equals("53") Or _
                        str受付区分.Equals("54")

        ' The required rule here differs from updateVoteInfoGetInput_3. 新規訂正削除時 also accepts "53"
        ' and "54", and the status must be "2" or "9" instead of "1". The flag is computed once
        ' and reused for rows 19 to 24. For example, 受付区分 "53" with 投票状態 "9" makes row 19
        ' required.
        If strTmp.Length < 1 Then
            '新規、訂正の場合は必須
            If 新規訂正削除時 AndAlso (str投票状態.Equals("2") Or str投票状態.Equals("9")) Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 19).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 19).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If
        ' 受付区分が「01」「02」の場合は入力不可
        If strTmp.Length > 0 Then
            ' This check runs before the date parse, so a malformed date under 受付区分 "01" or "02"
            ' is reported as not settable rather than as an invalid date.
            If str受付区分.Equals("01") Or str受付区分.Equals("02") Then
                ' The codes "01" and "02" are not among the codes that set 新規訂正削除時, so no 受付区分
                ' makes a field both required when empty and rejected when filled.
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, strFocus)
                Me.DgvElectionList.Item(2, 19).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 19).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If

        If strTmp.Length > 0 Then
            ' A value that passes the not-settable check is parsed next. On success dtDay holds
            ' the date used both for the comparison below and for the stored 不在受理日.
            If Not AppGlobal.Format.TryParseDate(strTmp, dtDay) Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, strFocus)
                Me.DgvElectionList.Item(2, 19).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 19).Selected = True
                Me.DgvElectionList.Select()
                Return False
            End If

            '受理日>=不在投票日のチェック
            If AppGlobal.System.UseAbsenceVotingDay Then
                ' The comparison with row 5 runs only when the UseAbsenceVotingDay setting is on
                ' and 投票状態 is "2". Status "9" and all other statuses skip it.
                If str投票状態.Equals("2") Then
                    ' Row 5 supplies both the label used in messages and the voting date. Its
                    ' value is parsed as it stands, without the trimming and narrowing applied to
                    ' row 19.
                    Dim 不在投票日受付日 As String = Me.DgvElectionList.Item(0, 5).Value.ToString
                    Dim dtstr不在投票日 As String = Me.DgvElectionList.Item(2, 5).Value.ToString
                    Dim dt不在投票日 As DateTime = Date.MinValue
                    Dim bolRet2 As Boolean = AppGlobal.Format.TryParseDate(dtstr不在投票日, dt不在投票日)

                    ' An unreadable voting date in row 5 is reported with row 5's own label and
                    ' also stops the save.
                    If bolRet2 = False Then
                        AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, 不在投票日受付日)
                    End If

                    ' The check fails only when the voting date is strictly later than row 19's
                    ' date, so the two dates may be equal. For example, a voting date one day
                    ' after the receipt date raises 不在投票日受理日より大, naming both rows' labels.
                    If bolRet2 AndAlso dt不在投票日 > dtDay Then
                        AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF不在投票日受理日より大, 不在投票日受付日, strFocus)
                        bolRet2 = False
                    End If

                    ' Both failures, an unreadable date and a date that is too late, mark and
                    ' select the row 5 cell rather than row 19, which sends the user to the voting
                    ' date.
                    If bolRet2 = False Then
                        Me.DgvElectionList.Item(2, 5).Style.BackColor = Color.Red
                        Me.DgvElectionList.Item(2, 5).Selected = True
                        Me.DgvElectionList.Select()
                        Return False
                    End If
                End If
            End If
        End If
        ' dtDay is still Date.MinValue when row 19 is empty, so NULL is written.
        If dtDay = Nothing Then
            datEdit.Add(New String() {"不在受理日", "NULL"})
        Else
            datEdit.Add(New String() {"不在受理日", GetSqlDayValue(dtDay)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 20).Value.ToString

        strTmp = String.Empty
        strCode = String.Empty
        strTmp = CStr(Me.DgvElectionList.Item(2, 20).Value).Trim
        ' Rows 20 to 22 share one sequence: look up the key, report a missing required key, reject
        ' any key under "01" or "02", then store the key or NULL.
        strCode = getStrComboID("不在受理方法マスタ", "c_key", "c_data", "c_key", strTmp)

        If strCode.Length < 1 Then
            If 新規訂正削除時 AndAlso (str投票状態.Equals("2") Or str投票状態.Equals("9")) Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 20).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 20).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If
        ' 受付区分が「01」「02」の場合は入力不可
        If strCode.Length > 0 Then
            ' This test looks at the key rather than the text. Text that resolves to no key is
            ' therefore not rejected under "01" or "02"; it is stored as NULL.
            If str受付区分.Equals("01") Or str受付区分.Equals("02") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, strFocus)
                Me.DgvElectionList.Item(2, 20).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 20).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If
        If strCode.Length < 1 Then
            datEdit.Add(New String() {"不在受理方法", "NULL"})
        Else
            datEdit.Add(New String() {"不在受理方法", GetSqlStringValue(strCode)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 21).Value.ToString

        strTmp = String.Empty
        strCode = String.Empty
        strTmp = CStr(Me.DgvElectionList.Item(2, 21).Value).Trim
        ' The 不在受理結果 master uses the same c_key/c_data layout as the other master tables.
        strCode = getStrComboID("不在受理結果マスタ", "c_key", "c_data", "c_key", strTmp)

        If strCode.Length < 1 Then
            If 新規訂正削除時 AndAlso (str投票状態.Equals("2") Or str投票状態.Equals("9")) Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 21).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 21).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If
        ' 受付区分が「01」「02」の場合は入力不可
        If strCode.Length > 0 Then
            If str受付区分.Equals("01") Or str受付区分.Equals("02") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, strFocus)
                Me.DgvElectionList.Item(2, 21).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 21).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If

        If strCode.Length < 1 Then
            datEdit.Add(New String() {"不在受理結果", "NULL"})
        Else
            datEdit.Add(New String() {"不在受理結果", GetSqlStringValue(strCode)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 22).Value.ToString
        strTmp = String.Empty

        strCode = String.Empty
        strTmp = CStr(Me.DgvElectionList.Item(2, 22).Value).Trim
        ' Row 22 uses the same 受付場所情報 lookup as row 16, but a missing value here reports 項目未入力
        ' rather than 項目未選択.
        strCode = getStrComboID("受付場所情報", "受付場所コード", "受付場所名", "受付場所コード", strTmp)

        If strCode.Length < 1 Then
            If 新規訂正削除時 AndAlso (str投票状態.Equals("2") Or str投票状態.Equals("9")) Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 22).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 22).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If
        ' 受付区分が「01」「02」の場合は入力不可
        If strCode.Length > 0 Then
            If str受付区分.Equals("01") Or str受付区分.Equals("02") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, strFocus)
                Me.DgvElectionList.Item(2, 22).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 22).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If
        If strCode.Length < 1 Then
            datEdit.Add(New String() {"不在受理場所", "NULL"})
        Else
            datEdit.Add(New String() {"不在受理場所", GetSqlStringValue(strCode)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 23).Value.ToString
        strTmp = CStr(Me.DgvElectionList.Item(2, 23).Value).Trim
        ' dtDay is reset, but for row 23 it is set only after all checks pass, by ParseDate, as
        ' for row 17.
        dtDay = Date.MinValue
        strTmp = StrConv(strTmp, VbStrConv.Narrow)
        If strTmp.Length > 0 Then
            ' Here the date check runs before the not-settable check, the reverse of row 19's
            ' order.
            bolRet = IsDate(strTmp)
            If bolRet = False Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF日付入力不正, strFocus)
                Me.DgvElectionList.Item(2, 23).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 23).Selected = True
                Me.DgvElectionList.Select()
                Return False
            End If
        End If
        ' The required check comes after the format check, so a malformed entry is reported as an
        ' invalid date first, even under "01" or "02".
        If strTmp.Length < 1 Then
            If 新規訂正削除時 AndAlso (str投票状態.Equals("2") Or str投票状態.Equals("9")) Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 23).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 23).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If
        ' 受付区分が「01」「02」の場合は入力不可
        If strTmp.Length > 0 Then
            If str受付区分.Equals("01") Or str受付区分.Equals("02") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, strFocus)
                Me.DgvElectionList.Item(2, 23).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 23).Selected = True
                Me.DgvElectionList.Select()
                Return False
            End If
        End If
        ' ParseDate runs only on text that passed IsDate and was not rejected by the two checks
        ' above.
        If strTmp <> String.Empty Then
            dtDay = AppGlobal.Format.ParseDate(strTmp)
        End If
        If strTmp.Length < 1 Then
            datEdit.Add(New String() {"不在受理処理日時", "NULL"})
        Else
            ' The stored value is the ParseDate result formatted by GetSqlDateTimeValue, as for
            ' row 17.
            datEdit.Add(New String() {"不在受理処理日時", GetSqlDateTimeValue(dtDay)})
        End If

        strFocus = Me.DgvElectionList.Item(0, 24).Value.ToString
        strTmp = CStr(Me.DgvElectionList.Item(2, 24).Value).Trim

        ' Row 24 reports 項目未入力 when missing, while row 18, the matching terminal row in
        ' updateVoteInfoGetInput_3, reports 項目未選択.
        If strTmp.Length < 1 Then
            If 新規訂正削除時 AndAlso (str投票状態.Equals("2") Or str投票状態.Equals("9")) Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目未入力, strFocus)
                Me.DgvElectionList.Item(2, 24).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 24).Selected = True
                Me.DgvElectionList.Select()

                Return False
            End If
        End If
        ' 受付区分が「01」「02」の場合は入力不可
        If strTmp.Length > 0 Then
            If str受付区分.Equals("01") Or str受付区分.Equals("02") Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF項目設定不可, strFocus)
                Me.DgvElectionList.Item(2, 24).Style.BackColor = Color.Red
                Me.DgvElectionList.Item(2, 24).Selected = True
                Me.DgvElectionList.Select()
                Return False
            End If
        End If
        If strTmp.Length < 1 Then
            datEdit.Add(New String() {"不在受理処理端末", "NULL"})
        Else
            ' The terminal text is stored after trimming only, with no lookup or narrowing.
            datEdit.Add(New String() {"不在受理処理端末", GetSqlStringValue(strTmp)})
        End If

        ' Row 25 is read without a label lookup because it never raises a message.
        strTmp = CStr(Me.DgvElectionList.Item(2, 25).Value).Trim
        strCode = String.Empty
        ' Only the exact text "あり" gives "1". Anything else, including an empty cell, gives "0",
        ' so this column is never NULL and never raises an error. The comparison uses Option
        ' Compare Text, not a binary match.
        If strTmp = "あり" Then
            strTmp = "1"
        Else
            strTmp = "0"
        End If
        ' The flag is added as "1" or "0" without passing through GetSqlStringValue.
        datEdit.Add(New String() {"不在証明書発行", strTmp.ToString})

        ' Row 25 cannot fail, so once the function reaches row 25 it always returns True.
        Return True

    End Function

End Class
