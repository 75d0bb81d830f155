''' <summary>Menu 8 署名簿検索・登録 on the acceptance engine, its dialogs, the BA-7N stand-in, and the acceptance rules.</summary>
<Collection("Database")>
Public Class AcceptTests

    ''' <summary>
    ''' Members are looked up one type at a time with DeclaredOnly, so Member walks the base types
    ''' itself and finds the private members declared at each level.
    ''' </summary>
    Private Const F As Reflection.BindingFlags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or
                                                 Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly

    ''' <summary>Answers message boxes with OK/はい and keeps their text; OnForm gets the next other dialog once.</summary>
    Private Class Answerer
        Implements IDisposable
        Public ReadOnly Texts As New List(Of String)
        Public OnForm As Action(Of Form)
        ''' <summary>
        ''' A Windows Forms timer fires on the UI thread's message loop, so it keeps ticking inside
        ''' the nested loop of a modal ShowDialog and can answer the dialog that blocks the test.
        ''' </summary>
        Private WithEvents mTimer As New Windows.Forms.Timer With {.Interval = 50, .Enabled = True}

        Private Sub Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
            ' The open forms are copied to a list first, because clicking OK closes a dialog and
            ' would change Application.OpenForms while it is being enumerated.
            For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                ' Only visible modal forms are handled, so modeless forms such as the background
                ' form shown by OpenScreen are left alone.
                If frm.IsDisposed OrElse Not frm.Visible OrElse Not frm.Modal Then Continue For
                If TypeOf frm Is MessageDialog Then
                    Texts.Add(CType(frm, MessageDialog).MessageText)
                    CType(Member(frm, "ButtonOK"), Button).PerformClick()
                ElseIf OnForm IsNot Nothing Then
                    ' OnForm is cleared before the call is posted, so the same action is not
                    ' posted again on the next tick while its dialog is still open.
                    Dim act As Action(Of Form) = OnForm
                    OnForm = Nothing
                    ' Posted, so that this tick ends and the dialogs the action opens are answered too.
                    frm.BeginInvoke(act, frm)
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mTimer.Dispose()
        End Sub
    End Class

    ''' <summary>Reads a field or property, or calls a method (a handler when args is left out), of obj or its bases.</summary>
    Private Shared Function Member(ByVal obj As Object, ByVal name As String, Optional ByVal args() As Object = Nothing) As Object
        ' Lookup starts at the runtime type and moves to each base; at each level the first field
        ' or property of that name is returned at once, while a method is called only if its
        ' parameter count equals args.Length, so overloads are told apart by count alone.
        Dim t As Type = obj.GetType()
        ' With no args, the pair {Nothing, EventArgs.Empty} fits a (sender, e) handler such as
        ' BtnSearch_Click; a parameterless method needs an explicit empty array, as ClearControls
        ' gets.
        args = If(args, {Nothing, EventArgs.Empty})
        Do Until t Is Nothing
            For Each m As Reflection.MemberInfo In t.GetMember(name, F)
                If TypeOf m Is Reflection.FieldInfo Then Return CType(m, Reflection.FieldInfo).GetValue(obj)
                If TypeOf m Is Reflection.PropertyInfo Then Return CType(m, Reflection.PropertyInfo).GetValue(obj, Nothing)
                Dim mi As Reflection.MethodInfo = CType(m, Reflection.MethodInfo)
                If mi.GetParameters().Length = args.Length Then Return mi.Invoke(obj, args)
            Next
            t = t.BaseType
        Loop
        ' Reached when no type up to Object has a matching member, so a misspelt control or
        ' handler name fails with that name.
        Throw New MissingMemberException(name)
    End Function

    Private Shared Function Txt(ByVal frm As Form, ByVal name As String) As Control
        Return CType(Member(frm, name), Control)
    End Function

    Private Shared Sub Exec(ByVal tdb As TestDatabase, ByVal sql As String)
        ' Writes go straight to the SQLite file at Paths(0), not through the program's database
        ' layer; OpenScreen relies on several semicolon-separated statements running in one
        ' command.
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & tdb.Paths(0))
            conn.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(sql, conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A signature-list municipality (system kind 5) with three voters of the list, the check master, an accept
    ''' place for this terminal and a barcode of polls(3)+book(4)+page(4)+line(4); the screen is shown as menu 8 shows it.
    ''' </summary>
    Private Shared Function OpenScreen(ByVal tdb As TestDatabase, ByVal ans As Answerer, Optional ByVal extraSql As String = "") As 署名簿_検索登録
        ' Every seeded row uses this one 執行日, so the election, the voters and any extraSql rows
        ' belong to the same election.
        Const D As String = "'2027-01-31 00:00:00'"
        ' The masters, the election and the three voters go in one command, followed by the test's
        ' extraSql, all before the login initialisation below.
        Exec(tdb, "INSERT INTO 汎用マスタ(ID,CodeI,DataI) VALUES('WKU00',0,5);" &
             "INSERT INTO 汎用マスタ(ID,CodeI,DataI,DataS) VALUES('BCD00',0,1,'000'),('BCD00',1,2,'0000'),('BCD00',2,3,'0000'),('BCD00',3,4,'0000');" &
             "INSERT INTO 選挙情報(ID,執行日,選挙種別,選挙名称) VALUES(1," & D & ",'1','解職請求署名');" &
             "INSERT INTO 選挙人台帳(個人番号,名簿区分,執行日,投票区コード,簿冊番号,頁番号,行番号,性別,カナ氏名,漢字氏名,生年月日) VALUES" &
             "(1001,'5'," & D & ",'001',1,1,1,1,'ﾔﾏﾀﾞ ﾀﾛｳ','山田　太郎',19700401),(1002,'5'," & D & ",'001',1,1,2,2,'ﾔﾏﾀﾞ ﾊﾅｺ','山田　花子',19720815)," &
             "(1003,'5'," & D & ",'002',2,1,1,1,'ｽｽﾞｷ ｲﾁﾛｳ','鈴木　一郎',19850310);" & extraSql)
        ' The tables and masters the program adds to a new database at login (投票区情報, 共通投票所情報, ...).
        Using lgn As New Login()
            Member(lgn, "InitializeErrorBox", {lgn, AppGlobal.System})
            Member(lgn, "valueInitialize", {})
        End Using
        ' These rows are added only after valueInitialize, since 投票区情報 must exist before rows can
        ' go into it.
        Exec(tdb, "INSERT INTO 受付場所情報(受付場所コード,受付場所名) VALUES('01','本庁舎');" &
             "INSERT INTO 投票区情報(投票区コード,投票区名) VALUES('001','第一投票区'),('002','第二投票区');")
        ' The globals are loaded in this order: the user, the system settings, the terminal's
        ' accept place 01 (the code just inserted, which the registration test reads back from
        ' 受付場所) and the election, so that the screen built next can read them all.
        AppGlobal.User.Login("634", "", AppGlobal.DB, True)
        AppGlobal.System.GetSetting(AppGlobal.DB)
        AppGlobal.Terminal.AcceptPlaceCode = "01"
        AppGlobal.Terminal.RefreshSetting()
        AppGlobal.Election.GetData(AppGlobal.DB)
        ' As the menu opens it: the background form shows the screen as its owned form.
        Dim frm As 署名簿_検索登録 = CType(Member(New Menu(), "GetAcceptForm", {800}), 署名簿_検索登録)
        ' The background form is given the screen and the same 800 that GetAcceptForm received.
        Dim bg As New Background(frm, 800)
        bg.Show()
        ' One DoEvents lets the queued show and load messages of both forms run before the test
        ' touches the controls.
        Application.DoEvents()
        ' Messages raised while the screen was opening are dropped, so each test sees only the
        ' texts of its own actions.
        ans.Texts.Clear()
        Return frm
    End Function

    ''' <summary>Runs a test on the screen over a new database; the background form and the screen are closed after.</summary>
    Private Shared Sub OnScreen(ByVal test As Action(Of 署名簿_検索登録, Answerer, TestDatabase), Optional ByVal extraSql As String = "")
        Using tdb As New TestDatabase(), ans As New Answerer()
            ' bg is the screen's Owner, so both forms are disposed here, the background form
            ' first; the answerer and the database go after, once the inner block has ended.
            Using frm As 署名簿_検索登録 = OpenScreen(tdb, ans, extraSql), bg As Form = frm.Owner
                test(frm, ans, tdb)
            End Using
        End Using
    End Sub

    Private Shared Sub Search(ByVal frm As Form, ByVal box As String, ByVal text As String)
        ' The earlier criteria are cleared first, so text left from a previous search cannot
        ' narrow this one.
        Member(frm, "ClearControls", {})
        Txt(frm, box).Text = text
        Member(frm, "BtnSearch_Click")
    End Sub

    ''' <summary>[決定] refused at a later row, then [キャンセル]: the caller's deputy list keeps its values.</summary>
    <Fact>
    Public Sub RefusedDeputyListLeavesTheCallersListUnchanged()
        OnScreen(Sub(frm, ans, tdb)
            Dim voter As New DataTable()
            voter.Columns.Add("選挙人属性") : voter.Columns.Add("漢字氏名")
            voter.Rows.Add("1", "山田　太郎")
            Dim list As New List(Of AcceptAddListDeputy.stMyVoteInfo) From {
                New AcceptAddListDeputy.stMyVoteInfo With {.ElectionName = "A"},
                New AcceptAddListDeputy.stMyVoteInfo With {.ElectionName = "B"}}
            Using dlg As New AcceptAddListDeputy(voter.Rows(0), frm, list, False)
                Dim grid As DataGridView = CType(Member(dlg, "DgvDeputy"), DataGridView)
                ' Row 0 gets both names and 01 in column 4, but row 1 gets only the 01, so [決定]
                ' passes row 0 and stops at row 1 with the name message.
                grid.Rows(0).Cells(1).Value = "佐藤" : grid.Rows(0).Cells(2).Value = "鈴木" : grid.Rows(0).Cells(4).Value = "01"
                grid.Rows(1).Cells(4).Value = "01"
                Member(dlg, "BtnSet_Click")
                Assert.Contains("代理補助者の氏名を入力してください。", ans.Texts)
                Member(dlg, "BtnCancel_Click")
                Assert.False(dlg.MyResult)
            End Using
            ' Row 0 was filled in the grid, yet list(0) still has no Deputy1Name, so the refused
            ' [決定] wrote nothing back to the list that was passed in.
            Assert.True(String.IsNullOrEmpty(list(0).Deputy1Name))
        End Sub)
    End Sub

    <Fact>
    Public Sub KanaSearchFindsTheVoterAndTheSignatureIsRegistered()
        OnScreen(Sub(frm, ans, tdb)
            ' The kana ﾔﾏﾀﾞ ﾀ agrees with 山田 太郎 (ﾔﾏﾀﾞ ﾀﾛｳ) but not with 山田 花子 (ﾔﾏﾀﾞ ﾊﾅｺ), so the
            ' single hit is 1001.
            Search(frm, "TxtNameKana", "ﾔﾏﾀﾞ ﾀ")
            Assert.Equal(1001L, frm.KeyPersonNumber)
            Txt(frm, "TxtSignBook").Text = "12"
            Txt(frm, "TxtSignLine").Text = "3"
            CType(Member(frm, "CmbCheck"), ComboBox).SelectedIndex = 0
            Member(frm, "ActionButtonAccept", {True})
            Assert.Equal("登録済", Txt(frm, "LblSignState").Text)
            Assert.True(CBool(Member(frm, "IsAccept")))
            Dim row As DataRow = tdb.Query("SELECT 簿冊番号,行番号,照合,受付場所 FROM 署名簿情報 WHERE 個人番号=1001").Rows(0)
            Assert.Equal({"12", "3", "0", "01"}, row.ItemArray.Select(Function(v) v.ToString()).ToArray())
        End Sub)
    End Sub

    <Fact>
    Public Sub BarcodeListNumberAndBirthdaySearchesEachFindTheirVoter()
        OnScreen(Sub(frm, ans, tdb)
            Txt(frm, "TxtPollsCode").Text = "001000100010002"
            Member(frm, "actionSearch", {2})
            Assert.Equal(1002L, frm.KeyPersonNumber)
            Member(frm, "ClearControls", {})
            ' 投票区 002 with book 2 matches only 鈴木 一郎 (1003); page and line are left empty.
            Txt(frm, "TxtPollsCode").Text = "002"
            Txt(frm, "TxtBookNum").Text = "2"
            Member(frm, "BtnSearch_Click")
            Assert.Equal(1003L, frm.KeyPersonNumber)
            ' Search clears the boxes first, so the birthday 19700401 alone finds 1001.
            Search(frm, "TxtBirthday", "19700401")
            Assert.Equal(1001L, frm.KeyPersonNumber)
            Assert.Empty(ans.Texts)
        End Sub)
    End Sub

    <Fact>
    Public Sub EmptyAndUnmatchedSearchesAnswerAsTheEngineDoes()
        OnScreen(Sub(frm, ans, tdb)
            ' An empty kana box gives the first message; a kana that no voter has gives the second
            ' and leaves the state NODATA, so the order of the texts is fixed.
            Search(frm, "TxtNameKana", "")
            Search(frm, "TxtNameKana", "ｱｲｳ")
            Assert.Equal(FormAcceptStateKind.NODATA, frm.State)
            Assert.Equal({"検索条件が不足しています。", "指定された条件に一致する有権者は登録されていません。"}, ans.Texts.ToArray())
        End Sub)
    End Sub

    <Fact>
    Public Sub APersonNotFoundIsRegisteredThrough補正登録AndShown()
        OnScreen(Sub(frm, ans, tdb)
            ' The kana is typed on the main screen before [F2], and the dialog is expected to open
            ' with it already copied into its own TxtKanaName.
            Txt(frm, "TxtNameKana").Text = "ﾀﾅｶ ｼﾞﾛｳ"
            ans.OnForm = Sub(dlg)
                Assert.Equal("ﾀﾅｶ ｼﾞﾛｳ", Txt(dlg, "TxtKanaName").Text)
                Txt(dlg, "TxtKanji").Text = "田中　次郎"
                CType(Member(dlg, "BtnUpdate"), Button).PerformClick()
                dlg.Close()
            End Sub
            Member(frm, "OnFunction02Click")
            ' The test expects 1004, one past the highest seeded number, and the new 選挙人台帳 row is
            ' expected to carry 簿冊番号 9999 and 投票区コード 999.
            Assert.Equal(1004L, frm.KeyPersonNumber)
            Assert.Equal("登録済", Txt(frm, "LblSignState").Text)
            Assert.Contains("登録が完了しました。", ans.Texts)
            Assert.Equal("9999", tdb.Query("SELECT 簿冊番号 FROM 選挙人台帳 WHERE 個人番号=1004").Rows(0)(0).ToString())
            Assert.Equal("999", tdb.Query("SELECT 投票区コード FROM 選挙人台帳 WHERE 個人番号=1004").Rows(0)(0).ToString())
        End Sub)
    End Sub

    <Fact>
    Public Sub AnInvalidSigningDateIn補正登録IsRefusedWithAMessage()
        OnScreen(Sub(frm, ans, tdb)
            Txt(frm, "TxtNameKana").Text = "ﾀﾅｶ ｼﾞﾛｳ"
            ' An exception thrown inside the posted action would surface from the message loop
            ' rather than from the test, so it is caught here and checked afterwards.
            Dim err As Exception = Nothing
            ans.OnForm = Sub(dlg)
                Txt(dlg, "TxtKanji").Text = "田中　次郎"
                ' Month 13 and day 45 cannot form a date, so [更新] has to refuse it.
                Txt(dlg, "TxtSignDay").Text = "2027/13/45"
                Try
                    CType(Member(dlg, "BtnUpdate"), Button).PerformClick()
                Catch ex As Exception
                    err = ex
                End Try
                dlg.Close()
            End Sub
            Member(frm, "OnFunction02Click")
            ' The refusal has to come as a message, not as an exception, and no row for 1004 may
            ' be written.
            Assert.Null(err)
            Assert.Contains("署名簿記入日を正しく入力してください。", ans.Texts)
            Assert.Equal(0, tdb.Query("SELECT 個人番号 FROM 選挙人台帳 WHERE 個人番号=1004").Rows.Count)
        End Sub)
    End Sub

    <Fact>
    Public Sub CountsShowTodaysSignaturesByCheckAndSex()
        ' today closes each VALUES tuple with 照合 0, place 01 and the current time as 署名簿受付日, so
        ' both rows count as today's signatures.
        Dim today As String = ",0,'01','" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "')"
        Dim cells As New List(Of String)
        OnScreen(Sub(frm, ans, tdb)
            ans.OnForm = Sub(dlg)
                ' Columns 0 and 1 of each row are joined into one string, such as 有効 followed by
                ' the padded counts.
                For Each r As DataGridViewRow In CType(Member(dlg, "IssueListDGV"), DataGridView).Rows
                    cells.Add(r.Cells(0).Value.ToString() & r.Cells(1).Value.ToString())
                Next
                dlg.Close()
            End Sub
            Member(frm, "OnFunction06Click")
        End Sub, "INSERT INTO 署名簿情報(個人番号,名簿区分,執行日,照合,受付場所,署名簿受付日) VALUES" &
            "(1001,'5','2027-01-31 00:00:00'" & today & ",(1002,'5','2027-01-31 00:00:00'" & today & ";")
        ' Voters 1001 (性別 1) and 1002 (性別 2) were both signed with 照合 0, so 有効 shows 2 in all,
        ' split 1 and 1, and 名簿不登載 shows none.
        Assert.Equal({"有効    2(    1,    1)", "名簿不登載    0(    0,    0)"}, cells.Take(2).ToArray())
        Assert.Equal("未登録    0(    0,    0)", cells.Last())
    End Sub

    ''' <summary>With UseBA7N set, Login's start-up check and the Ctrl+click test issue go to the stand-in DLL.</summary>
    <Fact>
    Public Sub BA7NCheckAndTestIssueReachTheDispenser()
        Using tdb As New TestDatabase()
            ' The stand-in is built beside the program; Mono looks for it beside the assembly that declares it.
            File.Copy(Path.Combine(TestDatabase.RepoRoot(), "src", "bin", "Debug", "net48", "libDLL_Ba7nUsb.so"),
                      Path.Combine(Path.GetDirectoryName(GetType(Login).Assembly.Location), "libDLL_Ba7nUsb.so"), True)
            Dim log As String = Path.Combine(tdb.Folder, "ba7n.log")
            ' The DLL writes its calls to the file named by BA7N_LOG, which here is inside the
            ' test database's folder.
            Environment.SetEnvironmentVariable("BA7N_LOG", log)
            ' Cooperation is switched on and the terminal settings are refreshed before Login is
            ' built, so that its checks go to the DLL.
            AppGlobal.Terminal.BA7NCooperation = True
            AppGlobal.Terminal.RefreshSetting()
            Using frm As New Login()
                Dim icon As Label = CType(Txt(frm, "LblIcoBA7N"), Label)
                Assert.True(frm.CheckBA7NConnection(icon))
                Assert.True(icon.Enabled)
                Assert.True(frm.CheckBA7NTEST())
            End Using
            ' The variable is cleared before the log is read, so later tests do not write to this
            ' file.
            Environment.SetEnvironmentVariable("BA7N_LOG", Nothing)
            Dim lines As String() = File.ReadAllLines(log)
            ' BA7N_Open returning 0 and a BA7N_Request with cmd=C5 show that both the connection
            ' check and the test issue reached the DLL.
            Assert.Contains(lines, Function(l) l.EndsWith("BA7N_Open -> 0"))
            Assert.Contains(lines, Function(l) l.Contains("BA7N_Request cmd=C5"))
        End Using
    End Sub

    ''' <summary>A death recorded for the voter takes away the right: the voter shows as disabled with 失権.</summary>
    <Fact>
    Public Sub ADeathOnTheVoterRecordMakesTheVoterDisabled()
        OnScreen(Sub(frm, ans, tdb)
            ' Voter 1003's 異動 row from extraSql is dated 20261201, which is before the 2027-01-31
            ' 執行日.
            Search(frm, "TxtPersonNumber", "1003")
            Dim voter As InfoVoterState = CType(Member(frm, "VoterState"), InfoVoterState)
            Assert.True(voter.HasKind(PeriodKind.失権))
            Assert.False(voter.IsVoterEnabled)
            Assert.True(Txt(frm, "LblVoterEnabled").Enabled)
        End Sub, "INSERT INTO 選挙人異動情報(個人番号,名簿区分,執行日,異動日,異動事由種別,異動事由コード) VALUES(1003,'5','2027-01-31 00:00:00',20261201,0,41);")
    End Sub

    <Fact>
    Public Sub VoterPeriodsNarrowAndGiveTheirReason()
        Dim voter As New InfoVoterState()
        ' Both ends go on the whole-period index; the earlier one, 20270110, is kept with its
        ' reason, and the later 20270120 does not widen the period.
        voter.SetPeriodEnd(InfoVoterState.INDEX_ALL, 20270110, PeriodKind.県外転出)
        voter.SetPeriodEnd(InfoVoterState.INDEX_ALL, 20270120, PeriodKind.その他)
        Dim isDouble As Boolean
        Dim reason As PeriodKind
        ' The end day is included: 20270110 is still enabled, 20270111 is not, and the reason
        ' given back is the kept end's 県外転出.
        Assert.True(voter.IsDateEnabled(ElectionWorkKind.国政, 20270110, isDouble, reason, Integer.MinValue))
        Assert.False(voter.IsDateEnabled(ElectionWorkKind.国政, 20270111, isDouble, reason, Integer.MinValue))
        Assert.Equal(PeriodKind.県外転出, reason)
        ' その他 is not recorded, because its end did not narrow the period.
        Assert.False(voter.HasKind(PeriodKind.その他))
    End Sub

    <Fact>
    Public Sub ElectionStateKeepsTheFirstDisablingReasonAndAgeRules()
        Dim election As New InfoElectionState()
        election.SetPeriodStart(20270201, PeriodKind.執行日満年齢)
        election.SetPeriodEnd(20270131, PeriodKind.NONE)
        Assert.True(election.IsElectionEnabled)
        ' Reaching age starts on 20270115 and includes that day; the day before is false.
        election.SetReachAgeStart(20270115)
        Assert.False(election.IsDateReachAge(20270114))
        Assert.True(election.IsDateReachAge(20270115))
        ' Of the two disabling reasons only the first, 受付可能選挙外, is kept, and IsDateEnabled reports
        ' it.
        election.SetDisenabled(PeriodKind.受付可能選挙外)
        election.SetDisenabled(PeriodKind.拒否済)
        ' Moving the start back does not make a disabled election enabled again.
        election.SetPeriodStart(Integer.MinValue, PeriodKind.NONE)
        Assert.False(election.IsElectionEnabled)
        Dim reason As PeriodKind
        Assert.False(election.IsDateEnabled(20270131, reason, Integer.MinValue))
        Assert.Equal(PeriodKind.受付可能選挙外, reason)
    End Sub
End Class
