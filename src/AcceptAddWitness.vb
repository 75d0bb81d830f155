' A dialog where the user picks or types two witness names, which are then written back into the
' owning form's WitnessName array. The constructor takes theme colors and a font from the owner,
' stores the vote-info table and the execution date, and turns on the wait cursor. Form_Shown then
' loads the owner's witness master if it is missing and fills both combo boxes with the names
' registered for that date. It sets the starting text from the owner's saved names, the vote table
' or the owner's defaults. BtnSet checks length and commas before it copies the names back.
Partial Public Class AcceptAddWitness
    Inherits FormBasis

    ''' <summary>
    ''' Maximum length in characters of each trimmed name; an 81-character name stops the save and
    ''' moves focus to its box.
    ''' </summary>
    Private Const MAX_LENGTH As Integer = 80

    Public Sub New(ByRef datVoteInfo As DataTable, ByRef frmOwner As FormBasisAcceptBase, ByRef keyExecuteDay As Date)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        Me.mOwner = frmOwner
        If frmOwner IsNot Nothing Then
            Me.BackgroundImage = Me.mOwner.BackgroundImage

            Me.CmbNameWitness1.ForeFocusColor = Me.mOwner.ThemaSubForeColor
            Me.CmbNameWitness2.ForeFocusColor = Me.mOwner.ThemaSubForeColor

            Me.CmbNameWitness1.BackFocusColor = Me.mOwner.ThemaSubBackColor
            Me.CmbNameWitness2.BackFocusColor = Me.mOwner.ThemaSubBackColor

            Me.BtnSet.BackColor = Me.mOwner.ThemaSubBackColor
            Me.BtnSet.BackFocus = Me.BtnSet.BackColor
            Me.BtnSet.ForeFocusColor = Me.mOwner.ThemaSubFocusColor

            Me.BtnCancel.BackColor = Me.mOwner.ThemaSubBackColor
            Me.BtnCancel.BackFocus = Me.BtnCancel.BackColor
            Me.BtnCancel.ForeFocusColor = Me.mOwner.ThemaSubFocusColor

            Me.PnlInput.BorderColor = Me.mOwner.ThemaColor
        End If
        ' If CreateFontForPersonal returns Nothing, both combo boxes keep the font they already
        ' have.
        Dim myFont As Font = Me.CreateFontForPersonal(Me.CmbNameWitness1.Font)
        If myFont IsNot Nothing Then
            Me.CmbNameWitness1.Font = myFont
            Me.CmbNameWitness2.Font = myFont
        End If

        Me.CmbNameWitness1.Items.Clear()
        Me.CmbNameWitness2.Items.Clear()

        Me.CmbNameWitness1.Text = String.Empty
        Me.CmbNameWitness2.Text = String.Empty

        ' Without an owner there is nowhere to store names, so Set is disabled and the dialog can
        ' only be closed.
        Me.mEnabled = (Me.mOwner IsNot Nothing)
        Me.BtnSet.Enabled = Me.mEnabled

        'ここに引数の取得を追加
        Me.mParamVoteInfo = datVoteInfo
        Me.mParamExecuteDay = keyExecuteDay

        ' The wait cursor stays on until Form_Shown finishes loading, and Form_Shown turns it off
        ' at its end.
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    Private Sub BtnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSet.Click
        If Me.mOwner IsNot Nothing Then
            Dim witness1 As String = Me.CmbNameWitness1.Text.Trim
            Dim witness2 As String = Me.CmbNameWitness2.Text.Trim
            ' When both names are too long, the first box gets focus because it is tested first.
            If witness1.Length > MAX_LENGTH OrElse witness2.Length > MAX_LENGTH Then
                Me.ShowInformationBox(Me, "立会人の氏名が長すぎます。")
                If witness1.Length > MAX_LENGTH Then
                    Me.CmbNameWitness1.Select()
                Else
                    Me.CmbNameWitness2.Select()
                End If
                Exit Sub
            End If
            ' Half-width commas in either name become full-width ones, and both boxes are updated
            ' so the user sees the value that is stored.
            If witness1.Contains(",") Or witness2.Contains(",") Then
                Me.ShowInformationBox(Me, "半角カンマ(,)は全角カンマ（，）に変換されます。")

                witness1 = witness1.Replace(",", "，")
                Me.CmbNameWitness1.Text = witness1

                witness2 = witness2.Replace(",", "，")
                Me.CmbNameWitness2.Text = witness2
            End If
            Me.mOwner.WitnessName(0) = witness1
            Me.mOwner.WitnessName(1) = witness2

            For cnt As Integer = 0 To Me.mOwner.WitnessName.Length - 1
                If Me.mOwner.WitnessName(cnt).Length < 1 Then
                    Me.mOwner.WitnessName(cnt) = "　"
                End If
            Next
        End If
        ' The dialog closes whether or not an owner exists; only the length check above keeps it
        ' open.
        Me.Close()
    End Sub

    Private mOwner As FormBasisAcceptBase
    Private mEnabled As Boolean
#Region "パラメータ"
    Private mParamVoteInfo As DataTable = Nothing
    Private mParamExecuteDay As Date = Nothing
#End Region

    Private Sub Form_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Me.mOwner IsNot Nothing Then
            If Me.mParamVoteInfo IsNot Nothing Then
                ' The form is disabled while the lists load and enabled again below; with no vote
                ' table, the boxes stay empty.
                Me.Enabled = False

                ' The master is fetched only when the owner does not already hold it; if it is
                ' still missing afterwards, no names or text are filled in.
                If Me.mOwner.Has立会人マスタ Then
                Else
                    'これやっとかないと立会人プルダウン出せない
                    Me.mOwner.GetMasterDataWitnessName()
                End If
                If Me.mOwner.Has立会人マスタ Then
                    '全員の氏名を突っ込む
                    For cnt As Integer = 0 To Me.mOwner.Mst立会人氏名.Length - 1
                        'マスタ対象日と実施年月日（パラメータ）が等しいかを確認
                        If Me.mOwner.Mst立会人対象執行日(cnt) = Me.mParamExecuteDay Then
                            ' True means the name is not yet listed, so a repeated master name is
                            ' added once, to both boxes in the same order.
                            Dim isExists As Boolean = True
                            For lstcnt As Integer = 0 To Me.CmbNameWitness1.Items.Count - 1
                                If CType(Me.CmbNameWitness1.Items(lstcnt), String).Equals(Me.mOwner.Mst立会人氏名(cnt)) Then
                                    isExists = False
                                    Exit For
                                End If
                            Next
                            If isExists Then
                                Me.CmbNameWitness1.Items.Add(Me.mOwner.Mst立会人氏名(cnt))
                                Me.CmbNameWitness2.Items.Add(Me.mOwner.Mst立会人氏名(cnt))
                            End If
                        End If
                    Next
                    ' For each box, the owner's saved name wins if it is not Nothing; otherwise
                    ' the first non-cancelled row whose witness column is filled is used. Any
                    ' exception clears both boxes.
                    Try
                        '立会人
                        If Me.mOwner.WitnessName(0) IsNot Nothing Then
                            Me.CmbNameWitness1.Text = Me.mOwner.WitnessName(0)
                        Else
                            If Me.mParamVoteInfo IsNot Nothing Then
                                Dim objParam_Witness1() As DataRow = Me.mParamVoteInfo.Select("[投票立会人１] IS NOT NULL AND [取消日時] IS NULL")
                                If objParam_Witness1.Length > 0 Then
                                    Me.CmbNameWitness1.Text = Me.GetString(objParam_Witness1(0)!投票立会人１)
                                End If
                            End If
                        End If
                        If Me.mOwner.WitnessName(1) IsNot Nothing Then
                            Me.CmbNameWitness2.Text = Me.mOwner.WitnessName(1)
                        Else
                            If Me.mParamVoteInfo IsNot Nothing Then
                                Dim objParam_Witness2() As DataRow = Me.mParamVoteInfo.Select("[投票立会人２] IS NOT NULL AND [取消日時] IS NULL")
                                If objParam_Witness2.Length > 0 Then
                                    Me.CmbNameWitness2.Text = Me.GetString(objParam_Witness2(0)!投票立会人２)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        Me.CmbNameWitness1.Text = String.Empty
                        Me.CmbNameWitness2.Text = String.Empty
                    End Try

                    ' Defaults are used only when both boxes are empty; if one already has text,
                    ' the other stays blank.
                    If Me.CmbNameWitness1.Text.Length < 1 And Me.CmbNameWitness2.Text.Length < 1 Then
                        '既定の氏名を入れる
                        Me.CmbNameWitness1.Text = Me.mOwner.Def立会人氏名(0)
                        Me.CmbNameWitness2.Text = Me.mOwner.Def立会人氏名(1)
                    End If
                End If
                Me.Enabled = True
            End If
        End If
        ' Reached whether or not loading ran, so the cursor set in the constructor is always
        ' reset.
        Me.Cursor = Cursors.Default
        Me.UseWaitCursor = False
    End Sub
End Class
