Partial Class 投票履歴一覧
    Inherits System.Windows.Forms.Form

End Class
