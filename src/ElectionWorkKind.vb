''' <summary>選挙区分。値は [選挙区分] に保存されるコード (選挙区分マスタ c_key)。</summary>
''' <remarks>
''' InfoVoterState indexes its arrays by value - 1 and sizes them by the member count, so the kinds
''' run from 1 up and each code has one name only. NONE is Integer.MinValue, the value GetInteger
''' gives for a missing code.
''' </remarks>
Public Enum ElectionWorkKind
    NONE = Integer.MinValue
    国政 = 1
    県政 = 2
    市政 = 3
    農政 = 4
End Enum
