''' <summary>名簿区分。値は [名簿区分] に保存されるコード。</summary>
''' <remarks>
''' The codes follow the change-reason masters (CHR01 通常, CHR11 農業委員会 … CHR91 国民投票) and the
''' general system's filter IN('0','9'). NONE is Integer.MinValue, the value GetInteger gives for a
''' missing code, and the master screens skip it. The S_R2 and S_25 master screens name these codes
''' in an enum of their own.
''' </remarks>
Public Enum ElectionListKind
    NONE = Integer.MinValue
    通常 = 0
    農業委員会 = 1
    海区 = 2
    財産区 = 3
    土地改良区 = 4
    国民投票 = 9
End Enum
