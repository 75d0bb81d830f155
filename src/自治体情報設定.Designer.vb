<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 自治体情報設定
    Inherits 設定_Basis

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(自治体情報設定))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PnlButton = New System.Windows.Forms.Panel()
        Me.BtnSeal = New Mirenia.ControlBasisButton()
        Me.BtnUpdate = New Mirenia.ControlBasisButton()
        Me.BtnClose = New Mirenia.ControlBasisButton()
        Me.FBdlg = New System.Windows.Forms.FolderBrowserDialog()
        Me.DgvUSER01 = New System.Windows.Forms.DataGridView()
        Me.clmContents = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmSetpoint = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DgvUSER02 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LblUSER01 = New System.Windows.Forms.Label()
        Me.PnlUSER01 = New System.Windows.Forms.Panel()
        Me.PnlUSER02 = New System.Windows.Forms.Panel()
        Me.LblUSER02 = New System.Windows.Forms.Label()
        Me.PnlButton.SuspendLayout()
        CType(Me.DgvUSER01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DgvUSER02, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlUSER01.SuspendLayout()
        Me.PnlUSER02.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlButton
        '
        Me.PnlButton.Controls.Add(Me.BtnSeal)
        Me.PnlButton.Controls.Add(Me.BtnUpdate)
        Me.PnlButton.Controls.Add(Me.BtnClose)
        Me.PnlButton.Location = New System.Drawing.Point(9, 517)
        Me.PnlButton.Name = "PnlButton"
        Me.PnlButton.Size = New System.Drawing.Size(732, 36)
        Me.PnlButton.TabIndex = 12
        '
        'BtnSeal
        '
        Me.BtnSeal.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSeal.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSeal.BackFocusImage = Nothing
        Me.BtnSeal.DisenabledImage = Nothing
        Me.BtnSeal.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSeal.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSeal.ForeColor = System.Drawing.Color.White
        Me.BtnSeal.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnSeal.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnSeal.IsInvertView = False
        Me.BtnSeal.Location = New System.Drawing.Point(316, 0)
        Me.BtnSeal.Name = "BtnSeal"
        Me.BtnSeal.PaintFocusFrame = True
        Me.BtnSeal.Size = New System.Drawing.Size(100, 36)
        Me.BtnSeal.TabIndex = 15
        Me.BtnSeal.Text = "公印登録"
        Me.BtnSeal.UseKeyFocusArrow = False
        Me.BtnSeal.UseKeyFocusEnter = False
        Me.BtnSeal.UseKeyFocusTab = True
        Me.BtnSeal.UseVisualStyleBackColor = False
        Me.BtnSeal.Visible = False
        '
        'BtnUpdate
        '
        Me.BtnUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnUpdate.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnUpdate.BackFocusImage = Nothing
        Me.BtnUpdate.DisenabledImage = Nothing
        Me.BtnUpdate.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnUpdate.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnUpdate.ForeColor = System.Drawing.Color.White
        Me.BtnUpdate.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnUpdate.Image = CType(resources.GetObject("BtnUpdate.Image"), System.Drawing.Image)
        Me.BtnUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnUpdate.IsInvertView = False
        Me.BtnUpdate.Location = New System.Drawing.Point(6, 0)
        Me.BtnUpdate.Name = "BtnUpdate"
        Me.BtnUpdate.PaintFocusFrame = True
        Me.BtnUpdate.Size = New System.Drawing.Size(100, 36)
        Me.BtnUpdate.TabIndex = 13
        Me.BtnUpdate.Text = "登録"
        Me.BtnUpdate.UseKeyFocusArrow = False
        Me.BtnUpdate.UseKeyFocusEnter = False
        Me.BtnUpdate.UseKeyFocusTab = True
        Me.BtnUpdate.UseVisualStyleBackColor = False
        '
        'BtnClose
        '
        Me.BtnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnClose.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnClose.BackFocusImage = Nothing
        Me.BtnClose.DisenabledImage = Nothing
        Me.BtnClose.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnClose.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnClose.ForeColor = System.Drawing.Color.White
        Me.BtnClose.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnClose.Image = CType(resources.GetObject("BtnClose.Image"), System.Drawing.Image)
        Me.BtnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClose.IsInvertView = False
        Me.BtnClose.Location = New System.Drawing.Point(623, 0)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.PaintFocusFrame = True
        Me.BtnClose.Size = New System.Drawing.Size(100, 36)
        Me.BtnClose.TabIndex = 14
        Me.BtnClose.Text = "閉じる"
        Me.BtnClose.UseKeyFocusArrow = False
        Me.BtnClose.UseKeyFocusEnter = False
        Me.BtnClose.UseKeyFocusTab = True
        Me.BtnClose.UseVisualStyleBackColor = False
        '
        'DgvUSER01
        '
        Me.DgvUSER01.AllowUserToAddRows = False
        Me.DgvUSER01.AllowUserToDeleteRows = False
        Me.DgvUSER01.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvUSER01.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmContents, Me.clmSetpoint})
        Me.DgvUSER01.Location = New System.Drawing.Point(6, 18)
        Me.DgvUSER01.Name = "DgvUSER01"
        Me.DgvUSER01.RowHeadersWidth = 40
        Me.DgvUSER01.RowTemplate.Height = 21
        Me.DgvUSER01.Size = New System.Drawing.Size(717, 175)
        Me.DgvUSER01.TabIndex = 2
        '
        'clmContents
        '
        DataGridViewCellStyle4.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.clmContents.DefaultCellStyle = DataGridViewCellStyle4
        Me.clmContents.Frozen = True
        Me.clmContents.HeaderText = "項目名"
        Me.clmContents.Name = "clmContents"
        Me.clmContents.ReadOnly = True
        Me.clmContents.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmContents.Width = 200
        '
        'clmSetpoint
        '
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.clmSetpoint.DefaultCellStyle = DataGridViewCellStyle5
        Me.clmSetpoint.Frozen = True
        Me.clmSetpoint.HeaderText = "項目内容"
        Me.clmSetpoint.Name = "clmSetpoint"
        Me.clmSetpoint.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmSetpoint.Width = 360
        '
        'DgvUSER02
        '
        Me.DgvUSER02.AllowUserToAddRows = False
        Me.DgvUSER02.AllowUserToDeleteRows = False
        Me.DgvUSER02.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvUSER02.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.DgvUSER02.Location = New System.Drawing.Point(6, 18)
        Me.DgvUSER02.Name = "DgvUSER02"
        Me.DgvUSER02.RowHeadersWidth = 40
        Me.DgvUSER02.RowTemplate.Height = 21
        Me.DgvUSER02.Size = New System.Drawing.Size(717, 280)
        Me.DgvUSER02.TabIndex = 5
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle8.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewTextBoxColumn1.Frozen = True
        Me.DataGridViewTextBoxColumn1.HeaderText = "項目名"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 200
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridViewTextBoxColumn2.Frozen = True
        Me.DataGridViewTextBoxColumn2.HeaderText = "項目内容"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 360
        '
        'LblUSER01
        '
        Me.LblUSER01.AutoSize = True
        Me.LblUSER01.Location = New System.Drawing.Point(3, 0)
        Me.LblUSER01.Name = "LblUSER01"
        Me.LblUSER01.Size = New System.Drawing.Size(82, 15)
        Me.LblUSER01.TabIndex = 1
        Me.LblUSER01.Text = "自治体情報"
        '
        'PnlUSER01
        '
        Me.PnlUSER01.Controls.Add(Me.LblUSER01)
        Me.PnlUSER01.Controls.Add(Me.DgvUSER01)
        Me.PnlUSER01.Location = New System.Drawing.Point(9, 2)
        Me.PnlUSER01.Name = "PnlUSER01"
        Me.PnlUSER01.Size = New System.Drawing.Size(732, 200)
        Me.PnlUSER01.TabIndex = 0
        '
        'PnlUSER02
        '
        Me.PnlUSER02.Controls.Add(Me.DgvUSER02)
        Me.PnlUSER02.Controls.Add(Me.LblUSER02)
        Me.PnlUSER02.Location = New System.Drawing.Point(9, 208)
        Me.PnlUSER02.Name = "PnlUSER02"
        Me.PnlUSER02.Size = New System.Drawing.Size(732, 303)
        Me.PnlUSER02.TabIndex = 3
        '
        'LblUSER02
        '
        Me.LblUSER02.AutoSize = True
        Me.LblUSER02.Location = New System.Drawing.Point(3, 0)
        Me.LblUSER02.Name = "LblUSER02"
        Me.LblUSER02.Size = New System.Drawing.Size(67, 15)
        Me.LblUSER02.TabIndex = 4
        Me.LblUSER02.Text = "口座情報"
        '
        '自治体情報設定
        '
        Me.ClientSize = New System.Drawing.Size(749, 562)
        Me.CloseBoxEnabled = False
        Me.Controls.Add(Me.PnlUSER02)
        Me.Controls.Add(Me.PnlUSER01)
        Me.Controls.Add(Me.PnlButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "自治体情報設定"
        Me.Text = "自治体情報設定"
        Me.PnlButton.ResumeLayout(False)
        CType(Me.DgvUSER01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DgvUSER02, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlUSER01.ResumeLayout(False)
        Me.PnlUSER01.PerformLayout()
        Me.PnlUSER02.ResumeLayout(False)
        Me.PnlUSER02.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlButton As System.Windows.Forms.Panel
    Friend WithEvents BtnUpdate As Mirenia.ControlBasisButton
    Friend WithEvents BtnClose As Mirenia.ControlBasisButton
    Friend WithEvents FBdlg As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents DgvUSER01 As System.Windows.Forms.DataGridView
    Friend WithEvents DgvUSER02 As System.Windows.Forms.DataGridView
    Friend WithEvents LblUSER01 As System.Windows.Forms.Label
    Friend WithEvents PnlUSER01 As System.Windows.Forms.Panel
    Friend WithEvents PnlUSER02 As System.Windows.Forms.Panel
    Friend WithEvents LblUSER02 As System.Windows.Forms.Label
    Friend WithEvents clmContents As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmSetpoint As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnSeal As Mirenia.ControlBasisButton
End Class
