''' <summary>選管の異動事由 (異動事由種別 1, 通常選挙, 汎用マスタ CHR01 の CodeI)。</summary>
''' <remarks>
''' The codes are the host codes "3xx" less the leading 3 (321 １１条, 331 誤載, 332 新住所地, 333 ４ヶ月抹消,
''' 334 補正登録) and 61 for 在外移転 (異動日61, _06_異動者一覧.vb). The CHR01 and CHS00 master screens name
''' them in enums of their own; their default labels (１１条, ４ヶ月抹消, 誤載, 二重, 補正) show which code
''' each stands for.
''' </remarks>
Public Enum ChangeCodeKind01
    NONE = 0
    十一条 = 21
    誤載 = 31
    新住所地 = 32
    四ヶ月抹消 = 33
    補正登録 = 34
    在外移転 = 61
End Enum
