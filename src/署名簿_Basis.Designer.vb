<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 署名簿_Basis
    Inherits Mirenia.FormBasisAccept

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblSignBook = New System.Windows.Forms.Label
        Me.TxtSignBook = New Mirenia.ControlBasisTextboxNumberOnly
        Me.LblSignLine = New System.Windows.Forms.Label
        Me.TxtSignLine = New Mirenia.ControlBasisTextboxNumberOnly
        Me.LblCheck = New System.Windows.Forms.Label
        Me.CmbCheck = New Mirenia.ControlBasisCombobox
        Me.LblSignState = New System.Windows.Forms.Label
        Me.PnlAccept.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblSignBook
        '
        Me.LblSignBook.AutoSize = True
        Me.LblSignBook.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblSignBook.Location = New System.Drawing.Point(8, 14)
        Me.LblSignBook.Name = "LblSignBook"
        Me.LblSignBook.Size = New System.Drawing.Size(72, 16)
        Me.LblSignBook.TabIndex = 10
        Me.LblSignBook.Text = "簿冊番号"
        '
        'TxtSignBook
        '
        Me.TxtSignBook.BackColor = System.Drawing.Color.White
        Me.TxtSignBook.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtSignBook.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtSignBook.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtSignBook.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtSignBook.Location = New System.Drawing.Point(100, 9)
        Me.TxtSignBook.MaxLength = 5
        Me.TxtSignBook.Name = "TxtSignBook"
        Me.TxtSignBook.NeedValue = True
        Me.TxtSignBook.PermitChars = "0123456789"
        Me.TxtSignBook.Size = New System.Drawing.Size(100, 27)
        Me.TxtSignBook.TabIndex = 11
        Me.TxtSignBook.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtSignBook.UseKeyFocusEnter = True
        Me.TxtSignBook.UseKeyFocusTab = True
        '
        'LblSignLine
        '
        Me.LblSignLine.AutoSize = True
        Me.LblSignLine.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblSignLine.Location = New System.Drawing.Point(8, 48)
        Me.LblSignLine.Name = "LblSignLine"
        Me.LblSignLine.Size = New System.Drawing.Size(56, 16)
        Me.LblSignLine.TabIndex = 12
        Me.LblSignLine.Text = "行番号"
        '
        'TxtSignLine
        '
        Me.TxtSignLine.BackColor = System.Drawing.Color.White
        Me.TxtSignLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtSignLine.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtSignLine.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TxtSignLine.ImeModeFixed = System.Windows.Forms.ImeMode.Disable
        Me.TxtSignLine.Location = New System.Drawing.Point(100, 43)
        Me.TxtSignLine.MaxLength = 5
        Me.TxtSignLine.Name = "TxtSignLine"
        Me.TxtSignLine.NeedValue = True
        Me.TxtSignLine.PermitChars = "0123456789"
        Me.TxtSignLine.Size = New System.Drawing.Size(100, 27)
        Me.TxtSignLine.TabIndex = 13
        Me.TxtSignLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TxtSignLine.UseKeyFocusEnter = True
        Me.TxtSignLine.UseKeyFocusTab = True
        '
        'LblCheck
        '
        Me.LblCheck.AutoSize = True
        Me.LblCheck.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblCheck.Location = New System.Drawing.Point(8, 82)
        Me.LblCheck.Name = "LblCheck"
        Me.LblCheck.Size = New System.Drawing.Size(40, 16)
        Me.LblCheck.TabIndex = 14
        Me.LblCheck.Text = "状態"
        '
        'CmbCheck
        '
        Me.CmbCheck.BackColor = System.Drawing.Color.White
        Me.CmbCheck.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCheck.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbCheck.FormattingEnabled = True
        Me.CmbCheck.Location = New System.Drawing.Point(100, 77)
        Me.CmbCheck.Name = "CmbCheck"
        Me.CmbCheck.NeedValue = True
        Me.CmbCheck.Size = New System.Drawing.Size(190, 27)
        Me.CmbCheck.TabIndex = 15
        Me.CmbCheck.UseKeyFocusEnter = True
        Me.CmbCheck.UseKeyFocusTab = True
        '
        'LblSignState
        '
        Me.LblSignState.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblSignState.Location = New System.Drawing.Point(8, 112)
        Me.LblSignState.Name = "LblSignState"
        Me.LblSignState.Size = New System.Drawing.Size(190, 20)
        Me.LblSignState.TabIndex = 16
        '
        'PnlAccept
        '
        Me.PnlAccept.Controls.Add(Me.LblSignBook)
        Me.PnlAccept.Controls.Add(Me.TxtSignBook)
        Me.PnlAccept.Controls.Add(Me.LblSignLine)
        Me.PnlAccept.Controls.Add(Me.TxtSignLine)
        Me.PnlAccept.Controls.Add(Me.LblCheck)
        Me.PnlAccept.Controls.Add(Me.CmbCheck)
        Me.PnlAccept.Controls.Add(Me.LblSignState)
        '
        'BtnAccept
        '
        Me.BtnAccept.Text = "登録"
        '
        '署名簿_Basis
        '
        Me.Name = "署名簿_Basis"
        Me.PnlAccept.ResumeLayout(False)
        Me.PnlAccept.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents LblSignBook As System.Windows.Forms.Label
    Protected WithEvents TxtSignBook As Mirenia.ControlBasisTextboxNumberOnly
    Protected WithEvents LblSignLine As System.Windows.Forms.Label
    Protected WithEvents TxtSignLine As Mirenia.ControlBasisTextboxNumberOnly
    Protected WithEvents LblCheck As System.Windows.Forms.Label
    Protected WithEvents CmbCheck As Mirenia.ControlBasisCombobox
    Protected WithEvents LblSignState As System.Windows.Forms.Label
End Class
