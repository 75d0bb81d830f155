<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 署名簿_補正登録
    Inherits Mirenia.FormBasisAcceptBase

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(署名簿_補正登録))
        Me.CloseButton = New Mirenia.ControlBasisButton
        Me.BtnClear = New Mirenia.ControlBasisButton
        Me.BtnUpdate = New Mirenia.ControlBasisButton
        Me.PnlElectorInfo = New Mirenia.CustomPanel
        Me.cb_kai = New Mirenia.ControlBasisCombobox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.TxtKanji = New Mirenia.ControlBasisTextbox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.TxtKanaName = New Mirenia.ControlBasisTextbox
        Me.CmbSex = New Mirenia.ControlBasisCombobox
        Me.TxtLine = New Mirenia.ControlBasisTextboxNumberOnly
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtBook = New Mirenia.ControlBasisTextboxNumberOnly
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtBirthDay = New Mirenia.ControlBasisTextboxDate
        Me.TxtAddressTwo = New Mirenia.ControlBasisTextbox
        Me.TxtAddressOne = New Mirenia.ControlBasisTextbox
        Me.TxtPage = New Mirenia.ControlBasisTextboxNumberOnly
        Me.LblAddressTwo = New System.Windows.Forms.Label
        Me.LblAddressOne = New System.Windows.Forms.Label
        Me.LblBirthDay = New System.Windows.Forms.Label
        Me.LblKanji = New System.Windows.Forms.Label
        Me.LblKanaName = New System.Windows.Forms.Label
        Me.LblSex = New System.Windows.Forms.Label
        Me.LblLine = New System.Windows.Forms.Label
        Me.LblPage = New System.Windows.Forms.Label
        Me.LblBook = New System.Windows.Forms.Label
        Me.CmbCheck = New Mirenia.ControlBasisCombobox
        Me.LblCheck = New System.Windows.Forms.Label
        Me.PnlSignBook = New Mirenia.CustomPanel
        Me.TxtSignDay = New Mirenia.ControlBasisTextboxDate
        Me.LblSignDay = New System.Windows.Forms.Label
        Me.PnlElectorInfo.SuspendLayout()
        Me.PnlSignBook.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CloseButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CloseButton.BackFocusImage = Nothing
        Me.CloseButton.DisenabledImage = Nothing
        Me.CloseButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseButton.ForeColor = System.Drawing.Color.White
        Me.CloseButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CloseButton.Image = CType(resources.GetObject("CloseButton.Image"), System.Drawing.Image)
        Me.CloseButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CloseButton.IsInvertView = False
        Me.CloseButton.Location = New System.Drawing.Point(489, 393)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.PaintFocusFrame = True
        Me.CloseButton.Size = New System.Drawing.Size(84, 42)
        Me.CloseButton.TabIndex = 4
        Me.CloseButton.Text = "閉じる  "
        Me.CloseButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CloseButton.UseKeyFocusArrow = False
        Me.CloseButton.UseKeyFocusEnter = False
        Me.CloseButton.UseKeyFocusTab = True
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'BtnClear
        '
        Me.BtnClear.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnClear.BackFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnClear.BackFocusImage = Nothing
        Me.BtnClear.DisenabledImage = Nothing
        Me.BtnClear.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnClear.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnClear.ForeColor = System.Drawing.Color.White
        Me.BtnClear.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnClear.Image = CType(resources.GetObject("BtnClear.Image"), System.Drawing.Image)
        Me.BtnClear.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClear.IsInvertView = False
        Me.BtnClear.Location = New System.Drawing.Point(399, 393)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.PaintFocusFrame = True
        Me.BtnClear.Size = New System.Drawing.Size(75, 42)
        Me.BtnClear.TabIndex = 3
        Me.BtnClear.Text = "クリア"
        Me.BtnClear.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnClear.UseKeyFocusArrow = False
        Me.BtnClear.UseKeyFocusEnter = False
        Me.BtnClear.UseKeyFocusTab = True
        Me.BtnClear.UseVisualStyleBackColor = False
        '
        'BtnUpdate
        '
        Me.BtnUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnUpdate.BackFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnUpdate.BackFocusImage = Nothing
        Me.BtnUpdate.DisenabledImage = Nothing
        Me.BtnUpdate.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnUpdate.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnUpdate.ForeColor = System.Drawing.Color.White
        Me.BtnUpdate.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnUpdate.Image = CType(resources.GetObject("BtnUpdate.Image"), System.Drawing.Image)
        Me.BtnUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnUpdate.IsInvertView = False
        Me.BtnUpdate.Location = New System.Drawing.Point(12, 393)
        Me.BtnUpdate.Name = "BtnUpdate"
        Me.BtnUpdate.PaintFocusFrame = True
        Me.BtnUpdate.Size = New System.Drawing.Size(75, 42)
        Me.BtnUpdate.TabIndex = 2
        Me.BtnUpdate.Text = "登録"
        Me.BtnUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnUpdate.UseKeyFocusArrow = False
        Me.BtnUpdate.UseKeyFocusEnter = False
        Me.BtnUpdate.UseKeyFocusTab = True
        Me.BtnUpdate.UseVisualStyleBackColor = False
        '
        'PnlElectorInfo
        '
        Me.PnlElectorInfo.BorderColor = System.Drawing.Color.Black
        Me.PnlElectorInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlElectorInfo.BorderWidth = 1
        Me.PnlElectorInfo.Controls.Add(Me.cb_kai)
        Me.PnlElectorInfo.Controls.Add(Me.Label7)
        Me.PnlElectorInfo.Controls.Add(Me.TxtKanji)
        Me.PnlElectorInfo.Controls.Add(Me.Label5)
        Me.PnlElectorInfo.Controls.Add(Me.Label6)
        Me.PnlElectorInfo.Controls.Add(Me.TxtKanaName)
        Me.PnlElectorInfo.Controls.Add(Me.CmbSex)
        Me.PnlElectorInfo.Controls.Add(Me.TxtLine)
        Me.PnlElectorInfo.Controls.Add(Me.Label4)
        Me.PnlElectorInfo.Controls.Add(Me.Label3)
        Me.PnlElectorInfo.Controls.Add(Me.Label2)
        Me.PnlElectorInfo.Controls.Add(Me.TxtBook)
        Me.PnlElectorInfo.Controls.Add(Me.Label1)
        Me.PnlElectorInfo.Controls.Add(Me.TxtBirthDay)
        Me.PnlElectorInfo.Controls.Add(Me.TxtAddressTwo)
        Me.PnlElectorInfo.Controls.Add(Me.TxtAddressOne)
        Me.PnlElectorInfo.Controls.Add(Me.TxtPage)
        Me.PnlElectorInfo.Controls.Add(Me.LblAddressTwo)
        Me.PnlElectorInfo.Controls.Add(Me.LblAddressOne)
        Me.PnlElectorInfo.Controls.Add(Me.LblBirthDay)
        Me.PnlElectorInfo.Controls.Add(Me.LblKanji)
        Me.PnlElectorInfo.Controls.Add(Me.LblKanaName)
        Me.PnlElectorInfo.Controls.Add(Me.LblSex)
        Me.PnlElectorInfo.Controls.Add(Me.LblLine)
        Me.PnlElectorInfo.Controls.Add(Me.LblPage)
        Me.PnlElectorInfo.Controls.Add(Me.LblBook)
        Me.PnlElectorInfo.Controls.Add(Me.Label8)
        Me.PnlElectorInfo.Location = New System.Drawing.Point(13, 13)
        Me.PnlElectorInfo.Name = "PnlElectorInfo"
        Me.PnlElectorInfo.Size = New System.Drawing.Size(560, 288)
        Me.PnlElectorInfo.TabIndex = 0
        '
        'cb_kai
        '
        Me.cb_kai.BackColor = System.Drawing.Color.White
        Me.cb_kai.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(209, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cb_kai.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_kai.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cb_kai.ForeColor = System.Drawing.Color.Black
        Me.cb_kai.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.cb_kai.FormattingEnabled = True
        Me.cb_kai.Location = New System.Drawing.Point(371, 46)
        Me.cb_kai.Name = "cb_kai"
        Me.cb_kai.NeedValue = False
        Me.cb_kai.Size = New System.Drawing.Size(178, 29)
        Me.cb_kai.TabIndex = 83
        Me.cb_kai.UseKeyFocusEnter = False
        Me.cb_kai.UseKeyFocusTab = True
        Me.cb_kai.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(346, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 19)
        Me.Label8.TabIndex = 84
        Me.Label8.Text = "※"
        Me.Label8.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(284, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 19)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "開票区"
        Me.Label7.Visible = False
        '
        'TxtKanji
        '
        Me.TxtKanji.BackColor = System.Drawing.Color.White
        Me.TxtKanji.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TxtKanji.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtKanji.FocusAllSelect = False
        Me.TxtKanji.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtKanji.ForeColor = System.Drawing.Color.Black
        Me.TxtKanji.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.TxtKanji.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.TxtKanji.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtKanji.Location = New System.Drawing.Point(134, 147)
        Me.TxtKanji.MaxLength = 80
        Me.TxtKanji.Name = "TxtKanji"
        Me.TxtKanji.NeedValue = False
        Me.TxtKanji.PermitChars = ""
        Me.TxtKanji.Size = New System.Drawing.Size(300, 27)
        Me.TxtKanji.StopEnterBeep = False
        Me.TxtKanji.TabIndex = 11
        Me.TxtKanji.UseFitFont = False
        Me.TxtKanji.UseKeyFocusEnter = False
        Me.TxtKanji.UseKeyFocusTab = True
        Me.TxtKanji.UseReadOnlyColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(107, 149)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 19)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "※"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(339, 84)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(222, 19)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "「※」は必須入力項目です"
        '
        'TxtKanaName
        '
        Me.TxtKanaName.BackColor = System.Drawing.Color.White
        Me.TxtKanaName.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TxtKanaName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtKanaName.FocusAllSelect = False
        Me.TxtKanaName.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtKanaName.ForeColor = System.Drawing.Color.Black
        Me.TxtKanaName.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.TxtKanaName.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.TxtKanaName.ImeModeFixed = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.TxtKanaName.Location = New System.Drawing.Point(134, 114)
        Me.TxtKanaName.MaxLength = 80
        Me.TxtKanaName.Name = "TxtKanaName"
        Me.TxtKanaName.NeedValue = False
        Me.TxtKanaName.PermitChars = ""
        Me.TxtKanaName.Size = New System.Drawing.Size(300, 27)
        Me.TxtKanaName.StopEnterBeep = False
        Me.TxtKanaName.TabIndex = 9
        Me.TxtKanaName.UseFitFont = False
        Me.TxtKanaName.UseKeyFocusEnter = False
        Me.TxtKanaName.UseKeyFocusTab = True
        Me.TxtKanaName.UseReadOnlyColor = True
        '
        'CmbSex
        '
        Me.CmbSex.BackColor = System.Drawing.Color.White
        Me.CmbSex.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.CmbSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSex.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbSex.ForeColor = System.Drawing.Color.Black
        Me.CmbSex.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.CmbSex.FormattingEnabled = True
        Me.CmbSex.Location = New System.Drawing.Point(134, 81)
        Me.CmbSex.Name = "CmbSex"
        Me.CmbSex.NeedValue = False
        Me.CmbSex.Size = New System.Drawing.Size(100, 27)
        Me.CmbSex.TabIndex = 7
        Me.CmbSex.UseKeyFocusEnter = False
        Me.CmbSex.UseKeyFocusTab = True
        '
        'TxtLine
        '
        Me.TxtLine.BackColor = System.Drawing.Color.White
        Me.TxtLine.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TxtLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtLine.FocusAllSelect = False
        Me.TxtLine.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtLine.ForeColor = System.Drawing.Color.Black
        Me.TxtLine.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.TxtLine.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtLine.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtLine.Location = New System.Drawing.Point(134, 48)
        Me.TxtLine.MaxLength = 5
        Me.TxtLine.Name = "TxtLine"
        Me.TxtLine.NeedValue = False
        Me.TxtLine.PermitChars = "0123456789"
        Me.TxtLine.Size = New System.Drawing.Size(120, 27)
        Me.TxtLine.StopEnterBeep = False
        Me.TxtLine.TabIndex = 5
        Me.TxtLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtLine.UseFitFont = False
        Me.TxtLine.UseKeyFocusEnter = False
        Me.TxtLine.UseKeyFocusTab = True
        Me.TxtLine.UseReadOnlyColor = True
        Me.TxtLine.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(107, 116)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 19)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "※"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(107, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 19)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "※"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(107, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 19)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "※"
        Me.Label2.Visible = False
        '
        'TxtBook
        '
        Me.TxtBook.BackColor = System.Drawing.Color.White
        Me.TxtBook.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TxtBook.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtBook.FocusAllSelect = False
        Me.TxtBook.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtBook.ForeColor = System.Drawing.Color.Black
        Me.TxtBook.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.TxtBook.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtBook.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtBook.Location = New System.Drawing.Point(134, 14)
        Me.TxtBook.MaxLength = 4
        Me.TxtBook.Name = "TxtBook"
        Me.TxtBook.NeedValue = False
        Me.TxtBook.PermitChars = "0123456789"
        Me.TxtBook.Size = New System.Drawing.Size(120, 27)
        Me.TxtBook.StopEnterBeep = False
        Me.TxtBook.TabIndex = 1
        Me.TxtBook.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtBook.UseFitFont = False
        Me.TxtBook.UseKeyFocusEnter = False
        Me.TxtBook.UseKeyFocusTab = True
        Me.TxtBook.UseReadOnlyColor = True
        Me.TxtBook.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(107, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 19)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "※"
        Me.Label1.Visible = False
        '
        'TxtBirthDay
        '
        Me.TxtBirthDay.BackColor = System.Drawing.Color.White
        Me.TxtBirthDay.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TxtBirthDay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtBirthDay.FocusAllSelect = False
        Me.TxtBirthDay.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtBirthDay.ForeColor = System.Drawing.Color.Black
        Me.TxtBirthDay.ForeFocusColor = System.Drawing.Color.Empty
        Me.TxtBirthDay.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TxtBirthDay.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtBirthDay.Location = New System.Drawing.Point(134, 181)
        Me.TxtBirthDay.MaxLength = 20
        Me.TxtBirthDay.Name = "TxtBirthDay"
        Me.TxtBirthDay.NeedValue = False
        Me.TxtBirthDay.PermitChars = ""
        Me.TxtBirthDay.Size = New System.Drawing.Size(183, 28)
        Me.TxtBirthDay.StopEnterBeep = False
        Me.TxtBirthDay.TabIndex = 13
        Me.TxtBirthDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtBirthDay.UseFitFont = False
        Me.TxtBirthDay.UseKeyFocusEnter = False
        Me.TxtBirthDay.UseKeyFocusTab = True
        Me.TxtBirthDay.UseReadOnlyColor = True
        '
        'TxtAddressTwo
        '
        Me.TxtAddressTwo.BackColor = System.Drawing.Color.White
        Me.TxtAddressTwo.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TxtAddressTwo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtAddressTwo.FocusAllSelect = False
        Me.TxtAddressTwo.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtAddressTwo.ForeColor = System.Drawing.Color.Black
        Me.TxtAddressTwo.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.TxtAddressTwo.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.TxtAddressTwo.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtAddressTwo.Location = New System.Drawing.Point(134, 248)
        Me.TxtAddressTwo.MaxLength = 80
        Me.TxtAddressTwo.Name = "TxtAddressTwo"
        Me.TxtAddressTwo.NeedValue = False
        Me.TxtAddressTwo.PermitChars = ""
        Me.TxtAddressTwo.Size = New System.Drawing.Size(415, 27)
        Me.TxtAddressTwo.StopEnterBeep = False
        Me.TxtAddressTwo.TabIndex = 17
        Me.TxtAddressTwo.UseFitFont = False
        Me.TxtAddressTwo.UseKeyFocusEnter = False
        Me.TxtAddressTwo.UseKeyFocusTab = True
        Me.TxtAddressTwo.UseReadOnlyColor = True
        '
        'TxtAddressOne
        '
        Me.TxtAddressOne.BackColor = System.Drawing.Color.White
        Me.TxtAddressOne.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TxtAddressOne.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtAddressOne.FocusAllSelect = False
        Me.TxtAddressOne.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtAddressOne.ForeColor = System.Drawing.Color.Black
        Me.TxtAddressOne.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.TxtAddressOne.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.TxtAddressOne.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtAddressOne.Location = New System.Drawing.Point(134, 215)
        Me.TxtAddressOne.MaxLength = 80
        Me.TxtAddressOne.Name = "TxtAddressOne"
        Me.TxtAddressOne.NeedValue = False
        Me.TxtAddressOne.PermitChars = ""
        Me.TxtAddressOne.Size = New System.Drawing.Size(415, 27)
        Me.TxtAddressOne.StopEnterBeep = False
        Me.TxtAddressOne.TabIndex = 15
        Me.TxtAddressOne.UseFitFont = False
        Me.TxtAddressOne.UseKeyFocusEnter = False
        Me.TxtAddressOne.UseKeyFocusTab = True
        Me.TxtAddressOne.UseReadOnlyColor = True
        '
        'TxtPage
        '
        Me.TxtPage.BackColor = System.Drawing.Color.White
        Me.TxtPage.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TxtPage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtPage.FocusAllSelect = False
        Me.TxtPage.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtPage.ForeColor = System.Drawing.Color.Black
        Me.TxtPage.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.TxtPage.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtPage.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtPage.Location = New System.Drawing.Point(407, 14)
        Me.TxtPage.MaxLength = 3
        Me.TxtPage.Name = "TxtPage"
        Me.TxtPage.NeedValue = False
        Me.TxtPage.PermitChars = "0123456789"
        Me.TxtPage.Size = New System.Drawing.Size(120, 27)
        Me.TxtPage.StopEnterBeep = False
        Me.TxtPage.TabIndex = 3
        Me.TxtPage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtPage.UseFitFont = False
        Me.TxtPage.UseKeyFocusEnter = False
        Me.TxtPage.UseKeyFocusTab = True
        Me.TxtPage.UseReadOnlyColor = True
        Me.TxtPage.Visible = False
        '
        'LblAddressTwo
        '
        Me.LblAddressTwo.AutoSize = True
        Me.LblAddressTwo.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblAddressTwo.Location = New System.Drawing.Point(16, 250)
        Me.LblAddressTwo.Name = "LblAddressTwo"
        Me.LblAddressTwo.Size = New System.Drawing.Size(79, 19)
        Me.LblAddressTwo.TabIndex = 16
        Me.LblAddressTwo.Text = "現住所２"
        '
        'LblAddressOne
        '
        Me.LblAddressOne.AutoSize = True
        Me.LblAddressOne.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblAddressOne.Location = New System.Drawing.Point(16, 217)
        Me.LblAddressOne.Name = "LblAddressOne"
        Me.LblAddressOne.Size = New System.Drawing.Size(79, 19)
        Me.LblAddressOne.TabIndex = 14
        Me.LblAddressOne.Text = "現住所１"
        '
        'LblBirthDay
        '
        Me.LblBirthDay.AutoSize = True
        Me.LblBirthDay.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblBirthDay.Location = New System.Drawing.Point(16, 182)
        Me.LblBirthDay.Name = "LblBirthDay"
        Me.LblBirthDay.Size = New System.Drawing.Size(85, 19)
        Me.LblBirthDay.TabIndex = 12
        Me.LblBirthDay.Text = "生年月日"
        '
        'LblKanji
        '
        Me.LblKanji.AutoSize = True
        Me.LblKanji.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblKanji.Location = New System.Drawing.Point(16, 149)
        Me.LblKanji.Name = "LblKanji"
        Me.LblKanji.Size = New System.Drawing.Size(85, 19)
        Me.LblKanji.TabIndex = 10
        Me.LblKanji.Text = "漢字氏名"
        '
        'LblKanaName
        '
        Me.LblKanaName.AutoSize = True
        Me.LblKanaName.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblKanaName.Location = New System.Drawing.Point(16, 116)
        Me.LblKanaName.Name = "LblKanaName"
        Me.LblKanaName.Size = New System.Drawing.Size(76, 19)
        Me.LblKanaName.TabIndex = 8
        Me.LblKanaName.Text = "カナ氏名"
        '
        'LblSex
        '
        Me.LblSex.AutoSize = True
        Me.LblSex.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblSex.Location = New System.Drawing.Point(16, 84)
        Me.LblSex.Name = "LblSex"
        Me.LblSex.Size = New System.Drawing.Size(47, 19)
        Me.LblSex.TabIndex = 6
        Me.LblSex.Text = "性別"
        '
        'LblLine
        '
        Me.LblLine.AutoSize = True
        Me.LblLine.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLine.Location = New System.Drawing.Point(16, 50)
        Me.LblLine.Name = "LblLine"
        Me.LblLine.Size = New System.Drawing.Size(66, 19)
        Me.LblLine.TabIndex = 4
        Me.LblLine.Text = "行番号"
        Me.LblLine.Visible = False
        '
        'LblPage
        '
        Me.LblPage.AutoSize = True
        Me.LblPage.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblPage.Location = New System.Drawing.Point(289, 16)
        Me.LblPage.Name = "LblPage"
        Me.LblPage.Size = New System.Drawing.Size(66, 19)
        Me.LblPage.TabIndex = 2
        Me.LblPage.Text = "頁番号"
        Me.LblPage.Visible = False
        '
        'LblBook
        '
        Me.LblBook.AutoSize = True
        Me.LblBook.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblBook.Location = New System.Drawing.Point(16, 16)
        Me.LblBook.Name = "LblBook"
        Me.LblBook.Size = New System.Drawing.Size(85, 19)
        Me.LblBook.TabIndex = 0
        Me.LblBook.Text = "簿冊番号"
        Me.LblBook.Visible = False
        '
        'CmbCheck
        '
        Me.CmbCheck.BackColor = System.Drawing.Color.White
        Me.CmbCheck.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.CmbCheck.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCheck.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbCheck.ForeColor = System.Drawing.Color.Black
        Me.CmbCheck.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.CmbCheck.FormattingEnabled = True
        Me.CmbCheck.Location = New System.Drawing.Point(134, 8)
        Me.CmbCheck.Name = "CmbCheck"
        Me.CmbCheck.NeedValue = False
        Me.CmbCheck.Size = New System.Drawing.Size(221, 27)
        Me.CmbCheck.TabIndex = 1
        Me.CmbCheck.UseKeyFocusEnter = False
        Me.CmbCheck.UseKeyFocusTab = True
        '
        'LblCheck
        '
        Me.LblCheck.AutoSize = True
        Me.LblCheck.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblCheck.Location = New System.Drawing.Point(16, 11)
        Me.LblCheck.Name = "LblCheck"
        Me.LblCheck.Size = New System.Drawing.Size(47, 19)
        Me.LblCheck.TabIndex = 0
        Me.LblCheck.Text = "状態"
        '
        'PnlSignBook
        '
        Me.PnlSignBook.BorderColor = System.Drawing.Color.Black
        Me.PnlSignBook.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlSignBook.BorderWidth = 1
        Me.PnlSignBook.Controls.Add(Me.TxtSignDay)
        Me.PnlSignBook.Controls.Add(Me.LblSignDay)
        Me.PnlSignBook.Controls.Add(Me.CmbCheck)
        Me.PnlSignBook.Controls.Add(Me.LblCheck)
        Me.PnlSignBook.Location = New System.Drawing.Point(13, 312)
        Me.PnlSignBook.Name = "PnlSignBook"
        Me.PnlSignBook.Size = New System.Drawing.Size(560, 75)
        Me.PnlSignBook.TabIndex = 1
        '
        'TxtSignDay
        '
        Me.TxtSignDay.BackColor = System.Drawing.Color.White
        Me.TxtSignDay.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TxtSignDay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtSignDay.FocusAllSelect = False
        Me.TxtSignDay.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtSignDay.ForeColor = System.Drawing.Color.Black
        Me.TxtSignDay.ForeFocusColor = System.Drawing.Color.Empty
        Me.TxtSignDay.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TxtSignDay.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtSignDay.Location = New System.Drawing.Point(134, 41)
        Me.TxtSignDay.MaxLength = 20
        Me.TxtSignDay.Name = "TxtSignDay"
        Me.TxtSignDay.NeedValue = False
        Me.TxtSignDay.PermitChars = ""
        Me.TxtSignDay.Size = New System.Drawing.Size(183, 28)
        Me.TxtSignDay.StopEnterBeep = False
        Me.TxtSignDay.TabIndex = 3
        Me.TxtSignDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtSignDay.UseFitFont = False
        Me.TxtSignDay.UseKeyFocusEnter = False
        Me.TxtSignDay.UseKeyFocusTab = True
        Me.TxtSignDay.UseReadOnlyColor = True
        Me.TxtSignDay.Visible = False
        '
        'LblSignDay
        '
        Me.LblSignDay.AutoSize = True
        Me.LblSignDay.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblSignDay.Location = New System.Drawing.Point(16, 43)
        Me.LblSignDay.Name = "LblSignDay"
        Me.LblSignDay.Size = New System.Drawing.Size(104, 19)
        Me.LblSignDay.TabIndex = 2
        Me.LblSignDay.Text = "署名記入日"
        Me.LblSignDay.Visible = False
        '
        '署名簿_補正登録
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 443)
        Me.Controls.Add(Me.PnlSignBook)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.BtnClear)
        Me.Controls.Add(Me.BtnUpdate)
        Me.Controls.Add(Me.PnlElectorInfo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "署名簿_補正登録"
        Me.Text = "住民でない者の登録"
        Me.TextFocusBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TextFocusForeColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(3, Byte), Integer))
        Me.ThemaColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ThemaFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ThemaForeStrongColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.ThemaSubBackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(49, Byte), Integer))
        Me.ThemaSubFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ThemaSubForeColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.PnlElectorInfo.ResumeLayout(False)
        Me.PnlElectorInfo.PerformLayout()
        Me.PnlSignBook.ResumeLayout(False)
        Me.PnlSignBook.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlElectorInfo As Mirenia.CustomPanel
    Friend WithEvents LblBirthDay As System.Windows.Forms.Label
    Friend WithEvents LblKanji As System.Windows.Forms.Label
    Friend WithEvents LblKanaName As System.Windows.Forms.Label
    Friend WithEvents LblSex As System.Windows.Forms.Label
    Friend WithEvents LblLine As System.Windows.Forms.Label
    Friend WithEvents LblPage As System.Windows.Forms.Label
    Friend WithEvents LblBook As System.Windows.Forms.Label
    Friend WithEvents LblAddressTwo As System.Windows.Forms.Label
    Friend WithEvents LblAddressOne As System.Windows.Forms.Label
    Friend WithEvents CmbSex As Mirenia.ControlBasisCombobox
    Friend WithEvents TxtLine As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents TxtPage As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents TxtBook As Mirenia.ControlBasisTextboxNumberOnly
    Friend WithEvents TxtKanji As Mirenia.ControlBasisTextbox
    Friend WithEvents TxtKanaName As Mirenia.ControlBasisTextbox
    Friend WithEvents TxtAddressTwo As Mirenia.ControlBasisTextbox
    Friend WithEvents TxtAddressOne As Mirenia.ControlBasisTextbox
    Friend WithEvents BtnUpdate As Mirenia.ControlBasisButton
    Friend WithEvents BtnClear As Mirenia.ControlBasisButton
    Friend WithEvents CloseButton As Mirenia.ControlBasisButton
    Friend WithEvents CmbCheck As Mirenia.ControlBasisCombobox
    Friend WithEvents LblCheck As System.Windows.Forms.Label
    Friend WithEvents PnlSignBook As Mirenia.CustomPanel
    Friend WithEvents LblSignDay As System.Windows.Forms.Label
    Public WithEvents TxtBirthDay As Mirenia.ControlBasisTextboxDate
    Public WithEvents TxtSignDay As Mirenia.ControlBasisTextboxDate
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cb_kai As Mirenia.ControlBasisCombobox
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
