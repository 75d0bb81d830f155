''' <summary>メッセージの画面種別 ([メッセージマスタ].[画面種別])。</summary>
Public Enum MessageTypeCustomKind
    ''' <summary>
    ''' GENERAL, stored as 0, is the only screen type named here.
    ''' </summary>
    GENERAL = 0
End Enum
