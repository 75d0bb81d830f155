' A focus-aware button whose colours, background image and caption are all recomputed by setView
' whenever focus, enabled state, images or text change. The focus handlers set mSelect before
' calling setView. On the first focused pass, setView saves the current colours, and it restores
' them when focus is lost. Text is held in mText and is shown only when no background image is in
' effect. Setting Name also derives a numeric Index from the trailing digits of the name.
Imports System.Windows.Forms

''' <summary>選択肢を複数持ったボタン</summary>
Public Class ControlButtonMenu : Inherits Button

    ''' <summary>初期化時にNameから生成される値を保持</summary>
    Private mIndex As Integer = Integer.MinValue
    ''' <summary>
    ''' Holds the caption while the base Text is cleared for image display, so setView can restore
    ''' it later.
    ''' </summary>
    Private mText As String = Nothing
    Private mFlat As Boolean = False
    ''' <summary>フォーカスありの色</summary>
    Private mBackFocus As Color = Color.White
    ''' <summary>
    ''' Overwritten with the live colours when focus is first shown, so these initial values matter
    ''' only if setView runs unfocused before that.
    ''' </summary>
    Private mBackNormal As Color = Color.White
    Private mForeFocus As Color = Color.Black
    Private mForeNormal As Color = Color.Black

    ''' <summary>フォーカスありの画像</summary>
    Private mSelectImage As Image = Nothing
    ''' <summary>通常の画像</summary>
    Private mNormalImage As Image = Nothing
    ''' <summary>使用不可の画像</summary>
    Private mDisenabledImage As Image = Nothing

    ''' <summary>選択中か</summary>
    Private mSelect As Boolean = False
    ''' <summary>フォーカスありの色を適用済みか</summary>
    Private mFocusShown As Boolean = False

#Region "カスタマイズ表示"
    ''' <summary>フォーカスありの色</summary>
    Public Property BackFocus() As Color
        Get
            Return Me.mBackFocus
        End Get
        Set(ByVal value As Color)
            ' No setView call is made here, so a new focus colour appears only at the next focus
            ' or state change.
            Me.mBackFocus = value
        End Set
    End Property

    ''' <summary>使用不可の画像</summary>
    Public Property DisenabledImage() As Image
        Get
            Return Me.mDisenabledImage
        End Get
        Set(ByVal value As Image)
            Me.mDisenabledImage = value
            Me.setView()
        End Set
    End Property

    ''' <summary>フォーカスありの色</summary>
    Public Property ForeFocusColor() As Color
        Get
            Return Me.mForeFocus
        End Get
        Set(ByVal value As Color)
            Me.mForeFocus = value
        End Set
    End Property

    ''' <summary>画像なしでもフラットモード</summary>
    Public Property Flat() As Boolean
        Get
            Return mFlat
        End Get
        Set(ByVal value As Boolean)
            ' Takes effect only at the next setView call, for example on a focus or image change.
            mFlat = value
        End Set
    End Property

    ''' <summary>初期化時にNameから生成される値を示す</summary>
    Public ReadOnly Property Index() As Integer
        Get
            Return Me.mIndex
        End Get
    End Property
    ''' <summary>初期化時にNameから生成される値</summary>
    Public Shadows Property Name() As String
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            ' The index is reset on every assignment, so a stale value never survives a rename.
            MyBase.Name = value
            Me.mIndex = Integer.MinValue
            If (value IsNot Nothing) Then
                Dim keta As Integer = 1
                ' Digits are read from the end while keta scales them by 10 each step; for
                ' example, "btnMenu12" reads '2' (2) and then '1' (2+10=12), and stops at 'u',
                ' giving 12.
                For pos As Integer = (value.Length - 1) To 0 Step -1
                    If (Char.IsDigit(value.Chars(pos)) = False) Then
                        Exit For
                    ElseIf (Me.mIndex = Integer.MinValue) Then
                        ' The sentinel becomes 0 only on the first trailing digit, so a name
                        ' without trailing digits keeps Integer.MinValue.
                        Me.mIndex = 0
                    End If
                    Me.mIndex += CInt(Char.GetNumericValue(value.Chars(pos))) * keta
                    keta *= 10
                Next
            End If
        End Set
    End Property

    ''' <summary>フォーカスを失ってる状態の画像</summary>
    Public Property NormalImage() As Image
        Get
            Return Me.mNormalImage
        End Get
        Set(ByVal value As Image)
            Me.mNormalImage = value
            Me.setView()
        End Set
    End Property

    ''' <summary>フォーカスがある状態の画像</summary>
    Public Property SelectImage() As Image
        Get
            Return Me.mSelectImage
        End Get
        Set(ByVal value As Image)
            Me.mSelectImage = value
            Me.setView()
        End Set
    End Property

    ''' <summary>表示用テキスト</summary>
    Public Shadows Property Text() As String
        Get
            Return Me.mText
        End Get
        Set(ByVal value As String)
            Me.mText = value
            Me.setView()
        End Set
    End Property
#End Region

#Region "独自動作処理"
    ''' <summary>使用不可になった</summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        MyBase.OnEnabledChanged(e)
        ' A change in Enabled can switch the button to or from the disabled image.
        Me.setView()
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        ' mSelect must be set before setView, because setView picks colours and images from it.
        Me.mSelect = True
        Me.setView()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        Me.mSelect = False
        Me.setView()
    End Sub

    Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        MyBase.OnPreviewKeyDown(e)
        Select Case e.KeyCode
            ' Marking these keys as input keys lets them reach the key events instead of being
            ' used for focus navigation.
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.Tab
                e.IsInputKey = True
        End Select
    End Sub
#End Region

#Region "非公開基本処理"
    ''' <summary>状況に応じ、表示内容を更新する</summary>
    Private Sub setView()
        '選択状況による背景色の変更
        Dim clr As Color
        ' clr is never assigned, so it holds Color.Empty, and each comparison below skips a colour
        ' left empty.
        If (Me.mSelect) Then
            ' When focus is first shown, the current colours are saved as the normal colours,
            ' so losing focus can restore them.
            If (Not (Me.mFocusShown)) Then
                Me.mForeNormal = Me.ForeColor
                Me.mBackNormal = Me.BackColor
                Me.mFocusShown = True
            End If
            If (Me.mForeFocus <> clr) Then
                Me.ForeColor = Me.mForeFocus
            End If
            If (Me.mBackFocus <> clr) Then
                Me.BackColor = Me.mBackFocus
            End If
        Else
            ' Clearing the flag makes the next focus capture the colours again, picking up changes
            ' made while unfocused.
            Me.mFocusShown = False
            If (Me.mForeNormal <> clr) Then
                Me.ForeColor = Me.mForeNormal
            End If
            If (Me.mBackNormal <> clr) Then
                Me.BackColor = Me.mBackNormal
            End If
        End If

        '選択状況と使用可否による背景画像の変更
        Dim done As Boolean = False
        ' Once the disabled image is applied, done stops the plain select and normal assignments
        ' below from replacing it.
        If (((Me.mDisenabledImage IsNot Nothing) And (Not (Me.Enabled)))) Then
            MyBase.BackgroundImage = Me.mDisenabledImage
            done = True
        End If
        If (Me.mSelect) Then
            If (Not (done)) Then
                MyBase.BackgroundImage = Me.mSelectImage
            End If
            ' With no select image but a normal image, the normal image is used while focused;
            ' this check does not test done.
            If (((Me.mSelectImage Is Nothing) And (Not (Me.mNormalImage Is Nothing)))) Then
                MyBase.BackgroundImage = Me.mNormalImage
            End If
        Else
            If (Not (done)) Then
                MyBase.BackgroundImage = Me.mNormalImage
            End If
            ' This mirrors the focused case: with no normal image, the select image is shown even
            ' while unfocused.
            If ((Not (done)) And ((Me.mNormalImage Is Nothing) And (Not (Me.mSelectImage Is Nothing)))) Then
                MyBase.BackgroundImage = Me.mSelectImage
            End If
        End If

        '背景画像の有無によって、背景を処理
        If (MyBase.BackgroundImage Is Nothing) Then
            '通常モードでテキスト表示
            Me.FlatStyle = FlatStyle.Standard
            ' With no image, the stored caption is put back on the base control.
            MyBase.Text = Me.mText
        Else
            If (mFlat) Then
                Me.FlatStyle = FlatStyle.Flat
                ' The zero border leaves only the image visible in flat mode.
                Me.FlatAppearance.BorderSize = 0
            Else
                Me.FlatStyle = FlatStyle.Standard
            End If
            ' The caption is cleared so it is not drawn over the image; mText still keeps it.
            MyBase.Text = Nothing
        End If
    End Sub
#End Region

End Class
