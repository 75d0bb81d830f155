''' <summary>投票状況の表示 (設定値: 0 投票率, それ以外 投票数)。</summary>
Public Enum VoteViewKind
    投票率 = 0
    投票数 = 1
End Enum
