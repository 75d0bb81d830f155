''' <summary>
''' Edits, as a grid of check boxes, which elections are held in which area, and saves that to
''' 不可能選挙マスタ, where a row for an election ID and 開票区 code means the election is not held there.
''' OnLoad blocks the form and OnShown calls showData, which loads the 開票区, the display items, the
''' elections and the stored matrix. showData then converts the matrix through the overridable
''' ConvertChecks and builds one column per display item and one row per election. Grid clicks move
''' State to Editing through setEditing. BtnUpdate snapshots the grid, re-reads everything in
''' checkOtherEdit to detect changes made elsewhere, and then updateData rewrites the table in a
''' retried transaction. GetDataShowItems, GetShowChecksEnabled and ConvertChecks return Nothing
''' here, so showData stops unless a derived class supplies them.
''' </summary>
Public Class マスタ登録_不可能選挙Basis

    '登録データに含まない
    Protected Enum FormState As Byte
        ''' <summary>
        ''' Uninitiated means nothing is loaded, Shown means the grid is built from the DB, Editing
        ''' means unsaved changes exist so closing asks for confirmation, and ShownChanged means a
        ''' save has just succeeded.
        ''' </summary>
        Uninitiated = 0         '初期化されていない
        Shown = 1               '表示されている
        Editing = 2             '作業中
        ShownChanged = 3        '表示変更後
    End Enum

    '■■■　フィールド　■■■
    Protected ShowItemName As String = String.Empty  '開票区または選挙区
    ''' <summary>
    ''' Goes to Shown or Editing at the end of a successful showData, from Shown or ShownChanged to
    ''' Editing in setEditing, from Editing to ShownChanged after updateData succeeds, and back to
    ''' Uninitiated in clearData, ForceClose and OnFormClosed.
    ''' </summary>
    Protected State As FormState


    '基本　
    Protected ShowItems() As CodeItemString
    ''' <summary>
    ''' Indexed (display item, election), which is (grid column, grid row); built by
    ''' ConvertChecks(True, ValueChecks) and overwritten with the grid values after a successful
    ''' save.
    ''' </summary>
    Protected ShowChecks(,) As Boolean                  '基本　画面登録状況（true/false）
    ''' <summary>
    ''' Same shape as ShowChecks; False cells are shown read-only, grey and unchecked, and
    ''' checkOtherEdit compares this against a fresh GetShowChecksEnabled result.
    ''' </summary>
    Protected ShowChecksEnabled(,) As Boolean           '基本　チェック変更有無
    ''' <summary>
    ''' Kept in the order the source returns them, because checkOtherEdit compares codes position by
    ''' position.
    ''' </summary>
    Protected ItemCountings() As CodeItemString         '開票区
    Protected ItemElections() As CodeItemInteger        '選挙
    ''' <summary>
    ''' Indexed (開票区, election); True means no 不可能選挙マスタ row exists for the pair, i.e. the election
    ''' is held there.
    ''' </summary>
    Protected ValueChecks(,) As Boolean                 '開票区選挙チェック


    '■■■　メソッド　■■■
    ''' <summary>
    ''' フォーム終了時の強制終了を行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ForceClose()

        ' Setting Uninitiated first means OnFormClosing does not see Editing, so the form closes
        ' without asking to discard changes.
        Me.State = FormState.Uninitiated
        Me.Close()

    End Sub

    '■■■　オーバーライドメソッド
    Protected Overridable Function ConvertChecks(ByRef bolToShow As Boolean, ByRef bolChecks As Boolean(,)) As Boolean(,)

        ' Maps between the (開票区, election) layout of ValueChecks and the (display item, election)
        ' layout of the grid: showData calls it with True, updateData with False. Returning
        ' Nothing makes showData clear the form and updateData return False.
        Return Nothing

    End Function

    ''' <summary>
    ''' DBへの問い合わせにより、現在登録されている開票区リストを作成する
    ''' </summary>
    ''' <returns>取得した一覧　失敗時はNothing</returns>
    ''' <remarks>id,code,name</remarks>
    Protected Overridable Function GetDataShowItems() As CodeItemString()

        ' Returning Nothing makes showData and checkOtherEdit fail; the returned items become the
        ' grid columns, with Text as the header.
        Return Nothing

    End Function

    ''' <summary>
    ''' DBへの問い合わせにより、現在登録されていて、編集可能な開票区リストを作成する
    ''' </summary>
    ''' <returns>編集可否の2次元配列　失敗時はNothing</returns>
    ''' <remarks>id,code,name</remarks>
    Protected Overridable Function GetShowChecksEnabled() As Boolean(,)

        ' The result must cover at least (ShowItems.Length, ItemElections.Length), because
        ' showData and checkOtherEdit index it as (display item, election).
        Return Nothing

    End Function

    '■□■　イベント　■□■
    ''' <summary>
    ''' 終了時　変数の破棄処理を行う
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
        MyBase.OnFormClosed(e)

        '終了時
        Me.ShowItems = Nothing                          '基本情報
        Me.ShowChecks = Nothing                         '基本　画面登録状況（true/false）
        Me.ShowChecksEnabled = Nothing                  '基本　チェック変更有無
        Me.ItemCountings = Nothing                      '開票区
        Me.ItemElections = Nothing                      '選挙
        Me.ValueChecks = Nothing                        '開票区選挙チェック
        Me.State = FormState.Uninitiated                '未初期化

        ' Undoes the InitializeErrorBox done in OnLoad.
        Me.DisposeErrorBox()        'エラーを表示するためのコントロール

    End Sub

    ''' <summary>
    ''' 終了時 編集途中で終了する場合
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnFormClosing(e As System.Windows.Forms.FormClosingEventArgs)
        MyBase.OnFormClosing(e)

        ' Only unsaved edits prompt; if the user declines to discard, the close is cancelled and
        ' the form stays open with its edits.
        If Me.State = FormState.Editing Then
            If Not Me.ShowQuestionBox(Me, "編集した設定を破棄しますか？", False) Then
                e.Cancel = True
                Return
            End If
        End If

    End Sub

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)

        '画面の初期化
        Me.InitializeErrorBox(Me, AppGlobal.System)

        ' clearData empties the grid and disables DgvEdit, BtnAllSelect and BtnUpdate, so nothing
        ' is usable before OnShown loads data.
        Me.clearData()

        '表示直前のレイアウト
        Me.Enabled = False
        Me.UseWaitCursor = True

    End Sub

    ''' <summary>
    ''' フォーム表示終了時　データの取得処理を行う
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnShown(e As System.EventArgs)
        ' showData runs once the form is visible; its result is ignored, so the form is re-enabled
        ' even when loading failed, with the controls as clearData left them.
        MyBase.OnShown(e)

        '画面にデータを追加表示
        Me.showData()

        Me.UseWaitCursor = False
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Checks every cell, read-only ones included, then marks the form as edited; setEditing leaves
    ''' State alone for reader-level users or when nothing is loaded.
    ''' </summary>
    Private Sub BtnAllSelect_Click(sender As System.Object, e As System.EventArgs) Handles BtnAllSelect.Click
        Dim i As Integer
        Dim j As Integer

        'すべて選択
        For i = 0 To Me.DgvEdit.RowCount - 1
            For j = 0 To Me.DgvEdit.ColumnCount - 1
                Me.DgvEdit.Item(j, i).Value = True
            Next j
        Next i

        Me.setEditing()

    End Sub

    ''' <summary>
    ''' Asks the owning マスタ登録_管轄区 form to open the screen for the other input mode; with any other
    ''' owner, or none, the click does nothing.
    ''' </summary>
    Private Sub BtnChange_Click(sender As System.Object, e As System.EventArgs) Handles BtnChange.Click
        Dim frmBack As マスタ登録_管轄区 = Nothing

        If (Me.Owner IsNot Nothing) AndAlso (TypeOf Me.Owner Is マスタ登録_管轄区) Then
            frmBack = CType(Me.Owner, マスタ登録_管轄区)
        End If
        If (frmBack Is Nothing) Then
            Return
        End If

        '不可能選挙　受付方式（選挙区or開票区）で表示する画面を切り替える
        Select Case AppGlobal.System.WayOfNoElection
            ' The target is the opposite of the current setting: COUNTING opens the CONSTITUENCY
            ' form and CONSTITUENCY opens the COUNTING form; other values do nothing.
            Case WayOfNoElectionKind.COUNTING
                '選挙区で設定する
                frmBack.ShowFormElection(WayOfNoElectionKind.CONSTITUENCY)
            Case WayOfNoElectionKind.CONSTITUENCY
                '開票区で設定する
                frmBack.ShowFormElection(WayOfNoElectionKind.COUNTING)
        End Select

    End Sub

    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs) Handles BtnClose.Click

        ' Close raises FormClosing, so unsaved edits still trigger the discard question.
        Me.Close()

    End Sub

    ''' <summary>
    ''' 画面上の設定を不可能選挙マスタに登録し、画面表示を更新する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles BtnUpdate.Click
        ' Saves only after checkOtherEdit confirms the DB still matches what was loaded. After a
        ' successful save updateData leaves State at ShownChanged, so the form closes here without
        ' the discard question.
        Dim bolResult As Boolean
        Dim bolValueBack(,) As Boolean
        Dim i As Integer
        Dim j As Integer

        '形式チェック　未初期化であればキャンセル
        If Me.State = FormState.Uninitiated Then
            Return
        End If

        ' Snapshot indexed (column, row), the same layout as ShowChecks; e.g. 3 display items and
        ' 2 elections give ReDim(2, 1), a 3×2 array whose element (2, 1) is the last cell of the
        ' second row.
        ReDim bolValueBack(Me.DgvEdit.ColumnCount - 1, Me.DgvEdit.RowCount - 1)
        For i = 0 To Me.DgvEdit.RowCount - 1
            For j = 0 To Me.DgvEdit.ColumnCount - 1
                bolValueBack(j, i) = Me.DgvEdit.Item(j, i).Value
            Next j
        Next i

        ' Each mismatch shows its own message inside checkOtherEdit, so no save is attempted and
        ' nothing more is shown here.
        bolResult = Me.checkOtherEdit
        If bolResult Then
            bolResult = Me.updateData(bolValueBack)
        End If
        bolValueBack = Nothing

        If bolResult Then
            Me.Close()
        End If

    End Sub


    ''' <summary>
    ''' Only clicks on the check box content count as an edit; clicks elsewhere in a cell leave
    ''' State unchanged.
    ''' </summary>
    Private Sub DgvEdit_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvEdit.CellContentClick

        Me.setEditing()

    End Sub

    '■■■　プライベートメソッド　■■■
    ''' <summary>
    ''' （内部処理用）　変数の破棄処理を行う
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub clearData()

        ' Used both before loading and after a failed load; it does not touch BtnChange, which
        ' showData sets separately.
        Me.State = FormState.Uninitiated        '未初期化

        '画面コントロールのクリア
        Me.DgvEdit.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.DgvEdit.Columns.Clear()
        Me.DgvEdit.Rows.Clear()

        '取得情報の破棄
        Me.ShowItems = Nothing
        Me.ShowChecks = Nothing
        Me.ShowChecksEnabled = Nothing
        Me.ItemCountings = Nothing                  '開票区
        Me.ItemElections = Nothing                  '選挙
        Me.ValueChecks = Nothing                    '開票区選挙チェック

        'コントロール使用不可
        Me.DgvEdit.Enabled = False

        '全て選択ボタンを使用不可
        Me.BtnAllSelect.Enabled = False

        '更新ボタンを使用不可
        Me.BtnUpdate.Enabled = False

    End Sub

    ''' <summary>
    ''' 編集を始める前に現在の状態を取得し、変更されていないかを確認する
    ''' </summary>
    ''' <returns>true:変更されていない　false:変更されている</returns>
    ''' <remarks></remarks>
    Private Function checkOtherEdit() As Boolean
        ' Re-reads each source and compares it with what showData loaded, in a fixed order:
        ' display items, elections, 開票区 (when they are a separate array), editability, then the
        ' stored checks. The first mismatch or failed read ends with one message and skips every
        ' later stage, so True means every stage matched.
        Dim bolResult As Boolean = True
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim strItems() As CodeItemString
        Dim colItems() As CodeItemInteger
        Dim strCounting() As CodeItemString
        Dim bolChecksEnabled(,) As Boolean
        Dim bolValueChecks(,) As Boolean

        '基本　開票区的なもの
        If bolResult Then

            '基本更新

            '画面上のデータを確認
            strItems = Me.GetDataShowItems
            bolResult = (Not (strItems Is Nothing))

            If (bolResult) Then

                '要素数　件数
                bolResult = (Me.ShowItems.Length = strItems.Length)
                ' Lengths must match before codes are compared position by position, so a
                ' reordered list counts as changed even when it holds the same codes.
                If (bolResult) Then

                    For i = 0 To Me.ShowItems.Length - 1
                        If (Not (Me.ShowItems(i).Code.Equals(strItems(i).Code))) Then     'id
                            bolResult = False : Exit For
                        End If
                    Next i

                End If

                If Not bolResult Then
                    '登録状況が変わっている旨を出力する
                    Me.ShowErrorBox(AppGlobal.User, Me.ShowItemName + "の登録状態が変更されている可能性があります。↓一旦この画面を閉じて設定をやり直してください。")
                End If
                strItems = Nothing

            End If

        End If


        '選挙
        If bolResult Then
            colItems = Me.getDataElections
            bolResult = (Not (colItems Is Nothing))

            If (bolResult) Then
                '要素数　件数
                bolResult = (Me.ItemElections.Length = colItems.Length)
                If (bolResult) Then
                    For i = 0 To Me.ItemElections.Length - 1
                        ' Election codes are integers compared with =; e.g. stored [1, 2] against
                        ' fresh [1, 3] stops at index 1 and shows the election message.
                        If (Not (Me.ItemElections(i).Code = colItems(i).Code)) Then
                            bolResult = False
                            Exit For
                        End If
                    Next i
                End If

                If Not bolResult Then
                    '登録状況が変わっている旨を出力する
                    Me.ShowErrorBox(AppGlobal.User, "選挙の登録状態が変更されている可能性があります。↓一旦この画面を閉じて設定をやり直してください。")
                End If
                colItems = Nothing

            End If
        End If

        '条件付き　開票区
        If (bolResult And (Not (Me.ShowItems.Equals(Me.ItemCountings)))) Then
            strCounting = Me.getDataCountings
            bolResult = (Not (strCounting Is Nothing))

            If bolResult Then
                '要素数　件数
                bolResult = (Me.ItemCountings.Length = strCounting.Length)
                If (bolResult) Then
                    For i = 0 To Me.ItemCountings.Length - 1
                        If (Not (Me.ItemCountings(i).Code.Equals(strCounting(i).Code))) Then     'id
                            bolResult = False
                            Exit For
                        End If
                    Next i
                End If

                If Not bolResult Then
                    '登録状況が変わっている旨を出力する
                    Me.ShowErrorBox(AppGlobal.User, "開票区の登録状態が変更されている可能性があります。↓一旦この画面を閉じて設定をやり直してください。")
                End If
                strCounting = Nothing

            End If

        End If

        'DB上の編集可能状況
        If (bolResult) Then

            '選挙区選挙の状況
            bolChecksEnabled = Me.GetShowChecksEnabled
            ' A Nothing result ends the check with False, without a message from this method.
            bolResult = (Not (bolChecksEnabled Is Nothing))

            If bolResult Then
                ' Covers every (display item, election) pair; e.g. 2 display items and 3 elections
                ' compare 6 cells, from (0,0) to (1,2).
                For j = 0 To Me.ItemElections.Length - 1
                    For k = 0 To Me.ShowItems.Length - 1

                        If (Not (bolChecksEnabled(k, j) = Me.ShowChecksEnabled(k, j))) Then

                            bolResult = False : Exit For
                        End If
                    Next k
                Next j
                If Not bolResult Then
                    '登録状況が変わっている旨を出力する
                    Me.ShowErrorBox(AppGlobal.User, "選挙または選挙区の設定の登録状態が↓他のユーザーによって変更されている可能性があります。↓一旦この画面を閉じて設定をやり直してください。")
                End If
                bolChecksEnabled = Nothing

            End If

        End If


        '選挙区選挙の実施有無の状況

        If (bolResult) Then

            ' Reads 不可能選挙マスタ again with the stored 開票区 and election lists, so the fresh matrix has
            ' the same (開票区, election) shape as ValueChecks.
            bolValueChecks = Me.getDataChecks(Me.ItemCountings, Me.ItemElections)
            bolResult = (Not (bolValueChecks Is Nothing))

            If (bolResult) Then
                For j = 0 To Me.ItemElections.Length - 1
                    For k = 0 To Me.ItemCountings.Length - 1

                        If (Not (bolValueChecks(k, j) = Me.ValueChecks(k, j))) Then
                            bolResult = False : Exit For
                        End If
                    Next k
                Next j
                If Not bolResult Then
                    '登録状況が変わっている旨を出力する
                    Me.ShowErrorBox(AppGlobal.User, "選挙の実施有無の設定の登録状態が↓他のユーザーによって変更されている可能性があります。↓一旦この画面を閉じて設定をやり直してください。")
                End If
                bolValueChecks = Nothing

            End If

        End If


        Return bolResult


    End Function

    ''' <summary>
    ''' 不可能選挙マスタから抽出した実施有無チェックの状況
    ''' </summary>
    ''' <param name="strCountings">取得済み情報　開票区群</param>
    ''' <param name="intElections">取得済み情報　選挙群</param>
    ''' <returns>2次元配列　実施可能：true　実施不可能：false</returns>
    ''' <remarks></remarks>
    Private Function getDataChecks(ByRef strCountings() As CodeItemString, ByRef intElections() As CodeItemInteger) As Boolean(,)
        ' Fetches the whole table once, then filters it in memory with DataTable.Select for each
        ' pair, so the database is queried a single time regardless of grid size.
        Dim bolResult As Boolean(,) = Nothing
        Dim strSql As String
        Dim tableSelect As DataTable = Nothing
        Dim i As Integer
        Dim j As Integer

        'SQL　文
        strSql = "SELECT " & _
                    "[CodeI]AS[選挙ID]," & _
                    "[CodeS]AS[開票区コード] " & _
                 "FROM [不可能選挙マスタ] " & _
                 "ORDER BY [CodeI]ASC,[CodeS]ASC" & _
                 ";"

        'データの取得
        Try
            ' On failure the error is shown and the method returns Nothing.
            tableSelect = AppGlobal.DB.GetDataTable(strSql)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSql)
            tableSelect = Nothing
        End Try

        '取得した内容から　実施有無チェックの設定を抽出する
        If tableSelect Is Nothing = False Then

            ' Sized (開票区 count, election count); e.g. 4 開票区 and 2 elections give indices (0..3,
            ' 0..1).
            ReDim bolResult(strCountings.Length - 1, intElections.Length - 1)
            strSql = String.Empty
            Try

                ' With elections [1, 2], 開票区 ["A", "B"] and one table row (1, "B"), only element
                ' (1, 0) becomes False; the other three stay True.
                For i = 0 To intElections.Length - 1
                    For j = 0 To strCountings.Length - 1

                        'SQL　文
                        strSql = "[選挙ID]=" & intElections(i).Code.ToString & " AND [開票区コード]=" & Me.GetSqlStringValue(strCountings(j).Code)

                        '不可能選挙マスタに登録がなければ（実施あり）trueで設定
                        bolResult(j, i) = (tableSelect.Select(strSql).Length < 1)

                    Next j
                Next i

            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSql)
                bolResult = Nothing
            End Try
        End If

        'テーブルの破棄
        If tableSelect Is Nothing = False Then
            ' The table is disposed on both the success and the failure path; only the computed
            ' array is returned.
            tableSelect.Dispose()
            tableSelect = Nothing
        End If

        Return bolResult

    End Function

    ''' <summary>
    ''' DBへの問い合わせにより開票区リストを作成する
    ''' </summary>
    ''' <returns>取得した一覧　失敗時はNothing</returns>
    ''' <remarks>id,code,name</remarks>
    Private Function getDataCountings() As CodeItemString()
        ' Returns Nothing with no message when AppGlobal.DB.IsCreated is False, and Nothing after
        ' an error message when reading fails; callers treat Nothing as failure.
        Dim colResult() As CodeItemString = Nothing
        Dim dtbConstituency As Constituency

        If (AppGlobal.DB.IsCreated) Then

            dtbConstituency = New Mirenia.Constituency
            Try
                'データの取得
                dtbConstituency.GetData(AppGlobal.DB)
                'データ取得済みのレコード配列を取得
                colResult = dtbConstituency.GetCountingArray

            Catch exDlg As MessageDialogErrorException
                Me.ShowErrorBox(AppGlobal.User, "開票区の情報取得中にエラーが発生しました。", exDlg, exDlg.SqlString)
                colResult = Nothing
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "開票区の情報取得中にエラーが発生しました。", ex)
                colResult = Nothing
            Finally
                dtbConstituency = Nothing
            End Try

        End If

        Return colResult

    End Function


    ''' <summary>
    ''' DBへの問い合わせにより選挙リストを作成する
    ''' </summary>
    ''' <returns>取得した一覧　失敗時はNothing</returns>
    ''' <remarks>id,code,name</remarks>
    Private Function getDataElections() As CodeItemInteger()
        ' Returns Nothing after showing an error if reading fails, which stops showData and
        ' checkOtherEdit.
        Dim colResult() As CodeItemInteger = Nothing
        Dim dtbElection As ElectionInformation

        dtbElection = New Mirenia.ElectionInformation
        Try

            'データの取得
            dtbElection.GetData(AppGlobal.DB)

            colResult = dtbElection.GetElectionArray

        Catch exDlg As MessageDialogErrorException
            '取得処理でエラーが発生しました。
            Me.ShowErrorBox(AppGlobal.User, "選挙の情報取得中にエラーが発生しました。", exDlg, exDlg.SqlString)
            colResult = Nothing

        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "選挙の情報取得中にエラーが発生しました。", ex)
            colResult = Nothing
        Finally
            dtbElection = Nothing
        End Try

        Return colResult

    End Function

    ''' <summary>
    ''' 選挙区情報の存在を返す
    ''' </summary>
    ''' <returns>true:データがある false:データがない</returns>
    ''' <remarks></remarks>
    Private Function hasConstituencyData() As Boolean
        ' Reads at most one row from 選挙区情報 and returns True only if one exists; a read error shows
        ' a message and yields False, which keeps BtnChange hidden in showData.
        Dim bolResult As Boolean = False
        Dim strSql As String

        'SQL分
        strSql = "SELECT TOP 1 * FROM 選挙区情報;"

        '選挙区情報テーブルから１レコード取得してみる
        Dim dtb選挙区情報エンティティ As DataTable = Nothing
        Try
            dtb選挙区情報エンティティ = AppGlobal.DB.GetDataTable(strSql)
            bolResult = (dtb選挙区情報エンティティ.Rows.Count > 0)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "選挙区の情報の確認中にエラーが発生しました。", ex, strSql)
            bolResult = False
        Finally
            If dtb選挙区情報エンティティ Is Nothing = False Then
                dtb選挙区情報エンティティ.Dispose()
                dtb選挙区情報エンティティ = Nothing
            End If

        End Try

        'データが１件以上あればtrueを返す
        Return bolResult

    End Function

    ''' <summary>
    ''' 編集可能であれば変更状況を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setEditing()

        '上位権限者の場合は編集不可能
        If AppGlobal.User.IsLevelReader(False) Then
            ' Reader-level users never enter Editing, so BtnUpdate stays disabled and closing
            ' never prompts.
            Return
        End If

        ' Uninitiated is left unchanged, so clicks before loading or after a failed load do not
        ' enable saving.
        If (Me.State = FormState.Shown) Or (Me.State = FormState.ShownChanged) Then
            Me.State = FormState.Editing
            Me.BtnUpdate.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' 画面にデータを追加表示する
    ''' </summary>
    ''' <returns>true:成功 false:失敗</returns>
    ''' <remarks></remarks>
    Private Function showData() As Boolean
        ' Each stage runs only if the previous one succeeded. An empty 開票区, display item or
        ' election list shows an information message and stops loading, and a Nothing result stops
        ' it with no further message from this method. On any failure clearData resets the grid
        ' and State.
        Dim bolResult As Boolean = True
        ' Ends as Shown unless a read-only cell has a converted True check, in which case it ends
        ' as Editing.
        Dim stateFinal As FormState = FormState.Shown
        Dim i As Integer
        Dim j As Integer

        Dim column As System.Windows.Forms.DataGridViewCheckBoxColumn

        '変数の初期化
        Me.clearData()

        '開票区の取得
        Me.ItemCountings = getDataCountings()

        bolResult = (Not (Me.ItemCountings Is Nothing))
        If bolResult Then
            '開票区がなければ表示せず終了
            If (Me.ItemCountings.Length < 1) Then
                Me.ShowInformationBox(Me, "開票区が登録されていません。")
                bolResult = False
            End If
        End If

        '表示設定　全体の表示を取得する
        If bolResult Then
            Me.ShowItems = Me.GetDataShowItems
            bolResult = (Not (Me.ShowItems Is Nothing))
            If bolResult Then
                '表示対象要素がなければ表示せず終了
                If (Me.ShowItems.Length < 1) Then
                    Me.ShowInformationBox(Me, Me.ShowItemName + "が登録されていません。")
                    bolResult = False
                End If
            End If
        End If

        '選挙
        If (bolResult) Then

            Me.ItemElections = Me.getDataElections        '選挙を取得する

            bolResult = (Not (Me.ItemElections Is Nothing))
            If bolResult Then
                '表示対象要素がなければ表示せず終了
                If (Me.ItemElections.Length < 1) Then
                    Me.ShowInformationBox(Me, "選挙が登録されていません。")
                    bolResult = False
                End If
            End If

        End If
        If (bolResult) Then
            '不可能選挙マスタの情報を取得する
            Me.ValueChecks = Me.getDataChecks(Me.ItemCountings, Me.ItemElections)

            bolResult = (Not (Me.ValueChecks Is Nothing))
        End If
        If (bolResult) Then

            '表示を設定する
            Me.ShowChecks = Me.ConvertChecks(True, Me.ValueChecks)

            bolResult = (Not (Me.ShowChecks Is Nothing))
        End If

        '選挙区選挙の登録状態を取得する
        If (bolResult) Then
            Me.ShowChecksEnabled = Me.GetShowChecksEnabled

            bolResult = (Not (Me.ShowChecksEnabled Is Nothing))
        End If

        '画面コントロール設定
        If bolResult Then
            '第二項目
            For i = 0 To Me.ShowItems.Length - 1
                ' One check-box column per display item, in ShowItems order, so grid column i
                ' matches ShowChecks(i, …).
                column = New System.Windows.Forms.DataGridViewCheckBoxColumn

                ' The column name is "Item" plus the item code; e.g. code "05" gives "Item05".
                column.Name = "Item" + Me.ShowItems(i).Code
                column.HeaderText = Me.ShowItems(i).Text
                column.HeaderCell.Style() = New System.Windows.Forms.DataGridViewCellStyle
                column.HeaderCell.Style.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                column.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
                column.Resizable = System.Windows.Forms.DataGridViewTriState.True
                column.ValueType = GetType(Boolean)
                column.TrueValue = True
                column.FalseValue = False

                Me.DgvEdit.Columns.Add(column)
            Next i

            ' One row per election, with the election text in the row header, so grid row j
            ' matches ItemElections(j).
            For j = 0 To Me.ItemElections.Length - 1

                '行を追加
                Me.DgvEdit.Rows.Add()
                Me.DgvEdit.Rows(j).HeaderCell.ValueType = GetType(String)
                Me.DgvEdit.Rows(j).HeaderCell.Value = Me.ItemElections(j).Text

                For i = 0 To Me.ShowItems.Length - 1
                    ' Editable cells get the converted check value on white; non-editable cells
                    ' are forced unchecked, read-only and grey.
                    If (Me.ShowChecksEnabled(i, j)) Then
                        Me.DgvEdit.Item(i, j).Value = Me.ShowChecks(i, j)
                        Me.DgvEdit.Item(i, j).ReadOnly = False
                        Me.DgvEdit.Item(i, j).Style.BackColor = Color.White
                    Else
                        Me.DgvEdit.Item(i, j).Value = False
                        Me.DgvEdit.Item(i, j).ReadOnly = True
                        Me.DgvEdit.Item(i, j).Style.BackColor = Color.LightGray

                        'なぜか実施否にチェックが入っている場合は編集中にする
                        If (Me.ShowChecks(i, j)) Then
                            ' The cell shows unchecked while the converted value is True, so the
                            ' grid already differs from the database; starting in Editing enables
                            ' BtnUpdate to save that difference.
                            stateFinal = FormState.Editing
                        End If
                    End If

                Next i
            Next j

        End If

        If bolResult = False Then
            Me.clearData()      '状態を初期化する
        End If

        If bolResult Then
            Me.State = stateFinal
            Me.DgvEdit.Enabled = True
            Me.BtnAllSelect.Enabled = True
        End If
        ' Right after loading, Update is enabled only in that Editing case; otherwise setEditing
        ' enables it on the first edit.
        Me.BtnUpdate.Enabled = (bolResult And (stateFinal = FormState.Editing))

        Me.BtnChange.Enabled = bolResult
        Me.BtnChange.TabStop = False

        ' Reference checks: only when ConvertChecks returned the very array it was given is
        ' BtnChange shown, and only if 選挙区情報 has at least one row; otherwise its visibility is
        ' left as it was.
        If Not Me.ShowChecks Is Nothing And Not Me.ValueChecks Is Nothing Then
            If Me.ShowChecks.Equals(Me.ValueChecks) Then
                Me.BtnChange.Visible = Me.hasConstituencyData()
            End If
        End If

        'システム管理者の場合には設定変更は行えない
        If AppGlobal.User.IsLevelReader(False) Then
            ' Reader-level users still see the buttons but can neither save nor switch mode.
            Me.BtnUpdate.Enabled = False 'あえて画面上は見せておく
            Me.BtnChange.Enabled = False
        End If

        Return bolResult

    End Function

    ''' <summary>
    ''' 不可能選挙マスタを更新する
    ''' </summary>
    ''' <param name="bolShowChecks"></param>
    ''' <returns>true:成功 false:失敗</returns>
    ''' <remarks></remarks>
    Private Function updateData(ByRef bolShowChecks(,) As Boolean) As Boolean
        ' Converts the grid layout back to (開票区, election), then in one transaction deletes every
        ' row of 不可能選挙マスタ and inserts one row for each False cell, so the table ends up holding
        ' exactly the pairs where the election is not held.
        Dim bolChecksBack As Boolean(,)
        Dim i As Integer
        Dim j As Integer

        'DB配列作成
        bolChecksBack = Me.ConvertChecks(False, bolShowChecks)

        If bolChecksBack Is Nothing Then
            Return False
        End If

        Dim dlg As MessageDialogErrorException = Nothing
        Dim dbTransactions() As System.Data.Common.DbTransaction = Nothing
        Dim dbCommands() As System.Data.Common.DbCommand = Nothing
        Dim strSql As String = String.Empty
        Dim bolDone As Boolean = False
        Dim intRetryCnt As Integer = 0

        ' Loops until the work commits or an error is recorded; only the two busy codes below
        ' leave dlg as Nothing, and they repeat the whole delete-and-insert attempt.
        Do While (bolDone = False) And (dlg Is Nothing)
            Try

                AppGlobal.DB.OpenConnection(False)

                'トランザクション
                dbTransactions = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)

                'コマンド
                dbCommands = AppGlobal.DB.GetDataCommand()

                'トランザクションにコマンド結合
                For i = 0 To dbTransactions.Length - 1
                    ' Commands are paired with transactions by index, and every SQL statement is
                    ' run through the whole command array.
                    dbCommands(i).Transaction = dbTransactions(i)
                Next i

                ' 削除クエリの実行
                strSql = "DELETE FROM 不可能選挙マスタ;"
                ' Deleting everything first means cells set back to True need no explicit delete,
                ' because the table is rebuilt from bolChecksBack.
                AppGlobal.DB.ExecuteCommandSql(dbCommands, strSql)

                ' 選挙区選挙の更新
                strSql = String.Empty
                For i = 0 To Me.ItemElections.Length - 1
                    For j = 0 To Me.ItemCountings.Length - 1

                        ' False means the election is not held, so a row is inserted; e.g.
                        ' election code 2 with 開票区 "B" False gives one INSERT with CodeI 2 and
                        ' CodeS from GetSqlStringValue("B").
                        If (Not bolChecksBack(j, i)) Then

                            ' ID is the constant 'ELT00' for every row, and the update time is the
                            ' server-side expression from GetServerNowSql.
                            strSql = "INSERT INTO 不可能選挙マスタ([ID],[CodeI],[CodeS],[UpdateTime],[UpdateUser])VALUES(" & _
                                    "'ELT00'," & _
                                    Me.ItemElections(i).Code.ToString & "," & _
                                    Me.GetSqlStringValue(Me.ItemCountings(j).Code) & "," & _
                                    AppGlobal.DB.GetServerNowSql() & "," & _
                                    Me.GetSqlStringValue(AppGlobal.User.UserID) & _
                                    ");"
                            AppGlobal.DB.ExecuteCommandSql(dbCommands, strSql)
                            strSql = String.Empty

                        End If

                    Next j
                Next i

                bolDone = True       '完了！

            Catch exOleDb As System.Data.OleDb.OleDbException

                ' Only the first OLE DB error's NativeError decides between retrying and failing.
                Select Case exOleDb.Errors(0).NativeError
                    Case -544083682, -67306500   'レコードが既に処理中
                        ' Attempts 1 to 3 fail with the count at 0, 1 and 2 and retry after 500
                        ' ms; the fourth failure sees 3 and gives up, so there are at most four
                        ' attempts and three waits.
                        If (intRetryCnt >= 3) Then
                            dlg = New ExceptionDbUpdate("他の端末がデータにアクセス中です。↓しばらく待ってから再度実行してください。", exOleDb, strSql)
                        End If
                    Case Else
                        dlg = New ExceptionDbUpdate(exOleDb.Message, exOleDb, strSql)
                End Select

            Catch ex As Exception
                dlg = New ExceptionDbUpdate(ex.Message, ex, strSql)
            End Try

            ' Commits only when every statement ran and no error was recorded; any other outcome
            ' rolls back, retried attempts included, so the delete never lands without its
            ' inserts.
            Try
                'トランザクションのコミット
                If Not (dbTransactions Is Nothing) Then
                    For i = 0 To dbTransactions.Length - 1
                        If (dlg Is Nothing) And bolDone Then
                            dbTransactions(i).Commit()
                        Else
                            dbTransactions(i).Rollback()
                        End If
                    Next
                End If

            Catch ex As Exception
                ' A commit or rollback failure is recorded as a connection error, which ends the
                ' loop.
                dlg = New ExceptionDbConnect(ex.Message, ex)
            End Try

            'クローズ
            If AppGlobal.DB.IsOpened Then
                ' Connection, commands and transactions are released on every pass, so a retry
                ' starts with a fresh connection and transaction.
                AppGlobal.DB.CloseConnection(False)
            End If

            'コマンド	破棄
            If Not (dbCommands Is Nothing) Then
                For i = 0 To dbCommands.Length - 1
                    dbCommands(i).Dispose()
                    dbCommands(i) = Nothing
                Next
                dbCommands = Nothing
            End If

            'トランザクション 破棄
            If Not (dbTransactions Is Nothing) Then
                For i = 0 To dbTransactions.Length - 1
                    dbTransactions(i).Dispose()
                    dbTransactions(i) = Nothing
                Next
                dbTransactions = Nothing
            End If

            If (dlg Is Nothing And (Not (bolDone))) Then
                ' Waits only after a retryable busy error.
                Threading.Thread.Sleep(500)
                intRetryCnt = intRetryCnt + 1
            End If

        Loop

        'エラーメッセージの表示
        If (dlg Is Nothing) Then
            Me.ShowInformationBox(Me, "選挙の実施有無を保存しました。")
        Else
            Me.ShowErrorBox(AppGlobal.User, "設定の保存中にエラーが発生しました。", dlg, dlg.SqlString)
        End If

        '配列の結果を保持しておく
        If (dlg Is Nothing) Then
            ' After success the in-memory copies take the saved values, so a later checkOtherEdit
            ' on this form compares against what was just written.
            For i = 0 To Me.ItemElections.Length - 1
                For j = 0 To Me.ItemCountings.Length - 1
                    Me.ValueChecks(j, i) = bolChecksBack(j, i)
                Next j
            Next i
            For i = 0 To Me.DgvEdit.RowCount - 1
                For j = 0 To Me.DgvEdit.ColumnCount - 1
                    Me.ShowChecks(j, i) = bolShowChecks(j, i)
                Next j
            Next i

            ' ShownChanged lets the form close without the discard question and lets a further
            ' edit re-enter Editing.
            Me.State = FormState.ShownChanged
            Me.BtnUpdate.Enabled = False

        End If
        '配列の破棄
        bolChecksBack = Nothing

        '戻り値を返す
        Return (dlg Is Nothing)

    End Function

End Class
