''' <summary>
''' Declares an empty class that adds no fields, methods or handlers.
''' </summary>
Public Class アカウント設定_一覧

End Class
