<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class バーコード設定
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(バーコード設定))
        Me.LblItemName = New System.Windows.Forms.Label
        Me.LstItem = New Mirenia.ControlBasisListbox
        Me.ChkIrregular = New System.Windows.Forms.CheckBox
        Me.PnlItem1 = New System.Windows.Forms.Panel
        Me.BtnItem1 = New Mirenia.ControlBasisButton
        Me.TxtItem1 = New Mirenia.ControlBasisTextboxNumberOnly
        Me.LblItem1 = New System.Windows.Forms.Label
        Me.RdoItem1 = New System.Windows.Forms.RadioButton
        Me.PnlItem2 = New System.Windows.Forms.Panel
        Me.BtnItem2 = New Mirenia.ControlBasisButton
        Me.TxtItem2 = New Mirenia.ControlBasisTextboxNumberOnly
        Me.LblItem2 = New System.Windows.Forms.Label
        Me.RdoItem2 = New System.Windows.Forms.RadioButton
        Me.PnlItem3 = New System.Windows.Forms.Panel
        Me.BtnItem3 = New Mirenia.ControlBasisButton
        Me.TxtItem3 = New Mirenia.ControlBasisTextboxNumberOnly
        Me.LblItem3 = New System.Windows.Forms.Label
        Me.RdoItem3 = New System.Windows.Forms.RadioButton
        Me.PnlItem4 = New System.Windows.Forms.Panel
        Me.BtnItem4 = New Mirenia.ControlBasisButton
        Me.TxtItem4 = New Mirenia.ControlBasisTextboxNumberOnly
        Me.LblItem4 = New System.Windows.Forms.Label
        Me.RdoItem4 = New System.Windows.Forms.RadioButton
        Me.PnlItem5 = New System.Windows.Forms.Panel
        Me.BtnItem5 = New Mirenia.ControlBasisButton
        Me.TxtItem5 = New Mirenia.ControlBasisTextboxNumberOnly
        Me.LblItem5 = New System.Windows.Forms.Label
        Me.RdoItem5 = New System.Windows.Forms.RadioButton
        Me.PnlItem6 = New System.Windows.Forms.Panel
        Me.BtnItem6 = New Mirenia.ControlBasisButton
        Me.TxtItem6 = New Mirenia.ControlBasisTextboxNumberOnly
        Me.LblItem6 = New System.Windows.Forms.Label
        Me.RdoItem6 = New System.Windows.Forms.RadioButton
        Me.BtnSet = New Mirenia.ControlBasisButton
        Me.BtnClose = New Mirenia.ControlBasisButton
        Me.LblHSum1 = New System.Windows.Forms.Label
        Me.LblHSum2 = New System.Windows.Forms.Label
        Me.LblSum = New System.Windows.Forms.Label
        Me.PnlItem7 = New System.Windows.Forms.Panel
        Me.BtnItem7 = New Mirenia.ControlBasisButton
        Me.TxtItem7 = New Mirenia.ControlBasisTextboxNumberOnly
        Me.LblItem7 = New System.Windows.Forms.Label
        Me.RdoItem7 = New System.Windows.Forms.RadioButton
        Me.PnlIrregular = New System.Windows.Forms.Panel
        Me.TxtIrregular = New Mirenia.ControlBasisTextboxNumberOnly
        Me.Label1 = New System.Windows.Forms.Label
        Me.PnlItem1.SuspendLayout()
        Me.PnlItem2.SuspendLayout()
        Me.PnlItem3.SuspendLayout()
        Me.PnlItem4.SuspendLayout()
        Me.PnlItem5.SuspendLayout()
        Me.PnlItem6.SuspendLayout()
        Me.PnlItem7.SuspendLayout()
        Me.PnlIrregular.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblItemName
        '
        Me.LblItemName.AutoSize = True
        Me.LblItemName.Location = New System.Drawing.Point(12, 9)
        Me.LblItemName.Name = "LblItemName"
        Me.LblItemName.Size = New System.Drawing.Size(139, 15)
        Me.LblItemName.TabIndex = 0
        Me.LblItemName.Text = "項目を選んでください。"
        '
        'LstItem
        '
        Me.LstItem.BackColor = System.Drawing.Color.White
        Me.LstItem.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.LstItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstItem.ForeColor = System.Drawing.Color.Black
        Me.LstItem.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.LstItem.FormattingEnabled = True
        Me.LstItem.ItemHeight = 15
        Me.LstItem.Items.AddRange(New Object() {"宛名番号", "行", "執行日(西暦)", "執行日(和暦)", "執行日ID", "性別", "投票区", "頁", "簿冊", "名簿区分"})
        Me.LstItem.Location = New System.Drawing.Point(15, 27)
        Me.LstItem.Name = "LstItem"
        Me.LstItem.NeedValue = False
        Me.LstItem.SelectionBackColor = System.Drawing.Color.Yellow
        Me.LstItem.SelectionForeColor = System.Drawing.Color.Black
        Me.LstItem.Size = New System.Drawing.Size(139, 167)
        Me.LstItem.Sorted = True
        Me.LstItem.TabIndex = 0
        Me.LstItem.UseKeyFocusEnter = False
        Me.LstItem.UseKeyFocusTab = True
        '
        'ChkIrregular
        '
        Me.ChkIrregular.AutoSize = True
        Me.ChkIrregular.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkIrregular.Location = New System.Drawing.Point(653, 27)
        Me.ChkIrregular.Name = "ChkIrregular"
        Me.ChkIrregular.Size = New System.Drawing.Size(311, 19)
        Me.ChkIrregular.TabIndex = 11
        Me.ChkIrregular.TabStop = False
        Me.ChkIrregular.Text = "データベースに登録されている コード値を使用"
        Me.ChkIrregular.UseVisualStyleBackColor = True
        '
        'PnlItem1
        '
        Me.PnlItem1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlItem1.Controls.Add(Me.BtnItem1)
        Me.PnlItem1.Controls.Add(Me.TxtItem1)
        Me.PnlItem1.Controls.Add(Me.LblItem1)
        Me.PnlItem1.Controls.Add(Me.RdoItem1)
        Me.PnlItem1.Location = New System.Drawing.Point(15, 203)
        Me.PnlItem1.Name = "PnlItem1"
        Me.PnlItem1.Size = New System.Drawing.Size(130, 90)
        Me.PnlItem1.TabIndex = 1
        '
        'BtnItem1
        '
        Me.BtnItem1.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem1.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem1.BackFocusImage = Nothing
        Me.BtnItem1.DisenabledImage = Nothing
        Me.BtnItem1.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem1.ForeColor = System.Drawing.Color.White
        Me.BtnItem1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnItem1.IsInvertView = False
        Me.BtnItem1.Location = New System.Drawing.Point(45, 62)
        Me.BtnItem1.Name = "BtnItem1"
        Me.BtnItem1.PaintFocusFrame = True
        Me.BtnItem1.Size = New System.Drawing.Size(60, 23)
        Me.BtnItem1.TabIndex = 2
        Me.BtnItem1.Text = "削除"
        Me.BtnItem1.UseKeyFocusArrow = False
        Me.BtnItem1.UseKeyFocusEnter = False
        Me.BtnItem1.UseKeyFocusTab = True
        Me.BtnItem1.UseVisualStyleBackColor = False
        '
        'TxtItem1
        '
        Me.TxtItem1.BackColor = System.Drawing.Color.White
        Me.TxtItem1.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtItem1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtItem1.FocusAllSelect = False
        Me.TxtItem1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtItem1.ForeColor = System.Drawing.Color.Black
        Me.TxtItem1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtItem1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem1.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem1.Location = New System.Drawing.Point(55, 28)
        Me.TxtItem1.MaxLength = 2
        Me.TxtItem1.Name = "TxtItem1"
        Me.TxtItem1.NeedValue = False
        Me.TxtItem1.PermitChars = "0123456789"
        Me.TxtItem1.Size = New System.Drawing.Size(50, 25)
        Me.TxtItem1.StopEnterBeep = False
        Me.TxtItem1.TabIndex = 1
        Me.TxtItem1.Text = "02"
        Me.TxtItem1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtItem1.UseKeyFocusEnter = False
        Me.TxtItem1.UseKeyFocusTab = True
        Me.TxtItem1.UseReadOnlyColor = True
        '
        'LblItem1
        '
        Me.LblItem1.AutoSize = True
        Me.LblItem1.Location = New System.Drawing.Point(12, 33)
        Me.LblItem1.Name = "LblItem1"
        Me.LblItem1.Size = New System.Drawing.Size(37, 15)
        Me.LblItem1.TabIndex = 13
        Me.LblItem1.Text = "桁数"
        '
        'RdoItem1
        '
        Me.RdoItem1.AutoSize = True
        Me.RdoItem1.Location = New System.Drawing.Point(3, 3)
        Me.RdoItem1.Name = "RdoItem1"
        Me.RdoItem1.Size = New System.Drawing.Size(80, 19)
        Me.RdoItem1.TabIndex = 0
        Me.RdoItem1.TabStop = True
        Me.RdoItem1.Text = "(未設定)"
        Me.RdoItem1.UseVisualStyleBackColor = True
        '
        'PnlItem2
        '
        Me.PnlItem2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlItem2.Controls.Add(Me.BtnItem2)
        Me.PnlItem2.Controls.Add(Me.TxtItem2)
        Me.PnlItem2.Controls.Add(Me.LblItem2)
        Me.PnlItem2.Controls.Add(Me.RdoItem2)
        Me.PnlItem2.Location = New System.Drawing.Point(151, 203)
        Me.PnlItem2.Name = "PnlItem2"
        Me.PnlItem2.Size = New System.Drawing.Size(130, 90)
        Me.PnlItem2.TabIndex = 2
        '
        'BtnItem2
        '
        Me.BtnItem2.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem2.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem2.BackFocusImage = Nothing
        Me.BtnItem2.DisenabledImage = Nothing
        Me.BtnItem2.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem2.ForeColor = System.Drawing.Color.White
        Me.BtnItem2.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnItem2.IsInvertView = False
        Me.BtnItem2.Location = New System.Drawing.Point(45, 62)
        Me.BtnItem2.Name = "BtnItem2"
        Me.BtnItem2.PaintFocusFrame = True
        Me.BtnItem2.Size = New System.Drawing.Size(60, 23)
        Me.BtnItem2.TabIndex = 2
        Me.BtnItem2.Text = "削除"
        Me.BtnItem2.UseKeyFocusArrow = False
        Me.BtnItem2.UseKeyFocusEnter = False
        Me.BtnItem2.UseKeyFocusTab = True
        Me.BtnItem2.UseVisualStyleBackColor = False
        '
        'TxtItem2
        '
        Me.TxtItem2.BackColor = System.Drawing.Color.White
        Me.TxtItem2.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtItem2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtItem2.FocusAllSelect = False
        Me.TxtItem2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtItem2.ForeColor = System.Drawing.Color.Black
        Me.TxtItem2.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtItem2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem2.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem2.Location = New System.Drawing.Point(55, 28)
        Me.TxtItem2.MaxLength = 2
        Me.TxtItem2.Name = "TxtItem2"
        Me.TxtItem2.NeedValue = False
        Me.TxtItem2.PermitChars = "0123456789"
        Me.TxtItem2.Size = New System.Drawing.Size(50, 25)
        Me.TxtItem2.StopEnterBeep = False
        Me.TxtItem2.TabIndex = 1
        Me.TxtItem2.Text = "02"
        Me.TxtItem2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtItem2.UseKeyFocusEnter = False
        Me.TxtItem2.UseKeyFocusTab = True
        Me.TxtItem2.UseReadOnlyColor = True
        '
        'LblItem2
        '
        Me.LblItem2.AutoSize = True
        Me.LblItem2.Location = New System.Drawing.Point(12, 33)
        Me.LblItem2.Name = "LblItem2"
        Me.LblItem2.Size = New System.Drawing.Size(37, 15)
        Me.LblItem2.TabIndex = 13
        Me.LblItem2.Text = "桁数"
        '
        'RdoItem2
        '
        Me.RdoItem2.AutoSize = True
        Me.RdoItem2.Location = New System.Drawing.Point(3, 3)
        Me.RdoItem2.Name = "RdoItem2"
        Me.RdoItem2.Size = New System.Drawing.Size(80, 19)
        Me.RdoItem2.TabIndex = 0
        Me.RdoItem2.TabStop = True
        Me.RdoItem2.Text = "(未設定)"
        Me.RdoItem2.UseVisualStyleBackColor = True
        '
        'PnlItem3
        '
        Me.PnlItem3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlItem3.Controls.Add(Me.BtnItem3)
        Me.PnlItem3.Controls.Add(Me.TxtItem3)
        Me.PnlItem3.Controls.Add(Me.LblItem3)
        Me.PnlItem3.Controls.Add(Me.RdoItem3)
        Me.PnlItem3.Location = New System.Drawing.Point(287, 203)
        Me.PnlItem3.Name = "PnlItem3"
        Me.PnlItem3.Size = New System.Drawing.Size(130, 90)
        Me.PnlItem3.TabIndex = 3
        '
        'BtnItem3
        '
        Me.BtnItem3.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem3.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem3.BackFocusImage = Nothing
        Me.BtnItem3.DisenabledImage = Nothing
        Me.BtnItem3.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem3.ForeColor = System.Drawing.Color.White
        Me.BtnItem3.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnItem3.IsInvertView = False
        Me.BtnItem3.Location = New System.Drawing.Point(45, 62)
        Me.BtnItem3.Name = "BtnItem3"
        Me.BtnItem3.PaintFocusFrame = True
        Me.BtnItem3.Size = New System.Drawing.Size(60, 23)
        Me.BtnItem3.TabIndex = 2
        Me.BtnItem3.Text = "削除"
        Me.BtnItem3.UseKeyFocusArrow = False
        Me.BtnItem3.UseKeyFocusEnter = False
        Me.BtnItem3.UseKeyFocusTab = True
        Me.BtnItem3.UseVisualStyleBackColor = False
        '
        'TxtItem3
        '
        Me.TxtItem3.BackColor = System.Drawing.Color.White
        Me.TxtItem3.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtItem3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtItem3.FocusAllSelect = False
        Me.TxtItem3.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtItem3.ForeColor = System.Drawing.Color.Black
        Me.TxtItem3.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtItem3.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem3.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem3.Location = New System.Drawing.Point(55, 28)
        Me.TxtItem3.MaxLength = 2
        Me.TxtItem3.Name = "TxtItem3"
        Me.TxtItem3.NeedValue = False
        Me.TxtItem3.PermitChars = "0123456789"
        Me.TxtItem3.Size = New System.Drawing.Size(50, 25)
        Me.TxtItem3.StopEnterBeep = False
        Me.TxtItem3.TabIndex = 1
        Me.TxtItem3.Text = "02"
        Me.TxtItem3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtItem3.UseKeyFocusEnter = False
        Me.TxtItem3.UseKeyFocusTab = True
        Me.TxtItem3.UseReadOnlyColor = True
        '
        'LblItem3
        '
        Me.LblItem3.AutoSize = True
        Me.LblItem3.Location = New System.Drawing.Point(12, 33)
        Me.LblItem3.Name = "LblItem3"
        Me.LblItem3.Size = New System.Drawing.Size(37, 15)
        Me.LblItem3.TabIndex = 13
        Me.LblItem3.Text = "桁数"
        '
        'RdoItem3
        '
        Me.RdoItem3.AutoSize = True
        Me.RdoItem3.Location = New System.Drawing.Point(3, 3)
        Me.RdoItem3.Name = "RdoItem3"
        Me.RdoItem3.Size = New System.Drawing.Size(80, 19)
        Me.RdoItem3.TabIndex = 0
        Me.RdoItem3.TabStop = True
        Me.RdoItem3.Text = "(未設定)"
        Me.RdoItem3.UseVisualStyleBackColor = True
        '
        'PnlItem4
        '
        Me.PnlItem4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlItem4.Controls.Add(Me.BtnItem4)
        Me.PnlItem4.Controls.Add(Me.TxtItem4)
        Me.PnlItem4.Controls.Add(Me.LblItem4)
        Me.PnlItem4.Controls.Add(Me.RdoItem4)
        Me.PnlItem4.Location = New System.Drawing.Point(423, 203)
        Me.PnlItem4.Name = "PnlItem4"
        Me.PnlItem4.Size = New System.Drawing.Size(130, 90)
        Me.PnlItem4.TabIndex = 4
        '
        'BtnItem4
        '
        Me.BtnItem4.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem4.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem4.BackFocusImage = Nothing
        Me.BtnItem4.DisenabledImage = Nothing
        Me.BtnItem4.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem4.ForeColor = System.Drawing.Color.White
        Me.BtnItem4.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnItem4.IsInvertView = False
        Me.BtnItem4.Location = New System.Drawing.Point(45, 62)
        Me.BtnItem4.Name = "BtnItem4"
        Me.BtnItem4.PaintFocusFrame = True
        Me.BtnItem4.Size = New System.Drawing.Size(60, 23)
        Me.BtnItem4.TabIndex = 2
        Me.BtnItem4.Text = "削除"
        Me.BtnItem4.UseKeyFocusArrow = False
        Me.BtnItem4.UseKeyFocusEnter = False
        Me.BtnItem4.UseKeyFocusTab = True
        Me.BtnItem4.UseVisualStyleBackColor = False
        '
        'TxtItem4
        '
        Me.TxtItem4.BackColor = System.Drawing.Color.White
        Me.TxtItem4.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtItem4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtItem4.FocusAllSelect = False
        Me.TxtItem4.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtItem4.ForeColor = System.Drawing.Color.Black
        Me.TxtItem4.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtItem4.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem4.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem4.Location = New System.Drawing.Point(55, 28)
        Me.TxtItem4.MaxLength = 2
        Me.TxtItem4.Name = "TxtItem4"
        Me.TxtItem4.NeedValue = False
        Me.TxtItem4.PermitChars = "0123456789"
        Me.TxtItem4.Size = New System.Drawing.Size(50, 25)
        Me.TxtItem4.StopEnterBeep = False
        Me.TxtItem4.TabIndex = 1
        Me.TxtItem4.Text = "02"
        Me.TxtItem4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtItem4.UseKeyFocusEnter = False
        Me.TxtItem4.UseKeyFocusTab = True
        Me.TxtItem4.UseReadOnlyColor = True
        '
        'LblItem4
        '
        Me.LblItem4.AutoSize = True
        Me.LblItem4.Location = New System.Drawing.Point(12, 33)
        Me.LblItem4.Name = "LblItem4"
        Me.LblItem4.Size = New System.Drawing.Size(37, 15)
        Me.LblItem4.TabIndex = 13
        Me.LblItem4.Text = "桁数"
        '
        'RdoItem4
        '
        Me.RdoItem4.AutoSize = True
        Me.RdoItem4.Location = New System.Drawing.Point(3, 3)
        Me.RdoItem4.Name = "RdoItem4"
        Me.RdoItem4.Size = New System.Drawing.Size(80, 19)
        Me.RdoItem4.TabIndex = 0
        Me.RdoItem4.TabStop = True
        Me.RdoItem4.Text = "(未設定)"
        Me.RdoItem4.UseVisualStyleBackColor = True
        '
        'PnlItem5
        '
        Me.PnlItem5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlItem5.Controls.Add(Me.BtnItem5)
        Me.PnlItem5.Controls.Add(Me.TxtItem5)
        Me.PnlItem5.Controls.Add(Me.LblItem5)
        Me.PnlItem5.Controls.Add(Me.RdoItem5)
        Me.PnlItem5.Location = New System.Drawing.Point(559, 203)
        Me.PnlItem5.Name = "PnlItem5"
        Me.PnlItem5.Size = New System.Drawing.Size(130, 90)
        Me.PnlItem5.TabIndex = 5
        '
        'BtnItem5
        '
        Me.BtnItem5.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem5.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem5.BackFocusImage = Nothing
        Me.BtnItem5.DisenabledImage = Nothing
        Me.BtnItem5.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem5.ForeColor = System.Drawing.Color.White
        Me.BtnItem5.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnItem5.IsInvertView = False
        Me.BtnItem5.Location = New System.Drawing.Point(45, 62)
        Me.BtnItem5.Name = "BtnItem5"
        Me.BtnItem5.PaintFocusFrame = True
        Me.BtnItem5.Size = New System.Drawing.Size(60, 23)
        Me.BtnItem5.TabIndex = 2
        Me.BtnItem5.Text = "削除"
        Me.BtnItem5.UseKeyFocusArrow = False
        Me.BtnItem5.UseKeyFocusEnter = False
        Me.BtnItem5.UseKeyFocusTab = True
        Me.BtnItem5.UseVisualStyleBackColor = False
        '
        'TxtItem5
        '
        Me.TxtItem5.BackColor = System.Drawing.Color.White
        Me.TxtItem5.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtItem5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtItem5.FocusAllSelect = False
        Me.TxtItem5.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtItem5.ForeColor = System.Drawing.Color.Black
        Me.TxtItem5.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtItem5.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem5.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem5.Location = New System.Drawing.Point(55, 28)
        Me.TxtItem5.MaxLength = 2
        Me.TxtItem5.Name = "TxtItem5"
        Me.TxtItem5.NeedValue = False
        Me.TxtItem5.PermitChars = "0123456789"
        Me.TxtItem5.Size = New System.Drawing.Size(50, 25)
        Me.TxtItem5.StopEnterBeep = False
        Me.TxtItem5.TabIndex = 1
        Me.TxtItem5.Text = "02"
        Me.TxtItem5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtItem5.UseKeyFocusEnter = False
        Me.TxtItem5.UseKeyFocusTab = True
        Me.TxtItem5.UseReadOnlyColor = True
        '
        'LblItem5
        '
        Me.LblItem5.AutoSize = True
        Me.LblItem5.Location = New System.Drawing.Point(12, 33)
        Me.LblItem5.Name = "LblItem5"
        Me.LblItem5.Size = New System.Drawing.Size(37, 15)
        Me.LblItem5.TabIndex = 13
        Me.LblItem5.Text = "桁数"
        '
        'RdoItem5
        '
        Me.RdoItem5.AutoSize = True
        Me.RdoItem5.Location = New System.Drawing.Point(3, 3)
        Me.RdoItem5.Name = "RdoItem5"
        Me.RdoItem5.Size = New System.Drawing.Size(80, 19)
        Me.RdoItem5.TabIndex = 0
        Me.RdoItem5.TabStop = True
        Me.RdoItem5.Text = "(未設定)"
        Me.RdoItem5.UseVisualStyleBackColor = True
        '
        'PnlItem6
        '
        Me.PnlItem6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlItem6.Controls.Add(Me.BtnItem6)
        Me.PnlItem6.Controls.Add(Me.TxtItem6)
        Me.PnlItem6.Controls.Add(Me.LblItem6)
        Me.PnlItem6.Controls.Add(Me.RdoItem6)
        Me.PnlItem6.Location = New System.Drawing.Point(695, 203)
        Me.PnlItem6.Name = "PnlItem6"
        Me.PnlItem6.Size = New System.Drawing.Size(130, 90)
        Me.PnlItem6.TabIndex = 6
        '
        'BtnItem6
        '
        Me.BtnItem6.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem6.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem6.BackFocusImage = Nothing
        Me.BtnItem6.DisenabledImage = Nothing
        Me.BtnItem6.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem6.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem6.ForeColor = System.Drawing.Color.White
        Me.BtnItem6.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnItem6.IsInvertView = False
        Me.BtnItem6.Location = New System.Drawing.Point(45, 62)
        Me.BtnItem6.Name = "BtnItem6"
        Me.BtnItem6.PaintFocusFrame = True
        Me.BtnItem6.Size = New System.Drawing.Size(60, 23)
        Me.BtnItem6.TabIndex = 2
        Me.BtnItem6.Text = "削除"
        Me.BtnItem6.UseKeyFocusArrow = False
        Me.BtnItem6.UseKeyFocusEnter = False
        Me.BtnItem6.UseKeyFocusTab = True
        Me.BtnItem6.UseVisualStyleBackColor = False
        '
        'TxtItem6
        '
        Me.TxtItem6.BackColor = System.Drawing.Color.White
        Me.TxtItem6.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtItem6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtItem6.FocusAllSelect = False
        Me.TxtItem6.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtItem6.ForeColor = System.Drawing.Color.Black
        Me.TxtItem6.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtItem6.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem6.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem6.Location = New System.Drawing.Point(55, 28)
        Me.TxtItem6.MaxLength = 2
        Me.TxtItem6.Name = "TxtItem6"
        Me.TxtItem6.NeedValue = False
        Me.TxtItem6.PermitChars = "0123456789"
        Me.TxtItem6.Size = New System.Drawing.Size(50, 25)
        Me.TxtItem6.StopEnterBeep = False
        Me.TxtItem6.TabIndex = 1
        Me.TxtItem6.Text = "02"
        Me.TxtItem6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtItem6.UseKeyFocusEnter = False
        Me.TxtItem6.UseKeyFocusTab = True
        Me.TxtItem6.UseReadOnlyColor = True
        '
        'LblItem6
        '
        Me.LblItem6.AutoSize = True
        Me.LblItem6.Location = New System.Drawing.Point(12, 33)
        Me.LblItem6.Name = "LblItem6"
        Me.LblItem6.Size = New System.Drawing.Size(37, 15)
        Me.LblItem6.TabIndex = 13
        Me.LblItem6.Text = "桁数"
        '
        'RdoItem6
        '
        Me.RdoItem6.AutoSize = True
        Me.RdoItem6.Location = New System.Drawing.Point(3, 3)
        Me.RdoItem6.Name = "RdoItem6"
        Me.RdoItem6.Size = New System.Drawing.Size(80, 19)
        Me.RdoItem6.TabIndex = 0
        Me.RdoItem6.TabStop = True
        Me.RdoItem6.Text = "(未設定)"
        Me.RdoItem6.UseVisualStyleBackColor = True
        '
        'BtnSet
        '
        Me.BtnSet.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSet.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSet.BackFocusImage = Nothing
        Me.BtnSet.DisenabledImage = Nothing
        Me.BtnSet.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSet.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSet.ForeColor = System.Drawing.Color.White
        Me.BtnSet.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnSet.Image = CType(resources.GetObject("BtnSet.Image"), System.Drawing.Image)
        Me.BtnSet.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnSet.IsInvertView = False
        Me.BtnSet.Location = New System.Drawing.Point(12, 333)
        Me.BtnSet.Name = "BtnSet"
        Me.BtnSet.PaintFocusFrame = True
        Me.BtnSet.Size = New System.Drawing.Size(105, 45)
        Me.BtnSet.TabIndex = 8
        Me.BtnSet.Text = "登録"
        Me.BtnSet.UseKeyFocusArrow = False
        Me.BtnSet.UseKeyFocusEnter = False
        Me.BtnSet.UseKeyFocusTab = True
        Me.BtnSet.UseVisualStyleBackColor = False
        '
        'BtnClose
        '
        Me.BtnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnClose.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnClose.BackFocusImage = Nothing
        Me.BtnClose.DisenabledImage = Nothing
        Me.BtnClose.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnClose.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnClose.ForeColor = System.Drawing.Color.White
        Me.BtnClose.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnClose.Image = CType(resources.GetObject("BtnClose.Image"), System.Drawing.Image)
        Me.BtnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClose.IsInvertView = False
        Me.BtnClose.Location = New System.Drawing.Point(860, 333)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.PaintFocusFrame = True
        Me.BtnClose.Size = New System.Drawing.Size(105, 45)
        Me.BtnClose.TabIndex = 9
        Me.BtnClose.Text = "閉じる"
        Me.BtnClose.UseKeyFocusArrow = False
        Me.BtnClose.UseKeyFocusEnter = False
        Me.BtnClose.UseKeyFocusTab = True
        Me.BtnClose.UseVisualStyleBackColor = False
        '
        'LblHSum1
        '
        Me.LblHSum1.AutoSize = True
        Me.LblHSum1.Location = New System.Drawing.Point(838, 157)
        Me.LblHSum1.Name = "LblHSum1"
        Me.LblHSum1.Size = New System.Drawing.Size(37, 15)
        Me.LblHSum1.TabIndex = 9
        Me.LblHSum1.Text = "合計"
        '
        'LblHSum2
        '
        Me.LblHSum2.AutoSize = True
        Me.LblHSum2.Location = New System.Drawing.Point(935, 157)
        Me.LblHSum2.Name = "LblHSum2"
        Me.LblHSum2.Size = New System.Drawing.Size(22, 15)
        Me.LblHSum2.TabIndex = 10
        Me.LblHSum2.Text = "桁"
        '
        'LblSum
        '
        Me.LblSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblSum.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblSum.Location = New System.Drawing.Point(881, 151)
        Me.LblSum.Name = "LblSum"
        Me.LblSum.Size = New System.Drawing.Size(50, 25)
        Me.LblSum.TabIndex = 11
        Me.LblSum.Text = "00"
        Me.LblSum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PnlItem7
        '
        Me.PnlItem7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlItem7.Controls.Add(Me.BtnItem7)
        Me.PnlItem7.Controls.Add(Me.TxtItem7)
        Me.PnlItem7.Controls.Add(Me.LblItem7)
        Me.PnlItem7.Controls.Add(Me.RdoItem7)
        Me.PnlItem7.Location = New System.Drawing.Point(831, 203)
        Me.PnlItem7.Name = "PnlItem7"
        Me.PnlItem7.Size = New System.Drawing.Size(130, 90)
        Me.PnlItem7.TabIndex = 7
        '
        'BtnItem7
        '
        Me.BtnItem7.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem7.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnItem7.BackFocusImage = Nothing
        Me.BtnItem7.DisenabledImage = Nothing
        Me.BtnItem7.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem7.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnItem7.ForeColor = System.Drawing.Color.White
        Me.BtnItem7.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnItem7.IsInvertView = False
        Me.BtnItem7.Location = New System.Drawing.Point(45, 62)
        Me.BtnItem7.Name = "BtnItem7"
        Me.BtnItem7.PaintFocusFrame = True
        Me.BtnItem7.Size = New System.Drawing.Size(60, 23)
        Me.BtnItem7.TabIndex = 2
        Me.BtnItem7.Text = "削除"
        Me.BtnItem7.UseKeyFocusArrow = False
        Me.BtnItem7.UseKeyFocusEnter = False
        Me.BtnItem7.UseKeyFocusTab = True
        Me.BtnItem7.UseVisualStyleBackColor = False
        '
        'TxtItem7
        '
        Me.TxtItem7.BackColor = System.Drawing.Color.White
        Me.TxtItem7.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtItem7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtItem7.FocusAllSelect = False
        Me.TxtItem7.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtItem7.ForeColor = System.Drawing.Color.Black
        Me.TxtItem7.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtItem7.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem7.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtItem7.Location = New System.Drawing.Point(55, 28)
        Me.TxtItem7.MaxLength = 2
        Me.TxtItem7.Name = "TxtItem7"
        Me.TxtItem7.NeedValue = False
        Me.TxtItem7.PermitChars = "0123456789"
        Me.TxtItem7.Size = New System.Drawing.Size(50, 25)
        Me.TxtItem7.StopEnterBeep = False
        Me.TxtItem7.TabIndex = 1
        Me.TxtItem7.Text = "02"
        Me.TxtItem7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtItem7.UseKeyFocusEnter = False
        Me.TxtItem7.UseKeyFocusTab = True
        Me.TxtItem7.UseReadOnlyColor = True
        '
        'LblItem7
        '
        Me.LblItem7.AutoSize = True
        Me.LblItem7.Location = New System.Drawing.Point(12, 33)
        Me.LblItem7.Name = "LblItem7"
        Me.LblItem7.Size = New System.Drawing.Size(37, 15)
        Me.LblItem7.TabIndex = 13
        Me.LblItem7.Text = "桁数"
        '
        'RdoItem7
        '
        Me.RdoItem7.AutoSize = True
        Me.RdoItem7.Location = New System.Drawing.Point(3, 3)
        Me.RdoItem7.Name = "RdoItem7"
        Me.RdoItem7.Size = New System.Drawing.Size(80, 19)
        Me.RdoItem7.TabIndex = 0
        Me.RdoItem7.TabStop = True
        Me.RdoItem7.Text = "(未設定)"
        Me.RdoItem7.UseVisualStyleBackColor = True
        '
        'PnlIrregular
        '
        Me.PnlIrregular.Controls.Add(Me.TxtIrregular)
        Me.PnlIrregular.Controls.Add(Me.Label1)
        Me.PnlIrregular.Location = New System.Drawing.Point(860, 52)
        Me.PnlIrregular.Name = "PnlIrregular"
        Me.PnlIrregular.Size = New System.Drawing.Size(101, 32)
        Me.PnlIrregular.TabIndex = 12
        Me.PnlIrregular.Visible = False
        '
        'TxtIrregular
        '
        Me.TxtIrregular.BackColor = System.Drawing.Color.White
        Me.TxtIrregular.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtIrregular.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtIrregular.FocusAllSelect = False
        Me.TxtIrregular.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtIrregular.ForeColor = System.Drawing.Color.Black
        Me.TxtIrregular.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtIrregular.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtIrregular.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtIrregular.Location = New System.Drawing.Point(47, 3)
        Me.TxtIrregular.MaxLength = 2
        Me.TxtIrregular.Name = "TxtIrregular"
        Me.TxtIrregular.NeedValue = False
        Me.TxtIrregular.PermitChars = "0123456789"
        Me.TxtIrregular.Size = New System.Drawing.Size(50, 25)
        Me.TxtIrregular.StopEnterBeep = False
        Me.TxtIrregular.TabIndex = 0
        Me.TxtIrregular.Text = "00"
        Me.TxtIrregular.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtIrregular.UseKeyFocusEnter = False
        Me.TxtIrregular.UseKeyFocusTab = True
        Me.TxtIrregular.UseReadOnlyColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 15)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "桁数"
        '
        'バーコード設定
        '
        Me.ClientSize = New System.Drawing.Size(977, 390)
        Me.Controls.Add(Me.PnlIrregular)
        Me.Controls.Add(Me.PnlItem7)
        Me.Controls.Add(Me.LblSum)
        Me.Controls.Add(Me.LblHSum2)
        Me.Controls.Add(Me.LblHSum1)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnSet)
        Me.Controls.Add(Me.PnlItem6)
        Me.Controls.Add(Me.PnlItem5)
        Me.Controls.Add(Me.PnlItem4)
        Me.Controls.Add(Me.PnlItem3)
        Me.Controls.Add(Me.PnlItem2)
        Me.Controls.Add(Me.PnlItem1)
        Me.Controls.Add(Me.ChkIrregular)
        Me.Controls.Add(Me.LstItem)
        Me.Controls.Add(Me.LblItemName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "バーコード設定"
        Me.Text = "バーコード設定"
        Me.PnlItem1.ResumeLayout(False)
        Me.PnlItem1.PerformLayout()
        Me.PnlItem2.ResumeLayout(False)
        Me.PnlItem2.PerformLayout()
        Me.PnlItem3.ResumeLayout(False)
        Me.PnlItem3.PerformLayout()
        Me.PnlItem4.ResumeLayout(False)
        Me.PnlItem4.PerformLayout()
        Me.PnlItem5.ResumeLayout(False)
        Me.PnlItem5.PerformLayout()
        Me.PnlItem6.ResumeLayout(False)
        Me.PnlItem6.PerformLayout()
        Me.PnlItem7.ResumeLayout(False)
        Me.PnlItem7.PerformLayout()
        Me.PnlIrregular.ResumeLayout(False)
        Me.PnlIrregular.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblItemName As System.Windows.Forms.Label
    Friend WithEvents LstItem As Mirenia.ControlBasisListbox
    Friend WithEvents ChkIrregular As System.Windows.Forms.CheckBox
    Friend WithEvents PnlItem1 As System.Windows.Forms.Panel
    Friend WithEvents BtnItem1 As Mirenia.ControlBasisButton
    Friend WithEvents TxtItem1 As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents LblItem1 As System.Windows.Forms.Label
    Friend WithEvents RdoItem1 As System.Windows.Forms.RadioButton
    Friend WithEvents PnlItem2 As System.Windows.Forms.Panel
    Friend WithEvents BtnItem2 As Mirenia.ControlBasisButton
    Friend WithEvents TxtItem2 As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents LblItem2 As System.Windows.Forms.Label
    Friend WithEvents RdoItem2 As System.Windows.Forms.RadioButton
    Friend WithEvents PnlItem3 As System.Windows.Forms.Panel
    Friend WithEvents BtnItem3 As Mirenia.ControlBasisButton
    Friend WithEvents TxtItem3 As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents LblItem3 As System.Windows.Forms.Label
    Friend WithEvents RdoItem3 As System.Windows.Forms.RadioButton
    Friend WithEvents PnlItem4 As System.Windows.Forms.Panel
    Friend WithEvents BtnItem4 As Mirenia.ControlBasisButton
    Friend WithEvents TxtItem4 As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents LblItem4 As System.Windows.Forms.Label
    Friend WithEvents RdoItem4 As System.Windows.Forms.RadioButton
    Friend WithEvents PnlItem5 As System.Windows.Forms.Panel
    Friend WithEvents BtnItem5 As Mirenia.ControlBasisButton
    Friend WithEvents TxtItem5 As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents LblItem5 As System.Windows.Forms.Label
    Friend WithEvents RdoItem5 As System.Windows.Forms.RadioButton
    Friend WithEvents PnlItem6 As System.Windows.Forms.Panel
    Friend WithEvents BtnItem6 As Mirenia.ControlBasisButton
    Friend WithEvents TxtItem6 As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents LblItem6 As System.Windows.Forms.Label
    Friend WithEvents RdoItem6 As System.Windows.Forms.RadioButton
    Friend WithEvents BtnSet As Mirenia.ControlBasisButton
    Friend WithEvents BtnClose As Mirenia.ControlBasisButton
    Friend WithEvents LblHSum1 As System.Windows.Forms.Label
    Friend WithEvents LblHSum2 As System.Windows.Forms.Label
    Friend WithEvents LblSum As System.Windows.Forms.Label
    Friend WithEvents PnlItem7 As System.Windows.Forms.Panel
    Friend WithEvents BtnItem7 As Mirenia.ControlBasisButton
    Friend WithEvents TxtItem7 As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents LblItem7 As System.Windows.Forms.Label
    Friend WithEvents RdoItem7 As System.Windows.Forms.RadioButton
    Friend WithEvents PnlIrregular As System.Windows.Forms.Panel
    Friend WithEvents TxtIrregular As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
