''' <summary>選挙のない時の管轄区の選択方法 (汎用マスタ WKU00 CodeI=15 の DataI)。</summary>
Public Enum WayOfNoElectionKind
    NONE = 0
    COUNTING = 1
    CONSTITUENCY = 2
End Enum
