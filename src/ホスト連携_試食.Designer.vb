<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ホスト連携_試食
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
        Me.txtメッセージ = New System.Windows.Forms.TextBox()
        Me.dgv試食 = New System.Windows.Forms.DataGridView()
        Me.lbl行データ = New System.Windows.Forms.Label()
        Me.txt行データ = New System.Windows.Forms.TextBox()
        Me.cmd戻る = New Mirenia.ControlBasisButton()
        CType(Me.dgv試食, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtメッセージ
        '
        Me.txtメッセージ.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtメッセージ.Location = New System.Drawing.Point(12, 12)
        Me.txtメッセージ.Multiline = True
        Me.txtメッセージ.Name = "txtメッセージ"
        Me.txtメッセージ.ReadOnly = True
        Me.txtメッセージ.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtメッセージ.Size = New System.Drawing.Size(970, 90)
        Me.txtメッセージ.TabIndex = 0
        Me.txtメッセージ.TabStop = False
        '
        'dgv試食
        '
        Me.dgv試食.AllowUserToAddRows = False
        Me.dgv試食.AllowUserToDeleteRows = False
        Me.dgv試食.AllowUserToResizeRows = False
        Me.dgv試食.BackgroundColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(222, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv試食.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv試食.EnableHeadersVisualStyles = False
        Me.dgv試食.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgv試食.GridColor = System.Drawing.Color.Gray
        Me.dgv試食.Location = New System.Drawing.Point(12, 110)
        Me.dgv試食.MultiSelect = False
        Me.dgv試食.Name = "dgv試食"
        Me.dgv試食.ReadOnly = True
        Me.dgv試食.RowHeadersVisible = False
        Me.dgv試食.RowTemplate.Height = 21
        Me.dgv試食.Size = New System.Drawing.Size(970, 440)
        Me.dgv試食.TabIndex = 1
        '
        'lbl行データ
        '
        Me.lbl行データ.AutoSize = True
        Me.lbl行データ.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl行データ.Location = New System.Drawing.Point(12, 560)
        Me.lbl行データ.Name = "lbl行データ"
        Me.lbl行データ.Size = New System.Drawing.Size(82, 15)
        Me.lbl行データ.TabIndex = 2
        Me.lbl行データ.Text = "読込データ"
        '
        'txt行データ
        '
        Me.txt行データ.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt行データ.Location = New System.Drawing.Point(12, 580)
        Me.txt行データ.Name = "txt行データ"
        Me.txt行データ.ReadOnly = True
        Me.txt行データ.Size = New System.Drawing.Size(970, 22)
        Me.txt行データ.TabIndex = 3
        Me.txt行データ.TabStop = False
        '
        'cmd戻る
        '
        Me.cmd戻る.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd戻る.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd戻る.Location = New System.Drawing.Point(905, 612)
        Me.cmd戻る.Name = "cmd戻る"
        Me.cmd戻る.Size = New System.Drawing.Size(77, 68)
        Me.cmd戻る.TabIndex = 4
        Me.cmd戻る.Text = "戻る"
        Me.cmd戻る.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmd戻る.UseVisualStyleBackColor = False
        '
        'ホスト連携_試食
        '
        Me.ClientSize = New System.Drawing.Size(994, 692)
        Me.Controls.Add(Me.txtメッセージ)
        Me.Controls.Add(Me.dgv試食)
        Me.Controls.Add(Me.lbl行データ)
        Me.Controls.Add(Me.txt行データ)
        Me.Controls.Add(Me.cmd戻る)
        Me.Name = "ホスト連携_試食"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "試食"
        CType(Me.dgv試食, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtメッセージ As System.Windows.Forms.TextBox
    Friend WithEvents dgv試食 As System.Windows.Forms.DataGridView
    Friend WithEvents lbl行データ As System.Windows.Forms.Label
    Friend WithEvents txt行データ As System.Windows.Forms.TextBox
    Friend WithEvents cmd戻る As Mirenia.ControlBasisButton
End Class
