' Lists voters who have a record in 選挙人属性管理情報 for one chosen attribute, and opens an edit dialog
' for a selected or new record. BtnSearch_Click turns the combo box, radio buttons and check boxes
' into a WHERE and ORDER BY fragment. GetSearchSql and GetSearchSqlRestrict wrap that fragment in
' the full query. The result is stored in mVoter, passed to SearchVoterRefineWard, and then drawn
' into DgvVoter by showData. BtnSelect_Click and BtnNew_Click open 情報修正_選挙人属性管理修正 modally and then
' search again, so the list stays current. Option Compare Text makes string comparisons in this
' file, such as the empty-string checks, case-insensitive.
Option Compare Text

Imports System.Text.RegularExpressions

Public Class 情報修正_選挙人属性管理一覧

    '********************************************************************************
    '　選挙人情報管理一覧　情報修正_選挙人属性管理一覧.vb
    '
    '　機能：対象の有権者を選択する一覧を表示
    '--------------------------------------------------------------------------------
    ' 
    '********************************************************************************

    'FORM
    Const CLIANT_WIDTH As Integer = 900
    ''' <summary>
    ''' Client-area size passed to SetWindowSize in the constructor, so the form always opens at 900
    ''' by 650.
    ''' </summary>
    Const CLIANT_HEIGHT As Integer = 650

#Region " 変数 "

    ''' <summary>
    ''' Rows supplied by the caller; in this file they are used only to decide mEnabled.
    ''' </summary>
    Private mDataRows As DataRowCollection
    ''' <summary>
    ''' The owner's type selects the colour theme in initializeColor, and its VoterDataRow is reset
    ''' to Nothing on construction and on cancel.
    ''' </summary>
    Private mOwner As FormBasisContents

    ''' <summary>
    ''' True only when there is an owner and the caller's rows are non-null with at least one row;
    ''' it gates the Enter key in DgvVoter_KeyDown.
    ''' </summary>
    Private mEnabled As Boolean

    ''' <summary>
    ''' Sex code master used by showData to turn the numeric 性別 code into text; while Nothing, that
    ''' column stays empty.
    ''' </summary>
    Private wmst性別() As CodeItemInteger
    ''' <summary>
    ''' Constituency master handed to the edit dialog and to SearchVoterRefineWard, and used to
    ''' zero-pad 投票区コード in showData.
    ''' </summary>
    Private wmstConstituency As Constituency
    ''' <summary>
    ''' Result table of the latest search; BtnSelect_Click reads the row at the grid's current row
    ''' index from it.
    ''' </summary>
    Private mVoter As DataTable = Nothing

#End Region

#Region " イニシャライズ "

    Public Sub New(ByRef datRows As DataRowCollection, ByRef mstConstituency As Constituency, ByRef mstSex() As CodeItemInteger, ByRef frmOwner As FormBasisContents, Optional ByRef isFamilyCode As Boolean = False, Optional ByRef isFamilyBarCode As Boolean = False)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        InitializeErrorBox(Me, AppGlobal.System)

        'サイズ固定
        Me.SetWindowSize(CLIANT_WIDTH, CLIANT_HEIGHT)

        'オーナー、セットアップ情報、選挙人一覧取得
        mDataRows = datRows
        ' The owner is the form that the caller passes, or the default instance of
        ' 情報修正_個人情報修正 when the caller passes none. Its VoterDataRow is cleared at once so it
        ' never holds a row from an earlier selection.
        mOwner = If(frmOwner, My.Forms.情報修正_個人情報修正)
        If mOwner IsNot Nothing Then
            mOwner.VoterDataRow = Nothing
        End If

        '色
        initializeColor()
        ' initializeColor runs just above, after mOwner is assigned, because it reads the owner's
        ' type; a null master argument leaves the matching field as Nothing.
        If mstSex IsNot Nothing Then
            wmst性別 = mstSex
        End If
        If mstConstituency IsNot Nothing Then
            wmstConstituency = mstConstituency
        End If

        'マスターの値を取得
        GetMasterDataBarcode()

        '初期選択
        CmbAttribute.SelectedIndex = 0

        'キーイベントは呼び出し元がない場合は無効
        mEnabled = (mOwner IsNot Nothing)
        ' The checks are split so that mDataRows.Count is read only once mDataRows is known to be
        ' non-null; for example, an owner with zero rows gives False, and Enter in the grid then
        ' does nothing.
        If mEnabled Then
            mEnabled = (mDataRows IsNot Nothing)
        End If
        If mEnabled Then
            mEnabled = (mDataRows.Count > 0)
        End If

        '選択ボタンは最初は無効
        BtnSelect.Enabled = False

        '名簿順初期選択
        RdoSort1.Checked = True

        '抽出条件初期選択
        RdoWhere1.Checked = True

    End Sub

#End Region

#Region " プロパティ "

    Private ReadOnly Property isOwnerAccept() As Boolean
        Get
            ' Drives the first branch of initializeColor, which takes the background image and
            ' theme colours from a FormBasisAccept owner.
            Return (mOwner IsNot Nothing) AndAlso (TypeOf (mOwner) Is FormBasisAccept)
        End Get
    End Property
    Private ReadOnly Property isOwnerMaintenance() As Boolean
        Get
            ' Drives the second branch of initializeColor, which uses the fixed colour properties
            ' of a 情報修正_Basis owner.
            Return (mOwner IsNot Nothing) AndAlso (TypeOf (mOwner) Is 情報修正_Basis)
        End Get
    End Property

#End Region


#Region " クリックイベント "

    '*******************************************************************************
    '　中断（閉じる）クリック
    '　機能：変数をクリア
    '　引数：なし
    '　戻値：なし
    '*******************************************************************************
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click

        'オーナーフォームに値を返す
        If mOwner IsNot Nothing Then
            ' Clearing the row before closing lets the caller tell a cancel apart from a
            ' selection.
            mOwner.VoterDataRow = Nothing
        End If

        '一覧を閉じる（呼び出し元でチェック）
        Me.Close()

    End Sub

    '*******************************************************************************
    '　選択クリック
    '　機能：選択された有権者の修正画面を起動
    '　引数：なし
    '　戻値：なし
    '*******************************************************************************
    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click

        '選択された有権者を選挙人属性管理修正に送る
        Dim voterAttribute As New 情報修正_選挙人属性管理修正(
            wmstConstituency, mVoter.Rows(DgvVoter.CurrentRow.Index), False, 0)
        ' The row handed over is looked up in mVoter by the grid's current row index, so it
        ' depends on grid rows and mVoter rows being in the same order; False and 0 open an
        ' existing record, while BtnNew_Click passes True and an attribute code with no row.
        voterAttribute.ShowDialog(Me)

        '再表示
        Me.Enabled = True
        voterAttribute.Dispose()
        ' Searching again with the unchanged conditions shows edits made in the dialog; showData
        ' clears the grid, so the earlier current row is not kept.
        BtnSearch.PerformClick()

    End Sub

    ''' <summary>
    ''' Builds only the extra conditions and the sort order; every piece starts with "AND " because
    ''' GetSearchSql already ends its WHERE clause with a fixed condition.
    ''' </summary>
    Private Sub BtnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSearch.Click

        'SQL
        Dim strWhere As String = String.Empty
        Dim strOrder As String = String.Empty
        Dim strSQL As String

        '入力チェック
        If CmbAttribute.SelectedIndex < 0 Then
            Me.ShowErrorBox(AppGlobal.User, "選挙人属性を選択してください。")
            CmbAttribute.Focus()
            Return
        End If

        '選挙人属性
        strWhere = "AND "
        ' Maps the combo index to the stored attribute code: 0→3, 1→4, 2→2, 3→5. For example,
        ' index 2 yields "AND m7.[選挙人属性] = 2 ". An index above 3 would leave Integer.MinValue in
        ' the condition.
        Dim value As Integer = Integer.MinValue
        Select Case CmbAttribute.SelectedIndex
            Case 0 '在宅
                value = 3
            Case 1 '在宅代理
                value = 4
            Case 2 '船員
                value = 2
            Case 3 '南極
                value = 5
        End Select
        strWhere &= "m7.[選挙人属性] = " & value & " "

        '抽出条件
        If RdoWhere1.Checked = True Then '有効者
            ' Valid entries include those expiring today (>=), and expired ones are strictly
            ' before today; the date is written as an unquoted number through ToGG with yyyyMMdd.
            ' When neither radio button is checked, no expiry condition is added.
            strWhere &= "AND (m7.[有効期限] >= " & AppGlobal.Format.ToGG(Today, "yyyyMMdd") & ") "
        End If
        If RdoWhere2.Checked = True Then '失効者
            strWhere &= "AND (m7.[有効期限] < " & AppGlobal.Format.ToGG(Today, "yyyyMMdd") & ") "
        End If

        '代理記載人は片方がチェックされていない場合
        Dim wWhere As String = ""
        ' Traced cases: only ChkDairi1 gives "AND ((name<>'') ) "; both give "AND ((name<>'') OR
        ' (name='')) ", which accepts every row; only ChkDairi2 gives "AND ((name='')) "; neither
        ' adds nothing. ISNULL makes a NULL proxy name count as empty.
        If ChkDairi1.Checked = True Then
            wWhere = "AND ((ISNULL(m7.[代理人氏名],'') <> '') "
        End If
        If ChkDairi2.Checked = True Then
            If wWhere <> "" Then
                wWhere &= "OR (ISNULL(m7.[代理人氏名],'') = '')) "
            Else
                wWhere = "AND ((ISNULL(m7.[代理人氏名],'') = '')) "
            End If
        ElseIf wWhere <> "" Then
            wWhere &= ") "
        End If
        strWhere &= wWhere

        '並び順
        If RdoSort1.Checked = True Then '宛名番号
            ' The bracketed column names separate each name from ASC, so the missing spaces do not
            ' break the SQL.
            strOrder = "d.[個人番号]ASC "
        ElseIf RdoSort2.Checked = True Then '名簿番号
            strOrder = "d.[投票区コード]ASC,d.[簿冊番号]ASC,d.[頁番号]ASC,d.[行番号]ASC "
        ElseIf RdoSort3.Checked = True Then 'カナ氏名
            strOrder = "d.[カナ氏名]ASC "
        End If

        '選挙人台帳一覧
        Me.Enabled = False
        ' The form is disabled and shows a wait cursor while the query runs; both are restored
        ' after the Try because both Catch blocks handle the error instead of rethrowing it.
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        strSQL = Me.GetSearchSql(strWhere, strOrder)
        Dim blnExtracted As Boolean = True
        ' Both exception kinds are shown together with the SQL text; blnExtracted then becomes
        ' False, so the grid is cleared rather than redrawn.
        Try
            mVoter = AppGlobal.DB.GetDataTable(strSQL)
            ' The row count is checked after SearchVoterRefineWard, so the "no match" message
            ' reflects the table as that call leaves it.
            SearchVoterRefineWard(wmstConstituency, mVoter)
            If mVoter.Rows.Count < 1 Then
                Me.ShowErrorBox(AppGlobal.User, "指定された条件に一致する有権者は登録されていません。")
                blnExtracted = False
            End If
        Catch exError As MessageDialogErrorException
            Me.ShowErrorBox(AppGlobal.User, "有権者の検索中にエラーが発生しました。", exError, strSQL)
            blnExtracted = False
        Catch exError As Exception
            Me.ShowErrorBox(AppGlobal.User, "検索中にエラーが発生しました。", exError, strSQL)
            blnExtracted = False
        End Try
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

        ' On failure mVoter keeps its earlier table if GetDataTable threw, or the empty result
        ' otherwise, while the grid is emptied either way.
        If blnExtracted = True Then
            showData(mVoter.Rows, wmstConstituency, wmst性別)
        Else
            DgvVoter.Rows.Clear()
            CmbAttribute.Focus()
        End If

    End Sub

    '*******************************************************************************
    '　新規クリック
    '　機能：選択された選挙人属性で新規登録画面を起動
    '　引数：なし
    '　戻値：なし
    '*******************************************************************************
    Private Sub BtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.Click
        If CmbAttribute.SelectedIndex < 0 Then
            Me.ShowErrorBox(AppGlobal.User, "選挙人属性を選択してください。")
            CmbAttribute.Focus()
            Return
        End If

        ' Uses the same index-to-code mapping as BtnSearch_Click; both Select Case blocks must be
        ' changed together.
        Dim value As Integer = Integer.MinValue

        Select Case CmbAttribute.SelectedIndex
            Case 0 '在宅
                value = 3
            Case 1 '在宅代理
                value = 4
            Case 2 '船員
                value = 2
            Case 3 '南極
                value = 5
        End Select
        '選挙人属性管理修正を新規で起動
        Dim voterAttribute As New 情報修正_選挙人属性管理修正(
            wmstConstituency, Nothing, True, value)
        ' New mode: no data row, True, and the attribute code, so the dialog starts a blank record
        ' of the chosen attribute.
        voterAttribute.ShowDialog(Me)

        '再表示
        Me.Enabled = True
        voterAttribute.Dispose()
        ' Searching again after the dialog closes makes a newly added record appear if it matches
        ' the current filters.
        BtnSearch.PerformClick()

    End Sub
#End Region

#Region " キーイベント "

    '********************************************************************************
    '　一覧ダブルクリック
    '　機能：個人情報選択画面を呼び出す
    '　引数：なし
    '　戻値：なし
    '********************************************************************************
    Private Sub DgvVoter_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgvVoter.DoubleClick

        '選択された場合のみ
        If DgvVoter.SelectedRows.Count = 1 Then
            ' Double-click goes through BtnSelect.PerformClick, which raises Click only while the
            ' button is enabled; unlike Enter, it is not gated by mEnabled.
            BtnSelect.PerformClick()
        End If

    End Sub

    '********************************************************************************
    '　一覧キーダウン
    '　機能：Enterキーでデータを選択
    '　引数：なし
    '　戻値：なし
    '********************************************************************************
    Private Sub DgvVoter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DgvVoter.KeyDown

        'キーイベント無効
        If mEnabled = False Then
            ' Without an owner or caller rows, Enter is ignored; the grid keeps its default Enter
            ' behaviour.
            Return
        End If
        'Enter
        If e.KeyCode = Keys.Enter Then
            If DgvVoter.SelectedRows.Count = 1 Then
                BtnSelect.PerformClick()
            End If
        End If

    End Sub

    '********************************************************************************
    '　一覧選択行変更
    '　機能：選択ボタンの有効/無効を切り替える
    '　引数：なし
    '　戻値：なし
    '********************************************************************************
    Private Sub DgvVoter_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgvVoter.SelectionChanged

        ' Exactly one selected row enables selection; after the grid is cleared the count is zero
        ' and the button is disabled.
        Dim enabled As Boolean = (DgvVoter.SelectedRows.Count = 1)
        BtnSelect.Enabled = enabled

    End Sub

#End Region

#Region " デザイン "

    Private Sub initializeColor()
        ' Each colour starts as Color.Empty, and an owner of neither type leaves them all empty.
        Dim Top_TextFocusBacks As Color = Nothing
        Dim Top_TextFocusFore As Color = Nothing
        Dim Top_ButtonBack As Color = Nothing
        Dim Top_ButtonBackFocus As Color = Nothing
        Dim Top_ButtonFore As Color = Nothing
        Dim Top_ButtonForeFocus As Color = Nothing

        If isOwnerAccept = True Then
            '選挙受付機

            Dim owner As FormBasisAccept = CType(mOwner, FormBasisAccept)
            ' The 選挙受付機 owner lends its background image; the maintenance branch removes the image
            ' instead.
            Me.BackgroundImage = owner.BackgroundImage
            Top_TextFocusBacks = owner.ThemaSubBackColor
            Top_TextFocusFore = owner.ThemaSubForeColor
            Top_ButtonBack = owner.ThemaColor
            Top_ButtonBackFocus = owner.ThemaColor
            Top_ButtonFore = owner.ThemaForeStrongColor
            Top_ButtonForeFocus = owner.ThemaFocusColor

        ElseIf isOwnerMaintenance = True Then

            Dim owner As 情報修正_Basis = CType(mOwner, 情報修正_Basis)
            Me.BackgroundImage = Nothing
            Top_TextFocusBacks = owner.TEXT_FORCUS_BACK_COLOR
            Top_TextFocusFore = owner.TEXT_FORCUS_FORE_COLOR
            Top_ButtonBack = owner.BUTTON_BACK_COLOR
            Top_ButtonBackFocus = owner.BUTTON_FORCUS_BACK_COLOR
            Top_ButtonFore = owner.BUTTON_FORE_COLOR
            Top_ButtonForeFocus = owner.BUTTON_FORCUS_FORE_COLOR_BOLD

        End If

        ' Compared with Nothing, meaning Color.Empty: when no branch matched, or the owner's text
        ' focus colour is empty, the grid and buttons keep their designer colours.
        If Top_TextFocusBacks <> Nothing Then
            DgvVoter.DefaultCellStyle.SelectionBackColor = Top_TextFocusBacks
            DgvVoter.DefaultCellStyle.SelectionForeColor = Top_TextFocusFore
            DgvVoter.ColumnHeadersDefaultCellStyle.SelectionBackColor = Top_TextFocusBacks
            DgvVoter.ColumnHeadersDefaultCellStyle.SelectionForeColor = Top_TextFocusFore
            DgvVoter.RowHeadersDefaultCellStyle.SelectionBackColor = Top_TextFocusBacks
            DgvVoter.RowHeadersDefaultCellStyle.SelectionForeColor = Top_TextFocusFore
            setButtonColor(Me, Top_ButtonBack, Top_ButtonBackFocus, Top_ButtonFore, Top_ButtonForeFocus)
        End If

    End Sub
    ''' <summary>
    ''' Walks the control tree recursively and recolours every ControlBasisButton; the colours are
    ''' only read, not changed, even though they are passed ByRef.
    ''' </summary>
    Private Sub setButtonColor(ByVal cntParent As Control, ByRef colBack As Color, ByRef colBackFocus As Color, ByRef colFore As Color, ByRef colForeFocus As Color)
        For Each cnt As Control In cntParent.Controls
            If TypeOf (cnt) Is ControlBasisButton Then
                Dim btn As ControlBasisButton = CType(cnt, ControlBasisButton)
                btn.BackColor = colBack
                btn.BackFocus = colBackFocus
                btn.ForeColor = colFore
                btn.ForeFocusColor = colForeFocus
            ElseIf TypeOf (cnt) Is DataGridView Then

            Else
                ' DataGridView children are skipped; any other container is searched for nested
                ' buttons.
                setButtonColor(cnt, colBack, colBackFocus, colFore, colForeFocus)
            End If
        Next
    End Sub

#End Region

#Region " 表示 "

    '*******************************************************************************
    '　表示
    '　機能：一覧の表示
    '　引数：data,setupInformation
    '　戻値：なし
    '*******************************************************************************
    Private Sub showData(ByRef mDataRows As DataRowCollection, ByRef mstConstituency As Constituency, ByRef mstSex() As CodeItemInteger)
        '一覧初期化
        DgvVoter.Rows.Clear()
        ' Scroll bars are hidden while rows are added and restored after numbering.
        DgvVoter.ScrollBars = ScrollBars.None

        '読定外字フォント変更処理
        Dim fTase As FontFamily
        Dim MyFont As Font
        ' When a personal font family is available, a 10-point regular font from it is applied to
        ' the kanji name and address columns.
        If GetFontFamilyForPersonal() IsNot Nothing Then
            fTase = GetFontFamilyForPersonal()
            If fTase IsNot Nothing Then
                MyFont = New Font(fTase, 10, FontStyle.Regular)
                DgvVoter.Columns(DgvVoter.Columns("COL漢字氏名").Index).DefaultCellStyle.Font = MyFont
                DgvVoter.Columns(DgvVoter.Columns("COL現住所").Index).DefaultCellStyle.Font = MyFont
            End If
        End If

        ' オーナーとデータがあればセットする
        If mOwner IsNot Nothing And mDataRows IsNot Nothing Then

            '一時変数
            Dim i As Integer
            ' Within showData, mDataRows is the parameter (the search result), not the field of
            ' the same name.
            Dim data() As String
            Dim work As String
            Dim work2 As String

            '抽出データ
            Dim flg簿冊簿冊 As Boolean
            Dim vIntegerHinsyu As Integer
            Dim ixNumber As Integer
            Dim ixCode As Integer
            Dim ixSex As Integer
            Dim ix_column As Integer

            'データを行追加
            For i = 0 To mDataRows.Count - 1

                '個人データがない場合は処理しない
                data = Nothing

                '行を作成する
                If IsDBNull(mDataRows(i).Item("名簿区分")) = False Then
                    ' A row whose 名簿区分 is DBNull is skipped; otherwise the array is sized to the
                    ' grid's column count, and each value goes to the index of its named column.
                    ReDim data(DgvVoter.Columns.Count - 1)
                    data(DgvVoter.Columns("COL名簿区分").Index) = Me.GetString(mDataRows(i)("名簿区分T"))
                End If
                If data IsNot Nothing Then
                    '名簿番号
                    flg簿冊簿冊 = False
                    ' Parts that are present are joined with "-". For example, 投票区コード "5" with
                    ' DigitCodePolls 3 becomes "005"; then 簿冊番号, 頁番号 and 行番号 are each appended as
                    ' formatted by appliBarCodeFormat with kinds 1, 2 and 3.
                    ixNumber = DgvVoter.Columns("COL名簿番号").Index
                    data(ixNumber) = String.Empty
                    If Not IsDBNull(mDataRows(i).Item("投票区コード")) Then
                        '投票区コード
                        data(ixNumber) = Me.GetString(mDataRows(i).Item("投票区コード"))
                        If mstConstituency IsNot Nothing Then
                            data(ixNumber) = data(ixNumber).PadLeft(mstConstituency.DigitCodePolls, "0"c)
                        End If
                        flg簿冊簿冊 = True
                    End If
                    If Not IsDBNull(mDataRows(i).Item("簿冊番号")) Then
                        '簿冊番号
                        If flg簿冊簿冊 = True Then
                            data(ixNumber) &= "-"
                        End If
                        data(ixNumber) &= Me.appliBarCodeFormat(Me.GetString(mDataRows(i).Item("簿冊番号")), 1)
                        flg簿冊簿冊 = True
                    End If
                    If Not IsDBNull(mDataRows(i).Item("頁番号")) Then
                        '頁番号
                        If flg簿冊簿冊 = True Then
                            data(ixNumber) &= "-"
                        End If
                        data(ixNumber) &= Me.appliBarCodeFormat(Me.GetString(mDataRows(i).Item("頁番号")), 2)
                        flg簿冊簿冊 = True
                    End If
                    If Not IsDBNull(mDataRows(i).Item("行番号")) Then
                        '行番号
                        If flg簿冊簿冊 = True Then
                            data(ixNumber) &= "-"
                        End If
                        data(ixNumber) &= Me.appliBarCodeFormat(Me.GetString(mDataRows(i).Item("行番号")), 3)
                    End If
                    data(DgvVoter.Columns("COL選挙人属性").Index) = Me.GetString(mDataRows(i)("選挙人属性T"))
                    data(DgvVoter.Columns("COL漢字氏名").Index) = Me.GetString(mDataRows(i)("漢字氏名"))
                    data(DgvVoter.Columns("COL生年月日").Index) = Me.GetDateIntJP(mDataRows(i)("生年月日"))
                    '性別
                    ixSex = DgvVoter.Columns("COL性別").Index
                    data(ixSex) = String.Empty
                    If mstSex IsNot Nothing Then
                        ' Integer.MinValue from GetInteger is treated as no value; otherwise the
                        ' first master entry with an equal Code supplies the text, and no match
                        ' leaves the cell empty.
                        vIntegerHinsyu = Me.GetInteger(mDataRows(i)("性別"))
                        If vIntegerHinsyu > Integer.MinValue Then
                            For ixCode = 0 To mstSex.Length - 1
                                If mstSex(ixCode).Code = vIntegerHinsyu Then
                                    data(ixSex) = mstSex(ixCode).Text
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    data(DgvVoter.Columns("COL交付日").Index) = Me.GetDateIntJP(mDataRows(i)("交付年月日"))
                    data(DgvVoter.Columns("COL有効期限").Index) = Me.GetDateIntJP(mDataRows(i)("有効期限"))
                    data(DgvVoter.Columns("COLカナ氏名").Index) = Me.GetString(mDataRows(i)("カナ氏名"))
                    ix_column = DgvVoter.Columns("COL現住所").Index
                    work = Me.GetString(mDataRows(i)("現住所１")).Trim
                    work2 = Me.GetString(mDataRows(i)("現住所２")).Trim
                    ' Both address parts are trimmed; when both are present they are joined by a
                    ' full-width space, otherwise whichever one is present is used.
                    If (work.Length > 0) And (work2.Length > 0) Then
                        data(ix_column) = work & "　" & work2
                    ElseIf work.Length > 0 Then
                        data(ix_column) = work
                    Else
                        data(ix_column) = work2
                    End If

                    '宛名番号
                    ixNumber = DgvVoter.Columns("COL個人番号").Index
                    data(ixNumber) = Me.GetString(mDataRows(i)("個人番号"))
                    ' Shorter numbers are zero-padded to PlacePersonNumber digits, e.g. "123" with
                    ' 6 becomes "000123"; longer ones are left as they are.
                    If data(ixNumber).Length < AppGlobal.System.PlacePersonNumber Then
                        data(ixNumber) = data(ixNumber).PadLeft(AppGlobal.System.PlacePersonNumber, "0"c)
                    End If
                    data(DgvVoter.Columns("COL執行日").Index) = AppGlobal.Format.ToJP(Me.GetDate(mDataRows(i)("執行日")))

                    '一覧に行を追加
                    DgvVoter.Rows.Add(data)
                End If
            Next
        End If

        For i As Integer = 0 To DgvVoter.Rows.Count - 1
            ' Row headers show 1-based row numbers.
            DgvVoter.Rows(i).HeaderCell.Value = (i + 1).ToString
        Next

        DgvVoter.ScrollBars = ScrollBars.Both
        'フォーカスを設定
        If DgvVoter.Rows.Count > 0 Then
            ' The current cell becomes the first visible column of the first row, so keyboard use
            ' starts at the top.
            For i As Integer = 0 To DgvVoter.ColumnCount - 1
                If DgvVoter.Columns(i).Visible = True Then
                    DgvVoter.CurrentCell = DgvVoter(i, 0)
                    Exit For
                End If
            Next
        End If

    End Sub

    Private Sub 情報修正_選挙人属性管理一覧_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Once the form is shown, the grid has no current cell and focus is moved to txtFocus.
        DgvVoter.CurrentCell = Nothing
        txtFocus.Focus()
    End Sub

#End Region

#Region " SQL関係 "

    Private Function GetSearchSql(ByRef strSqlWhere As String, ByRef strSqlOrder As String) As String

        Dim strSQL As String

        '基本
        strSQL = String.Concat(
            "SELECT d.*")
        ' Code-master texts are added under aliases ending in T; showData reads 名簿区分T and 選挙人属性T.
        strSQL &= ",m0.[CodeI]AS[執行日ID]" &
            ",m1.[c_data]AS[国籍区分T]" &
            ",m2.[c_data]AS[町丁目T]" &
            ",m3.[c_data]AS[続柄T]"
        strSQL &= ",m4.[c_data]AS[選挙人属性T]" &
            ",m5.[c_data]AS[修正理由T]" &
            ",m6.[c_data]AS[名簿区分T]"
        strSQL &= ",m7.*"
        strSQL &= " FROM"
        ' Eight opening parentheses nest the chain so that each join closes one level; the last
        ' closing parenthesis comes after the INNER JOIN.
        strSQL &= "((((((((" &
            "[選挙人台帳] d" &
            " LEFT OUTER JOIN [執行日IDマスタ] m0 ON d.[執行日]=m0.[DataD]"
        strSQL &= ") LEFT OUTER JOIN [国籍区分マスタ] m1 ON d.[国籍区分]=m1.[c_key]"
        ' Towns are matched on the first PlaceAddCodeTown characters of the address code.
        strSQL &= ") LEFT OUTER JOIN [町丁目マスタ] m2 ON LEFT(d.[住所コード]," & AppGlobal.System.PlaceAddCodeTown.ToString & ")=m2.[c_key]"
        strSQL &= ") LEFT OUTER JOIN [続柄コードマスタ] m3 ON d.[続柄コード]=m3.[c_key]"
        strSQL &= ") LEFT OUTER JOIN [選挙人属性マスタ] m4 ON d.[選挙人属性]=m4.[c_key]"
        strSQL &= ") LEFT OUTER JOIN [修正理由マスタ] m5 ON d.[修正理由]=m5.[c_key]"
        strSQL &= ") LEFT OUTER JOIN [名簿区分マスタ] m6 ON d.[名簿区分]=m6.[c_key]"
        ' The INNER JOIN keeps only voters who have a 選挙人属性管理情報 record; the caller's conditions on
        ' m7 act on that table.
        strSQL &= ") INNER JOIN [選挙人属性管理情報] m7 ON d.[個人番号]=m7.[個人番号])"
        '検索条件
        strSQL &= " WHERE " & Me.GetSearchSqlRestrict("d.[名簿区分]")
        ' Only m7 rows whose ヘッダー is '00' are included; the caller's fragment is appended after
        ' this condition.
        strSQL &= " AND m7.[ヘッダー] = '00' "

        '追加の検索条件
        strSQL &= strSqlWhere

        'ソート条件
        strSQL &= " ORDER BY "
        strSQL &= strSqlOrder
        strSQL &= ";"
        Return strSQL

    End Function

    ''' <summary>
    ''' Returns a parenthesised condition on the given field for the running SystemData kind. For
    ''' 一般, that kind's value and '9' are both accepted; each other listed kind must match its own
    ''' value exactly.
    ''' </summary>
    Private Function GetSearchSqlRestrict(ByRef strField As String) As String
        Dim strSqlCode As String = "("
        If strField IsNot Nothing Then
            strSqlCode &= strField
        End If

        Select Case AppGlobal.System.SystemData

            Case SystemDataKind.一般
                strSqlCode &= " IN('" & SystemDataKind.一般 & "','9')"
            Case SystemDataKind.農業委員会
                strSqlCode &= "='" & SystemDataKind.農業委員会 & "'"
            Case SystemDataKind.海区
                strSqlCode &= "='" & SystemDataKind.海区 & "'"

            Case SystemDataKind.財産区
                strSqlCode &= "='" & SystemDataKind.財産区 & "'"

            Case SystemDataKind.土地改良区
                strSqlCode &= "='" & SystemDataKind.土地改良区 & "'"

        End Select
        Return strSqlCode & ")"
    End Function


#End Region

#Region "バーコード"
    'バーコードフォーマット修正（先頭OOとバーコードスペースを除去）
    Private Function flatHead0(ByVal wText As String) As String
        ' A non-empty string of digits only is reduced by removing leading zeros, so "00120"
        ' becomes "120" and "000" becomes "0"; an empty string or one with any non-digit becomes
        ' empty.
        wText = wText.Trim
        If Regex.IsMatch(wText, "[^0-9]+") = False And wText <> String.Empty Then                               '記号のないことを確認
            If CLng(wText) = 0 Then
                flatHead0 = "0"
            Else
                flatHead0 = wText.TrimStart("0"c)
            End If
        Else
            flatHead0 = String.Empty
        End If
    End Function

    'バーコードフォーマット修正（詰まった数字を項目毎に変換）
    '1:簿冊番号,234567  -> 234,567
    '2:頁番号  ,234567  -> 234,567
    '3:行番号　,1234567 -> 1,234,567
    '4:性別コード　,3 -> 0000000000003
    '5:執行日ID、2 -> 00002
    Private Function appliBarCodeFormat(ByVal wText As String, ByVal wBarCodeKind As Integer) As String

        ' After leading zeros are removed, each barcode item entry whose kind matches wBarCodeKind
        ' reformats the number with its own format string; with no matching entry the stripped
        ' digits are returned, and invalid input returns an empty string.
        wText = flatHead0(wText)

        If wText <> String.Empty Then
            For i As Integer = 0 To Mstバーコード項目.Length - 1
                Dim c As Boolean = True
                If c = (Mstバーコード項目(i) = BarcodeItemKind.簿冊番号 And wBarCodeKind = 1) Then
                    wText = AppGlobal.Format.ToStringNumber(CType(wText, Integer), Mstバーコード書式(i))
                ElseIf c = (Mstバーコード項目(i) = BarcodeItemKind.頁番号 And wBarCodeKind = 2) Then
                    wText = AppGlobal.Format.ToStringNumber(CType(wText, Integer), Mstバーコード書式(i))
                ElseIf c = (Mstバーコード項目(i) = BarcodeItemKind.行番号 And wBarCodeKind = 3) Then
                    wText = AppGlobal.Format.ToStringNumber(CType(wText, Integer), Mstバーコード書式(i))
                ElseIf c = (Mstバーコード項目(i) = BarcodeItemKind.性別コード And wBarCodeKind = 4) Then
                    wText = AppGlobal.Format.ToStringNumber(CType(wText, Integer), Mstバーコード書式(i))
                ElseIf c = (Mstバーコード項目(i) = BarcodeItemKind.執行日ID And wBarCodeKind = 5) Then
                    wText = AppGlobal.Format.ToStringNumber(CType(wText, Integer), Mstバーコード書式(i))
                End If
            Next
        End If
        Return wText

    End Function
#End Region


End Class
