''' <summary>受付画面の処理中の操作。</summary>
Public Enum ProcessingKind
    ''' <summary>
    ''' NONE is 0, so 受付 takes the implicit value 1.
    ''' </summary>
    NONE = 0
    受付
End Enum
