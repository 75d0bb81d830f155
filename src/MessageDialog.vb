' A modal message box built on a form. Callers set a message, an optional smaller second text, an
' optional read-only details box, an icon, a sound and button options, then call one of the Show
' overloads. Each overload stores its arguments in the fields and ends in the parameterless Show,
' which measures the texts, computes the drawing rectangles, sizes the window, places the OK and
' Cancel buttons and blocks in ShowDialog. OnPaint draws into the rectangles Show computed, and
' OnShown plays the sound and sets focus. A button, F1/F12 or a Control+letter shortcut stores the
' chosen result in ResultMessage and closes the form; ShowQuestion turns that result into a
' Boolean.
Option Compare Text

Partial Public Class MessageDialog

    ''' <summary>
    ''' Message content that Show reads for layout and OnPaint reads for drawing; Show sets the
    ''' icon, text, source and details back to Nothing after the dialog closes when mMessageClear is
    ''' True.
    ''' </summary>
    Private mMessageIcon As Icon = Nothing
    Private mMessageText As String = Nothing
    Private mMessageSource As String = Nothing
    ''' <summary>
    ''' When False, Show neither measures nor draws the source text, even if one is set.
    ''' </summary>
    Private mMessageSourceVisible As Boolean = True
    Private mMessageClear As Boolean = True

    Private mMessageDetails As String = Nothing

    ''' <summary>
    ''' Passed to MessageEffector.PlaySound from OnShown each time the form appears.
    ''' </summary>
    Private mSoundKind As SoundKind = SoundKind.NONE
    Private mSoundLocation As String = String.Empty

    Private mCancelVisible As Boolean = False
    ''' <summary>
    ''' Decides which button gets TabIndex 0 in Show, and OnShown focuses the button with TabIndex
    ''' 0.
    ''' </summary>
    Private mFocusSetOk As Boolean = True

    ''' <summary>
    ''' actionButtonClick copies mResultOK or mResultCancel into mResultMessage. Show resets
    ''' mResultMessage to None before displaying, so it stays None if the form closes without a
    ''' button action.
    ''' </summary>
    Private mResultOK As DialogResult = DialogResult.OK
    Private mResultCancel As DialogResult = DialogResult.Cancel
    Private mResultMessage As DialogResult = DialogResult.None

    ''' <summary>
    ''' True lets the Click event (mouse, Enter or Space) act on a button; False limits buttons to
    ''' MouseClick, so keyboard activation of a focused button does nothing.
    ''' </summary>
    Private mEnterClick As Boolean = True

    ''' <summary>
    ''' Set by Show and consumed by OnPaint; a rectangle with zero width or height is not drawn.
    ''' </summary>
    Private mDrawAreaText As RectangleF = Nothing
    Private mDrawAreaSource As RectangleF = Nothing

    Private mFontButton As Font = Nothing
    ''' <summary>
    ''' Smaller font used by setButtonObject when the label carries a key suffix such as "(F1)".
    ''' </summary>
    Private mFontButtonKey As Font = Nothing
    ''' <summary>
    ''' Recreated on every Show and disposed on the next one; OnPaint depends on Show having built
    ''' them.
    ''' </summary>
    Private mFontText As Font = Nothing
    Private mFontSource As Font = Nothing
    Private mTextBrush As Brush = Nothing

    ''' <summary>
    ''' Letter keys that trigger OK and Cancel in OnKeyDown when Control alone is held.
    ''' SetButtonForQuestion switches them to Y and N, and SetButtonDefault switches them back to O
    ''' and C.
    ''' </summary>
    Private mKeyTextButtonOK As Global.System.Windows.Forms.Keys = BUTTON_KEY_TEXT_OK
    Private mKeyTextButtonCancel As Global.System.Windows.Forms.Keys = BUTTON_KEY_TEXT_CANCEL

    ''' <summary>
    ''' Gap in pixels around the window edge and between the icon, text areas and details box.
    ''' </summary>
    Private Const INNER_MAGIN As Integer = 8

    ''' <summary>
    ''' Wrap width for measured text. Without an icon the text wraps at 600 - 16 = 584 pixels.
    ''' </summary>
    Private Const INNER_LIMIT_WIDTH As Integer = 600
    Private Const INNER_LIMIT_HEIGHT As Integer = 550

    Private Const BUTTON_WIDTH As Integer = 100
    Private Const BUTTON_HEIGHT As Integer = 28
    Private Const BUTTON_FONT_SIZE As Integer = 12
    Private Const BUTTON_FONT_SIZE_KEY As Integer = 10
    ''' <summary>
    ''' BUTTON_MAGIN is both the gap between the two buttons and the extra height reserved above the
    ''' button row. BUTTON_MAGIN_MAX caps the gap when Show spreads the buttons across a wide
    ''' dialog.
    ''' </summary>
    Private Const BUTTON_MAGIN As Integer = 32
    Private Const BUTTON_MAGIN_MAX As Integer = 100

    Private Const BUTTON_TEXT_OK As String = "OK"
    Private Const BUTTON_TEXT_CANCEL As String = "キャンセル"
    Private Const BUTTON_TEXT_YES As String = "はい"
    Private Const BUTTON_TEXT_NO As String = "いいえ"

    ''' <summary>
    ''' F1 and F12 trigger OK and Cancel in every mode, and setButtonObject shows them in the labels
    ''' when tab stops are off.
    ''' </summary>
    Private Const BUTTON_KEY_FIX_OK As Global.System.Windows.Forms.Keys = Keys.F1
    Private Const BUTTON_KEY_FIX_CANCEL As Global.System.Windows.Forms.Keys = Keys.F12
    Private Const BUTTON_KEY_TEXT_OK As Global.System.Windows.Forms.Keys = Keys.O
    Private Const BUTTON_KEY_TEXT_CANCEL As Global.System.Windows.Forms.Keys = Keys.C
    Private Const BUTTON_KEY_TEXT_YES As Global.System.Windows.Forms.Keys = Keys.Y
    Private Const BUTTON_KEY_TEXT_NO As Global.System.Windows.Forms.Keys = Keys.N

    ''' <summary>
    ''' Initial size of the details box. Show later widens it to the dialog's inner width.
    ''' </summary>
    Private Const DETAILS_WIDTH As Integer = 400
    Private Const DETAILS_HEIGHT As Integer = 200


    Public Sub New()

        MyBase.New()

        ' 12 pt base font; Show clones it for the message text and derives the source font from it
        ' at one point smaller.
        Me.Font = New Font(Me.Font.FontFamily, 12, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))

        Me.Icon = Nothing
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ControlBox = False
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

        Me.ShowIcon = False
        Me.ShowInTaskbar = False

        Me.Text = My.Application.Info.Title
        ' Lets OnKeyDown see F1, F12 and the Control shortcuts before the focused button handles
        ' them.
        Me.KeyPreview = True

        mFontButton = New Font(Me.Font.FontFamily, BUTTON_FONT_SIZE, FontStyle.Regular)
        mFontButtonKey = New Font(Me.Font.FontFamily, BUTTON_FONT_SIZE_KEY, FontStyle.Regular)

        ButtonOK = New ControlBasisButton()
        ButtonOK.Name = "ButtonOK"
        ButtonOK.Text = BUTTON_TEXT_OK
        ButtonOK.Font = mFontButton
        ButtonOK.Size = New Size(BUTTON_WIDTH, BUTTON_HEIGHT)
        ButtonOK.BackgroundImageLayout = ImageLayout.Stretch
        ButtonOK.TabIndex = 0
        Me.Controls.Add(ButtonOK)

        ButtonCancel = New ControlBasisButton()
        ButtonCancel.Name = "ButtonCancel"
        ButtonCancel.Text = BUTTON_TEXT_CANCEL
        ButtonCancel.Font = ButtonOK.Font
        ButtonCancel.Size = ButtonOK.Size
        ButtonCancel.BackgroundImageLayout = ImageLayout.Stretch
        ButtonCancel.TabIndex = ButtonOK.TabIndex + 1
        ' Hidden until Show applies mCancelVisible.
        ButtonCancel.Visible = False
        Me.Controls.Add(ButtonCancel)

        mKeyTextButtonOK = BUTTON_KEY_TEXT_OK
        mKeyTextButtonCancel = BUTTON_KEY_TEXT_CANCEL

        ' Both events go to handlers that each act under only one value of mEnterClick, so a mouse
        ' click, which raises both events, acts once.
        AddHandler ButtonOK.Click, AddressOf onButtonClick
        AddHandler ButtonCancel.Click, AddressOf onButtonClick

        AddHandler ButtonOK.MouseClick, AddressOf onButtonMouseClick
        AddHandler ButtonCancel.MouseClick, AddressOf onButtonMouseClick
    End Sub

    ''' <summary>
    ''' The style properties write to both buttons but read only from ButtonOK.
    ''' </summary>
    Public Property ButtonBackColor() As System.Drawing.Color
        Get
            Return ButtonOK.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ButtonOK.BackColor = value
            ButtonCancel.BackColor = value
        End Set
    End Property

    Public Property ButtonBackImage() As System.Drawing.Image
        Get
            Return ButtonOK.BackgroundImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            ButtonOK.BackgroundImage = value
            ButtonCancel.BackgroundImage = value
        End Set
    End Property

    Public Property ButtonForeColor() As System.Drawing.Color
        Get
            Return ButtonOK.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ButtonOK.ForeColor = value
            ButtonCancel.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Focus styles; SetFormColor makes them equal to the normal styles, so focus does not change
    ''' the button's look.
    ''' </summary>
    Public Property ButtonFocusBackColor() As System.Drawing.Color
        Get
            Return ButtonOK.BackFocus
        End Get
        Set(ByVal value As System.Drawing.Color)
            ButtonOK.BackFocus = value
            ButtonCancel.BackFocus = value
        End Set
    End Property

    Public Property ButtonFocusBackImage() As System.Drawing.Image
        Get
            Return ButtonOK.BackFocusImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            ButtonOK.BackFocusImage = value
            ButtonCancel.BackFocusImage = value
        End Set
    End Property

    Public Property ButtonFocusForeColor() As System.Drawing.Color
        Get
            Return ButtonOK.ForeFocusColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ButtonOK.ForeFocusColor = value
            ButtonCancel.ForeFocusColor = value
        End Set
    End Property

    Public Property MessageClear() As Boolean
        Get
            Return mMessageClear
        End Get
        Set(ByVal value As Boolean)
            mMessageClear = value
        End Set
    End Property

    ''' <summary>
    ''' Hiding Cancel forces mFocusSetOk to True, so a hidden Cancel never gets TabIndex 0. Showing
    ''' it leaves the focus choice unchanged.
    ''' </summary>
    Public Property CancelVisible() As Boolean
        Get
            Return mCancelVisible
        End Get
        Set(ByVal value As Boolean)
            mCancelVisible = value
            If value = False Then
                mFocusSetOk = True
            End If
        End Set
    End Property

    Public Property EnterClick() As Boolean
        Get
            Return mEnterClick
        End Get
        Set(ByVal value As Boolean)
            mEnterClick = value
        End Set
    End Property

    Public Property FocusSetOk() As Boolean
        Get
            Return mFocusSetOk
        End Get
        Set(ByVal value As Boolean)
            mFocusSetOk = value
        End Set
    End Property

    Public Property MessageDetails() As String
        Get
            Return mMessageDetails
        End Get
        Set(ByVal value As String)
            mMessageDetails = value
        End Set
    End Property

    Public Property MessageIcon() As Icon
        Get
            Return mMessageIcon
        End Get
        Set(ByVal value As Icon)
            mMessageIcon = value
        End Set
    End Property

    ''' <summary>
    ''' "↓" in the value becomes CRLF, so callers can embed line breaks. Nothing is stored as
    ''' Nothing.
    ''' </summary>
    Public Property MessageSource() As String
        Get
            Return mMessageSource
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mMessageSource = value
            Else
                mMessageSource = value.Replace("↓", ControlChars.CrLf)
            End If
        End Set
    End Property

    Public Property MessageSourceVisible() As Boolean
        Get
            Return mMessageSourceVisible
        End Get
        Set(ByVal value As Boolean)
            mMessageSourceVisible = value
        End Set
    End Property

    Public Property MessageText() As String
        Get
            Return mMessageText
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                mMessageText = value
            Else
                mMessageText = value.Replace("↓", ControlChars.CrLf)
            End If
        End Set
    End Property

    Public Property ResultButtonCancel() As DialogResult
        Get
            Return mResultCancel
        End Get
        Set(ByVal value As DialogResult)
            mResultCancel = value
        End Set
    End Property

    Public Property ResultButtonOK() As DialogResult
        Get
            Return mResultOK
        End Get
        Set(ByVal value As DialogResult)
            mResultOK = value
        End Set
    End Property

    ''' <summary>
    ''' Read after Show returns; it holds the result of the last display.
    ''' </summary>
    Public ReadOnly Property ResultMessage() As DialogResult
        Get
            Return mResultMessage
        End Get
    End Property

    Public Property SoundKind() As SoundKind
        Get
            Return mSoundKind
        End Get
        Set(ByVal value As SoundKind)
            mSoundKind = value
        End Set
    End Property

    Public Property SoundLocation() As String
        Get
            Return mSoundLocation
        End Get
        Set(ByVal value As String)
            mSoundLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Restores the "OK"/"キャンセル" labels and Ctrl+O/Ctrl+C. Passing False also restores the normal
    ''' font and the tab stops.
    ''' </summary>
    Public Sub SetButtonDefault()

        SetButtonDefault(False)
    End Sub

    ''' <summary>
    ''' With bolNoFocus True, both buttons lose TabStop and show their function key, for example
    ''' "OK(F1)".
    ''' </summary>
    Public Sub SetButtonDefault(ByRef bolNoFocus As Boolean)

        setButtonObject(ButtonOK, BUTTON_TEXT_OK, BUTTON_KEY_FIX_OK, bolNoFocus)
        setButtonObject(ButtonCancel, BUTTON_TEXT_CANCEL, BUTTON_KEY_FIX_CANCEL, bolNoFocus)

        mKeyTextButtonOK = BUTTON_KEY_TEXT_OK
        mKeyTextButtonCancel = BUTTON_KEY_TEXT_CANCEL
    End Sub

    Public Sub SetButtonForQuestion()

        SetButtonForQuestion(False)
    End Sub

    ''' <summary>
    ''' Yes/No labels with Ctrl+Y/Ctrl+N. F1/F12 still apply; with bolNoFocus the labels read like
    ''' "はい(F1)".
    ''' </summary>
    Public Sub SetButtonForQuestion(ByRef bolNoFocus As Boolean)

        setButtonObject(ButtonOK, BUTTON_TEXT_YES, BUTTON_KEY_FIX_OK, bolNoFocus)
        setButtonObject(ButtonCancel, BUTTON_TEXT_NO, BUTTON_KEY_FIX_CANCEL, bolNoFocus)

        mKeyTextButtonOK = BUTTON_KEY_TEXT_YES
        mKeyTextButtonCancel = BUTTON_KEY_TEXT_NO
    End Sub

    ''' <summary>
    ''' Colors the dialog from frmOwner. A FormBasisAcceptBase owner supplies theme colors for the
    ''' form and buttons; any other owner, or none, gives buttons the form's own colors. Button
    ''' images are cleared in every case.
    ''' </summary>
    Public Sub SetFormColor(ByRef frmOwner As System.Windows.Forms.Form)

        Dim bolUseFrm As Boolean

        bolUseFrm = False
        ' With no owner the form keeps its current colors, and the block below copies them to the
        ' buttons.
        If frmOwner Is Nothing Then
        Else
            Me.BackColor = frmOwner.BackColor
            Me.ForeColor = frmOwner.ForeColor
            If TypeOf (frmOwner) Is FormBasisAcceptBase Then
                With CType(frmOwner, FormBasisAcceptBase)
                    Me.BackColor = .ThemaSubBackColor
                    Me.ForeColor = Drawing.Color.Black
                    Me.ButtonBackColor = .ThemaColor
                    Me.ButtonForeColor = .ThemaForeStrongColor
                    Me.ButtonFocusBackColor = Me.ButtonBackColor
                    Me.ButtonFocusForeColor = Me.ButtonForeColor
                End With
                bolUseFrm = True
            End If
        End If

        If bolUseFrm = False Then
            Me.ButtonBackColor = Me.BackColor
            Me.ButtonForeColor = Me.ForeColor
            Me.ButtonFocusBackColor = Me.ButtonBackColor
            Me.ButtonFocusForeColor = Me.ButtonForeColor
        End If

        Me.ButtonBackImage = Nothing
        Me.ButtonFocusBackImage = Nothing
    End Sub

    ''' <summary>
    ''' Replaces Form.Show with a modal display that lays out the dialog from the message fields.
    ''' The window size is computed from measured text rather than set by the caller.
    ''' </summary>
    Overloads Sub Show()
        Dim intWidthAll As Integer
        Dim intHeightAll As Integer

        Dim intWidthOut As Integer
        Dim intHeightOut As Integer
        Dim objGraphics As Graphics
        Dim sizeArea As SizeF
        Dim sizeSource As SizeF
        Dim intTextWidth As Integer

        Dim intButtonAreaWidth As Integer
        Dim rectDetails As Rectangle
        Dim intDeltaHeight As Integer

        ' Reset before the disposed check, so a disposed instance reports None.
        mResultMessage = DialogResult.None

        If Me.IsDisposed = True Then
            Exit Sub
        End If

        ' Release resources from the previous display before building new ones.
        If mFontText Is Nothing Then
        Else
            mFontText.Dispose()
            mFontText = Nothing
        End If

        If mFontSource Is Nothing Then
        Else
            mFontSource.Dispose()
            mFontSource = Nothing
        End If

        If mTextBrush Is Nothing Then
        Else
            mTextBrush.Dispose()
            mTextBrush = Nothing
        End If

        ' Rebuilt from the current Font and ForeColor each time, so changes made between calls
        ' take effect.
        mFontText = CType(Me.Font.Clone, Font)
        mFontSource = New Font(mFontText.FontFamily, mFontText.Size - 1, mFontText.Style, GraphicsUnit.Point, CType(128, Byte))
        mTextBrush = New SolidBrush(Me.ForeColor)

        '大きさ格納
        intWidthAll = Me.Width
        intHeightAll = Me.Height

        '余白用区画取得
        intWidthOut = intWidthAll - Me.ClientRectangle.Width
        intHeightOut = intHeightAll - Me.ClientRectangle.Height

        '計算用オブジェクト
        objGraphics = Me.CreateGraphics

        'メッセージ用エリアの横幅確定
        intTextWidth = 0
        If mMessageIcon Is Nothing Then
            intTextWidth = INNER_LIMIT_WIDTH - INNER_MAGIN * 2
        Else
            intTextWidth = INNER_LIMIT_WIDTH - mMessageIcon.Width - INNER_MAGIN * 3
        End If

        'メッセージ文字領域のサイズを決定
        sizeArea = New SizeF()
        If String.IsNullOrEmpty(mMessageText) Then
        Else
            sizeArea = objGraphics.MeasureString(mMessageText, mFontText, intTextWidth)
        End If

        'ソース文字領域のサイズを決定
        sizeSource = New SizeF()
        ' Source text is measured only when present and visible.
        If String.IsNullOrEmpty(mMessageSource) OrElse mMessageSourceVisible = False Then
        Else
            ' When message text exists, the source sits below it starting at the left margin
            ' rather than beside the icon, so its wrap width goes back to the full 584.
            If sizeArea = Nothing Then
            Else
                If mMessageIcon Is Nothing Then
                Else
                    intTextWidth = INNER_LIMIT_WIDTH - INNER_MAGIN * 2
                End If
            End If
            sizeSource = objGraphics.MeasureString(mMessageSource, mFontSource, intTextWidth)
        End If

        '解放
        objGraphics.Dispose()
        objGraphics = Nothing

        If sizeArea = Nothing Then
            sizeArea = New Size(0, 0)
        End If
        If sizeSource = Nothing Then
            sizeSource = New Size(0, 0)
        End If

        'メッセージ用エリアの配置確定
        mDrawAreaText.Width = sizeArea.Width
        mDrawAreaText.Height = sizeArea.Height
        mDrawAreaText.X = INNER_MAGIN
        mDrawAreaText.Y = INNER_MAGIN
        If mMessageIcon Is Nothing Then
        Else
            mDrawAreaText.X = mDrawAreaText.X + mMessageIcon.Width + INNER_MAGIN
            ' If the icon is taller than the text, the text is centred against the icon. For an
            ' icon 32 high and text 20 high: delta 6, Y 14, height 26, so the text area ends at
            ' 40, level with the icon's bottom edge.
            If sizeArea.Height > 0 Then
                If mMessageIcon.Height > sizeArea.Height Then
                    intDeltaHeight = CInt((mMessageIcon.Height - mDrawAreaText.Height) / 2)
                    mDrawAreaText.Y = mDrawAreaText.Y + intDeltaHeight
                    mDrawAreaText.Height = CType(mMessageIcon.Height - intDeltaHeight, Single)
                End If
            End If
        End If

        'ソース用エリアの配置確定
        mDrawAreaSource.Width = sizeSource.Width
        mDrawAreaSource.Height = sizeSource.Height
        ' The source goes one margin below the text. With no text, the source takes the text's
        ' place and gets the same centring against the icon.
        If sizeArea.Height > 0 Then
            mDrawAreaSource.X = INNER_MAGIN
            mDrawAreaSource.Y = mDrawAreaText.Y + mDrawAreaText.Height + INNER_MAGIN
        Else
            If mMessageIcon Is Nothing Then
                mDrawAreaSource.X = INNER_MAGIN
                mDrawAreaSource.Y = INNER_MAGIN
            Else
                mDrawAreaSource.X = INNER_MAGIN + mMessageIcon.Width + INNER_MAGIN
                mDrawAreaSource.Y = INNER_MAGIN
                If sizeSource.Height > 0 Then
                    If mMessageIcon.Height > sizeSource.Height Then
                        intDeltaHeight = CInt((mMessageIcon.Height - mDrawAreaSource.Height) / 2)
                        mDrawAreaSource.Y = mDrawAreaSource.Y + intDeltaHeight
                        mDrawAreaSource.Height = CType(mMessageIcon.Height - intDeltaHeight, Single)
                    End If
                End If
            End If
        End If

        '詳細箇所の配置確定
        rectDetails = New Rectangle()
        rectDetails.X = INNER_MAGIN
        rectDetails.Y = CInt(mDrawAreaSource.Y + mDrawAreaSource.Height) + INNER_MAGIN
        ' When a box is created, its real bounds (400 by 200 at that point) replace the empty
        ' rectangle.
        If createTextDetails(mMessageDetails, rectDetails) Then
            rectDetails = Me.TextDetails.Bounds
        End If

        'ボタン配置のための領域の縦・横サイズ確定
        intButtonAreaWidth = ButtonOK.Width
        If mCancelVisible Then
            intButtonAreaWidth = intButtonAreaWidth + BUTTON_MAGIN + ButtonCancel.Width
        Else
        End If

        ' The content width is the widest of the button row, the text, the source and the details
        ' box, plus margins on both sides.
        intWidthAll = INNER_MAGIN + intButtonAreaWidth
        intWidthAll = Math.Max(intWidthAll, CInt(mDrawAreaText.X + mDrawAreaText.Width))
        intWidthAll = Math.Max(intWidthAll, CInt(mDrawAreaSource.X + mDrawAreaSource.Width))
        intWidthAll = Math.Max(intWidthAll, rectDetails.X + rectDetails.Width)
        intWidthAll = intWidthAll + INNER_MAGIN

        ' The height adds the button height plus BUTTON_MAGIN after the details bottom and a
        ' margin. Because the buttons are placed 8 above the bottom, they sit 32 pixels below the
        ' details area.
        intHeightAll = rectDetails.Top + rectDetails.Height + INNER_MAGIN
        intHeightAll = intHeightAll + (ButtonOK.Height + BUTTON_MAGIN)

        ' Width and Height are outer sizes, so the frame measured earlier is added back.
        Me.Width = intWidthAll + intWidthOut
        Me.Height = intHeightAll + intHeightOut


        ' Stretches the details box to the inner width minus margins. Since the content width
        ' already includes its 400 pixels plus both margins, the box never shrinks.
        If rectDetails.Width > 0 And rectDetails.Height > 0 Then
            Me.TextDetails.Width = Me.Width - intWidthOut - rectDetails.X * 2
        End If

        ' With Cancel shown in a wider dialog, the buttons spread to the content width minus 16,
        ' capped at 300. For a content width of 400 the row is 300 wide: OK at left 50, Cancel at
        ' left 250.
        If intButtonAreaWidth < intWidthAll AndAlso mCancelVisible Then
            intButtonAreaWidth = intWidthAll - 16
            If intButtonAreaWidth > ButtonOK.Width + BUTTON_MAGIN_MAX + ButtonCancel.Width Then
                intButtonAreaWidth = ButtonOK.Width + BUTTON_MAGIN_MAX + ButtonCancel.Width
            Else
            End If
        Else
        End If

        ' OK is centred within the row and Cancel is right-aligned in it; with OK alone the row is
        ' just OK's width, so OK is centred.
        ButtonOK.Left = (intWidthAll - intButtonAreaWidth) \ 2
        ButtonOK.Top = intHeightAll - INNER_MAGIN - ButtonOK.Height
        ButtonCancel.Left = CInt(ButtonOK.Left + intButtonAreaWidth - ButtonCancel.Width)
        ButtonCancel.Top = ButtonOK.Top

        ButtonOK.Visible = True
        ButtonCancel.Visible = mCancelVisible

        ' Tab order decides which button OnShown focuses.
        If mFocusSetOk Then
            ButtonOK.TabIndex = 0
            ButtonCancel.TabIndex = 1
        Else
            ButtonCancel.TabIndex = 0
            ButtonOK.TabIndex = 1
        End If

        'フォーム中央に表示
        If Owner Is Nothing Then
            Me.CenterToScreen()
        Else
            Me.CenterToParent()
        End If
        ' Blocks until actionButtonClick calls Close; the result is read from ResultMessage, not
        ' from the return value.
        MyBase.ShowDialog(Me.Owner)

        ' Clearing here keeps one instance from showing stale content next time. Sound, title and
        ' button settings are kept.
        If mMessageClear Then
            mMessageIcon = Nothing
            mMessageText = Nothing
            mMessageSource = Nothing
            mMessageDetails = Nothing
        End If
    End Sub

    Overloads Sub Show(ByVal frmOwner As System.Windows.Forms.Form)

        Me.Owner = frmOwner

        Me.Show()
    End Sub

    ''' <summary>
    ''' Text-only overload: it clears source and icon, so content left from a display with
    ''' MessageClear off cannot reappear.
    ''' </summary>
    Overloads Sub Show(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String)

        Me.Owner = frmOwner
        Me.MessageText = strMsgText
        Me.MessageSource = Nothing
        Me.MessageSourceVisible = False
        Me.MessageIcon = Nothing

        Me.Show()
    End Sub

    Overloads Sub Show(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef icoIcon As System.Drawing.Icon)

        Me.Owner = frmOwner
        Me.MessageText = strMsgText
        Me.MessageSource = Nothing
        Me.MessageSourceVisible = False
        Me.MessageIcon = icoIcon

        Me.Show()
    End Sub

    Overloads Sub Show(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef strMsgSource As String)

        Me.Owner = frmOwner
        Me.MessageText = strMsgText
        Me.MessageSource = strMsgSource
        Me.MessageSourceVisible = True
        Me.MessageIcon = Nothing

        Me.Show()
    End Sub

    Overloads Sub Show(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef strMsgSource As String, ByRef icoIcon As System.Drawing.Icon)

        Me.Owner = frmOwner
        Me.MessageText = strMsgText
        Me.MessageSource = strMsgSource
        Me.MessageSourceVisible = True
        Me.MessageIcon = icoIcon

        Me.Show()
    End Sub

    ''' <summary>
    ''' bolFocusCancel is inverted into FocusSetOk. It has effect only when bolCancelShow is True,
    ''' because hiding Cancel forces OK focus.
    ''' </summary>
    Overloads Sub Show(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef strMsgSource As String, ByRef bolCancelShow As Boolean, ByRef bolFocusCancel As Boolean, ByRef icoIcon As System.Drawing.Icon)

        Me.Owner = frmOwner
        Me.MessageText = strMsgText
        Me.MessageSource = strMsgSource
        Me.MessageSourceVisible = True
        Me.MessageIcon = icoIcon
        Me.CancelVisible = bolCancelShow
        Me.FocusSetOk = Not bolFocusCancel

        Me.Show()
    End Sub

    Overloads Sub Show(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef strMsgSource As String, ByRef strTitle As String, ByRef bolCancelShow As Boolean, ByRef bolFocusCancel As Boolean, ByRef icoIcon As System.Drawing.Icon)

        Me.Owner = frmOwner
        Me.Text = strTitle
        Me.MessageText = strMsgText
        Me.MessageSource = strMsgSource
        Me.MessageSourceVisible = True
        Me.MessageIcon = icoIcon
        Me.CancelVisible = bolCancelShow
        Me.FocusSetOk = Not bolFocusCancel

        Me.Show()
    End Sub

    ''' <summary>
    ''' Routes to the custom Show so the layout always runs. No DialogResult is returned; callers
    ''' read ResultMessage.
    ''' </summary>
    Overloads Sub ShowDialog()

        Me.Show()
    End Sub

    Overloads Sub ShowDialog(ByVal frmOwner As System.Windows.Forms.Form)

        Me.Owner = frmOwner
        Me.Show()
    End Sub

    Public Sub ShowInformation(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String)

        Me.ShowInformation(frmOwner, strMsgText, Nothing)
    End Sub

    ''' <summary>
    ''' An information box with only OK, the asterisk icon and the asterisk sound.
    ''' </summary>
    Public Sub ShowInformation(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef strTitle As String)

        Me.SetFormColor(frmOwner)

        Me.MessageClear = True

        ' This also forces OK to take focus.
        Me.CancelVisible = False

        ' The title comes from the owner's text, falls back to the system name when there is no
        ' owner or the owner's text is blank, and is overridden by any non-empty strTitle.
        If frmOwner Is Nothing Then
            Me.Text = FormBasis.getSystemName()
        Else
            If TypeOf (frmOwner) Is FormBasis Then
                Me.Text = CType(frmOwner, FormBasis).Text
            Else
                Me.Text = frmOwner.Text
            End If
            If Me.Text.Trim.Length < 1 Then
                Me.Text = FormBasis.getSystemName()
            End If
        End If
        If strTitle Is Nothing OrElse strTitle.Length <= 0 Then
        Else
            Me.Text = strTitle
        End If
        Me.MessageText = strMsgText
        Me.MessageSourceVisible = False
        Me.MessageIcon = SystemIcons.Asterisk

        Me.SoundKind = SoundKind.SYSTEM_ASTERISK

        Me.Owner = frmOwner

        Me.Show()
    End Sub

    ''' <summary>
    ''' Every ShowQuestion overload ends in the seven-argument version, with a Nothing title, no
    ''' details, the question icon or focus on the buttons where not given.
    ''' </summary>
    Public Function ShowQuestion(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef bolFocusOK As Boolean, ByRef strDetails As String) As Boolean

        Return Me.ShowQuestion(frmOwner, strMsgText, Nothing, bolFocusOK, MessageIconKind.SYS_QUESTION, False, strDetails)
    End Function

    Public Function ShowQuestion(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef bolFocusOK As Boolean) As Boolean

        Return Me.ShowQuestion(frmOwner, strMsgText, bolFocusOK, MessageIconKind.SYS_QUESTION)
    End Function

    Public Function ShowQuestion(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef bolFocusOK As Boolean, ByVal icoKind As MessageIconKind) As Boolean

        Return Me.ShowQuestion(frmOwner, strMsgText, bolFocusOK, icoKind, False)
    End Function

    Public Function ShowQuestion(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef bolFocusOK As Boolean, ByVal bolNonFocus As Boolean) As Boolean

        Return Me.ShowQuestion(frmOwner, strMsgText, Nothing, bolFocusOK, MessageIconKind.SYS_QUESTION, bolNonFocus)
    End Function

    Public Function ShowQuestion(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef bolFocusOK As Boolean, ByRef icoKind As MessageIconKind, ByRef bolNonFocus As Boolean) As Boolean

        Return Me.ShowQuestion(frmOwner, strMsgText, Nothing, bolFocusOK, icoKind, bolNonFocus)
    End Function

    Public Function ShowQuestion(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef strTitle As String, ByRef bolFocusOK As Boolean, ByRef icoKind As MessageIconKind, ByRef bolNonFocus As Boolean) As Boolean

        Return Me.ShowQuestion(frmOwner, strMsgText, strTitle, bolFocusOK, icoKind, bolNonFocus, Nothing)
    End Function

    ''' <summary>
    ''' Shows a Yes/No box and returns True only when the Yes (OK) button, F1 or Ctrl+Y was used.
    ''' Any other close returns False.
    ''' </summary>
    Public Function ShowQuestion(ByVal frmOwner As System.Windows.Forms.Form, ByRef strMsgText As String, ByRef strTitle As String, ByRef bolFocusOK As Boolean, ByRef icoKind As MessageIconKind, ByRef bolNonFocus As Boolean, ByRef strDetails As String) As Boolean

        Me.SetFormColor(frmOwner)

        Me.MessageClear = True

        Me.CancelVisible = True

        Me.FocusSetOk = bolFocusOK

        ' Fixed here so the comparison at the end depends only on the OK button, whatever an
        ' earlier caller set.
        Me.ResultButtonOK = System.Windows.Forms.DialogResult.OK
        Me.ResultButtonCancel = System.Windows.Forms.DialogResult.Cancel
        If frmOwner Is Nothing Then
            Me.Text = FormBasis.getSystemName()
        Else
            ' A failed cast to FormBasis throws and falls back to the plain Form text.
            Try
                Me.Text = CType(frmOwner, FormBasis).Text
            Catch ex As Exception
                Me.Text = frmOwner.Text
            End Try
            If Me.Text.Trim.Length < 1 Then
                Me.Text = FormBasis.getSystemName()
            End If
        End If
        If strTitle Is Nothing OrElse strTitle.Length <= 0 Then
        Else
            Me.Text = strTitle
        End If
        Me.MessageText = strMsgText
        Me.MessageSourceVisible = False
        Me.MessageDetails = strDetails
        ' SYS_QUESTION and any value not listed get the question icon.
        Select Case icoKind
            Case MessageIconKind.NONE
                Me.MessageIcon = Nothing
            Case MessageIconKind.SYS_INFORMATION
                Me.MessageIcon = SystemIcons.Information
            Case MessageIconKind.SYS_WARNING
                Me.MessageIcon = SystemIcons.Warning
            Case MessageIconKind.SYS_ERROR
                Me.MessageIcon = SystemIcons.Error
            Case Else
                Me.MessageIcon = SystemIcons.Question
        End Select
        Me.SoundKind = SoundKind.SYSTEM_QUESTION
        ' bolNonFocus removes tab stops and puts the function key in the labels.
        Me.SetButtonForQuestion(bolNonFocus)

        Me.Owner = frmOwner

        Me.Show()

        ' Restores OK/Cancel labels, Ctrl+O/Ctrl+C and tab stops so later displays from this
        ' instance are not left in question mode.
        Me.SetButtonDefault()

        Return Me.ResultMessage = System.Windows.Forms.DialogResult.OK
    End Function

    ''' <summary>
    ''' Handles Enter/Space activation as well as mouse clicks, but only while mEnterClick is True.
    ''' </summary>
    Private Sub onButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

        If mEnterClick = False Then

        Else
            Me.actionButtonClick(sender)
        End If
    End Sub

    ''' <summary>
    ''' Mouse-only path, used when mEnterClick is False, so a keyboard press on a focused button is
    ''' ignored.
    ''' </summary>
    Private Sub onButtonMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If mEnterClick = False Then
            Me.actionButtonClick(sender)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Maps the sender to the configured result and closes the form, which ends the modal
    ''' ShowDialog in Show. Any other sender records None.
    ''' </summary>
    Private Sub actionButtonClick(ByRef sender As Object)

        If sender.Equals(Me.ButtonOK) Then
            mResultMessage = mResultOK
        ElseIf sender.Equals(Me.ButtonCancel) Then
            mResultMessage = mResultCancel
        Else
            mResultMessage = System.Windows.Forms.DialogResult.None
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' F1/F12 act in every mode; the letter shortcuts need Control without Shift or Alt. CanSelect
    ''' is False for a hidden button, so a hidden Cancel cannot be triggered by key.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        MyBase.OnKeyDown(e)

        Select Case e.KeyCode
            Case BUTTON_KEY_FIX_OK
                If ButtonOK.CanSelect Then
                    Me.actionButtonClick(ButtonOK)
                Else
                End If
            Case BUTTON_KEY_FIX_CANCEL
                If ButtonCancel.CanSelect Then
                    Me.actionButtonClick(ButtonCancel)
                Else
                End If
            Case Else
                ' Plain letters, Shift or Alt combinations are ignored here.
                If e.Control = True And e.Shift = False And e.Alt = False Then
                    Select Case e.KeyCode
                        Case mKeyTextButtonOK
                            If ButtonOK.CanSelect Then
                                Me.actionButtonClick(ButtonOK)
                            Else
                            End If
                        Case mKeyTextButtonCancel
                            If ButtonCancel.CanSelect Then
                                Me.actionButtonClick(ButtonCancel)
                            Else
                            End If
                        Case Else

                    End Select
                Else
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Draws the icon at the top-left margin and the texts wrapped inside the rectangles computed
    ''' by Show.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim objGraphics As Graphics

        objGraphics = e.Graphics

        If mMessageIcon Is Nothing Then
        Else
            objGraphics.DrawIcon(mMessageIcon, INNER_MAGIN, INNER_MAGIN)
        End If
        If mDrawAreaText.Width > 0 And mDrawAreaText.Height > 0 Then
            objGraphics.DrawString(mMessageText, mFontText, mTextBrush, mDrawAreaText)
        End If
        If mDrawAreaSource.Width > 0 And mDrawAreaSource.Height > 0 Then
            objGraphics.DrawString(mMessageSource, mFontSource, mTextBrush, mDrawAreaSource)
        End If
        objGraphics = Nothing
    End Sub

    ''' <summary>
    ''' Plays the sound, then focuses the button with TabIndex 0. When either button has TabStop
    ''' off, focus is left as it is.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)

        MessageEffector.PlaySound(mSoundKind, mSoundLocation)

        If ButtonOK.TabStop And ButtonCancel.TabStop Then
            If ButtonCancel.TabIndex = 0 Then
                ButtonCancel.Focus()
            Else
                ButtonOK.Focus()
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' With tab stops off on either button, every key is reported as an input key, so it reaches
    ''' OnKeyDown instead of being taken for dialog navigation.
    ''' </summary>
    Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        If ButtonOK.TabStop = True And ButtonCancel.TabStop = True Then
            Return MyBase.IsInputKey(keyData)
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns False and takes the box out of Controls when there are no details, so Show keeps a
    ''' zero-size area. Otherwise it positions the box at rectArea's corner with a fixed 400 by 200
    ''' size and returns True.
    ''' </summary>
    Private Function createTextDetails(ByRef strDetails As String, ByRef rectArea As Rectangle) As Boolean

        If String.IsNullOrEmpty(strDetails) Then
            If Me.TextDetails Is Nothing Then
            Else
                Me.TextDetails.Visible = False
                Me.TextDetails.Text = String.Empty
                Me.Controls.Remove(Me.TextDetails)
            End If
            Return False
        Else
        End If

        ' Created once and reused; the font is copied from mFontSource only at creation.
        If Me.TextDetails Is Nothing Then
            Me.TextDetails = New TextBox()
            Me.TextDetails.Name = "TextDetails"
            Me.TextDetails.Font = CType(mFontSource.Clone, Font)
            Me.TextDetails.Multiline = True
            Me.TextDetails.ReadOnly = True
            Me.TextDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.TextDetails.BorderStyle = BorderStyle.FixedSingle
            ' TabStop False keeps the details box out of the focus cycle between the two buttons.
            Me.TextDetails.TabIndex = 2
            Me.TextDetails.TabStop = False
        Else
        End If

        Me.TextDetails.Left = rectArea.X
        Me.TextDetails.Top = rectArea.Y
        Me.TextDetails.Width = DETAILS_WIDTH
        Me.TextDetails.Height = DETAILS_HEIGHT
        Me.TextDetails.Visible = True
        Me.Controls.Add(Me.TextDetails)

        ' Colors follow the form each time, since SetFormColor may have changed them since
        ' creation.
        Me.TextDetails.BackColor = Me.BackColor
        Me.TextDetails.ForeColor = Me.ForeColor

        Me.TextDetails.Text = strDetails

        Return True
    End Function

    ''' <summary>
    ''' bolNoFocus True gives the smaller font, a label with the key name appended (for example
    ''' "OK(F1)") and no tab stop; False gives the plain label, normal font and a tab stop.
    ''' </summary>
    Private Sub setButtonObject(ByRef btnTarget As ControlBasisButton, ByRef strText As String, ByRef keyFix As Global.System.Windows.Forms.Keys, ByRef bolNoFocus As Boolean)

        If bolNoFocus Then
            btnTarget.Font = mFontButtonKey
            btnTarget.Text = strText + "(" + keyFix.ToString + ")"
        Else
            btnTarget.Font = mFontButton
            btnTarget.Text = strText
        End If

        btnTarget.TabStop = Not bolNoFocus
    End Sub

End Class
