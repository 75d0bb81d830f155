' Declares the class with no members in this file, importing the Ionic.Zip and dao namespaces.
Imports Ionic.Zip
Imports dao

Public Class 投票履歴管理_データ取り込み

End Class
