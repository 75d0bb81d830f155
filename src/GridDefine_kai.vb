''' <summary>ホスト転送の転送項目一覧 (dgv転送項目) の列番号。</summary>
''' <remarks>
''' Column order of the designer: 0 項目ID, 1 変換区分, 2 桁数, 3 選挙, 4 項目名, 5 フラグ, 6 一致時出力値,
''' 7 不一致時出力値. ConvCode (1, "&amp;H" is written there) and ColumnName (4, the field name or reason
''' code) are fixed by the code; the rest follow the column order.
''' </remarks>
Public Enum GridDefine_kai
    ConvCode = 1
    DispLen = 2
    DBValue = 3
    ColumnName = 4
    StartPos = 5
    ResultMSG = 6
    ConcatNo = 7
End Enum
