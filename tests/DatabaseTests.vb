<Collection("Database")>
Public Class DatabaseTests

    <Fact>
    Public Sub SettingsRoundTripThroughTheExeConfig()
        Using tdb As New TestDatabase()
            Dim db As New Database()
            Assert.True(db.IsSetting())
            Assert.Equal(DatabaseKind.MdbJet, db.GetSettingDatabaseKind(True))
            Assert.Equal(tdb.Paths(0), db.GetConnectionStringMdb(0, True).DataSource)
        End Using
    End Sub

    <Fact>
    Public Sub JetQueryWithTopAndDateLiteralRuns()
        Using tdb As New TestDatabase()
            AppGlobal.DB.OpenConnection()
            Dim table As DataTable = AppGlobal.DB.GetDataTable("SELECT TOP 1 * FROM TORMEDEX WHERE #2020/01/01# < Now()")
            AppGlobal.DB.CloseConnection()
            Assert.Equal(1, table.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DoubleMdbWritesReachBothFiles()
        Using tdb As New TestDatabase(DatabaseKind.MdbJetDouble)
            AppGlobal.DB.OpenConnection()
            Dim cmds() As Common.DbCommand = AppGlobal.DB.GetDataCommand()
            AppGlobal.DB.ExecuteCommandSql(cmds, "INSERT INTO [汎用マスタ] ([ID],[CodeI],[DataS]) VALUES ('TST00',1,'x')")
            AppGlobal.DB.CloseConnection()
            For i As Integer = 0 To 1
                Assert.Equal(1, tdb.Query("SELECT * FROM 汎用マスタ WHERE ID='TST00'", i).Rows.Count)
            Next
        End Using
    End Sub
End Class
