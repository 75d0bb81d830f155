''' <summary>システムの種類 (構成ファイルに保存。未設定の 0 は通常のシステム)。</summary>
Public Enum SystemKindKind
    ' 投票履歴管理
    TRK = 1
End Enum
