''' <summary>連携する他システムのデータベース (設定値)。</summary>
Public Enum LinkOtherDBKind
    ''' <summary>
    ''' 0 is the setting value when no other database is linked.
    ''' </summary>
    NONE = 0
    ETOS = 1
    ACT = 2
End Enum
