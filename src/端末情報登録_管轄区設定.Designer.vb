<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 端末情報登録_管轄区設定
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(端末情報登録_管轄区設定))
        Me.LblTerminal = New System.Windows.Forms.Label()
        Me.LblHTerminal = New System.Windows.Forms.Label()
        Me.PnlEditWard1 = New System.Windows.Forms.Panel()
        Me.CmbWardCode1 = New Mirenia.ControlBasisCombobox()
        Me.LblHWardCode1 = New System.Windows.Forms.Label()
        Me.PnlEditWard2 = New System.Windows.Forms.Panel()
        Me.LstWardCode2 = New Mirenia.ControlBasisCheckedListbox()
        Me.LblHWardCode2 = New System.Windows.Forms.Label()
        Me.PnlEditCounting = New System.Windows.Forms.Panel()
        Me.LstCountingCode = New Mirenia.ControlBasisCheckedListbox()
        Me.LblHCountingCode = New System.Windows.Forms.Label()
        Me.PnlButton = New System.Windows.Forms.Panel()
        Me.BtnPrint = New Mirenia.ControlBasisButton()
        Me.BtnUpdate = New Mirenia.ControlBasisButton()
        Me.BtnClose = New Mirenia.ControlBasisButton()
        Me.SaveDlg = New System.Windows.Forms.SaveFileDialog()
        Me.PnlEditWard1.SuspendLayout()
        Me.PnlEditWard2.SuspendLayout()
        Me.PnlEditCounting.SuspendLayout()
        Me.PnlButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblTerminal
        '
        Me.LblTerminal.AutoSize = True
        Me.LblTerminal.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblTerminal.Location = New System.Drawing.Point(135, 14)
        Me.LblTerminal.Name = "LblTerminal"
        Me.LblTerminal.Size = New System.Drawing.Size(276, 16)
        Me.LblTerminal.TabIndex = 15
        Me.LblTerminal.Text = "ABCDEFGHIJKLMNＯＰＱＲＳＴＵＶWXYZ"
        '
        'LblHTerminal
        '
        Me.LblHTerminal.AutoSize = True
        Me.LblHTerminal.Location = New System.Drawing.Point(12, 15)
        Me.LblHTerminal.Name = "LblHTerminal"
        Me.LblHTerminal.Size = New System.Drawing.Size(117, 15)
        Me.LblHTerminal.TabIndex = 16
        Me.LblHTerminal.Text = "設定を行う端末名"
        '
        'PnlEditWard1
        '
        Me.PnlEditWard1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlEditWard1.Controls.Add(Me.CmbWardCode1)
        Me.PnlEditWard1.Controls.Add(Me.LblHWardCode1)
        Me.PnlEditWard1.Location = New System.Drawing.Point(12, 43)
        Me.PnlEditWard1.Name = "PnlEditWard1"
        Me.PnlEditWard1.Size = New System.Drawing.Size(450, 34)
        Me.PnlEditWard1.TabIndex = 0
        '
        'CmbWardCode1
        '
        Me.CmbWardCode1.BackColor = System.Drawing.Color.White
        Me.CmbWardCode1.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.CmbWardCode1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbWardCode1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbWardCode1.ForeColor = System.Drawing.Color.Black
        Me.CmbWardCode1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.CmbWardCode1.FormattingEnabled = True
        Me.CmbWardCode1.Location = New System.Drawing.Point(170, 3)
        Me.CmbWardCode1.Name = "CmbWardCode1"
        Me.CmbWardCode1.NeedValue = False
        Me.CmbWardCode1.Size = New System.Drawing.Size(260, 27)
        Me.CmbWardCode1.TabIndex = 0
        Me.CmbWardCode1.UseKeyFocusEnter = False
        Me.CmbWardCode1.UseKeyFocusTab = True
        '
        'LblHWardCode1
        '
        Me.LblHWardCode1.AutoSize = True
        Me.LblHWardCode1.Location = New System.Drawing.Point(11, 9)
        Me.LblHWardCode1.Name = "LblHWardCode1"
        Me.LblHWardCode1.Size = New System.Drawing.Size(148, 15)
        Me.LblHWardCode1.TabIndex = 0
        Me.LblHWardCode1.Text = "端末が対応する行政区"
        '
        'PnlEditWard2
        '
        Me.PnlEditWard2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlEditWard2.Controls.Add(Me.LstWardCode2)
        Me.PnlEditWard2.Controls.Add(Me.LblHWardCode2)
        Me.PnlEditWard2.Location = New System.Drawing.Point(12, 83)
        Me.PnlEditWard2.Name = "PnlEditWard2"
        Me.PnlEditWard2.Size = New System.Drawing.Size(450, 348)
        Me.PnlEditWard2.TabIndex = 1
        '
        'LstWardCode2
        '
        Me.LstWardCode2.BackColor = System.Drawing.Color.White
        Me.LstWardCode2.BackFocusColor = System.Drawing.Color.White
        Me.LstWardCode2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!)
        Me.LstWardCode2.ForeColor = System.Drawing.Color.Black
        Me.LstWardCode2.ForeFocusColor = System.Drawing.Color.Empty
        Me.LstWardCode2.FormattingEnabled = True
        Me.LstWardCode2.Location = New System.Drawing.Point(170, 3)
        Me.LstWardCode2.Name = "LstWardCode2"
        Me.LstWardCode2.NeedValue = False
        Me.LstWardCode2.Size = New System.Drawing.Size(260, 340)
        Me.LstWardCode2.TabIndex = 0
        Me.LstWardCode2.UseKeyFocusEnter = False
        Me.LstWardCode2.UseKeyFocusTab = True
        '
        'LblHWardCode2
        '
        Me.LblHWardCode2.AutoSize = True
        Me.LblHWardCode2.Location = New System.Drawing.Point(11, 9)
        Me.LblHWardCode2.Name = "LblHWardCode2"
        Me.LblHWardCode2.Size = New System.Drawing.Size(148, 15)
        Me.LblHWardCode2.TabIndex = 0
        Me.LblHWardCode2.Text = "端末が対応する行政区"
        '
        'PnlEditCounting
        '
        Me.PnlEditCounting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlEditCounting.Controls.Add(Me.LstCountingCode)
        Me.PnlEditCounting.Controls.Add(Me.LblHCountingCode)
        Me.PnlEditCounting.Location = New System.Drawing.Point(468, 83)
        Me.PnlEditCounting.Name = "PnlEditCounting"
        Me.PnlEditCounting.Size = New System.Drawing.Size(450, 348)
        Me.PnlEditCounting.TabIndex = 2
        '
        'LstCountingCode
        '
        Me.LstCountingCode.BackColor = System.Drawing.Color.White
        Me.LstCountingCode.BackFocusColor = System.Drawing.Color.White
        Me.LstCountingCode.Font = New System.Drawing.Font("MS UI Gothic", 14.25!)
        Me.LstCountingCode.ForeColor = System.Drawing.Color.Black
        Me.LstCountingCode.ForeFocusColor = System.Drawing.Color.Empty
        Me.LstCountingCode.FormattingEnabled = True
        Me.LstCountingCode.Location = New System.Drawing.Point(170, 3)
        Me.LstCountingCode.Name = "LstCountingCode"
        Me.LstCountingCode.NeedValue = False
        Me.LstCountingCode.Size = New System.Drawing.Size(260, 340)
        Me.LstCountingCode.TabIndex = 0
        Me.LstCountingCode.UseKeyFocusEnter = False
        Me.LstCountingCode.UseKeyFocusTab = True
        '
        'LblHCountingCode
        '
        Me.LblHCountingCode.AutoSize = True
        Me.LblHCountingCode.Location = New System.Drawing.Point(11, 9)
        Me.LblHCountingCode.Name = "LblHCountingCode"
        Me.LblHCountingCode.Size = New System.Drawing.Size(148, 15)
        Me.LblHCountingCode.TabIndex = 0
        Me.LblHCountingCode.Text = "端末が対応する開票区"
        '
        'PnlButton
        '
        Me.PnlButton.Controls.Add(Me.BtnPrint)
        Me.PnlButton.Controls.Add(Me.BtnUpdate)
        Me.PnlButton.Controls.Add(Me.BtnClose)
        Me.PnlButton.Location = New System.Drawing.Point(12, 441)
        Me.PnlButton.Name = "PnlButton"
        Me.PnlButton.Size = New System.Drawing.Size(906, 36)
        Me.PnlButton.TabIndex = 3
        '
        'BtnPrint
        '
        Me.BtnPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnPrint.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnPrint.BackFocusImage = Nothing
        Me.BtnPrint.DisenabledImage = Nothing
        Me.BtnPrint.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnPrint.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnPrint.ForeColor = System.Drawing.Color.White
        Me.BtnPrint.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnPrint.Image = CType(resources.GetObject("BtnPrint.Image"), System.Drawing.Image)
        Me.BtnPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnPrint.IsInvertView = False
        Me.BtnPrint.Location = New System.Drawing.Point(171, 0)
        Me.BtnPrint.Name = "BtnPrint"
        Me.BtnPrint.PaintFocusFrame = True
        Me.BtnPrint.Size = New System.Drawing.Size(107, 36)
        Me.BtnPrint.TabIndex = 2
        Me.BtnPrint.Text = "設定一覧"
        Me.BtnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPrint.UseKeyFocusArrow = False
        Me.BtnPrint.UseKeyFocusEnter = False
        Me.BtnPrint.UseKeyFocusTab = True
        Me.BtnPrint.UseVisualStyleBackColor = False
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
        Me.BtnClose.Location = New System.Drawing.Point(806, 0)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.PaintFocusFrame = True
        Me.BtnClose.Size = New System.Drawing.Size(100, 36)
        Me.BtnClose.TabIndex = 1
        Me.BtnClose.Text = "閉じる"
        Me.BtnClose.UseKeyFocusArrow = False
        Me.BtnClose.UseKeyFocusEnter = False
        Me.BtnClose.UseKeyFocusTab = True
        Me.BtnClose.UseVisualStyleBackColor = False
        '
        '端末情報登録_管轄区設定
        '
        Me.ClientSize = New System.Drawing.Size(932, 489)
        Me.Controls.Add(Me.PnlButton)
        Me.Controls.Add(Me.PnlEditCounting)
        Me.Controls.Add(Me.PnlEditWard2)
        Me.Controls.Add(Me.PnlEditWard1)
        Me.Controls.Add(Me.LblHTerminal)
        Me.Controls.Add(Me.LblTerminal)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "端末情報登録_管轄区設定"
        Me.Text = "管轄区設定"
        Me.PnlEditWard1.ResumeLayout(False)
        Me.PnlEditWard1.PerformLayout()
        Me.PnlEditWard2.ResumeLayout(False)
        Me.PnlEditWard2.PerformLayout()
        Me.PnlEditCounting.ResumeLayout(False)
        Me.PnlEditCounting.PerformLayout()
        Me.PnlButton.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblTerminal As System.Windows.Forms.Label
    Friend WithEvents LblHTerminal As System.Windows.Forms.Label
    Friend WithEvents PnlEditWard1 As System.Windows.Forms.Panel
    Friend WithEvents CmbWardCode1 As Mirenia.ControlBasisCombobox
    Friend WithEvents LblHWardCode1 As System.Windows.Forms.Label
    Friend WithEvents PnlEditWard2 As System.Windows.Forms.Panel
    Friend WithEvents LblHWardCode2 As System.Windows.Forms.Label
    Friend WithEvents PnlEditCounting As System.Windows.Forms.Panel
    Friend WithEvents LstCountingCode As Mirenia.ControlBasisCheckedListbox
    Friend WithEvents LblHCountingCode As System.Windows.Forms.Label
    Friend WithEvents LstWardCode2 As Mirenia.ControlBasisCheckedListbox
    Friend WithEvents PnlButton As System.Windows.Forms.Panel
    Friend WithEvents BtnUpdate As Mirenia.ControlBasisButton
    Friend WithEvents BtnClose As Mirenia.ControlBasisButton
    Friend WithEvents BtnPrint As Mirenia.ControlBasisButton
    Friend WithEvents SaveDlg As System.Windows.Forms.SaveFileDialog
End Class
