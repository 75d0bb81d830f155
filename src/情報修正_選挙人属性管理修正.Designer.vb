<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 情報修正_選挙人属性管理修正
    Inherits Mirenia.情報修正_Basis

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(情報修正_選挙人属性管理修正))
        Me.BtnClose = New Mirenia.ControlBasisButton()
        Me.BtnUpdate = New Mirenia.ControlBasisButton()
        Me.BtnDelete = New Mirenia.ControlBasisButton()
        Me.GrpLimit = New System.Windows.Forms.GroupBox()
        Me.txtLimit = New Mirenia.ControlBasisTextbox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtKday = New Mirenia.ControlBasisTextboxDate()
        Me.BtnLimit = New Mirenia.ControlBasisButton()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtUdai = New Mirenia.ControlBasisTextboxDate()
        Me.GrpDairi = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RdoSelect2 = New Mirenia.ControlBasisRadioButton()
        Me.RdoSelect1 = New Mirenia.ControlBasisRadioButton()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtTDay = New Mirenia.ControlBasisTextboxDate()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtDBday = New Mirenia.ControlBasisTextboxDate()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtDAddr = New Mirenia.ControlBasisTextbox()
        Me.txtDTel = New Mirenia.ControlBasisTextbox()
        Me.txtDName = New Mirenia.ControlBasisTextbox()
        Me.PnlPersonal = New Mirenia.CustomPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnClear = New Mirenia.ControlBasisButton()
        Me.btnSearchPeople = New Mirenia.ControlBasisButton()
        Me.cmbSex = New System.Windows.Forms.ComboBox()
        Me.txtGyo = New Mirenia.ControlBasisTextbox()
        Me.lblGyo = New System.Windows.Forms.Label()
        Me.txtPage = New Mirenia.ControlBasisTextbox()
        Me.lblPage = New System.Windows.Forms.Label()
        Me.txtBosatu = New Mirenia.ControlBasisTextbox()
        Me.lblBosatu = New System.Windows.Forms.Label()
        Me.txtAtenaNo = New Mirenia.ControlBasisTextbox()
        Me.LblAtenaNo = New System.Windows.Forms.Label()
        Me.txtAddress2 = New Mirenia.ControlBasisTextbox()
        Me.txtAddress1 = New Mirenia.ControlBasisTextbox()
        Me.LblHAddress = New System.Windows.Forms.Label()
        Me.LblHSex = New System.Windows.Forms.Label()
        Me.txtAge = New Mirenia.ControlBasisTextbox()
        Me.LblHAge = New System.Windows.Forms.Label()
        Me.txtBirthday = New Mirenia.ControlBasisTextboxDate()
        Me.LblHBirthday = New System.Windows.Forms.Label()
        Me.txtNameKanji = New Mirenia.ControlBasisTextbox()
        Me.LblHNameKanji = New System.Windows.Forms.Label()
        Me.txtNameKana = New Mirenia.ControlBasisTextbox()
        Me.LblHNameKana = New System.Windows.Forms.Label()
        Me.CmbPollCode = New Mirenia.ControlBasisCombobox()
        Me.LblHPollsName = New System.Windows.Forms.Label()
        Me.LblAttribute = New System.Windows.Forms.Label()
        Me.GrpLimit.SuspendLayout()
        Me.GrpDairi.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.PnlPersonal.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnClose
        '
        Me.BtnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnClose.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnClose.BackFocusImage = Nothing
        Me.BtnClose.DisenabledImage = Nothing
        Me.BtnClose.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnClose.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnClose.ForeColor = System.Drawing.Color.White
        Me.BtnClose.ForeFocusColor = System.Drawing.Color.Yellow
        Me.BtnClose.Image = CType(resources.GetObject("BtnClose.Image"), System.Drawing.Image)
        Me.BtnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClose.IsInvertView = False
        Me.BtnClose.Location = New System.Drawing.Point(495, 533)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.PaintFocusFrame = True
        Me.BtnClose.Size = New System.Drawing.Size(89, 40)
        Me.BtnClose.TabIndex = 23
        Me.BtnClose.Text = "閉じる"
        Me.BtnClose.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnClose.UseKeyFocusArrow = False
        Me.BtnClose.UseKeyFocusEnter = False
        Me.BtnClose.UseKeyFocusTab = True
        Me.BtnClose.UseVisualStyleBackColor = False
        '
        'BtnUpdate
        '
        Me.BtnUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnUpdate.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnUpdate.BackFocusImage = Nothing
        Me.BtnUpdate.DisenabledImage = Nothing
        Me.BtnUpdate.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnUpdate.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnUpdate.ForeColor = System.Drawing.Color.White
        Me.BtnUpdate.ForeFocusColor = System.Drawing.Color.Yellow
        Me.BtnUpdate.Image = CType(resources.GetObject("BtnUpdate.Image"), System.Drawing.Image)
        Me.BtnUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnUpdate.IsInvertView = False
        Me.BtnUpdate.Location = New System.Drawing.Point(12, 533)
        Me.BtnUpdate.Name = "BtnUpdate"
        Me.BtnUpdate.PaintFocusFrame = True
        Me.BtnUpdate.Size = New System.Drawing.Size(89, 40)
        Me.BtnUpdate.TabIndex = 21
        Me.BtnUpdate.Text = "変更"
        Me.BtnUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnUpdate.UseKeyFocusArrow = False
        Me.BtnUpdate.UseKeyFocusEnter = False
        Me.BtnUpdate.UseKeyFocusTab = True
        Me.BtnUpdate.UseVisualStyleBackColor = False
        '
        'BtnDelete
        '
        Me.BtnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnDelete.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnDelete.BackFocusImage = Nothing
        Me.BtnDelete.DisenabledImage = Nothing
        Me.BtnDelete.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnDelete.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnDelete.ForeColor = System.Drawing.Color.White
        Me.BtnDelete.ForeFocusColor = System.Drawing.Color.Yellow
        Me.BtnDelete.Image = CType(resources.GetObject("BtnDelete.Image"), System.Drawing.Image)
        Me.BtnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnDelete.IsInvertView = False
        Me.BtnDelete.Location = New System.Drawing.Point(134, 533)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.PaintFocusFrame = True
        Me.BtnDelete.Size = New System.Drawing.Size(89, 40)
        Me.BtnDelete.TabIndex = 22
        Me.BtnDelete.Text = "削除"
        Me.BtnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnDelete.UseKeyFocusArrow = False
        Me.BtnDelete.UseKeyFocusEnter = False
        Me.BtnDelete.UseKeyFocusTab = True
        Me.BtnDelete.UseVisualStyleBackColor = False
        '
        'GrpLimit
        '
        Me.GrpLimit.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GrpLimit.Controls.Add(Me.txtLimit)
        Me.GrpLimit.Controls.Add(Me.Label1)
        Me.GrpLimit.Controls.Add(Me.Label17)
        Me.GrpLimit.Controls.Add(Me.txtKday)
        Me.GrpLimit.Controls.Add(Me.BtnLimit)
        Me.GrpLimit.Controls.Add(Me.Label19)
        Me.GrpLimit.Controls.Add(Me.txtUdai)
        Me.GrpLimit.Location = New System.Drawing.Point(12, 426)
        Me.GrpLimit.Name = "GrpLimit"
        Me.GrpLimit.Size = New System.Drawing.Size(572, 98)
        Me.GrpLimit.TabIndex = 2
        Me.GrpLimit.TabStop = False
        Me.GrpLimit.Text = "証明書有効期限"
        '
        'txtLimit
        '
        Me.txtLimit.BackColor = System.Drawing.Color.White
        Me.txtLimit.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtLimit.FocusAllSelect = False
        Me.txtLimit.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimit.ForeColor = System.Drawing.Color.Black
        Me.txtLimit.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtLimit.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtLimit.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtLimit.Location = New System.Drawing.Point(249, 18)
        Me.txtLimit.Name = "txtLimit"
        Me.txtLimit.NeedValue = False
        Me.txtLimit.PermitChars = ""
        Me.txtLimit.Size = New System.Drawing.Size(43, 22)
        Me.txtLimit.StopEnterBeep = False
        Me.txtLimit.TabIndex = 99
        Me.txtLimit.TabStop = False
        Me.txtLimit.Text = "7"
        Me.txtLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtLimit.UseFitFont = False
        Me.txtLimit.UseKeyFocusEnter = False
        Me.txtLimit.UseKeyFocusTab = False
        Me.txtLimit.UseReadOnlyColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(176, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 15)
        Me.Label1.TabIndex = 155
        Me.Label1.Text = "有効期間　　　　　　年"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(332, 40)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(67, 15)
        Me.Label17.TabIndex = 153
        Me.Label17.Text = "有効期限"
        '
        'txtKday
        '
        Me.txtKday.BackColor = System.Drawing.Color.White
        Me.txtKday.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtKday.FocusAllSelect = False
        Me.txtKday.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtKday.ForeColor = System.Drawing.Color.Black
        Me.txtKday.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtKday.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtKday.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtKday.Location = New System.Drawing.Point(53, 57)
        Me.txtKday.MaxLength = 20
        Me.txtKday.Name = "txtKday"
        Me.txtKday.NeedValue = False
        Me.txtKday.PermitChars = ""
        Me.txtKday.Size = New System.Drawing.Size(171, 29)
        Me.txtKday.StopEnterBeep = False
        Me.txtKday.TabIndex = 18
        Me.txtKday.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtKday.UseFitFont = False
        Me.txtKday.UseKeyFocusEnter = False
        Me.txtKday.UseKeyFocusTab = True
        Me.txtKday.UseReadOnlyColor = True
        '
        'BtnLimit
        '
        Me.BtnLimit.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnLimit.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnLimit.BackFocusImage = Nothing
        Me.BtnLimit.DisenabledImage = Nothing
        Me.BtnLimit.FlatAppearance.BorderSize = 0
        Me.BtnLimit.FocusFont = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnLimit.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnLimit.ForeColor = System.Drawing.Color.White
        Me.BtnLimit.ForeFocusColor = System.Drawing.Color.Yellow
        Me.BtnLimit.IsInvertView = False
        Me.BtnLimit.Location = New System.Drawing.Point(250, 55)
        Me.BtnLimit.Name = "BtnLimit"
        Me.BtnLimit.PaintFocusFrame = True
        Me.BtnLimit.Size = New System.Drawing.Size(42, 32)
        Me.BtnLimit.TabIndex = 19
        Me.BtnLimit.Text = "→"
        Me.BtnLimit.UseKeyFocusArrow = False
        Me.BtnLimit.UseKeyFocusEnter = False
        Me.BtnLimit.UseKeyFocusTab = True
        Me.BtnLimit.UseVisualStyleBackColor = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(50, 39)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(82, 15)
        Me.Label19.TabIndex = 152
        Me.Label19.Text = "交付年月日"
        '
        'txtUdai
        '
        Me.txtUdai.BackColor = System.Drawing.Color.White
        Me.txtUdai.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtUdai.FocusAllSelect = False
        Me.txtUdai.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUdai.ForeColor = System.Drawing.Color.Black
        Me.txtUdai.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtUdai.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtUdai.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtUdai.Location = New System.Drawing.Point(335, 58)
        Me.txtUdai.MaxLength = 20
        Me.txtUdai.Name = "txtUdai"
        Me.txtUdai.NeedValue = False
        Me.txtUdai.PermitChars = ""
        Me.txtUdai.Size = New System.Drawing.Size(171, 29)
        Me.txtUdai.StopEnterBeep = False
        Me.txtUdai.TabIndex = 20
        Me.txtUdai.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtUdai.UseFitFont = False
        Me.txtUdai.UseKeyFocusEnter = False
        Me.txtUdai.UseKeyFocusTab = True
        Me.txtUdai.UseReadOnlyColor = True
        '
        'GrpDairi
        '
        Me.GrpDairi.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GrpDairi.Controls.Add(Me.GroupBox6)
        Me.GrpDairi.Controls.Add(Me.Label20)
        Me.GrpDairi.Controls.Add(Me.Label21)
        Me.GrpDairi.Controls.Add(Me.Label22)
        Me.GrpDairi.Controls.Add(Me.txtTDay)
        Me.GrpDairi.Controls.Add(Me.Label23)
        Me.GrpDairi.Controls.Add(Me.txtDBday)
        Me.GrpDairi.Controls.Add(Me.Label24)
        Me.GrpDairi.Controls.Add(Me.txtDAddr)
        Me.GrpDairi.Controls.Add(Me.txtDTel)
        Me.GrpDairi.Controls.Add(Me.txtDName)
        Me.GrpDairi.Location = New System.Drawing.Point(12, 262)
        Me.GrpDairi.Name = "GrpDairi"
        Me.GrpDairi.Size = New System.Drawing.Size(572, 157)
        Me.GrpDairi.TabIndex = 1
        Me.GrpDairi.TabStop = False
        Me.GrpDairi.Text = "代理記載人"
        Me.GrpDairi.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RdoSelect2)
        Me.GroupBox6.Controls.Add(Me.RdoSelect1)
        Me.GroupBox6.Location = New System.Drawing.Point(489, 12)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(78, 66)
        Me.GroupBox6.TabIndex = 28
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "適用"
        Me.GroupBox6.Visible = False
        '
        'RdoSelect2
        '
        Me.RdoSelect2.AutoSize = True
        Me.RdoSelect2.BackFocus = System.Drawing.Color.Empty
        Me.RdoSelect2.CheckedBackColor = System.Drawing.Color.Empty
        Me.RdoSelect2.CheckedBackFocus = System.Drawing.Color.Empty
        Me.RdoSelect2.CheckedFocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold)
        Me.RdoSelect2.CheckedFont = New System.Drawing.Font("MS UI Gothic", 11.25!)
        Me.RdoSelect2.CheckedForeColor = System.Drawing.Color.Empty
        Me.RdoSelect2.CheckedForeFocusColor = System.Drawing.Color.Empty
        Me.RdoSelect2.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold)
        Me.RdoSelect2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!)
        Me.RdoSelect2.ForeFocusColor = System.Drawing.Color.Empty
        Me.RdoSelect2.Location = New System.Drawing.Point(17, 39)
        Me.RdoSelect2.Name = "RdoSelect2"
        Me.RdoSelect2.NeedValue = False
        Me.RdoSelect2.Size = New System.Drawing.Size(46, 19)
        Me.RdoSelect2.TabIndex = 17
        Me.RdoSelect2.TabStop = True
        Me.RdoSelect2.Text = "NO"
        Me.RdoSelect2.UseKeyFocusEnter = False
        Me.RdoSelect2.UseKeyFocusTab = True
        Me.RdoSelect2.UseVisualStyleBackColor = True
        '
        'RdoSelect1
        '
        Me.RdoSelect1.AutoSize = True
        Me.RdoSelect1.BackFocus = System.Drawing.Color.Empty
        Me.RdoSelect1.CheckedBackColor = System.Drawing.Color.Empty
        Me.RdoSelect1.CheckedBackFocus = System.Drawing.Color.Empty
        Me.RdoSelect1.CheckedFocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold)
        Me.RdoSelect1.CheckedFont = New System.Drawing.Font("MS UI Gothic", 11.25!)
        Me.RdoSelect1.CheckedForeColor = System.Drawing.Color.Empty
        Me.RdoSelect1.CheckedForeFocusColor = System.Drawing.Color.Empty
        Me.RdoSelect1.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold)
        Me.RdoSelect1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!)
        Me.RdoSelect1.ForeFocusColor = System.Drawing.Color.Empty
        Me.RdoSelect1.Location = New System.Drawing.Point(17, 16)
        Me.RdoSelect1.Name = "RdoSelect1"
        Me.RdoSelect1.NeedValue = False
        Me.RdoSelect1.Size = New System.Drawing.Size(51, 19)
        Me.RdoSelect1.TabIndex = 16
        Me.RdoSelect1.TabStop = True
        Me.RdoSelect1.Text = "YES"
        Me.RdoSelect1.UseKeyFocusEnter = False
        Me.RdoSelect1.UseKeyFocusTab = True
        Me.RdoSelect1.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(332, 127)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(67, 15)
        Me.Label20.TabIndex = 27
        Me.Label20.Text = "電話番号"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(9, 54)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(37, 15)
        Me.Label21.TabIndex = 26
        Me.Label21.Text = "氏名"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(9, 20)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(82, 15)
        Me.Label22.TabIndex = 23
        Me.Label22.Text = "届出年月日"
        '
        'txtTDay
        '
        Me.txtTDay.BackColor = System.Drawing.Color.White
        Me.txtTDay.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtTDay.FocusAllSelect = False
        Me.txtTDay.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTDay.ForeColor = System.Drawing.Color.Black
        Me.txtTDay.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtTDay.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTDay.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtTDay.Location = New System.Drawing.Point(100, 12)
        Me.txtTDay.MaxLength = 20
        Me.txtTDay.Name = "txtTDay"
        Me.txtTDay.NeedValue = False
        Me.txtTDay.PermitChars = ""
        Me.txtTDay.Size = New System.Drawing.Size(171, 31)
        Me.txtTDay.StopEnterBeep = False
        Me.txtTDay.TabIndex = 11
        Me.txtTDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtTDay.UseFitFont = False
        Me.txtTDay.UseKeyFocusEnter = False
        Me.txtTDay.UseKeyFocusTab = True
        Me.txtTDay.UseReadOnlyColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(9, 131)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(67, 15)
        Me.Label23.TabIndex = 21
        Me.Label23.Text = "生年月日"
        '
        'txtDBday
        '
        Me.txtDBday.BackColor = System.Drawing.Color.White
        Me.txtDBday.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtDBday.FocusAllSelect = False
        Me.txtDBday.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDBday.ForeColor = System.Drawing.Color.Black
        Me.txtDBday.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtDBday.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtDBday.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtDBday.Location = New System.Drawing.Point(76, 119)
        Me.txtDBday.MaxLength = 20
        Me.txtDBday.Name = "txtDBday"
        Me.txtDBday.NeedValue = False
        Me.txtDBday.PermitChars = ""
        Me.txtDBday.Size = New System.Drawing.Size(171, 31)
        Me.txtDBday.StopEnterBeep = False
        Me.txtDBday.TabIndex = 14
        Me.txtDBday.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDBday.UseFitFont = False
        Me.txtDBday.UseKeyFocusEnter = False
        Me.txtDBday.UseKeyFocusTab = True
        Me.txtDBday.UseReadOnlyColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(9, 92)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(37, 15)
        Me.Label24.TabIndex = 5
        Me.Label24.Text = "住所"
        '
        'txtDAddr
        '
        Me.txtDAddr.BackColor = System.Drawing.Color.White
        Me.txtDAddr.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtDAddr.FocusAllSelect = False
        Me.txtDAddr.ForeColor = System.Drawing.Color.Black
        Me.txtDAddr.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtDAddr.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtDAddr.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtDAddr.Location = New System.Drawing.Point(76, 88)
        Me.txtDAddr.Name = "txtDAddr"
        Me.txtDAddr.NeedValue = False
        Me.txtDAddr.PermitChars = ""
        Me.txtDAddr.Size = New System.Drawing.Size(489, 24)
        Me.txtDAddr.StopEnterBeep = False
        Me.txtDAddr.TabIndex = 13
        Me.txtDAddr.UseFitFont = False
        Me.txtDAddr.UseKeyFocusEnter = False
        Me.txtDAddr.UseKeyFocusTab = True
        Me.txtDAddr.UseReadOnlyColor = True
        '
        'txtDTel
        '
        Me.txtDTel.BackColor = System.Drawing.Color.White
        Me.txtDTel.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtDTel.FocusAllSelect = False
        Me.txtDTel.ForeColor = System.Drawing.Color.Black
        Me.txtDTel.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtDTel.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtDTel.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtDTel.Location = New System.Drawing.Point(405, 122)
        Me.txtDTel.Name = "txtDTel"
        Me.txtDTel.NeedValue = False
        Me.txtDTel.PermitChars = ""
        Me.txtDTel.Size = New System.Drawing.Size(160, 24)
        Me.txtDTel.StopEnterBeep = False
        Me.txtDTel.TabIndex = 15
        Me.txtDTel.UseFitFont = False
        Me.txtDTel.UseKeyFocusEnter = False
        Me.txtDTel.UseKeyFocusTab = True
        Me.txtDTel.UseReadOnlyColor = True
        '
        'txtDName
        '
        Me.txtDName.BackColor = System.Drawing.Color.White
        Me.txtDName.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtDName.FocusAllSelect = False
        Me.txtDName.ForeColor = System.Drawing.Color.Black
        Me.txtDName.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtDName.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtDName.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtDName.Location = New System.Drawing.Point(76, 50)
        Me.txtDName.Name = "txtDName"
        Me.txtDName.NeedValue = False
        Me.txtDName.PermitChars = ""
        Me.txtDName.Size = New System.Drawing.Size(323, 24)
        Me.txtDName.StopEnterBeep = False
        Me.txtDName.TabIndex = 12
        Me.txtDName.UseFitFont = False
        Me.txtDName.UseKeyFocusEnter = False
        Me.txtDName.UseKeyFocusTab = True
        Me.txtDName.UseReadOnlyColor = True
        '
        'PnlPersonal
        '
        Me.PnlPersonal.BorderColor = System.Drawing.Color.Black
        Me.PnlPersonal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlPersonal.BorderWidth = 1
        Me.PnlPersonal.Controls.Add(Me.Label2)
        Me.PnlPersonal.Controls.Add(Me.btnClear)
        Me.PnlPersonal.Controls.Add(Me.btnSearchPeople)
        Me.PnlPersonal.Controls.Add(Me.cmbSex)
        Me.PnlPersonal.Controls.Add(Me.txtGyo)
        Me.PnlPersonal.Controls.Add(Me.lblGyo)
        Me.PnlPersonal.Controls.Add(Me.txtPage)
        Me.PnlPersonal.Controls.Add(Me.lblPage)
        Me.PnlPersonal.Controls.Add(Me.txtBosatu)
        Me.PnlPersonal.Controls.Add(Me.lblBosatu)
        Me.PnlPersonal.Controls.Add(Me.txtAtenaNo)
        Me.PnlPersonal.Controls.Add(Me.LblAtenaNo)
        Me.PnlPersonal.Controls.Add(Me.txtAddress2)
        Me.PnlPersonal.Controls.Add(Me.txtAddress1)
        Me.PnlPersonal.Controls.Add(Me.LblHAddress)
        Me.PnlPersonal.Controls.Add(Me.LblHSex)
        Me.PnlPersonal.Controls.Add(Me.txtAge)
        Me.PnlPersonal.Controls.Add(Me.LblHAge)
        Me.PnlPersonal.Controls.Add(Me.txtBirthday)
        Me.PnlPersonal.Controls.Add(Me.LblHBirthday)
        Me.PnlPersonal.Controls.Add(Me.txtNameKanji)
        Me.PnlPersonal.Controls.Add(Me.LblHNameKanji)
        Me.PnlPersonal.Controls.Add(Me.txtNameKana)
        Me.PnlPersonal.Controls.Add(Me.LblHNameKana)
        Me.PnlPersonal.Controls.Add(Me.CmbPollCode)
        Me.PnlPersonal.Controls.Add(Me.LblHPollsName)
        Me.PnlPersonal.Location = New System.Drawing.Point(12, 12)
        Me.PnlPersonal.Name = "PnlPersonal"
        Me.PnlPersonal.Size = New System.Drawing.Size(572, 244)
        Me.PnlPersonal.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(279, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 27)
        Me.Label2.TabIndex = 54
        Me.Label2.Text = "※宛名番号検索のみ"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnClear.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnClear.BackFocusImage = Nothing
        Me.btnClear.DisenabledImage = Nothing
        Me.btnClear.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.ForeFocusColor = System.Drawing.Color.Yellow
        Me.btnClear.IsInvertView = False
        Me.btnClear.Location = New System.Drawing.Point(490, 10)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.PaintFocusFrame = True
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 53
        Me.btnClear.Text = "クリア"
        Me.btnClear.UseKeyFocusArrow = False
        Me.btnClear.UseKeyFocusEnter = False
        Me.btnClear.UseKeyFocusTab = True
        Me.btnClear.UseVisualStyleBackColor = False
        '
        'btnSearchPeople
        '
        Me.btnSearchPeople.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnSearchPeople.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnSearchPeople.BackFocusImage = Nothing
        Me.btnSearchPeople.DisenabledImage = Nothing
        Me.btnSearchPeople.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearchPeople.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearchPeople.ForeColor = System.Drawing.Color.White
        Me.btnSearchPeople.ForeFocusColor = System.Drawing.Color.Yellow
        Me.btnSearchPeople.IsInvertView = False
        Me.btnSearchPeople.Location = New System.Drawing.Point(198, 11)
        Me.btnSearchPeople.Name = "btnSearchPeople"
        Me.btnSearchPeople.PaintFocusFrame = True
        Me.btnSearchPeople.Size = New System.Drawing.Size(75, 23)
        Me.btnSearchPeople.TabIndex = 52
        Me.btnSearchPeople.Text = "検索"
        Me.btnSearchPeople.UseKeyFocusArrow = False
        Me.btnSearchPeople.UseKeyFocusEnter = False
        Me.btnSearchPeople.UseKeyFocusTab = True
        Me.btnSearchPeople.UseVisualStyleBackColor = False
        '
        'cmbSex
        '
        Me.cmbSex.FormattingEnabled = True
        Me.cmbSex.Location = New System.Drawing.Point(417, 152)
        Me.cmbSex.Name = "cmbSex"
        Me.cmbSex.Size = New System.Drawing.Size(72, 23)
        Me.cmbSex.TabIndex = 8
        '
        'txtGyo
        '
        Me.txtGyo.BackColor = System.Drawing.Color.White
        Me.txtGyo.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtGyo.FocusAllSelect = False
        Me.txtGyo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtGyo.ForeColor = System.Drawing.Color.Black
        Me.txtGyo.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtGyo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtGyo.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtGyo.Location = New System.Drawing.Point(520, 44)
        Me.txtGyo.Name = "txtGyo"
        Me.txtGyo.NeedValue = False
        Me.txtGyo.PermitChars = ""
        Me.txtGyo.Size = New System.Drawing.Size(45, 24)
        Me.txtGyo.StopEnterBeep = False
        Me.txtGyo.TabIndex = 4
        Me.txtGyo.Text = "1"
        Me.txtGyo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtGyo.UseFitFont = False
        Me.txtGyo.UseKeyFocusEnter = False
        Me.txtGyo.UseKeyFocusTab = True
        Me.txtGyo.UseReadOnlyColor = True
        '
        'lblGyo
        '
        Me.lblGyo.BackColor = System.Drawing.Color.Transparent
        Me.lblGyo.Location = New System.Drawing.Point(464, 41)
        Me.lblGyo.Name = "lblGyo"
        Me.lblGyo.Size = New System.Drawing.Size(58, 27)
        Me.lblGyo.TabIndex = 51
        Me.lblGyo.Text = "行番号"
        Me.lblGyo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtPage
        '
        Me.txtPage.BackColor = System.Drawing.Color.White
        Me.txtPage.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtPage.FocusAllSelect = False
        Me.txtPage.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPage.ForeColor = System.Drawing.Color.Black
        Me.txtPage.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtPage.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPage.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtPage.Location = New System.Drawing.Point(413, 44)
        Me.txtPage.Name = "txtPage"
        Me.txtPage.NeedValue = False
        Me.txtPage.PermitChars = ""
        Me.txtPage.Size = New System.Drawing.Size(45, 24)
        Me.txtPage.StopEnterBeep = False
        Me.txtPage.TabIndex = 3
        Me.txtPage.Text = "1"
        Me.txtPage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtPage.UseFitFont = False
        Me.txtPage.UseKeyFocusEnter = False
        Me.txtPage.UseKeyFocusTab = True
        Me.txtPage.UseReadOnlyColor = True
        '
        'lblPage
        '
        Me.lblPage.BackColor = System.Drawing.Color.Transparent
        Me.lblPage.Location = New System.Drawing.Point(357, 41)
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(65, 27)
        Me.lblPage.TabIndex = 49
        Me.lblPage.Text = "頁番号"
        Me.lblPage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtBosatu
        '
        Me.txtBosatu.BackColor = System.Drawing.Color.White
        Me.txtBosatu.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtBosatu.FocusAllSelect = False
        Me.txtBosatu.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBosatu.ForeColor = System.Drawing.Color.Black
        Me.txtBosatu.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtBosatu.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtBosatu.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtBosatu.Location = New System.Drawing.Point(310, 44)
        Me.txtBosatu.Name = "txtBosatu"
        Me.txtBosatu.NeedValue = False
        Me.txtBosatu.PermitChars = ""
        Me.txtBosatu.Size = New System.Drawing.Size(45, 24)
        Me.txtBosatu.StopEnterBeep = False
        Me.txtBosatu.TabIndex = 2
        Me.txtBosatu.Text = "1"
        Me.txtBosatu.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtBosatu.UseFitFont = False
        Me.txtBosatu.UseKeyFocusEnter = False
        Me.txtBosatu.UseKeyFocusTab = True
        Me.txtBosatu.UseReadOnlyColor = True
        '
        'lblBosatu
        '
        Me.lblBosatu.BackColor = System.Drawing.Color.Transparent
        Me.lblBosatu.Location = New System.Drawing.Point(239, 41)
        Me.lblBosatu.Name = "lblBosatu"
        Me.lblBosatu.Size = New System.Drawing.Size(69, 27)
        Me.lblBosatu.TabIndex = 47
        Me.lblBosatu.Text = "簿冊番号"
        Me.lblBosatu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtAtenaNo
        '
        Me.txtAtenaNo.BackColor = System.Drawing.Color.White
        Me.txtAtenaNo.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtAtenaNo.FocusAllSelect = False
        Me.txtAtenaNo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAtenaNo.ForeColor = System.Drawing.Color.Black
        Me.txtAtenaNo.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtAtenaNo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtAtenaNo.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtAtenaNo.Location = New System.Drawing.Point(78, 12)
        Me.txtAtenaNo.Name = "txtAtenaNo"
        Me.txtAtenaNo.NeedValue = False
        Me.txtAtenaNo.PermitChars = ""
        Me.txtAtenaNo.Size = New System.Drawing.Size(114, 24)
        Me.txtAtenaNo.StopEnterBeep = False
        Me.txtAtenaNo.TabIndex = 0
        Me.txtAtenaNo.Text = "1000000000"
        Me.txtAtenaNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtAtenaNo.UseFitFont = False
        Me.txtAtenaNo.UseKeyFocusEnter = False
        Me.txtAtenaNo.UseKeyFocusTab = True
        Me.txtAtenaNo.UseReadOnlyColor = True
        '
        'LblAtenaNo
        '
        Me.LblAtenaNo.BackColor = System.Drawing.Color.Transparent
        Me.LblAtenaNo.Location = New System.Drawing.Point(2, 10)
        Me.LblAtenaNo.Name = "LblAtenaNo"
        Me.LblAtenaNo.Size = New System.Drawing.Size(84, 27)
        Me.LblAtenaNo.TabIndex = 45
        Me.LblAtenaNo.Text = "宛名番号"
        Me.LblAtenaNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtAddress2
        '
        Me.txtAddress2.BackColor = System.Drawing.Color.White
        Me.txtAddress2.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtAddress2.FocusAllSelect = False
        Me.txtAddress2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAddress2.ForeColor = System.Drawing.Color.Black
        Me.txtAddress2.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtAddress2.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtAddress2.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtAddress2.Location = New System.Drawing.Point(78, 206)
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.NeedValue = False
        Me.txtAddress2.PermitChars = ""
        Me.txtAddress2.Size = New System.Drawing.Size(487, 27)
        Me.txtAddress2.StopEnterBeep = False
        Me.txtAddress2.TabIndex = 10
        Me.txtAddress2.Text = "見本県見本市見本町1-1-1"
        Me.txtAddress2.UseFitFont = False
        Me.txtAddress2.UseKeyFocusEnter = False
        Me.txtAddress2.UseKeyFocusTab = True
        Me.txtAddress2.UseReadOnlyColor = True
        '
        'txtAddress1
        '
        Me.txtAddress1.BackColor = System.Drawing.Color.White
        Me.txtAddress1.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtAddress1.FocusAllSelect = False
        Me.txtAddress1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAddress1.ForeColor = System.Drawing.Color.Black
        Me.txtAddress1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtAddress1.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtAddress1.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtAddress1.Location = New System.Drawing.Point(78, 180)
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.NeedValue = False
        Me.txtAddress1.PermitChars = ""
        Me.txtAddress1.Size = New System.Drawing.Size(487, 27)
        Me.txtAddress1.StopEnterBeep = False
        Me.txtAddress1.TabIndex = 9
        Me.txtAddress1.Text = "見本県見本市見本町1-1-1"
        Me.txtAddress1.UseFitFont = False
        Me.txtAddress1.UseKeyFocusEnter = False
        Me.txtAddress1.UseKeyFocusTab = True
        Me.txtAddress1.UseReadOnlyColor = True
        '
        'LblHAddress
        '
        Me.LblHAddress.BackColor = System.Drawing.Color.Transparent
        Me.LblHAddress.Location = New System.Drawing.Point(0, 179)
        Me.LblHAddress.Name = "LblHAddress"
        Me.LblHAddress.Size = New System.Drawing.Size(84, 55)
        Me.LblHAddress.TabIndex = 44
        Me.LblHAddress.Text = "住　所"
        Me.LblHAddress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblHSex
        '
        Me.LblHSex.AutoSize = True
        Me.LblHSex.BackColor = System.Drawing.Color.Transparent
        Me.LblHSex.Location = New System.Drawing.Point(374, 155)
        Me.LblHSex.Name = "LblHSex"
        Me.LblHSex.Size = New System.Drawing.Size(37, 15)
        Me.LblHSex.TabIndex = 42
        Me.LblHSex.Text = "性別"
        Me.LblHSex.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtAge
        '
        Me.txtAge.BackColor = System.Drawing.Color.White
        Me.txtAge.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtAge.FocusAllSelect = False
        Me.txtAge.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAge.ForeColor = System.Drawing.Color.Black
        Me.txtAge.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtAge.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtAge.Location = New System.Drawing.Point(310, 148)
        Me.txtAge.Name = "txtAge"
        Me.txtAge.NeedValue = False
        Me.txtAge.PermitChars = ""
        Me.txtAge.ReadOnly = True
        Me.txtAge.Size = New System.Drawing.Size(50, 28)
        Me.txtAge.StopEnterBeep = False
        Me.txtAge.TabIndex = 5
        Me.txtAge.TabStop = False
        Me.txtAge.Text = "69"
        Me.txtAge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtAge.UseFitFont = False
        Me.txtAge.UseKeyFocusEnter = False
        Me.txtAge.UseKeyFocusTab = True
        Me.txtAge.UseReadOnlyColor = True
        '
        'LblHAge
        '
        Me.LblHAge.AutoSize = True
        Me.LblHAge.BackColor = System.Drawing.Color.Transparent
        Me.LblHAge.Location = New System.Drawing.Point(267, 155)
        Me.LblHAge.Name = "LblHAge"
        Me.LblHAge.Size = New System.Drawing.Size(37, 15)
        Me.LblHAge.TabIndex = 40
        Me.LblHAge.Text = "年齢"
        Me.LblHAge.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtBirthday
        '
        Me.txtBirthday.BackColor = System.Drawing.Color.White
        Me.txtBirthday.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtBirthday.FocusAllSelect = False
        Me.txtBirthday.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBirthday.ForeColor = System.Drawing.Color.Black
        Me.txtBirthday.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtBirthday.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtBirthday.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtBirthday.Location = New System.Drawing.Point(78, 148)
        Me.txtBirthday.MaxLength = 20
        Me.txtBirthday.Name = "txtBirthday"
        Me.txtBirthday.NeedValue = False
        Me.txtBirthday.PermitChars = ""
        Me.txtBirthday.Size = New System.Drawing.Size(183, 28)
        Me.txtBirthday.StopEnterBeep = False
        Me.txtBirthday.TabIndex = 7
        Me.txtBirthday.Text = "昭和21年12月5日"
        Me.txtBirthday.UseFitFont = False
        Me.txtBirthday.UseKeyFocusEnter = False
        Me.txtBirthday.UseKeyFocusTab = True
        Me.txtBirthday.UseReadOnlyColor = True
        '
        'LblHBirthday
        '
        Me.LblHBirthday.BackColor = System.Drawing.Color.Transparent
        Me.LblHBirthday.Location = New System.Drawing.Point(0, 148)
        Me.LblHBirthday.Name = "LblHBirthday"
        Me.LblHBirthday.Size = New System.Drawing.Size(84, 28)
        Me.LblHBirthday.TabIndex = 38
        Me.LblHBirthday.Text = "生年月日"
        Me.LblHBirthday.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtNameKanji
        '
        Me.txtNameKanji.BackColor = System.Drawing.Color.White
        Me.txtNameKanji.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtNameKanji.FocusAllSelect = False
        Me.txtNameKanji.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNameKanji.ForeColor = System.Drawing.Color.Black
        Me.txtNameKanji.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtNameKanji.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtNameKanji.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtNameKanji.Location = New System.Drawing.Point(78, 106)
        Me.txtNameKanji.Name = "txtNameKanji"
        Me.txtNameKanji.NeedValue = False
        Me.txtNameKanji.PermitChars = ""
        Me.txtNameKanji.Size = New System.Drawing.Size(487, 38)
        Me.txtNameKanji.StopEnterBeep = False
        Me.txtNameKanji.TabIndex = 6
        Me.txtNameKanji.Text = "選挙　太郎"
        Me.txtNameKanji.UseFitFont = False
        Me.txtNameKanji.UseKeyFocusEnter = False
        Me.txtNameKanji.UseKeyFocusTab = True
        Me.txtNameKanji.UseReadOnlyColor = True
        '
        'LblHNameKanji
        '
        Me.LblHNameKanji.BackColor = System.Drawing.Color.Transparent
        Me.LblHNameKanji.Location = New System.Drawing.Point(0, 107)
        Me.LblHNameKanji.Name = "LblHNameKanji"
        Me.LblHNameKanji.Size = New System.Drawing.Size(84, 38)
        Me.LblHNameKanji.TabIndex = 36
        Me.LblHNameKanji.Text = "漢字氏名"
        Me.LblHNameKanji.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtNameKana
        '
        Me.txtNameKana.BackColor = System.Drawing.Color.White
        Me.txtNameKana.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtNameKana.FocusAllSelect = False
        Me.txtNameKana.Font = New System.Drawing.Font("MS UI Gothic", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNameKana.ForeColor = System.Drawing.Color.Black
        Me.txtNameKana.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtNameKana.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.txtNameKana.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtNameKana.Location = New System.Drawing.Point(78, 73)
        Me.txtNameKana.Name = "txtNameKana"
        Me.txtNameKana.NeedValue = False
        Me.txtNameKana.PermitChars = ""
        Me.txtNameKana.Size = New System.Drawing.Size(487, 34)
        Me.txtNameKana.StopEnterBeep = False
        Me.txtNameKana.TabIndex = 5
        Me.txtNameKana.Text = "ｾﾝｷｮ ﾀﾛｳ"
        Me.txtNameKana.UseFitFont = False
        Me.txtNameKana.UseKeyFocusEnter = False
        Me.txtNameKana.UseKeyFocusTab = True
        Me.txtNameKana.UseReadOnlyColor = True
        '
        'LblHNameKana
        '
        Me.LblHNameKana.BackColor = System.Drawing.Color.Transparent
        Me.LblHNameKana.Location = New System.Drawing.Point(0, 73)
        Me.LblHNameKana.Name = "LblHNameKana"
        Me.LblHNameKana.Size = New System.Drawing.Size(84, 34)
        Me.LblHNameKana.TabIndex = 34
        Me.LblHNameKana.Text = "カナ氏名"
        Me.LblHNameKana.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmbPollCode
        '
        Me.CmbPollCode.BackColor = System.Drawing.Color.White
        Me.CmbPollCode.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.CmbPollCode.ForeColor = System.Drawing.Color.Black
        Me.CmbPollCode.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.CmbPollCode.Location = New System.Drawing.Point(78, 43)
        Me.CmbPollCode.Name = "CmbPollCode"
        Me.CmbPollCode.NeedValue = False
        Me.CmbPollCode.Size = New System.Drawing.Size(155, 23)
        Me.CmbPollCode.TabIndex = 1
        Me.CmbPollCode.Text = "第１８投票区"
        Me.CmbPollCode.UseKeyFocusEnter = False
        Me.CmbPollCode.UseKeyFocusTab = True
        '
        'LblHPollsName
        '
        Me.LblHPollsName.BackColor = System.Drawing.Color.Transparent
        Me.LblHPollsName.Location = New System.Drawing.Point(0, 43)
        Me.LblHPollsName.Name = "LblHPollsName"
        Me.LblHPollsName.Size = New System.Drawing.Size(84, 27)
        Me.LblHPollsName.TabIndex = 32
        Me.LblHPollsName.Text = "投票区名"
        Me.LblHPollsName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblAttribute
        '
        Me.LblAttribute.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LblAttribute.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblAttribute.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblAttribute.ForeColor = System.Drawing.Color.Blue
        Me.LblAttribute.Location = New System.Drawing.Point(297, 534)
        Me.LblAttribute.Name = "LblAttribute"
        Me.LblAttribute.Size = New System.Drawing.Size(128, 38)
        Me.LblAttribute.TabIndex = 37
        Me.LblAttribute.Text = "選挙人属性"
        Me.LblAttribute.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '情報修正_選挙人属性管理修正
        '
        Me.ClientSize = New System.Drawing.Size(595, 585)
        Me.Controls.Add(Me.LblAttribute)
        Me.Controls.Add(Me.GrpLimit)
        Me.Controls.Add(Me.GrpDairi)
        Me.Controls.Add(Me.PnlPersonal)
        Me.Controls.Add(Me.BtnDelete)
        Me.Controls.Add(Me.BtnUpdate)
        Me.Controls.Add(Me.BtnClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "情報修正_選挙人属性管理修正"
        Me.Text = "属性管理情報"
        Me.GrpLimit.ResumeLayout(False)
        Me.GrpLimit.PerformLayout()
        Me.GrpDairi.ResumeLayout(False)
        Me.GrpDairi.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.PnlPersonal.ResumeLayout(False)
        Me.PnlPersonal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnClose As Mirenia.ControlBasisButton
    Friend WithEvents BtnUpdate As Mirenia.ControlBasisButton
    Friend WithEvents BtnDelete As Mirenia.ControlBasisButton
    Friend WithEvents GrpLimit As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtKday As Mirenia.ControlBasisTextboxDate
    Friend WithEvents BtnLimit As Mirenia.ControlBasisButton
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtUdai As Mirenia.ControlBasisTextboxDate
    Friend WithEvents GrpDairi As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents RdoSelect2 As Mirenia.ControlBasisRadioButton
    Friend WithEvents RdoSelect1 As Mirenia.ControlBasisRadioButton
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtTDay As Mirenia.ControlBasisTextboxDate
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtDBday As Mirenia.ControlBasisTextboxDate
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtDAddr As Mirenia.ControlBasisTextbox
    Friend WithEvents txtDTel As Mirenia.ControlBasisTextbox
    Friend WithEvents txtDName As Mirenia.ControlBasisTextbox
    Friend WithEvents PnlPersonal As Mirenia.CustomPanel
    Friend WithEvents txtAddress2 As Mirenia.ControlBasisTextbox
    Friend WithEvents txtAddress1 As Mirenia.ControlBasisTextbox
    Friend WithEvents LblHAddress As System.Windows.Forms.Label
    Friend WithEvents LblHSex As System.Windows.Forms.Label
    Friend WithEvents txtAge As Mirenia.ControlBasisTextbox
    Friend WithEvents LblHAge As System.Windows.Forms.Label
    Friend WithEvents txtBirthday As Mirenia.ControlBasisTextboxDate
    Friend WithEvents LblHBirthday As System.Windows.Forms.Label
    Friend WithEvents txtNameKanji As Mirenia.ControlBasisTextbox
    Friend WithEvents LblHNameKanji As System.Windows.Forms.Label
    Friend WithEvents txtNameKana As Mirenia.ControlBasisTextbox
    Friend WithEvents LblHNameKana As System.Windows.Forms.Label
    Friend WithEvents CmbPollCode As Mirenia.ControlBasisCombobox
    Friend WithEvents LblHPollsName As System.Windows.Forms.Label
    Friend WithEvents txtLimit As Mirenia.ControlBasisTextbox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAtenaNo As Mirenia.ControlBasisTextbox
    Friend WithEvents LblAtenaNo As System.Windows.Forms.Label
    Friend WithEvents txtBosatu As Mirenia.ControlBasisTextbox
    Friend WithEvents lblBosatu As System.Windows.Forms.Label
    Friend WithEvents txtGyo As Mirenia.ControlBasisTextbox
    Friend WithEvents lblGyo As System.Windows.Forms.Label
    Friend WithEvents txtPage As Mirenia.ControlBasisTextbox
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents cmbSex As System.Windows.Forms.ComboBox
    Friend WithEvents btnSearchPeople As Mirenia.ControlBasisButton
    Friend WithEvents btnClear As Mirenia.ControlBasisButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LblAttribute As System.Windows.Forms.Label
End Class
