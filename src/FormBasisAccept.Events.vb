' Event handlers and accept helpers for an acceptance screen that looks up a person, shows their
' elections in a checkbox grid and records acceptance. OnLoad puts up a wait cursor, resets the
' print flags and initializes; OnShown clears the wait cursor, restores saved search keys and logs
' the screen call. Function keys, the search button and barcode key-up events all lead into
' actionSearch, SearchAgain or ActionButtonAccept. Accept collects the ticked election rows, hands
' them to an overridable overload, then records the accepted election IDs and a journal entry. The
' deputy, rejection and witness helpers open modal dialogs and return what the form's shared
' fields hold afterwards. Option Compare Text makes every "=" string test here case-insensitive.
Option Compare Text

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.Control
Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

    '検索ボタンのテキスト
    '検索ボタンのテキスト
    '検索ボタンのテキスト
    '検索ボタンのフォント
    '検索ボタンのフォント
    '検索ボタンのフォーカスフォント
    '検索ボタンのフォーカスフォント

    Private Sub onKeyUpAction(ByRef e As KeyEventArgs)
        ' The barcode box's Tag holds the decimal text of Keys.ProcessKey ("d" format) as a
        ' marker. Only a key-up on that box while the marker is set is considered for barcode
        ' handling.
        If ActiveControl Is mTxtBarcode AndAlso
            mTxtBarcode.Tag IsNot Nothing AndAlso
            mTxtBarcode.Tag.ToString = CType(Keys.ProcessKey, [Enum]).ToString("d") Then
            ' The marker is cleared before the key is examined, so one marker covers one key-up. A
            ' later Enter without a fresh marker is not treated as a scan.
            mTxtBarcode.Tag = Nothing
            'キー送出されたエンターのみバーコードと判定
            If e.KeyValue = Keys.Enter AndAlso Not e.Shift AndAlso performBarcodeSearch(e) Then
                'スキャナからのエンター又は悠長であるがnomalタイプ入力されたエンターキーの場合の処理
                If State = FormAcceptStateKind.DATA AndAlso AppGlobal.System.BarcodeDirectAccept <= AppGlobal.User.Level Then
                    ' Auto-accept runs only when data is loaded and the user's level is at least
                    ' BarcodeDirectAccept. PerformClick sends it through BtnAccept_Click, so the
                    ' keystroke guard there still applies.
                    BtnAccept.PerformClick()
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        If BackRef IsNot Nothing Then
            ' The wait cursor is set on the owning form and on this one before Initialize, and
            ' OnShown clears both. Anything slow in Initialize or InitializeCommon therefore shows
            ' as busy.
            BackRef.Cursor = Cursors.WaitCursor
            BackRef.UseWaitCursor = True
        End If
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        ' All label printing starts switched off each time the form loads. LblPrinter_DoubleClick
        ' can turn it on later.
        PrintLabelForm = False
        PrintLabel = False
        PrintDeliveryLabel = False
        PrintOathLabel = OathLabelKind.NONE
        PrintOathLabelRepresent = String.Empty
        LabelLayoutName = String.Empty
        Initialize()
        InitializeCommon()
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        ' Focus is placed before the cursors are released, so the first keystroke lands in the
        ' search field.
        SetDefaultSearchFocus()

        Me.Cursor = Cursors.Default
        Me.UseWaitCursor = False
        If BackRef IsNot Nothing Then
            BackRef.Cursor = Cursors.Default
            BackRef.UseWaitCursor = False
        End If

        '処理区分：訂正・削除又は空検索画面に戻る場合の処理
        If (State = FormAcceptStateKind.NODATA) Then
            ' All three saved keys must be set: the person number must differ from its
            ' Long.MinValue sentinel, the list kind must be non-empty, and the day must differ
            ' from the default date. "And" evaluates every operand, so mDefaultKeyListKindCode
            ' must not be Nothing.
            If (mDefaultKeyPersonNumber <> Long.MinValue) And _
                (mDefaultKeyListKindCode.Length > 0) And _
                (mDefaultKeyExecuteDay <> Nothing) Then
                'キーを復元する
                KeyPersonNumber = mDefaultKeyPersonNumber
                KeyListKindCode = mDefaultKeyListKindCode
                KeyExecuteDay = mDefaultKeyExecuteDay
                ' The three False arguments are the same ones F7 passes after a successful edit.
                ' BtnSearch's Ctrl path passes True for all three.
                SearchAgain(False, False, False)
            End If
        End If

        '履歴オブジェクトが設定されていれば履歴表示
        If mEnabledJournal Then showJournal(True)

        'ログ出力除外コントロール追加
        CtlLogExcept.Add(TxtAddress1)
        ' Both address boxes are added to CtlLogExcept before the screen-call log entry is
        ' written.
        CtlLogExcept.Add(TxtAddress2)

        '画面起動ログ
        traceActionLog("画面呼出", Nothing)
    End Sub

    ''' <summary>
    ''' Both branches click BtnSearch, so F1 always searches. BtnSearch_Click reads IsCtrlDown
    ''' itself to choose between a full re-search and a normal search.
    ''' </summary>
    Protected Overridable Sub OnFunction01Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not FunctionButtons.IsCtrlDown Then
            BtnSearch.PerformClick()
        End If
        'ファンクションボタンのオプション追加でボタン１にCtrl検索機能を備える
        If FunctionButtons.IsCtrlDown Then
            BtnSearch.PerformClick()
        End If
    End Sub

    Protected Overridable Sub OnFunction02Click(ByVal sender As Object, ByVal e As EventArgs)
        Return
    End Sub
    Protected Overridable Sub OnFunction03Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The Ctrl state is reset first, so a held Ctrl does not carry over to the next function
        ' key.
        FunctionButtons.IsCtrlDown = False
        '受付後でなく、受付中でもなければクリアを期待しない
        If (AppGlobal.System.AcceptClearAttention) AndAlso
           (State = FormAcceptStateKind.DATA) And
            Not IsAccept Then
            ' "And" and "AndAlso" share precedence here, so the confirmation appears only when the
            ' AcceptClearAttention setting is on, data is loaded and nothing has been accepted
            ' yet. Answering no leaves everything untouched.
            If Not Msg.Show(Me, MessageID.OTHERQUS画面消去確認F3, BtnAccept.Text, TextF03.Replace("\n", String.Empty).Trim(), True) Then
                Exit Sub
            End If
        End If
        ' The accepted IDs and IsAccept are reset for every AcceptClear setting. Controls are
        ' cleared only for KANA or BIRTHDAY, and each case focuses its own field.
        AcceptElectionID.Clear()
        IsAccept = False
        Select Case AppGlobal.System.AcceptClear
            Case AcceptClearKind.KANA
                Call ClearControls() '全てクリア
                TxtNameKana.Select()
                State = FormAcceptStateKind.NODATA
            Case AcceptClearKind.BIRTHDAY
                Call ClearControls() '全てクリア
                TxtBirthday.Select()
                State = FormAcceptStateKind.NODATA
        End Select
    End Sub
    Protected Overridable Sub OnFunction04Click(ByVal sender As Object, ByVal e As EventArgs)
        clearControlNumber()
    End Sub
    Protected Overridable Sub OnFunction05Click(ByVal sender As Object, ByVal e As EventArgs)
        ' F5 has two roles that depend on its current caption. While it reads FUNCTION_TEXT_TRK it
        ' opens the list; otherwise a Ctrl-press sends False to ActionButtonAccept instead of
        ' True.
        If FunctionButtons.F(4).TextNormal = FUNCTION_TEXT_TRK Then
            showTrkList()
            Return
        End If

        ActionButtonAccept(Not FunctionButtons.IsCtrlDown)
    End Sub
    Protected Overridable Sub OnFunction06Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Protected Overridable Sub OnFunction07Click(ByVal sender As Object, ByVal e As EventArgs)
        FunctionButtons.IsCtrlDown = False
        ' Without loaded data, F7 only returns focus to the search field.
        If State <> FormAcceptStateKind.DATA Then
            SetDefaultSearchFocus()
            Exit Sub
        End If
        Dim inputPollResultEdit As 情報修正_投票情報修正
        inputPollResultEdit = New 情報修正_投票情報修正(KeyPersonNumber, KeyListKindCode, KeyExecuteDay)
        ' Only a Yes result triggers a re-search so the edited values appear. Any other result
        ' just disposes the dialog and refocuses.
        If inputPollResultEdit.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            If Not inputPollResultEdit.IsDisposed Then inputPollResultEdit.Dispose()
            SearchAgain(False, False, False)
            Exit Sub
        End If
        If Not inputPollResultEdit.IsDisposed Then inputPollResultEdit.Dispose()
        SetDefaultSearchFocus()
    End Sub
    Protected Overridable Sub OnFunction08Click(ByVal sender As Object, ByVal e As EventArgs)
        ' "AndAlso" means updateDeputy runs only when Ctrl is up. A successful update marks the
        ' record accepted and refreshes the view, and Ctrl+F8 prints the work list instead.
        If Not FunctionButtons.IsCtrlDown AndAlso updateDeputy() Then
            IsAccept = True
            refreshShow()
            Exit Sub
        End If
        If FunctionButtons.IsCtrlDown Then
            FunctionButtons.IsCtrlDown = False
            PrintDeputyWorkList()
        End If
        SetDefaultSearchFocus()
    End Sub
    Protected Overridable Sub OnFunction09Click(ByVal sender As Object, ByVal e As EventArgs)
        ' F9 opens a modal dialog, disposes it and then refocuses search.
        Dim frm As New _22_時間別投票状況
        frm.ShowDialog(Me)
        If Not frm.IsDisposed Then frm.Dispose()
        frm = Nothing
        SetDefaultSearchFocus()
        Return
    End Sub
    Protected Overridable Sub OnFunction10Click(ByVal sender As Object, ByVal e As EventArgs)
        DoCanecl(Nothing, Nothing)
    End Sub
    Protected Overridable Sub OnFunction11Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Protected Overridable Sub OnFunction12Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    Protected Overridable Sub OnWideElectionList(ByRef bolWide As Boolean)

    End Sub



    ''' <summary>
    ''' Enabled state of the accept button is recalculated only while data is loaded. Changes from
    ''' hidden or disabled controls are ignored.
    ''' </summary>
    Private Sub AcceptInputControl_Changed(ByVal sender As Object, ByVal e As EventArgs)
        If State <> FormAcceptStateKind.DATA Then Return
        Dim ctl As Control = sender
        If Not ctl.Visible OrElse Not ctl.Enabled Then Return
        ButtonAcceptEnabled = isCanAcceptButtonClick
    End Sub

    ''' <summary>
    ''' The log text tells a key-driven click from a PerformClick and from a real mouse click, using
    ''' the flags in PreButtonClickEventArgs.
    ''' </summary>
    Private Sub Button_PreClick(ByVal sender As Object, ByVal e As PreButtonClickEventArgs)
        Dim str As String
        If e.IsKeyEvent Then
            str = e.ButtonText & "(キー入力によるボタンクリックと同等の処理実施)"
        ElseIf e.IsPerformClick Then
            str = e.ButtonText & "(ボタンクリックと同等の処理実施)"
        Else
            str = e.ButtonText & "(ボタンクリックによる処理実施)"
        End If
        traceActionLog(str, e.KeyEvent)
    End Sub

#Region "受付ボタン押下"
    ''' <summary>
    ''' Unless the Enter comes right after a burst of typing, the click goes on to
    ''' ActionButtonAccept(True). If DigitNumBarcode or more letter or digit keys hit the focused
    ''' button and the last one came under 2 seconds ago, the click is refused as a scan. For
    ''' example, with a threshold of 8, eight digits typed 0.1 s apart and then Enter are refused.
    ''' </summary>
    Private Sub BtnAccept_Click(sender As Object, e As System.EventArgs) Handles BtnAccept.Click
        If mAcceptButtonKeyCount > 0 Then
            Dim isBarcodeAccept As Boolean = mAcceptButtonKeyCount >= DigitNumBarcode And (Date.Now - mAcceptButtonKeyTime).TotalSeconds < 2
            ' The counter is reset whether or not the click is refused, so the next click is
            ' judged afresh.
            mAcceptButtonKeyCount = 0
            If isBarcodeAccept Then
                Msg.Show(Me, MessageID.OTHERINFバーコード読取受付, BtnAccept.Text, True)
                Exit Sub
            End If
        End If
        ActionButtonAccept(True)
    End Sub

    Private Sub BtnAccept_EnabledChanged(sender As Object, e As System.EventArgs) Handles BtnAccept.EnabledChanged
        ' This uses the ButtonAcceptEnabled property, not the control's Enabled value. Blinking
        ' stops only when that property is False.
        If ButtonAcceptEnabled Then Exit Sub
        stopAcceptButtonBlink()
    End Sub
    Private Sub BtnAccept_GotFocus(sender As Object, e As System.EventArgs) Handles BtnAccept.GotFocus
        mAcceptButtonKeyCount = 0
        If ButtonAcceptEnabled Then startAcceptButtonBlink()
    End Sub
    Private Sub BtnAccept_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles BtnAccept.KeyDown
        ' Enter is excluded so it neither counts nor resets the count. That lets the Enter ending
        ' a scan reach the Click guard with the full count.
        If e.KeyCode = Keys.Enter Then Exit Sub
        Select Case e.KeyCode
            Case Keys.A To Keys.Z, Keys.D0 To Keys.D9, Keys.NumPad0 To Keys.NumPad9
            ' Any key that is not a letter or digit breaks the sequence.
            Case Else : mAcceptButtonKeyCount = 0 : Exit Sub
        End Select
        If mAcceptButtonKeyCount > 0 Then
            ' The 2-second gap is measured from the previous keystroke. A key after a longer pause
            ' resets the count to zero and is not counted itself.
            If (Date.Now - mAcceptButtonKeyTime).TotalSeconds >= 2 Then
                mAcceptButtonKeyCount = 0
                Exit Sub
            End If
        End If
        mAcceptButtonKeyCount += 1
        mAcceptButtonKeyTime = Date.Now
    End Sub

    Private Sub BtnAccept_LostFocus(sender As Object, e As System.EventArgs) Handles BtnAccept.LostFocus
        mAcceptButtonKeyCount = 0
        stopAcceptButtonBlink()
    End Sub
#End Region

    ''' <summary>
    ''' A shared handler serves both buttons: the wide button passes True. Focus then moves to the
    ''' opposite button.
    ''' </summary>
    Private Sub BtnElectionList_Click(sender As System.Object, e As System.EventArgs) Handles BtnElectionListNarrow.Click, BtnElectionListWide.Click
        wideElectionList(sender.Equals(BtnElectionListWide))
        If sender.Equals(BtnElectionListWide) Then
            BtnElectionListNarrow.Focus()
        Else
            BtnElectionListWide.Focus()
        End If
    End Sub

    Private Sub BtnFamily_Click(sender As System.Object, e As System.EventArgs) Handles BtnFamily.Click
        If State <> FormAcceptStateKind.DATA Then Exit Sub
        'メニュー処理は検索時の世帯処理に委ね、世帯識別子入力と検索動作をこの段階で行う
        actionSearch(FormBasisAccept.SearchKind.世帯情報)
    End Sub

    Private Sub BtnHomeDeputyClose_Click(sender As Object, e As System.EventArgs) Handles BtnHomeDeputyClose.Click
        PnlHomeDeputy.Visible = False
        ' The Hand cursor on LblAttribute acts as the flag that the panel is closed.
        ' LblAttribute_Click opens the panel only while that cursor is Hand.
        LblAttribute.Cursor = Cursors.Hand
    End Sub

    Private Sub BtnSearch_Click(sender As System.Object, e As System.EventArgs) Handles BtnSearch.Click
        Dim intSearchKind As FormBasisAccept.SearchKind
        If FunctionButtons.IsCtrlDown Then
            'Ctrlキーが押されていれば全情報再検索
            FunctionButtons.IsCtrlDown = False
            If SearchAgain(True, True, True) Then IsAccept = False
        Else
            ' Moving off the birthday box is simulated so that a date still being typed is applied
            ' before the fields are read.
            If TxtBirthday.Focused Then TxtBirthday.ActionLostFocus()
            '宛名入力：入力された場合宛名検索
            If TxtPersonNumber.Text.Trim.Length = 0 Then
                '宛名番号が未入力の場合は入力条件で検索
                intSearchKind = FormBasisAccept.SearchKind.入力条件
            ElseIf TxtPersonNumber.Text.Trim.Length > 0 Then
                '入力された場合宛名検索
                intSearchKind = FormBasisAccept.SearchKind.宛名番号
            End If
            ' With SEARCH_選挙人属性1 set, the search kind becomes 選挙人属性 when all twelve boxes below
            ' are blank. Under VB a blank trimmed string equals Nothing. TxtPersonNumber is not in
            ' this chain, so a filled person number can still end as 選挙人属性.
            If SEARCH_選挙人属性1.Length > 0 Then
                Dim IsChangeState As Boolean
                IsChangeState = (TxtPollsCode.Text.Trim() = Nothing)
                If IsChangeState Then
                    IsChangeState =
                        (TxtBookNum.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    IsChangeState =
                        (TxtPageNum.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    IsChangeState =
                        (TxtLineNum.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    IsChangeState =
                        (TxtSexCode.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    IsChangeState =
                        (TxtExeDayID.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    IsChangeState =
                        (TxtExecuteDay.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    IsChangeState =
                        (TxtNameKana.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    IsChangeState =
                        (TxtNameKanji.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    IsChangeState =
                        (TxtBirthday.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    IsChangeState =
                        (TxtAddress1.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    IsChangeState =
                        (TxtAddress2.Text.Trim() = Nothing)
                End If
                If IsChangeState Then
                    intSearchKind =
                        FormBasisAccept.SearchKind.選挙人属性
                End If
            End If
            ' IsAccept is cleared only when the search reports success.
            If actionSearch(intSearchKind) Then IsAccept = False
        End If
    End Sub

    Private Sub DgvElectionList_CellMouseDown(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DgvElectionList.CellMouseDown
        If State <> FormAcceptStateKind.DATA Then Exit Sub
        ' Only a click on the header cell of the checkbox column (row -1, column 0) acts as
        ' select-all or deselect-all.
        If e.RowIndex <> -1 OrElse e.ColumnIndex <> 0 Then Exit Sub
        ' The pending checkbox edit is committed first so the scan below sees the current tick.
        DgvElectionList.CommitEdit(Nothing)
        Dim bolNoChk As Boolean = False
        For i As Integer = 0 To DgvElectionList.Rows.Count - 1
            If DgvElectionList.Rows(i).Cells(0).Value Then
                bolNoChk = True
                Exit For
            End If
        Next
        ' If any row is ticked, False is passed and all are unticked; otherwise all are ticked.
        ' For example, three rows with one ticked become all unticked.
        changeElectionListSelect(Not bolNoChk)
    End Sub

    Private Sub DgvElectionList_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvElectionList.CellValueChanged
        If State <> FormAcceptStateKind.DATA Then Exit Sub
        If e.RowIndex < 0 OrElse e.ColumnIndex <> 0 Then Return
        ButtonAcceptEnabled = isCanAcceptButtonClick
    End Sub

    Private Sub DgvElectionList_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles DgvElectionList.CurrentCellDirtyStateChanged
        If State <> FormAcceptStateKind.DATA Then Exit Sub
        ' A grid checkbox raises CellValueChanged only once committed. Committing on the dirty
        ' change makes the accept button update as soon as the box is clicked.
        If DgvElectionList.CurrentCellAddress.X = 0 AndAlso DgvElectionList.IsCurrentCellDirty Then
            DgvElectionList.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub FunctionButtons_CtrlDownChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FunctionButtons.CtrlDownChanged
        ' The search button's caption and both fonts follow the Ctrl state, showing that F1 or
        ' search will re-search everything.
        If (FunctionButtons.IsCtrlDown) Then
            BtnSearch.Text = SEARCH_TEXT_CONTROL
            BtnSearch.Font = SEARCH_FONT_CONTROL
            BtnSearch.FocusFont = SEARCH_FOCUSFONT_CONTROL
        Else
            BtnSearch.Text = SEARCH_TEXT_NORMAL
            BtnSearch.Font = SEARCH_FONT_NORMAL
            BtnSearch.FocusFont = SEARCH_FOCUSFONT_NORMAL
        End If

    End Sub
    Private Sub FunctionButtons_Disposed(sender As Object, e As System.EventArgs) Handles FunctionButtons.Disposed
        ' Button F(i) carries OnFunction(i+1)Click, so index 0 maps to F1 through index 11 to F12.
        ' Every button's PreClick log handler is then detached too.
        RemoveHandler FunctionButtons.F(0).Click, AddressOf OnFunction01Click
        RemoveHandler FunctionButtons.F(1).Click, AddressOf OnFunction02Click
        RemoveHandler FunctionButtons.F(2).Click, AddressOf OnFunction03Click
        RemoveHandler FunctionButtons.F(3).Click, AddressOf OnFunction04Click
        RemoveHandler FunctionButtons.F(4).Click, AddressOf OnFunction05Click
        RemoveHandler FunctionButtons.F(5).Click, AddressOf OnFunction06Click
        RemoveHandler FunctionButtons.F(6).Click, AddressOf OnFunction07Click
        RemoveHandler FunctionButtons.F(7).Click, AddressOf OnFunction08Click
        RemoveHandler FunctionButtons.F(8).Click, AddressOf OnFunction09Click
        RemoveHandler FunctionButtons.F(9).Click, AddressOf OnFunction10Click
        RemoveHandler FunctionButtons.F(10).Click, AddressOf OnFunction11Click
        RemoveHandler FunctionButtons.F(11).Click, AddressOf OnFunction12Click
        For i As Integer = 0 To FunctionButtons.F.Count - 1
            RemoveHandler FunctionButtons.F(i).PreClick, AddressOf Button_PreClick
        Next
    End Sub

    Private Sub LblAttribute_Click(sender As Object, e As System.EventArgs) Handles LblAttribute.Click
        If State <> FormAcceptStateKind.DATA Then Exit Sub
        ' The cursor check stops a second click while the panel is already open.
        If LblAttribute.Cursor <> Cursors.Hand Then Exit Sub
        PnlHomeDeputy.Visible = True
        PnlHomeDeputy.BringToFront()
        LblAttribute.Cursor = Cursors.Default
    End Sub

    Private Sub LblMemo_Click(sender As System.Object, e As System.EventArgs)
        ShowMemo()
    End Sub

    Private Sub LblPrinter_DoubleClick(sender As System.Object, e As System.EventArgs) Handles LblPrinter.DoubleClick
        ' Double-click toggling works only when mChangePrintLabelEnable allows it. Delivery-label
        ' printing always follows the label flag.
        If Not mChangePrintLabelEnable Then Exit Sub
        PrintLabel = Not PrintLabel
        PrintDeliveryLabel = PrintLabel
        If PrintLabel Then
            LblPrinter.Text = PRINT_LABEL_USE
        Else
            LblPrinter.Text = PRINT_LABEL_NOUSE
        End If
    End Sub

    Private Sub LblVoterEnabled_EnabledChanged(sender As Object, e As System.EventArgs) Handles LblVoterEnabled.EnabledChanged
        If LblVoterEnabled.Enabled Then
            LblVoterEnabled.BackColor = Color.Yellow
        Else
            LblVoterEnabled.BackColor = Color.Transparent
        End If
    End Sub

    ''' <summary>
    ''' The error icon is drawn over the whole client area only while the label is enabled.
    ''' EnabledChanged gives it a yellow background at the same time.
    ''' </summary>
    Private Sub LblVoterEnabled_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles LblVoterEnabled.Paint
        If LblVoterEnabled.Enabled Then
            e.Graphics.DrawIcon(SystemIcons.Error, LblVoterEnabled.ClientRectangle)
        End If
    End Sub

    Private Sub TxtAcceptCheckDay_LostFocus(sender As System.Object, e As System.EventArgs)
        If State <> FormAcceptStateKind.DATA Then Exit Sub
        SetElectionEnabled(TxtAcceptCheckDay)
    End Sub

    ''' <summary>
    ''' マウスクリック時には全選択状態にする
    ''' </summary>
    Private Sub TxtPersonNumber_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TxtPersonNumber.MouseClick
        ' Select-all is skipped on a blank box so the caret stays where it was clicked.
        If (TxtPersonNumber.Text.Trim() = "") Then
            Return
        End If
        TxtPersonNumber.SelectAll()

    End Sub

    ''' <summary>
    ''' マウスクリック時には全選択状態にする
    ''' </summary>
    Private Sub TxtFamilyBarcode_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TxtFamilyBarcode.MouseClick
        If (TxtFamilyBarcode.Text.Trim() = "") Then
            Return
        End If
        TxtFamilyBarcode.SelectAll()
    End Sub

    Private Sub TimAcceptBlink_Tick(sender As System.Object, e As System.EventArgs) Handles TimAcceptBlink.Tick
        ' The timer stops itself once the accept button becomes unavailable, so blinking cannot
        ' outlive that state.
        If Not ButtonAcceptEnabled Then
            stopAcceptButtonBlink()
            Exit Sub
        End If
        BtnAccept.IsInvertView = Not BtnAccept.IsInvertView
    End Sub

    Private Sub TimNow_Tick(sender As System.Object, e As System.EventArgs) Handles TimNow.Tick
        ' NowDateTime advances by the real time elapsed since the last tick, so it can sit at an
        ' offset from the system clock yet still run. For example, 10:00:00 stored with
        ' SaveSystemTime 12:00:00 and a tick at 12:00:01 gives 10:00:01.
        Dim nowDateCompair As DateTime = Date.Now
        NowDateTime = NowDateTime.Add(nowDateCompair.Subtract(SaveSystemTime))
        SaveSystemTime = nowDateCompair
        If Not AppGlobal.Format Is Nothing Then
            LblNow.Text = AppGlobal.Format.ToJP(NowDateTime, FORMAT_TILE_NOW)
        End If
    End Sub

    ''' <summary>
    ''' The flags are passed ByRef and go straight to the three-argument overload. A False result
    ''' means nothing was recorded.
    ''' </summary>
    Protected Overridable Function Accept(ByRef bolAccept As Boolean, ByRef bolPrintLabel As Boolean) As Boolean
        Dim bolNeedSelect As Boolean
        Dim bolReturn As Boolean = True
        Dim intIndexList As New ArrayList

        bolNeedSelect = AcceptNeedSelectElection
        If bolNeedSelect Then bolReturn = acceptCheckSelectElection(intIndexList)
        ' An empty selection stops the accept with a message only when a selection is required.
        ' Otherwise an empty list is passed on.
        If bolNeedSelect And bolReturn AndAlso intIndexList.Count < 1 Then
            Msg.Show(Me, MessageID.ACCEPTINF選挙未選択)
            bolReturn = False
        End If

        If bolReturn Then bolReturn = Accept(bolAccept, intIndexList, bolPrintLabel)
        If bolReturn Then
            AcceptElectionID.Clear()
            For i As Integer = 0 To intIndexList.Count - 1
                Dim idx As Integer = CType(intIndexList(i), Integer)
                ' Indices outside ElectionState are skipped, so only valid rows add an election
                ' ID.
                If 0 <= idx And idx < ElectionState.Length Then
                    AcceptElectionID.Add(ElectionState(idx).Election.ID)
                End If
            Next
        End If
        intIndexList.Clear()
        intIndexList = Nothing

        If bolReturn And mFormJournal IsNot Nothing Then
            Dim strResultText As String
            If bolAccept Then
                strResultText = TextF05
            Else
                strResultText = TextCtrlF05
            End If
            ' This removes the literal two characters backslash and n from the caption, not line
            ' breaks. If nothing remains, the accept button's text or the refusal text is used
            ' instead.
            strResultText = strResultText.Replace("\n", String.Empty)
            If strResultText.Length < 1 Then
                If bolAccept Then
                    strResultText = BtnAccept.Text
                Else
                    strResultText = ENABLED_TEXT_拒否済
                End If
            End If
            mFormJournal.AddItem(KeyPersonNumber, KeyListKindCode, KeyExecuteDay, NowDateTime, LblNameKanji.Text, strResultText)
        End If

        Return bolReturn
    End Function

    ''' <summary>
    ''' The base body returns the default False. Accept can succeed only when a derived form
    ''' overrides this.
    ''' </summary>
    Protected Overridable Function Accept(ByRef bolAccept As Boolean, ByRef intIndexList As ArrayList, ByRef bolPrintLabel As Boolean) As Boolean

    End Function

    Protected Function AcceptGetDeputy(ByRef frmOwner As FormBasisAccept, ByRef strCodeWay As String, ByRef bolShowConfirm As Boolean, Optional ByVal strDeputyCode As String = Nothing, Optional ByVal strDeputyName1 As String = Nothing, Optional ByVal strDeputyName2 As String = Nothing) As Boolean
        Dim bolChk As Boolean = False
        ' Only code "3" brings up deputy entry. Any other code returns False without changing the
        ' deputy fields.
        If Not strCodeWay.Equals("3") Then Return False

        If bolShowConfirm Then
            If Not Msg.Show(Me, MessageID.ACCEPTQUS代理補助者登録) Then
                Return False
            End If
        End If
        ' The deputy fields are cleared before any dialog opens, so cancelling leaves them empty.
        DeputyCode = Nothing
        For i As Integer = 0 To DeputyName.Length - 1
            DeputyName(i) = Nothing
        Next

        If isUseDeputyList Then
            Dim frmDeputy As AcceptAddListDeputy
            Dim bolResult As Boolean
            Dim intDummyIdx As New ArrayList
            ' In list mode the return value reflects whether the list data was loaded, not whether
            ' the dialog was confirmed. Only a confirmed dialog copies the first list entry into
            ' the deputy fields.
            bolChk = SetListDeputyData(DeputyList)
            If bolChk Then
                frmDeputy = New AcceptAddListDeputy(DataVoter, frmOwner, DeputyList, FormProcessingKind <> ProcessingKind.受付)
                frmDeputy.ShowDialog(Me)
                bolResult = frmDeputy.MyResult
                If Not frmDeputy.IsDisposed Then frmDeputy.Dispose()
                frmDeputy = Nothing
                If bolResult Then
                    'フォームから結果取得
                    DeputyCode = DeputyList(0).DeputyReason
                    DeputyName(0) = DeputyList(0).Deputy1Name
                    DeputyName(1) = DeputyList(0).Deputy2Name
                End If
            End If
            Return bolChk
        End If

        Dim frmDeputy_ As AcceptAddDeputy
        frmDeputy_ = New AcceptAddDeputy(DataVoteInfo, frmOwner, strDeputyCode, strDeputyName1, strDeputyName2)
        frmDeputy_.ElectorAttribute = DataVoter("選挙人属性").ToString
        frmDeputy_.ShowDialog(Me)
        If Not frmDeputy_.IsDisposed Then frmDeputy_.Dispose()
        frmDeputy_ = Nothing

        ' In single mode the result is True whatever the dialog did. The caller reads the deputy
        ' fields for the outcome.
        Return True
    End Function

    Protected Function AcceptGetRejection(ByRef frmOwner As FormBasisAccept) As String
        Dim frmReject As AcceptRejection
        frmReject = New AcceptRejection(frmOwner)

        frmReject.ShowDialog(frmOwner)
        If Not frmReject.IsDisposed Then frmReject.Dispose()
        frmReject = Nothing
        ' The value returned is whatever RejectCode holds once the dialog has closed.
        Return RejectCode
    End Function

    Protected Function AcceptGetWitness(ByRef frmOwner As FormBasisAccept) As String()
        Dim frmWitness As AcceptAddWitness
        ' Names come first from the current WitnessName, then from the saved defaults. A source
        ' counts if either of its two names is set.
        If WitnessName IsNot Nothing Then
            If WitnessName(0) IsNot Nothing OrElse WitnessName(1) IsNot Nothing Then
                Dim strReturnWitness(1) As String
                strReturnWitness(0) = WitnessName(0)
                strReturnWitness(1) = WitnessName(1)
                Return strReturnWitness
            End If
        End If
        If Def立会人氏名 IsNot Nothing Then
            If Def立会人氏名(0) IsNot Nothing OrElse Def立会人氏名(1) IsNot Nothing Then
                Dim strReturnWitness(1) As String
                strReturnWitness(0) = Def立会人氏名(0)
                strReturnWitness(1) = Def立会人氏名(1)
                Return strReturnWitness
            End If
        End If
        If AppGlobal.System.AcceptNeedWitness Then
            ' A False answer to the question opens the witness dialog. If that still leaves no
            ' names, Nothing is returned, which differs from the two-Nothing array returned below.
            If Not Msg.Show(Me, MessageID.ACCEPTQUS立会人未設定受付) Then
                frmWitness = New AcceptAddWitness(DataVoteInfo, frmOwner, frmOwner.KeyExecuteDay)
                frmWitness.ShowDialog(Me)
                If Not frmWitness.IsDisposed Then frmWitness.Dispose()
                frmWitness = Nothing
                If WitnessName IsNot Nothing Then
                    If WitnessName(0) IsNot Nothing OrElse WitnessName(1) IsNot Nothing Then
                        Dim strReturnWitness(1) As String
                        strReturnWitness(0) = WitnessName(0)
                        strReturnWitness(1) = WitnessName(1)
                        Return strReturnWitness
                    End If
                End If
                Return Nothing
            End If
        End If
        Dim strReturn(1) As String
        strReturn(0) = Nothing
        strReturn(1) = Nothing
        Return strReturn
    End Function

    Protected Sub AcceptSaveDefaultWitness(ByRef strSavedNames() As String, ByRef datSavedAcceptDay As DateTime, ByRef bolSaveAlways As Boolean)
        If strSavedNames IsNot Nothing Then
            ' Saved defaults are overwritten only when bolSaveAlways is set or no default exists
            ' yet. strSavedNames must hold at least two entries.
            If bolSaveAlways OrElse
                (Def立会人氏名(0) Is Nothing AndAlso Def立会人氏名(1) Is Nothing) Then
                Def立会人氏名(0) = strSavedNames(0)
                Def立会人氏名(1) = strSavedNames(1)
                Def立会人氏名取得受付日 = datSavedAcceptDay
            End If
        End If
    End Sub

    Protected Function AcceptUpdateData(ByRef intIndexList As ArrayList, ByRef strEditList As ArrayList, ByRef strWhereList As ArrayList) As Boolean
        ' This overload passes Nothing for both trailing arguments of the five-argument overload.
        Return AcceptUpdateData(intIndexList, strEditList, strWhereList, Nothing, Nothing)
    End Function
End Class
