''' <summary>
''' 投票区を管理するクラス
''' </summary>
''' <remarks>不変で使用すること。</remarks>
Friend Class PollsInfo
    ''' <summary>
    ''' 投票区コード
    ''' </summary>
    Public Code As String = String.Empty

    ''' <summary>
    ''' 投票区名
    ''' </summary>
    Public Name As String = String.Empty

    ''' <summary>
    ''' 投票所名
    ''' </summary>
    Public PlaceName As String = String.Empty
    ''' <summary>
    ''' 開閉時間
    ''' </summary>
    Public PlaceOpenTime As String = String.Empty
    ''' <summary>
    ''' 投票所住所
    ''' </summary>
    Public PlaceAdd As String = String.Empty
    ''' <summary>
    ''' 投票所電話番号
    ''' </summary>
    Public PlaceTel As String = String.Empty
    ''' <summary>
    ''' 投票所FAX番号
    ''' </summary>
    Public PlaceFax As String = String.Empty

    ''' <summary>
    ''' カラーコード
    ''' </summary>
    Public Color As Drawing.Color = Drawing.Color.Empty
End Class
