''' <summary>取込ファイルの桁数の計算方法 (取込設定の値: 1 文字数, 2 バイト数)。</summary>
Public Enum CalculateKinds
    Uncode = 2
End Enum
