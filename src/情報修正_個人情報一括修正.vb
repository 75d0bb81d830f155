Option Compare Text
Imports System.ComponentModel
Imports System.Data.Common
Partial Public Class 情報修正_個人情報一括修正
    Inherits 情報修正_Basis

    ''' <summary>
    ''' Filled by stockMasterTable through the ByRef table parameter of GetMasterDataCodeItemString,
    ''' so its columns are the aliases Code, Text and Sort built there; the name-list combobox holds
    ''' the same rows as CodeItemString items.
    ''' </summary>
    Private mNameListMaster As DataTable                            '選択名簿区分格納用テーブル
    ''' <summary>
    ''' Also filled through GetMasterDataCodeItemString, but its combobox is a throwaway local in
    ''' stockMasterTable, so this table is the only result of that query the form keeps.
    ''' </summary>
    Private mExeDateIDMaster As DataTable                           '執行日ID格納用テーブル
    ''' <summary>
    ''' Has the columns Code, Text and Sort. NameListDivideCombobox_SelectedIndexChanged copies its
    ''' rows into the target combobox on every list-category change, and ReadButton_Click looks up
    ''' an attribute code in it to show the attribute's name.
    ''' </summary>
    Private mVotorAttrMaster As DataTable                           '選挙人属性マスタ格納用テーブル
    ''' <summary>
    ''' Holds the reference handed over by the constructor; ReadButton_Click passes it, together
    ''' with each fetched ledger table, to SearchVoterRefineWard.
    ''' </summary>
    Private mConstituencyMaster As Constituency = Nothing           '選挙人台帳格納用テーブル

    ''' <summary>
    ''' Set True by the constructor. Load greys the form and shows the wait cursor only when it is
    ''' True, and Shown does its loading and re-enables the form only when it is True, so the two
    ''' handlers must agree on it.
    ''' </summary>
    Private mEnabled As Boolean                                     'データベースオープン格納用フラグ
    ''' <summary>
    ''' Updated on every KeyDown in the grid; KeyUp reads it when V is released, to recognise Ctrl+V
    ''' as a paste.
    ''' </summary>
    Private f_Ctrl As Boolean = False                               'コントロールキー押下を識別するフラグ
    ''' <summary>
    ''' Set True by ReadButton_Click when at least one row is marked for update. Cleared after a
    ''' confirmed target change and after a successful registration. While it is True, changing the
    ''' target or closing the form asks first, with a stronger warning.
    ''' </summary>
    Private f_Edit As Boolean = False                               '編集中情報の有無を識別するフラグ
    ''' <summary>
    ''' removeOverlap appends each extra copy of a repeated number here. dgvCheck then paints the
    ''' grid rows whose number is in the list and empties it, so it holds values only during one
    ''' dgvCheck call.
    ''' </summary>
    Private doubleCountArray As New ArrayList                       '個人番号の重複を識別するためのリスト、ここだけではDatagridViewの宛名番号列に反映されないため
    ''' <summary>
    ''' Starts at -1, meaning no previous choice. TargetItemCombobox_SelectedIndexChanged compares
    ''' the new index with it to detect a real change, and restores it when the user declines to
    ''' discard the grid.
    ''' </summary>
    Private indexTargetItem As Integer = -1                         '対象項目コンボボックスの前回の選択状態を保持するための変数
    ''' <summary>
    ''' Set from the selected name-list item. Every SELECT, UPDATE and INSERT here uses it as the
    ''' 名簿区分 condition or value, written as a quoted string.
    ''' </summary>
    Private wKeyListDivide As String = String.Empty                 '現在選択している名簿区分のコードを格納するための変数
    ''' <summary>
    ''' True only while Ctrl+Alt holds the import button in its memo-clearing role (see
    ''' SetExecutionButton); BtnImportCSV_Click branches on it.
    ''' </summary>
    Private mMemoFlg As Boolean = False                             'メモ解除モードフラグ

    ''' <summary>
    ''' Keeps the ledger object passed by reference for later filtering. Raising mEnabled here is
    ''' what lets Load and Shown run their loading steps.
    ''' </summary>
    Public Sub New(ByRef mstConstituency As Constituency)

        ' この呼び出しはデザイナーによって必要とされます。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        mEnabled = True
        mConstituencyMaster = mstConstituency
    End Sub

    ''' <summary>
    ''' The form is disabled with a wait cursor here and re-enabled only at the end of Shown, so the
    ''' user cannot touch any control while the master tables and comboboxes load.
    ''' </summary>
    Private Sub 情報修正_個人情報一括修正_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        '各コントロールのパレット設定
        InitializeErrorBox(Me, AppGlobal.System)

        If mEnabled = True Then
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True
        End If

    End Sub

    ''' <summary>
    ''' Runs once the form is visible. clearControls must come first, because it calls
    ''' stockMasterTable, which fills the comboboxes and master tables that the later steps and the
    ''' name-list selection read. The fixed grid columns are created only here; later code only adds
    ''' or removes the dynamic ones.
    ''' </summary>
    Private Sub 情報修正_個人情報一括修正_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        If mEnabled = False Then
            Exit Sub
        End If

        'PrimPanel内のコントロールをクリアし、DtaGridView内を初期化
        clearControls()
        initializeDataGridView()

        '実行ボタン、対象項目のコンボボックスを操作不能に
        ExecuteDayCombo.Enabled = False
        TargetItemCombobox.Enabled = False
        PersonInfoDGV.Enabled = False
        ReadButton.Enabled = False
        EntryButton.Enabled = False
        BtnImportCSV.Enabled = False

        Dim wIndexC As Integer
        '選択名簿区分"投票区別"とする
        For wIndexC = 0 To NameListDivideCombobox.Items.Count - 1
            ' Setting SelectedIndex raises NameListDivideCombobox_SelectedIndexChanged, which
            ' builds the target list and sets wKeyListDivide. The loop does not stop at a match,
            ' so with several items of code "0" the last one is selected, and with none the list
            ' stays unselected.
            If DirectCast(NameListDivideCombobox.Items(wIndexC), CodeItemString).Code.Equals("0") = True Then
                NameListDivideCombobox.SelectedIndex = wIndexC
            End If
        Next wIndexC
        ' Mirrors Load; without these three lines the form would stay grey with the wait cursor.
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        Me.UseWaitCursor = False

    End Sub

    ''' <summary>
    ''' Clears each control in PrimPanel by trying casts in turn. The first DirectCast that does not
    ''' match throws, and the Catch then tries the combobox cast. A control matching none of the
    ''' types is left untouched, because the inner exception is swallowed.
    ''' </summary>
    Private Sub clearControls()
        Dim wIndexC As Integer
        For wIndexC = 0 To PrimPanel.Controls.Count - 1
            'コントロールタイプごとに写す
            Try
                DirectCast(PrimPanel.Controls(wIndexC), ControlBasisTextbox).Text = String.Empty
                DirectCast(PrimPanel.Controls(wIndexC), ControlBasisTextboxNumberOnly).Text = String.Empty
                DirectCast(PrimPanel.Controls(wIndexC), ControlBasisTextboxCodeOnly).Text = String.Empty
            Catch exButton As Exception
                Try
                    DirectCast(PrimPanel.Controls(wIndexC), ControlBasisCombobox).SelectedIndex = -1
                Catch exCombo As Exception
                End Try
            End Try
        Next wIndexC
        ' Emptied before stockMasterTable adds its items, so a second call does not leave
        ' duplicate entries.
        NameListDivideCombobox.Items.Clear()
        ExecuteDayCombo.Items.Clear()
        TargetItemCombobox.Items.Clear()

        stockMasterTable()
    End Sub

    ''' <summary>
    ''' Builds the fixed columns in a fixed order: the check box at index 0, then col_Num, col_Memo,
    ''' col_nKana, col_Birth and the hidden col_MDay. A paste writes fields into consecutive columns
    ''' starting at the selected one, which is why col_Memo sits directly after col_Num for the
    ''' two-field memo paste. changeColumns appends the dynamic columns after these.
    ''' </summary>
    Private Sub initializeDataGridView()
        '選択チェックボックス列を作成
        Dim checkBoxColumn As New DataGridViewCheckBoxColumn
        ' Must be the first column added, because the rest of the form reads and writes the check
        ' box as Cells(0), by index rather than by name.
        PersonInfoDGV.Columns.Add(checkBoxColumn)
        '"選択"という列ヘッダーをつける
        PersonInfoDGV.Columns(0).HeaderText = "選択"
        '選択チェックボックスをクリック不能にする（常時選択状態）
        PersonInfoDGV.Columns(0).ReadOnly = True
        '選択チェックボックスの背景色をグレーに
        PersonInfoDGV.Columns(0).DefaultCellStyle.BackColor = Color.DarkGray
        ' Both colours are set so a locked check box looks the same whether or not its cell is
        ' selected. ReadButton_Click overrides them per cell with white for the rows it marks for
        ' update.
        PersonInfoDGV.Columns(0).DefaultCellStyle.SelectionBackColor = Color.DarkGray

        '個人番号列を生成
        PersonInfoDGV.Columns.Add("col_Num", "宛名番号")
        '列ヘッダーのソート(平常時OFF)
        PersonInfoDGV.Columns("col_Num").SortMode = DataGridViewColumnSortMode.NotSortable

        'メモ列を生成（非表示）
        PersonInfoDGV.Columns.Add("col_Memo", "メモ")
        'デフォルト非表示
        'メモ選択時表示
        PersonInfoDGV.Columns("col_Memo").Visible = False
        '列ヘッダーのソート(平常時OFF)
        PersonInfoDGV.Columns("col_Memo").SortMode = DataGridViewColumnSortMode.NotSortable

        'カナ氏名列を生成
        PersonInfoDGV.Columns.Add("col_nKana", "カナ氏名")
        '列の幅を指定
        PersonInfoDGV.Columns("col_nKana").Width = 120
        'この項目は修正対象項目ではないため、クリック不能且つ背景を暗く
        PersonInfoDGV.Columns("col_nKana").ReadOnly = True
        PersonInfoDGV.Columns("col_nKana").DefaultCellStyle.BackColor = Color.LightGray
        PersonInfoDGV.Columns("col_nKana").DefaultCellStyle.SelectionBackColor = Color.LightGray
        '列ヘッダーのソート(平常時OFF)
        PersonInfoDGV.Columns("col_nKana").SortMode = DataGridViewColumnSortMode.NotSortable

        '生年月日列を生成
        PersonInfoDGV.Columns.Add("col_Birth", "生年月日")
        PersonInfoDGV.Columns("col_Birth").Width = 140
        'この項目は修正対象項目ではないため、クリック不能且つ背景を暗く
        PersonInfoDGV.Columns("col_Birth").ReadOnly = True
        PersonInfoDGV.Columns("col_Birth").DefaultCellStyle.BackColor = Color.LightGray
        PersonInfoDGV.Columns("col_Birth").DefaultCellStyle.SelectionBackColor = Color.LightGray
        '列ヘッダーのソート(平常時OFF)
        PersonInfoDGV.Columns("col_Birth").SortMode = DataGridViewColumnSortMode.NotSortable

        'MドットDay列を生成
        PersonInfoDGV.Columns.Add("col_MDay", "修正日")
        '列ヘッダーのソート(平常時OFF)
        PersonInfoDGV.Columns("col_MDay").SortMode = DataGridViewColumnSortMode.NotSortable
        '非表示とする
        PersonInfoDGV.Columns("col_MDay").Visible = False
        ' Applies a 12-point size to the whole grid while keeping its current font family.
        PersonInfoDGV.Font = New Font(PersonInfoDGV.Font.Name, 12)
    End Sub

    ''' <summary>
    ''' Draws the row number into each row header. A negative column index means the header cell.
    ''' The default painting runs first, and then the 1-based number is drawn right-aligned inside
    ''' the cell, shrunk by 2 pixels on each side. Setting Handled stops the grid from painting the
    ''' header again over the number. For example, RowIndex 0 shows "1" and RowIndex 9 shows "10".
    ''' Column headers have RowIndex -1 and keep the default painting.
    ''' </summary>
    Private Sub PersonInfoDGV_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles PersonInfoDGV.CellPainting
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            Dim rect As Rectangle = e.CellBounds
            rect.Inflate(-2, -2)
            TextRenderer.DrawText( _
            e.Graphics, _
            (e.RowIndex + 1).ToString(), _
            e.CellStyle.Font, _
            rect, _
            e.CellStyle.ForeColor, _
            TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the target-item list for the chosen list category. It adds every attribute row from
    ''' mVotorAttrMaster first. For category codes "0" and "9" only, it then adds movement reasons
    ''' 21 and 32 from the movement-reason master. Last come the fixed entries 31 and 99. The rest
    ''' of the form depends on these codes: below 6 means an attribute, 21, 31 and 32 mean a
    ''' movement reason, and 99 means the memo.
    ''' </summary>
    Private Sub NameListDivideCombobox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameListDivideCombobox.SelectedIndexChanged
        ' The date combobox becomes usable as soon as any category is chosen, provided
        ' stockMasterTable found dates.
        If ExecuteDayCombo.Items.Count > 0 Then
            ExecuteDayCombo.Enabled = True
        End If

        Dim wSql As String = String.Empty
        'データ取得用SQL 
        Dim strSql As String = String.Empty
        'データ取得用DataTable
        Dim wData As DataTable = Nothing
        Dim wText As String = String.Empty
        Dim wCode As String = String.Empty
        Dim wIndexI As Integer
        ' Cleared first because this handler runs on every category change; without it, entries
        ' would pile up.
        TargetItemCombobox.Items.Clear()
        For wIndexI = 0 To mVotorAttrMaster.Rows.Count - 1
            wText = GetString(mVotorAttrMaster.Rows(wIndexI).Item("Text"))
            wCode = GetString(mVotorAttrMaster.Rows(wIndexI).Item("Code"))
            TargetItemCombobox.Items.Add(New CodeItemString(wText, wCode))
        Next wIndexI

        If NameListDivideCombobox.SelectedIndex >= 0 Then
            wKeyListDivide = DirectCast(NameListDivideCombobox.SelectedItem, CodeItemString).Code

            If wKeyListDivide = "0" Or wKeyListDivide = "9" Then
                ' For category "0" the ID searched is "CHR01", and for "9" it is "CHR91".
                wSql = "CHR" & wKeyListDivide & "1"
                '異動事由を取得するSQL文を発行
                strSql = "SELECT * FROM 異動事由マスタ WHERE " & _
                         "(ID = '" & wSql & "' AND CodeI = 21) OR " & _
                         "(ID = '" & wSql & "' AND CodeI = 32) " & _
                         "ORDER BY CodeI;"
                ' A failed query only shows an error. The list still gets 誤載 and メモ below, so the
                ' form stays usable with fewer choices.
                Try
                    '実行結果テーブルを取得
                    wData = AppGlobal.DB.GetDataTable(strSql)
                    If wData.Rows.Count > 0 Then
                        For wIndexI = 0 To wData.Rows.Count - 1
                            wText = GetString(wData.Rows(wIndexI).Item("DataS"))
                            wCode = GetString(wData.Rows(wIndexI).Item("CodeI"))
                            TargetItemCombobox.Items.Add(New CodeItemString(wText, wCode))
                        Next wIndexI
                    End If

                Catch ex As Exception
                    ShowErrorBox(AppGlobal.User, "異動事由の取得中にエラーが発生しました。", ex, strSql)
                Finally
                    ' Disposed in Finally, so the table is released whether the loop ran or the
                    ' query failed.
                    If wData IsNot Nothing Then
                        wData.Dispose()
                        wData = Nothing
                    End If
                End Try
            End If
        End If

        '誤載
        wText = "誤載"
        ' Codes 31 and 99 are fixed here rather than read from a master. ReadButton_Click,
        ' EntryButton_Click, changeColumns and dgvCheck test for exactly these values.
        wCode = "31"
        TargetItemCombobox.Items.Add(New CodeItemString(wText, wCode))

        'メモ
        wText = "メモ"
        wCode = "99"
        TargetItemCombobox.Items.Add(New CodeItemString(wText, wCode))

        ' Also needs a chosen date, which stockMasterTable normally picks on load.
        If ExecuteDayCombo.SelectedIndex > -1 Then
            TargetItemCombobox.Enabled = True
        End If

        '読込みボタン、登録ボタンを操作不能に
        ReadButton.Enabled = False
        EntryButton.Enabled = False
        BtnImportCSV.Enabled = False
        ' A category change makes earlier reads stale. Reading, importing, registering and the
        ' grid all stay blocked until a target item is picked again.
        PersonInfoDGV.Enabled = False


    End Sub

    ''' <summary>
    ''' Picking a date only unlocks the target combobox. The grid is neither cleared nor re-read, so
    ''' rows read for an earlier date stay until Read is pressed again.
    ''' </summary>
    Private Sub ExecuteDayCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteDayCombo.SelectedIndexChanged
        If TargetItemCombobox.Items.Count > 0 Then
            TargetItemCombobox.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Handles a target change. It shows col_Memo only for code 99. If the grid holds data and the
    ''' index really differs from indexTargetItem, it asks whether to discard the grid. On yes, the
    ''' rows are cleared and the method returns early without touching the button states. On no, the
    ''' old index is restored, which raises this handler again with an unchanged index, so the
    ''' question is skipped and the tail runs. EntryButton's state is saved first and put back at
    ''' the end.
    ''' </summary>
    Private Sub TargetItemCombobox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetItemCombobox.SelectedIndexChanged
        'エントリーボタンの利用可否状態を保持
        Dim wIsEnabled As Boolean = EntryButton.Enabled
        'メモ選択時、メモ列を表示
        If CDbl(DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code).Equals(99) Then
            PersonInfoDGV.Columns("col_Memo").Visible = True
        ElseIf CDbl(DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code).Equals(99) = False Then
            PersonInfoDGV.Columns("col_Memo").Visible = False
        End If

        '読込み内容が存在し、且つ選択内容を変更した場合、データグリッドビューの内容をクリアする
        Dim wMessage As String
        ' The loops in this form treat the last grid row as the blank new-entry row, so Count - 2
        ' > -1 means at least one data row exists; with only the new row, Count is 1 and the test
        ' fails. Comparing with indexTargetItem keeps the restore at the end of this branch from
        ' asking again.
        If PersonInfoDGV.Rows.Count - 2 > -1 And TargetItemCombobox.SelectedIndex.Equals(indexTargetItem) = False Then
            wMessage = String.Empty
            ' The message warns about losing unsaved work only while f_Edit is set.
            If f_Edit = True Then
                wMessage = "編集中の情報を保存せずに対象項目を変更します。よろしいですか？"
            ElseIf f_Edit = False Then
                wMessage = "対象項目を変更します。よろしいですか？"
            End If
            If Me.ShowQuestionBox(Me, wMessage, False) = True Then
                ' Only the first of these columns found is removed in this pass. col_Memo is
                ' hidden again only when neither col_Property nor col_Change exists and the new
                ' target is not the memo.
                If PersonInfoDGV.Columns("col_Property") IsNot Nothing Then
                    PersonInfoDGV.Columns.Remove("col_Property")
                ElseIf PersonInfoDGV.Columns("col_Change") IsNot Nothing Then
                    PersonInfoDGV.Columns.Remove("col_Change")
                ElseIf CDbl(DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code).Equals(99) = False Then
                    If PersonInfoDGV.Columns("col_MemoNow") IsNot Nothing Then
                        PersonInfoDGV.Columns.Remove("col_MemoNow")
                    End If
                    PersonInfoDGV.Columns("col_Memo").Visible = False
                End If
                f_Edit = False
                ' Clearing the rows can raise RowsRemoved, which disables EntryButton once no data
                ' rows remain.
                PersonInfoDGV.Rows.Clear()
                indexTargetItem = TargetItemCombobox.SelectedIndex
                Exit Sub
            Else
                ' Setting SelectedIndex re-enters this handler. Because the index now equals
                ' indexTargetItem, the nested call skips the question, records the index and
                ' enables the buttons.
                TargetItemCombobox.SelectedIndex = indexTargetItem
            End If
        End If

        '前回選択を変更して利用を続行するかどうか調べたのちに、最新の選択のインデックスを保持
        indexTargetItem = TargetItemCombobox.SelectedIndex

        'エントリーボタンの利用可否状態を復帰（クリア中に発生する可能性があるため）
        EntryButton.Enabled = wIsEnabled
        ' Reached unless the grid was just cleared. Reading and CSV import need a chosen target,
        ' which exists at this point.
        ReadButton.Enabled = True
        BtnImportCSV.Enabled = True
        PersonInfoDGV.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads the current ledger state for every number in col_Num and decides, row by row, whether
    ''' the chosen target would change anything. changeColumns adjusts the dynamic columns first.
    ''' Only when dgvCheck accepts the grid are the numbers collected and one SELECT built per
    ''' person. For movement reasons, a second query per person looks up existing movement records.
    ''' Each result is written back to the grid row with the same index, the check box marks the
    ''' rows to update, and EntryButton and f_Edit are set when at least one row is marked.
    ''' </summary>
    Private Sub ReadButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadButton.Click
        changeColumns()

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        'dataGridView内の個人番号列の配列
        Dim wIndividualNumArray As ArrayList = New ArrayList
        ' Becomes True once either query pass marks any row for update; at the end it decides
        ' EntryButton and f_Edit.
        Dim wExist As Boolean = False
        Dim wIndexC As Integer
        Dim wIndexI As Integer
        'データを読込み直す前に個人番号を取得し、表示列を初期化
        If dgvCheck() = True Then
            ' Every data row is collected, so position i in this list, in wSqlArray and in
            ' wIJdataArray refers to grid row i. The later loops rely on that to write results
            ' back by index. When dgvCheck rejects the grid, the list stays empty, no query runs,
            ' and its red marks stay visible.
            For wIndexI = 0 To PersonInfoDGV.Rows.Count - 2
                wIndividualNumArray.Add(PersonInfoDGV.Rows(wIndexI).Cells("col_Num").Value)
            Next wIndexI

            ' Old values are blanked first, so a row whose query fails or returns nothing does not
            ' keep data from a previous read.
            If PersonInfoDGV.Columns("col_Property") IsNot Nothing Then
                For wIndexC = 0 To PersonInfoDGV.Rows.Count - 2
                    PersonInfoDGV.Rows(wIndexC).Cells("col_Property").Value = String.Empty
                Next wIndexC
            End If
            If PersonInfoDGV.Columns("col_Change") IsNot Nothing Then
                For wIndexC = 0 To PersonInfoDGV.Rows.Count - 2
                    PersonInfoDGV.Rows(wIndexC).Cells("col_Change").Value = String.Empty
                Next wIndexC
            End If
            If PersonInfoDGV.Columns("col_MemoNow") IsNot Nothing Then
                For wIndexC = 0 To PersonInfoDGV.Rows.Count - 2
                    PersonInfoDGV.Rows(wIndexC).Cells("col_MemoNow").Value = String.Empty
                Next wIndexC
            End If
        End If

        Dim strSql As String = String.Empty
        Dim wSqlArray As New ArrayList
        For wIndexI = 0 To wIndividualNumArray.Count - 1

            '個人情報読込みSQL作成
            strSql = "SELECT DISTINCT 選挙人台帳.個人番号,[カナ氏名],[生年月日],[修正日],[投票区コード]"
            ' Code is a string compared with an Integer, so it is converted to a number: "3" is
            ' below 6 and reads the attribute, while "21", "31", "32" and "99" are not. Both the
            ' attribute and the memo are aliased as コード, so later steps read one column whatever
            ' the target.
            If DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code < 6 Then
                strSql = strSql & ",[選挙人属性]AS[コード]"
            ElseIf DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code.Equals("99") Then
                strSql = strSql & ",[メモ]AS[コード]"
            End If

            strSql = strSql & " FROM 選挙人台帳"
            ' The number goes in unquoted; dgvCheck has already confirmed it parses as a Long of
            ' at most 11 characters.
            strSql = strSql & " WHERE 選挙人台帳.個人番号 = " & CStr(wIndividualNumArray(wIndexI)) & ""
            strSql = strSql & " AND 選挙人台帳.名簿区分 = '" & wKeyListDivide & "'"
            ' The date combobox text was produced by Format.ToJP. It is parsed back to a date and
            ' rendered by the database helper in that database's syntax.
            strSql = strSql & " AND 選挙人台帳.執行日 = " & AppGlobal.DB.GetSqlTimeValue(AppGlobal.Format.ParseDate(ExecuteDayCombo.SelectedItem)) & ""

            wSqlArray.Add(strSql)


        Next wIndexI

        '読み込まれた異動事由が"21(整理)"であるか、"32(資格回復)"であるか"31(誤載)"の場合
        If DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code.Equals("21") Or _
           DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code.Equals("32") Or _
           DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code.Equals("31") Then

            ' For movement reasons 21, 32 and 31, one query per person asks whether a record with
            ' the chosen reason already exists for this list category and date. The join on the
            ' ledger repeats the same person, category and date conditions on both tables.
            Dim wIJdataArray As New ArrayList
            Dim wIJdataStr As String = String.Empty
            Dim wIJdatas As DataTable

            For wIndexI = 0 To wIndividualNumArray.Count - 1
                'データを取得するSQL作成
                wIJdataStr = "SELECT DISTINCT [異動事由コード] FROM 選挙人異動情報"
                wIJdataStr = wIJdataStr & " LEFT JOIN 選挙人台帳 ON 選挙人異動情報.個人番号 = 選挙人台帳.個人番号"
                wIJdataStr = wIJdataStr & " WHERE 選挙人異動情報.個人番号 = " & CStr(wIndividualNumArray(wIndexI)) & ""
                wIJdataStr = wIJdataStr & " AND 選挙人異動情報.名簿区分 = '" & wKeyListDivide & "'"
                wIJdataStr = wIJdataStr & " AND 選挙人異動情報.執行日 = " & AppGlobal.DB.GetSqlTimeValue(AppGlobal.Format.ParseDate(ExecuteDayCombo.SelectedItem)) & ""
                ' The reason code is compared as a quoted string on SQL Server and as a bare
                ' number on every other database kind.
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    wIJdataStr = wIJdataStr & " AND 選挙人異動情報.異動事由コード = '" & DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code & "'"
                Else
                    wIJdataStr = wIJdataStr & " AND 選挙人異動情報.異動事由コード = " & DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code & ""
                End If
                wIJdataStr = wIJdataStr & " AND 選挙人台帳.個人番号 = " & CStr(wIndividualNumArray(wIndexI)) & ""
                wIJdataStr = wIJdataStr & " AND 選挙人台帳.名簿区分 = '" & wKeyListDivide & "'"
                wIJdataStr = wIJdataStr & " AND 選挙人台帳.執行日 = " & AppGlobal.DB.GetSqlTimeValue(AppGlobal.Format.ParseDate(ExecuteDayCombo.SelectedItem)) & ""

                wIJdataArray.Add(wIJdataStr)
            Next wIndexI

            '異動事由を各個人ごとに取得
            Dim wIndX As Integer

            ' wIndX runs in the same order as the grid rows, so row wIndX receives the result for
            ' the person in row wIndX.
            For wIndX = 0 To wIJdataArray.Count - 1
                wIJdatas = Nothing
                Try

                    wIJdatas = AppGlobal.DB.GetDataTable(CStr(wIJdataArray(wIndX)))

                    ' A returned row whose code equals the chosen one means the person already has
                    ' that reason. The check box is then cleared and locked, the number becomes
                    ' editable, and col_Change shows the reason's name. A person with no matching
                    ' record is marked for registration: white, unlocked check box, locked number,
                    ' and wExist set.
                    If wIJdatas.Rows.Count > 0 Then
                        '選ばれた異動事由が一致しているか、していないを判定し、
                        '一致していればdataGridViewを操作不能にする、しなければ操作可能にする
                        '異動事由によってはdataGridView表示内容を変更する

                        '0行目にかならず最新の異動事由を記録するようにする
                        If DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code.Equals(GetString(wIJdatas.Rows(0).Item("異動事由コード"))) = False Then


                            '修正したい異動事由と異なる場合
                            PersonInfoDGV.Rows(wIndX).Cells(0).Value = True
                            ' A marked row gets a clickable white check box so the user can untick
                            ' that person. Its number is locked, so the row that gets registered
                            ' is the one just read.
                            PersonInfoDGV.Rows(wIndX).Cells(0).ReadOnly = False
                            PersonInfoDGV.Rows(wIndX).Cells(0).Style.BackColor = Color.White
                            PersonInfoDGV.Rows(wIndX).Cells(0).Style.SelectionBackColor = Color.White
                            PersonInfoDGV.Rows(wIndX).Cells("col_Num").ReadOnly = True
                            wExist = True

                        ElseIf DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code.Equals(GetString(wIJdatas.Rows(0).Item("異動事由コード"))) = True Then
                            '修正したい異動事由と等しい場合は
                            PersonInfoDGV.Rows(wIndX).Cells(0).Value = False
                            PersonInfoDGV.Rows(wIndX).Cells(0).ReadOnly = True
                            PersonInfoDGV.Rows(wIndX).Cells(0).Style.BackColor = Color.DarkGray
                            PersonInfoDGV.Rows(wIndX).Cells(0).Style.SelectionBackColor = Color.DarkGray
                            ' An unmarked row keeps an editable number, so a wrong entry can be
                            ' corrected and read again.
                            PersonInfoDGV.Rows(wIndX).Cells("col_Num").ReadOnly = False

                            ' col_Change exists here because changeColumns added it for codes 21,
                            ' 31 and 32 at the start of this method.
                            PersonInfoDGV.Rows(wIndX).Cells("col_Change").Value = DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Text
                        End If
                    Else
                        'データが無い場合も修正対象にする
                        '修正したい異動事由と異なる場合
                        PersonInfoDGV.Rows(wIndX).Cells(0).Value = True
                        PersonInfoDGV.Rows(wIndX).Cells(0).ReadOnly = False
                        PersonInfoDGV.Rows(wIndX).Cells(0).Style.BackColor = Color.White
                        PersonInfoDGV.Rows(wIndX).Cells(0).Style.SelectionBackColor = Color.White
                        PersonInfoDGV.Rows(wIndX).Cells("col_Num").ReadOnly = True
                        wExist = True

                    End If


                Catch ex As Exception
                    ' A failed lookup leaves this row's check box as it was before the read, and
                    ' the loop continues with the next person.
                    ShowErrorBox(AppGlobal.User, "異動情報読込中にエラーが発生しました。", ex, CStr(wIJdataArray(wIndX)))
                    If wIJdatas IsNot Nothing Then
                        wIJdatas.Dispose()
                        wIJdatas = Nothing
                    End If
                End Try
            Next wIndX
        End If

        '個人ごとに情報を取得するSQL実行
        Dim ZZ As Integer
        Dim wData As DataTable
        ' Fills name, birth date, current attribute or memo, and modified date for each row. For
        ' attributes and the memo, it also decides the check box by comparing the current value
        ' with the chosen code.
        For ZZ = 0 To wSqlArray.Count - 1
            wData = Nothing
            Try
                '実行結果テーブルを取得
                wData = AppGlobal.DB.GetDataTable(CStr(wSqlArray(ZZ)))
                SearchVoterRefineWard(mConstituencyMaster, wData)
                If wData.Rows.Count > 0 Then

                    'データグリッドビューに値を表示
                    'カナ氏名、生年月日は比較対象ではない為　属性以外一致させておく
                    PersonInfoDGV.Rows(ZZ).Cells("col_nKana").Value = GetString(wData.Rows(0).Item("カナ氏名"))
                    ' Only the first result row is used; the stored birth date string is converted
                    ' by GetDateIntJP for display.
                    PersonInfoDGV.Rows(ZZ).Cells("col_Birth").Value = GetDateIntJP(GetString(wData.Rows(0).Item("生年月日")))

                    If DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code < 6 Then
                        ' For example, if the ledger holds attribute 2, the master row with Code 2
                        ' is found. Its ItemArray(1) is the Text column, given the Code, Text,
                        ' Sort order built in GetMasterDataCodeItemString, and it goes into
                        ' col_Property.
                        Dim wRows() As DataRow = mVotorAttrMaster.Select("Code = " & GetInteger(wData.Rows(0).Item("コード")) & "")
                        PersonInfoDGV.Rows(ZZ).Cells("col_Property").Value = wRows(0).ItemArray(1)
                    ElseIf DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code.Equals("99") Then
                        PersonInfoDGV.Rows(ZZ).Cells("col_MemoNow").Value = GetString(wData.Rows(0).Item("コード"))
                    End If

                    ' When GetDate yields the empty date value, today's date is stored instead.
                    ' Either way, col_MDay holds a ToGG-formatted date that EntryButton_Click
                    ' parses back and writes as 修正日.
                    If GetDate(wData.Rows(0).Item("修正日")).Equals(Nothing) Then
                        PersonInfoDGV.Rows(ZZ).Cells("col_MDay").Value = AppGlobal.Format.ToGG(Date.Now)
                    Else
                        PersonInfoDGV.Rows(ZZ).Cells("col_MDay").Value = AppGlobal.Format.ToGG(GetDate(wData.Rows(0).Item("修正日")))
                    End If

                    If DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code < 6 Or _
                      DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code.Equals("99") Then

                        ' For example, target "3" with current attribute 1 compares "3" with "1",
                        ' marks the row and locks its number; a current attribute of 3 gives an
                        ' unmarked, locked check box. For the memo target, the current memo text
                        ' is compared with "99", so a memo row is marked unless its text is
                        ' exactly "99".
                        If DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code.Equals(GetString(wData.Rows(0).Item("コード"))) = False Then
                            'この選挙人を修正対象にする
                            PersonInfoDGV.Rows(ZZ).Cells(0).Value = True
                            PersonInfoDGV.Rows(ZZ).Cells(0).ReadOnly = False
                            PersonInfoDGV.Rows(ZZ).Cells(0).Style.BackColor = Color.White
                            PersonInfoDGV.Rows(ZZ).Cells(0).Style.SelectionBackColor = Color.White
                            PersonInfoDGV.Rows(ZZ).Cells("col_Num").ReadOnly = True
                            wExist = True
                        Else
                            '修正する要素と等しい場合は修正対象チェックを外す
                            If DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code.Equals(GetString(wData.Rows(0).Item("コード"))) Then
                                '情報を格納
                                PersonInfoDGV.Rows(ZZ).Cells(0).Value = False
                                PersonInfoDGV.Rows(ZZ).Cells(0).ReadOnly = True
                                PersonInfoDGV.Rows(ZZ).Cells(0).Style.BackColor = Color.DarkGray
                                PersonInfoDGV.Rows(ZZ).Cells(0).Style.SelectionBackColor = Color.DarkGray
                                PersonInfoDGV.Rows(ZZ).Cells("col_Num").ReadOnly = False
                            End If
                        End If
                    End If

                Else

                    ' No ledger row exists for this number, category and date. Name and birth date
                    ' are blanked and the check box is unticked and locked, so EntryButton_Click
                    ' builds no statement for the row.
                    PersonInfoDGV.Rows(ZZ).Cells("col_nKana").Value = String.Empty
                    PersonInfoDGV.Rows(ZZ).Cells("col_Birth").Value = String.Empty

                    PersonInfoDGV.Rows(ZZ).Cells(0).Value = False
                    PersonInfoDGV.Rows(ZZ).Cells(0).ReadOnly = True
                    PersonInfoDGV.Rows(ZZ).Cells(0).Style.BackColor = Color.DarkGray
                    PersonInfoDGV.Rows(ZZ).Cells(0).Style.SelectionBackColor = Color.DarkGray
                    PersonInfoDGV.Rows(ZZ).Cells("col_Num").ReadOnly = False
                End If
            Catch ex As Exception
                ' As in the movement pass, a failed query leaves the row with the values blanked
                ' before the read.
                ShowErrorBox(AppGlobal.User, "個人情報読込中にエラーが発生しました。", ex, CStr(wSqlArray(ZZ)))
                If wData IsNot Nothing Then
                    wData.Dispose()
                    wData = Nothing
                End If
            End Try
        Next ZZ

        'CSVそのものの内容を表示しなおす
        PersonInfoDGV.VirtualMode = True
        PersonInfoDGV.VirtualMode = False

        ' Registering is possible only when at least one row was marked; f_Edit then makes closing
        ' or changing the target ask first.
        If wExist = True Then
            EntryButton.Enabled = True
            f_Edit = True
        ElseIf wExist = False Then
            EntryButton.Enabled = False
        End If

        Me.Enabled = True
        Me.Cursor = Cursors.Default
        Me.UseWaitCursor = False

    End Sub

    ''' <summary>
    ''' Registers the marked rows. dgvCheck must pass and at least one box must be ticked. The user
    ''' then confirms a message matching the target, and one statement is built per ticked row.
    ''' modifyElector runs them all together and commits either all or none. On success the grid is
    ''' read again, so the updated rows show as unmarked.
    ''' </summary>
    Private Sub EntryButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntryButton.Click
        '入力データチェック
        If dgvCheck() = False Then
            Exit Sub
        End If
        'メッセージ表示用語彙文字列
        'テキストボックスに入力された値の数値が存在する場合はstripMessageに反映される
        Dim numText As ArrayList = New ArrayList
        Dim iIndex As Integer
        For iIndex = 0 To PersonInfoDGV.Rows.Count - 2
            numText.Add(PersonInfoDGV.Rows(iIndex).Cells(0).Value)
        Next iIndex
        ' IndexOf(True) finds the first ticked row, and cells never set hold Nothing, which does
        ' not match. For example, {False, Nothing, True} gives 2, while no ticked row gives -1 and
        ' stops here.
        Dim wMaxIndex As Integer = numText.IndexOf(True)
        '一件も選択されていない場合は、登録処理中止
        If wMaxIndex.Equals(-1) Then
            ShowInformationBox(Me, "選挙人が選択されていません。")
            Exit Sub
        End If
        'メモの場合
        Dim variousMemo As ArrayList
        Dim variousMemoText As ArrayList
        If CDbl(DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code).Equals(99) Then
            variousMemoText = New ArrayList
            For iIndex = 0 To PersonInfoDGV.Rows.Count - 2
                variousMemoText.Add(PersonInfoDGV.Rows(iIndex).Cells("col_Memo").Value)
            Next iIndex
            'メモに文字列が無いor民舎がNULLの場合
            variousMemo = New ArrayList
            Dim j As Integer
            For j = 0 To variousMemoText.Count - 1
                If variousMemoText(j) Is Nothing Then
                    variousMemo.Add(variousMemoText(j))
                ElseIf variousMemoText(j).Equals("") Then
                    variousMemo.Add(variousMemoText(j))
                End If
            Next j
        End If
        Dim messageBef As String = String.Empty
        ' Code is a string and the Case values are numbers, so it is converted. "21", "31" and
        ' "32" get the movement message with the reason's display text, "99" gets the memo
        ' message, and anything else (the attribute codes) gets the attribute message.
        Select Case DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code
            Case 21, 32, 31 'それぞれ(21:一旦保留,32:不在者仮投票,31:誤載)
                messageBef = "選挙人の異動事由" & "を" & _
                           DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Text & ""
                messageBef += "に更新します。よろしいですか？"
            Case 99
                messageBef = "選挙人のメモ情報を更新します。よろしいですか？"
            Case Else
                messageBef = "選挙人の属性を更新します。よろしいですか？"
        End Select
        If ShowQuestionBox(Me, messageBef, False) = False Then
            Exit Sub
        End If

        ' The form stays disabled while the statements run; the end of the method re-enables it
        ' whether or not they succeeded.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        Dim wSqlResultArray As ArrayList = New ArrayList
        Dim wSqlRowResultArray As ArrayList = New ArrayList
        Dim wSql As String = String.Empty
        Dim wSqlArray As New ArrayList
        For iIndex = 0 To PersonInfoDGV.Rows.Count - 2
            ' CBool of an unset cell gives False, so only explicitly ticked rows produce a
            ' statement.
            If CBool(PersonInfoDGV.Rows(iIndex).Cells(0).Value) = True Then


                ' The attribute update writes the chosen code and keeps the modified date read
                ' into col_MDay. It also records reason '4', the server time and the user, and it
                ' targets the ledger row for this number, list category and date.
                If DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code < 6 Then
                    wSql = "UPDATE 選挙人台帳 SET 選挙人属性 = " & DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code & ""
                    wSql = wSql & " ,[修正日]=" & GetSqlDayValue(AppGlobal.Format.ParseDate(PersonInfoDGV.Rows(iIndex).Cells("col_MDay").Value)) & ""
                    wSql += " ,[修正理由]= '4'"
                    wSql += " ,[UpdateTime]=" & AppGlobal.DB.GetServerNowSql() & ""
                    wSql += " ,[UpdateUser]='" & AppGlobal.User.UserID & "'"
                    wSql = wSql & " WHERE 個人番号 = " & CLng(PersonInfoDGV.Rows(iIndex).Cells("col_Num").Value) & ""
                    wSql = wSql & " AND 名簿区分 = '" & wKeyListDivide & "'"
                    wSql = wSql & " AND 執行日 = " & AppGlobal.DB.GetSqlTimeValue(AppGlobal.Format.ParseDate(ExecuteDayCombo.SelectedItem)) & ""
                    wSqlArray.Add(wSql)

                Else
                    Select Case DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code
                        Case 99
                            'メモ更新時
                            wSql = "UPDATE 選挙人台帳 SET [メモ]= " & GetSqlStringValue(CStr(PersonInfoDGV.Rows(iIndex).Cells("col_Memo").Value)) & ""
                            ' The memo text goes through GetSqlStringValue while the other values
                            ' are concatenated directly. Reason '5' is recorded instead of '4';
                            ' the keys and the modified-date handling match the attribute update.
                            wSql = wSql & " ,[修正日]=" & GetSqlDayValue(AppGlobal.Format.ParseDate(PersonInfoDGV.Rows(iIndex).Cells("col_MDay").Value)) & ""
                            wSql += " ,[修正理由]= '5'"
                            wSql += " ,[UpdateTime]=" & AppGlobal.DB.GetServerNowSql() & ""
                            wSql += " ,[UpdateUser]='" & AppGlobal.User.UserID & "'"
                            wSql = wSql & " WHERE 個人番号 = " & CLng(PersonInfoDGV.Rows(iIndex).Cells("col_Num").Value) & ""
                            wSql = wSql & " AND 名簿区分 = '" & wKeyListDivide & "'"
                            wSql = wSql & " AND 執行日 = " & AppGlobal.DB.GetSqlTimeValue(AppGlobal.Format.ParseDate(ExecuteDayCombo.SelectedItem)) & ""
                            wSqlArray.Add(wSql)
                        Case Else
                            '異動事由登録時
                            '異動事由更新時
                            wSql = "INSERT INTO 選挙人異動情報 ([個人番号],[名簿区分],[執行日],[異動事由種別],[異動事由コード]"
                            ' A movement reason adds a new row to the movement table instead of
                            ' changing the ledger. The values are kind 1, the chosen code,
                            ' Integer.MinValue for 異動届出日, today as an eight-digit yyyyMMdd number,
                            ' the server time for both 異動処理日 and UpdateTime, correction kind 1,
                            ' and the user. The number, category and date are the same keys
                            ' ReadButton_Click uses to find the record.
                            wSql += ",[異動届出日],[異動日],[異動処理日],[異動修正区分],[UpdateTime],[UpdateUser])"
                            wSql = wSql & " VALUES (" & CLng(PersonInfoDGV.Rows(iIndex).Cells("col_Num").Value) & ",'" & wKeyListDivide & "'"
                            wSql = wSql & "," & AppGlobal.DB.GetSqlTimeValue(AppGlobal.Format.ParseDate(ExecuteDayCombo.SelectedItem)) & ""
                            wSql = wSql & ",1," & DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code & "," & CStr(Integer.MinValue) & ""
                            wSql = wSql & "," & Date.Now.ToString("yyyyMMdd") & ""
                            wSql = wSql & "," & AppGlobal.DB.GetServerNowSql() & ""
                            wSql = wSql & ",1," & AppGlobal.DB.GetServerNowSql() & ",'" & AppGlobal.User.UserID & "')"
                            wSqlArray.Add(wSql)
                    End Select
                End If
            End If
        Next iIndex

        '選挙人情報を修正を試行
        If modifyElector(wSqlArray) = True Then
            '上手く行ったのであれば更新処理を行う
            ShowInformationBox(Me, "選挙人情報を更新・修正しました。")
            '再び処理可能にする
            Me.Enabled = True
            EntryButton.Enabled = False
            ' The form is enabled just before this because PerformClick raises Click only on a
            ' control that can be selected. The re-read refreshes every row after the update.
            ReadButton.PerformClick()
            ' Cleared after the re-read, which may set it again, so the registered data counts as
            ' saved for the close prompt.
            f_Edit = False
        End If
        ' Also reached after a failed modifyElector, which has already shown its error, so the
        ' form does not stay disabled.
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        Me.UseWaitCursor = False

    End Sub

    ''' <summary>
    ''' Does one of two things, depending on mMemoFlg. In memo-clear mode, after confirmation, one
    ''' UPDATE sets the memo to NULL for every ledger row of the chosen list category and date, with
    ''' today's modified date and reason '5'. Otherwise it loads a text or CSV file into the grid
    ''' through CSVRead.
    ''' </summary>
    Private Sub BtnImportCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnImportCSV.Click

        If mMemoFlg Then

            If Me.ShowQuestionBox(Me, "メモ情報を一括消去します。よろしいですか？", False) = False Then
                Exit Sub
            End If

            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True

            Dim wSql As String = String.Empty
            Dim wSqlArray As New ArrayList

            ' There is no person condition: every row matching the category and date changes in
            ' one statement, run inside modifyElector's transaction.
            wSql = "UPDATE 選挙人台帳 SET [メモ]= NULL"
            wSql = wSql & " ,[修正日]=" & GetSqlDayValue(Date.Now) & ""
            wSql += " ,[修正理由]= '5'"
            wSql += " ,[UpdateTime]=" & AppGlobal.DB.GetServerNowSql() & ""
            wSql += " ,[UpdateUser]='" & AppGlobal.User.UserID & "'"
            wSql = wSql & " WHERE 名簿区分 = '" & wKeyListDivide & "'"
            wSql = wSql & " AND 執行日 = " & AppGlobal.DB.GetSqlTimeValue(AppGlobal.Format.ParseDate(ExecuteDayCombo.SelectedItem)) & ""

            wSqlArray.Add(wSql)

            '選挙人情報を修正を試行
            If modifyElector(wSqlArray) = True Then
                '上手く行ったのであれば更新処理を行う
                ShowInformationBox(Me, "メモ情報を一括消去しました。")
                Me.Enabled = True
            End If

            ' Unlike EntryButton_Click, this branch does not re-read the grid, so col_MemoNow
            ' keeps showing the old memos until Read is pressed.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Me.UseWaitCursor = False

        Else
            ' The question is asked only when data rows exist; with just the new-entry row, the
            ' file is chosen directly.
            If PersonInfoDGV.Rows.Count - 2 > -1 Then
                If Me.ShowQuestionBox(Me, "編集中の情報を破棄してファイルを読み込みますか？", False) = False Then
                    Exit Sub
                End If
            End If

            Dim ofDialog As New OpenFileDialog
            ofDialog.Title = "ファイルを選択してください"
            ofDialog.InitialDirectory = "C:\"
            ofDialog.FileName = ""
            ofDialog.Filter = "テキスト ファイル|*.txt;|CSV ファイル|*.csv"
            ' FilterIndex is 1-based, so 2 preselects the CSV filter.
            ofDialog.FilterIndex = 2
            ofDialog.RestoreDirectory = True
            If ofDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                'CSVファイルによるデータ表示処理を開始

                PersonInfoDGV.Rows.Clear()
                ' The rows are cleared so CSVRead starts on an empty grid. Column 0 stays
                ' read-only, so imported rows cannot be ticked by hand before a read.
                PersonInfoDGV.Columns(0).ReadOnly = True
                Dim sNumCount As Integer = 0

                ' The same field-count rule applies as for pasting: the memo target allows two
                ' fields per line and every other target one.
                Select Case DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code
                    Case 99 ''特定列数許容設定 
                        sNumCount = 2 ''特定列数
                    Case Else
                        sNumCount = 1 ''特定列数
                End Select

                ' After a successful load, dgvCheck marks invalid or repeated numbers in red, and
                ' EntryButton is disabled if any were found.
                If Me.CSVRead(ofDialog.FileName, PersonInfoDGV, sNumCount, 1) = True Then
                    If dgvCheck() = False Then
                        EntryButton.Enabled = False
                    End If
                End If

            End If
            ' Reached whether or not the user chose a file.
            ofDialog.Dispose()
        End If
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        '処理内容ページを終了し、メイン処理ページに戻る
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks only while f_Edit is set; declining cancels the close and keeps the form open.
    ''' </summary>
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If f_Edit = True Then
            Dim blnResult As Boolean
            Dim message As String = "編集中の情報を保存せずに画面を閉じますか？"
            blnResult = ShowQuestionBox(Me, message, False)
            If blnResult = False Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' With the memo target chosen, holding Ctrl and Alt together switches the import button into
    ''' memo-clear mode. Form_KeyUp switches it back as soon as either key is released, so the clear
    ''' runs only when the button is clicked while both keys are held. The CDbl conversion is what
    ''' lets code "99" match.
    ''' </summary>
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If TargetItemCombobox.SelectedIndex <> -1 Then
            If CDbl(DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code).Equals(99) Then
                If e.Control AndAlso e.Alt Then
                    SetExecutionButton(False)
                End If
            End If
        End If
    End Sub

    Private Sub Form_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If TargetItemCombobox.SelectedIndex <> -1 Then
            If CDbl(DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code).Equals(99) Then
                If e.KeyCode = Keys.ControlKey Then
                    SetExecutionButton(True)
                ElseIf e.KeyCode = Keys.Menu Then
                    SetExecutionButton(True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches BtnImportCSV between its two roles. True restores the CSV import label and clears
    ''' mMemoFlg; False shows the memo-clear label and sets mMemoFlg, which BtnImportCSV_Click
    ''' reads.
    ''' </summary>
    Private Sub SetExecutionButton(ByVal blnExecute As Boolean)
        With BtnImportCSV
            If blnExecute Then
                .Text = "ＣＳＶ取込"
                mMemoFlg = False
            Else
                .Text = "メモ解除"
                mMemoFlg = True
            End If
        End With
    End Sub

    Private Function GetMasterDataCodeItemString(ByRef bolEmptyItem As Boolean, ByRef strViewName As String, _
                           ByRef strCodeField As String, ByRef strNameField As String, ByRef strOrderField As String, _
                           ByRef ctrCombobox As ControlBasisCombobox, Optional ByRef wTable2 As DataTable = Nothing, _
                           Optional ByVal wWherePlus As String = Nothing) As Boolean

        If AppGlobal.DB Is Nothing Then
            Return False
        ElseIf AppGlobal.DB.IsCreated() = False Then
            Return False
        End If
        Dim wSucceeded As Boolean = True
        ' VB compares a String with Nothing as with an empty string, so both Nothing and "" take
        ' the empty branch. For example, "c_key IN (1,2)" becomes " WHERE c_key IN (1,2)" in place
        ' of @WHERE; otherwise the placeholder is simply removed.
        If wWherePlus <> Nothing Then
            If wWherePlus.Length > 0 Then
                wWherePlus = " WHERE " & wWherePlus
            Else
                wWherePlus = String.Empty
            End If
        Else
            wWherePlus = String.Empty
        End If
        Dim strSql As String = "SELECT [" & strCodeField & "]AS[Code],[" & _
                                    strNameField & "]AS[Text] ,[" & _
                                    strOrderField & "]AS[Sort] FROM " & strViewName & " " & _
                                    "@WHERE ORDER BY [" & strOrderField & "] ASC;"
        strSql = strSql.Replace("@WHERE", wWherePlus)
        Dim wTable As DataTable = Nothing
        Try
            wTable = AppGlobal.DB.GetDataTable(strSql)
            ' The caller receives this same table object; the form's master-table fields are
            ' filled this way.
            wTable2 = wTable
            ' The empty item goes only into the combobox, not into the returned table.
            If bolEmptyItem = True Then ctrCombobox.Items.Add(New CodeItemString())
            Dim wIndexI As Integer
            For wIndexI = 0 To wTable.Rows.Count - 1
                Dim wText As String = GetString(wTable.Rows(wIndexI).Item("Text"))
                Dim wCode As String = GetString(wTable.Rows(wIndexI).Item("Code"))
                ctrCombobox.Items.Add(New CodeItemString(wText, wCode))
            Next wIndexI
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSql)
            wSucceeded = False
        Finally
            If wTable IsNot Nothing Then
                wTable.Dispose()
                wTable = Nothing
            End If
        End Try
        ' A partial fill is undone, so the combobox shows no half list after an error.
        If wSucceeded = False Then
            ctrCombobox.SelectedIndex = -1
            ctrCombobox.Items.Clear()
        End If
        Return wSucceeded
    End Function

    ''' <summary>
    ''' Loads the masters and the date list during Shown. Name-list categories go into their
    ''' combobox. The date-ID and attribute masters go into tables by way of a throwaway combobox.
    ''' The distinct execution dates go into ExecuteDayCombo with a default date chosen, and the
    ''' attribute rows go into the target combobox.
    ''' </summary>
    Private Sub stockMasterTable()

        Dim wCombo As New ControlBasisCombobox
        Dim strSql As String
        Dim bolResult As Boolean = False
        Dim wCode As String = String.Empty
        Dim table As DataTable = Nothing
        Dim extractArray As New ArrayList
        Dim wIndexI As Integer
        ' Only categories that pass the restriction from GetSearchSqlListRestrict appear.
        bolResult = GetMasterDataCodeItemString(False, "名簿区分マスタ", "c_key", "c_data", "c_key", NameListDivideCombobox, mNameListMaster, Me.GetSearchSqlListRestrict("[c_key]"))
        ' wCombo is a local combobox passed only because the loader needs one; only the table is
        ' kept.
        bolResult = GetMasterDataCodeItemString(False, "執行日IDマスタ", "CodeI", "DataD", "CodeI", wCombo, mExeDateIDMaster, Nothing)


        strSql = "SELECT DISTINCT 執行日 FROM " & _
                 "選挙情報 ORDER BY 執行日;"
        ' Dates are shown in the ToJP format, which ReadButton_Click and the update code parse
        ' back with ParseDate.
        table = AppGlobal.DB.GetDataTable(strSql)
        ExecuteDayCombo.Items.Clear()
        If table.Rows.Count > 0 Then
            For wIndexI = 0 To table.Rows.Count - 1
                ExecuteDayCombo.Items.Add(AppGlobal.Format.ToJP(table.Rows(wIndexI).Item("執行日")))
            Next wIndexI
            Dim dateNow = Now
            Dim nDate = dateNow.Date
            For wIndexI = 0 To ExecuteDayCombo.Items.Count - 1
                ' Each entry is the number of days from today to that date, in the same order as
                ' the combobox items.
                extractArray.Add(DateDiff(DateInterval.Day, nDate, AppGlobal.Format.ParseDate(ExecuteDayCombo.Items(wIndexI))))
            Next wIndexI
        End If

        ' The default is the last, latest date, or no selection when no dates exist, since a count
        ' of 0 gives -1. The loop then prefers the nearest date from today up to 99 days ahead.
        ' For example, dates 10 days ago, 3 days ahead and 40 days ahead give -10, 3 and 40;
        ' default index 2 is replaced by index 1 when i reaches 3.
        ExecuteDayCombo.SelectedIndex = extractArray.Count - 1
        ' i is a Long because DateDiff returns Long and IndexOf compares boxed values with Equals;
        ' an Integer counter would never equal a boxed Long.
        For i As Long = 0 To 99
            If extractArray.IndexOf(i) >= 0 Then
                ExecuteDayCombo.SelectedIndex = extractArray.IndexOf(i)
                Exit For
            End If
        Next i

        ' The empty first item goes into the throwaway combobox only, so mVotorAttrMaster holds
        ' just the master rows.
        bolResult = GetMasterDataCodeItemString(True, "選挙人属性マスタ", "c_key", "c_data", "c_key", wCombo, mVotorAttrMaster, Nothing)

        Dim wText As String = String.Empty
        wCode = String.Empty
        ' These items are replaced when the name-list selection in Shown rebuilds the target list.
        For wIndexI = 0 To mVotorAttrMaster.Rows.Count - 1
            mVotorAttrMaster.Rows(wIndexI)("Code") = mVotorAttrMaster.Rows(wIndexI)("Code")
            mVotorAttrMaster.Rows(wIndexI)("Text") = mVotorAttrMaster.Rows(wIndexI)("Text")
            wText = GetString(mVotorAttrMaster.Rows(wIndexI).Item("Text"))
            wCode = GetString(mVotorAttrMaster.Rows(wIndexI).Item("Code"))
            TargetItemCombobox.Items.Add(New CodeItemString(wText, wCode))
        Next wIndexI

    End Sub


    Private Sub PersonInfoDGV_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PersonInfoDGV.KeyDown
        f_Ctrl = e.Control
    End Sub

    ''' <summary>
    ''' Ctrl+V in the grid pastes clipboard text through copyAndpaste, allowing two columns for the
    ''' memo target and one otherwise, and then validates the grid again.
    ''' </summary>
    Private Sub PersonInfoDGV_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PersonInfoDGV.KeyUp
        If e.KeyCode = Keys.V Then
            If f_Ctrl Then

                Dim DgvColumnCountValid As Integer = 0

                Select Case DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code
                    Case 99 ''特定列数許容設定 
                        DgvColumnCountValid = 2 ''特定列数
                    Case Else
                        DgvColumnCountValid = 1 ''特定列数
                End Select

                ' After a successful paste, dgvCheck colours invalid and repeated numbers. A
                ' failed check disables EntryButton; a pass leaves it as it was.
                If copyAndpaste(DgvColumnCountValid) = True Then
                    If dgvCheck() = False Then
                        EntryButton.Enabled = False
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Locks the check box in the grid's last row whenever rows are added, so a fresh row cannot be
    ''' ticked by hand; ticking is left to ReadButton_Click.
    ''' </summary>
    Private Sub PersonInfoDGV_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles PersonInfoDGV.RowsAdded
        '初期状態チェックボックスにチェックを入れ且つチェックを外せなくする
        PersonInfoDGV.Rows(PersonInfoDGV.Rows.Count - 1).Cells(0).ReadOnly = True
    End Sub

    ''' <summary>
    ''' Uses the same Count - 2 rule as elsewhere: when only the new-entry row is left, there is
    ''' nothing to register.
    ''' </summary>
    Private Sub PersonInfoDGV_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles PersonInfoDGV.RowsRemoved
        'Datagridに何もない場合、登録ボタンをクリック不能にする
        If PersonInfoDGV.Rows.Count - 2 < 0 Then
            EntryButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The same paste path as Ctrl+V, started from the context menu.
    ''' </summary>
    Private Sub データの貼り付けToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles データの貼り付けToolStripMenuItem.Click
        '個人番号列を生成

        Dim DgvColumnCountValid As Integer = 0

        Select Case DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code
            Case 99 ''特定列数許容設定 
                DgvColumnCountValid = 2 ''特定列数
            Case Else
                DgvColumnCountValid = 1 ''特定列数
        End Select

        If copyAndpaste(DgvColumnCountValid) = True Then
            If dgvCheck() = False Then
                EntryButton.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts a blank row above the current one. The current row moves down by one, so Index - 1
    ''' addresses the inserted row, whose check box is then locked like that of any added row.
    ''' </summary>
    Private Sub 行追加ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 行追加ToolStripMenuItem.Click
        '現在選択されている行の上に行追加
        PersonInfoDGV.Rows.Insert(PersonInfoDGV.CurrentRow.Index)
        PersonInfoDGV.Rows(PersonInfoDGV.CurrentRow.Index - 1).Cells(0).ReadOnly = True
    End Sub

    Private Sub セルデータの削除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles セルデータの削除ToolStripMenuItem.Click
        'Datagrid内を選択中のセルの値を削除する
        Dim iCell As DataGridViewCell
        ' フォーカスのある行のセルを削除
        For Each iCell In PersonInfoDGV.SelectedCells
            ' Clears the value of every selected cell in place; rows and columns stay.
            PersonInfoDGV.Rows(iCell.RowIndex).Cells(iCell.ColumnIndex).Value = Nothing
        Next
    End Sub

    Private Sub 行削除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 行削除ToolStripMenuItem.Click
        '新規作成行を削除しようとした場合無視
        If PersonInfoDGV.CurrentCell.RowIndex.Equals(PersonInfoDGV.Rows.Count - 1) = False Then
            'フォーカスのある行を削除
            PersonInfoDGV.Rows.RemoveAt(PersonInfoDGV.CurrentCell.RowIndex)
        End If

    End Sub

    ''' <summary>
    ''' Removes the first of col_Property and col_Change found, then empties the rows; col_MemoNow
    ''' and col_Memo are left as they are.
    ''' </summary>
    Private Sub 表データの削除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 表データの削除ToolStripMenuItem.Click
        '動的に生成された列をすべて削除し、表示されている行を空にする
        If PersonInfoDGV.Columns("col_Property") IsNot Nothing Then
            PersonInfoDGV.Columns.Remove("col_Property")
        ElseIf PersonInfoDGV.Columns("col_Change") IsNot Nothing Then
            PersonInfoDGV.Columns.Remove("col_Change")
        End If
        PersonInfoDGV.Columns(0).ReadOnly = True
        PersonInfoDGV.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Pastes tab-separated clipboard text into the grid, starting at the top-left of the
    ''' selection. CRLF splits the text into rows and tabs split each row into fields, but only the
    ''' first line's field count is checked against DgvColumnCount. Rows are added when the paste
    ''' reaches the new-entry row. Surrounding double quotes are trimmed, line breaks inside a field
    ''' become ↓, and each row's check box stays locked. It returns False when nothing is selected,
    ''' when the current cell is read-only or in column 0, when the first line is too wide, or on an
    ''' error, which also clears the grid.
    ''' </summary>
    Private Function copyAndpaste(ByRef DgvColumnCount As Integer) As Boolean
        'ペースト先の一番左の行の添え字
        Dim copyColumnIndexArray As ArrayList = New ArrayList
        Dim copyRowIndexArray As ArrayList = New ArrayList
        Dim flag As Boolean = True
        Dim iCell As DataGridViewCell
        'dataGridViewのセルできるだけ左のデータの添え字を全てリストアップ
        For Each iCell In PersonInfoDGV.SelectedCells
            copyColumnIndexArray.Add(iCell.ColumnIndex)
            copyRowIndexArray.Add(iCell.RowIndex)
        Next
        ' The lists are sorted separately, so element 0 is the smallest column and the smallest
        ' row even if they come from different cells. For example, cells at (column 2, row 5) and
        ' (column 1, row 3) start the paste at column 1, row 3.
        copyColumnIndexArray.Sort()
        copyRowIndexArray.Sort()

        If copyColumnIndexArray.Count < 1 Or copyRowIndexArray.Count < 1 Then
            Return False
        End If

        '個人番号列、選択チェックボックス列にペーストするのを防ぐ
        If PersonInfoDGV.CurrentCell.ReadOnly = True Or PersonInfoDGV.CurrentCell.ColumnIndex.Equals(0) Then
            Return False
        End If

        '貼り付けの実行
        Dim workDataObj As IDataObject
        workDataObj = Clipboard.GetDataObject
        Dim BifText As String
        BifText = workDataObj.GetData(DataFormats.UnicodeText)
        Dim strTemp1 As String()
        Dim CopyRowLength As Integer = 0
        Dim strTemp2 As String()

        Try
            With PersonInfoDGV
                strTemp1 = Split(BifText, vbCrLf)
                For CopyRowLength = 0 To UBound(strTemp1)
                    strTemp2 = Split(strTemp1(CopyRowLength), vbTab)
                    If CopyRowLength = 0 Then
                        ' For example, in memo mode "1001<tab>note" has two fields and passes. The
                        ' same line with a third field is rejected, and so is any two-field line
                        ' outside memo mode.
                        If strTemp2.Count > DgvColumnCount Then
                            ShowInformationBox(Me, "最大列数を越えてしまいます。選択し直してください。")
                            Return False
                        End If
                    End If

                    ' Rows.Count - 1 is the new-entry row. For example, take three data rows plus
                    ' the new row and a three-line paste at row 2: the first line goes into row 2,
                    ' and the next two each reach index Count - 1, so a row is added before each
                    ' is written. A blank line whose target lies past the new-entry row ends the
                    ' loop.
                    If Me.PersonInfoDGV.Rows.Count - 1 = CInt(copyRowIndexArray(0)) + CopyRowLength And Not strTemp1(CopyRowLength).Trim.Equals("") Then
                        Me.PersonInfoDGV.Rows.Add()
                    ElseIf Me.PersonInfoDGV.Rows.Count - 1 < CInt(copyRowIndexArray(0)) + CopyRowLength And strTemp1(CopyRowLength).Trim.Equals("") Then
                        Exit For
                    End If
                    Dim i As Integer
                    For i = 0 To UBound(strTemp2)
                        ' Trim with a Char removes leading and trailing double quotes, so a quoted
                        ' "1001" is stored as 1001.
                        strTemp2(i) = strTemp2(i).Trim(CType("""", Char))
                        strTemp2(i) = strTemp2(i).Replace(vbCr, "↓").Replace(vbLf, "↓")
                        ' The Item indexer takes the column first and the row second.
                        .Item(CInt(copyColumnIndexArray(0)) + i, CInt(copyRowIndexArray(0)) + CopyRowLength).Value = strTemp2(i)
                        ' Locks the check box of each row written to, including rows just added.
                        PersonInfoDGV.Rows(CInt(copyRowIndexArray(0)) + CopyRowLength).Cells(0).ReadOnly = True
                    Next

                Next
            End With
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "データ表示時にエラーが発生しました。", ex)
            PersonInfoDGV.Rows.Clear()
            flag = False
        End Try

        Return flag
    End Function

    ''' <summary>
    ''' Validates the grid before reading, after pasting and after importing. An empty grid shows a
    ''' message, removes the dynamic column for the current target and returns False. Otherwise each
    ''' number must be present, parse as a Long and be at most 11 characters long, and each memo
    ''' must be at most 200 characters. A failing cell turns red, and its row's check box is cleared
    ''' and locked. Valid numbers are then checked for repeats through removeOverlap, and repeated
    ''' ones are painted red too. It returns True only when no row failed and no number repeats.
    ''' </summary>
    Private Function dgvCheck() As Boolean
        Dim flag As Boolean = True

        If PersonInfoDGV.Rows.Count - 2 < 0 Then
            ShowInformationBox(Me, "項目が入力されていません")
            Select Case CDbl(DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code)
                Case 21, 32, 31
                    If PersonInfoDGV.Columns("col_Change") IsNot Nothing Then
                        PersonInfoDGV.Columns.Remove("col_Change")
                    End If
                Case 99
                    If PersonInfoDGV.Columns("col_MemoNow") IsNot Nothing Then
                        PersonInfoDGV.Columns.Remove("col_MemoNow")
                    End If
                Case Else
                    If PersonInfoDGV.Columns("col_Property") IsNot Nothing Then
                        PersonInfoDGV.Columns.Remove("col_Property")
                    End If
            End Select
            ' flag is still True here, so this returns False.
            Return Not flag
        End If

        '個人番号が正しい書式かどうか決定
        Dim formatTrue As Boolean = True
        Dim tempIndividualNum As Long = 0
        Dim numDGV As ArrayList = New ArrayList
        Dim i As Integer
        '各々基準を超えていないかチェック
        For i = 0 To PersonInfoDGV.Rows.Count - 2
            '背景色を白に
            PersonInfoDGV.Rows(i).Cells("col_Num").Style.BackColor = Color.White
            ' Every row starts white, so a mark from an earlier check disappears once the value is
            ' fixed.
            If PersonInfoDGV.Rows(i).Cells("col_Num").Value Is Nothing Then
                '選択チェックボックスをクリック不能にする（選択不能）
                PersonInfoDGV.Rows(i).Cells(0).Value = False
                PersonInfoDGV.Rows(i).Cells(0).ReadOnly = True
                PersonInfoDGV.Rows(i).Cells(0).Style.BackColor = Color.DarkGray
                PersonInfoDGV.Rows(i).Cells(0).Style.SelectionBackColor = Color.DarkGray
                PersonInfoDGV.Rows(i).Cells("col_Num").Style.BackColor = Color.Red
                formatTrue = False

            ElseIf (Long.TryParse(CStr(PersonInfoDGV.Rows(i).Cells("col_Num").Value), tempIndividualNum) = False) Or _
                ((CStr(PersonInfoDGV.Rows(i).Cells("col_Num").Value)).Length > 11) Then
                '数値に変換出来なかった場合、又は値が11ケタを超える場合
                '選択チェックボックスをクリック不能にする（選択不能）
                PersonInfoDGV.Rows(i).Cells(0).Value = False
                PersonInfoDGV.Rows(i).Cells(0).ReadOnly = True
                PersonInfoDGV.Rows(i).Cells(0).Style.BackColor = Color.DarkGray
                PersonInfoDGV.Rows(i).Cells(0).Style.SelectionBackColor = Color.DarkGray
                PersonInfoDGV.Rows(i).Cells("col_Num").Style.BackColor = Color.Red
                formatTrue = False
            Else
                ' Numbers are kept as text, so repeats are found by exact string equality: "0123"
                ' and "123" count as different numbers.
                numDGV.Add(CStr(PersonInfoDGV.Rows(i).Cells("col_Num").Value))
            End If

            ' col_Memo is never removed after initializeDataGridView, so memo length is checked
            ' for every target, visible or not.
            If PersonInfoDGV.Columns("col_Memo") IsNot Nothing Then
                '背景色を白に
                PersonInfoDGV.Rows(i).Cells("col_Memo").Style.BackColor = Color.White
                If PersonInfoDGV.Rows(i).Cells("col_Memo").Value IsNot Nothing Then
                    ' For example, a 201-character memo fails and one of exactly 200 characters
                    ' passes.
                    If ((CStr(PersonInfoDGV.Rows(i).Cells("col_Memo").Value)).Length) > 200 Then
                        '選択チェックボックスをクリック不能にする（選択不能）
                        PersonInfoDGV.Rows(i).Cells(0).Value = False
                        PersonInfoDGV.Rows(i).Cells(0).ReadOnly = True
                        PersonInfoDGV.Rows(i).Cells(0).Style.BackColor = Color.DarkGray
                        PersonInfoDGV.Rows(i).Cells(0).Style.SelectionBackColor = Color.DarkGray
                        PersonInfoDGV.Rows(i).Cells("col_Memo").Style.BackColor = Color.Red
                        formatTrue = False
                    End If
                End If
            End If

        Next i
        If formatTrue = False Then
            ShowInformationBox(Me, "登録できない書式が含まれています")
            flag = False
        End If
        ' removeOverlap compares only neighbours, so equal numbers must be made adjacent first.
        ' For example, {"5","3","5"} sorts to {"3","5","5"}. Two unique values against three
        ' entries signal a repeat, and "5" goes into doubleCountArray.
        numDGV.Sort()
        If removeOverlap(numDGV).Count.Equals(numDGV.Count) = False Then
            For i = 0 To PersonInfoDGV.Rows.Count - 2
                ' Every row whose number equals a repeated value is marked, including the first
                ' occurrence.
                If doubleCountArray.Contains(PersonInfoDGV.Rows(i).Cells("col_Num").Value) Then
                    '選択チェックボックスをクリック不能にする（選択不能）
                    PersonInfoDGV.Rows(i).Cells(0).Value = False
                    PersonInfoDGV.Rows(i).Cells(0).ReadOnly = True
                    PersonInfoDGV.Rows(i).Cells(0).Style.BackColor = Color.DarkGray
                    PersonInfoDGV.Rows(i).Cells(0).Style.SelectionBackColor = Color.DarkGray
                    PersonInfoDGV.Rows(i).Cells("col_Num").Style.BackColor = Color.Red
                End If
            Next i
            ' formatTrue is not involved here, so one check can show both messages.
            ShowInformationBox(Me, "重複した値が含まれています")
            flag = False
        End If
        ' removeOverlap only appends, so the list is emptied here for the next call.
        doubleCountArray.Clear()
        Return flag
    End Function

    ''' <summary>
    ''' Expects a sorted list. It returns the first element of each run of equal values and adds
    ''' every further copy to doubleCountArray. For example, {"1","5","5","5"} returns {"1","5"} and
    ''' adds "5" twice. An empty list returns an empty list.
    ''' </summary>
    Private Function removeOverlap(ByRef numArray As ArrayList) As ArrayList
        Dim box_No As ArrayList = New ArrayList
        If numArray.Count > 0 Then
            box_No.Add(numArray(0))
            If numArray.Count > 1 Then
                For j As Integer = 0 To numArray.Count - 2
                    If numArray(j).Equals(numArray((j + 1))) = False Then
                        box_No.Add(numArray(j + 1))
                    Else
                        doubleCountArray.Add(numArray(j))
                    End If
                Next j
            End If
        End If
        Return box_No
    End Function

    ''' <summary>
    ''' Runs every statement in wSqlArray through every command the database layer returns, each
    ''' command bound to its own transaction at Serializable isolation. Any exception while opening
    ''' or executing makes all transactions roll back; otherwise all commit. The connection is
    ''' closed and the commands and transactions are disposed in every case. It returns True only
    ''' when both execution and commit succeeded.
    ''' </summary>
    Private Function modifyElector(ByRef wSqlArray As ArrayList) As Boolean

        Dim bolResult As Boolean = True
        'トランザクション処理用テーブル
        Dim wTable As DataTable = Nothing
        Dim wTransaction As DbTransaction() = Nothing
        Dim wCommand As DbCommand() = Nothing
        Dim intCount As Integer
        Try
            '------------------------------------------------------------
            'データベースをオープンし、コマンドオブジェクトを取得
            '------------------------------------------------------------
            AppGlobal.DB.OpenConnection(False)
            ' Transactions and commands come as arrays, and index i of one is paired with index i
            ' of the other.
            wTransaction = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            wCommand = AppGlobal.DB.GetDataCommand
            For intCount = 0 To wTransaction.Length - 1
                wCommand(intCount).Transaction = wTransaction(intCount)
            Next intCount

            Dim wIndexA As Integer
            Dim wIndexI As Integer
            Dim intIndex As Integer

            '------------------------------------------------------------
            'トランザクション処理
            '------------------------------------------------------------
            For wIndexA = 0 To wSqlArray.Count - 1
                For wIndexI = 0 To wTransaction.Length - 1
                    ' A CommandTimeout of 0 lets the command wait without a time limit.
                    wCommand(wIndexI).CommandTimeout = 0
                    ' The first failure jumps to the Catch, and later statements do not run; the
                    ' rollback below undoes the ones already executed.
                    intIndex = AppGlobal.DB.ExecuteCommandSql(wCommand(wIndexI), DirectCast(wSqlArray(wIndexA), String))
                Next wIndexI
            Next wIndexA
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "選挙人情報の修正中にエラーが発生しました。", ex)
            bolResult = False
        End Try

        Try
            '------------------------------------------------------------
            'コミットもしくはロールバックを行う
            '------------------------------------------------------------
            If wTransaction IsNot Nothing Then
                ' wTransaction is still Nothing when opening failed before it was assigned, and
                ' then nothing is committed or rolled back.
                For intCount = 0 To wTransaction.Length - 1
                    If bolResult = True Then
                        wTransaction(intCount).Commit()
                    Else
                        wTransaction(intCount).Rollback()
                    End If
                Next intCount
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "選挙人情報の修正中にエラーが発生しました。", ex)
            ' A failed commit or rollback also counts as failure.
            bolResult = False
        End Try
        'データベースが開いている場合は、クローズする
        If AppGlobal.DB.IsOpened() = True Then
            AppGlobal.DB.CloseConnection(False)
        End If
        'コマンドオブジェクトが存在する場合は、破棄する
        If wCommand Is Nothing = False Then
            For intCount = 0 To wCommand.Length - 1
                wCommand(intCount).Dispose()
                wCommand(intCount) = Nothing
            Next intCount
            wCommand = Nothing
        End If
        'トランザクションオブジェクトが存在する場合は破棄する
        If wTransaction Is Nothing = False Then
            For intCount = 0 To wTransaction.Length - 1
                wTransaction(intCount).Dispose()
                wTransaction(intCount) = Nothing
            Next intCount
            wTransaction = Nothing
        End If

        '宛名情報が全て無事に修正クエリを実行しているかどうか調べ、そうであればtrue、していなければfalse
        If bolResult Then
            Return bolResult
        End If
        Return bolResult
    End Function

    ''' <summary>
    ''' Adds or removes the dynamic columns to match the chosen target: col_Property for attribute
    ''' codes below 6, col_Change for movement reasons 21, 31 and 32 (headed with the reason's
    ''' name), and col_MemoNow for the memo. Columns belonging to other targets are removed, so
    ''' afterwards only the current target's column remains among these three.
    ''' </summary>
    Private Sub changeColumns()
        Dim managedCode As Integer = Integer.MinValue
        ' For example, code "21" removes col_Property and col_MemoNow if present and adds
        ' col_Change, while "99" removes the first two kinds and adds col_MemoNow.
        managedCode = CInt(DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Code)

        If managedCode < 6 And PersonInfoDGV.Columns("col_Property") Is Nothing Then
            'この場合"col_Property"を存在しない状態から追加する
            PersonInfoDGV.Columns.Add("col_Property", "属性")
            '幅を指定
            PersonInfoDGV.Columns("col_Property").Width = 100
            'この項目は修正対象項目ではないため、クリック不能且つ背景を暗く
            PersonInfoDGV.Columns("col_Property").ReadOnly = True
            PersonInfoDGV.Columns("col_Property").DefaultCellStyle.BackColor = Color.LightGray
            PersonInfoDGV.Columns("col_Property").DefaultCellStyle.SelectionBackColor = Color.LightGray
            '列ヘッダーのソート(平常時OFF)
            PersonInfoDGV.Columns("col_Property").SortMode = DataGridViewColumnSortMode.NotSortable
        ElseIf managedCode >= 6 And PersonInfoDGV.Columns("col_Property") IsNot Nothing Then
            PersonInfoDGV.Columns.Remove("col_Property")
        End If
        Select Case managedCode
            Case 21
                '21(一旦保留)を選択した場合
                If PersonInfoDGV.Columns("col_Change") Is Nothing Then
                    PersonInfoDGV.Columns.Add("col_Change", DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Text)
                    PersonInfoDGV.Columns("col_Change").Width = 100
                    PersonInfoDGV.Columns("col_Change").ReadOnly = True
                    PersonInfoDGV.Columns("col_Change").DefaultCellStyle.BackColor = Color.LightGray
                    PersonInfoDGV.Columns("col_Change").DefaultCellStyle.SelectionBackColor = Color.LightGray
                    PersonInfoDGV.Columns("col_Change").SortMode = DataGridViewColumnSortMode.NotSortable
                Else
                    ' When switching among 21, 31 and 32, the column is kept and only relabelled,
                    ' so its cells keep their values until the next read blanks them.
                    PersonInfoDGV.Columns("col_Change").HeaderText = DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Text
                End If
            Case 31
                '31(誤載)を選択した場合
                If PersonInfoDGV.Columns("col_Change") Is Nothing Then
                    PersonInfoDGV.Columns.Add("col_Change", DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Text)
                    PersonInfoDGV.Columns("col_Change").Width = 100
                    PersonInfoDGV.Columns("col_Change").ReadOnly = True
                    PersonInfoDGV.Columns("col_Change").DefaultCellStyle.BackColor = Color.LightGray
                    PersonInfoDGV.Columns("col_Change").DefaultCellStyle.SelectionBackColor = Color.LightGray
                    PersonInfoDGV.Columns("col_Change").SortMode = DataGridViewColumnSortMode.NotSortable
                Else
                    PersonInfoDGV.Columns("col_Change").HeaderText = DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Text
                End If
            Case 32
                If PersonInfoDGV.Columns("col_Change") Is Nothing Then
                    PersonInfoDGV.Columns.Add("col_Change", DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Text)
                    PersonInfoDGV.Columns("col_Change").Width = 100
                    PersonInfoDGV.Columns("col_Change").ReadOnly = True
                    PersonInfoDGV.Columns("col_Change").DefaultCellStyle.BackColor = Color.LightGray
                    PersonInfoDGV.Columns("col_Change").DefaultCellStyle.SelectionBackColor = Color.LightGray
                    PersonInfoDGV.Columns("col_Change").SortMode = DataGridViewColumnSortMode.NotSortable
                Else
                    PersonInfoDGV.Columns("col_Change").HeaderText = DirectCast(TargetItemCombobox.SelectedItem, CodeItemString).Text
                End If

            Case Else
                If PersonInfoDGV.Columns("col_Change") IsNot Nothing Then
                    PersonInfoDGV.Columns.Remove("col_Change")
                End If
        End Select

        If managedCode.Equals(99) And PersonInfoDGV.Columns("col_MemoNow") Is Nothing Then
            'この場合"col_MemoNow"を存在しない状態から追加する
            PersonInfoDGV.Columns.Add("col_MemoNow", "現在のメモ")
            '幅を指定
            PersonInfoDGV.Columns("col_MemoNow").Width = 100
            'この項目は修正対象項目ではないため、クリック不能且つ背景を暗く
            PersonInfoDGV.Columns("col_MemoNow").ReadOnly = True
            PersonInfoDGV.Columns("col_MemoNow").DefaultCellStyle.BackColor = Color.LightGray
            PersonInfoDGV.Columns("col_MemoNow").DefaultCellStyle.SelectionBackColor = Color.LightGray
            '列ヘッダーのソート(平常時OFF)
            PersonInfoDGV.Columns("col_MemoNow").SortMode = DataGridViewColumnSortMode.NotSortable
        ElseIf managedCode.Equals(99) = False And PersonInfoDGV.Columns("col_MemoNow") IsNot Nothing Then
            PersonInfoDGV.Columns.Remove("col_MemoNow")
        End If
        ' Mono gives the new (*) row no cell for a column added after the row was made, and painting it then fails.
        If PersonInfoDGV.NewRowIndex >= 0 Then
            Do While PersonInfoDGV.Rows(PersonInfoDGV.NewRowIndex).Cells.Count < PersonInfoDGV.ColumnCount
                PersonInfoDGV.Rows(PersonInfoDGV.NewRowIndex).Cells.Add(New DataGridViewTextBoxCell)
            Loop
        End If
    End Sub

End Class
