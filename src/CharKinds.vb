''' <summary>取込ファイルの文字コード (取込設定の文字コード: 1 SJIS, 2 UTF8N, 3 UTF16LE, 4 UTF16BE)。</summary>
Public Enum CharKinds
    UTF8N = 2
    UTF16LE = 3
    UTF16BE = 4
End Enum
