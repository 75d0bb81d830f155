Option Compare Text

Partial Public Class FormBasisAccept
    Inherits FormBasisAcceptBase

#Region "定数"
    ''' <summary>日付書式(異動・入場券の一覧)。未設定の日付はこの長さの「*」で表す。</summary>
    Protected Const FORMAT_DAY_LIST As String = "gyy.MM.dd"
    ''' <summary>日付書式(選挙一覧)</summary>
    Protected Const FORMAT_DAY_TABLE As String = "gyy/MM/dd"
    ''' <summary>日付書式(タイトルの現在日時)</summary>
    Protected Const FORMAT_TILE_NOW As String = "gy年M月d日 H:mm"
    ''' <summary>ラベル発行表示</summary>
    Protected Const PRINT_LABEL_USE As String = "ラベル発行あり"
    Protected Const PRINT_LABEL_NOUSE As String = "ラベル発行なし"
    ''' <summary>Textが設定されるまでのタイトル表記</summary>
    Protected Const IMAGE_FILE_TITLE As String = "受付"
    ''' <summary>性別ごとの枠の幅</summary>
    Protected Const PERSONAL_BORDER_WIDTH_S As Integer = 5
    ''' <summary>受付区分[当日]</summary>
    Protected Const CODE_受付区分_当日 As String = "02"
    ''' <summary>異動先住所を表示する異動(種別とコードを同じ位置で組にする)。転出の3種。</summary>
    Protected CHANGE_KIND_SHOW_MOVEADDRESS() As Integer = {ChangeKind.OTHERS, ChangeKind.OTHERS, ChangeKind.OTHERS}
    Protected CHANGE_CODE_SHOW_MOVEADDRESS() As Integer = {ChangeCodeKind00.県内転出, ChangeCodeKind00.県外転出, ChangeCodeKind00.国外転出}
#End Region

#Region "受付状態(ダイアログが設定する)"
    ''' <summary>代理補助者氏名(0:氏名1 1:氏名2)</summary>
    Public DeputyName() As String = New String(1) {}
    ''' <summary>代理事由コード</summary>
    Public DeputyCode As String
    ''' <summary>選挙別の代理補助者(一覧入力時)</summary>
    Public DeputyList As New List(Of AcceptAddListDeputy.stMyVoteInfo)
    ''' <summary>拒否理由コード(AcceptRejectionが設定する)</summary>
    Public RejectCode As String

    ''' <summary>宣誓書ラベルの発行区分</summary>
    Protected PrintOathLabel As OathLabelKind = OathLabelKind.NONE
    ''' <summary>宣誓書ラベルの代表者名</summary>
    Protected PrintOathLabelRepresent As String = String.Empty
    ''' <summary>実行中の処理(受付の間だけ受付)</summary>
    Protected FormProcessingKind As ProcessingKind = ProcessingKind.NONE
    ''' <summary>代理補助者氏名の選択肢に汎用マスタを使うか</summary>
    Protected isUseDeputyMaster As Boolean = True
#End Region

#Region "プロパティ"
    ''' <summary>代理補助者を選挙別の一覧で入力するか</summary>
    Protected ReadOnly Property isUseDeputyList As Boolean
        Get
            Return AppGlobal.System.AcceptDeputyByList
        End Get
    End Property

    ''' <summary>選挙一覧に選択列があるか</summary>
    Protected ReadOnly Property isNeedElectionSelect As Boolean
        Get
            Return AcceptNeedSelectElection AndAlso colSelect.Visible
        End Get
    End Property

    ''' <summary>操作ログをCSVで出力するか(操作ログ書式 1)</summary>
    Protected ReadOnly Property IsActionLogCSV As Boolean
        Get
            Return AppGlobal.System IsNot Nothing AndAlso AppGlobal.System.ActionLogFormat = 1
        End Get
    End Property

    ''' <summary>受付ボタンの使用可否</summary>
    Protected Property ButtonAcceptEnabled As Boolean
        Get
            Return BtnAccept.Enabled
        End Get
        Set(ByVal value As Boolean)
            BtnAccept.Enabled = value
            If value AndAlso BtnAccept.Focused Then startAcceptButtonBlink()
        End Set
    End Property

    ''' <summary>
    ''' 受付できる状態か: 選挙人表示中で受付がロックされておらず、必須の入力がすべてあり、
    ''' 選択が必要な画面では受付可能な選挙が1つ以上選択されている。
    ''' </summary>
    Protected Overridable ReadOnly Property isCanAcceptButtonClick As Boolean
        Get
            ' The cheap flag checks run first; the walk over the accept panel's controls and the
            ' grid only runs when a voter is shown, reception is not locked and at least one
            ' election is open.
            If State <> FormAcceptStateKind.DATA OrElse mLockAcceptButton OrElse Not IsHasEnabledElection Then Return False
            ' Any required input inside PnlAccept that is visible, enabled and still empty keeps
            ' the accept button off, however many elections are selected.
            If Not hasNeedValues(PnlAccept) Then Return False
            ' Screens without a select column accept every open election, so no row has to be
            ' checked.
            If Not AcceptNeedSelectElection Then Return True
            For intRow As Integer = 0 To DgvElectionList.Rows.Count - 1
                ' Column 0 is the select check box, and grid row N must describe ElectionState(N);
                ' a cell whose value is Nothing reads as not selected.
                If CBool(DgvElectionList(0, intRow).Value) AndAlso ElectionState(intRow).ShowEnabledState Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Walks the control tree depth first: a control that implements IControlInputBasis is judged
    ''' on its own and its children are not searched, while any other control is searched for its
    ''' children. A required value counts only while its control is both visible and enabled. A
    ''' container with no children yields True.
    ''' </summary>
    Private Function hasNeedValues(ByVal ctlParent As Control) As Boolean
        For Each ctl As Control In ctlParent.Controls
            If TypeOf ctl Is IControlInputBasis Then
                With DirectCast(ctl, IControlInputBasis)
                    If .NeedValue AndAlso ctl.Visible AndAlso ctl.Enabled AndAlso Not .HasValue Then Return False
                End With
            ElseIf Not hasNeedValues(ctl) Then
                Return False
            End If
        Next
        Return True
    End Function
#End Region

#Region "初期化"
    ''' <summary>コンストラクタから: ファンクションボタンとボタンのイベントを設定します。</summary>
    Private Sub defaultFunction()
        ' AcceptElectionID starts empty here; clearControlNumber clears it, and DoAccept passes it
        ' to the label prints after a reception.
        AcceptElectionID = New ArrayList
        SetWindowSize(CLIANT_WIDTH, CLIANT_HEIGHT)
        ' F(0) to F(11) are F1 to F12; FunctionButtons_Disposed removes the same handlers.
        Dim handlers() As EventHandler = {AddressOf OnFunction01Click, AddressOf OnFunction02Click, AddressOf OnFunction03Click,
                                         AddressOf OnFunction04Click, AddressOf OnFunction05Click, AddressOf OnFunction06Click,
                                         AddressOf OnFunction07Click, AddressOf OnFunction08Click, AddressOf OnFunction09Click,
                                         AddressOf OnFunction10Click, AddressOf OnFunction11Click, AddressOf OnFunction12Click}
        ' handlers holds twelve entries, so this loop relies on F holding no more than twelve
        ' buttons; F(intI) gets handlers(intI), for example F(9) gets OnFunction10Click.
        For intI As Integer = 0 To FunctionButtons.F.Count - 1
            AddHandler FunctionButtons.F(intI).Click, handlers(intI)
            ' Every button shares one PreClick handler, whichever key it stands for.
            AddHandler FunctionButtons.F(intI).PreClick, AddressOf Button_PreClick
        Next
        ' Captions for the keys whose base handlers work on any accept screen; the screens add the rest.
        TextF01 = "検索" : TextCtrlF01 = "再検索"
        TextF03 = "クリア"
        ' In Visual Basic "\n" is a backslash and an n, not a line break; clearControlNumber
        ' removes that pair from this caption before putting it into a message.
        TextF04 = "番号\nクリア"
        TextF07 = "投票\n修正"
        TextF08 = "代理\n登録" : TextCtrlF08 = "代理\n処理簿"
        TextF09 = "時間別\n状況"
        TextF10 = "取消"
        ' F12 is set on the button itself, on both TextNormal and Text, rather than through a
        ' TextFxx property.
        FunctionButtons.F(11).TextNormal = FUNCTION_TEXT_F12
        FunctionButtons.F(11).Text = FUNCTION_TEXT_F12
        ' OnFormClosed removes these handlers again by passing False.
        addCommonButtonEvent(True)
    End Sub

    ''' <summary>
    ''' 画面ごとの初期設定(OnLoadで印刷設定を戻した後に呼ばれる)。期日前・不在者の画面は端末設定から
    ''' ラベルと宣誓書ラベルの発行を決めます。
    ''' </summary>
    Protected Overridable Sub Initialize()
        ' Only the early-vote and absentee screens take their label settings from the terminal; on
        ' other screens PrintLabel and LabelLayoutName keep whatever they held before this call.
        If FormIndexOperate.Is期日前(Index) Then
            PrintLabelForm = True
            PrintLabel = AppGlobal.Terminal.PrintLabelBefore
            LabelLayoutName = AppGlobal.Terminal.LabelLayoutBefore
            PrintOathLabel = AppGlobal.Terminal.PrintOathLabelBefore
            PrintOathLabelRepresent = AppGlobal.Terminal.PrintOathLabelRepresentBefore
        ElseIf FormIndexOperate.Is不在(Index) Then
            PrintLabelForm = True
            PrintLabel = AppGlobal.Terminal.PrintLabelAbsent
            LabelLayoutName = AppGlobal.Terminal.LabelLayoutAbsent
            PrintOathLabel = AppGlobal.Terminal.PrintOathLabelAbsent
            ' The absentee representative name is read from PrintOathLabelRepresentName, while the
            ' early-vote branch uses the Before setting.
            PrintOathLabelRepresent = AppGlobal.Terminal.PrintOathLabelRepresentName
        End If
        ' The delivery label follows the ordinary label switch on every screen, but DoAccept
        ' prints it only on the absentee delivery screen.
        PrintDeliveryLabel = PrintLabel
    End Sub

    ''' <summary>全画面共通の初期設定: マスタ取得、表示項目、イベント、時計。</summary>
    Private Sub InitializeCommon()
        InitializeErrorBox(Me, AppGlobal.System)
        GetMasterData(True)
        ' GetMasterData marks a failed load in FormState itself, so State raises no change here.
        If State = FormAcceptStateKind.INITIALIZE_ERROR Then
            ' OnChangeState is called directly so the panels and buttons take the error state. The
            ' early Return also leaves the clock, the search fields and the input events unset.
            OnChangeState(FormAcceptStateKind.INITIALIZE_ERROR)
            Return
        End If
        ' A caption set before this call is kept; otherwise the accept button's own text becomes
        ' AcceptText.
        If String.IsNullOrEmpty(AcceptText) Then AcceptText = BtnAccept.Text

        ' OrElse keeps a True already set by the screen even when the system setting is off.
        SHOW_POLLING_PLACE = SHOW_POLLING_PLACE OrElse AppGlobal.System.AcceptShowPollingPlace
        LblHPollsName.Text = If(SHOW_POLLING_PLACE, HEADER_TEXT_POLLING_PLACE_NAME, HEADER_TEXT_POLLS_NAME)
        ' Addresses are search conditions only with AcceptSearchAddress; otherwise the labels show them.
        TxtAddress1.Visible = AppGlobal.System.AcceptSearchAddress
        TxtAddress2.Visible = AppGlobal.System.AcceptSearchAddress
        LblAddress1.Visible = Not AppGlobal.System.AcceptSearchAddress
        LblAddress2.Visible = Not AppGlobal.System.AcceptSearchAddress
        TxtNameKanji.Visible = AppGlobal.System.AcceptUseConditionKanjisimei
        TxtSexName.Visible = AppGlobal.System.AcceptUseConditionKanjisimei
        LblNameKanji.Visible = Not AppGlobal.System.AcceptUseConditionKanjisimei
        LblSex.Visible = Not AppGlobal.System.AcceptUseConditionKanjisimei
        chk公証住所.Visible = AppGlobal.System.AcceptShowOfficialAddress
        ' The select column appears only on screens that need an election chosen, and
        ' isNeedElectionSelect depends on that.
        colSelect.Visible = AcceptNeedSelectElection
        BtnElectionListWide.Visible = AppGlobal.System.AcceptWideButtonEnabled

        ' A number box whose caption setting is empty is disabled. Since getNumberControls tests
        ' Enabled, this also decides which boxes take part in barcode input.
        setNumberControl(TxtPollsCode, LblPollsCode, LblIcoPollsCode, AppGlobal.System.AcceptTextVote)
        setNumberControl(TxtBookNum, LblBookNum, LblIcoBookNum, AppGlobal.System.AcceptTextBook)
        setNumberControl(TxtPageNum, LblPageNum, LblIcoPageNum, AppGlobal.System.AcceptTextPage)
        setNumberControl(TxtLineNum, LblLineNum, LblIcoLineNum, AppGlobal.System.AcceptTextLine)
        setNumberControl(TxtSexCode, LblSexCode, LblIcoSexCode, AppGlobal.System.AcceptTextSex)
        setNumberControl(TxtExeDayID, LblExeDayID, LblIcoExeDayID, AppGlobal.System.AcceptTextElect)
        ' With no execute-day kind configured, Nothing is passed, so the execute-day box is
        ' disabled whatever caption is set.
        setNumberControl(TxtExecuteDay, LblExecuteDay, LblIcoExecuteDay,
                         If(AppGlobal.System.AcceptExecuteDay = AcceptExecuteDayKind.NONE, Nothing, AppGlobal.System.AcceptTextExecuteDay))
        Dim aryText As ArrayList = getNumberTextboxArray()
        ' The first enabled box in display order becomes the box that barcode input starts in.
        ' When none is enabled, mTopTxtBarcode keeps its earlier value.
        If aryText.Count > 0 Then mTopTxtBarcode = CType(aryText(0), ControlBasisTextbox)
        mTxtBarcode = mTopTxtBarcode

        LblPrinter.Visible = PrintLabelForm
        ' Only screens that can print labels let the label switch be changed.
        mChangePrintLabelEnable = PrintLabelForm
        LblPrinter.Text = If(PrintLabel, PRINT_LABEL_USE, PRINT_LABEL_NOUSE)
        If FormIndexOperate.Is当日(Index) Then
            ' The same-day screen names the terminal's polling station; every other screen names
            ' the terminal's reception place, each followed by a space and the computer name.
            LblMachinePutPlace.Text = MstConstituency.GetPollsName(AppGlobal.Terminal.PollsCode) & " " & AppGlobal.Terminal.ComputerName
        Else
            LblMachinePutPlace.Text = MstConstituency.GetAcceptName(AppGlobal.Terminal.AcceptPlaceCode) & " " & AppGlobal.Terminal.ComputerName
        End If
        ' This indicator shows only while the database works on the sub connection.
        LblSubConnected.Visible = (AppGlobal.DB.OperateState = DatabaseOperateState.AliveSub)

        ' Not every screen has a check-date box. Where one exists, it starts at the default
        ' reception day and can be edited only by users whose level reaches AcceptLevelDayChange.
        If TxtAcceptCheckDay IsNot Nothing Then
            TxtAcceptCheckDay.Text = AppGlobal.Format.ToJP(GetDefaultAcceptDay())
            TxtAcceptCheckDay.Enabled = (AppGlobal.System.AcceptLevelDayChange <= AppGlobal.User.Level)
            AddHandler TxtAcceptCheckDay.LostFocus, AddressOf TxtAcceptCheckDay_LostFocus
        End If
        ' Screens that have memo labels named LblMemo1/LblMemo2 show the memo there; a click opens it.
        mLblMemo1 = TryCast(Controls.Find("LblMemo1", True).FirstOrDefault, Label)
        mLblMemo2 = TryCast(Controls.Find("LblMemo2", True).FirstOrDefault, Label)
        If mLblMemo1 IsNot Nothing Then AddHandler mLblMemo1.Click, AddressOf LblMemo_Click
        If mLblMemo2 IsNot Nothing Then AddHandler mLblMemo2.Click, AddressOf LblMemo_Click

        setStateControlKeyFocus()
        addAcceptInputControlEvent(True)
        wideElectionList(False)
        ' Fields are cleared before the state becomes NODATA, so the state change finds an empty
        ' screen.
        ClearControls()
        State = FormAcceptStateKind.NODATA

        LblNow.Text = AppGlobal.Format.ToJP(NowDateTime, FORMAT_TILE_NOW)
        TimNow.Enabled = True
        ' The timer runs only when the terminal works with the ballot dispenser; OnFormClosed
        ' stops it.
        If AppGlobal.Terminal.BA7NCooperation Then Timer1.Start()
    End Sub

    ''' <summary>名簿番号の入力欄: 表記が未設定の欄は使わない。</summary>
    Private Sub setNumberControl(ByVal txtNumber As Control, ByVal lblName As Label, ByVal lblIcon As Label, ByVal strText As String)
        ' An empty or Nothing caption disables the caption, its icon and the box together, and
        ' blanks the caption text.
        Dim isUse As Boolean = Not String.IsNullOrEmpty(strText)
        lblName.Text = If(isUse, strText, String.Empty)
        lblName.Enabled = isUse
        lblIcon.Enabled = isUse
        txtNumber.Enabled = isUse
    End Sub

    ''' <summary>使用する名簿番号入力欄(表示順)</summary>
    Private Function getNumberTextboxArray() As ArrayList
        ' Both lists are always built together, so they stay in the same order; this wrapper keeps
        ' only the text boxes.
        Dim aryText As ArrayList = Nothing
        Dim aryItem As ArrayList = Nothing
        getNumberControls(aryText, aryItem)
        Return aryText
    End Function

    ''' <summary>getNumberTextboxArray と同じ並びのバーコード項目</summary>
    Private Function getNumberItemListArray() As ArrayList
        ' This wrapper keeps only the barcode items, at the same index as their boxes.
        Dim aryText As ArrayList = Nothing
        Dim aryItem As ArrayList = Nothing
        getNumberControls(aryText, aryItem)
        Return aryItem
    End Function

    Private Sub getNumberControls(ByRef aryText As ArrayList, ByRef aryItem As ArrayList)
        aryText = New ArrayList
        aryItem = New ArrayList
        ' txtBoxes and enmItems are parallel arrays: entry N of one describes entry N of the
        ' other, so both must change together.
        Dim txtBoxes() As TextBox = {TxtPollsCode, TxtBookNum, TxtPageNum, TxtLineNum, TxtSexCode, TxtExeDayID, TxtExecuteDay}
        ' The execute-day item depends on the setting: GG selects the Western-calendar item, and
        ' any other kind selects the Japanese-era item.
        Dim enmItems() As BarcodeItemKind = {BarcodeItemKind.投票区コード, BarcodeItemKind.簿冊番号, BarcodeItemKind.頁番号,
                                             BarcodeItemKind.行番号, BarcodeItemKind.性別コード, BarcodeItemKind.執行日ID,
                                             If(AppGlobal.System.AcceptExecuteDay = AcceptExecuteDayKind.GG, BarcodeItemKind.執行日西暦, BarcodeItemKind.執行日和暦)}
        ' Only Enabled is tested: Visible reads False for every control until the form is shown.
        For intI As Integer = 0 To txtBoxes.Length - 1
            ' Example: with only the book and line boxes enabled, aryText is {TxtBookNum,
            ' TxtLineNum} and aryItem is {簿冊番号, 行番号}.
            If txtBoxes(intI).Enabled Then
                aryText.Add(txtBoxes(intI))
                aryItem.Add(enmItems(intI))
            End If
        Next
    End Sub
#End Region

#Region "画面状態"
    ''' <summary>画面状態が変わった時の処理。選挙人表示中だけ受付欄を使えます。</summary>
    Protected Overridable Sub OnChangeState(ByVal intState As FormAcceptStateKind)
        ' The accept panel and the household button work only while a voter is shown; search stays
        ' usable in every state except an initialization error.
        Dim isData As Boolean = (intState = FormAcceptStateKind.DATA)
        PnlAccept.Enabled = isData
        BtnFamily.Enabled = isData
        BtnSearch.Enabled = (intState <> FormAcceptStateKind.INITIALIZE_ERROR)
        If Not isData Then
            ' Leaving the voter display drops the lock and the open-election flag, so the next
            ' voter starts unlocked.
            mLockAcceptButton = False
            IsHasEnabledElection = False
        End If
        ' isCanAcceptButtonClick reads the State property itself, not intState.
        ButtonAcceptEnabled = isCanAcceptButtonClick
    End Sub

    ''' <summary>表示中の選挙人と検索条件をすべて消去します(画面状態は変えない)。</summary>
    Protected Overridable Sub ClearControls()
        ' Tags are cleared as well as text, because OnKeyDown marks the barcode box's Tag when
        ' Enter arrives.
        For Each txt As TextBox In New TextBox() {TxtPersonNumber, TxtPollsCode, TxtBookNum, TxtPageNum, TxtLineNum, TxtSexCode,
                                                  TxtExeDayID, TxtExecuteDay, TxtNameKana, TxtNameKanji, TxtSexName, TxtBirthday,
                                                  TxtAddress1, TxtAddress2, TxtFamilyBarcode}
            txt.Text = String.Empty
            txt.Tag = Nothing
        Next
        For Each lbl As Control In New Control() {LblNameKanji, LblSex, LblAge, LblAddress1, LblAddress2, LblPollsName,
                                                  LblCountingName, LblTownName, LblAttribute, LblHomeDeputy}
            lbl.Text = String.Empty
            lbl.Tag = Nothing
        Next
        ' Unbinding the lists and emptying the grid leaves no rows, so ElectionState is reset
        ' below to match.
        LstTicketState.DataSource = Nothing
        LstChangeState.DataSource = Nothing
        ' Resetting the horizontal extent removes a scroll width left over from the previous
        ' voter's long lines.
        LstChangeState.HorizontalExtent = 0
        DgvElectionList.Rows.Clear()
        PnlHomeDeputy.Visible = False
        LblAttribute.Cursor = Cursors.Default
        chk公証住所.Checked = False
        chk公証住所.Enabled = False
        LblVoterEnabled.Enabled = False
        TipVoterEnabled.SetToolTip(LblVoterEnabled, String.Empty)

        ' Every piece of the shown voter's state is reset, including dialog results such as the
        ' deputy, witness and rejection codes, so nothing carries over to the next voter.
        DataVoter = Nothing
        DataChanges = Nothing
        DataTicket = Nothing
        DataVoteInfo = Nothing
        VoterState = Nothing
        ' An empty array rather than Nothing lets loops over ElectionState.Length run without a
        ' null check.
        ElectionState = New InfoElectionState() {}
        ' Long.MinValue is the "no household" value, in the same way that Long.MinValue in
        ' KeyPersonNumber means no voter key.
        VoterFamilyCode = Long.MinValue
        VoterFamilyBarCode = String.Empty
        DeputyCode = Nothing
        DeputyName(0) = Nothing : DeputyName(1) = Nothing
        DeputyList.Clear()
        WitnessName(0) = Nothing : WitnessName(1) = Nothing
        RejectCode = Nothing
        IsHasEnabledElection = False
        mLockAcceptButton = False
        ' With DataVoter now Nothing, this empties the memo labels.
        showMemoText()
        ClearConditionKanjisimeiSex()
    End Sub

    ''' <summary>
    ''' 漢字氏名・性別を検索条件に使わない設定では、その入力欄を空にして隠し、表示はラベルで行います。
    ''' </summary>
    Protected Sub ClearConditionKanjisimeiSex()
        ' When kanji name and sex are search conditions, their boxes stay as they are; otherwise
        ' the boxes are blanked and the labels take over.
        If AppGlobal.System.AcceptUseConditionKanjisimei Then Return
        TxtNameKanji.Text = String.Empty
        TxtSexName.Text = String.Empty
        TxtNameKanji.Visible = False
        TxtSexName.Visible = False
        LblNameKanji.Visible = True
        LblSex.Visible = True
    End Sub

    ''' <summary>F4: 表示中の選挙人を消去して、名簿番号の入力に戻ります。</summary>
    Private Sub clearControlNumber()
        ' The Ctrl flag is dropped so the captions return to normal before a message box can take
        ' focus.
        FunctionButtons.IsCtrlDown = False
        ' Confirmation is asked only when the setting asks for it, a voter is shown and no
        ' reception has been done for them yet.
        If AppGlobal.System.AcceptClearAttention AndAlso State = FormAcceptStateKind.DATA AndAlso Not IsAccept Then
            ' The message names the accept button and this key's caption with its "\n" pair
            ' removed, for example "番号クリア"; answering no leaves the voter shown.
            If Not AppGlobal.Msg.Show(Me, MessageID.OTHERQUS画面消去確認F4, BtnAccept.Text, TextF04.Replace("\n", String.Empty).Trim(), True) Then Exit Sub
        End If
        ' The reception flag and the accepted election IDs are reset along with the screen, so the
        ' next voter starts clean.
        AcceptElectionID.Clear()
        IsAccept = False
        ClearControls()
        State = FormAcceptStateKind.NODATA
        SetDefaultSearchFocus()
    End Sub

    ''' <summary>検索の初期フォーカス: バーコード読取の欄、なければカナ氏名。</summary>
    Protected Sub SetDefaultSearchFocus()
        ' The first barcode box is used only when the form prefers barcode focus and that box can
        ' take focus; otherwise the kana name box is used, and if neither can take focus, focus
        ' does not move.
        If FOCUS_DEFAULT_BARCODE AndAlso mTopTxtBarcode IsNot Nothing AndAlso mTopTxtBarcode.CanSelect Then
            mTopTxtBarcode.Select()
        ElseIf TxtNameKana.CanSelect Then
            TxtNameKana.Select()
        End If
    End Sub

    Private Sub setPollsNameText(ByVal strPollsCode As String)
        ' The same code shows either the polling-place name or the polling-district name,
        ' following the header choice made in InitializeCommon.
        If SHOW_POLLING_PLACE Then
            LblPollsName.Text = MstConstituency.GetPollsPlaceName(strPollsCode)
        Else
            LblPollsName.Text = MstConstituency.GetPollsName(strPollsCode)
        End If
    End Sub

    Private Sub showMemoText()
        Dim strLines() As String = New String() {}
        ' The memo is split at each "↓"; only the first two parts are shown, so "A↓B↓C" shows A
        ' and B and drops C.
        If DataVoter IsNot Nothing Then strLines = GetString(DataVoter("メモ")).Split("↓"c)
        If mLblMemo1 IsNot Nothing Then mLblMemo1.Text = If(strLines.Length > 0, strLines(0), String.Empty)
        If mLblMemo2 IsNot Nothing Then mLblMemo2.Text = If(strLines.Length > 1, strLines(1), String.Empty)
    End Sub

    ''' <summary>表示中の選挙人のメモを表示(編集)します。</summary>
    Public Sub ShowMemo()
        If DataVoter Is Nothing Then Return
        Dim frmMemo As New AcceptMemo(DataVoter, Me)
        ' AcceptMemo writes the saved memo back into DataVoter.
        If frmMemo.ShowDialog(Me) = DialogResult.Yes Then showMemoText()
        ' The dialog is disposed after ShowDialog, unless it has already been disposed.
        If Not frmMemo.IsDisposed Then frmMemo.Dispose()
    End Sub
#End Region

#Region "キー操作・終了"
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' While Ctrl is held the function buttons show their Ctrl captions; OnKeyUp and
        ' OnDeactivate clear the flag.
        If e.KeyCode = Keys.ControlKey Then FunctionButtons.IsCtrlDown = True
        ' Marks an Enter typed into the barcode box; onKeyUpAction takes it as a reader's end of data.
        If mTxtBarcode IsNot Nothing AndAlso ActiveControl Is mTxtBarcode AndAlso
           (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.ProcessKey) Then
            ' ProcessKey is matched as well as Enter because an Enter typed while an input method
            ' is active can arrive as ProcessKey; the Tag holds the decimal string of
            ' Keys.ProcessKey.
            mTxtBarcode.Tag = CType(Keys.ProcessKey, [Enum]).ToString("d")
        End If
        ' F1 to F12 press their function button, which also covers F12 (close) when it has a caption.
        If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 AndAlso Not e.Alt Then
            ' Key offsets map to button indexes, so F4 gives F(3).
            Dim btn As FunctionButtonSet.FunctionButton = FunctionButtons.F(e.KeyCode - Keys.F1)
            If btn.Visible AndAlso btn.Enabled Then
                e.Handled = True
                ' The key event is handed to the button only for the length of its click and is
                ' cleared afterwards, so a later mouse click does not see a stale key.
                btn.SetFormKeyEvent(e)
                btn.PerformClick()
                btn.SetFormKeyEvent(Nothing)
                ' Returning skips the base handler, so the key is not processed twice; a hidden or
                ' disabled button lets the key fall through to the base form.
                Return
            End If
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        If e.KeyCode = Keys.ControlKey Then FunctionButtons.IsCtrlDown = False
        ' The base handler runs first; onKeyUpAction then sees the Ctrl flag already updated.
        onKeyUpAction(e)
    End Sub

    Protected Overrides Sub OnDeactivate(ByVal e As EventArgs)
        ' A Ctrl released in another window would otherwise leave the Ctrl captions showing.
        FunctionButtons.IsCtrlDown = False
        MyBase.OnDeactivate(e)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' Timers, the blinking and the journal window are stopped before the handlers added in
        ' defaultFunction and InitializeCommon are removed and the master data is released.
        TimNow.Enabled = False
        Timer1.Stop()
        stopAcceptButtonBlink()
        If m_WiatBusyTimer IsNot Nothing Then m_WiatBusyTimer.Stop()
        If mFormJournal IsNot Nothing AndAlso Not mFormJournal.IsDisposed Then mFormJournal.Close()
        addCommonButtonEvent(False)
        addAcceptInputControlEvent(False)
        DisposeMasterData()
        MyBase.OnFormClosed(e)
    End Sub
#End Region

#Region "検索"
    ''' <summary>
    ''' 再検索: isCurrentCondition なら直前の検索条件で、そうでなければ表示中のキー
    ''' (KeyPersonNumber・KeyListKindCode・KeyExecuteDay)で検索し直します。
    ''' </summary>
    ''' <param name="isShowMessage">検索結果のメッセージを表示するか</param>
    ''' <param name="isShowVoterMessage">選挙人の状況メッセージを表示するか</param>
    ''' <param name="isCurrentCondition">直前の検索条件を使うか</param>
    Protected Function SearchAgain(ByVal isShowMessage As Boolean, ByVal isShowVoterMessage As Boolean, ByVal isCurrentCondition As Boolean) As Boolean
        ' Replaying the last condition saves it again through searchVoter's default, so it stays
        ' available for the next replay.
        If isCurrentCondition Then
            If String.IsNullOrEmpty(mCurrentSearchCondSqlWhere) Then
                If isShowMessage Then AppGlobal.Msg.Show(Me, MessageID.SEARCHINF再検索未設定)
                Return False
            End If
            Return searchVoter(mCurrentSearchCondSqlWhere, mCurrentSearchCondSqlOrder, isShowMessage, isShowVoterMessage, True,
                               Integer.MinValue, False, False, False)
        End If
        ' Long.MinValue in KeyPersonNumber, or an empty list kind, means no voter has been shown
        ' yet, so there is no key to search again with.
        If KeyPersonNumber = Long.MinValue OrElse String.IsNullOrEmpty(KeyListKindCode) Then
            If isShowMessage Then AppGlobal.Msg.Show(Me, MessageID.SEARCHINF再検索未設定)
            Return False
        End If
        Dim strWhere As String = "d.[個人番号]=" & KeyPersonNumber.ToString &
                                 " AND d.[名簿区分]=" & GetSqlStringValue(KeyListKindCode) &
                                 " AND d.[執行日]=" & GetSqlDayValue(KeyExecuteDay)
        ' Passing isSaveCondition False keeps the user's last search condition unchanged when the
        ' shown voter is only reread.
        Return searchVoter(strWhere, String.Empty, isShowMessage, isShowVoterMessage, True, Integer.MinValue, False, False, False, False)
    End Function

    ''' <summary>表示中の選挙人を読み直します(メッセージなし)。</summary>
    Protected Sub refreshShow()
        SearchAgain(False, False, False)
    End Sub

    ''' <summary>
    ''' 選挙人を検索して表示します。複数見つかれば選択一覧を出します。
    ''' </summary>
    ''' <param name="isShowMessage">検索結果のメッセージを表示し、表示後に受付欄へフォーカスするか</param>
    ''' <param name="isShowVoterMessage">選挙人の状況メッセージを表示するか</param>
    ''' <param name="isUseLimit">検索人数の上限を使うか(属性だけの検索では使わない)</param>
    ''' <param name="intElectionID">既定で選択する選挙ID(バーコード)</param>
    ''' <param name="isFamily">世帯検索か</param>
    ''' <param name="isBarcode">バーコード検索か</param>
    ''' <param name="isFamilyBarcode">世帯バーコード検索か</param>
    ''' <param name="isSaveCondition">成功時に条件を再検索用に保存するか</param>
    Protected Function searchVoter(ByVal strSqlWhere As String, ByVal strSqlOrder As String,
                                   ByVal isShowMessage As Boolean, ByVal isShowVoterMessage As Boolean, ByVal isUseLimit As Boolean,
                                   ByVal intElectionID As Integer, ByVal isFamily As Boolean, ByVal isBarcode As Boolean,
                                   ByVal isFamilyBarcode As Boolean, Optional ByVal isSaveCondition As Boolean = True) As Boolean
        ' The SQL asks for one row more than the limit, which makes an overflow visible below.
        Dim intMax As Integer = GetSearchPersonMax(isUseLimit)
        Dim strSql As String = GetSearchPersonSql(intMax, SearchVoterRefineWardSql(strSqlWhere, MstConstituency, "d"), strSqlOrder, MstConstituency)
        Dim datVoters As DataTable = Nothing
        Dim intDBIndex As Integer
        Me.Cursor = Cursors.WaitCursor
        Do
            ' Only a MessageDialogErrorException sets a database index. The loop retries only when
            ' the read failed, an index is known and the user answers Yes to switching databases;
            ' any other exception ends the loop.
            intDBIndex = Integer.MinValue
            Try
                datVoters = AppGlobal.DB.GetDataTable(strSql)
            Catch ex As MessageDialogErrorException
                ShowErrorBox(AppGlobal.User, "情報の検索中にエラーが発生しました。", ex, strSql)
                intDBIndex = ex.DatabaseIndex
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "検索中にエラーが発生しました。", ex, strSql)
            End Try
        Loop While datVoters Is Nothing AndAlso intDBIndex <> Integer.MinValue AndAlso SwitchAliveDatabase(intDBIndex) = DialogResult.Yes
        Me.Cursor = Cursors.Default
        ' A failed read has already shown its error box, so the search just reports failure.
        If datVoters Is Nothing Then Return False

        Dim datVoter As DataRow
        ' Example: with a limit of 100, a result of 101 rows means too many matches, and nothing
        ' is shown.
        If datVoters.Rows.Count > intMax Then
            ' One row more than the limit is fetched to detect an overflow.
            If isShowMessage Then AppGlobal.Msg.Show(Me, MessageID.SEARCHINF抽出件数過多, intMax.ToString)
            Return False
        ElseIf datVoters.Rows.Count < 1 Then
            If isShowMessage Then AppGlobal.Msg.Show(Me, If(isBarcode, MessageID.SEARCHINF抽出なしバーコード, MessageID.SEARCHINF抽出なし))
            Return False
        ElseIf isFamily AndAlso datVoters.Rows.Count = 1 Then
            ' The household holds only the voter already shown.
            If isShowMessage Then AppGlobal.Msg.Show(Me, MessageID.SEARCHINF抽出なし単身世帯)
            Return False
        ElseIf datVoters.Rows.Count > 1 Then
            Dim frmList As New AcceptSelectList(datVoters.Rows, MstConstituency, Mst性別, Me, isFamily, isFamilyBarcode)
            frmList.ShowDialog(Me)
            If Not frmList.IsDisposed Then frmList.Dispose()
            ' The selection dialog leaves its choice in VoterDataRow; Nothing there means the user
            ' cancelled.
            datVoter = VoterDataRow
            If datVoter Is Nothing Then Return False
        Else
            datVoter = datVoters.Rows(0)
        End If

        ' The condition is saved once a voter has been chosen, before showData, so it is kept even
        ' if displaying that voter then fails.
        If isSaveCondition Then
            mCurrentSearchCondSqlWhere = strSqlWhere
            mCurrentSearchCondSqlOrder = strSqlOrder
        End If
        If Not showData(datVoter, isShowVoterMessage, intElectionID) Then Return False

        If isShowMessage Then
            ' Focus moves only when messages are wanted: first to the control noted in
            ' CtlPreAcceptFocus, otherwise to the accept button.
            If CtlPreAcceptFocus IsNot Nothing AndAlso CtlPreAcceptFocus.CanSelect Then
                CtlPreAcceptFocus.Select()
            ElseIf BtnAccept.CanSelect Then
                BtnAccept.Select()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' 選挙人の状況を読み、画面に表示してから受付可否のメッセージを出します。
    ''' </summary>
    Private Function showData(ByRef datVoter As DataRow, ByVal isShowMessage As Boolean, ByVal intDefaultID As Integer) As Boolean
        Dim datChanges As DataTable = Nothing
        Dim datTicket As DataTable = Nothing
        Dim datVoteInfo As DataTable = Nothing
        Dim staVoter As InfoVoterState = Nothing
        Dim staElections() As InfoElectionState = Nothing
        Me.Cursor = Cursors.WaitCursor
        ' GetVoterInfo fills every ByRef table and state; when it fails, the screen is left
        ' exactly as it was.
        Dim bolResult As Boolean = GetVoterInfo(datVoter, datChanges, datTicket, datVoteInfo, staVoter, staElections)
        Me.Cursor = Cursors.Default
        If Not bolResult Then Return False

        ' The old voter is cleared only after the new one has loaded, and before the new state is
        ' stored.
        ClearControls()
        DataVoter = datVoter
        DataChanges = datChanges
        DataTicket = datTicket
        DataVoteInfo = datVoteInfo
        VoterState = staVoter
        ElectionState = staElections
        ' These keys let SearchAgain reread the same voter later.
        KeyPersonNumber = GetLong(datVoter("個人番号"))
        KeyListKindCode = GetString(datVoter("名簿区分"))
        KeyExecuteDay = GetDate(datVoter("執行日"))
        VoterFamilyCode = GetLong(datVoter("世帯コード"))
        VoterFamilyBarCode = GetString(datVoter("予備４"))
        ' The state becomes DATA before the display steps run, so the accept panel is already
        ' enabled while they fill it.
        State = FormAcceptStateKind.DATA

        ' Each step runs only when every earlier step succeeded, so the first failure skips the
        ' rest.
        bolResult = showDataPerson(datVoter)
        If bolResult Then bolResult = showDataNumbers(datVoter)
        If bolResult Then bolResult = showDataDetails(datVoter, datChanges, datTicket)
        ' The grid must hold the elections, and their ShowEnabledState be set, before the checks below.
        If bolResult Then bolResult = showDataElection(staVoter, staElections, datVoteInfo, intDefaultID)
        If bolResult Then bolResult = showDataBackColor(staVoter, staElections)
        If bolResult Then bolResult = ShowDataAccept(datVoter, datChanges, datVoteInfo, datTicket, staVoter, staElections, intDefaultID)
        ' Any failed step clears the half-filled screen and returns to the no-data state.
        If Not bolResult Then
            ClearControls()
            State = FormAcceptStateKind.NODATA
            Return False
        End If
        ' The mark is enabled when the voter is not eligible, so it acts as a warning, and its
        ' tooltip names the voter's kind.
        LblVoterEnabled.Enabled = Not staVoter.IsVoterEnabled
        TipVoterEnabled.SetToolTip(LblVoterEnabled, staVoter.KindName)
        showMemoText()

        ' The voter stays shown when reception is refused; the accept button then stays off.
        Dim isLockAcceptButton As Boolean = False
        Dim isCanAccept As Boolean = SearchVoterShowMessage(staVoter, staElections, KeyPersonNumber, KeyListKindCode, KeyExecuteDay,
                                                            datVoteInfo, TxtAcceptCheckDay, isShowMessage, isLockAcceptButton)
        ' The voter stays shown even when the message check refuses reception; the lock then keeps
        ' the accept button off.
        mLockAcceptButton = isLockAcceptButton
        ' Reception needs both the message check to pass and at least one election whose
        ' ShowEnabledState is set.
        IsHasEnabledElection = isCanAccept AndAlso staElections.Any(Function(s) s.ShowEnabledState)
        ButtonAcceptEnabled = isCanAcceptButtonClick
        ' The memo message opens ShowMemo (MessageSetting).
        If isShowMessage AndAlso GetString(datVoter("メモ")).Length > 0 Then AppGlobal.Msg.Show(Me, MessageID.PERSONINFメモ)
        ' When the journal window is open, each voter shown is added to it.
        If mFormJournal IsNot Nothing Then mFormJournal.AddItem(KeyPersonNumber, KeyListKindCode, KeyExecuteDay, NowDateTime, LblNameKanji.Text)
        Return True
    End Function

    ''' <summary>確認日付の欄から選挙一覧の受付可否を設定します。空欄なら既定の受付日。</summary>
    Protected Function SetElectionEnabled(ByRef txtDate As ControlBasisTextboxDate, ByRef isUseDate As Boolean,
                                          ByRef staVoter As InfoVoterState, ByRef staElections As InfoElectionState()) As Boolean
        Dim datDate As Date = GetInputDate(txtDate)
        ' A Date.MinValue result from the box falls back to the default reception day.
        If datDate = Date.MinValue Then datDate = GetDefaultAcceptDay()
        Return SetElectionEnabled(datDate, isUseDate, staVoter, staElections)
    End Function

    ''' <summary>確認日付が変わった時に、表示中の選挙人の選挙一覧を設定し直します。</summary>
    Protected Sub SetElectionEnabled(ByRef txtDate As ControlBasisTextboxDate)
        ' When no voter is shown there is nothing to recompute, so a date change is ignored.
        If VoterState Is Nothing OrElse ElectionState Is Nothing Then Return
        SetElectionEnabled(txtDate, True, VoterState, ElectionState)
        ' The accept button is updated because the change can open or close elections.
        ButtonAcceptEnabled = isCanAcceptButtonClick
    End Sub

    Private Sub changeElectionListSelect(ByRef bolChecked As Boolean)
        ' The overload works on the shown voter's ElectionState.
        changeElectionListSelect(bolChecked, ElectionState)
    End Sub

    ''' <summary>
    ''' 選択された選挙のうち、投票情報(取消されていないもの)が投票状態・受付区分に合う選挙のID。
    ''' isSelectedOnly なら選挙一覧で選択された行だけを見ます。該当なしは Nothing。
    ''' </summary>
    Protected Function getSelectElectionID(ByRef datVoteInfo As DataTable, ByRef strCodeVote As String, ByRef strKindVote As String,
                                           ByRef strAction As String, ByRef isSelectedOnly As Boolean) As ArrayList
        Dim intIDList As New ArrayList
        ' Committing the edit makes a check box that is still being edited count as its new value.
        DgvElectionList.CommitEdit(Nothing)
        For intRow As Integer = 0 To ElectionState.Length - 1
            ' Rows are filtered by their check box only when filtering is asked for and the select
            ' column is in use; otherwise every election is examined. Grid row N must match
            ' ElectionState(N).
            If isSelectedOnly AndAlso isNeedElectionSelect AndAlso Not CBool(DgvElectionList(0, intRow).Value) Then Continue For
            Dim intID As Integer = ElectionState(intRow).Election.ID
            ' Example: for election 3, with vote status "1" and no reception kind, the filter
            ' reads "[選挙ID]=3 AND [取消日時] IS NULL AND [投票状態]='1'", assuming GetSqlStringValue
            ' quotes the code.
            Dim strSelect As String = "[選挙ID]=" & intID.ToString & " AND [取消日時] IS NULL"
            If Not String.IsNullOrEmpty(strCodeVote) Then strSelect &= " AND [投票状態]=" & GetSqlStringValue(strCodeVote)
            If Not String.IsNullOrEmpty(strKindVote) Then strSelect &= " AND [受付区分]=" & GetSqlStringValue(strKindVote)
            If datVoteInfo.Select(strSelect).Length > 0 Then intIDList.Add(intID)
        Next
        ' An empty result returns Nothing, not an empty list, and a message is shown only when a
        ' calling action was named.
        If intIDList.Count < 1 Then
            If Not String.IsNullOrEmpty(strAction) Then AppGlobal.Msg.Show(Me, MessageID.PRINTINFバーコード対象未指定)
            Return Nothing
        End If
        Return intIDList
    End Function
#End Region

#Region "受付・取消"
    ''' <summary>
    ''' 受付(bolAccept が False なら拒否)を行います: 確認、交付機の確認、排他、Accept、再表示、
    ''' 用紙交付、ラベル発行の順。
    ''' </summary>
    Protected Overridable Function DoAccept(ByRef bolAccept As Boolean) As Boolean
        ' Reception and rejection both act only on a shown voter.
        If State <> FormAcceptStateKind.DATA Then Return False
        If bolAccept Then
            ' The selection itself is checked, with its messages, by confirmAccept and Accept.
            If mLockAcceptButton OrElse Not IsHasEnabledElection Then Return False
            If Not confirmAccept() Then Return False
            If AppGlobal.Terminal.BA7NCooperation Then
                ' The ballot dispenser must answer and be idle before a vote is taken.
                If GetStatus() <> clsBa7nIf.RESULT_OK Then
                    ErrGuidance(m_ErrGuide1)
                    Return False
                End If
                If IsBusy() Then Return False
            End If
        Else
            ' Rejection needs a user level of at least AcceptLevelDoReject, and the user must
            ' confirm it.
            If AppGlobal.User.Level < AppGlobal.System.AcceptLevelDoReject Then
                AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF拒否不可画面)
                Return False
            End If
            If Not AppGlobal.Msg.Show(Me, MessageID.ACCEPTQUS拒否実施) Then Return False
        End If

        ' Jet files are shared by the terminals through a lock file beside the database.
        Dim isExclusion As Boolean = Not AppGlobal.System.SystemBefore AndAlso AppGlobal.DB.GetSettingDatabaseKind(False) <> DatabaseKind.SqlServer
        ' A failed lock stops the reception before anything is written.
        If isExclusion AndAlso Not ExclusionCheckStart() Then Return False
        ' PrintLabel is read into a local and passed to Accept; the label print below follows that
        ' local, not PrintLabel.
        Dim bolPrintLabel As Boolean = PrintLabel
        Dim bolResult As Boolean
        Try
            ' Finally releases the lock even when Accept throws.
            bolResult = Accept(bolAccept, bolPrintLabel)
        Finally
            If isExclusion Then ExclusionCheckEnd()
        End Try
        If Not bolResult Then Return False

        ' The sex is read before refreshShow, because the reread replaces DataVoter and may leave
        ' it Nothing.
        Dim intSex As Integer = GetInteger(DataVoter("性別"))
        refreshShow()
        If bolAccept Then
            ' The dispenser receives 0 for a male voter and 1 for anyone else.
            If AppGlobal.Terminal.BA7NCooperation Then DeliverProc(If(intSex = SexKind.男, 0, 1))
            ' The prints use the voter as reread, and are skipped if the reread left no voter.
            If bolPrintLabel AndAlso DataVoter IsNot Nothing Then ActionPrintLabel(DataVoter, DataVoteInfo, AcceptElectionID, False, False)
            If PrintDeliveryLabel AndAlso DataVoter IsNot Nothing AndAlso FormIndexOperate.Is不在交付(Index) Then
                ActionPrintSendAddressLabel(DataVoter, DataVoteInfo, AcceptElectionID, String.Empty, String.Empty, String.Empty, False, True)
            End If
        End If
        ' Focus returns to the search fields, ready for the next voter.
        SetDefaultSearchFocus()
        Return True
    End Function

    ''' <summary>F10: 選択された選挙の投票情報を取り消します(取消日時を記録)。</summary>
    Protected Overridable Sub DoCanecl(ByVal sender As Object, ByVal e As EventArgs)
        FunctionButtons.IsCtrlDown = False
        ' Outside the voter display, F10 only returns focus to the search fields.
        If State <> FormAcceptStateKind.DATA Then
            SetDefaultSearchFocus()
            Return
        End If
        ' Cancelling needs the select column, since it acts only on checked elections.
        If Not AcceptNeedSelectElection Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF取消不可画面)
            Return
        End If
        DgvElectionList.CommitEdit(Nothing)
        Dim intRows As New ArrayList
        For intRow As Integer = 0 To DgvElectionList.Rows.Count - 1
            ' A row counts only when it is checked and still has a vote record without a cancel
            ' time; already cancelled records are skipped.
            If CBool(DgvElectionList(0, intRow).Value) AndAlso
               DataVoteInfo.Select("[選挙ID]=" & ElectionState(intRow).Election.ID.ToString & " AND [取消日時] IS NULL").Length > 0 Then
                intRows.Add(intRow)
            End If
        Next
        If intRows.Count < 1 Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF取消投票未実行)
            Return
        End If
        If Not AppGlobal.Msg.Show(Me, MessageID.ACCEPTQUS取消実施) Then Return
        Dim aryEdit As New ArrayList
        ' Records are not deleted: the cancel time is set to the current time, and later filters
        ' exclude rows with a cancel time.
        aryEdit.Add(New String() {"取消日時", GetSqlDateTimeValue(NowDateTime)})
        If AcceptUpdateData(intRows, aryEdit, New ArrayList) Then
            AppGlobal.Msg.Show(Me, MessageID.ACCEPTINF取消完了)
            ' IsAccept is set so that F4 after a cancellation clears the screen without asking for
            ' confirmation.
            IsAccept = True
            refreshShow()
        End If
        SetDefaultSearchFocus()
    End Sub

    ''' <summary>Ctrl+F8: 代理投票事務処理簿</summary>
    Protected Sub PrintDeputyWorkList()
        Dim frmList As New _35_代理投票事務処理簿
        frmList.ShowDialog(Me)
        ' The dialog is disposed after ShowDialog, unless it has already been disposed.
        If Not frmList.IsDisposed Then frmList.Dispose()
    End Sub
#End Region

#Region "投票情報SQL"
    ''' <summary>
    ''' 投票情報の追加SQL。項目は表示中の選挙人のキー、選挙ID、処理ID、編集項目({列名, SQL値})、更新情報。
    ''' strFields/objValues には画面の投票情報へ写す列名と値を返します。
    ''' </summary>
    Protected Overridable Function getSqlInsertVoteInfoText(ByRef strEditList As ArrayList, ByRef intElectionID As Integer, ByRef intProcessID As Integer,
                                                            ByRef strFields As ArrayList, ByRef objValues As ArrayList) As String
        Dim lstItems As New List(Of String())
        ' Each item is {column, SQL literal}; values must already be SQL text, for example the
        ' list kind quoted by GetSqlStringValue.
        lstItems.Add(New String() {"個人番号", KeyPersonNumber.ToString})
        lstItems.Add(New String() {"名簿区分", GetSqlStringValue(KeyListKindCode)})
        lstItems.Add(New String() {"執行日", GetSqlDayValue(KeyExecuteDay)})
        lstItems.Add(New String() {"選挙ID", intElectionID.ToString})
        lstItems.Add(New String() {"処理ID", intProcessID.ToString})
        addVoteInfoItems(lstItems, strEditList, strFields, objValues)
        ' Example: person 123 and election 5 give "INSERT INTO
        ' [投票情報]([個人番号],[名簿区分],[執行日],[選挙ID],[処理ID],...)VALUES(123,...,5,...);", with the edit
        ' items and the update stamp appended in order.
        Return "INSERT INTO [投票情報](" & String.Join(",", lstItems.Select(Function(p) getVoteInfoColumn(p(0)))) &
               ")VALUES(" & String.Join(",", lstItems.Select(Function(p) p(1))) & ");"
    End Function

    ''' <summary>
    ''' 投票情報の更新SQL。取消されていない、表示中の選挙人・選挙の行を strWhereList({列名, SQL値})の条件で更新します。
    ''' </summary>
    Protected Overridable Function getSqlUpdateVoteInfoText(ByRef strEditList As ArrayList, ByRef strWhereList As ArrayList, ByRef intElectionID As Integer,
                                                            ByRef objOldUpdateTime As Object, ByRef objOldUpdateUser As Object,
                                                            ByRef strFields As ArrayList, ByRef objValues As ArrayList) As String
        Dim lstItems As New List(Of String())
        addVoteInfoItems(lstItems, strEditList, strFields, objValues)
        ' Only rows of the shown voter and election that have not been cancelled are updated.
        Dim strSql As String = "UPDATE [投票情報] SET " & String.Join(",", lstItems.Select(Function(p) getVoteInfoColumn(p(0)) & "=" & p(1))) &
                               " WHERE [個人番号]=" & KeyPersonNumber.ToString &
                               " AND [名簿区分]=" & GetSqlStringValue(KeyListKindCode) &
                               " AND [執行日]=" & GetSqlDayValue(KeyExecuteDay) &
                               " AND [選挙ID]=" & intElectionID.ToString & " AND [取消日時] IS NULL"
        If strWhereList IsNot Nothing Then
            For Each strItem As String() In strWhereList
                ' Extra conditions are joined with AND, in list order.
                strSql &= " AND " & getVoteInfoColumn(strItem(0)) & "=" & strItem(1)
            Next
        End If
        ' As in GetSqlDeleteTicket, only the user of the last read is compared (the stored time may
        ' not round-trip through a literal).
        If objOldUpdateUser Is Nothing OrElse IsDBNull(objOldUpdateUser) Then
            strSql &= " AND [UpdateUser] IS NULL"
        Else
            strSql &= " AND [UpdateUser]=" & GetSqlStringValue(objOldUpdateUser.ToString)
        End If
        Return strSql & ";"
    End Function

    ''' <summary>編集項目と更新情報を加え、画面の投票情報へ写す列名と値を作ります。</summary>
    Private Sub addVoteInfoItems(ByRef lstItems As List(Of String()), ByRef strEditList As ArrayList, ByRef strFields As ArrayList, ByRef objValues As ArrayList)
        ' The edit items come first, and the update time and user are always appended after them,
        ' so every insert and update stamps the row.
        If strEditList IsNot Nothing Then
            For Each strItem As String() In strEditList
                lstItems.Add(strItem)
            Next
        End If
        lstItems.Add(New String() {"UpdateTime", AppGlobal.DB.GetServerNowSql()})
        lstItems.Add(New String() {"UpdateUser", GetSqlStringValue(AppGlobal.User.UserID)})
        strFields = New ArrayList
        objValues = New ArrayList
        For Each strItem As String() In lstItems
            ' The column names lose their brackets so they match the DataTable column names.
            strFields.Add(strItem(0).Replace("[", String.Empty).Replace("]", String.Empty))
            ' Each SQL literal is turned back into a value, so the screen's vote table can be
            ' updated without reading the database again.
            objValues.Add(getVoteInfoLocalValue(strItem(1)))
        Next
    End Sub

    Private Function getVoteInfoColumn(ByVal strColumn As String) As String
        ' A name that already contains a bracket is used as it stands; any other name is wrapped,
        ' so "選挙ID" becomes "[選挙ID]".
        If strColumn.Contains("[") Then Return strColumn
        Return "[" & strColumn & "]"
    End Function

    ''' <summary>SQL値の表記から、画面の投票情報に入れる値を作ります。</summary>
    Private Function getVoteInfoLocalValue(ByVal strSqlValue As String) As Object
        If strSqlValue Is Nothing Then Return DBNull.Value
        Dim strValue As String = strSqlValue.Trim
        ' SQL NULL and a Nothing value both become DBNull.
        If strValue.Equals("NULL", StringComparison.OrdinalIgnoreCase) Then Return DBNull.Value
        ' The server's current-time expression maps to the local NowDateTime, so the local value
        ' may differ slightly from the stored one.
        If strValue.Equals(AppGlobal.DB.GetServerNowSql(), StringComparison.OrdinalIgnoreCase) Then Return NowDateTime
        ' The N prefix of a Unicode literal is dropped first, so N'..' is handled like '..'.
        If strValue.StartsWith("N'", StringComparison.Ordinal) Then strValue = strValue.Substring(1)
        If strValue.Length >= 2 AndAlso strValue.StartsWith("'", StringComparison.Ordinal) AndAlso strValue.EndsWith("'", StringComparison.Ordinal) Then
            ' Quotes are removed and doubled quotes are undone, so 'A''B' becomes A'B.
            Return strValue.Substring(1, strValue.Length - 2).Replace("''", "'")
        End If
        If strValue.Length >= 2 AndAlso strValue.StartsWith("#", StringComparison.Ordinal) AndAlso strValue.EndsWith("#", StringComparison.Ordinal) Then
            Dim datValue As Date
            ' A #..# literal is parsed with the invariant culture; if parsing fails, the text
            ' falls through and is returned as it is.
            If Date.TryParse(strValue.Trim("#"c), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, datValue) Then Return datValue
        End If
        ' Anything else, such as a number, is kept as a string, so "5" is stored as "5".
        Return strValue
    End Function
#End Region

End Class
