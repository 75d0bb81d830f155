' A button that keeps its own normal and focus values for back color, fore color, background image
' and font, and pushes the right set onto the base Button whenever focus, the enabled state or any
' of those values changes. The shadowing properties only store into private fields and then call
' setView, which is the one place that writes the base control's appearance, optionally with
' inverted colors. Clicks raise PreClick before the normal Click, carrying the button text,
' whether the click came from PerformClick, and the key event last handed in through
' SetFormKeyEvent. Key settings decide whether Tab, Enter and arrow keys reach the button as input
' instead of moving focus.
Option Compare Text
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Public Class ControlBasisButton
    Inherits System.Windows.Forms.Button
    Implements IControlBasis


    ''' <summary>
    ''' A new Color is the empty default value. The normal-value setters compare against Nothing,
    ''' which is this same value, to tell whether a focus value is still unset.
    ''' </summary>
    Private mBackFocus As Color = New Color
    Private mBackNormal As Color = New Color
    Private mForeFocus As Color = New Color
    Private mForeNormal As Color = New Color
    Private mBackImageFocus As Image = Nothing
    Private mBackImageNormal As Image = Nothing
    Private mDisenabledImage As Image = Nothing

    Private mFontNormal As Font = Nothing
    Private mFontFocus As Font = Nothing

    Private mPaintFocusFrame As Boolean = True
    Private mUseKeyFocusEnter As Boolean = False
    Private mUseKeyFocusTab As Boolean = True
    Private mUseKeyFocusArrow As Boolean = False
    Private mIsInvertView As Boolean = False
    ''' <summary>
    ''' True only while PerformClick is running, so OnClick can tell a click from code apart from a
    ''' user click.
    ''' </summary>
    Private mIsPerformClick As Boolean = False
    ''' <summary>
    ''' Kept until SetFormKeyEvent replaces it, so every later click passes the same event in
    ''' PreClick.
    ''' </summary>
    Private mFormKeyEvent As KeyEventArgs = Nothing

    Public Property BackColor() As Color Implements IControlBasis.BackColor
        Get
            Return mBackNormal
        End Get
        Set(ByVal value As Color)
            mBackNormal = value
            ' The first non-empty normal color also becomes the focus color while no focus color
            ' is set, so gaining focus doesn't switch to an empty color. A BackFocus set
            ' afterwards overrides it.
            If mBackFocus = Nothing And value <> Nothing Then
                mBackFocus = value
            End If
            Call setView()
        End Set
    End Property
    Public Property BackFocus() As Color
        Get
            Return mBackFocus
        End Get
        Set(ByVal value As Color)
            mBackFocus = value
            Call setView()
        End Set
    End Property

    Public Shadows Property BackgroundImage() As Image
        Get
            Return mBackImageNormal
        End Get
        Set(ByVal value As Image)
            mBackImageNormal = value
            ' Like the colors, the normal image seeds the focus image only while that one is still
            ' Nothing. ForeColor and Font follow the same pattern.
            If mBackImageFocus Is Nothing And Not value Is Nothing Then
                mBackImageFocus = value
            End If
            Call setView()
        End Set
    End Property
    Public Property BackFocusImage() As Image
        Get
            Return mBackImageFocus
        End Get
        Set(ByVal value As Image)
            mBackImageFocus = value
            Call setView()
        End Set
    End Property
    Public Shadows Property ForeColor() As Color
        Get
            Return mForeNormal
        End Get
        Set(ByVal value As Color)
            mForeNormal = value
            If mForeFocus = Nothing And value <> Nothing Then
                mForeFocus = value
            End If
            Call setView()
        End Set
    End Property
    Public Property ForeFocusColor() As Color
        Get
            Return mForeFocus
        End Get
        Set(ByVal value As Color)
            mForeFocus = value
            Call setView()
        End Set
    End Property
    Public Property DisenabledImage() As Image
        Get
            Return mDisenabledImage
        End Get
        Set(ByVal value As Image)
            mDisenabledImage = value
            Call setView()
        End Set
    End Property

    Public Shadows Property Font() As Font
        Get
            Return mFontNormal
        End Get
        Set(ByVal value As Font)
            mFontNormal = value
            If mFontFocus Is Nothing And Not value Is Nothing Then
                mFontFocus = value
            End If
            Call setView()
        End Set
    End Property
    Public Property FocusFont() As Font
        Get
            Return mFontFocus
        End Get
        Set(ByVal value As Font)
            mFontFocus = value
            Call setView()
        End Set
    End Property
    Public Property IsInvertView() As Boolean
        Get
            Return mIsInvertView
        End Get
        Set(ByVal value As Boolean)
            ' setView runs only when the flag actually changes.
            If mIsInvertView <> value Then
                mIsInvertView = value
                Call setView()
            End If
        End Set
    End Property
    Public Property PaintFocusFrame() As Boolean
        Get
            Return mPaintFocusFrame
        End Get
        Set(ByVal value As Boolean)
            ' Only read through ShowFocusCues. Changing it does not repaint by itself.
            mPaintFocusFrame = value
        End Set
    End Property
    Public Property UseKeyFocusArrow() As Boolean
        Get
            Return mUseKeyFocusArrow
        End Get
        Set(ByVal value As Boolean)
            mUseKeyFocusArrow = value
        End Set
    End Property
    Public Property UseKeyFocusEnter() As Boolean Implements IControlBasis.UseKeyFocusEnter
        Get
            Return mUseKeyFocusEnter
        End Get
        Set(ByVal value As Boolean)
            mUseKeyFocusEnter = value
        End Set
    End Property
    Public Property UseKeyFocusTab() As Boolean Implements IControlBasis.UseKeyFocusTab
        Get
            Return mUseKeyFocusTab
        End Get
        Set(ByVal value As Boolean)
            mUseKeyFocusTab = value
        End Set
    End Property

    Public Overloads Sub PerformClick()
        Me.mIsPerformClick = True
        ' The base PerformClick ends in OnClick, which reads the flag to fill
        ' PreButtonClickEventArgs. The flag is therefore raised before that call and lowered after
        ' it.
        MyBase.PerformClick()
        Me.mIsPerformClick = False
    End Sub
    Public Sub SetFormKeyEvent(ByRef evtKey As KeyEventArgs)
        Me.mFormKeyEvent = evtKey
    End Sub

    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            ' The focus rectangle is drawn only when PaintFocusFrame is on and Windows Forms would
            ' show focus cues anyway.
            Return mPaintFocusFrame AndAlso MyBase.ShowFocusCues
        End Get
    End Property
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' PreClick is raised before MyBase.OnClick, so its handlers run ahead of any Click
        ' handlers.
        RaiseEvent PreClick(Me, New PreButtonClickEventArgs(Text, mIsPerformClick, mFormKeyEvent))
        MyBase.OnClick(e)
    End Sub

    ''' <summary>
    ''' setView chooses the focus or normal set from Focused, so both focus handlers re-apply the
    ''' appearance after the base handler has run.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        Call setView()
    End Sub
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        Call setView()
    End Sub

    ''' <summary>
    ''' An enabled change switches between the normal image and the disabled image.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        MyBase.OnEnabledChanged(e)
        Call setView()
    End Sub
    Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        MyBase.OnPreviewKeyDown(e)
        ' Setting IsInputKey lets the button receive the key itself instead of the form using it
        ' to move focus. Tab is taken only when UseKeyFocusTab is off, and Enter only when
        ' UseKeyFocusEnter is on, each without Ctrl or Alt. Shift is not checked, so Shift+Tab
        ' counts too.
        If Not mUseKeyFocusTab And e.KeyCode = Keys.Tab AndAlso Not e.Control And Not e.Alt Then
            e.IsInputKey = True
        End If
        If mUseKeyFocusEnter And e.KeyCode = Keys.Enter AndAlso Not e.Control And Not e.Alt Then
            e.IsInputKey = True
        End If
        ' Arrow keys are taken only when no modifier is held at all.
        If mUseKeyFocusArrow AndAlso Not e.Alt And Not e.Control And Not e.Shift Then
            Select Case e.KeyCode
                Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
                    e.IsInputKey = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Each channel becomes 255 minus its value, and alpha is forced to 255. For example, (10, 200,
    ''' 255) becomes (245, 55, 0).
    ''' </summary>
    Private Function getInvertColor(ByRef colColor As Color) As Color

        Dim R As Integer = System.Math.Max(255 - colColor.R, 0)
        Dim G As Integer = System.Math.Max(255 - colColor.G, 0)
        Dim B As Integer = System.Math.Max(255 - colColor.B, 0)

        Return Color.FromArgb(255, R, G, B)

    End Function
    ''' <summary>
    ''' Focus values win whenever the button is focused. Otherwise an enabled button gets the normal
    ''' set, and a disabled one gets the normal colors and font with the disabled image.
    ''' </summary>
    Private Sub setView()

        Dim bckColor As Color
        Dim forColor As Color
        If MyBase.Focused Then
            forColor = mForeFocus
            bckColor = mBackFocus
            MyBase.BackgroundImage = mBackImageFocus
            MyBase.Font = mFontFocus
        Else
            If MyBase.Enabled Then
                forColor = mForeNormal
                bckColor = mBackNormal
                MyBase.BackgroundImage = mBackImageNormal
                MyBase.Font = mFontNormal
            Else
                forColor = mForeNormal
                bckColor = mBackNormal
                ' With no disabled image set, the base keeps whichever background image it showed
                ' last.
                If Not mDisenabledImage Is Nothing Then
                    MyBase.BackgroundImage = mDisenabledImage
                End If
                MyBase.Font = mFontNormal
            End If
        End If

        ' Inversion runs after the state choice, so it applies to whichever colors were picked
        ' above.
        If mIsInvertView Then
            MyBase.ForeColor = getInvertColor(forColor)
            MyBase.BackColor = getInvertColor(bckColor)
        Else
            MyBase.ForeColor = forColor
            MyBase.BackColor = bckColor
        End If

    End Sub

    ''' <summary>
    ''' Raised from OnClick for both user clicks and PerformClick, always before Click.
    ''' </summary>
    Public Event PreClick(ByVal sender As Object, ByVal e As PreButtonClickEventArgs)

End Class
