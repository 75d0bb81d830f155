''' <summary>データベースの種類。</summary>
''' <remarks>
''' The connection-string slots take 0, 1 and -1 as well as a kind (DatabaseKind.MdbJet is the sub-server
''' mdb, DatabaseKind.SqlServer the sub server), so no kind may be 0, 1 or -1 except None.
''' </remarks>
Public Enum DatabaseKind
    None = 0
    SqlServer = 2
    MdbJet = 3
    MdbJetDouble = 4
End Enum
