''' <summary>エラーの発生した業務 (エラーログのファイル名に使う)。</summary>
Public Enum ErrorSenderKind
    COMMON = 0
    ''' <summary>
    ''' ACCEPT, HOST and PRINT implicitly take 1, 2 and 3.
    ''' </summary>
    ACCEPT
    HOST
    PRINT
End Enum
