' A combo box that switches between normal and focus fore and back colors as it gains and loses
' focus, reports whether it holds a value, and can claim Tab and Enter as input keys. It starts
' with black text on white, with the focus colors equal to the normal ones. Color setters always
' store the value but apply it to the base control only when it matches the current state, tested
' through the form's ActiveControl. The focus handlers then apply the stored pair for the new
' state. HasValue reads the text first and then the selected CodeItemString or CodeItemInteger
' item.
Option Compare Text
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
''' <summary>コントロール基本類-コンボボックス</summary>
Public Class ControlBasisCombobox
    Inherits System.Windows.Forms.ComboBox
    Implements IControlBasis
    Implements IControlInputBasis


    Private mBackFocus As Color = New Color
    Private mBackNormal As Color = New Color
    Private mForeFocus As Color = New Color
    Private mForeNormal As Color = New Color

    ''' <summary>
    ''' Both key flags are read only in OnPreviewKeyDown.
    ''' </summary>
    Private mUseKeyFocusEnter As Boolean = False
    Private mUseKeyFocusTab As Boolean = True

    Private mNeedValue As Boolean = False


    Public Sub New()

        mBackNormal = Color.White
        mForeNormal = Color.Black
        mBackFocus = mBackNormal
        mForeFocus = mForeNormal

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
            ' only stored and appears on LostFocus. Without a form it is applied immediately.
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

            ' A new focus color is applied at once only when this control is the form's active
            ' control. Otherwise OnGotFocus applies it later.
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

            ' Same rule for the fore color: it is stored, and shown now only when the control is
            ' not active.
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
            ' Any non-empty text counts first, so typed text with no selection is a value. A
            ' selected item with a non-empty label also counts before its code is looked at.
            If Not String.IsNullOrEmpty(MyBase.Text) Then Return True
            If Not MyBase.SelectedItem Is Nothing Then

                ' With empty text, a selected CodeItemString counts only when its Code is
                ' non-empty. A blank placeholder item with code "" gives False.
                If TypeOf (MyBase.SelectedItem) Is CodeItemString Then
                    Dim ciSelect As CodeItemString = MyBase.SelectedItem
                    Return Not String.IsNullOrEmpty(ciSelect.Code)
                End If

                If TypeOf (MyBase.SelectedItem) Is CodeItemInteger Then
                    Dim ciSelect As CodeItemInteger = MyBase.SelectedItem
                    Return ciSelect.Code >= Integer.MinValue
                End If

            End If

            ' No text and no selection gives False. So does a selected item of any other type with
            ' empty text.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Only stored. Nothing in this class reads it.
    ''' </summary>
    Public Property NeedValue() As Boolean Implements IControlInputBasis.NeedValue
        Get
            Return mNeedValue
        End Get
        Set(ByVal value As Boolean)
            mNeedValue = value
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
    ''' The focus colors go onto the base control after the base handler runs, and OnLostFocus puts
    ''' the normal colors back.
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
        ' UseKeyFocusEnter is on, each without Ctrl or Alt. Shift is not checked.
        If Not mUseKeyFocusTab And e.KeyCode = Keys.Tab AndAlso Not e.Control And Not e.Alt Then
            e.IsInputKey = True
        End If
        If mUseKeyFocusEnter And e.KeyCode = Keys.Enter AndAlso Not e.Control And Not e.Alt Then
            e.IsInputKey = True
        End If
    End Sub


End Class
