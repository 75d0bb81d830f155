<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ホスト連携_外字置換
    Inherits Mirenia.ホスト連携_Basis

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblメッセージ = New System.Windows.Forms.Label()
        Me.dgv外字変換 = New System.Windows.Forms.DataGridView()
        Me.cmd実行 = New Mirenia.ControlBasisButton()
        Me.cmd戻る = New Mirenia.ControlBasisButton()
        CType(Me.dgv外字変換, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblメッセージ
        '
        Me.lblメッセージ.AutoSize = True
        Me.lblメッセージ.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblメッセージ.Location = New System.Drawing.Point(12, 15)
        Me.lblメッセージ.Name = "lblメッセージ"
        Me.lblメッセージ.Size = New System.Drawing.Size(420, 16)
        Me.lblメッセージ.TabIndex = 0
        Me.lblメッセージ.Text = "選挙人台帳の氏名・住所の外字を、外字変換マスタの正字に置き換えます。"
        '
        'dgv外字変換
        '
        Me.dgv外字変換.AllowUserToAddRows = False
        Me.dgv外字変換.AllowUserToDeleteRows = False
        Me.dgv外字変換.AllowUserToResizeRows = False
        Me.dgv外字変換.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv外字変換.BackgroundColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(222, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        Me.dgv外字変換.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv外字変換.EnableHeadersVisualStyles = False
        Me.dgv外字変換.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgv外字変換.GridColor = System.Drawing.Color.Gray
        Me.dgv外字変換.Location = New System.Drawing.Point(12, 45)
        Me.dgv外字変換.MultiSelect = False
        Me.dgv外字変換.Name = "dgv外字変換"
        Me.dgv外字変換.ReadOnly = True
        Me.dgv外字変換.RowHeadersVisible = False
        Me.dgv外字変換.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv外字変換.Size = New System.Drawing.Size(560, 300)
        Me.dgv外字変換.TabIndex = 1
        '
        'cmd実行
        '
        Me.cmd実行.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd実行.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd実行.Location = New System.Drawing.Point(12, 357)
        Me.cmd実行.Name = "cmd実行"
        Me.cmd実行.Size = New System.Drawing.Size(77, 68)
        Me.cmd実行.TabIndex = 2
        Me.cmd実行.Text = "実行"
        Me.cmd実行.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmd実行.UseVisualStyleBackColor = False
        '
        'cmd戻る
        '
        Me.cmd戻る.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd戻る.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd戻る.Location = New System.Drawing.Point(495, 357)
        Me.cmd戻る.Name = "cmd戻る"
        Me.cmd戻る.Size = New System.Drawing.Size(77, 68)
        Me.cmd戻る.TabIndex = 3
        Me.cmd戻る.Text = "戻る"
        Me.cmd戻る.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmd戻る.UseVisualStyleBackColor = False
        '
        'ホスト連携_外字置換
        '
        Me.ClientSize = New System.Drawing.Size(584, 437)
        Me.Controls.Add(Me.lblメッセージ)
        Me.Controls.Add(Me.dgv外字変換)
        Me.Controls.Add(Me.cmd実行)
        Me.Controls.Add(Me.cmd戻る)
        Me.Name = "ホスト連携_外字置換"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "外字置換え"
        CType(Me.dgv外字変換, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblメッセージ As System.Windows.Forms.Label
    Friend WithEvents dgv外字変換 As System.Windows.Forms.DataGridView
    Friend WithEvents cmd実行 As Mirenia.ControlBasisButton
    Friend WithEvents cmd戻る As Mirenia.ControlBasisButton
End Class
