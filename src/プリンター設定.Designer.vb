<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class プリンター設定
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()

		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Friend WithEvents RegisteredPrinterLabel As System.Windows.Forms.Label
	Friend WithEvents PrinterList As ControlBasisListbox
    Friend WithEvents MoveButton As ControlBasisButton
    Friend WithEvents DeleteButton As ControlBasisButton
	Friend WithEvents SelectedPrinterLabel As System.Windows.Forms.Label
	Friend WithEvents opt_prn_0 As System.Windows.Forms.RadioButton
	Friend WithEvents opt_prn_1 As System.Windows.Forms.RadioButton
	Friend WithEvents opt_prn_2 As System.Windows.Forms.RadioButton
	Friend WithEvents opt_prn_3 As System.Windows.Forms.RadioButton
	Friend WithEvents opt_prn_4 As System.Windows.Forms.RadioButton
	Friend WithEvents opt_prn_5 As System.Windows.Forms.RadioButton
	Friend WithEvents opt_prn_6 As System.Windows.Forms.RadioButton
	Friend WithEvents opt_prn_7 As System.Windows.Forms.RadioButton
	Friend WithEvents opt_prn_8 As System.Windows.Forms.RadioButton
	Friend WithEvents opt_prn_9 As System.Windows.Forms.RadioButton
	Friend WithEvents opt_prn_10 As System.Windows.Forms.RadioButton
	Friend WithEvents lbl_prn_10 As System.Windows.Forms.Label
    Friend WithEvents lbl_PDFpath As System.Windows.Forms.Label
    Friend WithEvents txt_PDFfile As ControlBasisTextbox
    Friend WithEvents FileSavePath As ControlBasisButton
    Friend WithEvents CloseButton As ControlBasisButton
	Friend WithEvents lbl_prn_0 As System.Windows.Forms.Label
	Friend WithEvents lbl_prn_1 As System.Windows.Forms.Label
	Friend WithEvents lbl_prn_3 As System.Windows.Forms.Label
	Friend WithEvents lbl_prn_2 As System.Windows.Forms.Label
	Friend WithEvents lbl_prn_6 As System.Windows.Forms.Label
	Friend WithEvents lbl_prn_5 As System.Windows.Forms.Label
	Friend WithEvents lbl_prn_7 As System.Windows.Forms.Label
	Friend WithEvents lbl_prn_8 As System.Windows.Forms.Label
	Friend WithEvents lbl_prn_9 As System.Windows.Forms.Label
	Friend WithEvents lbl_prn_4 As System.Windows.Forms.Label
    Friend WithEvents lblPSize As System.Windows.Forms.Label
    Friend WithEvents cmb_Label As ControlBasisCombobox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents FBdlg As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtPPM_0 As ControlBasisTextboxNumberOnly
    Friend WithEvents txtPPM_1 As ControlBasisTextboxNumberOnly
    Friend WithEvents txtPPM_2 As ControlBasisTextboxNumberOnly
	Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPPM_3 As ControlBasisTextboxNumberOnly
    Friend WithEvents txtPPM_4 As ControlBasisTextboxNumberOnly
    Friend WithEvents txtPPM_5 As ControlBasisTextboxNumberOnly
    Friend WithEvents txtPPM_6 As ControlBasisTextboxNumberOnly
    Friend WithEvents txtPPM_7 As ControlBasisTextboxNumberOnly
    Friend WithEvents txtPPM_8 As ControlBasisTextboxNumberOnly
    Friend WithEvents txtPPM_9 As ControlBasisTextboxNumberOnly
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LblOvlPath As System.Windows.Forms.Label
    Friend WithEvents OvlFileLoad As ControlBasisButton
    Friend WithEvents OfdOvl As System.Windows.Forms.OpenFileDialog
    '注:以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(プリンター設定))
        Me.RegisteredPrinterLabel = New System.Windows.Forms.Label()
        Me.PrinterList = New ControlBasisListbox()
        Me.MoveButton = New ControlBasisButton()
        Me.DeleteButton = New ControlBasisButton()
        Me.SelectedPrinterLabel = New System.Windows.Forms.Label()
        Me.opt_prn_0 = New System.Windows.Forms.RadioButton()
        Me.opt_prn_1 = New System.Windows.Forms.RadioButton()
        Me.opt_prn_2 = New System.Windows.Forms.RadioButton()
        Me.opt_prn_3 = New System.Windows.Forms.RadioButton()
        Me.opt_prn_4 = New System.Windows.Forms.RadioButton()
        Me.opt_prn_5 = New System.Windows.Forms.RadioButton()
        Me.opt_prn_6 = New System.Windows.Forms.RadioButton()
        Me.opt_prn_7 = New System.Windows.Forms.RadioButton()
        Me.opt_prn_8 = New System.Windows.Forms.RadioButton()
        Me.opt_prn_9 = New System.Windows.Forms.RadioButton()
        Me.opt_prn_10 = New System.Windows.Forms.RadioButton()
        Me.lbl_prn_10 = New System.Windows.Forms.Label()
        Me.lbl_PDFpath = New System.Windows.Forms.Label()
        Me.txt_PDFfile = New ControlBasisTextbox()
        Me.FileSavePath = New ControlBasisButton()
        Me.CloseButton = New ControlBasisButton()
        Me.lbl_prn_0 = New System.Windows.Forms.Label()
        Me.lbl_prn_1 = New System.Windows.Forms.Label()
        Me.lbl_prn_3 = New System.Windows.Forms.Label()
        Me.lbl_prn_2 = New System.Windows.Forms.Label()
        Me.lbl_prn_6 = New System.Windows.Forms.Label()
        Me.lbl_prn_5 = New System.Windows.Forms.Label()
        Me.lbl_prn_7 = New System.Windows.Forms.Label()
        Me.lbl_prn_8 = New System.Windows.Forms.Label()
        Me.lbl_prn_9 = New System.Windows.Forms.Label()
        Me.lbl_prn_4 = New System.Windows.Forms.Label()
        Me.lblPSize = New System.Windows.Forms.Label()
        Me.cmb_Label = New ControlBasisCombobox()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.FBdlg = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtPPM_0 = New ControlBasisTextboxNumberOnly()
        Me.txtPPM_1 = New ControlBasisTextboxNumberOnly()
        Me.txtPPM_2 = New ControlBasisTextboxNumberOnly()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPPM_3 = New ControlBasisTextboxNumberOnly()
        Me.txtPPM_4 = New ControlBasisTextboxNumberOnly()
        Me.txtPPM_5 = New ControlBasisTextboxNumberOnly()
        Me.txtPPM_6 = New ControlBasisTextboxNumberOnly()
        Me.txtPPM_7 = New ControlBasisTextboxNumberOnly()
        Me.txtPPM_8 = New ControlBasisTextboxNumberOnly()
        Me.txtPPM_9 = New ControlBasisTextboxNumberOnly()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LblOvlPath = New System.Windows.Forms.Label()
        Me.OvlFileLoad = New ControlBasisButton()
        Me.OfdOvl = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'RegisteredPrinterLabel
        '
        Me.RegisteredPrinterLabel.AutoSize = True
        Me.RegisteredPrinterLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RegisteredPrinterLabel.Location = New System.Drawing.Point(46, 13)
        Me.RegisteredPrinterLabel.Name = "RegisteredPrinterLabel"
        Me.RegisteredPrinterLabel.Size = New System.Drawing.Size(214, 19)
        Me.RegisteredPrinterLabel.TabIndex = 0
        Me.RegisteredPrinterLabel.Text = "登録済み　プリンター一覧"
        '
        'PrinterList
        '
        Me.PrinterList.BackColor = System.Drawing.Color.White
        Me.PrinterList.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.PrinterList.ForeColor = System.Drawing.Color.Black
        Me.PrinterList.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.PrinterList.FormattingEnabled = True
        Me.PrinterList.ItemHeight = 19
        Me.PrinterList.Location = New System.Drawing.Point(13, 36)
        Me.PrinterList.Name = "PrinterList"
        Me.PrinterList.NeedValue = False
        Me.PrinterList.SelectionBackColor = System.Drawing.Color.Yellow
        Me.PrinterList.SelectionForeColor = System.Drawing.Color.Black
        Me.PrinterList.Size = New System.Drawing.Size(296, 384)
        Me.PrinterList.TabIndex = 1
        Me.PrinterList.UseKeyFocusEnter = False
        Me.PrinterList.UseKeyFocusTab = True
        '
        'MoveButton
        '
        Me.MoveButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MoveButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MoveButton.BackFocusImage = Nothing
        Me.MoveButton.DisenabledImage = Nothing
        Me.MoveButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MoveButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MoveButton.ForeColor = System.Drawing.Color.White
        Me.MoveButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.MoveButton.IsInvertView = False
        Me.MoveButton.Location = New System.Drawing.Point(331, 72)
        Me.MoveButton.Name = "MoveButton"
        Me.MoveButton.PaintFocusFrame = True
        Me.MoveButton.Size = New System.Drawing.Size(76, 64)
        Me.MoveButton.TabIndex = 2
        Me.MoveButton.Text = "移動"
        Me.MoveButton.UseKeyFocusArrow = False
        Me.MoveButton.UseKeyFocusEnter = False
        Me.MoveButton.UseKeyFocusTab = True
        Me.MoveButton.UseVisualStyleBackColor = False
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
        Me.DeleteButton.IsInvertView = False
        Me.DeleteButton.Location = New System.Drawing.Point(331, 135)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.PaintFocusFrame = True
        Me.DeleteButton.Size = New System.Drawing.Size(76, 64)
        Me.DeleteButton.TabIndex = 3
        Me.DeleteButton.Text = "消去"
        Me.DeleteButton.UseKeyFocusArrow = False
        Me.DeleteButton.UseKeyFocusEnter = False
        Me.DeleteButton.UseKeyFocusTab = True
        Me.DeleteButton.UseVisualStyleBackColor = False
        '
        'SelectedPrinterLabel
        '
        Me.SelectedPrinterLabel.AutoSize = True
        Me.SelectedPrinterLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SelectedPrinterLabel.Location = New System.Drawing.Point(502, 13)
        Me.SelectedPrinterLabel.Name = "SelectedPrinterLabel"
        Me.SelectedPrinterLabel.Size = New System.Drawing.Size(224, 19)
        Me.SelectedPrinterLabel.TabIndex = 4
        Me.SelectedPrinterLabel.Text = "選択された　プリンター一覧"
        '
        'opt_prn_0
        '
        Me.opt_prn_0.AutoSize = True
        Me.opt_prn_0.Font = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_0.Location = New System.Drawing.Point(428, 40)
        Me.opt_prn_0.Name = "opt_prn_0"
        Me.opt_prn_0.Size = New System.Drawing.Size(72, 21)
        Me.opt_prn_0.TabIndex = 5
        Me.opt_prn_0.TabStop = True
        Me.opt_prn_0.Text = "１台目"
        Me.opt_prn_0.UseVisualStyleBackColor = True
        '
        'opt_prn_1
        '
        Me.opt_prn_1.AutoSize = True
        Me.opt_prn_1.Font = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_1.Location = New System.Drawing.Point(428, 80)
        Me.opt_prn_1.Name = "opt_prn_1"
        Me.opt_prn_1.Size = New System.Drawing.Size(72, 21)
        Me.opt_prn_1.TabIndex = 7
        Me.opt_prn_1.TabStop = True
        Me.opt_prn_1.Text = "２台目"
        Me.opt_prn_1.UseVisualStyleBackColor = True
        '
        'opt_prn_2
        '
        Me.opt_prn_2.AutoSize = True
        Me.opt_prn_2.Font = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_2.Location = New System.Drawing.Point(428, 120)
        Me.opt_prn_2.Name = "opt_prn_2"
        Me.opt_prn_2.Size = New System.Drawing.Size(72, 21)
        Me.opt_prn_2.TabIndex = 9
        Me.opt_prn_2.TabStop = True
        Me.opt_prn_2.Text = "３台目"
        Me.opt_prn_2.UseVisualStyleBackColor = True
        '
        'opt_prn_3
        '
        Me.opt_prn_3.AutoSize = True
        Me.opt_prn_3.Font = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_3.Location = New System.Drawing.Point(428, 160)
        Me.opt_prn_3.Name = "opt_prn_3"
        Me.opt_prn_3.Size = New System.Drawing.Size(72, 21)
        Me.opt_prn_3.TabIndex = 11
        Me.opt_prn_3.TabStop = True
        Me.opt_prn_3.Text = "４台目"
        Me.opt_prn_3.UseVisualStyleBackColor = True
        '
        'opt_prn_4
        '
        Me.opt_prn_4.AutoSize = True
        Me.opt_prn_4.Font = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_4.Location = New System.Drawing.Point(428, 200)
        Me.opt_prn_4.Name = "opt_prn_4"
        Me.opt_prn_4.Size = New System.Drawing.Size(72, 21)
        Me.opt_prn_4.TabIndex = 13
        Me.opt_prn_4.TabStop = True
        Me.opt_prn_4.Text = "５台目"
        Me.opt_prn_4.UseVisualStyleBackColor = True
        '
        'opt_prn_5
        '
        Me.opt_prn_5.AutoSize = True
        Me.opt_prn_5.Font = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_5.Location = New System.Drawing.Point(428, 240)
        Me.opt_prn_5.Name = "opt_prn_5"
        Me.opt_prn_5.Size = New System.Drawing.Size(72, 21)
        Me.opt_prn_5.TabIndex = 15
        Me.opt_prn_5.TabStop = True
        Me.opt_prn_5.Text = "６台目"
        Me.opt_prn_5.UseVisualStyleBackColor = True
        '
        'opt_prn_6
        '
        Me.opt_prn_6.AutoSize = True
        Me.opt_prn_6.Font = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_6.Location = New System.Drawing.Point(428, 280)
        Me.opt_prn_6.Name = "opt_prn_6"
        Me.opt_prn_6.Size = New System.Drawing.Size(72, 21)
        Me.opt_prn_6.TabIndex = 17
        Me.opt_prn_6.TabStop = True
        Me.opt_prn_6.Text = "７台目"
        Me.opt_prn_6.UseVisualStyleBackColor = True
        '
        'opt_prn_7
        '
        Me.opt_prn_7.AutoSize = True
        Me.opt_prn_7.Font = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_7.Location = New System.Drawing.Point(428, 320)
        Me.opt_prn_7.Name = "opt_prn_7"
        Me.opt_prn_7.Size = New System.Drawing.Size(72, 21)
        Me.opt_prn_7.TabIndex = 19
        Me.opt_prn_7.TabStop = True
        Me.opt_prn_7.Text = "８台目"
        Me.opt_prn_7.UseVisualStyleBackColor = True
        '
        'opt_prn_8
        '
        Me.opt_prn_8.AutoSize = True
        Me.opt_prn_8.Font = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_8.Location = New System.Drawing.Point(428, 360)
        Me.opt_prn_8.Name = "opt_prn_8"
        Me.opt_prn_8.Size = New System.Drawing.Size(72, 21)
        Me.opt_prn_8.TabIndex = 21
        Me.opt_prn_8.TabStop = True
        Me.opt_prn_8.Text = "９台目"
        Me.opt_prn_8.UseVisualStyleBackColor = True
        '
        'opt_prn_9
        '
        Me.opt_prn_9.AutoSize = True
        Me.opt_prn_9.Font = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_9.Location = New System.Drawing.Point(428, 400)
        Me.opt_prn_9.Name = "opt_prn_9"
        Me.opt_prn_9.Size = New System.Drawing.Size(84, 21)
        Me.opt_prn_9.TabIndex = 23
        Me.opt_prn_9.TabStop = True
        Me.opt_prn_9.Text = "１０台目"
        Me.opt_prn_9.UseVisualStyleBackColor = True
        '
        'opt_prn_10
        '
        Me.opt_prn_10.AutoSize = True
        Me.opt_prn_10.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.opt_prn_10.Location = New System.Drawing.Point(428, 460)
        Me.opt_prn_10.Name = "opt_prn_10"
        Me.opt_prn_10.Size = New System.Drawing.Size(75, 20)
        Me.opt_prn_10.TabIndex = 25
        Me.opt_prn_10.TabStop = True
        Me.opt_prn_10.Text = "Distiller"
        Me.opt_prn_10.UseVisualStyleBackColor = True
        '
        'lbl_prn_10
        '
        Me.lbl_prn_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_10.Location = New System.Drawing.Point(506, 460)
        Me.lbl_prn_10.Name = "lbl_prn_10"
        Me.lbl_prn_10.Size = New System.Drawing.Size(283, 28)
        Me.lbl_prn_10.TabIndex = 26
        '
        'lbl_PDFpath
        '
        Me.lbl_PDFpath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_PDFpath.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_PDFpath.Location = New System.Drawing.Point(308, 510)
        Me.lbl_PDFpath.Name = "lbl_PDFpath"
        Me.lbl_PDFpath.Size = New System.Drawing.Size(393, 25)
        Me.lbl_PDFpath.TabIndex = 27
        '
        'txt_PDFfile
        '
        Me.txt_PDFfile.BackColor = System.Drawing.Color.White
        Me.txt_PDFfile.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txt_PDFfile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_PDFfile.FocusAllSelect = False
        Me.txt_PDFfile.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_PDFfile.ForeColor = System.Drawing.Color.Black
        Me.txt_PDFfile.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txt_PDFfile.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txt_PDFfile.Location = New System.Drawing.Point(308, 534)
        Me.txt_PDFfile.Name = "txt_PDFfile"
        Me.txt_PDFfile.NeedValue = False
        Me.txt_PDFfile.PermitChars = ""
        Me.txt_PDFfile.Size = New System.Drawing.Size(393, 28)
        Me.txt_PDFfile.TabIndex = 28
        Me.txt_PDFfile.UseKeyFocusEnter = False
        Me.txt_PDFfile.UseKeyFocusTab = True
        Me.txt_PDFfile.UseReadOnlyColor = True
        '
        'FileSavePath
        '
        Me.FileSavePath.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FileSavePath.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FileSavePath.BackFocusImage = Nothing
        Me.FileSavePath.DisenabledImage = Nothing
        Me.FileSavePath.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FileSavePath.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FileSavePath.ForeColor = System.Drawing.Color.White
        Me.FileSavePath.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.FileSavePath.IsInvertView = False
        Me.FileSavePath.Location = New System.Drawing.Point(709, 509)
        Me.FileSavePath.Name = "FileSavePath"
        Me.FileSavePath.PaintFocusFrame = True
        Me.FileSavePath.Size = New System.Drawing.Size(80, 29)
        Me.FileSavePath.TabIndex = 29
        Me.FileSavePath.Text = "保存先"
        Me.FileSavePath.UseKeyFocusArrow = False
        Me.FileSavePath.UseKeyFocusEnter = False
        Me.FileSavePath.UseKeyFocusTab = True
        Me.FileSavePath.UseVisualStyleBackColor = False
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
        Me.CloseButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CloseButton.IsInvertView = False
        Me.CloseButton.Location = New System.Drawing.Point(806, 559)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.PaintFocusFrame = True
        Me.CloseButton.Size = New System.Drawing.Size(80, 55)
        Me.CloseButton.TabIndex = 30
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CloseButton.UseKeyFocusArrow = False
        Me.CloseButton.UseKeyFocusEnter = False
        Me.CloseButton.UseKeyFocusTab = True
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'lbl_prn_0
        '
        Me.lbl_prn_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_0.Location = New System.Drawing.Point(506, 36)
        Me.lbl_prn_0.Name = "lbl_prn_0"
        Me.lbl_prn_0.Size = New System.Drawing.Size(350, 28)
        Me.lbl_prn_0.TabIndex = 6
        '
        'lbl_prn_1
        '
        Me.lbl_prn_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_1.Location = New System.Drawing.Point(506, 76)
        Me.lbl_prn_1.Name = "lbl_prn_1"
        Me.lbl_prn_1.Size = New System.Drawing.Size(350, 28)
        Me.lbl_prn_1.TabIndex = 8
        '
        'lbl_prn_3
        '
        Me.lbl_prn_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_3.Location = New System.Drawing.Point(506, 156)
        Me.lbl_prn_3.Name = "lbl_prn_3"
        Me.lbl_prn_3.Size = New System.Drawing.Size(350, 28)
        Me.lbl_prn_3.TabIndex = 12
        '
        'lbl_prn_2
        '
        Me.lbl_prn_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_2.Location = New System.Drawing.Point(506, 116)
        Me.lbl_prn_2.Name = "lbl_prn_2"
        Me.lbl_prn_2.Size = New System.Drawing.Size(350, 28)
        Me.lbl_prn_2.TabIndex = 10
        '
        'lbl_prn_6
        '
        Me.lbl_prn_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_6.Location = New System.Drawing.Point(506, 276)
        Me.lbl_prn_6.Name = "lbl_prn_6"
        Me.lbl_prn_6.Size = New System.Drawing.Size(350, 28)
        Me.lbl_prn_6.TabIndex = 18
        '
        'lbl_prn_5
        '
        Me.lbl_prn_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_5.Location = New System.Drawing.Point(506, 236)
        Me.lbl_prn_5.Name = "lbl_prn_5"
        Me.lbl_prn_5.Size = New System.Drawing.Size(350, 28)
        Me.lbl_prn_5.TabIndex = 16
        '
        'lbl_prn_7
        '
        Me.lbl_prn_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_7.Location = New System.Drawing.Point(506, 316)
        Me.lbl_prn_7.Name = "lbl_prn_7"
        Me.lbl_prn_7.Size = New System.Drawing.Size(350, 28)
        Me.lbl_prn_7.TabIndex = 20
        '
        'lbl_prn_8
        '
        Me.lbl_prn_8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_8.Location = New System.Drawing.Point(506, 356)
        Me.lbl_prn_8.Name = "lbl_prn_8"
        Me.lbl_prn_8.Size = New System.Drawing.Size(350, 28)
        Me.lbl_prn_8.TabIndex = 22
        '
        'lbl_prn_9
        '
        Me.lbl_prn_9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_9.Location = New System.Drawing.Point(506, 396)
        Me.lbl_prn_9.Name = "lbl_prn_9"
        Me.lbl_prn_9.Size = New System.Drawing.Size(350, 28)
        Me.lbl_prn_9.TabIndex = 24
        '
        'lbl_prn_4
        '
        Me.lbl_prn_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prn_4.Location = New System.Drawing.Point(506, 196)
        Me.lbl_prn_4.Name = "lbl_prn_4"
        Me.lbl_prn_4.Size = New System.Drawing.Size(350, 28)
        Me.lbl_prn_4.TabIndex = 14
        '
        'lblPSize
        '
        Me.lblPSize.AutoSize = True
        Me.lblPSize.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPSize.Location = New System.Drawing.Point(522, 120)
        Me.lblPSize.Name = "lblPSize"
        Me.lblPSize.Size = New System.Drawing.Size(98, 19)
        Me.lblPSize.TabIndex = 31
        Me.lblPSize.Text = "用紙サイズ"
        '
        'cmb_Label
        '
        Me.cmb_Label.BackColor = System.Drawing.Color.White
        Me.cmb_Label.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.cmb_Label.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Label.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmb_Label.ForeColor = System.Drawing.Color.Black
        Me.cmb_Label.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.cmb_Label.FormattingEnabled = True
        Me.cmb_Label.Location = New System.Drawing.Point(635, 119)
        Me.cmb_Label.Name = "cmb_Label"
        Me.cmb_Label.NeedValue = False
        Me.cmb_Label.Size = New System.Drawing.Size(200, 24)
        Me.cmb_Label.TabIndex = 32
        Me.cmb_Label.UseKeyFocusEnter = False
        Me.cmb_Label.UseKeyFocusTab = True
        '
        'txtPPM_0
        '
        Me.txtPPM_0.BackColor = System.Drawing.Color.White
        Me.txtPPM_0.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtPPM_0.Enabled = False
        Me.txtPPM_0.FocusAllSelect = False
        Me.txtPPM_0.ForeColor = System.Drawing.Color.Black
        Me.txtPPM_0.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtPPM_0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_0.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_0.Location = New System.Drawing.Point(857, 36)
        Me.txtPPM_0.MaxLength = 2
        Me.txtPPM_0.Name = "txtPPM_0"
        Me.txtPPM_0.NeedValue = False
        Me.txtPPM_0.PermitChars = "0123456789"
        Me.txtPPM_0.Size = New System.Drawing.Size(30, 29)
        Me.txtPPM_0.TabIndex = 33
        Me.txtPPM_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPPM_0.UseKeyFocusEnter = False
        Me.txtPPM_0.UseKeyFocusTab = True
        Me.txtPPM_0.UseReadOnlyColor = True
        '
        'txtPPM_1
        '
        Me.txtPPM_1.BackColor = System.Drawing.Color.White
        Me.txtPPM_1.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtPPM_1.Enabled = False
        Me.txtPPM_1.FocusAllSelect = False
        Me.txtPPM_1.ForeColor = System.Drawing.Color.Black
        Me.txtPPM_1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtPPM_1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_1.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_1.Location = New System.Drawing.Point(857, 76)
        Me.txtPPM_1.MaxLength = 2
        Me.txtPPM_1.Name = "txtPPM_1"
        Me.txtPPM_1.NeedValue = False
        Me.txtPPM_1.PermitChars = "0123456789"
        Me.txtPPM_1.Size = New System.Drawing.Size(30, 29)
        Me.txtPPM_1.TabIndex = 34
        Me.txtPPM_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPPM_1.UseKeyFocusEnter = False
        Me.txtPPM_1.UseKeyFocusTab = True
        Me.txtPPM_1.UseReadOnlyColor = True
        '
        'txtPPM_2
        '
        Me.txtPPM_2.BackColor = System.Drawing.Color.White
        Me.txtPPM_2.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtPPM_2.Enabled = False
        Me.txtPPM_2.FocusAllSelect = False
        Me.txtPPM_2.ForeColor = System.Drawing.Color.Black
        Me.txtPPM_2.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtPPM_2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_2.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_2.Location = New System.Drawing.Point(857, 116)
        Me.txtPPM_2.MaxLength = 2
        Me.txtPPM_2.Name = "txtPPM_2"
        Me.txtPPM_2.NeedValue = False
        Me.txtPPM_2.PermitChars = "0123456789"
        Me.txtPPM_2.Size = New System.Drawing.Size(30, 29)
        Me.txtPPM_2.TabIndex = 35
        Me.txtPPM_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPPM_2.UseKeyFocusEnter = False
        Me.txtPPM_2.UseKeyFocusTab = True
        Me.txtPPM_2.UseReadOnlyColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(846, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 19)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "PPM"
        '
        'txtPPM_3
        '
        Me.txtPPM_3.BackColor = System.Drawing.Color.White
        Me.txtPPM_3.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtPPM_3.Enabled = False
        Me.txtPPM_3.FocusAllSelect = False
        Me.txtPPM_3.ForeColor = System.Drawing.Color.Black
        Me.txtPPM_3.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtPPM_3.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_3.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_3.Location = New System.Drawing.Point(857, 156)
        Me.txtPPM_3.MaxLength = 2
        Me.txtPPM_3.Name = "txtPPM_3"
        Me.txtPPM_3.NeedValue = False
        Me.txtPPM_3.PermitChars = "0123456789"
        Me.txtPPM_3.Size = New System.Drawing.Size(30, 29)
        Me.txtPPM_3.TabIndex = 37
        Me.txtPPM_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPPM_3.UseKeyFocusEnter = False
        Me.txtPPM_3.UseKeyFocusTab = True
        Me.txtPPM_3.UseReadOnlyColor = True
        '
        'txtPPM_4
        '
        Me.txtPPM_4.BackColor = System.Drawing.Color.White
        Me.txtPPM_4.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtPPM_4.Enabled = False
        Me.txtPPM_4.FocusAllSelect = False
        Me.txtPPM_4.ForeColor = System.Drawing.Color.Black
        Me.txtPPM_4.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtPPM_4.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_4.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_4.Location = New System.Drawing.Point(857, 196)
        Me.txtPPM_4.MaxLength = 2
        Me.txtPPM_4.Name = "txtPPM_4"
        Me.txtPPM_4.NeedValue = False
        Me.txtPPM_4.PermitChars = "0123456789"
        Me.txtPPM_4.Size = New System.Drawing.Size(30, 29)
        Me.txtPPM_4.TabIndex = 38
        Me.txtPPM_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPPM_4.UseKeyFocusEnter = False
        Me.txtPPM_4.UseKeyFocusTab = True
        Me.txtPPM_4.UseReadOnlyColor = True
        '
        'txtPPM_5
        '
        Me.txtPPM_5.BackColor = System.Drawing.Color.White
        Me.txtPPM_5.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtPPM_5.Enabled = False
        Me.txtPPM_5.FocusAllSelect = False
        Me.txtPPM_5.ForeColor = System.Drawing.Color.Black
        Me.txtPPM_5.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtPPM_5.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_5.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_5.Location = New System.Drawing.Point(857, 236)
        Me.txtPPM_5.MaxLength = 2
        Me.txtPPM_5.Name = "txtPPM_5"
        Me.txtPPM_5.NeedValue = False
        Me.txtPPM_5.PermitChars = "0123456789"
        Me.txtPPM_5.Size = New System.Drawing.Size(30, 29)
        Me.txtPPM_5.TabIndex = 39
        Me.txtPPM_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPPM_5.UseKeyFocusEnter = False
        Me.txtPPM_5.UseKeyFocusTab = True
        Me.txtPPM_5.UseReadOnlyColor = True
        '
        'txtPPM_6
        '
        Me.txtPPM_6.BackColor = System.Drawing.Color.White
        Me.txtPPM_6.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtPPM_6.Enabled = False
        Me.txtPPM_6.FocusAllSelect = False
        Me.txtPPM_6.ForeColor = System.Drawing.Color.Black
        Me.txtPPM_6.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtPPM_6.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_6.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_6.Location = New System.Drawing.Point(857, 276)
        Me.txtPPM_6.MaxLength = 2
        Me.txtPPM_6.Name = "txtPPM_6"
        Me.txtPPM_6.NeedValue = False
        Me.txtPPM_6.PermitChars = "0123456789"
        Me.txtPPM_6.Size = New System.Drawing.Size(30, 29)
        Me.txtPPM_6.TabIndex = 40
        Me.txtPPM_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPPM_6.UseKeyFocusEnter = False
        Me.txtPPM_6.UseKeyFocusTab = True
        Me.txtPPM_6.UseReadOnlyColor = True
        '
        'txtPPM_7
        '
        Me.txtPPM_7.BackColor = System.Drawing.Color.White
        Me.txtPPM_7.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtPPM_7.Enabled = False
        Me.txtPPM_7.FocusAllSelect = False
        Me.txtPPM_7.ForeColor = System.Drawing.Color.Black
        Me.txtPPM_7.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtPPM_7.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_7.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_7.Location = New System.Drawing.Point(857, 316)
        Me.txtPPM_7.MaxLength = 2
        Me.txtPPM_7.Name = "txtPPM_7"
        Me.txtPPM_7.NeedValue = False
        Me.txtPPM_7.PermitChars = "0123456789"
        Me.txtPPM_7.Size = New System.Drawing.Size(30, 29)
        Me.txtPPM_7.TabIndex = 41
        Me.txtPPM_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPPM_7.UseKeyFocusEnter = False
        Me.txtPPM_7.UseKeyFocusTab = True
        Me.txtPPM_7.UseReadOnlyColor = True
        '
        'txtPPM_8
        '
        Me.txtPPM_8.BackColor = System.Drawing.Color.White
        Me.txtPPM_8.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtPPM_8.Enabled = False
        Me.txtPPM_8.FocusAllSelect = False
        Me.txtPPM_8.ForeColor = System.Drawing.Color.Black
        Me.txtPPM_8.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtPPM_8.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_8.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_8.Location = New System.Drawing.Point(857, 356)
        Me.txtPPM_8.MaxLength = 2
        Me.txtPPM_8.Name = "txtPPM_8"
        Me.txtPPM_8.NeedValue = False
        Me.txtPPM_8.PermitChars = "0123456789"
        Me.txtPPM_8.Size = New System.Drawing.Size(30, 29)
        Me.txtPPM_8.TabIndex = 42
        Me.txtPPM_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPPM_8.UseKeyFocusEnter = False
        Me.txtPPM_8.UseKeyFocusTab = True
        Me.txtPPM_8.UseReadOnlyColor = True
        '
        'txtPPM_9
        '
        Me.txtPPM_9.BackColor = System.Drawing.Color.White
        Me.txtPPM_9.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtPPM_9.Enabled = False
        Me.txtPPM_9.FocusAllSelect = False
        Me.txtPPM_9.ForeColor = System.Drawing.Color.Black
        Me.txtPPM_9.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtPPM_9.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_9.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.txtPPM_9.Location = New System.Drawing.Point(857, 396)
        Me.txtPPM_9.MaxLength = 2
        Me.txtPPM_9.Name = "txtPPM_9"
        Me.txtPPM_9.NeedValue = False
        Me.txtPPM_9.PermitChars = "0123456789"
        Me.txtPPM_9.Size = New System.Drawing.Size(30, 29)
        Me.txtPPM_9.TabIndex = 43
        Me.txtPPM_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPPM_9.UseKeyFocusEnter = False
        Me.txtPPM_9.UseKeyFocusTab = True
        Me.txtPPM_9.UseReadOnlyColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(176, 512)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 19)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "PDF保存先"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(176, 537)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 19)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "PDFファイル名"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(176, 563)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(123, 19)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "レイアウト定義"
        Me.Label4.Visible = False
        '
        'LblOvlPath
        '
        Me.LblOvlPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblOvlPath.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblOvlPath.Location = New System.Drawing.Point(308, 561)
        Me.LblOvlPath.Name = "LblOvlPath"
        Me.LblOvlPath.Size = New System.Drawing.Size(393, 25)
        Me.LblOvlPath.TabIndex = 46
        Me.LblOvlPath.Visible = False
        '
        'OvlFileLoad
        '
        Me.OvlFileLoad.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OvlFileLoad.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OvlFileLoad.BackFocusImage = Nothing
        Me.OvlFileLoad.DisenabledImage = Nothing
        Me.OvlFileLoad.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OvlFileLoad.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OvlFileLoad.ForeColor = System.Drawing.Color.White
        Me.OvlFileLoad.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.OvlFileLoad.IsInvertView = False
        Me.OvlFileLoad.Location = New System.Drawing.Point(709, 560)
        Me.OvlFileLoad.Name = "OvlFileLoad"
        Me.OvlFileLoad.PaintFocusFrame = True
        Me.OvlFileLoad.Size = New System.Drawing.Size(80, 28)
        Me.OvlFileLoad.TabIndex = 48
        Me.OvlFileLoad.Text = "参照"
        Me.OvlFileLoad.UseKeyFocusArrow = False
        Me.OvlFileLoad.UseKeyFocusEnter = False
        Me.OvlFileLoad.UseKeyFocusTab = True
        Me.OvlFileLoad.UseVisualStyleBackColor = False
        Me.OvlFileLoad.Visible = False
        '
        'OfdOvl
        '
        Me.OfdOvl.DefaultExt = "ovl"
        Me.OfdOvl.Filter = "ovl ファイル|*.ovl|すべてのファイル|*.*"
        Me.OfdOvl.InitialDirectory = "Application.StartupPath"
        Me.OfdOvl.RestoreDirectory = True
        Me.OfdOvl.Title = "ovl ファイルの指定"
        '
        'プリンター設定
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(898, 625)
        Me.Controls.Add(Me.OvlFileLoad)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LblOvlPath)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPPM_9)
        Me.Controls.Add(Me.txtPPM_8)
        Me.Controls.Add(Me.txtPPM_7)
        Me.Controls.Add(Me.txtPPM_6)
        Me.Controls.Add(Me.txtPPM_5)
        Me.Controls.Add(Me.txtPPM_4)
        Me.Controls.Add(Me.txtPPM_3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPPM_2)
        Me.Controls.Add(Me.txtPPM_1)
        Me.Controls.Add(Me.txtPPM_0)
        Me.Controls.Add(Me.cmb_Label)
        Me.Controls.Add(Me.lblPSize)
        Me.Controls.Add(Me.lbl_prn_9)
        Me.Controls.Add(Me.lbl_prn_8)
        Me.Controls.Add(Me.lbl_prn_7)
        Me.Controls.Add(Me.lbl_prn_5)
        Me.Controls.Add(Me.lbl_prn_6)
        Me.Controls.Add(Me.lbl_prn_4)
        Me.Controls.Add(Me.lbl_prn_2)
        Me.Controls.Add(Me.lbl_prn_3)
        Me.Controls.Add(Me.lbl_prn_1)
        Me.Controls.Add(Me.lbl_prn_0)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.FileSavePath)
        Me.Controls.Add(Me.txt_PDFfile)
        Me.Controls.Add(Me.lbl_PDFpath)
        Me.Controls.Add(Me.lbl_prn_10)
        Me.Controls.Add(Me.opt_prn_10)
        Me.Controls.Add(Me.opt_prn_9)
        Me.Controls.Add(Me.opt_prn_8)
        Me.Controls.Add(Me.opt_prn_7)
        Me.Controls.Add(Me.opt_prn_6)
        Me.Controls.Add(Me.opt_prn_5)
        Me.Controls.Add(Me.opt_prn_4)
        Me.Controls.Add(Me.opt_prn_3)
        Me.Controls.Add(Me.opt_prn_2)
        Me.Controls.Add(Me.opt_prn_1)
        Me.Controls.Add(Me.opt_prn_0)
        Me.Controls.Add(Me.SelectedPrinterLabel)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.MoveButton)
        Me.Controls.Add(Me.PrinterList)
        Me.Controls.Add(Me.RegisteredPrinterLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "プリンター設定"
        Me.Text = "プリンター設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
