''' <summary>
''' 選挙区コード／CD 名を登録するクラス
''' </summary>
''' <remarks>AddedObject（属性）に設定する</remarks>
Friend Class ConstituencyInfo
    ''' <summary>
    ''' 仮登録の選挙区コード CD の記号
    ''' </summary>
    Public Const TEMP_CODE_CHAR As Char = "*"c

    ''' <summary>
    ''' 選挙区コード
    ''' </summary>
    Public Code As String = String.Empty
    ''' <summary>
    ''' 選挙区コード（表示）
    ''' </summary>
    Public CodeShow As String = String.Empty
    ''' <summary>
    ''' 選挙区種類
    ''' </summary>
    Public Kind As ElectionKind = ElectionKind.NONE
    ''' <summary>
    ''' 選挙区名
    ''' </summary>
    Public Name As String = String.Empty
    ''' <summary>
    ''' 色
    ''' </summary>
    Public Color As Drawing.Color = Drawing.Color.Empty

    ''' <summary>含む開票区を登録する collection</summary>
    ''' <remarks>要素は CountingInfo</remarks>
    Public Counting As New ArrayList
End Class
