''' <summary>ログイン時の端末名の取得方法 (構成ファイルに保存)。</summary>
Public Enum SystemNameKindKind
    ''' <summary>
    ''' The numbers are saved in the configuration file, so keep them fixed.
    ''' </summary>
    COMPUTER = 0
    LOGONUSER = 1
    LOGONDOMAIN = 2
    SYSTEMID = 3
    RemoteApp = 4
End Enum
