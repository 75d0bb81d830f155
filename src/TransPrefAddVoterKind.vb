''' <summary>県内転出者の選挙人数への加算 (設定値: 1 ALWAYS_ADD, 2 NONE, それ以外 VOTED_ADD)。</summary>
Public Enum TransPrefAddVoterKind
    VOTED_ADD = 0
    ALWAYS_ADD = 1
    NONE = 2
End Enum
