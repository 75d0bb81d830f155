''' <summary>一般システムの名簿区分コード (一般 '0', 除外 '9')。</summary>
Public Enum CodeInExclusion
    一般 = 0
    除外 = 9
End Enum
