''' <summary>
''' 数値用テキストボックス
''' </summary>
''' <remarks></remarks>
Public Class ControlBasisTextboxNumberOnly
    Inherits ControlBasisTextbox

    ''' <summary>
    ''' Fixes the IME to disabled, so full-width digits are narrowed to ASCII and then checked.
    ''' </summary>
    Public Sub New()
        MyBase.new()

        Me.ImeMode = Windows.Forms.ImeMode.Disable
        Me.ImeModeFixed = Me.ImeMode

        ' Typing and pasting allow only 0 to 9.
        MyBase.PermitChars = Digits
    End Sub
    Private Const Digits As String = "0123456789"
End Class
