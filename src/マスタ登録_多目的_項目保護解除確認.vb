' Closes the confirmation form on either button, Yes or No.
Option Compare Text

Public Class マスタ登録_多目的_項目保護解除確認

    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles BtnNo.Click, BtnYes.Click
        ' 確認フォームを閉じる
        Me.Close()
    End Sub

End Class
