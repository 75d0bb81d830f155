''' <summary>受付画面の執行日入力 (設定値は種別 + 桁位置、例えば 2015 は JP の 15)。</summary>
Public Enum AcceptExecuteDayKind
    NONE = 0
    GG = 1000
    JP = 2000
End Enum
