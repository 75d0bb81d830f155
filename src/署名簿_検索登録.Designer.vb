<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 署名簿_検索登録
    Inherits Mirenia.署名簿_Basis

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        '署名簿_検索登録
        '
        Me.Name = "署名簿_検索登録"
        Me.Text = "署名簿検索・登録"
        Me.TextFocusBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TextFocusForeColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.ThemaColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ThemaFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ThemaForeStrongColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.ThemaSubBackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(49, Byte), Integer))
        Me.ThemaSubFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ThemaSubForeColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.ResumeLayout(False)

    End Sub

End Class
