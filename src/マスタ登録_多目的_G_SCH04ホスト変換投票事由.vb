''' <summary>
''' 投票事由のホスト変換(汎用マスタ SCH04): G_SCH15 の画面で、選挙人属性マスタに代えて投票事由マスタのコードを変換します。
''' </summary>
Public Class マスタ登録_多目的_G_SCH04ホスト変換投票事由
    Inherits マスタ登録_多目的_G_SCH15ホスト変換選挙人属性

    Public Sub New()
        MyBase.New()
        ' These run after MyBase.New, so they override any values the base constructor set for
        ' these fields.
        mSourceMaster = "投票事由マスタ"
        mSourceName = "投票事由"
        Me.Name = "マスタ登録_多目的_G_SCH04ホスト変換投票事由"
        Me.CodeS.HeaderText = "投票事由コード"
    End Sub
End Class
