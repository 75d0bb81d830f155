Partial Class 署名簿帳票
    Inherits 帳票_Basis
#Region "Windows フォーム デザイナの生成コード "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(署名簿帳票))
        Me.Command1 = New Mirenia.ControlBasisButton
        Me._Command2_1 = New Mirenia.ControlBasisButton
        Me._Command2_0 = New Mirenia.ControlBasisButton
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me._i_day_1 = New Mirenia.ControlBasisTextboxDate
        Me._i_day_0 = New Mirenia.ControlBasisTextboxDate
        Me._opt_day_2 = New System.Windows.Forms.RadioButton
        Me._opt_day_1 = New System.Windows.Forms.RadioButton
        Me._opt_day_0 = New System.Windows.Forms.RadioButton
        Me._Image1_1 = New System.Windows.Forms.PictureBox
        Me._Label1_1 = New System.Windows.Forms.Label
        Me._Label2_0 = New System.Windows.Forms.Label
        Me._Image2_0 = New System.Windows.Forms.PictureBox
        Me._Frame3_1 = New System.Windows.Forms.GroupBox
        Me.chk_Yuko = New System.Windows.Forms.CheckBox
        Me._chkTaisho_19 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_18 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_17 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_16 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_15 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_14 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_13 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_12 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_11 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_10 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_9 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_6 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_0 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_1 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_2 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_3 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_4 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_5 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_7 = New System.Windows.Forms.CheckBox
        Me._chkTaisho_8 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.SaveDlg = New System.Windows.Forms.SaveFileDialog
        Me._Command2_2 = New Mirenia.ControlBasisButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkPartDay = New System.Windows.Forms.CheckBox
        Me.rdoOrder3 = New System.Windows.Forms.RadioButton
        Me.rdoOrder2 = New System.Windows.Forms.RadioButton
        Me.rdoOrder1 = New System.Windows.Forms.RadioButton
        Me.Frame2.SuspendLayout()
        CType(Me._Image1_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Image2_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Frame3_1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Command1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Command1.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Command1.BackFocusImage = Nothing
        Me.Command1.DisenabledImage = Nothing
        Me.Command1.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command1.ForeColor = System.Drawing.Color.White
        Me.Command1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.IsInvertView = False
        Me.Command1.Location = New System.Drawing.Point(567, 510)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.PaintFocusFrame = True
        Me.Command1.Size = New System.Drawing.Size(80, 90)
        Me.Command1.TabIndex = 33
        Me.Command1.Text = "閉じる"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseKeyFocusArrow = False
        Me.Command1.UseKeyFocusEnter = False
        Me.Command1.UseKeyFocusTab = True
        Me.Command1.UseVisualStyleBackColor = False
        '
        '_Command2_1
        '
        Me._Command2_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Command2_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me._Command2_1.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me._Command2_1.BackFocusImage = Nothing
        Me._Command2_1.DisenabledImage = Nothing
        Me._Command2_1.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_1.ForeColor = System.Drawing.Color.White
        Me._Command2_1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me._Command2_1.Image = CType(resources.GetObject("_Command2_1.Image"), System.Drawing.Image)
        Me._Command2_1.IsInvertView = False
        Me._Command2_1.Location = New System.Drawing.Point(381, 510)
        Me._Command2_1.Margin = New System.Windows.Forms.Padding(4)
        Me._Command2_1.Name = "_Command2_1"
        Me._Command2_1.PaintFocusFrame = True
        Me._Command2_1.Size = New System.Drawing.Size(90, 90)
        Me._Command2_1.TabIndex = 31
        Me._Command2_1.Text = "プレビュー"
        Me._Command2_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._Command2_1.UseKeyFocusArrow = False
        Me._Command2_1.UseKeyFocusEnter = False
        Me._Command2_1.UseKeyFocusTab = True
        Me._Command2_1.UseVisualStyleBackColor = False
        '
        '_Command2_0
        '
        Me._Command2_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Command2_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me._Command2_0.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me._Command2_0.BackFocusImage = Nothing
        Me._Command2_0.DisenabledImage = Nothing
        Me._Command2_0.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_0.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_0.ForeColor = System.Drawing.Color.White
        Me._Command2_0.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me._Command2_0.Image = CType(resources.GetObject("_Command2_0.Image"), System.Drawing.Image)
        Me._Command2_0.IsInvertView = False
        Me._Command2_0.Location = New System.Drawing.Point(288, 510)
        Me._Command2_0.Margin = New System.Windows.Forms.Padding(4)
        Me._Command2_0.Name = "_Command2_0"
        Me._Command2_0.PaintFocusFrame = True
        Me._Command2_0.Size = New System.Drawing.Size(90, 90)
        Me._Command2_0.TabIndex = 30
        Me._Command2_0.Text = "印刷開始"
        Me._Command2_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._Command2_0.UseKeyFocusArrow = False
        Me._Command2_0.UseKeyFocusEnter = False
        Me._Command2_0.UseKeyFocusTab = True
        Me._Command2_0.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Frame2.Controls.Add(Me._i_day_1)
        Me.Frame2.Controls.Add(Me._i_day_0)
        Me.Frame2.Controls.Add(Me._opt_day_2)
        Me.Frame2.Controls.Add(Me._opt_day_1)
        Me.Frame2.Controls.Add(Me._opt_day_0)
        Me.Frame2.Controls.Add(Me._Image1_1)
        Me.Frame2.Controls.Add(Me._Label1_1)
        Me.Frame2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(8, 8)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(642, 81)
        Me.Frame2.TabIndex = 56
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "受付日(署名日）"
        '
        '_i_day_1
        '
        Me._i_day_1.BackColor = System.Drawing.Color.White
        Me._i_day_1.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(209, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._i_day_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._i_day_1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me._i_day_1.FocusAllSelect = False
        Me._i_day_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._i_day_1.ForeColor = System.Drawing.Color.Black
        Me._i_day_1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(125, Byte), Integer))
        Me._i_day_1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me._i_day_1.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me._i_day_1.Location = New System.Drawing.Point(310, 35)
        Me._i_day_1.Margin = New System.Windows.Forms.Padding(4)
        Me._i_day_1.MaxLength = 9
        Me._i_day_1.Name = "_i_day_1"
        Me._i_day_1.NeedValue = False
        Me._i_day_1.PermitChars = ""
        Me._i_day_1.Size = New System.Drawing.Size(200, 28)
        Me._i_day_1.StopEnterBeep = False
        Me._i_day_1.TabIndex = 2
        Me._i_day_1.UseFitFont = False
        Me._i_day_1.UseKeyFocusEnter = False
        Me._i_day_1.UseKeyFocusTab = True
        Me._i_day_1.UseReadOnlyColor = True
        '
        '_i_day_0
        '
        Me._i_day_0.BackColor = System.Drawing.Color.White
        Me._i_day_0.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(209, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(240, Byte), Integer))
        Me._i_day_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._i_day_0.Cursor = System.Windows.Forms.Cursors.Arrow
        Me._i_day_0.FocusAllSelect = False
        Me._i_day_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._i_day_0.ForeColor = System.Drawing.Color.Black
        Me._i_day_0.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(125, Byte), Integer))
        Me._i_day_0.ImeMode = System.Windows.Forms.ImeMode.Off
        Me._i_day_0.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me._i_day_0.Location = New System.Drawing.Point(71, 35)
        Me._i_day_0.Margin = New System.Windows.Forms.Padding(4)
        Me._i_day_0.MaxLength = 9
        Me._i_day_0.Name = "_i_day_0"
        Me._i_day_0.NeedValue = False
        Me._i_day_0.PermitChars = ""
        Me._i_day_0.Size = New System.Drawing.Size(200, 28)
        Me._i_day_0.StopEnterBeep = False
        Me._i_day_0.TabIndex = 1
        Me._i_day_0.UseFitFont = False
        Me._i_day_0.UseKeyFocusEnter = False
        Me._i_day_0.UseKeyFocusTab = True
        Me._i_day_0.UseReadOnlyColor = True
        '
        '_opt_day_2
        '
        Me._opt_day_2.BackColor = System.Drawing.Color.WhiteSmoke
        Me._opt_day_2.Checked = True
        Me._opt_day_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_day_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._opt_day_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_day_2.Location = New System.Drawing.Point(525, 55)
        Me._opt_day_2.Margin = New System.Windows.Forms.Padding(4)
        Me._opt_day_2.Name = "_opt_day_2"
        Me._opt_day_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_day_2.Size = New System.Drawing.Size(107, 20)
        Me._opt_day_2.TabIndex = 5
        Me._opt_day_2.TabStop = True
        Me._opt_day_2.Text = "日付指定無し"
        Me._opt_day_2.UseVisualStyleBackColor = False
        '
        '_opt_day_1
        '
        Me._opt_day_1.BackColor = System.Drawing.Color.WhiteSmoke
        Me._opt_day_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_day_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._opt_day_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_day_1.Location = New System.Drawing.Point(525, 35)
        Me._opt_day_1.Margin = New System.Windows.Forms.Padding(4)
        Me._opt_day_1.Name = "_opt_day_1"
        Me._opt_day_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_day_1.Size = New System.Drawing.Size(107, 20)
        Me._opt_day_1.TabIndex = 4
        Me._opt_day_1.Text = "署名日"
        Me._opt_day_1.UseVisualStyleBackColor = False
        '
        '_opt_day_0
        '
        Me._opt_day_0.BackColor = System.Drawing.Color.WhiteSmoke
        Me._opt_day_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_day_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._opt_day_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_day_0.Location = New System.Drawing.Point(525, 15)
        Me._opt_day_0.Margin = New System.Windows.Forms.Padding(4)
        Me._opt_day_0.Name = "_opt_day_0"
        Me._opt_day_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_day_0.Size = New System.Drawing.Size(107, 20)
        Me._opt_day_0.TabIndex = 3
        Me._opt_day_0.Text = "受付日"
        Me._opt_day_0.UseVisualStyleBackColor = False
        '
        '_Image1_1
        '
        Me._Image1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Image1_1.Image = CType(resources.GetObject("_Image1_1.Image"), System.Drawing.Image)
        Me._Image1_1.Location = New System.Drawing.Point(11, 25)
        Me._Image1_1.Margin = New System.Windows.Forms.Padding(4)
        Me._Image1_1.Name = "_Image1_1"
        Me._Image1_1.Size = New System.Drawing.Size(43, 40)
        Me._Image1_1.TabIndex = 30
        Me._Image1_1.TabStop = False
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.Color.WhiteSmoke
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Location = New System.Drawing.Point(279, 45)
        Me._Label1_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(27, 21)
        Me._Label1_1.TabIndex = 17
        Me._Label1_1.Text = "～"
        '
        '_Label2_0
        '
        Me._Label2_0.BackColor = System.Drawing.Color.WhiteSmoke
        Me._Label2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Label2_0.ForeColor = System.Drawing.Color.Black
        Me._Label2_0.Location = New System.Drawing.Point(53, 0)
        Me._Label2_0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label2_0.Name = "_Label2_0"
        Me._Label2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_0.Size = New System.Drawing.Size(71, 26)
        Me._Label2_0.TabIndex = 23
        Me._Label2_0.Text = "照合事由"
        '
        '_Image2_0
        '
        Me._Image2_0.Image = CType(resources.GetObject("_Image2_0.Image"), System.Drawing.Image)
        Me._Image2_0.Location = New System.Drawing.Point(0, 0)
        Me._Image2_0.Margin = New System.Windows.Forms.Padding(4)
        Me._Image2_0.Name = "_Image2_0"
        Me._Image2_0.Size = New System.Drawing.Size(43, 40)
        Me._Image2_0.TabIndex = 45
        Me._Image2_0.TabStop = False
        '
        '_Frame3_1
        '
        Me._Frame3_1.BackColor = System.Drawing.Color.WhiteSmoke
        Me._Frame3_1.Controls.Add(Me.chk_Yuko)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_19)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_18)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_17)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_16)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_15)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_14)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_13)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_12)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_11)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_10)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_9)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_6)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_0)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_1)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_2)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_3)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_4)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_5)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_7)
        Me._Frame3_1.Controls.Add(Me._chkTaisho_8)
        Me._Frame3_1.Controls.Add(Me._Label2_0)
        Me._Frame3_1.Controls.Add(Me._Image2_0)
        Me._Frame3_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Frame3_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Frame3_1.Location = New System.Drawing.Point(8, 96)
        Me._Frame3_1.Margin = New System.Windows.Forms.Padding(4)
        Me._Frame3_1.Name = "_Frame3_1"
        Me._Frame3_1.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame3_1.Size = New System.Drawing.Size(642, 307)
        Me._Frame3_1.TabIndex = 57
        Me._Frame3_1.TabStop = False
        '
        'chk_Yuko
        '
        Me.chk_Yuko.BackColor = System.Drawing.Color.WhiteSmoke
        Me.chk_Yuko.Cursor = System.Windows.Forms.Cursors.Default
        Me.chk_Yuko.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_Yuko.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chk_Yuko.ForeColor = System.Drawing.Color.Blue
        Me.chk_Yuko.Location = New System.Drawing.Point(320, 19)
        Me.chk_Yuko.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_Yuko.Name = "chk_Yuko"
        Me.chk_Yuko.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chk_Yuko.Size = New System.Drawing.Size(164, 21)
        Me.chk_Yuko.TabIndex = 46
        Me.chk_Yuko.Text = "有効署名のみ"
        Me.chk_Yuko.UseVisualStyleBackColor = False
        '
        '_chkTaisho_19
        '
        Me._chkTaisho_19.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_19.Checked = True
        Me._chkTaisho_19.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_19.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_19.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_19.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_19.Location = New System.Drawing.Point(320, 272)
        Me._chkTaisho_19.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_19.Name = "_chkTaisho_19"
        Me._chkTaisho_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_19.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_19.TabIndex = 25
        Me._chkTaisho_19.Text = "　　"
        Me._chkTaisho_19.UseVisualStyleBackColor = False
        '
        '_chkTaisho_18
        '
        Me._chkTaisho_18.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_18.Checked = True
        Me._chkTaisho_18.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_18.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_18.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_18.Location = New System.Drawing.Point(320, 247)
        Me._chkTaisho_18.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_18.Name = "_chkTaisho_18"
        Me._chkTaisho_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_18.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_18.TabIndex = 24
        Me._chkTaisho_18.Text = "　　"
        Me._chkTaisho_18.UseVisualStyleBackColor = False
        '
        '_chkTaisho_17
        '
        Me._chkTaisho_17.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_17.Checked = True
        Me._chkTaisho_17.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_17.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_17.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_17.Location = New System.Drawing.Point(320, 222)
        Me._chkTaisho_17.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_17.Name = "_chkTaisho_17"
        Me._chkTaisho_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_17.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_17.TabIndex = 23
        Me._chkTaisho_17.Text = "　　"
        Me._chkTaisho_17.UseVisualStyleBackColor = False
        '
        '_chkTaisho_16
        '
        Me._chkTaisho_16.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_16.Checked = True
        Me._chkTaisho_16.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_16.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_16.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_16.Location = New System.Drawing.Point(320, 197)
        Me._chkTaisho_16.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_16.Name = "_chkTaisho_16"
        Me._chkTaisho_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_16.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_16.TabIndex = 22
        Me._chkTaisho_16.Text = "　　"
        Me._chkTaisho_16.UseVisualStyleBackColor = False
        '
        '_chkTaisho_15
        '
        Me._chkTaisho_15.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_15.Checked = True
        Me._chkTaisho_15.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_15.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_15.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_15.Location = New System.Drawing.Point(320, 172)
        Me._chkTaisho_15.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_15.Name = "_chkTaisho_15"
        Me._chkTaisho_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_15.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_15.TabIndex = 21
        Me._chkTaisho_15.Text = "　　"
        Me._chkTaisho_15.UseVisualStyleBackColor = False
        '
        '_chkTaisho_14
        '
        Me._chkTaisho_14.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_14.Checked = True
        Me._chkTaisho_14.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_14.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_14.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_14.Location = New System.Drawing.Point(320, 145)
        Me._chkTaisho_14.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_14.Name = "_chkTaisho_14"
        Me._chkTaisho_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_14.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_14.TabIndex = 20
        Me._chkTaisho_14.Text = "　　"
        Me._chkTaisho_14.UseVisualStyleBackColor = False
        '
        '_chkTaisho_13
        '
        Me._chkTaisho_13.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_13.Checked = True
        Me._chkTaisho_13.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_13.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_13.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_13.Location = New System.Drawing.Point(320, 120)
        Me._chkTaisho_13.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_13.Name = "_chkTaisho_13"
        Me._chkTaisho_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_13.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_13.TabIndex = 19
        Me._chkTaisho_13.Text = "　　"
        Me._chkTaisho_13.UseVisualStyleBackColor = False
        '
        '_chkTaisho_12
        '
        Me._chkTaisho_12.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_12.Checked = True
        Me._chkTaisho_12.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_12.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_12.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_12.Location = New System.Drawing.Point(320, 95)
        Me._chkTaisho_12.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_12.Name = "_chkTaisho_12"
        Me._chkTaisho_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_12.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_12.TabIndex = 18
        Me._chkTaisho_12.Text = "　　"
        Me._chkTaisho_12.UseVisualStyleBackColor = False
        '
        '_chkTaisho_11
        '
        Me._chkTaisho_11.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_11.Checked = True
        Me._chkTaisho_11.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_11.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_11.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_11.Location = New System.Drawing.Point(320, 70)
        Me._chkTaisho_11.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_11.Name = "_chkTaisho_11"
        Me._chkTaisho_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_11.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_11.TabIndex = 17
        Me._chkTaisho_11.Text = "　　"
        Me._chkTaisho_11.UseVisualStyleBackColor = False
        '
        '_chkTaisho_10
        '
        Me._chkTaisho_10.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_10.Checked = True
        Me._chkTaisho_10.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_10.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_10.Location = New System.Drawing.Point(320, 43)
        Me._chkTaisho_10.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_10.Name = "_chkTaisho_10"
        Me._chkTaisho_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_10.Size = New System.Drawing.Size(290, 25)
        Me._chkTaisho_10.TabIndex = 16
        Me._chkTaisho_10.Text = "　　"
        Me._chkTaisho_10.UseVisualStyleBackColor = False
        '
        '_chkTaisho_9
        '
        Me._chkTaisho_9.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_9.Checked = True
        Me._chkTaisho_9.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_9.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_9.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_9.Location = New System.Drawing.Point(16, 270)
        Me._chkTaisho_9.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_9.Name = "_chkTaisho_9"
        Me._chkTaisho_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_9.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_9.TabIndex = 15
        Me._chkTaisho_9.Text = "　　"
        Me._chkTaisho_9.UseVisualStyleBackColor = False
        '
        '_chkTaisho_6
        '
        Me._chkTaisho_6.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_6.Checked = True
        Me._chkTaisho_6.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_6.Location = New System.Drawing.Point(16, 195)
        Me._chkTaisho_6.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_6.Name = "_chkTaisho_6"
        Me._chkTaisho_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_6.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_6.TabIndex = 12
        Me._chkTaisho_6.Text = "　　"
        Me._chkTaisho_6.UseVisualStyleBackColor = False
        '
        '_chkTaisho_0
        '
        Me._chkTaisho_0.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_0.Checked = True
        Me._chkTaisho_0.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_0.Location = New System.Drawing.Point(16, 45)
        Me._chkTaisho_0.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_0.Name = "_chkTaisho_0"
        Me._chkTaisho_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_0.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_0.TabIndex = 6
        Me._chkTaisho_0.Text = "　　"
        Me._chkTaisho_0.UseVisualStyleBackColor = False
        '
        '_chkTaisho_1
        '
        Me._chkTaisho_1.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_1.Checked = True
        Me._chkTaisho_1.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_1.Location = New System.Drawing.Point(16, 70)
        Me._chkTaisho_1.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_1.Name = "_chkTaisho_1"
        Me._chkTaisho_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_1.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_1.TabIndex = 7
        Me._chkTaisho_1.Text = "　　"
        Me._chkTaisho_1.UseVisualStyleBackColor = False
        '
        '_chkTaisho_2
        '
        Me._chkTaisho_2.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_2.Checked = True
        Me._chkTaisho_2.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_2.Location = New System.Drawing.Point(16, 95)
        Me._chkTaisho_2.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_2.Name = "_chkTaisho_2"
        Me._chkTaisho_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_2.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_2.TabIndex = 8
        Me._chkTaisho_2.Text = "　　"
        Me._chkTaisho_2.UseVisualStyleBackColor = False
        '
        '_chkTaisho_3
        '
        Me._chkTaisho_3.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_3.Checked = True
        Me._chkTaisho_3.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_3.Location = New System.Drawing.Point(16, 120)
        Me._chkTaisho_3.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_3.Name = "_chkTaisho_3"
        Me._chkTaisho_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_3.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_3.TabIndex = 9
        Me._chkTaisho_3.Text = "　　"
        Me._chkTaisho_3.UseVisualStyleBackColor = False
        '
        '_chkTaisho_4
        '
        Me._chkTaisho_4.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_4.Checked = True
        Me._chkTaisho_4.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_4.Location = New System.Drawing.Point(16, 145)
        Me._chkTaisho_4.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_4.Name = "_chkTaisho_4"
        Me._chkTaisho_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_4.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_4.TabIndex = 10
        Me._chkTaisho_4.Text = "　　"
        Me._chkTaisho_4.UseVisualStyleBackColor = False
        '
        '_chkTaisho_5
        '
        Me._chkTaisho_5.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_5.Checked = True
        Me._chkTaisho_5.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_5.Location = New System.Drawing.Point(16, 170)
        Me._chkTaisho_5.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_5.Name = "_chkTaisho_5"
        Me._chkTaisho_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_5.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_5.TabIndex = 11
        Me._chkTaisho_5.Text = "　　"
        Me._chkTaisho_5.UseVisualStyleBackColor = False
        '
        '_chkTaisho_7
        '
        Me._chkTaisho_7.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_7.Checked = True
        Me._chkTaisho_7.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_7.Location = New System.Drawing.Point(16, 220)
        Me._chkTaisho_7.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_7.Name = "_chkTaisho_7"
        Me._chkTaisho_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_7.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_7.TabIndex = 13
        Me._chkTaisho_7.Text = "　　"
        Me._chkTaisho_7.UseVisualStyleBackColor = False
        '
        '_chkTaisho_8
        '
        Me._chkTaisho_8.BackColor = System.Drawing.Color.WhiteSmoke
        Me._chkTaisho_8.Checked = True
        Me._chkTaisho_8.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkTaisho_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTaisho_8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkTaisho_8.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chkTaisho_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkTaisho_8.Location = New System.Drawing.Point(16, 245)
        Me._chkTaisho_8.Margin = New System.Windows.Forms.Padding(4)
        Me._chkTaisho_8.Name = "_chkTaisho_8"
        Me._chkTaisho_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTaisho_8.Size = New System.Drawing.Size(290, 21)
        Me._chkTaisho_8.TabIndex = 14
        Me._chkTaisho_8.Text = "　　"
        Me._chkTaisho_8.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GroupBox1.Controls.Add(Me.RadioButton5)
        Me.GroupBox1.Controls.Add(Me.RadioButton4)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(8, 416)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(271, 184)
        Me.GroupBox1.TabIndex = 57
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "帳票種別"
        '
        'RadioButton5
        '
        Me.RadioButton5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RadioButton5.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton5.Location = New System.Drawing.Point(28, 130)
        Me.RadioButton5.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton5.Size = New System.Drawing.Size(190, 20)
        Me.RadioButton5.TabIndex = 30
        Me.RadioButton5.Text = "メモ登録者一覧"
        Me.RadioButton5.UseVisualStyleBackColor = False
        '
        'RadioButton4
        '
        Me.RadioButton4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RadioButton4.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton4.Location = New System.Drawing.Point(28, 102)
        Me.RadioButton4.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton4.Size = New System.Drawing.Size(190, 20)
        Me.RadioButton4.TabIndex = 29
        Me.RadioButton4.Text = "簿冊別署名数内訳"
        Me.RadioButton4.UseVisualStyleBackColor = False
        '
        'RadioButton1
        '
        Me.RadioButton1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RadioButton1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton1.Location = New System.Drawing.Point(28, 74)
        Me.RadioButton1.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton1.Size = New System.Drawing.Size(107, 20)
        Me.RadioButton1.TabIndex = 28
        Me.RadioButton1.Text = "無効一覧"
        Me.RadioButton1.UseVisualStyleBackColor = False
        '
        'RadioButton2
        '
        Me.RadioButton2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RadioButton2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton2.Location = New System.Drawing.Point(28, 49)
        Me.RadioButton2.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton2.Size = New System.Drawing.Size(171, 20)
        Me.RadioButton2.TabIndex = 27
        Me.RadioButton2.Text = "事由別一覧"
        Me.RadioButton2.UseVisualStyleBackColor = False
        '
        'RadioButton3
        '
        Me.RadioButton3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton3.Location = New System.Drawing.Point(28, 24)
        Me.RadioButton3.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton3.Size = New System.Drawing.Size(151, 20)
        Me.RadioButton3.TabIndex = 26
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "審査結果内訳表"
        Me.RadioButton3.UseVisualStyleBackColor = False
        '
        '_Command2_2
        '
        Me._Command2_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Command2_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me._Command2_2.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me._Command2_2.BackFocusImage = Nothing
        Me._Command2_2.DisenabledImage = Nothing
        Me._Command2_2.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_2.ForeColor = System.Drawing.Color.White
        Me._Command2_2.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me._Command2_2.Image = CType(resources.GetObject("_Command2_2.Image"), System.Drawing.Image)
        Me._Command2_2.IsInvertView = False
        Me._Command2_2.Location = New System.Drawing.Point(474, 510)
        Me._Command2_2.Margin = New System.Windows.Forms.Padding(4)
        Me._Command2_2.Name = "_Command2_2"
        Me._Command2_2.PaintFocusFrame = True
        Me._Command2_2.Size = New System.Drawing.Size(90, 90)
        Me._Command2_2.TabIndex = 32
        Me._Command2_2.Text = "ﾌｧｲﾙ保存"
        Me._Command2_2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._Command2_2.UseKeyFocusArrow = False
        Me._Command2_2.UseKeyFocusEnter = False
        Me._Command2_2.UseKeyFocusTab = True
        Me._Command2_2.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkPartDay)
        Me.GroupBox2.Controls.Add(Me.rdoOrder3)
        Me.GroupBox2.Controls.Add(Me.rdoOrder2)
        Me.GroupBox2.Controls.Add(Me.rdoOrder1)
        Me.GroupBox2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(292, 416)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(358, 87)
        Me.GroupBox2.TabIndex = 58
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "順列"
        '
        'chkPartDay
        '
        Me.chkPartDay.AutoSize = True
        Me.chkPartDay.Location = New System.Drawing.Point(16, 51)
        Me.chkPartDay.Name = "chkPartDay"
        Me.chkPartDay.Size = New System.Drawing.Size(90, 19)
        Me.chkPartDay.TabIndex = 3
        Me.chkPartDay.Text = "受付日別"
        Me.chkPartDay.UseVisualStyleBackColor = True
        '
        'rdoOrder3
        '
        Me.rdoOrder3.AutoSize = True
        Me.rdoOrder3.Location = New System.Drawing.Point(243, 25)
        Me.rdoOrder3.Name = "rdoOrder3"
        Me.rdoOrder3.Size = New System.Drawing.Size(105, 19)
        Me.rdoOrder3.TabIndex = 2
        Me.rdoOrder3.Text = "処理日時順"
        Me.rdoOrder3.UseVisualStyleBackColor = True
        '
        'rdoOrder2
        '
        Me.rdoOrder2.AutoSize = True
        Me.rdoOrder2.Location = New System.Drawing.Point(121, 25)
        Me.rdoOrder2.Name = "rdoOrder2"
        Me.rdoOrder2.Size = New System.Drawing.Size(105, 19)
        Me.rdoOrder2.TabIndex = 1
        Me.rdoOrder2.Text = "名簿番号順"
        Me.rdoOrder2.UseVisualStyleBackColor = True
        '
        'rdoOrder1
        '
        Me.rdoOrder1.AutoSize = True
        Me.rdoOrder1.Checked = True
        Me.rdoOrder1.Location = New System.Drawing.Point(16, 25)
        Me.rdoOrder1.Name = "rdoOrder1"
        Me.rdoOrder1.Size = New System.Drawing.Size(89, 19)
        Me.rdoOrder1.TabIndex = 0
        Me.rdoOrder1.TabStop = True
        Me.rdoOrder1.Text = "署名簿順"
        Me.rdoOrder1.UseVisualStyleBackColor = True
        '
        '署名簿帳票
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(657, 613)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me._Command2_2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me._Command2_1)
        Me.Controls.Add(Me._Command2_0)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me._Frame3_1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "署名簿帳票"
        Me.Text = "帳票出力"
        Me.Frame2.ResumeLayout(False)
        CType(Me._Image1_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Image2_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Frame3_1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents Command1 As Mirenia.ControlBasisButton
    Friend WithEvents _Command2_1 As Mirenia.ControlBasisButton
    Friend WithEvents _Command2_0 As Mirenia.ControlBasisButton
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents _opt_day_2 As System.Windows.Forms.RadioButton
    Friend WithEvents _Image1_1 As System.Windows.Forms.PictureBox
    Friend WithEvents _Label1_1 As System.Windows.Forms.Label
    Friend WithEvents _Label2_0 As System.Windows.Forms.Label
    Friend WithEvents _Image2_0 As System.Windows.Forms.PictureBox
    Friend WithEvents _Frame3_1 As System.Windows.Forms.GroupBox
    Friend WithEvents chk_Yuko As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_19 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_18 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_17 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_16 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_15 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_14 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_13 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_12 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_11 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_10 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_9 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_6 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_0 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_1 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_2 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_3 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_4 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_5 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_7 As System.Windows.Forms.CheckBox
    Friend WithEvents _chkTaisho_8 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents _Command2_2 As Mirenia.ControlBasisButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkPartDay As System.Windows.Forms.CheckBox
    Friend WithEvents rdoOrder3 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoOrder2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoOrder1 As System.Windows.Forms.RadioButton
#End Region
End Class
