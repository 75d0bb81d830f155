' Handles the execution-date part of the election master form. Choosing a date in ListElection
' loads that date's ID and memo from [執行日IDマスタ] through getExecutionID, then fills the election
' grid for the date. getExecutionID also decides whether the ID box and 執行日UpdateButton are
' enabled. Double-clicking a grid row loads that election into the edit panel, and 執行日UpdateButton
' saves the ID and memo for the date in TxtExecuteDay. Edit buttons are enabled only for users who
' are not reader-level, and Option Compare Text makes the string tests here, such as those against
' ADD_ITEM_TEXT, ignore case.
Option Compare Text

Imports Mirenia.CommonConst
Imports Mirenia.FormControlLib
Imports Mirenia.CommonLib
Imports System.Data.OleDb

Partial Public Class マスタ登録_選挙
    Inherits マスタ登録_Basis

    'List用定数
    ' ADD_ITEM_ID is the sentinel ID for the new-entry list item. getExecutionDay also returns it on failure, so a
    ' failed lookup can be told apart from a real count of zero.


#Region "内部メンバー"

#End Region

#Region "閲覧時に処理、新規登録・更新に使用する処理、共通処理"

    '執行日基本ID作成
    Private Function getExecutionDay() As Int32
        ' The COUNT query yields one row, so the Rows.Count guard only matters if the data layer
        ' hands back an empty table; 0 is returned then.
        Dim wRtn As Int32 = 0
        Dim wSqlStr = "SELECT COUNT(*)AS[件数] FROM [汎用マスタ] WHERE ID = 'EXD00'"
        Dim wDT As DataTable = Nothing

        Try
            wDT = AppGlobal.DB.GetDataTable(wSqlStr)
            If wDT.Rows.Count > 0 Then
                wRtn = GetInteger(wDT.Rows.Item(0).Item("件数"))
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "執行日件数の取得中にエラーが発生しました。", ex, wSqlStr)
            wRtn = ADD_ITEM_ID
        Finally
            ' The table is disposed whether the query succeeded or failed, since only the count
            ' leaves this method.
            If wDT IsNot Nothing Then
                wDT.Dispose()
                wDT = Nothing
            End If
        End Try

        Return wRtn

    End Function

    ''' <summary>
    ''' 選挙ID（一意のID）取得
    ''' </summary>
    ''' <param name="Day"></param>
    ''' <remarks></remarks>
    Private Function getExecutionID(ByRef Day As String) As DataTable

        執行日IDtxt.Clear()
        執行日MEMOtxt.Clear()
        Dim wSqlStr As String

        ' With no connection, or one not yet created, this returns Nothing without querying, after
        ' the two text boxes have already been cleared.
        If AppGlobal.DB Is Nothing Then Return Nothing
        If AppGlobal.DB.IsCreated() Then
        Else
            Return Nothing
        End If

        ' The new-entry list item has no date to look up, so Nothing is returned with the boxes
        ' left empty.
        If Day <> ADD_ITEM_TEXT Then
            wSqlStr = "SELECT [CodeI], [DataS] FROM [執行日IDマスタ] WHERE [DataD] = " & GetSqlDayValue(AppGlobal.Format.ParseDate(Day)) & ";"
        Else
            Return Nothing
        End If

        Dim wDT As DataTable = Nothing
        Dim wCodeI As String
        Dim wDataS As String
        Dim i As Integer

        Try
            wDT = AppGlobal.DB.GetDataTable(wSqlStr)
            ' If several rows share the date, each one overwrites the boxes, so the last row read
            ' is what is shown.
            For i = 0 To wDT.Rows.Count - 1
                wCodeI = GetString(wDT.Rows.Item(i).Item("CodeI"))
                wDataS = GetString(wDT.Rows.Item(i).Item("DataS"))
                執行日IDtxt.Text = wCodeI
                執行日MEMOtxt.Text = wDataS
            Next
            ' A date that already has an ID locks the ID box and button, and a reader is locked
            ' regardless. For example, an empty ID for a non-reader enables both, so a new ID can
            ' be typed and saved.
            If 執行日IDtxt.Text.Length > 0 OrElse AppGlobal.User.IsLevelReader = True Then
                執行日IDtxt.Enabled = False
                執行日UpdateButton.Enabled = False
            Else
                執行日IDtxt.Enabled = True
                執行日UpdateButton.Enabled = True
            End If

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "執行日ＩＤの情報取得中にエラーが発生しました。", ex, wSqlStr)
            ' On failure the table is disposed and Nothing is returned. On success the table is
            ' returned undisposed, so disposing it falls to the caller.
            If wDT IsNot Nothing Then
                wDT.Dispose()
                wDT = Nothing
            End If
            執行日IDtxt.Clear()
            執行日MEMOtxt.Clear()
        End Try

        Return wDT
    End Function

    ''' <summary>
    ''' 指定SQLのデータが既に1件存在するかどうかの確認
    ''' </summary>
    ''' <param name="wSqlStr"></param>
    ''' <returns>存在しない場合True</returns>
    Private Function checkNowSaveData(ByRef wSqlStr As String) As Boolean
        '戻り値
        Dim wRtn As Boolean = True
        Dim wCount As Integer = 0
        Dim wDT As DataTable = Nothing
        Try
            wDT = AppGlobal.DB.GetDataTable(wSqlStr)
            ' Exactly one row means the data already exists and False is returned. Zero rows, or
            ' two or more, return True.
            If wDT.Rows.Count = 1 Then
                '存在
                wRtn = False
            End If
        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "情報の確認中にエラーが発生しました。", ex, wSqlStr)
            ' A failed query also returns False, so an error blocks the save the same way an
            ' existing row does.
            wRtn = False
        End Try

        Return wRtn
    End Function

#End Region

#Region "閲覧時に処理、イベント処理"

    '選挙マスタ、選挙データGridView、データ画面表示
    Private Sub ListElection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListElection.SelectedIndexChanged
        ' Ignored while an edit is in progress, so the edit panel is not overwritten by a list
        ' change.
        If mIsEdit Then
            Return
        End If

        If ListElection.SelectedIndex < 0 Then
            ShowInformationBox(Me, "執行日を選択してください")
            ListElection.Select()
            Return
        End If

        ' "NULL" stays as the filter for the new-entry item or an unparsable date. In SQL "= NULL"
        ' matches no row, so the grid ends up empty.
        Dim wSQLWhere As String = "NULL"
        TxtEntryDay.Text = String.Empty

        If ListElection.Text <> ADD_ITEM_TEXT Then
            ' Called for its side effects on the ID and memo boxes and their enabled state; the
            ' returned table is not used.
            getExecutionID(AppGlobal.Format.ToGG(ListElection.Text))
            TxtExecuteDay.Text = ListElection.Text

            Dim wDay As Date = Nothing

            If AppGlobal.Format.TryParseDate(TxtExecuteDay.Text, wDay) Then
                wSQLWhere = GetSqlDayValue(wDay)
            End If

            Btn新規.Enabled = Not AppGlobal.User.IsLevelReader

        End If

        Dim wRtn As Boolean
        Dim wDT As DataTable = Nothing
        ' The result flag and the table are not used after the call.
        wRtn = GetElectionDataAllControl("選挙情報", " WHERE [執行日] = " & wSQLWhere & ";", wDT)

    End Sub

    '下段の選挙データGridView選択時（UpdateButtonは使用不可）
    Private Sub ElectionDataDGV_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ElectionDataDGV.CellDoubleClick
        ' CellDoubleClick, not CellContentDoubleClick: Mono's grid never raises the content event.
        If mIsEdit OrElse e.RowIndex < 0 Then
            Return
        End If

        'データ選択してデータ反映
        Dim wData As ElectionData = Nothing
        If ElectionDataDGV.CurrentRow.Index >= 0 Then

            ' The first cell holds the election ID, and a non-numeric value makes Integer.Parse
            ' throw.
            Dim wID As String = ElectionDataDGV.CurrentRow.Cells(0).Value.ToString
            Dim wInt As Int32 = Integer.Parse(wID)
            ' mEditData holds the record that later edits apply to, while the second lookup feeds
            ' the display.
            mEditData = AppGlobal.Election.GetElectionData(wInt)
            showSelectData(AppGlobal.Election.GetElectionData(wInt))

        End If
        'メニューのUpdateButtonは使用不可→DeleteButton使用不可
        'またGroupBoxも使用不可→削除有効にすると同時に『選挙・投票』登録可能
        BtnDelete.Enabled = False
        削除_GroupBox.Enabled = False

        '【選挙ID】は基本ID、変更を不可としておく。
        TxtElectionID.Enabled = False

        If ElectionDataDGV.CurrentRow.Index < 0 Then
            ShowInformationBox(Me, "選挙を選択してください。")
            ElectionDataDGV.Select()
            Return
        End If
        EditPanel.Enabled = True

        ' Delete and its group box were disabled above, so a reader ends with them off. Other
        ' users get them back together with update, cancel and new.
        If AppGlobal.User.IsLevelReader = False Then
            BtnUpdate.Enabled = True
            BtnCancel.Enabled = True
            BtnDelete.Enabled = True
            Btn新規.Enabled = True
            削除_GroupBox.Enabled = True
        End If

        TxtExecuteDay.Select()

    End Sub

#End Region

#Region "更新ボタン・新規登録ボタンクリック"

    '執行日マスタテーブル入力・更新
    Private Sub 執行日UpdateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 執行日UpdateButton.Click
        ' When 選挙区分flag is set nothing is saved; the user is told to check the election-category
        ' master and the form closes.
        If 選挙区分flag = False Then
            Dim wCodeI = 執行日IDtxt.Text
            Dim wDataD = String.Empty
            Dim wExecuteDay As Date = Nothing
            ' If the execution date does not parse, wDataD stays empty and is placed into the SQL
            ' text as it is.
            If AppGlobal.Format.TryParseDate(TxtExecuteDay.Text, wExecuteDay) Then
                wDataD = GetSqlDayValue(wExecuteDay)
            End If
            Dim wDataS = String.Empty
            wDataS = GetSqlStringValue(執行日MEMOtxt.Text)
            Dim wDateTime = String.Empty
            wDateTime = GetSqlDateTimeValue(Now)
            Dim wUserID = String.Empty
            wUserID = GetSqlStringValue(AppGlobal.User.UserID)
            Dim wCodeNo As Long
            ' NumberStyles.None accepts digits only, so "12" passes while "-12", " 12" or "1,2"
            ' lead to the prompt for an ID. The parsed number only serves this check, and the text
            ' itself goes into the SQL.
            If wCodeI.Length > 0 AndAlso Long.TryParse(wCodeI, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, wCodeNo) Then
                'SELECT 文（存在確認）
                Dim wSQLSelect As String = "SELECT [CodeI], [DataD] FROM [執行日IDマスタ] WHERE [CodeI] = " & wCodeI & ";"
                'UPDATE 文
                Dim wSQLUpdate As String = "UPDATE [執行日IDマスタ] SET [DataS] = " & wDataS & ", [UpdateTime]= " & wDateTime & " , [UpdateUser] =  " & wUserID & " WHERE [DataD] = " & wDataD & ";"
                'INSERT 文
                Dim wSQLInsert As String = "INSERT INTO [執行日IDマスタ] ([ID],[CodeI],[DataS],[DataD],[UpdateTime],[UpdateUser]) VALUES ('EXD00', " & wCodeI & ", " & wDataS & ", " & wDataD & ", " & wDateTime & ", " & wUserID & ")"

                Dim wDT As DataTable = Nothing
                Try
                wDT = AppGlobal.DB.GetDataTable(wSQLSelect)
                ' An existing ID only has its memo updated for the date, and an ID of another date is
                ' refused. Otherwise the date is checked, and only a date with no row gets a new insert.
                If wDT.Rows.Count > 0 AndAlso GetDate(wDT.Rows.Item(0).Item("DataD")) <> wExecuteDay Then
                    ShowInformationBox(Me, "執行日ＩＤが既存データと重複しています")
                ElseIf wDT.Rows.Count > 0 Then
                    Dim wDUT As DataTable = Nothing
                    wDUT = AppGlobal.DB.GetDataTable(wSQLUpdate)
                    ShowInformationBox(Me, "内容を『 " & 執行日MEMOtxt.Text & " 』に変更しました。")
                Else
                    'SELECT 文（日付存在）
                    Dim wSQLSelectD As String = "SELECT [DataD] FROM [執行日IDマスタ] WHERE [DataD] = " & wDataD & ";"

                    Dim wDDT As DataTable = Nothing
                    wDDT = AppGlobal.DB.GetDataTable(wSQLSelectD)
                    ' The date already has a row under another ID, so that row takes the new ID
                    ' and memo instead of a second row being added.
                    If wDDT.Rows.Count > 0 Then
                        'UPDATE 文（2）
                        Dim wSQLUpdate2 As String = "UPDATE [執行日IDマスタ] SET [DataS] = " & wDataS & ", [UpdateTime]= " & wDateTime & " , [UpdateUser] = " & wUserID & " , [CodeI] =  " & wCodeI & " WHERE [DataD] = " & wDataD & ";"
                        Dim wEUT As DataTable = Nothing
                        wEUT = AppGlobal.DB.GetDataTable(wSQLUpdate2)
                        ShowInformationBox(Me, "" & wDataD & "の選挙・内容を『 " & wDataS & " 』に変更しました。")
                    Else
                        'INSERT 文（登録）
                        Dim wIDT As DataTable = Nothing
                        ' Inserts and updates run through GetDataTable like the queries, and their
                        ' returned tables are not used.
                        wIDT = AppGlobal.DB.GetDataTable(wSQLInsert)
                        ShowInformationBox(Me, "執行日ID『 " & wCodeI & " 』を登録しました。")

                    End If
                End If
                Catch ex As Exception
                    ShowErrorBox(AppGlobal.User, "執行日ＩＤの登録中にエラーが発生しました。", ex, String.Empty)
                End Try
            Else
                ShowInformationBox(Me, "【執行日ID】を入力してください。")
                執行日IDtxt.Select()
            End If
        Else
            ShowInformationBox(Me, "『選挙区分マスタ』を確認した上、選挙登録を行ってください。")
            Close()
        End If
    End Sub


#End Region
End Class
