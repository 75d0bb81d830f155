' A login check dialog that closes with OK only once the entered user ID and password pass
' AppGlobal.User.CheckUser. mResult starts as Cancel on load, becomes OK only after a successful
' check, and is copied to DialogResult in FormClosed, so closing any other way reports Cancel.
Partial Public Class サーバー管理_パスワード確認
    Inherits サーバー管理_Basis

#Region "変数定義"

    Private mResult As DialogResult '結果

#End Region

#Region "フォームイベント"

    ''' <summary>キャンセルボタン</summary>
    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        mResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnSet_Click(sender As Object, e As EventArgs) Handles BtnSet.Click
        Dim UserID As String = Me.TxtLoginID.Text.Trim
        ' Only the ID must be non-blank; an empty password is still passed to the check.
        If UserID.Length < 1 Then
            Me.ShowInformationBox(Me, LblUserID.Text & "を入力してください。")
            Me.TxtLoginID.Select()
            Exit Sub
        End If
        Dim Password As String = Me.TxtPassword.Text.Trim
        Dim Result As Boolean = False
        Try
            Result = AppGlobal.User.CheckUser(UserID, Password, AppGlobal.DB, 90)
            ' On rejection the dialog stays open, shows LblMessage's text and refocuses the ID
            ' box.
            If Result = False Then
                Me.ShowInformationBox(Me, Me.LblMessage.Text)
                Me.TxtLoginID.Select()
            End If
        Catch ex As Exception
            InitializeErrorBox(Me, AppGlobal.System)
            Me.ShowErrorBox(AppGlobal.User, LblUserID.Text & "の確認中にエラーが発生しました。", ex)
            DisposeErrorBox()
            ' An exception counts as a failed check, so the dialog stays open.
            Result = False
        End Try
        If Result = True Then
            '画面を閉じる
            mResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.DialogResult = mResult
    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles Me.Load
        mResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>テキストボックス入力イベント</summary>
    Private Sub TxtInput_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TxtLoginID.KeyDown, TxtPassword.KeyDown
        ' KeyData includes modifier keys, so only a plain Enter submits; Shift+Enter does not.
        If e.KeyData = Keys.Enter Then
            Me.BtnSet.PerformClick()
        End If
    End Sub

#End Region

End Class
