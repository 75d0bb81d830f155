' Starts the form in 異動 mode with its option panel and two buttons enabled.
Option Explicit On
Option Strict On

Public Class ホスト連携_異動データ取込

    Public Sub New()
        InitializeComponent()

        Me.mint新規異動区分 = 新規異動区分enum.異動
        Me.pnlIdouOp.Enabled = True
        Me.cmd異動者一覧.Enabled = True
        Me.cmd４抹一括.Enabled = True


    End Sub

End Class
