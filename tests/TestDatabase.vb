''' <summary>
''' Makes an empty main database from db/main.sql in a temporary folder and points the program's
''' settings at it the way the connection screen does (kind and MDB path saved in the exe config).
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Folder As String
    Public ReadOnly Paths As New List(Of String)

    Public Sub New(Optional ByVal kind As DatabaseKind = DatabaseKind.MdbJet)
        Folder = Path.Combine(Path.GetTempPath(), "mirenia-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Paths.Add(MakeDatabase("main.mdb"))
        AppGlobal.DB = New Database()
        AppGlobal.DB.SaveSettingDatabaseKind(kind)
        AppGlobal.DB.SaveConnectionStringMdb(0, Paths(0), "")
        If kind = DatabaseKind.MdbJetDouble Then
            Paths.Add(MakeDatabase("main2.mdb"))
            AppGlobal.DB.SaveConnectionStringMdb(1, Paths(1), "")
        End If
        AppGlobal.DB.CreatConnection(0)
        AppGlobal.Format = New FormatValue()
        AppGlobal.System = New SystemSetting()
        AppGlobal.Terminal = New TerminalSetting()
        AppGlobal.User = New UserAccount()
        AppGlobal.Election = New ElectionInformation()
    End Sub

    ''' <summary>Runs sqlite3 with db/&lt;script&gt; (default main.sql) into a new file in the folder.</summary>
    Public Function MakeDatabase(ByVal fileName As String, Optional ByVal script As String = "main.sql") As String
        Dim target As String = Path.Combine(Folder, fileName)
        Dim psi As New ProcessStartInfo("sqlite3", """" & target & """") With {
            .RedirectStandardInput = True, .UseShellExecute = False}
        Using p As Process = Process.Start(psi)
            p.StandardInput.Write(File.ReadAllText(Path.Combine(RepoRoot(), "db", script)))
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
        Return target
    End Function

    ''' <summary>Rows of a query read straight from one database file, past the program's classes.</summary>
    Public Function Query(ByVal sql As String, Optional ByVal index As Integer = 0) As DataTable
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Paths(index))
            conn.Open()
            Dim table As New DataTable()
            Using adapter As New Mono.Data.Sqlite.SqliteDataAdapter(sql, conn)
                adapter.Fill(table)
            End Using
            Return table
        End Using
    End Function

    Public Shared Function RepoRoot() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "db", "main.sql"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return dir
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        AppGlobal.DB.DestroyConnection()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
