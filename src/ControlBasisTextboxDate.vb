' A text box for dates whose text is rewritten by AppGlobal.Format's date routines when focus
' arrives and when it leaves. A double-click opens a calendar dialog. Both actions are skipped
' when the box is read-only, and the focus actions are also skipped when Format is Nothing or the
' text is blank. The rewrite runs before the base focus handlers, so colouring, select-all and
' font fitting act on the converted text.
Option Strict On
Option Explicit On
''' <summary>
''' 日付用テキストボックス
''' </summary>
''' <remarks></remarks>
Public Class ControlBasisTextboxDate
    Inherits ControlBasisTextbox

    Public Sub New()
        MyBase.new()
        ' ImeModeFixed is left as NoControl, so typed characters are not converted.
        Me.ImeMode = ImeMode.Off
        Me.MaxLength = 20
    End Sub

    Public Sub ActionGotFocus()
        Dim strInput As String = Nothing
        If AppGlobal.Format Is Nothing = False _
        AndAlso Me.ReadOnly = False Then
            strInput = Me.Text.Trim
            If strInput.Length < 1 Then strInput = Nothing
        End If

        If strInput Is Nothing Then
            Exit Sub
        End If

        ' Writing Text raises TextChanged, which refits the font before the base focus handling
        ' runs.
        Me.Text = AppGlobal.Format.ActionDateControlGotFocus(strInput)
    End Sub

    Public Sub ActionLostFocus()
        Dim strInput As String = Nothing
        If AppGlobal.Format Is Nothing = False _
        AndAlso Me.ReadOnly = False Then
            strInput = Me.Text.Trim
            If strInput.Length < 1 Then strInput = Nothing
        End If

        If strInput Is Nothing Then
            Exit Sub
        End If

        Me.Text = AppGlobal.Format.ActionDateControlLostFocus(strInput)
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)

        If Me.ReadOnly Then Exit Sub

        showCalendar()
    End Sub
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        ' Converted before the base handler, so the select-all from FocusAllSelect covers the new
        ' text.
        ActionGotFocus()
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        ActionLostFocus()
        MyBase.OnLostFocus(e)
    End Sub

    Private Sub showCalendar()
        If Me.ReadOnly = True _
        Or Me.Visible = False _
        Or Me.Enabled = False Then Exit Sub

        Dim Form As FormBasis = Nothing
        Try
            If Me.FindForm Is Nothing = False Then
                ' A form that is not a FormBasis throws on the cast. The cast is caught, and no
                ' calendar is shown.
                Form = CType(Me.FindForm, FormBasis)
            End If
        Catch ex As Exception
            Form = Nothing
        End Try

        If Form Is Nothing Then Exit Sub

        ' Formats the current text and restores the normal colours before the modal dialog takes
        ' focus.
        OnLostFocus(New EventArgs)

        Dim dlg As New AcceptCalendar(Me, Form)
        Dim dr As DialogResult = dlg.ShowDialog(Form)
        dlg.Dispose()

        If dr = Windows.Forms.DialogResult.OK Then
            ' After OK, the returned date is formatted the same way as on leaving, then selected.
            OnLostFocus(New EventArgs)
            Me.SelectAll()
        End If
    End Sub
End Class
