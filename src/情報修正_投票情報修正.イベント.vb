' Drives a screen for correcting one person's vote records per election. The person is found
' through the barcode number boxes or through kana and birthday, searchElection fills column 2 of
' DgvElectionList, and 更新 saves through updateVoteInfo, or deletes through DeleteVoteInfo while
' Alt is held. Form_Load disables the form and prepares controls and masters; Form_Shown enables
' it again after a direct load when mIsPersonFix is set. Holding Ctrl turns BtnSearch into 再検索 and
' holding Alt turns BtnUpdate into 取消, which the click handlers read back from the button text and
' from mDelFlg. The copy panel lets the edited values be saved under another election of the same
' day and list through the NoVote keys, and mUpdated becomes the DialogResult on close. Option
' Compare Text makes the caption and string comparisons here text-based.
Option Compare Text

Partial Public Class 情報修正_投票情報修正
    Inherits 情報修正_Basis

#Region " イベント用 "

    ''' <summary>
    ''' Saves the personal panel's original border and label colours so BtnConditionClearness_Click
    ''' can restore them, then leaves the form disabled with a wait cursor; Form_Shown is what turns
    ''' it back on.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'プロパティ設定
        Me.PERSONAL_BORDER_COLOR = PnlPersonal.BorderColor
        Me.PERSONAL_BORDER_WIDTH = PnlPersonal.BorderWidth
        Me.PERSONAL_LABEL_COLOR = LblNameKanji.BackColor

        Dim sErrInfo As String = String.Empty

        '基底クラスを初期化して下さい
        Me.InitializeErrorBox(Me, AppGlobal.System)

        ' The form stays disabled and shows the wait cursor until Form_Shown has finished its
        ' optional direct load.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        '検索欄をクリア
        Me.clearControlSearch()
        '入力欄をクリア
        Me.clearControlInput(True)
        '検索ラベル設定
        Me.clearSearchLabel()

        'ボタン設定
        Me.BtnSearch.Enabled = True
        Me.BtnConditionClearness.Enabled = True
        Me.BtnReturn.Enabled = True

        ' Re-search stays off until data has been loaded; bBtnReSearchEnableFlg always mirrors
        ' this button's state and is what the 再検索 branch of BtnSearch_Click checks.
        Me.BtnReBtnSearch.Enabled = False
        bBtnReSearchEnableFlg = False
        Me.BtnUpdate.Enabled = False

        '誰が入ったかわかるようにする（2009/04/01追加）
        DgvElectionList.Columns(0).ReadOnly = True
        ' Columns 0 and 1 are locked and greyed; column 2 is the editable value column that every
        ' grid handler below works on.
        DgvElectionList.Columns(1).ReadOnly = True
        DgvElectionList.Columns(0).DefaultCellStyle.BackColor = Color.LightGray
        DgvElectionList.Columns(1).DefaultCellStyle.BackColor = Color.LightGray

        'マスター設定
        Me.GetMasterDataBarcode()

        '数値キーパッド初期化
        initializeNumberPanel()

        'フォント設定
        Me.SetFontForPersonal(LblNameKanji, LblAddress1, LblAddress2)


        'マスターの使用
        Try

            ' A master load failure is reported but does not stop the form; getElectionCopyCmb
            ' later uses MstConstituency to turn a polls code into a counting code.
            MstConstituency = New Constituency()
            MstConstituency.GetData(AppGlobal.DB)

        Catch ex As Exception

            Me.ShowErrorBox(AppGlobal.User, "マスターデータの取得中にエラーが発生しました。", ex)

        End Try

    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　Shownイベント
    '機能説明：
    '　　
    '引数：
    '　　　　sender  - <I>(Object)   発生元のコントロール情報
    '　　　　e       - <I>(EventArgs)イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' The grid is rebuilt first. When mIsPersonFix is set, the person keyed by
        ' mKeyPersonNumber, mKeyListKindCode and mKeyExecuteDay is shown and searched at once, and
        ' bolDataFlg becomes True only when the grid build, the display and the search all
        ' succeed.
        Dim bolDgvFlg As Boolean = Me.createDataGridViewContorol()
        Dim bolDataFlg As Boolean = False

        'セル選択クリア
        Me.DgvElectionList.ClearSelection()

        '移動元入力欄を無効に
        Me.PnlCopy.Enabled = False

        '対象人物が特定している場合
        If bolDgvFlg And mIsPersonFix Then

            '人物データ取得
            Dim drSource As DataRow = Me.getPersonData(mKeyPersonNumber, mKeyListKindCode, mKeyExecuteDay)

            '表示
            bolDgvFlg = Me.showSearchData(drSource)

            ' showSearchData's result replaces bolDgvFlg. searchElection runs only after the
            ' person is shown, and it gets bolHasVoteFlg, which is False, the same argument the
            ' plain 検索 path passes.
            If bolDgvFlg Then

                '登録ありフラグ
                Dim bolHasVoteFlg As Boolean = False

                '選挙検索
                If Me.searchElection(bolHasVoteFlg) Then
                    bolDataFlg = True
                End If

            End If

        End If

        '登録ありの場合
        If bolDataFlg Then

            ' After a successful direct load every editing path is opened, including re-search and
            ' the copy panel.
            Me.BtnSearch.Enabled = True
            Me.PnlElectionList.Enabled = True
            Me.BtnUpdate.Enabled = True

            Me.BtnReBtnSearch.Enabled = True
            bBtnReSearchEnableFlg = True

            '移動元も更新可能にする。
            Me.PnlCopy.Enabled = True

            ' Reader-level users still see the data but cannot save or use the copy panel; this
            ' check comes last so it overrides the enables above.
            If AppGlobal.User.IsLevelReader(False) Then
                Me.BtnUpdate.Enabled = False
                'Ver1.0.1.3移動元も更新不可にする。
                PnlCopy.Enabled = False
            End If

        Else

            '対象が特定している場合は閉じる
            If mIsPersonFix Then
                ' A form opened for a fixed person closes when that person or their records cannot
                ' be loaded; the Return also skips re-enabling the form.
                Me.Close()
                Return
            End If

            ' Without fixed data the form waits for a manual search; BtnUpdate stays disabled as
            ' Form_Load left it.
            Me.PnlElectionList.Enabled = False
            Me.BtnSearch.Enabled = True

            Me.BtnReBtnSearch.Enabled = False
            bBtnReSearchEnableFlg = False

        End If


        ' Undoes the wait state entered in Form_Load.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Releases the row and master references and the barcode master, and returns mUpdated as the
    ''' DialogResult, so it is Yes only if BtnUpdate_Click saved or deleted successfully during the
    ''' session.
    ''' </summary>
    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.VoteInfo = Nothing
        Me.MstConstituency = Nothing

        '破棄
        Me.DisposeMasterDataBarcode()
        Me.DialogResult = mUpdated
    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　検索ボタン
    '機能説明：
    '　　
    '引数：
    '　　　　sender  - <I>(Object)   発生元のコントロール情報
    '　　　　e       - <I>(EventArgs)イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub BtnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSearch.Click

        '再検索の場合
        If CType(sender, ControlBasisButton).Text = "再検索" Then

            ' The caption reads 再検索 only while Ctrl is held (KeyDown sets it, KeyUp resets it), so
            ' the handler tells re-search from search by the text. Re-search also needs
            ' bBtnReSearchEnableFlg, which becomes True only after data has been loaded.
            If bBtnReSearchEnableFlg = False Then
                Me.ShowInformationBox(Me, "再検索をすることはできません。")
            Else
                ' Both re-search paths pass True. On failure the list, 更新 and the copy panel are
                ' shut, so the rows left on screen cannot be edited or saved.
                If Not Me.searchElection(True) Then
                    'パネル無効
                    Me.PnlElectionList.Enabled = False
                    Me.BtnUpdate.Enabled = False
                    Me.DgvElectionList.ClearSelection()
                    Me.PnlCopy.Enabled = False
                End If
            End If

            '文字を元に戻す
            Me.BtnSearch.Text = "検索"

        ElseIf CType(sender, ControlBasisButton).Text = "検索" Then
            '検索の場合
            If Not Me.searchElection(False) Then
                'パネル無効
                Me.PnlElectionList.Enabled = False
                ' A failed plain search shuts the same controls as a failed re-search.
                Me.BtnUpdate.Enabled = False
                Me.DgvElectionList.ClearSelection()
                Me.PnlCopy.Enabled = False
            End If

        End If

    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　再検索ボタン
    '機能説明：
    '　　
    '引数：
    '　　　　sender  - <I>(Object)   発生元のコントロール情報
    '　　　　e       - <I>(EventArgs)イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub BtnReBtnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnReBtnSearch.Click

        ' Works like the 再検索 branch of BtnSearch_Click but without the flag check; the button
        ' itself is enabled only while bBtnReSearchEnableFlg is True.
        If Not Me.searchElection(True) Then
            'パネル無効
            Me.PnlElectionList.Enabled = False
            Me.BtnUpdate.Enabled = False
            Me.DgvElectionList.ClearSelection()
            Me.PnlCopy.Enabled = False
        End If

    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　条件初期化
    '機能説明：
    '　　
    '引数：
    '　　　　sender  - <I>(Object)   発生元のコントロール情報
    '　　　　e       - <I>(EventArgs)イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub BtnConditionClearness_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConditionClearness.Click

        'パネル無効
        Me.PnlElectionList.Enabled = False
        ' Nothing in this handler turns 更新 back on, so a cleared screen cannot be saved until a
        ' later search.
        Me.BtnUpdate.Enabled = False

        '検索欄をクリア
        Me.clearControlSearch()
        ' False keeps the item lists of the list panel's combo boxes and only resets their
        ' selection; Form_Load passes True to empty them as well.
        Me.clearControlInput(False)
        'データグリッドビューコントロールクリア
        Me.createDataGridViewContorol()
        'セル選択クリア
        Me.DgvElectionList.ClearSelection()

        '移動元入力欄を無効に
        Me.PnlCopy.Enabled = False

        ' Focus returns to the first barcode box that clearSearchLabel enabled, or to the kana box
        ' when none is enabled.
        Call setActiveFocus()

        '枠線をもとに戻す
        PnlPersonal.BorderWidth = Me.PERSONAL_BORDER_WIDTH
        ' Restores the border and label colour saved in Form_Load; Refresh repaints the panel at
        ' once so the restored border shows straight away.
        PnlPersonal.BorderColor = Me.PERSONAL_BORDER_COLOR
        PnlPersonal.Refresh()
        LblNameKanji.BackColor = Me.PERSONAL_LABEL_COLOR

    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　更新ボタン
    '機能説明：
    '　　
    '引数：
    '　　　　sender  - <I>(Object)   発生元のコントロール情報
    '　　　　e       - <I>(EventArgs)イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click

        'エラーのセルを元に戻す
        For i As Integer = 0 To Me.DgvElectionList.Rows.Count - 1
            ' Every column 2 cell is reset to white before each attempt; CellBeginEdit and
            ' CellDoubleClick also turn a red value cell white when the user edits it.
            Me.DgvElectionList.Item(2, i).Style.BackColor = Color.White
        Next

        Dim bolUpdateOK As Boolean = False

        ' mDelFlg is True only while Alt is held with 更新 enabled (see KeyDown), so the same button
        ' deletes VoteInfo instead of updating it.
        If mDelFlg = False Then

            bolUpdateOK = Me.updateVoteInfo(VoteInfo)

        Else

            ' After a successful delete, delete mode is ended and the screen is cleared through
            ' the clear button's handler, which also disables 更新.
            bolUpdateOK = Me.DeleteVoteInfo(VoteInfo)
            If bolUpdateOK Then
                mDelFlg = False
                BtnUpdate.Text = "更新"

                'クリアボタンを押す
                BtnConditionClearness.PerformClick()
            End If

        End If


        ' A failed attempt leaves mUpdated unchanged, so an earlier success in the same session
        ' still counts.
        If bolUpdateOK Then mUpdated = DialogResult.Yes


    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　キャンセルボタン
    '機能説明：
    '　　
    '引数：
    '　　　　sender  - <I>(Object)   発生元のコントロール情報
    '　　　　e       - <I>(EventArgs)イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub BtnReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReturn.Click
        ' Closing runs Form_FormClosed, which returns mUpdated as the DialogResult.
        Me.Close()
    End Sub

    ''' <summary>コピー：編集欄の値を、複写欄で選んだ選挙の投票情報として更新できるようにする</summary>
    ''' <remarks>
    ''' The chosen election's live row, if there is one, becomes VoteInfo and fills the stored-value column, so
    ''' 更新 overwrites it; without one, 更新 inserts a row under the NoVote keys. Column 2 keeps the copied values.
    ''' </remarks>
    Private Sub BtnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCopy.Click
        ' Needs both a chosen target election and a loaded VoteInfo row. The person number, list
        ' code and execute day come from VoteInfo; only the election ID comes from the combo.
        Dim datElection As ElectionData = TryCast(Me.CmbCopy.SelectedItem, ElectionData)
        If datElection Is Nothing OrElse Me.VoteInfo Is Nothing Then Return
        Dim datTarget As DataTable = Nothing
        Using cmd As System.Data.Common.DbCommand = AppGlobal.DB.GetConnection().CreateCommand()
            ' Only rows whose 取消日時 is NULL count, and ORDER BY 処理ID DESC puts the newest one
            ' first, which is the row taken below.
            cmd.CommandText = "SELECT * FROM [投票情報] WHERE [個人番号]=@p0 AND [名簿区分]=@p1 AND [執行日]=@p2 AND [選挙ID]=@p3 AND [取消日時] IS NULL ORDER BY [処理ID] DESC;"
            For Each objValue As Object In New Object() {GetLong(Me.VoteInfo("個人番号")), GetString(Me.VoteInfo("名簿区分")), GetDate(Me.VoteInfo("執行日")), datElection.ID}
                Dim prm As System.Data.Common.DbParameter = cmd.CreateParameter()
                ' Each name is built from the parameter count before its Add, giving @p0 to @p3 in
                ' the same order as the values and the SQL placeholders.
                prm.ParameterName = "@p" & cmd.Parameters.Count.ToString
                prm.Value = objValue
                cmd.Parameters.Add(prm)
            Next
            Try
                ' On a query failure the error is shown and the form keeps its state, because
                ' every change comes after this block.
                datTarget = AppGlobal.DB.GetDataTable(cmd)
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "投票情報の取得中にエラーが発生しました。", ex, cmd.CommandText)
                Return
            End Try
        End Using
        ' VoteFlg is cleared and the NoVote keys point at the target election with 処理ID 0; a row
        ' found below overrides 処理ID with its own. Example: target 選挙ID 7 with a live row whose
        ' 処理ID is 15 gives NoVote選挙ID 7 and NoVote処理ID 15.
        Me.VoteFlg = False
        Me.NoVote選挙ID = datElection.ID
        Me.NoVote執行日 = GetDate(Me.VoteInfo("執行日"))
        Me.NoVote処理ID = 0
        If datTarget.Rows.Count > 0 Then
            Me.VoteInfo = datTarget.Rows(0)
            Me.NoVote処理ID = GetInteger(Me.VoteInfo("処理ID"))
            Me.showElectionData(Me.VoteInfo, True)
        End If
        ' The election label switches to the target even when no row was found, showing which
        ' election a later 更新 is aimed at.
        Me.lblElectionName.Text = datElection.Name
    End Sub

    Private Sub CmbCopy_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles CmbCopy.Format
        ' Items must be ElectionData, as getElectionCopyCmb supplies them; each is shown by its
        ' Name.
        e.Value = DirectCast(e.ListItem, ElectionData).Name
    End Sub

    ''' <summary>複写先の選挙（同じ執行日・名簿の他の選挙のうち、選挙人の開票区で実施するもの）を CmbCopy に並べる</summary>
    Private Sub getElectionCopyCmb(ByVal intElectionID As Integer, ByVal strPollsCode As String)
        ' The candidates are the elections returned for the same execute day and list code as
        ' intElectionID; the polls code becomes a counting code through MstConstituency for the
        ' exclusion check below.
        Dim datElection As ElectionData = AppGlobal.Election.GetElectionData(intElectionID)
        Dim strCounting As String = Me.MstConstituency.GetCountingCodeFromPolls(strPollsCode)
        Try
            ' The 不可能選挙マスタ table is read only once per form instance and cached in
            ' _mstDisableVote. On a read failure the copy panel is disabled and the combo keeps
            ' its previous contents.
            If Me._mstDisableVote Is Nothing Then Me._mstDisableVote = AppGlobal.DB.GetDataTable("SELECT [CodeI],[CodeS] FROM [不可能選挙マスタ];")
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "不可能選挙マスタの取得中にエラーが発生しました。", ex)
            Me.PnlCopy.Enabled = False
            Return
        End Try
        Dim lstCopy As New List(Of ElectionData)
        For Each datCopy As ElectionData In AppGlobal.Election.GetElectionDataArray(datElection.ExecuteDay, datElection.ListCode)
            Dim intCopyID As Integer = datCopy.ID
            ' An election is dropped when it is the source election itself, or when a master row
            ' pairs its ID (CodeI) with this counting code (CodeS). Example: source 3, same-day
            ' elections 3, 5 and 8, and a master row with CodeI 8 and the same counting code: the
            ' combo gets only 5.
            If intCopyID <> intElectionID AndAlso Not Me._mstDisableVote.AsEnumerable().Any(Function(r) GetInteger(r("CodeI")) = intCopyID AndAlso GetString(r("CodeS")) = strCounting) Then lstCopy.Add(datCopy)
        Next
        Me.CmbCopy.DataSource = lstCopy
        ' An empty candidate list disables the copy panel.
        Me.PnlCopy.Enabled = lstCopy.Count > 0
    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　セルダブルクリック
    '機能説明：
    '　　
    '引数：
    '　　　　sender  - <I>(Object)   発生元のコントロール情報
    '　　　　e       - <I>(EventArgs)イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub DgvElectionList_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvElectionList.CellDoubleClick

        '値入力列でのみカレンダーを使用する
        If e.ColumnIndex = 2 Then

            '日付入力列
            If e.RowIndex = 5 Or e.RowIndex = 11 Or e.RowIndex = 14 Or e.RowIndex = 17 Or e.RowIndex = 23 _
                    Or e.RowIndex = 32 Or e.RowIndex = 34 Or e.RowIndex = 19 Then
                '呼出元クラス名ソース置き換え +6/25

                'セルがオートリサイズされていた場合におかしくなっていたのを修正
                DgvElectionList.CommitEdit(DataGridViewDataErrorContexts.Commit)

                ' Pending typed text is committed before the calendar opens, and AcceptCalendar
                ' receives the current cell. The calendar is offered on CellEndEdit's date-only
                ' rows and on its date-time rows 17, 23, 32 and 34, but not on rows 3 and 9.
                Dim frmCal As New AcceptCalendar(Me.DgvElectionList.CurrentCell, Me)
                frmCal.ShowDialog(Me)
                frmCal.Dispose()


                ' After the modal calendar closes, RefreshEdit redraws the cell so its editing
                ' control shows the value now stored in it.
                Me.DgvElectionList.RefreshEdit()

                If Me.DgvElectionList.CurrentCell.ColumnIndex = 2 Then

                    Dim i As Integer = Me.DgvElectionList.CurrentCell.RowIndex
                    ' A red mark is cleared once a date has been picked, the same as in
                    ' CellBeginEdit.
                    If Me.DgvElectionList.Item(2, i).Style.BackColor = Color.Red Then
                        Me.DgvElectionList.Item(2, i).Style.BackColor = Color.White
                    End If
                End If
            End If

            'パソコン入力
            If e.RowIndex = 24 Or e.RowIndex = 18 Or e.RowIndex = 4 Or e.RowIndex = 35 Or e.RowIndex = 10 Then
                ' Double-clicking one of these rows writes this machine's name into column 2.
                Me.DgvElectionList.Item(2, e.RowIndex).Value = System.Windows.Forms.SystemInformation.ComputerName
            End If
        End If

    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　セルの値入力前
    '機能説明：
    '　　
    '引数：
    '　　　　sender  - <I>(Object)   発生元のコントロール情報
    '　　　　e       - <I>(EventArgs)イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub DgvElectionList_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DgvElectionList.CellBeginEdit

        '行・列が有効な場合
        If Me.DgvElectionList.CurrentCell.ColumnIndex = 2 Then

            ' Uses CurrentCell rather than e; when editing starts on a red value cell, the cell
            ' turns white, so the mark disappears as soon as the user touches it.
            Dim i As Integer = Me.DgvElectionList.CurrentCell.RowIndex

            If Me.DgvElectionList.Item(2, i).Style.BackColor = Color.Red Then
                Me.DgvElectionList.Item(2, i).Style.BackColor = Color.White
            End If
        End If

    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　コントロールが表示されている（TextBox, ComboBox）
    '機能説明：
    '　　
    '引数：
    '　　　　sender  - <I>(Object)   発生元のコントロール情報
    '　　　　e       - <I>(EventArgs)イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub DgvElectionList_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DgvElectionList.EditingControlShowing
        If Me.DgvElectionList.CurrentCell.ColumnIndex = 2 Then
            ' Rows 38 to 42 get the numeric key filter with mbinput True. The rows listed in the
            ' ElseIf get no handler work at all, and all other rows get the handler with mbinput
            ' False.
            If Me.DgvElectionList.CurrentCell.RowIndex = 38 Or Me.DgvElectionList.CurrentCell.RowIndex = 39 Or Me.DgvElectionList.CurrentCell.RowIndex = 40 Or Me.DgvElectionList.CurrentCell.RowIndex = 41 Or Me.DgvElectionList.CurrentCell.RowIndex = 42 Then
                ' 行列の判定を追加 +6/18

                If Not e.Control Is Nothing Then
                    Dim w As TextBox = e.Control
                    ' +6/18
                    RemoveHandler w.KeyPress, AddressOf TextBox_KeyPress
                    ' The grid reuses its editing TextBox, so the handler is removed before it is
                    ' added; without that, each edit would attach one more copy and every key
                    ' would be checked several times.
                    AddHandler w.KeyPress, AddressOf TextBox_KeyPress
                    ' mbinput is one form-wide flag read by TextBox_KeyPress, so the value set for
                    ' the cell now being edited governs its keys.
                    mbinput = True
                End If
            ElseIf Me.DgvElectionList.CurrentCell.RowIndex = 0 Or Me.DgvElectionList.CurrentCell.RowIndex = 1 Or Me.DgvElectionList.CurrentCell.RowIndex = 2 Or _
            Me.DgvElectionList.CurrentCell.RowIndex = 6 Or Me.DgvElectionList.CurrentCell.RowIndex = 7 Or Me.DgvElectionList.CurrentCell.RowIndex = 8 Or _
            Me.DgvElectionList.CurrentCell.RowIndex = 12 Or Me.DgvElectionList.CurrentCell.RowIndex = 13 Or Me.DgvElectionList.CurrentCell.RowIndex = 15 Or _
            Me.DgvElectionList.CurrentCell.RowIndex = 16 Or Me.DgvElectionList.CurrentCell.RowIndex = 20 Or Me.DgvElectionList.CurrentCell.RowIndex = 21 Or _
            Me.DgvElectionList.CurrentCell.RowIndex = 22 Or Me.DgvElectionList.CurrentCell.RowIndex = 25 Or Me.DgvElectionList.CurrentCell.RowIndex = 28 Or _
            Me.DgvElectionList.CurrentCell.RowIndex = 31 Or Me.DgvElectionList.CurrentCell.RowIndex = 33 Or Me.DgvElectionList.CurrentCell.RowIndex = 36 Or _
            Me.DgvElectionList.CurrentCell.RowIndex = 37 Then
            Else
                If Not e.Control Is Nothing Then
                    Dim d As TextBox = e.Control
                    ' +6/18
                    RemoveHandler d.KeyPress, AddressOf TextBox_KeyPress
                    AddHandler d.KeyPress, AddressOf TextBox_KeyPress
                    ' With mbinput False, TextBox_KeyPress accepts every key for these rows.
                    mbinput = False
                End If

            End If
        End If

    End Sub
#Region "テキストBOXキープレス"
    ''' <summary>
    ''' With mbinput True only digits, control keys such as Backspace, and a single dot that is not
    ''' the first character get through. Example: in an empty box '.' is refused; after '12' a '.'
    ''' is accepted; after '12.5' a second '.' is refused, and any letter is always refused.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If mbinput = True Then
            If CType(sender, TextBox).Text = String.Empty And e.KeyChar = "."c Then
                e.Handled = True
            ElseIf CType(sender, TextBox).Text.Contains(".") And e.KeyChar = "."c Then

                e.Handled = True
            ElseIf Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Or e.KeyChar = "."c) Then
                e.Handled = True
            End If
        Else
            ' With mbinput False every branch leaves Handled False, so no key is filtered.
            If CType(sender, TextBox).Text = String.Empty And e.KeyChar = "."c Then
                e.Handled = False
            ElseIf CType(sender, TextBox).Text.Contains(".") And e.KeyChar = "."c Then
                e.Handled = False
            ElseIf Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Or e.KeyChar = "."c) Then
                e.Handled = False
            End If
        End If
    End Sub
#End Region

#End Region

#Region " イベント用２ "

    '//**************************************************************************//
    '機能：
    '　　　　キーアップ
    '機能説明：
    '　　KeyPreviewをTrueにしなければ反応なし
    '引数：
    '　　　　sender  - <I>(Object)           発生元のコントロール情報
    '　　　　e       - <I>(KeyEventArgs)     イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub 情報修正_投票情報修正_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        ' Releasing Ctrl turns 再検索 back into 検索 and re-enables the button, pairing with KeyDown.
        If e.KeyCode = Keys.ControlKey Then

            '文字を元に戻します
            Me.BtnSearch.Text = "検索"
            Me.BtnSearch.Enabled = True

        ElseIf e.KeyCode = Keys.Menu Then

            ' Releasing Alt (Keys.Menu) ends delete mode, but only while 更新 is enabled, the same
            ' condition KeyDown uses to enter it.
            If Me.BtnUpdate.Enabled Then
                '文字を元に戻します
                Me.BtnUpdate.Text = "更新"
                mDelFlg = False
            End If
        End If

    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　キーダウン
    '機能説明：
    '　　KeyPreviewをTrueにしなければ反応なし
    '引数：
    '　　　　sender  - <I>(Object)           発生元のコントロール情報
    '　　　　e       - <I>(KeyEventArgs)     イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　Enterキーでボタン押下
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub 情報修正_投票情報修正_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' While Ctrl is held, a click on BtnSearch runs the 再検索 branch of BtnSearch_Click.
        If e.KeyCode = Keys.ControlKey Then

            '文字を切り替えます
            Me.BtnSearch.Text = "再検索"

        End If
        ' Alt with 更新 enabled switches the button to delete mode and returns at once, so Alt+Enter
        ' never reaches the Enter handling below.
        If e.Alt And Me.BtnUpdate.Enabled Then


            '文字を切り替えます
            Me.BtnUpdate.Text = "取消"
            mDelFlg = True
            Exit Sub

        End If

        'Shiftキー押下の場合は処理しない
        If e.KeyValue = 13 And e.Shift Then Exit Sub

        ' Enter (KeyValue 13) either runs a search or moves focus on in this order: the barcode
        ' boxes of mTxtLastArray, TxtNameKana, TxtBirthday, then BtnSearch. Shift+Enter was
        ' already ignored above.
        If e.KeyValue = 13 Then

            Dim bolNumEntered As Boolean = False

            If Not mTxtLastArray Is Nothing Then
                '整理番号入力チェック

                For i As Integer = 0 To mTxtLastArray.Count - 1
                    ' bolNumEntered becomes True when any barcode box in mTxtLastArray holds text.
                    If Not String.IsNullOrEmpty(CType(mTxtLastArray.Item(i), TextBox).Text) Then
                        bolNumEntered = True
                        Exit For
                    End If
                Next
            End If

            If Not mTxtLastNum Is Nothing Then
                ' On the last barcode box Enter runs a search unless the barcode boxes, birthday
                ' and kana are all empty. In that case the jump passes through BIRTHDAYCHECK to
                ' NEXTFOCUS, which moves focus to TxtNameKana. Example: barcode boxes and birthday
                ' empty but kana filled: the search runs.
                If mTxtLastNum.Focused Then

                    If bolNumEntered = False Then

                        If TxtBirthday.Text = String.Empty Then
                            If TxtNameKana.Text <> String.Empty Then
                                GoTo LASTNUMFOCUS

                            End If

                            '誕生日と整理番号が空の場合
                            GoTo BIRTHDAYCHECK
                        End If

                    End If

                    'ボタン押下
LASTNUMFOCUS:
                    Me.BtnSearch.PerformClick()

                    Exit Sub

                End If
            End If

BIRTHDAYCHECK:
            '誕生日がアクティブな場合
            If TxtBirthday.Focused Then

                ' On the birthday box Enter searches when it or any barcode box is filled, or when
                ' only kana is filled. With everything empty it falls through to NEXTFOCUS, which
                ' ends by focusing BtnSearch.
                If TxtBirthday.Text = String.Empty Then

                    If bolNumEntered = False Then

                        If TxtNameKana.Text <> String.Empty Then
                            GoTo BIRTHDAYFOCUS
                        End If

                        '誕生日と整理番号が空の場合
                        GoTo NEXTFOCUS
                    End If
                End If
                'ボタン押下
BIRTHDAYFOCUS:
                ' The birthday text is normalised by the same formatter the date cells use before
                ' the search reads it.
                TxtBirthday.Text = AppGlobal.Format.ActionDateControlLostFocus(TxtBirthday.Text)


                Me.BtnSearch.PerformClick()

                Exit Sub

            End If

NEXTFOCUS:
            If Not mTxtLastNum Is Nothing Then
                '次のコントロールにカーソル移動
                Dim j As Integer = 0
                Dim txt As ControlBasisTextbox = Nothing
                ' On a barcode box other than the last, Enter searches once TxtPollsCode holds at
                ' least DigitNumBarcode characters, whichever box has focus; otherwise focus moves
                ' to the next box in mTxtLastArray. The mTxtLastNum check here fires only when
                ' that box arrived without a search.
                For j = 0 To mTxtLastArray.Count - 1
                    txt = Nothing
                    txt = CType(mTxtLastArray.Item(j), ControlBasisTextbox)
                    If mTxtLastNum.Focused Then
                        Me.TxtNameKana.Focus()
                        Exit Sub
                    ElseIf txt.Focused Then
                        If Me.TxtPollsCode.Text.Trim.Length >= DigitNumBarcode Then
                            Me.BtnSearch.PerformClick()
                        Else
                            'テキストが有効桁数に達していなかったら次へ
                            txt = CType(mTxtLastArray.Item(j + 1), ControlBasisTextbox)
                            txt.Focus()
                            Exit Sub
                        End If
                    End If
                Next
            End If

            'カナがアクティブな場合
            If TxtNameKana.Focused Then
                ' From the kana box Enter moves on to the birthday box.
                TxtBirthday.Focus()
                Exit Sub
            End If

            If TxtBirthday.Focused Then
                Me.BtnSearch.Focus()
                Exit Sub
            End If



        End If
    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　セルの値入力後
    '機能説明：
    '　　　　日付入力行の値を日付形式に整える
    '引数：
    '　　　　sender  - <I>(Object)   発生元のコントロール情報
    '　　　　e       - <I>(DataGridViewCellEventArgs)イベント情報
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub DgvElectionList_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvElectionList.CellEndEdit

        ' Reformats what was typed into column 2 once editing ends. The row is taken from
        ' CurrentCell, and empty cells are skipped because in Visual Basic a String compared with
        ' Nothing is compared with the empty string.
        Dim dtmValue As DateTime
        Dim strValue As String = String.Empty
        Dim strDate As String = String.Empty
        Dim strTime As String = String.Empty
        dtmValue = DateTime.MinValue

        '日付のみの行
        If Me.DgvElectionList.CurrentCell.ColumnIndex = 2 AndAlso (Me.DgvElectionList.CurrentCell.RowIndex = 5 Or Me.DgvElectionList.CurrentCell.RowIndex = 11 Or _
                Me.DgvElectionList.CurrentCell.RowIndex = 14 Or Me.DgvElectionList.CurrentCell.RowIndex = 19) AndAlso _
                CStr(Me.DgvElectionList.Item(2, Me.DgvElectionList.CurrentCell.RowIndex).Value) <> Nothing Then

            strValue = Me.DgvElectionList.Item(2, Me.DgvElectionList.CurrentCell.RowIndex).Value.ToString()
            ' StrConv Narrow turns full-width characters into half-width ones before formatting,
            ' so full-width digits are accepted.
            strValue = StrConv(strValue, VbStrConv.Narrow)
            If strValue.Length > 0 Then
                ' On date-only rows the text is replaced by ActionDateControlLostFocus's result,
                ' the formatter the birthday box also uses.
                Me.DgvElectionList.Item(2, e.RowIndex).Value = AppGlobal.Format.ActionDateControlLostFocus(strValue)
            End If
        End If

        '日付と時刻の行
        If Me.DgvElectionList.CurrentCell.ColumnIndex = 2 AndAlso (Me.DgvElectionList.CurrentCell.RowIndex = 3 Or Me.DgvElectionList.CurrentCell.RowIndex = 9 Or _
                Me.DgvElectionList.CurrentCell.RowIndex = 17 Or Me.DgvElectionList.CurrentCell.RowIndex = 23 Or _
                Me.DgvElectionList.CurrentCell.RowIndex = 32 Or Me.DgvElectionList.CurrentCell.RowIndex = 34) AndAlso _
                CStr(Me.DgvElectionList.Item(2, Me.DgvElectionList.CurrentCell.RowIndex).Value) <> Nothing Then

            strValue = CStr(Me.DgvElectionList.Item(2, Me.DgvElectionList.CurrentCell.RowIndex).Value).Trim()
            strValue = StrConv(strValue, VbStrConv.Narrow)
            If strValue.Length > 0 Then
                '日付と時刻を分ける
                Dim intPos As Integer = InStr(strValue, " ")
                If intPos > 0 Then
                    strTime = strValue.Substring(intPos - 1)
                    strValue = strValue.Substring(0, intPos - 1)
                Else
                    intPos = InStr(strValue, "日")
                    If intPos > 0 Then
                        strTime = " " & strValue.Substring(intPos)
                        strValue = strValue.Substring(0, intPos)
                    End If
                End If

                strDate = AppGlobal.Format.ActionDateControlLostFocus(strValue)
                strDate = StrConv(strDate, VbStrConv.Narrow)
                strValue = (strDate & strTime).Trim()
                ' The result is written back only if IsDate accepts it; otherwise the cell keeps
                ' the text as typed.
                If IsDate(strValue) Then
                    Me.DgvElectionList.Item(2, e.RowIndex).Value = strValue
                End If
            End If
        End If

    End Sub
#End Region

#Region " メソッド "

    '//**************************************************************************//
    '機能：
    '　　　　検索内容クリア処理
    '機能説明：
    '　　
    '引数：
    '　　　　なし
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub clearControlSearch()

        '選挙名表示クリア
        Me.lblElectionName.Text = String.Empty

        '選挙者検索欄テキストクリア
        For i As Integer = 0 To Me.PnlPolls.Controls.Count - 1
            ' Text初期化
            Select Case Me.PnlPolls.Controls(i).GetType
                ' Select Case on GetType matches exact types only, so a control whose type derives
                ' from one of these classes is not cleared. Among plain Labels only bordered,
                ' fixed-size ones are emptied; the others keep their text.
                Case GetType(ControlBasisTextbox)
                    CType(Me.PnlPolls.Controls.Item(i), ControlBasisTextbox).Text = String.Empty

                Case GetType(ControlBasisTextboxDate)
                    CType(Me.PnlPolls.Controls.Item(i), ControlBasisTextboxDate).Text = String.Empty

                Case GetType(ControlBasisTextboxNumberOnly)
                    CType(Me.PnlPolls.Controls.Item(i), ControlBasisTextboxNumberOnly).Text = String.Empty

                Case GetType(ControlBasisTextboxCodeOnly)
                    CType(Me.PnlPolls.Controls.Item(i), ControlBasisTextboxCodeOnly).Text = String.Empty

                Case GetType(Label)
                    Dim lbl As Label = CType(Me.PnlPolls.Controls.Item(i), Label)

                    '罫線があるのとAutoSizeでないもの
                    If lbl.BorderStyle = BorderStyle.FixedSingle AndAlso lbl.AutoSize = False Then
                        lbl.Text = String.Empty
                    End If
            End Select
        Next

        '人物検索欄テキストクリア
        For i As Integer = 0 To Me.PnlPersonal.Controls.Count - 1
            ' Text初期化
            Select Case Me.PnlPersonal.Controls(i).GetType
                ' The personal panel is cleared the same way; its border colour is restored
                ' separately by BtnConditionClearness_Click.
                Case GetType(ControlBasisTextbox)
                    CType(Me.PnlPersonal.Controls.Item(i), ControlBasisTextbox).Text = String.Empty

                Case GetType(ControlBasisTextboxDate)
                    CType(Me.PnlPersonal.Controls.Item(i), ControlBasisTextboxDate).Text = String.Empty

                Case GetType(ControlBasisTextboxNumberOnly)
                    CType(Me.PnlPersonal.Controls.Item(i), ControlBasisTextboxNumberOnly).Text = String.Empty

                Case GetType(ControlBasisTextboxCodeOnly)
                    CType(Me.PnlPersonal.Controls.Item(i), ControlBasisTextboxCodeOnly).Text = String.Empty

                Case GetType(Label)
                    Dim lbl As Label = CType(Me.PnlPersonal.Controls.Item(i), Label)

                    '罫線があるのとAutoSizeでないもの
                    If lbl.BorderStyle = BorderStyle.FixedSingle AndAlso lbl.AutoSize = False Then
                        lbl.Text = String.Empty
                    End If
            End Select
        Next

        '複写元欄初期化
        For i As Integer = 0 To Me.PnlCopy.Controls.Count - 1
            ' Text初期化
            Select Case Me.PnlCopy.Controls(i).GetType
                ' The copy panel's text fields are cleared here, and its combo is emptied by
                ' clearControlInput. ClearNovoteKeys then runs, so keys set by BtnCopy_Click do
                ' not survive a clear.
                Case GetType(ControlBasisTextbox)
                    CType(Me.PnlCopy.Controls.Item(i), ControlBasisTextbox).Text = String.Empty

                Case GetType(ControlBasisTextboxDate)
                    CType(Me.PnlCopy.Controls.Item(i), ControlBasisTextboxDate).Text = String.Empty

                Case GetType(ControlBasisTextboxNumberOnly)
                    CType(Me.PnlCopy.Controls.Item(i), ControlBasisTextboxNumberOnly).Text = String.Empty

                Case GetType(ControlBasisTextboxCodeOnly)
                    CType(Me.PnlCopy.Controls.Item(i), ControlBasisTextboxCodeOnly).Text = String.Empty

                Case GetType(Label)
                    Dim lbl As Label = CType(Me.PnlCopy.Controls.Item(i), Label)

                    '罫線があるのとAutoSizeでないもの
                    If lbl.BorderStyle = BorderStyle.FixedSingle AndAlso lbl.AutoSize = False Then
                        lbl.Text = String.Empty
                    End If
            End Select
        Next


        '信任しないキークリア
        Me.ClearNovoteKeys()

    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　検索ラベルクリア処理
    '機能説明：
    '　　　　文字列：[クリア]から呼ばれる
    '　　　　設定ファイル：[義務項目設定][テキストコントロールの使用]が[未使用]でない場合は空白、
    '　　　　[未使用]の場合、テキストを使用不能にしてラベルに使用しない旨が表示される
    '引数：
    '　　　　なし
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：文字列、設定ファイルの[義務項目設定][テキストコントロールの使用]
    '備考：
    '//**************************************************************************//
    Private Sub clearSearchLabel()

        '最後のアクティブコントロール名初期化
        p_iActiveFocus = 0
        ' Rebuilds mTxtLastArray from six boxes in a fixed order: TxtPollsCode, TxtBookNum,
        ' TxtPageNum, TxtLineNum, TxtSexCode, TxtExeDayID. Only boxes whose AcceptText setting is
        ' set are taken. mTxtLastNum ends as the last box added, and p_iActiveFocus as the 1-to-6
        ' position of the first, or 0 when none. Example: only book and line set gives
        ' [TxtBookNum, TxtLineNum], TxtLineNum and 2.
        mTxtLastNum = Nothing


        'コントロール名、アクティブオブジェクト初期化
        If Not mTxtLastArray Is Nothing Then
            '最後のアクティブコントロールArray初期化
            mTxtLastArray.Clear()
        Else
            'インスタンス作成
            mTxtLastArray = New ArrayList
        End If

        '投票用紙コード
        If AppGlobal.System.AcceptTextVote = Nothing Then
            ' A box whose setting is Nothing is disabled together with its label and picture, and
            ' never joins the Enter order used in KeyDown.
            Me.LblPollsCode.Text = String.Empty
            Me.LblPollsCode.Enabled = False
            Me.TxtPollsCode.Enabled = False
            Me.LblPollsCodePicture.Enabled = False
        Else
            mTxtLastNum = Me.TxtPollsCode
            mTxtLastArray.Add(Me.TxtPollsCode)
            p_iActiveFocus = 1
        End If

        '冊番号
        If AppGlobal.System.AcceptTextBook = Nothing Then
            Me.LblBookNum.Text = String.Empty
            Me.LblBookNum.Enabled = False
            Me.TxtBookNum.Enabled = False
            Me.LblBookNumPicture.Enabled = False
        Else
            mTxtLastNum = Me.TxtBookNum
            mTxtLastArray.Add(Me.TxtBookNum)
            If p_iActiveFocus = 0 Then p_iActiveFocus = 2
        End If

        '頁数
        If AppGlobal.System.AcceptTextPage = Nothing Then
            Me.LblPageNum.Text = String.Empty
            Me.LblPageNum.Enabled = False
            Me.TxtPageNum.Enabled = False
            Me.LblPageNumPicture.Enabled = False
        Else
            mTxtLastNum = Me.TxtPageNum
            mTxtLastArray.Add(Me.TxtPageNum)
            If p_iActiveFocus = 0 Then p_iActiveFocus = 3
        End If

        '行数
        If AppGlobal.System.AcceptTextLine = Nothing Then
            Me.LblLineNum.Text = String.Empty
            Me.LblLineNum.Enabled = False
            Me.TxtLineNum.Enabled = False
            Me.LblLineNumPicture.Enabled = False
        Else
            mTxtLastNum = Me.TxtLineNum
            mTxtLastArray.Add(Me.TxtLineNum)
            If p_iActiveFocus = 0 Then p_iActiveFocus = 4
        End If

        '性別コード
        If AppGlobal.System.AcceptTextSex = Nothing Then
            Me.LblSexCode.Text = String.Empty
            Me.LblSexCode.Enabled = False
            Me.TxtSexCode.Enabled = False
            Me.LblSexCodePicture.Enabled = False
        Else
            mTxtLastNum = Me.TxtSexCode
            mTxtLastArray.Add(Me.TxtSexCode)
            If p_iActiveFocus = 0 Then p_iActiveFocus = 5
        End If

        '選挙人ID
        If AppGlobal.System.AcceptTextElect = Nothing Then
            Me.LblExeDayID.Text = String.Empty
            Me.LblExeDayID.Enabled = False
            Me.TxtExeDayID.Enabled = False
            Me.LblExeDayIDPicture.Enabled = False
        Else
            mTxtLastNum = Me.TxtExeDayID
            mTxtLastArray.Add(Me.TxtExeDayID)
            If p_iActiveFocus = 0 Then p_iActiveFocus = 6
        End If

        If Not mTxtLastNum Is Nothing Then
            ' StopEnterBeep is set False only on the last box of the Enter order.
            mTxtLastNum.StopEnterBeep = False
        End If


    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　入力内容クリア処理
    '機能説明：
    '　　
    '引数：
    '　　　　bolItemsClear - <I>(Boolean)
    '　　　　　　Trueの場合：データも初期化する
    '　　　　　　Falseの場合：データは残す（ソートで呼ばれたとき）
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Sub clearControlInput(ByRef bolItemsClear As Boolean)

        '票計上入力欄のテキストクリア
        For i As Integer = 0 To Me.PnlElectionList.Controls.Count - 1
            ' Text初期化
            Select Case Me.PnlElectionList.Controls(i).GetType

                ' Clears every text box of the four custom types in the list panel. Combo boxes
                ' always lose their selection, but lose their items only when bolItemsClear is
                ' True, as in Form_Load.
                Case GetType(ControlBasisTextbox)
                    CType(Me.PnlElectionList.Controls.Item(i), ControlBasisTextbox).Text = String.Empty

                Case GetType(ControlBasisTextboxDate)
                    CType(Me.PnlElectionList.Controls.Item(i), ControlBasisTextboxDate).Text = String.Empty

                Case GetType(ControlBasisTextboxNumberOnly)
                    CType(Me.PnlElectionList.Controls.Item(i), ControlBasisTextboxNumberOnly).Text = String.Empty

                Case GetType(ControlBasisTextboxCodeOnly)
                    CType(Me.PnlElectionList.Controls.Item(i), ControlBasisTextboxCodeOnly).Text = String.Empty

                Case GetType(ControlBasisCombobox)

                    '選択されていない事に
                    Dim cmb As ControlBasisCombobox = CType(Me.PnlElectionList.Controls.Item(i), ControlBasisCombobox)

                    'clear処理をする場合のみ
                    If bolItemsClear Then cmb.Items.Clear()

                    cmb.SelectedIndex = -1


            End Select
        Next

        '複写元欄初期化
        For i As Integer = 0 To Me.PnlCopy.Controls.Count - 1
            ' Text初期化
            Select Case Me.PnlCopy.Controls(i).GetType
                Case GetType(ControlBasisTextbox)
                    CType(Me.PnlCopy.Controls.Item(i), ControlBasisTextbox).Text = String.Empty

                Case GetType(ControlBasisTextboxDate)
                    CType(Me.PnlCopy.Controls.Item(i), ControlBasisTextboxDate).Text = String.Empty

                Case GetType(ControlBasisTextboxNumberOnly)
                    CType(Me.PnlCopy.Controls.Item(i), ControlBasisTextboxNumberOnly).Text = String.Empty

                Case GetType(ControlBasisTextboxCodeOnly)
                    CType(Me.PnlCopy.Controls.Item(i), ControlBasisTextboxCodeOnly).Text = String.Empty

                Case GetType(ControlBasisCombobox)
                    Dim cmb As ControlBasisCombobox = CType(Me.PnlCopy.Controls.Item(i), ControlBasisCombobox)
                    ' Detaching DataSource empties the copy combo, which getElectionCopyCmb fills
                    ' again.
                    cmb.DataSource = Nothing
                    cmb.SelectedIndex = -1

            End Select
        Next

    End Sub

    '//**************************************************************************//
    '機能：
    '　　　　フォーカスを一覧で設定された場所へ
    '機能説明：
    '　　
    '引数：
    '　　　　なし
    '戻り値：
    '　　　　なし
    '機能詳細：
    '　　　　
    '補足：なし
    '備考：なし
    '//**************************************************************************//
    Private Function setActiveFocus() As Boolean

        ' Maps p_iActiveFocus, set in clearSearchLabel, to the box to select. 0 means no barcode
        ' box is enabled, so the kana box gets focus; a value outside 0 to 6 selects nothing and
        ' returns False.
        Select Case p_iActiveFocus
            Case 0 : TxtNameKana.Select() : Return True
            Case 1 : TxtPollsCode.Select() : Return True
            Case 2 : TxtBookNum.Select() : Return True
            Case 3 : TxtPageNum.Select() : Return True
            Case 4 : TxtLineNum.Select() : Return True
            Case 5 : TxtSexCode.Select() : Return True
            Case 6 : TxtExeDayID.Select() : Return True
        End Select

        Return False

    End Function

#End Region

End Class
