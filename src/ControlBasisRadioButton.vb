' A RadioButton that keeps its own foreground colour, background colour and font for four states:
' normal or focused, each either unchecked or checked. It pushes the matching set into the base
' control whenever one of these properties, the focus or the Checked value changes. Every path
' ends in setView, which reads Focused and Checked and copies the chosen three values into MyBase.
' The plain BackColor, ForeColor and Font setters also seed the other state values that are still
' unset, so setting those first and the specific ones afterwards gives per-state overrides. It
' also reports whether its sibling radio buttons hold a choice, and it can claim Tab or Enter as
' input keys.
Option Strict On
Option Explicit On
Public Class ControlBasisRadioButton
    Inherits RadioButton
    Implements IControlBasis
    Implements IControlInputBasis

    ''' <summary>チェックなし＆非フォーカスの背景色を設定または取得します。</summary>
    Public Property CheckedBackColor() As Color
        Get
            Return mCheckedBackNormal
        End Get
        Set(ByVal value As Color)
            mCheckedBackNormal = value
            ' Each appearance setter repaints at once through setView. A change to the state on
            ' screen shows immediately; a change to another state's field shows only when focus or
            ' Checked next changes.
            setView()
        End Set
    End Property
    ''' <summary>チェックなし＆フォーカス有の背景色を設定または取得します。</summary>
    Public Property CheckedBackFocus() As Color
        Get
            Return mCheckedBackFocus
        End Get
        Set(ByVal value As Color)
            mCheckedBackFocus = value
            setView()
        End Set
    End Property

    ''' <summary>チェックなし＆非フォーカスの文字色を設定または取得します。</summary>
    Public Property CheckedForeColor() As Color
        Get
            Return mCheckedForeNormal
        End Get
        Set(ByVal value As Color)
            mCheckedForeNormal = value
            setView()
        End Set
    End Property
    ''' <summary>チェックなし＆フォーカス有の文字色を設定または取得します。</summary>
    Public Property CheckedForeFocusColor() As Color
        Get
            Return mCheckedForeFocus
        End Get
        Set(ByVal value As Color)
            mCheckedForeFocus = value
            setView()
        End Set
    End Property

    ''' <summary>チェックなし＆非フォーカスのフォントを設定または取得します。</summary>
    Public Property CheckedFont() As Font
        Get
            Return mCheckedFontNormal
        End Get
        Set(ByVal value As Font)
            mCheckedFontNormal = value
            setView()
        End Set
    End Property
    ''' <summary>チェックなし＆フォーカス有のフォントを設定または取得します。</summary>
    Public Property CheckedFocusFont() As Font
        Get
            Return mCheckedFontFocus
        End Get
        Set(ByVal value As Font)
            mCheckedFontFocus = value
            setView()
        End Set
    End Property


    ''' <summary>非フォーカス時の背景色を設定または取得します。</summary>
    Public Overloads Property BackColor() As Color Implements IControlBasis.BackColor
        Get
            Return mBackNormal
        End Get
        Set(ByVal value As Color)
            mBackNormal = value

            ' A Color field left at Nothing is Color.Empty, so the fill-in runs only for a real
            ' colour. It copies the value only into fields that are still empty. For example,
            ' setting BackColor to White on a fresh control makes all four background fields
            ' White. If BackFocus was already Yellow, it keeps Yellow.
            If value = Nothing = False Then
                If mBackFocus = Nothing Then mBackFocus = value
                If mCheckedBackNormal = Nothing Then mCheckedBackNormal = value
                If mCheckedBackFocus = Nothing Then mCheckedBackFocus = value
            End If

            setView()
        End Set
    End Property
    ''' <summary>フォーカス時の背景色を設定または取得します。</summary>
    Public Property BackFocus() As Color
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

            ' Same seeding rule as BackColor: any of the three other foreground fields that is
            ' still Color.Empty takes this colour. Fields already set are left alone.
            If value = Nothing = False Then
                If mForeFocus = Nothing Then mForeFocus = value
                If mCheckedForeNormal = Nothing Then mCheckedForeNormal = value
                If mCheckedForeFocus = Nothing Then mCheckedForeFocus = value
            End If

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

    ''' <summary>非フォーカス時のフォントを設定または取得します。</summary>
    Public Overloads Property Font() As Font
        Get
            Return mFontNormal
        End Get
        Set(ByVal value As Font)
            mFontNormal = value

            ' The constructor already gives all four font fields a font, so this seeding only
            ' takes effect for a field that was later set to Nothing. Setting Font alone does not
            ' change the focused or checked fonts.
            If value Is Nothing = False Then
                If mFontFocus Is Nothing Then mFontFocus = value
                If mCheckedFontNormal Is Nothing Then mCheckedFontNormal = value
                If mCheckedFontFocus Is Nothing Then mCheckedFontFocus = value
            End If

            setView()
        End Set
    End Property
    ''' <summary>フォーカス時のフォントを設定または取得します。</summary>
    Public Property FocusFont() As Font
        Get
            Return mFontFocus
        End Get
        Set(ByVal value As Font)
            mFontFocus = value
            setView()
        End Set
    End Property

    ''' <summary>この部品の値があるかを取得します。</summary>
    Public ReadOnly Property HasValue() As Boolean Implements IControlInputBasis.HasValue
        Get
            ' Walks every control sharing this control's parent, this one included. The first
            ' checked RadioButton found ends the search with True, so a choice anywhere among the
            ' siblings counts as a value.
            If Me.Parent Is Nothing = False Then
                Dim enmChild As IEnumerator = Me.Parent.Controls.GetEnumerator
                While enmChild.MoveNext
                    Dim ctlChild As Control = CType(enmChild.Current, Control)
                    If TypeOf ctlChild Is RadioButton Then
                        Dim rdo As RadioButton = CType(ctlChild, RadioButton)
                        If rdo.Checked Then
                            ' Assigning to the property name sets the return value, and Exit
                            ' Property returns it without reaching the fallback below.
                            HasValue = True
                            Exit Property
                        End If
                    End If
                End While
            End If
            ' Reached with no parent, or when no sibling radio button is checked. In the second
            ' case Checked is False too, so the result is False.
            Return Checked
        End Get
    End Property
    ''' <summary>値が必須かを設定または取得します。</summary>
    Public Property NeedValue() As Boolean Implements IControlInputBasis.NeedValue
        Get
            Return mNeedValue
        End Get
        Set(ByVal value As Boolean)
            ' Only stored here; nothing in this class reads it.
            mNeedValue = value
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

    Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
        ' The base handler runs first, so setView sees the new Checked value. The same order holds
        ' in the focus handlers below, where Focused has already changed.
        MyBase.OnCheckedChanged(e)

        setView()
    End Sub
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)

        setView()
    End Sub
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)

        setView()
    End Sub
    Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        MyBase.OnPreviewKeyDown(e)

        ' With UseKeyFocusTab False, a plain Tab is marked as an input key so it reaches the
        ' control instead of moving focus. Ctrl+Tab and Alt+Tab are left to the default handling.
        If mUseKeyFocusTab = False And e.KeyCode = Keys.Tab And e.Control = False And e.Alt = False Then
            e.IsInputKey = True
        End If
        ' With UseKeyFocusEnter True, a plain Enter is marked as an input key so the control's key
        ' events receive it. Enter with Ctrl or Alt is not claimed.
        If mUseKeyFocusEnter And e.KeyCode = Keys.Enter And e.Control = False And e.Alt = False Then
            e.IsInputKey = True
        End If
    End Sub

    Private Function getContainerFont() As Font
        ' Returns the font of Me.Container only when that container object is itself a Control; in
        ' every other case it returns Nothing.
        If Me.Container Is Nothing = False Then
            If TypeOf Me.Container Is Control Then
                Return CType(Me.Container, Control).Font
            End If
        End If

        Return Nothing
    End Function

    Private Sub setView()
        ' Picks one of four field sets. Focused and checked uses the checked-focus fields, focused
        ' only uses the focus fields, checked only uses the checked-normal fields, and neither
        ' uses the normal fields. Until a colour is set, Color.Empty is what gets handed to the
        ' base control.
        If Me.Focused Then
            If Me.Checked Then
                MyBase.ForeColor = mCheckedForeFocus
                MyBase.BackColor = mCheckedBackFocus
                MyBase.Font = mCheckedFontFocus
            Else
                MyBase.ForeColor = mForeFocus
                MyBase.BackColor = mBackFocus
                MyBase.Font = mFontFocus
            End If
        Else
            If Me.Checked Then
                MyBase.ForeColor = mCheckedForeNormal
                MyBase.BackColor = mCheckedBackNormal
                MyBase.Font = mCheckedFontNormal
            Else
                MyBase.ForeColor = mForeNormal
                MyBase.BackColor = mBackNormal
                MyBase.Font = mFontNormal
            End If
        End If
    End Sub

#Region " Member Variable Area "
    ''' <summary>
    ''' Every colour field starts as Color.Empty. The setters above treat that as unset, which is
    ''' what makes their seeding work.
    ''' </summary>
    Private mBackFocus As Color = Nothing
    Private mBackNormal As Color = Nothing
    Private mForeFocus As Color = Nothing
    Private mForeNormal As Color = Nothing
    Private mFontNormal As Font = Nothing
    Private mFontFocus As Font = Nothing

    Private mCheckedBackFocus As Color = Nothing
    Private mCheckedBackNormal As Color = Nothing
    Private mCheckedForeFocus As Color = Nothing
    Private mCheckedForeNormal As Color = Nothing
    Private mCheckedFontNormal As Font = Nothing
    Private mCheckedFontFocus As Font = Nothing

    Private mUseKeyFocusEnter As Boolean = False
    ''' <summary>
    ''' By default Tab moves focus normally and Enter is not claimed as an input key.
    ''' </summary>
    Private mUseKeyFocusTab As Boolean = True
    Private mNeedValue As Boolean = False
#End Region

#Region " Constructor Area "
    Public Sub New()
        MyBase.new()

        ' Both start as the same face and size. Only the style differs, so focus shows as bold.
        mFontNormal = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        mFontFocus = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)

        ' The checked fonts share the same Font instances as the unchecked ones until a setter
        ' replaces them.
        mCheckedFontNormal = mFontNormal
        mCheckedFontFocus = mFontFocus

        ' Applies the initial state at once, so the base control shows the regular font before any
        ' property is set.
        setView()
    End Sub
#End Region

End Class
