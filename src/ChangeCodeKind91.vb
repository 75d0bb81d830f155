''' <summary>国民投票の異動事由 (汎用マスタ CHR91 の CodeI)。</summary>
''' <remarks>
''' The codes are those of the 国民投票 reason master (21 ４条, 31 誤載, 32 他市登録, 34 補正登録). The
''' CHS00 master screen names them in an enum of its own; its default short names (４条, 他市, 補正) show
''' which code each stands for.
''' </remarks>
Public Enum ChangeCodeKind91
    NONE = 0
    四条 = 21
    誤載 = 31
    他市登録 = 32
    補正登録 = 34
End Enum
