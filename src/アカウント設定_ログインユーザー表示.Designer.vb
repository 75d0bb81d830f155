<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class アカウント設定_ログインユーザー表示
    Inherits Mirenia.設定_Basis

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(アカウント設定_ログインユーザー表示))
        Me.btnDelete = New Mirenia.ControlBasisButton()
        Me.btnClose = New Mirenia.ControlBasisButton()
        Me.DGVAccount = New System.Windows.Forms.DataGridView()
        Me.btnUpdate = New Mirenia.ControlBasisButton()
        Me.btnGroupEdit = New Mirenia.ControlBasisButton()
        Me.lblGroup = New System.Windows.Forms.Label()
        Me.cmbGroup = New Mirenia.ControlBasisCombobox()
        Me.pnlGroup = New Mirenia.CustomPanel()
        Me.pnlDGV = New Mirenia.CustomPanel()
        Me.btnInportCSV = New Mirenia.ControlBasisButton()
        Me.btnAllCheck = New Mirenia.ControlBasisButton()
        Me.btnExportCSV = New Mirenia.ControlBasisButton()
        CType(Me.DGVAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGroup.SuspendLayout()
        Me.pnlDGV.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDelete.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnDelete.BackFocusImage = Nothing
        Me.btnDelete.DisenabledImage = Nothing
        Me.btnDelete.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDelete.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.White
        Me.btnDelete.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelete.IsInvertView = False
        Me.btnDelete.Location = New System.Drawing.Point(325, 359)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.PaintFocusFrame = True
        Me.btnDelete.Size = New System.Drawing.Size(85, 57)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "削除"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelete.UseKeyFocusArrow = False
        Me.btnDelete.UseKeyFocusEnter = False
        Me.btnDelete.UseKeyFocusTab = True
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClose.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClose.BackFocusImage = Nothing
        Me.btnClose.DisenabledImage = Nothing
        Me.btnClose.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnClose.IsInvertView = False
        Me.btnClose.Location = New System.Drawing.Point(895, 359)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.PaintFocusFrame = True
        Me.btnClose.Size = New System.Drawing.Size(81, 57)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "閉じる"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnClose.UseKeyFocusArrow = False
        Me.btnClose.UseKeyFocusEnter = False
        Me.btnClose.UseKeyFocusTab = True
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'DGVAccount
        '
        Me.DGVAccount.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVAccount.Location = New System.Drawing.Point(2, 2)
        Me.DGVAccount.MultiSelect = False
        Me.DGVAccount.Name = "DGVAccount"
        Me.DGVAccount.RowTemplate.Height = 21
        Me.DGVAccount.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVAccount.Size = New System.Drawing.Size(960, 290)
        Me.DGVAccount.TabIndex = 0
        '
        'btnUpdate
        '
        Me.btnUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnUpdate.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnUpdate.BackFocusImage = Nothing
        Me.btnUpdate.DisenabledImage = Nothing
        Me.btnUpdate.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUpdate.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUpdate.ForeColor = System.Drawing.Color.White
        Me.btnUpdate.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnUpdate.Image = CType(resources.GetObject("btnUpdate.Image"), System.Drawing.Image)
        Me.btnUpdate.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnUpdate.IsInvertView = False
        Me.btnUpdate.Location = New System.Drawing.Point(11, 359)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.PaintFocusFrame = True
        Me.btnUpdate.Size = New System.Drawing.Size(85, 57)
        Me.btnUpdate.TabIndex = 3
        Me.btnUpdate.Text = "登録"
        Me.btnUpdate.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnUpdate.UseKeyFocusArrow = False
        Me.btnUpdate.UseKeyFocusEnter = False
        Me.btnUpdate.UseKeyFocusTab = True
        Me.btnUpdate.UseVisualStyleBackColor = False
        '
        'btnGroupEdit
        '
        Me.btnGroupEdit.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnGroupEdit.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnGroupEdit.BackFocusImage = Nothing
        Me.btnGroupEdit.DisenabledImage = Nothing
        Me.btnGroupEdit.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGroupEdit.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGroupEdit.ForeColor = System.Drawing.Color.White
        Me.btnGroupEdit.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnGroupEdit.Image = CType(resources.GetObject("btnGroupEdit.Image"), System.Drawing.Image)
        Me.btnGroupEdit.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnGroupEdit.IsInvertView = False
        Me.btnGroupEdit.Location = New System.Drawing.Point(595, 359)
        Me.btnGroupEdit.Name = "btnGroupEdit"
        Me.btnGroupEdit.PaintFocusFrame = True
        Me.btnGroupEdit.Size = New System.Drawing.Size(105, 57)
        Me.btnGroupEdit.TabIndex = 6
        Me.btnGroupEdit.Text = "グループ編集"
        Me.btnGroupEdit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnGroupEdit.UseKeyFocusArrow = False
        Me.btnGroupEdit.UseKeyFocusEnter = False
        Me.btnGroupEdit.UseKeyFocusTab = True
        Me.btnGroupEdit.UseVisualStyleBackColor = False
        '
        'lblGroup
        '
        Me.lblGroup.AutoSize = True
        Me.lblGroup.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGroup.Location = New System.Drawing.Point(10, 10)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.Size = New System.Drawing.Size(74, 19)
        Me.lblGroup.TabIndex = 0
        Me.lblGroup.Text = "グループ"
        '
        'cmbGroup
        '
        Me.cmbGroup.BackColor = System.Drawing.Color.White
        Me.cmbGroup.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.cmbGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGroup.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbGroup.ForeColor = System.Drawing.Color.Black
        Me.cmbGroup.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.cmbGroup.FormattingEnabled = True
        Me.cmbGroup.Location = New System.Drawing.Point(99, 7)
        Me.cmbGroup.Name = "cmbGroup"
        Me.cmbGroup.NeedValue = False
        Me.cmbGroup.Size = New System.Drawing.Size(193, 27)
        Me.cmbGroup.TabIndex = 1
        Me.cmbGroup.UseKeyFocusEnter = False
        Me.cmbGroup.UseKeyFocusTab = True
        '
        'pnlGroup
        '
        Me.pnlGroup.BorderColor = System.Drawing.Color.Black
        Me.pnlGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlGroup.BorderWidth = 1
        Me.pnlGroup.Controls.Add(Me.lblGroup)
        Me.pnlGroup.Controls.Add(Me.cmbGroup)
        Me.pnlGroup.Location = New System.Drawing.Point(12, 12)
        Me.pnlGroup.Name = "pnlGroup"
        Me.pnlGroup.Size = New System.Drawing.Size(305, 40)
        Me.pnlGroup.TabIndex = 0
        '
        'pnlDGV
        '
        Me.pnlDGV.BorderColor = System.Drawing.Color.Black
        Me.pnlDGV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDGV.BorderWidth = 1
        Me.pnlDGV.Controls.Add(Me.DGVAccount)
        Me.pnlDGV.Location = New System.Drawing.Point(11, 58)
        Me.pnlDGV.Name = "pnlDGV"
        Me.pnlDGV.Size = New System.Drawing.Size(965, 295)
        Me.pnlDGV.TabIndex = 2
        '
        'btnInportCSV
        '
        Me.btnInportCSV.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnInportCSV.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnInportCSV.BackFocusImage = Nothing
        Me.btnInportCSV.DisenabledImage = Nothing
        Me.btnInportCSV.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnInportCSV.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnInportCSV.ForeColor = System.Drawing.Color.White
        Me.btnInportCSV.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnInportCSV.Image = CType(resources.GetObject("btnInportCSV.Image"), System.Drawing.Image)
        Me.btnInportCSV.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnInportCSV.IsInvertView = False
        Me.btnInportCSV.Location = New System.Drawing.Point(165, 359)
        Me.btnInportCSV.Name = "btnInportCSV"
        Me.btnInportCSV.PaintFocusFrame = True
        Me.btnInportCSV.Size = New System.Drawing.Size(85, 57)
        Me.btnInportCSV.TabIndex = 4
        Me.btnInportCSV.Text = "CSV取込"
        Me.btnInportCSV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnInportCSV.UseKeyFocusArrow = False
        Me.btnInportCSV.UseKeyFocusEnter = False
        Me.btnInportCSV.UseKeyFocusTab = True
        Me.btnInportCSV.UseVisualStyleBackColor = False
        '
        'btnAllCheck
        '
        Me.btnAllCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAllCheck.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAllCheck.BackFocusImage = Nothing
        Me.btnAllCheck.DisenabledImage = Nothing
        Me.btnAllCheck.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAllCheck.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAllCheck.ForeColor = System.Drawing.Color.White
        Me.btnAllCheck.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnAllCheck.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAllCheck.IsInvertView = False
        Me.btnAllCheck.Location = New System.Drawing.Point(355, 12)
        Me.btnAllCheck.Name = "btnAllCheck"
        Me.btnAllCheck.PaintFocusFrame = True
        Me.btnAllCheck.Size = New System.Drawing.Size(85, 40)
        Me.btnAllCheck.TabIndex = 1
        Me.btnAllCheck.Text = "全選択"
        Me.btnAllCheck.UseKeyFocusArrow = False
        Me.btnAllCheck.UseKeyFocusEnter = False
        Me.btnAllCheck.UseKeyFocusTab = True
        Me.btnAllCheck.UseVisualStyleBackColor = False
        '
        'btnExportCSV
        '
        Me.btnExportCSV.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnExportCSV.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnExportCSV.BackFocusImage = Nothing
        Me.btnExportCSV.DisenabledImage = Nothing
        Me.btnExportCSV.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExportCSV.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExportCSV.ForeColor = System.Drawing.Color.White
        Me.btnExportCSV.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnExportCSV.Image = CType(resources.GetObject("btnExportCSV.Image"), System.Drawing.Image)
        Me.btnExportCSV.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnExportCSV.IsInvertView = False
        Me.btnExportCSV.Location = New System.Drawing.Point(750, 359)
        Me.btnExportCSV.Name = "btnExportCSV"
        Me.btnExportCSV.PaintFocusFrame = True
        Me.btnExportCSV.Size = New System.Drawing.Size(85, 57)
        Me.btnExportCSV.TabIndex = 7
        Me.btnExportCSV.Text = "CSV出力"
        Me.btnExportCSV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnExportCSV.UseKeyFocusArrow = False
        Me.btnExportCSV.UseKeyFocusEnter = False
        Me.btnExportCSV.UseKeyFocusTab = True
        Me.btnExportCSV.UseVisualStyleBackColor = False
        '
        'アカウント設定_ログインユーザー表示
        '
        Me.ClientSize = New System.Drawing.Size(990, 422)
        Me.Controls.Add(Me.btnExportCSV)
        Me.Controls.Add(Me.btnAllCheck)
        Me.Controls.Add(Me.btnInportCSV)
        Me.Controls.Add(Me.pnlDGV)
        Me.Controls.Add(Me.pnlGroup)
        Me.Controls.Add(Me.btnGroupEdit)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDelete)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "アカウント設定_ログインユーザー表示"
        Me.Text = "アカウント設定_ログインユーザー表示"
        CType(Me.DGVAccount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGroup.ResumeLayout(False)
        Me.pnlGroup.PerformLayout()
        Me.pnlDGV.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnDelete As Mirenia.ControlBasisButton
    Friend WithEvents btnClose As Mirenia.ControlBasisButton
    Friend WithEvents DGVAccount As System.Windows.Forms.DataGridView
    Friend WithEvents btnUpdate As Mirenia.ControlBasisButton
    Friend WithEvents btnGroupEdit As Mirenia.ControlBasisButton
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents cmbGroup As Mirenia.ControlBasisCombobox
    Friend WithEvents pnlGroup As Mirenia.CustomPanel
    Friend WithEvents pnlDGV As Mirenia.CustomPanel
    Friend WithEvents btnInportCSV As Mirenia.ControlBasisButton
    Friend WithEvents btnAllCheck As Mirenia.ControlBasisButton
    Friend WithEvents btnExportCSV As Mirenia.ControlBasisButton
End Class
