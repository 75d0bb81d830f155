' Provides the dialog that sets, for one terminal, which wards (行政区) and counting districts (開票区)
' it covers, and stores that choice as rows in 汎用マスタ. Form_Load reads the constituency data, picks
' the ward mode (none, single or plural) and shrinks the layout to match; Form_Shown fills the
' lists and then sets the state to SHOWN. Changing a ward rebuilds the counting list from the
' selected wards. The update button replaces the terminal's rows in a retried serializable
' transaction. The shared mFormState ignores events fired while the lists are filled and sets when
' closing asks about discarding edits.
Imports System.Windows.Forms

Public Class 端末情報登録_管轄区設定
    Inherits 設定_Basis

    ''' <summary>端末</summary>
    Private mTerminal As TerminalSetting
    ''' <summary>選挙区設定データ</summary>
    Private mMstConstituency As Constituency
    ''' <summary>行政区選択モード</summary>
    Private mWardMode As WardMode

    ''' <summary>行政区選択モード定義</summary>
    Private Enum WardMode
        WARD_NONE = 0
        WARD_SINGLE_SELECT
        WARD_PLURAL_SELECT
    End Enum

    ''' <summary>画面の状態定義</summary>
    Private Enum FormState
        ''' <summary>
        ''' INITIALIZE_ERROR is the lowest value, so each "mFormState &lt; SHOWN" guard treats a
        ''' failed load the same as a form still initialising and ignores updates and list events.
        ''' </summary>
        INITIALIZE_ERROR = Int32.MinValue
        INITIALIZE = 0
        SHOWN = 1
        ''' <summary>
        ''' EDITING is above SHOWN; only this state makes FormClosing ask before discarding changes.
        ''' </summary>
        EDITING
    End Enum
    ''' <summary>画面の状態</summary>
    Private mFormState As FormState

    ''' <summary>
    ''' The parameterless constructor edits the application's own terminal, AppGlobal.Terminal.
    ''' </summary>
    Public Sub New()
        Me.New(AppGlobal.Terminal)
    End Sub
    Public Sub New(ByRef objTerminal As TerminalSetting)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        mTerminal = objTerminal

    End Sub

    ''' <summary>
    ''' 一覧ボタン押下イベント
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnPrint.Click
        PrintSetting()
    End Sub
    ''' <summary>
    ''' 閉じるボタン押下イベント
    ''' </summary>
    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnClose.Click

        Me.Close()

    End Sub
    ''' <summary>
    ''' 更新ボタン押下イベント
    ''' </summary>
    Private Sub BtnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnUpdate.Click

        ' Before Form_Shown finishes, or after a failed load, the lists are not filled, so the
        ' update is refused.
        If mFormState < FormState.SHOWN Then
            Return
        End If

        '選択されている行政区
        Dim selectWards As CodeItemString() = Nothing
        '選択されている開票区
        Dim selectWardCountings() As CodeItemString
        Dim isSaved As Boolean

        ' In WARD_NONE no ward is validated and selectWards stays Nothing, so saveToDatabase
        ' writes only counting rows.
        Select Case mWardMode
            Case WardMode.WARD_SINGLE_SELECT
                If CmbWardCode1.SelectedIndex >= 0 Then
                    Dim items(0) As CodeItemString
                    items(0) = DirectCast(CmbWardCode1.Items.Item(CmbWardCode1.SelectedIndex), CodeItemString)
                    selectWards = items
                Else
                    ShowErrorBox(AppGlobal.User, LblHWardCode1.Text + "を指定してください。")
                    CmbWardCode1.Focus()
                    Return
                End If

            Case WardMode.WARD_PLURAL_SELECT
                selectWards = getSelectedListItem(LstWardCode2)
                ' getSelectedListItem returns Nothing rather than an empty array when no row is
                ' checked, so both cases are tested.
                If selectWards Is Nothing OrElse selectWards.Count < 1 Then
                    ShowErrorBox(AppGlobal.User, LblHWardCode2.Text + "を選択してください。")
                    LstWardCode2.Focus()
                    Return
                End If

        End Select

        ' At least one counting district must be checked in every mode.
        selectWardCountings = getSelectedListItem(LstCountingCode)
        If selectWardCountings Is Nothing OrElse selectWardCountings.Count < 1 Then
            ShowErrorBox(AppGlobal.User, LblHCountingCode.Text + "を選択してください。")
            LstCountingCode.Focus()
            Return
        End If

        ' The form is disabled with a wait cursor during the save so list events cannot change the
        ' selection mid-transaction.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        '更新処理実施
        isSaved = saveToDatabase(selectWards, selectWardCountings)
        selectWards = Nothing
        selectWardCountings = Nothing

        ' The state returns to SHOWN after the save attempt, so closing won't ask about discarding
        ' until the next change.
        mFormState = FormState.SHOWN

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True


        If isSaved Then
            ShowInformationBox(Me, Me.Text + "を保存しました。")
        End If

    End Sub
    ''' <summary>
    ''' 行政区選択イベント
    ''' </summary>
    Private Sub CmbWardCode1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CmbWardCode1.SelectedIndexChanged

        ' Passing Nothing makes the counting list read the ward selection straight from the
        ' controls, since a combo box has no pending check state.
        changeWardSelectAction(Nothing)

    End Sub
    ''' <summary>
    ''' フォームクローズ後イベント
    ''' </summary>
    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Drops the references to the terminal and constituency data once the form is closed.
        mTerminal = Nothing
        mMstConstituency = Nothing

    End Sub

    ''' <summary>
    ''' フォームクローズ中イベント
    ''' </summary>
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only an edited form asks; ShowQuestionBox returning False cancels the close and keeps
        ' the dialog open.
        If mFormState = FormState.EDITING _
            AndAlso Not ShowQuestionBox(Me, "編集した設定を破棄しますか？", False) Then
            e.Cancel = True
            Return
        End If

    End Sub

    ''' <summary>
    ''' フォームロードイベント
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'エラーハンドリング用コントロール設定
        Me.InitializeErrorBox(Me, AppGlobal.System)

        ' Single-select is the default; the checks below may switch it to none or plural once the
        ' master data is read.
        mWardMode = WardMode.WARD_SINGLE_SELECT
        mFormState = FormState.INITIALIZE

        clearControl()

        Dim gotMasterData As Boolean

        ' A failed read marks the form as INITIALIZE_ERROR, so Form_Shown skips filling the
        ' controls and updates are refused.
        gotMasterData = getMasterData()
        If Not gotMasterData Then
            mFormState = FormState.INITIALIZE_ERROR
        End If

        '管轄区を設定することができるか？
        If gotMasterData Then
            ' Without explicit wards both ward panels are hidden and the counting list shows every
            ' counting district.
            If Not mMstConstituency.HasExplicitWard Then    '行政区不明な場合は管轄区エリア丸ごと削除
                mWardMode = WardMode.WARD_NONE

            ElseIf (mMstConstituency.CountWard > 1 AndAlso mTerminal IsNot Nothing _
                AndAlso mTerminal.UseTerminalPluralWard) Then

                ' Plural mode needs more than one ward and a terminal that allows plural wards; a
                ' missing terminal keeps single mode.
                mWardMode = WardMode.WARD_PLURAL_SELECT

            End If
        End If

        ' These offsets shrink the form by the space of the hidden panels; for example, with
        ' PnlEditWard2.Left = 10 and PnlEditCounting.Left = 260 in single mode, the counting panel
        ' moves to 10 and the form narrows by 250.
        Dim rightControlWidth As Integer = 0
        Dim bottomControlHeight As Integer = 0

        Select Case mWardMode
            Case WardMode.WARD_NONE, WardMode.WARD_SINGLE_SELECT
                '開票区エリアを左に移動
                rightControlWidth = PnlEditCounting.Left - PnlEditWard2.Left
                PnlEditWard2.Visible = False
                PnlEditCounting.Left = PnlEditWard2.Left
        End Select

        ' In none or plural mode the single-ward panel is hidden and the panels below move up by
        ' the gap between the two ward panels, and the form height shrinks by the same amount.
        Select Case mWardMode
            Case WardMode.WARD_NONE, WardMode.WARD_PLURAL_SELECT
                '行政区 ｴﾘｱ 1を上に移動
                bottomControlHeight = (PnlEditWard2.Top - PnlEditWard1.Top)
                PnlEditWard1.Visible = False
                PnlEditWard2.Top = PnlEditWard1.Top
                PnlEditCounting.Top = PnlEditWard2.Top
        End Select

        ' The button panel shifts up and narrows by the same offsets, and BtnClose moves left to
        ' stay at the right edge.
        Me.Width -= rightControlWidth
        Me.Height -= bottomControlHeight

        PnlButton.Top -= bottomControlHeight
        PnlButton.Width -= rightControlWidth
        BtnClose.Left -= rightControlWidth

        ' The list print button is only offered in plural mode.
        Select Case mWardMode
            Case WardMode.WARD_NONE, WardMode.WARD_SINGLE_SELECT
                BtnPrint.Visible = False
        End Select

        ' A missing terminal makes Form_Shown skip loading, since it reads mTerminal.ComputerName.
        If mTerminal Is Nothing Then
            mFormState = FormState.INITIALIZE_ERROR
        End If

        ' The form stays disabled until Form_Shown has filled the controls and re-enables it.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

    End Sub
    ''' <summary>
    ''' フォーム表示後イベント
    ''' </summary>
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Filling happens while the state is still INITIALIZE, so the SelectedIndexChanged and
        ' ItemCheck events raised by the fills return early and don't set EDITING; SHOWN is set
        ' only afterwards.
        If mFormState = FormState.INITIALIZE Then
            LblTerminal.Text = mTerminal.ComputerName

            ' Ward controls must be filled before counting, because the counting list is built
            ' from the ward selection just restored.
            showMasterDataWard(True)
            showMasterDataCounting(True)

            mFormState = FormState.SHOWN
        End If

        ' The form is re-enabled even after a load error so it can still be closed.
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub
    ''' <summary>
    ''' 開票区選択変更イベント
    ''' </summary>
    Private Sub LstCountingCode_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LstCountingCode.ItemCheck

        ' Check changes made while filling during load are ignored; any later change marks the
        ' form as edited.
        If mFormState < FormState.SHOWN Then
            Return
        End If

        mFormState = FormState.EDITING

    End Sub
    ''' <summary>
    ''' 行政区選択変更イベント
    ''' </summary>
    Private Sub LstWardCode2_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LstWardCode2.ItemCheck

        ' The event args are passed on because ItemCheck fires before the row's check state
        ' changes; showMasterDataCounting uses e.NewValue for that row.
        changeWardSelectAction(e)

    End Sub
    ''' <summary>
    ''' 行政区選択時動作
    ''' </summary>
    ''' <param name="eWard">選択状態変更オブジェクト</param>
    Private Sub changeWardSelectAction(ByRef eWard As System.Windows.Forms.ItemCheckEventArgs)

        ' Ward changes during the load fill must not rebuild the counting list or set EDITING.
        If mFormState < FormState.SHOWN Then
            Return
        End If

        ' Rebuilding the counting list discards its check states; the rebuild leaves every
        ' counting row checked (isSetDefault False).
        LstCountingCode.Enabled = False
        showMasterDataCounting(False, eWard) '再表示
        LstCountingCode.Enabled = True

        mFormState = FormState.EDITING

    End Sub
    ''' <summary>仮設定されている制御の未選択設定行を選択する</summary>
    ''' <param name="lstControl">対象リストコントロール</param>
    ''' <param name="isChecked">対象行選択状態</param>
    Private Sub clearCheckListSelect(ByRef lstControl As ControlBasisCheckedListbox, _
                                     ByRef isChecked As Boolean)

        ' Sets every row to the given state, not just unchecked ones; each call raises ItemCheck
        ' for each row.
        For lstIndex As Integer = 0 To lstControl.Items.Count - 1
            If isChecked Then
                lstControl.SetItemCheckState(lstIndex, CheckState.Checked)
            Else
                lstControl.SetItemCheckState(lstIndex, CheckState.Unchecked)
            End If
        Next

    End Sub
    ''' <summary>
    ''' 画面コントロールと内部変数を初期化する。
    ''' </summary>
    Private Sub clearControl()

        LblTerminal.Text = String.Empty

        ' DataSource is cleared before Items.Clear, as bound items can't be cleared directly.
        CmbWardCode1.DataSource = Nothing
        CmbWardCode1.Items.Clear()

        LstWardCode2.DataSource = Nothing
        LstWardCode2.Items.Clear()

        LstCountingCode.DataSource = Nothing
        LstCountingCode.Items.Clear()

    End Sub
    ''' <summary>
    ''' データの取得を行う。
    ''' </summary>
    ''' <returns>処理が異常終了した場合はFalseを返す。</returns>
    Private Function getMasterData() As Boolean

        ' Without a database object this returns False with no message.
        If AppGlobal.DB Is Nothing Then
            Return False
        End If

        Dim ex As MessageDialogErrorException = Nothing

        If ex Is Nothing Then
            Try
                '選挙区設定データ
                mMstConstituency = New Constituency()
                mMstConstituency.GetData(AppGlobal.DB)
            Catch e As MessageDialogErrorException
                ex = e
            Catch e As Exception
                ex = New ExceptionCommon(e.Message, e)
            End Try
        End If

        ' Any read error is reported only when the database reports IsCreated; either way the
        ' result is False.
        If ex IsNot Nothing AndAlso AppGlobal.DB.IsCreated() Then
            ShowErrorBox(AppGlobal.User, "情報の取得中にエラーが発生しました。", ex)
        End If

        Return ex Is Nothing

    End Function
    ''' <summary>
    ''' 選択チェック行を取得する。
    ''' </summary>
    ''' <param name="lstControl">対象リストコントロール</param>
    ''' <returns>選択されたオブジェクト配列</returns>
    Private Function getSelectedListItem(ByRef lstControl As ControlBasisCheckedListbox) As CodeItemString()

        ' Collects the rows whose state is Checked; Indeterminate rows are skipped. An array is
        ' returned only when at least one row matched, else Nothing.
        Dim AL As New ArrayList

        For lstIdx As Integer = 0 To lstControl.Items.Count - 1
            If lstControl.GetItemCheckState(lstIdx) = CheckState.Checked Then
                AL.Add(lstControl.Items.Item(lstIdx))
            End If
        Next

        Dim retArray As CodeItemString() = Nothing

        If AL.Count > 0 Then
            ReDim retArray(AL.Count - 1)
            For i As Integer = 0 To AL.Count - 1
                retArray(i) = DirectCast(AL.Item(i), CodeItemString)
            Next

        End If
        AL.Clear()
        AL = Nothing

        Return retArray

    End Function
    ''' <summary>
    ''' 選択されているデータの保存
    ''' </summary>
    ''' <param name="datWards">対象行政区</param>
    ''' <param name="datCountings">対象開票区</param>
    ''' <returns>成功したらTrue</returns>
    Private Function saveToDatabase(ByRef datWards() As CodeItemString, _
                                    ByRef datCountings() As CodeItemString) As Boolean


        ' The database layer returns transactions and commands as arrays, paired by index below,
        ' so each statement runs on every connection it holds.
        Dim trans() As Data.Common.DbTransaction = Nothing
        Dim Cmds() As Data.Common.DbCommand = Nothing
        Dim sqlStr As String = String.Empty
        Dim ex As MessageDialogErrorException = Nothing
        Dim isCommitted As Boolean = False
        Dim retryCount As Integer = 0

        ' Loops until committed or an error is recorded; a retryable failure leaves both unset and
        ' goes around again after a pause.
        While (Not isCommitted And ex Is Nothing)
            Try
                AppGlobal.DB.OpenConnection(False)   'オープン
                ' Serializable isolation holds the delete and inserts together while other
                ' terminals may write the same table.
                trans = AppGlobal.DB.GetDataTransaction(Data.IsolationLevel.Serializable)
                Cmds = AppGlobal.DB.GetDataCommand()
                For idx As Integer = 0 To trans.Length - 1
                    Cmds(idx).Transaction = trans(idx)
                Next

                Dim cmdCode As String = GetSqlStringValue(mTerminal.ComputerName)
                Dim cmdTerminalID As String = GetSqlStringValue(mMstConstituency.TerminalRestrictionID)
                Dim cmdUser As String = GetSqlStringValue(AppGlobal.User.UserID)

                ' Every row for this ID and terminal is deleted first, so the inserts below
                ' replace the terminal's whole setting rather than adding to it.
                sqlStr = "DELETE FROM [汎用マスタ] WHERE [ID]=" + cmdTerminalID + " AND [設定端末]=" + cmdCode + ";"
                AppGlobal.DB.ExecuteCommandSql(Cmds, sqlStr)

                ' Every value of TerminalAcceptCodeKind is visited and its integer value is stored
                ' in CodeI. Kinds other than 行政区 and 開票区 get no codes and write no rows. The
                ' DirectCast requires the enum's underlying type to be Integer.
                Dim codeKinds() As Integer = _
                    DirectCast([Enum].GetValues(GetType(Constituency.TerminalAcceptCodeKind)), Integer())

                ' Each ward and counting code becomes one row, with CodeI set to the kind's
                ' integer value and CodeS to the code; e.g. two wards and three counting districts
                ' write five rows.
                For Each codeKind As Integer In codeKinds
                    Dim codeDatas() As CodeItemString = Nothing
                    Select Case codeKind
                        Case Constituency.TerminalAcceptCodeKind.行政区
                            codeDatas = datWards
                        Case Constituency.TerminalAcceptCodeKind.開票区
                            codeDatas = datCountings
                    End Select

                    ' In WARD_NONE datWards is Nothing, so no ward rows are written.
                    If Not codeDatas Is Nothing Then
                        For Each codeData As CodeItemString In codeDatas
                            sqlStr = "INSERT INTO [汎用マスタ]([ID],[設定端末],[CodeI],[CodeS],[UpdateTime],[UpdateUser])VALUES(" + cmdTerminalID + "," + cmdCode + "," + codeKind.ToString()
                            sqlStr += "," + GetSqlStringValue(codeData.Code)
                            sqlStr += "," + AppGlobal.DB.GetServerNowSql()
                            sqlStr += "," + cmdUser + ");"
                            AppGlobal.DB.ExecuteCommandSql(Cmds, sqlStr)
                        Next
                    End If
                Next

                isCommitted = True

            Catch ex1 As OleDb.OleDbException
                ' Only the first error's native code is checked; the two codes listed are retried,
                ' any other code fails at once.
                Select Case ex1.Errors(0).NativeError
                    Case -544083682, -67306500
                        ' retryCount starts at 0 and rises after each failed pass, so a listed
                        ' error ends the loop on its fourth consecutive occurrence (retryCount 3),
                        ' after three 500 ms waits.
                        If retryCount >= 3 Then
                            ex = New ExceptionDbUpdate("他の端末がデータにアクセス中です。↓しばらく待ってから再度実行してください。", ex1, sqlStr)
                        End If

                    Case Else
                        ex = New ExceptionDbUpdate(ex1.Message, ex1, sqlStr)
                End Select

            Catch ex2 As Exception
                ex = New ExceptionDbUpdate(ex2.Message, ex2, sqlStr)
            End Try 'Catch

            ' Commits only when the whole pass succeeded; otherwise each transaction is rolled
            ' back, including before a retry. A failure here replaces any earlier error.
            Try
                If Not trans Is Nothing Then
                    For idx As Integer = 0 To trans.Length - 1
                        If ex Is Nothing And isCommitted Then
                            trans(idx).Commit()
                        Else
                            trans(idx).Rollback()
                        End If
                    Next
                End If
            Catch ex3 As Exception
                ex = New ExceptionDbConnect(ex3.Message, ex3)
            End Try

            ' The connection is closed and commands and transactions disposed after every pass, so
            ' each retry opens fresh ones.
            If AppGlobal.DB.IsOpened() Then
                AppGlobal.DB.CloseConnection(False) 'クローズ
            End If

            If Not Cmds Is Nothing Then
                For idx As Integer = 0 To Cmds.Length - 1
                    Cmds(idx).Dispose()
                    Cmds(idx) = Nothing
                Next
                Cmds = Nothing
            End If

            If Not trans Is Nothing Then
                For idx As Integer = 0 To trans.Length - 1
                    trans(idx).Dispose()
                    trans(idx) = Nothing
                Next
                trans = Nothing
            End If

            ' Reached only by a retryable error with fewer than three retries so far: wait 500 ms
            ' and try again.
            If ex Is Nothing And Not isCommitted Then
                System.Threading.Thread.Sleep(500)
                retryCount += 1
            End If

        End While 'While

        ' The error box is also given the SQL text recorded at the time of failure.
        If Not ex Is Nothing Then
            ShowErrorBox(AppGlobal.User, "情報の保存中にエラーが発生しました。", ex, ex.SqlString)
        End If

        Return ex Is Nothing
    End Function
    ''' <summary>
    ''' 行政区設定部表示作成
    ''' </summary>
    ''' <param name="isSetDefault">初期値設定</param>
    Private Sub showMasterDataWard(ByRef isSetDefault As Boolean)


        ' The same ward array feeds whichever control the mode uses; WARD_NONE binds neither.
        Dim cdds() As CodeItemString = mMstConstituency.GetWardArray()
        Select Case mWardMode
            Case WardMode.WARD_SINGLE_SELECT
                CmbWardCode1.DataSource = cdds
                CmbWardCode1.ValueMember = "Code"
                CmbWardCode1.DisplayMember = "Text"

            Case WardMode.WARD_PLURAL_SELECT
                LstWardCode2.DataSource = cdds
                LstWardCode2.ValueMember = "Code"
                LstWardCode2.DisplayMember = "Text"
        End Select

        ' Binding may select a row, so the selection is reset to none before the stored defaults
        ' are applied.
        Select Case mWardMode
            Case WardMode.WARD_SINGLE_SELECT
                CmbWardCode1.SelectedIndex = -1

            Case WardMode.WARD_PLURAL_SELECT
                clearCheckListSelect(LstWardCode2, False)

        End Select

        If Not isSetDefault Then
            Return
        End If

        ' Stored ward codes are matched to list rows by code; stored codes missing from the ward
        ' array are ignored.
        Dim selectedWardCodes() As String = mMstConstituency.GetTerminalWardCodes(mTerminal.ComputerName)
        For idx As Integer = 0 To selectedWardCodes.Length - 1
            For dataIdx As Integer = 0 To cdds.Length - 1
                If selectedWardCodes(idx).Equals(cdds(dataIdx).Code) Then
                    Select Case mWardMode
                        Case WardMode.WARD_SINGLE_SELECT
                            ' The combo box holds one ward, so the first stored code that matches
                            ' ends the search.
                            CmbWardCode1.SelectedIndex = dataIdx
                            Return

                        Case WardMode.WARD_PLURAL_SELECT
                            LstWardCode2.SetItemCheckState(dataIdx, CheckState.Checked)
                    End Select
                End If
            Next
        Next

    End Sub
    ''' <summary>開票区設定部表示作成</summary>
    ''' <param name="isSetDefault">初期値設定</param>
    Private Sub showMasterDataCounting(ByRef isSetDefault As Boolean)

        ' Nothing means no pending check change, so the current check states are read as they
        ' stand.
        showMasterDataCounting(isSetDefault, Nothing)

    End Sub
    ''' <summary>開票区設定部表示作成</summary>
    ''' <param name="isSetDefault">初期値設定</param>
    ''' <param name="eWard">行政区選択状態変更オブジェクト</param>
    Private Sub showMasterDataCounting(ByRef isSetDefault As Boolean, _
                                       ByRef eWard As System.Windows.Forms.ItemCheckEventArgs)

        ' Gathers the codes of the currently selected wards, which decide which counting districts
        ' are listed.
        Dim selectWards As New ArrayList

        Select Case mWardMode
            Case WardMode.WARD_SINGLE_SELECT
                If CmbWardCode1.SelectedIndex >= 0 Then
                    selectWards.Add(DirectCast(CmbWardCode1.Items(CmbWardCode1.SelectedIndex), CodeItemString).Code)
                End If

            Case WardMode.WARD_PLURAL_SELECT

                Dim idx As Integer
                For idx = 0 To LstWardCode2.Items.Count - 1
                    Dim itemCheckState As CheckState
                    itemCheckState = LstWardCode2.GetItemCheckState(idx)
                    ' In ItemCheck the row's state hasn't changed yet, so its new value from the
                    ' event args replaces the stored state; e.g. checking row 2 counts row 2 as
                    ' Checked now.
                    If Not eWard Is Nothing AndAlso eWard.Index = idx Then
                        itemCheckState = eWard.NewValue
                    End If

                    If itemCheckState = CheckState.Checked Then
                        selectWards.Add(DirectCast(LstWardCode2.Items(idx), CodeItemString).Code)
                    End If
                Next

        End Select

        Dim lstCoutings As New ArrayList

        ' WARD_NONE lists every counting district; other modes list each selected ward's districts
        ' in ward order, so a district in two selected wards appears twice and none are listed if
        ' no ward is selected.
        Select Case mWardMode
            Case WardMode.WARD_NONE
                Dim codeStrings() As CodeItemString = mMstConstituency.GetCountingArray()
                For idx As Integer = 0 To codeStrings.Count - 1
                    lstCoutings.Add(codeStrings(idx))
                Next
            Case Else
                For wardIdx As Integer = 0 To selectWards.Count - 1
                    Dim codeStrings() As CodeItemString = mMstConstituency.GetWardCountingArray(DirectCast(selectWards(wardIdx), String))
                    For idx As Integer = 0 To codeStrings.Length - 1
                        lstCoutings.Add(codeStrings(idx))
                    Next
                Next
        End Select

        ' Display and value members are set only when there are items to show.
        LstCountingCode.DataSource = lstCoutings
        If lstCoutings.Count > 0 Then
            LstCountingCode.ValueMember = "Code"
            LstCountingCode.DisplayMember = "Text"
        End If

        ' On first load every row starts unchecked and the stored codes are checked below; on a
        ' ward change every row is checked.
        clearCheckListSelect(LstCountingCode, Not isSetDefault)

        ' Each list row matching a stored counting code is checked, including each duplicate of
        ' the same code.
        If isSetDefault Then
            Dim selectedKaihyoCodes() As String = mMstConstituency.GetTerminalCountingCodes(mTerminal.ComputerName)
            For idx As Integer = 0 To selectedKaihyoCodes.Length - 1
                For codeIdx As Integer = 0 To lstCoutings.Count - 1
                    If selectedKaihyoCodes(idx).Equals(DirectCast(lstCoutings.Item(codeIdx), CodeItemString).Code) Then
                        LstCountingCode.SetItemCheckState(codeIdx, CheckState.Checked)
                    End If
                Next
            Next
        End If

        selectWards.Clear()
        selectWards = Nothing
    End Sub
    ''' <summary>
    ''' 設定データの印刷を行う。
    ''' </summary>
    Private Sub PrintSetting()

        Dim x(,) As Integer
        ReDim x(28, 999)

        Dim strPrintData As String                                                  '印刷するデータ（たてに並んでる数字に対応）
        Dim objSize(16) As Size
        Dim dtNow As String

        Dim a(999) As String
        Dim b(999) As String

        Dim book As New ExcelCreator6.XlsxCreator
        Dim cnt As Integer = Integer.MinValue
        Dim FileSaveName As String = ""
        Dim TempName As String = ""

        Dim sqlStr As String = String.Empty
        Dim tblPrint As DataTable = Nothing

        Try
            dtNow = AppGlobal.Format.ToJP(Today(), AppGlobal.System.PrtDateFormat, EraNameTextKind.UPPER) &
                " " &
                Microsoft.VisualBasic.Compatibility.VB6.Support.Format(Now(), "hh:mm:ss")

            ' Reads the stored rows whose CodeI is 2 for this restriction ID, names the counting
            ' code and its wards by outer joins, and sorts by terminal then code; a code in
            ' several wards gives one row per ward.
            sqlStr = "SELECT T01.設定端末,T01.CodeI,T01.CodeS,T04.行政区名,T03.開票区名 FROM (((汎用マスタ AS T01 "
            sqlStr = sqlStr _
                   & "LEFT JOIN 開票区情報 AS T03 ON T01.CodeS = T03.開票区コード) "
            sqlStr = sqlStr _
                   & "LEFT JOIN 行政区内開票区情報 AS T02 ON T03.開票区コード = T02.開票区コード) "
            sqlStr = sqlStr _
                   & "LEFT JOIN 行政区情報 AS T04 ON T02.行政区コード = T04.行政区コード) "
            sqlStr = sqlStr _
                   & "WHERE T01.ID = '" & mMstConstituency.TerminalRestrictionID & "' AND T01.CodeI = 2 "
            sqlStr = sqlStr _
                   & "ORDER BY T01.設定端末,T01.CodeS;"
            tblPrint = AppGlobal.DB.GetDataTable(sqlStr)


            ' With no rows nothing is created or shown.
            If tblPrint.Rows.Count > 0 Then
                ' The template file of this name and a temporary copy of it are used, so the
                ' template itself is never written.
                FileSaveName = "管轄区設定一覧"
                '雛形ファイルの存在する位置を設定
                Dim ReportIcp As String = System.IO.Path.Combine(GetXlsDirectoryPath(), FileSaveName & ".xlsx")

                'ファイルの存在しない場合
                If Not My.Computer.FileSystem.FileExists(ReportIcp) Then
                    'メッセージを表示して終了
                    System.Windows.Forms.MessageBox.Show("印刷ﾃﾞｰﾀ用ファイルを取得できません。", "印刷", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    Return
                End If

                '一時的に使うファイル名の取得
                TempName = calvolinCommon.GetTempXLSName(FileSaveName, ".xlsx")

                '一時的に使うファイルがあった場合
                If My.Computer.FileSystem.FileExists(TempName) Then
                    '削除
                    My.Computer.FileSystem.DeleteFile(TempName)
                End If

                '一時的に使うファイルを作成
                FileCopy(ReportIcp, TempName)


                'ｴｸｾﾙ、ワークブック、ワークシート、出力行数の設定
                With book
                    .OpenBook(TempName, "")

                    ' Each marker's position gives the column (Width) and first data row (Height)
                    ' for that field.
                    objSize(0) = .GetVarNamePos("**PC名", 0)
                    objSize(1) = .GetVarNamePos("**行政区名", 0)
                    objSize(2) = .GetVarNamePos("**開票区名", 0)

                    'データ件数が雛形の行数より多ければ、行を挿入して書式をコピー
                    If tblPrint.Rows.Count > 3 Then
                        ' The template has room for three rows; extra rows are inserted and the
                        ' first data row's format copied down, e.g. five rows add two rows,
                        ' formatted like row Height+1.
                        .RowInsert(objSize(0).Height + 2, tblPrint.Rows.Count - 3)
                        For i As Integer = 1 To tblPrint.Rows.Count - 3
                            .RowCopy(objSize(0).Height + 1, objSize(0).Height + 1 + i)
                        Next
                    End If

                    'データの書き込み
                    For cnt = 0 To tblPrint.Rows.Count - 1
                        '端末名
                        .Pos(objSize(0).Width, objSize(0).Height + cnt).Str = tblPrint.Rows(cnt).Item("設定端末").ToString.Trim
                        '行政区名
                        .Pos(objSize(1).Width, objSize(1).Height + cnt).Str = tblPrint.Rows(cnt).Item("行政区名").ToString.Trim
                        '開票区名
                        .Pos(objSize(2).Width, objSize(2).Height + cnt).Str = tblPrint.Rows(cnt).Item("開票区名").ToString.Trim
                    Next
                    ' Saves the filled temporary workbook before printing and copying it.
                    .CloseBook(True)
                End With

                book.Dispose()                                          'ここでオブジェクトを解放しないと他のエクセルを開く際に開けなくなる事がある

                '設定画面用(設定ダイアログが使われているため)
                アクセスレポート印刷.ExcelPrint(True, TempName)

                System.Windows.Forms.Application.DoEvents()

                ' The suggested file name adds a timestamp down to seconds so repeated exports
                ' don't collide.
                SaveDlg.Title = "ファイル出力先の選択"
                SaveDlg.Filter = "Excelファイル(*.xls)|*.xls|すべてのファイル(*.*)|*.*"
                SaveDlg.FilterIndex = 1
                SaveDlg.FileName = FileSaveName & "_" & Now().ToString("yyyyMMddHHmmss") & ".xlsx"
                ' The chosen file gets a copy of the list before the temporary copy goes.
                If SaveDlg.ShowDialog() = DialogResult.OK Then My.Computer.FileSystem.CopyFile(TempName, SaveDlg.FileName, True)

                ' The temporary copy is removed whether or not a file was saved.
                My.Computer.FileSystem.DeleteFile(TempName)
            End If

        Catch e As Exception
            ' On any error the workbook object is released and the error text shown, with the
            ' application description as the title.
            book.Dispose()                                          'ここでオブジェクトを解放しないと他のエクセルを開く際に開けなくなる事がある
            MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, My.Application.Info.Description)

            Exit Sub
        End Try
    End Sub
End Class
