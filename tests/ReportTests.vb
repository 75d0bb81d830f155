''' <summary>
''' Reports: the movers list (_06_異動者一覧) as its three callers open it, and the terminal's district-settings list
''' (端末情報登録_管轄区設定 [設定一覧]); both print through the Excel stand-in, which writes PrintOut\&lt;book&gt;.txt.
''' </summary>
<Collection("Database")>
Public Class ReportTests

    Private Shared Sub Sql(ByVal tdb As TestDatabase, ByVal text As String)
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & tdb.Paths(0)), cmd As Mono.Data.Sqlite.SqliteCommand = conn.CreateCommand()
            conn.Open()
            cmd.CommandText = text
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Calls a method (a handler gets sender and e) or reads a field, private ones too.</summary>
    Private Shared Function Member(ByVal obj As Object, ByVal name As String, Optional ByVal args() As Object = Nothing) As Object
        Dim t As Type = obj.GetType()
        Do
            Dim found() As Reflection.MemberInfo = t.GetMember(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or
                                                                 Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            If found.Length > 0 Then
                If TypeOf found(0) Is Reflection.FieldInfo Then Return CType(found(0), Reflection.FieldInfo).GetValue(obj)
                Return CType(found(0), Reflection.MethodInfo).Invoke(obj, If(args, {Nothing, EventArgs.Empty}))
            End If
            t = t.BaseType
        Loop
    End Function

    Private Shared Function Ctl(ByVal frm As Form, ByVal name As String) As Control
        Return frm.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' The roll of the 2025/07/20 election and its changes: 1001 死亡 6/10 (host), 1003 県外転出 6/15 (選管),
    ''' 1004 県内転出 5/1, 1005 補正登録 6/20; then the tables the login makes, made by the login's own step.
    ''' </summary>
    Private Shared Function Roll() As TestDatabase
        Dim tdb As New TestDatabase()
        Const D As String = "'0','2025-07-20 00:00:00'"
        Sql(tdb, "INSERT INTO TORMEDEX (c_id,c_key,c_data,c_wk,c_swk) VALUES ('R2','01','衆議院議員総選挙','1','0'),('25','0','通常','','');" &
                 "INSERT INTO 選挙情報 (ID,執行日,選挙種別,選挙名称) VALUES (1,'2025-07-20 00:00:00','01','衆議院選挙');" &
                 "INSERT INTO 汎用マスタ (ID,CodeI,DataS) VALUES ('CHR00',12,'県外転出'),('CHR00',13,'県内転出'),('CHR00',41,'死亡'),('CHR01',33,'４か月抹消'),('CHR01',34,'補正登録'),('CHR01',61,'在外移転');" &
                 "INSERT INTO 選挙人台帳 (個人番号,名簿区分,執行日,投票区コード,簿冊番号,頁番号,行番号,漢字氏名) VALUES (1001," & D & ",'001',1,1,1,'山田 太郎')," &
                 "(1002," & D & ",'001',1,1,2,'山田 花子'),(1003," & D & ",'002',1,1,1,'鈴木 一郎'),(1004," & D & ",'003',1,1,1,'佐藤 美紀'),(1005," & D & ",'002',1,1,2,'田中 次郎');" &
                 "INSERT INTO 選挙人異動情報 (個人番号,名簿区分,執行日,異動日,異動事由種別,異動事由コード,異動処理日,異動修正区分) VALUES (1001," & D & ",20250610,0,41,'2025-06-11','0')," &
                 "(1003," & D & ",20250615,0,12,'2025-06-16','1'),(1004," & D & ",20250501,0,13,'2025-05-02','0'),(1005," & D & ",20250620,1,34,'2025-06-21','0')")
        AppGlobal.DB.OpenConnection()
        Using login As New Login()
            Member(login, "InitializeErrorBox", {login, AppGlobal.System})
            Member(login, "valueInitialize", {})
        End Using
        Sql(tdb, "INSERT INTO 投票区情報 (投票区コード,投票区名,開票区コード) VALUES ('001','第１投票区','01'),('002','第２投票区','01'),('003','第３投票区','02');" &
                 "INSERT INTO 開票区情報 (開票区コード,開票区名) VALUES ('01','中央開票区'),('02','北開票区'),('03','南開票区'),('04','西開票区');" &
                 "INSERT INTO 行政区情報 (行政区コード,行政区名) VALUES ('1','東区'),('2','西区');" &
                 "INSERT INTO 行政区内開票区情報 (行政区コード,開票区コード) VALUES ('1','01'),('1','03'),('2','02'),('2','04')")
        AppGlobal.Election.GetData(AppGlobal.DB)
        Return tdb
    End Function

    ''' <summary>The print-out of a book (a line "cell TAB text" per cell) made by act; Nothing when nothing was printed.</summary>
    Private Shared Function PrintOut(ByVal book As String, ByVal act As Action) As String()
        Dim file As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PrintOut", book & "_" & AppGlobal.User.UserID & ".xlsx.txt")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        act()
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file), Nothing)
    End Function

    ''' <summary>Opens the list set up as a caller sets it, gives a period of change dates, presses 印刷開始: the names printed.</summary>
    Private Shared Function Movers(ByVal setup As Action(Of _06_異動者一覧), ByVal from As Date, ByVal till As Date,
                                   Optional ByVal change As Action(Of _06_異動者一覧) = Nothing, Optional ByRef message As String = Nothing,
                                   Optional ByRef lines() As String = Nothing) As String()
        Dim msg As String = Nothing
        lines = PrintOut("異動者一覧",
            Sub()
                Using frm As New _06_異動者一覧()
                    setup(frm)
                    frm.Show()
                    If from <> Nothing Then
                        CType(Ctl(frm, "_opt_day_0"), RadioButton).Checked = True
                        Ctl(frm, "_i_day_0").Text = AppGlobal.Format.ToJP(from, "gggy年M月d日")
                        Ctl(frm, "_i_day_1").Text = AppGlobal.Format.ToJP(till, "gggy年M月d日")
                    End If
                    If change IsNot Nothing Then change(frm)
                    Member(frm, "Command2_Click", {Ctl(frm, "_Command2_0"), EventArgs.Empty})
                    msg = Ctl(frm, "job_msg").Text
                End Using
            End Sub)
        message = msg
        If lines Is Nothing Then Return Nothing
        Return lines.Where(Function(l) l.StartsWith("F") AndAlso Not l.StartsWith("F2" & vbTab)).Select(Function(l) l.Split(vbTab)(1)).ToArray()
    End Function

    Private Shared ReadOnly Day As New Date(2025, 7, 20)

    ''' <summary>ホスト連携_異動データ取込 [異動者一覧]: the election day and the earliest acceptance start, then a period.</summary>
    <Fact>
    Public Sub HostImportCallerListsExactlyTheMoversOfThePeriod()
        Using tdb As TestDatabase = Roll()
            Dim lines() As String = Nothing
            Dim names() As String = Movers(Sub(f)
                                               f.p_kDate = New Date(2025, 7, 4)
                                               f.p_sDayVal = Day
                                           End Sub, New Date(2025, 6, 1), New Date(2025, 6, 30), lines:=lines)
            Assert.Equal({"山田 太郎", "鈴木 一郎", "田中 次郎"}, names)
            Assert.Contains("K3" & vbTab & "死亡", lines)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyPeriodAnswersThatThereIsNothingToPrint()
        Using tdb As TestDatabase = Roll()
            Dim message As String = Nothing
            Assert.Null(Movers(Sub(f) f.p_sDayVal = Day, New Date(2025, 7, 1), New Date(2025, 7, 31), message:=message))
            Assert.Equal("印刷の対象となるデータは有りませんでした。", message)
        End Using
    End Sub

    ''' <summary>修正区分: 選管 alone keeps the changes marked "1" and drops the host-imported ones.</summary>
    <Fact>
    Public Sub ElectionBoardAloneDropsHostImportedChanges()
        Using tdb As TestDatabase = Roll()
            Assert.Equal({"鈴木 一郎"}, Movers(Sub(f) f.p_sDayVal = Day, New Date(2025, 6, 1), New Date(2025, 6, 30),
                                                Sub(f) CType(Ctl(f, "chk_jType_0"), CheckBox).Checked = False))
        End Using
    End Sub

    ''' <summary>
    ''' 情報修正_一覧形式_４ヶ月抹消一括 [抹消者一覧]: with the removal date only the voters registered for it are listed,
    ''' with all their changes, under the title naming the date.
    ''' </summary>
    <Fact>
    Public Sub FourMonthListCallerListsOnlyTheRegisteredRemovals()
        Using tdb As TestDatabase = Roll()
            Sql(tdb, "INSERT INTO 一括登録４抹情報 (個人番号,名簿区分,執行日,指定抹消対象日,抹消対象異動事由コード) VALUES (1003,'0','2025-07-20 00:00:00',20251015,12);" &
                     "INSERT INTO 選挙人異動情報 (個人番号,名簿区分,執行日,異動日,異動事由種別,異動事由コード,異動処理日) VALUES (1003,'0','2025-07-20 00:00:00',20251016,1,33,'2025-10-16')")
            Dim lines() As String = Nothing
            Assert.Equal({"鈴木 一郎", "鈴木 一郎"}, Movers(Sub(f)
                                                            f.p_sDayVal = Day
                                                            f.p_mDate = New Date(2025, 10, 15)
                                                        End Sub, Nothing, Nothing, lines:=lines))
            Assert.Contains("A1" & vbTab & "４か月抹消一括登録抹消者一覧表（抹消の対象日付：令和07年10月15日）　1 衆議院選挙", lines)
            Assert.Contains("K4" & vbTab & "４か月抹消", lines)
        End Using
    End Sub

    ''' <summary>AcceptSelectList [人数一覧] (FormSelector.Show_06_異動者一覧): the voter's attribute ticks its box.</summary>
    <Fact>
    Public Sub NumberListCallerTicksTheVotersAttribute()
        Using tdb As TestDatabase = Roll()
            Assert.Equal({"鈴木 一郎", "田中 次郎"}, Movers(Sub(f)
                                                            f.p_Zok = "船員"
                                                            f.p_sDayVal = Day
                                                        End Sub, New Date(2025, 6, 15), New Date(2025, 6, 20),
                                                        Sub(f) Assert.True(CType(Ctl(f, "chk21"), CheckBox).Checked)))
        End Using
    End Sub

    ''' <summary>
    ''' 端末情報登録 → [管轄区設定] → [設定一覧]: the terminals' stored counting districts fill xlsx\管轄区設定一覧.xlsx
    ''' (rows added past its three), which is previewed in Excel and saved where the user says.
    ''' </summary>
    <Fact>
    Public Sub TerminalDistrictListComesOutAsXlsxAndPrint()
        Using tdb As TestDatabase = Roll()
            ' The runner shadow-copies the program, which looks for its templates beside itself.
            Dim exeDir As String = Path.Combine(Path.GetDirectoryName(GetType(Login).Assembly.Location), "xlsx")
            Directory.CreateDirectory(exeDir)
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "xlsx", "管轄区設定一覧.xlsx"), Path.Combine(exeDir, "管轄区設定一覧.xlsx"), True)
            Dim saved As String = Path.Combine(tdb.Folder, "list.xlsx")
            Using frm As New 端末情報登録_管轄区設定(AppGlobal.Terminal),
                  t As New Timer With {.Interval = 100, .Enabled = True}
                frm.Show()
                Dim id As String = CType(Member(frm, "mMstConstituency"), Constituency).TerminalRestrictionID
                Sql(tdb, "INSERT INTO 汎用マスタ (ID,設定端末,CodeI,CodeS) VALUES ('" & id & "','PC1',2,'01'),('" & id & "','PC1',2,'03'),('" & id & "','PC2',2,'02'),('" & id & "','PC2',2,'04')")
                ' Mono's save dialog is a form: the file name goes into its name box, then [Save]. It opens in the
                ' last folder it used, which an earlier test may have removed, and then stops to say that its
                ' fallback, the Desktop, does not exist.
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
                AddHandler t.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o IsNot frm AndAlso o.Visible).ToList()
                                           f.Controls.OfType(Of ComboBox)().First(Function(c) c.Text.EndsWith(".xlsx")).Text = saved
                                           f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
                                       Next
                                   End Sub
                Dim lines() As String = PrintOut("管轄区設定一覧", Sub() Member(frm, "BtnPrint_Click"))
                Assert.Equal({"A4" & vbTab & "PC1", "B4" & vbTab & "東区", "C4" & vbTab & "中央開票区"}, lines.Where(Function(l) l.Contains("4" & vbTab)))
                Assert.DoesNotContain(lines, Function(l) l.Contains("**"))
            End Using
            Using book As New OfficeOpenXml.ExcelPackage(New FileInfo(saved))
                Assert.Equal({"PC2", "西区", "西開票区"}, {"A7", "B7", "C7"}.Select(Function(a) book.Workbook.Worksheets(1).Cells(a).Text))
            End Using
        End Using
    End Sub
End Class
