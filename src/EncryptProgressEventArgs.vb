''' <summary>暗号化・復号化処理中の動作を制御するイベント用パラメータ</summary>
Public Class EncryptProgressEventArgs
    ''' <summary>現在の挙動</summary>
    Public EventType As EncriptionProgressEventType
    ''' <summary>暗号化ファイル名</summary>
    Public EncryptedFile As String
    ''' <summary>復号ファイル名</summary>
    Public DecryptedFile As String
    ''' <summary>処理中止</summary>
    Public Cancel As Boolean
    ''' <summary>全体サイズ</summary>
    Public TotalBytesToTransfer As Long
    ''' <summary>進捗サイズ</summary>
    Public BytesTransferred As Long
End Class
