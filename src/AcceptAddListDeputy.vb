' A dialog that assigns two proxy helpers (代理補助者1/2) and a proxy reason to each election in a
' voter's list. Helper names are dragged onto grid cells from a master-backed list or from typed
' text boxes, and reasons are dragged from the owner's reason master. The constructor loads the
' caller's List(Of stMyVoteInfo) into DgvDeputy, one row per entry in list order. Drag handlers
' edit only rows whose election-name cell is painted black. BtnSet_Click validates every data row,
' writes the edits back into the caller's own list object and sets MyResult. New helper names can
' be added to the master through a transactional INSERT, and Option Compare Text makes every
' string = comparison here a text comparison.
Option Compare Text
Option Strict On
Option Explicit On
Public Class AcceptAddListDeputy : Inherits FormBasis

#Region "共通定数定義"
    ''' <summary>
    ''' Text of the extra item appended to both source lists. A dropped item whose text matches it
    ''' clears the target cell instead of being written into it.
    ''' </summary>
    Private Const VALUE_INPUT_CANCEL As String = "取り消し"
#End Region

#Region "コントロール宣言"
    ''' <summary>
    ''' Column indexes of DgvDeputy. Each member's value is used directly as a Columns/Cells index,
    ''' so the member order must match the grid's column order. Length (5) equals the number of real
    ''' columns.
    ''' </summary>
    Private Enum DeputyCol As Integer
        選挙名 = 0
        代理補助者1 = 1
        代理補助者2
        代理事由名
        代理事由コード
        Length
    End Enum
#End Region

#Region "Public Interface"
    ''' <summary>
    ''' 代理人参照用
    ''' </summary>
    Public Structure stMyVoteInfo
        Public ElectionIndex As Integer     '選挙IDX
        Public ElectionName As String   '選挙名
        Public ElectionID As Integer    'ElectionID
        Public Deputy1Name As String    '代理補助者1
        Public Deputy2Name As String    '代理補助者2
        Public DeputyReason As String   '代理事由
    End Structure
    Public MyVoteInfo() As stMyVoteInfo
    ''' <summary>
    ''' Set to True only when 決定 passes validation. It stays False when the form closes any other
    ''' way, so the caller can tell whether the list was updated.
    ''' </summary>
    Public MyResult As Boolean = False          'OKNGフラグ 
#End Region

#Region "内部変数宣言"
    'コンストラクタで引き渡されるもの
    Private mOwner As FormBasisAccept           'オーナー
    ''' <summary>
    ''' True only when an owner form was supplied. It decides whether 決定 starts enabled.
    ''' </summary>
    Private mEnabled As Boolean
    ''' <summary>
    ''' Set by SetHelper and by reason drops. It starts as Not NeedsEdit, so when the caller passes
    ''' NeedsEdit = False, 決定 accepts the data even if nothing was dropped.
    ''' </summary>
    Private mChanged As Boolean = False
    ''' <summary>
    ''' This is the caller's list object itself. BtnSet_Click writes validated entries into it by
    ''' index, so grid row i must correspond to list item i.
    ''' </summary>
    Private mDeputyList As List(Of stMyVoteInfo)    '代理人リスト

    ''' <summary>
    ''' When False, the second-helper inputs are hidden and its grid cells greyed. Drops on that
    ''' column are refused, and validation no longer requires a second name.
    ''' </summary>
    Private mNeedsDeputy2 As Boolean = True '代理人2使用チェック

    'イベントなどで使用
    Private mVotingPlaceCode As String
    ''' <summary>
    ''' Chosen by SetMasterInfo. Both the SELECT that fills LstHelper and the INSERT in
    ''' RegisterDeputyMaster filter on this ID and the place code, so newly added names appear in
    ''' the same set that is listed.
    ''' </summary>
    Private mDeputyMasterID As String
    Private m代理事由MST As CodeItemString()
#End Region


#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="datVoter"></param>
    ''' <param name="frmOwner"></param>
    Public Sub New(ByVal datVoter As DataRow, ByRef frmOwner As FormBasisAccept, ByRef DeputyList As List(Of stMyVoteInfo), ByVal NeedsEdit As Boolean)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        '[1]起動時に必要なデータの受け取り
        mOwner = frmOwner               'オーナーフォーム
        ' Held by reference so that edits confirmed with 決定 reach the caller.
        mDeputyList = DeputyList        '代理人情報

        'エラー表示制御の初期化
        InitializeErrorBox(mOwner, AppGlobal.System)
        mChanged = Not NeedsEdit

        '全体のテーマの設定
        If Me.mOwner IsNot Nothing Then
            Me.BackgroundImage = Me.mOwner.BackgroundImage
            Me.BackgroundImageLayout = ImageLayout.Tile
            Me.LstHelper.ForeFocusColor = Me.mOwner.ThemaSubForeColor
            Me.LstHelper.BackFocusColor = Me.mOwner.ThemaSubBackColor
            Me.LstReason.ForeFocusColor = Me.mOwner.ThemaSubForeColor
            Me.LstReason.BackFocusColor = Me.mOwner.ThemaSubBackColor
            Me.TxtNameDeputy1.ForeFocusColor = Me.mOwner.ThemaSubForeColor
            Me.TxtNameDeputy2.ForeFocusColor = Me.mOwner.ThemaSubForeColor
            Me.TxtNameDeputy1.BackFocusColor = Me.mOwner.ThemaSubBackColor
            Me.TxtNameDeputy2.BackFocusColor = Me.mOwner.ThemaSubBackColor

            '決定ボタン
            Me.BtnSet.BackColor = Me.mOwner.ThemaSubBackColor
            Me.BtnSet.BackFocus = Me.BtnSet.BackColor
            Me.BtnSet.ForeFocusColor = Me.mOwner.ThemaSubFocusColor
            '代理補助者リストに追加
            Me.BtnAddToHelperList.BackColor = Me.mOwner.ThemaSubBackColor
            Me.BtnAddToHelperList.BackFocus = Me.BtnSet.BackColor
            Me.BtnAddToHelperList.ForeFocusColor = Me.mOwner.ThemaSubFocusColor
            'キャンセルボタン
            Me.BtnCancel.BackColor = Me.mOwner.ThemaSubBackColor
            Me.BtnCancel.BackFocus = Me.BtnCancel.BackColor
            Me.BtnCancel.ForeFocusColor = Me.mOwner.ThemaSubFocusColor

            '枠色
            Me.PnlInput.BorderColor = Me.mOwner.ThemaColor
            Me.PnlName.BorderColor = Me.mOwner.ThemaColor
        End If

        'フォント設定
        'フォント設定
        Dim font As FontFamily = Me.GetFontFamilyForPersonal()
        ' When a personal-name font family is available, it is applied to the name-bearing
        ' controls and to both helper columns of the grid.
        If font IsNot Nothing Then
            Me.LstHelper.Font = Me.CreateFontForPersonal(font, Me.LstHelper.Font)
            Me.TxtNameDeputy1.Font = Me.CreateFontForPersonal(font, Me.TxtNameDeputy1.Font)
            Me.TxtNameDeputy2.Font = Me.CreateFontForPersonal(font, Me.TxtNameDeputy2.Font)
            Me.LblNameKanji.Font = Me.CreateFontForPersonal(font, Me.LblNameKanji.Font)
            Dim arrCol() As Integer = {DeputyCol.代理補助者1, DeputyCol.代理補助者2}
            For i As Integer = 0 To arrCol.Length - 1
                Dim fnt As Font = Nothing
                ' Base font fallback for each helper column: the column's own default style if it
                ' has one, else the inherited style, else a 10-point regular font of the form's
                ' family. This way CreateFontForPersonal always receives a non-null base font.
                If Me.DgvDeputy.Columns(arrCol(i)).HasDefaultCellStyle Then
                    fnt = Me.DgvDeputy.Columns(arrCol(i)).DefaultCellStyle.Font
                End If
                If fnt Is Nothing Then
                    fnt = Me.DgvDeputy.Columns(arrCol(i)).InheritedStyle.Font
                End If
                If fnt Is Nothing Then
                    fnt = New Font(Me.Font.FontFamily, 10, FontStyle.Regular)
                End If
                fnt = Me.CreateFontForPersonal(font, fnt)
                If fnt IsNot Nothing Then
                    Me.DgvDeputy.Columns(arrCol(i)).DefaultCellStyle.Font = fnt
                End If
            Next i
        End If

        '必要であれば画面の制限作る
        mNeedsDeputy2 = Not (datVoter("選挙人属性").ToString = "4" AndAlso Me.mOwner IsNot Nothing AndAlso Me.mOwner.Index = 420)
        If mNeedsDeputy2 = False Then
            '非表示にできればよいがいろいろ問題があるので・・・
            With Me.DgvDeputy
                ' The column stays in the grid with a blank header, so the DeputyCol indexes still
                ' line up. Its cells are greyed by SetRowState and refused by IsUpdatable instead
                ' of being removed.
                .Columns(DeputyCol.代理補助者2).HeaderText = ""
            End With
            Me.ChkSameDeputy2.Visible = False
            Me.TxtNameDeputy2.Visible = False
        End If

        '[2]コントロールなどの操作開始
        Me.LstHelper.Items.Clear()      '代理補助者
        Me.LstReason.Items.Clear()      '代理理由

        ' Must run before SetMasterToHelperList, whose query filters on the ID and place code set
        ' here.
        Call Me.SetMasterInfo()

        ' Both list fills and the grid load read the owner's reason master. Without an owner, the
        ' lists stay empty, no grid rows are loaded and 決定 stays disabled.
        If Me.mOwner IsNot Nothing Then
            Call Me.SetMasterToReasonList()
            Call Me.SetMasterToHelperList()
            Call SetDeputyDataToDeputyList(DeputyList)
            Me.LblNameKanji.Text = Me.GetString(datVoter("漢字氏名"))
        End If

        mEnabled = Me.mOwner IsNot Nothing

        Me.BtnSet.Enabled = mEnabled

        '閲覧モードなど
        If AppGlobal.User.IsLevelReader(False) Then
            '閲覧モード
            Me.BtnSet.Enabled = False
            Me.BtnAddToHelperList.Enabled = False
        End If

    End Sub
#End Region

#Region "Null を String.Empty に変換 / String.Empty を Null に変換"
    ''' <summary>
    ''' Returns "" for Nothing and the trimmed text otherwise. Grid values pass through it so that
    ''' emptiness checks elsewhere can rely on Length = 0.
    ''' </summary>
    Private Function NullToEmpty(ByVal objValue As Object) As String
        Dim retValue As String = String.Empty
        If objValue IsNot Nothing Then
            retValue = objValue.ToString.Trim
        End If
        Return retValue
    End Function
#End Region

#Region "代理補助者リストに代理人情報を設定する"
    ''' <summary>
    ''' Builds one grid row per entry, in list order. Entries without a first helper become editable
    ''' rows. Entries that already have one become read-only until ChkEdit is confirmed.
    ''' </summary>
    Private Sub SetDeputyDataToDeputyList(ByVal lstVoteInfo As List(Of stMyVoteInfo))
        Me.DgvDeputy.Rows.Clear()
        Me.DgvDeputy.ScrollBars = ScrollBars.None

        With Me.DgvDeputy.DefaultCellStyle
            .BackColor = Color.White
            .SelectionBackColor = Color.White
        End With

        With Me.DgvDeputy.Columns(0).DefaultCellStyle
            .BackColor = Color.PaleGreen
            .SelectionBackColor = Color.PaleGreen
        End With

        'データ設定
        For Each info As stMyVoteInfo In lstVoteInfo
            Dim values(Me.DgvDeputy.Columns.Count - 1) As Object
            values(DeputyCol.選挙名) = info.ElectionName
            values(DeputyCol.代理補助者1) = Me.NullToEmpty(info.Deputy1Name)
            values(DeputyCol.代理補助者2) = Me.NullToEmpty(info.Deputy2Name)
            ' The visible reason text is looked up from the code. A code missing from the owner's
            ' master shows as blank, while the hidden code column keeps the code.
            values(DeputyCol.代理事由名) = Me.GetReasonName(info.DeputyReason)
            values(DeputyCol.代理事由コード) = Me.NullToEmpty(info.DeputyReason)

            Dim intRowIndex As Integer = Me.DgvDeputy.Rows.Add(values)
            ' Example: an entry whose Deputy1Name is Nothing yields "" here, so its row is
            ' editable (black election name). An entry with a name yields a grey read-only row.
            If values(DeputyCol.代理補助者1).ToString = String.Empty Then
                SetRowState(intRowIndex, True)
            Else
                SetRowState(intRowIndex, False)
            End If
        Next info

        '10行未満であれば空行を補填する
        If Me.DgvDeputy.Rows.Count < 10 Then
            Me.DgvDeputy.Rows.Add(10 - Me.DgvDeputy.Rows.Count)
        End If

        ' Scroll bars were switched off at the start and return only when real entries exceed ten.
        ' Exactly ten rows fit without one.
        If Me.DgvDeputy.Rows.Count > 10 Then
            Me.DgvDeputy.ScrollBars = ScrollBars.Vertical
        End If

    End Sub
#End Region

    ''' <summary>
    ''' 汎用マスタ 代理人補助者のためのマスタIDと投票所コードを設定する
    ''' </summary>
    ''' <remarks>
    ''' テーブル :汎用マスタ
    ''' マスタID :PVH11(代理人補助者名(在外・洋上投票用))
    ''' マスタID :PVH21(代理人補助者名)
    ''' マスタID :PVH22(代理人補助者名)
    ''' </remarks>
    Private Sub SetMasterInfo()
        Dim strCheckSub As String = ""

        ' SystemBefore takes priority over the owner's Index. Otherwise, Index 200 to 203 uses
        ' PVH22 with the polls code. Every other Index, including -1 when there is no owner, uses
        ' PVH21 with the accept place code.
        If AppGlobal.System.SystemBefore Then
            mDeputyMasterID = "PVH11"
            mVotingPlaceCode = AppGlobal.Terminal.AcceptPlaceCode

            Return
        End If

        Select Case If(mOwner IsNot Nothing, mOwner.Index, -1)
            Case 200, 201, 202, 203
                mDeputyMasterID = "PVH22"
                mVotingPlaceCode = AppGlobal.Terminal.PollsCode

            Case Else
                mDeputyMasterID = "PVH21"
                mVotingPlaceCode = AppGlobal.Terminal.AcceptPlaceCode

        End Select

    End Sub

    Private Sub SetMasterToHelperList()
        Dim strErr As String = ""
        Dim strSQL As String = Nothing
        Dim dtbMst As DataTable = Nothing
        Dim exResult As MessageDialogErrorException = Nothing

        ' Lists this master ID's names for the place code in DataI order. This matches the order
        ' in which RegisterDeputyMaster numbers new names (MAX(DataI) + 1).
        strSQL = "SELECT * FROM 汎用マスタ"
        strSQL &= " WHERE ID = " & Me.GetSqlStringValue(mDeputyMasterID)
        strSQL &= " AND CodeS = " & Me.GetSqlStringValue(mVotingPlaceCode)
        strSQL &= " ORDER BY DataI;"

        ' The whole load is retried while the failure carries a database index other than
        ' Integer.MinValue and the user answers Yes in SwitchAliveDatabase. Any other outcome ends
        ' the loop.
        Do
            exResult = Nothing
            Try
                dtbMst = AppGlobal.DB.GetDataTable(strSQL)
                ' Cleared once the table has been read, so the error box receives the SQL text
                ' only when the query itself failed.
                strSQL = String.Empty
                ' Cleared inside the Try so that a reload after a new registration rebuilds the
                ' list rather than appending to it.
                Me.LstHelper.Items.Clear()

                Dim stuHelper As CodeItemString = Nothing
                For i As Integer = 0 To dtbMst.Rows.Count - 1
                    Me.AddToHelperList(Me.GetString(dtbMst.Rows(i)("CodeI")), Me.GetString(dtbMst.Rows(i)("DataS")))
                Next i
                ' After the master rows, the cancel item with code "9999" is added. Dragging it
                ' onto a helper cell clears that cell.
                Me.AddToHelperList("9999", VALUE_INPUT_CANCEL)
            Catch dlgex As MessageDialogErrorException
                exResult = dlgex

            Catch ex As Exception
                ' Other failures are wrapped as ExceptionDbSelect so that the loop condition can
                ' read their DatabaseIndex.
                exResult = New ExceptionDbSelect(ex.Message, ex)

            Finally
                If dtbMst IsNot Nothing Then
                    dtbMst.Dispose()
                    dtbMst = Nothing
                End If
            End Try

            If exResult IsNot Nothing Then
                Me.ShowErrorBox(AppGlobal.User, "代理補助者マスタの取得中にエラーが発生しました。", exResult, strSQL)
            End If

        Loop While exResult IsNot Nothing AndAlso _
                   exResult.DatabaseIndex <> Integer.MinValue AndAlso _
                   Me.SwitchAliveDatabase(exResult.DatabaseIndex) = Windows.Forms.DialogResult.Yes

    End Sub

    ''' <summary>
    ''' Rows with an empty DataS are skipped, so blank names never appear as drag sources.
    ''' </summary>
    Private Sub AddToHelperList(ByVal strHelperCode As String, ByVal strHelperName As String)
        If String.IsNullOrEmpty(strHelperName) = False Then
            Dim stuHelper As New CodeItemString(strHelperName, strHelperCode, False)
            Me.LstHelper.Items.Add(stuHelper)
        End If
    End Sub

    ''' <summary>
    ''' Linear search of the owner's reason master by code, using a text comparison under Option
    ''' Compare Text. Returns "" when no item matches. Requires mOwner to be set.
    ''' </summary>
    Private Function GetReasonName(ByVal wCode As String) As String

        Dim wResult As String = String.Empty
        For Each codeItem As CodeItemString In Me.mOwner.Mst代理事由コード
            If codeItem.Code = wCode Then
                wResult = codeItem.Text
                Exit For
            End If
        Next
        Return wResult
    End Function

    ''' <summary>
    ''' Fills LstReason with new items copied from the owner's reason master in its order, then the
    ''' cancel item with code "9999". These items are dragged as CodeItemString objects, not as
    ''' text.
    ''' </summary>
    Private Sub SetMasterToReasonList()
        Me.LstReason.Items.Clear()

        Dim stuReason As CodeItemString = Nothing
        For Each codeItem As CodeItemString In Me.mOwner.Mst代理事由コード
            Dim item As New CodeItemString(codeItem.Text, codeItem.Code, False)
            stuReason = item
            Me.LstReason.Items.Add(stuReason)
        Next codeItem

        '9999:取消
        Dim itemCancel As New CodeItemString(VALUE_INPUT_CANCEL, "9999", False)
        Me.LstReason.Items.Add(itemCancel)

    End Sub


    ''' <summary>
    ''' キャンセルボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' Closes without touching the caller's list, leaving MyResult False.
        Me.Close()
    End Sub

    ''' <summary>
    ''' 決定ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSet.Click

        ' Stays empty on success. Any text placed here is shown to the user and keeps the form
        ' open.
        Dim wMsg As String = String.Empty

        ' Without an owner, no checks run and the form would close with MyResult True. BtnSet is
        ' disabled in that case.
        If Me.mOwner IsNot Nothing Then
            ' The message names the unchanged fields and mentions 代理補助者２ only when the second
            ' helper is in use.
            If Me.mChanged = False Then
                '変更されていない場合は何もしない
                wMsg = "代理補助者１" & CType(IIf(mNeedsDeputy2, "、 代理補助者２", ""), String).ToString & "、代理事由のどれも変更されておりません。"
            Else
                Dim lstEdit As New List(Of stMyVoteInfo)(Me.mDeputyList)
                ' Every row that has an election name is checked, including read-only ones.
                ' Checking stops at the first bad row.
                For Each row As DataGridViewRow In DgvDeputy.Rows
                    If row.Cells(0).Value Is Nothing Then
                        Continue For
                    End If

                    Dim wDeputy1Name As String = Me.NullToEmpty(row.Cells(DeputyCol.代理補助者1).Value)
                    Dim wDeputy2Name As String = Me.NullToEmpty(row.Cells(DeputyCol.代理補助者2).Value)
                    Dim wDeputyReason As String = Me.NullToEmpty(row.Cells(DeputyCol.代理事由コード).Value)

                    ' Rules are applied in this order. With AcceptNeedDeputy, every row needs a
                    ' first helper. Without it, a row with no first helper must also have no
                    ' second helper and no reason, and is then accepted as blank. A row with a
                    ' first helper needs a second one when mNeedsDeputy2 is True, and always needs
                    ' a reason. Example: first "A", no second, a reason set: this fails only when
                    ' mNeedsDeputy2 is True.
                    If AppGlobal.System.AcceptNeedDeputy AndAlso wDeputy1Name.Length = 0 Then
                        wMsg = "代理補助者の氏名を入力してください。"
                        Exit For
                    ElseIf wDeputy1Name.Length = 0 Then
                        If wDeputy2Name.Length <> 0 OrElse wDeputyReason.Length <> 0 Then
                            wMsg = "代理補助者の氏名を入力してください。"
                            Exit For
                        ElseIf wDeputy2Name.Length = 0 AndAlso wDeputyReason.Length <> 0 Then
                            wMsg = "代理補助者の氏名を入力してください。"
                            Exit For
                        End If
                    ElseIf wDeputy2Name.Length = 0 AndAlso Me.mNeedsDeputy2 Then
                        wMsg = "代理補助者の氏名を入力してください。"
                        Exit For
                    ElseIf wDeputyReason.Length = 0 Then
                        wMsg = "代理事由を入力してください。"
                        Exit For
                    End If

                    ' row.Index works as the list index because data rows were added first and in
                    ' list order.
                    Dim objDeputy As stMyVoteInfo = lstEdit.Item(row.Index)
                    objDeputy.Deputy1Name = wDeputy1Name
                    objDeputy.Deputy2Name = wDeputy2Name
                    objDeputy.DeputyReason = wDeputyReason
                    ' stMyVoteInfo is a structure, so the edited copy must be stored back.
                    ' The edits are held in a copy and stored into mDeputyList, the caller's
                    ' List object, only after every row passes.
                    lstEdit.Item(row.Index) = objDeputy
                Next
                ' Assigning element by element keeps the same List instance the caller holds.
                ' lstEdit has the same count as mDeputyList because it was copied from it.
                If wMsg.Length = 0 Then
                    For i As Integer = 0 To lstEdit.Count - 1
                        mDeputyList.Item(i) = lstEdit.Item(i)
                    Next i
                End If
            End If
        End If


        If wMsg.Length <> 0 Then
            Me.ShowInformationBox(Me, wMsg)
            Exit Sub
        End If
        '入力ＯＫ
        Me.MyResult = True

        Me.Close()

    End Sub

#Region "Drag Drop"
    '代理補助者１２コントロール用
    Private Sub TxtNameDeputy_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TxtNameDeputy1.MouseDown, TxtNameDeputy2.MouseDown
        ' Starts a copy drag of the trimmed text. An empty box drags "", which clears a helper
        ' cell when dropped on it.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ctrl As TextBox = CType(sender, TextBox)
            Dim txt As String = ctrl.Text.Trim
            Dim Effect As DragDropEffects = ctrl.DoDragDrop(txt, DragDropEffects.Copy)
        End If

    End Sub

    '代理補助者リスト
    Private Sub LstHelper_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LstHelper.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' IndexFromPoint returns a negative value when the press is not on an item, so no drag
            ' starts.
            Dim index As Integer = LstHelper.IndexFromPoint(e.X, e.Y)

            If index >= 0 Then
                ' Only the display text is dragged, so the helper's code never reaches the grid.
                ' The cancel item is recognised on drop by this text.
                Dim txt As String = DirectCast(Me.LstHelper.Items(index), CodeItemString).Text
                Dim Effect As DragDropEffects = LstHelper.DoDragDrop(txt, DragDropEffects.Copy)
            End If
        End If
    End Sub
    '代理事由リスト
    Private Sub LstReason_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LstReason.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim index As Integer = LstReason.IndexFromPoint(e.X, e.Y)

            If index >= 0 Then
                Dim cg As CodeItemString = DirectCast(Me.LstReason.Items(index), CodeItemString)
                ' The whole item is dragged so that the drop can write both the reason text and
                ' its code.
                Dim Effect As DragDropEffects = LstReason.DoDragDrop(cg, DragDropEffects.Copy)
            End If
        End If
    End Sub

    '一覧のフォーカス枠の描画防止
    Private Sub DgvDeputy_RowPrePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPrePaintEventArgs) Handles DgvDeputy.RowPrePaint
        ' Removes the focus part from every row's painting, so no focus frame is drawn in the
        ' grid.
        e.PaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus
    End Sub


    Private Sub DgvDeputy_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DgvDeputy.DragEnter
    End Sub

    Private Sub DgvDeputy_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DgvDeputy.DragOver

        ' DragEventArgs coordinates are in screen space, so they are converted before hit testing.
        Dim hit As DataGridView.HitTestInfo = ScreenPointToHitTestInfo(DgvDeputy, e.X, e.Y)
        ' Refused by default. Copy is granted only for a string over an editable helper cell, or a
        ' CodeItemString over an editable reason-name cell. This decides whether DragDrop fires at
        ' all.
        e.Effect = DragDropEffects.None

        If hit.Type = DataGridViewHitTestType.Cell Then
            ' Passing the column index blocks the second-helper column when mNeedsDeputy2 is
            ' False. Drops on the election-name or code columns are never accepted.
            If IsUpdatable(hit.RowIndex, hit.ColumnIndex) Then
                Select Case hit.ColumnIndex
                    Case DeputyCol.代理補助者1, DeputyCol.代理補助者2
                        If e.Data.GetDataPresent(GetType(String)) = False Then
                            Exit Sub
                        End If
                        e.Effect = DragDropEffects.Copy

                    Case DeputyCol.代理事由名
                        If e.Data.GetDataPresent(GetType(CodeItemString)) Then
                            e.Effect = DragDropEffects.Copy
                        End If

                End Select
            End If
        End If
    End Sub

    Private Sub DgvDeputy_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DgvDeputy.DragDrop

        Dim hit As DataGridView.HitTestInfo = ScreenPointToHitTestInfo(DgvDeputy, e.X, e.Y)
        e.Effect = DragDropEffects.None
        ' The drop position, data type and editability are checked again here, independently of
        ' DragOver.
        If hit.Type <> DataGridViewHitTestType.Cell Then Exit Sub

        Select Case hit.ColumnIndex
            Case DeputyCol.代理補助者1, DeputyCol.代理補助者2
                If e.Data.GetDataPresent(GetType(String)) = False Then
                    Exit Sub
                End If
                If IsUpdatable(hit.RowIndex, hit.ColumnIndex) Then
                    Dim txt As String = e.Data.GetData(GetType(String)).ToString
                    ' The cancel item's text becomes an empty string, so SetHelper clears the
                    ' cell.
                    If txt = VALUE_INPUT_CANCEL Then
                        txt = String.Empty
                    End If
                    Call SetHelper(hit.RowIndex, hit.ColumnIndex, txt)


                    ' When the matching "same" checkbox is ticked, the value is also written into
                    ' that column of every editable row, including the target row again.
                    ' SetHelper's duplicate check still applies to each row.
                    If (hit.ColumnIndex = DeputyCol.代理補助者1 AndAlso Me.ChkSameDeputy1.Checked) OrElse _
                       (hit.ColumnIndex = DeputyCol.代理補助者2 AndAlso Me.ChkSameDeputy2.Checked) Then

                        For Each row As DataGridViewRow In DgvDeputy.Rows
                            With row
                                If IsUpdatable(.Index) Then
                                    Call SetHelper(.Index, hit.ColumnIndex, txt)
                                End If
                            End With
                        Next
                    End If
                End If

            Case DeputyCol.代理事由名
                Dim itemCg As CodeItemString
                If e.Data.GetDataPresent(GetType(CodeItemString)) Then
                    ' Reason drops check only the row, because the reason column is never blocked.
                    If IsUpdatable(hit.RowIndex) Then

                        ' A fresh item is built from the dragged item's Code and Text, so the
                        ' cancel replacement below does not alter the item shown in LstReason.
                        itemCg = New CodeItemString
                        With DirectCast(e.Data.GetData(GetType(CodeItemString)), CodeItemString)
                            itemCg.Code = .Code
                            itemCg.Text = .Text
                        End With

                        ' Dropping cancel clears both text and code, so validation treats the row
                        ' as having no reason.
                        If itemCg.Text = VALUE_INPUT_CANCEL Then
                            itemCg.Text = String.Empty
                            itemCg.Code = String.Empty
                        End If

                        Me.DgvDeputy.Rows(hit.RowIndex).Cells(DeputyCol.代理事由名).Value = itemCg.Text
                        Me.DgvDeputy.Rows(hit.RowIndex).Cells(DeputyCol.代理事由コード).Value = itemCg.Code         '畳み込まれている項目を見せてはいけない
                        mChanged = True

                        ' With ChkSameReason ticked, the same text and code go into every editable
                        ' row. Padded rows are skipped by IsUpdatable.
                        If Me.ChkSameReason.Checked Then
                            For Each row As DataGridViewRow In DgvDeputy.Rows
                                With row
                                    If IsUpdatable(.Index) Then
                                        .Cells(DeputyCol.代理事由名).Value = itemCg.Text
                                        .Cells(DeputyCol.代理事由コード).Value = itemCg.Code       '畳み込まれている項目を見せてはいけない
                                    End If
                                End With
                            Next
                        End If
                    End If
                End If
        End Select
    End Sub


    Private Sub TxtNameDeputy2_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TxtNameDeputy2.DragEnter

    End Sub

    Private Sub TxtNameDeputy2_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TxtNameDeputy2.DragDrop

    End Sub

    ''' <summary>
    ''' Converts screen coordinates from a drag event to the grid's client coordinates and returns
    ''' the grid's hit test at that point.
    ''' </summary>
    Private Function ScreenPointToHitTestInfo(ByVal dgv As DataGridView, ByVal ScreenX As Integer, ByVal ScreenY As Integer) As DataGridView.HitTestInfo
        Dim p As Point = dgv.PointToClient(New Point(ScreenX, ScreenY))
        Return dgv.HitTest(p.X, p.Y)

    End Function

    ''' <summary>
    ''' Writes a helper name into one helper column of a row, but refuses a name equal to the one
    ''' already in that row's other helper column. An empty name always clears. Example: if 代理補助者1
    ''' is "A", dropping "A" into 代理補助者2 changes nothing and leaves mChanged as it was, while
    ''' dropping "B" writes it and sets mChanged. Data rows hold a string in both helper cells via
    ''' NullToEmpty, so the ToString call has a value.
    ''' </summary>
    Private Sub SetHelper(ByVal intRowIndex As Integer, ByVal intColIndexTo As Integer, ByVal strHelper As String)
        ' Picks the opposite helper column to the one being written.
        Dim intColIndexFrom As Integer = CType(IIf(intColIndexTo = DeputyCol.代理補助者1, _
                                                   DeputyCol.代理補助者2, DeputyCol.代理補助者1), Integer)

        With Me.DgvDeputy.Rows(intRowIndex)

            If strHelper = String.Empty OrElse .Cells(intColIndexFrom).Value.ToString <> strHelper Then
                .Cells(intColIndexTo).Value = strHelper
                mChanged = True
            End If
        End With

    End Sub


#End Region


#Region "代理補助者リストに追加 ボタン処理"
    ''' <summary>
    ''' Collects the trimmed, non-empty texts of both name boxes and asks for confirmation. On a
    ''' successful insert into the helper master, it reloads LstHelper so the new names become
    ''' draggable.
    ''' </summary>
    Private Sub BtnAddToHelperList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddToHelperList.Click
        Dim blnResult As Boolean = False
        Dim lstHelperName As New List(Of String)

        If Me.TxtNameDeputy1.Text.Trim <> String.Empty Then
            lstHelperName.Add(Me.TxtNameDeputy1.Text.Trim)
        End If

        If Me.TxtNameDeputy2.Text.Trim <> String.Empty Then
            lstHelperName.Add(Me.TxtNameDeputy2.Text.Trim)
        End If

        If lstHelperName.Count <= 0 Then
            '何もしない
            Exit Sub
        End If

        ' Declining leaves the master untouched.
        If Me.ShowQuestionBox(Me, "代理補助者リストに追加しますか？", True) = False Then
            '何もしない
            Exit Sub
        End If

        If Me.RegisterDeputyMaster(lstHelperName) = True Then
            '登録できた場合
            '画面リストを再設定する
            Call Me.SetMasterToHelperList()
        End If

    End Sub

    ''' <summary>
    ''' Inserts each name as a new master row inside Serializable transactions from AppGlobal.DB,
    ''' with each Command bound to the Transaction at the same position. If every insert reports one
    ''' row, each transaction is committed; otherwise each is rolled back. The connection is closed
    ''' and commands and transactions are disposed before returning. Returns False after showing an
    ''' error box.
    ''' </summary>
    Private Function RegisterDeputyMaster(ByRef lstHelperName As List(Of String)) As Boolean
        Dim result As Boolean = True
        Dim exResult As Exception = Nothing
        Dim ProcName As String = String.Empty

        Dim Transaction() As System.Data.Common.DbTransaction = Nothing
        Dim Command() As System.Data.Common.DbCommand = Nothing
        Dim wSql As String = Nothing
        Dim wServerNow As String = Nothing
        Dim wUpdateUser As String = Nothing
        Dim wUnicodeKana As String = String.Empty   '汎用マスタ値
        Dim wTerminalMode As String = String.Empty
        Dim wCommandIndex As Integer = 0

        Try
            ProcName = "代理補助者マスタの登録準備中"
            AppGlobal.DB.OpenConnection(False)
            Transaction = AppGlobal.DB.GetDataTransaction(IsolationLevel.Serializable)
            Command = AppGlobal.DB.GetDataCommand()

            For intLoopCount As Integer = 0 To Transaction.Length - 1
                Command(intLoopCount).Transaction = Transaction(intLoopCount)
            Next
            wServerNow = AppGlobal.DB.GetServerNowSql()
            wUpdateUser = Me.GetSqlStringValue(AppGlobal.User.UserID)

            wSql = String.Empty
            wUnicodeKana = String.Empty
            wTerminalMode = String.Empty

            '代理補助者マスタをトランザクション中に登録処理を行う
            ProcName = "代理補助者マスタの登録処理中"

            For Each wUnicodeKana In lstHelperName
                If String.IsNullOrEmpty(wUnicodeKana.Trim) Then
                    Continue For
                End If
                'INSERT
                wSql = "INSERT INTO 汎用マスタ("
                wSql &= "[ID], [CodeI], [CodeS], [DataI], [DataS], [UpdateTime], [UpdateUser]"
                wSql &= ")"
                ' INSERT ... SELECT computes the next CodeI and DataI on the server as MAX + 1
                ' over this ID and place code. With no existing rows, the aggregate still yields
                ' one row whose NULL becomes 0, giving 1. Example: a maximum CodeI of 7 and a
                ' maximum DataI of 12 give 8 and 13.
                wSql &= " SELECT"
                wSql &= " " & GetSqlStringValue(mDeputyMasterID)
                wSql &= " ,"
                ' SQL Server uses IsNULL(x, 0). The other database kind uses Iif(IsNULL(x), 0, x)
                ' for the same result.
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    wSql &= "IsNULL(MAX(CodeI), 0)"
                Else
                    wSql &= "Iif(IsNULL(MAX(CodeI)), 0, MAX(CodeI))"
                End If
                wSql &= " + 1 AS CodeI_New"
                wSql &= " , " & Me.GetSqlStringValue(mVotingPlaceCode)
                wSql &= " ,"
                If AppGlobal.DB.Kind = DatabaseKind.SqlServer Then
                    wSql &= "IsNULL(MAX(DataI), 0)"
                Else
                    wSql &= "Iif(IsNULL(MAX(DataI)), 0, MAX(DataI))"
                End If
                wSql &= " + 1 AS DataI_New"
                ' The name goes through the Unicode literal helper, unlike the other string values
                ' in this statement.
                wSql &= " , " & Me.GetSqlStringValueUnicode(wUnicodeKana)
                wSql &= " , " & AppGlobal.DB.GetServerNowSql()
                wSql &= " , " & Me.GetSqlStringValue(AppGlobal.User.UserID)
                wSql &= " FROM 汎用マスタ"
                'WHERE
                wSql &= " WHERE ID = " & Me.GetSqlStringValue(mDeputyMasterID)
                wSql &= " AND CodeS = " & Me.GetSqlStringValue(mVotingPlaceCode)
                ''''''''''''''''''''''''''''''''''''''
                result = Me.ExecuteCommand( _
                            Transaction, Command, _
                            wSql, _
                            exResult, wCommandIndex _
                        )

                ' Stops at the first failed insert. The False result then rolls back every
                ' transaction below.
                If result = False Then
                    Exit For
                End If
            Next

            '確定
            ProcName = "代理補助者マスタの登録確定中"
            If Transaction IsNot Nothing Then
                For intTransCount As Integer = 0 To Transaction.Length - 1
                    If result = True Then
                        Transaction(intTransCount).Commit()
                    Else
                        Transaction(intTransCount).Rollback()
                    End If
                Next
            End If
        Catch tex As Exception
            ' Any exception, including one thrown during commit, marks the registration as failed.
            ' Cleanup below still runs.
            exResult = tex

            result = False
        End Try

        'データベースをオープンしていればクローズ
        If AppGlobal.DB.IsOpened() Then
            ' Closed whether or not the work succeeded, before any error box is shown.
            AppGlobal.DB.CloseConnection(False)
        End If

        If result = False Then
            Dim wShowCommand As System.Data.Common.DbCommand = Nothing
            If Command IsNot Nothing Then
                ' The command at wCommandIndex is shown alongside the error.
                wShowCommand = Command(wCommandIndex)
            End If
            Me.ShowErrorBox(AppGlobal.User, _
                            ProcName & "にエラーが発生しました。", _
                            exResult, _
                            wShowCommand _
                            )
        End If

        If Command IsNot Nothing Then
            For intLoopCount As Integer = 0 To Command.Length - 1
                Command(intLoopCount).Dispose()
                Command(intLoopCount) = Nothing
            Next
            Command = Nothing
        End If

        If Transaction IsNot Nothing Then
            For intLoopCount As Integer = 0 To Transaction.Length - 1
                Transaction(intLoopCount).Dispose()
                Transaction(intLoopCount) = Nothing
            Next
            Transaction = Nothing
        End If

        Return result
    End Function

    ''' <summary>
    ''' Runs one SQL text through the commands via AppGlobal.DB. It succeeds only when every
    ''' returned count is exactly 1, matching the single row the INSERT ... SELECT produces; an
    ''' empty result array also passes, because All is True for no elements. An exception is handed
    ''' back through objEx and yields False.
    ''' </summary>
    Private Function ExecuteCommand(ByVal objTransaction() As System.Data.Common.DbTransaction, _
                                  ByVal objCommand() As System.Data.Common.DbCommand, _
                                  ByVal strSql As String, _
                                  ByRef objEx As System.Exception, _
                                  ByRef intCommandIndex As Integer _
                                 ) As Boolean
        '---------------------------------------------------------------------
        'SQL文実行
        '---------------------------------------------------------------------
        'RETURN   TRUE:OK  FALSE=NG
        '---------------------------------------------------------------------
        Dim tranRet As Boolean

        tranRet = True
        Try
            Dim intResult As Integer() = AppGlobal.DB.ExecuteCommandSql(objCommand, strSql)
            tranRet = intResult.All(Function(r) r = 1)
        Catch ex As Exception
            objEx = ex
            tranRet = False
        End Try

        Return tranRet

    End Function
#End Region

#Region "チェックマークが変更された場合"
    ''' <summary>
    ''' Once confirmed, ChkEdit unlocks every data row, including rows that already had helpers, and
    ''' is then disabled so the unlock cannot be undone. Changes made while the form is not visible
    ''' are ignored. Declining unchecks the box, and the resulting second event exits at the first
    ''' test.
    ''' </summary>
    Private Sub ChkEdit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkEdit.CheckedChanged

        If Me.Visible = False OrElse Me.ChkEdit.Checked = False Then
            '何もしない
            Exit Sub
        End If

        If Me.ShowQuestionBox(Me, "登録済みの補助者を修正できるようにします。よろしいですか？", True) = False Then
            Me.ChkEdit.Checked = False
            '何もしない
            Exit Sub
        End If

        For Each row As DataGridViewRow In Me.DgvDeputy.Rows
            With row
                If .Cells(0).Value Is Nothing Then
                    Continue For
                End If

                Call SetRowState(.Index, True)
            End With
        Next

        Me.ChkEdit.Enabled = False
    End Sub
#End Region

#Region "代理人一覧の行を設定"
    ''' <summary>
    ''' A row's editability is stored in the election-name cell's fore colour: Black means editable,
    ''' Green means read-only. IsUpdatable reads that colour back, so the two methods must stay in
    ''' step. Editable rows also clear ReadOnly, and when the second helper is unused, its cell
    ''' (index 2) is greyed even in editable rows.
    ''' </summary>
    Private Sub SetRowState(ByVal intRowIndex As Integer, ByVal blnUpdatable As Boolean)
        With Me.DgvDeputy.Rows(intRowIndex)
            If blnUpdatable Then
                .ReadOnly = False
                .Cells(0).Style.ForeColor = Color.Black
                .Cells(0).Style.SelectionForeColor = Color.Black
                If mNeedsDeputy2 = False Then
                    .Cells(2).Style.ForeColor = Color.Gray
                    .Cells(2).Style.SelectionForeColor = Color.Gray
                End If
                .DefaultCellStyle.ForeColor = Color.Black
                .DefaultCellStyle.SelectionForeColor = Color.Black
            Else
                .ReadOnly = True
                .Cells(0).Style.ForeColor = Color.Green       '選挙名はグリーン
                .Cells(0).Style.SelectionForeColor = Color.Green
                .DefaultCellStyle.ForeColor = Color.Gray
                .DefaultCellStyle.SelectionForeColor = Color.Gray
            End If
        End With

    End Sub


    ''' <summary>
    ''' Returns True only for an existing row whose election-name cell is Black. It always returns
    ''' False for the second-helper column when mNeedsDeputy2 is False. Padded rows never received
    ''' the Black style, so they are refused. Example: IsUpdatable(3, DeputyCol.代理補助者2) on an
    ''' editable row is False when the second helper is not used.
    ''' </summary>
    Private Function IsUpdatable(ByVal intRowIndex As Integer, Optional ByVal intColIndex As Integer = -1) As Boolean
        Dim blnResult As Boolean = False

        If intRowIndex >= 0 AndAlso intRowIndex <= Me.DgvDeputy.Rows.Count - 1 Then
            If mNeedsDeputy2 OrElse intColIndex <> DeputyCol.代理補助者2 Then
                blnResult = (Me.DgvDeputy.Rows(intRowIndex).Cells(0).Style.ForeColor = Color.Black)
            End If
        End If

        Return blnResult
    End Function

#End Region

End Class
