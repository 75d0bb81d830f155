''' <summary>性別。名前は表示文字、値は [性別] に保存されるコード。</summary>
Public Enum SexKind
    男 = 1
    女 = 2
End Enum
