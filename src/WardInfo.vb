''' <summary>
''' 一般区を登録するクラス
''' </summary>
Friend Class WardInfo

    ''' <summary>
    ''' 仮登録の開票区コード CD の記号
    ''' </summary>
    Public Const TEMP_CODE_CHAR As Char = "*"c
    ''' <summary>
    ''' 一般区コードの桁数（固定：5）
    ''' </summary>
    Public Const CODE_LENGTH_FIX As Integer = 5
    ''' <summary>
    ''' 一般区コード
    ''' </summary>
    Public Code As String = String.Empty
    ''' <summary>
    ''' 一般区名
    ''' </summary>
    Public Name As String = String.Empty
    ''' <summary>
    ''' 一般区代表者名
    ''' </summary>
    Public Chairperson As String = String.Empty
    ''' <summary>
    ''' 色
    ''' </summary>
    Public Color As Drawing.Color = Drawing.Color.Empty

    ''' <summary>
    ''' 含む開票区を登録する collection
    ''' </summary>
    ''' <remarks>要素は CountingInfo</remarks>
    Public Counting As New ArrayList
End Class
