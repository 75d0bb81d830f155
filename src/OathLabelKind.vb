''' <summary>宣誓書ラベルの出力 (端末設定)。</summary>
''' <remarks>The other values come from the option buttons' Tags: 1 個別発行, 2 代表発行.</remarks>
Public Enum OathLabelKind
    NONE = 0
End Enum
