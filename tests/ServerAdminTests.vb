''' <summary>データ管理 → 4.サーバー管理: backup, restore, initialisation and the postal-code master replacement.</summary>
<Collection("Database")>
Public Class ServerAdminTests

    ''' <summary>
    ''' Answers the program's modal message boxes with はい/OK while a handler runs and records the error boxes;
    ''' OnForm gets each other open form once (the admin re-check).
    ''' </summary>
    Private Class Answerer
        Implements IDisposable
        ''' <summary>
        ''' Filled by Tick with the message text of each error box it finds open, just before that
        ''' box is answered. The tests read it after the handler has returned and expect it to be
        ''' empty or to hold exactly one entry.
        ''' </summary>
        Public ReadOnly Errors As New List(Of String)
        ''' <summary>
        ''' Read again on every tick, so a caller can replace it between handler calls. The cancel
        ''' loop at 443 does this, and the new action then applies to forms first seen after that
        ''' point.
        ''' </summary>
        Public OnForm As Action(Of Windows.Forms.Form)
        ''' <summary>
        ''' WithEvents lets the Handles clause wire Tick. A Windows Forms timer ticks only while
        ''' messages are pumped, for example inside a modal dialog's own loop or DoEvents. That is
        ''' how boxes opened in the middle of a handler still get answered.
        ''' </summary>
        Private WithEvents mTimer As New Windows.Forms.Timer With {.Interval = 50, .Enabled = True}
        ''' <summary>
        ''' Forms already handed to OnForm. HashSet.Add returns False for a repeat, so a form that
        ''' stays open across many ticks is offered only once.
        ''' </summary>
        Private ReadOnly mSeen As New HashSet(Of Windows.Forms.Form)

        Private Sub Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
            ' ToList takes a snapshot because answering a box or running OnForm can close forms,
            ' and OpenForms would then change during the loop.
            For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                ' Hidden or disposed forms are skipped.
                If f.IsDisposed OrElse Not f.Visible Then Continue For
                ' Message boxes are tested first, so they are always answered here and never reach
                ' OnForm.
                If TypeOf f Is MessageDialog Then
                    If TypeOf f Is MessageDialogError Then Errors.Add(CType(f, MessageDialog).MessageText)
                    ' Reads the dialog's ButtonOK field and passes it as the single argument to
                    ' actionButtonClick, so the box closes through its own button path.
                    Member(f, "actionButtonClick", {Member(f, "ButtonOK", Nothing)})
                ElseIf OnForm IsNot Nothing AndAlso mSeen.Add(f) Then
                    ' Posted, so that the boxes it opens are answered by later ticks (a tick does not run inside another).
                    f.BeginInvoke(Sub() OnForm(f))
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stops the ticks so that no box from a later test is answered by this instance.
            mTimer.Dispose()
        End Sub
    End Class

    ''' <summary>Calls a method (handlers with sender and e) or reads a field, private ones of base classes too.</summary>
    Private Shared Function Member(ByVal obj As Object, ByVal name As String, ByVal args() As Object) As Object
        ' Starts at the runtime type and walks BaseType. With DeclaredOnly each GetMember sees
        ' only members declared on that one type, and a base class's private members are not
        ' visible from the derived type.
        Dim t As Type = obj.GetType()
        Do
            Dim found() As Reflection.MemberInfo = t.GetMember(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or
                                                                 Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            ' Takes the first match, so overloads are not told apart by their arguments. The loop
            ' has no other exit: a name declared on no type in the chain ends in an exception once
            ' BaseType runs out after Object.
            If found.Length > 0 Then
                If TypeOf found(0) Is Reflection.FieldInfo Then Return CType(found(0), Reflection.FieldInfo).GetValue(obj)
                ' Nothing stands for a handler's sender and e. For example, Member(f,
                ' "BtnSet_Click", Nothing) calls BtnSet_Click(Nothing, EventArgs.Empty), while {}
                ' calls a method that takes no parameters. Invoke copies ByRef results back into
                ' args, and 291, 316 and 330 read them from there.
                Return CType(found(0), Reflection.MethodInfo).Invoke(obj, If(args, {Nothing, EventArgs.Empty}))
            End If
            t = t.BaseType
        Loop
    End Function

    ''' <summary>
    ''' Opens a fresh connection on whatever file is given, so it serves the server database,
    ''' maint.mdb and extracted copies alike. Callers put several statements separated by ';' into
    ''' one text.
    ''' </summary>
    Private Shared Function Sql(ByVal file As String, ByVal text As String) As Object
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & file), cmd As Mono.Data.Sqlite.SqliteCommand = conn.CreateCommand()
            conn.Open()
            cmd.CommandText = text
            ' For SELECT it returns the first column of the first row. COUNT(*) comes back as
            ' Long, hence the 1L and 0L comparisons, and group_concat comes back as a string. Any
            ' other statement returns its row count.
            Return If(text.StartsWith("SELECT"), cmd.ExecuteScalar(), cmd.ExecuteNonQuery())
        End Using
    End Function

    ''' <summary>An election and the backup folder and zip password in 汎用マスタ; then a start with BACKUP_ZIP.</summary>
    Private Shared Function BackupZip(ByVal tdb As TestDatabase) As String
        Dim folder As String = Path.Combine(tdb.Folder, "bk")
        Directory.CreateDirectory(folder)
        ' BUP00 gives the backup folder and WKU00 gives the zip password. Test 275 extracts with
        ' "pw6", and test 301 rewrites this row to get a different password.
        Sql(tdb.Paths(0), "INSERT INTO 汎用マスタ (ID,CodeI,DataS) VALUES ('BUP00',0,'" & folder & "'),('WKU00',17,'pw6');" &
                          "INSERT INTO 選挙情報 (ID,選挙名称) VALUES (1,'参議院議員選挙')")
        ' Must be added before Show, because the form picks up the switch when it opens. Test 271
        ' checks that the list is empty afterwards.
        AppGlobal.AutoExecInfo.AddRange({FormIndex.管理_バックアップ.ToString("d"), "ZIP"})
        ' The answerer is created first so its timer is already running when Show raises boxes.
        ' Using disposes the two in reverse order.
        Using ans As New Answerer(), frm As New サーバー管理_バックアップ()
            frm.Show()
            ' Processes messages queued during Show, including any due answerer tick, before the
            ' form is disposed.
            Windows.Forms.Application.DoEvents()
        End Using
        ' Single makes the setup fail outright unless the backup produced exactly one zip.
        Return Directory.GetFiles(folder, "*.zip").Single()
    End Function

    <Fact>
    Public Sub BackupZipSwitchMakesAPasswordZipWithoutAClick()
        Using tdb As New TestDatabase()
            Dim zip As String = BackupZip(tdb)
            Assert.Empty(AppGlobal.AutoExecInfo)
            Using z As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(zip)
                Dim entry As Ionic.Zip.ZipEntry = z.Entries.Single()
                ' The zip is encrypted, so only the stored password opens it.
                Assert.True(entry.UsesEncryption)
                entry.ExtractWithPassword(tdb.Folder, "pw6")
                ' The extracted database still holds the one election row.
                Assert.Equal(1L, Sql(Path.Combine(tdb.Folder, entry.FileName), "SELECT COUNT(*) FROM 選挙情報"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RestoreOfTheZipBringsBackTheRowsOfTheBackup()
        Using tdb As New TestDatabase()
            Dim zip As String = BackupZip(tdb)
            ' The server is changed after the backup, so only a real restore can bring back the
            ' backed-up name.
            Sql(tdb.Paths(0), "DELETE FROM 選挙情報; INSERT INTO 選挙情報 (ID,選挙名称) VALUES (2,'変更後')")
            ' What リストア's 実行 does for a .zip on a Jet database: extract BackupWk.mdb with the password, copy it over.
            Dim common As New バックアップリストア共通()
            ' Index 2 starts as False. Invoke writes the method's result back into it, and 291
            ' reads it.
            Dim args() As Object = {zip, Path.GetFileNameWithoutExtension(zip) & ".MDB", False, tdb.Folder, "BackupWk.mdb",
                                    Member(common, "Zipパスワード取得", {})}
            Member(common, "Zip解凍", args)
            Assert.True(CBool(args(2)))
            ' The copy overwrites the file whose path サーバー接続文字列 yields.
            File.Copy(Path.Combine(tdb.Folder, "BackupWk.mdb"), CStr(Member(common, "サーバー接続文字列", Nothing)), True)
            Assert.Equal("参議院議員選挙", tdb.Query("SELECT 選挙名称 FROM 選挙情報").Rows.Cast(Of DataRow).Single()(0))
        End Using
    End Sub

    <Fact>
    Public Sub ZipWithAnotherPasswordIsRefused()
        Using tdb As New TestDatabase()
            Dim zip As String = BackupZip(tdb)
            ' The stored password no longer matches the one the zip was made with.
            Sql(tdb.Paths(0), "UPDATE 汎用マスタ SET DataS='other' WHERE ID='WKU00'")
            Dim common As New バックアップリストア共通()
            Dim args() As Object = {zip, Path.GetFileNameWithoutExtension(zip) & ".MDB", False, tdb.Folder, "BackupWk.mdb",
                                    Member(common, "Zipパスワード取得", {})}
            ' Zip解凍 returns an object, and its Isエラー member reports the refusal.
            Assert.True(CBool(Member(Member(common, "Zip解凍", args), "Isエラー", Nothing)))
        End Using
    End Sub

    <Fact>
    Public Sub RestoreCheckTakesTheSlashPathTheBrowseDialogReturns()
        Using tdb As New TestDatabase(), frm As New サーバー管理_リストア()
            frm.Show()
            ' A forward-slash path, as the browse dialog returns it.
            frm.Controls.Find("txtファイル", True)(0).Text = tdb.Folder & "/main.mdb"
            Dim args() As Object = {"", "", ""}
            Assert.Equal("", Member(frm, "バックアップ先チェック", args))
            ' The three ByRef strings are split from the path. For example, "<folder>/main.mdb"
            ' gives "<folder>/", "main" and ".mdb".
            Assert.Equal({tdb.Folder & "/", "main", ".mdb"}, args)
        End Using
    End Sub

    <Fact>
    Public Sub ServerRestoreThatRestoresNoTableReportsFailure()
        Using tdb As New TestDatabase(), frm As New サーバー管理_リストア()
            frm.Show()
            ' テーブル存在チェック marks no table of this backup, so no table is restored.
            Dim log As New Cホストデータ取り込みログ()
            Member(log, "ファイル名指定初期設定", {"リストア", tdb.Folder & "/"})
            ' Puts the prepared log into the form's private mobjログ field before RestoreToServer
            ' runs.
            GetType(サーバー管理_リストア).GetField("mobjログ", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frm, log)
            Dim args() As Object = {tdb.MakeDatabase("backup.mdb"), ""}
            Assert.False(CBool(Member(frm, "RestoreToServer", args)))
            ' The failure text comes back through the ByRef second argument.
            Assert.Equal("リストアできませんでした。", args(1))
            Member(log, "ファイルClose", {})
        End Using
    End Sub

    <Fact>
    Public Sub TlcDecryptedWithAnotherPasswordIsPasswordNotMatch()
        Using tdb As New TestDatabase()
            ' Same name as the server file, but with the encryption extension.
            Dim tlc As String = Path.ChangeExtension(tdb.Paths(0), Encryption.FILE_EXT), back As String = Path.Combine(tdb.Folder, "back.mdb")
            Dim enc As New Encryption()
            enc.EncryptFile2(tdb.Paths(0), tlc, "pw6")
            Assert.Equal(Encryption.enmEndState.PasswordNotMatch, enc.DecryptFile2(tlc, back, "other"))
            Assert.Equal(Encryption.enmEndState.Completed, enc.DecryptFile2(tlc, back, "pw6"))
            ' A matching password restores the file byte for byte.
            Assert.Equal(File.ReadAllBytes(tdb.Paths(0)), File.ReadAllBytes(back))
        End Using
    End Sub

    <Fact>
    Public Sub InitialisationRunsOnlyPastTheAdminRecheck()
        Using tdb As New TestDatabase(), ans As New Answerer()
            ' Seeds an election, EXD00 and BUP00 rows, and one roll row. After initialisation, 369
            ' and 370 expect the roll and election tables to be empty, EXD00 to be gone and BUP00
            ' to be kept.
            Sql(tdb.Paths(0), "INSERT INTO 選挙情報 (ID) VALUES (1); INSERT INTO 汎用マスタ (ID,CodeI) VALUES ('EXD00',1),('BUP00',0);" &
                              "INSERT INTO 選挙人台帳 (個人番号,名簿区分,執行日) VALUES (1001,'1','2025-07-20 00:00:00')")
            AppGlobal.LoginRef = New Login()
            Dim attempt As Integer = 0
            ' Every form that is not a message box reaches OnForm, the initialisation form
            ' included, hence the type check at 355.
            ans.OnForm = Sub(f As Windows.Forms.Form)
                             If Not TypeOf f Is サーバー管理_パスワード確認 Then Return
                             f.Controls.Find("TxtLoginID", True)(0).Text = "634"
                             ' The first check gets a wrong password and is then cancelled, so the
                             ' first 実行 must leave the roll untouched (365). The second check gets
                             ' an empty password and runs through.
                             f.Controls.Find("TxtPassword", True)(0).Text = If(attempt = 0, "wrong", "")
                             attempt += 1
                             Member(f, "BtnSet_Click", Nothing)
                             If attempt = 1 Then Member(f, "BtnCancel_Click", Nothing)
                         End Sub
            Using frm As New サーバー管理_初期化()
                frm.Show()
                Member(frm, "cmd実行_Click", Nothing)
                Assert.Equal(1L, Sql(tdb.Paths(0), "SELECT COUNT(*) FROM 選挙人台帳"))
                Member(frm, "cmd実行_Click", Nothing)
            End Using
            ' Shows that the check form was reached once for each press of 実行.
            Assert.Equal(2, attempt)
            Assert.Equal(0L, Sql(tdb.Paths(0), "SELECT COUNT(*) FROM 選挙人台帳") + Sql(tdb.Paths(0), "SELECT COUNT(*) FROM 選挙情報"))
            Assert.Equal("BUP00", Sql(tdb.Paths(0), "SELECT group_concat(ID) FROM 汎用マスタ WHERE ID IN ('EXD00','BUP00')"))
            Assert.Empty(ans.Errors)
        End Using
    End Sub

    ''' <summary>
    ''' Depth-first walk through nested containers. The dialog's parts are found by type and text
    ''' here, where Controls.Find matches only names.
    ''' </summary>
    Private Shared Iterator Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each d As Control In AllControls(c)
                Yield d
            Next
        Next
    End Function

    ''' <summary>
    ''' The maintenance form after 参照 (its file dialog answered with maint.mdb, made from db/main.sql and
    ''' maintSql) and 読込, with a row of each postal master in maint.mdb and on the server.
    ''' </summary>
    Private Shared Function MaintenanceRead(ByVal tdb As TestDatabase, ByVal ans As Answerer, ByVal maintSql As String) As サーバー管理_メンテナンスデータ処理
        Dim maint As String = tdb.MakeDatabase("maint.mdb")
        ' maintSql runs before the inserts, so a caller can drop and rebuild KEN_add or add _OLD
        ' tables. This leaves one row in each maint master.
        Sql(maint, maintSql & "INSERT INTO KEN_add (ID,f1,f3,f8) VALUES (1,13101,'1000001','千代田区');" &
                   "INSERT INTO KEN_add2 (h1,h2) VALUES ('131016','千代田区')")
        ' One row per master on the server, with keys 9 and 011002, which differ from maint's.
        Sql(tdb.Paths(0), "INSERT INTO KEN_add (ID,f1,f3,f8) VALUES (9,1101,'0600000','札幌市中央区');" &
                          "INSERT INTO KEN_add2 (h1,h2) VALUES ('011002','札幌市')")
        ans.OnForm = Sub(f As Windows.Forms.Form)
                         ' The first editable drop-down is taken as the file dialog's name box. A
                         ' form without one is skipped, but mSeen has already added it and it is
                         ' not offered again.
                         Dim combo As ComboBox = AllControls(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                         If TypeOf f Is サーバー管理_メンテナンスデータ処理 OrElse combo Is Nothing Then Return
                         combo.Text = maint
                         AllControls(f).OfType(Of Button).First(Function(b) b.DialogResult = DialogResult.OK OrElse b.Text.Contains("Save") OrElse b.Text.Contains("保存")).PerformClick()
                     End Sub
        ' Not wrapped in Using, so the caller owns the form and disposes it.
        Dim frm As New サーバー管理_メンテナンスデータ処理()
        frm.Show()
        ' A file in the box, as after an earlier 参照.
        frm.Controls.Find("txtファイル", True)(0).Text = maint
        ' 参照 opens its file dialog modally, and the answerer fills in that dialog from a tick.
        Member(frm, "cmd参照_Click", Nothing)
        Member(frm, "cmd読込_Click", Nothing)
        Return frm
    End Function

    <Fact>
    Public Sub MaintenanceBrowseFromAFileReadsTheChosenFile()
        Using tdb As New TestDatabase(), ans As New Answerer(), frm As サーバー管理_メンテナンスデータ処理 = MaintenanceRead(tdb, ans, "")
            ' lblLeftRecord shows one record, the single KEN_add row that maint.mdb was given.
            Assert.Equal("1", frm.Controls.Find("lblLeftRecord", True)(0).Text)
            Assert.Empty(ans.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub MaintenanceReadOfAnotherFileShowsItsRowsBesideTheirServerRows()
        Using tdb As New TestDatabase(), ans As New Answerer(), frm As サーバー管理_メンテナンスデータ処理 = MaintenanceRead(tdb, ans, "")
            Dim combo As ComboBox = CType(frm.Controls.Find("cmbテーブル名", True)(0), ComboBox)
            ' Joins the first cell of each grid row, for example "9".
            Dim keys = Function(grid As String) String.Join(",", CType(frm.Controls.Find(grid, True)(0), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
            ' Shows the second table and then the first, so both grids have been filled once
            ' before the second read.
            combo.SelectedIndex = 1
            combo.SelectedIndex = 0
            ' After both tables were shown, a second file whose rows are the server's is read in the same session.
            Dim other As String = tdb.MakeDatabase("other.mdb")
            Sql(other, "INSERT INTO KEN_add (ID,f1,f3,f8) VALUES (9,1101,'0600000','札幌市中央区'); INSERT INTO KEN_add2 (h1,h2) VALUES ('011002','札幌市')")
            GetType(サーバー管理_メンテナンスデータ処理).GetField("mdbFileName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .SetValue(frm, other.Substring(0, other.Length - 4))
            Member(frm, "cmd読込_Click", Nothing)
            combo.SelectedIndex = 1
            ' After the re-read, the left and right grids of both tables show only the server's
            ' keys.
            Assert.Equal("9|9|011002|011002", keys("DGV左view") & "|" & keys("DGV右view") & "|" & keys("DGV左2view") & "|" & keys("DGV右2view"))
        End Using
    End Sub

    <Fact>
    Public Sub MaintenanceBrowseCancelledKeepsTheChosenFileForRead()
        Using tdb As New TestDatabase(), ans As New Answerer(), frm As New サーバー管理_メンテナンスデータ処理()
            Dim maint As String = tdb.MakeDatabase("maint.mdb")
            Sql(maint, "INSERT INTO KEN_add (ID,f1) VALUES (1,13101)")
            frm.Show()
            ' 参照 answered with maint.mdb, then 参照 again and cancelled; 読込 reads the file in the box.
            For Each cancel As Boolean In {False, True}
                ans.OnForm = Sub(f As Windows.Forms.Form)
                                 If TypeOf f Is サーバー管理_メンテナンスデータ処理 Then Return
                                 If Not cancel Then AllControls(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = maint
                                 CType(If(cancel, f.CancelButton, f.AcceptButton), Button).PerformClick()
                             End Sub
                Member(frm, "cmd参照_Click", Nothing)
            Next
            Member(frm, "cmd読込_Click", Nothing)
            ' The cancelled dialog did not clear the earlier choice.
            Assert.Equal("1", frm.Controls.Find("lblLeftRecord", True)(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub MaintenanceExecuteStopsWhenTheServerBackupFails()
        ' A maintenance file of an older layout: its KEN_add, and so the backup KEN_add_OLD, lacks f15.
        Using tdb As New TestDatabase(), ans As New Answerer(), frm As サーバー管理_メンテナンスデータ処理 = MaintenanceRead(tdb, ans, "DROP TABLE KEN_add; CREATE TABLE KEN_add (ID INTEGER, f1 INTEGER, f2, f3, f4, f5, f6, f7, f8, f9, f10, f11, f12, f13, f14);")
            Member(frm, "cmd実行_Click", Nothing)
            ' The server masters are unchanged, because the failed backup stopped 実行.
            Assert.Equal("9|011002", Sql(tdb.Paths(0), "SELECT group_concat(ID) FROM KEN_add") & "|" & Sql(tdb.Paths(0), "SELECT group_concat(h1) FROM KEN_add2"))
            ' The failure shows exactly one error box.
            Assert.Single(ans.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub MaintenanceRestoreThatFailsKeepsTheBackup()
        ' A backup whose layout the server's KEN_add does not take.
        Using tdb As New TestDatabase(), ans As New Answerer(),
              frm As サーバー管理_メンテナンスデータ処理 = MaintenanceRead(tdb, ans, "CREATE TABLE KEN_add_OLD (ID INTEGER, f1 INTEGER); INSERT INTO KEN_add_OLD VALUES (9,1101);" &
                                                                                  "CREATE TABLE KEN_add2_OLD AS SELECT * FROM KEN_add2;")
            Member(frm, "cmd復元_Click", Nothing)
            Assert.Single(ans.Errors)
            ' The backup in maint.mdb keeps its row after the failed restore.
            Assert.Equal(9L, Sql(Path.Combine(tdb.Folder, "maint.mdb"), "SELECT ID FROM KEN_add_OLD"))
        End Using
    End Sub

    <Fact>
    Public Sub MaintenanceRestoreOfAMissingFileShowsTheErrorAndEnablesTheForm()
        Using tdb As New TestDatabase(), ans As New Answerer(), frm As サーバー管理_メンテナンスデータ処理 = MaintenanceRead(tdb, ans, "")
            frm.Controls.Find("txtファイル", True)(0).Text = Path.Combine(tdb.Folder, "none.mdb")
            Member(frm, "cmd復元_Click", Nothing)
            Assert.Single(ans.Errors)
            ' The form is enabled again after the error.
            Assert.True(frm.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PostalMastersAreReplacedFromAMaintenanceMdbAndRestored()
        Using tdb As New TestDatabase(), ans As New Answerer()
            Dim maint As String = tdb.MakeDatabase("maint.mdb")
            Sql(maint, "INSERT INTO KEN_add (ID,f1,f3,f8) VALUES (1,13101,'1000001','千代田区'),(2,13102,'1030001','中央区');" &
                       "INSERT INTO KEN_add2 (h1,h2) VALUES ('131016','千代田区')")
            Sql(tdb.Paths(0), "INSERT INTO KEN_add (ID,f1,f3,f8) VALUES (9,1101,'0600000','札幌市中央区');" &
                              "INSERT INTO KEN_add2 (h1,h2) VALUES ('011002','札幌市')")
            Using frm As New サーバー管理_メンテナンスデータ処理()
                frm.Show()
                frm.Controls.Find("txtファイル", True)(0).Text = maint
                ' What 参照 leaves for 読込: the chosen file without ".mdb".
                GetType(サーバー管理_メンテナンスデータ処理).GetField("mdbFileName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                    .SetValue(frm, maint.Substring(0, maint.Length - 4))
                Member(frm, "cmd読込_Click", Nothing)
                Member(frm, "cmd実行_Click", Nothing)
                ' After 実行, the server holds maint's rows.
                Assert.Equal("1,2|131016", Sql(tdb.Paths(0), "SELECT group_concat(ID) FROM KEN_add") & "|" & Sql(tdb.Paths(0), "SELECT group_concat(h1) FROM KEN_add2"))
                Member(frm, "cmd復元_Click", Nothing)
                ' 復元 brings back the server's own rows.
                Assert.Equal("9,1101|011002", Sql(tdb.Paths(0), "SELECT group_concat(ID || ',' || f1) FROM KEN_add") & "|" & Sql(tdb.Paths(0), "SELECT group_concat(h1) FROM KEN_add2"))
            End Using
            Assert.Empty(ans.Errors)
        End Using
    End Sub
End Class
