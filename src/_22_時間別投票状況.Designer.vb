<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class _22_時間別投票状況
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents i_honcd As Mirenia.ControlBasisCombobox
	Public WithEvents sen_na As Mirenia.ControlBasisCombobox
	Public WithEvents Image2 As System.Windows.Forms.PictureBox
	Public WithEvents _d_wk_day_2 As System.Windows.Forms.Label
	Public WithEvents _d_wk_day_0 As System.Windows.Forms.Label
	Public WithEvents _d_wk_day_1 As System.Windows.Forms.Label
	Public WithEvents job_msg As System.Windows.Forms.Label
	Friend WithEvents j_bar As System.Windows.Forms.ProgressBar
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents _Opt_kbn_0 As System.Windows.Forms.RadioButton
	Friend WithEvents Command1 As Mirenia.ControlBasisButton
	Friend WithEvents Command3 As Mirenia.ControlBasisButton
	Friend WithEvents _Command2_0 As Mirenia.ControlBasisButton
	Friend WithEvents _Command2_1 As Mirenia.ControlBasisButton
	Friend WithEvents _Opt_kbn_2 As System.Windows.Forms.RadioButton
	Friend WithEvents _Opt_kbn_1 As System.Windows.Forms.RadioButton
	Friend WithEvents cnt_lst As System.Windows.Forms.DataGridView
	Public WithEvents Frame6 As System.Windows.Forms.GroupBox
	Public WithEvents _CmbKu_1 As Mirenia.ControlBasisCombobox
	Public WithEvents _CmbKu_0 As Mirenia.ControlBasisCombobox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents chk_Xls As System.Windows.Forms.CheckBox
	Friend WithEvents ControlBasisLabel1 As ControlBasisLabel
	Friend WithEvents txtDateFrom As ControlBasisTextboxDate
	Friend WithEvents ControlBasisLabel2 As ControlBasisLabel
	Friend WithEvents txtDateTo As ControlBasisTextboxDate
	Friend WithEvents pnlDateSpan As System.Windows.Forms.Panel
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(_22_時間別投票状況))
		Dim dataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Me.i_honcd = New Mirenia.ControlBasisCombobox
		Me.sen_na = New Mirenia.ControlBasisCombobox
		Me.Image2 = New System.Windows.Forms.PictureBox
		Me._d_wk_day_2 = New System.Windows.Forms.Label
		Me._d_wk_day_0 = New System.Windows.Forms.Label
		Me._d_wk_day_1 = New System.Windows.Forms.Label
		Me.job_msg = New System.Windows.Forms.Label
		Me.j_bar = New System.Windows.Forms.ProgressBar
		Me.Panel1 = New System.Windows.Forms.Panel
		Me._Opt_kbn_2 = New System.Windows.Forms.RadioButton
		Me._Opt_kbn_1 = New System.Windows.Forms.RadioButton
		Me._Opt_kbn_0 = New System.Windows.Forms.RadioButton
		Me.Command1 = New Mirenia.ControlBasisButton
		Me.Command3 = New Mirenia.ControlBasisButton
		Me._Command2_0 = New Mirenia.ControlBasisButton
		Me._Command2_1 = New Mirenia.ControlBasisButton
		Me.cnt_lst = New System.Windows.Forms.DataGridView
		Me.Frame6 = New System.Windows.Forms.GroupBox
		Me._CmbKu_1 = New Mirenia.ControlBasisCombobox
		Me._CmbKu_0 = New Mirenia.ControlBasisCombobox
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.chk_Xls = New System.Windows.Forms.CheckBox
		Me.ControlBasisLabel1 = New Mirenia.ControlBasisLabel
		Me.txtDateFrom = New Mirenia.ControlBasisTextboxDate
		Me.ControlBasisLabel2 = New Mirenia.ControlBasisLabel
		Me.txtDateTo = New Mirenia.ControlBasisTextboxDate
		Me.pnlDateSpan = New System.Windows.Forms.Panel
		CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel1.SuspendLayout()
		CType(Me.cnt_lst, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame6.SuspendLayout()
		Me.pnlDateSpan.SuspendLayout()
		Me.SuspendLayout()
		'
		'SaveDlg
		'
		Me.SaveDlg.Filter = "Excelファイル(*.xls)|*.xls|すべてのファイル(*.*)|*.*"
		Me.SaveDlg.Title = "ファイル出力先の選択"
		'
		'i_honcd
		'
		Me.i_honcd.BackColor = System.Drawing.SystemColors.Window
		Me.i_honcd.BackFocusColor = System.Drawing.Color.White
		Me.i_honcd.Cursor = System.Windows.Forms.Cursors.Default
		Me.i_honcd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.i_honcd.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.i_honcd.ForeColor = System.Drawing.SystemColors.WindowText
		Me.i_honcd.ForeFocusColor = System.Drawing.Color.Empty
		Me.i_honcd.FormattingEnabled = True
		Me.i_honcd.Location = New System.Drawing.Point(35, 4)
		Me.i_honcd.Name = "i_honcd"
		Me.i_honcd.NeedValue = False
		Me.i_honcd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.i_honcd.Size = New System.Drawing.Size(334, 23)
		Me.i_honcd.TabIndex = 0
		Me.i_honcd.UseKeyFocusEnter = False
		Me.i_honcd.UseKeyFocusTab = True
		'
		'sen_na
		'
		Me.sen_na.BackColor = System.Drawing.SystemColors.Window
		Me.sen_na.BackFocusColor = System.Drawing.Color.White
		Me.sen_na.Cursor = System.Windows.Forms.Cursors.Default
		Me.sen_na.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.sen_na.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.sen_na.ForeColor = System.Drawing.SystemColors.WindowText
		Me.sen_na.ForeFocusColor = System.Drawing.Color.Empty
		Me.sen_na.Location = New System.Drawing.Point(35, 28)
		Me.sen_na.Name = "sen_na"
		Me.sen_na.NeedValue = False
		Me.sen_na.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.sen_na.Size = New System.Drawing.Size(334, 23)
		Me.sen_na.TabIndex = 1
		Me.sen_na.UseKeyFocusEnter = False
		Me.sen_na.UseKeyFocusTab = True
		'
		'Image2
		'
		Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
		Me.Image2.Location = New System.Drawing.Point(3, 9)
		Me.Image2.Name = "Image2"
		Me.Image2.Size = New System.Drawing.Size(32, 32)
		Me.Image2.TabIndex = 27
		Me.Image2.TabStop = False
		'
		'_d_wk_day_2
		'
		Me._d_wk_day_2.BackColor = System.Drawing.SystemColors.Control
		Me._d_wk_day_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._d_wk_day_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._d_wk_day_2.Location = New System.Drawing.Point(17, 388)
		Me._d_wk_day_2.Name = "_d_wk_day_2"
		Me._d_wk_day_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._d_wk_day_2.Size = New System.Drawing.Size(153, 21)
		Me._d_wk_day_2.TabIndex = 10
		Me._d_wk_day_2.Visible = False
		'
		'_d_wk_day_0
		'
		Me._d_wk_day_0.BackColor = System.Drawing.SystemColors.Control
		Me._d_wk_day_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._d_wk_day_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._d_wk_day_0.Location = New System.Drawing.Point(144, 406)
		Me._d_wk_day_0.Name = "_d_wk_day_0"
		Me._d_wk_day_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._d_wk_day_0.Size = New System.Drawing.Size(153, 21)
		Me._d_wk_day_0.TabIndex = 11
		Me._d_wk_day_0.Visible = False
		'
		'_d_wk_day_1
		'
		Me._d_wk_day_1.BackColor = System.Drawing.SystemColors.Control
		Me._d_wk_day_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._d_wk_day_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._d_wk_day_1.Location = New System.Drawing.Point(324, 406)
		Me._d_wk_day_1.Name = "_d_wk_day_1"
		Me._d_wk_day_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._d_wk_day_1.Size = New System.Drawing.Size(153, 21)
		Me._d_wk_day_1.TabIndex = 12
		Me._d_wk_day_1.Visible = False
		'
		'job_msg
		'
		Me.job_msg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.job_msg.BackColor = System.Drawing.Color.Transparent
		Me.job_msg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.job_msg.Cursor = System.Windows.Forms.Cursors.Default
		Me.job_msg.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.job_msg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.job_msg.Location = New System.Drawing.Point(15, 510)
		Me.job_msg.Name = "job_msg"
		Me.job_msg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.job_msg.Size = New System.Drawing.Size(665, 25)
		Me.job_msg.TabIndex = 8
		'
		'j_bar
		'
		Me.j_bar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.j_bar.Location = New System.Drawing.Point(16, 541)
		Me.j_bar.Name = "j_bar"
		Me.j_bar.Size = New System.Drawing.Size(663, 15)
		Me.j_bar.TabIndex = 9
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me._Opt_kbn_2)
		Me.Panel1.Controls.Add(Me._Opt_kbn_1)
		Me.Panel1.Controls.Add(Me._Opt_kbn_0)
		Me.Panel1.Location = New System.Drawing.Point(375, 2)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(305, 54)
		Me.Panel1.TabIndex = 2
		Me.Panel1.Visible = False
		'
		'_Opt_kbn_2
		'
		Me._Opt_kbn_2.AutoSize = True
		Me._Opt_kbn_2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Opt_kbn_2.ForeColor = System.Drawing.SystemColors.Highlight
		Me._Opt_kbn_2.Location = New System.Drawing.Point(8, 31)
		Me._Opt_kbn_2.Name = "_Opt_kbn_2"
		Me._Opt_kbn_2.Size = New System.Drawing.Size(175, 20)
		Me._Opt_kbn_2.TabIndex = 5
		Me._Opt_kbn_2.Text = " 期日前＆不在者投票"
		Me._Opt_kbn_2.UseVisualStyleBackColor = True
		'
		'_Opt_kbn_1
		'
		Me._Opt_kbn_1.AutoSize = True
		Me._Opt_kbn_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Opt_kbn_1.Location = New System.Drawing.Point(161, 6)
		Me._Opt_kbn_1.Name = "_Opt_kbn_1"
		Me._Opt_kbn_1.Size = New System.Drawing.Size(106, 20)
		Me._Opt_kbn_1.TabIndex = 4
		Me._Opt_kbn_1.Text = "不在者投票"
		Me._Opt_kbn_1.UseVisualStyleBackColor = True
		'
		'_Opt_kbn_0
		'
		Me._Opt_kbn_0.AutoSize = True
		Me._Opt_kbn_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Opt_kbn_0.Location = New System.Drawing.Point(8, 6)
		Me._Opt_kbn_0.Name = "_Opt_kbn_0"
		Me._Opt_kbn_0.Size = New System.Drawing.Size(117, 20)
		Me._Opt_kbn_0.TabIndex = 3
		Me._Opt_kbn_0.Text = " 期日前投票"
		Me._Opt_kbn_0.UseVisualStyleBackColor = True
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Command1.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Command1.BackFocusImage = Nothing
		Me.Command1.DisenabledImage = Nothing
		Me.Command1.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command1.ForeColor = System.Drawing.Color.White
		Me.Command1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Command1.IsInvertView = False
		Me.Command1.Location = New System.Drawing.Point(687, 4)
		Me.Command1.Name = "Command1"
		Me.Command1.PaintFocusFrame = True
		Me.Command1.Size = New System.Drawing.Size(77, 55)
		Me.Command1.TabIndex = 6
		Me.Command1.Text = "集計開始"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseKeyFocusArrow = False
		Me.Command1.UseKeyFocusEnter = False
		Me.Command1.UseKeyFocusTab = True
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command3
		'
		Me.Command3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Command3.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Command3.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Command3.BackFocusImage = Nothing
		Me.Command3.DisenabledImage = Nothing
		Me.Command3.FocusFont = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Command3.ForeColor = System.Drawing.Color.White
		Me.Command3.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Command3.IsInvertView = False
		Me.Command3.Location = New System.Drawing.Point(698, 509)
		Me.Command3.Name = "Command3"
		Me.Command3.PaintFocusFrame = True
		Me.Command3.Size = New System.Drawing.Size(66, 56)
		Me.Command3.TabIndex = 15
		Me.Command3.Text = "閉じる"
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command3.UseKeyFocusArrow = False
		Me.Command3.UseKeyFocusEnter = False
		Me.Command3.UseKeyFocusTab = True
		Me.Command3.UseVisualStyleBackColor = False
		'
		'_Command2_0
		'
		Me._Command2_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._Command2_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
		Me._Command2_0.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
		Me._Command2_0.BackFocusImage = Nothing
		Me._Command2_0.DisenabledImage = Nothing
		Me._Command2_0.FocusFont = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Command2_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Command2_0.ForeColor = System.Drawing.Color.White
		Me._Command2_0.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
		Me._Command2_0.Image = CType(resources.GetObject("_Command2_0.Image"), System.Drawing.Image)
		Me._Command2_0.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me._Command2_0.IsInvertView = False
		Me._Command2_0.Location = New System.Drawing.Point(536, 388)
		Me._Command2_0.Name = "_Command2_0"
		Me._Command2_0.PaintFocusFrame = True
		Me._Command2_0.Size = New System.Drawing.Size(66, 56)
		Me._Command2_0.TabIndex = 13
		Me._Command2_0.Text = "印刷"
		Me._Command2_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me._Command2_0.UseKeyFocusArrow = False
		Me._Command2_0.UseKeyFocusEnter = False
		Me._Command2_0.UseKeyFocusTab = True
		Me._Command2_0.UseVisualStyleBackColor = False
		Me._Command2_0.Visible = False
		'
		'_Command2_1
		'
		Me._Command2_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._Command2_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
		Me._Command2_1.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
		Me._Command2_1.BackFocusImage = Nothing
		Me._Command2_1.DisenabledImage = Nothing
		Me._Command2_1.FocusFont = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Command2_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._Command2_1.ForeColor = System.Drawing.Color.White
		Me._Command2_1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
		Me._Command2_1.Image = CType(resources.GetObject("_Command2_1.Image"), System.Drawing.Image)
		Me._Command2_1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
		Me._Command2_1.IsInvertView = False
		Me._Command2_1.Location = New System.Drawing.Point(608, 388)
		Me._Command2_1.Name = "_Command2_1"
		Me._Command2_1.PaintFocusFrame = True
		Me._Command2_1.Size = New System.Drawing.Size(66, 56)
		Me._Command2_1.TabIndex = 14
		Me._Command2_1.Text = "ﾌﾟﾚﾋﾞｭｰ"
		Me._Command2_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me._Command2_1.UseKeyFocusArrow = False
		Me._Command2_1.UseKeyFocusEnter = False
		Me._Command2_1.UseKeyFocusTab = True
		Me._Command2_1.UseVisualStyleBackColor = False
		Me._Command2_1.Visible = False
		'
		'cnt_lst
		'
		Me.cnt_lst.AllowUserToAddRows = False
		Me.cnt_lst.AllowUserToDeleteRows = False
		Me.cnt_lst.AllowUserToResizeColumns = False
		Me.cnt_lst.AllowUserToResizeRows = False
		Me.cnt_lst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cnt_lst.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
		dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
		dataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
		dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
		dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.cnt_lst.DefaultCellStyle = dataGridViewCellStyle1
		Me.cnt_lst.Location = New System.Drawing.Point(8, 65)
		Me.cnt_lst.Name = "cnt_lst"
		Me.cnt_lst.ReadOnly = True
		Me.cnt_lst.RowHeadersVisible = False
		Me.cnt_lst.RowTemplate.Height = 21
		Me.cnt_lst.Size = New System.Drawing.Size(753, 438)
		Me.cnt_lst.TabIndex = 7
		'
		'Frame6
		'
		Me.Frame6.BackColor = System.Drawing.Color.Transparent
		Me.Frame6.Controls.Add(Me._CmbKu_1)
		Me.Frame6.Controls.Add(Me._CmbKu_0)
		Me.Frame6.Controls.Add(Me.Label5)
		Me.Frame6.Controls.Add(Me.Label7)
		Me.Frame6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame6.Location = New System.Drawing.Point(16, 185)
		Me.Frame6.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame6.Name = "Frame6"
		Me.Frame6.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame6.Size = New System.Drawing.Size(640, 40)
		Me.Frame6.TabIndex = 28
		Me.Frame6.TabStop = False
		Me.Frame6.Visible = False
		'
		'_CmbKu_1
		'
		Me._CmbKu_1.BackColor = System.Drawing.Color.White
		Me._CmbKu_1.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(209, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(240, Byte), Integer))
		Me._CmbKu_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me._CmbKu_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._CmbKu_1.ForeColor = System.Drawing.Color.Black
		Me._CmbKu_1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(125, Byte), Integer))
		Me._CmbKu_1.FormattingEnabled = True
		Me._CmbKu_1.Location = New System.Drawing.Point(402, 12)
		Me._CmbKu_1.Margin = New System.Windows.Forms.Padding(4)
		Me._CmbKu_1.Name = "_CmbKu_1"
		Me._CmbKu_1.NeedValue = False
		Me._CmbKu_1.Size = New System.Drawing.Size(220, 23)
		Me._CmbKu_1.TabIndex = 12
		Me._CmbKu_1.UseKeyFocusEnter = False
		Me._CmbKu_1.UseKeyFocusTab = True
		'
		'_CmbKu_0
		'
		Me._CmbKu_0.BackColor = System.Drawing.Color.White
		Me._CmbKu_0.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(209, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(240, Byte), Integer))
		Me._CmbKu_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me._CmbKu_0.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._CmbKu_0.ForeColor = System.Drawing.Color.Black
		Me._CmbKu_0.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(125, Byte), Integer))
		Me._CmbKu_0.FormattingEnabled = True
		Me._CmbKu_0.Location = New System.Drawing.Point(92, 13)
		Me._CmbKu_0.Margin = New System.Windows.Forms.Padding(4)
		Me._CmbKu_0.Name = "_CmbKu_0"
		Me._CmbKu_0.NeedValue = False
		Me._CmbKu_0.Size = New System.Drawing.Size(220, 23)
		Me._CmbKu_0.TabIndex = 10
		Me._CmbKu_0.UseKeyFocusEnter = False
		Me._CmbKu_0.UseKeyFocusTab = True
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.Color.Transparent
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(11, 16)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(119, 21)
		Me.Label5.TabIndex = 9
		Me.Label5.Text = "【 選挙区 】"
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.Color.Transparent
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(320, 16)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(119, 21)
		Me.Label7.TabIndex = 11
		Me.Label7.Text = "【 開票区 】"
		'
		'chk_Xls
		'
		Me.chk_Xls.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chk_Xls.AutoSize = True
		Me.chk_Xls.Checked = True
		Me.chk_Xls.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chk_Xls.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.chk_Xls.Location = New System.Drawing.Point(618, 366)
		Me.chk_Xls.Name = "chk_Xls"
		Me.chk_Xls.Size = New System.Drawing.Size(126, 19)
		Me.chk_Xls.TabIndex = 96
		Me.chk_Xls.Text = "Excelで出力する"
		Me.chk_Xls.UseVisualStyleBackColor = True
		Me.chk_Xls.Visible = False
		'
		'ControlBasisLabel1
		'
		Me.ControlBasisLabel1.AutoSize = True
		Me.ControlBasisLabel1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ControlBasisLabel1.Location = New System.Drawing.Point(3, 12)
		Me.ControlBasisLabel1.Name = "ControlBasisLabel1"
		Me.ControlBasisLabel1.Size = New System.Drawing.Size(56, 16)
		Me.ControlBasisLabel1.TabIndex = 97
		Me.ControlBasisLabel1.Text = "投票日"
		Me.ControlBasisLabel1.UseFitFont = False
		'
		'txtDateFrom
		'
		Me.txtDateFrom.BackColor = System.Drawing.Color.White
		Me.txtDateFrom.BackFocusColor = System.Drawing.Color.White
		Me.txtDateFrom.FocusAllSelect = False
		Me.txtDateFrom.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtDateFrom.ForeColor = System.Drawing.Color.Black
		Me.txtDateFrom.ForeFocusColor = System.Drawing.Color.Empty
		Me.txtDateFrom.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.txtDateFrom.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
		Me.txtDateFrom.Location = New System.Drawing.Point(65, 9)
		Me.txtDateFrom.MaxLength = 20
		Me.txtDateFrom.Name = "txtDateFrom"
		Me.txtDateFrom.NeedValue = False
		Me.txtDateFrom.PermitChars = ""
		Me.txtDateFrom.Size = New System.Drawing.Size(186, 25)
		Me.txtDateFrom.StopEnterBeep = False
		Me.txtDateFrom.TabIndex = 98
		Me.txtDateFrom.UseFitFont = False
		Me.txtDateFrom.UseKeyFocusEnter = False
		Me.txtDateFrom.UseKeyFocusTab = True
		Me.txtDateFrom.UseReadOnlyColor = True
		'
		'ControlBasisLabel2
		'
		Me.ControlBasisLabel2.AutoSize = True
		Me.ControlBasisLabel2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ControlBasisLabel2.Location = New System.Drawing.Point(257, 12)
		Me.ControlBasisLabel2.Name = "ControlBasisLabel2"
		Me.ControlBasisLabel2.Size = New System.Drawing.Size(24, 16)
		Me.ControlBasisLabel2.TabIndex = 99
		Me.ControlBasisLabel2.Text = "～"
		Me.ControlBasisLabel2.UseFitFont = False
		'
		'txtDateTo
		'
		Me.txtDateTo.BackColor = System.Drawing.Color.White
		Me.txtDateTo.BackFocusColor = System.Drawing.Color.White
		Me.txtDateTo.FocusAllSelect = False
		Me.txtDateTo.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtDateTo.ForeColor = System.Drawing.Color.Black
		Me.txtDateTo.ForeFocusColor = System.Drawing.Color.Empty
		Me.txtDateTo.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.txtDateTo.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
		Me.txtDateTo.Location = New System.Drawing.Point(287, 9)
		Me.txtDateTo.MaxLength = 20
		Me.txtDateTo.Name = "txtDateTo"
		Me.txtDateTo.NeedValue = False
		Me.txtDateTo.PermitChars = ""
		Me.txtDateTo.Size = New System.Drawing.Size(186, 25)
		Me.txtDateTo.StopEnterBeep = False
		Me.txtDateTo.TabIndex = 100
		Me.txtDateTo.UseFitFont = False
		Me.txtDateTo.UseKeyFocusEnter = False
		Me.txtDateTo.UseKeyFocusTab = True
		Me.txtDateTo.UseReadOnlyColor = True
		'
		'pnlDateSpan
		'
		Me.pnlDateSpan.Controls.Add(Me.txtDateTo)
		Me.pnlDateSpan.Controls.Add(Me.ControlBasisLabel1)
		Me.pnlDateSpan.Controls.Add(Me.ControlBasisLabel2)
		Me.pnlDateSpan.Controls.Add(Me.txtDateFrom)
		Me.pnlDateSpan.Location = New System.Drawing.Point(16, 151)
		Me.pnlDateSpan.Margin = New System.Windows.Forms.Padding(0)
		Me.pnlDateSpan.Name = "pnlDateSpan"
		Me.pnlDateSpan.Size = New System.Drawing.Size(484, 38)
		Me.pnlDateSpan.TabIndex = 101
		Me.pnlDateSpan.Visible = False
		'
		'_22_時間別投票状況
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(770, 568)
		Me.Controls.Add(Me.i_honcd)
		Me.Controls.Add(Me.sen_na)
		Me.Controls.Add(Me.chk_Xls)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.Frame6)
		Me.Controls.Add(Me._Command2_1)
		Me.Controls.Add(Me._Command2_0)
		Me.Controls.Add(Me.Command3)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.j_bar)
		Me.Controls.Add(Me.Image2)
		Me.Controls.Add(Me._d_wk_day_2)
		Me.Controls.Add(Me._d_wk_day_0)
		Me.Controls.Add(Me._d_wk_day_1)
		Me.Controls.Add(Me.job_msg)
		Me.Controls.Add(Me.pnlDateSpan)
		Me.Controls.Add(Me.cnt_lst)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.Name = "_22_時間別投票状況"
		Me.Text = "時間帯別受付数"
		CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		CType(Me.cnt_lst, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame6.ResumeLayout(False)
		Me.pnlDateSpan.ResumeLayout(False)
		Me.pnlDateSpan.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
