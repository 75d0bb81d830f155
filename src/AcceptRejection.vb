''' <summary>
''' Dialog for picking a rejection reason code from a list the owning form supplies, and handing the
''' chosen code back to that owner. The constructor copies the owner's theme colors, binds the
''' owner's code list to the combo box and resets the owner's RejectCode to Nothing. Set writes the
''' selection back before closing, while Cancel only closes. Without an owner no list is bound and
''' Set is disabled.
''' </summary>
Public Class AcceptRejection
    Inherits FormBasis

    Private mOwner As FormBasisAccept

    Private mEnabled As Boolean

    Public Sub New(ByRef frmOwner As FormBasisAccept)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        mOwner = frmOwner

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        If frmOwner IsNot Nothing Then
            Me.BackgroundImage = mOwner.BackgroundImage

            Me.CmbRejectCode.ForeFocusColor = mOwner.ThemaSubForeColor
            Me.CmbRejectCode.BackFocusColor = mOwner.ThemaSubBackColor

            Me.BtnSet.BackColor = mOwner.ThemaColor
            Me.BtnSet.BackFocus = mOwner.ThemaColor
            Me.BtnSet.ForeColor = mOwner.ThemaForeStrongColor
            Me.BtnSet.ForeFocusColor = mOwner.ThemaFocusColor

            Me.BtnCancel.BackColor = mOwner.ThemaColor
            Me.BtnCancel.BackFocus = mOwner.ThemaColor
            Me.BtnCancel.ForeColor = mOwner.ThemaForeStrongColor
            Me.BtnCancel.ForeFocusColor = mOwner.ThemaFocusColor

            Me.PnlInput.BorderColor = mOwner.ThemaColor
        End If

        ' 拒否理由コード選択コンボボックスにリストの内容をセット
        Me.CmbRejectCode.DataSource = Nothing
        ' Clearing the binding first leaves the combo box empty when no owner is given.
        Me.CmbRejectCode.SelectedIndex = -1

        If frmOwner IsNot Nothing Then
            Me.CmbRejectCode.DataSource = mOwner.Mst拒否理由コード

            ' 選択した拒否理由を初期化
            mOwner.RejectCode = Nothing
        End If

        ' Set is enabled only when an owner exists to receive the code.
        mEnabled = Not (mOwner Is Nothing)
        Me.BtnSet.Enabled = mEnabled
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' The owner's RejectCode stays Nothing, as reset in the constructor.
        Me.Close()
    End Sub

    Private Sub BtnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSet.Click
        If mOwner IsNot Nothing Then
            ' Each bound item is read as a CodeItemString, and only its Code goes back to the
            ' owner.
            mOwner.RejectCode = CType(Me.CmbRejectCode.SelectedItem, CodeItemString).Code
        End If
        Me.Close()
    End Sub

End Class
