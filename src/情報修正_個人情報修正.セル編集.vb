' Shows and edits the grids of a personal-information correction form. showChangeInfoDGV resets
' every change-info row, then marks and fills the rows that match the loaded change records. It
' saves each row's loaded state in mChangeFlg, mChangeDay1 and mChangeDay2, so it must run before
' ChangeInfoDGV_CellEndEdit, which indexes those arrays by row. The person-grid CellEndEdit
' handler normalizes date rows and copies certain rows into text boxes, and both handlers color a
' cell as edited when it differs from its saved value. Because Option Compare Text is set, the =
' and <> string comparisons used for that coloring ignore letter case.
Option Compare Text
Option Strict Off

Imports Microsoft.VisualBasic.Compatibility
Imports Mirenia.AppGlobal
Imports Mirenia.CommonModule

Partial Public Class 情報修正_個人情報修正
    Inherits Mirenia.情報修正_Basis
#Region "定数・変数宣言"

    '各セルの背景色

#End Region

#Region "情報コントロール"

    ''' <summary>
    ''' データグリッドに項目欄作成後データの表示を行う
    ''' </summary>
    ''' <param name="wTable"></param>
    ''' <param name="bViewMode"></param>
    ''' <returns></returns>
    Private Function showChangeInfoDGV(ByVal wTable As DataTable, ByVal bViewMode As Boolean) As Boolean
        Dim wWorkStr As String = String.Empty
        Dim wWorkDate As Date = Nothing
        '=============
        '異動データ部
        '=============
        '異動データ行フラグ 
        ReDim mChangeFlg(ChangeInfoDGV.Rows.Count - 1)
        '異動データ異動届出日
        ReDim mChangeDay1(ChangeInfoDGV.Rows.Count - 1)
        '異動データ異動日
        ReDim mChangeDay2(ChangeInfoDGV.Rows.Count - 1)
        '項目欄の作成

        For n As Integer = 0 To ChangeInfoDGV.Rows.Count - 1
            ' The first pass clears every row to unselected with blank dates, so rows with no
            ' matching record show nothing. Columns 2 to 4 get their ReadOnly flag and back color
            ' from bViewMode, while column 8 always gets the read-only color.
            ChangeInfoDGV.Item(2, n).Value = False                '選択
            ChangeInfoDGV.Item(3, n).Value = String.Empty         '異動届出日
            ChangeInfoDGV.Item(4, n).Value = String.Empty         '異動日
            ChangeInfoDGV.Item(8, n).Value = String.Empty         '異動処理日
            ChangeInfoDGV.Item(2, n).ReadOnly = bViewMode
            ChangeInfoDGV.Item(3, n).ReadOnly = bViewMode
            ChangeInfoDGV.Item(4, n).ReadOnly = bViewMode

            If bViewMode Then
                ChangeInfoDGV.Item(2, n).Style.BackColor = Me.CELL_BACKCOLOR_READONLY
                ChangeInfoDGV.Item(3, n).Style.BackColor = Me.CELL_BACKCOLOR_READONLY
                ChangeInfoDGV.Item(4, n).Style.BackColor = Me.CELL_BACKCOLOR_READONLY
            Else
                ChangeInfoDGV.Item(2, n).Style.BackColor = Me.CELL_BACKCOLOR_NORMAL
                ChangeInfoDGV.Item(3, n).Style.BackColor = Me.CELL_BACKCOLOR_NORMAL
                ChangeInfoDGV.Item(4, n).Style.BackColor = Me.CELL_BACKCOLOR_NORMAL
            End If
            ChangeInfoDGV.Item(8, n).Style.BackColor = CELL_BACKCOLOR_READONLY

            ' These arrays hold the loaded state of each row. The edit handler compares against
            ' them to choose the edited or normal color, so they are reset here together with the
            ' cells.
            mChangeFlg(n) = False                                   'J異動データ行フラグ
            mChangeDay1(n) = String.Empty                           'J異動データ異動届出日
            mChangeDay2(n) = String.Empty                           'J異動データ異動日
        Next
        '異動データ表示
        For wr As Integer = 0 To wTable.Rows.Count - 1
            ' Each record fills the first grid row whose column 5 and column 6 text equal the
            ' record's reason kind and reason code. Exit For stops at that row, so one record
            ' fills at most one row. A later record that matches the same row overwrites it, and a
            ' record with no matching row is ignored.
            For n As Integer = 0 To ChangeInfoDGV.Rows.Count - 1

                '異動事由種別と異動事由コードが一致する行のみ処理
                If CStr(ChangeInfoDGV.Item(5, n).Value) = GetString(wTable.Rows(wr).Item("異動事由種別")) And CStr(ChangeInfoDGV.Item(6, n).Value) = GetString(wTable.Rows(wr).Item("異動事由コード")) Then
                    ChangeInfoDGV.Item(2, n).Value = True               '選択
                    mChangeFlg(n) = True                                'J異動データ行フラグ
                    '異動届出日処理
                    wWorkStr = GetString(wTable.Rows(wr).Item("異動届出日"), String.Empty)
                    ' A blank value stays blank, and a number of zero or below is shown as no
                    ' date. Only a positive value is converted for display.
                    If wWorkStr = String.Empty Then                                                 'ヌルの場合
                        ChangeInfoDGV.Item(3, n).Value = wWorkStr
                    ElseIf CInt(wWorkStr) <= 0 Then                                                 '0 値がゼロの場合
                        ChangeInfoDGV.Item(3, n).Value = String.Empty
                    Else
                        '値が数値の場合
                        wWorkStr = GetDateIntJP(wTable.Rows(wr).Item("異動届出日"))
                        ' The cell is cleared first, so it stays blank when the integer, formatted
                        ' with the mask 0000/00/00, is not a calendar date. For example, 12345678
                        ' becomes 1234/56/78, which fails on month 56. In that case the user is
                        ' told and the cell turns red.
                        ChangeInfoDGV.Item(3, n).Value = String.Empty
                        '値が有効日付になるか
                        If Format.TryParseDate(VB6.Format(GetInteger(wTable.Rows(wr).Item("異動届出日")), "0000/00/00"), wWorkDate) Then
                            ChangeInfoDGV.Item(3, n).Value = wWorkStr
                        Else
                            ShowInformationBox(Me, "異動情報の中に、暦上の日付以外の値を設定している異動届出日の設定があります。↓暦上の日付以外の値を設定している異動届出日を空欄で表示します。")
                            ChangeInfoDGV.Item(3, n).Style.BackColor = Color.Red
                        End If
                    End If
                    ' This stores wWorkStr as it stands after the branches above: blank, the raw
                    ' zero-or-below text, or the converted text. Later edits of column 3 are
                    ' compared against this stored value.
                    mChangeDay1(n) = wWorkStr                           'J異動データ異動届出日
                    '異動日
                    wWorkStr = GetString(wTable.Rows(wr).Item("異動日"), String.Empty)
                    ' This follows the same steps as the filing date, but for column 4 and
                    ' mChangeDay2.
                    If wWorkStr = String.Empty Then                                                 'ヌルの場合
                        ChangeInfoDGV.Item(4, n).Value = wWorkStr
                    ElseIf CInt(wWorkStr) <= 0 Then                                                 '0 値がゼロの場合
                        ChangeInfoDGV.Item(4, n).Value = String.Empty
                    Else
                        '値が数値の場合
                        wWorkStr = GetDateIntJP(wTable.Rows(wr).Item("異動日"))
                        ChangeInfoDGV.Item(4, n).Value = String.Empty
                        '値が有効日付になるか
                        If Format.TryParseDate(VB6.Format(GetInteger(wTable.Rows(wr).Item("異動日")), "0000/00/00"), wWorkDate) Then
                            ChangeInfoDGV.Item(4, n).Value = wWorkStr
                        Else
                            ShowInformationBox(Me, "異動情報の中に、暦上の日付以外の値を設定している異動日の設定があります。↓暦上の日付以外の値を設定している異動日を空欄で表示します。")
                            ChangeInfoDGV.Item(4, n).Style.BackColor = Color.Red
                        End If
                    End If
                    mChangeDay2(n) = wWorkStr
                    '異動処理日
                    wWorkStr = GetString(wTable.Rows(wr).Item("異動処理日"), String.Empty)
                    ' The processing date has no validity check and is only shown. It is kept in
                    ' no array because the edit handler never compares column 8.
                    If wWorkStr = String.Empty Then
                        ChangeInfoDGV.Item(8, n).Value = wWorkStr
                    Else
                        'ＳＱＬ日付を和暦表示に変換後、データグリッドへ該当行へ表示
                        ChangeInfoDGV.Item(8, n).Value = Format.ToJP(wTable.Rows(wr).Item("異動処理日"), SETTLED_FORMAT, EraNameTextKind.NORMAL)
                    End If

                    Exit For
                End If
            Next
        Next
        ' Every path reaches this line, so the function always returns True.
        Return True
    End Function

    ''' <summary>
    ''' DataGridView編集可能なコンボボックス・リストのEditで編集した際に発生します.
    ''' </summary>
    ''' <param name="sender">イベント発行オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub PersonInfoDGV_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PersonInfoDGV.CellEndEdit, ChangePersonDGV.CellEndEdit

        '-------------------------------------------------------------------------------
        '   MEMO:値が変更されてもSelectedIndexChangedイベントは発生されません
        '-------------------------------------------------------------------------------
        '編集のためにControlが表示されるときに一度ハンドラを削除します
        If Me.mDataGridViewComboBox_evt IsNot Nothing Then
            ' Detaching the handler and clearing the reference stops the list-division prompt from
            ' running for this editing control after editing ends.
            RemoveHandler Me.mDataGridViewComboBox_evt.SelectedIndexChanged, AddressOf mDataGridViewComboBox_evt_SelectedIndexChanged
            Me.mDataGridViewComboBox_evt = Nothing
        End If

        '選択記号列（2列目）で一行目をセットしたときでのチェック


        '個人情報修正画面における選択記号列（2列目）で3行目をセットしたときでのチェック

        Dim wWorkStr As String = String.Empty '出力値
        Dim wWorkdate As Date = Nothing
        Dim ii As Integer                        '処理ループ№

        Dim workst As String

        ' These are the date cells: column 2 of PersonInfoDGV rows 2, 5, 8, 20, 21 and 33, and of
        ' ChangePersonDGV row 0. And binds tighter than Or, so each line is a complete condition.
        ' The grid is chosen by ActiveControl.Name, not by sender.
        If e.ColumnIndex = 2 And e.RowIndex = 2 And Me.ActiveControl.Name = "PersonInfoDGV" Or
           e.ColumnIndex = 2 And e.RowIndex = 5 And Me.ActiveControl.Name = "PersonInfoDGV" Or
           e.ColumnIndex = 2 And e.RowIndex = 8 And Me.ActiveControl.Name = "PersonInfoDGV" Or
           e.ColumnIndex = 2 And e.RowIndex = 20 And Me.ActiveControl.Name = "PersonInfoDGV" Or
           e.ColumnIndex = 2 And e.RowIndex = 21 And Me.ActiveControl.Name = "PersonInfoDGV" Or
           e.ColumnIndex = 2 And e.RowIndex = 0 And Me.ActiveControl.Name = "ChangePersonDGV" Or
           e.ColumnIndex = 2 And e.RowIndex = 33 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            If Me.ActiveControl.Name = "PersonInfoDGV" Then
                ' The value is trimmed first. If it parses as a date it is rewritten through
                ' ActionDateControlLostFocus, and if it does not parse but IsMatchDate accepts it,
                ' the text goes through the same call. Text that passes neither check is left
                ' trimmed as typed.
                PersonInfoDGV.Item(2, e.RowIndex).Value = Trim(PersonInfoDGV.Item(2, e.RowIndex).Value)
                wWorkStr = PersonInfoDGV.Item(2, e.RowIndex).Value
                If Format.TryParseDate(wWorkStr, wWorkdate) Then
                    PersonInfoDGV.Item(2, e.RowIndex).Value = Format.ActionDateControlLostFocus(CStr(wWorkdate))
                Else
                    If wWorkStr.Length > 0 Then
                        If Format.IsMatchDate(wWorkStr) Then
                            PersonInfoDGV.Item(2, e.RowIndex).Value = Format.ActionDateControlLostFocus(wWorkStr)
                        End If
                    End If
                End If
            ElseIf Me.ActiveControl.Name = "ChangePersonDGV" Then
                ' This applies the same trim and date normalization to ChangePersonDGV row 0.
                ChangePersonDGV.Item(2, e.RowIndex).Value = Trim(ChangePersonDGV.Item(2, e.RowIndex).Value)
                wWorkStr = ChangePersonDGV.Item(2, e.RowIndex).Value
                If Format.TryParseDate(wWorkStr, wWorkdate) Then
                    ChangePersonDGV.Item(2, e.RowIndex).Value = Format.ActionDateControlLostFocus(CStr(wWorkdate))
                Else
                    If wWorkStr.Length > 0 Then
                        If Format.IsMatchDate(wWorkStr) Then
                            ChangePersonDGV.Item(2, e.RowIndex).Value = Format.ActionDateControlLostFocus(wWorkStr)
                        End If
                    End If
                End If
            End If

        End If

        If e.ColumnIndex = 2 And e.RowIndex = 0 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            ' Row 0 of the person grid is copied into PersonNoTextbox as it stands.
            PersonNoTextbox.Text = PersonInfoDGV.Item(2, 0).Value

        End If

        'レコード名簿区分を取得しコンボボックスのインデックス№を切り替える 
        If e.ColumnIndex = 2 And e.RowIndex = 1 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            workst = PersonInfoDGV(2, 1).Value
            ' The first combo item whose Code equals row 1's text is selected. If no item matches,
            ' SelectedIndex is left as it was.
            For ii = 0 To NameListDivideCombobox.Items.Count - 1
                If CType(NameListDivideCombobox.Items(ii), CodeItemString).Code.Equals(workst) Then
                    NameListDivideCombobox.SelectedIndex = ii
                    Exit For
                End If
            Next
        End If

        '抽出ID確定
        If e.ColumnIndex = 2 And e.RowIndex = 2 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            ' The ID box is cleared and then filled from the first mExeDateIDMaster row whose Text
            ' date equals the date in ExecuteDayCombo, not the edited cell. That code goes through
            ' appliBarCodeFormat with 5. If the combo text does not parse, or no row matches, the
            ' box stays empty.
            Dim iExecuteDayCombo As Date = Nothing
            '初期化
            ExeDateIDTextbox.Text = String.Empty
            workst = ExecuteDayCombo.Text
            If Format.TryParseDate(workst, iExecuteDayCombo) Then
                For i As Integer = 0 To mExeDateIDMaster.Rows.Count - 1
                    If GetDate(mExeDateIDMaster.Rows(i).Item("Text")).Date = iExecuteDayCombo.Date Then
                        ExeDateIDTextbox.Text = GetString(mExeDateIDMaster.Rows(i).Item("Code"))
                        ExeDateIDTextbox.Text = appliBarCodeFormat(ExeDateIDTextbox.Text, 5)
                        Exit For
                    End If
                Next
            End If
        End If

        '投票所コード確定
        If e.ColumnIndex = 2 And e.RowIndex = 9 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            ' The text is left-padded with zeros to PlacePollsCode characters, so a width of 3
            ' turns 7 into 007. PadLeft never shortens longer text.
            TxtPollsCode.Text = PersonInfoDGV.Item(2, 9).Value
            TxtPollsCode.Text = TxtPollsCode.Text.PadLeft(AppGlobal.System.PlacePollsCode, "0"c)

            workst = PersonInfoDGV(2, 9).Value

        End If

        'ＩＤの桁合わせ
        '冊
        If e.ColumnIndex = 2 And e.RowIndex = 12 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            ' Rows 12, 13 and 14 feed the book, page and line boxes. Each goes through
            ' appliBarCodeFormat with its own second argument: 1, 2 or 3.
            ListBookTextbox.Text = PersonInfoDGV.Item(2, 12).Value
            ListBookTextbox.Text = appliBarCodeFormat(ListBookTextbox.Text, 1)
        End If
        '頁
        If e.ColumnIndex = 2 And e.RowIndex = 13 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            ListPageTextbox.Text = PersonInfoDGV.Item(2, 13).Value
            ListPageTextbox.Text = appliBarCodeFormat(ListPageTextbox.Text, 2)
        End If
        '行
        If e.ColumnIndex = 2 And e.RowIndex = 14 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            ListLineTextbox.Text = PersonInfoDGV.Item(2, 14).Value
            ListLineTextbox.Text = appliBarCodeFormat(ListLineTextbox.Text, 3)
        End If
        '性別コードの変更をすぐに反映させる
        If e.ColumnIndex = 2 And e.RowIndex = 10 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            ' Row 10 goes through appliBarCodeFormat with 4 before it appears in SexCodeTextbox.
            SexCodeTextbox.Text = PersonInfoDGV.Item(2, 10).Value

            workst = PersonInfoDGV(2, 10).Value
            SexCodeTextbox.Text = appliBarCodeFormat(SexCodeTextbox.Text, 4)
        End If

        '氏名カナ
        If e.ColumnIndex = 2 And e.RowIndex = 3 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            ' Row 3 is copied unchanged, with no formatting.
            NameKanaTextbox.Text = PersonInfoDGV.Item(2, 3).Value
        End If

        '生年月日 
        If e.ColumnIndex = 2 And e.RowIndex = 5 And Me.ActiveControl.Name = "PersonInfoDGV" Then
            ' Row 5 is also a date row, so the box receives the text already normalized above.
            BirthdayTextBox.Text = PersonInfoDGV.Item(2, 5).Value
        End If

        '変更されたときの背景色を反映

        If Me.ActiveControl.Name = "PersonInfoDGV" Then

            ' The loop only finds e.RowIndex. Column 1 holds the value compared against: column 2
            ' turns the edited color when the two differ and the normal color when they are equal,
            ' and with Option Compare Text a difference only in case counts as equal.
            For ii = 0 To PersonInfoDGV.RowCount - 1
                If e.RowIndex = ii Then
                    Dim dtflg As String
                    Dim dtcnt As String

                    dtflg = Me.PersonInfoDGV.Item(1, ii).Value
                    dtcnt = Me.PersonInfoDGV.Item(2, ii).Value
                    If dtflg <> dtcnt Then
                        PersonInfoDGV.Item(2, ii).Style.BackColor = CELL_BACKCOLOR_EDITED
                    Else
                        PersonInfoDGV.Item(2, ii).Style.BackColor = CELL_BACKCOLOR_NORMAL
                    End If
                    Exit For
                End If
            Next
        ElseIf Me.ActiveControl.Name = "ChangePersonDGV" Then
            ' This uses the same column 1 against column 2 coloring for ChangePersonDGV.
            For ii = 0 To ChangePersonDGV.RowCount - 1
                If e.RowIndex = ii Then
                    Dim dtflg As String
                    Dim dtcnt As String
                    dtflg = ChangePersonDGV.Item(1, ii).Value
                    dtcnt = ChangePersonDGV.Item(2, ii).Value
                    If dtflg <> dtcnt Then
                        ChangePersonDGV.Item(2, ii).Style.BackColor = CELL_BACKCOLOR_EDITED
                    Else
                        ChangePersonDGV.Item(2, ii).Style.BackColor = CELL_BACKCOLOR_NORMAL
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 異動 DataGridView編集可能なコンボボックス・リストのEditで編集が確定した際に発生します.
    ''' </summary>
    ''' <param name="sender">イベント発行オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub ChangeInfoDGV_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ChangeInfoDGV.CellEndEdit
        Dim workst As String = String.Empty '出力値
        Dim wWorkdate As Date = Nothing
        Dim wCheckValue As Boolean = False
        Dim i As Integer                        '処理ループ№
        Dim dtflg As String, dtcnt As String
        ' Date columns 3 and 4 are trimmed and normalized the same way as the person-grid date
        ' cells.
        If e.ColumnIndex = 3 Or e.ColumnIndex = 4 Then
            Me.ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Value = Trim(ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Value)
            workst = Me.ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Value
            If Format.TryParseDate(workst, wWorkdate) Then
                ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Value = Format.ActionDateControlLostFocus(CStr(wWorkdate))
            Else
                If workst.Length > 0 Then
                    If Format.IsMatchDate(workst) Then
                        ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Value = Format.ActionDateControlLostFocus(workst)
                    End If
                End If
            End If
        End If

        '選択が外されていれば変更内容に関わらず選択をオフに
        If e.ColumnIndex = 3 Or e.ColumnIndex = 4 Then
            ' After a date edit, the check in column 2 follows the dates. It is set when either
            ' date is non-blank and cleared when both are blank, then colored edited if it differs
            ' from the loaded mChangeFlg value.
            If CStr(Me.ChangeInfoDGV.Item(3, e.RowIndex).Value) = String.Empty _
                    And CStr(Me.ChangeInfoDGV.Item(4, e.RowIndex).Value) = String.Empty Then
                ChangeInfoDGV.Item(2, e.RowIndex).Value = False                          '選択
            Else
                ChangeInfoDGV.Item(2, e.RowIndex).Value = True                           '選択
            End If
            wCheckValue = CBool(Me.ChangeInfoDGV.Item(2, e.RowIndex).Value)             '選択記号  
            If wCheckValue <> mChangeFlg(e.RowIndex) Then
                ChangeInfoDGV.Item(2, e.RowIndex).Style.BackColor = CELL_BACKCOLOR_EDITED
            Else
                ChangeInfoDGV.Item(2, e.RowIndex).Style.BackColor = CELL_BACKCOLOR_NORMAL
            End If
        End If
        ' The loop only finds the edited row. The edited column is then compared with its loaded
        ' state: column 2 with mChangeFlg, column 3 with mChangeDay1 and column 4 with
        ' mChangeDay2. The arrays are sized by showChangeInfoDGV, so that method must have run for
        ' the current rows.
        For i = 0 To ChangeInfoDGV.RowCount - 1
            If e.RowIndex = i Then
                If e.ColumnIndex = 2 Then

                    wCheckValue = CBool(ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Value)             '選択記号
                    If wCheckValue <> mChangeFlg(i) Then
                        ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = CELL_BACKCOLOR_EDITED
                    Else
                        ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = CELL_BACKCOLOR_NORMAL
                    End If
                ElseIf e.ColumnIndex = 3 Then
                    dtflg = ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Value        '異動届出日
                    dtcnt = mChangeDay1(i)                                             'J異動データ異動届出日
                    If dtflg <> dtcnt Then
                        ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = CELL_BACKCOLOR_EDITED
                    Else
                        ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = CELL_BACKCOLOR_NORMAL
                    End If
                ElseIf e.ColumnIndex = 4 Then
                    dtflg = ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Value       '異動日
                    dtcnt = mChangeDay2(i)                                            'J異動データ異動日

                    If dtflg <> dtcnt Then
                        ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = CELL_BACKCOLOR_EDITED
                    Else
                        ChangeInfoDGV.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = CELL_BACKCOLOR_NORMAL
                    End If
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' 名簿区分の変更があれば警告を表示し、変更された場合は選管設定部分をクリアします
    ''' </summary>
    Private Sub mDataGridViewComboBox_evt_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' An unchanged value returns at once, and a declined prompt restores the stored value. An
        ' accepted change stores the new key, sorts ChangeInfoDGV by column 5 ascending and resets
        ' its row count to mChangeInfoDGV_ZK_Row. It then reloads the grid with
        ' initChangeInfoDGV_Senk, passing the new key.
        Dim ctrl As DataGridViewComboBoxEditingControl = CType(sender, DataGridViewComboBoxEditingControl)

        '名簿区分が変更されていなければ処理しません
        If ctrl.SelectedValue.ToString() = mtempKeyListDivide Then Exit Sub

        '処理を続行するか訊ねて、選択がNoならコントロールの選択を退避値に戻し、処理を終了します
        If Me.ShowQuestionBox(Me, "名簿区分の変更により、異動情報の選管設定部分はクリアされます。↓変更を反映しますか？", True) = False Then
            ' Setting SelectedValue back can raise this event again. That call ends at the first
            ' check, because the value then equals mtempKeyListDivide.
            ctrl.SelectedValue = mtempKeyListDivide
            Exit Sub
        End If

        '選択内容を名簿区分テンポラリ変数に退避
        mtempKeyListDivide = ctrl.SelectedValue.ToString()

        '念のため並び順をキーフィールド（異動事由種別）のデフォルト順に戻します
        ChangeInfoDGV.Sort(ChangeInfoDGV.Columns(5), System.ComponentModel.ListSortDirection.Ascending)
        '異動データグリッドビュー行数の初期化
        ChangeInfoDGV.RowCount = mChangeInfoDGV_ZK_Row

        '異動データ表示（名簿区分と一致しないものは全てスキップされます）
        If initChangeInfoDGV_Senk(mtempKeyListDivide) = False Then Exit Sub
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Only selecting the first tab does anything here, making TabPage1 visible. Selecting any
        ' other tab leaves everything unchanged.
        If TabControl1.SelectedIndex = 0 Then
            Me.TabPage1.Visible = True
        End If
    End Sub

#End Region
    
End Class
