''' <summary>住基の異動事由 (異動事由種別 0, 汎用マスタ CHR00 の CodeI)。</summary>
''' <remarks>
''' The codes are the host codes "3xx" less the leading 3 (C選挙人台帳管理.vb: 311 国外転出 … 352 職権回復).
''' The CHS00 short-name master screen names them in an enum of its own; its default short names
''' (国外, 県外, 県内, 転取, 死亡, 職消, 職回) show which code each stands for.
''' </remarks>
Public Enum ChangeCodeKind00
    NONE = 0
    国外転出 = 11
    県外転出 = 12
    県内転出 = 13
    転出取消 = 14
    死亡 = 41
    国籍喪失 = 42
    失踪宣告 = 43
    職権消除 = 51
    職権回復 = 52
End Enum
