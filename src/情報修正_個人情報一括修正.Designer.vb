<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 情報修正_個人情報一括修正
    Inherits 情報修正_Basis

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(情報修正_個人情報一括修正))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TargetItemCombobox = New Mirenia.ControlBasisCombobox()
        Me.TargetItemLabel = New System.Windows.Forms.Label()
        Me.EntryButton = New Mirenia.ControlBasisButton()
        Me.ReadButton = New Mirenia.ControlBasisButton()
        Me.PersonInfoDGV = New System.Windows.Forms.DataGridView()
        Me.CMSModify = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.データの貼り付けToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.行追加ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.セルデータの削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.行削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.表データの削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseButton = New Mirenia.ControlBasisButton()
        Me.PrimPanel = New Mirenia.CustomPanel()
        Me.ExecuteDayCombo = New Mirenia.ControlBasisCombobox()
        Me.ExecuteDateLabel = New System.Windows.Forms.Label()
        Me.NameListDivideLabel = New System.Windows.Forms.Label()
        Me.NameListDivideCombobox = New Mirenia.ControlBasisCombobox()
        Me.BtnImportCSV = New Mirenia.ControlBasisButton()
        CType(Me.PersonInfoDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMSModify.SuspendLayout()
        Me.PrimPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TargetItemCombobox
        '
        Me.TargetItemCombobox.BackColor = System.Drawing.Color.White
        Me.TargetItemCombobox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.TargetItemCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetItemCombobox.ForeColor = System.Drawing.Color.Black
        Me.TargetItemCombobox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.TargetItemCombobox.FormattingEnabled = True
        Me.TargetItemCombobox.Location = New System.Drawing.Point(403, 25)
        Me.TargetItemCombobox.MaxDropDownItems = 9
        Me.TargetItemCombobox.Name = "TargetItemCombobox"
        Me.TargetItemCombobox.Size = New System.Drawing.Size(162, 23)
        Me.TargetItemCombobox.TabIndex = 5
        Me.TargetItemCombobox.UseKeyFocusEnter = False
        Me.TargetItemCombobox.UseKeyFocusTab = True
        '
        'TargetItemLabel
        '
        Me.TargetItemLabel.BackColor = System.Drawing.Color.Transparent
        Me.TargetItemLabel.Location = New System.Drawing.Point(400, 3)
        Me.TargetItemLabel.Name = "TargetItemLabel"
        Me.TargetItemLabel.Size = New System.Drawing.Size(70, 20)
        Me.TargetItemLabel.TabIndex = 4
        Me.TargetItemLabel.Text = "対象項目"
        Me.TargetItemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EntryButton
        '
        Me.EntryButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EntryButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EntryButton.BackFocusImage = Nothing
        Me.EntryButton.DisenabledImage = Nothing
        Me.EntryButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EntryButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EntryButton.ForeColor = System.Drawing.Color.White
        Me.EntryButton.ForeFocusColor = System.Drawing.Color.Yellow
        Me.EntryButton.Image = CType(resources.GetObject("EntryButton.Image"), System.Drawing.Image)
        Me.EntryButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.EntryButton.Location = New System.Drawing.Point(692, 6)
        Me.EntryButton.Name = "EntryButton"
        Me.EntryButton.PaintFocusFrame = True
        Me.EntryButton.Size = New System.Drawing.Size(90, 35)
        Me.EntryButton.TabIndex = 2
        Me.EntryButton.Text = "登録"
        Me.EntryButton.UseKeyFocusArrow = False
        Me.EntryButton.UseKeyFocusEnter = False
        Me.EntryButton.UseKeyFocusTab = True
        Me.EntryButton.UseVisualStyleBackColor = False
        '
        'ReadButton
        '
        Me.ReadButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ReadButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ReadButton.BackFocusImage = Nothing
        Me.ReadButton.DisenabledImage = Nothing
        Me.ReadButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ReadButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ReadButton.ForeColor = System.Drawing.Color.White
        Me.ReadButton.ForeFocusColor = System.Drawing.Color.Yellow
        Me.ReadButton.Image = CType(resources.GetObject("ReadButton.Image"), System.Drawing.Image)
        Me.ReadButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ReadButton.Location = New System.Drawing.Point(590, 6)
        Me.ReadButton.Name = "ReadButton"
        Me.ReadButton.PaintFocusFrame = True
        Me.ReadButton.Size = New System.Drawing.Size(90, 35)
        Me.ReadButton.TabIndex = 1
        Me.ReadButton.Text = "読込"
        Me.ReadButton.UseKeyFocusArrow = False
        Me.ReadButton.UseKeyFocusEnter = False
        Me.ReadButton.UseKeyFocusTab = True
        Me.ReadButton.UseVisualStyleBackColor = False
        '
        'PersonInfoDGV
        '
        Me.PersonInfoDGV.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.PersonInfoDGV.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(222, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PersonInfoDGV.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PersonInfoDGV.ColumnHeadersHeight = 20
        Me.PersonInfoDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.PersonInfoDGV.ContextMenuStrip = Me.CMSModify
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PersonInfoDGV.DefaultCellStyle = DataGridViewCellStyle2
        Me.PersonInfoDGV.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PersonInfoDGV.GridColor = System.Drawing.Color.Gray
        Me.PersonInfoDGV.Location = New System.Drawing.Point(12, 63)
        Me.PersonInfoDGV.Name = "PersonInfoDGV"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(222, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PersonInfoDGV.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.PersonInfoDGV.RowHeadersWidth = 60
        Me.PersonInfoDGV.RowTemplate.Height = 21
        Me.PersonInfoDGV.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PersonInfoDGV.Size = New System.Drawing.Size(770, 466)
        Me.PersonInfoDGV.TabIndex = 3
        '
        'CMSModify
        '
        Me.CMSModify.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.データの貼り付けToolStripMenuItem, Me.行追加ToolStripMenuItem, Me.削除ToolStripMenuItem})
        Me.CMSModify.Name = "CMSModify"
        Me.CMSModify.Size = New System.Drawing.Size(151, 70)
        '
        'データの貼り付けToolStripMenuItem
        '
        Me.データの貼り付けToolStripMenuItem.Name = "データの貼り付けToolStripMenuItem"
        Me.データの貼り付けToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.データの貼り付けToolStripMenuItem.Text = "データの貼り付け"
        '
        '行追加ToolStripMenuItem
        '
        Me.行追加ToolStripMenuItem.Name = "行追加ToolStripMenuItem"
        Me.行追加ToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.行追加ToolStripMenuItem.Text = "行追加"
        '
        '削除ToolStripMenuItem
        '
        Me.削除ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.セルデータの削除ToolStripMenuItem, Me.行削除ToolStripMenuItem, Me.表データの削除ToolStripMenuItem})
        Me.削除ToolStripMenuItem.Name = "削除ToolStripMenuItem"
        Me.削除ToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.削除ToolStripMenuItem.Text = "削除"
        '
        'セルデータの削除ToolStripMenuItem
        '
        Me.セルデータの削除ToolStripMenuItem.Name = "セルデータの削除ToolStripMenuItem"
        Me.セルデータの削除ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.セルデータの削除ToolStripMenuItem.Text = "セルデータの削除"
        '
        '行削除ToolStripMenuItem
        '
        Me.行削除ToolStripMenuItem.Name = "行削除ToolStripMenuItem"
        Me.行削除ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.行削除ToolStripMenuItem.Text = "行削除"
        '
        '表データの削除ToolStripMenuItem
        '
        Me.表データの削除ToolStripMenuItem.Name = "表データの削除ToolStripMenuItem"
        Me.表データの削除ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.表データの削除ToolStripMenuItem.Text = "表データの削除"
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CloseButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CloseButton.BackFocusImage = Nothing
        Me.CloseButton.DisenabledImage = Nothing
        Me.CloseButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.ForeColor = System.Drawing.Color.White
        Me.CloseButton.ForeFocusColor = System.Drawing.Color.Yellow
        Me.CloseButton.Image = CType(resources.GetObject("CloseButton.Image"), System.Drawing.Image)
        Me.CloseButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CloseButton.Location = New System.Drawing.Point(667, 535)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.PaintFocusFrame = True
        Me.CloseButton.Size = New System.Drawing.Size(115, 38)
        Me.CloseButton.TabIndex = 4
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseKeyFocusArrow = False
        Me.CloseButton.UseKeyFocusEnter = False
        Me.CloseButton.UseKeyFocusTab = True
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'PrimPanel
        '
        Me.PrimPanel.BorderColor = System.Drawing.Color.Black
        Me.PrimPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PrimPanel.BorderWidth = 1
        Me.PrimPanel.Controls.Add(Me.ExecuteDayCombo)
        Me.PrimPanel.Controls.Add(Me.ExecuteDateLabel)
        Me.PrimPanel.Controls.Add(Me.NameListDivideLabel)
        Me.PrimPanel.Controls.Add(Me.NameListDivideCombobox)
        Me.PrimPanel.Controls.Add(Me.TargetItemLabel)
        Me.PrimPanel.Controls.Add(Me.TargetItemCombobox)
        Me.PrimPanel.Location = New System.Drawing.Point(12, 6)
        Me.PrimPanel.Name = "PrimPanel"
        Me.PrimPanel.Size = New System.Drawing.Size(572, 51)
        Me.PrimPanel.TabIndex = 0
        '
        'ExecuteDayCombo
        '
        Me.ExecuteDayCombo.BackColor = System.Drawing.Color.White
        Me.ExecuteDayCombo.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.ExecuteDayCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExecuteDayCombo.ForeColor = System.Drawing.Color.Black
        Me.ExecuteDayCombo.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.ExecuteDayCombo.FormattingEnabled = True
        Me.ExecuteDayCombo.Location = New System.Drawing.Point(207, 25)
        Me.ExecuteDayCombo.Name = "ExecuteDayCombo"
        Me.ExecuteDayCombo.Size = New System.Drawing.Size(190, 23)
        Me.ExecuteDayCombo.TabIndex = 3
        Me.ExecuteDayCombo.UseKeyFocusEnter = False
        Me.ExecuteDayCombo.UseKeyFocusTab = True
        '
        'ExecuteDateLabel
        '
        Me.ExecuteDateLabel.BackColor = System.Drawing.Color.Transparent
        Me.ExecuteDateLabel.Location = New System.Drawing.Point(205, 2)
        Me.ExecuteDateLabel.Name = "ExecuteDateLabel"
        Me.ExecuteDateLabel.Size = New System.Drawing.Size(80, 20)
        Me.ExecuteDateLabel.TabIndex = 2
        Me.ExecuteDateLabel.Text = "執行日"
        Me.ExecuteDateLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NameListDivideLabel
        '
        Me.NameListDivideLabel.BackColor = System.Drawing.Color.Transparent
        Me.NameListDivideLabel.Location = New System.Drawing.Point(3, 2)
        Me.NameListDivideLabel.Name = "NameListDivideLabel"
        Me.NameListDivideLabel.Size = New System.Drawing.Size(80, 20)
        Me.NameListDivideLabel.TabIndex = 0
        Me.NameListDivideLabel.Text = "名簿区分"
        Me.NameListDivideLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NameListDivideCombobox
        '
        Me.NameListDivideCombobox.BackColor = System.Drawing.Color.White
        Me.NameListDivideCombobox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.NameListDivideCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NameListDivideCombobox.ForeColor = System.Drawing.Color.Black
        Me.NameListDivideCombobox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.NameListDivideCombobox.FormattingEnabled = True
        Me.NameListDivideCombobox.Location = New System.Drawing.Point(6, 25)
        Me.NameListDivideCombobox.Name = "NameListDivideCombobox"
        Me.NameListDivideCombobox.Size = New System.Drawing.Size(190, 23)
        Me.NameListDivideCombobox.TabIndex = 1
        Me.NameListDivideCombobox.UseKeyFocusEnter = False
        Me.NameListDivideCombobox.UseKeyFocusTab = True
        '
        'BtnImportCSV
        '
        Me.BtnImportCSV.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnImportCSV.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnImportCSV.BackFocusImage = Nothing
        Me.BtnImportCSV.DisenabledImage = Nothing
        Me.BtnImportCSV.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnImportCSV.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnImportCSV.ForeColor = System.Drawing.Color.White
        Me.BtnImportCSV.ForeFocusColor = System.Drawing.Color.Yellow
        Me.BtnImportCSV.Image = CType(resources.GetObject("BtnImportCSV.Image"), System.Drawing.Image)
        Me.BtnImportCSV.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnImportCSV.Location = New System.Drawing.Point(18, 535)
        Me.BtnImportCSV.Name = "BtnImportCSV"
        Me.BtnImportCSV.PaintFocusFrame = True
        Me.BtnImportCSV.Size = New System.Drawing.Size(147, 38)
        Me.BtnImportCSV.TabIndex = 5
        Me.BtnImportCSV.Text = "CSV取込"
        Me.BtnImportCSV.UseKeyFocusArrow = False
        Me.BtnImportCSV.UseKeyFocusEnter = False
        Me.BtnImportCSV.UseKeyFocusTab = True
        Me.BtnImportCSV.UseVisualStyleBackColor = False
        '
        '情報修正_個人情報一括修正
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(794, 575)
        Me.Controls.Add(Me.BtnImportCSV)
        Me.Controls.Add(Me.PersonInfoDGV)
        Me.Controls.Add(Me.PrimPanel)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.EntryButton)
        Me.Controls.Add(Me.ReadButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "情報修正_個人情報一括修正"
        Me.Text = "個人情報一括修正"
        CType(Me.PersonInfoDGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMSModify.ResumeLayout(False)
        Me.PrimPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TargetItemCombobox As ControlBasisCombobox
    Protected WithEvents TargetItemLabel As System.Windows.Forms.Label
    Protected WithEvents PersonInfoDGV As System.Windows.Forms.DataGridView
    Friend WithEvents PrimPanel As CustomPanel
    Friend WithEvents ExecuteDayCombo As ControlBasisCombobox
    Protected WithEvents ExecuteDateLabel As System.Windows.Forms.Label
    Protected WithEvents NameListDivideLabel As System.Windows.Forms.Label
    Friend WithEvents NameListDivideCombobox As ControlBasisCombobox
    Friend WithEvents EntryButton As ControlBasisButton
    Friend WithEvents ReadButton As ControlBasisButton
    Friend WithEvents CloseButton As ControlBasisButton
    Friend WithEvents CMSModify As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents データの貼り付けToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 行追加ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 削除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents セルデータの削除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 行削除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 表データの削除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtnImportCSV As ControlBasisButton
End Class
