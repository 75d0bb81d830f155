' Drives a screen for looking up and correcting one voter's personal record. It builds on fields
' and helpers inherited from 情報修正_Basis. Form_Load disables the form, clears every input panel and
' fills master lists and grids. Form_Shown re-enables it afterwards. The Ctrl key switches the
' collation button between a fresh search and a repeat of the last query. Both paths call
' searchPerson, and UpdateButton hands saving to UpdatePersoneChange. The flags mbModified,
' mbInsertMode and mbDataLinked are shared by all handlers: UpdateView turns them into button and
' panel states, and every discarding action asks for confirmation while mbModified is True.
Option Compare Text

Partial Public Class 情報修正_個人情報修正
    Inherits 情報修正_Basis

    ''' <summary>
    ''' Grid for the person's change records; the Friend column fields below are the
    ''' designer-created columns of the grids on this form.
    ''' </summary>
    Protected WithEvents ChangePersonDGV As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 種別CD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 異動事由CD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 表示優先順位 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 異動処理日 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Hidden in Form_Load when no household-head code is found, and kept disabled after loading
    ''' and after a condition clear.
    ''' </summary>
    Friend WithEvents ChkHouseHolder As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Opens the attribute management screen, passing this form's constituency and sex masters.
    ''' </summary>
    Protected WithEvents AttributeButton As ControlBasisButton

#Region "個人情報テーブルタイトル"
    Private PERSONAL_BORDER_WIDTH_S As Integer = 5
    ''' <summary>
    ''' Cell background for values not yet corrected.
    ''' </summary>
    Private CELL_BACKCOLOR_NORMAL As Color = Color.White ' 通常色
    ''' <summary>
    ''' Cell background for values that have been corrected.
    ''' </summary>
    Private CELL_BACKCOLOR_EDITED As Color = Color.PaleGreen ' 是正済み色
    ''' <summary>
    ''' Light grey (224,224,224) background for cells the user may not edit.
    ''' </summary>
    Private CELL_BACKCOLOR_READONLY As Color = Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
    Private CELL_FORECOLOR_NORMAL As Color = Color.Black
    ''' <summary>
    ''' Foreground colour used to mark key items.
    ''' </summary>
    Private CELL_FORECOLOR_KEY As Color = Color.Red ' キー色

    ''' <summary>
    ''' Captions for the fields of a person record; mChangePersonTitleTBL holds the extra captions
    ''' for re-entry and move-out destination data.
    ''' </summary>
    Private mPersonInfoTitleTBL As String() = New String() {"宛名番号" _
                                    , "名簿区分" _
                                    , "執行日" _
                                    , "カナ氏名" _
                                    , "漢字氏名" _
                                    , "生年月日" _
                                    , "選挙人属性" _
                                    , "在宅代理補助者氏名" _
                                    , "登録日" _
                                    , "投票区コード" _
                                    , "性別" _
                                    , "国籍区分" _
                                    , "簿冊番号" _
                                    , "頁番号" _
                                    , "行番号" _
                                    , "バーコード" _
                                    , "住所コード" _
                                    , "（現住所）〒" _
                                    , "（現住所）住所１" _
                                    , "（現住所）住所２" _
                                    , "転入届出日" _
            , "転入日" _
                                    , "（前住所）自治体コード" _
                                    , "（前住所）〒" _
                                    , "（前住所）住所１" _
                                    , "（前住所）住所２" _
            , "通称名カナ" _
            , "通称名" _
            , "世帯コード" _
            , "世帯主名" _
            , "在外選挙人証番号" _
            , "在外選挙人証画像パス" _
            , "資格区分" _
            , "修正日" _
            , "修正理由" _
            , "特定外字フラグ" _
            , "予備１" _
            , "予備２" _
            , "予備３" _
            , "予備４"}
    Private mChangePersonTitleTBL As String() = New String() {"再転入回復日" _
                                    , "（異動先）自治体コード" _
                                    , "（異動先）〒" _
                                    , "（異動先）住所１" _
                                    , "（異動先）住所２"}


#End Region


#Region "メンバー"
    ''' <summary>
    ''' 予備フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private mGYobiFlg As Boolean = False
    ''' <summary>
    ''' 変更ガード
    ''' </summary>
    ''' <remarks></remarks>
    Private mCHANGEGUARD As Boolean = False

    ''' <summary>
    ''' 現在の検索条件（検索クエリー）
    ''' </summary>
    ''' <remarks></remarks>
    Private mCurrentSearchCondSql As String = String.Empty

    ''' <summary>
    ''' 世帯主コード(放送マスター)
    ''' </summary>
    ''' <remarks></remarks>
    Private mHouseHolderCode As String = String.Empty

    ''' <summary>
    ''' 個人旧属性
    ''' </summary>
    ''' <remarks></remarks>
    Private mHouseHolderFlg_BK As Boolean = False

    ''' <summary>
    ''' グリッドコンボボックス変更イベント保留変数
    ''' </summary>
    ''' <remarks></remarks>
    Private mDataGridViewComboBox_evt As DataGridViewComboBoxEditingControl = Nothing

#End Region


#Region "Form events"
    ''' <summary>
    ''' Puts the inherited state into its "nothing loaded" form. Long.MinValue and Date.MinValue act
    ''' as sentinels, and UpdateView enables ReCollationButton only once mKeyPersonNo differs from
    ''' Long.MinValue.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Keeps event-driven code that checks this flag quiet until Form_Load sets it True at the
        ' very end.
        mbEnableEvent = False
        mbModified = False
        mbDataLinked = False
        mbInsertMode = False
        mKeyPersonNo = Long.MinValue
        mKeyListDivide = String.Empty
        mKeyExecuteDate = Date.MinValue
        mUpdateDateTime = Date.MinValue
        mVoteCode = String.Empty
        mListBook = String.Empty
        mListPage = String.Empty
        mListLine = String.Empty
        mSexCode = String.Empty

        mDataTableIdoujouhou = Nothing
    End Sub

    ''' <summary>
    ''' Releasing Ctrl returns the button to a plain search. The button is usable only while the
    ''' number panel is enabled, so no new search starts while a record is locked in.
    ''' </summary>
    Private Sub Form_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.ControlKey Then
            CollationButton.Text = "検索"
            If NumberPanel.Enabled = True Then
                CollationButton.Enabled = True
            Else
                CollationButton.Enabled = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Holding Ctrl turns the button into "再検索". That mode is enabled only when an earlier query is
    ''' stored, so with mCurrentSearchCondSql empty it stays disabled.
    ''' </summary>
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.ControlKey Then
            CollationButton.Text = "再検索"
            If mCurrentSearchCondSql <> String.Empty Then
                CollationButton.Enabled = True
            Else
                CollationButton.Enabled = False
            End If
        End If
        ' Outside a grid, Enter moves focus like Tab (Shift+Enter goes backwards), while grids
        ' keep their own Enter handling.
        If e.KeyCode = Keys.Enter And Not TypeOf Me.ActiveControl Is System.Windows.Forms.DataGridView Then
            If e.Shift = True Then
                ProcessTabKey(False)
            Else
                ProcessTabKey(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Startup order matters. The error box comes first, and the form stays disabled with a wait
    ''' cursor until Form_Shown. The border of PersonPanel is captured before anything changes it so
    ''' ConditionClearButton can restore it later.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'システム/ユーザ設定取得してなかったら、エラー表示して終了
        InitializeErrorBox(Me, AppGlobal.System)

        '待機画面
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        '個人番号テキスト最大項目数
        If Not AppGlobal.System Is Nothing Then
            ' Limits the person number box to the configured number of digits.
            Me.PersonNoTextbox.MaxLength = AppGlobal.System.PlacePersonNumber
        End If

        '個人入力欄表示特殊処理
        PERSONAL_BORDER_WIDTH = Me.PersonPanel.BorderWidth
        PERSONAL_BORDER_COLOR = Me.PersonPanel.BorderColor

        clearControls()                 ' コントロール初期化

        Me.CenterToParent()             ' 画面中央

        UpdateView()                    ' 初期ビュー
        Me.EditButton.Visible = True

        ChkHouseHolder.Checked = False
        ' An empty household-head code means the household-head checkbox has nothing to refer to,
        ' so it is hidden.
        mHouseHolderCode = GetHouseHolderCode()
        If String.IsNullOrEmpty(mHouseHolderCode) Then
            Me.ChkHouseHolder.Visible = False
        End If

        'マスターデータ取得
        Try
            ' A failure loading the constituency master is reported, but loading still continues
            ' and the form opens.
            MstConstituency = New Constituency
            MstConstituency.GetData(AppGlobal.DB)
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "マスターデータの取得中にエラーが発生しました。", ex)
        End Try

        mbEnableEvent = True
    End Sub

    ''' <summary>
    ''' Ends the wait state started in Form_Load once the form is actually on screen.
    ''' </summary>
    Private Sub Form_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        '待機画面
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Resets all five input panels, reloads election and master data, then applies the system
    ''' settings to labels, grids and defaults.
    ''' </summary>
    Private Sub clearControls()
        Dim i As Integer

        ' Each control is cleared by casting it to the textbox types in turn. A failed cast jumps
        ' to the Catch, which tries a combobox reset instead. Controls that are neither are left
        ' untouched without an error.
        For i = 0 To PrimPanel.Controls.Count - 1
            Try
                CType(PrimPanel.Controls.Item(i), Mirenia.ControlBasisTextbox).Text = String.Empty
                CType(PrimPanel.Controls.Item(i), Mirenia.ControlBasisTextboxNumberOnly).Text = String.Empty
                CType(PrimPanel.Controls.Item(i), Mirenia.ControlBasisTextboxCodeOnly).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(PrimPanel.Controls.Item(i), Mirenia.ControlBasisCombobox).SelectedIndex = -1
                Catch ex2 As Exception
                End Try
            End Try
        Next

        NameListDivideCombobox.Items.Clear()

        For i = 0 To NumberPanel.Controls.Count - 1
            Try
                CType(NumberPanel.Controls.Item(i), Mirenia.ControlBasisTextbox).Text = String.Empty
                CType(NumberPanel.Controls.Item(i), Mirenia.ControlBasisTextboxNumberOnly).Text = String.Empty
                CType(NumberPanel.Controls.Item(i), Mirenia.ControlBasisTextboxCodeOnly).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(NumberPanel.Controls.Item(i), Mirenia.ControlBasisCombobox).SelectedIndex = -1
                Catch ex2 As Exception
                End Try
            End Try
        Next

        For i = 0 To PersonPanel.Controls.Count - 1
            Try
                CType(PersonPanel.Controls.Item(i), Mirenia.ControlBasisTextbox).Text = String.Empty
                CType(PersonPanel.Controls.Item(i), Mirenia.ControlBasisTextboxNumberOnly).Text = String.Empty
                CType(PersonPanel.Controls.Item(i), Mirenia.ControlBasisTextboxCodeOnly).Text = String.Empty
                CType(PersonPanel.Controls.Item(i), Mirenia.ControlBasisTextboxDate).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(PersonPanel.Controls.Item(i), Mirenia.ControlBasisCombobox).SelectedIndex = -1
                Catch ex2 As Exception
                End Try
            End Try
        Next

        For i = 0 To PersonInfoPanel.Controls.Count - 1
            Try
                CType(PersonInfoPanel.Controls.Item(i), Mirenia.ControlBasisTextbox).Text = String.Empty
                CType(PersonInfoPanel.Controls.Item(i), Mirenia.ControlBasisTextboxNumberOnly).Text = String.Empty
                CType(PersonInfoPanel.Controls.Item(i), Mirenia.ControlBasisTextboxCodeOnly).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(PersonInfoPanel.Controls.Item(i), Mirenia.ControlBasisCombobox).SelectedIndex = -1
                Catch ex2 As Exception
                End Try
            End Try
        Next

        For i = 0 To ChangeInfoPanel.Controls.Count - 1
            Try
                CType(ChangeInfoPanel.Controls.Item(i), Mirenia.ControlBasisTextbox).Text = String.Empty
                CType(ChangeInfoPanel.Controls.Item(i), Mirenia.ControlBasisTextboxNumberOnly).Text = String.Empty
                CType(ChangeInfoPanel.Controls.Item(i), Mirenia.ControlBasisTextboxCodeOnly).Text = String.Empty
            Catch ex As Exception
                Try
                    CType(ChangeInfoPanel.Controls.Item(i), Mirenia.ControlBasisCombobox).SelectedIndex = -1
                Catch ex2 As Exception
                End Try
            End Try
        Next
        '2014/07/11 選情相談結果№85対応 START
        mElection = AppGlobal.Election.GetElectionDataArray
        '2014/07/11 選情相談結果№85対応 END

        stockMasterTable()           ' マスタ取得

        ' Comparing a String with Nothing in VB is also True for "", so an empty setting disables
        ' this item just like a missing one. In that case the label is blanked and the label, icon
        ' and textbox are disabled; otherwise the label shows the configured text. The same rule
        ' applies to the other settings below.
        If AppGlobal.System.AcceptTextVote = Nothing Then
            VoteCodeLabel.Text = String.Empty
            VoteCodeLabel.Enabled = False
            VoteCodeIcoLabel.Enabled = False
            TxtPollsCode.Enabled = False
        Else
            VoteCodeLabel.Text = AppGlobal.System.AcceptTextVote
            VoteCodeLabel.Enabled = True
            VoteCodeIcoLabel.Enabled = True
            TxtPollsCode.Enabled = True
        End If

        If AppGlobal.System.AcceptTextBook = Nothing Then
            ListBookLabel.Text = String.Empty
            ListBookLabel.Enabled = False
            ListBookIcoLabel.Enabled = False
            ListBookTextbox.Enabled = False
        Else
            ListBookLabel.Text = AppGlobal.System.AcceptTextBook
            ListBookLabel.Enabled = True
            ListBookIcoLabel.Enabled = True
            ListBookTextbox.Enabled = True
        End If

        If AppGlobal.System.AcceptTextPage = Nothing Then
            ListPageLabel.Text = String.Empty
            ListPageLabel.Enabled = False
            ListPageIcoLabel.Enabled = False
            ListPageTextbox.Enabled = False
        Else
            ListPageLabel.Text = AppGlobal.System.AcceptTextPage
            ListPageLabel.Enabled = True
            ListPageIcoLabel.Enabled = True
            ListPageTextbox.Enabled = True
        End If

        If AppGlobal.System.AcceptTextLine = Nothing Then
            ListLineLabel.Text = String.Empty
            ListLineLabel.Enabled = False
            ListLineIcoLabel.Enabled = False
            ListLineTextbox.Enabled = False
        Else
            ListLineLabel.Text = AppGlobal.System.AcceptTextLine
            ListLineLabel.Enabled = True
            ListLineIcoLabel.Enabled = True
            ListLineTextbox.Enabled = True
        End If

        If AppGlobal.System.AcceptTextSex = Nothing Then
            SexCodeLabel.Text = String.Empty
            SexCodeLabel.Enabled = False
            SexCodeIcoLabel.Enabled = False
            SexCodeTextbox.Enabled = False
        Else
            SexCodeLabel.Text = AppGlobal.System.AcceptTextSex
            SexCodeLabel.Enabled = True
            '2014/07/02 性別CD必須対応　START
            SexCodeIcoLabel.Enabled = True
            '2014/07/02 性別CD必須対応　END
            SexCodeTextbox.Enabled = True
        End If

        If AppGlobal.System.AcceptTextElect = Nothing Then
            ExeDateIDLabel.Text = String.Empty
            ExeDateIDLabel.Enabled = False
            ExeDateIDIcoLabel.Enabled = False
            ExeDateIDTextbox.Enabled = False

        Else
            ExeDateIDLabel.Text = AppGlobal.System.AcceptTextElect
            ExeDateIDLabel.Enabled = True
            ExeDateIDIcoLabel.Enabled = True
            ExeDateIDTextbox.Enabled = True
        End If

        ' With the hiragana setting, "カナ" in the label becomes "かな" and the IME opens in hiragana;
        ' any other value restores "カナ" and half-width katakana.
        Select Case AppGlobal.System.AcceptKanaText
            Case AcceptKanaTextKind.HIRAGANA
                NameKanaLabel.Text = NameKanaLabel.Text.Replace("カナ", "かな")
                NameKanaTextbox.ImeMode = ImeMode.Hiragana
            Case Else
                NameKanaLabel.Text = NameKanaLabel.Text.Replace("かな", "カナ")
                NameKanaTextbox.ImeMode = ImeMode.KatakanaHalf
        End Select

        ' 世帯主フラグのID値を取得する。
        Dim bRet As Boolean = GetMasterDataBarcode()

        ' データグリッドの初期化
        bRet = initPersonInfoDGV()
        bRet = initChangePerInfoDGV()
        bRet = initChangeInfoDGV_Zyuk()

        ' Numbers the row headers from 1, so row index 0 shows "1".
        For count As Integer = 0 To ChangeInfoDGV.Rows.Count - 1
            ChangeInfoDGV.Rows(count).HeaderCell.Value = (count + 1).ToString
        Next

        PersonInfoPanel.Enabled = False
        ChangeInfoPanel.Enabled = False
        CollationButton.Enabled = True

        Dim cnt As Integer
        ' Selects the list-division item whose code is "0". The loop does not stop early, so if
        ' several items match, the last one stays selected.
        For cnt = 0 To NameListDivideCombobox.Items.Count - 1
            If CType(NameListDivideCombobox.Items.Item(cnt), CodeItemString).Code.Equals("0") Then
                NameListDivideCombobox.SelectedIndex = cnt
            End If
        Next

        PersonNoTextbox.Select()

        If Me.ChkHouseHolder.Visible = True Then
            Me.ChkHouseHolder.Checked = False
            Me.ChkHouseHolder.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Derives the title and button states from the flags. For example, insert mode gives "新規登録"
    ''' with UpdateButton and ChangeInfoPanel enabled. Search mode with no linked record disables
    ''' both. Reader-level users lose UpdateButton and EditButton in every mode.
    ''' </summary>
    Private Sub UpdateView()
        If mbInsertMode = True Then
            Me.Text = "個人情報修正 （新規登録）"
            UpdateButton.Text = "登録"
        Else
            Me.Text = "個人情報修正 （検索/更新）"
            UpdateButton.Text = "更新"
        End If

        ReCollationButton.Enabled = (mKeyPersonNo <> Long.MinValue)
        If mbInsertMode = True Then
            UpdateButton.Enabled = True
        Else
            If mbDataLinked = True Then
                UpdateButton.Enabled = True
            Else
                UpdateButton.Enabled = False
            End If
        End If


        If mbInsertMode = True Then
            ChangeInfoPanel.Enabled = True
        Else
            ChangeInfoPanel.Enabled = mbDataLinked
        End If

        If AppGlobal.User.IsLevelReader(False) = True Then
            UpdateButton.Enabled = False
            EditButton.Enabled = False
        End If
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting e.Cancel keeps the form open when the user declines to discard unsaved edits.
    ''' </summary>
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If mbModified = True Then
            Dim result As Boolean = Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False)
            If result = False Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' The button text decides the action. "検索" runs searchPerson with mode 2. "再検索" asks first if
    ''' there are edits, runs mode 1, and then puts the text back to "検索" so it matches the released
    ''' Ctrl state.
    ''' </summary>
    Private Sub CollationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollationButton.Click
        If CollationButton.Text = "検索" Then

            searchPerson(2, Nothing, Nothing) ' 仕様変更 検索を優先
        ElseIf CollationButton.Text = "再検索" Then
            If mbModified = True Then
                Dim result As Boolean = Me.ShowQuestionBox(Me, "編集中の情報を保存せずに再照合しますか？", False)
                If result = False Then
                    Exit Sub
                End If
            End If
            searchPerson(1, Nothing, Nothing)
            CollationButton.Text = "検索"
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Returns the screen to its empty search state. The flags are reset, the change table is
    ''' dropped, the key panels are re-enabled, and the PersonPanel border saved in Form_Load is
    ''' restored before UpdateView recomputes the buttons.
    ''' </summary>
    Private Sub ConditionClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConditionClearButton.Click
        If mbModified = True Then
            Dim result As Boolean = Me.ShowQuestionBox(Me, "編集中の情報を保存せずにクリアしますか？", False)
            If result = False Then
                Exit Sub
            End If
        End If

        clearControls()
        mbModified = False
        mbInsertMode = False
        mbDataLinked = False
        mDataTableIdoujouhou = Nothing
        Me.PrimPanel.Enabled = True
        Me.NumberPanel.Enabled = True

        Me.NameKanaTextbox.Enabled = True
        Me.BirthdayTextBox.Enabled = True

        '個人入力欄表示特殊処理
        Me.PersonPanel.BorderWidth = PERSONAL_BORDER_WIDTH
        Me.PersonPanel.BorderColor = PERSONAL_BORDER_COLOR
        Me.PersonPanel.Refresh()

        Me.ChkHouseHolder.Enabled = False
        UpdateView()
    End Sub


    ''' <summary>
    ''' Reloads the current person. The third column of the person grid is first returned to the
    ''' normal colour and the change grid is reinitialised, so no markings from the earlier display
    ''' remain.
    ''' </summary>
    Private Sub ReCollationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReCollationButton.Click
        If mbModified = True Then
            Dim result As Boolean = Me.ShowQuestionBox(Me, "編集中の情報を保存せずに再照合しますか？", False)
            If result = False Then
                Exit Sub
            End If
        End If

        ' 個人情報一覧の表示をリセットする（2011/7/8)
        Dim count As Integer
        For count = 0 To PersonInfoDGV.Rows.Count - 1
            PersonInfoDGV.Item(2, count).Style.BackColor = CELL_BACKCOLOR_NORMAL
        Next

        Dim RetBool As Boolean
        RetBool = initChangeInfoDGV_Zyuk()

        searchPerson(1, Nothing, Nothing)
    End Sub

    Private Sub UpdateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateButton.Click
        UpdatePersoneChange()
    End Sub
    ''' <summary>
    ''' Opens the bulk-correction form modally with the same constituency master. A form shown with
    ''' ShowDialog is not disposed when it closes, so it is disposed here after this form is
    ''' re-enabled.
    ''' </summary>
    Private Sub EditButton_Click(sender As Object, e As EventArgs) Handles EditButton.Click
        Dim frm As New 情報修正_個人情報一括修正(MstConstituency)
        frm.ShowDialog(Me)
        Me.Enabled = True
        frm.Dispose()
    End Sub

    Private Sub AttributeButton_Click(sender As Object, e As EventArgs) Handles AttributeButton.Click
        Call FormSelector.Show_属性管理情報(Me, MstConstituency, Mst性別)
    End Sub

#End Region

End Class
