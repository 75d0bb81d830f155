' Builds and maintains the grids of the personal-information correction form. ChangePersonDGV gets
' its title rows and length-limited entry cells, and ChangeInfoDGV is filled from two master
' tables, first the 住基 rows and then the 選管 rows, which a padded sort key interleaves. A keystroke
' filter is attached to the editing text box according to the cell being edited, and
' double-clicking a date cell opens AcceptCalendar on a scratch cell whose value is copied back.
' mChangeInfoDGV_ZK_Row links the steps: initChangeInfoDGV_Zyuk sets it, initChangeInfoDGV_Senk
' appends after it, and ClearDataDGV cuts the grid back to it.
Option Compare Text

Imports Mirenia.FunctionUtil
Imports Mirenia.SQLite

'=======================================================================================
Partial Public Class 情報修正_個人情報修正
    Inherits 情報修正_Basis

    '----------------------------------------------------------------------------------------------------
    '
    ' データグリッドビューのセルの背景色設定
    '
    '----------------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------------
    ' データグリッドビューのセルの文字色設定
    '----------------------------------------------------------------------------------------------------

    '----------------------------------------------------------------------------------------------------
    '0-1.情報修正_個人情報修正の開始
    '----------------------------------------------------------------------------------------------------
    Private Function initChangePerInfoDGV() As Boolean
        '［デリゲートメソッド］
        '初期化処理：初期化処理を表示用データテーブルをここでデータグリッドビューに反映します。
        '
        ' referrence the limitaion of control
        '
        Dim cb As New ControlBasisCombobox

        '年次更新対象者情報データグリッドビューの制限リセット
        ChangePersonDGV.RowCount = 0

        '年次更新対象者情報データグリッドビュー： r=行
        ChangePersonDGV.RowCount = Me.mChangePersonTitleTBL.Length
        '-------------------------------------------------------------------
        '// 行・列の設定(年次更新対象者情報データグリッドビュー)
        '-------------------------------------------------------------------
        For r As Integer = 0 To Me.mChangePersonTitleTBL.Length - 1
            ' Row headers are numbered from 1, and column 0 takes the title for each row; the row
            ' count was first set to 0 and then to the title count, so no old rows or values
            ' survive a second call.
            ChangePersonDGV.Rows(r).HeaderCell.Value = (r + 1).ToString()
            ChangePersonDGV(0, r).Value = Me.mChangePersonTitleTBL(r)
        Next

        '年次更新対象者情報[生年月日]
        '
        Dim t_zzz_day As New DataGridViewTextBoxCell
        ' Each of the first five rows gets a fresh text box cell in column 2, replacing whatever
        ' cell was there. The cell object is kept in a variable so ReadOnly can still be set after
        ' it is placed. Input limits are 11, 5, 7, 80 and 80 characters for rows 0 to 4, so
        ' mChangePersonTitleTBL needs at least five entries or the indexing fails.
        t_zzz_day.MaxInputLength = 11
        ChangePersonDGV(2, 0) = t_zzz_day
        t_zzz_day.ReadOnly = False

        '年次更新対象者情報[読替年月２]
        '
        Dim t_zz_yy_mm As New DataGridViewTextBoxCell
        t_zz_yy_mm.MaxInputLength = 5
        ChangePersonDGV(2, 1) = t_zz_yy_mm
        t_zz_yy_mm.ReadOnly = False

        '年次更新対象者情報[改定年月日１]
        Dim t_zzz_mm_dd As New DataGridViewTextBoxCell
        t_zzz_mm_dd.MaxInputLength = 7
        ChangePersonDGV(2, 2) = t_zzz_mm_dd
        t_zzz_mm_dd.ReadOnly = False

        '年次更新対象者情報[改定事項]
        Dim t_ITEM_MAX As New DataGridViewTextBoxCell
        t_ITEM_MAX.MaxInputLength = 80
        ChangePersonDGV(2, 3) = t_ITEM_MAX
        t_ITEM_MAX.ReadOnly = False

        '年次更新対象者情報[選管・住基の区分]
        Dim t_SUMMARY_MAX As New DataGridViewTextBoxCell
        t_SUMMARY_MAX.MaxInputLength = 80
        ChangePersonDGV(2, 4) = t_SUMMARY_MAX
        t_SUMMARY_MAX.ReadOnly = False

        ' Here r runs over columns 1 and 2, not rows. Both the title and value cells of rows 3 and
        ' 4, the two 80-character rows, get the personal font built from one font family and the
        ' grid's default style. These cells must be text box cells or the CType cast throws.
        Dim t_FontFamily As System.Drawing.FontFamily = Me.GetFontFamilyForPersonal()
        Dim t_CellStyle As DataGridViewCellStyle = ChangePersonDGV.DefaultCellStyle
        For r As Integer = 1 To 2
            Me.SetFontForPersonal(CType(ChangePersonDGV(r, 3), DataGridViewTextBoxCell), t_FontFamily, t_CellStyle)
            Me.SetFontForPersonal(CType(ChangePersonDGV(r, 4), DataGridViewTextBoxCell), t_FontFamily, t_CellStyle)
        Next

        ' The result is always True; no step above reports failure.
        Return True
    End Function

    ''' <summary>
    ''' Opens the calendar dialog for the date rows 2, 5, 8, 20, 21 and 33 of column 2, the same
    ''' rows that get the date keystroke filter in PersonInfoDGV_EditingControlShowing. Header
    ''' clicks carry index -1 and never match.
    ''' </summary>
    Private Sub PersonInfoDGV_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PersonInfoDGV.CellDoubleClick

        If (e.ColumnIndex = 2 And e.RowIndex = 2) _
        Or (e.ColumnIndex = 2 And e.RowIndex = 5) _
        Or (e.ColumnIndex = 2 And e.RowIndex = 8) _
        Or (e.ColumnIndex = 2 And e.RowIndex = 20) _
        Or (e.ColumnIndex = 2 And e.RowIndex = 21) _
        Or (e.ColumnIndex = 2 And e.RowIndex = 33) Then
            ' Read-only cells are left alone, so the dialog cannot change a locked value.
            If Me.PersonInfoDGV(e.ColumnIndex, e.RowIndex).ReadOnly = True Then Return

            ' 日付変換

            Dim t_Cell As New DataGridViewTextBoxCell

            ' The dialog works on a detached scratch cell, not on the grid cell itself. Whatever
            ' value that cell holds after the dialog closes is written back, so a dialog that
            ' leaves it untouched restores the original value.
            t_Cell.Value = Me.PersonInfoDGV(e.ColumnIndex, e.RowIndex).Value
            Dim t_AcceptCalendar As New AcceptCalendar(t_Cell, FormBasis)

            t_AcceptCalendar.ShowDialog(FormBasis)

            Me.PersonInfoDGV(e.ColumnIndex, e.RowIndex).Value = t_Cell.Value

            ' The value was set by code rather than typed, so PersonInfoDGV_CellEndEdit is called
            ' by hand with the same arguments to run the end-of-edit handling for it.
            Call PersonInfoDGV_CellEndEdit(sender, e)

            ' The label cell to the left is selected first and then the date cell, so the
            ' selection ends on the edited cell.
            PersonInfoDGV(e.ColumnIndex - 1, e.RowIndex).Selected = True
            PersonInfoDGV(e.ColumnIndex, e.RowIndex).Selected = True
        End If
    End Sub

    '//**********************************************************************************************************
    '//* 
    '//*  Function Name   :PersonInfoDGV_EditingControlShowing
    '//*
    '//*  Creation Date   :2008/10/xx
    '//*
    '//**********************************************************************************************************
    Private Sub PersonInfoDGV_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles _
    PersonInfoDGV.EditingControlShowing, _
    ChangePersonDGV.EditingControlShowing
        ' DataGridView reuses one editing control across cells, so both filters are removed before
        ' either is added. Otherwise a filter attached for an earlier cell would stay active, and
        ' handlers would stack up on each edit. Removing a handler that is not attached does
        ' nothing. In the conditions below, And binds tighter than Or, so each pair tests column 2
        ' together with one row.
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim dgv As DataGridView = CType(sender, DataGridView)
            Dim tb As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)

            ' イベントハンドラを削除 
            RemoveHandler tb.KeyPress, AddressOf PersonInfoDGVTextBox_KeyPress0
            RemoveHandler tb.KeyPress, AddressOf PersonInfoDGVTextBox_KeyPress2

            If dgv Is Me.PersonInfoDGV Then
                'Basic情報(個人/宛名)の入力制御

                ' イベントハンドラを設定 
                If dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 0 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 12 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 13 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 14 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 15 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 16 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 17 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 22 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 23 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 28 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 30 Then

                    ' Rows 0, 12 to 17, 22, 23, 28 and 30 accept digits only.
                    AddHandler tb.KeyPress, AddressOf PersonInfoDGVTextBox_KeyPress0
                End If
                If dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 2 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 5 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 8 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 20 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 21 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 33 Then

                    ' Rows 2, 5, 8, 20, 21 and 33, the date cells that also open the calendar,
                    ' accept the date character set.
                    AddHandler tb.KeyPress, AddressOf PersonInfoDGVTextBox_KeyPress2
                End If

            ElseIf dgv Is Me.ChangePersonDGV Then
                '異動者情報の入力制御

                ' イベントハンドラを設定 
                If dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 1 _
                Or dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 2 Then


                    ' In ChangePersonDGV, rows 1 and 2 take digits only, matching their 5- and
                    ' 7-character limits set in initChangePerInfoDGV.
                    AddHandler tb.KeyPress, AddressOf PersonInfoDGVTextBox_KeyPress0

                ElseIf dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 0 Then

                    ' Row 0, the 11-character birth date cell, takes the date character set.
                    AddHandler tb.KeyPress, AddressOf PersonInfoDGVTextBox_KeyPress2

                End If
            End If
        End If

        ' For a combo box opened at column 2, row 1 of either grid, the editing control is stored
        ' in mDataGridViewComboBox_evt, and its SelectedIndexChanged is routed to
        ' mDataGridViewComboBox_evt_SelectedIndexChanged.
        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            Dim dgv As DataGridView = CType(sender, DataGridView)
            Dim cmb As DataGridViewComboBoxEditingControl = CType(e.Control, DataGridViewComboBoxEditingControl)

            If dgv.CurrentCell.ColumnIndex = 2 And dgv.CurrentCell.RowIndex = 1 Then
                mDataGridViewComboBox_evt = CType(e.Control, DataGridViewComboBoxEditingControl)
                AddHandler mDataGridViewComboBox_evt.SelectedIndexChanged, AddressOf mDataGridViewComboBox_evt_SelectedIndexChanged
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting Handled to True drops the keystroke before the text box sees it, so only 0 to 9 and
    ''' backspace get through, and every other character is discarded.
    ''' </summary>
    Private Sub PersonInfoDGVTextBox_KeyPress0(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        ' 数値のみ(0～9)と制御文字の入力を許可する 
        If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> vbBack Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Allows digits, backspace, slash, the letters m, t, s and h in either case, and any character
    ''' that AppGlobal.Format.IsEraNameAlphabetical accepts. The keystroke is dropped only when
    ''' every one of these tests fails.
    ''' </summary>
    Private Sub PersonInfoDGVTextBox_KeyPress2(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        ' 数値のみ(0～9)と特定の英字の入力を許可する 
        If (e.KeyChar < "0"c Or e.KeyChar > "9"c) _
        And e.KeyChar <> vbBack _
        And e.KeyChar <> "m"c _
        And e.KeyChar <> "t"c _
        And e.KeyChar <> "s"c _
        And e.KeyChar <> "h"c _
        And e.KeyChar <> "M"c _
        And e.KeyChar <> "T"c _
        And e.KeyChar <> "S"c _
        And e.KeyChar <> "H"c _
        And AppGlobal.Format.IsEraNameAlphabetical(e.KeyChar) = False _
        And e.KeyChar <> vbBack _
        And e.KeyChar <> "/"c Then
            e.Handled = True
        End If
    End Sub

    '//**********************************************************************************************************
    '//* 
    '//*  Function Name   :initChangeInfoDGV_Zyuk
    '//*
    '//*  Creation Date   :2008/10/xx
    '//*
    '//**********************************************************************************************************
    Private Function initChangeInfoDGV_Zyuk() As Boolean
        '［デリゲートメソッド］
        '初期化処理：初期化処理を表示用データテーブルをここでデータグリッドビューに反映します。
        Dim t_DataTable As New DataTable
        '
        '// コンボボックスの設定
        '
        Dim cb As New ControlBasisCombobox

        '住基住基設定の取得
        If Me.GetMasterDataCodeItemString(False, "異動事由住基マスタ", "CodeI", "DataS", "DataI", cb, t_DataTable, Nothing) = False Then

        End If
        '年次更新対象者情報データグリッドビューの制限リセット
        ChangeInfoDGV.RowCount = 0
        '年次更新対象者情報データグリッドビュー： r=行
        ChangeInfoDGV.RowCount = t_DataTable.Rows.Count
        ' Loads the 異動事由住基マスタ codes into t_DataTable and sizes ChangeInfoDGV to exactly that many
        ' rows, after a reset to zero that discards earlier rows. The count is stored in
        ' mChangeInfoDGV_ZK_Row. initChangeInfoDGV_Senk uses it as the offset for its appended
        ' rows and ClearDataDGV as the size to cut back to, so this must run before either. An
        ' empty result leaves the grid with no rows.
        Me.mChangeInfoDGV_ZK_Row = Me.ChangeInfoDGV.RowCount
        '-------------------------------------------------------------------
        '// 住基情報の設定(年次更新対象者情報データグリッドビュー)
        '-------------------------------------------------------------------
        For r As Integer = 0 To t_DataTable.Rows.Count - 1

            ' Column 0 shows the group label, and column 5 holds the group flag: "0" for 住基 rows
            ' and "1" for 選管 rows. ClearDataDGV sorts on this flag.
            Me.ChangeInfoDGV(0, r).Value = "住基設定"
            Me.ChangeInfoDGV(5, r).Value = "0"


            ' Column 1 shows the master text, and column 6 keeps its code.
            Me.ChangeInfoDGV(1, r).Value = Me.GetString(t_DataTable.Rows(r)("Text"))
            Me.ChangeInfoDGV(6, r).Value = Me.GetString(t_DataTable.Rows(r)("Code"))
            ' The sort value is padded to ten digits so the text sort on column 7 matches numeric
            ' order. 7 becomes "0000000007" and 12 becomes "0000000012", which sorts after it,
            ' whereas unpadded "12" would sort before "7".
            Me.ChangeInfoDGV(7, r).Value = String.Format("{0:0000000000}", Me.GetInteger(t_DataTable.Rows(r)("Sort")))


        Next r
    End Function
    Private Function initChangeInfoDGV_Senk(ByVal wNameList As String) As Boolean
        '［デリゲートメソッド］
        '初期化処理：初期化処理の処理を実行します。
        Dim t_DataTable As New DataTable
        '
        '// コンボボックスの設定
        '
        Dim t_NameList As String
        Dim cb As New ControlBasisCombobox

        ' The master key name is wNameList wrapped in fixed text; for example, "XY" gives
        ' "CHRXY1".
        t_NameList = "CHR" & wNameList & "1"

        '選管選管設定の取得
        If Me.GetMasterDataCodeItemString_Senk(False, "汎用マスタ", "CodeI", "DataS", "DataI", t_NameList, t_DataTable) = False Then

        End If
        ' Rows are appended rather than reset, so the 住基 rows from initChangeInfoDGV_Zyuk stay and
        ' the new rows start at index mChangeInfoDGV_ZK_Row. With 3 住基 rows, the first 選管 row
        ' lands at index 3.
        ChangeInfoDGV.RowCount = ChangeInfoDGV.RowCount + t_DataTable.Rows.Count
        For r As Integer = 0 To t_DataTable.Rows.Count - 1

            ' Same column layout as the 住基 rows, but with group flag "1".
            ChangeInfoDGV(0, r + mChangeInfoDGV_ZK_Row).Value = "選管設定"
            ChangeInfoDGV(5, r + mChangeInfoDGV_ZK_Row).Value = "1"


            ChangeInfoDGV(1, r + mChangeInfoDGV_ZK_Row).Value = Me.GetString(t_DataTable.Rows(r)("Text"))
            ChangeInfoDGV(6, r + mChangeInfoDGV_ZK_Row).Value = Me.GetString(t_DataTable.Rows(r)("Code"))
            ChangeInfoDGV(7, r + mChangeInfoDGV_ZK_Row).Value = String.Format("{0:0000000000}", Me.GetInteger(t_DataTable.Rows(r)("Sort")))

        Next r


        ' Sorting on the padded key interleaves both groups by their master sort order. Rows move
        ' together with their header cells, so the row headers are renumbered afterwards.
        Me.ChangeInfoDGV.Sort(Me.ChangeInfoDGV.Columns(7), System.ComponentModel.ListSortDirection.Ascending)


        '--------------------------------------------------------------------
        '// 行ヘッダーの設定(年次更新対象者情報)
        '--------------------------------------------------------------------
        For r As Integer = 0 To Me.ChangeInfoDGV.Rows.Count - 1
            ' Header numbers follow the displayed order after the sort, starting from 1.
            Me.ChangeInfoDGV.Rows(r).HeaderCell.Value = (r + 1).ToString()
        Next r

        ' Starts the selection on column 2 of the first row; this needs at least one row in the
        ' grid.
        Me.ChangeInfoDGV(2, 0).Selected = True


    End Function



    ''' <summary>
    ''' Only date columns 3 and 4 get the date keystroke filter. The removal comes first for the
    ''' same reason as in PersonInfoDGV_EditingControlShowing: the edit control is reused between
    ''' cells.
    ''' </summary>
    Private Sub ChangeInfoDGV_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles ChangeInfoDGV.EditingControlShowing

        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim dgv As DataGridView = CType(sender, DataGridView)
            Dim tb As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
            ' イベントハンドラを削除 
            RemoveHandler tb.KeyPress, AddressOf ChangeInfoDGVTextBox_KeyPress2


            '異動情報(異動事由コード、異動日、改定事項/実行文)の入力制御
            If dgv.CurrentCell.ColumnIndex = 3 Or dgv.CurrentCell.ColumnIndex = 4 Then

                AddHandler tb.KeyPress, AddressOf ChangeInfoDGVTextBox_KeyPress2

            End If

        End If
    End Sub
    ''' <summary>
    ''' Uses the same character rules as PersonInfoDGVTextBox_KeyPress2. Because this also handles
    ''' the grid's own KeyPress, keys typed while the grid itself has focus are filtered too, not
    ''' only keys typed inside the edit box.
    ''' </summary>
    Private Sub ChangeInfoDGVTextBox_KeyPress2(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ChangeInfoDGV.KeyPress

        PersonInfoDGVTextBox_KeyPress2(sender, e)


    End Sub

    ''' <summary>
    ''' Header clicks give RowIndex -1 and are skipped by the first test; locked cells return before
    ''' the dialog opens.
    ''' </summary>
    Private Sub ChangeInfoDGV_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ChangeInfoDGV.CellDoubleClick
        If e.RowIndex >= 0 And (e.ColumnIndex = 3 Or e.ColumnIndex = 4) Then
            If Me.ChangeInfoDGV(e.ColumnIndex, e.RowIndex).ReadOnly = True Then Return
            Dim t_Cell As New DataGridViewTextBoxCell
            Dim t_DataRowIndex As Integer
            Dim t_strDay As String
            '// 日付変換
            t_Cell.Value = Me.ChangeInfoDGV(e.ColumnIndex, e.RowIndex).Value
            ' As in PersonInfoDGV_CellDoubleClick, the calendar edits a scratch cell whose value
            ' is copied back afterwards.
            Dim t_AcceptCalendar As New AcceptCalendar(t_Cell, FormBasis)

            t_AcceptCalendar.ShowDialog(FormBasis)
            Me.ChangeInfoDGV(e.ColumnIndex, e.RowIndex).Value = t_Cell.Value
            Me.ChangeInfoDGV(e.ColumnIndex - 1, e.RowIndex).Selected = True
            Me.ChangeInfoDGV(e.ColumnIndex, e.RowIndex).Selected = True
            ' The loop stops at the row that was clicked, so t_DataRowIndex always equals
            ' e.RowIndex. mChangeDay1 and mChangeDay2 are therefore read by grid row index and
            ' must have an entry for that row.
            For t_DataRowIndex = 0 To Me.ChangeInfoDGV.RowCount - 1
                If e.RowIndex = t_DataRowIndex Then

                    If e.ColumnIndex = 3 Then
                        t_strDay = Me.ChangeInfoDGV(e.ColumnIndex, e.RowIndex).Value
                        ' Column 3 is compared with its stored value in mChangeDay1. A different
                        ' value gets the edited back color and an equal one reverts to normal, so
                        ' picking the original date again clears the mark. A Nothing cell and an
                        ' empty stored string compare as equal here.
                        If t_strDay <> Me.mChangeDay1(t_DataRowIndex) Then
                            Me.ChangeInfoDGV(e.ColumnIndex, e.RowIndex).Style.BackColor = Me.CELL_BACKCOLOR_EDITED
                        Else
                            Me.ChangeInfoDGV(e.ColumnIndex, e.RowIndex).Style.BackColor = Me.CELL_BACKCOLOR_NORMAL
                        End If
                    ElseIf e.ColumnIndex = 4 Then
                        t_strDay = Me.ChangeInfoDGV(e.ColumnIndex, e.RowIndex).Value
                        ' Column 4 follows the same rule, compared against mChangeDay2.
                        If t_strDay <> Me.mChangeDay2(t_DataRowIndex) Then
                            Me.ChangeInfoDGV(e.ColumnIndex, e.RowIndex).Style.BackColor = Me.CELL_BACKCOLOR_EDITED
                        Else
                            Me.ChangeInfoDGV(e.ColumnIndex, e.RowIndex).Style.BackColor = Me.CELL_BACKCOLOR_NORMAL
                        End If
                    End If

                    Exit For
                End If
            Next
        End If
    End Sub



    ''' <summary>
    ''' Only the birth date cell at column 2, row 0 opens the calendar. After the value is copied
    ''' back, PersonInfoDGV_CellEndEdit is called with ChangePersonDGV as sender, so that handler
    ''' receives this grid rather than PersonInfoDGV.
    ''' </summary>
    Private Sub ChangePersonDGV_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ChangePersonDGV.CellDoubleClick

        If e.ColumnIndex = 2 And e.RowIndex = 0 Then
            If Me.ChangePersonDGV(e.ColumnIndex, e.RowIndex).ReadOnly = True Then Return

            ' 日付変換
            Dim t_Cell As New DataGridViewTextBoxCell

            t_Cell.Value = Me.ChangePersonDGV(e.ColumnIndex, e.RowIndex).Value
            Dim t_AcceptCalendar As New AcceptCalendar(t_Cell, FormBasis)

            t_AcceptCalendar.ShowDialog(FormBasis)
            Me.ChangePersonDGV(e.ColumnIndex, e.RowIndex).Value = t_Cell.Value
            Call PersonInfoDGV_CellEndEdit(sender, e)
            Me.ChangePersonDGV(e.ColumnIndex - 1, e.RowIndex).Selected = True
            Me.ChangePersonDGV(e.ColumnIndex, e.RowIndex).Selected = True
        End If
    End Sub


    '//**********************************************************************************************************
    '//* 
    '//*  Function Name   :ClearDataDGV
    '//*
    '//*  Creation Date   :2008/10/xx
    '//*
    '//**********************************************************************************************************
    Private Sub ClearDataDGV(ByVal wkbn As Boolean)
        ' Resets the form for a new entry. Column 2 of every PersonInfoDGV row is always emptied.
        ' Column 1 is emptied too, and when wkbn is True it is then recolored and refilled with
        ' ADD_ITEM_TEXT. ChangeInfoDGV is cut back to its 住基 rows, and their entry columns are
        ' reset.
        Dim t_DataCol As Integer
        Dim t_DataRow As Integer
        ' 新規の時

        For t_DataCol = 1 To 2
            For t_DataRow = 0 To Me.PersonInfoDGV.RowCount - 1
                Me.PersonInfoDGV(t_DataCol, t_DataRow).Value = Nothing
                'Basic情報のクリア
                If t_DataCol = 1 And wkbn = True Then
                    ' Rows 0 to 5, 9, 10, 14 and 18 get the key color and all others the normal
                    ' color; rows 12 and 13 are then decided below.
                    If t_DataRow = 0 Or t_DataRow = 1 Or t_DataRow = 2 Or t_DataRow = 9 Or t_DataRow = 14 Or t_DataRow = 10 Or t_DataRow = 3 Or t_DataRow = 4 Or t_DataRow = 5 Or t_DataRow = 18 Then
                        Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.ForeColor = Me.CELL_FORECOLOR_KEY
                        Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.SelectionForeColor = Me.CELL_FORECOLOR_KEY
                    Else
                        Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.ForeColor = Me.CELL_FORECOLOR_NORMAL
                        Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.SelectionForeColor = Me.CELL_FORECOLOR_NORMAL
                    End If
                    If t_DataRow = 12 Then
                        ' Rows 12 and 13 depend on AppGlobal.System.AcceptTextBook and
                        ' AcceptTextPage respectively. Each row gets the key color only when its
                        ' setting differs from Nothing, and the normal color otherwise.
                        If AppGlobal.System.AcceptTextBook <> Nothing Then
                            Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.ForeColor = Me.CELL_FORECOLOR_KEY
                            Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.SelectionForeColor = Me.CELL_FORECOLOR_KEY
                        Else
                            Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.ForeColor = Me.CELL_FORECOLOR_NORMAL
                            Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.SelectionForeColor = Me.CELL_FORECOLOR_NORMAL
                        End If
                    End If
                    If t_DataRow = 13 Then
                        If AppGlobal.System.AcceptTextPage <> Nothing Then
                            Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.ForeColor = Me.CELL_FORECOLOR_KEY
                            Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.SelectionForeColor = Me.CELL_FORECOLOR_KEY
                        Else
                            Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.ForeColor = Me.CELL_FORECOLOR_NORMAL
                            Me.PersonInfoDGV(t_DataCol, t_DataRow).Style.SelectionForeColor = Me.CELL_FORECOLOR_NORMAL
                        End If
                    End If
                    ' The value is written last, after the clear at the top of the loop, so with
                    ' wkbn True column 1 ends holding ADD_ITEM_TEXT rather than empty.
                    Me.PersonInfoDGV(t_DataCol, t_DataRow).Value = ADD_ITEM_TEXT
                End If
            Next t_DataRow
        Next t_DataCol

        'タブの異動者
        ' The grid may be sorted with both kinds mixed; the 住基 rows ("0" in column 5) are put first
        ' so that the cut keeps them.
        Me.ChangeInfoDGV.Sort(Me.ChangeInfoDGV.Columns(5), System.ComponentModel.ListSortDirection.Ascending)
        ' Lowering RowCount removes rows from the end, so after the sort above only the
        ' mChangeInfoDGV_ZK_Row 住基 rows remain. For example, 4 住基 rows and 3 選管 rows leave the
        ' first 4.
        Me.ChangeInfoDGV.RowCount = Me.mChangeInfoDGV_ZK_Row


        ' For every remaining row, column 2 is reset to False, and columns 3 and 4, the date
        ' columns, are reset to Nothing.
        For t_DataCol = 2 To 4
            For t_DataRow = 0 To Me.ChangeInfoDGV.RowCount - 1
                If t_DataCol = 2 Then
                    Me.ChangeInfoDGV(t_DataCol, t_DataRow).Value = False
                Else
                    Me.ChangeInfoDGV(t_DataCol, t_DataRow).Value = Nothing
                End If
            Next t_DataRow
        Next t_DataCol

        ' Column 8 is emptied in a separate pass over the same rows.
        For t_DataRow = 0 To Me.ChangeInfoDGV.RowCount - 1
            'タブの改定

            Me.ChangeInfoDGV(8, t_DataRow).Value = Nothing


        Next t_DataRow
    End Sub

End Class
