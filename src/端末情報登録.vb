' Shows and edits per-terminal settings, keeping in mSettings one cached TerminalSetting for each
' entry of the terminal combo, at the same index. Form_Load arranges and hides the edit panels for
' the current system mode and leaves the form disabled. Form_Shown then fills every list through
' setMastorDataCombobox, selects the running computer and displays its setting through
' showSetting. BtnEdit unlocks the edit panels, and BtnUpdate copies and checks the inputs with
' getInputValues, saves them, then closes this form and the login form. BtnCancel redisplays the
' cached values, and a button shown only while Ctrl+Shift is held loads another terminal's setting
' into AppGlobal.Terminal.
Option Compare Text


Public Class 端末情報登録

    ''' <summary>
    ''' Text put into an empty representative-name box when its oath-label radio button with Tag 2
    ''' is checked.
    ''' </summary>
    Private Const DEFAULT_OATH_LABEL_REPRESENT As String = "宣誓書等"

    ''' <summary>
    ''' Becomes False when the master lists or a terminal setting fail to load. After that, the
    ''' edit, save, cancel, switch and ward buttons and the terminal combo handler all return at
    ''' once.
    ''' </summary>
    Private mEnabled As Boolean

    ''' <summary>
    ''' Holds one TerminalSetting per CmbTerminal item, in the same order, so
    ''' mSettings(CmbTerminal.SelectedIndex) is the cached setting of the selected terminal. Any
    ''' code that adds or removes terminal items must change this list in step.
    ''' </summary>
    Private mSettings As ArrayList

    ''' <summary>
    ''' True only when the system is in plural-ward mode with terminal restriction on; it decides
    ''' whether the ward panel and its button are shown.
    ''' </summary>
    Private mUseSetTerminal As Boolean


    ''' <summary>
    ''' Releases the list contents and the settings cache when the form closes; mSettings is set to
    ''' Nothing, so nothing may index it afterwards.
    ''' </summary>
    Private Sub Form_FormClosed(sender As Object,
                                e As FormClosedEventArgs) _
                                Handles Me.FormClosed

        CmbTerminal.Items.Clear()
        CmbPollCode.Items.Clear()
        CmbAcceptPlaceCode.Items.Clear()
        CmbLabelLayoutAbsent.Items.Clear()
        CmbLabelLayoutBefore.Items.Clear()
        CmbAcceptRestrictBefore.Items.Clear()
        CmbPrinterName.Items.Clear()
        CmbmLabelPrinterName.Items.Clear()

        mSettings.Clear()
        mSettings = Nothing


    End Sub

    Private Sub Form_Load(sender As Object,
                          e As EventArgs) _
                          Handles Me.Load

        Dim intIxc As Integer,
            intIxd As Integer,
            intIp As Integer,
            intIpl As Integer

        Dim bolBefore As Boolean

        Dim ptlPanels() As Panel

        Call InitializeErrorBox(Me, AppGlobal.System)

        mEnabled = True

        mSettings = New ArrayList
        mUseSetTerminal = False

        If (AppGlobal.System IsNot Nothing) Then
            mUseSetTerminal = (AppGlobal.System.PluralWard AndAlso AppGlobal.System.UseTerminalRestriction)
        End If

        LblComputer.Text = AppGlobal.Terminal.SystemName
        LblUseTerminal.Text = AppGlobal.Terminal.ComputerName

        CmbTerminal.SelectedIndex = -1
        CmbTerminal.Items.Clear()

        mSettings.Clear()

        ' Passing True also empties each combo's item list, so the lists stay empty until
        ' setMastorDataCombobox refills them in Form_Shown.
        clearControl(PnlEditExecute, True)
        clearControl(PnlEditAcceptPlace, True)
        clearControl(PnlUseTerminal, True)
        clearControl(PnlEditAbsent, True)
        clearControl(PnlEditBefore, True)
        clearControl(PnlEditPrinter, True)

        ' Without a system object the form falls back to the same-day layout, with bolBefore
        ' False.
        bolBefore = False
        If (AppGlobal.System IsNot Nothing) Then
            bolBefore = AppGlobal.System.SystemBefore
        End If

        ' BtnSet starts hidden and is shown only while Ctrl and Shift are held, as handled in
        ' Form_KeyDown and Form_KeyUp.
        BtnSet.Visible = False

        ' The panels are listed top to bottom, and the loop below depends on that order because it
        ' moves every later panel up by the space that a hidden or shortened panel frees.
        ReDim ptlPanels(5)
        ptlPanels(0) = PnlEditExecute
        ptlPanels(1) = PnlEditAcceptPlace
        ptlPanels(2) = PnlEditAbsent
        ptlPanels(3) = PnlEditBefore
        ptlPanels(4) = PnlEditPrinter
        ptlPanels(5) = PnlButton

        PnlEditExecute.Visible = (bolBefore = False)
        PnlEditAbsent.Visible = (bolBefore = True)
        PnlEditBefore.Visible = (bolBefore = True)

        LblHLabelPrinterName.Visible = bolBefore
        CmbmLabelPrinterName.Visible = LblHLabelPrinterName.Visible

        ' intIxd is the height freed by the current panel and intIpl is the running total.
        ' Example: if PnlEditExecute is hidden at Top 8 and the next panel is at Top 96, intIxd is
        ' 88, every later panel moves up 88 and the form later shrinks by 88. Because all later
        ' panels move by the same amount, the gaps between them stay intact, so Top differences
        ' measured later in the loop are still correct.
        intIpl = 0
        For intIp = 0 To ptlPanels.Length - 1

            intIxd = 0

            ' Without the label printer row, the printer panel is cut off at that combo's Top and
            ' the cut height moves the later panels up. If the panel itself were hidden, the next
            ' check replaces this amount.
            If (ptlPanels(intIp).Equals(PnlEditPrinter) = True AndAlso
                CmbmLabelPrinterName.Visible = False) Then
                intIxd = (PnlEditPrinter.Height - CmbmLabelPrinterName.Top)
                PnlEditPrinter.Height = CmbmLabelPrinterName.Top

            End If

            ' A hidden panel frees its whole slot, measured to the next panel's Top so that the
            ' spacing below it goes too. The last panel has no successor, so it frees only its own
            ' height.
            If (ptlPanels(intIp).Visible = False) Then
                If (intIp = (ptlPanels.Length - 1)) Then
                    intIxd = ptlPanels(intIp).Height
                Else
                    intIxd = (ptlPanels(intIp + 1).Top - ptlPanels(intIp).Top)

                End If

            End If

            If (intIxd > 0) Then
                For intIxc = (intIp + 1) To (ptlPanels.Length - 1)
                    ptlPanels(intIxc).Top = (ptlPanels(intIxc).Top - intIxd)

                Next

            End If

            intIpl += intIxd

        Next

        If (intIpl > 0) Then
            Me.Height -= intIpl

        End If

        ptlPanels = Nothing

        BtnSetTerminal.Visible = mUseSetTerminal
        PnlUseTerminal.Visible = mUseSetTerminal

        ' Without terminal restriction the ward panel is hidden, and the execute and accept-place
        ' panels are widened to its right edge so they take over its column.
        If (mUseSetTerminal = False) Then
            PnlEditExecute.Width = ((PnlUseTerminal.Left + PnlUseTerminal.Width) - PnlEditExecute.Left)
            PnlEditAcceptPlace.Width = PnlEditExecute.Width

        ElseIf (PnlEditExecute.Visible = False) Then
            intIpl = (PnlUseTerminal.Height - PnlEditAcceptPlace.Height)
            PnlUseTerminal.Top = PnlEditAcceptPlace.Top
            PnlUseTerminal.Height = PnlEditAcceptPlace.Height

            intIpl \= 2

            For Each ctlChild As Control In PnlUseTerminal.Controls
                ctlChild.Top -= intIpl
            Next

        End If

        ' For remote-app use the label database file box is shown and starts empty; showSetting
        ' later fills it from the stored setting.
        If AppGlobal.System.UseRemoteApp Then
            Me.txtLabelMdbFilename.Text = ""
            Me.lblMdbFile.Visible = True
            Me.txtLabelMdbFilename.Visible = True
        End If

        ' These two options are not offered, and getInputValues always stores True for them in
        ' before mode. The restriction combo and its label move up into the row they free.
        ChkCheckListBefore.Visible = False
        ChkAcceptVoteBefore.Visible = False

        CmbAcceptRestrictBefore.Top = ChkCheckListBefore.Top
        LblHAcceptRestrictBefore.Top = (ChkCheckListBefore.Top + 4)

        ' The form stays disabled with a wait cursor until Form_Shown has loaded the lists. While
        ' it is disabled, CmbTerminal_SelectedIndexChanged ignores selection changes.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

    End Sub


    Private Sub Form_Shown(sender As Object,
                           e As EventArgs) _
                           Handles Me.Shown

        Dim intIp As Integer
        Dim strComputerName As String
        Dim bolEnabled As Boolean
        Dim selSetting As TerminalSetting

        ' The lists are loaded only after the form is first displayed; a False result here
        ' switches off every later step that depends on mEnabled.
        mEnabled = setMastorDataCombobox()

        ' Combo codes are compared with String.Equals, which stays case-sensitive even under
        ' Option Compare Text, so the computer name is trimmed and upper-cased before the search.
        strComputerName = AppGlobal.Terminal.ComputerName.Trim.ToUpper

        CmbTerminal.SelectedIndex = -1

        For intIp = 0 To (CmbTerminal.Items.Count - 1)
            If (DirectCast(CmbTerminal.Items(intIp), CodeItemString).Code.Equals(strComputerName) = True) Then
                CmbTerminal.SelectedIndex = intIp
                Exit For

            End If

        Next

        ' A computer with no stored setting still gets an entry, shown by its trimmed name with
        ' the upper-cased name as its code, so that it can be set up.
        If (CmbTerminal.SelectedIndex < 0) Then
            CmbTerminal.Items.Add(New CodeItemString(AppGlobal.Terminal.ComputerName.Trim, strComputerName))

        End If

        ' The new entry is not selected yet, so SelectedIndex is still -1 here. Its setting is
        ' read and appended to mSettings so that item and cache indexes stay matched, and then it
        ' is selected. That selection change is ignored by the handler because the form is
        ' disabled, which is why showSetting is called explicitly below.
        If (mEnabled = True AndAlso
            CmbTerminal.SelectedIndex < 0) Then

            Try
                selSetting = New TerminalSetting
                selSetting.GetSetting(AppGlobal.DB, strComputerName)

                mSettings.Add(selSetting)

                CmbTerminal.SelectedIndex = (CmbTerminal.Items.Count - 1)

            Catch ex As Exception
                Call ShowErrorBox(AppGlobal.User, "端末設定の取得中にエラーが発生しました。", ex)

                mEnabled = False

            End Try

        End If

        If (mEnabled = True) Then
            showSetting(DirectCast(mSettings(CmbTerminal.SelectedIndex), TerminalSetting))

        End If

        ' Buttons that act on a terminal need both a successful load and a selection; Update and
        ' Cancel stay off until BtnEdit is pressed.
        bolEnabled = (mEnabled And (CmbTerminal.SelectedIndex >= 0))

        BtnSet.Enabled = bolEnabled
        BtnEdit.Enabled = bolEnabled
        BtnUpdate.Enabled = False
        BtnCancel.Enabled = False
        BtnSetTerminal.Enabled = bolEnabled

        setEditPanelEnabled(False)

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Holding Ctrl and Shift together reveals BtnSet; Form_KeyUp hides it again as soon as either
    ''' key is released.
    ''' </summary>
    Private Sub Form_KeyDown(sender As Object,
                             e As KeyEventArgs) _
                             Handles Me.KeyDown

        If (e.Control = True AndAlso
            e.Shift = True) Then
            BtnSet.Visible = True

        End If

    End Sub

    Private Sub Form_KeyUp(sender As Object,
                           e As KeyEventArgs) _
                           Handles Me.KeyUp

        If (e.Control = False Or
            e.Shift = False) Then
            BtnSet.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Loads the selected terminal's stored setting into AppGlobal.Terminal, so the running session
    ''' takes on that terminal's setting while the cached copies in mSettings are left untouched. A
    ''' load failure clears mEnabled and closes the form after the error message.
    ''' </summary>
    Private Sub BtnSet_Click(sender As Object,
                             e As EventArgs) _
                             Handles BtnSet.Click

        Dim strComputerName As String

        If (mEnabled = False) Then
            Exit Sub

        End If

        If (CmbTerminal.SelectedIndex < 0) Then
            Call ShowInformationBox(Me, "端末名を選択してください。")
            Call CmbTerminal.Select()

            Exit Sub

        End If

        strComputerName = DirectCast(CmbTerminal.SelectedItem, CodeItemString).Code

        Me.Enabled = False

        Try
            Call AppGlobal.Terminal.GetSetting(AppGlobal.DB, strComputerName)

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "端末設定の取得中にエラーが発生しました。↓" & My.Resources.Title & "を一旦終了してください。", ex)

            mEnabled = False

        End Try

        Me.Enabled = True

        If (mEnabled = True) Then
            showSetting(AppGlobal.Terminal)

        End If

        If (mEnabled = False) Then
            Me.Close()

        Else
            '親画面に反映[端末名]
            Call ShowInformationBox(Me, "端末設定を切り替えました。")
            LblUseTerminal.Text = AppGlobal.Terminal.ComputerName

            BtnSet.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Enters edit mode. The terminal combo and the other action buttons are locked so the selected
    ''' index, and with it the mSettings entry that getInputValues will write into, cannot change
    ''' until Update or Cancel. The cached values are shown again first, then focus goes to the
    ''' first field of whichever layout is visible.
    ''' </summary>
    Private Sub BtnEdit_Click(sender As Object,
                              e As EventArgs) _
                              Handles BtnEdit.Click

        If (mEnabled = False) Then
            Exit Sub

        End If

        If (CmbTerminal.SelectedIndex < 0) Then
            Call ShowInformationBox(Me, "端末名を選択してください。")
            Call CmbTerminal.Select()

            Exit Sub

        End If

        CmbTerminal.Enabled = False

        BtnEdit.Enabled = False
        BtnSet.Enabled = False
        BtnSetConnect.Enabled = False
        BtnSetTerminal.Enabled = False

        showSetting(DirectCast(mSettings(CmbTerminal.SelectedIndex), TerminalSetting))

        setEditPanelEnabled(True)

        BtnUpdate.Enabled = True
        BtnCancel.Enabled = True

        If (CmbPollCode.Parent.Visible = True) Then
            Call CmbPollCode.Select()

        Else
            Call CmbAcceptPlaceCode.Select()

        End If

    End Sub

    Private Sub BtnSetConnect_Click(sender As Object,
                                    e As EventArgs) _
                                    Handles BtnSetConnect.Click

        Dim ctl As 端末情報登録_接続設定

        ctl = New 端末情報登録_接続設定

        Call ctl.ShowDialog(Me)

        ' ShowDialog does not dispose a form when it closes, so the dialog is disposed here after
        ' it returns.
        If (ctl.IsDisposed = False) Then
            Call ctl.Dispose()

        End If

        ctl = Nothing

    End Sub

    Private Sub BtnSetTerminal_Click(sender As Object,
                                     e As EventArgs) _
                                     Handles BtnSetTerminal.Click

        Dim ctl As 端末情報登録_管轄区設定

        If (mEnabled = False) Then
            Exit Sub

        End If

        If (CmbTerminal.SelectedIndex < 0) Then
            Call ShowInformationBox(Me, "端末名を選択してください。")
            Call CmbTerminal.Select()

            Exit Sub

        End If

        ctl = New 端末情報登録_管轄区設定(DirectCast(mSettings(CmbTerminal.SelectedIndex), TerminalSetting))

        Call ctl.ShowDialog(Me)

        If (ctl.IsDisposed = False) Then
            Call ctl.Dispose()

        End If

        ctl = Nothing

    End Sub

    ''' <summary>
    ''' Validation writes straight into the cached setting of the selected terminal. That object is
    ''' then saved under its own ComputerName along with the current user.
    ''' </summary>
    Private Sub BtnUpdate_Click(sender As Object,
                                e As EventArgs) _
                                Handles BtnUpdate.Click

        Dim strMsg As String = String.Empty

        Dim bolStatus As Boolean
        Dim setTerminal As TerminalSetting
        Dim strComputerName As String

        If (mEnabled = False) Then
            Exit Sub

        End If

        If (CmbTerminal.SelectedIndex < 0) Then
            Call ShowInformationBox(Me, "端末名を選択してください。")
            Call CmbTerminal.Select()

            Exit Sub

        End If

        setTerminal = DirectCast(mSettings(CmbTerminal.SelectedIndex), TerminalSetting)

        If (getInputValues(setTerminal) = False) Then
            ' The cached setting is reloaded from the database so that the values copied before
            ' the failed check do not remain in it.
            Try
                Call setTerminal.GetSetting(AppGlobal.DB, DirectCast(CmbTerminal.SelectedItem, CodeItemString).Code)

            Catch ex As Exception
                Call ShowErrorBox(AppGlobal.User, "端末設定の取得中にエラーが発生しました。", ex)

            End Try

            Exit Sub

        End If

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        bolStatus = True

        Try
            Call setTerminal.SaveSetting(AppGlobal.DB, setTerminal.ComputerName, AppGlobal.User)

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "設定の更新中にエラーが発生しました。", ex)

            bolStatus = False

        End Try

        ' When the saved terminal is the one this program runs on, AppGlobal.Terminal is reloaded.
        ' Both names are upper-cased because String.Equals is case-sensitive.
        If (bolStatus = True) Then 'エラー無し
            strComputerName = AppGlobal.Terminal.ComputerName.ToUpper

            If (setTerminal.ComputerName.ToUpper.Equals(strComputerName) = True) Then
                'この端末の設定
                Try
                    Call AppGlobal.Terminal.GetSetting(AppGlobal.DB, strComputerName)

                Catch ex As Exception
                    Call ShowErrorBox(AppGlobal.User, "端末設定の取得中にエラーが発生しました。↓" & My.Resources.Title & "を一旦終了してください。", ex)

                    mEnabled = False

                End Try

            End If

        End If

        ' After a successful save the panels return to view mode, then this form is closed and the
        ' login form is closed with its mCloseFlg set, in line with the message asking for a
        ' restart.
        If (bolStatus = True) Then
            strMsg = "端末設定を保存しました。"
            strMsg &= "↓保存された設定を反映するために " & My.Resources.Title & " を再起動してください。"

            Call ShowInformationBox(Me, strMsg)

            setEditPanelEnabled(False)

            BtnUpdate.Enabled = False
            BtnCancel.Enabled = False
            CmbTerminal.Enabled = True
            BtnEdit.Enabled = True
            BtnSet.Enabled = True
            BtnSetConnect.Enabled = True
            BtnSetTerminal.Enabled = True
            Me.Close()
            My.Forms.Login.mCloseFlg = True
            AppGlobal.LoginRef.Close()
        End If

        ' This is reached in every case. After a failed save it re-enables the form with Update
        ' and Cancel still on, so the user can try again.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Leaves edit mode and shows the cached setting of the selected terminal again, discarding
    ''' whatever was typed into the controls.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As Object,
                                e As EventArgs) _
                                Handles BtnCancel.Click

        If (mEnabled = False) Then
            Exit Sub

        End If

        setEditPanelEnabled(False)

        BtnUpdate.Enabled = False
        BtnCancel.Enabled = False

        If (CmbTerminal.SelectedIndex >= 0) Then
            showSetting(DirectCast(mSettings(CmbTerminal.SelectedIndex), TerminalSetting))

        End If

        CmbTerminal.Enabled = True

        BtnEdit.Enabled = True
        BtnSet.Enabled = True
        BtnSetConnect.Enabled = True
        BtnSetTerminal.Enabled = True

    End Sub

    Private Sub BtnClose_Click(sender As Object,
                               e As EventArgs) _
                               Handles BtnClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The Tag holds the oath-label radio button whose Tag is 0, stored there by showSetting.
    ''' Ticking the before-label option unchecks and disables that radio; unticking only re-enables
    ''' it and leaves it unchecked. Before showSetting has run the Tag is empty, so nothing happens.
    ''' </summary>
    Private Sub ChkPrintLabelBefore_CheckedChanged(sender As Object,
                                                  e As EventArgs) _
                                                  Handles ChkPrintLabelBefore.CheckedChanged

        Dim rdoSame As RadioButton

        If (ChkPrintLabelBefore.Tag IsNot Nothing) Then
            If (TypeOf ChkPrintLabelBefore.Tag Is RadioButton) Then
                rdoSame = DirectCast(ChkPrintLabelBefore.Tag, RadioButton)

                If (ChkPrintLabelBefore.Checked = True) Then
                    rdoSame.Checked = False
                    rdoSame.Enabled = False

                Else
                    rdoSame.Enabled = True

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Ignored while the form is disabled for loading or saving, and after a load failure.
    ''' Otherwise it shows the cached setting at the same index, or blanks the fields when nothing
    ''' is selected.
    ''' </summary>
    Private Sub CmbTerminal_SelectedIndexChanged(sender As Object,
                                                 e As EventArgs) _
                                                 Handles CmbTerminal.SelectedIndexChanged

        If (mEnabled = False) Then
            Exit Sub

        End If

        If (Me.Enabled = False) Then
            Exit Sub

        End If

        If (CmbTerminal.SelectedIndex < 0) Then
            showSetting(Nothing)

        Else
            showSetting(DirectCast(mSettings(CmbTerminal.SelectedIndex), TerminalSetting))

        End If

    End Sub

    ''' <summary>
    ''' Handles all nine oath-label radio buttons but reacts only to one whose Tag parses to 2.
    ''' CheckedChanged fires both when that radio is checked and when it is unchecked, so its
    ''' representative-name box is enabled exactly while it is checked. The box is found by name:
    ''' the radio's own panel holds the box's Name in its Tag, and the box sits in that panel's
    ''' parent.
    ''' </summary>
    Private Sub RdoPrintOathLabel_CheckedChanged(sender As Object,
                                                 e As EventArgs) _
                                                 Handles RdoPrintOathLabelAbsent0.CheckedChanged, RdoPrintOathLabelAbsent1.CheckedChanged, RdoPrintOathLabelAbsent2.CheckedChanged, RdoPrintOathLabelAbsentS0.CheckedChanged, RdoPrintOathLabelAbsentS1.CheckedChanged, RdoPrintOathLabelAbsentS2.CheckedChanged, RdoPrintOathLabelBefore0.CheckedChanged, RdoPrintOathLabelBefore1.CheckedChanged, RdoPrintOathLabelBefore2.CheckedChanged

        Dim rdoKind As RadioButton
        Dim intPrint As Integer
        Dim bolEnabled As Boolean
        Dim txtRepresentName As ControlBasisTextbox


        rdoKind = DirectCast(sender, RadioButton)

        intPrint = AppGlobal.Format.ParseInteger(rdoKind.Tag.ToString)
        If (intPrint <> 2) Then
            Exit Sub
        End If

        bolEnabled = rdoKind.Checked

        txtRepresentName = DirectCast(rdoKind.Parent.Parent.Controls(rdoKind.Parent.Tag.ToString), ControlBasisTextbox)

        ' An empty box receives the default text when this option is chosen; any existing text is
        ' kept.
        If (bolEnabled = True And
            txtRepresentName IsNot Nothing) Then
            If (txtRepresentName.Text.Trim.Length < 1) Then
                txtRepresentName.Text = DEFAULT_OATH_LABEL_REPRESENT

            End If

        End If

        txtRepresentName.Enabled = bolEnabled

    End Sub

    ''' <summary>
    ''' Resets values in a container and, through Panel and GroupBox children, in every nested
    ''' container. Types are compared exactly with GetType, so a control whose class derives from
    ''' one listed here is left as it is. bolClearAll True also removes combo items, which only
    ''' Form_Load uses; showSetting passes False so the loaded lists survive. Unchecking radio
    ''' buttons here raises their CheckedChanged handlers.
    ''' </summary>
    Private Sub clearControl(ByRef ctlContainer As Control,
                             ByRef bolClearAll As Boolean)

        Dim ctlChild As Control
        Dim cbbSelectedIndex As ControlBasisCombobox
        Dim typChild As Type

        For intIx As Integer = 0 To (ctlContainer.Controls.Count - 1)
            ctlChild = ctlContainer.Controls(intIx)
            typChild = ctlChild.GetType

            If (typChild Is GetType(ControlBasisCombobox)) Then
                cbbSelectedIndex = DirectCast(ctlChild, ControlBasisCombobox)
                cbbSelectedIndex.SelectedIndex = -1

                If (bolClearAll = True) Then
                    cbbSelectedIndex.Items.Clear()

                End If

            ElseIf (typChild Is GetType(ControlBasisTextbox)) Then
                DirectCast(ctlChild, ControlBasisTextbox).Text = String.Empty

            ElseIf (typChild Is GetType(ControlBasisTextboxDate)) Then
                DirectCast(ctlChild, ControlBasisTextboxDate).Text = String.Empty

            ElseIf (typChild Is GetType(ControlBasisTextboxNumberOnly)) Then
                DirectCast(ctlChild, ControlBasisTextboxNumberOnly).Text = String.Empty

            ElseIf (typChild Is GetType(ControlBasisTextboxCodeOnly)) Then
                DirectCast(ctlChild, ControlBasisTextboxCodeOnly).Text = String.Empty

            ElseIf (typChild Is GetType(CheckBox)) Then
                DirectCast(ctlChild, CheckBox).Checked = False

            ElseIf (typChild Is GetType(RadioButton)) Then
                DirectCast(ctlChild, RadioButton).Checked = False

            ElseIf (typChild Is GetType(Panel)) Then
                clearControl(ctlChild, bolClearAll)

            ElseIf (typChild Is GetType(GroupBox)) Then
                clearControl(ctlChild, bolClearAll)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Copies the edit controls into setTerminal section by section, skipping any section whose
    ''' container is hidden so its stored values are kept. At the first missing choice it shows a
    ''' message, focuses the control where there is one and returns False; values from earlier
    ''' sections are already written by then. It returns True only when every shown section passes.
    ''' </summary>
    Private Function getInputValues(ByRef setTerminal As TerminalSetting) As Boolean

        Dim bolPrint As Boolean
        Dim intIxa As Integer,
            intIxb As Integer

        Dim rdoPrintOathLabel As RadioButton,
            rdoPrintOathLabelS As RadioButton
        Dim okPrintOathLabel As OathLabelKind,
            intIxc As Integer,
            rdoPrintOathLabelBefore As RadioButton

        If (CmbPollCode.Parent.Visible = True) Then
            '当日受付
            If (CmbPollCode.SelectedIndex < 0) Then
                Call ShowInformationBox(Me, "当日投票を受付する投票所を選択してください。")
                Call CmbPollCode.Select()

                Return False

            End If

            setTerminal.PollsCode = DirectCast(CmbPollCode.SelectedItem, CodeItemString).Code

        End If

        If (CmbAcceptPlaceCode.Parent.Visible = True) Then
            If (CmbAcceptPlaceCode.SelectedIndex < 0) Then
                ' In before mode an accept place is required; otherwise a blank choice stores an
                ' empty code.
                If (AppGlobal.System.SystemBefore = True) Then
                    '事前登録必須
                    Call ShowInformationBox(Me, "期日前・不在者投票を受付する投票所を選択してください。")
                    Call CmbAcceptPlaceCode.Select()

                    Return False

                Else
                    setTerminal.AcceptPlaceCode = String.Empty

                End If

            Else
                setTerminal.AcceptPlaceCode = DirectCast(CmbAcceptPlaceCode.SelectedItem, CodeItemString).Code

            End If

        End If

        bolPrint = True

        setTerminal.UseTerminalPluralWard = ChkUseTerminalPluralWard.Checked

        setTerminal.BA7NCooperation = chkBA7N.Checked
        ' The cooperation election ID is stored only when chkBA7N is ticked and the election combo
        ' is visible; otherwise 0 is stored.
        setTerminal.CooperationElection = If(chkBA7N.Checked And cmbCoopExc.Visible,
            DirectCast(cmbCoopExc.SelectedItem, ElectionData).ID, 0)

        If (ChkPrintLabelAbsent.Parent.Visible = True) Then
            setTerminal.PrintLabelAbsent = ChkPrintLabelAbsent.Checked

            bolPrint = False

            ' Each control in these radio panels is cast to RadioButton and its Tag parsed as an
            ' OathLabelKind number, so the panels may hold only radio buttons with numeric Tags.
            ' The checked one is stored, and with none checked the input is refused.
            For intIxa = 0 To (PnlPrintOathLabelAbsent.Controls.Count - 1)
                rdoPrintOathLabel = DirectCast(PnlPrintOathLabelAbsent.Controls(intIxa), RadioButton)

                If (rdoPrintOathLabel.Checked = True) Then
                    setTerminal.PrintOathLabelAbsent = CType(AppGlobal.Format.ParseInteger(rdoPrintOathLabel.Tag.ToString), OathLabelKind)

                    bolPrint = True

                    Exit For

                End If

            Next

            If (bolPrint = False) Then
                Call ShowInformationBox(Me, "不在者投票交付受付時の宣誓書ラベルの発行方法を選択してください。")

                Return False

            End If

            setTerminal.PrintOathLabelRepresentName = TxtPrintOathLabelRepresentName.Text.Trim

            setTerminal.PrintLabelAbsentS = ChkPrintLabelAbsentS.Checked

            bolPrint = False

            For intIxb = 0 To (PnlPrintOathLabelAbsentS.Controls.Count - 1)
                rdoPrintOathLabelS = DirectCast(PnlPrintOathLabelAbsentS.Controls(intIxb), RadioButton)

                If (rdoPrintOathLabelS.Checked = True) Then
                    setTerminal.PrintOathLabelAbsentS = CType(AppGlobal.Format.ParseInteger(rdoPrintOathLabelS.Tag.ToString), OathLabelKind)

                    bolPrint = True

                    Exit For

                End If

            Next

            If (bolPrint = False) Then
                Call ShowInformationBox(Me, "不在者投票交付受付時の宣誓書ラベルの発行方法を選択してください。")

                Return False

            End If

            setTerminal.PrintOathLabelRepresentNameS = TxtPrintOathLabelRepresentNameS.Text.Trim

            ' A layout is required only if at least one of the two absent-label options is ticked;
            ' otherwise an empty layout is stored.
            If (CmbLabelLayoutAbsent.SelectedIndex < 0) Then
                If (ChkPrintLabelAbsent.Checked = True Or
                    ChkPrintLabelAbsentS.Checked = True) Then
                    Call ShowInformationBox(Me, "不在者交付受付時に使用するラベルのレイアウトを選択してください。")
                    Call CmbLabelLayoutAbsent.Select()

                    Return False

                End If

                setTerminal.LabelLayoutAbsent = String.Empty

            Else
                setTerminal.LabelLayoutAbsent = DirectCast(CmbLabelLayoutAbsent.SelectedItem, CodeItemString).Code

            End If

        End If

        ' This uses the panel's own Visible, which Form_Load set from SystemBefore.
        If (PnlEditBefore.Visible = True) Then
            setTerminal.CheckListBefore = True
            setTerminal.AcceptVoteBefore = True

            If (CmbAcceptRestrictBefore.SelectedIndex < 0) Then
                Call ShowInformationBox(Me, "受付できる選挙の指定状態を選択してください。")
                Call CmbAcceptRestrictBefore.Select()

                Return False

            End If

            setTerminal.AcceptRestrictBefore = DirectCast(CmbAcceptRestrictBefore.SelectedItem, CodeItemInteger).Code

            setTerminal.PrintLabelBefore = ChkPrintLabelBefore.Checked

            bolPrint = False

            ' okPrintOathLabel starts at NONE and keeps the chosen kind for the layout check
            ' below, which requires a layout for any kind other than NONE.
            okPrintOathLabel = OathLabelKind.NONE

            For intIxc = 0 To (PnlPrintOathLabelBefore.Controls.Count - 1)
                rdoPrintOathLabelBefore = DirectCast(PnlPrintOathLabelBefore.Controls(intIxc), RadioButton)

                If (rdoPrintOathLabelBefore.Checked = True) Then
                    okPrintOathLabel = CType(AppGlobal.Format.ParseInteger(rdoPrintOathLabelBefore.Tag.ToString), OathLabelKind)

                    setTerminal.PrintOathLabelBefore = okPrintOathLabel

                    bolPrint = True

                    Exit For

                End If

            Next

            If (bolPrint = False) Then
                Call ShowInformationBox(Me, "期日前投票受付時の宣誓書ラベルの発行方法を選択してください。")

                Return False

            End If

            setTerminal.PrintOathLabelRepresentBefore = TxtPrintOathLabelRepresentBefore.Text.Trim

            If (CmbLabelLayoutBefore.SelectedIndex < 0) Then
                If (okPrintOathLabel <> OathLabelKind.NONE) Then
                    Call ShowInformationBox(Me, "期日前投票受付時に使用するラベルのレイアウトを選択してください。")
                    Call CmbLabelLayoutBefore.Select()

                    Return False

                End If

                setTerminal.LabelLayoutBefore = String.Empty

            Else
                setTerminal.LabelLayoutBefore = DirectCast(CmbLabelLayoutBefore.SelectedItem, CodeItemString).Code

            End If

        End If

        ' Each printer combo is required only while it is shown. Its first item, the Windows
        ' default printer, has an empty code and counts as a valid choice.
        If (CmbPrinterName.Visible = True) Then
            If (CmbPrinterName.SelectedIndex < 0) Then
                Call ShowInformationBox(Me, "通常の印刷に使用するプリンターを選択してください。")
                Call CmbPrinterName.Select()

                Return False

            End If

            setTerminal.PrinterName = DirectCast(CmbPrinterName.SelectedItem, CodeItemString).Code

        End If

        If (CmbmLabelPrinterName.Visible = True) Then
            If (CmbmLabelPrinterName.SelectedIndex < 0) Then
                Call ShowInformationBox(Me, "ラベルの印刷に使用するプリンターを選択してください。")
                Call CmbmLabelPrinterName.Select()

                Return False

            End If

            setTerminal.LabelPrinterName = DirectCast(CmbmLabelPrinterName.SelectedItem, CodeItemString).Code

        End If

        ' The label database file name is stored on every successful check, whether or not its box
        ' is shown.
        setTerminal.LabelMdbFileName = Me.txtLabelMdbFilename.Text.Trim

        Return True

    End Function

    ''' <summary>
    ''' Switches all six edit panels together; callers set the terminal combo and the buttons
    ''' themselves.
    ''' </summary>
    Private Sub setEditPanelEnabled(ByRef bolEnabled As Boolean)

        PnlEditExecute.Enabled = bolEnabled
        PnlEditAcceptPlace.Enabled = bolEnabled
        PnlUseTerminal.Enabled = bolEnabled
        PnlEditAbsent.Enabled = bolEnabled
        PnlEditBefore.Enabled = bolEnabled
        PnlEditPrinter.Enabled = bolEnabled

    End Sub

    ''' <summary>
    ''' Fills the selection lists in a fixed order and stops at the first failure: terminals with
    ''' their cached settings, polling places, accept places, label layouts, election restriction,
    ''' printers and the cooperation election list. On failure it empties mSettings and the
    ''' terminal, accept-place, layout, restriction and printer lists, then returns False.
    ''' </summary>
    Private Function setMastorDataCombobox() As Boolean

        Dim bolStatus As Boolean
        Dim strWhere As String
        Dim selSetting As TerminalSetting

        Dim aryELection() As ElectionData

        Dim strPollCode As String

        ' strPollCode is 1 in before mode or without a system object, and 2 otherwise; it selects
        ' which pair of [ID] values the [汎用マスタ] rows must have. Example: with SystemBefore False
        ' the filter is [ID]='WKU21' OR [ID]='WKZ21'.
        strPollCode = "1"
        If Not AppGlobal.System Is Nothing Then
            If Not AppGlobal.System.SystemBefore Then strPollCode = "2"
        End If


        strWhere = " WHERE ([ID]='WKU" & strPollCode & "1' OR [ID]='WKZ" & strPollCode & "1') "

        If (AppGlobal.System IsNot Nothing) Then
            ' When SystemNameKind is SYSTEMID, only terminals whose [設定端末] also appears among the
            ' [ID] values of [ユーザー情報] are listed, with both sides passed through GetUpperSql.
            If (AppGlobal.System.SystemNameKind = SystemNameKindKind.SYSTEMID) Then

                strWhere &= " AND " & AppGlobal.DB.GetUpperSql("[設定端末]") & " IN (" &
                            "SELECT DISTINCT " & AppGlobal.DB.GetUpperSql("[ID]") & " FROM [ユーザー情報])"

            End If

        End If

        bolStatus = setMastorDataComboboxCodeString(CmbTerminal,
                                                     "DISTINCT " & AppGlobal.DB.GetUpperSql("[設定端末]"),
                                                     "[設定端末]",
                                                     "[汎用マスタ]" & strWhere,
                                                     "[設定端末]")

        ' The cache is rebuilt in the same order as the combo items, which is what lets every
        ' handler index mSettings with CmbTerminal.SelectedIndex. One failed read aborts the whole
        ' load.
        If (bolStatus = True) Then
            mSettings.Clear()

            Try
                For intIx As Integer = 0 To (CmbTerminal.Items.Count - 1)
                    selSetting = New TerminalSetting
                    selSetting.GetSetting(AppGlobal.DB, DirectCast(CmbTerminal.Items(intIx), CodeItemString).Code)

                    mSettings.Add(selSetting)

                Next

            Catch ex As Exception
                Call ShowErrorBox(AppGlobal.User, "端末設定の取得中にエラーが発生しました。", ex)

                bolStatus = False

            End Try

        End If

        If (bolStatus = True) Then
            bolStatus = setMastorDataComboboxCodeString(CmbPollCode,
                                                         "[投票区コード]",
                                                         "[投票区名]",
                                                         "投票区_共通投票所マスタ",
                                                         "[投票区コード]")

        End If

        If (bolStatus = True) Then
            bolStatus = setMastorDataComboboxCodeString(CmbAcceptPlaceCode,
                                                         "[受付場所コード]",
                                                         "[受付場所名]",
                                                         "[受付場所情報]",
                                                         "[受付場所コード]")

        End If

        If (bolStatus = True) Then
            bolStatus = setMastorDataComboboxCodeString(CmbLabelLayoutAbsent,
                                                        "DISTINCT [CodeS]",
                                                        "[CodeS]",
                                                        "[ラベルレイアウトマスタ]",
                                                        "[CodeS]")

        End If

        ' The before-layout list gets Clone copies of the absent-layout items, so the two combos
        ' do not share item objects.
        If (bolStatus = True) Then
            CmbLabelLayoutBefore.Items.Clear()

            For intIx As Integer = 0 To (CmbLabelLayoutAbsent.Items.Count - 1)
                CmbLabelLayoutBefore.Items.Add(DirectCast(CmbLabelLayoutAbsent.Items(intIx), CodeItemString).Clone)

            Next

        End If

        aryELection = Nothing

        ' The first entry, "(制限しない)", carries Integer.MinValue as its code, and showSetting
        ' selects it when the stored restriction equals that value. Each election follows, with
        ' its ID as the code and its execute day in Japanese-era form plus its name as the text.
        If (bolStatus = True) Then
            CmbAcceptRestrictBefore.Items.Clear()
            CmbAcceptRestrictBefore.Items.Add(New CodeItemInteger("(制限しない)", Integer.MinValue))

            aryELection = AppGlobal.Election.GetElectionDataArray()
            For intIx As Integer = 0 To (aryELection.Length - 1)
                Dim elem = New CodeItemInteger()
                elem.Code = aryELection(intIx).ID
                elem.Text = AppGlobal.Format.ToJP(aryELection(intIx).ExecuteDay, "gyy.MM.dd", EraNameTextKind.UPPER) & " " & aryELection(intIx).Name
                CmbAcceptRestrictBefore.Items.Add(elem)

            Next

        End If

        ' The first printer entry stands for the Windows default printer and has an empty code.
        ' Every installed printer follows, with its name as both text and code, and the label
        ' printer list gets clones of the same entries.
        If (bolStatus = True) Then
            CmbPrinterName.Items.Clear()
            CmbPrinterName.Items.Add(New CodeItemString("(Windowsの通常使うプリンタ)", String.Empty))

            For intIx As Integer = 0 To (System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1)
                Dim elem = New CodeItemString()
                elem.Code = System.Drawing.Printing.PrinterSettings.InstalledPrinters(intIx)
                elem.Text = System.Drawing.Printing.PrinterSettings.InstalledPrinters(intIx)
                CmbPrinterName.Items.Add(elem)

            Next

            CmbmLabelPrinterName.Items.Clear()
            For intIx As Integer = 0 To (CmbPrinterName.Items.Count - 1)
                CmbmLabelPrinterName.Items.Add(DirectCast(CmbPrinterName.Items(intIx), CodeItemString).Clone)

            Next

        End If

        ' The election combo is bound to the same array through DataSource, and its displayed text
        ' comes from cmbCoopExc_Format.
        If (bolStatus = True) Then
            Me.cmbCoopExc.DataSource = aryELection
        End If

        If (bolStatus = False) Then
            mSettings.Clear()
            CmbTerminal.Items.Clear()
            CmbAcceptPlaceCode.Items.Clear()
            CmbLabelLayoutAbsent.Items.Clear()
            CmbLabelLayoutBefore.Items.Clear()
            CmbAcceptRestrictBefore.Items.Clear()
            CmbPrinterName.Items.Clear()
            CmbmLabelPrinterName.Items.Clear()

        End If


        Return bolStatus

    End Function

    ''' <summary>
    ''' Displays each bound ElectionData by its Name.
    ''' </summary>
    Private Sub cmbCoopExc_Format(sender As Object, e As ListControlConvertEventArgs) Handles cmbCoopExc.Format
        Dim elec = DirectCast(e.ListItem, ElectionData)
        e.Value = elec.Name

    End Sub

    ''' <summary>
    ''' Runs one SELECT that renames the code and text columns to [コード] and [名称], sorted ascending,
    ''' and adds a CodeItemString for each row whose trimmed code is not blank. Example: for the
    ''' polling-place list the query is SELECT [投票区コード]AS[コード],[投票区名]AS[名称] FROM 投票区_共通投票所マスタ ORDER
    ''' BY [投票区コード] ASC;. The combo is emptied first, so after a failure it keeps only the rows
    ''' added before the error; the error message includes the SQL.
    ''' </summary>
    Private Function setMastorDataComboboxCodeString(ByRef cmbCombo As ControlBasisCombobox,
                                                     ByRef strFieldCode As String,
                                                     strFieldText As String,
                                                     ByRef strTable As String,
                                                     ByRef strFieldOrder As String) As Boolean

        Dim bolStatus As Boolean

        Dim strSql As String

        Dim datEntit As DataTable
        Dim objEntit As DataRow
        Dim strEntit As String

        cmbCombo.Items.Clear()
        bolStatus = True

        strSql = "SELECT " & strFieldCode & "AS[コード]," & strFieldText & "AS[名称] FROM " & strTable _
        & " ORDER BY " & strFieldOrder & " ASC;"

        datEntit = Nothing

        Try
            datEntit = AppGlobal.DB.GetDataTable(strSql)

            For intIx As Integer = 0 To (datEntit.Rows.Count - 1)
                objEntit = datEntit.Rows(intIx)
                strEntit = GetString(objEntit("コード")).Trim

                If (strEntit.Length > 0) Then
                    cmbCombo.Items.Add(New CodeItemString(GetString(datEntit.Rows(intIx)("名称")).Trim, strEntit))

                End If

            Next

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSql)

            bolStatus = False

        Finally
            ' The DataTable is disposed whether or not reading succeeded.
            If (datEntit IsNot Nothing) Then
                datEntit.Dispose()
                datEntit = Nothing

            End If

        End Try

        Return bolStatus

    End Function

    ''' <summary>
    ''' Clears the six edit panels without touching their item lists, then selects each combo entry
    ''' whose code equals the stored value exactly. A stored code that is not in the list leaves
    ''' that combo without a selection, which getInputValues then rejects wherever a choice is
    ''' required. Passing Nothing leaves every field blank.
    ''' </summary>
    Private Sub showSetting(ByRef tmlSetting As TerminalSetting)

        Dim strSelectCode As String

        '全て消す
        clearControl(PnlEditExecute, False)
        clearControl(PnlEditAcceptPlace, False)
        clearControl(PnlUseTerminal, False)
        clearControl(PnlEditAbsent, False)
        clearControl(PnlEditBefore, False)
        clearControl(PnlEditPrinter, False)

        If (tmlSetting Is Nothing) Then
            Exit Sub

        End If

        chkBA7N.Checked = tmlSetting.BA7NCooperation
        ' CheckedChanged is not raised when Checked keeps its value, so the election combo's
        ' Enabled is also set here.
        cmbCoopExc.Enabled = chkBA7N.Checked

        Dim coopElection = tmlSetting.CooperationElection
        ' If the stored election is not in the bound array, no selection is made here.
        Dim eldat = cmbCoopExc.Items.OfType(Of ElectionData).FirstOrDefault(Function(r) r.ID = coopElection)
        If eldat IsNot Nothing Then
            cmbCoopExc.SelectedItem = eldat
        End If

        strSelectCode = tmlSetting.PollsCode
        CmbPollCode.SelectedIndex = -1

        For intIx As Integer = 0 To (CmbPollCode.Items.Count - 1)
            If (DirectCast(CmbPollCode.Items(intIx), CodeItemString).Code.Equals(strSelectCode) = True) Then
                CmbPollCode.SelectedIndex = intIx

                Exit For

            End If

        Next

        strSelectCode = tmlSetting.AcceptPlaceCode
        CmbAcceptPlaceCode.SelectedIndex = -1

        For intIx As Integer = 0 To (CmbAcceptPlaceCode.Items.Count - 1)
            If (DirectCast(CmbAcceptPlaceCode.Items(intIx), CodeItemString).Code.Equals(strSelectCode) = True) Then
                CmbAcceptPlaceCode.SelectedIndex = intIx

                Exit For

            End If

        Next

        ChkUseTerminalPluralWard.Checked = tmlSetting.UseTerminalPluralWard

        ChkPrintLabelAbsent.Checked = tmlSetting.PrintLabelAbsent

        ChkPrintLabelAbsentS.Checked = tmlSetting.PrintLabelAbsentS

        ' Each radio is checked when its numeric Tag equals the stored kind. The radios are set
        ' before the representative-name boxes below, so any default filled in by
        ' RdoPrintOathLabel_CheckedChanged is replaced by the stored name.
        For intIx As Integer = 0 To (PnlPrintOathLabelAbsent.Controls.Count - 1)
            With DirectCast(PnlPrintOathLabelAbsent.Controls(intIx), RadioButton)
                Dim intMode = AppGlobal.Format.ParseInteger(.Tag.ToString)
                .Checked = (intMode = CInt(tmlSetting.PrintOathLabelAbsent))
            End With
        Next

        For intIx As Integer = 0 To (PnlPrintOathLabelAbsentS.Controls.Count - 1)
            With DirectCast(PnlPrintOathLabelAbsentS.Controls(intIx), RadioButton)
                Dim intMode = AppGlobal.Format.ParseInteger(.Tag.ToString)
                .Checked = (intMode = CInt(tmlSetting.PrintOathLabelAbsentS))
            End With
        Next

        '宣誓書（代表発行）
        TxtPrintOathLabelRepresentName.Text = tmlSetting.PrintOathLabelRepresentName
        '宣誓書（代表発行）
        TxtPrintOathLabelRepresentNameS.Text = tmlSetting.PrintOathLabelRepresentNameS

        strSelectCode = tmlSetting.LabelLayoutAbsent
        CmbLabelLayoutAbsent.SelectedIndex = -1

        For intIx As Integer = 0 To (CmbLabelLayoutAbsent.Items.Count - 1)
            If (DirectCast(CmbLabelLayoutAbsent.Items(intIx), CodeItemString).Code.Equals(strSelectCode) = True) Then
                CmbLabelLayoutAbsent.SelectedIndex = intIx

                Exit For

            End If

        Next

        ChkCheckListBefore.Checked = tmlSetting.CheckListBefore
        ChkAcceptVoteBefore.Checked = tmlSetting.AcceptVoteBefore

        Dim intSelectRestrict As Integer
        intSelectRestrict = tmlSetting.AcceptRestrictBefore
        CmbAcceptRestrictBefore.SelectedIndex = -1

        ' Codes are compared as integers, and a stored Integer.MinValue selects "(制限しない)".
        For intIx As Integer = 0 To (CmbAcceptRestrictBefore.Items.Count - 1)
            If (DirectCast(CmbAcceptRestrictBefore.Items(intIx), CodeItemInteger).Code = intSelectRestrict) Then
                CmbAcceptRestrictBefore.SelectedIndex = intIx

                Exit For

            End If

        Next

        For intIx As Integer = 0 To (PnlPrintOathLabelBefore.Controls.Count - 1)
            With DirectCast(PnlPrintOathLabelBefore.Controls(intIx), RadioButton)
                Dim intMode = AppGlobal.Format.ParseInteger(.Tag.ToString)
                .Checked = (intMode = CInt(tmlSetting.PrintOathLabelBefore))

                ' The Tag-0 radio is remembered on ChkPrintLabelBefore before that check box's
                ' Checked is set below, so ChkPrintLabelBefore_CheckedChanged can uncheck and
                ' disable the radio when the before label is printed.
                If (intMode = 0) Then
                    ChkPrintLabelBefore.Tag = (DirectCast(PnlPrintOathLabelBefore.Controls(intIx), RadioButton))
                End If
            End With
        Next

        '宣誓書期日前（代表発行）
        TxtPrintOathLabelRepresentBefore.Text = tmlSetting.PrintOathLabelRepresentBefore

        ChkPrintLabelBefore.Checked = tmlSetting.PrintLabelBefore

        strSelectCode = tmlSetting.LabelLayoutBefore
        CmbLabelLayoutBefore.SelectedIndex = -1

        For intIx As Integer = 0 To (CmbLabelLayoutBefore.Items.Count - 1)
            If (DirectCast(CmbLabelLayoutBefore.Items(intIx), CodeItemString).Code.Equals(strSelectCode) = True) Then
                CmbLabelLayoutBefore.SelectedIndex = intIx

                Exit For

            End If

        Next

        ' A stored printer name that is not installed on this computer matches no entry, leaving
        ' the combo empty until one is chosen.
        strSelectCode = tmlSetting.PrinterName
        CmbPrinterName.SelectedIndex = -1

        For intIx As Integer = 0 To (CmbPrinterName.Items.Count - 1)
            If (DirectCast(CmbPrinterName.Items(intIx), CodeItemString).Code.Equals(strSelectCode) = True) Then
                CmbPrinterName.SelectedIndex = intIx

                Exit For

            End If

        Next

        strSelectCode = tmlSetting.LabelPrinterName
        CmbmLabelPrinterName.SelectedIndex = -1

        For intIx As Integer = 0 To (CmbmLabelPrinterName.Items.Count - 1)
            If (DirectCast(CmbmLabelPrinterName.Items(intIx), CodeItemString).Code.Equals(strSelectCode) = True) Then
                CmbmLabelPrinterName.SelectedIndex = intIx

                Exit For

            End If

        Next

        Me.txtLabelMdbFilename.Text = tmlSetting.LabelMdbFileName

    End Sub

    ''' <summary>
    ''' Keeps the cooperation election combo usable only while this option is ticked.
    ''' </summary>
    Private Sub chkBA7N_CheckedChanged(sender As Object, e As EventArgs) Handles chkBA7N.CheckedChanged
        cmbCoopExc.Enabled = chkBA7N.Checked
    End Sub
End Class
