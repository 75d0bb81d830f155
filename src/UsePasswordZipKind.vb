''' <summary>終了時のデータベースの保存形式 (汎用マスタ WKU00 CodeI=17 の DataI)。</summary>
Public Enum UsePasswordZipKind
    MDB = 0
    PasswordZip = 1
    Encryption = 2
End Enum
