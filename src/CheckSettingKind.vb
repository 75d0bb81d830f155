''' <summary>接続設定画面の表示 (構成ファイル CheckSetting)。値はオプション設定画面の一覧の位置。</summary>
Public Enum CheckSettingKind
    ALWAYS = 0
    NEVER = 1
    FORCE = 2
End Enum
