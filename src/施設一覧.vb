' Implements a facility picker and maintenance dialog that loads the facility master into memory
' once and filters it locally. Form_Load clears and disables the window, and Form_Shown loads the
' category list and the master table mMstHome before re-enabling it. The category, name and
' zip-code searches all filter mMstHome into FacilitiesList. Picking a row fills the edit panel,
' and the Set button hands ResultCode, ResultName and HomeData back with DialogResult.Yes.
' mEnabled is the shared gate: any failed load clears it, and every handler then does nothing.
' Option Compare Text makes the `=` string comparisons here, such as the owner-name check,
' case-insensitive.
Option Compare Text

Partial Public Class 施設一覧
    Inherits FormBasis

    ''' <summary>
    ''' フォームロード時
    ''' </summary>
    Private Sub Form_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' エラー画面の初期設定
        Me.InitializeErrorBox(Me, AppGlobal.System)

        ' 施設名検索検索キーワード欄
        FacilitiesNameRetrievalText.Text = String.Empty
        ' 郵便番号検索欄
        ZipCodeSearchText.Text = String.Empty
        ' 施設区分一覧
        DistrictList.Items.Clear()
        ' 施設一覧
        FacilitiesList.Items.Clear()

        ' 施設名検索キーワード欄
        FacilitiesNameRetrievalText.Enabled = mEnabled
        ' 郵便番号検索キーワード欄
        SearchButton.Enabled = mEnabled
        ' The search controls follow mEnabled, and Form_Shown sets them again after loading,
        ' because a failed load turns mEnabled off.
        ZipCodeSearchText.Enabled = mEnabled
        ZipoCodeSearchButton.Enabled = mEnabled
        DistrictList.Enabled = mEnabled
        FacilitiesList.Enabled = mEnabled
        ' Set and label printing stay disabled until FacilitiesList_SelectedIndexChanged sees a
        ' selection.
        SetButton.Enabled = False
        BtnPrint.Enabled = False

        ' CreateFontForPersonal may return Nothing; in that case the designer font is kept.
        Dim personalFont As System.Drawing.Font
        personalFont = Me.CreateFontForPersonal(Me.VoteManagerTextbox.Font)
        If personalFont IsNot Nothing Then
            Me.VoteManagerTextbox.Font = personalFont
        End If

        ' Locks the window and shows the wait cursor during the database loads in Form_Shown,
        ' which undoes all three settings at its end. When mEnabled is already False, Form_Shown
        ' exits at once, so the window is never locked.
        If mEnabled Then
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True
        End If

        ' The code box accepts exactly as many characters as FacilitiesList_SelectedIndexChanged
        ' cuts out of the list text for the facility code.
        HomeCodeTextbox.MaxLength = AppGlobal.System.PlaceHomeCode2

    End Sub

    ''' <summary>
    ''' フォーム表示時
    ''' </summary>
    Private Sub Form_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        ' Without mEnabled nothing is loaded, and the controls stay disabled as Form_Load left
        ' them.
        If mEnabled = False Then
            Exit Sub
        End If

        Dim strSql As String
        Dim dt As System.Data.DataTable
        Dim intDatabasIndex As Integer
        Dim rowCount As Integer
        Dim item As CodeItemString
        Dim tmpstr As String

        '施設分類一覧
        strSql = "SELECT [c_key]AS[コード],[c_data]AS[名称] FROM [施設分類マスタ] ORDER BY [c_key] ASC;"
        ' Each load below uses the same retry pattern: a failure clears mEnabled, and the loop
        ' repeats only when the failure carries a database index and SwitchAliveDatabase returns
        ' Yes.
        dt = Nothing
        Do While True

            ' Reset on every pass, so a retry that fails without a database index leaves the loop
            ' instead of asking again.
            intDatabasIndex = System.Int32.MinValue

            Try
                dt = AppGlobal.DB.GetDataTable(strSql)

                ' Cleared inside the loop so that a retry after a partial fill does not duplicate
                ' entries.
                DistrictList.Items.Clear()
                For rowCount = 0 To dt.Rows.Count - 1
                    item = New CodeItemString
                    item.Code = GetString(dt.Rows(rowCount)("コード"))
                    item.Text = GetString(dt.Rows(rowCount)("名称"))
                    DistrictList.Items.Add(item)
                Next

            Catch ex As System.Exception
                Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSql)
                mEnabled = False
                If TypeOf ex Is MessageDialogErrorException Then
                    intDatabasIndex = (CType(ex, MessageDialogErrorException)).DatabaseIndex
                End If
            Finally
                If dt IsNot Nothing Then
                    ' The list items hold copied strings, so the table can be disposed as soon as
                    ' the items are built.
                    dt.Dispose()
                    dt = Nothing
                End If
            End Try

            If mEnabled = True Then
                Exit Do
            ElseIf intDatabasIndex = System.Int32.MinValue Then
                Exit Do
            ElseIf (Me.SwitchAliveDatabase(intDatabasIndex) = Windows.Forms.DialogResult.Yes) Then
                mEnabled = True
            Else
                Exit Do
            End If
        Loop

        '施設マスタ
        If mEnabled Then

            ' DISTINCT matters for ONLY_DELIVERY, where the join to 投票情報 can return a facility
            ' once per matching vote row. The four column aliases are the names that the
            ' DataTable.Select filters and sorts later refer to.
            tmpstr = "SELECT DISTINCT " _
                    & "h.[c_key]AS[施設分類]," _
                    & "h.[c_skey]AS[コード]," _
                    & "h.[c_data]AS[名称]," _
                    & "h.[c_ad1]AS[ZipCode] " _
                    & "FROM [施設マスタ] h"

            strSql = tmpstr

            '施設マスタ更新時の特殊処理
            Select Case mTarget
                ' The target restricts the rows by c_scd (domestic excludes '9', abroad is only
                ' '9') or, for delivery, keeps only facilities named by uncancelled 投票情報 rows of
                ' the absent-facility reception kind.
                Case TargetKind.ONLY_DOMESTIC
                    strSql += " WHERE NOT(h.[c_scd]='9')"
                Case TargetKind.ONLY_ABLOAD
                    strSql += " WHERE h.[c_scd]='9'"
                Case TargetKind.ONLY_DELIVERY
                    strSql += " INNER JOIN [投票情報] t ON t.[不在施設番号]=h.[c_skey]"
                    strSql += " WHERE t.[受付区分]='" & CODE_受付区分_不在施設 & "'"
                    strSql += " AND t.[取消日時] IS NULL"
            End Select

            ' 期日前投票は全て表示する
            If mf_All = True Then
                ' With mf_All set, the query is rebuilt from tmpstr, so the conditions above are
                ' discarded and replaced by this branch.
                strSql = tmpstr

                '施設マスタ更新時の特殊処理
                Select Case mTarget
                    Case TargetKind.ONLY_DOMESTIC
                        strSql += " WHERE NOT(h.[c_scd]='9')"
                    Case TargetKind.ONLY_ABLOAD
                        strSql += " WHERE h.[c_scd]='9'"
                    Case TargetKind.ONLY_DELIVERY
                        strSql += " INNER JOIN [投票情報] t ON t.[不在施設番号]=h.[c_skey]"
                        strSql += " WHERE t.[受付区分] IN ('" & CODE_受付区分_不在施設 & "'"
                        ' An owner named 受理_指定施設投票_一括 also admits reception kind '15' in the IN
                        ' list.
                        If Owner.Name.Equals("受理_指定施設投票_一括") Then
                            strSql += " ,'15'"
                        End If
                        strSql += " ) AND t.[取消日時] IS NULL"
                End Select
                ' The execution-day condition is joined with AND after the target-specific
                ' conditions, using the day literal from GetSqlDayValue.
                strSql += " AND 執行日 = " & GetSqlDayValue(mExeDay) & ""

            End If

            ' Rows arrive ordered by category and then code; the category filter applies no sort
            ' of its own.
            strSql += " ORDER BY h.[c_key]ASC,h.[c_skey]ASC;"

            ' mMstHome is kept for the life of the form, and every search and category filter
            ' queries it in memory rather than the database.
            mMstHome = Nothing
            Do While True

                intDatabasIndex = System.Int32.MinValue
                Try
                    mMstHome = AppGlobal.DB.GetDataTable(strSql)
                Catch ex As System.Exception
                    Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSql)
                    mEnabled = False
                    If TypeOf ex Is MessageDialogErrorException Then
                        intDatabasIndex = (CType(ex, MessageDialogErrorException)).DatabaseIndex
                    End If
                End Try

                If mEnabled = True Then
                    Exit Do
                ElseIf intDatabasIndex = System.Int32.MinValue Then
                    Exit Do
                ElseIf (Me.SwitchAliveDatabase(intDatabasIndex) = Windows.Forms.DialogResult.Yes) Then
                    mEnabled = True
                    ' Drops any table left from the failed attempt before the query is retried.
                    If mMstHome IsNot Nothing Then
                        mMstHome.Dispose()
                        mMstHome = Nothing
                    End If
                Else
                    Exit Do
                End If
            Loop
        End If

        Dim access As FormBasisAccept = Nothing
        ' The print button is hidden only when the owner is a FormBasisAccept and the terminal's
        ' PrintLabelAbsent is False; `access` itself is not read afterwards.
        If Owner.Name IsNot Nothing AndAlso TypeOf Owner Is FormBasisAccept Then
            access = DirectCast(Owner, FormBasisAccept)
            'ラベル発行可能な場合のみ表示
            If AppGlobal.Terminal.PrintLabelAbsent = False Then BtnPrint.Visible = False
        End If

        'マスタ登録（施設）からの呼び出し時、セット（登録）ボタンを不可視にする。マスタ更新や在外投票(処理)からの呼び出し時は可視のまま
        If Owner.Name = "マスタ登録_施設" Then
            ' Because of Option Compare Text, this name match ignores case.
            SetButton.Visible = False
        End If

        ' 施設区分
        DistrictList.SelectedIndex = -1
        ' 施設一覧
        FacilitiesList.SelectedIndex = -1

        ' After a failed load, both the cached master and the category list are emptied, so
        ' nothing stale can be filtered.
        If mEnabled = False Then
            If mMstHome IsNot Nothing Then
                mMstHome.Dispose()
                mMstHome = Nothing
            End If
            DistrictList.Items.Clear()
        End If

        ' 施設名検索検索キーワード欄
        FacilitiesNameRetrievalText.Enabled = mEnabled
        ' 郵便番号検索キーワード欄
        SearchButton.Enabled = mEnabled
        ' Set again because the loads above may have turned mEnabled off since Form_Load.
        ZipCodeSearchText.Enabled = mEnabled
        ZipoCodeSearchButton.Enabled = mEnabled
        DistrictList.Enabled = mEnabled
        FacilitiesList.Enabled = mEnabled

        '2014/02/19 "参照のみ" の権限で　"施設一覧画面"から登録・印刷・削除が出来てしまうバグを発見・・・というか、そういう仕様
        If AppGlobal.User.IsLevelReader(False) Then
            ' Reader-level users lose every button that changes data, exports it or prints labels.
            AutoNumberButton.Enabled = False
            BtnImportCSV.Enabled = False
            BtnExportCSV.Enabled = False
            BtnUpdate.Enabled = False
            BtnPrint.Enabled = False
            BtnDelete.Enabled = False
        End If

        ' Resets the edit panel and, when loading succeeded, reloads its combo-box masters.
        Call clearControls()

        DistrictList.Select()

        ' Undoes the lock taken in Form_Load.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' 閉じるボタンクリック時
    ''' </summary>
    Private Sub CloseButton_Click(sender As System.Object, e As System.EventArgs) Handles CloseButton.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' 施設名検索キーワード欄 施設検索ボタンクリック時
    ''' </summary>
    Private Sub SearchButton_Click(sender As System.Object, e As System.EventArgs) Handles SearchButton.Click

        ' Ignores clicks while the window is locked for loading, and also after any failed load.
        If Me.Enabled = False Then Exit Sub

        If mEnabled = False Then
            Exit Sub
        End If

        ' The trimmed text is captured here because the code lookup below may overwrite the text
        ' box.
        Dim retrieval_strings = FacilitiesNameRetrievalText.Text.Trim

        If retrieval_strings.Length < 1 Then
            Me.ShowInformationBox(Me, "施設名を入力してください。")
            FacilitiesNameRetrievalText.Select()
            Exit Sub
        End If

        ' 施設区分
        DistrictList.SelectedIndex = -1
        ' 施設一覧
        FacilitiesList.SelectedIndex = -1

        ' selectMstHome only appends items, so the list is emptied first.
        FacilitiesList.Items.Clear()

        Dim KeyCode As String = String.Empty

        ' Reads the untrimmed text: when it is at least PlaceHomeCode characters long, its first
        ' PlaceHomeCode characters are tried as an exact facility code. Shorter input leaves
        ' KeyCode empty.
        If AppGlobal.System.PlaceHomeCode <= FacilitiesNameRetrievalText.Text.Length Then
            KeyCode = FacilitiesNameRetrievalText.Text.Substring(0, AppGlobal.System.PlaceHomeCode)
        End If

        ' Quotes in KeyCode are doubled so the value stays one SQL string literal.
        Dim strSql As String = "SELECT [c_data] AS [施設名],[c_skey] AS [コード] FROM 施設マスタ TOP1 WHERE c_skey ='" + KeyCode.Replace("'", "''") + "'"
        Dim iDatabaseIndex As Integer
        Do While True
            iDatabaseIndex = Integer.MinValue

            Dim Colmn As String
            Dim In_t As Integer
            Dim dt As DataTable = Nothing
            Try
                dt = AppGlobal.DB.GetDataTable(strSql)
                For In_t = 0 To dt.Rows.Count - 1
                    Colmn = GetString(dt.Rows(In_t)("施設名"))
                    ' A hit rewrites the search box as "code name"; with PlaceHomeCode = 4 and
                    ' input "0012abc", the box becomes "0012 " followed by the facility's name.
                    FacilitiesNameRetrievalText.Text = KeyCode + " " + Colmn

                    Dim item As New CodeItemString
                    item.Code = GetString(dt.Rows(In_t)("コード"))
                    item.Text = Colmn
                    item.TextWithCode = True
                    FacilitiesList.Items.Add(item)
                Next
                FacilitiesList.Select()
            Catch ex As Exception
                Me.ShowErrorBox(AppGlobal.User, "施設情報取得中にエラーが発生しました。", ex, strSql)
                If TypeOf ex Is MessageDialogErrorException Then
                    iDatabaseIndex = CType(ex, MessageDialogErrorException).DatabaseIndex
                End If
            Finally
                If dt IsNot Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If
            End Try

            ' Uses the same retry rule as Form_Shown. A retry empties the list so the rows are not
            ' added twice.
            If iDatabaseIndex = Integer.MinValue Then
                Exit Do
            ElseIf (Me.SwitchAliveDatabase(iDatabaseIndex) = Windows.Forms.DialogResult.Yes) Then
                FacilitiesList.SelectedIndex = -1
                FacilitiesList.Items.Clear()
            Else
                Exit Do
            End If
        Loop
        ' A match on the exact code ends the search; otherwise it falls back to a name LIKE filter
        ' on the cached master.
        If FacilitiesList.Items.Count > 0 Then
            Exit Sub
        End If

        ' The LIKE pattern comes from GetSqlOutWild. Name search passes -1 and zip search passes 0
        ' as the second argument.
        Dim filter = "[名称] LIKE " & Me.GetSqlOutWild(retrieval_strings, -1)
        ' Name matches are sorted by name, then category, then code.
        Dim snd_st = "[名称],[施設分類],[コード]"
        selectMstHome(filter, snd_st)

    End Sub

    ''' <summary>
    ''' Runs a DataTable.Select filter expression and sort against mMstHome and appends the matching
    ''' rows to FacilitiesList; the callers clear the list first. When mMstHome is Nothing, or the
    ''' expression is invalid, the exception is reported and the list is left empty.
    ''' </summary>
    Private Sub selectMstHome(ByVal wSqlWhere As String, ByVal wSqlOrder As String)

        Try

            '施設を検索・表示
            Dim rows() As System.Data.DataRow = mMstHome.Select(wSqlWhere, wSqlOrder)
            Dim rowCount As Integer
            For rowCount = 0 To rows.Length - 1
                Dim item As New CodeItemString
                item.Code = GetString(rows(rowCount)("コード"))
                item.Text = GetString(rows(rowCount)("名称"))
                item.TextWithCode = True
                FacilitiesList.Items.Add(item)
            Next
            FacilitiesList.Select()

        Catch ex As System.Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の抽出中にエラーが発生しました。", ex, "filter:" & wSqlWhere & "/Sort:" & wSqlOrder)
            FacilitiesList.Items.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' 郵便番号検索欄 郵便番号検索ボタンクリック時
    ''' </summary>
    Private Sub ZipoCodeSearchButton_Click(sender As System.Object, e As System.EventArgs) Handles ZipoCodeSearchButton.Click

        If Me.Enabled = False Then Exit Sub

        If mEnabled = False Then
            Exit Sub
        End If

        Dim retrieval_strings = ZipCodeSearchText.Text.Trim

        If retrieval_strings.Length < 1 Then
            Me.ShowInformationBox(Me, "郵便番号を入力してください。")
            ZipCodeSearchText.Select()
            Exit Sub
        End If

        ' 施設区分
        DistrictList.SelectedIndex = -1
        ' 施設一覧
        FacilitiesList.SelectedIndex = -1

        FacilitiesList.Items.Clear()

        ' Uses the same in-memory filter as the name search, but on the ZipCode column and sorted
        ' by zip code first.
        Dim filter = "[ZipCode] LIKE " & Me.GetSqlOutWild(retrieval_strings, 0)
        Dim snd_st = "[ZipCode],[施設分類],[コード]"
        selectMstHome(filter, snd_st)

    End Sub

    ''' <summary>
    ''' 選択ボタンクリック時
    ''' </summary>
    Private Sub SetButton_Click(sender As System.Object, e As System.EventArgs) Handles SetButton.Click

        If Me.Enabled = False Then Exit Sub

        ' Also reached through FacilitiesList_DoubleClick, so the same enabled checks guard both
        ' paths.
        If Me.FacilitiesList.Enabled = False Then Exit Sub

        If mEnabled = False Then
            Exit Sub
        End If

        Dim item As CodeItemString = Nothing

        If FacilitiesList.SelectedIndex >= 0 Then
            ' The list holds only CodeItemString entries, which is what makes this cast hold.
            item = CType(FacilitiesList.SelectedItem, CodeItemString)
        End If

        If item Is Nothing Then
            Me.ShowInformationBox(Me, "施設を選択してください。")
            Exit Sub
        End If

        ' ResultCode, ResultName and HomeData are what the caller reads once the dialog closes
        ' with mResult = Yes.
        ResultCode = item.Code
        ResultName = item.Text

        'ファサード実装により追加
        HomeData(0) = Me.ZIPCodeOneTextboxNumberOnly.Text.Trim() + "-" + Me.ZIPCodeTwoTextboxNumberOnly.Text.Trim()
        HomeData(1) = Me.AddressOneTextbox.Text.Trim()
        HomeData(2) = Me.HomeNameTextbox.Text.Trim()
        HomeData(3) = Me.VoteManagerTextbox.Text.Trim()
        HomeData(4) = Me.HonorificCombobox.Text.Trim()

        mResult = Windows.Forms.DialogResult.Yes

        Me.Close()

    End Sub

    ''' <summary>
    ''' 施設区分 施設区分変更時
    ''' </summary>
    Private Sub DistrictList_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles DistrictList.SelectedIndexChanged

        ' Only user selections are handled: the event that fires during loading, and when another
        ' handler resets the index, returns here.
        If Me.Enabled = False Then Exit Sub

        If Me.DistrictList.Enabled = False Then Exit Sub

        If mEnabled = False Then
            Exit Sub
        End If

        ' Setting SelectedIndex to -1 elsewhere raises this event; this check ignores it.
        If Me.DistrictList.SelectedIndex < 0 Then Exit Sub

        ' The category code is quoted by GetSqlStringValue for an exact-match filter on the 施設分類
        ' column of the cached master.
        Dim filter = "[施設分類]=" & GetSqlStringValue((CType(Me.DistrictList.SelectedItem, CodeItemString)).Code)
        Try
            Dim rows() As DataRow = mMstHome.Select(filter)

            ' Clearing only after Select succeeds keeps the old list if the filter throws; the
            ' catch then empties it anyway.
            Me.FacilitiesList.SelectedIndex = -1
            Me.FacilitiesList.Items.Clear()

            For i As Integer = 0 To rows.Length - 1
                Dim item As New CodeItemString
                item.Code = GetString(rows(i)("コード"))
                item.Text = GetString(rows(i)("名称"))
                item.TextWithCode = True
                Me.FacilitiesList.Items.Add(item)
            Next

        Catch ex As System.Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の抽出中にエラーが発生しました。", ex, filter)
            Me.FacilitiesList.SelectedIndex = -1
            Me.FacilitiesList.Items.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' 施設一覧ダブルクリック時（Select()キック）
    ''' </summary>
    Private Sub FacilitiesList_DoubleClick(sender As Object, e As System.EventArgs) Handles FacilitiesList.DoubleClick

        If Me.Enabled = False Then Exit Sub

        If Me.FacilitiesList.Enabled = False Then Exit Sub

        If mEnabled = False Then
            Exit Sub
        End If

        If Me.FacilitiesList.SelectedIndex < 0 Then Exit Sub

        ' Routes through SetButton so that selection, HomeData capture and closing happen in one
        ' place.
        SetButton.PerformClick()

    End Sub

    ''' <summary>
    ''' 施設一覧選択時
    ''' </summary>
    Private Sub FacilitiesList_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FacilitiesList.SelectedIndexChanged

        If Me.Enabled = False Then Exit Sub

        If Me.FacilitiesList.Enabled = False Then Exit Sub

        If mEnabled = False Then
            Exit Sub
        End If

        ' 選択ボタン
        SetButton.Enabled = FacilitiesList.SelectedIndex >= 0

        ' The edit panel is cleared before it is refilled, so fields the master row does not
        ' supply end up empty.
        If FacilitiesList.SelectedIndex >= 0 Then
            Call clearControls()

            '参照権限のみなら印刷ボタン押下不可うにする 2016/06/21
            If AppGlobal.User.IsLevelReader(False) = False Then BtnPrint.Enabled = ((FacilitiesList.SelectedIndex >= 0))

            Dim blnResult As Boolean
            Dim districtCode As String = String.Empty

            Dim strting As Integer
            Dim cordeInbtuing As Integer
            Dim strting2 As Integer
            strting = AppGlobal.System.PlaceHomeCode
            cordeInbtuing = AppGlobal.System.PlaceHomeCode1
            strting2 = AppGlobal.System.PlaceHomeCode2
            ' The list text is split by fixed positions. For example, with PlaceHomeCode1 = 2,
            ' PlaceHomeCode2 = 4 and PlaceHomeCode = 7, "AB1234 Name" gives district "AB", code
            ' "1234" and name "Name". The text must be at least PlaceHomeCode characters long;
            ' shorter text makes Substring throw, and nothing here catches it.
            HomeCodeTextbox.Text = FacilitiesList.Text.Substring(cordeInbtuing, strting2)
            districtCode = FacilitiesList.Text.Substring(0, cordeInbtuing)
            HomeNameTextbox.Text = FacilitiesList.Text.Substring(strting, (FacilitiesList.Text.Length - strting))

            '施設区分IDから施設区分を取得
            blnResult = getHomeClassMasterData()
            ' Selects the combo entry whose code equals the district prefix; with no match the
            ' combo keeps its current selection.
            For i = 0 To (DistrictCombobox.Items.Count - 1)
                If districtCode.Equals((CType(DistrictCombobox.Items(i), CodeItemString)).Code) Then
                    DistrictCombobox.SelectedIndex = i
                    Exit For
                End If
            Next

            '施設一覧より得た施設コードで施設マスタをSELECT
            Dim dt_temp As DataTable = Nothing
            ' getHomeMasterData may return Nothing or an empty table, and in either case the panel
            ' keeps the values set above.
            dt_temp = getHomeMasterData()
            If dt_temp IsNot Nothing Then
                If dt_temp.Rows.Count > 0 Then
                    Call showHomeMasterData(dt_temp)
                End If
            End If

            ' 施設一覧
            FacilitiesList.Select()

            'フォームの状態量（編集/非編集）2014/01/17
            mIsEdit = False

            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Me.Enabled = True

        ElseIf FacilitiesList.SelectedIndex <= 0 Then
            Call clearControls()
        End If
    End Sub

    ''' <summary>
    ''' 施設名検索キーワード欄キー押下時
    ''' </summary>
    Private Sub FacilitiesNameRetrievalText_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles FacilitiesNameRetrievalText.KeyDown

        If e.KeyCode = Windows.Forms.Keys.Enter Then
            ' PerformClick raises Click only when the button can be selected, so Enter does
            ' nothing while the search button is disabled.
            SearchButton.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' 郵便番号検索キーワード欄キー押下時
    ''' </summary>
    Private Sub ZipCodeSearchText_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ZipCodeSearchText.KeyDown

        If e.KeyCode = Windows.Forms.Keys.Enter Then
            ZipoCodeSearchButton.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' ラベル発行ボタンクリック時
    ''' </summary>
    Private Sub BtnPrint_Click(sender As Object, e As System.EventArgs) Handles BtnPrint.Click

        ' Enter on the focused button also lands here, so the same guards and the selection check
        ' apply.
        If Me.Enabled = False Then Exit Sub

        If Me.FacilitiesList.Enabled = False Then Exit Sub

        If mEnabled = False Then
            Exit Sub
        End If

        'ラベル発行ボタンにフォーカス移ってるのにenterキーが押されたら呼ばれるから無用・・・まぁ待て
        Dim item As CodeItemString = Nothing

        If FacilitiesList.SelectedIndex >= 0 Then
            item = CType(FacilitiesList.SelectedItem, CodeItemString)
        End If

        If item Is Nothing Then
            Me.ShowInformationBox(Me, "施設を選択してください。")
            Exit Sub
        End If

        ' ラベル発行(設定書・送達管理者用)
        ActionPrintHomeAddressLabel((CType(Me.FacilitiesList.SelectedItem, CodeItemString)).Code, False, True)

    End Sub

    ''' <summary>
    ''' A bolNotAction of True shows the "cannot run" message and returns False. Otherwise HomeData
    ''' is rebuilt from the edit panel in the same layout as SetButton_Click, and the base
    ''' overload's result is returned. The arguments are ByRef, so the base call can change the
    ''' caller's variables.
    ''' </summary>
    Protected Overloads Function ActionPrintHomeAddressLabel(ByRef strHomeCode As String, ByRef bolNotAction As Boolean, ByRef bolAskPrint As Boolean) As Boolean

        If bolNotAction Then
            AppGlobal.Msg.Show(Me, MessageID.PRINTINFラベル実行不可画面)
            Return False
        End If

        ' This default holds only until the base call's result overwrites it below.
        ActionPrintHomeAddressLabel = True

        'ファサード実装による改造
        HomeData(0) = Me.ZIPCodeOneTextboxNumberOnly.Text.Trim() + "-" + Me.ZIPCodeTwoTextboxNumberOnly.Text.Trim()
        HomeData(1) = Me.AddressOneTextbox.Text.Trim()
        HomeData(2) = Me.HomeNameTextbox.Text.Trim()
        HomeData(3) = Me.VoteManagerTextbox.Text.Trim()
        HomeData(4) = Me.HonorificCombobox.Text.Trim()

        ' ラベル発行(設定書・送達管理者用)
        ActionPrintHomeAddressLabel = MyBase.ActionPrintHomeAddressLabel(strHomeCode, bolNotAction, bolAskPrint, HomeData)

    End Function

    ''' <summary>
    ''' CSV取込ボタンクリック時
    ''' </summary>
    Private Sub BtnImportCSV_Click(sender As System.Object, e As System.EventArgs) Handles BtnImportCSV.Click

        ' ダイアログボックスを作成する
        Dim ofd As New System.Windows.Forms.OpenFileDialog()

        ' [ファイルの場所]を指定する
        ofd.InitialDirectory = "C:\"

        'ダイアログ ボックスのタイトルを指定する
        ofd.Title = "ファイルを選択してください"

        ' デフォルトで表示される[ファイル名]を指定する
        ofd.FileName = ""

        ' [ファイルの種類]に表示する選択肢を指定する
        ofd.Filter = "テキスト ファイル|*.txt;|CSV ファイル|*.csv"

        ' [ファイルの種類]ではじめに選択される項目を指定する
        ofd.FilterIndex = 2

        'ダイアログ ボックスを閉じる前に現在のディレクトリを復元するようにする (既定値: False)
        ofd.RestoreDirectory = True

        ' ダイアログボックスを表示する
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' Stores the category index from before the import so the same category can be
            ' reselected after the reload.
            Dim rtnValue As Integer

            ' The update form gets this dialog's owner and the chosen file path. It is shown
            ' modally and disposed before the reload starts.
            With New マスタ登録_施設_マスタ更新(CType(Me.Owner, FormBasis), ofd.FileName)
                'マスタ登録
                .ShowDialog()
                .Dispose()
                'マスタ再検索
                rtnValue = Me.DistrictList.SelectedIndex
                ' Rerunning Form_Shown reloads the categories and mMstHome from the database and
                ' resets all selections.
                Call Me.Form_Shown(sender, e)
                ' Reassigning the old index raises DistrictList_SelectedIndexChanged, which
                ' refills the facility list for that category; an index of -1 leaves it empty.
                Me.DistrictList.SelectedIndex = rtnValue
                Me.FacilitiesList.Select()
            End With
        End If

        'リソースを破棄する
        ofd.Dispose()

    End Sub

    ''' <summary>
    ''' マスタ更新ボタンクリック時
    ''' </summary>
    Private Sub BtnExportCSV_Click(sender As System.Object, e As System.EventArgs) Handles BtnExportCSV.Click

        ' ダイアログボックスを作成する
        Dim sfd As New System.Windows.Forms.SaveFileDialog()

        ' [ファイルの場所]を指定する
        sfd.InitialDirectory = "C:\"

        'ダイアログ ボックスのタイトルを指定する
        sfd.Title = "ファイル名を指定してください"

        ' デフォルトで表示される[ファイル名]を指定する
        sfd.FileName = "施設一覧"

        ' [ファイルの種類]に表示する選択肢を指定する
        sfd.Filter = "テキスト ファイル|*.txt|CSVファイル|*.csv"

        ' [ファイルの種類]ではじめに選択される項目を指定する
        sfd.FilterIndex = 2

        'ダイアログ ボックスを閉じる前に現在のディレクトリを復元するようにする (既定値: False)
        sfd.RestoreDirectory = True

        ' ダイアログボックスを表示する
        If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' saveCSV reports its own errors, so only success needs a message here.
            If saveCSV(sfd.FileName) Then
                Me.ShowInformationBox(Me, "CSV出力が完了しました")
            End If
        End If

        'リソースを破棄する
        sfd.Dispose()

    End Sub

    ''' <summary>
    ''' Exports every row and column of 施設マスタ to filePath and returns True on success. The file is
    ''' first opened and closed only to check that it can be written, then the whole table is read
    ''' with the usual database-switch retry. Each row is written as one line of column values
    ''' joined by commas, for example "01,0001,X", in the system default ANSI encoding.
    ''' </summary>
    Private Function saveCSV(filePath As String) As Boolean

        Dim returnBool As Boolean = True
        Dim fs As System.IO.FileStream = Nothing

        Try
            ' OpenWrite creates the file when it is missing; the stream is closed at once, because
            ' the StreamWriter below reopens the path.
            fs = System.IO.File.OpenWrite(filePath)
        Catch ex As Exception
            Call Me.ShowInformationBox(Me, "ファイルを使用することができません")
            returnBool = False
        Finally
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
                fs = Nothing
            End If
        End Try

        Dim dt As System.Data.DataTable = Nothing

        If returnBool = True Then
            Dim strSql As String = "SELECT * FROM [施設マスタ]"

            Do While True
                ' Declared inside the loop, so every attempt starts without a database index.
                Dim intDatabasIndex As Integer = System.Int32.MinValue

                Try
                    dt = AppGlobal.DB.GetDataTable(strSql)
                Catch ex As System.Exception
                    Me.ShowErrorBox(AppGlobal.User, "施設マスタ取得中にエラーが発生しました。", ex, strSql)
                    returnBool = False
                    If TypeOf ex Is MessageDialogErrorException Then
                        intDatabasIndex = (CType(ex, MessageDialogErrorException)).DatabaseIndex
                    End If
                End Try
                If returnBool = True Then
                    Exit Do
                ElseIf intDatabasIndex = System.Int32.MinValue Then
                    Exit Do
                ElseIf (Me.SwitchAliveDatabase(intDatabasIndex) = Windows.Forms.DialogResult.Yes) Then
                    ' Setting returnBool back to True lets the loop run the query again on the
                    ' switched database.
                    returnBool = True
                Else
                    Exit Do
                End If
            Loop

        End If

        If returnBool = True Then
            Dim sw As System.IO.StreamWriter = Nothing
            Try
                ' append = False replaces any existing content of the file.
                sw = New System.IO.StreamWriter(filePath, False, System.Text.Encoding.Default)

                Dim i As Integer
                Dim lineTarget As String = String.Empty
                For Each dr As System.Data.DataRow In dt.Rows
                    lineTarget = String.Empty
                    For i = 0 To dt.Columns.Count - 1
                        If i > 0 Then lineTarget = lineTarget.ToString() & ","
                        ' Each value is written as its plain string form, with nothing quoted or
                        ' escaped.
                        lineTarget = lineTarget.ToString() & dr.Item(i)
                    Next i
                    sw.WriteLine(lineTarget)
                Next dr

            Catch ex As Exception
                Call Me.ShowErrorBox(AppGlobal.User, "CSVファイルの保存中にエラーが発生しました。", ex)
                returnBool = False
            Finally
                If sw IsNot Nothing Then
                    sw.Close()
                    sw.Dispose()
                    sw = Nothing
                End If
            End Try
        End If

        ' Disposed here because the table outlives both the retry loop and the write block.
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        saveCSV = returnBool

    End Function

    ''' <summary>
    ''' Empties every text box and deselects every combo box in EditPanel, then reloads the panel's
    ''' masters and rebuilds the honorific choices. FacilitiesList_SelectedIndexChanged relies on
    ''' this reset before it refills the panel.
    ''' </summary>
    Private Sub clearControls()
        Dim i As Integer
        Dim blnrtn As Boolean
        For i = 0 To EditPanel.Controls.Count - 1
            ' The control type is detected by attempting the cast. A failed text-box cast falls
            ' through to the combo-box cast, and controls that are neither are left unchanged.
            Try 'CodeItemStringでテキストボックスとコンボボックスキャスト元・・・
                CType(EditPanel.Controls(i), ControlBasisTextbox).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(EditPanel.Controls(i), ControlBasisCombobox).SelectedIndex = -1
                Catch ex2 As Exception

                End Try
            End Try
        Next

        '施設マスタのコンボボックスを初期化するのではなく、再検索
        If mEnabled Then
            ' Only when the form loaded successfully, so after a failed load the database is not
            ' queried again.
            blnrtn = getHomeClassMasterData()
            blnrtn = getHomeDivideMasterData()
        End If

        'Ver2.0.0敬称コンボボックスデータ生成
        mHonorificMaster = New DataTable
        ' Rebuilt on every call; the honorific choices are codes 0, 1 and 2, used as ValueMember,
        ' with their display texts.
        mHonorificMaster.Columns.Add("Code")
        mHonorificMaster.Columns.Add("Text")
        mHonorificMaster.Rows.Add(0, "様")
        mHonorificMaster.Rows.Add(1, "殿")
        mHonorificMaster.Rows.Add(2, HONORIFIC_ONCHU)
        'Ver2.0.3コンボボックスデータソース設定
        HonorificCombobox.DataSource = mHonorificMaster
        HonorificCombobox.ValueMember = "Code"
        HonorificCombobox.DisplayMember = "Text"
        ' Set after binding so the combo shows nothing until a facility's data selects an
        ' honorific.
        HonorificCombobox.SelectedIndex = -1

        DistrictCombobox.Select()


        mIsEdit = False
        ' Clears the edit flag and the saved district code, so the next selection starts from an
        ' unedited state.
        mSav_districtCode = String.Empty

    End Sub


End Class
