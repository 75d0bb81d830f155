''' <summary>取込ファイルの形式 (取込設定の値: 1 テキスト(CSV), 2 固定長)。</summary>
Public Enum FileKind
    ASCII = 1
End Enum
