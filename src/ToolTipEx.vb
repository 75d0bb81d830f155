Option Compare Text

''' <summary>
''' ToolTip drawn with a font of the caller's choosing (the standard ToolTip always uses the system
''' font).
''' </summary>
Public Class ToolTipEx
    Inherits System.Windows.Forms.ToolTip

    Private ReadOnly mFont As Font
    Private Const TEXT_MARGIN As Integer = 4

    Public Sub New(ByVal fntText As Font)
        MyBase.New()
        mFont = fntText
        ' OwnerDraw hands sizing and painting to the Popup and Draw handlers below, which both use
        ' mFont.
        Me.OwnerDraw = True
    End Sub

    Private Sub ToolTipEx_Popup(ByVal sender As Object, ByVal e As PopupEventArgs) Handles MyBase.Popup
        ' PopupEventArgs holds no text, so the tip text is read back for the control.
        Dim strText As String = GetToolTip(e.AssociatedControl)
        Dim sizText As Size = TextRenderer.MeasureText(strText, mFont)
        ' Adds TEXT_MARGIN on every side, so text measuring 100x15 gives a 108x23 tip.
        e.ToolTipSize = New Size(sizText.Width + TEXT_MARGIN * 2, sizText.Height + TEXT_MARGIN * 2)
    End Sub

    Private Sub ToolTipEx_Draw(ByVal sender As Object, ByVal e As DrawToolTipEventArgs) Handles MyBase.Draw
        e.DrawBackground()
        e.DrawBorder()
        ' Centring the text leaves the margin added in Popup around it.
        TextRenderer.DrawText(e.Graphics, e.ToolTipText, mFont, e.Bounds, Me.ForeColor,
                              TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

End Class
