''' <summary>不在者投票関係の受付画面の画面番号 (Index)。</summary>
''' <remarks>
''' Only the range is given by the code: 400 is 不在受付, 410-417 the 不在交付 screens (417 郵便 = 送付),
''' 420 不在一般受理. No screen issues the 引続き証明書 in this program, so SF36 has a number no screen uses.
''' </remarks>
Public Enum FunctionIndex
    F06_不在者投票 = 400
    SF36_引続き証明書発行 = 401
    SF41_不在者請求 = 410
    SF47_不在者送付 = 417
    SF03_不在者投票 = 420
End Enum
