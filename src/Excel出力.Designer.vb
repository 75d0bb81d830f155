<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Excel出力
    Inherits 帳票_Basis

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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Excel出力))
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtOutputDir = New Mirenia.ControlBasisTextbox()
        Me.btnOutputDir = New Mirenia.ControlBasisButton()
        Me.ControlBasisLabel2 = New Mirenia.ControlBasisLabel()
        Me.ControlBasisLabel1 = New Mirenia.ControlBasisLabel()
        Me.txtPresetQueryDir = New Mirenia.ControlBasisTextbox()
        Me.btnPresetQueryDir = New Mirenia.ControlBasisButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.cmdShowSelected = New Mirenia.ControlBasisButton()
        Me.PresetQueryList = New Mirenia.ControlBasisListbox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.btnClose = New Mirenia.ControlBasisButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cmdSaveExcel = New Mirenia.ControlBasisButton()
        Me.cmdSaveQuery = New Mirenia.ControlBasisButton()
        Me.cmdQuery = New Mirenia.ControlBasisButton()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.txtQuery = New Mirenia.ControlBasisTextbox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ControlBasisLabel3 = New Mirenia.ControlBasisLabel()
        Me.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.Description = "既存クエリファイルの保存場所を選択できます。"
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtOutputDir)
        Me.Panel1.Controls.Add(Me.btnOutputDir)
        Me.Panel1.Controls.Add(Me.ControlBasisLabel2)
        Me.Panel1.Controls.Add(Me.ControlBasisLabel1)
        Me.Panel1.Controls.Add(Me.txtPresetQueryDir)
        Me.Panel1.Controls.Add(Me.btnPresetQueryDir)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(944, 56)
        Me.Panel1.TabIndex = 2
        '
        'txtOutputDir
        '
        Me.txtOutputDir.BackColor = System.Drawing.Color.White
        Me.txtOutputDir.BackFocusColor = System.Drawing.Color.White
        Me.txtOutputDir.FocusAllSelect = False
        Me.txtOutputDir.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOutputDir.ForeColor = System.Drawing.Color.Black
        Me.txtOutputDir.ForeFocusColor = System.Drawing.Color.Empty
        Me.txtOutputDir.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtOutputDir.Location = New System.Drawing.Point(610, 13)
        Me.txtOutputDir.Name = "txtOutputDir"
        Me.txtOutputDir.NeedValue = False
        Me.txtOutputDir.PermitChars = ""
        Me.txtOutputDir.Size = New System.Drawing.Size(250, 26)
        Me.txtOutputDir.StopEnterBeep = False
        Me.txtOutputDir.TabIndex = 9
        Me.txtOutputDir.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtOutputDir.UseFitFont = False
        Me.txtOutputDir.UseKeyFocusEnter = False
        Me.txtOutputDir.UseKeyFocusTab = True
        Me.txtOutputDir.UseReadOnlyColor = True
        '
        'btnOutputDir
        '
        Me.btnOutputDir.BackFocus = System.Drawing.Color.Empty
        Me.btnOutputDir.BackFocusImage = Nothing
        Me.btnOutputDir.DisenabledImage = Nothing
        Me.btnOutputDir.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOutputDir.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOutputDir.ForeFocusColor = System.Drawing.Color.Empty
        Me.btnOutputDir.Image = CType(resources.GetObject("btnOutputDir.Image"), System.Drawing.Image)
        Me.btnOutputDir.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnOutputDir.IsInvertView = False
        Me.btnOutputDir.Location = New System.Drawing.Point(866, 5)
        Me.btnOutputDir.Name = "btnOutputDir"
        Me.btnOutputDir.PaintFocusFrame = True
        Me.btnOutputDir.Size = New System.Drawing.Size(75, 45)
        Me.btnOutputDir.TabIndex = 8
        Me.btnOutputDir.Text = "参照…"
        Me.btnOutputDir.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOutputDir.UseKeyFocusArrow = False
        Me.btnOutputDir.UseKeyFocusEnter = False
        Me.btnOutputDir.UseKeyFocusTab = True
        Me.btnOutputDir.UseVisualStyleBackColor = True
        '
        'ControlBasisLabel2
        '
        Me.ControlBasisLabel2.AutoSize = True
        Me.ControlBasisLabel2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ControlBasisLabel2.Location = New System.Drawing.Point(497, 16)
        Me.ControlBasisLabel2.Name = "ControlBasisLabel2"
        Me.ControlBasisLabel2.Size = New System.Drawing.Size(120, 19)
        Me.ControlBasisLabel2.TabIndex = 7
        Me.ControlBasisLabel2.Text = "Excel出力先："
        Me.ControlBasisLabel2.UseFitFont = False
        '
        'ControlBasisLabel1
        '
        Me.ControlBasisLabel1.AutoSize = True
        Me.ControlBasisLabel1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ControlBasisLabel1.Location = New System.Drawing.Point(3, 16)
        Me.ControlBasisLabel1.Name = "ControlBasisLabel1"
        Me.ControlBasisLabel1.Size = New System.Drawing.Size(159, 19)
        Me.ControlBasisLabel1.TabIndex = 4
        Me.ControlBasisLabel1.Text = "既存のクエリファイル:"
        Me.ControlBasisLabel1.UseFitFont = False
        '
        'txtPresetQueryDir
        '
        Me.txtPresetQueryDir.BackColor = System.Drawing.Color.White
        Me.txtPresetQueryDir.BackFocusColor = System.Drawing.Color.White
        Me.txtPresetQueryDir.FocusAllSelect = False
        Me.txtPresetQueryDir.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPresetQueryDir.ForeColor = System.Drawing.Color.Black
        Me.txtPresetQueryDir.ForeFocusColor = System.Drawing.Color.Empty
        Me.txtPresetQueryDir.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtPresetQueryDir.Location = New System.Drawing.Point(164, 13)
        Me.txtPresetQueryDir.Name = "txtPresetQueryDir"
        Me.txtPresetQueryDir.NeedValue = False
        Me.txtPresetQueryDir.PermitChars = ""
        Me.txtPresetQueryDir.Size = New System.Drawing.Size(250, 26)
        Me.txtPresetQueryDir.StopEnterBeep = False
        Me.txtPresetQueryDir.TabIndex = 6
        Me.txtPresetQueryDir.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPresetQueryDir.UseFitFont = False
        Me.txtPresetQueryDir.UseKeyFocusEnter = False
        Me.txtPresetQueryDir.UseKeyFocusTab = True
        Me.txtPresetQueryDir.UseReadOnlyColor = True
        '
        'btnPresetQueryDir
        '
        Me.btnPresetQueryDir.BackFocus = System.Drawing.Color.Empty
        Me.btnPresetQueryDir.BackFocusImage = Nothing
        Me.btnPresetQueryDir.DisenabledImage = Nothing
        Me.btnPresetQueryDir.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPresetQueryDir.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPresetQueryDir.ForeFocusColor = System.Drawing.Color.Empty
        Me.btnPresetQueryDir.Image = CType(resources.GetObject("btnPresetQueryDir.Image"), System.Drawing.Image)
        Me.btnPresetQueryDir.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPresetQueryDir.IsInvertView = False
        Me.btnPresetQueryDir.Location = New System.Drawing.Point(420, 6)
        Me.btnPresetQueryDir.Name = "btnPresetQueryDir"
        Me.btnPresetQueryDir.PaintFocusFrame = True
        Me.btnPresetQueryDir.Size = New System.Drawing.Size(71, 44)
        Me.btnPresetQueryDir.TabIndex = 5
        Me.btnPresetQueryDir.Text = "参照…"
        Me.btnPresetQueryDir.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPresetQueryDir.UseKeyFocusArrow = False
        Me.btnPresetQueryDir.UseKeyFocusEnter = False
        Me.btnPresetQueryDir.UseKeyFocusTab = True
        Me.btnPresetQueryDir.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdShowSelected)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PresetQueryList)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Size = New System.Drawing.Size(944, 267)
        Me.SplitContainer1.SplitterDistance = 314
        Me.SplitContainer1.TabIndex = 3
        '
        'cmdShowSelected
        '
        Me.cmdShowSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdShowSelected.BackFocus = System.Drawing.Color.Empty
        Me.cmdShowSelected.BackFocusImage = Nothing
        Me.cmdShowSelected.DisenabledImage = Nothing
        Me.cmdShowSelected.FocusFont = Nothing
        Me.cmdShowSelected.ForeFocusColor = System.Drawing.Color.Empty
        Me.cmdShowSelected.Image = CType(resources.GetObject("cmdShowSelected.Image"), System.Drawing.Image)
        Me.cmdShowSelected.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdShowSelected.IsInvertView = False
        Me.cmdShowSelected.Location = New System.Drawing.Point(177, 216)
        Me.cmdShowSelected.Name = "cmdShowSelected"
        Me.cmdShowSelected.PaintFocusFrame = True
        Me.cmdShowSelected.Size = New System.Drawing.Size(134, 43)
        Me.cmdShowSelected.TabIndex = 11
        Me.cmdShowSelected.Text = "選択を表示"
        Me.cmdShowSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdShowSelected.UseKeyFocusArrow = False
        Me.cmdShowSelected.UseKeyFocusEnter = False
        Me.cmdShowSelected.UseKeyFocusTab = True
        Me.cmdShowSelected.UseVisualStyleBackColor = True
        '
        'PresetQueryList
        '
        Me.PresetQueryList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PresetQueryList.BackColor = System.Drawing.Color.White
        Me.PresetQueryList.BackFocusColor = System.Drawing.Color.White
        Me.PresetQueryList.ForeColor = System.Drawing.Color.Black
        Me.PresetQueryList.ForeFocusColor = System.Drawing.Color.Empty
        Me.PresetQueryList.FormattingEnabled = True
        Me.PresetQueryList.ItemHeight = 19
        Me.PresetQueryList.Location = New System.Drawing.Point(0, 0)
        Me.PresetQueryList.Name = "PresetQueryList"
        Me.PresetQueryList.NeedValue = False
        Me.PresetQueryList.ScrollAlwaysVisible = True
        Me.PresetQueryList.SelectionBackColor = System.Drawing.Color.Yellow
        Me.PresetQueryList.SelectionForeColor = System.Drawing.Color.Black
        Me.PresetQueryList.Size = New System.Drawing.Size(314, 213)
        Me.PresetQueryList.TabIndex = 10
        Me.PresetQueryList.UseKeyFocusEnter = False
        Me.PresetQueryList.UseKeyFocusTab = True
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.Size = New System.Drawing.Size(626, 267)
        Me.DataGridView1.TabIndex = 11
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackFocus = System.Drawing.Color.Empty
        Me.btnClose.BackFocusImage = Nothing
        Me.btnClose.DisenabledImage = Nothing
        Me.btnClose.FocusFont = Nothing
        Me.btnClose.ForeFocusColor = System.Drawing.Color.Empty
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.IsInvertView = False
        Me.btnClose.Location = New System.Drawing.Point(828, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.PaintFocusFrame = True
        Me.btnClose.Size = New System.Drawing.Size(104, 42)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "閉じる"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseKeyFocusArrow = False
        Me.btnClose.UseKeyFocusEnter = False
        Me.btnClose.UseKeyFocusTab = True
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdSaveExcel)
        Me.Panel3.Controls.Add(Me.cmdSaveQuery)
        Me.Panel3.Controls.Add(Me.cmdQuery)
        Me.Panel3.Controls.Add(Me.btnClose)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 559)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(944, 66)
        Me.Panel3.TabIndex = 7
        '
        'cmdSaveExcel
        '
        Me.cmdSaveExcel.BackFocus = System.Drawing.Color.Empty
        Me.cmdSaveExcel.BackFocusImage = Nothing
        Me.cmdSaveExcel.DisenabledImage = Nothing
        Me.cmdSaveExcel.FocusFont = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSaveExcel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSaveExcel.ForeFocusColor = System.Drawing.Color.Empty
        Me.cmdSaveExcel.Image = CType(resources.GetObject("cmdSaveExcel.Image"), System.Drawing.Image)
        Me.cmdSaveExcel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSaveExcel.IsInvertView = False
        Me.cmdSaveExcel.Location = New System.Drawing.Point(229, 13)
        Me.cmdSaveExcel.Name = "cmdSaveExcel"
        Me.cmdSaveExcel.PaintFocusFrame = True
        Me.cmdSaveExcel.Size = New System.Drawing.Size(107, 42)
        Me.cmdSaveExcel.TabIndex = 7
        Me.cmdSaveExcel.Text = "Excel作成"
        Me.cmdSaveExcel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSaveExcel.UseKeyFocusArrow = False
        Me.cmdSaveExcel.UseKeyFocusEnter = False
        Me.cmdSaveExcel.UseKeyFocusTab = True
        Me.cmdSaveExcel.UseVisualStyleBackColor = True
        '
        'cmdSaveQuery
        '
        Me.cmdSaveQuery.BackFocus = System.Drawing.Color.Empty
        Me.cmdSaveQuery.BackFocusImage = Nothing
        Me.cmdSaveQuery.DisenabledImage = Nothing
        Me.cmdSaveQuery.FocusFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSaveQuery.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSaveQuery.ForeFocusColor = System.Drawing.Color.Empty
        Me.cmdSaveQuery.Image = CType(resources.GetObject("cmdSaveQuery.Image"), System.Drawing.Image)
        Me.cmdSaveQuery.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSaveQuery.IsInvertView = False
        Me.cmdSaveQuery.Location = New System.Drawing.Point(99, 12)
        Me.cmdSaveQuery.Name = "cmdSaveQuery"
        Me.cmdSaveQuery.PaintFocusFrame = True
        Me.cmdSaveQuery.Size = New System.Drawing.Size(124, 42)
        Me.cmdSaveQuery.TabIndex = 6
        Me.cmdSaveQuery.Text = "クエリファイル" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "作成"
        Me.cmdSaveQuery.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSaveQuery.UseKeyFocusArrow = False
        Me.cmdSaveQuery.UseKeyFocusEnter = False
        Me.cmdSaveQuery.UseKeyFocusTab = True
        Me.cmdSaveQuery.UseVisualStyleBackColor = True
        '
        'cmdQuery
        '
        Me.cmdQuery.BackFocus = System.Drawing.Color.Empty
        Me.cmdQuery.BackFocusImage = Nothing
        Me.cmdQuery.DisenabledImage = Nothing
        Me.cmdQuery.FocusFont = Nothing
        Me.cmdQuery.ForeFocusColor = System.Drawing.Color.Empty
        Me.cmdQuery.Image = CType(resources.GetObject("cmdQuery.Image"), System.Drawing.Image)
        Me.cmdQuery.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdQuery.IsInvertView = False
        Me.cmdQuery.Location = New System.Drawing.Point(7, 12)
        Me.cmdQuery.Name = "cmdQuery"
        Me.cmdQuery.PaintFocusFrame = True
        Me.cmdQuery.Size = New System.Drawing.Size(86, 42)
        Me.cmdQuery.TabIndex = 5
        Me.cmdQuery.Text = "検索"
        Me.cmdQuery.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdQuery.UseKeyFocusArrow = False
        Me.cmdQuery.UseKeyFocusEnter = False
        Me.cmdQuery.UseKeyFocusTab = True
        Me.cmdQuery.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 56)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.txtQuery)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer2.Size = New System.Drawing.Size(944, 503)
        Me.SplitContainer2.SplitterDistance = 267
        Me.SplitContainer2.TabIndex = 8
        '
        'txtQuery
        '
        Me.txtQuery.BackColor = System.Drawing.Color.White
        Me.txtQuery.BackFocusColor = System.Drawing.Color.White
        Me.txtQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtQuery.FocusAllSelect = False
        Me.txtQuery.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtQuery.ForeColor = System.Drawing.Color.Black
        Me.txtQuery.ForeFocusColor = System.Drawing.Color.Empty
        Me.txtQuery.ImeModeFixed = System.Windows.Forms.ImeMode.NoControl
        Me.txtQuery.Location = New System.Drawing.Point(0, 35)
        Me.txtQuery.Multiline = True
        Me.txtQuery.Name = "txtQuery"
        Me.txtQuery.NeedValue = False
        Me.txtQuery.PermitChars = ""
        Me.txtQuery.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtQuery.Size = New System.Drawing.Size(944, 197)
        Me.txtQuery.StopEnterBeep = False
        Me.txtQuery.TabIndex = 12
        Me.txtQuery.UseFitFont = False
        Me.txtQuery.UseKeyFocusEnter = False
        Me.txtQuery.UseKeyFocusTab = True
        Me.txtQuery.UseReadOnlyColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ControlBasisLabel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(944, 35)
        Me.Panel2.TabIndex = 11
        '
        'ControlBasisLabel3
        '
        Me.ControlBasisLabel3.AutoSize = True
        Me.ControlBasisLabel3.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ControlBasisLabel3.Location = New System.Drawing.Point(13, 7)
        Me.ControlBasisLabel3.Name = "ControlBasisLabel3"
        Me.ControlBasisLabel3.Size = New System.Drawing.Size(66, 19)
        Me.ControlBasisLabel3.TabIndex = 0
        Me.ControlBasisLabel3.Text = "入力欄"
        Me.ControlBasisLabel3.UseFitFont = False
        '
        'Excel出力
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(944, 625)
        Me.Controls.Add(Me.SplitContainer2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Excel出力"
        Me.Text = "Excel出力"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ControlBasisLabel1 As Mirenia.ControlBasisLabel
    Friend WithEvents btnPresetQueryDir As Mirenia.ControlBasisButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnClose As Mirenia.ControlBasisButton
    Friend WithEvents ControlBasisLabel2 As Mirenia.ControlBasisLabel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ControlBasisLabel3 As Mirenia.ControlBasisLabel
    Friend WithEvents btnOutputDir As Mirenia.ControlBasisButton
    Friend WithEvents cmdQuery As Mirenia.ControlBasisButton
    Friend WithEvents cmdSaveQuery As Mirenia.ControlBasisButton
    Friend WithEvents cmdSaveExcel As Mirenia.ControlBasisButton
    Friend WithEvents cmdShowSelected As Mirenia.ControlBasisButton
    Friend WithEvents txtPresetQueryDir As Mirenia.ControlBasisTextbox
    Friend WithEvents txtQuery As Mirenia.ControlBasisTextbox
    Friend WithEvents PresetQueryList As Mirenia.ControlBasisListbox
    Friend WithEvents txtOutputDir As Mirenia.ControlBasisTextbox
End Class
