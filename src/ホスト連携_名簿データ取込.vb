' Constructor opens the import screen in new-registration mode, enables the registration date, and
' disables the fifth tab.
Partial Public Class ホスト連携_名簿データ取込

    Public sub new()
        MyBase.new()
        InitializeComponent()
        Me.mint新規異動区分 = 新規異動区分enum.新規
        Me.lbl名簿登録日.Enabled = True
        Me.txt名簿登録日.Enabled = True
        Me.TabControl1.Controls.Item(4).Enabled = False
    End sub

End Class
