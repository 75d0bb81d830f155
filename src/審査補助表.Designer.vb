Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 審査補助表
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(審査補助表))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txt_BoNo = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.XlsxCreator1 = New ExcelCreator6.XlsxCreator(Me.components)
        Me.Command1 = New Mirenia.ControlBasisButton
        Me._Command2_1 = New Mirenia.ControlBasisButton
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 34)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "署名簿の番号"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_BoNo
        '
        Me.txt_BoNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_BoNo.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_BoNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txt_BoNo.Location = New System.Drawing.Point(128, 61)
        Me.txt_BoNo.MaxLength = 30
        Me.txt_BoNo.Name = "txt_BoNo"
        Me.txt_BoNo.Size = New System.Drawing.Size(296, 26)
        Me.txt_BoNo.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(430, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(218, 34)
        Me.Label2.TabIndex = 60
        Me.Label2.Text = "※複数ある場合は、カンマ区切り"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(122, 34)
        Me.Label3.TabIndex = 61
        Me.Label3.Text = "補助表レイアウト"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox1
        '
        Me.ComboBox1.AutoCompleteCustomSource.AddRange(New String() {"1.１号　有効な署名簿の署名審査結果集計表", "2.２号　審査補助表", "3.３号　代筆補助表"})
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBox1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"１号　有効な署名簿の署名審査結果集計表", "２号　審査補助表", "３号　代筆補助表"})
        Me.ComboBox1.Location = New System.Drawing.Point(128, 13)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(500, 27)
        Me.ComboBox1.TabIndex = 0
        '
        'XlsxCreator1
        '
        Me.XlsxCreator1.ChangeRefSheetAddressMode = False
        Me.XlsxCreator1.DoubleMode = False
        Me.XlsxCreator1.ScaleMode = CType(6, ExcelCreator6.xlScaleMode)
        Me.XlsxCreator1.TempPath = ""
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Command1.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Command1.BackFocusImage = Nothing
        Me.Command1.DisenabledImage = Nothing
        Me.Command1.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command1.ForeColor = System.Drawing.Color.White
        Me.Command1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.IsInvertView = False
        Me.Command1.Location = New System.Drawing.Point(562, 166)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.PaintFocusFrame = True
        Me.Command1.Size = New System.Drawing.Size(86, 90)
        Me.Command1.TabIndex = 3
        Me.Command1.Text = "閉じる"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseKeyFocusArrow = False
        Me.Command1.UseKeyFocusEnter = False
        Me.Command1.UseKeyFocusTab = True
        Me.Command1.UseVisualStyleBackColor = False
        '
        '_Command2_1
        '
        Me._Command2_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me._Command2_1.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(153, Byte), Integer))
        Me._Command2_1.BackFocusImage = Nothing
        Me._Command2_1.DisenabledImage = Nothing
        Me._Command2_1.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Command2_1.ForeColor = System.Drawing.Color.White
        Me._Command2_1.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me._Command2_1.Image = CType(resources.GetObject("_Command2_1.Image"), System.Drawing.Image)
        Me._Command2_1.IsInvertView = False
        Me._Command2_1.Location = New System.Drawing.Point(468, 166)
        Me._Command2_1.Margin = New System.Windows.Forms.Padding(4)
        Me._Command2_1.Name = "_Command2_1"
        Me._Command2_1.PaintFocusFrame = True
        Me._Command2_1.Size = New System.Drawing.Size(92, 90)
        Me._Command2_1.TabIndex = 2
        Me._Command2_1.Text = "出 力"
        Me._Command2_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._Command2_1.UseKeyFocusArrow = False
        Me._Command2_1.UseKeyFocusEnter = False
        Me._Command2_1.UseKeyFocusTab = True
        Me._Command2_1.UseVisualStyleBackColor = False
        '
        '審査補助表
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(651, 262)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txt_BoNo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me._Command2_1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "審査補助表"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "審査補助表"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Command1 As Mirenia.ControlBasisButton
    Friend WithEvents _Command2_1 As Mirenia.ControlBasisButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_BoNo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents XlsxCreator1 As ExcelCreator6.XlsxCreator
End Class
