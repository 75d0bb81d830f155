''' <summary>データ管理 → 3.上流連携: the host file imports (A 名簿, B 異動), their layouts and trial read, and the text readers.</summary>
<Collection("Database")>
Public Class HostImportTests

    ''' <summary>
    ''' Members are looked up one type at a time with DeclaredOnly, so Member climbs the base types
    ''' itself and finds the private members declared at each level.
    ''' </summary>
    Private Const F As Reflection.BindingFlags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or
                                                 Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly
    ''' <summary>
    ''' Host files and the import logs are written and read in Shift_JIS.
    ''' </summary>
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("shift_jis")

    ''' <summary>Answers message boxes with OK/はい, keeping their text; OnForm gets the next other dialog.</summary>
    Private Class Answerer
        Implements IDisposable
        Public ReadOnly Texts As New List(Of String)
        Public OnForm As Action(Of Form)
        ''' <summary>
        ''' A Windows Forms timer ticks on the UI thread, so every 50 ms it also runs inside the
        ''' loop of a modal dialog.
        ''' </summary>
        Private WithEvents mTimer As New Windows.Forms.Timer With {.Interval = 50, .Enabled = True}

        Private Sub Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
            ' The visible modal forms are copied to a list before any is clicked, because closing
            ' a dialog changes Application.OpenForms.
            For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso x.Modal).ToList()
                If TypeOf frm Is MessageDialog Then
                    Texts.Add(CType(frm, MessageDialog).MessageText)
                    CType(Member(frm, "ButtonOK"), Button).PerformClick()
                ElseIf OnForm IsNot Nothing Then
                    ' The action is posted, so it runs only after this tick returns; clearing
                    ' OnForm stops the next tick from posting it again for the same dialog.
                    frm.BeginInvoke(OnForm, frm)
                    OnForm = Nothing
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mTimer.Dispose()
        End Sub
    End Class

    ''' <summary>A field or property of obj (or a base), or what a method returns (a handler without args).</summary>
    Private Shared Function Member(obj As Object, name As String, Optional args() As Object = Nothing) As Object
        ' With no args, (Nothing, EventArgs.Empty) fits a click handler; a parameterless method
        ' needs an explicit empty array.
        args = If(args, {Nothing, EventArgs.Empty})
        Dim t As Type = obj.GetType()
        Do
            ' The first field or property of that name is returned at once, and a method is called
            ' only when its parameter count matches; Invoke writes ByRef results back into args,
            ' and ReadAll and the ledger test read them from there.
            For Each m As Reflection.MemberInfo In t.GetMember(name, F)
                If TypeOf m Is Reflection.FieldInfo Then Return CType(m, Reflection.FieldInfo).GetValue(obj)
                If TypeOf m Is Reflection.PropertyInfo Then Return CType(m, Reflection.PropertyInfo).GetValue(obj, Nothing)
                If CType(m, Reflection.MethodInfo).GetParameters().Length = args.Length Then Return CType(m, Reflection.MethodInfo).Invoke(obj, args)
            Next
            t = t.BaseType
        Loop
    End Function

    Private Shared Function Rows(tdb As TestDatabase, sql As String) As String()
        ' Each row's values are joined with |, and a null column becomes an empty string, which
        ' gives the {"1", ""} of the Ctrl+S test.
        Return tdb.Query(sql).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
    End Function

    Private Shared Function At(tdb As TestDatabase, name As String) As String
        ' Data files and logs for a test are placed in its database folder.
        Return Path.Combine(tdb.Folder, name)
    End Function

    Private Shared Sub Txt(frm As Form, name As String, text As String)
        CType(Member(frm, name), TextBox).Text = text
    End Sub

    ''' <summary>An election on 2025/04/20 with polling districts 001 and 002 (once), read in as at login.</summary>
    Private Shared Sub Seed(tdb As TestDatabase)
        ' Returns early once an election exists, so the change-import test can seed, add its
        ' voters and then call Screen, which seeds again.
        If tdb.Query("SELECT * FROM 選挙情報").Rows.Count > 0 Then Return
        ' Makes 投票区情報 as at login (its last step, ALTER VIEW, fails on Jet).
        Record.Exception(Sub() Constituency.ChangeoverData(AppGlobal.DB, AppGlobal.User))
        ' The R2 row maps 選挙種別 11 to c_wk 3 and c_swk 0, and 投票区 001 and 002 are the codes the
        ' imported rows must match.
        tdb.Query("INSERT INTO TORMEDEX (c_id,c_key,c_wk,c_swk) VALUES ('R2','11','3','0'),('25','0',NULL,NULL);" &
                  "INSERT INTO 選挙情報 (ID,執行日,選挙種別) VALUES (1,'2025-04-20 00:00:00','11');" &
                  "INSERT INTO 投票区情報 (投票区コード) VALUES ('001'),('002');")
        ' Settings and elections are reloaded after the inserts, so the screen shown next reads
        ' them.
        AppGlobal.System.GetSetting(AppGlobal.DB)
        AppGlobal.Election.GetData(AppGlobal.DB)
    End Sub

    ''' <summary>Shows the screen, enters a layout in its grid ("code:start[:width[:flag]]"), saves it ([設定更新]).</summary>
    Private Shared Function Screen(tdb As TestDatabase, frm As ホスト連携_データ取込Basis, csv As Boolean, ParamArray items() As String) As ホスト連携_データ取込Basis
        Seed(tdb)
        frm.Show()
        ' Ten DoEvents passes let the work queued by Show finish before the grid is read.
        For i As Integer = 1 To 10 : Application.DoEvents() : Next
        Dim grid As DataGridView = CType(Member(frm, "dgv取込項目"), DataGridView)
        For Each item As String In items
            Dim p() As String = item.Split(":"c)
            ' The grid row is found by its item code in column 0; First throws if the layout has
            ' no such code.
            Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = p(0))
            For c As Integer = 1 To p.Length - 1
                ' The parts after the code go into column 6 onward: "041:11:1:%MM→1,F→2" puts 11
                ' in column 6, 1 in column 7 and the condition in column 8, while "312:2::12"
                ' leaves column 7 empty.
                row.Cells(5 + c).Value = p(c)
            Next
        Next
        ' In a one-line If, both assignments after Then depend on csv; index 1 selects the second
        ' file type and index 3 the fourth character code.
        If csv Then CType(Member(frm, "cmbファイル形式"), ComboBox).SelectedIndex = 1 : CType(Member(frm, "cmb文字コード"), ComboBox).SelectedIndex = 3
        CType(Member(frm, "cmbレイアウト設定"), ComboBox).Text = "L1"
        Member(frm, "cmd設定更新_Click")
        Return frm
    End Function

    ''' <summary>Types the file name and presses [実行] (or [試食]).</summary>
    Private Shared Sub Run(frm As Form, file As String, Optional button As String = "cmd実行_Click")
        ' The path is typed into txtデータファイル before the handler is called with (Nothing,
        ' EventArgs.Empty).
        Txt(frm, "txtデータファイル", file)
        Member(frm, button)
    End Sub

    ''' <summary>Screen A with a fixed-length layout, and meibo.txt whose second row is bad.</summary>
    Private Shared Function Roll(tdb As TestDatabase) As ホスト連携_データ取込Basis
        ' With the layout below, row 1 reads 0000000001 (columns 1–10), 01 (11–12), 1 (13),
        ' 19800102 (14–21), the kana (22–33) and the kanji from 34; row 2's personal number
        ' 00000A0004 contains a letter, and it is the row that gets refused.
        File.WriteAllText(At(tdb, "meibo.txt"), "000000000101119800102ﾔﾏﾀﾞ ﾀﾛｳ    山田太郎" & vbCrLf &
                          "00000A000402219900505ｻﾄｳ ﾖｼｺ     佐藤良子" & vbCrLf & "000000000502220000101ﾀｶﾊｼ ﾕｷ     高橋由紀" & vbCrLf, SJIS)
        Return Screen(tdb, New ホスト連携_名簿データ取込(), False, "001:1:10", "021:11:2", "041:13:1", "044:14:8", "042:22:12", "043:34:4")
    End Function

    <Fact>
    Public Sub RollImportRegistersTheGoodRowsAndLogsTheBadOne()
        Using tdb As New TestDatabase(), ans As New Answerer(), frm = Roll(tdb)
            Run(frm, At(tdb, "meibo.txt"))
            ' The two-digit fields 01 and 02 are stored as 投票区コード 001 and 002, and the refused row
            ' 2 is absent.
            Assert.Equal({"1|001|19800102|山田太郎", "5|002|20000101|高橋由紀"}, Rows(tdb, "SELECT 個人番号, 投票区コード, 生年月日, 漢字氏名 FROM 選挙人台帳 ORDER BY 個人番号"))
            Assert.Contains(ans.Texts, Function(t) t.Contains("登録できないデータが１件"))
            ' The refused row is written to the error log whose path the screen keeps in
            ' パス_登録エラーログA.
            Assert.Contains("00000A0004", File.ReadAllText(CStr(Member(frm, "パス_登録エラーログA")), SJIS))
        End Using
    End Sub

    ''' <summary>A %M (condition) item whose data matches no condition and has no default is a logical error: logged, and still force-registered without the value.</summary>
    <Fact>
    Public Sub ConditionItemMatchingNothingIsALoggedLogicalError()
        Using tdb As New TestDatabase(), ans As New Answerer()
            ' Column 11 holds M on row 1 and X on row 2; the condition maps M to 1 and F to 2, so
            ' X matches nothing.
            File.WriteAllText(At(tdb, "joken.txt"), "0000000001M山田太郎" & vbCrLf & "0000000002X佐藤良子" & vbCrLf, SJIS)
            Using frm = Screen(tdb, New ホスト連携_名簿データ取込(), False, "001:1:10", "041:11:1:%MM→1,F→2", "043:12:4")
                Run(frm, At(tdb, "joken.txt"))
                ' The import log gives the line number, a tab, and the row's data split into its
                ' three fields joined by commas.
                Assert.Contains("行2 " & vbTab & "データ「0000000002,X,佐藤良子」", File.ReadAllText(CStr(Member(frm, "パス_取込ログ")), SJIS))
                Assert.Equal("1", CType(Member(frm, "lbl論理エラー件数"), Label).Text)
            End Using
            ' Both rows are stored: row 1 with 性別 1 from the condition, row 2 with 0.
            Assert.Equal({"1|1", "2|0"}, Rows(tdb, "SELECT 個人番号, 性別 FROM 選挙人台帳 ORDER BY 個人番号"))
        End Using
    End Sub

    <Fact>
    Public Sub TrialReadShowsTheRowsWithoutRegistering()
        Using tdb As New TestDatabase(), ans As New Answerer(), frm = Roll(tdb)
            Dim states As New List(Of String)
            ans.OnForm = Sub(f)
                             ' Column 1 of the trial grid holds each row's state; the action then
                             ' presses [戻る] to close the grid.
                             states.AddRange(CType(Member(f, "dgv試食"), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)))
                             Member(f, "cmd戻る_Click")
                         End Sub
            Run(frm, At(tdb, "meibo.txt"), "cmd試食_Click")
            ' The trial read gives one state per line of meibo.txt, showing the bad second row as
            ' a logical error that can be force-registered, and writes no voter.
            Assert.Equal({"正常", "論理エラー(強制登録可)", "正常"}, states)
            Assert.Empty(Rows(tdb, "SELECT * FROM 選挙人台帳"))
        End Using
    End Sub

    <Fact>
    Public Sub MissingFileIsRefusedAndAnEmptyOneImportsNothing()
        Using tdb As New TestDatabase(), ans As New Answerer(), frm = Roll(tdb)
            ' A path with no file is refused with a message; an empty file still runs and logs a
            ' read count of 0.
            Run(frm, At(tdb, "none.txt"))
            Assert.Contains(ans.Texts, Function(t) t.Contains("存在しないため処理できません"))
            File.WriteAllText(At(tdb, "empty.txt"), "")
            Run(frm, At(tdb, "empty.txt"))
            Assert.Contains("読み込み件数：0", File.ReadAllText(CStr(Member(frm, "パス_取込ログ")), SJIS))
        End Using
    End Sub

    <Fact>
    Public Sub LayoutDeleteNeedsTheFixedPassword()
        Using tdb As New TestDatabase(), ans As New Answerer(), frm = Roll(tdb)
            ' The password dialog opened by [設定削除] receives the fixed password in its txt出力ファイル
            ' box and is confirmed, after which the saved layout is gone.
            ans.OnForm = Sub(f)
                             Txt(f, "txt出力ファイル", "goma")
                             Member(f, "cmd実行_Click")
                         End Sub
            Member(frm, "cmd設定削除_Click")
            Assert.Empty(Rows(tdb, "SELECT * FROM ホスト取込設定情報"))
        End Using
    End Sub

    <Fact>
    Public Sub CtrlSMarksTheFlaggedVotersInSpare1()
        Using tdb As New TestDatabase(), ans As New Answerer(), frm = Roll(tdb)
            Run(frm, At(tdb, "meibo.txt"))
            ' Two 20-character records with no line break: an 8-digit personal number, 11 spaces
            ' and a flag at position 20, with flag 1 for voter 1 and flag 0 for voter 5.
            File.WriteAllText(At(tdb, "nec.dat"), "00000001" & Space(11) & "1" & "00000005" & Space(11) & "0")
            ans.OnForm = Sub(f)
                             Txt(f, "txtデータファイル", At(tdb, "nec.dat"))
                             Txt(f, "txtレコード長", "20")
                             Txt(f, "txtフラグ位置", "20")
                             Member(f, "cmd実行_Click")
                             f.Close()
                         End Sub
            ' Ctrl+S is sent straight to the form's KeyDown handler, which opens the dialog
            ' answered above.
            Member(frm, "frmホストデータ取り込み_KeyDown", {frm, New KeyEventArgs(Keys.Control Or Keys.S)})
            ' Only voter 1, flagged 1, gets 予備１ = 1; voter 5's flag 0 leaves the column empty.
            Assert.Equal({"1", ""}, Rows(tdb, "SELECT 予備１ FROM 選挙人台帳 ORDER BY 個人番号"))
        End Using
    End Sub

    <Fact>
    Public Sub ChangeImportAddsReasonsAndTheGaijiIsReplaced()
        Using tdb As New TestDatabase(), ans As New Answerer()
            Seed(tdb)
            ' char(57344) is U+E000, the same character that ChrW(&HE000) writes into the CSV
            ' name, and 髙 is its replacement.
            tdb.Query("INSERT INTO 選挙人台帳 (個人番号,名簿区分,執行日) VALUES (1,'0','2025-04-20 00:00:00'),(2,'0','2025-04-20 00:00:00');" &
                      "INSERT INTO 外字変換マスタ (外字,正字) VALUES (char(57344),'髙')")
            File.WriteAllText(At(tdb, "idou.csv"), "1,12,20250301" & vbCrLf & "2,,," & ChrW(&HE000) & "田花子" & vbCrLf & "9,13,20250305")
            ' Items 312 and 313 both read CSV field 2, with 12 and 13 in column 8.
            Using frm = Screen(tdb, New ホスト連携_異動データ取込(), True, "001:1", "312:2::12", "313:2::13", "141:3", "043:4")
                Run(frm, At(tdb, "idou.csv"))
            End Using
            Assert.Equal({"1|0|12|20250301"}, Rows(tdb, "SELECT 個人番号,異動事由種別,異動事由コード,異動日 FROM 選挙人異動情報"))
            Assert.Contains(ans.Texts, Function(t) t.Contains("登録できないデータが１件"))
            ' The replacement dialog is built through its non-public constructor and run,
            ' replacing the private-use character in voter 2's name.
            Using dlg As Form = CType(Activator.CreateInstance(GetType(ホスト連携_外字置換), True), Form)
                dlg.Show()
                Member(dlg, "cmd実行_Click")
            End Using
            Assert.Equal({"髙田花子"}, Rows(tdb, "SELECT 漢字氏名 FROM 選挙人台帳 WHERE 個人番号 = 2"))
        End Using
    End Sub

    <Fact>
    Public Sub AutomaticImportSettingsAreSavedAndStartLaunchesTheWatcher()
        Using tdb As New TestDatabase(), ans As New Answerer(), frm = Screen(tdb, New ホスト連携_異動データ取込(), True, "001:1")
            Txt(frm, "txt自動_異動データファイル", "idou.csv")
            Txt(frm, "txt自動_異動データ監視フォルダ", tdb.Folder)
            Txt(frm, "txt自動_異動データ保存先", tdb.Folder)
            Member(frm, "cmd自動_設定更新_Click")
            ' The watch settings are saved under c_id A8, with key 00001 holding the file name.
            Assert.Equal({"00001|idou.csv"}, Rows(tdb, "SELECT c_key, c_data FROM ホスト連携情報 WHERE c_id = 'A8'"))
            Member(frm, "cmd自動_取込開始_Click")
            ' Starting the watcher is expected to end in an error message, which the answerer
            ' records.
            Assert.Contains(ans.Texts, Function(t) t.StartsWith("異動データ監視プログラムの実行でエラー"))
        End Using
    End Sub

    ''' <summary>The ledger manager's searches over an imported voter: by birth date, and by personal number within its ledger.</summary>
    <Fact>
    Public Sub LedgerSearchesFindTheVoterAndLoadItsAddress()
        Using tdb As New TestDatabase()
            ' The name lookups the searches join are the host system's views: empty ones stand in.
            tdb.Query(String.Concat({"性別", "続柄", "住定事由", "消除事由"}.Select(Function(v) "CREATE VIEW v項目名_" & v & " AS SELECT c_key AS キー１, c_data AS 翻訳１ FROM TORMEDEX WHERE 0;")) &
                      "INSERT INTO 選挙人台帳 (個人番号,名簿区分,執行日,カナ氏名,生年月日,住所コード,郵便番号) VALUES (1,'0','2025-04-20 00:00:00','ﾔﾏﾀﾞ',19800102,'0101','1000001')")
            Dim cdb As New CDB_Jet()
            cdb.MyConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & tdb.Paths(0) & ";"
            cdb.MyConnection.Open()
            Dim mgr As New C選挙人台帳管理(cdb)
            ' The manager's private 執行日 is set to the voter's 2025-04-20, so its searches read
            ' that election's ledger.
            GetType(C選挙人台帳管理).GetField("執行日", F).SetValue(mgr, New Date(2025, 4, 20))
            ' The nested structure is created boxed; SetValue on the box changes it in place, and
            ' that same box goes into args.
            Dim voter As ValueType = Activator.CreateInstance(GetType(C選挙人台帳管理).GetNestedType("st選挙人台帳", F))
            voter.GetType().GetField("生年月日").SetValue(voter, "19800102")
            Dim args() As Object = {voter}
            Assert.True(CBool(Member(mgr, "台帳データ検索_複数条件", args)))
            ' 台帳検索データ取得 writes the structure back through args, so the loaded postal code is read
            ' from args(0).
            Assert.False(CBool(Member(mgr, "台帳検索データ取得", args)))
            Assert.Equal("1000001", voter.GetType().GetField("現住所郵便番号").GetValue(args(0)))
            ' The second search is by personal number 1 alone.
            Assert.True(CBool(Member(mgr, "台帳データ検索_個人番号指定", {New String() {"1"}})))
            Assert.False(CBool(Member(mgr, "台帳検索データ取得", args)))
            cdb.MyConnection.Close()
        End Using
    End Sub

    ''' <summary>Other-system (GCC) linkage without place codes in its settings: a received vote gets places of nines, two digits by default.</summary>
    <Fact>
    Public Sub GccLinkageDefaultsThePlacesToNines()
        Using tdb As New TestDatabase()
            ' The L1/GCC row is the only linkage setting, with 投票事由 1 and no place codes.
            tdb.Query("INSERT INTO ホスト連携情報 (c_id,c_key,c_skey,c_data) VALUES ('L1','GCC','投票事由','1')")
            Dim link As New Cホスト連携_他システム連携()
            Assert.True(CBool(Member(link, "初期設定", {})))
            Dim votes() As C投票情報管理.st投票情報2 = {New C投票情報管理.st投票情報2 With {.選挙ID = 1, .投票状態 = "2", .不在受理日 = New Date(2025, 4, 10)}}
            Dim voter As ValueType = Activator.CreateInstance(GetType(C選挙人台帳管理).GetNestedType("st選挙人台帳", F))
            ' votes is an array, so the structure's field refers to the same array, and votes(0)
            ' shows what 連携用ＤＢ登録値設定 writes.
            voter.GetType().GetField("投票情報2").SetValue(voter, votes)
            Member(link, "連携用ＤＢ登録値設定", {voter})
            Assert.Equal({"99", "99"}, {votes(0).不在交付場所, votes(0).不在受理場所})
        End Using
    End Sub

    ''' <summary>Every row of a file as one of the program's text readers cuts it, fields joined with "|".</summary>
    Private Shared Function ReadAll(reader As Cテキストベース, file As String, enc As String, widths() As Integer, Optional lineLength As Integer = 0) As String()
        Dim t As Type = GetType(Cテキストベース)
        ' The private widths and line length are set before Open; the readers of line-broken files
        ' are given a line length of 0.
        t.GetField("項目別文字数", F).SetValue(reader, widths)
        t.GetField("一行文字数", F).SetValue(reader, lineLength)
        ' The encoding name is parsed into the reader's nested EncodingEnum.
        Assert.True(CBool(Member(reader, "Open", {file, [Enum].Parse(t.GetNestedType("EncodingEnum", F), enc)})))
        Dim rows As New List(Of String), args() As Object = {Nothing, False}
        ' Read returns the fields in args(0) and a flag in args(1) through ByRef; the loop stops
        ' when Read returns False or the flag is True.
        Do While CBool(Member(reader, "Read", args)) AndAlso Not CBool(args(1))
            rows.Add(String.Join("|", CType(args(0), String())))
        Loop
        Member(reader, "Close", {})
        Return rows.ToArray()
    End Function

    <Fact>
    Public Sub FieldsAreCutByCharactersBytesOrCommasInEachEncoding()
        Using tdb As New TestDatabase()
            Dim file As String = At(tdb, "a.txt")
            IO.File.WriteAllText(file, "0001山田 X" & vbCrLf & "02" & vbCrLf, SJIS)
            Assert.Equal({"0001|山田|X", "02||"}, ReadAll(New Cテキスト固定長改行あり2(), file, "ShiftJis", {4, 3, 1}))
            IO.File.WriteAllText(file, "0001山田 X0002鈴木 Y", SJIS)
            ' Widths count bytes here: in Shift_JIS 山田 takes 4 bytes, so 4 + 5 + 1 makes each
            ' 10-byte record.
            Assert.Equal({"0001|山田|X", "0002|鈴木|Y"}, ReadAll(New Cテキスト固定長改行なしByte(), file, "ShiftJis", {4, 5, 1}, 10))
            IO.File.WriteAllText(file, " 1 ,""山田"",x" & vbCrLf & "2" & vbCrLf, SJIS)
            ' CSV fields are trimmed and unquoted, and a line with only one field fills the rest
            ' with empty strings.
            Assert.Equal({"1|山田|x", "2||"}, ReadAll(New CテキストＣＳＶ2(), file, "ShiftJis", {0, 0, 0}))
            IO.File.WriteAllText(file, "01山田02鈴木", Encoding.Unicode)
            ' UTF-16 with no line breaks, cut into 4-character records of 2 and 2.
            Assert.Equal({"01|山田", "02|鈴木"}, ReadAll(New Cテキスト固定長改行なし(), file, "Unicode", {2, 2}, 4))
        End Using
    End Sub

    <Fact>
    Public Sub TimesAreReadWithOrWithoutColons()
        Using tdb As New TestDatabase()
            ' The settings type is fetched by name from the program's assembly and built with a
            ' Nothing argument.
            Dim t As Type = GetType(ホスト連携_試食).Assembly.GetType("Mirenia.Cホスト項目設定管理")
            Dim items As Object = Activator.CreateInstance(t, {Nothing})
            Assert.Equal("12:34:56", CStr(Member(items, "時刻データチェック", {"hh:mm:ss", "12:34:56", False})))
            ' 123456 with no colons comes out as 12:34:56 too.
            Assert.Equal("12:34:56", CStr(Member(items, "時刻データチェック", {"hh:mm:ss", "123456", False})))
        End Using
    End Sub

    <Fact>
    Public Sub DatesAreCheckedAndOptionallyCorrected()
        Using tdb As New TestDatabase()
            Dim t As Type = GetType(ホスト連携_試食).Assembly.GetType("Mirenia.Cホスト項目設定管理")
            Dim items As Object = Activator.CreateInstance(t, {Nothing})
            ' A Nothing result becomes an empty string, so refusals can be compared.
            Dim check As Func(Of String, String, String) = Function(fmt, data) If(CStr(Member(items, "日付データチェック", {fmt, data, False, False})), "")
            Assert.Equal("2025/04/05", check("yyyy/mm/dd", "2025/4/5"))
            ' 2025 is not a leap year, so 20250229 is refused while the correction option is off;
            ' with it on, the day falls back to 2025/02/28, and day 00 of March becomes
            ' 2025/03/01.
            Assert.Equal("", check("yyyymmdd", "20250229"))
            t.GetField("オプション_日付エラー修正", F).SetValue(items, True)
            Assert.Equal("2025/02/28", check("yyyymmdd", "20250229"))
            Assert.Equal("2025/03/01", check("yyyymmdd", "20250300"))
        End Using
    End Sub

    ''' <summary>Months added to a yyyyMMdd date (move-in and deletion periods): a missing day gives the month's last, a month end stays one.</summary>
    <Fact>
    Public Sub MonthsAreAddedUpToTheShorterMonthsEnd()
        Using tdb As New TestDatabase()
            ' CalcAfterMonth is static and non-public with two ByRef Integer parameters, and it is
            ' found by that signature; the lambda returns its result.
            Dim calc As Reflection.MethodInfo = GetType(ホスト連携_試食).Assembly.GetType("Mirenia.calvolinCommon").GetMethod("CalcAfterMonth", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(Integer).MakeByRefType(), GetType(Integer).MakeByRefType()}, Nothing)
            Dim after As Func(Of Integer, Integer, Integer) = Function(d, m) CInt(calc.Invoke(Nothing, {d, m}))
            ' 20250130 + 1 gives 20250228 because February is shorter; 20240430 + 1 gives 20240531
            ' because 30 April is a month end; 20250315 + 2 gives 20250515; 20250629 − 4 gives
            ' 20250228.
            Assert.Equal({20250228, 20250228, 20240531, 20250515, 20250228}, {after(20250130, 1), after(20250131, 1), after(20240430, 1), after(20250315, 2), after(20250629, -4)})
        End Using
    End Sub

End Class
