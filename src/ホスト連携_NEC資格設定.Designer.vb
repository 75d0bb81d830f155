<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ホスト連携_NEC資格設定
    Inherits Mirenia.ホスト連携_Basis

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ホスト連携_NEC資格設定))
        Me.cmd実行 = New Mirenia.ControlBasisButton()
        Me.txtフラグ位置 = New Mirenia.ControlBasisTextbox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbl該当件数 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbl読み込み行番号 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtレコード長 = New Mirenia.ControlBasisTextbox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmd試食 = New Mirenia.ControlBasisButton()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmd参照 = New Mirenia.ControlBasisButton()
        Me.txtデータファイル = New Mirenia.ControlBasisTextbox()
        Me.cmd戻る = New Mirenia.ControlBasisButton()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmd実行
        '
        Me.cmd実行.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd実行.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd実行.BackFocusImage = Nothing
        Me.cmd実行.DisenabledImage = Nothing
        Me.cmd実行.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd実行.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd実行.ForeColor = System.Drawing.Color.White
        Me.cmd実行.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cmd実行.Image = CType(resources.GetObject("cmd実行.Image"), System.Drawing.Image)
        Me.cmd実行.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmd実行.Location = New System.Drawing.Point(683, 94)
        Me.cmd実行.Name = "cmd実行"
        Me.cmd実行.Size = New System.Drawing.Size(75, 57)
        Me.cmd実行.TabIndex = 2
        Me.cmd実行.Text = "実行"
        Me.cmd実行.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmd実行.UseKeyFocusEnter = False
        Me.cmd実行.UseKeyFocusTab = True
        Me.cmd実行.UseVisualStyleBackColor = False
        '
        'txtフラグ位置
        '
        Me.txtフラグ位置.BackColor = System.Drawing.Color.White
        Me.txtフラグ位置.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtフラグ位置.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtフラグ位置.ForeColor = System.Drawing.Color.Black
        Me.txtフラグ位置.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtフラグ位置.Location = New System.Drawing.Point(305, 6)
        Me.txtフラグ位置.Name = "txtフラグ位置"
        Me.txtフラグ位置.Size = New System.Drawing.Size(74, 22)
        Me.txtフラグ位置.TabIndex = 1
        Me.txtフラグ位置.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtフラグ位置.UseKeyFocusEnter = False
        Me.txtフラグ位置.UseKeyFocusTab = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.lbl該当件数)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.lbl読み込み行番号)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Location = New System.Drawing.Point(19, 114)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(398, 37)
        Me.Panel2.TabIndex = 217
        '
        'lbl該当件数
        '
        Me.lbl該当件数.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl該当件数.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!)
        Me.lbl該当件数.Location = New System.Drawing.Point(305, 5)
        Me.lbl該当件数.Name = "lbl該当件数"
        Me.lbl該当件数.Size = New System.Drawing.Size(74, 22)
        Me.lbl該当件数.TabIndex = 213
        Me.lbl該当件数.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(218, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 212
        Me.Label3.Text = "該当件数"
        '
        'lbl読み込み行番号
        '
        Me.lbl読み込み行番号.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl読み込み行番号.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!)
        Me.lbl読み込み行番号.Location = New System.Drawing.Point(107, 5)
        Me.lbl読み込み行番号.Name = "lbl読み込み行番号"
        Me.lbl読み込み行番号.Size = New System.Drawing.Size(74, 22)
        Me.lbl読み込み行番号.TabIndex = 211
        Me.lbl読み込み行番号.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(2, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 210
        Me.Label2.Text = "読込行番号"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.txtフラグ位置)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.txtレコード長)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(19, 62)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(398, 37)
        Me.Panel1.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(218, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 16)
        Me.Label4.TabIndex = 147
        Me.Label4.Text = "フラグ位置"
        '
        'txtレコード長
        '
        Me.txtレコード長.BackColor = System.Drawing.Color.White
        Me.txtレコード長.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtレコード長.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtレコード長.ForeColor = System.Drawing.Color.Black
        Me.txtレコード長.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtレコード長.Location = New System.Drawing.Point(107, 6)
        Me.txtレコード長.Name = "txtレコード長"
        Me.txtレコード長.Size = New System.Drawing.Size(74, 22)
        Me.txtレコード長.TabIndex = 0
        Me.txtレコード長.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtレコード長.UseKeyFocusEnter = False
        Me.txtレコード長.UseKeyFocusTab = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(2, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 16)
        Me.Label1.TabIndex = 145
        Me.Label1.Text = "レコード長"
        '
        'cmd試食
        '
        Me.cmd試食.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd試食.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd試食.BackFocusImage = Nothing
        Me.cmd試食.DisenabledImage = Nothing
        Me.cmd試食.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd試食.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd試食.ForeColor = System.Drawing.Color.White
        Me.cmd試食.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cmd試食.Image = CType(resources.GetObject("cmd試食.Image"), System.Drawing.Image)
        Me.cmd試食.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmd試食.Location = New System.Drawing.Point(572, 94)
        Me.cmd試食.Name = "cmd試食"
        Me.cmd試食.Size = New System.Drawing.Size(75, 57)
        Me.cmd試食.TabIndex = 1
        Me.cmd試食.Text = "試食"
        Me.cmd試食.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmd試食.UseKeyFocusEnter = False
        Me.cmd試食.UseKeyFocusTab = True
        Me.cmd試食.UseVisualStyleBackColor = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.Label10)
        Me.Panel4.Controls.Add(Me.cmd参照)
        Me.Panel4.Controls.Add(Me.txtデータファイル)
        Me.Panel4.Location = New System.Drawing.Point(19, 15)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(852, 35)
        Me.Panel4.TabIndex = 4
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(59, 5)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(148, 19)
        Me.Label10.TabIndex = 169
        Me.Label10.Text = "読み込みファイル"
        '
        'cmd参照
        '
        Me.cmd参照.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd参照.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd参照.BackFocusImage = Nothing
        Me.cmd参照.DisenabledImage = Nothing
        Me.cmd参照.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd参照.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd参照.ForeColor = System.Drawing.Color.White
        Me.cmd参照.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cmd参照.Location = New System.Drawing.Point(3, 2)
        Me.cmd参照.Name = "cmd参照"
        Me.cmd参照.Size = New System.Drawing.Size(50, 23)
        Me.cmd参照.TabIndex = 0
        Me.cmd参照.Text = "参照"
        Me.cmd参照.UseKeyFocusEnter = False
        Me.cmd参照.UseKeyFocusTab = True
        Me.cmd参照.UseVisualStyleBackColor = False
        '
        'txtデータファイル
        '
        Me.txtデータファイル.BackColor = System.Drawing.Color.White
        Me.txtデータファイル.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txtデータファイル.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtデータファイル.ForeColor = System.Drawing.Color.Black
        Me.txtデータファイル.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txtデータファイル.Location = New System.Drawing.Point(207, 4)
        Me.txtデータファイル.Name = "txtデータファイル"
        Me.txtデータファイル.Size = New System.Drawing.Size(638, 22)
        Me.txtデータファイル.TabIndex = 1
        Me.txtデータファイル.UseKeyFocusEnter = False
        Me.txtデータファイル.UseKeyFocusTab = True
        '
        'cmd戻る
        '
        Me.cmd戻る.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd戻る.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd戻る.BackFocusImage = Nothing
        Me.cmd戻る.DisenabledImage = Nothing
        Me.cmd戻る.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd戻る.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd戻る.ForeColor = System.Drawing.Color.White
        Me.cmd戻る.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cmd戻る.Image = CType(resources.GetObject("cmd戻る.Image"), System.Drawing.Image)
        Me.cmd戻る.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmd戻る.Location = New System.Drawing.Point(793, 94)
        Me.cmd戻る.Name = "cmd戻る"
        Me.cmd戻る.Size = New System.Drawing.Size(75, 57)
        Me.cmd戻る.TabIndex = 3
        Me.cmd戻る.Text = " 戻る"
        Me.cmd戻る.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmd戻る.UseKeyFocusEnter = False
        Me.cmd戻る.UseKeyFocusTab = True
        Me.cmd戻る.UseVisualStyleBackColor = False
        '
        'ホスト連携_NEC資格設定
        '
        Me.ClientSize = New System.Drawing.Size(890, 166)
        Me.Controls.Add(Me.cmd実行)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmd試食)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.cmd戻る)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ホスト連携_NEC資格設定"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmd実行 As Mirenia.ControlBasisButton
    Friend WithEvents txtフラグ位置 As Mirenia.ControlBasisTextbox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lbl該当件数 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbl読み込み行番号 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtレコード長 As Mirenia.ControlBasisTextbox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmd試食 As Mirenia.ControlBasisButton
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmd参照 As Mirenia.ControlBasisButton
    Friend WithEvents txtデータファイル As Mirenia.ControlBasisTextbox
    Friend WithEvents cmd戻る As Mirenia.ControlBasisButton
End Class
