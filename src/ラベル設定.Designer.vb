<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ラベル設定
    Inherits 設定_Basis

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ラベル設定))
        Me.EditPanel = New Mirenia.CustomPanel
        Me.FormatNameTextbox = New Mirenia.ControlBasisTextbox
        Me.ItemDetailListbox = New Mirenia.ControlBasisListbox
        Me.LineSet6Label = New System.Windows.Forms.Label
        Me.LineItem6Label = New System.Windows.Forms.Label
        Me.LineSet5Label = New System.Windows.Forms.Label
        Me.LineItem5Label = New System.Windows.Forms.Label
        Me.LineSet4Label = New System.Windows.Forms.Label
        Me.LineItem4Label = New System.Windows.Forms.Label
        Me.LineSet3Label = New System.Windows.Forms.Label
        Me.LineItem3Label = New System.Windows.Forms.Label
        Me.LineSet2Label = New System.Windows.Forms.Label
        Me.LineItem2Label = New System.Windows.Forms.Label
        Me.LineSet1Label = New System.Windows.Forms.Label
        Me.LineItem1Label = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.FormatNameLabel = New System.Windows.Forms.Label
        Me.PrimalyTitleLabel = New System.Windows.Forms.Label
        Me.CloseButton = New Mirenia.ControlBasisButton
        Me.UpdateButton = New Mirenia.ControlBasisButton
        Me.EditCancelButton = New Mirenia.ControlBasisButton
        Me.DeleteButton = New Mirenia.ControlBasisButton
        Me.FormatSelectCombobox = New Mirenia.ControlBasisCombobox
        Me.EditBeginningButton = New Mirenia.ControlBasisButton
        Me.EditPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'EditPanel
        '
        Me.EditPanel.BorderColor = System.Drawing.Color.Black
        Me.EditPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EditPanel.BorderWidth = 1
        Me.EditPanel.Controls.Add(Me.FormatNameTextbox)
        Me.EditPanel.Controls.Add(Me.ItemDetailListbox)
        Me.EditPanel.Controls.Add(Me.LineSet6Label)
        Me.EditPanel.Controls.Add(Me.LineItem6Label)
        Me.EditPanel.Controls.Add(Me.LineSet5Label)
        Me.EditPanel.Controls.Add(Me.LineItem5Label)
        Me.EditPanel.Controls.Add(Me.LineSet4Label)
        Me.EditPanel.Controls.Add(Me.LineItem4Label)
        Me.EditPanel.Controls.Add(Me.LineSet3Label)
        Me.EditPanel.Controls.Add(Me.LineItem3Label)
        Me.EditPanel.Controls.Add(Me.LineSet2Label)
        Me.EditPanel.Controls.Add(Me.LineItem2Label)
        Me.EditPanel.Controls.Add(Me.LineSet1Label)
        Me.EditPanel.Controls.Add(Me.LineItem1Label)
        Me.EditPanel.Controls.Add(Me.Label2)
        Me.EditPanel.Controls.Add(Me.HeaderLabel)
        Me.EditPanel.Controls.Add(Me.FormatNameLabel)
        Me.EditPanel.Controls.Add(Me.PrimalyTitleLabel)
        Me.EditPanel.Location = New System.Drawing.Point(9, 83)
        Me.EditPanel.Name = "EditPanel"
        Me.EditPanel.Size = New System.Drawing.Size(791, 383)
        Me.EditPanel.TabIndex = 0
        '
        'FormatNameTextbox
        '
        Me.FormatNameTextbox.BackColor = System.Drawing.Color.White
        Me.FormatNameTextbox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.FormatNameTextbox.ForeColor = System.Drawing.Color.Black
        Me.FormatNameTextbox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.FormatNameTextbox.Location = New System.Drawing.Point(86, 47)
        Me.FormatNameTextbox.MaxLength = 20
        Me.FormatNameTextbox.Name = "FormatNameTextbox"
        Me.FormatNameTextbox.Size = New System.Drawing.Size(340, 25)
        Me.FormatNameTextbox.TabIndex = 2
        Me.FormatNameTextbox.UseKeyFocusEnter = False
        Me.FormatNameTextbox.UseKeyFocusTab = True
        '
        'ItemDetailListbox
        '
        Me.ItemDetailListbox.AllowDrop = True
        Me.ItemDetailListbox.BackColor = System.Drawing.Color.White
        Me.ItemDetailListbox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.ItemDetailListbox.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ItemDetailListbox.ForeColor = System.Drawing.Color.Black
        Me.ItemDetailListbox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ItemDetailListbox.FormattingEnabled = True
        Me.ItemDetailListbox.ItemHeight = 15
        Me.ItemDetailListbox.Location = New System.Drawing.Point(432, 47)
        Me.ItemDetailListbox.Name = "ItemDetailListbox"
        Me.ItemDetailListbox.SelectionBackColor = System.Drawing.Color.Yellow
        Me.ItemDetailListbox.SelectionForeColor = System.Drawing.Color.Black
        Me.ItemDetailListbox.Size = New System.Drawing.Size(346, 319)
        Me.ItemDetailListbox.TabIndex = 3
        Me.ItemDetailListbox.UseKeyFocusEnter = False
        Me.ItemDetailListbox.UseKeyFocusTab = True
        '
        'LineSet6Label
        '
        Me.LineSet6Label.AllowDrop = True
        Me.LineSet6Label.AutoEllipsis = True
        Me.LineSet6Label.BackColor = System.Drawing.Color.White
        Me.LineSet6Label.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LineSet6Label.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LineSet6Label.Location = New System.Drawing.Point(86, 251)
        Me.LineSet6Label.Name = "LineSet6Label"
        Me.LineSet6Label.Size = New System.Drawing.Size(340, 25)
        Me.LineSet6Label.TabIndex = 30
        Me.LineSet6Label.Text = "Z：市区町村選挙管理委員会＋Ｈ：性別（M or W）"
        Me.LineSet6Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LineItem6Label
        '
        Me.LineItem6Label.Location = New System.Drawing.Point(16, 251)
        Me.LineItem6Label.Name = "LineItem6Label"
        Me.LineItem6Label.Size = New System.Drawing.Size(68, 25)
        Me.LineItem6Label.TabIndex = 29
        Me.LineItem6Label.Text = "６ 行目"
        Me.LineItem6Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LineSet5Label
        '
        Me.LineSet5Label.AllowDrop = True
        Me.LineSet5Label.AutoEllipsis = True
        Me.LineSet5Label.BackColor = System.Drawing.Color.White
        Me.LineSet5Label.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LineSet5Label.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LineSet5Label.Location = New System.Drawing.Point(86, 226)
        Me.LineSet5Label.Name = "LineSet5Label"
        Me.LineSet5Label.Size = New System.Drawing.Size(340, 25)
        Me.LineSet5Label.TabIndex = 28
        Me.LineSet5Label.Text = "H：空白"
        Me.LineSet5Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LineItem5Label
        '
        Me.LineItem5Label.Location = New System.Drawing.Point(16, 226)
        Me.LineItem5Label.Name = "LineItem5Label"
        Me.LineItem5Label.Size = New System.Drawing.Size(68, 25)
        Me.LineItem5Label.TabIndex = 27
        Me.LineItem5Label.Text = "５ 行目"
        Me.LineItem5Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LineSet4Label
        '
        Me.LineSet4Label.AllowDrop = True
        Me.LineSet4Label.AutoEllipsis = True
        Me.LineSet4Label.BackColor = System.Drawing.Color.White
        Me.LineSet4Label.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LineSet4Label.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LineSet4Label.Location = New System.Drawing.Point(86, 201)
        Me.LineSet4Label.Name = "LineSet4Label"
        Me.LineSet4Label.Size = New System.Drawing.Size(340, 25)
        Me.LineSet4Label.TabIndex = 26
        Me.LineSet4Label.Text = "H：空白"
        Me.LineSet4Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LineItem4Label
        '
        Me.LineItem4Label.Location = New System.Drawing.Point(16, 201)
        Me.LineItem4Label.Name = "LineItem4Label"
        Me.LineItem4Label.Size = New System.Drawing.Size(68, 25)
        Me.LineItem4Label.TabIndex = 25
        Me.LineItem4Label.Text = "４ 行目"
        Me.LineItem4Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LineSet3Label
        '
        Me.LineSet3Label.AllowDrop = True
        Me.LineSet3Label.AutoEllipsis = True
        Me.LineSet3Label.BackColor = System.Drawing.Color.White
        Me.LineSet3Label.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LineSet3Label.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LineSet3Label.Location = New System.Drawing.Point(86, 176)
        Me.LineSet3Label.Name = "LineSet3Label"
        Me.LineSet3Label.Size = New System.Drawing.Size(340, 25)
        Me.LineSet3Label.TabIndex = 24
        Me.LineSet3Label.Text = "H：空白"
        Me.LineSet3Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LineItem3Label
        '
        Me.LineItem3Label.Location = New System.Drawing.Point(16, 176)
        Me.LineItem3Label.Name = "LineItem3Label"
        Me.LineItem3Label.Size = New System.Drawing.Size(68, 25)
        Me.LineItem3Label.TabIndex = 23
        Me.LineItem3Label.Text = "３ 行目"
        Me.LineItem3Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LineSet2Label
        '
        Me.LineSet2Label.AllowDrop = True
        Me.LineSet2Label.AutoEllipsis = True
        Me.LineSet2Label.BackColor = System.Drawing.Color.White
        Me.LineSet2Label.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LineSet2Label.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LineSet2Label.Location = New System.Drawing.Point(86, 151)
        Me.LineSet2Label.Name = "LineSet2Label"
        Me.LineSet2Label.Size = New System.Drawing.Size(340, 25)
        Me.LineSet2Label.TabIndex = 22
        Me.LineSet2Label.Text = "H：空白"
        Me.LineSet2Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LineItem2Label
        '
        Me.LineItem2Label.Location = New System.Drawing.Point(16, 151)
        Me.LineItem2Label.Name = "LineItem2Label"
        Me.LineItem2Label.Size = New System.Drawing.Size(68, 25)
        Me.LineItem2Label.TabIndex = 21
        Me.LineItem2Label.Text = "２ 行目"
        Me.LineItem2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LineSet1Label
        '
        Me.LineSet1Label.AllowDrop = True
        Me.LineSet1Label.AutoEllipsis = True
        Me.LineSet1Label.BackColor = System.Drawing.Color.White
        Me.LineSet1Label.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LineSet1Label.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LineSet1Label.Location = New System.Drawing.Point(86, 126)
        Me.LineSet1Label.Name = "LineSet1Label"
        Me.LineSet1Label.Size = New System.Drawing.Size(340, 25)
        Me.LineSet1Label.TabIndex = 19
        Me.LineSet1Label.Text = "H：空白"
        Me.LineSet1Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LineItem1Label
        '
        Me.LineItem1Label.Location = New System.Drawing.Point(16, 126)
        Me.LineItem1Label.Name = "LineItem1Label"
        Me.LineItem1Label.Size = New System.Drawing.Size(68, 25)
        Me.LineItem1Label.TabIndex = 18
        Me.LineItem1Label.Text = "１ 行目"
        Me.LineItem1Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoEllipsis = True
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Enabled = False
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(86, 101)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(340, 25)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "バーコード"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(16, 101)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(68, 25)
        Me.HeaderLabel.TabIndex = 13
        Me.HeaderLabel.Text = "先　頭"
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormatNameLabel
        '
        Me.FormatNameLabel.AutoSize = True
        Me.FormatNameLabel.Location = New System.Drawing.Point(16, 52)
        Me.FormatNameLabel.Name = "FormatNameLabel"
        Me.FormatNameLabel.Size = New System.Drawing.Size(70, 15)
        Me.FormatNameLabel.TabIndex = 11
        Me.FormatNameLabel.Text = "フォーマット"
        '
        'PrimalyTitleLabel
        '
        Me.PrimalyTitleLabel.AutoSize = True
        Me.PrimalyTitleLabel.Location = New System.Drawing.Point(16, 12)
        Me.PrimalyTitleLabel.Name = "PrimalyTitleLabel"
        Me.PrimalyTitleLabel.Size = New System.Drawing.Size(143, 15)
        Me.PrimalyTitleLabel.TabIndex = 1
        Me.PrimalyTitleLabel.Text = "ラベル印刷項目の設定"
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CloseButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CloseButton.BackFocusImage = Nothing
        Me.CloseButton.DisenabledImage = Nothing
        Me.CloseButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.ForeColor = System.Drawing.Color.White
        Me.CloseButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.CloseButton.Image = CType(resources.GetObject("CloseButton.Image"), System.Drawing.Image)
        Me.CloseButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CloseButton.Location = New System.Drawing.Point(686, 487)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(114, 45)
        Me.CloseButton.TabIndex = 7
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseKeyFocusEnter = False
        Me.CloseButton.UseKeyFocusTab = True
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'UpdateButton
        '
        Me.UpdateButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.UpdateButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.UpdateButton.BackFocusImage = Nothing
        Me.UpdateButton.DisenabledImage = Nothing
        Me.UpdateButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UpdateButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UpdateButton.ForeColor = System.Drawing.Color.White
        Me.UpdateButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.UpdateButton.Image = CType(resources.GetObject("UpdateButton.Image"), System.Drawing.Image)
        Me.UpdateButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.UpdateButton.Location = New System.Drawing.Point(9, 487)
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.Size = New System.Drawing.Size(114, 45)
        Me.UpdateButton.TabIndex = 4
        Me.UpdateButton.Text = "更新"
        Me.UpdateButton.UseKeyFocusEnter = False
        Me.UpdateButton.UseKeyFocusTab = True
        Me.UpdateButton.UseVisualStyleBackColor = False
        '
        'EditCancelButton
        '
        Me.EditCancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EditCancelButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EditCancelButton.BackFocusImage = Nothing
        Me.EditCancelButton.DisenabledImage = Nothing
        Me.EditCancelButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditCancelButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditCancelButton.ForeColor = System.Drawing.Color.White
        Me.EditCancelButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.EditCancelButton.Image = CType(resources.GetObject("EditCancelButton.Image"), System.Drawing.Image)
        Me.EditCancelButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.EditCancelButton.Location = New System.Drawing.Point(166, 487)
        Me.EditCancelButton.Name = "EditCancelButton"
        Me.EditCancelButton.Size = New System.Drawing.Size(114, 45)
        Me.EditCancelButton.TabIndex = 5
        Me.EditCancelButton.Text = "キャンセル"
        Me.EditCancelButton.UseKeyFocusEnter = False
        Me.EditCancelButton.UseKeyFocusTab = True
        Me.EditCancelButton.UseVisualStyleBackColor = False
        '
        'DeleteButton
        '
        Me.DeleteButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeleteButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeleteButton.BackFocusImage = Nothing
        Me.DeleteButton.DisenabledImage = Nothing
        Me.DeleteButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.ForeColor = System.Drawing.Color.White
        Me.DeleteButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.DeleteButton.Image = CType(resources.GetObject("DeleteButton.Image"), System.Drawing.Image)
        Me.DeleteButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DeleteButton.Location = New System.Drawing.Point(321, 487)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(114, 45)
        Me.DeleteButton.TabIndex = 6
        Me.DeleteButton.Text = "削除"
        Me.DeleteButton.UseKeyFocusEnter = False
        Me.DeleteButton.UseKeyFocusTab = True
        Me.DeleteButton.UseVisualStyleBackColor = False
        '
        'FormatSelectCombobox
        '
        Me.FormatSelectCombobox.BackColor = System.Drawing.Color.White
        Me.FormatSelectCombobox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.FormatSelectCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FormatSelectCombobox.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormatSelectCombobox.ForeColor = System.Drawing.Color.Black
        Me.FormatSelectCombobox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.FormatSelectCombobox.FormattingEnabled = True
        Me.FormatSelectCombobox.ItemHeight = 21
        Me.FormatSelectCombobox.Location = New System.Drawing.Point(28, 28)
        Me.FormatSelectCombobox.Name = "FormatSelectCombobox"
        Me.FormatSelectCombobox.Size = New System.Drawing.Size(643, 29)
        Me.FormatSelectCombobox.TabIndex = 0
        Me.FormatSelectCombobox.UseKeyFocusEnter = False
        Me.FormatSelectCombobox.UseKeyFocusTab = True
        '
        'EditBeginningButton
        '
        Me.EditBeginningButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EditBeginningButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EditBeginningButton.BackFocusImage = Nothing
        Me.EditBeginningButton.DisenabledImage = Nothing
        Me.EditBeginningButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditBeginningButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EditBeginningButton.ForeColor = System.Drawing.Color.White
        Me.EditBeginningButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.EditBeginningButton.Image = CType(resources.GetObject("EditBeginningButton.Image"), System.Drawing.Image)
        Me.EditBeginningButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.EditBeginningButton.Location = New System.Drawing.Point(681, 25)
        Me.EditBeginningButton.Name = "EditBeginningButton"
        Me.EditBeginningButton.Size = New System.Drawing.Size(120, 35)
        Me.EditBeginningButton.TabIndex = 1
        Me.EditBeginningButton.Text = "編集開始"
        Me.EditBeginningButton.UseKeyFocusEnter = False
        Me.EditBeginningButton.UseKeyFocusTab = True
        Me.EditBeginningButton.UseVisualStyleBackColor = False
        '
        'ラベル設定
        '
        Me.ClientSize = New System.Drawing.Size(812, 549)
        Me.Controls.Add(Me.EditBeginningButton)
        Me.Controls.Add(Me.FormatSelectCombobox)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.EditCancelButton)
        Me.Controls.Add(Me.EditPanel)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.UpdateButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ラベル設定"
        Me.Text = "ラベル設定"
        Me.EditPanel.ResumeLayout(False)
        Me.EditPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditPanel As Mirenia.CustomPanel
    Friend WithEvents PrimalyTitleLabel As System.Windows.Forms.Label
    Friend WithEvents UpdateButton As Mirenia.ControlBasisButton
    Friend WithEvents CloseButton As Mirenia.ControlBasisButton
    Friend WithEvents FormatNameLabel As System.Windows.Forms.Label
    Friend WithEvents EditCancelButton As Mirenia.ControlBasisButton
    Friend WithEvents DeleteButton As Mirenia.ControlBasisButton
    Friend WithEvents FormatSelectCombobox As Mirenia.ControlBasisCombobox
    Friend WithEvents EditBeginningButton As Mirenia.ControlBasisButton
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LineItem1Label As System.Windows.Forms.Label
    Friend WithEvents LineSet1Label As System.Windows.Forms.Label
    Friend WithEvents LineSet2Label As System.Windows.Forms.Label
    Friend WithEvents LineItem2Label As System.Windows.Forms.Label
    Friend WithEvents LineSet6Label As System.Windows.Forms.Label
    Friend WithEvents LineItem6Label As System.Windows.Forms.Label
    Friend WithEvents LineSet5Label As System.Windows.Forms.Label
    Friend WithEvents LineItem5Label As System.Windows.Forms.Label
    Friend WithEvents LineSet4Label As System.Windows.Forms.Label
    Friend WithEvents LineItem4Label As System.Windows.Forms.Label
    Friend WithEvents LineSet3Label As System.Windows.Forms.Label
    Friend WithEvents LineItem3Label As System.Windows.Forms.Label
    Friend WithEvents ItemDetailListbox As Mirenia.ControlBasisListbox
    Friend WithEvents FormatNameTextbox As Mirenia.ControlBasisTextbox
End Class
