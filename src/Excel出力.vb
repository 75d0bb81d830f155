Option Compare Text

Imports System.IO

''' <summary>
''' Form for running read-only SELECT queries against the application database. A query is typed or
''' loaded from the .sql or .txt files in a chosen folder; its result is shown in a grid and can be
''' exported to an .xlsx workbook, and the typed query can be saved back to a file. Every path that
''' executes SQL first passes it through ValidateQuery. The query folder and the Excel output folder
''' are stored per terminal in [汎用マスタ], under MasterID with CodeI 1 and 2. Load reads them into
''' masterTable. FormClosing writes them back, using an UPDATE when Load found a row for that CodeI
''' and an INSERT when it did not.
''' </summary>
Public Class Excel出力
    Inherits 帳票_Basis

    Private ReadOnly Property MasterID() As String
        Get
            ' The two mode values give separate [汎用マスタ] keys, so folder settings saved in one
            ' system mode are not read in the other.
            Return If( _
                AppGlobal.SystemModeBefore, "XLS10",
                "XLS20")
        End Get
    End Property

    Private Property queryDir() As String
        Get
            Return txtPresetQueryDir.Text
        End Get
        Set(ByVal value As String)
            ' value must not be Nothing, because its Length is read next. Moving the caret to the
            ' end keeps the tail of a long path visible in the box.
            txtPresetQueryDir.Text = value
            ' Keeps the caret at the end of the path.
            txtPresetQueryDir.SelectionStart = value.Length
        End Set
    End Property
    Private Property outputDir() As String
        Get
            Return txtOutputDir.Text
        End Get
        Set(ByVal value As String)
            txtOutputDir.Text = value
            txtOutputDir.SelectionStart = value.Length
        End Set
    End Property

    '*************************************
    '***** #05
    '*************************************
    Private Sub SetColor()
        ' Passes each interactive control to the inherited focus-colour helpers, choosing the
        ' text, button or list variant by control kind.
        SetFocusTxtColor(txtPresetQueryDir)
        SetFocusBtnColor(btnPresetQueryDir)
        SetFocusListColor(PresetQueryList)
        SetFocusBtnColor(cmdShowSelected)
        SetFocusTxtColor(txtQuery)
        SetFocusBtnColor(cmdQuery)
        SetFocusBtnColor(cmdSaveQuery)
        SetFocusBtnColor(cmdSaveExcel)
        SetFocusBtnColor(btnClose)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shown whenever ValidateQuery rejects a query. The three bullet points list the cases the
    ''' validation is meant to refuse: data changes, multiple result sets, and a leading comment.
    ''' </summary>
    Private Const invalidQuery As String = "不正なクエリが入力されています。" & vbCrLf & _
                                           "・このフォームは出力専用です。データベースの更新はできません。" & vbCrLf & _
                                           "・結果が複数のテーブルになるクエリは一つのファイルに出力できません。" & vbCrLf & _
                                           "・クエリの冒頭には、コメントを使用できません。"

    ''' <summary>
    ''' Holds the rows for MasterID and this terminal, as read at load. FormClosing counts its rows
    ''' per CodeI to choose between excuteUpdate and excuteInsert, so it is not refreshed after a
    ''' save.
    ''' </summary>
    Private masterTable As DataTable = Nothing
    ''' <summary>
    ''' Kept from Load until FormClosing disposes it. The Build*Command functions fall back to its
    ''' SelectCommand connection when no command is available.
    ''' </summary>
    Private masterAdapter As Common.DbDataAdapter = Nothing

    '-------------------------------------------------------------
    '[機能]フォームロード
    '<IN ><OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub Excel出力_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '*************************************
        '***** #21
        '*************************************
        SetColor()

        InitializeErrorBox(Me, AppGlobal.System)
        PresetQueryList.DisplayMember = "Name"

        '各入力欄に既定値を設定する
        Dim cmd As Common.DbCommand = AppGlobal.DB.GetDataCommand.FirstOrDefault
        ' With no command available, masterTable stays Nothing and both folders fall back to the
        ' defaults below.
        If cmd IsNot Nothing Then
            Dim sql As String = "SELECT * FROM [汎用マスタ] WHERE [ID] = "
            ' SQL Server takes named markers. Other providers take positional "?", so the
            ' parameters bind in the order they are added: id first, then userName.
            sql &= If( _
                AppGlobal.DB.Kind = DatabaseKind.SqlServer,
                "@id",
                "?")
            sql &= " AND [設定端末] = "
            sql &= If( _
                AppGlobal.DB.Kind = DatabaseKind.SqlServer,
                "@userName",
                "?")

            ' The two parameters below must be added in the same order as the markers in this
            ' text.
            cmd.CommandText = sql
            Dim pID As Common.DbParameter = cmd.CreateParameter
            pID.ParameterName = "id"
            pID.DbType = DbType.String
            pID.Size = 5
            pID.Value = MasterID
            cmd.Parameters.Add(pID)

            Dim pUser As Common.DbParameter = cmd.CreateParameter
            pUser.ParameterName = "userName"
            pUser.DbType = DbType.String
            pUser.Size = 20
            pUser.Value = AppGlobal.Terminal.SystemName
            cmd.Parameters.Add(pUser)

            masterAdapter = AppGlobal.DB.GetDataAdapter(cmd).FirstOrDefault
            masterTable = New DataTable
            Try
                ' The Finally closes the connection even when Fill throws, so the form never holds
                ' it open between events.
                masterAdapter.Fill(masterTable)
            Finally
                cmd.Connection.Close()
            End Try
        End If

        If (masterTable IsNot Nothing) AndAlso (masterTable.Rows.Count > 0) Then
            'クエリディレクトリを取得する
            Dim rowDir As DataRow = masterTable.Select("[CodeI] = 1").FirstOrDefault
            If (rowDir IsNot Nothing) AndAlso (rowDir.IsNull("DataS") = False) Then
                queryDir = rowDir.Field(Of String)("DataS")
            End If

            'エクセル出力ディレクトリを取得する
            Dim rowOutput As DataRow = masterTable.Select("[CodeI] = 2").FirstOrDefault
            If (rowOutput IsNot Nothing) AndAlso (rowOutput.IsNull("DataS") = False) Then
                outputDir = rowOutput.Field(Of String)("DataS")
            End If
        End If

        ' Falls back to a "Query" folder beside the executable when nothing was stored, or when
        ' the stored value was empty.
        If String.IsNullOrEmpty(queryDir) Then
            queryDir = Path.Combine(Application.StartupPath, "Query")
        End If
        ' Checked first because ShowQueryFiles would create the folder. At load the list is only
        ' filled from a folder that already exists.
        If Directory.Exists(queryDir) Then
            ShowQueryFiles(queryDir)
        End If
        If String.IsNullOrEmpty(outputDir) Then
            outputDir = Path.Combine(Application.StartupPath, "Excel")
        End If

        Dim gridFont As Font = DataGridView1.Font
        ' Rebuilds the grid font with the system font name, keeping the designer's size, style,
        ' unit and character set.
        DataGridView1.Font = New Font(AppGlobal.System.FontName, gridFont.Size, gridFont.Style, gridFont.Unit, gridFont.GdiCharSet, gridFont.GdiVerticalFont)
    End Sub

    '-------------------------------------------------------------
    '[機能]画面を閉じる事前処理
    '<IN ><OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub Excel出力_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '既存クエリディレクトリが有効でなかったら作成する
        Dim saveQueryDir As Boolean = String.IsNullOrEmpty(queryDir) = False
        ' An empty path is never saved. A missing one gets three choices: Yes creates it, No
        ' closes without saving it, and Cancel keeps the form open.
        If saveQueryDir AndAlso Directory.Exists(queryDir) = False Then
            Select Case MessageBox.Show("入力されているクエリファイルのフォルダがありません。作成しますか？" & vbCrLf & "[いいえ]を選択した場合、指定を保存せずに画面を閉じます。", "Excel出力", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                Case Windows.Forms.DialogResult.Yes
                    Try
                        Directory.CreateDirectory(queryDir)
                    Catch ex As Exception
                        MessageBox.Show("指定されたフォルダを作成できません。別のフォルダを指定してください。", "Excel出力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ' A folder that cannot be created aborts the close, so the user can pick
                        ' another one before the setting is written.
                        e.Cancel = True
                        btnPresetQueryDir.Focus()
                        Return
                    End Try
                Case Windows.Forms.DialogResult.No
                    saveQueryDir = False
                Case Windows.Forms.DialogResult.Cancel
                    e.Cancel = True
                    btnPresetQueryDir.Focus()
                    Return
            End Select
        End If

        'Excel出力ディレクトリが有効でなかったら新規作成する
        Dim saveOutputDir As Boolean = String.IsNullOrEmpty(outputDir) = False
        ' Same three-way handling as the query folder, for the Excel output folder.
        If saveOutputDir AndAlso Directory.Exists(outputDir) = False Then
            Select Case MessageBox.Show("入力されているExcel出力先のフォルダがありません。作成しますか？" & vbCrLf & "[いいえ]を選択した場合、指定を保存せずに画面を閉じます。", "Excel出力", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                Case Windows.Forms.DialogResult.Yes
                    Try
                        Directory.CreateDirectory(outputDir)
                    Catch ex As Exception
                        MessageBox.Show("指定されたフォルダを作成できません。別のフォルダを指定してください。", "Excel出力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Cancel = True
                        btnOutputDir.Focus()
                        Return
                    End Try
                Case Windows.Forms.DialogResult.No
                    saveOutputDir = False
                Case Windows.Forms.DialogResult.Cancel
                    e.Cancel = True
                    btnOutputDir.Focus()
                    Return
            End Select
        End If

        Try
            ' One connection is opened here for both writes. The insert and update helpers open
            ' the command's own connection only if it is still closed.
            AppGlobal.DB.OpenConnection(False)

            If saveQueryDir Then
                '既存クエリディクトリを保存する
                Dim countR As Integer = masterTable.Select("[CodeI] = 1").Count
                Try
                    If countR > 0 Then
                        excuteUpdate(1, queryDir)
                    Else
                        excuteInsert(1, queryDir)
                    End If
                Catch ex As Exception
                    ' Each setting has its own Try, so a failure on the query folder still lets
                    ' the output folder be saved.
                    ShowErrorBox(AppGlobal.User, "既存のクエリフォルダの更新に失敗しました。")
                End Try
            End If
            If saveOutputDir Then
                'Excel出力フォルダを保存する
                Dim countO As Integer = masterTable.Select("[CodeI] = 2").Count
                Try
                    If countO > 0 Then
                        excuteUpdate(2, outputDir)
                    Else
                        excuteInsert(2, outputDir)
                    End If
                Catch ex As Exception
                    ShowErrorBox(AppGlobal.User, "Excel保存先フォルダの更新に失敗しました。")
                End Try
            End If
        Finally
            ' Runs even when an earlier step throws. The adapter is disposed here because the form
            ' is closing.
            AppGlobal.DB.CloseConnection(False)
            If masterAdapter IsNot Nothing Then
                masterAdapter.Dispose()
            End If
            masterAdapter = Nothing
        End Try

    End Sub

    '-------------------------------------------------------------
    '[機能]汎用マスタにレコードを追加する
    '<IN> CodeI：汎用マスタ．CodeI
    '<IN> dirPath：汎用マスタ．DataS
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub excuteInsert(ByVal CodeI As Byte, ByVal dirPath As String)
        ' Builds literal SQL rather than parameters. Text values are wrapped in N'...' on SQL
        ' Server so they are Unicode literals, and in plain quotes elsewhere. Embedded quotes are
        ' doubled, for example a path C:\a'b becomes 'C:\a''b'. MasterID is one of two fixed
        ' values and is inserted unescaped.
        Dim sql As String = "INSERT INTO [汎用マスタ] ([ID], [CodeI], [設定端末], [DataS], [UpdateTime], [UpdateUser]) VALUES "
        sql &= "(" & If( _
            AppGlobal.DB.Kind = DatabaseKind.SqlServer,
            "N'",
            "'") & MasterID & "', "
        ' CodeI is a Byte, so it is concatenated as a bare number without quotes.
        sql &= CodeI & ", "
        sql &= If( _
            AppGlobal.DB.Kind = DatabaseKind.SqlServer,
            "N'",
            "'") & Replace(AppGlobal.Terminal.SystemName, "'", "''") & "', "
        sql &= If( _
            AppGlobal.DB.Kind = DatabaseKind.SqlServer,
            "N'",
            "'") & Replace(dirPath, "'", "''") & "', "
        ' The timestamp literal comes from the database helper, so its form follows the provider.
        sql &= AppGlobal.DB.GetSqlDateTimeValue(Now) & ", "
        sql &= If( _
            AppGlobal.DB.Kind = DatabaseKind.SqlServer,
            "N'",
            "'") & Replace(AppGlobal.User.UserID, "'", "''") & "')"

        Dim cmd As Common.DbCommand = AppGlobal.DB.GetDataCommand.FirstOrDefault
        Try
            ' Opens the command's connection only when needed, so a connection already opened by
            ' FormClosing is reused.
            If cmd.Connection.State = ConnectionState.Closed Then
                cmd.Connection.Open()
            End If
            ' The SQL text is passed to the helper, not assigned to CommandText.
            AppGlobal.DB.ExecuteCommandSql(cmd, sql)
        Finally
            cmd.Dispose()
        End Try
    End Sub
    '-------------------------------------------------------------
    '[機能]汎用マスタの既存レコードを更新する
    '<IN> CodeI：汎用マスタ．CodeI
    '<IN> dirPath：汎用マスタ．DataS
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub excuteUpdate(ByVal CodeI As Byte, ByVal dirPath As String)
        ' Same quoting rules as excuteInsert. The WHERE clause matches on ID, CodeI and terminal
        ' name, the same key that Load selected on plus CodeI, so at most the one setting row is
        ' touched.
        Dim sql As String = "UPDATE [汎用マスタ] SET "
        sql &= "[DataS] = " & If( _
            AppGlobal.DB.Kind = DatabaseKind.SqlServer,
            "N'",
            "'") & Replace(dirPath, "'", "''") & "', "
        sql &= "[UpdateTime] = " & AppGlobal.DB.GetSqlDateTimeValue(Now) & ", "
        sql &= "[UpdateUser] = " & If( _
            AppGlobal.DB.Kind = DatabaseKind.SqlServer,
            "N'",
            "'") & Replace(AppGlobal.User.UserID, "'", "''") & "' "
        sql &= "WHERE [ID] = " & If( _
            AppGlobal.DB.Kind = DatabaseKind.SqlServer,
            "N'",
            "'") & MasterID & "'"
        sql &= " AND [CodeI] = " & CodeI & " "
        sql &= " AND [設定端末] = " & If( _
            AppGlobal.DB.Kind = DatabaseKind.SqlServer,
            "N'",
            "'") & Replace(AppGlobal.Terminal.SystemName, "'", "''") & "'"

        Dim cmd As Common.DbCommand = AppGlobal.DB.GetDataCommand.FirstOrDefault
        cmd.CommandText = sql
        Try
            If cmd.Connection.State = ConnectionState.Closed Then
                cmd.Connection.Open()
            End If
            AppGlobal.DB.ExecuteCommandSql(cmd, sql)
        Finally
            ' Disposing the command happens in Finally, so a failed execution does not leave it
            ' alive. The exception still reaches FormClosing's per-setting Catch.
            cmd.Dispose()
        End Try
    End Sub

    '-------------------------------------------------------------
    '[機能]クエリファイルデータへのInsertコマンドを返す
    '<IN ><OUT> : なし
    '<RET> : Insertコマンド
    '-------------------------------------------------------------------------
    Private Function BuildInsertCommand() As Common.DbCommand
        ' Parameterised form of the insert. The six parameters below are added in column order,
        ' because positional "?" markers bind by order.
        Dim sql As String = "INSERT INTO [汎用マスタ] ([ID], [CodeI], [設定端末], [DataS], [UpdateTime], [UpdateUser]) VALUES "
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            sql &= "(@ID, @CodeI, @設定端末, @DataS, @UpdateTime, @UpdateUser)"
        Else
            sql &= "(?, ?, ?, ?, ?, ?)"
        End If

        Dim cmd As Common.DbCommand = AppGlobal.DB.GetDataCommand.FirstOrDefault
        If cmd Is Nothing Then
            ' Uses masterAdapter here, which must still be set; it is only available between Load
            ' and the end of FormClosing.
            cmd = masterAdapter.SelectCommand.Connection.CreateCommand
        End If
        cmd.CommandText = sql
        ' No output parameters or returned rows are copied back into the source DataRow after
        ' execution.
        cmd.UpdatedRowSource = UpdateRowSource.None

        Dim pID As Common.DbParameter = cmd.CreateParameter
        SetParam(pID, "@ID", "ID", DbType.String, 5)
        cmd.Parameters.Add(pID)

        Dim pCodeI As Common.DbParameter = cmd.CreateParameter
        ' Size 0 is passed for non-string types; SetParam ignores size for those types.
        SetParam(pCodeI, "@CodeI", "CodeI", DbType.Byte, 0)
        cmd.Parameters.Add(pCodeI)

        Dim pTerm As Common.DbParameter = cmd.CreateParameter
        SetParam(pTerm, "@設定端末", "設定端末", DbType.String, 20)
        cmd.Parameters.Add(pTerm)

        Dim pData As Common.DbParameter = cmd.CreateParameter
        SetParam(pData, "@DataS", "DataS", DbType.String, 255)
        cmd.Parameters.Add(pData)

        Dim pTime As Common.DbParameter = cmd.CreateParameter
        SetParam(pTime, "@UpdateTime", "UpdateTime", DbType.DateTime, 0)
        cmd.Parameters.Add(pTime)

        Dim pUser As Common.DbParameter = cmd.CreateParameter
        SetParam(pUser, "@UpdateUser", "UpdateUser", DbType.String, 255)
        cmd.Parameters.Add(pUser)

        Return cmd
    End Function
    '-------------------------------------------------------------
    '[機能]クエリファイルデータへのUpdateコマンドを返す
    '<IN ><OUT> : なし
    '<RET> : Updateコマンド
    '-------------------------------------------------------------------------
    Private Function BuildUpdateCommand() As Common.DbCommand
        ' The SET parameters come first, then the WHERE key parameters. The parameters below are
        ' added in exactly that order so that positional "?" markers line up.
        Dim sql As String = "UPDATE [汎用マスタ] SET "
        If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
            sql &= "[DataS] = @DataS, [UpdateTime] = @UpdateTime, [UpdateUser] = @UpdateUser "
            sql &= "WHERE [ID] = @ID AND [CodeI] = @CodeI AND [設定端末] = @設定端末"
        Else
            sql &= "[DataS] = ?, [UpdateTime] = ?, [UpdateUser] = ? "
            sql &= "WHERE [ID] = ? AND [CodeI] = ? AND [設定端末] = ?"
        End If

        Dim cmd As Common.DbCommand = AppGlobal.DB.GetDataCommand.FirstOrDefault
        If cmd Is Nothing Then
            cmd = masterAdapter.SelectCommand.Connection.CreateCommand
        End If
        cmd.CommandText = sql
        cmd.UpdatedRowSource = UpdateRowSource.None

        Dim pData As Common.DbParameter = cmd.CreateParameter
        SetParam(pData, "@DataS", "DataS", DbType.String, 255)
        cmd.Parameters.Add(pData)

        Dim pTime As Common.DbParameter = cmd.CreateParameter
        SetParam(pTime, "@UpdateTime", "UpdateTime", DbType.DateTime, 0)
        cmd.Parameters.Add(pTime)

        Dim pUser As Common.DbParameter = cmd.CreateParameter
        SetParam(pUser, "@UpdateUser", "UpdateUser", DbType.String, 255)
        cmd.Parameters.Add(pUser)

        Dim pID As Common.DbParameter = cmd.CreateParameter
        SetParam(pID, "@ID", "ID", DbType.String, 5)
        cmd.Parameters.Add(pID)

        Dim pCodeI As Common.DbParameter = cmd.CreateParameter
        SetParam(pCodeI, "@CodeI", "CodeI", DbType.Byte, 0)
        cmd.Parameters.Add(pCodeI)

        Dim pTerm As Common.DbParameter = cmd.CreateParameter
        SetParam(pTerm, "@設定端末", "設定端末", DbType.String, 20)
        cmd.Parameters.Add(pTerm)

        Return cmd
    End Function
    '-------------------------------------------------------------
    '[機能]Commandのパラメータを設定する
    '<IN> param：Commandのパラメータ
    '<IN> name：パラメータ名Sql側
    '<IN> source：パラメータ名Dataset側
    '<IN> type：型
    '<IN> size：文字長
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub SetParam(ByVal param As Common.DbParameter,
                         ByVal name As String,
                         ByVal source As String,
                         ByVal type As DbType,
                         ByVal size As Integer)
        ' SourceColumn names the DataTable column a data adapter reads the parameter value from,
        ' when the command is used for row updates.
        param.ParameterName = name
        param.SourceColumn = source
        param.DbType = type
        Select Case type
            ' Size is set only for the four string kinds. For other types the size argument has no
            ' effect.
            Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                param.DbType = type
                param.Size = size
            Case Else
        End Select
    End Sub

    '-------------------------------------------------------------
    '[機能]既存クエリファイルのフォルダを設定するボタンダイアログ
    '<IN > sender：オブジェクト
    '<IN > e：イベント
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub btnPresetQueryDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPresetQueryDir.Click, txtPresetQueryDir.DoubleClick
        ' Tries to create a typed but missing folder so the dialog can open at it. Any failure is
        ' ignored and the dialog opens anyway.
        If (String.IsNullOrEmpty(queryDir) = False) AndAlso (Directory.Exists(queryDir) = False) Then
            Try
                Directory.CreateDirectory(queryDir)
            Catch ex As Exception
            End Try
        End If
        FolderBrowserDialog1.Description = "既存クエリファイルの保存場所を選択できます。"
        ' Handles both the browse button and a double-click on the path box.
        FolderBrowserDialog1.SelectedPath = queryDir
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            queryDir = FolderBrowserDialog1.SelectedPath
            ' A newly chosen folder is listed at once. Cancelling the dialog keeps both the path
            ' and the list unchanged.
            ShowQueryFiles(queryDir)
        End If
    End Sub

    '-------------------------------------------------------------
    '[機能]既存クエリファイルWindows上のフォルダを表示する
    '<IN > folderPath：Windows上のフォルダ名
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub ShowQueryFiles(ByVal folderPath As String)
        ' Creates the folder when it is missing, so an empty list shows rather than an error.
        Dim dirInfo As New DirectoryInfo(folderPath)
        If Not dirInfo.Exists Then
            dirInfo.Create()
        End If
        ' The extension is lower-cased before comparing, so "A.SQL" is listed while "b.sql.bak" is
        ' not. The list holds FileInfo objects, shown by Name through the DisplayMember set at
        ' load.
        Dim fileList() As FileInfo = dirInfo.GetFiles.Where(Function(item) {".txt", ".sql"}.Contains(item.Extension.ToLower)).ToArray
        PresetQueryList.Items.Clear()
        PresetQueryList.Items.AddRange(fileList)
    End Sub
    '-------------------------------------------------------------
    '[機能]Excelデータ保存先のフォルダを設定するボタンダイアログ
    '<IN > sender：オブジェクト
    '<IN > e：イベント
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub btnOutputDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutputDir.Click, txtOutputDir.DoubleClick
        ' Same folder creation and browse behaviour as btnPresetQueryDir_Click, for the output
        ' folder; no file list depends on it.
        If (String.IsNullOrEmpty(outputDir) = False) AndAlso (Directory.Exists(outputDir) = False) Then
            Try
                Directory.CreateDirectory(outputDir)
            Catch ex As Exception
            End Try
        End If
        FolderBrowserDialog1.Description = "出力したExcelファイルの保存場所を選択します。"
        FolderBrowserDialog1.SelectedPath = outputDir
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            outputDir = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    '-------------------------------------------------------------
    '[機能]クエリを検証する
    '<IN> query：クエリ
    '<OUT> : なし
    '<RET> : 　検証結果
    '-------------------------------------------------------------------------
    Private Function ValidateQuery(Optional ByVal query As String = Nothing) As Boolean
        ' An empty or Nothing argument validates the query box text instead, which is how
        ' cmdSaveQuery_Click calls it.
        Dim q As String = If(String.IsNullOrEmpty(query), txtQuery.Text, query)
        ' The first check requires the text to start with "select" and a whitespace character.
        ' Leading spaces, blank lines or a comment therefore fail here.
        If System.Text.RegularExpressions.Regex.IsMatch(q, "^select\s", System.Text.RegularExpressions.RegexOptions.IgnoreCase) = False Then
            Return False
        End If

        ' The whole text must match. After SELECT and whitespace, each step consumes either a
        ' quoted string (with optional N prefix) or a [bracketed] name whole, or a single
        ' character that does not start INSERT, UPDATE, DELETE, EXEC, EXECUTE or DROP and is not
        ' followed anywhere by a semicolon plus another character. So "SELECT * FROM T" passes,
        ' while "SELECT 1; DROP TABLE T" fails. Keywords inside quotes or brackets are skipped
        ' over, not checked.
        Dim invalid As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(q, "^(?:SELECT)([\s\n]+(([Nn]?'.*?')|(\[.*?\])|(?!INSERT|UPDATE|DELETE|EXEC(UTE){0,1}|DROP|.*;[^$])[\w\W])*)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.CultureInvariant)
        If invalid.Success Then
            Return True
        End If

        Return False
    End Function

    '-------------------------------------------------------------
    '[機能]Excelを作成して保存する
    '<IN> filename：ファイル名
    '<IN> data：データ
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub BuildExcel(ByVal filename As String, ByVal data As DataTable)
        Using creator As ExcelCreator6.XlsxCreator = New ExcelCreator6.XlsxCreator
            Try
                ' Starts a workbook with one sheet at the given path. Pos takes the column first,
                ' then the row.
                creator.CreateBook(filename, 1, ExcelCreator6.xlVersion.x2010)

                ' Puts the current date, formatted by the application's Japanese formatter, in the
                ' right section of the page header.
                creator.Header("", "", AppGlobal.Format.ToJP(Now))

                Dim maxCol As Integer = data.Columns.Count - 1
                For c As Integer = 0 To maxCol
                    ' Row 0 holds the column names, so data row i is written to sheet row i+1. For
                    ' example, 3 columns and 2 rows fill header cells (0..2, 0) and data cells
                    ' (0..2, 1..2).
                    creator.Pos(c, 0).Str = data.Columns(c).ColumnName
                Next

                Dim maxRow As Integer = data.Rows.Count - 1
                For i As Integer = 0 To maxRow
                    For c As Integer = 0 To maxCol
                        creator.Pos(c, i + 1).Value = data.Rows(i)(c)
                        ' Only DateTime columns get an explicit cell format; other values keep the
                        ' default formatting.
                        If data.Columns(c).DataType.Equals(GetType(DateTime)) Then
                            creator.Pos(c, i + 1).Attr.Format = "yyyy/MM/dd hh:mm:ss"
                        End If
                    Next
                Next
            Catch ex As System.Security.SecurityException
                ' Exceptions are not handled here; they propagate to cmdSaveExcel_Click after the
                ' Finally has closed the book.
                Throw
            Finally
                creator.CloseBook(True)
            End Try
        End Using
    End Sub

    '-------------------------------------------------------------
    '[機能]既存クエリを選択してデータを取得する
    '<IN > sender：オブジェクト
    '<IN > e：イベント
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub PresetQueryList_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PresetQueryList.DoubleClick, cmdShowSelected.Click
        ' Shared by a double-click on the list and the show-selected button.
        Dim sql As String = readSelectedQuery()
        If String.IsNullOrEmpty(sql) Then
            MessageBox.Show("既存クエリをリストから選択してください。", "検索結果表示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If ValidateQuery(sql) = False Then
            MessageBox.Show(invalidQuery, "検索結果表示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' The file's text is copied into the query box only after it passes validation, so the box
        ' then matches what the grid shows.
        txtQuery.Text = sql
        Try
            DataGridView1.DataSource = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "データが取得できませんでした。", ex, sql)
        End Try
    End Sub

    '-------------------------------------------------------------
    '[機能]既存クエリファイルの選択されているクエリを取得する
    '<IN ><OUT> : なし
    '<RET> : 　選択されているクエリ
    '-------------------------------------------------------------------------
    Private Function readSelectedQuery() As String
        ' The list only ever holds FileInfo items, from ShowQueryFiles. Nothing is returned when
        ' no item is selected.
        Dim selectedFile As FileInfo = PresetQueryList.SelectedItem
        If selectedFile Is Nothing Then Return Nothing

        Dim result As String
        ' Reads the whole file in one go, so a query file may span many lines.
        Using reader As StreamReader = selectedFile.OpenText
            result = reader.ReadToEnd
            reader.Close()
        End Using
        Return result
    End Function
    '-------------------------------------------------------------
    '[機能]クエリ結果をExcel形式で保存する
    '<IN> sender：オブジェクト
    '<IN> e：イベント
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub cmdSaveExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveExcel.Click
        Dim data As DataTable = Nothing
        Dim title As String = "Excel保存"

        ' Sources are tried in a fixed priority: data already in the grid, then the query box,
        ' then the selected file. Each one asks for confirmation first, and a No ends the whole
        ' save.
        If (DataGridView1.DataSource IsNot Nothing) And (DataGridView1.RowCount > 0) Then
            'グリッドに検索結果が残っている場合それを採用する
            If MessageBox.Show("実行結果に表示しているデータが保存されます。よろしいですか?", title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Return
            End If

            ' The grid's source is always a DataTable in this form, because every assignment to it
            ' comes from GetDataTable.
            data = DataGridView1.DataSource

        ElseIf txtQuery.Text.Trim <> "" Then
            '入力欄にクエリが入力されている場合クエリを実行してSAVEする
            If MessageBox.Show("クエリ入力欄の内容からデータを取得します。よろしいですか?", title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Return
            End If
            ' The typed query is trimmed before validation and execution, so leading blank lines
            ' do not cause a rejection here.
            If ValidateQuery(txtQuery.Text.Trim) = False Then
                MessageBox.Show(invalidQuery, title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            Try
                data = AppGlobal.DB.GetDataTable(txtQuery.Text.Trim)
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "データが取得できませんでした。", ex, txtQuery.Text)
                Return
            End Try

        ElseIf PresetQueryList.SelectedIndex >= 0 Then
            '既存クエリが選択されている場合クエリを実行してSAVEする
            If MessageBox.Show("選択されたファイルのクエリからデータを取得します。よろしいですか?", title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Return
            End If

            Dim selectSql As String = readSelectedQuery()
            If ValidateQuery(selectSql) = False Then
                MessageBox.Show(invalidQuery, title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            ' Loads the file text into the query box before running it, the same way the list
            ' double-click does.
            txtQuery.Text = selectSql
            Try
                data = AppGlobal.DB.GetDataTable(selectSql)
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "データが取得できませんでした。", ex, selectSql)
                Return
            End Try
        End If

        ' Reached only when the grid is empty, the query box is blank and no file is selected.
        If data Is Nothing Then
            MessageBox.Show("保存するクエリファイルを選択するか、入力欄にSQLを入力してください。", title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        If data IsNot Nothing Then
            ' SaveDlg is shared with cmdSaveQuery_Click, so its name, folder, filter and extension
            ' are reset on every use.
            SaveDlg.FileName = ""
            SaveDlg.InitialDirectory = outputDir
            SaveDlg.Filter = "Excelファイル(*.xlsx)|*.xlsx"
            SaveDlg.DefaultExt = "xlsx"
            If SaveDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    BuildExcel(SaveDlg.FileName, data)
                Catch ex As Exception
                    If MessageBox.Show("指定したパスにExcelファイルを保存できません。" & vbCrLf & _
                                       "別の保存先を指定して、もう一度保存しなおしてください。", _
                                       "クエリ保存", MessageBoxButtons.OK, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
                        ' After the warning is acknowledged, opens the output folder picker. The
                        ' user then has to save again.
                        btnOutputDir.PerformClick()
                    End If
                    Return
                End Try

                MessageBox.Show("Excelファイルを出力しました。", title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    '-------------------------------------------------------------
    '[機能]クエリを保存する
    '<IN> sender：オブジェクト
    '<IN> e：イベント
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub cmdSaveQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveQuery.Click
        If txtQuery.Text = "" Then
            MessageBox.Show("保存するクエリが入力されていません。" & vbCrLf & _
                            "テキストボックスにSQLを入力してください。", _
                            "クエリ保存", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' Validates the untrimmed box text, while the file below receives the trimmed text.
        If ValidateQuery() = False Then
            MessageBox.Show(invalidQuery, "クエリ保存", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        SaveDlg.FileName = ""
        SaveDlg.InitialDirectory = queryDir
        SaveDlg.Filter = "クエリファイル(*.sql,*.txt)|*.sql;*.txt"
        SaveDlg.DefaultExt = "sql"
        If SaveDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim saveDir As String = Path.GetDirectoryName(SaveDlg.FileName)
            ' Option Compare Text makes this comparison case-insensitive, so a path that differs
            ' only in letter case does not replace queryDir.
            If queryDir <> saveDir Then
                ' The folder chosen in the dialog becomes the query folder, so the new file
                ' appears in the list refreshed below.
                queryDir = saveDir
            End If

            Try
                Dim queryFile As New FileInfo(SaveDlg.FileName)
                Using writer As StreamWriter = queryFile.CreateText
                    writer.Write(txtQuery.Text.Trim)
                End Using
            Catch ex As Exception
                If MessageBox.Show("指定したパスにクエリファイルを保存できません。" & vbCrLf & _
                                   "別の保存先を指定して、もう一度保存しなおしてください。", _
                                   "クエリ保存", MessageBoxButtons.OK, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
                    ' Opens the query folder picker so the user can choose a writable location,
                    ' then save again.
                    btnPresetQueryDir.PerformClick()
                End If
            End Try
            ' Runs even after a failed write, so the list reflects the folder as it is now.
            ShowQueryFiles(queryDir)
        End If
    End Sub

    '-------------------------------------------------------------
    '[機能]クエリを実行する
    '<IN> sender：オブジェクト
    '<IN> e：イベント
    '<OUT> : なし
    '<RET> : なし
    '-------------------------------------------------------------------------
    Private Sub cmdQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuery.Click
        ' Typed text wins; the selected file is read only when the box is blank. Unlike the list
        ' double-click, the file text is not copied into the box.
        Dim sql As String = txtQuery.Text.Trim
        If sql = "" Then
            sql = readSelectedQuery()
        End If
        If String.IsNullOrEmpty(sql) Then
            MessageBox.Show("表示するクエリが入力されていません。" & vbCrLf & _
                            "テキストボックスにSQLを入力するか、既存のクエリを選択してください。", _
                            "検索結果表示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If ValidateQuery(sql) = False Then
            MessageBox.Show(invalidQuery, "検索結果表示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        Try
            DataGridView1.DataSource = AppGlobal.DB.GetDataTable(sql)
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "データが取得できませんでした。", ex, sql)
        End Try
    End Sub

#Region "テキストボックスのValidate(フォルダ存在チェック)"
    '--------------------------------------------------------------------
    '***** テキストボックスのValidateイベント(フォルダ存在チェック)
    '--------------------------------------------------------------------
    Private Sub txtPresetQueryDir_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPresetQueryDir.Validating, txtOutputDir.Validating

        ' One handler serves both folder boxes, so the box is taken from sender.
        Dim txtOject As TextBox = DirectCast(sender, TextBox)

        ' An empty box is allowed; Load and FormClosing handle the missing value.
        If String.IsNullOrEmpty(txtOject.Text) Then
            Return
        End If

        If System.IO.Directory.Exists(txtOject.Text) = False Then
            ' e.Cancel is never set, so focus moves on whether the user declines or creation
            ' fails. FormClosing asks again about a still-missing folder.
            If MessageBox.Show("フォルダ """ & txtOject.Text & """ が見つかりません。作成しますか？", "フォルダ選択", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                Try
                    System.IO.Directory.CreateDirectory(txtOject.Text)
                Catch ex As Exception
                    MessageBox.Show("フォルダ """ & txtOject.Text & """ を作成できません。別のフォルダを指定してください。", "フォルダ選択", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End If
        End If

    End Sub

    Private Sub txtPresetQueryDir_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPresetQueryDir.Leave
        ' Refreshes the list only for a folder that exists, so leaving the box never creates a
        ' folder through ShowQueryFiles.
        If Directory.Exists(queryDir) Then
            ShowQueryFiles(queryDir)
        End If

    End Sub

#End Region
End Class
