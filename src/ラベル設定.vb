' Runs a Windows form that edits label print layouts. Each named format is stored as six rows in
' the label layout master, one per printed line. Each line holds one item from the label item
' master and may add one appendable item after it. On load, clearControls fills the format combo
' box and the item list. Dragging a list entry onto a line label fills that line through
' setLabelItem, and dragging a line label back onto the list blanks it. The edit, update, cancel
' and delete buttons move the form between a browse state and an edit state, with mUpdateKbn
' choosing insert or update and mLblSave_wTable keeping the loaded rows for the UpdateTime check.
' Option Compare Text makes the = and <> tests on names below ignore case.
Option Compare Text
Option Explicit On

Option Strict Off

''' <summary>
''' Form state is kept in the fields below and in the controls. Every handler reads the current
''' combo box selection directly, so the combo box is disabled during editing to keep that selection
''' fixed.
''' </summary>
Public Class ラベル設定
    Inherits Mirenia.設定_Basis

#Region "型定義"
#End Region

#Region "定数"
    ''' <summary>
    ''' ID of label layout master rows. A format saved by this form is six rows under this ID, with
    ''' CodeI 1 to 6 for its lines, CodeS holding the format name and DataI holding the encoded
    ''' items.
    ''' </summary>
    Private Const CID_MST_LABEL_LAY As String = "LBL00"
    Private Const CID_MST_LABEL_ITM As String = "LBM00"
    ''' <summary>
    ''' ID of general master setting rows whose DataS names a format. A name found there is listed
    ''' even without layout rows, and it blocks both deleting and renaming that format.
    ''' </summary>
    Private Const CID_MST_SETTING_TERM As String = "WKU11"
    ''' <summary>
    ''' CCDI_ABSENT and CCDI_BEFORE are the two general master CodeI values read under
    ''' CID_MST_SETTING_TERM. Both setting queries accept either value.
    ''' </summary>
    Private Const CCDI_ABSENT As Integer = 104
    Private Const CCDI_BEFORE As Integer = 112
    ''' <summary>
    ''' Text of the last combo box entry, which starts a new format. It is also the Code of names
    ''' listed only from the setting master, and checkInputData refuses it as a format name.
    ''' </summary>
    Private Const ADD_ITEM_TEXT As String = "（新規登録）"
    ''' <summary>
    ''' Code of the new-format entry; it has the same text as ADD_ITEM_TEXT.
    ''' </summary>
    Private Const LEVEL_DEFSELECT As String = "（新規登録）"

#End Region

#Region "メンバー定数"
    ''' <summary>
    ''' Set to True by EditBeginningButton_Click and back to False after a cancel, update or delete.
    ''' While it is True, Form_FormClosing asks before the form closes.
    ''' </summary>
    Private mIsEdit As Boolean
    ''' <summary>
    ''' 1 when editing begins on a format with no stored rows, so UpdateButton_Click inserts six
    ''' rows. 2 when rows exist, so it updates them and first runs checkNowSaveData.
    ''' </summary>
    Private mUpdateKbn As Integer
    ''' <summary>
    ''' ラベル印字項目管理配列
    ''' </summary>
    Private mLabelInfoTBL As String(,) = New String(,) _
        {{"00", " ", "TBL", "システムで使うバーコード"}, _
         {"01", "Z", "TBL", "【全角】漢字氏名"}, _
         {"02", "H", "TBL", "【半角】カナ氏名"}, _
         {"03", "Z", "TBL", "【全角】カナ氏名"}, _
         {"04", "Z", "TBL", "【全角】生年月日 gggy年M月d日"}, _
         {"05", "H", "TBL", "【半角】名簿番号"}, _
         {"06", "Z", "TBL", "【全角】選挙名"}, _
         {"07", "Z", "TBL", "【全角】投票事由"}, _
         {"08", "Z", "TBL", "【全角】投票区名称"}, _
         {"09", "Z", "TBL", "【全角】性別　漢字1文字表記"}, _
         {"10", "H", "TBL", "【半角】性別（M or W）"}, _
         {"11", "H", "TBL", "【半角】性別（M or F）"}, _
         {"12", "Z", "TBL", "【全角】市区町村選挙管理委員会"}, _
         {"13", "H", "TBL", "【半角】施設番号－管理番号"}, _
         {"14", "Z", "TBL", "【全角】選挙短縮名"}, _
         {"15", "Z", "TBL", "【全角】施設名"}, _
         {"16", "H", "TBL", "【半角】発行時間 ghy.M.d h:mm"}, _
         {"17", "Z", "TBL", "【全角】発行場所"}, _
         {"18", "Z", "TBL", "【全角】市区町村名"}, _
         {"19", "Z", "TBL", "【全角】委員長名"}, _
         {"20", "Z", "TBL", "【全角】選挙区"}, _
         {"21", "H", "空白", " H：空白"}, _
         {"22", "H", "TBL", "【半角】発行日付　gy.M.d"}, _
         {"23", "Z", "TBL", "【全角】投票方法"}, _
         {"24", "H", "TBL", "【半角】人数カウンタ"}, _
         {"25", "Z", "TBL", "【全角】請求方法"}, _
         {"26", "Z", "TBL", "【全角】投票所名称"}, _
         {"27", "H", "TBL", "【半角】性別（1 or 2）"}}

    ''' <summary>
    ''' ラベル項目文字幅
    ''' </summary>
    Private mLabelCharWidth As New Dictionary(Of LabelItem, String)

    ''' <summary>
    ''' Rows of the selected format from the last getLabelLayoutMasterData(1) call.
    ''' CancelButton_Click redraws the lines from them, and checkNowSaveData takes its key and
    ''' UpdateTime from Rows(0). It is Nothing for the new-format entry or after a failed read.
    ''' </summary>
    Private mLblSave_wTable As DataTable
    ''' <summary>
    ''' 各段表示項
    ''' </summary>
    Private mLineSet(5, 1) As Integer

#End Region

#Region "プロパティー"
#End Region

#Region "メソッド"

    ''' <summary>
    ''' Fills the width mark of each item: Z and H match the 【全角】 and 【半角】 notes of mLabelInfoTBL,
    ''' and the barcode gets a space. Dictionary.Add throws on a repeated key, so this must run once
    ''' per form instance, as Form_Load does. getLabelItemMasterData puts these marks in front of
    ''' every list entry, and any item code missing here sends it to its error path.
    ''' </summary>
    Public Sub InitializeCharWidth()
        With Me.mLabelCharWidth
            Call .Add(LabelItem.バーコード, " ")
            Call .Add(LabelItem.漢字氏名, "Z")
            Call .Add(LabelItem.カナ氏名半角, "H")
            Call .Add(LabelItem.カナ氏名全角, "Z")
            Call .Add(LabelItem.生年月日, "Z")
            Call .Add(LabelItem.名簿番号, "H")
            Call .Add(LabelItem.選挙名称, "Z")
            Call .Add(LabelItem.投票事由, "Z")
            Call .Add(LabelItem.投票区名, "Z")
            Call .Add(LabelItem.性別漢字, "Z")
            Call .Add(LabelItem.性別MW表記, "H")
            Call .Add(LabelItem.性別MF表記, "H")
            Call .Add(LabelItem.性別12表記, "H")
            Call .Add(LabelItem.選挙管理委員会名, "Z")
            Call .Add(LabelItem.施設管理番号, "H")
            Call .Add(LabelItem.選挙短縮名, "Z")
            Call .Add(LabelItem.施設名, "Z")
            Call .Add(LabelItem.発行日時, "H")
            Call .Add(LabelItem.発行場所, "Z")
            Call .Add(LabelItem.市区町村名, "Z")
            Call .Add(LabelItem.選挙管理委員長名, "Z")
            Call .Add(LabelItem.選挙区名, "Z")
            Call .Add(LabelItem.半角空白, "H")
            Call .Add(LabelItem.発行日付, "H")
            Call .Add(LabelItem.投票方法, "Z")
            Call .Add(LabelItem.人数カウンタ, "H")
            Call .Add(LabelItem.請求方法, "Z")
            Call .Add(LabelItem.投票所名称, "Z")
        End With
    End Sub

    ''' <summary>
    ''' Disables the form and shows the wait cursor while the lists load; Form_Shown undoes this.
    ''' InitializeCharWidth must run before clearControls, because building the item list needs the
    ''' width marks.
    ''' </summary>
    Private Sub Form_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Me.mIsEdit = False
        ' Prepares the error display used by every ShowErrorBox call, before any query can fail.
        Call Me.InitializeErrorBox(Me, AppGlobal.System)

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        Call Me.InitializeCharWidth()

        Call Me.clearControls()

    End Sub

    ''' <summary>
    ''' 画面が前面に表示された初回時実行イベント処理
    ''' </summary>
    ''' <param name="sender">対象オブジェクト</param>
    ''' <param name="e">対象イベント引数</param>
    Private Sub Form_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Shown is raised only on the first display, so the waiting state set in Form_Load ends
        ' once.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' （初期）表示制御処理
    ''' </summary>
    Private Sub clearControls()
        Dim index As Integer
        ' Each EditPanel control is first treated as a base textbox and then as a base combobox. A
        ' failed cast drops to the next try, and a control of neither type is left as it is by the
        ' empty inner catch.
        For index = 0 To Me.EditPanel.Controls.Count - 1
            Try
                CType(Me.EditPanel.Controls.Item(index), Mirenia.ControlBasisTextbox).Text = String.Empty
            Catch excp As Exception
                Try
                    CType(Me.EditPanel.Controls.Item(index), Mirenia.ControlBasisCombobox).SelectedIndex = -1
                Catch excpChk As Exception

                End Try
            End Try
        Next

        ' Only the label texts are emptied here. mLineSet keeps its values until
        ' showLabelLayoutMasterData resets every line to blank.
        Me.LineSet1Label.Text = String.Empty
        Me.LineSet2Label.Text = String.Empty
        Me.LineSet3Label.Text = String.Empty
        Me.LineSet4Label.Text = String.Empty
        Me.LineSet5Label.Text = String.Empty
        Me.LineSet6Label.Text = String.Empty
        ' Each list load shows its own error box, so the results are not acted on. A failed load
        ' simply leaves that list empty.
        Dim isCorrect As Boolean = Me.setFormatSelectList()
        isCorrect = Me.getLabelItemMasterData()

        ' Browse state: only the format choice and the edit button can be used. DeleteButton stays
        ' off until a format with stored rows is selected.
        Call Me.FormatSelectCombobox.Select()
        Me.FormatSelectCombobox.Enabled = True
        Me.EditBeginningButton.Enabled = True

        Me.EditPanel.Enabled = False
        Me.UpdateButton.Enabled = False
        Me.EditCancelButton.Enabled = False
        Me.DeleteButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Rebuilds the format choices in three passes: names used by setting rows, then layout names
    ''' not yet listed, then the new-format entry. Returns False and leaves the box empty when there
    ''' is no created database or when either query fails.
    ''' </summary>
    Private Function setFormatSelectList() As Boolean
        Me.FormatSelectCombobox.Items.Clear()

        ' Without a created database, not even the new-format entry is added.
        If AppGlobal.DB Is Nothing = True _
           OrElse AppGlobal.DB.IsCreated = False Then
            Return False
        End If

        ' DISTINCT and the non-empty filter give one entry per format name referenced under either
        ' setting CodeI.
        Dim wSql As String = "SELECT DISTINCT [DataS] FROM [汎用マスタ]"
        wSql = wSql & " WHERE [ID]=" & GetSqlStringValue(Me.CID_MST_SETTING_TERM)
        wSql = wSql & " AND ( [CodeI]=" & CStr(Me.CCDI_ABSENT) & " OR " & _
                      "       [CodeI]=" & CStr(Me.CCDI_BEFORE) & " ) "
        wSql = wSql & " AND   [DataS]<>'' AND [DataS] IS NOT NULL "
        wSql = wSql & " ORDER BY [DataS] ASC ;"

        Dim wTable As DataTable = Nothing
        Try
            wTable = AppGlobal.DB.GetDataTable(wSql)
            For index As Integer = 0 To wTable.Rows.Count - 1
                ' For these entries the Text is the format name and the Code is ADD_ITEM_TEXT. The
                ' later queries all use the Text.
                Call Me.FormatSelectCombobox.Items.Add(New Mirenia.CodeItemString(Me.GetString(wTable.Rows(index)("DataS")), Me.ADD_ITEM_TEXT))
            Next
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "動作設定マスタの情報取得中にエラーが発生しました。", excp, wSql)
            If wTable Is Nothing = False Then
                wTable.Dispose()
                wTable = Nothing
            End If
            Me.FormatSelectCombobox.Items.Clear()
            Return False
        End Try

        wSql = "SELECT [ID],[CodeI],[CodeS] FROM [ラベルレイアウトマスタ]"
        wSql = wSql & " WHERE [ID]=" & GetSqlStringValue(Me.CID_MST_LABEL_LAY)
        wSql = wSql & " AND [CodeI]=1 "
        wSql = wSql & " ORDER BY [CodeS] ASC;"

        Dim wText As String
        Dim wCode As String
        Dim wSearch As Integer
        Try
            wTable = AppGlobal.DB.GetDataTable(wSql)
            For index As Integer = 0 To wTable.Rows.Count - 1
                wText = Me.GetString(wTable.Rows(index)("CodeS"))
                wCode = Me.GetString(wTable.Rows(index)("CodeS"))
                ' Skips a name already added from the setting master. FindStringExact ignores
                ' case, so names that differ only in case also appear once.
                wSearch = Me.FormatSelectCombobox.FindStringExact(wText)
                If wSearch < 0 Then
                    Call Me.FormatSelectCombobox.Items.Add(New Mirenia.CodeItemString(wText, wCode))
                End If
            Next
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "ラベルレイアウトマスタの情報取得中にエラーが発生しました。", excp, wSql)
            If wTable Is Nothing = False Then
                wTable.Dispose()
                wTable = Nothing
            End If
            Me.FormatSelectCombobox.Items.Clear()
            Return False
        End Try

        ' The new-format entry always comes last. SelectedIndex -1 leaves nothing chosen, and the
        ' change handler ignores -1, so no format is loaded yet.
        Call Me.FormatSelectCombobox.Items.Add(New Mirenia.CodeItemString(Me.ADD_ITEM_TEXT, Me.LEVEL_DEFSELECT))
        Me.FormatSelectCombobox.SelectedIndex = -1

        Return True
    End Function

    ''' <summary>
    ''' Fills the item list from the label item master (CodeI item, DataS text, DataI 1 = may be
    ''' appended, CodeS display order) and sets column 0 ("*" = may be appended) and column 3 (line
    ''' text) of mLabelInfoTBL. Item 0, the barcode, is left out: it is always printed, lines take 1-27.
    ''' </summary>
    Private Function getLabelItemMasterData() As Boolean
        ' Cleared first, so after a failed read the list is empty and no line can be filled by
        ' dragging.
        Me.ItemDetailListbox.Items.Clear()

        If AppGlobal.DB Is Nothing = True _
           OrElse AppGlobal.DB.IsCreated = False Then
            Return False
        End If

        Dim wSql As String = "SELECT [CodeI],[CodeS],[DataI],[DataS] FROM [ラベル項目マスタ]"
        ' SQL Server gets the named @ID, and other providers get a positional ?. In both cases it
        ' is bound by the single parameter added below.
        wSql = wSql & " WHERE [ID]=" & If(AppGlobal.DB.Kind = DatabaseKind.SqlServer, "@ID", "?")
        ' These bounds keep wCode a valid first index of mLabelInfoTBL, whose rows run from 0 to
        ' 27.
        wSql = wSql & " AND [CodeI] > 0 AND [CodeI] < 28 "
        wSql = wSql & " ORDER BY [CodeI] ASC;"

        Dim wTable As DataTable = Nothing
        Try
            ' Using disposes the command once the table is filled. The connection from
            ' GetConnection is not disposed here.
            Using wCommand As System.Data.Common.DbCommand = AppGlobal.DB.GetConnection().CreateCommand()
                wCommand.CommandText = wSql
                Dim wParam As System.Data.Common.DbParameter = wCommand.CreateParameter()
                wParam.ParameterName = "@ID"
                wParam.Value = Me.CID_MST_LABEL_ITM
                Call wCommand.Parameters.Add(wParam)
                wTable = AppGlobal.DB.GetDataTable(wCommand)
            End Using
            ' CodeS is text and may be blank, so the display order is sorted here: blanks last, ties by CodeI.
            For Each wRow As DataRow In wTable.Rows.Cast(Of DataRow)().OrderBy(Function(r) Me.GetInteger(r("CodeS"), Integer.MaxValue))
                Dim wCode As Integer = Me.GetInteger(wRow("CodeI"))
                ' Example: for an item with mark Z and DataS text X, wText is Z：X. Column 3 gets a
                ' leading space, and the list entry gets the * or space flag in front. So every
                ' list text and line text starts with one flag character, which Substring(1)
                ' strips later.
                Dim wText As String = Me.mLabelCharWidth(CType(wCode, LabelItem)) & "：" & Me.GetString(wRow("DataS"))
                ' Any DataI other than 1 leaves a space flag, which marks an item that can only
                ' take the first slot of a line.
                Me.mLabelInfoTBL(wCode, 0) = If(Me.GetInteger(wRow("DataI")) = 1, "*", " ")
                Me.mLabelInfoTBL(wCode, 3) = " " & wText
                Call Me.ItemDetailListbox.Items.Add(New Mirenia.CodeItemInteger(Me.mLabelInfoTBL(wCode, 0) & wText, wCode))
            Next
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "ラベル項目マスタの情報取得中にエラーが発生しました。", excp, wSql)
            If wTable Is Nothing = False Then
                wTable.Dispose()
                wTable = Nothing
            End If
            Me.ItemDetailListbox.Items.Clear()
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Close raises FormClosing, so while editing the close can still be cancelled there.
    ''' </summary>
    Private Sub CloseButton_Click(sender As System.Object, e As System.EventArgs) Handles CloseButton.Click
        Me.DeleteButton.Enabled = False
        Call Me.Close()
    End Sub

    ''' <summary>
    ''' フォーム閉じる時　チェック処理
    ''' </summary>
    ''' <param name="sender">対象オブジェクト</param>
    ''' <param name="e">対象イベント引数</param>
    Private Sub Form_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Asks only during editing. A False answer sets e.Cancel, which keeps the form and its
        ' unsaved lines open.
        If Me.mIsEdit = True _
        AndAlso Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False) = False Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Also fires when setFormatSelectList sets the index to -1; only a real selection loads rows.
    ''' DeleteButton is enabled only for a format that has stored rows and no setting reference.
    ''' mLblSave_wTable is replaced on each real selection.
    ''' </summary>
    Private Sub FormatSelectCombobox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FormatSelectCombobox.SelectedIndexChanged
        Dim wTable As DataTable
        If Me.FormatSelectCombobox.SelectedIndex >= 0 Then
            ' Returns Nothing for the new-format entry, so its lines show as blank.
            wTable = Me.getLabelLayoutMasterData(1)

            Dim isCorrect As Boolean = showLabelLayoutMasterData(wTable)

            If wTable Is Nothing = True _
            OrElse wTable.Rows.Count < 1 Then
                Me.DeleteButton.Enabled = False
            Else
                '設定マスタにある場合は削除させないため
                Dim wTable2 As DataTable = Me.checkSettingMasterData()
                ' A failed setting query returns Nothing, which here allows deletion.
                ' checkCanDelete queries again before anything is deleted.
                If wTable2 Is Nothing = True Then
                    Me.DeleteButton.Enabled = True
                ElseIf wTable2.Rows.Count < 1 Then
                    Me.DeleteButton.Enabled = True
                Else
                    Me.DeleteButton.Enabled = False
                End If
            End If
            Me.mLblSave_wTable = wTable
        End If
    End Sub

    Private Function getLabelLayoutMasterData(ByVal wKbn As Integer) As DataTable
        Dim wFormatName As String = String.Empty

        If wKbn = 1 Then
            ' The caller must have a selected item. All three callers with wKbn 1 check
            ' SelectedIndex first.
            wFormatName = CType(Me.FormatSelectCombobox.SelectedItem, CodeItemString).Text
        Else
            wFormatName = Me.FormatNameTextbox.Text.Trim
        End If

        ' Under Option Compare Text this test ignores case, so a typed name differing from the
        ' new-entry text only in case also returns Nothing.
        If wFormatName = Me.ADD_ITEM_TEXT Then
            Return Nothing
        End If

        If AppGlobal.DB Is Nothing = True _
       OrElse AppGlobal.DB.IsCreated = False Then
            Return Nothing
        End If

        Dim wSql As String
        wSql = "SELECT [ID], [CodeI], [CodeS] ,[DataI] ,[UpdateTime] ,[UpdateUser]"
        wSql = wSql & " FROM [ラベルレイアウトマスタ]"
        wSql = wSql & " WHERE [ID]=" & GetSqlStringValue(Me.CID_MST_LABEL_LAY)
        wSql = wSql & " AND [CodeS]=" & GetSqlStringValue(wFormatName)
        wSql = wSql & " AND [CodeI] > 0 AND [CodeI] < 7 "
        wSql = wSql & " ORDER BY [CodeI]ASC"
        wSql = wSql & ";"

        Dim wTable As DataTable = Nothing
        Try
            wTable = AppGlobal.DB.GetDataTable(wSql)

        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "ラベルレイアウトマスタの情報取得中にエラーが発生しました。", excp, wSql)
            ' After a failure the method returns Nothing; the error box has already been shown.
            If wTable Is Nothing = False Then
                wTable.Dispose()
                wTable = Nothing
            End If
        End Try
        Return wTable
    End Function

    ''' <summary>
    ''' Redraws the six line labels and mLineSet from rows read by getLabelLayoutMasterData, and
    ''' puts the selected name into the name textbox. The textbox stays empty for the new-format
    ''' entry so a name can be typed. Every line is first reset to blank, so lines without a row, a
    ''' Nothing table and the new entry all show blank lines. Always returns True.
    ''' </summary>
    Private Function showLabelLayoutMasterData(ByVal wTable As DataTable) As Boolean
        Dim wFormatCode As String = CType(Me.FormatSelectCombobox.SelectedItem, CodeItemString).Code
        Dim wFormatName As String = CType(Me.FormatSelectCombobox.SelectedItem, CodeItemString).Text
        Me.FormatNameTextbox.Text = String.Empty
        Me.LineSet1Label.Text = Me.mLabelInfoTBL(21, 3)
        Me.LineSet2Label.Text = Me.mLabelInfoTBL(21, 3)
        Me.LineSet3Label.Text = Me.mLabelInfoTBL(21, 3)
        Me.LineSet4Label.Text = Me.mLabelInfoTBL(21, 3)
        Me.LineSet5Label.Text = Me.mLabelInfoTBL(21, 3)
        Me.LineSet6Label.Text = Me.mLabelInfoTBL(21, 3)
        ' mLineSet(n, 0) holds the first item code of line n+1 and mLineSet(n, 1) the appended
        ' code, where 0 means none. 21 is the blank row of mLabelInfoTBL.
        Me.mLineSet(0, 0) = 21
        Me.mLineSet(1, 0) = 21
        Me.mLineSet(2, 0) = 21
        Me.mLineSet(3, 0) = 21
        Me.mLineSet(4, 0) = 21
        Me.mLineSet(5, 0) = 21
        Me.mLineSet(0, 1) = 0
        Me.mLineSet(1, 1) = 0
        Me.mLineSet(2, 1) = 0
        Me.mLineSet(3, 1) = 0
        Me.mLineSet(4, 1) = 0
        Me.mLineSet(5, 1) = 0
        '選択フォーマットを入力項目へ
        Me.FormatNameTextbox.Enabled = True

        If wFormatName = Me.ADD_ITEM_TEXT Then
            Return True
        End If

        If wTable Is Nothing = True Then
            Me.FormatNameTextbox.Text = wFormatName
            Return True
        End If

        If wTable.Rows.Count < 1 Then
            Me.FormatNameTextbox.Text = wFormatName
            Return True
        End If

        Me.FormatNameTextbox.Text = wFormatName
        For index As Integer = 0 To wTable.Rows.Count - 1
            Dim wCode As Integer = Me.GetInteger(wTable.Rows(index)("CodeI"))
            Dim wText As String = Me.GetString(wTable.Rows(index)("CodeS"))
            Dim wWidth As Integer = Me.GetInteger(wTable.Rows(index)("DataI"))
            ' DataI holds first + 100 × appended. Example: 1605 / 100 = 16.05, and CInt gives 16,
            ' leaving 1605 − 1600 = 5, so the line shows item 5 followed by item 16. CInt rounds
            ' rather than truncates, but a first code of at most 27 keeps the fraction below .5,
            ' so the split is exact.
            Me.mLineSet(wCode - 1, 1) = CInt(wWidth / 100)
            Me.mLineSet(wCode - 1, 0) = wWidth - (Me.mLineSet(wCode - 1, 1) * 100)
            Dim wStr As String
            ' A stored first item of 0 shows the blank text but keeps 0 in mLineSet.
            ' checkInputData reports such a line as not filled in.
            If Me.mLineSet(wCode - 1, 0) > 0 Then
                wStr = Me.mLabelInfoTBL(Me.mLineSet(wCode - 1, 0), 3)
            Else
                wStr = Me.mLabelInfoTBL(21, 3)
            End If
            If Me.mLineSet(wCode - 1, 1) > 0 Then
                ' Substring(1) drops the table text's leading space so the appended item sits
                ' right after the ＋ separator.
                wStr = wStr & "＋ " & _
                       Me.mLabelInfoTBL(Me.mLineSet(wCode - 1, 1), 3).Substring(1)
            End If
            ' wCode is 1 to 6 because of the query's CodeI bounds, which also keeps wCode - 1
            ' above within mLineSet.
            Select Case wCode
                Case 1
                    Me.LineSet1Label.Text = wStr
                Case 2
                    Me.LineSet2Label.Text = wStr
                Case 3
                    Me.LineSet3Label.Text = wStr
                Case 4
                    Me.LineSet4Label.Text = wStr
                Case 5
                    Me.LineSet5Label.Text = wStr
                Case 6
                    Me.LineSet6Label.Text = wStr
            End Select
        Next
        Return True
    End Function

    ''' <summary>
    ''' Enters edit state for the selected format or the new-format entry and reads its rows again.
    ''' This makes mUpdateKbn and mLblSave_wTable match the database now, not at selection time. No
    ''' rows means insert (1), and stored rows mean update (2).
    ''' </summary>
    Private Sub EditBeginningButton_Click(sender As System.Object, e As System.EventArgs) Handles EditBeginningButton.Click
        If Me.FormatSelectCombobox.SelectedIndex < 0 Then
            Call Me.ShowInformationBox(Me, "フォーマットを選択してください。")
            Call Me.FormatSelectCombobox.Select()
            Exit Sub
        End If

        Me.FormatSelectCombobox.Enabled = False
        Me.EditBeginningButton.Enabled = False

        Me.EditCancelButton.Enabled = True
        Me.DeleteButton.Enabled = False
        Me.EditPanel.Enabled = True
        Me.UpdateButton.Enabled = True

        Dim wTable As DataTable = Nothing
        Dim wTable2 As DataTable = Nothing

        wTable = Me.getLabelLayoutMasterData(1)
        Call Me.showLabelLayoutMasterData(wTable)

        If wTable Is Nothing = True Then
            Me.mUpdateKbn = 1
        Else
            If wTable.Rows.Count < 1 Then
                Me.mUpdateKbn = 1
            Else
                Me.mUpdateKbn = 2
            End If
        End If

        Me.mLblSave_wTable = wTable

        ' A format named in setting rows keeps its name: the textbox is locked and focus goes to
        ' the item list. If the setting query fails, the name stays editable.
        wTable2 = Me.checkSettingMasterData()

        If wTable2 Is Nothing = True Then
            Me.FormatNameTextbox.Enabled = True
        Else
            If wTable2.Rows.Count < 1 Then
                Me.FormatNameTextbox.Enabled = True
            Else
                Me.FormatNameTextbox.Enabled = False
            End If
        End If

        If Me.FormatNameTextbox.Enabled = True Then
            Me.FormatNameTextbox.Select()
        Else
            Me.ItemDetailListbox.Select()
        End If

        ' From here on, closing the form asks before discarding changes.
        Me.mIsEdit = True
    End Sub

    ''' <summary>
    ''' Leaves edit state and redraws the lines from mLblSave_wTable, which throws away any drags
    ''' made while editing. The lines are not read from the database again. Delete is re-enabled by
    ''' the same rule as in FormatSelectCombobox_SelectedIndexChanged.
    ''' </summary>
    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles EditCancelButton.Click
        Me.EditPanel.Enabled = False
        Me.UpdateButton.Enabled = False
        Me.EditCancelButton.Enabled = False
        Me.FormatSelectCombobox.Enabled = True
        Me.EditBeginningButton.Enabled = True

        ' The combo box was disabled during editing, so the selection still matches
        ' mLblSave_wTable.
        Call Me.showLabelLayoutMasterData(Me.mLblSave_wTable)

        If Me.mLblSave_wTable Is Nothing = True Then
            Me.DeleteButton.Enabled = False
        Else
            If Me.mLblSave_wTable.Rows.Count < 1 Then
                Me.DeleteButton.Enabled = False
            Else
                '設定マスタにある場合は削除させないため
                Dim wTable2 As DataTable = Me.checkSettingMasterData()
                If wTable2 Is Nothing = True Then
                    Me.DeleteButton.Enabled = True
                ElseIf wTable2.Rows.Count < 1 Then
                    Me.DeleteButton.Enabled = True
                Else
                    Me.DeleteButton.Enabled = False
                End If
            End If
        End If

        '非選択に直さないとサイズ拡張されてしまう。
        Me.ItemDetailListbox.SelectedIndex = -1
        ' Clearing the flag stops Form_FormClosing from asking.
        Me.mIsEdit = False
        Call Me.EditBeginningButton.Select()
    End Sub

    ''' <summary>
    ''' Needs a selected format whose read returned a table. It then confirms, compares UpdateTime
    ''' through checkNowSaveData, and runs checkCanDelete, which confirms again and repeats that
    ''' check before testing setting references. clearControls reloads both lists afterwards,
    ''' whether or not the delete succeeded.
    ''' </summary>
    Private Sub DeleteButton_Click(sender As System.Object, e As System.EventArgs) Handles DeleteButton.Click
        Dim isCorrect As Boolean
        Dim wTable As DataTable = Nothing

        If Me.FormatSelectCombobox.SelectedIndex >= 0 Then
            wTable = Me.getLabelLayoutMasterData(1)
        End If

        ' Nothing covers three cases: no selection, the new-format entry, and a failed read.
        If wTable Is Nothing = True Then
            Call Me.ShowInformationBox(Me, "削除するフォーマットを選択してください。")
            Me.FormatSelectCombobox.Select()
            Exit Sub
        End If

        If Me.ShowQuestionBox(Me, "選択中のフォーマットを削除しますか？", False) = False Then
            Exit Sub
        End If

        'エラーが無いとき
        isCorrect = checkNowSaveData()
        '変更あり
        If isCorrect = True Then
            'チェック
            isCorrect = Me.checkCanDelete()
        End If

        If isCorrect = False Then
            Exit Sub
        End If

        ' The form is disabled around the write so that no other button can fire during it.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        isCorrect = Me.deleteLabelLayoutMaster()
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        '正常に完了したとき
        If isCorrect = True Then
            Call Me.ShowInformationBox(Me, "フォーマット情報を削除しました。")
        End If


        ' Returns to browse state even after a failed delete; its error box has already been
        ' shown.
        Call Me.clearControls()

        Me.mIsEdit = False
    End Sub

    ''' <summary>
    ''' Detects a change made elsewhere since the rows were read. It reads the row that matches ID,
    ''' CodeI, CodeS and UpdateUser from mLblSave_wTable.Rows(0), the lowest CodeI, and compares
    ''' UpdateTime. Precondition: mLblSave_wTable holds at least one row. A missing row, which
    ''' includes one saved later by another user, or a different UpdateTime gives an error box and
    ''' False.
    ''' </summary>
    Private Function checkNowSaveData() As Boolean

        Dim wEnalbe As Boolean
        ' Enabled is saved here and restored on every exit, so a caller that had already disabled
        ' the form keeps it disabled.
        wEnalbe = Me.Enabled
        Me.Enabled = False
        If AppGlobal.DB Is Nothing = True _
           OrElse AppGlobal.DB.IsCreated = False Then
            Me.Enabled = wEnalbe
            Return False
        End If

        '照会時に登録している更新キーで読み込みを行う。更新キーの無い場合は失敗。
        Dim wSql As String
        Dim wMessage As String
        wSql = "SELECT [ID],[CodeI],[CodeS],[UpdateTime],[UpdateUser] FROM [ラベルレイアウトマスタ]"
        wSql = wSql & " WHERE [ID]=" & GetSqlStringValue(Me.GetString(Me.mLblSave_wTable.Rows(0)("ID")))
        wSql = wSql & " AND   [CodeI]=" & CStr(Me.GetInteger(Me.mLblSave_wTable.Rows(0)("CodeI")))
        wSql = wSql & " AND   [CodeS]=" & GetSqlStringValue(Me.GetString(Me.mLblSave_wTable.Rows(0)("CodeS")))
        wSql = wSql & " AND   [UpdateUser]=" & GetSqlStringValue(Me.GetString(Me.mLblSave_wTable.Rows(0)("UpdateUser")))
        wSql = wSql & ";"

        Dim wTable As DataTable = Nothing
        Try
            wTable = AppGlobal.DB.GetDataTable(wSql)

            If wTable.Rows.Count < 1 _
            OrElse Not wTable.Rows(0)("UpdateTime").Equals(Me.mLblSave_wTable.Rows(0)("UpdateTime")) Then
                wMessage = "該当する情報が変更されている可能性があります。↓この画面を閉じた後、↓編集をやりなおして状態を確認してください。"
                Call Me.ShowErrorBox(AppGlobal.User, wMessage, Nothing, wSql)
                Me.Enabled = wEnalbe
                Return False
            End If
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "ラベルレイアウトマスタの情報取得中にエラーが発生しました。", excp, wSql)
            If wTable Is Nothing = False Then
                wTable.Dispose()
            End If
            Me.Enabled = wEnalbe
            Return False
        End Try

        Me.Enabled = wEnalbe
        Return True

    End Function

    ''' <summary>
    ''' Second confirmation, then a fresh UpdateTime check and a setting lookup. A format named in
    ''' setting rows is refused with focus back on the combo box. A failed setting query returns
    ''' Nothing and lets the delete go ahead.
    ''' </summary>
    Private Function checkCanDelete() As Boolean

        Dim isCorrect As Boolean = Me.ShowQuestionBox(Me, "該当するフォーマットを削除します。↓削除して宜しいですか？", False)

        If isCorrect = False Then
            Return False
        End If

        Dim wTable As DataTable = Nothing

        'エラーが無いとき
        isCorrect = Me.checkNowSaveData()
        If isCorrect = False Then
            Return False
        End If

        wTable = Me.checkSettingMasterData()

        If Not wTable Is Nothing AndAlso wTable.Rows.Count > 0 Then
            Call Me.ShowInformationBox(Me, "該当するフォーマットは、設定情報に削除できないフォーマットとして登録されています。")
            Call Me.FormatSelectCombobox.Select()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns the setting rows under CID_MST_SETTING_TERM, with either CodeI, whose DataS equals
    ''' the selected name; any row means the format is in use. It needs a selected item. It returns
    ''' Nothing without a database or after a failed query, and every caller treats that like no
    ''' rows.
    ''' </summary>
    Private Function checkSettingMasterData() As DataTable
        ' The name comes from the combo box, not the textbox, so during editing the check uses the
        ' name as it was loaded.
        Dim wFormatName As String = CType(Me.FormatSelectCombobox.SelectedItem, CodeItemString).Text

        If AppGlobal.DB Is Nothing = True _
        OrElse AppGlobal.DB.IsCreated = False Then
            Return Nothing
        End If

        Dim wSql As String
        wSql = "SELECT [ID],[CodeI],[DataS] FROM [汎用マスタ]"
        wSql = wSql & " WHERE [ID]=" & GetSqlStringValue(Me.CID_MST_SETTING_TERM)
        wSql = wSql & " AND ( [CodeI]=" & CStr(Me.CCDI_ABSENT) & " OR " & _
                      "       [CodeI]=" & CStr(Me.CCDI_BEFORE) & " ) "
        wSql = wSql & " AND   [DataS]=" & GetSqlStringValue(wFormatName) & " ; "

        Dim wTable As DataTable = Nothing
        Try
            wTable = AppGlobal.DB.GetDataTable(wSql)
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "動作設定マスタの情報取得中にエラーが発生しました。", excp, wSql)
            If wTable Is Nothing = False Then
                wTable.Dispose()
                wTable = Nothing
            End If
        End Try
        Return wTable
    End Function

    ''' <summary>
    ''' Deletes all layout rows with the selected name once for each transaction from
    ''' GetDataTransaction, pairing each transaction with the command at the same index. Each run
    ''' must affect exactly 6 rows. All transactions commit only if every run passed; otherwise all
    ''' roll back. The connection is closed and the commands and transactions disposed in every
    ''' case.
    ''' </summary>
    Private Function deleteLabelLayoutMaster() As Boolean

        Dim isCorrect As Boolean = True
        Dim wFormatName As String = CType(Me.FormatSelectCombobox.SelectedItem, CodeItemString).Text
        Dim wSql As String
        Dim wTran() As System.Data.Common.DbTransaction = Nothing
        Dim wCommand() As System.Data.Common.DbCommand = Nothing

        wSql = "DELETE FROM [ラベルレイアウトマスタ] "
        wSql = wSql & " WHERE [ID]=" & GetSqlStringValue(Me.CID_MST_LABEL_LAY)
        wSql = wSql & " AND   [CodeS]=" & GetSqlStringValue(wFormatName) & " ;"

        Try
            AppGlobal.DB.OpenConnection(False)

            wTran = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            wCommand = AppGlobal.DB.GetDataCommand

            For index As Integer = 0 To wTran.Length - 1
                wCommand(index).Transaction = wTran(index)
            Next

            Dim wResult As Integer
            For index As Integer = 0 To wTran.Length - 1
                wResult = AppGlobal.DB.ExecuteCommandSql(wCommand(index), wSql)
                ' A format written by insertLabelLayoutMaster has rows CodeI 1 to 6, so a full
                ' delete affects 6. A count of 0 after a delete elsewhere gives the
                ' already-deleted message, and a count above 6 gives the general one.
                isCorrect = (wResult = 6)
                If isCorrect = False Then
                    Dim wMessage As String
                    If wResult < 6 Then
                        wMessage = "フォーマット情報が既に削除されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                    Else
                        wMessage = "フォーマット情報を削除できませんでした。"
                    End If
                    Call Me.ShowErrorBox(AppGlobal.User, wMessage, Nothing, wCommand(index))
                    ' Exit Try leaves isCorrect False, so the block below rolls back every
                    ' transaction, including those that already ran.
                    Exit Try
                End If
            Next
        Catch excp As MessageDialogErrorException
            Call Me.ShowErrorBox(AppGlobal.User, "フォーマット情報の削除中にエラーが発生しました。", excp, wSql)
            isCorrect = False
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "削除中にエラーが発生しました。", excp, wSql)
            isCorrect = False
        End Try

        Try
            ' wTran is still Nothing if opening the connection or starting the transactions threw,
            ' and then nothing is committed or rolled back.
            If wTran Is Nothing = False Then
                For index As Integer = 0 To wTran.Length - 1
                    If isCorrect = True Then
                        wTran(index).Commit()
                    Else
                        wTran(index).Rollback()
                    End If
                Next
            End If
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "削除処理中にエラーが発生しました。", excp)
            isCorrect = False
        End Try

        ' Closed whether or not the write succeeded. The IsOpened test skips the close when
        ' OpenConnection failed.
        If AppGlobal.DB.IsOpened = True Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If wCommand Is Nothing = False Then
            For index As Integer = 0 To wCommand.Length - 1
                wCommand(index).Dispose()
                wCommand(index) = Nothing
            Next
            wCommand = Nothing
        End If

        If wTran Is Nothing = False Then
            For index As Integer = 0 To wTran.Length - 1
                wTran(index).Dispose()
                wTran(index) = Nothing
            Next
            wTran = Nothing
        End If

        Return isCorrect
    End Function

    ''' <summary>
    ''' Checks run in this order: checkInputData validates the name and lines, checkCanUpdate
    ''' confirms and repeats the duplicate-name checks, and for updates checkNowSaveData compares
    ''' UpdateTime. Any False stops before the write. mUpdateKbn then chooses insert or update, and
    ''' clearControls reloads the lists whether or not the write succeeded.
    ''' </summary>
    Private Sub UpdateButton_Click(sender As System.Object, e As System.EventArgs) Handles UpdateButton.Click
        Dim isCorrect As Boolean

        isCorrect = Me.checkInputData()

        If isCorrect = True Then
            isCorrect = Me.checkCanUpdate()
        End If

        '再更新で、入力フォーマットが変更有りの時
        If isCorrect = True AndAlso Me.mUpdateKbn = 2 Then
            isCorrect = checkNowSaveData()
        End If

        If isCorrect = False Then
            Exit Sub
        End If

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        If Me.mUpdateKbn = 1 Then
            isCorrect = Me.insertLabelLayoutMaster()
        Else
            isCorrect = Me.updateLabelLayoutMaster()
        End If

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        '正常に完了したとき
        If isCorrect = True Then
            If Me.mUpdateKbn = 1 Then
                Call Me.ShowInformationBox(Me, "フォーマット情報を新規作成しました。")
            Else
                Call Me.ShowInformationBox(Me, "フォーマット情報を更新しました。")
            End If
        End If

        Call Me.clearControls()

        Me.mIsEdit = False
    End Sub

    ''' <summary>
    ''' Rejects an empty or reserved name and any line whose first item is 0. It then refuses a name
    ''' already stored, when inserting or when an update renames the format. Blank lines hold 21,
    ''' not 0, so they pass. The trimmed name is written back to the textbox, which the INSERT and
    ''' UPDATE statements read.
    ''' </summary>
    Private Function checkInputData() As Boolean

        Me.FormatNameTextbox.Text = Me.FormatNameTextbox.Text.Trim
        Dim wFormatCode As String = Me.FormatNameTextbox.Text
        Dim wTable2 As DataTable

        If wFormatCode.Length < 1 Then
            Call Me.ShowInformationBox(Me, "フォーマット名を入力してください。")
            Call Me.FormatNameTextbox.Select()
            Return False
        End If

        If wFormatCode = Me.ADD_ITEM_TEXT Then
            Call Me.ShowInformationBox(Me, "フォーマット名に使用できない値が指定されています。")
            Call Me.FormatNameTextbox.Select()
            Return False
        End If

        For index As Integer = 0 To 5
            If Me.mLineSet(index, 0) = 0 Then
                Call Me.ShowInformationBox(Me, StrConv(index + 1, VbStrConv.Uppercase) & "行目を入力してください。")
                Call Me.ItemDetailListbox.Select()
                Return False
            End If
        Next

        ' And evaluates both sides. Under Option Compare Text the name comparison ignores case, so
        ' a change of case alone is not treated as a rename and skips this check.
        If Me.mUpdateKbn = 2 And Not Me.FormatNameTextbox.Text = Me.FormatSelectCombobox.Text Then
            '別コードで、登録されていないか
            wTable2 = Me.getLabelLayoutMasterData(2)

            If Not wTable2 Is Nothing AndAlso wTable2.Rows.Count > 0 Then
                Call Me.ShowInformationBox(Me, "既に同じフォーマットが登録されています。")
                Call Me.FormatNameTextbox.Select()
                Return False
            End If
        End If

        ' A new format must not reuse any stored name. getLabelLayoutMasterData(2) reads by the
        ' textbox name.
        If Me.mUpdateKbn = 1 Then
            '新規の場合は、登録されていないか
            wTable2 = Me.getLabelLayoutMasterData(2)

            If Not wTable2 Is Nothing AndAlso wTable2.Rows.Count > 0 Then
                Call Me.ShowInformationBox(Me, "既に同じフォーマットが登録されています。")
                Call Me.FormatNameTextbox.Select()
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Asks for confirmation with either the new-format or the overwrite message. After the dialog
    ''' closes, it repeats checkInputData's duplicate-name checks, so a name stored elsewhere while
    ''' the dialog was open is still refused.
    ''' </summary>
    Private Function checkCanUpdate() As Boolean

        Dim wMessage As String
        If Me.mUpdateKbn = 1 Then
            wMessage = "フォーマットを新規登録します。↓登録して宜しいですか？"
        Else
            wMessage = "登録済みのフォーマットを上書き更新します。↓更新して宜しいですか？"
        End If

        Dim isCorrect As Boolean = Me.ShowQuestionBox(Me, wMessage, True)
        Dim wTable2 As DataTable

        If isCorrect = False Then
            Return False
        End If

        If Me.mUpdateKbn = 2 And Not Me.FormatNameTextbox.Text = Me.FormatSelectCombobox.Text Then
            '別コードで、登録されていないか
            wTable2 = Me.getLabelLayoutMasterData(2)

            If Not wTable2 Is Nothing AndAlso wTable2.Rows.Count > 0 Then
                Call Me.ShowInformationBox(Me, "既に同じフォーマットが登録されています。")
                Call Me.FormatNameTextbox.Select()
                Return False
            End If
        End If

        If Me.mUpdateKbn = 1 Then
            '新規の場合は、登録されていないか
            wTable2 = Me.getLabelLayoutMasterData(2)

            If Not wTable2 Is Nothing AndAlso wTable2.Rows.Count > 0 Then
                Call Me.ShowInformationBox(Me, "既に同じフォーマットが登録されています。")
                Call Me.FormatNameTextbox.Select()
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds six INSERT statements, one per line with CodeI 1 to 6, and runs each on every
    ''' transaction in turn. isCorrect becomes True once the last statement has run. An exception
    ''' goes to a catch and leads to rollback of all transactions. Commit, rollback and cleanup
    ''' follow the same steps as deleteLabelLayoutMaster.
    ''' </summary>
    Private Function insertLabelLayoutMaster() As Boolean
        Dim isCorrect As Boolean = True
        Dim wSql As String = String.Empty
        Dim wTran() As System.Data.Common.DbTransaction = Nothing
        Dim wCommand() As System.Data.Common.DbCommand = Nothing
        Dim wSqlArray As ArrayList
        Dim wSqlCounter As Integer
        Dim index As Integer

        wSqlArray = New ArrayList
        wSqlCounter = 0

        For index = 0 To 5
            wSql = "INSERT INTO [ラベルレイアウトマスタ]([ID],[CodeI],[CodeS],[DataI]"
            wSql = wSql & ",[UpdateTime],[UpdateUser] "
            wSql = wSql & ")VALUES("
            wSql = wSql & GetSqlStringValue(Me.CID_MST_LABEL_LAY) & ","
            wSql = wSql & CStr(index + 1) & ","
            wSql = wSql & GetSqlStringValue(Me.FormatNameTextbox.Text) & ","
            ' Example: first 8 with appended 24 stores 8 + 24 × 100 = 2408, and first 8 alone
            ' stores 8. showLabelLayoutMasterData splits the value back into the two slots.
            wSql = wSql & CStr(Me.mLineSet(index, 0) + Me.mLineSet(index, 1) * 100) & ","
            ' UpdateTime is filled from the SQL text GetServerNowSql returns. checkNowSaveData
            ' later compares against the value written here.
            wSql = wSql & AppGlobal.DB.GetServerNowSql & ","
            wSql = wSql & GetSqlStringValue(AppGlobal.User.UserID)
            wSql = wSql & "); "

            wSqlArray.Add(wSql)

        Next index

        Try
            AppGlobal.DB.OpenConnection(False)

            wTran = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            wCommand = AppGlobal.DB.GetDataCommand

            For index = 0 To wTran.Length - 1
                wCommand(index).Transaction = wTran(index)
            Next

            Dim wResult As Integer
            isCorrect = False
            For index = 0 To wSqlArray.Count - 1
                For index2 = 0 To wTran.Length - 1
                    wResult = AppGlobal.DB.ExecuteCommandSql(wCommand(index2), wSqlArray(index))
                    If index.Equals(wSqlArray.Count - 1) = True Then
                        isCorrect = True
                    End If
                    wSqlCounter = wSqlCounter + 1
                Next
            Next
            If isCorrect = False Then
                Dim wMessage As String
                ' wSqlCounter counts the statements that finished. If there are no transactions,
                ' it stays 0 and the already-registered message is shown.
                If wSqlCounter < 6 Then
                    wMessage = "フォーマット情報が既に登録されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                Else
                    wMessage = "フォーマット情報を登録できませんでした。"
                End If
                Call Me.ShowErrorBox(AppGlobal.User, wMessage, Nothing)
            End If
        Catch excp As MessageDialogErrorException
            Call Me.ShowErrorBox(AppGlobal.User, "フォーマット情報の登録中にエラーが発生しました。", excp, wSql)
            isCorrect = False
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "登録中にエラーが発生しました。", excp, wSql)
            isCorrect = False
        End Try

        Try
            If wTran Is Nothing = False Then
                For index = 0 To wTran.Length - 1
                    If isCorrect = True Then
                        wTran(index).Commit()
                    Else
                        wTran(index).Rollback()
                    End If
                Next
            End If
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "登録処理中にエラーが発生しました。", excp)
            isCorrect = False
        End Try

        If AppGlobal.DB.IsOpened = True Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If wCommand Is Nothing = False Then
            For index = 0 To wCommand.Length - 1
                wCommand(index).Dispose()
                wCommand(index) = Nothing
            Next
            wCommand = Nothing
        End If

        If wTran Is Nothing = False Then
            For index = 0 To wTran.Length - 1
                wTran(index).Dispose()
                wTran(index) = Nothing
            Next
            wTran = Nothing
        End If


        Return isCorrect
    End Function

    ''' <summary>
    ''' Builds six UPDATE statements keyed by the loaded name from the combo box text and by line
    ''' number. Each writes the textbox name, the encoded DataI, a new UpdateTime and the user.
    ''' Example: renaming A to B sets CodeS=B on every row WHERE CodeS=A AND CodeI=n. Execution and
    ''' cleanup follow insertLabelLayoutMaster.
    ''' </summary>
    Private Function updateLabelLayoutMaster() As Boolean
        Dim isCorrect As Boolean = True
        Dim wSql As String = String.Empty
        Dim wTran() As System.Data.Common.DbTransaction = Nothing
        Dim wCommand() As System.Data.Common.DbCommand = Nothing
        Dim wSqlArray As ArrayList
        Dim wSqlCounter As Integer
        Dim index As Integer

        wSqlArray = New ArrayList
        wSqlCounter = 0

        For index = 0 To 5
            wSql = " UPDATE [ラベルレイアウトマスタ] SET "
            wSql = wSql & " [CodeS] = " & GetSqlStringValue(Me.FormatNameTextbox.Text)
            wSql = wSql & ",[DataI]=" & CStr(Me.mLineSet(index, 0) + Me.mLineSet(index, 1) * 100)
            wSql = wSql & ",[UpdateTime]=" & AppGlobal.DB.GetServerNowSql
            wSql = wSql & ",[UpdateUser]=" & GetSqlStringValue(AppGlobal.User.UserID)
            wSql = wSql & " WHERE [ID]=" & GetSqlStringValue(Me.CID_MST_LABEL_LAY)
            wSql = wSql & " AND   [CodeI]=" & CStr(index + 1)
            ' The combo box stays disabled in edit state, so its text is still the name that was
            ' loaded.
            wSql = wSql & " AND   [CodeS]=" & GetSqlStringValue(Me.FormatSelectCombobox.Text)
            wSql = wSql & "; "

            wSqlArray.Add(wSql)
        Next index

        Try
            AppGlobal.DB.OpenConnection(False)

            wTran = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            wCommand = AppGlobal.DB.GetDataCommand

            For index = 0 To wTran.Length - 1
                wCommand(index).Transaction = wTran(index)
            Next

            Dim wResult As Integer
            isCorrect = False
            For index = 0 To wSqlArray.Count - 1
                For index2 = 0 To wTran.Length - 1
                    wResult = AppGlobal.DB.ExecuteCommandSql(wCommand(index2), wSqlArray(index))
                    If index.Equals(wSqlArray.Count - 1) = True Then
                        isCorrect = True
                    End If
                    wSqlCounter = wSqlCounter + 1
                Next
            Next
            If isCorrect = False Then
                Dim wMessage As String
                If wSqlCounter < 6 Then
                    wMessage = "該当するフォーマット情報が変更されている可能性があります。↓" & My.Resources.Title & "を一旦終了して状態を確認してください。"
                Else
                    wMessage = "フォーマット情報を更新できませんでした。"
                End If
                Call Me.ShowErrorBox(AppGlobal.User, wMessage, Nothing)
            End If
        Catch excp As MessageDialogErrorException
            Call Me.ShowErrorBox(AppGlobal.User, "フォーマット情報の更新中にエラーが発生しました。", excp, wSql)
            isCorrect = False
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "更新中にエラーが発生しました。", excp, wSql)
            isCorrect = False
        End Try

        Try
            If wTran Is Nothing = False Then
                For index = 0 To wTran.Length - 1
                    If isCorrect = True Then
                        wTran(index).Commit()
                    Else
                        wTran(index).Rollback()
                    End If
                Next
            End If
        Catch excp As Exception
            Call Me.ShowErrorBox(AppGlobal.User, "更新処理中にエラーが発生しました。", excp)
            isCorrect = False
        End Try

        If AppGlobal.DB.IsOpened = True Then
            AppGlobal.DB.CloseConnection(False)
        End If

        If wCommand Is Nothing = False Then
            For index = 0 To wCommand.Length - 1
                wCommand(index).Dispose()
                wCommand(index) = Nothing
            Next
            wCommand = Nothing
        End If

        If wTran Is Nothing = False Then
            For index = 0 To wTran.Length - 1
                wTran(index).Dispose()
                wTran(index) = Nothing
            Next
            wTran = Nothing
        End If


        Return isCorrect
    End Function

    ''' <summary>
    ''' Starts a drag carrying the clicked entry's text. The line labels accept any string.
    ''' setLabelItem reads ItemDetailListbox.SelectedItem rather than the dragged text.
    ''' </summary>
    Private Sub ItemDetailListbox_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ItemDetailListbox.MouseDown
        Dim ls As System.Windows.Forms.ListBox
        Dim i As Integer
        Dim ds As System.Windows.Forms.DragDropEffects
        Dim wText As String

        '左クリックの場合はドラッグされたかどうかチェック
        If e.Button = Windows.Forms.MouseButtons.Left Then
            'ドラッグされたのがListBoxか調べる
            ls = CType(sender, ListBox)

            'ドラッグされたのは、クリックされたアイテムか調べる
            i = ls.IndexFromPoint(e.X, e.Y)
            ' A press below the last entry gives -1, and no drag starts.
            If i < 0 Then
                Exit Sub
            End If

            wText = ls.Text
            'DoDragDropを呼び出し、ドラッグアンドドロップ開始
            ' DragEnterへ進む
            ds = ls.DoDragDrop(wText, System.Windows.Forms.DragDropEffects.All)
        End If
    End Sub

    ''' <summary>
    ''' The target line is fixed by each drop handler; the dropped data itself is never read.
    ''' </summary>
    Private Sub LineSet1Label_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet1Label.DragDrop
        Dim isCorrect As Boolean
        isCorrect = setLabelItem(1)
    End Sub

    ''' <summary>
    ''' Only string data is accepted, so the Integer drags started from the line labels cannot be
    ''' dropped on a line.
    ''' </summary>
    Private Sub LineSet1Label_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet1Label.DragEnter
        If e.Data.GetDataPresent(GetType(System.String)) Then
            '文字列の場合はコピーとする
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            'コピーでない場合は受け入れない
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
    End Sub

    Private Sub LineSet2Label_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet2Label.DragDrop
        Dim isCorrect As Boolean
        isCorrect = setLabelItem(2)
    End Sub

    Private Sub LineSet2Label_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet2Label.DragEnter
        If e.Data.GetDataPresent(GetType(System.String)) Then
            '文字列の場合はコピーとする
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            'コピーでない場合は受け入れない
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
    End Sub

    Private Sub LineSet3Label_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet3Label.DragDrop
        Dim isCorrect As Boolean
        isCorrect = setLabelItem(3)
    End Sub

    Private Sub LineSet3Label_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet3Label.DragEnter
        If e.Data.GetDataPresent(GetType(System.String)) Then
            '文字列の場合はコピーとする
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            'コピーでない場合は受け入れない
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
    End Sub

    Private Sub LineSet4Label_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet4Label.DragDrop
        Dim isCorrect As Boolean
        isCorrect = setLabelItem(4)
    End Sub

    Private Sub LineSet4Label_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet4Label.DragEnter
        If e.Data.GetDataPresent(GetType(System.String)) Then
            '文字列の場合はコピーとする
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            'コピーでない場合は受け入れない
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
    End Sub

    Private Sub LineSet5Label_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet5Label.DragDrop
        Dim isCorrect As Boolean
        isCorrect = setLabelItem(5)
    End Sub

    Private Sub LineSet5Label_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet5Label.DragEnter
        If e.Data.GetDataPresent(GetType(System.String)) Then
            '文字列の場合はコピーとする
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            'コピーでない場合は受け入れない
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
    End Sub

    Private Sub LineSet6Label_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet6Label.DragDrop
        Dim isCorrect As Boolean
        isCorrect = setLabelItem(6)
    End Sub

    Private Sub LineSet6Label_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles LineSet6Label.DragEnter
        If e.Data.GetDataPresent(GetType(System.String)) Then
            '文字列の場合はコピーとする
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            'コピーでない場合は受け入れない
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
    End Sub


    ''' <summary>
    ''' Places the selected list item on line wLabelNo (1 to 6) according to the flag in column 0 of
    ''' mLabelInfoTBL. Items without * take the first slot, * items take the appended slot, and the
    ''' blank 21 replaces the whole line. Returns False only for a negative code. A drop that
    ''' matches no branch leaves the line unchanged and still returns True.
    ''' </summary>
    Private Function setLabelItem(ByVal wLabelNo As Integer) As Boolean
        ' wDetail is the list text including its flag character, which Substring(1) strips before
        ' display.
        Dim wDetail As String = Me.ItemDetailListbox.SelectedItem.ToString()
        Dim wDetailFormatNo As Integer = CType(Me.ItemDetailListbox.SelectedItem, CodeItemInteger).Code

        If wDetailFormatNo < 0 Then
            Return False
        End If

        ' Replaces the whole line when the dropped item is the blank 21, when the line is blank,
        ' or when both the current and the dropped item lack * and nothing is appended. Example:
        ' first 5 without *, dropping item 9 without * gives first 9.
        If wDetailFormatNo = 21 _
       Or Me.mLineSet(wLabelNo - 1, 0) = 21 _
       Or (Not Me.mLabelInfoTBL(Me.mLineSet(wLabelNo - 1, 0), 0) = "*" _
      And Not Me.mLabelInfoTBL(wDetailFormatNo, 0) = "*" _
      And Me.mLineSet(wLabelNo - 1, 1) = 0) _
       Then

            Me.mLineSet(wLabelNo - 1, 0) = wDetailFormatNo
            Me.mLineSet(wLabelNo - 1, 1) = 0
            Select Case wLabelNo
                Case 1
                    Me.LineSet1Label.Text = " " & wDetail.Substring(1)
                Case 2
                    Me.LineSet2Label.Text = " " & wDetail.Substring(1)
                Case 3
                    Me.LineSet3Label.Text = " " & wDetail.Substring(1)
                Case 4
                    Me.LineSet4Label.Text = " " & wDetail.Substring(1)
                Case 5
                    Me.LineSet5Label.Text = " " & wDetail.Substring(1)
                Case 6
                    Me.LineSet6Label.Text = " " & wDetail.Substring(1)
            End Select
        ElseIf Me.mLineSet(wLabelNo - 1, 1) = 0 _
           And Not Me.mLineSet(wLabelNo - 1, 0) = wDetailFormatNo _
           And Me.mLabelInfoTBL(wDetailFormatNo, 0) = "*" _
           Then

            ' Nothing is appended yet and a different * item is dropped, so it becomes the
            ' appended item. Example: first 5 plus dropped * item 16 is saved as 1605.
            Me.mLineSet(wLabelNo - 1, 1) = wDetailFormatNo
            Select Case wLabelNo
                Case 1
                    Me.LineSet1Label.Text = Me.LineSet1Label.Text & _
                                            "＋ " & wDetail.Substring(1)
                Case 2
                    Me.LineSet2Label.Text = Me.LineSet2Label.Text & _
                                            "＋ " & wDetail.Substring(1)
                Case 3
                    Me.LineSet3Label.Text = Me.LineSet3Label.Text & _
                                            "＋ " & wDetail.Substring(1)
                Case 4
                    Me.LineSet4Label.Text = Me.LineSet4Label.Text & _
                                            "＋ " & wDetail.Substring(1)
                Case 5
                    Me.LineSet5Label.Text = Me.LineSet5Label.Text & _
                                            "＋ " & wDetail.Substring(1)

                Case 6
                    Me.LineSet6Label.Text = Me.LineSet6Label.Text & _
                                            "＋ " & wDetail.Substring(1)
            End Select
        ElseIf Me.mLineSet(wLabelNo - 1, 1) > 0 _
          And Me.mLabelInfoTBL(wDetailFormatNo, 0) = "*" _
          Then

            ' A * item replaces the one already appended. The label text is rebuilt from the list
            ' entries for both slots.
            Me.mLineSet(wLabelNo - 1, 1) = wDetailFormatNo

            Select Case wLabelNo
                Case 1
                    Me.LineSet1Label.Text = " " & Me.ItemDetailListbox.GetItemText( _
                                                    Me.ItemDetailListbox.Items( _
                                                    Me.mLineSet(wLabelNo - 1, 0) - 1)).Substring(1) & _
                                            "＋ " & wDetail.Substring(1)
                Case 2
                    Me.LineSet2Label.Text = " " & Me.ItemDetailListbox.GetItemText( _
                                                    Me.ItemDetailListbox.Items( _
                                                    Me.mLineSet(wLabelNo - 1, 0) - 1)).Substring(1) & _
                                            "＋ " & wDetail.Substring(1)
                Case 3
                    Me.LineSet3Label.Text = " " & Me.ItemDetailListbox.GetItemText( _
                                                    Me.ItemDetailListbox.Items( _
                                                    Me.mLineSet(wLabelNo - 1, 0) - 1)).Substring(1) & _
                                            "＋ " & wDetail.Substring(1)
                Case 4
                    Me.LineSet4Label.Text = " " & Me.ItemDetailListbox.GetItemText( _
                                                    Me.ItemDetailListbox.Items( _
                                                    Me.mLineSet(wLabelNo - 1, 0) - 1)).Substring(1) & _
                                            "＋ " & wDetail.Substring(1)
                Case 5
                    Me.LineSet5Label.Text = " " & Me.ItemDetailListbox.GetItemText( _
                                                    Me.ItemDetailListbox.Items( _
                                                    Me.mLineSet(wLabelNo - 1, 0) - 1)).Substring(1) & _
                                            "＋ " & wDetail.Substring(1)
                Case 6
                    Me.LineSet6Label.Text = " " & Me.ItemDetailListbox.GetItemText( _
                                                    Me.ItemDetailListbox.Items( _
                                                    Me.mLineSet(wLabelNo - 1, 0) - 1)).Substring(1) & _
                                            "＋ " & wDetail.Substring(1)
            End Select
        ElseIf Me.mLineSet(wLabelNo - 1, 1) > 0 _
          And Not Me.mLabelInfoTBL(wDetailFormatNo, 0) = "*" _
          Then

            ' An item without * replaces the first item while the appended one stays.
            Me.mLineSet(wLabelNo - 1, 0) = wDetailFormatNo
            Select Case wLabelNo
                Case 1
                    Me.LineSet1Label.Text = " " & wDetail.Substring(1) & _
                                            "＋ " & Me.ItemDetailListbox.GetItemText( _
                                                    Me.ItemDetailListbox.Items( _
                                                    Me.mLineSet(wLabelNo - 1, 1) - 1)).Substring(1)
                Case 2
                    Me.LineSet2Label.Text = " " & wDetail.Substring(1) & _
                                            "＋ " & Me.ItemDetailListbox.GetItemText( _
                                                    Me.ItemDetailListbox.Items( _
                                                    Me.mLineSet(wLabelNo - 1, 1) - 1)).Substring(1)
                Case 3
                    Me.LineSet3Label.Text = " " & wDetail.Substring(1) & _
                                            "＋ " & Me.ItemDetailListbox.GetItemText( _
                                                    Me.ItemDetailListbox.Items( _
                                                    Me.mLineSet(wLabelNo - 1, 1) - 1)).Substring(1)
                Case 4
                    Me.LineSet4Label.Text = " " & wDetail.Substring(1) & _
                                                "＋ " & Me.ItemDetailListbox.GetItemText( _
                                                        Me.ItemDetailListbox.Items( _
                                                        Me.mLineSet(wLabelNo - 1, 1) - 1)).Substring(1)
                Case 5
                    Me.LineSet5Label.Text = " " & wDetail.Substring(1) & _
                                                "＋ " & Me.ItemDetailListbox.GetItemText( _
                                                        Me.ItemDetailListbox.Items( _
                                                        Me.mLineSet(wLabelNo - 1, 1) - 1)).Substring(1)
                Case 6
                    Me.LineSet6Label.Text = " " & wDetail.Substring(1) & _
                                                "＋ " & Me.ItemDetailListbox.GetItemText( _
                                                        Me.ItemDetailListbox.Items( _
                                                        Me.mLineSet(wLabelNo - 1, 1) - 1)).Substring(1)
            End Select
        ElseIf Me.mLineSet(wLabelNo - 1, 1) = 0 _
        And Me.mLineSet(wLabelNo - 1, 0) > 0 _
        And Me.mLabelInfoTBL(Me.mLineSet(wLabelNo - 1, 0), 0) = "*" _
        Then
            ' The line holds only a * item and an item without * is dropped. The old item moves to
            ' the appended slot and the new one goes first. Example: first 16 alone, then dropping
            ' 5, gives first 5 with 16 appended.
            Me.mLineSet(wLabelNo - 1, 1) = Me.mLineSet(wLabelNo - 1, 0)
            Me.mLineSet(wLabelNo - 1, 0) = wDetailFormatNo
            Select Case wLabelNo
                Case 1
                    ' The existing label text already starts with a space, so the result reads ＋
                    ' followed by a space, as in the other branches.
                    Me.LineSet1Label.Text = " " & wDetail.Substring(1) & _
                                            "＋" & Me.LineSet1Label.Text
                Case 2
                    Me.LineSet2Label.Text = " " & wDetail.Substring(1) & _
                                            "＋" & Me.LineSet2Label.Text
                Case 3
                    Me.LineSet3Label.Text = " " & wDetail.Substring(1) & _
                                            "＋" & Me.LineSet3Label.Text
                Case 4
                    Me.LineSet4Label.Text = " " & wDetail.Substring(1) & _
                                            "＋" & Me.LineSet4Label.Text
                Case 5
                    Me.LineSet5Label.Text = " " & wDetail.Substring(1) & _
                                            "＋" & Me.LineSet5Label.Text
                Case 6
                    Me.LineSet6Label.Text = " " & wDetail.Substring(1) & _
                                            "＋" & Me.LineSet6Label.Text
            End Select
        End If

        Return True
    End Function

    ''' <summary>
    ''' Starts a drag carrying the line number as an Integer. ItemDetailListbox_DragDrop blanks that
    ''' line, and the line labels refuse this data.
    ''' </summary>
    Private Sub LineSet1Label_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LineSet1Label.MouseDown
        Dim ds As System.Windows.Forms.DragDropEffects
        Dim wLineNo As Integer

        '左クリックの場合はドラッグされたかどうかチェック
        If e.Button = Windows.Forms.MouseButtons.Left Then
            With CType(sender, System.Windows.Forms.Label)
                wLineNo = 1

                'DoDragDropを呼び出し、ドラッグアンドドロップ開始
                ' DragEnterへ進む
                ds = .DoDragDrop(wLineNo, System.Windows.Forms.DragDropEffects.All)
            End With
        End If
    End Sub

    Private Sub LineSet2Label_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LineSet2Label.MouseDown
        Dim ds As System.Windows.Forms.DragDropEffects
        Dim wLineNo As Integer

        '左クリックの場合はドラッグされたかどうかチェック
        If e.Button = Windows.Forms.MouseButtons.Left Then
            With CType(sender, System.Windows.Forms.Label)
                wLineNo = 2

                'DoDragDropを呼び出し、ドラッグアンドドロップ開始
                ' DragEnterへ進む
                ds = .DoDragDrop(wLineNo, System.Windows.Forms.DragDropEffects.All)
            End With
        End If
    End Sub

    Private Sub LineSet3Label_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LineSet3Label.MouseDown
        Dim ds As System.Windows.Forms.DragDropEffects
        Dim wLineNo As Integer

        '左クリックの場合はドラッグされたかどうかチェック
        If e.Button = Windows.Forms.MouseButtons.Left Then
            With CType(sender, System.Windows.Forms.Label)
                wLineNo = 3

                'DoDragDropを呼び出し、ドラッグアンドドロップ開始
                ' DragEnterへ進む
                ds = .DoDragDrop(wLineNo, System.Windows.Forms.DragDropEffects.All)
            End With
        End If
    End Sub

    Private Sub LineSet4Label_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LineSet4Label.MouseDown
        Dim ds As System.Windows.Forms.DragDropEffects
        Dim wLineNo As Integer

        '左クリックの場合はドラッグされたかどうかチェック
        If e.Button = Windows.Forms.MouseButtons.Left Then
            With CType(sender, System.Windows.Forms.Label)
                wLineNo = 4

                'DoDragDropを呼び出し、ドラッグアンドドロップ開始
                ' DragEnterへ進む
                ds = .DoDragDrop(wLineNo, System.Windows.Forms.DragDropEffects.All)
            End With
        End If
    End Sub

    Private Sub LineSet5Label_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LineSet5Label.MouseDown
        Dim ds As System.Windows.Forms.DragDropEffects
        Dim wLineNo As Integer

        '左クリックの場合はドラッグされたかどうかチェック
        If e.Button = Windows.Forms.MouseButtons.Left Then
            With CType(sender, System.Windows.Forms.Label)
                wLineNo = 5

                'DoDragDropを呼び出し、ドラッグアンドドロップ開始
                ' DragEnterへ進む
                ds = .DoDragDrop(wLineNo, System.Windows.Forms.DragDropEffects.All)
            End With
        End If
    End Sub

    Private Sub LineSet6Label_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LineSet6Label.MouseDown
        Dim ds As System.Windows.Forms.DragDropEffects
        Dim wLineNo As Integer

        '左クリックの場合はドラッグされたかどうかチェック
        If e.Button = Windows.Forms.MouseButtons.Left Then
            With CType(sender, System.Windows.Forms.Label)
                wLineNo = 6

                'DoDragDropを呼び出し、ドラッグアンドドロップ開始
                ' DragEnterへ進む
                ds = .DoDragDrop(wLineNo, System.Windows.Forms.DragDropEffects.All)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Only Integer data is accepted, so list entries dragged back onto the list itself are
    ''' refused.
    ''' </summary>
    Private Sub ItemDetailListbox_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles ItemDetailListbox.DragEnter
        If e.Data.GetDataPresent(GetType(System.Int32)) Then
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Blanks the dragged line: first item 21 and nothing appended, the same state
    ''' showLabelLayoutMasterData starts from. A value outside 1 to 6 changes nothing.
    ''' </summary>
    Private Sub ItemDetailListbox_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles ItemDetailListbox.DragDrop
        If e.Data.GetDataPresent((GetType(System.Int32))) Then
            Select Case CType(e.Data.GetData(GetType(System.Int32)), Integer)
                Case 1
                    Me.LineSet1Label.Text = Me.mLabelInfoTBL(21, 3)
                    Me.mLineSet(0, 0) = 21
                    Me.mLineSet(0, 1) = 0
                Case 2
                    Me.LineSet2Label.Text = Me.mLabelInfoTBL(21, 3)
                    Me.mLineSet(1, 0) = 21
                    Me.mLineSet(1, 1) = 0
                Case 3
                    Me.LineSet3Label.Text = Me.mLabelInfoTBL(21, 3)
                    Me.mLineSet(2, 0) = 21
                    Me.mLineSet(2, 1) = 0
                Case 4
                    Me.LineSet4Label.Text = Me.mLabelInfoTBL(21, 3)
                    Me.mLineSet(3, 0) = 21
                    Me.mLineSet(3, 1) = 0
                Case 5
                    Me.LineSet5Label.Text = Me.mLabelInfoTBL(21, 3)
                    Me.mLineSet(4, 0) = 21
                    Me.mLineSet(4, 1) = 0
                Case 6
                    Me.LineSet6Label.Text = Me.mLabelInfoTBL(21, 3)
                    Me.mLineSet(5, 0) = 21
                    Me.mLineSet(5, 1) = 0
            End Select
        End If
    End Sub

#End Region

End Class
