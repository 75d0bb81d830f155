''' <summary>
''' 保留者リスト1行分(署名簿帳票 GetPrintData5)
''' </summary>
Public Structure 無効票署名簿情報
    ''' <summary>
    ''' Dim in a Structure makes each field public, and assignment copies the whole value.
    ''' </summary>
    Dim 個人番号 As String
    Dim 名簿簿冊 As Integer
    Dim 名簿頁 As Integer
    Dim 名簿行 As Integer
    Dim 氏名漢字 As String
    Dim 簿冊番号 As Integer
    Dim 行番号 As Integer
    Dim 照合状態 As String
End Structure
