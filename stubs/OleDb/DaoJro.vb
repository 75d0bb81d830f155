' Stand-ins for DAO's DBEngine and JRO's JetEngine (COM libraries of the Jet engine), CompactDatabase only, over the
' same SQLite files as the System.Data.OleDb stand-in: the source is written, compacted, to a new destination file
' (SQLite's VACUUM INTO), which must not exist yet, as with Jet.
Namespace Global.dao

    Public Class DBEngine
        Public Sub CompactDatabase(SrcName As String, DstName As String, Optional DstLocale As Object = Nothing, Optional Options As Object = Nothing, Optional SrcLocale As Object = Nothing)
            Global.System.Data.OleDb.JetSql.Compact(SrcName, DstName)
        End Sub
    End Class

End Namespace

Namespace Global.JRO

    Public Interface JetEngine
        Sub CompactDatabase(SourceConnection As String, Destconnection As String)
    End Interface

    ' The arguments are Jet connection strings; their Data Source names the files.
    Public Class JetEngineClass
        Implements JetEngine
        Public Sub CompactDatabase(SourceConnection As String, Destconnection As String) Implements JetEngine.CompactDatabase
            Global.System.Data.OleDb.JetSql.Compact(New Global.System.Data.OleDb.OleDbConnectionStringBuilder(SourceConnection).DataSource,
                                                    New Global.System.Data.OleDb.OleDbConnectionStringBuilder(Destconnection).DataSource)
        End Sub
    End Class

End Namespace
