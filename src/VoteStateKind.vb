''' <summary>投票状態。値は [投票状態] に保存されるコード (投票状態マスタ c_key)。</summary>
''' <remarks>
''' The codes match the vote-register filters (801 交付 … 810 名簿対照) and the SQL in Module1 ('6' 期日前,
''' '7' 当日). NONE is Integer.MinValue, the value GetInteger gives for a missing state; the S_12 master
''' screen (which names the codes in an enum of its own) skips negative values.
''' </remarks>
Public Enum VoteStateKind
    NONE = Integer.MinValue
    交付 = 1
    受理 = 2
    返票 = 3
    保留 = 4
    拒否 = 5
    期日前 = 6
    当日 = 7
    交付無効 = 8
    受理無効 = 9
    名簿対照 = 10
End Enum
