''' <summary>
''' Menu システム設計 (700-707): each screen saves what it shows and the program reads it back.
''' The screens are shown and their own buttons pressed; their message boxes are answered here.
''' </summary>
<Collection("Database")>
Public Class SystemDesignTests

    ''' <summary>Answers each message box with OK / はい and keeps its text.</summary>
    Private NotInheritable Class Boxes
        Implements IDisposable
        ''' <summary>
        ''' Texts keeps each box's text in the order the timer found it, so tests read the latest
        ''' box with Last(), the only one with Single(), or any of them with Contains.
        ''' </summary>
        Public ReadOnly Texts As New List(Of String)
        ''' <summary>
        ''' The timer is enabled as soon as Boxes is built and ticks every 50 ms, but only while a
        ''' message loop runs. That loop is a modal box's own loop or Application.DoEvents, which is
        ''' how a box shown inside a button handler is answered before PerformClick returns.
        ''' </summary>
        Private WithEvents mTimer As New Timer With {.Interval = 50, .Enabled = True}
        Private Sub Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
            ' ToList takes a snapshot of the visible dialogs before any is answered, because
            ' pressing OK changes Application.OpenForms while the loop runs. Hidden MessageDialog
            ' forms are passed over.
            For Each box As MessageDialog In Application.OpenForms.OfType(Of MessageDialog)().Where(Function(f) f.Visible).ToList()
                Texts.Add(box.MessageText)
                ' OK is pressed by invoking the dialog's private click handler with its OK button
                ' as the one argument, the way the button itself would, rather than by a simulated
                ' click.
                Run(box, "actionButtonClick", C(box, "ButtonOK"))
            Next
        End Sub
        ''' <summary>
        ''' Disposing only stops the timer. Texts stays readable afterwards, so asserts placed after
        ''' a screen's Using block still see every box.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            mTimer.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Instance members of any visibility, so Friend designer controls, private fields and private
    ''' or protected handlers are all reachable. Shared members are not matched.
    ''' </summary>
    Private Const ALL As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    ''' <summary>A designer control or a private field of the screen.</summary>
    Private Shared Function C(frm As Object, name As String) As Object
        ' VB compiles a WithEvents control as a property over a hidden field, so designer controls
        ' are found here first.
        Dim p As Reflection.PropertyInfo = frm.GetType().GetProperty(name, ALL)
        If p IsNot Nothing Then Return p.GetValue(frm)
        Dim t As Type = frm.GetType()
        ' GetField with these flags does not return private fields declared on a base class, so
        ' the search climbs BaseType until some type declares the name. If none does, t becomes
        ' Nothing and the next GetField throws, which fails the test.
        Do Until t.GetField(name, ALL) IsNot Nothing : t = t.BaseType : Loop
        Return t.GetField(name, ALL).GetValue(frm)
    End Function

    ''' <summary>A private method of the screen, as its button handler calls it.</summary>
    Private Shared Function Run(frm As Object, name As String, ParamArray args() As Object) As Object
        Dim t As Type = frm.GetType()
        ' This is the same base-type climb as in C, for methods. It lets a grid's protected
        ' OnCell… methods and handlers declared on a base form be invoked. For a Sub, Invoke
        ' returns Nothing.
        Do Until t.GetMethod(name, ALL) IsNot Nothing : t = t.BaseType : Loop
        Return t.GetMethod(name, ALL).Invoke(frm, args)
    End Function

    Private Shared Sub Press(frm As Object, name As String)
        ' PerformClick raises Click synchronously, and only when the button can be selected. That
        ' is why screens are shown before their buttons are pressed.
        CType(C(frm, name), Button).PerformClick()
        ' Drains messages the handler posted, such as focus changes or closing, before the test
        ' reads its results.
        Application.DoEvents()
    End Sub

    Private Shared Function Open(Of T As {Form, New})() As T
        Dim frm As New T()
        ' Show runs Load, and the DoEvents after it lets Shown and layout run, so the screen is in
        ' the state a user would see before the test touches it.
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Rows a job needs, written straight into the database file.</summary>
    Private Shared Sub Exec(tdb As TestDatabase, sql As String)
        ' Uses its own connection to the first database file, apart from the program's data layer.
        ' SQLite commits the statement when it runs, so the screen's next read sees it.
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & tdb.Paths(0)), cmd As New Mono.Data.Sqlite.SqliteCommand(sql, conn)
            conn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub BarcodeLayoutIsSavedAndReadByTheSearchScreens()
        ' TestDatabase is made first so the file exists when the form loads, and Boxes before Open
        ' so boxes raised during Load are answered. Disposal runs in reverse, so the form closes
        ' first.
        Using tdb As New TestDatabase(), boxes As New Boxes(), frm As バーコード設定 = Open(Of バーコード設定)()
            ' Item 1 on its own gives a 3-digit layout. 3 is under the 8-digit minimum, so the
            ' screen refuses it with the message asserted next.
            C(frm, "RdoItem1").Checked = True : C(frm, "LstItem").SelectedIndex = 0       ' 投票区, 3 digits
            Press(frm, "BtnSet")
            Assert.Equal("バーコードは8桁から18桁の間になる必要があります。", boxes.Texts.Last())
            ' Adding item 2 makes the layout "000" plus ten zeros, 3 + 10 = 13 digits. That lies
            ' inside 8–18, so this time the save succeeds.
            C(frm, "RdoItem2").Checked = True : C(frm, "LstItem").SelectedIndex = 5       ' 宛名番号
            Press(frm, "BtnSet")
            Assert.Equal("バーコード設定を更新しました。", boxes.Texts.Last())
            ' Reloads the master arrays from the database, so the check below reads saved data and
            ' not the unsaved edit.
            Run(frm, "GetMasterDataBarcode")
            Dim used() As Boolean = C(frm, "Mstバーコード項目使用可否")
            ' The indexed Where keeps only the formats whose used flag is set, in item order: item
            ' 1's three digits, then item 2's ten.
            Assert.Equal({"000", "0000000000"}, CType(C(frm, "Mstバーコード書式"), String()).Where(Function(f, i) used(i)))
        End Using
    End Sub

    <Fact>
    Public Sub LabelLayoutIsCreatedAndADuplicateNameRefused()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            ' The second name differs from the first only in letter case. The screen answers it
            ' with the duplicate message, so its name check ignores case.
            For Each name As String In {"LBL-A", "lbl-a"}
                Using frm As ラベル設定 = Open(Of ラベル設定)()
                    ' The last combo entry is chosen before editing begins. The asserted "新規作成"
                    ' message shows that this leads to a new format being created.
                    C(frm, "FormatSelectCombobox").SelectedIndex = C(frm, "FormatSelectCombobox").Items.Count - 1
                    Press(frm, "EditBeginningButton")
                    C(frm, "FormatNameTextbox").Text = name
                    ' mLineSet is indexed as a two-dimensional array. Element (0,0) is read back
                    ' below as DataI of the row with CodeI=1.
                    C(frm, "mLineSet")(0, 0) = 26
                    Press(frm, "UpdateButton")
                End Using
            Next
            Assert.Contains("フォーマット情報を新規作成しました。", boxes.Texts)
            Assert.Contains("既に同じフォーマットが登録されています。", boxes.Texts)
            ' Only the first name's row is checked. Its value 26 proves the first pass saved.
            Assert.Equal(26, CInt(tdb.Query("SELECT DataI FROM 汎用マスタ WHERE ID='LBL00' AND CodeI=1 AND CodeS='LBL-A'").Rows(0)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub SavedMessageTextIsTheOneTheProgramShows()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            AppGlobal.User.Login("634", "", AppGlobal.DB, False)
            Using frm As メッセージ設定 = Open(Of メッセージ設定)()
                Dim list As ComboBox = C(frm, "cmbMessageID")
                ' Combo items start with the numeric message ID and a dot, so the ID is cast to
                ' Short to build that prefix; ID 12 would match "12." and not "120.". First throws
                ' if no item matches.
                list.SelectedIndex = list.Items.IndexOf(list.Items.Cast(Of String)().First(Function(s) s.StartsWith(CShort(MessageID.SEARCHINF抽出なし) & ".")))
                C(frm, "txtMessage").Text = "該当者なし(V7)"
                Press(frm, "btmUpdate")
            End Using
            Assert.Equal("該当者なし(V7)", tdb.Query("SELECT メッセージ FROM メッセージマスタ WHERE ID=" & CShort(MessageID.SEARCHINF抽出なし)).Rows(0)(0))
            ' A fresh MessageSetting loads from the database, so the assert proves the path the
            ' program uses to show messages picks up the saved text.
            Dim msg As New MessageSetting()
            msg.CreateData()
            Assert.Equal("該当者なし(V7)", msg.DoEffectOnly(MessageID.SEARCHINF抽出なし))
        End Using
    End Sub

    <Fact>
    Public Sub MessageUpdateThatFailsSaysSo()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            AppGlobal.User.Login("634", "", AppGlobal.DB, False)
            Using frm As メッセージ設定 = Open(Of メッセージ設定)()
                ' The table is dropped after the screen has loaded its list, so the screen is
                ' still filled but its update statement fails. Single() then requires exactly one
                ' box, the error.
                Exec(tdb, "DROP TABLE メッセージマスタ")
                Press(frm, "btmUpdate")
            End Using
            Assert.StartsWith("メッセージ情報の更新中にエラーが発生しました。", boxes.Texts.Single())
        End Using
    End Sub

    <Fact>
    Public Sub FlashPreviewWithAnEmptyCountAsksForIt()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            AppGlobal.User.Login("634", "", AppGlobal.DB, False)
            Using frm As メッセージ設定 = Open(Of メッセージ設定)()
                ' Only the control's Text is emptied, not its Value. The flash button must refuse
                ' it, and the assert requires that box to be the only one.
                C(frm, "nudFlashTime").Text = ""
                Press(frm, "btmFlashSample")
            End Using
            Assert.Equal({"フラッシュ回数を設定して下さい。"}, boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub AccessSubServerIsSavedWithoutASqlLoginID()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            Using frm As 端末情報登録_サブ接続設定 = Open(Of 端末情報登録_サブ接続設定)()
                C(frm, "ChkUseSubServer").Checked = True : C(frm, "RdoKindMdb").Checked = True
                C(frm, "TxtMdbPath").Text = tdb.Paths(0)
                ' SQL login is selected with an empty user ID while the Access kind is chosen. The
                ' save still succeeds with a single confirmation box.
                C(frm, "RdoSqlLoginServer").Checked = True : C(frm, "TxtSqlUserID").Text = ""
                Press(frm, "BtnUpdate")
            End Using
            ' Turns the sub server off again so that the saved setting does not reach later tests
            ' that share the database collection.
            AppGlobal.DB.SaveSettingUseSubServer(False)      ' the other tests run without a sub server
            Assert.Equal({"設定を保存しました。"}, boxes.Texts)
            Assert.Equal(DatabaseKind.MdbJet, AppGlobal.DB.GetSettingSubServerDbKind())
        End Using
    End Sub

    <Fact>
    Public Sub DoubleFileKindIsRefusedWithoutTheFirstFilePath()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            ' The terminal mode is saved here because OK writes it before it checks the paths, and
            ' it is put back after the screen closes.
            Dim mode As TerminalModeKind = AppGlobal.Terminal.ModeKind
            Using frm As 端末情報登録_接続設定 = Open(Of 端末情報登録_接続設定)()
                C(frm, "RdoKindMdb").Checked = True : C(frm, "ChkMdbDouble").Checked = True
                ' The first path is left empty while the second is given. The refusal message must
                ' be the first box shown.
                C(frm, "TxtMdbPath").Text = "" : C(frm, "TxtMdbPathSub").Text = tdb.Paths(0)
                Press(frm, "BtnOK")
            End Using
            AppGlobal.DB.SaveAppSettings("TerminalMode", mode.ToString())   ' OK stores the mode before it checks the paths
            Assert.Equal("ファイルのパスを指定してください。", boxes.Texts.First())
            Assert.Equal(DatabaseKind.MdbJet, AppGlobal.DB.GetSettingDatabaseKind(True))
        End Using
    End Sub

    <Fact>
    Public Sub AcceptSearchLimitIsCheckedSavedAndReloaded()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            AppGlobal.User.Login("634", "", AppGlobal.DB, False)
            AppGlobal.System.GetSetting(AppGlobal.DB)
            Using frm As 受付画面制御設定 = Open(Of 受付画面制御設定)()
                ' mTargets holds late-bound objects, so ID and EditCell are resolved at run time.
                ' The row with ID 101 is the one the search-limit message names.
                Dim target As Object = CType(C(frm, "mTargets"), ArrayList).Cast(Of Object)().First(Function(x) x.ID = 101)
                target.EditCell.Value = "0"
                ' A value of 0 makes getInput return False and show the "1 or more" message. The
                ' value 50 then passes.
                Assert.False(CBool(Run(frm, "getInput", AppGlobal.System)))
                Assert.Equal("受付画面の検索結果最大値を1以上の数値で入力してください。", boxes.Texts.Last())
                target.EditCell.Value = "50"
                Assert.True(CBool(Run(frm, "getInput", AppGlobal.System)))
                ' getInput fills the setting object; the explicit save that follows it is what the
                ' reload below reads.
                AppGlobal.System.SaveSettingAccept(AppGlobal.DB)
            End Using
            ' A new SystemSetting is read from the database, not the global, so only saved values
            ' are compared.
            Dim reloaded As New SystemSetting()
            reloaded.GetSetting(AppGlobal.DB)
            Assert.Equal(50, reloaded.AcceptSearchMax)
            Assert.Equal(Date.MinValue, reloaded.AcceptTransDate)         ' the untouched, unset transfer date stays unset
        End Using
    End Sub

    ''' <summary>A double-click on the transfer date's text, which .NET reports as CellContentDoubleClick and then CellDoubleClick, opens the calendar once.</summary>
    <Fact>
    Public Sub AcceptTransferDateDoubleClickOpensTheCalendarOnce()
        ' This second timer closes any visible calendar by setting its DialogResult to Cancel,
        ' which ends its modal loop. It is started only after its handler is attached.
        Using tdb As New TestDatabase(), boxes As New Boxes(), tmr As New Timer With {.Interval = 50}
            AppGlobal.User.Login("634", "", AppGlobal.DB, False)
            AppGlobal.System.GetSetting(AppGlobal.DB)
            Dim opened As Integer = 0
            AddHandler tmr.Tick, Sub()
                                     For Each cal As AcceptCalendar In Application.OpenForms.OfType(Of AcceptCalendar)().Where(Function(f) f.Visible).ToList()
                                         opened += 1 : cal.DialogResult = DialogResult.Cancel
                                     Next
                                 End Sub
            tmr.Start()
            Using frm As 受付画面制御設定 = Open(Of 受付画面制御設定)()
                Dim grid As DataGridView = C(frm, "DgvAccept")
                ' Makes the edit cell of row 116 current, so both events below are raised for that
                ' cell.
                grid.CurrentCell = CType(C(frm, "mTargets"), ArrayList).Cast(Of Object)().First(Function(x) x.ID = 116).EditCell     ' 新住所地候補者注意年月日
                Dim e As New DataGridViewCellEventArgs(grid.CurrentCell.ColumnIndex, grid.CurrentCell.RowIndex)
                ' The content double-click is raised first and the cell double-click second, the
                ' order .NET uses for one double-click on text. The opened count of 1 requires
                ' that only one of them shows the calendar.
                Run(grid, "OnCellContentDoubleClick", e)
                Run(grid, "OnCellDoubleClick", e)
            End Using
            Assert.Equal(1, opened)
        End Using
    End Sub

    <Fact>
    Public Sub UsersComeInByCsvAndLogInWithTheirGroup()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            AppGlobal.User.Login("634", "", AppGlobal.DB, False)
            Using grp As New アカウントグループ設定old()
                ' The placeholder text is set before Show so that Load treats the dialog as making
                ' a new group. Then the real name replaces it.
                C(grp, "GroupTextbox").Text = "（新規登録）"      ' as the account screen opens it for a new group
                grp.Show()
                C(grp, "GroupTextbox").Text = "GRP-A" : C(grp, "AllFunctionsRadioButton").Checked = True
                Press(grp, "SettingButton")
            End Using
            Dim csv As String = Path.Combine(tdb.Folder, "users.csv")
            ' Two nine-field rows. U1 names GRP-A, made above. U2 names NOGROUP, which no step in
            ' this test creates.
            File.WriteAllText(csv, "U1,p1,GRP-A,,Taro,,,," & vbCrLf & "U2,p2,NOGROUP,,,,,," & vbCrLf)
            Using frm As アカウント設定_ログインユーザー表示 = Open(Of アカウント設定_ログインユーザー表示)()
                ' The import must return True even with U2 in the file. The error log checked at
                ' the end is where U2's group shows up.
                Assert.True(CBool(Run(frm, "readInportCSVFile", csv)))
                Dim grid As DataGridView = C(frm, "DGVAccount")
                ' Only the first grid row is ticked, so the update sends that row alone.
                grid.Rows(0).Cells("chSelect").Value = True
                Press(frm, "btnUpdate")
                Assert.True(CBool(Run(frm, "createExportCSVFile", Path.Combine(tdb.Folder, "out.csv"))))
            End Using
            Assert.Contains("ユーザー情報を更新しました。", boxes.Texts)
            ' TrimStart removes a leading byte-order mark if the export wrote one, so the field
            ' text is compared from its first character.
            Assert.StartsWith("U1,p1,GRP-A,,Taro", File.ReadAllText(Path.Combine(tdb.Folder, "out.csv")).TrimStart(ChrW(&HFEFF)))
            Assert.True(New UserAccount().CheckUser("U1", "p1", AppGlobal.DB, 90))
            ' The error log file named with that prefix must mention NOGROUP, which puts U2's
            ' unknown group in the log.
            Assert.Contains(Directory.GetFiles(AppGlobal.System.ErrorLogDirFullPath, "アカウント設定CSV取込*").Select(AddressOf File.ReadAllText), Function(s) s.Contains("NOGROUP"))
        End Using
    End Sub

    ''' <summary>Group GRP-A made the way the account screen's [グループ設定] makes it, and two users in it.</summary>
    Private Shared Sub SeedAccounts(tdb As TestDatabase, orgName As String)
        AppGlobal.User.Login("634", "", AppGlobal.DB, False)
        Using grp As New アカウントグループ設定old()
            C(grp, "GroupTextbox").Text = "（新規登録）"
            grp.Show()
            C(grp, "GroupTextbox").Text = "GRP-A" : C(grp, "AllFunctionsRadioButton").Checked = True
            Press(grp, "SettingButton")
        End Using
        ' Both users join GRP-A. Only U1 gets orgName, so a test can give one user an unusual
        ' organization value.
        Exec(tdb, "INSERT INTO ユーザー情報(ID,パスワード,グループ,担当者名,組織名,UpdateTime,UpdateUser) VALUES" &
                  "('U1','p1','GRP-A','Taro','" & orgName & "','2024-01-01 00:00:00','634'),('U2','p2','GRP-A','Jiro','','2024-01-01 00:00:00','634')")
    End Sub

    Private Shared Function GridRow(grid As DataGridView, id As String) As DataGridViewRow
        ' Equals is called on id so that a row whose cell value is Nothing gives False instead of
        ' throwing. Rows are matched by their original ID, not the editable one.
        Return grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) id.Equals(r.Cells("col_BeforeID").Value))
    End Function

    <Fact>
    Public Sub DeletingARowWhoseIdWasTypedOverDeletesThatRowsUser()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            SeedAccounts(tdb, "")
            Using frm As アカウント設定_ログインユーザー表示 = Open(Of アカウント設定_ログインユーザー表示)()
                Dim row As DataGridViewRow = GridRow(C(frm, "DGVAccount"), "U1")
                ' The ID cell now reads U2, but the row's original ID is still U1. Only U2 is
                ' left, so deletion follows the original ID.
                row.Cells("col_ID").Value = "U2"          ' the ID typed over, then the row ticked for deletion
                row.Cells("chSelect").Value = True
                Press(frm, "btnDelete")
            End Using
            Assert.Contains("指定したユーザー情報を削除しました。", boxes.Texts)
            Assert.Equal({"U2"}, tdb.Query("SELECT ID FROM ユーザー情報").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
        End Using
    End Sub

    <Fact>
    Public Sub ExportedUsersWithACommaInAValueComeBackInTheirOwnFields()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            ' A comma inside the organization name means the export must quote the field and the
            ' import must read it back as one field.
            SeedAccounts(tdb, "総務課,選挙係")
            Dim csv As String = Path.Combine(tdb.Folder, "out.csv")
            Using frm As アカウント設定_ログインユーザー表示 = Open(Of アカウント設定_ログインユーザー表示)()
                Assert.True(CBool(Run(frm, "createExportCSVFile", csv)))
                Assert.True(CBool(Run(frm, "readInportCSVFile", csv)))
                Dim row As DataGridViewRow = GridRow(C(frm, "DGVAccount"), "U1")
                row.Cells("chSelect").Value = True
                Press(frm, "btnUpdate")
            End Using
            Assert.Contains("ユーザー情報を更新しました。", boxes.Texts)
            Dim saved As DataRow = tdb.Query("SELECT 組織名,役職コード FROM ユーザー情報 WHERE ID='U1'").Rows(0)
            Assert.Equal("総務課,選挙係", CStr(saved(0)))
            ' 役職コード stays empty, so the comma did not push part of the name into the next column.
            Assert.Equal("", CStr(saved(1)))
        End Using
    End Sub

    <Fact>
    Public Sub RefreshAfterAnEditInAGroupAsksNothing()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            SeedAccounts(tdb, "")
            Using frm As アカウント設定_ログインユーザー表示 = Open(Of アカウント設定_ログインユーザー表示)()
                Dim combo As ComboBox = C(frm, "cmbGroup")
                combo.SelectedItem = "GRP-A"
                GridRow(C(frm, "DGVAccount"), "U1").Cells("col_ChargeName").Value = "Hanako"
                ' The private clearControls is called directly after an unsaved edit. The combo
                ' returns to index 0 without asking, as the final assert requires.
                Run(frm, "clearControls")                  ' as [グループ設定] refreshes the list after its dialog
                Application.DoEvents()
                Assert.Equal(0, combo.SelectedIndex)
            End Using
            Assert.DoesNotContain("編集中の情報を破棄してグループを切り替えますか？", boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub OperatingModeIsSaved()
        Using tdb As New TestDatabase(), boxes As New Boxes(), frm As システム動作区分 = Open(Of システム動作区分)()
            C(frm, "CmbChange").SelectedItem = "農業委員会選挙"
            Press(frm, "CmdSave")
            ' The chosen mode is saved as its enum value in DataI of the row with ID WKU00 and
            ' CodeI 0. The screen's current-mode label must follow it.
            Assert.Equal(CInt(SystemDataKind.農業委員会), CInt(tdb.Query("SELECT DataI FROM 汎用マスタ WHERE ID='WKU00' AND CodeI=0").Rows(0)(0)))
            Assert.Equal("農業委員会選挙", C(frm, "LblNow").Text)
            Dim reloaded As New SystemSetting()
            reloaded.GetSetting(AppGlobal.DB)
            Assert.Equal(SystemDataKind.農業委員会, reloaded.SystemData)
        End Using
    End Sub

    <Fact>
    Public Sub DetailedSettingsSavePrintersDatesAndFunctionKeys()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            Using prn As New プリンター設定()
                ' p_Mode is set before Show so that it is already set when the form loads.
                prn.p_Mode = 1 : prn.Show()
                C(prn, "lbl_prn_0").Text = "OfficePrinter"
                Press(prn, "CloseButton")
            End Using
            ' The printer name is not an installed driver here, so a warning is shown, yet the
            ' next assert requires the name to be saved anyway.
            Assert.Contains(boxes.Texts, Function(s) s.StartsWith("この端末で使用できないドライバー名が指定されています。"))
            Assert.Equal("OfficePrinter", tdb.Query("SELECT c_data FROM TORMEDEX WHERE c_id='87' AND c_key='0'").Rows(0)(0))
            ' The transfer date shows in era text and must survive a save of the unchanged screen.
            Exec(tdb, "CREATE VIEW 自治体情報マスタ AS SELECT * FROM 汎用マスタ WHERE [ID]='USR00'")    ' made at login
            ' The first pass types a date into cell (1,11). The second pass, with Nothing, saves
            ' the screen unchanged. The date must survive being shown as era text and saved back.
            For Each value As String In {"2026/03/15", Nothing}
                Using frm As 自治体情報設定 = Open(Of 自治体情報設定)()
                    If value IsNot Nothing Then C(frm, "DgvUSER02")(1, 11).Value = value
                    Press(frm, "BtnUpdate")
                End Using
            Next
            Assert.Equal(#3/15/2026#, CDate(tdb.Query("SELECT DataD FROM 汎用マスタ WHERE ID='USR00' AND CodeI=18").Rows(0)(0)))
            AppGlobal.User.Login("634", "", AppGlobal.DB, False)
            ' Inserts GRP-A with 90 and then 1 for every other column. Its width is read from the
            ' table, so with five columns it writes 'GRP-A',90,1,1,1.
            Exec(tdb, "INSERT INTO グループ情報 SELECT 'GRP-A',90" & String.Concat(Enumerable.Repeat(",1", tdb.Query("SELECT * FROM グループ情報").Columns.Count - 2)))
            For Each check As Boolean In {False, True}
                Using frm As Fキー設定 = Open(Of Fキー設定)()
                    ' In a one-line If every statement after the colon belongs to Then. So on the
                    ' check pass the assert runs and the loop ends before any further edit.
                    If check Then Assert.Equal(False, C(frm, "dgvFunctionKey").Rows(0).Cells("KF9").Value) : Exit For
                    C(frm, "dgvFunctionKey").Rows(0).Cells("KF9").Value = False
                    ' The first pass unticks KF9 and saves it. The second pass reopens the screen
                    ' to see whether the grid reads the change back.
                    Run(frm, "UpdateFunctionEnable")
                End Using
            Next
            ' KF9 is stored with CodeI 9 under GRP-A, and unticked is stored as 0.
            Assert.Equal(0, CInt(tdb.Query("SELECT DataI FROM 汎用マスタ WHERE ID='GRF10' AND CodeI=9 AND CodeS='GRP-A'").Rows(0)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub TerminalGetsItsPollsCodeAfterARestart()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            ' The district tables the program makes at login, with two polling districts.
            Exec(tdb, "CREATE TABLE 投票区情報(投票区コード text, 投票区名 text); CREATE TABLE 共通投票所情報(共通投票所コード text, 共通投票所名 text);" &
                      "CREATE TABLE 受付場所情報(受付場所コード text, 受付場所名 text); INSERT INTO 投票区情報 VALUES('001','第一'),('002','第二')")
            Using frm As 端末情報登録 = Open(Of 端末情報登録)()
                Press(frm, "BtnEdit")
                Dim setting As TerminalSetting = CType(C(frm, "mSettings"), ArrayList)(0)
                ' With no polling place chosen, getInputValues returns False and shows the
                ' asserted message.
                Assert.False(CBool(Run(frm, "getInputValues", setting)))
                Assert.Equal("当日投票を受付する投票所を選択してください。", boxes.Texts.Last())
                ' Index 1 gives "002" after the restart. So the combo lists the two districts in
                ' table order with no empty entry ahead of them.
                C(frm, "CmbPollCode").SelectedIndex = 1
                Assert.True(CBool(Run(frm, "getInputValues", setting)))
                setting.SaveSetting(AppGlobal.DB, setting.ComputerName, AppGlobal.User)
            End Using
            Dim restarted As New TerminalSetting()
            restarted.GetSetting(AppGlobal.DB)
            Assert.Equal("002", restarted.PollsCode)
        End Using
    End Sub

    <Fact>
    Public Sub TerminalLabelLayoutsUseTheCodesTheLabelScreenGuards()
        Using tdb As New TestDatabase()
            Dim setting As New TerminalSetting()
            setting.GetSetting(AppGlobal.DB)
            setting.LabelLayoutAbsent = "ABS" : setting.LabelLayoutBefore = "BEF"
            setting.SaveSetting(AppGlobal.DB, AppGlobal.User)
            ' In LIKE, _ stands for one character, so any WKU ID of that shape ending in 1
            ' matches. The absent and before layouts are expected under codes 104 and 112.
            Dim rows As DataTable = tdb.Query("SELECT CodeI, DataS FROM 汎用マスタ WHERE ID LIKE 'WKU_1' AND DataS IN ('ABS','BEF') ORDER BY CodeI")
            Assert.Equal({"104:ABS", "112:BEF"}, rows.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & ":" & r(1)))
        End Using
    End Sub

    <Fact>
    Public Sub PrinterOverlayFileIsSaved()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            Using prn As New プリンター設定()
                prn.p_Mode = 1 : prn.Show()
                ' Printer slot 10 is used, and its overlay path is read back from the row with
                ' c_key 10.
                C(prn, "lbl_prn_10").Text = "PdfWriter"
                C(prn, "LblOvlPath").Text = "C:\ovl\notice.ovl"
                Press(prn, "CloseButton")
            End Using
            Assert.Equal("C:\ovl\notice.ovl", tdb.Query("SELECT c_ad1 FROM TORMEDEX WHERE c_id='87' AND c_key='10'").Rows(0)(0))
        End Using
    End Sub

    <Fact>
    Public Sub AcceptExecuteDayKindIsSavedAndReloaded()
        Using tdb As New TestDatabase(), boxes As New Boxes()
            AppGlobal.User.Login("634", "", AppGlobal.DB, False)
            AppGlobal.System.GetSetting(AppGlobal.DB)
            Using frm As 受付画面制御設定 = Open(Of 受付画面制御設定)()
                Dim targets As IEnumerable(Of Object) = CType(C(frm, "mTargets"), ArrayList).Cast(Of Object)()
                targets.First(Function(x) x.ID = 500).EditCell.Value = "2007"        ' 和暦数値7桁
                targets.First(Function(x) x.ID = 501).EditCell.Value = "執行日"
                ' Entry 5 is set to 0 alongside the two entries above. The reload must give the JP
                ' kind and a place day value of 7.
                targets.First(Function(x) x.ID = 5).EditCell.Value = "0"            ' no 執行日ID in the list number
                Assert.True(CBool(Run(frm, "getInput", AppGlobal.System)))
                AppGlobal.System.SaveSettingAccept(AppGlobal.DB)
            End Using
            Dim reloaded As New SystemSetting()
            reloaded.GetSetting(AppGlobal.DB)
            Assert.Equal(AcceptExecuteDayKind.JP, reloaded.AcceptExecuteDay)
            Assert.Equal(7, reloaded.AcceptPlaceExecuteDay)
        End Using
    End Sub

End Class
