''' <summary>データ管理 → 1.情報修正 and C投票情報管理. The screens run as the menu opens them; subclasses only answer their dialogs.</summary>
<Collection("Database")>
Public Class InfoCorrectionTests
    Implements IDisposable

    ''' <summary>
    ''' Captured when xUnit builds the class for a test, before `OpenOffice` switches the thread to
    ''' ja-JP, so `Dispose` can put back the culture the runner had.
    ''' </summary>
    Private ReadOnly mCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    ''' <summary>
    ''' Runs after every test in this class, so the ja-JP culture set in `OpenOffice` does not leak
    ''' into tests of other classes on the same thread.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = mCulture
    End Sub

    ''' <summary>
    ''' Holds its own single quotes so it can be pasted straight into the VALUES lists below; every
    ''' seeded ledger, change and vote row shares this execution day.
    ''' </summary>
    Private Const EXE_DAY As String = "'2026-07-20 00:00:00'"

    ''' <summary>
    ''' Runs in array order. The UPDATE has no WHERE, so it must follow the ledger INSERT and fills
    ''' all three voters. The last INSERT…SELECT joins 3 voters with 2 elections (6 pairs) and keeps
    ''' those with e.ID=1 or voter 1002. That gives 4 vote rows: all three voters on election 1
    ''' (1001 with state '1', the others '6') plus 1002 on election 2. Voter 1003 therefore has a
    ''' record only for election 1.
    ''' </summary>
    Private Shared ReadOnly Seed As String() = {
        "INSERT INTO TORMEDEX(c_id,c_key,c_data) VALUES('25','0','選挙人名簿'),('12','1','交付'),('12','6','期日前'),('R7','01','投票済')," &
            "('04','1','仕事'),('04','2','旅行'),('03','1','本人'),('31','1','受理'),('21','3','市政'),('15','1','一般'),('15','2','船員'),('R1','0','日本人')",
        "INSERT INTO TORMEDEX(c_id,c_key,c_wk,c_swk,c_data) VALUES('R2','10','3','0','市長選挙'),('R2','11','3','0','市議会議員選挙')",
        "INSERT INTO 汎用マスタ(ID,CodeI,CodeS,DataI,DataS) VALUES('CHR00',12,'12',12,'県外転出'),('CHR01',33,'33',5,'４ヶ月抹消'),('CHR01',61,'61',6,'在外移転')",
        "INSERT INTO 選挙情報(ID,執行日,選挙種別,選挙名称) VALUES(1," & EXE_DAY & ",'10','市長選挙'),(2," & EXE_DAY & ",'11','市議会議員選挙')",
        "INSERT INTO 選挙人台帳(個人番号,名簿区分,執行日,投票区コード,簿冊番号,頁番号,行番号,性別,カナ氏名,漢字氏名,生年月日,メモ) VALUES" &
            "(1001,'0'," & EXE_DAY & ",'001',1,1,1,1,'ﾔﾏﾀﾞ ﾀﾛｳ','山田　太郎',19600101,'済'),(1002,'0'," & EXE_DAY & ",'001',1,1,2,2,'ﾔﾏﾀﾞ ﾊﾅｺ','山田　花子',19650505,NULL)," &
            "(1003,'0'," & EXE_DAY & ",'002',1,2,1,1,'ｽｽﾞｷ ｲﾁﾛｳ','鈴木　一郎',19800303,'要確認')",
        "UPDATE 選挙人台帳 SET 現住所１='東市本町1-1',登録日=20000101,選挙人属性='1',国籍区分='0',UpdateTime='2026-07-01 09:00:00',UpdateUser='634'",
        "INSERT INTO 選挙人異動情報(個人番号,名簿区分,執行日,異動日,異動事由種別,異動事由コード,異動届出日,異動処理日,異動修正区分) VALUES(1003,'0'," & EXE_DAY & ",20260710,0,12,20260710,'2026-07-11',1)",
        "INSERT INTO 投票情報(個人番号,名簿区分,執行日,選挙ID,処理ID,受付区分,投票状態,投票事由,名簿対照処理日時,名簿対照処理端末,投票日,投票方法,投票結果,投票場所,投票処理日時,投票処理端末,UpdateUser) " &
            "SELECT 個人番号,'0'," & EXE_DAY & ",e.ID,0,'01',CASE WHEN 個人番号=1001 THEN '1' ELSE '6' END,'1','2026-07-16 09:00:00','PC01','2026-07-16','1','1',投票区コード,'2026-07-16 09:00:00','PC01','634' " &
            "FROM 選挙人台帳, 選挙情報 e WHERE e.ID=1 OR 個人番号=1002"}

    ''' <summary>Two elections on one day, three voters with vote records; the globals read as at login.</summary>
    Private Shared Function OpenOffice() As TestDatabase
        Dim tdb As New TestDatabase()
        ' The seed goes in before the login steps, so the code rows it adds are already there when
        ' login initializes the database.
        Exec(tdb, Seed)
        ' The tables login adds to a new database (投票区情報, 共通投票所情報, ...).
        Using lgn As New Login()
            ' `Invoke` picks these non-public Login members by name and argument count; the first
            ' gets the Login form itself and the shared system object.
            Invoke(lgn, "InitializeErrorBox", lgn, AppGlobal.System)
            Invoke(lgn, "valueInitialize")
        End Using
        ' These inserts must come after the login steps, because the tables they fill are created
        ' there.
        Exec(tdb, {"INSERT INTO 投票区情報(投票区コード,投票区名,開票区コード) VALUES('001','第１投票区','01'),('002','第２投票区','01')",
                   "INSERT INTO 開票区情報(開票区コード,開票区名) VALUES('01','第１開票区')",
                   "INSERT INTO 受付場所情報(受付場所コード,受付場所名) VALUES('01','市役所')"})
        ' The globals are reloaded only now, so settings, formats, elections and the user see
        ' every row inserted above; user "634" is the same value the seed writes into UpdateUser.
        AppGlobal.System.GetSetting(AppGlobal.DB)
        AppGlobal.Format.GetFormatData(AppGlobal.DB)
        AppGlobal.Election.GetData(AppGlobal.DB)
        AppGlobal.User.Login("634", "", AppGlobal.DB, False)
        ' The screens check era dates with VB's IsDate, which needs the Japanese culture of the office's PCs.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ja-JP")
        ' The culture stays ja-JP for the whole test and is undone only by `Dispose`.
        Return tdb
    End Function

    ''' <summary>
    ''' Writes through a fresh SQLite connection to the first file in `tdb.Paths`, independent of
    ''' `AppGlobal.DB`. A failing statement throws and the statements after it are not run.
    ''' </summary>
    Private Shared Sub Exec(tdb As TestDatabase, sqls As String())
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & tdb.Paths(0))
            conn.Open()
            For Each sql As String In sqls
                Using cmd As New Mono.Data.Sqlite.SqliteCommand(sql, conn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row as text. It returns Nothing both when no row
    ''' matches and when the value is NULL, so `Assert.Null` covers a missing row and an empty
    ''' column alike.
    ''' </summary>
    Private Shared Function Cell(tdb As TestDatabase, sql As String) As String
        Dim t As DataTable = tdb.Query(sql)
        Return If(t.Rows.Count = 0 OrElse IsDBNull(t.Rows(0)(0)), Nothing, t.Rows(0)(0).ToString())
    End Function

    ''' <summary>Calls a Friend/Protected member as the program's own callers do.</summary>
    Private Shared Function Invoke(obj As Object, name As String, ParamArray args As Object()) As Object
        ' Matches on name and parameter count only, not on parameter types. Arguments go through
        ' unchanged, and an exception thrown inside the target reaches the test wrapped in a
        ' TargetInvocationException.
        Return obj.GetType().GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public) _
            .First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(obj, args)
    End Function

    ''' <summary>
    ''' `DoEvents` lets Load and other queued window messages run before the test touches the
    ''' controls.
    ''' </summary>
    Private Shared Function Shown(Of T As Form)(frm As T) As T
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>
    ''' Searches nested containers as well and takes the first match; it throws if no control has
    ''' that name or if the control is not a Button.
    ''' </summary>
    Private Shared Sub Click(frm As Form, name As String)
        DirectCast(frm.Controls.Find(name, True)(0), Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Every question dialog is answered yes, and every information text is kept in `Messages`
    ''' instead of being shown, so tests can assert on what the screen said.
    ''' </summary>
    Private Class VoteScreen
        Inherits 情報修正_投票情報修正
        Public Messages As New List(Of String)
        Protected Overrides Function ShowQuestionBox(frmOwner As Form, ByRef strMessage As String, ByRef bolFocusOK As Boolean) As Boolean
            Return True
        End Function
        Protected Overrides Sub ShowInformationBox(frmOwner As Form, ByRef strMessage As String)
            Messages.Add(strMessage)
        End Sub
        Public Sub Search(polls As String)
            TxtPollsCode.Text = polls
            BtnSearch.PerformClick()
        End Sub
        ''' <summary>
        ''' Writes into column 2 of the vote-record grid. Per the tests, row 2 is the voting reason
        ''' and row 38 the absentee batch ID.
        ''' </summary>
        Public Sub SetValue(row As Integer, value As String)
            DgvElectionList(2, row).Value = value
        End Sub
        ''' <summary>
        ''' The Alt key press must reach `OnKeyDown` before the click, so that the same button
        ''' performs a cancel rather than an update.
        ''' </summary>
        Public Sub Save(cancel As Boolean)
            ' Alt turns 更新 into 取消.
            If cancel Then OnKeyDown(New KeyEventArgs(Keys.Menu Or Keys.Alt))
            BtnUpdate.PerformClick()
        End Sub
    End Class

    ''' <summary>
    ''' Both `ShowQuestionBox` overloads of the base screen are answered yes, and information
    ''' messages are simply dropped.
    ''' </summary>
    Private Class PersonScreen
        Inherits 情報修正_個人情報修正
        Protected Overrides Function ShowQuestionBox(frmOwner As Form, ByRef strMessage As String, ByRef bolFocusOK As Boolean, ByRef strDetails As String) As Boolean
            Return True
        End Function
        Protected Overrides Function ShowQuestionBox(frmOwner As Form, ByRef strMessage As String, ByRef bolFocusOK As Boolean) As Boolean
            Return True
        End Function
        Protected Overrides Sub ShowInformationBox(frmOwner As Form, ByRef strMessage As String)
        End Sub
        ''' <summary>
        ''' Collation must run first so the grid holds the voter found for that district before
        ''' column 2 of the row is edited and saved. In the tests, row 19 is the second address line
        ''' and row 2 the execution day.
        ''' </summary>
        Public Sub EditAndSave(polls As String, row As Integer, value As String)
            TxtPollsCode.Text = polls
            CollationButton.PerformClick()
            PersonInfoDGV(2, row).Value = value
            UpdateButton.PerformClick()
        End Sub
    End Class

    Private Class BulkScreen
        Inherits 情報修正_個人情報一括修正
        Public Sub New()
            ' The bulk screen's constructor requires a Constituency; an empty new one is enough
            ' here.
            MyBase.New(New Constituency())
        End Sub
        Protected Overrides Function ShowQuestionBox(frmOwner As Form, ByRef strMessage As String, ByRef bolFocusOK As Boolean) As Boolean
            Return True
        End Function
        Protected Overrides Sub ShowInformationBox(frmOwner As Form, ByRef strMessage As String)
        End Sub
    End Class

    Private Class FourMonthScreen
        Inherits 情報修正_４ヶ月抹消一括
        Protected Overrides Function ShowQuestionBox(frmOwner As Form, ByRef strMessage As String, ByRef bolFocusOK As Boolean) As Boolean
            Return True
        End Function
        Protected Overrides Sub ShowInformationBox(frmOwner As Form, ByRef strMessage As String)
        End Sub
    End Class

    ''' <summary>
    ''' District 002 contains only voter 1003. That voter has a record for election 1 alone, so the
    ''' copy list offers exactly one target, election 2.
    ''' </summary>
    <Fact>
    Public Sub VoteSearchFindsTheVoterAndOffersTheOtherElectionForCopy()
        Using tdb As TestDatabase = OpenOffice(), frm As VoteScreen = Shown(New VoteScreen())
            frm.Search("002")
            Assert.Equal(1003L, CLng(frm.VoteInfo("個人番号")))
            Dim copy As ComboBox = DirectCast(frm.Controls.Find("CmbCopy", True)(0), ComboBox)
            Assert.Equal(1, copy.Items.Count)
            Assert.Equal("市議会議員選挙", copy.GetItemText(copy.Items(0)))
        End Using
    End Sub

    ''' <summary>
    ''' The first search has an empty code and yields the first message; the unknown code 999 yields
    ''' the second. Neither search loads a record.
    ''' </summary>
    <Fact>
    Public Sub VoteSearchSaysWhenNothingIsTypedOrNothingMatches()
        Using tdb As TestDatabase = OpenOffice(), frm As VoteScreen = Shown(New VoteScreen())
            frm.Search("")
            frm.Search("999")
            Assert.Equal({"検索条件を指定してください。", "指定された条件で投票された人はいません"}, frm.Messages.ToArray())
            Assert.Null(frm.VoteInfo)
        End Using
    End Sub

    ''' <summary>
    ''' The reason text 旅行 is stored as its code '2' (code table 04). The second query confirms that
    ''' no other vote row left its seeded reason '1'.
    ''' </summary>
    <Fact>
    Public Sub VoteCorrectionChangesOnlyTheShownRecord()
        Using tdb As TestDatabase = OpenOffice(), frm As VoteScreen = Shown(New VoteScreen())
            frm.Search("002")
            frm.SetValue(2, "旅行")
            frm.Save(False)
            Assert.Equal("2", Cell(tdb, "SELECT 投票事由 FROM 投票情報 WHERE 個人番号=1003"))
            Assert.Equal(0, tdb.Query("SELECT * FROM 投票情報 WHERE 個人番号<>1003 AND 投票事由<>'1'").Rows.Count)
        End Using
    End Sub

    ''' <summary>
    ''' The 20-digit value is larger than Long.MaxValue, which has 19 digits. The screen reports the
    ''' maximum message, and the column stays NULL.
    ''' </summary>
    <Fact>
    Public Sub VoteCorrectionSaysATooLongBatchIdIsOverTheMaximum()
        Using tdb As TestDatabase = OpenOffice(), frm As VoteScreen = Shown(New VoteScreen())
            frm.Search("002")
            frm.SetValue(38, "99999999999999999999")
            frm.Save(False)
            Assert.Contains("不在交付一括処理IDの値が最大値を超えております。", frm.Messages)
            Assert.Null(Cell(tdb, "SELECT 不在交付一括処理ID FROM 投票情報 WHERE 個人番号=1003"))
        End Using
    End Sub

    ''' <summary>
    ''' After the copy and the save, voter 1003 has rows for elections 1 and 2; ORDER BY puts
    ''' election 2 in row 1. Its state '6' is carried over, and an empty string means the cancel
    ''' time is NULL.
    ''' </summary>
    <Fact>
    Public Sub VoteCopyWritesTheRecordToTheChosenElection()
        Using tdb As TestDatabase = OpenOffice(), frm As VoteScreen = Shown(New VoteScreen())
            frm.Search("002")
            Click(frm, "BtnCopy")
            frm.Save(False)
            Dim rows As DataTable = tdb.Query("SELECT 選挙ID,投票状態,取消日時 FROM 投票情報 WHERE 個人番号=1003 ORDER BY 選挙ID")
            Assert.Equal(2, rows.Rows.Count)
            Assert.Equal({"2", "6", ""}, rows.Rows(1).ItemArray.Select(Function(v) v.ToString()).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Save(True) sends Alt first, so the button cancels. The count over all four vote rows shows
    ''' that only voter 1003's row got a cancel time.
    ''' </summary>
    <Fact>
    Public Sub VoteCancelStampsTheShownRecordOnly()
        Using tdb As TestDatabase = OpenOffice(), frm As VoteScreen = Shown(New VoteScreen())
            frm.Search("002")
            frm.Save(True)
            Assert.NotNull(Cell(tdb, "SELECT 取消日時 FROM 投票情報 WHERE 個人番号=1003"))
            Assert.Equal("1", Cell(tdb, "SELECT COUNT(*) FROM 投票情報 WHERE 取消日時 IS NOT NULL"))
        End Using
    End Sub

    ''' <summary>
    ''' The seed never sets the second address line, so after the edit exactly the other two voters
    ''' still have it NULL.
    ''' </summary>
    <Fact>
    Public Sub PersonCorrectionSavesTheEditedVoterOnly()
        Using tdb As TestDatabase = OpenOffice(), frm As PersonScreen = Shown(New PersonScreen())
            frm.EditAndSave("002", 19, "101")
            Assert.Equal("101", Cell(tdb, "SELECT 現住所２ FROM 選挙人台帳 WHERE 個人番号=1003"))
            Assert.Equal("2", Cell(tdb, "SELECT COUNT(*) FROM 選挙人台帳 WHERE 現住所２ IS NULL"))
        End Using
    End Sub

    ''' <summary>A double-click on a date's text, which .NET reports as CellContentDoubleClick and then CellDoubleClick, opens the calendar once.</summary>
    <Fact>
    Public Sub PersonDateDoubleClickOpensTheCalendarOnce()
        ' The calendar opens modally and blocks the test. The timer still ticks inside that modal
        ' loop, counts each visible calendar and cancels it, which lets the double-click call
        ' return.
        Using tdb As TestDatabase = OpenOffice(), frm As PersonScreen = Shown(New PersonScreen()), tmr As New Timer With {.Interval = 50}
            Dim opened As Integer = 0
            AddHandler tmr.Tick, Sub()
                                     For Each cal As AcceptCalendar In Application.OpenForms.OfType(Of AcceptCalendar)().Where(Function(f) f.Visible).ToList()
                                         opened += 1 : cal.DialogResult = DialogResult.Cancel
                                     Next
                                 End Sub
            tmr.Start()
            frm.Controls.Find("TxtPollsCode", True)(0).Text = "002"
            Click(frm, "CollationButton")
            ' Each tuple is a grid name, a column index and a row index; one date cell is taken
            ' from each grid, so 2 means one calendar per double-click.
            For Each target As Tuple(Of String, Integer, Integer) In {Tuple.Create("ChangeInfoDGV", 3, 0), Tuple.Create("PersonInfoDGV", 2, 5)}
                Dim grid As DataGridView = DirectCast(frm.Controls.Find(target.Item1, True)(0), DataGridView)
                Dim e As New DataGridViewCellEventArgs(target.Item2, target.Item3)
                Invoke(grid, "OnCellContentDoubleClick", e)
                Invoke(grid, "OnCellDoubleClick", e)
            Next
            Assert.Equal(2, opened)
        End Using
    End Sub

    <Fact>
    Public Sub PersonClearKeepsOnlyTheJukiChangeRows()
        Using tdb As TestDatabase = OpenOffice(), frm As PersonScreen = Shown(New PersonScreen())
            frm.Controls.Find("TxtPollsCode", True)(0).Text = "002"
            Click(frm, "CollationButton")
            ' The method is looked up on the base screen type rather than on the subclass, and is
            ' invoked with False.
            GetType(情報修正_個人情報修正).GetMethod("ClearDataDGV", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm, {False})
            Dim grid As DataGridView = DirectCast(frm.Controls.Find("ChangeInfoDGV", True)(0), DataGridView)
            Assert.Equal({"住基設定"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
        End Using
    End Sub

    ''' <summary>
    ''' The attribute is chosen by its shown text 船員, whose code in table 15 is '2'. Voter 1001 is
    ''' typed into the list, read, then registered. Voter 1002 keeps the '1' set by the seed UPDATE.
    ''' </summary>
    <Fact>
    Public Sub BulkEditSetsTheAttributeOfTheListedVoters()
        Using tdb As TestDatabase = OpenOffice(), frm As BulkScreen = Shown(New BulkScreen())
            Dim target As ComboBox = DirectCast(frm.Controls.Find("TargetItemCombobox", True)(0), ComboBox)
            target.SelectedIndex = Enumerable.Range(0, target.Items.Count).First(Function(i) target.GetItemText(target.Items(i)) = "船員")
            Dim grid As DataGridView = DirectCast(frm.Controls.Find("PersonInfoDGV", True)(0), DataGridView)
            grid.Rows.Add()
            grid.Rows(0).Cells("col_Num").Value = "1001"
            Click(frm, "ReadButton")
            Click(frm, "EntryButton")
            Assert.Equal("2", Cell(tdb, "SELECT 選挙人属性 FROM 選挙人台帳 WHERE 個人番号=1001"))
            Assert.Equal("1", Cell(tdb, "SELECT 選挙人属性 FROM 選挙人台帳 WHERE 個人番号=1002"))
        End Using
    End Sub

    <Fact>
    Public Sub BulkMemoClearEmptiesEveryMemoOfTheList()
        Using tdb As TestDatabase = OpenOffice(), frm As BulkScreen = Shown(New BulkScreen())
            Dim target As ComboBox = DirectCast(frm.Controls.Find("TargetItemCombobox", True)(0), ComboBox)
            ' Picks the last entry of the target list, then sends Alt+Ctrl to the form before
            ' clicking the CSV button.
            target.SelectedIndex = target.Items.Count - 1
            Invoke(frm, "OnKeyDown", New KeyEventArgs(Keys.Menu Or Keys.Alt Or Keys.Control))
            Click(frm, "BtnImportCSV")
            ' COUNT of a column counts only non-NULL values, so 0 means both seeded memos were
            ' cleared along with the rest.
            Assert.Equal("0", Cell(tdb, "SELECT COUNT(メモ) FROM 選挙人台帳"))
        End Using
    End Sub

    <Fact>
    Public Sub FourMonthDeletionRegistersVotersMovedOutBeforeTheCutoff()
        ' Voter 1003 has a move-out change (code 12, 県外転出) before the cutoff typed here. The run
        ' must add a type-1 change with code 33, the ４ヶ月抹消 row of CHR01.
        Using tdb As TestDatabase = OpenOffice(), frm As FourMonthScreen = Shown(New FourMonthScreen())
            frm.Controls.Find("BlottingOutDayTextboxDate", True)(0).Text = "2026/08/14"
            Click(frm, "ExecutionButton")
            Assert.Equal("1003", Cell(tdb, "SELECT 個人番号 FROM 選挙人異動情報 WHERE 異動事由種別=1 AND 異動事由コード=33"))
        End Using
    End Sub

    <Fact>
    Public Sub AbsentVotesAreVoidedByAChangeBeforeElectionDayAndRestored()
        Using tdb As TestDatabase = OpenOffice()
            Dim day As New Date(2026, 7, 20)
            Dim vote As New C投票情報管理()
            ' All four calls share the first command of the opened connection, and each is run
            ' with True as its last argument.
            AppGlobal.DB.OpenConnection(False)
            Dim cmd As Common.DbCommand = AppGlobal.DB.GetDataCommand()(0)
            ' A change after election day, or one that restores the right to vote, leaves the votes alone.
            Assert.Equal(0, Invoke(vote, "不在投票無効化更新", day, "0", "1001", "12", 20260801, cmd, True))
            Assert.Equal(0, Invoke(vote, "不在投票無効化更新", day, "0", "1001", "14", 20260710, cmd, True))
            ' Only a right-removing code with a change day before the election day voids the vote:
            ' one row, whose state becomes '8'.
            Assert.Equal(1, Invoke(vote, "不在投票無効化更新", day, "0", "1001", "12", 20260710, cmd, True))
            Assert.Equal("8", Cell(tdb, "SELECT 投票状態 FROM 投票情報 WHERE 個人番号=1001"))
            ' Restoring returns one row, and the state is back to the seeded '1' once the
            ' connection is closed.
            Assert.Equal(1, Invoke(vote, "不在投票有効化更新", day, "0", "1001", "12", 0, cmd, True))
            AppGlobal.DB.CloseConnection(False)
            Assert.Equal("1", Cell(tdb, "SELECT 投票状態 FROM 投票情報 WHERE 個人番号=1001"))
        End Using
    End Sub

    <Fact>
    Public Sub VoteRecordInsertIsOnlyBuiltWhenNotToBeRun()
        Using tdb As TestDatabase = OpenOffice()
            Dim day As New Date(2026, 7, 20)
            Dim vote As New C投票情報管理()
            ' The record sets no UpdateUser. The final check expects "634", the user logged in by
            ' `OpenOffice`.
            Dim rec As New C投票情報管理.st投票情報2 With {.選挙ID = 2, .投票状態 = "6", .投票日 = day, .投票立会人１ = "立会"}
            AppGlobal.DB.OpenConnection(False)
            Dim cmd As Common.DbCommand = AppGlobal.DB.GetDataCommand()(0)
            ' With False as the last argument the call returns False and writes nothing, as the
            ' count of 0 confirms; with True it inserts the row.
            Assert.False(CBool(Invoke(vote, "投票データ登録実行2", day, "0", "1001", "0", rec, cmd, False)))
            Assert.Equal("0", Cell(tdb, "SELECT COUNT(*) FROM 投票情報 WHERE 個人番号=1001 AND 選挙ID=2"))
            Assert.True(CBool(Invoke(vote, "投票データ登録実行2", day, "0", "1001", "0", rec, cmd, True)))
            AppGlobal.DB.CloseConnection(False)
            Assert.Equal("6|立会|634", String.Join("|", tdb.Query("SELECT 投票状態,投票立会人１,UpdateUser FROM 投票情報 WHERE 個人番号=1001 AND 選挙ID=2").Rows(0).ItemArray))
        End Using
    End Sub

    <Fact>
    Public Sub PersonDayChangeKeepsTheChangeRecordsOfOtherElections()
        Using tdb As TestDatabase = OpenOffice(), frm As PersonScreen = Shown(New PersonScreen())
            ' Adds a change record for voter 1003 on an earlier execution day, next to the seeded
            ' one.
            Exec(tdb, {"INSERT INTO 選挙人異動情報(個人番号,名簿区分,執行日,異動日,異動事由種別,異動事由コード,異動届出日,異動処理日,異動修正区分) VALUES(1003,'0','2025-07-20 00:00:00',20250710,0,12,20250710,'2025-07-11',1)"})
            ' Moving the execution day must re-date only the current election's change record; the
            ' earlier one must keep its own day.
            frm.EditAndSave("002", 2, "2026/08/02")
            Assert.Equal("1", Cell(tdb, "SELECT COUNT(*) FROM 選挙人異動情報 WHERE 個人番号=1003 AND 執行日='2026-08-02 00:00:00'"))
            Assert.Equal("1", Cell(tdb, "SELECT COUNT(*) FROM 選挙人異動情報 WHERE 個人番号=1003 AND 執行日='2025-07-20 00:00:00'"))
        End Using
    End Sub

    <Fact>
    Public Sub PersonScreenOpensBeforeAnyElectionIsRegistered()
        Using tdb As TestDatabase = OpenOffice()
            ' The elections are deleted and the globals reloaded before the screen opens, so it
            ' starts with an empty election list.
            Exec(tdb, {"DELETE FROM 選挙情報"})
            AppGlobal.Election.GetData(AppGlobal.DB)
            Using frm As PersonScreen = Shown(New PersonScreen())
                Assert.Equal(0, DirectCast(frm.Controls.Find("ExecuteDayCombo", True)(0), ComboBox).Items.Count)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BulkEditSetsTheAttributeOfAVoterWithAnElevenDigitNumber()
        Using tdb As TestDatabase = OpenOffice(), frm As BulkScreen = Shown(New BulkScreen())
            ' 12345678901 has 11 digits and is larger than Integer.MaxValue (2147483647), so the
            ' voter number must be handled as a Long all the way through.
            Exec(tdb, {"UPDATE 選挙人台帳 SET 個人番号=12345678901 WHERE 個人番号=1001"})
            Dim target As ComboBox = DirectCast(frm.Controls.Find("TargetItemCombobox", True)(0), ComboBox)
            target.SelectedIndex = Enumerable.Range(0, target.Items.Count).First(Function(i) target.GetItemText(target.Items(i)) = "船員")
            Dim grid As DataGridView = DirectCast(frm.Controls.Find("PersonInfoDGV", True)(0), DataGridView)
            grid.Rows.Add()
            grid.Rows(0).Cells("col_Num").Value = "12345678901"
            Click(frm, "ReadButton")
            Click(frm, "EntryButton")
            Assert.Equal("2", Cell(tdb, "SELECT 選挙人属性 FROM 選挙人台帳 WHERE 個人番号=12345678901"))
        End Using
    End Sub

    <Fact>
    Public Sub AttributeExpiryButtonWithEmptyYearsLeavesTheExpiryAlone()
        Using tdb As TestDatabase = OpenOffice(),
              frm As 情報修正_選挙人属性管理修正 = Shown(New 情報修正_選挙人属性管理修正(New Constituency(), Nothing, True, 3))
            frm.Controls.Find("txtKday", True)(0).Text = "R8.04.01"
            frm.Controls.Find("txtLimit", True)(0).Text = ""
            ' `Record.Exception` returns Nothing when the click does not throw. With no years
            ' given, the expiry box must stay empty.
            Assert.Null(Record.Exception(Sub() Click(frm, "BtnLimit")))
            Assert.Equal("", frm.Controls.Find("txtUdai", True)(0).Text)
        End Using
    End Sub

End Class
