' Swaps the KEN_add and KEN_add2 tables of the connected database (DB) for the same tables of a
' chosen MDB file. Before each swap it saves the connected rows into a [table_OLD] table inside
' that MDB, and it can restore them later. 参照 picks the file, 読込 opens it through clsOperateMDB
' and fills the left grids with sample rows, and a table choice looks each sampled key up in DB
' and fills the right grids. 実行 backs up and then replaces both tables, and 復元 copies each
' [table_OLD] back and drops it. 実行 and 復元 use the MDB connection that 読込 opens, so 読込 has to run
' first. Option Compare Text makes every string =, Select Case and Like test here
' case-insensitive.
Option Compare Text

Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Public Class サーバー管理_メンテナンスデータ処理

    '
    ' データベース操作用
    Private mdbDatabase As clsOperateMDB
    '
    '  OleDbAadapterオブジェクト
    Private mdbAdapter As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Adapters for the two left sample grids, one per table; getAllDGV gives each a new
    ''' SelectCommand on every read.
    ''' </summary>
    Private mdbAdapter_DGV As New OleDb.OleDbDataAdapter
    Private mdbAdapter2_DGV As New OleDb.OleDbDataAdapter
    '
    '  DataSetオブジェクト
    Private mdbDataSet_DGV As New DataSet("DataName")
    ''' <summary>
    ''' Each set holds the single table that getAllDGV fills and reads back by the name "DataName"
    ''' or "DataName2".
    ''' </summary>
    Private mdbDataSet2_DGV As New DataSet("DataName2")
    ''' <summary>
    ''' backupMDBTableDrop and exportSQLTable use this set together with the field mdbAdapter. The
    ''' export fills a table named after each backup (KEN_add_OLD, KEN_add2_OLD). mdbRecordCheck and
    ''' createMDBTable declare locals with these names, which hide the fields inside those methods.
    ''' </summary>
    Private mdbDataSet As New DataSet
    '
    '  DataTableオブジェクト
    Private mdbDataTable As New DataTable '
    '  DataRowオブジェクト
    Private mdbDataRow As DataRow

    '  保持用
    Private mdbFileName As String          '  ファイル名記憶変数
    ''' <summary>
    ''' Row counts of the connected KEN_add and KEN_add2 tables. showDGV縮約 sets them, and the combo
    ''' handler shows them again once both right grids are loaded.
    ''' </summary>
    Private SQLServerデータ数, SQLServerデータ数2 As Integer

    ''' <summary>
    ''' Pairs with the InitializeErrorBox call made in Form_Load.
    ''' </summary>
    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' 後処理を行う
        Call DisposeErrorBox()
    End Sub

    ''' <summary>
    ''' The default path is a folder, not a file, so it does not match *.mdb and TextChanged does
    ''' not enable 読込 for it.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeErrorBox(Me, AppGlobal.System)

        'データベース内容の状況表示
        lbl状態.Text = "データの入替状態"

        'パスの初期値をAppの直下とする。
        txtファイル.Text = My.Application.Info.DirectoryPath + "\"
    End Sub

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)


    '参照ボタンのクリック
    Private Sub cmd参照_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd参照.Click

        Dim str保存ファイル名 As String = ""
        Dim str保存先フォルダー As String = ""
        Dim strエラー情報 As String = ""

        ' The box holds either a folder (the initial value) or a chosen file. Example:
        ' "C:\App\x.mdb" is not a directory, so GetDirectoryName gives "C:\App" as the dialog's
        ' start.
        If System.IO.Directory.Exists(txtファイル.Text) = True Then
            str保存先フォルダー = txtファイル.Text
        Else
            str保存先フォルダー = System.IO.Path.GetDirectoryName(txtファイル.Text)
        End If

        ' str保存ファイル名 starts empty, so the dialog opens without a preset name.
        If ファイル参照(str保存先フォルダー, str保存ファイル名, strエラー情報) = True Then
            txtファイル.Text = str保存ファイル名
        Else
            ' A cancelled dialog leaves strエラー情報 empty, so only an exception raised around the
            ' dialog shows a message.
            If strエラー情報 <> "" Then
                Me.ShowErrorBox(User, "ファイル指定時にエラーが発生しました" & vbCrLf & "(" & strエラー情報 & ")")
            End If
        End If

    End Sub


    ''<summary>
    ''ファイル参照時
    ''</summary>
    ''
    Private Function ファイル参照(ByVal str保存先フォルダー As String, _
                        ByRef str保存ファイル名 As String, _
                        ByRef strエラー情報 As String _
                        ) As Boolean

        Dim flgRetrun As Boolean = False    '  戻り値
        ' A save dialog lets the user name a file that does not exist yet (CheckFileExists False),
        ' with no overwrite prompt; only the folder must exist. The function returns True and
        ' fills str保存ファイル名 only when the dialog ends with OK. An exception gives False and its
        ' message in strエラー情報.
        Dim objDG As New System.Windows.Forms.SaveFileDialog


        '  [ mdb参照dlgオープン ] ボタン
        '
        '  もし、エラーが発生したら、
        '  処理を中断する。
        Try
            With objDG
                .Title = "● 読込のＭＤＢファイルを選択"
                .Filter = "ＭＤＢファイル(*.mdb)|*.mdb"
                .FileName = str保存ファイル名
                .InitialDirectory = str保存先フォルダー
                .CheckPathExists = True
                .CheckFileExists = False
                .OverwritePrompt = False
                .RestoreDirectory = True

                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    str保存ファイル名 = .FileName
                    flgRetrun = True
                End If
            End With
        Catch objEx As Exception
            strエラー情報 = objEx.Message
        Finally

        End Try

        Dim testSelect As String = ""
        Dim testFILE1 As String = ""

        testSelect = str保存ファイル名
        testFILE1 = str保存先フォルダー
        testSelect = testSelect.Replace(".mdb", "")

        ' Stored only when the dialog returned OK; on cancel the earlier choice stays, as it does in
        ' the text box. String.Replace is ordinal and ignores Option Compare Text, so ".MDB"
        ' stays. The folder stays too, so 読込 opens the chosen file: "C:\App\x.mdb" gives "C:\App\x".
        If flgRetrun = True Then mdbFileName = testSelect

        Return flgRetrun

    End Function

    '読込ボタン Click
    Private Sub cmd読込_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd読込.Click

        ' mdbFileName is assigned only in ファイル参照, so the file opened here is the last one chosen
        ' through 参照, even if the path box was edited by hand afterwards.
        Dim mdbCommandBuilder As System.Data.OleDb.OleDbCommandBuilder

        Dim frmHourglasT As Boolean

        frmHourglasT = Me.Enabled
        ' The form stays disabled while the MDB is opened and the samples are read, which blocks
        ' other clicks during that time.
        Me.Enabled = False

        Dim frmMdbFILE_NAME1 As String = mdbFileName    '記録ファイル名１
        Dim blnCheck As Boolean = True
        ' This builder is attached to the shared mdbAdapter only for the length of this handler
        ' and is disposed at its end; exportSQLTable attaches its own.
        mdbCommandBuilder = New OleDbCommandBuilder(mdbAdapter)

        ' Each read replaces the previous clsOperateMDB. getAllDGV, mdbRecordCheck, the drop and
        ' create helpers, the import and the restore all take its mConnection.
        mdbDatabase = New clsOperateMDB

        ' Example: mdbFileName "C:\App\x" gives "C:\App\x.mdb".
        Dim sMDB_tb As String = frmMdbFILE_NAME1 & ".mdb"
        mdbDatabase.OpenConnection(sMDB_tb)

        getAllDGV()

        ' The server rows on the right were matched to the sample of an earlier read. They and the
        ' flags of showDGV縮約 are cleared, so the table shown loads them again for the new sample.
        Textbox.Text = ""
        Textbox2.Text = ""
        DGV右view.Rows.Clear()
        DGV右2view.Rows.Clear()

        Me.Enabled = True

        '上記ファイル読込終了後、コントロールのテーブル情報も入れる。
        ' No selection is tested directly: .NET's GetItemText gives "" for Nothing, Mono's throws.
        If cmbテーブル名.SelectedItem Is Nothing Then

            Me.ShowInformationBox(Me, "【" & sMDB_tb & "】ファイルの読込が成功しました。")
            msg状態.Visible = True
            msg状態.Text = "ＭＤＢの「KEN_add」、「KEN_add2」データ取得_【済み】"
            Application.DoEvents()
            cmbテーブル名.Enabled = True
            ' KEN_add is the table shown first. Setting Text to an item's text selects that item,
            ' and the SelectedIndexChanged that follows loads the server side.
            cmbテーブル名.Text = "KEN_add"
        Else
            ' A later read loads the server side of the table already chosen.
            cmbテーブル名_SelectedIndexChanged(cmbテーブル名, EventArgs.Empty)
        End If

        mdbCommandBuilder.Dispose()
        mdbCommandBuilder = Nothing

    End Sub


    '
    'mdb内証拠データ接続後データベースの全体読込。
    Private Function getAllDGV() As Boolean

        '
        '"getAllDGV_Result" は、
        '  "mdbSELECT"メソッドを使用して、
        '  SELECT文を実行した疑似テーブル
        '
        Dim getAllDGV_Result As DataTable
        Dim getAllDGV_Result2 As DataTable

        ' Reads two samples from the open MDB into the left grids and always returns True; a
        ' failing query is not caught here and reaches 読込.
        Dim flgRetrun As Boolean = True

        msg状態.Visible = True
        msg状態.Text = "ＭＤＢの「KEN_add」、「KEN_add2」データ取得中"

        ' Ordering by rnd([ID]) makes the TOP 20 a random sample of KEN_add. KEN_add2 has no ORDER
        ' BY, so its 19 rows are simply the first the engine returns.
        Dim mdbSelectD_tb1 = "SELECT TOP 20 * FROM [KEN_add] ORDER BY rnd([ID])"
        Dim mdbSelectD_tb2 = "SELECT TOP 19 * FROM [KEN_add2]"

        '  SELECT文実行
        Dim mdbCommand As System.Data.OleDb.OleDbCommand
        mdbCommand = New OleDbCommand(mdbSelectD_tb1, mdbDatabase.mConnection)
        mdbAdapter_DGV.SelectCommand = mdbCommand
        ' mdbDataSet_DGV is a field, so the rows of an earlier read are cleared before Fill adds the
        ' new ones.
        mdbDataSet_DGV.Clear()
        mdbAdapter_DGV.Fill(mdbDataSet_DGV, "DataName")
        getAllDGV_Result = mdbDataSet_DGV.Tables("DataName")

        ' Setting RowCount to 0 first drops the rows of an earlier read, so the grid ends with one
        ' row per fetched record. Example: 20 records give rows 0 to 19, which check読込 later walks
        ' for the column-0 keys.
        DGV左view.RowCount = 0
        DGV左view.RowCount = getAllDGV_Result.Rows.Count

        For i As Integer = 0 To getAllDGV_Result.Rows.Count - 1
            For A As Integer = 0 To getAllDGV_Result.Columns.Count - 1
                ' Cells are filled by position, so the grid needs at least as many columns as the
                ' query returns, in the same order. String.Empty is passed as GetString's
                ' fallback.
                DGV左view.Item(A, i).Value = Me.GetString(getAllDGV_Result.Rows(i)(A), String.Empty)
            Next
        Next

        ' The fixed indices need at least 10 columns here and 7 in DGV左2view.
        DGV左view.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV左view.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV左view.Columns(7).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV左view.Columns(9).SortMode = DataGridViewColumnSortMode.NotSortable

        DGV左view.Columns(0).Resizable = DataGridViewTriState.False
        DGV左view.Columns(2).Resizable = DataGridViewTriState.False
        DGV左view.Columns(7).Resizable = DataGridViewTriState.False
        DGV左view.Columns(9).Resizable = DataGridViewTriState.False


        '  SELECT文実行
        Dim mdbCommand2 As System.Data.OleDb.OleDbCommand
        mdbCommand2 = New OleDbCommand(mdbSelectD_tb2, mdbDatabase.mConnection)
        mdbAdapter2_DGV.SelectCommand = mdbCommand2
        mdbDataSet2_DGV.Clear()
        mdbAdapter2_DGV.Fill(mdbDataSet2_DGV, "DataName2")
        getAllDGV_Result2 = mdbDataSet2_DGV.Tables("DataName2")

        DGV左2view.RowCount = 0
        DGV左2view.RowCount = getAllDGV_Result2.Rows.Count

        For i2 As Integer = 0 To getAllDGV_Result2.Rows.Count - 1
            For A2 As Integer = 0 To getAllDGV_Result2.Columns.Count - 1
                DGV左2view.Item(A2, i2).Value = Me.GetString(getAllDGV_Result2.Rows(i2)(A2), String.Empty)
            Next
        Next

        DGV左2view.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV左2view.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV左2view.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV左2view.Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable

        DGV左2view.Columns(0).Resizable = DataGridViewTriState.False
        DGV左2view.Columns(1).Resizable = DataGridViewTriState.False
        DGV左2view.Columns(2).Resizable = DataGridViewTriState.False
        DGV左2view.Columns(6).Resizable = DataGridViewTriState.False

        Return flgRetrun

    End Function

    '全てのDGVにレコードを表示する。
    Private Function showDGV縮約(ByRef strTableName As String _
                                 , ByVal wMDB_ID() As String _
                                 , ByVal wMDB_h1() As String) As Boolean
        ' Looks up each left-grid key in the connected database and writes the match into the
        ' right grid at the same row index. The full-table read below serves only for the row
        ' count and the empty-table warning. Returns False when DB is missing or not created, or
        ' when that first read throws.
        If DB Is Nothing Then Return False
        If DB.IsCreated() = False Then Return False

        msg状態.Visible = True
        msg状態.Text = "接続中データベースの↓『" & strTableName & "』のテーブルデータの読込中"

        Dim flgRetrun As Boolean = True

        '
        '全てのデータをSELECTするSQL文を設定
        Dim sqlSelect As String = "SELECT * FROM [" & strTableName & "]"
        '
        'SQL実行
        Dim dtForADO As DataTable = Nothing
        Try
            dtForADO = DB.GetDataTable(sqlSelect)

            ' An empty table only brings a warning. The lookups below still run, each finds no
            ' row, and its right row turns gray.
            If (dtForADO.Rows.Count < 1) Then
                Dim msg As String = "接続中データベースの『" & strTableName & "』テーブルには↓情報が変更されているか、↓データが入ってない可能性があります。↓この画面を閉じた後、↓編集をやりなおして状態を確認してください。↓尚、実行を行うとMDBの『" & strTableName & "』データが↓接続中データベースに書込み出来ます。"
                Me.ShowErrorBox(User, msg, Nothing, sqlSelect)
            End If

        Catch ex As Exception
            Me.ShowErrorBox(User, "接続中データベースの『" & strTableName & "』取得中にエラーが発生しました。", ex, sqlSelect)

            If Not dtForADO Is Nothing Then
                '
                'データの読み込みエラー（SQLの書式が間違っている）
                '追加エラーメッセージを追加
                dtForADO.Dispose()
            End If
            Return False
        End Try

        lblRightRecord.Visible = True

        ' The count goes into the field of the table just read, so the combo handler can show it
        ' later without a new query.
        If strTableName = "KEN_add" Then
            SQLServerデータ数 = dtForADO.Rows.Count
            lblRightRecord.Text = SQLServerデータ数

        Else
            SQLServerデータ数2 = dtForADO.Rows.Count
            lblRightRecord.Text = SQLServerデータ数2
        End If

        ' G is the last row index of the matching left grid; with an empty grid it is -1 and the
        ' loop does not run.
        Dim G As Integer

        If strTableName = "KEN_add2" Then
            G = DGV左2view.RowCount - 1
        Else
            G = DGV左view.RowCount - 1
        End If


        For iA As Integer = 0 To G
            Dim sqlSelect2 As String = "SELECT * FROM [" & strTableName & "]"

            ' KEN_add rows are matched on ID taken from wMDB_ID, and every other table on h1 taken
            ' from wMDB_h1. Both arrays hold column 0 of the left grids, so that column must carry
            ' ID and h1 respectively. The value from GetSqlStringValue is appended as the right
            ' side of the comparison.
            Select Case strTableName
                Case "KEN_add"
                    Dim wMDBIDRenew As String = wMDB_ID(iA)
                    sqlSelect2 &= " WHERE ID = " & Me.GetSqlStringValue(wMDBIDRenew)

                Case Else
                    Dim wMDB_h1Renewal As String = wMDB_h1(iA)
                    sqlSelect2 &= " WHERE h1 = " & Me.GetSqlStringValue(wMDB_h1Renewal)

            End Select

            Dim dtForADO2 As DataTable = Nothing
            ' This lookup runs outside the Try, so a query error here leaves the whole method with
            ' the exception.
            dtForADO2 = DB.GetDataTable(sqlSelect2)

            Dim dr2 As DataRow = Nothing
            Try
                dr2 = dtForADO2.NewRow

                If Not dtForADO2 Is Nothing Then
                    If strTableName = "KEN_add" Then

                        Dim rtn As String
                        rtn = "①"
                        ' The flag is set before any cell is copied, so KEN_add counts as loaded
                        ' even when every lookup fails.
                        Textbox.Text = rtn
                        '②で取り込んだレコードのDGVに表示する。
                        With Me.DGV右view
                            ' Rows.Add runs before Rows(0) is read, so a key with no match still
                            ' gets its row; the IndexOutOfRange from the empty result sends it to
                            ' the Catch. This keeps right row iA aligned with left row iA.
                            ' Example: if the third key has no match, right row 2 is added,
                            ' Rows(0) throws, and row 2 stays empty and turns gray. Row iA exists
                            ' only because 読込 cleared this grid beforehand.
                            .Rows.Add()
                            ' Sixteen columns are copied by position. A result with fewer columns
                            ' throws part-way, and the row is then colored in the Catch.
                            .Rows.Item(iA).Cells(0).Value = dtForADO2.Rows(0).Item(0).ToString
                            .Rows.Item(iA).Cells(1).Value = dtForADO2.Rows(0).Item(1).ToString
                            .Rows.Item(iA).Cells(2).Value = dtForADO2.Rows(0).Item(2).ToString
                            .Rows.Item(iA).Cells(3).Value = dtForADO2.Rows(0).Item(3).ToString
                            .Rows.Item(iA).Cells(4).Value = dtForADO2.Rows(0).Item(4).ToString
                            .Rows.Item(iA).Cells(5).Value = dtForADO2.Rows(0).Item(5).ToString
                            .Rows.Item(iA).Cells(6).Value = dtForADO2.Rows(0).Item(6).ToString
                            .Rows.Item(iA).Cells(7).Value = dtForADO2.Rows(0).Item(7).ToString
                            .Rows.Item(iA).Cells(8).Value = dtForADO2.Rows(0).Item(8).ToString
                            .Rows.Item(iA).Cells(9).Value = dtForADO2.Rows(0).Item(9).ToString
                            .Rows.Item(iA).Cells(10).Value = dtForADO2.Rows(0).Item(10).ToString
                            .Rows.Item(iA).Cells(11).Value = dtForADO2.Rows(0).Item(11).ToString
                            .Rows.Item(iA).Cells(12).Value = dtForADO2.Rows(0).Item(12).ToString
                            .Rows.Item(iA).Cells(13).Value = dtForADO2.Rows(0).Item(13).ToString
                            .Rows.Item(iA).Cells(14).Value = dtForADO2.Rows(0).Item(14).ToString
                            .Rows.Item(iA).Cells(15).Value = dtForADO2.Rows(0).Item(15).ToString
                        End With


                    ElseIf strTableName = "KEN_add2" Then


                        Dim rtn2 As String
                        rtn2 = "②"
                        Textbox2.Text = rtn2

                        With Me.DGV右2view
                            .Rows.Add()
                            ' Seven columns, 0 to 6, are copied for KEN_add2.
                            .Rows.Item(iA).Cells(0).Value = dtForADO2.Rows(0).Item(0).ToString
                            .Rows.Item(iA).Cells(1).Value = dtForADO2.Rows(0).Item(1).ToString
                            .Rows.Item(iA).Cells(2).Value = dtForADO2.Rows(0).Item(2).ToString
                            .Rows.Item(iA).Cells(3).Value = dtForADO2.Rows(0).Item(3).ToString
                            .Rows.Item(iA).Cells(4).Value = dtForADO2.Rows(0).Item(4).ToString
                            .Rows.Item(iA).Cells(5).Value = dtForADO2.Rows(0).Item(5).ToString
                            .Rows.Item(iA).Cells(6).Value = dtForADO2.Rows(0).Item(6).ToString
                        End With

                    End If
                End If

            Catch ex As Exception
                ' Only row iA is colored, and it exists because Rows.Add ran before the read that
                ' failed. The loop then goes on with the next key.
                If Not dtForADO2 Is Nothing Then

                    If strTableName = "KEN_add" Then
                        '//取得できなかったらグレーにする。

                        For i As Integer = 0 To 14
                            Me.DGV右view.Rows(iA).Cells(i).Style.BackColor = Color.FromArgb(224, 224, 224) 'グレー
                        Next i

                    ElseIf strTableName = "KEN_add2" Then
                        '//取得できなかったらグレーにする。
                        For i As Integer = 0 To 6
                            Me.DGV右2view.Rows(iA).Cells(i).Style.BackColor = Color.FromArgb(224, 224, 224)
                        Next i
                    End If

                End If

            End Try

        Next

        ' Returns True whenever the loop completes, whether or not rows turned gray.
        Return flgRetrun

    End Function


    '左側のコンボボックス選択に依存して、該当テーブルのレコードデータを表示する。
    Private Sub cmbテーブル名_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbテーブル名.SelectedIndexChanged

        ' Runs on each user selection and also when 読込 calls it to reload the server side. The MDB
        ' count is refreshed every time, but the server lookup runs inside check読込 only while a
        ' right-grid flag is empty.
        Me.InitializeErrorBox(Me, AppGlobal.System)

        ' check読込 reads this label and passes its text to showDGV縮約 as the server table name.
        Me.lblテーブル名.Text = Me.cmbテーブル名.Text

        ' The display text of the selected item drives the MDB count and the grid switch below.
        Dim wTableName = Me.cmbテーブル名.GetItemText(cmbテーブル名.SelectedItem)

        'データベース内のMDBレコード数の状況表示
        mdbRecordCheck(wTableName)

        check読込(wTableName)

        '//↓ここのif文は ５月のバイナリー納品時に追加したものです。
        If Me.cmbテーブル名.GetItemText(Me.cmbテーブル名.SelectedItem) = "KEN_add2" Then
            ' Only the pair of grids for the chosen table is visible, and any name other than
            ' KEN_add2 shows the KEN_add pair.
            DGV左view.Visible = False
            DGV左2view.Visible = True
            DGV右view.Visible = False
            DGV右2view.Visible = True

            ' Both flags set means check読込 skipped showDGV縮約, so the stored count is shown.
            ' Otherwise showDGV縮約 has just written lblRightRecord itself.
            If Not (Textbox2.Text = "" Or Textbox.Text = "") Then
                Me.lblRightRecord.Text = SQLServerデータ数2
            End If

        Else
            DGV左view.Visible = True
            DGV左2view.Visible = False
            DGV右view.Visible = True
            DGV右2view.Visible = False

            If Not (Textbox.Text = "" Or Textbox2.Text = "") Then
                '左側のMDBデータレコードを無事に画面表示した後、右側のSQLServerのデータをコントロール上に保持する。
                Me.lblRightRecord.Text = SQLServerデータ数
            End If
        End If

    End Sub
    '



    ' カウントデータ取得
    '
    Private Function mdbRecordCheck(ByVal strTableName As String) As Boolean

        '  カウントデータ取得SQL
        Dim mdbSelectDataCount = "SELECT COUNT(*) FROM [" & strTableName & "]"
        ' Counts the rows of the named table in the open MDB and shows the number in
        ' lblLeftRecord. No Return is reached, so the function yields False.
        Dim mdbAdapter As OleDbDataAdapter = New OleDb.OleDbDataAdapter
        '  DataSetオブジェクト
        Dim mdbDataSet As DataSet = New DataSet("DataName_S")
        '  DataTableオブジェクト
        Dim mdbDataTable As DataTable '
        '  SQL実行
        Dim mdbCommand As OleDbCommand = New OleDbCommand(mdbSelectDataCount, mdbDatabase.mConnection)
        mdbAdapter.SelectCommand = mdbCommand
        mdbAdapter.Fill(mdbDataSet, "DataName_S")
        mdbDataTable = mdbDataSet.Tables("DataName_S")

        ' COUNT(*) returns one row with one column, so Rows(0).Item(0) is the count.
        Me.lblLeftRecord.Text = Me.GetString(mdbDataTable.Rows(0).Item(0), String.Empty)


    End Function

    ' 
    'リストビューの読込確認 ボタン
    '
    Private Function check読込(ByVal strTableName As String) As Boolean

        ' 読込 stays disabled after a table is chosen. txtファイル_TextChanged is the only code here
        ' that enables it again, and only for a path matching *.mdb.
        Me.cmd読込.Enabled = False

        'テーブルデータ保持 DataTable定義
        Dim dtData_DGV As DataTable = New DataTable

        Dim flgRetrun As Boolean

        'タイトル名を保持する変数
        Dim SQLServerテーブル名 As String = CType(Me.lblテーブル名.Text, String)

        Me.ShowInformationBox(Me, "接続中のデータベース↓『" & strTableName & "』  テーブルの読込をします。")
        '
        '
        msg状態.Visible = True
        msg状態.Text = "接続中データベースの『" & strTableName & "』のテーブルデータの読込中"

        ' DoEvents lets the status text paint before the lookups, which run on this same thread.
        Application.DoEvents()

        Dim GYO1 As Integer

        GYO1 = Me.DGV左view.Rows.Count - 1
        ' New String(GYO1) {} makes GYO1 + 1 elements. Example: 20 rows give GYO1 = 19 and g2(0)
        ' to g2(19); an empty grid gives GYO1 = -1 and an empty array.
        Dim g2() As String = New String(GYO1) {}

        If DGV左view.RowCount > 0 Then
            For i1 As Integer = 0 To Me.DGV左view.Rows.Count - 1
                ' Both key arrays are always built, and showDGV縮約 picks one by table name.
                g2(i1) = DGV左view.Item(0, i1).Value
            Next
        End If

        Dim GYO2 As Integer = Me.DGV左2view.Rows.Count - 1
        Dim G_2() As String = New String(GYO2) {}

        If DGV左2view.RowCount > 0 Then
            For i2 As Integer = 0 To Me.DGV左2view.Rows.Count - 1
                G_2(i2) = DGV左2view.Item(0, i2).Value

            Next
        End If

        ' showDGV縮約 runs until both flags are set. After both tables are loaded, switching the
        ' combo only swaps the grids and shows the stored counts, until 読込 clears the flags.
        If Textbox.Text = "" Or Textbox2.Text = "" Then
            flgRetrun = showDGV縮約(SQLServerテーブル名, g2, G_2)
        End If

        msg状態.Visible = True
        msg状態.Text = "接続中データベースの『" & strTableName & "』のテーブルデータの読込_【済み】"

        Application.DoEvents()

        ' Returns False when showDGV縮約 was skipped, since flgRetrun is then never set.
        Return flgRetrun


    End Function

    'メンテナンス閉じる　ボタン
    Private Sub cmd戻る_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd戻る.Click

        'フォームを閉じる
        Me.Close()
    End Sub
    '
    ' 復元　ボタン
    Private Sub cmd復元_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd復元.Click

        '//★この項目は前までの横画面と同じ処理である。

        '  実体化
        Dim flgRetrun As Boolean
        Dim strDataBase As String
        Dim frmHourglasT As Boolean
        ' Restores KEN_add and then KEN_add2 from their _OLD backups. The existence check opens
        ' the file named in txtファイル, while the restore and drop use the connection 読込 opened on
        ' mdbFileName; both name the same file when it was chosen through 参照.
        frmHourglasT = Me.Enabled
        Me.Enabled = False

        msg状態.Visible = True
        msg状態.Text = "【復元中(Restore)】"

        Application.DoEvents()


        strDataBase = Me.txtファイル.Text

        Dim i As Integer
        Dim MDBList As String() = New String() {"KEN_add", "KEN_add2"}


        For i = 0 To MDBList.Length - 1

            Try
                ' Schema errors arrive here as the wrapped Exception that GetSchemaTableConfirm
                ' throws.
                flgRetrun = Me.GetSchemaTableConfirm(strDataBase, MDBList(i))
            Catch ex As Exception
                Me.ShowErrorBox(User, "バックアップの「" & MDBList(i) & "」テーブルの確認中にエラーが発生しました。", ex)
                flgRetrun = False
                Exit For
            End Try

            ' Example: KEN_add_OLD present and KEN_add2_OLD absent. KEN_add is restored and its
            ' backup dropped, then the loop ends at KEN_add2 and 復元 is disabled.
            If flgRetrun = False Then

                Me.ShowInformationBox(Me, "パックアップの「" & MDBList(i) & "」テーブルが↓存在しないため【復元】出来ません。")
                cmd復元.Enabled = False
                Exit For

            Else
                ' Restore, then drop. Once a table is restored its _OLD backup is deleted, so each
                ' backup can be restored only once. A failed restore keeps its backup and stops the loop.
                flgRetrun = restoreSQLTable(MDBList(i))
                If flgRetrun = False Then Exit For

                ' Example: KEN_add gives KEN_add_OLD, the table built by the last 実行.
                Dim NewTableName = MDBList(i) & "_OLD"
                backupMDBTableDrop(NewTableName)

            End If
        Next

        ' flgRetrun holds the result of the last check or restore. The message therefore needs
        ' every step to succeed; the drop's result is not stored.
        If flgRetrun = True Then
            Me.ShowInformationBox(Me, "【復元】が出来ました！")
        End If


        Me.Enabled = True

        msg状態.Text = "復元_【済み】"

        Application.DoEvents()

    End Sub


    '
    '  mdbからSQLServerへ復元(devexp)
    ' 削除行為
    Private Function backupMDBTableDrop(ByVal wMDBTableName As String) As Boolean

        ' Drops a table in the open MDB by running DROP TABLE through Fill on the shared
        ' mdbAdapter. No result set comes back, so nothing is added to mdbDataSet. flgRetrun is
        ' never set, so it returns False, and no caller reads it.
        Dim flgRetrun As Boolean

        '  テーブル削除SQL
        Dim mdbDelete = "DROP TABLE [" & wMDBTableName & "]"

        '  DROP実行
        Dim mdbCommand As System.Data.OleDb.OleDbCommand
        mdbCommand = New OleDbCommand(mdbDelete, mdbDatabase.mConnection)
        ' exportSQLTable sets SelectCommand again before its own Fill, so this replacement does
        ' not reach the export.
        mdbAdapter.SelectCommand = mdbCommand
        mdbAdapter.Fill(mdbDataSet, "mdbTable")

        Return flgRetrun

    End Function


    ''<summary>
    ''接続先データベースよりテーブル名一覧を取得
    ''</summary>
    Public Function GetSchemaTableConfirm(ByVal connectionString As String, ByVal wMDBTableName As String) As Boolean
        ' Reports whether the MDB file at connectionString holds a user table named wMDBTableName
        ' & "_OLD". The parameter is a file path: a separate Jet 4.0 connection is built around
        ' it. Any error is rethrown as a new Exception whose message carries ex.ToString().
        Dim n As Integer
        Dim tblQuery As Microsoft.VisualBasic.Collection
        Dim strTABLE_NAME As String
        Dim flg As Boolean = False

        Dim dtOleSchema As System.Data.DataTable = Nothing
        Dim acconection As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection()
        Try
            Dim strArray As System.Data.OleDb.OleDbConnectionStringBuilder = AppGlobal.DB.GetConnectionStringMdb(0, False)

            ' Example: "C:\App\x.mdb" gives "Provider=Microsoft.Jet.OLEDB.4.0;Data
            ' Source=C:\App\x.mdb;".
            acconection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + connectionString + ";"

            acconection.Open()
            tblQuery = New Microsoft.VisualBasic.Collection()
            ''<summary>
            ''ここでリネームしたテーブル名と合致する物があったら打ち出し。
            ''</summary>
            Dim wMDBTableNameNew = wMDBTableName & "_OLD"

            ' ユーザー作成オブジェクトを調べる
            dtOleSchema = acconection.GetOleDbSchemaTable( _
                                                        System.Data.OleDb.OleDbSchemaGuid.Tables, _
                                                        New Object() {Nothing, Nothing, Nothing, "TABLE"} _
                                                        )

            ' The fourth restriction, TABLE_TYPE = "TABLE", lists only user tables, so views and
            ' system tables are never matched.
            For n = 0 To dtOleSchema.Rows.Count - 1

                strTABLE_NAME = dtOleSchema.Rows(n).Item("TABLE_NAME").ToString()

                ' The first match returns True at once, and "ken_add_old" matches as well as
                ' "KEN_add_OLD".
                If strTABLE_NAME = wMDBTableNameNew Then
                    flg = True
                    GetSchemaTableConfirm = flg
                    Exit Function
                End If
            Next

            acconection.Close()
        Catch ex As System.Exception
            Throw New System.Exception("ＭＤＢ内のテーブル名取得際にのコンストラクタで例外発生" + ex.ToString())
        End Try

        Return flg

    End Function


    'mdb内のテーブル名を取得する。
    '（Dropするのは、あくまでmdb内のテーブルのうち_OLDというテーブルが取得した場合のみ）
    Public Function GetSchemaTableDrop(ByVal connectionString As String, ByVal wMDBTableName As String) As Boolean
        ' Drops each user table in the MDB whose name matches wMDBTableName & "_OLD"; with no
        ' match it drops nothing. The list comes from its own connection to the path, but the DROP
        ' runs on mdbDatabase.mConnection, so both must name the same file. It yields False and
        ' rethrows errors wrapped as GetSchemaTableConfirm does.
        Dim n As Integer
        Dim tblQuery As Microsoft.VisualBasic.Collection
        Dim strTABLE_NAME As String

        Dim dtOleSchema As System.Data.DataTable = Nothing
        Dim acconection As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection()
        Try
            Dim strArray As System.Data.OleDb.OleDbConnectionStringBuilder = AppGlobal.DB.GetConnectionStringMdb(0, False)

            acconection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + connectionString + ";"

            acconection.Open()
            tblQuery = New Microsoft.VisualBasic.Collection()
            ''<summary>
            ''ここでリネームしたテーブル名と合致する物があったら打ち出し。
            ''</summary>
            Dim wMDBTableNameNew = wMDBTableName & "_OLD"

            ' ユーザー作成オブジェクトを調べる
            dtOleSchema = acconection.GetOleDbSchemaTable( _
                                                        System.Data.OleDb.OleDbSchemaGuid.Tables, _
                                                        New Object() {Nothing, Nothing, Nothing, "TABLE"} _
                                                        )

            For n = 0 To dtOleSchema.Rows.Count - 1

                strTABLE_NAME = dtOleSchema.Rows(n).Item("TABLE_NAME").ToString()

                If strTABLE_NAME = wMDBTableNameNew Then
                    backupMDBTableDrop(strTABLE_NAME)
                End If
            Next

            acconection.Close()
        Catch ex As System.Exception
            Throw New System.Exception("ＭＤＢ内のテーブル名取得際にのコンストラクタで例外発生" + ex.ToString())
        End Try

    End Function
    '
    '　作成
    '
    Private Function createMDBTable(ByVal wMDBTableName As String) As Boolean
        ' Rebuilds [name_OLD] in the MDB as an empty copy of [name]. The old backup is dropped,
        ' SELECT INTO copies the columns and rows, and DELETE empties the new table.
        ' exportSQLTable then fills it with the server rows, so the backup keeps the MDB table's
        ' column layout. Errors reach exportSQLTable, which calls this outside its Try blocks.
        Dim FILE_PATH As String = txtファイル.Text

        'データの書込み前に一度mdb内のテーブル名(xxxx_OLD)を取得する。
        GetSchemaTableDrop(FILE_PATH, wMDBTableName)
        Dim flgRetrun As Boolean
        Dim mdbAdapter As OleDbDataAdapter = New OleDb.OleDbDataAdapter

        Dim mdbDataSet As DataSet = New DataSet("INTO_Data")
        Dim mdbCommand As System.Data.OleDb.OleDbCommand
        ' SELECT INTO creates the target table, so any existing _OLD has to be gone first;
        ' GetSchemaTableDrop above sees to that.
        Dim mdbInto = "SELECT * INTO [" & wMDBTableName & "_OLD] FROM [" & wMDBTableName & "]"
        mdbCommand = New OleDbCommand(mdbInto, mdbDatabase.mConnection)
        mdbAdapter.SelectCommand = mdbCommand
        ' Fill only carries out the action query; no rows come back, so the local dataset stays
        ' empty.
        mdbAdapter.Fill(mdbDataSet, "INTO_Data")

        'レコードの削除をする。
        Dim mdbDelete = "DELETE * FROM [" & wMDBTableName & "_OLD]"
        mdbCommand = New OleDbCommand(mdbDelete, mdbDatabase.mConnection)
        mdbAdapter.SelectCommand = mdbCommand
        mdbAdapter.Fill(mdbDataSet, "INTO_Data")

    End Function

    ''' <summary>
    ''' Enables 読込 once the path matches *.mdb, and "X.MDB" matches as well. It never disables the
    ''' button, so a later edit to another text leaves it enabled.
    ''' </summary>
    Private Sub txtファイル_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtファイル.TextChanged

        Dim KEN_nyu1 = Me.txtファイル.Text
        Dim flg As Boolean
        flg = KEN_nyu1 Like "*.mdb"
        If flg = True Then
            Me.cmd読込.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Backs up both connected tables into the MDB and then replaces them with the MDB's tables,
    ''' KEN_add before KEN_add2. Each status text is set after the step it names has returned.
    ''' </summary>
    Private Sub cmd実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd実行.Click

        Dim frmHourglasT As Boolean
        frmHourglasT = Me.Enabled
        Me.Enabled = False

        msg状態.Visible = True
        msg状態.Text = "【実行中】"

        Application.DoEvents()

        Dim MOVE_MDBDB1 As String = "KEN_add"
        Dim MOVE_MDBDB2 As String = "KEN_add2"

        '②で入っているデータをMDBに書込む
        Dim blnOK As Boolean = exportSQLTable(MOVE_MDBDB1)

        msg状態.Visible = True
        msg状態.Text = "SQL Serverの「KEN_add」データ　⇒　ＭＤＢにバックアップ中"
        Application.DoEvents()

        ' AndAlso skips the KEN_add2 backup when the KEN_add backup failed. blnOK is then False,
        ' and neither table is imported.
        blnOK = blnOK AndAlso exportSQLTable(MOVE_MDBDB2)

        msg状態.Visible = True
        msg状態.Text = "SQL Serverの「KEN_add2」データ　⇒　ＭＤＢにバックアップ中"
        Application.DoEvents()

        ' Without both backups the server tables are left as they are.
        If blnOK = False Then
            Me.Enabled = True
            Exit Sub
        End If

        ' importMDBTable reports its own errors, but its result is not read. A failed KEN_add
        ' import therefore stops neither the KEN_add2 import nor the closing message.
        importMDBTable(MOVE_MDBDB1)

        msg状態.Visible = True
        msg状態.Text = "ＭＤＢの「KEN_add」データ　⇒　SQL Serverに入替中"
        Application.DoEvents()

        importMDBTable(MOVE_MDBDB2)

        msg状態.Visible = True
        msg状態.Text = "ＭＤＢの「KEN_add2」データ　⇒　SQL Serverに入替中"
        Application.DoEvents()

        Me.ShowInformationBox(Me, "ＭＤＢのデータを接続ＤＢに入替しました。")

        msg状態.Visible = True
        msg状態.Text = "実行_【済み】"

        Application.DoEvents()

        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Copies every row of the connected table wMDBtb into [wMDBtb_OLD] of the open MDB. Returns
    ''' False when DB is unavailable, the read fails or the copy throws, and True otherwise. Only
    ''' KEN_add and KEN_add2 have a column mapping.
    ''' </summary>
    Private Function exportSQLTable(ByVal wMDBtb As String) As Boolean
        If DB Is Nothing Then Return False
        If DB.IsCreated() = False Then Return False

        Dim updateCount As Integer

        ' The server read comes first, so a failed read returns before the MDB backup is dropped
        ' and rebuilt.
        Dim strSelect As String = "SELECT * FROM [" & wMDBtb & "]"
        strSelect &= "  ;"

        'SQL実行
        Dim getAllDGV_Result As DataTable = Nothing
        Try
            getAllDGV_Result = DB.GetDataTable(strSelect)

        Catch ex As Exception
            Me.ShowErrorBox(User, "[" & wMDBtb & "]テーブルの情報取得中にエラーが発生しました。", ex, strSelect)

            If Not getAllDGV_Result Is Nothing Then
                getAllDGV_Result.Dispose()
                getAllDGV_Result = Nothing
            End If

            Return False
        End Try

        createMDBTable(wMDBtb)

        Try

            Dim mdbCommandBuilder As System.Data.OleDb.OleDbCommandBuilder
            ' Update will use the INSERT this builder derives from the SelectCommand set below, so
            ' the new rows go into [_OLD].
            mdbCommandBuilder = New OleDbCommandBuilder(mdbAdapter)

            Dim mdbSelectD_tb1 = "SELECT * FROM [" & wMDBtb & "_OLD];"
            Dim mdbCommand As System.Data.OleDb.OleDbCommand
            mdbCommand = New OleDbCommand(mdbSelectD_tb1, mdbDatabase.mConnection)
            mdbAdapter.SelectCommand = mdbCommand

            If wMDBtb = "KEN_add" Then
                ' The _OLD table is empty after createMDBTable, so Fill brings only its columns,
                ' which gives NewRow the fields named below.
                mdbAdapter.Fill(mdbDataSet, "KEN_add_OLD")
                mdbDataTable = mdbDataSet.Tables("KEN_add_OLD")

            ElseIf wMDBtb = "KEN_add2" Then
                mdbAdapter.Fill(mdbDataSet, "KEN_add2_OLD")
                mdbDataTable = mdbDataSet.Tables("KEN_add2_OLD")
            End If

            For i As Integer = 0 To getAllDGV_Result.Rows.Count - 1

                '行を追加する
                mdbDataRow = mdbDataTable.NewRow()

                If wMDBtb = "KEN_add" Then
                    ' ID and f1 go through GetInteger with no null test, and f2 to f5, f7 and f8
                    ' through GetString.
                    mdbDataRow("ID") = GetInteger(getAllDGV_Result.Rows(i)("ID"))
                    mdbDataRow("f1") = GetInteger(getAllDGV_Result.Rows(i)("f1"))
                    mdbDataRow("f2") = GetString(getAllDGV_Result.Rows(i)("f2"))
                    mdbDataRow("f3") = GetString(getAllDGV_Result.Rows(i)("f3"))
                    mdbDataRow("f4") = GetString(getAllDGV_Result.Rows(i)("f4"))
                    mdbDataRow("f5") = GetString(getAllDGV_Result.Rows(i)("f5"))
                    '有無確認。
                    If GetString(getAllDGV_Result.Rows(i)("f6"), "NULL") <> "NULL" Then
                        ' When GetString returns its "NULL" fallback, DBNull is written. Under
                        ' Option Compare Text the stored text "null", in any case, is treated the
                        ' same way.
                        mdbDataRow("f6") = GetString(getAllDGV_Result.Rows(i)("f6"))
                    Else
                        mdbDataRow("f6") = System.DBNull.Value
                    End If

                    mdbDataRow("f7") = GetString(getAllDGV_Result.Rows(i)("f7"))
                    mdbDataRow("f8") = GetString(getAllDGV_Result.Rows(i)("f8"))

                    '時間型
                    If GetString(getAllDGV_Result.Rows(i)("f9"), "NULL") <> "NULL" Then
                        mdbDataRow("f9") = GetString(getAllDGV_Result.Rows(i)("f9"))
                    Else
                        mdbDataRow("f9") = System.DBNull.Value
                    End If

                    'Long型
                    If GetInteger(getAllDGV_Result.Rows(i)("f10")) <> Integer.MinValue Then
                        ' A GetInteger result of Integer.MinValue is written as DBNull, whatever
                        ' the stored value was; f11 to f15 follow the same rule.
                        mdbDataRow("f10") = GetInteger(getAllDGV_Result.Rows(i)("f10"))
                    Else
                        mdbDataRow("f10") = System.DBNull.Value
                    End If

                    'Long型
                    If GetInteger(getAllDGV_Result.Rows(i)("f11")) <> Integer.MinValue Then
                        mdbDataRow("f11") = GetInteger(getAllDGV_Result.Rows(i)("f11"))
                    Else
                        mdbDataRow("f11") = System.DBNull.Value
                    End If

                    'Long型
                    If GetInteger(getAllDGV_Result.Rows(i)("f12")) <> Integer.MinValue Then
                        mdbDataRow("f12") = GetInteger(getAllDGV_Result.Rows(i)("f12"))
                    Else
                        mdbDataRow("f12") = System.DBNull.Value
                    End If

                    'Long型
                    If GetInteger(getAllDGV_Result.Rows(i)("f13")) <> Integer.MinValue Then
                        mdbDataRow("f13") = GetInteger(getAllDGV_Result.Rows(i)("f13"))
                    Else
                        mdbDataRow("f13") = System.DBNull.Value
                    End If

                    'Long型
                    If GetInteger(getAllDGV_Result.Rows(i)("f14")) <> Integer.MinValue Then
                        mdbDataRow("f14") = GetInteger(getAllDGV_Result.Rows(i)("f14"))
                    Else
                        mdbDataRow("f14") = System.DBNull.Value
                    End If

                    'Long型
                    If GetInteger(getAllDGV_Result.Rows(i)("f15")) <> Integer.MinValue Then
                        mdbDataRow("f15") = GetInteger(getAllDGV_Result.Rows(i)("f15"))
                    Else
                        mdbDataRow("f15") = System.DBNull.Value
                    End If


                ElseIf wMDBtb = "KEN_add2" Then
                    '文字
                    mdbDataRow("h1") = GetString(getAllDGV_Result.Rows(i)("h1"))
                    '有無確認。
                    If GetString(getAllDGV_Result.Rows(i)("h2"), "NULL") <> "NULL" Then
                        ' h1 is copied directly, and h2 to h7 use the same "NULL" test as f6 and
                        ' f9.
                        mdbDataRow("h2") = GetString(getAllDGV_Result.Rows(i)("h2"))
                    Else
                        mdbDataRow("h2") = System.DBNull.Value
                    End If

                    '有無確認。
                    If GetString(getAllDGV_Result.Rows(i)("h3"), "NULL") <> "NULL" Then
                        mdbDataRow("h3") = GetString(getAllDGV_Result.Rows(i)("h3"))
                    Else
                        mdbDataRow("h3") = System.DBNull.Value
                    End If

                    '有無確認。
                    If GetString(getAllDGV_Result.Rows(i)("h4"), "NULL") <> "NULL" Then
                        mdbDataRow("h4") = GetString(getAllDGV_Result.Rows(i)("h4"))
                    Else
                        mdbDataRow("h4") = System.DBNull.Value
                    End If

                    '有無確認。
                    If GetString(getAllDGV_Result.Rows(i)("h5"), "NULL") <> "NULL" Then
                        mdbDataRow("h5") = GetString(getAllDGV_Result.Rows(i)("h5"))
                    Else
                        mdbDataRow("h5") = System.DBNull.Value
                    End If


                    '有無確認。
                    If GetString(getAllDGV_Result.Rows(i)("h6"), "NULL") <> "NULL" Then
                        mdbDataRow("h6") = GetString(getAllDGV_Result.Rows(i)("h6"))
                    Else
                        mdbDataRow("h6") = System.DBNull.Value
                    End If

                    '有無確認。
                    If GetString(getAllDGV_Result.Rows(i)("h7"), "NULL") <> "NULL" Then
                        mdbDataRow("h7") = GetString(getAllDGV_Result.Rows(i)("h7"))
                    Else
                        mdbDataRow("h7") = System.DBNull.Value
                    End If
                End If

                '  行を挿入
                mdbDataTable.Rows.Add(mdbDataRow)

            Next i

            '挿入のレコードデータを更新する。
            If wMDBtb = "KEN_add" Then
                'データベース内のmdbDataSetを更新する。
                updateCount = mdbAdapter.Update(mdbDataSet, "KEN_add_OLD")

            ElseIf wMDBtb = "KEN_add2" Then

                updateCount = mdbAdapter.Update(mdbDataSet, "KEN_add2_OLD")

            End If

            mdbCommand.Dispose()
            mdbCommandBuilder.Dispose()

            ' The dataset keeps the inserted rows after Update. Clearing them makes the next
            ' export of the same table Fill into an empty table and insert only its own rows.
            If wMDBtb = "KEN_add" Then
                mdbDataSet.Tables("KEN_add_OLD").Clear()

            ElseIf wMDBtb = "KEN_add2" Then
                mdbDataSet.Tables("KEN_add2_OLD").Clear()
            End If

        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try

        Return True

    End Function

    '
    ' mdb ⇒ mssql インポート
    '
    Private Function importMDBTable(ByVal wMDBtb As String) As Boolean
        ' Empties the connected table, then appends the MDB table's rows with one Jet INSERT …
        ' SELECT on a second connection to the MDB. Returns False, after showing an error, when
        ' the DELETE, the append or the commit fails.
        If DB Is Nothing Then Return False
        If DB.IsCreated() = False Then Return False

        DB.OpenConnection(False)

        ' The DELETE runs through DB before the transaction starts, so a failed append leaves the
        ' connected table empty. The rows saved by exportSQLTable remain in [_OLD] for 復元.
        Dim strSelect As String = "DELETE FROM [" & wMDBtb & "]"
        strSelect &= "  ;"

        'SQL実行
        Dim getAllDGV_Result As DataTable = Nothing
        Try
            ' GetDataTable only carries out the DELETE here; the returned table is not read.
            getAllDGV_Result = DB.GetDataTable(strSelect)

        Catch ex As Exception
            Me.ShowErrorBox(User, "[" & wMDBtb & "]テーブルの情報取得中にエラーが発生しました。", ex, strSelect)

            If Not getAllDGV_Result Is Nothing Then
                getAllDGV_Result.Dispose()
                getAllDGV_Result = Nothing
            End If

            Return False
        End Try

        ' コマンド作成
        Dim tran As System.Data.OleDb.OleDbTransaction = Nothing
        Dim accn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection()

        Try
            Dim mdbCommandBuilder As System.Data.OleDb.OleDbCommandBuilder
            mdbCommandBuilder = New OleDbCommandBuilder(mdbAdapter)

            Dim mdbSelectD_tb1 = "SELECT TOP 1 * FROM [" & wMDBtb & ";"
            Dim mdbCommand As System.Data.OleDb.OleDbCommand
            mdbCommand = New OleDbCommand(mdbSelectD_tb1, mdbDatabase.mConnection)

            ' mdbCommand only supplies mdbDatabase.mConnection, and its text is never run. accn
            ' copies that connection string and opens the same MDB on a connection of its own.
            accn.ConnectionString = mdbCommand.Connection.ConnectionString
            accn.Open()

            Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand()
            cmd.Connection = accn
            tran = accn.BeginTransaction()
            cmd.Transaction = tran

            cmd.CommandTimeout = 120

            ' Jet reads this as an append into the connected database's table, reached through the connect string in the
            ' first brackets (DB.ConcatDatabaseName: the ODBC link for SQL Server, the .mdb file for the Jet kinds). The
            ' source [file].[table] uses accn.DataSource, which for the Jet provider is the MDB path.
            cmd.CommandText = "INSERT INTO" & DB.ConcatDatabaseName(wMDBtb) & " SELECT * FROM" & " [" & accn.DataSource & "].[" & wMDBtb & "]"

            ' rows receives the affected count, which is not used further.
            Dim rows = cmd.ExecuteNonQuery()

        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try

        Try
            tran.Commit()
        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            tran.Rollback()
            Return False
        Finally
            ' accn is closed here whether Commit succeeds or Rollback runs.
            accn.Close()
        End Try
        accn.Close()
        Return True
    End Function

    ''' <summary>
    ''' Runs the same two steps as importMDBTable with [wMDBtb_OLD] as the source, so the connected
    ''' table gets back the rows exportSQLTable saved.
    ''' </summary>
    Private Function restoreSQLTable(ByVal wMDBtb As String) As Boolean
        If DB Is Nothing Then Return False
        If DB.IsCreated() = False Then Return False
        ' This DELETE also comes before the transaction. A failed append leaves the connected
        ' table empty while [_OLD] stays in the MDB, because 復元 drops it only after a True result.
        Dim strSelect As String = "DELETE FROM [" & wMDBtb & "]"
        strSelect &= "  ;"

        'SQL実行
        Dim getAllDGV_Result As DataTable = Nothing
        Try
            getAllDGV_Result = DB.GetDataTable(strSelect)

        Catch ex As Exception
            Me.ShowErrorBox(User, "[" & wMDBtb & "]テーブルの情報取得中にエラーが発生しました。", ex, strSelect)

            If Not getAllDGV_Result Is Nothing Then
                getAllDGV_Result.Dispose()
                getAllDGV_Result = Nothing
            End If

            Return False
        End Try

        ' コマンド作成
        Dim tran As System.Data.OleDb.OleDbTransaction = Nothing
        Dim accn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection()

        Try
            Dim mdbCommandBuilder As System.Data.OleDb.OleDbCommandBuilder
            mdbCommandBuilder = New OleDbCommandBuilder(mdbAdapter)


            Dim mdbSelectD_tb1 = "SELECT TOP 1 * FROM [" & wMDBtb & "_OLD];"
            Dim mdbCommand As System.Data.OleDb.OleDbCommand
            mdbCommand = New OleDbCommand(mdbSelectD_tb1, mdbDatabase.mConnection)

            accn.ConnectionString = mdbCommand.Connection.ConnectionString
            accn.Open()

            Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand()
            cmd.Connection = accn
            tran = accn.BeginTransaction()
            cmd.Transaction = tran

            cmd.CommandTimeout = 120

            ' Example: for KEN_add the source is [<MDB path>].[KEN_add_OLD], the table that
            ' createMDBTable built and exportSQLTable filled.
            cmd.CommandText = "INSERT INTO" & DB.ConcatDatabaseName(wMDBtb) & " SELECT * FROM" & " [" & accn.DataSource & "].[" & wMDBtb & "_OLD]"

            Dim rows = cmd.ExecuteNonQuery()

        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            Return False
        End Try

        Try
            tran.Commit()
        Catch ex As Exception
            Me.ShowErrorBox(User, "作成処理中にエラーが発生しました。", ex)
            tran.Rollback()
            Return False
        Finally
            accn.Close()
        End Try

        ' Reached only after Commit has succeeded.
        Return True

    End Function

End Class
