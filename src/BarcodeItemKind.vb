''' <summary>バーコードの項目。値は [バーコード設計マスタ].[CodeI]。</summary>
''' <remarks>
''' The codes are those the barcode settings screen writes (its ItemKind order, and 255 for the fixed-length
''' code). NONE is Integer.MinValue, the value GetInteger gives for a missing code.
''' </remarks>
Public Enum BarcodeItemKind
    NONE = Integer.MinValue
    投票区コード = 0
    簿冊番号 = 1
    頁番号 = 2
    行番号 = 3
    性別コード = 4
    執行日ID = 5
    個人番号 = 6
    名簿区分 = 7
    執行日西暦 = 8
    執行日和暦 = 9
    IRREGULAR = 255
End Enum
