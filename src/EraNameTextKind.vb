''' <summary>和暦の元号の表記 (FormatValue.ToJP)。</summary>
Public Enum EraNameTextKind
    ' 元号をそのまま (平成)
    NORMAL = 0
    ' 英字大文字 (H)
    UPPER
    ' 元号番号
    NUMBER
    ' 元号の1文字目 (平)
    ONE_CHAR
End Enum
