<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 上流連携_当日用合算処理
    Inherits 上流連携_Basis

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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.HeaderPanel = New Mirenia.CustomPanel
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.DetailPanel = New Mirenia.CustomPanel
        Me.MergeDBDirPanel = New System.Windows.Forms.Panel
        Me.MergeDBDirLabel = New System.Windows.Forms.Label
        Me.MergeDBDirReferButton = New Mirenia.ControlBasisButton
        Me.MergeDBDirTextbox = New Mirenia.ControlBasisTextbox
        Me.MergeSelectPanel = New System.Windows.Forms.Panel
        Me.MergeSelectLabel = New System.Windows.Forms.Label
        Me.MergeDBDGV = New System.Windows.Forms.DataGridView
        Me.chSelect = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.col_FileName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_Count = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_Progress = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ProglessPanel = New System.Windows.Forms.Panel
        Me.ProcessingLabel = New System.Windows.Forms.Label
        Me.ProcessingPGB = New System.Windows.Forms.ProgressBar
        Me.MergeDBButton = New Mirenia.ControlBasisButton
        Me.CloseButton = New Mirenia.ControlBasisButton
        Me.HeaderPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.MergeDBDirPanel.SuspendLayout()
        Me.MergeSelectPanel.SuspendLayout()
        CType(Me.MergeDBDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProglessPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'HeaderPanel
        '
        Me.HeaderPanel.BackColor = System.Drawing.SystemColors.Menu
        Me.HeaderPanel.BorderColor = System.Drawing.Color.Black
        Me.HeaderPanel.BorderWidth = 1
        Me.HeaderPanel.Controls.Add(Me.HeaderLabel)
        Me.HeaderPanel.Location = New System.Drawing.Point(-1, 1)
        Me.HeaderPanel.Name = "HeaderPanel"
        Me.HeaderPanel.Size = New System.Drawing.Size(1018, 34)
        Me.HeaderPanel.TabIndex = 0
        '
        'HeaderLabel
        '
        Me.HeaderLabel.BackColor = System.Drawing.Color.Gainsboro
        Me.HeaderLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HeaderLabel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(13, 3)
        Me.HeaderLabel.Margin = New System.Windows.Forms.Padding(3)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(173, 24)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "当日用合算処理"
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DetailPanel
        '
        Me.DetailPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.DetailPanel.BorderColor = System.Drawing.Color.Black
        Me.DetailPanel.BorderWidth = 1
        Me.DetailPanel.Controls.Add(Me.MergeDBDirPanel)
        Me.DetailPanel.Controls.Add(Me.MergeSelectPanel)
        Me.DetailPanel.Controls.Add(Me.ProglessPanel)
        Me.DetailPanel.Controls.Add(Me.MergeDBButton)
        Me.DetailPanel.Controls.Add(Me.CloseButton)
        Me.DetailPanel.Location = New System.Drawing.Point(-1, 32)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(1007, 682)
        Me.DetailPanel.TabIndex = 1
        '
        'MergeDBDirPanel
        '
        Me.MergeDBDirPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MergeDBDirPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MergeDBDirPanel.Controls.Add(Me.MergeDBDirLabel)
        Me.MergeDBDirPanel.Controls.Add(Me.MergeDBDirReferButton)
        Me.MergeDBDirPanel.Controls.Add(Me.MergeDBDirTextbox)
        Me.MergeDBDirPanel.Location = New System.Drawing.Point(13, 9)
        Me.MergeDBDirPanel.Name = "MergeDBDirPanel"
        Me.MergeDBDirPanel.Size = New System.Drawing.Size(879, 50)
        Me.MergeDBDirPanel.TabIndex = 0
        '
        'MergeDBDirLabel
        '
        Me.MergeDBDirLabel.AutoSize = True
        Me.MergeDBDirLabel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MergeDBDirLabel.Location = New System.Drawing.Point(10, 15)
        Me.MergeDBDirLabel.Name = "MergeDBDirLabel"
        Me.MergeDBDirLabel.Size = New System.Drawing.Size(231, 16)
        Me.MergeDBDirLabel.TabIndex = 0
        Me.MergeDBDirLabel.Text = "合算するデータベースのフォルダ"
        '
        'MergeDBDirReferButton
        '
        Me.MergeDBDirReferButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MergeDBDirReferButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MergeDBDirReferButton.BackFocusImage = Nothing
        Me.MergeDBDirReferButton.DisenabledImage = Nothing
        Me.MergeDBDirReferButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MergeDBDirReferButton.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MergeDBDirReferButton.ForeColor = System.Drawing.Color.White
        Me.MergeDBDirReferButton.ForeFocusColor = System.Drawing.Color.Yellow
        Me.MergeDBDirReferButton.IsInvertView = False
        Me.MergeDBDirReferButton.Location = New System.Drawing.Point(250, 6)
        Me.MergeDBDirReferButton.Name = "MergeDBDirReferButton"
        Me.MergeDBDirReferButton.PaintFocusFrame = True
        Me.MergeDBDirReferButton.Size = New System.Drawing.Size(71, 35)
        Me.MergeDBDirReferButton.TabIndex = 1
        Me.MergeDBDirReferButton.Text = "参照"
        Me.MergeDBDirReferButton.UseKeyFocusArrow = False
        Me.MergeDBDirReferButton.UseKeyFocusEnter = False
        Me.MergeDBDirReferButton.UseKeyFocusTab = True
        Me.MergeDBDirReferButton.UseVisualStyleBackColor = False
        '
        'MergeDBDirTextbox
        '
        Me.MergeDBDirTextbox.BackColor = System.Drawing.Color.White
        Me.MergeDBDirTextbox.BackFocusColor = System.Drawing.Color.Empty
        Me.MergeDBDirTextbox.FocusAllSelect = False
        Me.MergeDBDirTextbox.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MergeDBDirTextbox.ForeColor = System.Drawing.Color.Black
        Me.MergeDBDirTextbox.ForeFocusColor = System.Drawing.Color.Empty
        Me.MergeDBDirTextbox.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.MergeDBDirTextbox.Location = New System.Drawing.Point(329, 13)
        Me.MergeDBDirTextbox.MaxLength = 200
        Me.MergeDBDirTextbox.Name = "MergeDBDirTextbox"
        Me.MergeDBDirTextbox.NeedValue = False
        Me.MergeDBDirTextbox.PermitChars = ""
        Me.MergeDBDirTextbox.Size = New System.Drawing.Size(538, 22)
        Me.MergeDBDirTextbox.StopEnterBeep = False
        Me.MergeDBDirTextbox.TabIndex = 2
        Me.MergeDBDirTextbox.UseFitFont = False
        Me.MergeDBDirTextbox.UseKeyFocusEnter = False
        Me.MergeDBDirTextbox.UseKeyFocusTab = True
        Me.MergeDBDirTextbox.UseReadOnlyColor = True
        '
        'MergeSelectPanel
        '
        Me.MergeSelectPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MergeSelectPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MergeSelectPanel.Controls.Add(Me.MergeSelectLabel)
        Me.MergeSelectPanel.Controls.Add(Me.MergeDBDGV)
        Me.MergeSelectPanel.Location = New System.Drawing.Point(13, 70)
        Me.MergeSelectPanel.Name = "MergeSelectPanel"
        Me.MergeSelectPanel.Size = New System.Drawing.Size(879, 530)
        Me.MergeSelectPanel.TabIndex = 1
        '
        'MergeSelectLabel
        '
        Me.MergeSelectLabel.AutoSize = True
        Me.MergeSelectLabel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MergeSelectLabel.Location = New System.Drawing.Point(17, 8)
        Me.MergeSelectLabel.Name = "MergeSelectLabel"
        Me.MergeSelectLabel.Size = New System.Drawing.Size(151, 16)
        Me.MergeSelectLabel.TabIndex = 0
        Me.MergeSelectLabel.Text = "合算するデータベース"
        '
        'MergeDBDGV
        '
        Me.MergeDBDGV.AllowUserToAddRows = False
        Me.MergeDBDGV.AllowUserToDeleteRows = False
        Me.MergeDBDGV.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.MergeDBDGV.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.MergeDBDGV.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(222, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        Me.MergeDBDGV.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.MergeDBDGV.ColumnHeadersHeight = 20
        Me.MergeDBDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.MergeDBDGV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chSelect, Me.col_FileName, Me.col_Count, Me.col_Progress})
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.MergeDBDGV.DefaultCellStyle = DataGridViewCellStyle2
        Me.MergeDBDGV.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.MergeDBDGV.GridColor = System.Drawing.Color.Gray
        Me.MergeDBDGV.Location = New System.Drawing.Point(20, 32)
        Me.MergeDBDGV.MultiSelect = False
        Me.MergeDBDGV.Name = "MergeDBDGV"
        Me.MergeDBDGV.RowHeadersVisible = False
        Me.MergeDBDGV.RowTemplate.Height = 21
        Me.MergeDBDGV.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.MergeDBDGV.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MergeDBDGV.Size = New System.Drawing.Size(839, 480)
        Me.MergeDBDGV.TabIndex = 1
        '
        'chSelect
        '
        Me.chSelect.HeaderText = "選択"
        Me.chSelect.Name = "chSelect"
        Me.chSelect.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.chSelect.Width = 50
        '
        'col_FileName
        '
        Me.col_FileName.HeaderText = "データベース"
        Me.col_FileName.Name = "col_FileName"
        Me.col_FileName.ReadOnly = True
        Me.col_FileName.Width = 567
        '
        'col_Count
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_Count.DefaultCellStyle = DataGridViewCellStyle3
        Me.col_Count.HeaderText = "処理件数"
        Me.col_Count.Name = "col_Count"
        Me.col_Count.ReadOnly = True
        Me.col_Count.Width = 100
        '
        'col_Progress
        '
        Me.col_Progress.HeaderText = "処理状態"
        Me.col_Progress.Name = "col_Progress"
        Me.col_Progress.ReadOnly = True
        Me.col_Progress.Width = 100
        '
        'ProglessPanel
        '
        Me.ProglessPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ProglessPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProglessPanel.Controls.Add(Me.ProcessingLabel)
        Me.ProglessPanel.Controls.Add(Me.ProcessingPGB)
        Me.ProglessPanel.Location = New System.Drawing.Point(13, 608)
        Me.ProglessPanel.Name = "ProglessPanel"
        Me.ProglessPanel.Size = New System.Drawing.Size(879, 72)
        Me.ProglessPanel.TabIndex = 2
        Me.ProglessPanel.Visible = False
        '
        'ProcessingLabel
        '
        Me.ProcessingLabel.AutoSize = True
        Me.ProcessingLabel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ProcessingLabel.Location = New System.Drawing.Point(374, 10)
        Me.ProcessingLabel.Name = "ProcessingLabel"
        Me.ProcessingLabel.Size = New System.Drawing.Size(117, 21)
        Me.ProcessingLabel.TabIndex = 0
        Me.ProcessingLabel.Text = "処理中です"
        '
        'ProcessingPGB
        '
        Me.ProcessingPGB.Location = New System.Drawing.Point(4, 34)
        Me.ProcessingPGB.Name = "ProcessingPGB"
        Me.ProcessingPGB.Size = New System.Drawing.Size(868, 31)
        Me.ProcessingPGB.Step = 1
        Me.ProcessingPGB.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProcessingPGB.TabIndex = 1
        '
        'MergeDBButton
        '
        Me.MergeDBButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MergeDBButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MergeDBButton.BackFocusImage = Nothing
        Me.MergeDBButton.DisenabledImage = Nothing
        Me.MergeDBButton.FocusFont = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MergeDBButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MergeDBButton.ForeColor = System.Drawing.Color.White
        Me.MergeDBButton.ForeFocusColor = System.Drawing.Color.Yellow
        Me.MergeDBButton.IsInvertView = False
        Me.MergeDBButton.Location = New System.Drawing.Point(907, 405)
        Me.MergeDBButton.Name = "MergeDBButton"
        Me.MergeDBButton.PaintFocusFrame = True
        Me.MergeDBButton.Size = New System.Drawing.Size(86, 58)
        Me.MergeDBButton.TabIndex = 3
        Me.MergeDBButton.Text = "データベース合算"
        Me.MergeDBButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.MergeDBButton.UseKeyFocusArrow = False
        Me.MergeDBButton.UseKeyFocusEnter = False
        Me.MergeDBButton.UseKeyFocusTab = True
        Me.MergeDBButton.UseVisualStyleBackColor = False
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CloseButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CloseButton.BackFocusImage = Nothing
        Me.CloseButton.DisenabledImage = Nothing
        Me.CloseButton.FocusFont = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.ForeColor = System.Drawing.Color.White
        Me.CloseButton.ForeFocusColor = System.Drawing.Color.Yellow
        Me.CloseButton.IsInvertView = False
        Me.CloseButton.Location = New System.Drawing.Point(907, 534)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.PaintFocusFrame = True
        Me.CloseButton.Size = New System.Drawing.Size(86, 58)
        Me.CloseButton.TabIndex = 4
        Me.CloseButton.Text = "戻る"
        Me.CloseButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CloseButton.UseKeyFocusArrow = False
        Me.CloseButton.UseKeyFocusEnter = False
        Me.CloseButton.UseKeyFocusTab = True
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        '上流連携_当日用合算処理
        '
        Me.ClientSize = New System.Drawing.Size(1004, 715)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Name = "上流連携_当日用合算処理"
        Me.Text = "当日用合算処理"
        Me.HeaderPanel.ResumeLayout(False)
        Me.MergeDBDirPanel.ResumeLayout(False)
        Me.MergeDBDirPanel.PerformLayout()
        Me.MergeSelectPanel.ResumeLayout(False)
        Me.MergeSelectPanel.PerformLayout()
        CType(Me.MergeDBDGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProglessPanel.ResumeLayout(False)
        Me.ProglessPanel.PerformLayout()
        Me.DetailPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderPanel As Mirenia.CustomPanel
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents DetailPanel As Mirenia.CustomPanel
    Friend WithEvents MergeDBDirPanel As System.Windows.Forms.Panel
    Friend WithEvents MergeDBDirLabel As System.Windows.Forms.Label
    Friend WithEvents MergeDBDirReferButton As Mirenia.ControlBasisButton
    Friend WithEvents MergeDBDirTextbox As Mirenia.ControlBasisTextbox
    Friend WithEvents MergeSelectPanel As System.Windows.Forms.Panel
    Friend WithEvents MergeSelectLabel As System.Windows.Forms.Label
    Friend WithEvents MergeDBDGV As System.Windows.Forms.DataGridView
    Friend WithEvents chSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents col_FileName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_Count As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_Progress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ProglessPanel As System.Windows.Forms.Panel
    Friend WithEvents ProcessingLabel As System.Windows.Forms.Label
    Friend WithEvents ProcessingPGB As System.Windows.Forms.ProgressBar
    Friend WithEvents MergeDBButton As Mirenia.ControlBasisButton
    Friend WithEvents CloseButton As Mirenia.ControlBasisButton
End Class
