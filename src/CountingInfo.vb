''' <summary>
''' 開票区コード／CD 名を登録するクラス
''' </summary>
''' <remarks>AddedObject（属性）に設定する</remarks>
Friend Class CountingInfo
    ''' <summary>
    ''' 仮登録の開票区コード CD の記号
    ''' </summary>
    Public Const TEMP_CODE_CHAR As Char = "*"c

    ''' <summary>
    ''' 開票区コード
    ''' </summary>
    Public Code As String = String.Empty
    ''' <summary>
    ''' 開票区名
    ''' </summary>
    Public Name As String = String.Empty
    ''' <summary>
    ''' 開票区短縮
    ''' </summary>
    Public ShortName As String = String.Empty
    ''' <summary>
    ''' 色
    ''' </summary>
    Public Color As Drawing.Color = Drawing.Color.Empty
    ''' <summary>
    ''' 速報 PDFファイル
    ''' </summary>
    Public PdfPath As String = String.Empty

    ''' <summary>含む投票区を登録する collection</summary>
    ''' <remarks>要素は PollsInfo</remarks>
    Public Polls As New ArrayList
    ''' <summary>設定情報上の標準のインデックス</summary>
    ''' <remarks>不定の場合は 配列の最大値+1 としても良い</remarks>
    Public SpecifyIndex As Integer = Integer.MinValue
End Class
