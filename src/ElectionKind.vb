''' <summary>選挙種別。値は [選挙種別] に保存される2桁のコード (選挙種別マスタ c_key)。</summary>
''' <remarks>
''' The codes run in the order of the default rows of マスタ登録_多目的_S_R2選挙種別 (c_key '04' is 参選,
''' Login.vb), which names them in an enum of its own. NONE is Integer.MinValue, the value GetInteger
''' gives for a missing code.
''' </remarks>
Public Enum ElectionKind
    NONE = Integer.MinValue
    衆小 = 1
    衆比 = 2
    SyuiHosen = 3
    参選 = 4
    参比 = 5
    SangiHosen = 6
    TodouChiji = 7
    TodouKaigiin = 8
    TodouKaiHosen = 9
    SityoTyoutyo = 10
    SityoKaigiin = 11
    SityoHosen = 12
    国審 = 13
    NougyoIinKai = 14
    UmikujyoIinKai = 15
    ZaisankuIinKai = 16
    TikoukairyouIinKai = 17
    国民 = 18
End Enum
