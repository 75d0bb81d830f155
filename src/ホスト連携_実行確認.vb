' Asks for a password before a host-link run goes ahead. The run button checks the trimmed entry
' and closes the form with OK only when it matches. The back button closes the form without
' setting OK. The error box is set up on load and released on dispose.
Option Compare Text
Option Explicit On
Option Strict On

Public Class ホスト連携_実行確認

    Private mResult As DialogResult = Windows.Forms.DialogResult.Cancel

    Friend Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        lblメッセージ.Text = ""


    End Sub

    'LOADイベント処理
    Private Sub ホスト連携_実行確認_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeErrorBox(Me, AppGlobal.System)
    End Sub

    'DISPOSEイベント処理
    Private Sub ホスト連携_実行確認_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        DisposeErrorBox()
    End Sub

#Region "イベント処理"

    '戻るボタン押下処理
    Private Sub cmd戻る_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd戻る.Click
        Me.Close()
    End Sub

    '実行ボタン押下処理
    Private Sub cmd実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd実行.Click

        Dim strMessage As String = ""

        'パスワードをチェックする
        Select Case txt出力ファイル.Text.Trim
            ' Option Compare Text makes this match ignore letter case, and a match leaves the
            ' message empty.
            Case "goma"
            Case "" : strMessage = "パスワードを入力してください。"
            Case Else : strMessage = "正しいパスワードを入力してください。"
        End Select

        ' A non-empty message means the check failed, so the form stays open and focus returns to
        ' the entry box.
        If strMessage <> "" Then
            ShowInformationBox(Me, strMessage)
            txt出力ファイル.Focus()
            Exit Sub
        End If

        ' The caller can tell a confirmed run from a plain close only by this OK result.
        DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

#End Region

End Class
