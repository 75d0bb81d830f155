''' <summary>画面番号 (メニューの Index)。</summary>
Public NotInheritable Class FormIndex

    ''' <summary>サーバー管理_バックアップ (Menu_Basis 630)。</summary>
    Public Const 管理_バックアップ As Integer = 630

    ''' <summary>データベースを更新する受付画面。</summary>
    Public Enum UpdateDatabase
        ' 期日前受付 (100): the accept screen of the early-voting system, where the registration date is checked.
        AcceptPanel = 100
    End Enum

    Private Sub New()
    End Sub

End Class
