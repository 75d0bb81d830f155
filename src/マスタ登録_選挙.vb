' Maintains election records grouped by execution date on a form derived from the shared
' master-registration base form. The constructor disables the form while it counts elections. It
' loads the election-kind master only when that count succeeds, and loads the execution-day ID
' master only when the election-kind table was obtained, then fills the date list and resets the
' controls. Both master tables are shared by the default-age lookup, the closing checks and the
' ID-registration button, which reloads the ID table. Closing can be cancelled for unsaved
' elections or for dates lacking an ID; otherwise both tables are disposed.
Imports Mirenia.ExUserControls
Imports Mirenia.ElectionData
Imports Mirenia.ElectionDay

Partial Public Class マスタ登録_選挙
    Inherits マスタ登録_Basis

    Protected WithEvents 更新済_DGV As System.Windows.Forms.DataGridView

    Private 執行日ＩＤ As String = ""
    Private 執行日付 As String = ""

    ''' <summary>
    ''' Whether another election may be added; false when the count could not be read (negative) or
    ''' has reached COUNT_ELECTION_MAX.
    ''' </summary>
    Private mCanAdd As Boolean = True

    ''' <summary>
    ''' Edit-mode flag; the cancel handler clears it.
    ''' </summary>
    Private mIsEdit As Boolean = False

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.BtnDelete.Enabled = False
        Me.削除_GroupBox.Enabled = False

        Me.Btn新規.Enabled = Not AppGlobal.User.IsLevelReader(False)

        '2013/03/01 
        InitializeErrorBox(Me, AppGlobal.System)

        '------------------------------------------
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        '------------------------------------------
        Dim cnt As Integer = Me.getElectionCount
        ' If COUNT_ELECTION_MAX were 10, a count of 9 gives True, while 10 or -1 give False.
        Me.mCanAdd = (cnt >= 0 And cnt < Me.COUNT_ELECTION_MAX)
        If cnt >= 0 Then
            ' A negative count skips both master loads, so mMst選挙種別 and mMst執行日ID may stay
            ' Nothing.
            Me.mMst選挙種別 = getElectionMastorData()
        End If
        If Me.mMst選挙種別 IsNot Nothing Then
            Me.mMst執行日ID = Me.getExecuteDayIdData()
        End If
        Me.setElectionList()
        Me.clearControls()

        '2013/11/22 debug
        Me.clearControls_Sub()

        Me.ListElection.Enabled = True
        Me.EditPanel.Enabled = False
        Me.BtnUpdate.Enabled = False
        Me.BtnCancel.Enabled = False
        Me.RadioButton1.Checked = True
        '------------------------------------------
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        Me.Enabled = True
        '------------------------------------------

        'chg 2013/02/04
        Dim i As Integer = Me.get選挙区分マスタData
        ' The flag is only ever set to True here, when the lookup returns 0.
        If i = 0 Then
            Me.選挙区分flag = True
        End If

        '2013/09/18
        更新Counttxt.Text = "0"

        ' The restricted-election button is shown only when the system has plural wards.
        Me.BtnToElection.Visible = AppGlobal.System.PluralWard

    End Sub

    ''' <summary>執行日の満年齢デフォルト設定値を取得する</summary>
    ''' <returns>執行日の満年齢デフォルト設定値；そもそも「設定」がない場合は、このシステムでの標準既定値が返される。</returns>
    ''' <remarks>選挙種別マスタから、先頭の行より選択し、設定値を返す。</remarks>
    Private Function defaultAgeText(Optional ByVal electKindCode As String = "") As String
        '  デフォルト値の取得方法を修正
        If Me.mMst選挙種別 Is Nothing Then
            Return Me.DEFAULT_AGE.ToString    '（ありえないが）
        End If
        ' A master without the 執行日満年齢 column means no setting exists, so the system default is
        ' used.
        If Not Me.mMst選挙種別.Columns.Contains("執行日満年齢") Then
            Return Me.DEFAULT_AGE.ToString    '設定がない場合は既定値を使用する
        End If

        Dim selElectKind As String = ""
        ' With no kind code the filter stays empty, so Select returns every row and the first
        ' master row supplies the value.
        If Not String.IsNullOrEmpty(electKindCode) Then
            selElectKind = "[選挙種別]='" & electKindCode & "'"
        End If
        'Select文：条件に一致するレコードを取得
        Dim dr() As DataRow = Me.mMst選挙種別.Select(selElectKind)
        If dr Is Nothing OrElse dr.Length < 1 Then
            Return Me.DEFAULT_AGE.ToString    '（ありえないが）
        End If

        ' Delegates to the DataRow overload, which reads the age from the first matching row.
        Return defaultAgeText(dr(0))
    End Function

    ''' <summary>
    ''' Returns the row's 執行日満年齢 as text, falling back to DEFAULT_AGE when the row is Nothing, the
    ''' column is absent or the value is empty; a row with an empty value therefore yields
    ''' DEFAULT_AGE.ToString.
    ''' </summary>
    Private Function defaultAgeText(ByVal masterRow As DataRow) As String
        If masterRow Is Nothing Then
            Return Me.DEFAULT_AGE.ToString    '（ありえないが）
        End If
        If Not Me.mMst選挙種別.Columns.Contains("執行日満年齢") Then
            Return Me.DEFAULT_AGE.ToString    '設定がない場合は既定値を使用する
        End If

        Dim ret As String = Me.GetString(masterRow("執行日満年齢"))
        If String.IsNullOrEmpty(ret) Then
            Return Me.DEFAULT_AGE.ToString    '設定が空である場合は既定値を使用する
        End If
        Return ret
    End Function

    Private Sub Form_FormClosing(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                     Handles Me.FormClosing
        ' The unsaved-data check runs only while an election ID is shown in the edit area.
        If Me.TxtElectionID.Text.Length > 0 Then
            'データの更新が必要な場合
            Dim isConfirm As Boolean = False
            Try
                Dim elections() As ElectionData = AppGlobal.Election.GetElectionDataArray()
                For iElection As Integer = 0 To elections.Length - 1
                    Dim isMasterExists As Boolean = False
                    For iMst執行日ID As Integer = 0 To Me.mMst執行日ID.Rows.Count - 1
                        Dim MstRow As DataRow = Me.mMst執行日ID.Rows(iMst執行日ID)
                        '執行日が一致するマスターがあるかチェック
                        If Me.GetDate(MstRow("執行日")) = elections(iElection).ExecuteDay Then
                            isMasterExists = True
                            Exit For
                        End If
                    Next
                    If Not (isMasterExists) Then
                        ' Only the first election without a master row prompts; answering yes lets
                        ' the close continue, answering no cancels it.
                        If Me.ShowQuestionBox(Me, "編集中の情報を保存せずに画面を閉じますか？", False) Then
                            Exit For
                        End If
                        isConfirm = True
                        Exit For
                    End If
                Next
                For i As Integer = 0 To elections.Length - 1
                    elections(i) = Nothing
                Next
                elections = Nothing
            Catch ex As Exception
                ' Any failure during the check lets the form close rather than blocking it.
                isConfirm = False
            End Try
            If isConfirm Then
                '因みに、Cancel属性は、VB6におけるCancel変数と同じ。
                e.Cancel = True
                Exit Sub
            End If
        End If
        ' Except on TRK systems, every listed date must have a non-null 執行日ID before the form may
        ' close.
        If AppGlobal.System.SystemKind <> SystemKindKind.TRK Then
            'TRK以外のシステムの場合、執行日IDを確認
            '  未設定がある場合は、設定するまで遷移させない
            Dim mst As DataTable = Me.getExecuteDayIdData
            Dim dNoId As New List(Of String)
            For Each day_str As String In ListElection.Items
                ' List items are converted with ToGG so they match the date format stored in the
                ' master's 執行日 column.
                Dim dr() As DataRow = mst.Select("[執行日]='" & AppGlobal.Format.ToGG(CObj(day_str)) & "' AND [執行日ID] IS NOT NULL")
                If dr.Length < 1 Then
                    dNoId.Add(day_str)
                End If
            Next
            If dNoId.Count > 0 Then
                Me.ShowInformationBox(Me, _
                                      "執行日IDが設定されていない執行日があります:" & vbCrLf & _
                                      vbTab & String.Join(vbCrLf & vbTab, dNoId.ToArray))
                e.Cancel = True
                ' Selecting the first missing date takes the user straight to a date that still
                ' needs an ID.
                ListElection.SelectedItem = dNoId(0)
                Exit Sub
            End If
        End If
        ' The tables are disposed only after both checks pass, because a cancelled close keeps the
        ' form open and still uses them.
        If Me.mMst選挙種別 IsNot Nothing Then
            Me.mMst選挙種別.Dispose()
            Me.mMst選挙種別 = Nothing
        End If
        If Me.mMst執行日ID IsNot Nothing Then
            Me.mMst執行日ID.Dispose()
            Me.mMst執行日ID = Nothing
        End If
        Me.mEditData = Nothing
    End Sub

    Private Sub BtnAddExecuteID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles BtnAddExecuteID.Click
        'マスタ登録専用のバーコード読み取りフォームを表示する
        Dim frm As New バーコード設定_執行日ID登録()
        frm.ShowDialog(Me)
        If (Not (frm.IsDisposed)) Then
            frm.Dispose()
        End If
        frm = Nothing
        'DBからファイルが作成されている場合、その情報を再取得する
        Me.Enabled = False
        Me.UseWaitCursor = True
        Me.Cursor = Cursors.WaitCursor
        ' The dialog may have registered new IDs, so the cached ID table is discarded and read
        ' again.
        If Me.mMst執行日ID IsNot Nothing Then
            Me.mMst執行日ID.Dispose()
            Me.mMst執行日ID = Nothing
        End If
        Me.mMst執行日ID = Me.getExecuteDayIdData

        Me.Cursor = Cursors.Default
        Me.UseWaitCursor = False
        Me.Enabled = True
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles BtnCancel.Click

        Me.BtnDelete.Enabled = False
        Me.削除_GroupBox.Enabled = False
        Me.EditPanel.Enabled = False

        Me.BtnUpdate.Enabled = False
        Me.BtnCancel.Enabled = False

        ' The selection is redisplayed from mEditData before it is cleared, which discards the
        ' unsaved edits.
        Call Me.showSelectData(Me.mEditData)

        Me.ListElection.Enabled = True
        Me.ElectionDataDGV.Enabled = True
        Me.Btn新規.Enabled = True
        Me.mIsEdit = False
        Me.mEditData = Nothing
        Me.clearControls()

        Me.ListElection.Select()
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles BtnClose.Click
        Me.BtnDelete.Enabled = False
        Me.削除_GroupBox.Enabled = False

        Me.Close()
    End Sub

    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        ' RadioButton1 chooses single-record deletion; any other choice runs bulk deletion.
        If Me.RadioButton1.Checked = True Then
            Me.一件削除(sender, e)
        Else
            Me.一括削除(sender, e)
        End If
    End Sub


    Private Sub BtnToElection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnToElection.Click

        ' Using disposes the dialog once it is closed.
        Using frm As New マスタ登録_不可能選挙
            frm.ShowDialog(Me)
        End Using

    End Sub


End Class
