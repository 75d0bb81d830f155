''' <summary>受付後に消去する入力項目 (設定値)。</summary>
Public Enum AcceptClearKind
    ''' <summary>
    ''' Zero is the value a field of this enum holds until a setting is read.
    ''' </summary>
    NONE = 0
    KANA = 1
    BIRTHDAY = 2
End Enum
