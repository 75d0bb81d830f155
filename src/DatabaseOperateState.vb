''' <summary>二重化したデータベース (MdbJetDouble) の運用状態。</summary>
Public Enum DatabaseOperateState
    ' 両方使用
    Normal = 0
    ' メインのみ
    AliveMain
    ' サブのみ
    AliveSub
End Enum
