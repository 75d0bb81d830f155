Option Compare Text

''' <summary>
''' Menu 706: opens the settings screens that no other screen reaches (自治体情報設定, プリンター設定,
''' Fキー設定) as dialogs over this one.
''' </summary>
Public Class 詳細設定

    Private Sub BtnLocalInfo_Click(sender As Object, e As EventArgs) Handles BtnLocalInfo.Click
        Using frm As New 自治体情報設定
            Call frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub BtnPrinter_Click(sender As Object, e As EventArgs) Handles BtnPrinter.Click
        Using frm As New プリンター設定
            ' Mode 1 edits the shared printers and the PDF folder kept in tormedex; mode 0 only
            ' stages this terminal's printers, which 端末情報登録 saves.
            frm.p_Mode = 1
            Call frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub BtnFunctionKey_Click(sender As Object, e As EventArgs) Handles BtnFunctionKey.Click
        Using frm As New Fキー設定
            Call frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub CmdClose_Click(sender As Object, e As EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

End Class
