''' <summary>ラベル出力項目。値は汎用マスタ LBM00 の CodeI (ラベル項目マスタ)。</summary>
''' <remarks>
''' The codes are the default rows of マスタ登録_多目的_G_LBM00ラベル項目 (0 to 27). NONE is negative so the
''' combo of that screen leaves it out.
''' </remarks>
Public Enum LabelItem
    NONE = -1
    バーコード = 0
    漢字氏名 = 1
    カナ氏名半角 = 2
    カナ氏名全角 = 3
    生年月日 = 4
    名簿番号 = 5
    選挙名称 = 6
    投票事由 = 7
    投票区名 = 8
    性別漢字 = 9
    性別MW表記 = 10
    性別MF表記 = 11
    選挙管理委員会名 = 12
    施設管理番号 = 13
    選挙短縮名 = 14
    施設名 = 15
    発行日時 = 16
    発行場所 = 17
    市区町村名 = 18
    選挙管理委員長名 = 19
    選挙区名 = 20
    半角空白 = 21
    発行日付 = 22
    投票方法 = 23
    人数カウンタ = 24
    請求方法 = 25
    投票所名称 = 26
    性別12表記 = 27
End Enum
