''' <summary>
''' 異動事由(国民投票、汎用マスタ CHR91): 入力と検査は海区の G_CHR21 と同じ画面です。
''' </summary>
Public Class マスタ登録_多目的_G_CHR91異動事由国民
    Inherits マスタ登録_多目的_G_CHR21異動事由海区

    Public Sub New()
        MyBase.New()
        Me.Name = "マスタ登録_多目的_G_CHR91異動事由国民"
    End Sub
End Class
