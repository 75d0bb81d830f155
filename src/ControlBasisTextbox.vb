' A TextBox that switches its colours between normal, focused and read-only states, can select all
' text when it receives focus, and coerces typed or pasted characters to a fixed width or kana
' form before checking them against an allowed-character list. Typed characters go through
' WndProc, then OnSendChar, then getImeFixedChar and isPermitChar. A converted half-width voiced
' or semi-voiced mark is merged into the preceding kana, and a voiced kana narrowed to one
' character gets its mark sent as a second character. Pastes are routed to OnSendPaste when
' PermitChars is set. Every text change runs setFont, which can shrink the font so the text fits
' the width.
Option Strict On
Option Explicit On
''' <summary>
''' テキストボックス用基本部品
''' </summary>
''' <remarks></remarks>
Public Class ControlBasisTextbox
    Inherits TextBox
    Implements IControlBasis
    Implements IControlInputBasis
    Implements IControlFitFont

#Region " Member Constant Area "
    ''' <summary>
    ''' CHARS_SONANT_BASE and CHARS_SONANT line up index by index, as do CHARS_P_SOUND_BASE and
    ''' CHARS_P_SOUND. For example, か at index 0 maps to が at index 0, and は maps to ぱ. The paired
    ''' strings must keep the same order and length.
    ''' </summary>
    Private Const CHARS_SONANT_BASE As String = "かきくけこさしすせそたちつてとはひふへほカキクケコサシスセソタチツテトハヒフヘホ"
    Private Const CHARS_P_SOUND_BASE As String = "はひふへほハヒフヘホ"

    Private Const CHARS_SONANT As String = "がぎぐげござじずぜぞだぢづでどばびぶべぼガギグゲゴザジズゼゾダヂヅデドバビブベボ"
    Private Const CHARS_P_SOUND As String = "ぱぴぷぺぽパピプペポ"
    ''' <summary>
    ''' CHARS_WIDE and CHARS_HALF pair by index: ー with -, ゛ with ﾞ, and ゜ with ﾟ. They are used to
    ''' switch these three marks between widths without StrConv.
    ''' </summary>
    Private Const CHARS_WIDE As String = "ー゛゜"
    Private Const CHARS_HALF As String = "-ﾞﾟ"
#End Region

#Region " Member Variables Area "
    Private mBackFocus As Color = Nothing
    Private mBackNormal As Color = Nothing
    Private mForeFocus As Color = Nothing
    Private mForeNormal As Color = Nothing

    ''' <summary>
    ''' Selection on focus is off by default.
    ''' </summary>
    Private mFocusAllSelect As Boolean = False
    Private mUseReadOnlyColor As Boolean = True
    Private mUseKeyFocusEnter As Boolean = False
    ''' <summary>
    ''' By default Tab moves focus normally and Enter is not claimed as an input key.
    ''' </summary>
    Private mUseKeyFocusTab As Boolean = True
    Private mNeedValue As Boolean = False
    Private mStopEnterBeep As Boolean = False
    ''' <summary>
    ''' An empty string turns off character filtering on both typing and paste.
    ''' </summary>
    Private mPermitChars As String = ""
    ''' <summary>
    ''' NoControl means typed and pasted characters are passed through without conversion.
    ''' </summary>
    Private mImeModeFixed As Windows.Forms.ImeMode = ImeMode.NoControl

#Region " フォント調整用変数 "
    Private mUseFitFont As Boolean = False
    Private mFontBasis As Font = Nothing
    Private mFontFit As Font = Nothing
#End Region

#End Region

#Region " Constructor Area "
    Public Sub New()
        MyBase.New()

        mBackNormal = Color.White
        mForeNormal = Color.Black
        ' The focus colours start equal to the normal ones, so focus shows no visible change until
        ' BackFocusColor or ForeFocusColor is set.
        mBackFocus = mBackNormal
        mForeFocus = mForeNormal

        MyBase.BackColor = mBackNormal
        MyBase.ForeColor = mForeNormal
        ' Fixed height leaves the size to the layout, while setFont may change the font.
        Me.AutoSize = False
    End Sub
#End Region

#Region " Property Area "
    ''' <summary>非フォーカス時の背景色を設定または取得します。</summary>
    Public Overloads Property BackColor() As Color Implements IControlBasis.BackColor
        Get
            Return mBackNormal
        End Get
        Set(ByVal value As Color)
            mBackNormal = value
            setView()
        End Set
    End Property
    ''' <summary>フォーカス時の背景色を設定または取得します。</summary>
    Public Property BackFocusColor() As Color
        Get
            Return mBackFocus
        End Get
        Set(ByVal value As Color)
            mBackFocus = value
            setView()
        End Set
    End Property
    ''' <summary>非フォーカス時の文字色を設定または取得します。</summary>
    Public Overloads Property ForeColor() As Color
        Get
            Return mForeNormal
        End Get
        Set(ByVal value As Color)
            mForeNormal = value
            setView()
        End Set
    End Property
    ''' <summary>フォーカス時の文字色を設定または取得します。</summary>
    Public Property ForeFocusColor() As Color
        Get
            Return mForeFocus
        End Get
        Set(ByVal value As Color)
            mForeFocus = value
            setView()
        End Set
    End Property

    ''' <summary>フォーカスがセットされた際に中の文字を全選択状態にするかを設定または取得します。</summary>
    Public Property FocusAllSelect() As Boolean
        Get
            Return mFocusAllSelect
        End Get
        Set(ByVal Value As Boolean)
            mFocusAllSelect = Value
        End Set
    End Property
    ''' <summary>この部品の値があるかを取得します。</summary>
    Public ReadOnly Property HasValue() As Boolean Implements IControlInputBasis.HasValue
        Get
            ' True for any non-empty Text, including text made only of spaces.
            Return CBool(String.IsNullOrEmpty(Text) = False)
        End Get
    End Property
    ''' <summary>コントロールのImeModeを強制的に固定する必要がある場合、設定してください。</summary>
    Public Property ImeModeFixed() As System.Windows.Forms.ImeMode
        Get
            Return mImeModeFixed
        End Get
        Set(ByVal value As System.Windows.Forms.ImeMode)
            ' Only stored here. It drives character conversion in getImeFixedChar and
            ' getImeFixedString, and OnLostFocus restores ImeMode to this value.
            mImeModeFixed = value
        End Set
    End Property
    ''' <summary>値が必須かを設定または取得します。</summary>
    Public Property NeedValue() As Boolean Implements IControlInputBasis.NeedValue
        Get
            Return mNeedValue
        End Get
        Set(ByVal value As Boolean)
            mNeedValue = value
        End Set
    End Property
    ''' <summary>入力可能な文字を設定または取得します。設定の必要がない場合、""を設定してください。</summary>
    Public Property PermitChars() As String
        Get
            Return mPermitChars
        End Get
        Set(ByVal value As String)
            ' Read on each keystroke and paste, so a change applies from the next input.
            ' Characters already in Text are not re-filtered.
            mPermitChars = value
        End Set
    End Property
    ''' <summary>エンターキーでのビープ音を停止するかを設定または取得します。</summary>
    Public Property StopEnterBeep() As Boolean
        Get
            Return mStopEnterBeep
        End Get
        Set(ByVal value As Boolean)
            mStopEnterBeep = value
        End Set
    End Property
    ''' <summary>テキストに合わせてフォントを調整するかを設定または取得します。</summary>
    Public Property UseFitFont() As Boolean Implements IControlFitFont.UseFitFont
        Get
            Return mUseFitFont
        End Get
        Set(ByVal value As Boolean)
            mUseFitFont = value
            ' Refits the current text at once instead of waiting for the next text change.
            setFont()
        End Set
    End Property
    ''' <summary>エンターキーでフォーカスの移動を行うか設定または取得します。</summary>
    Public Property UseKeyFocusEnter() As Boolean Implements IControlInputBasis.UseKeyFocusEnter
        Get
            Return mUseKeyFocusEnter
        End Get
        Set(ByVal value As Boolean)
            mUseKeyFocusEnter = value
        End Set
    End Property
    ''' <summary>タブキーでフォーカスの移動を行うか設定または取得します。</summary>
    Public Property UseKeyFocusTab() As Boolean Implements IControlInputBasis.UseKeyFocusTab
        Get
            Return mUseKeyFocusTab
        End Get
        Set(ByVal value As Boolean)
            mUseKeyFocusTab = value
        End Set
    End Property
    ''' <summary>ReadOnlyに連動してForeColorとBackColorを変更するかを設定または取得します。</summary>
    Public Property UseReadOnlyColor() As Boolean
        Get
            Return mUseReadOnlyColor
        End Get
        Set(ByVal value As Boolean)
            mUseReadOnlyColor = value
        End Set
    End Property
#End Region

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)

        ' Arms a one-shot flag. The first mouse down after focus arrives repeats the select-all,
        ' so a click that brought the focus does not leave just a caret where it landed.
        mIsFirstFocusMouseDown = True

        setView()

        ' Runs after setView. An empty box is skipped.
        If mFocusAllSelect And Me.TextLength > 0 Then
            Me.SelectAll()
        End If
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Suppressing the key press stops the Enter character from reaching a single-line box,
        ' which is where it would beep. It is set before the base handler so subscribers see it
        ' suppressed. Multiline boxes keep Enter as a new line.
        If e.KeyCode = Keys.Enter AndAlso mStopEnterBeep AndAlso Me.Multiline = False Then
            e.SuppressKeyPress = True
        End If

        MyBase.OnKeyDown(e)
    End Sub
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)

        ' Disarms the flag so a later click without a new focus change keeps normal caret
        ' placement.
        mIsFirstFocusMouseDown = False

        ' If the user switched the IME while editing, leaving the control puts it back to the
        ' fixed mode.
        If mImeModeFixed <> ImeMode.NoControl And Me.ImeMode <> mImeModeFixed Then
            Me.ImeMode = mImeModeFixed
        End If

        setView()
    End Sub

    Private mIsFirstFocusMouseDown As Boolean = False
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' Select-all runs after the base handler has processed the click. The flag is then cleared
        ' whether or not the selection happened.
        If mIsFirstFocusMouseDown AndAlso mFocusAllSelect AndAlso Me.TextLength > 0 Then
            Me.SelectAll()
        End If

        mIsFirstFocusMouseDown = False
    End Sub
    Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        MyBase.OnPreviewKeyDown(e)

        ' With UseKeyFocusTab False, a plain Tab is kept as an input key instead of moving focus.
        ' Enter is claimed only when UseKeyFocusEnter is True. Ctrl and Alt combinations are never
        ' claimed.
        If mUseKeyFocusTab = False And e.KeyCode = Keys.Tab And e.Control = False And e.Alt = False Then
            e.IsInputKey = True
        End If
        If mUseKeyFocusEnter And e.KeyCode = Keys.Enter And e.Control = False And e.Alt = False Then
            e.IsInputKey = True
        End If
    End Sub
    Protected Overrides Sub OnReadOnlyChanged(ByVal e As System.EventArgs)
        MyBase.OnReadOnlyChanged(e)

        ' A read-only box drops out of the Tab order, and an editable one rejoins it.
        Me.TabStop = Me.ReadOnly = False

        setView()
    End Sub
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        MyBase.OnTextChanged(e)

        ' Every text change, typed or set in code, re-runs the font fitting.
        setFont()
    End Sub

    ''' <summary>文字キー入力時に呼ばれます。</summary>
    Protected Overridable Sub OnSendChar(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Control characters such as Backspace pass through unconverted and unfiltered.
        If Char.IsControl(e.KeyChar) Then Exit Sub

        ' Conversion happens before the permit check, so the check sees the converted character.
        ' For example, with ImeModeFixed Disable and PermitChars of digits, a full-width １ becomes
        ' 1 and is allowed.
        e.KeyChar = getImeFixedChar(e.KeyChar)

        If String.IsNullOrEmpty(mPermitChars) = False Then
            If isPermitChar(e.KeyChar, mPermitChars) = False Then
                ' Handled tells WndProc to drop the WM_CHAR message, so the character is not
                ' inserted.
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>文字貼り付け時に呼ばれます。</summary>
    Protected Overridable Sub OnSendPaste(ByVal e As System.EventArgs)
        ' Only text clipboard data is used. Any other content gives Nothing here, and the paste
        ' does nothing.
        Dim PastTexts As String = TryCast(System.Windows.Forms.Clipboard.GetDataObject().GetData(System.Windows.Forms.DataFormats.Text), String)

        If PastTexts Is Nothing = False Then
            ' The whole string is converted with StrConv, without the per-character mark table
            ' used for typing. Afterwards it is filtered character by character and replaces the
            ' current selection.
            PastTexts = getImeFixedString(PastTexts)

            If String.IsNullOrEmpty(mPermitChars) = False Then
                Me.SelectedText = getPermitString(PastTexts, mPermitChars)
            Else
                Me.SelectedText = PastTexts
            End If
        End If
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_CHAR As Integer = &H102
        Const WM_PASTE As Integer = &H302
        Select Case m.Msg
            Case WM_CHAR '文字キー入力時
                ' Builds a KeyPressEventArgs from the character code in WParam, so OnSendChar and
                ' subclasses can change or reject it before the base control sees it.
                Dim keyChar As Char = ChrW(CType(m.WParam, Integer))
                Dim eV As New System.Windows.Forms.KeyPressEventArgs(keyChar)

                OnSendChar(eV)
                If eV.Handled = True Then Exit Sub

                ' Handles a typed half-width voiced or semi-voiced mark that conversion widened,
                ' for example in Hiragana mode. Instead of inserting the mark, it merges the mark
                ' into the character before the caret.
                If keyChar <> eV.KeyChar And (keyChar = ChrW(&HFF9E) Or keyChar = ChrW(&HFF9F)) Then
                    '濁点「゛」半濁点「゜」の場合
                    If Me.SelectionStart > 0 Then
                        Const vbNullChar As Char = Chr(0)
                        ' The character just before the caret is the candidate for combining. At
                        ' caret 0 nothing is merged, and the mark is discarded.
                        Dim chrExceptSonant As Char = CType(Me.Text.Chars(Me.SelectionStart - 1), Char)
                        Dim chrInput As Char = vbNullChar

                        Select Case eV.KeyChar
                            Case "゛"c '濁点の処理
                                Dim indexBase As Integer = CHARS_SONANT_BASE.IndexOf(chrExceptSonant)
                                If indexBase >= 0 Then
                                    chrInput = CType(CHARS_SONANT.Chars(indexBase), Char)
                                End If

                            Case "゜"c '半濁点の処理
                                Dim indexBase As Integer = CHARS_P_SOUND_BASE.IndexOf(chrExceptSonant)
                                If indexBase >= 0 Then
                                    chrInput = CType(CHARS_P_SOUND.Chars(indexBase), Char)
                                End If

                        End Select

                        ' With no match, such as あ followed by ゛, chrInput stays the null
                        ' character and the keystroke is dropped.
                        If chrInput <> vbNullChar Then
                        Dim sonentexto As String = String.Empty
                        If Me.SelectionStart > 1 Then
                            ' Rebuilds Text as the part before the base kana, then the combined
                            ' kana, then the part after the selection. For example, Text aかb with
                            ' the caret at 2 and no selection gives prefix a and suffix b, so Text
                            ' becomes aがb and the caret is restored to 2.
                            sonentexto = Me.Text.Substring(0, Me.SelectionStart - 1)
                        End If
                        Dim postexto As String = String.Empty
                        If Me.SelectionStart + Me.SelectionLength < Me.Text.Length Then
                            postexto = Me.Text.Substring(Me.SelectionStart + Me.SelectionLength)
                        End If
                        Me.Text = sonentexto & chrInput & postexto
                        Me.SelectionStart = sonentexto.Length + 1
                        Me.SelectionLength = 0
                        End If

                    End If

                    ' Skips the base handler, because the text has already been rewritten.
                    Exit Sub
                End If

                If keyChar <> eV.KeyChar Then
                    ' Puts the converted character back into the message so the base control
                    ' inserts that character, not the one typed.
                    m.WParam = New IntPtr(AscW(eV.KeyChar))
                End If

                MyBase.WndProc(m)

                ' Conversions that narrow a voiced kana keep only the first character of the
                ' StrConv result. For example, ガ in KatakanaHalf becomes ｶ. Here the lost mark is
                ' sent as a second WM_CHAR so the text reads ｶﾞ, and semi-voiced kana get ﾟ the
                ' same way.
                If keyChar <> eV.KeyChar AndAlso CHARS_SONANT.IndexOf(eV.KeyChar) < 0 AndAlso CHARS_P_SOUND.IndexOf(eV.KeyChar) < 0 Then
                    If CHARS_SONANT.IndexOf(keyChar) >= 0 Then
                        m.WParam = New IntPtr(CType(&HFF9E, Integer))
                        MyBase.WndProc(m)
                    ElseIf CHARS_P_SOUND.IndexOf(keyChar) >= 0 Then
                        m.WParam = New IntPtr(CType(&HFF9F, Integer))
                        MyBase.WndProc(m)
                    End If
                End If

                Exit Sub

            Case WM_PASTE '貼り付け時
                ' Pastes are intercepted only when a permit list is set. Otherwise the base
                ' control pastes the clipboard text unchanged.
                If String.IsNullOrEmpty(mPermitChars) = False Then
                    OnSendPaste(New System.EventArgs())
                    Exit Sub
                End If
        End Select

        MyBase.WndProc(m)
    End Sub

    Private Function getFitBaseFont() As Font
        Dim FontBase As Font = Nothing

        ' Walks up the parent chain while the font equals Control.DefaultFont. It stops at the
        ' first control with a different font or at the topmost control. For example, if this box
        ' and its panel use the default font and the form does not, the form's font is returned.
        Dim ctlTarget As Control = Me
        While FontBase Is Nothing
            If ctlTarget.Font.Equals(Control.DefaultFont) = True Then
                If ctlTarget.Parent Is Nothing Then
                    FontBase = ctlTarget.Font
                Else
                    ctlTarget = ctlTarget.Parent
                End If
            Else
                FontBase = ctlTarget.Font
            End If
        End While

        Return FontBase
    End Function
    Private Function getImeFixedChar(ByVal chrChar As Char) As Char
        If Char.IsControl(chrChar) = False Then
            Select Case mImeModeFixed
                Case ImeMode.NoControl
                    '何もしない
                Case ImeMode.Disable, ImeMode.Alpha
                    ' Only non-ASCII characters are narrowed. The three marks go through the
                    ' CHARS_WIDE/CHARS_HALF table, and others go through StrConv. CType keeps only
                    ' the first character if StrConv returns more than one.
                    If chrChar > ChrW(127) Then
                        Dim intAt As Integer = CHARS_WIDE.IndexOf(chrChar)
                        If intAt >= 0 Then
                            Return CType(CHARS_HALF.Chars(intAt), Char)
                        Else
                            Return CType(StrConv(chrChar.ToString, VbStrConv.Narrow), Char)
                        End If
                    End If

                Case ImeMode.AlphaFull
                    ' Mirror of the case above: ASCII characters are widened, so a becomes ａ, and
                    ' - becomes ー through the table.
                    If chrChar <= ChrW(127) Then
                        Dim intAt As Integer = CHARS_HALF.IndexOf(chrChar)
                        If intAt >= 0 Then
                            Return CType(CHARS_WIDE.Chars(intAt), Char)
                        Else
                            Return CType(StrConv(chrChar.ToString, VbStrConv.Wide), Char)
                        End If
                    End If

                Case ImeMode.Hiragana
                    Dim intAt As Integer
                    ' A half-width mark becomes its wide form. A wide mark is kept as it is.
                    ' Anything else is widened and turned into hiragana, so ｶ becomes か.
                    intAt = CHARS_HALF.IndexOf(chrChar)
                    If intAt >= 0 Then
                        Return CType(CHARS_WIDE.Chars(intAt), Char)
                    ElseIf CHARS_WIDE.IndexOf(chrChar) < 0 Then
                        Return CType(StrConv(chrChar.ToString, VbStrConv.Wide Or VbStrConv.Hiragana), Char)
                    End If

                Case ImeMode.Katakana
                    Dim intAt As Integer
                    ' Same as Hiragana, except the result is full-width katakana, so か becomes カ.
                    intAt = CHARS_HALF.IndexOf(chrChar)
                    If intAt >= 0 Then
                        Return CType(CHARS_WIDE.Chars(intAt), Char)
                    ElseIf CHARS_WIDE.IndexOf(chrChar) < 0 Then
                        Return CType(StrConv(chrChar.ToString, VbStrConv.Wide Or VbStrConv.Katakana), Char)
                    End If

                Case ImeMode.KatakanaHalf
                    Dim intAt As Integer
                    ' Wide marks become half-width marks and half-width marks are kept. Other
                    ' characters become half-width katakana, where a voiced kana is cut to its
                    ' base character and WndProc then re-sends the mark.
                    intAt = CHARS_WIDE.IndexOf(chrChar)
                    If intAt >= 0 Then
                        Return CType(CHARS_HALF.Chars(intAt), Char)
                    ElseIf CHARS_HALF.IndexOf(chrChar) < 0 Then
                        Return CType(StrConv(chrChar.ToString, VbStrConv.Narrow Or VbStrConv.Katakana), Char)
                    End If

            End Select
        End If

        Return chrChar
    End Function
    Private Function getImeFixedString(ByVal strString As String) As String
        ' Null or empty input is returned unchanged. Otherwise the string is converted as a whole,
        ' so multi-character StrConv results such as ｶﾞ are kept intact.
        If String.IsNullOrEmpty(strString) = False Then
            Select Case mImeModeFixed
                Case ImeMode.NoControl
                    '何もしない
                Case ImeMode.Disable, ImeMode.Alpha
                    Return CType(StrConv(strString, VbStrConv.Narrow), String)
                Case ImeMode.AlphaFull
                    Return CType(StrConv(strString, VbStrConv.Wide), String)
                Case ImeMode.Hiragana
                    Return CType(StrConv(strString, VbStrConv.Wide Or VbStrConv.Hiragana), String)
                Case ImeMode.Katakana
                    Return CType(StrConv(strString, VbStrConv.Wide Or VbStrConv.Katakana), String)
                Case ImeMode.KatakanaHalf
                    Return CType(StrConv(strString, VbStrConv.Narrow Or VbStrConv.Katakana), String)
            End Select
        End If

        Return strString
    End Function
    Private Function getPermitString(ByRef strTarget As String, ByRef strParmit As String) As String
        ' Keeps only the characters that isPermitChar accepts, preserving their order. For
        ' example, 12a3 with digits allowed gives 123. An empty permit list returns the input as
        ' it is.
        If String.IsNullOrEmpty(strParmit) Then Return strTarget

        Dim strResult As String = String.Empty

        Dim chrChar As Char
        Dim intAt As Integer
        For intAt = 0 To strTarget.Length - 1
            chrChar = strTarget.Chars(intAt)
            If isPermitChar(chrChar, strParmit) Then strResult &= chrChar
        Next

        Return strResult
    End Function
    Private Function isPermitChar(ByRef chrTarget As Char, ByRef strParmit As String) As Boolean
        ' Control characters always pass, so line breaks and tabs survive filtering.
        If Char.IsControl(chrTarget) Then Return True
        If String.IsNullOrEmpty(strParmit) Then Return True

        ' The check is character by character against the permit string, so character order and
        ' duplicates in it do not matter.
        Return CBool(strParmit.IndexOf(chrTarget) >= 0)
    End Function
    Private Sub setFont()
        ' The base font is looked up again only when the current font is not this control's own
        ' shrunken font. This keeps a fitted font from becoming the basis for the next fit.
        If mFontFit Is Nothing OrElse MyBase.Font IsNot mFontFit Then
            mFontBasis = getFitBaseFont()
        End If

        ' With fitting off, or with empty or whitespace-only text, the base font is restored.
        If mUseFitFont = False OrElse String.IsNullOrEmpty(Me.Text) OrElse Me.Text.Trim.Length < 1 Then
            MyBase.Font = mFontBasis
        Else
            Dim gr As Graphics = Me.CreateGraphics
            ' Measures the full text in the base font to compare with the client width.
            Dim sizeText As SizeF = gr.MeasureString(Me.Text, mFontBasis)
            gr.Dispose()

            If sizeText.Width <= Me.ClientRectangle.Width Then
                MyBase.Font = mFontBasis
            Else
                ' Scales the size in proportion to the overflow. For example, a 12-point base font
                ' with text 300 wide in a box 200 wide gives 12 × 200 / 300 = 8 points.
                Dim fitFont As New Font(mFontBasis.FontFamily, mFontBasis.Size * (Me.ClientRectangle.Width / sizeText.Width), mFontBasis.Unit)
                Dim oldFit As Font = mFontFit
                MyBase.Font = fitFont
                mFontFit = fitFont
                ' The previous fitted font is disposed only after the new one is assigned, so the
                ' control never holds a disposed font.
                If oldFit IsNot Nothing Then oldFit.Dispose()

                Dim selstart As Integer = Me.SelectionStart
                Dim sellen As Integer = Me.SelectionLength

                ' The selection is cleared and then restored to its saved start and length, so it
                ' is applied again after the font change.
                Me.SelectionStart = 0
                Me.SelectionLength = 0

                Me.SelectionStart = selstart
                Me.SelectionLength = sellen
            End If
        End If
    End Sub

    Private Sub setView()
        ' When read-only colouring is on, a read-only box takes its parent's colours, or its own
        ' normal colours if it has no parent. Focus colours apply only to an editable box.
        If Me.ReadOnly And mUseReadOnlyColor Then
            Dim clrFore As Color = mForeNormal
            Dim clrBack As Color = mBackNormal
            If Me.Parent Is Nothing = False Then
                clrFore = Me.Parent.ForeColor
                clrBack = Me.Parent.BackColor
            End If

            MyBase.ForeColor = clrFore
            MyBase.BackColor = clrBack
        ElseIf Me.Focused And Me.ReadOnly = False Then
            MyBase.ForeColor = mForeFocus
            MyBase.BackColor = mBackFocus
        Else
            MyBase.ForeColor = mForeNormal
            MyBase.BackColor = mBackNormal
        End If
    End Sub
End Class
