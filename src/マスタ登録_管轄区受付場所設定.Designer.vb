<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class マスタ登録_管轄区受付場所設定
    Inherits マスタ登録_管轄区Basis

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.DgvAccept = New Mirenia.ControlEditDataGrid
        Me.ColCode = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColColor = New Mirenia.ControlEditDataGridColorButtonColumn
        Me.ColCounting0 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        CType(Me.DgvAccept, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnDecision
        '
        Me.BtnDecision.Text = "決定"
        '
        'DgvAccept
        '
        Me.DgvAccept.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.DgvAccept.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgvAccept.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DgvAccept.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColCode, Me.ColName, Me.ColColor, Me.ColCounting0})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DgvAccept.DefaultCellStyle = DataGridViewCellStyle2
        Me.DgvAccept.GridColor = System.Drawing.Color.DimGray
        Me.DgvAccept.IsEdit = True
        Me.DgvAccept.Location = New System.Drawing.Point(12, 12)
        Me.DgvAccept.Name = "DgvAccept"
        Me.DgvAccept.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgvAccept.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DgvAccept.RowTemplate.Height = 21
        Me.DgvAccept.Size = New System.Drawing.Size(883, 572)
        Me.DgvAccept.TabIndex = 0
        '
        'ColCode
        '
        Me.ColCode.HeaderText = "受付場所コード"
        Me.ColCode.MaxInputLength = 5
        Me.ColCode.Name = "ColCode"
        Me.ColCode.ToolTipText = "受付場所のコード番号を設定します。同じ値を二つ以上設定することはできません。"
        Me.ColCode.Width = 130
        '
        'ColName
        '
        Me.ColName.HeaderText = "受付場所名"
        Me.ColName.MaxInputLength = 200
        Me.ColName.Name = "ColName"
        Me.ColName.ToolTipText = "受付場所の名前を設定します。"
        Me.ColName.Width = 180
        '
        'ColColor
        '
        Me.ColColor.HeaderText = "端末ごとの色"
        Me.ColColor.Name = "ColColor"
        Me.ColColor.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColColor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColColor.ToolTipText = "受付画面の背景画面の色を設定します。"
        '
        'ColCounting0
        '
        Me.ColCounting0.HeaderText = ""
        Me.ColCounting0.Name = "ColCounting0"
        Me.ColCounting0.ToolTipText = "チェックされた開票区の有権者の投票を受付ます。"
        Me.ColCounting0.Width = 70
        '
        'マスタ登録_管轄区受付場所設定
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(907, 652)
        Me.Controls.Add(Me.DgvAccept)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "マスタ登録_管轄区受付場所設定"
        Me.Text = "受付場所の設定"
        Me.Controls.SetChildIndex(Me.BtnDecision, 0)
        Me.Controls.SetChildIndex(Me.BtnClose, 0)
        Me.Controls.SetChildIndex(Me.DgvAccept, 0)
        CType(Me.DgvAccept, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DgvAccept As Mirenia.ControlEditDataGrid
    Friend WithEvents ColCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColColor As Mirenia.ControlEditDataGridColorButtonColumn
    Friend WithEvents ColCounting0 As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
