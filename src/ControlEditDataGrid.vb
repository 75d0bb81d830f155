' Extends DataGridView with a built-in context menu for cut, copy, paste, clear, row insert and
' row delete, a color picker for color button cells, and 1-based row numbers in the row headers.
' setEditing is called after row adds and removals, ended cell edits, picked colors and most menu
' edits. It sets the shared mIsEdit flag and raises Editing only when the flag was clear, so
' listeners get one notice until IsEdit is set back to False. Pasted text is split on CRLF and tab
' and written cell by cell through setCellPaste, which converts it for each cell type and turns
' the new-row placeholder into a real row first.
Option Compare Text
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Public Class ControlEditDataGrid
    Inherits DataGridView
    '''<summary>編集時に呼ばれる</summary>
    Public Event Editing As EditingEventHandler
    Public Delegate Sub EditingEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Built in createInnerControl and attached as the grid's ContextMenuStrip; WithEvents lets the
    ''' Handles clauses below bind to it and to its items.
    ''' </summary>
    Private WithEvents CmsData As ContextMenuStrip
    Private WithEvents TsiCut As ToolStripMenuItem
    Private WithEvents TsiCopy As ToolStripMenuItem
    Private WithEvents TsiPaste As ToolStripMenuItem
    Private WithEvents TsiClear As ToolStripMenuItem
    Private WithEvents TssLine As ToolStripSeparator
    Private WithEvents TsiRowInsert As ToolStripMenuItem
    Private WithEvents TsiRowDelete As ToolStripMenuItem
    ''' <summary>
    ''' One dialog serves every color cell, so it opens on the last chosen color when the clicked
    ''' cell has none.
    ''' </summary>
    Private WithEvents DlgColor As ColorDialog
    ''' <summary>
    ''' Set to True only through setEditing, and cleared only by assigning IsEdit = False.
    ''' </summary>
    Private mIsEdit As Boolean = False
    '''<summary>コンストラクタ</summary>
    Public Sub New()
        MyBase.New()
        ' Set on the base property because the Shadows property below ignores its argument;
        ' without header text, copied cells can be pasted back cell for cell.
        MyBase.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        createInnerControl()
        ' The menu has to exist before it can be attached here.
        Me.ContextMenuStrip = CmsData
    End Sub
    '''<summary>編集中かをしめすフラグ</summary>
    Public Property IsEdit() As Boolean
        Get
            Return mIsEdit
        End Get
        Set(ByVal value As Boolean)
            ' Assigning True goes through setEditing, so Editing fires if the flag was clear;
            ' assigning False only clears it, so the next change raises Editing again.
            If value Then
                setEditing()
            Else
                mIsEdit = value
            End If
        End Set
    End Property
    '''<summary>クリップボードへコピーする時の動作。ヘッダーなし。</summary>
    Public Shadows Property ClipboardCopyMode() As DataGridViewClipboardCopyMode
        Get
            ' Reports and forces EnableWithoutHeaderText whatever is assigned, for callers typed
            ' as this class.
            Return DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End Get
        Set(ByVal value As DataGridViewClipboardCopyMode)
            MyBase.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End Set
    End Property
    '''<summary>破棄するときに、すべての子を破棄する。</summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Guarded by CmsData and followed by clearing the fields, so a second Dispose call skips
        ' the child disposes.
        If CmsData IsNot Nothing Then
            CmsData.Dispose()
            TsiCut.Dispose()
            TsiCopy.Dispose()
            TsiPaste.Dispose()
            TsiClear.Dispose()
            TssLine.Dispose()
            TsiRowInsert.Dispose()
            TsiRowDelete.Dispose()
            DlgColor.Dispose()
        End If
        CmsData = Nothing
        TsiCut = Nothing
        TsiCopy = Nothing
        TsiPaste = Nothing
        TsiClear = Nothing
        TssLine = Nothing
        TsiRowInsert = Nothing
        TsiRowDelete = Nothing
        DlgColor = Nothing
        MyBase.Dispose(disposing)
    End Sub
    '''<summary>セルクリック時に色の選択を開き、選択された色を設定する。</summary>
    Protected Overrides Sub OnCellContentClick(ByVal e As DataGridViewCellEventArgs)
        MyBase.OnCellContentClick(e)
        ' Header clicks arrive with index -1 and are ignored here.
        If e.ColumnIndex < 0 Or e.ColumnIndex >= Me.ColumnCount Then
            Return
        End If
        If e.RowIndex < 0 Or e.RowIndex >= Me.RowCount Then
            Return
        End If
        ' Only columns whose cell type is the color button cell, as
        ' ControlEditDataGridColorButtonColumn sets, open the picker.
        If Not Me.Columns(e.ColumnIndex).CellType Is GetType(ControlEditDataGridColorButtonCell) Then
            Return
        End If

        Dim objCell As ControlEditDataGridColorButtonCell = _
            Me.Rows(e.RowIndex).Cells(e.ColumnIndex)
        Dim startColor As Color = Color.Empty
        ' The new-row placeholder's color is never used as the start color.
        If Not Me.Rows(e.RowIndex).IsNewRow Then
            startColor = objCell.Color
        End If

        ' With no start color the dialog keeps whatever color it showed last.
        If Not startColor.Equals(Color.Empty) Then
            DlgColor.Color = startColor
        End If
        If DlgColor.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Rows.Add puts a real row at the placeholder's index and pushes the placeholder down,
            ' so the cell is fetched again at the same indexes to reach the real row.
            If Me.Rows(e.RowIndex).IsNewRow Then
                Me.Rows.Add()
                objCell = Me.Rows(e.RowIndex).Cells(e.ColumnIndex)
            End If
            objCell.Color = DlgColor.Color
            setEditing()
        End If
    End Sub
    '''<summary>セルの編集が終了したときに呼び出される</summary>
    Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
        MyBase.OnCellEndEdit(e)
        setEditing()
    End Sub
    '''<summary>行が追加されたときにもよびだされる</summary>
    Protected Overrides Sub OnRowsAdded(ByVal e As DataGridViewRowsAddedEventArgs)
        MyBase.OnRowsAdded(e)
        ' Rows after an insert shift down, so numbering restarts at the first added row.
        setRowHeaderValue(e.RowIndex)
        setEditing()
    End Sub
    '''<summary>行が削除されたときに呼び出される</summary>
    Protected Overrides Sub OnRowsRemoved(ByVal e As DataGridViewRowsRemovedEventArgs)
        MyBase.OnRowsRemoved(e)
        ' Rows after the removed ones move up, so numbering restarts at the removal index.
        setRowHeaderValue(e.RowIndex)
        setEditing()
    End Sub
    '''<summary>コンテキストメニューの表示のまえに呼ばれる。右クリックされたセルを選択状態にして、選択状態にあるものを選択する。</summary>
    Private Sub CmsData_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles CmsData.Opening
        '右クリックしたセル
        Dim mpCell As Point = MyBase.PointToClient(Control.MousePosition)
        ' The hit test finds what lies under the mouse at the moment the menu opens.
        Dim structHitTestInfo As HitTestInfo = MyBase.HitTest(mpCell.X, mpCell.Y)
        Dim isSelect As Boolean = False
        Select Case structHitTestInfo.Type
            Case DataGridViewHitTestType.Cell
                isSelect = Me.Rows(structHitTestInfo.RowIndex).Cells(structHitTestInfo.ColumnIndex).Selected
            Case DataGridViewHitTestType.RowHeader
                isSelect = Me.Rows(structHitTestInfo.RowIndex).Selected
            Case DataGridViewHitTestType.ColumnHeader
                isSelect = Me.Columns(structHitTestInfo.ColumnIndex).Selected
        End Select
        ' The menu is cancelled unless the clicked cell, row header or column header is already
        ' selected; clicks anywhere else, such as empty space, also cancel it.
        If Not isSelect Then
            e.Cancel = True

            Return
        End If

        Me.TsiPaste.Enabled = Clipboard.ContainsText
        ' Insert needs at least one full row selected; delete needs two or more rows, or one that
        ' is not the placeholder. For example, a lone selected placeholder row disables delete.
        Me.TsiRowInsert.Enabled = (Me.SelectedRows.Count > 0)
        Me.TsiRowDelete.Enabled = (Me.SelectedRows.Count > 1)
        If Me.SelectedRows.Count = 1 Then
            Me.TsiRowDelete.Enabled = Not Me.SelectedRows(0).IsNewRow
        End If
    End Sub
    '''<summary>コピー、切り取り、クリア</summary>
    Private Sub TsiCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsiCopy.Click, TsiCut.Click, TsiClear.Click
        ' One handler serves Copy, Cut and Clear: Copy and Cut write the clipboard, and Cut and
        ' Clear blank the selected cells.
        If Not sender.Equals(TsiClear) Then
            '切り取り、コピーはクリップボードにコピー
            If MyBase.IsCurrentCellInEditMode Then
                ' While a text cell is being edited, only the text selected in its editor is
                ' copied.
                If MyBase.CurrentCell.IsInEditMode And TypeOf MyBase.CurrentCell Is DataGridViewTextBoxCell Then
                    Dim dgtbEdit As DataGridViewTextBoxEditingControl = _
                        MyBase.EditingControl
                    Clipboard.SetDataObject(dgtbEdit.SelectedText)
                Else
                    If MyBase.CurrentCell.EditedFormattedValue IsNot Nothing Then
                        Clipboard.SetDataObject(MyBase.CurrentCell.EditedFormattedValue.ToString)
                    Else
                        Clipboard.SetDataObject(String.Empty)
                    End If
                End If
            Else
                ' Outside edit mode, the grid's selection goes to the clipboard as tab-separated
                ' text without headers.
                Clipboard.SetDataObject(MyBase.GetClipboardContent)
            End If
            ' Reads back the text format and sets it alone, so the clipboard keeps only plain text
            ' and drops the other formats GetClipboardContent supplies.
            Clipboard.SetDataObject(Clipboard.GetData(DataFormats.Text))
        End If

        If Not sender.Equals(TsiCopy) Then
            '貼り付け、切り取り、クリアは貼り付け
            For Each objCell As DataGridViewCell In MyBase.SelectedCells
                ' Header cells (index -1) and read-only cells are left alone; each remaining cell
                ' gets the empty value for its type.
                If objCell.ColumnIndex >= 0 And objCell.RowIndex >= 0 And Not objCell.ReadOnly Then
                    If TypeOf objCell Is ControlEditDataGridColorButtonCell Then
                        DirectCast(objCell, ControlEditDataGridColorButtonCell).Color = Color.Empty
                    ElseIf TypeOf objCell Is DataGridViewCheckBoxCell Then
                        ' Goes through setCheckCell so that a check box being edited shows the
                        ' cleared state.
                        Me.setCheckCell(objCell.RowIndex, objCell.ColumnIndex, False)
                    Else
                        objCell.Value = String.Empty
                    End If
                End If
            Next objCell
        End If
        If Not sender.Equals(TsiCopy) Then
            setEditing()
        End If
    End Sub
    '''<summary>貼り付け</summary>
    Private Sub TsiPaste_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsiPaste.Click
        Dim intRowIndexInsertFrom As Integer
        Dim intColIndexInsetFrom As Integer

        Dim strText As String = Clipboard.GetText

        ' An empty clipboard, or one without text, means nothing to paste.
        If String.IsNullOrEmpty(strText) Then
            Return
        End If

        ' In edit mode the whole text goes into the current cell's editor instead of being spread
        ' over the grid.
        If MyBase.IsCurrentCellInEditMode Then
            Me.setCellPaste(MyBase.CurrentCell.RowIndex, MyBase.CurrentCell.ColumnIndex, strText)
            Return
        End If

        ' MaxValue marks "no anchor found"; it fails the bounds test below, so nothing is pasted
        ' when no cell is selected.
        intRowIndexInsertFrom = Integer.MaxValue
        intColIndexInsetFrom = Integer.MaxValue
        ' With full rows selected, pasting starts at column 0 of the topmost row. Otherwise the
        ' anchor is the smallest row and smallest column across the selected cells, which can come
        ' from different cells: cells (2,5) and (4,1) give (2,1).
        If MyBase.SelectedRows.Count > 0 Then
            For idxRow As Integer = 0 To MyBase.SelectedRows.Count - 1
                If MyBase.SelectedRows(idxRow).Index >= 0 Then
                    intRowIndexInsertFrom = Math.Min(intRowIndexInsertFrom, MyBase.SelectedRows(idxRow).Index)
                End If
            Next idxRow
            intColIndexInsetFrom = 0
        Else
            Dim objCellTemp As DataGridViewCell
            For Each objCellTemp In MyBase.SelectedCells
                If objCellTemp.RowIndex >= 0 And objCellTemp.ColumnIndex >= 0 Then
                    intRowIndexInsertFrom = Math.Min(intRowIndexInsertFrom, objCellTemp.RowIndex)
                    intColIndexInsetFrom = Math.Min(intColIndexInsetFrom, objCellTemp.ColumnIndex)
                End If
            Next objCellTemp
        End If

        If intRowIndexInsertFrom >= MyBase.RowCount Or intColIndexInsetFrom >= MyBase.ColumnCount Then
            Return
        End If

        Dim idxRow2 As Integer
        Dim idxCol2 As Integer

        ' Example: "a<tab>b<CRLF>c" puts a and b in the anchor row's first two columns and c in
        ' the next row. A trailing CRLF yields an empty last line, which is skipped.
        Dim strRow() As String = Split(strText, vbCrLf)

        For idxRow2 = 0 To strRow.Length - 1
            '1行目からisnullじゃないとは限らない
            If intRowIndexInsertFrom + idxRow2 >= MyBase.RowCount Then
                Exit For
            End If
            If Not String.IsNullOrEmpty(strRow(idxRow2)) Then
                Dim strCol() As String = Split(strRow(idxRow2), vbTab)
                For idxCol2 = 0 To strCol.Length - 1
                    ' Values past the last column are dropped.
                    If intColIndexInsetFrom + idxCol2 < MyBase.ColumnCount Then
                        Me.setCellPaste(intRowIndexInsertFrom + idxRow2, intColIndexInsetFrom + idxCol2, strCol(idxCol2))
                    End If
                Next idxCol2
            End If
        Next idxRow2

        setEditing()
    End Sub
    '''<summary>行削除</summary>
    Private Sub TsiRowDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsiRowDelete.Click
        Dim objRow As DataGridViewRow
        ' The placeholder row cannot be removed, so it is skipped.
        For Each objRow In MyBase.SelectedRows
            If Not objRow.IsNewRow Then
                MyBase.Rows.Remove(objRow)
            End If
        Next objRow
        setEditing()
    End Sub
    '''<summary>行挿入</summary>
    Private Sub TsiRowInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsiRowInsert.Click
        Dim intInsertRow As Integer
        Dim idxCount As Integer
        Dim idxCol As Integer
        intInsertRow = Integer.MaxValue
        ' Finds the topmost selected row; as many rows as are selected are inserted there.
        ' Example: rows 3 and 5 selected insert two blank rows at 3 and 4.
        For idxCount = 0 To MyBase.SelectedRows.Count - 1
            intInsertRow = Math.Min(intInsertRow, MyBase.SelectedRows(idxCount).Index)
        Next idxCount
        ' With no rows selected, intInsertRow stays MaxValue and nothing is inserted.
        If intInsertRow < MyBase.RowCount Then
            MyBase.Rows.Insert(intInsertRow, MyBase.SelectedRows.Count)
            For idxCount = intInsertRow To intInsertRow + MyBase.SelectedRows.Count - 1
                ' Each new cell is reset by type so it shows no color, unchecked, no combo choice
                ' or empty text.
                For idxCol = 0 To MyBase.ColumnCount - 1
                    If TypeOf MyBase.Rows(idxCount).Cells(idxCol) Is ControlEditDataGridColorButtonCell Then
                        DirectCast(MyBase.Rows(idxCount).Cells(idxCol), ControlEditDataGridColorButtonCell).Color = Color.Empty
                    ElseIf TypeOf MyBase.Rows(idxCount).Cells(idxCol) Is DataGridViewCheckBoxCell Then
                        setCheckCell(idxCount, idxCol, False)
                    ElseIf TypeOf MyBase.Rows(idxCount).Cells(idxCol) Is DataGridViewComboBoxCell Then
                        MyBase.Rows(idxCount).Cells(idxCol).Value = Nothing
                    Else
                        MyBase.Rows(idxCount).Cells(idxCol).Value = String.Empty
                    End If
                Next
            Next idxCount
            setEditing()
        End If
    End Sub
    '''<summary>コントロールの作成</summary>
    Private Sub createInnerControl()
        Me.DlgColor = New ColorDialog
        Me.CmsData = New ContextMenuStrip
        Me.TsiCut = New ToolStripMenuItem
        Me.TsiCopy = New ToolStripMenuItem
        Me.TsiPaste = New ToolStripMenuItem
        Me.TsiClear = New ToolStripMenuItem
        Me.TssLine = New ToolStripSeparator
        Me.TsiRowInsert = New ToolStripMenuItem
        Me.TsiRowDelete = New ToolStripMenuItem
        ' The array order is the menu order; the separator divides cell actions from row actions.
        Me.CmsData.Items.AddRange(New ToolStripItem() {Me.TsiCut, Me.TsiCopy, Me.TsiPaste, Me.TsiClear, Me.TssLine, Me.TsiRowInsert, Me.TsiRowDelete})
        Me.CmsData.Name = "CmsData"
        Me.CmsData.Width = 153
        Me.CmsData.Height = 164
        Me.TsiCut.Name = "TsiCut"
        ' Ctrl+X, Ctrl+C and Ctrl+V reach these items through their shortcut keys; Clear has no
        ' shortcut.
        Me.TsiCut.ShortcutKeys = CType((Keys.Control Or Keys.X), Keys)
        Me.TsiCut.Width = 152
        Me.TsiCut.Height = 22
        Me.TsiCut.Text = "切り取り"
        Me.TsiCopy.Name = "TsiCopy"
        Me.TsiCopy.ShortcutKeys = CType((Keys.Control Or Keys.C), Keys)
        Me.TsiCopy.Width = 152
        Me.TsiCopy.Height = 22
        Me.TsiCopy.Text = "コピー"
        Me.TsiPaste.Name = "TsiPaste"
        Me.TsiPaste.ShortcutKeys = CType((Keys.Control Or Keys.V), Keys)
        Me.TsiPaste.Width = 152
        Me.TsiPaste.Height = 22
        Me.TsiPaste.Text = "貼り付け"
        Me.TsiClear.Name = "TsiClear"
        Me.TsiClear.Width = 152
        Me.TsiClear.Height = 22
        Me.TsiClear.Text = "内容の消去"
        Me.TssLine.Name = "TssLine"
        Me.TssLine.Width = 149
        Me.TssLine.Height = 6
        Me.TsiRowInsert.Name = "TsiRowInsert"
        Me.TsiRowInsert.Width = 152
        Me.TsiRowInsert.Height = 22
        Me.TsiRowInsert.Text = "行の挿入"
        Me.TsiRowDelete.Name = "TsiRowDelete"
        Me.TsiRowDelete.Width = 152
        Me.TsiRowDelete.Height = 22
        Me.TsiRowDelete.Text = "行の削除"
        Me.CmsData.SuspendLayout()
    End Sub
    '''<summary>セルに文字列を設定する。</summary>
    Private Sub setCellPaste(ByRef intRowIndex As Integer, ByRef intColIndex As Integer, ByRef strText As String)
        If intRowIndex < 0 Or intRowIndex >= MyBase.RowCount Or intColIndex < 0 Or intColIndex >= MyBase.ColumnCount Then
            Return
        End If
        ' A real row is added at the placeholder's place, and the same index then refers to it.
        If MyBase.Rows(intRowIndex).IsNewRow Then
            MyBase.Rows.Add()
        End If
        Dim objCell As DataGridViewCell = MyBase.Rows(intRowIndex).Cells(intColIndex)
        If objCell.ReadOnly Then
            Return
        End If
        If TypeOf objCell Is ControlEditDataGridColorButtonCell Then
            ' The string goes to the cell's hex parser; text that does not parse leaves the cell
            ' with no color.
            DirectCast(objCell, ControlEditDataGridColorButtonCell).Value = strText
        ElseIf TypeOf objCell Is DataGridViewCheckBoxCell Then
            Dim isSelect As Boolean = False
            ' Convert.ToBoolean accepts True or False in any letter case; any other text unchecks
            ' the box.
            If Not String.IsNullOrEmpty(strText) Then
                Try
                    isSelect = Convert.ToBoolean(strText)
                Catch ex As Exception
                    isSelect = False
                End Try
            End If
            setCheckCell(intRowIndex, intColIndex, isSelect)
        ElseIf TypeOf objCell Is DataGridViewComboBoxCell Then
            ' The cell is cleared first, so text that matches no item leaves it empty.
            objCell.Value = Nothing
            If String.IsNullOrEmpty(strText) Then
                Return
            End If
            Dim cmbCell As DataGridViewComboBoxCell = DirectCast(objCell, DataGridViewComboBoxCell)
            If cmbCell.DataSource Is Nothing Then
                Return
            End If
            ' Only a CodeItemInteger array data source is searched; any other source leaves the
            ' cell empty.
            If Not TypeOf cmbCell.DataSource Is CodeItemInteger() Then
                Return
            End If
            Dim itms() As CodeItemInteger = _
                DirectCast(cmbCell.DataSource, CodeItemInteger())
            ' The display text is tried first; after that the text is read as a number, which must
            ' equal one item's Code.
            For intCnt As Integer = 0 To itms.Length - 1
                If itms(intCnt).Text.Equals(strText) Then
                    objCell.Value = itms(intCnt).Code
                    Return
                End If
            Next intCnt

            Dim iValue As Integer = Integer.MaxValue
            If AppGlobal.Format.TryParseInteger(strText, iValue) Then
                For idxItm As Integer = 0 To itms.Length - 1
                    If itms(idxItm).Code = iValue Then
                        objCell.Value = iValue
                        Return
                    End If
                Next idxItm
            End If

        ElseIf TypeOf objCell Is DataGridViewTextBoxCell Then
            Dim intMaxLength As Integer = DirectCast(objCell, DataGridViewTextBoxCell).MaxInputLength
            If objCell.IsInEditMode Then
                Dim EditControl As DataGridViewTextBoxEditingControl = DirectCast(MyBase.EditingControl, DataGridViewTextBoxEditingControl)
                ' Room left is MaxInputLength minus the text that stays, because the selection is
                ' overwritten. Example: with a maximum of 10 and 8 characters of which 3 are
                ' selected, 5 remain, so pasting seven characters inserts the first five.
                Dim intLength As Integer = intMaxLength - (EditControl.TextLength - EditControl.SelectionLength)
                If strText.Length > intLength Then
                    EditControl.Paste(strText.Substring(0, intLength))
                Else
                    EditControl.Paste(strText)
                End If
            Else
                ' Outside edit mode the text is cut to MaxInputLength.
                If strText.Length > intMaxLength Then
                    objCell.Value = strText.Substring(0, intMaxLength)
                Else
                    objCell.Value = strText
                End If
            End If
        End If
    End Sub
    '''<summary>チェックセルの値を設定する。</summary>
    Private Sub setCheckCell(ByRef intRowIndex As Integer, ByRef intColIndex As Integer, ByRef isSelect As Boolean)
        If intRowIndex < 0 Or intRowIndex >= MyBase.RowCount Or intColIndex < 0 Or intColIndex >= MyBase.ColumnCount Then
            Return
        End If
        Dim objCell As DataGridViewCell = MyBase.Rows(intRowIndex).Cells(intColIndex)
        objCell.Value = isSelect
        ' If the cell is being edited, the current cell moves to a neighbour and back, which ends
        ' the edit so the check box shows the value just set.
        If objCell.IsInEditMode Then
            ' The neighbour is the row below, else the cell to the left, else the cell to the
            ' right; a one-cell grid has none, and the cell simply stays current.
            If intRowIndex < MyBase.RowCount - 1 Then
                MyBase.CurrentCell = MyBase.Rows(intRowIndex + 1).Cells(intColIndex)
            ElseIf intColIndex > 0 Then
                MyBase.CurrentCell = MyBase.Rows(intRowIndex).Cells(intColIndex - 1)
            ElseIf intColIndex < MyBase.ColumnCount - 1 Then
                MyBase.CurrentCell = MyBase.Rows(intRowIndex).Cells(intColIndex + 1)

            End If
            MyBase.CurrentCell = objCell
        End If
    End Sub
    '''<summary>編集フラグをセットしイベントを発生させる</summary>
    Private Sub setEditing()
        ' Editing is raised only on the change from not edited to edited.
        If mIsEdit Then Return
        mIsEdit = True
        RaiseEvent Editing(Me, New EventArgs)
    End Sub
    '''<summary>行ヘッダーセルの値を表示する</summary>
    Private Sub setRowHeaderValue(ByRef intTopRowIndex As Integer)
        ' Numbers are 1-based and the placeholder row keeps a blank header. A negative start is
        ' clamped to 0, and a start past the last row loops zero times.
        For idxRow As Integer = Math.Max(0, intTopRowIndex) To MyBase.RowCount - 1
            If Not MyBase.Rows(idxRow).IsNewRow Then
                MyBase.Rows(idxRow).HeaderCell.Value = (idxRow + 1).ToString
            End If
        Next idxRow
        ' Header width follows the number of digits, for example when rows go from 9 to 10.
        ' With no rows Mono sizes the headers to 0 and throws (a width under 4), so it is skipped.
        If MyBase.RowCount > 0 Then MyBase.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders)
    End Sub
End Class
