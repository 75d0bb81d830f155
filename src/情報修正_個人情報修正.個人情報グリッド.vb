' Sets up the personal-information grid, summarizes edits from three grids into a confirmation
' text, and classifies each pending change record as an insert, an update or a no-op.
' initPersonInfoDGV fills column 2 of PersonInfoDGV with typed cells, some bound to master tables
' by Code and Text. updateGetEditDetails compares column 1 (before) with column 2 (current) in
' PersonInfoDGV and ChangePersonDGV, and reads back-colour markers in ChangeInfoDGV.
' checkChangeInsOrUpd builds its COUNT queries from PersonInfoDGV column 2, rows 0 to 2, so the
' grid has to be initialised and filled before it runs. Numeric parts of those queries go through
' toSqlNumberChecked.
Option Compare Text

Imports System.Data.Common
Imports System.Globalization

Partial Public Class 情報修正_個人情報修正
    Inherits 情報修正_Basis

    'ﾌﾟﾛﾊﾟﾃｨ宣言&初期化部
    '-----------------------------------------------------------------------------
    '各マスタ

    'キーカラム


    'SQLに埋め込む数値項目の書式確認
    '-----------------------------------------------------------------------------
    Private Function toSqlNumberChecked(ByVal wValue As String) As String
        ' Used only as the parse target. The method returns the caller's original string, not a
        ' normalized number.
        Dim dec_Value As Decimal
        ' Only an optional leading sign and a decimal point are allowed, parsed with the invariant
        ' culture. "-12.5" passes. "1,000", " 5", an empty string and Nothing all throw
        ' FormatException.
        If wValue Is Nothing OrElse Not Decimal.TryParse(wValue, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, dec_Value) Then
            Throw New FormatException("数値項目の書式が正しくありません。")
        End If
        ' Returned unchanged, so "007" stays "007" in the SQL text.
        Return wValue
    End Function


    '異動情報の追加前チェック
    '-----------------------------------------------------------------------------
    Private Function checkChangeInsOrUpd(ByRef wChange As DataTable, ByVal wKeyPersonal As Long, ByVal wKeyListCode As String, ByVal wKeyExecute As Date) As Boolean

        ' GetDataCommand returns an array. Only element 0 runs queries, but every element is
        ' disposed at the end.
        Dim dbcmd() As DbCommand = Nothing                            'DBコマンド
        Dim i As Integer
        Dim bln_ret As Boolean = True
        Dim cnt As Integer
        Dim str_SQL As String = ""

        Try
            ' One connection serves the whole loop. It is closed after the Try block on both the
            ' success and the failure path.
            AppGlobal.DB.OpenConnection()
            dbcmd = AppGlobal.DB.GetDataCommand

            ' Only rows whose 追加・更新・削除設定 is empty are classified. Every branch below writes "0",
            ' "1" or "2" there, so a second call leaves already classified rows alone.
            For i = 0 To wChange.Rows.Count - 1
                ' 名簿区分不一致の場合は、そのままレコードを追加する
                If GetString(wChange.Rows(i).Item("追加・更新・削除設定")) = String.Empty Then

                    ' In insert mode every unclassified row becomes an insert ("1"/"1") without
                    ' querying the database.
                    If mbInsertMode = True Then
                        wChange.Rows(i).Item("異動修正区分") = "1"
                        wChange.Rows(i).Item("追加・更新・削除設定") = "1"
                    ElseIf wKeyPersonal <> mKeyPersonNo Or wKeyListCode <> mKeyListDivide Or wKeyExecute <> mKeyExecuteDate Then
                        wChange.Rows(i).Item("異動修正区分") = "1"
                        wChange.Rows(i).Item("追加・更新・削除設定") = "1"
                    Else

                        '個人情報と異動情報のキーが一致している場合
                        '異動情報に同一のキーが存在するかチェック
                        str_SQL = "SELECT COUNT(*) " & _
                                    "FROM 選挙人異動情報 " & _
                                    "WHERE 個人番号=" & toSqlNumberChecked(CStr(PersonInfoDGV(2, 0).Value)) & _
                                    " AND 名簿区分=" & GetSqlStringValue(PersonInfoDGV(2, 1).Value) & _
                                    " AND 執行日=" & GetSqlDayValue(AppGlobal.Format.ParseDate(CStr(PersonInfoDGV(2, 2).Value))) & _
                                    " AND 異動事由種別=" & toSqlNumberChecked(GetString(wChange.Rows(i).Item("異動事由種別"))) & _
                                    " AND 異動事由コード=" & toSqlNumberChecked(GetString(wChange.Rows(i).Item("異動事由コード"))) & _
                                    " AND 異動届出日=" & toSqlNumberChecked(GetString(wChange.Rows(i).Item("異動届出日"))) & _
                                    " AND 異動日=" & toSqlNumberChecked(GetString(wChange.Rows(i).Item("異動日"))) & " ; "

                        ' The first query matches the full record key, including 異動届出日 and 異動日.
                        ' The person key comes from PersonInfoDGV column 2, rows 0 to 2, not from
                        ' the method's parameters.
                        dbcmd(0).CommandText = str_SQL
                        ' ExecuteScalar returns an Object, which is converted implicitly to
                        ' Integer. COUNT(*) always yields a number.
                        cnt = dbcmd(0).ExecuteScalar()

                        ' An exact match marks the row "0" with an empty 異動修正区分. This is distinct
                        ' from the update ("2") and insert ("1") outcomes below.
                        If cnt > 0 Then
                            wChange.Rows(i).Item("異動修正区分") = ""
                            wChange.Rows(i).Item("追加・更新・削除設定") = "0"
                        Else

                            str_SQL = "SELECT COUNT(*) " & _
                                        "FROM 選挙人異動情報 " & _
                                        "WHERE 個人番号=" & toSqlNumberChecked(CStr(PersonInfoDGV(2, 0).Value)) & _
                                        " AND 名簿区分=" & GetSqlStringValue(PersonInfoDGV(2, 1).Value) & _
                                        " AND 執行日=" & GetSqlDayValue(AppGlobal.Format.ParseDate(CStr(PersonInfoDGV(2, 2).Value))) & _
                                        " AND 異動事由種別=" & toSqlNumberChecked(GetString(wChange.Rows(i).Item("異動事由種別"))) & _
                                        " AND 異動事由コード=" & toSqlNumberChecked(GetString(wChange.Rows(i).Item("異動事由コード"))) & " ; "

                            ' The second query drops both date conditions. Example: the stored row
                            ' has the same 種別 and コード but a different 異動日. The first count is 0,
                            ' this count is 1, so the row becomes "2".
                            dbcmd(0).CommandText = str_SQL
                            cnt = dbcmd(0).ExecuteScalar()

                            If cnt > 0 Then
                                wChange.Rows(i).Item("異動修正区分") = "1"
                                wChange.Rows(i).Item("追加・更新・削除設定") = "2"
                            Else
                                ' Neither query matched, so the row is inserted.
                                wChange.Rows(i).Item("異動修正区分") = "1"
                                wChange.Rows(i).Item("追加・更新・削除設定") = "1"
                            End If
                        End If
                    End If
                End If
            Next
        Catch exp As MessageDialogErrorException
            ' Both handlers set the result to False and stop the loop at the failing row. This
            ' handler shows a message distinct from the general Exception handler.
            ShowErrorBox(AppGlobal.User, "個人情報・異動情報の登録/更新中にエラーが発生しました。", exp, str_SQL)
            bln_ret = False
        Catch exp As Exception
            ' A FormatException from toSqlNumberChecked is caught here before str_SQL is reassigned, so
            ' the text shown is the previous query or empty. Rows handled before the failure keep
            ' the settings already written.
            ShowErrorBox(AppGlobal.User, "登録/更新中にエラーが発生しました。", exp, str_SQL)
            bln_ret = False
        End Try

        '例外処理で抜けた場合はDBをクローズ
        If AppGlobal.DB.IsOpened Then
            ' Both Catch blocks swallow their exception, so this close is reached on every path
            ' once the connection opened.
            AppGlobal.DB.CloseConnection()
        End If

        ' dbcmd stays Nothing if OpenConnection threw before GetDataCommand ran.
        If dbcmd IsNot Nothing Then
            For i = 0 To dbcmd.Length - 1
                dbcmd(i).Dispose()
                dbcmd(i) = Nothing
            Next
            dbcmd = Nothing
        End If

        ' True only if the whole loop finished without an exception. Row changes reach the caller
        ' through the shared DataTable object.
        Return bln_ret

    End Function


    '･データグリッドの変更内容を収集
    '-----------------------------------------------------------------------------
    Private Function updateGetEditDetails() As String

        ' These are column indexes in ChangeInfoDGV: 2 is the add/delete cell, 3 the notification
        ' date, 4 the change date. DESC_CHANGEREASON_ADDDELETE selects the third text slot.
        Const INDEX_CHANGEREASON_COL As Integer = 2
        Const INDEX_CHANGEDATE_CELLNO As Integer = 4
        Const INDEX_CHANGECOMINGDATE_CELLNO As Integer = 3
        Const DESC_CHANGEREASON_ADDDELETE As Integer = 2

        ' Slot 0 collects PersonInfoDGV and householder changes, slot 1 ChangePersonDGV, slot 2
        ' ChangeInfoDGV. They are joined in that order.
        Dim strlist_DescChangeReason As String() = {String.Empty, String.Empty, String.Empty}           '異動情報・追加時の異動事由の表記
        Dim str_Result As String
        Dim dgv_TargetDataGrid As DataGridView
        Dim cellp_Row As DataGridViewRow
        Dim str_Header As String
        Dim str_BeforeValue, str_CurrentValue, str_ChangeReason As String


        '入力途中の値を確定
        PersonInfoDGV.CommitEdit(0)
        ' Pending edits on all three grids are committed before any value is read below.
        ChangePersonDGV.CommitEdit(0)
        ChangeInfoDGV.CommitEdit(0)

        '個人情報、異動情報の変更内容を収集
        '-----------------------------------------------------------------------------
        Dim iGridIndex As Integer
        ' Both grids share one layout: column 0 holds the header, column 1 the before value,
        ' column 2 the current value.
        For iGridIndex = 0 To 1
            If (iGridIndex = 0) Then
                dgv_TargetDataGrid = PersonInfoDGV
            Else
                dgv_TargetDataGrid = ChangePersonDGV
            End If

            For Each cellp_Row In dgv_TargetDataGrid.Rows

                'KEY項目に変更があった場合は、それ以外の変更項目は考慮しない
                If cellp_Row.Cells(1).Style.ForeColor.Equals(CELL_FORECOLOR_KEY) Then
                    ' Any row whose before cell is painted CELL_FORECOLOR_KEY ends the whole
                    ' method with an empty string. Text already collected is discarded, and the
                    ' result looks the same as "nothing changed".
                    Return String.Empty
                Else
                    str_Header = cellp_Row.Cells(0).Value
                    str_BeforeValue = cellp_Row.Cells(1).Value
                    ' EditedFormattedValue yields display text, so combo rows compare their shown
                    ' text rather than their Code.
                    str_CurrentValue = cellp_Row.Cells(2).EditedFormattedValue

                    If str_BeforeValue Is Nothing Then str_BeforeValue = String.Empty
                    If str_CurrentValue Is Nothing Then str_CurrentValue = String.Empty

                    ' String.Equals is ordinal and case-sensitive, unaffected by Option Compare
                    ' Text.
                    If str_BeforeValue.Equals(str_CurrentValue) = False Then
                        ' Placeholders are applied only after the comparison, so an empty before
                        ' value and a Nothing current value are both "" and produce no entry.
                        If String.IsNullOrEmpty(str_BeforeValue) Then str_BeforeValue = "(設定なし)"
                        If String.IsNullOrEmpty(str_CurrentValue) Then str_CurrentValue = "(設定なし)"
                        strlist_DescChangeReason(iGridIndex) &= vbCrLf & "　【" _
                             & str_Header & "】" & vbCrLf _
                             & "　　" _
                             & str_BeforeValue _
                             & " → " & str_CurrentValue
                    End If
                End If
            Next
        Next

        '世帯主変更項目の収集
        '-----------------------------------------------------------------------------
        If ChkHouseHolder.Visible Then
            ' Householder state is compared only while the checkbox is visible. The saved flag
            ' mHouseHolderFlg_BK is the before value and Checked is the current value, appended to
            ' slot 0.
            str_Header = "世帯主"
            str_BeforeValue = "(設定なし)"
            str_CurrentValue = "(設定なし)"

            If mHouseHolderFlg_BK = True Then
                str_BeforeValue = "(設定あり)"
            End If
            If ChkHouseHolder.Checked Then
                str_CurrentValue = "(設定あり)"
            End If
            If str_BeforeValue.Equals(str_CurrentValue) = False Then
                strlist_DescChangeReason(0) &= vbCrLf & "　【" _
                     & str_Header & "】" & vbCrLf _
                     & "　　" _
                     & str_BeforeValue _
                     & " → " & str_CurrentValue
            End If
        End If


        '異動情報の変更項目の収集
        For Each cellp_Row In ChangeInfoDGV.Rows

            ' コード項目を取得
            str_CurrentValue = cellp_Row.Cells(1).Value

            ' In this grid changes are detected by the CELL_BACKCOLOR_EDITED back colour, not by
            ' comparing before and after values. Column 1 supplies the label.
            If cellp_Row.Cells(INDEX_CHANGEREASON_COL).Style.BackColor.Equals(CELL_BACKCOLOR_EDITED) Then
                ' The formatted value is converted implicitly to Boolean. True appends "設定あり",
                ' False appends "設定なし".
                If cellp_Row.Cells(INDEX_CHANGEREASON_COL).EditedFormattedValue Then
                    strlist_DescChangeReason(DESC_CHANGEREASON_ADDDELETE) &= vbCrLf & "　【" _
                         & str_CurrentValue & "】 → 設定あり"
                Else
                    strlist_DescChangeReason(DESC_CHANGEREASON_ADDDELETE) &= vbCrLf & "　【" _
                         & str_CurrentValue & "】 → 設定なし"
                End If
            End If

            If cellp_Row.Cells(INDEX_CHANGECOMINGDATE_CELLNO).Style.BackColor.Equals(CELL_BACKCOLOR_EDITED) Then
                ' An empty edited notification date is shown as "(設定なし)".
                str_ChangeReason = cellp_Row.Cells(INDEX_CHANGECOMINGDATE_CELLNO).EditedFormattedValue
                If String.IsNullOrEmpty(str_ChangeReason) Then str_ChangeReason = "(設定なし)"
                strlist_DescChangeReason(DESC_CHANGEREASON_ADDDELETE) &= vbCrLf & "　【" _
                     & str_CurrentValue & " 異動届出日】 → " _
                     & str_ChangeReason
            End If

            If cellp_Row.Cells(INDEX_CHANGEDATE_CELLNO).Style.BackColor.Equals(CELL_BACKCOLOR_EDITED) Then
                ' The change date follows the same rule as the notification date above, with its
                ' own label suffix.
                str_ChangeReason = cellp_Row.Cells(INDEX_CHANGEDATE_CELLNO).EditedFormattedValue
                If String.IsNullOrEmpty(str_ChangeReason) Then str_ChangeReason = "(設定なし)"
                strlist_DescChangeReason(DESC_CHANGEREASON_ADDDELETE) &= vbCrLf & "　【" _
                     & str_CurrentValue & " 異動日】 → " _
                     & str_ChangeReason
            End If

        Next

        'すべてのテキストを結合
        Dim iLopIdx As Integer
        str_Result = String.Empty
        ' Each non-empty slot already starts with CRLF, and another CRLF is added here, which
        ' leaves a blank line before each section.
        For iLopIdx = 0 To strlist_DescChangeReason.Length - 1
            If String.IsNullOrEmpty(strlist_DescChangeReason(iLopIdx)) = False Then
                str_Result = str_Result & vbCrLf & strlist_DescChangeReason(iLopIdx)
            End If
        Next
        ' The heading is added only when some slot has text. An empty result means no change was
        ' found, or a key row was hit.
        If String.IsNullOrEmpty(str_Result) = False Then
            str_Result = "以下の通り変更されています。" & str_Result
        End If

        '個人情報、異動情報の変更内容を収集　終了
        '-----------------------------------------------------------------------------
        Return str_Result

    End Function


    '個人情報グリッドの設定等
    '-----------------------------------------------------------------------------
    Private Function initPersonInfoDGV() As Boolean

        'コンボを用意
        Dim Cbox As New ControlBasisCombobox
        Dim colFont As FontFamily
        Dim defCellStyle As DataGridViewCellStyle

        '1.データグリッドを初期化
        PersonInfoDGV.RowCount = 0
        ' Resetting RowCount to 0 discards old rows and their replaced cells. The title table must
        ' have at least 40 entries, because cells up to row 39 are replaced below.
        PersonInfoDGV.RowCount = mPersonInfoTitleTBL.Length

        '個人情報並び
        For arri As Integer = 0 To mPersonInfoTitleTBL.Length - 1
            ' Row headers are 1-based numbers, and column 0 holds the field titles.
            PersonInfoDGV.Rows(arri).HeaderCell.Value = (arri + 1).ToString
            PersonInfoDGV(0, arri).Value = mPersonInfoTitleTBL(arri)
        Next

        Dim cell_PersonalNo As New DataGridViewTextBoxCell
        cell_PersonalNo.MaxInputLength = 11
        ' Row 0 is later passed through toSqlNumberChecked by checkChangeInsOrUpd, so a
        ' non-numeric entry fails there rather than here.
        PersonInfoDGV(2, 0) = cell_PersonalNo
        cell_PersonalNo.ReadOnly = False

        '名簿区分　名前一覧からコード取得
        Dim cell_ListCode As New DataGridViewComboBoxCell
        ' Bound combo cells store the Code as Value and show the Text. checkChangeInsOrUpd reads
        ' row 1's Value as the list code.
        cell_ListCode.DataSource = mNameListMaster
        cell_ListCode.ValueMember = "Code"
        cell_ListCode.DisplayMember = "Text"
        PersonInfoDGV(2, 1) = cell_ListCode
        cell_ListCode.ReadOnly = False

        '執行日
        Dim cell_ExecuteDate As New DataGridViewTextBoxCell
        cell_ExecuteDate.MaxInputLength = 11
        ' Row 2 is later parsed with AppGlobal.Format.ParseDate to build the 執行日 condition.
        PersonInfoDGV(2, 2) = cell_ExecuteDate
        cell_ExecuteDate.ReadOnly = False

        Dim cell_Addrs As New DataGridViewTextBoxCell
        cell_Addrs.MaxInputLength = 80
        PersonInfoDGV(2, 3) = cell_Addrs
        cell_Addrs.ReadOnly = False

        Dim cell_Addrs2 As New DataGridViewTextBoxCell
        cell_Addrs2.MaxInputLength = 80
        PersonInfoDGV(2, 4) = cell_Addrs2
        cell_Addrs2.ReadOnly = False

        Dim cell_ExecuteZip As New DataGridViewTextBoxCell
        cell_ExecuteZip.MaxInputLength = 11
        PersonInfoDGV(2, 5) = cell_ExecuteZip
        cell_ExecuteZip.ReadOnly = False

        Dim cell_CommingZip As New DataGridViewTextBoxCell
        cell_CommingZip.MaxInputLength = 11
        ' Cells are not assigned in row order: rows 6 and 7 are set further down. Together, every
        ' row from 0 to 39 receives a new column-2 cell.
        PersonInfoDGV(2, 8) = cell_CommingZip
        cell_CommingZip.ReadOnly = False

        '投票区　連番
        Dim cell_VoteSubNumber As New DataGridViewComboBoxCell
        cell_VoteSubNumber.DataSource = mVoteMaster
        cell_VoteSubNumber.ValueMember = "Code"
        cell_VoteSubNumber.DisplayMember = "Text"
        PersonInfoDGV(2, 9) = cell_VoteSubNumber
        cell_VoteSubNumber.ReadOnly = False

        Dim cell_Sex As New DataGridViewComboBoxCell
        cell_Sex.DataSource = mSexMaster
        cell_Sex.ValueMember = "Code"
        cell_Sex.DisplayMember = "Text"
        PersonInfoDGV(2, 10) = cell_Sex
        cell_Sex.ReadOnly = False

        Dim cell_County As New DataGridViewComboBoxCell
        cell_County.DataSource = mCountryMaster
        cell_County.ValueMember = "Code"
        cell_County.DisplayMember = "Text"
        PersonInfoDGV(2, 11) = cell_County
        cell_County.ReadOnly = False

        Dim cell_Birthdate As New DataGridViewTextBoxCell
        cell_Birthdate.MaxInputLength = 6
        PersonInfoDGV(2, 12) = cell_Birthdate
        cell_Birthdate.ReadOnly = False

        Dim cell_TowCode As New DataGridViewTextBoxCell
        cell_TowCode.MaxInputLength = 5
        PersonInfoDGV(2, 13) = cell_TowCode
        cell_TowCode.ReadOnly = False

        Dim cell_StreetCode As New DataGridViewTextBoxCell
        cell_StreetCode.MaxInputLength = 5
        PersonInfoDGV(2, 14) = cell_StreetCode
        cell_StreetCode.ReadOnly = False

        Dim cell_Serial As New DataGridViewTextBoxCell
        cell_Serial.MaxInputLength = 18
        PersonInfoDGV(2, 15) = cell_Serial
        cell_Serial.ReadOnly = False

        '選挙人資格
        Dim cell_VoteAttr As New DataGridViewComboBoxCell
        cell_VoteAttr.DataSource = mVotorAttrMaster
        cell_VoteAttr.ValueMember = "Code"
        cell_VoteAttr.DisplayMember = "Text"
        ' Row 6 gets its combo cell here, between rows 15 and 16.
        PersonInfoDGV(2, 6) = cell_VoteAttr
        cell_VoteAttr.ReadOnly = False

        Dim cell_BranchCode As New DataGridViewTextBoxCell
        cell_BranchCode.MaxInputLength = 30
        PersonInfoDGV(2, 16) = cell_BranchCode
        cell_BranchCode.ReadOnly = False

        Dim cell_CommingZipCode As New DataGridViewTextBoxCell
        cell_CommingZipCode.MaxInputLength = 7
        PersonInfoDGV(2, 17) = cell_CommingZipCode
        cell_CommingZipCode.ReadOnly = False

        Dim cell_CommingSub1 As New DataGridViewTextBoxCell
        cell_CommingSub1.MaxInputLength = 80
        PersonInfoDGV(2, 18) = cell_CommingSub1
        cell_CommingSub1.ReadOnly = False

        Dim cell_CommingSub2 As New DataGridViewTextBoxCell
        cell_CommingSub2.MaxInputLength = 80
        PersonInfoDGV(2, 19) = cell_CommingSub2
        cell_CommingSub2.ReadOnly = False

        Dim cell_BranchName As New DataGridViewTextBoxCell
        cell_BranchName.MaxInputLength = 11
        PersonInfoDGV(2, 20) = cell_BranchName
        cell_BranchName.ReadOnly = False

        Dim cell_PostCode As New DataGridViewTextBoxCell
        cell_PostCode.MaxInputLength = 11
        PersonInfoDGV(2, 21) = cell_PostCode
        cell_PostCode.ReadOnly = False

        Dim cell_SerialNo As New DataGridViewTextBoxCell
        cell_SerialNo.MaxInputLength = 5
        PersonInfoDGV(2, 22) = cell_SerialNo
        cell_SerialNo.ReadOnly = False

        Dim cell_CommingPrefecture As New DataGridViewTextBoxCell
        cell_CommingPrefecture.MaxInputLength = 7
        PersonInfoDGV(2, 23) = cell_CommingPrefecture
        cell_CommingPrefecture.ReadOnly = False

        Dim cell_CommingMunicipalities As New DataGridViewTextBoxCell
        cell_CommingMunicipalities.MaxInputLength = 80
        PersonInfoDGV(2, 24) = cell_CommingMunicipalities
        cell_CommingMunicipalities.ReadOnly = False

        Dim cell_CommingChome As New DataGridViewTextBoxCell
        cell_CommingChome.MaxInputLength = 80
        PersonInfoDGV(2, 25) = cell_CommingChome
        cell_CommingChome.ReadOnly = False

        Dim cell_CommingOaza As New DataGridViewTextBoxCell
        cell_CommingOaza.MaxInputLength = 80
        PersonInfoDGV(2, 26) = cell_CommingOaza
        cell_CommingOaza.ReadOnly = False

        Dim cell_CommingAzaChome As New DataGridViewTextBoxCell
        cell_CommingAzaChome.MaxInputLength = 80
        PersonInfoDGV(2, 27) = cell_CommingAzaChome
        cell_CommingAzaChome.ReadOnly = False

        Dim cell_CommingChome2 As New DataGridViewTextBoxCell
        cell_CommingChome2.MaxInputLength = 80
        ' Row 7 is a text cell, which matters for the font cast at the end of this method.
        PersonInfoDGV(2, 7) = cell_CommingChome2
        cell_CommingChome2.ReadOnly = False

        Dim cell_TellNo As New DataGridViewTextBoxCell
        cell_TellNo.MaxInputLength = 11
        PersonInfoDGV(2, 28) = cell_TellNo
        cell_TellNo.ReadOnly = False

        Dim cell_Name As New DataGridViewTextBoxCell
        cell_Name.MaxInputLength = 80
        PersonInfoDGV(2, 29) = cell_Name
        cell_Name.ReadOnly = False

        Dim cell_NameKana As New DataGridViewTextBoxCell
        cell_NameKana.MaxInputLength = 40
        PersonInfoDGV(2, 30) = cell_NameKana
        cell_NameKana.ReadOnly = False

        Dim cell_CommingAnotherAddress As New DataGridViewTextBoxCell
        cell_CommingAnotherAddress.MaxInputLength = 255
        PersonInfoDGV(2, 31) = cell_CommingAnotherAddress
        cell_CommingAnotherAddress.ReadOnly = False

        '資格取得年月
        Dim cell_GetLicenseDay As New DataGridViewComboBoxCell
        ' Rows 32 and 33 share the same heading comment but differ: row 32 is a combo bound to
        ' mLicenceMaster, row 33 a free text cell.
        cell_GetLicenseDay.DataSource = mLicenceMaster
        cell_GetLicenseDay.ValueMember = "Code"
        cell_GetLicenseDay.DisplayMember = "Text"
        PersonInfoDGV(2, 32) = cell_GetLicenseDay
        cell_GetLicenseDay.ReadOnly = False

        '資格取得年月
        Dim cell_GetLicenseDate As New DataGridViewTextBoxCell
        cell_GetLicenseDate.MaxInputLength = 11
        PersonInfoDGV(2, 33) = cell_GetLicenseDate
        cell_GetLicenseDate.ReadOnly = False

        '事由コード
        Dim cell_EditReason As New DataGridViewComboBoxCell
        ' Row 34 holds a Code from mEditReasonMaster.
        cell_EditReason.DataSource = mEditReasonMaster
        cell_EditReason.ValueMember = "Code"
        cell_EditReason.DisplayMember = "Text"
        PersonInfoDGV(2, 34) = cell_EditReason
        cell_EditReason.ReadOnly = False

        '支部
        Dim cell_Branch As New DataGridViewTextBoxCell
        cell_Branch.MaxInputLength = 3
        ' Rows 35 to 39 are the ones hidden below when mGYobiFlg is False.
        PersonInfoDGV(2, 35) = cell_Branch
        cell_Branch.ReadOnly = False

        Dim cell_AddrA As New DataGridViewTextBoxCell
        cell_AddrA.MaxInputLength = 120
        PersonInfoDGV(2, 36) = cell_AddrA
        cell_AddrA.ReadOnly = False

        Dim cell_AddrA_1 As New DataGridViewTextBoxCell
        cell_AddrA_1.MaxInputLength = 120
        PersonInfoDGV(2, 37) = cell_AddrA_1
        cell_AddrA_1.ReadOnly = False

        Dim cell_AddrA_2 As New DataGridViewTextBoxCell
        cell_AddrA_2.MaxInputLength = 120
        PersonInfoDGV(2, 38) = cell_AddrA_2
        cell_AddrA_2.ReadOnly = False

        Dim cell_AddrA_3 As New DataGridViewTextBoxCell
        cell_AddrA_3.MaxInputLength = 120
        PersonInfoDGV(2, 39) = cell_AddrA_3
        cell_AddrA_3.ReadOnly = False


        'マスク処理
        If mGYobiFlg = False Then
            ' These rows are only hidden, not removed, so updateGetEditDetails still iterates over
            ' them and can report their changes.
            PersonInfoDGV.Rows(35).Visible = False
            PersonInfoDGV.Rows(36).Visible = False
            PersonInfoDGV.Rows(37).Visible = False
            PersonInfoDGV.Rows(38).Visible = False
            PersonInfoDGV.Rows(39).Visible = False
        End If

        'フォント変更
        colFont = GetFontFamilyForPersonal()
        defCellStyle = PersonInfoDGV.DefaultCellStyle
        ' Columns 1 and 2 of rows 4, 7, 18, 19, 24, 25, 27 and 29 get the personal font. Each cast
        ' throws unless that cell is a DataGridViewTextBoxCell, and in column 2 all eight rows are
        ' text cells set above.
        For iIndex As Integer = 1 To 2

            SetFontForPersonal(CType(PersonInfoDGV(iIndex, 4), DataGridViewTextBoxCell), colFont, defCellStyle)
            SetFontForPersonal(CType(PersonInfoDGV(iIndex, 18), DataGridViewTextBoxCell), colFont, defCellStyle)
            SetFontForPersonal(CType(PersonInfoDGV(iIndex, 19), DataGridViewTextBoxCell), colFont, defCellStyle)
            SetFontForPersonal(CType(PersonInfoDGV(iIndex, 24), DataGridViewTextBoxCell), colFont, defCellStyle)
            SetFontForPersonal(CType(PersonInfoDGV(iIndex, 25), DataGridViewTextBoxCell), colFont, defCellStyle)
            SetFontForPersonal(CType(PersonInfoDGV(iIndex, 27), DataGridViewTextBoxCell), colFont, defCellStyle)
            SetFontForPersonal(CType(PersonInfoDGV(iIndex, 29), DataGridViewTextBoxCell), colFont, defCellStyle)
            SetFontForPersonal(CType(PersonInfoDGV(iIndex, 7), DataGridViewTextBoxCell), colFont, defCellStyle)

        Next

        ' There is no False path. Failures here surface as exceptions to the caller.
        Return True

    End Function

End Class
