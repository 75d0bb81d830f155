' Starts the form in 異動 and 自動 mode, enables the option panel and two buttons, and opens on the
' fifth tab.
Option Explicit On
Option Strict On


Public Class ホスト連携_異動データ自動取込

    Public Sub New()
        InitializeComponent()

        Me.mint新規異動区分 = 新規異動区分enum.異動

        Me.mint手動自動区分 = 手動自動区分enum.自動

        Me.pnlIdouOp.Enabled = True
        Me.cmd異動者一覧.Enabled = True
        Me.cmd４抹一括.Enabled = True
        Me.TabControl1.SelectedIndex = 4

    End Sub
End Class
