''' <summary>
''' Exercises the database layer and the login-time routines against a new test database in each
''' test. Each test creates a TestDatabase in a Using block and then works through the shared
''' globals AppGlobal.DB, User, Election and Format, so the Database collection keeps these classes
''' from running at the same time. Writes follow the order OpenConnection, GetDataCommand,
''' ExecuteCommandSql, CloseConnection; reads go through GetDataTable or tdb.Query, which takes a
''' file index when the database is doubled.
''' </summary>
<Collection("Database")>
Public Class DatabaseTests

    <Fact>
    Public Sub SettingsRoundTripThroughTheExeConfig()
        Using tdb As New TestDatabase()
            Dim db As New Database()
            ' A new Database, with no connection open, finds the settings that TestDatabase saved:
            ' the kind is MdbJet and slot 0 names Paths(0).
            Assert.True(db.IsSetting())
            Assert.Equal(DatabaseKind.MdbJet, db.GetSettingDatabaseKind(True))
            Assert.Equal(tdb.Paths(0), db.GetConnectionStringMdb(0, True).DataSource)
        End Using
    End Sub

    <Fact>
    Public Sub JetQueryWithTopAndDateLiteralRuns()
        Using tdb As New TestDatabase()
            AppGlobal.DB.OpenConnection()
            ' TOP, a #…# date literal and Now() are Jet forms; the template's TORMEDEX must hold
            ' at least one row for the count to be 1.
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
            ' The command array comes from GetDataCommand, and the loop below then finds the new
            ' row in file 0 and in file 1.
            AppGlobal.DB.ExecuteCommandSql(cmds, "INSERT INTO [汎用マスタ] ([ID],[CodeI],[DataS]) VALUES ('TST00',1,'x')")
            AppGlobal.DB.CloseConnection()
            For i As Integer = 0 To 1
                Assert.Equal(1, tdb.Query("SELECT * FROM 汎用マスタ WHERE ID='TST00'", i).Rows.Count)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub LoginRefusesAnUnknownIdAndAdmitsAnAddedUserAtItsGroupLevel()
        Using tdb As New TestDatabase()
            ' Record.Exception returns the thrown exception instead of failing, so its message can
            ' be compared.
            Dim ex As Exception = Record.Exception(Sub() AppGlobal.User.Login("999", "", AppGlobal.DB, True))
            Assert.Equal("指定されたユーザーIDは登録されていません。", ex.Message)
            Dim names As String() = AppGlobal.User.getGroupTableControlFieldNames()
            AppGlobal.DB.OpenConnection()
            Dim cmds() As Common.DbCommand = AppGlobal.DB.GetDataCommand()
            ' Inserts group UKE at level 0 with 1 in every control column; for names {"A","B"} the
            ' SQL would read (グループ,レベル,[A],[B]) VALUES ('UKE',0,1,1).
            AppGlobal.DB.ExecuteCommandSql(cmds, "INSERT INTO グループ情報 (グループ,レベル,[" & String.Join("],[", names) & "]) VALUES ('UKE',0" & String.Concat(names.Select(Function(n) ",1")) & ")")
            AppGlobal.DB.ExecuteCommandSql(cmds, "INSERT INTO ユーザー情報 (ID,パスワード,グループ) VALUES ('101','pw','UKE')")
            AppGlobal.DB.CloseConnection()
            AppGlobal.User.Login("101", "pw", AppGlobal.DB, True)
            ' A group at level 0 yields LEVEL_GUESTUSER, and that user is not a master.
            Assert.Equal(UserAccount.LEVEL_GUESTUSER, AppGlobal.User.Level)
            Assert.False(AppGlobal.User.IsMaster())
        End Using
    End Sub

    ''' <summary>Jet has no ALTER VIEW: ChangeoverData still commits the moved masters, then reports the failure.</summary>
    <Fact>
    Public Sub ChangeoverMovesTheOldPollsMasterThoughJetRefusesAlterView()
        Using tdb As New TestDatabase()
            AppGlobal.DB.OpenConnection()
            AppGlobal.DB.ExecuteCommandSql(AppGlobal.DB.GetDataCommand(), "INSERT INTO TORMEDEX (c_id,c_key,c_data) VALUES ('02','01','第一投票区')")
            AppGlobal.DB.CloseConnection()
            ' ChangeoverData throws at its ALTER VIEW step, and SqlString on the
            ' MessageDialogErrorException holds the statement that failed.
            Dim ex As Exception = Record.Exception(Sub() Constituency.ChangeoverData(AppGlobal.DB, AppGlobal.User))
            Assert.StartsWith("ALTER VIEW", DirectCast(ex, MessageDialogErrorException).SqlString)
            ' The TORMEDEX row (c_id 02, key 01) comes back as 投票区情報 code 01, so the rows moved
            ' before the failure were kept.
            Assert.Equal("第一投票区", tdb.Query("SELECT 投票区名 FROM 投票区情報 WHERE 投票区コード='01'").Rows(0)(0))
        End Using
    End Sub

    ''' <summary>Each ward built from an old counting district contains that district.</summary>
    <Fact>
    Public Sub ChangeoverPutsTheOldCountingDistrictIntoItsWard()
        Using tdb As New TestDatabase()
            AppGlobal.DB.OpenConnection()
            AppGlobal.DB.ExecuteCommandSql(AppGlobal.DB.GetDataCommand(), "INSERT INTO TORMEDEX (c_id,c_key,c_data,c_seki) VALUES ('92','1','第一開票区','本庁:山田')")
            AppGlobal.DB.CloseConnection()
            ' The ALTER VIEW failure is expected here and is ignored.
            Record.Exception(Sub() Constituency.ChangeoverData(AppGlobal.DB, AppGlobal.User))
            Dim ward As DataTable = tdb.Query("SELECT 行政区コード,開票区コード FROM 行政区内開票区情報")
            Assert.Equal(1, ward.Rows.Count)
            ' The district with key 1 lands in ward 00001; joining the two columns gives 00001|1.
            Assert.Equal("00001|1", String.Join("|", ward.Rows(0).ItemArray))
        End Using
    End Sub

    ''' <summary>The upgrade at login adds 令和 to the template's 和暦マスタ, so today's dates are read back.</summary>
    <Fact>
    Public Sub LoginAddsTheReiwaEra()
        Using tdb As New TestDatabase()
            ' With 在外移転 already in the reason master, the upgrade asks no question.
            AppGlobal.DB.OpenConnection()
            AppGlobal.DB.ExecuteCommandSql(AppGlobal.DB.GetDataCommand(), "INSERT INTO 汎用マスタ (ID,CodeI,DataS) VALUES ('CHR01',61,'在外移転')")
            AppGlobal.DB.CloseConnection()
            ' Format data is loaded before the login routines run, so that the date conversion
            ' below uses the era master they update.
            AppGlobal.Format.GetFormatData(AppGlobal.DB)
            Using lgn As New Login()
                Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
                ' Called through reflection, as at login; the form is never shown.
                GetType(Login).GetMethod("InitializeErrorBox", flags).Invoke(lgn, {lgn, AppGlobal.System})
                GetType(Login).GetMethod("valueInitialize", flags).Invoke(lgn, Nothing)
            End Using
            Dim datRead As Date
            ' A date box shows this short form while it has the focus, and reads it back.
            Assert.True(AppGlobal.Format.TryParseDate(AppGlobal.Format.ActionDateControlGotFocus("令和08年07月20日"), datRead))
            Assert.Equal(New Date(2026, 7, 20), datRead)
        End Using
    End Sub

    <Fact>
    Public Sub UnreachableMainReportsServerNotFoundAndTheSubServerIsUsedOnce()
        Using tdb As New TestDatabase()
            Dim subPath As String = tdb.MakeDatabase("sub.mdb")
            ' Slot 0 points at a UNC path that is not reachable, while the sub server gets the
            ' MdbJet file made above and is switched on.
            AppGlobal.DB.SaveConnectionStringMdb(0, "\\mainsrv\share\main.mdb", "")
            AppGlobal.DB.SaveSettingSubServerDbKind(DatabaseKind.MdbJet)
            AppGlobal.DB.SaveConnectionStringMdb(DatabaseKind.MdbJet, subPath, "")
            AppGlobal.DB.SaveSettingUseSubServer(True)
            AppGlobal.DB.CreatConnection(0)
            ' The first query on the unreachable main fails with the not-found message, and after
            ' that CanChangeToSubServer has to be true.
            Dim ex As Exception = Record.Exception(Sub() AppGlobal.DB.GetDataTable("SELECT TOP 1 * FROM TORMEDEX;"))
            Assert.Contains("サーバーが見つからないかアクセスできません。", ex.Message)
            Assert.True(AppGlobal.DB.CanChangeToSubServer)
            ' After connecting to slot 1 and turning the sub server off, the main connection
            ' string names the sub file, and the same query returns a row.
            AppGlobal.DB.CreatConnection(1)
            AppGlobal.DB.SaveSettingUseSubServer(False)
            Assert.Equal(subPath, AppGlobal.DB.GetConnectionStringMdb(0, False).DataSource)
            Assert.Equal(1, AppGlobal.DB.GetDataTable("SELECT TOP 1 * FROM TORMEDEX").Rows.Count)
        End Using
    End Sub

    ''' <summary>The second file of MdbJetDouble opens with the first one's password: the dialog closes from Shown.</summary>
    <Fact>
    Public Sub PasswordZipIsUnlockedWithAPresetPassword()
        Using tdb As New TestDatabase()
            Dim zipPath As String = Path.ChangeExtension(tdb.Paths(0), "zip")
            Using z As New Ionic.Zip.ZipFile()
                z.Password = "secret"
                ' The database goes into the root of a password-protected zip, and the file is
                ' then deleted, so only the zip can bring it back.
                z.AddFile(tdb.Paths(0), "")
                z.Save(zipPath)
            End Using
            File.Delete(tdb.Paths(0))
            Using frm As New パスワード確認() With {.pZipPath = zipPath, .pMDBPath = tdb.Paths(0), .pPWD = "secret"}
                ' With the password preset, the dialog returns Yes with no input, and the query
                ' below reads the extracted file.
                Assert.Equal(DialogResult.Yes, frm.ShowDialog())
            End Using
            Assert.NotEmpty(tdb.Query("SELECT * FROM TORMEDEX").Rows)
        End Using
    End Sub

    ''' <summary>Elections asked for by 選挙区分 come in that order (国政 before 市政), otherwise by date and ID.</summary>
    <Fact>
    Public Sub ElectionsAreListedByWorkKindOnRequest()
        Using tdb As New TestDatabase()
            ' Through the R2 rows, 選挙種別 11 maps to c_wk 3 and 21 to c_wk 1; asking by work kind
            ' puts ID 2 (c_wk 1) first, while the plain order falls back to ID because both
            ' elections share one date.
            tdb.Query("INSERT INTO TORMEDEX (c_id,c_key,c_wk,c_swk) VALUES ('R2','11','3','0'),('R2','21','1','0'),('25','0',NULL,NULL);" &
                      "INSERT INTO 選挙情報 (ID,執行日,選挙種別) VALUES (1,'2025-04-20 00:00:00','11'),(2,'2025-04-20 00:00:00','21');")
            AppGlobal.Election.GetData(AppGlobal.DB)
            Assert.Equal({2, 1}, AppGlobal.Election.GetElectionDataArray(True).Select(Function(e) e.ID).ToArray())
            Assert.Equal({1, 2}, AppGlobal.Election.GetElectionDataArray(False).Select(Function(e) e.ID).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub MasterGroupGetsOnlyTheSubRightsItsRightsColumnHolds()
        Using tdb As New TestDatabase()
            Dim names As String() = AppGlobal.User.getGroupTableControlFieldNames()
            AppGlobal.DB.OpenConnection()
            Dim cmds() As Common.DbCommand = AppGlobal.DB.GetDataCommand()
            ' R情報修正 = 2: search (600) only; every other column holds the default 1, all rights.
            AppGlobal.DB.ExecuteCommandSql(cmds, "INSERT INTO グループ情報 (グループ,レベル,[" & String.Join("],[", names) & "]) VALUES ('KAN',90" &
                                           String.Concat(names.Select(Function(n) If(n = "R情報修正", ",2", ",1"))) & ")")
            AppGlobal.DB.ExecuteCommandSql(cmds, "INSERT INTO ユーザー情報 (ID,パスワード,グループ) VALUES ('201','pw','KAN')")
            AppGlobal.DB.CloseConnection()
            AppGlobal.User.Login("201", "pw", AppGlobal.DB, True)
            ' Right 600 is allowed and 601 and 602 are not, as R情報修正 = 2 gives; 610 and 611 stay
            ' allowed through columns holding 1.
            Assert.Equal({True, False, False, True, True}, {600, 601, 602, 610, 611}.Select(Function(i) AppGlobal.User.IsEnabled(i)).ToArray())
        End Using
    End Sub

End Class
