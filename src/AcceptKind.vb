''' <summary>受付画面の受付区分。</summary>
Public Enum AcceptKind
    ''' <summary>
    ''' The members after NONE take 1 to 12 in the order written, so inserting one renumbers every
    ''' member after it.
    ''' </summary>
    NONE = 0
    期日前
    当日
    不在
    不在交付
    不在受理
    不在返票
    期日前返票
    当日返票
    期日前再発行
    当日再発行
    期日前入場券返戻
    当日入場券返戻
End Enum
