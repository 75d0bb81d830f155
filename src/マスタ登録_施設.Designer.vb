<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class マスタ登録_施設
    Inherits Mirenia.マスタ登録_Basis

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(マスタ登録_施設))
        Me.HomeButton = New Mirenia.ControlBasisButton()
        Me.HomeNameTextbox = New Mirenia.ControlBasisTextbox()
        Me.PostLabel = New System.Windows.Forms.Label()
        Me.HaihunLabel = New System.Windows.Forms.Label()
        Me.AddressSelectButton = New Mirenia.ControlBasisButton()
        Me.AddressOneTextbox = New Mirenia.ControlBasisTextbox()
        Me.TelephoneNumberLabel = New System.Windows.Forms.Label()
        Me.VoteManagerLabel = New System.Windows.Forms.Label()
        Me.VoteManagerTextbox = New Mirenia.ControlBasisTextbox()
        Me.ClearButton = New Mirenia.ControlBasisButton()
        Me.UpdateButton = New Mirenia.ControlBasisButton()
        Me.DeleteButton = New Mirenia.ControlBasisButton()
        Me.ExitButton = New Mirenia.ControlBasisButton()
        Me.AutoNumberButton = New Mirenia.ControlBasisButton()
        Me.AddressColumnLabel = New System.Windows.Forms.Label()
        Me.TelephoneNumberTextboxNumberOnly = New Mirenia.ControlBasisTextbox()
        Me.HomeCodeTextbox = New Mirenia.ControlBasisTextboxNumberOnly()
        Me.ZIPCodeOneTextboxNumberOnly = New Mirenia.ControlBasisTextboxNumberOnly()
        Me.ZIPCodeTwoTextboxNumberOnly = New Mirenia.ControlBasisTextboxNumberOnly()
        Me.DistrictCombobox = New Mirenia.ControlBasisCombobox()
        Me.DistrictLabel = New System.Windows.Forms.Label()
        Me.HomeDivideLabal = New System.Windows.Forms.Label()
        Me.HomeDivideCombobox = New Mirenia.ControlBasisCombobox()
        Me.EditPanel = New Mirenia.CustomPanel()
        Me.AddressTwoTextbox = New Mirenia.ControlBasisTextbox()
        Me.PostSelectButton = New Mirenia.ControlBasisButton()
        Me.HonorificCombobox = New Mirenia.ControlBasisCombobox()
        Me.HonorificLabel = New System.Windows.Forms.Label()
        Me.PnlAddress = New Mirenia.CustomPanel()
        Me.PnlHome = New Mirenia.CustomPanel()
        Me.EditPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'HomeButton
        '
        Me.HomeButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.HomeButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.HomeButton.BackFocusImage = Nothing
        Me.HomeButton.DisenabledImage = Nothing
        Me.HomeButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HomeButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HomeButton.ForeColor = System.Drawing.Color.White
        Me.HomeButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.HomeButton.Image = CType(resources.GetObject("HomeButton.Image"), System.Drawing.Image)
        Me.HomeButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HomeButton.Location = New System.Drawing.Point(11, 129)
        Me.HomeButton.Name = "HomeButton"
        Me.HomeButton.Size = New System.Drawing.Size(84, 27)
        Me.HomeButton.TabIndex = 5
        Me.HomeButton.Text = "施設  "
        Me.HomeButton.UseKeyFocusEnter = False
        Me.HomeButton.UseKeyFocusTab = True
        Me.HomeButton.UseVisualStyleBackColor = False
        '
        'HomeNameTextbox
        '
        Me.HomeNameTextbox.BackColor = System.Drawing.Color.White
        Me.HomeNameTextbox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.HomeNameTextbox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HomeNameTextbox.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HomeNameTextbox.ForeColor = System.Drawing.Color.Black
        Me.HomeNameTextbox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.HomeNameTextbox.Location = New System.Drawing.Point(178, 129)
        Me.HomeNameTextbox.MaxLength = 80
        Me.HomeNameTextbox.Name = "HomeNameTextbox"
        Me.HomeNameTextbox.Size = New System.Drawing.Size(323, 27)
        Me.HomeNameTextbox.TabIndex = 7
        Me.HomeNameTextbox.UseKeyFocusEnter = False
        Me.HomeNameTextbox.UseKeyFocusTab = True
        '
        'PostLabel
        '
        Me.PostLabel.AutoSize = True
        Me.PostLabel.BackColor = System.Drawing.Color.Transparent
        Me.PostLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PostLabel.Location = New System.Drawing.Point(18, 218)
        Me.PostLabel.Name = "PostLabel"
        Me.PostLabel.Size = New System.Drawing.Size(28, 19)
        Me.PostLabel.TabIndex = 11
        Me.PostLabel.Text = "〒"
        '
        'HaihunLabel
        '
        Me.HaihunLabel.AutoSize = True
        Me.HaihunLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HaihunLabel.Location = New System.Drawing.Point(111, 218)
        Me.HaihunLabel.Name = "HaihunLabel"
        Me.HaihunLabel.Size = New System.Drawing.Size(19, 19)
        Me.HaihunLabel.TabIndex = 13
        Me.HaihunLabel.Text = "-"
        '
        'AddressSelectButton
        '
        Me.AddressSelectButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.AddressSelectButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.AddressSelectButton.BackFocusImage = Nothing
        Me.AddressSelectButton.DisenabledImage = Nothing
        Me.AddressSelectButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AddressSelectButton.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AddressSelectButton.ForeColor = System.Drawing.Color.White
        Me.AddressSelectButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.AddressSelectButton.Location = New System.Drawing.Point(245, 214)
        Me.AddressSelectButton.Name = "AddressSelectButton"
        Me.AddressSelectButton.Size = New System.Drawing.Size(160, 30)
        Me.AddressSelectButton.TabIndex = 23
        Me.AddressSelectButton.Text = "郵便番号から住所を検索"
        Me.AddressSelectButton.UseKeyFocusEnter = False
        Me.AddressSelectButton.UseKeyFocusTab = True
        Me.AddressSelectButton.UseVisualStyleBackColor = False
        '
        'AddressOneTextbox
        '
        Me.AddressOneTextbox.BackColor = System.Drawing.Color.White
        Me.AddressOneTextbox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.AddressOneTextbox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AddressOneTextbox.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AddressOneTextbox.ForeColor = System.Drawing.Color.Black
        Me.AddressOneTextbox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.AddressOneTextbox.Location = New System.Drawing.Point(22, 265)
        Me.AddressOneTextbox.MaxLength = 80
        Me.AddressOneTextbox.Name = "AddressOneTextbox"
        Me.AddressOneTextbox.Size = New System.Drawing.Size(560, 26)
        Me.AddressOneTextbox.TabIndex = 15
        Me.AddressOneTextbox.UseKeyFocusEnter = False
        Me.AddressOneTextbox.UseKeyFocusTab = True
        '
        'TelephoneNumberLabel
        '
        Me.TelephoneNumberLabel.AutoSize = True
        Me.TelephoneNumberLabel.BackColor = System.Drawing.Color.Transparent
        Me.TelephoneNumberLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TelephoneNumberLabel.Location = New System.Drawing.Point(48, 317)
        Me.TelephoneNumberLabel.Name = "TelephoneNumberLabel"
        Me.TelephoneNumberLabel.Size = New System.Drawing.Size(41, 19)
        Me.TelephoneNumberLabel.TabIndex = 17
        Me.TelephoneNumberLabel.Text = "TEL"
        '
        'VoteManagerLabel
        '
        Me.VoteManagerLabel.AutoSize = True
        Me.VoteManagerLabel.BackColor = System.Drawing.Color.Transparent
        Me.VoteManagerLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.VoteManagerLabel.Location = New System.Drawing.Point(48, 365)
        Me.VoteManagerLabel.Name = "VoteManagerLabel"
        Me.VoteManagerLabel.Size = New System.Drawing.Size(161, 19)
        Me.VoteManagerLabel.TabIndex = 19
        Me.VoteManagerLabel.Text = "不在者投票管理者"
        '
        'VoteManagerTextbox
        '
        Me.VoteManagerTextbox.BackColor = System.Drawing.Color.White
        Me.VoteManagerTextbox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.VoteManagerTextbox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.VoteManagerTextbox.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.VoteManagerTextbox.ForeColor = System.Drawing.Color.Black
        Me.VoteManagerTextbox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.VoteManagerTextbox.Location = New System.Drawing.Point(52, 387)
        Me.VoteManagerTextbox.MaxLength = 80
        Me.VoteManagerTextbox.Name = "VoteManagerTextbox"
        Me.VoteManagerTextbox.Size = New System.Drawing.Size(377, 26)
        Me.VoteManagerTextbox.TabIndex = 20
        Me.VoteManagerTextbox.UseKeyFocusEnter = False
        Me.VoteManagerTextbox.UseKeyFocusTab = True
        '
        'ClearButton
        '
        Me.ClearButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClearButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClearButton.BackFocusImage = Nothing
        Me.ClearButton.DisenabledImage = Nothing
        Me.ClearButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ClearButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ClearButton.ForeColor = System.Drawing.Color.White
        Me.ClearButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ClearButton.Image = CType(resources.GetObject("ClearButton.Image"), System.Drawing.Image)
        Me.ClearButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClearButton.Location = New System.Drawing.Point(598, 23)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(75, 60)
        Me.ClearButton.TabIndex = 25
        Me.ClearButton.Text = "クリア"
        Me.ClearButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ClearButton.UseKeyFocusEnter = False
        Me.ClearButton.UseKeyFocusTab = True
        Me.ClearButton.UseVisualStyleBackColor = False
        '
        'UpdateButton
        '
        Me.UpdateButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.UpdateButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.UpdateButton.BackFocusImage = Nothing
        Me.UpdateButton.DisenabledImage = Nothing
        Me.UpdateButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UpdateButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UpdateButton.ForeColor = System.Drawing.Color.White
        Me.UpdateButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.UpdateButton.Image = CType(resources.GetObject("UpdateButton.Image"), System.Drawing.Image)
        Me.UpdateButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.UpdateButton.Location = New System.Drawing.Point(598, 244)
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.Size = New System.Drawing.Size(75, 60)
        Me.UpdateButton.TabIndex = 26
        Me.UpdateButton.Text = "更新"
        Me.UpdateButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.UpdateButton.UseKeyFocusEnter = False
        Me.UpdateButton.UseKeyFocusTab = True
        Me.UpdateButton.UseVisualStyleBackColor = False
        '
        'DeleteButton
        '
        Me.DeleteButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DeleteButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DeleteButton.BackFocusImage = Nothing
        Me.DeleteButton.DisenabledImage = Nothing
        Me.DeleteButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteButton.ForeColor = System.Drawing.Color.White
        Me.DeleteButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.DeleteButton.Image = CType(resources.GetObject("DeleteButton.Image"), System.Drawing.Image)
        Me.DeleteButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.DeleteButton.Location = New System.Drawing.Point(598, 324)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(75, 60)
        Me.DeleteButton.TabIndex = 27
        Me.DeleteButton.Text = "削除"
        Me.DeleteButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DeleteButton.UseKeyFocusEnter = False
        Me.DeleteButton.UseKeyFocusTab = True
        Me.DeleteButton.UseVisualStyleBackColor = False
        '
        'ExitButton
        '
        Me.ExitButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExitButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExitButton.BackFocusImage = Nothing
        Me.ExitButton.DisenabledImage = Nothing
        Me.ExitButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExitButton.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExitButton.ForeColor = System.Drawing.Color.White
        Me.ExitButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ExitButton.Image = CType(resources.GetObject("ExitButton.Image"), System.Drawing.Image)
        Me.ExitButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ExitButton.Location = New System.Drawing.Point(598, 401)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(75, 60)
        Me.ExitButton.TabIndex = 28
        Me.ExitButton.Text = "閉じる"
        Me.ExitButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ExitButton.UseKeyFocusEnter = False
        Me.ExitButton.UseKeyFocusTab = True
        Me.ExitButton.UseVisualStyleBackColor = False
        '
        'AutoNumberButton
        '
        Me.AutoNumberButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.AutoNumberButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.AutoNumberButton.BackFocusImage = Nothing
        Me.AutoNumberButton.DisenabledImage = Nothing
        Me.AutoNumberButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AutoNumberButton.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AutoNumberButton.ForeColor = System.Drawing.Color.White
        Me.AutoNumberButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.AutoNumberButton.Location = New System.Drawing.Point(507, 129)
        Me.AutoNumberButton.Name = "AutoNumberButton"
        Me.AutoNumberButton.Size = New System.Drawing.Size(75, 27)
        Me.AutoNumberButton.TabIndex = 8
        Me.AutoNumberButton.Text = "自動発番"
        Me.AutoNumberButton.UseKeyFocusEnter = False
        Me.AutoNumberButton.UseKeyFocusTab = True
        Me.AutoNumberButton.UseVisualStyleBackColor = False
        '
        'AddressColumnLabel
        '
        Me.AddressColumnLabel.AutoSize = True
        Me.AddressColumnLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AddressColumnLabel.Location = New System.Drawing.Point(7, 192)
        Me.AddressColumnLabel.Name = "AddressColumnLabel"
        Me.AddressColumnLabel.Size = New System.Drawing.Size(47, 19)
        Me.AddressColumnLabel.TabIndex = 10
        Me.AddressColumnLabel.Text = "住所"
        '
        'TelephoneNumberTextboxNumberOnly
        '
        Me.TelephoneNumberTextboxNumberOnly.BackColor = System.Drawing.Color.White
        Me.TelephoneNumberTextboxNumberOnly.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.TelephoneNumberTextboxNumberOnly.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TelephoneNumberTextboxNumberOnly.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TelephoneNumberTextboxNumberOnly.ForeColor = System.Drawing.Color.Black
        Me.TelephoneNumberTextboxNumberOnly.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.TelephoneNumberTextboxNumberOnly.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TelephoneNumberTextboxNumberOnly.Location = New System.Drawing.Point(95, 315)
        Me.TelephoneNumberTextboxNumberOnly.MaxLength = 20
        Me.TelephoneNumberTextboxNumberOnly.Name = "TelephoneNumberTextboxNumberOnly"
        Me.TelephoneNumberTextboxNumberOnly.Size = New System.Drawing.Size(295, 26)
        Me.TelephoneNumberTextboxNumberOnly.TabIndex = 18
        Me.TelephoneNumberTextboxNumberOnly.UseKeyFocusEnter = False
        Me.TelephoneNumberTextboxNumberOnly.UseKeyFocusTab = True
        '
        'HomeCodeTextbox
        '
        Me.HomeCodeTextbox.BackColor = System.Drawing.Color.White
        Me.HomeCodeTextbox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.HomeCodeTextbox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HomeCodeTextbox.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HomeCodeTextbox.ForeColor = System.Drawing.Color.Black
        Me.HomeCodeTextbox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.HomeCodeTextbox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.HomeCodeTextbox.Location = New System.Drawing.Point(113, 129)
        Me.HomeCodeTextbox.MaxLength = 3
        Me.HomeCodeTextbox.Name = "HomeCodeTextbox"
        Me.HomeCodeTextbox.Size = New System.Drawing.Size(66, 27)
        Me.HomeCodeTextbox.TabIndex = 6
        Me.HomeCodeTextbox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.HomeCodeTextbox.UseKeyFocusEnter = False
        Me.HomeCodeTextbox.UseKeyFocusTab = True
        '
        'ZIPCodeOneTextboxNumberOnly
        '
        Me.ZIPCodeOneTextboxNumberOnly.BackColor = System.Drawing.Color.White
        Me.ZIPCodeOneTextboxNumberOnly.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.ZIPCodeOneTextboxNumberOnly.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ZIPCodeOneTextboxNumberOnly.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ZIPCodeOneTextboxNumberOnly.ForeColor = System.Drawing.Color.Black
        Me.ZIPCodeOneTextboxNumberOnly.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.ZIPCodeOneTextboxNumberOnly.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ZIPCodeOneTextboxNumberOnly.Location = New System.Drawing.Point(52, 214)
        Me.ZIPCodeOneTextboxNumberOnly.MaxLength = 3
        Me.ZIPCodeOneTextboxNumberOnly.Name = "ZIPCodeOneTextboxNumberOnly"
        Me.ZIPCodeOneTextboxNumberOnly.Size = New System.Drawing.Size(53, 26)
        Me.ZIPCodeOneTextboxNumberOnly.TabIndex = 12
        Me.ZIPCodeOneTextboxNumberOnly.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ZIPCodeOneTextboxNumberOnly.UseKeyFocusEnter = False
        Me.ZIPCodeOneTextboxNumberOnly.UseKeyFocusTab = True
        '
        'ZIPCodeTwoTextboxNumberOnly
        '
        Me.ZIPCodeTwoTextboxNumberOnly.BackColor = System.Drawing.Color.White
        Me.ZIPCodeTwoTextboxNumberOnly.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.ZIPCodeTwoTextboxNumberOnly.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ZIPCodeTwoTextboxNumberOnly.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ZIPCodeTwoTextboxNumberOnly.ForeColor = System.Drawing.Color.Black
        Me.ZIPCodeTwoTextboxNumberOnly.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.ZIPCodeTwoTextboxNumberOnly.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.ZIPCodeTwoTextboxNumberOnly.Location = New System.Drawing.Point(136, 214)
        Me.ZIPCodeTwoTextboxNumberOnly.MaxLength = 4
        Me.ZIPCodeTwoTextboxNumberOnly.Name = "ZIPCodeTwoTextboxNumberOnly"
        Me.ZIPCodeTwoTextboxNumberOnly.Size = New System.Drawing.Size(63, 26)
        Me.ZIPCodeTwoTextboxNumberOnly.TabIndex = 14
        Me.ZIPCodeTwoTextboxNumberOnly.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ZIPCodeTwoTextboxNumberOnly.UseKeyFocusEnter = False
        Me.ZIPCodeTwoTextboxNumberOnly.UseKeyFocusTab = True
        '
        'DistrictCombobox
        '
        Me.DistrictCombobox.BackColor = System.Drawing.Color.White
        Me.DistrictCombobox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.DistrictCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DistrictCombobox.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DistrictCombobox.ForeColor = System.Drawing.Color.Black
        Me.DistrictCombobox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.DistrictCombobox.FormattingEnabled = True
        Me.DistrictCombobox.Location = New System.Drawing.Point(113, 23)
        Me.DistrictCombobox.Name = "DistrictCombobox"
        Me.DistrictCombobox.Size = New System.Drawing.Size(388, 27)
        Me.DistrictCombobox.TabIndex = 2
        Me.DistrictCombobox.UseKeyFocusEnter = False
        Me.DistrictCombobox.UseKeyFocusTab = True
        '
        'DistrictLabel
        '
        Me.DistrictLabel.AutoSize = True
        Me.DistrictLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DistrictLabel.Location = New System.Drawing.Point(48, 26)
        Me.DistrictLabel.Name = "DistrictLabel"
        Me.DistrictLabel.Size = New System.Drawing.Size(47, 19)
        Me.DistrictLabel.TabIndex = 1
        Me.DistrictLabel.Text = "分類"
        '
        'HomeDivideLabal
        '
        Me.HomeDivideLabal.AutoSize = True
        Me.HomeDivideLabal.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HomeDivideLabal.Location = New System.Drawing.Point(10, 79)
        Me.HomeDivideLabal.Name = "HomeDivideLabal"
        Me.HomeDivideLabal.Size = New System.Drawing.Size(85, 19)
        Me.HomeDivideLabal.TabIndex = 3
        Me.HomeDivideLabal.Text = "施設区分"
        '
        'HomeDivideCombobox
        '
        Me.HomeDivideCombobox.BackColor = System.Drawing.Color.White
        Me.HomeDivideCombobox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.HomeDivideCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HomeDivideCombobox.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HomeDivideCombobox.ForeColor = System.Drawing.Color.Black
        Me.HomeDivideCombobox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.HomeDivideCombobox.FormattingEnabled = True
        Me.HomeDivideCombobox.Location = New System.Drawing.Point(113, 76)
        Me.HomeDivideCombobox.Name = "HomeDivideCombobox"
        Me.HomeDivideCombobox.Size = New System.Drawing.Size(388, 27)
        Me.HomeDivideCombobox.TabIndex = 4
        Me.HomeDivideCombobox.UseKeyFocusEnter = False
        Me.HomeDivideCombobox.UseKeyFocusTab = True
        '
        'EditPanel
        '
        Me.EditPanel.BorderColor = System.Drawing.Color.Black
        Me.EditPanel.BorderWidth = 1
        Me.EditPanel.Controls.Add(Me.AddressTwoTextbox)
        Me.EditPanel.Controls.Add(Me.PostSelectButton)
        Me.EditPanel.Controls.Add(Me.HonorificCombobox)
        Me.EditPanel.Controls.Add(Me.HonorificLabel)
        Me.EditPanel.Controls.Add(Me.HomeDivideCombobox)
        Me.EditPanel.Controls.Add(Me.HomeDivideLabal)
        Me.EditPanel.Controls.Add(Me.DistrictLabel)
        Me.EditPanel.Controls.Add(Me.DistrictCombobox)
        Me.EditPanel.Controls.Add(Me.ZIPCodeTwoTextboxNumberOnly)
        Me.EditPanel.Controls.Add(Me.ZIPCodeOneTextboxNumberOnly)
        Me.EditPanel.Controls.Add(Me.HomeCodeTextbox)
        Me.EditPanel.Controls.Add(Me.TelephoneNumberTextboxNumberOnly)
        Me.EditPanel.Controls.Add(Me.AddressColumnLabel)
        Me.EditPanel.Controls.Add(Me.AutoNumberButton)
        Me.EditPanel.Controls.Add(Me.ExitButton)
        Me.EditPanel.Controls.Add(Me.DeleteButton)
        Me.EditPanel.Controls.Add(Me.UpdateButton)
        Me.EditPanel.Controls.Add(Me.ClearButton)
        Me.EditPanel.Controls.Add(Me.VoteManagerTextbox)
        Me.EditPanel.Controls.Add(Me.VoteManagerLabel)
        Me.EditPanel.Controls.Add(Me.TelephoneNumberLabel)
        Me.EditPanel.Controls.Add(Me.AddressOneTextbox)
        Me.EditPanel.Controls.Add(Me.AddressSelectButton)
        Me.EditPanel.Controls.Add(Me.HaihunLabel)
        Me.EditPanel.Controls.Add(Me.PostLabel)
        Me.EditPanel.Controls.Add(Me.HomeNameTextbox)
        Me.EditPanel.Controls.Add(Me.HomeButton)
        Me.EditPanel.Controls.Add(Me.PnlAddress)
        Me.EditPanel.Controls.Add(Me.PnlHome)
        Me.EditPanel.Location = New System.Drawing.Point(7, 6)
        Me.EditPanel.Name = "EditPanel"
        Me.EditPanel.Size = New System.Drawing.Size(685, 475)
        Me.EditPanel.TabIndex = 0
        '
        'AddressTwoTextbox
        '
        Me.AddressTwoTextbox.BackColor = System.Drawing.Color.White
        Me.AddressTwoTextbox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.AddressTwoTextbox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AddressTwoTextbox.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AddressTwoTextbox.ForeColor = System.Drawing.Color.Black
        Me.AddressTwoTextbox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.AddressTwoTextbox.Location = New System.Drawing.Point(52, 449)
        Me.AddressTwoTextbox.MaxLength = 80
        Me.AddressTwoTextbox.Name = "AddressTwoTextbox"
        Me.AddressTwoTextbox.Size = New System.Drawing.Size(530, 26)
        Me.AddressTwoTextbox.TabIndex = 16
        Me.AddressTwoTextbox.UseKeyFocusEnter = False
        Me.AddressTwoTextbox.UseKeyFocusTab = True
        Me.AddressTwoTextbox.Visible = False
        '
        'PostSelectButton
        '
        Me.PostSelectButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PostSelectButton.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PostSelectButton.BackFocusImage = Nothing
        Me.PostSelectButton.DisenabledImage = Nothing
        Me.PostSelectButton.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PostSelectButton.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PostSelectButton.ForeColor = System.Drawing.Color.White
        Me.PostSelectButton.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.PostSelectButton.Location = New System.Drawing.Point(420, 214)
        Me.PostSelectButton.Name = "PostSelectButton"
        Me.PostSelectButton.Size = New System.Drawing.Size(160, 30)
        Me.PostSelectButton.TabIndex = 24
        Me.PostSelectButton.Text = "住所から郵便番号を検索"
        Me.PostSelectButton.UseKeyFocusEnter = False
        Me.PostSelectButton.UseKeyFocusTab = True
        Me.PostSelectButton.UseVisualStyleBackColor = False
        '
        'HonorificCombobox
        '
        Me.HonorificCombobox.BackColor = System.Drawing.Color.White
        Me.HonorificCombobox.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.HonorificCombobox.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HonorificCombobox.ForeColor = System.Drawing.Color.Black
        Me.HonorificCombobox.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.HonorificCombobox.FormattingEnabled = True
        Me.HonorificCombobox.Location = New System.Drawing.Point(452, 386)
        Me.HonorificCombobox.Name = "HonorificCombobox"
        Me.HonorificCombobox.Size = New System.Drawing.Size(82, 27)
        Me.HonorificCombobox.TabIndex = 22
        Me.HonorificCombobox.UseKeyFocusEnter = False
        Me.HonorificCombobox.UseKeyFocusTab = True
        '
        'HonorificLabel
        '
        Me.HonorificLabel.AutoSize = True
        Me.HonorificLabel.BackColor = System.Drawing.Color.Transparent
        Me.HonorificLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HonorificLabel.Location = New System.Drawing.Point(448, 365)
        Me.HonorificLabel.Name = "HonorificLabel"
        Me.HonorificLabel.Size = New System.Drawing.Size(47, 19)
        Me.HonorificLabel.TabIndex = 21
        Me.HonorificLabel.Text = "敬称"
        '
        'PnlAddress
        '
        Me.PnlAddress.BorderColor = System.Drawing.Color.Black
        Me.PnlAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlAddress.BorderWidth = 1
        Me.PnlAddress.Location = New System.Drawing.Point(5, 181)
        Me.PnlAddress.Name = "PnlAddress"
        Me.PnlAddress.Size = New System.Drawing.Size(587, 280)
        Me.PnlAddress.TabIndex = 9
        '
        'PnlHome
        '
        Me.PnlHome.BorderColor = System.Drawing.Color.Black
        Me.PnlHome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlHome.BorderWidth = 1
        Me.PnlHome.Location = New System.Drawing.Point(5, 7)
        Me.PnlHome.Name = "PnlHome"
        Me.PnlHome.Size = New System.Drawing.Size(587, 165)
        Me.PnlHome.TabIndex = 0
        '
        'マスタ登録_施設
        '
        Me.ClientSize = New System.Drawing.Size(692, 479)
        Me.Controls.Add(Me.EditPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "マスタ登録_施設"
        Me.Text = "施設登録"
        Me.EditPanel.ResumeLayout(False)
        Me.EditPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HomeButton As ControlBasisButton
    Friend WithEvents HomeNameTextbox As ControlBasisTextbox
    Friend WithEvents PostLabel As System.Windows.Forms.Label
    Friend WithEvents HaihunLabel As System.Windows.Forms.Label
    Friend WithEvents AddressSelectButton As ControlBasisButton
    Friend WithEvents AddressOneTextbox As ControlBasisTextbox
    Friend WithEvents TelephoneNumberLabel As System.Windows.Forms.Label
    Friend WithEvents VoteManagerLabel As System.Windows.Forms.Label
    Friend WithEvents VoteManagerTextbox As ControlBasisTextbox
    Friend WithEvents ClearButton As ControlBasisButton
    Friend WithEvents UpdateButton As ControlBasisButton
    Friend WithEvents DeleteButton As ControlBasisButton
    Friend WithEvents ExitButton As ControlBasisButton
    Friend WithEvents AutoNumberButton As ControlBasisButton
    Friend WithEvents AddressColumnLabel As System.Windows.Forms.Label
    Friend WithEvents TelephoneNumberTextboxNumberOnly As ControlBasisTextbox
    Friend WithEvents HomeCodeTextbox As ControlBasisTextboxNumberOnly
    Friend WithEvents ZIPCodeOneTextboxNumberOnly As ControlBasisTextboxNumberOnly
    Friend WithEvents ZIPCodeTwoTextboxNumberOnly As ControlBasisTextboxNumberOnly
    Friend WithEvents DistrictCombobox As ControlBasisCombobox
    Friend WithEvents DistrictLabel As System.Windows.Forms.Label
    Friend WithEvents HomeDivideLabal As System.Windows.Forms.Label
    Friend WithEvents HomeDivideCombobox As ControlBasisCombobox
    Friend WithEvents EditPanel As CustomPanel
    Friend WithEvents HonorificCombobox As ControlBasisCombobox
    Friend WithEvents HonorificLabel As System.Windows.Forms.Label
    Friend WithEvents PostSelectButton As ControlBasisButton
    Friend WithEvents AddressTwoTextbox As ControlBasisTextbox
    Friend WithEvents PnlAddress As CustomPanel
    Friend WithEvents PnlHome As CustomPanel
End Class
