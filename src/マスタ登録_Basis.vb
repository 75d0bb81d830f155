''' <summary>
''' Applies one color and focus-font scheme to controls as they are added to this container.
''' OnControlAdded hands setColor either the added control or, when it is exactly a Panel, GroupBox
''' or CustomPanel, that container's current direct children. setColor matches the exact runtime
''' type and copies the public color fields onto the control. Controls added to such a container
''' afterwards, and controls nested deeper, do not pass through here.
''' </summary>
Public Class マスタ登録_Basis

    Public TEXT_BACK_COLOR As Color = Color.White
    Public TEXT_FORE_COLOR As Color = Color.Black
    Public TEXT_FORCUS_BACK_COLOR As Color = Color.FromArgb(&HFFC7EAFB)
    Public TEXT_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF007192)

    Public BUTTON_BACK_COLOR As Color = Color.FromArgb(&HFF3399FF)
    Public BUTTON_FORE_COLOR As Color = Color.White
    ''' <summary>
    ''' This value is copied from BUTTON_BACK_COLOR when the instance is built. Color is a
    ''' structure, so later changes to BUTTON_BACK_COLOR do not carry over.
    ''' </summary>
    Public BUTTON_FORCUS_BACK_COLOR As Color = BUTTON_BACK_COLOR
    Public BUTTON_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF000066)
    Public BUTTON_FORCUS_FORE_COLOR_BOLD As Color = Color.Yellow

    '***************************************
    'OnControlAdded
    '***************************************
    Protected Overrides Sub OnControlAdded(e As System.Windows.Forms.ControlEventArgs)
        MyBase.OnControlAdded(e)

        Dim cntType As Type = e.Control.GetType
        ' The type comparison is exact, so a class derived from Panel or GroupBox goes to the Else
        ' branch, where setColor matches none of its cases.
        If cntType Is GetType(Panel) Or _
           cntType Is GetType(GroupBox) Or _
           cntType Is GetType(CustomPanel) Then

            For intIndex As Integer = 0 To e.Control.Controls.Count - 1
                setColor(e.Control.Controls(intIndex))
            Next

        Else

            setColor(e.Control)

        End If
    End Sub
    Private Sub setColor(ByRef cntControl As Control)

        Dim cntType As Type = cntControl.GetType
        If cntType Is GetType(ControlBasisButton) Then

            With DirectCast(cntControl, ControlBasisButton)
                .BackColor = BUTTON_BACK_COLOR
                .ForeColor = BUTTON_FORE_COLOR
                .BackFocus = BUTTON_FORCUS_BACK_COLOR
                ' Long captions on narrow buttons get the smaller focus font. For example, six
                ' characters on a 100-pixel button give 10 pt, while the same text at 120 pixels
                ' gives 11.25 pt.
                If .Text.Length >= 6 And .Size.Width <= 110 Then
                    .FocusFont = New Font("MS UI Gothic", 10, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
                Else
                    .FocusFont = New Font("MS UI Gothic", 11.25, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
                End If
                ' The focused fore color follows the focus font's Bold flag, using the
                ' bold-specific color when that flag is set.
                If .FocusFont Is Nothing Then
                    .ForeFocusColor = BUTTON_FORCUS_FORE_COLOR
                ElseIf .FocusFont.Bold Then
                    .ForeFocusColor = BUTTON_FORCUS_FORE_COLOR_BOLD
                Else
                    .ForeFocusColor = BUTTON_FORCUS_FORE_COLOR
                End If
            End With

        ElseIf cntType Is GetType(ControlBasisCombobox) Then

            With DirectCast(cntControl, ControlBasisCombobox)
                .BackColor = TEXT_BACK_COLOR
                .ForeColor = TEXT_FORE_COLOR
                .BackFocusColor = TEXT_FORCUS_BACK_COLOR
                .ForeFocusColor = TEXT_FORCUS_FORE_COLOR
            End With

        ElseIf cntType Is GetType(ControlBasisListbox) Then

            With DirectCast(cntControl, ControlBasisListbox)
                .BackColor = TEXT_BACK_COLOR
                .ForeColor = TEXT_FORE_COLOR
                .BackFocusColor = TEXT_FORCUS_BACK_COLOR
                .ForeFocusColor = TEXT_FORCUS_FORE_COLOR
            End With

        ElseIf cntType Is GetType(ControlBasisTextbox) OrElse _
               cntType Is GetType(ControlBasisTextboxDate) OrElse _
               cntType Is GetType(ControlBasisTextboxCodeOnly) OrElse _
               cntType Is GetType(ControlBasisTextboxNumberOnly) Then

            ' For this cast to succeed, all four textbox types must be ControlBasisTextbox or
            ' derive from it; otherwise it throws at run time.
            With DirectCast(cntControl, ControlBasisTextbox)
                .BackColor = TEXT_BACK_COLOR
                .ForeColor = TEXT_FORE_COLOR
                .BackFocusColor = TEXT_FORCUS_BACK_COLOR
                .ForeFocusColor = TEXT_FORCUS_FORE_COLOR
            End With

        End If

    End Sub

End Class
