<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ホスト連携_名簿データ取込
    Inherits ホスト連携_データ取込Basis

#Region " Windows フォーム デザイナで生成されたコード "

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ホスト連携_名簿データ取込))
        Me.SuspendLayout()
        '
        'ホスト連携_名簿データ取込
        '
        Me.ClientSize = New System.Drawing.Size(1018, 736)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ホスト連携_名簿データ取込"
        Me.Text = "名簿データ取込"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
