''' <summary>国外転出者の受付 (汎用マスタ WKU00 CodeI=16 の DataI)。国政と国審はビットで、国政国審は両方。</summary>
Public Enum AcceptOverseaKind
    不可 = 0
    国政 = 1
    国審 = 2
    国政国審 = 国政 Or 国審
End Enum
