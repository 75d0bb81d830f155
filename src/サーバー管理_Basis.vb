''' <summary>
''' Recolors controls as they are added, using the public color fields as one shared palette for
''' buttons, text-style inputs and progress bars. OnControlAdded intercepts each addition and passes
''' setColor either the control itself or, for Panel, GroupBox and CustomPanel, each of its direct
''' children. setColor picks colors by exact runtime type and reads the fields at that moment, so
''' changing a field later does not recolor controls already added.
''' </summary>
Public Class サーバー管理_Basis

    '////////////////////////////////////////////////////////////////////////
    ' その他宣言
    '////////////////////////////////////////////////////////////////////////
    Public TEXT_BACK_COLOR As Color = Color.White
    Public TEXT_FORE_COLOR As Color = Color.Black
    Public TEXT_FORCUS_BACK_COLOR As Color = Color.FromArgb(&HFFC7EAFB)
    Public TEXT_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF007192)

    Public BUTTON_BACK_COLOR As Color = Color.FromArgb(&HFF3399FF)
    Public BUTTON_FORE_COLOR As Color = Color.White
    ''' <summary>
    ''' Field initializers run in declaration order, so this copies the button back color at
    ''' construction; Color is a structure, so reassigning BUTTON_BACK_COLOR later leaves this value
    ''' unchanged.
    ''' </summary>
    Public BUTTON_FORCUS_BACK_COLOR As Color = BUTTON_BACK_COLOR
    Public BUTTON_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF000066)
    Public BUTTON_FORCUS_FORE_COLOR_BOLD As Color = Color.Yellow

    '////////////////////////////////////////////////////////////////////////
    ' 各コントロールへの色セット
    '////////////////////////////////////////////////////////////////////////
    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        MyBase.OnControlAdded(e)

        '対象コントロール追加時に割り込み処理をかける
        Dim controlType = e.Control.GetType
        ' Only one level of children is colored here: controls nested inside a child container, or
        ' added to the panel after the panel itself was added, are not reached.
        If controlType Is GetType(Panel) Or controlType Is GetType(GroupBox) Or controlType Is GetType(CustomPanel) Then
            For i = 0 To e.Control.Controls.Count - 1
                Me.setColor(e.Control.Controls.Item(i))
            Next
        Else
            Me.setColor(e.Control)
        End If

    End Sub

    '////////////////////////////////////////////////////////////////////////
    ' 色割り当て
    '////////////////////////////////////////////////////////////////////////
    Private Sub setColor(ByRef cntControl As System.Windows.Forms.Control)

        Dim controlType = cntControl.GetType

        ' Types are matched with Is against the exact type, so a subclass of any listed control
        ' matches no branch and keeps its own colors.
        If controlType Is GetType(ControlBasisButton) Then
            Dim cntDest = CType(cntControl, ControlBasisButton)
            cntDest.BackColor = Me.BUTTON_BACK_COLOR
            cntDest.ForeColor = Me.BUTTON_FORE_COLOR
            cntDest.BackFocus = Me.BUTTON_FORCUS_BACK_COLOR
            ' The focus text color follows the button's focus font: a bold FocusFont gets the bold
            ' color, while no font or a non-bold one gets the ordinary focus color.
            If cntDest.FocusFont Is Nothing Then
                cntDest.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
            ElseIf cntDest.FocusFont.Bold Then
                cntDest.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR_BOLD
            Else
                cntDest.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
            End If
        ElseIf controlType Is GetType(ControlBasisCombobox) Then
            Dim cntDest = CType(cntControl, ControlBasisCombobox)
            cntDest.BackColor = Me.TEXT_BACK_COLOR
            cntDest.ForeColor = Me.TEXT_FORE_COLOR
            cntDest.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
            cntDest.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR
        ElseIf controlType Is GetType(ControlBasisListbox) Then
            Dim cntDest = CType(cntControl, ControlBasisListbox)
            cntDest.BackColor = Me.TEXT_BACK_COLOR
            cntDest.ForeColor = Me.TEXT_FORE_COLOR
            cntDest.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
            cntDest.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR
        ElseIf _
            controlType Is GetType(ControlBasisTextbox) _
        OrElse _
            controlType Is GetType(ControlBasisTextboxDate) _
        OrElse _
            controlType Is GetType(ControlBasisTextboxCodeOnly) _
        OrElse _
            controlType Is GetType(ControlBasisTextboxNumberOnly) Then
            ' All four textbox types are colored through the ControlBasisTextbox color properties
            ' via this one cast.
            Dim cntDest = CType(cntControl, ControlBasisTextbox)
            cntDest.BackColor = Me.TEXT_BACK_COLOR
            cntDest.ForeColor = Me.TEXT_FORE_COLOR
            cntDest.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
            cntDest.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR
        ElseIf controlType Is GetType(ProgressBar) Then
            Dim cntDest = CType(cntControl, ProgressBar)
            ' Only ForeColor is set, using the button back color; the progress bar's BackColor is
            ' left unchanged.
            cntDest.ForeColor = Me.BUTTON_BACK_COLOR
        End If

    End Sub

End Class
