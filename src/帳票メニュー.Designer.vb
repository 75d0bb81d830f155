<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 帳票メニュー
    Inherits 帳票メニュー_Basis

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(帳票メニュー))
        Me.cmdPrtEnd = New Mirenia.ControlBasisButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdPrt06 = New Mirenia.ControlBasisButton
        Me.cmdPrt01 = New Mirenia.ControlBasisButton
        Me.cb_sday = New Mirenia.ControlBasisCombobox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdPrt41 = New Mirenia.ControlBasisButton
        Me.cmdPrt40 = New Mirenia.ControlBasisButton
        Me.cmdPrt02 = New Mirenia.ControlBasisButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.cb_kai = New Mirenia.ControlBasisCombobox
        Me.cmdPrt45 = New Mirenia.ControlBasisButton
        Me.cmdPrt42 = New Mirenia.ControlBasisButton
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdPrtEnd
        '
        Me.cmdPrtEnd.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrtEnd.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrtEnd.BackFocusImage = Nothing
        Me.cmdPrtEnd.DisenabledImage = Nothing
        Me.cmdPrtEnd.FocusFont = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrtEnd.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrtEnd.ForeColor = System.Drawing.Color.White
        Me.cmdPrtEnd.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrtEnd.Image = CType(resources.GetObject("cmdPrtEnd.Image"), System.Drawing.Image)
        Me.cmdPrtEnd.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdPrtEnd.IsInvertView = False
        Me.cmdPrtEnd.Location = New System.Drawing.Point(770, 540)
        Me.cmdPrtEnd.Name = "cmdPrtEnd"
        Me.cmdPrtEnd.PaintFocusFrame = True
        Me.cmdPrtEnd.Size = New System.Drawing.Size(120, 50)
        Me.cmdPrtEnd.TabIndex = 81
        Me.cmdPrtEnd.Text = "閉じる"
        Me.cmdPrtEnd.UseKeyFocusArrow = False
        Me.cmdPrtEnd.UseKeyFocusEnter = False
        Me.cmdPrtEnd.UseKeyFocusTab = True
        Me.cmdPrtEnd.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(83, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 21)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "執行日"
        '
        'cmdPrt06
        '
        Me.cmdPrt06.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt06.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt06.BackFocusImage = Nothing
        Me.cmdPrt06.DisenabledImage = Nothing
        Me.cmdPrt06.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt06.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt06.ForeColor = System.Drawing.Color.White
        Me.cmdPrt06.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt06.IsInvertView = False
        Me.cmdPrt06.Location = New System.Drawing.Point(10, 85)
        Me.cmdPrt06.Name = "cmdPrt06"
        Me.cmdPrt06.PaintFocusFrame = True
        Me.cmdPrt06.Size = New System.Drawing.Size(190, 40)
        Me.cmdPrt06.TabIndex = 2
        Me.cmdPrt06.Text = "異動者一覧"
        Me.cmdPrt06.UseKeyFocusArrow = False
        Me.cmdPrt06.UseKeyFocusEnter = False
        Me.cmdPrt06.UseKeyFocusTab = True
        Me.cmdPrt06.UseVisualStyleBackColor = False
        '
        'cmdPrt01
        '
        Me.cmdPrt01.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt01.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt01.BackFocusImage = Nothing
        Me.cmdPrt01.DisenabledImage = Nothing
        Me.cmdPrt01.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt01.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt01.ForeColor = System.Drawing.Color.White
        Me.cmdPrt01.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt01.IsInvertView = False
        Me.cmdPrt01.Location = New System.Drawing.Point(10, 35)
        Me.cmdPrt01.Name = "cmdPrt01"
        Me.cmdPrt01.PaintFocusFrame = True
        Me.cmdPrt01.Size = New System.Drawing.Size(190, 40)
        Me.cmdPrt01.TabIndex = 1
        Me.cmdPrt01.Text = "投票状況一覧"
        Me.cmdPrt01.UseKeyFocusArrow = False
        Me.cmdPrt01.UseKeyFocusEnter = False
        Me.cmdPrt01.UseKeyFocusTab = True
        Me.cmdPrt01.UseVisualStyleBackColor = False
        Me.cmdPrt01.Visible = False
        '
        'cb_sday
        '
        Me.cb_sday.BackColor = System.Drawing.Color.White
        Me.cb_sday.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(209, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cb_sday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_sday.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cb_sday.ForeColor = System.Drawing.Color.Black
        Me.cb_sday.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.cb_sday.FormattingEnabled = True
        Me.cb_sday.Location = New System.Drawing.Point(165, 87)
        Me.cb_sday.Name = "cb_sday"
        Me.cb_sday.NeedValue = False
        Me.cb_sday.Size = New System.Drawing.Size(240, 29)
        Me.cb_sday.TabIndex = 0
        Me.cb_sday.UseKeyFocusEnter = False
        Me.cb_sday.UseKeyFocusTab = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.cmdPrt42)
        Me.GroupBox1.Controls.Add(Me.cmdPrt41)
        Me.GroupBox1.Controls.Add(Me.cmdPrt40)
        Me.GroupBox1.Controls.Add(Me.cmdPrt02)
        Me.GroupBox1.Controls.Add(Me.cmdPrt01)
        Me.GroupBox1.Controls.Add(Me.cmdPrt06)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(341, 140)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(210, 450)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "帳票"
        '
        'cmdPrt41
        '
        Me.cmdPrt41.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt41.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt41.BackFocusImage = Nothing
        Me.cmdPrt41.DisenabledImage = Nothing
        Me.cmdPrt41.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt41.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt41.ForeColor = System.Drawing.Color.White
        Me.cmdPrt41.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt41.IsInvertView = False
        Me.cmdPrt41.Location = New System.Drawing.Point(10, 252)
        Me.cmdPrt41.Name = "cmdPrt41"
        Me.cmdPrt41.PaintFocusFrame = True
        Me.cmdPrt41.Size = New System.Drawing.Size(190, 40)
        Me.cmdPrt41.TabIndex = 5
        Me.cmdPrt41.Text = "署名簿審査録"
        Me.cmdPrt41.UseKeyFocusArrow = False
        Me.cmdPrt41.UseKeyFocusEnter = False
        Me.cmdPrt41.UseKeyFocusTab = True
        Me.cmdPrt41.UseVisualStyleBackColor = False
        '
        'cmdPrt40
        '
        Me.cmdPrt40.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt40.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt40.BackFocusImage = Nothing
        Me.cmdPrt40.DisenabledImage = Nothing
        Me.cmdPrt40.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt40.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt40.ForeColor = System.Drawing.Color.White
        Me.cmdPrt40.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt40.IsInvertView = False
        Me.cmdPrt40.Location = New System.Drawing.Point(10, 196)
        Me.cmdPrt40.Name = "cmdPrt40"
        Me.cmdPrt40.PaintFocusFrame = True
        Me.cmdPrt40.Size = New System.Drawing.Size(190, 40)
        Me.cmdPrt40.TabIndex = 4
        Me.cmdPrt40.Text = "署名数内訳"
        Me.cmdPrt40.UseKeyFocusArrow = False
        Me.cmdPrt40.UseKeyFocusEnter = False
        Me.cmdPrt40.UseKeyFocusTab = True
        Me.cmdPrt40.UseVisualStyleBackColor = False
        '
        'cmdPrt02
        '
        Me.cmdPrt02.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt02.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt02.BackFocusImage = Nothing
        Me.cmdPrt02.DisenabledImage = Nothing
        Me.cmdPrt02.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt02.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt02.ForeColor = System.Drawing.Color.White
        Me.cmdPrt02.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt02.IsInvertView = False
        Me.cmdPrt02.Location = New System.Drawing.Point(10, 140)
        Me.cmdPrt02.Name = "cmdPrt02"
        Me.cmdPrt02.PaintFocusFrame = True
        Me.cmdPrt02.Size = New System.Drawing.Size(190, 40)
        Me.cmdPrt02.TabIndex = 3
        Me.cmdPrt02.Text = "無効票一覧"
        Me.cmdPrt02.UseKeyFocusArrow = False
        Me.cmdPrt02.UseKeyFocusEnter = False
        Me.cmdPrt02.UseKeyFocusTab = True
        Me.cmdPrt02.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(468, 93)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 21)
        Me.Label1.TabIndex = 83
        Me.Label1.Text = "開票区"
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
        Me.cb_kai.Location = New System.Drawing.Point(550, 90)
        Me.cb_kai.Name = "cb_kai"
        Me.cb_kai.NeedValue = False
        Me.cb_kai.Size = New System.Drawing.Size(240, 29)
        Me.cb_kai.TabIndex = 82
        Me.cb_kai.UseKeyFocusEnter = False
        Me.cb_kai.UseKeyFocusTab = True
        '
        'cmdPrt45
        '
        Me.cmdPrt45.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt45.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt45.BackFocusImage = Nothing
        Me.cmdPrt45.DisenabledImage = Nothing
        Me.cmdPrt45.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt45.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt45.ForeColor = System.Drawing.Color.White
        Me.cmdPrt45.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt45.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdPrt45.IsInvertView = False
        Me.cmdPrt45.Location = New System.Drawing.Point(666, 151)
        Me.cmdPrt45.Name = "cmdPrt45"
        Me.cmdPrt45.PaintFocusFrame = True
        Me.cmdPrt45.Size = New System.Drawing.Size(190, 40)
        Me.cmdPrt45.TabIndex = 82
        Me.cmdPrt45.Text = "Excel出力"
        Me.cmdPrt45.UseKeyFocusArrow = False
        Me.cmdPrt45.UseKeyFocusEnter = False
        Me.cmdPrt45.UseKeyFocusTab = True
        Me.cmdPrt45.UseVisualStyleBackColor = False
        '
        'cmdPrt42
        '
        Me.cmdPrt42.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt42.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt42.BackFocusImage = Nothing
        Me.cmdPrt42.DisenabledImage = Nothing
        Me.cmdPrt42.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt42.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdPrt42.ForeColor = System.Drawing.Color.White
        Me.cmdPrt42.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.cmdPrt42.IsInvertView = False
        Me.cmdPrt42.Location = New System.Drawing.Point(10, 308)
        Me.cmdPrt42.Name = "cmdPrt42"
        Me.cmdPrt42.PaintFocusFrame = True
        Me.cmdPrt42.Size = New System.Drawing.Size(190, 40)
        Me.cmdPrt42.TabIndex = 6
        Me.cmdPrt42.Text = "審 査 補 助 表"
        Me.cmdPrt42.UseKeyFocusArrow = False
        Me.cmdPrt42.UseKeyFocusEnter = False
        Me.cmdPrt42.UseKeyFocusTab = True
        Me.cmdPrt42.UseVisualStyleBackColor = False
        '
        '帳票メニュー
        '
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(902, 602)
        Me.Controls.Add(Me.cmdPrt45)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cb_kai)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cb_sday)
        Me.Controls.Add(Me.cmdPrtEnd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "帳票メニュー"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cb_sday As Mirenia.ControlBasisCombobox
    Friend WithEvents cmdPrtEnd As Mirenia.ControlBasisButton
    Friend WithEvents cmdPrt01 As Mirenia.ControlBasisButton
    Friend WithEvents cmdPrt06 As Mirenia.ControlBasisButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPrt02 As Mirenia.ControlBasisButton
    Friend WithEvents cmdPrt40 As Mirenia.ControlBasisButton
    Friend WithEvents cmdPrt41 As Mirenia.ControlBasisButton
    Friend WithEvents cmdPrt45 As Mirenia.ControlBasisButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cb_kai As Mirenia.ControlBasisCombobox
    Friend WithEvents cmdPrt42 As Mirenia.ControlBasisButton
End Class
