<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class マスタ登録_公印設定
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
        Me.DgvSeal = New Mirenia.ControlEditDataGrid
        Me.ColCode = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColSeal0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PicSeal = New System.Windows.Forms.PictureBox
        Me.OfdSeal = New System.Windows.Forms.OpenFileDialog
        CType(Me.DgvSeal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicSeal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DgvSeal
        '
        Me.DgvSeal.AllowUserToAddRows = False
        Me.DgvSeal.AllowUserToDeleteRows = False
        Me.DgvSeal.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.DgvSeal.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgvSeal.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DgvSeal.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColCode, Me.ColName, Me.ColSeal0})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DgvSeal.DefaultCellStyle = DataGridViewCellStyle2
        Me.DgvSeal.GridColor = System.Drawing.Color.DimGray
        Me.DgvSeal.IsEdit = True
        Me.DgvSeal.Location = New System.Drawing.Point(12, 12)
        Me.DgvSeal.Name = "DgvSeal"
        Me.DgvSeal.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgvSeal.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DgvSeal.RowTemplate.Height = 21
        ' Cell selection leaves the grid menu's row insert and delete disabled; the rows are the
        ' wards.
        Me.DgvSeal.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DgvSeal.Size = New System.Drawing.Size(640, 572)
        Me.DgvSeal.TabIndex = 0
        '
        'ColCode
        '
        Me.ColCode.HeaderText = "行政区コード"
        Me.ColCode.Name = "ColCode"
        Me.ColCode.ReadOnly = True
        '
        'ColName
        '
        Me.ColName.HeaderText = "行政区名"
        Me.ColName.Name = "ColName"
        Me.ColName.ReadOnly = True
        Me.ColName.Width = 180
        '
        'ColSeal0
        '
        Me.ColSeal0.HeaderText = "公印"
        Me.ColSeal0.MaxInputLength = 255
        Me.ColSeal0.Name = "ColSeal0"
        Me.ColSeal0.ToolTipText = "押印する公印の画像ファイルを設定します。ダブルクリックでファイルを選択できます。"
        Me.ColSeal0.Width = 300
        '
        'PicSeal
        '
        Me.PicSeal.BackColor = System.Drawing.Color.White
        Me.PicSeal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicSeal.Location = New System.Drawing.Point(664, 12)
        Me.PicSeal.Name = "PicSeal"
        Me.PicSeal.Size = New System.Drawing.Size(231, 231)
        Me.PicSeal.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicSeal.TabIndex = 3
        Me.PicSeal.TabStop = False
        '
        'OfdSeal
        '
        Me.OfdSeal.Filter = "画像ファイル|*.bmp;*.jpg;*.jpeg;*.gif;*.png;*.tif;*.tiff|すべてのファイル|*.*"
        Me.OfdSeal.Title = "公印の画像ファイルを選択してください"
        '
        'マスタ登録_公印設定
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(907, 652)
        Me.Controls.Add(Me.PicSeal)
        Me.Controls.Add(Me.DgvSeal)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "マスタ登録_公印設定"
        Me.Text = "公印の設定"
        Me.Controls.SetChildIndex(Me.BtnDecision, 0)
        Me.Controls.SetChildIndex(Me.BtnClose, 0)
        Me.Controls.SetChildIndex(Me.DgvSeal, 0)
        CType(Me.DgvSeal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicSeal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DgvSeal As Mirenia.ControlEditDataGrid
    Friend WithEvents ColCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColSeal0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PicSeal As System.Windows.Forms.PictureBox
    Friend WithEvents OfdSeal As System.Windows.Forms.OpenFileDialog
End Class
