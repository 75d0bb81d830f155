' Acts as a backdrop window that owns one content form at a time and tints itself with an
' accept-place color read from the database. Show decides from the content index and a system
' setting whether the backdrop appears or only the content form is shown. Both paths give the
' content form AppGlobal.BackRef as its owner. BackFlash alternates colors on TimFlash, and color
' requests made meanwhile are held in mFlashStackColor until endFlash applies them. Once no owned
' forms remain, TimCheckChild makes the form close itself, and FormClosed then opens a Menu.
Option Compare Text
Public Partial Class Background
    '================================================================================
    ' Field
    '================================================================================
    Public DisconnectedEX As Exception = Nothing
    ''' <summary>
    ''' Half-open range [500, 800) checked in Show: index 500 or 799 suppresses the backdrop, while
    ''' 800 does not.
    ''' </summary>
    Private INDEX_背景非表示対象範囲() As Integer = New Integer() {500, 800}
    ''' <summary>
    ''' Single indexes that also suppress the backdrop, checked only after the range test passes.
    ''' </summary>
    Private INDEX_背景非表示対象対象() As Integer = New Integer() {204}
    ''' <summary>
    ''' Indexes checkChangeView accepts for a user not enabled for them, but only when
    ''' AcceptChangeViewIgnoreLevel is set.
    ''' </summary>
    Private INDEX_CHANGEVIEW() As Integer = New Integer() {100, 400}
    Private mFormContentRef As FormBasisContents = Nothing
    ''' <summary>
    ''' Integer.MinValue means no index; showMenu is given it when there is no content form.
    ''' </summary>
    Private mFormIndex As Integer = Integer.MinValue
    Private mMenuShow As Boolean = False
    Private mMenuIndex As Integer = Integer.MinValue
    Private mIsForceShow As Boolean = False
    Private mConstituency As Constituency = Nothing
    Private mPrimarilyBackColor As Drawing.Color = SystemColors.Desktop
    Private mFlashStartColor As Drawing.Color = Drawing.Color.Empty
    Private mFlashCount As Integer = Integer.MinValue
    Private mFlashNowCount As Integer = Integer.MinValue
    ''' <summary>
    ''' Integer.MinValue here makes setFlashColor use the start color or its inverse instead of a
    ''' fixed color.
    ''' </summary>
    Private mFlashColor1 As Integer = Integer.MinValue
    Private mFlashColor2 As Integer = Integer.MinValue
    ''' <summary>
    ''' Latest color requested during a flash; endFlash applies it instead of mFlashStartColor.
    ''' </summary>
    Private mFlashStackColor As Drawing.Color = Drawing.Color.Empty


    '================================================================================
    '   コンストラクタ
    '================================================================================
    Public Sub New(ByRef frmContents As FormBasisContents, ByRef intIndex As Integer)
        Call MyBase.New()
        InitializeComponent()

        ' showFormContents uses AppGlobal.BackRef as the owner, so content forms are owned by the
        ' most recently constructed backdrop.
        AppGlobal.BackRef = Me

        mFormContentRef = frmContents
        mFormIndex = intIndex
        If mFormContentRef IsNot Nothing Then
            mFormContentRef.Index = intIndex
        End If
        Text = My.Resources.Title
        Icon = My.Resources.ExeIcon
        mConstituency = Nothing
        mIsForceShow = False
    End Sub


    '================================================================================
    '   メソッド
    '================================================================================
    Public Sub BackChange(ByRef intColor As Integer)
        ' Only 24-bit RGB values are accepted; anything outside 0 to &HFFFFFF is ignored.
        If (intColor < 0) Or (intColor > &HFFFFFF) Then
            Exit Sub
        End If
        ' &HFF000000 is the Integer -16777216, so adding e.g. &H00FF00 gives &HFF00FF00, which is
        ' opaque green for FromArgb.
        Call BackChange(Drawing.Color.FromArgb(&HFF000000 + intColor))
    End Sub

    Public Sub BackChange(ByRef colColor As Drawing.Color)
        If colColor.Equals(Drawing.Color.Empty) Then Exit Sub
        If TimFlash.Enabled Then
            mFlashStackColor = colColor
        Else
            BackColor = colColor
        End If
    End Sub

    Public Sub BackFlash(ByRef bytCount As Byte, ByRef intTime As Short, ByRef intColor1 As Integer, ByRef intColor2 As Integer, ByRef bolForce As Boolean)
        ' A zero count or zero interval does nothing.
        If (bytCount <= 0) Or (intTime <= 0) Then
            Exit Sub
        End If
        ' A hidden backdrop is flashed only when forced.
        If (Not bolForce) And (Not Visible) Then
            Exit Sub
        End If
        If TimFlash.Enabled Then
            ' Ending a running flash first restores its colors; otherwise mFlashStartColor would
            ' capture a flash color.
            Call endFlash()
        End If
        TimFlash.Enabled = False
        mFlashStackColor = Drawing.Color.Empty
        ' A forced flash shows the hidden form temporarily, and endFlash hides it again.
        If Not Visible Then
            mIsForceShow = True
            Call setPrimarilyColor()
            Visible = True
        End If
        mFlashStartColor = BackColor
        mFlashCount = bytCount
        mFlashNowCount = 0
        mFlashColor1 = intColor1
        mFlashColor2 = intColor2
        ' Count 0 selects color 1 and applies it immediately, before the first tick.
        Call setFlashColor()
        TimFlash.Interval = intTime
        TimFlash.Enabled = True
    End Sub

    Public Sub BackReset()
        If TimFlash.Enabled Then
            ' Queued like BackChange while a flash runs.
            mFlashStackColor = mPrimarilyBackColor
        Else
            BackColor = mPrimarilyBackColor
        End If
    End Sub

    Public Overloads Sub Show()
        Dim bolSetFormVisive As Boolean
        Dim intLoop As Integer

        ' Clears any forced-flash state so Form_Shown goes on to show the content.
        mIsForceShow = False

        Cursor = Cursors.WaitCursor
        bolSetFormVisive = True
        If mFormContentRef IsNot Nothing Then
            bolSetFormVisive = mFormIndex < INDEX_背景非表示対象範囲(0) Or mFormIndex >= INDEX_背景非表示対象範囲(1)
            If bolSetFormVisive Then
                For intLoop = 0 To INDEX_背景非表示対象対象.Length - 1
                    If mFormIndex = INDEX_背景非表示対象対象(intLoop) Then
                        bolSetFormVisive = False
                        Exit For
                    End If
                Next
            End If
            If bolSetFormVisive Then
                If AppGlobal.System IsNot Nothing Then
                    ' Even outside the excluded indexes, the system setting can switch the
                    ' backdrop off.
                    bolSetFormVisive = AppGlobal.System.AcceptUseBackground
                End If
            End If
        End If

        If Not bolSetFormVisive Then
            ' Without the backdrop the content is still shown, with its minimize box enabled
            ' because bolShowBG is False.
            Call Hide()
            Call showFormContents(mFormContentRef, mFormIndex, False)
            Exit Sub
        End If

        Call setPrimarilyColor()
        MyBase.Show()
    End Sub

    Public Sub ShowOtherContents(ByRef frmContents As FormBasisContents, ByRef intIndex As Integer)
        Dim boIsShow As Boolean

        If frmContents Is Nothing Then
            Exit Sub
        End If
        If mFormContentRef IsNot Nothing Then
            If frmContents.Equals(mFormContentRef) Then
                Exit Sub
            End If
        End If
        ' If the index is not permitted, the new form is disposed and the current content stays.
        If checkChangeView(intIndex) Then
            boIsShow = Visible
            Call showFormContents(frmContents, intIndex, boIsShow)
            ' Puts back the visibility captured before the new form was shown.
            visible = boIsShow
        Else
            If Not frmContents.IsDisposed Then
                Call frmContents.Dispose()
            End If
            frmContents = Nothing
            Exit Sub
        End If
        If mFormContentRef IsNot Nothing Then
            ' The old form's flag is set from whether the new form has IsMessageCreated, before it
            ' is closed and disposed.
            mFormContentRef.IsMessageDispose = (Not frmContents.IsMessageCreated)
            Call mFormContentRef.Close()
            If Not mFormContentRef.IsDisposed Then
                Call mFormContentRef.Dispose()
            End If
            mFormContentRef = Nothing
        End If
        mFormContentRef = frmContents
        mFormIndex = intIndex
        Call mFormContentRef.Activate()
        Call mFormContentRef.Focus()
    End Sub

    '================================================================================
    '   イベントプロシージャ
    '================================================================================
    Private Sub Form_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        Dim i As Integer

        ' Hands activation to the first visible owned form, so content stays in front of the
        ' backdrop.
        For i = 0 To OwnedForms.Length - 1
            If OwnedForms(i).Visible Then
                Call OwnedForms(i).Activate()
                Exit For
            End If
        Next
    End Sub

    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        TimFlash.Enabled = False
        TimFlash.Dispose()
        TimCheckChild.Enabled = False
        TimCheckChild.Dispose()
        ' Set by showMenu; closing the backdrop is how control returns to a Menu owned by
        ' AppGlobal.LoginRef.
        If mMenuShow Then
            Dim frmMenu As Menu = New Menu(mMenuIndex)
            Call frmMenu.Show(AppGlobal.LoginRef)
        End If
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        TimCheckChild.Enabled = False
        TimFlash.Enabled = False
        Text = My.Resources.Title
        Icon = My.Resources.ExeIcon
        Call showSubConnected()
    End Sub

    Private Sub Form_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' A form shown only for a forced flash launches neither content nor menu.
        If mIsForceShow Then
            Exit Sub
        End If
        ' DisconnectedEX is set by setPrimarilyColor when the database disconnects; the form then
        ' closes instead.
        If IsNothing(DisconnectedEX) Then
            If mFormContentRef IsNot Nothing Then
                Call showFormContents(mFormContentRef, mFormIndex, True)
            Else
                ' With no content form, the form closes and opens the menu with no index.
                Call showMenu(Integer.MinValue)
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub TimCheckChild_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimCheckChild.Tick
        ' Once every owned form has closed, the form returns to the menu with the last content
        ' index.
        If OwnedForms.Length < 1 Then
            Cursor = Cursors.WaitCursor
            Call showMenu(mFormIndex)
        End If
    End Sub

    Private Sub TimFlash_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimFlash.Tick
        mFlashNowCount += 1
        ' Example with bytCount 3: color 1 at start, color 2 at tick 1, color 1 at tick 2, restore
        ' at tick 3.
        If (mFlashNowCount >= mFlashCount) Then
            Call endFlash()
        Else
            Call setFlashColor()
        End If
    End Sub

    '================================================================================
    '   private モジュール
    '================================================================================
    Private Function checkChangeView(ByRef intIndex As Integer) As Boolean
        Dim boIsEnabled As Boolean

        boIsEnabled = AppGlobal.User.IsEnabled(intIndex)
        If ((Not boIsEnabled) AndAlso (AppGlobal.System IsNot Nothing)) Then
            If AppGlobal.System.AcceptChangeViewIgnoreLevel Then
                For intLoop As Integer = 0 To INDEX_CHANGEVIEW.Length - 1
                    ' Stops at the first match; with none, the result stays False.
                    boIsEnabled = (intIndex = INDEX_CHANGEVIEW(intLoop))
                    If boIsEnabled Then
                        Exit For
                    End If
                Next
            End If
        End If
        Return boIsEnabled
    End Function

    Private Sub endFlash()
        TimFlash.Enabled = False
        If mIsForceShow Then
            Me.Visible = False
            ' The backdrop hides after a forced flash but keeps watching its owned forms.
            TimCheckChild.Enabled = True
            mIsForceShow = False
        End If
        ' A color queued during the flash wins over the color from before the flash.
        If mFlashStackColor <> Drawing.Color.Empty Then
            BackColor = mFlashStackColor
        Else
            BackColor = mFlashStartColor
        End If
        mFlashStackColor = Drawing.Color.Empty
        mFlashStartColor = Drawing.Color.Empty
        mFlashCount = Integer.MinValue
        mFlashNowCount = 0
        mFlashColor1 = Integer.MinValue
        mFlashColor2 = Integer.MinValue
    End Sub

    Private Sub setPrimarilyColor()
        ' Defaults to the desktop color when there is no terminal or no accept-place code.
        mPrimarilyBackColor = SystemColors.Desktop
        If AppGlobal.Terminal IsNot Nothing Then
            If AppGlobal.Terminal.AcceptPlaceCode.Length > 0 Then
                ' Constituency data is loaded once and cached. A load error is recorded only if it
                ' is a disconnection, and the color lookup still runs afterward.
                If mConstituency Is Nothing Then
                    mConstituency = New Constituency
                    Try
                        Call mConstituency.GetData(AppGlobal.DB)
                    Catch oExcept As Exception
                        If AppGlobal.DB.IsDisconnected(oExcept) Then
                            DisconnectedEX = oExcept
                        End If
                    End Try
                End If
                mPrimarilyBackColor = mConstituency.GetAcceptPlaceColor(AppGlobal.Terminal.AcceptPlaceCode)
            End If
        End If
        BackColor = mPrimarilyBackColor
    End Sub

    Private Sub setFlashColor()
        Dim intIndex As Integer
        Dim intSelected As Integer

        ' Even counts select color 1 and odd counts select color 2.
        intIndex = mFlashNowCount Mod 2
        If intIndex = 0 Then
            intSelected = mFlashColor1
        Else
            intSelected = mFlashColor2
        End If
        ' An odd step with no color 2 shows the start color again.
        If (intIndex = 1 And intSelected = Integer.MinValue) Then
            BackColor = mFlashStartColor
        End If
        ' An even step with no color 1 inverts the start color, e.g. (30, 144, 255) becomes (225,
        ' 111, 0).
        If (intIndex = 0 And intSelected = Integer.MinValue) Then
            Dim bytR, bytG, bytB As Byte
            bytR = mFlashStartColor.R
            bytG = mFlashStartColor.G
            bytB = mFlashStartColor.B
            bytR = 255 - bytR
            bytG = 255 - bytG
            bytB = 255 - bytB
            BackColor = Drawing.Color.FromArgb(255, bytR, bytG, bytB)
        End If
        ' Integer.MinValue fails this test, so only one branch sets the color; other out-of-range
        ' values leave it unchanged.
        If (intSelected >= 0 And intSelected <= &HFFFFFF) Then
            BackColor = Drawing.Color.FromArgb(&HFF000000 + intSelected)
        End If
    End Sub

    '================================================================================
    '   private
    '================================================================================
    Public Sub showFormContents(ByRef frmContents As FormBasisContents, ByRef intIndex As Integer, ByRef bolShowBG As Boolean)
        frmContents.Index = intIndex
        ' A minimize box is offered only when no backdrop is behind the form.
        frmContents.MinimizeBox = Not bolShowBG
        Call frmContents.Show(AppGlobal.BackRef)
        ' Processes pending messages so the new form is displayed before it is activated.
        My.Application.DoEvents()
        Call frmContents.Activate()
        Call frmContents.Focus()
        Cursor = Cursors.Default
        ' From now on, the closing of all owned forms sends the user back to the menu.
        TimCheckChild.Enabled = True
    End Sub

    Private Sub showMenu(ByRef intIndex As Integer)
        ' Form_FormClosed reads these fields after Close to open the menu.
        mMenuShow = True
        mMenuIndex = intIndex
        Call Me.Close()
    End Sub

    Private Sub showSubConnected()
        ' When MainSub is 1, the same setting message is shown top-left and top-right, the right
        ' label placed so its right edge meets the form width.
        If AppGlobal.DB.MainSub = 1 Then
            Dim strMessage As String

            strMessage = AppGlobal.DB.GetSettingSubConnectingShowing
            With LblSubConnectedL
                .Top = 0
                .Left = 0
                .Text = strMessage
                .Visible = True
            End With
            With LblSubConnectedR
                .Top = 0
                .Left = Me.Width - .Width
                .Text = strMessage
                .Visible = True
            End With
        End If
    End Sub
End Class
