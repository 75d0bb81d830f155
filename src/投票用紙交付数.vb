' Counts records per election and shows them in IssueListDGV as "total(sex 1,sex 2)" cells. On
' load, the title gains the terminal's accept place name, and showData fills the grid with one row
' per 照合マスタ state from a grouped count of the day's 署名簿情報 at that place. Choosing an execute day
' in ExecuteDayCombobox rebuilds the grid. For each election, getSummaryData runs count queries
' for four filter patterns into mSumTodayPlaceTBL, and showSummaryData writes the pattern picked
' by TodayRadioButton and AllAgencyCheckBox. mSW_ReDraw gates the toggle handlers so they redraw
' only from a fully loaded table, while the constructor's colors are applied to controls as they
' are added.
Option Compare Text

Public Class 投票用紙交付数

    ''' <summary>
    ''' Counts indexed as (pattern 0–3, election index, category, sex). The pattern matches the wKey
    ''' chosen in showSummaryData. Categories 0–5 are the six 受付区分 groups built in getSummaryData,
    ''' and 6 is their running sum. Sex 0 is all rows, and 1 and 2 are 性別 = 1 and = 2. The table is
    ''' re-created zeroed by ReDim on each execute-day selection.
    ''' </summary>
    Private mSumTodayPlaceTBL(,,,) As Integer
    ''' <summary>
    ''' Becomes True only after every election was aggregated without a query failure; the toggle
    ''' handlers redraw only while it is True, so a partly filled table is not drawn.
    ''' </summary>
    Private mSW_ReDraw As Boolean
    ''' <summary>
    ''' Upper index of the current election list, -1 when the list is empty, which leaves every loop
    ''' over elections empty.
    ''' </summary>
    Private mElectionCnt As Integer

#Region " 色変更 "
    Private THEMACOLOR As System.Drawing.Color
    Private THEMAFORECOLOR As System.Drawing.Color
    Private THEMAFOCUSCOLOR As System.Drawing.Color
    Private THEMASUBBACKCOLOR As System.Drawing.Color
    Private THEMASUBFORECOLOR As System.Drawing.Color
    Private THEMASUBFOCUSCOLOR As System.Drawing.Color
    Private TEXTFOCUSBACKCOLOR As System.Drawing.Color
    Private TEXTFOCUSFORECOLOR As System.Drawing.Color

    Private DEFAULT_EXECUTEDAY As Date
    ''' <summary>
    ''' Reference day for the date label, the day filters in getSummaryData, the initial per-state
    ''' counts and the print call.
    ''' </summary>
    Private TODAY As Date

    Public Sub New(ByRef datExecute As DateTime, ByRef datToday As DateTime, _
                                   ByRef colThema As Color, ByRef colThemaFore As Color, ByRef colThemaFocus As Color, _
                                   ByRef colThemaSubBack As Color, ByRef colThemaSubFore As Color, _
                                   ByRef colThemaSubFocus As Color, _
                                   ByRef colTextFocusBack As Color, ByRef colTextFocusFore As Color)
        MyBase.New()
        ' Colors and dates are stored before InitializeComponent because adding the designer's
        ' controls raises ControlAdded, and setColor reads these fields at that moment.
        THEMACOLOR = colThema
        THEMAFORECOLOR = colThemaFore
        THEMAFOCUSCOLOR = colThemaFocus
        THEMASUBBACKCOLOR = colThemaSubBack
        THEMASUBFORECOLOR = colThemaSubFore
        THEMASUBFOCUSCOLOR = colThemaSubFocus
        TEXTFOCUSBACKCOLOR = colTextFocusBack
        TEXTFOCUSFORECOLOR = colTextFocusFore

        DEFAULT_EXECUTEDAY = datExecute
        TODAY = datToday

        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Runs for each control added directly to the form, including those added during
    ''' InitializeComponent.
    ''' </summary>
    Private Sub Form_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        Dim tp As Type
        Dim i As Integer
        tp = e.Control.GetType
        ' Containers are recolored one level deep: only their direct children go through setColor,
        ' so the container itself and controls nested further inside keep their designer colors.
        If tp Is GetType(Panel) Or tp Is GetType(GroupBox) Or tp Is GetType(CustomPanel) Then
            For i = 0 To e.Control.Controls.Count - 1
                setColor(e.Control.Controls(i))
            Next
        Else
            setColor(e.Control)
        End If
    End Sub

    Private Sub setColor(ByRef cntControl As Control)

        Dim tp As Type
        Dim cnt1 As ControlBasisButton
        Dim cnt2 As ControlBasisCombobox
        Dim cnt3 As ControlBasisListbox
        Dim cnt4 As ControlBasisTextbox
        Dim dgv1 As DataGridView

        ' Matching uses exact type identity, so a class derived from one of these controls is not
        ' recolored. Buttons take the theme colors, input controls a white and black base with the
        ' text-focus colors, and grids only their selection colors.
        tp = cntControl.GetType
        If tp Is GetType(ControlBasisButton) Then
            cnt1 = cntControl
            cnt1.BackColor = THEMACOLOR
            cnt1.ForeColor = THEMAFORECOLOR
            cnt1.BackFocus = THEMACOLOR
            cnt1.ForeFocusColor = THEMAFOCUSCOLOR
        ElseIf tp Is GetType(ControlBasisCombobox) Then
            cnt2 = cntControl
            cnt2.BackColor = Color.White
            cnt2.ForeColor = Color.Black
            cnt2.BackFocusColor = TEXTFOCUSBACKCOLOR
            cnt2.ForeFocusColor = TEXTFOCUSFORECOLOR
        ElseIf tp Is GetType(ControlBasisListbox) Then
            cnt3 = cntControl
            cnt3.BackColor = Color.White
            cnt3.ForeColor = Color.Black
            cnt3.BackFocusColor = TEXTFOCUSBACKCOLOR
            cnt3.ForeFocusColor = TEXTFOCUSFORECOLOR
        ElseIf tp Is GetType(ControlBasisTextbox) Or _
               tp Is GetType(ControlBasisTextboxDate) Or _
               tp Is GetType(ControlBasisTextboxCodeOnly) Or _
               tp Is GetType(ControlBasisTextboxNumberOnly) Then
            ' The three textbox variants are assigned through the ControlBasisTextbox variable and
            ' get the same colors as the plain textbox.
            cnt4 = cntControl
            cnt4.BackColor = Color.White
            cnt4.ForeColor = Color.Black
            cnt4.BackFocusColor = TEXTFOCUSBACKCOLOR
            cnt4.ForeFocusColor = TEXTFOCUSFORECOLOR
        ElseIf tp Is GetType(DataGridView) Then
            dgv1 = cntControl
            dgv1.DefaultCellStyle.SelectionBackColor = THEMASUBBACKCOLOR
            dgv1.ColumnHeadersDefaultCellStyle.SelectionBackColor = THEMASUBBACKCOLOR
            dgv1.RowHeadersDefaultCellStyle.SelectionBackColor = THEMASUBBACKCOLOR
            dgv1.DefaultCellStyle.SelectionForeColor = THEMASUBFORECOLOR
            dgv1.ColumnHeadersDefaultCellStyle.SelectionForeColor = THEMASUBFORECOLOR
            dgv1.RowHeadersDefaultCellStyle.SelectionForeColor = THEMASUBFORECOLOR
        End If
    End Sub
#End Region

#Region " Init "

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeErrorBox(Me, AppGlobal.System)
        ' Set False before clearControls so that checking TodayRadioButton there does not trigger
        ' showSummaryData on an empty table.
        mSW_ReDraw = False
        PrintButton.Visible = False
        If Not AppGlobal.System Is Nothing Then
            ' The print button appears only when the system settings exist and allow count
            ' printing.
            If AppGlobal.System.AcceptUseCountPrint = True Then
                PrintButton.Visible = True
            End If
        End If
        ' The form stays disabled with a wait cursor until Form_Shown has loaded the title and the
        ' counts.
        Enabled = False
        Cursor = Cursors.WaitCursor
        UseWaitCursor = True


        clearControls()


    End Sub


    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim wStrDate As String
        Dim strText As String
        Dim cst As Constituency
        Dim ex As Exception


        Dim err As Boolean = False
        strText = Me.Text

        Try


            cst = New Constituency
            cst.GetData(AppGlobal.DB)

            ' Adds the terminal's accept place name in full-width parentheses to the title.
            Text = Me.Text + "（" + cst.GetAcceptName(AppGlobal.Terminal.AcceptPlaceCode) + "分）"

            cst = Nothing

        Catch ex
            ' Only a lost connection is reported; any other failure passes silently, and in both
            ' cases the title falls back to its original text.
            If AppGlobal.DB.IsDisconnected(ex) Then
                err = True
                ShowErrorBox(AppGlobal.User, "受付場所情報の取得中にエラーが発生しました。", ex)
            End If
            Me.Text = strText
        End Try
        ' TODAY is turned into a yyyyMMdd string and passed through GetDateIntJP for the label.
        wStrDate = GetString(TODAY.ToString("yyyyMMdd"))

        TodayLabel.Text = GetDateIntJP(wStrDate)

        ' Fills the grid with the per-state counts for this terminal's place on TODAY; picking an
        ' execute day later clears these rows.
        showData(AppGlobal.Terminal.AcceptPlaceCode, TODAY)

        UseWaitCursor = False
        Cursor = Cursors.Default
        Enabled = True

    End Sub

#End Region


    Private Sub clearControls()
        Dim i As Integer

        For i = 0 To EditPanel.Controls.Count - 1
            Try
                ' Radio buttons and check boxes are unchecked. Anything else is cast to
                ' ControlBasisTextbox and cleared. When that cast throws, a cast to
                ' ControlBasisCombobox is tried to clear its selection, and controls matching
                ' neither are skipped by the empty inner Catch.
                If TypeOf EditPanel.Controls(i) Is RadioButton Then
                    DirectCast(EditPanel.Controls(i), RadioButton).Checked = False
                ElseIf TypeOf EditPanel.Controls(i) Is CheckBox Then
                    DirectCast(EditPanel.Controls(i), CheckBox).Checked = False
                Else
                    DirectCast(EditPanel.Controls(i), ControlBasisTextbox).Text = String.Empty
                End If
            Catch ex As Exception
                Try
                    DirectCast(EditPanel.Controls(i), ControlBasisCombobox).SelectedIndex = -1
                Catch ex1 As Exception

                End Try
            End Try
        Next

        TodayLabel.Text = String.Empty
        ' Resets the view to the today mode; mSW_ReDraw is False at this point, so the
        ' CheckedChanged handler does not redraw.
        TodayRadioButton.Checked = True

    End Sub

    ''' <summary>
    ''' Fills ExecuteDayCombobox with each distinct 執行日 in ascending order, displayed through
    ''' GetDateIntJP with the date string as the item code. Returns True only when at least one day
    ''' was loaded. With no rows it shows a notice, and on a query error an error box; both leave
    ''' the list empty and return False.
    ''' </summary>
    Private Function setExecuteDaySelectList() As Boolean
        Dim strSQL As String
        Dim dtb As DataTable
        Dim i As Integer
        Dim strItem As String
        Dim strExeDay As String
        Dim ex As Exception

        ExecuteDayCombobox.Items.Clear()

        If AppGlobal.DB Is Nothing Then Return False

        If Not AppGlobal.DB.IsCreated() Then Return False

        strSQL = "SELECT DISTINCT [執行日] FROM [投票情報]"
        strSQL = strSQL + " ORDER BY [執行日] ASC ;"
        dtb = Nothing
        Try
            dtb = AppGlobal.DB.GetDataTable(strSQL)

            If dtb.Rows.Count > 0 Then
                For i = 0 To dtb.Rows.Count - 1
                    strItem = CStr(GetDate(dtb.Rows(i)("執行日")))

                    strExeDay = GetDate(dtb.Rows(i)("執行日")).ToString("yyyyMMdd")

                    ExecuteDayCombobox.Items.Add(New CodeItemString(GetDateIntJP(strExeDay), strItem))
                Next
                ' Jumps past the shared Return False to the success exit.
                GoTo jmpGood
            Else
                ShowInformationBox(Me, "投票データが１件もありません。")
                If Not dtb Is Nothing Then
                    dtb.Dispose()
                    dtb = Nothing
                End If

                ExecuteDayCombobox.Items.Clear()

                Return False
            End If


        Catch ex
            ShowErrorBox(AppGlobal.User, "投票情報の取得中にエラーが発生しました。", ex, strSQL)
            If Not dtb Is Nothing Then
                dtb.Dispose()
                dtb = Nothing
            End If

            ExecuteDayCombobox.Items.Clear()

        End Try


        Return False

jmpGood:

        ' Nothing is preselected, so SelectedIndexChanged exits without aggregating until the user
        ' picks a day.
        ExecuteDayCombobox.SelectedIndex = -1
        Return True

    End Function


    ''' <summary>
    ''' Rebuilds the grid for the chosen execute day: one row per election, four getSummaryData
    ''' passes per row, then showSummaryData. The first failing query stops the loop, later rows
    ''' keep only their names, and mSW_ReDraw stays False.
    ''' </summary>
    Private Sub ExecuteDayCombobox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExecuteDayCombobox.SelectedIndexChanged
        Dim datExeday As DateTime
        Dim datToday As DateTime
        Dim electlist() As ElectionData

        If (ExecuteDayCombobox.SelectedIndex = -1) Or ExecuteDayCombobox.Text = String.Empty Then Exit Sub

        ' Cleared first so toggles during the rebuild cannot draw from the half-filled table.
        mSW_ReDraw = False

        Enabled = False
        Cursor = Cursors.WaitCursor
        UseWaitCursor = True

        datExeday = DirectCast(ExecuteDayCombobox.SelectedItem, CodeItemString).Code

        ' Round-trips through the short date string to drop the time part, so 10:30 on a day
        ' becomes midnight of that day.
        datToday = CDate(datExeday.ToShortDateString)

        IssueListDGV.RowCount = 0

        electlist = AppGlobal.Election.GetElectionDataArray(datExeday)
        ' With no elections this is -1, so the ReDim below creates an empty election dimension.
        ' The loop then does not run, sw stays False and redraws stay disabled.
        mElectionCnt = electlist.Length - 1

        ' ReDim without Preserve gives a fresh zeroed table, which getSummaryData needs because
        ' slot 6 is accumulated onto its previous value.
        ReDim mSumTodayPlaceTBL(3, mElectionCnt, 6, 2)

        Dim sw As Boolean = False

        For i As Integer = 0 To mElectionCnt
            IssueListDGV.Rows.Add(electlist(i).Name)

            ' Patterns 0–3 fill the slices that showSummaryData picks by wKey. Pattern 0 adds the
            ' day and place filters, 1 only the day filter, 2 only the place filter, and 3
            ' neither.
            sw = getSummaryData(0, i, electlist(i).ID, datToday)
            If sw = False Then Exit For
            sw = getSummaryData(1, i, electlist(i).ID, datToday)
            If sw = False Then Exit For
            sw = getSummaryData(2, i, electlist(i).ID, datToday)
            If sw = False Then Exit For
            sw = getSummaryData(3, i, electlist(i).ID, datToday)
            If sw = False Then Exit For

        Next

        ' The grid is written only when every query succeeded.
        If sw = True Then sw = showSummaryData()

        UseWaitCursor = False
        Cursor = Cursors.Default
        Enabled = True
        mSW_ReDraw = sw

    End Sub

    ''' <summary>
    ''' Fills mSumTodayPlaceTBL(wPtn, wnameidx, …) by running 18 COUNT queries: six 受付区分 categories,
    ''' each for all rows and for 性別 1 and 2. Returns False as soon as the database is missing or a
    ''' query fails, leaving that slice partly filled.
    ''' </summary>
    Private Function getSummaryData(ByVal wPtn As Integer, ByVal wnameidx As Integer, ByVal wSID As Integer, ByVal wExeDate As DateTime) As Boolean
        Dim wWhere As String

        Dim wK0 As String
        Dim wK1 As String
        Dim wK2 As String
        Dim wK3 As String
        Dim wK4 As String
        Dim wK5 As String
        Dim wK6 As String
        Dim wK7 As String
        Dim wK8 As String

        Dim wWAdd_0 As String
        Dim wWAdd_1 As String
        Dim wWAdd_TP12 As String
        Dim wWAdd_TP14 As String
        Dim wWAdd_TP21 As String
        Dim wWAdd_TPTiDOUSI As String
        Dim wWAdd_TPOther1 As String
        Dim wSumSql As String

        Dim dt1 As DataTable

        Dim w2 As Date
        Dim wSum1 As Integer
        Dim wSum2 As Integer


        If AppGlobal.DB Is Nothing Then Return False

        If Not AppGlobal.DB.IsCreated() Then Return False


        wWhere = " SELECT  COUNT (*) AS [件数] "
        ' The LEFT JOIN keeps 投票情報 rows without a matching 選挙人台帳 row. They count in the all-rows
        ' column but not in either sex column, so a total can exceed the sum of its two sex
        ' counts.
        wWhere += " FROM   [投票情報] LEFT JOIN [選挙人台帳] "
        wWhere += " ON     [投票情報].[個人番号] = [選挙人台帳].[個人番号] "
        wWhere += " AND    [投票情報].[名簿区分] = [選挙人台帳].[名簿区分] "
        wWhere += " AND    [投票情報].[執行日]   = [選挙人台帳].[執行日] "
        ' The half-open range [wExeDate, wExeDate + 1 day) matches any time on the execute day,
        ' and rows with a 取消日時 are excluded.
        wWhere = wWhere + " WHERE  [投票情報].[執行日] >= " + GetSqlDayValue(wExeDate)
        wWhere = wWhere + " AND    [投票情報].[執行日] <  " + GetSqlDayValue(wExeDate.AddDays(1))

        wWhere = wWhere + " AND    [投票情報].[選挙ID] =  " + CStr(wSID)
        wWhere = wWhere + " AND    [投票情報].[取消日時] IS NULL  "

        '発行キー
        wK0 = String.Empty
        ' Status filter used by every category except category 1, which uses wK1 (status '2')
        ' instead.
        wK0 = wK0 + "AND  ( [投票情報].[投票状態] = '1' OR [投票情報].[投票状態] = '6' ) "


        wK1 = String.Empty
        wK1 = wK1 + " AND ([投票情報].[投票状態] = '2') "


        ' The day filters use the form's TODAY with its time stripped, not the selected execute
        ' day.
        w2 = CDate(TODAY.ToShortDateString)
        wK2 = String.Empty
        wK2 = wK2 + " AND    [投票情報].[投票日] >=  " + GetSqlDayValue(w2)
        wK2 = wK2 + " AND    [投票情報].[投票日] <  " + GetSqlDayValue(w2.AddDays(1))

        wK3 = String.Empty
        wK3 = wK3 + " AND    [投票情報].[不在交付日] >=  " + GetSqlDayValue(w2)
        wK3 = wK3 + " AND    [投票情報].[不在交付日] <  " + GetSqlDayValue(w2.AddDays(1))


        wK4 = String.Empty
        ' Both place filters compare against this terminal's accept place code.
        wK4 = wK4 + " AND    [投票情報].[投票場所] =  " + GetSqlStringValue(AppGlobal.Terminal.AcceptPlaceCode)

        wK5 = String.Empty
        wK5 = wK5 + " AND    [投票情報].[不在交付場所] =  " + GetSqlStringValue(AppGlobal.Terminal.AcceptPlaceCode)

        wK6 = String.Empty
        wK6 = wK6 + " AND    [選挙人台帳].[性別] = 1  "

        wK7 = String.Empty
        wK7 = wK7 + " AND    [選挙人台帳].[性別] = 2  "


        wK8 = String.Empty
        wK8 = wK8 + " AND    [投票情報].[受付区分] = '01'  "

        wWAdd_TPTiDOUSI = String.Empty
        wWAdd_TPTiDOUSI = wWAdd_TPTiDOUSI + " AND    [投票情報].[受付区分] = '11'  "

        wWAdd_TP12 = String.Empty
        wWAdd_TP12 = wWAdd_TP12 + " AND   [投票情報].[受付区分] = '12'  "

        wWAdd_TP14 = String.Empty
        wWAdd_TP14 = wWAdd_TP14 + " AND   [投票情報].[受付区分] = '14'  "

        wWAdd_TPOther1 = String.Empty
        wWAdd_TPOther1 = wWAdd_TPOther1 + " AND (  [投票情報].[受付区分] = '16' OR "
        wWAdd_TPOther1 = wWAdd_TPOther1 + "        [投票情報].[受付区分] = '51' OR "
        wWAdd_TPOther1 = wWAdd_TPOther1 + "        [投票情報].[受付区分] = '52' OR "
        wWAdd_TPOther1 = wWAdd_TPOther1 + "        [投票情報].[受付区分] = '53' OR "
        wWAdd_TPOther1 = wWAdd_TPOther1 + "        [投票情報].[受付区分] = '54'  ) "

        wWAdd_TP21 = String.Empty
        wWAdd_TP21 = wWAdd_TP21 + " AND    [投票情報].[受付区分] = '13'  "

        ' wSumSql applies the 投票日/投票場所 filters and serves only category 0, while wWAdd_0 applies
        ' the 不在交付日/不在交付場所 filters and serves categories 1 to 5. Pattern 3 leaves both as the bare
        ' base query.
        wSumSql = wWhere

        Select Case wPtn
            Case 0
                wSumSql = wSumSql + wK2 + wK4
            Case 1
                wSumSql = wSumSql + wK2
            Case 2
                wSumSql = wSumSql + wK4
            Case 3
        End Select

        wWAdd_0 = wWhere
        Select Case wPtn
            Case 0
                wWAdd_0 = wWAdd_0 + wK3 + wK5
            Case 1
                wWAdd_0 = wWAdd_0 + wK3
            Case 2
                wWAdd_0 = wWAdd_0 + wK5
            Case 3
        End Select

        dt1 = Nothing

        ' Each category loop runs i = 0 for all rows, 1 for 性別 = 1 and 2 for 性別 = 2. It stores the
        ' count in its category slot and adds it to slot 6.
        For i As Integer = 0 To 2

            wWAdd_1 = wSumSql + wK8 + wK0

            If i = 1 Then wWAdd_1 = wWAdd_1 + wK6
            If i = 2 Then wWAdd_1 = wWAdd_1 + wK7

            wSum1 = Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i)

            wSum2 = 0

            If (Me.GetRecordCount(wWAdd_1, wSum2) = False) Then Return False

            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 0, i) = wSum2
            '合計値を蓄積
            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i) = wSum1 + wSum2

        Next

        '--------------------------------------------
        '代理を表示 

        For i As Integer = 0 To 2
            ' Category 1 combines 受付区分 '11' with status '2' from wK1 rather than the wK0 status
            ' filter.
            wWAdd_1 = wWAdd_0 + wWAdd_TPTiDOUSI + wK1

            If i = 1 Then wWAdd_1 = wWAdd_1 + wK6
            If i = 2 Then wWAdd_1 = wWAdd_1 + wK7

            wSum1 = Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i)

            wSum2 = 0

            If (Me.GetRecordCount(wWAdd_1, wSum2) = False) Then Return False

            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 1, i) = wSum2
            '合計値を蓄積
            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i) = wSum1 + wSum2

        Next


        For i As Integer = 0 To 2
            ' Categories 2 to 5 differ only in their 受付区分 filter: '12', '14', the group '16' and
            ' '51'–'54', and '13'.
            wWAdd_1 = wWAdd_0 + wWAdd_TP12 + wK0

            If i = 1 Then wWAdd_1 = wWAdd_1 + wK6
            If i = 2 Then wWAdd_1 = wWAdd_1 + wK7

            wSum1 = Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i)

            wSum2 = 0

            If (Me.GetRecordCount(wWAdd_1, wSum2) = False) Then Return False

            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 2, i) = wSum2
            '合計値を蓄積
            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i) = wSum1 + wSum2

        Next

        For i As Integer = 0 To 2
            wWAdd_1 = wWAdd_0 + wWAdd_TP14 + wK0

            If i = 1 Then wWAdd_1 = wWAdd_1 + wK6
            If i = 2 Then wWAdd_1 = wWAdd_1 + wK7

            wSum1 = Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i)

            wSum2 = 0

            If (Me.GetRecordCount(wWAdd_1, wSum2) = False) Then Return False

            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 3, i) = wSum2
            '合計値を蓄積
            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i) = wSum1 + wSum2

        Next

        For i As Integer = 0 To 2

            wWAdd_1 = wWAdd_0 + wWAdd_TPOther1 + wK0

            If i = 1 Then wWAdd_1 = wWAdd_1 + wK6
            If i = 2 Then wWAdd_1 = wWAdd_1 + wK7

            wSum1 = Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i)

            wSum2 = 0

            If (Me.GetRecordCount(wWAdd_1, wSum2) = False) Then Return False

            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 4, i) = wSum2
            '合計値を蓄積
            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i) = wSum1 + wSum2

        Next

        For i As Integer = 0 To 2

            wWAdd_1 = wWAdd_0 + wWAdd_TP21 + wK0

            If i = 1 Then wWAdd_1 = wWAdd_1 + wK6
            If i = 2 Then wWAdd_1 = wWAdd_1 + wK7

            wSum1 = Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i)

            wSum2 = 0

            If (Me.GetRecordCount(wWAdd_1, wSum2) = False) Then Return False

            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 5, i) = wSum2
            '合計値を蓄積
            Me.mSumTodayPlaceTBL(wPtn, wnameidx, 6, i) = wSum1 + wSum2

        Next

        Return True

    End Function


    ''' <summary>
    ''' Runs a single-row COUNT query and reads its 件数 column into pRecordCount. On any failure it
    ''' shows the error with the SQL text and returns False, leaving pRecordCount as the caller set
    ''' it.
    ''' </summary>
    Private Function GetRecordCount(ByVal pSQL As String, ByRef pRecordCount As Integer) As Boolean
        Dim wDataTable As DataTable

        wDataTable = Nothing
        Try
            wDataTable = AppGlobal.DB.GetDataTable(pSQL)
            pRecordCount = GetInteger(wDataTable.Rows(0)("件数"))

            Return True

        Catch ex As Exception
            ShowErrorBox(AppGlobal.User, "投票情報の取得中にエラーが発生しました。", ex, pSQL)
            If Not wDataTable Is Nothing Then
                wDataTable.Dispose()
                wDataTable = Nothing
            End If
            Return False
        End Try

    End Function

    Private Sub AllAgencyCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllAgencyCheckBox.CheckedChanged
        Dim bol As Boolean

        ' Redraws from the stored table only; no query runs here.
        If (Me.mSW_ReDraw) Then
            bol = showSummaryData()
        End If
    End Sub

    Private Sub TodayRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TodayRadioButton.CheckedChanged
        Dim bol As Boolean

        If (Me.mSW_ReDraw) Then
            bol = showSummaryData()
        End If
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub



    ''' <summary>
    ''' 帳票印刷処理
    ''' </summary>
    ''' <param name="sender">呼び出し元のオブジェクト</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>選択した条件の帳票を印刷します。</remarks>
    Private Sub PrintButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintButton.Click
        '印刷双方向(14)
        Dim wTermStart As Date = Nothing '開始日
        Dim wFinishDay As Date = Nothing '終了日

        '条件に入力がなければはじく
        If ExecuteDayCombobox.SelectedIndex = -1 Or ExecuteDayCombobox.Text = String.Empty Then
            ShowInformationBox(Me, "執行日を選択してください。")
            ExecuteDayCombobox.Select()
            Return
        End If
        '処理を開始する。
        wFinishDay = DirectCast(ExecuteDayCombobox.SelectedItem, CodeItemString).Code
        ' The time part is dropped before comparing with each election's ExecuteDay.
        wFinishDay = CDate(wFinishDay.ToShortDateString())

        '仮に最大にしておく
        wTermStart = Date.MaxValue

        Dim Electlist() As ElectionData
        Electlist = AppGlobal.Election.GetElectionDataArray()
        ' Takes the earliest AcceptStart among elections on this execute day, ignoring unset
        ' MinValue ones; starts on day 3 and day 5 give day 3. With no match, wTermStart stays
        ' Date.MaxValue.
        For wIdx As Integer = 0 To Electlist.GetUpperBound(0)
            '執行日が該当?
            If Electlist(wIdx).ExecuteDay = wFinishDay Then
                '日付が0より多き時
                If Electlist(wIdx).AcceptStart > Date.MinValue Then
                    If Electlist(wIdx).AcceptStart < wTermStart Then
                        wTermStart = Electlist(wIdx).AcceptStart
                    End If
                End If
            End If
        Next

        FormSelector.Show_14_窓口別(wTermStart, wFinishDay, 1, TODAY, AppGlobal.Terminal.AcceptPlaceCode, Me)

    End Sub

    ''' <summary>
    ''' Writes one slice of mSumTodayPlaceTBL into the grid. TodayRadioButton selects pattern 0 or 1
    ''' and TotalRadioButton pattern 2 or 3, with AllAgencyCheckBox choosing the one without the
    ''' place filter. When neither radio button is checked, pattern 3 is used.
    ''' </summary>
    Private Function showSummaryData() As Boolean
        Dim wKey As Integer
        Dim wI As Integer
        Dim wI2 As Integer

        Dim wSex1 As String
        Dim wSex2 As String
        Dim wSex3 As String

        If (True = (Me.TodayRadioButton.Checked And Not Me.AllAgencyCheckBox.Checked)) Then
            wKey = 0
        ElseIf (True = (Me.TodayRadioButton.Checked And Me.AllAgencyCheckBox.Checked)) Then
            wKey = 1
        ElseIf (True = (Me.TotalRadioButton.Checked And Not Me.AllAgencyCheckBox.Checked)) Then
            wKey = 2
        ElseIf (True = (Me.TotalRadioButton.Checked And Me.AllAgencyCheckBox.Checked)) Then
            wKey = 3
        Else : wKey = 3
        End If

        For wI = 0 To mElectionCnt
            For wI2 = 0 To 6
                    ' Category wI2 goes to column wI2 + 1 because column 0 holds the election
                    ' name. Each cell reads total(sex 1,sex 2) with counts right-aligned to width
                    ' 5, so 11, 6 and 5 give "   11(    6,    5)".
                    wSex1 = String.Format("{0,5:####0}", mSumTodayPlaceTBL(wKey, wI, wI2, 0))
                    wSex2 = String.Format("{0,5:####0}", mSumTodayPlaceTBL(wKey, wI, wI2, 1))
                    wSex3 = String.Format("{0,5:####0}", mSumTodayPlaceTBL(wKey, wI, wI2, 2))
                    Me.IssueListDGV.Item((wI2 + 1), wI).Value = _
                        wSex1 + "(" + wSex2 + "," + wSex3 + ")"

            Next
        Next

        Return True
    End Function

#Region " プロパティ "
    ''' <summary>
    ''' Read-only views of the theme colors received by the constructor.
    ''' </summary>
    Public ReadOnly Property THEMABTNFORECOLOR() As System.Drawing.Color
        Get
            Return Me.THEMAFORECOLOR
        End Get
    End Property
    Public ReadOnly Property THEMABTNCOLOR() As System.Drawing.Color
        Get
            Return Me.THEMACOLOR
        End Get
    End Property
    Public ReadOnly Property THEMABTNFOCUSCOLOR() As System.Drawing.Color
        Get
            Return Me.THEMAFOCUSCOLOR
        End Get
    End Property
    Public ReadOnly Property FOCUSTEXTBACKCOLOR() As System.Drawing.Color
        Get
            Return Me.TEXTFOCUSBACKCOLOR
        End Get
    End Property
    Public ReadOnly Property FOCUSTEXTFORECOLOR() As System.Drawing.Color
        Get
            Return Me.TEXTFOCUSFORECOLOR
        End Get
    End Property
#End Region

#Region "性別、状態別　受付件数作表"

    '''<summary>性別別件数作表処理</summary>
    ''' <remarks>性別別件数の表示</remarks>
    Private Sub showData(ByVal pPlace As String, ByVal pDate As Date)
        Dim states As List(Of KeyValuePair(Of Byte, String))
        Dim data As DataTable
        Dim stateValue As KeyValuePair(Of Byte, String)
        Dim manCount As Integer
        Dim womanCount As Integer

        'status
        states = getStateMaster()

        ' An empty state list, including one left empty by a failed query, or a failed count query
        ' below ends the method without adding rows.
        If states.Count < 1 Then
            Exit Sub
        End If

        data = getCountData(pPlace, pDate)
        If data Is Nothing Then
            Exit Sub
        End If

        ' Each state gets a row even when it has no records, with zeros from getCountByStateSex.
        For Each stateValue In states
            manCount = getCountByStateSex(data, stateValue.Key, "1")
            womanCount = getCountByStateSex(data, stateValue.Key, "2")

            setRow(stateValue.Value, manCount, womanCount)

        Next
    End Sub

    ''' <summary>状態表名取得処理</summary>
    ''' <returns>状態マスタの状態マスタキー一覧</returns>
    ''' <remarks>状態マスタの状態名称を取得します。</remarks>
    Private Function getStateMaster() As List(Of KeyValuePair(Of Byte, String))
        Dim sql As String
        Dim tbl As DataTable
        Dim states As List(Of KeyValuePair(Of Byte, String))
        Dim ex As Exception

        states = New List(Of KeyValuePair(Of Byte, String))
        sql = "SELECT CodeI, CodeS AS StateName FROM 照合マスタ ORDER BY CodeI"
        tbl = Nothing

        Try
            tbl = AppGlobal.DB.GetDataTable(sql)
            ' ToList builds the pairs before the Finally disposes the table; on failure, the empty
            ' list created above is returned.
            states = (From row As DataRow In tbl _
                              Select _
                                New KeyValuePair(Of Byte, String)( _
                                                             row.Field(Of Byte)("CodeI"), _
                                                       row.Field(Of String)("StateName"))).ToList

        Catch ex
            ShowErrorBox(AppGlobal.User, "状態マスタの取得中にエラーが発生しました。", ex, sql)
        Finally
            If Not tbl Is Nothing Then
                tbl.Dispose()
                tbl = Nothing
            End If
        End Try

        Return states
    End Function

    ''' <summary>
    ''' Counts 署名簿情報 rows joined to 選挙人台帳 for place pPlace on the day of pDate, grouped by 照合 and
    ''' 性別. The INNER JOIN drops rows without a 選挙人台帳 match. Returns Nothing after showing an error
    ''' when the query fails.
    ''' </summary>
    Private Function getCountData(ByVal pPlace As String, ByVal pDate As Date) As DataTable
        Dim sql As String
        Dim result As DataTable
        Dim ex As Exception

        result = Nothing

        sql = "SELECT 照合, 性別, COUNT(*) AS 件数 FROM 署名簿情報 AS s"
        sql = sql & " INNER JOIN 選挙人台帳 AS d"
        sql = sql & " ON s.個人番号 = d.個人番号 AND s.名簿区分 = d.名簿区分 AND s.執行日 = d.執行日"
        sql = sql & " WHERE 受付場所 = " & AppGlobal.DB.GetSqlString(pPlace, False)

        sql = sql & " AND 署名簿受付日 >= " & AppGlobal.DB.GetSqlDayValue(pDate)
        sql = sql & " AND 署名簿受付日 < " & AppGlobal.DB.GetSqlDayValue(pDate.AddDays(1))

        sql = sql & " GROUP BY 照合, 性別"
        sql = sql & " ORDER BY 照合, 性別"

        Try
            result = AppGlobal.DB.GetDataTable(sql)

        Catch ex
            ShowErrorBox(AppGlobal.User, "受付数情報の取得中にエラーが発生しました。", ex, sql)

            If Not result Is Nothing Then
                result.Dispose()
                result = Nothing
            End If
        End Try

        Return result
    End Function

    Private Function getCountByStateSex(ByVal pData As DataTable, _
                                        ByVal pSate As Integer, _
                                        ByVal pSex As String) As Integer
        Dim result As Integer

        ' Picks the 件数 of the group matching both state and sex. The GROUP BY allows at most one
        ' match, and FirstOrDefault yields 0 when that group is absent, as for a state with no sex
        ' 2 rows.
        result = (From row As DataRow In pData _
                    Where CType(row("照合"), Integer) = pSate _
                    AndAlso CType(row("性別"), String) = pSex _
                    Select CType(row("件数"), Integer)).FirstOrDefault

        Return result
    End Function

    Private Sub setRow(ByVal pName As String, ByVal pCountMan As Integer, ByVal pCountWoman As Integer)
        Dim total As String
        Dim man As String
        Dim woman As String
        Dim values As String

        ' The total is the sum of the two sex counts, so rows with any other 性別 value are left
        ' out; 3 and 4 give "    7(    3,    4)".
        total = formatCount(pCountMan + pCountWoman)
        man = formatCount(pCountMan)
        woman = formatCount(pCountWoman)

        values = total & "(" & man & "," & woman & ")"

        ' The state name goes to column 0 and the combined text to column 1.
        Me.IssueListDGV.Rows.Add(pName, values)
    End Sub

    Private Function formatCount(ByVal pCount As Integer) As String

        ' Right-aligns to a minimum width of 5 with at least one digit, so 0 prints as four spaces
        ' and 0; wider numbers are not cut.
        Return String.Format("{0,5:####0}", pCount)
    End Function

#End Region
End Class
