''' <summary>カナ氏名の入力文字 (設定値: 1 HIRAGANA, それ以外 KANAHALF)。</summary>
Public Enum AcceptKanaTextKind
    KANAHALF = 0
    HIRAGANA = 1
End Enum
