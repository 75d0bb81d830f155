Option Compare Text

''' <summary>
''' Row of the twelve function-key buttons F1 to F12 at the foot of an accept screen. Each button
''' keeps a normal caption and a caption shown while Ctrl is held (IsCtrlDown). The owning form
''' routes the keys; a caption of "\n" marks a line break.
''' </summary>
Public Class FunctionButtonSet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>ファンクションボタン(通常表記とCtrl表記を持つ)</summary>
    Public Class FunctionButton
        Inherits ControlBasisButton

        ''' <summary>Ctrlを押していない時の表記</summary>
        Public Property TextNormal As String = String.Empty
        ''' <summary>Ctrlを押している時の表記</summary>
        Public Property TextControl As String = String.Empty

        ''' <summary>
        ''' An empty caption disables the button, so its key does nothing.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                MyBase.Text = value.Replace("\n", vbCrLf)
                Me.Enabled = (value.Length > 0)
            End Set
        End Property
    End Class

    Private Const BUTTON_COUNT As Integer = 12
    ''' <summary>4個ごとの区切りの幅</summary>
    Private Const GROUP_GAP As Integer = 10
    Private Const BUTTON_GAP As Integer = 2

    Private ReadOnly mButtons As New List(Of FunctionButton)
    Private mIsCtrlDown As Boolean = False
    Private mThemaColor As Color = Color.DimGray
    Private mThemaForeColor As Color = Color.White

    ''' <summary>Ctrl押下状態が変わった時に発生します。</summary>
    Public Event CtrlDownChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        MyBase.New()
        ' The accept screen's designer gives the set a transparent background.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        For intI As Integer = 0 To BUTTON_COUNT - 1
            Dim btn As New FunctionButton
            btn.Name = "F" & (intI + 1).ToString
            btn.TabStop = False
            btn.Font = New Font(Me.Font.FontFamily, 9.0!)
            btn.FocusFont = New Font(Me.Font.FontFamily, 9.0!, FontStyle.Bold)
            btn.Text = String.Empty
            mButtons.Add(btn)
            Controls.Add(btn)
        Next
        applyThema()
    End Sub

    ''' <summary>ファンクションボタン(0:F1 … 11:F12)</summary>
    Public ReadOnly Property F As List(Of FunctionButton)
        Get
            Return mButtons
        End Get
    End Property

    ''' <summary>
    ''' Ctrl押下状態。変わると全ボタンの表記を切り替え、CtrlDownChangedを発生させます。
    ''' </summary>
    Public Property IsCtrlDown As Boolean
        Get
            Return mIsCtrlDown
        End Get
        Set(ByVal value As Boolean)
            If mIsCtrlDown = value Then Return
            mIsCtrlDown = value
            For Each btn As FunctionButton In mButtons
                btn.Text = If(value, btn.TextControl, btn.TextNormal)
            Next
            RaiseEvent CtrlDownChanged(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>ボタンの背景色</summary>
    Public Property ThemaColor As Color
        Get
            Return mThemaColor
        End Get
        Set(ByVal value As Color)
            mThemaColor = value
            applyThema()
        End Set
    End Property

    ''' <summary>ボタンの文字色</summary>
    Public Property ThemaForeColor As Color
        Get
            Return mThemaForeColor
        End Get
        Set(ByVal value As Color)
            mThemaForeColor = value
            applyThema()
        End Set
    End Property

    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        ' Twelve equal buttons in three groups of four, like the keys on a keyboard.
        Dim intWidth As Integer = (ClientSize.Width - GROUP_GAP * 2 - BUTTON_GAP * (BUTTON_COUNT - 3)) \ BUTTON_COUNT
        If intWidth < 1 Then Return
        Dim intLeft As Integer = 0
        For intI As Integer = 0 To mButtons.Count - 1
            If intI > 0 Then intLeft += If(intI Mod 4 = 0, GROUP_GAP, BUTTON_GAP)
            mButtons(intI).SetBounds(intLeft, 0, intWidth, ClientSize.Height)
            intLeft += intWidth
        Next
    End Sub

    Private Sub applyThema()
        For Each btn As FunctionButton In mButtons
            btn.BackColor = mThemaColor
            btn.BackFocus = mThemaColor
            btn.ForeColor = mThemaForeColor
            btn.ForeFocusColor = mThemaForeColor
        Next
    End Sub

End Class
