' Lets the user view and edit a municipality's contact details and its bank transfer settings.
' Both are kept as coded rows of 自治体情報マスタ and shown in two two-column grids. Form_Shown calls
' showSetting, which reads the rows through getLocalInfoData into two structures and builds one
' grid row per TargetInformation, keeping each editor cell on that entry. BtnUpdate_Click checks
' the date, copies the cells back with getInputData, builds a DELETE plus 18 INSERTs in
' getSqlArray and runs them in canSqlCommand, which commits or rolls back as a whole. Grid row
' indexes, list positions, the row constants and CodeI values must all keep the same order.
Option Compare Text
Option Explicit On
Imports System.Data.Common

Public Class 自治体情報設定

    Inherits 設定_Basis

    ''' <summary>
    ''' Holds the six contact strings on their way between the database and DgvUSER01.
    ''' getLocalInfoData fills it from CodeI 1–6, showSetting shows it, getInputData overwrites it
    ''' from the cells, and getSqlArray writes it back under the same codes.
    ''' </summary>
    Private Structure JITITAI_DATA
        '住所
        Dim 住所 As String
        '電話番号
        Dim 電話番号 As String
        '電話番号2
        Dim 電話番号2 As String
        'FAX
        Dim FAX As String
        'メールアドレス
        Dim MailAddress As String
        'ホームページアドレス
        Dim HPURL As String
    End Structure

    ''' <summary>
    ''' Holds the twelve transfer settings behind DgvUSER02, read from and written to CodeI 7–18.
    ''' Every member is text kept in the DataS column except 振込指定日, which lives in DataD. A Date
    ''' member left at its default equals Date.MinValue, which showSetting shows as an empty cell.
    ''' </summary>
    Private Structure FURIKOMI_DATA

        '事業主番号（ゆうちょ銀行振込データ出力）
        Dim 事業主番号 As String
        '事業主名（ゆうちょ銀行）
        Dim 事業主名 As String
        '取扱局番号（ゆうちょ銀行）
        Dim 取扱局番号 As String
        '委託者コード（民間金融機関振込データ出力）
        Dim 委託者コード As String
        '振込依頼人名（民間金融機関）
        Dim 振込依頼人名 As String
        '預金種目
        Dim 預金種目 As String
        '口座番号
        Dim 口座番号 As String
        '指定金融機関コード
        Dim 指定金融機関コード As String
        '指定金融機関支店コード
        Dim 指定金融機関支店コード As String
        '振込データヘッダレコード種別コード（未登録時は不使用
        Dim 振込種別コード As String
        '処理手数料（未登録時は“0”）
        Dim 処理手数料 As String
        '振込指定日
        Dim 振込指定日 As Date
    End Structure

    ''' <summary>
    ''' IDs of the first grid's items, used by showSetting and getInputData to route values. Row
    ''' order comes from TARGETINFO_USER01, and the saved CodeI is the position plus one, so these
    ''' values 0–5 coincide with the row indexes and with CodeI minus one.
    ''' </summary>
    Private Enum TargetUSER01
        Address = 0     '自治体の住所
        PhoneNo1 = 1    '自治体の電話番号
        PhoneNo2 = 2    '自治体の電話番号２（内線番号）
        FAXNo = 3       '自治体のFAX番号
        MailAddress = 4 '自治体のメールアドレス
        HomePageURL = 5 '自治体のホームページのURL
    End Enum

    ''' <summary>
    ''' IDs of the second grid's items, numbered from 100 so they never collide with TargetUSER01.
    ''' They are not row indexes: 振込指定日 is ID 111 but sits in row 11 (mPaymentDay) and is saved as
    ''' CodeI 18.
    ''' </summary>
    Private Enum TargetUSER02
        事業主番号 = 100          '事業主番号（ゆうちょ銀行振込データ出力）
        事業主名 = 101           '事業主名（ゆうちょ銀行）
        取扱局番号 = 102          '取扱局番号（ゆうちょ銀行）
        委託者コード = 103        '委託者コード（民間金融機関振込データ出力）
        振込依頼人名 = 104        '振込依頼人名（民間金融機関）
        預金種目 = 105          '預金種目
        口座番号 = 106          '口座番号
        指定金融機関コード = 107     '指定金融機関コード
        指定金融機関支店コード = 108  '指定金融機関支店コード
        振込種別コード = 109      '振込データヘッダレコード種別コード（未登録時は不使用）
        処理手数料 = 110        '処理手数料（未登録時は“0”）
        振込指定日 = 111        '振込指定日
    End Enum

    ''' <summary>
    ''' getMasterTable turns these members into the 預金種目 combo choices, with each code equal to the
    ''' value plus one. So 普通 is stored as "1" and 当座 as "2", and renumbering a member changes what
    ''' gets stored.
    ''' </summary>
    Private Enum ItemDeposit As Integer
        '*********************************************
        ' 内容：預金種目
        '       列挙して任意の選択肢を設定できます。
        '       また、Enumで一覧を作る事により、
        '       ListのAdd等の処理がまとめて行う事が
        '       出来、便利です。
        '       各内容の追加/削除は、以下に行ってください。
        '*********************************************
        普通 = 0
        当座 = 1
    End Enum

    ''' <summary>
    ''' Describes one grid row: the label shown in the name column, the enum ID used to route its
    ''' value, and the editor cell that showSetting creates and places in the grid. The same
    ''' instances live in the TARGETINFO arrays, so each showSetting call replaces their EditCell.
    ''' </summary>
    Private Class TargetInformation
        Private mID As Integer
        Private mText As String
        Private mEditCell As DataGridViewCell           '編集するDataGridViewCell
        ''' <summary>
        ''' strText is taken ByRef but only read. EditCell starts as Nothing, so EditValueString
        ''' gives an empty string until showSetting assigns a cell.
        ''' </summary>
        Public Sub New(ByRef strText As String, ByVal intID As Integer)
            Me.mID = intID
            Me.mText = strText
            Me.mEditCell = Nothing
        End Sub

        Public ReadOnly Property ID() As Integer
            Get
                Return Me.mID
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return Me.mText
            End Get
        End Property

        Public Property EditCell() As DataGridViewCell
            Get
                Return Me.mEditCell
            End Get
            Set(ByVal value As DataGridViewCell)
                Me.mEditCell = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the cell's live Value, an Object converted to String. A cell whose Value is
        ''' Nothing yields Nothing, which getStrSql later writes as SQL NULL. For the 預金種目 combo
        ''' this is the selected code such as "1", not the displayed name.
        ''' </summary>
        Public ReadOnly Property EditValueString() As String
            Get
                If (Me.mEditCell IsNot Nothing) Then
                    Return Me.mEditCell.Value
                Else
                    Return String.Empty
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Both grids have two columns: the read-only label at index 0 and the editable value at index
    ''' 1. Every cell lookup and every editing-event check here uses these two indexes.
    ''' </summary>
    Private Const COLIDX_NAME As Integer = 0                                    '項目名のカラムインデックス
    Private Const COLIDX_EDIT As Integer = 1                                    '項目内容のカラムインデックス

    ''' <summary>
    ''' The order of this array is the row order of DgvUSER01. Positions 0–5 must match
    ''' mAddress..mHomePageURL, which the key filter treats as row indexes, and getSqlArray's CodeI
    ''' 1–6.
    ''' </summary>
    Private TARGETINFO_USER01 As TargetInformation() = _
                    {New TargetInformation("自治体の住所", CInt(TargetUSER01.Address)), _
                     New TargetInformation("自治体の電話番号", CInt(TargetUSER01.PhoneNo1)), _
                     New TargetInformation("自治体の電話番号２（内線番号）", CInt(TargetUSER01.PhoneNo2)), _
                     New TargetInformation("自治体のFAX番号", CInt(TargetUSER01.FAXNo)), _
                     New TargetInformation("自治体のメールアドレス", CInt(TargetUSER01.MailAddress)), _
                     New TargetInformation("自治体のホームページのURL", CInt(TargetUSER01.HomePageURL))}

    ''' <summary>
    ''' The order of this array is the row order of DgvUSER02 and must match mProjectNo..mPaymentDay
    ''' and getSqlArray's cases 1–12 (CodeI 7–18). For example, 口座番号 is position 6, row 6, case 7
    ''' and CodeI 13. DgvUSER02_CellEndEdit also compares the last entry's label as text.
    ''' </summary>
    Private TARGETINFO_USER02 As TargetInformation() = _
                    {New TargetInformation("事業主番号（ゆうちょ銀行振込データ出力）", CInt(TargetUSER02.事業主番号)), _
                     New TargetInformation("事業主名（ゆうちょ銀行）", CInt(TargetUSER02.事業主名)), _
                     New TargetInformation("取扱局番号（ゆうちょ銀行）", CInt(TargetUSER02.取扱局番号)), _
                     New TargetInformation("委託者コード（民間金融機関振込データ出力）", CInt(TargetUSER02.委託者コード)), _
                     New TargetInformation("振込依頼人名（民間金融機関）", CInt(TargetUSER02.振込依頼人名)), _
                     New TargetInformation("預金種目", CInt(TargetUSER02.預金種目)), _
                     New TargetInformation("口座番号", CInt(TargetUSER02.口座番号)), _
                     New TargetInformation("指定金融機関コード", CInt(TargetUSER02.指定金融機関コード)), _
                     New TargetInformation("指定金融機関支店コード", CInt(TargetUSER02.指定金融機関支店コード)), _
                     New TargetInformation("振込データヘッダレコード種別コード（未登録時は不使用）", CInt(TargetUSER02.振込種別コード)), _
                     New TargetInformation("処理手数料", CInt(TargetUSER02.処理手数料)), _
                     New TargetInformation("振込指定日", CInt(TargetUSER02.振込指定日))}
    '自治体情報保持時
    Private mTargets1 As ArrayList          '表示対象となる項目（リスト）01
    '口座情報保持時
    Private mTargets2 As ArrayList          '表示対象となる項目（リスト）02
    ''' <summary>
    ''' Key-filter mode shared by the two EditingControlShowing handlers and TextBox_KeyPress. True
    ''' restricts typing to digits and one period, and False lets every key through. It is set each
    ''' time an editor opens, so it follows the cell being edited.
    ''' </summary>
    Private mbinput As Boolean = True
    ''' <summary>
    ''' Working copies of the stored values. getLocalInfoData fills them, getInputData replaces them
    ''' from the grids, and showSetting and getSqlArray read them.
    ''' </summary>
    Private dFurikomiData As FURIKOMI_DATA
    Private dJititaiData As JITITAI_DATA
    ''' <summary>
    ''' Row indexes in DgvUSER01. They are valid because showSetting adds rows in TARGETINFO_USER01
    ''' order.
    ''' </summary>
    Private Const mAddress As Integer = 0       '自治体の住所
    Private Const mPhoneNo1 As Integer = 1      '自治体の電話番号
    Private Const mPhoneNo2 As Integer = 2      '自治体の電話番号２（内線番号）
    Private Const mFAXNo As Integer = 3         '自治体のFAX番号
    Private Const mMailAddress As Integer = 4   '自治体のメールアドレス
    Private Const mHomePageURL As Integer = 5   '自治体のホームページのURL

    ''' <summary>
    ''' Row indexes in DgvUSER02, in TARGETINFO_USER02 order. mManageFee (10) also serves as the
    ''' maximum input length of several text cells in showSetting.
    ''' </summary>
    Private Const mProjectNo As Integer = 0         '事業主番号
    Private Const mprojectName As Integer = 1       '事業主名
    Private Const mPostNo As Integer = 2            '取扱局番号
    Private Const mTrustCode As Integer = 3         '委託者コード
    Private Const mPaymentName As Integer = 4       '振込依頼人名
    Private Const mDepositItem As Integer = 5       '預金種目
    Private Const mAccountNo As Integer = 6         '口座番号
    Private Const mFinanceOrgCode As Integer = 7    '指定金融機関コード
    Private Const mFinanceOrgBranchCode As Integer = 8  '指定金融機関支店コード
    Private Const mPaymentItemCode As Integer = 9   '振込種別コード
    Private Const mManageFee As Integer = 10         '処理手数料
    Private Const mPaymentDay As Integer = 11        '振込指定日

    ''' <summary>
    ''' Sets up the error box and empty grids, then leaves the form disabled under a wait cursor.
    ''' Form_Shown re-enables it after loading, so nothing can be edited before the grids are built.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'エラーボックスの生成
        Call InitializeErrorBox(Me, AppGlobal.System)

        DgvUSER01.Rows.Clear()
        DgvUSER01.ScrollBars = ScrollBars.None

        DgvUSER02.Rows.Clear()
        DgvUSER02.ScrollBars = ScrollBars.None

        '項目情報を保持するコレクション初期化
        mTargets1 = New ArrayList
        mTargets2 = New ArrayList


        ' The seal button appears only for SystemBefore with UseOfficialSeal, and not when
        ' PluralWard and UseTerminalRestriction are both on. When the outer test passes but the
        ' inner one fails, Visible keeps whatever the designer set.
        If (AppGlobal.System.SystemBefore = True And AppGlobal.System.UseOfficialSeal = True) Then

            If Not (AppGlobal.System.PluralWard = True And AppGlobal.System.UseTerminalRestriction = True) Then

                BtnSeal.Visible = True

            End If

        Else
            BtnSeal.Visible = False
        End If

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

    End Sub

    ''' <summary>
    ''' Loading runs here rather than in Load, so the form is already on screen while the database
    ''' is read. The form is re-enabled even when showSetting fails; in that case the grids are
    ''' empty and BtnUpdate is disabled.
    ''' </summary>
    Private Sub Form_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Call showSetting()      '現在の設定を表示

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Empties and releases the two item lists and the error box created in Form_Load. The
    ''' TargetInformation objects themselves stay referenced by the TARGETINFO arrays.
    ''' </summary>
    Private Sub Form_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        'オブジェクトの破棄
        If (mTargets1 IsNot Nothing) Then
            Call mTargets1.Clear()
            mTargets1 = Nothing
        End If

        If (mTargets2 IsNot Nothing) Then
            Call mTargets2.Clear()
            mTargets2 = Nothing
        End If

        'エラーボックスの破棄
        Call DisposeErrorBox()

    End Sub

    ''' <summary>
    ''' Saves in gated steps: the date check, getInputData, getSqlArray with canSqlCommand, and a
    ''' settings reload. Each step runs only if the one before succeeded. On any failure the form is
    ''' simply re-enabled and the grids keep what the user typed.
    ''' </summary>
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True

        Dim wBolResult As Boolean = True
        Dim wSqlArray As New ArrayList
        Dim wStrMSG As String


        ' Only a non-empty 振込指定日 is checked. TryParseDate's success flag alone decides the
        ' outcome, and its parsed value is not used here. On failure the focus moves to that cell
        ' and no later step runs. Value is read late-bound, so Length relies on runtime conversion
        ' of the cell value.
        If DgvUSER02.Rows(mPaymentDay).Cells(COLIDX_EDIT).Value IsNot Nothing Then

            If DgvUSER02.Rows(mPaymentDay).Cells(COLIDX_EDIT).Value.Length > 0 Then

                If (Not AppGlobal.Format.TryParseDate(DgvUSER02.Rows(mPaymentDay).Cells(COLIDX_EDIT).Value, Date.MinValue)) Then
                    ShowInformationBox(Me, "" & TARGETINFO_USER02(mPaymentDay).Text & "を正しく入力してください。")
                    DgvUSER02.CurrentCell = DgvUSER02(COLIDX_EDIT, mPaymentDay)
                    DgvUSER02.Rows(mPaymentDay).Selected = True
                    DgvUSER02.Select()
                    Me.Refresh()
                    wBolResult = False
                End If
            End If

        End If

        If wBolResult Then
            '画面入力項目の取得
            wBolResult = getInputData()
        End If

        If (wBolResult) Then
            'SQL文字列の生成
            wSqlArray = getSqlArray()

            'DBコマンドの確定（処理）
            wBolResult = canSqlCommand(wSqlArray)
        End If

        If (wBolResult) Then

            '結果メッセージの表示
            wStrMSG = "設定を保存しました。"

            ' Runs only after a successful commit. The one-second pause and DoEvents happen while
            ' the form is still disabled.
            Call Threading.Thread.Sleep(1000)
            Call Application.DoEvents()

            ' The data is already committed here, so a failed reload does not undo the save. It
            ' only adds a line asking for a restart so the running program picks up the new
            ' values.
            Try
                'マスタを再読込
                Call AppGlobal.System.GetSetting(AppGlobal.DB)
            Catch ex As Exception
                wStrMSG &= "↓保存された設定を反映するために " & My.Resources.Title & " を再起動してください。"
            End Try

            Call ShowInformationBox(Me, wStrMSG)

            ' Left unchanged when the save fails. The button could only be clicked if it was
            ' already enabled, because showSetting enables it only after a successful load.
            Me.BtnUpdate.Enabled = True
        End If

        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs) Handles BtnClose.Click

        Call Me.Close()

    End Sub

    ''' <summary>
    ''' Picks the key filter when a value cell's editor opens: the phone, second phone and FAX rows
    ''' get numeric mode, and all other rows get free mode. The handler is removed before it is
    ''' added because the grid reuses its editing TextBox, and adding alone would stack duplicate
    ''' KeyPress subscriptions.
    ''' </summary>
    Private Sub DgvUSER01_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DgvUSER01.EditingControlShowing

        If DgvUSER01.CurrentCell.ColumnIndex = COLIDX_EDIT Then
            If DgvUSER01.CurrentCell.RowIndex = mPhoneNo1 Or DgvUSER01.CurrentCell.RowIndex = mPhoneNo2 Or DgvUSER01.CurrentCell.RowIndex = mFAXNo Then
                If e.Control IsNot Nothing Then
                    Dim tb As TextBox = CType(e.Control, TextBox)
                    RemoveHandler tb.KeyPress, AddressOf TextBox_KeyPress
                    AddHandler tb.KeyPress, AddressOf TextBox_KeyPress
                    mbinput = True
                End If
            Else
                If e.Control IsNot Nothing Then
                    Dim tb As TextBox = CType(e.Control, TextBox)
                    RemoveHandler tb.KeyPress, AddressOf TextBox_KeyPress
                    AddHandler tb.KeyPress, AddressOf TextBox_KeyPress
                    mbinput = False
                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Numeric mode covers the number and code rows plus 処理手数料. The 預金種目 row is skipped because its
    ''' editor is a combo box, which the cast to TextBox cannot take, so mbinput keeps its previous
    ''' value there. All other rows, including 振込指定日, get free mode.
    ''' </summary>
    Private Sub DgvUSER02_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DgvUSER02.EditingControlShowing

        If DgvUSER02.CurrentCell.ColumnIndex = COLIDX_EDIT Then
            If DgvUSER02.CurrentCell.RowIndex = mProjectNo Or _
               DgvUSER02.CurrentCell.RowIndex = mPostNo Or _
                DgvUSER02.CurrentCell.RowIndex = mTrustCode Or _
                DgvUSER02.CurrentCell.RowIndex = mAccountNo Or _
                DgvUSER02.CurrentCell.RowIndex = mFinanceOrgCode Or _
                DgvUSER02.CurrentCell.RowIndex = mFinanceOrgBranchCode Or _
                DgvUSER02.CurrentCell.RowIndex = mManageFee Then
                If e.Control IsNot Nothing Then
                    Dim tb As TextBox = CType(e.Control, TextBox)
                    RemoveHandler tb.KeyPress, AddressOf TextBox_KeyPress
                    AddHandler tb.KeyPress, AddressOf TextBox_KeyPress
                    mbinput = True
                End If
            Else
                If (DgvUSER02.CurrentCell.RowIndex <> mDepositItem) Then
                    If e.Control IsNot Nothing Then
                        Dim tb As TextBox = CType(e.Control, TextBox)
                        RemoveHandler tb.KeyPress, AddressOf TextBox_KeyPress
                        AddHandler tb.KeyPress, AddressOf TextBox_KeyPress
                        mbinput = False
                    End If
                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' 小数点の入力制御するイベントハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' In numeric mode a key is cancelled if it is a period typed into an empty box, a second
        ' period, or anything other than a digit, a control key such as Backspace, or a period.
        ' For example, with "12" a period is accepted, with "12.3" it is refused, and a letter is
        ' always refused. Text is the editor's text before the key applies.
        If mbinput = True Then
            If CType(sender, TextBox).Text = String.Empty _
            And e.KeyChar = "."c Then
                ' 入力されたデータが[.]の場合
                ' トップでの[.]をキャンセルする
                e.Handled = True
                Return
            End If

            If CType(sender, TextBox).Text.Contains(".") And _
                e.KeyChar = "."c Then
                'すでに[.]がある時は入力できない
                e.Handled = True
                Return
            End If

            If Char.IsDigit(e.KeyChar) = False And _
                Char.IsControl(e.KeyChar) = False And _
                e.KeyChar <> "."c Then
                '入力されたデータが数字'バックスペースキー'.(ピリオド)以外の時は、イベントをキャンセルする
                e.Handled = True
            End If
        Else
            ' In free mode every branch leaves Handled False, so each key reaches the editor. Only
            ' the cell's MaxInputLength still limits the input.
            If CType(sender, TextBox).Text = String.Empty _
            And e.KeyChar = "."c Then
                ' 入力されたデータが[.]の場合
                ' トップでの[.]を許可
                e.Handled = False
                Return
            End If

            If CType(sender, TextBox).Text.Contains(".") And _
                e.KeyChar = "."c Then
                'すでに[.]がある時も入力を許可
                e.Handled = False
                Return
            End If

            If Char.IsDigit(e.KeyChar) = False And _
                Char.IsControl(e.KeyChar) = False And _
                e.KeyChar <> "."c Then
                '数字以外の入力も許可
                e.Handled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the calendar only for the 振込指定日 value cell. The pending edit is committed first so the
    ''' dialog sees the typed text, and RefreshEdit afterwards reloads the editor from the cell so
    ''' the chosen date appears. AcceptCalendar receives the current cell and this form.
    ''' </summary>
    Private Sub DgvUSER02_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvUSER02.CellDoubleClick

        Select Case e.ColumnIndex
            Case COLIDX_EDIT
                Select Case e.RowIndex
                    Case mPaymentDay
                        Call DgvUSER02.CommitEdit(DataGridViewDataErrorContexts.Commit)
                        With DgvUSER02
                            Dim wAcceptCalendar As New AcceptCalendar(.CurrentCell, Me)
                            wAcceptCalendar.ShowDialog(Me)
                            Call .RefreshEdit()
                        End With
                End Select
        End Select

    End Sub


    ''' <summary>
    ''' After the date cell is edited, its text is made half-width with StrConv Narrow, so
    ''' full-width "１２" becomes "12", and is then formatted by
    ''' AppGlobal.Format.ActionDateControlLostFocus. An empty value is left as it is.
    ''' </summary>
    Private Sub DgvUSER02_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvUSER02.CellEndEdit
        Dim wValue As String = String.Empty

        ' The row is matched by its displayed name, not its index, so changing the 振込指定日 label
        ' text would stop this conversion.
        If DgvUSER02.CurrentRow.Cells(COLIDX_NAME).Value.Equals(TARGETINFO_USER02(mPaymentDay).Text) AndAlso DgvUSER02(e.ColumnIndex, e.RowIndex).Value IsNot Nothing Then
            wValue = DgvUSER02(e.ColumnIndex, e.RowIndex).Value.ToString()
            wValue = StrConv(wValue, VbStrConv.Narrow)
            If wValue.Length > 0 Then
                DgvUSER02(e.ColumnIndex, e.RowIndex).Value = AppGlobal.Format.ActionDateControlLostFocus(wValue)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Resets the input controls inside ctlContainer and recurses into Panel and GroupBox children.
    ''' Select Case compares exact runtime types, so a subclass of any listed type is not cleared.
    ''' bolClearAll also removes a combo box's items, not just its selection.
    ''' </summary>
    Private Sub clearControl(ByRef ctlContainer As Control, ByRef bolClearAll As Boolean)

        Dim wIDX As Integer
        Dim ctl As Control
        Dim typ As Type
        Dim cmb As ControlBasisCombobox

        '引数で渡されたコントロールが所有する
        '子コントロール全てをチェック
        For wIDX = 0 To ctlContainer.Controls.Count - 1

            ctl = ctlContainer.Controls(wIDX)                       '現在注目しているコントロールを取得
            typ = ctl.GetType()                                     '型を調べる
            Select Case typ
                Case GetType(ControlBasisCombobox)                         'ComboBox
                    cmb = CType(ctl, ControlBasisCombobox)

                    'コンボボックスをクリア
                    cmb.SelectedIndex = -1
                    If (bolClearAll) Then Call cmb.Items.Clear()

                Case GetType(ControlBasisTextbox)                          'TextBox
                    '入力をクリア
                    CType(ctl, ControlBasisTextbox).Text = String.Empty

                Case GetType(ControlBasisTextboxDate)                      'DateTextbox
                    '入力をクリア
                    CType(ctl, ControlBasisTextboxDate).Text = String.Empty

                Case GetType(ControlBasisTextboxNumberOnly)                'NumberOnlyTextBox
                    '入力をクリア
                    CType(ctl, ControlBasisTextboxNumberOnly).Text = String.Empty

                Case GetType(ControlBasisTextboxCodeOnly)                  'CodeOnlyTextBox
                    '入力をクリア
                    CType(ctl, ControlBasisTextboxCodeOnly).Text = String.Empty

                Case GetType(CheckBox)                  'CheckBox
                    'チェックをクリア
                    CType(ctl, CheckBox).Checked = False

                Case GetType(RadioButton)
                    'チェックをクリア
                    CType(ctl, RadioButton).Checked = False

                Case GetType(Panel)                     '配下に入力フィールドを持つかもしれない
                    '自分が所有している個々のコントロールに注目する
                    Call clearControl(ctl, bolClearAll)

                Case GetType(GroupBox)                  '配下に入力フィールドを持つかもしれない
                    'グループボックス配下のコントロールをクリア
                    Call clearControl(ctl, bolClearAll)

            End Select

        Next wIDX


    End Sub

    ''' <summary>
    ''' 現在の運用設定を取得する
    ''' </summary>
    ''' <remarks></remarks>
    Private Function getLocalInfoData() As Boolean
        ' Reads every row of 自治体情報マスタ and routes each one by CodeI: 1–6 go to dJititaiData, 7–17
        ' to the text members of dFurikomiData from DataS, and 18 to 振込指定日 from DataD. Codes
        ' outside 1–18 are ignored, and a code with no row leaves its member unchanged. Returns
        ' False when AppGlobal.DB is missing or the read throws; the second case also shows the
        ' error box.
        Dim wBolResult As Boolean = True
        Dim wSQL As String
        Dim wDT As DataTable = Nothing
        Dim wIDX As Integer
        If AppGlobal.DB Is Nothing Then Return False
        wSQL = "SELECT * FROM [自治体情報マスタ] ORDER BY CodeI;"
        Try

            wDT = AppGlobal.DB.GetDataTable(wSQL)
            If wDT.Rows.Count > 0 Then
                For wIDX = 0 To wDT.Rows.Count - 1
                    ' Each row is tested against every code, so it fills at most one member. The
                    ' ID column is not filtered, and if two rows share a code, the row read last
                    ' wins.
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 1) Then
                        dJititaiData.住所 = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 2) Then
                        dJititaiData.電話番号 = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 3) Then
                        dJititaiData.電話番号2 = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 4) Then
                        dJititaiData.FAX = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 5) Then
                        dJititaiData.MailAddress = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 6) Then
                        dJititaiData.HPURL = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 7) Then
                        dFurikomiData.事業主番号 = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 8) Then
                        dFurikomiData.事業主名 = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 9) Then
                        dFurikomiData.取扱局番号 = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 10) Then
                        dFurikomiData.委託者コード = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 11) Then
                        dFurikomiData.振込依頼人名 = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 12) Then
                        dFurikomiData.預金種目 = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 13) Then
                        dFurikomiData.口座番号 = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 14) Then
                        dFurikomiData.指定金融機関コード = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 15) Then
                        dFurikomiData.指定金融機関支店コード = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 16) Then
                        dFurikomiData.振込種別コード = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 17) Then
                        dFurikomiData.処理手数料 = DispString(wDT.Rows(wIDX).Item("DataS"), 1, 0)
                    End If
                    If (DispNumber(wDT.Rows(wIDX).Item("CodeI")) = 18) Then
                        dFurikomiData.振込指定日 = DispDate(wDT.Rows(wIDX).Item("DataD"), False)
                    End If
                Next
            End If
        Catch ex As Exception
            Call ShowErrorBox(AppGlobal.User, "自治体情報の取得中にエラーが発生しました。", ex, wSQL)
            wBolResult = False
        Finally
            'リソースの解放
            If wDT IsNot Nothing Then
                ' Runs in Finally, so the table is disposed whether the read succeeded or failed.
                Call wDT.Dispose()
                wDT = Nothing
            End If
        End Try

        Return wBolResult
    End Function

    ''' <summary>
    ''' セル作成（文章型）
    ''' </summary>
    ''' <param name="intMaxLength"></param>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createEditCellTextBox(ByRef intMaxLength As Integer, ByRef strValue As String) As DataGridViewTextBoxCell

        'テキストボックス　編集セル
        createEditCellTextBox = New DataGridViewTextBoxCell

        'ユーザー編集許可
        createEditCellTextBox.ReadOnly = False

        '文字列最大長の設定
        createEditCellTextBox.MaxInputLength = intMaxLength

        '値の型は文字列
        createEditCellTextBox.ValueType = GetType(String)

        '表示する文字列
        createEditCellTextBox.Value = strValue

    End Function

    ''' <summary>
    ''' セル作成（ComboBox)
    ''' </summary>
    ''' <param name="datItem"></param>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createEditCellComboBox(ByRef datItem As DataTable, ByRef strValue As String) As DataGridViewComboBoxCell

        ' Builds one CodeItemString per table row from its Text and Code columns. An empty table
        ' gives an empty array (upper bound -1) and a combo with no choices. Because ValueMember
        ' is Code, the cell's Value, and so the saved 預金種目, is the code string, while Text is only
        ' what the user sees.
        Dim aryItem As CodeItemString() = New CodeItemString(datItem.Rows.Count - 1) {}

        '選択肢生成
        For intIdx As Integer = 0 To datItem.Rows.Count - 1
            aryItem(intIdx) = New CodeItemString(GetString(datItem.Rows(intIdx)("Text")), GetString(datItem.Rows(intIdx)("Code")))
        Next

        'コンボボックス　編集セル
        createEditCellComboBox = New DataGridViewComboBoxCell

        'ユーザー編集許可
        createEditCellComboBox.ReadOnly = False

        'データソースの設定（選択肢を生成）
        createEditCellComboBox.DataSource = aryItem

        'ドロップダウンスタイルを設定
        createEditCellComboBox.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton

        '実際に表示される値
        createEditCellComboBox.DisplayMember = "Text"

        '内部対象
        createEditCellComboBox.ValueMember = "Code"

        '値の型は文字列
        createEditCellComboBox.ValueType = GetType(String)

        '表示する文字列
        createEditCellComboBox.Value = strValue

    End Function


    ''' <summary>
    ''' 画面入力項目の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getInputData() As Boolean

        ' Copies each editor cell's current value back into the two structures, routing by item ID
        ' rather than by row. The result is True exactly when mTargets1 has items; the values
        ' themselves are not checked. When the result is False, the item's cell receives the focus
        ' and that loop stops.
        Dim wBolResult As Boolean = True

        wBolResult = (mTargets1.Count > 0)      '対象が１つもなかったらエラー

        Dim wIDX As Integer                             '添え字
        Dim wInfo As TargetInformation   '項目定義

        '### 項目内容（自治体の住所、自治体の電話番号、自治体の電話番号２（内線番号）、自治体のFAX番号、自治体のメールアドレス、自治体のホームページのURL）
        For wIDX = 0 To mTargets1.Count - 1
            wInfo = CType(mTargets1(wIDX), TargetInformation)
            Select Case wInfo.ID
                Case CInt(TargetUSER01.Address)     '自治体の住所
                    dJititaiData.住所 = wInfo.EditValueString
                Case CInt(TargetUSER01.PhoneNo1)     '自治体の電話番号
                    dJititaiData.電話番号 = wInfo.EditValueString
                Case CInt(TargetUSER01.PhoneNo2)     '自治体の電話番号２（内線番号）
                    dJititaiData.電話番号2 = wInfo.EditValueString
                Case CInt(TargetUSER01.FAXNo)     '自治体のFAX番号
                    dJititaiData.FAX = wInfo.EditValueString
                Case CInt(TargetUSER01.MailAddress)     '自治体のメールアドレス
                    dJititaiData.MailAddress = wInfo.EditValueString
                Case CInt(TargetUSER01.HomePageURL)     '自治体のホームページのURL
                    dJititaiData.HPURL = wInfo.EditValueString
            End Select
            If (Not wBolResult) Then
                DgvUSER01.CurrentCell = wInfo.EditCell
                DgvUSER01.CurrentCell.Selected = True
                Exit For
            End If
        Next wIDX
        '### 項目内容

        Dim wIdx2 As Integer                             '添え字
        Dim wInfo2 As TargetInformation   '項目定義
        '### 項目内容（事業主番号、事業主名、取扱局番号、委託者コード、振込依頼人名、預金種目、口座番号、指定金融機関コード、指定金融機関支店コード、振込種別コード、処理手数料、振込指定日）
        For wIdx2 = 0 To mTargets2.Count - 1
            wInfo2 = CType(mTargets2(wIdx2), TargetInformation)
            Select Case wInfo2.ID

                Case CInt(TargetUSER02.事業主番号)     '事業主番号
                    dFurikomiData.事業主番号 = wInfo2.EditValueString
                Case CInt(TargetUSER02.事業主名)       '事業主名
                    dFurikomiData.事業主名 = wInfo2.EditValueString
                Case CInt(TargetUSER02.取扱局番号)     '取扱局番号
                    dFurikomiData.取扱局番号 = wInfo2.EditValueString
                Case CInt(TargetUSER02.委託者コード)    '委託者コード
                    dFurikomiData.委託者コード = wInfo2.EditValueString
                Case CInt(TargetUSER02.振込依頼人名)    '振込依頼人名
                    dFurikomiData.振込依頼人名 = wInfo2.EditValueString
                Case CInt(TargetUSER02.預金種目)        '預金種目
                    dFurikomiData.預金種目 = wInfo2.EditValueString
                Case CInt(TargetUSER02.口座番号)       '口座番号
                    dFurikomiData.口座番号 = wInfo2.EditValueString
                Case CInt(TargetUSER02.指定金融機関コード)    '指定金融機関コード
                    dFurikomiData.指定金融機関コード = wInfo2.EditValueString
                Case CInt(TargetUSER02.指定金融機関支店コード)   '指定金融機関支店コード
                    dFurikomiData.指定金融機関支店コード = wInfo2.EditValueString
                Case CInt(TargetUSER02.振込種別コード)   '振込種別コード
                    dFurikomiData.振込種別コード = wInfo2.EditValueString
                Case CInt(TargetUSER02.処理手数料)   '処理手数料
                    dFurikomiData.処理手数料 = wInfo2.EditValueString
                Case CInt(TargetUSER02.振込指定日)   '振込指定日
                    ' The date cell holds text, which is converted here. Empty text was allowed by
                    ' the check in BtnUpdate_Click.
                    ' Parsed as the check parsed it, so the era text the screen shows survives a save.
                    Call AppGlobal.Format.TryParseDate(wInfo2.EditValueString, dFurikomiData.振込指定日)
            End Select
            If (Not wBolResult) Then
                DgvUSER02.CurrentCell = wInfo2.EditCell
                DgvUSER02.CurrentCell.Selected = True
                Exit For
            End If
        Next wIdx2
        '### 項目内容

        Return wBolResult

    End Function

    ''' <summary>
    ''' Rebuilds both grids from scratch. The lists are refilled with the shared TARGETINFO entries,
    ''' the stored values are read, and each entry gets a row whose value cell carries a fixed
    ''' maximum length and the current value. If the read failed, the rows are built and then
    ''' cleared. Returns the read result, and returns True from the early exits for empty lists.
    ''' </summary>
    Private Function showSetting() As Boolean
        Dim wIDX As Integer     '現在値表示思慮の添え字
        Dim wIdx2 As Integer     '現在値表示思慮の添え字
        Dim wBolResult As Boolean = True          '戻り値

        'コントロール初期化
        DgvUSER01.Rows.Clear()
        DgvUSER01.ScrollBars = ScrollBars.None

        'データグリッドビュークリア
        mTargets1.Clear()

        'コントロール初期化
        DgvUSER02.Rows.Clear()
        DgvUSER02.ScrollBars = ScrollBars.None

        'データグリッドビュークリア
        mTargets2.Clear()

        '項目一覧を複製

        For wIDX = 0 To TARGETINFO_USER01.Length - 1
            mTargets1.Add(TARGETINFO_USER01(wIDX))
        Next

        '項目一覧を複製

        For wIdx2 = 0 To TARGETINFO_USER02.Length - 1
            mTargets2.Add(TARGETINFO_USER02(wIdx2))
        Next


        ' With the fixed arrays above these lists are never empty. The checks return before the
        ' database is read and leave BtnUpdate disabled.
        If mTargets1.Count < 1 Then
            '基本情報の表示エリアに項目がなかった場合
            BtnUpdate.Enabled = False   '更新ボタンを無効に
            Return wBolResult           '終了
        End If


        If mTargets2.Count < 1 Then
            '基本情報の表示エリアに項目がなかった場合
            BtnUpdate.Enabled = False   '更新ボタンを無効に
            Return wBolResult           '終了
        End If

        wBolResult = getLocalInfoData()

        Dim wTargetInfo As TargetInformation, wROW As Integer

        '情報格納にヘッダレコードの追加
        For wIDX = 0 To mTargets1.Count - 1

            wTargetInfo = CType(mTargets1.Item(wIDX), TargetInformation)          '対象の取得
            ' Rows are appended in list order, so the returned index equals wIDX, and the
            ' row-index constants depend on this.
            wROW = DgvUSER01.Rows.Add()                   '行を追加

            '各項目の設定

            DgvUSER01.Item(COLIDX_NAME, wROW).ValueType = GetType(String)
            DgvUSER01.Item(COLIDX_NAME, wROW).Value = wTargetInfo.Text        '項目名を設定
            DgvUSER01.Item(COLIDX_NAME, wROW).ReadOnly = True

            Select Case wTargetInfo.ID
                Case CInt(TargetUSER01.Address)                          '自治体の住所
                    ' Maximum lengths are 80 for address and mail, 15 for the phone numbers and
                    ' FAX, and 255 for the URL. They limit typing in the cell; the save path here
                    ' does not check length again.
                    wTargetInfo.EditCell = createEditCellTextBox(80, dJititaiData.住所)
                Case (TargetUSER01.PhoneNo1)                            '自治体の電話番号
                    wTargetInfo.EditCell = createEditCellTextBox(15, dJititaiData.電話番号)
                Case (TargetUSER01.PhoneNo2)                           '自治体の電話番号２（内線番号）
                    wTargetInfo.EditCell = createEditCellTextBox(15, dJititaiData.電話番号2)
                Case (TargetUSER01.FAXNo)                             '自治体のFAX番号
                    wTargetInfo.EditCell = createEditCellTextBox(15, dJititaiData.FAX)
                Case (TargetUSER01.MailAddress)                        '自治体のメールアドレス
                    wTargetInfo.EditCell = createEditCellTextBox(80, dJititaiData.MailAddress)
                Case (TargetUSER01.HomePageURL)                   '自治体のホームページのURL
                    wTargetInfo.EditCell = createEditCellTextBox(255, dJititaiData.HPURL)

            End Select
            ' Putting the created cell into the grid makes the TargetInformation and the grid
            ' share one cell object. This is how EditValueString later reads the user's edits.
            DgvUSER01.Item(COLIDX_EDIT, wROW) = wTargetInfo.EditCell

        Next wIDX

        '口座情報

        For wIdx2 = 0 To mTargets2.Count - 1
            Dim wInfo2 As TargetInformation
            Dim wROW2 As Integer

            wInfo2 = CType(mTargets2.Item(wIdx2), TargetInformation)          '対象の取得
            wROW2 = DgvUSER02.Rows.Add()                   '行を追加

            '各項目の設定

            DgvUSER02.Item(COLIDX_NAME, wROW2).ValueType = GetType(String)
            DgvUSER02.Item(COLIDX_NAME, wROW2).Value = wInfo2.Text        '項目名を設定
            DgvUSER02.Item(COLIDX_NAME, wROW2).ReadOnly = True

            Select Case wInfo2.ID
                Case CInt(TargetUSER02.事業主番号)                          '事業主番号
                    ' mManageFee is 10, so the 事業主番号, 取扱局番号, 委託者コード and 処理手数料 cells accept up to
                    ' 10 characters. The names take 40, the account number 7, the bank code 4, the
                    ' branch code 3 and the type code 5.
                    wInfo2.EditCell = createEditCellTextBox(mManageFee, dFurikomiData.事業主番号)
                Case (TargetUSER02.事業主名)  '事業主名
                    wInfo2.EditCell = createEditCellTextBox(40, dFurikomiData.事業主名)
                Case (TargetUSER02.取扱局番号)  '取扱局番号
                    wInfo2.EditCell = createEditCellTextBox(mManageFee, dFurikomiData.取扱局番号)
                Case (TargetUSER02.委託者コード)    '委託者コード
                    wInfo2.EditCell = createEditCellTextBox(mManageFee, dFurikomiData.委託者コード)
                Case (TargetUSER02.振込依頼人名)   '振込依頼人名
                    wInfo2.EditCell = createEditCellTextBox(40, dFurikomiData.振込依頼人名)
                Case (TargetUSER02.預金種目)    '預金種目
                    ' The choices come from ItemDeposit through getMasterTable, and the stored
                    ' 預金種目 code selects the current entry.
                    wInfo2.EditCell = createEditCellComboBox(getMasterTable(GetType(ItemDeposit)), dFurikomiData.預金種目)
                Case (TargetUSER02.口座番号)    '口座番号
                    wInfo2.EditCell = createEditCellTextBox(7, dFurikomiData.口座番号)
                Case (TargetUSER02.指定金融機関コード)    '指定金融機関コード
                    wInfo2.EditCell = createEditCellTextBox(4, dFurikomiData.指定金融機関コード)
                Case (TargetUSER02.指定金融機関支店コード)   '指定金融機関支店コード
                    wInfo2.EditCell = createEditCellTextBox(3, dFurikomiData.指定金融機関支店コード)
                Case (TargetUSER02.振込種別コード)  '振込種別コード
                    wInfo2.EditCell = createEditCellTextBox(5, dFurikomiData.振込種別コード)
                Case (TargetUSER02.処理手数料)  '処理手数料
                    wInfo2.EditCell = createEditCellTextBox(mManageFee, dFurikomiData.処理手数料)
                Case (TargetUSER02.振込指定日)  '振込指定日
                    ' A date still at Date.MinValue, such as when no CodeI 18 row has set it, is
                    ' shown as an empty cell. Any other date is shown as text from
                    ' AppGlobal.Format.ToJP.
                    If (dFurikomiData.振込指定日.Equals(Date.MinValue)) Then
                        wInfo2.EditCell = createEditCellTextBox(15, String.Empty)
                    Else
                        wInfo2.EditCell = createEditCellTextBox(15, AppGlobal.Format.ToJP(dFurikomiData.振込指定日))
                    End If

            End Select
            DgvUSER02.Item(COLIDX_EDIT, wROW2) = wInfo2.EditCell

        Next wIdx2

        '設定を取得できなかった場合は行をクリアする
        If (Not wBolResult) Then

            ' Clearing after building keeps the form from showing partial or stale values after a
            ' failed read. The lists are emptied too, so getInputData finds no items.
            DgvUSER01.Rows.Clear()
            mTargets1.Clear()

            DgvUSER02.Rows.Clear()
            mTargets2.Clear()


        End If

        DgvUSER01.ScrollBars = ScrollBars.Both
        DgvUSER02.ScrollBars = ScrollBars.Both
        ' Row 9 is the 振込種別コード row. It is hidden but still created, read back and saved with
        ' whatever value it holds.
        If DgvUSER02.Rows.Count > 9 Then DgvUSER02.Rows(9).Visible = False
        DgvUSER01.Columns(0).Width = 320
        DgvUSER02.Columns(0).Width = 320
        '取得成功を更新ボタンの有効化に反映
        BtnUpdate.Enabled = wBolResult

        Return wBolResult

    End Function

    ''' <summary>
    ''' Builds a Code/Text table from an enum. Each member becomes a row with Code = value + 1 and
    ''' Text = its name, so ItemDeposit gives ("1", 普通) and ("2", 当座). The columns are added without
    ''' a type and so hold strings. A Nothing type gives the two columns with no rows.
    ''' </summary>
    Private Function getMasterTable(ByRef typItemEnum As Type) As DataTable

        Dim datMaster As New DataTable
        Dim intCode As Integer              'Code値を保持する列挙値

        datMaster.Columns.Add("Code")
        datMaster.Columns.Add("Text")

        If typItemEnum IsNot Nothing Then

            For Each intCode In System.Enum.GetValues(typItemEnum)
                datMaster.Rows.Add(intCode + 1, System.Enum.GetName(typItemEnum, intCode))
            Next

        End If

        Return datMaster        'データセットを返す

    End Function

    ''' <summary>
    ''' Produces the full replacement for the table: one DELETE with no WHERE clause, so rows with
    ''' any ID are removed, then one INSERT per item, 6 contact rows and 12 transfer rows, 19
    ''' statements in all. Every row gets ID 'USR00', the server's current-time expression and the
    ''' user ID with single quotes doubled.
    ''' </summary>
    Private Function getSqlArray() As ArrayList

        Dim wSqlArray As New ArrayList        'SQLの一覧を格納するコレクション
        Dim wStrSQL As String               'SQL文字列本体を格納する変数

        wStrSQL = "DELETE FROM 自治体情報マスタ"
        wSqlArray.Add(wStrSQL)              '削除SQL文を追加

        '項目内容（自治体の住所、自治体の電話番号、自治体の電話番号２（内線番号）、自治体のFAX番号、自治体のメールアドレス、自治体のホームページのURL）

        For wIDX As Integer = 1 To TARGETINFO_USER01.Count
            wStrSQL = "INSERT INTO 自治体情報マスタ([ID],[CodeI],[DataS],[UpdateTime],[UpdateUser])"
            wStrSQL &= "VALUES('USR00'"
            ' The case numbers must follow TARGETINFO_USER01 order and the CodeI branches of
            ' getLocalInfoData. For example, case 4 writes the FAX as CodeI 4, which
            ' getLocalInfoData reads back into dJititaiData.FAX.
            Select Case wIDX
                Case 1
                    wStrSQL &= "," & wIDX & ""
                    wStrSQL &= "," & getStrSql(dJititaiData.住所) & ""
                Case 2
                    wStrSQL &= "," & wIDX & ""
                    wStrSQL &= "," & getStrSql(dJititaiData.電話番号) & ""
                Case 3
                    wStrSQL &= "," & wIDX & ""
                    wStrSQL &= "," & getStrSql(dJititaiData.電話番号2) & ""
                Case 4
                    wStrSQL &= "," & wIDX & ""
                    wStrSQL &= "," & getStrSql(dJititaiData.FAX) & ""
                Case 5
                    wStrSQL &= "," & wIDX & ""
                    wStrSQL &= "," & getStrSql(dJititaiData.MailAddress) & ""
                Case 6
                    wStrSQL &= "," & wIDX & ""
                    wStrSQL &= "," & getStrSql(dJititaiData.HPURL) & ""
            End Select
            wStrSQL &= "," & AppGlobal.DB.GetServerNowSql() & ",'" & Replace(AppGlobal.User.UserID, "'", "''") & "')"
            wSqlArray.Add(wStrSQL)
        Next

        '項目内容End

        '項目内容（事業主番号、事業主名、取扱局番号、委託者コード、振込依頼人名、預金種目、口座番号、指定金融機関コード、指定金融機関支店コード、振込種別コード、処理手数料、振込指定日）

        For wIDX As Integer = 1 To TARGETINFO_USER02.Count
            ' This list also names DataD and offsets CodeI by the six contact items. Cases 1–11
            ' put their text in DataS and NULL in DataD, and case 12 puts NULL in DataS and the
            ' date in DataD. For example, case 6 (預金種目) becomes CodeI 12 and holds the combo code.
            wStrSQL = "INSERT INTO 自治体情報マスタ([ID],[CodeI],[DataS],[DataD],[UpdateTime],[UpdateUser])"
            wStrSQL &= "VALUES('USR00'"
            Select Case wIDX
                Case 1
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.事業主番号) & ",NULL"
                Case 2
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.事業主名) & ",NULL"
                Case 3
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.取扱局番号) & ",NULL"
                Case 4
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.委託者コード) & ",NULL"
                Case 5
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.振込依頼人名) & ",NULL"
                Case 6
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.預金種目) & ",NULL"
                Case 7
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.口座番号) & ",NULL"
                Case 8
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.指定金融機関コード) & ",NULL"
                Case 9
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.指定金融機関支店コード) & ",NULL"
                Case 10
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.振込種別コード) & ",NULL"
                Case 11
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= "," & getStrSql(dFurikomiData.処理手数料) & ",NULL"
                Case 12
                    wStrSQL &= "," & wIDX + TARGETINFO_USER01.Count & ""
                    wStrSQL &= ",NULL," & GetSqlTimeValue(dFurikomiData.振込指定日) & ""
            End Select
            wStrSQL &= "," & AppGlobal.DB.GetServerNowSql() & ",'" & Replace(AppGlobal.User.UserID, "'", "''") & "')"
            wSqlArray.Add(wStrSQL)
        Next

        '項目内容End


        Return wSqlArray        '生成したSQLのコレクションを返す

    End Function

    ''' <summary>
    ''' Runs every statement in order on each transaction's command over one connection at
    ''' Serializable isolation. If everything succeeded it commits every transaction; otherwise it
    ''' rolls them all back, so the DELETE and the INSERTs take effect together or not at all. The
    ''' connection is then closed and the commands and transactions disposed, whatever the outcome,
    ''' and the overall result is returned.
    ''' </summary>
    Private Function canSqlCommand(ByRef wSqlArray As ArrayList) As Boolean

        Dim wBolResult As Boolean = True   '関数実行結果
        Dim wIDXTran As Integer            'トランザクション一覧添え字
        Dim wDBTran As DbTransaction()     'トランザクション一覧
        Dim wIDXComm As Integer            'コマンド一覧添え字
        Dim wIDXSql As Integer             'SQL文添え字
        Dim wDBComm As DbCommand()         'コマンド一覧
        Dim wSqlResult As Integer          'SQL実行結果格納用

        '初期化
        wDBTran = Nothing
        wDBComm = Nothing

        Try
            '------------------------------------------------------------------------------------------------------
            'データベースの準備

            '接続開始
            Call AppGlobal.DB.OpenConnection(False)

            'トランザクションの生成準備（整合性を保つ為の単位で、必要な数だけ作る）
            wDBTran = AppGlobal.DB.GetDataTransaction(System.Data.IsolationLevel.Serializable)

            'SQLを実行するコマンドを作る
            wDBComm = AppGlobal.DB.GetDataCommand()

            'コマンドにトランザクションを設定
            For wIDXComm = 0 To wDBTran.Length - 1
                ' Commands and transactions are paired by index, so GetDataCommand must return at
                ' least as many commands as there are transactions.
                wDBComm(wIDXComm).Transaction = wDBTran(wIDXComm)
            Next

            '------------------------------------------------------------------------------------------------------
            'SQLの実行

            'トランザクション毎に実行
            For wIDXTran = 0 To wDBTran.Length - 1

                'SQL毎に実行
                For wIDXSql = 0 To wSqlArray.Count - 1

                    '実行
                    wSqlResult = AppGlobal.DB.ExecuteCommandSql(wDBComm(wIDXTran), DirectCast(wSqlArray(wIDXSql), String))

                    '一件目以降の結果を記録（２件目以降は影響のあった行数）
                    If (wIDXSql > 0) Then wBolResult = (wSqlResult = 1)

                    '実行失敗チェック
                    If (Not wBolResult) Then
                        ' The DELETE's row count is never tested because it may remove any number
                        ' of rows, while each INSERT must report exactly 1. A failed count shows
                        ' the command in the error box, Exit For leaves only the statement loop,
                        ' and the False result leads to rollback below.
                        Call ShowErrorBox(AppGlobal.User, "データの登録ができませんでした。", Nothing, wDBComm(wIDXTran))
                        Exit For    '中断
                    End If

                Next wIDXSql

            Next wIDXTran

        Catch e As MessageDialogErrorException
            ' Either exception type marks the whole save as failed, which turns the next block
            ' into a rollback.
            Call ShowErrorBox(AppGlobal.User, "データの登録中にエラーが発生しました。", e)
            wBolResult = False      'レコード読み込み失敗
        Catch e As Exception
            Call ShowErrorBox(AppGlobal.User, "データの登録中にエラーが発生しました。", e)
            wBolResult = False      'レコード読み込み失敗
        End Try

        Try
            '------------------------------------------------------------------------------------------------------
            '後処理 (TRANSCTION Break or Commit By Result)
            If (wDBTran IsNot Nothing) Then
                ' The same final result decides commit or rollback for every transaction. If
                ' Commit or Rollback throws, the result becomes False, so the caller reports
                ' failure.
                For wIDXTran = 0 To wDBTran.Length - 1                'T-SQL発行準備ぶんだけ繰り返し
                    If (wBolResult) Then
                        wDBTran(wIDXTran).Commit()              'true:コミット
                    Else
                        wDBTran(wIDXTran).Rollback()            'false:ロールバック
                    End If
                Next wIDXTran                                           'Next
            End If

        Catch e As Exception
            Call ShowErrorBox(AppGlobal.User, "登録処理中にエラーが発生しました。", e)
            wBolResult = False
        End Try

        '------------------------------------------------------------------------------------------------------
        'データベースのクローズ
        If (AppGlobal.DB.IsOpened) Then Call AppGlobal.DB.CloseConnection(False)

        '------------------------------------------------------------------------------------------------------
        'リソースの解放
        If (wDBComm IsNot Nothing) Then
            For wIDXComm = 0 To wDBComm.Length - 1
                Call wDBComm(wIDXComm).Dispose()
                wDBComm(wIDXComm) = Nothing
            Next
            wDBComm = Nothing
        End If

        If (wDBTran IsNot Nothing) Then
            For wIDXTran = 0 To wDBTran.Length - 1
                Call wDBTran(wIDXTran).Dispose()
                wDBTran(wIDXTran) = Nothing
            Next
            wDBTran = Nothing
        End If

        Return wBolResult

    End Function

    ''' <summary>
    ''' Turns a value into SQL text: Nothing or an empty string becomes the literal NULL, and
    ''' anything else goes through GetSqlStringValue. The parameter is ByRef and reassigned, so the
    ''' variable passed in, such as a structure member, ends up holding the same SQL text that is
    ''' returned.
    ''' </summary>
    Private Function getStrSql(ByRef wStrSql As String) As String
        If wStrSql Is Nothing Then
            wStrSql = "NULL"
        ElseIf wStrSql.Length < 1 Then
            wStrSql = "NULL"
        Else
            wStrSql = GetSqlStringValue(wStrSql)
        End If
        Return wStrSql

    End Function

    ''' <summary>
    ''' Opens the seal settings dialog modally after copying this form's button colours to it. Using
    ''' disposes the dialog once it closes, and nothing on this form is reloaded afterwards.
    ''' </summary>
    Private Sub BtnSeal_Click(sender As Object, e As EventArgs) Handles BtnSeal.Click

        Using dlgSeal As New マスタ登録_公印設定

            dlgSeal.BUTTON_BACK_COLOR = BUTTON_BACK_COLOR
            dlgSeal.BUTTON_FORCUS_BACK_COLOR = BUTTON_FORCUS_BACK_COLOR
            dlgSeal.BUTTON_FORE_COLOR = BUTTON_FORE_COLOR
            dlgSeal.BUTTON_FORCUS_FORE_COLOR = BUTTON_FORCUS_FORE_COLOR
            dlgSeal.BUTTON_FORCUS_FORE_COLOR_BOLD = BUTTON_FORCUS_FORE_COLOR_BOLD

            dlgSeal.ShowDialog(Me)

        End Using

    End Sub

End Class
