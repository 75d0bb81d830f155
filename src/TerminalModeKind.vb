''' <summary>端末の動作方法 (構成ファイルに名前で保存。-1 は未設定)。</summary>
Public Enum TerminalModeKind
    SPECIFIC = 0
    SERVER = 1
End Enum
