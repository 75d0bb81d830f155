' Backs the screen that splits upstream data into per-district databases for same-day use.
' clearControls resets the panels and defaults, then fills the execution-date combo and the
' district grid from the database. checkInputData validates the screen, makeMDBList turns the
' checked grid rows (plus an optional all-district file) into output paths, and checkCanoutput
' confirms overwriting and creation before starting mBenchSw. The grid's chSelect column is the
' selection that validation and list building both read. mIsEdit is raised by the select-all and
' release-all buttons and read when the form closes, so a pending edit is confirmed before the
' form is discarded.
Option Compare Text
Option Explicit On

Partial Public Class 上流連携_当日用分割処理
    Inherits 上流連携_Basis

    ''' <summary>
    ''' Unbound grid with columns col_Num (district code), col_VoteName and the chSelect checkbox;
    ''' its rows are sized by setting RowCount in setVoteDGV.
    ''' </summary>
    Protected WithEvents VoteSelectDGV As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' 各インスタンス変数の内容をクリアする
    ''' </summary>
    Private Sub clearControls()

        Dim i As Integer

        '**************************************************
        '執行日選択パネル（Params[執行日]のコントロール）
        '**************************************************
        For i = 0 To ExecuteDatePanel.Controls.Count - 1
            ' Each child is first cast to a textbox; if that cast throws, it is cast to a
            ' combobox, and a second failure is swallowed, so labels and other control types are
            ' left as they are.
            Try
                CType(ExecuteDatePanel.Controls(i), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(ExecuteDatePanel.Controls(i), ControlBasisCombobox).SelectedIndex = -1
                Catch ex1 As Exception
                End Try
            End Try
        Next

        '**************************************************
        '抽出条件
        '**************************************************
        For i = 0 To ConditionExtractPanel.Controls.Count - 1
            Try
                CType(ConditionExtractPanel.Controls(i), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(ConditionExtractPanel.Controls(i), ControlBasisCombobox).SelectedIndex = -1
                Catch ex1 As Exception
                End Try
            End Try
        Next

        '**************************************************
        '投票区抽出条件
        '**************************************************
        For i = 0 To VoteSelectPanel.Controls.Count - 1
            Try
                CType(VoteSelectPanel.Controls(i), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(VoteSelectPanel.Controls(i), ControlBasisCombobox).SelectedIndex = -1
                Catch ex1 As Exception
                End Try
            End Try
        Next

        '*******************************************************************************
        ' 出力条件
        '*******************************************************************************
        For i = 0 To ConditionOutputPanel.Controls.Count - 1
            Try
                CType(ConditionOutputPanel.Controls(i), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(ConditionOutputPanel.Controls(i), ControlBasisCombobox).SelectedIndex = -1
                Catch ex1 As Exception
                End Try
            End Try
        Next

        ' The sub-database panel is cleared the same way as the panels above.
        For i = 0 To SubDBPanel.Controls.Count - 1
            Try
                CType(SubDBPanel.Controls(i), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(SubDBPanel.Controls(i), ControlBasisCombobox).SelectedIndex = -1
                Catch ex1 As Exception
                End Try
            End Try
        Next

        '******************************
        ' 画面項目
        '******************************
        AllVoteCheckBox.Checked = AppGlobal.System.DivideDefaultAll
        ' The database name starts from the system default; checkInputData rejects it if it is
        ' empty after trimming.
        PrmDBNameTextbox.Text = AppGlobal.System.DivideDefaultName1
        ' The output folder starts empty, so the user must pick one before checkInputData accepts
        ' the screen.
        PrmDBDirTextbox.Text = String.Empty

        '******************************
        ' 内部処理用
        '******************************
        Dim wDT As DataTable = Nothing

        '執行日ID情報をコンボボックスへセットする
        Call setExecuteDaySelectList()

        '投票区情報をDataGridViewへセットする
        Call setVoteDGV()

        mElection = AppGlobal.Election.GetElectionDataArray(False)

        ' Focus goes to the execution-date combo, which setExecuteDaySelectList has already filled
        ' and preselected.
        Me.ExecuteDateCombobox.Select()     '## 画面表示時点でのフォーカス位置
        ' Cleared after the controls are repopulated, so filling the screen itself does not count
        ' as an edit when the form is closed.
        mIsEdit = False
        Me.ProglessPanel.Visible = False

        ' The import button appears only when another system link is configured; BtnImport_Click
        ' handles only the ETOS and ACT kinds.
        Me.BtnImport.Visible = (AppGlobal.System.LinkOtherDB <> Mirenia.LinkOtherDBKind.NONE)
        ' The password box and its label are hidden only in MDB mode.
        Me.TxtZipPass.Visible = (AppGlobal.System.UsePasswordZip <> Mirenia.UsePasswordZipKind.MDB)
        Me.LblZipPass.Visible = (AppGlobal.System.UsePasswordZip <> Mirenia.UsePasswordZipKind.MDB)

        If AppGlobal.System.UsePasswordZip = Mirenia.UsePasswordZipKind.Encryption Then
            ' In encryption mode, every "Zip" in the label's existing text is replaced with "暗号化".
            Me.LblZipPass.Text = Me.LblZipPass.Text.Replace("Zip", "暗号化")
        End If

    End Sub

    ''' <summary>
    ''' 処理前に既存のＭＤＢ・ＬＤＢを削除する
    ''' </summary>
    Private Sub deleteWorkMdbAll()

        ' Wildcard patterns in the application folder; Kill deletes every file matching a pattern.
        Dim wFil1 As String = My.Application.Info.DirectoryPath & "\distbase*.mdb"
        Dim wFil2 As String = My.Application.Info.DirectoryPath & "\distbase*.ldb"
        Dim wFil3 As String = My.Application.Info.DirectoryPath & "\distwork*.mdb"
        Dim wFil4 As String = My.Application.Info.DirectoryPath & "\distwork*.ldb"

        ' エラーが発生しても、処理を継続する

        On Error Resume Next

        ' Kill raises an error when nothing matches or a file is locked; On Error Resume Next
        ' moves to the next pattern, so each pattern is still attempted. Work files are removed
        ' before base files.
        Kill(wFil3)
        Kill(wFil4)
        Kill(wFil1)
        Kill(wFil2)

    End Sub

    ''' <summary>
    ''' コントロールイベント（[閉じる]ボタン  Click）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' コントロールイベント（フォームクローズイベント）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The question is asked only after an edit; answering No cancels the close and keeps the
        ' form open.
        If mIsEdit Then
            If Not (ShowQuestionBox(Me, "設定中の情報を作成せずに画面を閉じますか？", False)) Then
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' 投票区マスタ情報をDataGridViewへセットする
    ''' </summary>
    ''' <remarks></remarks>
    Private Function setVoteDGV() As Boolean

        Dim wDT As DataTable

        ' Rows are cleared before the query, so a failed query leaves an empty grid rather than
        ' stale rows.
        VoteSelectDGV.RowCount = 0

        wDT = getVoteMasterData()
        If wDT Is Nothing Then Return False

        ' Grid rows line up with table rows by index, so row i always shows table row i in
        ' district-code order.
        VoteSelectDGV.RowCount = wDT.Rows.Count

        For i As Integer = 0 To VoteSelectDGV.RowCount - 1
            VoteSelectDGV.Rows(i).Cells("col_Num").Value = GetString(wDT.Rows(i)("投票区コード"))
            VoteSelectDGV.Rows(i).Cells("col_VoteName").Value = GetString(wDT.Rows(i)("投票区名"))
            ' Every district starts checked, so by default all districts are selected.
            VoteSelectDGV.Rows(i).Cells("chSelect").Value = True
        Next

        Return True

    End Function

    ''' <summary>
    ''' 執行日選択リストをコンボボックスへセットする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function setExecuteDaySelectList() As Boolean

        Dim i As Integer
        Dim wDays As Long
        Dim wVal As String
        Dim wSelectStr As String
        Dim wArr As ArrayList = Nothing
        Dim wDT As DataTable = Nothing

        '******************************
        '執行日選択リストを初期化します
        '******************************
        ExecuteDateCombobox.Items.Clear()

        '******************************
        'データベースチェック
        '******************************
        If AppGlobal.DB Is Nothing = True Then Return False
        ' Without a created database the combo stays empty and False is returned, which leaves
        ' nothing preselected.
        If AppGlobal.DB.IsCreated = False Then Return False

        ' Local time is the fallback for NowDateTime; it is replaced by server time when the query
        ' returns rows.
        mSaveSystemTime = DateTime.Now
        NowDateTime = mSaveSystemTime

        '******************************
        ' 執行日ID情報取得用ＳＱＬ文
        '******************************
        wSelectStr = String.Empty
        ' Selects the date master rows whose ID equals CID_MST_EXECDAY and whose CodeI is not
        ' null, sorted by date, so combo items are chronological.
        wSelectStr += " SELECT [執行日IDマスタ].[CodeI] AS [執行日ID]"
        wSelectStr += ",[執行日IDマスタ].[DataD] AS [執行日] "
        ' The server's current time comes back on every row, so the server clock is read in the
        ' same round trip.
        wSelectStr += "," & AppGlobal.DB.GetServerNowSql() & " AS [現在日時]"
        wSelectStr += " FROM  [執行日IDマスタ]"
        wSelectStr += " WHERE [執行日IDマスタ].[ID] = " & GetSqlStringValue(CID_MST_EXECDAY)
        wSelectStr += " AND   [執行日IDマスタ].[CodeI] IS NOT NULL "
        wSelectStr += " ORDER BY [執行日IDマスタ].[DataD] ASC ;"

        wArr = New ArrayList

        '******************************
        '執行日選択リストにデータを設定します
        '******************************
        Try
            wDT = AppGlobal.DB.GetDataTable(wSelectStr)
            If wDT.Rows.Count > 0 Then
                For i = 0 To wDT.Rows.Count - 1
                    ' Each item's value is "date,ID", and its display text is the date in yyyyMMdd
                    ' passed through GetDateIntJP.
                    wVal = GetDate(wDT.Rows(i)("執行日")) & "," & GetString(wDT.Rows(i)("執行日ID"))
                    Dim wExcuteDate As Date = GetDate(wDT.Rows(i)("執行日"))
                    Dim wJPDate As String = wExcuteDate.ToString("yyyyMMdd")
                    wJPDate = GetDateIntJP(wJPDate)
                    ExecuteDateCombobox.Items.Add(New CodeItemString(wJPDate, wVal))
                Next
                ' Server time is read from the first row, and mSaveSystemTime is reset to the
                ' local time at that moment, pairing the two readings.
                NowDateTime = GetDate(wDT.Rows(0)("現在日時"))
                mSaveSystemTime = DateTime.Now
            End If

            For i = 0 To ExecuteDateCombobox.Items.Count - 1
                ' wArr holds, at the same index as each combo item, the day difference from
                ' today's local date to that item's date. DateDiff returns Long, which is why
                ' wDays below is Long: IndexOf compares boxed values, and an Integer would never
                ' equal a boxed Long.
                wArr.Add(DateDiff(DateInterval.Day, Now.Date, AppGlobal.Format.ParseDate(AppGlobal.Format.ToGG(ExecuteDateCombobox.Items(i)))))
            Next

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "執行日ID情報の取得中にエラーが発生しました。", ex, wSelectStr)

            If Not wDT Is Nothing Then wDT.Dispose() : wDT = Nothing
            ' On failure the combo is emptied, so no partial list remains.
            ExecuteDateCombobox.Items.Clear()
            Return False
        End Try

        '本日日時がある場合にはデフォルトでセットする
        ExecuteDateCombobox.SelectedIndex = wArr.Count - 1
        For wDays = 0 To 99
            If wArr.IndexOf(wDays) >= 0 Then
                ExecuteDateCombobox.SelectedIndex = wArr.IndexOf(wDays)
                Exit For
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' 投票区情報を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getVoteMasterData() As DataTable

        Dim wSelectStr As String
        Dim wDT As DataTable = Nothing

        If AppGlobal.DB Is Nothing = True Then Return Nothing
        ' Returning Nothing makes setVoteDGV return False and leaves the grid empty.
        If AppGlobal.DB.IsCreated = False Then Return Nothing

        '投票区マスタを取得する
        wSelectStr = "SELECT [投票区コード],[投票区名] FROM [投票区_共通投票所マスタ] ORDER BY [投票区コード] ASC;"

        Try
            ' If GetDataTable throws, wDT is still Nothing, so the method returns Nothing after
            ' the error box.
            wDT = AppGlobal.DB.GetDataTable(wSelectStr)
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "投票区マスタの情報取得中にエラーが発生しました。", ex, wSelectStr)

            If Not wDT Is Nothing Then wDT.Dispose() : wDT = Nothing
        End Try

        Return wDT

    End Function
    ''' <summary>
    ''' [全て選択]クリック(ﾎﾞﾀﾝ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SelectAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllButton.Click

        'チェックを有効化する
        For i As Integer = 0 To VoteSelectDGV.RowCount - 1
            ' Checking all rows counts as an edit, so closing the form will ask for confirmation.
            VoteSelectDGV.Rows(i).Cells("chSelect").Value = True
        Next
        mIsEdit = True

    End Sub

    ''' <summary>
    ''' [全て解除]クリック(ﾎﾞﾀﾝ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ReleaseAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReleaseAllButton.Click

        'チェックを無効化する
        For i As Integer = 0 To VoteSelectDGV.RowCount - 1
            ' Unchecking all rows also counts as an edit. checkInputData then requires the
            ' all-district box.
            VoteSelectDGV.Rows(i).Cells("chSelect").Value = False
        Next
        mIsEdit = True

    End Sub

    ''' <summary>
    ''' [参照]クリック(ﾎﾞﾀﾝ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PrmDBDirReferButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrmDBDirReferButton.Click

        ' The Text property is passed ByRef, so VB copies the chosen (or trimmed) path back into
        ' the textbox when the call returns.
        Call showSelectDir(1, PrmDBDirTextbox.Text)

    End Sub

    ''' <summary>
    ''' 他システムデータインポート
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnImport_Click(sender As Object, e As EventArgs) Handles BtnImport.Click

        ' Any other link kind does nothing; the button is hidden for NONE in clearControls.
        Select Case AppGlobal.System.LinkOtherDB

            Case LinkOtherDBKind.ETOS

                Dim wForm As New 上流連携_別システム連携
                wForm.ShowDialog(Me)
                ' The form is explicitly re-enabled after the modal dialog returns, before the
                ' dialog is disposed.
                Me.Enabled = True
                wForm.Dispose()

            Case LinkOtherDBKind.ACT

                Dim wForm As New 上流連携_ACT期日前S連携
                wForm.ShowDialog(Me)
                Me.Enabled = True
                wForm.Dispose()

        End Select

    End Sub

    ''' <summary>
    ''' フォルダ選択画面を表示する
    ''' </summary>
    ''' <param name="wKbn">1:データベース出力先,2:サブデータベース出力先</param>
    ''' <param name="wDir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function showSelectDir(ByVal wKbn As Integer, ByRef wDir As String) As Boolean

        ' The trimmed value is written back to the caller even if the dialog is cancelled.
        wDir = wDir.Trim

        'フォルダ選択ダイアログを作成する
        Dim wFolderDialog As New FolderBrowserDialog

        'ダイアログに表示する説明
        If wKbn = 1 Then
            wFolderDialog.Description = "データベースの出力先フォルダを指定してください"
        Else
            wFolderDialog.Description = "サブデータベースの出力先フォルダを指定してください"
        End If

        'ダイアログのルートフォルダ（おおもと）
        wFolderDialog.RootFolder = Environment.SpecialFolder.Desktop

        If wDir = String.Empty Then
            ' With no current path, the dialog opens at the user's Documents folder.
            wFolderDialog.SelectedPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments  '## マイドキュメントフォルダ
        Else
            wFolderDialog.SelectedPath = wDir
        End If

        wFolderDialog.ShowNewFolderButton = True

        'ダイアログを表示する
        If (wFolderDialog.ShowDialog() = DialogResult.OK) Then
            ' Only OK replaces the path; Cancel leaves the trimmed original.
            wDir = wFolderDialog.SelectedPath
        End If

        'オブジェクトを破棄します
        wFolderDialog.Dispose()

        ' Returns False in every case; the result reaches the caller only through wDir.
        Return False

    End Function

    ''' <summary>
    ''' 入力条件の妥当性をチェックする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function checkInputData() As Boolean

        Dim i As Integer
        Dim wSelectStr As String
        Dim wStr As String
        Dim wInvalidFileNameString() As Char
        Dim wInvalidPathString() As Char
        Dim wDT As DataTable = Nothing
        Dim wVoteSelectFlg As Boolean
        Dim wBl As Boolean

        '*******************************************************************************
        '執行日
        '*******************************************************************************
        If ExecuteDateCombobox.SelectedIndex < 0 Or ExecuteDateCombobox.Text = String.Empty Then
            Call ShowInformationBox(Me, "執行日を選択してください。")
            ExecuteDateCombobox.Select()
            Return False
        End If


        '*******************************************************************************
        '抽出する投票区
        '*******************************************************************************
        wVoteSelectFlg = False

        ' Stops at the first checked row, since one selected district is enough.
        For i = 0 To VoteSelectDGV.RowCount - 1
            If CBool(VoteSelectDGV.Rows(i).Cells("chSelect").Value) Then
                wVoteSelectFlg = True
                Exit For
            End If
        Next

        ' Passes if any row is checked or the all-district box is set; only both being absent
        ' fails.
        If Not wVoteSelectFlg And Not AllVoteCheckBox.Checked Then
            Call ShowInformationBox(Me, "投票区が１件以上抽出されるように、抽出条件を設定してください。")
            VoteSelectDGV.Select()
            Return False
        End If


        '*******************************************************************************
        'データベース名
        '*******************************************************************************
        PrmDBNameTextbox.Text = PrmDBNameTextbox.Text.Trim
        ' The trimmed name is written back to the textbox, so later steps and makeMDBList use the
        ' trimmed text.
        wStr = PrmDBNameTextbox.Text

        '入力がなければチェックを中止する
        If wStr.Length < 1 Then
            Call ShowInformationBox(Me, "データベース名を入力してください。")
            PrmDBNameTextbox.Select()
            Return False
        End If

        '正しくない形式のファイル名ではないかを確認する
        wInvalidFileNameString = IO.Path.GetInvalidFileNameChars()

        ' Rejects names longer than the textbox limit or containing characters invalid in a file
        ' name, because the name becomes part of each .mdb file name.
        If wStr.Length > PrmDBNameTextbox.MaxLength Or _
           wStr.IndexOfAny(wInvalidFileNameString) >= 0 Then
            Call ShowInformationBox(Me, "データベース名を正しく入力してください。")
            PrmDBNameTextbox.Select()
            Return False
        End If

        ' Trims and checks the name a second time with the same invalid-character set and length
        ' limit as above.
        PrmDBNameTextbox.Text = PrmDBNameTextbox.Text.Trim
        wStr = PrmDBNameTextbox.Text

        '入力がなければチェックを中止する
        If wStr.Length < 1 Then
            Call ShowInformationBox(Me, "データベース名を入力してください。")
            PrmDBNameTextbox.Select()
            Return False
        End If

        '正しくない形式のファイル名ではないかを確認する
        wInvalidPathString = IO.Path.GetInvalidFileNameChars()

        If wStr.Length > PrmDBNameTextbox.MaxLength Or _
           wStr.IndexOfAny(wInvalidPathString) >= 0 Then
            Call ShowInformationBox(Me, "データベース名を正しく入力してください。")
            PrmDBNameTextbox.Select()
            Return False
        End If

        '*******************************************************************************
        '出力先フォルダ
        '*******************************************************************************
        PrmDBDirTextbox.Text = PrmDBDirTextbox.Text.Trim
        ' The folder is trimmed in the textbox, but the trailing backslash below is added only to
        ' this local copy.
        wStr = PrmDBDirTextbox.Text

        '入力がなければチェックを中止する
        If wStr.Length < 1 Then
            Call ShowInformationBox(Me, "データベース出力先フォルダを入力してください。")
            PrmDBDirTextbox.Select()
            Return False
        End If

        '末尾を [\] で終わるようにする
        If wStr.EndsWith("\") = False Then
            ' Example: "C:\out" becomes "C:\out\" (7 characters); that length is compared with
            ' MaxLength, and the folder must already exist.
            wStr = wStr & "\"
        End If

        '長さと存在する事を確認する
        If wStr.Length > PrmDBDirTextbox.MaxLength Or _
           IO.Directory.Exists(wStr) = False Then
            Call ShowInformationBox(Me, "データベース出力先フォルダを正しく入力してください。")
            PrmDBDirTextbox.Select()
            Return False
        End If

        '******************************
        '選挙人異動情報からデータを取得する
        '******************************
        wSelectStr = String.Empty
        ' Looks for movement records processed on or after the server's current date with the
        ' listed reason codes; an empty result means today's resident-record updates are missing.
        wSelectStr = "SELECT * FROM 選挙人異動情報"
        wSelectStr += " WHERE 異動処理日 >= " & AppGlobal.DB.GetServerDateSql()
        wSelectStr += " AND 異動事由コード IN (11,12,13,14,41,42,43,51,52)"

        wDT = Nothing
        wBl = True

        Try

            wDT = AppGlobal.DB.GetDataTable(wSelectStr)

            If wDT.Rows.Count = 0 Then
                ' Yes continues validation; No returns False and keeps the screen open.
                wBl = ShowQuestionBox(Me, "本日の住記異動が更新されておりませんが、処理を続けますか？", False)           ' True:はい False:いいえ
                If Not wDT Is Nothing Then wDT.Dispose() : wDT = Nothing
                If wBl = False Then Return False
            End If

            ' Releases the table when rows were found, since only the count was needed.
            If Not wDT Is Nothing Then wDT.Dispose() : wDT = Nothing

        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "選挙人異動情報の取得中にエラーが発生しました。", ex, wSelectStr)

            If Not wDT Is Nothing Then wDT.Dispose() : wDT = Nothing
            Return False
        End Try

        wStr = PrmDBDirTextbox.Text
        If wStr.EndsWith("\") = False Then
            wStr = wStr & "\"
        End If

        Return True

    End Function

    ''' <summary>
    ''' 作成するＭＤＢ一覧を作成する
    ''' </summary>
    ''' <param name="wMDBListPrm">作成するパラメータＤＢのファイル名</param>
    ''' <param name="wMDBListSub">作成するサブデータベースのファイル名</param>
    ''' <param name="wMDBListVot">作成する投票区番号</param>
    ''' <remarks></remarks>
    Private Sub makeMDBList(ByRef wMDBListPrm() As String, ByRef wMDBListSub() As String, ByRef wMDBListVot() As String)

        Dim i As Integer
        Dim wStr As String

        ' These flags track whether slot 0 of the caller's arrays is still unused, so callers must
        ' pass arrays with at least one element.
        Dim wFirstFlg_Param As Boolean = True           '作成するパラメータＤＢのファイル名の初期フラグ
        Dim wFirstFlg_Sub As Boolean = True             '作成するサブデータベースのファイル名の初期フラグ

        '******************************
        '作成するパラメータＤＢのファイル名を用意する
        '******************************
        For i = 0 To VoteSelectDGV.RowCount - 1
            If CBool(VoteSelectDGV.Rows(i).Cells("chSelect").Value) Then
                '出力先
                wStr = PrmDBDirTextbox.Text
                If wStr.EndsWith("\") = False Then
                    wStr = wStr & "\"
                End If
                'ファイル名 例)DB1.mdb
                If ChkRevision.CheckState = CheckState.Unchecked Then
                    ' Example: folder "C:\out", name "DB" and code "1" give "C:\out\DB1.mdb". With
                    ' ChkRevision checked, "前日補正" replaces the entered name, giving
                    ' "C:\out\前日補正1.mdb".
                    wStr = wStr & PrmDBNameTextbox.Text & CStr(VoteSelectDGV.Rows(i).Cells("col_Num").Value) & ".mdb"
                ElseIf ChkRevision.CheckState = CheckState.Checked Then
                    wStr = wStr & "前日補正" & CStr(VoteSelectDGV.Rows(i).Cells("col_Num").Value) & ".mdb"
                End If

                '作成するパラメータＤＢのファイル名を配列に追加する
                If wFirstFlg_Param Then
                    wMDBListPrm(0) = wStr
                    wMDBListVot(0) = CStr(VoteSelectDGV.Rows(i).Cells("col_Num").Value)
                    wFirstFlg_Param = False
                Else
                    ' Each ReDim grows both arrays by one: an old length of 1 becomes upper bound
                    ' 1 (length 2), and the new path goes in slot 1. The path and code arrays stay
                    ' index-aligned.
                    ReDim Preserve wMDBListPrm(wMDBListPrm.Length)
                    ReDim Preserve wMDBListVot(wMDBListVot.Length)
                    wMDBListPrm(wMDBListPrm.Length - 1) = wStr
                    wMDBListVot(wMDBListVot.Length - 1) = CStr(VoteSelectDGV.Rows(i).Cells("col_Num").Value)
                End If
                ' Appends the grid row index of each selected district, in the same order as the
                ' path entries.
                rowCountArray.Add(i)
            End If
        Next
        '******************************
        '全投票区分のデータベースのファイル名を取得する
        '******************************
        If AllVoteCheckBox.Checked Then
            '出力先
            wStr = PrmDBDirTextbox.Text
            If wStr.EndsWith("\") = False Then
                wStr = wStr & "\"
            End If
            'ファイル名 例)DB.mdb
            wStr = wStr & PrmDBNameTextbox.Text & ".mdb"

            '全投票区分のデータベースのファイル名を配列に追加する
            If wFirstFlg_Param Then
                wMDBListPrm(0) = wStr
                wMDBListVot(0) = "ALL"
                wFirstFlg_Param = False
            Else
                ReDim Preserve wMDBListPrm(wMDBListPrm.Length)
                ReDim Preserve wMDBListVot(wMDBListVot.Length)
                wMDBListPrm(wMDBListPrm.Length - 1) = wStr
                wMDBListVot(wMDBListVot.Length - 1) = "ALL"
            End If
        End If

    End Sub

    ''' <summary>
    ''' 作成前デフォルトチェックを行う
    ''' </summary>
    ''' <param name="wMDBListPrm"></param>
    ''' <param name="wMDBListSub"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function checkCanoutput(ByVal wMDBListPrm() As String, ByVal wMDBListSub() As String) As Boolean

        Dim i As Integer
        Dim wStr As String
        Dim wBl As Boolean = False

        '******************************
        '既に同名DBファイルが存在するようであればメッセージを表示する
        '******************************
        For i = 0 To wMDBListPrm.Length - 1
            ' A single existing file is enough to trigger one overwrite question covering every
            ' file.
            If IO.File.Exists(wMDBListPrm(i)) Then
                wBl = True
                Exit For
            End If
        Next

        '既存のファイル名と重複するものがあった場合にメッセージを表示する
        If wBl Then
            wBl = ShowQuestionBox(Me, "指定した出力先に、既に同名のデータベースが存在します。↓全て上書き作成しますが、宜しいですか？", True)            ' True:はい False:いいえ
            If wBl = False Then Return False
        End If

        '******************************
        '作成の確認メッセージを表示する
        '******************************
        wStr = String.Empty

        ' The confirmation text depends on whether the previous-day correction box is checked.
        If ChkRevision.CheckState = CheckState.Unchecked Then
            wStr = "データベースを作成します。↓作成して宜しいですか？"
        ElseIf ChkRevision.CheckState = CheckState.Checked Then
            wStr = "前日補正用にデータベースを作成します。↓作成して宜しいですか？"
        End If

        wBl = ShowQuestionBox(Me, wStr, True)      ' True:はい False:いいえ
        If wBl = False Then Return False

        ' The stopwatch restarts only after both confirmations are answered Yes, so time spent in
        ' these dialogs is not measured.
        mBenchSw.Reset()
        mBenchSw.Start()

        Return True

    End Function

End Class
