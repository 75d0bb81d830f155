<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 端末情報登録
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(端末情報登録))
        Me.LblHTerminal = New System.Windows.Forms.Label()
        Me.LblHComputer = New System.Windows.Forms.Label()
        Me.LblComputer = New System.Windows.Forms.Label()
        Me.CmbTerminal = New Mirenia.ControlBasisCombobox()
        Me.BtnSet = New Mirenia.ControlBasisButton()
        Me.BtnEdit = New Mirenia.ControlBasisButton()
        Me.PnlEditAcceptPlace = New System.Windows.Forms.Panel()
        Me.CmbAcceptPlaceCode = New Mirenia.ControlBasisCombobox()
        Me.LblHAcceptPlaceCode = New System.Windows.Forms.Label()
        Me.ChkUseTerminalPluralWard = New System.Windows.Forms.CheckBox()
        Me.PnlEditAbsent = New System.Windows.Forms.Panel()
        Me.CmbLabelLayoutAbsent = New Mirenia.ControlBasisCombobox()
        Me.TxtPrintOathLabelRepresentNameS = New Mirenia.ControlBasisTextbox()
        Me.LblHPrintOathLabelRepresentNameS = New System.Windows.Forms.Label()
        Me.LblHPrintOathLabelAbsentS = New System.Windows.Forms.Label()
        Me.PnlPrintOathLabelAbsentS = New System.Windows.Forms.Panel()
        Me.RdoPrintOathLabelAbsentS2 = New System.Windows.Forms.RadioButton()
        Me.RdoPrintOathLabelAbsentS1 = New System.Windows.Forms.RadioButton()
        Me.RdoPrintOathLabelAbsentS0 = New System.Windows.Forms.RadioButton()
        Me.ChkPrintLabelAbsentS = New System.Windows.Forms.CheckBox()
        Me.LblHLabelAbsentS = New System.Windows.Forms.Label()
        Me.LblHLabelLayoutAbsent = New System.Windows.Forms.Label()
        Me.TxtPrintOathLabelRepresentName = New Mirenia.ControlBasisTextbox()
        Me.LblPrintOathLabelRepresentName = New System.Windows.Forms.Label()
        Me.LblHPrintOathLabelAbsent = New System.Windows.Forms.Label()
        Me.PnlPrintOathLabelAbsent = New System.Windows.Forms.Panel()
        Me.RdoPrintOathLabelAbsent2 = New System.Windows.Forms.RadioButton()
        Me.RdoPrintOathLabelAbsent1 = New System.Windows.Forms.RadioButton()
        Me.RdoPrintOathLabelAbsent0 = New System.Windows.Forms.RadioButton()
        Me.ChkPrintLabelAbsent = New System.Windows.Forms.CheckBox()
        Me.LblHLabelAbsent = New System.Windows.Forms.Label()
        Me.PnlEditBefore = New System.Windows.Forms.Panel()
        Me.cmbCoopExc = New Mirenia.ControlBasisCombobox()
        Me.chkBA7N = New System.Windows.Forms.CheckBox()
        Me.ChkPrintLabelBefore = New System.Windows.Forms.CheckBox()
        Me.CmbLabelLayoutBefore = New Mirenia.ControlBasisCombobox()
        Me.LblHLabelLayoutBefore = New System.Windows.Forms.Label()
        Me.TxtPrintOathLabelRepresentBefore = New Mirenia.ControlBasisTextbox()
        Me.LblHPrintOathLabelRepresentBefore = New System.Windows.Forms.Label()
        Me.PnlPrintOathLabelBefore = New System.Windows.Forms.Panel()
        Me.RdoPrintOathLabelBefore2 = New System.Windows.Forms.RadioButton()
        Me.RdoPrintOathLabelBefore1 = New System.Windows.Forms.RadioButton()
        Me.RdoPrintOathLabelBefore0 = New System.Windows.Forms.RadioButton()
        Me.CmbAcceptRestrictBefore = New Mirenia.ControlBasisCombobox()
        Me.LblHAcceptRestrictBefore = New System.Windows.Forms.Label()
        Me.ChkAcceptVoteBefore = New System.Windows.Forms.CheckBox()
        Me.ChkCheckListBefore = New System.Windows.Forms.CheckBox()
        Me.LblHAcceptBefore = New System.Windows.Forms.Label()
        Me.PnlEditPrinter = New System.Windows.Forms.Panel()
        Me.txtLabelMdbFilename = New Mirenia.ControlBasisTextbox()
        Me.lblMdbFile = New System.Windows.Forms.Label()
        Me.CmbmLabelPrinterName = New Mirenia.ControlBasisCombobox()
        Me.LblHLabelPrinterName = New System.Windows.Forms.Label()
        Me.CmbPrinterName = New Mirenia.ControlBasisCombobox()
        Me.LblHPrinterName = New System.Windows.Forms.Label()
        Me.LblHUseTerminal = New System.Windows.Forms.Label()
        Me.LblUseTerminal = New System.Windows.Forms.Label()
        Me.PnlEditExecute = New System.Windows.Forms.Panel()
        Me.CmbPollCode = New Mirenia.ControlBasisCombobox()
        Me.LblHPollCode = New System.Windows.Forms.Label()
        Me.PnlButton = New System.Windows.Forms.Panel()
        Me.BtnSetTerminal = New Mirenia.ControlBasisButton()
        Me.BtnUpdate = New Mirenia.ControlBasisButton()
        Me.BtnCancel = New Mirenia.ControlBasisButton()
        Me.BtnSetConnect = New Mirenia.ControlBasisButton()
        Me.BtnClose = New Mirenia.ControlBasisButton()
        Me.PnlUseTerminal = New System.Windows.Forms.Panel()
        Me.PnlEditAcceptPlace.SuspendLayout()
        Me.PnlEditAbsent.SuspendLayout()
        Me.PnlPrintOathLabelAbsentS.SuspendLayout()
        Me.PnlPrintOathLabelAbsent.SuspendLayout()
        Me.PnlEditBefore.SuspendLayout()
        Me.PnlPrintOathLabelBefore.SuspendLayout()
        Me.PnlEditPrinter.SuspendLayout()
        Me.PnlEditExecute.SuspendLayout()
        Me.PnlButton.SuspendLayout()
        Me.PnlUseTerminal.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblHTerminal
        '
        Me.LblHTerminal.AutoSize = True
        Me.LblHTerminal.Location = New System.Drawing.Point(9, 61)
        Me.LblHTerminal.Name = "LblHTerminal"
        Me.LblHTerminal.Size = New System.Drawing.Size(117, 15)
        Me.LblHTerminal.TabIndex = 0
        Me.LblHTerminal.Text = "設定を行う端末名"
        '
        'LblHComputer
        '
        Me.LblHComputer.AutoSize = True
        Me.LblHComputer.Location = New System.Drawing.Point(12, 10)
        Me.LblHComputer.Name = "LblHComputer"
        Me.LblHComputer.Size = New System.Drawing.Size(147, 15)
        Me.LblHComputer.TabIndex = 1
        Me.LblHComputer.Text = "このコンピューターの名前"
        '
        'LblComputer
        '
        Me.LblComputer.AutoSize = True
        Me.LblComputer.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblComputer.Location = New System.Drawing.Point(214, 9)
        Me.LblComputer.Name = "LblComputer"
        Me.LblComputer.Size = New System.Drawing.Size(276, 16)
        Me.LblComputer.TabIndex = 2
        Me.LblComputer.Text = "ABCDEFGHIJKLMNＯＰＱＲＳＴＵＶWXYZ"
        '
        'CmbTerminal
        '
        Me.CmbTerminal.BackColor = System.Drawing.Color.White
        Me.CmbTerminal.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.CmbTerminal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbTerminal.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbTerminal.ForeColor = System.Drawing.Color.Black
        Me.CmbTerminal.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.CmbTerminal.FormattingEnabled = True
        Me.CmbTerminal.Location = New System.Drawing.Point(128, 55)
        Me.CmbTerminal.Name = "CmbTerminal"
        Me.CmbTerminal.NeedValue = False
        Me.CmbTerminal.Size = New System.Drawing.Size(382, 27)
        Me.CmbTerminal.TabIndex = 0
        Me.CmbTerminal.UseKeyFocusEnter = False
        Me.CmbTerminal.UseKeyFocusTab = True
        '
        'BtnSet
        '
        Me.BtnSet.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSet.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSet.BackFocusImage = Nothing
        Me.BtnSet.DisenabledImage = Nothing
        Me.BtnSet.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSet.ForeColor = System.Drawing.Color.White
        Me.BtnSet.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnSet.IsInvertView = False
        Me.BtnSet.Location = New System.Drawing.Point(652, 50)
        Me.BtnSet.Name = "BtnSet"
        Me.BtnSet.PaintFocusFrame = True
        Me.BtnSet.Size = New System.Drawing.Size(190, 35)
        Me.BtnSet.TabIndex = 1
        Me.BtnSet.Text = "選択した端末として動作する"
        Me.BtnSet.UseKeyFocusArrow = False
        Me.BtnSet.UseKeyFocusEnter = False
        Me.BtnSet.UseKeyFocusTab = True
        Me.BtnSet.UseVisualStyleBackColor = False
        '
        'BtnEdit
        '
        Me.BtnEdit.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnEdit.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnEdit.BackFocusImage = Nothing
        Me.BtnEdit.DisenabledImage = Nothing
        Me.BtnEdit.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnEdit.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnEdit.ForeColor = System.Drawing.Color.White
        Me.BtnEdit.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnEdit.Image = CType(resources.GetObject("BtnEdit.Image"), System.Drawing.Image)
        Me.BtnEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnEdit.IsInvertView = False
        Me.BtnEdit.Location = New System.Drawing.Point(517, 50)
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.PaintFocusFrame = True
        Me.BtnEdit.Size = New System.Drawing.Size(130, 35)
        Me.BtnEdit.TabIndex = 2
        Me.BtnEdit.Text = "設定の編集 "
        Me.BtnEdit.UseKeyFocusArrow = False
        Me.BtnEdit.UseKeyFocusEnter = False
        Me.BtnEdit.UseKeyFocusTab = True
        Me.BtnEdit.UseVisualStyleBackColor = False
        '
        'PnlEditAcceptPlace
        '
        Me.PnlEditAcceptPlace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlEditAcceptPlace.Controls.Add(Me.CmbAcceptPlaceCode)
        Me.PnlEditAcceptPlace.Controls.Add(Me.LblHAcceptPlaceCode)
        Me.PnlEditAcceptPlace.Location = New System.Drawing.Point(12, 128)
        Me.PnlEditAcceptPlace.Name = "PnlEditAcceptPlace"
        Me.PnlEditAcceptPlace.Size = New System.Drawing.Size(622, 34)
        Me.PnlEditAcceptPlace.TabIndex = 4
        '
        'CmbAcceptPlaceCode
        '
        Me.CmbAcceptPlaceCode.BackColor = System.Drawing.Color.White
        Me.CmbAcceptPlaceCode.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.CmbAcceptPlaceCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAcceptPlaceCode.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbAcceptPlaceCode.ForeColor = System.Drawing.Color.Black
        Me.CmbAcceptPlaceCode.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.CmbAcceptPlaceCode.FormattingEnabled = True
        Me.CmbAcceptPlaceCode.Location = New System.Drawing.Point(262, 3)
        Me.CmbAcceptPlaceCode.Name = "CmbAcceptPlaceCode"
        Me.CmbAcceptPlaceCode.NeedValue = False
        Me.CmbAcceptPlaceCode.Size = New System.Drawing.Size(351, 27)
        Me.CmbAcceptPlaceCode.TabIndex = 0
        Me.CmbAcceptPlaceCode.UseKeyFocusEnter = False
        Me.CmbAcceptPlaceCode.UseKeyFocusTab = True
        '
        'LblHAcceptPlaceCode
        '
        Me.LblHAcceptPlaceCode.AutoSize = True
        Me.LblHAcceptPlaceCode.Location = New System.Drawing.Point(11, 9)
        Me.LblHAcceptPlaceCode.Name = "LblHAcceptPlaceCode"
        Me.LblHAcceptPlaceCode.Size = New System.Drawing.Size(245, 15)
        Me.LblHAcceptPlaceCode.TabIndex = 0
        Me.LblHAcceptPlaceCode.Text = "期日前・不在者投票を受付する投票所"
        '
        'ChkUseTerminalPluralWard
        '
        Me.ChkUseTerminalPluralWard.AutoSize = True
        Me.ChkUseTerminalPluralWard.Location = New System.Drawing.Point(12, 28)
        Me.ChkUseTerminalPluralWard.Name = "ChkUseTerminalPluralWard"
        Me.ChkUseTerminalPluralWard.Size = New System.Drawing.Size(179, 19)
        Me.ChkUseTerminalPluralWard.TabIndex = 1
        Me.ChkUseTerminalPluralWard.Text = "複数の行政区で受付する"
        Me.ChkUseTerminalPluralWard.UseVisualStyleBackColor = True
        '
        'PnlEditAbsent
        '
        Me.PnlEditAbsent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlEditAbsent.Controls.Add(Me.CmbLabelLayoutAbsent)
        Me.PnlEditAbsent.Controls.Add(Me.TxtPrintOathLabelRepresentNameS)
        Me.PnlEditAbsent.Controls.Add(Me.LblHPrintOathLabelRepresentNameS)
        Me.PnlEditAbsent.Controls.Add(Me.LblHPrintOathLabelAbsentS)
        Me.PnlEditAbsent.Controls.Add(Me.PnlPrintOathLabelAbsentS)
        Me.PnlEditAbsent.Controls.Add(Me.ChkPrintLabelAbsentS)
        Me.PnlEditAbsent.Controls.Add(Me.LblHLabelAbsentS)
        Me.PnlEditAbsent.Controls.Add(Me.LblHLabelLayoutAbsent)
        Me.PnlEditAbsent.Controls.Add(Me.TxtPrintOathLabelRepresentName)
        Me.PnlEditAbsent.Controls.Add(Me.LblPrintOathLabelRepresentName)
        Me.PnlEditAbsent.Controls.Add(Me.LblHPrintOathLabelAbsent)
        Me.PnlEditAbsent.Controls.Add(Me.PnlPrintOathLabelAbsent)
        Me.PnlEditAbsent.Controls.Add(Me.ChkPrintLabelAbsent)
        Me.PnlEditAbsent.Controls.Add(Me.LblHLabelAbsent)
        Me.PnlEditAbsent.Location = New System.Drawing.Point(12, 168)
        Me.PnlEditAbsent.Name = "PnlEditAbsent"
        Me.PnlEditAbsent.Size = New System.Drawing.Size(830, 184)
        Me.PnlEditAbsent.TabIndex = 6
        '
        'CmbLabelLayoutAbsent
        '
        Me.CmbLabelLayoutAbsent.BackColor = System.Drawing.Color.White
        Me.CmbLabelLayoutAbsent.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.CmbLabelLayoutAbsent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbLabelLayoutAbsent.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbLabelLayoutAbsent.ForeColor = System.Drawing.Color.Black
        Me.CmbLabelLayoutAbsent.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.CmbLabelLayoutAbsent.FormattingEnabled = True
        Me.CmbLabelLayoutAbsent.Location = New System.Drawing.Point(326, 152)
        Me.CmbLabelLayoutAbsent.Name = "CmbLabelLayoutAbsent"
        Me.CmbLabelLayoutAbsent.NeedValue = False
        Me.CmbLabelLayoutAbsent.Size = New System.Drawing.Size(290, 24)
        Me.CmbLabelLayoutAbsent.TabIndex = 6
        Me.CmbLabelLayoutAbsent.UseKeyFocusEnter = False
        Me.CmbLabelLayoutAbsent.UseKeyFocusTab = True
        '
        'TxtPrintOathLabelRepresentNameS
        '
        Me.TxtPrintOathLabelRepresentNameS.BackColor = System.Drawing.Color.White
        Me.TxtPrintOathLabelRepresentNameS.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtPrintOathLabelRepresentNameS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtPrintOathLabelRepresentNameS.FocusAllSelect = False
        Me.TxtPrintOathLabelRepresentNameS.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtPrintOathLabelRepresentNameS.ForeColor = System.Drawing.Color.Black
        Me.TxtPrintOathLabelRepresentNameS.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtPrintOathLabelRepresentNameS.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtPrintOathLabelRepresentNameS.Location = New System.Drawing.Point(622, 111)
        Me.TxtPrintOathLabelRepresentNameS.Name = "TxtPrintOathLabelRepresentNameS"
        Me.TxtPrintOathLabelRepresentNameS.NeedValue = False
        Me.TxtPrintOathLabelRepresentNameS.PermitChars = ""
        Me.TxtPrintOathLabelRepresentNameS.Size = New System.Drawing.Size(200, 23)
        Me.TxtPrintOathLabelRepresentNameS.StopEnterBeep = False
        Me.TxtPrintOathLabelRepresentNameS.TabIndex = 5
        Me.TxtPrintOathLabelRepresentNameS.Text = "投票宣誓書"
        Me.TxtPrintOathLabelRepresentNameS.UseFitFont = False
        Me.TxtPrintOathLabelRepresentNameS.UseKeyFocusEnter = False
        Me.TxtPrintOathLabelRepresentNameS.UseKeyFocusTab = True
        Me.TxtPrintOathLabelRepresentNameS.UseReadOnlyColor = True
        '
        'LblHPrintOathLabelRepresentNameS
        '
        Me.LblHPrintOathLabelRepresentNameS.AutoSize = True
        Me.LblHPrintOathLabelRepresentNameS.Location = New System.Drawing.Point(447, 113)
        Me.LblHPrintOathLabelRepresentNameS.Name = "LblHPrintOathLabelRepresentNameS"
        Me.LblHPrintOathLabelRepresentNameS.Size = New System.Drawing.Size(169, 15)
        Me.LblHPrintOathLabelRepresentNameS.TabIndex = 57
        Me.LblHPrintOathLabelRepresentNameS.Text = "代表発行時の選挙名表示"
        '
        'LblHPrintOathLabelAbsentS
        '
        Me.LblHPrintOathLabelAbsentS.AutoSize = True
        Me.LblHPrintOathLabelAbsentS.Location = New System.Drawing.Point(439, 63)
        Me.LblHPrintOathLabelAbsentS.Name = "LblHPrintOathLabelAbsentS"
        Me.LblHPrintOathLabelAbsentS.Size = New System.Drawing.Size(170, 15)
        Me.LblHPrintOathLabelAbsentS.TabIndex = 56
        Me.LblHPrintOathLabelAbsentS.Text = "宣誓書ラベルの出力の有無"
        '
        'PnlPrintOathLabelAbsentS
        '
        Me.PnlPrintOathLabelAbsentS.Controls.Add(Me.RdoPrintOathLabelAbsentS2)
        Me.PnlPrintOathLabelAbsentS.Controls.Add(Me.RdoPrintOathLabelAbsentS1)
        Me.PnlPrintOathLabelAbsentS.Controls.Add(Me.RdoPrintOathLabelAbsentS0)
        Me.PnlPrintOathLabelAbsentS.Location = New System.Drawing.Point(442, 81)
        Me.PnlPrintOathLabelAbsentS.Name = "PnlPrintOathLabelAbsentS"
        Me.PnlPrintOathLabelAbsentS.Size = New System.Drawing.Size(380, 24)
        Me.PnlPrintOathLabelAbsentS.TabIndex = 4
        Me.PnlPrintOathLabelAbsentS.Tag = "TxtPrintOathLabelRepresentNameS"
        '
        'RdoPrintOathLabelAbsentS2
        '
        Me.RdoPrintOathLabelAbsentS2.AutoSize = True
        Me.RdoPrintOathLabelAbsentS2.Location = New System.Drawing.Point(198, 3)
        Me.RdoPrintOathLabelAbsentS2.Name = "RdoPrintOathLabelAbsentS2"
        Me.RdoPrintOathLabelAbsentS2.Size = New System.Drawing.Size(85, 19)
        Me.RdoPrintOathLabelAbsentS2.TabIndex = 2
        Me.RdoPrintOathLabelAbsentS2.TabStop = True
        Me.RdoPrintOathLabelAbsentS2.Tag = "2"
        Me.RdoPrintOathLabelAbsentS2.Text = "代表発行"
        Me.RdoPrintOathLabelAbsentS2.UseVisualStyleBackColor = True
        '
        'RdoPrintOathLabelAbsentS1
        '
        Me.RdoPrintOathLabelAbsentS1.AutoSize = True
        Me.RdoPrintOathLabelAbsentS1.Location = New System.Drawing.Point(107, 3)
        Me.RdoPrintOathLabelAbsentS1.Name = "RdoPrintOathLabelAbsentS1"
        Me.RdoPrintOathLabelAbsentS1.Size = New System.Drawing.Size(85, 19)
        Me.RdoPrintOathLabelAbsentS1.TabIndex = 1
        Me.RdoPrintOathLabelAbsentS1.TabStop = True
        Me.RdoPrintOathLabelAbsentS1.Tag = "1"
        Me.RdoPrintOathLabelAbsentS1.Text = "個別発行"
        Me.RdoPrintOathLabelAbsentS1.UseVisualStyleBackColor = True
        '
        'RdoPrintOathLabelAbsentS0
        '
        Me.RdoPrintOathLabelAbsentS0.AutoSize = True
        Me.RdoPrintOathLabelAbsentS0.Location = New System.Drawing.Point(10, 3)
        Me.RdoPrintOathLabelAbsentS0.Name = "RdoPrintOathLabelAbsentS0"
        Me.RdoPrintOathLabelAbsentS0.Size = New System.Drawing.Size(91, 19)
        Me.RdoPrintOathLabelAbsentS0.TabIndex = 0
        Me.RdoPrintOathLabelAbsentS0.TabStop = True
        Me.RdoPrintOathLabelAbsentS0.Tag = "0"
        Me.RdoPrintOathLabelAbsentS0.Text = "発行しない"
        Me.RdoPrintOathLabelAbsentS0.UseVisualStyleBackColor = True
        '
        'ChkPrintLabelAbsentS
        '
        Me.ChkPrintLabelAbsentS.AutoSize = True
        Me.ChkPrintLabelAbsentS.Location = New System.Drawing.Point(442, 33)
        Me.ChkPrintLabelAbsentS.Name = "ChkPrintLabelAbsentS"
        Me.ChkPrintLabelAbsentS.Size = New System.Drawing.Size(137, 19)
        Me.ChkPrintLabelAbsentS.TabIndex = 3
        Me.ChkPrintLabelAbsentS.Text = "ラベルの印刷を行う"
        Me.ChkPrintLabelAbsentS.UseVisualStyleBackColor = True
        '
        'LblHLabelAbsentS
        '
        Me.LblHLabelAbsentS.AutoSize = True
        Me.LblHLabelAbsentS.Location = New System.Drawing.Point(429, 5)
        Me.LblHLabelAbsentS.Name = "LblHLabelAbsentS"
        Me.LblHLabelAbsentS.Size = New System.Drawing.Size(311, 15)
        Me.LblHLabelAbsentS.TabIndex = 53
        Me.LblHLabelAbsentS.Text = "不在者交付受付時の設定(施設一括受付の場合)"
        '
        'LblHLabelLayoutAbsent
        '
        Me.LblHLabelLayoutAbsent.AutoSize = True
        Me.LblHLabelLayoutAbsent.Location = New System.Drawing.Point(11, 156)
        Me.LblHLabelLayoutAbsent.Name = "LblHLabelLayoutAbsent"
        Me.LblHLabelLayoutAbsent.Size = New System.Drawing.Size(309, 15)
        Me.LblHLabelLayoutAbsent.TabIndex = 52
        Me.LblHLabelLayoutAbsent.Text = "不在者交付受付時に使用するラベルのレイアウト名"
        '
        'TxtPrintOathLabelRepresentName
        '
        Me.TxtPrintOathLabelRepresentName.BackColor = System.Drawing.Color.White
        Me.TxtPrintOathLabelRepresentName.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtPrintOathLabelRepresentName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtPrintOathLabelRepresentName.FocusAllSelect = False
        Me.TxtPrintOathLabelRepresentName.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtPrintOathLabelRepresentName.ForeColor = System.Drawing.Color.Black
        Me.TxtPrintOathLabelRepresentName.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtPrintOathLabelRepresentName.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtPrintOathLabelRepresentName.Location = New System.Drawing.Point(204, 111)
        Me.TxtPrintOathLabelRepresentName.Name = "TxtPrintOathLabelRepresentName"
        Me.TxtPrintOathLabelRepresentName.NeedValue = False
        Me.TxtPrintOathLabelRepresentName.PermitChars = ""
        Me.TxtPrintOathLabelRepresentName.Size = New System.Drawing.Size(200, 23)
        Me.TxtPrintOathLabelRepresentName.StopEnterBeep = False
        Me.TxtPrintOathLabelRepresentName.TabIndex = 2
        Me.TxtPrintOathLabelRepresentName.Text = "投票宣誓書"
        Me.TxtPrintOathLabelRepresentName.UseFitFont = False
        Me.TxtPrintOathLabelRepresentName.UseKeyFocusEnter = False
        Me.TxtPrintOathLabelRepresentName.UseKeyFocusTab = True
        Me.TxtPrintOathLabelRepresentName.UseReadOnlyColor = True
        '
        'LblPrintOathLabelRepresentName
        '
        Me.LblPrintOathLabelRepresentName.AutoSize = True
        Me.LblPrintOathLabelRepresentName.Location = New System.Drawing.Point(29, 113)
        Me.LblPrintOathLabelRepresentName.Name = "LblPrintOathLabelRepresentName"
        Me.LblPrintOathLabelRepresentName.Size = New System.Drawing.Size(169, 15)
        Me.LblPrintOathLabelRepresentName.TabIndex = 50
        Me.LblPrintOathLabelRepresentName.Text = "代表発行時の選挙名表示"
        '
        'LblHPrintOathLabelAbsent
        '
        Me.LblHPrintOathLabelAbsent.AutoSize = True
        Me.LblHPrintOathLabelAbsent.Location = New System.Drawing.Point(21, 63)
        Me.LblHPrintOathLabelAbsent.Name = "LblHPrintOathLabelAbsent"
        Me.LblHPrintOathLabelAbsent.Size = New System.Drawing.Size(170, 15)
        Me.LblHPrintOathLabelAbsent.TabIndex = 49
        Me.LblHPrintOathLabelAbsent.Text = "宣誓書ラベルの出力の有無"
        '
        'PnlPrintOathLabelAbsent
        '
        Me.PnlPrintOathLabelAbsent.Controls.Add(Me.RdoPrintOathLabelAbsent2)
        Me.PnlPrintOathLabelAbsent.Controls.Add(Me.RdoPrintOathLabelAbsent1)
        Me.PnlPrintOathLabelAbsent.Controls.Add(Me.RdoPrintOathLabelAbsent0)
        Me.PnlPrintOathLabelAbsent.Location = New System.Drawing.Point(24, 81)
        Me.PnlPrintOathLabelAbsent.Name = "PnlPrintOathLabelAbsent"
        Me.PnlPrintOathLabelAbsent.Size = New System.Drawing.Size(380, 24)
        Me.PnlPrintOathLabelAbsent.TabIndex = 1
        Me.PnlPrintOathLabelAbsent.Tag = "TxtPrintOathLabelRepresentName"
        '
        'RdoPrintOathLabelAbsent2
        '
        Me.RdoPrintOathLabelAbsent2.AutoSize = True
        Me.RdoPrintOathLabelAbsent2.Location = New System.Drawing.Point(198, 3)
        Me.RdoPrintOathLabelAbsent2.Name = "RdoPrintOathLabelAbsent2"
        Me.RdoPrintOathLabelAbsent2.Size = New System.Drawing.Size(85, 19)
        Me.RdoPrintOathLabelAbsent2.TabIndex = 2
        Me.RdoPrintOathLabelAbsent2.TabStop = True
        Me.RdoPrintOathLabelAbsent2.Tag = "2"
        Me.RdoPrintOathLabelAbsent2.Text = "代表発行"
        Me.RdoPrintOathLabelAbsent2.UseVisualStyleBackColor = True
        '
        'RdoPrintOathLabelAbsent1
        '
        Me.RdoPrintOathLabelAbsent1.AutoSize = True
        Me.RdoPrintOathLabelAbsent1.Location = New System.Drawing.Point(107, 3)
        Me.RdoPrintOathLabelAbsent1.Name = "RdoPrintOathLabelAbsent1"
        Me.RdoPrintOathLabelAbsent1.Size = New System.Drawing.Size(85, 19)
        Me.RdoPrintOathLabelAbsent1.TabIndex = 1
        Me.RdoPrintOathLabelAbsent1.TabStop = True
        Me.RdoPrintOathLabelAbsent1.Tag = "1"
        Me.RdoPrintOathLabelAbsent1.Text = "個別発行"
        Me.RdoPrintOathLabelAbsent1.UseVisualStyleBackColor = True
        '
        'RdoPrintOathLabelAbsent0
        '
        Me.RdoPrintOathLabelAbsent0.AutoSize = True
        Me.RdoPrintOathLabelAbsent0.Location = New System.Drawing.Point(10, 3)
        Me.RdoPrintOathLabelAbsent0.Name = "RdoPrintOathLabelAbsent0"
        Me.RdoPrintOathLabelAbsent0.Size = New System.Drawing.Size(91, 19)
        Me.RdoPrintOathLabelAbsent0.TabIndex = 0
        Me.RdoPrintOathLabelAbsent0.TabStop = True
        Me.RdoPrintOathLabelAbsent0.Tag = "0"
        Me.RdoPrintOathLabelAbsent0.Text = "発行しない"
        Me.RdoPrintOathLabelAbsent0.UseVisualStyleBackColor = True
        '
        'ChkPrintLabelAbsent
        '
        Me.ChkPrintLabelAbsent.AutoSize = True
        Me.ChkPrintLabelAbsent.Location = New System.Drawing.Point(24, 33)
        Me.ChkPrintLabelAbsent.Name = "ChkPrintLabelAbsent"
        Me.ChkPrintLabelAbsent.Size = New System.Drawing.Size(137, 19)
        Me.ChkPrintLabelAbsent.TabIndex = 0
        Me.ChkPrintLabelAbsent.Text = "ラベルの印刷を行う"
        Me.ChkPrintLabelAbsent.UseVisualStyleBackColor = True
        '
        'LblHLabelAbsent
        '
        Me.LblHLabelAbsent.AutoSize = True
        Me.LblHLabelAbsent.Location = New System.Drawing.Point(11, 5)
        Me.LblHLabelAbsent.Name = "LblHLabelAbsent"
        Me.LblHLabelAbsent.Size = New System.Drawing.Size(299, 15)
        Me.LblHLabelAbsent.TabIndex = 46
        Me.LblHLabelAbsent.Text = "不在者交付受付時の設定(施設一括受付以外)"
        '
        'PnlEditBefore
        '
        Me.PnlEditBefore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlEditBefore.Controls.Add(Me.chkBA7N)
        Me.PnlEditBefore.Controls.Add(Me.cmbCoopExc)
        Me.PnlEditBefore.Controls.Add(Me.ChkPrintLabelBefore)
        Me.PnlEditBefore.Controls.Add(Me.CmbLabelLayoutBefore)
        Me.PnlEditBefore.Controls.Add(Me.LblHLabelLayoutBefore)
        Me.PnlEditBefore.Controls.Add(Me.TxtPrintOathLabelRepresentBefore)
        Me.PnlEditBefore.Controls.Add(Me.LblHPrintOathLabelRepresentBefore)
        Me.PnlEditBefore.Controls.Add(Me.PnlPrintOathLabelBefore)
        Me.PnlEditBefore.Controls.Add(Me.CmbAcceptRestrictBefore)
        Me.PnlEditBefore.Controls.Add(Me.LblHAcceptRestrictBefore)
        Me.PnlEditBefore.Controls.Add(Me.ChkAcceptVoteBefore)
        Me.PnlEditBefore.Controls.Add(Me.ChkCheckListBefore)
        Me.PnlEditBefore.Controls.Add(Me.LblHAcceptBefore)
        Me.PnlEditBefore.Location = New System.Drawing.Point(12, 358)
        Me.PnlEditBefore.Name = "PnlEditBefore"
        Me.PnlEditBefore.Size = New System.Drawing.Size(830, 154)
        Me.PnlEditBefore.TabIndex = 7
        '
        'cmbCoopExc
        '
        Me.cmbCoopExc.BackColor = System.Drawing.Color.White
        Me.cmbCoopExc.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.cmbCoopExc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCoopExc.Enabled = False
        Me.cmbCoopExc.ForeColor = System.Drawing.Color.Black
        Me.cmbCoopExc.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.cmbCoopExc.FormattingEnabled = True
        Me.cmbCoopExc.Location = New System.Drawing.Point(627, 127)
        Me.cmbCoopExc.Name = "cmbCoopExc"
        Me.cmbCoopExc.NeedValue = False
        Me.cmbCoopExc.Size = New System.Drawing.Size(182, 23)
        Me.cmbCoopExc.TabIndex = 67
        Me.cmbCoopExc.UseKeyFocusEnter = False
        Me.cmbCoopExc.UseKeyFocusTab = True
        Me.cmbCoopExc.Visible = False
        '
        'chkBA7N
        '
        Me.chkBA7N.AutoSize = True
        Me.chkBA7N.Location = New System.Drawing.Point(640, 124)
        Me.chkBA7N.Name = "chkBA7N"
        Me.chkBA7N.Size = New System.Drawing.Size(136, 19)
        Me.chkBA7N.TabIndex = 12
        Me.chkBA7N.Text = "交付機連携を行う"
        Me.chkBA7N.UseVisualStyleBackColor = True
        '
        'ChkPrintLabelBefore
        '
        Me.ChkPrintLabelBefore.AutoSize = True
        Me.ChkPrintLabelBefore.Location = New System.Drawing.Point(427, 33)
        Me.ChkPrintLabelBefore.Name = "ChkPrintLabelBefore"
        Me.ChkPrintLabelBefore.Size = New System.Drawing.Size(189, 19)
        Me.ChkPrintLabelBefore.TabIndex = 3
        Me.ChkPrintLabelBefore.Text = "宣誓書ラベルの出力の有無"
        Me.ChkPrintLabelBefore.UseVisualStyleBackColor = True
        '
        'CmbLabelLayoutBefore
        '
        Me.CmbLabelLayoutBefore.BackColor = System.Drawing.Color.White
        Me.CmbLabelLayoutBefore.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.CmbLabelLayoutBefore.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbLabelLayoutBefore.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbLabelLayoutBefore.ForeColor = System.Drawing.Color.Black
        Me.CmbLabelLayoutBefore.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.CmbLabelLayoutBefore.FormattingEnabled = True
        Me.CmbLabelLayoutBefore.Location = New System.Drawing.Point(323, 121)
        Me.CmbLabelLayoutBefore.Name = "CmbLabelLayoutBefore"
        Me.CmbLabelLayoutBefore.NeedValue = False
        Me.CmbLabelLayoutBefore.Size = New System.Drawing.Size(290, 24)
        Me.CmbLabelLayoutBefore.TabIndex = 6
        Me.CmbLabelLayoutBefore.UseKeyFocusEnter = False
        Me.CmbLabelLayoutBefore.UseKeyFocusTab = True
        '
        'LblHLabelLayoutBefore
        '
        Me.LblHLabelLayoutBefore.AutoSize = True
        Me.LblHLabelLayoutBefore.Location = New System.Drawing.Point(8, 125)
        Me.LblHLabelLayoutBefore.Name = "LblHLabelLayoutBefore"
        Me.LblHLabelLayoutBefore.Size = New System.Drawing.Size(309, 15)
        Me.LblHLabelLayoutBefore.TabIndex = 66
        Me.LblHLabelLayoutBefore.Text = "期日前投票受付時に使用するラベルのレイアウト名"
        '
        'TxtPrintOathLabelRepresentBefore
        '
        Me.TxtPrintOathLabelRepresentBefore.BackColor = System.Drawing.Color.White
        Me.TxtPrintOathLabelRepresentBefore.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.TxtPrintOathLabelRepresentBefore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtPrintOathLabelRepresentBefore.FocusAllSelect = False
        Me.TxtPrintOathLabelRepresentBefore.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtPrintOathLabelRepresentBefore.ForeColor = System.Drawing.Color.Black
        Me.TxtPrintOathLabelRepresentBefore.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.TxtPrintOathLabelRepresentBefore.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtPrintOathLabelRepresentBefore.Location = New System.Drawing.Point(609, 83)
        Me.TxtPrintOathLabelRepresentBefore.Name = "TxtPrintOathLabelRepresentBefore"
        Me.TxtPrintOathLabelRepresentBefore.NeedValue = False
        Me.TxtPrintOathLabelRepresentBefore.PermitChars = ""
        Me.TxtPrintOathLabelRepresentBefore.Size = New System.Drawing.Size(200, 23)
        Me.TxtPrintOathLabelRepresentBefore.StopEnterBeep = False
        Me.TxtPrintOathLabelRepresentBefore.TabIndex = 5
        Me.TxtPrintOathLabelRepresentBefore.Text = "投票宣誓書"
        Me.TxtPrintOathLabelRepresentBefore.UseFitFont = False
        Me.TxtPrintOathLabelRepresentBefore.UseKeyFocusEnter = False
        Me.TxtPrintOathLabelRepresentBefore.UseKeyFocusTab = True
        Me.TxtPrintOathLabelRepresentBefore.UseReadOnlyColor = True
        '
        'LblHPrintOathLabelRepresentBefore
        '
        Me.LblHPrintOathLabelRepresentBefore.AutoSize = True
        Me.LblHPrintOathLabelRepresentBefore.Location = New System.Drawing.Point(434, 85)
        Me.LblHPrintOathLabelRepresentBefore.Name = "LblHPrintOathLabelRepresentBefore"
        Me.LblHPrintOathLabelRepresentBefore.Size = New System.Drawing.Size(169, 15)
        Me.LblHPrintOathLabelRepresentBefore.TabIndex = 64
        Me.LblHPrintOathLabelRepresentBefore.Text = "代表発行時の選挙名表示"
        '
        'PnlPrintOathLabelBefore
        '
        Me.PnlPrintOathLabelBefore.Controls.Add(Me.RdoPrintOathLabelBefore2)
        Me.PnlPrintOathLabelBefore.Controls.Add(Me.RdoPrintOathLabelBefore1)
        Me.PnlPrintOathLabelBefore.Controls.Add(Me.RdoPrintOathLabelBefore0)
        Me.PnlPrintOathLabelBefore.Location = New System.Drawing.Point(429, 53)
        Me.PnlPrintOathLabelBefore.Name = "PnlPrintOathLabelBefore"
        Me.PnlPrintOathLabelBefore.Size = New System.Drawing.Size(380, 24)
        Me.PnlPrintOathLabelBefore.TabIndex = 4
        Me.PnlPrintOathLabelBefore.Tag = "TxtPrintOathLabelRepresentBefore"
        '
        'RdoPrintOathLabelBefore2
        '
        Me.RdoPrintOathLabelBefore2.AutoSize = True
        Me.RdoPrintOathLabelBefore2.Location = New System.Drawing.Point(198, 3)
        Me.RdoPrintOathLabelBefore2.Name = "RdoPrintOathLabelBefore2"
        Me.RdoPrintOathLabelBefore2.Size = New System.Drawing.Size(85, 19)
        Me.RdoPrintOathLabelBefore2.TabIndex = 2
        Me.RdoPrintOathLabelBefore2.TabStop = True
        Me.RdoPrintOathLabelBefore2.Tag = "2"
        Me.RdoPrintOathLabelBefore2.Text = "代表発行"
        Me.RdoPrintOathLabelBefore2.UseVisualStyleBackColor = True
        '
        'RdoPrintOathLabelBefore1
        '
        Me.RdoPrintOathLabelBefore1.AutoSize = True
        Me.RdoPrintOathLabelBefore1.Location = New System.Drawing.Point(107, 3)
        Me.RdoPrintOathLabelBefore1.Name = "RdoPrintOathLabelBefore1"
        Me.RdoPrintOathLabelBefore1.Size = New System.Drawing.Size(85, 19)
        Me.RdoPrintOathLabelBefore1.TabIndex = 1
        Me.RdoPrintOathLabelBefore1.TabStop = True
        Me.RdoPrintOathLabelBefore1.Tag = "1"
        Me.RdoPrintOathLabelBefore1.Text = "個別発行"
        Me.RdoPrintOathLabelBefore1.UseVisualStyleBackColor = True
        '
        'RdoPrintOathLabelBefore0
        '
        Me.RdoPrintOathLabelBefore0.AutoSize = True
        Me.RdoPrintOathLabelBefore0.Location = New System.Drawing.Point(10, 3)
        Me.RdoPrintOathLabelBefore0.Name = "RdoPrintOathLabelBefore0"
        Me.RdoPrintOathLabelBefore0.Size = New System.Drawing.Size(91, 19)
        Me.RdoPrintOathLabelBefore0.TabIndex = 0
        Me.RdoPrintOathLabelBefore0.TabStop = True
        Me.RdoPrintOathLabelBefore0.Tag = "0"
        Me.RdoPrintOathLabelBefore0.Text = "発行しない"
        Me.RdoPrintOathLabelBefore0.UseVisualStyleBackColor = True
        '
        'CmbAcceptRestrictBefore
        '
        Me.CmbAcceptRestrictBefore.BackColor = System.Drawing.Color.White
        Me.CmbAcceptRestrictBefore.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.CmbAcceptRestrictBefore.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAcceptRestrictBefore.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbAcceptRestrictBefore.ForeColor = System.Drawing.Color.Black
        Me.CmbAcceptRestrictBefore.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.CmbAcceptRestrictBefore.FormattingEnabled = True
        Me.CmbAcceptRestrictBefore.Location = New System.Drawing.Point(167, 81)
        Me.CmbAcceptRestrictBefore.Name = "CmbAcceptRestrictBefore"
        Me.CmbAcceptRestrictBefore.NeedValue = False
        Me.CmbAcceptRestrictBefore.Size = New System.Drawing.Size(234, 24)
        Me.CmbAcceptRestrictBefore.TabIndex = 2
        Me.CmbAcceptRestrictBefore.UseKeyFocusEnter = False
        Me.CmbAcceptRestrictBefore.UseKeyFocusTab = True
        '
        'LblHAcceptRestrictBefore
        '
        Me.LblHAcceptRestrictBefore.AutoSize = True
        Me.LblHAcceptRestrictBefore.Location = New System.Drawing.Point(18, 85)
        Me.LblHAcceptRestrictBefore.Name = "LblHAcceptRestrictBefore"
        Me.LblHAcceptRestrictBefore.Size = New System.Drawing.Size(143, 15)
        Me.LblHAcceptRestrictBefore.TabIndex = 60
        Me.LblHAcceptRestrictBefore.Text = "受付できる選挙の指定"
        '
        'ChkAcceptVoteBefore
        '
        Me.ChkAcceptVoteBefore.AutoSize = True
        Me.ChkAcceptVoteBefore.Location = New System.Drawing.Point(21, 58)
        Me.ChkAcceptVoteBefore.Name = "ChkAcceptVoteBefore"
        Me.ChkAcceptVoteBefore.Size = New System.Drawing.Size(121, 19)
        Me.ChkAcceptVoteBefore.TabIndex = 1
        Me.ChkAcceptVoteBefore.Text = "投票受付を行う"
        Me.ChkAcceptVoteBefore.UseVisualStyleBackColor = True
        '
        'ChkCheckListBefore
        '
        Me.ChkCheckListBefore.AutoSize = True
        Me.ChkCheckListBefore.Location = New System.Drawing.Point(21, 33)
        Me.ChkCheckListBefore.Name = "ChkCheckListBefore"
        Me.ChkCheckListBefore.Size = New System.Drawing.Size(163, 19)
        Me.ChkCheckListBefore.TabIndex = 0
        Me.ChkCheckListBefore.Text = "名簿対照の受付を行う"
        Me.ChkCheckListBefore.UseVisualStyleBackColor = True
        '
        'LblHAcceptBefore
        '
        Me.LblHAcceptBefore.AutoSize = True
        Me.LblHAcceptBefore.Location = New System.Drawing.Point(8, 7)
        Me.LblHAcceptBefore.Name = "LblHAcceptBefore"
        Me.LblHAcceptBefore.Size = New System.Drawing.Size(169, 15)
        Me.LblHAcceptBefore.TabIndex = 57
        Me.LblHAcceptBefore.Text = "期日前投票受付時の設定"
        '
        'PnlEditPrinter
        '
        Me.PnlEditPrinter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlEditPrinter.Controls.Add(Me.txtLabelMdbFilename)
        Me.PnlEditPrinter.Controls.Add(Me.lblMdbFile)
        Me.PnlEditPrinter.Controls.Add(Me.CmbmLabelPrinterName)
        Me.PnlEditPrinter.Controls.Add(Me.LblHLabelPrinterName)
        Me.PnlEditPrinter.Controls.Add(Me.CmbPrinterName)
        Me.PnlEditPrinter.Controls.Add(Me.LblHPrinterName)
        Me.PnlEditPrinter.Location = New System.Drawing.Point(12, 518)
        Me.PnlEditPrinter.Name = "PnlEditPrinter"
        Me.PnlEditPrinter.Size = New System.Drawing.Size(830, 73)
        Me.PnlEditPrinter.TabIndex = 8
        '
        'txtLabelMdbFilename
        '
        Me.txtLabelMdbFilename.BackColor = System.Drawing.Color.White
        Me.txtLabelMdbFilename.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.txtLabelMdbFilename.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLabelMdbFilename.FocusAllSelect = False
        Me.txtLabelMdbFilename.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLabelMdbFilename.ForeColor = System.Drawing.Color.Black
        Me.txtLabelMdbFilename.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.txtLabelMdbFilename.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtLabelMdbFilename.Location = New System.Drawing.Point(622, 40)
        Me.txtLabelMdbFilename.Name = "txtLabelMdbFilename"
        Me.txtLabelMdbFilename.NeedValue = False
        Me.txtLabelMdbFilename.PermitChars = ""
        Me.txtLabelMdbFilename.Size = New System.Drawing.Size(200, 23)
        Me.txtLabelMdbFilename.StopEnterBeep = False
        Me.txtLabelMdbFilename.TabIndex = 67
        Me.txtLabelMdbFilename.Text = "label2000.mdb"
        Me.txtLabelMdbFilename.UseFitFont = False
        Me.txtLabelMdbFilename.UseKeyFocusEnter = False
        Me.txtLabelMdbFilename.UseKeyFocusTab = True
        Me.txtLabelMdbFilename.UseReadOnlyColor = True
        Me.txtLabelMdbFilename.Visible = False
        '
        'lblMdbFile
        '
        Me.lblMdbFile.AutoSize = True
        Me.lblMdbFile.Location = New System.Drawing.Point(624, 12)
        Me.lblMdbFile.Name = "lblMdbFile"
        Me.lblMdbFile.Size = New System.Drawing.Size(194, 15)
        Me.lblMdbFile.TabIndex = 65
        Me.lblMdbFile.Text = "ラベル印刷に使用するファイル名"
        Me.lblMdbFile.Visible = False
        '
        'CmbmLabelPrinterName
        '
        Me.CmbmLabelPrinterName.BackColor = System.Drawing.Color.White
        Me.CmbmLabelPrinterName.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.CmbmLabelPrinterName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbmLabelPrinterName.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbmLabelPrinterName.ForeColor = System.Drawing.Color.Black
        Me.CmbmLabelPrinterName.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.CmbmLabelPrinterName.FormattingEnabled = True
        Me.CmbmLabelPrinterName.Location = New System.Drawing.Point(234, 40)
        Me.CmbmLabelPrinterName.Name = "CmbmLabelPrinterName"
        Me.CmbmLabelPrinterName.NeedValue = False
        Me.CmbmLabelPrinterName.Size = New System.Drawing.Size(379, 24)
        Me.CmbmLabelPrinterName.TabIndex = 1
        Me.CmbmLabelPrinterName.UseKeyFocusEnter = False
        Me.CmbmLabelPrinterName.UseKeyFocusTab = True
        '
        'LblHLabelPrinterName
        '
        Me.LblHLabelPrinterName.AutoSize = True
        Me.LblHLabelPrinterName.Location = New System.Drawing.Point(11, 44)
        Me.LblHLabelPrinterName.Name = "LblHLabelPrinterName"
        Me.LblHLabelPrinterName.Size = New System.Drawing.Size(217, 15)
        Me.LblHLabelPrinterName.TabIndex = 62
        Me.LblHLabelPrinterName.Text = "ラベルの印刷に使用するプリンター名"
        '
        'CmbPrinterName
        '
        Me.CmbPrinterName.BackColor = System.Drawing.Color.White
        Me.CmbPrinterName.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.CmbPrinterName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPrinterName.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbPrinterName.ForeColor = System.Drawing.Color.Black
        Me.CmbPrinterName.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.CmbPrinterName.FormattingEnabled = True
        Me.CmbPrinterName.Location = New System.Drawing.Point(234, 8)
        Me.CmbPrinterName.Name = "CmbPrinterName"
        Me.CmbPrinterName.NeedValue = False
        Me.CmbPrinterName.Size = New System.Drawing.Size(379, 24)
        Me.CmbPrinterName.TabIndex = 0
        Me.CmbPrinterName.UseKeyFocusEnter = False
        Me.CmbPrinterName.UseKeyFocusTab = True
        '
        'LblHPrinterName
        '
        Me.LblHPrinterName.AutoSize = True
        Me.LblHPrinterName.Location = New System.Drawing.Point(8, 12)
        Me.LblHPrinterName.Name = "LblHPrinterName"
        Me.LblHPrinterName.Size = New System.Drawing.Size(213, 15)
        Me.LblHPrinterName.TabIndex = 60
        Me.LblHPrinterName.Text = "通常の印刷に使用するプリンター名"
        '
        'LblHUseTerminal
        '
        Me.LblHUseTerminal.AutoSize = True
        Me.LblHUseTerminal.Location = New System.Drawing.Point(9, 31)
        Me.LblHUseTerminal.Name = "LblHUseTerminal"
        Me.LblHUseTerminal.Size = New System.Drawing.Size(199, 15)
        Me.LblHUseTerminal.TabIndex = 10
        Me.LblHUseTerminal.Text = "現在設定を使用している端末名"
        '
        'LblUseTerminal
        '
        Me.LblUseTerminal.AutoSize = True
        Me.LblUseTerminal.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblUseTerminal.Location = New System.Drawing.Point(214, 30)
        Me.LblUseTerminal.Name = "LblUseTerminal"
        Me.LblUseTerminal.Size = New System.Drawing.Size(276, 16)
        Me.LblUseTerminal.TabIndex = 11
        Me.LblUseTerminal.Text = "ABCDEFGHIJKLMNＯＰＱＲＳＴＵＶWXYZ"
        '
        'PnlEditExecute
        '
        Me.PnlEditExecute.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlEditExecute.Controls.Add(Me.CmbPollCode)
        Me.PnlEditExecute.Controls.Add(Me.LblHPollCode)
        Me.PnlEditExecute.Location = New System.Drawing.Point(12, 88)
        Me.PnlEditExecute.Name = "PnlEditExecute"
        Me.PnlEditExecute.Size = New System.Drawing.Size(622, 34)
        Me.PnlEditExecute.TabIndex = 3
        '
        'CmbPollCode
        '
        Me.CmbPollCode.BackColor = System.Drawing.Color.White
        Me.CmbPollCode.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.CmbPollCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPollCode.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbPollCode.ForeColor = System.Drawing.Color.Black
        Me.CmbPollCode.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.CmbPollCode.FormattingEnabled = True
        Me.CmbPollCode.Location = New System.Drawing.Point(262, 3)
        Me.CmbPollCode.Name = "CmbPollCode"
        Me.CmbPollCode.NeedValue = False
        Me.CmbPollCode.Size = New System.Drawing.Size(351, 27)
        Me.CmbPollCode.TabIndex = 0
        Me.CmbPollCode.UseKeyFocusEnter = False
        Me.CmbPollCode.UseKeyFocusTab = True
        '
        'LblHPollCode
        '
        Me.LblHPollCode.AutoSize = True
        Me.LblHPollCode.Location = New System.Drawing.Point(11, 9)
        Me.LblHPollCode.Name = "LblHPollCode"
        Me.LblHPollCode.Size = New System.Drawing.Size(177, 15)
        Me.LblHPollCode.TabIndex = 0
        Me.LblHPollCode.Text = "当日投票を受付する投票所"
        '
        'PnlButton
        '
        Me.PnlButton.Controls.Add(Me.BtnSetTerminal)
        Me.PnlButton.Controls.Add(Me.BtnUpdate)
        Me.PnlButton.Controls.Add(Me.BtnCancel)
        Me.PnlButton.Controls.Add(Me.BtnSetConnect)
        Me.PnlButton.Controls.Add(Me.BtnClose)
        Me.PnlButton.Location = New System.Drawing.Point(12, 603)
        Me.PnlButton.Name = "PnlButton"
        Me.PnlButton.Size = New System.Drawing.Size(830, 36)
        Me.PnlButton.TabIndex = 9
        '
        'BtnSetTerminal
        '
        Me.BtnSetTerminal.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSetTerminal.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSetTerminal.BackFocusImage = Nothing
        Me.BtnSetTerminal.DisenabledImage = Nothing
        Me.BtnSetTerminal.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSetTerminal.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSetTerminal.ForeColor = System.Drawing.Color.White
        Me.BtnSetTerminal.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnSetTerminal.Image = CType(resources.GetObject("BtnSetTerminal.Image"), System.Drawing.Image)
        Me.BtnSetTerminal.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnSetTerminal.IsInvertView = False
        Me.BtnSetTerminal.Location = New System.Drawing.Point(390, 0)
        Me.BtnSetTerminal.Name = "BtnSetTerminal"
        Me.BtnSetTerminal.PaintFocusFrame = True
        Me.BtnSetTerminal.Size = New System.Drawing.Size(110, 36)
        Me.BtnSetTerminal.TabIndex = 2
        Me.BtnSetTerminal.Text = "管轄区設定"
        Me.BtnSetTerminal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSetTerminal.UseKeyFocusArrow = False
        Me.BtnSetTerminal.UseKeyFocusEnter = False
        Me.BtnSetTerminal.UseKeyFocusTab = True
        Me.BtnSetTerminal.UseVisualStyleBackColor = False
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
        Me.BtnUpdate.Location = New System.Drawing.Point(0, 0)
        Me.BtnUpdate.Name = "BtnUpdate"
        Me.BtnUpdate.PaintFocusFrame = True
        Me.BtnUpdate.Size = New System.Drawing.Size(100, 36)
        Me.BtnUpdate.TabIndex = 0
        Me.BtnUpdate.Text = "更新"
        Me.BtnUpdate.UseKeyFocusArrow = False
        Me.BtnUpdate.UseKeyFocusEnter = False
        Me.BtnUpdate.UseKeyFocusTab = True
        Me.BtnUpdate.UseVisualStyleBackColor = False
        '
        'BtnCancel
        '
        Me.BtnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnCancel.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnCancel.BackFocusImage = Nothing
        Me.BtnCancel.DisenabledImage = Nothing
        Me.BtnCancel.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCancel.ForeColor = System.Drawing.Color.White
        Me.BtnCancel.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnCancel.Image = CType(resources.GetObject("BtnCancel.Image"), System.Drawing.Image)
        Me.BtnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnCancel.IsInvertView = False
        Me.BtnCancel.Location = New System.Drawing.Point(132, 0)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.PaintFocusFrame = True
        Me.BtnCancel.Size = New System.Drawing.Size(100, 36)
        Me.BtnCancel.TabIndex = 1
        Me.BtnCancel.Text = "キャンセル  "
        Me.BtnCancel.UseKeyFocusArrow = False
        Me.BtnCancel.UseKeyFocusEnter = False
        Me.BtnCancel.UseKeyFocusTab = True
        Me.BtnCancel.UseVisualStyleBackColor = False
        '
        'BtnSetConnect
        '
        Me.BtnSetConnect.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSetConnect.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnSetConnect.BackFocusImage = Nothing
        Me.BtnSetConnect.DisenabledImage = Nothing
        Me.BtnSetConnect.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSetConnect.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSetConnect.ForeColor = System.Drawing.Color.White
        Me.BtnSetConnect.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnSetConnect.Image = CType(resources.GetObject("BtnSetConnect.Image"), System.Drawing.Image)
        Me.BtnSetConnect.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnSetConnect.IsInvertView = False
        Me.BtnSetConnect.Location = New System.Drawing.Point(530, 0)
        Me.BtnSetConnect.Name = "BtnSetConnect"
        Me.BtnSetConnect.PaintFocusFrame = True
        Me.BtnSetConnect.Size = New System.Drawing.Size(130, 36)
        Me.BtnSetConnect.TabIndex = 3
        Me.BtnSetConnect.Text = "接続設定の編集"
        Me.BtnSetConnect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSetConnect.UseKeyFocusArrow = False
        Me.BtnSetConnect.UseKeyFocusEnter = False
        Me.BtnSetConnect.UseKeyFocusTab = True
        Me.BtnSetConnect.UseVisualStyleBackColor = False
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
        Me.BtnClose.Location = New System.Drawing.Point(730, 0)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.PaintFocusFrame = True
        Me.BtnClose.Size = New System.Drawing.Size(100, 36)
        Me.BtnClose.TabIndex = 4
        Me.BtnClose.Text = "閉じる"
        Me.BtnClose.UseKeyFocusArrow = False
        Me.BtnClose.UseKeyFocusEnter = False
        Me.BtnClose.UseKeyFocusTab = True
        Me.BtnClose.UseVisualStyleBackColor = False
        '
        'PnlUseTerminal
        '
        Me.PnlUseTerminal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlUseTerminal.Controls.Add(Me.ChkUseTerminalPluralWard)
        Me.PnlUseTerminal.Location = New System.Drawing.Point(640, 88)
        Me.PnlUseTerminal.Name = "PnlUseTerminal"
        Me.PnlUseTerminal.Size = New System.Drawing.Size(202, 74)
        Me.PnlUseTerminal.TabIndex = 5
        '
        '端末情報登録
        '
        Me.ClientSize = New System.Drawing.Size(854, 651)
        Me.Controls.Add(Me.PnlUseTerminal)
        Me.Controls.Add(Me.PnlButton)
        Me.Controls.Add(Me.PnlEditExecute)
        Me.Controls.Add(Me.LblUseTerminal)
        Me.Controls.Add(Me.LblHUseTerminal)
        Me.Controls.Add(Me.PnlEditPrinter)
        Me.Controls.Add(Me.PnlEditBefore)
        Me.Controls.Add(Me.PnlEditAbsent)
        Me.Controls.Add(Me.PnlEditAcceptPlace)
        Me.Controls.Add(Me.BtnEdit)
        Me.Controls.Add(Me.BtnSet)
        Me.Controls.Add(Me.CmbTerminal)
        Me.Controls.Add(Me.LblComputer)
        Me.Controls.Add(Me.LblHComputer)
        Me.Controls.Add(Me.LblHTerminal)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "端末情報登録"
        Me.Text = "端末情報登録"
        Me.PnlEditAcceptPlace.ResumeLayout(False)
        Me.PnlEditAcceptPlace.PerformLayout()
        Me.PnlEditAbsent.ResumeLayout(False)
        Me.PnlEditAbsent.PerformLayout()
        Me.PnlPrintOathLabelAbsentS.ResumeLayout(False)
        Me.PnlPrintOathLabelAbsentS.PerformLayout()
        Me.PnlPrintOathLabelAbsent.ResumeLayout(False)
        Me.PnlPrintOathLabelAbsent.PerformLayout()
        Me.PnlEditBefore.ResumeLayout(False)
        Me.PnlEditBefore.PerformLayout()
        Me.PnlPrintOathLabelBefore.ResumeLayout(False)
        Me.PnlPrintOathLabelBefore.PerformLayout()
        Me.PnlEditPrinter.ResumeLayout(False)
        Me.PnlEditPrinter.PerformLayout()
        Me.PnlEditExecute.ResumeLayout(False)
        Me.PnlEditExecute.PerformLayout()
        Me.PnlButton.ResumeLayout(False)
        Me.PnlUseTerminal.ResumeLayout(False)
        Me.PnlUseTerminal.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblHTerminal As Label
    Friend WithEvents LblHComputer As Label
    Friend WithEvents LblComputer As Label
    Friend WithEvents CmbTerminal As ControlBasisCombobox
    Friend WithEvents BtnSet As ControlBasisButton
    Friend WithEvents BtnEdit As ControlBasisButton
    Friend WithEvents PnlEditAcceptPlace As Panel
    Friend WithEvents LblHAcceptPlaceCode As Label
    Friend WithEvents CmbAcceptPlaceCode As ControlBasisCombobox
    Friend WithEvents PnlEditAbsent As Panel
    Friend WithEvents CmbLabelLayoutAbsent As ControlBasisCombobox
    Friend WithEvents TxtPrintOathLabelRepresentNameS As ControlBasisTextbox
    Friend WithEvents LblHPrintOathLabelRepresentNameS As Label
    Friend WithEvents LblHPrintOathLabelAbsentS As Label
    Friend WithEvents PnlPrintOathLabelAbsentS As Panel
    Friend WithEvents RdoPrintOathLabelAbsentS2 As RadioButton
    Friend WithEvents RdoPrintOathLabelAbsentS1 As RadioButton
    Friend WithEvents RdoPrintOathLabelAbsentS0 As RadioButton
    Friend WithEvents ChkPrintLabelAbsentS As CheckBox
    Friend WithEvents LblHLabelAbsentS As Label
    Friend WithEvents LblHLabelLayoutAbsent As Label
    Friend WithEvents TxtPrintOathLabelRepresentName As ControlBasisTextbox
    Friend WithEvents LblPrintOathLabelRepresentName As Label
    Friend WithEvents LblHPrintOathLabelAbsent As Label
    Friend WithEvents PnlPrintOathLabelAbsent As Panel
    Friend WithEvents RdoPrintOathLabelAbsent2 As RadioButton
    Friend WithEvents RdoPrintOathLabelAbsent1 As RadioButton
    Friend WithEvents RdoPrintOathLabelAbsent0 As RadioButton
    Friend WithEvents ChkPrintLabelAbsent As CheckBox
    Friend WithEvents LblHLabelAbsent As Label
    Friend WithEvents PnlEditBefore As Panel
    Friend WithEvents CmbLabelLayoutBefore As ControlBasisCombobox
    Friend WithEvents LblHLabelLayoutBefore As Label
    Friend WithEvents TxtPrintOathLabelRepresentBefore As ControlBasisTextbox
    Friend WithEvents LblHPrintOathLabelRepresentBefore As Label
    Friend WithEvents PnlPrintOathLabelBefore As Panel
    Friend WithEvents RdoPrintOathLabelBefore2 As RadioButton
    Friend WithEvents RdoPrintOathLabelBefore1 As RadioButton
    Friend WithEvents RdoPrintOathLabelBefore0 As RadioButton
    Friend WithEvents CmbAcceptRestrictBefore As ControlBasisCombobox
    Friend WithEvents LblHAcceptRestrictBefore As Label
    Friend WithEvents ChkAcceptVoteBefore As CheckBox
    Friend WithEvents ChkCheckListBefore As CheckBox
    Friend WithEvents LblHAcceptBefore As Label
    Friend WithEvents PnlEditPrinter As Panel
    Friend WithEvents CmbmLabelPrinterName As ControlBasisCombobox
    Friend WithEvents LblHLabelPrinterName As Label
    Friend WithEvents CmbPrinterName As ControlBasisCombobox
    Friend WithEvents LblHPrinterName As Label
    Friend WithEvents LblHUseTerminal As Label
    Friend WithEvents LblUseTerminal As Label
    Friend WithEvents PnlEditExecute As Panel
    Friend WithEvents CmbPollCode As ControlBasisCombobox
    Friend WithEvents LblHPollCode As Label
    Friend WithEvents PnlButton As Panel
    Friend WithEvents BtnUpdate As ControlBasisButton
    Friend WithEvents BtnCancel As ControlBasisButton
    Friend WithEvents BtnSetConnect As ControlBasisButton
    Friend WithEvents BtnClose As ControlBasisButton
    Friend WithEvents ChkPrintLabelBefore As CheckBox
    Friend WithEvents BtnSetTerminal As ControlBasisButton
    Friend WithEvents ChkUseTerminalPluralWard As CheckBox
    Friend WithEvents PnlUseTerminal As Panel
    Friend WithEvents chkBA7N As System.Windows.Forms.CheckBox
    Friend WithEvents txtLabelMdbFilename As ControlBasisTextbox
    Friend WithEvents lblMdbFile As System.Windows.Forms.Label
    Friend WithEvents cmbCoopExc As ControlBasisCombobox
End Class
