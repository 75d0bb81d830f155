''' <summary>
''' 英数字用テキストボックス
''' </summary>
''' <remarks></remarks>
Public Class ControlBasisTextboxCodeOnly
    Inherits ControlBasisTextbox

    Public Sub New()
        MyBase.new()

        ' Fixes the IME to disabled, so typed full-width characters are narrowed before filtering.
        Me.ImeMode = Windows.Forms.ImeMode.Disable
        Me.ImeModeFixed = Me.ImeMode

        ' Allows only ASCII letters and digits when typing or pasting.
        MyBase.PermitChars = Permits
    End Sub
    Private Const Permits As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789"
End Class
