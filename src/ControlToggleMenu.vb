' Shows a radio button as a push button whose face is an image chosen by its state. Every image
' and Text setter, and the checked and enabled change handlers, calls setView. setView shows the
' image for the current checked state, or falls back to plain text when that image is missing.
' Text is kept apart from the base text so it can be hidden while an image shows and restored
' later. Setting Name also parses its trailing digits into Index.
Option Explicit On

Imports System.Drawing

Public Class ControlToggleMenu
    Inherits System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Stays Integer.MinValue when Name is Nothing or does not end in a digit.
    ''' </summary>
    Private mIndex As Integer = Integer.MinValue
    Private mSelectImage As Image = Nothing
    Private mNormalImage As Image = Nothing
    Private mDisenabledImage As Image = Nothing
    ''' <summary>
    ''' Caption kept here so setView can blank the base text while an image is shown.
    ''' </summary>
    Private mText As String = Nothing

    Public Sub New()
        Me.Appearance = Windows.Forms.Appearance.Button
    End Sub

    Public Property DisenabledImage() As Image
        Get
            Return mDisenabledImage
        End Get
        Set(ByVal value As Image)
            mDisenabledImage = value
            setView()
        End Set
    End Property

    Public ReadOnly Property Index() As Integer
        Get
            Return mIndex
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base Name so every rename recomputes Index from the name's trailing digits.
    ''' </summary>
    Public Overloads Property Name() As String
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
            mIndex = Integer.MinValue
            If value Is Nothing Then
                Return
            End If
            ' Digits are read right to left, so Position is the place value of each one. For
            ' "btn12", '2' gives 2, then '1' adds 10 to make 12, and 'n' stops the loop.
            Dim Position As Integer = 1
            Dim I As Integer
            For I = value.Length - 1 To 0 Step -1
                If Char.IsDigit(value.Chars(I)) = False Then Exit For
                ' The first digit found switches Index from "no number" to 0 before adding, so a
                ' name ending in "0" gives 0 rather than MinValue.
                If mIndex = Integer.MinValue Then mIndex = 0
                mIndex += CInt(Char.GetNumericValue(value.Chars(I))) * Position
                Position *= 10
            Next
        End Set
    End Property

    Public Property NormalImage() As Image
        Get
            Return mNormalImage
        End Get
        Set(ByVal value As Image)
            mNormalImage = value
            setView()
        End Set
    End Property

    Public Property SelectImage() As Image
        Get
            Return mSelectImage
        End Get
        Set(ByVal value As Image)
            mSelectImage = value
            setView()
        End Set
    End Property

    Public Overloads Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
            setView()
        End Set
    End Property

    Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
        MyBase.OnCheckedChanged(e)
        setView()
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        MyBase.OnEnabledChanged(e)
        setView()
    End Sub

    Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        MyBase.OnPreviewKeyDown(e)
        Select Case e.KeyCode
            ' Treating arrows and Tab as input keys keeps them from being used for focus
            ' navigation, so the control receives them.
            Case Keys.Left, Keys.Up, Keys.Right, Keys.Down, Keys.Tab
                e.IsInputKey = True
        End Select
    End Sub

#Region "Method"
    Private Sub setView()
        ' A missing image for the current checked state forces text mode, even when a disabled
        ' image is set.
        If (Not Me.Checked And mNormalImage Is Nothing) Or (Me.Checked And mSelectImage Is Nothing) Then
            MyBase.BackgroundImage = Nothing
            Me.FlatStyle = Windows.Forms.FlatStyle.Standard
            MyBase.Text = mText
            Return
        End If

        Dim disenabled As Boolean = False
        ' The disabled image is used only when one is set; otherwise a disabled control still
        ' shows its normal or selected image.
        If mDisenabledImage IsNot Nothing And Not Me.Enabled Then
            MyBase.BackgroundImage = mDisenabledImage
            disenabled = True
        End If
        If Not disenabled Then
            If Not (Me.Checked) Then
                MyBase.BackgroundImage = mNormalImage
            Else
                MyBase.BackgroundImage = mSelectImage
            End If
        End If

        ' A flat style with no border keeps the button frame from being drawn over the image.
        Me.FlatStyle = Windows.Forms.FlatStyle.Flat
        Me.FlatAppearance.BorderSize = 0
        MyBase.Text = Nothing
    End Sub
#End Region

End Class
