' A modal date picker that shows a month calendar, preselects the date already held by a target
' textbox or grid cell, and writes the chosen date back as Japanese-formatted text when confirmed.
' Each constructor stores the target and format settings before calling initializeFormView. That
' method builds the controls, copies colours from the recognised owner form type, seeds today's
' date and the current selection, and enables BtnSet only when an owner and a target both exist.
' Confirmation comes from BtnSet or from a double-click, which a small state machine detects over
' the calendar's mouse and selection events. Confirming formats Calender.SelectionStart and closes
' with OK, while cancel closes with Cancel.
Option Compare Text
Option Strict On
Option Explicit On
Option Infer Off
Public Class AcceptCalendar

#Region "変数群"
    Private mTextbox As ControlBasisTextbox
    Private mGridCell As DataGridViewCell
    ''' <summary>
    ''' True only when an owner form was supplied and a textbox or grid cell target exists;
    ''' initializeFormView copies it to BtnSet.Enabled.
    ''' </summary>
    Private mEnabled As Boolean
    Private mFormat As String
    Private mFormatEra As EraNameTextKind
    ''' <summary>
    ''' Double-click progress: 0 is idle, 1 follows the first left press, 2 follows the selection
    ''' caused by that press, and 3 follows a second press close enough in time and place. A
    ''' DateSelected arriving at 3 triggers BtnSet.
    ''' </summary>
    Private mClickJudgmentCount As Integer
    ''' <summary>
    ''' Ticks (100 ns units) of the first left press. It is reset to Date.MinValue.Ticks, so the
    ''' elapsed-time check fails while idle.
    ''' </summary>
    Private mFirstMouseDownTime As Long
    ''' <summary>
    ''' Position of the first press, compared against SystemInformation.DoubleClickSize when the
    ''' second press arrives.
    ''' </summary>
    Private mFirstMouseDownPointX As Integer
    Private mFirstMouseDownPointY As Integer
#End Region

    ''' <summary>
    ''' No owner and no target are given, so no theming is applied, the selection stays on today and
    ''' BtnSet is left disabled.
    ''' </summary>
    Public Sub New()

        initializeFormView(Nothing)

    End Sub
    ''' <summary> 
    ''' コンストラクタを生成します。
    ''' </summary> 
    ''' <param name="txtDateInput">戻り値格納Textbox</param> 
    ''' <param name="frmOwner">フォームオーナー</param> 
    ''' <param name="strFormatJP">日付フォーマット</param> 
    ''' <param name="enmFormatJPEra">日付編集モード</param> 
    Public Sub New(ByRef txtDateInput As ControlBasisTextbox, _
                   ByRef frmOwner As FormBasis, _
                   Optional ByRef strFormatJP As String = "", _
                   Optional ByRef enmFormatJPEra As EraNameTextKind = Nothing)
        ' The fields must be assigned before initializeFormView runs, because it reads mTextbox
        ' and mGridCell to preselect a date and to decide whether BtnSet is enabled.
        mTextbox = txtDateInput
        mGridCell = Nothing
        mFormat = strFormatJP
        mFormatEra = enmFormatJPEra
        Me.initializeFormView(frmOwner)
    End Sub
    ''' <summary> 
    ''' コンストラクタを生成します。
    ''' </summary> 
    ''' <param name="celDateInput">戻り値格納Cell</param> 
    ''' <param name="frmOwner">フォームオーナー</param> 
    ''' <param name="strFormatJP">日付フォーマット</param> 
    ''' <param name="enmFormatJPEra">日付編集モード</param> 
    Public Sub New(ByRef celDateInput As DataGridViewCell, _
                   ByRef frmOwner As FormBasis, _
                   Optional ByRef strFormatJP As String = "", _
                   Optional ByRef enmFormatJPEra As EraNameTextKind = Nothing)
        ' Follows the same order as the textbox overload. Only the cell target is kept, so
        ' BtnSet_Click writes to the cell alone.
        mTextbox = Nothing
        mGridCell = celDateInput
        mFormat = strFormatJP
        mFormatEra = enmFormatJPEra
        Me.initializeFormView(frmOwner)
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub BtnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSet.Click
        Dim strResultText As String
        ' An empty format string selects the default ToJP overload; otherwise the caller's format
        ' and era mode are passed. Only the start of the selection is used.
        If (Me.mFormat.Length < 1) Then
            strResultText = AppGlobal.Format.ToJP(Me.Calender.SelectionStart)
        Else
            strResultText = AppGlobal.Format.ToJP(Me.Calender.SelectionStart, mFormat, mFormatEra)
        End If
        ' Both targets are checked independently, although each constructor sets only one of them.
        If (Me.mTextbox IsNot Nothing) Then
            Me.mTextbox.Text = strResultText
        End If
        If (Me.mGridCell IsNot Nothing) Then
            Me.mGridCell.Value = strResultText
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

#Region "ダブルクリックイベント依存コード(注意しないと簡単にイベント二重起こしてしまいます)"

    ''' <summary>
    ''' Any date change restarts detection, so a double-click counts only if the selected date does
    ''' not change between the two clicks.
    ''' </summary>
    Private Sub Calender_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles Calender.DateChanged
        clearCalenderDoubleClick()
    End Sub
    Private Sub Calender_DateSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles Calender.DateSelected
        ' The first selection after the initial press moves the state from 1 to 2. A selection at
        ' state 3 within the time window completes the double-click, and anything else resets.
        If (mClickJudgmentCount = 1 AndAlso checkCalenderDoubleClickTime()) Then
            mClickJudgmentCount = 2
        Else
            If (mClickJudgmentCount = 3 AndAlso checkCalenderDoubleClickTime()) Then
                ' State is cleared before PerformClick, so the gesture returns to idle before the
                ' set handler runs and closes the form.
                Me.clearCalenderDoubleClick()
                Me.BtnSet.PerformClick()
            Else
                Me.clearCalenderDoubleClick()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Focus arriving on the calendar discards any partial gesture.
    ''' </summary>
    Private Sub Calender_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calender.GotFocus
        Me.clearCalenderDoubleClick()
    End Sub
    Private Sub Calender_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Calender.MouseDown
        ' Only left presses take part; other buttons leave the state untouched.
        If (e.Button <> Windows.Forms.MouseButtons.Left) Then
            Exit Sub
        End If
        If (mClickJudgmentCount <= 0) Then
            mClickJudgmentCount = 1
            mFirstMouseDownTime = Now.Ticks
            mFirstMouseDownPointX = e.X
            mFirstMouseDownPointY = e.Y
        Else
            ' The second press must come within the double-click time and fall inside the system
            ' double-click rectangle around the first. For example, with a 4x4 size and a first
            ' press at (100,50), a press at (103,47) is accepted, but one at (105,50) resets the
            ' state.
            If (mClickJudgmentCount = 2 AndAlso checkCalenderDoubleClickTime()) Then
                If (System.Math.Abs(e.X - mFirstMouseDownPointX) <= System.Windows.Forms.SystemInformation.DoubleClickSize.Width) Then
                    If (System.Math.Abs(e.Y - mFirstMouseDownPointY) <= System.Windows.Forms.SystemInformation.DoubleClickSize.Height) Then
                        mClickJudgmentCount = 3
                        Exit Sub
                    End If
                End If
            End If
            Me.clearCalenderDoubleClick()
        End If
    End Sub
    Private Function checkCalenderDoubleClickTime() As Boolean
        ' Ticks are 100 ns, so DoubleClickTime in milliseconds is multiplied by 10000. For
        ' example, a 500 ms setting allows 5,000,000 ticks since the first press.
        Return Now.Ticks - mFirstMouseDownTime <= System.Windows.Forms.SystemInformation.DoubleClickTime * 10000
    End Function
    Private Sub clearCalenderDoubleClick()
        Me.mClickJudgmentCount = 0
        ' MinValue ticks are 0, so after a reset the elapsed time is far beyond any double-click
        ' window.
        Me.mFirstMouseDownTime = Date.MinValue.Ticks
        Me.mFirstMouseDownPointX = Integer.MinValue
        Me.mFirstMouseDownPointY = Integer.MinValue
    End Sub

#End Region

    Private Sub initializeFormView(ByRef frmOwner As FormBasis)
        ' The designer controls must exist before any of the theming or selection code below
        ' touches them.
        Me.InitializeComponent()
        
        Dim objFormBasisAcceptBase As FormBasisAcceptBase
        Dim objFormBasisMasterView As マスタ登録_Basis
        Dim objFormBasisReferViewEdit As 情報修正_Basis
        Dim objFormBasisSettings As 設定_Basis
        Dim objFormBasisForm As 帳票_Basis

        ' The owner is tested against each recognised base type. The If chain below takes the
        ' first matching variable in this order, so an owner matching several types gets the
        ' earliest branch's colours.
        objFormBasisAcceptBase = Nothing
        If (frmOwner IsNot Nothing) Then
            If (TypeOf frmOwner Is FormBasisAcceptBase) Then
                objFormBasisAcceptBase = DirectCast(frmOwner, FormBasisAcceptBase)
            End If
        End If
        objFormBasisMasterView = Nothing
        If (frmOwner IsNot Nothing) Then
            If (TypeOf frmOwner Is マスタ登録_Basis) Then
                objFormBasisMasterView = DirectCast(frmOwner, マスタ登録_Basis)
            End If
        End If
        objFormBasisReferViewEdit = Nothing
        If (frmOwner IsNot Nothing) Then
            If (TypeOf frmOwner Is 情報修正_Basis) Then
                objFormBasisReferViewEdit = DirectCast(frmOwner, 情報修正_Basis)
            End If
        End If
        objFormBasisSettings = Nothing
        If (frmOwner IsNot Nothing) Then
            If (TypeOf frmOwner Is 設定_Basis) Then
                objFormBasisSettings = DirectCast(frmOwner, 設定_Basis)
            End If
        End If
        objFormBasisForm = Nothing
        If (frmOwner IsNot Nothing) Then
            If (TypeOf frmOwner Is 帳票_Basis) Then
                objFormBasisForm = DirectCast(frmOwner, 帳票_Basis)
            End If
        End If
        If (frmOwner IsNot Nothing) Then
            If (objFormBasisAcceptBase IsNot Nothing) Then
                ' Only this branch also copies the background image, and its buttons keep the same
                ' back colour when focused.
                Me.BackgroundImage = objFormBasisAcceptBase.BackgroundImage
                Me.Calender.TitleBackColor = objFormBasisAcceptBase.ThemaColor
                Me.Calender.TitleForeColor = objFormBasisAcceptBase.ThemaForeColor
                Me.Calender.TrailingForeColor = objFormBasisAcceptBase.ThemaColor
                Me.BtnSet.BackColor = objFormBasisAcceptBase.ThemaSubBackColor
                Me.BtnSet.BackFocus = Me.BtnSet.BackColor
                Me.BtnSet.ForeFocusColor = objFormBasisAcceptBase.ThemaSubFocusColor
                Me.BtnCancel.BackColor = objFormBasisAcceptBase.ThemaSubBackColor
                Me.BtnCancel.BackFocus = Me.BtnCancel.BackColor
                Me.BtnCancel.ForeFocusColor = objFormBasisAcceptBase.ThemaSubFocusColor
            ElseIf (objFormBasisMasterView IsNot Nothing) Then
                Me.Calender.TitleBackColor = objFormBasisMasterView.BUTTON_BACK_COLOR
                Me.Calender.TitleForeColor = objFormBasisMasterView.BUTTON_FORE_COLOR
                Me.Calender.TrailingForeColor = objFormBasisMasterView.BUTTON_BACK_COLOR
                Me.BtnSet.BackColor = objFormBasisMasterView.TEXT_FORCUS_BACK_COLOR
                Me.BtnSet.BackFocus = objFormBasisMasterView.BUTTON_FORCUS_BACK_COLOR
                Me.BtnSet.ForeFocusColor = objFormBasisMasterView.BUTTON_FORCUS_FORE_COLOR
                Me.BtnCancel.BackColor = objFormBasisMasterView.TEXT_FORCUS_BACK_COLOR
                Me.BtnCancel.BackFocus = objFormBasisMasterView.BUTTON_FORCUS_BACK_COLOR
                Me.BtnCancel.ForeFocusColor = objFormBasisMasterView.BUTTON_FORCUS_FORE_COLOR
            ElseIf (objFormBasisReferViewEdit IsNot Nothing) Then
                Me.Calender.TitleBackColor = objFormBasisReferViewEdit.BUTTON_BACK_COLOR
                Me.Calender.TitleForeColor = objFormBasisReferViewEdit.BUTTON_FORE_COLOR
                Me.Calender.TrailingForeColor = objFormBasisReferViewEdit.BUTTON_BACK_COLOR
                Me.BtnSet.BackColor = objFormBasisReferViewEdit.TEXT_FORCUS_BACK_COLOR
                Me.BtnSet.BackFocus = objFormBasisReferViewEdit.BUTTON_FORCUS_BACK_COLOR
                Me.BtnSet.ForeFocusColor = objFormBasisReferViewEdit.BUTTON_FORCUS_FORE_COLOR
                Me.BtnCancel.BackColor = objFormBasisReferViewEdit.TEXT_FORCUS_BACK_COLOR
                Me.BtnCancel.BackFocus = objFormBasisReferViewEdit.BUTTON_FORCUS_BACK_COLOR
                Me.BtnCancel.ForeFocusColor = objFormBasisReferViewEdit.BUTTON_FORCUS_FORE_COLOR
            ElseIf (objFormBasisSettings IsNot Nothing) Then
                Me.Calender.TitleBackColor = objFormBasisSettings.BUTTON_BACK_COLOR
                Me.Calender.TitleForeColor = objFormBasisSettings.BUTTON_FORE_COLOR
                Me.Calender.TrailingForeColor = objFormBasisSettings.BUTTON_BACK_COLOR
                Me.BtnSet.BackColor = objFormBasisSettings.TEXT_FORCUS_BACK_COLOR
                Me.BtnSet.BackFocus = objFormBasisSettings.BUTTON_FORCUS_BACK_COLOR
                Me.BtnSet.ForeFocusColor = objFormBasisSettings.BUTTON_FORCUS_FORE_COLOR
                Me.BtnCancel.BackColor = objFormBasisSettings.TEXT_FORCUS_BACK_COLOR
                Me.BtnCancel.BackFocus = objFormBasisSettings.BUTTON_FORCUS_BACK_COLOR
                Me.BtnCancel.ForeFocusColor = objFormBasisSettings.BUTTON_FORCUS_FORE_COLOR
            ElseIf (objFormBasisForm IsNot Nothing) Then
                Me.Calender.TitleBackColor = objFormBasisForm.BUTTON_BACK_COLOR
                Me.Calender.TitleForeColor = objFormBasisForm.BUTTON_FORE_COLOR
                Me.Calender.TrailingForeColor = objFormBasisForm.BUTTON_BACK_COLOR
                Me.BtnSet.BackColor = objFormBasisForm.TEXT_FORCUS_BACK_COLOR
                Me.BtnSet.BackFocus = objFormBasisForm.BUTTON_FORCUS_BACK_COLOR
                Me.BtnSet.ForeFocusColor = objFormBasisForm.BUTTON_FORCUS_FORE_COLOR
                Me.BtnCancel.BackColor = objFormBasisForm.TEXT_FORCUS_BACK_COLOR
                Me.BtnCancel.BackFocus = objFormBasisForm.BUTTON_FORCUS_BACK_COLOR
                Me.BtnCancel.ForeFocusColor = objFormBasisForm.BUTTON_FORCUS_FORE_COLOR
            Else
                ' For an unrecognised owner, the form colours are copied and inverted for the
                ' calendar title, and days outside the shown month are drawn in red.
                Me.BackColor = frmOwner.BackColor
                Me.ForeColor = frmOwner.ForeColor
                Me.Calender.TitleBackColor = frmOwner.ForeColor
                Me.Calender.TitleForeColor = frmOwner.BackColor
                Me.Calender.TrailingForeColor = Color.Red
            End If
        End If
        ' The today marker uses the owner's NowDateTime when the owner provides one, and the
        ' system clock otherwise. The selection starts there and is replaced below only if the
        ' target's text parses as a date.
        Me.Calender.TodayDate = Date.Now
        If (objFormBasisAcceptBase IsNot Nothing) Then
            Me.Calender.TodayDate = objFormBasisAcceptBase.NowDateTime
        End If
        Me.Calender.SelectionStart = Me.Calender.TodayDate
        Me.Calender.SelectionEnd = Me.Calender.TodayDate
        Dim strSelectText As String = Nothing
        If (Me.mTextbox IsNot Nothing) Then
            ' This is an exact type match, so subclasses of ControlBasisTextboxDate skip the call.
            ' ActionLostFocus runs before the text is read and trimmed.
            If (Me.mTextbox.GetType() Is GetType(ControlBasisTextboxDate)) Then
                DirectCast(Me.mTextbox, ControlBasisTextboxDate).ActionLostFocus()
            End If
            strSelectText = Me.mTextbox.Text.Trim
        End If
        If (Me.mGridCell IsNot Nothing) Then
            ' A null cell value becomes an empty string, which is then passed through the same
            ' lost-focus normalisation a date control uses.
            strSelectText = String.Empty
            If (Me.mGridCell.Value IsNot Nothing) Then
                strSelectText = Me.mGridCell.Value.ToString
            End If
            If (AppGlobal.Format IsNot Nothing) Then
                strSelectText = AppGlobal.Format.ActionDateControlLostFocus(strSelectText)
            End If
        End If
        ' Nothing here means neither target exists. Text that does not parse leaves the selection
        ' on today.
        If (strSelectText IsNot Nothing) Then
            Dim dtmCompare As Date = Nothing
            If (AppGlobal.Format.TryParseDate(strSelectText, dtmCompare)) Then
                Me.Calender.SelectionStart = dtmCompare
                Me.Calender.SelectionEnd = dtmCompare
            End If
        End If
        ' BtnSet is enabled only when there is both an owner and a target; for example, the
        ' parameterless constructor yields False.
        Me.mEnabled = (frmOwner Is Nothing) = False
        If (Me.mEnabled) Then
            Me.mEnabled = ((Me.mTextbox Is Nothing) = False) Or ((Me.mGridCell Is Nothing) = False)
        End If
        Me.BtnSet.Enabled = Me.mEnabled
        ' Starts the double-click state machine in the idle state.
        Me.clearCalenderDoubleClick()
    End Sub

End Class
