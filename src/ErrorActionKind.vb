''' <summary>エラーの発生した処理 (エラーログのファイル名に使う)。</summary>
Public Enum ErrorActionKind
    ''' <summary>
    ''' ExceptionCommon returns COMMON; ExceptionDbConnect, ExceptionDbSelect and ExceptionDbUpdate
    ''' return the DB_ members.
    ''' </summary>
    COMMON = 0
    EXECUTE
    DB_CONNECT
    DB_SELECT
    DB_UPDATE
End Enum
