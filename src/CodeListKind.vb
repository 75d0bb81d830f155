''' <summary>一般以外の名簿区分コード (SQL に CByte で埋め込まれる)。</summary>
Public Enum CodeListKind
    農業委員 = 1
    海区委員 = 2
    財産区 = 3
    土地改良区 = 4
End Enum
