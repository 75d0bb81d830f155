''' <summary>異動事由種別 (選挙人異動情報.異動事由種別)。</summary>
Public Enum ChangeKind
    ' 0: 住基 (ChangeCodeKind00)
    OTHERS = 0
    ' 1: 選管 (ChangeCodeKind01 / ChangeCodeKind91)
    CORRECTION_DELETE = 1
End Enum
