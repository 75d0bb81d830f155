' Declares the class with no members in this file, importing the dao namespace.
Imports dao

Public Class 投票履歴管理_データ削除

End Class
