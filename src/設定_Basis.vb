' Gives controls a fixed color scheme as they are added to a form derived from this class.
' OnControlAdded passes each newly added control to setColor, which chooses colors by the
' control's exact runtime type. For panels and group boxes, setColor recurses into their children
' so nested inputs get the same scheme. The public color fields are read only at add time, so
' later changes to them do not recolor controls already added.
Option Compare Text

Public Class 設定_Basis
    Inherits Mirenia.FormBasisContents

    ' ========================================
    ' * フォントの色の設定
    '
    ' 通常のテキストボックスのフォントの太さ、色等々

    Public TEXT_BACK_COLOR As Color = Color.White
    Public TEXT_FORE_COLOR As Color = Color.Black
    Public TEXT_FORCUS_BACK_COLOR As Color = Color.FromArgb(&HFFCCFA75)
    Public TEXT_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF517211)

    Public BUTTON_BACK_COLOR As Color = Color.FromArgb(&HFF66CC00)
    Public BUTTON_FORE_COLOR As Color = Color.White
    ''' <summary>
    ''' Field initializers run in declaration order, so BUTTON_BACK_COLOR is already set here and a
    ''' focused button keeps its normal background.
    ''' </summary>
    Public BUTTON_FORCUS_BACK_COLOR As Color = BUTTON_BACK_COLOR
    Public BUTTON_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF003333)
    Public BUTTON_FORCUS_FORE_COLOR_BOLD As Color = Color.FromArgb(&HFFCC00FF)

    Protected Overloads Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        MyBase.OnControlAdded(e)
        Me.setColor(e.Control)
    End Sub

    Private Sub setColor(ByRef cntControl As Control)

        ' Comparing types with Select Case matches exact types only, so a subclass of a listed
        ' control falls through and gets no colors.
        Select Case cntControl.GetType

            Case GetType(ControlBasisButton)
                Dim ctl As ControlBasisButton = cntControl

                ctl.BackColor = Me.BUTTON_BACK_COLOR
                ctl.ForeColor = Me.BUTTON_FORE_COLOR

                ctl.BackFocus = Me.BUTTON_FORCUS_BACK_COLOR
                ' A bold focus font gets its own fore color, while a missing or regular focus font
                ' gets the plain focus color.
                If ctl.FocusFont Is Nothing Then
                    ctl.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
                Else
                    If ctl.FocusFont.Bold Then
                        ctl.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR_BOLD
                    Else
                        ctl.ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
                    End If
                End If

            Case GetType(ControlBasisCombobox)
                Dim ctl As ControlBasisCombobox = cntControl
                ctl.BackColor = Me.TEXT_BACK_COLOR
                ctl.ForeColor = Me.TEXT_FORE_COLOR
                ctl.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
                ctl.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR

            Case GetType(ControlBasisListbox)
                Dim ctl As ControlBasisListbox = cntControl
                ctl.BackColor = Me.TEXT_BACK_COLOR
                ctl.ForeColor = Me.TEXT_FORE_COLOR
                ctl.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
                ctl.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR

            ' Each textbox variant is listed separately because the exact-type match would
            ' otherwise skip it.
            Case GetType(ControlBasisTextbox), _
                 GetType(ControlBasisTextboxDate), _
                 GetType(ControlBasisTextboxCodeOnly), _
                 GetType(ControlBasisTextboxNumberOnly)
                Dim ctl As ControlBasisTextbox = cntControl
                ctl.BackColor = Me.TEXT_BACK_COLOR
                ctl.ForeColor = Me.TEXT_FORE_COLOR
                ctl.BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
                ctl.ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR

            Case GetType(Panel), _
                 GetType(GroupBox), _
                 GetType(CustomPanel)
                ' Recursing here colors nested controls, since OnControlAdded fires only for the
                ' form's direct children.
                For shtCnt As Integer = 0 To cntControl.Controls.Count - 1
                    Me.setColor(cntControl.Controls(shtCnt))
                Next

        End Select
    End Sub
End Class
