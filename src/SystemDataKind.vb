''' <summary>システム動作区分。値は汎用マスタ WKU00 CodeI=0 の DataI、一般から土地改良区は名簿区分と同じコード。</summary>
Public Enum SystemDataKind
    一般 = 0
    農業委員会 = 1
    海区 = 2
    財産区 = 3
    土地改良区 = 4
    署名簿 = 5
    洋上 = 6
    舞台装置 = 7
End Enum
