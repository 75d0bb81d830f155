''' <summary>
''' 開票分登録した開票区コード・名称・カラーをひとまとめにしたクラス
''' </summary>
Friend Class AcceptInfo
    Public Code As String = String.Empty   ' コード
    Public Name As String = String.Empty   ' 名称
    Public Color As Drawing.Color = Drawing.Color.Empty   ' カラー（一応）

    ''' <summary>
    ''' Untyped ArrayList: element type is not enforced, so readers must cast.
    ''' </summary>
    Public Counting As New ArrayList   ' 開票所コードリスト
End Class
