''' <summary>暗号化・復号の進捗の種類 (EncryptProgressEventArgs.EventType)。</summary>
Public Enum EncriptionProgressEventType
    Preparing = 0
    ''' <summary>
    ''' Started, BytesRead and Completed implicitly take 1, 2 and 3.
    ''' </summary>
    Started
    BytesRead
    Completed
End Enum
