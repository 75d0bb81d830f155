''' <summary>メッセージのアイコン。値は [メッセージマスタ] に保存される番号。</summary>
Public Enum MessageIconKind
    NONE = 0
    SYS_INFORMATION = 1
    SYS_WARNING = 2
    SYS_ERROR = 3
    SYS_QUESTION = 4
    CUSTOM = 255
    ' Second name of SYS_WARNING (マスタ登録_管轄区Basis.vb); no code lists this enum's values or names.
    Warning = SYS_WARNING
End Enum
