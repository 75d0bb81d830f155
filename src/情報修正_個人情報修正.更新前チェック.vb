Option Compare Text

Imports System.Globalization

Partial Public Class 情報修正_個人情報修正
    Inherits 情報修正_Basis

    ''' <summary>
    ''' Registered elections; updateCheckComplecate scans this array for an entry whose list code
    ''' and execution day match the edited record.
    ''' </summary>
    Private mElection() As ElectionData

#Region "画面間受渡しメンバー"
    ''' <summary>
    ''' True when a new person is being registered. It selects the insert branch of
    ''' checkPersonAssociate and turns on the row-34 rule in updateChangeInfoGetInput_All.
    ''' </summary>
    Private mbInsertMode As Boolean

    ''' <summary>
    ''' Together with the next two fields, the key of the record as it was loaded. In update mode it
    ''' locates the stored row for the UpdateTime check and shows whether the user changed any key.
    ''' </summary>
    Private mKeyPersonNo As Long
    Private mKeyListDivide As String
    Private mKeyExecuteDate As Date

    ''' <summary>
    ''' UpdateTime read when the record was loaded. checkPersonAssociate compares it with the
    ''' current database value and refuses the save when they differ.
    ''' </summary>
    Private mUpdateDateTime As Date

    ''' <summary>
    ''' These loaded values are compared with grid rows 9, 12, 13, 14 and 10 in
    ''' updateCheckComplecate, to detect a change to the list number or sex.
    ''' </summary>
    Private mVoteCode As String
    Private mListBook As String
    Private mListPage As String
    Private mListLine As String

    Private mSexCode As String

    ''' <summary>
    ''' updateCheckComplecate treats a value of 10 or more as vote data already registered, and then
    ''' asks for confirmation before a list number or sex change.
    ''' </summary>
    Private mReferencedByForeign As Integer

    ''' <summary>
    ''' Chooses between the two wordings of the final confirmation in updateCheckComplecate.
    ''' </summary>
    Private mViewMode As Boolean

#End Region

    ''' <summary>
    ''' Validates ChangeInfoDGV and copies it into datEditTable, adding one table row per grid row.
    ''' Columns 2 to 6 are read as check, notification date, change date, kind and code. On the
    ''' first bad date, or a missing correction row, it marks the cell red and returns False,
    ''' leaving any rows already added in the table. The six columns are added to the caller's
    ''' table, so a table that already has them makes Columns.Add throw.
    ''' </summary>
    Private Function updateChangeInfoGetInput_All(ByRef datEditTable As DataTable) As Boolean
        Dim DateValue As Date

        Dim strChangeDate As String
        Dim strChangeDateDB As String

        Dim intROWidx As Integer

        ' Date Nothing is Date.MinValue, and this code uses it as the "no date entered" marker.
        DateValue = Nothing

        datEditTable.Columns.Add("異動事由種別")
        datEditTable.Columns.Add("異動事由コード")
        datEditTable.Columns.Add("異動届出日")
        datEditTable.Columns.Add("異動日")
        datEditTable.Columns.Add("異動修正区分")
        datEditTable.Columns.Add("追加・更新・削除設定")

        For intROWidx = 0 To ChangeInfoDGV.RowCount - 1
            '未チェックでも勝手にチェックを変更する仕様（チェック不要であればtrefaltを返すに修正）
            If Not CBool(ChangeInfoDGV.Item(2, intROWidx).Value) Then
                ' An unset check cell converts to False and is written back as an explicit False,
                ' so the grid and the CBool test further down agree.
                ChangeInfoDGV.Item(2, intROWidx).Value = False
            End If

            ' In VB, comparing a String with Nothing is also true for an empty string. Both blank
            ' forms become String.Empty, so the Trim below never runs on Nothing.
            If CStr(ChangeInfoDGV(3, intROWidx).Value) = Nothing Then
                ChangeInfoDGV(3, intROWidx).Value = String.Empty
            End If
            If CStr(ChangeInfoDGV(4, intROWidx).Value) = Nothing Then
                ChangeInfoDGV(4, intROWidx).Value = String.Empty
            End If
            ' Trimming lets whitespace-only input count as empty at the Length tests below.
            ChangeInfoDGV(3, intROWidx).Value = CStr(ChangeInfoDGV(3, intROWidx).Value).Trim()
            ChangeInfoDGV(4, intROWidx).Value = CStr(ChangeInfoDGV(4, intROWidx).Value).Trim()

            '異動事由種別による入力不可項目のチェック（異動日及び異動理由コード）
            If ChangeInfoDGV.Item(3, intROWidx).ReadOnly Then
                ' Read-only date cells get the read-only colour on every pass, which also covers a
                ' cell that an earlier failed check left red.
                ChangeInfoDGV.Item(3, intROWidx).Style.BackColor = CELL_BACKCOLOR_READONLY
            End If
            If ChangeInfoDGV.Item(4, intROWidx).ReadOnly Then
                ChangeInfoDGV.Item(4, intROWidx).Style.BackColor = CELL_BACKCOLOR_READONLY
            End If

            ' Only checked rows carry dates. Unchecked rows go to the Else branch and are flagged
            ' "3".
            If CBool(ChangeInfoDGV.Item(2, intROWidx).Value) Then
                '異動情報の行追加
                datEditTable.Rows.Add()

                '異動届出日
                DateValue = Nothing
                ' A blank cell leaves DateValue at Nothing. A non-blank cell must parse, or the
                ' method stops here with the cell selected.
                strChangeDate = CStr(ChangeInfoDGV(3, intROWidx).Value)
                If strChangeDate.Length > 0 Then
                    If Not AppGlobal.Format.TryParseDate(strChangeDate, DateValue) Then
                        ShowInformationBox(Me, "異動届出日に日付として使用できない値が入力されています。")
                        ChangeInfoDGV.Item(3, intROWidx).Style.BackColor = Color.Red
                        ChangeInfoDGV.Item(3, intROWidx).Selected = True
                        ChangeInfoDGV.Select()
                        Return False
                    End If
                End If
                ' An omitted date is stored as CStr(Integer.MinValue), the text "-2147483648", and
                ' not as an empty value.
                If DateValue = Nothing Then
                    '異動届出日省略の場合
                    datEditTable.Rows(datEditTable.Rows.Count - 1)("異動届出日") = CStr(Integer.MinValue)
                Else
                    ' A parsed date goes to two places: back into the grid in the form ToJP
                    ' returns, and into the table as eight yyyyMMdd digits with no separators.
                    strChangeDateDB = AppGlobal.Format.ToJP(DateValue)
                    ChangeInfoDGV.Item(3, intROWidx).Value = strChangeDateDB
                    datEditTable.Rows(datEditTable.Rows.Count - 1)("異動届出日") = DateValue.ToString("yyyyMMdd")
                End If

                '異動日
                DateValue = Nothing
                ' The change date follows the same steps as the notification date above: blank
                ' means omitted, and a non-blank value must parse.
                strChangeDate = CStr(ChangeInfoDGV(4, intROWidx).Value)
                If strChangeDate.Length > 0 Then
                    If Not AppGlobal.Format.TryParseDate(strChangeDate, DateValue) Then
                        ShowInformationBox(Me, "異動日に日付として使用できない値が入力されています。")
                        ChangeInfoDGV.Item(4, intROWidx).Style.BackColor = Color.Red
                        ChangeInfoDGV.Item(4, intROWidx).Selected = True
                        ChangeInfoDGV.Select()
                        Return False
                    End If
                End If
                If DateValue = Nothing Then
                    datEditTable.Rows(datEditTable.Rows.Count - 1)("異動日") = CStr(Integer.MinValue)
                Else
                    strChangeDateDB = AppGlobal.Format.ToJP(DateValue)
                    ChangeInfoDGV.Item(4, intROWidx).Value = strChangeDateDB
                    datEditTable.Rows(datEditTable.Rows.Count - 1)("異動日") = DateValue.ToString("yyyyMMdd")
                End If

                ' Kind and code are copied from columns 5 and 6 unchanged, without validation.
                datEditTable.Rows(datEditTable.Rows.Count - 1)("異動事由種別") = ChangeInfoDGV.Item(5, intROWidx).Value
                datEditTable.Rows(datEditTable.Rows.Count - 1)("異動事由コード") = ChangeInfoDGV.Item(6, intROWidx).Value

                ' Checked rows leave both flag columns empty. Unchecked rows set the last column
                ' to "3" instead.
                datEditTable.Rows(datEditTable.Rows.Count - 1)("異動修正区分") = String.Empty
                datEditTable.Rows(datEditTable.Rows.Count - 1)("追加・更新・削除設定") = String.Empty
            Else
                '補正用個人登録時、有効な異動情報が１件もない場合（情報更新は許可）。
                If mbInsertMode AndAlso DispNumber(ChangeInfoDGV.Item(6, intROWidx).Value) = 34 Then
                    ' In insert mode, an unchecked row whose code column gives 34 through
                    ' DispNumber stops the whole input. That row must stay checked.
                    ShowInformationBox(Me, "補正登録時は、補正登録の異動情報を必ず登録してください。")
                    ChangeInfoDGV.Item(2, intROWidx).Style.BackColor = Color.Red
                    ChangeInfoDGV.Item(2, intROWidx).Selected = True
                    ChangeInfoDGV.Select()
                    Return False
                End If
                ' Unchecked rows still get a table row. Their two date columns are never assigned,
                ' so they stay DBNull.
                datEditTable.Rows.Add()

                datEditTable.Rows(datEditTable.Rows.Count - 1)("異動事由種別") = ChangeInfoDGV.Item(5, intROWidx).Value
                datEditTable.Rows(datEditTable.Rows.Count - 1)("異動事由コード") = ChangeInfoDGV.Item(6, intROWidx).Value

                datEditTable.Rows(datEditTable.Rows.Count - 1)("異動修正区分") = String.Empty
                datEditTable.Rows(datEditTable.Rows.Count - 1)("追加・更新・削除設定") = "3"
            End If
        Next intROWidx

        ' Reached only when every grid row passed, so each grid row has exactly one table row.
        Return True       '入力チェックＯＫ
    End Function

    ''' <summary>
    ''' Turns text into a SQL numeric literal. Nothing or empty comes back unchanged, so callers
    ''' test for emptiness first. Text that parses as a number is rewritten in invariant form, for
    ''' example "1,200" becomes "1200" and "12.50" stays "12.50". Anything else goes through
    ''' GetSqlStringValue.
    ''' </summary>
    Private Function ToSqlNumber(ByVal value As String) As String
        Dim number As Decimal
        If String.IsNullOrEmpty(value) Then Return value
        If Decimal.TryParse(value, NumberStyles.Number, CultureInfo.InvariantCulture, number) Then
            Return number.ToString(CultureInfo.InvariantCulture)
        End If
        Return GetSqlStringValue(value)
    End Function

    ''' <summary>
    ''' Blocking duplicate and concurrency checks before a save, run against 選挙人台帳. Grid rows 0, 1,
    ''' 2, 9, 10, 12, 13 and 14 supply person number, list code, execution day, vote code, sex,
    ''' book, page and line. Every failed check marks the offending cells, shows a message, sets the
    ''' result to False and leaves the Try, so the connection cleanup at the end always runs.
    ''' </summary>
    Private Function checkPersonAssociate(ByVal wKeyPersonal As Long, ByVal wKeyListCode As String, ByVal wKeyExecute As Date) As Boolean
        Dim SQLtext As String
        Dim SQLComand() As System.Data.Common.DbCommand
        Dim Personal As String
        Dim Personal2 As String
        Dim VoteCodeValue As String
        Dim FacilityCodeValue As String

        SQLtext = String.Empty
        SQLComand = Nothing

        ' The result stays True unless a check below fails or an exception is caught.
        checkPersonAssociate = True

        ' Each value becomes a predicate tail. Book "3" gives " = 3", so the clause reads 簿冊番号 =
        ' 3. An empty value gives " IS NULL", because "= NULL" never matches in SQL.
        Personal = PersonInfoDGV.Item(2, 12).Value
        If Personal = String.Empty Then
            Personal = " IS NULL"
        Else
            Personal = " = " & ToSqlNumber(Personal)
        End If

        '個人情報・異動情報を追加・補正時の重複チェック
        Personal2 = PersonInfoDGV.Item(2, 13).Value
        If Personal2 = String.Empty Then
            Personal2 = " IS NULL"
        Else
            Personal2 = " = " & ToSqlNumber(Personal2)
        End If
        ' The vote code goes through GetSqlStringValue and not ToSqlNumber, so a code like "007"
        ' is not reformatted to 7.
        VoteCodeValue = PersonInfoDGV.Item(2, 9).Value
        If VoteCodeValue = String.Empty Then
            VoteCodeValue = " IS NULL"
        Else
            VoteCodeValue = " = " & GetSqlStringValue(VoteCodeValue)
        End If
        FacilityCodeValue = PersonInfoDGV.Item(2, 14).Value
        If FacilityCodeValue = String.Empty Then
            FacilityCodeValue = " IS NULL"
        Else
            FacilityCodeValue = " = " & ToSqlNumber(FacilityCodeValue)
        End If

        Try
            ' Only the first command returned by GetDataCommand is used. The whole array is still
            ' disposed at the end.
            AppGlobal.DB.OpenConnection(False)
            SQLComand = AppGlobal.DB.GetDataCommand()

            ' A new person's number must not appear anywhere in the table, under any list or date.
            ' The full list number plus sex must not be in use either.
            If mbInsertMode Then
                '個人情報・異動情報 新規登録の場合

                '名簿区分、執行日、宛名番号の個人情報・異動情報の重複チェック
                SQLtext = "SELECT COUNT(*) FROM 選挙人台帳 WHERE 個人番号=" & wKeyPersonal.ToString
                SQLComand(0).CommandText = SQLtext
                ' COUNT(*) above 0 means a duplicate. The first cell highlighted is the person
                ' number.
                If CInt(SQLComand(0).ExecuteScalar()) > 0 Then
                    PersonInfoDGV.Item(2, 0).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 0).Selected = True
                    PersonInfoDGV.Select()
                    ShowInformationBox(Me, "この宛名番号の個人情報は既に存在します。")
                    checkPersonAssociate = False
                    Exit Try
                End If

                '名簿区分、執行日、投票区コード、簿冊番号の個人情報・異動情報の重複チェック
                ' 現在は施設コードで代用
                SQLtext = "SELECT COUNT(*) FROM 選挙人台帳 WHERE 名簿区分=" & GetSqlStringValue(wKeyListCode.ToString) & " AND 執行日=" & GetSqlDayValue(wKeyExecute) & _
                    " AND 投票区コード" & VoteCodeValue & " AND 簿冊番号" & Personal & _
                    " AND 頁番号" & Personal2 & " AND 行番号" & FacilityCodeValue & _
                    " AND 性別=" & ToSqlNumber(CStr(PersonInfoDGV.Item(2, 10).Value)) & " ; "
                SQLComand(0).CommandText = SQLtext
                ' All seven cells that make up the list-number key are marked red.
                If CInt(SQLComand(0).ExecuteScalar()) > 0 Then
                    PersonInfoDGV.Item(2, 1).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 2).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 9).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 12).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 13).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 14).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 10).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 1).Selected = True
                    PersonInfoDGV.Select()
                    ShowInformationBox(Me, "この名簿区分、執行日、名簿番号、性別のデータは既に存在します。")
                    checkPersonAssociate = False
                    Exit Try
                End If
            Else
                Dim CheckupdatekeyFlg As Boolean
                CheckupdatekeyFlg = False

                ' Set when the person number, list code or execution day differs from the key the
                ' record was loaded with.
                If wKeyPersonal <> mKeyPersonNo Or _
                         wKeyListCode <> mKeyListDivide Or _
                         wKeyExecute <> mKeyExecuteDate Then
                    CheckupdatekeyFlg = True
                End If

                '最終更新时间の比較
                SQLtext = "SELECT UpdateTime FROM 選挙人台帳  WHERE 個人番号=" & mKeyPersonNo.ToString & " AND 名簿区分=" & _
                             GetSqlStringValue(mKeyListDivide) & _
                             " AND 執行日=" & GetSqlDayValue(mKeyExecuteDate)
                ' Optimistic concurrency: the stored UpdateTime of the original row must still
                ' equal the value read at load time. If the row is gone, ExecuteScalar yields
                ' Nothing, which converts to Date.MinValue and so normally counts as a mismatch.
                ' This check comes before the duplicate checks, so a stale edit stops first.
                SQLComand(0).CommandText = SQLtext
                Dim dtUpdateTime As Date = SQLComand(0).ExecuteScalar
                If mUpdateDateTime <> dtUpdateTime Then
                    ShowInformationBox(Me, "この個人情報は他のセッションから更新されています。" & vbCrLf & _
                                            "最新情報を取得してから更新してください。")
                    checkPersonAssociate = False
                    Exit Try
                End If
                ' A changed person number must not exist in any row, the same rule as for insert.
                If wKeyPersonal <> mKeyPersonNo Then
                    '個人情報・異動情報 補正の場合

                    '個人番号のみ変更されている場合（この場合は、名簿区分、執行日、名簿番号、性別が同じ場合エラー扱い）

                    '名簿区分、執行日、宛名番号の個人情報・異動情報の重複チェック
                    SQLtext = "SELECT COUNT(*) FROM 選挙人台帳 WHERE 個人番号=" & wKeyPersonal.ToString
                    SQLComand(0).CommandText = SQLtext
                    If CInt(SQLComand(0).ExecuteScalar()) > 0 Then
                        PersonInfoDGV.Item(2, 0).Style.BackColor = Color.Red
                        PersonInfoDGV.Item(2, 0).Selected = True
                        PersonInfoDGV.Select()
                        ShowInformationBox(Me, "この宛名番号の個人情報は既に存在します。")
                        checkPersonAssociate = False
                        Exit Try
                    End If
                End If
                ' Any key change requires that the new combination of person number, list code and
                ' execution day is not already stored.
                If CheckupdatekeyFlg Then
                    '個人情報・異動情報 補正（キーが変わる補正）の場合

                    '名簿区分、執行日、宛名番号の個人情報・異動情報の重複チェック
                    SQLtext = "SELECT COUNT(*) FROM 選挙人台帳 WHERE 個人番号=" & wKeyPersonal.ToString & " AND 名簿区分=" & _
                                GetSqlStringValue(wKeyListCode.ToString) & " AND 執行日=" & GetSqlDayValue(wKeyExecute)
                    SQLComand(0).CommandText = SQLtext
                    If CInt(SQLComand(0).ExecuteScalar()) > 0 Then
                        PersonInfoDGV.Item(2, 0).Style.BackColor = Color.Red
                        PersonInfoDGV.Item(2, 1).Style.BackColor = Color.Red
                        PersonInfoDGV.Item(2, 2).Style.BackColor = Color.Red
                        PersonInfoDGV.Item(2, 0).Selected = True
                        PersonInfoDGV.Select()
                        ShowInformationBox(Me, "この宛名番号、名簿区分、執行日のデータは既に存在します。")
                        checkPersonAssociate = False
                        Exit Try
                    End If
                End If
                '名簿区分、執行日、投票区コード、簿冊番号の個人情報・異動情報の重複チェック
                ' 現在は施設コードで代用
                SQLtext = "SELECT COUNT(*) FROM 選挙人台帳 WHERE 個人番号<>" & wKeyPersonal.ToString & " AND 名簿区分=" & _
                        GetSqlStringValue(wKeyListCode.ToString) & " AND 執行日=" & GetSqlDayValue(wKeyExecute) & _
                        " AND 投票区コード" & VoteCodeValue & _
                        " AND 簿冊番号 " & Personal & " AND 頁番号 " & Personal2 & " AND 行番号" & FacilityCodeValue & _
                        " AND 性別=" & ToSqlNumber(CStr(PersonInfoDGV.Item(2, 10).Value)) & " ; "
                ' Unlike the insert check, this query leaves out rows with the edited person
                ' number, so the record does not count as its own duplicate.
                SQLComand(0).CommandText = SQLtext
                If CInt(SQLComand(0).ExecuteScalar()) > 0 Then
                    PersonInfoDGV.Item(2, 1).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 2).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 9).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 12).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 13).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 14).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 10).Style.BackColor = Color.Red
                    PersonInfoDGV.Item(2, 0).Selected = True
                    PersonInfoDGV.Select()
                    ShowInformationBox(Me, "この名簿区分、執行日、名簿番号、性別のデータは既に存在します。")
                    checkPersonAssociate = False
                    Exit Try
                End If
            End If

        Catch ex As MessageDialogErrorException
            ' Each exception is reported with the SQL text that was running and counts as a failed
            ' check.
            ShowErrorBox(AppGlobal.User, "個人情報・異動情報の登録/更新中にエラーが発生しました。", ex, SQLtext)
            checkPersonAssociate = False      '重複ありでチェックOUT
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "登録/更新中にエラーが発生しました。", ex, SQLtext)
            checkPersonAssociate = False      '重複ありでチェックOUT
        End Try

        ' Cleanup after the Try runs on every path. The connection is closed only if it is still
        ' open, and then each command is disposed.
        If AppGlobal.DB.IsOpened() Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If SQLComand IsNot Nothing Then
            For i As Integer = 0 To SQLComand.Length - 1
                SQLComand(i).Dispose()
                SQLComand(i) = Nothing
            Next
            SQLComand = Nothing
        End If
    End Function

    ''' <summary>
    ''' Confirmation sequence before an update. In order, it asks about an election that is not
    ''' registered, then about a list number or sex change while vote data exists, then about a
    ''' list-number duplicate. After that it builds the change summary and asks for final
    ''' confirmation. Every "No" returns False. Unlike checkPersonAssociate, these duplicates are
    ''' warnings the user can override.
    ''' </summary>
    Private Function updateCheckComplecate() As Boolean
        Dim SQLComand() As System.Data.Common.DbCommand

        Dim SQLtext As String
        Dim VoteCodeValue As String
        Dim Personal As String
        Dim Personal2 As String
        Dim FacilityCodeValue As String

        ' Holds each answer in turn; its earlier value has no effect on a later question.
        Dim havelistflg As Boolean

        SQLComand = Nothing

        updateCheckComplecate = True     '画面遷移前チェックＯＫ

        SQLtext = ""
        havelistflg = False

        Personal = PersonInfoDGV.Item(2, 12).Value
        If Personal = String.Empty Then
            Personal = " IS NULL"
        Else
            Personal = " = " & ToSqlNumber(Personal)
        End If

        '個人情報・異動情報を追加・補正時の重複チェック
        Personal2 = PersonInfoDGV.Item(2, 13).Value
        If Personal2 = String.Empty Then
            Personal2 = " IS NULL"
        Else
            Personal2 = " = " & ToSqlNumber(Personal2)
        End If
        VoteCodeValue = PersonInfoDGV.Item(2, 9).Value
        If VoteCodeValue = String.Empty Then
            VoteCodeValue = " IS NULL"
        Else
            VoteCodeValue = " = " & GetSqlStringValue(VoteCodeValue)
        End If
        FacilityCodeValue = PersonInfoDGV.Item(2, 14).Value
        If FacilityCodeValue = String.Empty Then
            FacilityCodeValue = " IS NULL"
        Else
            FacilityCodeValue = " = " & ToSqlNumber(FacilityCodeValue)
        End If


        '他の選挙情報と関連チェック：執行日/名簿区分が選挙情報に登録されていること
        For i As Integer = 0 To mElection.Length - 1
            ' The integer in the list-code cell is compared with ListCode.GetHashCode, and the
            ' parsed date with ExecuteDay. The first election that matches ends the scan.
            If CInt(PersonInfoDGV.Item(2, 1).Value) = mElection(i).ListCode.GetHashCode And _
                AppGlobal.Format.ParseDate(CStr(PersonInfoDGV.Item(2, 2).Value)) = mElection(i).ExecuteDay Then
                '合致する値が存在した場合
                havelistflg = True
                Exit For
            End If
        Next

        '存在しない場合、更新してよいかの問い合わせ
        If Not havelistflg Then
            ' A "No" here returns before any connection is opened, so no cleanup is needed.
            havelistflg = ShowQuestionBox(Me, "入力した執行日・名簿区分に該当する選挙情報が、登録されていません。↓登録・更新して宜しいですか？", False)
            '終了が選択された場合は、登録更新を終了する
            If Not havelistflg Then
                updateCheckComplecate = False
                Exit Function
            End If
        End If


        '投票情報が登録済みの状態で、名簿番号または性別が変更されている場合エラー
        If mReferencedByForeign >= 10 And ( _
            mVoteCode <> CStr(PersonInfoDGV.Item(2, 9).Value) Or _
            mListBook <> CStr(PersonInfoDGV.Item(2, 12).Value) Or _
            mListPage <> CStr(PersonInfoDGV.Item(2, 13).Value) Or _
            mListLine <> CStr(PersonInfoDGV.Item(2, 14).Value) Or _
            mSexCode <> CStr(PersonInfoDGV.Item(2, 10).Value)) Then

            ' Asked only when the threshold is met and at least one of the five list-number or sex
            ' values differs from its loaded value.
            havelistflg = ShowQuestionBox(Me, "投票情報が登録済みの状態で、↓名簿番号または性別を変更しています。↓更新して宜しいですか？", False)
            '終了が選択された場合は、登録更新を終了する
            If Not havelistflg Then
                updateCheckComplecate = False
                Exit Function
            End If
        End If


        '名簿区分、執行日、投票区コード、簿冊番号の個人情報・異動情報の重複チェック
        Try
            ' Unlike the check in checkPersonAssociate, this query ignores sex. It also leaves out
            ' the person number in grid row 0, so the record is not counted against itself.
            AppGlobal.DB.OpenConnection(False)
            SQLComand = AppGlobal.DB.GetDataCommand()
            SQLtext = "SELECT COUNT(*) FROM 選挙人台帳 WHERE 個人番号<>" & ToSqlNumber(CStr(PersonInfoDGV.Item(2, 0).Value)) & _
                                    " AND 名簿区分=" & GetSqlStringValue(CStr(PersonInfoDGV.Item(2, 1).Value)) & " AND 執行日=" & GetSqlDayValue(AppGlobal.Format.ParseDate(CStr(PersonInfoDGV.Item(2, 2).Value))) & _
                                    " AND 投票区コード" & VoteCodeValue & _
                                    " AND 簿冊番号" & Personal & _
                                    " AND 頁番号" & Personal2 & _
                                    " AND 行番号" & FacilityCodeValue & _
                                    " ; "
            SQLComand(0).CommandText = SQLtext
            If CInt(SQLComand(0).ExecuteScalar()) > 0 Then

                ' The user may accept a duplicate list number and continue.
                havelistflg = ShowQuestionBox(Me, "この名簿区分、執行日、名簿番号のデータは既に存在します。↓登録・更新して宜しいですか？", False)
                If Not havelistflg Then
                    updateCheckComplecate = False
                    Exit Try
                End If

            End If

            '異動情報取得
            Dim strMsg As String = updateGetEditDetails()

            '登録、更新前の問い合わせ
            If mViewMode Then
                ' The text returned by updateGetEditDetails is passed as the detail of the final
                ' confirmation.
                havelistflg = ShowQuestionBox(Me, "個人情報を登録・更新します。↓登録・更新して宜しいですか？", True, strMsg)
            Else
                havelistflg = ShowQuestionBox(Me, "個人情報・異動情報を登録・更新します。↓登録・更新して宜しいですか？", True, strMsg)
            End If
            '終了が選択された場合は、登録更新を終了する
            If Not havelistflg Then
                updateCheckComplecate = False
                Exit Try
            End If
        Catch ex As MessageDialogErrorException
            ' Any exception counts as a "No", and the failing SQL text is shown.
            ShowErrorBox(AppGlobal.User, "個人情報・異動情報の登録/更新中にエラーが発生しました。", ex, SQLtext)
            updateCheckComplecate = False      '重複ありでチェックOUT
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "登録/更新中にエラーが発生しました。", ex, SQLtext)
            updateCheckComplecate = False      '重複ありでチェックOUT
        End Try

        ' The same cleanup as in checkPersonAssociate. It also runs after an "Exit Try" caused by
        ' a "No" answer.
        If AppGlobal.DB.IsOpened() Then
            AppGlobal.DB.CloseConnection(False)
        End If
        If SQLComand IsNot Nothing Then
            For i As Integer = 0 To SQLComand.Length - 1
                SQLComand(i).Dispose()
                SQLComand(i) = Nothing
            Next
            SQLComand = Nothing
        End If
    End Function

End Class
