''' <summary>投票率の表示方法 (設定値)。</summary>
Public Enum RateShowKind
    ''' <summary>
    ''' These numbers are saved as settings, so they must not change.
    ''' </summary>
    NONE = 0
    INDIVIDUAL = 1
    EXCLUSION = 2
End Enum
