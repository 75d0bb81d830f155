' Shows the voter rows handed in by a calling form in a grid, marks which voters have vote
' records, and returns the chosen DataRow through the owner's VoterDataRow property. The
' constructor does the setup in order: it clears the owner's result, copies theme colours from the
' owner, fills the grid through showData, then enables the buttons. showData runs one grouped
' query through showData_GetVoteInfo and checks each row against its result with
' showData_HasVoteInfo. Each grid row's Tag holds its source DataRow, and each cell's Tag holds a
' padded sort key that SortCompare uses instead of the display text.
Option Compare Text
Option Explicit On
Option Infer Off
Option Strict On

Public Class AcceptSelectList
    Inherits FormBasisContents

#Region "***** 定数"
    ''' <summary>
    ''' Client size passed to SetWindowSize in the constructor.
    ''' </summary>
    Private Const CLIANT_WIDTH As Integer = 900
    Private Const CLIANT_HEIGHT As Integer = 650
#End Region

#Region "***** フィールド"
    ''' <summary>
    ''' The mark and the sort code go into the 投票有無 column. The sort codes "0" and "1" put voted
    ''' rows before not-voted rows in an ascending sort, because SortCompare compares cell tags.
    ''' </summary>
    Private Const MARK_VOTED As String = "○"
    Private Const MARK_NOT_VOTED As String = ""
    Private Const SORT_CODE_VOTED As String = "0"
    Private Const SORT_CODE_NOT_VOTED As String = "1"

    '投票情報を検索する条件
    Private STATE_VOTED As String() = New String() {"6", "7", "1", "2"}

    ''' <summary>
    ''' The search results to display. The same collection is indexed by showData and by
    ''' showData_GetVoteInfo. When it is Nothing the grid stays empty.
    ''' </summary>
    Private mDataRows As DataRowCollection
    ''' <summary>この画面を呼び出したフォーム</summary>
    Private mOwner As FormBasisContents
    ''' <summary>使用中</summary>
    Private mIsFamilyCode As Boolean
    ''' <summary>使用中</summary>
    Private mIsFamilyBarCode As Boolean
    ''' <summary>
    ''' Computed once in the constructor. When it is False, the double-click, Enter and
    ''' selection-change handlers return early, so Select and PrintList stay disabled for the life
    ''' of the form.
    ''' </summary>
    Private mEnabled As Boolean
#End Region

#Region "***** コンストラクタ"
    Public Sub New( _
        ByRef datRows As DataRowCollection, _
        ByRef mstConstituency As Constituency, _
        ByRef mstSex() As CodeItemInteger, _
        ByRef frmOwner As FormBasisContents, _
        Optional ByRef isFamilyCode As Boolean = False, _
        Optional ByRef isFamilyBarCode As Boolean = False _
    )
        InitializeComponent()
        '***** ウィンドウサイズ
        Me.SetWindowSize(CLIANT_WIDTH, CLIANT_HEIGHT)

        '***** 値の移送
        mDataRows = datRows
        mOwner = frmOwner
        mIsFamilyCode = isFamilyCode
        mIsFamilyBarCode = isFamilyBarCode

        '***** 呼び出し元に結果表示
        If Me.mOwner IsNot Nothing Then
            ' Clearing the owner's result up front means the owner sees Nothing if the form closes
            ' by any route that does not write a row, such as the window's close box.
            Me.mOwner.VoterDataRow = Nothing
        End If

        '***** エラーメッセージ
        Me.InitializeErrorBox(Me, AppGlobal.System)

        '***** 色設定
        initializeColor()

        '***** マスタ読込(再読込対策)
        Me.GetMasterDataBarcode()

        '***** 検索結果
        Me.showData(mstConstituency, mstSex)

        '***** ボタン制御
        '選択ボタン
        Me.mEnabled = (Me.mOwner IsNot Nothing)
        ' Each check runs only when the previous one passed, so Count is never read on a Nothing
        ' collection. Example: an owner with zero rows gives False, and both buttons are disabled.
        If Me.mEnabled Then Me.mEnabled = (Me.mDataRows IsNot Nothing)
        If Me.mEnabled Then Me.mEnabled = (Me.mDataRows.Count > 0)
        Me.BtnSelect.Enabled = Me.mEnabled
        Me.BtnPrintList.Enabled = Me.mEnabled
        ' isUsePrintListButton returns False, so the list button stays hidden whatever mEnabled
        ' is.
        Me.BtnPrintList.Visible = Me.isUsePrintListButton
    End Sub
#End Region

#Region "***** 選挙人選択用"
    ''' <summary>呼び出し元が受付画面</summary>
    Private ReadOnly Property isOwnerAccept() As Boolean
        Get
            ' Used by initializeColor to decide where the theme colours come from.
            Return (mOwner IsNot Nothing AndAlso TypeOf mOwner Is FormBasisAccept)
        End Get
    End Property
    ''' <summary>呼び出し元が情報修正画面</summary>
    Private ReadOnly Property isOwnerMaintenance() As Boolean
        Get
            Return (mOwner IsNot Nothing AndAlso TypeOf mOwner Is 情報修正_Basis)
        End Get
    End Property

    Private ReadOnly Property isUsePrintListButton() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

#Region "***** 『キャンセル』ボタン"
    ''' <summary>
    ''' Writes Nothing back before closing, so the owner can tell that nothing was chosen.
    ''' </summary>
    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        '***** 呼び出し元に結果表示(ヌル)
        If mOwner IsNot Nothing Then mOwner.VoterDataRow = Nothing

        '***** このフォームを閉じる
        Me.Close()
    End Sub
#End Region

#Region "***** 『選択』ボタン"
    ''' <summary>『選択』ボタン
    ''' <para>・一覧で１行選択されてる時のみ有効</para>
    ''' </summary>
    Private Sub BtnSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSelect.Click
        ' The result is reset first, so a selection that fails the checks below leaves Nothing
        ' rather than an earlier row.
        If Me.mOwner IsNot Nothing Then
            Me.mOwner.VoterDataRow = Nothing
            If (
                (Me.DgvVoter.SelectedRows.Count = 1) AndAlso
                (Me.DgvVoter.SelectedRows(0).Tag IsNot Nothing) AndAlso
                (TypeOf Me.DgvVoter.SelectedRows(0).Tag Is DataRow)
            ) Then
                ' showData sets each row's Tag to the source DataRow, so the owner receives the
                ' row object from mDataRows itself.
                Me.mOwner.VoterDataRow = DirectCast(Me.DgvVoter.SelectedRows(0).Tag, DataRow)
            End If
        End If
        '***** 閉じる
        Me.Close()
    End Sub
#End Region

#Region "***** 『人数一覧』ボタン"
    ''' <summary>『人数一覧』ボタン</summary>
    Private Sub BtnPrintZok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnPrintList.Click
        ' Reads the hidden 選挙人属性 and 執行日 columns of the current row and opens the count list for
        ' that attribute and date.
        If Me.DgvVoter.CurrentRow Is Nothing Then
            Return
        End If
        '***** 人数一覧に渡す引数を取得
        Dim strZoku As String = DirectCast(Me.DgvVoter.CurrentRow.Cells.Item("COL選挙人属性").Value, String)
        ' The cell value is the text that showData wrote with AppGlobal.Format.ToJP, so ParseDate
        ' must accept that format. The 8-digit sort tag is not used here.
        Dim datTrackingDate As Date = AppGlobal.Format.ParseDate(DirectCast(Me.DgvVoter.CurrentRow.Cells.Item("COL執行日").Value, String))

        '***** 人数一覧へ移動
        FormSelector.Show_06_異動者一覧(strZoku, datTrackingDate, Me)
    End Sub
#End Region

#Region "***** フォーム処理"
    ''' <summary>
    ''' Clears the cell that showData made current, so no cell starts as current, and moves focus to
    ''' txtFocus.
    ''' </summary>
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        '***** ボタン制御
        Me.DgvVoter.CurrentCell = Nothing
        Me.txtFocus.Focus()
    End Sub
#End Region

#Region "***** DataGridView"
    ''' <summary>
    ''' Double-click acts as Select only when exactly one row is selected. BtnSelect_Click then
    ''' writes the row back and closes the form.
    ''' </summary>
    Private Sub DgvVoter_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DgvVoter.CellDoubleClick
        '*****
        If Not Me.mEnabled Then
            Return
        End If
        '*****
        If Me.DgvVoter.SelectedRows.Count = 1 Then
            Me.BtnSelect.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' Enter acts as Select under the same one-row rule as double-click.
    ''' </summary>
    Private Sub DgvVoter_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DgvVoter.KeyDown
        '*****
        If Not Me.mEnabled Then
            Return
        End If
        '*****
        If e.KeyCode = Keys.Enter Then
            If Me.DgvVoter.SelectedRows.Count = 1 Then
                Me.BtnSelect.PerformClick()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Select and PrintList are enabled only while exactly one row is selected; having no rows or
    ''' several rows selected disables both.
    ''' </summary>
    Private Sub DgvVoter_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DgvVoter.SelectionChanged
        '*****
        If Not Me.mEnabled Then
            Return
        End If
        '*****
        Dim enabledButton As Boolean = (Me.DgvVoter.SelectedRows.Count = 1)
        Me.BtnSelect.Enabled = enabledButton
        Me.BtnPrintList.Enabled = enabledButton
    End Sub
    ''' <summary>
    ''' Sorts by the cell tags that showData filled with padded keys, so numeric fields sort by
    ''' value even though they are compared as text. Example: 名簿区分 "3" and "12" become
    ''' "00000000000003" and "00000000000012", which compare correctly, whereas "12" &lt; "3" as
    ''' plain text. If either tag is missing or is not a String, Handled stays False and the grid
    ''' uses its default comparison. This happens for COL個人番号, whose tag is never set.
    ''' </summary>
    Private Sub DgvVoter_SortCompare(ByVal sender As Object, ByVal e As DataGridViewSortCompareEventArgs) Handles DgvVoter.SortCompare
        '***** 値を取得
        Dim cmp1 As Object = Me.DgvVoter.Rows(e.RowIndex1).Cells(e.Column.Index).Tag
        Dim cmp2 As Object = Me.DgvVoter.Rows(e.RowIndex2).Cells(e.Column.Index).Tag
        '***** 両方がヌルでない場合
        If (
            (cmp1 IsNot Nothing) AndAlso
            (cmp2 IsNot Nothing) AndAlso
            (TypeOf cmp1 Is String) AndAlso
            (TypeOf cmp2 Is String)
        ) Then
            e.SortResult = String.Compare(CStr(cmp1), CStr(cmp2))
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Renumbers the row headers 1..n after a sort, so the numbers follow the displayed order and
    ''' not the load order.
    ''' </summary>
    Private Sub DgvVoter_Sorted(ByVal sender As Object, ByVal e As EventArgs) Handles DgvVoter.Sorted
        For index As Integer = 0 To Me.DgvVoter.Rows.Count - 1
            Me.DgvVoter.Rows.Item(index).HeaderCell.Value = (index + 1).ToString
        Next
    End Sub
#End Region

#Region "***** 色設定"
    ''' <summary>
    ''' Takes colours from the owner according to its type. The Color locals start as Color.Empty.
    ''' If the owner is Nothing or of another type, they stay empty and the check below leaves every
    ''' colour unchanged.
    ''' </summary>
    Private Sub initializeColor()
        '*****
        Dim themaSubBackColor As Color = Nothing
        Dim themaSubForeColor As Color = Nothing
        Dim buttonBackColor As Color = Nothing
        Dim buttonForcusBackColor As Color = Nothing
        Dim buttonForeColor As Color = Nothing
        Dim buttonForcusForeColor As Color = Nothing

        '*****
        If Me.isOwnerAccept Then
            Dim form As FormBasisAccept = DirectCast(Me.mOwner, FormBasisAccept)
            Me.BackgroundImage = form.BackgroundImage

            themaSubBackColor = form.ThemaSubBackColor
            themaSubForeColor = form.ThemaSubForeColor
            buttonBackColor = form.ThemaColor
            ' For an accept-type owner, the normal and the focused button backgrounds both use
            ' ThemaColor.
            buttonForcusBackColor = form.ThemaColor
            buttonForeColor = form.ThemaForeStrongColor
            buttonForcusForeColor = form.ThemaFocusColor

        ElseIf Me.isOwnerMaintenance Then
            Dim form As 情報修正_Basis = DirectCast(Me.mOwner, 情報修正_Basis)
            ' A maintenance owner clears the background image instead of sharing one.
            Me.BackgroundImage = Nothing

            themaSubBackColor = form.TEXT_FORCUS_BACK_COLOR
            themaSubForeColor = form.TEXT_FORCUS_FORE_COLOR
            buttonBackColor = form.BUTTON_BACK_COLOR
            buttonForcusBackColor = form.BUTTON_FORCUS_BACK_COLOR
            buttonForeColor = form.BUTTON_FORE_COLOR
            buttonForcusForeColor = form.BUTTON_FORCUS_FORE_COLOR_BOLD

        End If

        ' Comparing with Nothing compares with Color.Empty. An empty sub back colour from the
        ' owner therefore skips the button colours as well as the grid colours.
        If themaSubBackColor <> Nothing Then
            '選択時の色(行)
            Me.DgvVoter.DefaultCellStyle.SelectionBackColor = themaSubBackColor
            Me.DgvVoter.DefaultCellStyle.SelectionForeColor = themaSubForeColor
            '選択時の色(ヘッダー)
            Me.DgvVoter.ColumnHeadersDefaultCellStyle.SelectionBackColor = themaSubBackColor
            Me.DgvVoter.ColumnHeadersDefaultCellStyle.SelectionForeColor = themaSubForeColor
            '選択時の色(行ヘッダー)
            Me.DgvVoter.RowHeadersDefaultCellStyle.SelectionBackColor = themaSubBackColor
            Me.DgvVoter.RowHeadersDefaultCellStyle.SelectionForeColor = themaSubForeColor
            '選択時の色(ボタン)
            setButtonColor(Me, buttonBackColor, buttonForcusBackColor, buttonForeColor, buttonForcusForeColor)
        End If
    End Sub
    ''' <summary>
    ''' Walks the control tree recursively and styles each ControlBasisButton it finds in nested
    ''' containers. It does not descend into DataGridView children. The ByRef colour parameters are
    ''' only read.
    ''' </summary>
    Private Sub setButtonColor( _
        ByVal cntParent As Control, _
        ByRef colBack As Color, _
        ByRef colBackFocus As Color, _
        ByRef colFore As Color, _
        ByRef colForeFocus As Color _
    )
        '*****
        For Each cnt As Control In cntParent.Controls
            If TypeOf cnt Is ControlBasisButton Then
                Dim cntBasis As ControlBasisButton = DirectCast(cnt, ControlBasisButton)
                cntBasis.BackColor = colBack
                cntBasis.BackFocus = colBackFocus
                cntBasis.ForeColor = colFore
                cntBasis.ForeFocusColor = colForeFocus

            ElseIf TypeOf cnt Is DataGridView Then
                '***** 除外
            Else
                setButtonColor(cnt, colBack, colBackFocus, colFore, colForeFocus)

            End If
        Next
    End Sub
#End Region

#Region "***** 一覧画面"
    ''' <summary>検索結果</summary>
    Private Sub showData(ByRef mstConstituency As Constituency, ByRef mstSex() As CodeItemInteger)
        '***** 初期化
        Me.DgvVoter.Rows.Clear()
        ' Scroll bars are off while the rows are added and are set back to Both after the header
        ' numbering.
        Me.DgvVoter.ScrollBars = ScrollBars.None
        '***** フォント
        Dim PersonalFontFamily As FontFamily = GetFontFamilyForPersonal()
        ' The personal font goes only to the name and address columns. The base font is taken from
        ' the column's own style first, then its inherited style, then a 10pt regular font of the
        ' form's family. The result of CreateFontForPersonal is applied only when it is not
        ' Nothing.
        If PersonalFontFamily IsNot Nothing Then
            Dim columnIndexes() As Integer = New Integer() _
                {Me.DgvVoter.Columns("COL漢字氏名").Index, Me.DgvVoter.Columns("COL現住所").Index}

            For index As Integer = 0 To columnIndexes.Length - 1
                Dim defaultCellStyleFont As Font = Nothing
                If Me.DgvVoter.Columns(columnIndexes(index)).HasDefaultCellStyle Then
                    defaultCellStyleFont = Me.DgvVoter.Columns(columnIndexes(index)).DefaultCellStyle.Font
                End If
                If defaultCellStyleFont Is Nothing Then
                    defaultCellStyleFont = Me.DgvVoter.Columns(columnIndexes(index)).InheritedStyle.Font
                End If
                If defaultCellStyleFont Is Nothing Then
                    defaultCellStyleFont = New Font(Me.Font.FontFamily, 10, FontStyle.Regular)
                End If
                defaultCellStyleFont = CreateFontForPersonal(PersonalFontFamily, defaultCellStyleFont)
                If defaultCellStyleFont IsNot Nothing Then
                    Me.DgvVoter.Columns(columnIndexes(index)).DefaultCellStyle.Font = defaultCellStyleFont
                End If
            Next
        End If
        '
        Me.DgvVoter.Columns("COL名簿区分").Visible = False
        ' These columns are hidden but still filled; the 選挙人属性 and 執行日 values are read by
        ' BtnPrintZok_Click.
        Me.DgvVoter.Columns("COL選挙人属性").Visible = False
        Me.DgvVoter.Columns("COL執行日").Visible = False
        Me.DgvVoter.Columns("COL投票有無").Visible = False
        '***** 検索結果
        If Me.mOwner IsNot Nothing AndAlso Me.mDataRows IsNot Nothing Then
            '***** 投票情報が有るか
            Dim datVote As DataTable = Me.showData_GetVoteInfo()

            '***** 検索結果一覧
            For indexGrid As Integer = 0 To Me.mDataRows.Count - 1

                '***** 行編集
                Dim rowCells() As String = Nothing
                Dim rowTags() As String = Nothing

                ' A row whose 名簿区分 is DBNull leaves rowCells as Nothing and is skipped entirely.
                ' The grid can therefore have fewer rows than mDataRows, and the header numbers
                ' count grid rows only.
                If (Not IsDBNull(Me.mDataRows(indexGrid)("名簿区分"))) Then
                    rowCells = New String(Me.DgvVoter.Columns.Count - 1) {}
                    rowTags = New String(rowCells.Length - 1) {}
                    Dim clm As Integer = Me.DgvVoter.Columns("COL名簿区分").Index
                    rowCells(clm) = Me.GetString(Me.mDataRows(indexGrid)("名簿区分T"))
                    ' The 14-digit zero padding makes text comparison in SortCompare match numeric
                    ' order.
                    rowTags(clm) = Me.GetString(Me.mDataRows(indexGrid)("名簿区分")).PadLeft(14, "0"c)
                End If


                If rowCells IsNot Nothing Then

                    '***** 名簿区分、名簿番号
                    Dim clm As Integer = Me.DgvVoter.Columns("COL名簿番号").Index
                    rowCells(clm) = String.Empty
                    rowTags(clm) = String.Empty
                    If Not IsDBNull(Me.mDataRows(indexGrid)("投票区コード")) Then
                        ' Builds a composite sort key. Example: 投票区コード 5, 簿冊番号 2, 頁番号 10 and 行番号 3
                        ' give "00000000000005000200100003". A DBNull part is left out, which
                        ' gives that row a shorter key.
                        rowTags(clm) = Me.GetString(Me.mDataRows(indexGrid)("投票区コード")).PadLeft(14, "0"c)
                    End If
                    If Not IsDBNull(Me.mDataRows(indexGrid)("簿冊番号")) Then
                        rowTags(clm) &= Me.GetString(Me.mDataRows(indexGrid)("簿冊番号")).PadLeft(4, "0"c)
                    End If
                    If Not IsDBNull(Me.mDataRows(indexGrid)("頁番号")) Then
                        rowTags(clm) &= Me.GetString(Me.mDataRows(indexGrid)("頁番号")).PadLeft(4, "0"c)
                    End If
                    If Not IsDBNull(Me.mDataRows(indexGrid)("行番号")) Then
                        rowTags(clm) &= Me.GetString(Me.mDataRows(indexGrid)("行番号")).PadLeft(4, "0"c)
                    End If
                    ' The display text comes from GetListNumberText and is independent of the tag
                    ' built above.
                    rowCells(clm) = Me.GetListNumberText(Me.mDataRows(indexGrid))

                    '***** 選挙人属性
                    clm = Me.DgvVoter.Columns("COL選挙人属性").Index
                    rowCells(clm) = Me.GetString(Me.mDataRows(indexGrid)("選挙人属性T"))
                    rowTags(clm) = Me.GetString(Me.mDataRows(indexGrid)("選挙人属性")).PadLeft(14, "0"c)

                    '***** 氏名
                    clm = Me.DgvVoter.Columns("COL漢字氏名").Index
                    rowCells(clm) = Me.GetString(Me.mDataRows(indexGrid)("漢字氏名"))
                    rowTags(clm) = rowCells(clm)

                    '***** 生年月日
                    clm = Me.DgvVoter.Columns("COL生年月日").Index
                    rowCells(clm) = Me.GetDateIntJP(Me.mDataRows(indexGrid)("生年月日"))
                    ' The tag is the integer date padded to 8 digits. A missing value becomes 0,
                    ' giving "00000000", which sorts first.
                    rowTags(clm) = Me.GetInteger(Me.mDataRows(indexGrid)("生年月日"), 0).ToString("00000000", AppGlobal.Format.FormatGG)

                    '***** 性別
                    clm = Me.DgvVoter.Columns("COL性別").Index
                    rowCells(clm) = String.Empty
                    If mstSex IsNot Nothing Then
                        Dim key As Integer = Me.GetInteger(Me.mDataRows(indexGrid)("性別"))

                        ' The code is looked up only when the key is above Integer.MinValue. When
                        ' it is not, or when no code matches, the cell stays empty. The tag still
                        ' uses the value with a default of 0, padded to 2 digits.
                        If key > Integer.MinValue Then
                            For index As Integer = 0 To mstSex.Length - 1
                                If mstSex(index).Code = key Then
                                    rowCells(clm) = mstSex(index).Text
                                    Exit For
                                End If
                            Next index
                        End If

                    End If
                    rowTags(clm) = Me.GetInteger(Me.mDataRows(indexGrid)("性別"), 0).ToString("00", AppGlobal.Format.FormatGG)

                    '***** 現住所
                    clm = Me.DgvVoter.Columns("COL現住所").Index
                    Dim strAddres1 As String = Me.GetString(Me.mDataRows(indexGrid)("現住所１"))
                    Dim strAddres2 As String = Me.GetString(Me.mDataRows(indexGrid)("現住所２"))
                    strAddres1 = strAddres1.Trim
                    strAddres2 = strAddres2.Trim
                    ' The two parts are joined with a full-width space only when both are
                    ' non-empty after trimming. Example: "A" and "" give "A", and "" and "B" give
                    ' "B".
                    If (strAddres1.Length > 0) And (strAddres2.Length > 0) Then
                        rowCells(clm) = strAddres1 & "　" & strAddres2
                    ElseIf strAddres1.Length > 0 Then
                        rowCells(clm) = strAddres1
                    Else
                        rowCells(clm) = strAddres2
                    End If
                    rowTags(clm) = rowCells(clm)

                    '***** 宛名番号
                    clm = Me.DgvVoter.Columns("COL個人番号").Index
                    rowCells(clm) = Me.GetString(Me.mDataRows(indexGrid)("個人番号"))
                    ' Pads the number to PlacePersonNumber digits for display. Example: "123" with
                    ' a width of 6 becomes "000123". Longer numbers are left as they are.
                    If rowCells(clm).Length < AppGlobal.System.PlacePersonNumber Then
                        rowCells(clm) = rowCells(clm).PadLeft(AppGlobal.System.PlacePersonNumber, "0"c)
                    End If

                    '***** 執行日
                    clm = Me.DgvVoter.Columns("COL執行日").Index
                    ' The display text is in Japanese date format. The tag is the integer date
                    ' padded to 8 digits, so it sorts chronologically.
                    rowCells(clm) = AppGlobal.Format.ToJP(Me.GetDate(Me.mDataRows(indexGrid)("執行日")))
                    rowTags(clm) = Me.GetInteger(Me.mDataRows(indexGrid)("執行日"), 0).ToString("00000000", AppGlobal.Format.FormatGG)

                    '***** 投票あり？
                    clm = Me.DgvVoter.Columns("COL投票有無").Index
                    ' The mark is set when the grouped vote query has a count above zero for this
                    ' voter's number, 名簿区分 and 執行日.
                    If Me.showData_HasVoteInfo(Me.mDataRows(indexGrid), datVote) Then
                        rowCells(clm) = MARK_VOTED
                        rowTags(clm) = SORT_CODE_VOTED
                    Else
                        rowCells(clm) = MARK_NOT_VOTED
                        rowTags(clm) = SORT_CODE_NOT_VOTED
                    End If

                    '***** 表示
                    Me.DgvVoter.Rows.Add(DirectCast(rowCells, Object()))

                    ' The row Tag holds the source DataRow that BtnSelect_Click hands to the
                    ' owner.
                    Me.DgvVoter.Rows(Me.DgvVoter.Rows.Count - 1).Tag = Me.mDataRows(indexGrid)

                    ' Copies the sort keys into the cell tags. Any column without an assigned key
                    ' gets Nothing and falls back to default sorting.
                    For tags As Integer = 0 To Me.DgvVoter.Columns.Count - 1
                        Me.DgvVoter.Rows(Me.DgvVoter.Rows.Count - 1).Cells(tags).Tag = rowTags(tags)
                    Next
                End If

            Next

        End If

        '***** 行番号
        For row As Integer = 0 To Me.DgvVoter.Rows.Count - 1
            ' Numbers the row headers in load order; DgvVoter_Sorted redoes this after each sort.
            Me.DgvVoter.Rows(row).HeaderCell.Value = (row + 1).ToString
        Next

        '***** UI制御
        Me.DgvVoter.ScrollBars = ScrollBars.Both
        ' Makes the first visible column of row 0 current, because a hidden column cannot hold the
        ' current cell.
        If Me.DgvVoter.Rows.Count > 0 Then
            '現在行
            For indexClm As Integer = 0 To Me.DgvVoter.ColumnCount - 1
                If Me.DgvVoter.Columns.Item(indexClm).Visible Then
                    Me.DgvVoter.CurrentCell = Me.DgvVoter(indexClm, 0)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>検索結果の投票情報を取得する</summary>
    ''' <returns>各選挙人の投票情報件数</returns>
    Private Function showData_GetVoteInfo() As DataTable
        '***** 検索結果が有るときに、各選挙人の投票情報を取得
        Dim datVote As DataTable = Nothing
        ' Builds a single grouped query. It counts records that have no 取消日時 and whose 投票状態 is in
        ' STATE_VOTED, limited by one OR'd condition per displayed voter on number, 名簿区分 and 執行日,
        ' and grouped by those three fields. The result is Nothing when there is no DB.
        If AppGlobal.DB IsNot Nothing Then
            Dim sql As String = _
                "SELECT [個人番号],[名簿区分],[執行日],Count(*)AS[投票情報件数] FROM [投票情報] WHERE [取消日時] IS NULL"
            '投票状態
            sql &= " AND [投票状態]IN('" & String.Join("','", Me.STATE_VOTED) & "')"
            sql &= " AND("
            For index As Integer = 0 To Me.mDataRows.Count - 1
                If index > 0 Then
                    sql &= " OR "
                End If
                ' The number goes in as an integer literal. 名簿区分 and 執行日 go through
                ' GetSqlStringValue and GetSqlDayValue, the same helpers that showData_HasVoteInfo
                ' uses for its filter.
                sql &= "([個人番号]=" & Me.GetInteger(Me.mDataRows(index)("個人番号")).ToString
                sql &= " AND [名簿区分]=" & Me.GetSqlStringValue(Me.GetString(Me.mDataRows(index)("名簿区分")))
                sql &= " AND [執行日]=" & Me.GetSqlDayValue(Me.GetDate(Me.mDataRows(index)("執行日")))
                sql &= ")"
            Next
            sql &= ")"
            sql &= " GROUP BY [個人番号],[名簿区分],[執行日]"
            sql &= " ORDER BY [個人番号]ASC,[名簿区分]ASC,[執行日]ASC;"

            ' A failed query gives Nothing, which showData_HasVoteInfo treats as no votes, so
            ' every row is left unmarked.
            Try
                datVote = AppGlobal.DB.GetDataTable(sql)
            Catch ex As Exception
                datVote = Nothing
            End Try
        End If
        Return datVote
    End Function
    ''' <summary>指定選挙人の投票情報があるか否かを返す</summary>
    ''' <param name="datTarget">選挙人情報レコード</param>
    ''' <param name="datVote">選挙人の投票情報</param>
    ''' <returns>ある場合Ｔ／ない場合Ｆ</returns>
    Private Function showData_HasVoteInfo(ByRef datTarget As DataRow, ByRef datVote As DataTable) As Boolean
        '***** 投票情報無し確定条件
        If datVote Is Nothing Then Return False
        ' With no vote table, or an empty one, no voter can be marked, so the filter is skipped.
        If datVote.Rows.Count < 1 Then Return False

        '***** 投票情報があるかチェック
        Dim strSelect As String
        ' The filter is built with the same helpers as the SQL condition, so it selects this
        ' voter's group row from the query result.
        strSelect = _
            "[個人番号]=" & Me.GetInteger(datTarget("個人番号")).ToString & _
            " AND [名簿区分]=" & Me.GetSqlStringValue(Me.GetString(datTarget("名簿区分"))) & _
            " AND [執行日]=" & Me.GetSqlDayValue(Me.GetDate(datTarget("執行日")))

        '***** 検索条件で投票情報を検索
        showData_HasVoteInfo = False
        Try
            Dim rowsVotedInfos As DataRow() = datVote.Select(strSelect)
            If rowsVotedInfos IsNot Nothing Then
                If rowsVotedInfos.Length > 0 Then
                    ' GROUP BY leaves at most one row per number, 名簿区分 and 執行日, so the first match
                    ' holds the whole count.
                    Dim voteCount As Integer = Me.GetInteger(rowsVotedInfos(0)("投票情報件数"))
                    If voteCount > 0 Then
                        showData_HasVoteInfo = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' A filter error counts as not voted, so the row is left unmarked rather than failing
            ' the whole list.
            showData_HasVoteInfo = False
        End Try
    End Function
#End Region

End Class
