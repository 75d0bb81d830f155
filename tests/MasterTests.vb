''' <summary>データ管理 → 2.マスタ登録: 選挙, 管轄区 and the 多目的 code tables, driven through their own buttons.</summary>
<Collection("Database")>
Public Class MasterTests
    Implements IDisposable

    ''' <summary>What the message dialogs said, in order.</summary>
    Private ReadOnly Said As New List(Of String)
    ''' <summary>Answers every message dialog with its first button (はい/OK) while a screen waits on it.</summary>
    Private ReadOnly mAnswer As New System.Windows.Forms.Timer() With {.Interval = 50}

    ''' <summary>
    ''' The timer starts with the test instance, so it is already running when any screen opens a
    ''' modal message. Each tick stores the dialog's text and presses its OK button through the
    ''' dialog's non-public click handler.
    ''' </summary>
    Public Sub New()
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        AddHandler mAnswer.Tick,
            Sub()
                For Each dlg As MessageDialog In Application.OpenForms.OfType(Of MessageDialog)().Where(Function(f) f.Visible).ToArray()
                    Said.Add(dlg.MessageText)
                    GetType(MessageDialog).GetMethod("actionButtonClick", flags).Invoke(dlg, {GetType(MessageDialog).GetField("ButtonOK", flags).GetValue(dlg)})
                Next
            End Sub
        mAnswer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the answering timer for this test; a new instance starts its own.
        mAnswer.Dispose()
    End Sub

    Private Function Open() As TestDatabase
        Dim tdb As New TestDatabase()
        ' Inserted before login so that they exist when login sets up the tables. The R2 row '04'
        ' supplies election type '04' and the short name in c_seki that the election screen saves.
        ' The '00' row with key '21' gives menu entry 21 its name 区分X.
        Exec(tdb, "INSERT INTO TORMEDEX(c_id,c_key,c_skey,c_data,c_wk,c_swk,c_seki) VALUES('R2','04','0','参議院選挙区選出議員選挙','1','0','参議院選挙区選挙')," &
                  "('21','1','0','国政選挙',NULL,NULL,NULL),('25','0','0','通常選挙',NULL,NULL,NULL),('00','21','0','区分X',NULL,NULL,NULL)",
             "INSERT INTO 汎用マスタ(ID,CodeI,CodeS,DataI,DataS) VALUES('CHR01',33,'33',5,'４ヶ月抹消'),('CHR01',61,'61',6,'在外移転')")
        Using lgn As New Login()
            Invoke(lgn, "InitializeErrorBox", lgn, AppGlobal.System)
            Invoke(lgn, "valueInitialize")
        End Using
        ' These tables exist only after the login steps, so their rows go in here.
        Exec(tdb, "INSERT INTO 開票区情報(開票区コード,開票区名) VALUES('01','第１開票区')", "INSERT INTO 行政区情報(行政区コード,行政区名) VALUES('00001','本庁')")
        AppGlobal.System.GetSetting(AppGlobal.DB)
        AppGlobal.Format.GetFormatData(AppGlobal.DB)
        AppGlobal.Election.GetData(AppGlobal.DB)
        AppGlobal.User.Login("634", "", AppGlobal.DB, False)
        ' Setup messages are discarded, so each test's `Said` begins empty.
        Said.Clear()
        Return tdb
    End Function

    Private Shared Sub Exec(tdb As TestDatabase, ParamArray sqls As String())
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
    ''' Each row becomes its values joined with '|'. A NULL prints as an empty string, so a NULL
    ''' last column leaves a trailing '|'.
    ''' </summary>
    Private Shared Function Rows(tdb As TestDatabase, sql As String) As String()
        Return tdb.Query(sql).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
    End Function

    Private Shared Function Invoke(obj As Object, name As String, ParamArray args As Object()) As Object
        Return obj.GetType().GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public) _
            .First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(obj, args)
    End Function

    ''' <summary>
    ''' The optional owner lets a dialog be shown on top of the screen it belongs to, as the
    ''' constituency dialog is over the district screen.
    ''' </summary>
    Private Shared Function Shown(Of T As Form)(frm As T, Optional owner As Form = Nothing) As T
        frm.Show(owner)
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>
    ''' Searches nested containers and returns the first match; it throws if none is found or the
    ''' control is not of type T.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(frm As Form, name As String) As T
        Return DirectCast(frm.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub Click(frm As Form, name As String)
        Ctl(Of Button)(frm, name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Adds a grid row with the given cells (column name, value, ...).</summary>
    Private Shared Sub AddRow(frm As Form, grid As String, ParamArray cells As Object())
        ' Arguments go in name/value pairs: six arguments give i = 0, 2, 4, that is three cells.
        ' An odd count throws at cells(i + 1).
        Dim g As DataGridView = Ctl(Of DataGridView)(frm, grid)
        Dim row As DataGridViewRow = g.Rows(g.Rows.Add())
        For i As Integer = 0 To cells.Length - 1 Step 2
            row.Cells(CStr(cells(i))).Value = cells(i + 1)
        Next
    End Sub

    <Fact>
    Public Sub ElectionIsAddedChangedAndDeleted()
        ' The new election is stored with ID 1 and age 18 in the column for full age on the
        ' execution day.
        Using tdb As TestDatabase = Open(), frm As マスタ登録_選挙 = Shown(New マスタ登録_選挙())
            Click(frm, "Btn新規")
            Ctl(Of TextBox)(frm, "TxtExecuteDay").Text = "2027/07/11"
            Ctl(Of ComboBox)(frm, "CmbElectionType").SelectedIndex = 0
            Click(frm, "BtnUpdate")
            Assert.Equal({"1|04|参議院選挙区選挙|18"}, Rows(tdb, "SELECT ID,選挙種別,選挙名称,執行日満年齢 FROM 選挙情報"))

            Dim grid As DataGridView = Ctl(Of DataGridView)(frm, "ElectionDataDGV")
            ' Column 21, row 0 is double-clicked to load the saved election back into the edit
            ' fields. It is done again before the delete, because the update leaves the fields
            ' unloaded.
            grid.CurrentCell = grid(21, 0)
            Invoke(grid, "OnCellDoubleClick", New DataGridViewCellEventArgs(21, 0))
            Ctl(Of TextBox)(frm, "TxtElectionName").Text = "参院選"
            Click(frm, "BtnUpdate")
            Assert.Equal({"1|参院選"}, Rows(tdb, "SELECT ID,選挙名称 FROM 選挙情報"))

            Invoke(grid, "OnCellDoubleClick", New DataGridViewCellEventArgs(21, 0))
            Click(frm, "BtnDelete")
            Assert.Empty(Rows(tdb, "SELECT * FROM 選挙情報"))
        End Using
    End Sub

    <Fact>
    Public Sub ExecutionDayIdOfAnotherDayIsRefusedOnTheElectionScreen()
        Using tdb As TestDatabase = Open(), frm As マスタ登録_選挙 = Shown(New マスタ登録_選挙())
            ' An execution-day ID of 1 already exists for another day, so reusing 1 for the new
            ' election must be refused and the existing row left as it is.
            Exec(tdb, "INSERT INTO 汎用マスタ(ID,CodeI,DataS,DataD) VALUES('EXD00',1,'参院選','2027-08-01 00:00:00')")
            Click(frm, "Btn新規")
            Ctl(Of TextBox)(frm, "TxtExecuteDay").Text = "2027/07/11"
            Ctl(Of ComboBox)(frm, "CmbElectionType").SelectedIndex = 0
            Click(frm, "BtnUpdate")
            Ctl(Of ListBox)(frm, "ListElection").SelectedIndex = 0
            Ctl(Of TextBox)(frm, "執行日IDtxt").Text = "1"
            Ctl(Of TextBox)(frm, "執行日MEMOtxt").Text = "補選"
            Click(frm, "執行日UpdateButton")
            Assert.Equal("執行日ＩＤが既存データと重複しています", Said.Last())
            Assert.Equal({"1|参院選"}, Rows(tdb, "SELECT CodeI,DataS FROM 汎用マスタ WHERE ID='EXD00'"))
        End Using
    End Sub

    <Fact>
    Public Sub ElectionWithoutDayIsRefused()
        Using tdb As TestDatabase = Open(), frm As マスタ登録_選挙 = Shown(New マスタ登録_選挙())
            Click(frm, "Btn新規")
            Click(frm, "BtnUpdate")
            ' With no execution day entered, the update stops at this message and no election row
            ' is written.
            Assert.Equal("執行日を入力してください。", Said.Last())
            Assert.Empty(Rows(tdb, "SELECT * FROM 選挙情報"))
        End Using
    End Sub

    <Fact>
    Public Sub PollingDistrictsAreAddedChangedAndDeletedAndADuplicateCodeIsRefused()
        Using tdb As TestDatabase = Open()
            ' Each screen is closed and reopened so it reloads what the previous one saved.
            Using frm As マスタ登録_管轄区 = Shown(New マスタ登録_管轄区())
                AddRow(frm, "DgvPolls", "ColCode", "001", "ColName", "第１投票区", "ColCountingName", "第１開票区")
                AddRow(frm, "DgvPolls", "ColCode", "002", "ColName", "第２投票区", "ColCountingName", "第１開票区")
                Click(frm, "BtnDecision")
            End Using
            Using frm As マスタ登録_管轄区 = Shown(New マスタ登録_管轄区())
                ' A second row with code 002 is refused with the code in brackets; the saved table
                ' keeps the first 002.
                AddRow(frm, "DgvPolls", "ColCode", "002", "ColName", "第３投票区", "ColCountingName", "第１開票区")
                Click(frm, "BtnDecision")
                Assert.Contains("投票区コードには重複しない値を入力してください。[002]", Said)
            End Using
            Using frm As マスタ登録_管轄区 = Shown(New マスタ登録_管轄区())
                Dim grid As DataGridView = Ctl(Of DataGridView)(frm, "DgvPolls")
                grid("ColName", 0).Value = "中央投票区"
                ' Renames row 0 and removes the 002 row, so after saving only 001 is left.
                grid.Rows.RemoveAt(1)
                Click(frm, "BtnDecision")
            End Using
            Assert.Equal({"001|中央投票区|01"}, Rows(tdb, "SELECT 投票区コード,投票区名,開票区コード FROM 投票区情報"))
        End Using
    End Sub

    <Fact>
    Public Sub ConstituencyDialogHandsItsRowsAndTheShownKindToTheDistrictScreen()
        Using tdb As TestDatabase = Open(), frm As マスタ登録_管轄区 = Shown(New マスタ登録_管轄区())
            AddRow(frm, "DgvPolls", "ColCode", "001", "ColName", "第１投票区", "ColCountingName", "第１開票区")
            Using dlg As マスタ登録_管轄区選挙区設定 = Shown(New マスタ登録_管轄区選挙区設定(), frm)
                ' Mono leaves the shown text in a combo cell.
                AddRow(dlg, "DgvConstituency", "ColCode", "01", "ColKind", "参議院選挙区選挙", "ColName", "第１選挙区", "ColCounting0", True)
                Click(dlg, "BtnDecision")
            End Using
            Click(frm, "BtnDecision")
            Assert.Equal({"01|4|第１選挙区"}, Rows(tdb, "SELECT 選挙区コード,選挙種別,選挙区名 FROM 選挙区情報"))
            Assert.Equal({"01|01"}, Rows(tdb, "SELECT 選挙区コード,開票区コード FROM 選挙区内開票区情報"))
        End Using
    End Sub

    <Fact>
    Public Sub SealDialogSavesTheSealPathOfTheWard()
        Using tdb As TestDatabase = Open(), dlg As マスタ登録_公印設定 = Shown(New マスタ登録_公印設定())
            Dim grid As ControlEditDataGrid = Ctl(Of ControlEditDataGrid)(dlg, "DgvSeal")
            grid("ColSeal0", 0).Value = "/tmp/seal.png"
            ' The test sets the edit flag itself, next to writing the cell value directly.
            grid.IsEdit = True
            Click(dlg, "BtnDecision")
            ' The seal path is stored under ward 00001 with CodeI 1.
            Assert.Equal({"00001|1|/tmp/seal.png"}, Rows(tdb, "SELECT CodeS,CodeI,DataS FROM 汎用マスタ WHERE ID='USR10'"))
        End Using
    End Sub

    <Fact>
    Public Sub CodeRowsAreAddedAndDeleted()
        Using tdb As TestDatabase = Open(), frm As New マスタ登録_多目的_S_R8返票事由() With {.SqlMasterID = "R8", .SqlMasterName = "返票事由マスタ", .SqlOrderField = "c_key"}
            Shown(frm)
            Click(frm, "BtnAddRow")
            Dim grid As DataGridView = Ctl(Of DataGridView)(frm, "DgvEdit")
            ' Fills the newly added last row. The '0|棄権' row in the expected result is not
            ' inserted by this test.
            grid("c_key", grid.RowCount - 1).Value = "1"
            grid("c_data", grid.RowCount - 1).Value = "転居"
            Click(frm, "BtnUpdate")
            Assert.Equal({"0|棄権", "1|転居"}, Rows(tdb, "SELECT c_key,c_data FROM TORMEDEX WHERE c_id='R8' ORDER BY c_key"))

            ' Selecting row 0 and deleting it removes the 0 row, leaving only the added one.
            grid.Rows(0).Selected = True
            Click(frm, "BtnDeleteRow")
            Click(frm, "BtnUpdate")
            Assert.Equal({"1|転居"}, Rows(tdb, "SELECT c_key,c_data FROM TORMEDEX WHERE c_id='R8'"))
        End Using
    End Sub

    <Fact>
    Public Sub EmptyOrDuplicateCodeIsRefusedAndProtectedRowsCannotBeDeleted()
        Using tdb As TestDatabase = Open(), frm As New マスタ登録_多目的_S_21選挙区分() With {.SqlMasterID = "21", .SqlMasterName = "選挙区分マスタ", .SqlOrderField = "c_key"}
            Shown(frm)
            Dim grid As DataGridView = Ctl(Of DataGridView)(frm, "DgvEdit")
            grid.Rows(0).Selected = True
            ' Row 0, the seeded code 1, cannot be deleted: the delete button is disabled.
            Assert.False(Ctl(Of Button)(frm, "BtnDeleteRow").Enabled)
            Click(frm, "BtnAddRow")
            ' The first update has an empty code; the second has code 1, which duplicates the
            ' seeded row. Both are refused in that order, and the table keeps only its original
            ' row.
            Click(frm, "BtnUpdate")
            grid("c_key", grid.RowCount - 1).Value = "1"
            Click(frm, "BtnUpdate")
            Assert.Equal({"区分コードを設定してください。", "区分コードが重複しています。"}, Said.ToArray())
            Assert.Equal({"1|国政選挙"}, Rows(tdb, "SELECT c_key,c_data FROM TORMEDEX WHERE c_id='21'"))
        End Using
    End Sub

    <Fact>
    Public Sub CodeRowsCannotBeAddedOrDeletedOnceVotingDataExists()
        Using tdb As TestDatabase = Open(), frm As New マスタ登録_多目的_S_R8返票事由() With {.SqlMasterID = "R8", .SqlMasterName = "返票事由マスタ", .SqlOrderField = "c_key"}
            ' A single vote row is enough to disable both adding and deleting rows.
            Exec(tdb, "INSERT INTO 投票情報(個人番号,名簿区分,執行日,選挙ID) VALUES(1,'1','2027-07-11',1)")
            Shown(frm)
            Ctl(Of DataGridView)(frm, "DgvEdit").Rows(0).Selected = True
            Assert.False(Ctl(Of Button)(frm, "BtnAddRow").Enabled)
            Assert.False(Ctl(Of Button)(frm, "BtnDeleteRow").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub DuplicateCheckOfTwoCodeColumnsComparesOnlyTheShownOne()
        Using tdb As TestDatabase = Open(), frm As New マスタ登録_多目的_G_CHR01異動事由一般() With {.SqlMasterID = "CHR01", .SqlMasterName = "異動事由一般マスタ", .SqlOrderField = "CodeI"}
            Shown(frm)
            Dim grid As DataGridView = Ctl(Of DataGridView)(frm, "DgvEdit")
            ' With CodeS hidden, equal CodeI values in rows 0 and 1 are reported as a duplicate
            ' even though their CodeS values differ.
            grid.Columns("CodeS").Visible = False
            grid("CodeI", 1).Value = grid("CodeI", 0).Value
            Assert.False(CBool(Invoke(frm, "IsInputColumnsNoDuplicate", "CodeI", "CodeS")))
            Assert.Equal("事由コードが重複しています。", Said.Last())
        End Using
    End Sub

    <Fact>
    Public Sub ComboCellKeepsTheItemValueNotItsShownText()
        Using tdb As TestDatabase = Open(), frm As New マスタ登録_多目的_G_CHS00異動事由短縮() With {.SqlMasterID = "CHS00", .SqlMasterName = "異動事由短縮マスタ", .SqlOrderField = "CodeS, CodeI"}
            Shown(frm)
            Click(frm, "BtnAddRow")
            Dim grid As DataGridView = Ctl(Of DataGridView)(frm, "DgvEdit")
            Dim cell As DataGridViewComboBoxCell = DirectCast(grid("CodeS", grid.RowCount - 1), DataGridViewComboBoxCell)
            Dim item As CodeItemString = DirectCast(DirectCast(cell.DataSource, IList)(1), CodeItemString)
            ' The shown text is written into the cell, and the cell must end up holding the item's
            ' code.
            cell.Value = item.ItemText
            Assert.Equal(item.Code, cell.Value)
        End Using
    End Sub

    <Fact>
    Public Sub MenuNamesItsButtonsFromTheIndexRowsAndWritesTheCsv()
        Using tdb As TestDatabase = Open(), frm As マスタ登録_多目的 = Shown(New マスタ登録_多目的())
            Dim ids As String() = frm.GetMenuIDs(0)
            ' Every key in the index table must have a button ID; the name of button 21 comes from
            ' the '00' row seeded in `Open`.
            For Each key As String In Rows(tdb, "SELECT c_key FROM 目次マスタ")
                Assert.Contains(key, ids)
            Next
            Assert.Equal("区分X", frm.GetMenuNames(0)(Array.IndexOf(ids, "21")))

            Dim csv As String = Path.Combine(tdb.Folder, "多目的出力.csv")
            Assert.True(CBool(Invoke(frm, "createCsvFile", csv)))
            ' The CSV is read as Shift_JIS (code page 932) and must contain the seeded 00/21 row
            ' and the execution-day ID section.
            Dim csvText As String = File.ReadAllText(csv, Encoding.GetEncoding(932))
            Assert.Contains("00,21,0,区分X", csvText)
            Assert.Contains("※ 執行日IDマスタ", csvText)
        End Using
    End Sub

    <Fact>
    Public Sub PollingDistrictColourSetThroughTheGridIsSaved()
        Using tdb As TestDatabase = Open(), frm As マスタ登録_管轄区 = Shown(New マスタ登録_管轄区())
            AddRow(frm, "DgvPolls", "ColCode", "001", "ColName", "第１投票区", "ColCountingName", "第１開票区", "ColColor", Drawing.Color.Red)
            Click(frm, "BtnDecision")
            ' Red is stored as its RGB part without alpha: 255 × 65536 = 16711680.
            Assert.Equal({"001|16711680"}, Rows(tdb, "SELECT 投票区コード,検索時背景色 FROM 投票区情報"))
        End Using
    End Sub

    <Fact>
    Public Sub CodeRowStoredWithoutUpdateUserIsChanged()
        Using tdb As TestDatabase = Open(), frm As New マスタ登録_多目的_G_CHR01異動事由一般() With {.SqlMasterID = "CHR01", .SqlMasterName = "異動事由一般マスタ", .SqlOrderField = "CodeI"}
            Shown(frm)
            Ctl(Of DataGridView)(frm, "DgvEdit")("DataS", 0).Value = "４か月抹消"
            Click(frm, "BtnUpdate")
            ' The CHR01 row seeded in `Open` has no UpdateUser. After the change it carries the
            ' logged-in user "634".
            Assert.Equal({"33|４か月抹消|634"}, Rows(tdb, "SELECT CodeI,DataS,UpdateUser FROM 汎用マスタ WHERE ID='CHR01' AND CodeI=33"))
        End Using
    End Sub

    <Fact>
    Public Sub FacilityCsvWithEmptiedCellsIsSavedOrRefusedWithoutACrash()
        Using tdb As TestDatabase = Open()
            Exec(tdb, "INSERT INTO TORMEDEX(c_id,c_key,c_data) VALUES('07','01','老人ホーム'),('16','1','病院')")
            Dim csv As String = Path.Combine(tdb.Folder, "施設.csv")
            ' A single facility row whose code is 01 and whose address cell is empty is written as
            ' the CSV the screen imports.
            File.WriteAllText(csv, "08,01,01001,さくら園,,,本町1-1,,1,,", Encoding.Default)
            Using frm As マスタ登録_施設_マスタ更新 = Shown(New マスタ登録_施設_マスタ更新(Nothing, csv))
                ' Ctrl+0 empties a cell: the grid stores DBNull there (as .NET does for a cell whose text is deleted).
                Dim grid As DataGridView = Ctl(Of DataGridView)(frm, "DGVHome")
                grid.CurrentCell = grid("col_c_ad", 0)
                ' Empties the address cell, and the row is saved with an empty address; the same
                ' key on the key cell leaves a row the screen refuses with the message asserted.
                Invoke(grid, "ProcessDataGridViewKey", New KeyEventArgs(Keys.Control Or Keys.D0))
                Click(frm, "BtnDecision")
                Assert.Equal({"01|01001|さくら園|"}, Rows(tdb, "SELECT c_key,c_skey,c_data,c_ad FROM TORMEDEX WHERE c_id='08'"))

                grid.CurrentCell = grid("col_c_key", 0)
                Invoke(grid, "ProcessDataGridViewKey", New KeyEventArgs(Keys.Control Or Keys.D0))
                Click(frm, "BtnDecision")
                Assert.Equal("施設マスタには登録できない書式が含まれています", Said.Last())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ExecutionDayIdWithADateAlreadyRegisteredIsRefused()
        Using tdb As TestDatabase = Open(), frm As バーコード設定_執行日ID登録 = Shown(New バーコード設定_執行日ID登録())
            ' Registers ID 1 and then ID 2 for the same execution day. The second is refused, so
            ' only ID 1 is stored.
            For Each id As String In {"1", "2"}
                Dim list As ComboBox = Ctl(Of ComboBox)(frm, "SelectCombobox")
                list.SelectedIndex = list.Items.Count - 1
                Click(frm, "EditStartButton")
                Ctl(Of TextBox)(frm, "IdTextbox").Text = id
                Ctl(Of TextBox)(frm, "ExecutionDayOneTextbox").Text = "2027/07/11"
                Click(frm, "UpdateButton")
            Next
            Assert.Contains("入力されたデータが既存データと重複しています", Said)
            Assert.Equal({"1"}, Rows(tdb, "SELECT CodeI FROM 汎用マスタ WHERE ID='EXD00'"))
        End Using
    End Sub

    <Fact>
    Public Sub NewExecutionDayIdEditIsCancelled()
        Using tdb As TestDatabase = Open(), frm As バーコード設定_執行日ID登録 = Shown(New バーコード設定_執行日ID登録())
            Dim list As ComboBox = Ctl(Of ComboBox)(frm, "SelectCombobox")
            list.SelectedIndex = list.Items.Count - 1
            Click(frm, "EditStartButton")
            ' Cancelling a new entry must enable the start button again.
            Click(frm, "EditCancelButton")
            Assert.True(Ctl(Of Button)(frm, "EditStartButton").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PastedLongNumberInTheFacilityPostalCodeDoesNotStopTheScreen()
        Dim errors As New List(Of Exception)
        ' Exceptions thrown while the form handles window messages reach
        ' `Application.ThreadException`. They are collected here instead of being lost, and the
        ' handler is removed in Finally so other tests do not collect into this list.
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception)
        AddHandler Application.ThreadException, onError
        Try
            Using tdb As TestDatabase = Open(), host As New マスタ登録_施設(), frm As 施設一覧 = Shown(New 施設一覧(Ctl(Of ControlBasisButton)(host, "HomeButton"), Ctl(Of ControlBasisTextbox)(host, "HomeCodeTextbox")), host)
                Dim zip As TextBox = Ctl(Of TextBox)(frm, "ZIPCodeOneTextboxNumberOnly")
                zip.Focus()
                ' A 12-digit number is pasted into the numeric-only postal code box, and focus
                ' then moves away so the box's leave handling runs before the check for
                ' exceptions.
                Clipboard.SetText("123456789012")
                zip.Paste()
                Ctl(Of TextBox)(frm, "AddressOneTextbox").Focus()
                Application.DoEvents()
                Assert.Empty(errors)
            End Using
        Finally
            RemoveHandler Application.ThreadException, onError
        End Try
    End Sub

End Class
