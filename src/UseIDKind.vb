''' <summary>バーコードの選挙ID使用 (汎用マスタ WKU00 CodeI=3 の DataI)。</summary>
Public Enum UseIDKind
    NONE = 0
    ALWAYS = 1
    ABSENCEUSE = 2
End Enum
