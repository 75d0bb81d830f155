' Fills the form's header labels from the current values in AppGlobal.System and builds the
' 45-row, three-column DgvElectionList grid. Column 0 gets item captions from p_strGridKoumoku,
' and column 2 gets one editor cell per row. That cell is either a combo box filled from a master
' table by getMasterSetCombo or getDoubleMasterSetCombo, or a text box with an input length cap.
' Master reads go through AppGlobal.DB.GetDataTable with SQL built from bracketed view and field
' names, and failures are shown with ShowErrorBox and reported as False. getStrMasterValue looks
' up one name by its code with the same kind of query. Option Compare Text makes the string
' comparisons below (=, Trim(...) = "") text-based rather than binary, so they ignore case.
Option Compare Text

Imports System.Text
Imports Microsoft.Office.Interop

Partial Public Class 情報修正_投票情報修正
    Inherits 情報修正_Basis

    '----------------------------------------------------------------------
    '機能：各番号のラベル値を設定する
    '引数：なし
    '戻値：なし
    '機能説明：nothing
    '備考　：nothing
    '----------------------------------------------------------------------
    Private Sub initializeNumberPanel()
        'システム情報取得チェック
        If AppGlobal.System Is Nothing Then Exit Sub

        ' strTmpData is only used for the Nothing test; each label is then assigned by reading the
        ' AppGlobal.System property a second time.
        Dim strTmpData As String = String.Empty
        '投票所情報
        strTmpData = AppGlobal.System.AcceptTextVote
        ' Only Nothing clears the label. An empty string passes this test and is assigned, and
        ' initializeFontSize then leaves the font alone because the length is 0.
        If strTmpData IsNot Nothing Then
            Me.LblPollsCode.Text = AppGlobal.System.AcceptTextVote
            Me.initializeFontSize(LblPollsCode)
        Else
            Me.LblPollsCode.Text = String.Empty
        End If
        '冊数1
        strTmpData = AppGlobal.System.AcceptTextBook
        If strTmpData IsNot Nothing Then
            Me.LblBookNum.Text = AppGlobal.System.AcceptTextBook
            Me.initializeFontSize(LblBookNum)
        Else
            Me.LblBookNum.Text = String.Empty
        End If
        '頁数2
        strTmpData = AppGlobal.System.AcceptTextPage
        If strTmpData IsNot Nothing Then
            Me.LblPageNum.Text = AppGlobal.System.AcceptTextPage
            Me.initializeFontSize(LblPageNum)
        Else
            Me.LblPageNum.Text = String.Empty
        End If
        '行数3
        strTmpData = AppGlobal.System.AcceptTextLine
        If strTmpData IsNot Nothing Then
            Me.LblLineNum.Text = AppGlobal.System.AcceptTextLine
            Me.initializeFontSize(LblLineNum)
        Else
            Me.LblLineNum.Text = String.Empty
        End If
        '性別
        strTmpData = AppGlobal.System.AcceptTextSex
        If strTmpData IsNot Nothing Then
            Me.LblSexCode.Text = AppGlobal.System.AcceptTextSex
            Me.initializeFontSize(LblSexCode)
        Else
            Me.LblSexCode.Text = String.Empty
        End If
        '選挙、行政NO(選挙区）
        strTmpData = AppGlobal.System.AcceptTextElect
        If strTmpData IsNot Nothing Then
            Me.LblExeDayID.Text = AppGlobal.System.AcceptTextElect
            Me.initializeFontSize(LblExeDayID)
        Else
            Me.LblExeDayID.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Changes the font size only for texts of exactly 1 or 4 characters: 1 character gives 13 pt,
    ''' 4 characters give 9 pt. Any other length keeps whatever font the label already has,
    ''' including a size set by an earlier call. The font name and style are carried over from the
    ''' current font.
    ''' </summary>
    Private Sub initializeFontSize(ByRef lblCaption As System.Windows.Forms.Label)
        If lblCaption.Text Is Nothing Then Exit Sub

        If lblCaption.Text.Length = 1 Then
            lblCaption.Font = New Font(lblCaption.Font.Name, 13, lblCaption.Font.Style)
        End If

        If lblCaption.Text.Length = 4 Then
            lblCaption.Font = New Font(lblCaption.Font.Name, 9, lblCaption.Font.Style)
        End If
    End Sub
    '----------------------------------------------------------------------
    '機能：入力コントロールの初期設定をする
    '引数：なし
    '戻値：なし
    '機能説明：データの内容から各コントロールを初期設定する
    '備考　：nothing
    '----------------------------------------------------------------------
    Private Function createDataGridViewContorol() As Boolean
        ' The column and row counts must be set before any Item(col, row) access below, since rows
        ' up to index 44 and columns up to index 2 are addressed directly.
        DgvElectionList.ColumnCount = 3
        DgvElectionList.RowCount = 45

        Dim intHead As Integer = 0

        Dim intGrid As Integer
        Dim strGrid As String

        '動的にコントロールを作成する
        For intGrid = intHead To p_strGridKoumoku.Length - 1 Step 1
            strGrid = p_strGridKoumoku(intGrid)
            Me.DgvElectionList.Item(0, intGrid).Value = strGrid
            Me.DgvElectionList.Item(1, intGrid).Value = ""
            Me.DgvElectionList.Item(2, intGrid).Value = ""
        Next

        Dim bolReturn As Boolean = True

        ' Checked only after the captions are written, so without a database the captions still
        ' show but no editor cells are created and the caller gets False.
        If AppGlobal.DB Is Nothing Then Return False

        '受付区分
        Dim CboTempKubun As New System.Windows.Forms.DataGridViewComboBoxCell
        ' Each master load runs only while every earlier one succeeded. After the first failure,
        ' the remaining combo rows keep their default cells, while the text-box rows below are
        ' still set up. The sixth argument is used as the row index in column 2. Rows 0 and 1 pass
        ' False, so their lists get no blank choice.
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(False, "受付区分マスタ", "c_key", "c_data", "c_key", 0, CboTempKubun)
        '投票状態
        Dim CboTempState As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(False, "投票状態マスタ", "c_key", "c_data", "c_key", 1, CboTempState)
        '投票事由
        Dim CboTempReason As New System.Windows.Forms.DataGridViewComboBoxCell
        ' For this view getMasterSetCombo also drops entries whose name is blank after trimming.
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "投票事由マスタ", "c_key", "c_data", "c_key", 2, CboTempReason)
        ' Text cells replace the default cells in column 2 so each row can carry its own
        ' MaxInputLength; row 4 is capped at 20 characters, and rows 3 and 5 have no cap.
        Dim TxtTempRow3 As New System.Windows.Forms.DataGridViewTextBoxCell
        Me.DgvElectionList.Item(2, 3) = TxtTempRow3
        Dim TxtTempRow4 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow4.MaxInputLength = 20
        Me.DgvElectionList.Item(2, 4) = TxtTempRow4
        Dim TxtTempRow5 As New System.Windows.Forms.DataGridViewTextBoxCell
        Me.DgvElectionList.Item(2, 5) = TxtTempRow5
        '投票方法
        Dim CboTempWay As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "投票方法マスタ", "c_key", "c_data", "c_key", 6, CboTempWay)
        '受理結果
        Dim CboTempResult As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "不在受理結果マスタ", "c_key", "c_data", "c_key", 7, CboTempResult)
        '受付場所
        Dim CboTempPlace As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then
            ' SystemBefore selects which master supplies row 8. The ElseIf covers every remaining
            ' case, so exactly one of the two queries runs.
            If AppGlobal.System.SystemBefore = True Then
                bolReturn = Me.getMasterSetCombo(True, "受付場所情報", "受付場所コード", "受付場所名", "受付場所コード", 8, CboTempPlace)
            ElseIf AppGlobal.System.SystemBefore <> True Then
                bolReturn = Me.getMasterSetCombo(True, "投票区_共通投票所マスタ", "投票区コード", "投票区名", "投票区コード", 8, CboTempPlace)
            End If
        End If
        Dim TxtTempRow9 As New System.Windows.Forms.DataGridViewTextBoxCell
        Me.DgvElectionList.Item(2, 9) = TxtTempRow9
        Dim TxtTempRow10 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow10.MaxInputLength = 20
        Me.DgvElectionList.Item(2, 10) = TxtTempRow10
        Dim TxtTempRow11 As New System.Windows.Forms.DataGridViewTextBoxCell
        Me.DgvElectionList.Item(2, 11) = TxtTempRow11

        '請求区分
        Dim CboTempRequest As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "請求区分マスタ", "c_key", "c_data", "c_key", 12, CboTempRequest)
        '請求者区分
        Dim CboTempRequester As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "不在請求者区分マスタ", "c_key", "c_data", "c_key", 13, CboTempRequester)
        Dim TxtTempRow14 As New System.Windows.Forms.DataGridViewTextBoxCell
        Me.DgvElectionList.Item(2, 14) = TxtTempRow14

        '交付方法
        Dim CboTempDeliver As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "不在交付方法マスタ", "c_key", "c_data", "c_key", 15, CboTempDeliver)
        '受付場所
        Dim CboTempDelivPlace As New System.Windows.Forms.DataGridViewComboBoxCell
        ' Unlike rows 8 and 33, rows 16 and 22 always read 受付場所情報, whatever SystemBefore is.
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "受付場所情報", "受付場所コード", "受付場所名", "受付場所コード", 16, CboTempDelivPlace)
        Dim TxtTempRow17 As New System.Windows.Forms.DataGridViewTextBoxCell
        Me.DgvElectionList.Item(2, 17) = TxtTempRow17
        Dim TxtTempRow18 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow18.MaxInputLength = 20
        Me.DgvElectionList.Item(2, 18) = TxtTempRow18
        Dim TxtTempRow19 As New System.Windows.Forms.DataGridViewTextBoxCell
        Me.DgvElectionList.Item(2, 19) = TxtTempRow19

        '受理方法
        Dim CboTempReceipt As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "不在受理方法マスタ", "c_key", "c_data", "c_key", 20, CboTempReceipt)
        '受理結果
        Dim CboTempReceiptResult As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "不在受理結果マスタ", "c_key", "c_data", "c_key", 21, CboTempReceiptResult)
        '受付場所
        Dim CboTempReceiptPlace As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "受付場所情報", "受付場所コード", "受付場所名", "受付場所コード", 22, CboTempReceiptPlace)
        Dim TxtTempRow23 As New System.Windows.Forms.DataGridViewTextBoxCell
        Me.DgvElectionList.Item(2, 23) = TxtTempRow23
        Dim TxtTempRow24 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow24.MaxInputLength = 20
        Me.DgvElectionList.Item(2, 24) = TxtTempRow24
        ' Row 25 uses a fixed two-item list with no database read and no blank choice. It is set
        ' even when an earlier master load failed.
        Dim CboTempDefFlag As New System.Windows.Forms.DataGridViewComboBoxCell
        Dim strTempDefFlagItem() As String = {"なし", "あり"}
        CboTempDefFlag.Items.AddRange(strTempDefFlagItem)
        Me.DgvElectionList.Item(2, 25) = CboTempDefFlag
        Dim TxtTempRow26 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow26.MaxInputLength = 80
        Me.DgvElectionList.Item(2, 26) = TxtTempRow26
        Dim TxtTempRow27 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow27.MaxInputLength = 80
        Me.DgvElectionList.Item(2, 27) = TxtTempRow27
        '代理事由
        Dim CboTempAgent As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "代理事由マスタ", "c_key", "c_data", "c_key", 28, CboTempAgent)
        Dim TxtTempRow29 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow29.MaxInputLength = 80
        Me.DgvElectionList.Item(2, 29) = TxtTempRow29
        Dim TxtTempRow30 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow30.MaxInputLength = 80
        Me.DgvElectionList.Item(2, 30) = TxtTempRow30
        '返票事由
        Dim CboTempLetter As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "返票事由マスタ", "c_key", "c_data", "c_key", 31, CboTempLetter)
        Dim TxtTempRow32 As New System.Windows.Forms.DataGridViewTextBoxCell
        Me.DgvElectionList.Item(2, 32) = TxtTempRow32

        ' Row 33 lists both masters in one combo as "code:name" entries. SystemBefore decides
        ' which master's entries come first.
        Dim CboTempReply As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then
            If AppGlobal.System.SystemBefore = True Then
                bolReturn = Me.getDoubleMasterSetCombo(True, "受付場所情報", "投票区_共通投票所マスタ", "受付場所コード", "投票区コード", "受付場所名", "投票区名", "受付場所コード", "投票区コード", 33, CboTempReply)
            ElseIf AppGlobal.System.SystemBefore <> True Then
                bolReturn = Me.getDoubleMasterSetCombo(True, "投票区_共通投票所マスタ", "受付場所情報", "投票区コード", "受付場所コード", "投票区名", "受付場所名", "投票区コード", "受付場所コード", 33, CboTempReply)
            End If
        End If

        Dim TxtTempRow34 As New System.Windows.Forms.DataGridViewTextBoxCell
        Me.DgvElectionList.Item(2, 34) = TxtTempRow34
        Dim TxtTempRow35 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow35.MaxInputLength = 20
        Me.DgvElectionList.Item(2, 35) = TxtTempRow35
        '拒否理由
        Dim CboTempRefuse As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "拒否理由マスタ", "c_key", "c_data", "c_key", 36, CboTempRefuse)
        '施設
        Dim CboTempFacility As New System.Windows.Forms.DataGridViewComboBoxCell
        If bolReturn = True Then bolReturn = Me.getMasterSetCombo(True, "施設マスタ", "c_skey", "c_data", "c_skey", 37, CboTempFacility)
        Dim TxtTempRow38 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow38.MaxInputLength = 10
        Me.DgvElectionList.Item(2, 38) = TxtTempRow38
        Dim TxtTempRow39 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow39.MaxInputLength = 10
        Me.DgvElectionList.Item(2, 39) = TxtTempRow39
        Dim TxtTempRow40 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow40.MaxInputLength = 10
        Me.DgvElectionList.Item(2, 40) = TxtTempRow40
        Dim TxtTempRow41 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow41.MaxInputLength = 10
        Me.DgvElectionList.Item(2, 41) = TxtTempRow41
        Dim TxtTempRow42 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow42.MaxInputLength = 7
        Me.DgvElectionList.Item(2, 42) = TxtTempRow42
        Dim TxtTempRow43 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow43.MaxInputLength = 80
        Me.DgvElectionList.Item(2, 43) = TxtTempRow43
        Dim TxtTempRow44 As New System.Windows.Forms.DataGridViewTextBoxCell
        TxtTempRow44.MaxInputLength = 80
        Me.DgvElectionList.Item(2, 44) = TxtTempRow44

        ' The personal font goes to columns 1 and 2 of rows 26, 27, 29, 30, 43 and 44, the
        ' 80-character rows. DirectCast requires every one of those cells to be a
        ' DataGridViewTextBoxCell, so placing a combo cell at any of these rows would throw
        ' InvalidCastException here.
        Dim fntPersonal As System.Drawing.FontFamily = Me.GetFontFamilyForPersonal()
        Dim dcsDefault As System.Windows.Forms.DataGridViewCellStyle = Me.DgvElectionList.DefaultCellStyle

        For ii As Integer = 1 To 2 Step 1
            Me.SetFontForPersonal(DirectCast(Me.DgvElectionList.Item(ii, 26), DataGridViewTextBoxCell), fntPersonal, dcsDefault)
            Me.SetFontForPersonal(DirectCast(Me.DgvElectionList.Item(ii, 27), DataGridViewTextBoxCell), fntPersonal, dcsDefault)
            Me.SetFontForPersonal(DirectCast(Me.DgvElectionList.Item(ii, 29), DataGridViewTextBoxCell), fntPersonal, dcsDefault)
            Me.SetFontForPersonal(DirectCast(Me.DgvElectionList.Item(ii, 30), DataGridViewTextBoxCell), fntPersonal, dcsDefault)
            Me.SetFontForPersonal(DirectCast(Me.DgvElectionList.Item(ii, 43), DataGridViewTextBoxCell), fntPersonal, dcsDefault)
            Me.SetFontForPersonal(DirectCast(Me.DgvElectionList.Item(ii, 44), DataGridViewTextBoxCell), fntPersonal, dcsDefault)
        Next

        ' False when the database is missing or any master load before the first failure reported
        ' an error; True otherwise.
        Return bolReturn
    End Function
    ''' <summary>
    ''' Loads one master and installs comboBoxCell at column 2, row iColNo. Only the Text column
    ''' feeds the item list, so the combo holds names only, in the order of strOrderField. On an
    ''' exception the error box is shown, nothing is installed, the row keeps its earlier cell and
    ''' False is returned.
    ''' </summary>
    Private Function getMasterSetCombo(ByRef bolEmptyItem As Boolean, _
                                       ByRef strViewName As String, _
                                       ByRef strCodeField As String, _
                                       ByRef strNameField As String, _
                                       ByRef strOrderField As String, _
                                       ByRef iColNo As Integer, _
                                       ByRef comboBoxCell As System.Windows.Forms.DataGridViewComboBoxCell) As Boolean
        Dim bolProcResult As Boolean = True
        Dim strSQL As String

        ' View and field names are concatenated inside brackets with no parameters. For example,
        ' the 受付区分マスタ call produces SELECT [c_key]AS[Code],[c_data]AS[Text] FROM [受付区分マスタ] ORDER
        ' BY [c_key] ASC;
        strSQL = "SELECT [" & strCodeField & "]AS[Code],[" & strNameField & "]AS[Text]" _
                 & " FROM [" & strViewName & "]" _
                 & " ORDER BY [" & strOrderField & "] ASC;"

        Dim rDataTable As System.Data.DataTable = Nothing
        Dim rRow As System.Data.DataRow
        Dim iCnt As Integer  'カウント変数
        Dim iNum As Integer = 1  '追加カウント変数
        Dim strText As String    '（仮）戻り値格納用
        Dim strMArray As New List(Of String)

        Try
            rDataTable = AppGlobal.DB.GetDataTable(strSQL)
            For iCnt = 0 To rDataTable.Rows.Count - 1 Step 1
                rRow = rDataTable.Rows(iCnt)
                '名称列の取得
                strText = Me.GetString(rRow.Item("Text"))
                ' Blank-name filtering applies to this one view. Other views keep blank names, so
                ' with bolEmptyItem their list can hold two blank entries.
                If strViewName = "投票事由マスタ" Then
                    '投票事由マスタであれば項目がスペースかを調べる
                    If Trim(strText) = "" Then
                        Continue For
                    Else
                        Call strMArray.Add(strText)   'コンボボックスにデータセット
                    End If
                Else
                    Call strMArray.Add(strText)   'コンボボックスにデータセット
                End If
            Next

            '空行を追加する
            If bolEmptyItem = True Then
                ' The blank choice is appended last, not first. Names A, B, C give the items A, B,
                ' C, "".
                strMArray.Add(String.Empty)
                iNum += 1
            End If

            '書き込み用に配列を定義する
            Dim strQueBox() As String
            strQueBox = strMArray.ToArray
            comboBoxCell.Items.AddRange(strQueBox)
            ' Reached only when the read and AddRange did not throw; any exception before this
            ' skips installing the cell.
            Me.DgvElectionList(2, iColNo) = comboBoxCell
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSQL)
            bolProcResult = False
        Finally
            ' The Finally block disposes the table on success and on error alike.
            If rDataTable IsNot Nothing Then
                rDataTable.Dispose()
                rDataTable = Nothing
            End If
        End Try
        Return bolProcResult
    End Function

    ''' <summary>
    ''' Reads two masters one after the other into one list. Each row becomes "Code:Text" (code 01
    ''' with name X gives "01:X"), with the first master's entries before the second's and an
    ''' optional blank at the end. A failure in the first read shows an error and sets False, but
    ''' the second read still runs, and any entries collected are still installed.
    ''' </summary>
    Private Function getDoubleMasterSetCombo(ByRef bolEmptyItem As Boolean, _
                                       ByRef strViewName1 As String, _
                                       ByRef strViewName2 As String, _
                                       ByRef strCodeField1 As String, _
                                       ByRef strCodeField2 As String, _
                                       ByRef strNameField1 As String, _
                                       ByRef strNameField2 As String, _
                                       ByRef strOrderField1 As String, _
                                       ByRef strOrderField2 As String, _
                                       ByRef iColNo As Integer, _
                                       ByRef comboBoxCell As System.Windows.Forms.DataGridViewComboBoxCell) As Boolean
        Dim bolProcResult As Boolean = True
        Dim strSQL As String

        Dim rDataTable As System.Data.DataTable = Nothing
        Dim rRow As System.Data.DataRow
        Dim iCnt As Integer  'カウント変数
        Dim iNum As Integer = 1  '追加カウント変数
        Dim strMArray As New List(Of String)
        Dim strCodeText1 As String    '（仮）戻り値格納用
        Dim strCodeText2 As String    '（仮）戻り値格納用

        strSQL = "SELECT [" & strCodeField1 & "]AS[Code],[" & strNameField1 & "]AS[Text]" _
                 & " FROM [" & strViewName1 & "]" _
                 & " ORDER BY [" & strOrderField1 & "] ASC;"
        Try
            rDataTable = AppGlobal.DB.GetDataTable(strSQL)
            For iCnt = 0 To rDataTable.Rows.Count - 1 Step 1
                rRow = rDataTable.Rows(iCnt)
                'コード１列の取得
                strCodeText1 = Me.GetString(rRow.Item("Code"))
                'コード２列の取得
                strCodeText2 = Me.GetString(rRow.Item("Text"))

                ' Despite the neighbouring comment, strCodeText2 holds the Text (name) column here
                ' and in the second loop.
                strMArray.Add(strCodeText1 & ":" & strCodeText2)
            Next
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSQL)
            bolProcResult = False
        Finally
            If rDataTable IsNot Nothing Then
                rDataTable.Dispose()
                rDataTable = Nothing
            End If
        End Try

        '２つめのマスタを読み込む
        strSQL = "SELECT [" & strCodeField2 & "]AS[Code],[" & strNameField2 & "]AS[Text]" _
                         & " FROM [" & strViewName2 & "]" _
                         & " ORDER BY [" & strOrderField2 & "] ASC;"
        Try
            rDataTable = AppGlobal.DB.GetDataTable(strSQL)
            For iCnt = 0 To rDataTable.Rows.Count - 1 Step 1
                rRow = rDataTable.Rows(iCnt)
                strCodeText1 = Me.GetString(rRow.Item("Code"))
                'コード２列の取得
                strCodeText2 = Me.GetString(rRow.Item("Text"))

                strMArray.Add(strCodeText1 & ":" & strCodeText2)
            Next

            '空行を追加する
            If bolEmptyItem = True Then
                ' The blank is appended inside the second Try, so it is missing if the second read
                ' throws.
                strMArray.Add(String.Empty)
                iNum += 1
            End If
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSQL)
            bolProcResult = False
        Finally
            If rDataTable IsNot Nothing Then
                rDataTable.Dispose()
                rDataTable = Nothing
            End If
        End Try

        '書き込み用に配列を定義する
        Try
            ' With an empty list the cell is not installed and row iColNo keeps its earlier cell.
            ' When bolEmptyItem is True and the second read succeeds, the list holds at least the
            ' blank, so installation always happens in that case.
            If Not strMArray.ToArray.Length <= 0 Then
                Dim strQueBox() As String
                strQueBox = strMArray.ToArray
                comboBoxCell.Items.AddRange(strQueBox)
                Me.DgvElectionList(2, iColNo) = comboBoxCell
            End If
        Catch ex As Exception
            ' strSQL still holds the second query here, so the error box shows that query even
            ' though this block only fills the cell.
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSQL)
            bolProcResult = False
        End Try

        Return bolProcResult
    End Function

    ''' <summary>
    ''' Returns the name whose code equals strCode. Rows are scanned in strOrderField order and the
    ''' first match wins; the comparison follows Option Compare Text, so it ignores case. No match
    ''' returns an empty string, and an exception shows the error box and returns "Err".
    ''' </summary>
    Private Function getStrMasterValue(ByRef strViewName As String, _
                                         ByRef strCodeField As String, _
                                         ByRef strNameField As String, _
                                         ByRef strOrderField As String, _
                                         ByRef strCode As String) As String

        Dim strRtn As String = String.Empty
        Dim rDataTable As System.Data.DataTable = Nothing
        Dim rRow As System.Data.DataRow
        Dim iCnt As Integer  'カウント変数
        Dim strSQL As String
        Dim strTmpCode As String  '（仮）戻り値格納用

        strSQL = "SELECT [" & strCodeField & "]AS[Code],[" & strNameField & "]AS[Text]" _
                 & " FROM [" & strViewName & "]" _
                 & " ORDER BY [" & strOrderField & "] ASC;"

        Try
            rDataTable = AppGlobal.DB.GetDataTable(strSQL)
            For iCnt = 0 To rDataTable.Rows.Count - 1 Step 1
                rRow = rDataTable.Rows(iCnt)
                'コード列の取得
                strTmpCode = Me.GetString(rRow.Item("Code"))

                '該当データの取得
                If strCode = strTmpCode Then
                    strRtn = Me.GetString(rRow.Item("Text"))
                    ' Returning from inside Try still runs the Finally block, so the table is
                    ' disposed on this path too.
                    Return strRtn
                End If
            Next
        Catch ex As Exception
            Me.ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex, strSQL)
            strRtn = "Err"
        Finally
            If rDataTable IsNot Nothing Then
                rDataTable.Dispose()
                rDataTable = Nothing
            End If
        End Try

        ' Reached with an empty string when no row matched, including when the view has no rows,
        ' or with "Err" after an exception.
        Return strRtn
    End Function

End Class
