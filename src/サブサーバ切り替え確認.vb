' Asks for a password and reports Yes only when the trimmed text in TxtPassword matches the value
' from AppGlobal.DB.GetSettingSwitchingSubPWD. Load stores No in mResult, the buttons overwrite it
' and close the form, and FormClosed copies it into DialogResult. Closing any other way keeps the
' stored No.
Option Compare Text

Public Class サブサーバ切り替え確認

    Private mResult As System.Windows.Forms.DialogResult

    '******************************************************************************
    '　機能：終了時の処理
    '　引数：
    '　戻値：
    '******************************************************************************
    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' This runs on every close path, so the caller gets whichever result was stored last.
        Me.DialogResult = mResult

    End Sub

    '******************************************************************************
    '　機能：初期表示処理
    '　引数：
    '　戻値：
    '******************************************************************************
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This default makes any close without a matching password report No.
        mResult = Windows.Forms.DialogResult.No

        PicIcon.Image = Bitmap.FromHicon(SystemIcons.Exclamation.Handle)

    End Sub

    '******************************************************************************
    '　機能：キー押下処理
    '　引数：
    '　戻値：
    '******************************************************************************
    Private Sub TxtPassword_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtPassword.KeyDown

        ' Pressing Enter in the password box runs the same check as the Yes button.
        If e.KeyData = Keys.Enter Then
            Me.BtnYes.PerformClick()
        End If

    End Sub

#Region "ボタン押下処理"

    '******************************************************************************
    '　機能：はいボタン押下処理
    '　引数：
    '　戻値：
    '******************************************************************************
    Private Sub BtnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYes.Click

        Dim tempInputPassword As String = Nothing
        Dim tempCorrectPassword As String = Nothing
        Dim tempFocus As Boolean = False

        tempInputPassword = Me.TxtPassword.Text.Trim()
        tempCorrectPassword = AppGlobal.DB.GetSettingSwitchingSubPWD()

        ' Because of Option Compare Text, "Abc" and "ABC" count as a match here.
        If tempInputPassword = tempCorrectPassword Then

            mResult = Windows.Forms.DialogResult.Yes

            Me.Close()

        Else

            ' On a mismatch the form stays open and mResult keeps No, so the user can try again.
            Me.ShowInformationBox(Me, "サブサーバ移行用のパスワードを入力してください。")

            Me.TxtPassword.Focus()

        End If

    End Sub

    '******************************************************************************
    '　機能：いいえボタン押下処理
    '　引数：
    '　戻値：
    '******************************************************************************
    Private Sub BtnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNo.Click

        mResult = Windows.Forms.DialogResult.No

        Me.Close()

    End Sub

#End Region

End Class
