' A list box with normal, focus and selection color pairs. The normal and focus pairs are applied
' to the base control on focus changes, guarded by the same ActiveControl test as the other input
' controls. OnDrawItem paints each item itself using all three pairs. Selection colors default to
' black on yellow and are read only when drawing items. HasValue is true when at least one item is
' selected.
Option Compare Text
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
''' <summary>コントロール基本類-リストボックス</summary>
Public Class ControlBasisListbox
    Inherits System.Windows.Forms.ListBox
    Implements IControlBasis
    Implements IControlInputBasis

    Private mBackFocus As Color = New Color
    Private mBackNormal As Color = New Color
    Private mForeFocus As Color = New Color
    Private mForeNormal As Color = New Color

    ''' <summary>
    ''' Read only by OnDrawItem. Setting them stores the value without repainting.
    ''' </summary>
    Private mSelectionBackColor As Color = New Color
    Private mSelectionForeColor As Color = New Color

    Private mUseKeyFocusEnter As Boolean = False
    Private mUseKeyFocusTab As Boolean = True

    Private mNeedValue As Boolean = False

    Public Sub New()

        mBackNormal = Color.White
        mForeNormal = Color.Black
        mBackFocus = mBackNormal
        mForeFocus = mForeNormal
        mSelectionBackColor = Color.Yellow
        mSelectionForeColor = Color.Black

        MyBase.BackColor = mBackNormal
        MyBase.ForeColor = mForeNormal

    End Sub
    Public Property BackColor() As Color Implements IControlBasis.BackColor
        Get
            Return mBackNormal
        End Get
        Set(ByVal value As Color)
            mBackNormal = value

            ' While this control is active, the focus color is showing, so a new normal color is
            ' only stored until LostFocus. Without a form it is applied immediately.
            If Not MyBase.FindForm() Is Nothing Then
                Dim conActiveControl As Control = MyBase.FindForm().ActiveControl
                If Not conActiveControl Is Nothing Then
                    If conActiveControl.Equals(Me) Then
                        Exit Property
                    End If
                End If
            End If

            MyBase.BackColor = mBackNormal

        End Set
    End Property

    Public Property BackFocusColor() As Color
        Get
            Return mBackFocus
        End Get
        Set(ByVal value As Color)
            mBackFocus = value

            ' A new focus color shows at once only when this control is active. Otherwise
            ' OnGotFocus applies it.
            If Not MyBase.FindForm() Is Nothing Then
                Dim conActiveControl As Control = MyBase.FindForm().ActiveControl
                If Not conActiveControl Is Nothing Then
                    If conActiveControl.Equals(Me) Then
                        MyBase.BackColor = mBackFocus
                    End If
                End If
            End If

        End Set
    End Property
    Public Shadows Property ForeColor() As Color
        Get
            Return mForeNormal
        End Get
        Set(ByVal value As Color)
            mForeNormal = value

            If Not MyBase.FindForm() Is Nothing Then
                Dim conActiveControl As Control = MyBase.FindForm().ActiveControl
                If Not conActiveControl Is Nothing Then
                    If conActiveControl.Equals(Me) Then
                        Exit Property
                    End If
                End If
            End If

            MyBase.ForeColor = mForeNormal

        End Set
    End Property
    Public Property ForeFocusColor() As Color
        Get
            Return mForeFocus
        End Get
        Set(ByVal value As Color)
            mForeFocus = value

            If Not MyBase.FindForm() Is Nothing Then
                Dim conActiveControl As Control = MyBase.FindForm().ActiveControl
                If Not conActiveControl Is Nothing Then
                    If conActiveControl.Equals(Me) Then
                        MyBase.ForeColor = mForeFocus
                    End If
                End If
            End If

        End Set
    End Property

    Public ReadOnly Property HasValue() As Boolean Implements IControlInputBasis.HasValue
        Get

            If MyBase.Items.Count <= 0 Then Return False
            ' Selection is what counts here: an empty list or no selected index gives False.
            If MyBase.SelectedIndices.Count <= 0 Then Return False
            Return True

        End Get
    End Property
    Public Property NeedValue() As Boolean Implements IControlInputBasis.NeedValue
        Get
            Return mNeedValue
        End Get
        Set(ByVal value As Boolean)
            mNeedValue = value
        End Set
    End Property

    ''' <summary>
    ''' Used as the fill for selected items in OnDrawItem.
    ''' </summary>
    Public Property SelectionBackColor() As Color
        Get
            Return mSelectionBackColor
        End Get
        Set(ByVal value As Color)
            mSelectionBackColor = value
        End Set
    End Property
    Public Property SelectionForeColor() As Color
        Get
            Return mSelectionForeColor
        End Get
        Set(ByVal value As Color)
            mSelectionForeColor = value
        End Set
    End Property
    Public Property UseKeyFocusEnter() As Boolean Implements IControlInputBasis.UseKeyFocusEnter
        Get
            Return mUseKeyFocusEnter
        End Get
        Set(ByVal value As Boolean)
            mUseKeyFocusEnter = value
        End Set
    End Property
    Public Property UseKeyFocusTab() As Boolean Implements IControlInputBasis.UseKeyFocusTab
        Get
            Return mUseKeyFocusTab
        End Get
        Set(ByVal value As Boolean)
            mUseKeyFocusTab = value
        End Set
    End Property
    ''' <summary>
    ''' Windows Forms calls this only in an owner-draw DrawMode. The base handler runs first, then
    ''' the item is painted over its whole bounds.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        ' Index is -1 when there is no item to draw, for example in an empty list that has focus.
        ' Items(e.Index) would fail with it.
        If e.Index < 0 Then Exit Sub
        If MyBase.Items.Count < 1 Then Exit Sub

        Dim rectDraw As Rectangle = e.Bounds
        Dim strText As String = MyBase.Items(e.Index).ToString
        Dim colBackground As New Color
        Dim colForeground As New Color


        Dim brush As Brush

        colBackground = Nothing
        ' The selected state wins over focus: a selected item that also carries the focus state
        ' still gets the selection colors. Focus here is the item's focus state, and all other
        ' items get the normal colors.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            colBackground = mSelectionBackColor
        Else
            If (e.State And DrawItemState.Focus) = DrawItemState.Focus Then
                colBackground = mBackFocus
            Else
                colBackground = mBackNormal
            End If
        End If

        ' Each brush is disposed right after use because it holds a GDI+ resource.
        brush = New SolidBrush(colBackground)
        e.Graphics.FillRectangle(brush, e.Bounds)
        brush.Dispose()
        brush = Nothing
        ' Empty text skips the text pass and leaves only the filled background.
        If strText.Length > 0 Then

            colForeground = Nothing
            ' The text color follows the same precedence as the background: selection, then item
            ' focus, then normal.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                colForeground = mSelectionForeColor
            Else
                If (e.State And DrawItemState.Focus) = DrawItemState.Focus Then
                    colForeground = mForeFocus
                Else
                    colForeground = mForeNormal
                End If
            End If

            brush = New SolidBrush(colForeground)
            ' The text is drawn from the item's top-left corner in the control's font.
            e.Graphics.DrawString(strText, Me.Font, brush, rectDraw.X, rectDraw.Y)
            brush.Dispose()
            brush = Nothing

        End If

    End Sub
    ''' <summary>
    ''' The focus pair is applied after the base handler, and OnLostFocus restores the normal pair.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        MyBase.BackColor = mBackFocus
        MyBase.ForeColor = mForeFocus
    End Sub
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        MyBase.BackColor = mBackNormal
        MyBase.ForeColor = mForeNormal
    End Sub
    Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        MyBase.OnPreviewKeyDown(e)
        ' Tab is taken as input only when UseKeyFocusTab is off, and Enter only when
        ' UseKeyFocusEnter is on, both without Ctrl or Alt.
        If Not mUseKeyFocusTab And e.KeyCode = Keys.Tab AndAlso Not e.Control And Not e.Alt Then
            e.IsInputKey = True
        End If
        If mUseKeyFocusEnter And e.KeyCode = Keys.Enter AndAlso Not e.Control And Not e.Alt Then
            e.IsInputKey = True
        End If
    End Sub


End Class
