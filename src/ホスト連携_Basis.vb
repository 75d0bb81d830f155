''' <summary>
''' Applies a fixed color scheme to controls as they are added to this class, including focus colors
''' for its custom button, combo box, list box and text box types. OnControlAdded is the entry
''' point. It passes setColor either the new control or, for a Panel, GroupBox or CustomPanel, each
''' child that container already holds, and setColor picks the colors by exact type. The public
''' color fields are read when a control is added, so changing one later does not recolor controls
''' already in place.
''' </summary>
Public Class ホスト連携_Basis

    Public TEXT_BACK_COLOR As Color = Color.White
    Public TEXT_FORE_COLOR As Color = Color.Black
    Public TEXT_FORCUS_BACK_COLOR As Color = Color.FromArgb(&HFFC7EAFB) ' ff C7 EA FB
    Public TEXT_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF007192) ' ff 00 71 92 濃い青
    Public BUTTON_BACK_COLOR As Color = Color.FromArgb(&HFF3399FF) ' ff 33 99 FF
    Public BUTTON_FORE_COLOR As Color = Color.White
    ''' <summary>
    ''' Copied from BUTTON_BACK_COLOR when the instance is initialized; because Color is a
    ''' structure, later changes to BUTTON_BACK_COLOR do not carry over to this field.
    ''' </summary>
    Public BUTTON_FORCUS_BACK_COLOR As Color = Me.BUTTON_BACK_COLOR
    Public BUTTON_FORCUS_FORE_COLOR As Color = Color.FromArgb(&HFF000066) ' ff 00 00 66
    Public BUTTON_FORCUS_FORE_COLOR_BOLD As Color = Color.Yellow ' ff FF FF 00

    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)

        MyBase.OnControlAdded(e)

        Select Case e.Control.GetType

            ' Only one level is handled here: the container itself is not colored, and controls
            ' nested deeper or added to the container afterwards are not visited.
            Case GetType(System.Windows.Forms.Panel), GetType(System.Windows.Forms.GroupBox), GetType(CustomPanel)
                For i As Integer = 0 To e.Control.Controls.Count - 1

                    Me.setColor(e.Control.Controls(i))

                Next

            Case Else

                Me.setColor(e.Control)

        End Select

    End Sub

    Private Sub setColor(ByRef cntControl As Control)

        ' Matching is on the exact runtime type, so a subclass of any listed type falls to Case
        ' Else and keeps its own colors.
        Select Case cntControl.GetType

            Case GetType(ControlBasisButton)
                With DirectCast(cntControl, ControlBasisButton)
                    .BackColor = Me.BUTTON_BACK_COLOR
                    .ForeColor = Me.BUTTON_FORE_COLOR
                    .BackFocus = Me.BUTTON_FORCUS_BACK_COLOR
                    ' With no focus font the normal dark focus color is used; a bold focus font
                    ' gets yellow instead, and a non-bold one keeps the dark color.
                    If .FocusFont Is Nothing Then
                        .ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
                    Else
                        If .FocusFont.Bold Then
                            .ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR_BOLD
                        Else
                            .ForeFocusColor = Me.BUTTON_FORCUS_FORE_COLOR
                        End If
                    End If
                End With

            Case GetType(ControlBasisCombobox)
                With DirectCast(cntControl, ControlBasisCombobox)
                    .BackColor = Me.TEXT_BACK_COLOR
                    .ForeColor = Me.TEXT_FORE_COLOR
                    .BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
                    .ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR
                End With

            Case GetType(ControlBasisListbox)
                With DirectCast(cntControl, ControlBasisListbox)
                    .BackColor = Me.TEXT_BACK_COLOR
                    .ForeColor = Me.TEXT_FORE_COLOR
                    .BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
                    .ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR
                End With

            Case GetType(ControlBasisTextbox), GetType(ControlBasisTextboxDate), GetType(ControlBasisTextboxCodeOnly), GetType(ControlBasisTextboxNumberOnly)
                ' This single cast serves all four types listed above, so each of them must be
                ' ControlBasisTextbox or derive from it.
                With DirectCast(cntControl, ControlBasisTextbox)
                    .BackColor = Me.TEXT_BACK_COLOR
                    .ForeColor = Me.TEXT_FORE_COLOR
                    .BackFocusColor = Me.TEXT_FORCUS_BACK_COLOR
                    .ForeFocusColor = Me.TEXT_FORCUS_FORE_COLOR
                End With

            Case GetType(ProgressBar)
                With DirectCast(cntControl, ProgressBar)
                    ' The bar is drawn in the same color as the button background, keeping it in
                    ' line with the buttons.
                    .ForeColor = Me.BUTTON_BACK_COLOR
                End With

            Case Else

        End Select

    End Sub

End Class
