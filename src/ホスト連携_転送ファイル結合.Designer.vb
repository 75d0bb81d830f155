<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ホスト連携_転送ファイル結合
    Inherits ホスト連携_Basis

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ホスト連携_転送ファイル結合))
        Me.cmd戻る = New Mirenia.ControlBasisButton
        Me.lbl状況main = New System.Windows.Forms.Label
        Me.cmd実行 = New Mirenia.ControlBasisButton
        Me.lvFiles = New System.Windows.Forms.ListView
        Me.col名前 = New System.Windows.Forms.ColumnHeader
        Me.col更新日時_ = New System.Windows.Forms.ColumnHeader
        Me.col種類_ = New System.Windows.Forms.ColumnHeader
        Me.colサイズ_ = New System.Windows.Forms.ColumnHeader
        Me.pnlSrc = New System.Windows.Forms.Panel
        Me.cmd参照src = New Mirenia.ControlBasisButton
        Me.txt結合元 = New Mirenia.ControlBasisTextbox
        Me.Label10 = New System.Windows.Forms.Label
        Me.pnlDst = New System.Windows.Forms.Panel
        Me.cmd参照dst = New Mirenia.ControlBasisButton
        Me.txt結合後 = New Mirenia.ControlBasisTextbox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCan = New Mirenia.ControlBasisButton
        Me.bgWorker = New System.ComponentModel.BackgroundWorker
        Me.lbl状況detail = New System.Windows.Forms.Label
        Me.pnlSrc.SuspendLayout()
        Me.pnlDst.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmd戻る
        '
        Me.cmd戻る.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd戻る.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd戻る.BackFocusImage = Nothing
        Me.cmd戻る.DisenabledImage = Nothing
        Me.cmd戻る.FocusFont = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd戻る.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd戻る.ForeColor = System.Drawing.Color.White
        Me.cmd戻る.ForeFocusColor = System.Drawing.Color.Yellow
        Me.cmd戻る.Image = CType(resources.GetObject("cmd戻る.Image"), System.Drawing.Image)
        Me.cmd戻る.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmd戻る.IsInvertView = False
        Me.cmd戻る.Location = New System.Drawing.Point(872, 526)
        Me.cmd戻る.Name = "cmd戻る"
        Me.cmd戻る.PaintFocusFrame = True
        Me.cmd戻る.Size = New System.Drawing.Size(84, 66)
        Me.cmd戻る.TabIndex = 41
        Me.cmd戻る.Text = "戻　る"
        Me.cmd戻る.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmd戻る.UseKeyFocusArrow = False
        Me.cmd戻る.UseKeyFocusEnter = False
        Me.cmd戻る.UseKeyFocusTab = True
        Me.cmd戻る.UseVisualStyleBackColor = False
        '
        'lbl状況main
        '
        Me.lbl状況main.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lbl状況main.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl状況main.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!)
        Me.lbl状況main.Location = New System.Drawing.Point(17, 526)
        Me.lbl状況main.Name = "lbl状況main"
        Me.lbl状況main.Size = New System.Drawing.Size(713, 22)
        Me.lbl状況main.TabIndex = 177
        Me.lbl状況main.Text = "状態m"
        Me.lbl状況main.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmd実行
        '
        Me.cmd実行.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd実行.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd実行.BackFocusImage = Nothing
        Me.cmd実行.DisenabledImage = Nothing
        Me.cmd実行.FocusFont = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd実行.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd実行.ForeColor = System.Drawing.Color.White
        Me.cmd実行.ForeFocusColor = System.Drawing.Color.Yellow
        Me.cmd実行.Image = CType(resources.GetObject("cmd実行.Image"), System.Drawing.Image)
        Me.cmd実行.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmd実行.IsInvertView = False
        Me.cmd実行.Location = New System.Drawing.Point(744, 526)
        Me.cmd実行.Name = "cmd実行"
        Me.cmd実行.PaintFocusFrame = True
        Me.cmd実行.Size = New System.Drawing.Size(84, 66)
        Me.cmd実行.TabIndex = 40
        Me.cmd実行.Text = "結合実行"
        Me.cmd実行.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmd実行.UseKeyFocusArrow = False
        Me.cmd実行.UseKeyFocusEnter = False
        Me.cmd実行.UseKeyFocusTab = True
        Me.cmd実行.UseVisualStyleBackColor = False
        '
        'lvFiles
        '
        Me.lvFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.col名前, Me.col更新日時_, Me.col種類_, Me.colサイズ_})
        Me.lvFiles.Location = New System.Drawing.Point(52, 50)
        Me.lvFiles.Name = "lvFiles"
        Me.lvFiles.Size = New System.Drawing.Size(872, 266)
        Me.lvFiles.TabIndex = 2
        Me.lvFiles.UseCompatibleStateImageBehavior = False
        Me.lvFiles.View = System.Windows.Forms.View.Details
        '
        'col名前
        '
        Me.col名前.Text = "名前"
        Me.col名前.Width = 400
        '
        'col更新日時_
        '
        Me.col更新日時_.Text = "更新日時"
        Me.col更新日時_.Width = 150
        '
        'col種類_
        '
        Me.col種類_.Text = "種類"
        Me.col種類_.Width = 150
        '
        'colサイズ_
        '
        Me.colサイズ_.Text = "サイズ"
        Me.colサイズ_.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colサイズ_.Width = 150
        '
        'pnlSrc
        '
        Me.pnlSrc.BackColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlSrc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlSrc.Controls.Add(Me.cmd参照src)
        Me.pnlSrc.Controls.Add(Me.txt結合元)
        Me.pnlSrc.Controls.Add(Me.lvFiles)
        Me.pnlSrc.Location = New System.Drawing.Point(16, 40)
        Me.pnlSrc.Name = "pnlSrc"
        Me.pnlSrc.Size = New System.Drawing.Size(941, 340)
        Me.pnlSrc.TabIndex = 0
        '
        'cmd参照src
        '
        Me.cmd参照src.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd参照src.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd参照src.BackFocusImage = Nothing
        Me.cmd参照src.DisenabledImage = Nothing
        Me.cmd参照src.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd参照src.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd参照src.ForeColor = System.Drawing.Color.White
        Me.cmd参照src.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cmd参照src.Image = CType(resources.GetObject("cmd参照src.Image"), System.Drawing.Image)
        Me.cmd参照src.IsInvertView = False
        Me.cmd参照src.Location = New System.Drawing.Point(3, 3)
        Me.cmd参照src.Name = "cmd参照src"
        Me.cmd参照src.PaintFocusFrame = True
        Me.cmd参照src.Size = New System.Drawing.Size(45, 45)
        Me.cmd参照src.TabIndex = 0
        Me.cmd参照src.UseKeyFocusArrow = False
        Me.cmd参照src.UseKeyFocusEnter = False
        Me.cmd参照src.UseKeyFocusTab = True
        Me.cmd参照src.UseVisualStyleBackColor = False
        '
        'txt結合元
        '
        Me.txt結合元.BackColor = System.Drawing.Color.White
        Me.txt結合元.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txt結合元.FocusAllSelect = False
        Me.txt結合元.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt結合元.ForeColor = System.Drawing.Color.Black
        Me.txt結合元.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txt結合元.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txt結合元.Location = New System.Drawing.Point(52, 13)
        Me.txt結合元.Name = "txt結合元"
        Me.txt結合元.NeedValue = False
        Me.txt結合元.PermitChars = ""
        Me.txt結合元.Size = New System.Drawing.Size(671, 22)
        Me.txt結合元.StopEnterBeep = False
        Me.txt結合元.TabIndex = 1
        Me.txt結合元.UseFitFont = False
        Me.txt結合元.UseKeyFocusEnter = False
        Me.txt結合元.UseKeyFocusTab = True
        Me.txt結合元.UseReadOnlyColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(182, 19)
        Me.Label10.TabIndex = 169
        Me.Label10.Text = "結合する転送ファイル"
        '
        'pnlDst
        '
        Me.pnlDst.BackColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlDst.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDst.Controls.Add(Me.cmd参照dst)
        Me.pnlDst.Controls.Add(Me.txt結合後)
        Me.pnlDst.Location = New System.Drawing.Point(16, 441)
        Me.pnlDst.Name = "pnlDst"
        Me.pnlDst.Size = New System.Drawing.Size(941, 55)
        Me.pnlDst.TabIndex = 30
        '
        'cmd参照dst
        '
        Me.cmd参照dst.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd参照dst.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmd参照dst.BackFocusImage = Nothing
        Me.cmd参照dst.DisenabledImage = Nothing
        Me.cmd参照dst.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd参照dst.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmd参照dst.ForeColor = System.Drawing.Color.White
        Me.cmd参照dst.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.cmd参照dst.Image = CType(resources.GetObject("cmd参照dst.Image"), System.Drawing.Image)
        Me.cmd参照dst.IsInvertView = False
        Me.cmd参照dst.Location = New System.Drawing.Point(3, 3)
        Me.cmd参照dst.Name = "cmd参照dst"
        Me.cmd参照dst.PaintFocusFrame = True
        Me.cmd参照dst.Size = New System.Drawing.Size(45, 45)
        Me.cmd参照dst.TabIndex = 31
        Me.cmd参照dst.UseKeyFocusArrow = False
        Me.cmd参照dst.UseKeyFocusEnter = False
        Me.cmd参照dst.UseKeyFocusTab = True
        Me.cmd参照dst.UseVisualStyleBackColor = False
        '
        'txt結合後
        '
        Me.txt結合後.BackColor = System.Drawing.Color.White
        Me.txt結合後.BackFocusColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.txt結合後.FocusAllSelect = False
        Me.txt結合後.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt結合後.ForeColor = System.Drawing.Color.Black
        Me.txt結合後.ForeFocusColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.txt結合後.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txt結合後.Location = New System.Drawing.Point(52, 13)
        Me.txt結合後.Name = "txt結合後"
        Me.txt結合後.NeedValue = False
        Me.txt結合後.PermitChars = ""
        Me.txt結合後.Size = New System.Drawing.Size(872, 22)
        Me.txt結合後.StopEnterBeep = False
        Me.txt結合後.TabIndex = 21
        Me.txt結合後.UseFitFont = False
        Me.txt結合後.UseKeyFocusEnter = False
        Me.txt結合後.UseKeyFocusTab = True
        Me.txt結合後.UseReadOnlyColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 410)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(186, 19)
        Me.Label7.TabIndex = 169
        Me.Label7.Text = "結合後の転送ファイル"
        '
        'ToolTip1
        '
        Me.ToolTip1.OwnerDraw = True
        '
        'cmdCan
        '
        Me.cmdCan.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdCan.BackFocus = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdCan.BackFocusImage = Nothing
        Me.cmdCan.DisenabledImage = Nothing
        Me.cmdCan.FocusFont = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCan.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCan.ForeColor = System.Drawing.Color.White
        Me.cmdCan.ForeFocusColor = System.Drawing.Color.Yellow
        Me.cmdCan.Image = CType(resources.GetObject("cmdCan.Image"), System.Drawing.Image)
        Me.cmdCan.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCan.IsInvertView = False
        Me.cmdCan.Location = New System.Drawing.Point(872, 369)
        Me.cmdCan.Name = "cmdCan"
        Me.cmdCan.PaintFocusFrame = True
        Me.cmdCan.Size = New System.Drawing.Size(84, 66)
        Me.cmdCan.TabIndex = 199
        Me.cmdCan.Text = "中止"
        Me.cmdCan.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCan.UseKeyFocusArrow = False
        Me.cmdCan.UseKeyFocusEnter = False
        Me.cmdCan.UseKeyFocusTab = True
        Me.cmdCan.UseVisualStyleBackColor = False
        Me.cmdCan.Visible = False
        '
        'bgWorker
        '
        '
        'lbl状況detail
        '
        Me.lbl状況detail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl状況detail.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl状況detail.Location = New System.Drawing.Point(16, 569)
        Me.lbl状況detail.Name = "lbl状況detail"
        Me.lbl状況detail.Size = New System.Drawing.Size(714, 22)
        Me.lbl状況detail.TabIndex = 202
        Me.lbl状況detail.Text = "状態d"
        Me.lbl状況detail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl状況detail.Visible = False
        '
        'ホスト連携_転送ファイル結合
        '
        Me.ClientSize = New System.Drawing.Size(973, 611)
        Me.Controls.Add(Me.lbl状況detail)
        Me.Controls.Add(Me.cmdCan)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.pnlDst)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.pnlSrc)
        Me.Controls.Add(Me.cmd戻る)
        Me.Controls.Add(Me.cmd実行)
        Me.Controls.Add(Me.lbl状況main)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ホスト連携_転送ファイル結合"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "転送ファイル結合"
        Me.pnlSrc.ResumeLayout(False)
        Me.pnlDst.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmd戻る As Mirenia.ControlBasisButton
    Friend WithEvents lbl状況main As System.Windows.Forms.Label
    Friend WithEvents cmd実行 As Mirenia.ControlBasisButton
    Friend WithEvents lvFiles As System.Windows.Forms.ListView
    Friend WithEvents col名前 As System.Windows.Forms.ColumnHeader
    Friend WithEvents col更新日時_ As System.Windows.Forms.ColumnHeader
    Friend WithEvents col種類_ As System.Windows.Forms.ColumnHeader
    Friend WithEvents colサイズ_ As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlSrc As System.Windows.Forms.Panel
    Friend WithEvents cmd参照src As Mirenia.ControlBasisButton
    Friend WithEvents txt結合元 As Mirenia.ControlBasisTextbox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents pnlDst As System.Windows.Forms.Panel
    Friend WithEvents cmd参照dst As Mirenia.ControlBasisButton
    Friend WithEvents txt結合後 As Mirenia.ControlBasisTextbox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdCan As Mirenia.ControlBasisButton
    Friend WithEvents bgWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents lbl状況detail As System.Windows.Forms.Label
End Class
