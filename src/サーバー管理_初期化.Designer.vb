<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class サーバー管理_初期化
    Inherits Mirenia.サーバー管理_Basis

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
        Me.LblMessage = New System.Windows.Forms.Label
        Me.PnlProgress = New System.Windows.Forms.Panel
        Me.lbl状態 = New System.Windows.Forms.Label
        Me.pgb処理中 = New System.Windows.Forms.ProgressBar
        Me.cmd戻る = New Mirenia.ControlBasisButton
        Me.cmd実行 = New Mirenia.ControlBasisButton
        Me.lst処理結果 = New System.Windows.Forms.ListBox
        Me.PnlProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblMessage
        '
        Me.LblMessage.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMessage.Location = New System.Drawing.Point(12, 15)
        Me.LblMessage.Name = "LblMessage"
        Me.LblMessage.Size = New System.Drawing.Size(639, 48)
        Me.LblMessage.TabIndex = 6
        Me.LblMessage.Text = "選挙人・投票・選挙のデータを削除し、新しい選挙を始められる状態にします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "マスタ・設定・投票区・ユーザーの情報は残ります。"
        '
        'PnlProgress
        '
        Me.PnlProgress.Controls.Add(Me.lbl状態)
        Me.PnlProgress.Controls.Add(Me.pgb処理中)
        Me.PnlProgress.Location = New System.Drawing.Point(15, 68)
        Me.PnlProgress.Name = "PnlProgress"
        Me.PnlProgress.Size = New System.Drawing.Size(636, 67)
        Me.PnlProgress.TabIndex = 10
        '
        'lbl状態
        '
        Me.lbl状態.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl状態.Location = New System.Drawing.Point(3, 10)
        Me.lbl状態.Name = "lbl状態"
        Me.lbl状態.Size = New System.Drawing.Size(633, 24)
        Me.lbl状態.TabIndex = 0
        Me.lbl状態.Text = "状態"
        Me.lbl状態.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pgb処理中
        '
        Me.pgb処理中.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pgb処理中.Location = New System.Drawing.Point(3, 37)
        Me.pgb処理中.Name = "pgb処理中"
        Me.pgb処理中.Size = New System.Drawing.Size(633, 25)
        Me.pgb処理中.Step = 1
        Me.pgb処理中.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pgb処理中.TabIndex = 1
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
        Me.cmd戻る.Location = New System.Drawing.Point(521, 483)
        Me.cmd戻る.Name = "cmd戻る"
        Me.cmd戻る.Size = New System.Drawing.Size(130, 40)
        Me.cmd戻る.TabIndex = 2
        Me.cmd戻る.Text = "戻る"
        Me.cmd戻る.UseKeyFocusEnter = False
        Me.cmd戻る.UseKeyFocusTab = True
        Me.cmd戻る.UseVisualStyleBackColor = False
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
        Me.cmd実行.Location = New System.Drawing.Point(521, 306)
        Me.cmd実行.Name = "cmd実行"
        Me.cmd実行.Size = New System.Drawing.Size(130, 40)
        Me.cmd実行.TabIndex = 1
        Me.cmd実行.Text = "初期化実行"
        Me.cmd実行.UseKeyFocusEnter = False
        Me.cmd実行.UseKeyFocusTab = True
        Me.cmd実行.UseVisualStyleBackColor = False
        '
        'lst処理結果
        '
        Me.lst処理結果.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lst処理結果.FormattingEnabled = True
        Me.lst処理結果.ItemHeight = 16
        Me.lst処理結果.Location = New System.Drawing.Point(15, 144)
        Me.lst処理結果.Name = "lst処理結果"
        Me.lst処理結果.Size = New System.Drawing.Size(480, 372)
        Me.lst処理結果.TabIndex = 0
        '
        'サーバー管理_初期化
        '
        Me.ClientSize = New System.Drawing.Size(666, 535)
        Me.Controls.Add(Me.lst処理結果)
        Me.Controls.Add(Me.PnlProgress)
        Me.Controls.Add(Me.LblMessage)
        Me.Controls.Add(Me.cmd戻る)
        Me.Controls.Add(Me.cmd実行)
        Me.Name = "サーバー管理_初期化"
        Me.Text = "初期化"
        Me.PnlProgress.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblMessage As System.Windows.Forms.Label
    Friend WithEvents PnlProgress As System.Windows.Forms.Panel
    Friend WithEvents lbl状態 As System.Windows.Forms.Label
    Friend WithEvents pgb処理中 As System.Windows.Forms.ProgressBar
    Friend WithEvents cmd戻る As Mirenia.ControlBasisButton
    Friend WithEvents cmd実行 As Mirenia.ControlBasisButton
    Friend WithEvents lst処理結果 As System.Windows.Forms.ListBox
End Class
