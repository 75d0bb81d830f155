<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AcceptAddDeputy
    Inherits FormBasis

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AcceptAddDeputy))
        Me.BtnSet = New Mirenia.ControlBasisButton
        Me.BtnCancel = New Mirenia.ControlBasisButton
        Me.PnlInput = New Mirenia.CustomPanel
        Me.CmbNameDeputy2 = New Mirenia.ControlBasisCombobox
        Me.CmbDeputy = New Mirenia.ControlBasisCombobox
        Me.CmbNameDeputy1 = New Mirenia.ControlBasisCombobox
        Me.LblHDeputyCode = New System.Windows.Forms.Label
        Me.TxtNameDeputy2 = New Mirenia.ControlBasisTextbox
        Me.TxtNameDeputy1 = New Mirenia.ControlBasisTextbox
        Me.LblHNameDeputy2 = New System.Windows.Forms.Label
        Me.LblHNameDeputy1 = New System.Windows.Forms.Label
        Me.PnlInput.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnSet
        '
        Me.BtnSet.BackFocus = System.Drawing.Color.Empty
        Me.BtnSet.BackFocusImage = Nothing
        Me.BtnSet.DisenabledImage = Nothing
        Me.BtnSet.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSet.ForeFocusColor = System.Drawing.Color.Empty
        Me.BtnSet.Image = CType(resources.GetObject("BtnSet.Image"), System.Drawing.Image)
        Me.BtnSet.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnSet.IsInvertView = False
        Me.BtnSet.Location = New System.Drawing.Point(12, 156)
        Me.BtnSet.Name = "BtnSet"
        Me.BtnSet.PaintFocusFrame = True
        Me.BtnSet.Size = New System.Drawing.Size(113, 37)
        Me.BtnSet.TabIndex = 1
        Me.BtnSet.Text = "決定"
        Me.BtnSet.UseKeyFocusArrow = False
        Me.BtnSet.UseKeyFocusEnter = False
        Me.BtnSet.UseKeyFocusTab = True
        Me.BtnSet.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.BackFocus = System.Drawing.Color.Empty
        Me.BtnCancel.BackFocusImage = Nothing
        Me.BtnCancel.DisenabledImage = Nothing
        Me.BtnCancel.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCancel.ForeFocusColor = System.Drawing.Color.Empty
        Me.BtnCancel.Image = CType(resources.GetObject("BtnCancel.Image"), System.Drawing.Image)
        Me.BtnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnCancel.IsInvertView = False
        Me.BtnCancel.Location = New System.Drawing.Point(389, 156)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.PaintFocusFrame = True
        Me.BtnCancel.Size = New System.Drawing.Size(113, 37)
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.Text = "キャンセル"
        Me.BtnCancel.UseKeyFocusArrow = False
        Me.BtnCancel.UseKeyFocusEnter = False
        Me.BtnCancel.UseKeyFocusTab = True
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'PnlInput
        '
        Me.PnlInput.BorderColor = System.Drawing.Color.Black
        Me.PnlInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlInput.BorderWidth = 1
        Me.PnlInput.Controls.Add(Me.CmbNameDeputy2)
        Me.PnlInput.Controls.Add(Me.CmbDeputy)
        Me.PnlInput.Controls.Add(Me.CmbNameDeputy1)
        Me.PnlInput.Controls.Add(Me.LblHDeputyCode)
        Me.PnlInput.Controls.Add(Me.TxtNameDeputy2)
        Me.PnlInput.Controls.Add(Me.TxtNameDeputy1)
        Me.PnlInput.Controls.Add(Me.LblHNameDeputy2)
        Me.PnlInput.Controls.Add(Me.LblHNameDeputy1)
        Me.PnlInput.Location = New System.Drawing.Point(12, 12)
        Me.PnlInput.Name = "PnlInput"
        Me.PnlInput.Size = New System.Drawing.Size(490, 127)
        Me.PnlInput.TabIndex = 0
        '
        'CmbNameDeputy2
        '
        Me.CmbNameDeputy2.BackColor = System.Drawing.Color.White
        Me.CmbNameDeputy2.BackFocusColor = System.Drawing.Color.White
        Me.CmbNameDeputy2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbNameDeputy2.ForeColor = System.Drawing.Color.Black
        Me.CmbNameDeputy2.ForeFocusColor = System.Drawing.Color.Empty
        Me.CmbNameDeputy2.FormattingEnabled = True
        Me.CmbNameDeputy2.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.CmbNameDeputy2.Location = New System.Drawing.Point(152, 84)
        Me.CmbNameDeputy2.Name = "CmbNameDeputy2"
        Me.CmbNameDeputy2.NeedValue = False
        Me.CmbNameDeputy2.Size = New System.Drawing.Size(320, 27)
        Me.CmbNameDeputy2.TabIndex = 4
        Me.CmbNameDeputy2.UseKeyFocusEnter = False
        Me.CmbNameDeputy2.UseKeyFocusTab = True
        '
        'CmbDeputy
        '
        Me.CmbDeputy.BackColor = System.Drawing.Color.White
        Me.CmbDeputy.BackFocusColor = System.Drawing.Color.White
        Me.CmbDeputy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDeputy.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbDeputy.ForeColor = System.Drawing.Color.Black
        Me.CmbDeputy.ForeFocusColor = System.Drawing.Color.Empty
        Me.CmbDeputy.FormattingEnabled = True
        Me.CmbDeputy.Location = New System.Drawing.Point(152, 18)
        Me.CmbDeputy.Name = "CmbDeputy"
        Me.CmbDeputy.NeedValue = False
        Me.CmbDeputy.Size = New System.Drawing.Size(320, 27)
        Me.CmbDeputy.TabIndex = 0
        Me.CmbDeputy.UseKeyFocusEnter = False
        Me.CmbDeputy.UseKeyFocusTab = True
        '
        'CmbNameDeputy1
        '
        Me.CmbNameDeputy1.BackColor = System.Drawing.Color.White
        Me.CmbNameDeputy1.BackFocusColor = System.Drawing.Color.White
        Me.CmbNameDeputy1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbNameDeputy1.ForeColor = System.Drawing.Color.Black
        Me.CmbNameDeputy1.ForeFocusColor = System.Drawing.Color.Empty
        Me.CmbNameDeputy1.FormattingEnabled = True
        Me.CmbNameDeputy1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.CmbNameDeputy1.Location = New System.Drawing.Point(152, 51)
        Me.CmbNameDeputy1.Name = "CmbNameDeputy1"
        Me.CmbNameDeputy1.NeedValue = False
        Me.CmbNameDeputy1.Size = New System.Drawing.Size(320, 27)
        Me.CmbNameDeputy1.TabIndex = 3
        Me.CmbNameDeputy1.UseKeyFocusEnter = False
        Me.CmbNameDeputy1.UseKeyFocusTab = True
        '
        'LblHDeputyCode
        '
        Me.LblHDeputyCode.AutoSize = True
        Me.LblHDeputyCode.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblHDeputyCode.Location = New System.Drawing.Point(15, 23)
        Me.LblHDeputyCode.Name = "LblHDeputyCode"
        Me.LblHDeputyCode.Size = New System.Drawing.Size(72, 16)
        Me.LblHDeputyCode.TabIndex = 6
        Me.LblHDeputyCode.Text = "代理事由"
        '
        'TxtNameDeputy2
        '
        Me.TxtNameDeputy2.BackColor = System.Drawing.Color.White
        Me.TxtNameDeputy2.BackFocusColor = System.Drawing.Color.White
        Me.TxtNameDeputy2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtNameDeputy2.FocusAllSelect = False
        Me.TxtNameDeputy2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtNameDeputy2.ForeColor = System.Drawing.Color.Black
        Me.TxtNameDeputy2.ForeFocusColor = System.Drawing.Color.Empty
        Me.TxtNameDeputy2.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.TxtNameDeputy2.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtNameDeputy2.Location = New System.Drawing.Point(152, 85)
        Me.TxtNameDeputy2.Name = "TxtNameDeputy2"
        Me.TxtNameDeputy2.NeedValue = False
        Me.TxtNameDeputy2.PermitChars = ""
        Me.TxtNameDeputy2.Size = New System.Drawing.Size(320, 27)
        Me.TxtNameDeputy2.TabIndex = 2
        Me.TxtNameDeputy2.UseKeyFocusEnter = False
        Me.TxtNameDeputy2.UseKeyFocusTab = True
        Me.TxtNameDeputy2.UseReadOnlyColor = True
        Me.TxtNameDeputy2.Visible = False
        '
        'TxtNameDeputy1
        '
        Me.TxtNameDeputy1.BackColor = System.Drawing.Color.White
        Me.TxtNameDeputy1.BackFocusColor = System.Drawing.Color.White
        Me.TxtNameDeputy1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtNameDeputy1.FocusAllSelect = False
        Me.TxtNameDeputy1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtNameDeputy1.ForeColor = System.Drawing.Color.Black
        Me.TxtNameDeputy1.ForeFocusColor = System.Drawing.Color.Empty
        Me.TxtNameDeputy1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.TxtNameDeputy1.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.TxtNameDeputy1.Location = New System.Drawing.Point(152, 52)
        Me.TxtNameDeputy1.Name = "TxtNameDeputy1"
        Me.TxtNameDeputy1.NeedValue = False
        Me.TxtNameDeputy1.PermitChars = ""
        Me.TxtNameDeputy1.Size = New System.Drawing.Size(320, 27)
        Me.TxtNameDeputy1.TabIndex = 1
        Me.TxtNameDeputy1.UseKeyFocusEnter = False
        Me.TxtNameDeputy1.UseKeyFocusTab = True
        Me.TxtNameDeputy1.UseReadOnlyColor = True
        Me.TxtNameDeputy1.Visible = False
        '
        'LblHNameDeputy2
        '
        Me.LblHNameDeputy2.AutoSize = True
        Me.LblHNameDeputy2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblHNameDeputy2.Location = New System.Drawing.Point(15, 90)
        Me.LblHNameDeputy2.Name = "LblHNameDeputy2"
        Me.LblHNameDeputy2.Size = New System.Drawing.Size(131, 16)
        Me.LblHNameDeputy2.TabIndex = 7
        Me.LblHNameDeputy2.Text = "代理補助者氏名２"
        '
        'LblHNameDeputy1
        '
        Me.LblHNameDeputy1.AutoSize = True
        Me.LblHNameDeputy1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblHNameDeputy1.Location = New System.Drawing.Point(15, 57)
        Me.LblHNameDeputy1.Name = "LblHNameDeputy1"
        Me.LblHNameDeputy1.Size = New System.Drawing.Size(131, 16)
        Me.LblHNameDeputy1.TabIndex = 5
        Me.LblHNameDeputy1.Text = "代理補助者氏名１"
        '
        'AcceptAddDeputy
        '
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(514, 205)
        Me.Controls.Add(Me.PnlInput)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnSet)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "AcceptAddDeputy"
        Me.Text = "代理補助者登録"
        Me.PnlInput.ResumeLayout(False)
        Me.PnlInput.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnSet As Mirenia.ControlBasisButton
    Friend WithEvents BtnCancel As Mirenia.ControlBasisButton
    Friend WithEvents PnlInput As Mirenia.CustomPanel
    Friend WithEvents LblHNameDeputy2 As System.Windows.Forms.Label
    Friend WithEvents LblHNameDeputy1 As System.Windows.Forms.Label
    Friend WithEvents TxtNameDeputy1 As Mirenia.ControlBasisTextbox
    Friend WithEvents TxtNameDeputy2 As Mirenia.ControlBasisTextbox
    Friend WithEvents LblHDeputyCode As System.Windows.Forms.Label
    Friend WithEvents CmbDeputy As Mirenia.ControlBasisCombobox
    Friend WithEvents CmbNameDeputy2 As Mirenia.ControlBasisCombobox
    Friend WithEvents CmbNameDeputy1 As Mirenia.ControlBasisCombobox

End Class
