
''' <summary>
''' 各処理のフォームベース
''' </summary>
''' <remarks></remarks>
Partial Public Class 上流連携_Basis

#Region "Color"

    ''' <summary>
    ''' Gives derived forms one color scheme: each control added to the form is colored by its exact
    ''' type in setColor, and a panel or group box has its current children colored instead. The
    ''' colors are read when a control is added, so changing these fields later does not recolor
    ''' controls already present.
    ''' </summary>
    Public TEXT_BACK_COLOR As Color = Color.White
    Public TEXT_FORE_COLOR As Color = Color.Black

    Public TEXT_FORCUS_BACK_COLOR As Color = Color.FromArgb(&HFFC7EAFB)
    Public TEXT_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF007192)

    Public BUTTON_BACK_COLOR As Color = Color.FromArgb(&HFF3399FF)
    Public BUTTON_FORE_COLOR As Color = Color.White

    ''' <summary>
    ''' Color is a structure, so this copies the button back color once; focused buttons keep the
    ''' same background, and a later change to BUTTON_BACK_COLOR does not reach this field.
    ''' </summary>
    Public BUTTON_FORCUS_BACK_COLOR As Color = Me.BUTTON_BACK_COLOR
    Public BUTTON_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF000066)
    Public BUTTON_FORCUS_FORE_COLOR_BOLD As Color = Color.Yellow

#End Region

    Public Sub New()
        MyBase.New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    'フォームデザイナーで作成されたコントロールはConsoleAddイベントが発生しないので
    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)

        ' Select Case on a Type compares for equality, so a subclass of Panel falls to Case Else.
        ' Only direct children are colored, so controls inside a nested container are not.
        Select Case e.Control.GetType
            Case GetType(Panel), GetType(GroupBox), GetType(CustomPanel)
                For i As Integer = 0 To e.Control.Controls.Count - 1
                    setColor(e.Control.Controls.Item(i))
                Next
            Case Else
                setColor(e.Control)
        End Select
    End Sub

    Private Sub setColor(ByRef cntControl As Control)
        Select Case cntControl.GetType
            Case GetType(ControlBasisButton)
                Dim btn As ControlBasisButton = CType(cntControl, ControlBasisButton)
                btn.BackColor = Me.BUTTON_BACK_COLOR
                btn.ForeColor = Me.BUTTON_FORE_COLOR
                btn.BackFocus = Me.BUTTON_FORCUS_BACK_COLOR
                ' With no FocusFont the normal focus fore color is used; a bold FocusFont switches
                ' it to yellow.
                If btn.FocusFont Is Nothing Then
                    btn.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
                ElseIf btn.FocusFont.Bold Then
                    btn.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR_BOLD
                Else
                    btn.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
                End If

            Case GetType(ControlBasisCombobox)
                Dim cmb As ControlBasisCombobox = CType(cntControl, ControlBasisCombobox)
                cmb.BackColor = Me.TEXT_BACK_COLOR
                cmb.ForeColor = Me.TEXT_FORE_COLOR
                cmb.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
                cmb.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR

            Case GetType(ControlBasisListbox)
                Dim lst As ControlBasisListbox = CType(cntControl, ControlBasisListbox)
                lst.BackColor = Me.TEXT_BACK_COLOR
                lst.ForeColor = Me.TEXT_FORE_COLOR
                lst.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
                lst.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR

            ' All four types are cast to ControlBasisTextbox, so each of the other three must
            ' derive from it, or the CType fails at run time.
            Case GetType(ControlBasisTextbox), GetType(ControlBasisTextboxDate), _
                 GetType(ControlBasisTextboxCodeOnly), GetType(ControlBasisTextboxNumberOnly)

                Dim txt As ControlBasisTextbox = CType(cntControl, ControlBasisTextbox)
                txt.BackColor = Me.TEXT_BACK_COLOR
                txt.ForeColor = Me.TEXT_FORE_COLOR
                txt.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
                txt.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR
        End Select
    End Sub
End Class
