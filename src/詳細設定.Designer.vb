<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 詳細設定
    Inherits Mirenia.設定_Basis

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
        Me.BtnLocalInfo = New Mirenia.ControlBasisButton()
        Me.BtnPrinter = New Mirenia.ControlBasisButton()
        Me.BtnFunctionKey = New Mirenia.ControlBasisButton()
        Me.CmdClose = New Mirenia.ControlBasisButton()
        Me.SuspendLayout()
        '
        'BtnLocalInfo
        '
        Me.BtnLocalInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnLocalInfo.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnLocalInfo.BackFocusImage = Nothing
        Me.BtnLocalInfo.DisenabledImage = Nothing
        Me.BtnLocalInfo.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnLocalInfo.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnLocalInfo.ForeColor = System.Drawing.Color.White
        Me.BtnLocalInfo.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnLocalInfo.IsInvertView = False
        Me.BtnLocalInfo.Location = New System.Drawing.Point(22, 20)
        Me.BtnLocalInfo.Name = "BtnLocalInfo"
        Me.BtnLocalInfo.PaintFocusFrame = True
        Me.BtnLocalInfo.Size = New System.Drawing.Size(450, 40)
        Me.BtnLocalInfo.TabIndex = 0
        Me.BtnLocalInfo.Text = "自治体情報設定"
        Me.BtnLocalInfo.UseKeyFocusArrow = False
        Me.BtnLocalInfo.UseKeyFocusEnter = False
        Me.BtnLocalInfo.UseKeyFocusTab = True
        Me.BtnLocalInfo.UseVisualStyleBackColor = False
        '
        'BtnPrinter
        '
        Me.BtnPrinter.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnPrinter.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnPrinter.BackFocusImage = Nothing
        Me.BtnPrinter.DisenabledImage = Nothing
        Me.BtnPrinter.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnPrinter.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnPrinter.ForeColor = System.Drawing.Color.White
        Me.BtnPrinter.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnPrinter.IsInvertView = False
        Me.BtnPrinter.Location = New System.Drawing.Point(22, 72)
        Me.BtnPrinter.Name = "BtnPrinter"
        Me.BtnPrinter.PaintFocusFrame = True
        Me.BtnPrinter.Size = New System.Drawing.Size(450, 40)
        Me.BtnPrinter.TabIndex = 1
        Me.BtnPrinter.Text = "プリンター設定"
        Me.BtnPrinter.UseKeyFocusArrow = False
        Me.BtnPrinter.UseKeyFocusEnter = False
        Me.BtnPrinter.UseKeyFocusTab = True
        Me.BtnPrinter.UseVisualStyleBackColor = False
        '
        'BtnFunctionKey
        '
        Me.BtnFunctionKey.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnFunctionKey.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnFunctionKey.BackFocusImage = Nothing
        Me.BtnFunctionKey.DisenabledImage = Nothing
        Me.BtnFunctionKey.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFunctionKey.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFunctionKey.ForeColor = System.Drawing.Color.White
        Me.BtnFunctionKey.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnFunctionKey.IsInvertView = False
        Me.BtnFunctionKey.Location = New System.Drawing.Point(22, 124)
        Me.BtnFunctionKey.Name = "BtnFunctionKey"
        Me.BtnFunctionKey.PaintFocusFrame = True
        Me.BtnFunctionKey.Size = New System.Drawing.Size(450, 40)
        Me.BtnFunctionKey.TabIndex = 2
        Me.BtnFunctionKey.Text = "ファンクションキー設定"
        Me.BtnFunctionKey.UseKeyFocusArrow = False
        Me.BtnFunctionKey.UseKeyFocusEnter = False
        Me.BtnFunctionKey.UseKeyFocusTab = True
        Me.BtnFunctionKey.UseVisualStyleBackColor = False
        '
        'CmdClose
        '
        Me.CmdClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CmdClose.BackFocus = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CmdClose.BackFocusImage = Nothing
        Me.CmdClose.DisenabledImage = Nothing
        Me.CmdClose.FocusFont = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmdClose.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmdClose.ForeColor = System.Drawing.Color.White
        Me.CmdClose.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CmdClose.IsInvertView = False
        Me.CmdClose.Location = New System.Drawing.Point(390, 185)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.PaintFocusFrame = True
        Me.CmdClose.Size = New System.Drawing.Size(82, 40)
        Me.CmdClose.TabIndex = 3
        Me.CmdClose.Text = "閉じる"
        Me.CmdClose.UseKeyFocusArrow = False
        Me.CmdClose.UseKeyFocusEnter = False
        Me.CmdClose.UseKeyFocusTab = True
        Me.CmdClose.UseVisualStyleBackColor = False
        '
        '詳細設定
        '
        Me.ClientSize = New System.Drawing.Size(494, 237)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.BtnFunctionKey)
        Me.Controls.Add(Me.BtnPrinter)
        Me.Controls.Add(Me.BtnLocalInfo)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "詳細設定"
        Me.Text = "詳細設定"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnLocalInfo As Mirenia.ControlBasisButton
    Friend WithEvents BtnPrinter As Mirenia.ControlBasisButton
    Friend WithEvents BtnFunctionKey As Mirenia.ControlBasisButton
    Friend WithEvents CmdClose As Mirenia.ControlBasisButton
End Class
