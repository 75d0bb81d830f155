' Handles the address part of the facility form: finding postal codes from a typed address,
' validating a typed postal code, guarding district changes, and moving focus with Enter. The
' postal lookup splits the address in two steps. getPrefectureName runs first, then getCityName
' works on what is left, and each piece found becomes a LIKE condition on the KEN_add table. A
' failed query runs again when the error carries a database index and SwitchAliveDatabase is
' answered Yes. The district combo depends on DropDown running before SelectionChangeCommitted,
' because the code saved in mSav_districtCode is the value that the commit compares against and
' restores.
Option Compare Text

Imports System.Data.OleDb
Imports ExcelCreator
Imports System.Runtime.InteropServices.Marshal
Imports ExcelCreator.XlsxWorkBook
Imports ExcelCreator.XlsxCell
Imports Mirenia.DBPermission

Partial Public Class 施設一覧
    Inherits FormBasis

#Region " 施設対象列挙 "

    ''' <summary>施設の対象列挙</summary>
    Public Enum TargetKind
        ALL = 0
        ONLY_DOMESTIC = 1
        ONLY_ABLOAD = 2
        ONLY_DELIVERY = 3
    End Enum

#End Region

#Region " コントロール "

#End Region

#Region " メンバー変数 "

    ''' <summary>参照中の地区です。地区コンボ使用時に参照します。</summary>
    Private mSav_districtCode As String

#End Region

#Region " イベントハンドラー "

    ''' <summary>
    ''' Builds a query from the address text and collects formatted postal entries. It opens the
    ''' 郵便番号検索 dialog only if at least one entry was found; an empty input or no match shows a
    ''' message and returns focus to the address box.
    ''' </summary>
    Private Sub PostSelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PostSelectButton.Click

        '郵便番号一覧を格納する list
        Dim addressList As New ArrayList
        '入力されている住所文字列を取得
        Dim stPrefAndCities As String = AddressOneTextbox.Text.Trim
        '入力されているか？
        If String.IsNullOrEmpty(stPrefAndCities) Then
            '未入力の場合、入力するように促す
            Me.ShowInformationBox(Me, "住所を入力してください。")
            AddressOneTextbox.Select()
            Exit Sub
        End If

        Dim strSql As String
        Dim strWhereQuery As String
        Dim intDatabaseIndex As Integer

        '----- 検索クエリの作成 -----
        strSql = String.Empty
        '都道府県名の分割
        Dim strAddress As String = AddressOneTextbox.Text
        Dim strPrefecture As String = Nothing
        Dim strCity As String = Nothing
        Dim strOther As String = Nothing

        strWhereQuery = String.Empty
        ' strAddress is passed as both the input and the remainder output, so on success it is
        ' replaced by the text after the prefecture. For example, "東京都千代田区丸の内" becomes "千代田区丸の内".
        ' On failure it is left unchanged.
        If getPrefectureName(strAddress, strPrefecture, strAddress) = True Then
            If strWhereQuery.Length > 0 Then strWhereQuery &= " AND "
            strWhereQuery &= "[f7] LIKE " & GetSqlOutWild(strPrefecture, 0)
        End If
        ' If no city is found, strOther holds the whole remaining address, so that text is still
        ' matched against the town column [f9].
        If getCityName(strAddress, strCity, strOther) = True Then
            If strWhereQuery.Length > 0 Then strWhereQuery &= " AND "
            strWhereQuery &= "[f8] LIKE " & GetSqlOutWild(strCity, -1)
        End If
        If strOther.Length > 0 Then
            If strWhereQuery.Length > 0 Then strWhereQuery &= " AND "
            strWhereQuery &= "[f9] LIKE " & GetSqlOutWild(strOther, -1)
        End If

        'Where構文が含まれているか判定
        If strWhereQuery.Length < 1 Then strWhereQuery = "[ID] IS NULL"
        strSql = "SELECT DISTINCT " _
                    & "[f3]AS[郵便番号]," _
                    & "([f7]+[f8])AS[自治体名]," _
                    & "[f9]AS[町域名] " _
                & "FROM [KEN_add]"

        strSql &= " WHERE " & strWhereQuery
        strSql &= " ORDER BY [f3] ASC;"

        '検索結果格納用データテーブル
        Dim dtFacilitiesList As DataTable

        ' Each pass resets the database index. Only a MessageDialogErrorException sets it, so any
        ' other outcome leaves the loop after one pass.
        Do
            intDatabaseIndex = Integer.MinValue
            dtFacilitiesList = Nothing

            Try

                dtFacilitiesList = AppGlobal.DB.GetDataTable(strSql)

                '直前に追加した郵便番号（重複除外用）
                Dim strLastZipCode As String = String.Empty
                ' Rows come sorted by [f3], so rows with the same postal code are adjacent.
                ' Comparing with the last added entry drops only back-to-back identical strings,
                ' which can appear after trimming even though the query uses DISTINCT.
                For intCnt01 As Integer = 0 To dtFacilitiesList.Rows.Count - 1

                    '郵便番号、自治体名、町域名データを取得
                    Dim strWorkZipCode As String = String.Empty

                    Dim strZIPCode As String = GetString(dtFacilitiesList.Rows(intCnt01)("郵便番号")).Trim

                    ' Only 7-character codes are formatted; other rows produce an empty string and
                    ' are skipped. For example, "1000005" becomes "100-0005  " followed by the
                    ' municipality and town names.
                    If strZIPCode.Length = 7 Then
                        strWorkZipCode = _
                            strZIPCode.Substring(0, 3) & "-" & _
                            strZIPCode.Substring(3, 4) & "  " & _
                            GetString(dtFacilitiesList.Rows(intCnt01)("自治体名")).Trim & _
                            GetString(dtFacilitiesList.Rows(intCnt01)("町域名")).Trim
                    End If

                    'データ行が作成できていれば、一覧に追加
                    If strWorkZipCode.Length > 0 And Not strLastZipCode.Equals(strWorkZipCode) Then
                        addressList.Add(strWorkZipCode)
                        strLastZipCode = strWorkZipCode
                    End If
                Next
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "郵便番号の検索中にエラーが発生しました。", ex, strSql)
                If (TypeOf (ex) Is MessageDialogErrorException) Then
                    intDatabaseIndex = DirectCast(ex, MessageDialogErrorException).DatabaseIndex
                End If
            Finally
                'メモリの開放
                If Not dtFacilitiesList Is Nothing Then
                    dtFacilitiesList.Dispose()
                    dtFacilitiesList = Nothing
                End If
            End Try
            ' The same SQL is retried only when the failed database index is known and the user
            ' agrees to switch.
            If intDatabaseIndex = Integer.MinValue Then Exit Do
            If SwitchAliveDatabase(intDatabaseIndex) <> DialogResult.Yes Then Exit Do
            ' Entries added before the failure are cleared so the retry does not list them twice.
            addressList.Clear()
        Loop
        ' The list only decides whether any postal code exists; the dialog itself receives the
        ' trimmed input text and the controls to work with.
        If addressList.Count < 1 Then
            Me.ShowInformationBox(Me, "指定された住所に対応する郵便番号を取得できませんでした。")
            AddressOneTextbox.Select()
            Return
        End If
        '郵便番号を取得するダイアログを呼び出す
        Dim frm As 郵便番号検索 = New 郵便番号検索(stPrefAndCities, AddressOneTextbox, AddressTwoTextbox, ZIPCodeOneTextboxNumberOnly, ZIPCodeTwoTextboxNumberOnly, AddressSelectButton, AddressOneTextbox)
        frm.ShowDialog(Me)
        '（フォームを破棄）
        If frm.IsDisposed = False Then frm.Dispose()
        frm = Nothing

        AddressOneTextbox.Select()
        ' After the dialog closes, the caret is placed at the end of the address text.
        AddressOneTextbox.Select(AddressOneTextbox.Text.Length, 0)

    End Sub

    '編集中設定ハンドラ
    Private Sub DistrictCombobox_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DistrictCombobox.DropDown

        'ドロップダウン開始時、現在選択中の地区コードを記憶
        If DistrictCombobox.Text <> String.Empty Then
            ' Records the code that is selected before the user picks a new item. An empty combo
            ' leaves the previous value in place.
            mSav_districtCode = DirectCast(DistrictCombobox.SelectedItem, CodeItemString).Code
        End If

    End Sub
    Private Sub DistrictCombobox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DistrictCombobox.SelectionChangeCommitted

        ' The form is marked as edited even if the user later cancels and the selection is
        ' restored.
        mIsEdit = True

        '条件 : コンボ選択後の値が異なっていて、かつ、有効な地区コードで、施設コードに数値が入っている場合
        '動作 : メッセージを表示し、状況により、施設コードをクリアする
        '備考 : （キャンセル時には値を戻す）
        Dim curDistrictCode As String = DirectCast(DistrictCombobox.SelectedItem, CodeItemString).Code
        ' mSav_districtCode starts as Nothing, and VB's = treats Nothing as equal to an empty
        ' string. So no question is asked until a district has been saved at drop-down, or when
        ' the home code box is blank.
        If Not curDistrictCode = mSav_districtCode And Not mSav_districtCode = String.Empty And Not HomeCodeTextbox.Text.Trim = String.Empty Then
            If Me.ShowQuestionBox(Me, "地区を変更すると、編集中の施設番号はクリアされます。地区を変更しますか？", False) Then
                HomeCodeTextbox.Text = String.Empty
            Else
                '選択項目を元の値に戻す処理
                For x As Integer = 0 To DistrictCombobox.Items.Count - 1
                    If mSav_districtCode.Equals(DirectCast(DistrictCombobox.Items(x), CodeItemString).Code) Then
                        ' Setting SelectedIndex from code does not raise SelectionChangeCommitted,
                        ' so restoring the old district does not run this check again.
                        DistrictCombobox.SelectedIndex = x
                        Exit For
                    End If
                Next
            End If
        End If

    End Sub
    Private Sub HomeDivideCombobox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HomeDivideCombobox.SelectionChangeCommitted

        mIsEdit = True

    End Sub

#End Region

#Region " メソッド "

    ''' <summary>
    ''' 入力された郵便番号を検証して使用する形式にフォーマット
    ''' </summary>
    ''' <returns>検証を通った郵便番号／入力が不適切な場合は親コントロールにメッセージを出力し String.Empty を返す</returns>
    Private Function getInputZip() As String

        Dim stZipCode As String = Nothing
        Dim intParsed1 As Integer
        Dim intParsed2 As Integer

        '前半
        stZipCode = ZIPCodeOneTextboxNumberOnly.Text.Trim
        ' The first part is required, but the second part below is optional.
        If stZipCode.Length < 1 Then
            Me.ShowInformationBox(Me, "郵便番号を入力してください。")
            ZIPCodeOneTextboxNumberOnly.Select()
            Return String.Empty
        End If

        intParsed1 = Integer.MinValue
        ' Only exactly 3 characters are parsed. Any other length, or a failed parse, leaves
        ' MinValue, which the range check rejects.
        If stZipCode.Length = 3 Then
            If Not AppGlobal.Format.TryParseInteger(stZipCode, intParsed1) Then intParsed1 = Integer.MinValue
        End If
        If intParsed1 < 0 Or intParsed1 > 999 Then
            Me.ShowInformationBox(Me, "郵便番号に使用できない値が設定されています。")
            ZIPCodeOneTextboxNumberOnly.Select()
            Return String.Empty
        End If
        ' Padding keeps leading zeros lost by the integer parse, for example "012" parses to 12
        ' and is written back as "012".
        getInputZip = intParsed1.ToString.PadLeft(3, "0"c)

        '後半
        stZipCode = ZIPCodeTwoTextboxNumberOnly.Text.Trim
        ' The result is 3 digits when the second box is empty and 7 digits otherwise. Every
        ' rejection returns String.Empty after showing a message.
        If stZipCode.Length > 0 Then
            intParsed2 = Integer.MinValue
            If stZipCode.Length <= 4 Then
                If Not AppGlobal.Format.TryParseInteger(stZipCode, intParsed2) Then intParsed2 = Integer.MinValue
            End If
            If intParsed2 < 0 Or intParsed2 > 9999 Then
                Me.ShowInformationBox(Me, "郵便番号に使用できない値が設定されています。")
                ZIPCodeTwoTextboxNumberOnly.Select()
                Return String.Empty
            End If
            ' Up to 4 characters are accepted and padded, so "5" becomes "0005".
            getInputZip &= intParsed2.ToString.PadLeft(4, "0"c)
        End If

    End Function


    ''' <summary>
    ''' 自治体名を取得する
    ''' </summary>
    ''' <param name="strAddress">自治体を分割する住所</param>
    ''' <param name="strCity">自治体名の受け取り変数</param>
    ''' <param name="strOther">自治体名以降の文字列の受け取り変数</param>
    ''' <returns>取得できたか</returns>
    ''' <remarks>
    ''' strCity に 自治体名 or strAddressの入力値 が代入されます
    ''' strOther に strAddressの入力値 or 自治体名を除去した字句が代入されます
    ''' </remarks>
    Private Function getCityName( _
                    ByRef strAddress As String, _
                    ByRef strCity As String, _
                    ByRef strOther As String) As Boolean

        Const CITY_SPLITS As String = "区市町村"
        Dim stAddress As String

        '文字列が設定されていない or 有効な文字数でない場合は終了
        strCity = strAddress
        ' Both outputs start as the input, so a False result hands the caller the unsplit address.
        strOther = strAddress
        If strAddress Is Nothing Then Return False
        stAddress = strAddress.Trim
        ' Strings shorter than 2 characters cannot hold a name plus a suffix.
        If stAddress.Length < 2 Then Return False

        Dim chrCitySplit As Char = ChrW(0)
        Dim intPos As Integer = Integer.MinValue

        For intCntSplit As Integer = 0 To CITY_SPLITS.Length - 1
            Select Case intCntSplit
                Case 0 : chrCitySplit = "区"c
                Case 1 : chrCitySplit = "市"c
                Case 2 : chrCitySplit = "町"c
                Case Else
                    chrCitySplit = "村"c
            End Select

            ' The search starts at index 1, so a suffix character in the first position is
            ' ignored. For example, "市川市八幡" splits after the second 市 into "市川市" and "八幡". Because
            ' 区 is tried first, "横浜市中区本町" gives "横浜市中区" and "本町".
            intPos = stAddress.IndexOf(chrCitySplit, 1)
            If intPos >= 1 Then
                strCity = stAddress.Substring(0, intPos + 1)
                strOther = stAddress.Substring(intPos + 1)
                Return True
            End If
        Next intCntSplit

        Return False

    End Function

    ''' <summary>
    ''' 都道府県名を取得する
    ''' </summary>
    ''' <param name="strAddress">都道府県名を分割する住所</param>
    ''' <param name="strPrefecture">都道府県名の受け取り変数</param>
    ''' <param name="strOther">都道府県名以降の文字列の受け取り変数</param>
    ''' <returns>取得できたか</returns>
    ''' <remarks>
    ''' strPrefecture に 都道府県名 or strAddressの入力値 が代入されます
    ''' strOther に strAddressの入力値 or 都道府県名を除去した字句が代入されます
    ''' </remarks>
    Private Function getPrefectureName( _
                ByRef strAddress As String, _
                ByRef strPrefecture As String, _
                ByRef strOther As String) As Boolean

        Dim stAddress As String

        '文字列が設定されていない or 有効な文字数でない場合は終了
        strPrefecture = strAddress
        ' Outputs default to the input so the caller sees the unsplit address when nothing
        ' matches.
        strOther = strAddress
        If strAddress Is Nothing Then Return False
        stAddress = strAddress.Trim
        ' The shortest prefecture form this code accepts is 3 characters, such as "千葉県".
        If stAddress.Length < 3 Then Return False

        Dim stWork As String = Nothing
        Dim intPos As Integer = Integer.MinValue

        For intCntPref As Integer = 0 To 3
            Select Case intCntPref
                Case 0 : stWork = "北海道"
                Case 1 : stWork = "東京都"
                Case 2 : stWork = "京都府"
                Case Else
                    stWork = "大阪府"
            End Select

            intPos = stAddress.IndexOf(stWork)
            ' These four names only count when they start the address.
            If intPos = 0 Then
                strPrefecture = stWork
                strOther = stAddress.Substring(stWork.Length)
                Return True
            End If
        Next intCntPref

        ' Other prefectures are recognised by 県 at index 2 or 3, which covers 2- or 3-character
        ' names plus 県. For example, "神奈川県横浜市" finds 県 at 3 and splits into "神奈川県" and "横浜市".
        intPos = stAddress.IndexOf("県"c, 2)
        If intPos = 2 Or intPos = 3 Then
            strPrefecture = stAddress.Substring(0, intPos + 1)
            strOther = stAddress.Substring(intPos + 1)
            Return True
        End If

        Return False

    End Function


#End Region

#Region " イベントハンドラー(キー入力) "

    ''' <summary>
    ''' パネル上でのキー入力ハンドラーです。
    ''' </summary>
    Private Sub PnlAddress_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        '郵便番号・住所・電話番号欄ではエンターキー押下で移動動作を行う
        If ZIPCodeOneTextboxNumberOnly.Focused Or ZIPCodeTwoTextboxNumberOnly.Focused Or AddressOneTextbox.Focused Or AddressTwoTextbox.Focused Or TelephoneNumberTextboxNumberOnly.Focused Or VoteManagerTextbox.Focused Or HonorificCombobox.Focused Then
            ' While the honorific combo has focus, any key moves focus to the first postal code
            ' box, before the Enter check.
            If HonorificCombobox.Focused Then
                ZIPCodeOneTextboxNumberOnly.Select()
                Return
            End If
            If e.KeyCode = Keys.Enter Then
                ' Only Shift on its own moves backwards; any other modifier combination moves
                ' forwards.
                Dim bolForward As Boolean = Not (e.Modifiers = Keys.Shift)
                ' Moves among tab-stop controls, including nested ones, and wraps at the ends.
                ' Marking the event handled stops further processing of the Enter key.
                Me.SelectNextControl(ActiveControl, bolForward, True, True, True)
                e.Handled = True
            End If
        End If

    End Sub

#End Region

End Class
